Partial Module SummaryTableBuilder
    Partial Public Class DesignSection

        Public Sub CalculateDesignSection(ByRef MySoils As List(Of MODsoils.Soil), ByRef DSindex As Integer, ByRef P3 As Project3D_Deep)
            ' Any runtime error jumps to the end and returns without a message. IsCalculated keeps
            ' its last value, which is True once the simple or FEM pile analysis has finished.
            On Error GoTo ERROR_eval
            IsCalculated = False
            Me.PassFromLinkedDesignSection(DSindex)

            ' -1 marks that no SPT records exist; otherwise the stored index is kept.
            If P3.SPT_Records Is Nothing Then
                Me.SPTindex = -1
            ElseIf P3.SPT_Records.Count <= 0 Then
                Me.SPTindex = -1
            End If

            'analyze each helical pile in Me.HelicalPiles
            'Local declarations
            Dim notEnabled As Boolean
            Dim analysisCalculator As MOD_PileSettlementAnalysis.PileAnalysisCalculator
            'Set empty local Project information.
            Dim TempSoils As New List(Of MODsoils.Soil)
            'Copy all global Project soils to empty temp project information object. Do not copy results
            For i As Integer = 0 To MySoils.Count - 1
                TempSoils.Add(New MODsoils.Soil)
                'copy original to temp
                MySoils(i).CopyTo(TempSoils(i), False)
            Next
            IsCalculated = False

            ' Cap and bridge modes turn off depth analysis in the stored settings of every stage,
            ' not in a copy.
            If Me.DeepFNDanalysisMode > 0 Then
                'cycle through and set all stages to not perform depth analysis
                For i = 0 To Me.Stages.Count - 1
                    Me.Stages(i).HelicalSettings.PerformDepthAnalysis = False
                Next

            End If

            analysisCalculator = New MOD_PileSettlementAnalysis.PileAnalysisCalculator

            Dim TempHA_Settings As New List(Of Helical_Analysis_Settings)

            '****temp fix
            'FILL IN SOIL EQUATIONS //Temp fix only
            If Me.Stages(0).HelicalSettings.SoilFrictionFromSPT > 0 Then
                Me.Options.SoilFrictionSPT_Equation = Me.Stages(0).HelicalSettings.SoilFrictionFromSPT
            End If
            If Me.Stages(0).HelicalSettings.Soil_EstimateE_FromSPT = True Then
                Me.Options.EstimateE_FromSPT = True
            End If

            If Me.Stages(0).HelicalSettings.Soil_EstimateSu_FromSPT = True Then
                Me.Options.EstimateSu_FromSPT = True
            End If

            If Me.Stages(0).HelicalSettings.Soil_EstimateOCR_FromSPT = True Then
                Me.Options.EstimateKoOCR_FromSPT = True
            End If
            '****temp fix

            For i As Integer = 0 To Me.GetNumberOfStages
                Dim ana_HS As New Helical_Analysis_Settings(Me.ProjectInfo)
                Me.Stages(i).HelicalSettings.CopyTo(ana_HS)
                ana_HS.UseCpt = Me.UseCpt
                ana_HS.TorqueFactorProfile = Me.TorqueFactorProfile

                TempHA_Settings.Add(ana_HS)
            Next

            FileUtilities.DefaultLog.SetDefault()
            FileUtilities.DefaultLog.FilePath = FileUtilities.DefaultLog.BasePath & "AnalysisLog.TXT"
            FileUtilities.DefaultLog.StartFile()
            If Me.DeepFNDanalysisMode = 0 Then

                If Me.ModelType = 1 Then
                    'FEM deep
                    Dim g As Boolean = Me.Supports(0).IsHelical
                    If EnableFEM = False Then
                        MsgBox("FEM module not enabled. Please visit Contoso Geotech to purchase.", vbOKOnly + vbExclamation, MyProgName & ": Warning")
                        Exit Sub
                    Else
                        ' The order matters: the model is built and run in OpenSees, each pile's
                        ' prerequisites are set, the output is imported, and only then does the
                        ' post-analysis read the imported results.
                        Me.runFEManalysisSinglePile(DSindex)
                        For Each HP In Me.Supports
                            analysisCalculator.FEMprerequisitesSingle(P3, TempSoils, Me, DSindex, HP.MyPile, TempHA_Settings, HP.MyRes, P3.Borings(Me.BoringIndex), HP.MyLoads, HP.myLoadsTrap, False, Nothing, Nothing, Nothing, Nothing, Nothing)
                        Next

                        Me.ImportOutputFEM(DSindex)

                        'analyze post analysis
                        For Each HP In Me.Supports
                            analysisCalculator.FEMpostanalysisDesignSingle(TempSoils, Me, DSindex, HP.MyPile, TempHA_Settings, HP.MyRes, P3.Borings(Me.BoringIndex), HP.MyLoads, HP.myLoadsTrap, False, Nothing, Nothing, Nothing, Nothing, Nothing)
                        Next
                        Me.DetermineCriticalLoadsAndStages()

                    End If
                Else

                    'Analyzes pile for each stage and soil case
                    For Each HP In Me.Supports

                        analysisCalculator.Analyze(P3, TempSoils, Me, DSindex, HP.MyPile, TempHA_Settings, HP.MyRes, P3.Borings(Me.BoringIndex), HP.MyLoads, HP.myLoadsTrap, False, Nothing, Nothing, Nothing, Nothing, Nothing)




                    Next
                End If

                Me.DetermineCriticalLoadsAndStages()

            End If

            FileUtilities.DefaultLog.CloseFile()

            ' This is set before the module checks and the cap or bridge design, so an early
            ' return at the warnings below still leaves the section marked calculated.
            Me.IsCalculated = True

            'Check if lateral pile analysis module is enabled
            If MOD_PileSettlementAnalysis.EnableLateralPileAnalysis = False Then
                For Each HP In Me.Supports
                    For i = 0 To Me.GetNumberOfStages()
                        If HP.MyLoads.HorizontalXPrimary(i) <> 0 Then
                            notEnabled = True
                            Exit For
                        End If
                    Next
                    If notEnabled = True Then
                        Exit For
                    End If
                Next
            End If
            If notEnabled = True Then
                MsgBox("Lateral pile analysis module not enabled. Please visit our website and purchase additional module.", vbOKOnly, MyProgName & ": Module not enabled")
            End If

            If Me.DeepFNDanalysisMode = 0 Then
                For Each HP In Me.Supports
                    HP.MyRes.UpdateLateralReportedDX(Me.Stages(0).HelicalSettings.LateralAssume, Me, False)
                    HP.MyRes.UpdateLateralReportedDY(Me.Stages(0).HelicalSettings.LateralAssume, Me, False)
                    HP.MyRes.UpdateLateralReportedCombined(Me.Stages(0).HelicalSettings.LateralAssume)
                Next
            End If

            Dim WarnModuleString As String
            Dim WarnModuleNotEnabled As Boolean

            ' The cap module check runs only in release builds. A warning returns before any cap
            ' or bridge design.
            If ModMain.VersionRelease Then
                WarnModuleNotEnabled = Warnforcaps(WarnModuleString)
            End If

            If WarnModuleNotEnabled = True Then
                MsgBox(WarnModuleString, vbOKOnly, MyProgName & ": Module not enabled")
                Exit Sub
            End If

            If Me.DeepFNDanalysisMode = 1 Then
                If Me.ModelType = 1 Then
                    'check deep flag
                    If ModMain.EnableFEM = False Then
                        MsgBox("FEM module not enabled. Please visit Contoso Geotech to purchase.", vbOKOnly + vbExclamation, MyProgName & ": Warning")
                        Exit Sub
                    End If


                    'FEM deep
                    'set wave pressures
                    For Each PC In Me.Footings
                        ' Results are resized to the stage count before the side wall and wave
                        ' pressures fill them.
                        PC.RES.Reset(P3.DesignSections(DSindex).GetNumberOfStages)
                        MOD_DeepCalculator.DeepCalculatorSimple.SetSideWallResultsForFooting(P3.DesignSections(DSindex), PC, P3)
                        Call New MOD_PileSettlementAnalysis.PileAnalysisCalculator().CalculateWaveAndFlowPressuresForAllStagesSingleFooting(P3.DesignSections(DSindex), PC, PC.RES, P3, True)
                    Next

                    'set piles to helicals
                    For i = 0 To Me.Footings(0).Piles.Count - 1
                        Dim temp As Boolean = Me.Footings(0).Piles(i).MyPile.IsHelical
                    Next


                    'lateral analysis of a pile group
                    Me.runFEManalysisSinglePilegroup(DSindex)

                    For Each PC In Me.Footings
                        analysisCalculator.RunPrerequisitesForFEM(PC, Me, DSindex, TempSoils, Me.UseDeepFoundation, TempHA_Settings, P3)
                    Next

                    Me.ImportOutputFEM(DSindex)

                    'scan back into the model
                    For FN As Integer = 0 To P3.DesignSections(DSindex).Footings.Count - 1
                        Dim PC As MOD_Footings.Footing = P3.DesignSections(DSindex).Footings(FN)

                        ' The maxima are zeroed so the ratios reflect only this run.
                        PC.RAT_MAX_STR = 0
                        PC.RAT_MAX_STR_MOMENT = 0
                        PC.RAT_MAX_STR_SHEAR = 0

                        analysisCalculator.SetPileCombinedDXallStages(PC.Piles)
                        analysisCalculator.SetCombinedMomentsAllStages(PC.Piles)
                        analysisCalculator.CalculatePileCapsAndChecksAllStages(PC, P3.DesignSections(DSindex), False, True)
                        analysisCalculator.Set3DgraphCapResults(PC)
                        analysisCalculator.SummarizeCriticalLateralPileResultsFooting(PC)

                        analysisCalculator.SetCriticalSummaryResults(PC.RES.Axial, PC.CapMeshResults)


                    Next
                Else
                    For Each PC In Me.Footings
                        analysisCalculator.AnalyzePileCapComplete(PC, Me, DSindex, TempSoils, Me.UseDeepFoundation, TempHA_Settings, P3)
                    Next
                End If

                'now run global design
                If Me.Footings.Count > 0 Then
                    If Me.ModelType = 1 Then
                        For fn = 0 To Me.Footings.Count - 1
                            ' FEM cap results must be passed before the critical loads are
                            ' determined from them.
                            MOD_PileSettlementAnalysis.PileAnalysisCalculator.PassCapResultsFrom3DFEM(Me.Footings(fn), Me, fn)
                        Next
                    End If
                    DetermineCriticalLoadsAndStagesFootings(True)

                    If EnablePileCapDesign Then
                        Dim fn As Integer = -1
                        For Each PC In Me.Footings
                            fn += 1
                            MOD_SlabStripGenerator.SlabStripGenerator.CalculateStripsForFooting(PC, Me.ProjectInfo, Me, fn)
                        Next

                        'set strip global
                        Me.SetFootingStripGlobal(DSindex, P3)
                        For Each PC In Me.Footings
                            ' These are cleared so repeated runs do not append stage results.
                            PC.PunchingResults.TopResults.Clear()
                            PC.PunchingResults.BottomResults.Clear()
                            MOD_SlabStripGenerator.SlabStripGenerator.CalculatePunchingZones(PC, Me)
                        Next
                        ' Punching zones are computed for all footings before any capacities are
                        ' checked.
                        For Each PC In Me.Footings
                            MOD_SlabStripGenerator.SlabStripGenerator.CalculatePunchingCapacitiesAndChecks(PC, Me)
                        Next
                    End If

                End If

                Me.IsCalculated = True

            ElseIf Me.DeepFNDanalysisMode = 2 Then
                'bridge model
                For i = 0 To Me.GetNumberOfStages
                    ' The last character of OpenSeesDIR is dropped, since the path is expected to
                    ' end with a separator. Every stage gets its static analysis before the design
                    ' runs once.
                    Me.Bridge.PerformStaticAnalysis(i, Me, DSindex, TempSoils, ModMain.OpenSeesDIR.Substring(0, ModMain.OpenSeesDIR.Length - 1))
                Next
                Me.Bridge.Bridgemodel.design(Me, analysisCalculator)

            End If


            Exit Sub
