' Fits a pile's computed load–settlement response to a recorded load test. It does this either
' through a search over SPT-based parameters (friction angle and two tip parameters) or through
' the general soil fitting. PerformSPTBasedFitting and PerformFitForStage check the stage's
' load-test link, extract the target curve, build settings and a soil copy, and hand off to a
' fitting routine. The SPT path falls back to PerformFitForStage when no SPT record exists or the
' optimizer throws. The selection helpers share one convention: lower fitness is better and
' Double.MaxValue marks a failed evaluation, which elite selection drops and tournament selection
' avoids adopting.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Module MOD_FitSettlementAnalysis

    Partial Public Class LoadTestFittingCalculator


        ''' <summary>
        ''' Returns the indices of up to eliteCount best individuals, best first. Failed evaluations
        ''' (Double.MaxValue) are dropped before sorting, so the result can be shorter than
        ''' eliteCount or empty. Example: fitness {0.3, MaxValue, 0.1} with eliteCount 2 gives {2,
        ''' 0}.
        ''' </summary>
        Private Function GetSPTEliteIndices(fitness() As Double, eliteCount As Integer) As List(Of Integer)

            Dim fitWithIndex As New List(Of Tuple(Of Double, Integer))

            For i = 0 To fitness.Length - 1
                If fitness(i) <> Double.MaxValue Then
                    fitWithIndex.Add(New Tuple(Of Double, Integer)(fitness(i), i))
                End If
            Next

            ' Sorts ascending because a smaller error is a better fit; List.Sort is not stable, so
            ' tied fitness values may come out in either order.
            fitWithIndex.Sort(Function(a, b) a.Item1.CompareTo(b.Item1))

            Dim eliteIndices As New List(Of Integer)
            ' Math.Min caps the loop at the number of valid entries, and an eliteCount of zero or
            ' less yields an empty list.
            For i = 0 To Math.Min(eliteCount - 1, fitWithIndex.Count - 1)
                eliteIndices.Add(fitWithIndex(i).Item2)
            Next

            Return eliteIndices

        End Function

        ''' <summary>
        ''' Because the condition below uses And rather than AndAlso, NextDouble is drawn on every
        ''' call even when the acceptable list is empty. With a non-empty list, about 80% of calls
        ''' pick uniformly from it and the rest run a tournament over the whole population.
        ''' </summary>
        Private Function SPTPriorityTournamentSelection(fitness() As Double, acceptableIndividuals As List(Of Integer),
                                                        tournamentSize As Integer, random As Random) As Integer

            'PREFER acceptable individuals (both ratios >= 0.95)
            If acceptableIndividuals.Count > 0 And random.NextDouble() < 0.8 Then
                Return acceptableIndividuals(random.Next(acceptableIndividuals.Count))
            End If

            'REGULAR TOURNAMENT SELECTION for other cases
            Dim candidates As New List(Of Integer)
            ' Candidates are drawn with replacement from the whole population, so duplicates are
            ' possible; tournamentSize must be at least 1 or candidates(0) below throws.
            For i = 1 To tournamentSize
                candidates.Add(random.Next(fitness.Length))
            Next

            ' The first candidate is the starting best even if it failed. A later one replaces it
            ' only if strictly lower and not Double.MaxValue, so when every candidate failed the
            ' first one is returned.
            Dim bestIdx As Integer = candidates(0)
            Dim bestFit As Double = fitness(bestIdx)

            For Each idx In candidates
                If fitness(idx) < bestFit And fitness(idx) <> Double.MaxValue Then
                    bestIdx = idx
                    bestFit = fitness(idx)
                End If
            Next

            Return bestIdx

        End Function

        ''' <summary>
        ''' The child's size comes from parent1, and parent2 must have at least a first PHI_SIDE
        ''' element.
        ''' </summary>
        Private Function SPTCrossover(parent1 As SPTOptimizationParameters, parent2 As SPTOptimizationParameters,
                                       random As Random) As SPTOptimizationParameters

            Dim child As New SPTOptimizationParameters(parent1.PHI_SIDE.Length - 1)

            'CROSSOVER PHI_SIDE - SINGLE VALUE (use first element only, all stages same)
            Dim phiValue As Double = If(random.NextDouble() < 0.5, parent1.PHI_SIDE(0), parent2.PHI_SIDE(0))
            ' One friction angle, taken from element 0 of a randomly chosen parent, is written to
            ' every child element, so a child's stages never differ.
            For i = 0 To parent1.PHI_SIDE.Length - 1
                child.PHI_SIDE(i) = phiValue
            Next

            'CROSSOVER BEARING CAPACITY PARAMETERS
            If random.NextDouble() < 0.5 Then
                ' Each tip parameter is averaged half the time and otherwise inherited whole.
                ' Example: parents with 100 and 200 give 150 with probability 0.5, and 100 or 200
                ' with probability 0.25 each; clamping then applies to whichever value results.
                child.mTipBaseResistance = (parent1.mTipBaseResistance + parent2.mTipBaseResistance) / 2.0
            Else
                child.mTipBaseResistance = If(random.NextDouble() < 0.5, parent1.mTipBaseResistance, parent2.mTipBaseResistance)
            End If

            If random.NextDouble() < 0.5 Then
                child.mTipElasticResponse = (parent1.mTipElasticResponse + parent2.mTipElasticResponse) / 2.0
            Else
                child.mTipElasticResponse = If(random.NextDouble() < 0.5, parent1.mTipElasticResponse, parent2.mTipElasticResponse)
            End If

            'CLAMP TO VALID RANGE
            child.ClampToValidRange()

            Return child

        End Function

        ''' <summary>
        ''' Scores one candidate as the error between the computed settlement curve for stageNum and
        ''' the target, with currentRatio set through ByRef by CalculateSettlementFitnessError at
        ''' the 0.95 threshold. The stage's PHI_SIDE_LOADTESTFIT in DS keeps this candidate's value
        ''' after the call returns.
        ''' </summary>
        Private Function EvaluateSPTFitness(ByRef P3 As CountryLookup.ProjectModel,
                      sptParams As SPTOptimizationParameters,
                      PYsettlement As PYresponse,
                      SP As Helical_Pile,
                      ByRef DS As SummaryTableBuilder.DesignSection,
                      MyST As Helical_Analysis_Settings,
                      RES As HelicalPileResults,
                      stageNum As Integer,
                      ByRef myCalc As PileAnalysisModule4.PileAnalyzer,
                      originalSoils As List(Of EarthPressure.SoilLayer2),
                                         ByRef currentRatio As Double) As Double

            Try

                'PHI_SIDE CHANGED BY SOLVER - INITIALIZE DS FOR SOIL PARAMETER FITTING
                DS.Stages(stageNum).GeneralInfo.PHI_SIDE_LOADTESTFIT = sptParams.PHI_SIDE(stageNum)  'Initialize

                'COPY SOILS
                Dim modifiedSoils As New List(Of EarthPressure.SoilLayer2)
                ' A fresh copy per evaluation means the analysis never works on originalSoils
                ' itself, so every candidate starts from the same soils.
                EarthPressure.SoilLayer2.CopyArray(originalSoils, modifiedSoils)

                Dim n As Integer = DS.GetNumberOfStages()

                'CONFIGURE SETTINGS FOR ALL STAGES
                Dim myST_array As New List(Of Helical_Analysis_Settings)
                Dim boringClass As BoringHelpers.Boring
                ' The loop runs 0 To n, building n + 1 settings, one per stage index up to n. Each
                ' carries the candidate's tip parameters, with torque and depth analysis switched
                ' off.
                For i = 0 To n
                    Dim mySET As New Helical_Analysis_Settings(DS.ProjectInfo)
                    DS.Stages(i).GeneralInfo.CopyTo(mySET)
                    mySET.PerformTorqueAnalysis = False
                    mySET.TorqueFactorProfile = 0
                    mySET.PerformDepthAnalysis = False
                    mySET.mTipBaseResistance = sptParams.mTipBaseResistance
                    mySET.mTipElasticResponse = sptParams.mTipElasticResponse

                    myST_array.Add(mySET)
                Next

                ' This runs after the loop, so whatever CopyTo transfers from MyST overrides the
                ' values just set for the stage being fitted.
                MyST.CopyTo(myST_array(stageNum)) 'MyST PASSED COMES FROM: CALLING SUB

                boringClass = New BoringHelpers.Boring(False)
                P3.Borings(DS.BoringIndex).CopyTo(boringClass, False, False)
                ' Results are initialized before capacities are computed, and settlement analysis
                ' is called after the capacity pass on the same RES, soils and settings list.
                myCalc.InitializeResultsetc(SP, RES, DS)
                myCalc.CalculateSupportCapacities(DS, SP, modifiedSoils, RES.MyXML, RES, boringClass, n, myST_array,
                                                  False, Nothing, Nothing, P3, True) 'MUST DO TORQUE TO GET TORQUE FACTOR COEFFICIENTS

                myCalc.PerformSettlementAnalysis(modifiedSoils, SP, DS, myST_array, RES, True, P3)

                Return CalculateSettlementFitnessError(RES.PYresponse(stageNum), PYsettlement, stageNum,
                                                               currentRatio,
                                                               0.95)

            Catch ex As Exception

                Console.WriteLine("SPT fitness evaluation failed: " & ex.Message)
                ' -1 is the same value PerformSPTBasedFitting puts in g.BestRatioFitted before
                ' fitting. Double.MaxValue keeps this candidate out of the elites and stops it
                ' from replacing a tournament's current best.
                currentRatio = -1.0

                Return Double.MaxValue

            End Try


        End Function

        ''' <summary>
        ''' Writes the chosen parameters into DS and MyST. The returned soils are an unaltered copy
        ''' of originalSoils, so the fitted values are carried only by DS and MyST.
        ''' </summary>
        Private Function ApplySPTParameters(bestParams As SPTOptimizationParameters,
                      originalSoils As List(Of EarthPressure.SoilLayer2),
                      DS As SummaryTableBuilder.DesignSection,
                      stageNum As Integer,
                      SP As Helical_Pile,
                      MyST As Helical_Analysis_Settings) As List(Of EarthPressure.SoilLayer2)

            'APPLY OPTIMAL PARAMETERS BACK TO ACTUAL DATA STRUCTURES
            DS.Stages(stageNum).GeneralInfo.PHI_SIDE_LOADTESTFIT = bestParams.PHI_SIDE(stageNum)

            'UPDATE GLOBAL SETTINGS FOR FINAL CALCULATION
            MyST.mTipBaseResistance = bestParams.mTipBaseResistance
            MyST.mTipElasticResponse = bestParams.mTipElasticResponse

            'RETURN COPY OF ORIGINAL SOILS
            Dim modifiedSoils As New List(Of EarthPressure.SoilLayer2)
            EarthPressure.SoilLayer2.CopyArray(originalSoils, modifiedSoils)

            Return modifiedSoils

        End Function

        ''' <summary>
        ''' Returns Nothing when load-test records are absent, when the stage's LoadTestIndex is
        ''' outside the records, or when curve type 2 is chosen. A missing SPT record, or an
        ''' exception from the optimizer, sends the work to PerformFitForStage instead.
        ''' </summary>
        Private Function PerformSPTBasedFitting(ByRef DS As SummaryTableBuilder.DesignSection,
                                               ByRef MyN As Integer,
                                               ByRef P3 As CountryLookup.ProjectModel,
                                               ByRef g As GeneticParametersSettlementAnalysis) As List(Of EarthPressure.SoilLayer2)

            'VALIDATE INPUTS
            If Not MOD_LoadTest.LoadTestRecords Is Nothing Then Else Return Nothing
            If DS.Stages(MyN).LoadTestIndex < 0 Then Return Nothing
            If DS.Stages(MyN).LoadTestIndex > MOD_LoadTest.LoadTestRecords.GetUpperBound(0) Then Return Nothing
            ' SPTindex must be a valid index into P3.SptRecords; otherwise the regular fitting is
            ' used.
            If DS.SPTindex < 0 OrElse DS.SPTindex >= P3.SptRecords.Count Then
                Console.WriteLine("No SPT data available for SPT-based fitting")
                'FALL BACK TO REGULAR SOIL FITTING
                Return PerformFitForStage(DS, MyN, P3, g)
            End If

            Console.WriteLine("Using SPT data from record index: " & DS.SPTindex)

            'CALCULATE DEPTH OF PILE TIP
            Dim D As Double = DS.Anchors3(0).Z - DS.Anchors3(0).Lfree - DS.Anchors3(0).Lfix

            'GET TARGET SETTLEMENT CURVE
            Dim PYsettlement As New PYresponse
            Dim i As Integer = DS.Stages(MyN).LoadTestIndex

            ' Reset to -1 before fitting, the same value EvaluateSPTFitness reports for a failed
            ' run.
            g.BestRatioFitted = -1

            ' A curve type outside 0 to 2 leaves the empty PYresponse constructed above as the
            ' target.
            Select Case g.SETTLEMENT_CURVE_TYPE
                Case 0 '#0 SETTLEMENT RANGE/ENVELOPE
                    PYsettlement = (MOD_LoadTest.LoadTestRecords(i).ExtractEnvelopeWithMaxSettlement(5.0))
                Case 1 '#1 VIRGIN CURVE ONLY
                    PYsettlement = (MOD_LoadTest.LoadTestRecords(i).ExtractVirginCurve())

                Case 2 ' REBOUNDS NOT SUPPORTED FOR SPT-BASED FITTING
                    Console.WriteLine("Curve type 2 not supported for SPT fitting")
                    Return Nothing
            End Select

            Dim myCalc As New PileAnalysisModule4.PileAnalyzer

            'CREATE SETTINGS
            Dim MyST As New Helical_Analysis_Settings
            DS.Stages(MyN).GeneralInfo.CopyTo(MyST)
            MyST.PerformSettlementAnalysis = True
            ' Taken from whichever target curve was chosen, so the envelope and the virgin curve
            ' can give different values.
            MyST.Settlement_Ymax = Array_FindMax(PYsettlement.y)

            'GET RESULTS
            Dim RES As New HelicalPileResults


            Dim originalSoils As New List(Of EarthPressure.SoilLayer2)
            EarthPressure.SoilLayer2.CopyArray(P3.Sleeves, originalSoils)

            Dim boringClass As New BoringHelpers.Boring(False)
            P3.Borings(DS.BoringIndex).CopyTo(boringClass, False, False)

            ' Only exceptions inside this Try fall back; failures in curve extraction or setup
            ' above propagate to the caller.
            Try

                Console.WriteLine("Starting SPT parameter optimization...")

                Dim bestSPTParams As List(Of EarthPressure.SoilLayer2) = FitSPTParametersCascaded(D, PYsettlement, myCalc, P3,
                                                               boringClass, DS, DS.Anchors3(0).MyPile, MyST, originalSoils, RES, MyN, g)

                Return bestSPTParams

            Catch ex As Exception
                Console.WriteLine("SPT fitting failed: " & ex.Message)
                Console.WriteLine("Falling back to regular soil parameter fitting")
                Return PerformFitForStage(DS, MyN, P3, g)
            End Try

        End Function

        'PERFORMS SOIL FITTING FOR SINGLE PILE NOT INCLUDING SPT-BASED
        Public Function PerformFitForStage(ByRef DS As SummaryTableBuilder.DesignSection,
                                     ByRef MyN As Integer,
                                     ByRef P3 As CountryLookup.ProjectModel,
                                     ByRef g As GeneticParametersSettlementAnalysis) As List(Of EarthPressure.SoilLayer2)

            ' Same validation as the SPT path; this Then-Else form returns Nothing when
            ' LoadTestRecords is Nothing.
            If Not MOD_LoadTest.LoadTestRecords Is Nothing Then Else Return Nothing

            If DS.Stages(MyN).LoadTestIndex < 0 Then Return Nothing
            If DS.Stages(MyN).LoadTestIndex > MOD_LoadTest.LoadTestRecords.GetUpperBound(0) Then Return Nothing

            ' Same tip-depth formula as the SPT path, using the first anchor only.
            Dim D As Double = DS.Anchors3(0).Z - DS.Anchors3(0).Lfree - DS.Anchors3(0).Lfix

            Dim PYsettlement As New PYresponse
            Dim i As Integer = DS.Stages(MyN).LoadTestIndex

            g.BestRatioFitted = -1

            Select Case g.SETTLEMENT_CURVE_TYPE


                Case 0 '#0 SETTLEMENT RANGE/ENVELOPE
                    PYsettlement = (MOD_LoadTest.LoadTestRecords(i).ExtractEnvelopeWithMaxSettlement(5.0))
                Case 1 '#1 VIRGIN CURVE ONLY
                    PYsettlement = (MOD_LoadTest.LoadTestRecords(i).ExtractVirginCurve())
                ' Unloading curves are not fitted here either, so type 2 returns Nothing before
                ' any analysis objects are built.
                Case 2 '#2 UNLOADING REBOUND CURVE
                    Return Nothing
            End Select

            'CREATE SETTLEMENT ANALYSIS varIABLES
            Dim MyCalc As New PileAnalysisModule4.PileAnalyzer

            'CREATE SETTINGS
            Dim MyST As New Helical_Analysis_Settings
            DS.Stages(MyN).GeneralInfo.CopyTo(MyST)
            MyST.PerformSettlementAnalysis = True
            MyST.Settlement_Ymax = Array_FindMax(PYsettlement.y)

            'GET RESULTS
            Dim RES As New HelicalPileResults


            Dim originalSoils As New List(Of EarthPressure.SoilLayer2)
            EarthPressure.SoilLayer2.CopyArray(P3.Sleeves, originalSoils)

            Dim j As Integer = 0
            Dim boringClass As New BoringHelpers.Boring(False)
            P3.Borings(DS.BoringIndex).CopyTo(boringClass, False, False)

            Dim useLineMode As Boolean = DS.UseCustomLineMode
            'GET MATCH BETWEEN LOAD TEST AND CALC
            Try

                ' Passes g.EnableResidualStrengths and False as fitting options. On success, the
                ' fitted soil list from FitSoilsToSettlementCurve is returned directly.
                Return FitSoilsToSettlementCurve(D, PYsettlement, MyCalc, P3, boringClass, DS, DS.Anchors3(0).MyPile,
                        MyST, originalSoils, RES, MyN, g.EnableResidualStrengths, False, g)

            Catch ex As Exception
                ' Any fitting exception is logged, and the caller gets Nothing.
                Console.WriteLine("Soil fitting failed for stage " & MyN & ": " & ex.Message)
                j = j
            End Try

            Return Nothing


        End Function

    End Class

End Module
