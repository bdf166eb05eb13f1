' Sets the stage-by-stage soil strength and stiffness values held on the wall solver's spring
' objects. SetRightSideSprings matches each node to a boring layer by elevation and writes
' cohesion, friction angle, unit weights and stiffnesses onto passive springs A and B for one
' stage, scaled by unit conversion and by any soil-code partial factors. The SPT and CPT "_DS"
' entry points check their inputs, clamp the record index kept on the design section, and then
' loop over every stage. Each stage gets either the shared user code set or a per-stage code set
' fetched into one reused instance. The SPT per-stage routine then sends each active spring at
' each node to the single-spring SPT setup.
Imports DeepEXLink
Imports TriaxialDll
Imports DeepExUI
Imports TriaxialDll.Soils_Engineering
Partial Module MOD_DeepCalculator
    Partial Public Class DeepCalculatorSimple

        ''' <summary>
        ''' Fills passive springs A and B at every node for stage MyN from boring MyB. The spring
        ''' soil, layer and strength arrays are indexed by MyN. Only OCR is written at index 0.
        ''' Strength is picked per node in three steps: a partial-factor set (stage soil code, the
        ''' user code's first case, or none), then the stage's UndrainedAnalysis mode for clay, then
        ''' a Hoek-Brown conversion for rock that has a strength model.
        ''' </summary>
        Public Shared Sub SetRightSideSprings(ByRef MyB As BoringHelpers.Boring, ByRef MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyST As List(Of StageListHelpers.StageSettings), ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef SUPROFS As List(Of ProfileStore.Profile))
            Dim nLayers As Integer
            Dim layerIndex As Integer
            Dim nn As Integer
            Dim ii As Integer
            Dim n1 As Double
            Dim n2 As Double
            ' Dividing by Fac2 multiplies by ConvC. With ConvC = 2, Fac2 = 0.5, so a cohesion of
            ' 10 is stored as 20. Cohesion, undrained strength, unit weights and kReese all pass
            ' through this factor.
            Dim Fac2 = 1.0# / DS.ProjectInfo.ConvC
            Dim Fac3 As Double
            ' This factor is the square of the length conversion, and only kReese uses it. For
            ' example, ConvLD = 12 gives Fac4 = 144.
            Dim Fac4 = Math.Pow(DS.ProjectInfo.ConvLD, 2.0#)
            Dim strLength As Double
            Dim strAngle As Double
            Dim UseSuProfile As Boolean
            ' The Su-profile adjustment runs only when the design section lists at least one
            ' profile tag. It also needs the node to have been handled as undrained.
            If DS.SuProfileTags.Count > 0 Then UseSuProfile = True
            nLayers = MyB.Nlayers()
            layerIndex = 1
            ' A boring that reports zero or fewer layers matches neither case, so no springs are
            ' changed.
            Select Case nLayers
                Case Is = 1
                    Try
                        nn = MyW.NodeCount()
                        ' The loop bound is inclusive, so nodes 0 through NodeCount() are filled.
                        ' With a single layer, every node takes layer 1 and both sides get the
                        ' same values.
                        For ii = 0 To nn
                            ' This Dim has no initializer, so VB keeps the value from the previous
                            ' iteration. Once a node sets it to True, later nodes in the same loop
                            ' also see True.
                            Dim IsUndrained As Boolean
                            MyW.PassiveSpringsA(ii).SoilIndex(MyN) = MyB.Layers(layerIndex).SoilTypeIndex
                            MyW.PassiveSpringsB(ii).SoilIndex(MyN) = MyB.Layers(layerIndex).SoilTypeIndex
                            MyW.PassiveSpringsA(ii).LayerIndex(MyN) = 1
                            MyW.PassiveSpringsB(ii).LayerIndex(MyN) = 1
                            ' Only SoilType 1 (treated as clay further down) can start undrained.
                            ' Every other soil type has InitialUndrained cleared on both sides.
                            If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).SoilType <> 1 Then
                                MyW.PassiveSpringsA(ii).InitialUndrained(MyN) = False
                                MyW.PassiveSpringsB(ii).InitialUndrained(MyN) = False
                            Else
                                MyW.PassiveSpringsA(ii).InitialUndrained(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).IsUndrained
                                MyW.PassiveSpringsB(ii).InitialUndrained(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).IsUndrained
                            End If
                            n1 = 1.0#
                            n2 = 1.0#
                            Fac3 = 1.0#
                            ' This is the default cohesion, already unit-converted. The
                            ' code-factor branches below keep it, and the divisions by n1 or n2
                            ' further down apply the factor.
                            strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).Cohesion / Fac2
                            ' n1, n2 and Fac3 are the cohesion, undrained-strength and friction
                            ' factors. The stage's own code applies only when the soil is marked
                            ' for variation and multiple codes are off. The second branch uses the
                            ' first case of UserSoilCode1. Otherwise all three factors stay 1 and
                            ' the angle is unfactored.
                            If MyST(MyN).SoilCode_Use = True And MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UseInVariation = True And MyST(MyN).UseMultipleCodes = False Then
                                n2 = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_Su
                                n1 = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_C
                                Fac3 = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_Fr
                                ' The factor applies to tan φ, not to φ. For φ = 30° and F_Fr =
                                ' 1.25: tan 30° ≈ 0.577, divided by 1.25 gives ≈ 0.462, and atan
                                ' of that is ≈ 24.8° (≈ 0.433 rad). This branch reads the angle
                                ' from the Soils list rather than MySoils.
                                strAngle = Math.Atan(Math.Tan(Soils(MyB.Layers(layerIndex).SoilTypeIndex).FrictionAngle * Math.PI / 180.0#) / Fac3)
                            ElseIf MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UseInVariation = True And MyST(MyN).UseMultipleCodes = True Then
                                n2 = UserSoilCode1.Cases(0).F_Su
                                n1 = UserSoilCode1.Cases(0).F_C
                                Fac3 = UserSoilCode1.Cases(0).F_Fr
                                strAngle = Math.Atan(Math.Tan(Soils(MyB.Layers(layerIndex).SoilTypeIndex).FrictionAngle * Math.PI / 180.0#) / Fac3)
                            Else
                                ' Without factors, the angle is converted from degrees to radians
                                ' directly. For example, 30° becomes ≈ 0.524 rad.
                                strAngle = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).FrictionAngle * Math.PI / 180
                                strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).Cohesion / Fac2
                            End If
                            ' UndrainedAnalysis chooses how clay strength is built. Mode 0 uses
                            ' drained c and φ with c divided by F_C. Mode 1 makes every clay
                            ' undrained. Mode 2 does this only for clays flagged IsUndrained. Mode
                            ' 3 keeps a factored FRu angle together with factored Su.
                            If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).SoilType = 1 Then
                                MyW.PassiveSpringsA(ii).SoilType(MyN) = MODsoils.SoilType.CLAY
                                MyW.PassiveSpringsB(ii).SoilType(MyN) = MODsoils.SoilType.CLAY
                                Select Case MyST(MyN).UndrainedAnalysis
                                    Case Is = 0 ' strength of soil or rock
                                        strLength /= n1
                                    Case Is = 1
                                        strAngle = 0.0#
                                        ' With φ set to 0, cohesion becomes converted Su divided
                                        ' by F_Su. For example, Su = 50, ConvC = 1 and F_Su = 1.4
                                        ' give c ≈ 35.7.
                                        strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (Fac2 * n2)
                                        IsUndrained = True
                                    Case Is = 2
                                        If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).IsUndrained Then
                                            strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (Fac2 * n2)
                                            strAngle = 0.0#
                                            IsUndrained = True
                                        End If
                                    Case Is = 3
                                        ' Mode 3 factors the FRu angle by n2 in the same tan form
                                        ' used for φ. It does not set IsUndrained, so these nodes
                                        ' never receive the Su-profile adjustment.
                                        strAngle = Math.Atan(Math.Tan(Soils(MyB.Layers(layerIndex).SoilTypeIndex).FRu * Math.PI / 180.0#) / n2)
                                        strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (n2 * Fac2)
                                End Select
                            Else
                                ' Non-clay soils divide cohesion by F_C. For example, c = 20 with
                                ' F_C = 1.25 gives 16. When no code applies, n1 is 1 and c is
                                ' unchanged.
                                strLength /= n1
                            End If
                            ' Rock layers (SoilType 5) with a strength model pass the current
                            ' angle and cohesion to the Hoek-Brown converter. The converter also
                            ' gets this node's stage ResultsRa value and n2. This happens before
                            ' the values are written to the springs.
                            If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).SoilType = 5 Then
                                If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).RockStrengthModel > 0 Then
                                    MOD_HoekBrown.HoekBrownConverter.SetFrictionAndCohesion(MySoils(MyB.Layers(layerIndex).SoilTypeIndex), MyW.ResultsRa(ii, MyN), n2, strAngle, strLength)
                                End If
                            End If
                            MyW.PassiveSpringsA(ii).SoilIndex(MyN) = MyB.Layers(layerIndex).SoilTypeIndex
                            MyW.PassiveSpringsB(ii).Fr(MyN) = strAngle
                            MyW.PassiveSpringsB(ii).c(MyN) = strLength
                            MyW.PassiveSpringsA(ii).Fr(MyN) = strAngle
                            MyW.PassiveSpringsA(ii).c(MyN) = strLength
                            MyW.PassiveSpringsA(ii).Bond(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).BondConcreteWalls
                            MyW.PassiveSpringsB(ii).Bond(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).BondConcreteWalls
                            MyW.PassiveSpringsA(ii).UnitWeightTotal(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UnitWeightTotal / Fac2
                            MyW.PassiveSpringsA(ii).UnitWeightDry(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UnitWeightDry / Fac2
                            ' e50 is stored as a percentage on the soil and as a fraction on the
                            ' spring. For example, 0.5 becomes 0.005.
                            MyW.PassiveSpringsA(ii).e50(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).e50 / 100.00#
                            ' The Reese modulus is multiplied by ConvC and by the square of
                            ' ConvLD. For example, kReese = 100 with ConvC = 1 and ConvLD = 12
                            ' gives 14400.
                            MyW.PassiveSpringsA(ii).k(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).kReese / Fac2 * Fac4
                            ' OCR is written to slot 0 for both sides, not to the stage slot MyN.
                            MyW.PassiveSpringsA(ii).OCR(0) = MyB.Layers(layerIndex).OCR
                            MyW.PassiveSpringsA(ii).Ko(MyN) = MyB.Layers(layerIndex).Ko
                            ' The adjustment receives this node's elevation and n2, so it can
                            ' rework side A's undrained values against the Su profiles.
                            If UseSuProfile = True Then
                                If IsUndrained = True Then
                                    ModMain.AdjustForSoilSpringSuProfiles(MyW.PassiveSpringsA(ii), MySoils(MyB.Layers(layerIndex).SoilTypeIndex), MyB.Layers(layerIndex).SoilTypeIndex, MyN, MyB, DS, MyW.RES.EL(ii), SUPROFS, n2)
                                End If
                            End If
                            MyW.PassiveSpringsB(ii).SoilIndex(MyN) = MyB.Layers(layerIndex).SoilTypeIndex
                            ' Side B copies these values from side A after the A values and any
                            ' Su-profile adjustment are in place, so both sides carry the same
                            ' stiffness data.
                            MyW.PassiveSpringsB(ii).gT(MyN) = MyW.PassiveSpringsA(ii).gT(MyN)
                            MyW.PassiveSpringsB(ii).gD(MyN) = MyW.PassiveSpringsA(ii).gD(MyN)
                            MyW.PassiveSpringsB(ii).e50(MyN) = MyW.PassiveSpringsA(ii).e50(MyN)
                            MyW.PassiveSpringsB(ii).k(MyN) = MyW.PassiveSpringsA(ii).k(MyN)
                            MyW.PassiveSpringsB(ii).OCR(0) = MyB.Layers(layerIndex).OCR
                            MyW.PassiveSpringsB(ii).Ko(MyN) = MyW.PassiveSpringsA(ii).Ko(MyN)
                            MyW.PassiveSpringsA(ii).Kx(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).ShearStiffnessZ
                            MyW.PassiveSpringsB(ii).Kx(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).ShearStiffnessZ
                            MyW.PassiveSpringsA(ii).SoilIndex(MyN) = MyB.Layers(layerIndex).SoilTypeIndex
                            ' PressureAu holds the Poisson ratio for side A and PressureAv holds
                            ' it for side B.
                            MyW.PressureAu(ii) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).PoissonRatio
                            MyW.PressureAv(ii) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).PoissonRatio
                            MyW.PassiveSpringsA(ii).fDM7 = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).InterfaceFriction
                            MyW.PassiveSpringsB(ii).fDM7 = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).InterfaceFriction
                        Next
                    Catch ex As Exception
                        ' Any exception in the single-layer loop is reported in a message box, and
                        ' the method then returns. Springs filled before the error keep their new
                        ' values.
                        MsgBox(ex.ToString, , lstr(5281))
                    End Try
                ' With several layers, the code makes two passes over the nodes, one for side B
                ' and then one for side A. Each pass walks the layers downward independently. The
                ' passes differ only in where a node sitting exactly on a layer top lands.
                Case Is > 1
                    layerIndex = 1
                    nn = MyW.NodeCount()
                    For ii = 0 To nn
                        Dim IsUndrained As Boolean
                        ' The J spring pass uses a strict upper bound, so a node lying exactly at
                        ' the top elevation of the next layer is given to that lower layer. layerIndex
                        ' moves down at most one layer per node, which assumes RES.EL falls as ii
                        ' rises.
                        If layerIndex + 1 <= nLayers Then
                            If MyW.RES.EL(ii) < MyB.Layers(layerIndex).EL And MyW.RES.EL(ii) > MyB.Layers(layerIndex + 1).EL Then layerIndex = layerIndex
                            If MyW.RES.EL(ii) <= MyB.Layers(layerIndex + 1).EL Then layerIndex = 1 + layerIndex
                        End If
                        ' The clamp keeps layerIndex from ever reaching past the bottom layer.
                        layerIndex = Math.Min(layerIndex, nLayers)
                        ' In this pass, side B's InitialUndrained is set only for clay. For other
                        ' soil types it keeps whatever value it already had.
                        If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).SoilType = 1 Then
                            MyW.PassiveSpringsB(ii).InitialUndrained(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).IsUndrained
                        End If

                        MyW.PassiveSpringsB(ii).SoilIndex(MyN) = MyB.Layers(layerIndex).SoilTypeIndex
                        ' The layer number stored here is the boring layer, not the soil type.
                        ' Several layers may share one soil type.
                        MyW.PassiveSpringsB(ii).LayerIndex(MyN) = layerIndex
                        n1 = 1.0#
                        n2 = 1.0#
                        Fac3 = 1.0#
                        strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).Cohesion / Fac2
                        ' The factor selection and the clay modes repeat the single-layer logic,
                        ' applied to side B only.
                        If MyST(MyN).SoilCode_Use = True And MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UseInVariation = True And MyST(MyN).UseMultipleCodes = False Then
                            n2 = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_Su
                            n1 = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_C
                            Fac3 = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_Fr
                            strAngle = Math.Atan(Math.Tan(Soils(MyB.Layers(layerIndex).SoilTypeIndex).FrictionAngle * Math.PI / 180.0#) / Fac3)
                        ElseIf MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UseInVariation = True And MyST(MyN).UseMultipleCodes = True Then
                            n2 = UserSoilCode1.Cases(0).F_Su
                            n1 = UserSoilCode1.Cases(0).F_C
                            Fac3 = UserSoilCode1.Cases(0).F_Fr
                            strAngle = Math.Atan(Math.Tan(Soils(MyB.Layers(layerIndex).SoilTypeIndex).FrictionAngle * Math.PI / 180.0#) / Fac3)
                        Else
                            strAngle = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).FrictionAngle * Math.PI / 180
                            strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).Cohesion / Fac2
                        End If

                        If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).SoilType = 1 Then
                            MyW.PassiveSpringsB(ii).SoilType(MyN) = MODsoils.SoilType.CLAY
                            Select Case MyST(MyN).UndrainedAnalysis
                                Case Is = 0 ' strength of soil or rock
                                    strLength /= n1
                                Case Is = 1
                                    strAngle = 0.0#
                                    strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (n2 * Fac2)
                                    IsUndrained = True
                                Case Is = 2
                                    If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).IsUndrained Then
                                        strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (n2 * Fac2)
                                        strAngle = 0.0#
                                        IsUndrained = True
                                    End If
                                Case Is = 3

                                    strAngle = Math.Atan(Math.Tan(Soils(MyB.Layers(layerIndex).SoilTypeIndex).FRu * Math.PI / 180.0#) / n2)
                                    strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (n2 * Fac2)

                            End Select
                        Else
                            strLength /= n1
                        End If
                        If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).SoilType = 5 Then
                            If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).RockStrengthModel > 0 Then
                                ' Rock conversion for side B uses the same stage ResultsRa entry
                                ' as side A.
                                MOD_HoekBrown.HoekBrownConverter.SetFrictionAndCohesion(MySoils(MyB.Layers(layerIndex).SoilTypeIndex), MyW.ResultsRa(ii, MyN), n2, strAngle, strLength)
                            End If
                        End If
                        MyW.PassiveSpringsB(ii).Fr(MyN) = strAngle
                        MyW.PassiveSpringsB(ii).c(MyN) = strLength
                        MyW.PassiveSpringsB(ii).Bond(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).BondConcreteWalls
                        MyW.PassiveSpringsB(ii).SoilIndex(MyN) = MyB.Layers(layerIndex).SoilTypeIndex
                        MyW.PassiveSpringsB(ii).UnitWeightTotal(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UnitWeightTotal / Fac2
                        MyW.PassiveSpringsB(ii).UnitWeightDry(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UnitWeightDry / Fac2
                        MyW.PassiveSpringsB(ii).e50(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).e50 / 100.00#
                        MyW.PassiveSpringsB(ii).k(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).kReese / Fac2 * Fac4
                        MyW.PassiveSpringsB(ii).OCR(0) = MyB.Layers(layerIndex).OCR
                        MyW.PassiveSpringsB(ii).Ko(MyN) = MyB.Layers(layerIndex).Ko
                        MyW.PassiveSpringsB(ii).fDM7 = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).InterfaceFriction
                        MyW.PassiveSpringsB(ii).Kx(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).ShearStiffnessZ
                        MyW.PressureAv(ii) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).PoissonRatio
                        ' Side B's Su-profile adjustment uses this node's elevation and the
                        ' current n2.
                        If UseSuProfile = True Then
                            If IsUndrained = True Then
                                ModMain.AdjustForSoilSpringSuProfiles(MyW.PassiveSpringsB(ii), MySoils(MyB.Layers(layerIndex).SoilTypeIndex), MyB.Layers(layerIndex).SoilTypeIndex, MyN, MyB, DS, MyW.RES.EL(ii), SUPROFS, n2)
                            End If
                        End If
                    Next
                    ' The side-A pass restarts at layer 1. It uses a strict "<" boundary test, so
                    ' a node exactly at the top of the next layer stays in the upper layer.
                    layerIndex = 1
                    nn = MyW.NodeCount()
                    For ii = 0 To nn
                        Dim IsUndrained As Boolean
                        ' For layer tops at 100, 90 and 80, a node at elevation 90 goes to layer 2
                        ' in the side-B pass, because 90 ≤ 90. In this pass it stays in layer 1,
                        ' because 90 < 90 is false. The next node below 90 then moves side A to
                        ' layer 2.
                        If layerIndex + 1 <= nLayers Then
                            If MyW.RES.EL(ii) < MyB.Layers(layerIndex).EL And MyW.RES.EL(ii) >= MyB.Layers(layerIndex + 1).EL Then layerIndex = layerIndex
                            If MyW.RES.EL(ii) < MyB.Layers(layerIndex + 1).EL Then layerIndex = 1 + layerIndex
                        End If
                        layerIndex = Math.Min(layerIndex, nLayers)
                        MyW.PassiveSpringsA(ii).SoilIndex(MyN) = MyB.Layers(layerIndex).SoilTypeIndex
                        MyW.PassiveSpringsA(ii).LayerIndex(MyN) = layerIndex
                        If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).SoilType <> 1 Then
                            MyW.PassiveSpringsA(ii).InitialUndrained(MyN) = False
                        Else
                            MyW.PassiveSpringsA(ii).InitialUndrained(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).IsUndrained
                        End If

                        n1 = 1.0#
                        n2 = 1.0#
                        Fac3 = 1.0#
                        strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).Cohesion / Fac2
                        If MyST(MyN).SoilCode_Use = True And MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UseInVariation = True And MyST(MyN).UseMultipleCodes = False Then
                            n2 = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_Su
                            n1 = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_C
                            Fac3 = SoilCodeDefaults.Columns(MyST(MyN).SoilCode_Index).Cases(MyST(MyN).SoilCode_Case).F_Fr
                            strAngle = Math.Atan(Math.Tan(Soils(MyB.Layers(layerIndex).SoilTypeIndex).FrictionAngle * Math.PI / 180.0#) / Fac3)
                        ElseIf MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UseInVariation = True And MyST(MyN).UseMultipleCodes = True Then
                            n2 = UserSoilCode1.Cases(0).F_Su
                            n1 = UserSoilCode1.Cases(0).F_C
                            Fac3 = UserSoilCode1.Cases(0).F_Fr
                            strAngle = Math.Atan(Math.Tan(Soils(MyB.Layers(layerIndex).SoilTypeIndex).FrictionAngle * Math.PI / 180.0#) / Fac3)
                        Else
                            strAngle = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).FrictionAngle * Math.PI / 180
                            strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).Cohesion / Fac2
                        End If

                        If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).SoilType = 1 Then
                            MyW.PassiveSpringsA(ii).SoilType(MyN) = MODsoils.SoilType.CLAY
                            Select Case MyST(MyN).UndrainedAnalysis
                                Case Is = 0 ' strength of soil or rock
                                    strLength /= n1
                                Case Is = 1
                                    strAngle = 0.0#
                                    strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (Fac2 * n2)
                                    IsUndrained = True
                                Case Is = 2
                                    If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).IsUndrained Then
                                        strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (Fac2 * n2)
                                        strAngle = 0.0#
                                        IsUndrained = True
                                    End If
                                Case Is = 3

                                    strAngle = Math.Atan(Math.Tan(Soils(MyB.Layers(layerIndex).SoilTypeIndex).FRu * Math.PI / 180.0#) / n2)
                                    strLength = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength / (n2 * Fac2)

                            End Select
                        Else
                            strLength /= n1
                        End If
                        If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).SoilType = 5 Then
                            If MySoils(MyB.Layers(layerIndex).SoilTypeIndex).RockStrengthModel > 0 Then
                                MOD_HoekBrown.HoekBrownConverter.SetFrictionAndCohesion(MySoils(MyB.Layers(layerIndex).SoilTypeIndex), MyW.ResultsRa(ii, MyN), n2, strAngle, strLength)
                            End If
                        End If

                        MyW.PassiveSpringsA(ii).Fr(MyN) = strAngle
                        MyW.PassiveSpringsA(ii).c(MyN) = strLength
                        MyW.PassiveSpringsA(ii).Bond(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).BondConcreteWalls
                        MyW.PassiveSpringsA(ii).SoilIndex(MyN) = MyB.Layers(layerIndex).SoilTypeIndex
                        MyW.PassiveSpringsA(ii).UnitWeightTotal(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UnitWeightTotal / Fac2
                        MyW.PassiveSpringsA(ii).UnitWeightDry(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).UnitWeightDry / Fac2
                        MyW.PassiveSpringsA(ii).e50(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).e50 / 100.00#
                        MyW.PassiveSpringsA(ii).k(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).kReese / Fac2 * Fac4
                        MyW.PassiveSpringsA(ii).OCR(0) = MyB.Layers(layerIndex).OCR
                        MyW.PassiveSpringsA(ii).Ko(MyN) = MyB.Layers(layerIndex).Ko
                        MyW.PassiveSpringsA(ii).fDM7 = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).InterfaceFriction
                        MyW.PassiveSpringsA(ii).Kx(MyN) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).ShearStiffnessZ
                        MyW.PressureAu(ii) = MySoils(MyB.Layers(layerIndex).SoilTypeIndex).PoissonRatio
                        If UseSuProfile = True Then
                            If IsUndrained = True Then
                                ModMain.AdjustForSoilSpringSuProfiles(MyW.PassiveSpringsA(ii), MySoils(MyB.Layers(layerIndex).SoilTypeIndex), MyB.Layers(layerIndex).SoilTypeIndex, MyN, MyB, DS, MyW.RES.EL(ii), SUPROFS, n2)
                            End If
                        End If
                    Next
            End Select
        End Sub
        ''' <summary>
        ''' Picks one SPT boring record for the design section and hands it to the per-record
        ''' overload. A missing or empty list, a negative SPTindex, or a missing SL_EQ each make the
        ''' method return without any changes.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsSPT_DS(ByRef MyW As WallAnalysis.WallSolver, ByRef SL_EQ As SoilModule.SoilSample, ByRef IsRad As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef MySPT As List(Of SptAnalysis.BoringRecord))
            If MySPT Is Nothing Then Exit Sub
            If MySPT.Count = 0 Then Exit Sub
            If DS.SPTindex < 0 Then Exit Sub
            If SL_EQ Is Nothing Then Exit Sub
            ' An index past the end is clamped to the last record and written back to DS. For
            ' example, SPTindex 7 with 3 records becomes 2.
            DS.SPTindex = Math.Min(DS.SPTindex, MySPT.Count - 1)
            SetUp_SoilSpringStrengthsSPT_DS(MyW, SL_EQ, IsRad, MyI, DS, UserSoilCode1, MySPT(DS.SPTindex))
        End Sub
        ''' <summary>
        ''' Runs the SPT spring-strength setup once for each stage, 0 through GetNumberOfStages
        ''' inclusive. The code set passed in depends on whether stage 0 uses multiple codes.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsSPT_DS(ByRef MyW As WallAnalysis.WallSolver, ByRef SL_EQ As SoilModule.SoilSample, ByRef IsRad As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef MySPT As SptAnalysis.BoringRecord)

            Dim Ncodes As Integer
            Dim Nstages As Integer
            Dim MyN1 As Integer
            Dim basecode1 As SoilCodeDefaults.SoilCodeSet

            Ncodes = 0
            ' A single code set built with Ncodes = 0 is reused for every stage. Each stage's call
            ' to Return_TempUserCode refills it before use.
            basecode1 = New SoilCodeDefaults.SoilCodeSet(Ncodes)
            ' Only stage 0's UseMultipleCodes flag is checked. When it is set, every stage
            ' receives UserSoilCode1 unchanged.
            If DS.Stages(0).UseMultipleCodes Then
                Nstages = DS.GetNumberOfStages
                For MyN1 = 0 To Nstages
                    SetUp_SoilSpringStrengthsSPT(MyW, MySPT, SL_EQ, IsRad, MyI, UserSoilCode1, MyN1)
                Next
            Else
                Nstages = DS.GetNumberOfStages
                For MyN1 = 0 To Nstages
                    ' This fetches stage MyN1's code at position 0 into basecode1 just before the
                    ' call. The order matters because the next stage refills the same object.
                    DS.Return_TempUserCode(MyN1, 0, basecode1)
                    SetUp_SoilSpringStrengthsSPT(MyW, MySPT, SL_EQ, IsRad, MyI, basecode1, MyN1)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Checks the CPT inputs, clamps the design section's CPT index, and then passes the whole
        ''' sounding list on for per-stage setup. The method returns early when the list or SL_EQ is
        ''' missing, when CPTindex is negative, or when the sample's CPT analysis mode is 0.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsCPT_DS(ByRef MyW As WallAnalysis.WallSolver, ByRef SL_EQ As SoilModule.SoilSample, ByRef IsRad As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef MyCPT As List(Of CptAnalysis.CptSounding), ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef Borings As List(Of BoringHelpers.Boring))

            If MyCPT Is Nothing Then Exit Sub
            If DS.CPTindex < 0 Then Exit Sub
            If SL_EQ Is Nothing Then Exit Sub
            If SL_EQ.CPT_AnalysisMode = 0 Then Exit Sub
            ' An index past the end is clamped to the last sounding and stored back on DS. For
            ' example, CPTindex 4 with 2 soundings becomes 1.
            DS.CPTindex = Math.Min(DS.CPTindex, MyCPT.Count - 1)

            Call SetUp_SoilSpringStrengthsCPT_DS2(MyW, SL_EQ, IsRad, MyI, DS, UserSoilCode1, MyCPT, MySoils, Borings)

        End Sub
        ''' <summary>
        ''' Loops over stages 0 through GetNumberOfStages inclusive, calling the CPT setup with that
        ''' stage's settings. Code-set selection works as in the SPT version: UserSoilCode1 for
        ''' every stage when stage 0 uses multiple codes, otherwise a per-stage code refilled into
        ''' one shared instance.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsCPT_DS2(ByRef MyW As WallAnalysis.WallSolver, ByRef SL_EQ As SoilModule.SoilSample, ByRef IsRad As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef MyCPT As List(Of CptAnalysis.CptSounding), ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef Borings As List(Of BoringHelpers.Boring))
            Dim Ncodes As Integer
            Dim Nstages As Integer
            Dim MyN1 As Integer
            Dim basecode1 As SoilCodeDefaults.SoilCodeSet

            Ncodes = 0
            basecode1 = New SoilCodeDefaults.SoilCodeSet(Ncodes)
            If DS.Stages(0).UseMultipleCodes Then
                Nstages = DS.GetNumberOfStages
                For MyN1 = 0 To Nstages
                    Setup_SoilSpringStrengthsCPT(MyW, SL_EQ, IsRad, MyI, DS, UserSoilCode1, MyCPT, MyN1, MySoils, DS.Stages(MyN1), Borings)
                Next
            Else
                Nstages = DS.GetNumberOfStages
                For MyN1 = 0 To Nstages
                    ' basecode1 is refilled for stage MyN1 before the call, because the same
                    ' object serves every stage.
                    DS.Return_TempUserCode(MyN1, 0, basecode1)
                    Setup_SoilSpringStrengthsCPT(MyW, SL_EQ, IsRad, MyI, DS, basecode1, MyCPT, MyN1, MySoils, DS.Stages(MyN1), Borings)
                Next
            End If
        End Sub
        ''' <summary>
        ''' For stage MyN, visits nodes 0 through the upper bound of RES.EL. Each of the node's four
        ''' springs (active A and B, passive A and B) is set up only if it is active in that stage.
        ''' Active springs receive the stage-0 and stage-MyN AtRestV values, and passive springs
        ''' receive the matching ResultsRa values.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsSPT(ByRef MyW As WallAnalysis.WallSolver, ByRef MySPT As SptAnalysis.BoringRecord, ByRef SL_EQ As SoilModule.SoilSample, ByRef IsRad As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyN As Integer)
            Dim Upto As Integer
            Dim IE As Integer
            ' One IE variable, starting at -1, is passed to every call in node order and across
            ' all four springs of a node.
            IE = -1
            Upto = MyW.RES.EL.GetUpperBound(0)
            For ii As Integer = 0 To Upto
                If MyW.ActiveSpringsA(ii).IsActive(MyN) Then Setup_SoilSpringStrengthSPT(MyW.RES.EL(ii), MyW.ActiveSpringsA(ii), MySPT, MyN, SL_EQ, tempUserCode, MyW.AtRestV(ii, 0), IsRad, MyI, MyW.AtRestV(ii, MyN), IE)
                If MyW.ActiveSpringsB(ii).IsActive(MyN) Then Setup_SoilSpringStrengthSPT(MyW.RES.EL(ii), MyW.ActiveSpringsB(ii), MySPT, MyN, SL_EQ, tempUserCode, MyW.AtRestV(ii, 0), IsRad, MyI, MyW.AtRestV(ii, MyN), IE)
                ' Passive springs take ResultsRa in place of AtRestV. Column 0 is the first stage
                ' and column MyN is the current stage.
                If MyW.PassiveSpringsA(ii).IsActive(MyN) Then Setup_SoilSpringStrengthSPT(MyW.RES.EL(ii), MyW.PassiveSpringsA(ii), MySPT, MyN, SL_EQ, tempUserCode, MyW.ResultsRa(ii, 0), IsRad, MyI, MyW.ResultsRa(ii, MyN), IE)
                If MyW.PassiveSpringsB(ii).IsActive(MyN) Then Setup_SoilSpringStrengthSPT(MyW.RES.EL(ii), MyW.PassiveSpringsB(ii), MySPT, MyN, SL_EQ, tempUserCode, MyW.ResultsRa(ii, 0), IsRad, MyI, MyW.ResultsRa(ii, MyN), IE)
            Next

        End Sub
    End Class
End Module