ERROR_eval:
        End Sub

        Public Sub CalculateFEMsingle()

        End Sub

        Public Sub calculateFEMpilegroup()

        End Sub

        ''' <summary>
        ''' Rebuilds the model from scratch, so any earlier systematicFEMmodel is discarded.
        ''' Surfaces, water tables and layers are added once per stage, in stage order.
        ''' </summary>
        Public Sub ImportModelinSystematicFEMsinglepilegroup()
            systematicFEMmodel = New systematicFEMmodel3D
            ' The box's y extent is centred on the first footing and is as wide as the x extent,
            ' so the plan is square. For example, Left 0, Right 20 and y 5 give y from -5 to 15.
            Dim y1 As Double = Footings(0).y - (ProjectInfo.Right - ProjectInfo.Left) / 2
            Dim y2 As Double = Footings(0).y + (ProjectInfo.Right - ProjectInfo.Left) / 2

            systematicFEMmodel.addBoxDimensions(ProjectInfo.Left, y1, ProjectInfo.Bottom, ProjectInfo.Right, y2)
            systematicFEMmodel.DS = Me

            For stk = 0 To Stages.Count - 1
                Dim xC As New List(Of Double)
                Dim yC As New List(Of Double)
                For stp = 0 To Stages(stk).SurfaceL.GetUpperBound(0)
                    xC.Add(Stages(stk).SurfaceL(stp).X)
                    yC.Add(Stages(stk).SurfaceL(stp).Y)
                Next
                systematicFEMmodel.StageSurfaces.Add(systematicFEMmodel.createSurfacePlainStrain(xC, yC))
            Next

            For stk = 0 To Stages.Count - 1
                ' Each stage's water level is taken at the middle of the box in x and stored as a
                ' flat surface.
                systematicFEMmodel.WaterTables.Add(systematicFEMmodel.createSurfacePlainStrainConstant(MODwater.Water_EL(stk, (systematicFEMmodel.boxXf + systematicFEMmodel.boxXi) / 2, Me, 0)))
            Next

            ' Soil layers come from the boring at the box's mid-x. Layer indices run from 1 to
            ' Nlayers, and each layer elevation becomes a flat surface.
            Dim bor = BoringAtX((systematicFEMmodel.boxXi + systematicFEMmodel.boxXf) / 2, 0, MOD_3D_Project.Project3D.Soils)
            For k = 1 To bor.Nlayers
                systematicFEMmodel.soilLayers.Add(systematicFEMmodel.createSurfacePlainStrainConstant(bor.EL(k)))
            Next

            For p = 0 To Footings.Count - 1
                systematicFEMmodel.addPilegroup(Footings(p))
            Next
        End Sub

        ''' <summary>
        ''' Unlike the pile-group model, this one adds no water tables. It places the piles from
        ''' Supports instead of pile groups.
        ''' </summary>
        Public Sub ImportModelinSystematicFEMSingle()
            systematicFEMmodel = New systematicFEMmodel3D

            ' The y limits reuse Left and Right, so the plan box spans the same range in x and y.
            systematicFEMmodel.addBoxDimensions(ProjectInfo.Left, ProjectInfo.Left, ProjectInfo.Bottom, ProjectInfo.Right, ProjectInfo.Right)
            systematicFEMmodel.DS = Me

            For stk = 0 To Stages.Count - 1
                Dim xC As New List(Of Double)
                Dim yC As New List(Of Double)
                For stp = 0 To Stages(stk).SurfaceL.GetUpperBound(0)
                    xC.Add(Stages(stk).SurfaceL(stp).X)
                    yC.Add(Stages(stk).SurfaceL(stp).Y)
                Next
                systematicFEMmodel.StageSurfaces.Add(systematicFEMmodel.createSurfacePlainStrain(xC, yC))
            Next

            Dim bor = BoringAtX((systematicFEMmodel.boxXi + systematicFEMmodel.boxXf) / 2, 0, MOD_3D_Project.Project3D.Soils)
            For k = 1 To bor.Nlayers
                systematicFEMmodel.soilLayers.Add(systematicFEMmodel.createSurfacePlainStrainConstant(bor.EL(k)))
            Next

            For p = 0 To Supports.Count - 1
                ' Head rotation fixity comes from stage 0 only and is applied to every pile.
                systematicFEMmodel.addPile(Supports(p), Stages(0).HelicalSettings.LateralAssume.HeadIsFixedForRotation)
            Next

        End Sub

        ''' <summary>
        ''' Writes one DesignSection element whose ID attribute is DSindex.
        ''' </summary>
        Public Sub WriteToXml(ByRef X As Xml.XmlWriter, ByRef DSindex As Integer)

            ' Any write that throws is skipped and writing carries on, so the element can come out
            ' partial without any error being raised.
            On Error Resume Next
            X.WriteStartElement("DesignSection")
            X.WriteAttributeString("ID", DSindex.ToString)


            X.WriteElementString("Name", Name)
            ' Numbers and Booleans are converted to text implicitly, because Option Strict is off.
            ' Booleans are written as True or False.
            X.WriteElementString("AngleFromY", AngleFromY)
            X.WriteElementString("Nstages", Nstages)

            ProjectInfoToXML(X, ProjectInfo, "Info")
            X.WriteElementString("UseRightWall", UseRightWall)

            WriteAllWaterToXML(X)

            WriteAllHelicalPilesToXML(X)

            WriteAllLoadGroupsToXML(X)

            X.WriteElementString("MySteelCode", MySteelCode)
            X.WriteElementString("MySupportSteelCodeALL", MySupportSteelCodeALL)
            X.WriteElementString("MySupportSteelCodeULT", MySupportSteelCodeULT)
            X.WriteElementString("UseServiceConcreteCodeIfApplicable", UseServiceConcreteCodeIfApplicable)
            ' The element name differs from the field name. A reader must look for
            ' TimberDesignCode.
            X.WriteElementString("TimberDesignCode", ConcCodeUlt)
            X.WriteElementString("SteelCodeIndex", SteelCodeIndex)
            X.WriteElementString("ConcCodeIndex", ConcCodeIndex)
            X.WriteElementString("MySupportConcCodeALL", MySupportConcCodeALL)
            X.WriteElementString("MySupportConcCodeULT", MySupportConcCodeULT)

            X.WriteElementString("BoringIndex", BoringIndex)
            X.WriteElementString("SPTIndex", SPTindex)
            X.WriteElementString("DCP_Index", DCP_Index)

            X.WriteElementString("Auto_Redesign_Supports", Auto_Redesign_Supports)
            X.WriteElementString("Auto_SoilKp", Auto_SoilKp)
            X.WriteElementString("Auto_SoilKp_Caquot", Auto_SoilKp_Caquot)
            X.WriteElementString("Auto_SoikKo_Paratie", Auto_SoikKo_Paratie)
            X.WriteElementString("STAT_nITER", STAT_nITER)
            X.WriteElementString("STAT_Confidence", STAT_Confidence)
            X.WriteElementString("STAT_Use", STAT_Use)
            X.WriteElementString("STAT_AutoSTRconfidence", STAT_AutoSTRconfidence)
            X.WriteElementString("ControlESP", ControlESP)
            X.WriteElementString("UseSoilBonds", UseSoilBonds)
            X.WriteElementString("SizeStandard", SizeStandard)
            X.WriteElementString("CopyParatieDirectory", CopyParatieDirectory)
            X.WriteElementString("StackDiagramsTypeL", StackDiagramsTypeL)
            X.WriteElementString("StackDiagramsTypeR", StackDiagramsTypeR)
            X.WriteElementString("LinkToDesignSection", LinkToDesignSection)
            X.WriteElementString("LinkIndex", LinkIndex)
            X.WriteElementString("IncludeInReport", IncludeInReport)

            X.WriteElementString("UseLoadCombination", UseLoadCombination)
            X.WriteElementString("LoadCombinationIndex", LoadCombinationIndex)

            X.WriteElementString("OptionSolveUntilStage", OptionSolveUntilStage)
            X.WriteElementString("OptionSolveUntilStageNumber", OptionSolveUntilStageNumber)
            X.WriteElementString("DoNotPerformStructuralDesign", DoNotPerformStructuralDesign)

            X.WriteElementString("ExamineHighSeismicReinfRequire", ExamineHighSeismicReinfRequire)
            X.WriteElementString("Crack_AllowWidth_ShortTerm", Crack_AllowWidth_ShortTerm)
            X.WriteElementString("Crack_AllowWidth_LongTerm", Crack_AllowWidth_LongTerm)
            X.WriteElementString("UseCustomLineMode", UseCustomLineMode)

            WriteAllLayerLinesToXML(X)
            WriteAllPorePressureLinesToXML(X)

            X.WriteElementString("UserDrivingSide", UserDrivingSide)
            X.WriteElementString("ProblemType", ProblemType)
            X.WriteElementString("OptionNoTension", OptionNoTension)
            X.WriteElementString("UpdateSuAtEveryStage", UpdateSuAtEveryStage)
            X.WriteElementString("CustomSoilLineTablePosition", CustomSoilLineTablePosition)
            X.WriteElementString("UseCustomResultAxisElevation", UseCustomResultAxisElevation)
            X.WriteElementString("CustomAxisElevationDifference", CustomAxisElevationDifference)
            X.WriteElementString("IncludeInReport", IncludeInReport)
            X.WriteElementString("TorqueFactorProfile", TorqueFactorProfile)
            ' The element name differs from the field name. A reader must look for PerformTorque.
            X.WriteElementString("PerformTorque", UseCpt)


            X.WriteElementString("CPTindex", CPTindex)
            X.WriteElementString("DeepFNDanalysisMode", DeepFNDanalysisMode)
            X.WriteElementString("ViewY", ViewY)
            X.WriteElementString("ViewWidth", ViewWidth)

            X.WriteElementString("meshrefinement", meshrefinement)
            X.WriteElementString("userMesh", userMesh)

            X.WriteElementString("meshNpilePY", meshNpilePY)
            X.WriteElementString("meshNpileFEM", meshNpileFEM)
            X.WriteElementString("meshSoilFEM", meshSoilFEM)
            X.WriteElementString("meshraftFEM", meshraftFEM)

            MOD_DesignSection.WriteStringListToXML(X, "SuProfileTags", SuProfileTags, "list")

            X.WriteElementString("ModelType", ModelType)

            WriteAllStagesToXML(X)

            WriteAllSurchargesToXML(X)
            WriteAllFootingsToXML(X)
            X.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Returns True when every point has exactly the same Y. There is no tolerance, so 1.0 and
        ''' 1.0000001 count as different. An array with one point, or none, counts as level.
        ''' </summary>
        Function CheckSurfaceIsLevel(ByRef S() As GraphDrawing2.DataPoint) As Boolean

            'Verify if the surface is level
            CheckSurfaceIsLevel = False
            ' If S is Nothing, the exception is caught here and the result stays False.
            Try
                For i = 1 To S.GetUpperBound(0)
                    If S(i).Y <> S(i - 1).Y Then
                        ' Stops at the first height change while the result is still False.
                        Exit Function
                    End If
                Next i
                CheckSurfaceIsLevel = True
            Catch ex As Exception

            End Try

        End Function

        ' DeepFNDanalysisMode codes as the 3D view reads them: 0 single pile, 1 pile cap, 2 bridge.
        Public Enum enumDeepFNDAnalysisMode
            SinglePile = 0
            PileCap = 1
            Bridge = 2
        End Enum

        Public UseCNmethodForSupportStiffness As Boolean = False

        Public WallElements As New List(Of Object)

        ''' <summary>
        ''' Any error returns False.
        ''' </summary>
        Public Function PushOverLateralAnalysisToBePerformed() As Boolean
            On Error GoTo L0
            Dim result As Boolean
            For i = 0 To Stages.GetUpperBound(0)
                If Stages(i).HelicalSettings.LateralAssume.AnalysisType = 1 Then result = True : Exit For
            Next i
L0:
            Return result
        End Function

    Public Surfaces() As SurfaceLineModule.LabelSeries 'Surface of soil to analyze

    Public UpdateBitmapsNow As Boolean  'Update bitmaps immediately after reading inputs parameters of section

    Public UpdateDetectionPathsNow As Boolean 'Update Paths only once after overall initialization of design sections

    Public FSslope As Double

    Public systematicFEMmodel As systematicFEMmodel3D

    Public PileCapPileSummary As MOD_HelicalPileResults.FootingPileSummary 'Summary of critical values for piles supporting the cap

    ''' <summary>
    ''' ModelType holds one of these two values.
    ''' </summary>
    Public Const ModelType_PY As Integer = 0

    Public Const ModelType_FEM As Integer = 1

    Public OptUseDistributionSurchargeApproachLEM As Integer 'Option to use the forces calculated either before angle based on 10deg approach (0); or after angle based on strip approach (1); or based on strip approach weighted by the angle (2)

    End Class
End Module
