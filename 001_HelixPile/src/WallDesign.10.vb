Partial Module WallDesign

    Public Sub CorrugatedSheet_Mcapacity(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByRef design As SummaryTableBuilder.DesignSection, ByRef factor As Double, ByRef wall As Wall)
        Dim ii As Integer
        Dim RebarArea As Double
        Dim builder As New FormulaFormatting.FractionBuilder

        design.IsSeismic(stage)

        RebarArea = BinaryResources.GetDouble(8)
        RebarArea = RebarArea * wall.S

        For ii = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            If section.Excluded(ii, stage) = False Then
                section.CapacityPositive(ii, stage) = RebarArea
                section.CapacityNegative(ii, stage) = RebarArea

                section.MyXML(ii, stage).Formulas.AddRange(builder.Formulas)
                If RebarArea > BinaryResources.GetDouble(8) Then
                    section.StressCheck(ii, stage) = Math.Abs(section.Moment(ii, stage)) / RebarArea
                    section.MyXML(ii, stage).Add_FractionOneByTwoExtended("", "", "", "", "", "", "", "", "", "", "", Math.Round(section.StressCheck(ii, stage), BinaryResources.GetInt(2)), design.ProjectInfo.Packaging, Math.Round(section.Moment(ii, stage), design.ProjectInfo.Flags), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(wall.S, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), Math.Round(RebarArea, design.ProjectInfo.Flags))
                Else
                    section.StressCheck(ii, stage) = CDbl(Math.Abs(section.Moment(ii, stage)) = BinaryResources.GetDouble(85))
                    section.MyXML(ii, stage).Add_SimpleText("")
                End If

                section.StressCheckM(ii, stage) = section.StressCheck(ii, stage)


            End If
        Next ii


    End Sub

    ''' <summary>
    ''' Moment capacity of a steel sheet pile wall (wall.Sheet) for every element of stage stage:
    ''' the sheet is taken as a beam (Transfer_Sheet_To_Beam, as Optimize_Sheet_Pile takes it) and
    ''' its allowable moment under the element's axial load and moment is the one the steel checker
    ''' gives (Mall_SteelBeam, with the design's steel code), the same in both directions; StressCheck
    ''' is the moment over it, as CorrugatedSheet_Mcapacity sets it. The caller divides by the wall
    ''' factor afterwards (Mcap_DIVIDE).
    ''' </summary>
    Public Sub SHEETWALL_Mcapacity(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByRef settings As StageListHelpers.StageSettings, ByRef axialLoads() As Double, ByRef design As SummaryTableBuilder.DesignSection, ByVal factor As Double, ByRef wall As Wall, ByRef codeCase As SoilCodeDefaults.SoilCodeCase, ByRef support As PlateSupportData, ByRef retWall As WallAnalysis.RetainingWall)
        Dim beam As New SteelBeamXml.SteelBeamSection
        Dim unitSystem As Integer = design.ProjectInfo.UnitSystem
        SheetPileTools.Transfer_Sheet_To_Beam(wall.Sheet, beam, wall.Esteel, wall.FySteel, unitSystem, wall.S)
        Dim checker As New SteelDesignChecks.BeamChecker
        Dim code As SteelCodes.SteelCode = SteelCodes.CodeRecords(design.MySteelCode)
        Dim Mcap, axial, shearX, shearY As Double
        Dim tryAgain As Boolean
        Dim slenderElements As Integer
        For ii As Integer = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            If section.Excluded(ii, stage) Then Continue For
            Dim check As New SteelBeamXml.BeamCheckData
            axial = 0
            If axialLoads IsNot Nothing AndAlso ii <= axialLoads.GetUpperBound(0) Then axial = axialLoads(ii)
            Mcap = Math.Abs(checker.Mall_SteelBeam(beam, code, check, axial, unitSystem, Math.Abs(section.Moment(ii, stage)), 0, tryAgain, slenderElements, section.MyXML(ii, stage), shearX, design.ProjectInfo, shearY, wall.Sheet))
            section.CapacityPositive(ii, stage) = Mcap
            section.CapacityNegative(ii, stage) = Mcap
            If Mcap > 0 Then section.StressCheck(ii, stage) = Math.Abs(section.Moment(ii, stage)) / Mcap
            section.StressCheckM(ii, stage) = section.StressCheck(ii, stage)
        Next
    End Sub

    Public Sub Update_WallCapacity_V(ByRef wall As Wall, ByRef Vallow() As Double, ByVal stage As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByVal wallIndex As Integer, ByRef applyFactor As Boolean, ByVal factor As Double, ByRef codeIndex As Integer, ByRef section As WallAnalysis3.WallSection, ByRef skipDesign As Boolean, ByRef project As CountryLookup.ProjectModel, ByRef solver As WallAnalysis.WallSolver)
        Dim checkStrut As Boolean
        Dim minSpacing As Double
        Dim ii As Integer
        Dim spacingChecked As Boolean = CBool(BinaryResources.GetInt(1))
        Dim RequiresCheckSpacing As Boolean = CBool(BinaryResources.GetInt(1))
        Dim shearFactor As Double
        Dim codeSet As New SoilCodeDefaults.SoilCodeSet
        Dim DesignLcase = Math.Min(stage, design.GetNumberOfStages())
        design.Return_TempUserCode(DesignLcase, codeSet)

        Dim ServiceCombination As Boolean = codeSet.Cases(BinaryResources.GetInt(1)).IsService
        Dim unitSystem As Integer = design.ProjectInfo.UnitSystem

        If Not skipDesign Then
            checkStrut = CBool(BinaryResources.GetInt(1))
            RequiresCheckSpacing = SlabDesign.MaterialCodes(codeIndex).ExamineIfHighSeismicApplies(design, design.Walls(wallIndex).Stages(DesignLcase))

            section.UseSlabs = CBool(BinaryResources.GetInt(1))

            Select Case wall.WallType
                Case 7

                Case 8
                    GoTo VV2

                Case 9
                    GoTo VBox

                Case 10
                    GoTo V8

                Case 12
                    GoTo VV3

                Case 0
                    If wall.WallTypeClassIndex = BinaryResources.GetInt(78) Then
                        VSPtimber_Wall(project, section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, CBool(BinaryResources.GetInt(1)))

                        If applyFactor = True Then
                            If TimberDesignModule.TimberDesignCodes(design.ConcCodeUlt).IsService = False Then
                                If factor <> BinaryResources.GetDouble(9) Then
                                    Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                                End If
                            End If
                        End If
                    ElseIf wall.UseReinforcement = False Then
                        VSP_Wall(section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, design.ReturnSteelCheckASDOverstress(codeSet.Cases(BinaryResources.GetInt(1))))

                        If applyFactor = True Then
                            If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                                If factor <> BinaryResources.GetDouble(9) Then
                                    Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                                End If
                            End If
                        End If
                    Else
                        shearFactor = factor
                        If wall.UsePlainConcrete = False Then
                            VSP_CIRCOL_NEW(section, stage, design.ProjectInfo, SlabDesign.MaterialCodes(design.ConcCodeIndex), design.Walls(BinaryResources.GetInt(1)).Stages(DesignLcase).UseWallAxial, wall, ServiceCombination)
                            RequiresCheckSpacing = CBool(BinaryResources.GetInt(0))
                            shearFactor = FS_Wall_Shear_GFRP(wall, shearFactor, ServiceCombination)
                        Else
                            Vcapacity_PlainPileWall(stage, wall, unitSystem, design.ProjectInfo, section, CBool(BinaryResources.GetInt(0)))
                        End If

                        If applyFactor = True Then
                            If shearFactor <> BinaryResources.GetDouble(9) Then
                                Vcap_DIVIDE(stage, section, shearFactor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                            End If
                        End If
                    End If
                    GoTo eee

                Case 1
                    VSheetPile_Wall(wall, stage, unitSystem, design, section, design.ReturnSteelCheckASDOverstress(codeSet.Cases(BinaryResources.GetInt(1))))

                    If applyFactor = True Then
                        If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                            If factor <> BinaryResources.GetDouble(9) Then
                                Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                            End If
                        End If
                    End If
                    GoTo eee

                Case 11
                    'vinyl sheetpile
                    Dim vinylFlag As Boolean = CBool(BinaryResources.GetInt(0))
                    Dim vinylFactor As Double = BinaryResources.GetDouble(9)
                    If applyFactor = True Then
                        If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                            vinylFactor = factor
                        End If
                    End If
                    VvinylSheetPile_Wall(wall, stage, unitSystem, design, section, vinylFlag, vinylFactor)
                    GoTo eee

                Case 2
                    If wall.UseReinforcement = False Then
                        VSP_Wall(section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, design.ReturnSteelCheckASDOverstress(codeSet.Cases(BinaryResources.GetInt(1))))

                        If wall.HasReinforcedSecondaryPile Then
                            VSP_SECANT_SECONDARY(wall, stage, design.ProjectInfo, SlabDesign.MaterialCodes(design.ConcCodeIndex), CBool(BinaryResources.GetInt(1)), section, ServiceCombination)
                        End If

                        If applyFactor = True Then
                            If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                                If factor <> BinaryResources.GetDouble(9) Then
                                    Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                                End If
                            End If
                        End If

                        If design.HasWarnings = False Then Vcapacity_SecantCheckLagging(stage, wall, design.ProjectInfo.UnitSystem, design.ProjectInfo, factor, design.ConcCodeIndex, section, project) : checkStrut = CBool(BinaryResources.GetInt(0))
                    Else
                        shearFactor = factor
                        If wall.UsePlainConcrete = False Then
                            VSP_CIRCOL_NEW(section, stage, design.ProjectInfo, SlabDesign.MaterialCodes(design.ConcCodeIndex), design.Walls(BinaryResources.GetInt(1)).Stages(DesignLcase).UseWallAxial, wall, ServiceCombination)
                            RequiresCheckSpacing = CBool(BinaryResources.GetInt(0))
                            shearFactor = FS_Wall_Shear_GFRP(wall, shearFactor, ServiceCombination)

                            If wall.HasReinforcedSecondaryPile Then
                                VSP_SECANT_SECONDARY(wall, stage, design.ProjectInfo, SlabDesign.MaterialCodes(design.ConcCodeIndex), CBool(BinaryResources.GetInt(1)), section, ServiceCombination)
                            ElseIf wall.UnreinforcedConcMatIndex >= BinaryResources.GetInt(1) Then
                                If design.HasWarnings = False Then Vcapacity_SecantCheckLagging(stage, wall, design.ProjectInfo.UnitSystem, design.ProjectInfo, factor, design.ConcCodeIndex, section, project) : checkStrut = CBool(BinaryResources.GetInt(0))
                            End If
                        Else
                            Vcapacity_PlainPileWall(stage, wall, unitSystem, design.ProjectInfo, section, CBool(BinaryResources.GetInt(0)))
                        End If

                        If applyFactor = True Then
                            If shearFactor <> BinaryResources.GetDouble(9) Then
                                Vcap_DIVIDE(stage, section, shearFactor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                            End If
                        End If
                    End If
                    GoTo eee

                Case 3
                    If wall.UseReinforcement = False Then
                        VSP_Wall(section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, design.ReturnSteelCheckASDOverstress(codeSet.Cases(BinaryResources.GetInt(1))))

                        If applyFactor = True Then
                            If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                                If factor <> BinaryResources.GetDouble(9) Then
                                    Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                                End If
                            End If
                        End If
                    Else
                        shearFactor = factor
                        If wall.UsePlainConcrete = False Then
                            VSP_CIRCOL_NEW(section, stage, design.ProjectInfo, SlabDesign.MaterialCodes(design.ConcCodeIndex), design.Walls(BinaryResources.GetInt(1)).Stages(DesignLcase).UseWallAxial, wall, ServiceCombination)
                            shearFactor = FS_Wall_Shear_GFRP(wall, shearFactor, ServiceCombination)
                            RequiresCheckSpacing = CBool(BinaryResources.GetInt(0))
                        Else
                            Vcapacity_PlainPileWall(stage, wall, unitSystem, design.ProjectInfo, section, CBool(BinaryResources.GetInt(0)))
                        End If

                        If applyFactor = True Then
                            If shearFactor <> BinaryResources.GetDouble(9) Then
                                Vcap_DIVIDE(stage, section, shearFactor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                            End If
                        End If
                    End If
                    GoTo eee

                Case 4
                    shearFactor = factor

                    shearFactor = FS_Wall_Shear_GFRP(wall, shearFactor, ServiceCombination)


                    VSP_DIAPHRAGM_RECT(wall, stage, design.ProjectInfo, SlabDesign.MaterialCodes(design.ConcCodeIndex), design.Walls(BinaryResources.GetInt(1)).Stages(DesignLcase).UseWallAxial, section, ServiceCombination)

                    If applyFactor = True Then
                        If shearFactor <> BinaryResources.GetDouble(9) Then
                            Vcap_DIVIDE(stage, section, shearFactor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                        End If
                    End If
                    RequiresCheckSpacing = CBool(BinaryResources.GetInt(0))
                    GoTo eee

                Case 5
                    VSP_Wall(section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, design.ReturnSteelCheckASDOverstress(codeSet.Cases(BinaryResources.GetInt(1))))

                    If applyFactor = True Then
                        If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                            If factor <> BinaryResources.GetDouble(9) Then
                                Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                            End If
                        End If
                    End If
                    GoTo eee

                Case Else
                    GoTo eee
            End Select
        End If

        shearFactor = factor
        shearFactor = FS_Wall_Shear_GFRP(wall, shearFactor, ServiceCombination)
        WallStressCalculator.Vcapacity_RetainingWall(section, Vallow, stage, unitSystem, design, design.Walls(wallIndex).TieRods, SlabDesign.MaterialCodes(design.ConcCodeIndex), project)

        If applyFactor = True Then
            If shearFactor <> BinaryResources.GetDouble(9) Then
                Vcap_DIVIDE(stage, section, shearFactor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
            End If
        End If

        GoTo eee


VV2:
        'Combined sheetpile wall
        VCombinedSheetPile_Wall(wall, stage, unitSystem, design, section, design.Walls(wallIndex).MyWall)
        If applyFactor = True Then
            If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                If factor <> BinaryResources.GetDouble(9) Then
                    Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                End If
            End If
        End If
        If wall.WallTypeClassIndex = BinaryResources.GetInt(173) Then
            RequiresCheckSpacing = CBool(BinaryResources.GetInt(0))
        Else
            RequiresCheckSpacing = CBool(BinaryResources.GetInt(1))
        End If

        GoTo eee
VBox:
        VBoxSheetPile_Wall(wall, stage, unitSystem, design, section)
        If applyFactor = True Then
            If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                If factor <> BinaryResources.GetDouble(9) Then
                    Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                End If
            End If
        End If
        GoTo eee
V8:
        If wall.WallTypeClassIndex = BinaryResources.GetInt(174) Then
            VSPsteelPlate_Wall(project, section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, CBool(BinaryResources.GetInt(0)))
            If applyFactor = True Then
                If SteelCodes.CodeRecords(design.SteelCodeIndex).IsService = False Then
                    If factor <> BinaryResources.GetDouble(9) Then
                        Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                    End If
                End If
            End If
        Else
            'timber net wall
            VSPtimber_Wall(project, section, stage, unitSystem, design, CBool(BinaryResources.GetInt(1)), wall, CBool(BinaryResources.GetInt(0)))
            If applyFactor = True Then
                If TimberDesignModule.TimberDesignCodes(design.ConcCodeUlt).IsService = False Then
                    If factor <> BinaryResources.GetDouble(9) Then
                        Vcap_DIVIDE(stage, section, factor, CBool(BinaryResources.GetInt(0)), project.GeneralInfo)
                    End If
                End If
            End If
        End If
        GoTo eee
VV3:
        'Corrugated wall
        Dim corrugatedFactor As Double = BinaryResources.GetDouble(9)
        If applyFactor = True Then
            If SteelCodes.CodeRecords(design.MySteelCode).IsService = False Then
                corrugatedFactor = factor
            End If
        End If
        VcorrugatedSheetPile_Wall(wall, stage, design, section, corrugatedFactor)


eee:
        Try

            If RequiresCheckSpacing Then
                SlabDesign.ShearCap_ExamineMinReinforcement(wall, minSpacing, design.ProjectInfo, section)
                'Do check for max and min spacing
                Call WallDesignChecks.WallChecks.ExamineWallShearSpacing(wall, design.ProjectInfo, spacingChecked, SlabDesign.MaterialCodes(design.ConcCodeIndex), section)
            End If
        Catch ex As Exception

        End Try

        Try
            'stress ratio definition
            Dim ha, vd As Double

            For ii = BinaryResources.GetInt(1) To section.GetElementUpperBound()

                ha = BinaryResources.GetDouble(3)
                vd = BinaryResources.GetDouble(3)

                Try
                    If section.ShearI(ii, stage) <= BinaryResources.GetDouble(8) Then
                        ha = Math.Abs(section.ShearI(ii, stage) / section.ReserveRatioPositive(ii, stage))
                    ElseIf section.ShearI(ii, stage) > BinaryResources.GetDouble(8) Then
                        ha = Math.Abs(section.ShearI(ii, stage) / section.ReserveRatioNegative(ii, stage))
                    End If

                    If section.ShearJ(ii, stage) <= BinaryResources.GetDouble(8) Then
                        vd = Math.Abs(section.ShearJ(ii, stage) / section.ReserveRatioPositive(ii, stage))
                    ElseIf section.ShearJ(ii, stage) > BinaryResources.GetDouble(8) Then
                        vd = Math.Abs(section.ShearJ(ii, stage) / section.ReserveRatioNegative(ii, stage))
                    End If


                    'stress ratio
                    If (Not (vd >= BinaryResources.GetDouble(8))) = CBool(BinaryResources.GetInt(1)) And (Not (ha >= BinaryResources.GetDouble(8))) = CBool(BinaryResources.GetInt(1)) Then
                        section.StressCheckV(ii, stage) = Math.Max(ha, vd)
                    ElseIf vd >= BinaryResources.GetDouble(8) Then
                        section.StressCheckV(ii, stage) = vd
                    ElseIf ha >= BinaryResources.GetDouble(8) Then
                        section.StressCheckV(ii, stage) = ha
                    Else
                        'No shear
                        section.StressCheckV(ii, stage) = BinaryResources.GetDouble(88)

                        If section.ElementLengths(ii) > design.Walls(wallIndex).MyWall.Top Or section.ElementLengths(ii) < design.Walls(wallIndex).MyWall.Top - design.Walls(wallIndex).MyWall.L Then
                            section.StressCheckV(ii, stage) = BinaryResources.GetDouble(8)
                        End If
                    End If
                Catch

                    section.StressCheckV(ii, stage) = BinaryResources.GetDouble(88)

                End Try
            Next ii
        Catch

        End Try


        'Check if there is a 3-points strut
        Try
            If solver IsNot Nothing Then
                If wall.WallType = BinaryResources.GetInt(3) And design.HasWarnings = CBool(BinaryResources.GetInt(1)) And checkStrut Then
                    For ii = BinaryResources.GetInt(1) To section.GetElementUpperBound()
                        If section.Excluded(ii, stage) = False Then
                            Dim Vstrut As Double = Math.Max(Math.Abs(solver.NodalStressE(ii, stage)), Math.Abs(solver.NodalStressF(ii, stage))) * section.ElementStiffnessAlt(ii, stage) / wall.S
                            If section.ElementStiffness(ii, stage) > BinaryResources.GetDouble(8) Then
                                Dim Vratio As Double = Vstrut / section.ElementStiffness(ii, stage)
                                section.StressCheckV(ii, stage) = Math.Max(section.StressCheckV(ii, stage), Vratio)
                            Else
                                section.StressCheckV(ii, stage) = BinaryResources.GetDouble(88)
                            End If
                        End If
                    Next
                End If
            End If
        Catch

        End Try
    End Sub

    Public Function FS_Wall_Shear_GFRP(ByRef wall As Wall, ByRef factor As Double, ByRef serviceValue As Double) As Double
        Dim result As Double = factor
        If wall.Diaphragm(BinaryResources.GetInt(1)).HasSteelBeams = CBool(BinaryResources.GetInt(1)) And wall.UseGFRP Then
            result = BinaryResources.GetDouble(9)
        End If
        Return result

    End Function
    Public Function FS_Wall_Moment_GFRP(ByRef wall As Wall, ByRef factor As Double, ByRef serviceValue As Double) As Double
        If wall.UseGFRP Then
            If serviceValue = BinaryResources.GetDouble(8) Then
                Return BinaryResources.GetDouble(250)
            Else
                Return BinaryResources.GetDouble(9)
            End If
        Else
            Return factor
        End If

    End Function

    Public Sub Vcap_DIVIDE(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByVal factor As Double)
        Dim ii As Integer
        For ii = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            section.ReserveRatioPositive(ii, stage) = section.ReserveRatioPositive(ii, stage) / factor
            section.ReserveRatioNegative(ii, stage) = section.ReserveRatioNegative(ii, stage) / factor
        Next ii
    End Sub

    Public Sub Vcap_DIVIDE(ByVal stage As Integer, ByRef section As WallAnalysis3.WallSection, ByVal factor As Double, ByRef AddEntry As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2)
        If AddEntry = True Then
            Dim ii As Integer
            Dim BeforeSF As Double
            Dim LOC = section.ReserveRatioPositive.GetUpperBound(BinaryResources.GetInt(1))
            For ii = BinaryResources.GetInt(1) To section.GetElementUpperBound()

                BeforeSF = section.ReserveRatioPositive(ii, stage)
                section.ReserveRatioPositive(ii, stage) = section.ReserveRatioPositive(ii, stage) / factor
                section.ReserveRatioNegative(ii, stage) = section.ReserveRatioNegative(ii, stage) / factor

                With section.MyXML(ii, stage)
                    .Add_TwoParameterFractionExtended("", "", "", "", "", "", "", "", Math.Round(section.ReserveRatioPositive(ii, stage), info.Style), info.Material, Math.Round(BeforeSF, info.Style), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(factor, BinaryResources.GetInt(2)))
                End With


            Next ii
        Else
            Call Vcap_DIVIDE(stage, section, factor)
        End If

    End Sub

    Public Sub Vcapacity_SlurryWall(ByRef solver As WallAnalysis.WallSolver, Vallow() As Double, ByVal stage As Integer, ByVal factor As Double, ByVal unitSystem As Integer, ByVal useRect As Boolean, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef wall As Wall)

        Dim ii As Integer
        Dim ix, jp, Vot As Double
        Dim vf As SectionModule.ConcreteSection
        Dim sw, Mut, Puu, Vot2, Rf As Double
        Dim iww As UnitConversions.UnitConversion
        Dim Amed, Smed As Double
        Dim slabIndex As Integer

        vf = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))

        sw = BinaryResources.GetDouble(9)
        Mut = BinaryResources.GetDouble(9)
        Puu = BinaryResources.GetDouble(9)
        Rf = code.AllowShear

        wall.Diaphragm(BinaryResources.GetInt(1)).Copy(vf)

        If unitSystem >= BinaryResources.GetInt(3) Then
            iww = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
            vf.ModifyUnits(iww, CBool(BinaryResources.GetInt(1)))

            sw = BinaryResources.GetDouble(9) / iww.PoissonRatio
            Puu = iww.PoissonRatio
            Mut = iww.Moment

        End If

        If vf.ShearSpacingHorizontal > BinaryResources.GetDouble(8) Then
            Amed = vf.ShearRebar.SteelArea * vf.FlangeWidth / vf.ShearSpacingHorizontal
        End If
        Smed = vf.ShearSpacingVertical

        slabIndex = solver.RES.SlabIndex(BinaryResources.GetInt(1))


        For ii = BinaryResources.GetInt(1) To solver.NodeCount()
            If solver.RES.Excluded(ii, stage) = False Then

                Vot = Math.Max(Math.Abs(solver.RES.ShearI(ii, stage)), Math.Abs(solver.RES.ShearJ(ii, stage)))
                If Vot > BinaryResources.GetDouble(8) Then
                    Dim ratioI = Math.Abs(solver.RES.ShearI(ii, stage)) / Vot
                    Dim ratioJ = Math.Abs(solver.RES.ShearJ(ii, stage)) / Vot
                    If ratioI = BinaryResources.GetDouble(9) Then
                        ix = solver.RES.ShearI(ii, stage)
                    Else
                        ix = solver.RES.ShearJ(ii, stage)
                    End If
                Else
                    ix = BinaryResources.GetDouble(8)
                End If


                jp = solver.RES.Moment(ii, stage)
                Vot2 = solver.RES.Pressure(ii, stage)

                If solver.RES.SlabIndex(ii) <> slabIndex Then
                    slabIndex = solver.RES.SlabIndex(ii)
                    wall.Diaphragm(slabIndex).Copy(vf)
                    If unitSystem >= BinaryResources.GetInt(3) Then vf.ModifyUnits(iww, CBool(BinaryResources.GetInt(1)))
                    Amed = BinaryResources.GetDouble(8)
                    If vf.ShearSpacingHorizontal > BinaryResources.GetDouble(8) Then
                        Amed = vf.ShearRebar.SteelArea * vf.FlangeWidth / vf.ShearSpacingHorizontal
                    End If
                    Smed = vf.ShearSpacingVertical
                End If


                If useRect = False Then
                    solver.RES.ReserveRatioPositive(ii, stage) = Rf * sw * SlabDesign.Vconc_Cap_Slab(vf, Amed, Smed, Puu * ix)
                    solver.RES.ReserveRatioNegative(ii, stage) = Rf * sw * SlabDesign.Vconc_Cap_Slab(vf, Amed, Smed, Puu * ix)


                Else
                    solver.RES.ReserveRatioPositive(ii, stage) = Rf * sw * SlabDesign.Vconc_Cap_Rect(vf, Amed, Smed, jp * Mut, Puu * ix, Puu * Vot2, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)))
                    solver.RES.ReserveRatioNegative(ii, stage) = Rf * sw * SlabDesign.Vconc_Cap_Rect(vf, Amed, Smed, jp * Mut, Puu * ix, Puu * Vot2, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)))
                End If

            End If
        Next ii

    End Sub

End Module
