Option Strict Off
Imports System.Math
Imports DeepEX.OpenSeesOperator
Imports HelixPile.OpenSeesSupportCurve

Partial Module MOD_FitSettlementAnalysis

    ' Additional partial class containing GA methods for CPT and SPT fitting
    Partial Public Class LoadTestFittingCalculator
        ''' <summary>
        ''' Enhanced CPT parameter fitting focusing primarily on CPT_fs_PercentToUpper and secondarily on PHI_SIDE
        ''' </summary>
        Private Function FitCPTParametersToSettlementCurve_OLD(pileBaseElevation As Double, PYsettlement As MOD_HelicalPileResults.PYresponse,
                                ByRef MyCalc As PileAnalysisModule4.PileAnalyzer, ByRef P3 As CountryLookup.ProjectModel, MyB As BoringHelpers.Boring, DS As SummaryTableBuilder.DesignSection,
            SP As Helical_Pile, MyST As Helical_Analysis_Settings, MySoilsInit As List(Of EarthPressure.SoilLayer2), RES As HelicalPileResults,
            stageNum As Integer, geneticParams As GeneticParametersSettlementAnalysis) As List(Of EarthPressure.SoilLayer2)

            ' Get GA parameters if provided
            Dim PopulationSize As Integer = If(geneticParams IsNot Nothing, geneticParams.PopulationSize, 30)
            ' When geneticParams is Nothing the run uses 30 individuals, 50 generations, mutation
            ' 0.3, 3 elites and crossover 0.9.
            Dim NumGenerations As Integer = If(geneticParams IsNot Nothing, geneticParams.NumGenerations, 50)
            Dim MutationRate As Double = If(geneticParams IsNot Nothing, geneticParams.MutationRate, 0.3)
            Dim EliteCount As Integer = If(geneticParams IsNot Nothing, geneticParams.EliteCount, 3)
            Dim CrossoverRate As Double = If(geneticParams IsNot Nothing, geneticParams.CrossoverRate, 0.9)

            ' -1 marks "no fit found" and stays so unless a best individual exists at the end.
            If geneticParams IsNot Nothing Then geneticParams.BestRatioFitted = -1

            Console.WriteLine("CPT Parameter Optimization: Genetic Algorithm")
            Console.WriteLine("-------------------------------------------")
            Console.WriteLine("Primary focus: CPT_fs_PercentToUpper (0-100%)")
            Console.WriteLine("Secondary focus: PHI_SIDE[" & stageNum & "] (0.3-2.0)")

            ' Get number of stages to access CPT response analysis
            Dim NSTAGES As Integer = DS.GetNumberOfStages()

            ' Initialize population with CPT-specific parameters
            ' Population now includes CPT_fs_PercentToUpper and PHI_SIDE(stageNum) for all stages
            Dim Population As New List(Of CPTOptimizationParameters)

            ' Clock-seeded, so two runs with the same inputs can end with different parameters.
            Dim rand As New Random()

            ' Disable detailed OpenSees iteration output for cleaner GA logging
            OpenSeesOperator.SkipLateralAnalysisMessages = True

            ' Create initial population with smart initialization
            For i As Integer = 1 To PopulationSize
                Population.Add(CreateCPTIndividual(NSTAGES, rand))
            Next

            ' Evaluate initial population and track best
            Dim Fitness(PopulationSize - 1) As Double
            Dim BestRatios(PopulationSize - 1) As Double
            Dim BestFitness As Double = Double.MaxValue
            Dim BestRatio As Double = -1
            Dim BestIndividual As CPTOptimizationParameters = Nothing

            ' Main GA evolution loop for CPT parameters
            For Generation As Integer = 1 To NumGenerations
                Console.WriteLine("CPT Generation " & Generation & " of " & NumGenerations)

                ' Evaluate current population
                For i As Integer = 0 To PopulationSize - 1
                    Try
                        ' Each evaluation rewrites the DS stage settings and RES, so individuals
                        ' run one after another. Elites are re-evaluated every generation because
                        ' Fitness is recomputed from scratch.
                        Fitness(i) = EvaluateCPTFitness(P3, Population(i), PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoilsInit, BestRatios(i))

                        ' Track best solution
                        If Fitness(i) < BestFitness Then
                            BestFitness = Fitness(i)
                            BestRatio = BestRatios(i)
                            ' Cloned so that replacing Population later cannot alter the stored
                            ' best.
                            BestIndividual = Population(i).Clone()
                            Console.WriteLine("  New best CPT solution: Fitness = " & BestFitness.ToString("0.000") & ", Ratio = " & BestRatio.ToString("0.000"))
                            Console.WriteLine("    CPT_fs_PercentToUpper = " & BestIndividual.CPT_fs_PercentToUpper.ToString("0.0") & "%")
                            Console.WriteLine("    PHI_SIDE[" & stageNum & "] = " & BestIndividual.PHI_SIDE(stageNum).ToString("0.000"))
                        End If

                    Catch ex As Exception
                        ' A failed individual gets the worst score, so the strict comparison above
                        ' never makes it the best.
                        Fitness(i) = Double.MaxValue
                        BestRatios(i) = -1
                    End Try
                Next

                ' Create next generation
                Dim NewPopulation As New List(Of CPTOptimizationParameters)

                ' Elitist selection - keep best individuals
                Dim EliteIndices As List(Of Integer) = GetEliteIndices(Fitness, EliteCount)
                ' Elites are added before the offspring loop, so they skip mutation and carry over
                ' unchanged.
                For Each idx In EliteIndices
                    NewPopulation.Add(Population(idx).Clone())
                Next

                ' Fill rest with offspring
                While NewPopulation.Count < PopulationSize
                    ' Tournament selection
                    Dim ParentIdx1 As Integer = TournamentSelection(Fitness, 3, rand)
                    ' Both tournaments may return the same index. Crossover then yields a copy of
                    ' that one parent.
                    Dim ParentIdx2 As Integer = TournamentSelection(Fitness, 3, rand)

                    Dim Child As CPTOptimizationParameters

                    ' Crossover
                    If rand.NextDouble() < CrossoverRate Then
                        Child = CrossoverCPT(Population(ParentIdx1), Population(ParentIdx2), rand)
                    Else
                        ' Cloned so that MutateCPT does not change a parent that may still be
                        ' picked again in this generation.
                        Child = Population(ParentIdx1).Clone()
                    End If

                    ' Mutation - for CPT analysis, stage number comes from the calling function
                    ' This ensures correct parameter is optimized for each stage
                    MutateCPT(Child, rand, MutationRate, stageNum)

                    NewPopulation.Add(Child)
                End While

                ' Replace population
                Population = NewPopulation
            Next

            ' Re-enable detailed OpenSees iteration output after GA completion
            OpenSeesOperator.SkipLateralAnalysisMessages = False

            ' Apply best CPT parameters to soils
            If BestIndividual IsNot Nothing Then
                Console.WriteLine("Final CPT optimization complete!")
                Console.WriteLine("Best CPT_fs_PercentToUpper: " & BestIndividual.CPT_fs_PercentToUpper.ToString("0.0") & "%")
                Console.WriteLine("Best PHI_SIDE[" & stageNum & "]: " & BestIndividual.PHI_SIDE(stageNum).ToString("0.000"))
                Console.WriteLine("Final ratio: " & BestRatio.ToString("0.000"))

                'Store the ratio
                If geneticParams IsNot Nothing Then geneticParams.BestRatioFitted = BestRatio
                ' Each evaluation leaves DS.Stages(stageNum) holding the values of the last
                ' individual tested. This call writes the best individual back into DS. The fitted
                ' values live in the DS settings; the returned soils are built from the original
                ' list.
                Return ApplyCPTParameters(BestIndividual, MySoilsInit, DS, stageNum)
            Else
                Console.WriteLine("CPT optimization failed to find acceptable solution")
                ' Reached only when every evaluation failed. The strict comparison against a
                ' starting BestFitness of Double.MaxValue never accepts a MaxValue result.
                ' DS.Stages(stageNum) is not reset and keeps whatever the last evaluation wrote.
                Return MySoilsInit
            End If
        End Function
        ''' <summary>
        ''' Create a CPT optimization parameter set with smart initialization focusing on CPT_fs_PercentToUpper and PHI_SIDE(stageNum)
        ''' </summary>
        Private Function CreateCPTIndividual(numStages As Integer, random As Random) As CPTOptimizationParameters
            Dim individual As New CPTOptimizationParameters(numStages)

            ' CPT_fs_PercentToUpper: Random starting point but will be optimized primarily
            ' This controls how much of the CPT tip resistance vs sleeve friction is used
            individual.CPT_fs_PercentToUpper = random.NextDouble() * 100.0 ' 0-100%

            ' PHI_SIDE for all stages: Will be optimized but currently focusing on current stage
            For i = 0 To numStages
                ' 1.0 + (r - 0.5) * 0.6 spans 0.7 to 1.3. Example: r = 0.9 gives 1.24. The 0.3 to
                ' 2.0 clamp never bites here but matches the mutation bounds.
                individual.PHI_SIDE(i) = Math.Max(0.3, Math.Min(2.0, 1.0 + (random.NextDouble() - 0.5) * 0.6))  ' 0.7-1.3 range around 1.0
            Next

            Return individual
        End Function
        ''' <summary>
        ''' Evaluate CPT fitness - designed to be called from main genetic function
        ''' </summary>
        Private Function EvaluateCPTFitness(ByRef P3 As CountryLookup.ProjectModel, cptParams As CPTOptimizationParameters, PYsettlement As MOD_HelicalPileResults.PYresponse, SP As Helical_Pile, ByRef DS As SummaryTableBuilder.DesignSection, MyST As Helical_Analysis_Settings, RES As HelicalPileResults, stageNum As Integer, ByRef myCalc As PileAnalysisModule4.PileAnalyzer, originalSoils As List(Of EarthPressure.SoilLayer2), ByRef currentRatio As Double) As Double
            ' Side effects: writes the candidate CPT values into DS.Stages(stageNum) and
            ' overwrites RES. A failure returns Double.MaxValue with currentRatio = -1 instead of
            ' throwing.
            Try
                ' ==================== MAJOR BOTTLENECK: Create temporary analysis configuration ====================

                ' Modify for this single stage
                DS.Stages(stageNum).GeneralInfo.CPT_fs_PercentToUpper = cptParams.CPT_fs_PercentToUpper
                ' Only stageNum's PHI is written into the settings. Other stages' values reach the
                ' analysis only through the list built below.
                DS.Stages(stageNum).GeneralInfo.PHI_SIDE_LOADTESTFIT = cptParams.PHI_SIDE(stageNum)

                ' Still need to update PHI_SIDE_LOADTESTFIT array for soil generation functions
                Dim PHI_SIDE_LOADTESTFIT_TEMP As New List(Of Double)
                ' One entry per stage in DS.Stages. The same list is passed for both PHI arguments
                ' of CalculateSupportCapacities.
                For i As Integer = 0 To DS.Stages.Count - 1
                    PHI_SIDE_LOADTESTFIT_TEMP.Add(cptParams.PHI_SIDE(i))
                Next

                ' **MAJOR BOTTLENECK**: Create new soil array (expensive copy operation)
                Dim MySoils As New List(Of EarthPressure.SoilLayer2) : EarthPressure.SoilLayer2.CopyArray(originalSoils, MySoils)

                ' **MAJOR BOTTLENECK**: Override CPT analysis settings (create new settings object per evaluation)
                Dim NSTAGES As Integer = DS.GetNumberOfStages()
                Dim MySettings As New List(Of Helical_Analysis_Settings)
                For i = 0 To NSTAGES
                    ' Create NEW settings object for each stage (expensive)
                    Dim stageSettings As New Helical_Analysis_Settings(DS.ProjectInfo)
                    DS.Stages(i).GeneralInfo.CopyTo(stageSettings)

                    ' **CRITICAL FIX**: Disable torque and depth analysis for GA runs
                    ' The GA only needs PY curve generation for settlement analysis, not torque/depth analysis
                    stageSettings.PerformTorqueAnalysis = False        ' Skip torque-based capacity analysis
                    ' Zeroed together with the two flags so that no torque-based result enters the
                    ' GA settlement run.
                    stageSettings.TorqueFactorProfile = 0              ' Clear any torque factors
                    stageSettings.PerformDepthAnalysis = False         ' Skip depth-based capacity analysis

                    MySettings.Add(stageSettings)
                Next

                ' Set up current CPT settings with torque analysis disabled
                ' then replace current stage with unmodified stage settings (which would just been replaced with torque/depth analysis False)
                MyST.CopyTo(MySettings(stageNum))

                ' **MODERATE BOTTLENECK**: Clone boring data (expensive copy)
                Dim myB As New BoringHelpers.Boring(False) : P3.Borings(DS.BoringIndex).CopyTo(myB, False, False)

                ' Initialize analysis results (moderate cost)
                myCalc.InitializeResultsetc(SP, RES, DS)

                ' **MAJOR BOTTLENECK**: Calculate support capacities with PY curve generation (core computation)
                myCalc.CalculateSupportCapacities(DS, SP, MySoils, RES.MyXML, RES, myB, NSTAGES, MySettings, False, PHI_SIDE_LOADTESTFIT_TEMP, PHI_SIDE_LOADTESTFIT_TEMP, P3, True)

                ' **MAJOR BOTTLENECK**: Perform settlement analysis (expensive 3D analysis)
                myCalc.PerformSettlementAnalysis(MySoils, SP, DS, MySettings, RES, True, P3)

                ' **MODERATE BOTTLENECK**: Compare with target curve
                ' Calculate fitness comparing to load test data
                Return CalculateSettlementFitnessError(RES.PYresponse(stageNum), PYsettlement, stageNum, currentRatio, 0.95)
            Catch ex As Exception
                ' Penalize failed analyses
                Console.WriteLine("CPT fitness evaluation failed: " & ex.Message)
                currentRatio = -1
                Return Double.MaxValue  ' Return large error for failed analysis
            End Try
        End Function
        ''' <summary>
        ''' Crossover operation for CPT parameters
        ''' </summary>
        Private Function CrossoverCPT(parent1 As CPTOptimizationParameters, parent2 As CPTOptimizationParameters, random As Random) As CPTOptimizationParameters
            ' Uniform crossover of CPT parameters
            Dim child As New CPTOptimizationParameters(parent1.PHI_SIDE.Length - 1)

            ' CPT_fs_PercentToUpper - choose from parent
            If random.NextDouble() < 0.5 Then
                child.CPT_fs_PercentToUpper = parent1.CPT_fs_PercentToUpper
            Else
                child.CPT_fs_PercentToUpper = parent2.CPT_fs_PercentToUpper
            End If

            'PHI_SIDE for all stages
            For i = 0 To parent1.PHI_SIDE.Length - 1
                If random.NextDouble() < 0.5 Then
                    child.PHI_SIDE(i) = parent1.PHI_SIDE(i)
                Else
                    child.PHI_SIDE(i) = parent2.PHI_SIDE(i)
                End If
            Next

            Return child
        End Function
        ''' <summary>
        ''' Mutation operation for CPT parameters
        ''' </summary>
        Private Sub MutateCPT(individual As CPTOptimizationParameters, random As Random,
                              mutationRate As Double, currentStage As Integer)
            ' CPT_fs_PercentToUpper mutation (primary focus)
            If random.NextDouble() < mutationRate * 1.5 Then  ' Higher mutation probability for primary parameter
                ' Delta lies in [-10, 10) percentage points. The result is clamped to 0 to 100.
                Dim delta As Double = (random.NextDouble() - 0.5) * 20.0  ' +/- 10% change
                individual.CPT_fs_PercentToUpper = Math.Max(0, Math.Min(100, individual.CPT_fs_PercentToUpper + delta))
            End If

            ' PHI_SIDE mutation (secondary focus - primarily current stage)
            For i = 0 To individual.PHI_SIDE.Length - 1
                ' With rate 0.3 the current stage mutates with probability 0.3 and every other
                ' stage with 0.15.
                Dim mutationProbability As Double = If(i = currentStage, 1.0, 0.5)  ' Prefer current stage mutations
                If random.NextDouble() < mutationRate * mutationProbability Then
                    ' Delta lies in [-0.2, 0.2). The clamp keeps PHI_SIDE inside the same 0.3 to
                    ' 2.0 band used at creation.
                    Dim delta As Double = (random.NextDouble() - 0.5) * 0.4  ' +/- 0.2 change
                    individual.PHI_SIDE(i) = Math.Max(0.3, Math.Min(2.0, individual.PHI_SIDE(i) + delta))
                End If
            Next
        End Sub
        ''' <summary>
        ''' Apply the best CPT parameters to soil layers
        ''' </summary>
        Private Function ApplyCPTParameters(bestParams As CPTOptimizationParameters, originalSoils As List(Of EarthPressure.SoilLayer2), DS As SummaryTableBuilder.DesignSection, stageNum As Integer) As List(Of EarthPressure.SoilLayer2)
            ' Update design section instance for future use
            DS.Stages(stageNum).GeneralInfo.CPT_fs_PercentToUpper = bestParams.CPT_fs_PercentToUpper
            DS.Stages(stageNum).GeneralInfo.PHI_SIDE_LOADTESTFIT = bestParams.PHI_SIDE(stageNum)

            ' Create output soils instance and copy original
            Dim MySoilsOutput As New List(Of EarthPressure.SoilLayer2)
            EarthPressure.SoilLayer2.CopyArray(originalSoils, MySoilsOutput)

            Return MySoilsOutput
        End Function

        ''' <summary>
        ''' Cascaded direct search optimization for SPT parameters with priority order:
        ''' 1. PHI_SIDE (60% of settlement impact, no re-meshing required)
        ''' 2. mTipBaseResistance (25% of impact, requires re-meshing, no re-integration)
        ''' 3. mTipElasticResponse (15% of impact, requires re-meshing + re-integration)
        ''' </summary>
        Private Function FitSPTParametersCascaded(pileBaseElevation As Double, PYsettlement As MOD_HelicalPileResults.PYresponse, ByRef MyCalc As PileAnalysisModule4.PileAnalyzer, ByRef P3 As CountryLookup.ProjectModel, MyB As BoringHelpers.Boring, DS As SummaryTableBuilder.DesignSection, SP As Helical_Pile, MyST As Helical_Analysis_Settings, MySoilsInit As List(Of EarthPressure.SoilLayer2), RES As HelicalPileResults, stageNum As Integer, geneticParams As GeneticParametersSettlementAnalysis) As List(Of EarthPressure.SoilLayer2)
            ' The stages run in a fixed order. A later stage runs only when the earlier one missed
            ' the tolerance, and the method returns after the first stage that lands inside it.
            Console.WriteLine("Cascaded SPT Parameter Optimization: Direct Search Method")
            Console.WriteLine("======================================================")
            Console.WriteLine("Stage 1: PHI_SIDE optimization (60% priority)")
            Console.WriteLine("Stage 2: mTipBaseResistance optimization (25% priority)")
            Console.WriteLine("Stage 3: mTipElasticResponse optimization (15% priority)")

            ' Get number of stages
            Dim NSTAGES As Integer = DS.GetNumberOfStages()

            ' Target ratio for SPT load test fitting
            Dim TargetRatio As Double = 1.0 ' Perfect fit for load test
            ' Accepts ratios from 0.98 to 1.02.
            Dim TargetTolerance As Double = 0.02 ' ±2% tolerance
            ' The stage searches compare this cap against the running total evalCount, which
            ' starts at 1 here, not against a per-stage count.
            Dim MaxStageEvaluations As Integer = 60 ' Maximum evaluations per stage

            ' Initialize base parameters for SPT optimization
            Dim baseParams As New SPTOptimizationParameters(NSTAGES)
            For i = 0 To NSTAGES
                baseParams.PHI_SIDE(i) = 1.0  ' Start at baseline
            Next
            baseParams.mTipBaseResistance = 1.0   ' Start at baseline
            baseParams.mTipElasticResponse = 1.0  ' Start at baseline

            ' Track optimization progress
            Dim InitialRatio As Double = -1
            ' The return value is the fitness error, not a ratio. The ratio comes back through
            ' InitialRatio.
            Dim CurrentRatio As Double = EvaluateSPTFitness(P3, baseParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoilsInit, InitialRatio)
            Console.WriteLine("Initial baseline: PHI_SIDE=1.0, mTipBase=1.0, mTipElastic=1.0, Ratio=" & InitialRatio.ToString("0.000"))

            ' Track best parameters found so far
            Dim BestParams As SPTOptimizationParameters = baseParams
            Dim BestRatio As Double = InitialRatio
            Dim BestFitness As Double = CurrentRatio
            Dim TotalEvaluations As Integer = 1

            ' ==================== STAGE 1: Optimize PHI_SIDE (Highest Priority) ====================
            Console.WriteLine("")
            Console.WriteLine("=== STAGE 1: PHI_SIDE Optimization (Primary - 60% impact) ===")

            Dim phiResults As SPTOptimizationResults = OptimizeSPTPHISide(baseParams, TargetRatio, TargetTolerance, MaxStageEvaluations,
                                                                        P3, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoilsInit, TotalEvaluations)

            ' Update best parameters
            For i = 0 To NSTAGES
                ' Every stage gets the single best PHI found for stageNum.
                BestParams.PHI_SIDE(i) = phiResults.BestPHI
            Next
            BestRatio = phiResults.BestRatio
            BestFitness = phiResults.BestFitness
            TotalEvaluations = phiResults.EvaluationCount

            Console.WriteLine("Stage 1 complete: Best PHI_SIDE=" & BestParams.PHI_SIDE(stageNum).ToString("0.000") & ", Ratio=" & BestRatio.ToString("0.000") & ", Improvement=" & phiResults.RatioImprovement.ToString("0.000"))

            ' Check if Stage 1 achieved target
            If Math.Abs(BestRatio - TargetRatio) <= TargetTolerance Then
                Console.WriteLine("🎉 SUCCESS: Target ratio achieved in Stage 1!")
                Console.WriteLine("Final PHI_SIDE: " & BestParams.PHI_SIDE(stageNum).ToString("0.000"))
                Console.WriteLine("Final mTipBaseResistance: " & BestParams.mTipBaseResistance.ToString("0.000") & " (unchanged)")
                Console.WriteLine("Final mTipElasticResponse: " & BestParams.mTipElasticResponse.ToString("0.000") & " (unchanged)")
                Console.WriteLine("Final ratio: " & BestRatio.ToString("0.000"))
                Console.WriteLine("Total evaluations: " & TotalEvaluations)
                geneticParams.BestRatioFitted = BestRatio
                Return ApplySPTParameters(BestParams, MySoilsInit, DS, stageNum, SP, MyST)
            End If

            ' ==================== STAGE 2: Optimize mTipBaseResistance (Moderate Priority) ====================
            Console.WriteLine("")
            Console.WriteLine("=== STAGE 2: mTipBaseResistance Optimization (Secondary - 25% impact) ===")
            Console.WriteLine("Stage 1 didn't achieve target. Current ratio: " & BestRatio.ToString("0.000") & " (target: " & TargetRatio.ToString("0.000") & ")")

            ' baseParams already carries the stage-1 PHI through the shared array. Only
            ' mTipBaseResistance varies in this stage.
            Dim tipBaseResults As SPTOptimizationResults = OptimizeSPTTipBase(baseParams, TargetRatio, TargetTolerance, MaxStageEvaluations - TotalEvaluations,
                                                                             P3, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoilsInit, TotalEvaluations)

            ' Update best parameters
            BestParams.mTipBaseResistance = tipBaseResults.BestTipBase
            BestRatio = tipBaseResults.BestRatio
            BestFitness = tipBaseResults.BestFitness
            TotalEvaluations = tipBaseResults.EvaluationCount

            Console.WriteLine("Stage 2 complete: Best mTipBase=" & BestParams.mTipBaseResistance.ToString("0.000") & ", Ratio=" & BestRatio.ToString("0.000") & ", Improvement=" & tipBaseResults.RatioImprovement.ToString("0.000"))

            ' Check if Stage 2 achieved target
            If Math.Abs(BestRatio - TargetRatio) <= TargetTolerance Then
                Console.WriteLine("🎉 SUCCESS: Target ratio achieved in Stage 2!")
                Console.WriteLine("Final PHI_SIDE: " & BestParams.PHI_SIDE(stageNum).ToString("0.000"))
                Console.WriteLine("Final mTipBaseResistance: " & BestParams.mTipBaseResistance.ToString("0.000"))
                Console.WriteLine("Final mTipElasticResponse: " & BestParams.mTipElasticResponse.ToString("0.000") & " (unchanged)")
                Console.WriteLine("Final ratio: " & BestRatio.ToString("0.000"))
                Console.WriteLine("Total evaluations: " & TotalEvaluations)
                geneticParams.BestRatioFitted = BestRatio
                Return ApplySPTParameters(BestParams, MySoilsInit, DS, stageNum, SP, MyST)
            End If

            ' ==================== STAGE 3: Optimize mTipElasticResponse (Lowest Priority) ====================
            Console.WriteLine("")
            Console.WriteLine("=== STAGE 3: mTipElasticResponse Optimization (Tertiary - 15% impact) ===")
            Console.WriteLine("Stage 2 didn't achieve target. Current ratio: " & BestRatio.ToString("0.000") & " (target: " & TargetRatio.ToString("0.000") & ")")

            Dim tipElasticResults As SPTOptimizationResults = OptimizeSPTTipElastic(baseParams, TargetRatio, TargetTolerance, MaxStageEvaluations - TotalEvaluations,
                                                                                   P3, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoilsInit, TotalEvaluations)

            ' Update best parameters
            BestParams.mTipElasticResponse = tipElasticResults.BestTipElastic
            BestRatio = tipElasticResults.BestRatio
            BestFitness = tipElasticResults.BestFitness
            TotalEvaluations = tipElasticResults.EvaluationCount

            Console.WriteLine("Stage 3 complete: Best mTipElastic=" & BestParams.mTipElasticResponse.ToString("0.000") & ", Ratio=" & BestRatio.ToString("0.000") & ", Improvement=" & tipElasticResults.RatioImprovement.ToString("0.000"))

            ' Final result summary
            Console.WriteLine("")
            Console.WriteLine("=== CASCADED SPT OPTIMIZATION COMPLETE ===")
            If Math.Abs(BestRatio - TargetRatio) <= TargetTolerance Then
                Console.WriteLine("🎉 SUCCESS: Target ratio achieved!")
            Else
                Console.WriteLine("⚠️ Target not fully achieved, but best possible result found")
            End If

            Console.WriteLine("Final PHI_SIDE: " & BestParams.PHI_SIDE(stageNum).ToString("0.000"))
            Console.WriteLine("Final mTipBaseResistance: " & BestParams.mTipBaseResistance.ToString("0.000"))
            Console.WriteLine("Final mTipElasticResponse: " & BestParams.mTipElasticResponse.ToString("0.000"))
            Console.WriteLine("Final ratio: " & BestRatio.ToString("0.000") & " (target: " & TargetRatio.ToString("0.000") & ")")
            Console.WriteLine("Total evaluations: " & TotalEvaluations & " (vs ~2000+ for GA)")
            ' Integer operands with / give a Double in VB, and TotalEvaluations is at least 1.
            ' Example: 25 evaluations print 80.0x.
            Console.WriteLine("Efficiency gain: " & (2000 / TotalEvaluations).ToString("0.0") & "x faster")

            'Store the ratio
            geneticParams.BestRatioFitted = BestRatio

            Return ApplySPTParameters(BestParams, MySoilsInit, DS, stageNum, SP, MyST)
        End Function

        ''' <summary>
        ''' Direct search optimization for PHI_SIDE using bracketing/bisection method
        ''' PHI_SIDE affects all soil layers, so no re-meshing required
        ''' </summary>
        Private Function OptimizeSPTPHISide(ByRef baseParams As SPTOptimizationParameters, targetRatio As Double, tolerance As Double, maxEvals As Integer,
                                           ByRef P3 As CountryLookup.ProjectModel, PYsettlement As MOD_HelicalPileResults.PYresponse,
                                           SP As Helical_Pile, ByRef DS As SummaryTableBuilder.DesignSection, MyST As Helical_Analysis_Settings,
                                           RES As HelicalPileResults, stageNum As Integer, ByRef MyCalc As PileAnalysisModule4.PileAnalyzer,
                                           MySoils As List(Of EarthPressure.SoilLayer2), ByRef evalCount As Integer) As SPTOptimizationResults

            ' evalCount is ByRef and holds the running total across stages. The result records the
            ' same total in EvaluationCount.
            Dim results As New SPTOptimizationResults()
            results.BestPHI = baseParams.PHI_SIDE(stageNum)
            results.BestTipBase = baseParams.mTipBaseResistance
            results.BestTipElastic = baseParams.mTipElasticResponse
            results.EvaluationCount = evalCount

            ' Evaluate initial PHI_SIDE value
            Dim initialRatio As Double = -1
            ' This repeats the baseline run and is not added to evalCount. It sets the starting
            ' ratio that every trial is measured against.
            EvaluateSPTFitness(P3, baseParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, initialRatio)
            results.InitialRatio = initialRatio
            results.BestRatio = initialRatio

            Console.WriteLine("Starting PHI_SIDE optimization from " & baseParams.PHI_SIDE(stageNum).ToString("0.0") & " (ratio: " & initialRatio.ToString("0.000") & ")")

            ' Determine search direction based on current ratio
            Dim needMoreSettlement As Boolean = (initialRatio > targetRatio) ' Underpredicting = increase PHI
            Dim searchDirection As String = If(needMoreSettlement, "increasing", "decreasing")

            Console.WriteLine("Ratio analysis: " & If(needMoreSettlement, "Under-predicting", "Over-predicting") & " → " & searchDirection & " PHI_SIDE values")

            ' Strategy: Simple increment-based search since PHI_SIDE is a single control parameter
            ' Try a sequence of values in the appropriate direction until we find good bracketing
            Dim testValues As New List(Of Double)

            If needMoreSettlement Then
                ' Need more settlement → increase PHI_SIDE since resistance/settlement is related to lateral friction
                For phi = Math.Max(1.1, baseParams.PHI_SIDE(stageNum) + 0.1) To 2.0 + 0.000001 Step 0.1
                    testValues.Add(phi)
                Next
            Else
                ' Need less settlement → decrease PHI_SIDE (more within the zone of friction of the soil)
                For phi = Math.Min(0.9, baseParams.PHI_SIDE(stageNum) - 0.1) To 0.3 Step -0.1
                    testValues.Add(phi)
                Next

            End If

            ' Test each value in the determined direction
            For Each testPHI In testValues
                ' Stops as soon as the running total reaches maxEvals, even partway through the
                ' list.
                If evalCount >= maxEvals Then Exit For

                Dim testParams As SPTOptimizationParameters = baseParams.Clone()
                ' Every stage gets the same trial value, not only stageNum.
                For i = 0 To testParams.PHI_SIDE.Length - 1
                    testParams.PHI_SIDE(i) = testPHI
                Next

                Dim testRatio As Double = -1
                Dim testFitness As Double = EvaluateSPTFitness(P3, testParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, testRatio)
                evalCount += 1

                Console.WriteLine("  PHI_SIDE=" & testPHI.ToString("0.0") & " → Ratio=" & testRatio.ToString("0.000") & ", Distance=" & Math.Abs(testRatio - targetRatio).ToString("0.000"))

                ' Track best solution
                If testRatio > 0 AndAlso Math.Abs(testRatio - targetRatio) < Math.Abs(results.BestRatio - targetRatio) Then
                    results.BestPHI = testPHI
                    results.BestRatio = testRatio
                    results.BestFitness = testFitness
                    Console.WriteLine("    ★ New best PHI_SIDE solution!")

                    ' Early termination if we achieve target tolerance
                    If Math.Abs(testRatio - targetRatio) <= tolerance Then
                        Console.WriteLine("    🎯 Convergence achieved!")
                        Exit For
                    End If
                End If

                ' Quick termination if we're moving away from target significantly
                If Math.Abs(testRatio - targetRatio) > Math.Abs(results.BestRatio - targetRatio) * 1.5 Then
                    Console.WriteLine("    📉 Ratio getting worse, stopping PHI_SIDE search")
                    Exit For
                End If
            Next

            results.EvaluationCount = evalCount
            ' Positive means the best trial ended closer to the target than the start. Example:
            ' initial 1.30 and best 1.05 give 0.30 - 0.05 = 0.25.
            results.RatioImprovement = Math.Abs(initialRatio - targetRatio) - Math.Abs(results.BestRatio - targetRatio)

            Console.WriteLine("PHI_SIDE optimization complete: " & results.BestPHI.ToString("0.000") & " → Ratio=" & results.BestRatio.ToString("0.000"))
            Return results
        End Function

        ''' <summary>
        ''' Direct search optimization for mTipBaseResistance
        ''' mTipBaseResistance requires re-meshing but no re-integration
        ''' </summary>
        Private Function OptimizeSPTTipBase(ByRef baseParams As SPTOptimizationParameters, targetRatio As Double, tolerance As Double, maxEvals As Integer,
                                           ByRef P3 As CountryLookup.ProjectModel, PYsettlement As MOD_HelicalPileResults.PYresponse,
                                           SP As Helical_Pile, ByRef DS As SummaryTableBuilder.DesignSection, MyST As Helical_Analysis_Settings,
                                           RES As HelicalPileResults, stageNum As Integer, ByRef MyCalc As PileAnalysisModule4.PileAnalyzer,
                                           MySoils As List(Of EarthPressure.SoilLayer2), ByRef evalCount As Integer) As SPTOptimizationResults

            ' Same search pattern as the PHI_SIDE stage, with mTipBaseResistance as the only value
            ' that changes.
            Dim results As New SPTOptimizationResults()
            results.BestPHI = baseParams.PHI_SIDE(stageNum)
            results.BestTipBase = baseParams.mTipBaseResistance
            results.BestTipElastic = baseParams.mTipElasticResponse
            results.EvaluationCount = evalCount

            ' Evaluate initial mTipBase value
            Dim initialRatio As Double = -1
            EvaluateSPTFitness(P3, baseParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, initialRatio)
            results.InitialRatio = initialRatio
            results.BestRatio = initialRatio

            Console.WriteLine("Starting mTipBaseResistance optimization from " & baseParams.mTipBaseResistance.ToString("0.0") & " (ratio: " & initialRatio.ToString("0.000") & ")")

            ' Determine search direction based on current ratio analysis
            Dim needMoreSettlement As Boolean = (initialRatio > targetRatio) ' Under-predicting = increase tip resistance
            Dim searchDirection As String = If(needMoreSettlement, "increasing", "decreasing")

            Console.WriteLine("Ratio analysis: " & If(needMoreSettlement, "Under-predicting", "Over-predicting") & " → " & searchDirection & " tip base resistance values")

            ' Strategy: Single-direction search based on ratio analysis
            Dim testValues As New List(Of Double)

            If needMoreSettlement Then
                ' Need more settlement → increase mTipBaseResistance
                For mTipBase = Math.Max(1.1, baseParams.mTipBaseResistance + 0.1) To 2.0 + 0.000001 Step 0.1
                    testValues.Add(mTipBase)
                Next
            Else
                ' Need less settlement → decrease mTipBaseResistance
                For mTipBase = Math.Min(0.9, baseParams.mTipBaseResistance - 0.1) To 0.3 Step -0.1
                    testValues.Add(mTipBase)
                Next
            End If

            ' Test each value in the determined direction
            For Each testTipBase In testValues
                If evalCount >= maxEvals Then Exit For

                Dim testParams As SPTOptimizationParameters = baseParams.Clone()
                ' Each trial differs from baseParams only in mTipBaseResistance.
                testParams.mTipBaseResistance = testTipBase

                Dim testRatio As Double = -1
                Dim testFitness As Double = EvaluateSPTFitness(P3, testParams, PYsettlement, SP, DS, MyST, RES, stageNum, MyCalc, MySoils, testRatio)
                evalCount += 1

                Console.WriteLine("  mTipBase=" & testTipBase.ToString("0.0") & " → Ratio=" & testRatio.ToString("0.000") & ", Distance=" & Math.Abs(testRatio - targetRatio).ToString("0.000"))

                ' Track best solution
                If testRatio > 0 AndAlso Math.Abs(testRatio - targetRatio) < Math.Abs(results.BestRatio - targetRatio) Then
                    results.BestTipBase = testTipBase
                    results.BestRatio = testRatio
                    results.BestFitness = testFitness
                    Console.WriteLine("    ★ New best mTipBase solution!")

                    ' Early termination if we achieve target tolerance
                    If Math.Abs(testRatio - targetRatio) <= tolerance Then
                        Console.WriteLine("    🎯 Convergence achieved!")
                        Exit For
                    End If
                End If

                ' Quick termination if moving significantly away from target
                If Math.Abs(testRatio - targetRatio) > Math.Abs(results.BestRatio - targetRatio) * 1.5 Then
                    Console.WriteLine("    📉 Ratio getting worse, stopping mTipBase search")
                    Exit For
                End If
            Next

            results.EvaluationCount = evalCount
            ' Same measure as in the PHI stage: the distance at the start minus the best distance
            ' reached.
            results.RatioImprovement = Math.Abs(results.InitialRatio - targetRatio) - Math.Abs(results.BestRatio - targetRatio)

            Console.WriteLine("mTipBaseResistance optimization complete: " & results.BestTipBase.ToString("0.000") & " → Ratio=" & results.BestRatio.ToString("0.000"))
            Return results
        End Function
    End Class
End Module
