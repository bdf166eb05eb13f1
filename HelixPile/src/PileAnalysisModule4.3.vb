Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ' Analyze all stages of a zalreRel
        Public Function Analyze_FEM3D_DEEPEX(ByRef STR2DFEM As CountryLookup.ProjectModel, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection, ByRef CurMultiSupport As MOD_Helical.Helical_Pile, ByRef UserInput As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef Results As MOD_HelicalPileResults.HelicalPileResults, ByRef SoilColumn As BoringHelpers.Boring, ByVal IncludeAnchorStiffnessInLateralAnalysis As Boolean, ByVal PerformFREEheadAnalysis As Boolean, Optional ByVal mm As List(Of Double) = Nothing) As Integer
            ' Each input layer is copied into a new SoilLayer2 object, one per index, so the
            ' copies line up with soilLayers by position. The function never assigns its own name,
            ' so its Integer result is always the default 0.
            Dim myUserStageS As New List(Of EarthPressure.SoilLayer2)
            For q = 0 To soilLayers.Count - 1
                myUserStageS.Add(New EarthPressure.SoilLayer2(False))
                soilLayers(q).CopyTo(myUserStageS(q), False, False)
            Next
            ' Stage indices run from 0 to Nstages inclusive, so every per-stage loop below touches
            ' Nstages + 1 entries. For example, Nstages = 3 visits stages 0, 1, 2 and 3.
            Dim Nstages As Integer = STR2DFEM.MaxNumberOfStages()

            ' IsCalculated stays False until capacities and ratios are in place, and is set True
            ' only after DetermineCriticalLoadsAndStages.
            Me.IsCalculated = False
            Dim AllLoads As New Loads.LoadGroup
            Dim EachLoad As New Loads.BasicLoad
            ' VAL must reach index Nstages, because the loop below writes VAL(0) through
            ' VAL(Nstages). Results.IsActive and Results.StressPoints need the same upper bound.
            EachLoad.ResetStages(Nstages)
            EachLoad.Type = 1
            For q = 0 To Nstages
                ' The stage load is built from the first stress point entry, PYpileRES(0). FX and
                ' FY take the top shears, FZ takes the axial force at the bottom (PaxialBot), and
                ' Mxx and Myy take the top moments. The active flag is copied so inactive stages
                ' stay inactive in the load group.
                EachLoad.VAL(q).IsActive = Results.IsActive(q)
                EachLoad.VAL(q).FX = Results.StressPoints(q).PYpileRES(0).VTOP_XX
                EachLoad.VAL(q).FY = Results.StressPoints(q).PYpileRES(0).VTOP_YY
                EachLoad.VAL(q).FZ = Results.StressPoints(q).PYpileRES(0).PaxialBot
                EachLoad.VAL(q).Mxx = Results.StressPoints(q).PYpileRES(0).MTOP_XX
                EachLoad.VAL(q).Myy = Results.StressPoints(q).PYpileRES(0).MTOP_YY
            Next
            ' The downstream routines take a list of settings, so the single UserInput is wrapped
            ' in a one-element list.
            Dim Ls As New List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            Ls.Add(UserInput)
            Dim Ftbl As New SummaryTableBuilder.LoadCalculator
            Results.StressCheckMaxSTR = BinaryResources.GetDouble(8)
            AllLoads.MyLoads = New List(Of Loads.BasicLoad)
            AllLoads.MyLoads.Add(New Loads.BasicLoad)
            ' The group gets its own BasicLoad filled by CopyTo, so the group's entry is a
            ' separate object from EachLoad.
            EachLoad.CopyTo(AllLoads.MyLoads(0))
            ' The single basic load is expanded into per-stage load combinations for this design
            ' section, using the explicit stage count. AnalyzeOneStageDeepEX and
            ' FEMprerequisitesSingle pass -1 here instead.
            AllLoads.CalculateAllLoadsAllStages(designSection, Nstages)

            Dim n1 As Double()
            Dim T12 As Double()
            ' Moment and deflection envelopes are needed only for a free-head analysis, a grouted
            ' pile or allowable-load mode. Stored Moments and Deflections are reused when
            ' Deflections exists; otherwise CalculateNHsectionMNenvelopes produces them.
            If PerformFREEheadAnalysis Or Me.IsGrouted Or Me.AllowableLoads Then
                If Not Me.Deflections Is Nothing Then
                    GeometryHelpers.Array_Copy(Me.Moments, n1)
                    GeometryHelpers.Array_Copy(Me.Deflections, T12)
                Else
                    CalculateNHsectionMNenvelopes(designSection, n1, T12, STR2DFEM, False)
                End If
            End If

            ' The depth-analysis curves are cleared because this path runs no capacity or depth
            ' analysis. Without this, curves from an earlier run would remain in Results next to
            ' the new ratios.
            Results.FdepthCOMP = Nothing
            Results.FdepthCOMP_ULT = Nothing
            Results.FdepthTEN = Nothing
            Results.FdepthTEN_ULT = Nothing
            Results.Zdepth = Nothing
            ' Only helical supports get the combined structural capacity over all stages.
            If CurMultiSupport.IsHelical() Then
                CalculateStructuralCapAllStages(CurMultiSupport, designSection, STR2DFEM.ExtraSettings, Results, AllLoads, Ls)
            End If

            ' This first ratio pass uses False for the fourth argument. A second pass with True
            ' runs below once structural checks exist, if lateral analysis is enabled.
            CalculateRatiosAndPassLoads(AllLoads, Results.MyXML, designSection, False, CurMultiSupport, Results, Ls, Ftbl)
            Results.DetermineCriticalLoadsAndStages()

            Me.IsCalculated = True
            Results.TorqueIsCalculated = False
            ' The loop runs over every index of IsActive. Lateral result storage is resized for
            ' every stage, including inactive ones, but structural checks run only for active
            ' stages.
            For ia = 0 To Results.IsActive.GetUpperBound(0)
                Results.Redim_LateralStageResults(Results.LateralPY(ia), UserInput)
                If Results.IsActive(ia) Then
                    CalculateStructuralCapacityWithCodesStressPoints(ia, CurMultiSupport, designSection, STR2DFEM.ExtraSettings, Results.StressPoints(ia), UserInput, Results, AllLoads, False, False, STR2DFEM)
                End If
            Next

            ' With lateral pile analysis enabled, the critical structural check is found for each
            ' stage first. Ratios are then recomputed with True, and stress ratios are pushed to
            ' the p-y response list. Reordering these steps would feed stale checks into the
            ' ratios.
            If MOD_PileSettlementAnalysis.EnableLateralPileAnalysis Then
                For i4 = 0 To Nstages
                    Results.DetermineCriticalStructuralCheck(i4)
                Next
                CalculateRatiosAndPassLoads(AllLoads, Results.MyXML, designSection, True, CurMultiSupport, Results, Ls, Ftbl)
                SetStressRatios_PYresponseList(designSection, Results, AllLoads)
            End If
            ' Critical loads and the max/min summary are recomputed last, so they reflect the
            ' structural and lateral results written above.
            Results.DetermineCriticalLoadsAndStages()
            Results.SetMaxMinValuesFromAllStages()
        End Function


        Public Function AnalyzeOneStageDeepEX(ByRef STR2DFEM As CountryLookup.ProjectModel, ByRef IDstage As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection, ByRef CurMultiSupport As MOD_Helical.Helical_Pile, ByRef UserInput As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef Results As MOD_HelicalPileResults.HelicalPileResults, ByRef SoilColumn As BoringHelpers.Boring, ByRef EachLoad As Loads.LoadGroup, ByRef Ftbl As SummaryTableBuilder.LoadCalculator, ByVal IncludeAnchorStiffnessInLateralAnalysis As Boolean, ByVal PerformFREEheadAnalysis As Boolean, Optional ByVal mm As List(Of Double) = Nothing, Optional ByVal ix As Integer = 0) As Integer

            ' Layers are copied into new SoilLayer2 objects. Those copies, not soilLayers, are
            ' passed to the capacity, settlement and torque routines below.
            Dim myUserStageS As New List(Of EarthPressure.SoilLayer2)
            For q = 0 To soilLayers.Count - 1
                myUserStageS.Add(New EarthPressure.SoilLayer2(False))
                soilLayers(q).CopyTo(myUserStageS(q), False, False)
            Next
            ' Ls holds the stage count and is passed where the capacity routines expect Nstages.
            Dim Ls As Integer = designSection.GetNumberOfStages()
            Me.IsCalculated = False
            ' Passing -1 lets the load group derive the stages itself, unlike the explicit count
            ' used in Analyze_FEM3D_DEEPEX.
            EachLoad.CalculateAllLoadsAllStages(designSection, -1)
            Dim analysisSettingsList As New List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            analysisSettingsList.Add(UserInput)
            ' Every capacity, settlement and lateral call in this method receives True for the
            ' free-head flag. PerformFREEheadAnalysis only decides whether the envelopes are
            ' computed.
            Dim IsFREEHEAD As Boolean = True
            Dim T32 As Double()
            Dim n1 As Double()
            If PerformFREEheadAnalysis Then CalculateNHsectionMNenvelopes(designSection, T32, n1, STR2DFEM, False)

            ' The PerformDepthAnalysis setting picks the method: static capacity equations when it
            ' is False, a depth-by-depth equilibrium analysis when it is True.
            If Not UserInput.PerformDepthAnalysis Then
                CalculateSupportCapacities(designSection, CurMultiSupport, myUserStageS, Results.MyXML, Results, SoilColumn, Ls, UserInput, IncludeAnchorStiffnessInLateralAnalysis, STR2DFEM, IsFREEHEAD, True)
            Else
                CalculateSupportCapacitiesDepthAnalysis(designSection, CurMultiSupport, myUserStageS, Results.MyXML, Results, SoilColumn, Ls, analysisSettingsList, EachLoad, IncludeAnchorStiffnessInLateralAnalysis, STR2DFEM, Ftbl, IsFREEHEAD)
            End If
            If CurMultiSupport.IsHelical() Then
                CalculateStructuralCapAllStages(CurMultiSupport, designSection, STR2DFEM.ExtraSettings, Results, EachLoad, analysisSettingsList)
            End If

            CalculateRatiosAndPassLoads(EachLoad, Results.MyXML, designSection, False, CurMultiSupport, Results, analysisSettingsList, Ftbl)
            Results.DetermineCriticalLoadsAndStages()
            Me.IsCalculated = True

            ' Settlement analysis and its follow-on steps are skipped for grouted piles. Critical
            ' settlement values are passed to the design section before stress ratios are set.
            If Not Me.IsGrouted Then
                PerformSettlementAnalysis(myUserStageS, CurMultiSupport, designSection, analysisSettingsList, Results, IsFREEHEAD, STR2DFEM)
                SettlementAnalysis_PassCriticalValuesToDS(Results, analysisSettingsList)
                SetStressRatios_PYresponseList(designSection, Results, EachLoad)

            End If

            Results.TorqueIsCalculated = False
            If CurMultiSupport.IsHelical() Then
                ' Installation torque runs only for helical piles, when torque analysis is
                ' requested and the torque factor profile is not negative. In this method the load
                ' calculator argument is Nothing.
                If Not (UserInput.TorqueFactorProfile < 0) And UserInput.PerformTorqueAnalysis Then
                    CalculateInstallationTorqueDepthAnalysis(designSection, myUserStageS, CurMultiSupport, UserInput, Results, IncludeAnchorStiffnessInLateralAnalysis, STR2DFEM, Nothing)
                End If
            End If

            ' From here on, only the stage IDstage is processed.
            Dim i4 As Integer = IDstage
            ' For grouted piles, FEM results for this stage are moved into the stress points
            ' before the structural check reads them.
            If Me.IsGrouted Then
                Results.Redim_LateralStageResults(Results.LateralPY(i4), UserInput)
                If Results.IsActive(i4) Then
                    FemtoPileresults(i4, Results.StressPoints(i4))

                    Dim SaveOrigInput As New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(designSection.ProjectInfo)
                    UserInput.CopyTo(UserInput)

                    SaveOrigInput.UseMobAxialForSTRcheckAxial = True

                    CalculateStructuralCapacityWithCodesStressPoints(i4, CurMultiSupport, designSection, STR2DFEM.ExtraSettings, Results.StressPoints(i4), UserInput, Results, EachLoad, False, False, STR2DFEM)
                End If
            Else
                Results.Redim_LateralStageResults(Results.LateralPY(i4), UserInput)
                If Results.IsActive(i4) Then
                    ' A fresh soil code set is reset and then filled with this stage's temporary
                    ' user code. Its first case's F_RES feeds the lateral analysis.
                    Dim SoilC1 As New SoilCodeDefaults.SoilCodeSet
                    SoilCodeDefaults.Reset_SoilCode(SoilC1)
                    designSection.Return_TempUserCode(i4, designSection.Return_UserCodeIndex(), SoilC1)
                    If MOD_PileSettlementAnalysis.EnableLateralPileAnalysis Then
                        Dim LatCalcs1 As Integer
                        ' The analysis type is saved and written back after both lateral runs, so
                        ' the setting matches its value on entry whatever the called routines did
                        ' to it.
                        LatCalcs1 = UserInput.LateralAssume.AnalysisType
                        ' P-y multipliers are chosen for this stage from mm, scaled over the pile
                        ' length.
                        AdjustPYfactorsForLatAnalysis(mm, UserInput, i4, CurMultiSupport.GetLength())
                        ' When the analysis type is 1 or the value read from
                        ' BinaryResources.GetInt(15), an extra run with that type and False for
                        ' the sixth argument happens first. The type-0 run with True always
                        ' follows, and its result overwrites the function's return value.
                        If UserInput.LateralAssume.AnalysisType = 1 OrElse UserInput.LateralAssume.AnalysisType = BinaryResources.GetInt(15) Then
                            AnalyzeOneStageDeepEX = PerformLateralAnalysisOneStageBasic(i4, UserInput.LateralAssume.AnalysisType, designSection, SoilC1.Cases(0).F_RES, 0, False, STR2DFEM, True)
                        End If
                        AnalyzeOneStageDeepEX = PerformLateralAnalysisOneStageBasic(i4, 0, designSection, SoilC1.Cases(0).F_RES, 0, True, STR2DFEM, True)
                        UserInput.LateralAssume.AnalysisType = LatCalcs1
                    End If
                End If
            End If

            ' Same lateral post-processing as the all-stages method, but the critical structural
            ' check is found only for IDstage.
            If MOD_PileSettlementAnalysis.EnableLateralPileAnalysis Then
                Results.DetermineCriticalStructuralCheck(i4)
                CalculateRatiosAndPassLoads(EachLoad, Results.MyXML, designSection, True, CurMultiSupport, Results, analysisSettingsList, Ftbl)

                SetStressRatios_PYresponseList(designSection, Results, EachLoad)
            End If

            ' If lateral analysis is disabled, the function never assigns its name and returns 0.
            Results.DetermineCriticalLoadsAndStages()
            Results.SetMaxMinValuesFromAllStages()
        End Function


        Public Sub InitializeResultsetc(ByRef AnchorElement As MOD_Helical.Helical_Pile, ByRef Results As MOD_HelicalPileResults.HelicalPileResults, ByRef designSection As SummaryTableBuilder.DesignSection)
            ' JJr20 stays -1 for non-helical supports. For helical ones it is the plates' upper
            ' bound, plus one if the anchor has an external pipe. For example, three plates give
            ' 2, or 3 with an external pipe.
            Dim JJr20 As Integer = -1

            Dim NoOfStages As Integer
            NoOfStages = designSection.GetNumberOfStages()


            If AnchorElement.IsHelical() Then
                JJr20 = CountryLookup.HelicalAnchors(AnchorElement.Index).MyPlates.GetUpperBound(0)
                If CountryLookup.HelicalAnchors(AnchorElement.Index).HasExternalPipe Then
                    JJr20 += 1
                End If
            End If

            ' Results arrays are sized from the stage count and JJr20. The mesh result list is
            ' then cleared before it is refilled.
            Results.Redim_ResultsNstages(NoOfStages, False, JJr20)
            Results.soilMeshResults.Clear()

            ' Active flags are copied per stage index from 0 to NoOfStages. For ModelType 1, one
            ' PileGraphicsData is added per stage, so soilMeshResults has NoOfStages + 1 entries
            ' matching the stage indices.
            For ia = 0 To NoOfStages
                Results.IsActive(ia) = AnchorElement.IsActive(ia)
                If designSection.ModelType = 1 Then
                    Results.soilMeshResults.Add(New DeformationPlotHelpers.PileGraphicsData)
                End If
            Next

        End Sub

        Public Sub ExamineNonHelicalMaterialIndexes()
            ' P22 is typed Object, so Area() is resolved at run time by late binding. Any
            ' exception is discarded so one failing section does not stop the loop over the
            ' remaining sections.
            For Each P22 As Object In CountryLookup.NonHelicalSections()
                Try
                    P22.Area()
                Catch ex As Exception
                End Try
            Next
        End Sub

        Public Sub FEMprerequisitesSingle(ByRef STR2DFEM As CountryLookup.ProjectModel, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection, ByRef IDstage As Integer, ByRef CurMultiSupport As MOD_Helical.Helical_Pile, ByRef StageDividers As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef Results As MOD_HelicalPileResults.HelicalPileResults, ByRef SoilColumn As BoringHelpers.Boring, ByRef EachLoad As Loads.LoadGroup, ByRef Ftbl As SummaryTableBuilder.LoadCalculator, ByVal IncludeAnchorStiffnessInLateralAnalysis As Boolean, Optional ByVal mm As List(Of Double) = Nothing, Optional ByVal mmx As List(Of Double) = Nothing, Optional ByVal mmy As List(Of Double) = Nothing, Optional ByVal pic As List(Of Double) = Nothing, Optional ByVal pic2 As List(Of Double) = Nothing)
            Dim myUserStageS As New List(Of EarthPressure.SoilLayer2)
            ' Free-head analysis is always used in this routine.
            Dim PerformFREEheadAnalysis As Boolean = True
            For q = 0 To soilLayers.Count - 1
                myUserStageS.Add(New EarthPressure.SoilLayer2(False))
                soilLayers(q).CopyTo(myUserStageS(q), False, False)
            Next
            ' The result sizing below repeats InitializeResultsetc: -1 for non-helical supports,
            ' the plate upper bound plus one for an external pipe, active flags copied, and mesh
            ' results added for ModelType 1.
            Dim Nstages As Integer = designSection.GetNumberOfStages()
            Me.IsCalculated = False
            EachLoad.CalculateAllLoadsAllStages(designSection, -1)

            Dim T20 As Integer = -1

            If CurMultiSupport.IsHelical() Then
                T20 = CountryLookup.HelicalAnchors(CurMultiSupport.Index).MyPlates.GetUpperBound(0)
                If CountryLookup.HelicalAnchors(CurMultiSupport.Index).HasExternalPipe Then
                    T20 += 1
                End If
            End If
            Results.Redim_ResultsNstages(Nstages, False, T20)

            Results.soilMeshResults.Clear()

            For ia = 0 To Nstages
                Results.IsActive(ia) = CurMultiSupport.IsActive(ia)
                If designSection.ModelType = 1 Then
                    Results.soilMeshResults.Add(New DeformationPlotHelpers.PileGraphicsData)
                End If
            Next


            ' The first stage's settings decide the capacity method for all stages. pic and pic2
            ' go to the list overload as the lateral loads in X and Y.
            If Not StageDividers(0).PerformDepthAnalysis Then
                FileUtilities.DefaultLog.WriteMSG("Analysing Anchor support through static capacity equations or static pullout analysis")
                CalculateSupportCapacities(designSection, CurMultiSupport, myUserStageS, Results.MyXML, Results, SoilColumn, Nstages, StageDividers, IncludeAnchorStiffnessInLateralAnalysis, pic, pic2, STR2DFEM, PerformFREEheadAnalysis, True)
            Else
                FileUtilities.DefaultLog.WriteMSG("Analysing Anchor support through depth analysis of equilibrium equations")
                CalculateSupportCapacitiesDepthAnalysis(designSection, CurMultiSupport, myUserStageS, Results.MyXML, Results, SoilColumn, Nstages, StageDividers, EachLoad, IncludeAnchorStiffnessInLateralAnalysis, STR2DFEM, Ftbl, PerformFREEheadAnalysis)
            End If


            If CurMultiSupport.IsHelical() Then
                FileUtilities.DefaultLog.WriteMSG("Combination of Pile Forces and Pile Stiffness")
                ' Structural capacity is combined over all stages for helical piles before ratios
                ' are calculated, so the ratio pass sees those capacities.
                CalculateStructuralCapAllStages(CurMultiSupport, designSection, CountryLookup.HelicalAnchors(), Results, EachLoad, StageDividers)
            End If
            FileUtilities.DefaultLog.WriteMSG("External forces Calculations")
            CalculateRatiosAndPassLoads(EachLoad, Results.MyXML, designSection, False, CurMultiSupport, Results, StageDividers, Ftbl)
            FileUtilities.DefaultLog.WriteMSG("Determine Critical Load Stages")
            Results.DetermineCriticalLoadsAndStages()
            ' Every stage from 0 to Nstages is marked calculated once critical loads are known.
            Me.IsCalculated = True
            For ia = 0 To Nstages
                designSection.Stages(ia).IsCalculated = True
            Next

            FileUtilities.DefaultLog.WriteMSG("Settlement Analysis")
            ' Settlement runs here without a grouted check. Its critical values reach the design
            ' section before stress ratios are set for the p-y responses.
            PerformSettlementAnalysis(myUserStageS, CurMultiSupport, designSection, StageDividers, Results, PerformFREEheadAnalysis, STR2DFEM)
            SettlementAnalysis_PassCriticalValuesToDS(Results, StageDividers)
            SetStressRatios_PYresponseList(designSection, Results, EachLoad)
            Results.TorqueIsCalculated = False
            If CurMultiSupport.IsHelical() Then
                ' Torque is calculated only when the first stage's settings request it and its
                ' torque factor profile is not negative.
                If Not (StageDividers(0).TorqueFactorProfile < 0) And StageDividers(0).PerformTorqueAnalysis Then
                    FileUtilities.DefaultLog.WriteMSG("Net Installation Torque Analysis")
                    CalculateInstallationTorqueDepthAnalysis(designSection, myUserStageS, CurMultiSupport, StageDividers(0), Results, IncludeAnchorStiffnessInLateralAnalysis, STR2DFEM, Ftbl)
                End If
            End If

            ' StageDividers needs an entry for every index of IsActive, because each stage's own
            ' settings size both the XX and YY lateral results.
            For ia = 0 To Results.IsActive.GetUpperBound(0)
                Dim FaultCheck As New SoilCodeDefaults.SoilCodeSet
                SoilCodeDefaults.Reset_SoilCode(FaultCheck)
                designSection.Return_TempUserCode(ia, designSection.Return_UserCodeIndex(), FaultCheck)
                Results.Redim_LateralStageResults(Results.LateralPY(ia), StageDividers(ia))
                Results.Redim_LateralStageResults(Results.LateralPY_YY(ia), StageDividers(ia))
                If Results.IsActive(ia) Then
                    ' Active stages flagged to ignore single-pile lateral analysis skip the
                    ' down-drag step.
                    If StageDividers(ia).LateralAssume.IgnoreLateralAnalysisSinglepiles Then Continue For
                    Dim DWN As Integer = -1
                    ' Down-drag is handled only when the stage's down-drag analysis type is
                    ' positive. Shaft resistance is moved into the stress points first, so
                    ' GenerateDownDragLoads works from it, together with the stage's soil code
                    ' set.
                    If StageDividers(ia).DownDragSettings.ANALYSIS_TYPE > 0 Then

                        Dim asa13 As New SummaryTableBuilder.LoadCalculator
                        DownDragModule.DownDragLoadCalculator.PassDownDragFromShaftResistance(Results.StressPoints(ia))
                        Call DownDragModule.DownDragLoadCalculator.GenerateDownDragLoads(StageDividers(ia).DownDragSettings, Results.StressPoints(ia), True, DWN, Results, ia, Me, designSection, CurMultiSupport, StageDividers(ia), EachLoad, Ftbl, FaultCheck, STR2DFEM)

                    End If

                End If
            Next
        End Sub

        Public Sub FEMpostanalysisDesignSingle(ByRef STR2DFEM As CountryLookup.ProjectModel, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection, ByRef IDstage As Integer, ByRef CurMultiSupport As MOD_Helical.Helical_Pile, ByRef StageDividers As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef Results As MOD_HelicalPileResults.HelicalPileResults, ByRef SoilColumn As BoringHelpers.Boring, ByRef EachLoad As Loads.LoadGroup, ByRef Ftbl As SummaryTableBuilder.LoadCalculator, ByVal IncludeAnchorStiffnessInLateralAnalysis As Boolean, Optional ByVal mm As List(Of Double) = Nothing, Optional ByVal mmx As List(Of Double) = Nothing, Optional ByVal mmy As List(Of Double) = Nothing, Optional ByVal pic As List(Of Double) = Nothing, Optional ByVal pic2 As List(Of Double) = Nothing)

            Dim Nstages As Integer = designSection.GetNumberOfStages()

            ' Stress point results are combined before the per-stage checks, so those checks read
            ' the combined values.
            Results.SetCombinedStressPointResults()

            ' Structural checks run for every stage index, active or not, with True for both flags
            ' and each stage's own settings.
            For IA = 0 To Nstages

                CalculateStructuralCapacityWithCodesStressPoints(IA, CurMultiSupport, designSection, CountryLookup.HelicalAnchors(), Results.StressPoints(IA), StageDividers(IA), Results, EachLoad, True, True, STR2DFEM)
            Next

            ' Critical checks for all stages must exist before the second ratio pass and the p-y
            ' stress ratios read them.
            If MOD_PileSettlementAnalysis.EnableLateralPileAnalysis Then
                For IA = 0 To Nstages
                    Results.DetermineCriticalStructuralCheck(IA)
                Next
                CalculateRatiosAndPassLoads(EachLoad, Results.MyXML, designSection, True, CurMultiSupport, Results, StageDividers, Ftbl)
                SetStressRatios_PYresponseList(designSection, Results, EachLoad)
            End If
            Results.DetermineCriticalLoadsAndStages()

        End Sub

        ' Global used Subs to Adjust the py spring reaction factors and multipliers
        Private Sub AdjustPYfactorsForLatAnalysis(ByRef PYfactors As List(Of Double), ByRef UserInput As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef IDstage As Integer, ByVal PYlength As Double)
            ' Multipliers are switched off first, so they stay off whenever the list is Nothing,
            ' empty, or holds the reference value for this stage.
            UserInput.LateralAssume.UsePYmultipliers = False
            If PYfactors IsNot Nothing Then
                ' The Count is converted to Boolean, so only a non-empty list goes on.
                If PYfactors.Count Then
                    Dim UpperB As Integer = PYfactors.Count - 1
                    ' The stage's own factor is used when IDstage is within the list; otherwise
                    ' the last factor is used. For example, with three factors IDstage 1 picks
                    ' index 1, and IDstage 5 picks index 2.
                    If IDstage <= UpperB Then UpperB = IDstage
                    ' A factor equal to the value read from BinaryResources.GetDouble(9) leaves
                    ' multipliers off. Any other factor turns them on and is applied over PYlength
                    ' together with that value.
                    If PYfactors.Item(UpperB) <> BinaryResources.GetDouble(9) Then
                        UserInput.LateralAssume.UsePYmultipliers = True
                        UserInput.SetPYMult(PYfactors.Item(UpperB), BinaryResources.GetDouble(9), PYlength)
                    End If
                End If
            End If
        End Sub

        ' Global used Subs to Adjust the py spring reaction factors and multipliers
        Private Sub AdjustPYfactorsForLatAnalysisXY(ByRef PYfactors As List(Of Double), ByRef UserInput As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByRef IDstage As Integer, ByVal PYlength As Double)
            ' Same selection as AdjustPYfactorsForLatAnalysis, but it acts directly on a
            ' LateralPileAnalysisAssumptions object instead of on the full settings.
            UserInput.UsePYmultipliers = False
            If PYfactors IsNot Nothing Then
                If PYfactors.Count Then
                    Dim UpperB As Integer = PYfactors.Count - 1
                    If IDstage <= UpperB Then UpperB = IDstage
                    If PYfactors.Item(UpperB) <> BinaryResources.GetDouble(9) Then
                        UserInput.UsePYmultipliers = True
                        UserInput.SetPYMult(PYfactors.Item(UpperB), BinaryResources.GetDouble(9), PYlength)
                    End If
                End If
            End If
        End Sub

        Public Sub FemtoPileresults(ByVal IDstage As Integer, ByRef Resul As MOD_HelicalPileResults.StressPoint)
            ' The number of points comes from PYpileRES, so X and Z must have at least as many
            ' entries.
            Dim HG As Integer = Resul.PYpileRES.GetUpperBound(0)
            For d = 0 To HG
                ' For each stress point, the stage's support element gets the point's axial,
                ' moment, shear, deflection and horizontal reaction fields together with its X and
                ' Z coordinates. Only the XX moment and shear fields are passed.
                Me.SupportElements(IDstage).getN(Resul.PYpileRES(d).Paxial, Resul.PYpileRES(d).PaxialBot, Resul.X(d), Resul.Z(d))
                Me.SupportElements(IDstage).getM(Resul.PYpileRES(d).MTOP_XX, Resul.PYpileRES(d).MTOP_XX, Resul.X(d), Resul.Z(d))
                Me.SupportElements(IDstage).getQ(Resul.PYpileRES(d).VTOP_XX, Resul.PYpileRES(d).VTOP_XX, Resul.X(d), Resul.Z(d))

                Me.SupportElements(IDstage).getDx(Resul.PYpileRES(d).DX, Resul.X(d), Resul.Z(d))
                Me.SupportElements(IDstage).getHreaction(Resul.PYpileRES(d).HReaction_XX, Resul.X(d), Resul.Z(d))
            Next
        End Sub

        ''' <summary>
        ''' This is the shared form of FemtoPileresults: the element array and its index are passed
        ''' in, so no PileAnalyzer instance is needed.
        ''' </summary>
        Public Shared Sub FemResultsToPileResults(ByRef DimI As Integer, ByRef Resul As MOD_HelicalPileResults.StressPoint, ByRef MultiANsupportElements() As HelixPile.supportElement_FEMresults)
            Dim HG As Integer = Resul.PYpileRES.GetUpperBound(0)
            For d = 0 To HG
                MultiANsupportElements(DimI).getN(Resul.PYpileRES(d).Paxial, Resul.PYpileRES(d).PaxialBot, Resul.X(d), Resul.Z(d))
                MultiANsupportElements(DimI).getM(Resul.PYpileRES(d).MTOP_XX, Resul.PYpileRES(d).MTOP_XX, Resul.X(d), Resul.Z(d))
                MultiANsupportElements(DimI).getQ(Resul.PYpileRES(d).VTOP_XX, Resul.PYpileRES(d).VTOP_XX, Resul.X(d), Resul.Z(d))
                MultiANsupportElements(DimI).getDx(Resul.PYpileRES(d).DX, Resul.X(d), Resul.Z(d))
                MultiANsupportElements(DimI).getHreaction(Resul.PYpileRES(d).HReaction_XX, Resul.X(d), Resul.Z(d))

            Next
        End Sub


        Public Sub CalculateSupportCapacities(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef CurMultiSupport As MOD_Helical.Helical_Pile, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef WA() As FormulaFormatting.FractionBuilder, ByRef Results As MOD_HelicalPileResults.HelicalPileResults, ByRef SoilColumn As BoringHelpers.Boring, ByRef Nstages As Integer, ByRef UserInput As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef IncludeAnchorStiffnessInLateralAnalysis As Boolean, ByVal LateralLoadsX As List(Of Double), ByVal LateralLoadsY As List(Of Double), ByRef STR2DFEM As CountryLookup.ProjectModel, ByVal PerformFREEheadAnalysis As Boolean, Optional ByVal InitialValue As Boolean = True)

            ' Depth curves are cleared because the static capacity path does not produce them, and
            ' stale curves would otherwise remain.
            Results.FdepthCOMP = Nothing
            Results.FdepthCOMP_ULT = Nothing
            Results.FdepthTEN = Nothing
            Results.FdepthTEN_ULT = Nothing
            Results.Zdepth = Nothing


            ' This list overload passes CountryLookup.HelicalAnchors() and the X and Y lateral
            ' load lists through to the shared base routine.
            CalculateCapacitiesBase(STR2DFEM, designSection, CountryLookup.HelicalAnchors(), SoilColumn, soilLayers, WA, CurMultiSupport, Results, Nstages, UserInput, IncludeAnchorStiffnessInLateralAnalysis, PerformFREEheadAnalysis, LateralLoadsX, LateralLoadsY, InitialValue)

        End Sub

        Public Sub CalculateSupportCapacities(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef CurMultiSupport As MOD_Helical.Helical_Pile, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef WA() As FormulaFormatting.FractionBuilder, ByRef Results As MOD_HelicalPileResults.HelicalPileResults, ByRef SoilColumn As BoringHelpers.Boring, ByRef Nstages As Integer, ByRef UserInput As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef IncludeAnchorStiffnessInLateralAnalysis As Boolean, ByRef STR2DFEM As CountryLookup.ProjectModel, ByVal PerformFREEheadAnalysis As Boolean, Optional ByVal InitialValue As Boolean = True)

            Results.FdepthCOMP = Nothing
            Results.FdepthCOMP_ULT = Nothing
            Results.FdepthTEN = Nothing
            Results.FdepthTEN_ULT = Nothing
            Results.Zdepth = Nothing


            ' This overload wraps the single setting in a one-element list, passes
            ' STR2DFEM.ExtraSettings, and passes Nothing for both lateral load lists.
            CalculateCapacitiesBase(STR2DFEM, designSection, STR2DFEM.ExtraSettings, SoilColumn, soilLayers, WA, CurMultiSupport, Results, Nstages, New List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings) From {UserInput}, IncludeAnchorStiffnessInLateralAnalysis, PerformFREEheadAnalysis, Nothing, Nothing, InitialValue)

        End Sub

        Public Sub CalculateSupportCapacitiesDepthAnalysis(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef CurMultiSupport As MOD_Helical.Helical_Pile, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef WA() As FormulaFormatting.FractionBuilder, ByRef Results As MOD_HelicalPileResults.HelicalPileResults, ByRef SoilColumn As BoringHelpers.Boring, ByRef Nstages As Integer, ByRef UserInput As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef Eachload As Loads.LoadGroup, ByRef IncludeAnchorStiffnessInLateralAnalysis As Boolean, ByRef STR2DFEM As CountryLookup.ProjectModel, ByRef Ftbl As SummaryTableBuilder.LoadCalculator, ByVal PerformFREEheadAnalysis As Boolean)

            Results.FdepthCOMP = Nothing
            Results.FdepthCOMP_ULT = Nothing
            Results.FdepthTEN = Nothing
            Results.FdepthTEN_ULT = Nothing
            Results.Zdepth = Nothing
            ' GeneralType 1 runs the depth analysis with the free-head flag. Types 0 and 2 run the
            ' NH variant, which takes no such flag. Any other type only clears the depth results.
            ' Maximum depth and depth step always come from the first settings entry.
            Select Case CurMultiSupport.GeneralType
                Case 1
                    CalculateSupportCapacityDepthAnalysis(soilLayers, CurMultiSupport, UserInput(0).MaxDepth, UserInput(0).DeltaDepth, Results, UserInput, designSection, Eachload, IncludeAnchorStiffnessInLateralAnalysis, STR2DFEM, Ftbl, PerformFREEheadAnalysis)
                Case 0
                    CalculateSupportCapacityDepthAnalysisNH(soilLayers, CurMultiSupport, UserInput(0).MaxDepth, UserInput(0).DeltaDepth, Results, UserInput, designSection, Eachload, IncludeAnchorStiffnessInLateralAnalysis, STR2DFEM, Ftbl)
                Case 2
                    CalculateSupportCapacityDepthAnalysisNH(soilLayers, CurMultiSupport, UserInput(0).MaxDepth, UserInput(0).DeltaDepth, Results, UserInput, designSection, Eachload, IncludeAnchorStiffnessInLateralAnalysis, STR2DFEM, Ftbl)

            End Select


        End Sub
    End Class

End Module
