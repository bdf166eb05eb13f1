Partial Module WallAnalysis2

    Partial Public Class ActiveSurfaceAnalyzer
        Inherits SlopeStability2.SlopeAnalysis

        ''' <summary>
        ''' Estimates the earth pressure active force over the developed surfaces - custom critical surface search using the simulated annealing method
        ''' </summary>
        Public Sub AnalyzeActiveSurfaceSimulatedAnnealingAdaptive(ByRef nSoil As Integer, ByRef Soil As SummaryTableBuilder.DesignSection, ByRef nSlices As SoilCodeDefaults.SoilCodeSet, ByRef RC_line As BoringHelpers.Boring, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef CriticalSurface As SlopeStability2.SlopeAnalysis, ByRef txt As TextBox, ByRef iLoadCombination As Integer, ByRef i3 As Double(), ByRef l3 As Double(), ByRef Converge3 As Boolean,
ByRef ActiveCH As Double, ByRef ActiveCV As Double, ByRef AnalysisForm As HelixPile.FormMainNew, ByRef ConsiderCracking As Boolean, ByRef ConsiderWater As Boolean, ByRef ConsiderCoh As Boolean, ByRef CheckInitialSolution As Boolean, ByRef pLogFile As FileUtilities.LogFile, ByRef IsConsolidation As Boolean, ByRef pSurface As CountryLookup.ProjectModel, ByRef nIterations As Integer)
            ' ConsiderDC is read once here and passed unchanged into every force evaluation below,
            ' both the initial-surface check and each EvaluateActiveForce call.
            Dim ConsiderDC As Boolean = BinaryResources.GetInt(0) <> 0
            Dim ConsiderD_WL As Double = BinaryResources.GetDouble(8)
            ' iSide comes from the DR_Side member. It decides which of the two float-pressure
            ' flags gets a value, is passed to the surface generators, and is written to
            ' CriticalSurface.DR_Side whenever a better surface is found.
            Dim iSide As Integer = DR_Side
            Dim ConsiderFloatPressure, ConsiderFloatPressureLeft As Boolean
            ' Only one of the two flags is assigned here, and the other keeps the Boolean default
            ' False. ConsiderFloatPressure goes into the force evaluations, and both flags go into
            ' AUTO_MovePoints together with ReferencePoint.Y.
            If iSide <= BinaryResources.GetInt(1) Then
                ConsiderFloatPressureLeft = BinaryResources.GetInt(0) <> 0
            Else
                ConsiderFloatPressure = BinaryResources.GetInt(0) <> 0
            End If
            'Get the SA parameters
            Dim LoopCount, CycleDivisions, Cores As Integer
            Dim alpha As Double
            Dim TemperatureCycles As Integer
            Dim ParallelAnalysis As Boolean
            ' GetSAParameters fills the annealing settings by reference. LoopCount bounds the
            ' outer cycle loop, alpha scales the cooling rate, TemperatureCycles sets the base
            ' number of trials per cycle, and CycleDivisions is handed to the exploration-surface
            ' generator.
            GetSAParameters(LoopCount, alpha, TemperatureCycles, CycleDivisions, Cores, ParallelAnalysis, SearchLimits)
            ' nP is the larger of a resource value and SearchLimits.AUTO_nP. It sets how many
            ' points the generated surfaces get, sizes the per-point success counters, and is the
            ' root in the cooling-schedule exponent further down.
            Dim nP As Integer = Math.Max(BinaryResources.GetInt(21), SearchLimits.AUTO_nP)
            Dim InitialStepScale As Double = BinaryResources.GetDouble(43)
            Dim InitialTemperature As Double = BinaryResources.GetDouble(43)
            Dim CriteriaControlDevelopment As Integer
            ' CriteriaControlDevelopment is the cycle index the early-stop test must pass before
            ' it can end the search. Which of the two resource values it takes depends on
            ' ActiveSide.
            If Me.ActiveSide = BinaryResources.GetInt(0) Then
                CriteriaControlDevelopment = BinaryResources.GetInt(16)
            Else
                CriteriaControlDevelopment = BinaryResources.GetInt(19)
            End If
            ' MinDeltaForce is the chain-force change below which the search may stop early. It is
            ' ForceTolerance divided by a resource factor, but never less than a second resource
            ' value, so a tiny tolerance cannot push the threshold under that floor.
            Dim MinDeltaForce As Double = Math.Max(Me.SearchLimits.ForceTolerance / BinaryResources.GetDouble(88), BinaryResources.GetDouble(240))
            Dim Top_RC_Level As Double = BinaryResources.GetDouble(9) - RC_Side 'Nail effective level
            ' The widths of the left and right endpoint search ranges set the scale of horizontal
            ' moves. For example, XL from 2 to 10 and XR from 30 to 34 give widths 8 and 4, so
            ' dGAPathLimit is 8.
            Dim dAUTO_XMax = SearchLimits.AUTO_XLmax - SearchLimits.AUTO_XLmin
            Dim dAUTO_XMin = Math.Abs(SearchLimits.AUTO_XRmax - SearchLimits.AUTO_XRmin)
            ' The vertical move scale is the spread of the l3 values, so l3 spanning 1 to 7 gives
            ' 6. It multiplies every DeltaY in the annealing trials.
            Dim FX_AUTO_YMin As Double = GeometryHelpers.Array_FindMax(l3) - GeometryHelpers.Array_FindMin(l3)
            Dim dGAPathLimit As Double = Math.Max(dAUTO_XMax, dAUTO_XMin) 'Limit excursion equivalent to the selected XL and XR range
            'Define direction vectors
            Dim MoveX(BinaryResources.GetInt(20) - 1) As Integer
            Dim MoveY(BinaryResources.GetInt(20) - 1) As Integer
            AUTO_SetDirectionVectors(MoveX, MoveY)
            ' ActiveSlidingSurface holds the best surface found so far, LastSurface the current
            ' accepted state of the annealing chain, and MovedSurface the scratch copy each trial
            ' perturbs. Copy takes the source first and the destination second.
            Dim ActiveSlidingSurface As New SurfaceLineModule.SurfaceLine
            Dim LastSurface As New SurfaceLineModule.SurfaceLine
            Dim MovedSurface As New SurfaceLineModule.SurfaceLine
            ' FXEvaluated is the largest active force found so far, and every comparison keeps the
            ' maximum. FXMin holds the force of the current chain surface (LastSurface) and
            ' FXMinPrevious the chain force before the last acceptance.
            Dim FXEvaluated As Double = BinaryResources.GetDouble(676)
            Dim FXMin As Double = BinaryResources.GetDouble(676)
            Dim FXX As Double
            Dim FXMinPrevious As Double = BinaryResources.GetDouble(676)
            ' DeviationArray is a ring buffer of recent chain-force changes, written at
            ' DeviationPointer, which wraps modulo a resource count. Its mean drives the adaptive
            ' TemperatureT.
            Dim DeviationArray(BinaryResources.GetInt(21) - 1) As Double
            Dim DeviationPointer As Integer = BinaryResources.GetInt(1)
            Dim Deviation As Double = BinaryResources.GetDouble(8)
            ' TemperatureT is an adaptive multiplier. It scales move distances, the trial count
            ' per cycle and the cooling rate, and it takes part in the stop test.
            ' TemperatureCandidate counts consecutive low-deviation cycles, and
            ' TemperatureCandidateDeviation scales both step size and temperature for each cycle.
            Dim TemperatureT As Double = BinaryResources.GetDouble(9)
            Dim TemperatureCandidate As Integer = BinaryResources.GetInt(1)
            Dim TemperatureCandidateDeviation As Double = BinaryResources.GetDouble(9)
            ' These are per-point counters indexed by surface point. successFailures rises each
            ' time a point is picked and success rises when moving it raised the force.
            ' SelectPointBasedOnSuccessRestricted reads both in later cycles.
            Dim success(nP + BinaryResources.GetInt(0) - 1) As Integer
            Dim successFailures(nP + BinaryResources.GetInt(0) - 1) As Integer
            Dim OutVal As String = "Active Force (Surface No: " & nSoil & "... reducing the minimum force until convergence achieved. Please wait..."
            UnitConversions.Update_TXTbox(txt, OutVal)
            ' InterimConverge records whether any valid starting surface has been evaluated. If it
            ' is still unset after the initial check and the grid pass, the method returns before
            ' annealing.
            Dim InterimConverge As Boolean = (BinaryResources.GetInt(1) And 255) <> 0
            ' When requested, the surface already stored in the stage's SurfaceLineList is
            ' evaluated first. A NaN result means the evaluation failed and the starting values
            ' stay as they are.
            If CheckInitialSolution Then
                Dim Ksc As SlopeStability2.SlipPoint = Nothing
                Dim AUTO_HorizontalLoadLimit As Double = BinaryResources.GetDouble(8)
                Dim FailureAngleByLimit As Boolean = BinaryResources.GetInt(0) <> 0
                FXEvaluated = CustomSurface_HorizontalForce(ConsiderFloatPressure, FailureAngleByLimit, ConsiderD_WL, nSoil, Soil, nSlices, RC_line, SoilLayers, SearchLimits, Ksc, AUTO_HorizontalLoadLimit, nIterations, iLoadCombination, i3, l3,
                    BinaryResources.GetInt(0) <> 0, Soil.Walls(BinaryResources.GetInt(1)).Stages(nSoil).SurfaceLineList(BinaryResources.GetInt(1)), Converge3, ActiveCH, ActiveCV, ConsiderCoh,
                    BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), ConsiderDC, BinaryResources.GetInt(0) <> 0,
                    Is3D, Width3D, ApplyCorrection, CenterRadius, Top_RC_Level, IncludeNailsInRes, pSurface)
                ' A usable initial force becomes the best, current and previous chain force, and
                ' the stored surface is copied into both the best and the current surface so
                ' annealing can start from it.
                If Not Double.IsNaN(FXEvaluated) Then
                    'Pa was successfully evaluated
                    FXMin = FXEvaluated
                    FXMinPrevious = FXEvaluated
                    'Assign the surface line found
                    Soil.Walls(BinaryResources.GetInt(1)).Stages(nSoil).SurfaceLineList(BinaryResources.GetInt(1)).Copy(Soil.Walls(BinaryResources.GetInt(1)).Stages(nSoil).SurfaceLineList(BinaryResources.GetInt(1)), ActiveSlidingSurface)
                    Soil.Walls(BinaryResources.GetInt(1)).Stages(nSoil).SurfaceLineList(BinaryResources.GetInt(1)).Copy(Soil.Walls(BinaryResources.GetInt(1)).Stages(nSoil).SurfaceLineList(BinaryResources.GetInt(1)), LastSurface)
                    InterimConverge = (BinaryResources.GetInt(0) And 255) <> 0
                    OutVal = "Active force (Initial surface) Fa:=" & Math.Round(FXEvaluated, BinaryResources.GetInt(2)) & Soil.ProjectInfo.b & ""
                    UnitConversions.Update_TXTbox(txt, OutVal)
                End If
            End If
            ' The grid pass runs only when no initial solution was accepted. It tries every
            ' combination of TrialL left-endpoint steps with TrialL right-endpoint steps, and at a
            ' step index equal to TrialL the point lands on the range maximum (for a range of 2 to
            ' 10, XL reaches 10).
            If Not InterimConverge Then
                'Generate the rotational surface Xleft, Xright Pass
                Dim TrialL As Integer = BinaryResources.GetInt(19)
                Dim dXL As Double = (SearchLimits.AUTO_XLmax - SearchLimits.AUTO_XLmin) / TrialL
                Dim dXR As Double = (SearchLimits.AUTO_XRmax - SearchLimits.AUTO_XRmin) / TrialL
                For iRotationalTrialL As Integer = BinaryResources.GetInt(1) To TrialL Step BinaryResources.GetInt(0)
                    For iRotationalTrialR As Integer = BinaryResources.GetInt(1) To TrialL Step BinaryResources.GetInt(0)
                        ' Any exception while generating or evaluating one XL/XR pair only skips
                        ' that pair, so a single bad geometry does not end the grid pass.
                        Try
                            Dim XL As Double = SearchLimits.AUTO_XLmin + dXL * iRotationalTrialL
                            Dim XR As Double = SearchLimits.AUTO_XRmin + dXR * iRotationalTrialR
                            'Generate the line
                            Dim ActiveSurface As New SurfaceLineModule.SurfaceLine
                            ' The generator builds a surface of nP points between XL and XR into
                            ' ActiveSurface and returns False when it cannot. The angle-limit
                            ' check against i3 and l3 then filters the result before its force is
                            ' evaluated.
                            If GenerateReasonableTrialCustomSurfacePassiveWedge(nSoil, Soil, XL, XR, ActiveSurface, nP, iSide, nSlices, RC_line, SoilLayers, SearchLimits, ConsiderCracking, pSurface) Then
                                If SlopeStability2.SlopeAnalysis.SlopeSurfaceMeetsAngleLimitCriteria(ActiveSurface, i3, l3, SearchLimits) Then
                                    'Slope meets angle limit criteria for the active surface
                                    Dim ActiveForce As Double = EvaluateActiveForce(nSoil, Soil, nSlices, RC_line, SoilLayers, SearchLimits, ActiveSurface, nIterations, iLoadCombination, i3, l3, Converge3, ActiveCH, ActiveCV, ConsiderCoh, ConsiderFloatPressure, ConsiderD_WL, ConsiderDC, Top_RC_Level, pSurface)
                                    If Not Double.IsNaN(ActiveForce) Then
                                        ' Only a force above the current best is kept. Each
                                        ' improvement updates all three force values, copies the
                                        ' surface into both the best and the current surface, and
                                        ' marks InterimConverge.
                                        If ActiveForce > FXEvaluated Then
                                            FXEvaluated = ActiveForce
                                            FXMin = ActiveForce
                                            FXMinPrevious = ActiveForce
                                            ActiveSurface.Copy(ActiveSurface, ActiveSlidingSurface)
                                            ActiveSurface.Copy(ActiveSurface, LastSurface)
                                            InterimConverge = (BinaryResources.GetInt(0) And 255) <> 0
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            'Do nothing
                        End Try
                    Next
                Next
                ' If the grid found nothing valid, a message is posted and the method returns
                ' without touching BestForce, IsComplete or CriticalSurface.
                If InterimConverge Then
                    OutVal = "Active force (Initial surface) Fa:=" & Math.Round(FXEvaluated, BinaryResources.GetInt(2)) & Soil.ProjectInfo.b & ""
                    UnitConversions.Update_TXTbox(txt, OutVal)
                Else
                    OutVal = "Active Force (Surface No: " & nSoil & ", please wait..."
                    UnitConversions.Update_TXTbox(txt, OutVal)
                    Return
                End If
            End If
            'Generate a set of exploratory surfaces for the iteration analysis
            Dim ExploratoryActiveSurfaces As New List(Of SurfaceLineModule.SurfaceLine)
            ' The exploration surfaces are generated into the list, with CycleDivisions affecting
            ' their number. Each one is screened by the angle limits and evaluated, and the
            ' strongest replaces the starting surface; this pass runs whenever a starting surface
            ' exists.
            GenerateExplorationSurfacesForActiveForceAnalysis(SearchLimits, Soil, nSoil, iSide, nSlices, RC_line, SoilLayers, pSurface, nP, ExploratoryActiveSurfaces, CycleDivisions, i3, l3)
            'Iterate over these surfaces to find the critical force
            For Each ActiveSurface As SurfaceLineModule.SurfaceLine In ExploratoryActiveSurfaces
                ' An exception on one exploratory surface skips only that surface.
                Try
                    'Check whether the active surface meets the slope inclination criteria
                    If SlopeStability2.SlopeAnalysis.SlopeSurfaceMeetsAngleLimitCriteria(ActiveSurface, i3, l3, SearchLimits) Then
                        Dim ActiveForce As Double = EvaluateActiveForce(nSoil, Soil, nSlices, RC_line, SoilLayers, SearchLimits, ActiveSurface, nIterations, iLoadCombination, i3, l3, Converge3, ActiveCH, ActiveCV, ConsiderCoh, ConsiderFloatPressure, ConsiderD_WL, ConsiderDC, Top_RC_Level, pSurface)
                        If Not Double.IsNaN(ActiveForce) Then
                            If ActiveForce > FXEvaluated Then
                                'A more critical unstabilizing force has been found
                                FXEvaluated = ActiveForce
                                FXMin = ActiveForce
                                FXMinPrevious = ActiveForce
                                ActiveSurface.Copy(ActiveSurface, ActiveSlidingSurface)
                                ActiveSurface.Copy(ActiveSurface, LastSurface)
                                OutVal = "Active force (Most critical initial surface) Fa:=" & Math.Round(FXEvaluated, BinaryResources.GetInt(2)) & Soil.ProjectInfo.b & ""
                                UnitConversions.Update_TXTbox(txt, OutVal)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    'Do nothing
                End Try
            Next
            'Output
            OutVal = "Active Force (Surface No: " & nSoil & " complete... " & vbNewLine &
    "Generating the Critical Active Force using the Simulated Annealing Optimization method..."
            UnitConversions.Update_TXTbox(txt, OutVal)
            'Start the simulated annealing process
            Dim StepScale As Double = InitialStepScale
            Dim Temperature As Double = InitialTemperature
            ' AcceptanceRatio carries over between cycles. It is recomputed only when TrialCount
            ' rose above its reset value, meaning at least one surface was evaluated in that
            ' cycle, so a cycle with no evaluations reuses the previous ratio.
            Dim AcceptanceRatio As Double = BinaryResources.GetDouble(17)
            Dim TargetAcceptanceRatio As Double = BinaryResources.GetDouble(17)
            Dim AcceptedCount As Integer = BinaryResources.GetInt(1)
            Dim TrialCount As Integer = BinaryResources.GetInt(1)
            Dim iStable As Integer = BinaryResources.GetInt(1)
            ' FormUpdated and UpDateFormMS throttle form refreshes through
            ' TimeFromStartExceedsLimit, so improvements found in quick succession do not redraw
            ' the form each time.
            Dim FormUpdated As Date = Now
            Dim UpDateFormMS As Integer = BinaryResources.GetInt(831)
            Dim ConditionalMove As Boolean
            ' Each cycle runs a batch of trial moves from the current chain surface, then adapts
            ' the temperature and step scale, and may end the search early through the stop test
            ' at its end.
            For AnnealingTemperatureCycle As Integer = BinaryResources.GetInt(0) To LoopCount Step BinaryResources.GetInt(0)
                AcceptedCount = BinaryResources.GetInt(1)
                TrialCount = BinaryResources.GetInt(1)
                ' The first cycle skips the deviation update because there is no previous cycle to
                ' compare with.
                If AnnealingTemperatureCycle > BinaryResources.GetInt(0) Then
                    'Evaluate the difference in deviation and update it into an array
                    Deviation = Math.Abs(FXMin - FXMinPrevious)
                    DeviationArray(DeviationPointer) = Deviation
                    DeviationPointer = (DeviationPointer + BinaryResources.GetInt(0)) Mod BinaryResources.GetInt(21)
                    Dim DeviationMean As Double = BinaryResources.GetDouble(8)
                    For index As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(20) Step BinaryResources.GetInt(0)
                        DeviationMean += DeviationArray(index)
                    Next
                    DeviationMean = DeviationMean / BinaryResources.GetDouble(85)
                    ' This is a three-way adaptation of TemperatureT. A large deviation rescales
                    ' it with a lower bound and resets the stagnation counter, a small deviation
                    ' rescales it with an upper bound and increments the counter, and anything
                    ' between applies a linear update.
                    If Deviation > DeviationMean * BinaryResources.GetDouble(11) Then
                        'A strong deviation
                        TemperatureT = Math.Max(TemperatureT * BinaryResources.GetDouble(155), BinaryResources.GetDouble(5))
                        TemperatureCandidate = BinaryResources.GetInt(1)
                    ElseIf Deviation < DeviationMean * BinaryResources.GetDouble(17) Then
                        TemperatureT = Math.Min(TemperatureT * BinaryResources.GetDouble(51), BinaryResources.GetDouble(43))
                        TemperatureCandidate += BinaryResources.GetInt(0)
                    Else
                        TemperatureT = TemperatureT * BinaryResources.GetDouble(248) + BinaryResources.GetDouble(69)
                    End If
                    ' After too many low-deviation cycles in a row, TemperatureCandidateDeviation
                    ' is reset and the counter cleared, which changes the step and temperature
                    ' scale of the next batch. Otherwise it decays multiplicatively toward a
                    ' floor.
                    If TemperatureCandidate > BinaryResources.GetInt(26) Then
                        TemperatureCandidateDeviation = BinaryResources.GetDouble(11)
                        TemperatureCandidate = BinaryResources.GetInt(1)
                        'Update the user interface about this
                        OutVal = "Active Force (Surface No: " & nSoil & ") Already searched for the most critical minimum force."
                        UnitConversions.Update_TXTbox(txt, OutVal)
                    Else
                        TemperatureCandidateDeviation = Math.Max(TemperatureCandidateDeviation * BinaryResources.GetDouble(247), BinaryResources.GetDouble(9))
                    End If
                End If
                ' The cycle's step size and temperature are the running values scaled by
                ' TemperatureCandidateDeviation, so the stagnation reset above acts on both at
                ' once.
                Dim StepSize As Double = StepScale * TemperatureCandidateDeviation
                Dim CurrentTemperature As Double = Temperature * TemperatureCandidateDeviation
                ' The trial count is TemperatureCycles times (c + c / max(TemperatureT, c)), with
                ' both c values read from resource 17. A smaller TemperatureT above that floor
                ' yields more trials, and at or below the floor the factor is fixed at c + 1.
                For iSurfaceTrial As Integer = BinaryResources.GetInt(0) To CInt(TemperatureCycles * (BinaryResources.GetDouble(17) + BinaryResources.GetDouble(17) / Math.Max(TemperatureT, BinaryResources.GetDouble(17)))) Step BinaryResources.GetInt(0)
                    Try 'Make a trial move on a random point within the surface
                        ' Each trial perturbs a fresh copy of LastSurface, so a rejected or failed
                        ' move leaves the chain surface unchanged.
                        LastSurface.Copy(LastSurface, MovedSurface)
                        Dim nn As Integer = MovedSurface.Points.GetUpperBound(BinaryResources.GetInt(1))
                        Dim mRndMin As Integer = BinaryResources.GetInt(1)
                        Dim mRndMax As Integer = nn
                        Dim ElementSelected As Integer
                        'Select points on the surface to move
                        If AnnealingTemperatureCycle > BinaryResources.GetInt(42) AndAlso Rnd() < BinaryResources.GetDouble(2) Then
                            ElementSelected = SelectPointBasedOnSuccessRestricted(success, successFailures, mRndMin, mRndMax)
                        ElseIf Rnd() < BinaryResources.GetDouble(82) Then
                            'Select either the first or the last point
                            If Rnd() < BinaryResources.GetDouble(17) Then
                                ElementSelected = mRndMin
                            Else
                                ElementSelected = mRndMax
                            End If
                        Else 'select a random number in between
                            ElementSelected = CInt(Rnd() * (nn - BinaryResources.GetInt(3))) + BinaryResources.GetInt(0)
                        End If
                        ' The clamp keeps the chosen index within the surface's point range
                        ' whichever branch picked it, including when rounding in CInt pushes the
                        ' random index past an end.
                        ElementSelected = Math.Max(mRndMin, Math.Min(mRndMax, ElementSelected))
                        If ElementSelected <= nn Then successFailures(ElementSelected) += BinaryResources.GetInt(0)
                        Dim dx As Double = Rnd()
                        Dim dy As Double = Rnd()
                        ' The sign comes from which side of a constant dx falls on. The magnitude
                        ' is StepSize times (base^exponent − 1), so an exponent of zero gives no
                        ' move and larger exponents give rarer, longer moves.
                        Dim ExpX As Double = Math.Sign(dx - BinaryResources.GetDouble(17)) * StepSize * (Math.Pow(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(9) / StepSize, Math.Abs(BinaryResources.GetDouble(11) * dx - BinaryResources.GetDouble(9))) - BinaryResources.GetDouble(9))
                        Dim ExpY As Double = Math.Sign(dy - BinaryResources.GetDouble(17)) * StepSize * (Math.Pow(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(9) / StepSize, Math.Abs(BinaryResources.GetDouble(11) * dy - BinaryResources.GetDouble(9))) - BinaryResources.GetDouble(9))
                        ' dFA floors the step factor so a very small StepSize late in the run does
                        ' not shrink DeltaX and DeltaY below that floor.
                        Dim dFA As Double = Math.Max(BinaryResources.GetDouble(16), StepSize)
                        Dim nScaleTemp As Double
                        ' One scale factor applies while the cycle index is below a fraction of
                        ' LoopCount, and another applies for the rest of the run.
                        If AnnealingTemperatureCycle < LoopCount * BinaryResources.GetDouble(22) Then nScaleTemp = BinaryResources.GetDouble(9) Else nScaleTemp = BinaryResources.GetDouble(5)
                        ' The horizontal move scales with the endpoint range and the vertical move
                        ' with the l3 spread. For example, ExpX 0.1 with dGAPathLimit 8 and the
                        ' other factors multiplying to 1 gives DeltaX 0.8.
                        Dim DeltaX As Double = ExpX * dGAPathLimit * nScaleTemp * dFA * TemperatureT
                        Dim DeltaY As Double = ExpY * FX_AUTO_YMin * nScaleTemp * dFA * TemperatureT
                        'Add a divergence catapulting criteria
                        If TemperatureCandidate > BinaryResources.GetInt(16) AndAlso Rnd() < BinaryResources.GetDouble(286) Then
                            DeltaX *= BinaryResources.GetDouble(11)
                            DeltaY *= BinaryResources.GetDouble(11)
                        End If
                        'Get the point to move
                        Dim xyCode As GraphDrawing2.DataPoint = MovedSurface.Points(ElementSelected)
                        ' ConditionalMove is reset before each call and set by reference inside
                        ' AUTO_MovePoints. When it comes back True, the trial is dropped before
                        ' any force evaluation.
                        ConditionalMove = BinaryResources.GetInt(1) <> 0
                        ' nMoves is a random count passed to AUTO_MovePoints together with the
                        ' direction vectors and the selected point.
                        Dim nMoves As Integer = CInt(Rnd() * BinaryResources.GetFloat(5)) + BinaryResources.GetInt(0)
                        AUTO_MovePoints(MovedSurface, Soil, nSoil, ElementSelected, DeltaX, DeltaY, SearchLimits, MoveX, MoveY, nMoves, ConditionalMove, i3, l3, xyCode, ConsiderFloatPressure, ReferencePoint.Y, ConsiderFloatPressureLeft, ReferencePoint.Y, pSurface)
                        If ConditionalMove Then Continue For
                        ' Surfaces outside the angle limits are skipped without being counted in
                        ' TrialCount.
                        If SlopeStability2.SlopeAnalysis.SlopeSurfaceMeetsAngleLimitCriteria(MovedSurface, i3, l3, SearchLimits) = False Then
                            'Skip it as the surface is not stable
                            Continue For
                        Else
                            'The surface passed the limit criteria
                            FXX = EvaluateActiveForce(nSoil, Soil, nSlices, RC_line, SoilLayers, SearchLimits, MovedSurface, nIterations, iLoadCombination, i3, l3, Converge3, ActiveCH, ActiveCV, ConsiderCoh, ConsiderFloatPressure, ConsiderD_WL, ConsiderDC, Top_RC_Level, pSurface)
                            ' TrialCount includes surfaces whose evaluation returned NaN, so
                            ' failed evaluations lower the acceptance ratio.
                            TrialCount += BinaryResources.GetInt(0)
                            If Not Double.IsNaN(FXX) Then
                                ' This is the Metropolis rule. A higher force is always accepted
                                ' and credits the point, and a lower one is accepted with
                                ' probability exp(−(FXMin − FXX) / CurrentTemperature); for
                                ' example, a chain force of 100, a trial of 98 and a temperature
                                ' of 4 give exp(−0.5), about 0.61.
                                Dim dFXDeviation As Double = FXMin - FXX
                                Dim Accepted As Boolean = (BinaryResources.GetInt(1) And 255) <> 0
                                If FXX > FXMin Then
                                    'This is always accepted
                                    Accepted = (BinaryResources.GetInt(0) And 255) <> 0
                                    'Give this node a higher probability of selection in the successes
                                    If ElementSelected <= nn Then success(ElementSelected) += BinaryResources.GetInt(0)
                                Else
                                    'Probability is weighted on the deviation and temperature
                                    Dim AcceptancePropability As Double = Math.Exp(-dFXDeviation / CurrentTemperature)
                                    If Rnd() < AcceptancePropability Then
                                        Accepted = (BinaryResources.GetInt(0) And 255) <> 0
                                    End If
                                End If
                                ' Acceptance saves the old chain force for the next deviation and
                                ' makes MovedSurface the new chain surface. Only a force above the
                                ' best-ever value also updates the best surface and
                                ' CriticalSurface.
                                If Accepted Then
                                    AcceptedCount += BinaryResources.GetInt(0)
                                    FXMinPrevious = FXMin
                                    FXMin = FXX
                                    MovedSurface.Copy(MovedSurface, LastSurface)
                                    If FXX > FXEvaluated Then
                                        FXEvaluated = FXX
                                        MovedSurface.Copy(MovedSurface, ActiveSlidingSurface)
                                        iStable = BinaryResources.GetInt(1)
                                        ' This analyzer's own state and slices are copied into
                                        ' CriticalSurface, and its DR_Side is set to the side used
                                        ' in this search.
                                        Copy(Me, CriticalSurface)
                                        CopySlices(Me, CriticalSurface)
                                        CriticalSurface.DR_Side = iSide
                                        OutVal = "Active Force (Surface No: " & nSoil & ") (Iter=" & AnnealingTemperatureCycle & ") Good News! New More Critical Minimum Evaluated Fa=" &
                                Math.Round(FXEvaluated, BinaryResources.GetInt(15)) & Soil.ProjectInfo.b & " Temp= " & Math.Round(TemperatureT, BinaryResources.GetInt(3)) & " DeltaForce=" & Math.Round(Deviation, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62591)
                                        ' The progress text is also stored in
                                        ' UnitConversions.ProjectName as well as shown in the text
                                        ' box.
                                        UnitConversions.ProjectName = OutVal
                                        UnitConversions.Update_TXTbox(txt, OutVal)
                                        If AnalysisForm IsNot Nothing Then
                                            'Pass the current temporary surface
                                            AnalysisForm.SetTemporarySurfaceForAutoIteration(Me)
                                            If TimeFromStartExceedsLimit(FormUpdated, UpDateFormMS) Then AnalysisForm.Refresh() 'Update the form
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next
                'Evaluate the ratio of accepted moves to trials
                If TrialCount > BinaryResources.GetInt(1) Then
                    AcceptanceRatio = AcceptedCount / TrialCount
                End If
                If AcceptanceRatio > BinaryResources.GetDouble(11) * TargetAcceptanceRatio Then
                    Temperature *= BinaryResources.GetDouble(111)
                ElseIf AcceptanceRatio < BinaryResources.GetDouble(17) * TargetAcceptanceRatio Then
                    Temperature *= BinaryResources.GetDouble(239)
                End If
                'Cooling schedule of the system
                Dim CoolingRate As Double = alpha * (BinaryResources.GetDouble(11) - TemperatureT)
                StepScale = InitialStepScale * Math.Exp(-CoolingRate * Math.Pow(AnnealingTemperatureCycle, BinaryResources.GetDouble(9) / nP))
                ' Temperature is bounded below by a resource floor after cooling, and that bound
                ' then carries into CurrentTemperature for the next cycle.
                Temperature = Math.Max(Temperature * Math.Exp(-CoolingRate * Math.Pow(AnnealingTemperatureCycle, BinaryResources.GetDouble(9) / nP)), BinaryResources.GetDouble(677))
                iStable += BinaryResources.GetInt(0)
                ' The early stop needs all three conditions at once: the last deviation below
                ' MinDeltaForce, the cycle index past CriteriaControlDevelopment, and TemperatureT
                ' below a threshold.
                If Deviation < MinDeltaForce AndAlso AnnealingTemperatureCycle > CriteriaControlDevelopment AndAlso TemperatureT < BinaryResources.GetDouble(17) Then
                    OutVal = "Active Force (Surface No: " & nSoil & TextDecoder.Decode("", 58505) & AnnealingTemperatureCycle & TextDecoder.Decode("", 62418) & Math.Round(FXEvaluated, BinaryResources.GetInt(15)) & Soil.ProjectInfo.b & ""
                    UnitConversions.Update_TXTbox(txt, OutVal)
                    Exit For
                End If
            Next
            ' Results are written only when the best force exceeds its starting value. Otherwise
            ' BestForce, IsComplete and CriticalSurface are left as they were.
            If FXEvaluated > BinaryResources.GetDouble(676) Then
                BestForce = FXEvaluated
                ' With cohesion considered, the best surface is re-evaluated with the ConsiderCoh
                ' argument replaced by a resource flag, and CognitiveCoefficient holds the
                ' difference; for example, 120 and 95 give 25. Without cohesion, both results
                ' equal the best force and the coefficient takes a resource value.
                If ConsiderCoh Then
                    ActiveForce2 = EvaluateActiveForce(nSoil, Soil, nSlices, RC_line, SoilLayers, SearchLimits, ActiveSlidingSurface, nIterations, iLoadCombination, i3, l3, Converge3, ActiveCH, ActiveCV, BinaryResources.GetInt(1) <> 0, ConsiderFloatPressure, ConsiderD_WL, ConsiderDC, Top_RC_Level, pSurface)
                    CognitiveCoefficient = BestForce - ActiveForce2
                Else
                    ActiveForce2 = BestForce
                    CognitiveCoefficient = BinaryResources.GetDouble(8)
                End If
                ' BestForce is clamped from below only after CognitiveCoefficient has been
                ' computed, so the coefficient uses the unclamped force.
                If BestForce < BinaryResources.GetDouble(8) Then BestForce = BinaryResources.GetDouble(8)
                IsComplete = BinaryResources.GetInt(0) <> 0
                ' The analyzer state is copied into CriticalSurface again at the end, after the
                ' final re-evaluation.
                Copy(Me, CriticalSurface)
                OutVal = "Active Force (Surface No: " & nSoil & " - Active Force:= " & Math.Round(BestForce, BinaryResources.GetInt(15)) & Soil.ProjectInfo.b & " Deviation (Construction Load - Shear Band ) = " & Math.Round(TemperatureT, BinaryResources.GetInt(2)) & ""
                UnitConversions.Update_TXTbox(txt, OutVal)
                ' The form, when present, is refreshed unconditionally here rather than through
                ' the time throttle used during the search.
                If AnalysisForm IsNot Nothing Then AnalysisForm.Refresh()
            End If
        End Sub

    End Class

End Module
