' Fills the per-stage soil properties of the four springs at each wall node of a WallSolver
' (active and passive, on sides A and B) from the boring's layers, then sets which springs are
' active and which lie above the water level. For each node it finds the layer holding the node's
' elevation and derives a friction angle and cohesion from that layer's soil parameters, with
' optional reduction factors from a soil code set. For cohesive soils it also applies the chosen
' undrained treatment, then writes those values into the springs along with unit weights,
' stiffnesses and Ko. A single-layer profile gives all four springs the same values, while a
' multi-layer profile walks the layers twice: once for the B springs and once for the A springs. A
' final loop compares each node's elevation with a surface elevation and with the water levels at
' the wall's x position to set the IsActive and v flags.
Partial Module SoilSpringSetup

    Partial Class MseCalculator

        ' Soil type 0 is the cohesive one, and StageSettings.UndrainedAnalysis runs 0 to 3, as the
        ' side-spring set-up (SetLeftSideSprings) reads them.
        Private Enum SoilTypeEnum
            _Cohesive = 0
        End Enum
        ''' <summary>
        ''' The value written into each spring's SoilType slot when the layer is cohesive;
        ''' non-cohesive layers leave that slot untouched here.
        ''' </summary>
        Private Enum CSoilType
            Cohesive = 0
        End Enum
        ''' <summary>
        ''' Only consulted for cohesive layers. There is no Case Else, so a value outside 0 to 3
        ''' leaves c and phi as the drained branch produced them, without the division by g.
        ''' </summary>
        Private Enum UndrainedAnalysis_Types
            No_Friction_Angle_Phi_Zero = 0
            All_Soils_are_Undrained = 1
            Only_Undrained_Soil_Layers = 2
            Combination = 3
        End Enum

        ''' <summary>
        ''' Strength values go into index S, which equals stage, while the activation and water
        ''' flags at the end go into index S after it is reassigned from designSection.SoilChanges.
        ''' All arguments are ByRef, but only ss has its members written; the other arguments are
        ''' only read.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsOneStage_BASE(ByRef stage As Integer, ByRef profile As BoringHelpers.Boring, ByRef ss As WallAnalysis.WallSolver, ByRef DOMAIN_Spring As StageListHelpers.StageSettings, ByRef options As FlowBoundaryHelpers.AnalysisOptions, ByRef soilParams As List(Of EarthPressure.SoilLayer2), ByRef GlobalStage As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef profileSectionIndex As Integer, ByRef wall As WallAnalysis.RetainingWall, ByRef Soils_Deformation As List(Of EarthPressure.SoilLayer2))

            Dim S As Integer
            Dim n As Integer = profile.Nlayers()
            S = stage

            Dim g As Double = 1
            Dim A As Double = 1
            Dim Ksp As Double = 1
            Dim phi As Double
            Dim c As Double

            Dim Xsw As Double
            Dim Xe As Double

            ' Because Xsw is the reciprocal of w, each later "/ Xsw" multiplies by w. For example,
            ' w = 2 and a cohesion of 10 give c = 20.
            Xsw = 1 / designSection.ProjectInfo.w
            ' Xe is z raised to an exponent read from BinaryResources, and it multiplies only the
            ' k stiffness below.
            Xe = Math.Pow(designSection.ProjectInfo.z, BinaryResources.GetDouble(11))
            Dim z As Integer = 1

            ' Only n = 1 and n > 1 are handled. With no layers, no spring strengths are written,
            ' but the activation loop after the Select still runs.
            Select Case n

                Case 1

                    ' Only the single-layer branch is guarded. An exception stops the node loop
                    ' where it fails, so later nodes keep whatever they held, and the message box
                    ' is the only report.
                    Try

                        ' With one layer, z stays 1, so every node reads the same layer and the
                        ' loop writes identical values to each node.
                        For IP = 1 To ss.NodeCount()


                            g = 1
                            A = 1
                            Ksp = 1

                            ' This is the unfactored cohesion scaled by w. The code-factor
                            ' branches keep it and divide by g later; the plain branch recomputes
                            ' the same value.
                            c = soilParams(profile.Layers(z).SoilTypeIndex).Cohesion / Xsw

                            ' These are the code-specific factors from the chosen column and case,
                            ' and VB's And on Booleans evaluates all three tests. A scales
                            ' undrained strength, g scales cohesion, and Ksp scales the tangent of
                            ' the friction angle taken from Soils_Deformation, not from
                            ' soilParams.
                            If DOMAIN_Spring.SoilCode_Use And soilParams(profile.Layers(z).SoilTypeIndex).UseInVariation And DOMAIN_Spring.UseMultipleCodes = True Then
                                A = SoilCodeDefaults.Columns(DOMAIN_Spring.SoilCode_Index).Cases(DOMAIN_Spring.SoilCode_Case).F_Su
                                g = SoilCodeDefaults.Columns(DOMAIN_Spring.SoilCode_Index).Cases(DOMAIN_Spring.SoilCode_Case).F_C
                                Ksp = SoilCodeDefaults.Columns(DOMAIN_Spring.SoilCode_Index).Cases(DOMAIN_Spring.SoilCode_Case).F_Fr
                                ' Reduction on the tangent, converted to radians. For example, 30
                                ' degrees with Ksp = 1.25 gives tan 0.577 / 1.25 = 0.462, so phi
                                ' is about 24.8 degrees, or 0.433 rad.
                                phi = Math.Atan(Math.Tan(Soils_Deformation(profile.Layers(z).SoilTypeIndex).FrictionAngle * Math.PI / 180) / Ksp)

                            Else
                                ' When variation is on but no specific code is in use, the factors
                                ' come from case 0 of GlobalStage instead.
                                If soilParams(profile.Layers(z).SoilTypeIndex).UseInVariation And DOMAIN_Spring.UseMultipleCodes Then
                                    A = GlobalStage.Cases(0).F_Su
                                    g = GlobalStage.Cases(0).F_C
                                    Ksp = GlobalStage.Cases(0).F_Fr
                                    phi = Math.Atan(Math.Tan(Soils_Deformation(profile.Layers(z).SoilTypeIndex).FrictionAngle * Math.PI / 180) / Ksp)
                                Else
                                    ' Unfactored path: g and A stay 1, so the later divisions
                                    ' leave c unchanged, and phi is the plain angle in radians.
                                    phi = soilParams(profile.Layers(z).SoilTypeIndex).FrictionAngle * Math.PI / 180
                                    c = soilParams(profile.Layers(z).SoilTypeIndex).Cohesion / Xsw
                                End If
                            End If


                            ' nqq is forced True for non-cohesive soil, while a cohesive layer
                            ' copies its IsUndrained flag into all four springs.
                            If soilParams(profile.Layers(z).SoilTypeIndex).SoilType <> SoilTypeEnum._Cohesive Then
                                ss.ActiveSpringsA(IP).nqq(stage) = True
                                ss.PassiveSpringsA(IP).nqq(stage) = True
                                ss.ActiveSpringsB(IP).nqq(stage) = True
                                ss.PassiveSpringsB(IP).nqq(stage) = True
                            Else

                                ss.ActiveSpringsA(IP).nqq(stage) = soilParams(profile.Layers(z).SoilTypeIndex).IsUndrained
                                ss.PassiveSpringsA(IP).nqq(stage) = soilParams(profile.Layers(z).SoilTypeIndex).IsUndrained
                                ss.ActiveSpringsB(IP).nqq(stage) = soilParams(profile.Layers(z).SoilTypeIndex).IsUndrained
                                ss.PassiveSpringsB(IP).nqq(stage) = soilParams(profile.Layers(z).SoilTypeIndex).IsUndrained
                            End If

                            If soilParams(profile.Layers(z).SoilTypeIndex).SoilType = SoilTypeEnum._Cohesive Then

                                ss.ActiveSpringsA(IP).SoilType(stage) = CSoilType.Cohesive
                                ss.ActiveSpringsB(IP).SoilType(stage) = CSoilType.Cohesive
                                ss.PassiveSpringsA(IP).SoilType(stage) = CSoilType.Cohesive
                                ss.PassiveSpringsB(IP).SoilType(stage) = CSoilType.Cohesive

                                ' The mode replaces c and phi only for cohesive layers.
                                ' Non-cohesive layers take the Else branch and keep the drained
                                ' values.
                                Select Case DOMAIN_Spring.UndrainedAnalysis
                                    Case UndrainedAnalysis_Types.No_Friction_Angle_Phi_Zero

                                        ' Phi stays at its drained value here, and only the
                                        ' cohesion reduction g applies.
                                        c = c / g

                                    Case UndrainedAnalysis_Types.All_Soils_are_Undrained

                                        phi = 0
                                        ' Undrained strength is scaled by w and reduced by A. For
                                        ' example, Su = 50, w = 2 and A = 1.25 give 50 / (0.5 *
                                        ' 1.25) = 80, with phi forced to 0.
                                        c = soilParams(profile.Layers(z).SoilTypeIndex).UndrainedShearStrength / (Xsw * A)

                                    Case UndrainedAnalysis_Types.Only_Undrained_Soil_Layers

                                        ' A cohesive layer not flagged undrained keeps the c and
                                        ' phi computed above, and this case does not divide c by
                                        ' g.
                                        If soilParams(profile.Layers(z).SoilTypeIndex).IsUndrained = True Then
                                            c = soilParams(profile.Layers(z).SoilTypeIndex).UndrainedShearStrength / (Xsw * A)
                                            phi = 0
                                        End If

                                    Case UndrainedAnalysis_Types.Combination

                                        ' In the combined mode, the undrained friction angle FRu
                                        ' is reduced by A rather than Ksp, and it is paired with
                                        ' the reduced undrained strength.
                                        phi = Math.Atan(Math.Tan(Soils_Deformation(profile.Layers(z).SoilTypeIndex).FRu * Math.PI / 180) / A)
                                        c = soilParams(profile.Layers(z).SoilTypeIndex).UndrainedShearStrength / (A * Xsw)


                                End Select
                            Else
                                ' Non-cohesive soil keeps phi and takes the cohesion reduction g.
                                ' For example, c = 20 with g = 1.25 gives 16.
                                c = c / g
                            End If

                            ' All four springs at the node receive the same phi and c in the
                            ' single-layer case.
                            ss.ActiveSpringsA(IP).SoilIndex(stage) = profile.Layers(z).SoilTypeIndex
                            ss.ActiveSpringsA(IP).e(S) = phi
                            ss.ActiveSpringsA(IP).c(S) = c

                            ss.ActiveSpringsB(IP).e(S) = phi
                            ss.ActiveSpringsB(IP).c(S) = c
                            ss.PassiveSpringsB(IP).e(S) = phi
                            ss.PassiveSpringsB(IP).c(S) = c
                            ss.PassiveSpringsA(IP).e(S) = phi
                            ss.PassiveSpringsA(IP).c(S) = c


                            ' Unit weights are scaled by w. e50 is divided by a constant read from
                            ' BinaryResources, and k is scaled by both w and Xe.
                            ss.ActiveSpringsA(IP).f(stage) = soilParams(profile.Layers(z).SoilTypeIndex).UnitWeightTotal / Xsw
                            ss.ActiveSpringsA(IP).g(stage) = soilParams(profile.Layers(z).SoilTypeIndex).UnitWeightDry / Xsw
                            ss.ActiveSpringsA(IP).e50(stage) = soilParams(profile.Layers(z).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                            ss.ActiveSpringsA(IP).k(stage) = soilParams(profile.Layers(z).SoilTypeIndex).kReese / Xsw * Xe

                            ss.ActiveSpringsA(IP).OCR(1) = profile.Layers(z).OCR
                            ss.ActiveSpringsA(IP).Ko(stage) = profile.Layers(z).Ko

                            ss.ActiveSpringsB(IP).SoilIndex(stage) = profile.Layers(z).SoilTypeIndex
                            ' The other three springs copy from ActiveSpringsA, so these lines
                            ' depend on ActiveSpringsA being filled first for the same node and
                            ' stage.
                            ss.ActiveSpringsB(IP).f(stage) = ss.ActiveSpringsA(IP).f(stage)
                            ss.ActiveSpringsB(IP).g(stage) = ss.ActiveSpringsA(IP).g(stage)
                            ss.ActiveSpringsB(IP).e50(stage) = ss.ActiveSpringsA(IP).e50(stage)
                            ss.ActiveSpringsB(IP).k(stage) = ss.ActiveSpringsA(IP).k(stage)
                            ss.ActiveSpringsB(IP).OCR(1) = profile.Layers(z).OCR
                            ss.ActiveSpringsB(IP).Ko(stage) = ss.ActiveSpringsA(IP).Ko(stage)

                            ss.PassiveSpringsB(IP).SoilIndex(stage) = profile.Layers(z).SoilTypeIndex
                            ss.PassiveSpringsB(IP).f(stage) = ss.ActiveSpringsA(IP).f(stage)
                            ss.PassiveSpringsB(IP).g(stage) = ss.ActiveSpringsA(IP).g(stage)
                            ss.PassiveSpringsB(IP).e50(stage) = ss.ActiveSpringsA(IP).e50(stage)
                            ss.PassiveSpringsB(IP).k(stage) = ss.ActiveSpringsA(IP).k(stage)
                            ss.PassiveSpringsB(IP).OCR(1) = profile.Layers(z).OCR
                            ss.PassiveSpringsB(IP).Ko(stage) = ss.ActiveSpringsA(IP).Ko(stage)

                            ss.PassiveSpringsA(IP).SoilIndex(stage) = profile.Layers(z).SoilTypeIndex
                            ss.PassiveSpringsA(IP).f(stage) = ss.ActiveSpringsA(IP).f(stage)
                            ss.PassiveSpringsA(IP).g(stage) = ss.ActiveSpringsA(IP).g(stage)
                            ss.PassiveSpringsA(IP).e50(stage) = ss.ActiveSpringsA(IP).e50(stage)
                            ss.PassiveSpringsA(IP).k(stage) = ss.ActiveSpringsA(IP).k(stage)
                            ss.PassiveSpringsA(IP).OCR(1) = profile.Layers(z).OCR
                            ss.PassiveSpringsA(IP).Ko(stage) = ss.ActiveSpringsA(IP).Ko(stage)


                            ' With one layer, both PressureAu and PressureAv take the layer's
                            ' Poisson ratio. In the multi-layer branch, each comes from its own
                            ' pass.
                            ss.PressureAu(IP) = soilParams(profile.Layers(z).SoilTypeIndex).PoissonRatio
                            ss.PressureAv(IP) = soilParams(profile.Layers(z).SoilTypeIndex).PoissonRatio

                            ' The interface friction i has no stage index, so each call overwrites
                            ' it for every stage.
                            ss.PassiveSpringsA(IP).i = soilParams(profile.Layers(z).SoilTypeIndex).InterfaceFriction
                            ss.PassiveSpringsB(IP).i = soilParams(profile.Layers(z).SoilTypeIndex).InterfaceFriction
                            ss.ActiveSpringsA(IP).i = soilParams(profile.Layers(z).SoilTypeIndex).InterfaceFriction
                            ss.ActiveSpringsB(IP).i = soilParams(profile.Layers(z).SoilTypeIndex).InterfaceFriction

                            ss.ActiveSpringsA(IP).Kx(stage) = soilParams(profile.Layers(z).SoilTypeIndex).ShearStiffnessX

                            ss.ActiveSpringsB(IP).Kx(stage) = soilParams(profile.Layers(z).SoilTypeIndex).ShearStiffnessX

                        Next IP


                    Catch ex As Exception
                        ' The message box title is a configuration text chosen by an index read
                        ' from BinaryResources.
                        MsgBox(ex.ToString, 1, ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(904)))
                    End Try


                ' Two passes over the nodes follow. The first fills only the B springs and
                ' PressureAv, and the second fills only the A springs and PressureAu, each with
                ' its own layer walk starting from layer 1.
                Case Is > 1


                    ' The layer walk assumes nodes run from top to bottom and layers are listed in
                    ' falling elevation. z only moves down, and may pass several layers per node.
                    z = 1
                    ' The walk is monotonic, so nodes must be visited in order of falling
                    ' elevation for z to find the right layer; a node higher than an earlier one
                    ' keeps the lower layer.
                    For IP = 1 To ss.NodeCount()

                        If z + 1 <= n Then
                            ' CONVERT DEPTH INTO LAYER NUMBER
                            If ss.RES.EL(IP) < profile.Layers(z).EL And ss.RES.EL(IP) > profile.Layers(z + 1).EL Then
                                ' IF THE CURRENT DEPTH INTERVAL IS SMALLER

                                z = z
                            End If

                            ' This pass advances when the node is at or below the next layer's EL,
                            ' so a node lying exactly on a boundary takes the lower layer. With
                            ' layer ELs of 10, 5 and 0, a node at EL 5 gets layer 2 on side B.
                            Do While z + 1 <= n AndAlso ss.RES.EL(IP) <= profile.Layers(z + 1).EL
                                ' IF THE NEXT LAYER HAS HIGHER DEPTH

                                z = z + 1
                            Loop
                        End If

                        ' This keeps z inside 1 to n before it indexes profile.Layers.
                        z = Math.Min(z, n)

                        ' REMOVE EFFECTS OF PARAMETERS

                        g = 1
                        ' The factors are reset per node, so a layer without code factors is not
                        ' reduced by a factor left over from the previous node.
                        A = 1
                        Ksp = 1


                        ' From here to the spring writes, the derivation matches the single-layer
                        ' branch for the layer z found above.
                        c = soilParams(profile.Layers(z).SoilTypeIndex).Cohesion / Xsw

                        ' This is the same three-way choice of factor source as in the
                        ' single-layer case: the specific code case, then GlobalStage case 0, then
                        ' no factors.
                        If DOMAIN_Spring.SoilCode_Use And soilParams(profile.Layers(z).SoilTypeIndex).UseInVariation And DOMAIN_Spring.UseMultipleCodes = True Then
                            A = SoilCodeDefaults.Columns(DOMAIN_Spring.SoilCode_Index).Cases(DOMAIN_Spring.SoilCode_Case).F_Su
                            g = SoilCodeDefaults.Columns(DOMAIN_Spring.SoilCode_Index).Cases(DOMAIN_Spring.SoilCode_Case).F_C
                            Ksp = SoilCodeDefaults.Columns(DOMAIN_Spring.SoilCode_Index).Cases(DOMAIN_Spring.SoilCode_Case).F_Fr
                            phi = Math.Atan(Math.Tan(Soils_Deformation(profile.Layers(z).SoilTypeIndex).FrictionAngle * Math.PI / 180) / Ksp)

                        Else
                            If soilParams(profile.Layers(z).SoilTypeIndex).UseInVariation And DOMAIN_Spring.UseMultipleCodes Then
                                A = GlobalStage.Cases(0).F_Su
                                g = GlobalStage.Cases(0).F_C
                                Ksp = GlobalStage.Cases(0).F_Fr
                                phi = Math.Atan(Math.Tan(Soils_Deformation(profile.Layers(z).SoilTypeIndex).FrictionAngle * Math.PI / 180) / Ksp)
                            Else
                                phi = soilParams(profile.Layers(z).SoilTypeIndex).FrictionAngle * Math.PI / 180
                                c = soilParams(profile.Layers(z).SoilTypeIndex).Cohesion / Xsw

                            End If
                        End If

                        If soilParams(profile.Layers(z).SoilTypeIndex).SoilType <> SoilTypeEnum._Cohesive Then
                            ' Only the side-B springs are flagged in this pass; side A is set in
                            ' the second pass.
                            ss.ActiveSpringsB(IP).nqq(stage) = True
                            ss.PassiveSpringsB(IP).nqq(stage) = True

                        Else
                            ss.ActiveSpringsB(IP).nqq(stage) = soilParams(profile.Layers(z).SoilTypeIndex).IsUndrained
                            ss.PassiveSpringsB(IP).nqq(stage) = soilParams(profile.Layers(z).SoilTypeIndex).IsUndrained
                        End If

                        ' The cohesive tag and the undrained mode handling match the single-layer
                        ' branch, but here they are applied to the B springs only.
                        If soilParams(profile.Layers(z).SoilTypeIndex).SoilType = SoilTypeEnum._Cohesive Then

                            ss.ActiveSpringsB(IP).SoilType(stage) = CSoilType.Cohesive
                            ss.PassiveSpringsB(IP).SoilType(stage) = CSoilType.Cohesive

                            Select Case DOMAIN_Spring.UndrainedAnalysis
                                Case UndrainedAnalysis_Types.No_Friction_Angle_Phi_Zero

                                    c = c / g

                                Case UndrainedAnalysis_Types.All_Soils_are_Undrained

                                    phi = 0
                                    c = soilParams(profile.Layers(z).SoilTypeIndex).UndrainedShearStrength / (A * Xsw)

                                Case UndrainedAnalysis_Types.Only_Undrained_Soil_Layers

                                    ' A cohesive layer that is not flagged undrained falls through
                                    ' with its drained c and phi, without the g division.
                                    If soilParams(profile.Layers(z).SoilTypeIndex).IsUndrained = True Then
                                        c = soilParams(profile.Layers(z).SoilTypeIndex).UndrainedShearStrength / (A * Xsw)
                                        phi = 0
                                    End If

                                Case UndrainedAnalysis_Types.Combination

                                    phi = Math.Atan(Math.Tan(Soils_Deformation(profile.Layers(z).SoilTypeIndex).FRu * Math.PI / 180) / A)
                                    c = soilParams(profile.Layers(z).SoilTypeIndex).UndrainedShearStrength / (A * Xsw)
                            End Select
                        Else
                            ' Non-cohesive layers: phi is kept and c is reduced by g.
                            c = c / g

                        End If

                        ' Side B's phi and c go into index S, which still equals stage at this
                        ' point.
                        ss.ActiveSpringsB(IP).e(S) = phi
                        ss.ActiveSpringsB(IP).c(S) = c


                        ss.PassiveSpringsB(IP).e(S) = phi
                        ss.PassiveSpringsB(IP).c(S) = c

                        ss.ActiveSpringsB(IP).SoilIndex(stage) = profile.Layers(z).SoilTypeIndex
                        ' These are the same scalings as in the single-layer branch: w on the unit
                        ' weights, the BinaryResources constant on e50, and w times Xe on k.
                        ss.ActiveSpringsB(IP).f(stage) = soilParams(profile.Layers(z).SoilTypeIndex).UnitWeightTotal / Xsw
                        ss.ActiveSpringsB(IP).g(stage) = soilParams(profile.Layers(z).SoilTypeIndex).UnitWeightDry / Xsw
                        ss.ActiveSpringsB(IP).e50(stage) = soilParams(profile.Layers(z).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                        ss.ActiveSpringsB(IP).k(stage) = soilParams(profile.Layers(z).SoilTypeIndex).kReese / Xsw * Xe

                        ss.ActiveSpringsB(IP).OCR(1) = profile.Layers(z).OCR
                        ss.ActiveSpringsB(IP).Ko(stage) = profile.Layers(z).Ko

                        ss.ActiveSpringsB(IP).i = soilParams(profile.Layers(z).SoilTypeIndex).InterfaceFriction
                        ss.ActiveSpringsB(IP).Kx(stage) = soilParams(profile.Layers(z).SoilTypeIndex).ShearStiffnessX

                        ss.PassiveSpringsB(IP).SoilIndex(stage) = profile.Layers(z).SoilTypeIndex
                        ' The passive B spring copies from the active B spring, so the active B
                        ' values must be written first for this node.
                        ss.PassiveSpringsB(IP).f(stage) = ss.ActiveSpringsB(IP).f(stage)
                        ss.PassiveSpringsB(IP).g(stage) = ss.ActiveSpringsB(IP).g(stage)
                        ss.PassiveSpringsB(IP).e50(stage) = ss.ActiveSpringsB(IP).e50(stage)

                        ss.PassiveSpringsB(IP).k(stage) = ss.ActiveSpringsB(IP).k(stage)
                        ss.PassiveSpringsB(IP).OCR(1) = profile.Layers(z).OCR
                        ss.PassiveSpringsB(IP).Ko(stage) = profile.Layers(z).Ko

                        ' PressureAv is set from the layer found in the B pass.
                        ss.PressureAv(IP) = soilParams(profile.Layers(z).SoilTypeIndex).PoissonRatio
                        ss.PassiveSpringsB(IP).i = soilParams(profile.Layers(z).SoilTypeIndex).InterfaceFriction
                        ss.PassiveSpringsB(IP).Kx(stage) = soilParams(profile.Layers(z).SoilTypeIndex).ShearStiffnessX
                    Next IP

                    ' z is restarted so the A side does its own top-down walk, independent of
                    ' where the B pass ended.
                    z = 1
                    For IP = 1 To ss.NodeCount()
                        If z + 1 <= n Then
                            If ss.RES.EL(IP) < profile.Layers(z).EL And (Not ss.RES.EL(IP) >= profile.Layers(z + 1).EL) = True Then
                                z = z
                            End If

                            ' This pass advances only when the node is strictly below the next
                            ' layer's EL, so a node exactly on a boundary stays in the upper
                            ' layer. With layer ELs of 10, 5 and 0, a node at EL 5 gets layer 1 on
                            ' side A but layer 2 on side B.
                            Do While z + 1 <= n AndAlso ss.RES.EL(IP) < profile.Layers(z + 1).EL
                                z = z + 1
                            Loop
                        End If

                        ' This clamps z to n before it is used as a layer index.
                        z = Math.Min(z, n)

                        ' REMOVE EFFECTS OF PARAMETERS

                        g = 1
                        A = 1
                        Ksp = 1


                        ' The strength derivation repeats the B pass for side A's layer.
                        c = soilParams(profile.Layers(z).SoilTypeIndex).Cohesion / Xsw

                        If DOMAIN_Spring.SoilCode_Use And soilParams(profile.Layers(z).SoilTypeIndex).UseInVariation And DOMAIN_Spring.UseMultipleCodes = True Then
                            A = SoilCodeDefaults.Columns(DOMAIN_Spring.SoilCode_Index).Cases(DOMAIN_Spring.SoilCode_Case).F_Su
                            g = SoilCodeDefaults.Columns(DOMAIN_Spring.SoilCode_Index).Cases(DOMAIN_Spring.SoilCode_Case).F_C
                            Ksp = SoilCodeDefaults.Columns(DOMAIN_Spring.SoilCode_Index).Cases(DOMAIN_Spring.SoilCode_Case).F_Fr
                            phi = Math.Atan(Math.Tan(Soils_Deformation(profile.Layers(z).SoilTypeIndex).FrictionAngle * Math.PI / 180) / Ksp)

                        Else
                            If soilParams(profile.Layers(z).SoilTypeIndex).UseInVariation And DOMAIN_Spring.UseMultipleCodes Then
                                A = GlobalStage.Cases(0).F_Su
                                g = GlobalStage.Cases(0).F_C
                                Ksp = GlobalStage.Cases(0).F_Fr
                                phi = Math.Atan(Math.Tan(Soils_Deformation(profile.Layers(z).SoilTypeIndex).FrictionAngle * Math.PI / 180) / Ksp)
                            Else
                                phi = soilParams(profile.Layers(z).SoilTypeIndex).FrictionAngle * Math.PI / 180
                                c = soilParams(profile.Layers(z).SoilTypeIndex).Cohesion / Xsw
                            End If
                        End If


                        ' Only the side-A springs are flagged in this pass.
                        If soilParams(profile.Layers(z).SoilTypeIndex).SoilType <> SoilTypeEnum._Cohesive Then
                            ss.ActiveSpringsA(IP).nqq(stage) = True
                            ss.PassiveSpringsA(IP).nqq(stage) = True
                        Else
                            ss.ActiveSpringsA(IP).nqq(stage) = soilParams(profile.Layers(z).SoilTypeIndex).IsUndrained
                            ss.PassiveSpringsA(IP).nqq(stage) = soilParams(profile.Layers(z).SoilTypeIndex).IsUndrained
                        End If

                        If soilParams(profile.Layers(z).SoilTypeIndex).SoilType = SoilTypeEnum._Cohesive Then
                            ss.ActiveSpringsA(IP).SoilType(stage) = CSoilType.Cohesive
                            ss.PassiveSpringsA(IP).SoilType(stage) = CSoilType.Cohesive

                            ' The undrained modes act as before. In the Combination case, c and
                            ' phi are assigned in the reverse order, but neither depends on the
                            ' other.
                            Select Case DOMAIN_Spring.UndrainedAnalysis
                                Case UndrainedAnalysis_Types.No_Friction_Angle_Phi_Zero

                                    c = c / g

                                Case UndrainedAnalysis_Types.All_Soils_are_Undrained

                                    phi = 0
                                    c = soilParams(profile.Layers(z).SoilTypeIndex).UndrainedShearStrength / (Xsw * A)

                                Case UndrainedAnalysis_Types.Only_Undrained_Soil_Layers

                                    If soilParams(profile.Layers(z).SoilTypeIndex).IsUndrained = True Then
                                        c = soilParams(profile.Layers(z).SoilTypeIndex).UndrainedShearStrength / (Xsw * A)
                                        phi = 0
                                    End If

                                Case UndrainedAnalysis_Types.Combination

                                    c = soilParams(profile.Layers(z).SoilTypeIndex).UndrainedShearStrength / (A * Xsw)
                                    phi = Math.Atan(Math.Tan(Soils_Deformation(profile.Layers(z).SoilTypeIndex).FRu * Math.PI / 180) / A)
                            End Select
                        Else
                            c = c / g
                        End If


                        ' Side A's phi and c go into index S, which equals stage.
                        ss.ActiveSpringsA(IP).e(S) = phi
                        ss.ActiveSpringsA(IP).c(S) = c
                        ss.PassiveSpringsA(IP).e(S) = phi
                        ss.PassiveSpringsA(IP).c(S) = c

                        ss.ActiveSpringsA(IP).SoilIndex(stage) = profile.Layers(z).SoilTypeIndex
                        ' Side A is filled from its own layer, which can differ from side B's at a
                        ' boundary node.
                        ss.ActiveSpringsA(IP).f(stage) = soilParams(profile.Layers(z).SoilTypeIndex).UnitWeightTotal / Xsw
                        ss.ActiveSpringsA(IP).g(stage) = soilParams(profile.Layers(z).SoilTypeIndex).UnitWeightDry / Xsw
                        ss.ActiveSpringsA(IP).e50(stage) = soilParams(profile.Layers(z).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                        ss.ActiveSpringsA(IP).k(stage) = soilParams(profile.Layers(z).SoilTypeIndex).kReese / Xsw * Xe

                        ss.ActiveSpringsA(IP).OCR(1) = profile.Layers(z).OCR
                        ss.ActiveSpringsA(IP).Ko(stage) = profile.Layers(z).Ko
                        ss.ActiveSpringsA(IP).i = soilParams(profile.Layers(z).SoilTypeIndex).InterfaceFriction
                        ss.ActiveSpringsA(IP).Kx(stage) = soilParams(profile.Layers(z).SoilTypeIndex).ShearStiffnessX

                        ss.PassiveSpringsA(IP).SoilIndex(stage) = profile.Layers(z).SoilTypeIndex
                        ' Passive A copies from active A, so active A must already hold this
                        ' node's values.
                        ss.PassiveSpringsA(IP).f(stage) = ss.ActiveSpringsA(IP).f(stage)
                        ss.PassiveSpringsA(IP).g(stage) = ss.ActiveSpringsA(IP).g(stage)
                        ss.PassiveSpringsA(IP).e50(stage) = ss.ActiveSpringsA(IP).e50(stage)
                        ss.PassiveSpringsA(IP).k(stage) = ss.ActiveSpringsA(IP).k(stage)
                        ss.PassiveSpringsA(IP).OCR(1) = profile.Layers(z).OCR
                        ss.PassiveSpringsA(IP).Ko(stage) = profile.Layers(z).Ko
                        ' PressureAu is set from the layer found in the A pass.
                        ss.PressureAu(IP) = soilParams(profile.Layers(z).SoilTypeIndex).PoissonRatio

                        ss.PassiveSpringsA(IP).i = soilParams(profile.Layers(z).SoilTypeIndex).InterfaceFriction
                        ss.PassiveSpringsA(IP).Kx(stage) = soilParams(profile.Layers(z).SoilTypeIndex).ShearStiffnessX


                    Next IP

            End Select

            Try
                ' S now selects the index for the activation and water flags. If this throws, for
                ' example because SoilChanges is Nothing, the exception is swallowed and S stays
                ' equal to stage.
                S = designSection.SoilChanges.Count - 1
            Catch ex As Exception

            End Try

            Dim ns As Integer = DOMAIN_Spring.LeftSurface.GetUpperBound(0)
            ' The active springs are tested against Yw_Up and the passive springs against Yw_Dw.
            Dim Yw_Up As Double = DOMAIN_Spring.WaterData.Z
            Dim Yw_Dw As Double = DOMAIN_Spring.WaterData.PrimaryValue
            ' When a water line is used, both levels are read from the same custom surface at the
            ' wall's x, so they become equal.
            If DOMAIN_Spring.WaterData.UseWaterLine Then
                Yw_Up = DOMAIN_Spring.WaterData.CustomSurface.Y_Surface(ss.RES.x)
                Yw_Dw = DOMAIN_Spring.WaterData.CustomSurface.Y_Surface(ss.RES.x)
            End If
            ' Every spring's activation is decided against this one surface elevation at the
            ' wall's x position.
            Dim Y_ROCK_SURF_ON_WALL As Double = SurfaceCalculations.Y_SurfaceNoWalls(ss.RES.x, DOMAIN_Spring)


            ' This loop runs for every profile size, including when no strengths were written
            ' above.
            For IP = 1 To ss.NodeCount()

                ' The three comparisons are exclusive. A node below the surface has both active
                ' springs off, and a node above it has both on.
                If ss.RES.EL(IP) < Y_ROCK_SURF_ON_WALL Then
                    ss.ActiveSpringsA(IP).IsActive(S) = False
                    ss.ActiveSpringsB(IP).IsActive(S) = False
                End If

                If ss.RES.EL(IP) > Y_ROCK_SURF_ON_WALL Then
                    ss.ActiveSpringsA(IP).IsActive(S) = True
                    ss.ActiveSpringsB(IP).IsActive(S) = True
                End If

                ' A node exactly on the surface turns on only the A spring. For example, with a
                ' surface at EL 3, a node at EL 3 has A active and B inactive.
                If ss.RES.EL(IP) = Y_ROCK_SURF_ON_WALL Then
                    ss.ActiveSpringsA(IP).IsActive(S) = True
                    ss.ActiveSpringsB(IP).IsActive(S) = False
                End If

                ' The passive springs follow the same three-way rule against the same surface.
                If ss.RES.EL(IP) < Y_ROCK_SURF_ON_WALL Then
                    ss.PassiveSpringsA(IP).IsActive(S) = False
                    ss.PassiveSpringsB(IP).IsActive(S) = False
                End If

                If ss.RES.EL(IP) > Y_ROCK_SURF_ON_WALL Then
                    ss.PassiveSpringsA(IP).IsActive(S) = True
                    ss.PassiveSpringsB(IP).IsActive(S) = True
                End If

                If ss.RES.EL(IP) = Y_ROCK_SURF_ON_WALL Then
                    ss.PassiveSpringsA(IP).IsActive(S) = True
                    ss.PassiveSpringsB(IP).IsActive(S) = False
                End If

                ' v is first set True and then cleared for nodes below the water level. For
                ' example, with Yw_Up = 4, a node at EL 4 stays True and a node at EL 3.9 becomes
                ' False.
                ss.ActiveSpringsA(IP).v(S) = True
                ss.ActiveSpringsB(IP).v(S) = True

                If ss.RES.EL(IP) < Yw_Up Then
                    ss.ActiveSpringsA(IP).v(S) = False
                    ss.ActiveSpringsB(IP).v(S) = False

                End If

                ' The passive springs use the downstream level Yw_Dw for the same test.
                ss.PassiveSpringsA(IP).v(S) = True
                ss.PassiveSpringsB(IP).v(S) = True

                If ss.RES.EL(IP) < Yw_Dw Then
                    ss.PassiveSpringsA(IP).v(S) = False
                    ss.PassiveSpringsB(IP).v(S) = False
                End If

            Next IP


        End Sub

    End Class

End Module
