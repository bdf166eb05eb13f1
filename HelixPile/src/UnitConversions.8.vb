' Computes drawing scales for loads and helical plate pressures, decides whether result axes are
' drawn, and trims stage ground surfaces and loads to the project's left boundary. The scale
' functions scan one stage's loads or plate capacities and shrink a starting scale to fit the
' largest magnitude. Recheck_StagesDeepFND runs the cleanup in order: it clamps each stage's left
' surface first, then checks surcharges and line loads against the first stage's trimmed surface.
' Many steps swallow exceptions and silently keep partial results.
Partial Module UnitConversions


#Region "Dimensions"

#Region "Drawings"

    'determines drawing scale for QuickSketch display
    Public Function DetermineLoadDrawingScaleForQuickSketch(ByRef Stage As Integer, ByRef Deep As SummaryTableBuilder.DesignSection, ByRef CanvasDim As Double, ByRef x5 As Boolean, ByRef y5 As Boolean) As Double
        ' u and v collect the largest horizontal and vertical values, while minDimx and minDimz
        ' start at zero so they only hold negative extremes, which are folded in as absolute
        ' values at the end.
        Dim u As Double = 0
        Dim v As Double = 0
        Dim minDimx As Double = 0
        Dim minDimz As Double = 0
        Dim i As Integer = 0

        If x5 = True Then
            Try
                ' An exception ends this loop where it stands and keeps what was gathered so far;
                ' the later groups are still scanned.
                For i = 0 To Deep.LineLoads.Count - 1
                    u = System.Math.Max(u, Deep.LineLoads(i).PxLoads(Stage))
                    v = System.Math.Max(v, Deep.LineLoads(i).PzLoads(Stage))
                    minDimx = System.Math.Min(minDimx, Deep.LineLoads(i).PxLoads(Stage))
                    minDimz = System.Math.Min(minDimz, Deep.LineLoads(i).PzLoads(Stage))
                Next i
            Catch ex As Exception
            End Try

            If x5 = True Then
                Try
                    For i = 0 To Deep.Anchors3.Count - 1
                        ' Primary components feed the maxima and secondary components feed the
                        ' minima, so a negative secondary load still sizes the drawing.
                        u = System.Math.Max(u, Deep.Anchors3(i).MyLoads.HorizontalXPrimary(Stage))
                        v = System.Math.Max(v, Deep.Anchors3(i).MyLoads.AxialPrimary(Stage))
                        minDimx = System.Math.Min(minDimx, Deep.Anchors3(i).MyLoads.HorizontalXSecondary(Stage))
                        minDimz = System.Math.Min(minDimz, Deep.Anchors3(i).MyLoads.AxialSecondary(Stage))
                    Next i
                Catch ex As Exception
                End Try
            End If
        End If

        If y5 = True Then
            Try
                For i = 0 To Deep.Surcharges.Count - 1
                    u = System.Math.Max(u, Deep.Surcharges(i).Stages(Stage).qX1)
                    v = System.Math.Max(v, Deep.Surcharges(i).Stages(Stage).qZ1)
                    minDimx = System.Math.Min(minDimx, Deep.Surcharges(i).Stages(Stage).qX1)
                    minDimz = System.Math.Min(minDimz, Deep.Surcharges(i).Stages(Stage).qZ1)
                    u = System.Math.Max(u, Deep.Surcharges(i).Stages(Stage).qX2)
                    v = System.Math.Max(v, Deep.Surcharges(i).Stages(Stage).qZ2)
                    minDimx = System.Math.Min(minDimx, Deep.Surcharges(i).Stages(Stage).qX2)
                    minDimz = System.Math.Min(minDimz, Deep.Surcharges(i).Stages(Stage).qZ2)
                Next i
            Catch ex As Exception
            End Try
        End If


        u = System.Math.Max(u, System.Math.Abs(minDimx))
        v = System.Math.Max(v, System.Math.Abs(minDimz))

        ' The floor of 60 keeps the divisor positive and caps the scale; with no loads and
        ' CanvasDim 600 the result is 600 / 60 = 10.
        u = System.Math.Max(u, 60)
        v = System.Math.Max(v, 60)

        ' One scale serves both directions: largest load 120, most negative -200 and canvas 600
        ' give u = 200 and a scale of 600 / 200 = 3.
        Return CanvasDim / System.Math.Max(u, v)
    End Function


    Public Function ResultAxesDisplayed(ByRef Deep As SummaryTableBuilder.DesignSection, ByRef Stage As Integer, ByRef PlottedResults() As Boolean) As Boolean
        Dim result As Boolean = False
        ' Flags are only consulted when both the stage and the section are calculated.
        If Deep.Stages(Stage).IsCalculated = False Or Deep.IsCalculated = False Then
            result = False
        Else
            ' Any flag in 0–15, 17–21, 74 or 75 turns the axes on, and index 16 is ignored. The
            ' array must reach index 75 here, since nothing catches an out-of-range read.
            For i = 0 To 15
                If PlottedResults(i) = True Then
                    result = True
                    Return result
                End If
            Next

            For i = 17 To 21
                If PlottedResults(i) = True Then
                    result = True
                    Return result
                End If
            Next

            If PlottedResults(74) = True Then
                result = True
            ElseIf PlottedResults(75) = True Then
                result = True
            End If
        End If

        Return result
    End Function

    Public Function DeterminePlateLoadDrawingScale(ByRef Stage As Integer, ByRef Deep As SummaryTableBuilder.DesignSection, ByRef Plate As GraphSettings) As Double
        ' The scale starts at 60 and only decreases as each plate and tip takes the minimum; an
        ' exception returns the value reached so far.
        DeterminePlateLoadDrawingScale = 60
        Dim temp As Double = 40
        Dim factor As Integer
        ' The minimum drawing length is 40 in unit system 0 and 100 in any higher unit system.
        If CountryLookup.GeneralInfo().UnitSystem > 0 Then temp = 2.5 * 40
        Try
            For i = 0 To Deep.Anchors3.Count - 1
                If Deep.Anchors3(i).IsHelical Then
                    Dim a2 As Integer = Deep.Anchors3(i).MyPile.MyPlates.GetUpperBound(0)
                    For j = 0 To Deep.Anchors3(i).MyPile.MyPlates.GetUpperBound(0)
                        ' Qult is the plate's geotechnical capacity for this stage divided by its
                        ' area Ah.
                        Dim Qult As Double = Deep.Anchors3(i).MyRes.MyPlates(j).CAPGEO(Stage) / Deep.Anchors3(i).MyRes.MyPlates(j).Ah
                        Dim spacing As Double
                        ' On a pile with several plates, every plate after the first uses its
                        ' straight X/Z distance to the previous plate; otherwise the plate's
                        ' diameter, converted through the axis scales, is used. Either length is
                        ' raised to at least temp.
                        If a2 > 0 And j > 0 Then
                            spacing = System.Math.Sqrt((Deep.Anchors3(i).MyPile.MyPlates(j).X - Deep.Anchors3(i).MyPile.MyPlates(j - 1).X) ^ 2 + (Deep.Anchors3(i).MyPile.MyPlates(j).Z - Deep.Anchors3(i).MyPile.MyPlates(j - 1).Z) ^ 2)
                            factor = CInt(Plate.YScale * System.Math.Max(spacing, temp))
                        Else
                            factor = CInt(Plate.YScale * System.Math.Max(Deep.Anchors3(i).MyPile.MyPlates(j).D * Plate.XScale / Plate.YScale * CountryLookup.GeneralInfo().x, temp))
                        End If
                        ' Only plates with Qult above 5 can lower the scale: with YScale 1 and
                        ' spacing 30, factor = 40, and Qult 400 gives 40 * 200 / 400 = 20.
                        If Qult > 5 / 1 Then
                            DeterminePlateLoadDrawingScale = System.Math.Min(DeterminePlateLoadDrawingScale, factor * 200 / Qult)
                        End If
                    Next j
                Else
                    ' Non-helical anchors add no plate term; they only set factor for the tip
                    ' check.
                    factor = CInt(Plate.YScale * temp * 2)
                End If
                ' The tip reuses factor from the last plate handled, and its Qult has no lower
                ' threshold.
                If Deep.Stages(Stage).GeneralInfo.IncludeTipResistance Then
                    Dim Qult As Double = Deep.Anchors3(i).MyRes.MyTipPlate.CAPGEO(Stage) / Deep.Anchors3(i).MyRes.MyTipPlate.Ah
                    DeterminePlateLoadDrawingScale = System.Math.Min(DeterminePlateLoadDrawingScale, factor * 200 / Qult)
                End If
            Next i
        Catch ex As Exception
        End Try
    End Function


    Public Sub Recheck_StagesDeepFND(ByRef stageList As List(Of StageSettings), ByRef mf As ProjectInfoHelper.ProjectInfo2, ByRef mDeep As SummaryTableBuilder.DesignSection, ByRef mSoil As ProjectModel)
        Dim j As Integer = 0

        Dim oStages As List(Of StageSettings) = mDeep.Stages()

        ' Surfaces are clamped first because the load checks below read stage 0's surface ends.
        ' This call is outside any Try, so its exceptions reach the caller.
        Recheck_StageCoord(oStages, mf, mDeep)

        ' Each later step has its own Try so a failure does not stop the steps after it.
        Try
            Dim p As Integer = mDeep.Surcharges.Count - 1
            j = 0
            StageArrayUtils.Recheck_SurchargeXY(mDeep.Surcharges, mf, mDeep.Stages(j), mDeep, mSoil)
        Catch ex As Exception
        End Try

        Try
            For j = 0 To mDeep.Surcharges.Count - 1
                If mDeep.Surcharges(j).IsSurface Then
                    SummaryTableBuilder.AdjustSurfaceSurcharge(mDeep.Surcharges(j), mDeep.Stages(), mDeep)
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            SummaryTableBuilder.Remove_BAD_SurfaceSurcharges(mDeep.Surcharges, mDeep)
        Catch ex As Exception
        End Try

        Try
            Dim p As Integer = mDeep.LineLoads.Count - 1
            ' Both branches check line loads against stage 0.
            If (mDeep.UseRightWall) = False Then
                j = 0
                Recheck_LineLoadXY(mDeep.LineLoads, mf, mDeep.Stages(j), mDeep)
            Else
                j = 0
                Recheck_LineLoadXY(mDeep.LineLoads, mf, mDeep.Stages(j), mDeep)
            End If


        Catch ex As Exception
        End Try

        Try
            For j = 0 To mDeep.LineLoads.Count - 1
                If mDeep.LineLoads(j).IsSurface Then
                    SummaryTableBuilder.AdjustSurfaceLineLoad(mDeep.LineLoads(j), mDeep.Stages(), mDeep)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub


    Public Sub Recheck_StageCoord(ByRef oStages As List(Of StageSettings), ByVal projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef mDeep As SummaryTableBuilder.DesignSection)
        Dim r As Integer = oStages.Count - 1
        Dim i As Integer
        Dim j As Integer = 0
        Dim k As Integer = 0


        Dim LeftX = projectInfo.Left

        For j = 0 To r
