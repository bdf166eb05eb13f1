' Sums nodal stresses along a wall's line segments into resultant forces and moments for stage mm,
' relative to a reference x Fp and a reference height hw_a. Each segment goes down one of two
' paths. Segments flagged both at-bottom and key get full panel-by-panel treatment of soil, water,
' wave, flow, surcharge and wall friction. Every other segment jumps to key1, where only base
' water and wave terms are counted. Both routines collect everything in local accumulators and
' copy them to the ByRef outputs only after the last segment, so the caller sees no partial
' results. Calc_RT_Wall_M_F_OverPier follows the same pattern without wave and flow terms, and
' scales values at nodes below a ground level by spacing ratios.
Imports System.Math
Imports GeometryLibNet

Partial Module WallStressCalculator

    ''' <summary>
    ''' Callers pass and receive values through ByRef parameters. mm selects the stage column of
    ''' every per-node array. side chooses which xDir value counts as the active face. Fp is the x
    ''' about which vertical forces are taken, and hw_a is the height about which horizontal forces
    ''' are taken. ha_a is part of the signature only.
    ''' </summary>
    Public Sub Calc_RT_Wall_M_F_Over(ByRef mm As Integer, ByRef wall As WallData, ByRef stage As StageListHelpers.StageSettings, ByRef side As Integer, ByRef FHAta As Double, ByRef FHActa As Double, ByRef Ha As Double, ByRef Hp As Double, ByRef Vnet As Double, _
                                     ByRef ha_a As Double, ByRef Fp As Double, ByRef hw_a As Double, ByRef wma As WallAnalysis.RetainingWall, ByRef Ws As Double, ByRef Uw As Double, ByRef Qv_Pos As Double, ByRef Qv_Neg As Double, ByRef Ws_M As Double, ByRef Uw_M As Double, _
                                     ByRef Qv_Pos_M As Double, ByRef Qv_Neg_M As Double, ByRef Hp_Soil_M As Double, ByRef Hp_Water_M As Double, ByRef Hp_Load_M As Double, ByRef Ha_Load_M As Double, ByRef Ha_Water_M As Double, _
                                     ByRef Hp_Soil As Double, ByRef Ha_Soil As Double, ByRef Hp_Water As Double, ByRef Ha_Water As Double, ByRef Hp_Load As Double, ByRef Ha_Load As Double, ByRef Uw_Base As Double, ByRef Fw As Double, ByRef Fw_M As Double, ByRef Ha_Soil_M As Double, ByRef Uw_Base_M As Double, _
                                     ByRef Wave_Pos As Double, ByRef Wave_Pos_M As Double, ByRef Wave_Neg As Double, ByRef Wave_Neg_M As Double, ByRef Ha_Wave As Double, ByRef Hp_Wave As Double, ByRef Ha_Wave_M As Double, ByRef Hp_Wave_M As Double, _
                                     ByRef Ha_Flow As Double, ByRef Hp_Flow As Double, ByRef Ha_Flow_M As Double, ByRef Hp_Flow_M As Double)
        ' Every accumulator is a local Double that starts at 0. An M suffix marks the moment that
        ' pairs with a force sum. sumMf and sumMe are the two opposing moment totals, and they end
        ' up in FHActa and FHAta.
        Dim sumHa, sumHp, sumVpos, sumVneg, sumMf, sumMe As Double
        Dim u As Integer
        ' frWalli is declared outside the segment loop. It keeps its default of 0 until the
        ' UseWallFRA branch assigns it, and after that it carries its last value from panel to
        ' panel.
        Dim frWalli, sumWs, sumUw, sumWsM, sumUwM, sumFw, sumFwM, sumHaSoil, sumHpSoil, sumHpSoilM, sumHaSoilM As Double
        Dim sumQvPos, sumQvNeg, sumQvPosM, sumQvNegM, sumHpLoad, sumHaLoad, sumHpLoadM, sumHaLoadM, sumUwBase, sumUwBaseM As Double
        Dim sumHaWater, sumHpWater, sumHaWaterM, sumHpWaterM As Double
        Dim sumWavePos, sumWavePosM, sumWaveNeg, sumWaveNegM, sumHaWave, sumHpWave, sumHaWaveM, sumHpWaveM As Double
        Dim sumHaFlow, sumHpFlow, sumHaFlowM, sumHpFlowM As Double
        Try
            Dim P_p, Qv1, P_h, Up1, ActiveBackWallAdhesion, Flow1, Up_x, Wave_x, dy, dx As Double
            Dim np, j As Integer
            Dim Rxi, Rx, Ryi As Double
            Dim Wave1, Qh1 As Double
            ' If LineSegments is Nothing, GetUpperBound throws here and the Catch rethrows it
            ' with all outputs unchanged.
            For j = BinaryResources.GetInt(1) To wall.LineSegments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                ' A segment with no IsAtBot array skips both paths. It falls through to Continue
                ' For and contributes nothing.
                If Not wall.LineSegments(j).IsAtBot Is Nothing Then
                    ' A segment whose IsAtBot and IsKey flags at index GetInt(1) are not both set
                    ' is sent to key1 for base water handling. Only segments with both flags set
                    ' reach the full treatment below.
                    If Not (If(wall.LineSegments(j).IsAtBot(BinaryResources.GetInt(1)), 1, 0) = BinaryResources.GetInt(1) And If(wall.LineSegments(j).IsKey(BinaryResources.GetInt(1)), 1, 0) = BinaryResources.GetInt(1)) Then
                        GoTo key1
                    End If
                    If Not wall.LineSegments(j).xp Is Nothing Then
                        np = wall.LineSegments(j).xp.GetUpperBound(BinaryResources.GetInt(1))
                        Dim xx, yy As Double
                        ' The powered x and y differences between the first and last node are
                        ' combined under Math.Sqrt, giving an end-to-end size for the segment.
                        xx = Math.Pow(wall.LineSegments(j).xp(np) - wall.LineSegments(j).xp(BinaryResources.GetInt(1)), BinaryResources.GetDouble(11))
                        yy = Math.Pow(wall.LineSegments(j).yp(np) - wall.LineSegments(j).yp(BinaryResources.GetInt(1)), BinaryResources.GetDouble(11))
                        ' A segment whose end-to-end size equals the GetDouble(8) value is skipped
                        ' whole. Its panels are never integrated.
                        If Math.Sqrt(xx + yy) <> BinaryResources.GetDouble(8) Then
                            ' Each pass handles one panel between node u and the next node. yp and
                            ' every per-node array indexed here must reach as far as xp, or
                            ' indexing throws and the Catch rethrows.
                            For u = BinaryResources.GetInt(1) To np - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                dx = Math.Abs(wall.LineSegments(j).xp(u + BinaryResources.GetInt(0)) - wall.LineSegments(j).xp(u))
                                dy = Math.Abs(wall.LineSegments(j).yp(u + BinaryResources.GetInt(0)) - wall.LineSegments(j).yp(u))
                                ' Rxi and Ryi combine the two node coordinates with the
                                ' GetDouble(17) factor. They give the panel's reference x for
                                ' vertical-force arms and its reference height for water, wave,
                                ' flow and load arms.
                                Rxi = BinaryResources.GetDouble(17) * (wall.LineSegments(j).xp(u + BinaryResources.GetInt(0)) + wall.LineSegments(j).xp(u))
                                ' Rx starts equal to Rxi. It changes only through the trapezoid
                                ' offset further down, and it is used only as the friction moment
                                ' arm.
                                Rx = Rxi
                                Ryi = BinaryResources.GetDouble(17) * (wall.LineSegments(j).yp(u + BinaryResources.GetInt(0)) + wall.LineSegments(j).yp(u))

                                ' Vertical soil stress sy at both nodes is scaled by GetDouble(17)
                                ' and by the panel's horizontal extent dx. A vertical panel
                                ' therefore has dx of 0 and adds no weight.
                                P_p = BinaryResources.GetDouble(17) * (wall.LineSegments(j).sy(u, mm) + wall.LineSegments(j).sy(u + BinaryResources.GetInt(0), mm)) * dx
                                sumVpos = sumVpos + P_p
                                ' The lever arm is signed. With Fp 5 and Rxi 2 the arm is 3, so a
                                ' P_p of 10 adds 30 to sumMf. With Rxi 7 the same load subtracts
                                ' 20.
                                sumMf = sumMf + P_p * (Fp - Rxi)
                                sumWs = sumWs + P_p
                                ' sumWsM uses Abs of the arm, so Ws_M is a magnitude while sumMf
                                ' keeps the sign. With Fp 5 and Rxi 6, sumMf loses P_p and sumWsM
                                ' gains P_p.
                                sumWsM = sumWsM + P_p * Abs(Fp - Rxi)
                                ' Uplift Up_x and vertical wave Wave_x use the same node-pair form
                                ' as P_p over dx.
                                Up_x = BinaryResources.GetDouble(17) * (wall.LineSegments(j).up(u, mm) + wall.LineSegments(j).up(u + BinaryResources.GetInt(0), mm)) * dx
                                Wave_x = BinaryResources.GetDouble(17) * (wall.LineSegments(j).uWave(u, mm) + wall.LineSegments(j).uWave(u + BinaryResources.GetInt(0), mm)) * dx
                                ' Both branches add uplift to sumVpos, sumMf, sumUw and sumUwM in
                                ' the same way. Only the False branch also puts Wave_x into
                                ' sumVpos and sumMf. Wave_x is still sorted into the wave sums
                                ' below in either case.
                                If wall.UseDriveAtBackEdge = False Then
                                    sumVpos = sumVpos + Up_x
                                    sumVpos = sumVpos + Wave_x
                                    sumMf = sumMf + Up_x * (Fp - Rxi)
                                    sumMf = sumMf + Wave_x * (Fp - Rxi)
                                    sumUw = sumUw + Up_x
                                    sumUwM = sumUwM + Up_x * (Fp - Rxi)
                                Else
                                    sumVpos = sumVpos + Up_x
                                    sumMf = sumMf + Up_x * (Fp - Rxi)
                                    sumUw = sumUw + Up_x
                                    sumUwM = sumUwM + Up_x * (Fp - Rxi)
                                End If

                                ' The vertical wave is split by its sign and by the panel's yDir.
                                ' With yDir -1, a value at or above GetDouble(8) counts as
                                ' positive wave. With yDir equal to GetInt(0), that rule is
                                ' reversed. Any other yDir leaves the wave sums untouched. Moments
                                ' here always use Abs(Fp - Rxi).
                                If Wave_x <> BinaryResources.GetDouble(8) Then
                                    If wall.LineSegments(j).yDir(u) = -1 Then
                                        If Wave_x >= BinaryResources.GetDouble(8) Then
                                            sumWavePos = sumWavePos + Wave_x
                                            sumWavePosM = sumWavePosM + Wave_x * Abs(Fp - Rxi)
                                        Else
                                            sumWaveNeg = sumWaveNeg + Abs(Wave_x)
                                            sumWaveNegM = sumWaveNegM + Abs(Wave_x) * Abs(Fp - Rxi)
                                        End If
                                    Else
                                        If wall.LineSegments(j).yDir(u) = BinaryResources.GetInt(0) Then
                                            If Wave_x >= BinaryResources.GetDouble(8) Then
                                                sumWaveNeg = sumWaveNeg + Abs(Wave_x)
                                                sumWaveNegM = sumWaveNegM + Abs(Wave_x) * Abs(Fp - Rxi)
                                            Else
                                                sumWavePos = sumWavePos + Abs(Wave_x)
                                                sumWavePosM = sumWavePosM + Abs(Wave_x) * Abs(Fp - Rxi)
                                            End If
                                        End If
                                    End If
                                End If

                                ' Vertical surcharge Qv1 is integrated over dx like the soil
                                ' weight.
                                Qv1 = BinaryResources.GetDouble(17) * (wall.LineSegments(j).qy(u, mm) + wall.LineSegments(j).qy(u + BinaryResources.GetInt(0), mm)) * dx

                                ' The surcharge arm flips sign when side equals GetInt(0). With Fp
                                ' 5 and Rxi 2, ss is 3 on other sides and -3 on that side.
                                Dim ss As Double = Fp - Rxi
                                If side = BinaryResources.GetInt(0) Then ss = Rxi - Fp

                                ' Qv1 above GetDouble(8) adds to the positive vertical sums and
                                ' sumMf. Anything else is negated and added to sumVneg and sumMe,
                                ' so Qv_Neg collects positive amounts that Vnet later subtracts.
                                If Qv1 > BinaryResources.GetDouble(8) Then
                                    sumVpos = sumVpos + Qv1
                                    sumMf = sumMf + Qv1 * ss
                                    sumQvPos = sumQvPos + Qv1
                                    sumQvPosM = sumQvPosM + Qv1 * ss
                                Else
                                    ' Because the value is negated, a Qv1 of -6 with ss 2 adds 6
                                    ' to sumVneg and 12 to sumMe.
                                    sumVneg = sumVneg + -Qv1
                                    sumMe = sumMe + -Qv1 * ss
                                    sumQvNeg = sumQvNeg + -Qv1
                                    sumQvNegM = sumQvNegM + -Qv1 * ss
                                End If

                                ' dhw multiplies the cohesion part of the wall adhesion. It keeps
                                ' its initial GetDouble(8) value unless UseWallFRA is on.
                                Dim dhw As Double = BinaryResources.GetDouble(8)

                                ' With UseWallFRA on, frWalli is recomputed from node u's frj
                                ' through SoilSpringSetup for this retaining wall. With it off,
                                ' frWalli keeps whatever value it already holds, which is its
                                ' default of 0 unless an earlier pass assigned it.
                                If stage.UseWallFRA = True Then
                                    frWalli = SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(wma, wall.LineSegments(j).frj(u))
                                    SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(wma, wall.LineSegments(j).frj(u + BinaryResources.GetInt(0)))
                                    ' The adhesion factor comes from the wall's adhesionPerSu
                                    ' divided by the GetDouble(88) value.
                                    dhw = wma.adhesionPerSu / BinaryResources.GetDouble(88)
                                End If

                                ' stressU belongs to node u and stressNext to the next
                                ' node, and either may be larger. Each is the larger of the sxi
                                ' and sxj stresses at its own node.
                                Dim stressU As Double = Math.Max(wall.LineSegments(j).sxi(u, mm), wall.LineSegments(j).sxj(u, mm))
                                Dim stressNext As Double = Math.Max(wall.LineSegments(j).sxi(u + BinaryResources.GetInt(0), mm), wall.LineSegments(j).sxj(u + BinaryResources.GetInt(0), mm))
                                ' Horizontal soil force uses dy, the panel's vertical extent. A
                                ' panel whose two yp values are equal has dy of 0 and adds no
                                ' horizontal soil force.
                                P_h = BinaryResources.GetDouble(17) * (stressU + stressNext) * dy

                                ' Zz, the soil force height, defaults to Ryi. It is replaced only
                                ' when the panel spans some height. Water, wave, flow and load
                                ' moments further down keep using Ryi, not Zz.
                                Dim Zz As Double = Ryi
                                Dim dZret As Double
                                ' Rx moves only for panels whose nodes differ in x and whose xDir
                                ' is -1 or GetInt(0). The new value is node u's x plus the offset
                                ' GeometryHelpers.TrapezoidRight_Center returns for the signed
                                ' spacing and the two end stresses.
                                If wall.LineSegments(j).xp(u) <> wall.LineSegments(j).xp(u + BinaryResources.GetInt(0)) Then
                                    If wall.LineSegments(j).xDir(u) = -1 Or wall.LineSegments(j).xDir(u) = BinaryResources.GetInt(0) Then
                                        Dim x0 As Double = wall.LineSegments(j).xp(u)
                                        dZret = wall.LineSegments(j).xp(u + BinaryResources.GetInt(0)) - wall.LineSegments(j).xp(u)
                                        Rx = x0 + GeometryHelpers.TrapezoidRight_Center(dZret, stressU, stressNext)
                                    End If
                                End If
                                ' The same offset is applied in y. It is taken from node u's
                                ' height using the signed yp spacing, so it follows the node order
                                ' and not the absolute dy.
                                If wall.LineSegments(j).yp(u) <> wall.LineSegments(j).yp(u + BinaryResources.GetInt(0)) Then
                                    Dim z0 As Double = wall.LineSegments(j).yp(u)
                                    dZret = wall.LineSegments(j).yp(u + BinaryResources.GetInt(0)) - wall.LineSegments(j).yp(u)
                                    Zz = z0 + GeometryHelpers.TrapezoidRight_Center(dZret, stressU, stressNext)
                                End If

                                ' For side up to GetInt(1), the active face is xDir equal to
                                ' GetInt(0). For any larger side, the active face is xDir -1.
                                ' Every other xDir value is treated as passive. Active terms are
                                ' dropped when UseDriveAtBackEdge is True, while passive terms are
                                ' always kept.
                                If side <= BinaryResources.GetInt(1) Then
                                    If wall.LineSegments(j).xDir(u) = BinaryResources.GetInt(0) Then
                                        If wall.UseDriveAtBackEdge = False Then
                                            sumHa = sumHa + P_h
                                            ' Soil moments use Zz - hw_a. With Zz 3 and hw_a 1, a
                                            ' P_h of 15 adds 30 to sumMe and sumHaSoilM.
                                            sumMe = sumMe + P_h * (Zz - hw_a)
                                            sumHaSoil = sumHaSoil + P_h
                                            sumHaSoilM = sumHaSoilM + P_h * (Zz - hw_a)
                                            ' Adhesion is the normal force P_h times the tangent
                                            ' of frWalli plus GetDouble(12) minus the panel angle
                                            ' an(u). A cohesion term of ci(u) times dy times dhw
                                            ' is added to it.
                                            ActiveBackWallAdhesion = P_h * Tan(frWalli + BinaryResources.GetDouble(12) - wall.LineSegments(j).an(u)) + wall.LineSegments(j).ci(u) * dy * dhw
                                            ' Adhesion reaches sumFw and sumFwM only when frWalli
                                            ' differs from GetDouble(8). Its moment uses Abs(Fp -
                                            ' Rx), where Rx may carry the trapezoid offset. sumFw
                                            ' later raises Vnet, and sumFwM raises FHActa.
                                            If frWalli <> BinaryResources.GetDouble(8) Then
                                                sumFw = sumFw + ActiveBackWallAdhesion
                                                sumFwM = sumFwM + ActiveBackWallAdhesion * Abs(Fp - Rx)
                                            End If
                                        End If
                                    Else
                                        ' Passive soil goes into sumHp and sumMf whatever
                                        ' UseDriveAtBackEdge is set to.
                                        sumHp = sumHp + P_h
                                        sumMf = sumMf + P_h * (Zz - hw_a)
                                        sumHpSoil = sumHpSoil + P_h
                                        sumHpSoilM = sumHpSoilM + P_h * (Zz - hw_a)
                                    End If
                                Else
                                    If wall.LineSegments(j).xDir(u) = -1 Then
                                        If wall.UseDriveAtBackEdge = False Then
                                            sumHa = sumHa + P_h
                                            sumMe = sumMe + P_h * (Zz - hw_a)
                                            sumHaSoil = sumHaSoil + P_h
                                            sumHaSoilM = sumHaSoilM + P_h * (Zz - hw_a)
                                            ' Cos is tested before Tan, so the tangent is not
                                            ' taken where the cosine equals GetDouble(8). On this
                                            ' side friction is counted only for frWalli strictly
                                            ' above GetDouble(8), a tighter gate than the
                                            ' inequality used for the other side.
                                            If Cos(frWalli + BinaryResources.GetDouble(12) - wall.LineSegments(j).an(u)) <> BinaryResources.GetDouble(8) Then
                                                ActiveBackWallAdhesion = P_h * Tan(frWalli + BinaryResources.GetDouble(12) - wall.LineSegments(j).an(u)) + wall.LineSegments(j).ci(u) * dy * dhw
                                                If frWalli > BinaryResources.GetDouble(8) Then
                                                    sumFw = sumFw + ActiveBackWallAdhesion
                                                    sumFwM = sumFwM + ActiveBackWallAdhesion * Abs(Fp - Rx)
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' This mirrors the passive branch above, for the case
                                        ' where the active face is xDir -1.
                                        sumHp = sumHp + P_h
                                        sumMf = sumMf + P_h * (Zz - hw_a)
                                        sumHpSoil = sumHpSoil + P_h
                                        sumHpSoilM = sumHpSoilM + P_h * (Zz - hw_a)
                                    End If
                                End If
                                ' Pore water Up1, horizontal wave Wave1 and flow Flow1 are
                                ' integrated over dy. Their moments use Ryi, not the trapezoid
                                ' height Zz.
                                Up1 = BinaryResources.GetDouble(17) * (wall.LineSegments(j).up(u, mm) + wall.LineSegments(j).up(u + BinaryResources.GetInt(0), mm)) * dy
                                Wave1 = BinaryResources.GetDouble(17) * (wall.LineSegments(j).uWave(u, mm) + wall.LineSegments(j).uWave(u + BinaryResources.GetInt(0), mm)) * dy
                                Flow1 = BinaryResources.GetDouble(17) * (wall.LineSegments(j).uFlow(u, mm) + wall.LineSegments(j).uFlow(u + BinaryResources.GetInt(0), mm)) * dy
                                If side <= BinaryResources.GetInt(1) Then
                                    If wall.LineSegments(j).xDir(u) = BinaryResources.GetInt(0) Then
                                        ' On the active face, the three water-type forces enter
                                        ' sumHa and sumMe only when UseDriveAtBackEdge is False.
                                        ' Only Up1 also goes to the Ha_Water sums. The wave and
                                        ' flow split below runs regardless of the flag.
                                        If wall.UseDriveAtBackEdge = False Then
                                            sumHa = sumHa + Up1
                                            sumMe = sumMe + Up1 * (Ryi - hw_a)
                                            sumHaWater = sumHaWater + Up1
                                            sumHaWaterM = sumHaWaterM + Up1 * (Ryi - hw_a)

                                            sumHa = sumHa + Wave1
                                            sumMe = sumMe + Wave1 * (Ryi - hw_a)
                                            sumHa = sumHa + Flow1
                                            sumMe = sumMe + Flow1 * (Ryi - hw_a)
                                        End If

                                        ' On the active face, a Wave1 above GetDouble(8) counts as
                                        ' active wave. One below counts as passive wave, stored as
                                        ' a magnitude. A value equal to GetDouble(8) goes to
                                        ' neither.
                                        If Wave1 > BinaryResources.GetDouble(8) Then
                                            sumHaWave = sumHaWave + Wave1
                                            sumHaWaveM = sumHaWaveM + Wave1 * (Ryi - hw_a)
                                        Else
                                            If Wave1 < BinaryResources.GetDouble(8) Then
                                                sumHpWave = sumHpWave + Abs(Wave1)
                                                sumHpWaveM = sumHpWaveM + Abs(Wave1) * (Ryi - hw_a)
                                            End If
                                        End If
                                        ' Flow follows the same sign rule as wave. A Flow1 of -3
                                        ' on the active face adds 3 to Hp_Flow.
                                        If Flow1 > BinaryResources.GetDouble(8) Then
                                            sumHaFlow = sumHaFlow + Flow1
                                            sumHaFlowM = sumHaFlowM + Flow1 * (Ryi - hw_a)
                                        Else
                                            If Flow1 < BinaryResources.GetDouble(8) Then
                                                sumHpFlow = sumHpFlow + Abs(Flow1)
                                                sumHpFlowM = sumHpFlowM + Abs(Flow1) * (Ryi - hw_a)
                                            End If
                                        End If
                                    Else
                                        ' On the passive face all three water-type forces are
                                        ' added signed to sumHp and sumMf, with no
                                        ' UseDriveAtBackEdge check. The wave and flow sign split
                                        ' below is the reverse of the active face.
                                        sumHp = sumHp + Up1
                                        sumMf = sumMf + Up1 * (Ryi - hw_a)
                                        sumHp = sumHp + Wave1
                                        sumMf = sumMf + Wave1 * (Ryi - hw_a)
                                        sumHp = sumHp + Flow1
                                        sumMf = sumMf + Flow1 * (Ryi - hw_a)
                                        sumHpWater = sumHpWater + Up1
                                        sumHpWaterM = sumHpWaterM + Up1 * (Ryi - hw_a)

                                        ' On the passive face a positive Wave1 counts toward
                                        ' Hp_Wave, and a negative one counts toward Ha_Wave as a
                                        ' magnitude.
                                        If Wave1 > BinaryResources.GetDouble(8) Then
                                            sumHpWave = sumHpWave + Abs(Wave1)
                                            sumHpWaveM = sumHpWaveM + Abs(Wave1) * (Ryi - hw_a)
                                        Else
                                            If Wave1 < BinaryResources.GetDouble(8) Then
                                                sumHaWave = sumHaWave + Abs(Wave1)
                                                sumHaWaveM = sumHaWaveM + Abs(Wave1) * (Ryi - hw_a)
                                            End If
                                        End If
                                        If Flow1 > BinaryResources.GetDouble(8) Then
                                            sumHpFlow = sumHpFlow + Abs(Flow1)
                                            sumHpFlowM = sumHpFlowM + Abs(Flow1) * (Ryi - hw_a)
                                        Else
                                            If Flow1 < BinaryResources.GetDouble(8) Then
                                                sumHaFlow = sumHaFlow + Abs(Flow1)
                                                sumHaFlowM = sumHaFlowM + Abs(Flow1) * (Ryi - hw_a)
                                            End If
                                        End If
                                    End If
                                Else
                                    ' This mirrors the block above for sides beyond GetInt(1),
                                    ' where xDir -1 marks the active face.
                                    If wall.LineSegments(j).xDir(u) = -1 Then
                                        If wall.UseDriveAtBackEdge = False Then
                                            ' Only the sums into sumHa and sumMe are gated by
                                            ' UseDriveAtBackEdge here. The wave and flow
                                            ' classification still runs for every active-face
                                            ' panel.
                                            sumHa = sumHa + Up1
                                            sumMe = sumMe + Up1 * (Ryi - hw_a)
                                            sumHa = sumHa + Wave1
                                            sumMe = sumMe + Wave1 * (Ryi - hw_a)
                                            sumHaWater = sumHaWater + Up1
                                            sumHaWaterM = sumHaWaterM + Up1 * (Ryi - hw_a)
                                            sumHa = sumHa + Flow1
                                            sumMe = sumMe + Flow1 * (Ryi - hw_a)
                                        End If
                                        If Wave1 > BinaryResources.GetDouble(8) Then
                                            sumHaWave = sumHaWave + Wave1
                                            sumHaWaveM = sumHaWaveM + Wave1 * (Ryi - hw_a)
                                        Else
                                            If Wave1 < BinaryResources.GetDouble(8) Then
                                                sumHpWave = sumHpWave + Abs(Wave1)
                                                sumHpWaveM = sumHpWaveM + Abs(Wave1) * (Ryi - hw_a)
                                            End If
                                        End If
                                        If Flow1 > BinaryResources.GetDouble(8) Then
                                            sumHaFlow = sumHaFlow + Flow1
                                            sumHaFlowM = sumHaFlowM + Flow1 * (Ryi - hw_a)
                                        Else
                                            If Flow1 < BinaryResources.GetDouble(8) Then
                                                sumHpFlow = sumHpFlow + Abs(Flow1)
                                                sumHpFlowM = sumHpFlowM + Abs(Flow1) * (Ryi - hw_a)
                                            End If
                                        End If
                                    Else
                                        ' Passive-face handling for the larger sides matches the
                                        ' earlier passive branch term for term.
                                        sumHp = sumHp + Up1
                                        sumMf = sumMf + Up1 * (Ryi - hw_a)
                                        sumHp = sumHp + Wave1
                                        sumMf = sumMf + Wave1 * (Ryi - hw_a)
                                        sumHp = sumHp + Flow1
                                        sumMf = sumMf + Flow1 * (Ryi - hw_a)
                                        sumHpWater = sumHpWater + Up1
                                        sumHpWaterM = sumHpWaterM + Up1 * (Ryi - hw_a)
                                        If Wave1 > BinaryResources.GetDouble(8) Then
                                            sumHpWave = sumHpWave + Abs(Wave1)
                                            sumHpWaveM = sumHpWaveM + Abs(Wave1) * (Ryi - hw_a)
                                        Else
                                            If Wave1 < BinaryResources.GetDouble(8) Then
                                                sumHaWave = sumHaWave + Abs(Wave1)
                                                sumHaWaveM = sumHaWaveM + Abs(Wave1) * (Ryi - hw_a)
                                            End If
                                        End If
                                        If Flow1 > BinaryResources.GetDouble(8) Then
                                            sumHpFlow = sumHpFlow + Abs(Flow1)
                                            sumHpFlowM = sumHpFlowM + Abs(Flow1) * (Ryi - hw_a)
                                        Else
                                            If Flow1 < BinaryResources.GetDouble(8) Then
                                                sumHaFlow = sumHaFlow + Abs(Flow1)
                                                sumHaFlowM = sumHaFlowM + Abs(Flow1) * (Ryi - hw_a)
                                            End If
                                        End If
                                    End If
                                End If

                                ' Horizontal surcharge Qh1 is integrated over dy. When it equals
                                ' GetDouble(8), the whole load block is skipped.
                                Qh1 = BinaryResources.GetDouble(17) * (wall.LineSegments(j).qx(u, mm) + wall.LineSegments(j).qx(u + BinaryResources.GetInt(0), mm)) * dy
                                If Qh1 <> BinaryResources.GetDouble(8) Then
                                    ' For side up to GetInt(1), Qh1 is added signed.
                                    If side <= BinaryResources.GetInt(1) Then
                                        If wall.LineSegments(j).xDir(u) = BinaryResources.GetInt(0) Then
                                            If wall.UseDriveAtBackEdge = False Then
                                                sumHa = sumHa + Qh1
                                                sumMe = sumMe + Qh1 * (Ryi - hw_a)
                                                sumHaLoad = sumHaLoad + Qh1
                                                sumHaLoadM = sumHaLoadM + Qh1 * (Ryi - hw_a)
                                            End If
                                        Else
                                            sumHp = sumHp + Qh1
                                            sumMf = sumMf + Qh1 * (Ryi - hw_a)
                                            sumHpLoad = sumHpLoad + Qh1
                                            sumHpLoadM = sumHpLoadM + Qh1 * (Ryi - hw_a)
                                        End If
                                    Else
                                        ' For larger sides Abs(Qh1) is used, so a Qh1 of -4 adds 4
                                        ' to sumHa or sumHp and never reduces them.
                                        If wall.LineSegments(j).xDir(u) = -1 Then
                                            If wall.UseDriveAtBackEdge = False Then
                                                sumHa = sumHa + Abs(Qh1)
                                                sumMe = sumMe + Abs(Qh1) * (Ryi - hw_a)
                                                sumHaLoad = sumHaLoad + Abs(Qh1)
                                                sumHaLoadM = sumHaLoadM + Abs(Qh1) * (Ryi - hw_a)
                                            End If
                                        Else
                                            sumHp = sumHp + Abs(Qh1)
                                            sumMf = sumMf + Abs(Qh1) * (Ryi - hw_a)
                                            sumHpLoad = sumHpLoad + Abs(Qh1)
                                            sumHpLoadM = sumHpLoadM + Abs(Qh1) * (Ryi - hw_a)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
                ' Continue For keeps the key1 block reachable only through the GoTo. Segments that
                ' ran the full path, or that had no IsAtBot, xp or size, go straight to the next
                ' j.
                Continue For
