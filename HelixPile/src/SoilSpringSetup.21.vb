' Recomputes earth-pressure coefficients for the soil springs on one side of a wall and passes
' them to the spring-adjustment routine. The single routine picks a branch from the wall movement
' value. For -1 it walks the ActiveSpringsA/B sets, and for the value BinaryResources.GetInt(0)
' returns it walks the PassiveSpringsA/B sets, in both cases over nodes up to NodeCount. For each
' live spring it derives a sine-ratio coefficient and a Coulomb-type coefficient with wall
' friction. The Coulomb value then goes through Resist_AdjustKcoul_ForCaquotLancellota with the
' seismic accelerations, and both values go to Resist_AdjustSoilSpringR_Bwall. Logging is optional
' throughout, since every write first checks logMSG for Nothing.
Partial Module SoilSpringSetup

    ''' <summary>
    ''' isLEFTorRIGHTwall is used only as the column index into each spring's per-side arrays and
    ''' into AtRestV or ResultsRa, so both sides of the wall share this code. A WallMovement value
    ''' matching neither -1 nor BinaryResources.GetInt(0) makes the call return with nothing
    ''' computed. All per-spring work after the coefficients is done by the two helper routines.
    ''' </summary>
    Sub Resist_ReCALC_WallFriction_With_Bwall(ByVal isLEFTorRIGHTwall As Integer, ByVal WallMovement As Integer, ByRef BwallResults As WallAnalysis.WallSolver, ByRef BwallCalculationParams As StageListHelpers.StageSettings, ByRef CIP As WallAnalysis.RetainingWall, ByRef logMSG As FileUtilities.LogFile)


        ' The -1 branch works on ActiveSpringsA and ActiveSpringsB and hands each node's AtRestV
        ' entry for this side to the adjustment routine.
        If WallMovement = -1 Then
            '''''EARTH PRESSURE -HORIZONTAL MOVING OF THE WALL to LEFT (PUSH )

            '    In questa routine assumo che il terrapieno a sinistra eserciti la pressione
            '                           attiva Ka mentre a Destra la pressione passiva Kp
            '    '                        ******************
            '    '                              *  *  *  *
            '    '                            *             *
            '    '                          *                *
            Dim Top_Hz_angle As Double
            Dim Rows As Integer
            Dim i As Integer
            Dim FrictionAngle As Double

            ' Phi, Poisson and R are filled from the chosen spring's e, R and q entries just
            ' before use, so no value carries over from one spring to the next.
            Dim Phi As Double
            Dim Poisson As Double
            Dim R As Double

            '##########################################################################################################################
            '            LEFT SIDE OF WALL - PUSH 

            Top_Hz_angle = BwallResults.WaterLoadAw(i)

            ' NodeCount is read once before the loop, and the loop test is inclusive, so the node
            ' whose index equals Rows is also visited.
            Rows = BwallResults.NodeCount()

            ' The start index here and the step at the loop's end both come from BinaryResources,
            ' so the range of visited nodes is set there, not in this routine.
            i = BinaryResources.GetInt(1)

            ' Top_Hz_angle was read from WaterLoadAw once, before this loop, so every node in this
            ' branch uses the same angle. The second branch reads BottomReaction(i) at each node
            ' instead.
            Do While i <= Rows

                ' The A and B springs at a node are tested independently, so either, both or
                ' neither may be recomputed on one pass.
                If BwallResults.ActiveSpringsA(i).IsActive(isLEFTorRIGHTwall) = True Then
                    ' A spring whose e entry does not exceed BinaryResources.GetDouble(8) is
                    ' passed to neither helper by this routine.
                    If BwallResults.ActiveSpringsA(i).e(isLEFTorRIGHTwall) > BinaryResources.GetDouble(8) Then

                        Phi = BwallResults.ActiveSpringsA(i).e(isLEFTorRIGHTwall)
                        Poisson = BwallResults.ActiveSpringsA(i).R(isLEFTorRIGHTwall)
                        R = BwallResults.ActiveSpringsA(i).q(isLEFTorRIGHTwall)

                        ' With UseWallFRA set, the friction angle comes from the CIP wall for this
                        ' spring's Phi. Otherwise it is the constant BinaryResources.GetDouble(8),
                        ' which is the same for every spring.
                        If BwallCalculationParams.UseWallFRA Then
                            FrictionAngle = Return_ActiveWallFrictionDeltaRAD(CIP, Phi)
                        Else
                            FrictionAngle = BinaryResources.GetDouble(8)
                        End If


                        ' Math.Sin and Math.Cos take radians, so Phi and FrictionAngle are logged
                        ' and used here as radians.
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Calculation Phi = " & Phi)
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Friction Angle = " & FrictionAngle)

                        '''''EARTH PRESSURE - MOVING WALL TO LEFT'######################################

                        Dim KaCoeff As Double = (BinaryResources.GetDouble(9) + Math.Sin(Phi)) / (BinaryResources.GetDouble(9) - Math.Sin(Phi))
                        ' KaCoeff is (c + sin Phi)/(c − sin Phi), with c from
                        ' BinaryResources.GetDouble(9). If sin Phi equals c, the division yields
                        ' Infinity rather than throwing, because Double arithmetic does not raise
                        ' exceptions.
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Ka = " & KaCoeff)

                        ' This form uses only Phi and FrictionAngle, with no wall or slope angle,
                        ' and its result is written to the log.
                        Dim KaCoulomb As Double = (Math.Cos(Phi) ^ 2) / (Math.Cos(FrictionAngle) * (BinaryResources.GetDouble(9) - Math.Sqrt(Math.Sin(FrictionAngle + Phi) * Math.Sin(Phi) / Math.Cos(FrictionAngle))) ^ BinaryResources.GetDouble(11))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Calculation Kcoulomb = " & KaCoulomb)

                        ' This form brings in Top_Hz_angle as well. A negative value under
                        ' Math.Sqrt gives NaN, and a zero sin(Top_Hz_angle) gives Infinity. In
                        ' either case the value is passed on as is.
                        KaCoulomb = ((Math.Sin(Top_Hz_angle - Phi) ^ 2) / (Math.Sin(Top_Hz_angle) ^ 2 * (Math.Sin(Top_Hz_angle + FrictionAngle)) * (BinaryResources.GetDouble(9) - Math.Sqrt(Math.Sin(Phi + FrictionAngle) * Math.Sin(Phi) / (Math.Sin(Top_Hz_angle + FrictionAngle) * Math.Sin(Top_Hz_angle)))) ^ BinaryResources.GetDouble(11)))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Calculation Kcoulomb = " & KaCoulomb)


                        ' Multiplying by sin(Top_Hz_angle + FrictionAngle) cancels the same single
                        ' factor in the denominator above. That leaves sin²(Top_Hz_angle − Phi)
                        ' over sin²(Top_Hz_angle) times the bracket term raised to GetDouble(11).
                        KaCoulomb = KaCoulomb * (Math.Sin(Top_Hz_angle + FrictionAngle))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Kcoulomb = " & KaCoulomb)

                        ' The settings and the seismic accelerations EQ_ax and EQ_ay go with the
                        ' coefficient into Resist_AdjustKcoul_ForCaquotLancellota, and its return
                        ' value replaces KaCoulomb before the spring is updated.
                        KaCoulomb = Resist_AdjustKcoul_ForCaquotLancellota(KaCoulomb, BwallCalculationParams, Phi, FrictionAngle, BwallCalculationParams.EQ_ax, BwallCalculationParams.EQ_ay)


                        ' The adjusted KaCoulomb and the KaCoeff ratio go to the adjustment
                        ' routine together. With them go the spring itself, the node's AtRestV
                        ' value for this side, and the Poisson and R values taken from that same
                        ' spring.
                        Call Resist_AdjustSoilSpringR_Bwall(BwallResults.ActiveSpringsA(i), CIP, KaCoulomb, KaCoeff, BwallCalculationParams, isLEFTorRIGHTwall, BwallResults.AtRestV(i, isLEFTorRIGHTwall), Poisson, R)
                    End If
                End If

                ' The B set repeats the A-set steps with the same formulas. A change to any
                ' coefficient calculation must be copied into all four spring blocks in this
                ' routine to keep the sets consistent.
                If BwallResults.ActiveSpringsB(i).IsActive(isLEFTorRIGHTwall) = True Then
                    If BwallResults.ActiveSpringsB(i).e(isLEFTorRIGHTwall) > BinaryResources.GetDouble(8) Then

                        Phi = BwallResults.ActiveSpringsB(i).e(isLEFTorRIGHTwall)
                        Poisson = BwallResults.ActiveSpringsB(i).R(isLEFTorRIGHTwall)
                        R = BwallResults.ActiveSpringsB(i).q(isLEFTorRIGHTwall)

                        If BwallCalculationParams.UseWallFRA Then
                            FrictionAngle = Return_ActiveWallFrictionDeltaRAD(CIP, Phi)
                        Else
                            FrictionAngle = BinaryResources.GetDouble(8)
                        End If
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Calculation Phi = " & Phi)
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Friction Angle = " & FrictionAngle)

                        '''''EARTH PRESSURE - MOVING WALL TO LEFT'######################################

                        Dim KaCoeff As Double = (BinaryResources.GetDouble(9) + Math.Sin(Phi)) / (BinaryResources.GetDouble(9) - Math.Sin(Phi))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Ka = " & KaCoeff)

                        Dim KaCoulomb As Double = (Math.Cos(Phi) ^ 2) / (Math.Cos(FrictionAngle) * (BinaryResources.GetDouble(9) - Math.Sqrt((Math.Sin(FrictionAngle + Phi) * Math.Sin(Phi)) / Math.Cos(FrictionAngle))) ^ BinaryResources.GetDouble(11))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Calculation Kcoulomb = " & KaCoulomb)

                        KaCoulomb = ((Math.Sin(Top_Hz_angle - Phi) ^ 2) / (Math.Sin(Top_Hz_angle) ^ 2 * (Math.Sin(Top_Hz_angle + FrictionAngle)) * (BinaryResources.GetDouble(9) - Math.Sqrt(Math.Sin(Phi + FrictionAngle) * Math.Sin(Phi) / (Math.Sin(Top_Hz_angle + FrictionAngle) * Math.Sin(Top_Hz_angle)))) ^ BinaryResources.GetDouble(11)))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Calculation Kcoulomb = " & KaCoulomb)

                        KaCoulomb = KaCoulomb * (Math.Sin(Top_Hz_angle + FrictionAngle))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Kcoulomb = " & KaCoulomb)

                        KaCoulomb = Resist_AdjustKcoul_ForCaquotLancellota(KaCoulomb, BwallCalculationParams, Phi, FrictionAngle, BwallCalculationParams.EQ_ax, BwallCalculationParams.EQ_ay)

                        Call Resist_AdjustSoilSpringR_Bwall(BwallResults.ActiveSpringsB(i), CIP, KaCoulomb, KaCoeff, BwallCalculationParams, isLEFTorRIGHTwall, BwallResults.AtRestV(i, isLEFTorRIGHTwall), Poisson, R)
                    End If
                End If

                ' Step size comes from BinaryResources.GetInt(0), the same value that selects the
                ' second branch below.
                i += BinaryResources.GetInt(0)
            Loop
            '##########################################################################################################################
        End If


        'In questa routine assumo che il terrapieno a sinistra eserciti la pressione
        '                       passiva Kp mentre a DESTRA la pressione ActIVE Ka
        '                            ******************
        '                                   *  *  *  *
        '                                 *             *
        '                               *                *

        If WallMovement = BinaryResources.GetInt(0) Then
            '''''EARTH PRESSURE +HORIZONTAL MOVING OF THE WALL to RIGHT (PULL - PUSH RIGHT WALL)

            Dim Top_Hz_angle As Double
            Dim Rows As Integer
            Dim FrictionAngle As Double

            ' This branch repeats the loop and formulas of the first one. The springs come from
            ' PassiveSpringsA/B, and each node passes its ResultsRa entry instead of AtRestV.
            Dim i As Integer
            Dim Phi As Double
            Dim Poisson As Double
            Dim R As Double

            ''#########################################################################################################################
            '            LEFT SIDE OF WALL - PULL 
            '            RIGHT SIDE OF WALL - PUSH 
            Rows = BwallResults.NodeCount()

            i = BinaryResources.GetInt(1)
            Do While i <= Rows

                ' Read at every node, so here the angle used in the Coulomb form can change along
                ' the wall.
                Top_Hz_angle = BwallResults.BottomReaction(i)

                If BwallResults.PassiveSpringsA(i).IsActive(isLEFTorRIGHTwall) = True Then
                    ' The same threshold applies as in the first branch. A spring whose e entry is
                    ' at or below BinaryResources.GetDouble(8) is left out of both helper calls.
                    If BwallResults.PassiveSpringsA(i).e(isLEFTorRIGHTwall) > BinaryResources.GetDouble(8) Then

                        Phi = BwallResults.PassiveSpringsA(i).e(isLEFTorRIGHTwall)
                        Poisson = BwallResults.PassiveSpringsA(i).R(isLEFTorRIGHTwall)
                        R = BwallResults.PassiveSpringsA(i).q(isLEFTorRIGHTwall)


                        If BwallCalculationParams.UseWallFRA Then
                            FrictionAngle = Return_ActiveWallFrictionDeltaRAD(CIP, Phi)
                        Else
                            FrictionAngle = BinaryResources.GetDouble(8)
                        End If
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Calculation Phi = " & Phi)
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Friction Angle = " & FrictionAngle)

                        Dim KaCoeff As Double = (BinaryResources.GetDouble(9) + Math.Sin(Phi)) / (BinaryResources.GetDouble(9) - Math.Sin(Phi))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Ka = " & KaCoeff)

                        Dim KaCoulomb As Double = (Math.Cos(Phi) ^ 2) / (Math.Cos(FrictionAngle) * (BinaryResources.GetDouble(9) - Math.Sqrt((Math.Sin(FrictionAngle + Phi) * Math.Sin(Phi)) / Math.Cos(FrictionAngle))) ^ BinaryResources.GetDouble(11))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Calculation Kcoulomb = " & KaCoulomb)

                        ' This uses the same inclined form as the first branch, with this node's
                        ' Top_Hz_angle. The zero-sine and negative-root cases therefore depend on
                        ' each node's BottomReaction value.
                        KaCoulomb = ((Math.Sin(Top_Hz_angle - Phi) ^ 2) / (Math.Sin(Top_Hz_angle) ^ 2 * (Math.Sin(Top_Hz_angle + FrictionAngle)) * (BinaryResources.GetDouble(9) - Math.Sqrt((Math.Sin(Phi + FrictionAngle) * Math.Sin(Phi) / (Math.Sin(Top_Hz_angle + FrictionAngle) * Math.Sin(Top_Hz_angle))))) ^ BinaryResources.GetDouble(11)))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Calculation Kcoulomb = " & KaCoulomb)

                        KaCoulomb = KaCoulomb * (Math.Sin(Top_Hz_angle + FrictionAngle))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Kcoulomb = " & KaCoulomb)

                        KaCoulomb = Resist_AdjustKcoul_ForCaquotLancellota(KaCoulomb, BwallCalculationParams, Phi, FrictionAngle, BwallCalculationParams.EQ_ax, BwallCalculationParams.EQ_ay)


                        ' ResultsRa for this node and side takes the place of the at-rest value
                        ' passed in the first branch.
                        Call Resist_AdjustSoilSpringR_Bwall(BwallResults.PassiveSpringsA(i), CIP, KaCoulomb, KaCoeff, BwallCalculationParams, isLEFTorRIGHTwall, BwallResults.ResultsRa(i, isLEFTorRIGHTwall), Poisson, R)
                    End If
                End If

                ' The B springs at the same node are handled independently of the A springs, using
                ' identical steps.
                If BwallResults.PassiveSpringsB(i).IsActive(isLEFTorRIGHTwall) = True Then
                    If BwallResults.PassiveSpringsB(i).e(isLEFTorRIGHTwall) > BinaryResources.GetDouble(8) Then

                        Phi = BwallResults.PassiveSpringsB(i).e(isLEFTorRIGHTwall)
                        Poisson = BwallResults.PassiveSpringsB(i).R(isLEFTorRIGHTwall)
                        R = BwallResults.PassiveSpringsB(i).q(isLEFTorRIGHTwall)

                        If BwallCalculationParams.UseWallFRA Then
                            FrictionAngle = Return_ActiveWallFrictionDeltaRAD(CIP, Phi)
                        Else
                            FrictionAngle = BinaryResources.GetDouble(8)
                        End If
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Calculation Phi = " & Phi)
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Friction Angle = " & FrictionAngle)

                        Dim KaCoeff As Double = (BinaryResources.GetDouble(9) + Math.Sin(Phi)) / (BinaryResources.GetDouble(9) - Math.Sin(Phi))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Ka = " & KaCoeff)

                        Dim KaCoulomb As Double = (Math.Cos(Phi) ^ 2) / (Math.Cos(FrictionAngle) * (BinaryResources.GetDouble(9) - Math.Sqrt((Math.Sin(FrictionAngle + Phi) * Math.Sin(Phi)) / Math.Cos(FrictionAngle))) ^ BinaryResources.GetDouble(11))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Calculation Kcoulomb = " & KaCoulomb)

                        KaCoulomb = ((Math.Sin(Top_Hz_angle - Phi) ^ 2) / (Math.Sin(Top_Hz_angle) ^ 2 * (Math.Sin(Top_Hz_angle + FrictionAngle)) * (BinaryResources.GetDouble(9) - Math.Sqrt((Math.Sin(Phi + FrictionAngle) * Math.Sin(Phi) / (Math.Sin(Top_Hz_angle + FrictionAngle) * Math.Sin(Top_Hz_angle))))) ^ BinaryResources.GetDouble(11)))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Calculation Kcoulomb = " & KaCoulomb)

                        KaCoulomb = KaCoulomb * (Math.Sin(Top_Hz_angle + FrictionAngle))
                        If logMSG IsNot Nothing Then logMSG.WriteMSG("Kcoulomb = " & KaCoulomb)

                        KaCoulomb = Resist_AdjustKcoul_ForCaquotLancellota(KaCoulomb, BwallCalculationParams, Phi, FrictionAngle, BwallCalculationParams.EQ_ax, BwallCalculationParams.EQ_ay)


                        Call Resist_AdjustSoilSpringR_Bwall(BwallResults.PassiveSpringsB(i), CIP, KaCoulomb, KaCoeff, BwallCalculationParams, isLEFTorRIGHTwall, BwallResults.ResultsRa(i, isLEFTorRIGHTwall), Poisson, R)
                    End If
                End If

                ' This advances by the same BinaryResources step as the first branch, so both
                ' branches visit the same node indices.
                i += BinaryResources.GetInt(0)
            Loop
        End If


        '##########################################################################################################################


    End Sub


End Module
