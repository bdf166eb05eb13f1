' Fills the soil spring properties of a wall's nodes from a boring's layers, then refines spring
' strengths stage by stage from SPT or CPT data. SetRightSideSprings walks the solver nodes and
' picks a layer for each node. It derives a factored friction angle and cohesion from the soil
' code choice and the undrained-analysis mode, and stores them with the layer's other properties
' in PassiveSpringsA and PassiveSpringsB for wall iwal. The SPT and CPT entry points check their
' inputs, clamp the sounding index stored on the DesignSection, and loop over stages. Each stage
' uses either the shared code set or a temporary code set refilled per stage by
' Return_TempUserCode. For each stage, every node's four spring sets are visited, and only springs
' active in that stage are updated. The SPT step reads SoilType, VoidRatio, Cohesion and OCR back
' from the springs, so those need to be filled before it runs.
Partial Module SoilSpringSetup

    ''' <summary>
    ''' Writes the strength and stiffness entries of PassiveSpringsA and PassiveSpringsB at each
    ''' node for wall column iwal. For each node a layer is chosen, the code factors and the
    ''' undrained mode give phi_sp and Cu_sp, and the layer's other properties are copied after unit
    ''' scaling.
    ''' </summary>
    Public Sub SetRightSideSprings(ByRef boring As BoringHelpers.Boring, ByRef iwal As Integer, ByRef soildata As WallSolver, ByRef soilsprop As List(Of EarthPressure.SoilLayer2), ByRef walprop As List(Of StageSettings), ByRef stagecodes As SoilCodeSet, ByRef design As SummaryTableBuilder.DesignSection, ByRef stageprop As List(Of EarthPressure.SoilLayer2), ByRef profiles As List(Of ProfileStore.Profile))

        ' nlayers selects the branch below: either one layer reused for every node, or a per-node
        ' layer search by elevation.
        Dim nlayers As Integer = boring.Nlayers()
        ' lay is the current layer index. The single-layer branch never changes it, and the
        ' multi-layer branch resets it to this same start value before each of its two passes.
        Dim lay As Integer = BinaryResources.GetInt(0)

        ' The trovato flags belong to the single-layer pass, the B pass and the A pass
        ' respectively. Each flag is only ever set and never cleared, so once an undrained case
        ' sets it, every later node of that pass also gets the Su profile adjustment when ifind
        ' holds.
        Dim ifind, trovato, trovato2, trovato3 As Boolean
        ' mcF_Su, mcF_Tanphi and mcf_fr are the divisors for undrained strength, cohesion and
        ' friction taken from the chosen soil code. phi_sp and Cu_sp are the factored friction
        ' angle and cohesion that end up in the springs.
        Dim mcF_Su, mcF_Tanphi, mcf_fr, Cu_sp, phi_sp As Double
        ' Cohesion, undrained strength, unit weights and kReese are all divided by kpa_To_sft, so
        ' every stored pressure-like value scales with the project Offset.
        Dim kpa_To_sft As Double = BinaryResources.GetDouble(9) / design.ProjectInfo.Offset
        ' pc_over_pa_oneHalf raises the project Scale to a fixed resource power. It multiplies
        ' only the Stiffness entries.
        Dim pc_over_pa_oneHalf As Double = design.ProjectInfo.Scale ^ BinaryResources.GetDouble(11)

        ' ifind is assigned only when the design has more SuProfileTags than the threshold.
        ' Otherwise it keeps its default False, and no node gets the Su profile adjustment.
        If design.SuProfileTags.Count > BinaryResources.GetInt(1) Then
            ifind = BinaryResources.GetInt(0) <> 0
        End If

        ' A layer count equal to lay's start value uses one layer for all nodes, and a larger
        ' count runs the elevation search. A smaller count matches neither case, so no springs are
        ' written at all.
        Select Case nlayers
            Case BinaryResources.GetInt(0)
                ' Only this branch is wrapped in Try. An exception stops the loop at the failing
                ' node, leaves later nodes unchanged and is shown in a message box instead of
                ' reaching the caller; errors in the multi-layer branch do propagate.
                Try
                    ' Every node uses the same layer, and A and B are filled together from it, so
                    ' both sides hold identical soil data in this branch.
                    For Ii = BinaryResources.GetInt(1) To soildata.NodeCount()
                        soildata.PassiveSpringsA(Ii).SoilIndex(iwal) = boring.Layers(lay).SoilTypeIndex
                        soildata.PassiveSpringsB(Ii).SoilIndex(iwal) = boring.Layers(lay).SoilTypeIndex
                        soildata.PassiveSpringsA(Ii).LayerIds(iwal) = BinaryResources.GetInt(0)
                        soildata.PassiveSpringsB(Ii).LayerIds(iwal) = BinaryResources.GetInt(0)
                        ' Soil types other than the cohesive or fill type get a fixed IsDrained
                        ' value from the resource table. That type copies the layer's IsUndrained
                        ' flag instead.
                        If soilsprop(boring.Layers(lay).SoilTypeIndex).SoilType <> BinaryResources.GetInt(0) Then
                            soildata.PassiveSpringsA(Ii).IsDrained(iwal) = BinaryResources.GetInt(1) <> 0
                            soildata.PassiveSpringsB(Ii).IsDrained(iwal) = BinaryResources.GetInt(1) <> 0
                        Else
                            soildata.PassiveSpringsA(Ii).IsDrained(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).IsUndrained
                            soildata.PassiveSpringsB(Ii).IsDrained(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).IsUndrained
                        End If
                        ' The three factors are reset to the same resource default at every node,
                        ' so code factors from a previous node never carry over. The Else branch
                        ' below keeps these defaults.
                        mcF_Tanphi = BinaryResources.GetDouble(9)
                        mcF_Su = BinaryResources.GetDouble(9)
                        mcf_fr = BinaryResources.GetDouble(9)
                        ' Cu_sp starts as the layer cohesion in solver units. The two code
                        ' branches keep this value, and only the Else branch recomputes it, giving
                        ' the same result.
                        Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).Cohesion / kpa_To_sft

                        ' The code factors come from one of three sources. With SoilCode_Use,
                        ' UseInVariation and the UseMultipleCodes flag matching the resource
                        ' value, they come from the wall's chosen column and case in
                        ' SoilCodeDefaults. With only UseInVariation and UseMultipleCodes, they
                        ' come from a fixed case of stagecodes; otherwise the unfactored layer
                        ' values are used. And evaluates every operand, so all properties are read
                        ' even when an earlier one is False.
                        If walprop(iwal).SoilCode_Use And soilsprop(boring.Layers(lay).SoilTypeIndex).UseInVariation And If(walprop(iwal).UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1) Then
                            'get from stage
                            mcF_Su = SoilCodeDefaults.Columns(walprop(iwal).SoilCode_Index).Cases(walprop(iwal).SoilCode_Case).F_Su
                            mcF_Tanphi = SoilCodeDefaults.Columns(walprop(iwal).SoilCode_Index).Cases(walprop(iwal).SoilCode_Case).F_C
                            mcf_fr = SoilCodeDefaults.Columns(walprop(iwal).SoilCode_Index).Cases(walprop(iwal).SoilCode_Case).F_Fr

                            ' The friction angle is taken from stageprop rather than soilsprop and
                            ' is reduced through its tangent as atan(tan φ / mcf_fr). For φ = 30°
                            ' and mcf_fr = 1.25, tan 30° = 0.577, dividing gives 0.462, and atan
                            ' gives about 24.8°.
                            phi_sp = Math.Atan(Math.Tan(stageprop(boring.Layers(lay).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / mcf_fr)
                        ElseIf soilsprop(boring.Layers(lay).SoilTypeIndex).UseInVariation And walprop(iwal).UseMultipleCodes Then
                            'use stage 1 codes
                            mcF_Su = stagecodes.Cases(BinaryResources.GetInt(1)).F_Su
                            mcF_Tanphi = stagecodes.Cases(BinaryResources.GetInt(1)).F_C
                            mcf_fr = stagecodes.Cases(BinaryResources.GetInt(1)).F_Fr
                            ' Same tangent reduction as the branch above, but using the factors of
                            ' the fixed stagecodes case.
                            phi_sp = Math.Atan(Math.Tan(stageprop(boring.Layers(lay).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / mcf_fr)
                        Else
                            phi_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)    'convert friction to radian
                            Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).Cohesion / kpa_To_sft
                        End If

                        'find the value of undrained strength
                        If soilsprop(boring.Layers(lay).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then 'soil is non-structural fill or cohesive soil
                            ' SoilType is written only for this soil type; for any other type the
                            ' spring's SoilType slot keeps what it held before.
                            soildata.PassiveSpringsA(Ii).SoilType(iwal) = BinaryResources.GetInt(0)
                            soildata.PassiveSpringsB(Ii).SoilType(iwal) = BinaryResources.GetInt(0)

                            ' UndrainedAnalysis decides how Cu_sp and phi_sp are set for this soil
                            ' type. A value outside 0 to 3 leaves both as the code branch produced
                            ' them, and cohesion is then not divided by mcF_Tanphi.
                            Select Case walprop(iwal).UndrainedAnalysis
                                Case 0
                                    ' Mode 0 keeps the friction angle from the code branch and
                                    ' divides the cohesion by the cohesion factor.
                                    Cu_sp = Cu_sp / mcF_Tanphi
                                Case 1
                                    ' Mode 1 always uses undrained strength: phi_sp becomes a
                                    ' fixed resource value, and Cu_sp is UndrainedShearStrength
                                    ' divided by both kpa_To_sft and mcF_Su. For example, Su 50
                                    ' with kpa_To_sft 2 and mcF_Su 1.25 gives 50 / 2.5 = 20.
                                    phi_sp = BinaryResources.GetDouble(8)
                                    Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).UndrainedShearStrength / (kpa_To_sft * mcF_Su)
                                    trovato = BinaryResources.GetInt(0) <> 0
                                Case 2
                                    ' Mode 2 switches to undrained strength only for layers
                                    ' flagged IsUndrained. Other layers keep the code-branch
                                    ' friction and cohesion, with cohesion not divided by the
                                    ' cohesion factor.
                                    If soilsprop(boring.Layers(lay).SoilTypeIndex).IsUndrained Then
                                        Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).UndrainedShearStrength / (kpa_To_sft * mcF_Su)
                                        phi_sp = BinaryResources.GetDouble(8)
                                        trovato = BinaryResources.GetInt(0) <> 0
                                    End If
                                Case 3
                                    ' Mode 3 keeps a friction angle, built from stageprop FRu
                                    ' reduced through its tangent by mcF_Su, and pairs it with
                                    ' undrained strength divided by the same factor. It does not
                                    ' set trovato, so it never triggers the Su profile adjustment
                                    ' by itself.
                                    phi_sp = Math.Atan(Math.Tan(stageprop(boring.Layers(lay).SoilTypeIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / mcF_Su)
                                    Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).UndrainedShearStrength / (mcF_Su * kpa_To_sft)
                            End Select

                        Else
                            ' Every other soil type divides cohesion by the cohesion factor, the
                            ' same as Mode 0.
                            Cu_sp = Cu_sp / mcF_Tanphi
                        End If

                        'Setup for weathered rock similar to rock but model can be m-c or Hoek-Brown.
                        If soilsprop(boring.Layers(lay).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                            ' Only weathered rock whose RockStrengthModel exceeds the threshold
                            ' goes through RockShearModels, which also receives this node's
                            ' ResultsRa entry for the wall. The call comes before the stores
                            ' below, so the springs receive phi_sp and Cu_sp as they stand after
                            ' it.
                            If soilsprop(boring.Layers(lay).SoilTypeIndex).RockStrengthModel > BinaryResources.GetInt(1) Then
                                RockShearModels.ShearStrength.SetFrictionAndCohesion(soilsprop(boring.Layers(lay).SoilTypeIndex), soildata.ResultsRa(Ii, iwal), mcF_Su, phi_sp, Cu_sp)
                            End If
                        End If

                        ' VoidRatio holds the factored friction angle phi_sp.
                        ' Setup_SoilSpringStrengthSPT later reads this slot back as the friction
                        ' angle, and the saturated check there compares it with the fixed
                        ' undrained value.
                        soildata.PassiveSpringsA(Ii).SoilIndex(iwal) = boring.Layers(lay).SoilTypeIndex
                        soildata.PassiveSpringsB(Ii).VoidRatio(iwal) = phi_sp
                        soildata.PassiveSpringsB(Ii).Cohesion(iwal) = Cu_sp
                        soildata.PassiveSpringsA(Ii).VoidRatio(iwal) = phi_sp
                        soildata.PassiveSpringsA(Ii).Cohesion(iwal) = Cu_sp
                        soildata.PassiveSpringsA(Ii).Bond(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).BondConcreteWalls
                        soildata.PassiveSpringsB(Ii).Bond(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).BondConcreteWalls
                        soildata.PassiveSpringsA(Ii).FrictionAngle(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).UnitWeightTotal / kpa_To_sft
                        soildata.PassiveSpringsA(Ii).UnitWeight(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).UnitWeightDry / kpa_To_sft
                        soildata.PassiveSpringsA(Ii).e50(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                        ' The arithmetic runs left to right, divide first and then multiply:
                        ' kReese 100, kpa_To_sft 2 and pc_over_pa_oneHalf 3 give 150.
                        soildata.PassiveSpringsA(Ii).Stiffness(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).kReese / kpa_To_sft * pc_over_pa_oneHalf
                        soildata.PassiveSpringsA(Ii).OCR(BinaryResources.GetInt(1)) = boring.Layers(lay).OCR
                        soildata.PassiveSpringsA(Ii).Ko(iwal) = boring.Layers(lay).Ko

                        ' The Su profile adjustment applies to A only and needs both ifind and
                        ' trovato. It runs before B copies FrictionAngle, UnitWeight, e50,
                        ' Stiffness and Ko from A, so whatever the adjustment leaves in those
                        ' fields is copied to B too.
                        If ifind Then
                            If trovato Then
                                Call UnitConversions.AdjustForSoilSpringSuProfiles(soildata.PassiveSpringsA(Ii), soilsprop(boring.Layers(lay).SoilTypeIndex), boring.Layers(lay).SoilTypeIndex, iwal, boring, design, soildata.RES.EL(Ii), profiles, mcF_Su)
                            End If
                        End If
                        ' B takes these fields from A rather than from the layer, so both sides
                        ' match after A's optional adjustment. B's VoidRatio and Cohesion were
                        ' already written from phi_sp and Cu_sp.
                        soildata.PassiveSpringsB(Ii).SoilIndex(iwal) = boring.Layers(lay).SoilTypeIndex
                        soildata.PassiveSpringsB(Ii).FrictionAngle(iwal) = soildata.PassiveSpringsA(Ii).FrictionAngle(iwal)
                        soildata.PassiveSpringsB(Ii).UnitWeight(iwal) = soildata.PassiveSpringsA(Ii).UnitWeight(iwal)
                        soildata.PassiveSpringsB(Ii).e50(iwal) = soildata.PassiveSpringsA(Ii).e50(iwal)
                        soildata.PassiveSpringsB(Ii).Stiffness(iwal) = soildata.PassiveSpringsA(Ii).Stiffness(iwal)
                        soildata.PassiveSpringsB(Ii).OCR(BinaryResources.GetInt(1)) = boring.Layers(lay).OCR

                        soildata.PassiveSpringsB(Ii).Ko(iwal) = soildata.PassiveSpringsA(Ii).Ko(iwal)
                        soildata.PassiveSpringsA(Ii).Kx(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).ShearStiffnessZ
                        soildata.PassiveSpringsB(Ii).Kx(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).ShearStiffnessZ
                        soildata.PassiveSpringsA(Ii).SoilIndex(iwal) = boring.Layers(lay).SoilTypeIndex

                        ' PressureAu and PressureAv both receive the layer's PoissonRatio here. In
                        ' the multi-layer branch, each pass writes only its own array.
                        soildata.PressureAu(Ii) = soilsprop(boring.Layers(lay).SoilTypeIndex).PoissonRatio
                        soildata.PressureAv(Ii) = soilsprop(boring.Layers(lay).SoilTypeIndex).PoissonRatio
                        soildata.PassiveSpringsA(Ii).Depth = soilsprop(boring.Layers(lay).SoilTypeIndex).InterfaceFriction
                        soildata.PassiveSpringsB(Ii).Depth = soilsprop(boring.Layers(lay).SoilTypeIndex).InterfaceFriction
                    Next Ii

                Catch ex As Exception
                    ' The exception text is shown with a message box style and a title taken from
                    ' the resource and config tables. The method then returns normally.
                    MsgBox(ex.ToString, CType(BinaryResources.GetInt(1), MsgBoxStyle), ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(904)))
                End Try

            ' With more layers, the nodes are swept twice, each sweep with its own layer search.
            ' The first pass fills PassiveSpringsB and PressureAv, and the second fills
            ' PassiveSpringsA and PressureAu.
            Case Is > BinaryResources.GetInt(0)

                lay = BinaryResources.GetInt(0)
                ' lay only moves forward, at most one step per node, so this search relies on the
                ' nodes being visited from the highest elevation down.
                For Ii = BinaryResources.GetInt(1) To soildata.NodeCount()

                    'Find the stratigraphy
                    If lay + BinaryResources.GetInt(0) <= nlayers Then
                        If soildata.RES.EL(Ii) < boring.Layers(lay).EL And soildata.RES.EL(Ii) > boring.Layers(lay + BinaryResources.GetInt(0)).EL Then
                            lay = lay
                            'do nothing
                        End If
                        ' In this pass, a node exactly at the next layer's EL moves into that
                        ' layer, because the test is <=. The A pass uses < and keeps such a node
                        ' in the upper layer: with a next-layer EL of 10 and a node EL of 10, B
                        ' takes the lower layer and A the upper one.
                        If soildata.RES.EL(Ii) <= boring.Layers(lay + BinaryResources.GetInt(0)).EL Then
                            lay = lay + BinaryResources.GetInt(0)
                        End If
                    End If
                    ' Math.Min caps lay at nlayers, so Layers(lay) below is never indexed past the
                    ' last counted layer.
                    lay = Math.Min(lay, nlayers)

                    If soilsprop(boring.Layers(lay).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then 'soil is non-structural fill or cohesive soil
                        ' Only B's IsDrained is written in this pass, and only for the cohesive or
                        ' fill type. Other types leave B's IsDrained as it was, unlike the
                        ' single-layer branch, which sets a fixed value.
                        soildata.PassiveSpringsB(Ii).IsDrained(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).IsUndrained

                    End If

                    soildata.PassiveSpringsB(Ii).SoilIndex(iwal) = boring.Layers(lay).SoilTypeIndex
                    ' LayerIds keeps the layer index chosen by the search for this wall.
                    soildata.PassiveSpringsB(Ii).LayerIds(iwal) = lay
                    ' The factors are reset per node to the resource default, as in the
                    ' single-layer branch, so one node's code never leaks into the next.
                    mcF_Tanphi = BinaryResources.GetDouble(9)
                    mcF_Su = BinaryResources.GetDouble(9)
                    mcf_fr = BinaryResources.GetDouble(9)

                    Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).Cohesion / kpa_To_sft

                    ' Same three-way choice of code factors as in the single-layer branch, here
                    ' applied to B only.
                    If walprop(iwal).SoilCode_Use And soilsprop(boring.Layers(lay).SoilTypeIndex).UseInVariation And If(walprop(iwal).UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1) Then
                        'get from stage
                        mcF_Su = SoilCodeDefaults.Columns(walprop(iwal).SoilCode_Index).Cases(walprop(iwal).SoilCode_Case).F_Su
                        mcF_Tanphi = SoilCodeDefaults.Columns(walprop(iwal).SoilCode_Index).Cases(walprop(iwal).SoilCode_Case).F_C
                        mcf_fr = SoilCodeDefaults.Columns(walprop(iwal).SoilCode_Index).Cases(walprop(iwal).SoilCode_Case).F_Fr

                        phi_sp = Math.Atan(Math.Tan(stageprop(boring.Layers(lay).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / mcf_fr)
                    ElseIf soilsprop(boring.Layers(lay).SoilTypeIndex).UseInVariation And walprop(iwal).UseMultipleCodes Then
                        'use stage 1 codes
                        mcF_Su = stagecodes.Cases(BinaryResources.GetInt(1)).F_Su
                        mcF_Tanphi = stagecodes.Cases(BinaryResources.GetInt(1)).F_C
                        mcf_fr = stagecodes.Cases(BinaryResources.GetInt(1)).F_Fr
                        phi_sp = Math.Atan(Math.Tan(stageprop(boring.Layers(lay).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / mcf_fr)
                    Else
                        phi_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)    'convert friction to radian
                        Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).Cohesion / kpa_To_sft
                    End If

                    If soilsprop(boring.Layers(lay).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then 'soil is non-structural fill or cohesive soil
                        soildata.PassiveSpringsB(Ii).SoilType(iwal) = BinaryResources.GetInt(0)
                        'find the value of undrained strength
                        Select Case walprop(iwal).UndrainedAnalysis
                            Case 0
                                Cu_sp = Cu_sp / mcF_Tanphi
                            Case 1
                                phi_sp = BinaryResources.GetDouble(8)
                                Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).UndrainedShearStrength / (mcF_Su * kpa_To_sft)
                                trovato2 = BinaryResources.GetInt(0) <> 0
                            Case 2
                                If soilsprop(boring.Layers(lay).SoilTypeIndex).IsUndrained Then
                                    Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).UndrainedShearStrength / (mcF_Su * kpa_To_sft)
                                    phi_sp = BinaryResources.GetDouble(8)
                                    trovato2 = BinaryResources.GetInt(0) <> 0
                                End If
                            Case 3
                                phi_sp = Math.Atan(Math.Tan(stageprop(boring.Layers(lay).SoilTypeIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / mcF_Su)
                                Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).UndrainedShearStrength / (mcF_Su * kpa_To_sft)
                        End Select
                    Else
                        Cu_sp = Cu_sp / mcF_Tanphi
                    End If

                    'Setup for weathered rock similar to rock but model can be m-c or Hoek-Brown.
                    If soilsprop(boring.Layers(lay).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                        If soilsprop(boring.Layers(lay).SoilTypeIndex).RockStrengthModel > BinaryResources.GetInt(1) Then
                            RockShearModels.ShearStrength.SetFrictionAndCohesion(soilsprop(boring.Layers(lay).SoilTypeIndex), soildata.ResultsRa(Ii, iwal), mcF_Su, phi_sp, Cu_sp)
                        End If
                    End If

                    ' In this pass, B's fields come straight from the layer rather than being
                    ' copied from A.
                    soildata.PassiveSpringsB(Ii).VoidRatio(iwal) = phi_sp
                    soildata.PassiveSpringsB(Ii).Cohesion(iwal) = Cu_sp
                    soildata.PassiveSpringsB(Ii).Bond(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).BondConcreteWalls
                    soildata.PassiveSpringsB(Ii).SoilIndex(iwal) = boring.Layers(lay).SoilTypeIndex
                    soildata.PassiveSpringsB(Ii).FrictionAngle(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).UnitWeightTotal / kpa_To_sft
                    soildata.PassiveSpringsB(Ii).UnitWeight(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).UnitWeightDry / kpa_To_sft
                    soildata.PassiveSpringsB(Ii).e50(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                    soildata.PassiveSpringsB(Ii).Stiffness(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).kReese / kpa_To_sft * pc_over_pa_oneHalf
                    soildata.PassiveSpringsB(Ii).OCR(BinaryResources.GetInt(1)) = boring.Layers(lay).OCR
                    soildata.PassiveSpringsB(Ii).Ko(iwal) = boring.Layers(lay).Ko

                    soildata.PassiveSpringsB(Ii).Depth = soilsprop(boring.Layers(lay).SoilTypeIndex).InterfaceFriction
                    soildata.PassiveSpringsB(Ii).Kx(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).ShearStiffnessZ
                    soildata.PressureAv(Ii) = soilsprop(boring.Layers(lay).SoilTypeIndex).PoissonRatio

                    ' The profile adjustment on B runs after all of B's fields are written. Once
                    ' any node sets trovato2, every later node of this pass is adjusted as well.
                    If ifind Then
                        If trovato2 Then
                            Call UnitConversions.AdjustForSoilSpringSuProfiles(soildata.PassiveSpringsB(Ii), soilsprop(boring.Layers(lay).SoilTypeIndex), boring.Layers(lay).SoilTypeIndex, iwal, boring, design, soildata.RES.EL(Ii), profiles, mcF_Su)
                        End If
                    End If
                Next Ii

                'very important as condition EL(i)>=Nstrat(lay)%EL insure that 
                'the loop run properly for strat 2 also for strat3,4...
                lay = BinaryResources.GetInt(0)
                ' The second pass repeats the search from the start value. Its advance test uses
                ' strict <, so nodes lying exactly on a boundary stay in the upper layer.
                For Ii = BinaryResources.GetInt(1) To soildata.NodeCount()
                    'Find the stratigraphy
                    If lay + BinaryResources.GetInt(0) <= nlayers Then
                        If soildata.RES.EL(Ii) < boring.Layers(lay).EL And If(Not (soildata.RES.EL(Ii) >= boring.Layers(lay + BinaryResources.GetInt(0)).EL), 1, 0) = BinaryResources.GetInt(1) Then
                            lay = lay
                        End If
                        If soildata.RES.EL(Ii) < boring.Layers(lay + BinaryResources.GetInt(0)).EL Then
                            lay = lay + BinaryResources.GetInt(0)
                        End If
                    End If
                    ' Caps lay as in the first pass, so Layers(lay) stays within the counted
                    ' layers.
                    lay = Math.Min(lay, nlayers)
                    ' A's SoilIndex and LayerIds follow this pass's own search, so at boundary
                    ' nodes they can differ from B's.
                    soildata.PassiveSpringsA(Ii).SoilIndex(iwal) = boring.Layers(lay).SoilTypeIndex
                    soildata.PassiveSpringsA(Ii).LayerIds(iwal) = lay
                    If soilsprop(boring.Layers(lay).SoilTypeIndex).SoilType <> BinaryResources.GetInt(0) Then 'soil is not a non-structural fill or cohesive soil
                        soildata.PassiveSpringsA(Ii).IsDrained(iwal) = BinaryResources.GetInt(1) <> 0
                    Else
                        soildata.PassiveSpringsA(Ii).IsDrained(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).IsUndrained
                    End If

                    ' The factors are reset per node before the code choice, as in the other
                    ' passes.
                    mcF_Tanphi = BinaryResources.GetDouble(9)
                    mcF_Su = BinaryResources.GetDouble(9)
                    mcf_fr = BinaryResources.GetDouble(9)
                    Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).Cohesion / kpa_To_sft

                    ' Same three-way choice of code factors, now for the A side.
                    If walprop(iwal).SoilCode_Use And soilsprop(boring.Layers(lay).SoilTypeIndex).UseInVariation And If(walprop(iwal).UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1) Then
                        'get from stage
                        mcF_Su = SoilCodeDefaults.Columns(walprop(iwal).SoilCode_Index).Cases(walprop(iwal).SoilCode_Case).F_Su
                        mcF_Tanphi = SoilCodeDefaults.Columns(walprop(iwal).SoilCode_Index).Cases(walprop(iwal).SoilCode_Case).F_C
                        mcf_fr = SoilCodeDefaults.Columns(walprop(iwal).SoilCode_Index).Cases(walprop(iwal).SoilCode_Case).F_Fr

                        phi_sp = Math.Atan(Math.Tan(stageprop(boring.Layers(lay).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / mcf_fr)
                    ElseIf soilsprop(boring.Layers(lay).SoilTypeIndex).UseInVariation And walprop(iwal).UseMultipleCodes Then
                        'use stage 1 codes
                        mcF_Su = stagecodes.Cases(BinaryResources.GetInt(1)).F_Su
                        mcF_Tanphi = stagecodes.Cases(BinaryResources.GetInt(1)).F_C
                        mcf_fr = stagecodes.Cases(BinaryResources.GetInt(1)).F_Fr
                        phi_sp = Math.Atan(Math.Tan(stageprop(boring.Layers(lay).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / mcf_fr)
                    Else
                        phi_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)    'convert friction to radian
                        Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).Cohesion / kpa_To_sft
                    End If

                    If soilsprop(boring.Layers(lay).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then 'soil is non-structural fill or cohesive soil
                        soildata.PassiveSpringsA(Ii).SoilType(iwal) = BinaryResources.GetInt(0)
                        'find the value of undrained strength
                        Select Case walprop(iwal).UndrainedAnalysis
                            Case 0
                                Cu_sp = Cu_sp / mcF_Tanphi
                            Case 1
                                phi_sp = BinaryResources.GetDouble(8)
                                Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).UndrainedShearStrength / (kpa_To_sft * mcF_Su)
                                trovato3 = BinaryResources.GetInt(0) <> 0
                            Case 2
                                If soilsprop(boring.Layers(lay).SoilTypeIndex).IsUndrained Then
                                    Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).UndrainedShearStrength / (kpa_To_sft * mcF_Su)
                                    phi_sp = BinaryResources.GetDouble(8)
                                    trovato3 = BinaryResources.GetInt(0) <> 0
                                End If
                            Case 3
                                phi_sp = Math.Atan(Math.Tan(stageprop(boring.Layers(lay).SoilTypeIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / mcF_Su)
                                Cu_sp = soilsprop(boring.Layers(lay).SoilTypeIndex).UndrainedShearStrength / (mcF_Su * kpa_To_sft)
                        End Select
                    Else
                        Cu_sp = Cu_sp / mcF_Tanphi
                    End If

                    'Setup for weathered rock similar to rock but model can be m-c or Hoek-Brown.
                    If soilsprop(boring.Layers(lay).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                        If soilsprop(boring.Layers(lay).SoilTypeIndex).RockStrengthModel > BinaryResources.GetInt(1) Then
                            RockShearModels.ShearStrength.SetFrictionAndCohesion(soilsprop(boring.Layers(lay).SoilTypeIndex), soildata.ResultsRa(Ii, iwal), mcF_Su, phi_sp, Cu_sp)
                        End If
                    End If

                    ' A's fields come straight from the layer found in this pass.
                    soildata.PassiveSpringsA(Ii).VoidRatio(iwal) = phi_sp
                    soildata.PassiveSpringsA(Ii).Cohesion(iwal) = Cu_sp
                    soildata.PassiveSpringsA(Ii).Bond(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).BondConcreteWalls
                    soildata.PassiveSpringsA(Ii).SoilIndex(iwal) = boring.Layers(lay).SoilTypeIndex
                    soildata.PassiveSpringsA(Ii).FrictionAngle(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).UnitWeightTotal / kpa_To_sft
                    soildata.PassiveSpringsA(Ii).UnitWeight(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).UnitWeightDry / kpa_To_sft
                    soildata.PassiveSpringsA(Ii).e50(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                    soildata.PassiveSpringsA(Ii).Stiffness(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).kReese / kpa_To_sft * pc_over_pa_oneHalf
                    soildata.PassiveSpringsA(Ii).OCR(BinaryResources.GetInt(1)) = boring.Layers(lay).OCR
                    soildata.PassiveSpringsA(Ii).Ko(iwal) = boring.Layers(lay).Ko

                    soildata.PassiveSpringsA(Ii).Depth = soilsprop(boring.Layers(lay).SoilTypeIndex).InterfaceFriction
                    soildata.PassiveSpringsA(Ii).Kx(iwal) = soilsprop(boring.Layers(lay).SoilTypeIndex).ShearStiffnessZ
                    soildata.PressureAu(Ii) = soilsprop(boring.Layers(lay).SoilTypeIndex).PoissonRatio
                    ' The profile adjustment on A runs after all of A's fields are written. Like
                    ' the other flags, trovato3 stays set for the remaining nodes once a node sets
                    ' it.
                    If ifind Then
                        If trovato3 Then
                            Call UnitConversions.AdjustForSoilSpringSuProfiles(soildata.PassiveSpringsA(Ii), soilsprop(boring.Layers(lay).SoilTypeIndex), boring.Layers(lay).SoilTypeIndex, iwal, boring, design, soildata.RES.EL(Ii), profiles, mcF_Su)
                        End If

                    End If
                Next Ii
        End Select
    End Sub

    ''' <summary>
    ''' Sets up the soil springs if input as standard penetration tests (SPT) based on user setting for active stage
    ''' </summary>
    ''' <param name="Analysis">Wall analysis settings and results can be accessed from this structure</param>
    ''' <param name="UseUserInputCodes">User input codes</param>
    ''' <param name="UndrainedStrengthMultipliers">Holds calculations for soil codes at different undrained analysis stages</param>
    ''' <param name="Stages">Stage settings</param>
    ''' <param name="Nfs">Soil code set</param>
    ''' <param name="SPT">SPT borings</param>
    Public Sub SetUp_SoilSpringStrengthsSPT_DS(ByRef Analysis As WallSolver, ByRef UseUserInputCodes As SoilModule.SoilSample, ByRef UseSeisProfiles As Boolean, ByRef UndrainedStrengthMultipliers As ProjectInfoHelper.ProjectInfo2, ByRef Stages As SummaryTableBuilder.DesignSection, ByRef Nfs As SoilCodeSet, ByRef SPT As List(Of SptAnalysis.BoringRecord))

        ' Returns early when the boring list is missing or empty, when the SPT index is below the
        ' threshold, or when the user codes are missing; in those cases no stage is touched.
        If SPT Is Nothing Then Return
        If SPT.Count = 0 Then Return
        If Stages.SPTindex < BinaryResources.GetInt(1) Then Return
        If UseUserInputCodes Is Nothing Then Return

        'Fix the index
        Stages.SPTindex = Math.Min(Stages.SPTindex, SPT.Count - BinaryResources.GetInt(0))

        ' The clamp above caps the stored SPT index at SPT.Count minus the step value and writes
        ' it back into Stages. The call then resolves to the single-record overload with the
        ' chosen boring.
        Call SetUp_SoilSpringStrengthsSPT_DS(Analysis, UseUserInputCodes, UseSeisProfiles, UndrainedStrengthMultipliers, Stages, Nfs, SPT(Stages.SPTindex))

    End Sub

    ''' <summary>
    ''' Runs the SPT strength update once per stage. The choice of code set depends only on the
    ''' UseMultipleCodes flag of the wall and stage at the fixed resource index.
    ''' </summary>
    Public Sub SetUp_SoilSpringStrengthsSPT_DS(ByRef Analysis As WallSolver, ByRef UseUserInputCodes As SoilModule.SoilSample, ByRef UseSeisProfiles As Boolean, ByRef UndrainedStrengthMultipliers As ProjectInfoHelper.ProjectInfo2, ByRef Stages As SummaryTableBuilder.DesignSection, ByRef Nfs As SoilCodeSet, ByRef SPT As SptAnalysis.BoringRecord)

        ' One temporary code set is reused for every stage. Return_TempUserCode refills it before
        ' each stage's call, so each stage sees the set as that call last left it.
        Dim TempStageCode As New SoilCodeSet(BinaryResources.GetInt(1))

        ' With multiple codes, the shared Nfs goes to every stage unchanged; otherwise each stage
        ' gets the temporary code built from its own settings.
        If Stages.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).UseMultipleCodes Then
            For iz = BinaryResources.GetInt(1) To Stages.GetNumberOfStages
                SetUp_SoilSpringStrengthsSPT(Analysis, SPT, UseUserInputCodes, UseSeisProfiles, UndrainedStrengthMultipliers, Nfs, iz)
            Next
        Else
            For iz = BinaryResources.GetInt(1) To Stages.GetNumberOfStages
                'Adjust existing stage codes to the temp code
                Stages.Return_TempUserCode(iz, BinaryResources.GetInt(1), TempStageCode)

                'Use the temp stage code
                Call SetUp_SoilSpringStrengthsSPT(Analysis, SPT, UseUserInputCodes, UseSeisProfiles, UndrainedStrengthMultipliers, TempStageCode, iz)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets up the strength of soil springs for undrained analysis if needed and soil spring strengths as cohesition (if undraiend condition exists from cpt input) and friction angle
    ''' </summary>
    ''' <param name="Analysis">Wall analysis settings and results can be accessed from this structure</param>
    ''' <param name="UseUserInputCodes">User input codes</param>
    ''' <param name="UndrainedStrengthMultipliers">Holds calculations for soil codes at different undrained analysis stages</param>
    ''' <param name="Stages">Stage settings</param>
    ''' <param name="Nfs">Soil code set</param>
    ''' <param name="CPT">CPT soundings</param>
    Public Sub SetUp_SoilSpringStrengthsCPT_DS(ByRef Analysis As WallSolver, ByRef UseUserInputCodes As SoilModule.SoilSample, ByRef UseSeisProfiles As Boolean, ByRef UndrainedStrengthMultipliers As ProjectInfoHelper.ProjectInfo2, ByRef Stages As SummaryTableBuilder.DesignSection, ByRef Nfs As SoilCodeSet, ByRef CPT As List(Of CptSounding), ByRef SoilTypes As List(Of EarthPressure.SoilLayer2), ByRef Stratigraphy As List(Of BoringHelpers.Boring))

        ' Returns early when the sounding list is missing, the CPT index is below the threshold,
        ' the user codes are missing, or UseUserInputCodes.SoilType is zero.
        If CPT Is Nothing Then Return
        If Stages.CPTindex < BinaryResources.GetInt(1) Then Return
        If UseUserInputCodes Is Nothing Then Return
        If UseUserInputCodes.SoilType = 0 Then Return

        'Fix the index
        Stages.CPTindex = Math.Min(Stages.CPTindex, CPT.Count - BinaryResources.GetInt(0))

        ' The clamp above writes the capped CPT index back into Stages before DS2 runs. DS2 passes
        ' the whole list on, and the sounding at Stages.CPTindex is picked later, per stage.
        Call SetUp_SoilSpringStrengthsCPT_DS2(Analysis, UseUserInputCodes, UseSeisProfiles, UndrainedStrengthMultipliers, Stages, Nfs, CPT, SoilTypes, Stratigraphy)

    End Sub

    ''' <summary>
    ''' Runs the CPT strength update once per stage and hands each stage its own StageSettings from
    ''' the wall at the fixed resource index.
    ''' </summary>
    Public Sub SetUp_SoilSpringStrengthsCPT_DS2(ByRef Analysis As WallSolver, ByRef UseUserInputCodes As SoilModule.SoilSample, ByRef UseSeisProfiles As Boolean, ByRef UndrainedStrengthMultipliers As ProjectInfoHelper.ProjectInfo2, ByRef Stages As SummaryTableBuilder.DesignSection, ByRef Nfs As SoilCodeSet, ByRef CPT As List(Of CptSounding), ByRef SoilTypes As List(Of EarthPressure.SoilLayer2), ByRef Stratigraphy As List(Of BoringHelpers.Boring))

        Dim TempStageCode As New SoilCodeSet(BinaryResources.GetInt(1))

        ' The same code-set decision as the SPT path: the shared Nfs with multiple codes,
        ' otherwise a per-stage temporary code.
        If Stages.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).UseMultipleCodes Then
            For iz = BinaryResources.GetInt(1) To Stages.GetNumberOfStages
                Setup_SoilSpringStrengthsCPT(Analysis, UseUserInputCodes, UseSeisProfiles, UndrainedStrengthMultipliers, Stages, Nfs, CPT, iz, SoilTypes, Stages.Walls(BinaryResources.GetInt(1)).Stages(iz), Stratigraphy)
            Next
        Else
            For iz = BinaryResources.GetInt(1) To Stages.GetNumberOfStages
                'Adjust existing stage codes to the temp code
                Stages.Return_TempUserCode(iz, BinaryResources.GetInt(1), TempStageCode)

                'Use the temp stage code
                Call Setup_SoilSpringStrengthsCPT(Analysis, UseUserInputCodes, UseSeisProfiles, UndrainedStrengthMultipliers, Stages, TempStageCode, CPT, iz, SoilTypes, Stages.Walls(BinaryResources.GetInt(1)).Stages(iz), Stratigraphy)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Visits every node up to the upper bound of EL and updates each of the four spring sets that
    ''' IsActive reports for stage iz; inactive springs keep their values. Active sets take their
    ''' extra inputs from AtRestV and passive sets from ResultsRa, with the fixed column passed as
    ''' WT and column iz as SPTwt.
    ''' </summary>
    Public Sub SetUp_SoilSpringStrengthsSPT(ByRef Analysis As WallSolver, ByRef SPT As SptAnalysis.BoringRecord, ByRef UseUserInputCodes As SoilModule.SoilSample, ByRef UseSeisProfiles As Boolean, ByRef UndrainedStrengthMultipliers As ProjectInfoHelper.ProjectInfo2, ByRef Nfs As SoilCodeSet, ByRef iz As Integer)

        For ie = BinaryResources.GetInt(1) To Analysis.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
            If Analysis.ActiveSpringsA(ie).IsActive(iz) Then Setup_SoilSpringStrengthSPT(Analysis.RES.EL(ie), Analysis.ActiveSpringsA(ie), SPT, iz, UseUserInputCodes, Nfs, Analysis.AtRestV(ie, BinaryResources.GetInt(1)), UseSeisProfiles, UndrainedStrengthMultipliers, Analysis.AtRestV(ie, iz))
            If Analysis.ActiveSpringsB(ie).IsActive(iz) Then Setup_SoilSpringStrengthSPT(Analysis.RES.EL(ie), Analysis.ActiveSpringsB(ie), SPT, iz, UseUserInputCodes, Nfs, Analysis.AtRestV(ie, BinaryResources.GetInt(1)), UseSeisProfiles, UndrainedStrengthMultipliers, Analysis.AtRestV(ie, iz))
            If Analysis.PassiveSpringsA(ie).IsActive(iz) Then Setup_SoilSpringStrengthSPT(Analysis.RES.EL(ie), Analysis.PassiveSpringsA(ie), SPT, iz, UseUserInputCodes, Nfs, Analysis.ResultsRa(ie, BinaryResources.GetInt(1)), UseSeisProfiles, UndrainedStrengthMultipliers, Analysis.ResultsRa(ie, iz))
            If Analysis.PassiveSpringsB(ie).IsActive(iz) Then Setup_SoilSpringStrengthSPT(Analysis.RES.EL(ie), Analysis.PassiveSpringsB(ie), SPT, iz, UseUserInputCodes, Nfs, Analysis.ResultsRa(ie, BinaryResources.GetInt(1)), UseSeisProfiles, UndrainedStrengthMultipliers, Analysis.ResultsRa(ie, iz))
        Next

    End Sub

    ''' <summary>
    ''' Refines one spring at one node for stage index NwkInd from the SPT boring. Friction,
    ''' undrained strength, OCR and Ko are each updated only when their condition holds.
    ''' </summary>
    Public Sub Setup_SoilSpringStrengthSPT(ByRef El As Double, ByRef MySoilSpring As SoilData2, ByRef SPT As SptAnalysis.BoringRecord, ByRef NwkInd As Integer, ByRef UseUserInputCodes As SoilModule.SoilSample, ByRef PressureMultipliers As SoilCodeSet, ByRef WT As Double, ByRef UseSeisProfiles As Boolean, ByRef UndrainedStrengthMultipliers As ProjectInfoHelper.ProjectInfo2, ByRef SPTwt As Double)


        ' z is the depth below SPT.TopEL, positive for nodes under the top: TopEL 100 and El 92
        ' give z = 8.
        Dim z As Double = SPT.TopEL - El
        Dim Nwk2 As Double
        Dim Tempfr As Double
        Dim TempCo As Double
        Dim MySoil As EarthPressure.SoilLayer2
        Dim FrictRef2 As FractionBuilder

        ' The friction step runs only when SptCount exceeds the threshold. It seeds a temporary
        ' layer with the spring's SoilType and current VoidRatio, and the returned value replaces
        ' VoidRatio. Nwk2, Tempfr, TempCo and FrictRef2 are passed in but not read afterward in
        ' this method.
        If UseUserInputCodes.SptCount > BinaryResources.GetInt(1) Then
            MySoil = New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
            MySoil.SoilType = MySoilSpring.SoilType(NwkInd)
            MySoil.FrictionAngle = MySoilSpring.VoidRatio(NwkInd)

            FrictRef2 = New FractionBuilder
            MySoilSpring.VoidRatio(NwkInd) = SPT.SetFrictionAtElevation(z, MySoil, WT, PressureMultipliers, UseUserInputCodes.SptCount, UseSeisProfiles, UndrainedStrengthMultipliers, FrictRef2, Nwk2, Tempfr, TempCo, -1)
        End If

        ' This test picks out springs whose VoidRatio equals the fixed value SetRightSideSprings
        ' stores as phi_sp in undrained modes 1 and 2. Because it runs after the friction step, it
        ' sees VoidRatio as that step left it, and the exact comparison matches only that same
        ' stored value.
        If UseUserInputCodes.IsSaturated AndAlso MySoilSpring.SoilType(NwkInd) = BinaryResources.GetInt(0) AndAlso MySoilSpring.VoidRatio(NwkInd) = BinaryResources.GetDouble(8) Then
            Dim MySoilUn As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
            MySoilUn.SoilType = MySoilSpring.SoilType(NwkInd)
            MySoilUn.FrictionAngle = MySoilSpring.VoidRatio(NwkInd)
            MySoilUn.Cohesion = MySoilSpring.Cohesion(NwkInd)
            Dim FrictRefUn As New FractionBuilder
            ' The cohesion is replaced by the undrained strength at depth z, computed from a
            ' temporary layer that carries the spring's current type, friction and cohesion.
            MySoilSpring.Cohesion(NwkInd) = SPT.SetUndrainedStrengthAtElevation(z, MySoilUn, WT, PressureMultipliers, FrictRefUn, UndrainedStrengthMultipliers)
        End If

        ' For the three listed soil types with IsCohesive set, OCR is recomputed at depth z and Ko
        ' is then derived from it. Or evaluates all three comparisons.
        If UseUserInputCodes.IsCohesive AndAlso (MySoilSpring.SoilType(NwkInd) = BinaryResources.GetInt(1) Or MySoilSpring.SoilType(NwkInd) = BinaryResources.GetInt(2) Or MySoilSpring.SoilType(NwkInd) = BinaryResources.GetInt(3)) Then

            Dim MySoilUn As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
            MySoilUn.SoilType = MySoilSpring.SoilType(NwkInd)
            MySoilUn.FrictionAngle = MySoilSpring.VoidRatio(NwkInd)
            MySoilUn.Cohesion = MySoilSpring.Cohesion(NwkInd)
            MySoilUn.OCR = MySoilSpring.OCR(NwkInd)

            Dim FrictRefUn As New FractionBuilder

            ' Assigning Nothing to a Double gives 0, so sptN160 starts at zero when
            ' SetOCRatElevation receives it.
            Dim sptN160 As Double = Nothing
            MySoilSpring.OCR(NwkInd) = SPT.SetOCRatElevation(z, MySoilUn, WT, sptN160, SPTwt, UndrainedStrengthMultipliers)
            MySoilSpring.Ko(NwkInd) = EarthPressure.Ko_MayneKullhawy_1982_Sands(MySoilSpring.OCR(BinaryResources.GetInt(1)), MySoilUn.FrictionAngle, BinaryResources.GetInt(0) <> 0)
        End If

    End Sub

    ''' <summary>
    ''' Checks the CPT index against both ends of the list, then runs the per-node update for the
    ''' sounding at Stages.CPTindex.
    ''' </summary>
    Public Sub Setup_SoilSpringStrengthsCPT(ByRef Analysis As WallSolver, ByRef UseUserInputCodes As SoilModule.SoilSample, ByRef UseSeisProfiles As Boolean, ByRef UndrainedStrengthMultipliers As ProjectInfoHelper.ProjectInfo2, ByRef Stages As SummaryTableBuilder.DesignSection, ByRef mcode As SoilCodeSet, ByRef CPT As List(Of CptSounding), ByRef i As Integer, ByRef SoilTypes As List(Of EarthPressure.SoilLayer2), ByRef StageSetting As StageSettings, ByRef Borings As List(Of BoringHelpers.Boring))

        If Stages.CPTindex < BinaryResources.GetInt(1) Then Return
        If CPT Is Nothing Then Return
        ' Returns when the index is past CPT.Count minus the step, which is the same bound the
        ' clamp in SetUp_SoilSpringStrengthsCPT_DS applies.
        If Stages.CPTindex > CPT.Count - BinaryResources.GetInt(0) Then Return

        ' SoilTopElevation is the EL of the layer at the same start index SetRightSideSprings uses
        ' for lay, taken from the boring at Stages.BoringIndex.
        Dim SoilTopElevation As Double = Borings(Stages.BoringIndex).Layers(BinaryResources.GetInt(0)).EL

        Call SetUp_SoilSpringStrengthsCPTbase(Analysis, CPT(Stages.CPTindex), UseUserInputCodes, UseSeisProfiles, UndrainedStrengthMultipliers, mcode, i, SoilTopElevation, SoilTypes, StageSetting)

    End Sub

    ''' <summary>
    ''' The same per-node, per-spring dispatch as SetUp_SoilSpringStrengthsSPT. It also passes the
    ''' soil top elevation, the soil types and the stage's StageSettings to the CPT calculation.
    ''' </summary>
    Public Sub SetUp_SoilSpringStrengthsCPTbase(ByRef Analysis As WallSolver, ByRef CPT As CptSounding, ByRef UseUserInputCodes As SoilModule.SoilSample, ByRef UseSeisProfiles As Boolean, ByRef UndrainedStrengthMultipliers As ProjectInfoHelper.ProjectInfo2, ByRef mcode As SoilCodeSet, ByRef iz As Integer, ByRef SoilTopElevation As Double, ByRef SoilTypes As List(Of EarthPressure.SoilLayer2), ByRef StageSetting As StageSettings)

        For ie = BinaryResources.GetInt(1) To Analysis.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
            If Analysis.ActiveSpringsA(ie).IsActive(iz) Then Setup_SoilSpringStrengthCPT(SoilTopElevation, Analysis.RES.EL(ie), Analysis.ActiveSpringsA(ie), CPT, iz, UseUserInputCodes, mcode, Analysis.AtRestV(ie, BinaryResources.GetInt(1)), UseSeisProfiles, UndrainedStrengthMultipliers, Analysis.AtRestV(ie, iz), SoilTypes, StageSetting)
            If Analysis.ActiveSpringsB(ie).IsActive(iz) Then Setup_SoilSpringStrengthCPT(SoilTopElevation, Analysis.RES.EL(ie), Analysis.ActiveSpringsB(ie), CPT, iz, UseUserInputCodes, mcode, Analysis.AtRestV(ie, BinaryResources.GetInt(1)), UseSeisProfiles, UndrainedStrengthMultipliers, Analysis.AtRestV(ie, iz), SoilTypes, StageSetting)
            If Analysis.PassiveSpringsA(ie).IsActive(iz) Then Setup_SoilSpringStrengthCPT(SoilTopElevation, Analysis.RES.EL(ie), Analysis.PassiveSpringsA(ie), CPT, iz, UseUserInputCodes, mcode, Analysis.ResultsRa(ie, BinaryResources.GetInt(1)), UseSeisProfiles, UndrainedStrengthMultipliers, Analysis.ResultsRa(ie, iz), SoilTypes, StageSetting)
            If Analysis.PassiveSpringsB(ie).IsActive(iz) Then Setup_SoilSpringStrengthCPT(SoilTopElevation, Analysis.RES.EL(ie), Analysis.PassiveSpringsB(ie), CPT, iz, UseUserInputCodes, mcode, Analysis.ResultsRa(ie, BinaryResources.GetInt(1)), UseSeisProfiles, UndrainedStrengthMultipliers, Analysis.ResultsRa(ie, iz), SoilTypes, StageSetting)
        Next
    End Sub

End Module
