Partial Module SummaryTableBuilder

    Partial Public Class DesignSection
        ' The "not read" ground water height, the value PileAnalysisModule4.2 tests for before it sets the default.
        Private Shared ReadOnly NULL_VALUE As Double = BinaryResources.GetDouble(8)

        ''' <summary>
        ''' Loading starts by resetting the indices, the footings list and ViewWidth. Without this,
        ''' values from an earlier load would survive whenever an element is missing. Child elements
        ''' are then handled by LocalName in document order, and a repeated element overwrites the
        ''' earlier one. Plain values are assigned straight from InnerText through Visual Basic's
        ''' implicit conversion, so text that doesn't convert to a numeric or Boolean target raises
        ''' a conversion exception. Some steps run only after the loop because they need every
        ''' element read first: the ULT code default, pile plate positions, the ground water default
        ''' and footing loads.
        ''' </summary>
        Sub ReadFromXML(ByRef XL As Xml.XmlNode)
            StageCount = 0
            SPTindex = -1
            TorqueFactorProfile = 0
            CPTindex = -1
            Footings.Clear()
            ' ViewWidth keeps this marker unless a Project element with UnitSystem 1 or a
            ' ViewWidth element replaces it.
            ViewWidth = NULL_VALUE
            ' The SoilProfileData reader fills this list and the Stages case copies it into the
            ' stages. The copy only happens when SoilProfileData comes before Stages in the
            ' document.
            Dim SoilPropertyAppliesAfterArray As New List(Of FlowBoundaryHelpers.AnalysisOptions)
            Dim NumOfWalls As Integer = 0
            SetNumberOfWalls(NumOfWalls)
            For Each RDXML As Xml.XmlNode In XL.ChildNodes
                Select Case RDXML.LocalName
                    Case "Name" : Name = RDXML.InnerText
                    Case "AngleFromY" : AngleFromY = RDXML.InnerText
                    Case "nStages" : Nstages = RDXML.InnerText
                    ' ProjectInfo also becomes Geometry, and the global unit defaults for
                    ' GroundProfile are set from it. Elements read after this point see those
                    ' defaults.
                    Case "Project" : ProjectInfoHelper.ProjectInfoFromXML(RDXML, ProjectInfo)
                        Geometry = ProjectInfo
                        UnitConversions.SetDefaultGlobal(GroundProfile, Geometry)
                        ' A ViewWidth element later in the document overrides this 30, because the
                        ' last assignment wins.
                        If ProjectInfo.UnitSystem = 1 Then ViewWidth = 30
                    Case "WideWalls" : Me.UseRightWall = RDXML.InnerText
                    ' Water data is read into the first wall's GroundWater, so Walls must already
                    ' have an entry at index 0.
                    Case "SoilProfileData" : ReadAllWaterDataFromXML(RDXML, Walls(0).GroundWater, Me, SoilPropertyAppliesAfterArray)
                    Case "HelicalPiles" : ReadAllHelicalPilesFromXML(RDXML)
                    ' Load groups are stored into existing Anchors3 entries and never add entries.
                    ' They only land correctly if HelicalPiles was read earlier.
                    Case "LoadGroups" : ReadAllLoadGroupsFromXML(RDXML)
                    ' Trap groups are matched to Anchors3 by position, so they also depend on the
                    ' piles being read first.
                    Case "LoadTrapGroups" : readAllLoadGroupsTrapFromXML(RDXML)
                    Case "STEEL_CODE" : Me.MySteelCode = RDXML.InnerText
                    Case "SupConc_CODE_ALL" : Me.MySupportConcCodeALL = RDXML.InnerText
                    Case "SupConc_CODE_ULT" : Me.MySupportConcCodeULT = RDXML.InnerText
                    Case "Service_Conc_IfApp" : UseServiceConcreteCodeIfApplicable = RDXML.InnerText
                    Case "Support_CodeIndex" : ConcCodeUlt = RDXML.InnerText
                    Case "STEEL_CODE_Index" : SteelCodeIndex = RDXML.InnerText
                    Case "CONCglobalIndex" : ConcCodeIndex = RDXML.InnerText
                    Case "SUPd_SupportConcCodeALL" : MySupportConcCodeALL = RDXML.InnerText
                    Case "SUPd_SupportConcCodeULT" : MySupportConcCodeULT = RDXML.InnerText
                    Case "BoringIndex" : BoringIndex = RDXML.InnerText
                    Case "SPTindex" : SPTindex = RDXML.InnerText
                    Case "DCP_Index" : DCP_Index = RDXML.InnerText
                    Case "Diaph_Auto_Redesign_Supports" : Auto_Redesign_Supports = RDXML.InnerText
                    Case "Diaph_autoSoil_Kp" : Auto_SoilKp = RDXML.InnerText
                    Case "Diaph_autoSoil_Kp_Caquot" : Auto_SoilKp_Caquot = RDXML.InnerText
                    Case "Diaph_autoSoil_Ko_Paratie" : Auto_SoikKo_Paratie = RDXML.InnerText
                    Case "STAT_nITER" : STAT_nITER = RDXML.InnerText
                    Case "STAT_Confidence" : STAT_Confidence = RDXML.InnerText
                    Case "STAT_Use" : STAT_Use = RDXML.InnerText
                    Case "STAT_AutoSTRconfidence" : STAT_AutoSTRconfidence = RDXML.InnerText
                    Case "ControlESP" : ControlESP = RDXML.InnerText
                    Case "UseSoilBonds" : UseSoilBonds = RDXML.InnerText
                    Case "SizeStandard" : SizeStandard = RDXML.InnerText
                    Case "CopyParatieDirectory" : CopyParatieDirectory = RDXML.InnerText
                    Case "StackDiagramsTypeL" : StackDiagramsTypeL = RDXML.InnerText
                    Case "StackDiagramsTypeV" : StackDiagramsTypeR = RDXML.InnerText
                    Case "LinkToDesignSection" : LinkToDesignSection = RDXML.InnerText
                    Case "LinkIndex" : LinkIndex = RDXML.InnerText
                    Case "IncludeInReport" : IncludeInReport = RDXML.InnerText
                    Case "UseLoadCombination" : UseLoadCombination = RDXML.InnerText
                    Case "LoadCombinationIndex" : LoadCombinationIndex = RDXML.InnerText
                    Case "OptionSolveUntilStage" : OptionSolveUntilStage = RDXML.InnerText
                    Case "OptionSolveUntilStageNumber" : OptionSolveUntilStageNumber = RDXML.InnerText
                    Case "DoNotPerformStructuralDesign" : DoNotPerformStructuralDesign = RDXML.InnerText
                    Case "ExamineHighSeismicReinfRequire"
                        ExamineHighSeismicReinfRequire = RDXML.InnerText
                    Case "Crack_AllowWidth_ShortTerm" : Crack_AllowWidth_ShortTerm = RDXML.InnerText
                    Case "Crack_AllowWidth_LongTerm" : Crack_AllowWidth_LongTerm = RDXML.InnerText
                    Case "UseCustomLineMode" : UseCustomLineMode = RDXML.InnerText
                    Case "LayerLines" : ReadAllLayerLinesFromXML(RDXML)
                    Case "PorePressureLines" : ReadAllPorePressureLinesFromXML(RDXML)
                    Case "UserDrivingSide" : UserDrivingSide = RDXML.InnerText
                    Case "ProblemType" : ProblemType = RDXML.InnerText
                    Case "Tension" : OptionNoTension = RDXML.InnerText
                    Case "UpdateSuAtEveryStage" : UpdateSuAtEveryStage = RDXML.InnerText
                    Case "CustomSoilLineTablePosition" : CustomSoilLineTablePosition = RDXML.InnerText
                    Case "UseCustomResultAxisElevation" : UseCustomResultAxisElevation = RDXML.InnerText
                    Case "CustomAxisElevationDifference" : CustomAxisElevationDifference = RDXML.InnerText
                    Case "Stages"
                        ReadAllStagesFromXML(RDXML)
                        ' Loads are recalculated right after the stages are rebuilt, before the
                        ' soil data is copied into them.
                        CalculateAllLoads()
                        If SoilPropertyAppliesAfterArray.Count > 0 Then
                            ' The loop copies only as many entries as both lists share. For
                            ' example, 5 stages with 3 soil entries copies indices 0 to 2, and the
                            ' two extra stages keep what the stage reader gave them. With no
                            ' stages, Stages.Count - 1 is -1 and nothing is copied.
                            For si = 0 To Math.Min(Stages.Count - 1, SoilPropertyAppliesAfterArray.Count - 1)
                                SoilPropertyAppliesAfterArray(si).CopyTo(Stages(si).StageSoilSu, True, True)
                            Next
                        End If
                    Case "TorqueFactorProfile" : TorqueFactorProfile = RDXML.InnerText
                    Case "AutoDrainageCell" : Me.UseCpt = RDXML.InnerText
                    Case "CPTindex" : CPTindex = RDXML.InnerText
                    Case "Surcharges" : ReadAllSurchargesToXML(RDXML)
                    Case "deepfnd_Analysis" : DeepFNDanalysisMode = RDXML.InnerText
                    Case "View_Y" : ViewY = RDXML.InnerText
                    Case "ViewWidth" : ViewWidth = RDXML.InnerText
                    Case "ModelType" : ModelType = RDXML.InnerText
                    Case "meshrefinement" : meshrefinement = RDXML.InnerText
                    Case "userMesh" : userMesh = RDXML.InnerText
                    Case "meshNpile" : meshNpilePY = RDXML.InnerText
                    Case "meshNpileFEM" : meshNpileFEM = RDXML.InnerText
                    Case "meshSoil" : meshSoilFEM = RDXML.InnerText
                    Case "meshraft" : meshraftFEM = RDXML.InnerText
                    Case "SuProfileTags" : XmlStore.ReadStringListFromXML(RDXML, SuProfileTags)
                    Case "Footing" : ReadAllFootingsFromXML(RDXML)
                End Select
            Next
            ' A ULT support code still at 0 after reading falls back to the ALL code.
            If MySupportConcCodeULT = 0 Then MySupportConcCodeULT = MySupportConcCodeALL
            ' Each footing's pile coordinates are rebuilt against the shared Project3D. For
            ' helical piles, plate positions are regenerated from its ExtraSettings. This runs
            ' after the loop so it sees every Footing element, wherever it appeared.
            For Each F As FootingModule.Footing In Footings
                F.ResetPileXYZ(CountryLookup.Project3D)
                For Each P As FootingModule.FootingPile In F.Piles
                    If P.Element.IsHelical Then P.Element.MyPile.GeneratePlatePositions(True, CountryLookup.Project3D.ExtraSettings)
                Next
            Next
            For q = 0 To Walls.Count - 1
                ' If no water data set the height, it still equals NULL_VALUE. In that case it is
                ' filled from WaterSetDensity(0, ProjectInfo), which uses the project info read
                ' above.
                If Walls(0).GroundWater.Height = NULL_VALUE Then
                    Walls(0).GroundWater.Height = FlowBoundaryHelpers.WaterSetDensity(0, ProjectInfo)
                End If
            Next
            ' Footing loads are calculated last, once footings, pile positions and the water
            ' height are settled.
            CalculateFootingLoads()
        End Sub

    End Class

End Module
