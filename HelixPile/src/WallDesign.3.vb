Partial Module WallDesign

    ''' <summary>
    ''' Adds the self-weight of the wall in slot TotalWalls into the axial force array Pa for stage
    ''' j. The base wall is added first over its full length. Then each active entry of
    ''' designSection.Anchors attached to that slot is added over its own elevation span, using the
    ''' section it selects for stage j.
    ''' </summary>
    Public Sub Calc_DeadWeightWallToAxial(ByRef j As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Walls() As WallDesign.Wall, ByRef TotalWalls As Integer, ByRef Pa() As Double, ByRef WallAxialLoads() As MaterialRoutines.Material, ByRef WallShearLoads() As MaterialRoutines.Material, ByRef WallMomentLoads() As MaterialRoutines.Material, ByRef SectionCenter As CountryLookup.ProjectModel)
        Dim iTop, iBottom As Integer
        ' The base wall contributes only when it is active in stage j.
        If designSection.BaseWallIsActive(TotalWalls, j) Then
            ' Top and bottom nodes are looked up by elevation on the wall's solver mesh. The
            ' bottom elevation is Top minus the wall length L.
            iTop = Find_iAtEL(designSection.Walls(TotalWalls).Settings.RES.EL, designSection.Walls(TotalWalls).MyWall.Top)
            iBottom = Find_iAtEL(designSection.Walls(TotalWalls).Settings.RES.EL, designSection.Walls(TotalWalls).MyWall.Top - designSection.Walls(TotalWalls).MyWall.L)
            ' The section's weight is multiplied by WallSpacing inside the base routine, which
            ' receives it as ContributoryDistance.
            Calc_DeadWeightWallToAxialBase(j, iTop, iBottom, designSection.GetWallSection(TotalWalls, SectionCenter), Pa, designSection.ProjectInfo, WallAxialLoads, WallShearLoads, WallMomentLoads, designSection.Walls(TotalWalls).MyWall.WallSpacing, designSection.Walls(TotalWalls).Settings, SectionCenter.StructuralMaterials)
        End If
        ' VB treats a nonzero Count as True, so the loop runs only when there are entries.
        If designSection.Anchors.Count Then
            For i = BinaryResources.GetInt(1) To designSection.Anchors.Count - BinaryResources.GetInt(0)
                If designSection.Anchors(i).IsActive(j) Then
                    ' Only entries attached to this wall index contribute. Each uses the section
                    ' Walls(WallProperty(j)) for the stage, but the base wall's spacing, mesh and
                    ' materials.
                    If designSection.Anchors(i).WallIndex = TotalWalls Then
                        iTop = Find_iAtEL(designSection.Walls(TotalWalls).Settings.RES.EL, designSection.Anchors(i).Top)
                        iBottom = Find_iAtEL(designSection.Walls(TotalWalls).Settings.RES.EL, designSection.Anchors(i).Bottom)
                        ' The span comes from the entry's own Top and Bottom, so its weight
                        ' accumulates downward only between those nodes.
                        Calc_DeadWeightWallToAxialBase(j, iTop, iBottom, Walls(designSection.Anchors(i).WallProperty(j)), Pa, designSection.ProjectInfo, WallAxialLoads, WallShearLoads, WallMomentLoads, designSection.Walls(TotalWalls).MyWall.WallSpacing, designSection.Walls(TotalWalls).Settings, SectionCenter.StructuralMaterials)
                    End If
                End If
            Next i
        End If
    End Sub
    Public Sub Calc_DeadWeightWallToAxialBase(ByRef j As Integer, ByRef iTop As Integer, ByRef iBottom As Integer, ByRef Wall As WallDesign.Wall, ByRef P() As Double, ByRef p2 As ProjectInfoHelper.ProjectInfo2, ByRef MyWallAxialLoads() As MaterialRoutines.Material, ByRef MyWallShearLoads() As MaterialRoutines.Material, ByRef MyWallMomentLoads() As MaterialRoutines.Material, ByRef ContributoryDistance As Double, ByRef Bx As WallAnalysis.WallSolver, ByRef BaseSoilCode As MaterialRoutines.Material())
        ' Exits when the first node to fill lies at or past P's upper bound, so a wall starting
        ' below the mesh adds nothing.
        If iTop + BinaryResources.GetInt(0) >= P.GetUpperBound(BinaryResources.GetInt(1)) Then Exit Sub
        ' Qpile is the section's linear weight times ContributoryDistance. It is computed once and
        ' applied to every segment.
        Dim Qpile As Double = SeismicCalculations.EquilibriumSolver.Calculate_WallLinearWeight(Wall, p2, MyWallAxialLoads, MyWallShearLoads, MyWallMomentLoads, BaseSoilCode) * ContributoryDistance
        Dim Nd As Integer = P.GetUpperBound(BinaryResources.GetInt(1))
        Dim Range As Double
        ' The loop end is capped at P's upper bound, so an iBottom below the last node does not
        ' index past the array.
        For k = iTop + BinaryResources.GetInt(0) To System.Math.Min(iBottom, Nd)
            ' The segment weight is Qpile times the elevation drop between node k -
            ' BinaryResources.GetInt(0) and node k on the solver's EL array.
            Range = Qpile * (Bx.RES.EL(k - BinaryResources.GetInt(0)) - Bx.RES.EL(k))
            ' Each segment's weight is added to its node and to every node below it down to the
            ' cap. P therefore ends up holding the cumulative weight above each node: three
            ' segments each weighing 1 leave the nodes with 1, 2 and 3.
            For l = k To System.Math.Min(iBottom, Nd)
                P(l) += Range
            Next l
        Next k
    End Sub

    ''' <summary>
    ''' Fills moment capacities for stage j into TotalLoadCases by calling the routine for the
    ''' wall's type. In most branches it then divides those capacities by the axial factor through
    ''' Mcap_DIVIDE. Retaining walls take the Else branch; every other wall goes through the Select
    ''' on WallType.
    ''' </summary>
    Public Sub Update_WallCapacity_M(ByRef TotalLoadCases As WallAnalysis3.WallSection, ByRef PA() As Double, ByVal j As Integer, ByRef p2 As ProjectInfoHelper.ProjectInfo2, ByRef b As WallAnalysis.RetainingWall, ByRef RptXmlArray As StageListHelpers.StageSettings, ByRef p As SummaryTableBuilder.DesignSection, ByRef WallAxialLoads() As MaterialRoutines.Material, ByRef WallMomentLoads() As MaterialRoutines.Material, ByRef UseWallAxial As Boolean, ByRef WallAxial As Double, ByRef MyWall As WallDesign.Wall, ByRef IsRetainingWall As Boolean, ByRef MomentRC As CountryLookup.ProjectModel, ByRef MyMoment As WallDesign.PlateSupportData, ByRef iRetainig As Integer)
        Dim IsServiceCase As Boolean
        ' Phi starts at BinaryResources.GetDouble(9) and is replaced by WallAxial when
        ' UseWallAxial is set. Several capacity routines receive it, and it seeds M before
        ' FS_Wall_Moment_GFRP adjusts it.
        Dim Phi As Double = BinaryResources.GetDouble(9)
        If UseWallAxial Then Phi = WallAxial
        If Not IsRetainingWall Then
            ' When no pressure array is supplied, PA is built from column j of
            ' TotalLoadCases.Pressure. Because PA is ByRef, the caller keeps the new array for
            ' later calls.
            If PA Is Nothing Then

                Dim iE As Integer = TotalLoadCases.Pressure.GetUpperBound(BinaryResources.GetInt(1))
                PA = New Double(iE) {}
                For i = BinaryResources.GetInt(1) To TotalLoadCases.GetElementUpperBound()
                    PA(i) = TotalLoadCases.Pressure(i, j)
                Next i
            End If
            ' Loads the stage's temporary soil code set. The case at index
            ' BinaryResources.GetInt(1) decides IsServiceCase, which feeds PhiSagging and the GFRP
            ' moment factor.
            Dim ts As New SoilCodeDefaults.SoilCodeSet
            p.Return_TempUserCode(j, ts)
            IsServiceCase = ts.Cases(BinaryResources.GetInt(1)).IsService
            Dim PhiSagging = CodeSettings.CodeSetting.Return_PHI_MAT(IsServiceCase,
                                               BinaryResources.GetInt(0) <> 0) 'Μετα την 19/1/2017 για να είναι ομοιόμορφο με τα στατικα η φορα ειναι True
            ' Each Case runs the capacity routine for its ProjectInfo code. Most then skip
            ' Mcap_DIVIDE when axial scaling is off, when the design code is a service code, or
            ' when WallAxial still equals BinaryResources.GetDouble(9). GoTo L0 jumps to the end
            ' of the Sub, which is the same as exiting.
            Select Case MyWall.WallType

                Case ProjectInfo.BoredWall
                    ' Bored walls split by WallTypeClassIndex. Class 78 and class 172 both use
                    ' SPWALLtimber_Mcapacity with opposite flag values. Any other class goes to
                    ' the steel or concrete design below.
                    If MyWall.WallTypeClassIndex = BinaryResources.GetInt(78) Then 'RC wall
                        SPWALLtimber_Mcapacity(j, TotalLoadCases, RptXmlArray, PA, p, Phi, MyWall, MomentRC, BinaryResources.GetInt(1) <> 0, MyMoment)
                        If Not UseWallAxial OrElse TimberDesignModule.TimberDesignCodes(p.ConcCodeUlt).IsService OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                        Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                    ElseIf MyWall.WallTypeClassIndex = BinaryResources.GetInt(172) Then 'Timber Wall
                        SPWALLtimber_Mcapacity(j, TotalLoadCases, RptXmlArray, PA, p, Phi, MyWall, MomentRC, BinaryResources.GetInt(0) <> 0, MyMoment)
                        If Not UseWallAxial OrElse TimberDesignModule.TimberDesignCodes(p.ConcCodeUlt).IsService OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                        Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                    Else
                        ' Unreinforced bored walls are designed by SPWALL_Mcapacity with the
                        ' selected soil code case. Steel-code service cases skip the axial
                        ' division.
                        If Not MyWall.UseReinforcement Then
                            SPWALL_Mcapacity(j, TotalLoadCases, RptXmlArray, PA, p, Phi, MyWall, p2, ts.Cases(BinaryResources.GetInt(1)), MyMoment)
                            If Not UseWallAxial OrElse SteelCodes.CodeRecords(p.MySteelCode).IsService OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                            Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                        Else
                            ' Reinforced, non-plain walls adjust M through FS_Wall_Moment_GFRP,
                            ' then pick the 2D or 3D concrete routine by Is3D. Neither path calls
                            ' Mcap_DIVIDE.
                            Dim M As Double = Phi
                            If Not MyWall.UsePlainConcrete Then
                                M = FS_Wall_Moment_GFRP(MyWall, M, IsServiceCase)
                                If Not TotalLoadCases.Is3D Then
                                    Concrete_Pile_Mcapacity(j, TotalLoadCases, PA, WallAxialLoads, WallMomentLoads, p, SlabDesign.MaterialCodes(p.ConcCodeIndex), M, MyWall, PhiSagging, IsServiceCase, p.ProjectInfo)
                                Else
                                    Concrete_Pile_Mcapacity3D(j, TotalLoadCases, PA, WallAxialLoads, WallMomentLoads, p, SlabDesign.MaterialCodes(p.ConcCodeIndex), M, MyWall, PhiSagging, IsServiceCase, p.ProjectInfo)
                                End If
                            Else
                                ' Plain concrete walls use Mcapacity_PlainWall. Their axial
                                ' scaling is skipped only when axial use is off or WallAxial is
                                ' the default.
                                Mcapacity_PlainWall(j, TotalLoadCases, p2.UnitSystem, p2, MyWall, RptXmlArray.MyXML)
                                If Not UseWallAxial OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                                Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                            End If
                        End If
                    End If

                ' Sheet pile walls pass WallAxial rather than Phi to SHEETWALL_Mcapacity, together
                ' with the retaining wall object b.
                Case ProjectInfo.SheetWall

                    SHEETWALL_Mcapacity(j, TotalLoadCases, RptXmlArray, PA, p, WallAxial, MyWall, ts.Cases(BinaryResources.GetInt(1)), MyMoment, b)
                    If Not UseWallAxial OrElse SteelCodes.CodeRecords(p.MySteelCode).IsService OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                    Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                ' For contiguous piles without reinforcement, walls with a reinforced secondary
                ' pile go to SECANT_BEAM_REINF_WALL_Mcapacity with no axial division afterwards.
                ' The others are designed by SPTC_WALL_Mcapacity and may be divided.
                Case ProjectInfo.ContiguosPile
                    If Not MyWall.UseReinforcement Then
                        If Not MyWall.HasReinforcedSecondaryPile Then
                            SPTC_WALL_Mcapacity(j, TotalLoadCases, RptXmlArray, PA, p, Phi, MyWall, ts.Cases(BinaryResources.GetInt(1)), MyMoment)
                            If Not UseWallAxial OrElse SteelCodes.CodeRecords(p.MySteelCode).IsService OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                            Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                        Else
                            SECANT_BEAM_REINF_WALL_Mcapacity(j, TotalLoadCases, RptXmlArray, PA, p, Phi, WallAxialLoads, WallMomentLoads, SlabDesign.MaterialCodes(p.ConcCodeIndex), MyWall, PhiSagging, MomentRC, MyMoment)
                        End If
                    Else
                        Dim M As Double = Phi
                        If Not MyWall.UsePlainConcrete Then
                            M = FS_Wall_Moment_GFRP(MyWall, M, IsServiceCase)
                            ' Reinforced contiguous piles with a reinforced secondary pile use
                            ' SecantPile_2ndReinf_Mcapacity with the GFRP-adjusted M. The other
                            ' reinforced cases choose the 2D or 3D concrete routine by Is3D.
                            If MyWall.HasReinforcedSecondaryPile Then
                                SecantPile_2ndReinf_Mcapacity(j, TotalLoadCases, PA, WallAxialLoads, WallMomentLoads, p, SlabDesign.MaterialCodes(p.ConcCodeIndex), M, MyWall, PhiSagging, MomentRC)
                            Else
                                If Not TotalLoadCases.Is3D Then
                                    Concrete_Pile_Mcapacity(j, TotalLoadCases, PA, WallAxialLoads, WallMomentLoads, p, SlabDesign.MaterialCodes(p.ConcCodeIndex), WallAxial, MyWall, PhiSagging, IsServiceCase, p.ProjectInfo)
                                Else
                                    Concrete_Pile_Mcapacity3D(j, TotalLoadCases, PA, WallAxialLoads, WallMomentLoads, p, SlabDesign.MaterialCodes(p.ConcCodeIndex), WallAxial, MyWall, PhiSagging, IsServiceCase, p.ProjectInfo)
                                End If
                            End If
                        Else

                            Mcapacity_PlainWall(j, TotalLoadCases, p2.UnitSystem, p2, MyWall, RptXmlArray.MyXML)
                            If Not UseWallAxial OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                            Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                        End If
                    End If

                ' GebexD walls follow the contiguous pile logic without the secondary pile
                ' options.
                Case ProjectInfo.GebexD
                    If Not MyWall.UseReinforcement Then
                        SPTC_WALL_Mcapacity(j, TotalLoadCases, RptXmlArray, PA, p, Phi, MyWall, ts.Cases(BinaryResources.GetInt(1)), MyMoment)
                        If Not UseWallAxial OrElse SteelCodes.CodeRecords(p.MySteelCode).IsService OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                        Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                    Else
                        If Not MyWall.UsePlainConcrete Then
                            Dim M As Double = Phi
                            M = FS_Wall_Moment_GFRP(MyWall, M, IsServiceCase)
                            If TotalLoadCases.Is3D = False Then
                                Concrete_Pile_Mcapacity(j, TotalLoadCases, PA, WallAxialLoads, WallMomentLoads, p, SlabDesign.MaterialCodes(p.ConcCodeIndex), M, MyWall, PhiSagging, IsServiceCase, p.ProjectInfo)
                            Else
                                Concrete_Pile_Mcapacity3D(j, TotalLoadCases, PA, WallAxialLoads, WallMomentLoads, p, SlabDesign.MaterialCodes(p.ConcCodeIndex), M, MyWall, PhiSagging, IsServiceCase, p.ProjectInfo)
                            End If
                        Else
                            Mcapacity_PlainWall(j, TotalLoadCases, p2.UnitSystem, p2, MyWall, RptXmlArray.MyXML)
                            If Not UseWallAxial OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                            Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                        End If
                    End If

                ' Diaphragm walls always use the concrete diaphragm routine with the GFRP-adjusted
                ' M, and are never divided by the axial factor.
                Case ProjectInfo.DiaphragmWall
                    Dim M As Double = Phi
                    M = FS_Wall_Moment_GFRP(MyWall, M, IsServiceCase)
                    DiaphragmWall_Mcapacity(j, MyWall, PA, WallAxialLoads, WallMomentLoads, p, SlabDesign.MaterialCodes(p.ConcCodeIndex), M, TotalLoadCases, PhiSagging, IsServiceCase)
                ' D800x2Pile walls always use SPTC_WALL_Mcapacity, whatever the reinforcement
                ' flags say.
                Case ProjectInfo.D800x2Pile
                    SPTC_WALL_Mcapacity(j, TotalLoadCases, RptXmlArray, PA, p, Phi, MyWall, ts.Cases(BinaryResources.GetInt(1)), MyMoment)
                    If Not UseWallAxial OrElse SteelCodes.CodeRecords(p.MySteelCode).IsService OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                    Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                Case ProjectInfo.RetainingWall
                    Dim M As Double = Phi
                    M = FS_Wall_Moment_GFRP(MyWall, M, IsServiceCase)
                    ' iE is the upper bound of the tie rod line segments. When the reinforcement
                    ' count, offset by BinaryResources.GetInt(0), differs from it, two lists are
                    ' resized to match: the section's TieRods and the project's wall data entry at
                    ' MyRT_WallIndex.
                    Dim iE As Integer = p.Walls(iRetainig).TieRods.LineSegments.GetUpperBound(BinaryResources.GetInt(1))
                    If p.Walls(iRetainig).TieRods.Reinforcements.Count - BinaryResources.GetInt(0) <> iE Then
                        WallStressCalculator.RT_Wall_RedimREB(p.Walls(iRetainig).TieRods, iE)
                        WallStressCalculator.RT_Wall_RedimREB(MomentRC.WallDataItems(p.Walls(iRetainig).MyWall.MyRT_WallIndex), iE)
                    End If
                    WallStressCalculator.Mcapacity_RetainingWall(TotalLoadCases, PA, j, p2.UnitSystem, p, p.Walls(iRetainig).TieRods, MyWall)
                    ' This path tests and divides by M, the GFRP-adjusted factor, rather than
                    ' WallAxial.
                    If Not UseWallAxial OrElse M = BinaryResources.GetDouble(9) Then GoTo L0
                    Mcap_DIVIDE(j, TotalLoadCases, M, BinaryResources.GetInt(0) <> 0, p2)
                ' Class 173 combined sheet walls are the filled variants, and the steel code's
                ' HasRCSolver flag picks between the two filled routines. All three paths share
                ' the axial division test that follows.
                Case ProjectInfo.CombinedSheetWall
                    If MyWall.WallTypeClassIndex <> BinaryResources.GetInt(173) Then
                        COMBINEDSHEETWALL_Mcapacity(j, MyWall, RptXmlArray, PA, p, Phi, TotalLoadCases, ts.Cases(BinaryResources.GetInt(1)), MyMoment, b)
                    Else
                        If SteelCodes.CodeRecords(p.SteelCodeIndex).HasRCSolver Then
                            COMBINEDSHEETWALL_FILLED_RC_Mcapacity(j, MyWall, RptXmlArray, p.Supports2, PA, p2.UnitSystem, iRetainig, p, Phi, TotalLoadCases, ts.Cases(BinaryResources.GetInt(1)), MomentRC.Concrete, MomentRC.RebarSteel)
                        Else
                            Dim M As Double = Phi
                            M = FS_Wall_Moment_GFRP(MyWall, M, IsServiceCase)
                            COMBINEDSHEETWALL_FILLED_RC_Mcapacity_RCSOLVER(j, TotalLoadCases, PA, iRetainig, WallAxialLoads, WallMomentLoads, p, SlabDesign.MaterialCodes(p.ConcCodeIndex), M, MyWall, PhiSagging, IsServiceCase, p.ProjectInfo, MomentRC.Steel)
                        End If
                    End If
                    If Not UseWallAxial OrElse SteelCodes.CodeRecords(p.MySteelCode).IsService OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                    Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                Case ProjectInfo.ChineseSheetWall
                    ' Copies the box sheet's primary section into Sheet so SHEETWALL_Mcapacity can
                    ' design it unchanged. The assignment stays on the wall after the call.
                    MyWall.Sheet = MyWall.MyBoxSheet.Primary
                    SHEETWALL_Mcapacity(j, TotalLoadCases, RptXmlArray, PA, p, WallAxial, MyWall, ts.Cases(BinaryResources.GetInt(1)), MyMoment, b)
                    If Not UseWallAxial OrElse SteelCodes.CodeRecords(p.MySteelCode).IsService OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                    Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                Case ProjectInfo.PilaParoiaColata
                    ' Class 174 uses the steel plate routine with WallAxial; every other class of
                    ' this type uses the timber sheet routine with Phi.
                    If MyWall.WallTypeClassIndex = BinaryResources.GetInt(174) Then
                        STEELPLATEWALL_Mcapacity(j, TotalLoadCases, RptXmlArray, PA, p, WallAxial, MyWall, ts.Cases(BinaryResources.GetInt(1)), MyMoment, b)
                        If Not UseWallAxial OrElse SteelCodes.CodeRecords(p.MySteelCode).IsService OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                        Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                    Else
                        TIMBERSHEETWALL_Mcapacity(j, TotalLoadCases, RptXmlArray, PA, p, Phi, MyWall, MomentRC, MyMoment)
                        If Not UseWallAxial OrElse TimberDesignModule.TimberDesignCodes(p.ConcCodeUlt).IsService OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                        Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                    End If

                Case ProjectInfo.VinylSheetWall
                    ' The vinyl routine takes its axial flag from RptXmlArray.UseWallAxial, while
                    ' the later division test uses the UseWallAxial argument.
                    VinylSHEETWALL_Mcapacity(j, TotalLoadCases, RptXmlArray.UseWallAxial, PA, p2.UnitSystem, p, WallAxial, MyWall, MyMoment)
                    If Not UseWallAxial OrElse SteelCodes.CodeRecords(p.MySteelCode).IsService OrElse WallAxial = BinaryResources.GetDouble(9) Then GoTo L0
                    Mcap_DIVIDE(j, TotalLoadCases, WallAxial, BinaryResources.GetInt(0) <> 0, p2)
                Case ProjectInfo.CorrugatedSheetWall
                    ' Corrugated sheet walls have no axial division step.
                    CorrugatedSheet_Mcapacity(j, TotalLoadCases, p, WallAxial, MyWall)
            End Select
        Else 'ΑΝΤΙΣΤΗΡΙΞΗ
            ' Retaining walls reach here through IsRetainingWall. They repeat the RetainingWall
            ' case: resize the tie rod reinforcement lists if needed, compute capacity, then
            ' divide by M.
            Dim M As Double = Phi
            M = FS_Wall_Moment_GFRP(MyWall, M, IsServiceCase)
            Dim iE As Integer = p.Walls(iRetainig).TieRods.LineSegments.GetUpperBound(BinaryResources.GetInt(1))
            If p.Walls(iRetainig).TieRods.Reinforcements.Count - BinaryResources.GetInt(0) <> iE Then
                WallStressCalculator.RT_Wall_RedimREB(p.Walls(iRetainig).TieRods, iE)
                WallStressCalculator.RT_Wall_RedimREB(MomentRC.WallDataItems(p.Walls(iRetainig).MyWall.MyRT_WallIndex), iE)
            End If

            WallStressCalculator.Mcapacity_RetainingWall(TotalLoadCases, PA, j, p2.UnitSystem, p, p.Walls(iRetainig).TieRods, MyWall)
            If Not UseWallAxial OrElse M = BinaryResources.GetDouble(9) Then GoTo L0
            Mcap_DIVIDE(j, TotalLoadCases, M, BinaryResources.GetInt(0) <> 0, p2)
        End If
        ' Normal completion and every GoTo L0 both end the Sub. The label is reached only by GoTo.
        Exit Sub
