' Fits a CPT side-friction percentile and per-stage side-resistance multipliers with a genetic
' algorithm so that a computed settlement ratio moves toward 1.0.
' FitCPTParametersToSettlementCurve drives the search. It gets a baseline ratio from
' GetInitialCPTRatio and seeds a biased population with CreateCPTIndividualAdaptive. Each
' generation it scores individuals with EvaluateCPTFitness, narrows or widens an acceptance band
' around 1.0, and breeds the next population through elitism, CPTPriorityTournamentSelection,
' CPTCrossover and CPTDirectionalMutate. Lower fitness is better, and a failed evaluation is
' marked with fitness Double.MaxValue and ratio -1, which the helpers filter out. The result is
' the soil list from ApplyCPTParameters for the best accepted individual, or the input soils
' unchanged.
Imports DeepCore.Geometry3D
Imports DeepCore.MathematicsUtils
Imports HelixPile.ExcelReportGenerator_Helix
Imports HelixPile.MODsoils
Imports HelixPile.MOD_HelicalPileAnalysisSettings
Imports HelixPile.MOD_HelicalPileResults

Partial Module MOD_FitSettlementAnalysis
#Region "Optimization"

    ''' <summary>
    ''' PILELoad Fitting Calculator - Optimizes soil parameters to fit pile load-settlement data
    ''' </summary>
    Partial Public Class LoadTestFittingCalculator

        ''' <summary>
        ''' Fits CPT parameters to settlement at target load using genetic algorithm
        ''' Returns the best-fit soil parameter set
        ''' </summary>
        Private Function FitCPTParametersToSettlementCurve(
        pileBaseElevation As Double,
        PYsettlement As PYresponse,
        ByRef MyCalc As PileAnalysisModule4.PileAnalyzer,
        ByRef P3 As CountryLookup.ProjectModel,
        MyB As BoringHelpers.Boring,
        DS As SummaryTableBuilder.DesignSection,
        SP As MOD_Helical.Helical_Pile,
        MyST As Helical_Analysis_Settings,
        MySoilsInit As List(Of EarthPressure.SoilLayer2),
        RES As HelicalPileResults,
        stageNum As Integer,
          geneticParams As GeneticParametersSettlementAnalysis) As List(Of EarthPressure.SoilLayer2)


            ' ===== GENETIC ALGORITHM SETTINGS =====
            Dim populationSize As Integer = 40
            ' Defaults used when geneticParams is Nothing; LastMutationRate is the base rate each
            ' generation starts from before the stagnation and diversity boosts are applied.
            Dim numberOfGenerations As Integer = 60
            Dim LastMutationRate As Double = 0.4
            Dim eliteCount As Integer = 2
            Dim crossoverRate As Double = 0.8

            If geneticParams IsNot Nothing Then
                ' The population never goes below 30 even when the settings ask for fewer; the
                ' other settings are used as given.
                populationSize = Math.Max(geneticParams.PopulationSize, 30) ' Minimum 30 for CPT
                numberOfGenerations = geneticParams.NumGenerations
                LastMutationRate = geneticParams.MutationRate
                eliteCount = geneticParams.EliteCount
                crossoverRate = geneticParams.CrossoverRate
            End If


            Console.WriteLine("Enhanced CPT Parameter Optimization: Ratio-Focused Genetic Algorithm")
            Console.WriteLine("=====================================================================")
            Console.WriteLine($"Population={populationSize}, Generations={numberOfGenerations}, Base Mutation={LastMutationRate.ToString("0.0")}, Elite={eliteCount}, Crossover={crossoverRate.ToString("0.0")}")

            ' numStages sizes the PHI_SIDE array of every individual created for the first
            ' population.
            Dim numStages = DS.GetNumberOfStages()
            ' Unseeded, so two runs on the same input can produce different fits.
            Dim rng As New Random()

            ' ===== OPTIMIZATION VARIABLES =====
            Dim globalBestFitness As Double = Double.MaxValue
            ' globalBestRatio stays -1 and globalBestIndividual stays Nothing until some
            ' individual lands inside the acceptance band; both are read after the loop to decide
            ' the success message and what to return.
            Dim globalBestRatio As Double = -1
            Dim globalBestIndividual As CPTOptimizationParameters = Nothing
            Dim mainIteration As Integer = 0
            Dim majorIterations As Integer = 3

            Console.WriteLine($"=== MAJOR ITERATION {mainIteration + 1} of {majorIterations + 1} ===")

            ' Create new population
            Dim population = New List(Of CPTOptimizationParameters)

            Dim controller As New MutationController

            ' Set before the baseline evaluation and reset on both return paths below, so the many
            ' analyses run during the search do not print lateral-analysis messages.
            OpenSeesOperator.SkipLateralAnalysisMessages = True

            ' Create initial population with Target CPT ratio
            Dim initialRatio = GetInitialCPTRatio(DS, PYsettlement, stageNum, P3, MyCalc, SP, MyST, RES, MySoilsInit)
            Console.WriteLine($"Initial baseline ratio: {initialRatio.ToString("0.000")}")

            ' ===== ADAPTIVE MUTATION RATE BASED ON FITNESS =====
            If initialRatio > 0 Then
                ' Distance of the baseline from the 1.0 target, e.g. a baseline of 1.6 gives 0.6.
                Dim ratio_error = Math.Abs(initialRatio - 1.0)

                ' AGGRESSIVE: Large initial errors get high mutation
                If ratio_error > 0.5 Then  ' >50% error
                    LastMutationRate = 0.7  ' Very high mutation
                    populationSize = Math.Max(populationSize, 50)  ' Larger population
                    Console.WriteLine($"AGGRESSIVE MODE: Large ratio error ({ratio_error.ToString("0.000")}) - Mutation={LastMutationRate}, Population={populationSize}")

                ElseIf ratio_error > 0.25 Then  ' >25% error
                    LastMutationRate = 0.5   ' High mutation
                    Console.WriteLine($"ENHANCED MODE: Moderate ratio error ({ratio_error.ToString("0.000")}) - Mutation={LastMutationRate}")

                ElseIf ratio_error < 0.1 Then  ' <10% error
                    LastMutationRate = 0.2   ' Lower mutation for fine-tuning
                    Console.WriteLine($"FINE-TUNE MODE: Close to target ({ratio_error.ToString("0.000")}) - Mutation={LastMutationRate}")
                End If
            End If

            ' A failed baseline evaluation gives -1, which is also below 0.2, so an unusable
            ' baseline ends the fit here. It returns the original soils.
            If initialRatio > 3 Or initialRatio < 0.2 Then
                OpenSeesOperator.SkipLateralAnalysisMessages = False
                Return MySoilsInit
            End If
            ' Individuals are numbered from 1, and CreateCPTIndividualAdaptive uses that number to
            ' rotate through its bias bands.
            For i = 1 To populationSize
                population.Add(CreateCPTIndividualAdaptive(numStages, rng, i, initialRatio))
            Next


            ' CPT-SPECIFIC: Arrays for optimization tracking
            Dim fitness(populationSize - 1) As Double
            Dim ratio(populationSize - 1) As Double
            ' previousBestRatio holds the prior generation's globalBestRatio so the change in the
            ' best accepted ratio can drive the stagnation boost.
            Dim previousBestRatio As Double = -1

            ' CPT-SPECIFIC: Ratio history for analysis
            Dim bestRatioHistory As New List(Of Double)
            ' ratioImprovementStreak counts generations whose best accepted ratio moved less than
            ' ratioImprovementThreshold; stagnationCount counts generations whose closest ratio
            ' failed to beat bestTrackedRatio by more than 0.005.
            Dim ratioImprovementStreak As Integer = 0
            Dim bestTrackedRatio As Double = -1
            Dim stagnationCount As Integer = 0

            ' CPT-SPECIFIC: Diversity and convergence tracking
            Dim currentRatioDiversity As Double = 0
            Dim currentFitnessDiversity As Double = 0
            Dim diversityHistory As New List(Of Double)

            ' CPT-SPECIFIC: Early termination criteria
            Dim acceptableIndices As New List(Of Integer)
            Dim earlyTerminationStreak As Integer = 0

            ' ===== RATIO-FOCUSED OPTIMIZATION =====
            Dim acceptableRatioRange As Double = 0.4  ' Start with ±40%
            Dim targetAcceptableRange As Double = 0.02 ' Final target: ±2%
            Dim currentAcceptableRange As Double = acceptableRatioRange
            Dim acceptableSolutionFound As Integer = 0
            Dim ratioSolutionStreak As Integer = 0
            Dim bestRatioDistanceFromTarget As Double = Double.MaxValue
            Dim ratioImprovementThreshold As Double = 0.02


            ' ===== MAIN GENERATION LOOP =====
            For generation As Integer = 1 To numberOfGenerations
                Console.WriteLine($"=== Generation {generation} of {numberOfGenerations} ===")

                ' CPT-SPECIFIC: Calculate current acceptable ratio range
                Dim maxAcceptableRatio As Double = 1.0 + currentAcceptableRange
                Dim minAcceptableRatio As Double = 1.0 - currentAcceptableRange
                Console.WriteLine($"  Acceptable ratio range: {minAcceptableRatio.ToString("0.000")} to {maxAcceptableRatio.ToString("0.000")}")

                ' CPT-SPECIFIC: Track acceptable solutions for selection pressure
                acceptableIndices.Clear()
                Dim hasAcceptableSolutions = False
                Dim bestRatioDistance = Double.MaxValue
                Dim bestRatioInGeneration As Double = -1

                ' ===== EVALUATE POPULATION =====
                For i = 0 To populationSize - 1
                    Try
                        ' Fitness comes back as the return value; ratio(i) is passed so the
                        ' evaluation can fill in the computed ratio for this individual.
                        fitness(i) = EvaluateCPTFitness(P3, population(i), PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoilsInit, ratio(i))


                        ' CPT-SPECIFIC: Track best ratio in generation
                        If ratio(i) > 0 Then
                            Dim distance = Math.Abs(ratio(i) - 1.0)
                            If distance < bestRatioDistance Then
                                bestRatioDistance = distance
                                bestRatioInGeneration = ratio(i)
                            End If
                        End If

                        ' CPT-SPECIFIC: Check if this individual is acceptable
                        If ratio(i) > 0 AndAlso ratio(i) >= minAcceptableRatio AndAlso ratio(i) <= maxAcceptableRatio Then
                            acceptableIndices.Add(i)
                            hasAcceptableSolutions = True

                            ' Track best acceptable solution
                            If fitness(i) < globalBestFitness Then
                                globalBestFitness = fitness(i)
                                globalBestRatio = ratio(i)
                                globalBestIndividual = population(i).Clone()
                                Console.WriteLine($"  ★ NEW BEST SOLUTION ★")
                                Console.WriteLine($"    Fitness: {globalBestFitness.ToString("0.000")}")
                                Console.WriteLine($"    Ratio: {globalBestRatio.ToString("0.000")}")
                                Console.WriteLine($"    CPT: {globalBestIndividual.CPT_fs_PercentToUpper.ToString("0.0")}%")
                                Console.WriteLine($"    PHI: {globalBestIndividual.PHI_SIDE(stageNum).ToString("0.000")}")
                            End If
                        End If

                        ' Enhanced logging with acceptance status
                        Dim acceptStatus = If(acceptableIndices.Contains(i), "✓ ACCEPT", "✗ OutRange")
                        Console.WriteLine($"  [{i.ToString("00")}] Ratio={ratio(i).ToString("0.000")}, CPT={population(i).CPT_fs_PercentToUpper.ToString("00.0")}%, PHI={population(i).PHI_SIDE(stageNum).ToString("0.00")} {acceptStatus}")

                    Catch ex As Exception
                        ' Any exception marks the individual as failed: MaxValue keeps it out of
                        ' elites and diversity statistics, and -1 keeps it out of acceptance and
                        ' directional mutation.
                        fitness(i) = Double.MaxValue
                        ratio(i) = -1
                        Console.WriteLine($"  [{i.ToString("00")}] ✗ EVALUATION FAILED")
                    End Try
                Next

                ' ===== IMPROVED RANGE ADJUSTMENT LOGIC =====

                If bestRatioInGeneration > 0 Then
                    Dim minimumImprovement As Double = 0.005  ' Minimum change to track

                    ' Measure how much closer we got to target
                    Dim distanceImprovement As Double

                    ' ===== INITIALIZE OR TRACK OPTIMIZATION PROGRESS =====
                    If bestTrackedRatio < 0 Then
                        ' First generation with valid ratio
                        bestTrackedRatio = bestRatioInGeneration
                        stagnationCount = 0
                        Console.WriteLine($"  📊 First valid ratio established: {bestTrackedRatio.ToString("0.000")}")
                    Else
                        Dim currentDistance = Math.Abs(bestRatioInGeneration - 1.0)
                        Dim bestDistance = Math.Abs(bestTrackedRatio - 1.0)
                        ' Positive when this generation got closer to 1.0. For example, a tracked
                        ' best of 1.20 (distance 0.20) and a new best of 1.197 give 0.003, below
                        ' the 0.005 minimum, so it counts as stagnation and 1.20 is kept.
                        distanceImprovement = bestDistance - currentDistance

                        If distanceImprovement > minimumImprovement Then
                            ' Found meaningful improvement
                            bestTrackedRatio = bestRatioInGeneration
                            stagnationCount = 0
                            Console.WriteLine($"  📈 Meaningful ratio improvement: {distanceImprovement.ToString("0.000")} (new best: {bestTrackedRatio.ToString("0.000")})")
                        Else
                            ' No meaningful improvement
                            stagnationCount += 1
                            If distanceImprovement > 0 Then
                                Console.WriteLine($"  📉 Minor improvement ({distanceImprovement.ToString("0.000")}) below threshold ({minimumImprovement.ToString("0.000")})")
                            End If
                        End If
                    End If
                End If

                Dim improvement As Double
                ' Track overall progress toward target (regardless of acceptable solutions)
                If bestRatioDistance < bestRatioDistanceFromTarget Then
                    improvement = bestRatioDistanceFromTarget - bestRatioDistance
                    bestRatioDistanceFromTarget = bestRatioDistance
                    Console.WriteLine($"  📈 Ratio improvement: {improvement.ToString("0.000")} (best distance now: {bestRatioDistanceFromTarget.ToString("0.000")})")
                End If

                ' ===== RANGE CONTROL STRATEGY =====

                If hasAcceptableSolutions Then
                    ' SUCCESS: Found solutions in acceptable range
                    acceptableSolutionFound += 1
                    ratioSolutionStreak = 0

                    ' TIGHTEN after 2+ successful generations
                    If acceptableSolutionFound >= 2 And currentAcceptableRange > targetAcceptableRange Then
                        Dim tightenFactor As Double = 0.75  ' Tighten by 25%
                        currentAcceptableRange = Math.Max(targetAcceptableRange, currentAcceptableRange * tightenFactor)
                        Console.WriteLine($"  🎯 Tightening range to ±{currentAcceptableRange.ToString("0.000")}")
                        acceptableSolutionFound = 0
                    End If

                Else
                    ' FAILURE: No acceptable solutions found
                    acceptableSolutionFound = 0
                    ratioSolutionStreak += 1

                    ' Expand range if we're not making progress
                    If ratioSolutionStreak >= 3 And currentAcceptableRange < acceptableRatioRange Then
                        Dim expansionFactor As Double = 1.4  ' Expand by 40%
                        currentAcceptableRange = Math.Min(acceptableRatioRange, currentAcceptableRange * expansionFactor)
                        Console.WriteLine($"  📤 Relaxing range to ±{currentAcceptableRange.ToString("0.000")}")
                        ratioSolutionStreak = 0
                    End If
                End If

                ' Emergency expansion if stuck
                If stagnationCount > 6 Then
                    currentAcceptableRange = Math.Min(0.5, currentAcceptableRange * 2.0)  ' Emergency ±50% range
                    Console.WriteLine($"  🚨 EMERGENCY: Expanding range to ±{currentAcceptableRange.ToString("0.000")} due to ratio stagnation")
                    stagnationCount = 0
                End If

                ' ===== CALCULATE DIVERSITY AND ANALYZE CONVERGENCE =====
                currentRatioDiversity = CalculateCPTRatioStdDev(ratio)
                currentFitnessDiversity = CalculateCPTFitnessStdDev(fitness)
                diversityHistory.Add(currentRatioDiversity)

                Console.WriteLine($"  📊 Diversity: Ratio σ={currentRatioDiversity.ToString("0.000")}, Fitness σ={currentFitnessDiversity.ToString("0.000")}")

                ' Calculate ratio improvement for adaptive mutation
                Dim ratio_improvement As Double
                ' Measures how far the best accepted ratio moved since the last generation; with
                ' no new best it moves 0, so the streak grows. Tracking only starts one generation
                ' after a best first exists, since globalBestRatio is -1 before that.
                If previousBestRatio > 0 Then
                    ratio_improvement = Math.Abs(globalBestRatio - previousBestRatio)
                    bestRatioHistory.Add(ratio_improvement)

                    If ratio_improvement < ratioImprovementThreshold Then  ' Less than 2% improvement
                        ratioImprovementStreak += 1
                    Else
                        ratioImprovementStreak = 0
                    End If
                End If
                previousBestRatio = globalBestRatio

                ' ===== IMPROVED ADAPTIVE MUTATION =====
                Dim currentMutationRate As Double = LastMutationRate

                ' Strong stagnation trigger
                If ratioImprovementStreak >= 3 Then
                    currentMutationRate *= (1.8 + ratioImprovementStreak * 0.15)
                    Console.WriteLine($"  🔥 Boosting mutation due to stagnation: {currentMutationRate.ToString("0.00")}")
                End If

                ' Low diversity recovery
                If currentRatioDiversity < 0.01 Then
                    currentMutationRate *= 2.5
                    Console.WriteLine($"  💥 Boosting mutation due to low diversity: {currentMutationRate.ToString("0.00")}")
                End If

                If stagnationCount > 10 Then
                    currentMutationRate *= 1.5
                    Console.WriteLine($"  ⚡ Boosting mutation due to ratio stagnation: {currentMutationRate.ToString("0.00")}")
                End If

                ' Caps the combined boost; e.g. low diversity alone takes a 0.4 base to 1.0, which
                ' is cut to 0.9.
                currentMutationRate = Math.Min(currentMutationRate, 0.9)

                ' ===== EARLY TERMINATION CHECK =====
                If currentAcceptableRange <= targetAcceptableRange * 1.2 And
                   acceptableIndices.Count >= eliteCount Then
                    earlyTerminationStreak += 1
                    Console.WriteLine($"  ✅ Found {acceptableIndices.Count} acceptable solutions (streak: {earlyTerminationStreak})")

                    If earlyTerminationStreak >= 3 Then  ' Consistent success for 3 generations
                        Console.WriteLine($"🏁 EARLY TERMINATION: Consistent acceptable solutions found!")
                        ' Leaving here skips breeding, so population still holds the evaluated
                        ' generation, while the result comes from globalBestIndividual.
                        Exit For
                    End If
                Else
                    earlyTerminationStreak = 0
                End If

                ' ===== CREATE NEW GENERATION WITH RATIO-FOCUSED SELECTION =====
                Dim newPopulation As New List(Of CPTOptimizationParameters)

                ' ELITISM with priority for acceptable solutions
                If acceptableIndices.Count > 0 Then
                    ' Sort acceptable indices by closeness of ratio to target
                    acceptableIndices.Sort(Function(a, b) Math.Abs(ratio(a) - 1.0).CompareTo(Math.Abs(ratio(b) - 1.0)))

                    ' Take elites from acceptable solutions first
                    Dim eliteFromAcceptable = Math.Min(eliteCount, acceptableIndices.Count)
                    For i = 0 To eliteFromAcceptable - 1
                        newPopulation.Add(population(acceptableIndices(i)).Clone())
                    Next

                    ' Fill remaining elite slots from overall best
                    If eliteFromAcceptable < eliteCount Then
                        ' Can return fewer than eliteCount when failures leave too few valid
                        ' individuals; the loop adds what it can, and offspring fill the rest.
                        Dim bestOverall = GetCPTEliteIndices(fitness, eliteCount)
                        Dim additionalElites = 0
                        For Each idx In bestOverall
                            If Not acceptableIndices.Contains(idx) Then
                                newPopulation.Add(population(idx).Clone())
                                additionalElites += 1
                                If additionalElites >= (eliteCount - eliteFromAcceptable) Then Exit For
                            End If
                        Next
                    End If
                Else
                    ' No acceptable solutions - pure fitness elitism
                    For Each idx In GetCPTEliteIndices(fitness, eliteCount)
                        newPopulation.Add(population(idx).Clone())
                    Next
                End If

                ' Fill remaining population with offspring
                While newPopulation.Count < populationSize
                    Dim parent1Index = CPTPriorityTournamentSelection(fitness, acceptableIndices, 3, rng)
                    Dim parent2Index = CPTPriorityTournamentSelection(fitness, acceptableIndices, 3, rng)

                    ' Up to five redraws try to avoid pairing an individual with itself; if all
                    ' five match, the pair is used anyway.
                    For attempts = 0 To 4
                        If parent1Index <> parent2Index Then Exit For
                        parent2Index = CPTPriorityTournamentSelection(fitness, acceptableIndices, 3, rng)
                    Next

                    Dim offspring As CPTOptimizationParameters

                    ' Crossover
                    If rng.NextDouble() < crossoverRate Then
                        offspring = CPTCrossover(population(parent1Index), population(parent2Index), rng)
                    Else
                        offspring = population(parent1Index).Clone()
                    End If

                    ' Mutation
                    Dim childMutationRate As Double = currentMutationRate
                    ' Only parent1's ratio steers mutation, even when the child is a crossover of
                    ' two parents.
                    Dim parentRatio = If(parent1Index < ratio.Length, ratio(parent1Index), -1)

                    ' ===== MUTATION RATE CONTROL =====
                    If parentRatio > 0 Then
                        Dim ratio_error = Math.Abs(parentRatio - 1.0)
                        ' STRONGER adaptive response
                        childMutationRate *= (1.0 + ratio_error * 3.0)
                    End If
                    childMutationRate = Math.Min(childMutationRate, 0.95)
                    ' CPTDirectionalMutate draws against this rate only for parents without a
                    ' positive ratio; other parents get a step set by their ratio error.
                    CPTDirectionalMutate(offspring, rng, childMutationRate, parentRatio, stageNum, 1.0)
                    newPopulation.Add(offspring)
                End While

                population = newPopulation

                ' CPT-SPECIFIC: Generation progress summary
                Console.WriteLine($"  Generation complete. Best ratio: {globalBestRatio.ToString("0.000")}, Best fitness: {globalBestFitness.ToString("0.000")}")
                Console.WriteLine("")

            Next ' Next generation

            ' ===== CHECK FOR SUCCESSFUL OPTIMIZATION =====
            Dim minAcceptable = 0.95  ' ±5% for success criteria
            Dim maxAcceptable = 1.05

            If globalBestRatio >= minAcceptable AndAlso globalBestRatio <= maxAcceptable Then
                Console.WriteLine("SUCCESS! CPT optimization found acceptable solution!")
                Console.WriteLine($"Final ratio: {globalBestRatio.ToString("0.000")} (target: 1.000)")
                Console.WriteLine($"Final fitness: {globalBestFitness.ToString("0.000")}")
                Console.WriteLine($"Final CPT_fs_PercentToUpper: {globalBestIndividual.CPT_fs_PercentToUpper.ToString("0.0")}%")
                Console.WriteLine($"Final PHI_SIDE[{stageNum}]: {globalBestIndividual.PHI_SIDE(stageNum).ToString("0.000")}")
                If geneticParams IsNot Nothing Then
                    geneticParams.BestRatioFitted = globalBestRatio
                End If

            Else
                Console.WriteLine("WARNING: No acceptable ratio solution found in this iteration")
                Console.WriteLine($"Best ratio achieved: {globalBestRatio.ToString("0.000")} (target: 1.000)")
                Console.WriteLine($"Error from target: {Math.Abs(globalBestRatio - 1.0).ToString("0.000")}")
                If geneticParams IsNot Nothing Then
                    geneticParams.BestRatioFitted = globalBestRatio
                End If

            End If

            ' ===== APPLY RESULTS =====
            OpenSeesOperator.SkipLateralAnalysisMessages = False

            ' Nothing is set only when no individual ever fell inside the band, and then the input
            ' soils come back unchanged. Otherwise the best accepted individual is applied even if
            ' its ratio missed the ±5% window.
            If globalBestIndividual IsNot Nothing Then
                Console.WriteLine("Applying best CPT parameters to soil analysis...")
                Return ApplyCPTParameters(globalBestIndividual, MySoilsInit, DS, stageNum)
            Else
                Console.WriteLine("No valid parameters found - returning original soils")
                Return MySoilsInit
            End If

        End Function


        ''' <summary>
        ''' Scores one neutral individual (CPT 50%, every PHI 1.0) and returns its ratio, or -1 when
        ''' the evaluation throws; the caller treats anything below 0.2 or above 3 as unfit to
        ''' optimise.
        ''' </summary>
        Private Function GetInitialCPTRatio(DS As SummaryTableBuilder.DesignSection, PYsettlement As PYresponse, stageNum As Integer, P3 As CountryLookup.ProjectModel, MyCalc As PileAnalysisModule4.PileAnalyzer, SP As MOD_Helical.Helical_Pile, MyST As Helical_Analysis_Settings, RES As HelicalPileResults, MySoils As List(Of EarthPressure.SoilLayer2)) As Double
            Try
                Dim testParams = New CPTOptimizationParameters(DS.GetNumberOfStages())
                ' === RESET TO NEUTRAL DEFAULTS ===
                testParams.CPT_fs_PercentToUpper = 50.0  ' Middle of 5-95 range
                For i = 0 To testParams.PHI_SIDE.Length - 1
                    testParams.PHI_SIDE(i) = 1.0  ' Neutral multiplier
                Next

                ' Starts at -1 and is read back after the call, so -1 is returned unless
                ' EvaluateCPTFitness writes a ratio into it.
                Dim ratio As Double = -1.0
                EvaluateCPTFitness(P3, testParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, ratio)
                Return ratio
            Catch
                Return -1.0
            End Try
        End Function

        ''' <summary>
        ''' Mutates an individual in place. With no usable parent ratio it may only nudge the CPT
        ''' percentile at random. Otherwise it moves both genes toward the target, up when the
        ''' parent's ratio is above 1.0 and down when below, with steps that grow with the error; an
        ''' error of 5% or less leaves the individual unchanged.
        ''' </summary>
        Private Sub CPTDirectionalMutate(individual As CPTOptimizationParameters,
                                   random As Random,
                                   mutationRate As Double,
                                   parentRatio As Double,
                                   stageNum As Integer,
                                adaptiveStep As Double)

            If parentRatio <= 0 Then
                ' Limited random mutation when no fitness feedback
                If random.NextDouble() < mutationRate Then
                    ' Random shift of up to ±15 percentage points, clamped to 5–95; PHI_SIDE is
                    ' not touched on this path.
                    individual.CPT_fs_PercentToUpper += (random.NextDouble() - 0.5) * 30.0
                    individual.CPT_fs_PercentToUpper = Math.Max(5.0, Math.Min(95.0, individual.CPT_fs_PercentToUpper))
                End If
                Return
            End If

            ' ENHANCED DIRECTIONAL LOGIC
            Dim ratio_error = parentRatio - 1.0  ' Positive if under-predicting, negative if over-predicting
            Console.WriteLine($"    Directional mutation: ParentRatio={parentRatio.ToString("0.000")}, Error={ratio_error.ToString("0.000")}")

            ' ENHANCED ADAPTIVE STEP SIZING
            Dim ratio_error_abs = Math.Abs(ratio_error)
            ' Steps grow linearly with the error: error 0.3 gives a CPT step of 15 + 15 = 30 and a
            ' PHI step of 0.2 + 0.24 = 0.44. Errors of 0.5 or more hit both caps, 40 and 0.6.
            Dim adaptive_cpt_step = Math.Min(40.0, 15.0 + ratio_error_abs * 50.0)  ' 15-40 range
            Dim adaptive_phi_step = Math.Min(0.6, 0.2 + ratio_error_abs * 0.8)     ' 0.2-0.6 range
            Console.WriteLine($"    Step sizes: CPT={adaptive_cpt_step.ToString("0.0")}, PHI={adaptive_phi_step.ToString("0.000")}")

            ' CPT_fs_PercentToUpper mutation: LARGER change when ratio is worse
            If Math.Abs(ratio_error) > 0.05 Then  ' Only if error > 5%
                Dim old_cpt = individual.CPT_fs_PercentToUpper

                If ratio_error > 0 Then
                    ' Under-predicting: STRENGTHEN soil (increase CPT_fs_PercentToUpper)
                    individual.CPT_fs_PercentToUpper = Math.Min(95.0, individual.CPT_fs_PercentToUpper + adaptive_cpt_step)
                    Console.WriteLine($"    CPT STRENGTHENED from {old_cpt.ToString("0.0")} to {individual.CPT_fs_PercentToUpper.ToString("0.0")} (under-predicting, need stronger soil)")
                Else
                    ' Over-predicting: WEAKEN soil (decrease CPT_fs_PercentToUpper)
                    individual.CPT_fs_PercentToUpper = Math.Max(5.0, individual.CPT_fs_PercentToUpper - adaptive_cpt_step)
                    Console.WriteLine($"    CPT WEAKENED from {old_cpt.ToString("0.0")} to {individual.CPT_fs_PercentToUpper.ToString("0.0")} (over-predicting, need weaker soil)")
                End If
            End If

            ' PHI_SIDE mutation: LARGER change when ratio is worse - Apply to ALL stages
            If Math.Abs(ratio_error) > 0.05 Then  ' Only if error > 5%

                ' The new value starts from the stageNum entry alone and is then written to every
                ' stage, so stage-to-stage differences from crossover are erased whenever this
                ' branch runs. For example, PHI 1.0 with error 0.3 becomes 1.44, clamped to
                ' 0.3–2.0.
                Dim oldPHI = individual.PHI_SIDE(stageNum)
                Dim newPHI As Double

                If ratio_error > 0 Then
                    ' TARGET OUTPUT is larger than parent ELEMENT: INCREASE side resistance
                    newPHI = Math.Min(2.0, individual.PHI_SIDE(stageNum) + adaptive_phi_step)
                    Console.WriteLine($"    PHI INCREASED from {oldPHI.ToString("0.000")} to {newPHI.ToString("0.000")} (under-predicting, need higher side resistance)")
                Else
                    ' OutPut is too small compared to ELEMENT : REDUCE side resistance
                    newPHI = Math.Max(0.3, individual.PHI_SIDE(stageNum) - adaptive_phi_step)
                    Console.WriteLine($"    PHI DECREASED from {oldPHI.ToString("0.000")} to {newPHI.ToString("0.000")} (over-predicting, need lower side resistance)")
                End If

                ' Apply same PHI to ALL stages
                For i = 0 To individual.PHI_SIDE.Length - 1
                    individual.PHI_SIDE(i) = newPHI
                Next

                Console.WriteLine($"    Applied PHI={newPHI.ToString("0.000")} to all {individual.PHI_SIDE.Length} stages")
            End If
        End Sub


        ''' <summary>
        ''' Builds one starting individual with ranges biased by the baseline ratio. Above 1.2 it
        ''' draws toward strong soil (CPT 50–95, PHI 1.0–2.0). Below 0.8 it draws toward weak soil
        ''' (CPT 5–55, PHI 0.3–1.2). Otherwise six bands span CPT 5–95 and PHI 0.3–2.0. The index
        ''' chooses the band, so consecutive individuals cover different bands.
        ''' </summary>
        Private Function CreateCPTIndividualAdaptive(numStages As Integer,
                                               random As Random,
                                               individualIndex As Integer,
                                               initialRatio As Double) As CPTOptimizationParameters
            Dim params As New CPTOptimizationParameters(numStages)

            ' Create diverse population with bias based on initial performance
            If initialRatio > 1.2 Then  ' Under-predicting - strengthen soil
                ' Indices start at 1, so Mod 4 cycles 1, 2, 3, 0; e.g. index 4 with a baseline of
                ' 1.5 gets CPT 70–95 and PHI 1.4–2.0.
                If individualIndex Mod 4 = 0 Then
                    params.CPT_fs_PercentToUpper = 70.0 + random.NextDouble() * 25.0  ' Very strong
                    params.PHI_SIDE(0) = 1.4 + random.NextDouble() * 0.6
                ElseIf individualIndex Mod 4 = 1 Then
                    params.CPT_fs_PercentToUpper = 60.0 + random.NextDouble() * 30.0  ' Strong
                    params.PHI_SIDE(0) = 1.2 + random.NextDouble() * 0.6
                ElseIf individualIndex Mod 4 = 2 Then
                    params.CPT_fs_PercentToUpper = 50.0 + random.NextDouble() * 35.0  ' Medium-strong
                    params.PHI_SIDE(0) = 1.0 + random.NextDouble() * 0.8
                Else
                    params.CPT_fs_PercentToUpper = 55.0 + random.NextDouble() * 40.0  ' Wide range
                    params.PHI_SIDE(0) = 1.1 + random.NextDouble() * 0.9
                End If
            ElseIf initialRatio < 0.8 Then  ' Over-predicting - weaken soil
                If individualIndex Mod 4 = 0 Then
                    params.CPT_fs_PercentToUpper = 5.0 + random.NextDouble() * 20.0  ' Very weak
                    params.PHI_SIDE(0) = 0.3 + random.NextDouble() * 0.4
                ElseIf individualIndex Mod 4 = 1 Then
                    params.CPT_fs_PercentToUpper = 15.0 + random.NextDouble() * 25.0  ' Weak
                    params.PHI_SIDE(0) = 0.5 + random.NextDouble() * 0.5
                ElseIf individualIndex Mod 4 = 2 Then
                    params.CPT_fs_PercentToUpper = 25.0 + random.NextDouble() * 30.0  ' Medium-weak
                    params.PHI_SIDE(0) = 0.6 + random.NextDouble() * 0.6
                Else
                    params.CPT_fs_PercentToUpper = 10.0 + random.NextDouble() * 40.0  ' Wide range
                    params.PHI_SIDE(0) = 0.4 + random.NextDouble() * 0.8
                End If
            Else  ' Ratio near 1.0 - standard wide spread
                ' The six bands step up in strength together, pairing low CPT with low PHI and
                ' high CPT with high PHI.
                Dim bias_type = individualIndex Mod 6

                If bias_type = 0 Then
                    params.CPT_fs_PercentToUpper = 5.0 + random.NextDouble() * 20.0
                    params.PHI_SIDE(0) = 0.3 + random.NextDouble() * 0.4
                ElseIf bias_type = 1 Then
                    params.CPT_fs_PercentToUpper = 20.0 + random.NextDouble() * 25.0
                    params.PHI_SIDE(0) = 0.6 + random.NextDouble() * 0.5
                ElseIf bias_type = 2 Then
                    params.CPT_fs_PercentToUpper = 35.0 + random.NextDouble() * 20.0
                    params.PHI_SIDE(0) = 0.8 + random.NextDouble() * 0.6
                ElseIf bias_type = 3 Then
                    params.CPT_fs_PercentToUpper = 50.0 + random.NextDouble() * 25.0
                    params.PHI_SIDE(0) = 1.1 + random.NextDouble() * 0.6
                ElseIf bias_type = 4 Then
                    params.CPT_fs_PercentToUpper = 65.0 + random.NextDouble() * 25.0
                    params.PHI_SIDE(0) = 1.3 + random.NextDouble() * 0.6
                ElseIf bias_type = 5 Then
                    params.CPT_fs_PercentToUpper = 75.0 + random.NextDouble() * 20.0
                    params.PHI_SIDE(0) = 1.5 + random.NextDouble() * 0.5
                End If
            End If


            ' Apply base parameters to all stages
            For i = 0 To numStages
                If i <> 0 Then
                    params.PHI_SIDE(i) = params.PHI_SIDE(0)
                End If
            Next

            Console.WriteLine($"  Created individual {individualIndex}: CPT={params.CPT_fs_PercentToUpper.ToString("0.0")}%, PHI={params.PHI_SIDE(0).ToString("0.00")} (bias for ratio {initialRatio.ToString("0.00")})")
            Return params
        End Function

        ' CPT-specific utility functions

        Private Function CalculateCPTRatioStdDev(ratios() As Double) As Double
            ' Population standard deviation, dividing by the count, over positive ratios only;
            ' e.g. ratios 0.9 and 1.1 give 0.1.
            Dim validRatios = New List(Of Double)
            For Each ratio In ratios
                If ratio > 0 Then validRatios.Add(ratio)
            Next

            If validRatios.Count < 2 Then Return 0.0
            Dim avg = validRatios.Average()
            Dim variance = validRatios.Sum(Function(r) (r - avg) ^ 2) / validRatios.Count
            Return Math.Sqrt(variance)
        End Function

        Private Function CalculateCPTFitnessStdDev(fitness() As Double) As Double
            ' Same calculation over fitness values, skipping the Double.MaxValue marks of failed
            ' evaluations.
            Dim validFitness = New List(Of Double)
            For Each fit In fitness
                If fit <> Double.MaxValue Then validFitness.Add(fit)
            Next

            If validFitness.Count < 2 Then Return 0.0
            Dim avg = validFitness.Average()
            Dim variance = validFitness.Sum(Function(f) (f - avg) ^ 2) / validFitness.Count
            Return Math.Sqrt(variance)
        End Function

        Private Function GetCPTEliteIndices(fitness() As Double, eliteCount As Integer) As List(Of Integer)
            ' Returns indices of up to eliteCount valid individuals in ascending fitness order.
            ' Failed ones never qualify, so fewer valid individuals give a shorter list.
            Dim indexedFitness = New List(Of Tuple(Of Double, Integer))

            For i = 0 To fitness.Length - 1
                If fitness(i) <> Double.MaxValue Then
                    indexedFitness.Add(New Tuple(Of Double, Integer)(fitness(i), i))
                End If
            Next

            indexedFitness.Sort(Function(a, b) a.Item1.CompareTo(b.Item1))

            Dim eliteIndices As New List(Of Integer)
            For i = 0 To Math.Min(eliteCount - 1, indexedFitness.Count - 1)
                eliteIndices.Add(indexedFitness(i).Item2)
            Next

            Return eliteIndices
        End Function

        Private Function CPTPriorityTournamentSelection(fitness() As Double,
                                              acceptableIndividuals As List(Of Integer),
                                              tournamentSize As Integer,
                                              random As Random) As Integer
            ' PRIORITY SELECTION: 80% chance to select from acceptable individuals
            If acceptableIndividuals.Count > 0 And random.NextDouble() < 0.8 Then
                Return acceptableIndividuals(random.Next(acceptableIndividuals.Count))
            End If

            ' Otherwise use standard tournament
            Dim tournament As New List(Of Integer)
            For t = 1 To tournamentSize
                tournament.Add(random.Next(fitness.Length))
            Next

            ' The first draw is the fallback winner even if it failed. A later draw replaces it
            ' only with a lower, valid fitness, so a tournament of only failed individuals still
            ' returns one of them.
            Dim bestIndex = tournament(0)
            Dim bestFit = fitness(bestIndex)

            For Each idx In tournament
                If fitness(idx) < bestFit And fitness(idx) <> Double.MaxValue Then
                    bestIndex = idx
                    bestFit = fitness(idx)
                End If
            Next

            Return bestIndex
        End Function

        ''' <summary>
        ''' Builds a child gene by gene: each gene is the parents' average with chance one half,
        ''' otherwise one parent's value picked at random. For example, CPT values 40 and 80 give 60
        ''' half the time and 40 or 80 a quarter of the time each.
        ''' </summary>
        Private Function CPTCrossover(parent1 As CPTOptimizationParameters,
                                parent2 As CPTOptimizationParameters,
                                random As Random) As CPTOptimizationParameters
            ' The child is sized from parent1's PHI_SIDE, and the loop below reads both parents at
            ' every parent1 index, so the two parents must have PHI_SIDE arrays of equal length.
            Dim child As New CPTOptimizationParameters(parent1.PHI_SIDE.Length - 1)

            ' CPT_fs_PercentToUpper crossover
            If random.NextDouble() < 0.5 Then
                child.CPT_fs_PercentToUpper = (parent1.CPT_fs_PercentToUpper + parent2.CPT_fs_PercentToUpper) / 2.0
            Else
                child.CPT_fs_PercentToUpper = If(random.NextDouble() < 0.5, parent1.CPT_fs_PercentToUpper, parent2.CPT_fs_PercentToUpper)
            End If

            ' PHI_SIDE crossover for every stage
            For i = 0 To parent1.PHI_SIDE.Length - 1
                If random.NextDouble() < 0.5 Then
                    child.PHI_SIDE(i) = (parent1.PHI_SIDE(i) + parent2.PHI_SIDE(i)) / 2.0
                Else
                    child.PHI_SIDE(i) = If(random.NextDouble() < 0.5, parent1.PHI_SIDE(i), parent2.PHI_SIDE(i))
                End If
            Next

            Return child


        End Function

    End Class

#End Region

End Module
