' Class MOD_PileSettlementAnalysis.PileAnalysisCalculator, left out of the build: an older
' copy of PileAnalysisModule4.PileAnalyzer, which holds all its routines; its callers point there.
Partial Module MOD_PileSettlementAnalysis
#Region "MASTER_STACK"

#Region "AXIAL RESISTANCE"
    Partial Class PileAnalysisCalculator
        ''' <summary>
        ''' Cleared at the start of Analyze and FEMprerequisitesSingle, and set again once critical
        ''' axial loads and stages are known. Settlement, torque and lateral steps run after that
        ''' point, so an exception in an earlier step leaves it False.
        ''' </summary>
        Public IsCalculated As Boolean
        Public MPLwithConc() As Double
        Public MPLwithoutConcrete() As Double
        Public MPLwithConcHELICAL() As Double
        Public MPLwithoutConcreteHELICAL() As Double
        Public Const Type_Steel_ZincCoated As Integer = 0, Type_Steel_Bare As Integer = 1, Type_Steel_PowderCoated As Integer = 2
        Public Shared IgnoreGlobalCapacityRecalc As Boolean = False
        ''' <summary>
        ''' Runs the full single-pile design in a fixed order. The order is: loads for all stages,
        ''' result sizing, soil support capacity, helical structural capacity, axial ratios,
        ''' critical loads, settlement, torque, wave and flow pressures, then a lateral pass per
        ''' active stage, and finally a second ratio pass that folds in the lateral results. Each
        ''' later step is handed RES as earlier steps left it, so reordering steps changes results.
        ''' MySoils serves only as the source of the copies below.
        ''' </summary>
        Public Sub Analyze(ByRef P3 As CountryLookup.ProjectModel,
                           ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                           ByRef DS As SummaryTableBuilder.DesignSection,
                           ByRef DSindex As Integer,
                           ByRef SP As MOD_Helical.Helical_Pile,
                           ByRef HA As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings),
                           ByRef RES As MOD_HelicalPileResults.HelicalPileResults,
                           ByRef MyB As BoringHelpers.Boring,
                           ByRef MyAxLoads As Loads.LoadGroup,
                           ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator,
                           ByVal OptionLimitSVEtoTopOfPile As Boolean,
                           Optional ByVal Preduction As List(Of Double) = Nothing,
                           Optional ByVal Predxx As List(Of Double) = Nothing,
                           Optional ByVal Predyy As List(Of Double) = Nothing,
                           Optional ByVal PRED_AXIAL As List(Of Double) = Nothing,
                           Optional ByVal PRED_SIDE As List(Of Double) = Nothing)
            ' Builds a parallel list of fresh layers filled by CopyTo. Every later step in this
            ' method is handed tempSoils instead of MySoils.
            Dim tempSoils As New List(Of EarthPressure.SoilLayer2)
            For i = 0 To MySoils.Count - 1
                tempSoils.Add(New EarthPressure.SoilLayer2)
                MySoils(i).CopyTo(tempSoils(i), False)
            Next
            ' Used as an inclusive upper bound below (loops run 0 To nStages), so it acts as the
            ' last stage index rather than a count.
            Dim nStages As Integer = DS.GetNumberOfStages()
            Me.IsCalculated = False
            ExamineNonHelicalMaterialIndexes()
            ' Loads for every stage are computed before the capacity and ratio steps, which are
            ' handed MyAxLoads.
            MyAxLoads.CalculateAllLoadsAllStages(DS)
            ' Sizes RES for all stages and helical plates before any step writes stage results
            ' into it.
            InitializeResultsetc(SP, RES, DS)
            ' Stays True for the whole run and is handed to both the capacity route and the
            ' settlement analysis.
            Dim flag_PositiveOnly As Boolean = True
            'Get soil capacities
            If HA(0).PerformDepthAnalysis = False Then
                ' This branch runs when HA(0) has depth analysis off. The first stage's settings
                ' alone choose the capacity route for every stage.
                FileUtilities.DefaultLog.WriteMSG("1. Analyze axial capacity for helical pile")
                Me.CalculateSupportCapacities(DS, SP, tempSoils, RES.MyXML, RES, MyB, nStages, HA, OptionLimitSVEtoTopOfPile, PRED_AXIAL, PRED_SIDE, P3,
                                              flag_PositiveOnly)
            Else
                FileUtilities.DefaultLog.WriteMSG("1. Analyze axial capacity for nonhelical pile")
                ' The depth-analysis route receives MyAxLoads and MyTrapLoads, but not the
                ' PRED_AXIAL and PRED_SIDE lists that the other route takes.
                Me.CalculateSupportCapacitiesDepthAnalysis(DS, SP, tempSoils, RES.MyXML, RES, MyB, nStages, HA, MyAxLoads, OptionLimitSVEtoTopOfPile, P3,
                                                           MyTrapLoads, flag_PositiveOnly)
            End If
            ' Structural capacity is computed from the helical anchor catalogue in
            ' ModMain.HelicalAnchors, so non-helical piles skip it.
            If SP.IsHelical = True Then
                FileUtilities.DefaultLog.WriteMSG("2. Analyze structural capacity for helical pile")
                CalculateStructuralCapAllStages(SP, DS, ModMain.HelicalAnchors, RES, MyAxLoads, HA)
            End If
            FileUtilities.DefaultLog.WriteMSG("3. Calculate axial ratios and pass loads.")
            ' First ratio pass, with the lateral flag False. It is repeated with True after the
            ' lateral runs have added their results.
            CalculateRatiosAndPassLoads(MyAxLoads, RES.MyXML, DS, False, SP, RES, HA, MyTrapLoads)
            FileUtilities.DefaultLog.WriteMSG("4. Determine critical axial loads and stages.")
            ' Critical axial loads and stages are fixed here, before stages are marked calculated
            ' and before settlement is handed RES.
            RES.DetermineCriticalLoadsAndStages()
            Me.IsCalculated = True
            ' Marks every stage 0..nStages as calculated, including stages whose RES.IsActive is
            ' False.
            For i = 0 To nStages
                DS.Stages(i).IsCalculated = True
            Next
            FileUtilities.DefaultLog.WriteMSG("5. Perform settlement analysis.")
            ' Settlement works on the same copied soils and on the critical values just
            ' determined. Its critical results are then passed back into DS.
            PerformSettlementAnalysis(tempSoils, SP, DS, HA, RES, flag_PositiveOnly)
            SettlementAnalysis_PassCriticalValuesToDS(RES, HA)

            SetStressRatios_PYresponseList(DS, RES, MyAxLoads)
            RES.TorqueIsCalculated = False
            ' Torque analysis runs only for a helical pile whose first-stage settings have a
            ' non-negative TorqueFactorProfile and PerformTorqueAnalysis set.
            ' RES.TorqueIsCalculated is cleared just before this check, so it starts False on
            ' every run.
            If SP.IsHelical = True AndAlso HA(0).TorqueFactorProfile >= 0 And HA(0).PerformTorqueAnalysis = True Then
                FileUtilities.DefaultLog.WriteMSG("5.5 Perform torque analysis for helical pile.")
                CalculateInstallationTorqueDepthAnalysis(DS, tempSoils, SP, HA(0), RES, OptionLimitSVEtoTopOfPile, P3, MyTrapLoads)
            End If

            ' Wave and flow pressures for every stage are computed before the lateral loop, which
            ' may build wave trap loads from each stage's stress points.
            Call CalculateWaveAndFlowPressuresForAllStagesSinglePile(DS, SP, RES)


            'do lateral analysis on each of the stages 
            Dim AnalysisType As Integer
            Dim ULStype As Integer

            Dim MyN As Integer
            Dim flag_positive_forces As Boolean = True
            ' Walks every stage slot RES holds. The code set, the lateral result arrays and
            ' HA(MyN) are all indexed by the same MyN, so HA needs one entry per stage.
            For MyN = 0 To RES.IsActive.GetUpperBound(0)
                Dim MYCODE As SoilCodeDefaults.SoilCodeSet = New SoilCodeDefaults.SoilCodeSet
                Call SoilCodeDefaults.Reset_SoilCode(MYCODE)
                ' Each stage gets a freshly reset code set, which is then filled from the design
                ' section's user code for that stage. The first case's F_RES factor from it is
                ' handed to every lateral run.
                Call DS.Return_TempUserCode(MyN, DS.Return_UserCodeIndex, MYCODE)
                ' Lateral result arrays for both directions are resized for every stage, active or
                ' not.
                RES.Redim_LateralStageResults(RES.LateralPY(MyN), HA(MyN))
                RES.Redim_LateralStageResults(RES.LateralPY_YY(MyN), HA(MyN))

                ' Lateral work runs only for active stages whose settings do not ignore lateral
                ' analysis of single piles.
                If RES.IsActive(MyN) = True AndAlso HA(MyN).LateralAssume.IgnoreLateralAnalysisSinglepiles = False Then

                    'Downdrag HELPER (Downdrag.vb)
                    Dim iNeutralZone As Integer = -1
                    Dim DOWNDRAG_LoadCase As SummaryTableBuilder.LoadCalculator

                    ' Downdrag runs when its analysis type is above zero. Shaft resistance from
                    ' the stage's stress points is passed on first, and then the downdrag load
                    ' case is generated. Otherwise no downdrag case is generated for the stage and
                    ' iNeutralZone stays -1.
                    If HA(MyN).DownDragSettings.ANALYSIS_TYPE > 0 Then
                        DOWNDRAG_LoadCase = New SummaryTableBuilder.LoadCalculator
                        MOD_DownDrag.DownDragAnalysis.PassDownDragFromShaftResistance(RES.StressPoints(MyN))
                        DOWNDRAG_LoadCase = MOD_DownDrag.DownDragAnalysis.GenerateDownDragLoads(HA(MyN).DownDragSettings,
                                                                                                RES.StressPoints(MyN),
                                                                                                flag_positive_forces,
                                                                                                iNeutralZone,
                                                                                                RES,
                                                                                                MyN,
                                                                                                Me,
                                                                                                DS,
                                                                                                SP,
                                                                                                HA(MyN),
                                                                                                MyAxLoads,
                                                                                                MyTrapLoads,
                                                                                                MYCODE,
                                                                                                P3)
                    End If

                    Dim Mywaveloads As SummaryTableBuilder.LoadCalculator
                    ' Wave trap loads are built only when the stage has a wave design method or a
                    ' flood calculation mode above zero.
                    If DS.Stages(MyN).WaveSettings.DesignMethod > 0 Or DS.Stages(MyN).FloodSettings.CalculationMode > 0 Then
                        Mywaveloads = GenerateWaveTrapLoadForLateralAnalysis(RES.StressPoints(MyN), SP, DS, MyN)
                    End If
                    If EnableLateralPileAnalysis = True Then
                        FileUtilities.DefaultLog.WriteMSG("6.0: Lateral analysis for stage " & CStr(MyN))
                        ' The stage's analysis type is saved here and written back after the runs,
                        ' so HA(MyN) keeps its value from before the runs whatever they leave in
                        ' it.
                        AnalysisType = HA(MyN).LateralAssume.AnalysisType
                        FileUtilities.DefaultLog.WriteMSG("6.1: Adjust P-Y reduction factors for lateral pile analysis.")
                        ' P-Y multipliers are adjusted only in deep-foundation mode 1, from the
                        ' Preduction list. AdjustPYfactorsForLatAnalysis decides which factor the
                        ' stage uses.
                        If DS.DeepFNDanalysisMode = 1 Then AdjustPYfactorsForLatAnalysis(Preduction, HA(MyN), MyN, SP.GetLength)
                        ' Type 1 runs two passes in order: ULS type 1 with both flags False, then
                        ' ULS type 0 with both flags True on the given loads. Other types run a
                        ' single pass and use their own type number as the ULS type.
                        If HA(MyN).LateralAssume.AnalysisType = 1 Then
                            FileUtilities.DefaultLog.WriteMSG("6.2 Perform push over lateral pile analysis.")
                            ULStype = 1
                            PerformLateralAnalysisOneStage(MyN, ULStype, False, DS, SP, HA(MyN), RES, MyAxLoads, MyTrapLoads, MYCODE.Cases(0).F_RES, DOWNDRAG_LoadCase, iNeutralZone, False, Mywaveloads, P3, flag_positive_forces)
                            FileUtilities.DefaultLog.WriteMSG("6.3 Perform lateral pile analysis with given loads")
                            ULStype = 0
                            PerformLateralAnalysisOneStage(MyN, ULStype, True, DS, SP, HA(MyN), RES, MyAxLoads, MyTrapLoads, MYCODE.Cases(0).F_RES, DOWNDRAG_LoadCase, iNeutralZone, True, Mywaveloads, P3, flag_positive_forces)
                        Else
                            FileUtilities.DefaultLog.WriteMSG("6.3 Perform lateral pile analysis with given loads")
                            PerformLateralAnalysisOneStage(MyN, HA(MyN).LateralAssume.AnalysisType, True, DS, SP, HA(MyN), RES, MyAxLoads, MyTrapLoads, MYCODE.Cases(0).F_RES, DOWNDRAG_LoadCase, iNeutralZone, True, Mywaveloads, P3, flag_positive_forces)
                        End If
                        HA(MyN).LateralAssume.AnalysisType = AnalysisType
                    Else
                        Dim fy_assumed As Double = MyAxLoads.HorizontalXPrimary(MyN)
                    End If
                End If
            Next

            ' GeneralType 2 piles also get stone column stress checks after the lateral loop.
            If SP.GeneralType = 2 Then
                CalculateStoneColumnStressChecks(SP, DS, RES)
            End If

            If EnableLateralPileAnalysis = True Then
                ' Structural checks are decided again per stage because the lateral runs have
                ' added results to RES.
                For i = 0 To nStages
                    RES.DetermineCriticalStructuralCheck(i)
                Next
                'redo for lateral loads as some have been added by each stage results
                CalculateRatiosAndPassLoads(MyAxLoads, RES.MyXML, DS, True, SP, RES, HA, MyTrapLoads)
                SetStressRatios_PYresponseList(DS, RES, MyAxLoads)
            End If
            ' Critical loads and stages are determined again so they reflect the later steps. This
            ' runs whether or not lateral analysis is enabled.
            RES.DetermineCriticalLoadsAndStages()
        End Sub
        ''' <summary>
        ''' Sizes RES for stages 0..nStages and, for helical piles, for the plate count, then copies
        ''' each stage's active flag from the pile. nPlates is an upper index and stays -1 for
        ''' non-helical piles. A helical anchor with plates 0..2 and an external pipe gives 2 + 1 =
        ''' 3.
        ''' </summary>
        Public Sub InitializeResultsetc(ByRef SP As MOD_Helical.Helical_Pile, ByRef RES As MOD_HelicalPileResults.HelicalPileResults, ByRef DS As SummaryTableBuilder.DesignSection)
            Dim nPlates As Integer = -1
            Dim nStages As Integer = DS.GetNumberOfStages()
            If SP.IsHelical = True Then
                nPlates = ModMain.HelicalAnchors(SP.Index).MyPlates.GetUpperBound(0)
                If ModMain.HelicalAnchors(SP.Index).HasExternalPipe = True Then nPlates += 1
            End If
            RES.Redim_ResultsNstages(nStages, False, nPlates)


            Dim i As Integer
            ' Mesh graphics results are rebuilt from empty. One entry per stage is added only when
            ' the design section's ModelType is 1; otherwise the list stays empty.
            RES.soilMeshResults.Clear()
            For i = 0 To nStages
                RES.IsActive(i) = SP.IsActive(i)
                If DS.ModelType = 1 Then
                    RES.soilMeshResults.Add(New DeformationPlotHelpers.PileGraphicsData)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Asks every non-helical section to check its material indexes. An exception from one
        ''' section is caught and ignored, so the remaining sections are still checked and the
        ''' analysis goes on.
        ''' </summary>
        Public Sub ExamineNonHelicalMaterialIndexes()
            For Each CITEM In ModMain.NonHelicalSections
                Try
                    CITEM.CheckMaterialIndexes()
                Catch ex As Exception

                End Try
            Next
        End Sub
        ''' <summary>
        ''' Repeats Analyze up to and including torque analysis, with result sizing written inline
        ''' and without the material index check. After that, for each active stage, it only passes
        ''' shaft resistance to downdrag and generates the downdrag load case. Wave and flow
        ''' pressures, lateral runs and the second ratio pass are not done here;
        ''' FEMpostanalysisDesignSingle holds the later structural and ratio steps.
        ''' </summary>
        Public Sub FEMprerequisitesSingle(ByRef P3 As CountryLookup.ProjectModel, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef DS As SummaryTableBuilder.DesignSection, ByRef DSindex As Integer, ByRef SP As MOD_Helical.Helical_Pile,
                                 ByRef HA As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef RES As MOD_HelicalPileResults.HelicalPileResults,
                                 ByRef MyB As BoringHelpers.Boring, ByRef MyAxLoads As Loads.LoadGroup, ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator,
                                 ByVal OptionLimitSVEtoTopOfPile As Boolean, Optional ByVal Preduction As List(Of Double) = Nothing,
                                 Optional ByVal Predxx As List(Of Double) = Nothing, Optional ByVal Predyy As List(Of Double) = Nothing, Optional ByVal PRED_AXIAL As List(Of Double) = Nothing, Optional ByVal PRED_SIDE As List(Of Double) = Nothing)
            Dim tempSoils As New List(Of EarthPressure.SoilLayer2)
            Dim flag_PositiveOnly As Boolean = True
            Dim i As Integer
            For i = 0 To MySoils.Count - 1
                tempSoils.Add(New EarthPressure.SoilLayer2)
                MySoils(i).CopyTo(tempSoils(i), False)
            Next


            Dim nStages As Integer = DS.GetNumberOfStages()

            Me.IsCalculated = False
            MyAxLoads.CalculateAllLoadsAllStages(DS)

            'initialize results
            Dim nPlates As Integer = -1
            If SP.IsHelical = True Then
                nPlates = ModMain.HelicalAnchors(SP.Index).MyPlates.GetUpperBound(0)
                If ModMain.HelicalAnchors(SP.Index).HasExternalPipe = True Then nPlates += 1
            End If
            RES.Redim_ResultsNstages(nStages, False, nPlates)

            RES.soilMeshResults.Clear()
            For i = 0 To nStages
                RES.IsActive(i) = SP.IsActive(i)
                If DS.ModelType = 1 Then
                    RES.soilMeshResults.Add(New DeformationPlotHelpers.PileGraphicsData)
                End If
            Next


            'Get soil capacities
            If HA(0).PerformDepthAnalysis = False Then
                FileUtilities.DefaultLog.WriteMSG("1. Analyze axial capacity for helical pile")
                Me.CalculateSupportCapacities(DS, SP, tempSoils, RES.MyXML, RES, MyB, nStages, HA, OptionLimitSVEtoTopOfPile, PRED_AXIAL, PRED_SIDE, P3,
                                              flag_PositiveOnly)
            Else
                FileUtilities.DefaultLog.WriteMSG("1. Analyze axial capacity for nonhelical pile")
                Me.CalculateSupportCapacitiesDepthAnalysis(DS, SP, tempSoils, RES.MyXML, RES, MyB, nStages, HA, MyAxLoads, OptionLimitSVEtoTopOfPile, P3,
                                                           MyTrapLoads, flag_PositiveOnly)
            End If
            If SP.IsHelical = True Then
                FileUtilities.DefaultLog.WriteMSG("2. Analyze structural capacity for helical pile")
                CalculateStructuralCapAllStages(SP, DS, ModMain.HelicalAnchors, RES, MyAxLoads, HA)
            End If


            FileUtilities.DefaultLog.WriteMSG("3. Calculate axial ratios and pass loads.")
            CalculateRatiosAndPassLoads(MyAxLoads, RES.MyXML, DS, False, SP, RES, HA, MyTrapLoads)

            FileUtilities.DefaultLog.WriteMSG("4. Determine critical axial loads and stages.")
            RES.DetermineCriticalLoadsAndStages()
            Me.IsCalculated = True
            For i = 0 To nStages
                DS.Stages(i).IsCalculated = True
            Next

            FileUtilities.DefaultLog.WriteMSG("5. Perform settlement analysis.")
            PerformSettlementAnalysis(tempSoils, SP, DS, HA, RES, flag_PositiveOnly)

            SettlementAnalysis_PassCriticalValuesToDS(RES, HA)

            SetStressRatios_PYresponseList(DS, RES, MyAxLoads)
            RES.TorqueIsCalculated = False
            If SP.IsHelical = True AndAlso HA(0).TorqueFactorProfile >= 0 And HA(0).PerformTorqueAnalysis = True Then
                FileUtilities.DefaultLog.WriteMSG("5.5 Perform torque analysis for helical pile.")
                CalculateInstallationTorqueDepthAnalysis(DS, tempSoils, SP, HA(0), RES, OptionLimitSVEtoTopOfPile, P3, MyTrapLoads)
            End If

            Dim MyN As Integer
            For MyN = 0 To RES.IsActive.GetUpperBound(0)
                Dim MYCODE As SoilCodeDefaults.SoilCodeSet = New SoilCodeDefaults.SoilCodeSet
                Call SoilCodeDefaults.Reset_SoilCode(MYCODE)
                Call DS.Return_TempUserCode(MyN, DS.Return_UserCodeIndex, MYCODE)
                RES.Redim_LateralStageResults(RES.LateralPY(MyN), HA(MyN))
                RES.Redim_LateralStageResults(RES.LateralPY_YY(MyN), HA(MyN))

                If RES.IsActive(MyN) = True AndAlso HA(MyN).LateralAssume.IgnoreLateralAnalysisSinglepiles = False Then

                    'Downdrag HELPER (Downdrag.vb)
                    Dim iNeutralZone As Integer = -1
                    Dim DOWNDRAG_LoadCase As SummaryTableBuilder.LoadCalculator = Nothing

                    If HA(MyN).DownDragSettings.ANALYSIS_TYPE > 0 Then
                        DOWNDRAG_LoadCase = New SummaryTableBuilder.LoadCalculator
                        MOD_DownDrag.DownDragAnalysis.PassDownDragFromShaftResistance(RES.StressPoints(MyN))
                        ' Receives flag_PositiveOnly where Analyze passes its own
                        ' flag_positive_forces; both are True in these methods.
                        DOWNDRAG_LoadCase = MOD_DownDrag.DownDragAnalysis.GenerateDownDragLoads(HA(MyN).DownDragSettings,
                                                                                                RES.StressPoints(MyN),
                                                                                                flag_PositiveOnly,
                                                                                                iNeutralZone,
                                                                                                RES,
                                                                                                MyN,
                                                                                                Me, DS, SP, HA(MyN), MyAxLoads, MyTrapLoads, MYCODE, P3)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Finishes a design from stress point results held in RES. It combines them, then runs
        ''' coded structural checks per stage on RES.StressPoints(i) with HA(i). When lateral
        ''' analysis is enabled it then redoes the critical structural checks, the ratios with the
        ''' lateral flag True and the stress ratios. Finally it fixes critical loads and stages. HA
        ''' and RES.StressPoints must hold entries for every stage 0..nStages.
        ''' </summary>
        Public Sub FEMpostanalysisDesignSingle(ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef DS As SummaryTableBuilder.DesignSection, ByRef DSindex As Integer, ByRef SP As MOD_Helical.Helical_Pile,
                                 ByRef HA As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef RES As MOD_HelicalPileResults.HelicalPileResults,
                                 ByRef MyB As BoringHelpers.Boring, ByRef MyAxLoads As Loads.LoadGroup, ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator,
                                 ByVal OptionLimitSVEtoTopOfPile As Boolean, Optional ByVal Preduction As List(Of Double) = Nothing,
                                 Optional ByVal Predxx As List(Of Double) = Nothing, Optional ByVal Predyy As List(Of Double) = Nothing, Optional ByVal PRED_AXIAL As List(Of Double) = Nothing, Optional ByVal PRED_SIDE As List(Of Double) = Nothing)

            Dim nStages As Integer = DS.GetNumberOfStages()
            ' Stress point results are combined before the per-stage checks that read
            ' RES.StressPoints.
            RES.SetCombinedStressPointResults()
            Dim i As Integer
            For i = 0 To nStages
                CalculateStructuralCapacityWithCodesStressPoints(i, SP, DS, ModMain.HelicalAnchors, RES.StressPoints(i), HA(i), RES, MyAxLoads, True, True)
            Next
            If EnableLateralPileAnalysis = True Then
                For i = 0 To nStages
                    RES.DetermineCriticalStructuralCheck(i)
                Next
                'redo for lateral loads as some have been added by each stage results
                CalculateRatiosAndPassLoads(MyAxLoads, RES.MyXML, DS, True, SP, RES, HA, MyTrapLoads)
                SetStressRatios_PYresponseList(DS, RES, MyAxLoads)
            End If
            RES.DetermineCriticalLoadsAndStages()
        End Sub
        ''' <summary>
        ''' Turns P-Y multipliers off, then back on only when the stage's reduction factor differs
        ''' from 1. The factor index is the stage number clamped to the list's last entry: with
        ''' Preduction {0.8, 0.6}, stage 0 uses 0.8 and stages 1 and up use 0.6. The chosen factor
        ''' is passed to SetPYMult with 1 and the pile length. A Nothing or empty list leaves
        ''' multipliers off.
        ''' </summary>
        Private Sub AdjustPYfactorsForLatAnalysis(ByRef Preduction As List(Of Double), ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef MyN As Integer, ByVal PileLength As Double)
            HA.LateralAssume.UsePYmultipliers = False
            If Preduction Is Nothing OrElse Preduction.Count = 0 Then Exit Sub
            Dim nMyred As Integer = Preduction.Count - 1
            If MyN <= nMyred Then nMyred = MyN
            If Preduction(nMyred) <> 1 Then
                HA.LateralAssume.UsePYmultipliers = True
                Call HA.SetPYMult(Preduction(nMyred), 1, PileLength)
            End If

        End Sub
        ''' <summary>
        ''' Applies the same stage-to-factor rule as AdjustPYfactorsForLatAnalysis directly to a
        ''' LateralAssume object instead of to the full settings.
        ''' </summary>
        Private Sub AdjustPYfactorsForLatAnalysisXY(ByRef Preduction As List(Of Double), ByRef LateralAssume As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByRef MyN As Integer, ByVal PileLength As Double)
            LateralAssume.UsePYmultipliers = False
            If Preduction Is Nothing OrElse Preduction.Count = 0 Then Exit Sub
            Dim nMyred As Integer = Preduction.Count - 1
            If MyN <= nMyred Then nMyred = MyN
            If Preduction(nMyred) <> 1 Then
                LateralAssume.UsePYmultipliers = True
                Call LateralAssume.SetPYMult(Preduction(nMyred), 1, PileLength)
            End If

        End Sub
        Public Sub CalculateSupportCapacities(ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As MOD_Helical.Helical_Pile, ByRef tempSoils As List(Of EarthPressure.SoilLayer2),
                                              ByRef MyXL() As FormulaFormatting.FractionBuilder, ByRef RES As MOD_HelicalPileResults.HelicalPileResults,
                                              ByRef MyB As BoringHelpers.Boring, ByRef nStages As Integer, ByRef HA As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings),
                                              ByRef OptionLimitSVEtopOfPile As Boolean, PRED_AXIAL As List(Of Double), PRED_SIDE As List(Of Double), ByRef P3 As CountryLookup.ProjectModel,
                                              ByVal OptIncludeExternalRC As Boolean)
            'reset fdepth values
            RES.FdepthCOMP = Nothing
            ' The compression, tension and Z depth results are reset before
            ' CalculateCapacitiesBase fills them from the helical anchor catalogue. Both callers
            ' in this class pass flag_PositiveOnly as OptIncludeExternalRC.
            RES.FdepthCOMP_ULT = Nothing
            RES.FdepthTEN = Nothing
            RES.FdepthTEN_ULT = Nothing
            RES.Zdepth = Nothing
            CalculateCapacitiesBase(P3, DS, ModMain.HelicalAnchors, MyB, tempSoils, MyXL, SP, RES, nStages, HA, OptionLimitSVEtopOfPile, OptIncludeExternalRC, PRED_AXIAL, PRED_SIDE)
        End Sub

    End Class
#End Region

#End Region
End Module
