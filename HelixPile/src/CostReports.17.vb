' Computes the cost of each excavation stage of a design section and gathers it into one
' CostResult per stage. Calculate_StageCost and Calculate_StageCostDefinedWallSection0 first
' derive the installation and material multipliers. They then compute quantities and costs for the
' base wall and for each extra wall, adding each extra wall's numbered Factor fields into the base
' wall's stage result. Both then call Calculate_NonWallStagesCostAndAddTotal for tiebacks, struts,
' wales, slabs, excavation, dewatering, the stage total and a cost per unit area.
' CalculateDScostDefinedWsec runs the second variant for each stage in order. Results are summed
' with +=, so they must hold their intended starting values before a run.
Partial Module CostReports


#Region "Cost Module"


    ''' <summary>
    ''' Costs a single stage. The order is: multipliers, then the deepest excavation reached so far,
    ''' then the base wall (index 0), then the extra walls 1 to GetNumberOfWalls merged into the
    ''' base wall's stage result, then the non-wall items and the total.
    ''' </summary>
    Sub Calculate_StageCost(ByVal stage As Integer, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef supports As List(Of SoilReinforcement.Support), ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef boring As BoringHelpers.Boring, ByRef inputs As CostReports.CostInputs, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef section As SummaryTableBuilder.DesignSection, ByRef flag As Boolean, ByRef wallState As Double, ByRef project As CountryLookup.ProjectModel, ByRef strutSections As List(Of StrutFunctions.StrutSection), ByRef tiebacks As Calculations.Tieback() _
         , ByRef wall As WallDesign.Wall)
        ''''''''''''''''''''''
        'ΚΟΣΤΟΛΟΓΗΣΗ ΚΟΣΤΟΥΣ ΦΑΣΗΣ
        ''''''''''''''''''''''

        Dim Exc_L As Double
        Dim Deep_exc As Double

        ''''''''''''''''''''
        'ΚΟΣΤΟΣ ΤΟΙΧΟΥ
        ''''''''''''''''''''

        'υπολογιση του ωφέλιμου βάθους εκσκαφής

        Dim ms, mi As Double
        ' ms and mi are worked out once here and passed to every later costing call, so all items
        ' of the stage carry the same markups.
        Call COST_SetInstallationMaterialFactors(inputs, ms, mi)


        Dim StrCount As Integer = stages.Count - 1

        ' The loop covers stages 0 to stage, so a later stage that digs less deep never lowers the
        ' depth used for wall quantities.
        For p = 0 To stage

            ' Keeps the largest wall-top-to-excavation-level drop seen so far. Example: a top of
            ' 10 and levels 7, 4, 5 give drops of 3, 6 and 5, so Deep_exc is 6. It starts at 0, so
            ' it stays 0 if no level lies below the top.
            Deep_exc = Math.Max(Deep_exc, section.Walls(0).MyWall.Top - section.Walls(0).Stages(p).GetExcavationLevel)
        Next p

        ' The base wall is measured and costed only while active at this stage, and both calls
        ' write into the same stage PileLayerData, quantities first.
        If section.BaseWallIsActive(0, stage) Then 'trick
            Calculate_Wall_Quantities(wall, stages(stage).PileLayerData, inputs, boring, inputs.Use_Length, projectInfo, Deep_exc, section.Walls(0).TieRods, section.Walls(0).MyWall.L, False, flag, wallState, section.Walls(0).MyWall, project)

            CostCalc_Wall(ms, mi, wall, inputs, stages(stage).PileLayerData, stages, stage, boring, projectInfo, section.Walls(0).TieRods, False, flag, wallState, section.Walls(0).Settings, section.Walls(0).MyWall.L, section.Walls(0).MyWall, project)
        End If

        ' Extra walls run from index 1 to GetNumberOfWalls inclusive, so Walls must hold
        ' GetNumberOfWalls + 1 entries, with entry 0 the base wall.
        If section.GetNumberOfWalls() > 0 Then
            For I = 1 To (section.GetNumberOfWalls)
                ' Reset for each wall so that one wall's depth does not carry over into the next.
                Exc_L = 0.0
                For p = 0 To stage
                    ' RES.bb(p) gives the position in RES.EL of the level for stage p. The running
                    ' maximum works as Deep_exc does above.
                    Exc_L = Math.Max(Exc_L, section.Walls(1).MyWall.Top - section.Walls(I).Settings.RES.EL(section.Walls(I).Settings.RES.bb(p)))
                Next p
                ' An extra wall with the same wall index as the base wall reuses the passed-in
                ' wall object. Any other wall gets its own section from GetWallSection.
                If section.MyWall(I).MyWallIndex = section.MyWall(0).MyWallIndex Then

                    If section.BaseWallIsActive(I, stage) Then
                        Calculate_Wall_Quantities(wall, section.Walls(I).Stages(stage).PileLayerData, inputs, boring, inputs.Use_Length, projectInfo, Exc_L, section.Walls(1).TieRods, section.Walls(1).MyWall.L, False, flag, wallState, section.Walls(I).MyWall, project)
                        ' Adds the extra wall's quantity fields (Factor11 to Factor22, except
                        ' Factor17) into the base wall's stage result before that wall is costed.
                        Call COST_Add_WallQuantities(section.Walls(0).Stages(stage).PileLayerData, section.Walls(I).Stages(stage).PileLayerData)
                        CostCalc_Wall(ms, mi, wall, inputs, section.Walls(I).Stages(stage).PileLayerData, section.Walls(I).Stages, stage, boring, projectInfo, section.Walls(1).TieRods, False, flag, wallState, section.Walls(I).Settings, section.Walls(I).MyWall.L, section.Walls(I).MyWall, project)
                    End If
                Else

                    If section.BaseWallIsActive(I, stage) Then
                        Dim theWall As WallDesign.Wall = section.GetWallSection(I, project)
                        Calculate_Wall_Quantities(theWall, section.Walls(I).Stages(stage).PileLayerData, inputs, boring, inputs.Use_Length, projectInfo, Exc_L, section.Walls(1).TieRods, section.Walls(1).MyWall.L, False, flag, wallState, section.Walls(I).MyWall, project)
                        Call COST_Add_WallQuantities(section.Walls(0).Stages(stage).PileLayerData, section.Walls(I).Stages(stage).PileLayerData)
                        theWall = section.GetWallSection(I, project)
                        CostCalc_Wall(ms, mi, theWall, inputs, section.Walls(I).Stages(stage).PileLayerData, section.Walls(I).Stages, stage, boring, projectInfo, section.Walls(1).TieRods, False, flag, wallState, section.Walls(I).Settings, section.Walls(I).MyWall.L, section.Walls(I).MyWall, project)
                    End If
                End If


                ' This call sits outside the active check, so an inactive extra wall still adds
                ' whatever its stage-cost fields already hold.
                Call COST_Add_WallStageCost(section.Walls(0).Stages(stage).PileLayerData, section.Walls(I).Stages(stage).PileLayerData)
            Next I
        End If


        ' Runs only after every wall's quantities and costs have been merged, so it sees the
        ' combined base-wall result.
        Call Cost_AddAllWallElements(section, stage, inputs, section.Walls(0).Stages(stage).PileLayerData, ms, mi, boring, projectInfo, flag, wallState, project)

        'ανα φαση
        Call Calculate_NonWallStagesCostAndAddTotal(stage, stages, supports, flowSettings, boring, inputs, projectInfo, section, flag, wallState, project, ms, mi, strutSections, tiebacks)
    End Sub
    ''' <summary>
    ''' Costs everything apart from the wall for one stage, writing into
    ''' stages(stage).PileLayerData. Wale quantities are computed before wale cost. Excavation and
    ''' dewatering are computed per wall and merged, and the total and the unit cost come last
    ''' because they read the fields filled above.
    ''' </summary>
    Sub Calculate_NonWallStagesCostAndAddTotal(ByVal stage As Integer, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef supports As List(Of SoilReinforcement.Support), ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef boring As BoringHelpers.Boring, ByRef inputs As CostReports.CostInputs, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef section As SummaryTableBuilder.DesignSection, ByRef flag As Boolean, ByRef wallState As Double, ByRef project As CountryLookup.ProjectModel, ByRef ms As Double, ByRef mi As Double, ByRef strutSections As List(Of StrutFunctions.StrutSection) _
             , ByRef tiebacks As Calculations.Tieback())
        ''''''''''''''''''''''
        'ΚΟΣΤΟΣ tieback
        ''''''''''''''''''''''

        Call Calculate_TiebackCost(ms, mi, stage, stages(stage).PileLayerData, stages(stage), supports, boring, inputs, projectInfo, project)

        ''''''''''''''''''''''
        'ΚΟΣΤΟΣ ΦΕΡΟΝΤΩΝ ΥΠΟΣΤΥΛΩΜΑΤΩΝ
        ''''''''''''''''''''''
        Call Calculate_StrutCost_SumStrutQuantities(ms, mi, stage, stages(stage).PileLayerData, inputs, supports, strutSections, projectInfo, project)

        ''''''''''''''''''''''
        'ΚΟΣΤΟΣ ΟΡΙΖΟΝΤΙΩΝ ΔΟΚΩΝ
        ''''''''''''''''''''''

        'ΚΟΣΤΟΣ ΔΟΚΩΝ
        Call Calculate_WaleQuantities(stages(stage).PileLayerData, inputs, supports, stage, projectInfo, section)

        'τελικο κοστος
        Call Calculate_WaleCost(ms, mi, stages(stage).PileLayerData, inputs)

        ''''''''''''''''''''''
        'ΚΟΣΤΟΣ οριζοντιων δοκων
        ''''''''''''''''''''''
        Call Calculate_WaleBeamQuantitiesCosts(section, stages(stage).PileLayerData, inputs, stage, projectInfo, ms, mi, project)

        ''''''''''''''''''''''
        ' slab ΚΟΣΤΟΣ
        ''''''''''''''''''''''
        Call CostCalc_Slabs(ms, mi, supports, stages(stage).PileLayerData, inputs, stage, projectInfo, project)

        'κοστος εκσκαφης ανα φαση
        If stage = 0 Then
            ' Stage 0 has no earlier stage, so it passes itself as the previous-stage argument.
            ' Later stages pass stage - 1. A negative stage matches neither branch and skips
            ' excavation costing.
            Call Calc_Exc_COST(ms, mi, stage, stage, stages(stage).PileLayerData, inputs, stages, section.Walls(0).MyWall, boring, projectInfo, False, project)

        ElseIf stage > 0 Then
            Call Calc_Exc_COST(ms, mi, stage, (stage - 1), stages(stage).PileLayerData, inputs, stages, section.Walls(0).MyWall, boring, projectInfo, False, project)
        End If

        If section.GetNumberOfWalls() > 0 Then
            For I = 1 To (section.GetNumberOfWalls)

                If stage = 0 Then
                    ' Extra walls are costed against their own Stages list and wall, with the last
                    ' flag True instead of False.
                    Call Calc_Exc_COST(ms, mi, stage, stage, section.Walls(I).Stages(stage).PileLayerData, inputs, section.Walls(I).Stages, section.Walls(I).MyWall, boring, projectInfo, True, project)
                ElseIf stage > 0 Then

                    Call Calc_Exc_COST(ms, mi, stage, (stage - 1), section.Walls(I).Stages(stage).PileLayerData, inputs, section.Walls(I).Stages, section.Walls(I).MyWall, boring, projectInfo, True, project)

                End If
                ' Folds each extra wall's excavation fields into the base wall's stage result.
                ' When called from CalculateDScostDefinedWsec that result is stages(stage), so
                ' COST_ADD_TOTAL includes them.
                section.Walls(0).Stages(stage).PileLayerData.Factor94 += section.Walls(I).Stages(stage).PileLayerData.Factor94
                section.Walls(0).Stages(stage).PileLayerData.Factor100 += section.Walls(I).Stages(stage).PileLayerData.Factor100
                section.Walls(0).Stages(stage).PileLayerData.Factor95 += section.Walls(I).Stages(stage).PileLayerData.Factor95
                section.Walls(0).Stages(stage).PileLayerData.Factor101 += section.Walls(I).Stages(stage).PileLayerData.Factor101
                section.Walls(0).Stages(stage).PileLayerData.Factor97 += section.Walls(I).Stages(stage).PileLayerData.Factor97
                section.Walls(0).Stages(stage).PileLayerData.Factor103 += section.Walls(I).Stages(stage).PileLayerData.Factor103
                section.Walls(0).Stages(stage).PileLayerData.Factor98 += section.Walls(I).Stages(stage).PileLayerData.Factor98
                section.Walls(0).Stages(stage).PileLayerData.Factor104 += section.Walls(I).Stages(stage).PileLayerData.Factor104
                section.Walls(0).Stages(stage).PileLayerData.Factor96 += section.Walls(I).Stages(stage).PileLayerData.Factor96
                section.Walls(0).Stages(stage).PileLayerData.Factor102 += section.Walls(I).Stages(stage).PileLayerData.Factor102
                section.Walls(0).Stages(stage).PileLayerData.Factor93 += section.Walls(I).Stages(stage).PileLayerData.Factor93
                section.Walls(0).Stages(stage).PileLayerData.Factor99 += section.Walls(I).Stages(stage).PileLayerData.Factor99

                section.Walls(0).Stages(stage).PileLayerData.Factor84 += section.Walls(I).Stages(stage).PileLayerData.Factor84
                section.Walls(0).Stages(stage).PileLayerData.Factor86 += section.Walls(I).Stages(stage).PileLayerData.Factor86

                section.Walls(0).Stages(stage).PileLayerData.Factor77 += section.Walls(I).Stages(stage).PileLayerData.Factor77
                section.Walls(0).Stages(stage).PileLayerData.Factor89 += section.Walls(I).Stages(stage).PileLayerData.Factor89

                section.Walls(0).Stages(stage).PileLayerData.Factor80 += section.Walls(I).Stages(stage).PileLayerData.Factor80
                section.Walls(0).Stages(stage).PileLayerData.Factor91 += section.Walls(I).Stages(stage).PileLayerData.Factor91

                section.Walls(0).Stages(stage).PileLayerData.Factor82 += section.Walls(I).Stages(stage).PileLayerData.Factor82
                section.Walls(0).Stages(stage).PileLayerData.Factor92 += section.Walls(I).Stages(stage).PileLayerData.Factor92

                section.Walls(0).Stages(stage).PileLayerData.Factor83 += section.Walls(I).Stages(stage).PileLayerData.Factor83
                section.Walls(0).Stages(stage).PileLayerData.Factor90 += section.Walls(I).Stages(stage).PileLayerData.Factor90
                section.Walls(0).Stages(stage).PileLayerData.Factor81 += section.Walls(I).Stages(stage).PileLayerData.Factor81

                section.Walls(0).Stages(stage).PileLayerData.Factor85 += section.Walls(I).Stages(stage).PileLayerData.Factor85

                section.Walls(0).Stages(stage).PileLayerData.Factor76 += section.Walls(I).Stages(stage).PileLayerData.Factor76
                section.Walls(0).Stages(stage).PileLayerData.Factor75 += section.Walls(I).Stages(stage).PileLayerData.Factor75
            Next I
        End If

        If stage = 0 Then
            ' Dewatering follows the same stage-0 and previous-stage rule as excavation.
            Call Calculate_DewateringCosts(ms, mi, section.Walls(0).MyWall, stage, stage, stages(stage).PileLayerData, inputs, stages, False)
        ElseIf stage > 0 Then
            Call Calculate_DewateringCosts(ms, mi, section.Walls(0).MyWall, stage, (stage - 1), stages(stage).PileLayerData, inputs, stages, False)
        End If

        If section.GetNumberOfWalls() > 0 Then
            For I = 1 To (section.GetNumberOfWalls)

                If stage = 0 Then
                    Call Calculate_DewateringCosts(ms, mi, section.Walls(I).MyWall, stage, stage, section.Walls(I).Stages(stage).PileLayerData, inputs, section.Walls(I).Stages, False)
                ElseIf stage > 0 Then
                    Call Calculate_DewateringCosts(ms, mi, section.Walls(I).MyWall, stage, (stage - 1), section.Walls(I).Stages(stage).PileLayerData, inputs, section.Walls(I).Stages, False)
                End If
                ' Unlike the excavation fields, the dewatering fields are added directly into the
                ' passed stages list rather than into section.Walls(0).
                stages(stage).PileLayerData.Factor108 += section.Walls(I).Stages(stage).PileLayerData.Factor108
                stages(stage).PileLayerData.Factor105 += section.Walls(I).Stages(stage).PileLayerData.Factor105
                stages(stage).PileLayerData.Factor116 += section.Walls(I).Stages(stage).PileLayerData.Factor116
                stages(stage).PileLayerData.Factor117 += section.Walls(I).Stages(stage).PileLayerData.Factor117
                stages(stage).PileLayerData.Factor106 += section.Walls(I).Stages(stage).PileLayerData.Factor106
                stages(stage).PileLayerData.Factor115 += section.Walls(I).Stages(stage).PileLayerData.Factor115
                stages(stage).PileLayerData.Factor114 += section.Walls(I).Stages(stage).PileLayerData.Factor114

            Next I
        End If

        ''''''''''''''''''''''
        ' ΚΟΣΤΟΣ σύνολο ΚΟΣΤΟΥΣ
        ''''''''''''''''''''''
        Call COST_ADD_TOTAL(stages(stage).PileLayerData, inputs)

        '! cost = nru...define
        Dim Len_EXC As Double
        ' Any exception while working out the unit cost sets Factor2 to 0 instead of stopping the
        ' stage.
        Try
            Len_EXC = 1.0

            ' Without Use_Length the divisor uses a length of 1, so Factor2 becomes cost per unit
            ' depth only.
            If inputs.Use_Length Then

                Len_EXC = inputs.Exc_L

            End If
            Dim DH As Double
            ' DH is the height from the stage's active wall top down to its excavation level.
            DH = stages(stage).WallTopActive - SummaryTableBuilder.DesignSection.GetExcavationLevel(stages(stage))
            ' Clamped to at least 1, so a shallow or negative height cannot shrink the divisor
            ' below the length. Example: a height of 0.4 is treated as 1.
            DH = Math.Max(DH, 1.0)
            ' Divides the stage total by the excavated face area. Example: a total of 60000, a
            ' length of 10 and DH 6 give 60000 / 60 = 1000.
            stages(stage).PileLayerData.Factor2 = stages(stage).PileLayerData.Factor1 / (Len_EXC * DH)
        Catch ex As Exception
            '! cost = nru...define
            stages(stage).PileLayerData.Factor2 = 0.0
        End Try
    End Sub

    ''' <summary>
    ''' Costs every stage of the section in order, from 0 to GetNumberOfStages inclusive, so that
    ''' value is used as the last stage index. It uses the base wall's stage list, Supports2,
    ''' GroundWater, the boring at BoringIndex, the first cost inputs entry, a flag of False and a
    ''' wallState of 0.
    ''' </summary>
    Sub CalculateDScostDefinedWsec(ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel, ByRef wall As WallDesign.Wall, ByRef strutSections As List(Of StrutFunctions.StrutSection), ByRef tiebacks As Calculations.Tieback())

        For ib = 0 To (section.GetNumberOfStages)
            Call Calculate_StageCostDefinedWallSection0(ib, section.Walls(0).Stages, section.Supports2, section.Walls(0).GroundWater, project.Borings(section.BoringIndex), project.CostInputs(0), section.ProjectInfo, section, False, 0.0, project, wall, strutSections, tiebacks)

            ' Set only after the stage's costing returns. An exception leaves this stage and all
            ' later ones unset.
            section.Walls(0).Stages(ib).jh = True
        Next ib
    End Sub

    ''' <summary>
    ''' Follows Calculate_StageCost, except that for extra walls only the quantity step depends on
    ''' the wall being active. Merging quantities, costing the wall and merging stage cost run for
    ''' every extra wall.
    ''' </summary>
    Sub Calculate_StageCostDefinedWallSection0(ByVal stage As Integer, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef supports As List(Of SoilReinforcement.Support), ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef boring As BoringHelpers.Boring, ByRef inputs As CostReports.CostInputs, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef section As SummaryTableBuilder.DesignSection, ByRef flag As Boolean, ByRef wallState As Double, ByRef project As CountryLookup.ProjectModel, ByRef wall As WallDesign.Wall, ByRef strutSections As List(Of StrutFunctions.StrutSection), ByRef tiebacks As Calculations.Tieback())
        ''''''''''''''''''''''
        'ΚΟΣΤΟΛΟΓΗΣΗ ΚΟΣΤΟΥΣ ΦΑΣΗΣ
        ''''''''''''''''''''''

        Dim Exc_L As Double
        Dim Deep_exc As Double

        ''''''''''''''''''''
        'ΚΟΣΤΟΣ ΤΟΙΧΟΥ
        ''''''''''''''''''''

        'υπολογιση του ωφέλιμου βάθους εκσκαφής

        Dim ms, mi As Double
        Call COST_SetInstallationMaterialFactors(inputs, ms, mi)


        Dim StrCount As Integer = stages.Count - 1

        For p = 0 To stage

            Deep_exc = Math.Max(Deep_exc, section.Walls(0).MyWall.Top - section.Walls(0).Stages(p).GetExcavationLevel)
        Next p
        If section.BaseWallIsActive(0, stage) Then 'trick
            Calculate_Wall_Quantities(wall, stages(stage).PileLayerData, inputs, boring, inputs.Use_Length, projectInfo, Deep_exc, section.Walls(0).TieRods, section.Walls(0).MyWall.L, False, flag, wallState, section.Walls(0).MyWall, project)
            CostCalc_Wall(ms, mi, wall, inputs, stages(stage).PileLayerData, stages, stage, boring, projectInfo, section.Walls(0).TieRods, False, flag, wallState, section.Walls(0).Settings, section.Walls(0).MyWall.L, section.Walls(0).MyWall, project)
        End If
        If section.GetNumberOfWalls() > 0 Then
            For I = 1 To (section.GetNumberOfWalls)
                Exc_L = 0.0
                For p = 0 To stage
                    Exc_L = Math.Max(Exc_L, section.Walls(1).MyWall.Top - section.Walls(I).Settings.RES.EL(section.Walls(I).Settings.RES.bb(p)))
                Next p
                ' Only the quantity calculation is skipped for an inactive extra wall here.
                If section.BaseWallIsActive(I, stage) Then

                    If section.MyWall(I).MyWallIndex = section.MyWall(0).MyWallIndex Then

                        Calculate_Wall_Quantities(wall, section.Walls(I).Stages(stage).PileLayerData, inputs, boring, inputs.Use_Length, projectInfo, Exc_L, section.Walls(1).TieRods, section.Walls(1).MyWall.L, False, flag, wallState, section.Walls(I).MyWall, project)

                    Else
                        Dim theWall As WallDesign.Wall = section.GetWallSection(I, project)
                        Calculate_Wall_Quantities(theWall, section.Walls(I).Stages(stage).PileLayerData, inputs, boring, inputs.Use_Length, projectInfo, Exc_L, section.Walls(1).TieRods, section.Walls(1).MyWall.L, False, flag, wallState, section.Walls(I).MyWall, project)
                    End If
                End If

                Call COST_Add_WallQuantities(section.Walls(0).Stages(stage).PileLayerData, section.Walls(I).Stages(stage).PileLayerData)

                ' Chooses the wall object as the quantity step does: the passed wall for the same
                ' wall index, otherwise a fresh GetWallSection result.
                If section.MyWall(I).MyWallIndex = section.MyWall(0).MyWallIndex Then
                    CostCalc_Wall(ms, mi, wall, inputs, section.Walls(I).Stages(stage).PileLayerData, section.Walls(I).Stages, stage, boring, projectInfo, section.Walls(1).TieRods, False, flag, wallState, section.Walls(I).Settings, section.Walls(I).MyWall.L, section.Walls(I).MyWall, project)

                Else

                    Dim theWall As WallDesign.Wall = section.GetWallSection(I, project)
                    CostCalc_Wall(ms, mi, theWall, inputs, section.Walls(I).Stages(stage).PileLayerData, section.Walls(I).Stages, stage, boring, projectInfo, section.Walls(1).TieRods, False, flag, wallState, section.Walls(I).Settings, section.Walls(I).MyWall.L, section.Walls(I).MyWall, project)

                End If

                Call COST_Add_WallStageCost(section.Walls(0).Stages(stage).PileLayerData, section.Walls(I).Stages(stage).PileLayerData)
            Next I
        End If

        Call Cost_AddAllWallElements(section, stage, inputs, section.Walls(0).Stages(stage).PileLayerData, ms, mi, boring, projectInfo, flag, wallState, project)
        'ανα φαση
        Call Calculate_NonWallStagesCostAndAddTotal(stage, stages, supports, flowSettings, boring, inputs, projectInfo, section, flag, wallState, project, ms, mi, strutSections, tiebacks)

    End Sub

    ''' <summary>
    ''' Turns the city percentages into multipliers: ms for installation and mi for material, or
    ''' M_Tot for both when Use_total_M is set. It then scales them by M_Global and by the enabled
    ''' contingency, mobilisation and overhead percentages. Example: M_Inst 120, M_mat 110, M_Global
    ''' 1.05 and 5 + 3 + 10 percent give ms = 1.2 x 1.05 x 1.18 = 1.4868 and mi = 1.3629.
    ''' </summary>
    Sub COST_SetInstallationMaterialFactors(ByRef inputs As CostReports.CostInputs, ByRef ms As Double, ByRef mi As Double)
        If (inputs.Use_total_M) Then
            ms = (inputs.CityCST.M_Tot / 100.0)
            mi = (inputs.CityCST.M_Tot / 100.0)
        Else
            ms = (inputs.CityCST.M_Inst / 100.0)
            mi = (inputs.CityCST.M_mat / 100.0)
        End If

        If (inputs.Include_MGlobal) Then
            ms = ms * inputs.M_Global
            mi = mi * inputs.M_Global
        End If
        ' Starts at 0, so with no percentage included the markup multiplier comes out as 1.
        Dim Prosaug As Double
        If inputs.Include_Cont Then
            Prosaug += CDbl(inputs.P_Cont)
        End If
        If (inputs.Include_MOB) Then
            Prosaug += CDbl(inputs.P_MOB)
        End If

        If (inputs.Include_Over) Then
            Prosaug += CDbl(inputs.P_Over)
        End If

        Prosaug = 1.0 + Prosaug / 100.0

        ms = ms * Prosaug
        mi = mi * Prosaug
    End Sub

    ''' <summary>
    ''' Adds the source's quantity fields Factor11 to Factor22 (all except Factor17) into the
    ''' target, leaving the source unchanged. Calling it twice for the same pair counts those
    ''' quantities twice.
    ''' </summary>
    Sub COST_Add_WallQuantities(ByRef target As CostReports.CostResult, ByRef source As CostReports.CostResult)
        target.Factor11 += source.Factor11
        target.Factor12 += source.Factor12
        target.Factor16 += source.Factor16
        target.Factor22 += source.Factor22
        target.Factor20 += source.Factor20
        target.Factor21 += source.Factor21
        target.Factor19 += source.Factor19
        target.Factor18 += source.Factor18
        target.Factor13 += source.Factor13
        target.Factor15 += source.Factor15
        target.Factor14 += source.Factor14

    End Sub

    ''' <summary>
    ''' Adds the wall stage-cost fields Factor7 to Factor10 and Factor23 to Factor37 from source
    ''' into target.
    ''' </summary>
    Sub COST_Add_WallStageCost(ByRef target As CostReports.CostResult, ByRef source As CostReports.CostResult)
        target.Factor7 += source.Factor7
        target.Factor9 += source.Factor9
        target.Factor29 += source.Factor29
        target.Factor37 += source.Factor37
        target.Factor33 += source.Factor33
        target.Factor36 += source.Factor36
        target.Factor32 += source.Factor32
        target.Factor30 += source.Factor30
        target.Factor31 += source.Factor31
        target.Factor34 += source.Factor34
        target.Factor35 += source.Factor35
        target.Factor8 += source.Factor8
        target.Factor23 += source.Factor23
        target.Factor28 += source.Factor28
        target.Factor26 += source.Factor26
        target.Factor27 += source.Factor27
        target.Factor25 += source.Factor25
        target.Factor24 += source.Factor24

        target.Factor10 += source.Factor10

    End Sub

    ''' <summary>
    ''' Sets Factor1 as the stage total, the sum of Factor7, Factor38, Factor53, Factor59, Factor75
    ''' and Factor106. It then splits the total into a base amount (Factor3) and the overhead
    ''' (Factor4), mobilisation (Factor6) and contingency (Factor5) shares.
    ''' </summary>
    Sub COST_ADD_TOTAL(ByRef result As CostReports.CostResult, ByRef inputs As CostReports.CostInputs)
        Dim ms, mi As Double
        If (inputs.Use_total_M) Then
            ms = (inputs.CityCST.M_Tot / 100.0)
            mi = (inputs.CityCST.M_Tot / 100.0)
        Else
            ms = (inputs.CityCST.M_Inst / 100.0)
            mi = (inputs.CityCST.M_mat / 100.0)
        End If

        If (inputs.Include_MGlobal) Then
            ms = ms * inputs.M_Global
            mi = mi * inputs.M_Global
        End If

        Dim Prosaug As Double
        Dim msost, mosost, om, ape As Double

        If inputs.Include_Cont Then
            ape += CDbl(inputs.P_Cont)
        End If
        If (inputs.Include_MOB) Then
            msost += CDbl(inputs.P_MOB)
        End If

        If (inputs.Include_Over) Then
            mosost += CDbl(inputs.P_Over)
        End If

        ' The three percentages are kept apart so that each share can be reported on its own.
        ' Their sum forms the same multiplier as in COST_SetInstallationMaterialFactors.
        Prosaug = 1.0 + (ape + msost + mosost) / 100.0

        ms = ms * Prosaug
        mi = mi * Prosaug

        '' 'ΧΡΕΩΣΕΙΣ
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        result.Factor1 = result.Factor7
        result.Factor1 += (result.Factor38)
        result.Factor1 += (result.Factor53)
        result.Factor1 += (result.Factor59)
        result.Factor1 += (result.Factor75)
        result.Factor1 += (result.Factor106)

        ' Removes the markup from the total. Example: a total of 11800 at 18 percent gives a
        ' Factor3 of 10000. With 10, 3 and 5 percent the shares are 1000, 300 and 500, and they
        ' add back up to 11800.
        result.Factor3 = (result.Factor1 / Prosaug)
        result.Factor4 = (mosost / 100.0) * result.Factor3
        result.Factor6 = (msost / 100.0) * result.Factor3
        result.Factor5 = (ape / 100.0) * result.Factor3
    End Sub

    ''' <summary>
    ''' Returns only the installation multiplier, using the same steps that give ms in
    ''' COST_SetInstallationMaterialFactors. For the same inputs, M_Inst 120, M_Global 1.05 and 18
    ''' percent markup, it gives 1.4868.
    ''' </summary>
    Function Get_Minst(ByRef inputs As CostReports.CostInputs) As Double

        Dim MP As Double
        If (inputs.Use_total_M) Then
            MP = (inputs.CityCST.M_Tot / 100.0)

        Else
            MP = (inputs.CityCST.M_Inst / 100.0)
        End If

        If (inputs.Include_MGlobal) Then
            MP = MP * inputs.M_Global
        End If

        Dim Prosaug As Double
        If inputs.Include_Cont Then
            Prosaug += CDbl(inputs.P_Cont)
        End If
        If (inputs.Include_MOB) Then
            Prosaug += CDbl(inputs.P_MOB)
        End If

        If (inputs.Include_Over) Then
            Prosaug += CDbl(inputs.P_Over)
        End If

        Prosaug = 1.0 + Prosaug / 100.0
        ' The markup multiplies the installation factor, so every percentage included raises the
        ' result proportionally.
        MP = MP * Prosaug

        Return MP
    End Function


#End Region

End Module
