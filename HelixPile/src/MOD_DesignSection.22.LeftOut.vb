' Rebuilds a design section from its XML node. Defaults are reset first; then each child element
' is matched by local name and either assigned from its text or passed to a dedicated reader, and
' unknown names are ignored. Water data is buffered and copied into the stages only when "Stages"
' is read, which also recomputes pile loads, so the water data takes effect only if "WaterData"
' comes earlier in the file. "ProjectInfo" also sets MyInfo and the global defaults, and sets view
' width 3 for imperial units unless a later "ViewWidth" overrides it. At the end, footing piles
' have their positions reset and helical plates generated, and footing loads are recalculated.
Partial Module MOD_DesignSection
    Partial Public Class DesignSection

        Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)
            CalculationState = 0
            SPTindex = -1  '-1->undefined
            TorqueFactorProfile = 0 '- 0 = control by Compression
            CPTindex = -1
            Me.Footings.Clear()
            Me.ViewWidth = 1     'here leave it 1 to avoid extreme zoom on plots. When system is in metric units it will be subsequenty loaded from xml

            Dim readWaterStages As New List(Of GroundWaterStageData) 'Temporary list to store water data
            For Each xn As Xml.XmlNode In XL.ChildNodes
                Select Case xn.LocalName
                    Case "Name" : Name = xn.InnerText
                    Case "AngleFromY" : AngleFromY = xn.InnerText
                    Case "Nstages" : Nstages = xn.InnerText
                    Case "ProjectInfo"
                        ProjectInfoHelper.ProjectInfoFromXML(xn, ProjectInfo)
                        MyInfo = ProjectInfo
                        ModMain.SetDefaultGlobal(GlobalXY, MyInfo)

                        If ProjectInfo.UnitSystem = myUnits.imperialUnits Then
                            Me.ViewWidth = 3 'Set the correct view width if imperial units
                        End If
                    Case "UseRightWall" : Me.UseRightWall = xn.InnerText
                    Case "WaterData" : ReadAllWaterDataFromXML(xn, Me.Water, Me, readWaterStages)
                    Case "HelicalPiles" : ReadAllHelicalPilesFromXML(xn)
                    Case "MyLoads" : ReadAllLoadGroupsFromXML(xn)
                    Case "MyLoadsTrap" : readAllLoadGroupsTrapFromXML(xn)
                    Case "MySteelCode" : Me.MySteelCode = xn.InnerText
                    Case "MySupportSteelCodeALL" : Me.MySupportConcCodeALL = xn.InnerText
                    Case "MySupportSteelCodeULT" : Me.MySupportConcCodeULT = xn.InnerText
                    Case "UseServiceConcreteCodeIfApplicable" : Me.UseServiceConcreteCodeIfApplicable = xn.InnerText
                    Case "TimberDesignCode" : Me.TimberCodeIndex = xn.InnerText
                    Case "SteelCodeIndex" : Me.SteelCodeIndex = xn.InnerText
                    Case "ConcCodeIndex" : Me.ConcCodeIndex = xn.InnerText

                    Case "MySupportConcCodeALL" : MySupportConcCodeALL = xn.InnerText
                    Case "MySupportConcCodeULT" : MySupportConcCodeULT = xn.InnerText
                    Case "BoringIndex" : BoringIndex = xn.InnerText
                    Case "SPTIndex" : SPTindex = xn.InnerText
                    Case "DCP_Index" : DCP_Index = xn.InnerText
                    Case "Auto_Redesign_Supports" : Auto_Redesign_Supports = xn.InnerText
                    Case "Auto_SoilKp" : Auto_SoilKp = xn.InnerText
                    Case "Auto_SoilKp_Caquot" : Auto_SoilKp_Caquot = xn.InnerText
                    Case "Auto_SoikKo_Paratie" : Auto_SoikKo_Paratie = xn.InnerText
                    Case "STAT_nITER" : STAT_nITER = xn.InnerText
                    Case "STAT_Confidence" : STAT_Confidence = xn.InnerText
                    Case "STAT_Use" : STAT_Use = xn.InnerText
                    Case "STAT_AutoSTRconfidence" : STAT_AutoSTRconfidence = xn.InnerText
                    Case "ControlESP" : ControlESP = xn.InnerText
                    Case "UseSoilBonds" : UseSoilBonds = xn.InnerText
                    Case "SizeStandard" : SizeStandard = xn.InnerText

                    Case "CopyParatieDirectory" : CopyParatieDirectory = xn.InnerText

                    Case "StackDiagramsTypeL" : StackDiagramsTypeL = xn.InnerText
                    Case "StackDiagramsTypeR" : StackDiagramsTypeL = xn.InnerText

                    Case "LinkToDesignSection" : LinkToDesignSection = xn.InnerText
                    Case "LinkIndex" : LinkIndex = xn.InnerText
                    Case "IncludeInReport" : IncludeInReport = xn.InnerText

                    Case "UseLoadCombination" : UseLoadCombination = xn.InnerText
                    Case "LoadCombinationIndex" : LoadCombinationIndex = xn.InnerText

                    Case "OptionSolveUntilStage" : OptionSolveUntilStage = xn.InnerText
                    Case "OptionSolveUntilStageNumber" : OptionSolveUntilStageNumber = xn.InnerText

                    Case "DoNotPerformStructuralDesign" : DoNotPerformStructuralDesign = xn.InnerText
                    Case "ExamineHighSeismicReinfRequire" : ExamineHighSeismicReinfRequire = xn.InnerText

                    Case "Crack_AllowWidth_ShortTerm" : Crack_AllowWidth_ShortTerm = xn.InnerText
                    Case "Crack_AllowWidth_LongTerm" : Crack_AllowWidth_LongTerm = xn.InnerText

                    Case "UseCustomLineMode" : UseCustomLineMode = xn.InnerText
                    Case "LayerLineData" : ReadAllLayerLinesFromXML(xn)
                    Case "PorePressureLineData" : ReadAllPorePressureLinesFromXML(xn)
                    Case "UserDrivingSide" : UserDrivingSide = xn.InnerText
                    Case "ProblemType" : ProblemType = xn.InnerText
                    Case "OptionNoTension" : OptionNoTension = xn.InnerText
                    Case "UpdateSuAtEveryStage" : UpdateSuAtEveryStage = xn.InnerText
                    Case "CustomSoilLineTablePosition" : CustomSoilLineTablePosition = xn.InnerText

                    Case "UseCustomResultAxisElevation" : UseCustomResultAxisElevation = xn.InnerText
                    Case "CustomAxisElevationDifference" : CustomAxisElevationDifference = xn.InnerText

                    Case "Stages"
                        ReadAllStagesFromXML(xn)
                        CalculateAllLoads()
                        If readWaterStages.Count > 0 Then
                            For i As Integer = 0 To Math.Min(Stages.GetUpperBound(0), readWaterStages.Count - 1)
                                readWaterStages(i).CopyTo(Stages(i).Water, True, True)
                            Next
                        End If
                    Case "TorqueFactorProfile" : TorqueFactorProfile = xn.InnerText
                    Case "PerformTorque" : PerformTorqueAnalysis = xn.InnerText
                    Case "CPTindex" : CPTindex = xn.InnerText
                    Case "Surcharges" : ReadAllSurchargesToXML(xn)

                    Case "DeepFNDanalysisMode" : DeepFNDanalysisMode = xn.InnerText
                    Case "ViewY" : ViewY = xn.InnerText
                    Case "ViewWidth"
                        ViewWidth = xn.InnerText

                    Case "ModelType" : ModelType = xn.InnerText
                    Case "meshrefinement" : Me.meshrefinement = xn.InnerText
                    Case "userMesh" : Me.userMesh = xn.InnerText
                    Case "meshNpilePY" : Me.meshNpilePY = xn.InnerText
                    Case "meshNpileFEM" : Me.meshNpileFEM = xn.InnerText
                    Case "meshSoilFEM" : Me.meshSoilFEM = xn.InnerText
                    Case "meshraftFEM" : Me.meshraftFEM = xn.InnerText
                    Case "SuProfileTags" : MOD_DesignSection.ReadStringListFromXML(xn, SuProfileTags)

                    Case "FootingData" : ReadAllFootingsFromXML(xn)
                End Select
            Next
            If MySupportConcCodeULT = 0 Then MySupportConcCodeULT = 6 ''If zero toggle setting for 09xx code
            'GENERATE PILE CENTER XY VALUES FOR FOOTING PILES
            For Each fng As MOD_Footings.Footing In Footings
                fng.ResetPileXYZ()
                For Each fp As MOD_Footings.FootingPile In fng.Piles
                    If fp.MyPile.IsHelical() Then fp.MyPile.MyPile.GeneratePlatePositions(True)
                Next
            Next
            CalculateFootingLoads()

        End Sub


    End Class
End Module
