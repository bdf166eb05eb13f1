Partial Friend Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Walks the points of trial line x one index at a time. Each point is moved through
        ''' AUTO_MovePointsFollowSurface and the line is re-analysed with AnalyzeSlopeStabilityCase.
        ''' The move is kept when the rounded factor falls below the last accepted one, and the
        ''' point is restored otherwise. Each new lowest result, with its slices and nail forces,
        ''' goes into j. The search stops at the iteration cap, or earlier when the gain is below
        ''' a_DistanceCheck and all predicted movements are within tolerance. w is the reference
        ''' line used for the wrap-around and the extrapolation, and y picks the form's temporary
        ''' surface slot.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilityAutoSpecificFollowSurface(ByRef a As Integer, ByRef b As SummaryTableBuilder.DesignSection, ByRef c As SoilCodeDefaults.SoilCodeSet, ByRef d As Integer, ByRef e As BoringHelpers.Boring, ByRef f As List(Of EarthPressure.SoilLayer2), ByRef g As SlopeSearchSettings, ByRef h As Integer, ByRef i As SlipPoint(,), ByRef j As SlopeAnalysis, ByRef k As Windows.Forms.TextBox, ByRef l As Integer, ByRef m As Boolean, ByRef n() As Double, ByRef o() As Double, ByRef p As Boolean, ByRef q As Double, ByRef r As Double, ByRef s As HelixPile.FormMainNew, ByRef t As FileUtilities.LogFile, ByRef u As Boolean, ByRef v As CountryLookup.ProjectModel, ByRef w As SurfaceLineModule.SurfaceLine, ByRef x As SurfaceLineModule.SurfaceLine, Optional ByVal y As Integer = -1)

            ' Passed by reference into AnalyzeSlopeStabilityCase and CallSoilNailMobilization,
            ' which may set it. This method only forwards it.
            Dim a_OversizeDangerSoilNail As Boolean

            Dim a_DeltaY As Double

            Dim a_DidChangeDepth As Boolean

            Dim a_LineStep As Integer

            Dim a_deltaDx, a_deltaDy As Double

            Dim a_PointBeforeMove As GraphDrawing2.DataPoint

            Dim a_IterationStep As Integer = BinaryResources.GetInt(1)


            ' The two zone boundary points come from the settings' block points and are ordered
            ' below so that PT1 holds the smaller X. They are used only as zone bounds for
            ' CallSoilNailMobilization.
            Dim a_ZoneBoundaryPT1 As GraphDrawing2.DataPoint
            a_ZoneBoundaryPT1 = New GraphDrawing2.DataPoint

            Dim a_ZoneBoundaryPT2 As GraphDrawing2.DataPoint
            a_ZoneBoundaryPT2 = New GraphDrawing2.DataPoint

            Dim a_BestPT As GraphDrawing2.DataPoint
            a_BestPT = New GraphDrawing2.DataPoint

            a_ZoneBoundaryPT1.X = g.BlockPointStart.X
            a_ZoneBoundaryPT1.Y = g.BlockPointStart.Y

            a_ZoneBoundaryPT2.X = g.BlockPointEnd.X
            a_ZoneBoundaryPT2.Y = g.BlockPointEnd.Y

            ' Example: with BlockPointStart.X = 12 and BlockPointEnd.X = 5, PT1 becomes the end
            ' point (X = 5) and PT2 becomes the start point (X = 12).
            If g.BlockPointEnd.X < g.BlockPointStart.X Then

                a_ZoneBoundaryPT2.X = g.BlockPointStart.X
                a_ZoneBoundaryPT2.Y = g.BlockPointStart.Y

                a_ZoneBoundaryPT1.X = g.BlockPointEnd.X
                a_ZoneBoundaryPT1.Y = g.BlockPointEnd.Y

            End If

            Dim a_it As GraphDrawing2.DataPoint
            a_it = New GraphDrawing2.DataPoint

            Dim a_err_it As GraphDrawing2.DataPoint
            a_err_it = New GraphDrawing2.DataPoint

            ' Forwarded to BaseSliceChecksAreProper when each trial result is validated.
            Dim a_undrained As Boolean = (BinaryResources.GetInt(0) <> 0)

            Dim a_FS_Message As String

            Dim a_SoilNailAtSlipSurface As SurfaceLineModule.SurfaceLine
            a_SoilNailAtSlipSurface = New SurfaceLineModule.SurfaceLine

            ' Counts the improvements written to text box k. Once the count passes
            ' a_SlopeStabilityDamp, the box is cleared and counting restarts, so the progress text
            ' stays short.
            Dim a_SlopeStabilityIterationCount As Integer = BinaryResources.GetInt(1)
            Dim a_SlopeStabilityDamp As Integer = BinaryResources.GetInt(21)


            ' a_SD_lowest is the best factor already copied into j. a_SD_previous is the last
            ' accepted factor, and every trial move is compared against it.
            Dim a_SD_lowest As Double = BinaryResources.GetDouble(320)
            Dim a_SD_previous As Double = BinaryResources.GetDouble(320)

            Dim a_SD As Double
            ' Baseline factor. The block after the loop uses it to roll j back if the search ended
            ' above it.
            Dim a_SD_Initial As Double = BinaryResources.GetDouble(86)

            ' Snapshot of this analysis before any move. It is filled only when a result already
            ' exists, and it is restored into j at the end.
            Dim a_CoverDS As SlopeAnalysis
            a_CoverDS = New SlopeAnalysis


            Dim a_Use_Transshipment_Slope As Boolean = (BinaryResources.GetInt(1) <> 0)

            ' An existing result seeds all three factor trackers, so a move must beat the current
            ' surface to count. The rollback flag is also reassigned and the snapshot is taken.
            If Me.HasResult = True Then
                a_SD_lowest = Me.FactorOfSafety
                a_SD_previous = a_SD_lowest
                a_SD_Initial = a_SD_lowest
                a_Use_Transshipment_Slope = (BinaryResources.GetInt(0) <> 0)
                Me.CopyTo(a_CoverDS)
                Me.CopySlicesTo(a_CoverDS)
            End If


            Dim a_After As SurfaceLineModule.SurfaceLine
            a_After = New SurfaceLineModule.SurfaceLine
            ' The tolerance for the slice checks is the force tolerance scaled by a resource
            ' constant. Math.Max keeps it from falling below the floor constant, which also serves
            ' as a_DistanceCheck.
            Dim a_DRZ As Double = g.ForceTolerance / BinaryResources.GetDouble(88)
            a_DRZ = Math.Max(a_DRZ, BinaryResources.GetDouble(240))
            ' The active and passive areas go by reference into every case analysis and nail
            ' mobilization call, so those calls may update them.
            Dim a_A_act As Double = g.A_act 'aktivna površina
            Dim a_A_pas As Double = g.PassiveArea 'pasivna površina
            Dim a_AddedNailNextAnalysis As Boolean

            Dim a_applied_Force As SlipPoint
            a_applied_Force = New SlipPoint

            'smer analize
            Dim a_dXdir(BinaryResources.GetInt(20) - 1) As Integer
            ' AUTO_SetDirectionVectors fills the trial directions. AUTO_MovePointsFollowSurface
            ' reads them together with step counter a_StepI.
            Dim a_dYdir(BinaryResources.GetInt(20) - 1) As Integer
            AUTO_SetDirectionVectors(a_dXdir, a_dYdir)

            'priprava vektorja dX,dY
            Dim a_PredictedSurfaceMovementdX() As Double
            Dim a_PredictedSurfaceMovementdY() As Double
            ' Each point of x gets its own predicted movement in dX and dY, sized from the upper
            ' bound of x.Points. The settings seed these values through AUTO_PassInitialDeltas.
            Dim a_GsEnd As Integer = x.Points.GetUpperBound(BinaryResources.GetInt(1))
            ReDim a_PredictedSurfaceMovementdX((a_GsEnd + BinaryResources.GetInt(0)) - 1)
            ReDim a_PredictedSurfaceMovementdY((a_GsEnd + BinaryResources.GetInt(0)) - 1)
            AUTO_PassInitialDeltas(a_PredictedSurfaceMovementdX, a_PredictedSurfaceMovementdY, g)
            a_PredictedSurfaceMovementdY(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            a_PredictedSurfaceMovementdY(a_GsEnd) = BinaryResources.GetDouble(8)


            Dim a_endSurfaceLineIndex As Integer
            Dim a_startSurfaceLineIndex As Integer
            Dim a_Chck As Integer = BinaryResources.GetInt(0)
            Dim a_StepI As Integer = BinaryResources.GetInt(1)
            Dim a_AllowX As Boolean
            Dim a_AllowY As Boolean

            Dim a_DistanceCheck As Double = BinaryResources.GetDouble(240)
            ' The walk is clamped against the bound of w, while a_GsEnd comes from x. The two
            ' lines are assumed to have matching point counts.
            a_endSurfaceLineIndex = w.Points.GetUpperBound(BinaryResources.GetInt(1))
            Dim a_DS_change As Double
            Dim a_tolerance As Double = BinaryResources.GetDouble(16)

            ' d chooses the walk direction. For -1 the index starts at -1 and rises by a_Chck. For
            ' the other case it starts past the end index and falls by 1 each step. Any other d
            ' leaves a_LineStep at 0 and a_Chck at its initial value.
            Select Case d
                Case -1
                    a_LineStep = -1
                    a_Chck = BinaryResources.GetInt(0)
                Case BinaryResources.GetInt(0)
                    a_LineStep = a_endSurfaceLineIndex + BinaryResources.GetInt(0)
                    a_Chck = -1
            End Select
            a_startSurfaceLineIndex = a_LineStep
            a_StepI = BinaryResources.GetInt(17)


            ' The iteration cap is the larger of a resource minimum and the settings'
            ' AUTO_MaxIter.
            Dim a_DeltaXYT As Integer = Math.Max(BinaryResources.GetInt(1382), g.AUTO_MaxIter)


            Dim a_MaxTimeInSeconds As Integer = BinaryResources.GetInt(65)
            Dim a_StartTime As Date = Now



            Dim a_CurrentTimeStep As Integer = BinaryResources.GetInt(1)

            ' Each pass moves at most one point. The first pass moves nothing: it only evaluates
            ' the starting line, because a_MovePoint is False then.
            For a_IterationStep = BinaryResources.GetInt(1) To a_DeltaXYT Step BinaryResources.GetInt(0)

                ' An exception in one pass is caught at the end of the pass, so the search simply
                ' goes on with the next iteration.
                Try

                    a_DidChangeDepth = (BinaryResources.GetInt(1) <> 0)

                    Dim a_MovePoint As Boolean = (a_IterationStep > BinaryResources.GetInt(1))
                    Dim a_NextLine As Boolean = a_MovePoint

                    Do

                        If a_MovePoint = True Then

                            ' Picks the next point when a_NextLine is set, then lets the mover try
                            ' steps until it disallows further X movement or a_StepI reaches its
                            ' limit.
                            Do

                                If a_NextLine = True Then

                                    ' Advances the index and clamps it, so direction -1 never
                                    ' passes a_endSurfaceLineIndex and the other direction never
                                    ' drops below the start index.
                                    a_LineStep += a_Chck

                                    Select Case d
                                        Case -1

                                            a_LineStep = Math.Min(a_LineStep, a_endSurfaceLineIndex)

                                        Case BinaryResources.GetInt(0)

                                            a_LineStep = Math.Max(a_LineStep, BinaryResources.GetInt(1))
                                    End Select

                                    ' The step sizes are the magnitudes of this point's predicted
                                    ' movements after AUTO_ReturnNormalDelta. The two end points
                                    ' get a fixed vertical step.
                                    a_deltaDx = Math.Abs(AUTO_ReturnNormalDelta(a_PredictedSurfaceMovementdX(a_LineStep)))
                                    a_deltaDy = Math.Abs(AUTO_ReturnNormalDelta(a_PredictedSurfaceMovementdY(a_LineStep)))

                                    If a_LineStep = BinaryResources.GetInt(1) Or a_LineStep = a_GsEnd Then
                                        a_deltaDy = BinaryResources.GetDouble(8)
                                    End If

                                    a_PointBeforeMove = x.Points(a_LineStep)

                                End If
                                ' After a retry that entered with a_NextLine False, the same point
                                ' is kept once. From then on each inner pass advances to a new
                                ' point.
                                a_NextLine = True

                                Do

                                    ' Reset before each call, because the mover reports by
                                    ' reference whether another X attempt is allowed.
                                    a_AllowX = (BinaryResources.GetInt(1) <> 0)

                                    Call AUTO_MovePointsFollowSurface(x, b, a, a_LineStep, a_deltaDx, a_deltaDy, g, a_dXdir, a_dYdir, a_StepI, a_AllowX, n, o, a_PointBeforeMove, (BinaryResources.GetInt(1) <> 0), BinaryResources.GetDouble(8), (BinaryResources.GetInt(1) <> 0), BinaryResources.GetDouble(8))

                                Loop While a_AllowX = True AndAlso a_StepI < BinaryResources.GetInt(19)

                                ' When the mover refuses further X movement, the line as it now
                                ' stands is analysed below.
                                If a_AllowX = False Then Exit Do

                                ' If movement is still allowed but the walk has reached its end
                                ' index, the pass is abandoned and the next For iteration begins.
                                Select Case d
                                    Case -1

                                        If a_LineStep = a_endSurfaceLineIndex Then
                                            Continue For
                                        End If
                                    Case BinaryResources.GetInt(0)

                                        If a_LineStep = 0 Then
                                            Continue For
                                        End If
                                End Select
                            Loop

                        End If


                        ' Reset before each analysis, because AnalyzeSlopeStabilityCase and the
                        ' nail mobilization may set it.
                        a_AddedNailNextAnalysis = (BinaryResources.GetInt(1) <> 0)
                        Dim a_FS_result As Integer = AnalyzeSlopeStabilityCase(a, b, c, d, e, f, g, a_applied_Force, a_DeltaY, h, l, n, o, m, a_it, a_err_it, a_A_act, a_A_pas, x, p, q, r, BinaryResources.GetDouble(9), a_AddedNailNextAnalysis, a_BestPT, a_OversizeDangerSoilNail, (BinaryResources.GetInt(0) <> 0), t, u, v.Walls, v)

                        If Me.HasResult = True Then
                            ' A result whose slices fail the checks at tolerance a_DRZ is
                            ' discarded as though the analysis had failed.
                            If Me.BaseSliceChecksAreProper(Me.Slices, a_DRZ, b.ProjectInfo, a_undrained) = False Then
                                Me.HasResult = (BinaryResources.GetInt(1) <> 0)
                            End If
                        End If

                        If a_FS_result < BinaryResources.GetInt(1) Then
                            Me.HasResult = (BinaryResources.GetInt(1) <> 0)
                        End If

                        If Me.HasResult = True Then

                            ' For an accepted case the stage flag is set, and the soil-nail
                            ' mobilization is recomputed for this slip surface before the factor
                            ' is compared.
                            a_SD = Me.FactorOfSafety
                            b.Walls(BinaryResources.GetInt(1)).Stages(a).co = (BinaryResources.GetInt(0) <> 0)
                            Call CallSoilNailMobilization(a, b, c, d, e, f, g, a_applied_Force, a_DeltaY, h, l, n, o, m, a_ZoneBoundaryPT1, a_ZoneBoundaryPT2, a_A_act, a_A_pas, a_SoilNailAtSlipSurface, p, q, r, a_AddedNailNextAnalysis, a_BestPT, a_OversizeDangerSoilNail, t, u, v)

                            ' Both factors are rounded to the same number of resource digits
                            ' first. A gain smaller than that precision counts as no improvement,
                            ' and the point is then restored.
                            If Math.Round(a_SD, BinaryResources.GetInt(19)) < Math.Round(a_SD_previous, BinaryResources.GetInt(19)) Then
                                a_DS_change = Math.Abs(a_SD - a_SD_previous)

                                ' The status message is joined in array index order from decoded
                                ' text parts, stage index a and the rounded factor. It is stored
                                ' in UnitConversions.ProjectName and appended to k.
                                Dim a_FS_MessageParts(BinaryResources.GetInt(16) - 1) As String
                                a_FS_MessageParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58268)
                                a_FS_MessageParts(BinaryResources.GetInt(0)) = CStr(a)
                                a_FS_MessageParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59912)
                                a_FS_MessageParts(BinaryResources.GetInt(2)) = CStr(Math.Round(a_SD, BinaryResources.GetInt(15)))
                                a_FS_MessageParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 63227)
                                a_FS_Message = String.Concat(a_FS_MessageParts)

                                UnitConversions.ProjectName = a_FS_Message

                                a_SD_previous = a_SD
                                ' The display updates have their own Try, so a UI failure cannot
                                ' cancel an accepted improvement.
                                Try
                                    a_SlopeStabilityIterationCount = a_SlopeStabilityIterationCount + BinaryResources.GetInt(0)
                                    If a_SlopeStabilityIterationCount > a_SlopeStabilityDamp Then
                                        If k IsNot Nothing Then k.Text = ""
                                        a_SlopeStabilityIterationCount = BinaryResources.GetInt(1)
                                    End If

                                    UnitConversions.Update_TXTbox(k, a_FS_Message)

                                    If s IsNot Nothing Then

                                        ' A y below the threshold uses the form's default
                                        ' temporary surface, which is refreshed only after the
                                        ' time budget is spent. Otherwise slot y is updated.
                                        If y < BinaryResources.GetInt(1) Then
                                            s.SetTemporarySurfaceForAutoIteration(Me)
                                            If GeometryHelpers.TimeFromStartExceedsLimit(a_StartTime, a_MaxTimeInSeconds) Then
                                                s.Refresh()
                                            End If
                                        Else
                                            s.SetTemporarySurfaceForAutoIteration(Me, y)
                                        End If
                                    End If
                                Catch ex As Exception


                                End Try

                                Dim a_DepthChanged As Boolean = (BinaryResources.GetInt(0) <> 0)

                                ' Each new lowest factor is copied into j together with its slices
                                ' and nail forces. DR_Side records the search direction for
                                ' CopySlidingSurfaceResultsToDS.
                                If a_SD <= a_SD_lowest Then

                                    a_SD_lowest = a_SD

                                    Me.CopyTo(j)
                                    Me.CopySlicesTo(j)

                                    Call Me.CopySoilNailForceToSoilNails(a, Me, b)
                                    j.DR_Side = d
                                End If

                                If a_IterationStep = 0 Then Continue For

                                ' Convergence: the gain is below a_DistanceCheck and
                                ' AUTO_DXiCheckTolerance finds every predicted movement within
                                ' a_tolerance. The result is then finalised in both Me and j,
                                ' written to the design section, and the search ends.
                                If a_DS_change < a_DistanceCheck Then

                                    If AUTO_DXiCheckTolerance(a_PredictedSurfaceMovementdX, a_PredictedSurfaceMovementdY, a_tolerance) = True Then
                                        a_DidChangeDepth = (BinaryResources.GetInt(0) <> 0)

                                        Me.HasResult = (BinaryResources.GetInt(0) <> 0)
                                        j.HasResult = (BinaryResources.GetInt(0) <> 0)

                                        j.FactorOfSafety = a_SD
                                        Me.FactorOfSafety = a_SD

                                        CopySlidingSurfaceResultsToDS(j, a, b)

                                        If y < BinaryResources.GetInt(1) AndAlso s IsNot Nothing Then
                                            s.Refresh()
                                        End If

                                        Exit For

                                    End If


                                    If a_DepthChanged = False Then

                                        ' Shrinks this point's predicted movement by a resource
                                        ' factor, so that small gains lead to smaller future steps
                                        ' at this point.
                                        a_PredictedSurfaceMovementdX(a_LineStep) *= BinaryResources.GetDouble(234)
                                        a_PredictedSurfaceMovementdY(a_LineStep) *= BinaryResources.GetDouble(234)

                                    End If
                                End If

                                If a_DepthChanged = True Then

                                    ' Grows each prediction still above tolerance by the real
                                    ' displacement. Example: a predicted dX of 0.5 with the point
                                    ' moved from X = 3.0 to X = 3.2 becomes 0.7.
                                    If a_PredictedSurfaceMovementdX(a_LineStep) > a_tolerance Then
                                        a_PredictedSurfaceMovementdX(a_LineStep) += Math.Abs(x.Points(a_LineStep).X - a_PointBeforeMove.X)
                                    End If

                                    If a_PredictedSurfaceMovementdY(a_LineStep) > a_tolerance Then
                                        a_PredictedSurfaceMovementdY(a_LineStep) += Math.Abs(x.Points(a_LineStep).Y - a_PointBeforeMove.Y)
                                    End If

                                End If

                                ' Resets the step counter so that the next point starts its trial
                                ' steps afresh.
                                a_StepI = BinaryResources.GetInt(1)

                                ' At the last index of the walk, the index is reset outside the
                                ' range, so the next increment starts a new sweep from the first
                                ' point.
                                Select Case d
                                    Case -1
                                        If a_LineStep = a_GsEnd Then
                                            a_LineStep = -1
                                        End If

                                    Case BinaryResources.GetInt(0)

                                        If a_LineStep = 0 Then
                                            a_LineStep = a_GsEnd + BinaryResources.GetInt(0)
                                        End If
                                End Select

                                Continue For
                            End If

                            If a_IterationStep = 0 Then Continue For

                            ' No improvement or a failed case: the point goes back to where it was
                            ' before this move.
                            x.Points(a_LineStep) = a_PointBeforeMove

                            ' When the mover used up every step without a gain, this point's
                            ' predicted movement is scaled by another resource factor.
                            If a_StepI = BinaryResources.GetInt(19) Then
                                a_PredictedSurfaceMovementdX(a_LineStep) *= BinaryResources.GetDouble(17)
                                a_PredictedSurfaceMovementdY(a_LineStep) *= BinaryResources.GetDouble(17)
                            End If

                        ElseIf a_IterationStep = 0 Then
                            Continue For
                        End If

                        ' While steps remain, the same point is tried again: a_NextLine False
                        ' skips the index advance.
                        If a_StepI <> BinaryResources.GetInt(19) Then
                            a_MovePoint = True
                            a_NextLine = False
                            Continue Do
                        End If

                        a_CurrentTimeStep = a_CurrentTimeStep + BinaryResources.GetInt(0)

                        ' a_AllowY takes a different constant when the walk wraps back to its
                        ' start. The extrapolation below runs only when a_AllowY is True.
                        a_AllowY = (BinaryResources.GetInt(1) <> 0)

                        Select Case d
                            Case -1
                                If a_LineStep = a_endSurfaceLineIndex Then
                                    'če smo dosegli konec z analizo nadaljujemo pri prvotnem začetku
                                    a_LineStep = a_startSurfaceLineIndex
                                    a_AllowY = (BinaryResources.GetInt(0) <> 0)
                                End If

                            Case BinaryResources.GetInt(0)

                                If a_LineStep = 0 Then
                                    a_LineStep = a_startSurfaceLineIndex
                                    a_AllowY = (BinaryResources.GetInt(0) <> 0)
                                End If
                        End Select


                        If a_AllowY = True Then

                            ' AUTO_ExtrapolateSurface builds a_After from w and x. The analysis is
                            ' rerun only when that build succeeds.
                            If AUTO_ExtrapolateSurface(w, x, a_After, n, o) = True Then
                                a_FS_result = AnalyzeSlopeStabilityCase(a, b, c, d, e, f, g, a_applied_Force, a_DeltaY, h, l, n, o, m, a_it, a_err_it, a_A_act, a_A_pas, a_After, p, q, r, BinaryResources.GetDouble(9), a_AddedNailNextAnalysis, a_BestPT, a_OversizeDangerSoilNail, (BinaryResources.GetInt(0) <> 0), t, u, v.Walls, v)


                                If a_FS_result < BinaryResources.GetInt(1) Then
                                    Me.HasResult = (BinaryResources.GetInt(1) <> 0)
                                End If


                                If Me.HasResult = True AndAlso Me.FactorOfSafety < a_SD_previous Then

                                    a_SD = Me.FactorOfSafety
                                    a_SD_previous = Me.FactorOfSafety
                                    a_SD_lowest = a_SD_previous

                                    Call CallSoilNailMobilization(a, b, c, d, e, f, g, a_applied_Force, a_DeltaY, h, l, n, o, m, a_ZoneBoundaryPT1, a_ZoneBoundaryPT2, a_A_act, a_A_pas, a_SoilNailAtSlipSurface, p, q, r, a_AddedNailNextAnalysis, a_BestPT, a_OversizeDangerSoilNail, t, u, v)


                                    If a_SD <= a_SD_lowest Then
                                        a_SD_lowest = a_SD
                                        Copy(Me, j)
                                        CopySlices(Me, j)
                                        Call Me.CopySoilNailForceToSoilNails(a, Me, b)
                                        j.DR_Side = d
                                    End If
                                    ' The accepted extrapolated line replaces x. The Copy call
                                    ' with x and w below runs whether or not the extrapolation was
                                    ' accepted.
                                    a_After.Copy(a_After, x)
                                End If
                            End If
                            x.Copy(x, w)


                        End If

                        ' Leaves the one-shot Do, and the For moves on to its next pass.
                        a_StepI = BinaryResources.GetInt(1)
                        Exit Do
                    Loop

                Catch ex As Exception

                End Try


            Next
            ' Rollback. With a result, j is reverted to the snapshot only if it ended above the
            ' initial factor. Without a result, the snapshot is restored into j and Me takes the
            ' initial factor.
            If a_Use_Transshipment_Slope = True Then

                If Me.HasResult = True Then

                    If j.FactorOfSafety > a_SD_Initial Then

                        j.FactorOfSafety = a_SD_Initial
                        a_CoverDS.CopyTo(j)
                        a_CoverDS.CopySlicesTo(j)
                        Exit Sub
                    End If
                Else
                    a_CoverDS.CopyTo(j)
                    a_CoverDS.CopySlicesTo(j)
                    Me.FactorOfSafety = a_SD_Initial
                    Me.HasResult = (BinaryResources.GetInt(0) <> 0)

                End If
            End If
        End Sub


        ''' <summary>
        ''' Copies this analysis and its slices into a and its nail forces into stage b, and the
        ''' stage flag takes HasResult. The stage's WallSpacing point is then placed from the end
        ''' slices. Slices must be filled, because both its first and last elements are read.
        ''' </summary>
        Public Sub CopySlidingSurfaceResultsToDS(ByRef a As SlopeAnalysis, ByRef b As Integer, ByRef c As SummaryTableBuilder.DesignSection)
            Me.CopyTo(a)
            Me.CopySlicesTo(a)

            Call Me.CopySoilNailForceToSoilNails(b, Me, c)
            c.Walls(BinaryResources.GetInt(1)).Stages(b).co = Me.HasResult


            Dim VedenjeTla_D As Double
            VedenjeTla_D = BinaryResources.GetDouble(85)

            ' The ground offset added to the Y coordinate depends on the unit system: a value
            ' above the threshold selects the other constant.
            If c.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                VedenjeTla_D = BinaryResources.GetDouble(43)
            End If


            ' DR_Side -1 places X relative to the last slice's RightX, and the other direction
            ' relative to the first slice's LeftX. Y is the higher end head plus the offset, so
            ' RightHead 4.0 and LeftHead 6.5 give 6.5 + VedenjeTla_D.
            Select Case Me.DR_Side
                Case -1
                    c.Walls(BinaryResources.GetInt(1)).Stages(b).WallSpacing.X = Me.Slices(Me.Slices.GetUpperBound(BinaryResources.GetInt(1))).RightX - BinaryResources.GetDouble(1) * (Me.Slices(Me.Slices.GetUpperBound(BinaryResources.GetInt(1))).RightX - (-Me.Slices(BinaryResources.GetInt(1)).LeftX))
                    c.Walls(BinaryResources.GetInt(1)).Stages(b).WallSpacing.Y = Math.Max(Me.Slices(Me.Slices.GetUpperBound(BinaryResources.GetInt(1))).RightHead, Me.Slices(BinaryResources.GetInt(1)).LeftHead) + VedenjeTla_D
                Case BinaryResources.GetInt(0)
                    c.Walls(BinaryResources.GetInt(1)).Stages(b).WallSpacing.X = Me.Slices(BinaryResources.GetInt(1)).LeftX + BinaryResources.GetDouble(1) * (Me.Slices(Me.Slices.GetUpperBound(BinaryResources.GetInt(1))).RightX - (-Me.Slices(BinaryResources.GetInt(1)).LeftX))
                    c.Walls(BinaryResources.GetInt(1)).Stages(b).WallSpacing.Y = Math.Max(Me.Slices(Me.Slices.GetUpperBound(BinaryResources.GetInt(1))).RightHead, Me.Slices(BinaryResources.GetInt(1)).LeftHead) + VedenjeTla_D
            End Select


        End Sub


        ''' <summary>
        ''' Sequential multiple search. AutoSearchSetInitial fills a_DS_List, and
        ''' ShouldUseSurfaceFollowingMethod picks one method for all candidates. Each candidate's
        ''' LeftSlipData writes its result into its RightSlipData, using that candidate's own ground
        ''' and water lines.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilityAutomaticIterationMultipleSearch(ByRef a As Integer, ByRef b As SummaryTableBuilder.DesignSection, ByRef c As SoilCodeDefaults.SoilCodeSet, ByRef d As Integer, ByRef e As BoringHelpers.Boring, ByRef f As List(Of EarthPressure.SoilLayer2), ByRef g As SlopeSearchSettings, ByRef h As Integer, ByRef i As SlipPoint(,), ByRef j As SlopeAnalysis, ByRef k As Windows.Forms.TextBox, ByRef l As Integer, ByRef m As Boolean, ByRef n() As Double, ByRef o() As Double, ByRef p As Boolean, ByRef q As Double, ByRef r As Double, ByRef s As HelixPile.FormMainNew, ByRef t As FileUtilities.LogFile, ByRef u As Boolean, ByRef v As CountryLookup.ProjectModel)
            Me.StatusText = TextDecoder.Decode("", 60410)

            Dim a_n_it As Integer = BinaryResources.GetInt(15)

            Dim a_DS_List As List(Of NailAnalysisContext)
            a_DS_List = New List(Of NailAnalysisContext)

            Me.AutoSearchSetInitial(a_DS_List, a_n_it, a, b, c, d, e, f, g, h, i, j, k, l, m, n, o, p, q, r, t, u, v, s, (BinaryResources.GetInt(1) <> 0))

            If Not Me.ShouldUseSurfaceFollowingMethod(n, o, g, BinaryResources.GetDouble(373)) Then
                For a_s As Integer = BinaryResources.GetInt(1) To a_DS_List.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Call a_DS_List(a_s).LeftSlipData.AnalyzeSlopeStabilityAutoSpecific(a, b, c, d, e, f, g, h, i, a_DS_List(a_s).RightSlipData, k, l, m, n, o, p, q, r, s, t, u, v, a_DS_List(a_s).GroundSurface, a_DS_List(a_s).WaterSurface, -1)
                Next
            Else
                For a_s As Integer = BinaryResources.GetInt(1) To a_DS_List.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Call a_DS_List(a_s).LeftSlipData.AnalyzeSlopeStabilityAutoSpecificFollowSurface(a, b, c, d, e, f, g, h, i, a_DS_List(a_s).RightSlipData, k, l, m, n, o, p, q, r, s, t, u, v, a_DS_List(a_s).GroundSurface, a_DS_List(a_s).WaterSurface, -1)
                Next
            End If


            ' Only candidates with a result qualify, and a candidate wins only with a strictly
            ' lower factor, so the earlier one wins a tie. Example: 1.4, 1.2 without a result, and
            ' 1.25 picks the candidate with 1.25.
            Dim a_best As Integer = -1
            Dim a_lag_SD As Double
            a_lag_SD = BinaryResources.GetDouble(88)

            For a_s As Integer = BinaryResources.GetInt(1) To a_DS_List.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)


                If a_DS_List(a_s).RightSlipData.HasResult = True Then


                    If a_DS_List(a_s).RightSlipData.FactorOfSafety < a_lag_SD Then
                        a_best = a_s
                        a_lag_SD = a_DS_List(a_s).RightSlipData.FactorOfSafety
                    End If

                End If

            Next

            ' If no candidate qualifies, j keeps its previous content, and the summary below is
            ' still written from it.
            If a_best >= BinaryResources.GetInt(1) Then
                a_DS_List(a_best).RightSlipData.CopySlidingSurfaceResultsToDS(j, a, b)
            End If

            Call Me.SetSlopeStabilityResultsForDS(b, a, g, j)

        End Sub


        ''' <summary>
        ''' Threaded multiple search. Candidates go in the shared SlopeCandidates field so the task
        ''' lambdas can reach them. Each candidate's nails are set up, its sliding mass is
        ''' initialised, and it receives this analysis's constraints before any task starts.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilityAutomaticIterationMultipleSearchWithTreading(ByRef a As Integer, ByRef b As SummaryTableBuilder.DesignSection, ByRef c As SoilCodeDefaults.SoilCodeSet, ByRef d As Integer, ByRef e As BoringHelpers.Boring, ByRef f As List(Of EarthPressure.SoilLayer2), ByRef g As SlopeSearchSettings, ByRef h As Integer, ByRef i As SlipPoint(,), ByRef j As SlopeAnalysis, ByRef k As Windows.Forms.TextBox, ByRef l As Integer, ByRef m As Boolean, ByRef n() As Double, ByRef o() As Double, ByRef p As Boolean, ByRef q As Double, ByRef r As Double, ByRef s As HelixPile.FormMainNew, ByRef t As FileUtilities.LogFile, ByRef u As Boolean, ByRef v As CountryLookup.ProjectModel)
            Me.StatusText = TextDecoder.Decode("", 60062)

            Dim a_n_it As Integer = BinaryResources.GetInt(15)

            SlopeCandidates = New List(Of NailAnalysisContext)

            Me.AutoSearchSetInitial(SlopeCandidates, a_n_it, a, b, c, d, e, f, g, h, i, j, k, l, m, n, o, p, q, r, t, u, v, s, (BinaryResources.GetInt(0) <> 0))


            For Each DS_list_Item In SlopeCandidates
                SoilNails_SetElementsAll(DS_list_Item.DesignSet)
                Call DS_list_Item.LeftSlipData.InitializeDesignSectionAndSlidingMass(a, DS_list_Item.DesignSet, DS_list_Item.Obstructions, DS_list_Item.Geometry, DS_list_Item.ProjectOptions, m, p, DS_list_Item.Options, v, t, (BinaryResources.GetInt(1) <> 0))


                ' Every item of Me.Constraints is added to each candidate's LeftSlipData before
                ' the tasks start.
                For Each c_SoilNailItem In Me.Constraints
                    DS_list_Item.LeftSlipData.Constraints.Add(c_SoilNailItem)
                Next
            Next

            Dim TaskList As New List(Of System.Threading.Tasks.Task)


            Dim SoilNailSearchSurfaceMovementAutomatic_AUTO As Boolean

            SoilNailSearchSurfaceMovementAutomatic_AUTO = Me.ShouldUseSurfaceFollowingMethod(n, o, g, BinaryResources.GetDouble(373))


            ' One task per candidate. a_SetIndex is declared inside the loop body, so each lambda
            ' sees its own iteration's index.
            For a_s As Integer = BinaryResources.GetInt(1) To SlopeCandidates.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                Dim a_SetIndex As Integer = a_s
                TaskList.Add(System.Threading.Tasks.Task.Run(Sub() Me.AnalyzeCurrentSlidingSet(a_SetIndex, SoilNailSearchSurfaceMovementAutomatic_AUTO)))

            Next

            ' The watcher task runs next to the analyses, and WaitAll blocks until every analysis
            ' and the watcher have finished.
            TaskList.Add(System.Threading.Tasks.Task.Run(Sub() Me.CheckForThreadCalcsToFinish()))

            System.Threading.Tasks.Task.WaitAll(TaskList.ToArray)


            Dim a_best As Integer = -1
            Dim a_lag_SD As Double
            a_lag_SD = BinaryResources.GetDouble(88)

            ' Same selection rule as the sequential search: a strictly lower factor among
            ' candidates that have a result.
            For a_s As Integer = BinaryResources.GetInt(1) To SlopeCandidates.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                If SlopeCandidates(a_s).RightSlipData.HasResult = True Then

                    If SlopeCandidates(a_s).RightSlipData.FactorOfSafety < a_lag_SD Then
                        a_best = a_s
                        a_lag_SD = SlopeCandidates(a_s).RightSlipData.FactorOfSafety
                    End If
                End If
            Next

            If a_best >= BinaryResources.GetInt(1) Then
                SlopeCandidates(a_best).RightSlipData.CopySlidingSurfaceResultsToDS(j, a, b)
            End If

            Call Me.SetSlopeStabilityResultsForDS(b, a, g, j)


        End Sub


        ''' <summary>
        ''' Writes the summary into stage b of the design section, but only when d has a result and
        ''' the stage flag is set. The factor becomes the offset, the search centre the point, and
        ''' cr a MemberwiseClone of d, which is a shallow copy whose reference fields are shared
        ''' with d.
        ''' </summary>
        Public Sub SetSlopeStabilityResultsForDS(ByRef a As SummaryTableBuilder.DesignSection, ByRef b As Integer, ByRef c As SlopeSearchSettings, ByRef d As SlopeAnalysis)


            If d.HasResult = True Then

                If a.Walls(BinaryResources.GetInt(1)).Stages(b).co = True Then

                    a.Walls(BinaryResources.GetInt(1)).Stages(b).WallSpacing.Offset = d.FactorOfSafety
                    a.Walls(BinaryResources.GetInt(1)).Stages(b).WallSpacing.IsSelected = (BinaryResources.GetInt(0) <> 0)

                    a.Walls(BinaryResources.GetInt(1)).Stages(b).WallSpacing.X = c.CenterX

                    a.Walls(BinaryResources.GetInt(1)).Stages(b).WallSpacing.Y = c.CenterY
                    a.Walls(BinaryResources.GetInt(1)).Stages(b).cr = CType(d.MemberwiseClone(), SlopeAnalysis)

                    ' When there are enough slices, the point is replaced by scaled sums. X scales
                    ' the first LeftX plus the last RightX, so 2 and 14 give 16 times the factor.
                    ' Y scales the higher stage surface elevation plus the project top.
                    If Not d.Slices Is Nothing Then
                        If d.Slices.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                            a.Walls(BinaryResources.GetInt(1)).Stages(b).WallSpacing.X = BinaryResources.GetDouble(17) * (d.Slices(BinaryResources.GetInt(1)).LeftX + d.Slices(d.Slices.GetUpperBound(BinaryResources.GetInt(1))).RightX)
                            a.Walls(BinaryResources.GetInt(1)).Stages(b).WallSpacing.Y = BinaryResources.GetDouble(17) * (Math.Max(a.Walls(BinaryResources.GetInt(1)).Stages(b).GetSurfaceELleft(), a.Walls(BinaryResources.GetInt(1)).Stages(b).GetSurfaceELright()) + a.ProjectInfo.Top)

                        End If
                    End If

                End If

            Else
                ' Without a result, only the stage flag is changed, and the earlier summary values
                ' stay.
                a.Walls(BinaryResources.GetInt(1)).Stages(b).co = (BinaryResources.GetInt(1) <> 0)

            End If

        End Sub
        ''' <summary>
        ''' Analyses candidate a with all inputs taken from its context, and passes Nothing for the
        ''' text box and the log. An index below the threshold does nothing.
        ''' </summary>
        Public Sub AnalyzeCurrentSlidingSet(ByRef a As Integer, ByVal b As Boolean)

            Select Case a
                Case Is >= BinaryResources.GetInt(1)

                    If b Then
                        SlopeCandidates(a).LeftSlipData.AnalyzeSlopeStabilityAutoSpecificFollowSurface(SlopeCandidates(a).MyN, SlopeCandidates(a).DesignSet, SlopeCandidates(a).ProjectOptions, SlopeCandidates(a).DR_Side, SlopeCandidates(a).Geometry, SlopeCandidates(a).Obstructions, SlopeCandidates(a).Options, SlopeCandidates(a).Windex, SlopeCandidates(a).SlipPoints, SlopeCandidates(a).RightSlipData, Nothing, SlopeCandidates(a).GroupIndex, SlopeCandidates(a).DesignSet.UseCustomLineMode, SlopeCandidates(a).Strengths, SlopeCandidates(a).Weights, SlopeCandidates(a).UseFlag, SlopeCandidates(a).MinFactor, SlopeCandidates(a).MaxFactor, SlopeCandidates(a).MainForm, Nothing, (BinaryResources.GetInt(1) <> 0), CountryLookup.Project3D, SlopeCandidates(a).GroundSurface, SlopeCandidates(a).WaterSurface, SlopeCandidates(a).Stage)
                    Else
                        SlopeCandidates(a).LeftSlipData.AnalyzeSlopeStabilityAutoSpecific(SlopeCandidates(a).MyN, SlopeCandidates(a).DesignSet, SlopeCandidates(a).ProjectOptions, SlopeCandidates(a).DR_Side, SlopeCandidates(a).Geometry, SlopeCandidates(a).Obstructions, SlopeCandidates(a).Options, SlopeCandidates(a).Windex, SlopeCandidates(a).SlipPoints, SlopeCandidates(a).RightSlipData, Nothing, SlopeCandidates(a).GroupIndex, SlopeCandidates(a).DesignSet.UseCustomLineMode, SlopeCandidates(a).Strengths, SlopeCandidates(a).Weights, SlopeCandidates(a).UseFlag, SlopeCandidates(a).MinFactor, SlopeCandidates(a).MaxFactor, SlopeCandidates(a).MainForm, Nothing, (BinaryResources.GetInt(1) <> 0), CountryLookup.Project3D, SlopeCandidates(a).GroundSurface, SlopeCandidates(a).WaterSurface, SlopeCandidates(a).Stage)
                    End If
                    ' Setting IncludeWater after the analysis is the per-candidate signal that
                    ' CheckForThreadCalcsToFinish polls.
                    SlopeCandidates(a).IncludeWater = (BinaryResources.GetInt(0) <> 0)

            End Select


        End Sub

        ''' <summary>
        ''' Polls only when the candidate count exceeds the threshold. It waits between checks and
        ''' redraws through the first candidate's form.
        ''' </summary>
        Public Sub CheckForThreadCalcsToFinish()
            If SlopeCandidates.Count > BinaryResources.GetInt(1) Then
                Do Until (BinaryResources.GetInt(1) <> 0)
                    UnitConversions.Wait(BinaryResources.GetFloat(24))
                    Dim a_Check As Boolean

                    ' a_Check flips to the other constant as soon as any candidate still has
                    ' IncludeWater False, and the loop ends only when a_Check is True.
                    a_Check = (BinaryResources.GetInt(0) <> 0)
                    For Each a As NailAnalysisContext In SlopeCandidates
                        If Not a.IncludeWater Then
                            a_Check = (BinaryResources.GetInt(1) <> 0)
                            Exit For
                        End If
                    Next


                    If SlopeCandidates(BinaryResources.GetInt(1)).MainForm IsNot Nothing Then
                        SlopeCandidates(BinaryResources.GetInt(1)).MainForm.UpdateDrawing()
                    End If

                    If a_Check = True Then Exit Do
                Loop
            End If
        End Sub
    End Class


End Module
