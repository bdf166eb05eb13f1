Partial Module MOD_FitSettlementAnalysis


    Partial Public Class LoadTestFittingCalculator

#Region "SPT Parameter Optimization Methods"

        ''' <summary>
        ''' Optimize mTipElasticResponse (φ₂) for general SPT (Shaft and Point Test) cases with ratio-focused fitting
        ''' This parameter controls the shape around the elastic portion
        ''' </summary>
        ''' <param name="baseParams">Base optimization parameters</param>
        ''' <param name="targetRatio">Target settlement ratio to achieve</param>
        ''' <param name="tolerance">Convergence tolerance</param>
        ''' <param name="maxEvals">Maximum evaluations</param>
        ''' <param name="P3">3D project data</param>
        ''' <param name="PYsettlement">Pile-Y settlement response</param>
        ''' <param name="SP">Helical pile data</param>
        ''' <param name="DS">Design section</param>
        ''' <param name="MyST">Analysis settings</param>
        ''' <param name="RES">Results</param>
        ''' <param name="stageNum">Stage number</param>
        ''' <param name="MyCalc">Calculation engine</param>
        ''' <param name="MySoils">Soil layers</param>
        ''' <param name="evalCount">Evaluation counter</param>
        ''' <returns>Optimized parameters</returns>
        Private Function OptimizeSPTTipElastic(ByRef baseParams As SPTOptimizationParameters,
                                          targetRatio As Double,
                                          tolerance As Double,
                                          maxEvals As Integer,
                                          ByRef P3 As CountryLookup.ProjectModel,
                                          PYsettlement As PYresponse,
                                          SP As Helical_Pile,
                                          ByRef DS As SummaryTableBuilder.DesignSection,
                                          MyST As Helical_Analysis_Settings,
                                          RES As HelicalPileResults,
                                          stageNum As Integer,
                                          ByRef MyCalc As PileAnalysisModule4.PileAnalyzer,
                                          MySoils As List(Of EarthPressure.SoilLayer2),
                                          ByRef evalCount As Integer) As SPTOptimizationResults

            Dim result As New SPTOptimizationResults()
            ' The result starts from the incoming factors. If no candidate beats the baseline,
            ' the caller gets its own values back.
            result.BestPHI = baseParams.PHI_SIDE(stageNum) ' PHI optimized in separate step
            result.BestTipBase = baseParams.mTipBaseResistance ' Pre-optimized in previous step
            result.BestTipElastic = baseParams.mTipElasticResponse

            ' Evaluate baseline
            result.EvaluationCount = evalCount
            Dim baselineRatio As Double = -1.0
            ' The baseline run is not added to evalCount, so only sweep runs count toward
            ' maxEvals. -1 is the no-valid-ratio marker, and every comparison below accepts
            ' only positive ratios.
            EvaluateSPTFitness(P3, baseParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, baselineRatio)

            result.InitialRatio = baselineRatio
            result.BestRatio = baselineRatio
            Console.WriteLine($"Starting mTipElasticResponse optimization from {baseParams.mTipElasticResponse:0.0} (ratio: {baselineRatio:0.000})")

            ' Determine direction for mTipElastic search
            Dim needsIncrease As Boolean = (baselineRatio > targetRatio)
            Dim direction As String = If(needsIncrease, "increasing", "decreasing")
            Console.WriteLine($"Ratio analysis: {If(needsIncrease, "Under-predicting", "Over-predicting")} → {direction} tip elastic response values")

            ' Test candidate mTipElastic values
            Dim candidateValues As New List(Of Double)

            ' A ratio above targetRatio is read as under-prediction, so larger factors are
            ' tried. A ratio at or below target tries smaller ones. An invalid baseline of -1
            ' always falls on the decreasing side.
            If needsIncrease Then
                ' The upward sweep never starts below 1.1 and never goes past 2.0. Example:
                ' from 1.0 the candidates are 1.1 to 2.0. From 1.95 upward the list is empty
                ' and the baseline is returned.
                For val As Double = Math.Max(1.1, baseParams.mTipElasticResponse + 0.1) To 2.0 + 0.000001 Step 0.1
                    candidateValues.Add(val)
                Next
            Else
                ' The downward sweep never starts above 0.9 and never goes below 0.3. Example:
                ' from 1.0 the candidates are 0.9 down to 0.3. From 0.35 downward the list is
                ' empty.
                For val As Double = Math.Min(0.9, baseParams.mTipElasticResponse - 0.1) To 0.3 Step -0.1
                    candidateValues.Add(val)
                Next
            End If

            For Each testVal In candidateValues
                ' The budget is checked before each run, so this loop adds no run once
                ' evalCount has reached maxEvals.
                If evalCount >= maxEvals Then Exit For

                Dim testParams = baseParams.Clone()
                testParams.mTipElasticResponse = testVal

                Dim testRatio As Double = -1.0
                Dim fitness = EvaluateSPTFitness(P3, testParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, testRatio)
                evalCount += 1

                Console.WriteLine($"  mTipElastic={testVal:0.0} → Ratio={testRatio:0.000}, Distance={Math.Abs(testRatio - targetRatio):0.000}")

                ' Track best solution
                If testRatio > 0 AndAlso Math.Abs(testRatio - targetRatio) < Math.Abs(result.BestRatio - targetRatio) Then
                    ' Reached only for a positive ratio strictly closer to targetRatio than
                    ' the best so far. A tie keeps the earlier value, nearer the start. With
                    ' an invalid baseline, any positive ratio qualifies, because the best
                    ' distance starts at |-1 - targetRatio|.
                    result.BestTipElastic = testVal
                    result.BestRatio = testRatio
                    result.BestFitness = fitness
                    Console.WriteLine($"    ★ New best mTipElastic solution!")

                    ' Check convergence
                    If Math.Abs(testRatio - targetRatio) <= tolerance Then
                        Console.WriteLine($"    🎯 Convergence achieved!")
                        Exit For
                    End If
                End If

                ' Early termination if ratio is getting worse
                If Math.Abs(testRatio - targetRatio) > Math.Abs(result.BestRatio - targetRatio) * 1.5 Then
                    ' Reached when this candidate is more than 1.5 times as far from target as
                    ' the best. Example: with a best distance of 0.10, any distance above 0.15
                    ' ends the sweep. An exact hit makes any later miss stop it.
                    Console.WriteLine($"    📉 Ratio getting worse, stopping mTipElastic search")
                    Exit For
                End If
            Next

            result.EvaluationCount = evalCount
            ' This is positive when the sweep ended closer to target and zero when no
            ' candidate won. Example: initial 1.30, best 1.05, target 1.0 gives 0.30 - 0.05 =
            ' 0.25.
            result.RatioImprovement = Math.Abs(result.InitialRatio - targetRatio) - Math.Abs(result.BestRatio - targetRatio)
            Console.WriteLine($"mTipElasticResponse optimization complete: {result.BestTipElastic:0.000} → Ratio={result.BestRatio:0.000}")

            Return result
        End Function

        ''' <summary>
        ''' Fit SPT (Shaft and Point Test) parameters to settlement curve using enhanced optimization strategy
        ''' IMPROVED: Ratio-focused fitting with directional mutation and adaptive parameters
        ''' This sub program fits the soils parameters ("PHI_SIDE" (γ66), "mTipBaseResistance" (γ6), mTipElastic ) and pile base elevation compare with experimental settlement response
        ''' </summary>
        ''' <param name="pileBaseElevation"></param>
        ''' <param name="PYsettlement"></param>
        ''' <param name="MyCalc"></param>
        ''' <param name="P3"></param>
        ''' <param name="MyB"></param>
        ''' <param name="DS"></param>
        ''' <param name="SP"></param>
        ''' <param name="MyST"></param>
        ''' <param name="MySoilsInit"></param>
        ''' <param name="RES"></param>
        ''' <param name="stageNum"></param>
        ''' <param name="geneticParams"></param>
        ''' <returns></returns>
        Private Function FitSPTParametersToSettlementCurve(ByVal pileBaseElevation As Double,
                                                          ByVal PYsettlement As PYresponse,
                                                          ByRef MyCalc As PileAnalysisModule4.PileAnalyzer,
                                                          ByRef P3 As CountryLookup.ProjectModel,
                                                          ByVal MyB As BoringHelpers.Boring,
                                                          ByVal DS As SummaryTableBuilder.DesignSection,
                                                          ByVal SP As Helical_Pile,
                                                          ByVal MyST As Helical_Analysis_Settings,
                                                          ByVal MySoilsInit As List(Of EarthPressure.SoilLayer2),
                                                          ByVal RES As HelicalPileResults,
                                                          ByVal stageNum As Integer,
                                                          ByVal geneticParams As GeneticParametersSettlementAnalysis) As List(Of EarthPressure.SoilLayer2)

            ' CONSERVATIVE GA: Increased parameters for stability
            Dim populationSize As Integer = 40
            Dim numGenerations As Integer = 60
            Dim baseMutationRate As Double = 0.4  ' Conservative mutation rate
            Dim eliteCount As Integer = 2
            Dim crossoverRate As Double = 0.8

            If geneticParams IsNot Nothing Then
                ' A configured population is never allowed below 30. The other genetic
                ' settings are taken as given, without bounds.
                populationSize = Math.Max(geneticParams.PopulationSize, 30)  ' Ensure adequate population
                numGenerations = geneticParams.NumGenerations
                baseMutationRate = geneticParams.MutationRate  ' Start with user rate
                eliteCount = geneticParams.EliteCount
                crossoverRate = geneticParams.CrossoverRate
            End If

            Console.WriteLine("Enhanced SPT Parameter Optimization: Ratio-Focused Genetic Algorithm")
            Console.WriteLine("=====================================================================")
            Console.WriteLine($"Parameters: PHI_SIDE (60%), mTipBaseResistance (25%), mTipElasticResponse (15%)")

            Console.WriteLine($"Population={populationSize}, Generations={numGenerations}, Base Mutation={baseMutationRate:0.0}, Elite={eliteCount}, Crossover={crossoverRate:0.0}")

            ' Get number of stages
            Dim numStages As Integer = DS.GetNumberOfStages()

            ' Random number generator
            Dim SPTrandom As New Random()

            ' ===== IMPROVEMENT STRATEGY 2: Optimization Strategy Improvement =====
            Dim bestFitness As Double = Double.MaxValue
            Dim bestRatio As Double = -1.0
            Dim bestParams As SPTOptimizationParameters = Nothing

            ' Multiple optimization starts for better convergence
            Dim currentMajorIteration As Integer = 0
            Dim maxMajorIterations As Integer = 3
            ' While this stays False, the Do loop runs exactly once. It leaves either through
            ' the success exit or the check after the warning, so the major-iteration step-up
            ' is never reached.
            Dim enableMultipleStarts As Boolean = False

            ' ===== MULTIPLE OPTIMIZATION STARTS LOOP =====
            Do
                ' The total shown is maxMajorIterations + 1, because iterations count from 0.
                Console.WriteLine($"=== SPT MAJOR ITERATION {currentMajorIteration + 1} of {maxMajorIterations + 1} ===")

                ' Initialize population
                Dim SPTpopulation As New List(Of SPTOptimizationParameters)
                ' The SkipLateralAnalysisMessages flag set just below must be cleared on every
                ' way out of this function. Both the early Return and the end of the function
                ' reset it. Any new exit path must do the same.
                Dim mutationRateController As New MutationController()

                ' Disable LATERAL_ANALYSIS.XLS file output to speed up GA process
                OpenSeesOperator.SkipLateralAnalysisMessages = True

                ' IMPROVEMENT STRATEGY 3: Adaptive Initialization with proper sampling
                Dim initialRatio As Double = GetInitialSPTRatio(DS, PYsettlement, stageNum, P3, MyCalc, SP,
                                          MyST, RES, MySoilsInit)
                Console.WriteLine($"Initial baseline ratio: {initialRatio:0.000}")


                ' Adaptive mutation rate and mutation controller settings based on initial error
                If initialRatio > 0 Then
                    ' This overrides the configured mutation rate according to the baseline
                    ' error. An error between 0.1 and 0.25 leaves the rate unchanged. Example:
                    ' a ratio of 1.6 gives error 0.6, so rate 0.7 and at least 50 individuals.
                    Dim errorMagnitude As Double = Math.Abs(initialRatio - 1.0)

                    ' AGGRESSIVE ADAPTIVE STRATEGY based on error magnitude
                    If errorMagnitude > 0.5 Then
                        ' Very inaccurate (error > 50%) - much larger population, aggressive mutation
                        baseMutationRate = 0.7
                        ' populationSize must be final before the population and the fitness
                        ' and ratio arrays are built below. Raising it afterwards would leave
                        ' the arrays too short.
                        populationSize = Math.Max(populationSize, 50)  ' Increase population for stability
                        Console.WriteLine($"AGGRESSIVE MODE: Large ratio error ({errorMagnitude:0.000}) - Mutation={baseMutationRate}, Population={populationSize}")
                    ElseIf errorMagnitude > 0.25 Then
                        ' Moderately inaccurate - enhanced settings
                        baseMutationRate = 0.5
                        Console.WriteLine($"ENHANCED MODE: Moderate ratio error ({errorMagnitude:0.000}) - Mutation={baseMutationRate}")
                    ElseIf errorMagnitude < 0.1 Then
                        ' Already quite accurate - fine-tune only
                        baseMutationRate = 0.2
                        Console.WriteLine($"FINE-TUNE MODE: Close to target ({errorMagnitude:0.000}) - Mutation={baseMutationRate}")
                    End If
                End If

                ' Create initial population with adaptive individuals
                If initialRatio < 0.2 Or initialRatio > 10 Then
                    ' A baseline outside 0.2 to 10, including the -1 failure marker, aborts
                    ' the fit. It returns Nothing here, while the normal end returns
                    ' MySoilsInit, so callers must handle both.
                    OpenSeesOperator.SkipLateralAnalysisMessages = False
                    Return Nothing
                End If

                ' Indices start at 1, so the Mod patterns in CreateSPTIndividualAdaptive begin
                ' at case 1. With 40 individuals, each Mod 4 pattern gets 10. Under Mod 6,
                ' cases 1 to 4 get 7 each and cases 0 and 5 get 6 each.
                For i As Integer = 1 To populationSize
                    SPTpopulation.Add(CreateSPTIndividualAdaptive(numStages, SPTrandom, i, initialRatio))
                Next

                ' Arrays to track population statistics
                Dim fitnessArray(populationSize - 1) As Double
                Dim ratioArray(populationSize - 1) As Double

                ' BALANCED ADAPTIVE OPTIMIZATION: Best-ratio tracking with intelligent convergence
                Dim previousBestRatio As Double = -1          ' Best ratio of the previous generation
                Dim stagnantGenerations As Integer = 0        ' Count generations without best ratio change
                ' Holds a ratio, not a distance from 1.0. Every use takes Math.Abs(value -
                ' 1.0) on the spot. A value of -1 means this pass has not yet had a generation
                ' with a valid ratio.
                Dim bestRatioError As Double = -1             ' Track best ratio error we've seen
                Dim lastRatioImprovement As Integer = 0       ' Generations since last meaningful ratio improvement
                Dim currentDiversity As Double = 0.0

                ' Advanced tracking for convergence detection
                Dim recentDiversities As New List(Of Double)
                Dim acceptableSolutions As New List(Of Integer)
                Dim acceptableConvergenceStreak As Integer = 0


                ' Dynamic acceptable range variables - start relaxed and tighten aggressively
                Dim initialAcceptableError As Double = 0.4      ' Start with ±40% (0.6 to 1.4 range)
                ' The range has a floor of ±2%. Tightening never goes below it, and relaxation
                ' never goes above the ±40% start. Only the emergency expansion can exceed
                ' that start, up to ±50%.
                Dim finalAcceptableError As Double = 0.02       ' End with ±2% (0.98 to 1.02 range)
                Dim currentAcceptableError As Double = initialAcceptableError
                Dim consecutiveAcceptableGenerations As Integer = 0
                Dim consecutiveUnacceptableGenerations As Integer = 0

                ' Enhanced dynamic range adjustment parameters
                Dim bestDistanceFromTarget As Double = Double.MaxValue
                Dim ratioImprovementThreshold As Double = 0.005  ' Smaller threshold for better convergence detection

                ' SPT Optimization loop
                For generation As Integer = 1 To numGenerations
                    Console.WriteLine($"=== SPT Generation {generation} of {numGenerations} ===")

                    ' ENHANCED DYNAMIC RANGE MANAGEMENT that responds to optimization progress
                    Dim currentUpperBound As Double = 1.0 + currentAcceptableError  ' Keep as multiplier (1.02 for 2%)
                    ' Example: ±0.4 gives 0.6 to 1.4. After one tightening, ±0.3 gives 0.7 to
                    ' 1.3. The bounds are fixed for the whole generation and change only
                    ' between generations.
                    Dim currentLowerBound As Double = 1.0 - currentAcceptableError  ' Keep as multiplier (0.98 for 2%)

                    Console.WriteLine($"  Acceptable ratio range: {currentLowerBound:0.000} to {currentUpperBound:0.000}")

                    ' Track solutions that meet current acceptance criteria (ratio between bounds AND has best fitness)
                    acceptableSolutions.Clear()
                    Dim hasAcceptableSolution As Boolean = False

                    ' Track the ratio closest to the target in current generation regardless of ratio range
                    Dim bestCurrentDistance As Double = Double.MaxValue
                    Dim bestCurrentRatio As Double = -1

                    ' Evaluate entire population
                    For i As Integer = 0 To populationSize - 1
                        Try
                            ' Evaluate SPT individual
                            fitnessArray(i) = EvaluateSPTFitness(P3, SPTpopulation(i), PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoilsInit, ratioArray(i))

                            ' Track closest ratio (regardless of ratio range)
                            If ratioArray(i) > 0 Then
                                ' The closest-to-1.0 ratio is tracked even outside the
                                ' acceptable range. It drives the improvement counters below,
                                ' which need progress before anything falls in range.
                                Dim distance As Double = Math.Abs(ratioArray(i) - 1.0)
                                If distance < bestCurrentDistance Then
                                    bestCurrentDistance = distance
                                    bestCurrentRatio = ratioArray(i)
                                End If
                            End If

                            ' DUAL CONVERGENCE CRITERIA: Ratio between bounds AND best fitness
                            If ratioArray(i) > 0 AndAlso ratioArray(i) >= currentLowerBound AndAlso ratioArray(i) <= currentUpperBound Then
                                ' Only an individual inside the current range can become
                                ' bestParams. bestFitness is never reset across generations or
                                ' major passes. A solution accepted early under a loose range,
                                ' such as ratio 1.35 at ±0.4, stays best as long as nothing in
                                ' range beats its fitness.
                                acceptableSolutions.Add(i)
                                hasAcceptableSolution = True

                                ' Use TRUE fitness for overall best tracking - no artificial boosts!
                                Dim trueFitness As Double = fitnessArray(i)
                                If trueFitness < bestFitness Then
                                    bestFitness = trueFitness
                                    bestRatio = ratioArray(i)
                                    bestParams = SPTpopulation(i).Clone()

                                    Console.WriteLine($"  ★ NEW BEST SPT SOLUTION ★")
                                    Console.WriteLine($"    Fitness: {bestFitness:0.000}")
                                    Console.WriteLine($"    Ratio: {bestRatio:0.000}")
                                    Console.WriteLine($"    PHI_SIDE: {bestParams.PHI_SIDE(stageNum):0.000}")
                                    Console.WriteLine($"    mTipBase: {bestParams.mTipBaseResistance:0.000}")
                                    Console.WriteLine($"    mTipElastic: {bestParams.mTipElasticResponse:0.000}")
                                End If
                            End If

                            Dim statusText As String = If(acceptableSolutions.Contains(i), "✓ ACCEPT", "✗ OutRange")
                            Console.WriteLine($"  [{i:00}] Ratio={ratioArray(i):0.000}, PHI={SPTpopulation(i).PHI_SIDE(stageNum):0.00}, TipB={SPTpopulation(i).mTipBaseResistance:0.00}, TipE={SPTpopulation(i).mTipElasticResponse:0.00} {statusText}")

                        Catch ex As Exception
                            ' A failed evaluation gets fitness Double.MaxValue and ratio -1.
                            ' That keeps it out of best tracking, the acceptable list and the
                            ' diversity figure.
                            fitnessArray(i) = Double.MaxValue
                            ratioArray(i) = -1
                            Console.WriteLine($"  [{i:00}] ✗ EVALUATION FAILED")
                        End Try
                    Next

                    ' AGGRESSIVE RATIO IMPROVEMENT TRACKING: Focus primarily on ratio improvement
                    If bestCurrentRatio > 0 Then
                        ' Initialize best ratio if not set
                        If bestRatioError < 0 Then
                            bestRatioError = bestCurrentRatio
                            lastRatioImprovement = 0
                            Console.WriteLine($"  📊 First valid ratio established: {bestRatioError:0.000}")
                        Else
                            ' Calculate improvement from previous best
                            Dim currentRatioError As Double = Math.Abs(bestCurrentRatio - 1.0)
                            ' Example: a stored best of 1.20 and a current 1.15 give 0.20 -
                            ' 0.15 = 0.05, which is above 0.005 and counts as improvement. A
                            ' current 1.198 gives only 0.002, and the generation counts as
                            ' stagnant.
                            Dim improvementAmount As Double = Math.Abs(bestRatioError - 1.0) - currentRatioError

                            If improvementAmount > ratioImprovementThreshold Then
                                ' Meaningful improvement detected
                                bestRatioError = bestCurrentRatio
                                lastRatioImprovement = 0  ' Reset stagnation counter
                                Console.WriteLine($"  📈 Meaningful ratio improvement: {improvementAmount:0.000} (new best: {bestRatioError:0.000})")
                            Else
                                ' No meaningful improvement
                                lastRatioImprovement += 1
                                If improvementAmount > 0 Then
                                    Console.WriteLine($"  📉 Minor improvement ({improvementAmount:0.000}) below threshold ({ratioImprovementThreshold:0.000})")
                                End If
                            End If
                        End If
                    End If

                    ' Track best distance from target for dynamic range adjustment
                    If bestCurrentDistance < bestDistanceFromTarget Then
                        Dim improvementAmount As Double = bestDistanceFromTarget - bestCurrentDistance
                        bestDistanceFromTarget = bestCurrentDistance
                        Console.WriteLine($"  📈 Distance improvement: {improvementAmount:0.000}")
                    End If

                    ' ENHANCED DYNAMIC RANGE LOGIC: Aggressive tightening based on progress
                    If hasAcceptableSolution Then
                        consecutiveAcceptableGenerations += 1
                        consecutiveUnacceptableGenerations = 0

                        ' AGGRESSIVE TIGHTENING: Tighten when good solutions are found
                        If consecutiveAcceptableGenerations >= 2 And currentAcceptableError > finalAcceptableError Then
                            ' Each tightening needs two acceptable generations in a row, and
                            ' the counter then restarts. Going from ±0.4 to the ±0.02 floor
                            ' takes 11 steps (0.4, 0.3, 0.225, … 0.0225, then 0.02), so at
                            ' least 22 generations.
                            Dim aggressiveTightenFactor As Double = 0.75  ' More aggressive tightening
                            currentAcceptableError = Math.Max(finalAcceptableError, currentAcceptableError * aggressiveTightenFactor)
                            Console.WriteLine($"  🎯 Tightening range to ±{currentAcceptableError:0.000}")
                            consecutiveAcceptableGenerations = 0  ' Reset counter
                        End If
                    Else
                        consecutiveAcceptableGenerations = 0
                        consecutiveUnacceptableGenerations += 1

                        ' SMART RELAXATION: Only relax if stuck without acceptable solutions
                        If consecutiveUnacceptableGenerations >= 3 And currentAcceptableError < initialAcceptableError Then
                            ' Example: ±0.1 relaxes to ±0.14 after three generations with
                            ' nothing in range. The counter then restarts, so the next
                            ' relaxation needs three more.
                            Dim relaxFactor As Double = 1.4  ' Less aggressive relaxation
                            currentAcceptableError = Math.Min(initialAcceptableError, currentAcceptableError * relaxFactor)
                            Console.WriteLine($"  📤 Relaxing range to ±{currentAcceptableError:0.000}")
                            consecutiveUnacceptableGenerations = 0  ' Reset counter
                        End If
                    End If

                    ' EMERGENCY RANGE EXPANSION: Only if ratio improvement is severely stagnant
                    If lastRatioImprovement > 8 Then
                        ' This fires once nine generations in a row have passed without a
                        ' ratio gain above ratioImprovementThreshold. The range doubles,
                        ' capped at ±0.5. That cap is above initialAcceptableError, so
                        ' relaxation stays idle until tightening brings the range back under
                        ' 0.4. Example: ±0.053 becomes ±0.106.
                        currentAcceptableError = Math.Min(0.5, currentAcceptableError * 2.0)
                        Console.WriteLine($"  🚨 EMERGENCY: Expanding range to ±{currentAcceptableError:0.000}")
                        lastRatioImprovement = 0
                    End If

                    ' Calculate population diversity
                    currentDiversity = CalculateSPTRatioStdDev(ratioArray)
                    recentDiversities.Add(currentDiversity)
                    Console.WriteLine($"  📊 Diversity: Ratio σ={currentDiversity:0.000}")

                    ' STAGNATION DETECTION: Based on best ratio stagnation
                    If previousBestRatio > 0 Then
                        ' bestRatio changes only when a new in-range best is found. Stagnation
                        ' counting therefore starts only after the first best exists, and it
                        ' measures lack of new bests rather than lack of per-generation
                        ' progress.
                        If Math.Abs(bestRatio - previousBestRatio) < ratioImprovementThreshold Then
                            stagnantGenerations += 1
                        Else
                            stagnantGenerations = 0
                        End If
                    End If
                    previousBestRatio = bestRatio

                    ' ENHANCED ADAPTIVE MUTATION RATE: Multi-factor adjustment for aggressive optimization
                    Dim adjustedMutationRate As Double = baseMutationRate

                    ' Factor 1: Best ratio stagnation response (use actual consecutive count)
                    If stagnantGenerations >= 4 Then  ' Stagnation threshold
                        ' Example: four stagnant generations give a multiplier of 1.8 + 0.6 =
                        ' 2.4, so a base of 0.4 becomes 0.96. The boosts multiply with each
                        ' other before the 0.9 cap is applied.
                        adjustedMutationRate *= (1.8 + stagnantGenerations * 0.15)  ' More aggressive scaling
                        Console.WriteLine($"  🔥 Boosting mutation due to stagnation: {adjustedMutationRate:0.00}")
                    End If

                    ' Factor 2: Low diversity emergency response
                    If currentDiversity < 0.01 Then  ' Critically low diversity
                        ' CalculateSPTRatioStdDev returns 0 when fewer than two ratios are
                        ' valid. A generation where nearly every evaluation failed therefore
                        ' also triggers this boost.
                        adjustedMutationRate *= 2.5  ' Emergency mutation boost
                        Console.WriteLine($"  💥 Boosting mutation due to low diversity: {adjustedMutationRate:0.00}")
                    End If

                    ' Factor 3: Ratio optimization priority - boost mutation when ratio improvement stalls
                    If lastRatioImprovement > 6 Then  ' Reduced threshold for aggressive response
                        ' The counter is reset to 0 when it passes 8, just above. So this
                        ' boost only fires on the generations where the count is 7 or 8.
                        adjustedMutationRate *= 1.5
                        Console.WriteLine($"  ⚡ Boosting mutation due to ratio stagnation: {adjustedMutationRate:0.00}")
                    End If

                    ' Cap maximum mutation rate to prevent over-randomization
                    adjustedMutationRate = Math.Min(adjustedMutationRate, 0.9)

                    ' IMPROVED MULTIPLE STARTS LOGIC: Consider any acceptable solutions for early termination
                    If currentAcceptableError <= finalAcceptableError * 1.2 And acceptableSolutions.Count >= eliteCount Then
                        ' The limit of 0.024 is met once the range reaches ±0.0225 or ±0.02.
                        ' The population must also hold at least eliteCount in-range ratios
                        ' for three generations in a row. Exiting here skips breeding for the
                        ' current generation.
                        acceptableConvergenceStreak += 1
                        Console.WriteLine($"  ✅ Found {acceptableSolutions.Count} acceptable solutions (streak: {acceptableConvergenceStreak})")
                        If acceptableConvergenceStreak >= 3 Then
                            Console.WriteLine($"🏁 EARLY TERMINATION: Consistent acceptable solutions found!")
                            Exit For  ' Exit generation loop
                        End If
                    Else
                        acceptableConvergenceStreak = 0
                    End If

                    Dim newPopulation As New List(Of SPTOptimizationParameters)

                    ' Add elites' copies - ONLY acceptable solutions get protected as elites
                    If acceptableSolutions.Count > 0 Then
                        ' We have acceptable solutions - protect them as elites
                        acceptableSolutions.Sort(Function(i1, i2) Math.Abs(ratioArray(i1) - 1.0).CompareTo(Math.Abs(ratioArray(i2) - 1.0)))  ' Closest ratio first

                        ' Acceptable elites are chosen by closeness of ratio to 1.0, not by
                        ' fitness. That order comes from the sort just above.
                        Dim numAcceptableElites As Integer = Math.Min(eliteCount, acceptableSolutions.Count)
                        For i As Integer = 0 To numAcceptableElites - 1
                            newPopulation.Add(SPTpopulation(acceptableSolutions(i)).Clone())
                        Next

                        ' If we need more elites, fill with best of remaining
                        If numAcceptableElites < eliteCount Then
                            ' Any shortfall is topped up from GetSPTEliteIndices, skipping
                            ' indices already copied. If fewer are added than needed, the
                            ' breeding loop below fills the rest.
                            Dim remainingElites As List(Of Integer) = GetSPTEliteIndices(fitnessArray, eliteCount)
                            Dim additionalNeeded As Integer = eliteCount - numAcceptableElites
                            Dim addedCount As Integer = 0

                            For Each idx In remainingElites
                                If Not acceptableSolutions.Contains(idx) Then
                                    newPopulation.Add(SPTpopulation(idx).Clone())
                                    addedCount += 1
                                    If addedCount >= additionalNeeded Then Exit For
                                End If
                            Next

                        End If
                    Else
                        ' No acceptable solutions yet - use best fitness for elites
                        Dim elites As List(Of Integer) = GetSPTEliteIndices(fitnessArray, eliteCount)
                        For Each idx In elites
                            newPopulation.Add(SPTpopulation(idx).Clone())
                        Next
                    End If

                    ' Continue filling the population until it reaches the desired size
                    While newPopulation.Count < populationSize

                        ' === CONSERVATIVE TOURNAMENT SELECTION ===
                        Dim parent1Idx As Integer = SPTPriorityTournamentSelection(fitnessArray, acceptableSolutions, 3, SPTrandom)
                        Dim parent2Idx As Integer = SPTPriorityTournamentSelection(fitnessArray, acceptableSolutions, 3, SPTrandom)

                        ' Ensure different parents
                        Dim retries As Integer = 0
                        ' After five retries the same index may still be used twice. Crossover
                        ' then combines an individual with itself.
                        While parent1Idx = parent2Idx And retries < 5
                            parent2Idx = SPTPriorityTournamentSelection(fitnessArray, acceptableSolutions, 3, SPTrandom)
                            retries += 1
                        End While

                        ' Create offspring
                        Dim offspring As SPTOptimizationParameters

                        If SPTrandom.NextDouble() < crossoverRate Then
                            offspring = SPTCrossover(SPTpopulation(parent1Idx), SPTpopulation(parent2Idx), SPTrandom)
                        Else
                            offspring = SPTpopulation(parent1Idx).Clone()
                        End If

                        ' CONSERVATIVE PERFORMANCE-BASED MUTATION
                        Dim enhancedMutationRate As Double = adjustedMutationRate
                        ' The mutation direction follows parent1's ratio, even when crossover
                        ' has also taken genes from parent2. A failed or missing parent gives
                        ' -1, which sends the offspring down the random branch of
                        ' SPTDirectionalMutate.
                        Dim parentRatio As Double = If(parent1Idx < ratioArray.Length, ratioArray(parent1Idx), -1.0)
                        If parentRatio > 0 Then
                            Dim errorMagnitude As Double = Math.Abs(parentRatio - 1.0)
                            ' Example: a rate of 0.4 and a parent ratio of 1.3 give 0.4 × (1 +
                            ' 0.3 × 3) = 0.76. SPTDirectionalMutate reads this rate only when
                            ' parentRatio is not positive. For valid parents its nudges use
                            ' fixed probabilities.
                            enhancedMutationRate *= (1.0 + errorMagnitude * 3.0)  ' 3x for large errors - more aggressive scaling
                        End If

                        ' DISABLE AGGRESSIVE CAPPING - let performance-based scaling work properly
                        enhancedMutationRate = Math.Min(enhancedMutationRate, 0.95)  ' Only cap at 95% to prevent complete randomness

                        ' Exponential error growth
                        SPTDirectionalMutate(offspring, SPTrandom, enhancedMutationRate, parentRatio, stageNum, 1.0)

                        ' Note: fitnessArray will be calculated fresh in next generation's evaluation phase
                        newPopulation.Add(offspring)

                    End While

                    ' Replace population with new generation
                    SPTpopulation = newPopulation

                    ' Enhanced generation reporting - focus on ratio optimization progress
                    Console.WriteLine($"  Generation complete. Best ratio: {bestRatio:0.000}, Best fitness: {bestFitness:0.000}")
                    Console.WriteLine("")

                Next generation

                ' ===== EARLY EXIT CHECK: Exit immediately if perfect ratio found =====
                Dim acceptableLowerBound As Double = 0.98  ' 2% error tolerance
                Dim acceptableUpperBound As Double = 1.02  ' 2% error tolerance

                ' This window is fixed at ±2% and does not depend on currentAcceptableError.
                ' If bestParams is still Nothing, bestRatio is -1 and the check fails. That is
                ' what keeps the property reads below from running without parameters.
                If bestRatio >= acceptableLowerBound AndAlso bestRatio <= acceptableUpperBound Then
                    Console.WriteLine("🎉 SUCCESS! SPT optimization found acceptable solution!")
                    Console.WriteLine($"Final ratio: {bestRatio:0.000} (target: 1.000)")
                    Console.WriteLine($"Final fitness: {bestFitness:0.000}")
                    Console.WriteLine($"Final PHI_SIDE[{stageNum}]: {bestParams.PHI_SIDE(stageNum):0.000}")
                    Console.WriteLine($"Final mTipBaseResistance: {bestParams.mTipBaseResistance:0.000}")
                    Console.WriteLine($"Final mTipElasticResponse: {bestParams.mTipElasticResponse:0.000}")
                    ' BestRatioFitted is written only on success. After a failed pass it keeps
                    ' whatever value it had before.
                    If geneticParams IsNot Nothing Then geneticParams.BestRatioFitted = bestRatio
                    Exit Do  ' Exit multiple starts loop immediately
                End If

                ' If we reach here, we didn't find an acceptable solution
                Console.WriteLine("⚠️  WARNING: No acceptable ratio solution found in this iteration")
                Console.WriteLine($"Best ratio achieved: {bestRatio:0.000} (target: 1.000)")
                Console.WriteLine($"Error from target: {Math.Abs(bestRatio - 1.0):0.000}")

                ' Check if we should attempt another major iteration
                If Not enableMultipleStarts OrElse currentMajorIteration >= maxMajorIterations Then
                    Exit Do
                End If

                ' Prepare for next major iteration
                currentMajorIteration += 1
                Console.WriteLine($"🔄 Starting major iteration {currentMajorIteration + 1} with improved starting point...")

                ' Update base parameters for next iteration
                baseMutationRate = Math.Min(0.8, baseMutationRate * 1.2)  ' Slightly increase mutation for exploration

            Loop

            ' ===== RESTORE FULL LATERAL_ANALYSIS.XLS FILE OUTPUT =====
            ' Re-enable LATERAL_ANALYSIS.XLS file output for other analysis types
            OpenSeesOperator.SkipLateralAnalysisMessages = False

            ' ===== APPLY BEST SPT PARAMETERS AND RETURN SOIL MODIFICATIONS =====
            If bestParams IsNot Nothing Then
                ' The best parameters are applied even when bestRatio missed the ±2% window.
                ' Any solution that was in range when found qualifies.
                Console.WriteLine("📋 Applying best SPT parameters to analysis...")
                Return Me.ApplySPTParameters(bestParams, MySoilsInit, DS, stageNum, SP, MyST)
            Else
                Console.WriteLine("❌ No valid parameters found - returning original soils")
                Return MySoilsInit
            End If

        End Function


        ''' <summary>
        ''' Create a single SPT optimization individual with comprehensive diverse exploration and proper sampling
        ''' IMPROVEMENT STRATEGY 3: Adaptive Initialization - Comprehensive Space Sampling
        ''' </summary>
        ''' <param name="numStages">Number of pile stages</param>
        ''' <param name="random">Random number generator</param>
        ''' <param name="individualIndex">Individual index for diverse initialization</param>
        ''' <param name="initialRatio">Initial baseline ratio for adaptive initialization</param>
        ''' <returns>New SPT individual with comprehensive diverse parameters</returns>
        Private Function CreateSPTIndividualAdaptive(numStages As Integer, random As Random, individualIndex As Integer, initialRatio As Double) As SPTOptimizationParameters
            Dim individual As New SPTOptimizationParameters(numStages)

            ' ===== IMPROVEMENT STRATEGY 3: Adaptive Initialization based on initial ratio =====

            ' COMPREHENSIVE DIVERSE INDIVIDUALS: Sample entire parameter space systematically
            If initialRatio > 1.2 Then
                ' Under-prediction case: product parameters too small
                Select Case individualIndex Mod 4
                    ' A ratio above 1.2 counts as under-prediction, so every pattern samples
                    ' factors around or above 1.0. Ratios from 0.8 to 1.2 inclusive fall to
                    ' the six-pattern branch.
                    Case 0
                        individual.mTipBaseResistance = 1.4 + random.NextDouble() * 0.6  ' 1.4-2.0 range
                        individual.mTipElasticResponse = 1.3 + random.NextDouble() * 0.7 ' 1.3-2.0 range
                    Case 1
                        individual.mTipBaseResistance = 1.2 + random.NextDouble() * 0.6 ' 1.2-1.8 range
                        individual.mTipElasticResponse = 1.1 + random.NextDouble() * 0.7 ' 1.1-1.8 range
                    Case 2
                        individual.mTipBaseResistance = 1.0 + random.NextDouble() * 0.8  ' 1.0-1.8 range
                        individual.mTipElasticResponse = 0.9 + random.NextDouble() * 0.9 ' 0.9-1.8 range
                    Case 3
                        individual.mTipBaseResistance = 1.1 + random.NextDouble() * 0.9  ' 1.1-2.0 range
                        individual.mTipElasticResponse = 1.0 + random.NextDouble() * 1.0 ' 1.0-2.0 range
                End Select

            ElseIf initialRatio < 0.8 Then
                ' Over-prediction case: product parameters too large
                Select Case individualIndex Mod 4
                    ' This is the over-prediction side, so the patterns sample mostly below
                    ' 1.0. The highest upper bound is 1.2.
                    Case 0
                        individual.mTipBaseResistance = 0.3 + random.NextDouble() * 0.4  ' 0.3-0.7 range
                        individual.mTipElasticResponse = 0.3 + random.NextDouble() * 0.4 ' 0.3-0.7 range
                    Case 1
                        individual.mTipBaseResistance = 0.5 + random.NextDouble() * 0.5  ' 0.5-1.0 range
                        individual.mTipElasticResponse = 0.4 + random.NextDouble() * 0.6 ' 0.4-1.0 range
                    Case 2
                        individual.mTipBaseResistance = 0.6 + random.NextDouble() * 0.6  ' 0.6-1.2 range
                        individual.mTipElasticResponse = 0.5 + random.NextDouble() * 0.7 ' 0.5-1.2 range
                    Case 3
                        individual.mTipBaseResistance = 0.4 + random.NextDouble() * 0.8  ' 0.4-1.2 range
                        individual.mTipElasticResponse = 0.3 + random.NextDouble() * 0.9 ' 0.3-1.2 range
                End Select

            Else
                ' Moderate initial ratio: explore full range with 6 systematic patterns
                Select Case individualIndex Mod 6
                    Case 0
                        ' ULTRA-FINE EXPLORATION for remaining error
                        individual.mTipBaseResistance = 0.3 + random.NextDouble() * 0.4  ' 0.3-0.7
                        individual.mTipElasticResponse = 0.3 + random.NextDouble() * 0.4

                    Case 1
                        ' LOW-MODERATE EXPLORATION 
                        individual.mTipBaseResistance = 0.6 + random.NextDouble() * 0.5  ' 0.6-1.1
                        individual.mTipElasticResponse = 0.5 + random.NextDouble() * 0.6

                    Case 2
                        ' MODERATE EXPLORATION
                        individual.mTipBaseResistance = 0.8 + random.NextDouble() * 0.6  ' 0.8-1.4
                        individual.mTipElasticResponse = 0.7 + random.NextDouble() * 0.7

                    Case 3
                        ' HIGH-MODERATE EXPLORATION
                        individual.mTipBaseResistance = 1.1 + random.NextDouble() * 0.6  ' 1.1-1.7
                        individual.mTipElasticResponse = 1.0 + random.NextDouble() * 0.7

                    Case 4
                        ' AGGRESSIVE EXPLORATION
                        individual.mTipBaseResistance = 1.3 + random.NextDouble() * 0.6  ' 1.3-1.9
                        individual.mTipElasticResponse = 1.2 + random.NextDouble() * 0.7

                    Case 5
                        ' MAXIMUM EXPLORATION (for diversity)
                        individual.mTipBaseResistance = 1.5 + random.NextDouble() * 0.5  ' 1.5-2.0
                        individual.mTipElasticResponse = 1.4 + random.NextDouble() * 0.6
                End Select
            End If

            ' Generate PHI_SIDE with conservative exploration
            Dim phiValue As Double = 0.6 + random.NextDouble() * 1.0 ' PHI_SIDE between 0.6 and 1.6
            ' This writes indices 0 through numStages inclusive, so PHI_SIDE must hold at
            ' least numStages + 1 entries. Every stage gets the same phiValue.
            For i As Integer = 0 To numStages
                individual.PHI_SIDE(i) = phiValue
            Next

            ' Ensure valid range
            individual.ClampToValidRange()

            ' Debug info for initialization
            Console.WriteLine($"  Created SPT individual {individualIndex}: PHI={individual.PHI_SIDE(0):0.00}, TipBase={individual.mTipBaseResistance:0.00}, TipElastic={individual.mTipElasticResponse:0.00}")

            Return individual
        End Function

        ''' <summary>
        ''' Get initial baseline ratio for adaptive parameter initialization
        ''' IMPROVEMENT STRATEGY 3: Baseline ratio measurement for adaptive initialization
        ''' </summary>
        Private Function GetInitialSPTRatio(DS As SummaryTableBuilder.DesignSection,
                                       PYsettlement As PYresponse,
                                       stageNum As Integer,
                                       P3 As CountryLookup.ProjectModel,
                                       MyCalc As PileAnalysisModule4.PileAnalyzer,
                                       SP As Helical_Pile,
                                       MyST As Helical_Analysis_Settings,
                                       RES As HelicalPileResults,
                                       MySoils As List(Of EarthPressure.SoilLayer2)) As Double

            Try
                Dim baseParams As New SPTOptimizationParameters(DS.GetNumberOfStages())

                ' Set baseline parameters (average values)
                For i As Integer = 0 To baseParams.PHI_SIDE.Length - 1
                    ' All factors set to 1.0 give the unadjusted soils. The adaptive
                    ' initialisation and mutation settings are judged against this ratio.
                    baseParams.PHI_SIDE(i) = 1.0
                Next
                baseParams.mTipBaseResistance = 1.0
                baseParams.mTipElasticResponse = 1.0

                ' Evaluate SPT settlement
                Dim ratio As Double = -1
                EvaluateSPTFitness(P3, baseParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, ratio)
                ' A ratio left at -1 by the evaluation is returned as is.
                Return ratio

            Catch
                ' Any exception returns -1. The caller treats that, like any ratio below 0.2,
                ' as a reason to abort the fit.
                Return -1.0
            End Try
        End Function


        ''' <summary>
        ''' Apply directional mutation for SPT optimization
        ''' CONSERVATIVE FIXED: Genuinely moderate and controlled mutation
        ''' !!! This sub program mutates the population of parameters for non-linear relationship
        ''' !!! Changes the populations slightly enough that valid silutions may be found
        ''' </summary>
        Private Sub SPTDirectionalMutate(individual As SPTOptimizationParameters, random As Random,
                                 mutationRate As Double, parentRatio As Double, stageNum As Integer,
                                 adaptiveStep As Double)

            ' CONSERVATIVE FIX: Reduce mutation aggressiveness by 3-4x to prevent chaotic exploration
            ' Previous settings were too aggressive and caused random parameter swinging

            If parentRatio <= 0 Then
                ' Invalid ratio - conservative random mutation (3-4x reduction)
                If random.NextDouble() < mutationRate Then
                    ' Without a valid parent ratio, PHI_SIDE is left alone. Both tip factors
                    ' move by at most ±0.2, and only with probability mutationRate.
                    individual.mTipBaseResistance += (random.NextDouble() - 0.5) * 0.4    ' Reduced from ±2.0 to ±0.4
                    individual.mTipElasticResponse += (random.NextDouble() - 0.5) * 0.4   ' Reduced from ±2.0 to ±0.4
                    individual.ClampToValidRange()
                End If
                Exit Sub
            End If

            ' A ratio above 1.0 is treated as under-prediction and raises all three factors;
            ' below 1.0 lowers them. Within ±5% none of the three nudges runs, so near-target
            ' offspring differ from their parents only through crossover and clamping.
            Dim ratioError As Double = parentRatio - 1.0
            Console.WriteLine($"    SPT Directional mutation: ParentRatio={parentRatio:0.000}, Error={ratioError:0.000}")

            ' AGGRESSIVE RATIO-BASED PARAMETER NUDGING (no random multiplier)
            Dim absError As Double = Math.Abs(ratioError)

            ' Example: absError 0.3 gives phistep 0.2 + 0.24 = 0.44 and tipstep 0.15 + 0.18 =
            ' 0.33. phistep reaches its 0.6 cap at absError 0.5, and tipstep reaches its 0.5
            ' cap near 0.583.
            Dim phistep As Double = Math.Min(0.6, 0.20 + absError * 0.8)      ' AGGRESSIVE: 0.2 + err*0.8
            Dim tipstep As Double = Math.Min(0.5, 0.15 + absError * 0.6)      ' AGGRESSIVE: 0.15 + err*0.6
            Console.WriteLine($"    Step sizes: PHI={phistep:0.000}, Tip={tipstep:0.000}")

            ' ===== AGGRESSIVE RATIO MUTATION for meaningful parameter changes =====

            ' 1. Product mutation based on under/over predictions
            If Math.Abs(ratioError) > 0.05 Then ' 5% threshold - more sensitive
                ' The PHI nudge has no random draw. Every parent off target by more than 5%
                ' moves PHI by the full phistep. The value is read from stageNum and written
                ' to every stage, which removes any per-stage differences.
                Dim originalValue As Double = individual.PHI_SIDE(stageNum)
                Dim newValue As Double
                If ratioError > 0 Then
                    ' Under-predicting: increase phi
                    newValue = Math.Min(2.0, individual.PHI_SIDE(stageNum) + phistep)
                    Console.WriteLine($"    PHI INCREASED from {originalValue:0.000} to {newValue:0.000} (under-predicting)")
                Else
                    ' Over-predicting: decrease phi
                    newValue = Math.Max(0.3, individual.PHI_SIDE(stageNum) - phistep)
                    Console.WriteLine($"    PHI DECREASED from {originalValue:0.000} to {newValue:0.000} (over-predicting)")
                End If

                ' Apply same phi value to all stages
                For i As Integer = 0 To individual.PHI_SIDE.Length - 1
                    individual.PHI_SIDE(i) = newValue
                Next
                Console.WriteLine($"    Applied PHI={newValue:0.000} to all stages")
            End If

            ' 2. mTipBaseResistance mutation based on base ratio - CONTROLLED REDUCTION
            If Math.Abs(ratioError) > 0.05 And random.NextDouble() < 0.8 Then  ' 5% threshold - more sensitive
                ' This nudge runs with probability 0.8, and the tip-elastic nudge below with
                ' 0.6, using 0.8 × tipstep. The hard limits here are 0.3 and 2.0, the same
                ' span CreateSPTIndividualAdaptive samples from.
                Dim originalValue As Double = individual.mTipBaseResistance
                If ratioError > 0 Then
                    ' Under-predicting: increase base resistance
                    individual.mTipBaseResistance = Math.Min(2.0, individual.mTipBaseResistance + tipstep)
                    Console.WriteLine($"    TipBase INCREASED from {originalValue:0.000} to {individual.mTipBaseResistance:0.000}")
                Else
                    ' Over-predicting: decrease base resistance
                    individual.mTipBaseResistance = Math.Max(0.3, individual.mTipBaseResistance - tipstep)
                    Console.WriteLine($"    TipBase DECREASED from {originalValue:0.000} to {individual.mTipBaseResistance:0.000}")
                End If
            End If

            ' 3. mTipElasticResponse mutation with lower probability - CONTROLLED REDUCTION
            If Math.Abs(ratioError) > 0.05 And random.NextDouble() < 0.6 Then  ' 5% threshold here as well
                Dim originalValue As Double = individual.mTipElasticResponse
                If ratioError > 0 Then
                    ' Under-predicting: increase elastic response
                    individual.mTipElasticResponse = Math.Min(2.0, individual.mTipElasticResponse + tipstep * 0.8)
                    Console.WriteLine($"    TipElastic INCREASED from {originalValue:0.000} to {individual.mTipElasticResponse:0.000}")
                Else
                    ' Over-predicting: decrease elastic response
                    individual.mTipElasticResponse = Math.Max(0.3, individual.mTipElasticResponse - tipstep * 0.8)
                    Console.WriteLine($"    TipElastic DECREASED from {originalValue:0.000} to {individual.mTipElasticResponse:0.000}")
                End If
            End If

            ' 4. NO additional mutations - keep mutation focused on the 3 key parameters above

            individual.ClampToValidRange()

        End Sub


        ''' <summary>
        ''' Calculate diversity measure for SPT ratios
        ''' </summary>
        Private Function CalculateSPTRatioStdDev(ratios() As Double) As Double
            Dim validRatios As New List(Of Double)

            For Each yVal In ratios
                If yVal > 0 Then
                    validRatios.Add(yVal)
                End If
            Next

            ' Ratios of zero or below mark failed runs and are ignored. With fewer than two
            ' valid values the spread is reported as 0.
            If validRatios.Count < 2 Then
                Return 0.0
            End If

            Dim avg As Double = validRatios.Average()
            Dim sumSquaredDiffs As Double = validRatios.Sum(Function(yVal) (yVal - avg) * (yVal - avg))
            ' This is the population standard deviation, dividing by the count. Example:
            ' ratios 0.9 and 1.1 give mean 1.0, squared deviations summing to 0.02, 0.01 after
            ' dividing, and σ = 0.1.
            Return Math.Sqrt(sumSquaredDiffs / validRatios.Count)
        End Function

#End Region

    End Class

End Module
