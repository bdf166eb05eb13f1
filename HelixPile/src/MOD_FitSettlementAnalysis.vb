' Fits soil parameters for one design stage to a field load test. The entry point chooses
' CPT-based, SPT-based or general fitting. The CPT path extracts a load-settlement curve, prepares
' settings, soils and boring, then runs a cascade: a scan of CPT_fs_PercentToUpper in 10-point
' steps, optional Newton-Raphson refinement, and, only if the ratio is still outside 1.0 ± 0.02, a
' scan of one PHI_SIDE value shared by all stages. Every candidate is scored through
' EvaluateCPTFitness and kept only if its ratio is positive and closer to 1.0, against a budget of
' 50 evaluations.
Partial Module MOD_FitSettlementAnalysis


    ''' <summary>
    ''' Adapts a step size from the recent fitness trend. The step size is kept between calls and
    ''' starts at 0.1, so each adjustment compounds on the previous one.
    ''' </summary>
    Public Class MutationController
        Private stepSize As Double = 0.1
        ''' <summary>
        ''' Rolling window of the most recent fitness values, oldest first; UpdateFitness keeps it
        ''' at no more than maxHistory entries.
        ''' </summary>
        Private fitnessHistory As New Queue(Of Double)
        Private Const maxHistory As Integer = 5

        Public Sub UpdateFitness(fitness As Double)
            fitnessHistory.Enqueue(fitness)
            ' Drops the oldest value so the window never exceeds five; on the sixth call the first
            ' value recorded is discarded.
            If fitnessHistory.Count > maxHistory Then fitnessHistory.Dequeue()
        End Sub

        ''' <summary>
        ''' Increases step size if fitness is steadily improving; decreases if stagnant or worsening.
        ''' </summary>
        Public Function AdjustStepSize(lastFitness As Double) As Double
            Dim improvementCount As Integer = 0
            ' The walk goes oldest to newest and compares the first entry against lastFitness.
            ' Each value lower than the one before it counts as an improvement, so lower fitness
            ' is treated as better.
            Dim previousFitness As Double = lastFitness

            ' For lastFitness 6 and a window of 5,4,3,2,1, all five comparisons count. For a
            ' window of 1,2,3, none count. With fewer than three values in the window the count
            ' can't reach 3, so the step can only shrink.
            For Each f As Double In fitnessHistory
                If f < previousFitness Then improvementCount += 1
                previousFitness = f
            Next

            ' Three or more improvements out of at most five grow the step by 10%; anything else
            ' shrinks it by 10%. For example, 0.1 becomes 0.11 or 0.09.
            If improvementCount >= 3 Then
                stepSize *= 1.1
            Else
                stepSize *= 0.9
            End If

            ' Clamp step size to safe bounds
            stepSize = Math.Max(0.001, Math.Min(1.0, stepSize))

            ' The clamped value is also stored, so the next call scales from it; repeated
            ' shrinking bottoms out at 0.001 and repeated growth stops at 1.0.
            Return stepSize
        End Function
    End Class

    ''' <summary>
    ''' Settings passed by reference into the fitting routines; besides the search settings it
    ''' carries BestRatioFitted back out to the caller.
    ''' </summary>
    Public Class GeneticParametersSettlementAnalysis

        Public tempC As PileAnalysisModule4.PileAnalyzer
        Public Property PopulationSize As Integer = 30
        Public Property NumGenerations As Integer = 50
        Public Property MutationRate As Double = 0.2
        Public Property EliteCount As Integer = 5
        Public Property CrossoverRate As Double = 0.7

        ''' <summary>
        ''' PerformCPTBasedFitting reads this. A value of 2 makes it return Nothing without fitting,
        ''' and any value other than 0, 1 or 2 leaves an empty PYresponse as the test curve.
        ''' </summary>
        Public Property SETTLEMENT_CURVE_TYPE As Integer = 0
        'if 0- use an envelope curve with a max settlement
        'if 1 - use the virgin curve only for fitting
        'if 2 - only test in compression

        Public Property EnableResidualStrengths As Boolean = False
        ''' <summary>
        ''' Stays at -1 until a CPT cascade finishes. FitCPTParametersCascaded then writes the best
        ''' ratio it reached, whether or not that ratio met the tolerance.
        ''' </summary>
        Public BestRatioFitted As Double = -1

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Sets the five search settings from the arguments and puts the curve type and
        ''' residual-strength flag back to their defaults of 0 and False.
        ''' </summary>
        Public Sub New(populationSize As Integer, numGenerations As Integer, mutationRate As Double,
                       eliteCount As Integer, crossoverRate As Double)

            Me.PopulationSize = populationSize
            Me.NumGenerations = numGenerations
            Me.MutationRate = mutationRate
            Me.EliteCount = eliteCount
            Me.CrossoverRate = crossoverRate
            SETTLEMENT_CURVE_TYPE = 0
            EnableResidualStrengths = False

        End Sub

    End Class

#Region "In-Situ Test Based Parameter Fitting, Class LoadTestFittingCalculator"

    Partial Public Class LoadTestFittingCalculator

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Stage-wise parameter fitting with in-situ test logic.
        ''' Automatically detects whether CPT or SPT-based fitting is needed.
        ''' </summary>
        Public Function PerformFitForStageWithInSituTestlogic(ByRef DS As SummaryTableBuilder.DesignSection,
            ByRef MyN As Integer,
            ByRef P3 As CountryLookup.ProjectModel,
            ByRef g As GeneticParametersSettlementAnalysis
) As List(Of EarthPressure.SoilLayer2)
            ' The two flags are worked out independently, but CPT takes precedence when both are
            ' set, so a section with both CPT and SPT data is fitted from CPT only.
            Dim PerformCPTfitting As Boolean = False
            Dim PerformSPTfitting As Boolean = False

            ' Reset stage-specific PHI_SIDE factor
            DS.Stages(MyN).GeneralInfo.PHI_SIDE_LOADTESTFIT = 1.0

            ' Determine which fitting method to use
            If DS.CPTindex >= 0 AndAlso DS.Stages(MyN).GeneralInfo.CPT_fsSideMethod > 0 Then
                ' CPT fitting needs both a CPT record on the section (index 0 or more) and a
                ' positive CPT side-friction method on this stage.
                PerformCPTfitting = True
            End If

            If DS.SPTindex >= 0 AndAlso DS.Stages(MyN).GeneralInfo.UsesSPTestimations() Then
                ' SPT fitting likewise needs an SPT record index of 0 or more and a stage that
                ' uses SPT estimations.
                PerformSPTfitting = True
            End If

            ' Perform appropriate fitting
            If PerformCPTfitting Then
                Return PerformCPTBasedFitting(DS, MyN, P3, g)
            ElseIf PerformSPTfitting Then
                Return PerformSPTBasedFitting(DS, MyN, P3, g)
            Else
                ' With neither in-situ test usable, the general stage fit is used.
                Return PerformFitForStage(DS, MyN, P3, g)
            End If
        End Function

        ''' <summary>
        ''' CPT-based parameter fitting using direct search optimization
        ''' </summary>
        Private Function PerformCPTBasedFitting(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef P3 As CountryLookup.ProjectModel, ByRef g As GeneticParametersSettlementAnalysis) As List(Of EarthPressure.SoilLayer2)


            ' Returns Nothing without fitting when there are no load-test records or the stage's
            ' test index is negative or past the last record. A failed fit also returns Nothing,
            ' so callers can't tell these cases apart.
            If MOD_LoadTest.LoadTestRecords Is Nothing Then Return Nothing
            If DS.Stages(MyN).LoadTestIndex < 0 Then Return Nothing
            If DS.Stages(MyN).LoadTestIndex > MOD_LoadTest.LoadTestRecords.GetUpperBound(0) Then Return Nothing

            ' Get pile base elevation for this stage
            Dim pileTypeBaseElevation As Double = DS.Anchors3(0).Z() - DS.Anchors3(0).Lfree() - DS.Anchors3(0).Lfix()

            ' Starts as an empty response and is replaced only for curve types 0 and 1.
            Dim PYsettlement As New PYresponse

            Dim testIndex As Integer = DS.Stages(MyN).LoadTestIndex

            ' Extract load-displacement curve for analysis
            Select Case g.SETTLEMENT_CURVE_TYPE
                Case 0 ' Use envelope curve with controlled max settlement
                    ' Envelope of the test curve, with 5 passed as the max-settlement argument of
                    ' ExtractEnvelopeWithMaxSettlement.
                    PYsettlement = MOD_LoadTest.LoadTestRecords(testIndex).ExtractEnvelopeWithMaxSettlement(5)
                Case 1 ' Use virgin curve only
                    PYsettlement = MOD_LoadTest.LoadTestRecords(testIndex).ExtractVirginCurve()
                Case 2 ' Compression only
                    ' Curve type 2 ends here with Nothing, before any settings, soils or boring
                    ' are prepared.
                    Return Nothing
            End Select

            ' Set up project and calculator objects for fitting
            Dim Mycalc As New PileAnalysisModule4.PileAnalyzer
            ' A new settings object is filled from the stage through CopyTo. Settlement analysis
            ' is then switched on for it, and its Ymax is set from the curve.
            Dim myST As New Helical_Analysis_Settings
            DS.Stages(MyN).GeneralInfo.CopyTo(myST)
            myST.PerformSettlementAnalysis = True
            ' The settlement limit is the largest Y value on the extracted curve; for example, a
            ' curve reaching 4.2 sets Settlement_Ymax to 4.2.
            myST.Settlement_Ymax = Array_FindMax(PYsettlement.Y)

            ' Initialize output and soil data
            Dim Myres As New HelicalPileResults
            Dim myExpandedSoils As New List(Of EarthPressure.SoilLayer2)
            ' The starting soil list is filled from the project's Sleeves. This is the list the
            ' cascade finally hands to ApplyCPTParameters.
            EarthPressure.SoilLayer2.CopyArray(P3.Sleeves, myExpandedSoils)

            ' Copy the boring used by this section
            Dim TempBoring As New BoringHelpers.Boring(False)
            ' Only the boring at DS.BoringIndex is copied into TempBoring, with both False flags
            ' passed through to CopyTo as given.
            With P3.Borings(DS.BoringIndex)
                .CopyTo(TempBoring, False, False)
            End With

            Dim OutSoils As List(Of EarthPressure.SoilLayer2) = Nothing

            ' Perform cascaded CPT parameter optimization
            Try
                ' Any exception thrown during the search is written to the console and turned into
                ' a Nothing result, so the caller never receives the exception itself.
                OutSoils = FitCPTParametersCascaded(
                pileTypeBaseElevation, PYsettlement, Mycalc, P3, TempBoring, DS, DS.Anchors3(0).MyPile,
                myST, myExpandedSoils, Myres, MyN, g)

            Catch ex As Exception
                Console.WriteLine("CPT fitting failed: " & ex.Message)
                OutSoils = Nothing
            End Try

            Return OutSoils

        End Function

        ''' <summary>
        ''' Runs the two-stage search and returns the soil layers produced by ApplyCPTParameters. It
        ''' records the final ratio in geneticParams.BestRatioFitted on both exit paths.
        ''' </summary>
        Private Function FitCPTParametersCascaded(
        ByVal pileBaseElevation As Double,
        ByVal PYsettlement As PYresponse,
        ByRef MyCalc As PileAnalysisModule4.PileAnalyzer,
        ByRef P3 As CountryLookup.ProjectModel,
        ByVal MyB As BoringHelpers.Boring,
        ByVal DS As SummaryTableBuilder.DesignSection,
        ByVal SP As Helical_Pile,
        ByVal MyST As Helical_Analysis_Settings,
        ByVal MySoilsInit As List(Of EarthPressure.SoilLayer2),
        ByVal RES As HelicalPileResults, ByVal stageNum As Integer, ByVal geneticParams As GeneticParametersSettlementAnalysis) As List(Of EarthPressure.SoilLayer2)

            ' ========================================================================================
            ' CASCADED CPT PARAMETER OPTIMIZATION WITH INDEPENDENT STAGES
            ' ========================================================================================

            Console.WriteLine("Cascaded CPT Parameter Optimization: Direct Search Method")
            Console.WriteLine("======================================================")
            Console.WriteLine("Stage 1: CPT_fs_PercentToUpper optimization (primary)")
            Console.WriteLine("Stage 2: PHI_SIDE optimization (secondary, if needed)")

            ' One PHI_SIDE slot per design stage is expected; the loops below write indices 0
            ' through numStages inclusive.
            Dim numStages As Integer = DS.GetNumberOfStages()
            Dim OptParams As New CPTOptimizationParameters(numStages)

            'Set target ratio and tolerance
            Dim targetRatio As Double = 1.0
            ' Success means a ratio between 0.98 and 1.02.
            Dim tolerance As Double = 0.02 ' ±2% tolerance
            ' Budget shared by both stages through the one evaluation counter.
            Dim maxEvaluations As Integer = 50 ' Total budget (vs 1500 for GA)

            ' ========================================================================================
            ' INITIALIZATION: Set reasonable starting points
            ' ========================================================================================

            ' Start CPT_fs_PercentToUpper at middle value
            OptParams.CPT_fs_PercentToUpper = 50.0 ' 50% of transition range

            ' Initialize PHI_SIDE values to 1.0 (neutral scaling)
            For i As Integer = 0 To numStages
                OptParams.PHI_SIDE(i) = 1.0
            Next

            ' Get baseline ratio with initial parameters
            Dim initialRatio As Double = -1.0
            ' Baseline run at CPT 50% and PHI_SIDE 1.0, counted as the first evaluation below.
            ' OptimizeCPTPercentage repeats this same evaluation for its own baseline without
            ' adding it to the count.
            Dim initialFitness As Double = EvaluateCPTFitness(P3, OptParams, PYsettlement, SP, DS, MyST,
                                                 RES, stageNum, MyCalc, MySoilsInit, initialRatio)

            Console.WriteLine($"Initial baseline: CPT=50%, PHI_SIDE=1.0, Ratio={initialRatio:F3}")


            ' ========================================================================================
            ' STAGE 1: OPTIMIZE CPT_fs_PercentToUpper (Primary Parameter)
            ' ========================================================================================

            Dim bestRatio As Double = initialRatio
            Dim evaluationCount As Integer = 1

            Console.WriteLine()
            Console.WriteLine("=== STAGE 1: CPT_fs_PercentToUpper Optimization ===")

            ' Call the CPT percentage optimization with all required parameters
            Dim cptResults As CPTOptimizationResults = OptimizeCPTPercentage(
                OptParams, targetRatio, tolerance, maxEvaluations, P3, PYsettlement,
                SP, DS, MyST, RES, stageNum, MyCalc, MySoilsInit, evaluationCount)

            ' Update parameters with CPT percentage results
            OptParams.CPT_fs_PercentToUpper = cptResults.BestCPT
            ' BestCPT stays at 50 when no candidate came closer to the target than the baseline
            ' did.
            bestRatio = cptResults.BestRatio
            ' The counter was also updated by reference during the call; this copies the same
            ' total from the result.
            evaluationCount = cptResults.EvaluationCount

            Console.WriteLine($"Stage 1 complete: Best CPT={OptParams.CPT_fs_PercentToUpper:F1}%, Ratio={bestRatio:F3}, Improvement={cptResults.RatioImprovement:F3}")

            ' Check if Stage 1 achieved target convergence
            If Math.Abs(bestRatio - targetRatio) <= tolerance Then
                ' A Stage 1 result within ±0.02 returns at once, leaving PHI_SIDE at 1.0 for every
                ' stage.
                Console.WriteLine("🎉 SUCCESS: Target ratio achieved in Stage 1!")
                Console.WriteLine($"Final CPT_fs_PercentToUpper: {OptParams.CPT_fs_PercentToUpper:F1}%")
                Console.WriteLine($"Final PHI_SIDE: {OptParams.PHI_SIDE(stageNum):F3} (unchanged)")
                Console.WriteLine($"Final ratio: {bestRatio:F3}")
                Console.WriteLine($"Total evaluations: {evaluationCount}")

                geneticParams.BestRatioFitted = bestRatio
                Return ApplyCPTParameters(OptParams, MySoilsInit, DS, stageNum)
            End If

            ' ========================================================================================
            ' STAGE 2: OPTIMIZE PHI_SIDE (Secondary Parameter)
            ' ========================================================================================

            Console.WriteLine()
            Console.WriteLine("=== STAGE 2: PHI_SIDE Optimization ===")
            Console.WriteLine($"Stage 1 didn't achieve target. Current ratio: {bestRatio:F3} (target: {targetRatio:F3})")

            ' Call the PHI_SIDE optimization with all required parameters
            Dim phiResults As CPTOptimizationResults = OptimizePHISide(
OptParams, targetRatio, tolerance, maxEvaluations - evaluationCount, P3, PYsettlement,
SP, DS, MyST, RES, stageNum, MyCalc, MySoilsInit, evaluationCount)

            ' Apply the best PHI_SIDE value to all stages (maintaining consistency)
            For i As Integer = 0 To numStages
                ' Every stage gets the single best PHI_SIDE. If no candidate beat the Stage 2
                ' baseline, BestPHI is the starting 1.0 and nothing changes.
                OptParams.PHI_SIDE(i) = phiResults.BestPHI
            Next

            ' Update best results
            bestRatio = phiResults.BestRatio
            evaluationCount = phiResults.EvaluationCount

            Console.WriteLine($"Stage 2 complete: Best PHI_SIDE={OptParams.PHI_SIDE(stageNum):F3}, Ratio={bestRatio:F3}, Improvement={phiResults.RatioImprovement:F3}")

            ' ========================================================================================
            ' FINAL RESULTS AND APPLICATION
            ' ========================================================================================

            Console.WriteLine()
            Console.WriteLine("=== CASCADED OPTIMIZATION COMPLETE ===")

            ' Whether or not the target was reached, the best parameters found are applied and
            ' returned; only the console message differs.
            If Math.Abs(bestRatio - targetRatio) <= tolerance Then
                Console.WriteLine("🎉 SUCCESS: Target ratio achieved!")
            Else
                Console.WriteLine("⚠️ Target not fully achieved, but best possible result found")
            End If

            Console.WriteLine($"Final CPT_fs_PercentToUpper: {OptParams.CPT_fs_PercentToUpper:F1}%")
            Console.WriteLine($"Final PHI_SIDE: {OptParams.PHI_SIDE(stageNum):F3}")
            Console.WriteLine($"Final ratio: {bestRatio:F3} (target: {targetRatio:F3})")
            Console.WriteLine($"Total evaluations: {evaluationCount} (vs ~1500 for GA)")
            ' evaluationCount is at least 1 here, so the printed factor is finite; for example, 20
            ' evaluations print 75.0x.
            Console.WriteLine($"Efficiency gain: {(1500.0 / evaluationCount):F1}x faster")

            geneticParams.BestRatioFitted = bestRatio

            Return ApplyCPTParameters(OptParams, MySoilsInit, DS, stageNum)

        End Function

        ''' <summary>
        ''' Optimize CPT_fs_PercentToUpper parameter using direct search.
        ''' </summary>
        Private Function OptimizeCPTPercentage(
        ByRef baseParams As CPTOptimizationParameters,
        ByVal targetRatio As Double,
        ByVal tolerance As Double,
        ByVal maxEvals As Integer,
            ByRef P3 As CountryLookup.ProjectModel,
        ByVal PYsettlement As PYresponse,
        ByVal SP As Helical_Pile,
        ByRef DS As SummaryTableBuilder.DesignSection, ByVal MyST As Helical_Analysis_Settings,
            ByVal RES As HelicalPileResults, ByVal stageNum As Integer, ByRef MyCalc As PileAnalysisModule4.PileAnalyzer,
            ByVal MySoils As List(Of EarthPressure.SoilLayer2), ByRef evalCount As Integer) As CPTOptimizationResults

            ' The result starts from the incoming parameters. If no candidate comes closer to the
            ' target than the baseline, the returned CPT and PHI are the ones passed in.
            Dim result As New CPTOptimizationResults()
            result.BestCPT = baseParams.CPT_fs_PercentToUpper
            result.BestPHI = baseParams.PHI_SIDE(stageNum)
            result.EvaluationCount = evalCount

            ' Get initial baseline
            Dim initialRatio As Double = -1.0
            ' Baseline ratio for this search; this evaluation is not added to evalCount.
            EvaluateCPTFitness(P3, baseParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, initialRatio)

            result.InitialRatio = initialRatio
            ' A baseline ratio of -1 counts as distance 2 from 1.0, so any positive candidate
            ' within 2 of the target replaces it.
            result.BestRatio = initialRatio

            Console.WriteLine($"Starting CPT optimization from {baseParams.CPT_fs_PercentToUpper:F1}% (ratio: {initialRatio:F3})")

            ' Determine search direction based on initial ratio
            ' If ratio > target: increase CPT% (reduce CPT influence)
            ' If ratio < target: decrease CPT% (increase CPT influence)
            Dim needsIncrease As Boolean = (initialRatio > targetRatio)
            ' A ratio equal to the target, or a non-positive baseline, selects the decreasing
            ' direction.
            Dim direction As String = If(needsIncrease, "increasing", "decreasing")

            Console.WriteLine($"Ratio analysis: {If(needsIncrease, "Under-predicting", "Over-predicting")} → {direction} CPT values")


            ' Define search range for CPT_fs_PercentToUpper
            Dim cptValues As New List(Of Double)

            ' From the usual start of 50 the candidates are 60, 70, 80, 90 upward or 40, 30, 20,
            ' 10 downward. A start above 80 gives an empty upward list, and a start below 20 gives
            ' an empty downward list.
            If needsIncrease Then
                ' Need to reduce CPT influence: search higher percentages
                For cptVal As Double = Math.Max(60.0, baseParams.CPT_fs_PercentToUpper + 10) To 90.0 Step 10.0
                    cptValues.Add(cptVal)
                Next
            Else
                ' Need to increase CPT influence: search lower percentages
                For cptVal As Double = Math.Min(40.0, baseParams.CPT_fs_PercentToUpper - 10) To 10.0 Step -10.0
                    cptValues.Add(cptVal)
                Next
            End If

            ' Evaluate each CPT percentage value
            For Each cptVal As Double In cptValues
                ' Checks the shared running count, so evaluations spent before this search also
                ' count against maxEvals.
                If evalCount >= maxEvals Then Exit For

                ' Each candidate starts from a clone of the base parameters, so only
                ' CPT_fs_PercentToUpper differs between runs.
                Dim testParams As CPTOptimizationParameters = baseParams.Clone()
                testParams.CPT_fs_PercentToUpper = cptVal

                Dim testRatio As Double = -1.0
                Dim testFitness As Double = EvaluateCPTFitness(P3, testParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, testRatio)
                evalCount += 1

                Console.WriteLine($"  CPT={cptVal:F1}% → Ratio={testRatio:F3}, Distance={Math.Abs(testRatio - targetRatio):F3}")

                ' Check if this is a new best solution
                If testRatio > 0 AndAlso Math.Abs(testRatio - targetRatio) < Math.Abs(result.BestRatio - targetRatio) Then
                    ' A candidate must return a positive ratio and be strictly closer to the
                    ' target than the best so far; on a tie the earlier value is kept.
                    result.BestCPT = cptVal
                    result.BestRatio = testRatio
                    result.BestFitness = testFitness

                    Console.WriteLine($"    ★ New best CPT solution!")

                    ' Check for convergence
                    If Math.Abs(testRatio - targetRatio) <= tolerance Then
                        Console.WriteLine($"    🎯 Convergence achieved!")
                        Exit For
                    End If
                End If

                ' Early termination if ratio is getting worse
                If Math.Abs(testRatio - targetRatio) > Math.Abs(result.BestRatio - targetRatio) * 1.5 Then
                    ' Stops the scan once a candidate is more than 1.5 times as far from the
                    ' target as the best. For example, a best distance of 0.10 and a candidate
                    ' distance of 0.16 end it. A candidate that has just become the best never
                    ' triggers this.
                    Console.WriteLine($"    📉 Ratio getting worse, stopping CPT search")
                    Exit For
                End If
            Next

            ' Local refinement using Newton-Raphson on CPT percentage
            If evalCount < maxEvals - 5 And Math.Abs(result.BestRatio - targetRatio) > tolerance Then
                ' Refinement runs only if evalCount is below maxEvals - 5 (below 45 of 50) and the
                ' best ratio is still outside tolerance.
                Console.WriteLine("Attempting Newton-Raphson refinement...")
                ' baseParams still holds the search's starting CPT. Refinement uses it only as a
                ' template for clones and moves from result.BestCPT.
                result = RefineWithNewtonRaphson(result, baseParams, targetRatio, tolerance,
                                                       P3, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, evalCount, maxEvals)
            End If

            result.EvaluationCount = evalCount
            ' Positive when the search moved closer to the target. For example, a baseline of 1.30
            ' and a best of 1.05 give 0.30 - 0.05 = 0.25. It is zero when nothing improved.
            result.RatioImprovement = Math.Abs(initialRatio - targetRatio) - Math.Abs(result.BestRatio - targetRatio)

            Console.WriteLine($"CPT optimization complete: {result.BestCPT:F1}% → Ratio={result.BestRatio:F3}")

            Return result
        End Function

        ''' <summary>
        ''' Optimize PHI_SIDE parameter using direct search.
        ''' </summary>
        Private Function OptimizePHISide(
    ByRef baseParams As CPTOptimizationParameters,
    ByVal targetRatio As Double,
    ByVal tolerance As Double,
    ByVal maxEvals As Integer,
        ByRef P3 As CountryLookup.ProjectModel,
    ByVal PYsettlement As PYresponse,
    ByVal SP As Helical_Pile,
    ByRef DS As SummaryTableBuilder.DesignSection, ByVal MyST As Helical_Analysis_Settings,
        ByVal RES As HelicalPileResults,
        ByVal stageNum As Integer, ByRef MyCalc As PileAnalysisModule4.PileAnalyzer,
        ByVal MySoils As List(Of EarthPressure.SoilLayer2), ByRef evalCount As Integer) As CPTOptimizationResults


            ' Mirrors the CPT search for PHI_SIDE, but has no Newton-Raphson stage and sets
            ' PHI_SIDE for every stage at once.
            Dim result As New CPTOptimizationResults()
            result.BestCPT = baseParams.CPT_fs_PercentToUpper
            result.BestPHI = baseParams.PHI_SIDE(stageNum)
            result.EvaluationCount = evalCount

            ' Get initial baseline
            Dim initialRatio As Double = -1.0
            ' Baseline for this search; as in the CPT search, this evaluation is not added to
            ' evalCount.
            EvaluateCPTFitness(P3, baseParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, initialRatio)

            result.InitialRatio = initialRatio
            result.BestRatio = initialRatio

            Console.WriteLine($"Starting PHI_SIDE optimization from {baseParams.PHI_SIDE(stageNum):F1} (ratio: {initialRatio:F3})")

            ' Determine search direction based on initial ratio
            Dim needsIncrease As Boolean = (initialRatio > targetRatio)
            Dim direction As String = If(needsIncrease, "increasing", "decreasing")

            Console.WriteLine($"Ratio analysis: {If(needsIncrease, "Under-predicting", "Over-predicting")} → {direction} PHI_SIDE values")

            ' Define search range for PHI_SIDE
            Dim phiValues As New List(Of Double)

            If needsIncrease Then
                ' Upward candidates run from 1.1, or 0.1 above the current value if that is
                ' larger, to 2.0; from 1.0 that gives ten values. The tiny addition to the limit
                ' keeps 2.0 in the list despite rounding in the repeated 0.1 additions.
                For phiVal As Double = Math.Max(1.1, baseParams.PHI_SIDE(stageNum) + 0.1) To 2.0 + 0.000001 Step 0.1
                    phiValues.Add(phiVal)
                Next
            Else
                ' Downward candidates start at 0.9, or 0.1 below the current value if that is
                ' lower, and step toward 0.3.
                For phiVal As Double = Math.Min(0.9, baseParams.PHI_SIDE(stageNum) - 0.1) To 0.3 Step -0.1
                    phiValues.Add(phiVal)
                Next
            End If

            ' Evaluate each PHI_SIDE value
            For Each phiVal As Double In phiValues
                ' Compared with the running count, as in the CPT search.
                If evalCount >= maxEvals Then Exit For

                Dim testParams As CPTOptimizationParameters = baseParams.Clone()

                ' Apply PHI_SIDE to all stages
                For i As Integer = 0 To testParams.PHI_SIDE.Length - 1
                    ' Unlike the CPT search, every PHI_SIDE entry of the clone is overwritten, so
                    ' each candidate is tested with one PHI_SIDE across all stages.
                    testParams.PHI_SIDE(i) = phiVal
                Next

                Dim testRatio As Double = -1.0
                Dim testFitness As Double = EvaluateCPTFitness(P3, testParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, testRatio)
                evalCount += 1

                Console.WriteLine($"  PHI_SIDE={phiVal:F1} → Ratio={testRatio:F3}, Distance={Math.Abs(testRatio - targetRatio):F3}")

                ' Check if this is a new best solution
                If testRatio > 0 AndAlso Math.Abs(testRatio - targetRatio) < Math.Abs(result.BestRatio - targetRatio) Then
                    ' Same acceptance rule as the CPT scan: the ratio must be positive and
                    ' strictly closer to the target.
                    result.BestPHI = phiVal
                    result.BestRatio = testRatio
                    result.BestFitness = testFitness

                    Console.WriteLine($"    ★ New best PHI_SIDE solution!")

                    ' Check for convergence
                    If Math.Abs(testRatio - targetRatio) <= tolerance Then
                        Console.WriteLine($"    🎯 Convergence achieved!")
                        Exit For
                    End If
                End If

                ' Early termination if ratio is getting worse
                If Math.Abs(testRatio - targetRatio) > Math.Abs(result.BestRatio - targetRatio) * 1.5 Then
                    ' Same 1.5-times distance cutoff as the CPT scan.
                    Console.WriteLine($"    📉 Ratio getting worse, stopping PHI_SIDE search")
                    Exit For
                End If
            Next

            result.EvaluationCount = evalCount
            ' Same improvement measure as the CPT search, measured from this search's own
            ' baseline.
            result.RatioImprovement = Math.Abs(result.InitialRatio - targetRatio) - Math.Abs(result.BestRatio - targetRatio)

            Console.WriteLine($"PHI_SIDE optimization complete: {result.BestPHI:F3} → Ratio={result.BestRatio:F3}")

            Return result
        End Function

        ''' <summary>
        ''' Newton-Raphson refinement for CPT_fs_PercentToUpper parameter.
        ''' </summary>
        Private Function RefineWithNewtonRaphson(
    ByVal currentBest As CPTOptimizationResults,
    ByRef baseParams As CPTOptimizationParameters,
    ByVal targetRatio As Double,
    ByVal tolerance As Double,
        ByRef P3 As CountryLookup.ProjectModel,
    ByVal PYsettlement As PYresponse,
    ByVal SP As Helical_Pile,
    ByRef DS As SummaryTableBuilder.DesignSection, ByVal MyST As Helical_Analysis_Settings,
        ByVal RES As HelicalPileResults, ByVal stageNum As Integer, ByRef MyCalc As PileAnalysisModule4.PileAnalyzer,
            ByVal MySoils As List(Of EarthPressure.SoilLayer2), ByRef evalCount As Integer, ByVal maxEvals As Integer) As CPTOptimizationResults

            ' Continues from the best point of the scan. result changes only when a step lands
            ' closer to the target.
            Dim result As CPTOptimizationResults = currentBest
            Dim currentCPT As Double = currentBest.BestCPT
            ' Half-width of the central difference: the ratio is sampled 5 CPT points below and 5
            ' above the current value.
            Dim deltaStep As Double = 5.0 ' Step size for finite difference

            Console.WriteLine($"Newton-Raphson refinement starting from CPT={currentCPT:F1}%")

            Dim iterations As Integer = 1
            ' Each iteration spends three evaluations, and an iteration starts only while
            ' evalCount is below maxEvals - 2, e.g. below 48 of 50.
            Do While evalCount < maxEvals - 2 ' Leave room for final evaluation

                ' Calculate gradient using finite difference
                Dim plusParams As CPTOptimizationParameters = baseParams.Clone()
                Dim minusParams As CPTOptimizationParameters = baseParams.Clone()

                ' Despite the names, plusParams holds the lower CPT (clamped at 5) and its ratio
                ' goes into ratioMinus. minusParams holds the higher CPT (clamped at 95) and feeds
                ' ratioPlus. The derivative divides by upper minus lower, so the pairing stays
                ' consistent.
                plusParams.CPT_fs_PercentToUpper = Math.Max(5.0, currentCPT - deltaStep)
                minusParams.CPT_fs_PercentToUpper = Math.Min(95.0, currentCPT + deltaStep)

                Dim ratioMinus As Double = -1.0
                Dim ratioPlus As Double = -1.0

                EvaluateCPTFitness(P3, plusParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, ratioMinus)
                EvaluateCPTFitness(P3, minusParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, ratioPlus)

                evalCount += 2

                ' A non-positive ratio from either side ends refinement; both samples have already
                ' been evaluated and counted.
                If ratioMinus <= 0 Or ratioPlus <= 0 Then
                    Console.WriteLine("  N-R: Invalid ratios, stopping")
                    Exit Do
                End If

                ' Calculate derivative
                Dim derivative As Double = (ratioPlus - ratioMinus) / (minusParams.CPT_fs_PercentToUpper - plusParams.CPT_fs_PercentToUpper)

                ' Example: CPT 40 is sampled at 35 and 45, and ratios of 1.20 and 1.10 give (1.10
                ' - 1.20) / 10 = -0.01 per point. A slope smaller than 0.001 in size would give
                ' very large steps, so refinement stops instead.
                If Math.Abs(derivative) < 0.001 Then
                    Console.WriteLine($"  N-R: Gradient too small, stopping")
                    Exit Do
                End If

                ' Newton-Raphson step
                Dim [error] As Double = result.BestRatio - targetRatio
                ' Solves for the CPT change that brings the best ratio to the target along a
                ' straight line. With a ratio of 1.15 and a slope of -0.01, the step is -(0.15) /
                ' -0.01 = +15, so CPT 40 moves to 55.
                Dim cptAdjustment As Double = -[error] / derivative

                ' Limit step size to prevent wild jumps
                cptAdjustment = Math.Max(-20.0, Math.Min(20.0, cptAdjustment))

                ' The step is first limited to ±20 points, then the new value is kept within 5 to
                ' 95. For example, a step of +30 from 80 becomes +20 and then 95.
                Dim newCPT As Double = currentCPT + cptAdjustment
                newCPT = Math.Max(5.0, Math.Min(95.0, newCPT))

                Console.WriteLine($"  N-R iteration {iterations}: Gradient={derivative:F4}, Step={cptAdjustment:F1}, NewCPT={newCPT:F1}%")

                ' Test the new CPT value
                Dim testParams As CPTOptimizationParameters = baseParams.Clone()
                testParams.CPT_fs_PercentToUpper = newCPT

                Dim testRatio As Double = -1.0
                Dim testFitness As Double = EvaluateCPTFitness(P3, testParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, testRatio)
                evalCount += 1

                ' Update if improved
                If testRatio > 0 AndAlso Math.Abs(testRatio - targetRatio) < Math.Abs(result.BestRatio - targetRatio) Then
                    ' Accepting the step also moves currentCPT, so the next gradient is taken
                    ' around the new best.
                    result.BestCPT = newCPT
                    result.BestRatio = testRatio
                    result.BestFitness = testFitness
                    currentCPT = newCPT

                    Console.WriteLine($"    ✓ N-R improved: Ratio={testRatio:F3}, Distance={Math.Abs(testRatio - targetRatio):F3}")

                    ' Check for convergence
                    If Math.Abs(testRatio - targetRatio) <= tolerance Then
                        Console.WriteLine($"    🎯 N-R achieved convergence!")
                        Exit Do
                    End If
                Else
                    ' A step that doesn't get closer ends refinement at once, keeping the previous
                    ' best.
                    Console.WriteLine($"    ✗ N-R didn't improve, stopping")
                    Exit Do
                End If

                iterations += 1
                ' Iterations count from 1, so at most three steps are tried, costing up to nine
                ' evaluations.
                If iterations > 3 Then Exit Do ' Limit N-R iterations
            Loop

            Return result
        End Function

    End Class

#End Region

End Module