L0:

    End Sub

    ''' <summary>
    ''' Divides the positive and negative capacity at every node for stage j by WallAxial: 120 with
    ''' WallAxial 1.5 becomes 80. Double division by zero gives Infinity or NaN rather than an
    ''' exception, which is why callers skip the default value.
    ''' </summary>
    Public Sub Mcap_DIVIDE(ByVal j As Integer, ByRef TotalLoadCases As WallAnalysis.WallSolver, ByVal WallAxial As Double, ByRef bIsStatic As Boolean, ByRef p2 As ProjectInfoHelper.ProjectInfo2)
        Dim k As Integer, Nd As Integer
        If Not bIsStatic Then
            Nd = TotalLoadCases.NodeCount()
            For k = BinaryResources.GetInt(1) To Nd
                ' The non-static branch rescales in place and leaves no report entry.
                TotalLoadCases.RES.CapacityPositive(k, j) = TotalLoadCases.RES.CapacityPositive(k, j) / WallAxial
                TotalLoadCases.RES.CapacityNegative(k, j) = TotalLoadCases.RES.CapacityNegative(k, j) / WallAxial
            Next k
        Else
            ' The static branch saves the pre-division positive and negative capacities first.
            ' That way each report entry can show the original value, the divisor and the result.
            Dim Mom As Double, Axial As Double
            Nd = TotalLoadCases.NodeCount()
            For k = BinaryResources.GetInt(1) To Nd
                Mom = TotalLoadCases.RES.CapacityPositive(k, j)
                Axial = TotalLoadCases.RES.CapacityNegative(k, j)
                TotalLoadCases.RES.CapacityPositive(k, j) = TotalLoadCases.RES.CapacityPositive(k, j) / WallAxial
                TotalLoadCases.RES.CapacityNegative(k, j) = TotalLoadCases.RES.CapacityNegative(k, j) / WallAxial
                With TotalLoadCases.RES.MyXML(k, j)
                    ' Each node's report gets one entry per direction. It holds the result rounded
                    ' to p2.Style digits, the original rounded the same way, and WallAxial rounded
                    ' to BinaryResources.GetInt(2) places.
                    .Add_TwoParameterFractionExtended(TextDecoder.Decode("", 62519), TextDecoder.Decode("", 60898), TextDecoder.Decode("", 62178), TextDecoder.Decode("", 59209), "", TextDecoder.Decode("", 59890), "", "", CStr(Math.Round(TotalLoadCases.RES.CapacityPositive(k, j), p2.Style)), p2.Material, Math.Round(Mom, p2.Style), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(WallAxial, BinaryResources.GetInt(2)))
                End With
                With TotalLoadCases.RES.MyXML(k, j)
                    .Add_TwoParameterFractionExtended(TextDecoder.Decode("", 60175), TextDecoder.Decode("", 61624), TextDecoder.Decode("", 62178), TextDecoder.Decode("", 63484), "", TextDecoder.Decode("", 59890), "", "", CStr(Math.Round(TotalLoadCases.RES.CapacityNegative(k, j), p2.Style)), p2.Material, Math.Round(Axial, p2.Style), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(WallAxial, BinaryResources.GetInt(2)))
                End With
            Next k
        End If
    End Sub
    ''' <summary>
    ''' Same scaling for a WallSection, which holds its capacity arrays and report directly. Its
    ''' loop ends at GetElementUpperBound instead of NodeCount.
    ''' </summary>
    Public Sub Mcap_DIVIDE(ByVal j As Integer, ByRef TotalLoadCases As WallAnalysis3.WallSection, ByVal WallAxial As Double, ByRef bIsStatic As Boolean, ByRef p2 As ProjectInfoHelper.ProjectInfo2)
        Dim k As Integer, Nd As Integer
        If Not bIsStatic Then

            Nd = TotalLoadCases.GetElementUpperBound()
            For k = BinaryResources.GetInt(1) To Nd
                TotalLoadCases.CapacityPositive(k, j) = TotalLoadCases.CapacityPositive(k, j) / WallAxial
                TotalLoadCases.CapacityNegative(k, j) = TotalLoadCases.CapacityNegative(k, j) / WallAxial
            Next k
        Else
            Dim Mom As Double, Axial As Double
            Nd = TotalLoadCases.GetElementUpperBound()
            For k = BinaryResources.GetInt(1) To Nd
                Mom = TotalLoadCases.CapacityPositive(k, j)
                Axial = TotalLoadCases.CapacityNegative(k, j)
                TotalLoadCases.CapacityPositive(k, j) = TotalLoadCases.CapacityPositive(k, j) / WallAxial
                TotalLoadCases.CapacityNegative(k, j) = TotalLoadCases.CapacityNegative(k, j) / WallAxial
                With TotalLoadCases.MyXML(k, j)
                    .Add_TwoParameterFractionExtended(TextDecoder.Decode("", 62170), TextDecoder.Decode("", 60822), TextDecoder.Decode("", 60799), TextDecoder.Decode("", 60067), "", TextDecoder.Decode("", 63053), "", "", CStr(Math.Round(TotalLoadCases.CapacityPositive(k, j), p2.Style)), p2.Material, Math.Round(Mom, p2.Style), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(WallAxial, BinaryResources.GetInt(2)))
                End With
                With TotalLoadCases.MyXML(k, j)
                    .Add_TwoParameterFractionExtended(TextDecoder.Decode("", 59186), TextDecoder.Decode("", 58856), TextDecoder.Decode("", 60799), TextDecoder.Decode("", 58065), "", TextDecoder.Decode("", 63053), "", "", CStr(Math.Round(TotalLoadCases.CapacityNegative(k, j), p2.Style)), p2.Material, Math.Round(Axial, p2.Style), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(WallAxial, BinaryResources.GetInt(2)))
                End With
            Next k
        End If
    End Sub

    ''' <summary>Wall.WallType codes in the order of the capacity Select Case (0 bored/soldier pile wall to 12 corrugated sheet pile wall, 7 being the pile rakers)</summary>
    Private Enum ProjectInfo
        ''' <summary>
        ''' BoredWall and ContiguosPile share codes 0 and 2 with Wall's soldier pile and secant pile
        ''' constants, so both sets of code classify WallType the same way.
        ''' </summary>
        BoredWall = 0
        SheetWall = 1
        ContiguosPile = 2
        GebexD = 3
        DiaphragmWall = 4
        D800x2Pile = 5
        RetainingWall = 6
        CombinedSheetWall = 8
        ChineseSheetWall = 9
        PilaParoiaColata = 10
        VinylSheetWall = 11
        CorrugatedSheetWall = 12
    End Enum
End Module
