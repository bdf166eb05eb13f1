' Turns the spring values, surcharges and water pressures held by a WallAnalysis.WallSolver into
' per-node lateral pressures, then integrates loads along the wall into shear, moment and
' stiffness-weighted accumulations. The node-level routines (Place_TotalWAtI,
' Place_TotalWAtIwithFSres, Place_SOILWAtI, Place_RsoilAtIforW, Place_TotalPresI1toI2) share one
' pattern: compare RES.EL at a node with a level argument, pick side weights from d.Spacing,
' d.Sact, d.Spass and d.Swater, and combine them with the spring R values. Place_FixedCantR chains
' Place_SOILWAtI and Place_RsoilAtIforW to reset spring R values between two nodes. Place_Shear
' fills Shear_2, which Place_MomentFromNodeToNode reads when walking upward. Place_CantSlope fills
' Qse from the bottom up, and Place_CantDeflections then reads Qse, so the caller must run them in
' that order.
Partial Module SoilSpringSetup

    ''' <summary>
    ''' Writes Ratio for stage ishoring on all four spring arrays at every node from 0 to the upper
    ''' bound of r.RES.EL, so each spring array and the first dimension of WaterPressureO and
    ''' WaterPressureP must reach that index. Active springs take WaterPressureO and passive springs
    ''' take WaterPressureP; the A and B sides at a node get the same water value.
    ''' </summary>
    Public Sub Place_TotalSoilHorPress(ByRef r As WallAnalysis.WallSolver, ByRef d As StageListHelpers.StageSettings, ByRef ishoring As Integer)

        Dim doUnsat As Boolean
        ' doUnsat starts False, so only an exact match with BinaryResources.GetInt(2) selects the
        ' variant that leaves out the water term for SoilType 1 springs.
        If d.UndrainedAnalysis = BinaryResources.GetInt(2) Then doUnsat = True

        Dim i3 As Integer

        ' i3 is the last node index, and it is used both as the loop bound and as the bottom node
        ' that is overridden after the loop.
        i3 = r.RES.EL.GetUpperBound(0)

        If doUnsat Then

            For i1 As Integer = 0 To i3

                ' This branch routes every spring through the TotalClays variant, which checks
                ' SoilType per spring. One node can therefore mix springs with and without the
                ' water term.
                Place_TotalSoilHorPressSoilSpring_TotalClays(r.ActiveSpringsA(i1), r.WaterPressureO(i1, ishoring), ishoring)
                Place_TotalSoilHorPressSoilSpring_TotalClays(r.ActiveSpringsB(i1), r.WaterPressureO(i1, ishoring), ishoring)
                Place_TotalSoilHorPressSoilSpring_TotalClays(r.PassiveSpringsA(i1), r.WaterPressureP(i1, ishoring), ishoring)
                Place_TotalSoilHorPressSoilSpring_TotalClays(r.PassiveSpringsB(i1), r.WaterPressureP(i1, ishoring), ishoring)

            Next

        Else

            For i1 As Integer = 0 To i3

                ' This is the drained path: every active spring adds R to the water pressure, with
                ' no SoilType check.
                Place_TotalSoilHorPressSoilSpring(r.ActiveSpringsA(i1), r.WaterPressureO(i1, ishoring), ishoring)
                Place_TotalSoilHorPressSoilSpring(r.ActiveSpringsB(i1), r.WaterPressureO(i1, ishoring), ishoring)
                Place_TotalSoilHorPressSoilSpring(r.PassiveSpringsA(i1), r.WaterPressureP(i1, ishoring), ishoring)
                Place_TotalSoilHorPressSoilSpring(r.PassiveSpringsB(i1), r.WaterPressureP(i1, ishoring), ishoring)

            Next

        End If

        ' This runs after the loop, so at the last node the B-side passive and active Ratio end at
        ' the BinaryResources.GetDouble(8) value whatever the loop wrote. The A-side springs at
        ' that node keep their computed Ratio.
        r.PassiveSpringsB(i3).Ratio(ishoring) = BinaryResources.GetDouble(8)

        r.ActiveSpringsB(i3).Ratio(ishoring) = BinaryResources.GetDouble(8)

    End Sub

    ''' <summary>
    ''' Resets Ratio first so that an inactive spring does not keep a value from an earlier pass for
    ''' this stage. When IsActive is set, Ratio becomes R plus press. For example, R 12.5 and press
    ''' 4.0 give 16.5.
    ''' </summary>
    Public Sub Place_TotalSoilHorPressSoilSpring( _
            ByRef d As SoilMath.SoilData2, _
            ByRef press As Double, _
            ByRef ishoring As Integer _
    )

        d.Ratio(ishoring) = BinaryResources.GetDouble(8)

        If d.IsActive(ishoring) Then

            d.Ratio(ishoring) = d.R(ishoring) + press

        End If

    End Sub

    ''' <summary>
    ''' Works like Place_TotalSoilHorPressSoilSpring, except that an active spring with SoilType 1
    ''' takes R alone and ignores press. With R 12.5 and press 4.0, a SoilType 1 spring gets 12.5
    ''' and any other active spring gets 16.5. An inactive spring keeps the reset value.
    ''' </summary>
    Public Sub Place_TotalSoilHorPressSoilSpring_TotalClays( _
            ByRef d As SoilMath.SoilData2, _
            ByRef press As Double, _
            ByRef ishoring As Integer _
    )

        d.Ratio(ishoring) = BinaryResources.GetDouble(8)

        If d.IsActive(ishoring) Then

            If d.SoilType(ishoring) = 1 Then

                d.Ratio(ishoring) = d.R(ishoring)

            Else

                d.Ratio(ishoring) = d.R(ishoring) + press

            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds shear node by node from node 0 to r.NodeCount, so every array must have NodeCount + 1
    ''' entries. Shear_1(i) holds the value reached at node i before that node's point terms are
    ''' added. Shear_2(i) adds HorR(i) and ResC(i) on top. The function returns Shear_2 at the last
    ''' node, and the filled Shear_2 array is read later by Place_MomentFromNodeToNode.
    ''' </summary>
    Function Place_Shear(ByVal ishoring As Integer, _
                         ByRef r As WallAnalysis.WallSolver, _
                         ByRef Shear_1 As Double(), _
                         ByRef Shear_2 As Double(), _
                         ByRef Q As Double(), _
                         ByRef Qhor As Double(), _
                         ByRef HorR As Double(), _
                         ByRef ResC As Double(), _
                         ByRef W As WallAnalysis.RetainingWall) As Double

        Shear_1(0) = BinaryResources.GetDouble(8)

        ' Node 0 has no segment above it, so Shear_2(0) holds only its own point terms and seeds
        ' the recurrence.
        Shear_2(0) = ResC(0) + HorR(0)

        Dim i As Integer

        Dim tmp As Double

        ' This segment factor is computed once because W does not change inside the loop. Dividing
        ' by ReturnWallInclinedCosSine(W) scales every elevation difference by the same
        ' wall-dependent factor.
        tmp = BinaryResources.GetDouble(17) / ReturnWallInclinedCosSine(W)

        For i = 1 To r.NodeCount

            ' Each segment adds (Q(i) + Qhor(i - 1)) times the elevation drop times tmp. For
            ' example, Shear_2(0) = 10, Q(1) = 2, Qhor(0) = 1 and EL(0) - EL(1) = 0.5 give
            ' Shear_1(1) = 10 + 1.5 * tmp. The drop is positive only when EL decreases as the
            ' index grows.
            Shear_1(i) = Shear_2(i - 1) + (Q(i) + Qhor(i - 1)) * _
                (r.RES.EL(i - 1) - r.RES.EL(i)) * tmp

            ' Shear_2(i) is updated in place, so the next pass reads the value that already
            ' includes node i's point terms.
            Shear_2(i) = Shear_1(i) + HorR(i) + ResC(i)

        Next i

        Place_Shear = Shear_2(r.NodeCount)

    End Function

    ''' <summary>
    ''' Accumulates moment downward from node 0 over every segment and then negates the whole array.
    ''' The returned value is the negated Moment(r.NodeCount).
    ''' </summary>
    Function Place_Moment(ByVal ishoring As Integer, _
                         ByRef r As WallAnalysis.WallSolver, _
                         ByRef Moment As Double(), _
                         ByRef Shear_2 As Double(), _
                         ByRef Q As Double(), _
                         ByRef Qhor As Double(), _
                         ByRef HorR As Double(), _
                         ByRef ResC As Double(), _
                         ByRef W As WallAnalysis.RetainingWall _
                         )

        Moment(0) = BinaryResources.GetDouble(8)

        Dim i As Integer

        Dim tmp2 As Double

        Dim tmp As Double

        ' tmp uses the GetDouble(9) numerator, while Place_Shear uses GetDouble(17). Both divide
        ' by the same wall factor, so only the numerator differs.
        tmp = BinaryResources.GetDouble(9) / ReturnWallInclinedCosSine(W)

        For i = 1 To r.NodeCount

            ' tmp2 is the scaled length of the segment between node i - 1 and node i. A zero
            ' elevation drop makes every term of the step vanish.
            tmp2 = (r.RES.EL(i - 1) - r.RES.EL(i)) * tmp

            ' Each step subtracts three contributions from the previous moment. The first is a
            ' HorR(i - 1) term on tmp2 raised to the GetDouble(11) power. The second is the change
            ' (Qhor(i) - HorR(i - 1)) on the same power divided by GetDouble(92). The third is the
            ' linear term Q(i - 1) * tmp2.
            Moment(i) = Moment(i - 1) - BinaryResources.GetDouble(17) * HorR(i - 1) * tmp2 ^ BinaryResources.GetDouble(11) _
                - (Qhor(i) - HorR(i - 1)) * tmp2 ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(92) - _
                Q(i - 1) * tmp2

        Next i

        ' The sign flip runs only after the recurrence has finished, so each step above read
        ' unflipped predecessors. It covers every index from 0 to NodeCount, including the seed
        ' Moment(0).
        For i = 0 To r.NodeCount

            Moment(i) = -Moment(i)

        Next i


        Place_Moment = Moment(r.NodeCount)

    End Function
    ''' <summary>
    ''' Uses the same moment recurrence as Place_Moment, but only between firstnode and secondnode,
    ''' and in either direction. Moment(0) is reset, so when firstnode is not 0 the caller must
    ''' already hold the starting value in Moment(firstnode). Unlike Place_Moment, there is no sign
    ''' flip afterwards.
    ''' </summary>
    Function Place_MomentFromNodeToNode(ByVal ibeam As Integer, _
                         ByRef r As WallAnalysis.WallSolver, _
                         ByRef Moment As Double(), _
                         ByRef Shear_2 As Double(), _
                         ByRef Q As Double(), _
                         ByRef Qhor As Double(), _
                         ByRef HorR As Double(), _
                         ByRef ResC As Double(), _
                         ByRef firstnode As Integer, _
                         ByRef secondnode As Integer, _
                         ByRef W As WallAnalysis.RetainingWall _
                         )

        Moment(0) = BinaryResources.GetDouble(8)

        Dim i As Integer

        Dim tmp2 As Double

        Dim tmp As Double

        tmp = BinaryResources.GetDouble(9) / ReturnWallInclinedCosSine(W)

        ' When secondnode equals firstnode, this branch runs an empty loop and returns
        ' Moment(firstnode) unchanged.
        If secondnode >= firstnode Then

            ' In the downward walk, each node i builds on Moment(i - 1) exactly as in
            ' Place_Moment.
            For i = firstnode + 1 To secondnode

                tmp2 = (r.RES.EL(i - 1) - r.RES.EL(i)) * tmp

                Moment(i) = Moment(i - 1) - BinaryResources.GetDouble(17) * HorR(i - 1) * tmp2 ^ BinaryResources.GetDouble(11) _
                    - (Qhor(i) - HorR(i - 1)) * tmp2 ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(92) - _
                    Q(i - 1) * tmp2

            Next i

            Place_MomentFromNodeToNode = Moment(secondnode)

        Else

            ' In the upward walk, each node i builds on Moment(i + 1). Here the linear term comes
            ' from Shear_2(i + 1), produced by Place_Shear, instead of Q, and it is added rather
            ' than subtracted.
            For i = firstnode - 1 To secondnode Step -1

                ' The segment length here is EL(i) - EL(i - 1), the reverse order of the downward
                ' branch, so i must be at least 1 for the index to exist.
                tmp2 = (r.RES.EL(i) - r.RES.EL(i - 1)) * tmp

                Moment(i) = Moment(i + 1) - BinaryResources.GetDouble(17) * HorR(i) * tmp2 ^ BinaryResources.GetDouble(11) _
                    - (Qhor(i + 1) - HorR(i)) * tmp2 ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(92) + _
                    Shear_2(i + 1) * tmp2

            Next i

            Place_MomentFromNodeToNode = Moment(secondnode)

        End If


    End Function

    ''' <summary>
    ''' Scans Moment from InodeCounterClock to InodeClock and returns the first index whose sign
    ''' differs from the start node's sign. It also returns a later node whose value equals the
    ''' BinaryResources.GetDouble(8) value. If neither occurs, it returns -1. For example, values 5,
    ''' 3, -2 give oldsign 1, and index 2 is returned when its sign becomes -1.
    ''' </summary>
    Function I_ZeroMoment(ByVal ishoring As Integer, _
                         ByVal InodeCounterClock As Integer, _
                         ByVal InodeClock As Integer, _
                         ByRef Moment As Double(), _
                         ByVal i_old As Integer) As Integer

        Dim i As Integer

        Dim signMoment As Integer

        I_ZeroMoment = -1

        Dim oldsign As Integer


        oldsign = 0

        ' Moment divided by its absolute value is exactly 1 or -1, which converts cleanly to
        ' Integer. When the start value equals the GetDouble(8) value, oldsign stays 0, so the
        ' first later node that differs from it is returned.
        If Moment(InodeCounterClock) <> BinaryResources.GetDouble(8) Then oldsign = Moment(InodeCounterClock) / Math.Abs(Moment(InodeCounterClock))

        ' If InodeClock is below InodeCounterClock, the loop body never runs and the result stays
        ' -1.
        For i = InodeCounterClock To InodeClock

            If Moment(i) <> BinaryResources.GetDouble(8) Then

                If Moment(i) <> BinaryResources.GetDouble(8) Then

                    signMoment = Moment(i) / Math.Abs(Moment(i))

                Else

                    I_ZeroMoment = i

                    Exit For

                End If

                If signMoment = oldsign Then

                Else

                    I_ZeroMoment = i

                    Exit For

                End If

            Else

                ' The start node itself never ends the scan when it equals the GetDouble(8) value;
                ' only later nodes do.
                If i > InodeCounterClock Then

                    I_ZeroMoment = i

                    Exit For

                End If

            End If

        Next i

    End Function

    ''' <summary>
    ''' Writes Value into V at every index from StartInode to EndInode, and writes nothing when
    ''' EndInode is below StartInode. An exception, such as an index past the end of V, ends the
    ''' fill silently, and the entries already written stay written.
    ''' </summary>
    Sub Set_Value(ByVal Value As Double, ByVal StartInode As Integer, ByVal EndInode As Integer, ByRef V As Double())

        Try

            For i As Integer = StartInode To EndInode

                V(i) = Value

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Walks the segments from the bottom (NodeCount - 1) up to node 0. For each segment it
    ''' converts its inputs by unit factors, divides a polynomial in the segment length by the
    ''' scaled flexural stiffness, and adds the result to the value below it. Qse(NodeCount) must be
    ''' set by the caller, because the first step reads it. Vse, AM11 and Qh22_old are read only at
    ''' index ikcant + 1.
    ''' </summary>
    Sub Place_CantSlope(ByVal TransSec As Integer,
                        ByRef cant As WallAnalysis.WallSolver,
                        ByRef Qse As Double(),
                        ByRef Vse As Double(),
                        ByRef Qh22_old As Double(),
                        ByRef Aqse As Double(),
                        ByRef AM11 As Double(),
                        ByRef HorR As Double(),
                        ByRef ResC As Double(),
                        ByRef GeneralOpt As ProjectInfoHelper.ProjectInfo2, _
                        ByRef W As WallAnalysis.RetainingWall)

        Dim ikcant As Integer

        Dim Watersec As Double
        Dim Sandsec As Double
        Dim AM11sec As Double
        Dim Qh22sec As Double
        Dim Vsesec As Double
        Dim EIsec As Double
        Dim RlenghtSquare As Double

        Dim Msec As Double

        Dim Conv As Double = BinaryResources.GetDouble(95)

        Dim Conv2 As Double = BinaryResources.GetDouble(95)

        Dim Econv As Double = BinaryResources.GetDouble(304)

        Dim SandLoadConv As Double = BinaryResources.GetDouble(9)

        Dim R As Double

        If GeneralOpt.UnitSystem = BinaryResources.GetInt(3) Then

            Conv = BinaryResources.GetDouble(88)

            Conv2 = BinaryResources.GetDouble(88)

            Econv = BinaryResources.GetDouble(241)

            SandLoadConv = BinaryResources.GetDouble(236)

        End If


        ' When UnitSystem is at least GetInt(3), the length factors take GeneralOpt.Scale, Econv
        ' becomes GetDouble(9) divided by that scale, and stiffness is scaled by GetDouble(9).
        ' This block comes last, so its values are the ones the loop uses.
        If GeneralOpt.UnitSystem >= BinaryResources.GetInt(3) Then

            Conv = GeneralOpt.Scale

            Conv2 = GeneralOpt.Scale

            Econv = BinaryResources.GetDouble(9) / GeneralOpt.Scale

            SandLoadConv = BinaryResources.GetDouble(9)

        End If

        Vse(0) = BinaryResources.GetDouble(8)

        ' R is the same wall-inclination factor that the shear and moment routines use, so segment
        ' lengths here match theirs apart from the unit conversion.
        R = BinaryResources.GetDouble(9) / ReturnWallInclinedCosSine(W)

        For ikcant = cant.NodeCount - 1 To 0 Step -1

            ' Watersec is the converted, inclination-scaled length of the segment from node ikcant
            ' to ikcant + 1. It is the variable of the polynomial below, and it is the divisor of
            ' RlenghtSquare.
            Watersec = Conv * (cant.RES.EL(ikcant) - cant.RES.EL(ikcant + 1)) * R

            ' HorR is taken at the upper node, while AM11 and Qh22_old are taken at the lower
            ' node, so every term describes the same segment from its two ends.
            Sandsec = HorR(ikcant) * Econv

            AM11sec = AM11(ikcant + 1) * Econv

            Qh22sec = -Qh22_old(ikcant + 1)

            Vsesec = Vse(ikcant + 1) * Conv2

            ' RlenghtSquare is the change from Sandsec to AM11sec per unit of segment length. A
            ' zero-length segment divides by zero, which in Double gives an infinity or NaN rather
            ' than an exception.
            RlenghtSquare = (Sandsec - AM11sec) / Watersec

            ' Stiffness is read per segment and per TransSec section, so one layout can vary along
            ' the wall.
            EIsec = cant.FlexuralStiffness(ikcant, TransSec) * SandLoadConv

            ' Msec is one over EIsec times the sum of four terms. Sandsec and RlenghtSquare go on
            ' higher powers of Watersec with their own divisors, Qh22sec goes on the GetDouble(11)
            ' power divided by the same value, and Vsesec goes on Watersec itself.
            Msec = BinaryResources.GetDouble(9) / (EIsec) * (Sandsec * Watersec ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(92) + RlenghtSquare _
                                  * Watersec ^ BinaryResources.GetDouble(15) / BinaryResources.GetDouble(306) + Qh22sec _
                                  * Watersec ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(11) + Vsesec * Watersec)

            If Msec <> BinaryResources.GetDouble(8) Then ikcant = ikcant

            ' Qse accumulates upward. For example, Qse(NodeCount) = 0.002 and an Msec of 0.0005
            ' for the last segment give Qse(NodeCount - 1) = 0.0025.
            Qse(ikcant) = Qse(ikcant + 1) + Msec

        Next ikcant


    End Sub
    ''' <summary>
    ''' Uses Moment as an output array: it is seeded at the bottom with Shear_2(NodeCount) and
    ''' walked up to node 0. Each step adds a stiffness-weighted polynomial built from Qh11old, Qse,
    ''' HorR and Qhor, plus the linear Q term. Qse must already hold the values filled by
    ''' Place_CantSlope. Every entry from 0 to NodeCount is overwritten.
    ''' </summary>
    Function Place_CantDeflections(ByVal iseism As Integer, _
                         ByRef d As WallAnalysis.WallSolver, _
                         ByRef Moment As Double(), _
                         ByRef Shear_2 As Double(), _
                         ByRef Q As Double(), _
                         ByRef Qhor As Double(), _
                         ByRef HorR As Double(), _
                         ByRef ResC As Double(), _
                         ByRef Qse As Double(), _
                         ByRef Qh11old As Double(), _
                         ByRef Qh22old As Double(), _
                         ByRef GeneralOpt As ProjectInfoHelper.ProjectInfo2, _
                         ByRef W As WallAnalysis.RetainingWall _
                         ) As Double

        Dim ikcant As Integer


        Dim iMsecA As Double
        Dim iMsecB As Double
        Dim iMsecC As Double
        Dim iMsecD As Double
        Dim iSandsec As Double
        Dim R1sec2 As Double
        Dim EIsec As Double
        Dim HorRsec As Double
        Dim ksi1sec As Double

        Dim i21secMe As Double
        Dim MVsand As Double

        Dim conversionm As Double = BinaryResources.GetDouble(9)

        Dim conversionm2 As Double = BinaryResources.GetDouble(9)

        Dim convLoad As Double = BinaryResources.GetDouble(305)

        Dim conversionE As Double = BinaryResources.GetDouble(9)

        Dim conversionDef As Double = BinaryResources.GetDouble(95)

        Dim conversionK As Double = BinaryResources.GetDouble(9)


        If GeneralOpt.UnitSystem = BinaryResources.GetInt(3) Then

            conversionm = BinaryResources.GetDouble(88)

            conversionm2 = BinaryResources.GetDouble(88)

            conversionE = BinaryResources.GetDouble(9)

            convLoad = BinaryResources.GetDouble(236)

            conversionDef = BinaryResources.GetDouble(9)


        End If

        ' With UnitSystem at or above GetInt(3), lengths scale by GeneralOpt.Scale and the factor
        ' on Qh11old and Qse becomes GetDouble(9) divided by that scale. The final output factor
        ' becomes GetDouble(9).
        If GeneralOpt.UnitSystem >= BinaryResources.GetInt(3) Then

            conversionm = GeneralOpt.Scale

            conversionm2 = GeneralOpt.Scale

            conversionK = BinaryResources.GetDouble(9) / GeneralOpt.Scale

            conversionE = BinaryResources.GetDouble(9)

            convLoad = BinaryResources.GetDouble(9)

            conversionDef = BinaryResources.GetDouble(9)

        End If

        Dim R As Double

        ' This writes into the caller's Qhor array. The loop below reads Qhor only at ikcant + 1,
        ' so index 0 is never read here.
        Qhor(0) = BinaryResources.GetDouble(8)

        ' The bottom node starts from the shear at that node; every upper node then builds on the
        ' node below it.
        Moment(d.NodeCount) = Shear_2(d.NodeCount)

        R = BinaryResources.GetDouble(9) / ReturnWallInclinedCosSine(W)

        For ikcant = d.NodeCount - 1 To 0 Step -1


            Dim Watersec As Double

            ' Watersec is the converted, inclination-scaled length of the segment from node ikcant
            ' to node ikcant + 1, measured the same way as in Place_CantSlope.
            Watersec = conversionm * (d.RES.EL(ikcant) - d.RES.EL(ikcant + 1)) * R
            MVsand = Qh11old(ikcant) * conversionK
            R1sec2 = Qse(ikcant + 1) * conversionK
            HorRsec = -HorR(ikcant + 1) * conversionE
            iSandsec = Qhor(ikcant + 1) * conversionm2
            ' ksi1sec is the linear change across the segment, from Qse at the lower node to
            ' Qh11old at the upper node, per unit of segment length.
            ksi1sec = (MVsand - R1sec2) / Watersec


            ' EIsec is indexed by iseism here, while Place_CantSlope uses its TransSec argument
            ' for the same lookup.
            EIsec = d.FlexuralStiffness(ikcant, iseism) * convLoad


            ' The four terms put R1sec2, ksi1sec, HorRsec and iSandsec on decreasing powers of
            ' Watersec, each with its own divisor. They are then summed and divided by EIsec.
            iMsecA = R1sec2 * Watersec ^ BinaryResources.GetDouble(15) / BinaryResources.GetDouble(306)
            iMsecB = ksi1sec * Watersec ^ BinaryResources.GetDouble(60) / BinaryResources.GetDouble(99)
            iMsecC = HorRsec * Watersec ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(92)
            iMsecD = iSandsec * Watersec ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(11)
            i21secMe = iMsecA + iMsecB + iMsecC + iMsecD

            ' The Q(ikcant + 1) * Watersec term sits outside the stiffness division, so it carries
            ' the value below across the segment in proportion to the segment length.
            Moment(ikcant) = Moment(ikcant + 1) + BinaryResources.GetDouble(9) / EIsec * i21secMe + _
                Q(ikcant + 1) * Watersec

        Next ikcant

        Dim i As Integer

        ' The output factor is applied only after the recurrence, so every step above worked in
        ' unscaled units, and the seed Moment(NodeCount) is scaled too.
        For i = 0 To d.NodeCount

            Moment(i) = Moment(i) * conversionDef

        Next i


    End Function
    ''' <summary>
    ''' Resets spring R values for stage iseism from node1 to node2 using the eight bounding arrays,
    ''' for moveSt -1 or 1 only; any other value changes nothing. The end nodes get fixed pairings,
    ''' and the soil pressure is interpolated linearly between them. Each inner node then gets its R
    ''' values solved by Place_RsoilAtIforW. d.RES.bb(iseism) is passed as the level argument of
    ''' both helpers, and moveSt is passed as their ditch and moveSt argument.
    ''' </summary>
    Sub Place_FixedCantR(ByVal iseism As Integer,
                             ByVal moveSt As Integer,
                             ByRef d As WallAnalysis.WallSolver,
                             ByVal node1 As Integer,
                             ByVal node2 As Integer,
                             ByRef ak11 As Double(),
                             ByRef al11 As Double(),
                             ByRef am11 As Double(),
                             ByRef ao11 As Double(),
                             ByRef akn11 As Double(),
                             ByRef aln11 As Double(),
                             ByRef amn11 As Double(),
                             ByRef aon11 As Double(),
                             ByRef W As WallAnalysis.RetainingWall
                             )
        Dim i As Integer

        'local variables
        Dim incR As Double
        Dim sgh As Double
        Dim stai As Double
        Dim sgi As Double
        Dim staNode2 As Double
        Dim stafiltered(d.NodeCount) As Double
        Dim shi(d.NodeCount) As Double
        Dim sgiFil(d.NodeCount) As Double
        Dim shitotFil(d.NodeCount) As Double
        'calculate incremental distance
        Dim R As Double

        R = BinaryResources.GetDouble(9) / ReturnWallInclinedCosSine(W)

        Dim DeltaH As Double

        ' DeltaH is the inclination-scaled distance from node1 to node2. When both elevations are
        ' equal it is zero, and incR below becomes an infinity or NaN.
        DeltaH = (d.RES.EL(node1) - d.RES.EL(node2)) * R


        'calculate R
        'calcola R
        Select Case moveSt
            Case -1

                ' node1 and node2 take opposite pairings: node1's B-side passive spring takes
                ' aon11 while node2's takes aln11. This fixes the pressures at the two ends before
                ' the interpolation.
                d.PassiveSpringsB(node1).R(iseism) = aon11(node1)
                d.ActiveSpringsB(node1).R(iseism) = al11(node1)
                d.PassiveSpringsA(node1).R(iseism) = amn11(node1)
                d.ActiveSpringsA(node1).R(iseism) = ak11(node1)
                d.PassiveSpringsB(node2).R(iseism) = aln11(node2)
                d.ActiveSpringsB(node2).R(iseism) = ao11(node2)
                d.PassiveSpringsA(node2).R(iseism) = akn11(node2)
                d.ActiveSpringsA(node2).R(iseism) = am11(node2)
                'calculate soil reaction
                'calcola reazione terreno
                Place_SOILWAtI(iseism, d, node1, stai, sgi, d.RES.bb(iseism), moveSt)
                Place_SOILWAtI(iseism, d, node2, staNode2, sgh, d.RES.bb(iseism), 1)

                ' incR is the pressure change per unit length. For example, sgi = -4, staNode2 = 6
                ' and DeltaH = 5 give incR = 2, so a node 2.5 units below node1 gets shi = -4 + 5
                ' = 1.
                incR = (staNode2 - sgi) / DeltaH

                shi(node1) = sgi

                For i = node1 To node2 - 1

                    shi(i) = sgi + incR * (d.RES.EL(node1) - d.RES.EL(i)) * R

                    stai = shi(i)


                Next i

                ' node2 takes staNode2 directly instead of the interpolated value, so the end
                ' value is exact.
                shi(node2) = staNode2

                ' The loop starts at node1 + 1, so node1 keeps the R values set above. node2 is
                ' included, so its R values set above matter only through the Place_SOILWAtI call
                ' and are then replaced.
                For i = node1 + 1 To node2 Step 1

                    ' In this direction, a pressure equal to the GetDouble(8) value takes the -1
                    ' branch (<=). In the moveSt 1 case, the strict < sends that same value to the
                    ' 1 branch.
                    If shi(i) <= BinaryResources.GetDouble(8) Then

                        shitotFil(i) = akn11(i)

                        sgiFil(i) = aln11(i)

                        ' shitotFil(i) and sgiFil(i) arrive as sa and sg, and only their absolute
                        ' values are used. In this branch, akn11 and aln11 set the targets and the
                        ' active springs are pinned to ak11 and al11.
                        Place_RsoilAtIforW(iseism, d, i, shitotFil(i), _
                       sgiFil(i), d.RES.bb(iseism), -1, ak11, al11, am11, ao11, akn11, aln11, amn11, aon11)

                    Else

                        shitotFil(i) = amn11(i)

                        sgiFil(i) = aon11(i)

                        Place_RsoilAtIforW(iseism, d, i, shitotFil(i), _
                                           sgiFil(i), d.RES.bb(iseism), 1, ak11, al11, am11, ao11, akn11, aln11, amn11, aon11)

                    End If
                Next i
            Case 1

                ' This mirrors the moveSt -1 pairings: node1 now takes the pairings that node2 had
                ' in that case, and node2 takes node1's, so the ends swap roles when the direction
                ' reverses.
                d.PassiveSpringsB(node1).R(iseism) = aln11(node1)
                d.ActiveSpringsB(node1).R(iseism) = ao11(node1)
                d.PassiveSpringsA(node1).R(iseism) = akn11(node1)
                d.ActiveSpringsA(node1).R(iseism) = am11(node1)
                d.PassiveSpringsB(node2).R(iseism) = aon11(node2)
                d.ActiveSpringsB(node2).R(iseism) = al11(node2)
                d.PassiveSpringsA(node2).R(iseism) = amn11(node2)
                d.ActiveSpringsA(node2).R(iseism) = ak11(node2)
                'calculate soil reaction
                'calcola reazione terreno
                Place_SOILWAtI(iseism, d, node1, stai, sgi, d.RES.bb(iseism), moveSt)
                ' node2 is evaluated with direction -1 here, the opposite of moveSt, matching the
                ' mirrored setup at 554.
                Place_SOILWAtI(iseism, d, node2, staNode2, sgh, d.RES.bb(iseism), -1)

                incR = (staNode2 - sgi) / DeltaH

                shi(node1) = sgi

                For i = node1 To node2 - 1

                    shi(i) = sgi + incR * (d.RES.EL(node1) - d.RES.EL(i)) * R

                    stai = shi(i)


                Next i

                shi(node2) = staNode2

                For i = node1 + 1 To node2 Step 1

                    ' A negative interpolated pressure takes targets from am11 and ao11 with
                    ' direction -1. Any other value takes ak11 and al11 with direction 1.
                    If shi(i) < BinaryResources.GetDouble(8) Then

                        shitotFil(i) = am11(i)

                        sgiFil(i) = ao11(i)

                        Place_RsoilAtIforW(iseism, d, i, shitotFil(i), _
                         sgiFil(i), d.RES.bb(iseism), -1, ak11, al11, am11, ao11, akn11, aln11, amn11, aon11)

                    Else

                        shitotFil(i) = ak11(i)

                        sgiFil(i) = al11(i)

                        Place_RsoilAtIforW(iseism, d, i, shitotFil(i), _
                                           sgiFil(i), d.RES.bb(iseism), 1, ak11, al11, am11, ao11, akn11, aln11, amn11, aon11)

                    End If
                Next i


        End Select

    End Sub

    ''' <summary>
    ''' Combines spring R values, surcharges and water pressures at node i into sa for the A side
    ''' and sg for the B side. Eight weights are picked by comparing RES.EL(i) with GWatZ, under one
    ''' of two tables chosen by whether ditch is -1. consider_ak_as selects either two separately
    ''' scaled water pressures or their net difference scaled by sign.
    ''' </summary>
    Public Sub Place_TotalWAtI( _
            ByVal iseism As Integer, _
            ByRef d As WallAnalysis.WallSolver, _
            ByVal i As Integer, _
            ByRef sa As Double, _
            ByRef sg As Double, _
            ByVal GWatZ As Double, _
            ByVal ditch As Integer, _
            ByVal WaterConv1 As Double, _
            ByVal WaterConv2 As Double, _
            ByVal consider_ak_as As Boolean _
        )


        '###
        'This procedure calculate the total soil+water loads at any node
        'It can be used in calculation without filters since it apply any
        'consideration about filtration
        '###
        'ELEMENTS:
        'iseism=shoring number
        'd=beam object (Beam Is a special structure that contains elements
        'and results objects)
        'I=node number

        'Local variables:
        'convw1=water conversion factor above water table
        'convw2=water conversion factor below water table
        'sa=total soil+water load on active side of the wall at node I
        'sg=total soil+water load on passive side of the wall at node I
        'sgamm=gamma_act at node I,top layer
        'sphi=phi_act at node I, bottom layer
        'sgammpass=gamma_pass at node I, top layer
        'sphipass=phi_pass at node I, bottom layer
        'sgammwater=gamma_water at node I, active side
        'sgammwaterpass=gamma_water at node I, passive side
        'sKoact=ksoilwall_act at node I
        'sKopass=ksoilwall_pass at node I

        'simple water conversion factors

        Dim convw1 As Double
        Dim convw2 As Double


        ' Any ditch at or below 0, including -1, keeps WaterConv1 on WaterPressureO and WaterConv2
        ' on WaterPressureP. A positive ditch swaps the two factors.
        If ditch <= 0 Then

            convw1 = WaterConv1

            convw2 = WaterConv2

        Else

            convw1 = WaterConv2

            convw2 = WaterConv1

        End If


        'check if node is in contact with water or in
        'contact with terrain
        Dim sphipass As Double
        Dim sphi As Double
        Dim sgammwater As Double
        Dim sgammwaterpass As Double
        Dim sgamm As Double
        Dim sgammpass As Double
        Dim sKopass As Double

        Dim sKoact As Double


        Dim filtrConv As Double

        If ditch = -1 Then

            ' The Case Is = GWatZ branch needs an exact Double match. At that level the A side
            ' takes the same d.Spacing weights as above the level, while the B side already takes
            ' the below-level weights.
            Select Case d.RES.EL(i)

                Case Is > GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Spacing

                    sphi = d.Spacing

                    sphipass = d.Spacing

                    sgammwater = d.Spacing

                    sgammwaterpass = d.Spacing

                    sKoact = d.Spacing

                    sKopass = d.Spacing

                Case Is = GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Sact

                    sphi = d.Spacing

                    sphipass = d.Spass

                    sgammwater = d.Spacing

                    sgammwaterpass = d.Swater

                    sKoact = d.Spacing

                    sKopass = d.Sact

                Case Is < GWatZ

                    sgamm = d.Sact

                    sgammpass = d.Sact

                    sphi = d.Spass

                    sphipass = d.Spass

                    sgammwater = d.Swater

                    sgammwaterpass = d.Swater

                    sKoact = d.Sact

                    sKopass = d.Sact

            End Select


        Else

            ' This table applies to every ditch other than -1. Below the level it uses d.Spass for
            ' the spring-A weights and d.Sact for the spring-B weights, the reverse of the ditch =
            ' -1 table.
            Select Case d.RES.EL(i)

                Case Is > GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Spacing

                    sphi = d.Spacing

                    sphipass = d.Spacing

                    sgammwater = d.Spacing

                    sgammwaterpass = d.Spacing

                    sKoact = d.Spacing

                    sKopass = d.Spacing

                Case Is = GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Spass

                    sphi = d.Spacing

                    sphipass = d.Sact

                    sgammwater = d.Spacing

                    sgammwaterpass = d.Swater

                    sKoact = d.Spacing

                    sKopass = d.Sact

                Case Is < GWatZ

                    sgamm = d.Spass

                    sgammpass = d.Spass

                    sphi = d.Sact

                    sphipass = d.Sact

                    sgammwater = d.Swater

                    sgammwaterpass = d.Swater

                    sKoact = d.Sact

                    sKopass = d.Sact

            End Select

        End If

        ' unsaturated soils effect
        ' must calculate terms to reduce unsaturated tension pressures
        'consider_ak_as considers float effects

        sa = sgamm * d.ActiveSpringsA(i).R(iseism) + sKoact * d.SurchargeK(i, iseism) - _
             d.PassiveSpringsA(i).R(iseism) * sphi

        ' sg follows the same pattern as sa on the line above, with B-side springs and SurchargeL
        ' instead of A-side springs and SurchargeK. Weights that come out as d.Spacing above the
        ' level also apply to the surcharge term there.
        sg = sgammpass * d.ActiveSpringsB(i).R(iseism) + _
                sKopass * d.SurchargeL(i, iseism) - d.PassiveSpringsB(i).R(iseism) * _
                sphipass


        If consider_ak_as = False Then

            ' Here both water pressures are scaled separately and their difference is weighted per
            ' side. For example, WaterPressureO 30, WaterPressureP 10 and factors 0.9 and 1.1 give
            ' 27 - 11 = 16 before the side weight.
            sa = sa + sgammwater * (convw1 * d.WaterPressureO(i, iseism) - convw2 * d.WaterPressureP(i, iseism))

            sg = sg + sgammwaterpass * (convw1 * d.WaterPressureO(i, iseism) - convw2 * d.WaterPressureP(i, iseism))

        Else

            ' filtrConv takes the net water pressure first and scales only that. With the same 30
            ' and 10 and ditch -1, the net is 20, and being positive it is scaled by WaterConv1 =
            ' 0.9 to give 18.
            filtrConv = d.WaterPressureO(i, iseism) - d.WaterPressureP(i, iseism)

            If ditch <= 0 Then

                ' A net equal to the GetDouble(8) value matches neither test and is added
                ' unscaled.
                If filtrConv > BinaryResources.GetDouble(8) Then

                    filtrConv = filtrConv * WaterConv1

                ElseIf filtrConv < BinaryResources.GetDouble(8) Then

                    filtrConv = filtrConv * WaterConv2

                End If

            Else

                ' For a positive ditch, the sign tests are swapped, so a positive net takes
                ' WaterConv2.
                If filtrConv < BinaryResources.GetDouble(8) Then

                    filtrConv = filtrConv * WaterConv1

                ElseIf filtrConv > BinaryResources.GetDouble(8) Then

                    filtrConv = filtrConv * WaterConv2

                End If

            End If

            sa = sa + sgammwater * (filtrConv)

            sg = sg + sgammwaterpass * (filtrConv)

        End If


    End Sub

    ''' <summary>
    ''' Computes the same result as Place_TotalWAtI, except that every place where a weight would be
    ''' d.Spass it is multiplied by fs. This changes only nodes at or below GWatZ, because above the
    ''' level every weight is d.Spacing. For example, d.Spass 0.8 and fs 1.5 give a weight of 1.2.
    ''' </summary>
    Public Sub Place_TotalWAtIwithFSres( _
        ByVal iseism As Integer, _
        ByRef d As WallAnalysis.WallSolver, _
        ByVal i As Integer, _
        ByRef sa As Double, _
        ByRef sg As Double, _
        ByVal GWatZ As Double, _
        ByVal ditch As Integer, _
        ByVal WaterConv1 As Double, _
        ByVal WaterConv2 As Double, _
        ByVal consider_ak_as As Boolean, _
        ByRef fs As Double _
    )


        '###
        'This procedure calculate the total soil+water loads at any node
        'It can be used in calculation without filters since it apply any
        'consideration about filtration
        '###
        'ELEMENTS:
        'iseism=shoring number
        'd=beam object (Beam Is a special structure that contains elements
        'and results objects)
        'I=node number

        'Local variables:
        'convw1=water conversion factor above water table
        'convw2=water conversion factor below water table
        'sa=total soil+water load on active side of the wall at node I
        'sg=total soil+water load on passive side of the wall at node I
        'sgamm=gamma_act at node I,top layer
        'sphi=phi_act at node I, bottom layer
        'sgammpass=gamma_pass at node I, top layer
        'sphipass=phi_pass at node I, bottom layer
        'sgammwater=gamma_water at node I, active side
        'sgammwaterpass=gamma_water at node I, passive side
        'sKoact=ksoilwall_act at node I
        'sKopass=ksoilwall_pass at node I

        'simple water conversion factors

        Dim convw1 As Double
        Dim convw2 As Double


        If ditch <= 0 Then

            convw1 = WaterConv1

            convw2 = WaterConv2

        Else

            convw1 = WaterConv2

            convw2 = WaterConv1

        End If


        'check if node is in contact with water or in
        'contact with terrain
        Dim sphipass As Double
        Dim sphi As Double
        Dim sgammwater As Double
        Dim sgammwaterpass As Double
        Dim sgamm As Double
        Dim sgammpass As Double
        Dim sKopass As Double

        Dim sKoact As Double


        Dim filtrConv As Double

        If ditch = -1 Then

            Select Case d.RES.EL(i)

                Case Is > GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Spacing

                    sphi = d.Spacing

                    sphipass = d.Spacing

                    sgammwater = d.Spacing

                    sgammwaterpass = d.Spacing

                    sKoact = d.Spacing

                    sKopass = d.Spacing

                Case Is = GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Sact

                    sphi = d.Spacing

                    ' At the level itself with ditch = -1, only the B-side passive weight carries
                    ' fs; the other B-side weights stay unscaled.
                    sphipass = d.Spass * fs

                    sgammwater = d.Spacing

                    sgammwaterpass = d.Swater

                    sKoact = d.Spacing

                    sKopass = d.Sact

                Case Is < GWatZ

                    sgamm = d.Sact

                    sgammpass = d.Sact

                    ' Below the level with ditch = -1, fs reaches the passive weights of both
                    ' sides, but not the active or water weights.
                    sphi = d.Spass * fs

                    sphipass = d.Spass * fs

                    sgammwater = d.Swater

                    sgammwaterpass = d.Swater

                    sKoact = d.Sact

                    sKopass = d.Sact

            End Select


        Else

            Select Case d.RES.EL(i)

                Case Is > GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Spacing

                    sphi = d.Spacing

                    sphipass = d.Spacing

                    sgammwater = d.Spacing

                    sgammwaterpass = d.Spacing

                    sKoact = d.Spacing

                    sKopass = d.Spacing

                Case Is = GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Spass * fs

                    sphi = d.Spacing

                    sphipass = d.Sact

                    sgammwater = d.Spacing

                    sgammwaterpass = d.Swater

                    sKoact = d.Spacing

                    sKopass = d.Sact

                Case Is < GWatZ

                    ' For ditch values other than -1, fs moves to the active-spring weights,
                    ' because this table puts d.Spass there.
                    sgamm = d.Spass * fs

                    sgammpass = d.Spass * fs

                    sphi = d.Sact

                    sphipass = d.Sact

                    sgammwater = d.Swater

                    sgammwaterpass = d.Swater

                    sKoact = d.Sact

                    sKopass = d.Sact

            End Select

        End If

        ' unsaturated soils effect
        ' must calculate terms to reduce unsaturated tension pressures
        'consider_ak_as considers float effects

        sa = sgamm * d.ActiveSpringsA(i).R(iseism) + sKoact * d.SurchargeK(i, iseism) - _
             d.PassiveSpringsA(i).R(iseism) * sphi

        sg = sgammpass * d.ActiveSpringsB(i).R(iseism) + _
                sKopass * d.SurchargeL(i, iseism) - d.PassiveSpringsB(i).R(iseism) * _
                sphipass


        If consider_ak_as = False Then

            sa = sa + sgammwater * (convw1 * d.WaterPressureO(i, iseism) - convw2 * d.WaterPressureP(i, iseism))

            sg = sg + sgammwaterpass * (convw1 * d.WaterPressureO(i, iseism) - convw2 * d.WaterPressureP(i, iseism))

        Else

            filtrConv = d.WaterPressureO(i, iseism) - d.WaterPressureP(i, iseism)

            If ditch <= 0 Then

                If filtrConv > BinaryResources.GetDouble(8) Then

                    filtrConv = filtrConv * WaterConv1

                ElseIf filtrConv < BinaryResources.GetDouble(8) Then

                    filtrConv = filtrConv * WaterConv2

                End If

            Else

                If filtrConv < BinaryResources.GetDouble(8) Then

                    filtrConv = filtrConv * WaterConv1

                ElseIf filtrConv > BinaryResources.GetDouble(8) Then

                    filtrConv = filtrConv * WaterConv2

                End If

            End If

            sa = sa + sgammwater * (filtrConv)

            sg = sg + sgammwaterpass * (filtrConv)

        End If


    End Sub
    ''' <summary>
    ''' Gives the soil-only pressures at node i, using the same level and ditch tables as
    ''' Place_TotalWAtI but with no surcharge or water term. Place_FixedCantR calls it with moveSt
    ''' as ditch, so direction -1 uses the first table and any other value uses the second.
    ''' </summary>
    Public Sub Place_SOILWAtI( _
            ByVal iseism As Integer, _
            ByRef d As WallAnalysis.WallSolver, _
            ByVal i As Integer, _
            ByRef sa As Double, _
            ByRef sg As Double, _
            ByVal GWatZ As Double, _
            ByVal ditch As Integer _
        )

        '###
        'This procedure calculate the SOIL loads at any node
        'It can be used in calculation without filters since it apply any
        'consideration about filtration
        '###
        'ELEMENTS:
        'iseism=shoring number
        'd=beam object (Beam Is a special structure that contains elements
        'and results objects)
        'I=node number

        'Local variables:
        'sa=soil load on active side of the wall at node I
        'sg=soil load on passive side of the wall at node I
        'sgamm=gamma_act at node I,top layer
        'sphi=phi_act at node I, bottom layer
        'sgammpass=gamma_pass at node I, top layer
        'sphipass=phi_pass at node I, bottom layer

        'check if node is in contact with water or in
        'contact with terrain
        Dim sphipass As Double
        Dim sphi As Double
        Dim sgamm As Double
        Dim sgammpass As Double
        Dim sKopass As Double

        Dim sKoact As Double

        If ditch = -1 Then

            Select Case d.RES.EL(i)

                Case Is > GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Spacing

                    sphi = d.Spacing

                    sphipass = d.Spacing

                    sKoact = d.Spacing

                    sKopass = d.Spacing

                Case Is = GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Sact

                    sphi = d.Spacing

                    sphipass = d.Spass

                    sKoact = d.Spacing

                    sKopass = d.Sact

                Case Is < GWatZ

                    sgamm = d.Sact

                    sgammpass = d.Sact

                    sphi = d.Spass

                    sphipass = d.Spass

                    sKoact = d.Sact

                    sKopass = d.Sact

            End Select


        Else

            Select Case d.RES.EL(i)

                Case Is > GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Spacing

                    sphi = d.Spacing

                    sphipass = d.Spacing

                    sKoact = d.Spacing

                    sKopass = d.Spacing

                Case Is = GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Spass

                    sphi = d.Spacing

                    sphipass = d.Sact

                    sKoact = d.Spacing

                    sKopass = d.Sact

                Case Is < GWatZ

                    sgamm = d.Spass

                    sgammpass = d.Spass

                    sphi = d.Sact

                    sphipass = d.Sact

                    sKoact = d.Sact

                    sKopass = d.Sact

            End Select

        End If


        ' Each side is an active-spring term minus a passive-spring term. For example, weight 1
        ' with ActiveSpringsA R 20 and PassiveSpringsA R 5 gives sa = 15.
        sa = sgamm * d.ActiveSpringsA(i).R(iseism) - d.PassiveSpringsA(i).R(iseism) * sphi

        sg = sgammpass * d.ActiveSpringsB(i).R(iseism) - d.PassiveSpringsB(i).R(iseism) * sphipass

    End Sub
    ''' <summary>
    ''' Solves spring R values at node i so that the spring combination reaches the absolute value
    ''' of sa or sg. One spring of each pair is pinned to a bounding array and the other is solved
    ''' and capped. moveSt -1 pins the active springs, 1 pins the passive springs, and any other
    ''' value only picks weights and writes nothing. sa and sg are read but not written.
    ''' </summary>
    Public Sub Place_RsoilAtIforW(ByVal iseism As Integer,
        ByRef d As WallAnalysis.WallSolver,
        ByVal i As Integer,
        ByRef sa As Double,
        ByRef sg As Double,
        ByVal GWatZ As Double,
        ByVal moveSt As Integer,
        ByRef ak11 As Double(),
        ByRef al11 As Double(),
        ByRef am11 As Double(),
        ByRef ao11 As Double(),
        ByRef akn11 As Double(),
        ByRef aln11 As Double(),
        ByRef amn11 As Double(),
        ByRef aon11 As Double()
        )


        Dim sgamm As Double
        Dim sphi As Double
        Dim sgammpass As Double
        Dim sphipass As Double

        'add reaction to soil pressure

        'check if node is in contact with water or in
        'contact with terrain

        Dim sKopass As Double
        Dim sKoact As Double

        ' The weight tables match those of Place_SOILWAtI, with moveSt -1 playing the role of
        ' ditch -1. This keeps the solved R values consistent with the pressures that helper
        ' produced.
        If moveSt = -1 Then

            Select Case d.RES.EL(i)

                Case Is > GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Spacing

                    sphi = d.Spacing

                    sphipass = d.Spacing

                    sKoact = d.Spacing

                    sKopass = d.Spacing

                Case Is = GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Sact

                    sphi = d.Spacing

                    sphipass = d.Spass

                    sKoact = d.Spacing

                    sKopass = d.Sact

                Case Is < GWatZ

                    sgamm = d.Sact

                    sgammpass = d.Sact

                    sphi = d.Spass

                    sphipass = d.Spass

                    sKoact = d.Sact

                    sKopass = d.Sact

            End Select

        Else

            Select Case d.RES.EL(i)

                Case Is > GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Spacing

                    sphi = d.Spacing

                    sphipass = d.Spacing

                    sKoact = d.Spacing

                    sKopass = d.Spacing

                Case Is = GWatZ

                    sgamm = d.Spacing

                    sgammpass = d.Spass

                    sphi = d.Spacing

                    sphipass = d.Sact

                    sKoact = d.Spacing

                    sKopass = d.Sact

                Case Is < GWatZ

                    sgamm = d.Spass

                    sgammpass = d.Spass

                    sphi = d.Sact

                    sphipass = d.Sact

                    sKoact = d.Sact

                    sKopass = d.Sact

            End Select


        End If

        'add reaction to soil pressure

        Select Case moveSt
            Case -1

                d.ActiveSpringsA(i).R(iseism) = ak11(i)

                d.ActiveSpringsB(i).R(iseism) = al11(i)

                ' This rearranges sa = sgamm * activeR - passiveR * sphi for passiveR, using the
                ' absolute value of sa, and then caps the result at amn11. For example, |sa| 15,
                ' ak11 20 and both weights 1 give 35, which a cap of 30 lowers to 30.
                d.PassiveSpringsA(i).R(iseism) = (Math.Abs(sa) + d.ActiveSpringsA(i).R(iseism) * sgamm) / sphi
                d.PassiveSpringsA(i).R(iseism) = System.Math.Min(d.PassiveSpringsA(i).R(iseism), amn11(i))
                ' The B side is solved the same way from the absolute value of sg and capped at
                ' aon11, independently of the A side.
                d.PassiveSpringsB(i).R(iseism) = (Math.Abs(sg) + d.ActiveSpringsB(i).R(iseism) * sgammpass) / sphipass
                d.PassiveSpringsB(i).R(iseism) = System.Math.Min(d.PassiveSpringsB(i).R(iseism), aon11(i))

            Case 1

                d.PassiveSpringsA(i).R(iseism) = akn11(i)

                d.PassiveSpringsB(i).R(iseism) = aln11(i)

                ' With the passive springs pinned to akn11 and aln11, the active springs are
                ' solved from the same relation and capped at am11 and ao11.
                d.ActiveSpringsA(i).R(iseism) = (Math.Abs(sa) + d.PassiveSpringsA(i).R(iseism) * sphi) / sgamm
                d.ActiveSpringsA(i).R(iseism) = System.Math.Min(d.ActiveSpringsA(i).R(iseism), am11(i))
                d.ActiveSpringsB(i).R(iseism) = (Math.Abs(sg) + d.PassiveSpringsB(i).R(iseism) * sphipass) / sgammpass
                d.ActiveSpringsB(i).R(iseism) = System.Math.Min(d.ActiveSpringsB(i).R(iseism), ao11(i))

        End Select


    End Sub
    ''' <summary>
    ''' Works as the loop form of Place_TotalWAtI over nodes iinitial to ifinal, writing sat and sgt
    ''' only at those indices. It also adds EarthquakeAc and EarthquakeAd weighted by the same
    ''' factors as the surcharges. The weight tables are re-chosen for every node, so nodes above
    ''' and below GWatZ in one range get different weights.
    ''' </summary>
    Public Sub Place_TotalPresI1toI2(ByVal iseism As Integer,
                                         ByRef d As WallAnalysis.WallSolver,
                                         ByVal iinitial As Integer,
                                         ByVal ifinal As Integer,
                                         ByRef sat As Double(),
                                         ByRef sgt As Double(),
                                         ByVal GWatZ As Double,
                                         ByVal ditch As Integer,
                                         ByVal WaterConv1 As Double,
                                         ByVal WaterConv2 As Double,
                                         ByVal consider_ak_as As Boolean
                                        )
        '###
        'This procedure calculate the total soil+water loads at a range of nodes
        'It can be used in calculation without filters since it apply any
        'consideration about filtration

        '###
        'ELEMENTS:
        'd=beam object (Beam Is a special structure that contains elements
        'and results objects)


        'Local variables:
        'sgamm=gamma_act at node I,top layer
        'sphi=phi_act at node I, bottom layer
        'sgammpass=gamma_pass at node I, top layer
        'sphipass=phi_pass at node I, bottom layer
        'sgammwater=gamma_water at node I, active side
        'sgammwaterpass=gamma_water at node I, passive side
        'sKoact=ksoilwall_act at node I
        'sKopass=ksoilwall_pass at node I

        'simple water conversion factors

        Dim convw1 As Double
        Dim convw2 As Double


        ' The factor swap is decided once before the loop, because ditch is the same for every
        ' node in the range.
        If ditch <= 0 Then

            convw1 = WaterConv1

            convw2 = WaterConv2

        Else

            convw1 = WaterConv2

            convw2 = WaterConv1

        End If


        'Calculation

        'calculate total loads at any node on both sides of the wall
        'the result is stored in sat and sgt
        'sat contains the lateral pressures due to soil+water+surcharge
        'on the active side of the wall (excavation side), sgt similarly
        'on the opposite side

        Dim sgamm As Double
        Dim sphi As Double
        Dim sgammwater As Double
        Dim sgammwaterpass As Double


        Dim sKoact As Double
        Dim test As Double
        Dim sgammpass As Double
        Dim sphipass As Double
        Dim sKopass As Double
        Dim inode As Integer

        For inode = iinitial To ifinal

            'check if node is in contact with water or in
            'contact with terrain
            If ditch = -1 Then

                Select Case d.RES.EL(inode)

                    Case Is > GWatZ

                        sgamm = d.Spacing

                        sgammpass = d.Spacing

                        sphi = d.Spacing

                        sphipass = d.Spacing

                        sgammwater = d.Spacing

                        sgammwaterpass = d.Spacing

                        sKoact = d.Spacing

                        sKopass = d.Spacing

                    Case Is = GWatZ

                        sgamm = d.Spacing

                        sgammpass = d.Sact

                        sphi = d.Spacing

                        sphipass = d.Spass

                        sgammwater = d.Spacing

                        sgammwaterpass = d.Swater

                        sKoact = d.Spacing

                        sKopass = d.Sact

                    Case Is < GWatZ

                        sgamm = d.Sact

                        sgammpass = d.Sact

                        sphi = d.Spass

                        sphipass = d.Spass

                        sgammwater = d.Swater

                        sgammwaterpass = d.Swater

                        sKoact = d.Sact

                        sKopass = d.Sact

                End Select


            Else

                Select Case d.RES.EL(inode)

                    Case Is > GWatZ

                        sgamm = d.Spacing

                        sgammpass = d.Spacing

                        sphi = d.Spacing

                        sphipass = d.Spacing

                        sgammwater = d.Spacing

                        sgammwaterpass = d.Spacing

                        sKoact = d.Spacing

                        sKopass = d.Spacing

                    Case Is = GWatZ

                        sgamm = d.Spacing

                        sgammpass = d.Spass

                        sphi = d.Spacing

                        sphipass = d.Sact

                        sgammwater = d.Spacing

                        sgammwaterpass = d.Swater

                        sKoact = d.Spacing

                        sKopass = d.Sact

                    Case Is < GWatZ

                        sgamm = d.Spass

                        sgammpass = d.Spass

                        sphi = d.Sact

                        sphipass = d.Sact

                        sgammwater = d.Swater

                        sgammwaterpass = d.Swater

                        sKoact = d.Sact

                        sKopass = d.Sact

                End Select

            End If

            'tension excavation side 
            sat(inode) = sgamm * d.ActiveSpringsA(inode).R(iseism) + sKoact * d.SurchargeK(inode, iseism) - _
                 d.PassiveSpringsA(inode).R(iseism) * sphi + sKoact * d.EarthquakeAc(inode, iseism)
            ' sgt mirrors sat on the line above, using B-side springs, SurchargeL and
            ' EarthquakeAd. Because both surcharge and earthquake share sKopass, they are zeroed
            ' or scaled together by the level test.
            sgt(inode) = sgammpass * d.ActiveSpringsB(inode).R(iseism) + _
                sKopass * d.SurchargeL(inode, iseism) - d.PassiveSpringsB(inode).R(iseism) * _
                sphipass + sKopass * d.EarthquakeAd(inode, iseism)

            'add lateral forces due to water pressures
            ' must calculate terms to reduce unsaturated tension pressures
            'consider_ak_as considers float effects

            If consider_ak_as = False Then

                ' This separate-scaling path is the same as in Place_TotalWAtI. For a positive
                ' ditch, the swapped factors put WaterConv2 on WaterPressureO.
                sat(inode) = sat(inode) + sgammwater * (convw1 * d.WaterPressureO(inode, iseism) - convw2 * d.WaterPressureP(inode, iseism))
                sgt(inode) = sgt(inode) + sgammwaterpass * (convw1 * d.WaterPressureO(inode, iseism) - convw2 * d.WaterPressureP(inode, iseism))

            Else

                ' no water pressure added here for the moment, do it in the filtrated Load routine
                ' but must consider saturated load in load unfiltered case 
                test = d.WaterPressureO(inode, iseism) - d.WaterPressureP(inode, iseism)

                ' The net water difference is scaled by sign as in Place_TotalWAtI, and a net
                ' equal to the GetDouble(8) value stays unscaled.
                If ditch <= 0 Then

                    If test > BinaryResources.GetDouble(8) Then

                        test = test * WaterConv1

                    ElseIf test < BinaryResources.GetDouble(8) Then

                        test = test * WaterConv2

                    End If

                Else

                    If test < BinaryResources.GetDouble(8) Then

                        test = test * WaterConv1

                    ElseIf test > BinaryResources.GetDouble(8) Then

                        test = test * WaterConv2

                    End If

                End If

                ' Every ditch value adds the scaled net water term to sat and sgt here.
                sat(inode) = sat(inode) + sgammwater * test

                sgt(inode) = sgt(inode) + sgammwaterpass * test

            End If


        Next inode

    End Sub
    ''' <summary>
    ''' Sums, over each segment from iinitial to ifinal, the pressure sat at the lower node plus sgt
    ''' at the upper node, times the raw elevation drop, divided by GetDouble(11). It also adds
    ''' Deltach1 and Deltach2 at the lower node. When ifinal is not above iinitial, it returns the
    ''' GetDouble(8) starting value. This routine uses RES.EL directly, without the wall-inclination
    ''' factor.
    ''' </summary>
    Public Function Total_F_i1toi2( _
    ByVal iseism As Integer, _
    ByRef d As WallAnalysis.WallSolver, _
    ByVal iinitial As Integer, _
    ByVal ifinal As Integer, _
    ByRef sat As Double(), _
    ByRef sgt As Double(), _
    ByRef Deltach1 As Double(), _
    ByRef Deltach2 As Double() _
) As Double


        '###
        'This function calculates the friction
        'accumulated from node I1 to node I2
        '###
        'ELEMENTS:
        'iseism=shoring number
        'd=beam object (Beam Is a special structure that contains elements
        'and results objects)
        'iinitial=initial node
        'ifinal=final node
        'sat=total load pressures on the active side
        'sgt=total load pressures on the passive side

        'Local variables:
        'inode=node number
        'Deltach1=Load_LengthToYelements_act
        'Deltach2=iLoad_LengthToYelements_pass

        Dim inode As Integer

        Total_F_i1toi2 = BinaryResources.GetDouble(8)

        ' Each segment reads index inode - 1, so iinitial must be a valid index and the arrays
        ' must reach ifinal.
        For inode = iinitial + 1 To ifinal

            'add the force of the friction effects produced by these soil layers
            Total_F_i1toi2 = Total_F_i1toi2 + (sat(inode) + sgt(inode - 1)) * _
                (d.RES.EL(inode - 1) - d.RES.EL(inode)) / BinaryResources.GetDouble(11)

            ' The Deltach terms are added once per segment at its lower node, so
            ' Deltach1(iinitial) and Deltach2(iinitial) are never included.
            Total_F_i1toi2 = Total_F_i1toi2 + Deltach1(inode) + Deltach2(inode)

        Next inode

    End Function


End Module
