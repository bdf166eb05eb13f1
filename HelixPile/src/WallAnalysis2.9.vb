Partial Module WallAnalysis2

    Partial Public Class ActiveSurfaceAnalyzer
        Inherits SlopeStability2.SlopeAnalysis

        ' ========== GLOBAL VARIABLES ==========

        Public Sub AnalyzePassiveSurfacePSOEnhanced(ByRef waterTableIndex As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef slopeAnalysis As SlopeStability2.SlopeAnalysis, ByRef statusBox As TextBox, ByRef stageIndex As Integer, ByRef angleLimitsLow() As Double, ByRef angleLimitsHigh() As Double, ByRef useWater As Boolean, ByRef factorA As Double, ByRef factorB As Double, ByRef mainForm As HelixPile.FormMainNew, ByRef optionA As Boolean, ByRef optionB As Boolean, ByRef useCorrection As Boolean, ByRef useExistingSurface As Boolean, ByRef logFile As FileUtilities.LogFile, ByRef logEnabled As Boolean, ByRef project As CountryLookup.ProjectModel, ByRef wedgeIndex As Integer)
            ' ===== ENHANCED PSO WITH MULTIPLE STARTING POSITIONS =====

            Dim StartTime As DateTime = Now

            ' The passive-force counterpart of AnalyzeActiveSurfacePSOEnhanced, with the same
            ' phases: reset, pre-search, seed the swarm, iterate, refine, finalize and report. Any
            ' exception is reported to statusBox and the method returns normally.
            Try
                ' ===== SECTION 1: INITIALIZATION =====
                InitializeEarthPressurePSOParameters()

                ' useConstrained is True only when SideIndex is above 0. The passive entries set
                ' SideIndex from Fs_st, so Fs_st = 1 selects the constrained best here.
                Dim useConstrained As Boolean = False      ' Use constrained best solution (true) or unconstrained best solution (false)
                If Me.SideIndex > 0 Then useConstrained = True

                ' The pre-search that follows calls FindInitialPassiveSurfaceForPSOEnhanced and
                ' passes SideIndex and useExistingSurface.
                UnitConversions.Update_TXTbox(statusBox, "GWT: " & waterTableIndex & "  Locating Initial Passive Slip Surface.")

                ' Find good starting position for passive force
                Dim initialSurface As SurfaceLineModule.SurfaceLine = FindInitialPassiveSurfaceForPSOEnhanced(waterTableIndex, design, codeSet, boring, soilLayers, Me.SearchLimits, wedgeIndex, stageIndex, angleLimitsLow, angleLimitsHigh, useWater, factorA, factorB, useExistingSurface, Me.SideIndex, project, statusBox)

                ' When the pre-search finds nothing, BestSurface stays Nothing from the reset and
                ' the swarm is seeded without a surface.
                If initialSurface IsNot Nothing Then
                    ' Calculate passive force and create initial particle
                    Me.BestSurface = New SurfaceLineModule.SurfaceLine()
                    ' BestSurface gets a fresh SurfaceLine filled through Copy from the
                    ' pre-searched surface.
                    initialSurface.Copy(initialSurface, Me.BestSurface)
                    ' The passive force is stored in BestActiveForce, the same field the active
                    ' search uses. The finalize step and the closing report read that field in
                    ' both directions.
                    Me.BestActiveForce = EvaluatePassiveForce(waterTableIndex, design, codeSet, boring, soilLayers, Me.SearchLimits, initialSurface, wedgeIndex, stageIndex, angleLimitsLow, angleLimitsHigh, useWater, factorA, factorB, useCorrection, useConstrained, BinaryResources.GetDouble(8), True, BinaryResources.GetDouble(9) - Me.RC_Side, project)

                    UnitConversions.Update_TXTbox(statusBox, "Enhanced GA in progress. Initial passive force = " & Math.Round(Me.BestActiveForce, 4) & design.ProjectInfo.b)
                End If

                ' ===== SECTION 2: SWARM INITIALIZATION =====
                If Not InitializePassiveForceSwarm(waterTableIndex, design, codeSet, boring, soilLayers, Me.SearchLimits, wedgeIndex, stageIndex, angleLimitsLow, angleLimitsHigh, useWater, factorA, factorB, useCorrection, logFile, logEnabled, project, initialSurface) Then
                    ' InitializePassiveForceSwarm returning False ends the run here, before any
                    ' refinement or timing report.
                    UnitConversions.Update_TXTbox(statusBox, "GWT: " & waterTableIndex & "  No solutions available.")
                    Exit Sub
                End If

                ' The message uses ParticleCount, which InitializeEarthPressurePSOParameters set
                ' at the start of this run.
                UnitConversions.Update_TXTbox(statusBox, "GWT: " & waterTableIndex & "  Searching for initial passive surface in " & Me._swarmSettings.ParticleCount & " iterations.")

                ' Evaluate initial swarm
                EvaluatePassiveForceSwarm(waterTableIndex, design, codeSet, boring, soilLayers, Me.SearchLimits, wedgeIndex, stageIndex, angleLimitsLow, angleLimitsHigh, useWater, factorA, factorB, useCorrection, logFile, logEnabled, project)

                ' Initialize global best
                UpdatePassiveForceBestSolutions()

                ' Calculate initial statistics
                CalculatePassiveForcePSOStatistics()

                ' ===== SECTION 3: MAIN PSO LOOP =====
                For iteration As Integer = 1 To Me._swarmSettings.TotalSteps
                    ' The iteration is recorded in the shared statistics before the move, so the
                    ' helper methods see the current step.
                    Me.SwarmStatistics3.Iteration = iteration
                    ' Update particle velocities and positions
                    If iteration > 1 Then UpdatePassiveForceSwarmVelocitiesAndPositionsConstrained(iteration, angleLimitsLow, angleLimitsHigh, Me.SearchLimits, design, waterTableIndex, project)

                    ' Evaluate current swarm (constrained and unconstrained)
                    EvaluatePassiveForceSwarm(waterTableIndex, design, codeSet, boring, soilLayers, Me.SearchLimits, wedgeIndex, stageIndex, angleLimitsLow, angleLimitsHigh, useWater, factorA, factorB, useCorrection, logFile, logEnabled, project)

                    ' Update global best solutions
                    UpdatePassiveForceBestSolutions()

                    ' Calculate statistics for current iteration
                    CalculatePassiveForcePSOStatistics()

                    ' Progress reporting
                    If iteration Mod 5 = 0 Or iteration = 1 Then
                        ' Progress is reported on iteration 1 and on every 5th iteration, showing
                        ' GlobalBest, MeanValue and ValidCount from the statistics just computed.
                        UnitConversions.Update_TXTbox(statusBox, "Iteration " & iteration & " of " & Me._swarmSettings.TotalSteps & ". GA Fitness = " & Math.Round(Me.SwarmStatistics3.GlobalBest, 4) & design.ProjectInfo.b & "; GL_best fitness = " & Math.Round(Me.SwarmStatistics3.MeanValue, 4) & design.ProjectInfo.b & "; unconstrained best count = " & Me.SwarmStatistics3.ValidCount & " of " & Me._swarmSettings.ParticleCount)
                        ' mainForm may be Nothing, in which case only the text box is updated.
                        If mainForm IsNot Nothing Then
                            DisplayBestPassiveForceSolution(mainForm)
                            mainForm.Refresh()
                        End If
                    End If

                    ' Adaptive parameter adjustment
                    If Me._swarmSettings.UseScaling Then UpdatePassiveForceAdaptiveParameters(iteration)

                    ' Check for convergence
                    If CheckPassiveForceConvergence() Then
                        ' Leaving on convergence also skips this iteration's diversity maintenance
                        ' below.
                        UnitConversions.Update_TXTbox(statusBox, "Convergence achieved at iteration " & iteration)
                        Exit For
                    End If

                    ' Diversity maintenance runs on every 10th iteration that has not converged.
                    If iteration Mod 10 = 0 Then MaintainPassiveForceSwarmDiversity(design, waterTableIndex, codeSet, boring, soilLayers, project)

                Next iteration

                ' ===== SECTION 4: LOCAL REFINEMENT AND CLEANUP =====
                UnitConversions.Update_TXTbox(statusBox, "Global search phase complete. Starting local refinement.")

                ' Local refinement runs after the loop whether it converged or ran all TotalSteps.
                LocalPassiveForceRefinementSearch(waterTableIndex, design, codeSet, boring, soilLayers, Me.SearchLimits, wedgeIndex, stageIndex, angleLimitsLow, angleLimitsHigh, useWater, factorA, factorB, useCorrection, logFile, logEnabled, project)

                ' Finalize results
                FinalizePassiveForcePSOResults(slopeAnalysis, waterTableIndex, design, Me.SearchLimits)

                ' ===== SECTION 5: PERFORMANCE REPORTING =====
                Me.SwarmStatistics3.Elapsed = Now - StartTime
                ' The reported force is BestActiveForce as left by refinement and finalizing.
                UnitConversions.Update_TXTbox(statusBox, "Best initial passive force = " & Math.Round(Me.BestActiveForce, 4) & design.ProjectInfo.b & " found in " & Math.Round(Me.SwarmStatistics3.Elapsed.TotalSeconds, 1) & " seconds.")

            Catch ex As Exception
                ' Only the message text reaches the user, and the exception is not rethrown.
                UnitConversions.Update_TXTbox(statusBox, "ERROR! Enhanced Passive PSO failed:" & ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Estimates how much wider surface is than reference along X. For each point after the
        ''' first, it takes the absolute ratio of the two offsets from point 0 and averages those
        ''' ratios. Example: reference X of 0, 2, 4 against surface X of 10, 13, 16 gives ratios 3/2
        ''' and 6/4, both 1.5; they are added onto the starting sum and divided by a count of 2.
        ''' </summary>
        Private Function CalculateOptimalScale(ByRef surface As SurfaceLineModule.SurfaceLine, ByRef reference As SurfaceLineModule.SurfaceLine) As Double
            Try
                ' A missing surface returns the same fallback resource value as every other
                ' failure path here.
                If surface Is Nothing OrElse reference Is Nothing Then
                    Return BinaryResources.GetDouble(9)
                End If

                Dim lastIndex As Integer = surface.Points.GetUpperBound(0)
                Dim referenceLastIndex As Integer = reference.Points.GetUpperBound(0)

                ' Both surfaces must have the same upper bound, so their points pair up by index.
                If lastIndex <> referenceLastIndex Then
                    Return BinaryResources.GetDouble(9)
                End If

                Dim ratioSum As Double = BinaryResources.GetDouble(8)
                Dim count As Integer = 0

                ' The loop starts at 1 because point 0 is the origin that all offsets are measured
                ' from.
                For index As Integer = 1 To lastIndex
                    Dim referenceOffset As Double = reference.Points(index).X - reference.Points(0).X
                    Dim surfaceOffset As Double = surface.Points(index).X - surface.Points(0).X

                    ' Reference offsets no larger than the resource threshold are skipped, which
                    ' avoids dividing by a near-zero offset.
                    If Math.Abs(referenceOffset) > BinaryResources.GetDouble(240) Then
                        ratioSum += Math.Abs(surfaceOffset / referenceOffset)
                        count += 1
                    End If
                Next

                ' If every offset was skipped, count stays 0 and the fallback is returned instead
                ' of dividing by zero.
                If count > 0 Then
                    Return ratioSum / count
                Else
                    Return BinaryResources.GetDouble(9)
                End If

            Catch ex As Exception
                Return BinaryResources.GetDouble(9)
            End Try
        End Function

        ''' <summary>
        ''' Resets the swarm settings and statistics at the start of each PSO run, active or
        ''' passive. It also sets BestActiveForce to the starting GlobalBest and clears BestSurface,
        ''' so any seed must be stored after this call.
        ''' </summary>
        Private Sub InitializeEarthPressurePSOParameters()
            ' Initialize PSO parameters with defaults

            With _swarmSettings
                ' The population size depends on whether SearchAlgorithm is 2, and the generation
                ' count on whether ActiveSide is 1. Both are read from the resource table.
                .ParticleCount = If(SearchAlgorithm = 2, BinaryResources.GetInt(76), BinaryResources.GetInt(42))       ' Population size
                .TotalSteps = If(ActiveSide = 1, BinaryResources.GetInt(54), BinaryResources.GetInt(45))              ' Max generations
                .InertiaWeight = BinaryResources.GetDouble(247)
                .CognitiveWeight = BinaryResources.GetDouble(11)
                .SocialWeight = BinaryResources.GetDouble(11)
                .MaxVelocity = BinaryResources.GetDouble(17)
                .DiversityThreshold = BinaryResources.GetDouble(240)
                ' UseScaling is always set to True here, so both PSO loops call their
                ' adaptive-parameter update on every iteration.
                .UseScaling = True
                .ScalingMode = 3
                .ScaleTarget = BinaryResources.GetDouble(5)
                .ScaleLimit = BinaryResources.GetDouble(679)
            End With

            ' Initialize swarm state
            With Me.SwarmStatistics3
                .Iteration = 0                             ' Current iteration number
                ' The starting GlobalBest depends on whether SideIndex is nonzero, and the two
                ' cases read different resource entries.
                .GlobalBest = If(SideIndex <> 0, BinaryResources.GetInt(1384), BinaryResources.GetInt(1383))      ' Global best fitness (Force)
                .MeanValue = BinaryResources.GetDouble(8)
                .Diversity = BinaryResources.GetDouble(8)
                ' All counters start at zero, so stagnation and validity counts never carry over
                ' from an earlier run.
                .StagnantCount = 0
                .ValidCount = 0
                .Elapsed = TimeSpan.Zero                   ' Set statistics initial TimeSpan to zero
                .ChangeInBest = BinaryResources.GetDouble(8)
            End With

            ' BestActiveForce starts from the same value as GlobalBest, and BestSurface stays
            ' Nothing until a seed or the swarm sets it.
            Me.BestActiveForce = Me.SwarmStatistics3.GlobalBest
            Me.BestSurface = Nothing              ' Initialize global best surface
        End Sub

        ''' <summary>
        ''' Finds one seed surface that maximizes the force, trying up to three approaches in order:
        ''' the stage's stored surface, a grid of end positions, then exploration surfaces. The
        ''' third approach runs only after one of the first two has succeeded. It returns Nothing
        ''' when nothing is found or an error escapes.
        ''' </summary>
        Private Function FindInitialActiveSurfaceForPSOEnhanced(ByRef waterTableIndex As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef searchSettings As SlopeStability2.SlopeSearchSettings, ByRef wedgeIndex As Integer, ByRef stageIndex As Integer, ByRef angleLimitsLow() As Double, ByRef angleLimitsHigh() As Double, ByRef useWater As Boolean, ByRef factorA As Double, ByRef factorB As Double, ByRef useExistingSurface As Boolean, ByRef project As CountryLookup.ProjectModel, ByRef statusBox As TextBox) As SurfaceLineModule.SurfaceLine
            ' Enhanced initial surface search with multiple approaches for both left and right analysis

            Dim bestCandidate As SurfaceLineModule.SurfaceLine = Nothing
            ' Starting value from the resource table; a grid or exploration surface must exceed it
            ' to be kept.
            Dim bestForce As Double = BinaryResources.GetDouble(676)
            Dim found As Boolean = False

            ' Errors inside single trials are caught inside the loops; anything escaping reaches
            ' the outer catch, which returns Nothing.
            Try
                ' ===== APPROACH 1: USE EXISTING SURFACE IF AVAILABLE =====
                If useExistingSurface AndAlso design.Walls(0).Stages(waterTableIndex).SurfaceLineList(0) IsNot Nothing Then
                    ' Use pre-positioned initial surface if available
                    Dim initialForce As Double = EvaluateActiveForce(waterTableIndex, design, codeSet, boring, soilLayers, searchSettings, design.Walls(0).Stages(waterTableIndex).SurfaceLineList(0), wedgeIndex, stageIndex, angleLimitsLow, angleLimitsHigh, useWater, factorA, factorB, False, (DR_Side > 0) = False, BinaryResources.GetDouble(8), True, BinaryResources.GetDouble(9) - Me.RC_Side, project)
                    ' A stored surface is accepted whenever its force is not NaN, with no
                    ' comparison against the starting bestForce.
                    If Not Double.IsNaN(initialForce) Then
                        bestCandidate = New SurfaceLineModule.SurfaceLine()
                        design.Walls(0).Stages(waterTableIndex).SurfaceLineList(0).Copy(design.Walls(0).Stages(waterTableIndex).SurfaceLineList(0), bestCandidate)
                        bestForce = initialForce
                        found = True

                        UnitConversions.Update_TXTbox(statusBox, "Initial force = " & Math.Round(bestForce, 3) & design.ProjectInfo.b)
                    End If
                End If

                ' ===== APPROACH 2: GRID-BASED STRATEGIC SEARCH =====
                If Not found Then
                    ' With 8 intervals, each loop visits 9 positions, from 0 to 8 inclusive.
                    Dim sampleCount As Integer = 8                         ' More samples for better search
                    ' Each trial surface has at least 10 segments, or AUTO_nP if that is larger.
                    Dim segmentCount As Integer = System.Math.Max(10, searchSettings.AUTO_nP)     ' More segments

                    ' For passive pressure, we want safer (larger) configurations
                    Dim dLeft As Double, dRight As Double

                    ' Only the searched side gets a nonzero step. Example: AUTO_XLmin 0 and
                    ' AUTO_XLmax 16 give dLeft = 2, so for DR_Side at zero or below XL takes the
                    ' values 0, 2, ..., 16.
                    If DR_Side <= 0 Then  ' Analyzing Left side - work on LEFT geometry
                        dLeft = (searchSettings.AUTO_XLmax - searchSettings.AUTO_XLmin) / sampleCount
                        dRight = BinaryResources.GetDouble(8)
                    Else  ' Analyzing Right side - work on RIGHT geometry
                        dLeft = BinaryResources.GetDouble(8)
                        dRight = (searchSettings.AUTO_XRmax - searchSettings.AUTO_XRmin) / sampleCount
                    End If

                    ' Try ALL combinations systematically
                    For column As Integer = 0 To sampleCount           ' All X_Left positions
                        For row As Integer = 0 To sampleCount         ' All X_Right positions
                            Try
                                Dim XL As Double, XR As Double

                                ' For DR_Side at zero or below, XL moves and XR stays at
                                ' AUTO_XRmax; otherwise XR moves and XL stays at AUTO_XLmax.
                                If DR_Side <= 0 Then  ' LEFT side analysis
                                    XL = searchSettings.AUTO_XLmin + dLeft * column
                                    XR = searchSettings.AUTO_XRmax
                                Else  ' RIGHT side analysis
                                    XL = searchSettings.AUTO_XLmax
                                    XR = searchSettings.AUTO_XRmin + dRight * row
                                End If

                                ' Each trial gets a fresh surface, which counts only if the wedge
                                ' generator succeeds and the surface passes the angle-limit check.
                                Dim trialSurface As New SurfaceLineModule.SurfaceLine()

                                ' Validate geometry meets minimum criteria
                                If GenerateReasonableTrialCustomSurfacePassiveWedge(waterTableIndex, design, XL, XR, trialSurface, segmentCount, DR_Side, codeSet, boring, soilLayers, searchSettings, False, project) AndAlso SlopeStability2.SlopeAnalysis.SlopeSurfaceMeetsAngleLimitCriteria(trialSurface, angleLimitsLow, angleLimitsHigh, searchSettings) Then
                                    ' Evaluate this surface
                                    Dim trialForce As Double = EvaluateActiveForce(waterTableIndex, design, codeSet, boring, soilLayers, searchSettings, trialSurface, wedgeIndex, stageIndex, angleLimitsLow, angleLimitsHigh, useWater, factorA, factorB, False, (DR_Side > 0) = False, BinaryResources.GetDouble(8), True, BinaryResources.GetDouble(9) - Me.RC_Side, project)

                                    ' Higher force wins and NaN results are ignored. If two trials
                                    ' give equal forces, the earlier one is kept.
                                    If Not Double.IsNaN(trialForce) AndAlso trialForce > bestForce Then
                                        bestForce = trialForce
                                        ' bestCandidate is allocated once and then refilled by
                                        ' Copy on each later improvement.
                                        If bestCandidate Is Nothing Then bestCandidate = New SurfaceLineModule.SurfaceLine()
                                        trialSurface.Copy(trialSurface, bestCandidate)
                                        found = True
                                    End If
                                End If

                            Catch ex As Exception
                                ' Skip failed combinations
                            End Try
                        Next
                    Next

                    ' The grid result is reported only on success; a grid that finds nothing
                    ' leaves found False, so the third approach is skipped.
                    If found Then
                        UnitConversions.Update_TXTbox(statusBox, "Grid search success - Force = " & Math.Round(bestForce, 3) & design.ProjectInfo.b)
                    End If
                End If

                ' ===== APPROACH 3: USE EXISTING CERTAINTY POINTS =====
                If found Then
                    Dim explorationSurfaces As New List(Of SurfaceLineModule.SurfaceLine)
                    ' The exploration uses 6 points when ActiveSide is 1 and 12 otherwise, with
                    ' the same segment rule as the grid.
                    Dim pointCount As Integer = If(Me.ActiveSide = 1, 6, 12)
                    Dim explorationSegments As Integer = System.Math.Max(10, searchSettings.AUTO_nP)     ' More segments

                    GenerateExplorationSurfacesForActiveForceAnalysis(searchSettings, design, waterTableIndex, DR_Side, codeSet, boring, soilLayers, project, explorationSegments, explorationSurfaces, pointCount, angleLimitsLow, angleLimitsHigh)

                    For Each candidate As SurfaceLineModule.SurfaceLine In explorationSurfaces
                        Try
                            ' Each exploration surface must pass the angle limits, and its force
                            ' must beat the best from the earlier approaches. Because found is
                            ' True, bestCandidate already exists and Copy refills it in place.
                            If SlopeStability2.SlopeAnalysis.SlopeSurfaceMeetsAngleLimitCriteria(candidate, angleLimitsLow, angleLimitsHigh, searchSettings) Then
                                Dim candidateForce As Double = EvaluateActiveForce(waterTableIndex, design, codeSet, boring, soilLayers, searchSettings, candidate, wedgeIndex, stageIndex, angleLimitsLow, angleLimitsHigh, useWater, factorA, factorB, False, (DR_Side > 0) = False, BinaryResources.GetDouble(8), True, BinaryResources.GetDouble(9) - Me.RC_Side, project)
                                If Not Double.IsNaN(candidateForce) AndAlso candidateForce > bestForce Then
                                    bestForce = candidateForce
                                    candidate.Copy(candidate, bestCandidate)

                                    ' The status is updated on every improvement, not only once at
                                    ' the end.
                                    UnitConversions.Update_TXTbox(statusBox, "Certainty points success - Force = " & Math.Round(bestForce, 3) & design.ProjectInfo.b)
                                End If
                            End If
                        Catch ex As Exception
                            ' Skip failed surfaces
                        End Try
                    Next
                End If

                ' ===== RETURN BEST RESULT =====
                Return bestCandidate

            Catch ex As Exception
                ' Nothing tells the PSO driver to skip seeding and build the swarm without an
                ' initial surface.
                Return Nothing
            End Try
        End Function

    End Class

End Module
