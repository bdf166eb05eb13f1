Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Searches for the slip surface with the lowest factor of safety for one construction
        ''' phase and publishes it to resultAnalysis and designSection. Candidates come from several
        ''' stages in turn: an optional stage line, steep-terrain entry/exit pairs, a grid over the
        ''' XL and XR windows, generated exploration surfaces, simulated annealing and a greedy
        ''' local refinement. AnalyzeSlopeStabilityCase scores every candidate and leaves HasResult,
        ''' FactorOfSafety and Slices on Me, so each result is read from the instance right after
        ''' the call. MainNeighbourInitialSearchSet holds the best surface so far, and
        ''' MainNeighbourPrevious holds the current annealing state.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilitySimulatedAnnealing(ByRef ActivePhaseNumber As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef sideIndex As Integer, ByRef boringData As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef AutoInfo As SlopeSearchSettings, ByRef nRigidRetLayer As Integer, ByRef AS_Results As SlipPoint(,), ByRef resultAnalysis As SlopeAnalysis, ByRef TxtInfoBox As TextBox, ByRef ActiveLayerIndex As Integer, ByRef caseFlag As Boolean, ByRef surfaceSlopeSupportX() As Double, ByRef surfaceSlopeSupportY() As Double, ByRef analyzeSlopeStabilityOnly As Boolean, ByRef RWY As Double, ByRef RWX As Double, ByRef HelixPileRef As HelixPile.FormMainNew, ByRef searchLog As FileUtilities.LogFile, ByRef showErrorMsg As Boolean, ByRef projectModelData As CountryLookup.ProjectModel)

            ' Sets Me.StatusText from a stored message before any search work. No later step in
            ' this method touches the field.
            Me.StatusText = TextDecoder.Decode("", 59991)
            ' This flag is passed only to BaseSliceChecksAreProper. Only the annealing and
            ' local-refinement stages call that check; the earlier stages accept any result that
            ' beats the best.
            Dim debugThroughSearches As Boolean = (BinaryResources.GetInt(0) <> 0)

            Dim str As String

            ' Receives a copy of the best surface only in the final stage. There it is re-analysed
            ' and handed to the soil-nail mobilization.
            Dim initialSlidingSurface As New SurfaceLineModule.SurfaceLine
            ' actValue and pasValue start from AutoInfo and are handed unchanged in form to every
            ' AnalyzeSlopeStabilityCase and CallSoilNailMobilization call in this method.
            Dim actValue As Double = AutoInfo.A_act
            Dim pasValue As Double = AutoInfo.PassiveArea

            Dim casePoint As GraphDrawing2.DataPoint
            ' caseSlipPoint, caseDone, caseValue, casePoint and caseOption form one shared set of
            ' case variables. Every evaluation in this method reuses the same set; no candidate
            ' gets its own.
            Dim caseOption As Boolean = (BinaryResources.GetInt(1) <> 0)
            Dim caseSlipPoint As SlipPoint
            Dim caseDone As Boolean
            Dim caseValue As Double

            Dim leftBlockPoint As GraphDrawing2.DataPoint
            Dim rightBlockPoint As GraphDrawing2.DataPoint

            ' Number of outer annealing steps: the larger of a stored minimum and AUTO_MaxIter
            ' scaled by a stored factor. CInt rounds halves to the nearest even integer, so 2.5
            ' becomes 2 and 3.5 becomes 4.
            Dim MaxNTrials As Integer = CInt(Math.Max(BinaryResources.GetDouble(91), AutoInfo.AUTO_MaxIter * BinaryResources.GetDouble(83)))
            ' nP is the point count asked of the surface generators, raised to a stored floor. It
            ' also sets the inner trial count per annealing step and the exponent of the step and
            ' temperature decay.
            Dim nP As Integer = Math.Max(BinaryResources.GetInt(21), AutoInfo.AUTO_nP)

            'Step 1: define starting point and initial neighbourhood size
            Dim beta As Double = BinaryResources.GetDouble(93)
            ' initialDelta and initialTemperature are read from the same stored constant. DeltaY0
            ' and temperature start from them and then change separately.
            Dim initialDelta As Double = BinaryResources.GetDouble(9)
            Dim initialTemperature As Double = BinaryResources.GetDouble(9)
            ' nIGroupLimit sizes the history of best factors used by the stall test after each
            ' annealing step. It is also the number of steps that must pass before that test may
            ' end the loop.
            Dim nIGroupLimit As Integer = BinaryResources.GetInt(16)

            ' Tolerance handed to BaseSliceChecksAreProper: the user's ForceTolerance divided by a
            ' stored divisor, but not below a stored floor.
            Dim EnergyToleranceFactor As Double = Math.Max(AutoInfo.ForceTolerance / BinaryResources.GetDouble(88), BinaryResources.GetDouble(240))
            ' maxIter caps the number of local-refinement sweeps. It is AutoInfo.nIter raised to a
            ' stored minimum.
            Dim maxIter As Integer = Math.Max(AutoInfo.nIter, BinaryResources.GetInt(861))

            ' Direction tables sized from a stored count. AUTO_SetDirectionVectors fills them
            ' once, and the same tables go to every point move in the annealing, reset and
            ' refinement stages.
            Dim NodeDirectionX0(BinaryResources.GetInt(20) - 1) As Integer
            Dim NodeDirectionY0(BinaryResources.GetInt(20) - 1) As Integer
            AUTO_SetDirectionVectors(NodeDirectionX0, NodeDirectionY0)
            ' MainNeighbourInitialSearchSet keeps the best surface found so far, and
            ' MainNeighbourPrevious is the state each trial copies from. Every stage before
            ' annealing writes both together when it records a new best.
            Dim MainNeighbourInitialSearchSet As New SurfaceLineModule.SurfaceLine
            Dim MainNeighbourPrevious As New SurfaceLineModule.SurfaceLine

            ' neighbourPoint is the scratch trial surface. It is overwritten from
            ' MainNeighbourPrevious before each trial is perturbed.
            Dim neighbourPoint As New SurfaceLineModule.SurfaceLine

            ' All three factors start at the same stored sentinel, so any real result below it
            ' counts as an improvement. The final stage tests minForceSafetyFactor against that
            ' same sentinel to decide whether anything can be published.
            Dim minForceSafetyFactor As Double = BinaryResources.GetDouble(320)
            Dim currentSafetyFactor As Double = BinaryResources.GetDouble(320)
            Dim candidateSafetyFactor As Double = BinaryResources.GetDouble(320)

            ' Orders the block points by X so that leftBlockPoint has the smaller X. With
            ' BlockPointStart.X = 12 and BlockPointEnd.X = 4, the swap gives a left X of 4 and a
            ' right X of 12. Equal X values keep the given order.
            leftBlockPoint.X = AutoInfo.BlockPointStart.X
            leftBlockPoint.Y = AutoInfo.BlockPointStart.Y
            rightBlockPoint.X = AutoInfo.BlockPointEnd.X
            rightBlockPoint.Y = AutoInfo.BlockPointEnd.Y
            If AutoInfo.BlockPointEnd.X < AutoInfo.BlockPointStart.X Then
                rightBlockPoint.X = AutoInfo.BlockPointStart.X
                rightBlockPoint.Y = AutoInfo.BlockPointStart.Y
                leftBlockPoint.X = AutoInfo.BlockPointEnd.X
                leftBlockPoint.Y = AutoInfo.BlockPointEnd.Y
            End If

            ' Seeds Rnd from the system timer. Repeated runs on the same input therefore take
            ' different random paths and may end on different surfaces.
            Randomize()

            ' Status text goes both to UnitConversions.ProjectName and to TxtInfoBox. Every
            ' progress report in this method follows this two-step pattern.
            str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 58685)
            UnitConversions.ProjectName = str
            UnitConversions.Update_TXTbox(TxtInfoBox, str)

            ' surfaceFound is reassigned from a stored constant whenever a pre-annealing stage
            ' records a surface. The steep-terrain and grid stages run only while it tests false.
            Dim surfaceFound As Boolean = (BinaryResources.GetInt(1) <> 0)

            ' Tests the ground profile between AUTO_XLmin and AUTO_XRmax against a stored limit.
            ' The result chooses both the exploration generator and the point-move routine used
            ' during annealing.
            Dim hasSteepTerrain As Boolean = HasVerticalOrSteepSurface(surfaceSlopeSupportX, surfaceSlopeSupportY, AutoInfo.AUTO_XLmin, AutoInfo.AUTO_XRmax, BinaryResources.GetDouble(373))

            ' Runs when the stage's cv flag is set and builds a sliding surface from the stage's
            ' main surface line. An exception anywhere in this block is swallowed, and the later
            ' stages proceed as if no line had been given.
            If designSection.Walls(BinaryResources.GetInt(1)).Stages(ActivePhaseNumber).cv Then
                Try
                    ' When GenerateSlidingSurfaceFromInitialLine returns Nothing, nothing is
                    ' evaluated and the factors keep their sentinel values.
                    Dim initialCustomSlidingSurface As SurfaceLineModule.SurfaceLine = GenerateSlidingSurfaceFromInitialLine(designSection.Walls(BinaryResources.GetInt(1)).Stages(ActivePhaseNumber).MainSurfaceLine, designSection, ActivePhaseNumber, sideIndex)
                    If initialCustomSlidingSurface IsNot Nothing Then
                        AnalyzeSlopeStabilityCase(ActivePhaseNumber, designSection, soilCodes, sideIndex, boringData, soilLayers, AutoInfo, caseSlipPoint, caseValue, nRigidRetLayer, ActiveLayerIndex, surfaceSlopeSupportX, surfaceSlopeSupportY, caseFlag, leftBlockPoint, rightBlockPoint, actValue, pasValue, initialCustomSlidingSurface, analyzeSlopeStabilityOnly, RWY, RWX, BinaryResources.GetDouble(9), caseDone, casePoint, caseOption, (BinaryResources.GetInt(0) <> 0), searchLog, showErrorMsg, projectModelData.Walls, projectModelData)
                        ' The result is not compared with the sentinel here: any result seeds the
                        ' best factor, the current factor and both stored surfaces.
                        If Me.HasResult Then
                            minForceSafetyFactor = Me.FactorOfSafety
                            currentSafetyFactor = Me.FactorOfSafety
                            ' Copy is called on the source with the source and a destination, and
                            ' writes the surface into the destination. All later Copy calls follow
                            ' this form.
                            initialCustomSlidingSurface.Copy(initialCustomSlidingSurface, MainNeighbourInitialSearchSet)
                            initialCustomSlidingSurface.Copy(initialCustomSlidingSurface, MainNeighbourPrevious)

                            surfaceFound = (BinaryResources.GetInt(0) <> 0)
                            str = TextDecoder.Decode("", 58122) & Math.Round(minForceSafetyFactor, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59291)
                            UnitConversions.ProjectName = str
                            UnitConversions.Update_TXTbox(TxtInfoBox, str)
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If

            ' Steep-terrain stage. It runs only when the terrain test passed and no surface has
            ' been recorded yet, and it tries surfaces between generated entry and exit nodes.
            If hasSteepTerrain AndAlso Not surfaceFound Then
                str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 59794)
                UnitConversions.ProjectName = str
                UnitConversions.Update_TXTbox(TxtInfoBox, str)

                Try
                    Dim entryPoints As New List(Of NodeTools.Node)
                    Dim exitPoints As New List(Of NodeTools.Node)

                    ' Stored count handed to GenerateEntryExitPointsForSteepSurface. That function
                    ' fills entryPoints and exitPoints and reports whether the pair scan may run.
                    Dim steepSurfaceMaxExitPointsTriplets As Integer = BinaryResources.GetInt(19)
                    If GenerateEntryExitPointsForSteepSurface(ActivePhaseNumber, designSection, AutoInfo, sideIndex, projectModelData, surfaceSlopeSupportX, surfaceSlopeSupportY, steepSurfaceMaxExitPointsTriplets, entryPoints, exitPoints) Then
                        ' Caps the number of pairs evaluated. With 4 entries and 5 exits there are
                        ' 20 pairs; a stored cap smaller than 20 stops the scan earlier.
                        Dim maxIterSurfaces As Integer = Math.Min(BinaryResources.GetInt(42), entryPoints.Count * exitPoints.Count)
                        Dim iterationsCounter As Integer = BinaryResources.GetInt(1)
                        For i1 = BinaryResources.GetInt(1) To entryPoints.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            For i2 = BinaryResources.GetInt(1) To exitPoints.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                                ' Exit For here leaves only the inner loop, so the same counter
                                ' test follows the inner loop to stop the outer loop as well.
                                If iterationsCounter >= maxIterSurfaces Then Exit For
                                iterationsCounter += BinaryResources.GetInt(0)

                                Try
                                    Dim actualSurface As New SurfaceLineModule.SurfaceLine
                                    ' A pair is scored only if a surface can be built between its
                                    ' two nodes and that surface meets the angle limits. AndAlso
                                    ' skips the angle test when generation fails.
                                    If GenerateReasonableCustomSurfaceFromNodes(ActivePhaseNumber, designSection, entryPoints(i1), exitPoints(i2), actualSurface, nP, sideIndex, soilCodes, boringData, soilLayers, AutoInfo, projectModelData, surfaceSlopeSupportX, surfaceSlopeSupportY, (BinaryResources.GetInt(0) <> 0)) AndAlso SlopeSurfaceMeetsAngleLimitCriteria(actualSurface, surfaceSlopeSupportX, surfaceSlopeSupportY, AutoInfo) Then

                                        AnalyzeSlopeStabilityCase(ActivePhaseNumber, designSection, soilCodes, sideIndex, boringData, soilLayers, AutoInfo, caseSlipPoint, caseValue, nRigidRetLayer, ActiveLayerIndex, surfaceSlopeSupportX, surfaceSlopeSupportY, caseFlag, leftBlockPoint, rightBlockPoint, actValue, pasValue, actualSurface, analyzeSlopeStabilityOnly, RWY, RWX, BinaryResources.GetDouble(9), caseDone, casePoint, caseOption, (BinaryResources.GetInt(0) <> 0), searchLog, showErrorMsg, projectModelData.Walls, projectModelData)
                                        ' Unlike the stage-line result, a pair's surface replaces
                                        ' the best and current state only when its factor beats
                                        ' the best so far.
                                        If Me.HasResult AndAlso Me.FactorOfSafety < minForceSafetyFactor Then
                                            minForceSafetyFactor = Me.FactorOfSafety
                                            currentSafetyFactor = Me.FactorOfSafety
                                            actualSurface.Copy(actualSurface, MainNeighbourInitialSearchSet)
                                            actualSurface.Copy(actualSurface, MainNeighbourPrevious)

                                            surfaceFound = (BinaryResources.GetInt(0) <> 0)
                                            ' Reports the entry and exit indices of the new best
                                            ' pair together with its rounded factor.
                                            str = TextDecoder.Decode("", 60936) & i1 & TextDecoder.Decode("", 57845) & i2 & TextDecoder.Decode("", 62683) & Math.Round(minForceSafetyFactor, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60236)
                                            UnitConversions.ProjectName = str
                                            UnitConversions.Update_TXTbox(TxtInfoBox, str)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            Next
                            If iterationsCounter >= maxIterSurfaces Then Exit For
                        Next
                    End If

                    ' When nothing was recorded, this stage reports it. surfaceFound is unchanged,
                    ' so the grid stage below still runs.
                    If Not surfaceFound Then
                        str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 60057)
                        UnitConversions.ProjectName = str
                        UnitConversions.Update_TXTbox(TxtInfoBox, str)
                    End If
                Catch ex As Exception
                    ' Any exception from the node generator or the loops ends this stage and is
                    ' reported with its message. Surfaces recorded before the exception are kept.
                    str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 62529) & ex.Message & TextDecoder.Decode("", 60522)
                    UnitConversions.ProjectName = str
                    UnitConversions.Update_TXTbox(TxtInfoBox, str)
                End Try

            End If


            ' Grid stage. It runs only when no earlier stage recorded a surface, and it is the
            ' last chance before the method gives up.
            If Not surfaceFound Then
                'Step 3 - sample surfaces across full range of safety factors
                Dim numberOfProposedSurfaces As Integer = BinaryResources.GetInt(17)

                ' Grid spacing across each window. With AUTO_XLmin = 10, AUTO_XLmax = 30 and n
                ' proposed surfaces, dxL is 20 / n and the left X for index i is 10 + 20·i / n, so
                ' i = n lands on 30.
                Dim dxL As Double = (AutoInfo.AUTO_XLmax - AutoInfo.AUTO_XLmin) / numberOfProposedSurfaces
                ' dxR keeps its sign. An XR window entered as 40 down to 30 therefore steps from
                ' 40 toward 30.
                Dim dxR As Double = (AutoInfo.AUTO_XRmax - AutoInfo.AUTO_XRmin) / numberOfProposedSurfaces
                For i = BinaryResources.GetInt(1) To numberOfProposedSurfaces Step BinaryResources.GetInt(0)
                    For j = BinaryResources.GetInt(1) To numberOfProposedSurfaces Step BinaryResources.GetInt(0)
                        Try
                            Dim AUTO_XL As Double = AutoInfo.AUTO_XLmin + dxL * i
                            Dim AUTO_XR As Double = AutoInfo.AUTO_XRmin + dxR * j

                            Dim proposedCustomSlidingSurface As New SurfaceLineModule.SurfaceLine

                            ' Tries GenerateReasonableCustomSurfaceNew first. Only if it reports
                            ' failure does GenerateReasonableCustomSurface get the same arguments
                            ' and the same SurfaceLine.
                            Dim surfaceGenerated As Boolean = SlopeStability2.GenerateReasonableCustomSurfaceNew(ActivePhaseNumber, designSection, AUTO_XL, AUTO_XR, proposedCustomSlidingSurface, nP, sideIndex, soilCodes, boringData, soilLayers, AutoInfo, projectModelData)
                            If Not surfaceGenerated Then
                                surfaceGenerated = SlopeStability2.GenerateReasonableCustomSurface(ActivePhaseNumber, designSection, AUTO_XL, AUTO_XR, proposedCustomSlidingSurface, nP, sideIndex, soilCodes, boringData, soilLayers, AutoInfo, projectModelData)
                            End If

                            If surfaceGenerated AndAlso SlopeSurfaceMeetsAngleLimitCriteria(proposedCustomSlidingSurface, surfaceSlopeSupportX, surfaceSlopeSupportY, AutoInfo) Then
                                AnalyzeSlopeStabilityCase(ActivePhaseNumber, designSection, soilCodes, sideIndex, boringData, soilLayers, AutoInfo, caseSlipPoint, caseValue, nRigidRetLayer, ActiveLayerIndex, surfaceSlopeSupportX, surfaceSlopeSupportY, caseFlag, leftBlockPoint, rightBlockPoint, actValue, pasValue, proposedCustomSlidingSurface, analyzeSlopeStabilityOnly, RWY, RWX, BinaryResources.GetDouble(9), caseDone, casePoint, caseOption, (BinaryResources.GetInt(0) <> 0), searchLog, showErrorMsg, projectModelData.Walls, projectModelData)
                                ' Best and current are updated together. This stage shows no
                                ' message per improvement, only the summary after the grid.
                                If Me.HasResult AndAlso Me.FactorOfSafety < minForceSafetyFactor Then
                                    minForceSafetyFactor = Me.FactorOfSafety
                                    currentSafetyFactor = Me.FactorOfSafety
                                    proposedCustomSlidingSurface.Copy(proposedCustomSlidingSurface, MainNeighbourInitialSearchSet)
                                    proposedCustomSlidingSurface.Copy(proposedCustomSlidingSurface, MainNeighbourPrevious)

                                    surfaceFound = (BinaryResources.GetInt(0) <> 0)
                                End If
                            End If

                        Catch ex As Exception
                        End Try
                    Next
                Next

                ' Without any surface, the method returns in the Else branch and leaves
                ' resultAnalysis and the stage flags untouched.
                If surfaceFound Then
                    str = TextDecoder.Decode("", 58131) & Math.Round(minForceSafetyFactor, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60236)
                    UnitConversions.ProjectName = str
                    UnitConversions.Update_TXTbox(TxtInfoBox, str)
                Else
                    str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 63387)
                    UnitConversions.ProjectName = str
                    UnitConversions.Update_TXTbox(TxtInfoBox, str)
                    Exit Sub
                End If
            End If

            ' Exploration surfaces are generated even when a surface was already found. Mild
            ' terrain uses the full-range generator, which also takes the soft-layer option; steep
            ' terrain uses its own generator.
            Dim explorationSurfaces As New List(Of SurfaceLineModule.SurfaceLine)
            If Not hasSteepTerrain Then
                GenerateExplorationSurfacesAcrossFullRange(AutoInfo, designSection, ActivePhaseNumber, sideIndex, soilCodes, boringData, soilLayers, projectModelData, nP, explorationSurfaces, BinaryResources.GetInt(19), AutoInfo.UseSoftLayerExploration, surfaceSlopeSupportX, surfaceSlopeSupportY)
            Else
                GenerateExplorationSurfacesForSteepTerrain(AutoInfo, designSection, ActivePhaseNumber, sideIndex, soilCodes, boringData, soilLayers, projectModelData, nP, explorationSurfaces, BinaryResources.GetInt(19), surfaceSlopeSupportX, surfaceSlopeSupportY)
            End If

            ' Each exploration surface that meets the angle limits is scored without the slice
            ' check. It replaces the best and current state only when its factor beats the best.
            For Each explorationSurface As SurfaceLineModule.SurfaceLine In explorationSurfaces
                Try
                    If SlopeSurfaceMeetsAngleLimitCriteria(explorationSurface, surfaceSlopeSupportX, surfaceSlopeSupportY, AutoInfo) Then
                        AnalyzeSlopeStabilityCase(ActivePhaseNumber, designSection, soilCodes, sideIndex, boringData, soilLayers, AutoInfo, caseSlipPoint, caseValue, nRigidRetLayer, ActiveLayerIndex, surfaceSlopeSupportX, surfaceSlopeSupportY, caseFlag, leftBlockPoint, rightBlockPoint, actValue, pasValue, explorationSurface, analyzeSlopeStabilityOnly, RWY, RWX, BinaryResources.GetDouble(9), caseDone, casePoint, caseOption, (BinaryResources.GetInt(0) <> 0), searchLog, showErrorMsg, projectModelData.Walls, projectModelData)
                        If Me.HasResult AndAlso Me.FactorOfSafety < minForceSafetyFactor Then
                            minForceSafetyFactor = Me.FactorOfSafety
                            currentSafetyFactor = Me.FactorOfSafety
                            explorationSurface.Copy(explorationSurface, MainNeighbourInitialSearchSet)
                            explorationSurface.Copy(explorationSurface, MainNeighbourPrevious)
                            ' Reports the new best along with the rounded X of its first and last
                            ' points.
                            str = TextDecoder.Decode("", 62110) & Math.Round(minForceSafetyFactor, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61497) & Math.Round(explorationSurface.Points(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 60812) & Math.Round(explorationSurface.Points(explorationSurface.Points.GetUpperBound(BinaryResources.GetInt(1))).X, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 60133)
                            UnitConversions.ProjectName = str
                            UnitConversions.Update_TXTbox(TxtInfoBox, str)
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next

            str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 62262)
            UnitConversions.ProjectName = str
            UnitConversions.Update_TXTbox(TxtInfoBox, str)

            ' Annealing state: DeltaY0 scales the random steps, temperature governs uphill
            ' acceptance, and the counters track acceptances per step and steps since the last new
            ' best.
            Dim DeltaY0 As Double = initialDelta
            Dim temperature As Double = initialTemperature
            ' successRatio and MinSuccessRatio start equal. successRatio keeps its previous value
            ' after any step in which too few trials were evaluated to recompute it.
            Dim successRatio As Double = BinaryResources.GetDouble(17)
            Dim MinSuccessRatio As Double = BinaryResources.GetDouble(17)
            Dim nI_accepted As Integer = BinaryResources.GetInt(1)
            Dim nI As Integer = BinaryResources.GetInt(1)
            Dim nonBestIterCounter As Integer = BinaryResources.GetInt(1)
            Dim changeThreshold As Double = BinaryResources.GetDouble(426)

            ' History of the best factor at the end of recent steps. It is filled with the
            ' starting best, so the first comparisons find no spread.
            Dim minSafetyFactorHistory(nIGroupLimit - BinaryResources.GetInt(0)) As Double
            For nIG = BinaryResources.GetInt(1) To nIGroupLimit - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                minSafetyFactorHistory(nIG) = minForceSafetyFactor
            Next

            ' Start time for the preview refresh test. It is set only once, so after the limit has
            ' elapsed every later new best triggers a repaint.
            Dim time As Date = Now
            Dim timeLimit As Integer = BinaryResources.GetInt(831)

            'Step 4: Simulated annealing search
            For tcStep = BinaryResources.GetInt(0) To MaxNTrials Step BinaryResources.GetInt(0)
                ' Acceptance and evaluation counters restart at each step, so the success ratio
                ' reflects the current temperature only.
                nI_accepted = BinaryResources.GetInt(1)
                nI = BinaryResources.GetInt(1)

                ' Trials per step: the larger of a stored minimum and nP times a stored factor.
                ' Surfaces with more points therefore get more trials.
                For nT = BinaryResources.GetInt(0) To Math.Max(BinaryResources.GetInt(54), nP * BinaryResources.GetInt(16)) Step BinaryResources.GetInt(0)
                    Try
                        ' Each trial perturbs one point of a fresh copy of the current state. A
                        ' rejected trial therefore leaves MainNeighbourPrevious intact.
                        MainNeighbourPrevious.Copy(MainNeighbourPrevious, neighbourPoint)

                        ' GetUpperBound on the points array gives the last index. It is used both
                        ' to pick the moved point and in the end-point checks.
                        Dim ptsUpperBound As Integer = neighbourPoint.Points.GetUpperBound(BinaryResources.GetInt(1))
                        Dim selectedPointIndex As Integer
                        Dim movingPointIsAtBoundary As Boolean = (BinaryResources.GetInt(1) <> 0)
                        ' With a stored probability an end point is moved and
                        ' movingPointIsAtBoundary is switched. Otherwise an interior index is
                        ' drawn from a range shortened by a stored offset.
                        If Rnd() < BinaryResources.GetDouble(286) Then
                            selectedPointIndex = If(Rnd() < BinaryResources.GetDouble(17), BinaryResources.GetInt(1), ptsUpperBound)
                            movingPointIsAtBoundary = (BinaryResources.GetInt(0) <> 0)
                        Else
                            selectedPointIndex = CInt(Rnd() * (ptsUpperBound - BinaryResources.GetInt(3))) + BinaryResources.GetInt(0)
                        End If

                        ' Separate draws for X and Y. Each becomes a signed step, and its
                        ' direction depends on whether the draw lies above a stored midpoint.
                        Dim Randomized_Sn_X As Double = Rnd()
                        Dim Randomized_Sn_Y As Double = Rnd()

                        ' Step size is DeltaY0 times the quantity (base raised to an exponent,
                        ' minus a stored constant). The base contains a term divided by DeltaY0,
                        ' and the exponent depends on how far a scaled draw lies from a stored
                        ' offset. DeltaY0 therefore shapes both the factor and the base as it
                        ' decays.
                        Dim maxDeltaX As Double = Math.Sign(Randomized_Sn_X - BinaryResources.GetDouble(17)) * DeltaY0 * (Math.Pow(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(9) / DeltaY0, Math.Abs(BinaryResources.GetDouble(11) * Randomized_Sn_X - BinaryResources.GetDouble(9))) - BinaryResources.GetDouble(9))
                        Dim maxDeltaY As Double = Math.Sign(Randomized_Sn_Y - BinaryResources.GetDouble(17)) * DeltaY0 * (Math.Pow(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(9) / DeltaY0, Math.Abs(BinaryResources.GetDouble(11) * Randomized_Sn_Y - BinaryResources.GetDouble(9))) - BinaryResources.GetDouble(9))

                        ' rangeX is the width of the XL window and rangeY the width of the XR
                        ' window. rangeY uses Abs, so an XR window entered from 40 down to 30
                        ' still gives 10.
                        Dim rangeX As Double = AutoInfo.AUTO_XLmax - AutoInfo.AUTO_XLmin
                        Dim rangeY As Double = Math.Abs(AutoInfo.AUTO_XRmax - AutoInfo.AUTO_XRmin)

                        ' Vertical scale for deltaY: the relief of the ground profile from its
                        ' highest to its lowest elevation.
                        Dim surfaceHeightRange As Double = GetMaxGroundElevation(surfaceSlopeSupportX, surfaceSlopeSupportY) - GetMinGroundElevation(surfaceSlopeSupportX, surfaceSlopeSupportY)

                        ' currentPoint is read before the move and gives the reference X for the
                        ' directed steps below.
                        Dim currentPoint As GraphDrawing2.DataPoint = neighbourPoint.Points(selectedPointIndex)

                        ' A point counts as in the left region when its index is at or below a
                        ' stored fraction of the last index, or is the first index. The right
                        ' region is defined the same way from the upper end.
                        Dim pointIsAtLeftBoundaries As Boolean = (selectedPointIndex <= ptsUpperBound * BinaryResources.GetDouble(5) Or selectedPointIndex = BinaryResources.GetInt(1))
                        Dim pointIsAtRightBoundaries As Boolean = (selectedPointIndex >= ptsUpperBound * BinaryResources.GetDouble(2) Or selectedPointIndex = ptsUpperBound)

                        ' This factor multiplies both steps and does not fall below a stored floor
                        ' as DeltaY0 decays.
                        Dim deltaXupperLimit As Double = Math.Max(BinaryResources.GetDouble(16), DeltaY0)
                        ' Steps use one stored attenuation until tcStep passes a stored fraction
                        ' of MaxNTrials, and another afterwards.
                        Dim tcStepAttenuationFactor As Double = If(tcStep < MaxNTrials * BinaryResources.GetDouble(22), BinaryResources.GetDouble(155), BinaryResources.GetDouble(5))

                        ' Horizontal scale depends on where the point lies. With an XL window of 0
                        ' to 8 and an XR window of 30 to 45, a left-region point uses 8, a
                        ' right-region point uses 15, and any other point uses 15, the larger of
                        ' the two.
                        Dim maxDeltaXatBoundaries As Double
                        If pointIsAtLeftBoundaries Then
                            maxDeltaXatBoundaries = rangeX
                        ElseIf pointIsAtRightBoundaries Then
                            maxDeltaXatBoundaries = rangeY
                        Else
                            maxDeltaXatBoundaries = Math.Max(rangeX, rangeY)
                        End If

                        ' End-point moves use a separate stored factor in place of the default
                        ' one.
                        Dim deltaXattenuationFactor As Double = BinaryResources.GetDouble(9)
                        If movingPointIsAtBoundary Then deltaXattenuationFactor = BinaryResources.GetDouble(17)

                        Dim deltaX As Double = maxDeltaX * maxDeltaXatBoundaries * tcStepAttenuationFactor * deltaXupperLimit * deltaXattenuationFactor
                        Dim deltaY As Double = maxDeltaY * surfaceHeightRange * tcStepAttenuationFactor * deltaXupperLimit * deltaXattenuationFactor
                        If Rnd() < BinaryResources.GetDouble(828) AndAlso Not movingPointIsAtBoundary Then ' IF NOT MOVING A POINT WITH TRAPPED BOUNDARIES RANDOMLY THEN MULTIPLY THE SHIFT BY A VALUE SO AS TO BREAK A DEAD LOOK.
                            deltaX *= BinaryResources.GetDouble(15)
                            deltaY *= BinaryResources.GetDouble(43)
                        End If

                        ' With a stored probability, the sign of deltaX is replaced by a direction
                        ' toward one end of a window. Math.Sign returns 0 when the point already
                        ' sits on the target, which makes deltaX zero for that trial.
                        If Rnd() < BinaryResources.GetDouble(69) Then
                            ' The two end-point branches also scale the step by a stored factor.
                            ' The region branches keep the step size and only set its direction.
                            If selectedPointIndex = 0 Then
                                If Rnd() < BinaryResources.GetDouble(17) Then ' MOVES THE LEFT STARTING POINT CLOSER TO THE LEFT MAX.
                                    deltaX = Math.Abs(deltaX) * BinaryResources.GetDouble(5) * Math.Sign(AutoInfo.AUTO_XLmax - currentPoint.X)
                                Else ' MOVES THE LEFT STARTING POINT CLOSER TO THE LEFT MIN.
                                    deltaX = Math.Abs(deltaX) * BinaryResources.GetDouble(5) * Math.Sign(AutoInfo.AUTO_XLmin - currentPoint.X)
                                End If
                            ElseIf selectedPointIndex = ptsUpperBound Then ' MOVES THE RIGHT ENDING POINT CLOSER TO THE RIGHT MAX
                                If Rnd() < BinaryResources.GetDouble(17) Then
                                    deltaX = Math.Abs(deltaX) * BinaryResources.GetDouble(5) * Math.Sign(AutoInfo.AUTO_XRmax - currentPoint.X)
                                Else ' MOVES THE RIGHT STARTING POINT CLOSER TO THE RIGHT MIN
                                    deltaX = Math.Abs(deltaX) * BinaryResources.GetDouble(5) * Math.Sign(AutoInfo.AUTO_XRmin - currentPoint.X)
                                End If
                            ElseIf pointIsAtLeftBoundaries AndAlso Rnd() < BinaryResources.GetDouble(17) Then ' MOVES NODES CLOSER TO LEFT MAX.
                                deltaX = Math.Abs(deltaX) * Math.Sign(AutoInfo.AUTO_XLmax - currentPoint.X)
                            ElseIf pointIsAtRightBoundaries AndAlso Rnd() < BinaryResources.GetDouble(17) Then ' MOVES NODES CLOSER TO RIGHT MIN.
                                deltaX = Math.Abs(deltaX) * Math.Sign(AutoInfo.AUTO_XRmin - currentPoint.X)
                            End If
                        End If

                        ' Copy of the point taken before the move, so any rejected or failing move
                        ' can put it back.
                        Dim tempPoint As GraphDrawing2.DataPoint = neighbourPoint.Points(selectedPointIndex)
                        Dim moveRejected As Boolean = (BinaryResources.GetInt(1) <> 0)
                        ' Random integer move mode: Rnd is scaled by a stored factor, truncated by
                        ' CInt and offset by a stored value, then passed to the move routine along
                        ' with moveRejected.
                        Dim moveMode As Integer = CInt(Rnd() * BinaryResources.GetFloat(5)) + BinaryResources.GetInt(0)

                        Try
                            ' Mild terrain uses AUTO_MovePoints. Steep terrain uses
                            ' AUTO_MovePointsFollowSurface, which takes four extra stored
                            ' arguments instead of the project data.
                            If Not hasSteepTerrain Then
                                AUTO_MovePoints(neighbourPoint, designSection, ActivePhaseNumber,
                                                selectedPointIndex, deltaX, deltaY,
                                                AutoInfo, NodeDirectionX0, NodeDirectionY0, moveMode, moveRejected,
                                                surfaceSlopeSupportX, surfaceSlopeSupportY, tempPoint, designSection.ProjectInfo, projectModelData)
                            Else
                                AUTO_MovePointsFollowSurface(neighbourPoint, designSection, ActivePhaseNumber,
                                                             selectedPointIndex, deltaX, deltaY,
                                                             AutoInfo, NodeDirectionX0, NodeDirectionY0, moveMode, moveRejected,
                                                             surfaceSlopeSupportX, surfaceSlopeSupportY, tempPoint,
                                                             (BinaryResources.GetInt(1) <> 0), BinaryResources.GetDouble(8), (BinaryResources.GetInt(1) <> 0), BinaryResources.GetDouble(8))
                            End If

                            ' A move the routine rejects is undone, and the trial ends without an
                            ' evaluation. It counts toward neither nI nor nI_accepted.
                            If moveRejected Then
                                neighbourPoint.Points(selectedPointIndex) = tempPoint
                                Continue For
                            End If

                            ' End-point moves face extra checks. The moved end must stay inside
                            ' its X window and keep its X order relative to its neighbour;
                            ' otherwise the old point is restored and the trial is skipped.
                            If movingPointIsAtBoundary Then
                                If selectedPointIndex = 0 Then
                                    If neighbourPoint.Points(BinaryResources.GetInt(1)).X < AutoInfo.AUTO_XLmin Or neighbourPoint.Points(BinaryResources.GetInt(1)).X > AutoInfo.AUTO_XLmax Then
                                        neighbourPoint.Points(selectedPointIndex) = tempPoint
                                        Continue For
                                    ElseIf ptsUpperBound > BinaryResources.GetInt(0) Then
                                        If neighbourPoint.Points(BinaryResources.GetInt(1)).X >= neighbourPoint.Points(BinaryResources.GetInt(0)).X Then
                                            neighbourPoint.Points(selectedPointIndex) = tempPoint
                                            Continue For
                                        End If
                                    End If
                                ElseIf selectedPointIndex = ptsUpperBound Then
                                    ' The XR window is taken through Min and Max so either entry
                                    ' order works: XRmin = 45 and XRmax = 30 give a window from 30
                                    ' to 45.
                                    Dim minPossibleXR As Double = Math.Min(AutoInfo.AUTO_XRmin, AutoInfo.AUTO_XRmax)
                                    Dim maxPossibleXR As Double = Math.Max(AutoInfo.AUTO_XRmin, AutoInfo.AUTO_XRmax)
                                    If neighbourPoint.Points(ptsUpperBound).X < minPossibleXR Or neighbourPoint.Points(ptsUpperBound).X > maxPossibleXR Then
                                        neighbourPoint.Points(selectedPointIndex) = tempPoint
                                        Continue For
                                    ElseIf ptsUpperBound > BinaryResources.GetInt(0) Then
                                        If neighbourPoint.Points(ptsUpperBound).X <= neighbourPoint.Points(ptsUpperBound - BinaryResources.GetInt(0)).X Then
                                            neighbourPoint.Points(selectedPointIndex) = tempPoint
                                            Continue For
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex2 As Exception
                            ' An exception inside the move or its checks is handled like a
                            ' rejection: the point is restored and the trial is skipped.
                            neighbourPoint.Points(selectedPointIndex) = tempPoint
                            Continue For
                        End Try


                        ' Only surfaces that meet the angle limits are analysed. nI counts these
                        ' analyses whether or not they yield a usable result.
                        If SlopeSurfaceMeetsAngleLimitCriteria(neighbourPoint, surfaceSlopeSupportX, surfaceSlopeSupportY, AutoInfo) Then
                            AnalyzeSlopeStabilityCase(ActivePhaseNumber, designSection, soilCodes, sideIndex, boringData, soilLayers, AutoInfo, caseSlipPoint, caseValue, nRigidRetLayer, ActiveLayerIndex, surfaceSlopeSupportX, surfaceSlopeSupportY, caseFlag, leftBlockPoint, rightBlockPoint, actValue, pasValue, neighbourPoint, analyzeSlopeStabilityOnly, RWY, RWX, BinaryResources.GetDouble(9), caseDone, casePoint, caseOption, (BinaryResources.GetInt(0) <> 0), searchLog, showErrorMsg, projectModelData.Walls, projectModelData)

                            nI += BinaryResources.GetInt(0)

                            ' Before acceptance is considered, a candidate also needs a result and
                            ' slice checks that pass within EnergyToleranceFactor.
                            If Me.HasResult AndAlso BaseSliceChecksAreProper(Me.Slices, EnergyToleranceFactor, designSection.ProjectInfo, debugThroughSearches) Then
                                candidateSafetyFactor = Me.FactorOfSafety

                                ' Acceptance treats the factor of safety as energy. A change at or
                                ' below a stored threshold is accepted outright, and a larger one
                                ' with probability exp(−ΔF / temperature). With ΔF = 0.02 and
                                ' temperature 0.1 that probability is exp(−0.2) ≈ 0.82; at
                                ' temperature 0.01 it falls to exp(−2) ≈ 0.14.
                                Dim ChangeInEnergy As Double = candidateSafetyFactor - currentSafetyFactor
                                Dim acceptNewIterationPoint As Boolean = (BinaryResources.GetInt(1) <> 0)
                                If ChangeInEnergy <= BinaryResources.GetDouble(8) Then
                                    acceptNewIterationPoint = (BinaryResources.GetInt(0) <> 0)
                                Else
                                    Dim safetyFactorProbabilityChange As Double = Math.Exp(-ChangeInEnergy / temperature)
                                    If Rnd() < safetyFactorProbabilityChange Then
                                        acceptNewIterationPoint = (BinaryResources.GetInt(0) <> 0)
                                    End If
                                End If

                                ' Every accepted candidate becomes the current state. Only a
                                ' candidate below the best factor also becomes the best, resets
                                ' nonBestIterCounter and is published.
                                If acceptNewIterationPoint Then
                                    nI_accepted += BinaryResources.GetInt(0)

                                    currentSafetyFactor = candidateSafetyFactor
                                    neighbourPoint.Copy(neighbourPoint, MainNeighbourPrevious)
                                    If candidateSafetyFactor < minForceSafetyFactor Then
                                        minForceSafetyFactor = candidateSafetyFactor
                                        neighbourPoint.Copy(neighbourPoint, MainNeighbourInitialSearchSet)
                                        nonBestIterCounter = BinaryResources.GetInt(1)

                                        ' Publishing copies Me's results and slices into
                                        ' resultAnalysis, passes soil-nail forces to
                                        ' designSection, records the side and sets the stage's co
                                        ' flag. resultAnalysis therefore follows each new best
                                        ' during the search.
                                        Copy(Me, resultAnalysis)
                                        CopySlices(Me, resultAnalysis)
                                        CopySoilNailForceToSoilNails(ActivePhaseNumber, Me, designSection)
                                        resultAnalysis.DR_Side = sideIndex
                                        designSection.Walls(BinaryResources.GetInt(1)).Stages(ActivePhaseNumber).co = (BinaryResources.GetInt(0) <> 0)

                                        Dim upperIndex As Integer = neighbourPoint.Points.GetUpperBound(BinaryResources.GetInt(1))
                                        ' boundaryTag marks a best that came from moving an end
                                        ' point. Any other move leaves it empty.
                                        Dim boundaryTag As String = If(movingPointIsAtBoundary AndAlso selectedPointIndex = 0, TextDecoder.Decode("", 58536), If(movingPointIsAtBoundary AndAlso selectedPointIndex = upperIndex, TextDecoder.Decode("", 62936), ""))
                                        str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 60926) & tcStep & TextDecoder.Decode("", 60928) & Math.Round(minForceSafetyFactor, BinaryResources.GetInt(15)) & boundaryTag &
                                            TextDecoder.Decode("", 60052) & Math.Round(neighbourPoint.Points(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(0)) &
                                            TextDecoder.Decode("", 61128) & Math.Round(AutoInfo.AUTO_XLmin, BinaryResources.GetInt(0)) &
                                            TextDecoder.Decode("", 57871) & Math.Round(AutoInfo.AUTO_XLmax, BinaryResources.GetInt(0)) &
                                            TextDecoder.Decode("", 60812) & Math.Round(neighbourPoint.Points(upperIndex).X, BinaryResources.GetInt(0)) &
                                            TextDecoder.Decode("", 61128) & Math.Round(AutoInfo.AUTO_XRmin, BinaryResources.GetInt(0)) &
                                            TextDecoder.Decode("", 57871) & Math.Round(AutoInfo.AUTO_XRmax, BinaryResources.GetInt(0)) &
                                            TextDecoder.Decode("", 58009)
                                        UnitConversions.ProjectName = str
                                        UnitConversions.Update_TXTbox(TxtInfoBox, str)
                                        ' When a main form is given, each new best is shown on it
                                        ' as a preview. The form is repainted only once timeLimit
                                        ' has elapsed since the annealing started.
                                        If HelixPileRef IsNot Nothing Then
                                            HelixPileRef.SetTemporarySurfaceForAutoIteration(Me)
                                            If GeometryHelpers.TimeFromStartExceedsLimit(time, timeLimit) Then
                                                HelixPileRef.Refresh()
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next

                'IF IT HAS BEEN TOO LONG SINCE A BETTER SF WAS FOUND, THEN FORCE TO EXPLORE BOUNDARIES
                If tcStep Mod BinaryResources.GetInt(21) = 0 AndAlso IsSearchTrappedNearBoundaries(MainNeighbourInitialSearchSet, AutoInfo) Then
                    ' Runs every few steps (a stored modulus) when IsSearchTrappedNearBoundaries
                    ' reports the best surface as stuck. The test looks at the best surface, but
                    ' ForceExplorationOfBoundaries pushes a copy of the current state.
                    Try
                        str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 62055) & tcStep & TextDecoder.Decode("", 59058)
                        UnitConversions.ProjectName = str
                        UnitConversions.Update_TXTbox(TxtInfoBox, str)
                        MainNeighbourPrevious.Copy(MainNeighbourPrevious, neighbourPoint)

                        ForceExplorationOfBoundaries(neighbourPoint, AutoInfo, tcStep, MaxNTrials)

                        If SlopeSurfaceMeetsAngleLimitCriteria(neighbourPoint, surfaceSlopeSupportX, surfaceSlopeSupportY, AutoInfo) Then
                            AnalyzeSlopeStabilityCase(ActivePhaseNumber, designSection, soilCodes, sideIndex, boringData, soilLayers, AutoInfo, caseSlipPoint, caseValue, nRigidRetLayer, ActiveLayerIndex, surfaceSlopeSupportX, surfaceSlopeSupportY, caseFlag, leftBlockPoint, rightBlockPoint, actValue, pasValue, neighbourPoint, analyzeSlopeStabilityOnly, RWY, RWX, BinaryResources.GetDouble(9), caseDone, casePoint, caseOption, (BinaryResources.GetInt(0) <> 0), searchLog, showErrorMsg, projectModelData.Walls, projectModelData)
                            ' This pushed candidate is kept only if it lowers the current factor.
                            ' It gets no slice check and no uphill acceptance.
                            If Me.HasResult AndAlso Me.FactorOfSafety < currentSafetyFactor Then
                                currentSafetyFactor = Me.FactorOfSafety
                                neighbourPoint.Copy(neighbourPoint, MainNeighbourPrevious)
                                If Me.FactorOfSafety < minForceSafetyFactor Then
                                    minForceSafetyFactor = Me.FactorOfSafety
                                    neighbourPoint.Copy(neighbourPoint, MainNeighbourInitialSearchSet)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If

                ' successRatio is nI_accepted / nI; for example, 3 accepted out of 12 evaluated
                ' gives 0.25. It is recomputed only when nI exceeds its starting value.
                If nI > BinaryResources.GetInt(1) Then
                    successRatio = nI_accepted / nI
                End If

                ' Temperature is scaled by one stored factor when the ratio is above a multiple of
                ' MinSuccessRatio, and by another when it is below a smaller multiple. Between the
                ' two, only the decay below changes it.
                If successRatio > BinaryResources.GetDouble(11) * MinSuccessRatio Then
                    temperature *= BinaryResources.GetDouble(17)
                ElseIf successRatio < BinaryResources.GetDouble(17) * MinSuccessRatio Then
                    temperature *= BinaryResources.GetDouble(11)
                End If

                ' DeltaY0 and temperature both decay by exp(−beta · tcStep^(k / nP)), where k is a
                ' stored constant. DeltaY0 is recomputed from initialDelta at each step, while
                ' temperature compounds on its adapted value and is held at or above a stored
                ' floor.
                DeltaY0 = initialDelta * Math.Exp(-beta * (tcStep ^ (BinaryResources.GetDouble(9) / nP)))
                temperature = Math.Max(temperature * Math.Exp(-beta * (tcStep ^ (BinaryResources.GetDouble(9) / nP))), BinaryResources.GetDouble(677))

                ' Shifts the history toward higher indices. The loop runs from the top down, so
                ' each entry is copied before it is overwritten, and the newest best then goes
                ' into the first slot.
                For h As Integer = nIGroupLimit - BinaryResources.GetInt(0) To BinaryResources.GetInt(0) Step -1
                    minSafetyFactorHistory(h) = minSafetyFactorHistory(h - BinaryResources.GetInt(0))
                Next
                minSafetyFactorHistory(BinaryResources.GetInt(1)) = minForceSafetyFactor

                ' The flag starts from one stored constant and switches to another as soon as any
                ' history entry differs from the newest by more than changeThreshold.
                Dim changeThresholdMet As Boolean = (BinaryResources.GetInt(0) <> 0)
                For h As Integer = BinaryResources.GetInt(0) To nIGroupLimit - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If Math.Abs(minSafetyFactorHistory(BinaryResources.GetInt(1)) - minSafetyFactorHistory(h)) > changeThreshold Then
                        changeThresholdMet = (BinaryResources.GetInt(1) <> 0)
                        Exit For
                    End If
                Next

                ' The annealing loop can end here only after more than nIGroupLimit steps, so the
                ' history holds real results rather than the initial fill.
                If changeThresholdMet AndAlso tcStep > nIGroupLimit Then
                    str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 58509) & tcStep & TextDecoder.Decode("", 61433) & Math.Round(minForceSafetyFactor, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 60236)
                    UnitConversions.ProjectName = str
                    UnitConversions.Update_TXTbox(TxtInfoBox, str)
                    Exit For
                End If


                'MAKES A FULL RESET OF THE SEARCH - DONT BE ATTACHED TO A BIASED PATH
                nonBestIterCounter += BinaryResources.GetInt(0)
                ' After a stored number of steps without a new best, the search is reset so it
                ' does not stay on one path.
                If nonBestIterCounter > BinaryResources.GetInt(71) Then
                    Try
                        str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 58058) & tcStep & TextDecoder.Decode("", 60236)
                        UnitConversions.ProjectName = str
                        UnitConversions.Update_TXTbox(TxtInfoBox, str)

                        ' With a stored probability, the reset draws a new surface between random
                        ' X positions in the two windows. Otherwise it returns to the best surface
                        ' and shakes it.
                        If Rnd() < BinaryResources.GetDouble(22) Then
                            Dim randomX As Double = AutoInfo.AUTO_XLmin + Rnd() * (AutoInfo.AUTO_XLmax - AutoInfo.AUTO_XLmin)
                            Dim randomY As Double = AutoInfo.AUTO_XRmin + Rnd() * (AutoInfo.AUTO_XRmax - AutoInfo.AUTO_XRmin)

                            ' The two draws are ordered so that randomX is not greater than
                            ' randomY: 18 and 15 become 15 and 18.
                            If randomX > randomY Then
                                Dim tempDouble As Double = randomX
                                randomX = randomY
                                randomY = tempDouble
                            End If

                            Try
                                Dim proposedCustomSlidingSurface As New SurfaceLineModule.SurfaceLine
                                If SlopeStability2.GenerateReasonableCustomSurfaceNew(ActivePhaseNumber, designSection, randomX, randomY, proposedCustomSlidingSurface, nP, sideIndex, soilCodes, boringData, soilLayers, AutoInfo, projectModelData) AndAlso SlopeSurfaceMeetsAngleLimitCriteria(proposedCustomSlidingSurface, surfaceSlopeSupportX, surfaceSlopeSupportY, AutoInfo) Then
                                    ' The generated surface becomes the current state before it is
                                    ' analysed. If the analysis gives no result,
                                    ' currentSafetyFactor keeps its previous value.
                                    proposedCustomSlidingSurface.Copy(proposedCustomSlidingSurface, MainNeighbourPrevious)

                                    AnalyzeSlopeStabilityCase(ActivePhaseNumber, designSection, soilCodes, sideIndex, boringData, soilLayers, AutoInfo, caseSlipPoint, caseValue, nRigidRetLayer, ActiveLayerIndex, surfaceSlopeSupportX, surfaceSlopeSupportY, caseFlag, leftBlockPoint, rightBlockPoint, actValue, pasValue, proposedCustomSlidingSurface, analyzeSlopeStabilityOnly, RWY, RWX, BinaryResources.GetDouble(9), caseDone, casePoint, caseOption, (BinaryResources.GetInt(0) <> 0), searchLog, showErrorMsg, projectModelData.Walls, projectModelData)
                                    If Me.HasResult Then
                                        currentSafetyFactor = Me.FactorOfSafety
                                    End If
                                End If
                            Catch ex3 As Exception
                            End Try

                        Else
                            ' The current state restarts from the best surface and the best
                            ' factor, and then each point is shifted with a stored probability.
                            MainNeighbourInitialSearchSet.Copy(MainNeighbourInitialSearchSet, MainNeighbourPrevious)
                            currentSafetyFactor = minForceSafetyFactor

                            Dim totalPts As Integer = MainNeighbourPrevious.Points.GetUpperBound(BinaryResources.GetInt(1))

                            Dim AUTO_xL_delta As Double = AutoInfo.AUTO_XLmax - AutoInfo.AUTO_XLmin
                            Dim AUTO_xR_delta As Double = Math.Abs(AutoInfo.AUTO_XRmax - AutoInfo.AUTO_XRmin)
                            Dim AUTO_z_max_delta As Double = GetMaxGroundElevation(surfaceSlopeSupportX, surfaceSlopeSupportY) - GetMinGroundElevation(surfaceSlopeSupportX, surfaceSlopeSupportY)
                            For i = BinaryResources.GetInt(1) To totalPts Step BinaryResources.GetInt(0)
                                If Rnd() < BinaryResources.GetDouble(17) Then
                                    ' Shifts come from AUTO_ReturnNormalDelta with a stored
                                    ' argument, scaled by a stored factor and by the wider X
                                    ' window for X or the ground relief for Y. End points get an
                                    ' extra stored factor on both shifts.
                                    Dim deltaX As Double = AUTO_ReturnNormalDelta(BinaryResources.GetDouble(43)) * Math.Max(AUTO_xL_delta, AUTO_xR_delta) * BinaryResources.GetDouble(5)
                                    Dim deltaY As Double = AUTO_ReturnNormalDelta(BinaryResources.GetDouble(43)) * AUTO_z_max_delta * BinaryResources.GetDouble(5)
                                    If i = BinaryResources.GetInt(1) Or i = totalPts Then
                                        deltaX *= BinaryResources.GetDouble(17)
                                        deltaY *= BinaryResources.GetDouble(17)
                                    End If
                                    Dim tempPoint As GraphDrawing2.DataPoint = MainNeighbourPrevious.Points(i)

                                    Dim moveRejected As Boolean = (BinaryResources.GetInt(1) <> 0)
                                    Dim moveMode As Integer = CInt(Rnd() * BinaryResources.GetFloat(5)) + BinaryResources.GetInt(0)
                                    Try
                                        AUTO_MovePoints(MainNeighbourPrevious, designSection, ActivePhaseNumber,
                                                        i, deltaX, deltaY,
                                                        AutoInfo, NodeDirectionX0, NodeDirectionY0, moveMode, moveRejected,
                                                        surfaceSlopeSupportX, surfaceSlopeSupportY, tempPoint, designSection.ProjectInfo, projectModelData)
                                        ' The shaken surface is not analysed here. The next trials
                                        ' compare against currentSafetyFactor, which still holds
                                        ' the best factor.
                                        If moveRejected Then MainNeighbourPrevious.Points(i) = tempPoint
                                    Catch ex2 As Exception
                                        MainNeighbourPrevious.Points(i) = tempPoint
                                    End Try
                                End If
                            Next
                        End If
                        ' The counter is reset after either branch, so the next reset waits the
                        ' full stored count again.
                        nonBestIterCounter = BinaryResources.GetInt(1)

                    Catch ex As Exception
                    End Try
                End If
            Next

            ' Reports the end of the annealing stage before the local refinement starts.
            str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 62136)
            UnitConversions.ProjectName = str
            UnitConversions.Update_TXTbox(TxtInfoBox, str)

            ' Local refinement starts from the best annealing surface, with the current factor set
            ' to the best factor.
            MainNeighbourInitialSearchSet.Copy(MainNeighbourInitialSearchSet, MainNeighbourPrevious)
            currentSafetyFactor = minForceSafetyFactor

            ' localStepScale scales every refinement step. After each sweep it is adapted: a sweep
            ' without improvement applies one stored multiplier under an upper cap, and an
            ' improving sweep applies another above a lower floor.
            Dim localStepScale As Double = BinaryResources.GetDouble(11)
            Dim localIter As Integer = BinaryResources.GetInt(1)
            Dim lastImprovementIter As Integer = BinaryResources.GetInt(1)
            Dim localIterLimit As Integer = BinaryResources.GetInt(831)
            Dim xLRange As Double = AutoInfo.AUTO_XLmax - AutoInfo.AUTO_XLmin
            Dim xRRange As Double = Math.Abs(AutoInfo.AUTO_XRmax - AutoInfo.AUTO_XRmin)
            Dim heightRange As Double = GetMaxGroundElevation(surfaceSlopeSupportX, surfaceSlopeSupportY) - GetMinGroundElevation(surfaceSlopeSupportX, surfaceSlopeSupportY)
            ' Step limits are a stored fraction of the wider X window and of the ground relief.
            Dim maxLocalDeltaX As Double = Math.Max(xLRange, xRRange) * BinaryResources.GetDouble(69)
            Dim maxLocalDeltaY As Double = heightRange * BinaryResources.GetDouble(69)

            ' Stops after maxIter sweeps, or when localIterLimit sweeps pass without a new best. A
            ' gain on the current surface that does not beat the best leaves lastImprovementIter
            ' unchanged.
            While localIter < maxIter AndAlso localIter - lastImprovementIter < localIterLimit
                localIter += BinaryResources.GetInt(0)
                Try
                    ' lastIndex is read from the current surface at the start of every sweep,
                    ' because the kick further down can replace that surface.
                    Dim lastIndex As Integer = MainNeighbourPrevious.Points.GetUpperBound(BinaryResources.GetInt(1))
                    Dim noImprovement As Boolean = (BinaryResources.GetInt(1) <> 0)
                    ' Greedy sweep: each point gets several trials, and the first trial that
                    ' improves is kept before the sweep moves on to the next point.
                    For pointIndex = BinaryResources.GetInt(1) To lastIndex Step BinaryResources.GetInt(0)
                        Try
                            ' Trials per point fall as localIter grows, through integer division
                            ' of localIter by a stored divisor, but never below a stored minimum.
                            For trial = BinaryResources.GetInt(0) To Math.Max(BinaryResources.GetInt(2), BinaryResources.GetInt(19) - localIter \ BinaryResources.GetInt(45)) Step BinaryResources.GetInt(0)
                                ' Each trial starts again from the current surface, so trials for
                                ' the same point do not build on one another.
                                MainNeighbourPrevious.Copy(MainNeighbourPrevious, neighbourPoint)
                                ' Random factors are centred on a stored midpoint and scaled by a
                                ' stored factor, so steps can go either way.
                                Dim randomFactorX As Double = (Rnd() - BinaryResources.GetDouble(17)) * BinaryResources.GetDouble(11)
                                Dim randomFactorY As Double = (Rnd() - BinaryResources.GetDouble(17)) * BinaryResources.GetDouble(11)
                                Dim boundaryFactor As Double = BinaryResources.GetDouble(9)
                                ' End points use a different stored step factor from interior
                                ' points.
                                If pointIndex = BinaryResources.GetInt(1) Or pointIndex = lastIndex Then
                                    boundaryFactor = BinaryResources.GetDouble(2)
                                End If
                                Dim localDeltaX As Double = randomFactorX * localStepScale * maxLocalDeltaX * boundaryFactor
                                Dim localDeltaY As Double = randomFactorY * localStepScale * maxLocalDeltaY * boundaryFactor
                                Dim localMoveMode As Integer = CInt(Rnd() * BinaryResources.GetFloat(5)) + BinaryResources.GetInt(0)
                                Dim savedPoint As GraphDrawing2.DataPoint = neighbourPoint.Points(pointIndex)
                                Dim localMoveRejected As Boolean = (BinaryResources.GetInt(1) <> 0)
                                Try
                                    AUTO_MovePoints(neighbourPoint, designSection, ActivePhaseNumber,
                                                    pointIndex, localDeltaX, localDeltaY,
                                                    AutoInfo, NodeDirectionX0, NodeDirectionY0, localMoveMode, localMoveRejected,
                                                    surfaceSlopeSupportX, surfaceSlopeSupportY, savedPoint, designSection.ProjectInfo, projectModelData)
                                    ' A rejected move needs no restore, because the next trial
                                    ' copies neighbourPoint from MainNeighbourPrevious again.
                                    If localMoveRejected Then
                                        Continue For
                                    End If
                                    ' End points get the same window and order checks as in the
                                    ' annealing stage.
                                    If pointIndex = BinaryResources.GetInt(1) Or pointIndex = lastIndex Then
                                        If pointIndex = 0 Then
                                            If neighbourPoint.Points(BinaryResources.GetInt(1)).X < AutoInfo.AUTO_XLmin Or neighbourPoint.Points(BinaryResources.GetInt(1)).X > AutoInfo.AUTO_XLmax Then
                                                Continue For
                                            ElseIf lastIndex > BinaryResources.GetInt(0) Then
                                                If neighbourPoint.Points(BinaryResources.GetInt(1)).X >= neighbourPoint.Points(BinaryResources.GetInt(0)).X Then
                                                    Continue For
                                                End If
                                            End If
                                        ElseIf pointIndex = lastIndex Then
                                            Dim minPossibleXR As Double = Math.Min(AutoInfo.AUTO_XRmin, AutoInfo.AUTO_XRmax)
                                            Dim maxPossibleXR As Double = Math.Max(AutoInfo.AUTO_XRmin, AutoInfo.AUTO_XRmax)
                                            If neighbourPoint.Points(lastIndex).X < minPossibleXR Or neighbourPoint.Points(lastIndex).X > maxPossibleXR Then
                                                Continue For
                                            ElseIf lastIndex > BinaryResources.GetInt(0) Then
                                                If neighbourPoint.Points(lastIndex).X <= neighbourPoint.Points(lastIndex - BinaryResources.GetInt(0)).X Then
                                                    Continue For
                                                End If
                                            End If
                                        End If
                                    End If
                                Catch ex4 As Exception
                                    Continue For
                                End Try

                                Try
                                    If SlopeSurfaceMeetsAngleLimitCriteria(neighbourPoint, surfaceSlopeSupportX, surfaceSlopeSupportY, AutoInfo) Then
                                        AnalyzeSlopeStabilityCase(ActivePhaseNumber, designSection, soilCodes, sideIndex, boringData, soilLayers, AutoInfo, caseSlipPoint, caseValue, nRigidRetLayer, ActiveLayerIndex, surfaceSlopeSupportX, surfaceSlopeSupportY, caseFlag, leftBlockPoint, rightBlockPoint, actValue, pasValue, neighbourPoint, analyzeSlopeStabilityOnly, RWY, RWX, BinaryResources.GetDouble(9), caseDone, casePoint, caseOption, (BinaryResources.GetInt(0) <> 0), searchLog, showErrorMsg, projectModelData.Walls, projectModelData)
                                        ' Acceptance here is strictly downhill: the candidate must
                                        ' pass the slice checks and lower currentSafetyFactor.
                                        If Me.HasResult AndAlso BaseSliceChecksAreProper(Me.Slices, EnergyToleranceFactor, designSection.ProjectInfo, debugThroughSearches) Then
                                            candidateSafetyFactor = Me.FactorOfSafety
                                            If candidateSafetyFactor < currentSafetyFactor Then
                                                currentSafetyFactor = candidateSafetyFactor
                                                neighbourPoint.Copy(neighbourPoint, MainNeighbourPrevious)
                                                noImprovement = (BinaryResources.GetInt(0) <> 0)
                                                If candidateSafetyFactor < minForceSafetyFactor Then
                                                    minForceSafetyFactor = candidateSafetyFactor
                                                    neighbourPoint.Copy(neighbourPoint, MainNeighbourInitialSearchSet)
                                                    lastImprovementIter = localIter
                                                    Copy(Me, resultAnalysis)
                                                    CopySlices(Me, resultAnalysis)
                                                    CopySoilNailForceToSoilNails(ActivePhaseNumber, Me, designSection)
                                                    resultAnalysis.DR_Side = sideIndex
                                                    ' Status is written only when localIter is a
                                                    ' multiple of a stored value.
                                                    If localIter Mod BinaryResources.GetInt(71) = 0 Then
                                                        Dim boundaryTag As String = If(pointIndex = 0, TextDecoder.Decode("", 58536), If(pointIndex = lastIndex, TextDecoder.Decode("", 62936), ""))
                                                        str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 58371) & localIter & TextDecoder.Decode("", 60928) & Math.Round(minForceSafetyFactor, BinaryResources.GetInt(15)) & boundaryTag & TextDecoder.Decode("", 60236)
                                                        UnitConversions.ProjectName = str
                                                        UnitConversions.Update_TXTbox(TxtInfoBox, str)
                                                    End If
                                                End If
                                                ' Leaves the trial loop for this point after the
                                                ' first improvement.
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Catch ex5 As Exception
                                End Try
                            Next
                        Catch ex6 As Exception
                        End Try
                    Next

                    ' noImprovement stays at its starting value only if no point in the sweep
                    ' improved the current surface.
                    If noImprovement Then
                        localStepScale = Math.Min(localStepScale * BinaryResources.GetDouble(50), BinaryResources.GetDouble(60))
                    Else
                        localStepScale = Math.Max(localStepScale * BinaryResources.GetDouble(251), BinaryResources.GetDouble(69))
                    End If

                    ' Kick after a long stall. When more than a stored count of sweeps have passed
                    ' since the last best and localIter is a multiple of another stored value, the
                    ' step scale resets. With a stored probability, a random surface is also tried
                    ' and kept if it beats the current factor.
                    If localIter - lastImprovementIter > BinaryResources.GetInt(54) AndAlso localIter Mod BinaryResources.GetInt(379) = 0 Then
                        localStepScale = BinaryResources.GetDouble(11)
                        If Rnd() < BinaryResources.GetDouble(82) Then
                            Try
                                Dim randomXL As Double = AutoInfo.AUTO_XLmin + Rnd() * (AutoInfo.AUTO_XLmax - AutoInfo.AUTO_XLmin)
                                Dim randomXR As Double = AutoInfo.AUTO_XRmin + Rnd() * (AutoInfo.AUTO_XRmax - AutoInfo.AUTO_XRmin)
                                Dim randomSurface As New SurfaceLineModule.SurfaceLine
                                If SlopeStability2.GenerateReasonableCustomSurfaceNew(ActivePhaseNumber, designSection, randomXL, randomXR, randomSurface, nP, sideIndex, soilCodes, boringData, soilLayers, AutoInfo, projectModelData) AndAlso SlopeSurfaceMeetsAngleLimitCriteria(randomSurface, surfaceSlopeSupportX, surfaceSlopeSupportY, AutoInfo) Then
                                    AnalyzeSlopeStabilityCase(ActivePhaseNumber, designSection, soilCodes, sideIndex, boringData, soilLayers, AutoInfo, caseSlipPoint, caseValue, nRigidRetLayer, ActiveLayerIndex, surfaceSlopeSupportX, surfaceSlopeSupportY, caseFlag, leftBlockPoint, rightBlockPoint, actValue, pasValue, randomSurface, analyzeSlopeStabilityOnly, RWY, RWX, BinaryResources.GetDouble(9), caseDone, casePoint, caseOption, (BinaryResources.GetInt(0) <> 0), searchLog, showErrorMsg, projectModelData.Walls, projectModelData)
                                    If Me.HasResult AndAlso Me.FactorOfSafety < currentSafetyFactor Then
                                        currentSafetyFactor = Me.FactorOfSafety
                                        randomSurface.Copy(randomSurface, MainNeighbourPrevious)
                                        If Me.FactorOfSafety < minForceSafetyFactor Then
                                            minForceSafetyFactor = Me.FactorOfSafety
                                            randomSurface.Copy(randomSurface, MainNeighbourInitialSearchSet)
                                            lastImprovementIter = localIter
                                        End If
                                    End If
                                End If
                            Catch ex7 As Exception
                            End Try
                        End If
                    End If

                    ' Ends refinement early once the step scale falls below a stored floor and no
                    ' new best has come for more than a stored count of sweeps.
                    If localStepScale < BinaryResources.GetDouble(16) AndAlso localIter - lastImprovementIter > BinaryResources.GetInt(45) Then
                        str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 63596) & localIter & TextDecoder.Decode("", 60230)
                        UnitConversions.ProjectName = str
                        UnitConversions.Update_TXTbox(TxtInfoBox, str)
                        Exit While
                    End If
                Catch ex As Exception
                End Try
            End While

            ' A best factor below the starting sentinel means at least one analysis produced a
            ' result that was stored as the best.
            If minForceSafetyFactor < BinaryResources.GetDouble(320) Then
                Try
                    MainNeighbourInitialSearchSet.Copy(MainNeighbourInitialSearchSet, initialSlidingSurface)

                    ' Re-analysis is needed because Me holds the results of the last candidate
                    ' evaluated, not those of the best. After this call, Me describes the best
                    ' surface.
                    AnalyzeSlopeStabilityCase(ActivePhaseNumber, designSection, soilCodes, sideIndex, boringData, soilLayers, AutoInfo, caseSlipPoint, caseValue, nRigidRetLayer, ActiveLayerIndex, surfaceSlopeSupportX, surfaceSlopeSupportY, caseFlag, leftBlockPoint, rightBlockPoint, actValue, pasValue, initialSlidingSurface, analyzeSlopeStabilityOnly, RWY, RWX, BinaryResources.GetDouble(9), caseDone, casePoint, caseOption, (BinaryResources.GetInt(0) <> 0), searchLog, showErrorMsg, projectModelData.Walls, projectModelData)

                    ' CallSoilNailMobilization is called with the same surface and case variables
                    ' after the re-analysis and before Me is copied into resultAnalysis.
                    CallSoilNailMobilization(ActivePhaseNumber, designSection, soilCodes, sideIndex, boringData, soilLayers, AutoInfo, caseSlipPoint, caseValue, nRigidRetLayer, ActiveLayerIndex, surfaceSlopeSupportX, surfaceSlopeSupportY, caseFlag, leftBlockPoint, rightBlockPoint, actValue, pasValue, initialSlidingSurface, analyzeSlopeStabilityOnly, RWY, RWX, caseDone, casePoint, caseOption, searchLog, showErrorMsg, projectModelData)
                    Copy(Me, resultAnalysis)
                    CopySlices(Me, resultAnalysis)
                    CopySoilNailForceToSoilNails(ActivePhaseNumber, Me, designSection)
                    resultAnalysis.DR_Side = sideIndex
                    designSection.Walls(BinaryResources.GetInt(1)).Stages(ActivePhaseNumber).co = (BinaryResources.GetInt(0) <> 0)

                    ' SetSlopeStabilityResultsForDS receives resultAnalysis only after all the
                    ' copies above are done.
                    SetSlopeStabilityResultsForDS(designSection, ActivePhaseNumber, AutoInfo, resultAnalysis)

                    ' The final report gives the best factor and the X of the first and last
                    ' points, each next to its window limits.
                    Dim lastPointIndex As Integer = MainNeighbourInitialSearchSet.Points.GetUpperBound(BinaryResources.GetInt(1))
                    str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 61808) & Math.Round(minForceSafetyFactor, BinaryResources.GetInt(15)) &
                        TextDecoder.Decode("", 57602) & Math.Round(MainNeighbourInitialSearchSet.Points(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(3)) &
                        TextDecoder.Decode("", 62427) & Math.Round(AutoInfo.AUTO_XLmin, BinaryResources.GetInt(3)) &
                        TextDecoder.Decode("", 62556) & Math.Round(AutoInfo.AUTO_XLmax, BinaryResources.GetInt(3)) &
                        TextDecoder.Decode("", 59658) & Math.Round(MainNeighbourInitialSearchSet.Points(lastPointIndex).X, BinaryResources.GetInt(3)) &
                        TextDecoder.Decode("", 62427) & Math.Round(AutoInfo.AUTO_XRmin, BinaryResources.GetInt(3)) &
                        TextDecoder.Decode("", 62556) & Math.Round(AutoInfo.AUTO_XRmax, BinaryResources.GetInt(3)) &
                        TextDecoder.Decode("", 58009)
                    UnitConversions.ProjectName = str
                    UnitConversions.Update_TXTbox(TxtInfoBox, str)

                    ' Repaints the main form, if one was passed, after the final results are
                    ' stored.
                    If HelixPileRef IsNot Nothing Then
                        HelixPileRef.Refresh()
                    End If
                Catch ex As Exception
                    ' An error in the final stage is reported with its message. resultAnalysis
                    ' then still holds the last best published during the annealing or refinement,
                    ' if there was one.
                    str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 59858) & ex.Message & TextDecoder.Decode("", 60236)
                    UnitConversions.ProjectName = str
                    UnitConversions.Update_TXTbox(TxtInfoBox, str)
                End Try
            Else
                ' Reports that no analysis produced a factor below the sentinel.
                str = TextDecoder.Decode("", 58281) & ActivePhaseNumber & TextDecoder.Decode("", 62757)
                UnitConversions.ProjectName = str
                UnitConversions.Update_TXTbox(TxtInfoBox, str)
            End If
        End Sub

    End Class
End Module