' Base water path. Vertical uplift and wave on these segments reduce Vnet through sumVneg, and any
' panel with height also adds horizontal water and wave. These horizontal terms carry no moment.
key1:
                ' A segment with no xp array adds nothing here either.
                If Not wall.LineSegments(j).xp Is Nothing Then
                    np = wall.LineSegments(j).xp.GetUpperBound(BinaryResources.GetInt(1))
                    For u = BinaryResources.GetInt(1) To np - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        dx = Math.Abs(wall.LineSegments(j).xp(u + BinaryResources.GetInt(0)) - wall.LineSegments(j).xp(u))
                        dy = Math.Abs(wall.LineSegments(j).yp(u + BinaryResources.GetInt(0)) - wall.LineSegments(j).yp(u))

                        ' The same Rxi and Ryi construction as the full path is used. Only Rxi
                        ' feeds a moment here.
                        Rxi = BinaryResources.GetDouble(17) * (wall.LineSegments(j).xp(u + BinaryResources.GetInt(0)) + wall.LineSegments(j).xp(u))
                        Ryi = BinaryResources.GetDouble(17) * (wall.LineSegments(j).yp(u + BinaryResources.GetInt(0)) + wall.LineSegments(j).yp(u))
                        Up_x = BinaryResources.GetDouble(17) * (wall.LineSegments(j).up(u, mm) + wall.LineSegments(j).up(u + BinaryResources.GetInt(0), mm)) * dx
                        Wave_x = BinaryResources.GetDouble(17) * (wall.LineSegments(j).uWave(u, mm) + wall.LineSegments(j).uWave(u + BinaryResources.GetInt(0), mm)) * dx
                        ' Uplift and vertical wave are added signed to sumVneg, which Vnet
                        ' subtracts. A Wave_x of -2 therefore raises Vnet by 2.
                        sumVneg = sumVneg + Up_x
                        sumVneg = sumVneg + Wave_x

                        ' The uplift moment goes into sumMe as an absolute value whatever the sign
                        ' of the arm. An Up_x of 8 with Fp - Rxi of -2 adds 16.
                        sumMe = sumMe + Abs(Up_x * (Fp - Rxi))
                        ' A wave above GetDouble(8) counts as negative wave and goes into sumMe.
                        ' Anything else, including a value equal to GetDouble(8), counts as
                        ' positive wave and goes into sumMf. Both moments are taken as absolute
                        ' values.
                        If Wave_x > BinaryResources.GetDouble(8) Then
                            sumWaveNeg = sumWaveNeg + Abs(Wave_x)
                            sumWaveNegM = sumWaveNegM + Abs(Wave_x) * Abs(Fp - Rxi)
                            sumMe = sumMe + Abs(Wave_x * (Fp - Rxi))
                        Else
                            sumWavePos = sumWavePos + Abs(Wave_x)
                            sumWavePosM = sumWavePosM + Abs(Wave_x) * Abs(Fp - Rxi)
                            sumMf = sumMf + Abs(Wave_x * (Fp - Rxi))
                        End If
                        ' Base uplift is recorded in Uw_Base only when Up_x differs from
                        ' GetDouble(8). Its moment uses an absolute arm.
                        If Up_x <> BinaryResources.GetDouble(8) Then
                            sumUwBase = sumUwBase + Up_x
                            sumUwBaseM = sumUwBaseM + Up_x * Abs(Fp - Rxi)
                        End If
                        ' Horizontal water is added only for panels with dy above GetDouble(8).
                        ' Flat base panels skip it.
                        If dy > BinaryResources.GetDouble(8) Then
                            Up1 = BinaryResources.GetDouble(17) * (wall.LineSegments(j).up(u, mm) + wall.LineSegments(j).up(u + BinaryResources.GetInt(0), mm)) * dy

                            ' The face rule is the same as in the full path, but active terms are
                            ' not gated by UseDriveAtBackEdge here.
                            If side <= BinaryResources.GetInt(1) Then
                                If wall.LineSegments(j).xDir(u) = BinaryResources.GetInt(0) Then
                                    sumHa = sumHa + Up1
                                    sumHaWater = sumHaWater + Up1
                                Else
                                    sumHp = sumHp + Up1
                                    sumHpWater = sumHpWater + Up1
                                End If
                            Else
                                If wall.LineSegments(j).xDir(u) = -1 Then
                                    sumHa = sumHa + Up1
                                    sumHaWater = sumHaWater + Up1
                                Else
                                    sumHp = sumHp + Up1
                                    sumHpWater = sumHpWater + Up1
                                End If
                            End If
                            ' Wave1 here is added signed to whichever face the panel belongs to,
                            ' with no sign split into the opposite face as in the full path.
                            Wave1 = BinaryResources.GetDouble(17) * (wall.LineSegments(j).uWave(u, mm) + wall.LineSegments(j).uWave(u + BinaryResources.GetInt(0), mm)) * dy
                            If Wave1 <> BinaryResources.GetDouble(8) Then
                                If side <= BinaryResources.GetInt(1) Then
                                    If wall.LineSegments(j).xDir(u) = BinaryResources.GetInt(0) Then
                                        sumHa = sumHa + Wave1
                                        sumHaWave = sumHaWave + Wave1
                                    Else
                                        sumHp = sumHp + Wave1
                                        sumHpWave = sumHpWave + Wave1
                                    End If
                                Else
                                    If wall.LineSegments(j).xDir(u) = -1 Then
                                        sumHa = sumHa + Wave1
                                        sumHaWave = sumHaWave + Wave1
                                    Else
                                        sumHp = sumHp + Wave1
                                        sumHpWave = sumHpWave + Wave1
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' Outputs are written only after every segment has been processed. FHActa adds the
            ' friction moment to sumMf. For example, 120 plus 15 gives 135.
            FHActa = sumMf + sumFwM
            ' FHAta takes sumMe alone, with no friction term.
            FHAta = sumMe
            ' Vnet is the positive vertical sum minus the negative one, plus wall friction. For
            ' example, 200 minus 30 plus 12 gives 182.
            Vnet = sumVpos - sumVneg + sumFw
            ' The remaining outputs are plain copies of their accumulators.
            Ha = sumHa
            Hp = sumHp
            Hp_Soil = sumHpSoil
            Ha_Soil = sumHaSoil
            Hp_Water = sumHpWater
            Ha_Water = sumHaWater
            Hp_Load = sumHpLoad
            Ha_Load = sumHaLoad
            Qv_Neg_M = sumQvNegM
            Qv_Pos_M = sumQvPosM
            Ha_Load_M = sumHaLoadM
            Hp_Load_M = sumHpLoadM
            Hp_Soil_M = sumHpSoilM
            Ws_M = sumWsM
            Ha_Soil_M = sumHaSoilM
            Ha_Water_M = sumHaWaterM
            Uw_Base_M = sumUwBaseM
            Hp_Water_M = sumHpWaterM
            Uw_M = sumUwM
            Fw_M = sumFwM
            Uw_Base = sumUwBase
            Fw = sumFw
            Qv_Neg = sumQvNeg
            Qv_Pos = sumQvPos
            Ws = sumWs
            Uw = sumUw
            Wave_Pos = sumWavePos
            Wave_Pos_M = sumWavePosM
            Wave_Neg = sumWaveNeg
            Wave_Neg_M = sumWaveNegM
            Ha_Wave = sumHaWave
            Hp_Wave = sumHpWave
            Ha_Wave_M = sumHaWaveM
            Hp_Wave_M = sumHpWaveM
            Ha_Flow = sumHaFlow
            Hp_Flow = sumHpFlow
            Ha_Flow_M = sumHaFlowM
            Hp_Flow_M = sumHpFlowM
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same accumulation scheme as Calc_RT_Wall_M_F_Over, with no wave or flow terms. Soil, water
    ''' and load values at nodes below the ground level yg are scaled by spacing ratios. Soil
    ''' moments use Ryi instead of a trapezoid height, and the surcharge arm does not depend on
    ''' side.
    ''' </summary>
    Public Sub Calc_RT_Wall_M_F_OverPier(ByRef mm As Integer, ByRef wall As WallData, ByRef stage As StageListHelpers.StageSettings, ByRef side As Integer, ByRef FHAta As Double, ByRef FHActa As Double, ByRef Ha As Double, ByRef Hp As Double, ByRef Vnet As Double, _
                                         ByRef ha_a As Double, ByRef Fp As Double, ByRef hw_a As Double, ByRef wma As WallAnalysis.RetainingWall, ByRef Ws As Double, ByRef Uw As Double, ByRef Qv_Pos As Double, ByRef Qv_Neg As Double, ByRef Ws_M As Double, ByRef Uw_M As Double, _
                                         ByRef Qv_Pos_M As Double, ByRef Qv_Neg_M As Double, ByRef Hp_Soil_M As Double, ByRef Hp_Water_M As Double, ByRef Hp_Load_M As Double, ByRef Ha_Load_M As Double, ByRef Ha_Water_M As Double, _
                                         ByRef Hp_Soil As Double, ByRef Ha_Soil As Double, ByRef Hp_Water As Double, ByRef Ha_Water As Double, ByRef Hp_Load As Double, ByRef Ha_Load As Double, ByRef Uw_Base As Double, ByRef Fw As Double, ByRef Fw_M As Double, ByRef Ha_Soil_M As Double, ByRef Uw_Base_M As Double)
        Dim sumHa, sumHp, sumVpos, sumVneg, sumMf, sumMe As Double
        Dim u As Integer
        Dim frWalli, sumWs, sumUw, sumWsM, sumUwM, sumFw, sumFwM, sumHaSoil, sumHpSoil, sumHpSoilM, sumHaSoilM As Double
        Dim sumQvPos, sumQvNeg, sumQvPosM, sumQvNegM, sumHpLoad, sumHaLoad, sumHpLoadM, sumHaLoadM, sumUwBase, sumUwBaseM As Double
        Dim sumHaWater, sumHpWater, sumHaWaterM, sumHpWaterM As Double
        ' yg is the lower of two surface heights: the LeftSurface point at its upper bound and the
        ' RightSurface point at index GetInt(1). With heights 10 and 8, yg is 8.
        Dim yg As Double = System.Math.Min(stage.LeftSurface(stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y, stage.RightSurface(BinaryResources.GetInt(1)).Y)
        ' RatioS scales active soil below yg. With Sact 1.2 and SpaceH 2.4, a P_h of 40 becomes
        ' 20. These lines run before the Try, so a missing surface array throws straight to the
        ' caller.
        Dim RatioS As Double = wall.Sact / wall.SpaceH
        ' Rap scales passive soil below yg in the same way, using Spass over SpaceH.
        Dim Rap As Double = wall.Spass / wall.SpaceH
        Dim RatioW As Double = wall.WidthH / wall.WidthH
        Try
            Dim P_p, Qv1, P_h, Up1, Fr, Up_x, dy, dx As Double
            Dim np, j As Integer
            Dim Rxi, Rx, Ryi As Double
            Dim Qh1 As Double
            For j = BinaryResources.GetInt(1) To wall.LineSegments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If Not wall.LineSegments(j).IsAtBot Is Nothing Then
                    ' Here the IsAtBot and IsKey flags are read at stage index mm. The full path
                    ' runs only when both are set for that stage.
                    If Not (If(wall.LineSegments(j).IsAtBot(mm), 1, 0) = BinaryResources.GetInt(1) And If(wall.LineSegments(j).IsKey(mm), 1, 0) = BinaryResources.GetInt(1)) Then
                        GoTo key1
                    End If
                    If Not wall.LineSegments(j).xp Is Nothing Then
                        np = wall.LineSegments(j).xp.GetUpperBound(BinaryResources.GetInt(1))
                        Dim xx As Double = Math.Pow(wall.LineSegments(j).xp(np) - wall.LineSegments(j).xp(BinaryResources.GetInt(1)), BinaryResources.GetDouble(11))
                        Dim yy As Double = Math.Pow(wall.LineSegments(j).yp(np) - wall.LineSegments(j).yp(BinaryResources.GetInt(1)), BinaryResources.GetDouble(11))
                        If Math.Sqrt(xx + yy) <> BinaryResources.GetDouble(8) Then
                            For u = BinaryResources.GetInt(1) To np - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                dx = Math.Abs(wall.LineSegments(j).xp(u + BinaryResources.GetInt(0)) - wall.LineSegments(j).xp(u))
                                dy = Math.Abs(wall.LineSegments(j).yp(u + BinaryResources.GetInt(0)) - wall.LineSegments(j).yp(u))

                                Rxi = BinaryResources.GetDouble(17) * (wall.LineSegments(j).xp(u + BinaryResources.GetInt(0)) + wall.LineSegments(j).xp(u))
                                Rx = Rxi
                                Ryi = BinaryResources.GetDouble(17) * (wall.LineSegments(j).yp(u + BinaryResources.GetInt(0)) + wall.LineSegments(j).yp(u))
                                ' The vertical soil force carries a RatioW factor. Everything else
                                ' follows the same node-pair form over dx.
                                P_p = BinaryResources.GetDouble(17) * (wall.LineSegments(j).sy(u, mm) + wall.LineSegments(j).sy(u + BinaryResources.GetInt(0), mm)) * dx * RatioW
                                sumVpos = sumVpos + P_p
                                sumMf = sumMf + P_p * (Fp - Rxi)
                                sumWs = sumWs + P_p
                                sumWsM = sumWsM + P_p * Math.Abs(Fp - Rxi)
                                Up_x = BinaryResources.GetDouble(17) * (wall.LineSegments(j).up(u, mm) + wall.LineSegments(j).up(u + BinaryResources.GetInt(0), mm)) * dx * RatioW

                                If wall.UseDriveAtBackEdge = False Then
                                    sumVpos = sumVpos + Up_x
                                    sumMf = sumMf + Up_x * (Fp - Rxi)
                                    sumUw = sumUw + Up_x
                                    sumUwM = sumUwM + Up_x * (Fp - Rxi)
                                Else
                                    sumVpos = sumVpos + Up_x
                                    sumMf = sumMf + Up_x * (Fp - Rxi)
                                    sumUw = sumUw + Up_x
                                    sumUwM = sumUwM + Up_x * (Fp - Rxi)
                                End If

                                ' The surcharge arm is always Fp - Rxi here. With Fp 5 and Rxi 2,
                                ' a Qv1 of 10 adds 30 to sumMf on every side.
                                Qv1 = BinaryResources.GetDouble(17) * (wall.LineSegments(j).qy(u, mm) + wall.LineSegments(j).qy(u + BinaryResources.GetInt(0), mm)) * dx * RatioW

                                ' Values above GetDouble(8) add to the positive sums. Anything
                                ' else is negated into sumVneg and sumMe, as in the other routine.
                                If Qv1 > BinaryResources.GetDouble(8) Then
                                    sumVpos = sumVpos + Qv1
                                    sumMf = sumMf + Qv1 * (Fp - Rxi)
                                    sumQvPos = sumQvPos + Qv1
                                    sumQvPosM = sumQvPosM + Qv1 * (Fp - Rxi)
                                Else
                                    sumVneg = sumVneg + -Qv1
                                    sumMe = sumMe + -Qv1 * (Fp - Rxi)
                                    sumQvNeg = sumQvNeg + -Qv1
                                    sumQvNegM = sumQvNegM + -Qv1 * (Fp - Rxi)
                                End If

                                If stage.UseWallFRA = True Then
                                    frWalli = SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(wma, wall.LineSegments(j).frj(u))
                                    SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(wma, wall.LineSegments(j).frj(u + BinaryResources.GetInt(0)))
                                End If
                                ' P_h takes sxi at node u and sxj at the next node, with no
                                ' larger-of comparison at either node.
                                P_h = BinaryResources.GetDouble(17) * (wall.LineSegments(j).sxi(u, mm) + wall.LineSegments(j).sxj(u + BinaryResources.GetInt(0), mm)) * dy
                                ' Rx is shifted by the trapezoid offset under the same xDir
                                ' condition as before. No height offset is computed, so soil
                                ' moments use Ryi.
                                If wall.LineSegments(j).xp(u) <> wall.LineSegments(j).xp(u + BinaryResources.GetInt(0)) Then
                                    If wall.LineSegments(j).xDir(u) = -1 Or wall.LineSegments(j).xDir(u) = BinaryResources.GetInt(0) Then
                                        Dim x0 As Double = wall.LineSegments(j).xp(u)
                                        Dim dZret As Double = wall.LineSegments(j).xp(u + BinaryResources.GetInt(0)) - wall.LineSegments(j).xp(u)
                                        Rx = x0 + GeometryHelpers.TrapezoidRight_Center(dZret, wall.LineSegments(j).sxi(u, mm), wall.LineSegments(j).sxj(u + BinaryResources.GetInt(0), mm))
                                    End If
                                End If

                                If side <= BinaryResources.GetInt(1) Then

                                    If wall.LineSegments(j).xDir(u) = BinaryResources.GetInt(0) Then
                                        ' The scaling test reads only node u's yp and uses strict
                                        ' less-than. With yg 8, a panel starting at 7 is scaled
                                        ' and one starting at 8 is not.
                                        If wall.LineSegments(j).yp(u) < yg Then P_h = P_h * RatioS
                                        If wall.UseDriveAtBackEdge = False Then
                                            sumHa = sumHa + P_h
                                            sumMe = sumMe + P_h * (Ryi - hw_a)
                                            sumHaSoil = sumHaSoil + P_h
                                            sumHaSoilM = sumHaSoilM + P_h * (Ryi - hw_a)
                                            ' Friction here has no cohesion term. On this side it
                                            ' is added without any frWalli check.
                                            Fr = P_h * Tan(frWalli + BinaryResources.GetDouble(12) - wall.LineSegments(j).an(u))
                                            sumFw = sumFw + Fr
                                            sumFwM = sumFwM + Fr * Abs(Fp - Rx)
                                        End If
                                    Else
                                        ' Passive soil is scaled only for nodes strictly below yg,
                                        ' as on the other side.
                                        If wall.LineSegments(j).yp(u) < yg Then P_h = P_h * Rap
                                        sumHp = sumHp + P_h
                                        sumMf = sumMf + P_h * (Ryi - hw_a)
                                        sumHpSoil = sumHpSoil + P_h
                                        sumHpSoilM = sumHpSoilM + P_h * (Ryi - hw_a)
                                    End If
                                Else
                                    ' For sides beyond GetInt(1), xDir -1 is the active face, as
                                    ' in the other routine.
                                    If wall.LineSegments(j).xDir(u) = -1 Then

                                        If wall.LineSegments(j).yp(u) < yg Then P_h = P_h * RatioS
                                        If wall.UseDriveAtBackEdge = False Then
                                            sumHa = sumHa + P_h
                                            sumMe = sumMe + P_h * (Ryi - hw_a)
                                            sumHaSoil = sumHaSoil + P_h
                                            sumHaSoilM = sumHaSoilM + P_h * (Ryi - hw_a)
                                            ' The cosine guard comes before the tangent. Unlike
                                            ' the other routine, there is no frWalli gate here.
                                            If Cos(frWalli + BinaryResources.GetDouble(12) - wall.LineSegments(j).an(u)) <> BinaryResources.GetDouble(8) Then
                                                Fr = P_h * Tan(frWalli + BinaryResources.GetDouble(12) - wall.LineSegments(j).an(u))
                                                sumFw = sumFw + Fr
                                                sumFwM = sumFwM + Fr * Abs(Fp - Rx)
                                            End If
                                        End If
                                    Else
                                        If wall.LineSegments(j).yp(u) < yg Then P_h = P_h * Rap
                                        sumHp = sumHp + P_h
                                        sumMf = sumMf + P_h * (Ryi - hw_a)
                                        sumHpSoil = sumHpSoil + P_h
                                        sumHpSoilM = sumHpSoilM + P_h * (Ryi - hw_a)
                                    End If
                                End If
                                ' Pore water over dy is scaled by RatioW for panels whose first
                                ' node lies below yg.
                                Up1 = BinaryResources.GetDouble(17) * (wall.LineSegments(j).up(u, mm) + wall.LineSegments(j).up(u + BinaryResources.GetInt(0), mm)) * dy
                                If wall.LineSegments(j).yp(u) < yg Then Up1 = Up1 * RatioW
                                If side <= BinaryResources.GetInt(1) Then
                                    If wall.LineSegments(j).xDir(u) = BinaryResources.GetInt(0) Then
                                        If wall.UseDriveAtBackEdge = False Then
                                            sumHa = sumHa + Up1
                                            sumMe = sumMe + Up1 * (Ryi - hw_a)
                                            sumHaWater = sumHaWater + Up1
                                            sumHaWaterM = sumHaWaterM + Up1 * (Ryi - hw_a)
                                        End If
                                    Else
                                        sumHp = sumHp + Up1
                                        sumMf = sumMf + Up1 * (Ryi - hw_a)
                                        sumHpWater = sumHpWater + Up1
                                        sumHpWaterM = sumHpWaterM + Up1 * (Ryi - hw_a)
                                    End If
                                Else
                                    If wall.LineSegments(j).xDir(u) = -1 Then
                                        If wall.UseDriveAtBackEdge = False Then
                                            sumHa = sumHa + Up1
                                            sumMe = sumMe + Up1 * (Ryi - hw_a)
                                            sumHaWater = sumHaWater + Up1
                                            sumHaWaterM = sumHaWaterM + Up1 * (Ryi - hw_a)
                                        End If
                                    Else
                                        sumHp = sumHp + Up1
                                        sumMf = sumMf + Up1 * (Ryi - hw_a)
                                        sumHpWater = sumHpWater + Up1
                                        sumHpWaterM = sumHpWaterM + Up1 * (Ryi - hw_a)
                                    End If
                                End If
                                ' Qh1 is added on every panel, even when it is zero, and stays
                                ' signed on all sides. In Calc_RT_Wall_M_F_Over it is skipped at
                                ' GetDouble(8) and taken as Abs on larger sides.
                                Qh1 = BinaryResources.GetDouble(17) * (wall.LineSegments(j).qx(u, mm) + wall.LineSegments(j).qx(u + BinaryResources.GetInt(0), mm)) * dy
                                If wall.LineSegments(j).yp(u) < yg Then Qh1 = Qh1 * RatioW
                                If side <= BinaryResources.GetInt(1) Then
                                    If wall.LineSegments(j).xDir(u) = BinaryResources.GetInt(0) Then
                                        If wall.UseDriveAtBackEdge = False Then
                                            sumHa = sumHa + Qh1
                                            sumMe = sumMe + Qh1 * (Ryi - hw_a)
                                            sumHaLoad = sumHaLoad + Qh1
                                            sumHaLoadM = sumHaLoadM + Qh1 * (Ryi - hw_a)
                                        End If
                                    Else
                                        sumHp = sumHp + Qh1
                                        sumMf = sumMf + Qh1 * (Ryi - hw_a)
                                        sumHpLoad = sumHpLoad + Qh1
                                        sumHpLoadM = sumHpLoadM + Qh1 * (Ryi - hw_a)
                                    End If
                                Else
                                    If wall.LineSegments(j).xDir(u) = -1 Then
                                        If wall.UseDriveAtBackEdge = False Then
                                            sumHa = sumHa + Qh1
                                            sumMe = sumMe + Qh1 * (Ryi - hw_a)
                                            sumHaLoad = sumHaLoad + Qh1
                                            sumHaLoadM = sumHaLoadM + Qh1 * (Ryi - hw_a)
                                        End If
                                    Else
                                        sumHp = sumHp + Qh1
                                        sumMf = sumMf + Qh1 * (Ryi - hw_a)
                                        sumHpLoad = sumHpLoad + Qh1
                                        sumHpLoadM = sumHpLoadM + Qh1 * (Ryi - hw_a)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
                ' Continue For keeps the key1 block reachable only through the GoTo.
                Continue For
key1:
                ' Base path without wave. Uplift goes signed into sumVneg, sumMe and the Uw_Base
                ' sums.
                If Not wall.LineSegments(j).xp Is Nothing Then
                    np = wall.LineSegments(j).xp.GetUpperBound(BinaryResources.GetInt(1))
                    For u = BinaryResources.GetInt(1) To np - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        dx = Math.Abs(wall.LineSegments(j).xp(u + BinaryResources.GetInt(0)) - wall.LineSegments(j).xp(u))
                        dy = Math.Abs(wall.LineSegments(j).yp(u + BinaryResources.GetInt(0)) - wall.LineSegments(j).yp(u))

                        Rxi = BinaryResources.GetDouble(17) * (wall.LineSegments(j).xp(u + BinaryResources.GetInt(0)) + wall.LineSegments(j).xp(u))
                        Ryi = BinaryResources.GetDouble(17) * (wall.LineSegments(j).yp(u + BinaryResources.GetInt(0)) + wall.LineSegments(j).yp(u))
                        Up_x = BinaryResources.GetDouble(17) * (wall.LineSegments(j).up(u, mm) + wall.LineSegments(j).up(u + BinaryResources.GetInt(0), mm)) * dx * RatioW
                        sumVneg = sumVneg + Up_x
                        ' The moment keeps the sign of Fp - Rxi here. An Up_x of 8 with an arm of
                        ' -2 lowers sumMe by 16.
                        sumMe = sumMe + Up_x * (Fp - Rxi)
                        sumUwBase = sumUwBase + Up_x
                        sumUwBaseM = sumUwBaseM + Up_x * (Fp - Rxi)

                        ' Horizontal water is added only for panels with height above
                        ' GetDouble(8). It carries the RatioW factor at every depth and no moment.
                        If dy > BinaryResources.GetDouble(8) Then
                            Up1 = BinaryResources.GetDouble(17) * (wall.LineSegments(j).up(u, mm) + wall.LineSegments(j).up(u + BinaryResources.GetInt(0), mm)) * dy * RatioW
                            If side <= BinaryResources.GetInt(1) Then

                                If wall.LineSegments(j).xDir(u) = BinaryResources.GetInt(0) Then
                                    sumHa = sumHa + Up1
                                    sumHaWater = sumHaWater + Up1
                                Else
                                    sumHp = sumHp + Up1
                                    sumHpWater = sumHpWater + Up1
                                End If

                            Else
                                If wall.LineSegments(j).xDir(u) = -1 Then
                                    sumHa = sumHa + Up1
                                    sumHaWater = sumHaWater + Up1
                                Else
                                    sumHp = sumHp + Up1
                                    sumHpWater = sumHpWater + Up1
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' The output assembly matches the other routine. With no wave or flow sums in this
            ' variant, Vnet and both moment totals come from soil, water, surcharge and friction
            ' alone.
            FHActa = sumMf + sumFwM
            FHAta = sumMe
            Vnet = sumVpos - sumVneg + sumFw
            Ha = sumHa
            Hp = sumHp
            Hp_Soil = sumHpSoil
            Ha_Soil = sumHaSoil
            Hp_Water = sumHpWater
            Ha_Water = sumHaWater
            Hp_Load = sumHpLoad
            Ha_Load = sumHaLoad
            Qv_Neg_M = sumQvNegM
            Qv_Pos_M = sumQvPosM
            Ha_Load_M = sumHaLoadM
            Hp_Load_M = sumHpLoadM
            Hp_Soil_M = sumHpSoilM
            Ws_M = sumWsM
            Ha_Soil_M = sumHaSoilM
            Ha_Water_M = sumHaWaterM
            Uw_Base_M = sumUwBaseM
            Hp_Water_M = sumHpWaterM
            Uw_M = sumUwM
            Fw_M = sumFwM
            Uw_Base = sumUwBase
            Fw = sumFw
            Qv_Neg = sumQvNeg
            Qv_Pos = sumQvPos
            Ws = sumWs
            Uw = sumUw
        Catch ex As Exception
            Throw
        End Try
    End Sub


End Module
