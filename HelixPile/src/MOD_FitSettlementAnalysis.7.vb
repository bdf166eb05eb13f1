Partial Module MOD_FitSettlementAnalysis
    Partial Public Class LoadTestFittingCalculator

#Region "Optimization Methods"

        ''' <summary>
        ''' Evaluates the fitness of a parameter set - thread safe version using deep copies
        ''' Modified to pass current ratio to fitness evaluation
        ''' </summary>
        Private Function EvaluateFitness(ByRef P3 As CountryLookup.ProjectModel, ByVal soils As List(Of EarthPressure.SoilLayer2), ByVal PYsettlement As PYresponse,
                                       ByVal SP As Helical_Pile, ByVal DS As SummaryTableBuilder.DesignSection,
                                       MyST As Helical_Analysis_Settings, RES As HelicalPileResults,
                                       ByVal stageNum As Integer, ByVal OptIncludeExternalRC As Boolean,
                                       ByRef myCalc As PileAnalysisModule4.PileAnalyzer,
                                       ByRef currentRatio As Double,
                                       Optional ByVal finalCapacityImportance As Double = 0.95) As Double

            ' Create thread-safe deep copies
            Dim threadSafeSoils As New List(Of EarthPressure.SoilLayer2)
            ' The analysis below receives only these Clone(False) results and never the caller's
            ' list.
            For Each sourceSoil In soils
                threadSafeSoils.Add(sourceSoil.Clone(False))
            Next

            Dim threadSafeSettings As New List(Of Helical_Analysis_Settings)
            threadSafeSettings.Add(MyST)
            Dim threadSafeBor As New BoringHelpers.Boring(False)
            Dim NumStages As Integer = DS.GetNumberOfStages()
            Dim threadSafeStageSettings As New List(Of Helical_Analysis_Settings)

            ' If we have specific friction SPT value set, use it
            If DS.Stages(0).GeneralInfo.SoilFrictionFromSPT > 0 Then
                ' These assignments write into DS.Soil_Equation directly rather than into a copy,
                ' so they persist after this call and apply to every later evaluation that uses
                ' this DS.
                DS.Options.SoilFrictionSPT_Equation = DS.Stages(0).GeneralInfo.SoilFrictionFromSPT
            End If

            ' If the soil variation should use SPT-based E, set the flag
            If DS.Stages(0).GeneralInfo.Soil_EstimateE_FromSPT Then
                DS.Options.EstimateE_FromSPT = True
            End If

            ' If the soil variation should use SPT-based Su, set the flag
            If DS.Stages(0).GeneralInfo.Soil_EstimateSu_FromSPT Then
                DS.Options.EstimateE_FromSPT = True
            End If

            ' If the soil variation should use SPT-based OCR, set the flag
            If DS.Stages(0).GeneralInfo.Soil_EstimateOCR_FromSPT Then
                DS.Options.EstimateKoOCR_FromSPT = True
            End If

            ' The range is inclusive, so DS.Stages must hold NumStages + 1 entries. Every copied
            ' stage has torque and depth analysis switched off, and DS.Stages itself is left as it
            ' was.
            For i As Integer = 0 To NumStages
                Dim tempStage = New Helical_Analysis_Settings(DS.ProjectInfo)
                DS.Stages(i).GeneralInfo.CopyTo(tempStage)
                tempStage.PerformTorqueAnalysis = False
                tempStage.TorqueFactorProfile = 0
                tempStage.PerformDepthAnalysis = False
                threadSafeStageSettings.Add(tempStage)
            Next

            ' This runs after the loop so the trial settings replace the copy taken from DS for
            ' stageNum. stageNum must lie within 0 to NumStages.
            MyST.CopyTo(threadSafeStageSettings(stageNum))

            ' Create a thread-safe copy of the boring
            P3.Borings(DS.BoringIndex).CopyTo(threadSafeBor, False, False)

            Try
                ' Run analysis with the thread-safe copies
                myCalc.InitializeResultsetc(SP, RES, DS)
                myCalc.CalculateSupportCapacities(DS, SP, threadSafeSoils, RES.MyXML, RES, threadSafeBor, NumStages, threadSafeStageSettings, False, Nothing, Nothing, P3, OptIncludeExternalRC)
                ' SOLVE THE SETTLEMENT
                myCalc.PerformSettlementAnalysis(threadSafeSoils, SP, DS, threadSafeStageSettings, RES, OptIncludeExternalRC, P3)
            Catch ex As Exception
                ' Handle any errors in the analysis
                Console.WriteLine("Analysis failed: " & ex.Message)
                ' Double.MaxValue marks a failed trial. Lower fitness wins in TournamentSelection
                ' and GetEliteIndices, so such a trial ranks last rather than stopping the run.
                currentRatio = -1
                Return Double.MaxValue ' Large error value
            End Try

            ' Use the settlement-focused fitness calculation that takes ratio into account
            Return CalculateSettlementFitnessError(RES.PYresponse(stageNum), PYsettlement, stageNum, currentRatio, finalCapacityImportance)
        End Function

        ''' <summary>
        ''' Calculate a fitness score that better represents settlement analysis goals
        ''' This is a modified version that incorporates the adjustment factor (ratio) slightly
        ''' to avoid the optimization fighting against stable adjustment values
        ''' </summary>
        Public Shared Function CalculateSettlementFitnessError(ByVal modelResponse As PYresponse, ByVal targetResponse As PYresponse,
                                                       ByVal stageNum As Integer, ByRef currentRatio As Double, Optional ByVal finalCapacityImportance As Double = 0.95) As Double
            Try
                ' Extract model and target data
                Dim modelY() = modelResponse.y
                Dim modelP() = modelResponse.P
                Dim targetY() = targetResponse.y
                Dim targetP() = targetResponse.P

                ' Calculate number of points to compare
                Dim numPoints As Integer = Math.Min(targetP.Length, modelP.Length)
                ' The empty case is checked before any indexing. A Nothing array throws and ends
                ' in the Catch below.
                If numPoints = 0 Then
                    currentRatio = -1
                    Return Double.MaxValue
                End If


                ' Calculate initial ratio (will be used primarily if capacities are already close)
                currentRatio = ReturnInitialRatio(modelResponse, targetResponse)

                ' Calculate primary error metric - weighted point error
                Dim weightedSquaredError As Double = 0
                Dim totalWeight As Double = 0

                ' Weight points at the start and at the end of the curve more heavily
                For i As Integer = 0 To numPoints - 1
                    ' Points are paired by index, not by displacement, so both curves must be
                    ' sampled at matching positions. For example, with numPoints = 10, i = 0 and 1
                    ' weigh 1.5, i = 2 to 8 weigh 1.0 (0.8 is not above 0.8), and i = 9 weighs
                    ' 2.0, for a total of 12. normalizedPos never reaches 1.0.
                    Dim weight As Double = 1.0

                    ' Normalize position within curve (0.0 to 1.0)
                    Dim normalizedPos = i / numPoints

                    ' Higher weight for the first 20% and the last 20% of the curve
                    If normalizedPos < 0.2 Then
                        weight *= 1.5
                    ElseIf normalizedPos > 0.8 Then
                        weight *= 2.0
                    End If

                    ' Add weighted point error
                    If targetP(i) <> 0 Then
                        ' This is the relative error clamped to [-5, 5] before squaring. For
                        ' example, model 30 against target 10 gives 2, which adds 4 times the
                        ' weight.
                        Dim pointError = (modelP(i) - targetP(i)) / Math.Abs(targetP(i))
                        ' Account for outliers by limiting the impact of very large errors
                        pointError = Math.Max(-5, Math.Min(5, pointError))
                        weightedSquaredError += weight * (pointError * pointError)
                    Else
                        ' A zero target falls back to the squared absolute difference in load
                        ' units, and this term is not clamped.
                        weightedSquaredError += weight * (modelP(i) - targetP(i)) ^ 2
                    End If

                    totalWeight += weight
                Next

                ' Avoid division by zero
                If totalWeight <= 0 Then
                    Return Double.MaxValue
                End If

                ' Calculate normalized RMSE with weighting
                Dim weightedRMSE As Double = Math.Sqrt(weightedSquaredError / totalWeight)

                ' Calculate capacity error (as percentage difference between final capacities)
                Dim capacityError As Double = 0
                ' Capacities come from the last element of each full array, not from index
                ' numPoints - 1, so curves of different length still compare their own end points.
                If targetP.Length > 0 AndAlso modelP.Length > 0 Then
                    ' Find the last point in each curve (target capacity)
                    Dim targetCapacity = targetP(targetP.Length - 1)
                    Dim modelCapacity = modelP(modelP.Length - 1)

                    ' Calculate percentage difference in capacity
                    If targetCapacity > 0 Then
                        capacityError = Math.Abs((modelCapacity - targetCapacity) / targetCapacity)
                    Else
                        capacityError = Math.Abs(modelCapacity - targetCapacity)
                    End If
                End If

                ' Calculate displacement error at max load
                Dim displacementError As Double = 0
                If targetY.Length > 0 AndAlso modelY.Length > 0 Then
                    Dim targetMaxDisp = targetY(targetY.Length - 1)
                    Dim modelMaxDisp = modelY(modelY.Length - 1)

                    ' Calculate percentage difference in max displacement
                    If targetMaxDisp > 0 Then
                        displacementError = Math.Abs((modelMaxDisp - targetMaxDisp) / targetMaxDisp)
                    Else
                        displacementError = Math.Abs(modelMaxDisp - targetMaxDisp)
                    End If
                End If

                ' Combine errors - the curve shape error and the final capacity error
                Dim capacityImportance = finalCapacityImportance
                ' A ratio of -1 (no estimate) keeps the base importance. For example, with the
                ' default 0.95 and a ratio of 1.3, importance becomes min(1.0, 1.0) = 1.0, so the
                ' curve-shape term drops out and only the capacity error counts.
                If currentRatio > 0 AndAlso Math.Abs(currentRatio - 1.0) > 0.2 Then
                    ' If the ratio is significantly off from 1.0, slightly increase the importance
                    ' of matching the final capacity
                    capacityImportance = Math.Min(1.0, finalCapacityImportance + 0.05)
                End If

                ' Lower is better, and 0 is a perfect fit. For example, RMSE 0.3, capacity error
                ' 0.1 and importance 0.95 give 0.05 * 0.3 + 0.95 * 0.1 = 0.11.
                Return (1 - capacityImportance) * weightedRMSE + capacityImportance * capacityError
            Catch ex As Exception
                ' Any exception, including one caused by arrays of mismatched length, gives the
                ' failure pair of Double.MaxValue and a ratio of -1.
                Console.WriteLine("Error in CalculateSettlementFitnessError: " & ex.Message)
                currentRatio = -1
                Return Double.MaxValue
            End Try
        End Function

        ''' <summary>
        ''' Calculate a fitness score from the ratio of model to target capacity,
        ''' optionally blended with the weighted point-wise ratio across the curve
        ''' </summary>
        Public Shared Function CalculateSettlementFitnessRatio(ByVal modelResponse As PYresponse, ByVal targetResponse As PYresponse,
                                                           ByVal stageNum As Integer, ByRef currentRatio As Double,
                                                           Optional ByVal finalCapacityImportance As Double = 0.95,
                                                           Optional ByVal useWeightedAverage As Boolean = True) As Double
            ' The result is the model / target capacity ratio, so 1.0 is a perfect match. Failure
            ' returns 0 here, whereas CalculateSettlementFitnessError returns Double.MaxValue.
            Try
                ' Extract model and target data
                Dim modelY() = modelResponse.y
                Dim modelP() = modelResponse.P
                Dim targetY() = targetResponse.y
                Dim targetP() = targetResponse.P

                ' Calculate number of points to compare
                Dim numPoints As Integer = Math.Min(targetP.Length, modelP.Length)
                If numPoints = 0 Then
                    currentRatio = -1
                    Return 0 ' Least fitness is 0 (no fit at all)
                End If

                ' 1. Calculate point-wise ratio average
                Dim weightedRatioSum As Double = 0
                Dim totalWeight As Double = 0
                Dim pointCount As Integer = 0

                For i As Integer = 0 To numPoints - 1
                    ' Target points that are not positive are skipped and carry no weight. For
                    ' example, with numPoints = 10 and all targets positive, the weights are 0.5,
                    ' 0.5, seven at 1.0 and 2.0, for a total of 10.
                    If targetP(i) > 0 Then
                        Dim pointRatio = modelP(i) / targetP(i)
                        Dim weight As Double = 1.0

                        ' Normalize position within curve (0.0 to 1.0)
                        Dim normalizedPos = i / numPoints

                        ' Lower weight for the first 20%, higher weight for the last 20% of the curve
                        If normalizedPos < 0.2 Then
                            weight *= 0.5
                        ElseIf normalizedPos > 0.8 Then
                            weight *= 2.0
                        End If

                        ' Add weighted point ratio
                        weightedRatioSum += weight * pointRatio
                        totalWeight += weight
                        pointCount += 1
                    End If
                Next

                ' Calculate weighted average ratio across all points
                Dim pointAverageRatio As Double = 1.0 ' Default to neutral
                ' If no target point is positive, the point average stays at the neutral value
                ' 1.0.
                If totalWeight > 0 Then
                    pointAverageRatio = weightedRatioSum / totalWeight
                End If

                ' 2. Calculate final point ratio (highest point on curve)
                Dim finalPointRatio As Double = 1.0 ' Default to neutral
                If targetResponse.y.Length > 0 AndAlso modelResponse.y.Length > 0 Then
                    ' Get the final displacement values (usually the max load point)
                    Dim targetFinalDisp As Double = Math.Abs(targetResponse.y(targetResponse.y.Length - 1))
                    Dim modelFinalDisp As Double = Math.Abs(modelResponse.y(modelResponse.y.Length - 1))

                    ' Calculate the ratio at the final point
                    If targetFinalDisp > 0 Then
                        finalPointRatio = modelFinalDisp / targetFinalDisp
                    End If
                End If

                ' 3. Extract the maximum resistance values to get the overall capacity ratio
                Dim finalCapacityRatio As Double = 1.0 ' Default to neutral

                If targetP.Length > 0 AndAlso modelP.Length > 0 Then
                    ' Get the final resistance values by examining the last value in each array
                    Dim targetMaxResistance As Double = targetP(targetP.Length - 1)
                    Dim modelMaxResistance As Double = modelP(modelP.Length - 1)

                    ' Calculate the ratio at the final point
                    If targetMaxResistance > 0 Then
                        finalCapacityRatio = modelMaxResistance / targetMaxResistance
                    End If
                End If
                ' currentRatio takes the raw model / target final ratio, before blending and
                ' clamping.
                currentRatio = finalCapacityRatio ' Store for external use

                ' 4. Calculate the combined ratio using weighting
                Dim combinedRatio As Double
                ' For example, importance 0.95, a final ratio of 1.2 and a point average of 0.8
                ' give 1.14 + 0.04 = 1.18.
                If useWeightedAverage Then
                    ' Apply finalCapacityImportance as the weight for finalCapacityRatio and
                    ' therefore (1-finalCapacityImportance) for the pointAverageRatio
                    combinedRatio = (finalCapacityImportance * finalCapacityRatio) +
                               ((1 - finalCapacityImportance) * pointAverageRatio)
                Else
                    ' Otherwise just use the final capacity ratio
                    combinedRatio = finalCapacityRatio
                End If

                ' Avoid extreme values
                If combinedRatio <= 0 Then
                    ' A ratio of zero or less returns 0. A positive ratio is clamped to [0.1, 10],
                    ' so a tiny but valid ratio still scores 0.1 rather than the failure value 0.
                    Return 0
                End If

                ' Cap extreme values
                If combinedRatio > 10 Then
                    Return 10
                End If
                If combinedRatio < 0.1 Then
                    Return 0.1
                End If

                Return combinedRatio
            Catch ex As Exception
                Console.WriteLine("Error in CalculateSettlementFitnessRatio: " & ex.Message)
                currentRatio = -1
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Calculate a simple fitness score purely based on the final load ratio
        ''' Higher values = better fit
        ''' This version uses only the ratio of the final capacity without considering the shape of the curve
        ''' </summary>
        Public Shared Function CalculateSettlementFitnessRatioSimple(ByVal modelResponse As PYresponse, ByVal targetResponse As PYresponse,
                                                                  ByVal stageNum As Integer, ByRef currentRatio As Double) As Double
            Try
                ' Extract model and target data - just the final load values
                Dim modelP() = modelResponse.P
                Dim targetP() = targetResponse.P

                ' Check that we have data
                If modelP.Length = 0 OrElse targetP.Length = 0 Then
                    currentRatio = -1
                    Return 0 ' Least fitness is 0 (no fit at all)
                End If

                ' Get the final load values from the arrays (maximum resistance at the final displacement)
                Dim targetMaxLoad = targetP(targetP.Length - 1)
                Dim modelMaxLoad = modelP(modelP.Length - 1)

                ' Avoid division by zero
                If targetMaxLoad <= 0 Then
                    ' A zero or negative target load cannot form a ratio, so this case is reported
                    ' like missing data, with a ratio of -1 and a score of 0.
                    currentRatio = -1
                    Return 0
                End If

                ' Calculate the final ratio - this is what we want to be close to 1.0
                Dim finalRatio = modelMaxLoad / targetMaxLoad
                ' The stored ratio is unclamped, while the return value below is clamped to [0.1,
                ' 10].
                currentRatio = finalRatio ' Store for external use

                ' Return values:
                ' - Less than 1.0: Model underpredicts the actual performance
                ' - Exactly 1.0: Perfect match at final load
                ' - Greater than 1.0: Model overpredicts the actual performance

                ' Avoid extreme values
                If finalRatio <= 0 Then
                    Return 0
                End If

                ' Cap extreme values
                If finalRatio > 10 Then
                    Return 10
                End If
                If finalRatio < 0.1 Then
                    Return 0.1
                End If

                Return finalRatio
            Catch ex As Exception
                Console.WriteLine("Error in CalculateSettlementFitnessRatioSimple: " & ex.Message)
                currentRatio = -1
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Tournament selection
        ''' </summary>
        Private Function TournamentSelection(ByVal fitness() As Double, ByVal tournamentSize As Integer, ByVal rnd As Random) As Integer
            ' Randomly select tournamentSize individuals
            Dim bestIndex As Integer = rnd.Next(0, fitness.Length)
            ' Draws are made with replacement, so one index can fill several slots. A
            ' tournamentSize of 1 or less returns a uniformly random index. An empty array throws
            ' at fitness(0).
            Dim bestFitness = fitness(bestIndex)

            For i As Integer = 1 To tournamentSize - 1
                Dim candidateIndex = rnd.Next(0, fitness.Length)
                ' The comparison is strict, so on a tie the first candidate drawn keeps its place.
                If fitness(candidateIndex) < bestFitness Then
                    bestIndex = candidateIndex
                    bestFitness = fitness(candidateIndex)
                End If
            Next

            Return bestIndex
        End Function

        ''' <summary>
        ''' Get indices of best individuals (elitism)
        ''' </summary>
        Private Function GetEliteIndices(ByVal fitness() As Double, ByVal count As Integer) As List(Of Integer)
            ' Create a list of indices sorted by fitness
            Dim indices As New List(Of Integer)
            For i As Integer = 0 To fitness.Length - 1
                indices.Add(i)
            Next

            ' Sort indices by fitness
            indices.Sort(Function(a, b) fitness(a).CompareTo(fitness(b)))

            ' Take the top 'count' indices
            Return indices.Take(count).ToList()
        End Function

        ''' <summary>
        ''' Perform crossover between two parents to create a child
        ''' </summary>
        Private Function Crossover(ByVal parent1 As List(Of EarthPressure.SoilLayer2), ByVal parent2 As List(Of EarthPressure.SoilLayer2), ByVal rnd As Random) As List(Of EarthPressure.SoilLayer2)
            ' parent2 must hold at least parent1.Count soils, because layers are paired by index.
            ' Each parameter is copied whole from one parent or the other and never averaged.
            Dim child As New List(Of EarthPressure.SoilLayer2)()

            ' For each soil in the parent
            For i As Integer = 0 To parent1.Count - 1
                ' Randomly choose between the two parents as the base
                Dim baseSoil As EarthPressure.SoilLayer2
                If rnd.NextDouble() < 0.5 Then
                    baseSoil = parent1(i)
                Else
                    baseSoil = parent2(i)
                End If

                ' Create a copy of the base soil
                Dim newSoil = baseSoil.Clone(False)

                ' If variation is enabled, blend the parameters
                If baseSoil.UseInVariation Then
                    Select Case baseSoil.SoilType
                        Case 1 ' Clay
                            If baseSoil.IsUndrained Then
                                If rnd.NextDouble() < 0.5 Then
                                    newSoil.UndrainedShearStrength = parent1(i).UndrainedShearStrength
                                Else
                                    newSoil.UndrainedShearStrength = parent2(i).UndrainedShearStrength
                                End If

                                If rnd.NextDouble() < 0.5 Then
                                    newSoil.ElasticModulus = parent1(i).ElasticModulus
                                Else
                                    newSoil.ElasticModulus = parent2(i).ElasticModulus
                                End If
                            Else
                                If rnd.NextDouble() < 0.5 Then
                                    newSoil.Cohesion = parent1(i).Cohesion
                                Else
                                    newSoil.Cohesion = parent2(i).Cohesion
                                End If

                                If rnd.NextDouble() < 0.5 Then
                                    newSoil.FrictionAngle = parent1(i).FrictionAngle
                                Else
                                    newSoil.FrictionAngle = parent2(i).FrictionAngle
                                End If

                                If rnd.NextDouble() < 0.5 Then
                                    newSoil.ElasticModulus = parent1(i).ElasticModulus
                                Else
                                    newSoil.ElasticModulus = parent2(i).ElasticModulus
                                End If
                            End If

                            ' Pick either from parent 1 or parent 2 for m
                            If rnd.NextDouble() < 0.5 Then
                                newSoil.ModulusExponent = parent1(i).ModulusExponent
                            Else
                                newSoil.ModulusExponent = parent2(i).ModulusExponent
                            End If

                        Case 5 ' Rock
                            If rnd.NextDouble() < 0.5 Then
                                newSoil.Bond = parent1(i).Bond
                            Else
                                newSoil.Bond = parent2(i).Bond
                            End If

                            If rnd.NextDouble() < 0.5 Then
                                newSoil.ElasticModulus = parent1(i).ElasticModulus
                            Else
                                newSoil.ElasticModulus = parent2(i).ElasticModulus
                            End If

                            ' Also blend c and phi for Hoek parameters
                            If rnd.NextDouble() < 0.5 Then
                                newSoil.Cohesion = parent1(i).Cohesion
                            Else
                                newSoil.Cohesion = parent2(i).Cohesion
                            End If

                            If rnd.NextDouble() < 0.5 Then
                                newSoil.FrictionAngle = parent1(i).FrictionAngle
                            Else
                                newSoil.FrictionAngle = parent2(i).FrictionAngle
                            End If

                        ' Types 0, 2, 3, 4 and any other non-clay, non-rock type all take this
                        ' branch.
                        Case Else ' Sand, Silt, etc.
                            If rnd.NextDouble() < 0.5 Then
                                newSoil.Cohesion = parent1(i).Cohesion
                            Else
                                newSoil.Cohesion = parent2(i).Cohesion
                            End If

                            If rnd.NextDouble() < 0.5 Then
                                newSoil.FrictionAngle = parent1(i).FrictionAngle
                            Else
                                newSoil.FrictionAngle = parent2(i).FrictionAngle
                            End If

                            If rnd.NextDouble() < 0.5 Then
                                newSoil.ElasticModulus = parent1(i).ElasticModulus
                            Else
                                newSoil.ElasticModulus = parent2(i).ElasticModulus
                            End If

                            ' Pick either from parent 1 or parent 2 for m
                            If rnd.NextDouble() < 0.5 Then
                                newSoil.ModulusExponent = parent1(i).ModulusExponent
                            Else
                                newSoil.ModulusExponent = parent2(i).ModulusExponent
                            End If

                    End Select

                    ' If using strain softening, blend those parameters too
                    If newSoil.UseStrainSoftening Then
                        If rnd.NextDouble() < 0.5 Then
                            newSoil.ePeak = parent1(i).ePeak
                        Else
                            newSoil.ePeak = parent2(i).ePeak
                        End If

                        If rnd.NextDouble() < 0.5 Then
                            newSoil.eResidual = parent1(i).eResidual
                        Else
                            newSoil.eResidual = parent2(i).eResidual
                        End If

                        If rnd.NextDouble() < 0.5 Then
                            newSoil.RatioResidualReduce = parent1(i).RatioResidualReduce
                        Else
                            newSoil.RatioResidualReduce = parent2(i).RatioResidualReduce
                        End If
                    End If
                End If

                ' Add the child soil to our new soil list
                child.Add(newSoil)
            Next

            Return child
        End Function

        ''' <summary>
        ''' Enhanced mutation method. Mutates different types of soil based on the adjustment factor (currentRatio)
        ''' which is the ratio of measured to model displacement.
        ''' </summary>
        Private Sub Mutate(ByVal soils As List(Of EarthPressure.SoilLayer2), ByVal MyB As BoringHelpers.Boring, ByVal DS As SummaryTableBuilder.DesignSection, ByVal stageNum As Integer,
                                   ByVal pileBaseElevation As Double, ByVal rnd As Random, ByVal mutationRate As Double,
                                   ByVal adaptiveStep As Double, Optional ByVal currentRatio As Double = -1,
                                   Optional ByVal acceptableRange As Double = 0.01)

            ' Calculate ratio-based adjustment factor
            Dim ratioAdjustmentFactor As Double = 1.0
            Dim scaleUp As Boolean = False
            Dim scaleDown As Boolean = False

            ' Zero or negative ratios, including -1 for failure, leave both scaleUp and scaleDown
            ' False. For example, with acceptableRange 0.01, ratios from 0.99 to 1.01 also leave
            ' both False, so phi then moves symmetrically.
            If currentRatio > 0 Then
                ' If the acceptable range (e.g., 0.01 means within 1% of 1.0)
                If currentRatio > 1.0 + acceptableRange Then
                    ' If ratio is greater than 1, model is underpredicting (too soft)
                    ' So we should scale down soil stiffness parameters
                    scaleDown = True
                    ratioAdjustmentFactor = Math.Max(0.5, 1.0 / currentRatio)
                ElseIf currentRatio < 1.0 - acceptableRange Then
                    ' If ratio is less than 1, model is overpredicting (too stiff)
                    ' So we should scale up soil stiffness parameters
                    scaleUp = True
                    ratioAdjustmentFactor = Math.Min(2.0, currentRatio)
                End If
            End If

            ' Maximum elevation to consider for soil mutation
            Dim maxEL As Double = pileBaseElevation + If(MOD_3D_Project.GeneralInfo().UnitSystem = 1, 10, 3)
            Dim dz As Double = 0.5  ' Fixed step size for depth sampling

            Dim TestedLayers As New Dictionary(Of Integer, Integer)
            ' Elevations are sampled from 0 to maxEL in steps of 0.5. For example, maxEL = 4 gives
            ' 9 samples. If maxEL is below 0 nothing is sampled and no soil is mutated.
            For EL As Double = 0 To maxEL Step dz
                Dim layerIndex As Integer = ModMain.LayerAt_XYZ_Simple(0, 0, EL, MyB, Nothing)
                If layerIndex > 0 Then
                    Dim soilIndex As Integer = MyB.Layers(layerIndex).SoilTypeIndex
                    If soilIndex >= 0 AndAlso soilIndex < soils.Count AndAlso soils(soilIndex).UseInVariation Then
                        ' The dictionary is keyed by soil index, so a soil met at many sampled
                        ' elevations is mutated once per call. For a repeated key, the layer
                        ' sampled last is the one stored.
                        TestedLayers(soilIndex) = layerIndex
                    End If
                End If
            Next

            For Each Lyr In TestedLayers

                Dim soilIndex As Integer = Lyr.Key
                Dim layerIndex As Integer = Lyr.Value
                Dim mySoil As EarthPressure.SoilLayer2 = soils(soilIndex)
                Dim LoadStage As Integer = DS.Stages(stageNum).UndrainedAnalysis

                ' Define parameter limits for different soil types
                Dim su_min As Double = 5.0 'cohesive
                Dim e_min_c As Double = 60.0
                Dim e_min_nc As Double = 60.0
                Dim c_min As Double = 0.0 'noncoh
                Dim phi_min As Double = 6.0
                Dim phi_max As Double = 48.0 'noncoh
                Dim m_min As Double = 0.2
                Dim m_max As Double = 1.0 'noncoh
                Dim RockBond_min As Double = 5.0
                Dim RockQu_min As Double = 1.0

                ' Rock raises the floors for E to 500, c to 100 and phi to 20 before any unit
                ' conversion.
                If mySoil.SoilType = 5 Then
                    e_min_nc = 500.0
                    c_min = 100.0
                    phi_min = 20.0
                End If

                ' Convert the limits to the project units
                If DS.ProjectInfo.UnitSystem > 1 Then
                    Dim UC As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(1, DS.ProjectInfo.UnitSystem)
                    su_min *= UC.CohesionCoefficient
                    e_min_nc *= UC.SectionModulus
                    e_min_c *= UC.SectionModulus
                    RockBond_min *= UC.PressureRatio
                    RockQu_min *= UC.SectionModulus
                End If

                ' Adaptive mutation factor
                Dim adaptiveMutationFactor = Function(rg As Random, maxChange As Double, reduceVariance As Boolean) As Double
                                                 Return GetMutationFactor(rg, maxChange)
                                             End Function

                ' Apply different mutation strategies based on soil type
                Select Case mySoil.SoilType
                    Case 1 ' Clay
                        ' For undrained clay
                        If mySoil.IsUndrainedState(LoadStage) Then
                            If rnd.NextDouble() < mutationRate Then
                                ' For example, Su 40 times a factor in [0.85, 1.15) gives 34 to
                                ' just under 46, and the result never falls below su_min.
                                mySoil.UndrainedShearStrength = Math.Max(su_min, mySoil.UndrainedShearStrength * adaptiveMutationFactor(rnd, 0.15, True))
                            End If
                            If rnd.NextDouble() < mutationRate Then
                                mySoil.ElasticModulus = Math.Max(e_min_c, mySoil.ElasticModulus * adaptiveMutationFactor(rnd, 0.15, True))
                            End If

                            ' For drained clay
                        Else
                            If rnd.NextDouble() < mutationRate Then
                                If mySoil.Cohesion = 0 Then
                                    ' Small chance to add cohesion to previously cohesionless soil
                                    ' Only add cohesion if we need to scale up
                                    If rnd.NextDouble() < 0.1 AndAlso scaleUp Then
                                        mySoil.Cohesion = c_min * 10.0
                                    Else
                                        mySoil.Cohesion = 0 ' Keep at zero
                                    End If
                                Else
                                    mySoil.Cohesion = Math.Max(c_min, mySoil.Cohesion * adaptiveMutationFactor(rnd, 0.2, True))
                                End If
                            End If

                            ' When scaleDown is set, phi drops by up to 3 degrees. When scaleUp is
                            ' set, it rises by up to 3. Otherwise it moves up to 3 either way. The
                            ' result is always clamped to phi_min through phi_max.
                            If rnd.NextDouble() < mutationRate Then
                                ' Mostly adjust based on ratio
                                If scaleDown Then
                                    ' Decrease phi (angle of internal friction)
                                    mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle - (3.0 * rnd.NextDouble())))
                                ElseIf scaleUp Then
                                    ' Increase phi
                                    mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle + (3.0 * rnd.NextDouble())))
                                Else
                                    ' Small random changes in both directions when no adjustment needed
                                    mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle + (rnd.NextDouble() - 0.5) * 6.0))
                                End If
                            End If

                            If rnd.NextDouble() < mutationRate Then
                                mySoil.ElasticModulus = Math.Max(e_min_nc, mySoil.ElasticModulus * adaptiveMutationFactor(rnd, 0.15, True))
                            End If
                        End If

                        If rnd.NextDouble() < mutationRate Then
                            ' m changes by at most 10 percent and is held between 0.2 and 1.0.
                            mySoil.ModulusExponent = Math.Max(m_min, Math.Min(m_max, mySoil.ModulusExponent * GetMutationFactor(rnd, 0.1)))
                        Else
                            ' Keep the current m value
                        End If

                    Case 5 ' Rock
                        ' Joint bond strength
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.Bond = Math.Max(RockBond_min, mySoil.Bond * adaptiveMutationFactor(rnd, 0.15, True))
                        End If

                        ' Modulus
                        If rnd.NextDouble() < mutationRate Then
                            ' For rock, e_min_nc has already been raised to 500 (before unit
                            ' conversion).
                            mySoil.ElasticModulus = Math.Max(e_min_nc, mySoil.ElasticModulus * adaptiveMutationFactor(rnd, 0.15, True))
                        End If

                        ' Hoek cohesion
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.Cohesion = Math.Max(c_min, mySoil.Cohesion * adaptiveMutationFactor(rnd, 0.15, True))
                        End If

                        ' Friction angle
                        If rnd.NextDouble() < mutationRate Then
                            ' Mostly adjust based on ratio
                            If scaleDown Then
                                ' Decrease friction angle
                                mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle - (2.0 * rnd.NextDouble())))
                            ElseIf scaleUp Then
                                ' Increase friction angle
                                mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle + (2.0 * rnd.NextDouble())))
                            Else
                                ' Small random changes when no adjustment needed
                                mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle + (rnd.NextDouble() - 0.5) * 4.0))
                            End If
                        End If

                        ' Modify UCS for rock
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.RockQu = Math.Max(RockQu_min, mySoil.RockQu * adaptiveMutationFactor(rnd, 0.15, True))
                        Else
                            ' Keep the current UCS value
                        End If

                    ' Sand phi is kept between 28 and phi_max rather than from phi_min.
                    Case 0 ' default sand
                        ' Cohesion
                        If rnd.NextDouble() < mutationRate Then
                            If mySoil.Cohesion = 0 Then
                                ' Small chance to add cohesion to previously cohesionless soil
                                ' Only add cohesion if we need to scale up
                                If rnd.NextDouble() < 0.1 AndAlso scaleUp Then
                                    mySoil.Cohesion = c_min * 5.0
                                Else
                                    mySoil.Cohesion = 0 ' Keep at zero
                                End If
                            Else
                                mySoil.Cohesion = Math.Max(c_min, mySoil.Cohesion * adaptiveMutationFactor(rnd, 0.2, True))
                            End If
                        End If

                        ' Phi
                        If rnd.NextDouble() < mutationRate Then
                            ' Mostly adjust based on ratio
                            If scaleDown Then
                                ' Decrease phi (angle of internal friction)
                                mySoil.FrictionAngle = Math.Max(28, Math.Min(phi_max, mySoil.FrictionAngle - (3.0 * rnd.NextDouble())))
                            ElseIf scaleUp Then
                                ' Increase phi
                                mySoil.FrictionAngle = Math.Max(28, Math.Min(phi_max, mySoil.FrictionAngle + (3.0 * rnd.NextDouble())))
                            Else
                                ' Small random changes in both directions when no adjustment needed
                                mySoil.FrictionAngle = Math.Max(28, Math.Min(phi_max, mySoil.FrictionAngle + (rnd.NextDouble() - 0.5) * 6.0))
                            End If
                        End If

                        ' Modulus
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.ElasticModulus = Math.Max(e_min_nc, mySoil.ElasticModulus * adaptiveMutationFactor(rnd, 0.15, True))
                        End If

                        ' m exponent
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.ModulusExponent = Math.Max(m_min, Math.Min(m_max, mySoil.ModulusExponent * GetMutationFactor(rnd, 0.1)))
                        Else
                            ' Keep the current m value
                        End If

                    Case 2 ' Silt
                        ' Cohesion
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.Cohesion = Math.Max(c_min, mySoil.Cohesion * adaptiveMutationFactor(rnd, 0.15, True))
                        End If

                        ' Phi
                        If rnd.NextDouble() < mutationRate Then
                            ' Mostly adjust based on ratio
                            If scaleDown Then
                                ' Decrease phi (angle of internal friction)
                                mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle - (3.0 * rnd.NextDouble())))
                            ElseIf scaleUp Then
                                ' Increase phi
                                mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle + (3.0 * rnd.NextDouble())))
                            Else
                                ' Small random changes in both directions when no adjustment needed
                                mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle + (rnd.NextDouble() - 0.5) * 6.0))
                            End If
                        End If

                        ' Modulus
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.ElasticModulus = Math.Max(e_min_nc, mySoil.ElasticModulus * adaptiveMutationFactor(rnd, 0.15, True))
                        End If

                        ' m exponent
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.ModulusExponent = Math.Max(m_min, Math.Min(m_max, mySoil.ModulusExponent * GetMutationFactor(rnd, 0.1)))
                        Else
                            ' Keep the current m value
                        End If

                    ' Gravel phi is kept between 30 and phi_max.
                    Case 3 'gravel
                        ' Cohesion
                        If rnd.NextDouble() < mutationRate Then
                            If mySoil.Cohesion = 0 Then
                                ' Small chance to add cohesion to previously cohesionless soil
                                ' Only add cohesion if we need to scale up
                                If rnd.NextDouble() < 0.1 AndAlso scaleUp Then
                                    mySoil.Cohesion = c_min * 5.0
                                Else
                                    mySoil.Cohesion = 0 ' Keep at zero
                                End If
                            Else
                                mySoil.Cohesion = Math.Max(c_min, mySoil.Cohesion * adaptiveMutationFactor(rnd, 0.2, True))
                            End If
                        End If

                        ' Phi
                        If rnd.NextDouble() < mutationRate Then
                            ' Mostly adjust based on ratio
                            If scaleDown Then
                                ' Decrease phi (angle of internal friction)
                                mySoil.FrictionAngle = Math.Max(30, Math.Min(phi_max, mySoil.FrictionAngle - (3.0 * rnd.NextDouble())))
                            ElseIf scaleUp Then
                                ' Increase phi
                                mySoil.FrictionAngle = Math.Max(30, Math.Min(phi_max, mySoil.FrictionAngle + (3.0 * rnd.NextDouble())))
                            Else
                                ' Small random changes in both directions when no adjustment needed
                                mySoil.FrictionAngle = Math.Max(30, Math.Min(phi_max, mySoil.FrictionAngle + (rnd.NextDouble() - 0.5) * 6.0))
                            End If
                        End If

                        ' Modulus
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.ElasticModulus = Math.Max(e_min_nc, mySoil.ElasticModulus * adaptiveMutationFactor(rnd, 0.15, True))
                        End If

                        ' m exponent
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.ModulusExponent = Math.Max(m_min, Math.Min(m_max, mySoil.ModulusExponent * GetMutationFactor(rnd, 0.1)))
                        Else
                            ' Keep the current m value
                        End If

                    ' This type floors cohesion at 5.0 and E at 1000.0, and mutates RockQu as well
                    ' as m.
                    Case 4 'Coh Frict
                        ' Cohesion (keep at least 5)
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.Cohesion = Math.Max(5.0, mySoil.Cohesion * adaptiveMutationFactor(rnd, 0.15, True))
                        End If

                        ' Phi
                        If rnd.NextDouble() < mutationRate Then
                            ' Mostly adjust based on ratio
                            If scaleDown Then
                                ' Decrease phi (angle of internal friction)
                                mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle - (3.0 * rnd.NextDouble())))
                            ElseIf scaleUp Then
                                ' Increase phi
                                mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle + (3.0 * rnd.NextDouble())))
                            Else
                                ' Small random changes in both directions when no adjustment needed
                                mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle + (rnd.NextDouble() - 0.5) * 6.0))
                            End If
                        End If

                        ' Modulus
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.ElasticModulus = Math.Max(1000.0, mySoil.ElasticModulus * adaptiveMutationFactor(rnd, 0.15, True))
                        End If

                        ' m exponent
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.ModulusExponent = Math.Max(m_min, Math.Min(m_max, mySoil.ModulusExponent * GetMutationFactor(rnd, 0.1)))
                        End If

                        ' Modify UCS for Coh Frict
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.RockQu = Math.Max(RockQu_min, mySoil.RockQu * adaptiveMutationFactor(rnd, 0.15, True))
                        Else
                            ' Keep the current UCS value
                        End If

                    Case Else
                        ' Generic handling for other soil types
                        ' Cohesion
                        If rnd.NextDouble() < mutationRate Then
                            ' Special handling for cohesion - may need to add cohesion in some cases
                            If mySoil.Cohesion = 0 Then
                                ' Small chance to add cohesion to previously cohesionless soil
                                ' Only add cohesion if we need to scale up
                                If rnd.NextDouble() < 0.1 AndAlso scaleUp Then
                                    mySoil.Cohesion = c_min * 5.0
                                Else
                                    mySoil.Cohesion = 0 ' Keep at zero
                                End If
                            Else
                                mySoil.Cohesion = Math.Max(c_min, mySoil.Cohesion * adaptiveMutationFactor(rnd, 0.2, True))
                            End If
                        End If

                        ' Phi
                        If rnd.NextDouble() < mutationRate Then
                            ' Mostly adjust based on ratio
                            If scaleDown Then
                                ' Decrease phi (angle of internal friction)
                                mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle - (3.0 * rnd.NextDouble())))
                            ElseIf scaleUp Then
                                ' Increase phi
                                mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle + (3.0 * rnd.NextDouble())))
                            Else
                                ' Small random changes in both directions when no adjustment needed
                                mySoil.FrictionAngle = Math.Max(phi_min, Math.Min(phi_max, mySoil.FrictionAngle + (rnd.NextDouble() - 0.5) * 6.0))
                            End If
                        End If

                        ' Modulus
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.ElasticModulus = Math.Max(e_min_nc, mySoil.ElasticModulus * adaptiveMutationFactor(rnd, 0.15, True))
                        End If

                        ' m exponent
                        If rnd.NextDouble() < mutationRate Then
                            mySoil.ModulusExponent = Math.Max(m_min, Math.Min(m_max, mySoil.ModulusExponent * GetMutationFactor(rnd, 0.1)))
                        End If
                End Select

                ' Additional mutation for strain-softening parameters if they're used
                ' These parameters don't depend on the increase/decrease decision
                If mySoil.UseStrainSoftening Then
                    ' ePeak - peak strain
                    If rnd.NextDouble() < mutationRate Then
                        ' Peak strain is floored at 0.5.
                        mySoil.ePeak = Math.Max(0.5, mySoil.ePeak * GetMutationFactor(rnd, 0.1))
                    End If

                    ' eResidual - residual strain
                    If rnd.NextDouble() < mutationRate Then
                        ' eResidual is floored at ePeak + 1.0 using the ePeak value already
                        ' mutated just above. Moving this step before the ePeak mutation would let
                        ' the residual strain fall within 1.0 of the new peak.
                        mySoil.eResidual = Math.Max(mySoil.ePeak + 1.0, mySoil.eResidual * GetMutationFactor(rnd, 0.1))
                    End If

                    ' RatioResidualReduce - ratio for residual strength
                    If rnd.NextDouble() < mutationRate Then
                        ' The residual strength ratio is held between 0.1 and 0.9.
                        mySoil.RatioResidualReduce = Math.Max(0.1, Math.Min(0.9, mySoil.RatioResidualReduce * GetMutationFactor(rnd, 0.1)))
                    End If
                End If

            Next
        End Sub

        ''' <summary>
        ''' Standard maximum change method (2*(Random.NextDouble() - 0.5)*MaxChange+1)
        ''' </summary>
        Private Function GetMutationFactor(ByVal rnd As Random, ByVal maxChange As Double) As Double
            ' The factor is uniform in [1 - maxChange, 1 + maxChange). For example, maxChange 0.15
            ' gives 0.85 to just under 1.15. Mutation multiplies by it, so a parameter that is
            ' exactly 0 never moves away from 0 through this factor.
            Return 1.0 + (2.0 * rnd.NextDouble() - 1.0) * maxChange
        End Function
        ''' <summary>
        ''' Gaussian random number generator
        ''' </summary>
        Private Function RandomGaussian(ByVal rnd As Random, ByVal mean As Double, ByVal stdDev As Double) As Double
            ' Box-Muller transform to generate Gaussian random numbers
            Dim u As Double = 1.0 - rnd.NextDouble()
            ' 1 - NextDouble lies in (0, 1], so Math.Log never receives 0.
            Dim v As Double = 1.0 - rnd.NextDouble()
            ' Only the sine branch of the transform is used, giving one normal value per two
            ' uniform draws.
            Dim stdNormal = Math.Sqrt(-2.0 * Math.Log(u)) * Math.Sin(2.0 * Math.PI * v)

            ' Return mean + standard deviation * standard normal value
            Return mean + stdDev * stdNormal
        End Function

#End Region

#Region "Ratio Estimation and Initialization"

        ''' <summary>
        ''' Find the load at a specific displacement using the target response
        ''' </summary>
        Private Shared Function FindLoadAtDisplacement(y() As Double, P() As Double, targetY As Double) As Double
            ' The load is found by linear interpolation around the nearest point, and is
            ' extrapolated when targetY lies outside the y range.
            Dim nearestIndex As Integer = FindNearestIndex(y, targetY)
            Return InterpolateValue(y, P, targetY, nearestIndex)
        End Function


        ''' <summary>
        ''' Return the ratio of measured to calculated (or estimated based on settlement results)
        ''' </summary>
        Private Shared Function ReturnInitialRatio(ByRef PY As PYresponse, PYsettlement As PYresponse) As Double
            Dim calculatedratio As Double = -1
            Dim measuredF As Double
            Dim calculatedF As Double
            Dim CapacityDisp As Double
            ' The measured curve is read at the upper bound of P, so its y array must be at least
            ' as long as P. An empty P gives an upper bound of -1 and throws. The calculated side
            ' uses the largest y and largest P rather than the last points.
            Dim uppboundF = PYsettlement.P.GetUpperBound(0)
            Dim measuredFinal = PYsettlement.P(uppboundF)
            Dim measuredDispatFinal = PYsettlement.y(uppboundF)
            Dim calculatedDispatFinal = GeometryHelpers.Array_FindMax(PY.y)
            Dim calculatedMaxForce = GeometryHelpers.Array_FindMax(PY.P)

            ' Use the curve with the lower final displacement as the reference
            If calculatedDispatFinal <= measuredDispatFinal Then
                ' Calculated curve ends at a lower displacement
                ' Find the load on both curves at the calculated final displacement
                CapacityDisp = measuredDispatFinal

                ' Find the nearest index in the measured data for the target displacement
                Dim measuredIndex = FindNearestIndex(PYsettlement.y, calculatedDispatFinal)

                ' Interpolate to find the load at the target displacement
                measuredF = InterpolateValue(PYsettlement.y, PYsettlement.P, calculatedDispatFinal, measuredIndex)

                calculatedF = FindLoadAtDisplacement(PY.y, PY.P, calculatedDispatFinal)
            Else
                ' Measured curve ends at a lower displacement
                ' Find the load on both curves at the measured final displacement
                CapacityDisp = calculatedDispatFinal

                ' Find the nearest index in the calculated data for the target displacement
                Dim calculatedIndex = FindNearestIndex(PY.y, measuredDispatFinal)

                ' Interpolate to find the load at the target displacement
                calculatedF = InterpolateValue(PY.y, PY.P, measuredDispatFinal, calculatedIndex)
                measuredF = FindLoadAtDisplacement(PYsettlement.y, PYsettlement.P, measuredDispatFinal)
            End If

            ' Calculate ratio (measured/calculated)
            If calculatedF > 0 Then
                ' The ratio is measured / calculated, which is the inverse of the model / target
                ' ratio that CalculateSettlementFitnessRatio stores. For example, a measured load
                ' of 120 and a calculated load of 100 give 1.2.
                calculatedratio = measuredF / calculatedF
            Else
                calculatedratio = -1 ' Fallback value if calculated capacity is invalid
            End If

            ' Output some debug information
            Console.WriteLine("Initial capacity ratio (measured/calculated): " & calculatedratio.ToString("0.000"))
            Return calculatedratio
        End Function

        ''' <summary>
        ''' Get the initial capacity ratio between the measured PYsettlement and the calculated value from DS
        ''' </summary>
        Public Shared Function ReturnInitialRatio(ByRef DS As SummaryTableBuilder.DesignSection, ByRef PYsettlement As PYresponse, ByRef StageNum As Integer) As Double
            ' The ratio uses Supports(0) only. An uncalculated section returns -1, which callers
            ' treat as having no ratio.
            If Not DS.IsCalculated Then Return -1
            Return ReturnInitialRatio(DS.Anchors3(0).MyRes.PYresponse(StageNum), PYsettlement)
        End Function

        ''' <summary>
        ''' Find the index of the point in array that is closest to target value
        ''' </summary>
        Private Shared Function FindNearestIndex(arr() As Double, target As Double) As Integer
            Dim minDiff As Double = Double.MaxValue
            Dim nearestIdx As Integer = 0

            For i As Integer = 0 To arr.Length - 1
                Dim diff As Double = Math.Abs(arr(i) - target)
                ' The comparison is strict, so among equally near points the first wins. An empty
                ' array returns 0.
                If diff < minDiff Then
                    minDiff = diff
                    nearestIdx = i
                End If
            Next

            Return nearestIdx
        End Function

        ''' <summary>
        ''' Do a basic interpolation between known x,y points
        ''' </summary>
        Private Shared Function InterpolateValue(xArr() As Double, yArr() As Double, x As Double, nearestIndex As Integer) As Double
            ' Handle edge cases
            Dim idx1, idx2 As Integer

            ' The x array must be ascending and hold at least two points. With one point, idx2 = 1
            ' is out of range and throws. Beyond either end the nearest end segment is extended
            ' linearly. For example, x = {0, 10, 20}, y = {0, 50, 80} and x = 25 give 80 + 3 * 5 =
            ' 95.
            If nearestIndex = 0 Then
                ' If nearest is the first point
                idx1 = 0
                idx2 = 1
            ElseIf nearestIndex = xArr.Length - 1 Then
                ' If nearest is the last point
                idx1 = xArr.Length - 2
                idx2 = xArr.Length - 1
            Else
                ' Determine if x is between nearestIndex-1 and nearestIndex, or between nearestIndex and nearestIndex+1
                If x < xArr(nearestIndex) Then
                    ' An interior nearest point picks the segment on the side where x lies. For
                    ' example, x = {0, 10, 20}, y = {0, 50, 80} and x = 12 use points 1 and 2: 50
                    ' + 3 * 2 = 56.
                    idx1 = nearestIndex - 1
                    idx2 = nearestIndex
                Else
                    idx1 = nearestIndex
                    idx2 = nearestIndex + 1
                End If
            End If

            ' Avoid division by zero
            If xArr(idx2) - xArr(idx1) = 0 Then
                Return yArr(idx1)
            End If

            ' Linear interpolation
            Dim slope As Double = (yArr(idx2) - yArr(idx1)) / (xArr(idx2) - xArr(idx1))
            Return yArr(idx1) + slope * (x - xArr(idx1))
        End Function


#End Region

    End Class


End Module
