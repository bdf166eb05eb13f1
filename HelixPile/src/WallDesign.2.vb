' Builds the per-node, per-stage flexural stiffness (EI) that the wall solver uses, and the axial
' load profile along the wall. SetUpWallEI is the entry point. With no attached wall elements for
' this wall, it lets SetUpWallEI_BASE write one section over the whole node range. Otherwise it
' writes the main wall over its elevation span, adds each active attached element over its own
' span, then fills any nodes still at zero. Each per-type routine scales by Width/Spacing when the
' unit flag is 2 or more and writes through SetOrAddToEI, except the secant routine, which
' averages its node values. Calc_AxialWallLoad chains the axial routines: support forces, then
' dead weight, then the Pressure column, then surcharges and line loads.
Partial Module WallDesign
    ''' <summary>
    ''' Wall types as Wall.WallType holds them (0 to 12, the order of the design and drawing
    ''' Select Case branches), and the timber and combination class indexes that
    ''' Wall.WallTypeClassIndex holds (78 round timber pile, 172 square timber pile, 173
    ''' combination secant sheet pile).
    ''' </summary>
    Private Enum enumWallType
        SoldierPile_or_drilled_shaft_wall = 0
        Sheet_pile_wall = 1
        Secant_pile_wall = 2
        Tangent_pile_wall = 3
        Slurry_MSE_wall = 4
        SPTC_wall = 5
        Line_continuous_wall = 6
        ''' <summary>
        ''' Value 7 has no member here; it is WallTypes.PileRakers, and the EI dispatchers have no
        ''' branch for it.
        ''' </summary>
        Combination_sheet_pile_wall = 8
        Box_Sheet_Pile_wall = 9
        Timber_Sheet_Pile_wall = 10
        Vinyl_Sheet_Pile_wall = 11
        Corrugated_Sheet_Pile_wall = 12
        ''' <summary>
        ''' These three values are compared against Wall.WallTypeClassIndex, not Wall.WallType, so
        ''' they never collide with the 0 to 12 type codes.
        ''' </summary>
        Timber_Pile_wall = 78
        Timber_sheet_pile_class_wall = 172
        Combination_secant_sheet_pile_wall = 173
    End Enum

    ' The same wall types under the names the redesign and hoop checks use (PileRakers: the
    ' type 7 wall that gets no section check and no unbraced length).
    Private Enum WallTypes
        Soldier_Pile = enumWallType.SoldierPile_or_drilled_shaft_wall
        Sheet_Pile = enumWallType.Sheet_pile_wall
        Secant_Pile = enumWallType.Secant_pile_wall
        ''' <summary>
        ''' Secant and Secant_Pile are aliases with the same value 2.
        ''' </summary>
        Secant = enumWallType.Secant_pile_wall
        Tangent_Pile = enumWallType.Tangent_pile_wall
        Diaphragm_Wall = enumWallType.Slurry_MSE_wall
        ''' <summary>
        ''' A literal, because enumWallType has no member for 7.
        ''' </summary>
        PileRakers = 7
        Timber_Sheet_Pile = enumWallType.Timber_Sheet_Pile_wall
        Contiguous_Pile = enumWallType.SPTC_wall
    End Enum

    ' Beam.Type codes of the wall's steel section as the steel beam list loads them (0 the
    ' I shapes, 2 a channel); None marks a wall without a steel section.
    Private Enum enumSectionType
        ''' <summary>
        ''' -1 lets the secant routine skip the cracked-section calculation and use the plain steel
        ''' Ixx instead.
        ''' </summary>
        None = -1
        IPE = 0
        Channel = 2
    End Enum

    ''' <summary>
    ''' Base method that evaluates section EI 
    ''' </summary>
    Public Sub SetUpWallEI_BASE(ByRef solver As WallAnalysis.WallSolver, ByVal wpb As Integer, ByRef moments As Double(),
                                ByRef FU As Integer, ByRef NA As SummaryTableBuilder.DesignSection, ByRef MyWall As WallDesign.Wall, ByRef CohesionLess As Boolean, ByRef Iwall As Integer, ByRef ts As CountryLookup.ProjectModel)

        ' With CohesionLess set, nothing is written, so the solver keeps whatever stiffness it
        ' already holds for this stage.
        If CohesionLess = True Then Exit Sub

        'IECS
        Select Case MyWall.WallType
            Case Is = enumWallType.SoldierPile_or_drilled_shaft_wall
                SetUpSoldierPileEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall, ts)

            Case Is = enumWallType.Sheet_pile_wall
                SetUpSheetPileEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall)

            Case Is = enumWallType.Secant_pile_wall
                ' Secant and tangent walls share one routine and here cover nodes 0 to NodeCount;
                ' the wall type is re-read inside it to pick the steel-flange width.
                SetUpSecantPileEI(solver, wpb, moments, 0, solver.NodeCount, FU, NA.ProjectInfo, MyWall, ts.Concrete)

            Case Is = enumWallType.Tangent_pile_wall
                SetUpSecantPileEI(solver, wpb, moments, 0, solver.NodeCount, FU, NA.ProjectInfo, MyWall, ts.Concrete)

            Case Is = enumWallType.Slurry_MSE_wall
                SetUpSlurryWallEI(solver, wpb, moments, 0, solver.NodeCount, FU, NA.ProjectInfo, MyWall)

            Case Is = enumWallType.SPTC_wall
                SetUpSPTCwallEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall)

            Case Is = enumWallType.Line_continuous_wall
                SetUpCustomWallEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall)

            Case Is = enumWallType.Combination_sheet_pile_wall
                ' The unit-system value is passed in the unit-flag position, and no moments are
                ' needed because this section has a constant EI.
                SetUpCombinedSheetPileEI(solver, wpb, NA.ProjectInfo.UnitSystem, NA.ProjectInfo, MyWall)

            Case Is = enumWallType.Box_Sheet_Pile_wall
                SetUpBoxSheetPileEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall)

            Case Is = enumWallType.Timber_Sheet_Pile_wall
                SetUpTimberSheetPileEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall, ts)

            Case Is = enumWallType.Vinyl_Sheet_Pile_wall
                SetUpVinylSheetPileEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall)

            Case Is = enumWallType.Corrugated_Sheet_Pile_wall
                ' The stage index wpb goes in the fourth argument, which the routine uses as the
                ' stiffness column.
                SetUpCorrugatedSheetPileEI(solver, NA.ProjectInfo, MyWall, wpb)

        End Select
    End Sub

    ''' <summary>
    ''' Base method that evaluates section EI 
    ''' </summary>
    Public Sub SetUpWallEI(ByRef solver As WallAnalysis.WallSolver, ByVal wpb As Integer, ByRef moments As Double(),
                           ByRef FU As Integer, ByRef NA As SummaryTableBuilder.DesignSection, ByRef MyWall As WallDesign.Wall, ByRef CohesionLess As Boolean, ByRef Iwall As Integer, ByRef ts As CountryLookup.ProjectModel)
        'set-up EI due to pile walls
        Dim _HasShadowSheetPiles As Boolean = False
        ' Looks for an element in Anchors tied to this wall index; the first match is enough to
        ' switch to the layered set-up below.
        If NA.Anchors.Count = 0 Then
            _HasShadowSheetPiles = False
        Else
            For Each shp As BeamDrawing.WallElement In NA.Anchors
                If shp.WallIndex = Iwall Then
                    _HasShadowSheetPiles = True
                    Exit For
                End If
            Next
        End If


        ' Without attached elements, or with CohesionLess, the single-section path covers the
        ' whole wall and the zero-fill step below is skipped.
        If _HasShadowSheetPiles = False Or CohesionLess = True Then
            SetUpWallEI_BASE(solver, wpb, moments, FU, NA, MyWall, CohesionLess, Iwall, ts)
            Exit Sub
        End If

        'basic stiffness due to wall
        Dim YZ1 As Integer = -1
        Dim YZ2 As Integer = -1
        Dim WInod As Integer = solver.GetNd
        ' The main wall contributes only in stages whose fa flag is set; otherwise only the
        ' attached elements write, and untouched zero nodes are filled at the end.
        If NA.Walls(Iwall).Stages(wpb).fa Then
            ' Find_iAtEL maps an elevation to a node index. A negative top index is clamped to
            ' node 0, and a negative bottom index to the last node (GetNd), so a span that runs
            ' off the mesh still covers the available nodes.
            YZ1 = Find_iAtEL(solver.RES.EL, NA.Walls(Iwall).MyWall.Top)
            YZ2 = Find_iAtEL(solver.RES.EL, NA.Walls(Iwall).MyWall.Top - NA.Walls(Iwall).MyWall.L)
            YZ1 = Math.Max(YZ1, 0)
            If YZ2 < 0 Then YZ2 = WInod
            YZ2 = Math.Min(YZ2, WInod)
            ' Non-additive, so the main wall overwrites the span before the attached elements are
            ' added on top.
            SetUpWallEI_WithAddition(solver, wpb, moments, FU, NA, MyWall, CohesionLess, Iwall, ts, YZ1, YZ2, False)
        End If

        For Each SP As BeamDrawing.WallElement In NA.Anchors
            If SP.WallIndex = Iwall Then
                Dim _pb As Integer = wpb
                ' Clamping the stage to the element's IsActive bound lets later stages reuse the
                ' last stored state; with wpb = 5 and bound 3, stage 3 is read.
                _pb = Math.Min(_pb, SP.IsActive.GetUpperBound(0))
                If SP.IsActive(_pb) = True Then
                    ' The element's section comes from the project wall list, indexed by its
                    ' per-stage WallProperty, so one element can change section between stages.
                    Dim _SheetPile As WallDesign.Wall = ts.Walls(SP.WallProperty(_pb))
                    YZ1 = Find_iAtEL(solver.RES.EL, SP.Top)
                    YZ2 = Find_iAtEL(solver.RES.EL, SP.Bottom)
                    YZ1 = Math.Max(YZ1, 0)
                    If YZ2 < 0 Then YZ2 = WInod
                    YZ2 = Math.Min(YZ2, WInod)
                    ' Additive, so the element's EI is summed onto the main wall's value over the
                    ' overlap.
                    SetUpWallEI_WithAddition(solver, wpb, moments, FU, NA, _SheetPile, CohesionLess, Iwall, ts, YZ1, YZ2, True)
                End If
            End If
        Next

        ' Collects the smallest positive EI over all nodes; for example, nodes with 0, 50000 and
        ' 30000 give 30000.
        Dim _Econc As Double = Double.MaxValue
        Dim _HasConcreteInISection As Boolean = False
        For ik = 0 To solver.NodeCount
            If solver.FlexuralStiffness(ik, wpb) > 0 Then
                _Econc = Math.Min(_Econc, solver.FlexuralStiffness(ik, wpb))
                _HasConcreteInISection = True
            End If
        Next ik
        ' If no node is positive, the fallback 2000000 is used, so the solver never sees zero
        ' stiffness.
        If _HasConcreteInISection = False Then _Econc = 2000000.0#
        For ik = 0 To solver.NodeCount
            ' Only exact zeros are replaced, so nodes outside every span get the softest written
            ' section instead of zero.
            If solver.FlexuralStiffness(ik, wpb) = 0 Then solver.FlexuralStiffness(ik, wpb) = _Econc
        Next ik
    End Sub

    ''' <summary>
    ''' Base method that evaluates section EI when Additions are included 
    ''' </summary>
    Public Sub SetUpWallEI_WithAddition(ByRef solver As WallAnalysis.WallSolver, ByVal wpb As Integer, ByRef moments As Double(),
                           ByRef FU As Integer, ByRef NA As SummaryTableBuilder.DesignSection, ByRef MyWall As WallDesign.Wall, ByRef CohesionLess As Boolean, ByRef Iwall As Integer,
                           ByRef ts As CountryLookup.ProjectModel, ByVal ym1 As Integer, ByRef ym2 As Integer, ByVal IsAdditive As Boolean)

        ' Same dispatch as SetUpWallEI_BASE, but each routine receives the node span ym1 to ym2
        ' and the additive flag.
        If CohesionLess = True Then Exit Sub

        'IECS
        Select Case MyWall.WallType
            Case Is = enumWallType.SoldierPile_or_drilled_shaft_wall
                SetUpSoldierPileEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall, ts, ym1, ym2, IsAdditive)

            Case Is = enumWallType.Sheet_pile_wall
                SetUpSheetPileEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall, ym1, ym2, IsAdditive)

            Case Is = enumWallType.Secant_pile_wall
                SetUpSecantPileEI(solver, wpb, moments, ym1, ym2, FU, NA.ProjectInfo, MyWall, ts.Concrete, IsAdditive)

            Case Is = enumWallType.Tangent_pile_wall
                SetUpSecantPileEI(solver, wpb, moments, ym1, ym2, FU, NA.ProjectInfo, MyWall, ts.Concrete, IsAdditive)

            Case Is = enumWallType.Slurry_MSE_wall
                SetUpSlurryWallEI(solver, wpb, moments, ym1, ym2, FU, NA.ProjectInfo, MyWall, IsAdditive)

            Case Is = enumWallType.SPTC_wall
                SetUpSPTCwallEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall, ym1, ym2, IsAdditive)

            Case Is = enumWallType.Line_continuous_wall
                SetUpCustomWallEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall, ym1, ym2, IsAdditive)

            Case Is = enumWallType.Combination_sheet_pile_wall
                SetUpCombinedSheetPileEI(solver, wpb, NA.ProjectInfo.UnitSystem, NA.ProjectInfo, MyWall, ym1, ym2, IsAdditive)

            Case Is = enumWallType.Box_Sheet_Pile_wall
                SetUpBoxSheetPileEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall, ym1, ym2, IsAdditive)

            Case Is = enumWallType.Timber_Sheet_Pile_wall
                SetUpTimberSheetPileEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall, ts, ym1, ym2, IsAdditive)

            Case Is = enumWallType.Vinyl_Sheet_Pile_wall
                SetUpVinylSheetPileEI(solver, wpb, moments, FU, NA.ProjectInfo, MyWall, ym1, ym2, IsAdditive)

            Case Is = enumWallType.Corrugated_Sheet_Pile_wall
                SetUpCorrugatedSheetPileEI(solver, NA.ProjectInfo, MyWall, wpb, ym1, ym2, IsAdditive)

        End Select
    End Sub

    ''' <summary>
    ''' Method that evaluates section EI for Slurry, MSE or anchored continouw walls
    ''' </summary>
    ''' <param name="IsAdditive">if true, it adds the EI value to the existing EI</param>
    Public Sub SetUpSlurryWallEI(ByRef solver As WallAnalysis.WallSolver, ByVal wpb As Integer, ByVal moments As Double(),
                                 ByVal ym1 As Integer, ByVal ym2 As Integer,
                                 ByRef FU As Integer, ByRef NA As ProjectInfoHelper.ProjectInfo2, ByRef MyWall As WallDesign.Wall, Optional ByVal IsAdditive As Boolean = False)
        'set-up EI due to cont walls
        Dim _S As Double = 1
        ' Only a negative ym2 extends to GetNd here; 0 stays 0, whereas most sibling routines also
        ' treat 0 as "to the end".
        If ym2 < 0 Then ym2 = solver.GetNd

        Call UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(FU - 1), UnitConversions.MaterialTable(FU - 1))
        ' For unit flag 2 or more, EI is scaled by Width/Spacing; for example, width 1 and spacing
        ' 2.5 give 0.4.
        If FU >= 2 Then
            _S = NA.Width / NA.Spacing
        End If

        Dim _EI As Double = 0.0#
        Dim _Ihd As Double = MyWall.Diaphragm(0).MomentOfInertiaX
        ' The slurry EI is the concrete modulus times the first diaphragm's MomentOfInertiaX,
        ' constant over the span.
        _EI = MyWall.Econc * _Ihd * _S

        SetOrAddToEI(solver, _EI, wpb, ym1, ym2, IsAdditive)
    End Sub

    ''' <summary>
    ''' Method that evaluates section EI for soldier pile walls (soldier piles, secondaryPiles or SPTC walls)
    ''' </summary>
    Public Sub SetUpSoldierPileEI(ByRef solver As WallAnalysis.WallSolver, ByVal wpb As Integer, ByVal moments As Double(),
                                  ByRef FU As Integer, ByRef NA As ProjectInfoHelper.ProjectInfo2, ByRef MyWall As WallDesign.Wall, ByRef ts As CountryLookup.ProjectModel,
                                  Optional ByVal ym1 As Integer = 0, Optional ByVal ym2 As Integer = -1, Optional ByVal IsAdditive As Boolean = False)
        'set-up EI due to VERTICAL piles!!!!!
        Dim _ym2 As Integer = solver.GetNd
        ' A ym2 of 0 or less means the whole wall down to GetNd.
        If ym2 > 0 Then _ym2 = ym2

        Dim Ix As Double = 1
        ' Length factor that turns Width into the length unit of the timber inertia; it defaults
        ' to 12 and is replaced by NA.Scale when the unit flag is 2 or more.
        Dim _H_meters As Double = 12

        'unit transform for Ix and EI
        If FU >= 2 Then
            ' Despite its name, Ix holds the Width/Spacing scale factor here, not an inertia.
            Ix = NA.Width / NA.Spacing
            _H_meters = NA.Scale
        End If

        'EI
        Dim _EI As Double = 1

        ' Round timber pile: pi·d⁴/64 with d = Width·factor. For Width 1 and factor 12, d⁴ =
        ' 20736, /64 = 324, ×pi ≈ 1017.9, then times E and the scale.
        If MyWall.WallTypeClassIndex = enumWallType.Timber_Pile_wall Then
            'timber soldier or secondary pile
            _EI = Math.PI * ((MyWall.Width * _H_meters) ^ 4 / 64.0) * ts.StructuralMaterials(MyWall.TimberMatIndex).ElasticModulus * Ix
        ElseIf MyWall.WallTypeClassIndex = enumWallType.Timber_sheet_pile_class_wall Then
            'timber sheet pile
            _EI = (MyWall.Width * _H_meters) ^ 4 / 12.0 * ts.StructuralMaterials(MyWall.TimberMatIndex).ElasticModulus * Ix
        Else
            'steel soldier pile
            If MyWall.UseReinforcement = False Then
                _EI = MyWall.Beam.Ixx * MyWall.Esteel * Ix

                If MyWall.Beam.Type = enumSectionType.Channel And MyWall.UseDoubleChannel Then
                    _EI *= 2.0
                End If
                If MyWall.Beam.Type = enumSectionType.IPE And MyWall.UseDoubleChannel Then
                    _EI *= 2.0
                End If
            Else
                ' Reinforced piles use the concrete modulus times pi times the diaphragm's
                ' MomentOfInertiaX, with no steel term.
                _EI = MyWall.Econc * Math.PI * MyWall.Diaphragm(0).MomentOfInertiaX * Ix
            End If
        End If

        'Set-Up EI in WALL FEM Model
        SetOrAddToEI(solver, _EI, wpb, ym1, _ym2, IsAdditive)
    End Sub

    ''' <summary>
    ''' Method that evaluates section EI for SPTC wall
    ''' </summary>
    Public Sub SetUpSPTCwallEI(ByRef solver As WallAnalysis.WallSolver, ByVal wpb As Integer, ByVal moments As Double(),
                               ByRef FU As Integer, ByRef NA As ProjectInfoHelper.ProjectInfo2, ByRef MyWall As WallDesign.Wall, Optional ByVal ym1 As Integer = 0, Optional ByVal ym2 As Integer = -1, Optional ByVal IsAdditive As Boolean = False)
        'set-up EI due to cont walls
        Dim _S As Double = 1
        Dim _ym2 As Integer = solver.GetNd
        If ym2 > 0 Then _ym2 = ym2

        'unit conversator
        If FU >= 2 Then
            _S = NA.Width / NA.Spacing
        End If

        Dim i As Double
        Dim mwc As Integer = 1
        If MyWall.Beam.Type = enumSectionType.Channel And MyWall.UseDoubleChannel Then mwc = 2
        ' Composite EI: steel Ixx·Esteel plus ConcreteEffectI percent of the gross concrete
        ' rectangle b·h³/12 times Econc. With ConcreteEffectI = 50, half of the rectangle counts.
        i = _S * (mwc * MyWall.Beam.Ixx * MyWall.Esteel + MyWall.ConcreteEffectI / 100.0 * (MyWall.Diaphragm(0).FlangeWidth * MyWall.Diaphragm(0).Height ^ 3 / 12.0) * MyWall.Econc)

        'Set-Up EI in WALL FEM Model
        SetOrAddToEI(solver, i, wpb, ym1, _ym2, IsAdditive)

    End Sub

    ''' <summary>
    ''' Method that evaluates section EI for Custom user-defined walls
    ''' </summary>
    Public Sub SetUpCustomWallEI(ByRef solver As WallAnalysis.WallSolver, ByVal wpb As Integer, ByVal moments As Double(),
                                 ByRef FU As Integer, ByRef NA As ProjectInfoHelper.ProjectInfo2, ByRef MyWall As WallDesign.Wall, Optional ByVal ym1 As Integer = 0, Optional ByVal ym2 As Integer = -1, Optional ByVal IsAdditive As Boolean = False)
        'set-up EI due to cont walls
        Dim _S As Double = 1
        Dim _ym2 As Integer = solver.GetNd
        If ym2 > 0 Then _ym2 = ym2

        'unit conversator
        If FU >= 2 Then
            _S = NA.Width / NA.Spacing
        End If
        ' Only the first user beam is used.
        Dim i As Double = MyWall.UserBeams(0).MomentOfInertia * MyWall.UserBeams(0).ElasticModulus * _S
        SetOrAddToEI(solver, i, wpb, ym1, _ym2, IsAdditive)
    End Sub

    ''' <summary>
    ''' Method that evaluates section EI for conventional sheet pile walls
    ''' </summary>
    Public Sub SetUpSheetPileEI(ByRef solver As WallAnalysis.WallSolver, ByVal wpb As Integer, ByVal moments As Double(),
                                ByRef FU As Integer, ByRef NA As ProjectInfoHelper.ProjectInfo2, ByRef MyWall As WallDesign.Wall,
                                Optional ByVal _ym1 As Integer = 0, Optional ByVal _ym2 As Integer = -1, Optional ByVal _IsAdditive As Boolean = False)

        'set-up EI due to cont walls
        Dim S As Double = 1
        Dim _ym_2 As Integer = solver.GetNd
        If _ym2 > 0 Then _ym_2 = _ym2
        If FU >= 2 Then
            S = NA.Width / NA.Spacing
        End If

        Dim y As Double = 1.0#
        ' Sheet Ixx is multiplied by solver.Spacing, so the per-width section property becomes EI
        ' per analysed wall spacing.
        y = MyWall.Sheet.Ixx * MyWall.Esteel * solver.Spacing * S

        SetOrAddToEI(solver, y, wpb, _ym1, _ym_2, _IsAdditive)
    End Sub

    ''' <summary>
    ''' Method that evaluates section EI for conventional timber sheet pile walls
    ''' </summary>
    Public Sub SetUpTimberSheetPileEI(ByRef solver As WallAnalysis.WallSolver, ByVal wpb As Integer, ByVal moments As Double(),
                                      ByRef FU As Integer, ByRef NA As ProjectInfoHelper.ProjectInfo2, ByRef MyWall As WallDesign.Wall, ByRef ts As CountryLookup.ProjectModel,
                                      Optional ByVal _ym1 As Integer = 0, Optional ByVal _ym2 As Integer = -1, Optional ByVal _IsAdditive As Boolean = False)

        'set-up EI due to cont walls
        Dim S As Double = 1
        Dim _H_meters As Double = 12
        Dim _ym_2 As Integer = solver.GetNd
        If _ym2 > 0 Then _ym_2 = _ym2

        If FU >= 2 Then
            S = NA.Width / NA.Spacing
            _H_meters = NA.Scale
        End If

        ' A rectangle of width MyWall.S·factor and thickness Width·factor: width·t³/12, times the
        ' timber modulus and the scale.
        Dim y As Double = MyWall.S * _H_meters * (MyWall.Width * _H_meters) ^ 3 / 12 * ts.StructuralMaterials(MyWall.TimberMatIndex).ElasticModulus * S
        SetOrAddToEI(solver, y, wpb, _ym1, _ym_2, _IsAdditive)
    End Sub

    ''' <summary>
    ''' Method that evaluates section EI for box sheet pile walls
    ''' </summary>
    Public Sub SetUpBoxSheetPileEI(ByRef solver As WallAnalysis.WallSolver, ByVal wpb As Integer, ByVal moments As Double(),
                                   ByRef FU As Integer, ByRef NA As ProjectInfoHelper.ProjectInfo2, ByRef MyWall As WallDesign.Wall, Optional ByVal _ym1 As Integer = 0, Optional ByVal _ym2 As Integer = -1, Optional ByVal _IsAdditive As Boolean = False)

        'set-up EI due to box sheet pile walls
        Dim S As Double = 1
        Dim _ym_2 As Integer = solver.GetNd
        If _ym2 > 0 Then _ym_2 = _ym2
        If FU >= 2 Then
            S = NA.Width / NA.Spacing
        End If

        ' Only the primary section of the box sheet contributes, with the same spacing and scale
        ' factors as a plain sheet pile.
        Dim y As Double = MyWall.MyBoxSheet.Primary.Ixx * MyWall.Esteel * solver.Spacing * S
        SetOrAddToEI(solver, y, wpb, _ym1, _ym_2, _IsAdditive)
    End Sub

    ''' <summary>
    ''' Sets up Section EI For Secant Pile Walls
    ''' </summary>
    Public Sub SetUpSecantPileEI(ByRef solver As WallAnalysis.WallSolver, ByVal wpb As Integer, ByVal moments As Double(),
                                 ByVal ym1 As Integer, ByVal ym2 As Integer,
                                 ByRef FU As Integer, ByRef NA As ProjectInfoHelper.ProjectInfo2, ByRef MyWall As WallDesign.Wall, ByRef scd As MaterialRoutines.Material(), Optional ByVal IsAdditive As Boolean = False)
        'set-up EI due to cont walls
        Dim _i As Integer
        Dim S As Double = 1
        Dim _ym2 As Integer = ym2
        ' A ym2 of 0 or less means the whole wall; _ym2 also sizes the _base buffer, so nodes ym1
        ' to _ym2 are in range.
        If ym2 <= 0 Then _ym2 = solver.GetNd
        Dim _base As Double() = New Double(_ym2) {}
        ' In additive mode, the existing EI is saved before the loops below overwrite it, and it
        ' is added back after averaging. In set mode, _base stays all zeros.
        If IsAdditive Then
            For _i = ym1 To _ym2
                _base(_i) = solver.FlexuralStiffness(_i, wpb)
            Next _i
        End If
        If FU >= 2 Then
            S = NA.Width / NA.Spacing
        End If

        If MyWall.UseReinforcement = False Then

            'EI calc based on I crack

            If MyWall.Beam.Type <> enumSectionType.None Then

                Dim A As Double = 0.0#
                Dim Icr As Double = 0.0#

                ' For secant walls, A ends up as the smaller of the analysed spacing and bf + 2·D;
                ' the chord value computed first is replaced by these assignments.
                If MyWall.WallType = enumWallType.Secant_pile_wall Then
                    A = 0.0#
                    Dim x1 As Double = MyWall.Beam.D * NA.Span
                    Dim x2 As Double = 0
                    If x1 < MyWall.Width Then
                        x2 = Math.Acos(x1 / MyWall.Width)
                        A = Math.Sin(x2) * MyWall.Width * NA.Scale
                    Else
                        A = 0.0#
                    End If
                    A = solver.Spacing
                    x1 = MyWall.Beam.bf + 2 * MyWall.Beam.D
                    A = Math.Min(A, x1)
                Else
                    A = 0.0#
                    Dim x1 As Double = MyWall.Beam.D * NA.Span
                    Dim x2 As Double = 0
                    ' Tangent walls use the pile chord at the steel depth:
                    ' sin(acos(x1/Width))·Width·Scale, capped at bf. For x1/Width = 0.6 the chord
                    ' is 0.8·Width·Scale; for x1 ≥ Width, A is 0.
                    If x1 < MyWall.Width Then
                        x2 = Math.Acos(x1 / MyWall.Width)
                        A = Math.Sin(x2) * MyWall.Width * NA.Scale
                        A = Math.Min(MyWall.Beam.bf, A)
                    Else
                        A = 0.0#
                    End If
                End If

                Dim mwc As Integer = 1
                If MyWall.Beam.Type = enumSectionType.Channel And MyWall.UseDoubleChannel Then mwc *= 2
                If MyWall.Beam.Type = enumSectionType.IPE And MyWall.UseDoubleChannel Then mwc *= 2

                For _i = ym1 To _ym2
                    ' Ieff is evaluated per node from that node's moment, so moments must have at
                    ' least _ym2 + 1 entries. A goes in as the concrete width, ConcreteEffectI as
                    ' the concrete percentage, UseCover as the circular-section switch, and
                    ' Width·Scale as the diameter.
                    Icr = Ieff_SecantWall(A, MyWall.Beam.D, MyWall.Beam.tf, MyWall.Beam.bf, mwc * MyWall.Beam.Ixx, mwc * MyWall.Beam.A, MyWall.Beam.tw, MyWall.Beam.E, MyWall.Econc, MyWall.Fc, moments(_i), FU, MyWall.ConcreteEffectI, MyWall.UseCover, MyWall.Width * NA.Scale)
                    ' Ieff is a steel-equivalent transformed inertia, so it is multiplied by
                    ' Esteel, not Econc.
                    solver.FlexuralStiffness(_i, wpb) = MyWall.Esteel * Icr * S
                Next _i
            Else
                For _i = ym1 To _ym2
                    solver.FlexuralStiffness(_i, wpb) = MyWall.Esteel * MyWall.Beam.Ixx * S
                Next _i
            End If
        ElseIf MyWall.UseReinforcement = True Then
            'CONCRETE ONLY!
            If MyWall.UsePlainConcrete = False Then
                For _i = ym1 To _ym2
                    solver.FlexuralStiffness(_i, wpb) = MyWall.Econc * Math.PI * MyWall.Diaphragm(0).MomentOfInertiaX * S
                Next _i
            Else
                'Plain concrete isection assumes secondary pile member for secant/tangent walls
                For _i = ym1 To _ym2
                    solver.FlexuralStiffness(_i, wpb) = MyWall.Econc * Math.PI * MyWall.Diaphragm(0).MomentOfInertiaX * S
                Next _i
            End If
        End If

        'If Has secondary pile member (PLAIN) CONCRETE piles
        If MyWall.HasReinforcedSecondaryPile = True Then
            ' The secondary pile takes its modulus from the unreinforced concrete material when
            ' that index is 0 or more, else from the main concrete material.
            Dim _ind As Integer = MyWall.ConcMatIndex
            If MyWall.UnreinforcedConcMatIndex >= 0 Then _ind = MyWall.UnreinforcedConcMatIndex
            Dim Ec As Double = scd(_ind).ElasticModulus
            ' Secondary pile EI is 0.45·Ec·pi·h⁴/64·scale, multiplied by the number of empty piles
            ' when several are set, and added on top of the primary value.
            Dim _EIsec As Double = 0.45 * Ec * Math.PI * (MyWall.SecondaryPile.Height ^ 4 / 64.0) * S
            If MyWall.Secant_MultipleEmptyPiles = True Then
                _EIsec *= MyWall.Secant_NemptyPiles
            End If

            For _i = ym1 To _ym2
                solver.FlexuralStiffness(_i, wpb) += _EIsec
            Next _i

        End If

        'Moment of inertia must remain constant over the entire length of the pile!!!!
        Dim summ_EI As Double = 0.0#
        ' Node values that vary with moment are replaced by their mean, so the pile has one EI
        ' over its span. For example, 100, 200 and 300 become 200 each, plus the saved _base value
        ' in additive mode.
        For _i = ym1 To _ym2
            summ_EI += solver.FlexuralStiffness(_i, wpb)
        Next _i
        summ_EI /= (_ym2 - ym1 + 1)
        For _i = ym1 To _ym2
            solver.FlexuralStiffness(_i, wpb) = summ_EI + _base(_i)
        Next _i
    End Sub


    ''' <summary>
    ''' Method that evaluates section EI for combined sheet pile walls
    ''' </summary>
    Public Sub SetUpCombinedSheetPileEI(ByRef solver As WallAnalysis.WallSolver, ByVal wpb As Integer, ByRef FU As Integer, ByRef NA As ProjectInfoHelper.ProjectInfo2, ByRef MyWall As WallDesign.Wall, Optional ByVal ym1 As Integer = 0, Optional ByVal ym2 As Integer = -1, Optional ByVal IsAdditive As Boolean = False)
        'set-up EI due to cont walls
        Dim S As Double = 1
        Dim _ym2 As Integer = solver.GetNd
        If ym2 > 0 Then _ym2 = ym2

        If FU >= 2 Then
            S = NA.Width / NA.Spacing
        End If

        ' The combined sheet uses MyWall.S, not solver.Spacing, as the width multiplier.
        Dim y As Double = MyWall.CombinedSheet.Ixx * MyWall.Esteel * MyWall.S * S
        ' Class 173 also adds a circular concrete pile, pi·h⁴/64·Econc, reduced to ConcreteEffectI
        ' percent.
        If MyWall.WallTypeClassIndex = enumWallType.Combination_secant_sheet_pile_wall Then
            y += MyWall.Diaphragm(0).Height ^ 4 * Math.PI / 64.0 * MyWall.Econc * MyWall.ConcreteEffectI / 100.0 * S
        End If
        SetOrAddToEI(solver, y, wpb, ym1, _ym2, IsAdditive)
    End Sub

    ''' <summary>
    ''' Method that evaluates section EI for vinyl sheet pile walls
    ''' </summary>
    Public Sub SetUpVinylSheetPileEI(ByRef solver As WallAnalysis.WallSolver, ByVal wpb As Integer, ByVal moments As Double(),
                                     ByRef FU As Integer, ByRef NA As ProjectInfoHelper.ProjectInfo2, ByRef MyWall As WallDesign.Wall, Optional ByVal ym1 As Integer = 0, Optional ByVal ym2 As Integer = -1, Optional ByVal IsAdditive As Integer = 0)
        'set-up EI due to cont walls
        Dim S As Double = 1
        Dim _ym2 As Integer = solver.GetNd
        If ym2 > 0 Then _ym2 = ym2

        If FU >= 2 Then S = NA.Width / NA.Spacing

        ' Vinyl uses the sheet pile material's own modulus instead of Esteel.
        Dim y As Double = MyWall.Sheet.Ixx * MyWall.SheetPile.ElasticModulus * solver.Spacing * S
        SetOrAddToEI(solver, y, wpb, ym1, _ym2, IsAdditive)
    End Sub

    ''' <summary>
    ''' Method that evaluates section EI corrugated  sheet pile walls
    ''' </summary>
    Public Sub SetUpCorrugatedSheetPileEI(ByRef solver As WallAnalysis.WallSolver, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef MyWall As WallDesign.Wall, ByRef Iwall As Integer, Optional ByVal ym1 As Integer = 0, Optional ByVal ym2 As Integer = -1, Optional ByVal IsAdditive As Boolean = False)

        'set-up EI due to cont walls
        Dim S As Double = 1
        Dim _ym2 As Integer = solver.GetNd
        If ym2 > 0 Then _ym2 = ym2
        ' The project's unit system plays the role of the unit flag used by the other routines.
        If ProjectInfo.UnitSystem >= 2 Then
            S = ProjectInfo.Width / ProjectInfo.Spacing
        End If

        Dim y As Double = MyWall.CorrugatedSheet.MomentOfInertiaXX * MyWall.CorrugatedSheet.ElasticModulus * solver.Spacing * S
        ' The fourth parameter is used as the stiffness column, and the callers pass the stage
        ' index wpb in it.
        SetOrAddToEI(solver, y, Iwall, ym1, _ym2, IsAdditive)
    End Sub

    ''' <summary>
    ''' Method that sets value to the existing EI or  adds the assigned value
    ''' </summary>
    ''' <param name="solver">the ifem supported wall to work-with</param>
    ''' <param name="value">the value to add or set to the EI</param>
    ''' <param name="wallIndex">the wall index of interest</param>
    ''' <param name="startNode">the start yz node</param>
    ''' <param name="endNode">the end yz node</param>
    ''' <param name="isAdditive">true if adding to existing EI, false if assigning</param>
    Public Sub SetOrAddToEI(ByRef solver As WallAnalysis.WallSolver, ByRef value As Double, ByRef wallIndex As Integer, ByRef startNode As Integer, ByRef endNode As Integer, ByRef isAdditive As Boolean)
        'adds to the value of the EI
        If isAdditive = True Then
            ' The node range is inclusive at both ends, and a start index above the end index
            ' writes nothing.
            For i = startNode To endNode
                solver.FlexuralStiffness(i, wallIndex) += value
            Next i
            Exit Sub
        End If
        For i = startNode To endNode
            solver.FlexuralStiffness(i, wallIndex) = value
        Next i
    End Sub

    ''' <summary>
    ''' Returns a steel-equivalent effective inertia for a steel section embedded in concrete. For
    ''' unit flag 2 or more, inputs are converted by ratios of MaterialTable(FU-1) to
    ''' MaterialTable(0), and the result is converted back. Below the cracking moment the gross
    ''' transformed inertia is returned; above it, the result is interpolated toward the cracked
    ''' inertia. The steel Ixx is always the lower bound.
    ''' </summary>
    Public Function Ieff_SecantWall(ByVal bf As Double, ByVal D As Double, ByVal tf As Double,
                                   ByVal bw As Double, ByVal Ix As Double, ByVal A As Double, ByVal tw As Double, ByVal Esteel As Double, ByVal Econc As Double, ByVal Fc As Double, ByVal Moment As Double,
                                   ByRef FU As Integer, ByRef EigenR As Double, ByRef IsChannel As Boolean, ByVal S4_meters As Double) As Double
        'includes unit conversion
        Dim Iu As Double = 1.0#                     'unit conversator for lengths
        Dim Au As Double                            'unit conversator for moments of inertia
        Dim Eu As Double                            'unit conversator for areas
        Dim Ce As Double                            'unit conversator for moduli of elasticity
        Dim Du As Double                            'unit conversator for concrete strength
        Dim Mu As Double                            'unit conversator for bending moment
        ' EigenR is a percentage that scales only the concrete part of the uncracked inertia; 50
        ' halves it.
        Dim ConcE_u As Double = EigenR / 100.0#
        If FU >= 2 Then
            Iu = UnitConversions.MaterialTable(FU - 1).Dx / UnitConversions.MaterialTable(0).Dx
            Au = UnitConversions.MaterialTable(FU - 1).I / UnitConversions.MaterialTable(0).I
            Eu = UnitConversions.MaterialTable(FU - 1).CrossSectionArea / UnitConversions.MaterialTable(0).CrossSectionArea
            Ce = UnitConversions.MaterialTable(FU - 1).E / UnitConversions.MaterialTable(0).E
            Du = UnitConversions.MaterialTable(FU - 1).d / UnitConversions.MaterialTable(0).d
            Mu = UnitConversions.MaterialTable(FU - 1).M / UnitConversions.MaterialTable(0).M
            bf *= Iu
            D *= Iu
            tf *= Iu
            bw *= Iu
            Ix *= Au
            A *= Eu
            tw *= Iu
            Esteel *= Ce
            Econc *= Ce
            Fc *= Du
            Moment *= Mu
            S4_meters *= Iu
        End If 'end of conversions

        Dim n As Double = Esteel / Econc
        Dim I_cracked As Double = 0.0#

        ' The circular form, diameter S4_meters, counts steel as Ix·(n−1) because the steel
        ' displaces concrete. The rectangular form, bf by D, adds Ix·n. Both are in concrete units
        ' at this point.
        If IsChannel Then
            I_cracked = Math.PI * S4_meters ^ 4 / 64.0# + Ix * (n - 1.0#)
        Else
            I_cracked = SlabDesign.I_rect(bf, D) + Ix * n
        End If

        ' Cracking moment = transformed inertia · 7.5·sqrt(1000·Fc) / (1000·D/2), with D/2 as the
        ' extreme-fibre distance.
        Dim Mcr As Double = I_cracked * Math.Sqrt(Fc * 1000.0#) * 7.5 / (1000.0# * D / 2.0#)

        ' Dividing by n converts the concrete-unit inertia into steel units, matching the Esteel
        ' the caller multiplies by.
        I_cracked = I_cracked / n
        ' At or below the cracking moment, the gross inertia is rebuilt with the concrete part
        ' scaled by ConcE_u and returned after dividing by n.
        If Math.Abs(Moment) <= Mcr Then
            'Use IG 

            If IsChannel Then
                I_cracked = Math.PI * S4_meters ^ 4 / 64.0# * ConcE_u + Ix * (n - 1.0#)
            Else
                I_cracked = SlabDesign.I_rect(bf, D) * ConcE_u + Ix * n
            End If

            Mcr = I_cracked * Math.Sqrt(Fc * 1000.0#) * 7.5 / (1000.0# * D / 2.0#)

            I_cracked = I_cracked / n
            Ieff_SecantWall = I_cracked

        Else
            Try
                Dim Icr As Double = 0.0#
                ' Above the cracking moment, the cracked inertia is interpolated by the cube of
                ' Mcr/|M|. For Mcr/|M| = 0.5, the result is 0.125 of the gross value plus 0.875 of
                ' the cracked value.
                Icr = ICrack_SecantWall(bf, D, tf, bw, Ix, A, tw, Esteel, Econc)
                Ieff_SecantWall = ((Mcr / Math.Abs(Moment)) ^ 3.0#) * I_cracked + (1.0# - (Mcr / Math.Abs(Moment)) ^ 3.0#) * Icr
                ' The result never exceeds the unscaled gross steel-unit inertia.
                Ieff_SecantWall = Math.Min(Ieff_SecantWall, I_cracked)
            Catch Err As Exception
                ' Any failure gives 0, which the final Max lifts to the steel Ix.
                Ieff_SecantWall = 0.0#
            End Try
        End If

        If FU >= 2 Then
            ' Both values return to the caller's units, so the Max compares like with like.
            Ieff_SecantWall *= 1.0# / Au
            Ix *= 1.0# / Au

        End If

        'the steel section inertia is the lower limit of Ieff
        Return Math.Max(Ieff_SecantWall, Ix)
    End Function

    ''' <summary>
    ''' Finds the neutral-axis depth as the larger root of as0·X² + BB·X + CC = 0, with as0 = bf/n.
    ''' The cracked inertia is Ix + A·(D/2 − X)² + bf·X³/3. With no real root or a negative root,
    ''' the steel Ix alone is returned.
    ''' </summary>
    Public Function ICrack_SecantWall(ByVal bf As Double, ByVal D As Double, ByVal tf As Double, ByVal bw As Double, ByVal Ix As Double, ByVal A As Double, ByVal tw As Double, ByVal Esteel As Double, ByVal Econc As Double) As Double
        ICrack_SecantWall = 0
        Dim d1 As Double = bw - tw
        Dim tw1 As Double = D - tf

        Dim n As Double = Esteel / Econc
        Dim as0 As Double = bf / n

        Dim BB As Double = d1 * tf + 2 * bw * D - 2 * d1 * tw1
        Dim CC As Double = -d1 * (tf ^ 2) - bw * (D ^ 2) + d1 * (D ^ 2)

        Dim X1 As Double = 0.0#
        Dim X2 As Double = 0.0#
        If GeometryHelpers.Solve_Quadratic(X1, X2, as0, BB, CC) = True Then

            X1 = Math.Max(X1, X2)
            If X1 >= 0 Then
                Dim PartA As Double = Ix + A * (D / 2.0# - X1) ^ 2
                Dim PartB As Double = bf * (X1 ^ 3) / 3.0#
                ICrack_SecantWall = PartA + PartB
            Else
                ICrack_SecantWall = Ix
            End If
        Else
            ICrack_SecantWall = Ix
        End If


    End Function

    Public Sub Calc_AxialWallLoad(ByVal wpb As Integer, ByRef NA As SummaryTableBuilder.DesignSection, ByRef Iwall As Integer, ByRef AxialLoads As Double(), ByRef IncludeAxial As Boolean,
                                  ByRef MyWalls As WallDesign.Wall(), ByRef Steel As MaterialRoutines.Material(), ByRef Concrete As MaterialRoutines.Material(), ByRef Timber As MaterialRoutines.Material(), ByRef ts As CountryLookup.ProjectModel)
        ' ReDim gives Nd + 1 zeroed entries on every call, so loads never accumulate across
        ' stages.
        ReDim AxialLoads(NA.Walls(Iwall).MyWall.Nd)
        If IncludeAxial Then
            Calc_AxialWallLoadBase(wpb, NA, Iwall, AxialLoads, IncludeAxial, MyWalls, Steel, Concrete, Timber, ts)
            Try
                ' Base-wall moments are distributed through the first Anchors element. Any
                ' exception, including an empty Anchors list, is swallowed and the axial loads
                ' already stored are kept.
                NA.Anchors(0).DistributeBaseWallMomentsToElements(NA.Walls(Iwall).Settings, Iwall, NA.Anchors, MyWalls, wpb, NA.ProjectInfo, False, True, NA, ts)
            Catch ex As Exception
            End Try
        Else
            ' Without axial load, the stage's Pressure column, which carries the axial profile, is
            ' zeroed.
            For i = 0 To NA.Walls(Iwall).MyWall.Nd
                NA.Walls(Iwall).Settings.RES.Pressure(i, wpb) = 0.0#
            Next i
        End If
    End Sub

    Public Sub Calc_AxialWallLoadBase(ByVal wpb As Integer, ByRef NA As SummaryTableBuilder.DesignSection, ByRef Iwall As Integer, ByRef AxialLoads As Double(), ByRef IncludeAxial As Boolean,
                                      ByRef MyWalls As WallDesign.Wall(), ByRef Steel As MaterialRoutines.Material(), ByRef Concrete As MaterialRoutines.Material(), ByRef Timber As MaterialRoutines.Material(), ByRef ts As CountryLookup.ProjectModel)
        Try
            ' The axial array is sized from Pressure only when the caller passed none.
            If AxialLoads Is Nothing Then
                ReDim AxialLoads(NA.Walls(Iwall).Settings.RES.Pressure.GetUpperBound(0))
            End If
            ' Supports are summed first, then dead weight if the stage's ew flag is set. The total
            ' is copied into Pressure, and a failure anywhere skips the rest of this block.
            Calc_AxialWallLoadSupports(wpb, NA.Walls(Iwall).Settings, AxialLoads, NA.Supports2, Iwall, ts)
            If NA.Walls(Iwall).Stages(wpb).ew Then
                Calc_DeadWeightWallToAxial(wpb, NA, MyWalls, Iwall, AxialLoads, Steel, Concrete, Timber, ts)
            End If
            For i = 0 To NA.Walls(Iwall).MyWall.Nd
                NA.Walls(Iwall).Settings.RES.Pressure(i, wpb) = AxialLoads(i)
            Next i
        Catch ex As Exception
        End Try
        Try
            ' Surcharges and line loads run in separate Try blocks, so a failure in one does not
            ' prevent the other.
            SoilSpringSetup.PAXIAL_VerticalSurcharge(NA.Surcharges, wpb, NA.Walls(Iwall).Settings, Iwall)
        Catch ex As Exception
        End Try
        Try
            SoilSpringSetup.PAXIAL_VerticalLineLoads(NA.LineLoads, NA.Walls(Iwall).Settings, Iwall, wpb)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Calc_AxialWallLoadSupports(ByVal wpb As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef AxialLoads As Double(), ByRef Supports As List(Of SoilReinforcement.Support), ByRef Iwall As Integer, ByRef ts As CountryLookup.ProjectModel)
        ' An empty or missing support list leaves the axial loads unchanged.
        If Supports IsNot Nothing AndAlso Supports.Count <> 0 Then
            Dim LastSupport As Integer = Supports.Count - 1
            Dim rad As Double
            Dim Fv As Double
            For i = 0 To solver.NodeCount
                For j = 0 To LastSupport
                    ' A support acts on this wall if either of its ends belongs to it, and loads
                    ' every node at or below its elevation. The vertical force therefore
                    ' accumulates down the wall.
                    If Supports(j).IsActive(wpb) AndAlso (Iwall = Supports(j).WallIndex Or Iwall = Supports(j).WallIndexEnd) AndAlso solver.RES.EL(i) <= Supports(j).Elevation Then
                        Select Case Supports(j).Type
                            Case 0
                                ' Type 0 adds F·sin(angle), scaled by wall spacing over support
                                ' spacing. For F = 100 at 30°, Fv = 50; with spacings 2 and 4,
                                ' each node below gains 25.
                                rad = Supports(j).Angle * Math.PI / 180.0#
                                Fv = Supports(j).AxialForces(wpb) * Math.Sin(rad)
                                AxialLoads(i) = AxialLoads(i) + Fv * solver.Spacing / Supports(j).Spacing
                            Case 2
                                rad = Supports(j).Angle * Math.PI / 180.0#
                                Fv = Supports(j).AxialForces(wpb) * Math.Sin(rad)
                                ' Type 2 subtracts its vertical component instead, type 3 uses the
                                ' slab's vertical reaction, and types not listed add nothing.
                                AxialLoads(i) = AxialLoads(i) - Fv * solver.Spacing / Supports(j).Spacing
                            Case 3
                                Fv = SoilReinforcement.SlabSupportVerticalReaction(Supports(j), wpb, 1.0#, 1.0#, ts.DesignSections(0).ProjectInfo, ts.Slabs, ts.Concrete)
                                AxialLoads(i) = AxialLoads(i) + Fv * solver.Spacing / Supports(j).Spacing
                            Case 5
                                rad = Supports(j).Angle * Math.PI / 180.0#
                                Fv = Supports(j).AxialForces(wpb) * Math.Sin(rad)
                                AxialLoads(i) = AxialLoads(i) + Fv * solver.Spacing / Supports(j).Spacing
                        End Select
                    End If
                Next j
            Next i
        End If
    End Sub
End Module
