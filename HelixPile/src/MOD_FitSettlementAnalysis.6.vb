Partial Module MOD_FitSettlementAnalysis
    Partial Public Class LoadTestFittingCalculator

        Public Function FitSoilsToSettlementCurve(ByVal pileBaseElevation As Double,
        ByVal PYsettlement As MOD_HelicalPileResults.PYresponse,
        ByRef MyCalc As PileAnalysisModule4.PileAnalyzer, ByRef P3 As CountryLookup.ProjectModel,
        ByVal MyB As BoringHelpers.Boring, ByVal DS As SummaryTableBuilder.DesignSection,
        ByVal SP As MOD_Helical.Helical_Pile, ByVal MyST As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
        ByVal MySoilsInit As List(Of EarthPressure.SoilLayer2), ByVal RES As MOD_HelicalPileResults.HelicalPileResults,
        Optional ByVal stageNum As Integer = 0, Optional ByVal enableResidualStrength As Boolean = False, Optional ByVal OptIncludeExternalRC As Boolean = True,
        Optional ByVal geneticParams As GeneticParametersSettlementAnalysis = Nothing) As List(Of EarthPressure.SoilLayer2)

            ' Set default parameters if none provided
            Dim populationSize As Integer = 30
            Dim numGenerations As Integer = 50
            Dim mutationRate As Double = 0.3
            Dim eliteCount As Integer = 3
            Dim CrossoverRate As Double = 0.9


            If geneticParams IsNot Nothing Then
                populationSize = geneticParams.PopulationSize
                numGenerations = geneticParams.NumGenerations
                mutationRate = geneticParams.MutationRate
                eliteCount = geneticParams.EliteCount
                CrossoverRate = geneticParams.CrossoverRate
            End If

            Console.WriteLine("FitSoilsToSettlementCurve: Genetic Algorithm Optimization")
            Console.WriteLine("------------------------------------------------------")
            Console.WriteLine("Parameters: Population=" & populationSize & ", Generations=" & numGenerations &
                  ", Mutation Rate=" & mutationRate.ToString("0.0") & ", Elite Count=" & eliteCount & ", Crossover Rate=" & CrossoverRate.ToString("0.0"))

            ' Initialize soil list
            Dim MySoils As New List(Of EarthPressure.SoilLayer2)
            EarthPressure.SoilLayer2.CopyArray(MySoilsInit, MySoils)
            ' BestFitness, BestRatio and BestGASolutionOverall live outside the Do loop, so a
            ' restart only replaces them with something better. Range, counters and population
            ' reset with each pass.
            Dim BestFitness As Double = Double.MaxValue
            Dim BestRatio As Double = -1
            Dim random As New Random()

            Dim BestGASolutionOverall As List(Of EarthPressure.SoilLayer2) = Nothing
            Dim Iter As Integer = 0  ' Track number of iterations 
            ' Iter runs from 0 to 4, so there are up to five passes in all.
            Dim MaxIter As Integer = 4  ' Maximum number of iterations
            ' Never cleared, so the loop ends only through the Exit Do statements.
            Dim AllowMultipleIterations As Boolean = True  ' Flag to allow multiple iterations
            Do

                ' Initialize population with different soil properties
                Dim population As New List(Of List(Of EarthPressure.SoilLayer2))

                Dim ControlMutation As New MutationController()

                OpenSeesOperator.SkipLateralAnalysisMessages = True
                Dim initRAT As Double = 0
                initRAT = ReturnInitialRatio(DS, PYsettlement, stageNum)

                ' Adjust mutation rate based on initial ratio
                If initRAT > 0 Then
                    ' Only values outside 0.75 to 1.25 or inside 0.9 to 1.1 change the rate. For
                    ' example, 0.8 keeps the configured rate. The change persists into later
                    ' passes.
                    If initRAT < 0.75 Or initRAT > 1.25 Then
                        ' Large discrepancy - increase mutation rate temporarily
                        mutationRate = 0.5
                        Console.WriteLine("Adjusting mutation rate to " & mutationRate & " due to large initial discrepancy")
                    ElseIf initRAT > 0.9 And initRAT < 1.1 Then
                        ' We're close already - reduce mutation for fine-tuning
                        mutationRate = 0.15
                        Console.WriteLine("Adjusting mutation rate to " & mutationRate & " for fine-tuning")
                    End If
                End If

                ' Create random individuals
                For i As Integer = 1 To populationSize
                    Dim individual As List(Of EarthPressure.SoilLayer2) = CreateIndividual(MySoils, MyB, DS, stageNum, pileBaseElevation, random, enableResidualStrength, initRAT)
                    population.Add(individual)
                Next

                ' Initialize arrays for the population
                Dim fitness(populationSize - 1) As Double
                Dim ratios(populationSize - 1) As Double

                ' Define a tolerance range for acceptable final ratios
                Dim targetMaxRat As Double = 1.01        ' Target maximum ratio 
                Dim targetMinRat As Double = 0.99         ' Target minimum ratio
                Dim previousBestRatio As Double = -1    ' Best ratio of the previous generation

                ' Track progression of best ratio over generations
                Dim ratioProgress As New List(Of Double)
                Dim stagnationCount As Integer = 0  ' Track how many generations without improvement


                ' Track population diversity
                Dim ratioStdDev As Double = 0
                Dim fitnessStdDev As Double = 0

                ' Initialize early stopping logic
                Dim acceptableIndices As New List(Of Integer)
                Dim consecutiveGenerationsWithAcceptable As Integer = 0
                Const requiredConsecutiveGenerations As Integer = 5  ' Number of consecutive generations to terminate

                Dim maxAcceptableRange As Double = 0.25  ' Initial acceptable deviation from target (1.0)
                Dim minAcceptableRange As Double = 0.01      ' Tightest allowable deviation
                Dim currentAcceptableRange As Double = maxAcceptableRange


                Dim consecutiveSuccessfulGenerations As Integer = 0
                Dim consecutiveUnsuccessfulGenerations As Integer = 0
                Dim lastSuccessfulGeneration As Integer = 0
                Dim bestFitnessOverall As Double = Double.MaxValue


                ' Main optimization loop
                For generation As Integer = 1 To numGenerations

                    Console.WriteLine("Generation " & generation & " of " & numGenerations)

                    ' Evaluate ALL individuals in population
                    Dim upperRange As Double = 1.0 + currentAcceptableRange
                    Dim lowerRange As Double = 1.0 - currentAcceptableRange
                    Console.WriteLine("  Current acceptable ratio range: " & lowerRange.ToString("0.000") & " to " & upperRange.ToString("0.000"))
                    acceptableIndices.Clear()
                    ' Track if we've found any acceptable solutions this generation
                    Dim foundAcceptableInGeneration As Boolean = False
                    Dim generationBestRatDeviation As Double = Double.MaxValue
                    For i As Integer = 0 To (populationSize - 1)
                        ' If evaluation throws, the individual gets the worst fitness and no
                        ' ratio, so it ranks last in selection.
                        Try
                            ' Adjust step size for this individual
                            ControlMutation.AdjustStepSize(fitness(i))
                            ' Evaluate fitness
                            fitness(i) = EvaluateFitness(P3, population(i), PYsettlement, SP, DS, MyST, RES, stageNum, OptIncludeExternalRC, MyCalc, ratios(i), 0.95)

                            Dim ratioDeviation As Double = Math.Abs(ratios(i) - 1.0)
                            If ratioDeviation < generationBestRatDeviation Then
                                generationBestRatDeviation = ratioDeviation
                            End If

                            ' Check if ratio is within acceptable range
                            If ratios(i) > 0 AndAlso ratios(i) >= lowerRange AndAlso ratios(i) <= upperRange Then
                                acceptableIndices.Add(i)
                                foundAcceptableInGeneration = True

                                ' Update step size for this individual based on improvement
                                ControlMutation.UpdateFitness(fitness(i))
                                ' Track best solution
                                If fitness(i) < BestFitness Then
                                    BestFitness = fitness(i)
                                    BestRatio = ratios(i)
                                    ' A clone is stored because population members are replaced
                                    ' and mutated in later generations.
                                    BestGASolutionOverall = population(i).Select(Function(s) s.Clone()).ToList()  ' Store clone of the best soil configuration
                                    Console.WriteLine("  New best acceptable solution at generation " & generation &
                                        ": Fitness = " & BestFitness.ToString("0.000") &
                                        ", Ratio = " & BestRatio.ToString("0.000"))
                                End If
                            End If

                            ' Report status for this individual
                            Console.WriteLine("  Individual " & i & ": Fitness = " & fitness(i).ToString("0.000") &
                      ", Ratio = " & ratios(i).ToString("0.000") & " [" &
                      If(acceptableIndices.Contains(i), "Acceptable", "Out of range") & "]")
                        Catch ex As Exception
                            fitness(i) = Double.MaxValue
                            ratios(i) = -1
                            Console.WriteLine("  Individual " & i & ": evaluation failed - " & ex.Message)
                        End Try
                    Next


                    Try
                        ' Update the best observed deviation
                        If generationBestRatDeviation < bestFitnessOverall Then
                            bestFitnessOverall = generationBestRatDeviation
                        End If

                        ' Manage the acceptable range
                        If foundAcceptableInGeneration Then
                            ' We found solutions - adjust acceptable range
                            consecutiveSuccessfulGenerations += 1
                            consecutiveUnsuccessfulGenerations = 0
                            lastSuccessfulGeneration = generation

                            ' If we've had multiple consecutive successful generations, tighten the range
                            If consecutiveSuccessfulGenerations >= 3 And currentAcceptableRange > minAcceptableRange Then
                                Dim tightenFactor As Double = 0.85
                                currentAcceptableRange = Math.Max(minAcceptableRange, currentAcceptableRange * tightenFactor)
                                Console.WriteLine("  Tightening range to " & currentAcceptableRange.ToString("0.000") &
                            " after " & consecutiveSuccessfulGenerations & " successful generations")
                                consecutiveSuccessfulGenerations = 0
                            End If
                        Else
                            ' No solutions found
                            consecutiveSuccessfulGenerations = 0
                            consecutiveUnsuccessfulGenerations += 1


                            ' If we've had many unsuccessful generations, relax the range
                            If consecutiveUnsuccessfulGenerations >= 5 And currentAcceptableRange < maxAcceptableRange Then
                                Dim relaxFactor As Double = 1.5
                                currentAcceptableRange = Math.Min(maxAcceptableRange, currentAcceptableRange * relaxFactor)
                                Console.WriteLine("  Relaxing range to " & currentAcceptableRange.ToString("0.000") &
                              " after " & consecutiveUnsuccessfulGenerations & " generations with no acceptable solutions")
                                consecutiveUnsuccessfulGenerations = 0
                            End If

                            ' Extreme stagnation - force major restart
                            If consecutiveUnsuccessfulGenerations > 8 Then
                                Console.WriteLine("  WARNING: 8+ generations without acceptable solutions - forcing major iteration restart")


                                consecutiveUnsuccessfulGenerations = 0
                                Exit For ' Exit the generation loop to restart with fresh population
                            End If
                        End If

                        ' Force acceptance change if we've been stuck for a long time without improvement
                        If generation - lastSuccessfulGeneration > 10 And currentAcceptableRange < 0.1 Then
                            ' Force relax after 10 generations with no success regardless of other factors
                            currentAcceptableRange = Math.Min(0.1, currentAcceptableRange * 2.0)
                            Console.WriteLine("  Force relaxing range to " & currentAcceptableRange.ToString("0.000") &
                          " due to prolonged stagnation")
                        End If


                        ' Calculate population diversity
                        ratioStdDev = CalculateStdDev(ratios)
                        fitnessStdDev = CalculateStdDev(fitness)
                        Console.WriteLine("  Population diversity - Ratio StdDev: " & ratioStdDev.ToString("0.000") &
                              ", Fitness StdDev: " & fitnessStdDev.ToString("0.000"))

                        ' Track stagnation of the best ratio
                        If previousBestRatio > 0 Then ' Check if we have valid previous best ratio
                            Dim ratioImpr As Double = Math.Abs(BestRatio - previousBestRatio)
                            ratioProgress.Add(ratioImpr)

                            Console.WriteLine("  Ratio progress: " & ratioImpr.ToString("0.000"))

                            ' Determine if we're making meaningful progress
                            Dim minExpectedProgress As Double = currentAcceptableRange * 0.1

                            If ratioImpr < minExpectedProgress Then
                                stagnationCount += 1
                                Console.WriteLine("  Stagnation count: " & stagnationCount)
                            Else
                                stagnationCount = 0  ' Reset if we made meaningful progress
                            End If
                        End If
                        previousBestRatio = BestRatio

                        ' Variable to store adaptive mutation rate
                        Dim adaptiveMutationRate As Double = mutationRate

                        ' Increase mutation rate during stagnation to increase exploration
                        If stagnationCount >= 5 Then
                            ' Significantly increase mutation rate
                            adaptiveMutationRate = mutationRate * (1.5 + (stagnationCount * 0.2))
                            Console.WriteLine("  Increasing mutation rate to " & adaptiveMutationRate.ToString("0.000") &
                                  " due to stagnation")
                        End If

                        ' If population diversity is low, increase mutation
                        If ratioStdDev < currentAcceptableRange * 0.05 Then  ' Very low diversity
                            adaptiveMutationRate = Math.Max(adaptiveMutationRate, mutationRate * 2.0)
                            Console.WriteLine("  Increasing mutation rate to " & adaptiveMutationRate.ToString("0.000") &
                                  " due to low diversity")

                        End If
                        ' Check for early stopping based on consecutive generations with acceptable solutions
                        If currentAcceptableRange <= minAcceptableRange * 1.1 And acceptableIndices.Count >= eliteCount Then
                            consecutiveGenerationsWithAcceptable += 1
                            Console.WriteLine("  Acceptable individuals at final tolerance: " & acceptableIndices.Count &
                                 " (Generation " & consecutiveGenerationsWithAcceptable & " of " & requiredConsecutiveGenerations & ")")
                            If consecutiveGenerationsWithAcceptable >= requiredConsecutiveGenerations Then
                                Console.WriteLine("Terminating early: Found acceptable solutions for " &
                                    requiredConsecutiveGenerations & " consecutive generations")
                                    Exit For  ' Exit the generation loop
                            End If
                        Else
                            consecutiveGenerationsWithAcceptable = 0  ' Reset counter if no acceptable solutions
                        End If

                        ' Create new population for next generation
                        Dim newPopulation As New List(Of List(Of EarthPressure.SoilLayer2))

                        ' Add elite soils first
                        If acceptableIndices.Count > 0 Then
                            ' If we found acceptable solutions this generation,
                            ' prioritize those first for the next generation
                            Dim acceptableCount As Integer = Math.Min(eliteCount, acceptableIndices.Count)

                            ' Get the best acceptable individuals first
                            acceptableIndices.Sort(Function(a, b)
                                                       Return fitness(a).CompareTo(fitness(b))
                                                   End Function)

                            ' Add the best acceptable individuals to the elite list
                            For e As Integer = 0 To acceptableCount - 1
                                newPopulation.Add(population(acceptableIndices(e)).Select(Function(s) s.Clone()).ToList())
                            Next

                            ' If we still need more elites, add the best overall individuals
                            If acceptableCount < eliteCount Then
                                Dim remainingElites As Integer = eliteCount - acceptableCount
                                ' Only the eliteCount indices returned here are tried, and ones
                                ' already added are skipped. Fewer than remainingElites may be
                                ' added; the While loop fills the gap.
                                Dim generalElites As List(Of Integer) = GetEliteIndices(fitness, eliteCount)

                                ' Add the remaining elites
                                Dim addedElites As Integer = 0
                                For Each index In generalElites
                                    If Not acceptableIndices.Contains(index) Then
                                        newPopulation.Add(population(index).Select(Function(s) s.Clone()).ToList())
                                        addedElites += 1
                                        If addedElites >= remainingElites Then Exit For
                                    End If
                                Next
                            End If
                        Else
                            ' Standard elitism - no acceptable solutions yet
                            Dim generalElites As List(Of Integer) = GetEliteIndices(fitness, eliteCount)
                            For Each index In generalElites
                                newPopulation.Add(population(index).Select(Function(s) s.Clone()).ToList())
                            Next
                        End If

                        ' Fill rest of new population with selected and mutated parents
                        While newPopulation.Count < populationSize
                            ' Improved selection favors individuals with acceptable ratios
                            Dim parent1Index As Integer = PriorityTournamentSelection(fitness, acceptableIndices, 3, random)
                            Dim parent2Index As Integer = PriorityTournamentSelection(fitness, acceptableIndices, 3, random)

                            ' Crossover
                            Dim offspring As List(Of EarthPressure.SoilLayer2)
                            ' With CrossoverRate 0.9, about one offspring in ten starts as a clone
                            ' of parent1 before mutation.
                            If random.NextDouble() < CrossoverRate Then ' Crossover probability
                                offspring = Crossover(population(parent1Index), population(parent2Index), random)
                            Else
                                offspring = population(parent1Index).Select(Function(s) s.Clone()).ToList()
                            End If

                            ' Base mutation rate - start with our adaptive rate
                            Dim dynamicMutationRate As Double = adaptiveMutationRate

                            ' Raise mutation with the parent's distance from the target ratio
                            Dim parentRatio As Double = If(parent1Index < ratios.Length, ratios(parent1Index), -1)
                            If parentRatio > 0 Then
                                ' The closer to 1.0, the lower the mutation
                                Dim ratioDeviation As Double = Math.Min(Math.Abs(parentRatio - 1.0), 1.0)
                                dynamicMutationRate *= (1.0 + (ratioDeviation * 2.0))
                            End If

                            ' Cap the mutation rate at a reasonable maximum
                            dynamicMutationRate = Math.Min(dynamicMutationRate, 0.8)

                            Console.WriteLine("  Adaptive mutation rate for offspring: " & dynamicMutationRate.ToString("0.000"))

                            ' Get adaptive step size information to use in mutation
                            Dim stepInfo As Double = ControlMutation.AdjustStepSize(fitness(parent1Index))

                            ' Apply mutation with parent ratio information
                            Mutate(offspring, MyB, DS, stageNum, pileBaseElevation, random,
                   dynamicMutationRate, parentRatio, stepInfo, 0.01)

                            newPopulation.Add(offspring)
                        End While

                        ' Replace old population
                        population = newPopulation

                    Catch Ex As Exception
                    End Try

                    ' Display generation summary
                    Console.WriteLine("  Generation " & generation & " complete, best fitness: " & BestFitness.ToString("0.000") &
              ", best ratio: " & BestRatio.ToString("0.000"))
                Next

                ' Check if final solution is acceptable
                If BestRatio >= targetMinRat AndAlso BestRatio <= targetMaxRat Then
                    Console.WriteLine("Genetic optimization complete. Best solution with acceptable ratio found!")
                    Console.WriteLine("Final best fitness: " & BestFitness.ToString("0.000") & ", Final ratio: " & BestRatio.ToString("0.000"))
                    ' BestRatioFitted is written only when the fit lands in the final band.
                    If geneticParams IsNot Nothing Then
                        geneticParams.BestRatioFitted = BestRatio
                    End If
                    Exit Do
                Else
                    Console.WriteLine("Genetic optimization complete. WARNING: No acceptable ratio solution found.")
                    Console.WriteLine("Final best fitness: " & BestFitness.ToString("0.000") & ", Final ratio: " & BestRatio.ToString("0.000"))
                    Console.WriteLine("Target ratio range: " & targetMinRat.ToString("0.00") & " to " & targetMaxRat.ToString("0.00"))

                    ' Decide whether to restart with different parameters
                    If AllowMultipleIterations AndAlso Iter < MaxIter Then
                        Iter += 1
                        ' Copy the base soil configuration for the next iteration
                        EarthPressure.SoilLayer2.CopyArray(BestGASolutionOverall, MySoils)
                    Else
                        Exit Do
                    End If
                End If
            Loop While AllowMultipleIterations

            ' Returns Nothing when no individual ever fell inside the acceptable range.
            Return BestGASolutionOverall
        End Function

        ''' <summary>
        ''' Population standard deviation (dividing by N). Returns 0 for zero or one value. Example:
        ''' {0.9, 1.1} -&gt; 0.1.
        ''' </summary>
        Private Function CalculateStdDev(values As Double()) As Double
            If values.Length <= 1 Then Return 0

            Dim avg As Double = values.Average()
            Dim avgOfSquaresOfDifferences As Double = values.Select(Function(val) (val - avg) * (val - avg)).Average()
            Return Math.Sqrt(avgOfSquaresOfDifferences)
        End Function

        ''' <summary>
        ''' tournamentSize must be at least 1. Each slot draws from acceptableIndices with
        ''' probability 0.7 when any exist, otherwise from the whole population. Repeats are
        ''' allowed.
        ''' </summary>
        Private Function PriorityTournamentSelection(fitness As Double(), acceptableIndices As List(Of Integer),
                               tournamentSize As Integer, random As Random) As Integer
            ' Select candidates with preference for acceptable ratio individuals
            Dim tournamentIndices As New List(Of Integer)

            For i As Integer = 1 To tournamentSize
                ' If we have acceptable individuals, prioritize selecting them
                If acceptableIndices.Count > 0 AndAlso random.NextDouble() < 0.7 Then
                    tournamentIndices.Add(acceptableIndices(random.Next(0, acceptableIndices.Count)))
                Else
                    ' Otherwise select randomly
                    tournamentIndices.Add(random.Next(0, fitness.Length))
                End If
            Next

            ' Now select the best (lowest fitness) from the tournament
            Dim bestIndex As Integer = tournamentIndices(0)
            Dim bestFitness As Double = fitness(bestIndex)

            For i As Integer = 1 To tournamentIndices.Count - 1
                ' Strict less-than, so on ties the earliest drawn index wins.
                If fitness(tournamentIndices(i)) < bestFitness Then
                    bestIndex = tournamentIndices(i)
                    bestFitness = fitness(bestIndex)
                End If
            Next

            Return bestIndex
        End Function


        ''' <summary>
        ''' Returns clones of baseSoils, so the base list is never modified. ratINIT of zero or less
        ''' leaves the multiplier at 1.0 and the pitch at 0.15.
        ''' </summary>
        Private Function CreateIndividual(ByVal baseSoils As List(Of EarthPressure.SoilLayer2), ByVal MyB As BoringHelpers.Boring,
                               ByVal DS As SummaryTableBuilder.DesignSection, ByVal stageNum As Integer,
                               ByVal pileBaseElevation As Double, ByVal random As Random, ByVal enableResidualStrength As Boolean, Optional ByVal ratINIT As Double = -1) As List(Of EarthPressure.SoilLayer2)

            ' Create a new individual with varied soil properties based on layers
            Dim individual As New List(Of EarthPressure.SoilLayer2)

            ' Start with a clone of the base soils
            For Each soil In baseSoils
                individual.Add(soil.Clone())
            Next

            ' Scan layers down to below the pile base
            Dim unitMetric As Boolean = False
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Then unitMetric = True
            ' Only soils whose index is found by this scan are varied; every other soil stays a
            ' plain clone of the base. The scan reaches 10 below the pile base when UnitSystem is
            ' 1 and 3 below otherwise.
            Dim scanBottomElevation As Double = pileBaseElevation - If(unitMetric, 10.0, 3.0)

            ' Indices point to the original order of soils in the analysis settings
            Dim scanStep As Double = 0.5  ' Elevation step for scanning layers
            Dim layerIndicies As New Dictionary(Of Integer, Integer)
            ' The fixed 0.5 step starts 0.01 below the top support. A layer thinner than 0.5 can
            ' fall between two samples and be left unvaried.
            For ElevW As Double = DS.Anchors3(0).Z() - 0.01 To scanBottomElevation Step -scanStep
                Dim lyr As Integer = ModMain.LayerAt_XYZ_Simple(stageNum, 0, ElevW, MyB, DS)
                If lyr > 0 Then
                    ' Get the soil index for this specific layer
                    Dim LayerSoilIndx As Integer = MyB.Layers(lyr).SoilTypeIndex
                    ' Only add each layer index once
                    If LayerSoilIndx >= 0 AndAlso LayerSoilIndx < individual.Count AndAlso individual(LayerSoilIndx).UseInVariation Then
                        ' Keyed by soil index, so a soil shared by several layers is varied once.
                        ' The scan runs downward and overwrites, so the deepest matching layer
                        ' supplies the OCR below.
                        layerIndicies(LayerSoilIndx) = lyr
                    End If
                End If
            Next

            ' Add a pressure-based multiplier for high soil reactions
            Dim pressureMultiplier As Double = 1.0
            Dim minorMutationVsMajorMutation As Double = 0.0
            ' Adjust based on initial ratio
            If ratINIT > 0 Then
                ' If our initial ratio is far from 1, create more varied mutations
                If ratINIT < 0.5 Then
                    ' Initial pile needs to be much stiffer (increase resistance)
                    pressureMultiplier = Math.Min(1.2, 1.0 / ratINIT)

                    minorMutationVsMajorMutation = 0.4  ' More significant change

                ElseIf ratINIT > 2.0 Then
                    ' ratINIT is above 2 here, so 1/ratINIT is below 0.5 and this gives 0.7
                    ' (e.g. 3.0 -> 0.7).
                    pressureMultiplier = Math.Max(0.7, 1.0 / ratINIT)

                    minorMutationVsMajorMutation = 0.4  ' More significant change
                Else
                    minorMutationVsMajorMutation = 0.1 ' rat was a reasonably close guess at the beginning --- do some minor mutation to consider alternatives
                End If

                ' Ensure multiplier stays reasonable
                pressureMultiplier = Math.Max(0.6, Math.Min(pressureMultiplier, 1.5))
            End If

            For Each layerkvp In layerIndicies
                Dim soilIndex As Integer = layerkvp.Key
                Dim layerNum As Integer = layerkvp.Value
                Dim CurSoil As EarthPressure.SoilLayer2 = individual(soilIndex)

                ' set OCR
                CurSoil.OCR = MyB.Layers(layerNum).OCR

                Dim undrainedAnalysis As Integer = DS.Stages(stageNum).UndrainedAnalysis

                ' Parameters for minimum and maximum values below

                ' SU
                Dim SU_MIN As Double = 5.0

                ' Minimum E for undrained cohesive soils
                Dim Cohesion_MIN As Double = 1000.0
                Dim Cohesive_E_MIN As Double = 200.0

                ' Minimum E for other cases
                Dim Saturated_E_MIN As Double = 500.0

                ' Minimum cohesion
                Dim Cohres_MIN As Double = 0.0

                ' Friction angle limits
                Dim Gravel_FR_MIN As Double = 6.0
                Dim Gravel_FR_MAX As Double = 48.0

                ' Limits for m values
                Dim mMin As Double = 0.2
                Dim mMax As Double = 0.8

                ' Bond strengths
                Dim BondDefaultMultiMin As Double = 10.0
                Dim rockQuMin As Double = 1.0 ' Unconfined compressive strength

                ' Rock gets higher minimums
                If CurSoil.SoilType = 5 Then
                    Saturated_E_MIN = 5000.0
                    Cohres_MIN = 10.0
                    Gravel_FR_MIN = 25.0
                End If

                ' Set adjustments for US units
                If DS.ProjectInfo.UnitSystem > 1 Then
                    ' Convert values  to US customary units
                    Dim rock_conv As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(1, DS.ProjectInfo.UnitSystem)
                    SU_MIN = SU_MIN * rock_conv.CohesionCoefficient
                    Cohesion_MIN = Cohesion_MIN * rock_conv.E
                    Saturated_E_MIN = Saturated_E_MIN * rock_conv.E
                    Cohesive_E_MIN = Cohesive_E_MIN * rock_conv.E
                    Cohres_MIN = Cohres_MIN * rock_conv.CohesionCoefficient
                    BondDefaultMultiMin = BondDefaultMultiMin * rock_conv.PressureRatio
                    rockQuMin = rockQuMin * rock_conv.SectionModulus
                End If

                ' Apply appropriate mutations based on soil type
                Dim mutationPitch As Double = 0.15 + minorMutationVsMajorMutation
                Select Case CurSoil.SoilType
                    Case 1 ' Cohesive soil
                        ' E's floor here is Cohesion_MIN, so a non-positive E ends up at
                        ' Cohesion_MIN rather than Cohesive_E_MIN.
                        If CurSoil.IsUndrainedState(undrainedAnalysis) Then
                            CurSoil.UndrainedShearStrength = Math.Max(SU_MIN, If(CurSoil.UndrainedShearStrength > 0, CurSoil.UndrainedShearStrength * pressureMultiplier * GetMutationFactor(random, mutationPitch), 50))
                            CurSoil.ElasticModulus = Math.Max(Cohesion_MIN, If(CurSoil.ElasticModulus > 0, CurSoil.ElasticModulus * pressureMultiplier * GetMutationFactor(random, mutationPitch), Cohesive_E_MIN))
                        Else
                            ' c uses >= 0, so a zero c stays zero and is then floored at
                            ' Cohres_MIN. The fallback 5 applies only to negative c. Cases 0, 2, 3
                            ' and the Else case behave the same way.
                            CurSoil.Cohesion = Math.Max(Cohres_MIN, If(CurSoil.Cohesion >= 0, CurSoil.Cohesion * pressureMultiplier * GetMutationFactor(random, mutationPitch), 5))

                            ' Mutate angle of friction in degrees
                            CurSoil.FrictionAngle = Math.Max(Gravel_FR_MIN, Math.Min(Gravel_FR_MAX, If(CurSoil.FrictionAngle > 0, CurSoil.FrictionAngle * GetMutationFactor(random, (mutationPitch / 2)), 28)))

                            CurSoil.ElasticModulus = Math.Max(Saturated_E_MIN, If(CurSoil.ElasticModulus > 0, CurSoil.ElasticModulus * pressureMultiplier * GetMutationFactor(random, mutationPitch), Cohesive_E_MIN))
                        End If

                        ' m is clamped to 0.2 to 0.8 whether or not the soil is undrained.
                        CurSoil.ModulusExponent = Math.Max(mMin, Math.Min(mMax, If(CurSoil.ModulusExponent > 0, CurSoil.ModulusExponent * GetMutationFactor(random, (mutationPitch / 2)), 0.5)))

                    Case 5 ' Rock
                        CurSoil.Bond = Math.Max(BondDefaultMultiMin, If(CurSoil.Bond > 0, CurSoil.Bond * pressureMultiplier * GetMutationFactor(random, mutationPitch), 30))
                        ' Wall and nail bond always follow Bond, so all three stay equal.
                        CurSoil.BondConcreteWalls = CurSoil.Bond
                        CurSoil.BondNails = CurSoil.Bond

                        ' Vary modulus of elasticity
                        CurSoil.ElasticModulus = Math.Max(Saturated_E_MIN, If(CurSoil.ElasticModulus > 0, CurSoil.ElasticModulus * pressureMultiplier * GetMutationFactor(random, mutationPitch), Cohesive_E_MIN))

                        ' Mutate angle of friction in degrees
                        CurSoil.FrictionAngle = Math.Max(Gravel_FR_MIN, Math.Min(Gravel_FR_MAX, If(CurSoil.FrictionAngle > 0, CurSoil.FrictionAngle * GetMutationFactor(random, (mutationPitch / 2)), 35)))

                        ' Uses > 0, so a zero c takes the fallback 100 before the floor is
                        ' applied.
                        CurSoil.Cohesion = Math.Max(Cohres_MIN, If(CurSoil.Cohesion > 0, CurSoil.Cohesion * pressureMultiplier * GetMutationFactor(random, mutationPitch), 100))

                        ' Vary rock Qu
                        CurSoil.RockQu = Math.Max(rockQuMin, If(CurSoil.RockQu > 0, CurSoil.RockQu * pressureMultiplier * GetMutationFactor(random, mutationPitch), rockQuMin))

                    Case 0
                        CurSoil.Cohesion = Math.Max(Cohres_MIN, If(CurSoil.Cohesion >= 0.0, CurSoil.Cohesion * pressureMultiplier * GetMutationFactor(random, mutationPitch), 0))

                        ' Keep friction angle at or above 28 degrees
                        CurSoil.FrictionAngle = Math.Max(28, Math.Min(Gravel_FR_MAX, If(CurSoil.FrictionAngle > 0, CurSoil.FrictionAngle * GetMutationFactor(random, (mutationPitch / 2)), 34)))

                        CurSoil.ElasticModulus = Math.Max(Saturated_E_MIN, If(CurSoil.ElasticModulus > 0, CurSoil.ElasticModulus * pressureMultiplier * GetMutationFactor(random, mutationPitch), 1.5 * Cohesive_E_MIN))

                        CurSoil.ModulusExponent = Math.Max(mMin, Math.Min(mMax, If(CurSoil.ModulusExponent > 0, CurSoil.ModulusExponent * GetMutationFactor(random, (mutationPitch / 2)), 0.4)))

                    Case 2
                        CurSoil.Cohesion = Math.Max(Cohres_MIN, If(CurSoil.Cohesion >= 0.0, CurSoil.Cohesion * pressureMultiplier * GetMutationFactor(random, mutationPitch), 3))
                        CurSoil.FrictionAngle = Math.Max(Gravel_FR_MIN, Math.Min(Gravel_FR_MAX, If(CurSoil.FrictionAngle > 0, CurSoil.FrictionAngle * GetMutationFactor(random, (mutationPitch / 2)), 30)))
                        CurSoil.ElasticModulus = Math.Max(Saturated_E_MIN, If(CurSoil.ElasticModulus > 0, CurSoil.ElasticModulus * pressureMultiplier * GetMutationFactor(random, mutationPitch), 8000))
                        CurSoil.ModulusExponent = Math.Max(mMin, Math.Min(mMax, If(CurSoil.ModulusExponent > 0, CurSoil.ModulusExponent * GetMutationFactor(random, (mutationPitch / 2)), 0.5)))

                    Case 3
                        CurSoil.Cohesion = Math.Max(Cohres_MIN, If(CurSoil.Cohesion >= 0.0, CurSoil.Cohesion * pressureMultiplier * GetMutationFactor(random, mutationPitch), 0))
                        CurSoil.FrictionAngle = Math.Max(30, Math.Min(Gravel_FR_MAX, If(CurSoil.FrictionAngle > 0, CurSoil.FrictionAngle * GetMutationFactor(random, (mutationPitch / 2)), 38)))
                        CurSoil.ElasticModulus = Math.Max(Saturated_E_MIN, If(CurSoil.ElasticModulus > 0, CurSoil.ElasticModulus * pressureMultiplier * GetMutationFactor(random, mutationPitch), 20000))
                        CurSoil.ModulusExponent = Math.Max(mMin, Math.Min(mMax, If(CurSoil.ModulusExponent > 0, CurSoil.ModulusExponent * GetMutationFactor(random, (mutationPitch / 2)), 0.35)))

                    Case 4
                        ' The floors 5 for c and 1000 for E are fixed values that are not
                        ' unit-converted.
                        CurSoil.Cohesion = Math.Max(5, If(CurSoil.Cohesion > 0, CurSoil.Cohesion * pressureMultiplier * GetMutationFactor(random, mutationPitch), 50))
                        CurSoil.FrictionAngle = Math.Max(Gravel_FR_MIN, Math.Min(Gravel_FR_MAX, If(CurSoil.FrictionAngle > 0, CurSoil.FrictionAngle * GetMutationFactor(random, (mutationPitch / 2)), 32)))
                        CurSoil.ElasticModulus = Math.Max(1000, If(CurSoil.ElasticModulus > 0, CurSoil.ElasticModulus * pressureMultiplier * GetMutationFactor(random, mutationPitch), 15000))
                        CurSoil.ModulusExponent = Math.Max(mMin, Math.Min(mMax, If(CurSoil.ModulusExponent > 0, CurSoil.ModulusExponent * GetMutationFactor(random, (mutationPitch / 2)), 0.45)))
                        CurSoil.Bond = Math.Max(BondDefaultMultiMin, If(CurSoil.Bond > 0, CurSoil.Bond * pressureMultiplier * GetMutationFactor(random, mutationPitch), 30))
                        CurSoil.BondConcreteWalls = CurSoil.Bond
                        CurSoil.BondNails = CurSoil.Bond
                        CurSoil.RockQu = Math.Max(rockQuMin, If(CurSoil.RockQu > 0, CurSoil.RockQu * pressureMultiplier * GetMutationFactor(random, mutationPitch), rockQuMin))

                    Case Else
                        ' Parameters for other types
                        CurSoil.Cohesion = Math.Max(Cohres_MIN, If(CurSoil.Cohesion >= 0.0, CurSoil.Cohesion * pressureMultiplier * GetMutationFactor(random, mutationPitch), 3))
                        CurSoil.FrictionAngle = Math.Max(Gravel_FR_MIN, Math.Min(Gravel_FR_MAX, If(CurSoil.FrictionAngle > 0, CurSoil.FrictionAngle * GetMutationFactor(random, (mutationPitch / 2)), 32)))
                        CurSoil.ElasticModulus = Math.Max(Saturated_E_MIN, If(CurSoil.ElasticModulus > 0, CurSoil.ElasticModulus * pressureMultiplier * GetMutationFactor(random, mutationPitch), 12000))
                        CurSoil.ModulusExponent = Math.Max(mMin, Math.Min(mMax, If(CurSoil.ModulusExponent > 0, CurSoil.ModulusExponent * GetMutationFactor(random, (mutationPitch / 2)), 0.4)))
                End Select


                ' Enable strain softening if requested
                If enableResidualStrength Then
                    ' Enable strain softening
                    CurSoil.UseStrainSoftening = True

                    ' Ensure reasonable values
                    If CurSoil.ePeak <= 0 Then CurSoil.ePeak = 2.0
                    If CurSoil.eResidual <= 0 Then CurSoil.eResidual = 10.0
                    If CurSoil.RatioResidualReduce <= 0 Then CurSoil.RatioResidualReduce = 0.6

                End If


            Next

            Return individual
        End Function

    End Class

End Module