OnceMore:
            ' After each deletion the scan restarts at the first point of the same stage, because
            ' the array has shrunk and indexes have shifted.
            For i = 0 To oStages.Item(j).LeftSurface.GetUpperBound(0)

                ' Interior points left of the boundary are deleted by shifting later points down
                ' and dropping the last slot. The first and last points are never deleted; for
                ' example, LeftX 0 with X = -10, -5, 3, 20 becomes 0, 3, 20.
                If oStages.Item(j).LeftSurface(i).X < LeftX And i > 0 And i < oStages.Item(j).LeftSurface.GetUpperBound(0) Then
                    For k = i To oStages.Item(j).LeftSurface.GetUpperBound(0) - 1
                        oStages.Item(j).LeftSurface(k).X = oStages.Item(j).LeftSurface(k + 1).X
                        oStages.Item(j).LeftSurface(k).Y = oStages.Item(j).LeftSurface(k + 1).Y
                    Next k

                    ReDim Preserve oStages.Item(j).LeftSurface(0 To oStages.Item(j).LeftSurface.GetUpperBound(0) - 1)

                    GoTo OnceMore
                ElseIf oStages.Item(j).LeftSurface(i).X < LeftX And i = 0 Then
                    oStages.Item(j).LeftSurface(i).X = LeftX
                End If

                If oStages.Item(j).LeftSurface(i).X > LeftX And i = 0 Then
                    oStages.Item(j).LeftSurface(i).X = LeftX
                End If


            Next i
        Next j
    End Sub


    Public Sub Recheck_LineLoadXY(ByRef LineLoads As List(Of LineLoads.LineLoad), ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Stage As StageSettings, ByRef mDeep As SummaryTableBuilder.DesignSection)
        Dim i As Integer
        Dim drX As Double, endX As Double
        ' The valid range runs from the first to the last surface point; these reads sit outside
        ' the Try.
        drX = Stage.LeftSurface(0).X
        endX = Stage.LeftSurface(Stage.LeftSurface.GetUpperBound(0)).X
OnceMore:
        Try
            ' After each removal the backward scan restarts from the new end: with range 0 to 50,
            ' loads at 10, 60 and -5 leave only the one at 10.
            For i = LineLoads.Count - 1 To 0 Step -1
                If LineLoads(i).XPosition < drX Or LineLoads(i).XPosition > endX Then
                    LineLoads.RemoveAt(i)
                    GoTo OnceMore
                End If
            Next i
        Catch ex As Exception
        End Try

    End Sub


    Sub OpenDefaultCompany(ByRef Deeps() As SummaryTableBuilder.DesignSection, ByRef openas As Boolean)
        Call SettingsManager.ReadSettingsFromFile(openas)
    End Sub
#End Region

#End Region
End Module
