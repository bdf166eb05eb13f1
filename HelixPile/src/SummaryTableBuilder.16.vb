Imports DeepExCloud.DXC
Imports System.Text.Json
Partial Friend Module SummaryTableBuilder
    ' Indices of the NeedUpdate flags that ResultsAreShown reads (no file sets them by name:
    ' numbered in the order it checks them).
    Private Const NeedUpdate_Colors As Integer = 0
    ''' <summary>
    ''' The flags from index 1 onward all make ResultsAreShown return False. Only the flag at index
    ''' 0 makes it return True, and it is checked before any of the others.
    ''' </summary>
    Private Const NeedUpdate_Materials As Integer = 1
    Private Const NeedUpdate_FS As Integer = 2
    Private Const NeedUpdate_alphaS As Integer = 3
    Private Const NeedUpdate_Porewater As Integer = 4
    Private Const NeedUpdate_SoilModels As Integer = 5
    Private Const NeedUpdate_Phases As Integer = 6
    Private Const NeedUpdate_Displacements As Integer = 7
    Private Const NeedUpdate_Velocities As Integer = 8
    Private Const NeedUpdate_ExcessPorePressure As Integer = 9
    Private Const NeedUpdate_PowerFactor As Integer = 10
    Private Const NeedUpdate_EBSProgress As Integer = 11
    Private Const NeedUpdate_EBSColors As Integer = 12
    ''' <summary>
    ''' ResultsAreShown reads indices 0 to 13, so NeedUpdate needs an upper bound of at least 13. If
    ''' the array is shorter, an IndexOutOfRangeException is raised, the empty Catch swallows it,
    ''' and the function returns the True it started with.
    ''' </summary>
    Private Const NeedUpdate_EBSVelocity As Integer = 13


    ''' <summary>
    ''' Adjusts only the surcharges and line loads whose IsSurface flag is set. Each one is passed
    ''' to its adjust routine together with the section's stage list and the section itself. The two
    ''' loops have separate Try blocks, so a failure among the surcharges does not stop the line
    ''' loads. A failure partway through either loop silently skips the rest of that loop.
    ''' </summary>
    Public Sub AdjustSurfaceLoads(ByRef sp As DesignSection)
        Dim i As Integer
        Try
            For i = 0 To sp.Surcharges.Count - 1
                If sp.Surcharges(i).IsSurface Then
                    AdjustSurfaceSurcharge(sp.Surcharges(i), sp.Stages(), sp)
                End If
            Next i
        Catch ex As Exception
        End Try

        Try
            For i = 0 To sp.LineLoads.Count - 1
                If sp.LineLoads(i).IsSurface Then
                    AdjustSurfaceLineLoad(sp.LineLoads(i), sp.Stages, sp)
                End If
            Next i

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Removes the load at zero-based position l. If l is negative or not below Count, RemoveAt
    ''' throws, the exception is swallowed, and the list is left unchanged.
    ''' </summary>
    Public Sub Erase_LineLoad(ByVal l As Integer, ByRef LoadList As List(Of LineLoads.LineLoad))
        Try
            LoadList.RemoveAt(l)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Deletes one point from LeftSurface by moving every later point down one slot and then
    ''' shrinking the array by one. For example, with upper bound 4 (five points) and index 2,
    ''' points 3 and 4 move to slots 2 and 3, and the ReDim leaves upper bound 3 (four points).
    ''' </summary>
    Public Sub Erase_SurfacePoint(ByRef s As StageListHelpers.StageSettings, ByVal index As Integer, ByVal shift_up As Boolean)
        Dim i, Max_Pnt_Index As Integer

        ' There is no Try here, so a LeftSurface that is Nothing raises a NullReferenceException
        ' to the caller.
        Max_Pnt_Index = s.LeftSurface.GetUpperBound(0)
        ' When index is already the last slot, no points move and the ReDim alone drops the point.
        If index < Max_Pnt_Index Then
            For i = index To Max_Pnt_Index - 1
                s.LeftSurface(i) = s.LeftSurface(i + 1)
            Next i
        End If
        ' ReDim Preserve keeps slots 0 to Max_Pnt_Index - 1. This discards the last slot, which
        ' after the shift is a copy of its neighbour. A one-point surface becomes an empty array.
        ReDim Preserve s.LeftSurface(Max_Pnt_Index - 1)

    End Sub

    ' The support type of the default helical pile, the 0 the twin SetDefaultSupports (MOD_DesignSection.7) gives it.
    Private Enum xcSupportType
        HELICALPILES_Type = 0
    End Enum

    ''' <summary>
    ''' Runs only when UnitConversions.DataFileFound is True; otherwise the list is left untouched.
    ''' Clear followed by one Add makes the list hold exactly one pile, so the loop body runs once
    ''' with i = 0.
    ''' </summary>
    Public Sub SetDefaultSupports(ByRef HPs As List(Of MOD_PileClass.Pile), ByVal stage As Integer, ByRef sp As DesignSection)
        Dim i As Integer
        Dim Lfree As Double
        Dim Lfix As Double
        If UnitConversions.DataFileFound = True Then
            HPs.Clear()
            HPs.Add(New MOD_PileClass.Pile)  ' defaults 1 support!
            For i = 0 To HPs.Count - 1
                HPs(i).MyPile.Type = xcSupportType.HELICALPILES_Type
                HPs(i).MyPile.Index = 1
                HPs(i).MyPile.X = 0.2
                ' With the single pile, i is 0 and Z is 266.
                HPs(i).MyPile.Z = 266 - 21 * i
                HPs(i).MyPile.S = 8.95
                HPs(i).MyPile.Angle = 10.95
                ' ReDim with upper bound stage gives stage + 1 entries per flag array. This lets
                ' the pile be indexed by every stage number from 0 to stage.
                ReDim HPs(i).MyPile.IsActive(stage)
                ReDim HPs(i).MyPile.IsPrestressed(stage)
                ReDim HPs(i).MyPile.Prestress(stage)
                HPs(i).MyPile.EI = 30000.0#
                HPs(i).MyPile.EA = 30000.0#
                Lfree = 1.68
                Lfix = 9.6
                ' A UnitSystem of 0 or less keeps Lfree 1.68 and Lfix 9.6. Any positive UnitSystem
                ' switches to 5.12 and 29.26.
                If (sp.ProjectInfo.UnitSystem > 0) Then
                    Lfree = 5.12
                    Lfix = 29.26
                End If
                HPs(i).MyPile.Lfree = Lfree
                HPs(i).MyPile.Lfix = Lfix
                Dim Section1 As New HelixPile.Lsection(2, 1)
                Section1.LowerBound = 1.2
                ' The section's upper bound is the pile's total length Lfree + Lfix, read through
                ' HPs(i).
                Section1.UpperBound = HPs(i).Lfree + HPs(i).Lfix
                ' Increment is -1 when the upper bound equals that same sum, and 0 otherwise.
                If Section1.UpperBound = HPs(i).Lfree + HPs(i).Lfix Then
                    Section1.Increment = -1
                Else
                    Section1.Increment = 0
                End If
                Section1.NonHelicalIndex = 1
                HPs(i).MyPile.Li.Add(Section1)
            Next i

            ' Runs after the per-stage arrays were sized, so the activation for stage through
            ' stage has slots to write into. HPs(0) always exists here because exactly one pile
            ' was added.
            HPs(0).MyPile.ActivateSupportForStages(True, True, 3, stage, stage)
        End If

    End Sub
    ''' <summary>
    ''' Replaces Anchors3 with a single default pile. Its per-stage arrays are sized to the
    ''' section's stage count, and no length section is added to its Li list.
    ''' </summary>
    Public Sub RedimMySupports(ByRef sp As DesignSection)
        Dim i As Integer
        sp.Anchors3.Clear()
        For i = 0 To 0
            sp.Anchors3.Add(New MOD_PileClass.Pile)
            sp.Anchors3(i).MyPile.Type = 0
            sp.Anchors3(i).MyPile.Index = 0
            sp.Anchors3(i).MyPile.X = 0.2
            ' With i = 0 this is 262 + 63 = 325.
            sp.Anchors3(i).MyPile.Z = 262 + 21 * 3 - 21 * i
            sp.Anchors3(i).MyPile.S = 8.95
            sp.Anchors3(i).MyPile.Angle = 10.95
            ' Upper bound Stages.Count - 1 gives one entry per stage. With zero stages, ReDim to
            ' -1 produces empty arrays.
            ReDim sp.Anchors3(i).MyPile.IsActive(sp.Stages.Count - 1)
            ReDim sp.Anchors3(i).MyPile.IsPrestressed(sp.Stages.Count - 1)
            ReDim sp.Anchors3(i).MyPile.Prestress(sp.Stages.Count - 1)
            sp.Anchors3(i).MyPile.EI = 30000.0#
            sp.Anchors3(i).MyPile.EA = 30000.0#
            sp.Anchors3(i).MyPile.Lfree = 1.56 - i * 0.34
            sp.Anchors3(i).MyPile.Lfix = 10.95
        Next i
    End Sub
    ''' <summary>
    ''' Same defaults as the Anchors3 overload, but written into a SoilReinforcement.Support array.
    ''' ReDim sp(0) replaces the caller's array, since it is passed ByRef, with a one-element array
    ''' before the loop fills element 0.
    ''' </summary>
    Public Sub RedimMySupports(ByRef sp() As SoilReinforcement.Support, ByRef sp2 As DesignSection)
        Dim i As Integer
        ReDim sp(0)
        For i = 0 To 0
            sp(i).Type = 0
            sp(i).Index = 0
            sp(i).WallIndex = 0
            sp(i).BaseOffset = 0.2
            ' Elevation comes out as 325, matching the Z of the Anchors3 overload. This keeps both
            ' default supports at the same height.
            sp(i).Elevation = 262 + 21 * 3 - 21 * i
            sp(i).Spacing = 8.95
            sp(i).Angle = 10.95
            ' Each per-stage result and flag array gets one slot per stage of sp2, so later code
            ' can index any of them by stage number.
            ReDim sp(i).IsFixedatWall(sp2.Stages.Count - 1)
            ReDim sp(i).IsFixedatEnd(sp2.Stages.Count - 1)
            ReDim sp(i).IsActive(sp2.Stages.Count - 1)
            ReDim sp(i).AxialForces(sp2.Stages.Count - 1)
            ReDim sp(i).IsPrestressed(sp2.Stages.Count - 1)
            ReDim sp(i).Prestress(sp2.Stages.Count - 1)
            ReDim sp(i).AutoLength(sp2.Stages.Count - 1)

            ReDim sp(i).Pall(sp2.Stages.Count - 1)
            ReDim sp(i).Pult(sp2.Stages.Count - 1)
            ReDim sp(i).PallSTR(sp2.Stages.Count - 1)
            ReDim sp(i).PallGEO(sp2.Stages.Count - 1)
            ReDim sp(i).PultSTR(sp2.Stages.Count - 1)
            ReDim sp(i).PultGEO(sp2.Stages.Count - 1)
            ReDim sp(i).ResultsExist(sp2.Stages.Count - 1)
            ReDim sp(i).TreatSlabAsPlug(sp2.Stages.Count - 1)
            ReDim sp(i).ThermalE(sp2.Stages.Count - 1)

            ReDim sp(i).AuxValue11(sp2.Stages.Count - 1)
            ReDim sp(i).LeftMoments(sp2.Stages.Count - 1)
            ReDim sp(i).RightMoments(sp2.Stages.Count - 1)
            ReDim sp(i).AuxValue1(sp2.Stages.Count - 1)
            ReDim sp(i).AuxValue2(sp2.Stages.Count - 1)
            ReDim sp(i).AuxValue3(sp2.Stages.Count - 1)
            ReDim sp(i).AuxValue4(sp2.Stages.Count - 1)
            ReDim sp(i).AdhesionFactors(sp2.Stages.Count - 1)
            ReDim sp(i).AuxValue6(sp2.Stages.Count - 1)
            ReDim sp(i).AuxValue7(sp2.Stages.Count - 1)
            ReDim sp(i).AuxValue8(sp2.Stages.Count - 1)
            ReDim sp(i).AuxValue9(sp2.Stages.Count - 1)
            ReDim sp(i).AuxValue10(sp2.Stages.Count - 1)

            sp(i).EI = 30000.0#
            sp(i).EA = 30000.0#
            sp(i).Lfree = 1.56 - i * 0.34
            sp(i).Lfix = 10.95
        Next i

    End Sub

    ''' <summary>
    ''' Draws a dashed polyline through the points and then a mark at each point, but only when
    ''' gs.DrawCurve is set. The point count comes from the upper bound of x, not from nPnts, and y
    ''' must be at least as long as x.
    ''' </summary>
    Public Sub DrawExcavate(ByRef g As Graphics, ByRef x() As Double, ByRef y() As Double, ByVal nPnts As Integer, ByVal X_Origin As Integer, ByVal Y_Origin As Integer, ByRef gs As GraphDrawing2.GraphSettings, ByVal gp As ProjectInfoHelper.ProjectInfo2, ByRef sp As DesignSection, ByRef excvColor As Color)
        Dim i, x1, y1, x2, y2 As Integer
        Dim Pen1 As New Pen(excvColor)
        ' A pen width of 0 makes GDI+ draw one-pixel-wide lines whatever the transform.
        Pen1.Width = 0
        Pen1.DashStyle = Drawing2D.DashStyle.Dash
        Dim labelFont As New Font("", 9, FontStyle.Regular)
        Dim textBrush1 As New SolidBrush(Color.Black)
        Dim textBrush2 As New SolidBrush(Color.Black)
        Dim sx, sy As Double
        sx = gs.XScale
        sy = gs.YScale

        Dim MaxPntIndex As Integer

        ' Any exception, such as a short y array or an empty SoilLayers list, ends drawing
        ' silently and keeps whatever was already drawn.
        Try
            MaxPntIndex = x.GetUpperBound(0)
            If gs.DrawCurve Then
                ' At least two points are needed before a segment can be drawn.
                If MaxPntIndex >= 1 Then
                    ' The names are crossed: x1 and x2 hold screen Y from the data y, and y1 and
                    ' y2 hold screen X from the data x. Screen Y is Y_Origin + (Ymax - y) * sy, so
                    ' larger data y is drawn higher up. For example, Y_Origin 20, Ymax 10, y 4 and
                    ' sy 5 give 50. The result is rounded to Integer on assignment.
                    x2 = Y_Origin + (gs.Ymax - y(0)) * sy
                    y2 = X_Origin + (x(0) - gs.Xmin) * sx
                    For i = 1 To MaxPntIndex
                        x1 = Y_Origin + (gs.Ymax - y(i)) * sy
                        y1 = X_Origin + (x(i) - gs.Xmin) * sx
                        ' Screen X is passed first, then screen Y, for both ends of the segment.
                        ' Afterwards the end point is carried over as the next start.
                        g.DrawLine(Pen1, y2, x2, y1, x1)
                        y2 = y1
                        x2 = x1
                    Next i
                End If
                ' Marks are drawn for every point, including a lone point that has no segment.
                If MaxPntIndex >= 0 Then
                    For i = 0 To MaxPntIndex
                        x2 = Y_Origin + (gs.Ymax - y(i)) * sy
                        y2 = X_Origin + (x(i) - gs.Xmin) * sx
                        GraphDrawing2.DrawMark(g, y2, x2, sp.SoilLayers(0))
                    Next i
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the section or the stage has not been calculated, and also when only the
    ''' Colors flag is set. It returns False when any other NeedUpdate flag is set, or when
    ''' centroids, annotations or dimension lines are shown. Stage is passed ByRef but is never
    ''' changed.
    ''' </summary>
    Public Function ResultsAreShown(ByRef sp As DesignSection, ByRef Stage As Integer, ByRef NeedUpdate() As Boolean) As Boolean
        ResultsAreShown = True
        Try

            ' These jumps leave the initial True in place.
            If Not sp.IsCalculated Then GoTo exit_function
            If Not sp.Stages(Stage).IsCalculated Then GoTo exit_function

            ' Because this check comes first, a set Colors flag returns True even if other flags
            ' are also set. For example, with flags 0 and 4 both set the result is True, but with
            ' flag 4 alone it is False.
            If NeedUpdate(NeedUpdate_Colors) = True Then
                ResultsAreShown = True
                Exit Function
            End If
            If NeedUpdate(NeedUpdate_Materials) = True Then
                ResultsAreShown = False
                GoTo exit_function
            End If
            If NeedUpdate(NeedUpdate_FS) = True Then
                ResultsAreShown = False
                GoTo exit_function
            End If
            If NeedUpdate(NeedUpdate_alphaS) = True Then
                ResultsAreShown = False
                GoTo exit_function
            End If
            If NeedUpdate(NeedUpdate_Porewater) = True Then
                ResultsAreShown = False
                GoTo exit_function
            End If
            If NeedUpdate(NeedUpdate_SoilModels) = True Then
                ResultsAreShown = False
                GoTo exit_function
            End If
            If NeedUpdate(NeedUpdate_Phases) = True Then
                ResultsAreShown = False
                GoTo exit_function
            End If

            If NeedUpdate(NeedUpdate_Displacements) = True Then
                ResultsAreShown = False
                GoTo exit_function
            End If
            If NeedUpdate(NeedUpdate_Velocities) = True Then
                ResultsAreShown = False
                GoTo exit_function
            End If
            If NeedUpdate(NeedUpdate_ExcessPorePressure) = True Then
                ResultsAreShown = False
                GoTo exit_function
            End If
            If NeedUpdate(NeedUpdate_PowerFactor) = True Then
                ResultsAreShown = False
                GoTo exit_function
            End If

            If NeedUpdate(NeedUpdate_EBSProgress) = True Then
                ResultsAreShown = False
                GoTo exit_function
            End If
            If NeedUpdate(NeedUpdate_EBSColors) = True Then
                ResultsAreShown = False
                GoTo exit_function
            End If
            If NeedUpdate(NeedUpdate_EBSVelocity) = True Then
                ResultsAreShown = False
                GoTo exit_function
            End If
            ' Or, not OrElse, evaluates all three display settings. Any one of them being on gives
            ' False.
            If UnitConversions.ShowCentroids Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then
                ResultsAreShown = False
            End If
        Catch ex As Exception
        End Try

' Every path ends here with the result set by the last assignment it reached.
exit_function:

    End Function
End Module
