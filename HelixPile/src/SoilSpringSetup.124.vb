' Builds the per-stage strength and stiffness data held in the wall solver's soil springs, then
' refines that data from SPT or CPT field records. SetRightSideSprings reads the boring's layers
' and the soil list, applies the stage's code-case factors and undrained option, and writes
' friction angle, cohesion, unit weights, stiffness, OCR and Ko into the passive springs on both
' faces (A and B). The SPT and CPT entry points check their inputs, clamp the table index stored
' in the section, pick a code set for each stage, then walk the nodes and call a per-spring
' routine for each active spring of the four sets (active A/B, passive A/B). The SPT per-spring
' routine reads the SoilType and VoidRatio entries that SetRightSideSprings wrote and overwrites
' VoidRatio, Cohesion, OCR and Ko, so a later SetRightSideSprings run for the same stage would
' replace the SPT results.
Partial Module SoilSpringSetup
    Partial Public Class MseCalculator

        ''' <summary>
        ''' Fills the passive-spring data of one stage, choosing a path by boring.Nlayers. When the
        ''' count equals GetInt(0), the single layer at layerIndex is applied to both faces in one
        ''' pass inside a Try. When the count is larger, the back face (B) is filled first and the
        ''' front face (A) second, and each pass walks down the layers as node elevations drop. Any
        ''' smaller count matches neither Case, so nothing is written.
        ''' </summary>
        Public Shared Sub SetRightSideSprings(ByRef boring As BoringHelpers.Boring, ByRef stage As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef stages As List(Of StageListHelpers.StageSettings), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef baseSoils As List(Of EarthPressure.SoilLayer2), ByRef profiles As List(Of ProfileStore.Profile))
            Dim layerCount As Integer = boring.Nlayers
            ' In the single-layer branch this index never moves. In the multi-layer branch it is
            ' reset before each pass and then only increases.
            Dim layerIndex As Integer = BinaryResources.GetInt(0)
            Dim node As Integer
            Dim phi As Double
            Dim cohesionFactor As Double
            Dim frictionFactor As Double
            Dim suFactor As Double
            Dim cohesion As Double
            ' These flags are set when an undrained case applies and are never cleared inside the
            ' loops, so once a node sets one it stays set for the later nodes of that pass.
            ' Keeping a separate flag for each face stops a back-face result from switching on the
            ' Su-profile step for the front face.
            Dim useSuProfiles, undrainedBoth, undrainedBack As Boolean
            Dim undrainedFront As Boolean
            ' unitFactor is the divisor applied to cohesion, Su, both unit weights and kReese. A
            ' zero Offset raises no exception in Double arithmetic; it produces a non-finite
            ' factor that spreads into every converted value.
            Dim unitFactor As Double = BinaryResources.GetDouble(9) / section.ProjectInfo.Offset
            ' This factor multiplies only the kReese-based Stiffness, after the division by
            ' unitFactor.
            Dim stiffnessFactor As Double = section.ProjectInfo.Scale ^ BinaryResources.GetDouble(11)
            ' Su profiles are applied only when the section has more tags than GetInt(1). In every
            ' other case useSuProfiles keeps its default of False. Any nonzero GetInt(0) converts
            ' to True.
            If section.SuProfileTags.Count > BinaryResources.GetInt(1) Then
                useSuProfiles = BinaryResources.GetInt(0)
            End If
            Select Case layerCount
                Case BinaryResources.GetInt(0)
                    Dim nodeCount As Integer
                    ' This Try covers only the single-layer branch. The multi-layer passes below
                    ' have no handler, so an exception there (for example an index past the end of
                    ' Layers or soils) reaches the caller.
                    Try
                        nodeCount = solver.NodeCount()
                        ' The same layer feeds both faces here, so each property is written to A
                        ' and B with the same soil index and a fixed LayerIds value.
                        For node = BinaryResources.GetInt(1) To nodeCount Step BinaryResources.GetInt(0)
                            solver.PassiveSpringsA(node).SoilIndex(stage) = boring.Layers(layerIndex).SoilTypeIndex
                            solver.PassiveSpringsB(node).SoilIndex(stage) = boring.Layers(layerIndex).SoilTypeIndex
                            solver.PassiveSpringsA(node).LayerIds(stage) = BinaryResources.GetInt(0)
                            solver.PassiveSpringsB(node).LayerIds(stage) = BinaryResources.GetInt(0)
                            ' For soil type GetInt(0), IsDrained takes the soil's IsUndrained flag
                            ' as it is. Every other type gets GetInt(1) converted to Boolean.
                            If soils(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                                solver.PassiveSpringsA(node).IsDrained(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).IsUndrained
                                solver.PassiveSpringsB(node).IsDrained(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).IsUndrained
                            Else
                                solver.PassiveSpringsA(node).IsDrained(stage) = BinaryResources.GetInt(1)
                                solver.PassiveSpringsB(node).IsDrained(stage) = BinaryResources.GetInt(1)
                            End If
                            ' The three factors are reset to GetDouble(9) for each node. Without
                            ' this, factors picked up by a node on a code-case path would carry
                            ' over to a later node whose soil takes the plain path.
                            cohesionFactor = BinaryResources.GetDouble(9)
                            suFactor = BinaryResources.GetDouble(9)
                            frictionFactor = BinaryResources.GetDouble(9)

                            ' Cohesion is worked out before the branch because neither code-case
                            ' path sets it. Those paths rely on this unit-converted value; the
                            ' later division by cohesionFactor supplies their reduction.
                            cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).Cohesion / unitFactor
                            ' There are three ways to get the factors. First, the stage uses a
                            ' soil code, the soil has UseInVariation set, and the mapped
                            ' UseMultipleCodes equals GetInt(1): the factors come from the global
                            ' SoilCodeDefaults table at the stage's SoilCode_Index and
                            ' SoilCode_Case. Second, UseInVariation and UseMultipleCodes are set:
                            ' case GetInt(1) of codeSet is used. Otherwise phi stays unfactored.
                            ' VB's And evaluates every operand, so stages(stage) and the soil
                            ' entry must exist.
                            If stages(stage).SoilCode_Use And soils(boring.Layers(layerIndex).SoilTypeIndex).UseInVariation And If(stages(stage).UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1) Then
                                suFactor = SoilCodeDefaults.Columns(stages(stage).SoilCode_Index).Cases(stages(stage).SoilCode_Case).F_Su
                                cohesionFactor = SoilCodeDefaults.Columns(stages(stage).SoilCode_Index).Cases(stages(stage).SoilCode_Case).F_C
                                frictionFactor = SoilCodeDefaults.Columns(stages(stage).SoilCode_Index).Cases(stages(stage).SoilCode_Case).F_Fr
                                ' The factored paths start from the baseSoils friction angle, not
                                ' the current soils list. The reduction is applied to the tangent.
                                ' For example, a scaled angle with tangent 0.70 and frictionFactor
                                ' 1.25 gives tangent 0.56, so phi = Atan(0.56) ≈ 0.511 rad.
                                phi = Math.Atan(Math.Tan(baseSoils(boring.Layers(layerIndex).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frictionFactor)
                            ElseIf soils(boring.Layers(layerIndex).SoilTypeIndex).UseInVariation And stages(stage).UseMultipleCodes Then
                                suFactor = codeSet.Cases(BinaryResources.GetInt(1)).F_Su
                                cohesionFactor = codeSet.Cases(BinaryResources.GetInt(1)).F_C
                                frictionFactor = codeSet.Cases(BinaryResources.GetInt(1)).F_Fr
                                phi = Math.Atan(Math.Tan(baseSoils(boring.Layers(layerIndex).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frictionFactor)
                            Else
                                phi = soils(boring.Layers(layerIndex).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).Cohesion / unitFactor
                            End If
                            ' For soil type GetInt(0), the stage's UndrainedAnalysis mode decides
                            ' the strength. Mode 0 divides cohesion by cohesionFactor. Mode 1 sets
                            ' phi to GetDouble(8) and uses factored Su for every such soil. Mode 2
                            ' does the same only for soils marked IsUndrained. Mode 3 reduces the
                            ' baseSoils FRu angle through its tangent by suFactor and uses
                            ' factored Su. Other modes keep the values computed above.
                            If soils(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                                solver.PassiveSpringsA(node).SoilType(stage) = BinaryResources.GetInt(0)
                                solver.PassiveSpringsB(node).SoilType(stage) = BinaryResources.GetInt(0)
                                Select Case stages(stage).UndrainedAnalysis
                                    Case 0
                                        cohesion = cohesion / cohesionFactor
                                    Case 1
                                        phi = BinaryResources.GetDouble(8)
                                        ' Su is converted and factored in a single division. For
                                        ' example, with unitFactor 1 and suFactor 1.4, an Su of 70
                                        ' gives cohesion 50.
                                        cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (unitFactor * suFactor)
                                        undrainedBoth = BinaryResources.GetInt(0)
                                    Case 2
                                        If soils(boring.Layers(layerIndex).SoilTypeIndex).IsUndrained Then
                                            cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (unitFactor * suFactor)
                                            phi = BinaryResources.GetDouble(8)
                                            undrainedBoth = BinaryResources.GetInt(0)
                                        End If
                                    Case 3
                                        ' In mode 3, suFactor reduces both the FRu-based angle and
                                        ' Su. Unlike modes 1 and 2, no undrained flag is set, so
                                        ' the Su-profile step is not triggered by this mode.
                                        phi = Math.Atan(Math.Tan(baseSoils(boring.Layers(layerIndex).SoilTypeIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / suFactor)
                                        cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (suFactor * unitFactor)
                                    Case Else
                                End Select
                            Else
                                ' Other soil types always divide by cohesionFactor. For example, a
                                ' converted cohesion of 10 with factor 1.25 gives 8.
                                cohesion = cohesion / cohesionFactor
                            End If
                            ' For soil type GetInt(16) with a RockStrengthModel above GetInt(1),
                            ' the rock routine runs after the code-factor and undrained steps. It
                            ' receives suFactor, the current phi and cohesion, and the node's
                            ' ResultsRa entry for this stage.
                            If soils(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                                If soils(boring.Layers(layerIndex).SoilTypeIndex).RockStrengthModel > BinaryResources.GetInt(1) Then
                                    RockShearModels.ShearStrength.SetFrictionAndCohesion(soils(boring.Layers(layerIndex).SoilTypeIndex), solver.ResultsRa(node, stage), suFactor, phi, cohesion)
                                End If
                            End If
                            solver.PassiveSpringsA(node).SoilIndex(stage) = boring.Layers(layerIndex).SoilTypeIndex
                            ' phi is stored in the VoidRatio slot of both springs. The SPT
                            ' per-spring routine later reads VoidRatio back as the friction angle
                            ' and compares it with GetDouble(8) to detect undrained springs.
                            solver.PassiveSpringsB(node).VoidRatio(stage) = phi
                            solver.PassiveSpringsB(node).Cohesion(stage) = cohesion
                            solver.PassiveSpringsA(node).VoidRatio(stage) = phi
                            solver.PassiveSpringsA(node).Cohesion(stage) = cohesion
                            solver.PassiveSpringsA(node).Bond(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).BondConcreteWalls
                            solver.PassiveSpringsB(node).Bond(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).BondConcreteWalls
                            solver.PassiveSpringsA(node).FrictionAngle(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).UnitWeightTotal / unitFactor
                            solver.PassiveSpringsA(node).UnitWeight(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).UnitWeightDry / unitFactor
                            ' e50 is divided by GetDouble(88). Stiffness is kReese divided by
                            ' unitFactor and then multiplied by stiffnessFactor.
                            solver.PassiveSpringsA(node).e50(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                            solver.PassiveSpringsA(node).Stiffness(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).kReese / unitFactor * stiffnessFactor
                            ' OCR is written at the fixed index GetInt(1), not at stage. Ko, in
                            ' contrast, is per stage. The SPT routine also reads OCR(GetInt(1))
                            ' when it recomputes Ko.
                            solver.PassiveSpringsA(node).OCR(BinaryResources.GetInt(1)) = boring.Layers(layerIndex).OCR
                            solver.PassiveSpringsA(node).Ko(stage) = boring.Layers(layerIndex).Ko

                            ' Only spring A is handed to the Su-profile adjustment. Spring B's
                            ' cohesion and phi were written above, and the fields B copies from A
                            ' below are read after this call.
                            If useSuProfiles Then
                                ' apply strength at elevation
                                If undrainedBoth Then
                                    UnitConversions.AdjustForSoilSpringSuProfiles(solver.PassiveSpringsA(node), soils(boring.Layers(layerIndex).SoilTypeIndex), boring.Layers(layerIndex).SoilTypeIndex, stage, boring, section, solver.RES.EL(node), profiles, suFactor)
                                End If
                            End If
                            ' B copies A's derived values after the profile step, so whatever that
                            ' step leaves in these A fields also reaches B.
                            solver.PassiveSpringsB(node).SoilIndex(stage) = boring.Layers(layerIndex).SoilTypeIndex
                            solver.PassiveSpringsB(node).FrictionAngle(stage) = solver.PassiveSpringsA(node).FrictionAngle(stage)
                            solver.PassiveSpringsB(node).UnitWeight(stage) = solver.PassiveSpringsA(node).UnitWeight(stage)
                            solver.PassiveSpringsB(node).e50(stage) = solver.PassiveSpringsA(node).e50(stage)
                            solver.PassiveSpringsB(node).Stiffness(stage) = solver.PassiveSpringsA(node).Stiffness(stage)
                            solver.PassiveSpringsB(node).OCR(BinaryResources.GetInt(1)) = boring.Layers(layerIndex).OCR
                            solver.PassiveSpringsB(node).Ko(stage) = solver.PassiveSpringsA(node).Ko(stage)
                            solver.PassiveSpringsA(node).Kx(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).ShearStiffnessZ
                            solver.PassiveSpringsB(node).Kx(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).ShearStiffnessZ
                            solver.PassiveSpringsA(node).SoilIndex(stage) = boring.Layers(layerIndex).SoilTypeIndex
                            ' The Poisson ratio goes into two node-indexed arrays. The two-pass
                            ' branch shows the pairing: PressureAv belongs with face B and
                            ' PressureAu with face A.
                            solver.PressureAu(node) = soils(boring.Layers(layerIndex).SoilTypeIndex).PoissonRatio
                            solver.PressureAv(node) = soils(boring.Layers(layerIndex).SoilTypeIndex).PoissonRatio
                            ' Depth has no stage index, so each call overwrites it whatever the
                            ' stage is.
                            solver.PassiveSpringsA(node).Depth = soils(boring.Layers(layerIndex).SoilTypeIndex).InterfaceFriction
                            solver.PassiveSpringsB(node).Depth = soils(boring.Layers(layerIndex).SoilTypeIndex).InterfaceFriction

                        Next
                    Catch ex As Exception
                        ' The message shows the full exception text. Its title is the
                        ' configuration text selected by GetInt(904). Processing of the remaining
                        ' nodes stops at the failing node.
                        MsgBox(ex.ToString, CType(BinaryResources.GetInt(1), MsgBoxStyle), ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(904)))
                    End Try

                ' For a boring with more layers than GetInt(0), each node takes its own layer by
                ' elevation. The back face is filled before the front face, and layerIndex is
                ' reset before each pass.
                Case Is > BinaryResources.GetInt(0)
                    layerIndex = BinaryResources.GetInt(0)

                    ' backface of wall (section 2)
                    Dim nodeCount As Integer
                    nodeCount = solver.NodeCount()
                    For node = BinaryResources.GetInt(1) To nodeCount Step BinaryResources.GetInt(0)
                        ' The layer lookup runs only while a following layer entry (layerIndex
                        ' plus the GetInt(0) step) exists. The index advances at most one layer
                        ' per node, so this relies on the nodes running top-down and the layer EL
                        ' values decreasing.
                        If layerIndex + BinaryResources.GetInt(0) <= layerCount Then
                            If solver.RES.EL(node) < boring.Layers(layerIndex).EL And solver.RES.EL(node) > boring.Layers(layerIndex + BinaryResources.GetInt(0)).EL Then layerIndex = layerIndex
                            ' For example, take layer tops at EL 10, 5 and 2 and nodes at EL 9, 5,
                            ' 4 and 1. Node 9 stays in the first layer, node 5 moves to the
                            ' second, node 4 stays there, and node 1 moves to the third. The back
                            ' face moves at equality; the front face (223) does not.
                            If solver.RES.EL(node) <= boring.Layers(layerIndex + BinaryResources.GetInt(0)).EL Then layerIndex += BinaryResources.GetInt(0)
                        End If
                        ' The clamp keeps the index at or below layerCount, so nodes below the
                        ' last layer top keep using the last layer.
                        layerIndex = Math.Min(layerIndex, layerCount)
                        ' On the back face IsDrained is set only for soil type GetInt(0). For
                        ' other types the existing entry is left as it was, unlike the front pass,
                        ' which writes GetInt(1).
                        If soils(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then solver.PassiveSpringsB(node).IsDrained(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).IsUndrained
                        solver.PassiveSpringsB(node).SoilIndex(stage) = boring.Layers(layerIndex).SoilTypeIndex
                        ' Here LayerIds records the actual layer index per node, not the fixed
                        ' value used in the single-layer branch.
                        solver.PassiveSpringsB(node).LayerIds(stage) = layerIndex
                        ' The factors are reset for the same reason as in the single-layer block.
                        ' The factor choice, undrained modes and rock step below repeat that block
                        ' and must be kept in step with it and with the front pass.
                        cohesionFactor = BinaryResources.GetDouble(9)
                        suFactor = BinaryResources.GetDouble(9)
                        frictionFactor = BinaryResources.GetDouble(9)

                        cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).Cohesion / unitFactor

                        If stages(stage).SoilCode_Use And soils(boring.Layers(layerIndex).SoilTypeIndex).UseInVariation And If(stages(stage).UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1) Then
                            suFactor = SoilCodeDefaults.Columns(stages(stage).SoilCode_Index).Cases(stages(stage).SoilCode_Case).F_Su
                            cohesionFactor = SoilCodeDefaults.Columns(stages(stage).SoilCode_Index).Cases(stages(stage).SoilCode_Case).F_C
                            frictionFactor = SoilCodeDefaults.Columns(stages(stage).SoilCode_Index).Cases(stages(stage).SoilCode_Case).F_Fr
                            phi = Math.Atan(Math.Tan(baseSoils(boring.Layers(layerIndex).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frictionFactor)

                        ElseIf soils(boring.Layers(layerIndex).SoilTypeIndex).UseInVariation And stages(stage).UseMultipleCodes Then
                            suFactor = codeSet.Cases(BinaryResources.GetInt(1)).F_Su
                            cohesionFactor = codeSet.Cases(BinaryResources.GetInt(1)).F_C
                            frictionFactor = codeSet.Cases(BinaryResources.GetInt(1)).F_Fr
                            phi = Math.Atan(Math.Tan(baseSoils(boring.Layers(layerIndex).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frictionFactor)

                        Else
                            phi = soils(boring.Layers(layerIndex).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                            cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).Cohesion / unitFactor
                        End If

                        If soils(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                            solver.PassiveSpringsB(node).SoilType(stage) = BinaryResources.GetInt(0)
                            Select Case stages(stage).UndrainedAnalysis
                                Case 0
                                    cohesion = cohesion / cohesionFactor
                                Case 1
                                    phi = BinaryResources.GetDouble(8)
                                    cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (suFactor * unitFactor)
                                    ' This pass sets undrainedBack, which gates the Su-profile
                                    ' step for face B only.
                                    undrainedBack = BinaryResources.GetInt(0)

                                Case 2
                                    If soils(boring.Layers(layerIndex).SoilTypeIndex).IsUndrained Then
                                        cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (suFactor * unitFactor)
                                        phi = BinaryResources.GetDouble(8)
                                        undrainedBack = BinaryResources.GetInt(0)
                                    End If
                                Case 3
                                    phi = Math.Atan(Math.Tan(baseSoils(boring.Layers(layerIndex).SoilTypeIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / suFactor)
                                    cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (suFactor * unitFactor)
                                Case Else
                            End Select

                        Else
                            cohesion = cohesion / cohesionFactor
                        End If

                        If soils(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                            If soils(boring.Layers(layerIndex).SoilTypeIndex).RockStrengthModel > BinaryResources.GetInt(1) Then
                                RockShearModels.ShearStrength.SetFrictionAndCohesion(soils(boring.Layers(layerIndex).SoilTypeIndex), solver.ResultsRa(node, stage), suFactor, phi, cohesion)
                            End If
                        End If
                        ' This pass writes only spring B and PressureAv, so face A keeps whatever
                        ' it held until the front pass below.
                        solver.PassiveSpringsB(node).VoidRatio(stage) = phi
                        solver.PassiveSpringsB(node).Cohesion(stage) = cohesion
                        solver.PassiveSpringsB(node).Bond(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).BondConcreteWalls
                        solver.PassiveSpringsB(node).SoilIndex(stage) = boring.Layers(layerIndex).SoilTypeIndex
                        solver.PassiveSpringsB(node).FrictionAngle(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).UnitWeightTotal / unitFactor
                        solver.PassiveSpringsB(node).UnitWeight(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).UnitWeightDry / unitFactor
                        solver.PassiveSpringsB(node).e50(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                        solver.PassiveSpringsB(node).Stiffness(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).kReese / unitFactor * stiffnessFactor
                        solver.PassiveSpringsB(node).OCR(BinaryResources.GetInt(1)) = boring.Layers(layerIndex).OCR
                        solver.PassiveSpringsB(node).Ko(stage) = boring.Layers(layerIndex).Ko
                        solver.PassiveSpringsB(node).Depth = soils(boring.Layers(layerIndex).SoilTypeIndex).InterfaceFriction
                        solver.PassiveSpringsB(node).Kx(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).ShearStiffnessZ
                        solver.PressureAv(node) = soils(boring.Layers(layerIndex).SoilTypeIndex).PoissonRatio
                        If useSuProfiles Then
                            ' apply strength at elevation
                            If undrainedBack Then
                                ' Face B gets its own profile adjustment here, because nothing is
                                ' copied between faces in the two-pass branch.
                                UnitConversions.AdjustForSoilSpringSuProfiles(solver.PassiveSpringsB(node), soils(boring.Layers(layerIndex).SoilTypeIndex), boring.Layers(layerIndex).SoilTypeIndex, stage, boring, section, solver.RES.EL(node), profiles, suFactor)
                            End If
                        End If

                    Next
                    ' The index is reset to the top layer so the front pass walks the layers again
                    ' from the start.
                    layerIndex = BinaryResources.GetInt(0)

                    ' front face of wall (section 1)
                    nodeCount = solver.NodeCount()
                    For node = BinaryResources.GetInt(1) To nodeCount Step BinaryResources.GetInt(0)
                        If layerIndex + BinaryResources.GetInt(0) <= layerCount Then
                            If solver.RES.EL(node) < boring.Layers(layerIndex).EL And If(Not solver.RES.EL(node) >= boring.Layers(layerIndex + BinaryResources.GetInt(0)).EL, 1, 0) = BinaryResources.GetInt(1) Then layerIndex = layerIndex
                            ' The comparison is strict, so a node exactly at a layer top stays in
                            ' the layer above it. In the example at 135, node 5 would remain in
                            ' the first layer on this face.
                            If solver.RES.EL(node) < boring.Layers(layerIndex + BinaryResources.GetInt(0)).EL Then
                                layerIndex += BinaryResources.GetInt(0)
                            End If
                        End If
                        layerIndex = Math.Min(layerIndex, layerCount)
                        solver.PassiveSpringsA(node).SoilIndex(stage) = boring.Layers(layerIndex).SoilTypeIndex
                        solver.PassiveSpringsA(node).LayerIds(stage) = layerIndex
                        If soils(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                            solver.PassiveSpringsA(node).IsDrained(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).IsUndrained
                        Else
                            ' Front-face springs of types other than GetInt(0) get GetInt(1)
                            ' converted to Boolean, matching the single-layer branch.
                            solver.PassiveSpringsA(node).IsDrained(stage) = BinaryResources.GetInt(1)
                        End If
                        cohesionFactor = BinaryResources.GetDouble(9)
                        suFactor = BinaryResources.GetDouble(9)
                        frictionFactor = BinaryResources.GetDouble(9)

                        cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).Cohesion / unitFactor
                        If stages(stage).SoilCode_Use And soils(boring.Layers(layerIndex).SoilTypeIndex).UseInVariation And If(stages(stage).UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1) Then
                            suFactor = SoilCodeDefaults.Columns(stages(stage).SoilCode_Index).Cases(stages(stage).SoilCode_Case).F_Su
                            cohesionFactor = SoilCodeDefaults.Columns(stages(stage).SoilCode_Index).Cases(stages(stage).SoilCode_Case).F_C
                            frictionFactor = SoilCodeDefaults.Columns(stages(stage).SoilCode_Index).Cases(stages(stage).SoilCode_Case).F_Fr
                            phi = Math.Atan(Math.Tan(baseSoils(boring.Layers(layerIndex).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frictionFactor)

                        ElseIf soils(boring.Layers(layerIndex).SoilTypeIndex).UseInVariation And stages(stage).UseMultipleCodes Then
                            suFactor = codeSet.Cases(BinaryResources.GetInt(1)).F_Su
                            cohesionFactor = codeSet.Cases(BinaryResources.GetInt(1)).F_C
                            frictionFactor = codeSet.Cases(BinaryResources.GetInt(1)).F_Fr
                            phi = Math.Atan(Math.Tan(baseSoils(boring.Layers(layerIndex).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frictionFactor)

                        Else
                            phi = soils(boring.Layers(layerIndex).SoilTypeIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                            cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).Cohesion / unitFactor
                        End If

                        If soils(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                            solver.PassiveSpringsA(node).SoilType(stage) = BinaryResources.GetInt(0)
                            Select Case stages(stage).UndrainedAnalysis
                                Case 0
                                    cohesion = cohesion / cohesionFactor
                                Case 1
                                    phi = BinaryResources.GetDouble(8)
                                    cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (unitFactor * suFactor)
                                    ' This pass sets undrainedFront, which gates the Su-profile
                                    ' step for face A.
                                    undrainedFront = BinaryResources.GetInt(0)
                                Case 2
                                    If soils(boring.Layers(layerIndex).SoilTypeIndex).IsUndrained Then
                                        cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (unitFactor * suFactor)
                                        phi = BinaryResources.GetDouble(8)
                                        undrainedFront = BinaryResources.GetInt(0)
                                    End If
                                Case 3
                                    phi = Math.Atan(Math.Tan(baseSoils(boring.Layers(layerIndex).SoilTypeIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / suFactor)
                                    cohesion = soils(boring.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (suFactor * unitFactor)
                                Case Else
                            End Select

                        Else
                            cohesion = cohesion / cohesionFactor
                        End If
                        If soils(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) Then
                            If soils(boring.Layers(layerIndex).SoilTypeIndex).RockStrengthModel > BinaryResources.GetInt(1) Then
                                RockShearModels.ShearStrength.SetFrictionAndCohesion(soils(boring.Layers(layerIndex).SoilTypeIndex), solver.ResultsRa(node, stage), suFactor, phi, cohesion)
                            End If
                        End If
                        solver.PassiveSpringsA(node).VoidRatio(stage) = phi
                        solver.PassiveSpringsA(node).Cohesion(stage) = cohesion
                        solver.PassiveSpringsA(node).Bond(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).BondConcreteWalls
                        solver.PassiveSpringsA(node).SoilIndex(stage) = boring.Layers(layerIndex).SoilTypeIndex
                        solver.PassiveSpringsA(node).FrictionAngle(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).UnitWeightTotal / unitFactor
                        solver.PassiveSpringsA(node).UnitWeight(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).UnitWeightDry / unitFactor
                        solver.PassiveSpringsA(node).e50(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                        solver.PassiveSpringsA(node).Stiffness(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).kReese / unitFactor * stiffnessFactor
                        solver.PassiveSpringsA(node).OCR(BinaryResources.GetInt(1)) = boring.Layers(layerIndex).OCR
                        solver.PassiveSpringsA(node).Ko(stage) = boring.Layers(layerIndex).Ko
                        solver.PassiveSpringsA(node).Depth = soils(boring.Layers(layerIndex).SoilTypeIndex).InterfaceFriction
                        solver.PassiveSpringsA(node).Kx(stage) = soils(boring.Layers(layerIndex).SoilTypeIndex).ShearStiffnessZ
                        ' PressureAu holds the front-face Poisson ratio; PressureAv was filled by
                        ' the back pass.
                        solver.PressureAu(node) = soils(boring.Layers(layerIndex).SoilTypeIndex).PoissonRatio
                        If useSuProfiles Then
                            ' apply strength at elevation
                            If undrainedFront Then
                                UnitConversions.AdjustForSoilSpringSuProfiles(solver.PassiveSpringsA(node), soils(boring.Layers(layerIndex).SoilTypeIndex), boring.Layers(layerIndex).SoilTypeIndex, stage, boring, section, solver.RES.EL(node), profiles, suFactor)
                            End If
                        End If

                    Next
            End Select

        End Sub
        ''' <summary>
        ''' It returns without doing anything for a missing or empty record list, an SPTindex below
        ''' GetInt(1), or a missing sample. Otherwise it clamps the index and passes the single
        ''' selected record to the overload below, which is chosen by its BoringRecord parameter
        ''' type.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsSPT_DS(ByRef solver As WallAnalysis.WallSolver, ByRef sample As SoilModule.SoilSample, ByRef flag As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringRecords As List(Of SptAnalysis.BoringRecord))
            'sets up the strength values for all of the soil springs
            If boringRecords Is Nothing Then Exit Sub
            If boringRecords.Count = 0 Then Exit Sub
            If section.SPTindex < BinaryResources.GetInt(1) Then Exit Sub 'no SPT Table implemented

            If sample Is Nothing Then Exit Sub

            ' The clamp pulls an index past the end of the list back to the last usable position.
            ' It is written back into section, so later calls see the clamped value.
            section.SPTindex = Math.Min(section.SPTindex, boringRecords.Count - BinaryResources.GetInt(0))
            SetUp_SoilSpringStrengthsSPT_DS(solver, sample, flag, projectInfo, section, codeSet, boringRecords(section.SPTindex))
        End Sub

        ''' <summary>
        ''' Runs the per-stage SPT setup for each stage from GetInt(1) to GetNumberOfStages. The
        ''' code set comes from the caller or is rebuilt for each stage from the section's user
        ''' codes.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsSPT_DS(ByRef solver As WallAnalysis.WallSolver, ByRef sample As SoilModule.SoilSample, ByRef flag As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringRecord As SptAnalysis.BoringRecord)
            'sets up the strength values for all of the soil springs
            'using the selected SPT Table

            Dim stageCount As Integer
            ' One temporary code set is created and refilled for each stage, so each SPT call sees
            ' the codes for its own stage.
            Dim tempCodes As New SoilCodeDefaults.SoilCodeSet(BinaryResources.GetInt(1))

            ' Only the UseMultipleCodes setting of stage GetInt(1) decides which code source is
            ' used for all stages.
            If section.Stages(BinaryResources.GetInt(1)).UseMultipleCodes Then
                stageCount = section.GetNumberOfStages
                For stageIndex = BinaryResources.GetInt(1) To stageCount Step BinaryResources.GetInt(0)
                    SetUp_SoilSpringStrengthsSPT(solver, boringRecord, sample, flag, projectInfo, codeSet, stageIndex)
                Next
            Else
                For stageIndex = BinaryResources.GetInt(1) To section.GetNumberOfStages Step BinaryResources.GetInt(0)
                    ' Return_TempUserCode loads this stage's user codes into tempCodes before the
                    ' call, so the order of these two lines matters.
                    section.Return_TempUserCode(stageIndex, BinaryResources.GetInt(1), tempCodes)
                    SetUp_SoilSpringStrengthsSPT(solver, boringRecord, sample, flag, projectInfo, tempCodes, stageIndex)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Applies the same guards as the SPT entry point, plus a return when sample.SoilType is 0;
        ''' it has no separate check for an empty list. It clamps CPTindex in the section, then
        ''' passes the whole sounding list to DS2.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsCPT_DS(ByRef solver As WallAnalysis.WallSolver, ByRef sample As SoilModule.SoilSample, ByRef flag As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef soundings As List(Of CptAnalysis.CptSounding), ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef borings As List(Of BoringHelpers.Boring))
            'sets up the strength values for all of the soil springs
            If soundings Is Nothing Then Exit Sub
            If section.CPTindex < BinaryResources.GetInt(1) Then Exit Sub 'no CPT Table implemented
            If sample Is Nothing Then Exit Sub
            If sample.SoilType = 0 Then Exit Sub

            ' The clamped value is stored back in section. Setup_SoilSpringStrengthsCPT later
            ' checks it again against soundings.Count.
            section.CPTindex = Math.Min(section.CPTindex, soundings.Count - BinaryResources.GetInt(0))
            SetUp_SoilSpringStrengthsCPT_DS2(solver, sample, flag, projectInfo, section, codeSet, soundings, soils, borings)
        End Sub

        ''' <summary>
        ''' Splits the CPT setup by stage in the same way as the SPT version. It also passes each
        ''' stage's own StageSettings from section.Stages.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsCPT_DS2(ByRef solver As WallAnalysis.WallSolver, ByRef sample As SoilModule.SoilSample, ByRef flag As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef soundings As List(Of CptAnalysis.CptSounding), ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef borings As List(Of BoringHelpers.Boring))
            'sets up the strength values for all of the soil springs
            'using the selected CPT Table
            Dim max As Integer

            Dim tempCodes As New SoilCodeDefaults.SoilCodeSet(BinaryResources.GetInt(1))

            If section.Stages(BinaryResources.GetInt(1)).UseMultipleCodes Then
                max = section.GetNumberOfStages
                For stageIndex = BinaryResources.GetInt(1) To max Step BinaryResources.GetInt(0)

                    Setup_SoilSpringStrengthsCPT(solver, sample, flag, projectInfo, section, codeSet, soundings, stageIndex, soils, section.Stages(stageIndex), borings)

                Next
            Else
                For stageIndex = BinaryResources.GetInt(1) To section.GetNumberOfStages Step BinaryResources.GetInt(0)
                    section.Return_TempUserCode(stageIndex, BinaryResources.GetInt(1), tempCodes)
                    Setup_SoilSpringStrengthsCPT(solver, sample, flag, projectInfo, section, tempCodes, soundings, stageIndex, soils, section.Stages(stageIndex), borings)
                Next
            End If


        End Sub
        ''' <summary>
        ''' Walks the nodes from GetInt(1) to the upper bound of RES.EL and sends each spring that
        ''' is active in this stage to the per-spring SPT routine. Active springs get the AtRestV
        ''' values of stage GetInt(1) and of this stage. Passive springs get the ResultsRa values
        ''' for the same two stages.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsSPT(ByRef solver As WallAnalysis.WallSolver, ByRef boringRecord As SptAnalysis.BoringRecord, ByRef sample As SoilModule.SoilSample, ByRef flag As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef stage As Integer)
            'sets up the strength values for all of the soil springs
            'using the selected SPT Table
            Dim nodeCount As Integer
            ' frictionMode is passed ByVal, so each spring call starts from -1 and no call can
            ' change it for the next one.
            Dim frictionMode As Integer = -1
            ' The node range comes from the bound of the elevation array, not from NodeCount().
            ' The spring arrays must cover that bound.
            nodeCount = solver.RES.EL.GetUpperBound(BinaryResources.GetInt(1))

            For node = BinaryResources.GetInt(1) To nodeCount Step BinaryResources.GetInt(0)
                If solver.ActiveSpringsA(node).IsActive(stage) Then
                    Setup_SoilSpringStrengthSPT(solver.RES.EL(node), solver.ActiveSpringsA(node), boringRecord, stage, sample, codeSet, solver.AtRestV(node, BinaryResources.GetInt(1)), flag, projectInfo, solver.AtRestV(node, stage), frictionMode)

                End If
                If solver.ActiveSpringsB(node).IsActive(stage) Then
                    Setup_SoilSpringStrengthSPT(solver.RES.EL(node), solver.ActiveSpringsB(node), boringRecord, stage, sample, codeSet, solver.AtRestV(node, BinaryResources.GetInt(1)), flag, projectInfo, solver.AtRestV(node, stage), frictionMode)

                End If
                If solver.PassiveSpringsA(node).IsActive(stage) Then
                    Setup_SoilSpringStrengthSPT(solver.RES.EL(node), solver.PassiveSpringsA(node), boringRecord, stage, sample, codeSet, solver.ResultsRa(node, BinaryResources.GetInt(1)), flag, projectInfo, solver.ResultsRa(node, stage), frictionMode)
                End If
                If solver.PassiveSpringsB(node).IsActive(stage) Then
                    Setup_SoilSpringStrengthSPT(solver.RES.EL(node), solver.PassiveSpringsB(node), boringRecord, stage, sample, codeSet, solver.ResultsRa(node, BinaryResources.GetInt(1)), flag, projectInfo, solver.ResultsRa(node, stage), frictionMode)

                End If
            Next
        End Sub
        ''' <summary>
        ''' Updates one spring for one stage in three independent steps: phi from the SPT count,
        ''' then Su for saturated undrained springs, then OCR and Ko for cohesive types. The first
        ''' step can change VoidRatio, which the second step tests, so the order matters.
        ''' </summary>
        Public Shared Sub Setup_SoilSpringStrengthSPT(ByRef elevation As Double, ByRef spring As SoilMath.SoilData2, ByRef boringRecord As SptAnalysis.BoringRecord, ByRef stage As Integer, ByRef sample As SoilModule.SoilSample, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef initialValue As Double, ByRef flag As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef stageValue As Double, ByVal frictionMode As Integer)
            ' Depth is measured down from the record's top elevation. For example, TopEL 100 and a
            ' node at 92.5 give a depth of 7.5.
            Dim depth As Double = boringRecord.TopEL - elevation
            Dim soil As EarthPressure.SoilLayer2
            Dim su, adjustmentValue, ocrValue, secondaryValue As Double
            Dim frictionFormula As FormulaFormatting.FractionBuilder
            Dim strengthFormula As FormulaFormatting.FractionBuilder
            Dim adjustmentIndex As Integer
            Dim cohesion As Double

            ' The friction step runs only when the sample's SPT count is above GetInt(1).
            If sample.SptCount > BinaryResources.GetInt(1) Then
                'apply phi from SPT N
                soil = New EarthPressure.SoilLayer2(CBool(BinaryResources.GetInt(1)))
                ' A temporary layer carries the spring's soil type and its current phi, read from
                ' VoidRatio, into the record's friction lookup.
                soil.SoilType = spring.SoilType(stage)
                soil.FrictionAngle = spring.VoidRatio(stage)
                frictionFormula = New FormulaFormatting.FractionBuilder
                ' The returned friction angle replaces VoidRatio for this stage. adjustmentValue
                ' is read after the call and passed on to the mudstone cohesion routine.
                spring.VoidRatio(stage) = boringRecord.SetFrictionAtElevation(depth, soil, initialValue, codeSet, sample.SptCount, flag, projectInfo, frictionFormula, su, secondaryValue, adjustmentValue, frictionMode)
                cohesion = soil.Cohesion
                ' Assigning the Double to an Integer rounds to the nearest whole number, with .5
                ' going to the even neighbour. For example, 2.5 becomes 2 and 3.5 becomes 4.
                adjustmentIndex = adjustmentValue
                SptAnalysis.BoringRecord.SetEffectiveCohesionMudstonesEtc(soil, adjustmentIndex, projectInfo, codeSet, cohesion)
                adjustmentValue = adjustmentIndex
            End If
            'apply su from SPT N
            If sample.IsSaturated Then
                ' Su is taken from the SPT record only for type GetInt(0) springs whose VoidRatio
                ' exactly equals GetDouble(8), the phi value SetRightSideSprings writes in
                ' undrained modes 1 and 2.
                If spring.SoilType(stage) = BinaryResources.GetInt(0) Then
                    If spring.VoidRatio(stage) = BinaryResources.GetDouble(8) Then
                        soil = New EarthPressure.SoilLayer2(CBool(BinaryResources.GetInt(1)))
                        soil.SoilType = spring.SoilType(stage)
                        soil.FrictionAngle = spring.VoidRatio(stage)
                        soil.Cohesion = spring.Cohesion(stage)
                        strengthFormula = New FormulaFormatting.FractionBuilder
                        ' The returned undrained strength replaces this stage's cohesion.
                        spring.Cohesion(stage) = boringRecord.SetUndrainedStrengthAtElevation(depth, soil, initialValue, codeSet, strengthFormula, projectInfo)
                    End If

                End If
            End If
            'apply OCR from SPT N
            If sample.IsCohesive Then
                ' The OCR step applies to spring types GetInt(1), GetInt(2) and GetInt(3) when the
                ' sample is cohesive.
                If spring.SoilType(stage) = BinaryResources.GetInt(1) Or spring.SoilType(stage) = BinaryResources.GetInt(2) Or spring.SoilType(stage) = BinaryResources.GetInt(3) Then
                    soil = New EarthPressure.SoilLayer2(CBool(BinaryResources.GetInt(1)))
                    soil.SoilType = spring.SoilType(stage)
                    soil.FrictionAngle = spring.VoidRatio(stage)
                    soil.Cohesion = spring.Cohesion(stage)
                    soil.OCR = spring.OCR(stage)
                    strengthFormula = New FormulaFormatting.FractionBuilder
                    ' OCR is written at this stage's index. The Ko line reads OCR(GetInt(1)), so
                    ' the new value feeds Ko only when stage equals GetInt(1).
                    spring.OCR(stage) = boringRecord.SetOCRatElevation(depth, soil, initialValue, ocrValue, stageValue, projectInfo)
                    ' Ko is recomputed from that OCR and from the friction angle held in
                    ' VoidRatio, which may already have been replaced by the SPT step above.
                    spring.Ko(stage) = EarthPressure.Ko_MayneKullhawy_1982_Sands(spring.OCR(BinaryResources.GetInt(1)), soil.FrictionAngle, CBool(BinaryResources.GetInt(0)))
                End If
            End If

        End Sub

        ''' <summary>
        ''' Returns when no CPT table is selected, soundings is missing, or CPTindex is past the end
        ''' of the list. Otherwise it takes the top elevation of the section's boring and runs the
        ''' node walk for this stage.
        ''' </summary>
        Public Shared Sub Setup_SoilSpringStrengthsCPT(ByRef solver As WallAnalysis.WallSolver, ByRef sample As SoilModule.SoilSample, ByRef flag As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef soundings As List(Of CptAnalysis.CptSounding), ByRef stage As Integer, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef stageSettings As StageListHelpers.StageSettings, ByRef borings As List(Of BoringHelpers.Boring))
            Dim topElevation As Double
            If section.CPTindex < BinaryResources.GetInt(1) Then Exit Sub 'no CPT Table implemented
            If soundings Is Nothing Then Exit Sub 'no CPT Table implemented
            If section.CPTindex > soundings.Count - BinaryResources.GetInt(0) Then Exit Sub
            ' The elevation of the boring's GetInt(0) layer is passed on as the reference
            ' elevation for every spring in this stage.
            topElevation = borings(section.BoringIndex).Layers(BinaryResources.GetInt(0)).EL
            SetUp_SoilSpringStrengthsCPTbase(solver, soundings(section.CPTindex), sample, flag, projectInfo, codeSet, stage, topElevation, soils, stageSettings)
        End Sub

        ''' <summary>
        ''' Mirrors the SPT node walk: for each node up to the bound of RES.EL, each active spring
        ''' goes to the CPT per-spring routine. Active springs get the AtRestV values of stage
        ''' GetInt(1) and of this stage, and passive springs get the matching ResultsRa values. The
        ''' reference elevation, soil list and stage settings are passed through.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsCPTbase(ByRef solver As WallAnalysis.WallSolver, ByRef sounding As CptAnalysis.CptSounding, ByRef sample As SoilModule.SoilSample, ByRef flag As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef stage As Integer, ByRef topElevation As Double, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef stageSettings As StageListHelpers.StageSettings)
            'sets up the strength values for all of the soil springs
            'using the selected CPT Table
            Dim nodeCount As Integer

            ' As in the SPT walk, the node range comes from the elevation array bound, so the four
            ' spring arrays must reach that index.
            nodeCount = solver.RES.EL.GetUpperBound(BinaryResources.GetInt(1))

            Dim node As Integer

            For node = BinaryResources.GetInt(1) To nodeCount Step BinaryResources.GetInt(0)
                ' Each of the four spring sets is checked for this stage on its own, so a node can
                ' update anywhere from none to all four springs.
                If solver.ActiveSpringsA(node).IsActive(stage) Then
                    Setup_SoilSpringStrengthCPT(topElevation, solver.RES.EL(node), solver.ActiveSpringsA(node), sounding, stage, sample, codeSet, solver.AtRestV(node, BinaryResources.GetInt(1)), flag, projectInfo, solver.AtRestV(node, stage), soils, stageSettings)
                End If

                If solver.ActiveSpringsB(node).IsActive(stage) Then
                    Setup_SoilSpringStrengthCPT(topElevation, solver.RES.EL(node), solver.ActiveSpringsB(node), sounding, stage, sample, codeSet, solver.AtRestV(node, BinaryResources.GetInt(1)), flag, projectInfo, solver.AtRestV(node, stage), soils, stageSettings)
                End If
                If solver.PassiveSpringsA(node).IsActive(stage) Then
                    Setup_SoilSpringStrengthCPT(topElevation, solver.RES.EL(node), solver.PassiveSpringsA(node), sounding, stage, sample, codeSet, solver.ResultsRa(node, BinaryResources.GetInt(1)), flag, projectInfo, solver.ResultsRa(node, stage), soils, stageSettings)
                End If
                If solver.PassiveSpringsB(node).IsActive(stage) Then
                    Setup_SoilSpringStrengthCPT(topElevation, solver.RES.EL(node), solver.PassiveSpringsB(node), sounding, stage, sample, codeSet, solver.ResultsRa(node, BinaryResources.GetInt(1)), flag, projectInfo, solver.ResultsRa(node, stage), soils, stageSettings)
                End If
            Next

        End Sub

    End Class
End Module
