' Fits soil parameters so that a helical pile's computed load–settlement response matches a stored
' field load test for one design stage. PerformFitForStageWithInSituTestlogic picks the fitting
' path: CPT-based, then SPT-based, then a plain stage fit. The CPT path builds the analysis inputs
' and runs FitCPTParametersCascaded, a two-step search. It first tunes CPT_fs_PercentToUpper, and
' only if the fitness is still outside tolerance does it tune the side friction values with the
' remaining iteration budget. CurveOptions carries the search settings in and receives the final
' fitness back in Tolerance, and StepSizeAdapter is a small helper that grows or shrinks a step
' based on recent fitness values.
Partial Module SettlementFitting

    ''' <summary>
    ''' Keeps a multiplicative step size that grows by 2% when recent fitness values have mostly
    ''' been falling and shrinks by 3% otherwise. The result is always clamped to the range 0.03 to
    ''' 0.3, starting from 0.05.
    ''' </summary>
    Public Class StepSizeAdapter
        Private _stepSize As Double
        ''' <summary>
        ''' Holds at most HistoryLength values in arrival order, oldest first. Only UpdateFitness
        ''' adds to it, and AdjustStepSize reads it without changing it.
        ''' </summary>
        Private _recentFitness As Queue(Of Double)
        Private Const HistoryLength As Integer = 5

        Public Sub New()
            _stepSize = 0.05
            _recentFitness = New Queue(Of Double)()
        End Sub

        ''' <summary>
        ''' Callers must call this separately from AdjustStepSize, because AdjustStepSize does not
        ''' record the value it is given.
        ''' </summary>
        Public Sub UpdateFitness(ByVal fitness As Double)
            ' Store recent fitness values
            _recentFitness.Enqueue(fitness)
            ' Drops the oldest entry so the history never exceeds five values.
            If _recentFitness.Count > HistoryLength Then
                _recentFitness.Dequeue()
            End If
        End Sub

        ''' <summary>
        ''' Walks the stored history oldest to newest and counts each value that is lower than the
        ''' one compared before it. The first comparison is against the fitness argument. Example:
        ''' fitness 10 with history [9,8,7,6,5] gives 5 drops, so 0.05 becomes 0.051. With fewer
        ''' than three stored values the count cannot reach 3, so the step always shrinks.
        ''' </summary>
        Public Function AdjustStepSize(ByVal fitness As Double) As Double
            ' Analyze recent improvement trend
            Dim improvementCount As Integer = 0
            Dim previousFitness As Double = fitness

            For Each pastFitness As Double In _recentFitness
                If pastFitness < previousFitness Then
                    improvementCount += 1
                End If
                previousFitness = pastFitness
            Next

            ' Adjust step size based on improvement trend
            If improvementCount >= 3 Then
                ' Increase step size for faster convergence
                _stepSize *= 1.02
            Else
                ' Decrease step size for slower convergence and finer granularity
                _stepSize *= 0.97
            End If

            ' Ensure step size stays within reasonable bounds
            _stepSize = Math.Max(0.03, Math.Min(0.3, _stepSize))
            ' Repeated shrinking from 0.05 reaches the 0.03 floor after about 17 calls, since
            ' 0.97^17 is about 0.6.
            Return _stepSize
        End Function
    End Class

    ''' <summary>
    ''' Settings for a fitting run. Tolerance doubles as an output: FitCPTParametersCascaded
    ''' overwrites it with the best fitness it reached.
    ''' </summary>
    Public Class CurveOptions

        Public Result As PileAnalysisModule4.PileAnalyzer

        ''' <summary>
        ''' The default values come from the shared resource table at construction time.
        ''' </summary>
        Public Property PopulationSize As Integer = BinaryResources.GetInt(76)
        Public Property MaxIterations As Integer = BinaryResources.GetInt(54)
        Public Property MutationRate As Double = 0.2
        Public Property Elitism As Integer = 5
        Public Property Crossover2 As Double = BinaryResources.GetDouble(2)
        Public Property Mode As Integer = 0
        Public Property UseRestart As Boolean = False

        Public Tolerance As Double = BinaryResources.GetDouble(3)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets only the five search parameters. Mode and UseRestart are reset to 0 and False, and
        ''' Tolerance keeps its default.
        ''' </summary>
        Public Sub New(ByVal popSize As Integer, ByVal iterationLimit As Integer, ByVal rate As Double, ByVal eliteCount As Integer, ByVal crossoverValue As Double)
            Me.PopulationSize = popSize
            Me.MaxIterations = iterationLimit
            Me.MutationRate = rate
            Me.Elitism = eliteCount
            Me.Crossover2 = crossoverValue
            Me.Mode = 0
            Me.UseRestart = False
        End Sub

    End Class

    Partial Public Class SettlementFitness
        ''' <summary>
        ''' Shared values are read once from the resource table when the class is first used, and
        ''' are then shared by every instance.
        ''' </summary>
        Private Shared _minSettlementRatio As Double = BinaryResources.GetDouble(69)
        Private Shared _maxSettlementRatio As Double = BinaryResources.GetDouble(134)
        Private Shared DeviationThreshold As Double = BinaryResources.GetDouble(1043)
        Private Shared PlungingRatioLimit As Double = BinaryResources.GetDouble(241)
        Private Shared _initialStep As Double = BinaryResources.GetDouble(16)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Tries the fitting routes in a fixed priority: CPT first, then SPT, then
        ''' PerformFitForStage. The stage's PHI_SIDE_LOADTESTFIT is reset before any route runs, so
        ''' each fit starts from the same value.
        ''' </summary>
        Public Function PerformFitForStageWithInSituTestlogic(ByRef section As SummaryTableBuilder.DesignSection, ByRef stageIndex As Integer, ByRef project As CountryLookup.ProjectModel, ByRef options As CurveOptions) As List(Of EarthPressure.SoilLayer2)
            Dim result As List(Of EarthPressure.SoilLayer2)
            Dim useCpt As Boolean = False
            Dim useSpt As Boolean = False
            section.Stages(stageIndex).GeneralInfo.PHI_SIDE_LOADTESTFIT = BinaryResources.GetDouble(9)
            ' CPT is used only when a CPT is assigned and a CPT side-friction method is selected.
            ' IgnoreCPTsoilStrengths overrides both and falls through to SPT or the plain fit.
            If section.CPTindex >= 0 AndAlso section.Stages(stageIndex).GeneralInfo.CPT_fsSideMethod > 0 Then
                useCpt = True
                If section.Stages(stageIndex).GeneralInfo.IgnoreCPTsoilStrengths Then
                    useCpt = False
                End If
            End If
            If section.SPTindex >= 0 AndAlso section.Stages(stageIndex).GeneralInfo.UsesSPTestimations() Then
                useSpt = True
            End If
            If useCpt Then
                result = PerformCPTBasedFitting(section, stageIndex, project, options)
            ElseIf useSpt Then
                result = PerformSPTBasedFitting(section, stageIndex, project, options)
            Else
                result = PerformFitForStage(section, stageIndex, project, options)
            End If
            Return result
        End Function

        ''' <summary>
        ''' Returns Nothing without fitting when there are no load test records or the stage's
        ''' LoadTestIndex is outside the record array. It also returns Nothing for Mode 2 and
        ''' whenever the cascaded fit throws.
        ''' </summary>
        Private Function PerformCPTBasedFitting(ByRef section As SummaryTableBuilder.DesignSection, ByRef stageIndex As Integer, ByRef project As CountryLookup.ProjectModel, ByRef options As CurveOptions) As List(Of EarthPressure.SoilLayer2)
            If CountryLookup.Project3D.LoadTestRecords Is Nothing Then
                Return Nothing
            End If
            If section.Stages(stageIndex).LoadTestIndex < 0 Then
                Return Nothing
            End If
            If section.Stages(stageIndex).LoadTestIndex > CountryLookup.Project3D.LoadTestRecords.GetUpperBound(0) Then
                Return Nothing
            End If

            ' Tip elevation is the first anchor's top elevation minus its free and fixed lengths.
            ' Example: Z 10, Lfree 2, Lfix 5 gives 3.
            Dim tipElevation As Double = section.Anchors3(0).Z() - section.Anchors3(0).Lfree() - section.Anchors3(0).Lfix()
            Dim curve As MOD_HelicalPileResults.PYresponse = Nothing
            Dim loadTestIndex As Integer = section.Stages(stageIndex).LoadTestIndex
            ' Mode picks which measured curve to fit: 0 takes the envelope limited to a maximum
            ' settlement, 1 takes the virgin loading curve, and 2 opts out of CPT fitting.
            Select Case options.Mode
                Case 0
                    curve = CountryLookup.Project3D.LoadTestRecords(loadTestIndex).ExtractEnvelopeWithMaxSettlement(BinaryResources.GetDouble(60))
                Case 1
                    curve = CountryLookup.Project3D.LoadTestRecords(loadTestIndex).ExtractVirginCurve()
                Case 2
                    Return Nothing
            End Select

            Dim analyzer As New PileAnalysisModule4.PileAnalyzer()
            Dim settings As New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings()
            ' Analysis settings start as a copy of the stage's general info, then settlement
            ' analysis is forced on. The settlement limit is set to the largest measured
            ' displacement so the computed curve spans the test.
            section.Stages(stageIndex).GeneralInfo.CopyTo(settings)
            settings.PerformSettlementAnalysis = True
            settings.Settlement_Ymax = GeometryHelpers.Array_FindMax(curve.y)
            Dim analysis As New MOD_HelicalPileResults.HelicalPileResults()
            Dim soilLayers As New List(Of EarthPressure.SoilLayer2)()
            ' The fit works on a new layer list copied from project.Sleeves, and the returned
            ' layers come from this list.
            EarthPressure.SoilLayer2.CopyArray(project.Sleeves, soilLayers, True, True)
            Dim boringCopy As New BoringHelpers.Boring(False, False)
            Dim sourceBoring As BoringHelpers.Boring = project.Borings(section.BoringIndex)
            Dim copyFlagA As Boolean = False
            Dim copyFlagB As Boolean = False
            ' The analysis gets a separate Boring instance filled by CopyTo, not the project's own
            ' boring object.
            sourceBoring.CopyTo(boringCopy, copyFlagA, copyFlagB)
            Try
                Return FitCPTParametersCascaded(tipElevation, curve, analyzer, project, boringCopy, section, section.Anchors3(0).MyPile, settings, soilLayers, analysis, stageIndex, options)
            Catch ex As Exception
                Console.WriteLine(TextDecoder.Decode("", 62348) & ex.Message)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Runs a two-stage search against the measured curve and returns the layers produced by
        ''' ApplyCPTParameters from whichever stage ends the search. Both exit paths write the final
        ''' fitness into options.Tolerance.
        ''' </summary>
        Private Function FitCPTParametersCascaded(ByVal tipElevation As Double, ByVal curve As MOD_HelicalPileResults.PYresponse, ByRef analyzer As PileAnalysisModule4.PileAnalyzer, ByRef project As CountryLookup.ProjectModel, ByVal boring As BoringHelpers.Boring, ByVal section As SummaryTableBuilder.DesignSection, ByVal pile As MOD_Helical.Helical_Pile, ByVal settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByVal soilLayers As List(Of EarthPressure.SoilLayer2), ByVal analysis As MOD_HelicalPileResults.HelicalPileResults, ByVal stageIndex As Integer, ByVal options As CurveOptions) As List(Of EarthPressure.SoilLayer2)
            Console.WriteLine(TextDecoder.Decode("", 57785))
            Console.WriteLine(TextDecoder.Decode("", 62162))
            Console.WriteLine(TextDecoder.Decode("", 62435))
            Console.WriteLine(TextDecoder.Decode("", 59235))

            Dim stageCount As Integer = section.GetNumberOfStages()
            Dim candidate As New CptCandidate(stageCount)
            Dim targetFitness As Double = BinaryResources.GetDouble(9)
            Dim fitTolerance As Double = BinaryResources.GetDouble(456)
            Dim iterationLimit As Integer = BinaryResources.GetInt(54)
            candidate.CPT_fs_PercentToUpper = BinaryResources.GetDouble(87)
            Dim state As FitState
            Dim points As List(Of DisplacementPoint)
            Dim plunging As Boolean
            Dim initialFitness As Double
            Dim bestFitness As Double
            Dim iterations As Integer
            Dim percentResult As OptimizationResult2
            Dim phiResult As OptimizationResult2

            ' Every per-stage side value starts from the same resource value used for
            ' targetFitness and for the PHI_SIDE_LOADTESTFIT reset.
            For i As Integer = 0 To stageCount
                candidate.Values(i) = BinaryResources.GetDouble(9)
            Next

            state = New FitState()
            points = New List(Of DisplacementPoint)()
            ' Pairs each load P(i) with displacement y(i) by index, so y must have at least as
            ' many entries as P.
            For i As Integer = 0 To curve.P.GetUpperBound(0)
                points.Add(New DisplacementPoint() With {.Load = curve.P(i), .Displacement = curve.y(i)})
            Next

            ' The multiplier depends on the unit system; above 1 it is scaled by the project's z
            ' value.
            state.Multiplier = BinaryResources.GetDouble(17)
            If section.ProjectInfo.UnitSystem > 1 Then
                state.Multiplier = BinaryResources.GetDouble(626) * section.ProjectInfo.z
            End If

            ' Plunging is detected once from the measured points and the same flag is passed to
            ' every fitness evaluation.
            plunging = state.IsPlungingFailure(points)
            initialFitness = BinaryResources.GetDouble(3)
            Dim initialScore As Double = EvaluateCPTFitness(project, candidate, curve, pile, section, settings, analysis, stageIndex, analyzer, soilLayers, initialFitness, plunging)
            Console.WriteLine(TextDecoder.Decode("", 58650) & initialFitness.ToString(TextDecoder.Decode("", 57427)))
            bestFitness = initialFitness
            iterations = 0

            Console.WriteLine("")
            Console.WriteLine(TextDecoder.Decode("", 57692))
            ' First stage: searches only CPT_fs_PercentToUpper. In the result, LowerBound carries
            ' the chosen percentage, Step the fitness reached and Iterations the count used.
            percentResult = OptimizeCPTPercentage(candidate, targetFitness, fitTolerance, iterationLimit, project, curve, pile, section, settings, analysis, stageIndex, analyzer, soilLayers, iterations, plunging)
            candidate.CPT_fs_PercentToUpper = percentResult.LowerBound
            bestFitness = percentResult.Step
            Dim percentScale = percentResult.Scale
            iterations = percentResult.Iterations
            Console.WriteLine(TextDecoder.Decode("", 57520) & candidate.CPT_fs_PercentToUpper.ToString(TextDecoder.Decode("", 63539)) & TextDecoder.Decode("", 60201) & bestFitness.ToString(TextDecoder.Decode("", 57427)) & TextDecoder.Decode("", 61715) & percentResult.Weight.ToString(TextDecoder.Decode("", 57427)))

            ' If the first stage already lands within fitTolerance of the target, the side values
            ' are left at their starting value and the second stage is skipped.
            If Math.Abs(bestFitness - targetFitness) <= fitTolerance Then
                Console.WriteLine(TextDecoder.Decode("", 61658))
                Console.WriteLine(TextDecoder.Decode("", 59527) & candidate.CPT_fs_PercentToUpper.ToString(TextDecoder.Decode("", 58456)) & TextDecoder.Decode("", 62926))
                Console.WriteLine(TextDecoder.Decode("", 58283) & candidate.Values(stageIndex).ToString(TextDecoder.Decode("", 57427)) & TextDecoder.Decode("", 63739))
                Console.WriteLine(TextDecoder.Decode("", 58608) & bestFitness.ToString(TextDecoder.Decode("", 57427)))
                Console.WriteLine(TextDecoder.Decode("", 60159) & iterations)
                options.Tolerance = bestFitness
                Return ApplyCPTParameters(candidate, soilLayers, section, stageIndex)
            Else
                Console.WriteLine("")
                Console.WriteLine(TextDecoder.Decode("", 60516))
                Console.WriteLine(TextDecoder.Decode("", 62009) & bestFitness.ToString(TextDecoder.Decode("", 57427)) & TextDecoder.Decode("", 59851) & targetFitness.ToString(TextDecoder.Decode("", 57427)) & TextDecoder.Decode("", 63314))
                ' Second stage: searches the side value using only the iterations left over from
                ' the first stage. It starts from the percentage found above and updates the
                ' running iteration count.
                phiResult = OptimizePHISide(candidate, targetFitness, fitTolerance, iterationLimit - iterations, project, curve, pile, section, settings, analysis, stageIndex, analyzer, soilLayers, iterations, plunging)
                ' The single fitted value in UpperBound is copied to every stage slot, so all
                ' stages end with the same side value.
                For i As Integer = 0 To stageCount
                    candidate.Values(i) = phiResult.UpperBound
                Next
                bestFitness = phiResult.Step
                Dim phiScale = phiResult.Scale
                iterations = phiResult.Iterations
                Console.WriteLine(TextDecoder.Decode("", 60137) & candidate.Values(stageIndex).ToString(TextDecoder.Decode("", 57427)) & TextDecoder.Decode("", 61221) & bestFitness.ToString(TextDecoder.Decode("", 57427)) & TextDecoder.Decode("", 61715) & phiResult.Weight.ToString(TextDecoder.Decode("", 57427)))

                Console.WriteLine("")
                Console.WriteLine(TextDecoder.Decode("", 62051))
                ' This only changes the console message; both outcomes apply the parameters found
                ' and return them.
                If Math.Abs(bestFitness - targetFitness) <= fitTolerance Then
                    Console.WriteLine(TextDecoder.Decode("", 60667))
                Else
                    Console.WriteLine(TextDecoder.Decode("", 58432))
                End If
                Console.WriteLine(TextDecoder.Decode("", 59527) & candidate.CPT_fs_PercentToUpper.ToString(TextDecoder.Decode("", 58456)) & TextDecoder.Decode("", 62926))
                Console.WriteLine(TextDecoder.Decode("", 58283) & candidate.Values(stageIndex).ToString(TextDecoder.Decode("", 57427)))
                Console.WriteLine(TextDecoder.Decode("", 58608) & bestFitness.ToString(TextDecoder.Decode("", 57427)) & TextDecoder.Decode("", 59851) & targetFitness.ToString(TextDecoder.Decode("", 57427)) & TextDecoder.Decode("", 63314))
                Console.WriteLine(TextDecoder.Decode("", 60159) & iterations & TextDecoder.Decode("", 58991))
                Console.WriteLine(TextDecoder.Decode("", 63324) & (BinaryResources.GetDouble(1685) / iterations).ToString(TextDecoder.Decode("", 63539)) & TextDecoder.Decode("", 60538))
                options.Tolerance = bestFitness
                Return ApplyCPTParameters(candidate, soilLayers, section, stageIndex)
            End If
        End Function

    End Class

End Module
