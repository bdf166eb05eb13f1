' Fills the soil spring properties of the wall model for one load case, LCase, at every node of
' two spring sets, ActiveSpringsA and ActiveSpringsB, working from boring layers and soil records.
' For each node the code picks a layer, gets the soil's friction angle and cohesion, and reduces
' them by strength factors when the combination or the soil asks for it. It then applies the
' drained or undrained rule of the combination and, for some rock layers, a rock shear model, and
' writes the results into arrays indexed by LCase, so each case keeps its own slot. If Nl equals
' N0, every node takes layer N0 and both sets get the same values. Otherwise two passes walk the
' nodes in CurNode order, the first filling set B and the second set A, and match each node's
' elevation in FEMGeo.RES.EL to a layer.
Imports DeepEx.GlobalTypes
Imports DeepEx.dn2Ext
Imports DeepEx.GlobalVariables
Imports DeepEx.MathFunctions


Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' LCase selects both the per-case slot in each spring array and the combination entry in
        ''' Combination_4FEM. Soils_4Fem, indexed by a layer's SoilTypeIndex, supplies most
        ''' properties. SoilTypes_FEM supplies the friction angle in the factored branches and FRu.
        ''' Soils_XsptData.Cases(N1) holds the variation factors, and ProjectInfo gives w and z.
        ''' FEMGeo is modified in place, and Combination_FEM is only passed on.
        ''' </summary>
        Public Shared Sub SetLeftSideSprings(ByRef BoringData As BoringHelpers.Boring, ByRef LCase As Integer, ByRef FEMGeo As WallAnalysis.WallSolver, ByRef Soils_4Fem As List(Of EarthPressure.SoilLayer2), ByRef Combination_4FEM As List(Of StageListHelpers.StageSettings), ByRef Soils_XsptData As SoilCodeDefaults.SoilCodeSet, ByRef Soils_InitialSoilConditions As SummaryTableBuilder.DesignSection, ByRef SoilTypes_FEM As List(Of EarthPressure.SoilLayer2), ByRef Combination_FEM As List(Of ProfileStore.Profile))

            ' Friction angle an undrained layer takes (phi = 0, as SoilSpringSetup.127 sets it).
            Const U As Double = 0
            ' Nl chooses the path below and caps the layer index, so BoringData.Layers is read at
            ' indices from N0 up to Nl.
            Dim Nl As Integer = BoringData.Nlayers
            Dim CurNode As Integer

            ' Dividing by S_pi multiplies by w. With w = 2, S_pi = 0.5, and a cohesion of 15
            ' becomes 30. A w of 0 makes S_pi infinite, so every value divided by it becomes 0.
            Dim S_pi As Double = 1.0 / Soils_InitialSoilConditions.ProjectInfo.w
            ' K only scales kReese when Stiffness is computed.
            Dim K As Double = Soils_InitialSoilConditions.ProjectInfo.z ^ N2

            Dim MaxNumberOfInternalNodes As Integer
            Dim iLayer As Integer

            Dim tmpS_Cs_Ph As Double, tmpF_Phi As Double
            Dim tmpF_Cohesion As Double
            Dim tmpDradianAngles As Double
            Dim F_CheckSoilProperty_byLayer As Boolean
            Dim F_UsDraindedParameters As Boolean, F_UsDraindedParameters_LU As Boolean, F_UsDraindedParameters_RU As Boolean
            Dim tmpG_sg_qe As Double

            ' A negative Nl matches neither Case below, so no spring is written.
            MaxNumberOfInternalNodes = Nl
            iLayer = N0

            If Soils_InitialSoilConditions.SuProfileTags.Count > N1 Then
                F_CheckSoilProperty_byLayer = CBool(0 = 1)
            End If

            Select Case MaxNumberOfInternalNodes
                ' Single-layer path: every node takes layer N0, since iLayer never moves in this
                ' loop.
                Case N0

                    Try
                        ' Both spring sets get the same values at each node, and LayerIds is fixed
                        ' at N0 because there is no layer search.
                        For CurNode = N1 To FEMGeo.NodeCount

                            FEMGeo.ActiveSpringsA(CurNode).SoilIndex(LCase) = BoringData.Layers(iLayer).SoilTypeIndex
                            FEMGeo.ActiveSpringsB(CurNode).SoilIndex(LCase) = BoringData.Layers(iLayer).SoilTypeIndex

                            FEMGeo.ActiveSpringsA(CurNode).LayerIds(LCase) = N0
                            FEMGeo.ActiveSpringsB(CurNode).LayerIds(LCase) = N0

                            ' Non-N0 soil types are always marked drained. Type N0 copies the
                            ' soil's IsUndrained value as it stands.
                            If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).SoilType <> N0 Then
                                FEMGeo.ActiveSpringsA(CurNode).IsDrained(LCase) = CBool(1 = 1)
                                FEMGeo.ActiveSpringsB(CurNode).IsDrained(LCase) = CBool(1 = 1)
                            Else
                                FEMGeo.ActiveSpringsA(CurNode).IsDrained(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).IsUndrained
                                FEMGeo.ActiveSpringsB(CurNode).IsDrained(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).IsUndrained
                            End If

                            ' The factors are reset to 1 at each node, so when no factor branch
                            ' runs, the later divisions by tmpF_Cohesion and tmpS_Cs_Ph leave
                            ' values unchanged. tmpG_sg_qe starts as cohesion times w.
                            tmpF_Cohesion = 1.0F : tmpS_Cs_Ph = 1.0F
                            tmpF_Phi = 1.0F
                            tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).Cohesion / S_pi

                            ' Code-default factors come from the combination's code column and
                            ' case. The friction angle is reduced in tangent space: atan(tan(phi)
                            ' / F_Fr). For phi = 30 degrees and F_Fr = 1.25 this gives atan(0.5774
                            ' / 1.25) = atan(0.4619), which is about 0.4327 rad (24.8 degrees).
                            If Combination_4FEM(LCase).SoilCode_Use And Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UseInVariation And CBool(Combination_4FEM(LCase).UseMultipleCodes) = 1 Then
                                tmpS_Cs_Ph = SoilCodeDefaults.Columns(Combination_4FEM(LCase).SoilCode_Index).Cases(Combination_4FEM(LCase).SoilCode_Case).F_Su
                                tmpF_Cohesion = SoilCodeDefaults.Columns(Combination_4FEM(LCase).SoilCode_Index).Cases(Combination_4FEM(LCase).SoilCode_Case).F_C
                                tmpF_Phi = SoilCodeDefaults.Columns(Combination_4FEM(LCase).SoilCode_Index).Cases(Combination_4FEM(LCase).SoilCode_Case).F_Fr
                                tmpDradianAngles = System.Math.Atan(System.Math.Tan(SoilTypes_FEM(BoringData.Layers(iLayer).SoilTypeIndex).FrictionAngle * Math.PI / N180) / tmpF_Phi)
                            ElseIf Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UseInVariation And Combination_4FEM(LCase).UseMultipleCodes Then

                                ' Variation factors come from the first case of Soils_XsptData,
                                ' with the same tangent reduction of the angle taken from
                                ' SoilTypes_FEM.
                                tmpS_Cs_Ph = Soils_XsptData.Cases(N1).F_Su
                                tmpF_Cohesion = Soils_XsptData.Cases(N1).F_C
                                tmpF_Phi = Soils_XsptData.Cases(N1).F_Fr
                                tmpDradianAngles = System.Math.Atan(System.Math.Tan(SoilTypes_FEM(BoringData.Layers(iLayer).SoilTypeIndex).FrictionAngle * Math.PI / N180) / tmpF_Phi)
                            Else
                                ' Unfactored path: the angle comes from Soils_4Fem and is only
                                ' converted to radians, and the cohesion is reset to the same
                                ' w-scaled baseline.
                                tmpDradianAngles = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).FrictionAngle * Math.PI / N180
                                tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).Cohesion / S_pi
                            End If

                            ' For type N0 soils the combination's UndrainedAnalysis mode decides
                            ' which strength parameters are used. Other types go straight to the
                            ' cohesion factor below.
                            If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).SoilType = N0 Then

                                FEMGeo.ActiveSpringsA(CurNode).SoilType(LCase) = N0
                                FEMGeo.ActiveSpringsB(CurNode).SoilType(LCase) = N0

                                Select Case Combination_4FEM(LCase).UndrainedAnalysis
                                    Case N0 'Drained Analysis
                                        ' Drained mode divides the w-scaled cohesion by the
                                        ' cohesion factor. With 20 and F_C = 1.25 the result is
                                        ' 16.
                                        tmpG_sg_qe /= tmpF_Cohesion
                                    Case N1 'Undrained Using initial Su
                                        tmpDradianAngles = U
                                        ' The cohesion is replaced by undrained strength times w,
                                        ' divided by the Su factor. With Su = 50, w = 1 and F_Su =
                                        ' 1.4 this gives 35.71, and the friction angle becomes U.
                                        tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UndrainedShearStrength / (tmpS_Cs_Ph * S_pi)
                                        F_UsDraindedParameters = CBool(N0 = 1)
                                    Case N2
                                        ' In mode N2 only layers flagged IsUndrained switch to Su
                                        ' with angle U. Other N0 layers keep the reduced angle and
                                        ' a cohesion that is not divided by F_C.
                                        If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).IsUndrained = CBool(1 = 1) Then
                                            tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UndrainedShearStrength / (tmpS_Cs_Ph * S_pi)
                                            tmpDradianAngles = U
                                            F_UsDraindedParameters = CBool(N0 = 1)
                                        End If
                                    Case N3
                                        ' Mode N3 keeps a friction angle but takes it from FRu and
                                        ' reduces it by the Su factor, not F_Fr. The cohesion
                                        ' comes from Su as in mode N1.
                                        tmpDradianAngles = System.Math.Atan(System.Math.Tan(SoilTypes_FEM(BoringData.Layers(iLayer).SoilTypeIndex).FRu * Math.PI / N180) / tmpS_Cs_Ph)
                                        tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UndrainedShearStrength / (tmpS_Cs_Ph * S_pi)
                                    ' Any other mode leaves the angle and cohesion as computed
                                    ' above, without the F_C division.
                                    Case Else
                                End Select

                            Else
                                ' Every non-N0 soil type has its cohesion divided by the cohesion
                                ' factor.
                                tmpG_sg_qe /= tmpF_Cohesion
                            End If

                            ' Soil type N16 with a rock strength model above N1 is passed to the
                            ' rock shear model with the node's AtRestV value for this case. The
                            ' model runs after all factoring, and whatever tmpDradianAngles and
                            ' tmpG_sg_qe hold after the call is what gets stored next.
                            If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).SoilType = N16 Then
                                If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).RockStrengthModel > N1 Then
                                    RockShearModels.ShearStrength.SetFrictionAndCohesion(Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex), FEMGeo.AtRestV(CurNode, LCase), tmpS_Cs_Ph, tmpDradianAngles, tmpG_sg_qe)
                                End If
                            End If

                            ' VoidRatio receives the friction angle in radians and Cohesion the
                            ' scaled, factored cohesion.
                            FEMGeo.ActiveSpringsA(CurNode).SoilIndex(LCase) = BoringData.Layers(iLayer).SoilTypeIndex
                            FEMGeo.ActiveSpringsA(CurNode).VoidRatio(LCase) = tmpDradianAngles
                            FEMGeo.ActiveSpringsA(CurNode).Cohesion(LCase) = tmpG_sg_qe

                            FEMGeo.ActiveSpringsB(CurNode).VoidRatio(LCase) = tmpDradianAngles
                            FEMGeo.ActiveSpringsB(CurNode).Cohesion(LCase) = tmpG_sg_qe
                            ' Bond is the soil's concrete-wall bond, unscaled, and is the same for
                            ' both sets.
                            FEMGeo.ActiveSpringsB(CurNode).Bond(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).BondConcreteWalls
                            FEMGeo.ActiveSpringsA(CurNode).Bond(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).BondConcreteWalls

                            '*******************
                            'soil spring parameters inplcase se igualan mas tarde
                            FEMGeo.ActiveSpringsA(CurNode).FrictionAngle(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UnitWeightTotal / S_pi
                            ' FrictionAngle, on the line above, receives total unit weight times
                            ' w, and UnitWeight receives dry unit weight times w.
                            FEMGeo.ActiveSpringsA(CurNode).UnitWeight(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UnitWeightDry / S_pi
                            ' The soil's e50 is stored divided by N100.
                            FEMGeo.ActiveSpringsA(CurNode).e50(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).e50 / N100
                            ' Stiffness is kReese times w times K, with K from ProjectInfo.z.
                            FEMGeo.ActiveSpringsA(CurNode).Stiffness(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).kReese / S_pi * K
                            FEMGeo.ActiveSpringsA(CurNode).OCR(N1) = BoringData.Layers(iLayer).OCR
                            ' Ko is taken from the boring layer, not from the soil record.
                            FEMGeo.ActiveSpringsA(CurNode).Ko(LCase) = BoringData.Layers(iLayer).Ko

                            If F_CheckSoilProperty_byLayer Then
                                If F_UsDraindedParameters Then
                                    UnitConversions.AdjustForSoilSpringSuProfiles(FEMGeo.ActiveSpringsA(CurNode), Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex), BoringData.Layers(iLayer).SoilTypeIndex, LCase, BoringData, Soils_InitialSoilConditions, FEMGeo.RES.EL(CurNode), Combination_FEM, tmpS_Cs_Ph)
                                End If
                            End If

                            FEMGeo.ActiveSpringsB(CurNode).SoilIndex(LCase) = BoringData.Layers(iLayer).SoilTypeIndex

                            ' Set B takes set A's FrictionAngle, UnitWeight, e50, Stiffness and Ko
                            ' arrays whole, so these lines must stay after set A is filled above.
                            FEMGeo.ActiveSpringsB(CurNode).FrictionAngle = FEMGeo.ActiveSpringsA(CurNode).FrictionAngle
                            FEMGeo.ActiveSpringsB(CurNode).UnitWeight = FEMGeo.ActiveSpringsA(CurNode).UnitWeight
                            FEMGeo.ActiveSpringsB(CurNode).e50 = FEMGeo.ActiveSpringsA(CurNode).e50
                            FEMGeo.ActiveSpringsB(CurNode).Stiffness = FEMGeo.ActiveSpringsA(CurNode).Stiffness
                            FEMGeo.ActiveSpringsB(CurNode).OCR(N1) = BoringData.Layers(iLayer).OCR
                            FEMGeo.ActiveSpringsB(CurNode).Ko = FEMGeo.ActiveSpringsA(CurNode).Ko

                            '*******************

                            FEMGeo.PressureAu(CurNode) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).PoissonRatio
                            ' The soil's Poisson ratio goes into both PressureAu, on the line
                            ' above, and PressureAv in this single-layer path.
                            FEMGeo.PressureAv(CurNode) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).PoissonRatio

                            '**************************

                            FEMGeo.ActiveSpringsA(CurNode).Depth = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).InterfaceFriction
                            ' Depth, on the line above, and this line store the soil's
                            ' InterfaceFriction. Depth has no LCase index, so the value from the
                            ' last case written stays.
                            FEMGeo.ActiveSpringsB(CurNode).Depth = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).InterfaceFriction

                            ' Kx receives ShearStiffnessZ in the per-case slot.
                            FEMGeo.ActiveSpringsA(CurNode).Kx(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).ShearStiffnessZ
                            FEMGeo.ActiveSpringsB(CurNode).Kx(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).ShearStiffnessZ
                            '**************************

                        Next CurNode

                    Catch ex As Exception
                        ' An exception stops the loop at the failing node, and earlier nodes keep
                        ' their values. Only this path shows a message; the multi-layer path has
                        ' no handler, so its errors reach the caller.
                        MsgBox(ex.ToString, vbExclamation, ReportModule.SelectConfigTextByIndex(904))
                    End Try

                    '*************************************************************
                Case Is > N0

                    ' Multi-layer path, first pass: fills set B by walking layers alongside the
                    ' nodes.
                    iLayer = N0

                    For CurNode = N1 To FEMGeo.NodeCount

                        ' iLayer moves forward at most one layer per node, and only while a next
                        ' layer exists. Node elevations must therefore fall as CurNode rises, or a
                        ' layer can be skipped late. Here a node at the next layer's EL already
                        ' belongs to that layer (<=).
                        If (iLayer + N1) <= Nl Then
                            If FEMGeo.RES.EL(CurNode) <= BoringData.Layers(iLayer + N1).EL Then
                                iLayer = iLayer + N1
                            End If
                        End If

                        ' Keeps iLayer within Nl so Layers is never read past the last layer.
                        iLayer = Math.Min(iLayer, Nl)

                        '**********************************************************************************************
                        If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).SoilType = N0 Then
                            FEMGeo.ActiveSpringsB(CurNode).IsDrained(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).IsUndrained
                        End If
                        '**********************************************************************************************

                        FEMGeo.ActiveSpringsB(CurNode).SoilIndex(LCase) = BoringData.Layers(iLayer).SoilTypeIndex
                        ' Unlike the single-layer path, LayerIds records the matched layer index.
                        FEMGeo.ActiveSpringsB(CurNode).LayerIds(LCase) = iLayer

                        ' The factors are reset per node, as in the single-layer path, so an
                        ' unfactored node is not affected by the previous node's factors.
                        tmpF_Cohesion = 1.0F : tmpS_Cs_Ph = 1.0F
                        tmpF_Phi = 1.0F
                        tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).Cohesion / S_pi

                        ' Same three-way choice as before: code-default factors, then variation
                        ' factors, then no factors with Soils_4Fem's angle.
                        If Combination_4FEM(LCase).SoilCode_Use And Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UseInVariation And CBool(Combination_4FEM(LCase).UseMultipleCodes) = 1 Then
                            tmpS_Cs_Ph = SoilCodeDefaults.Columns(Combination_4FEM(LCase).SoilCode_Index).Cases(Combination_4FEM(LCase).SoilCode_Case).F_Su
                            tmpF_Cohesion = SoilCodeDefaults.Columns(Combination_4FEM(LCase).SoilCode_Index).Cases(Combination_4FEM(LCase).SoilCode_Case).F_C
                            tmpF_Phi = SoilCodeDefaults.Columns(Combination_4FEM(LCase).SoilCode_Index).Cases(Combination_4FEM(LCase).SoilCode_Case).F_Fr
                            tmpDradianAngles = System.Math.Atan(System.Math.Tan(SoilTypes_FEM(BoringData.Layers(iLayer).SoilTypeIndex).FrictionAngle * Math.PI / N180) / tmpF_Phi)
                        ElseIf Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UseInVariation And Combination_4FEM(LCase).UseMultipleCodes Then
                            tmpS_Cs_Ph = Soils_XsptData.Cases(N1).F_Su
                            tmpF_Cohesion = Soils_XsptData.Cases(N1).F_C
                            tmpF_Phi = Soils_XsptData.Cases(N1).F_Fr
                            tmpDradianAngles = System.Math.Atan(System.Math.Tan(SoilTypes_FEM(BoringData.Layers(iLayer).SoilTypeIndex).FrictionAngle * Math.PI / N180) / tmpF_Phi)
                        Else
                            tmpDradianAngles = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).FrictionAngle * Math.PI / N180
                            tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).Cohesion / S_pi
                        End If


                        ' The undrained rules match the single-layer path, but only set B's
                        ' SoilType is marked here.
                        If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).SoilType = N0 Then
                            FEMGeo.ActiveSpringsB(CurNode).SoilType(LCase) = N0
                            Select Case Combination_4FEM(LCase).UndrainedAnalysis
                                Case N0 'Drained Analysis
                                    tmpG_sg_qe /= tmpF_Cohesion
                                Case N1 'Undrained Using initial Su
                                    tmpDradianAngles = U
                                    tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UndrainedShearStrength / (tmpS_Cs_Ph * S_pi)
                                    F_UsDraindedParameters_LU = CBool(N0 = 1)
                                Case N2
                                    If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).IsUndrained = CBool(1 = 1) Then
                                        tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UndrainedShearStrength / (tmpS_Cs_Ph * S_pi)
                                        tmpDradianAngles = U
                                        F_UsDraindedParameters_LU = CBool(N0 = 1)
                                    End If
                                Case N3
                                    tmpDradianAngles = System.Math.Atan(System.Math.Tan(SoilTypes_FEM(BoringData.Layers(iLayer).SoilTypeIndex).FRu * Math.PI / N180) / tmpS_Cs_Ph)
                                    tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UndrainedShearStrength / (tmpS_Cs_Ph * S_pi)
                                Case Else
                            End Select
                        Else
                            ' Non-N0 soils divide cohesion by F_C, as in the single-layer path.
                            tmpG_sg_qe /= tmpF_Cohesion
                        End If

                        ' The rock shear model adjusts the angle and cohesion before they are
                        ' stored into set B.
                        If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).SoilType = N16 Then
                            If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).RockStrengthModel > N1 Then
                                RockShearModels.ShearStrength.SetFrictionAndCohesion(Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex), FEMGeo.AtRestV(CurNode, LCase), tmpS_Cs_Ph, tmpDradianAngles, tmpG_sg_qe)
                            End If
                        End If

                        ' In this pass only set B receives the angle, cohesion and bond.
                        FEMGeo.ActiveSpringsB(CurNode).VoidRatio(LCase) = tmpDradianAngles
                        FEMGeo.ActiveSpringsB(CurNode).Cohesion(LCase) = tmpG_sg_qe
                        FEMGeo.ActiveSpringsB(CurNode).Bond(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).BondConcreteWalls

                        '*******************
                        FEMGeo.ActiveSpringsB(CurNode).SoilIndex(LCase) = BoringData.Layers(iLayer).SoilTypeIndex

                        ' The per-case property scaling for set B matches the single-layer path:
                        ' unit weights times w, e50 divided by N100, and kReese times w times K.
                        FEMGeo.ActiveSpringsB(CurNode).FrictionAngle(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UnitWeightTotal / S_pi
                        FEMGeo.ActiveSpringsB(CurNode).UnitWeight(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UnitWeightDry / S_pi
                        FEMGeo.ActiveSpringsB(CurNode).e50(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).e50 / N100
                        FEMGeo.ActiveSpringsB(CurNode).Stiffness(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).kReese / S_pi * K
                        FEMGeo.ActiveSpringsB(CurNode).OCR(N1) = BoringData.Layers(iLayer).OCR

                        FEMGeo.ActiveSpringsB(CurNode).Ko(LCase) = BoringData.Layers(iLayer).Ko
                        ' Depth has no per-case index, so each case overwrites it.
                        FEMGeo.ActiveSpringsB(CurNode).Depth = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).InterfaceFriction
                        FEMGeo.ActiveSpringsB(CurNode).Kx(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).ShearStiffnessZ
                        ' Only PressureAv is set in this pass. The set A pass below writes no
                        ' PressureAu.
                        FEMGeo.PressureAv(CurNode) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).PoissonRatio

                        If F_CheckSoilProperty_byLayer Then
                            If F_UsDraindedParameters_LU Then
                                UnitConversions.AdjustForSoilSpringSuProfiles(FEMGeo.ActiveSpringsB(CurNode), Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex), BoringData.Layers(iLayer).SoilTypeIndex, LCase, BoringData, Soils_InitialSoilConditions, FEMGeo.RES.EL(CurNode), Combination_FEM, tmpS_Cs_Ph)
                            End If
                        End If

                    Next CurNode

                    ''''''''''''''''''''''''''''''  Fin calculo capas activas '''''''''''''''''''''''''''''''''''''''''''''''
                    '''''''''''''''''''''''''''''  Soil spring parameters ''''''''''''''''''''''''''''''''''''''''''''''''''''

                    iLayer = N0

                    ' Second pass: fills set A with its own layer walk, starting again from layer
                    ' N0.
                    For CurNode = N1 To FEMGeo.NodeCount

                        If (iLayer + N1) <= Nl Then
                            ' A strict < is used here, so a node exactly at a layer boundary stays
                            ' in the upper layer for set A. For example, with Layers(1).EL = -5, a
                            ' node at -5 uses layer 1 in set B but layer 0 in set A.
                            If FEMGeo.RES.EL(CurNode) < BoringData.Layers(iLayer + N1).EL Then
                                iLayer = iLayer + N1
                            End If
                        End If

                        ' Clamped for the same reason as in the set B pass.
                        iLayer = Math.Min(iLayer, Nl)

                        FEMGeo.ActiveSpringsA(CurNode).SoilIndex(LCase) = BoringData.Layers(iLayer).SoilTypeIndex
                        FEMGeo.ActiveSpringsA(CurNode).LayerIds(LCase) = iLayer
                        ' Non-N0 soils are marked drained, and type N0 copies IsUndrained, as in
                        ' the single-layer path.
                        If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).SoilType <> N0 Then
                            FEMGeo.ActiveSpringsA(CurNode).IsDrained(LCase) = CBool(1 = 1)
                        Else
                            FEMGeo.ActiveSpringsA(CurNode).IsDrained(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).IsUndrained
                        End If

                        ' The factors are reset to 1 before the factor choice for this node.
                        tmpF_Cohesion = 1.0F : tmpS_Cs_Ph = 1.0F
                        tmpF_Phi = 1.0F
                        tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).Cohesion / S_pi

                        ' Factor choice and angle reduction are the same as in the set B pass, so
                        ' a change to one pass usually needs the same change in the other two.
                        If Combination_4FEM(LCase).SoilCode_Use And Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UseInVariation And CBool(Combination_4FEM(LCase).UseMultipleCodes) = 1 Then
                            tmpS_Cs_Ph = SoilCodeDefaults.Columns(Combination_4FEM(LCase).SoilCode_Index).Cases(Combination_4FEM(LCase).SoilCode_Case).F_Su
                            tmpF_Cohesion = SoilCodeDefaults.Columns(Combination_4FEM(LCase).SoilCode_Index).Cases(Combination_4FEM(LCase).SoilCode_Case).F_C
                            tmpF_Phi = SoilCodeDefaults.Columns(Combination_4FEM(LCase).SoilCode_Index).Cases(Combination_4FEM(LCase).SoilCode_Case).F_Fr
                            tmpDradianAngles = System.Math.Atan(System.Math.Tan(SoilTypes_FEM(BoringData.Layers(iLayer).SoilTypeIndex).FrictionAngle * Math.PI / N180) / tmpF_Phi)
                        ElseIf Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UseInVariation And Combination_4FEM(LCase).UseMultipleCodes Then
                            tmpS_Cs_Ph = Soils_XsptData.Cases(N1).F_Su
                            tmpF_Cohesion = Soils_XsptData.Cases(N1).F_C
                            tmpF_Phi = Soils_XsptData.Cases(N1).F_Fr
                            tmpDradianAngles = System.Math.Atan(System.Math.Tan(SoilTypes_FEM(BoringData.Layers(iLayer).SoilTypeIndex).FrictionAngle * Math.PI / N180) / tmpF_Phi)
                        Else
                            tmpDradianAngles = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).FrictionAngle * Math.PI / N180
                            tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).Cohesion / S_pi
                        End If

                        ' Undrained handling for set A, using its own flag
                        ' F_UsDraindedParameters_RU.
                        If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).SoilType = N0 Then
                            FEMGeo.ActiveSpringsA(CurNode).SoilType(LCase) = N0
                            Select Case Combination_4FEM(LCase).UndrainedAnalysis
                                Case N0 'Drained Analysis
                                    tmpG_sg_qe /= tmpF_Cohesion
                                Case N1 'Undrained Using initial Su
                                    tmpDradianAngles = U
                                    tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UndrainedShearStrength / (tmpS_Cs_Ph * S_pi)
                                    F_UsDraindedParameters_RU = CBool(N0 = 1)
                                Case N2
                                    If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).IsUndrained = CBool(1 = 1) Then
                                        tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UndrainedShearStrength / (tmpS_Cs_Ph * S_pi)
                                        tmpDradianAngles = U
                                        F_UsDraindedParameters_RU = CBool(N0 = 1)
                                    End If
                                Case N3
                                    tmpDradianAngles = System.Math.Atan(System.Math.Tan(SoilTypes_FEM(BoringData.Layers(iLayer).SoilTypeIndex).FRu * Math.PI / N180) / tmpS_Cs_Ph)
                                    tmpG_sg_qe = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UndrainedShearStrength / (tmpS_Cs_Ph * S_pi)
                                Case Else
                            End Select
                        Else
                            ' Cohesion divided by the cohesion factor for non-N0 soils.
                            tmpG_sg_qe /= tmpF_Cohesion
                        End If

                        ' Rock layers get the same shear-model adjustment as in set B, using
                        ' AtRestV at this node and case.
                        If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).SoilType = N16 Then
                            If Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).RockStrengthModel > N1 Then
                                RockShearModels.ShearStrength.SetFrictionAndCohesion(Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex), FEMGeo.AtRestV(CurNode, LCase), tmpS_Cs_Ph, tmpDradianAngles, tmpG_sg_qe)
                            End If
                        End If

                        ' Set A's angle and cohesion are written only in this pass. Set B's values
                        ' from the first pass are not touched.
                        FEMGeo.ActiveSpringsA(CurNode).VoidRatio(LCase) = tmpDradianAngles
                        FEMGeo.ActiveSpringsA(CurNode).Cohesion(LCase) = tmpG_sg_qe
                        FEMGeo.ActiveSpringsA(CurNode).Bond(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).BondConcreteWalls

                        '*******************
                        FEMGeo.ActiveSpringsA(CurNode).SoilIndex(LCase) = BoringData.Layers(iLayer).SoilTypeIndex

                        ' Set A's per-case properties use the same w, N100 and K scaling as set B.
                        FEMGeo.ActiveSpringsA(CurNode).FrictionAngle(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UnitWeightTotal / S_pi
                        FEMGeo.ActiveSpringsA(CurNode).UnitWeight(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).UnitWeightDry / S_pi
                        FEMGeo.ActiveSpringsA(CurNode).e50(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).e50 / N100
                        FEMGeo.ActiveSpringsA(CurNode).Stiffness(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).kReese / S_pi * K
                        FEMGeo.ActiveSpringsA(CurNode).OCR(N1) = BoringData.Layers(iLayer).OCR

                        FEMGeo.ActiveSpringsA(CurNode).Ko(LCase) = BoringData.Layers(iLayer).Ko
                        ' InterfaceFriction goes into Depth without a case index, so the latest
                        ' case wins.
                        FEMGeo.ActiveSpringsA(CurNode).Depth = Soils_4Fem((BoringData.Layers(iLayer).SoilTypeIndex)).InterfaceFriction
                        FEMGeo.ActiveSpringsA(CurNode).Kx(LCase) = Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex).ShearStiffnessZ

                        If F_CheckSoilProperty_byLayer Then
                            If F_UsDraindedParameters_RU Then
                                UnitConversions.AdjustForSoilSpringSuProfiles(FEMGeo.ActiveSpringsA(CurNode), Soils_4Fem(BoringData.Layers(iLayer).SoilTypeIndex), BoringData.Layers(iLayer).SoilTypeIndex, LCase, BoringData, Soils_InitialSoilConditions, FEMGeo.RES.EL(CurNode), Combination_FEM, tmpS_Cs_Ph)
                            End If
                        End If
                    Next CurNode
            End Select

        End Sub

    End Class

End Module
