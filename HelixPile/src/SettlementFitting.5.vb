Partial Module SettlementFitting

    Partial Public Class SettlementFitness

        ''' <summary>
        ''' Genetic search for soil layers whose computed load–settlement response matches the
        ''' measured curve pyCurve. Each outer pass builds a population from levelGeosAssignmentList
        ''' and evolves it generation by generation. The best individual is the one with the lowest
        ''' fitness whose corrected displacement ratio lies inside a step-size window around a
        ''' target ratio. If the best ratio ends outside [lowerRatioLimit, upperRatioLimit], the
        ''' pass restarts from the best individual. Returns that individual, or Nothing if no
        ''' individual ever entered the window.
        ''' </summary>
        Public Function FitSoilsToSettlementCurve_OLD(ByVal DefaultSmallestDeformation_mm As Double, ByVal pyCurve As MOD_HelicalPileResults.PYresponse, ByRef analyzer As PileAnalysisModule4.PileAnalyzer, ByRef project As CountryLookup.ProjectModel, ByVal Materials As BoringHelpers.Boring, ByVal designSection As SummaryTableBuilder.DesignSection, ByVal helicalPile As MOD_Helical.Helical_Pile, ByVal analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByVal soilLayers As List(Of EarthPressure.SoilLayer2), ByVal pileResults As MOD_HelicalPileResults.HelicalPileResults, Optional ByVal targetSize As Integer = 0, Optional ByVal includeBestInFirstGeneration As Boolean = False, Optional ByVal restrictToSoilDepthLayerRange As Boolean = True, Optional ByVal GAParameters As CurveOptions = Nothing) As List(Of EarthPressure.SoilLayer2)

            ' Define GA parameters with default values
            Dim populationSize As Integer = BinaryResources.GetInt(76)
            ' When GAParameters is supplied, all five defaults are replaced. Elitism sets how many
            ' individuals are carried over, and Crossover2 is the chance that a child is produced
            ' by crossover.
            Dim maxGenerations As Integer = BinaryResources.GetInt(54)
            Dim mutationProbability As Double = BinaryResources.GetDouble(5)
            Dim maxEliteIndice As Integer = 3
            Dim eliteProportion As Double = BinaryResources.GetDouble(247)
            If GAParameters IsNot Nothing Then
                populationSize = GAParameters.PopulationSize
                maxGenerations = GAParameters.MaxIterations
                mutationProbability = GAParameters.MutationRate
                maxEliteIndice = GAParameters.Elitism
                eliteProportion = GAParameters.Crossover2
            End If

            Console.WriteLine("")
            Console.WriteLine("=== GENETIC ALGORITHM PARAMETERS ===")
            Console.WriteLine("Population Size: " & populationSize & vbCrLf & "Max Generations: " & maxGenerations & vbCrLf & "Mutation Probability: " & mutationProbability.ToString() & vbCrLf & "Max Elite Individuals: " & maxEliteIndice & vbCrLf & "Elite Proportion: " & eliteProportion.ToString())

            Dim levelGeosAssignmentList As List(Of EarthPressure.SoilLayer2) = New List(Of EarthPressure.SoilLayer2)
            ' The population is seeded from a copy, and a restart rewrites this copy rather than
            ' the caller's soilLayers.
            EarthPressure.SoilLayer2.CopyArray(soilLayers, levelGeosAssignmentList, True, True)

            ' Pre-process: Convert ESI curve to format expected by fitness evaluation
            Dim designCurve As New FitState()
            Dim esiCurvePoints As New List(Of DisplacementPoint)
            ' Converts the parallel P and y arrays of the measured curve into points, so y must
            ' have at least as many entries as P.
            For i As Integer = 0 To pyCurve.P.GetUpperBound(0)
                esiCurvePoints.Add(New DisplacementPoint() With {.Load = pyCurve.P(i), .Displacement = pyCurve.y(i)})
            Next
            designCurve.Multiplier = BinaryResources.GetDouble(17)
            ' The multiplier is a resource constant by default. When the project's unit system is
            ' above zero, it becomes another constant scaled by UnitFactor.
            If designSection.ProjectInfo.UnitSystem > 0 Then designCurve.Multiplier = BinaryResources.GetDouble(626) * designSection.ProjectInfo.UnitFactor

            ' Pre-check: Determine if ESI curve represents initial plunging behavior
            Dim esiHasInitialPlungingFailure As Boolean = designCurve.IsPlungingFailure(esiCurvePoints)

            ' BestResult, BestPopulationRatio and bestIndividual are declared outside the Do loop.
            ' They carry across outer passes, so a restart only replaces them with a strictly
            ' lower fitness.
            Dim BestResult As Double = BinaryResources.GetDouble(202)
            Dim BestPopulationRatio As Double = BinaryResources.GetDouble(3)
            Dim random As New Random()
            Dim bestIndividual As List(Of EarthPressure.SoilLayer2) = Nothing
            Dim plungingImprovementCounter As Integer = 0
            ' With a limit of 4, at most 4 restarts follow the first pass, so there are at most 5
            ' passes in total.
            Dim plungingImprovementCounterLimit As Integer = 4
            Dim TryLoopNextLevel As Boolean = True

            Do
                Dim currentPopulation As New List(Of List(Of EarthPressure.SoilLayer2))
                ' A fresh StepSizeAdapter is created each pass. It receives fitness values during
                ' evaluation and supplies the mutation multiplier during breeding.
                Dim adaptiveStepSizer As New StepSizeAdapter()
                AnalysisFileIO.SuppressMessages = True

                ' Auto-calibrate mutation ratio based on the initial displacement ratio
                Dim initialRatio As Double = ReturnInitialRatio(designSection, pyCurve, targetSize)
                ' When the initial ratio is above the resource threshold and lies in one of the
                ' listed bands, mutationProbability is replaced by a fixed value. The variable is
                ' declared outside the loop, so the override also holds in later passes.
                If initialRatio > BinaryResources.GetDouble(8) Then
                    If initialRatio < BinaryResources.GetDouble(234) Or initialRatio > BinaryResources.GetDouble(50) Then
                        mutationProbability = BinaryResources.GetDouble(17)
                        Console.WriteLine("** Displacement Resolution Ratio " & mutationProbability & " **")
                    ElseIf initialRatio > BinaryResources.GetDouble(247) And initialRatio < BinaryResources.GetDouble(102) Then
                        mutationProbability = BinaryResources.GetDouble(286)
                        Console.WriteLine("** Displacement Resolution Ratio " & mutationProbability & " **")
                    End If
                End If

                For i As Integer = 0 To populationSize
                    currentPopulation.Add(CreateIndividual(levelGeosAssignmentList, Materials, designSection, targetSize, DefaultSmallestDeformation_mm, random, includeBestInFirstGeneration, initialRatio))
                Next

                ' The three arrays are indexed by population position and are not cleared between
                ' generations. An individual whose evaluation throws keeps the values left by the
                ' individual at that position in the previous generation.
                Dim fitnessValues(populationSize - 1) As Double
                Dim correctedDispResults(populationSize - 1) As Double
                Dim correctedR2Results(populationSize - 1) As Double
                Dim upperRatioLimit As Double = BinaryResources.GetDouble(1689)
                ' This ratio band decides at the end of the pass whether the search has converged
                ' or must restart.
                Dim lowerRatioLimit As Double = BinaryResources.GetDouble(478)
                Dim correctedCurrentBestDispResult As Double = BinaryResources.GetDouble(3)
                Dim log As New List(Of Double)
                Dim generationsWithNoDisplacementImprovement As Integer = 0
                Dim STDevCorrectedDispResults As Double = BinaryResources.GetDouble(8)
                Dim STDevPopResults As Double = BinaryResources.GetDouble(8)
                Dim generationsNoImprovement As New List(Of Integer)
                Dim generationsWithNoReplacementIndividuals As Integer = 0
                Dim startingMaxStepSize As Double = BinaryResources.GetDouble(1)
                Dim minStepSize As Double = BinaryResources.GetDouble(241)
                ' The window around the target ratio starts at ±startingMaxStepSize and is never
                ' contracted below minStepSize.
                Dim currentStepSize As Double = startingMaxStepSize
                Dim successStreak As Integer = 0
                Dim failureStreak As Integer = 0
                Dim lastImprovementGeneration As Integer = 0
                Dim bestPhysicalFitness As Double = BinaryResources.GetDouble(202)

                ' Each generation evaluates every individual, then adapts the window, chooses
                ' survivors and refills the population with crossover and mutation.
                For GAloop As Integer = 0 To maxGenerations
                    Console.WriteLine(">> Generation " & GAloop & " of " & maxGenerations)

                    Dim upperSearchLimit As Double = BinaryResources.GetDouble(9) + currentStepSize
                    ' With target T and step s the window is [T−s, T+s]. After a contraction by
                    ' factor c it becomes [T−cs, T+cs].
                    Dim lowerSearchLimit As Double = BinaryResources.GetDouble(9) - currentStepSize
                    Console.WriteLine("Search Range: " & lowerSearchLimit.ToString() & " to " & upperSearchLimit.ToString())

                    generationsNoImprovement.Clear()
                    Dim improvedThisGeneration As Boolean = False
                    Dim lastOutputImprovementInRatio As Double = BinaryResources.GetDouble(202)

                    For i As Integer = 0 To populationSize - 1
                        Try
                            ' Update step sizer before each individual evaluation
                            adaptiveStepSizer.AdjustStepSize(fitnessValues(i))

                            ' EvaluateFitness runs the pile analysis for this individual and
                            ' returns its fitness. It also writes the corrected displacement ratio
                            ' into correctedDispResults(i) by reference and fills pileResults,
                            ' which the next line reads.
                            fitnessValues(i) = CDbl(EvaluateFitness(project, currentPopulation(i), pyCurve, helicalPile, designSection, analysisSettings, pileResults, targetSize, restrictToSoilDepthLayerRange, analyzer, correctedDispResults(i), esiHasInitialPlungingFailure, Nothing, Nothing))

                            ' R² over the failure zone compares the response just stored at
                            ' targetSize with the measured curve, so it depends on the
                            ' EvaluateFitness call above.
                            correctedR2Results(i) = CalculateR2ForFailureZone(pileResults.PYresponse(targetSize), pyCurve, esiHasInitialPlungingFailure, BinaryResources.GetDouble(8), BinaryResources.GetInt(42))

                            ' Records the ratio closest to the target in this generation, whether
                            ' or not it lies inside the window.
                            Dim distanceFromRatio As Double = Math.Abs(correctedDispResults(i) - BinaryResources.GetDouble(9))
                            If distanceFromRatio < lastOutputImprovementInRatio Then
                                lastOutputImprovementInRatio = distanceFromRatio
                            End If

                            ' Only track if displacement is within the current search range
                            If correctedDispResults(i) > BinaryResources.GetDouble(8) AndAlso
                                correctedDispResults(i) >= lowerSearchLimit AndAlso
                                correctedDispResults(i) <= upperSearchLimit Then

                                ' generationsNoImprovement collects the indices of this
                                ' generation's in-window individuals. They become the preferred
                                ' survivors and parents.
                                generationsNoImprovement.Add(i)
                                improvedThisGeneration = True

                                adaptiveStepSizer.UpdateFitness(fitnessValues(i))

                                ' The overall best is updated only by in-window individuals. The
                                ' stored copy is a new list of the same layer elements.
                                If fitnessValues(i) < BestResult Then
                                    BestResult = fitnessValues(i)
                                    BestPopulationRatio = correctedDispResults(i)
                                    bestIndividual = currentPopulation(i).Select(Function(ga) ga).ToList()
                                    Console.WriteLine("Generation " & GAloop & ", BestResult: " & BestResult.ToString() & ", Best pop ratio " & BestPopulationRatio.ToString() & " and r2:" & correctedR2Results(i).ToString())
                                End If
                            End If
                            Console.WriteLine("index " & i & ", BestResult: " & fitnessValues(i).ToString() & ", Best pop ratio " & correctedDispResults(i).ToString() & " and r2:" & correctedR2Results(i).ToString() & " (No Improvement, add to mutation pool) " & If(generationsNoImprovement.Contains(i), "No Improvement", "Eligible for mutation"))
                        Catch ex As Exception
                        End Try
                    Next

                    ' Update tracking after ALL individuals are processed
                    Try
                        If lastOutputImprovementInRatio < bestPhysicalFitness Then
                            ' bestPhysicalFitness keeps the smallest distance to the target seen
                            ' across generations.
                            bestPhysicalFitness = lastOutputImprovementInRatio
                        End If

                        If improvedThisGeneration Then
                            successStreak += 1
                            failureStreak = 0
                            lastImprovementGeneration = GAloop
                            ' After 3 successful generations in a row, a step s becomes
                            ' max(minStepSize, s × factor) and the streak restarts from zero.
                            If successStreak >= 3 And currentStepSize > minStepSize Then
                                Dim stepSizeContractionFactor As Double = BinaryResources.GetDouble(251)
                                currentStepSize = Math.Max(minStepSize, currentStepSize * stepSizeContractionFactor)
                                Console.WriteLine("** Contracting Neighborhood: Reduce Step size to " & currentStepSize.ToString() & " for GA cycle index " & successStreak)
                                successStreak = 0
                            End If
                        Else
                            successStreak = 0
                            failureStreak += 1
                            ' After 5 failing generations in a row with the step below its start
                            ' value, the step grows and is capped at startingMaxStepSize.
                            If failureStreak >= 5 And currentStepSize < startingMaxStepSize Then
                                Dim stepSizeExpansionFactor As Double = BinaryResources.GetDouble(83)
                                currentStepSize = Math.Min(startingMaxStepSize, currentStepSize * stepSizeExpansionFactor)
                                Console.WriteLine("** Expanding Neighborhood: Increase Step size to " & currentStepSize.ToString() & " for GA cycle index " & failureStreak)
                                failureStreak = 0
                            End If

                            ' Check for excessive GA loops without improvement and stop if threshold reached
                            If failureStreak > 8 Then
                                ' failureStreak resets to zero at 5 whenever the step is below its
                                ' maximum. It can only pass 8 once the step is back at
                                ' startingMaxStepSize, so the 9th straight failure at full step
                                ' ends this pass's generations.
                                Console.WriteLine("** Step Size Restriction Kicked After No Improvement In 8 Lowest Step Sizes - Population Converged **")
                                failureStreak = 0
                                Exit For
                            End If
                        End If

                        ' Neighborhood expansion after a long run without improvement
                        If GAloop - lastImprovementGeneration > 10 And currentStepSize < BinaryResources.GetDouble(16) Then
                            ' After more than 10 generations without an in-window individual, the
                            ' step is also widened by a resource factor, up to a resource cap,
                            ' independently of the streak rules.
                            currentStepSize = Math.Min(BinaryResources.GetDouble(16), currentStepSize * BinaryResources.GetDouble(11))
                            Console.WriteLine("** Expanding Neighborhood: Increase Step size to " & currentStepSize.ToString())
                        End If

                        STDevCorrectedDispResults = CalculateStdDev(correctedDispResults)
                        ' The spread of ratios and of fitness values drives the mutation boosts
                        ' below.
                        STDevPopResults = CalculateStdDev(fitnessValues)

                        Console.WriteLine("Population Results StDev: " & STDevCorrectedDispResults.ToString() & " Population Fitness Results StDev: " & STDevPopResults.ToString())

                        ' Once a previous best ratio has been stored, it is compared with the
                        ' current best. A change smaller than currentStepSize times a resource
                        ' factor counts as a stalled generation.
                        If correctedCurrentBestDispResult > BinaryResources.GetDouble(8) Then
                            Dim absoluteDifference As Double = Math.Abs(BestPopulationRatio - correctedCurrentBestDispResult)
                            log.Add(absoluteDifference)
                            Console.WriteLine("Absolute Difference Added to Log: " & absoluteDifference.ToString())

                            Dim absStDevProduct As Double = currentStepSize * BinaryResources.GetDouble(16)
                            If absoluteDifference < absStDevProduct Then
                                generationsWithNoDisplacementImprovement += 1
                                Console.WriteLine("**Absolute Difference Smaller Than currentStepSize ** generationsWithNoDisplacementImprovement: " & generationsWithNoDisplacementImprovement)
                            Else
                                generationsWithNoDisplacementImprovement = 0
                            End If
                        End If

                        ' Saved for the next generation's comparison.
                        correctedCurrentBestDispResult = BestPopulationRatio
                        Dim adjustedPopRatio As Double = mutationProbability
                        If generationsWithNoDisplacementImprovement >= 5 Then
                            ' With k ≥ 5 stalled generations, the mutation scale is
                            ' mutationProbability × (a + k·b), with a and b from the resource
                            ' table. It grows with each further stalled generation.
                            adjustedPopRatio = mutationProbability * (BinaryResources.GetDouble(83) + generationsWithNoDisplacementImprovement * BinaryResources.GetDouble(82))
                            Console.WriteLine("** Adjusted Popluation Ratio by " & adjustedPopRatio.ToString())
                        End If

                        ' If the ratios cluster more tightly than a fraction of the step, mutation
                        ' is raised to at least a fixed multiple of mutationProbability to spread
                        ' the population.
                        If STDevCorrectedDispResults < currentStepSize * BinaryResources.GetDouble(69) Then
                            adjustedPopRatio = Math.Max(adjustedPopRatio, mutationProbability * BinaryResources.GetDouble(11))
                            Console.WriteLine("** Adjusted Popluation Ratio by " & adjustedPopRatio.ToString())
                        End If

                        ' A near-minimum step together with at least maxEliteIndice in-window
                        ' individuals counts toward convergence. 5 such generations in a row end
                        ' the pass.
                        If currentStepSize <= minStepSize * BinaryResources.GetDouble(102) And generationsNoImprovement.Count >= maxEliteIndice Then
                            generationsWithNoReplacementIndividuals += 1
                            Console.WriteLine("** " & generationsNoImprovement.Count & " valid individuals, generationsWithNoReplacementIndividuals " & generationsWithNoReplacementIndividuals & " of " & 5)
                            If generationsWithNoReplacementIndividuals >= 5 Then
                                Console.WriteLine("** GA Cycle: No Replacement Convergence Threshold Reached to " & 5 & " consecutive generations indicating population at local minima")
                                Exit For
                            End If
                        Else
                            generationsWithNoReplacementIndividuals = 0
                        End If

                        Dim mutatedPopulation As New List(Of List(Of EarthPressure.SoilLayer2))

                        ' In-window indices are sorted by ascending fitness, and up to
                        ' maxEliteIndice of them survive unchanged. For example, with 3 elites and
                        ' 1 in-window individual, that one survives and up to 2 more come from
                        ' GetEliteIndices over the whole population, skipping in-window indices.
                        If generationsNoImprovement.Count > 0 Then
                            Dim numParents As Integer = Math.Min(maxEliteIndice, generationsNoImprovement.Count)
                            generationsNoImprovement.Sort(Function(x, y) fitnessValues(x).CompareTo(fitnessValues(y)))
                            For i As Integer = 0 To numParents - 1
                                mutatedPopulation.Add(currentPopulation(generationsNoImprovement(i)).Select(Function(ga) ga).ToList())
                            Next

                            If numParents < maxEliteIndice Then
                                Dim numCrossovers As Integer = maxEliteIndice - numParents
                                Dim eliteResults As List(Of Integer) = GetEliteIndices(fitnessValues, maxEliteIndice)

                                Dim crossoverCount As Integer = 0
                                For Each i As Integer In eliteResults
                                    If Not generationsNoImprovement.Contains(i) Then
                                        mutatedPopulation.Add(currentPopulation(i).Select(Function(ga) ga).ToList())
                                        crossoverCount += 1
                                        If crossoverCount >= numCrossovers Then
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            ' With no in-window individual, the survivors are the top
                            ' maxEliteIndice individuals by fitness over the whole population.
                            Dim topIndices As List(Of Integer) = GetEliteIndices(fitnessValues, maxEliteIndice)
                            For Each i As Integer In topIndices
                                mutatedPopulation.Add(currentPopulation(i).Select(Function(ga) ga).ToList())
                            Next
                        End If

                        While mutatedPopulation.Count < populationSize
                            ' Both parents are chosen by PriorityTournamentSelection with
                            ' tournament size 3, using fitness, the in-window indices and the R²
                            ' values.
                            Dim parent1Index As Integer = PriorityTournamentSelection(fitnessValues, generationsNoImprovement, 3, random, correctedR2Results, BinaryResources.GetDouble(456))
                            Dim parent2Index As Integer = PriorityTournamentSelection(fitnessValues, generationsNoImprovement, 3, random, correctedR2Results, BinaryResources.GetDouble(456))

                            Dim child As List(Of EarthPressure.SoilLayer2)
                            ' eliteProportion acts as the crossover probability. Otherwise the
                            ' child is a new list of parent 1's elements.
                            If random.NextDouble() < eliteProportion Then
                                child = Crossover(currentPopulation(parent1Index), currentPopulation(parent2Index), random)
                            Else
                                child = currentPopulation(parent1Index).Select(Function(ga) ga).ToList()
                            End If

                            ' Adjust mutation strength by the parent's distance from the target ratio
                            Dim mutationStdDev As Double = adjustedPopRatio
                            ' The mutation scale grows with the parent's distance from the target,
                            ' with the distance capped at the target value. With target T, parent
                            ' ratio r and d = min(|r−T|, T), the scale is adjusted × (T + d·f),
                            ' capped by a resource maximum.
                            Dim parentDispResult As Double = If(parent1Index < correctedDispResults.Length, correctedDispResults(parent1Index), BinaryResources.GetDouble(3))
                            If parentDispResult > BinaryResources.GetDouble(8) Then
                                Dim distanceFromTarget As Double = Math.Min(Math.Abs(parentDispResult - BinaryResources.GetDouble(9)), BinaryResources.GetDouble(9))
                                mutationStdDev *= BinaryResources.GetDouble(9) + distanceFromTarget * BinaryResources.GetDouble(11)
                            End If
                            ' Final safety check to ensure the multiplier is within reasonable bounds
                            mutationStdDev = Math.Min(mutationStdDev, BinaryResources.GetDouble(155))
                            Console.WriteLine("Mutation Std Dev: " & mutationStdDev.ToString())

                            ' The adapter's multiplier for parent 1's fitness is passed to Mutate
                            ' together with the scaled deviation.
                            Dim CumStdDevMutationRateMultiplier As Double = adaptiveStepSizer.AdjustStepSize(fitnessValues(parent1Index))
                            Mutate(child, Materials, designSection, targetSize, DefaultSmallestDeformation_mm, random, mutationStdDev, parentDispResult, CumStdDevMutationRateMultiplier, BinaryResources.GetDouble(241), Nothing)
                            mutatedPopulation.Add(child)
                        End While

                        ' If anything in this block throws, the swap is skipped and the same
                        ' population is evaluated again next generation.
                        currentPopulation = mutatedPopulation
                    Catch exCorr As Exception
                    End Try

                    Console.WriteLine("Generation " & GAloop & " Summary - BestResult: " & BestResult.ToString() & " - Best pop ratio " & BestPopulationRatio.ToString())
                Next

                ' Check if the best ratio lies within the expected range
                If BestPopulationRatio >= lowerRatioLimit AndAlso BestPopulationRatio <= upperRatioLimit Then
                    ' Convergence is judged only by the best ratio. On success the ratio is
                    ' written back to GAParameters.Tolerance for the caller.
                    Console.WriteLine(">>> GA CONVERGED")
                    Console.WriteLine(">> BestResult: " & BestResult.ToString() & ", BestPopulation Displacement Ratio: " & BestPopulationRatio.ToString())
                    If GAParameters IsNot Nothing Then
                        GAParameters.Tolerance = BestPopulationRatio
                    End If
                    Exit Do
                End If

                ' If here then no convergence
                Console.WriteLine(">>> No Convergence")
                Console.WriteLine(">> BestResult: " & BestResult.ToString() & ", BestPopulation Displacement Ratio: " & BestPopulationRatio.ToString())
                Console.WriteLine(">> Expected BestPopulation Ratio Range: " & lowerRatioLimit.ToString() & " to " & upperRatioLimit.ToString())

                ' Decide whether to try again starting from the best individual
                If TryLoopNextLevel AndAlso plungingImprovementCounter < plungingImprovementCounterLimit Then
                    ' Reseeds the next pass from the best individual found so far. The new
                    ' population is built from that layer list.
                    plungingImprovementCounter += 1
                    EarthPressure.SoilLayer2.CopyArray(bestIndividual, levelGeosAssignmentList, True, True)
                Else
                    Exit Do
                End If
            Loop

            ' Returns the best in-window individual across all passes, even when the search did
            ' not converge. Returns Nothing if no individual ever entered the window.
            Return bestIndividual
        End Function

    End Class

End Module
