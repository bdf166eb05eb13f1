Option Strict Off
Option Explicit On

Imports clipper2lib

Partial Module MOD_DesignSection

    Partial Public Class DesignSection

#Region "import output FEM"
        ''' <summary>
        ''' Does nothing when nDesignSection is -1. The analysis type is read from
        ''' DesignSections(nDesignSection), while the output folder comes from DSindex.
        ''' </summary>
        Public Sub ImportOutputFEM(ByRef DSindex As Integer)
            If nDesignSection = -1 Then Exit Sub
            ' Only analysis type 2 can have per-step output. All other types read one result set
            ' per stage.
            If MOD_3D_Project.DesignSections(nDesignSection).Stages(StageCur).GeneralInfo.LateralAssume.AnalysisType <> 2 Then
                systematicFEMmodel.importOutputOPENSEES(OpenSeesDIR & "FEM\DS" & DSindex & "\", StageCur)
            Else
                If MOD_3D_Project.DesignSections(DSindex).currentDynaStep > -1 Then
                    ' Dynamic output is addressed by a label built from the stage and step. For
                    ' example, stage 2 and step 5 give "stg2dyn5".
                    systematicFEMmodel.importOutputOPENSEES(OpenSeesDIR & "FEM\DS" & DSindex & "\", "stg" & StageCur & "dyn" & MOD_3D_Project.DesignSections(DSindex).currentDynaStep)
                Else
                    systematicFEMmodel.importOutputOPENSEES(OpenSeesDIR & "FEM\DS" & DSindex & "\", StageCur)

                End If
            End If

        End Sub
#End Region


#Region "creating systematicFEMmodel3D"
        ''' <summary>
        ''' Rebuilds the model from scratch, so any earlier systematicFEMmodel is discarded.
        ''' Surfaces, water tables and layers are added once per stage, in stage order.
        ''' </summary>
        Public Sub ImportModelinSystematicFEMsinglepilegroup()
            systematicFEMmodel = New systematicFEMmodel3D
            ' The box's y extent is centred on the first footing and is as wide as the x extent,
            ' so the plan is square. For example, Left 0, Right 20 and y 5 give y from -5 to 15.
            Dim y1 As Double = Footings(0).CenterY - (ProjectInfo.Right - ProjectInfo.Left) / 2
            Dim y2 As Double = Footings(0).CenterY + (ProjectInfo.Right - ProjectInfo.Left) / 2

            systematicFEMmodel.addBoxDimensions(ProjectInfo.Left, y1, ProjectInfo.Bottom, ProjectInfo.Right, y2)
            systematicFEMmodel.DS = Me

            For stk = 0 To Stages.Count - 1
                Dim xC As New List(Of Double)
                Dim yC As New List(Of Double)
                For stp = 0 To Stages(stk).LeftSurface.GetUpperBound(0)
                    xC.Add(Stages(stk).LeftSurface(stp).X)
                    yC.Add(Stages(stk).LeftSurface(stp).Y)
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
                For stp = 0 To Stages(stk).LeftSurface.GetUpperBound(0)
                    xC.Add(Stages(stk).LeftSurface(stp).X)
                    yC.Add(Stages(stk).LeftSurface(stp).Y)
                Next
                systematicFEMmodel.StageSurfaces.Add(systematicFEMmodel.createSurfacePlainStrain(xC, yC))
            Next

            Dim bor = BoringAtX((systematicFEMmodel.boxXi + systematicFEMmodel.boxXf) / 2, 0, MOD_3D_Project.Project3D.Soils)
            For k = 1 To bor.Nlayers
                systematicFEMmodel.soilLayers.Add(systematicFEMmodel.createSurfacePlainStrainConstant(bor.EL(k)))
            Next

            For p = 0 To Supports.Count - 1
                ' Head rotation fixity comes from stage 0 only and is applied to every pile.
                systematicFEMmodel.addPile(Supports(p), Stages(0).GeneralInfo.LateralAssume.HeadIsFixedForRotation)
            Next

        End Sub


#End Region

        ''' <summary>
        ''' Returns True and puts a message in temps when a footing analysis needs a module that is
        ''' not enabled. Otherwise it returns False and leaves temps unchanged.
        ''' </summary>
        Public Function Warnforcaps(ByRef temps As Object) As Boolean
            ' Checks run only when there are footings and DeepFNDanalysisMode is above 0.
            If Footings.Count > 0 And DeepFNDanalysisMode > 0 Then
                ' The pile cap check comes first, so its message takes priority over the pile raft
                ' message.
                If Not EnablePileGroups Then
                    temps = "Pile cap module not enabled. Please contact sales@vendor.example to purchase."
                    Return True
                End If

                If Not EnablePileRafts Then
                    ' One footing marked as a pile raft is enough to trigger the warning.
                    For Each ft In Footings
                        If ft.TreatAsPileRaft Then
                            temps = "Pile raft module not enabled. Please contact sales@vendor.example to purchase. "
                            Return True
                        End If
                    Next
                End If


            End If
        End Function


#Region "Footings"

        Public Sub CalculateFootingLoads()
            For Each ft In Footings
                For Each lg In ft.MyLoads
                    lg.CalculateAllLoadsAllStages(Me)
                Next
            Next
        End Sub

#End Region

        ''' <summary>
        ''' Combines each footing's summary into the section-wide maxima. Footings are recomputed
        ''' first, and the totals start from 0, so no total ends up below 0.
        ''' </summary>
        Public Sub CalculatePileCapSummary()
            PileCapPileSummary.Vxmax = 0
            PileCapPileSummary.Vymax = 0
            PileCapPileSummary.Mxmax = 0
            PileCapPileSummary.Mymax = 0
            PileCapPileSummary.Dxmax = 0
            PileCapPileSummary.Dymax = 0
            PileCapPileSummary.Dmax = 0
            PileCapPileSummary.Vmax = 0
            PileCapPileSummary.Mmax = 0
            PileCapPileSummary.Dmax = 0
            PileCapPileSummary.Pmax = 0
            PileCapPileSummary.Pmin = 0
            For Each ft In Footings
                ft.RES.CalculatePileCapSummary(ft)
                ' Each component's maximum is taken separately, so the combined values can come
                ' from different footings.
                PileCapPileSummary.Dxmax = Math.Max(PileCapPileSummary.Dxmax, ft.RES.Summary.Dxmax)
                PileCapPileSummary.Dymax = Math.Max(PileCapPileSummary.Dymax, ft.RES.Summary.Dymax)
                PileCapPileSummary.Dmax = Math.Max(PileCapPileSummary.Dmax, ft.RES.Summary.Dmax)
                PileCapPileSummary.Mxmax = Math.Max(PileCapPileSummary.Mxmax, ft.RES.Summary.MaxValue3)
                PileCapPileSummary.Mymax = Math.Max(PileCapPileSummary.Mymax, ft.RES.Summary.MaxValue4)
                PileCapPileSummary.Mmax = Math.Max(PileCapPileSummary.Mmax, ft.RES.Summary.Mmax)
                PileCapPileSummary.MxMaxCap = Math.Max(PileCapPileSummary.MxMaxCap, ft.RES.Summary.MaxValue5)
                PileCapPileSummary.MyMaxCap = Math.Max(PileCapPileSummary.MyMaxCap, ft.RES.Summary.MaxValue6)
                PileCapPileSummary.Vxmax = Math.Max(PileCapPileSummary.Vxmax, ft.RES.Summary.MaxValue1)
                PileCapPileSummary.Vymax = Math.Max(PileCapPileSummary.Vymax, ft.RES.Summary.MaxValue2)
                PileCapPileSummary.Pmax = Math.Max(PileCapPileSummary.Pmax, ft.RES.Summary.Pmax)
            Next
            ' Vmax is the larger of the directional maxima. For example, footing A with Vx 10 and
            ' Vy 3 plus footing B with Vx 4 and Vy 12 gives Vmax 12.
            PileCapPileSummary.Vmax = Math.Max(PileCapPileSummary.Vxmax, PileCapPileSummary.Vymax)
            ' Mmax keeps the largest value among the per-footing Mmax and both directional maxima.
            PileCapPileSummary.Mmax = Math.Max(PileCapPileSummary.Mmax, Math.Max(PileCapPileSummary.Mxmax, PileCapPileSummary.Mymax))
            PileCapPileSummary.MmaxCAP = Math.Max(PileCapPileSummary.MxMaxCap, PileCapPileSummary.MyMaxCap)
            PileCapPileSummary.Dmax = Math.Max(PileCapPileSummary.Dxmax, PileCapPileSummary.Dymax)
            ' Pmax is never below 1 after this line, even when there are no footings.
            PileCapPileSummary.Pmax = Math.Max(PileCapPileSummary.Pmax, 1)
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
            X.WriteElementString("TimberDesignCode", TimberCodeIndex)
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
            X.WriteElementString("PerformTorque", PerformTorqueAnalysis)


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

            WriteStringListToXML(X, "SuProfileTags", SuProfileTags, "list")

            X.WriteElementString("ModelType", ModelType)

            WriteAllStagesToXML(X)

            WriteAllSurchargesToXML(X)
            WriteAllFootingsToXML(X)
            X.WriteEndElement()
        End Sub


    End Class


End Module
