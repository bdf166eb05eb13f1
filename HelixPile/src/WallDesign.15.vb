Imports System.Math

Partial Module WallDesign

    ''' <summary>
    ''' Builds a list of full section records from the steel database. The database is first read
    ''' into five parallel arrays, then each name is looked up again to get its section record. The
    ''' result is either every entry or only those of the base section's Type whose value in the
    ''' weight array falls inside a window. The list is empty when nothing passes the filters.
    ''' </summary>
    Function ReturnListOfSteelBeams(ByRef baseSection As SteelBeamXml.SteelBeamSection, ByVal useRange As Boolean, ByVal sameTypeOnly As Boolean, ByVal rangePlus As Double, ByVal rangeMinus As Double,
                                    ByVal codeIndex As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef unitIndex As Integer, Optional ByVal weights As List(Of Double) = Nothing, Optional ByVal limit As Double = -1) As List(Of SteelBeamXml.SteelBeamSection)
        Dim beams As New List(Of SteelBeamXml.SteelBeamSection)
        ' Database selector passed to the array loader: 1 normally, -1 when the base section's
        ' Type is 2.
        Dim coldatabaseIndex = 1
        If baseSection.Type = 2 Then coldatabaseIndex = -1
        Dim ColNamesTemp() As String, ColWeightsTemp() As Double, colAxTemp() As Double, ColSTempx() As Double
        Dim ColItTemp() As Integer
        Dim yleft, ytop As Double
        Dim ColWeight_temp As List(Of Double) = Nothing
        ' When weights are given, each is multiplied by projectInfo.Scale before it reaches the
        ' loader, e.g. weights {20, 30} with Scale 2 become {40, 60}; with Nothing the loader
        ' receives Nothing.
        If IsNothing(weights) = False Then
            ColWeight_temp = New List(Of Double)
            For isg = 0 To weights.Count - 1
                ColWeight_temp.Add(weights(isg) * projectInfo.Scale)
            Next isg
        End If
        ' Fills the five parallel arrays in one pass; they share indices, so any reordering or
        ' trimming below must touch all five together.
        SteelBeamXml.UpdateBeamListFromDataBase_ARRAY(ColNamesTemp, ColWeightsTemp, colAxTemp, ColSTempx, ColItTemp, unitIndex, UnitConversions.IsDesignMode, coldatabaseIndex, codeIndex, UnitConversions.ReadCanadianSteelMemberDatabase, ColWeight_temp)
        Dim iLast As Integer = ColNamesTemp.GetUpperBound(0)
        ' A blank first name means slot 0 holds no entry: the last entry is moved into it and
        ' every array shrinks by one, e.g. upper bound 10 becomes 9 with old entry 10 now at 0, so
        ' array order is not preserved.
        If ColNamesTemp(0) = "" Then
            ColNamesTemp(0) = ColNamesTemp(iLast)
            ColWeightsTemp(0) = ColWeightsTemp(iLast)
            colAxTemp(0) = colAxTemp(iLast)
            ColSTempx(0) = ColSTempx(iLast)
            ColItTemp(0) = ColItTemp(iLast)
            iLast -= 1
            ReDim Preserve ColNamesTemp(iLast)
            ReDim Preserve ColWeightsTemp(iLast)
            ReDim Preserve colAxTemp(iLast)
            ReDim Preserve ColSTempx(iLast)
            ReDim Preserve ColItTemp(iLast)
        End If
        ' Re-reads the bound after the possible trim so the loops never index past the shortened
        ' arrays.
        iLast = ColNamesTemp.GetUpperBound(0)
        Dim ColumnNames(iLast) As String
        ' Without a range and without the same-type flag, every database entry is returned in
        ' array order.
        If useRange = False Then
            If sameTypeOnly = False Then
                For q = 0 To iLast
                    Dim SB As SteelBeamXml.SteelBeamSection = Nothing
                    SteelBeamXml.GetSteelBeamFromDataBaseNew(ColNamesTemp(q), SB, UnitConversions.IsDesignMode, codeIndex, False)
                    beams.Add(SB)
                Next q
            Else
                ' Same-type path keeps an entry only when its weight array value lies between
                ' yleft and ytop inclusive and its Type matches the base section.
                For q = 0 To iLast
                    Dim SB As SteelBeamXml.SteelBeamSection = Nothing
                    SteelBeamXml.GetSteelBeamFromDataBaseNew(ColNamesTemp(q), SB, UnitConversions.IsDesignMode, codeIndex, False)
                    If ColWeightsTemp(q) >= yleft And ColWeightsTemp(q) <= ytop Then
                        If SB.Type = baseSection.Type Then
                            beams.Add(SB)
                        End If
                    End If
                Next q
            End If
        Else
            sameTypeOnly = True

            ' Range window is centred on the base section's D, e.g. D 300, rangeMinus 50,
            ' rangePlus 100 gives 250 to 400, inclusive at both ends; entries outside it or of
            ' another Type are dropped.
            yleft = baseSection.D - rangeMinus
            ytop = baseSection.D + rangePlus
            For q = 0 To iLast
                Dim SB As SteelBeamXml.SteelBeamSection = Nothing
                ' Each candidate is fetched from the database before filtering, so the lookup cost
                ' is paid for every entry, not just the kept ones.
                SteelBeamXml.GetSteelBeamFromDataBaseNew(ColNamesTemp(q), SB, UnitConversions.IsDesignMode, codeIndex, False)
                If ColWeightsTemp(q) >= yleft And ColWeightsTemp(q) <= ytop Then
                    If SB.Type = baseSection.Type Then
                        If ColWeightsTemp(q) >= yleft And ColWeightsTemp(q) <= ytop Then
                            beams.Add(SB)
                        End If
                    End If
                End If
            Next q
        End If
        Return beams
    End Function

    ''' <summary>
    ''' Picks a thickness factor for a timber sheet pile wall by trying each value in a fixed
    ''' candidate list against the governing forces and keeping the smallest one whose usage ratio
    ''' passes. In interactive mode the user chooses instead from the sorted passing list. Returns
    ''' True and sets wall.Width only when a candidate is accepted.
    ''' </summary>
    Function Redesign_Wall_TimberSheetPile(ByRef wall As Wall, ByVal stage1 As Integer, ByVal element1 As Integer, ByVal stage2 As Integer, ByVal element2 As Integer, ByVal length1 As Double, ByVal length2 As Double,
                                           ByVal codeIndex As Integer, ByVal settings As RedesignHelpers.RedesignSettings, ByRef unitIndex As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByRef wallIndex As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef interactive As Boolean, ByRef project As CountryLookup.ProjectModel)
        Dim combWall1 As SteelBeamXml.BeamCheckData = New SteelBeamXml.BeamCheckData()
        Dim combWall2 As SteelBeamXml.BeamCheckData = New SteelBeamXml.BeamCheckData()
        Dim FORCE3 As BeamLoadFunctions.BeamLoad = New BeamLoadFunctions.BeamLoad()
        Dim FORCE4 As BeamLoadFunctions.BeamLoad = New BeamLoadFunctions.BeamLoad()
        Dim msgstr As String = ""
        Dim Bolt As FormulaFormatting.FractionBuilder = New FormulaFormatting.FractionBuilder()

        ' Candidates are tried in this list order; the index into this list is what CSBand and
        ' feasiblewall carry later.
        Dim sectionsTemp As List(Of Double) = New List(Of Double)()
        sectionsTemp.Add(8.3)
        sectionsTemp.Add(2.0)
        sectionsTemp.Add(4.3)
        sectionsTemp.Add(1.5)
        sectionsTemp.Add(6.0)
        sectionsTemp.Add(9.2)

        If design.ProjectInfo.UnitSystem > 1 Then
            Dim jjh As Integer = 1
            Dim Units = UnitConversions.DetermineUnitConvertor(jjh, design.ProjectInfo.UnitSystem)
            For Each DD As Double In sectionsTemp
                Dim xx = Math.Round(DD * Units.Dx, Units.j)
            Next DD
        End If

        ' Both check records start from the same settings; only Lx differs, taken from length1 and
        ' length2.
        combWall1.Kx = 1
        combWall1.Ky = 1
        combWall1.FlexuralCapacity = 1
        combWall1.ShearCapacity = 1
        combWall1.Eccentricity = 1
        combWall1.AppliedLoad = 96 / 74554
        combWall1.PhiFactor = 0
        combWall1.Lx = length1
        combWall1.Ly = 0
        combWall1.Lb = 0
        combWall1.IsSwayFrame = False

        ' Moment is stored as an absolute value while axial force keeps the sign of the solver
        ' result for that element and stage.
        FORCE3.MomentX = Abs(solver.RES.Moment(element1, stage1))
        FORCE3.AxialForce = solver.RES.Pressure(element1, stage1)

        combWall2.Kx = 1
        combWall2.Ky = 1
        combWall2.FlexuralCapacity = 1
        combWall2.ShearCapacity = 1
        combWall2.Eccentricity = 1
        combWall2.AppliedLoad = 96 / 74554
        combWall2.PhiFactor = 0
        combWall2.Lx = length2
        combWall2.Ly = 0
        combWall2.Lb = 0
        combWall2.IsSwayFrame = False

        FORCE4.MomentX = Abs(solver.RES.Moment(element2, stage2))
        FORCE4.AxialForce = solver.RES.Pressure(element2, stage2)
        Dim IntermediateWall As SteelBeamXml.BeamCheckData = Nothing
        Select Case wall.Sheet
        End Select
        Dim xind, yind As Integer
        ' The combination with the larger StressCheck governs, with ties going to the second; its
        ' element and stage (xind, yind) pick the forces, shear and stage factor used for every
        ' candidate below.
        If combWall2.StressCheck >= combWall1.StressCheck Then
            IntermediateWall = combWall2
            xind = element2
            yind = stage2
        Else
            IntermediateWall = combWall1
            xind = element1
            yind = stage1
        End If
        ' Forces are amplified by the governing stage's structural factor, except that a
        ' serviceability design code forces the factor to 1.
        Dim tfac = design.Walls(wallIndex).Stages(yind).FS_STR_Wall
        If TimberDesignModule.TimberDesignCodes(design.ConcCodeUlt).IsService = True Then tfac = 1
        Dim [Const] = New TimberDesignModule.DesignCalculator
        Dim extensometer As Wall = New Wall()
        ' vista holds the larger end-shear magnitude of the governing element.
        Dim vista = Max(Abs(solver.RES.ShearI(xind, yind)), Abs(solver.RES.ShearJ(xind, yind)))
        Dim WallForce As BeamLoadFunctions.BeamLoad = New BeamLoadFunctions.BeamLoad()
        WallForce.MomentX = Abs(solver.RES.Moment(xind, yind) * tfac)
        WallForce.AxialForce = solver.RES.Pressure(xind, yind) * tfac
        Dim GoodList As List(Of Double) = New List(Of Double)
        Dim WIND As Boolean
        ' WIND is True only when the governing stage's im is 0, and it is passed into every
        ' Analyze call.
        If design.Walls(wallIndex).Stages(yind).im = 0 Then WIND = True
        ' Each pass overwrites the check results in IntermediateWall, so StressCheck is read into
        ' GoodList right after each Analyze; thickness is the candidate factor times
        ' project.GeneralInfo.z.
        For ii = 0 To sectionsTemp.Count - 1
            Dim xt As Double = sectionsTemp(ii)
            Dim twx As Double = project.GeneralInfo.z
            Dim thick = twx * xt
            Dim B2 = New FormulaFormatting.FractionBuilder

            [Const].Analyze(B2, xt, thick, IntermediateWall.Lx, WallForce, IntermediateWall, design.ProjectInfo,
                          project.StructuralMaterials(wall.TimberMatIndex), TimberDesignModule.TimberDesignCodes(design.ConcCodeUlt), twx, 1, IntermediateWall.Lx, False, WIND, False, 0, 0)
            GoodList.Add(IntermediateWall.StressCheck)
        Next ii
        Dim coun As Integer = -1
        Dim feasiblewall As Integer = -1
        Dim CSBand() As Integer, CBand() As Double, BandNames() As String, SortedNames() As String
        Dim mintot As Double
        For ii = 0 To sectionsTemp.Count - 1
            ' Only usage ratios in (0, 1] count as passing; zero or negative results are rejected
            ' as well as overstressed ones.
            If GoodList(ii) <= 1.0 And GoodList(ii) > 0 Then
                coun += 1
                ReDim Preserve CSBand(coun)
                ReDim Preserve CBand(coun)
                ReDim Preserve BandNames(coun)
                ' tot is the scaled candidate and the running minimum starts at the first passing
                ' one; because the test is <=, a later equal candidate replaces an earlier one.
                ' Example: passing candidates 8.3 then 2.0 with Scale 1 give mintot 8.3 then 2.0,
                ' so feasiblewall ends at the index of 2.0.
                Dim tot = sectionsTemp(ii) * design.ProjectInfo.Scale
                If coun = 0 Then
                    mintot = tot
                End If
                ' CSBand maps each passing row back to its index in sectionsTemp; CBand and
                ' BandNames hold the scaled value and display text for the same row.
                CSBand(coun) = ii
                CBand(coun) = sectionsTemp(ii) * design.ProjectInfo.Scale
                Dim Gstr = sectionsTemp(ii) & design.ProjectInfo.Scale & "  Usage: " & Round(GoodList(ii), 2)
                BandNames(coun) = Gstr

                Try
                    If tot <= mintot Then
                        mintot = tot
                        feasiblewall = ii
                    End If
                Catch ex As Exception
                End Try
            End If

        Next ii
        ' Sorting happens only when at least one candidate passed; SortedNames is filled by this
        ' call and is what the selection form shows.
        If feasiblewall >= 0 Then
            Dim k3 = 21
            SteelBeamXml.SortListRedesignList(CBand, CSBand, BandNames, k3, design.ProjectInfo, SortedNames, False)
        End If
        If interactive = True Then
            If feasiblewall >= 0 Then
                Dim k3 = 0
                Dim tstring As String = ""
                ' The form's chosen row is translated back through CSBand to a candidate index,
                ' replacing the automatic smallest choice.
                Dim FormSelectSag = New HelixPile.FRM_OptimizeSlabsSelect(CSBand, CBand, SortedNames, k3, tstring)
                feasiblewall = CSBand(FormSelectSag.MyVAL)
            Else
                msgstr = "No Feasible Dimensions found!!!"
                ' With no passing candidate the message is shown only when SuppressMessages is
                ' False; the wall is left unchanged either way.
                If SuppressMessages = False Then MsgBox(msgstr, MsgBoxStyle.OkOnly, "")
            End If

        End If
        Dim IsRedesigned As Boolean
        If feasiblewall >= 0 Then
            IsRedesigned = True
            ' Width is the chosen factor times ProjectInfo.Span; IsRedesigned keeps its default
            ' False when nothing was chosen.
            wall.Width = sectionsTemp(feasiblewall) * design.ProjectInfo.Span
        End If

        Return IsRedesigned

    End Function

    ''' <summary>
    ''' Checks the wall's current steel section under two force combinations, then runs the steel
    ''' beam optimizer on the governing one. When the optimizer reports success, the optimized
    ''' section replaces wall.Beam and True is returned.
    ''' </summary>
    Function Redesign_SecantPileWall(ByRef wall As Wall, ByVal stage1 As Integer, ByVal element1 As Integer, ByVal stage2 As Integer, ByVal element2 As Integer, ByVal length1 As Double, ByVal length2 As Double,
                                     ByVal codeIndex As Integer,
                                   ByVal settings As RedesignHelpers.RedesignSettings, ByRef unitIndex As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef wallIndex As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef project As CountryLookup.ProjectModel, ByRef EC_V3_ExcavationList As List(Of Double), ByRef aeFemDesign As SummaryTableBuilder.DesignSection, ByRef HS As Integer) As Boolean
        Dim EV_ExcavationLevels = New SteelDesignChecks.BeamChecker
        Dim SelectedSection As SteelBeamXml.SteelBeamSection = New SteelBeamXml.SteelBeamSection
        Dim combWall1 As SteelBeamXml.BeamCheckData = New SteelBeamXml.BeamCheckData()
        Dim combWall2 As SteelBeamXml.BeamCheckData = New SteelBeamXml.BeamCheckData()
        Dim FORCE1 As BeamLoadFunctions.BeamLoad = New BeamLoadFunctions.BeamLoad()
        Dim FORCE2 As BeamLoadFunctions.BeamLoad = New BeamLoadFunctions.BeamLoad()
        Dim msgstr As String = ""
        Dim msgstr1 As String = ""
        Dim msgstr2 As String = ""
        Dim Bolt As FormulaFormatting.FractionBuilder = New FormulaFormatting.FractionBuilder()
        ' SelectedSection starts as the wall's current beam and is what both checks and the
        ' optimizer work on.
        SelectedSection = wall.Beam

        combWall1.Kx = 1
        combWall1.Ky = 1
        combWall1.FlexuralCapacity = 1
        combWall1.ShearCapacity = 1
        combWall1.Eccentricity = 1
        combWall1.AppliedLoad = 96 / 74554
        combWall1.PhiFactor = 0
        combWall1.Lx = length1
        combWall1.Ly = 0
        combWall1.Lb = 0
        Dim W_Temp = New SoilCodeDefaults.SoilCodeSet()
        ' Overstress settings for the first check come from the first case of the temporary user
        ' code set for stage1 and HS.
        aeFemDesign.Return_TempUserCode(stage1, HS, W_Temp)

        aeFemDesign.SetBeamCheckOverstress(W_Temp.Cases(0), combWall1)

        combWall1.IsSwayFrame = False

        FORCE1.MomentX = Abs(solver.RES.Moment(element1, stage1))
        FORCE1.AxialForce = solver.RES.Pressure(element1, stage1)

        ' Fills combWall1 with the check result for the first element and stage; messages go to
        ' msgstr.
        EV_ExcavationLevels.Analyze_SteelBeamComb(SelectedSection, FORCE1, combWall1, msgstr, SteelCodes.CodeRecords(codeIndex), unitIndex, wall.SteelMatIndex, wall.UseDoubleChannel, Bolt, projectInfo, Nothing)

        combWall2.Kx = 1
        combWall2.Ky = 1
        combWall2.FlexuralCapacity = 1
        combWall2.ShearCapacity = 1
        combWall2.Eccentricity = 1
        combWall2.AppliedLoad = 96 / 74554
        combWall2.PhiFactor = 0
        combWall2.Lx = length2
        combWall2.Ly = 0
        combWall2.Lb = 0
        combWall2.IsSwayFrame = False
        ' Local buckling on the second check is switched on when stage2 is flagged seismic.
        combWall2.IsLocalBuckling = aeFemDesign.IsSeismic(stage2)
        Dim W_Temp2 = New SoilCodeDefaults.SoilCodeSet()
        aeFemDesign.Return_TempUserCode(stage1, HS, W_Temp2)
        aeFemDesign.SetBeamCheckOverstress(W_Temp2.Cases(0), combWall2)
        FORCE2.MomentX = Abs(solver.RES.Moment(element2, stage2))
        FORCE2.AxialForce = solver.RES.Pressure(element2, stage2)

        EV_ExcavationLevels.Analyze_SteelBeamComb(SelectedSection, FORCE2, combWall2, msgstr1, SteelCodes.CodeRecords(codeIndex), unitIndex, wall.SteelMatIndex, wall.UseDoubleChannel, Bolt, projectInfo, Nothing)
        Dim IMPORTANT As Boolean
        Dim IntermediateWall As SteelBeamXml.BeamCheckData = Nothing
        Dim FORCEFIN As BeamLoadFunctions.BeamLoad = Nothing
        ' Whichever combination has the higher StressCheck, with ties going to the second,
        ' supplies the force and check record for optimization.
        If combWall2.StressCheck >= combWall1.StressCheck Then
            IntermediateWall = combWall2
            FORCEFIN = FORCE2
        Else
            IntermediateWall = combWall1
            FORCEFIN = FORCE1
        End If
        Dim F_Combination As Double
        Dim ComboIndex As Integer
        Dim msgstr_New As String
        ' With no user list of secant pile sections the optimizer searches without one; otherwise
        ' that list is passed as the candidate set. Both paths use factor 1, combo index 0, the
        ' wall name as label and the same WL_SP_Dplus and WL_SP_Dminus range settings.
        If PileOptimizer.OptimizationSettings.SecantPileSections.Count = 0 Then
            F_Combination = 1
            ComboIndex = 0
            msgstr_New = "" & wall.Name
            IMPORTANT = SteelBeamXml.Optimize_Steel_Beam(SelectedSection, FORCEFIN, IntermediateWall, msgstr2,
                                       SteelCodes.CodeRecords(codeIndex), settings.WL_SP_KeepWithinLimits, settings.WL_SP_KeepWithinLimits, settings.WL_SP_Dplus, settings.WL_SP_Dminus, unitIndex, projectInfo, wallIndex, wall.SteelMatIndex, F_Combination, ComboIndex, msgstr_New, project.Steel, EC_V3_ExcavationList, 25, False)
        Else
            F_Combination = 1
            ComboIndex = 0
            msgstr_New = "" & wall.Name
            IMPORTANT = SteelBeamXml.Optimize_Steel_Beam(SelectedSection, FORCEFIN, IntermediateWall, PileOptimizer.OptimizationSettings.SecantPileSections, SteelCodes.CodeRecords(codeIndex), settings.WL_SP_KeepWithinLimits, settings.WL_SP_KeepWithinLimits, settings.WL_SP_Dplus, settings.WL_SP_Dminus, unitIndex, projectInfo, wallIndex, wall.SteelMatIndex, F_Combination, ComboIndex, msgstr_New, project.Steel, EC_V3_ExcavationList, 25)
        End If

        ' wall.Beam is overwritten only on success, so a failed optimization leaves the existing
        ' section in place.
        If IMPORTANT = True Then
            wall.Beam = SelectedSection

        End If

        Return IMPORTANT


    End Function

    ''' <summary>
    ''' Finds the required concrete strength for a plain concrete wall by computing it for each of
    ''' the two element/stage force pairs and storing the larger in wall.Fc. Any exception, such as
    ''' an out-of-range stage or element index, makes it return False; wall.Fc is then left
    ''' unchanged because the assignment is the last step inside the Try.
    ''' </summary>
    Function Redesign_PlainConcreteWall(ByRef wall As Wall, ByRef stage1 As Integer, ByVal element1 As Integer, ByRef stage2 As Integer, ByVal element2 As Integer, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef codeIndex As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef solver As WallAnalysis.WallSolver) As Boolean
        Dim Good As Boolean = True
        Try
            ' Section property passed to the capacity routine, derived from the first diaphragm's
            ' MomentOfInertiaX and Height.
            Dim Ix As Double = wall.Diaphragm(0).MomentOfInertiaX / (17 * wall.Diaphragm(0).Height)
            Dim ForceM As Double = Abs(solver.RES.Moment(element1, stage1))
            Dim windfactor As Double = 1
            ' The stage structural factor applies only when the stage opts in with UseWallFS;
            ' otherwise it stays 1.
            If stages(stage1).UseWallFS = True Then windfactor = stages(stage1).FS_STR_Wall
            Dim FC1 = SlabDesign.PlainConcrete_McapMinFc(Ix, wall.Diaphragm(0).Area, solver.RES.Pressure(element1, stage1), ForceM, wall.FcTP, codeIndex, windfactor, projectInfo)

            ForceM = Abs(solver.RES.Moment(element2, stage2))
            windfactor = 1
            If stages(stage2).UseWallFS = True Then windfactor = stages(stage2).FS_STR_Wall
            Dim FC2 = SlabDesign.PlainConcrete_McapMinFc(Ix, wall.Diaphragm(0).Area, solver.RES.Pressure(element2, stage2), ForceM, wall.FcTP, codeIndex, windfactor, projectInfo)
            ' The governing requirement is the larger of the two, e.g. FC1 20 and FC2 25 give
            ' wall.Fc 25.
            wall.Fc = Max(FC2, FC1)
        Catch ex As Exception
            Good = False

        End Try

        Return Good

    End Function

    ''' <summary>
    ''' Redesigns the reinforcement of a diaphragm wall's first concrete section by running a bottom
    ''' and a top slab redesign on a copy, in an order chosen from the two force combinations. The
    ''' copy is stored back in wall.Diaphragm(0) only when the result is True.
    ''' </summary>
    Function Redesign_DiaphragmWall(ByRef wall As Wall, ByRef stages As List(Of StageListHelpers.StageSettings), ByVal stage1 As Integer, ByVal element1 As Integer, ByVal stage2 As Integer, ByVal element2 As Integer, ByVal length1 As Double,
                                   ByVal length2 As Double, ByVal codeIndex As Integer, ByVal settings As RedesignHelpers.RedesignSettings, ByVal projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef solver As WallAnalysis.WallSolver, ByRef project As CountryLookup.ProjectModel) As Boolean
        Dim combWall1 As SteelBeamXml.BeamCheckData = New SteelBeamXml.BeamCheckData()
        Dim combWall2 As SteelBeamXml.BeamCheckData = New SteelBeamXml.BeamCheckData()

        Dim FORCE1 As BeamLoadFunctions.BeamLoad = New BeamLoadFunctions.BeamLoad()
        Dim FORCE2 As BeamLoadFunctions.BeamLoad = New BeamLoadFunctions.BeamLoad()
        ' COm is a working copy used only to compute capacities, so the unit conversion below does
        ' not go through the wall's own section.
        Dim COm As SectionModule.ConcreteSection = New SectionModule.ConcreteSection(0)
        wall.Diaphragm(0).Copy(COm)
        ' fyd is read from the material code of the project's first design section.
        Dim fyd = SlabDesign.MaterialCodes(project.DesignSections(0).ConcCodeIndex).AllowBending

        Dim windfactor1, windfactor2 As Double
        Dim G_Mat5, G_Gat6 As Boolean
        If stages(stage1).UseWallFS = True Then
            windfactor1 = stages(stage1).FS_STR_Wall
        Else
            windfactor1 = 1
        End If
        If stages(stage2).UseWallFS = True Then
            windfactor2 = stages(stage2).FS_STR_Wall
        Else
            windfactor2 = 1
        End If

        ' For unit system 1 forces are used as the solver returns them; otherwise moment and axial
        ' force are multiplied by factors from MaterialTable(0) and the working section's units
        ' are converted to match.
        If projectInfo.UnitSystem = 1 Then


            FORCE1.MomentX = Abs(solver.RES.Moment(element1, stage1))
            FORCE1.AxialForce = (solver.RES.Pressure(element1, stage1))
            FORCE2.MomentX = Abs(solver.RES.Moment(element2, stage2))
            FORCE2.AxialForce = (solver.RES.Pressure(element2, stage2))
        Else
            FORCE1.MomentX = Abs(solver.RES.Moment(element1, stage1)) * UnitConversions.MaterialTable(0).Moment
            FORCE1.AxialForce = solver.RES.Pressure(element1, stage1) * UnitConversions.MaterialTable(0).PoissonRatio
            FORCE2.MomentX = Abs(solver.RES.Moment(element2, stage2)) * UnitConversions.MaterialTable(0).Moment
            FORCE2.AxialForce = solver.RES.Pressure(element2, stage2) * UnitConversions.MaterialTable(0).PoissonRatio
            COm.ModifyUnits(UnitConversions.MaterialTable(0), True)
        End If
        combWall1.Kx = 1
        combWall1.Ky = 1
        combWall1.FlexuralCapacity = 1
        combWall1.ShearCapacity = 1
        combWall1.Eccentricity = 1
        combWall1.AppliedLoad = 96 / 74554
        combWall1.PhiFactor = 0
        combWall1.Lx = length1
        combWall1.Ly = 0
        combWall1.Lb = 0
        combWall1.IsSwayFrame = False
        ' Capacities are computed only for diaphragm Type 0; for other types G_Mat5 and G_Gat6
        ' stay False and the order below falls back to comparing moments.
        If wall.Diaphragm(0).Type = 0 Then
            ' With axial force present, moment capacity is found for the factored force and the
            ' axial capacity from it; with zero axial force the pure bending capacity is used and
            ' Pa is set to 1.
            If FORCE1.AxialForce <> 0 Then

                combWall1.SlendernessRatio = SlabDesign.Mu_RectConc(COm, FORCE1.AxialForce * windfactor1, False, projectInfo.UnitSystem, fyd)
                combWall1.Pa = SlabDesign.Pu_RectSlab(COm, combWall1.SlendernessRatio, FORCE1.AxialForce * windfactor1, combWall1.SlendernessRatio, projectInfo.UnitSystem)
            Else
                combWall1.SlendernessRatio = SlabDesign.Mn_Conc_Rect(COm, True, fyd, projectInfo.UnitSystem)
                combWall1.Pa = 1
            End If

            ' A zero capacity would divide by zero, so the check is marked as not done instead.
            If combWall1.Pa <> 0 And combWall1.SlendernessRatio <> 0 Then
                ' Interaction is the root sum of squares of the factored axial and moment ratios,
                ' e.g. N 100, Pa 400, M 30, moment capacity 40 with factor 1 gives sqrt(0.0625 +
                ' 0.5625) ≈ 0.79.
                combWall1.StressCheck = Sqrt((FORCE1.AxialForce * windfactor1 / combWall1.Pa) ^ 2 + (windfactor1 * FORCE1.MomentX / combWall1.SlendernessRatio) ^ 2)
                G_Mat5 = True
            Else
                G_Mat5 = False
            End If
        End If

        combWall2.Kx = 1
        combWall2.Ky = 1
        combWall2.FlexuralCapacity = 1
        combWall2.ShearCapacity = 1
        combWall2.Eccentricity = 1
        combWall2.AppliedLoad = 96 / 74554
        combWall2.PhiFactor = 0
        combWall2.Lx = length2
        combWall2.Ly = 0
        combWall2.Lb = 0
        combWall2.IsSwayFrame = False
        If wall.Diaphragm(0).Type = 0 Then
            If FORCE2.AxialForce <> 0 Then
                combWall2.SlendernessRatio = SlabDesign.Mu_RectConc(COm, FORCE2.AxialForce * windfactor2, False, projectInfo.UnitSystem, fyd)
                combWall2.Pa = SlabDesign.Pu_RectSlab(COm, combWall2.SlendernessRatio, FORCE2.AxialForce * windfactor2, combWall2.SlendernessRatio, projectInfo.UnitSystem)
            Else
                combWall2.SlendernessRatio = SlabDesign.Mn_Conc_Rect(COm, True, fyd, projectInfo.UnitSystem)
                combWall2.Pa = 1
            End If
            If combWall2.Pa <> 0 And combWall2.SlendernessRatio <> 0 Then
                combWall2.StressCheck = Sqrt((FORCE2.AxialForce * windfactor2 / combWall2.Pa) ^ 2 + (windfactor2 * FORCE2.MomentX / combWall2.SlendernessRatio) ^ 2)
                G_Gat6 = True
            Else
                G_Gat6 = False
            End If
        End If
        ' COM2 is a fresh copy of the unconverted section; the redesign routines work on it so the
        ' wall changes only when the final result is True.
        Dim COM2 As SectionModule.ConcreteSection = New SectionModule.ConcreteSection(0)
        wall.Diaphragm(0).Copy(COM2)
        ' When both checks ran, the combination with the higher ratio decides which of top and
        ' bottom is redesigned first; otherwise the larger moment decides. Bottom always takes
        ' FORCE2 and top FORCE1, whatever the order.
        If G_Mat5 = True And G_Gat6 = True Then
            If (combWall1.StressCheck > combWall2.StressCheck) Then
                ' Each call assigns the function result, so the value returned is the one from the
                ' second redesign call in the chosen order.
                Redesign_DiaphragmWall = SlabDesign.Redesign_WallSlab_Bottom(COM2, FORCE2.MomentX, FORCE2.AxialForce, windfactor1, length1, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase,
                                            settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project)
                Redesign_DiaphragmWall = SlabDesign.Redesign_WallSlab_Top(COM2, FORCE1.MomentX, FORCE1.AxialForce, windfactor2, length2, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase,
                                            settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project)

            Else
                Redesign_DiaphragmWall = SlabDesign.Redesign_WallSlab_Top(COM2, FORCE1.MomentX, FORCE1.AxialForce, windfactor2, length2, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase,
                                            settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project)
                Redesign_DiaphragmWall = SlabDesign.Redesign_WallSlab_Bottom(COM2, FORCE2.MomentX, FORCE2.AxialForce, windfactor1, length1, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase,
                                            settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project)

            End If
        ElseIf FORCE1.MomentX > FORCE2.MomentX Then
            Redesign_DiaphragmWall = SlabDesign.Redesign_WallSlab_Bottom(COM2, FORCE2.MomentX, FORCE2.AxialForce, windfactor1, length1, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase,
                                            settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project)
            Redesign_DiaphragmWall = SlabDesign.Redesign_WallSlab_Top(COM2, FORCE1.MomentX, FORCE1.AxialForce, windfactor2, length2, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase,
                                            settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project)
        Else
            Redesign_DiaphragmWall = SlabDesign.Redesign_WallSlab_Top(COM2, FORCE1.MomentX, FORCE1.AxialForce, windfactor2, length2, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase,
                                            settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project)
            Redesign_DiaphragmWall = SlabDesign.Redesign_WallSlab_Bottom(COM2, FORCE2.MomentX, FORCE2.AxialForce, windfactor1, length1, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase,
                                            settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project)
        End If

        ' A False result keeps the original diaphragm section.
        If Redesign_DiaphragmWall = True Then
            wall.Diaphragm(0) = COM2
        End If

    End Function


End Module
