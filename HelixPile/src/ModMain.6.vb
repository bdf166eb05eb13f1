' Supports drawing and editing of a design section: it picks scale factors for sketching loads and
' helical plate pressures, decides whether result axes are needed, and trims stage ground
' surfaces, surcharges and line loads to the section's extents. Recheck_Stages sets the order of
' the trimming: stage coordinates first, then surcharges clipped to stage 0's surface and
' re-fitted to it, then line loads treated the same way. The angle helpers read a stage's
' LeftSurface vertices, taken as running left to right with the first and last X as the extents,
' and turn heights into slopes in radians. Most steps swallow exceptions, so a failing step leaves
' the data partly processed and callers get defaults or the values gathered so far.
Imports System.Math
Imports HelixPileClipperBool
Imports System.Text.Json

Partial Module ModMain

#Region "Load/Result settings - scale and axes"

    ''' <summary>
    ''' Returns a length per load unit for the quick sketch of stage MyN, so the largest load
    ''' magnitude is drawn at about Height. For example, Pz values of -30 and 12 give MaxPz = 30,
    ''' and Height 150 gives 5 per unit.
    ''' </summary>
    Public Function DetermineLoadDrawingScaleForQuickSketch(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Height As Double, ByRef IncludeLineLoadsB As Boolean, ByRef IncludeStripLoadsB As Boolean) As Double
        Dim k As Integer
        ' All four extremes start at zero, so maxima are never below 0 and minima never above 0,
        ' and a section with no loads ends with both magnitudes at 0.
        Dim MaxPx As Double, MaxPz As Double, MinPx As Double, MinPz As Double
        If IncludeLineLoadsB Then
            ' An exception, such as a missing stage index in a load array, ends this scan but
            ' keeps the extremes already collected.
            Try
                For k = 0 To DS.LineLoads.Count - 1
                    MaxPx = Max(MaxPx, DS.LineLoads(k).PxLoads(MyN))
                    MaxPz = Max(MaxPz, DS.LineLoads(k).PzLoads(MyN))
                    MinPx = Min(MinPx, DS.LineLoads(k).PxLoads(MyN))
                    MinPz = Min(MinPz, DS.LineLoads(k).PzLoads(MyN))
                Next
            Catch ex As Exception
            End Try
        End If
        If IncludeLineLoadsB Then
            Try
                For k = 0 To DS.Anchors3.Count - 1
                    ' For anchors, maxima come from the primary load components and minima from
                    ' the secondary ones.
                    MaxPx = Max(MaxPx, DS.Anchors3(k).MyLoads.HorizontalXPrimary(MyN))
                    MaxPz = Max(MaxPz, DS.Anchors3(k).MyLoads.AxialPrimary(MyN))
                    MinPx = Min(MinPx, DS.Anchors3(k).MyLoads.HorizontalXSecondary(MyN))
                    MinPz = Min(MinPz, DS.Anchors3(k).MyLoads.AxialSecondary(MyN))
                Next
            Catch ex As Exception
            End Try
        End If
        If IncludeStripLoadsB Then
            Try
                For k = 0 To DS.Surcharges.Count - 1
                    ' Both ends of each surcharge (q at 1 and at 2) are included, so a trapezoidal
                    ' load is scaled by its larger end.
                    MaxPx = Max(MaxPx, DS.Surcharges(k).Stages(MyN).qX1)
                    MaxPz = Max(MaxPz, DS.Surcharges(k).Stages(MyN).qZ1)
                    MinPx = Min(MinPx, DS.Surcharges(k).Stages(MyN).qX1)
                    MinPz = Min(MinPz, DS.Surcharges(k).Stages(MyN).qZ1)
                    MaxPx = Max(MaxPx, DS.Surcharges(k).Stages(MyN).qX2)
                    MaxPz = Max(MaxPz, DS.Surcharges(k).Stages(MyN).qZ2)
                    MinPx = Min(MinPx, DS.Surcharges(k).Stages(MyN).qX2)
                    MinPz = Min(MinPz, DS.Surcharges(k).Stages(MyN).qZ2)
                Next
            Catch ex As Exception
            End Try
        End If
        ' Folds the negative extremes into one magnitude per direction, so a load of -30 counts
        ' the same as +30.
        MaxPx = Max(MaxPx, Math.Abs(MinPx))
        MaxPz = Max(MaxPz, Math.Abs(MinPz))
        ' The floor of 1 keeps the divisor at 1 or more, so an unloaded stage gives a scale of
        ' Height rather than a division by zero.
        MaxPx = Max(MaxPx, 1)
        MaxPz = Max(MaxPz, 1)
        DetermineLoadDrawingScaleForQuickSketch = Height / Max(MaxPz, MaxPz)
    End Function
    ' Indexes of the result flags (DrawMyResults) that ResultAxesDisplayed reads, as its twin UnitConversions.ResultAxesDisplayed reads them by number (0-15, 17-21, 74, 75)
    Public Enum eResults
        Sig_X = 0
        tau_xz = 15
        Sig_p_bearing_K = 17
        Q_cone_sideFriction = 21
        p_wetP = 74
        Displacement = 75
    End Enum
    ''' <summary>
    ''' Returns True only when both stage MyN and the whole section are calculated and at least one
    ''' flag in the ranges listed above is set; flag 16 and flags 22 to 73 are never read.
    ''' </summary>
    Public Function ResultAxesDisplayed(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef DrawRes() As Boolean) As Boolean
        Dim i As Integer
        ResultAxesDisplayed = False
        ' Or evaluates both sides, so DS.Stages(MyN) must exist even when the section itself is
        ' not calculated.
        If DS.Stages(MyN).IsCalculated = False Or DS.IsCalculated = False Then
            Exit Function
        End If
        ' DrawRes needs at least 76 elements, since index 75 is read when no earlier flag is set.
        For i = eResults.Sig_X To eResults.tau_xz
            If DrawRes(i) = True Then
                ResultAxesDisplayed = True
                Exit Function
            End If
        Next
        For i = eResults.Sig_p_bearing_K To eResults.Q_cone_sideFriction
            If DrawRes(i) = True Then
                ResultAxesDisplayed = True
                Exit Function
            End If
        Next
        If DrawRes(eResults.p_wetP) = True Then
            ResultAxesDisplayed = True
            Exit Function
        End If
        If DrawRes(eResults.Displacement) = True Then
            ResultAxesDisplayed = True
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Returns a length per unit of plate pressure, the smallest over all plates, so the largest
    ''' pressure draws at 40% of its plate's line width. For example, a width of 50 and a pressure
    ''' of 200 give 50 * 0.4 / 200 = 0.1, a drawn length of 20.
    ''' </summary>
    Public Function DeterminePlateLoadDrawingScale(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyG As GraphDrawing2.GraphSettings) As Double
        Dim i As Integer
        Dim MyL As Integer
        ' The minimum line width in drawing units is 1, or 0.25 when the project's unit system
        ' number is above 1.
        Dim GraphLinescale As Single = 1
        Dim p As Double
        Dim LineWidth As Integer
        Dim LineLength As Double
        ' 100 is the upper cap and is what comes back when no helical plate has a positive
        ' pressure.
        DeterminePlateLoadDrawingScale = 100
        If MOD_3D_Project.GeneralInfo.UnitSystem > 1 Then
            GraphLinescale = 0.25
        End If
        ' A single Try covers every anchor, so an exception on one anchor skips all later ones and
        ' returns the minimum found so far.
        Try
            For i = 0 To DS.Anchors3.Count - 1
                If DS.Anchors3(i).IsHelical Then
                    MyL = DS.Anchors3(i).MyPile.MyPlates.GetUpperBound(0)
                    For j As Integer = 0 To DS.Anchors3(i).MyPile.MyPlates.GetUpperBound(0)
                        ' Plate pressure is the stage's CAPGEO value spread over the plate area
                        ' Ah.
                        p = DS.Anchors3(i).MyRes.MyPlates(j).CAPGEO(MyN) / DS.Anchors3(i).MyRes.MyPlates(j).Ah

                        ' On piles with more than one plate, each plate after the first is sized
                        ' by its distance to the previous plate; the first plate, and a single
                        ' plate, use its diameter converted into Y scale units.
                        If MyL > 0 And j > 0 Then
                            LineLength = Sqrt((DS.Anchors3(i).MyPile.MyPlates(j).X - DS.Anchors3(i).MyPile.MyPlates(j - 1).X) ^ 2 + (DS.Anchors3(i).MyPile.MyPlates(j).Z - DS.Anchors3(i).MyPile.MyPlates(j - 1).Z) ^ 2)
                            ' LineWidth is an Integer, so the scaled length is rounded to a whole
                            ' drawing unit.
                            LineWidth = MyG.YScale * Max(LineLength, GraphLinescale)
                        Else
                            LineWidth = MyG.YScale * Max(DS.Anchors3(i).MyPile.MyPlates(j).D * MyG.XScale / MyG.YScale * MOD_3D_Project.GeneralInfo.ConvDX, GraphLinescale)
                        End If
                        If p > 0 Then
                            DeterminePlateLoadDrawingScale = Min(DeterminePlateLoadDrawingScale, LineWidth * 0.4 / p)
                        End If
                    Next
                Else
                    ' Non-helical anchors get a fixed width of 1.5 times the minimum line width.
                    LineWidth = MyG.YScale * GraphLinescale * 1.5
                End If
                ' The tip uses the LineWidth left by the last plate, or the fixed width for
                ' non-helical anchors.
                If DS.Stages(MyN).GeneralInfo.IncludeTipResistance = True Then
                    p = DS.Anchors3(i).MyRes.MyTipPlate.CAPGEO(MyN) / DS.Anchors3(i).MyRes.MyTipPlate.Ah
                    DeterminePlateLoadDrawingScale = Min(DeterminePlateLoadDrawingScale, LineWidth * 0.4 / p)
                End If
            Next
        Catch ex As Exception
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Each step has its own Try so one failure does not stop the later steps; surcharges and line
    ''' loads are clipped against stage 0's surface only.
    ''' </summary>
    Public Sub Recheck_Stages(ByRef S As List(Of StageListHelpers.StageSettings), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim i As Integer
        UnitConversions.Recheck_StageCoord(DS.Stages, MyI, DS)
        Try
            Recheck_SurchargeXY(DS.Surcharges, MyI, DS.Stages(0), DS)
        Catch ex As Exception
        End Try
        Try
            ' Surface-attached surcharges are re-fitted after clipping, so they follow the trimmed
            ' surface ends.
            For i = 0 To DS.Surcharges.Count - 1
                If DS.Surcharges(i).IsSurface Then
                    SummaryTableBuilder.AdjustSurfaceSurcharge(DS.Surcharges(i), DS.Stages, DS)
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            Remove_BAD_SurfaceSurcharges(DS.Surcharges, DS.Stages, DS)
        Catch ex As Exception
        End Try
        Try
            If DS.UseRightWall = False Then
                Recheck_LineLoadXY(DS.LineLoads, MyI, DS.Stages(0), DS)
            Else
                Recheck_LineLoadXY(DS.LineLoads, MyI, DS.Stages(0), DS)
            End If
        Catch ex As Exception
        End Try
        Try
            For i = 0 To DS.LineLoads.Count - 1
                If DS.LineLoads(i).IsSurface Then
                    SummaryTableBuilder.AdjustSurfaceLineLoad(DS.LineLoads(i), DS.Stages, DS)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Trims each stage's LeftSurface to the project's left limit: interior points left of it are
    ''' deleted and the first point is snapped to it. For example, X = -5, -12, 3, 10 with a limit
    ''' of -10 becomes -10, 3, 10.
    ''' </summary>
    Public Sub Recheck_StageCoord(ByRef S() As StageListHelpers.StageSettings, MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim k As Integer, j As Integer, MyU As Integer, i As Integer
        Dim leftlimit As Double = MyI.Left

        MyU = S.GetUpperBound(0)
        ' VB evaluates the For limit once, so reusing MyU below for the surface bound does not
        ' change how many stages are visited.
        For j = 0 To MyU
1:
            ' The label sits inside the stage loop, so the jump back rescans the current surface
            ' from its first point after each deletion.
            MyU = S(j).LeftSurface.GetUpperBound(0)
            For i = 0 To MyU
                If S(j).LeftSurface(i).X < leftlimit And i > 0 And i < MyU Then

                    ' Shifts every later point down one slot and drops the last slot, which
                    ' deletes point i while keeping the order.
                    For k = i To MyU - 1
                        S(j).LeftSurface(k).X = S(j).LeftSurface(k + 1).X
                        S(j).LeftSurface(k).Y = S(j).LeftSurface(k + 1).Y
                    Next
                    ReDim Preserve S(j).LeftSurface(MyU - 1)
                    GoTo 1
                End If
                ' The two tests together move the first point onto the limit from either side; a
                ' last point left of the limit is left unchanged.
                If S(j).LeftSurface(i).X < leftlimit And i = 0 Then
                    S(j).LeftSurface(i).X = leftlimit
                End If
                If S(j).LeftSurface(i).X > leftlimit And i = 0 Then
                    S(j).LeftSurface(i).X = leftlimit
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Same trimming as Recheck_StageCoord, but the limit is stage 0's first surface X, so stage
    ''' 0's first point stays as it is and the other stages are aligned to it.
    ''' </summary>
    Public Sub Recheck_StageCoord_OneWall(ByRef S() As StageListHelpers.StageSettings, MyI As ProjectInfoHelper.ProjectInfo2)
        Dim k As Integer, j As Integer, MyU As Integer, i As Integer
        Dim leftlimit As Double = S(0).LeftSurface(0).X

        MyU = S.GetUpperBound(0)
        For j = 0 To MyU
1:
            MyU = S(j).LeftSurface.GetUpperBound(0)
            For i = 0 To MyU
                If S(j).LeftSurface(i).X < leftlimit And i > 0 And i < MyU Then

                    For k = i To MyU - 1
                        S(j).LeftSurface(k).X = S(j).LeftSurface(k + 1).X
                        S(j).LeftSurface(k).Y = S(j).LeftSurface(k + 1).Y
                    Next
                    ReDim Preserve S(j).LeftSurface(MyU - 1)
                    GoTo 1
                End If
                If S(j).LeftSurface(i).X < leftlimit And i = 0 Then
                    S(j).LeftSurface(i).X = leftlimit
                End If
                If S(j).LeftSurface(i).X > leftlimit And i = 0 Then
                    S(j).LeftSurface(i).X = leftlimit
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Removes surcharges lying wholly at or beyond either end of the stage surface and clips the
    ''' rest to it. With ends 0 and 20, a span -3 to 5 becomes 0 to 5, and 18 to 25 becomes 18 to
    ''' 20.
    ''' </summary>
    Public Sub Recheck_SurchargeXY(ByRef S As List(Of SurchargeCalculations.Surcharge), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim i As Integer
        Dim MyU As Integer = ST.LeftSurface.GetUpperBound(0)
        Dim xMaxS As Double = ST.LeftSurface(MyU).X
        Dim xMinS As Double = ST.LeftSurface(0).X
1:
        ' A Nothing list makes Count throw, and that exits without changes.
        Try
            MyU = S.Count - 1
        Catch ex As Exception
            Exit Sub
        End Try
        For i = 0 To MyU
            If S(i).X1 <= xMinS And S(i).X2 <= xMinS Then
                S.RemoveAt(i)
                ' The For limit is fixed when the loop starts, so after a removal the scan
                ' restarts from the first surcharge with a fresh count.
                GoTo 1
            End If
            If S(i).X1 >= xMaxS And S(i).X2 >= xMaxS Then
                S.RemoveAt(i)
                GoTo 1
            End If
            If S(i).X1 < xMinS Then S(i).X1 = xMinS
            If S(i).X2 < xMinS Then S(i).X2 = xMinS
            If S(i).X1 > xMaxS Then S(i).X1 = xMaxS
            If S(i).X2 > xMaxS Then S(i).X2 = xMaxS
        Next
    End Sub
    ''' <summary>
    ''' Removes line loads whose XPosition lies strictly outside the stage surface's first and last
    ''' X; loads exactly at an end are kept.
    ''' </summary>
    Public Sub Recheck_LineLoadXY(ByRef L As List(Of LineLoads.LineLoad), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim i As Integer
        Dim MyU As Integer = ST.LeftSurface.GetUpperBound(0)

        Dim xMinS As Double = ST.LeftSurface(0).X
        Dim xMaxS As Double = ST.LeftSurface(MyU).X
1:
        Try
            MyU = L.Count - 1
        Catch ex As Exception
            Exit Sub
        End Try
        For i = MyU To 0 Step -1
            If L(i).XPosition < xMinS Or L(i).XPosition > xMaxS Then
                L.RemoveAt(i)
                GoTo 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Re-fits every surface-attached line load and surcharge to the current stages, line loads
    ''' first, each group in its own Try.
    ''' </summary>
    Public Sub Recheck_LoadsWaterAndOthers(ByRef DS As SummaryTableBuilder.DesignSection, ByRef nW As Integer)
        Dim i As Integer
        Try
            For i = 0 To DS.LineLoads.Count - 1
                If DS.LineLoads(i).IsSurface Then
                    SummaryTableBuilder.AdjustSurfaceLineLoad(DS.LineLoads(i), DS.Stages, DS)
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            For i = 0 To DS.Surcharges.Count - 1
                If DS.Surcharges(i).IsSurface Then
                    SummaryTableBuilder.AdjustSurfaceSurcharge(DS.Surcharges(i), DS.Stages, DS)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Remove_BAD_SurfaceSurcharges(ByRef MyS As List(Of SurchargeCalculations.Surcharge), ByRef MyST As List(Of StageListHelpers.StageSettings), ByRef DS As SummaryTableBuilder.DesignSection)
        Dim MyU As Integer = MyST.Count - 1
        Dim index As Integer
        Dim RemoveS(MyS.Count - 1) As Boolean

        For index = MyS.Count - 1 To 0 Step -1
            If RemoveS(index) = True Then
                MyS.RemoveAt(index)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the angle between the surface point at X and the nearest vertex to its left,
    ''' positive when that vertex is higher. For example, a vertex at (0, 10) and a surface height
    ''' of 8 at X = 5 give Atan(2 / 5) ≈ 0.381.
    ''' </summary>
    Public Function SurfaceAngle_AtX(ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef LookLeft As Boolean, ByRef X As Double) As Double
        Dim L1 As Double, L2 As Double, ZS1 As Double
        Dim i As Integer
        SurfaceAngle_AtX = 0
        Try
            L1 = Y_Surface(MyN, X, ST)

            For i = 0 To ST.LeftSurface.GetUpperBound(0) - 1
                ' The segment test needs X to be past the first vertex and no further than the
                ' last; outside that range the function returns 0.
                If ST.LeftSurface(i).X < X And ST.LeftSurface(i + 1).X >= X Then
                    L2 = ST.LeftSurface(i).X
                    ZS1 = ST.LeftSurface(i).Y
                    GoTo 1
                End If
            Next
            GoTo 2
1:
            SurfaceAngle_AtX = Atan((ZS1 - L1) / Abs(L2 - X))
        Catch ex As Exception
        End Try
2:
    End Function

    ''' <summary>
    ''' Returns the mean surface slope between X1 and X2 in radians; heights 10 at 0 and 12 at 4
    ''' give Atan(0.5) ≈ 0.464. Equal X values make the Double division give infinity or NaN rather
    ''' than an exception.
    ''' </summary>
    Public Function SurfaceAngle_X1X2(ByRef MyN As Integer, ByRef X1 As Double, ByRef X2 As Double, ByRef ST As StageListHelpers.StageSettings) As Double
        Dim L1 As Double, L2 As Double
        Try
            L1 = Y_Surface(MyN, X1, ST)
            L2 = Y_Surface(MyN, X2, ST)
            SurfaceAngle_X1X2 = Atan((L2 - L1) / (X2 - X1))
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns True with the end-to-end surface angle when PointsBelongToLine accepts all vertices
    ''' against the chord from the first to the last vertex; otherwise AlphaRad is 0 and the result
    ''' is False.
    ''' </summary>
    Public Function SingleStageSurfaceAlpha(ByRef AlphaRad As Double, ByRef ST As StageListHelpers.StageSettings, ByVal LookLeft As Boolean) As Boolean

        Dim j As Double
        Dim myConstraint As Integer = 3
        Dim Xs() As Double, Zs() As Double
        Dim MyR As Boolean

        SingleStageSurfaceAlpha = False
        Try
            Dim MyU As Double = ST.LeftSurface.GetUpperBound(0)
            ' Positive when the surface falls from left to right; (0, 10) to (10, 5) gives Atan(5
            ' / 10) ≈ 0.464.
            AlphaRad = Atan((ST.LeftSurface(0).Y - ST.LeftSurface(MyU).Y) / Abs(ST.LeftSurface(MyU).X - ST.LeftSurface(0).X))

            ReDim Xs(MyU)
            ReDim Zs(MyU)
            For j = 0 To MyU
                Xs(j) = ST.LeftSurface(j).X
                Zs(j) = ST.LeftSurface(j).Y
            Next
            MyR = PointsBelongToLine(ST.LeftSurface(0).X, ST.LeftSurface(0).Y, ST.LeftSurface(MyU).X, ST.LeftSurface(MyU).Y, Xs, Zs, myConstraint)


        Catch ex As Exception
        End Try
        If MyR = False Then
            AlphaRad = 0
        End If
        SingleStageSurfaceAlpha = MyR

    End Function
    ''' <summary>
    ''' Like the overload above, but the surface is cut at Xbase, so the angle runs from the first
    ''' vertex to the surface point at Xbase.
    ''' </summary>
    Public Function SingleStageSurfaceAlpha(ByRef AlphaRad As Double, ByRef ST As StageListHelpers.StageSettings, ByVal LookLeft As Boolean, ByRef Xbase As Double) As Boolean
        Dim i As Integer
        Dim myConstraint As Integer = 3
        Dim Xs() As Double, Zs() As Double, MyU As Integer, upto As Integer, zz As Double
        Dim MyR As Boolean
        SingleStageSurfaceAlpha = False
        Try
            MyU = ST.LeftSurface.GetUpperBound(0)
            ReDim Xs(MyU), Zs(MyU)
            For i = 0 To MyU
                Xs(i) = ST.LeftSurface(i).X
                Zs(i) = ST.LeftSurface(i).Y
            Next
            ' The code takes upto as the last vertex to keep and zz as the surface height at
            ' Xbase; the arrays are cut to those vertices plus (Xbase, zz).
            Find_Path_surfaceY_at_x(Xs, Zs, Xbase, zz, upto)
            ReDim Preserve Xs(upto + 1), Zs(upto + 1)
            Xs(upto + 1) = Xbase
            Zs(upto + 1) = zz
            MyU = Xs.GetUpperBound(0)
            AlphaRad = Atan((Zs(0) - Zs(MyU)) / Abs(Xs(MyU) - Xs(0)))
            MyR = PointsBelongToLine(ST.LeftSurface(0).X, ST.LeftSurface(0).Y, ST.LeftSurface(MyU).X, ST.LeftSurface(MyU).Y, Xs, Zs, myConstraint)
        Catch ex As Exception
        End Try
        ' An exception before the line test leaves MyR False, so any failure gives an angle of 0.
        If MyR = False Then
            AlphaRad = 0
        End If
        SingleStageSurfaceAlpha = MyR
    End Function

    ''' <summary>
    ''' Only reloads the settings file; UpdateUnitsB is passed through and the section array is not
    ''' used.
    ''' </summary>
    Public Sub OpenDefaultCompany(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef UpdateUnitsB As Boolean)
        ReadSettingsFromFile(UpdateUnitsB)
    End Sub
End Module
