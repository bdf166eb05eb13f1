' Prices excavation support for cost reports by turning the wall quantities held in a CostResult
' into material and installation costs, and by pricing tieback anchors from their lengths, grout
' areas and strand areas. For each stage, Cost_AddAllWallElements walks the section's elements.
' StageCost_WallElement computes an element's quantities and then calls
' CalculateIndividualWallCosts, and AddStageCostsForWallToOverAllCosts adds that stage result into
' the running total. Calculate_TiebackCost uses Calculate_TiebackRock_L to split each anchor into
' rock and non-rock lengths. Constants from BinaryResources supply the thresholds, exponents and
' unit factors.
Imports System.Math

Partial Module CostReports

    ''' <summary>
    ''' Reads the quantity fields of C_walls (Factor11 to Factor21) and writes material costs
    ''' (Factor23 to Factor28), installation costs (Factor29 to Factor37) and the totals Factor8,
    ''' Factor9 and Factor7. When bDS is set, the obstruction multiplier, the rock multiplier and
    ''' the wall-type size factor are all left out.
    ''' </summary>
    Public Sub CalculateIndividualWallCosts(ByVal AreaConffordam As Double, ByVal AreaWork As Double, ByRef Wall As WallDesign.Wall, ByRef Inputs As CostInputs, ByRef C_walls As CostResult, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef UCF As WallStressCalculator.WallData, ByRef bDS As Boolean, ByRef depth As Double)
        Dim F As Double
        ' m and Fs are the exponent and multiplier shared by every wall size factor below.
        Dim m As Double = Inputs.C_WALL.FactorM
        Dim Fs As Double = Inputs.C_WALL.FactorF
        Dim D As Double
        Dim Size_Factor As Double
        ' UnitRatio divides material table entry 0 by the entry for the current unit system, so
        ' UnitSystem must be at least 1 or the index goes negative.
        Dim UnitRatio As Double = UnitConversions.MaterialTable(0).E / UnitConversions.MaterialTable(units.UnitSystem - 1).E
        Dim FinalCoast As Double

        ' Picks the strut rate: StrutRateA for steel at or below the resource threshold and
        ' StrutRateB above it. Outside unit system 1 the threshold is first multiplied by
        ' UnitRatio.
        If units.UnitSystem = 1 Then
            If Wall.FySteel <= BinaryResources.GetDouble(651) Then
                F = Inputs.C_STR.StrutRateA
            Else
                F = Inputs.C_STR.StrutRateB
            End If
        Else
            If Wall.FySteel <= BinaryResources.GetDouble(651) * UnitRatio Then
                F = Inputs.C_STR.StrutRateA
            Else
                F = Inputs.C_STR.StrutRateB
            End If
        End If

        ''Steel_Cost
        C_walls.Factor25 = C_walls.Factor18 * F
        ' Each material cost is a quantity times a unit rate. Factor25, Factor27, Factor23 and
        ' Factor28 are then scaled by AreaWork, while Factor24 and Factor26 are not.
        C_walls.Factor25 *= AreaWork

        ' SHP_MAT is indexed by SHP_Type, so it needs an entry for every type value in use.
        C_walls.Factor27 = C_walls.Factor21 * Inputs.C_WALL.SHP_MAT(Inputs.C_WALL.SHP_Type)
        C_walls.Factor27 *= AreaWork

        C_walls.Factor23 = C_walls.Factor11 * Inputs.C_SLB.C_MAT
        C_walls.Factor23 *= AreaWork

        'Tremie_Concrete
        C_walls.Factor24 = C_walls.Factor13 * Inputs.C_WALL.SW_Tremie_MAT

        'Rock
        C_walls.Factor26 = C_walls.Factor16 * Inputs.C_SLB.R_MAT

        'Lagging
        C_walls.Factor28 = C_walls.Factor12 * Inputs.C_WALL.SP_Lagging_M
        C_walls.Factor28 *= AreaWork

        '''''INS -  Installation Cost
        FinalCoast = 1.0
        ' FinalCoast starts at 1 and takes M_Obstruct only on the non-bDS path with Use_M_Obstruct
        ' set. It later multiplies the Factor32, Factor36, Factor34 and Factor35 installation
        ' costs.
        If bDS Then
            C_walls.Factor32 = C_walls.Factor18 * Inputs.C_STR.INST
            C_walls.Factor29 = C_walls.Factor11 * Inputs.C_SLB.C_INST
        Else
            If Inputs.C_WALL.Use_M_Obstruct Then
                FinalCoast = Inputs.C_WALL.M_Obstruct
            End If
            ' Installation rate by wall type: type 0 indexes SP_INST by SP_Type, or uses entry 1
            ' with reinforcement. The two resource-coded types use SCP_INST entries 1 and 0, and
            ' any other type gets zero. UseReinforcement picks quantity Factor17 in place of
            ' Factor19.
            If Wall.WallType = 0 Then
                If Not Wall.UseReinforcement Then
                    F = C_walls.Factor19 * Inputs.C_WALL.SP_INST(Inputs.C_WALL.SP_Type)
                Else
                    F = C_walls.Factor17 * Inputs.C_WALL.SP_INST(1)
                End If
            ElseIf Wall.WallType = BinaryResources.GetInt(3) Then
                If Not Wall.UseReinforcement Then
                    F = C_walls.Factor19 * Inputs.C_WALL.SCP_INST(1)
                Else
                    F = C_walls.Factor17 * Inputs.C_WALL.SCP_INST(1)
                End If
            ElseIf Wall.WallType = BinaryResources.GetInt(2) Then
                If Not Wall.UseReinforcement Then
                    F = C_walls.Factor19 * Inputs.C_WALL.SCP_INST(0)
                Else
                    F = C_walls.Factor17 * Inputs.C_WALL.SCP_INST(0)
                End If
            Else
                F = 0.0
            End If
        End If
        C_walls.Factor32 = F

        ''''''''''''''''''''''''''''''''''''[Checking if the use size factor is on or not]
        If Inputs.C_WALL.Use_SizeFactors And bDS = False Then
            ' Size factor is Fs times (D / standard size) raised to m, with D and the standard
            ' chosen by wall type. Example: Fs = 1, m = 0.5, D = 2 and a standard of 8 give 0.5,
            ' which becomes 1 when DoNotAllowLessThan1 is set. Wall types with no Case keep
            ' Size_Factor's earlier value, zero on first use.
            Select Case Wall.WallType
                Case 0
                    D = Wall.Beam.D
                    Size_Factor = Fs * (D / Inputs.C_WALL.SP_ST_D) ^ m
                Case 1
                    D = depth
                    Size_Factor = Fs * (D / Inputs.C_WALL.SHP_ST_D) ^ m
                Case 2
                    ' For types 2 and 3, D is Wall.Width converted by a resource constant chosen
                    ' by unit system. Any other unit system leaves D at its earlier value.
                    If units.UnitSystem = 1 Then
                        D = Wall.Width / BinaryResources.GetDouble(95)
                    End If
                    If units.UnitSystem = BinaryResources.GetInt(3) Then
                        D = Wall.Width * BinaryResources.GetDouble(88)
                    End If
                    Size_Factor = Fs * (D / Inputs.C_WALL.SCP_ST_D) ^ m
                Case 3
                    If units.UnitSystem = 1 Then
                        D = Wall.Width / BinaryResources.GetDouble(95)
                    End If
                    If units.UnitSystem = BinaryResources.GetInt(3) Then
                        D = Wall.Width * BinaryResources.GetDouble(88)
                    End If
                    Size_Factor = Fs * (D / Inputs.C_WALL.SCP_ST_D) ^ m
                Case 4
                    D = depth
                    Size_Factor = Fs * (D / Inputs.C_WALL.SW_ST_D) ^ m
                Case 5
                    D = depth
                    Size_Factor = Fs * (D / Inputs.C_WALL.SW_ST_D) ^ m
                Case 7
                    D = depth
                    Size_Factor = Fs * (D / Inputs.C_WALL.SW_ST_D) ^ m
            End Select
            ' The clamp only lifts factors below 1; larger factors pass through unchanged.
            If Inputs.C_WALL.DoNotAllowLessThan1 Then
                Size_Factor = Max(1.0, Size_Factor)
            End If
            C_walls.Factor32 *= Size_Factor
        End If
        ''''''''''''''''''''''''''''''''''''[Checking if the use size factor is on or not - finsihed]

        C_walls.Factor32 *= AreaConffordam * FinalCoast

        ' Only wall type 0 outside bDS, with a positive Factor11 quantity, gets its tremie
        ' installation cost here. In every other case Factor29 keeps the value it already had.
        If Wall.WallType = 0 And bDS = False Then
            If C_walls.Factor11 > 0.0 Then
                C_walls.Factor29 = C_walls.Factor11 * AreaConffordam * Inputs.C_WALL.SW_Tremie_INST
            End If
        End If

        ' Factor36 prices by SHP_INST at SHP_Type and gets its own depth-based size factor, which
        ' applies whether or not bDS is set.
        C_walls.Factor36 = C_walls.Factor21 * Inputs.C_WALL.SHP_INST(Inputs.C_WALL.SHP_Type)

        ''''''''''''''''''''''''''''''''''''[Checking if the use size factor is on or not]
        If Inputs.C_WALL.Use_SizeFactors Then
            D = depth
            Size_Factor = Fs * (D / Inputs.C_WALL.SHP_ST_D) ^ m
            If Inputs.C_WALL.DoNotAllowLessThan1 Then
                Size_Factor = Max(1.0, Size_Factor)
            End If
            C_walls.Factor36 *= Size_Factor
        End If
        ''''''''''''''''''''''''''''''''''''[Checking if the use size factor is on or not - finsihed]

        C_walls.Factor36 *= AreaConffordam * FinalCoast

        ''Rock
        If bDS = False Then
            ' The SW_M_R multiplier and the SW_ST_D size factor for rock installation apply only
            ' outside bDS.
            C_walls.Factor33 = C_walls.Factor16 * Inputs.C_SLB.R_INST * Inputs.C_WALL.SW_M_R
        Else
            C_walls.Factor33 = C_walls.Factor16 * Inputs.C_SLB.R_INST
        End If

        ''''''''''''''''''''''''''''''''''''[Checking if the use size factor is on or not]
        If Inputs.C_WALL.Use_SizeFactors And bDS = False Then
            D = depth
            Size_Factor = Fs * (D / Inputs.C_WALL.SW_ST_D) ^ m
            If Inputs.C_WALL.DoNotAllowLessThan1 Then
                Size_Factor = Max(1.0, Size_Factor)
            End If
            C_walls.Factor33 *= Size_Factor
        End If
        ''''''''''''''''''''''''''''''''''''[Checking if the use size factor is on or not - finsihed]
        C_walls.Factor33 *= AreaConffordam

        'Trench in rock and soil
        C_walls.Factor34 = C_walls.Factor15 * Inputs.C_WALL.SW_Trench_ROCK
        C_walls.Factor35 = C_walls.Factor14 * Inputs.C_WALL.SW_Trench_SOIL

        ' Rock and soil trench costs share one depth-based size factor, applied regardless of bDS.
        ' Both then take the area and the obstruction multiplier.
        If Inputs.C_WALL.Use_SizeFactors Then
            D = depth
            Size_Factor = Fs * (D / Inputs.C_WALL.SW_ST_D) ^ m
            If Inputs.C_WALL.DoNotAllowLessThan1 Then
                Size_Factor = Max(1.0, Size_Factor)
            End If
            C_walls.Factor34 *= Size_Factor
            C_walls.Factor35 *= Size_Factor
        End If

        ' Tremie installation Factor30 is scaled by area only, with no size factor and no
        ' obstruction multiplier.
        C_walls.Factor30 = C_walls.Factor13 * Inputs.C_WALL.SW_Tremie_INST * AreaConffordam

        C_walls.Factor34 *= AreaConffordam * FinalCoast
        C_walls.Factor35 *= AreaConffordam * FinalCoast

        ' Factor31 is the trench subtotal. The installation total adds Factor31 and not Factor34
        ' and Factor35, so each trench cost is counted once.
        C_walls.Factor31 = C_walls.Factor34 + C_walls.Factor35
        C_walls.Factor37 = C_walls.Factor12 * Inputs.C_WALL.SP_Lagging_I
        C_walls.Factor37 *= AreaConffordam

        ' Factor8 sums the six material costs, Factor9 the seven installation costs, and Factor7
        ' adds the two.
        F = C_walls.Factor25 + C_walls.Factor23 + C_walls.Factor26 + C_walls.Factor27 + C_walls.Factor24 + C_walls.Factor28
        C_walls.Factor8 = F
        F = C_walls.Factor32 + C_walls.Factor33 + C_walls.Factor36 + C_walls.Factor31 + C_walls.Factor37 + C_walls.Factor30 + C_walls.Factor29
        C_walls.Factor9 = F
        C_walls.Factor7 = C_walls.Factor8 + C_walls.Factor9

    End Sub

    ''' <summary>
    ''' Prices one wall element for one stage and adds the result to C_walls. Nothing happens unless
    ''' the element is active in iStage and its WallIndex equals iWall.
    ''' </summary>
    Public Sub StageCost_WallElement(ByVal AreaConffordam As Double, ByVal AreaWork As Double, ByRef wallItem As BeamDrawing.WallElement, ByRef Inputs As CostInputs, ByRef C_walls As CostResult, ByRef Walls As List(Of StageListHelpers.StageSettings),
                                     ByRef iStage As Integer, ByRef Excavation As BoringHelpers.Boring, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef iWall As Integer, ByRef uis As SummaryTableBuilder.DesignSection, ByRef bPrimary As Boolean, ByRef depth As Double, ByRef Project As CountryLookup.ProjectModel)

        Dim stageCosts As CostResult

        If wallItem.IsActive(iStage) = True Then
            If wallItem.WallIndex = iWall Then
                ' b marks a secondary element and is passed on as the bDS flag, so secondary
                ' elements take the reduced pricing path.
                Dim b As Boolean = wallItem.IsSecondaryElement(uis, Project.Walls)

                ' The element height wallItem.Top - wallItem.Bottom serves as depth, and the wall property
                ' is chosen per stage.
                Calculate_Wall_Quantities(Project.Walls(wallItem.WallProperty(iStage)), stageCosts, Inputs, Excavation, Inputs.Use_Length, units, 0.0, Project.WallDataItems(0), wallItem.Top - wallItem.Bottom, b, bPrimary, depth, uis.Walls(iWall).MyWall, Project)

                ' Runs after the quantity call because costing reads the quantity fields of
                ' stageCosts. The wall design is the one named by the element's property for this
                ' stage, and the element height Top - Bottom is passed as depth.
                CalculateIndividualWallCosts(AreaConffordam, AreaWork, Project.Walls(wallItem.WallProperty(iStage)), Inputs, stageCosts, units, Project.WallDataItems(0), b, wallItem.Top - wallItem.Bottom)
                ' stageCosts is local to this call, and its fields are added into the running
                ' total C_walls.
                AddStageCostsForWallToOverAllCosts(C_walls, stageCosts)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Adds the listed quantity, material, installation and total fields of costsForName into
    ''' OverAllCosts. Values already in OverAllCosts are kept, so repeated calls accumulate across
    ''' elements and stages.
    ''' </summary>
    Public Sub AddStageCostsForWallToOverAllCosts(ByRef OverAllCosts As CostResult, ByRef costsForName As CostResult)

        OverAllCosts.Factor12 += costsForName.Factor12
        OverAllCosts.Factor19 += costsForName.Factor19
        OverAllCosts.Factor17 += costsForName.Factor17
        OverAllCosts.Factor18 += costsForName.Factor18
        OverAllCosts.Factor11 += costsForName.Factor11
        OverAllCosts.Factor13 += costsForName.Factor13
        OverAllCosts.Factor15 += costsForName.Factor15
        OverAllCosts.Factor14 += costsForName.Factor14
        OverAllCosts.Factor16 += costsForName.Factor16

        OverAllCosts.Factor25 += costsForName.Factor25
        OverAllCosts.Factor27 += costsForName.Factor27
        OverAllCosts.Factor23 += costsForName.Factor23
        OverAllCosts.Factor24 += costsForName.Factor24
        OverAllCosts.Factor26 += costsForName.Factor26
        OverAllCosts.Factor28 += costsForName.Factor28

        OverAllCosts.Factor32 += costsForName.Factor32
        OverAllCosts.Factor36 += costsForName.Factor36
        OverAllCosts.Factor33 += costsForName.Factor33
        OverAllCosts.Factor34 += costsForName.Factor34
        OverAllCosts.Factor35 += costsForName.Factor35
        OverAllCosts.Factor30 += costsForName.Factor30
        OverAllCosts.Factor31 += costsForName.Factor31
        OverAllCosts.Factor37 += costsForName.Factor37

        OverAllCosts.Factor8 += costsForName.Factor8
        OverAllCosts.Factor9 += costsForName.Factor9
        OverAllCosts.Factor7 += costsForName.Factor7

    End Sub

    ''' <summary>
    ''' Walks StageWall.Anchors and prices each element active in iStage. Each element's own
    ''' WallIndex is passed as iWall, so the wall match inside StageCost_WallElement holds. An empty
    ''' list leaves C_walls unchanged.
    ''' </summary>
    Public Sub Cost_AddAllWallElements(ByRef StageWall As SummaryTableBuilder.DesignSection, ByRef iStage As Integer, ByRef _
                                       Inputs As CostInputs, ByRef C_walls As CostResult, ByVal AreaConffordam As Double,
                                       ByVal Areawork As Double, ByRef Excavation As BoringHelpers.Boring, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef bPrimary As Boolean, ByRef uil_HasAtleastOneWallBeenAdded As Boolean, ByRef Project As CountryLookup.ProjectModel)
        Dim i As Integer
        If StageWall.Anchors.Count <> 0 Then

            For i = 0 To StageWall.Anchors.Count - 1
                If StageWall.Anchors(i).IsActive(iStage) Then
                    StageCost_WallElement(AreaConffordam, Areawork, StageWall.Anchors(i), Inputs, C_walls, StageWall.Walls(0).Stages, iStage, Excavation, units, StageWall.Anchors(i).WallIndex, StageWall, bPrimary, uil_HasAtleastOneWallBeenAdded, Project)
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Height from the active wall top down to the excavation level, never negative. A top of 10
    ''' and a level of 4 give 6; a level of 12, above the top, gives 0.
    ''' </summary>
    Public Function COST_CalculateLaggingHeight(ByRef index As Integer, ByRef EXC_current As WallAnalysis.WallSolver, ByRef MyWall As StageListHelpers.StageSettings) As Double
        Dim dExc_Lvl As Double = MyWall.GetExcavationLevel()
        Return MyWall.WallTopActive - Min(MyWall.WallTopActive, dExc_Lvl)
    End Function

    ''' <summary>
    ''' Prices a wall's tieback supports over stages 0 to Max_STAGE, writing quantities (Factor47 to
    ''' Factor51) and costs (Factor38 to Factor46) into WALL_TB_COST. C_inci_TM scales Factor45,
    ''' Factor42 and Factor41, and C_Exc_TM scales Factor44, Factor46 and Factor43. An empty MyTb
    ''' leaves WALL_TB_COST untouched. An exception resets the totals and most quantities to zero.
    ''' </summary>
    Public Sub Calculate_TiebackCost(ByRef C_inci_TM As Double, ByRef C_Exc_TM As Double, ByRef Max_STAGE As Integer, ByRef WALL_TB_COST As CostResult, ByRef StageData As StageListHelpers.StageSettings, ByRef MyTb As List(Of SoilReinforcement.Support), ByRef Excavation As BoringHelpers.Boring, ByRef Inputs As CostInputs, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef Project As CountryLookup.ProjectModel)
        Dim IT, ST, NI, J As Integer
        Dim N As Integer
        Dim GRID() As Integer
        Dim UNITS_FS, UNITS_LTB, UNITS_PR As Double
        Dim LTB(), LFREE_P(), L_P() As Double
        Dim PR, PA, PF, Ctremie_p As Double
        Dim AFREE(), AFIX() As Double
        Dim VGR, WTB As Double
        Dim MATCOST() As Double
        Dim TB_COST_TM_STRAND As Double
        Dim UNIT_RATIO As Double

        If MyTb.Count <> 0 Then
            ' Default unit factors are replaced for unit system 1. UNITS_LTB reads the same
            ' resource constant either way.
            UNITS_FS = BinaryResources.GetDouble(387)
            UNITS_LTB = BinaryResources.GetDouble(86)
            UNITS_PR = 1.0
            'unit System Conversion
            If units.UnitSystem = 1 Then
                UNITS_FS = BinaryResources.GetDouble(388)
                UNITS_LTB = BinaryResources.GetDouble(86)
                UNITS_PR = BinaryResources.GetDouble(645)
            End If

            Try
                NI = MyTb.Count - 1
                ' J is the upper bound of the first support's IsActive array. Each support's
                ' IsActive must reach index Max_STAGE, or the loop throws into the Catch.
                J = MyTb(0).IsActive.GetUpperBound(0)

                ReDim GRID(NI)
                ' GRID counts installations of each Type 0 support: one if it is active at stage
                ' 0, plus one for each stage where it turns active after being inactive. Example:
                ' True, False, True, True with Max_STAGE = 3 gives 2. Other types get 0, and every
                ' later loop skips them.
                For IT = 0 To NI
                    If MyTb(IT).Type = 0 Then
                        If J > 0 And Max_STAGE > 0 Then
                            If MyTb(IT).IsActive(0) Then
                                GRID(IT) = 1
                            End If
                            For ST = 1 To Max_STAGE
                                If MyTb(IT).IsActive(ST) And MyTb(IT).IsActive(ST - 1) = False Then
                                    GRID(IT) += 1
                                End If
                            Next
                        Else
                            If MyTb(IT).IsActive(0) Then
                                GRID(IT) = 1
                            End If
                        End If
                    Else
                        GRID(IT) = 0
                    End If
                Next

                ReDim LTB(NI)
                ReDim LFREE_P(NI)
                ReDim L_P(NI)
                For IT = 0 To NI
                    If GRID(IT) > 0 Then

                        ' LTB is the length in rock and LFREE_P the rest of Lfree + Lfix. Supports
                        ' with WallIndexEnd above zero end with LFREE_P equal to Lfree and L_P
                        ' equal to zero.
                        LTB(IT) = Calculate_TiebackRock_L(Excavation, MyTb(IT), units, Project)

                        L_P(IT) = MyTb(IT).Lfree + MyTb(IT).Lfix  'calculates Free Length + Fix Length
                        LFREE_P(IT) = L_P(IT) - LTB(IT)
                        If MyTb(IT).WallIndexEnd > 0 Then
                            L_P(IT) = MyTb(IT).Lfree
                            LFREE_P(IT) = MyTb(IT).Lfree
                            L_P(IT) = 0.0
                        End If
                    End If
                Next

                ReDim AFREE(NI)
                ReDim AFIX(NI)
                ReDim MATCOST(NI)
                For IT = 0 To NI
                    If GRID(IT) > 0 Then

                        ' AFREE is the free area scaled by Span to a resource power, by the full
                        ' length and by both unit factors. AFIX is the fixed-minus-free area over
                        ' Lfix, enlarged by grout_Over divided by a resource constant.
                        AFREE(IT) = Project.Slots(MyTb(IT).Index).Afree * units.Span ^ BinaryResources.GetDouble(11) * (MyTb(IT).Lfix + MyTb(IT).Lfree) * UNITS_FS * UNITS_LTB

                        N = MyTb(IT).Index

                        AFIX(IT) = units.Span ^ BinaryResources.GetDouble(11) * (Project.Slots(N).Afix - Project.Slots(N).Afree) * MyTb(IT).Lfix * (1.0 + Inputs.C_TB.grout_Over / BinaryResources.GetDouble(88))

                        ' Ctremie_p is an extra area built from Dfix less Afree and is added over
                        ' the free length. For supports with WallIndexEnd above zero, both it and
                        ' the fixed part are zero.
                        Ctremie_p = units.Span ^ BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(10) * Project.Slots(N).Dfix ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15) - Project.Slots(N).Afree)

                        If MyTb(IT).WallIndexEnd > 0 Then
                            AFIX(IT) = 0.0
                            Ctremie_p = 0.0
                        End If
                        AFIX(IT) += Ctremie_p * MyTb(IT).Lfree

                    End If
                Next

                For IT = 0 To NI
                    If GRID(IT) > 0 Then
                        ' VGR is 1 / Spacing, or Exc_Lsup / Spacing with Use_Length. With Spacing
                        ' 2, Exc_Lsup 10 and GRID 2, every quantity is multiplied by 10. MATCOST
                        ' keeps VGR without GRID, so Factor47 is not multiplied by the
                        ' installation count.
                        If Inputs.Use_Length Then
                            VGR = Inputs.Exc_Lsup / MyTb(IT).Spacing
                        Else
                            VGR = 1.0 / MyTb(IT).Spacing
                        End If
                        AFIX(IT) *= VGR * GRID(IT)
                        AFREE(IT) *= VGR * GRID(IT)
                        LTB(IT) *= VGR * GRID(IT)
                        LFREE_P(IT) *= VGR * GRID(IT)
                        L_P(IT) *= VGR * GRID(IT)
                        MATCOST(IT) = VGR
                    End If
                Next

                ' VGR, PR, PA and PF are reused here as running sums and later as rates, so their
                ' meaning changes from loop to loop.
                VGR = 0.0
                PR = 0.0
                PA = 0.0
                PF = 0.0
                WTB = 0.0
                For IT = 0 To NI
                    If GRID(IT) > 0 Then
                        VGR += LFREE_P(IT)
                        PR += LTB(IT)
                        PA += AFREE(IT)
                        PF += AFIX(IT)
                        WTB += MATCOST(IT)
                    End If
                Next

                WALL_TB_COST.Factor49 = VGR
                WALL_TB_COST.Factor50 = PR
                WALL_TB_COST.Factor48 = PA
                WALL_TB_COST.Factor51 = PF
                WALL_TB_COST.Factor47 = WTB
                WALL_TB_COST.Factor39 = 0.0
                WALL_TB_COST.Factor42 = 0.0
                WALL_TB_COST.Factor41 = 0.0
                WALL_TB_COST.Factor43 = 0.0

                For IT = 0 To NI
                    If GRID(IT) > 0 Then
                        ' Per-support size factor is FactorF times (Dfix / ST_D) raised to
                        ' FactorM, or 1 when disabled, and it is not clamped. The rock length is
                        ' priced at RC by R_Type and the remaining length at SC by S_Type.
                        If Inputs.C_TB.UseSizeFactors Then
                            VGR = Inputs.C_TB.FactorF * (Project.Slots(MyTb(IT).Index).Dfix / Inputs.C_TB.ST_D) ^ Inputs.C_TB.FactorM
                        Else
                            VGR = 1.0
                        End If
                        PR = Inputs.C_TB.SC(Inputs.C_TB.S_Type)
                        PA = Inputs.C_TB.RC(Inputs.C_TB.R_Type)
                        WALL_TB_COST.Factor42 += VGR * PA * LTB(IT)
                        WALL_TB_COST.Factor41 += VGR * PR * LFREE_P(IT)
                    End If
                Next

                For IT = 0 To NI
                    If GRID(IT) > 0 Then
                        ' Strand class N comes from comparing the slot yield strength with three
                        ' resource thresholds, each multiplied by UNIT_RATIO outside unit system
                        ' 1. The chosen Strand_MAT rate prices AFREE, and the products accumulate
                        ' from zero.
                        VGR = Project.Slots(MyTb(IT).Index).YieldStrength
                        UNIT_RATIO = 1.0
                        If units.UnitSystem <> 1 Then
                            UNIT_RATIO = UnitConversions.MaterialTable(0).E / UnitConversions.MaterialTable(units.UnitSystem - 1).E
                        End If
                        If VGR <= BinaryResources.GetDouble(317) * UNIT_RATIO Then
                            N = 0
                        End If
                        If VGR > BinaryResources.GetDouble(317) * UNIT_RATIO And VGR <= BinaryResources.GetDouble(198) * UNIT_RATIO Then
                            N = 1
                        End If
                        If VGR > BinaryResources.GetDouble(198) * UNIT_RATIO And VGR <= BinaryResources.GetDouble(389) * UNIT_RATIO Then
                            N = BinaryResources.GetInt(3)
                        End If
                        If VGR > BinaryResources.GetDouble(389) * UNIT_RATIO Then
                            N = BinaryResources.GetInt(2)
                        End If
                        PR = Inputs.C_TB.Strand_MAT(N)
                        TB_COST_TM_STRAND += PR * AFREE(IT)
                    End If
                Next

                WALL_TB_COST.Factor43 = TB_COST_TM_STRAND
                ' Factor48 is divided by UNITS_LTB only after the strand cost has used AFREE, so
                ' the reported area leaves out that factor while the cost keeps it.
                WALL_TB_COST.Factor48 *= 1.0 / UNITS_LTB

                ' Both grout costs use Factor51 before it is divided by UNITS_PR, so moving that
                ' division earlier would change them.
                WALL_TB_COST.Factor44 = WALL_TB_COST.Factor51 * Inputs.C_TB.grout_MAT
                WALL_TB_COST.Factor45 = WALL_TB_COST.Factor51 * Inputs.C_TB.grout_INST
                WALL_TB_COST.Factor51 *= 1.0 / UNITS_PR

                ' Without Use_Header, both the support count Factor47 and the header cost are
                ' zeroed.
                If Inputs.C_TB.Use_Header Then
                    WALL_TB_COST.Factor46 = WALL_TB_COST.Factor47 * Inputs.C_TB.Header
                Else
                    WALL_TB_COST.Factor47 = 0.0
                    WALL_TB_COST.Factor46 = 0.0
                End If

                WALL_TB_COST.Factor45 *= C_inci_TM
                WALL_TB_COST.Factor42 *= C_inci_TM
                WALL_TB_COST.Factor41 *= C_inci_TM

                WALL_TB_COST.Factor44 *= C_Exc_TM
                WALL_TB_COST.Factor46 *= C_Exc_TM
                WALL_TB_COST.Factor43 *= C_Exc_TM

                ' Factor39 totals the C_inci_TM group, Factor40 the C_Exc_TM group, and Factor38
                ' both.
                WALL_TB_COST.Factor39 = WALL_TB_COST.Factor45 + WALL_TB_COST.Factor42 + WALL_TB_COST.Factor41
                WALL_TB_COST.Factor40 = WALL_TB_COST.Factor44 + WALL_TB_COST.Factor46 + WALL_TB_COST.Factor43
                WALL_TB_COST.Factor38 = WALL_TB_COST.Factor40 + WALL_TB_COST.Factor39
            Catch ex As Exception
                WALL_TB_COST.Factor49 = 0.0
                WALL_TB_COST.Factor50 = 0.0
                WALL_TB_COST.Factor51 = 0.0
                WALL_TB_COST.Factor47 = 0.0
                WALL_TB_COST.Factor45 = 0.0
                WALL_TB_COST.Factor42 = 0.0
                WALL_TB_COST.Factor41 = 0.0
                WALL_TB_COST.Factor44 = 0.0
                WALL_TB_COST.Factor46 = 0.0
                WALL_TB_COST.Factor43 = 0.0
                WALL_TB_COST.Factor39 = 0.0
                WALL_TB_COST.Factor40 = 0.0
                WALL_TB_COST.Factor38 = 0.0
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Only Type 0 supports are measured; every other type returns 0.
    ''' </summary>
    Public Function Calculate_TiebackRock_L(ByRef Excavation As BoringHelpers.Boring, ByRef Tieback As SoilReinforcement.Support, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef Project As CountryLookup.ProjectModel) As Double
        Dim L As Double
        If Tieback.Type = 0 Then
            L = Calculate_TiebackRock_L(Excavation, Tieback.Lfree, Tieback.Lfix, Tieback.Elevation, Tieback.Angle, units, Project)
        End If
        Return L
    End Function

    ''' <summary>
    ''' Returns the part of a straight anchor that lies in rock. The anchor drops from dBase by
    ''' (l_free + l_fix) times the sine of the angle scaled by a resource ratio. L6 and L5 become
    ''' its upper and lower elevations after ordering. A layer counts as rock when its sleeve soil
    ''' type equals resource code 16, and a zero vertical extent returns 0.
    ''' </summary>
    Public Function Calculate_TiebackRock_L(ByRef ac As BoringHelpers.Boring, ByRef l_free As Double, ByRef l_fix As Double, ByRef dBase As Double, ByRef DDB_TB As Double, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef Project As CountryLookup.ProjectModel) As Double
        Dim totLengthInRock As Double
        Dim L2, NUM_LAYER As Integer

        'Endpoints of Tieback Anchor
        'L5 = top dpp, L6 = bottom dpp
        Dim L6 As Double = dBase
        Dim L5 As Double = dBase - (l_free + l_fix) * Sin(DDB_TB * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
        Dim Length As Double
        Dim Topwall As Double = Max(L6, L5)
        Dim Bottomwall As Double = Min(L6, L5)
        L6 = Topwall
        L5 = Bottomwall
        Length = L6 - L5
        NUM_LAYER = ac.Nlayers()

        'Calculation of Tieback Anchor embedment length in rock
        If L6 <> L5 Then
            Dim EL1, EL2 As Double
            If NUM_LAYER = 0 Then
                L2 = 0
                If Project.Sleeves(ac.Layers(L2).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                    EL1 = ac.Layers(L2).EL
                    EL2 = units.Bottom
                    If EL1 >= L6 And EL2 < L6 Then
                        totLengthInRock += L6 - Math.Max(EL2, L6 - Length)
                    End If
                    If EL1 < L6 And EL1 > L6 - Length Then
                        totLengthInRock += EL1 - Math.Max(EL2, L6 - Length)
                    End If
                End If
            End If
            ' Layer L2 runs from its EL down to the next layer's EL, and the last layer down to
            ' units.Bottom, so ac.Layers needs Nlayers() + 1 entries. One test covers a rock layer
            ' starting at or above the anchor top, the other a layer starting inside it. Example:
            ' anchor 10 to 4 and rock from 7 to 2 adds 7 - Max(2, 4) = 3.
            If NUM_LAYER > 0 Then
                Dim Num As Integer = NUM_LAYER - 1
                For L2 = 0 To Num
                    If Project.Sleeves(ac.Layers(L2).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                        EL1 = ac.Layers(L2).EL
                        EL2 = ac.Layers(L2 + 1).EL
                        If EL1 >= L6 And EL2 < L6 Then
                            totLengthInRock += L6 - Math.Max(EL2, L6 - Length)
                        End If
                        If EL1 < L6 And EL1 > L6 - Length Then
                            totLengthInRock += EL1 - Math.Max(EL2, L6 - Length)
                        End If
                    End If
                Next
                'Does the Last Layer
                L2 = NUM_LAYER
                If Project.Sleeves(ac.Layers(L2).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                    EL1 = ac.Layers(L2).EL
                    EL2 = units.Bottom
                    If EL1 >= L6 And EL2 < L6 Then
                        totLengthInRock += L6 - Math.Max(EL2, L6 - Length)
                    End If
                    If EL1 < L6 And EL1 > L6 - Length Then
                        totLengthInRock += EL1 - Math.Max(EL2, L6 - Length)
                    End If
                End If
                ' Dividing the vertical overlap by the absolute sine gives the length along the
                ' anchor: 3 with a sine of 0.5 gives 6.
                totLengthInRock /= Abs(Math.Sin(DDB_TB * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))
            Else
                ' When Nlayers() is not positive, the whole anchor counts only if its upper end
                ' lies in a rock layer. This value replaces any overlap summed in the earlier
                ' NUM_LAYER = 0 block.
                NUM_LAYER = ac.Nlayers()
                If NUM_LAYER = 0 Then
                    EL1 = ac.Layers(0).EL
                    EL2 = units.Bottom
                    If L6 <= EL1 And Project.Sleeves(ac.Layers(0).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                        totLengthInRock = l_free + l_fix
                    Else
                        totLengthInRock = 0.0
                    End If
                Else
                    Dim Num As Integer = NUM_LAYER - 1
                    For L2 = 0 To Num
                        EL1 = ac.Layers(L2).EL
                        EL2 = ac.Layers(L2 + 1).EL
                        ' Returns as soon as the layer holding the upper end is found to be rock.
                        If L6 <= EL1 And L6 > EL2 And Project.Sleeves(ac.Layers(L2).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                            totLengthInRock = l_free + l_fix
                            Return totLengthInRock
                        End If
                    Next
                    L2 = NUM_LAYER
                    EL1 = ac.Layers(L2).EL
                    If L6 <= EL1 And Project.Sleeves(ac.Layers(L2).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                        totLengthInRock = l_free + l_fix
                    End If
                End If
            End If
        End If
        Return totLengthInRock
    End Function

    ''' <summary>
    ''' Divides A by a resource constant and multiplies by W and a resource factor. N = 1 and N = 2
    ''' then divide by further constants, while N = 0 or any other value leaves the result as is.
    ''' </summary>
    Public Function W_Steel(ByVal A As Double, ByVal W As Double, ByVal N As Integer) As Double
        'Final Version => Soldier Pile Steel
        Dim F As Double = BinaryResources.GetDouble(652)
        W_Steel = A / BinaryResources.GetDouble(305) * W
        W_Steel *= F

        Select Case N
            Case 1
                W_Steel /= BinaryResources.GetDouble(86)
            Case 2
                W_Steel /= BinaryResources.GetDouble(653)
            Case 0
        End Select
    End Function

End Module
