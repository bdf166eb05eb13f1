Partial Friend Module PileAnalysisModule4
    Partial Public Class PileAnalyzer
        Public Shared EnableAdvancedChecks As Boolean = False
        ''' <summary>
        ''' Analyze and Analyze_BASE_DeepEX both set this to False when they start and to True once
        ''' capacities, ratios and critical loads exist, so it reads True before the settlement,
        ''' torque and lateral steps run.
        ''' </summary>
        Public IsCalculated As Boolean
        Public Deflections As Double()
        Public Moments As Double()
        Public AxialForces As Double()
        Public Deflections2 As Double()
        ''' <summary>
        ''' When True, Analyze_BASE_DeepEX computes the M-N envelopes, skips settlement, and builds
        ''' lateral results from stress points with FemtoPileresults instead of running per-stage
        ''' lateral analysis.
        ''' </summary>
        Public IsGrouted As Boolean
        ''' <summary>
        ''' Chooses the route in AnalyzeDeepEX: False goes to Analyze_BASE_DeepEX, True goes to
        ''' Analyze_FEM3D_DEEPEX. Inside Analyze_BASE_DeepEX it also takes the stage count from the
        ''' project model and forces the envelope calculation.
        ''' </summary>
        Public AllowableLoads As Boolean = False
        Public SupportElements As HelixPile.supportElement_FEMresults()
        Public SafetyFactor As Double
        Public IsConverged As Boolean = False
        Public StageCount As Integer = 54
        Public LayerCount As Integer = 71
        Public Tolerance As Double
        Public Const ModeNone As Integer = 0
        Public Const ModeLinear As Integer = 1
        Public Const ModeNonlinear As Integer = 2

        ''' <summary>
        ''' Runs the full single-pile sequence. It computes loads, then geotechnical and structural
        ''' capacity, ratios and critical stages, then settlement and optional torque, then a
        ''' lateral run for each active stage, and finally recomputes ratios and critical values.
        ''' py_compression is read only when DeepFNDanalysisMode is 1, and V_envelope and M_envelope
        ''' go only to the non-depth capacity route.
        ''' </summary>
        Public Sub Analyze(ByRef project As CountryLookup.ProjectModel, ByRef soilProf As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection, ByRef PYelements As Integer, ByRef helicalPile As MOD_Helical.Helical_Pile,
                    ByRef pileInfo As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef CalculationResults As MOD_HelicalPileResults.HelicalPileResults, ByRef boringData As BoringHelpers.Boring,
                    ByRef LoadGroup As Loads.LoadGroup, ByRef fmCurrentPile As SummaryTableBuilder.LoadCalculator,
                    ByVal lateralOnly As Boolean, Optional ByVal py_compression As List(Of Double) = Nothing, Optional ByVal py_tension As List(Of Double) = Nothing,
                    Optional ByVal N_envelope As List(Of Double) = Nothing, Optional ByVal V_envelope As List(Of Double) = Nothing, Optional ByVal M_envelope As List(Of Double) = Nothing)

            ' Builds a parallel list of new SoilLayer2 objects and fills each one with CopyTo from
            ' the matching input layer. The capacity, settlement and torque calls below receive
            ' only this list, never soilProf itself.
            Dim old_soilProf As New List(Of EarthPressure.SoilLayer2)
            For CASING_SEGMENT = 0 To soilProf.Count - 1
                old_soilProf.Add(New EarthPressure.SoilLayer2(False))
                soilProf(CASING_SEGMENT).CopyTo(old_soilProf(CASING_SEGMENT), False, False)
            Next
            ' Later loops run from 0 To numberOfStages inclusive, so this value serves as the last
            ' stage index. For example, a value of 3 marks stages 0, 1, 2 and 3.
            Dim numberOfStages As Int32 = designSection.GetNumberOfStages
            ' Held False through the capacity and ratio steps and set True only after
            ' DetermineCriticalLoadsAndStages below.
            IsCalculated = False

            ExamineNonHelicalMaterialIndexes()

            'ESTABLISH WATER STRESS CASE
            For i As Integer = 0 To designSection.Walls.Count - 1
                ' A wall whose groundwater height exactly equals the value from
                ' BinaryResources.GetDouble(8) gets the height returned by WaterSetDensity for the
                ' project info. This must happen before CalculateAllLoadsAllStages so the loads
                ' use the replaced height.
                If designSection.Walls(i).GroundWater.Height = BinaryResources.GetDouble(8) Then
                    designSection.Walls(i).GroundWater.Height = FlowBoundaryHelpers.WaterSetDensity(0, designSection.ProjectInfo)
                End If
            Next
            'CALCULATE LOADS ON EACH PILE
            LoadGroup.CalculateAllLoadsAllStages(designSection, -1)
            'INITIALIZE LOADINGS: ASSIGN CRITICAL VALUES
            InitializeResultsetc(helicalPile, CalculationResults, designSection)
            ' Always True in this method; the same flag goes to the capacity, depth-analysis and
            ' settlement routines.
            Dim neglect_z_axial As Boolean = True

            ' Only the first settings entry decides whether every stage uses the depth-analysis
            ' route or the standard capacity route.
            If pileInfo(0).PerformDepthAnalysis = False Then
                FileUtilities.DefaultLog.WriteMSG("Pile Capacity Calculation------------------------------------------------------------------------------------------------------------------")
                ' The standard route receives the envelopes and the project model but no load
                ' group or load calculator. The final True is the same literal that
                ' Analyze_BASE_DeepEX passes.
                CalculateSupportCapacities(designSection, helicalPile, old_soilProf, CalculationResults.MyXML, CalculationResults, boringData, numberOfStages, pileInfo, lateralOnly, V_envelope, M_envelope, project, neglect_z_axial, True)
            Else
                FileUtilities.DefaultLog.WriteMSG("Pile Capacity Calculation Depth Analysis------------------------------------------------------------------------------------------------------------------")
                ' The depth route also receives LoadGroup and fmCurrentPile, because loads already
                ' exist from CalculateAllLoadsAllStages above.
                CalculateSupportCapacitiesDepthAnalysis(designSection, helicalPile, old_soilProf, CalculationResults.MyXML, CalculationResults, boringData, numberOfStages, pileInfo, LoadGroup, lateralOnly, project, fmCurrentPile, neglect_z_axial)
            End If
            'CALCULATE SUPPORT STRUCTURAL CAPACITY
            If helicalPile.IsHelical Then
                FileUtilities.DefaultLog.WriteMSG("Pile Structural Capacity Calculation------------------------------------------------------------------------------------------------------------------")
                ' Runs only for helical piles and takes its anchor data from
                ' CountryLookup.HelicalAnchors(). The DeepEX path uses
                ' deepex_settings.ExtraSettings in this position.
                CalculateStructuralCapAllStages(helicalPile, designSection, CountryLookup.HelicalAnchors(), CalculationResults, LoadGroup, pileInfo)
            End If
            'CALCULATE RATIOS AND PASS DOWN CASING DATA TO INPUT

            FileUtilities.DefaultLog.WriteMSG("Calculate Ratios and pass loads to input data--------------------------------------------------------------------------------------------")
            ' First ratio pass with the flag False, using capacities only. The same call runs
            ' again with True after the lateral stage runs.
            CalculateRatiosAndPassLoads(LoadGroup, CalculationResults.MyXML, designSection, False, helicalPile, CalculationResults, pileInfo, fmCurrentPile)

            FileUtilities.DefaultLog.WriteMSG("Determine critical loads and stages so far-----------------------------------------------------------------------------------------------")
            ' Gives interim critical loads and stages. The settlement step after it relies on
            ' them, and the last line of the method repeats the call once lateral results exist.
            CalculationResults.DetermineCriticalLoadsAndStages()
            'ESTABLISH/UPDATE SUPPORT CAPACITY: Ult, Service

            IsCalculated = True
            ' Every stage from 0 through numberOfStages is flagged as calculated before settlement
            ' and lateral analysis, so Stages must hold at least numberOfStages + 1 entries.
            For i = 0 To numberOfStages
                designSection.Stages(i).IsCalculated = True
            Next
            FileUtilities.DefaultLog.WriteMSG("HELICAL SETTLEMENT ANALYSIS-----------------------------------------------------------------------------------------------------------------")
            ' Settlement runs after the critical loads are known. Its critical values are then
            ' passed back to the design section, and the P-Y response stress ratios are set from
            ' them.
            PerformSettlementAnalysis(old_soilProf, helicalPile, designSection, pileInfo, CalculationResults, neglect_z_axial, project)
            SettlementAnalysis_PassCriticalValuesToDS(CalculationResults, pileInfo)
            SetStressRatios_PYresponseList(designSection, CalculationResults, LoadGroup)

            ' Set before the lateral loop, whether or not any stage ends up running lateral
            ' analysis.
            CalculationResults.HasFEM = True

            ' Torque runs only for helical piles with a non-negative torque factor profile and
            ' torque analysis enabled on the first settings entry. Both sides of And are always
            ' evaluated.
            If helicalPile.IsHelical AndAlso (pileInfo(0).TorqueFactorProfile >= 0 And pileInfo(0).PerformTorqueAnalysis) Then
                'EXPECTED INSTALLATION TORQUE
                FileUtilities.DefaultLog.WriteMSG("Calculating Average Expected Installation Torque and integrating FINAL capacity values-------------------------------------------------")
                CalculateInstallationTorqueDepthAnalysis(designSection, old_soilProf, helicalPile, pileInfo(0), CalculationResults, lateralOnly, project, fmCurrentPile)
            End If
            ' Wave and flow pressures are computed for all stages before the per-stage loop below
            ' builds wave-trap loads from the stress points.
            CalculateWaveAndFlowPressuresForAllStagesSinglePile(designSection, helicalPile, CalculationResults)

            ' Always True here and passed unchanged to every PerformLateralAnalysisOneStage call
            ' in the loop.
            Dim FEMpileActive As Boolean = True
            ' The index j addresses IsActive, pileInfo, LateralPY, LateralPY_YY, StressPoints and
            ' Stages together, so each of those needs an entry for every index of IsActive.
            For j = 0 To CalculationResults.IsActive.GetUpperBound(0)
                ' A fresh soil code set is reset and then filled for stage j. Its Cases(0).F_RES
                ' is the value handed to each lateral run of that stage.
                Dim layer_temp_user_code As New SoilCodeDefaults.SoilCodeSet
                SoilCodeDefaults.Reset_SoilCode(layer_temp_user_code)
                designSection.Return_TempUserCode(j, designSection.Return_UserCodeIndex(), layer_temp_user_code)
                ' Both lateral result sets are resized for every stage, including inactive ones
                ' and ones skipped by IgnoreLateralAnalysisSinglepiles.
                CalculationResults.Redim_LateralStageResults(CalculationResults.LateralPY(j), pileInfo(j))
                CalculationResults.Redim_LateralStageResults(CalculationResults.LateralPY_YY(j), pileInfo(j))

                Dim DD_load As SummaryTableBuilder.LoadCalculator
                Dim waveTrapLoad As SummaryTableBuilder.LoadCalculator

                ' Down-drag, wave loads and lateral runs happen only for active stages whose
                ' settings do not ask to ignore single-pile lateral analysis.
                If CalculationResults.IsActive(j) AndAlso Not pileInfo(j).LateralAssume.IgnoreLateralAnalysisSinglepiles Then
                    ' Starts at -1 for each stage and is handed to both down-drag generation and
                    ' the lateral runs of that stage.
                    Dim firstAltFloodStageRan As Integer = -1
                    ' An ANALYSIS_TYPE above 0 turns on down-drag. Shaft resistance is first
                    ' passed into the stress points, and down-drag loads are then generated from
                    ' those same points.
                    If pileInfo(j).DownDragSettings.ANALYSIS_TYPE > 0 Then

                        DD_load = New SummaryTableBuilder.LoadCalculator
                        'MATCH DOWNDRAG PROFILE WITH SHAFT RESISTANCE
                        DownDragModule.DownDragLoadCalculator.PassDownDragFromShaftResistance(CalculationResults.StressPoints(j))
                        DD_load = DownDragModule.DownDragLoadCalculator.GenerateDownDragLoads(pileInfo(j).DownDragSettings,
                                                                                            CalculationResults.StressPoints(j),
                                                                                            True,
                                                                                            firstAltFloodStageRan,
                                                                                            CalculationResults,
                                                                                            j,
                                                                                            Me,
                                                                                            designSection,
                                                                                            helicalPile,
                                                                                            pileInfo(j),
                                                                                            LoadGroup,
                                                                                            fmCurrentPile,
                                                                                            layer_temp_user_code,
                                                                                            project)

                    End If

                    ' A wave design method or flood calculation mode above 0 triggers a wave-trap
                    ' load built from this stage's stress points.
                    If designSection.Stages(j).WaveSettings.DesignMethod > 0 Or designSection.Stages(j).FloodSettings.CalculationMode > 0 Then
                        waveTrapLoad = GenerateWaveTrapLoadForLateralAnalysis(CalculationResults.StressPoints(j), helicalPile, designSection, j)
                    End If

                    ' A shared switch in MOD_PileSettlementAnalysis gates the lateral run here and
                    ' the final structural and ratio pass after the loop.
                    If MOD_PileSettlementAnalysis.EnableLateralPileAnalysis Then
                        FileUtilities.DefaultLog.WriteMSG("Run Lateral Analysis Stage------------------------------------------------------------------------------------------------------------------" & j)
                        ' The analysis type is saved here and written back after the runs, so the
                        ' value after this block matches the one read here whatever the runs leave
                        ' in it.
                        Dim enm_MethodType As Integer = pileInfo(j).LateralAssume.AnalysisType
                        FileUtilities.DefaultLog.WriteMSG("For FEM analysis, running stages with setting: PYdefinitionType = ")
                        ' P-Y factors are adjusted only in deep foundation analysis mode 1.
                        ' py_compression can still be Nothing here, since it is optional.
                        If designSection.DeepFNDanalysisMode = 1 Then
                            AdjustPYfactorsForLatAnalysis(py_compression, pileInfo(j), j, helicalPile.GetLength)
                        End If

                        ' Type 1 gets two runs. The first uses method 1 with both flags False, and
                        ' the second is a method 0 run with both flags True. Any other type gets a
                        ' single run with its own type and both flags True.
                        If pileInfo(j).LateralAssume.AnalysisType = 1 Then
                            FileUtilities.DefaultLog.WriteMSG("Code not set up completely yet-- running original pier/pile methodolgies")
                            PerformLateralAnalysisOneStage(j, 1, False, designSection, helicalPile, pileInfo(j), CalculationResults, LoadGroup, fmCurrentPile, layer_temp_user_code.Cases(0).F_RES, DD_load, firstAltFloodStageRan, False, waveTrapLoad, project, FEMpileActive, 0)

                            'HERE PERFORM A FULL PILE FEM ANALYSIS
                            FileUtilities.DefaultLog.WriteMSG("FEM PILE RUN - running as pure pile with optimized P-Y elements")
                            PerformLateralAnalysisOneStage(j, 0, True, designSection, helicalPile, pileInfo(j), CalculationResults, LoadGroup, fmCurrentPile, layer_temp_user_code.Cases(0).F_RES, DD_load, firstAltFloodStageRan, True, waveTrapLoad, project, FEMpileActive, 0)
                        Else
                            FileUtilities.DefaultLog.WriteMSG("FEM PILE RUN - running as pure pile with optimized P-Y elements")
                            PerformLateralAnalysisOneStage(j, pileInfo(j).LateralAssume.AnalysisType, True, designSection, helicalPile, pileInfo(j), CalculationResults, LoadGroup, fmCurrentPile, layer_temp_user_code.Cases(0).F_RES, DD_load, firstAltFloodStageRan, True, waveTrapLoad, project, FEMpileActive, 0)
                        End If
                        ' Restores the saved type so the next stage and later callers see the
                        ' original setting.
                        pileInfo(j).LateralAssume.AnalysisType = enm_MethodType
                    End If
                End If
            Next

            ' Stone column stress checks run only for GeneralType 3, after every stage's lateral
            ' results exist.
            If helicalPile.GeneralType = 3 Then
                'COMPLETE RIGID PIER CLASSIFICATION CHECKS
                CalculateStoneColumnStressChecks(helicalPile, designSection, CalculationResults)
            End If

            ' After lateral analysis, each stage from 0 through numberOfStages gets its critical
            ' structural check. Ratios are recomputed with the flag True, and stress ratios are
            ' reapplied from the lateral results.
            If MOD_PileSettlementAnalysis.EnableLateralPileAnalysis Then
                Dim lstStages As Integer = numberOfStages
                For i = 0 To lstStages
                    CalculationResults.DetermineCriticalStructuralCheck(i)
                Next
                CalculateRatiosAndPassLoads(LoadGroup, CalculationResults.MyXML, designSection, True, helicalPile, CalculationResults, pileInfo, fmCurrentPile)
                SetStressRatios_PYresponseList(designSection, CalculationResults, LoadGroup)
            End If

            ' Final critical loads and stages, now including lateral and structural results.
            CalculationResults.DetermineCriticalLoadsAndStages()

        End Sub

        ''' <summary>
        ''' Dispatches on AllowableLoads and returns whatever integer the chosen route returns.
        ''' py_compression is forwarded only to the FEM3D route.
        ''' </summary>
        Public Function AnalyzeDeepEX(ByRef DeepEXsettings As CountryLookup.ProjectModel, ByRef soilProf As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection,
                 ByRef helicalPile As MOD_Helical.Helical_Pile, ByRef pileInfo As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef CalculationResults As MOD_HelicalPileResults.HelicalPileResults,
                 ByRef boringData As BoringHelpers.Boring, ByRef LoadGroup As Loads.LoadGroup, ByRef FM As SummaryTableBuilder.LoadCalculator, ByVal LateralOnly As Boolean, ByVal makeHelicalResultsResponsive_UltSettOnly As Boolean,
                    Optional ByVal py_compression As List(Of Double) = Nothing) As Integer

            If AllowableLoads = False Then
                Return Analyze_BASE_DeepEX(DeepEXsettings, soilProf, designSection, helicalPile, pileInfo, CalculationResults, boringData, LoadGroup, FM, LateralOnly, makeHelicalResultsResponsive_UltSettOnly)
            Else
                Return Analyze_FEM3D_DEEPEX(DeepEXsettings, soilProf, designSection, helicalPile, pileInfo, CalculationResults, boringData, LateralOnly, makeHelicalResultsResponsive_UltSettOnly, py_compression)
            End If
        End Function

        ''' <summary>
        ''' Runs the DeepEX variant of the sequence for a single settings object. The steps resemble
        ''' Analyze, but grouted piles take a stress-point route, and the returned integer is the
        ''' last FEM lateral result. That result stays 0 when no FEM run occurs, for example in the
        ''' grouted route or with lateral analysis disabled.
        ''' </summary>
        Public Function Analyze_BASE_DeepEX(ByRef deepex_settings As CountryLookup.ProjectModel, ByRef soilProf As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection,
             ByRef helicalPile As MOD_Helical.Helical_Pile, ByRef pileInfo As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef CalculationResults As MOD_HelicalPileResults.HelicalPileResults,
             ByRef boringData As BoringHelpers.Boring, ByRef LoadGroup As Loads.LoadGroup, ByRef FM As SummaryTableBuilder.LoadCalculator, ByVal LateralOnly As Boolean, ByVal resultsResponsive_UltSettOnly As Boolean,
                    Optional ByVal py_compression As List(Of Double) = Nothing) As Integer

            ' Integer default 0, overwritten only by the FEM lateral run of each active stage.
            Dim FEM_analysisResult As Integer
            Dim old_soilProf As New List(Of EarthPressure.SoilLayer2)
            For CASING_SEGMENT = 0 To soilProf.Count - 1
                old_soilProf.Add(New EarthPressure.SoilLayer2(False))
                soilProf(CASING_SEGMENT).CopyTo(old_soilProf(CASING_SEGMENT), False, False)
            Next
            ' In this method, the loops below that use numberOfStages run from 0 through it
            ' inclusive.
            Dim numberOfStages As Int32 = designSection.GetNumberOfStages

            'For FEM3D the number of stages available is different
            If AllowableLoads Then
                ' With AllowableLoads set, the stage count comes from the project model instead of
                ' the design section. AnalyzeDeepEX never routes here in that case, but direct
                ' callers can.
                numberOfStages = deepex_settings.MaxNumberOfStages
            End If
            IsCalculated = False

            'CALCULATE LOADS ON EACH PILE
            LoadGroup.CalculateAllLoadsAllStages(designSection, -1)

            ' Always True; it reaches the capacity and settlement routines just as in Analyze.
            Dim neglect_z_axial As Boolean = True
            Dim N_envelope As Double()
            Dim M_envelope As Double()

            ' The single settings object is wrapped in a one-item list because the depth analysis,
            ' structural, ratio and settlement routines take lists.
            Dim pileInfoList As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            pileInfoList = New List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            pileInfoList.Add(pileInfo)

            ' Envelopes are built when any of the three flags is set; otherwise both arrays stay
            ' Nothing.
            If resultsResponsive_UltSettOnly Or IsGrouted Or AllowableLoads Then CalculateNHsectionMNenvelopes(designSection, N_envelope, M_envelope, deepex_settings, True)

            If pileInfo.PerformDepthAnalysis = False Then
                ' The standard route takes pileInfo directly, while the depth route below takes
                ' the one-item list.
                CalculateSupportCapacities(designSection, helicalPile, old_soilProf, CalculationResults.MyXML, CalculationResults, boringData, numberOfStages, pileInfo, LateralOnly, deepex_settings, neglect_z_axial, True)
            Else
                CalculateSupportCapacitiesDepthAnalysis(designSection, helicalPile, old_soilProf, CalculationResults.MyXML, CalculationResults, boringData, numberOfStages, pileInfoList, LoadGroup, LateralOnly, deepex_settings, FM, neglect_z_axial)
            End If

            'CALCULATE SUPPORT STRUCTURAL CAPACITY
            If helicalPile.IsHelical Then
                ' Helical-only structural capacity, using deepex_settings.ExtraSettings as its
                ' settings source.
                CalculateStructuralCapAllStages(helicalPile, designSection, deepex_settings.ExtraSettings, CalculationResults, LoadGroup, pileInfoList)
            End If

            'Get exxisting results...
            CalculateRatiosAndPassLoads(LoadGroup, CalculationResults.MyXML, designSection, False, helicalPile, CalculationResults, pileInfoList, FM)
            ' Critical loads from capacity and structural results only, before settlement and
            ' lateral analysis.
            CalculationResults.DetermineCriticalLoadsAndStages()
            'ESTABLISH/UPDATE SUPPORT CAPACITY: Ult, Service

            IsCalculated = True
            ' Settlement, its critical values and the P-Y stress ratios are skipped for grouted
            ' piles.
            If Not IsGrouted Then
                PerformSettlementAnalysis(old_soilProf, helicalPile, designSection, pileInfoList, CalculationResults, neglect_z_axial, deepex_settings)
                SettlementAnalysis_PassCriticalValuesToDS(CalculationResults, pileInfoList)
                SetStressRatios_PYresponseList(designSection, CalculationResults, LoadGroup)
            End If

            CalculationResults.HasFEM = True

            ' The same torque condition as in Analyze, applied to the single settings object.
            If helicalPile.IsHelical AndAlso (pileInfo.TorqueFactorProfile >= 0 And pileInfo.PerformTorqueAnalysis) Then
                'EXPECTED INSTALLATION TORQUE
                CalculateInstallationTorqueDepthAnalysis(designSection, old_soilProf, helicalPile, pileInfo, CalculationResults, LateralOnly, deepex_settings, FM)
            End If

            If IsGrouted Then
                'PATCH
                'result as pileFEM results, not entirely accurate and used for FEMPile run for groups. I realize that this approach is a bit wrong, the plan later should be to set these results directly inside pileFEMResults during the lateral analysis...
                For i = 0 To CalculationResults.IsActive.GetUpperBound(0)
                    ' Each stage's lateral result set is resized before active stages convert
                    ' their stress points with FemtoPileresults and run the code-based structural
                    ' check.
                    CalculationResults.Redim_LateralStageResults(CalculationResults.LateralPY(i), pileInfo)

                    If CalculationResults.IsActive(i) = True Then
                        FemtoPileresults(i, CalculationResults.StressPoints(i))

                        ' The two False flags and deepex_settings select the code-based structural
                        ' check on this stage's stress points.
                        CalculateStructuralCapacityWithCodesStressPoints(i, helicalPile, designSection, deepex_settings.ExtraSettings, CalculationResults.StressPoints(i), pileInfo, CalculationResults, LoadGroup, False, False, deepex_settings)
                    End If
                Next
            Else

                ' Non-grouted route: each stage is resized, and active stages run down-drag, wave
                ' and lateral analysis when lateral analysis is enabled.
                For i = 0 To CalculationResults.IsActive.GetUpperBound(0)
                    CalculationResults.Redim_LateralStageResults(CalculationResults.LateralPY(i), pileInfo)

                    If CalculationResults.IsActive(i) = True Then
                        Dim layer_temp_user_code As New SoilCodeDefaults.SoilCodeSet
                        SoilCodeDefaults.Reset_SoilCode(layer_temp_user_code)
                        ' A fresh, reset soil code set for stage i; its Cases(0).F_RES feeds both
                        ' lateral runs below.
                        designSection.Return_TempUserCode(i, designSection.Return_UserCodeIndex(), layer_temp_user_code)

                        Dim DD_load As SummaryTableBuilder.LoadCalculator
                        Dim waveTrapLoad As SummaryTableBuilder.LoadCalculator

                        If MOD_PileSettlementAnalysis.EnableLateralPileAnalysis Then
                            Dim firstAltFloodStageRan As Integer = -1
                            'OLD FORMAT FROM WHEN WE DID IT IN A BACKWARDS ORDER
                            Dim pileInfoListREF As Integer = Math.Min(i, pileInfoList.Count - 1)

                            ' pileInfoListREF is Math.Min(i, pileInfoList.Count - 1). The list has
                            ' one item, so it is always 0; for i = 3 it gives Math.Min(3, 0) = 0.
                            If pileInfoList(pileInfoListREF).DownDragSettings.ANALYSIS_TYPE > 0 Then
                                DD_load = New SummaryTableBuilder.LoadCalculator
                                'MATCH DOWNDRAG PROFILE WITH SHAFT RESISTANCE
                                DownDragModule.DownDragLoadCalculator.PassDownDragFromShaftResistance(CalculationResults.StressPoints(i))
                                DD_load = DownDragModule.DownDragLoadCalculator.GenerateDownDragLoads(pileInfoList(pileInfoListREF).DownDragSettings,
                                                                                                    CalculationResults.StressPoints(i),
                                                                                                    True,
                                                                                                    firstAltFloodStageRan,
                                                                                                    CalculationResults,
                                                                                                    i,
                                                                                                    Me,
                                                                                                    designSection,
                                                                                                    helicalPile,
                                                                                                    pileInfo,
                                                                                                    LoadGroup,
                                                                                                    FM,
                                                                                                    layer_temp_user_code,
                                                                                                    deepex_settings)

                            End If

                            ' The same wave or flood trigger as in Analyze, evaluated for stage i.
                            If designSection.Stages(i).WaveSettings.DesignMethod > 0 Or designSection.Stages(i).FloodSettings.CalculationMode > 0 Then
                                waveTrapLoad = GenerateWaveTrapLoadForLateralAnalysis(CalculationResults.StressPoints(i), helicalPile, designSection, i)
                            End If

                            ' The saved type is written back after the runs so the shared settings
                            ' object keeps its original analysis type for the next stage.
                            Dim tempMethod As Integer = pileInfo.LateralAssume.AnalysisType
                            ' Unlike Analyze, P-Y factors are adjusted for every active stage
                            ' regardless of DeepFNDanalysisMode.
                            AdjustPYfactorsForLatAnalysis(py_compression, pileInfo, i, helicalPile.GetLength())
                            ' Types 1 and 15 get a preliminary run with their own type and the
                            ' first flag False; every other type goes straight to the FEM run.
                            Select Case pileInfo.LateralAssume.AnalysisType
                                Case 1, 15
                                    PerformLateralAnalysisOneStage(i, pileInfo.LateralAssume.AnalysisType, False, designSection, helicalPile, pileInfo, CalculationResults, LoadGroup, FM, layer_temp_user_code.Cases(0).F_RES, DD_load, firstAltFloodStageRan, False, waveTrapLoad, deepex_settings, True, 0)
                            End Select

                            ' Every active stage gets a method 0 run with the first flag True and
                            ' the second False, and its return code becomes the method's result.
                            FEM_analysisResult = PerformLateralAnalysisOneStage(i, 0, True, designSection, helicalPile, pileInfoList(pileInfoListREF), CalculationResults, LoadGroup, FM, layer_temp_user_code.Cases(0).F_RES, DD_load, firstAltFloodStageRan, False, waveTrapLoad, deepex_settings, True, 0)
                            pileInfo.LateralAssume.AnalysisType = tempMethod

                            ' A result of 175 ends the stage loop at once. Later stages are
                            ' neither resized nor analysed, and 175 is returned to the caller.
                            If FEM_analysisResult = 175 Then
                                Exit For
                            End If
                        End If

                    End If
                Next
            End If

            ' As in Analyze, each stage from 0 through numberOfStages gets its critical structural
            ' check, followed by a second ratio pass with the flag True.
            If MOD_PileSettlementAnalysis.EnableLateralPileAnalysis Then
                Dim lstStages As Integer = numberOfStages
                For i = 0 To lstStages
                    CalculationResults.DetermineCriticalStructuralCheck(i)
                Next
                CalculateRatiosAndPassLoads(LoadGroup, CalculationResults.MyXML, designSection, True, helicalPile, CalculationResults, pileInfoList, FM)
                SetStressRatios_PYresponseList(designSection, CalculationResults, LoadGroup)
            End If

            CalculationResults.DetermineCriticalLoadsAndStages()
            ' Only this route also collects max and min values across all stages after the final
            ' critical loads.
            CalculationResults.SetMaxMinValuesFromAllStages()
            ' Returns the last FEM lateral result, or 0 when no FEM run took place.
            Return FEM_analysisResult

        End Function

    End Class
End Module
