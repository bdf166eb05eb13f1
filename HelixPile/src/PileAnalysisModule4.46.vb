' Prepares and runs the pile-group analysis of a footing. For every pile it computes lateral and
' axial interaction series, builds analysis settings and load groups, runs the single-pile
' analyzer and sizes the per-stage result arrays. RunPrerequisitesForFEM does this for all stages
' in one pass. CreateModelLORNETIA repeats it for one stage at a time, resizing shared arrays only
' at stage 0, and for active stages hands the loads, settings, interaction series and PQ curve to
' PerformPYAnalysisPilegroupLORNETIA. designFootingLORNETIA then combines per-pile displacements
' and moments and writes cap and summary results, while the two settings builders return either
' one entry per stage for a pile or one entry per pile for a stage.
Partial Friend Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Runs the single-pile analysis of every pile in the footing for all stages, without
        ''' building a group model. All arguments are ByRef, and each pile's input arrays, tip-plate
        ''' storage and results are resized and overwritten in place. The shared flag
        ''' MOD_PileSettlementAnalysis.EnableLateralPileAnalysis is set before the per-pile analysis
        ''' loop and set again after it, so other code that reads the flag sees the value set by the
        ''' final assignment.
        ''' </summary>
        Public Sub RunPrerequisitesForFEM(ByRef footingData As FootingModule.Footing, ByRef section As SummaryTableBuilder.DesignSection, ByRef analysisMode As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef useProfiles As Boolean, ByRef assumptions As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef project As CountryLookup.ProjectModel)
            ' Both counts read the same stage total. nStagesRedim is used only for the tip-plate
            ' resize, and nStages is used everywhere else.
            Dim nStages As Integer = section.GetNumberOfStages
            Dim nStagesRedim As Integer = section.GetNumberOfStages
            Dim lastPile As Integer = footingData.Piles.Count - BinaryResources.GetInt(0)
            If lastPile >= BinaryResources.GetInt(1) Then
                Dim lateralFactor1 As Double = BinaryResources.GetDouble(16)
                Dim lateralFactor2 As Double = BinaryResources.GetDouble(1)
                Dim lateralFactor3 As Double = BinaryResources.GetDouble(383)
                Dim lateralFactor4 As Double = BinaryResources.GetDouble(92)
                ' With lastPile = Count - GetInt(0), the upper bound lastPile + GetInt(0) - 1
                ' reduces to Count - 1, so each series array holds exactly one element per pile.
                ' For example, 4 piles give indices 0 to 3.
                Dim lateralSeriesA As LoadAnalysis.LoadSeries() = New LoadAnalysis.LoadSeries(lastPile + BinaryResources.GetInt(0) - 1) {}
                Dim lateralSeriesB As LoadAnalysis.LoadSeries() = New LoadAnalysis.LoadSeries(lastPile + BinaryResources.GetInt(0) - 1) {}
                Dim lateralSeriesC As LoadAnalysis.LoadSeries() = New LoadAnalysis.LoadSeries(lastPile + BinaryResources.GetInt(0) - 1) {}
                ' The lateral arrays are passed in the order B, C, A, but Analyze and the group
                ' model take them in other orders. The local names therefore do not match
                ' parameter positions, and every call site must be checked together when this is
                ' changed.
                CalculatePXPYlateralInteractionFactors(footingData, lateralSeriesB, lateralSeriesC, lateralSeriesA, nStages, lateralFactor4, lateralFactor1, lateralFactor2, lateralFactor3, section)
                Dim axialSeriesA As LoadAnalysis.LoadSeries() = New LoadAnalysis.LoadSeries(lastPile + BinaryResources.GetInt(0) - 1) {}
                Dim axialSeriesB As LoadAnalysis.LoadSeries() = New LoadAnalysis.LoadSeries(lastPile + BinaryResources.GetInt(0) - 1) {}
                ' This fills the two axial interaction arrays, one element per pile. Analyze below
                ' receives them as B then A.
                CalculatePZaxialInteractiorFactors(footingData, axialSeriesA, axialSeriesB, nStages, section, soilLayers, project)
                Dim settlementRatio As Double = BinaryResources.GetDouble(11)
                ' The settlement calculator is built once from the looked-up ratio and is used
                ' only for the pile-raft PQ curve here.
                Dim settlement As New SoilStressUpdater.SettlementCalculator(settlementRatio)
                Dim pqOffset As Double
                Dim pqMode As Integer = BinaryResources.GetInt(1)
                Dim pqFactor As Double = BinaryResources.GetDouble(82)
                Dim pqFlag As Boolean = BinaryResources.GetInt(0) <> 0
                Dim pqOption As Integer = BinaryResources.GetInt(1)
                ' Only footings treated as a pile raft get a PQ response. Any exception raised
                ' inside the Try is caught and dropped, so the per-pile setup and analyses below
                ' still run.
                If footingData.TreatAsPileRaft Then
                    Try
                        Dim pqCurve As MOD_HelicalPileResults.PYresponse = settlement.SetPQresponse(footingData, BinaryResources.GetInt(1), footingData.CenterX, footingData.CenterY, soilLayers, pqOffset, pqFactor, section, pqFlag, pqOption, pqMode, BinaryResources.GetInt(42))
                        Dim pressureFlag As Boolean = BinaryResources.GetInt(1) <> 0
                        ' pressureFlag starts from one lookup and is set from another as soon as
                        ' any P value differs from the reference value. The resize below runs only
                        ' when the final flag is False.
                        For i As Integer = BinaryResources.GetInt(1) To pqCurve.P.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                            If pqCurve.P(i) <> BinaryResources.GetDouble(8) Then
                                pressureFlag = BinaryResources.GetInt(0) <> 0
                            End If
                        Next
                        If Not pressureFlag Then
                            ' ReDim without Preserve discards the values SetPQresponse returned. P
                            ' and y get the same new length and one matching index is set in each,
                            ' so the two arrays stay paired.
                            ReDim pqCurve.P(BinaryResources.GetInt(2) - 1)
                            ReDim pqCurve.y(BinaryResources.GetInt(2) - 1)
                            pqCurve.P(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(426)
                            pqCurve.y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(9)
                        End If
                    Catch ex As Exception
                        lastPile = lastPile
                    End Try
                End If
                ' One entry is appended to loadGroups, loadCombinations, supports and
                ' analysisSettings on every pass of the pile loop, in pile order. Later code reads
                ' them back by pileIndex, so each list must stay aligned with footingData.Piles.
                Dim analysisSettings As New List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
                Dim loadCombinations As New List(Of SummaryTableBuilder.LoadCalculator)
                Dim loadGroups As New List(Of Loads.LoadGroup)
                Dim supports As New List(Of MOD_Helical.Helical_Pile)
                For pileIndex As Integer = BinaryResources.GetInt(1) To footingData.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ' The tip plate's per-stage storage is resized before Analyze writes stage
                    ' values into it.
                    footingData.Piles(pileIndex).Element.MyRes.MyTipPlate.RedimStages(nStagesRedim)
                    Dim profile As PileProfileModule.AnalysisProfile = Nothing
                    If useProfiles Then
                        ' The profile is chosen by the pile's install method, using
                        ' project.GeneralInfo. When no profile applies, the result is Nothing.
                        profile = PileProfileModule.AnalysisProfile.ReturnApplicableAnalysisProfile(footingData.Piles(pileIndex).Element.MyPile.PileInstallMethod, PileProfileModule.PileAnalysisProfiles, project.GeneralInfo)
                    End If
                    ' When the test holds, a fresh profile replaces any match found above. Its
                    ' options are copied from the GeneralInfo of the stage selected by the lookup,
                    ' and its method list holds only this pile's install method.
                    If If(useProfiles, 1, 0) = BinaryResources.GetInt(1) Or profile Is Nothing Then
                        profile = New PileProfileModule.AnalysisProfile(section.ProjectInfo)
                        profile.Options = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(section.ProjectInfo)
                        profile.MethodCodes.Add(footingData.Piles(pileIndex).Element.MyPile.PileInstallMethod)
                        section.Stages(BinaryResources.GetInt(1)).GeneralInfo.CopyTo(profile.Options)
                    End If
                    ' These overrides act on whichever profile object was chosen. Head fixity
                    ' always follows the footing's PilesAreFixed, whatever the profile said.
                    profile.Options.LateralAssume.AnalysisType = BinaryResources.GetInt(1)
                    profile.Options.LateralAssume.HeadIsFixedForRotation = footingData.PilesAreFixed
                    profile.Options.LateralAssume.SetDefaultDX(section.ProjectInfo)
                    profile.Options.PerformSettlementAnalysis = BinaryResources.GetInt(0) <> 0
                    loadGroups.Add(New Loads.LoadGroup)
                    ' AddLoad sizes the new group for nStages before CalculateAllLoadsAllStages
                    ' fills every stage from the section.
                    loadGroups(pileIndex).AddLoad(nStages)
                    loadGroups(pileIndex).CalculateAllLoadsAllStages(section, -1)
                    loadCombinations.Add(New SummaryTableBuilder.LoadCalculator)
                    Dim support As New MOD_Helical.Helical_Pile
                    ' The pile is passed both as the instance and as the source, so its data is
                    ' copied into the new support object.
                    footingData.Piles(pileIndex).Element.MyPile.CopySupport(footingData.Piles(pileIndex).Element.MyPile, support, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                    ' The footing base elevation is assigned to support.Z once for each entry in
                    ' support.Li, and every pass writes the same value.
                    For k As Integer = BinaryResources.GetInt(1) To support.Li.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        support.Z = footingData.BaseElevation
                    Next
                    supports.Add(support)
                    analysisSettings.Add(profile.Options)
                    ' The pile's input arrays are resized to nStages before Analyze reads and
                    ' writes per-stage input.
                    footingData.Piles(pileIndex).Element.MyPile.Redim_InputDataNstages(nStages, BinaryResources.GetInt(0) <> 0)
                Next
                ' One analyzer instance processes every pile in turn.
                Dim analyzer As New PileAnalyzer
                MOD_PileSettlementAnalysis.EnableLateralPileAnalysis = BinaryResources.GetInt(1) <> 0
                If footingData.Piles.Count > BinaryResources.GetInt(0) Then
                    For pileIndex As Integer = BinaryResources.GetInt(1) To footingData.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        ' Every pile gets the same IsNotRedundant value. The loop runs only when
                        ' the pile count passes the guard above.
                        footingData.Piles(pileIndex).Element.MyPile.IsNotRedundant = BinaryResources.GetInt(0) <> 0
                    Next
                End If
                For pileIndex As Integer = BinaryResources.GetInt(1) To footingData.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Dim plateCount As Integer = footingData.Piles(pileIndex).Element.nPlates()
                    ' The result arrays are sized for both the stage count and this pile's number
                    ' of helical plates.
                    footingData.Piles(pileIndex).Element.MyRes.Redim_ResultsNstages(nStages, BinaryResources.GetInt(1) <> 0, plateCount)
                    For stageIndex As Integer = BinaryResources.GetInt(1) To nStages Step BinaryResources.GetInt(0)
                        ' Each pile's per-stage activity is copied from the footing, so a stage
                        ' that is inactive for the footing is inactive for every pile.
                        footingData.Piles(pileIndex).Element.MyRes.IsActive(stageIndex) = footingData.IsActive(stageIndex)
                    Next
                    ' The boring used for this pile is taken at the pile's X coordinate.
                    Dim pileBoring As BoringHelpers.Boring = section.BoringAtX(footingData.Piles(pileIndex).Element.X(), BinaryResources.GetInt(1), soilLayers)
                    ' The list has one entry per stage, built fresh for this pile. It is indexed
                    ' by stageIndex in the resize loop below, so it must cover every stage in that
                    ' loop.
                    Dim stageAssumptions As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings) = SetPileGroupHelicalAssumptionsListForFTpile(footingData.Piles(pileIndex), footingData, section, useProfiles)
                    ' Only this pile's element of each interaction array is passed, through its
                    ' Values. Analyze writes into this pile's MyRes and its own load group and
                    ' calculator.
                    analyzer.Analyze(project, soilLayers, section, analysisMode, footingData.Piles(pileIndex).Element.MyPile, stageAssumptions, footingData.Piles(pileIndex).Element.MyRes, pileBoring, loadGroups(pileIndex), loadCombinations(pileIndex), BinaryResources.GetInt(0) <> 0, lateralSeriesA(pileIndex).Values, lateralSeriesB(pileIndex).Values, lateralSeriesC(pileIndex).Values, axialSeriesB(pileIndex).Values, axialSeriesA(pileIndex).Values)
                    ' These lines overwrite the critical lateral combination values that Analyze
                    ' left for this pile with the reference value.
                    footingData.Piles(pileIndex).Element.MyRes.LateralCritical_COMB.DX = BinaryResources.GetDouble(8)
                    footingData.Piles(pileIndex).Element.MyRes.LateralCritical_COMB.M = BinaryResources.GetDouble(8)
                    footingData.Piles(pileIndex).Element.MyRes.LateralCritical_COMB.Fx = BinaryResources.GetDouble(8)
                    ' ReDim Preserve keeps the existing stage results while setting the array
                    ' length from nStages.
                    ReDim Preserve footingData.Piles(pileIndex).Element.MyRes.LateralPY(nStages + BinaryResources.GetInt(0) - 1)
                    For stageIndex As Integer = BinaryResources.GetInt(1) To nStages Step BinaryResources.GetInt(0)
                        ' Both LateralPY and LateralPY_YY are resized for each stage, using that
                        ' stage's own assumptions.
                        footingData.Piles(pileIndex).Element.MyRes.Redim_LateralStageResults(footingData.Piles(pileIndex).Element.MyRes.LateralPY(stageIndex), stageAssumptions(stageIndex))
                        footingData.Piles(pileIndex).Element.MyRes.Redim_LateralStageResults(footingData.Piles(pileIndex).Element.MyRes.LateralPY_YY(stageIndex), stageAssumptions(stageIndex))
                    Next
                Next
                MOD_PileSettlementAnalysis.EnableLateralPileAnalysis = BinaryResources.GetInt(0) <> 0
            End If
        End Sub

        ''' <summary>
        ''' Same per-pile setup as RunPrerequisitesForFEM, then builds the finite-element group
        ''' model for the one given stage. Stage-sized storage and PileSprings are reset only when
        ''' stage is 0. A sequence of calls must therefore start at stage 0, and later stages reuse
        ''' those arrays and add to them. The model counters are passed by reference through to
        ''' PerformPYAnalysisPilegroupLORNETIA.
        ''' </summary>
        Public Sub CreateModelLORNETIA(ByRef modelName As String, ByRef stage As Integer, ByRef rootNode As HelixPile.NodeLORNETIA, ByRef footingData As FootingModule.Footing, ByRef section As SummaryTableBuilder.DesignSection, ByRef analysisMode As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef useProfiles As Boolean, ByRef modelCounter1 As Integer, ByRef modelCounter2 As Integer, ByRef modelCounter3 As Integer, ByRef modelCounter4 As Integer, ByRef modelCounter5 As Integer, ByRef project As CountryLookup.ProjectModel)
            ' Unlike the stage-0 guards below, the interaction series, load groups and per-pile
            ' analyses are recomputed on every call, whatever the stage.
            Dim nStages As Integer = section.GetNumberOfStages
            Dim nStagesRedim As Integer = section.GetNumberOfStages
            Dim lastPile As Integer = footingData.Piles.Count - BinaryResources.GetInt(0)
            If lastPile >= BinaryResources.GetInt(1) Then
                Dim lateralFactor1 As Double = BinaryResources.GetDouble(16)
                Dim lateralFactor2 As Double = BinaryResources.GetDouble(1)
                Dim lateralFactor3 As Double = BinaryResources.GetDouble(383)
                Dim lateralFactor4 As Double = BinaryResources.GetDouble(92)
                Dim lateralSeriesA As LoadAnalysis.LoadSeries() = New LoadAnalysis.LoadSeries(lastPile + BinaryResources.GetInt(0) - 1) {}
                Dim lateralSeriesB As LoadAnalysis.LoadSeries() = New LoadAnalysis.LoadSeries(lastPile + BinaryResources.GetInt(0) - 1) {}
                Dim lateralSeriesC As LoadAnalysis.LoadSeries() = New LoadAnalysis.LoadSeries(lastPile + BinaryResources.GetInt(0) - 1) {}
                CalculatePXPYlateralInteractionFactors(footingData, lateralSeriesB, lateralSeriesC, lateralSeriesA, nStages, lateralFactor4, lateralFactor1, lateralFactor2, lateralFactor3, section)
                Dim axialSeriesA As LoadAnalysis.LoadSeries() = New LoadAnalysis.LoadSeries(lastPile + BinaryResources.GetInt(0) - 1) {}
                Dim axialSeriesB As LoadAnalysis.LoadSeries() = New LoadAnalysis.LoadSeries(lastPile + BinaryResources.GetInt(0) - 1) {}
                CalculatePZaxialInteractiorFactors(footingData, axialSeriesA, axialSeriesB, nStages, section, soilLayers, project)
                Dim settlementRatio As Double = BinaryResources.GetDouble(11)
                Dim settlement As New SoilStressUpdater.SettlementCalculator(settlementRatio)
                Dim pqOffset As Double
                Dim pqMode As Integer = BinaryResources.GetInt(1)
                Dim pqFactor As Double = BinaryResources.GetDouble(82)
                Dim pqFlag As Boolean = BinaryResources.GetInt(0) <> 0
                Dim pqOption As Integer = BinaryResources.GetInt(1)
                ' Stays Nothing for footings not treated as a pile raft. If SetPQresponse
                ' throws, the exception is raised again and no model is built.
                Dim pqCurve As MOD_HelicalPileResults.PYresponse = Nothing
                If footingData.TreatAsPileRaft Then
                    Try
                        ' The curve is kept outside the Try so that it can be passed to the group
                        ' model below.
                        pqCurve = settlement.SetPQresponse(footingData, BinaryResources.GetInt(1), footingData.CenterX, footingData.CenterY, soilLayers, pqOffset, pqFactor, section, pqFlag, pqOption, pqMode, BinaryResources.GetInt(42))
                        Dim pressureFlag As Boolean = BinaryResources.GetInt(1) <> 0
                        For i As Integer = BinaryResources.GetInt(1) To pqCurve.P.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                            If pqCurve.P(i) <> BinaryResources.GetDouble(8) Then
                                pressureFlag = BinaryResources.GetInt(0) <> 0
                            End If
                        Next
                        If Not pressureFlag Then
                            ' If the scan leaves the flag False, the returned values are replaced
                            ' by a pair of same-length arrays with one set index.
                            ReDim pqCurve.P(BinaryResources.GetInt(2) - 1)
                            ReDim pqCurve.y(BinaryResources.GetInt(2) - 1)
                            pqCurve.P(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(426)
                            pqCurve.y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(9)
                        End If
                    Catch ex As Exception
                        Throw
                    End Try
                End If
                Dim analysisSettings As New List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
                Dim loadCombinations As New List(Of SummaryTableBuilder.LoadCalculator)
                Dim loadGroups As New List(Of Loads.LoadGroup)
                Dim supports As New List(Of MOD_Helical.Helical_Pile)
                For pileIndex As Integer = BinaryResources.GetInt(1) To footingData.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If stage = 0 Then
                        footingData.Piles(pileIndex).Element.MyRes.MyTipPlate.RedimStages(nStagesRedim)
                    End If
                    Dim profile As PileProfileModule.AnalysisProfile = Nothing
                    If useProfiles Then
                        profile = PileProfileModule.AnalysisProfile.ReturnApplicableAnalysisProfile(footingData.Piles(pileIndex).Element.MyPile.PileInstallMethod, PileProfileModule.PileAnalysisProfiles, project.GeneralInfo)
                    End If
                    If If(useProfiles, 1, 0) = BinaryResources.GetInt(1) Or profile Is Nothing Then
                        profile = New PileProfileModule.AnalysisProfile(section.ProjectInfo)
                        profile.Options = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(section.ProjectInfo)
                        profile.MethodCodes.Add(footingData.Piles(pileIndex).Element.MyPile.PileInstallMethod)
                        section.Stages(BinaryResources.GetInt(1)).GeneralInfo.CopyTo(profile.Options)
                    End If
                    profile.Options.LateralAssume.AnalysisType = BinaryResources.GetInt(1)
                    profile.Options.LateralAssume.HeadIsFixedForRotation = footingData.PilesAreFixed
                    profile.Options.LateralAssume.SetDefaultDX(section.ProjectInfo)
                    profile.Options.PerformSettlementAnalysis = BinaryResources.GetInt(0) <> 0
                    loadGroups.Add(New Loads.LoadGroup)
                    loadGroups(pileIndex).AddLoad(nStages)
                    ' Loads are recalculated for all stages on every call, not only for the stage
                    ' being modelled.
                    loadGroups(pileIndex).CalculateAllLoadsAllStages(section, -1)
                    loadCombinations.Add(New SummaryTableBuilder.LoadCalculator)
                    Dim support As New MOD_Helical.Helical_Pile
                    footingData.Piles(pileIndex).Element.MyPile.CopySupport(footingData.Piles(pileIndex).Element.MyPile, support, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                    For k As Integer = BinaryResources.GetInt(1) To support.Li.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        support.Z = footingData.BaseElevation
                    Next
                    supports.Add(support)
                    analysisSettings.Add(profile.Options)
                    If stage = 0 Then
                        footingData.Piles(pileIndex).Element.MyPile.Redim_InputDataNstages(nStages, BinaryResources.GetInt(0) <> 0)
                    End If
                Next
                Dim analyzer As New PileAnalyzer
                MOD_PileSettlementAnalysis.EnableLateralPileAnalysis = BinaryResources.GetInt(1) <> 0
                For pileIndex As Integer = BinaryResources.GetInt(1) To footingData.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Dim plateCount As Integer = footingData.Piles(pileIndex).Element.nPlates()
                    If stage = 0 Then
                        footingData.Piles(pileIndex).Element.MyRes.Redim_ResultsNstages(nStages, BinaryResources.GetInt(1) <> 0, plateCount)
                    End If
                    For stageIndex As Integer = BinaryResources.GetInt(1) To nStages Step BinaryResources.GetInt(0)
                        ' Stage activity is copied for all stages on every call, not only at stage
                        ' 0.
                        footingData.Piles(pileIndex).Element.MyRes.IsActive(stageIndex) = footingData.IsActive(stageIndex)
                    Next
                    Dim pileBoring As BoringHelpers.Boring = section.BoringAtX(footingData.Piles(pileIndex).Element.X(), BinaryResources.GetInt(1), soilLayers)
                    Dim stageAssumptions As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings) = SetPileGroupHelicalAssumptionsListForFTpile(footingData.Piles(pileIndex), footingData, section, useProfiles)
                    ' Analyze runs for every pile even when this stage is inactive, because the
                    ' IsActive check comes only after this loop.
                    analyzer.Analyze(project, soilLayers, section, analysisMode, footingData.Piles(pileIndex).Element.MyPile, stageAssumptions, footingData.Piles(pileIndex).Element.MyRes, pileBoring, loadGroups(pileIndex), loadCombinations(pileIndex), BinaryResources.GetInt(0) <> 0, lateralSeriesA(pileIndex).Values, lateralSeriesB(pileIndex).Values, lateralSeriesC(pileIndex).Values, axialSeriesB(pileIndex).Values, axialSeriesA(pileIndex).Values)
                    footingData.Piles(pileIndex).Element.MyRes.LateralCritical_COMB.DX = BinaryResources.GetDouble(8)
                    footingData.Piles(pileIndex).Element.MyRes.LateralCritical_COMB.M = BinaryResources.GetDouble(8)
                    footingData.Piles(pileIndex).Element.MyRes.LateralCritical_COMB.Fx = BinaryResources.GetDouble(8)
                    If stage = 0 Then
                        ReDim Preserve footingData.Piles(pileIndex).Element.MyRes.LateralPY(nStages + BinaryResources.GetInt(0) - 1)
                    End If
                    For stageIndex As Integer = BinaryResources.GetInt(1) To nStages Step BinaryResources.GetInt(0)
                        If stage = 0 Then
                            footingData.Piles(pileIndex).Element.MyRes.Redim_LateralStageResults(footingData.Piles(pileIndex).Element.MyRes.LateralPY(stageIndex), stageAssumptions(stageIndex))
                        End If
                        If stage = 0 Then
                            footingData.Piles(pileIndex).Element.MyRes.Redim_LateralStageResults(footingData.Piles(pileIndex).Element.MyRes.LateralPY_YY(stageIndex), stageAssumptions(stageIndex))
                        End If
                    Next
                Next
                MOD_PileSettlementAnalysis.EnableLateralPileAnalysis = BinaryResources.GetInt(0) <> 0
                If stage = 0 Then
                    footingData.PileSprings.Clear()
                End If
                If stage = 0 Then
                    footingData.PileSprings.Add(New DeformationPlotHelpers.DeformationPlot)
                End If
                ' The group model is built only for active stages. An inactive stage still has its
                ' per-pile analyses run above.
                If footingData.IsActive(stage) Then
                    Dim stageSettings As New List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
                    ' The list holds one settings entry per pile for this stage, in pile order, to
                    ' match loadGroups and loadCombinations.
                    stageSettings = SetPileGroupHelicalAssumptionsListForFTstage(stage, footingData, section, useProfiles)
                    ' pqCurve is Nothing here unless the footing is a pile raft. Every interaction
                    ' array is passed whole, with one element per pile, and the five counters can
                    ' be updated through ByRef.
                    analyzer.PerformPYAnalysisPilegroupLORNETIA(footingData, modelName, stage, rootNode, BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0, section, footingData.Piles, stageSettings, loadGroups, loadCombinations, lateralSeriesA, axialSeriesA, axialSeriesB, lateralSeriesB, lateralSeriesC, pqCurve, soilLayers, settlement, pqFactor, pqFlag, pqOption, pqMode, modelCounter1, modelCounter2, modelCounter3, modelCounter4, modelCounter5, project)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Post-processes the group results in a fixed order: combined displacement and combined
        ''' moment for every stage, then cap results and checks, 3D graph cap values, the critical
        ''' lateral summary, and finally the critical axial summary built from
        ''' footingData.PileSprings, which CreateModelLORNETIA clears and seeds at stage 0.
        ''' </summary>
        Public Sub designFootingLORNETIA(ByRef footingData As FootingModule.Footing, ByRef section As SummaryTableBuilder.DesignSection, ByRef useProfiles As Boolean, ByRef project As CountryLookup.ProjectModel)
            SetPileCombinedDXallStages(footingData.Piles)
            SetCombinedMomentsAllStages(footingData.Piles)
            CalculatePileCapsAndChecksAllStages(footingData, section, useProfiles, BinaryResources.GetInt(0) <> 0, project)
            Set3DgraphCapResults(footingData)
            SummarizeCriticalLateralPileResultsFooting(footingData)
            SetCriticalSummaryResults(footingData.RES.Axial, footingData.PileSprings)
        End Sub

        ''' <summary>
        ''' Adds wave trap loads to each pile's load calculator for one stage, only when the stage's
        ''' wave design method or flood calculation mode exceeds the lookup threshold. VB's Or
        ''' evaluates both comparisons. Segments are appended rather than replaced, so a second call
        ''' for the same stage adds them again. combinations must hold an entry at every pile index.
        ''' </summary>
        Public Sub SetTrapLoadsForPileWavesGroupAnalysis(ByRef footingData As FootingModule.Footing, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef combinations As List(Of SummaryTableBuilder.LoadCalculator))
            If section.Stages(stage).WaveSettings.DesignMethod > BinaryResources.GetInt(1) Or section.Stages(stage).FloodSettings.CalculationMode > BinaryResources.GetInt(1) Then
                For pileIndex As Integer = BinaryResources.GetInt(1) To footingData.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ' The trap load is built from this pile's stress points for the given stage,
                    ' together with the pile and the section.
                    Dim trapLoads As SummaryTableBuilder.LoadCalculator = GenerateWaveTrapLoadForLateralAnalysis(footingData.Piles(pileIndex).Element.MyRes.StressPoints(stage), footingData.Piles(pileIndex).Element.MyPile, section, stage)
                    combinations(pileIndex).Segments.AddRange(trapLoads.Segments)
                    combinations(pileIndex).StageSegments.AddRange(trapLoads.StageSegments)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Builds one settings object per stage for a single pile, so callers index the result by
        ''' stage. Every entry is a new object copied from that stage's GeneralInfo, with lateral
        ''' type, head fixity from PilesAreFixed, and the settlement and depth flags forced. The
        ''' profile lookup here passes section.ProjectInfo, while the per-pile setup in the callers
        ''' passes project.GeneralInfo.
        ''' </summary>
        Public Function SetPileGroupHelicalAssumptionsListForFTpile(ByRef pile As FootingModule.FootingPile, ByRef footingData As FootingModule.Footing, ByRef section As SummaryTableBuilder.DesignSection, ByRef useProfiles As Boolean) As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            Dim result As New List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            Dim profile As PileProfileModule.AnalysisProfile = Nothing
            If useProfiles Then profile = PileProfileModule.AnalysisProfile.ReturnApplicableAnalysisProfile(pile.Element.MyPile.PileInstallMethod, PileProfileModule.PileAnalysisProfiles, section.ProjectInfo)
            If profile IsNot Nothing Then
                ' This branch runs only when a profile matches the pile's install method;
                ' otherwise the stage settings are used below.
                ' These overrides change profile.Options only. The per-stage settings receive just
                ' the bearing capacity, shaft friction, adhesion and DfrCurrent values copied
                ' below.
                profile.Options.LateralAssume.AnalysisType = BinaryResources.GetInt(1)
                profile.Options.LateralAssume.HeadIsFixedForRotation = footingData.PilesAreFixed
                profile.Options.LateralAssume.SetDefaultDX(section.ProjectInfo)
                profile.Options.PerformSettlementAnalysis = BinaryResources.GetInt(0) <> 0
                ' The loop runs from the lookup start index up to GetNumberOfStages, adding one
                ' entry per pass in stage order.
                For stageIndex As Integer = BinaryResources.GetInt(1) To section.GetNumberOfStages Step BinaryResources.GetInt(0)
                    Dim stageSettings As New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(section.ProjectInfo)
                    section.Stages(stageIndex).GeneralInfo.CopyTo(stageSettings)
                    stageSettings.LateralAssume.AnalysisType = BinaryResources.GetInt(1)
                    stageSettings.LateralAssume.HeadIsFixedForRotation = footingData.PilesAreFixed
                    stageSettings.PerformSettlementAnalysis = BinaryResources.GetInt(0) <> 0
                    stageSettings.BearingCapacityFormulation = profile.Options.BearingCapacityFormulation
                    stageSettings.Shaft_Friction_Method = profile.Options.Shaft_Friction_Method
                    stageSettings.MyTB.Adhesion_Mode = profile.Options.MyTB.Adhesion_Mode
                    stageSettings.PerformDepthAnalysis = BinaryResources.GetInt(1) <> 0
                    stageSettings.LateralAssume.IgnoreWaveLoads = BinaryResources.GetInt(0) <> 0
                    ' The profile's DFRC replaces the value copied from GeneralInfo only when it
                    ' is above the reference value. Otherwise the stage keeps its own value.
                    If profile.Options.DFRC > BinaryResources.GetDouble(8) Then
                        stageSettings.DFRC = profile.Options.DFRC
                    End If
                    result.Add(stageSettings)
                Next
            Else
                ' With profiles off or no matching profile, each stage keeps the formulation,
                ' friction method, adhesion mode and DFRC copied from its own GeneralInfo.
                For stageIndex As Integer = BinaryResources.GetInt(1) To section.GetNumberOfStages Step BinaryResources.GetInt(0)
                    Dim stageSettings As New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(section.ProjectInfo)
                    section.Stages(stageIndex).GeneralInfo.CopyTo(stageSettings)
                    stageSettings.LateralAssume.AnalysisType = BinaryResources.GetInt(1)
                    stageSettings.LateralAssume.HeadIsFixedForRotation = footingData.PilesAreFixed
                    stageSettings.LateralAssume.IgnoreWaveLoads = BinaryResources.GetInt(0) <> 0
                    stageSettings.PerformSettlementAnalysis = BinaryResources.GetInt(0) <> 0
                    stageSettings.PerformDepthAnalysis = BinaryResources.GetInt(1) <> 0
                    result.Add(stageSettings)
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Builds one settings object per pile for a single stage, so the result is indexed by pile
        ''' in the same order as footingData.Piles. In both branches each entry is a separate copy
        ''' of the stage's GeneralInfo, so editing one pile's entry leaves the others unchanged.
        ''' Unlike the per-pile builder, IgnoreWaveLoads keeps the value copied from the stage.
        ''' </summary>
        Public Function SetPileGroupHelicalAssumptionsListForFTstage(ByRef stage As Integer, ByRef footingData As FootingModule.Footing, ByRef section As SummaryTableBuilder.DesignSection, ByRef useProfiles As Boolean) As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            Dim result As New List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            If useProfiles Then
                For pileIndex As Integer = BinaryResources.GetInt(1) To footingData.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ' A pile whose install method has no applicable profile takes a profile built
                    ' from the stage settings, so it gets the stage's own values.
                    Dim profile As PileProfileModule.AnalysisProfile = PileProfileModule.AnalysisProfile.ReturnApplicableAnalysisProfile(footingData.Piles(pileIndex).Element.MyPile.PileInstallMethod, PileProfileModule.PileAnalysisProfiles, section.ProjectInfo)
                    If profile Is Nothing Then
                        profile = New PileProfileModule.AnalysisProfile(section.ProjectInfo)
                        section.Stages(stage).GeneralInfo.CopyTo(profile.Options)
                    End If
                    profile.Options.LateralAssume.AnalysisType = BinaryResources.GetInt(1)
                    profile.Options.LateralAssume.HeadIsFixedForRotation = footingData.PilesAreFixed
                    profile.Options.LateralAssume.SetDefaultDX(section.ProjectInfo)
                    profile.Options.PerformSettlementAnalysis = BinaryResources.GetInt(0) <> 0
                    Dim stageSettings As New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(section.ProjectInfo)
                    section.Stages(stage).GeneralInfo.CopyTo(stageSettings)
                    stageSettings.LateralAssume.AnalysisType = BinaryResources.GetInt(1)
                    stageSettings.LateralAssume.HeadIsFixedForRotation = footingData.PilesAreFixed
                    stageSettings.PerformSettlementAnalysis = BinaryResources.GetInt(0) <> 0
                    stageSettings.PerformDepthAnalysis = BinaryResources.GetInt(1) <> 0
                    ' From the profile, only the bearing formulation, shaft friction method,
                    ' adhesion mode and, when above the reference value, DFRC reach the per-pile
                    ' settings.
                    stageSettings.BearingCapacityFormulation = profile.Options.BearingCapacityFormulation
                    stageSettings.Shaft_Friction_Method = profile.Options.Shaft_Friction_Method
                    stageSettings.MyTB.Adhesion_Mode = profile.Options.MyTB.Adhesion_Mode
                    If profile.Options.DFRC > BinaryResources.GetDouble(8) Then
                        stageSettings.DFRC = profile.Options.DFRC
                    End If
                    result.Add(stageSettings)
                Next
            Else
                ' With profiles off, every pile receives the same values copied from this stage,
                ' each in its own object.
                For pileIndex As Integer = BinaryResources.GetInt(1) To footingData.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Dim stageSettings As New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(section.ProjectInfo)
                    section.Stages(stage).GeneralInfo.CopyTo(stageSettings)
                    stageSettings.LateralAssume.AnalysisType = BinaryResources.GetInt(1)
                    stageSettings.LateralAssume.HeadIsFixedForRotation = footingData.PilesAreFixed
                    stageSettings.PerformSettlementAnalysis = BinaryResources.GetInt(0) <> 0
                    stageSettings.PerformDepthAnalysis = BinaryResources.GetInt(1) <> 0
                    result.Add(stageSettings)
                Next
            End If
            Return result
        End Function

    End Class

End Module
