Partial Module SettlementFitting
    Partial Public Class SettlementFitness

#Region "CPT Optimization"

        ''' <summary>
        ''' CPT Parameters optimization
        ''' </summary>
        Private Function OptimizeCPTPercentage(ByRef PopulationMember As CptCandidate, StressBar As Double,
                                               FilterCoefficient As Double, tmax As Integer,
                                               ByRef project As CountryLookup.ProjectModel, ByVal SupportSystemModel As MOD_HelicalPileResults.PYresponse, ByVal helicalPile As MOD_Helical.Helical_Pile,
                                               ByRef SupportStructure As SummaryTableBuilder.DesignSection,
                                               ByVal analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                               ByVal pileResults As MOD_HelicalPileResults.HelicalPileResults,
                                               ByVal BoringIndex As Integer, ByRef analyzer As PileAnalysisModule4.PileAnalyzer, ByVal plist As List(Of EarthPressure.SoilLayer2), ByRef ProgressStep As Integer,
                                               ByRef Terminate As Boolean) As OptimizationResult2

            ' Runs a one-dimensional search over CPT_fs_PercentToUpper and keeps the candidate
            ' whose prediction lands closest to StressBar. In the result, LowerBound holds the
            ' best percent and UpperBound the untouched steering factor. Offset holds the starting
            ' prediction, Step the best prediction, Scale that candidate's fitness and Weight the
            ' improvement. Scale stays unset if no candidate beats the start.
            Dim result As New OptimizationResult2() '' results returned

            result.LowerBound = PopulationMember.CPT_fs_PercentToUpper '' initial pc
            result.UpperBound = PopulationMember.Values(BoringIndex)   ' initial steering factor
            ' ProgressStep is ByRef and counts evaluations across every optimiser call that shares
            ' it. tmax therefore caps the total number of evaluations, not the number per call.
            result.Iterations = ProgressStep

            ' The baseline run's return value is discarded, and it is not counted in ProgressStep.
            ' Only PredictionValue is used, overwritten through ByRef with
            ' CalculateSettlementFitness's load ratio, or with the failure value on exception.
            Dim PredictionValue As Double = BinaryResources.GetDouble(3)
            EvaluateCPTFitness(project, PopulationMember, SupportSystemModel, helicalPile, SupportStructure, analysisSettings, pileResults, BoringIndex, analyzer, plist, PredictionValue, Terminate)
            ' Step starts at the baseline prediction, so a swept value must strictly beat the
            ' current setting before it is recorded.
            result.Offset = PredictionValue
            result.Step = PredictionValue
            Console.WriteLine("CPT Fs Percent " & PopulationMember.CPT_fs_PercentToUpper.ToString("f0") & vbTab & "Predicted " & PredictionValue.ToString("f2") & " Stress Bar ")

            ' Positive for higher, negative for lower
            Dim isHigher As Boolean = PredictionValue > StressBar
            ' Above the bar the sweep moves the percentage up, and at or below it the sweep moves
            ' down. A prediction exactly equal to StressBar counts as lower.
            Dim sideDirection = If(isHigher, "higher", "lower")
            Console.WriteLine("Initial fitness: " & If(isHigher, "above", "below") & " stress bar, searching " & sideDirection & " values")

            ' Define range boundaries for PredictiveModel percentage
            ' For higher values: start just above current value, up to the upper cap
            ' For lower values: start just below current value, down to the floor
            Dim startPercentValue As Double, endPercentValue As Double
            ' The upward sweep uses percentStep, but the downward sweep uses its own Step
            ' constant. A VB For loop whose start exceeds its end runs only with a negative step,
            ' so that constant's sign decides whether the downward rangeList gets any values.
            Dim percentStep As Double = BinaryResources.GetDouble(85) ' Step size for percentage values

            If isHigher Then ' Predicted value is higher than stress bar
                ' The start is one step away from the current percent, clamped by a limit
                ' constant. Upward, it is at least the lower limit. Downward, it is at most the
                ' upper limit.
                startPercentValue = Math.Max(BinaryResources.GetDouble(98), PopulationMember.CPT_fs_PercentToUpper + percentStep)  ' At least the lower limit, or just above current
                endPercentValue = BinaryResources.GetDouble(198)  ' Upper cap
            Else ' Predicted value is lower than stress bar
                startPercentValue = Math.Min(BinaryResources.GetDouble(359), PopulationMember.CPT_fs_PercentToUpper - percentStep)  ' At most the upper limit, or just below current
                endPercentValue = BinaryResources.GetDouble(85)  ' Floor
            End If

            ' Create range list
            Dim rangeList As New List(Of Double)
            If isHigher Then
                ' Floating-point For loops add the step repeatedly, so the end value is included
                ' only if accumulation reaches it within the loop's comparison.
                For pct = startPercentValue To endPercentValue Step percentStep
                    rangeList.Add(pct)
                Next
            Else
                For pct = startPercentValue To endPercentValue Step BinaryResources.GetDouble(1653)
                    rangeList.Add(pct)
                Next
            End If

            ' Evaluate each value in range
            For Each testValue In rangeList
                ' The budget is checked before each evaluation, so the sweep stops as soon as the
                ' shared counter reaches tmax.
                If ProgressStep >= tmax Then
                    Exit For
                End If

                ' Create and evaluate test CPT member with cloned parameters
                Dim testMember As CptCandidate = PopulationMember.Clone()
                testMember.CPT_fs_PercentToUpper = testValue
                Dim PredictionVal As Double = BinaryResources.GetDouble(3)
                Dim fitness As Double = EvaluateCPTFitness(project, testMember, SupportSystemModel, helicalPile, SupportStructure, analysisSettings, pileResults, BoringIndex, analyzer, plist, PredictionVal, Terminate)
                ProgressStep += 1

                Console.WriteLine("CPT Fs Percent " & testValue.ToString("f0") & vbTab & "Predicted " & PredictionVal.ToString("f2") &
                                  " Difference " & Math.Abs(PredictionVal - StressBar).ToString("f2"))

                ' Track best result
                If PredictionVal > BinaryResources.GetDouble(8) Then
                    ' Predictions not above the floor constant are skipped, which includes the
                    ' failure value from EvaluateCPTFitness's Catch. A candidate replaces the best
                    ' only when it is strictly closer to StressBar. The sweep ends once the
                    ' distance is within FilterCoefficient.
                    If Math.Abs(PredictionVal - StressBar) < Math.Abs(result.Step - StressBar) Then
                        result.LowerBound = testValue
                        result.Step = PredictionVal
                        result.Scale = fitness
                        Console.WriteLine("Optimization reached, breaking loop")
                        If Math.Abs(PredictionVal - StressBar) <= FilterCoefficient Then
                            Console.WriteLine("Convergence achieved, breaking loop")
                            Exit For
                        End If
                    End If
                End If

                ' Early termination check
                If Math.Abs(PredictionVal - StressBar) > Math.Abs(result.Step - StressBar) * BinaryResources.GetDouble(83) Then
                    ' This runs after the best-update step, so a candidate that was just accepted
                    ' is compared with itself and never triggers it. The sweep stops once a result
                    ' drifts past the best distance scaled by a factor constant, on the assumption
                    ' that further steps in the same direction only get worse.
                    Console.WriteLine("Result is worse than current best, breaking loop")
                    Exit For
                End If

            Next

            ' Store final results
            If ProgressStep < tmax - 5 And Math.Abs(result.Step - StressBar) > FilterCoefficient Then
                ' Refinement runs only when more than five evaluations remain in the budget and
                ' the sweep has not converged. `And` evaluates both sides, which is harmless here.
                ' Refinement starts from result.LowerBound, the best percent found so far.
                Console.WriteLine("Starting Newton-Raphson refinement")
                result = RefineWithNewtonRaphson(result, PopulationMember, StressBar, FilterCoefficient, project, SupportSystemModel, helicalPile, SupportStructure, analysisSettings, pileResults, BoringIndex, analyzer, plist, ProgressStep, tmax, Terminate)
            End If

            result.Iterations = ProgressStep
            ' Weight is the starting distance minus the best distance, so a positive value means
            ' improvement. For example, with StressBar 1.00, a start of 1.30 and a best of 1.05,
            ' Weight = 0.30 − 0.05 = 0.25. Weight is 0 when nothing beat the start.
            result.Weight = Math.Abs(PredictionValue - StressBar) - Math.Abs(result.Step - StressBar)

            Console.WriteLine("CPT Predicted " & result.LowerBound.ToString("f0") & vbTab & "Predicted " & result.Step.ToString("f2"))

            Return result

        End Function


        ''' <summary>
        ''' Uses the same sweep-and-keep-best scheme as OptimizeCPTPercentage, but over the steering
        ''' factor in Values. The best value goes to UpperBound, LowerBound keeps the starting
        ''' percent, and no Newton-Raphson refinement follows.
        ''' </summary>
        Private Function OptimizePHISide(ByRef PopulationMember As CptCandidate, StressBar As Double,
                                         FilterCoefficient As Double, tmax As Integer,
                                         ByRef project As CountryLookup.ProjectModel, ByVal SupportSystemModel As MOD_HelicalPileResults.PYresponse, ByVal helicalPile As MOD_Helical.Helical_Pile,
                                         ByRef SupportStructure As SummaryTableBuilder.DesignSection,
                                         ByVal analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                         ByVal pileResults As MOD_HelicalPileResults.HelicalPileResults,
                                         ByVal BoringIndex As Integer, ByRef analyzer As PileAnalysisModule4.PileAnalyzer, ByVal plist As List(Of EarthPressure.SoilLayer2), ByRef ProgressStep As Integer,
                                         ByRef Terminate As Boolean) As OptimizationResult2

            Dim result As New OptimizationResult2() '' results returned

            result.LowerBound = PopulationMember.CPT_fs_PercentToUpper '' initial pc
            result.UpperBound = PopulationMember.Values(BoringIndex)   ' initial steering factor
            result.Iterations = ProgressStep

            Dim PredictionValue As Double = BinaryResources.GetDouble(3)
            EvaluateCPTFitness(project, PopulationMember, SupportSystemModel, helicalPile, SupportStructure, analysisSettings, pileResults, BoringIndex, analyzer, plist, PredictionValue, Terminate)
            result.Offset = PredictionValue
            result.Step = PredictionValue
            Console.WriteLine("CPT ψ   " & PopulationMember.Values(BoringIndex).ToString("f2") & vbTab & "Predicted " & PredictionValue.ToString("f2") & " Stress Bar ")

            ' Positive for higher, negative for lower
            Dim isHigher As Boolean = PredictionValue > StressBar
            Dim sideDirection = If(isHigher, "higher", "lower")
            Console.WriteLine("Initial fitness: " & If(isHigher, "above", "below") & " stress bar, searching " & sideDirection & " values")

            ' Define range boundaries for the steering factor
            ' For higher values: start just above current value, up to the upper cap
            ' For lower values: start just below current value, down to the floor
            Dim startPercentValue As Double, endPercentValue As Double
            Dim percentStep As Double = BinaryResources.GetDouble(16) ' Step size for factor values

            If isHigher Then ' Predicted value is higher than stress bar
                startPercentValue = Math.Max(BinaryResources.GetDouble(102), PopulationMember.Values(BoringIndex) + percentStep)  ' At least the lower limit, or just above current
                endPercentValue = BinaryResources.GetDouble(11)  ' Upper cap
            Else ' Predicted value is lower than stress bar
                startPercentValue = Math.Min(BinaryResources.GetDouble(247), PopulationMember.Values(BoringIndex) - percentStep)  ' At most the upper limit, or just below current
                endPercentValue = BinaryResources.GetDouble(5)  ' Floor
            End If

            ' Create range list
            Dim rangeList As New List(Of Double)
            If isHigher Then
                For pct = startPercentValue To endPercentValue Step percentStep
                    rangeList.Add(pct)
                Next
            Else
                For pct = startPercentValue To endPercentValue Step BinaryResources.GetDouble(1686)
                    rangeList.Add(pct)
                Next
            End If

            ' Evaluate each value in range
            For Each testValue In rangeList
                If ProgressStep >= tmax Then
                    Exit For
                End If

                ' Create and evaluate test CPT member with cloned parameters
                Dim testMember As CptCandidate = PopulationMember.Clone()
                ' Every entry of Values is set, not only BoringIndex. EvaluateCPTFitness passes
                ' all of Values as idn to CalculateSupportCapacities, so all stages move together.
                For i = 0 To testMember.Values.Length - 1
                    testMember.Values(i) = testValue
                Next
                Dim PredictionVal As Double = BinaryResources.GetDouble(3)
                Dim fitness As Double = EvaluateCPTFitness(project, testMember, SupportSystemModel, helicalPile, SupportStructure, analysisSettings, pileResults, BoringIndex, analyzer, plist, PredictionVal, Terminate)
                ProgressStep += 1

                Console.WriteLine("CPT ψ   " & testValue.ToString("f2") & vbTab & "Predicted " & PredictionVal.ToString("f2") & vbTab & "Difference " & Math.Abs(PredictionVal - StressBar).ToString("f2"))

                ' Track best result
                If PredictionVal > BinaryResources.GetDouble(8) Then
                    If Math.Abs(PredictionVal - StressBar) < Math.Abs(result.Step - StressBar) Then
                        result.UpperBound = testValue
                        result.Step = PredictionVal
                        result.Scale = fitness
                        Console.WriteLine("optimization reached, breaking loop")
                        If Math.Abs(PredictionVal - StressBar) <= FilterCoefficient Then
                            Console.WriteLine("Convergence achieved, breaking loop")
                            Exit For
                        End If
                    End If
                End If

                ' Early termination check
                If Math.Abs(PredictionVal - StressBar) > Math.Abs(result.Step - StressBar) * BinaryResources.GetDouble(83) Then
                    Console.WriteLine("Result is worse than current best, breaking loop")
                    Exit For
                End If
            Next

            ' Store final results
            result.Iterations = ProgressStep
            ' Weight is measured from Offset, the baseline prediction, in the same way as in the
            ' percentage search.
            result.Weight = Math.Abs(result.Offset - StressBar) - Math.Abs(result.Step - StressBar)

            Console.WriteLine("CPT ψ " & result.UpperBound.ToString("f2") & vbTab & "Predicted " & result.Step.ToString("f2"))
            Return result

        End Function

        ''' <summary>
        ''' Refine optimization with the Newton-Raphson method for significantly more accuracy
        ''' </summary>
        Private Function RefineWithNewtonRaphson(result As OptimizationResult2, ByRef PopulationMember As CptCandidate, targetValue As Double,
                                                 FilterCoefficient As Double, ByRef project As CountryLookup.ProjectModel,
                                                 SupportSystemModel As MOD_HelicalPileResults.PYresponse, myXML As MOD_Helical.Helical_Pile,
                                                 ByRef SupportStructure As SummaryTableBuilder.DesignSection,
                                                 stressBarTable3 As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                                 PredictiveModel As MOD_HelicalPileResults.HelicalPileResults, BoringIndex As Integer,
                                                 ByRef analyzer As PileAnalysisModule4.PileAnalyzer, plist As List(Of EarthPressure.SoilLayer2),
                                                 ByRef ProgressStep As Integer, tmax As Integer, ByRef Terminate As Boolean) As OptimizationResult2

            Dim refinedResult As OptimizationResult2 = result
            ' Iteration starts at the best percent from the sweep. delta is the half-width of the
            ' centred difference used for the slope.
            Dim current_x As Double = result.LowerBound
            Dim delta As Double = BinaryResources.GetDouble(60)

            Console.WriteLine("Newton-Raphson Refinement starting. Initial CPT Fs: " & current_x.ToString("f2") & "%")


            ' Iterative refinement (3 iterations)
            For iter = 1 To 3
                ' The budget check leaves room for the two slope samples. The trial evaluation
                ' that follows can still push ProgressStep to tmax + 1 at most.
                If ProgressStep >= tmax - 2 Then
                    Exit For
                End If

                ' Calculate derivative by evaluating at two points
                ' Using centered difference for better stability
                Dim x1 As CptCandidate = PopulationMember.Clone()
                Dim x2 As CptCandidate = PopulationMember.Clone()

                ' The sample points are clamped to the same bounds used for next_x below. Near a
                ' bound the actual spacing shrinks below 2·delta, and because dx is taken from the
                ' clamped values, the slope stays consistent.
                x1.CPT_fs_PercentToUpper = Math.Max(BinaryResources.GetDouble(60), current_x - delta)  ' Ensure we stay above the lower bound
                x2.CPT_fs_PercentToUpper = Math.Min(BinaryResources.GetDouble(201), current_x + delta)  ' Ensure we stay below the upper bound

                Dim PredictionVal1 As Double = BinaryResources.GetDouble(3)
                Dim PredictionVal2 As Double = BinaryResources.GetDouble(3)
                EvaluateCPTFitness(project, x1, SupportSystemModel, myXML, SupportStructure, stressBarTable3, PredictiveModel, BoringIndex, analyzer, plist, PredictionVal1, Terminate)
                EvaluateCPTFitness(project, x2, SupportSystemModel, myXML, SupportStructure, stressBarTable3, PredictiveModel, BoringIndex, analyzer, plist, PredictionVal2, Terminate)
                ProgressStep += 2

                ' If either sample fails, refinement ends. refinedResult then keeps whatever best
                ' it already holds.
                If PredictionVal1 <= BinaryResources.GetDouble(8) Or PredictionVal2 <= BinaryResources.GetDouble(8) Then
                    Console.WriteLine("Sampled state causes calculation error, remedy state required for convergence.  Reverting to original solution.")
                    Exit For
                End If

                ' Calculate derivative
                Dim dx As Double = x2.CPT_fs_PercentToUpper - x1.CPT_fs_PercentToUpper
                ' df is the change in predicted ratio per percentage point. fCurrent uses Step,
                ' which belongs to current_x because both change only together on an accepted
                ' step. For example, Step 1.20, target 1.00 and df 0.02 give a raw correction of
                ' −0.20 / 0.02 = −10 points before clamping.
                Dim df As Double = (PredictionVal2 - PredictionVal1) / dx

                ' Calculate next iteration using Newton's method: x_new = x_current - f(x)/f'(x)
                ' Where f(x) = difference between current and target stress bar value
                Dim fCurrent As Double = refinedResult.Step - targetValue

                ' Define guard against numerical instability (avoid division by very small numbers)
                If Math.Abs(df) < BinaryResources.GetDouble(240) Then
                    Console.WriteLine("Derivative too small, numerical instability risk. Stopping refinement.")
                    Exit For
                End If

                ' Newton-Raphson formula
                Dim correction As Double = -fCurrent / df

                ' Apply damping to avoid overshooting (especially important for steep regions)
                correction = Math.Max(BinaryResources.GetDouble(1687), Math.Min(BinaryResources.GetDouble(97), correction))  ' Limit step size

                ' Calculate next X value
                Dim next_x As Double = Math.Max(BinaryResources.GetDouble(60), Math.Min(BinaryResources.GetDouble(201), current_x + correction))

                ' By this point the correction has been clamped to a fixed band, and next_x to the
                ' same bounds as the sample points.
                Console.WriteLine("Newton-Raphson refinement iteration " & iter & ":" & vbTab & "derivative=" &
                                  df.ToString("f2") & vbTab & "correction=" & correction.ToString("f2") &
                                  vbTab & "next_x=" & next_x.ToString("f2") & "%")

                ' Create new member with updated value
                Dim xNext As CptCandidate = PopulationMember.Clone()
                xNext.CPT_fs_PercentToUpper = next_x

                ' Evaluate at the new point
                Dim fitness As Double

                Dim PredictionVal As Double = BinaryResources.GetDouble(3)
                fitness = EvaluateCPTFitness(project, xNext, SupportSystemModel, myXML, SupportStructure,
                                             stressBarTable3, PredictiveModel, BoringIndex,
                                             analyzer, plist, PredictionVal, Terminate)
                ' Each iteration uses three evaluations: two slope samples and one trial.
                ProgressStep += 1

                ' Check if this is better than the current best
                If PredictionVal > BinaryResources.GetDouble(8) AndAlso Math.Abs(PredictionVal - targetValue) < Math.Abs(refinedResult.Step - targetValue) Then
                    ' A trial is accepted only if it is valid and strictly closer to the target.
                    ' Only then do current_x and the best fields move. There is no line search or
                    ' retry after a worse step.
                    refinedResult.LowerBound = next_x
                    refinedResult.Step = PredictionVal
                    refinedResult.Scale = fitness
                    current_x = next_x
                    Console.WriteLine("Newton-Raphson refinement improved result: CPT Fs=" & PredictionVal.ToString("f2") & " Difference=" & Math.Abs(PredictionVal - targetValue).ToString("f2"))

                    ' Check convergence
                    If Math.Abs(PredictionVal - targetValue) <= FilterCoefficient Then
                        Console.WriteLine("Newton-Raphson refinement converged, breaking loop")
                        Exit For
                    Else
                        Continue For
                    End If
                Else
                    ' This branch is reached when the Newton step failed or did not improve the
                    ' result. The loop ends with the previous best kept.
                    Console.WriteLine("optimization reached, breaking loop")
                    Exit For
                End If
            Next

            Return refinedResult
        End Function

        ''' <summary>
        ''' Writes the candidate's percent and its Values entry at StageIndex into that stage of the
        ''' structure, then returns a new list filled from CptPredictiveModel by CopyArray. Values
        ''' must have an entry at StageIndex.
        ''' </summary>
        Private Function ApplyCPTParameters(PopulationMember As CptCandidate,
                                            CptPredictiveModel As List(Of EarthPressure.SoilLayer2),
                                            [structure] As SummaryTableBuilder.DesignSection,
                                            StageIndex As Integer) As List(Of EarthPressure.SoilLayer2)
            Dim newlist As New List(Of EarthPressure.SoilLayer2)
            ' Apply CPT settings to the model structure
            [structure].Stages(StageIndex).GeneralInfo.CPT_fs_PercentToUpper = PopulationMember.CPT_fs_PercentToUpper
            [structure].Stages(StageIndex).GeneralInfo.PHI_SIDE_LOADTESTFIT = PopulationMember.Values(StageIndex)

            ' Copy the soil layers for the settlement calculation
            EarthPressure.SoilLayer2.CopyArray(CptPredictiveModel, newlist, True, True)

            Return newlist

        End Function

        ''' <summary>
        ''' Runs the full analysis for one candidate and scores it. The candidate is written into
        ''' stage BoringIndex. Per-stage settings are built with torque and depth analysis off,
        ''' capacities and settlement are recomputed on copied soil layers, and
        ''' PYresponse(BoringIndex) is compared against _SupportSystemModel by
        ''' CalculateSettlementFitness. PredictionValue receives that function's load ratio, and the
        ''' return value is its fitness.
        ''' </summary>
        Private Function EvaluateCPTFitness(ByRef project As CountryLookup.ProjectModel, PopulationMember As CptCandidate, _SupportSystemModel As MOD_HelicalPileResults.PYresponse, XMLResults As MOD_Helical.Helical_Pile, ByRef designSection As SummaryTableBuilder.DesignSection, stressBarTable1 As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, _PredictiveModel As MOD_HelicalPileResults.HelicalPileResults, BoringIndex As Integer, ByRef resul As PileAnalysisModule4.PileAnalyzer, plist As List(Of EarthPressure.SoilLayer2), ByRef PredictionValue As Double, ByVal Terminate As Boolean) As Double
            Try
                designSection.Stages(BoringIndex).GeneralInfo.CPT_fs_PercentToUpper = PopulationMember.CPT_fs_PercentToUpper
                designSection.Stages(BoringIndex).GeneralInfo.PHI_SIDE_LOADTESTFIT = PopulationMember.Values(BoringIndex)
                Dim idn As New List(Of Double)
                ' idn needs one entry per stage, so Values must be at least as long as
                ' Stages.Count. The same list is passed twice to CalculateSupportCapacities.
                For i = 0 To designSection.Stages.Count - 1
                    idn.Add(PopulationMember.Values(i))
                Next

                Dim NewModel = New List(Of EarthPressure.SoilLayer2)
                ' The analysis runs on a copy, so plist starts identical for every candidate
                ' evaluation.
                EarthPressure.SoilLayer2.CopyArray(plist, NewModel, True, True)

                Dim NumberOfNodes = designSection.GetNumberOfStages

                Dim __StressBarTable As New List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
                ' The loop bound is inclusive and produces NumberOfNodes + 1 entries. Stages must
                ' therefore reach index NumberOfNodes.
                For _nodeID = 0 To NumberOfNodes
                    Dim _StressBarTable As New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(designSection.ProjectInfo)
                    designSection.Stages(_nodeID).GeneralInfo.CopyTo(_StressBarTable)
                    _StressBarTable.PerformTorqueAnalysis = False
                    _StressBarTable.TorqueFactorProfile = 0
                    _StressBarTable.PerformDepthAnalysis = False
                    __StressBarTable.Add(_StressBarTable)
                Next
                ' stressBarTable1 is copied over the BoringIndex entry after the loop. For every
                ' field CopyTo sets, its values replace those copied from that stage's
                ' GeneralInfo.
                stressBarTable1.CopyTo(__StressBarTable(BoringIndex))

                Dim __DataSeries1 As New BoringHelpers.Boring(False, False)
                ' The boring is selected by designSection.BoringIndex, not by the BoringIndex
                ' parameter, which here indexes stages and results.
                project.Borings(designSection.BoringIndex).CopyTo(__DataSeries1, False, False)

                ' Initialisation, capacities and settlement analysis all run on the same analyzer,
                ' with the same copied soil list and settings list, in this order.
                resul.InitializeResultsetc(XMLResults, _PredictiveModel, designSection)

                resul.CalculateSupportCapacities(designSection, XMLResults, NewModel, _PredictiveModel.MyXML, _PredictiveModel, __DataSeries1, NumberOfNodes, __StressBarTable, False, idn, idn, project, True, True)
                resul.PerformSettlementAnalysis(NewModel, XMLResults, designSection, __StressBarTable, _PredictiveModel, True, project)

                Dim PultGEO = _PredictiveModel.PultGEO(BoringIndex)

                ' CmaxValue becomes CalculateSettlementFitness's loadingRate, the settlement added
                ' to the plateau start to define failure. When UnitSystem is above 1, it is scaled
                ' by ProjectInfo.z.
                Dim CmaxValue As Double = BinaryResources.GetDouble(286)
                If designSection.ProjectInfo.UnitSystem > 1 Then CmaxValue = BinaryResources.GetDouble(1688) * designSection.ProjectInfo.z

                ' PultGEO fills the ByRef factor slot. The last argument sets the
                ' plateau-detection tolerance.
                Return CalculateSettlementFitness(_PredictiveModel.PYresponse(BoringIndex), _SupportSystemModel, BoringIndex, PredictionValue, Terminate, PultGEO, CmaxValue, Nothing, Nothing, BinaryResources.GetDouble(134))
            Catch ex As Exception
                ' On any exception PredictionValue gets the failure value. That value fails the
                ' optimisers' floor test, so the candidate can never become the best.
                Console.WriteLine("Transformation error: " & ex.Message)
                PredictionValue = BinaryResources.GetDouble(3)
                Return BinaryResources.GetDouble(202)
            End Try
        End Function
#End Region

    End Class

End Module
