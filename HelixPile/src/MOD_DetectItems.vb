''' <summary>
''' Hit-tests a cursor position, given in drawing coordinates, against the items of a design-section
''' drawing: borings, anchor or pile supports, surcharges, line loads, ground water, stage surface
''' points and single points. The list-level functions (DetectBorings, DetectSupport,
''' DetectSurcharges, DetectLineLoads) scan their collection and return the index of the first hit
''' or -1, and three of them delegate each item to a Boolean per-item test. Tolerances are either
''' fixed model distances, chosen by the section's unit system, or a constant divided by the graph
''' scale, so the zone shrinks in model units as the scale grows. Handle_ItemContextCommand and
''' Handle_ItemOptions then act on a picked item.
''' </summary>
Module MOD_DetectItems
    Public Function DetectBorings(ByRef B() As BoringHelpers.Boring, ByRef GLXY As GraphDrawing2.GraphSettings, ByRef Xcur As Double, ByRef Zcur As Double) As Integer
        Dim i As Integer
        Dim retval As Integer = -1
        ' Scanning starts at index 1 and is bounded by the project's boring count, not by B's
        ' length, so B must hold at least that many entries.
        For i = 1 To (MOD_3D_Project.Project3D.Borings.Count - 1)
            ' The pick box runs 10/XScale to the right of the boring's X and from the graph floor
            ' Ymin up to EL(1). For example, with XScale = 2 a boring at X = 40 is hit for Xcur in
            ' [40, 45].
            If Xcur >= B(i).X And Xcur <= B(i).X + 10 / GLXY.XScale AndAlso Zcur <= B(i).EL(1) And Zcur >= GLXY.Ymin Then
                retval = i
                Exit For
            End If
        Next
        Return retval
    End Function
    ''' <summary>
    ''' Returns the index of the first anchor in Anchors3 whose drawn line passes within tol of the
    ''' cursor vertically, or -1 when there are none or nothing is hit.
    ''' </summary>
    Public Function DetectSupport(ByRef DS As SummaryTableBuilder.DesignSection, ByRef GLXY As GraphDrawing2.GraphSettings, ByRef Xcur As Double, ByRef Zcur As Double) As Integer
        Dim retval As Integer = -1
        Dim nMax As Integer = DS.Anchors3.Count - 1
        If nMax < 0 Then Return retval
        Dim i As Integer
        Dim alpha As Double, slope As Double
        Dim Lp As Double
        Dim Xo As Double, Zo As Double, Xe As Double, Ze As Double, Ys As Double
        Dim tol As Double = 0.5
        If DS.Geometry.UnitSystem = 2 Then tol = 0.15
        Dim sX As Double = GLXY.XScale
        Dim sy As Double = GLXY.YScale
        ' tol is reset to 0.5 for each anchor and only the pile-type cases below change it.
        For i = 0 To nMax
            alpha = (DS.Anchors3(i).Angle) * Math.PI / 180.0
            ' The anchor is drawn from its head (Xe, Ze) back along its angle by the total length
            ' Lfix + Lfree. For example, angle 30° and length 10 from (0, 0) give a start at
            ' (-8.66, -5).
            Lp = DS.Anchors3(i).Lfix + DS.Anchors3(i).Lfree
            Xe = DS.Anchors3(i).X
            Ze = DS.Anchors3(i).Z
            Xo = Xe - Lp * Math.Cos(alpha)
            Zo = Ze - Lp * Math.Sin(alpha)
            tol = 0.5
            ' For the widened pile types the horizontal extent becomes a fixed screen-sized band
            ' around X, and Zo and Ze still come from the anchor geometry.
            Select Case DS.Anchors3(i).MyPile.Type
                Case PileShapeEnum.Diaphragm
                    tol = 4 / sy
                Case PileShapeEnum.BoredCFA
                    Xo = DS.Anchors3(i).X - 7.5 / sX
                    Xe = DS.Anchors3(i).X + 7.5 / sX
                    tol = 7.5 / sy
                Case PileShapeEnum.BoredPermanentCasing
                    Xo = DS.Anchors3(i).X - 4 / sX
                    Xe = DS.Anchors3(i).X + 7.5 / sX
                    tol = 7.5 / sy
            End Select
            ' An angle between 90° and 270° puts Xo right of Xe, so both ends are swapped to keep
            ' Xo <= Xe for the range test below. For example, 150° with length 10 from X = 0 gives
            ' Xo = 8.66, which is swapped.
            If Xe < Xo Then
                Dim tmp As Double = Xo
                Ys = Zo
                Xo = Xe
                Zo = Ze
                Xe = tmp
                Ze = Ys
            End If
            If Xcur >= Xo And Xcur <= Xe Then
                slope = 0
                ' A vertical segment (Xo = Xe) gets slope 0, so its height is taken as Zo.
                If Xo <> Xe Then slope = (Ze - Zo) / (Xe - Xo)
                ' Linear interpolation of the segment height at the cursor X. The hit band is Ys ±
                ' tol.
                Ys = Zo + slope * (Xcur - Xo)
                If Zcur <= Ys + tol And Zcur >= Ys - tol Then
                    retval = i
                    Exit For
                End If
            End If
        Next
        Return retval
    End Function
    ''' <summary>
    ''' Each surcharge is routed by kind: surface, on-wall, or neither. The first matching index is
    ''' returned.
    ''' </summary>
    Public Function DetectSurcharges(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef Xcur As Double, ByRef Zcur As Double) As Integer
        Dim i As Integer
        Dim retval As Integer = -1
        Try
            For i = 0 To DS.Surcharges.Count - 1
                If (DS.Surcharges(i).IsSurface AndAlso DetectSurfaceSurcharge(DS.Surcharges(i), MyN, Xcur, Zcur, DS)) Then
                    retval = i
                    ' Exit Try leaves the loop at the first hit. An exception also lands after End
                    ' Try, returning the last value of retval.
                    Exit Try
                End If
                If (DS.Surcharges(i).IsOnWall AndAlso DetectWallSurcharge(DS.Surcharges(i), MyN, Xcur, Zcur, DS)) Then
                    retval = i
                    Exit Try
                End If
                If (Not (DS.Surcharges(i).IsOnWall) And Not (DS.Surcharges(i).IsSurface) AndAlso DetectSurcharge(DS.Surcharges(i), MyN, Xcur, Zcur, DS)) Then
                    retval = i
                    Exit Try
                End If
            Next i
        Catch ex As Exception
        End Try
        Return retval
    End Function
    Public Function DetectLineLoads(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef Xcur As Double, ByRef Zcur As Double) As Integer
        Dim i As Integer
        Dim retval As Integer = -1
        Try
            For i = 0 To DS.LineLoads.Count - 1
                If DetectLineLoad(DS.LineLoads(i), MyN, Xcur, Zcur, DS) Then
                    retval = i
                    Exit Try
                End If
            Next
        Catch ex As Exception
        End Try
        Return retval
    End Function
    ''' <summary>
    ''' Returns 0 when the stage's water level is hit (i is never assigned) and -1 otherwise. MyN
    ''' selects the stage.
    ''' </summary>
    Public Function DetectWater(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef Xcur As Double, ByRef Zcur As Double) As Integer
        Dim i As Integer
        Dim retval As Integer = -1
        Try
            If DetectGroundWater(DS.Stages(MyN).WaterData, MyN, Xcur, Zcur, DS) Then
                retval = i
            End If
        Catch ex As Exception
        End Try
        Return retval
    End Function
    ''' <summary>
    ''' MySU is ByRef because X1 may be shifted temporarily. It is restored before returning.
    ''' </summary>
    Public Function DetectSurfaceSurcharge(ByRef MySU As SurchargeCalculations.Surcharge, ByVal MyStage As Integer, ByVal X As Double, ByVal Y As Double, ByRef DS As SummaryTableBuilder.DesignSection) As Boolean
        Dim imem As Integer
        Dim R As Double
        Dim DistP As Double
        Dim IsShifted As Boolean = False
        Dim dx As Double = 1
        Dim dY As Double = 1
        Dim IsFound As Boolean = False
        Dim nPoints As Integer = 0
        If MySU.IsSurface = True Then
            ' A zero-width surcharge is widened 1 unit to the left so the range test and the
            ' polyline have a span.
            If MySU.X1 = MySU.X2 Then
                MySU.X1 = MySU.X2 - dx
                IsShifted = True
            End If
            ' The surcharge outline is built as a polyline: start (X1, Z1), then the stage's
            ' left-surface points that lie within [X1, X2] in their stored order, then end (X2,
            ' Z2).
            If MySU.X1 <= X And MySU.X2 >= X Then
                Dim xC() As Double = New Double() {MySU.X1}
                Dim yC() As Double = New Double() {MySU.Stages(MyStage).Z1}

                ' The loop stops one short of the upper bound, so the last left-surface point is
                ' never included.
                For imem = 0 To DS.Stages(MyStage).LeftSurface.GetUpperBound(0) - 1
                    Dim Xe As Double = DS.Stages(MyStage).LeftSurface(imem).X
                    Dim Ye As Double = DS.Stages(MyStage).LeftSurface(imem).Y
                    If Xe >= MySU.X1 And Xe <= MySU.X2 Then
                        nPoints += 1
                        ReDim Preserve xC(nPoints)
                        ReDim Preserve yC(nPoints)
                        xC(nPoints) = Xe
                        yC(nPoints) = Ye
                    End If
                Next
                nPoints += 1
                ReDim Preserve xC(nPoints)
                ReDim Preserve yC(nPoints)
                xC(nPoints) = MySU.X2
                yC(nPoints) = MySU.Stages(MyStage).Z2
                ' The line through each consecutive pair is evaluated at X, not only the pair
                ' bracketing X. Any result within ±1 counts as a hit. For example, (0, 10) to (4,
                ' 12) at X = 2 gives R = 11, so Y from 10 to 12 hits.
                For imem = 0 To nPoints - 1
                    Try
                        If xC(imem + 1) <> xC(imem) Then
                            DistP = (yC(imem + 1) - yC(imem)) / (xC(imem + 1) - xC(imem))
                        Else
                            DistP = 0
                        End If
                    Catch ex As Exception
                        DistP = 0
                    End Try
                    ' A vertical pair has DistP set to 0, so R is the first point's height.
                    R = yC(imem) + DistP * (X - xC(imem))
                    If Y <= R + dY And Y >= R - dY Then
                        IsFound = True
                        Exit For
                    End If
                Next
            End If
        End If
        If IsShifted = True Then
            MySU.X1 += dx
        End If
        Return IsFound
    End Function
    ''' <summary>
    ''' Tests a free surcharge, one that is neither on the surface nor on the wall, as a single
    ''' straight segment from (X1, Z1) to (X2, Z2). The band is ±1, or ±0.3 in unit system 2.
    ''' </summary>
    Public Function DetectSurcharge(ByVal MySU As SurchargeCalculations.Surcharge, ByVal MyStage As Integer, ByVal X As Double, ByVal Y As Double, ByRef DS As SummaryTableBuilder.DesignSection) As Boolean
        Dim i As Integer
        Dim R As Double
        Dim dY As Double = 1
        If DS.Geometry.UnitSystem = 2 Then dY = 0.3
        Dim DistP As Double

        Dim IsFound As Boolean = False
        If MySU.IsSurface = False And MySU.IsOnWall = False Then
            If MySU.X1 <= X And MySU.X2 >= X Then
                Dim xC(1) As Double
                Dim yC(1) As Double
                xC(0) = MySU.X1
                yC(0) = MySU.Stages(MyStage).Z1
                xC(1) = MySU.X2
                yC(1) = MySU.Stages(MyStage).Z2
                i = 0
                Try
                    DistP = (yC(i + 1) - yC(i)) / (xC(i + 1) - xC(i))
                Catch ex As Exception
                    DistP = 0
                End Try
                ' For example, X1 = 0, Z1 = 5, X2 = 10, Z2 = 7 and X = 5 give R = 6, so Y from 5
                ' to 7 hits with dY = 1.
                R = yC(i) + DistP * (X - xC(i))
                If Y <= R + dY And Y >= R - dY Then
                    IsFound = True
                End If
            End If
        End If
        Return IsFound
    End Function
    ''' <summary>
    ''' A wall surcharge is hit when X is within dY of X1 and Y lies between Z2 (bottom) and Z1
    ''' (top) inclusive.
    ''' </summary>
    Public Function DetectWallSurcharge(ByVal MySU As SurchargeCalculations.Surcharge, ByVal MyStage As Integer, ByVal X As Double, ByVal Y As Double, ByRef DS As SummaryTableBuilder.DesignSection) As Boolean
        Dim dY As Double = 1
        If DS.Geometry.UnitSystem = 2 Then dY = 0.3
        Dim IsFound As Boolean = False
        Dim nPoints As Integer = 0
        If MySU.IsOnWall = True Then
            If MySU.X1 <= X + dY And MySU.X1 >= X - dY Then
                Dim xC() As Double = New Double() {MySU.X1}
                Dim yC() As Double = New Double() {MySU.Stages(MyStage).Z1}
                nPoints += 1
                ReDim Preserve xC(nPoints)
                Dim yD() As Double = yC
                ReDim Preserve yD(nPoints)
                xC(nPoints) = MySU.X2
                yD(nPoints) = MySU.Stages(MyStage).Z2

                ' The test needs Z1 >= Z2. If the order is reversed, no Y satisfies it.
                If Y <= MySU.Stages(MyStage).Z1 And Y >= MySU.Stages(MyStage).Z2 Then
                    IsFound = True
                End If
            End If
        End If
        Return IsFound
    End Function
    Public Function DetectLineLoad(ByVal MyL As LineLoads.LineLoad, ByRef MyStage As Integer, ByVal X As Double, ByVal Y As Double, ByRef DS As SummaryTableBuilder.DesignSection) As Boolean
        ' Half-size of the square pick box is 6 divided by the smaller graph scale, with the
        ' divisor floored at 1. For example, scales 3 and 2 give DY = 3, and any scale below 1
        ' gives DY = 6.
        Dim DY As Double = 6 / Math.Max(Math.Min(DS.GroundProfile.YScale, DS.GroundProfile.XScale), 1)
        Dim IsFound As Boolean = False
        Dim Xo, YO As Double
        ' The load's height is taken per stage from ZPositions, while its X is the same for all
        ' stages.
        YO = MyL.ZPositions(MyStage)
        Xo = MyL.XPosition
        If X <= Xo + DY And X >= Xo - DY Then
            If Y >= YO - DY And Y <= YO + DY Then
                IsFound = True
            End If
        End If
        Return IsFound
    End Function
    ''' <summary>
    ''' Returns the index of the first left-surface vertex of the stage whose square box (same size
    ''' rule as DetectLineLoad) contains the point, or -1 if none does.
    ''' </summary>
    Public Function DetectStagePointL(ByVal MyST As StageListHelpers.StageSettings, ByVal X As Double, ByVal Y As Double, ByRef DS As SummaryTableBuilder.DesignSection) As Integer
        Dim dY As Double = 1
        dY = 6 / Math.Max(Math.Min(DS.GroundProfile.YScale, DS.GroundProfile.XScale), 1)
        Dim IsFound As Integer = -1
        Dim imem As Integer
        For imem = 0 To MyST.LeftSurface.GetUpperBound(0)
            If Y >= MyST.LeftSurface(imem).Y - dY And Y <= MyST.LeftSurface(imem).Y + dY Then
                If X >= MyST.LeftSurface(imem).X - dY And X <= MyST.LeftSurface(imem).X + dY Then
                    IsFound = imem
                    Exit For
                End If
            End If
        Next
        Return IsFound
    End Function
    ''' <summary>
    ''' Only the height is tested: any X hits when Y is within dY of the water level Z. MyN is not
    ''' used.
    ''' </summary>
    Public Function DetectGroundWater(ByVal MyW As FlowBoundaryHelpers.AnalysisOptions, ByVal MyN As Integer, ByVal X As Double, ByVal Y As Double, ByRef DS As SummaryTableBuilder.DesignSection) As Boolean
        Dim dY As Double = 1
        dY = 6 / Math.Max(Math.Min(DS.GroundProfile.YScale, DS.GroundProfile.XScale), 1)
        Dim IsFound As Boolean = False
        If Y <= MyW.Z + dY And Y >= MyW.Z - dY Then
            IsFound = True
        End If
        Return IsFound
    End Function
    ''' <summary>
    ''' Same square-box test as DetectStagePointL, but the scales come from the passed GraphSettings
    ''' rather than the section's ground profile.
    ''' </summary>
    Public Function DetectPoint(ByRef X As Double, ByRef Y As Double, ByRef Xp As Double, ByRef Yp As Double, ByRef MyG As GraphDrawing2.GraphSettings) As Boolean
        Dim dy As Double = 1
        dy = 6 / Math.Max(Math.Min(MyG.YScale, MyG.XScale), 1)
        Dim IsFound As Boolean = False
        If Y >= Yp - dy And Y <= Yp + dy Then
            If X >= Xp - dy And X <= Xp + dy Then
                IsFound = True
            End If
        End If
        Return IsFound
    End Function
    Sub Handle_ItemContextCommand(ByVal ItemType As Integer, ByVal ItemIndex As Integer, ByRef CommandType As Integer, _
                                      ByRef MyN As Integer, ByRef nStageMax As Integer, ByRef DS As SummaryTableBuilder.DesignSection)
        Try
            ' Only the Edit command on a line load does anything. The other item and command
            ' combinations fall through with no action.
            If CommandType <> CONS_RightClickCommand.Edit Then
                Select Case ItemType
                    Case ItemTypeEnum.LineLoad
                    Case ItemTypeEnum.Surface
                    Case ItemTypeEnum.Water
                    Case ItemTypeEnum.Surcharge
                    Case ItemTypeEnum.Stage
                    Case ItemTypeEnum.Spring
                    Case ItemTypeEnum.Anchor
                    Case ItemTypeEnum.Strut
                    Case ItemTypeEnum.Pile
                    Case ItemTypeEnum.BoringLayer
                    Case ItemTypeEnum.BoringSPT
                End Select
            Else
                Select Case ItemType
                    Case ItemTypeEnum.Surface
                    Case ItemTypeEnum.Surcharge
                    Case ItemTypeEnum.LineLoad
                        ' The form receives the item index, the current stage and the index of the
                        ' parent design section. A True result from GetValues raises
                        ' UpdateGenTreeNow so the tree view is rebuilt.
                        Dim iDS As Integer = GetMyDSparent(MOD_3D_Project.DesignSections, nDesignSection)
                        If (New FRM_EditLineLoad(ItemIndex, MyN, iDS)).GetValues Then
                            UpdateGenTreeNow = True
                        End If

                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' O is late-bound and must expose an IsActive array and a LaunchEdit method. Any failure,
    ''' including a missing member, is swallowed.
    ''' </summary>
    Sub Handle_ItemOptions(ByRef O As Object, ByRef CommandType As Integer, ByRef MyN1 As Integer, ByRef MyNmax As Integer, ByRef ItemIndex As Integer)
        Try
            Dim j As Integer
            Dim jLast As Integer = O.IsActive.getUpperBound(0)
            ' The stage index is clamped to IsActive's last index. For example, MyN1 = 7 with
            ' jLast = 5 acts on stage 5.
            Dim myN As Integer = Math.Min(MyN1, jLast)
            Select Case CommandType
                Case CONS_RightClickCommand.SetDrawItemTrue
                    O.IsActive(myN) = True
                Case CONS_RightClickCommand.SetDrawItemsFalse
                    O.IsActive(myN) = False
                Case CONS_RightClickCommand.Edit
                    O.LaunchEdit(ItemIndex)
                ' "Onwards" sets stages myN to the last, and "Back" sets stages 0 to myN, both
                ' ends inclusive.
                Case CONS_RightClickCommand.SetDrawAllOnwards
                    For j = myN To jLast
                        O.IsActive(j) = True
                    Next
                Case CONS_RightClickCommand.SetDrawAllFalseOnwards
                    For j = myN To jLast
                        O.IsActive(j) = False
                    Next
                Case CONS_RightClickCommand.SetDrawAllBack
                    For j = 0 To myN
                        O.IsActive(j) = True
                    Next
                Case CONS_RightClickCommand.SetDrawAllFalseBack
                    For j = 0 To myN
                        O.IsActive(j) = False
                    Next
                ' The FromMinus1 commands ignore the current stage and set every stage.
                Case CONS_RightClickCommand.SetDrawAllFromMinus1
                    myN = jLast
                    For j = 0 To myN
                        O.IsActive(j) = True
                    Next
                Case CONS_RightClickCommand.SetDrawNoneFromMinus1
                    myN = jLast
                    For j = 0 To myN
                        O.IsActive(j) = False
                    Next
            End Select
        Catch ex As Exception
        End Try

    End Sub

    ''' Item kinds of the section drawing's context menu (the order ProfileHitDetector handles them).
    Public Enum ItemTypeEnum As Integer
        ''' <summary>
        ''' These values are compared as plain integers with the ItemType argument of
        ''' Handle_ItemContextCommand.
        ''' </summary>
        LineLoad = 0
        Surface = 1
        Water = 2
        Surcharge = 3
        Stage = 4
        Spring = 5
        Anchor = 6
        Strut = 7
        Pile = 8
        BoringLayer = 9
        BoringSPT = 10
    End Enum
    ''' Commands of the item context menu; Edit is 2 as in ProfileHitDetector.Handle_ItemContextCommand.
    Public Enum CONS_RightClickCommand As Integer
        ''' <summary>
        ''' Callers pass these as the integer CommandType. Each value selects one branch in the two
        ''' Handle subs.
        ''' </summary>
        SetDrawItemTrue = 0
        SetDrawItemsFalse = 1
        Edit = 2
        SetDrawAllOnwards = 3
        SetDrawAllFalseOnwards = 4
        SetDrawAllBack = 5
        SetDrawAllFalseBack = 6
        SetDrawAllFromMinus1 = 7
        SetDrawNoneFromMinus1 = 8
    End Enum
    ''' Pile.Type values that the hit test widens (as ProfileHitDetector reads them).
    Public Enum PileShapeEnum As Integer
        ''' <summary>
        ''' These must equal the integers stored in Pile.Type. Any other type keeps the plain
        ''' anchor-line test with tol 0.5.
        ''' </summary>
        Diaphragm = 2
        BoredCFA = 3
        BoredPermanentCasing = 4
    End Enum
End Module
