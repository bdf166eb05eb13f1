' Turns wall-solver results into per-node side pressures, and scans one result column for a
' threshold crossing between two restraint indices. RequiredWallToeRotationFromWallResults reads
' the index bounds and the disp_RES, del_RES and EL tables of GWC.RES for column j. It returns a
' difference of two EL values, or a fallback constant. The Place_SidePres and Place_SidePresRES
' dispatchers pick a Total or Effective routine from Wall_Is_Total. Each routine walks the nodes
' of Wall, picks per-node multipliers by comparing EL with SoilTopEL, and writes spring, surcharge
' and water terms for load index lid into the caller's left and right arrays at node indices from
' GetInt(1) to NodeCount(). The RES routines leave out the earthquake terms, and the Total
' routines also cancel the water term on a side whose spring is active with a matching SoilType.
Partial Friend Module SoilSpringSetup

    ''' <summary>
    ''' Reads the two restraint indices for column j and walks the nodes between them. It stops at
    ''' the first node whose rotation_top passes the GetDouble(9) test and returns EL at the highest
    ''' restraint index minus EL at that node. Equal indices, an empty walk or no node passing all
    ''' give the GetDouble(3) value. The ByRef arguments are only read here. Example: if EL(highest)
    ''' is 12.0 and the stopping node has EL 7.5, the result is 4.5.
    ''' </summary>
    Public Function RequiredWallToeRotationFromWallResults(ByRef GWC As WallAnalysis.WallSolver, ByRef j As Integer, ByRef highest_restraint_level_of_concern As Double) As Double

        Dim highest_restraint_idx As Integer = GWC.RES.high_RES_idx(j)
        Dim lowest_restraint_idx As Integer = GWC.RES.low_RES_idx(j)

        'Replace zero values with the lowest or highest grditnodes if there will be no restraints as of now
        highest_restraint_idx = Math.Max(highest_restraint_idx, BinaryResources.GetInt(1))
        lowest_restraint_idx = Math.Max(lowest_restraint_idx, BinaryResources.GetInt(1))

        ' When both clamped indices coincide there is no span to scan, so the fallback is returned
        ' at once; this includes both indices being raised to GetInt(1) by the clamps above.
        If highest_restraint_idx = lowest_restraint_idx Then
            RequiredWallToeRotationFromWallResults = BinaryResources.GetDouble(3)
        Else
            ' Every branch below assigns rotation_top before the threshold test reads it, so this
            ' seed is not read by the scans.
            Dim rotation_top As Double = BinaryResources.GetDouble(8)
            ' The scan runs one of two ways, chosen by whether GetInt(0) is nonzero. The first
            ' starts at lowest_restraint_idx and counts down by one with a "below" test. The
            ' second starts at highest_restraint_idx with an "above" test.
            If BinaryResources.GetInt(0) <> 0 Then
                ' Counting down with Step -1 runs only when lowest_restraint_idx is at least
                ' highest_restraint_idx; otherwise the body is skipped and the fallback after the
                ' loops is returned.
                For l = lowest_restraint_idx To highest_restraint_idx Step -1
                    ' Any exception at a node, such as an index outside the disp_RES, del_RES or
                    ' EL tables, is dropped by the empty Catch, and the scan moves on to the next
                    ' node.
                    Try
                        ' The division runs only when disp_RES differs from the GetDouble(8)
                        ' value. When it equals that value, rotation_top becomes GetDouble(86)
                        ' whatever del_RES holds, because both remaining branches assign the same
                        ' value. Example: a level of 0.5, del_RES 0.1 and disp_RES 0.02 give (0.5
                        ' + 0.1) / 0.02 = 30.
                        If GWC.RES.disp_RES(l, j) <> BinaryResources.GetDouble(8) Then
                            rotation_top = (highest_restraint_level_of_concern + GWC.RES.del_RES(l, j)) / GWC.RES.disp_RES(l, j)
                        ElseIf GWC.RES.disp_RES(l, j) = BinaryResources.GetDouble(8) And If(GWC.RES.del_RES(l, j) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                            rotation_top = BinaryResources.GetDouble(86)
                        Else
                            rotation_top = BinaryResources.GetDouble(86)
                        End If
                        ' In this downward scan, the first node whose rotation_top is below
                        ' GetDouble(9) ends the search.
                        If rotation_top < BinaryResources.GetDouble(9) Then
                            ' Math.Min caps the looked-up index l + GetInt(0) at
                            ' lowest_restraint_idx, so the EL read never goes past the start of
                            ' this scan.
                            RequiredWallToeRotationFromWallResults = GWC.RES.EL(highest_restraint_idx) - GWC.RES.EL(Math.Min(l + BinaryResources.GetInt(0), lowest_restraint_idx))
                            Exit Function
                        End If
                    Catch ex As Exception

                    End Try
                Next
            Else
                ' Mirrors the scan above from the other end, with the opposite threshold test, and
                ' reads EL at l itself with no clamp.
                For l = highest_restraint_idx To lowest_restraint_idx Step BinaryResources.GetInt(0)
                    Try
                        ' Same three-way rule as the other scan: divide only for a disp_RES that
                        ' differs from GetDouble(8), otherwise use GetDouble(86).
                        If GWC.RES.disp_RES(l, j) <> BinaryResources.GetDouble(8) Then
                            rotation_top = (highest_restraint_level_of_concern + GWC.RES.del_RES(l, j)) / GWC.RES.disp_RES(l, j)
                        ElseIf GWC.RES.disp_RES(l, j) = BinaryResources.GetDouble(8) And If(GWC.RES.del_RES(l, j) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                            rotation_top = BinaryResources.GetDouble(86)
                        Else
                            rotation_top = BinaryResources.GetDouble(86)
                        End If
                        ' Here the first node whose rotation_top exceeds GetDouble(9) ends the
                        ' search; a value exactly equal to the threshold passes neither this test
                        ' nor the one in the other scan.
                        If rotation_top > BinaryResources.GetDouble(9) Then
                            RequiredWallToeRotationFromWallResults = GWC.RES.EL(highest_restraint_idx) - GWC.RES.EL(l)
                            Exit Function
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If

            ' Reached when neither scan returned, including when its range was empty or every
            ' visited node threw; the result then matches the one for coinciding indices.
            RequiredWallToeRotationFromWallResults = BinaryResources.GetDouble(3)
        End If
    End Function
    ''' <summary>
    ''' Routes to the total or effective routine by Wall_Is_Total, which is passed ByRef but only
    ''' read; every other argument is forwarded unchanged.
    ''' </summary>
    Public Sub Place_SidePres(ByVal lid As Integer, ByRef Wall As WallAnalysis.WallSolver, ByRef UsedPressureLeftAllayer() As Double, ByRef UsedPressureRightAllayer() As Double, ByVal SoilTopEL As Double,
                              ByVal Direction As Integer, ByVal LeftRight As Integer, ByVal coeff As Double, ByVal unrcoeff As Double, ByVal effective_total As Boolean, ByRef Wall_Is_Total As Boolean)
        If Wall_Is_Total Then
            Place_SidePres_Total(lid, Wall, UsedPressureLeftAllayer, UsedPressureRightAllayer, SoilTopEL, Direction, LeftRight, coeff, unrcoeff, effective_total)
        Else
            Place_SidePres_Effective(lid, Wall, UsedPressureLeftAllayer, UsedPressureRightAllayer, SoilTopEL, Direction, LeftRight, coeff, unrcoeff, effective_total)
        End If
    End Sub
    ''' <summary>
    ''' For each node, writes a left and a right pressure for load index lid. Each is a spring term
    ''' from ActiveSprings or PassiveSprings, chosen by Direction, plus surcharge and earthquake
    ''' terms, with a water term added afterwards. The multipliers St, SP, CO and COP are taken per
    ''' node from Spacing, Sact, Spass and Swater, according to where EL sits relative to SoilTopEL.
    ''' Unlike the Total routine, the water term here is never cancelled by spring state.
    ''' </summary>
    Public Sub Place_SidePres_Effective(ByVal lid As Integer, ByRef Wall As WallAnalysis.WallSolver, ByRef UsedPressureLeftAllayer() As Double, ByRef UsedPressureRightAllayer() As Double, ByVal SoilTopEL As Double,
                              ByVal Direction As Integer, ByVal LeftRight As Integer, ByVal coeff As Double, ByVal unrcoeff As Double, ByVal effective_total As Boolean)
        Dim StLeft As Double
        Dim StRight As Double
        Dim SPLeft As Double
        Dim SPRight As Double
        Dim COLeft As Double
        Dim CORight As Double
        Dim COPLeft As Double
        Dim COPRight As Double
        Dim SecondaryFactor As Double
        ' SecondaryFactor is coeff for LeftRight at or below GetInt(1) and unrcoeff otherwise; it
        ' scales the plain water pressure only when effective_total is False.
        If LeftRight <= BinaryResources.GetInt(1) Then
            SecondaryFactor = coeff
        Else
            SecondaryFactor = unrcoeff
        End If
        Dim Factor As Double
        ' Each node's entries are assigned before anything is added to them, so earlier contents
        ' of the arrays at those indices are discarded.
        For k = BinaryResources.GetInt(1) To Wall.NodeCount() Step BinaryResources.GetInt(0)
            ' Direction at or below GetInt(1) takes the ActiveSprings branch with WaterPressureO;
            ' any larger value takes the PassiveSprings branch with WaterPressureP.
            If Direction <= BinaryResources.GetInt(1) Then
                ' For an ordinary EL exactly one of these three tests matches, so every multiplier
                ' is reset per node. Above SoilTopEL all eight use Spacing. At SoilTopEL the left
                ' side keeps Spacing while the right side switches. Below it both sides use the
                ' soil multipliers. A NaN EL matches none and keeps the previous node's
                ' multipliers.
                If Wall.RES.EL(k) > SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Spacing : SPLeft = Wall.Spacing : SPRight = Wall.Spacing : COLeft = Wall.Spacing : CORight = Wall.Spacing : COPLeft = Wall.Spacing : COPRight = Wall.Spacing
                If Wall.RES.EL(k) = SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Sact : SPLeft = Wall.Spacing : SPRight = Wall.Spass : COLeft = Wall.Spacing : CORight = Wall.Swater : COPLeft = Wall.Spacing : COPRight = Wall.Sact
                If Wall.RES.EL(k) < SoilTopEL Then StLeft = Wall.Sact : StRight = Wall.Sact : SPLeft = Wall.Spass : SPRight = Wall.Spass : COLeft = Wall.Swater : CORight = Wall.Swater : COPLeft = Wall.Sact : COPRight = Wall.Sact
                ' Each load term is floored at GetDouble(8) by Math.Max before COP scales it,
                ' while the ActiveSprings R value is scaled by St with its sign kept.
                UsedPressureLeftAllayer(k) = StLeft * Wall.ActiveSpringsA(k).R(lid) + COPLeft * (System.Math.Max(Wall.SurchargeK(k, lid), BinaryResources.GetDouble(8)) + System.Math.Max(Wall.EarthquakeAc(k, lid), BinaryResources.GetDouble(8)))
                UsedPressureRightAllayer(k) = StRight * Wall.ActiveSpringsB(k).R(lid) + COPRight * (System.Math.Max(Wall.SurchargeL(k, lid), BinaryResources.GetDouble(8)) + System.Math.Max(Wall.EarthquakeAd(k, lid), BinaryResources.GetDouble(8)))
                ' With effective_total False, the plain WaterPressureO is added on each side,
                ' scaled by SecondaryFactor and that side's CO multiplier.
                If effective_total = False Then
                    UsedPressureLeftAllayer(k) += COLeft * (SecondaryFactor * Wall.WaterPressureO(k, lid))
                    UsedPressureRightAllayer(k) += CORight * (SecondaryFactor * Wall.WaterPressureO(k, lid))
                Else
                    ' Otherwise the O minus P difference is used. A difference below GetDouble(8)
                    ' is raised to that value, one above it is scaled by coeff or unrcoeff
                    ' according to LeftRight, and an exact match is left unchanged. Example: O 30,
                    ' P 10, coeff 1.2 and LeftRight at or below GetInt(1) give 20 × 1.2 = 24, if
                    ' 20 lies above GetDouble(8), before COLeft and CORight apply.
                    Factor = Wall.WaterPressureO(k, lid) - Wall.WaterPressureP(k, lid)
                    If LeftRight <= BinaryResources.GetInt(1) Then
                        If Factor > BinaryResources.GetDouble(8) Then
                            Factor = Factor * coeff
                        ElseIf Factor < BinaryResources.GetDouble(8) Then
                            Factor = BinaryResources.GetDouble(8)
                        End If
                    Else
                        If Factor < BinaryResources.GetDouble(8) Then
                            Factor = BinaryResources.GetDouble(8)
                        ElseIf Factor > BinaryResources.GetDouble(8) Then
                            Factor = Factor * unrcoeff
                        End If
                    End If
                    UsedPressureLeftAllayer(k) += COLeft * Factor
                    UsedPressureRightAllayer(k) += CORight * Factor
                End If

            Else
                ' This branch reads only SP, CO and COP, so below SoilTopEL the passive spring
                ' term is scaled by Sact, as the active term is in the other branch.
                If Wall.RES.EL(k) > SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Spacing : SPLeft = Wall.Spacing : SPRight = Wall.Spacing : COLeft = Wall.Spacing : CORight = Wall.Spacing : COPLeft = Wall.Spacing : COPRight = Wall.Spacing
                If Wall.RES.EL(k) = SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Spass : SPLeft = Wall.Spacing : SPRight = Wall.Sact : COLeft = Wall.Spacing : CORight = Wall.Swater : COPLeft = Wall.Spacing : COPRight = Wall.Sact
                If Wall.RES.EL(k) < SoilTopEL Then StLeft = Wall.Spass : StRight = Wall.Spass : SPLeft = Wall.Sact : SPRight = Wall.Sact : COLeft = Wall.Swater : CORight = Wall.Swater : COPLeft = Wall.Sact : COPRight = Wall.Sact
                ' Surcharge enters as the magnitude of its Math.Min with GetDouble(8), and
                ' earthquake as the Math.Max of its negation with that value, which mirrors the
                ' active branch with the signs reversed. The passive R is made absolute before SP
                ' scales it, so SP's sign carries through.
                UsedPressureLeftAllayer(k) = COPLeft * (System.Math.Abs(System.Math.Min(Wall.SurchargeK(k, lid), BinaryResources.GetDouble(8))) + System.Math.Max(-Wall.EarthquakeAc(k, lid), BinaryResources.GetDouble(8))) + System.Math.Abs(Wall.PassiveSpringsA(k).R(lid)) * SPLeft
                UsedPressureRightAllayer(k) = COPRight * (System.Math.Abs(System.Math.Min(Wall.SurchargeL(k, lid), BinaryResources.GetDouble(8))) + System.Math.Max(-Wall.EarthquakeAd(k, lid), BinaryResources.GetDouble(8))) + System.Math.Abs(Wall.PassiveSpringsB(k).R(lid)) * SPRight
                If effective_total = False Then
                    UsedPressureLeftAllayer(k) += COLeft * (SecondaryFactor * Wall.WaterPressureP(k, lid))
                    UsedPressureRightAllayer(k) += CORight * (SecondaryFactor * Wall.WaterPressureP(k, lid))
                Else
                    ' The difference is reversed to P minus O and the LeftRight test is inverted,
                    ' so coeff applies for LeftRight above GetInt(1) and unrcoeff otherwise.
                    Factor = Wall.WaterPressureP(k, lid) - Wall.WaterPressureO(k, lid)
                    If LeftRight > BinaryResources.GetInt(1) Then
                        If Factor > BinaryResources.GetDouble(8) Then
                            Factor = Factor * coeff
                        ElseIf Factor < BinaryResources.GetDouble(8) Then
                            Factor = BinaryResources.GetDouble(8)
                        End If
                    Else
                        If Factor < BinaryResources.GetDouble(8) Then
                            Factor = BinaryResources.GetDouble(8)
                        ElseIf Factor > BinaryResources.GetDouble(8) Then
                            Factor = Factor * unrcoeff
                        End If
                    End If

                    UsedPressureLeftAllayer(k) += COLeft * Factor
                    UsedPressureRightAllayer(k) += CORight * Factor
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Same dispatch as Place_SidePres, but to the RES routines, which leave out the earthquake
    ''' terms.
    ''' </summary>
    Public Sub Place_SidePresRES(ByVal lid As Integer, ByRef Wall As WallAnalysis.WallSolver, ByRef UsedPressureLeftAllayer() As Double, ByRef UsedPressureRightAllayer() As Double,
                           ByVal SoilTopEL As Double, ByVal Direction As Integer, ByVal LeftRight As Integer, ByVal coeff As Double, ByVal unrcoeff As Double, ByVal effective_total As Boolean, ByRef Wall_Is_Total As Boolean)
        If Wall_Is_Total Then
            Place_SidePresRES_TOTAL(lid, Wall, UsedPressureLeftAllayer, UsedPressureRightAllayer, SoilTopEL, Direction, LeftRight, coeff, unrcoeff, effective_total)
        Else
            Place_SidePresRES_Effective(lid, Wall, UsedPressureLeftAllayer, UsedPressureRightAllayer, SoilTopEL, Direction, LeftRight, coeff, unrcoeff, effective_total)
        End If
    End Sub

    ''' <summary>
    ''' Works like Place_SidePres_Effective without earthquake terms, but differs in three ways that
    ''' a change must keep. Only Direction = -1 takes the ActiveSprings branch. The multipliers
    ''' picked in each branch are swapped compared with that routine. The plain water term uses a
    ''' per-branch factor pair instead of a single SecondaryFactor.
    ''' </summary>
    Public Sub Place_SidePresRES_Effective(ByVal lid As Integer, ByRef Wall As WallAnalysis.WallSolver, ByRef UsedPressureLeftAllayer() As Double, ByRef UsedPressureRightAllayer() As Double,
                           ByVal SoilTopEL As Double, ByVal Direction As Integer, ByVal LeftRight As Integer, ByVal coeff As Double, ByVal unrcoeff As Double, ByVal effective_total As Boolean)
        Dim StLeft As Double
        Dim StRight As Double
        Dim SPLeft As Double
        Dim SPRight As Double
        Dim COLeft As Double
        Dim CORight As Double
        Dim COPLeft As Double
        Dim COPRight As Double
        Dim FactorLeft As Double
        Dim FactorRight As Double
        ' FactorLeft and FactorRight always hold the two coefficients in opposite order.
        ' FactorLeft serves the ActiveSprings branch and FactorRight the PassiveSprings branch,
        ' each for both sides.
        If LeftRight <= BinaryResources.GetInt(1) Then
            FactorLeft = coeff
            FactorRight = unrcoeff
        Else
            FactorLeft = unrcoeff
            FactorRight = coeff
        End If
        For k = BinaryResources.GetInt(1) To Wall.NodeCount() Step BinaryResources.GetInt(0)
            ' Any Direction other than -1, including values that Place_SidePres would send to its
            ' active branch, takes the PassiveSprings branch here.
            If Direction = -1 Then
                If Wall.RES.EL(k) > SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Spacing : SPLeft = Wall.Spacing : SPRight = Wall.Spacing : COLeft = Wall.Spacing : CORight = Wall.Spacing : COPLeft = Wall.Spacing : COPRight = Wall.Spacing
                If Wall.RES.EL(k) = SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Spass : SPLeft = Wall.Spacing : SPRight = Wall.Sact : COLeft = Wall.Spacing : CORight = Wall.Swater : COPLeft = Wall.Spacing : COPRight = Wall.Sact
                ' Below SoilTopEL the ActiveSprings term is scaled by Spass here, where
                ' Place_SidePres_Effective uses Sact.
                If Wall.RES.EL(k) < SoilTopEL Then StLeft = Wall.Spass : StRight = Wall.Spass : SPLeft = Wall.Sact : SPRight = Wall.Sact : COLeft = Wall.Swater : CORight = Wall.Swater : COPLeft = Wall.Sact : COPRight = Wall.Sact
                ' Only surcharge is added to the spring term; the earthquake terms of
                ' Place_SidePres do not appear in this routine.
                UsedPressureLeftAllayer(k) = StLeft * Wall.ActiveSpringsA(k).R(lid) + COPLeft * System.Math.Max(Wall.SurchargeK(k, lid), BinaryResources.GetDouble(8))
                UsedPressureRightAllayer(k) = StRight * Wall.ActiveSpringsB(k).R(lid) + COPRight * System.Math.Max(Wall.SurchargeL(k, lid), BinaryResources.GetDouble(8))
                If effective_total = False Then
                    ' Both sides use FactorLeft, so left and right get the same factor times
                    ' WaterPressureO, differing only through COLeft and CORight.
                    UsedPressureLeftAllayer(k) += COLeft * (FactorLeft * Wall.WaterPressureO(k, lid))
                    UsedPressureRightAllayer(k) += CORight * (FactorLeft * Wall.WaterPressureO(k, lid))
                Else
                    ' The net water difference is handled as in Place_SidePres_Effective: floored
                    ' at GetDouble(8) and scaled by coeff or unrcoeff according to LeftRight.
                    Dim facto As Double = Wall.WaterPressureO(k, lid) - Wall.WaterPressureP(k, lid)
                    If LeftRight <= BinaryResources.GetInt(1) Then
                        If facto > BinaryResources.GetDouble(8) Then
                            facto = facto * coeff
                        ElseIf facto < BinaryResources.GetDouble(8) Then
                            facto = BinaryResources.GetDouble(8)
                        End If
                    Else
                        If facto < BinaryResources.GetDouble(8) Then
                            facto = BinaryResources.GetDouble(8)
                        ElseIf facto > BinaryResources.GetDouble(8) Then
                            facto = facto * unrcoeff
                        End If
                    End If
                    UsedPressureLeftAllayer(k) += COLeft * facto
                    UsedPressureRightAllayer(k) += CORight * facto
                End If

            Else
                If Wall.RES.EL(k) > SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Spacing : SPLeft = Wall.Spacing : SPRight = Wall.Spacing : COLeft = Wall.Spacing : CORight = Wall.Spacing : COPLeft = Wall.Spacing : COPRight = Wall.Spacing
                If Wall.RES.EL(k) = SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Sact : SPLeft = Wall.Spacing : SPRight = Wall.Spass : COLeft = Wall.Spacing : CORight = Wall.Swater : COPLeft = Wall.Spacing : COPRight = Wall.Sact
                ' Below SoilTopEL the passive spring term is scaled by SP, which is Spass in this
                ' branch.
                If Wall.RES.EL(k) < SoilTopEL Then StLeft = Wall.Sact : StRight = Wall.Sact : SPLeft = Wall.Spass : SPRight = Wall.Spass : COLeft = Wall.Swater : CORight = Wall.Swater : COPLeft = Wall.Sact : COPRight = Wall.Sact
                ' Math.Abs wraps the whole product of R and SP, so the passive term is
                ' non-negative whatever the sign of SP.
                UsedPressureLeftAllayer(k) = COPLeft * System.Math.Abs(System.Math.Min(Wall.SurchargeK(k, lid), BinaryResources.GetDouble(8))) + System.Math.Abs(Wall.PassiveSpringsA(k).R(lid) * SPLeft)
                UsedPressureRightAllayer(k) = COPRight * System.Math.Abs(System.Math.Min(Wall.SurchargeL(k, lid), BinaryResources.GetDouble(8))) + System.Math.Abs(Wall.PassiveSpringsB(k).R(lid) * SPRight)
                If effective_total = False Then
                    ' Both sides use FactorRight, paired with WaterPressureP in this branch.
                    UsedPressureLeftAllayer(k) += COLeft * (FactorRight * Wall.WaterPressureP(k, lid))
                    UsedPressureRightAllayer(k) += CORight * (FactorRight * Wall.WaterPressureP(k, lid))
                Else
                    ' P minus O with the inverted LeftRight test, matching the passive branch of
                    ' Place_SidePres_Effective.
                    Dim facto As Double = Wall.WaterPressureP(k, lid) - Wall.WaterPressureO(k, lid)
                    If LeftRight > BinaryResources.GetInt(1) Then
                        If facto > BinaryResources.GetDouble(8) Then
                            facto = facto * coeff
                        ElseIf facto < BinaryResources.GetDouble(8) Then
                            facto = BinaryResources.GetDouble(8)
                        End If
                    Else
                        If facto < BinaryResources.GetDouble(8) Then
                            facto = BinaryResources.GetDouble(8)
                        ElseIf facto > BinaryResources.GetDouble(8) Then
                            facto = facto * unrcoeff
                        End If
                    End If

                    UsedPressureLeftAllayer(k) += COLeft * facto
                    UsedPressureRightAllayer(k) += CORight * facto
                End If

            End If

        Next
    End Sub

    ''' <summary>
    ''' Same calculation as Place_SidePres_Effective, except that a side's water multiplier CO is
    ''' set to GetDouble(8) where that side's spring is active for lid and its SoilType equals
    ''' GetInt(0).
    ''' </summary>
    Public Sub Place_SidePres_Total(ByVal lid As Integer, ByRef Wall As WallAnalysis.WallSolver, ByRef UsedPressureLeftAllayer() As Double, ByRef UsedPressureRightAllayer() As Double, ByVal SoilTopEL As Double,
                   ByVal Direction As Integer, ByVal LeftRight As Integer, ByVal coeff As Double, ByVal unrcoeff As Double, ByVal effective_total As Boolean)
        Dim StLeft As Double
        Dim StRight As Double
        Dim SPLeft As Double
        Dim SPRight As Double
        Dim COLeft As Double
        Dim CORight As Double
        Dim COPLeft As Double
        Dim COPRight As Double
        Dim SecondaryFactor As Double
        If LeftRight <= BinaryResources.GetInt(1) Then
            SecondaryFactor = coeff
        Else
            SecondaryFactor = unrcoeff
        End If
        Dim Factor As Double
        ' The node loop, multiplier choice and pressure terms repeat Place_SidePres_Effective, so
        ' a change to one usually belongs in both.
        For k = BinaryResources.GetInt(1) To Wall.NodeCount() Step BinaryResources.GetInt(0)
            If Direction <= BinaryResources.GetInt(1) Then
                If Wall.RES.EL(k) > SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Spacing : SPLeft = Wall.Spacing : SPRight = Wall.Spacing : COLeft = Wall.Spacing : CORight = Wall.Spacing : COPLeft = Wall.Spacing : COPRight = Wall.Spacing
                If Wall.RES.EL(k) = SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Sact : SPLeft = Wall.Spacing : SPRight = Wall.Spass : COLeft = Wall.Spacing : CORight = Wall.Swater : COPLeft = Wall.Spacing : COPRight = Wall.Sact
                If Wall.RES.EL(k) < SoilTopEL Then StLeft = Wall.Sact : StRight = Wall.Sact : SPLeft = Wall.Spass : SPRight = Wall.Spass : COLeft = Wall.Swater : CORight = Wall.Swater : COPLeft = Wall.Sact : COPRight = Wall.Sact
                ' This override must come after the three EL tests, because those reset CO at
                ' every node and would undo it. Both conditions of the nested If must hold. CO
                ' scales only the water term, so placing this before or after the pressure
                ' assignment makes no difference.
                If Wall.ActiveSpringsA(k).IsActive(lid) = True Then If Wall.ActiveSpringsA(k).SoilType(lid) = BinaryResources.GetInt(0) Then COLeft = BinaryResources.GetDouble(8)
                If Wall.ActiveSpringsB(k).IsActive(lid) = True Then If Wall.ActiveSpringsB(k).SoilType(lid) = BinaryResources.GetInt(0) Then CORight = BinaryResources.GetDouble(8)
                UsedPressureLeftAllayer(k) = StLeft * Wall.ActiveSpringsA(k).R(lid) + COPLeft * (System.Math.Max(Wall.SurchargeK(k, lid), BinaryResources.GetDouble(8)) + System.Math.Max(Wall.EarthquakeAc(k, lid), BinaryResources.GetDouble(8)))
                UsedPressureRightAllayer(k) = StRight * Wall.ActiveSpringsB(k).R(lid) + COPRight * (System.Math.Max(Wall.SurchargeL(k, lid), BinaryResources.GetDouble(8)) + System.Math.Max(Wall.EarthquakeAd(k, lid), BinaryResources.GetDouble(8)))
                If effective_total = False Then
                    UsedPressureLeftAllayer(k) += COLeft * (SecondaryFactor * Wall.WaterPressureO(k, lid))
                    UsedPressureRightAllayer(k) += CORight * (SecondaryFactor * Wall.WaterPressureO(k, lid))
                Else
                    ' Same flooring and coefficient choice for the net O minus P difference as in
                    ' the effective routine, now scaled by a CO that may have been cancelled.
                    Factor = Wall.WaterPressureO(k, lid) - Wall.WaterPressureP(k, lid)
                    If LeftRight <= BinaryResources.GetInt(1) Then
                        If Factor > BinaryResources.GetDouble(8) Then
                            Factor = Factor * coeff
                        ElseIf Factor < BinaryResources.GetDouble(8) Then
                            Factor = BinaryResources.GetDouble(8)
                        End If
                    Else
                        If Factor < BinaryResources.GetDouble(8) Then
                            Factor = BinaryResources.GetDouble(8)
                        ElseIf Factor > BinaryResources.GetDouble(8) Then
                            Factor = Factor * unrcoeff
                        End If
                    End If
                    UsedPressureLeftAllayer(k) += COLeft * Factor
                    UsedPressureRightAllayer(k) += CORight * Factor
                End If

            Else
                If Wall.RES.EL(k) > SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Spacing : SPLeft = Wall.Spacing : SPRight = Wall.Spacing : COLeft = Wall.Spacing : CORight = Wall.Spacing : COPLeft = Wall.Spacing : COPRight = Wall.Spacing
                If Wall.RES.EL(k) = SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Spass : SPLeft = Wall.Spacing : SPRight = Wall.Sact : COLeft = Wall.Spacing : CORight = Wall.Swater : COPLeft = Wall.Spacing : COPRight = Wall.Sact
                If Wall.RES.EL(k) < SoilTopEL Then StLeft = Wall.Spass : StRight = Wall.Spass : SPLeft = Wall.Sact : SPRight = Wall.Sact : COLeft = Wall.Swater : CORight = Wall.Swater : COPLeft = Wall.Sact : COPRight = Wall.Sact
                UsedPressureLeftAllayer(k) = COPLeft * (System.Math.Abs(System.Math.Min(Wall.SurchargeK(k, lid), BinaryResources.GetDouble(8))) + System.Math.Max(-Wall.EarthquakeAc(k, lid), BinaryResources.GetDouble(8))) + System.Math.Abs(Wall.PassiveSpringsA(k).R(lid)) * SPLeft
                UsedPressureRightAllayer(k) = COPRight * (System.Math.Abs(System.Math.Min(Wall.SurchargeL(k, lid), BinaryResources.GetDouble(8))) + System.Math.Max(-Wall.EarthquakeAd(k, lid), BinaryResources.GetDouble(8))) + System.Math.Abs(Wall.PassiveSpringsB(k).R(lid)) * SPRight
                ' In the passive branch the override reads PassiveSprings state and runs after the
                ' pressure assignment, which has the same result because CO is read only by the
                ' water term below.
                If Wall.PassiveSpringsA(k).IsActive(lid) = True Then If Wall.PassiveSpringsA(k).SoilType(lid) = BinaryResources.GetInt(0) Then COLeft = BinaryResources.GetDouble(8)
                If Wall.PassiveSpringsB(k).IsActive(lid) = True Then If Wall.PassiveSpringsB(k).SoilType(lid) = BinaryResources.GetInt(0) Then CORight = BinaryResources.GetDouble(8)
                If effective_total = False Then
                    UsedPressureLeftAllayer(k) += COLeft * (SecondaryFactor * Wall.WaterPressureP(k, lid))
                    UsedPressureRightAllayer(k) += CORight * (SecondaryFactor * Wall.WaterPressureP(k, lid))
                Else
                    ' P minus O with coeff for LeftRight above GetInt(1), as in the passive branch
                    ' of the effective routine.
                    Factor = Wall.WaterPressureP(k, lid) - Wall.WaterPressureO(k, lid)
                    If LeftRight > BinaryResources.GetInt(1) Then
                        If Factor > BinaryResources.GetDouble(8) Then
                            Factor = Factor * coeff
                        ElseIf Factor < BinaryResources.GetDouble(8) Then
                            Factor = BinaryResources.GetDouble(8)
                        End If
                    Else
                        If Factor < BinaryResources.GetDouble(8) Then
                            Factor = BinaryResources.GetDouble(8)
                        ElseIf Factor > BinaryResources.GetDouble(8) Then
                            Factor = Factor * unrcoeff
                        End If
                    End If

                    UsedPressureLeftAllayer(k) += COLeft * Factor
                    UsedPressureRightAllayer(k) += CORight * Factor
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Combines the RES rules with the Total rule. The RES rules are: no earthquake terms, only
    ''' Direction = -1 takes the active branch, swapped multipliers, and the FactorLeft and
    ''' FactorRight pair. The Total rule cancels the water multiplier on a side whose spring is
    ''' active for lid with SoilType equal to GetInt(0).
    ''' </summary>
    Public Sub Place_SidePresRES_TOTAL(ByVal lid As Integer, ByRef Wall As WallAnalysis.WallSolver, ByRef UsedPressureLeftAllayer() As Double, ByRef UsedPressureRightAllayer() As Double,
                           ByVal SoilTopEL As Double, ByVal Direction As Integer, ByVal LeftRight As Integer, ByVal coeff As Double, ByVal unrcoeff As Double, ByVal effective_total As Boolean)
        Dim StLeft As Double
        Dim StRight As Double
        Dim SPLeft As Double
        Dim SPRight As Double
        Dim COLeft As Double
        Dim CORight As Double
        Dim COPLeft As Double
        Dim COPRight As Double
        Dim FactorLeft As Double
        Dim FactorRight As Double
        If LeftRight <= BinaryResources.GetInt(1) Then
            FactorLeft = coeff
            FactorRight = unrcoeff
        Else
            FactorLeft = unrcoeff
            FactorRight = coeff
        End If
        For k = BinaryResources.GetInt(1) To Wall.NodeCount() Step BinaryResources.GetInt(0)
            If Direction = -1 Then
                If Wall.RES.EL(k) > SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Spacing : SPLeft = Wall.Spacing : SPRight = Wall.Spacing : COLeft = Wall.Spacing : CORight = Wall.Spacing : COPLeft = Wall.Spacing : COPRight = Wall.Spacing
                If Wall.RES.EL(k) = SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Spass : SPLeft = Wall.Spacing : SPRight = Wall.Sact : COLeft = Wall.Spacing : CORight = Wall.Swater : COPLeft = Wall.Spacing : COPRight = Wall.Sact
                If Wall.RES.EL(k) < SoilTopEL Then StLeft = Wall.Spass : StRight = Wall.Spass : SPLeft = Wall.Sact : SPRight = Wall.Sact : COLeft = Wall.Swater : CORight = Wall.Swater : COPLeft = Wall.Sact : COPRight = Wall.Sact
                UsedPressureLeftAllayer(k) = StLeft * Wall.ActiveSpringsA(k).R(lid) + COPLeft * System.Math.Max(Wall.SurchargeK(k, lid), BinaryResources.GetDouble(8))
                UsedPressureRightAllayer(k) = StRight * Wall.ActiveSpringsB(k).R(lid) + COPRight * System.Math.Max(Wall.SurchargeL(k, lid), BinaryResources.GetDouble(8))
                ' As in Place_SidePres_Total, the override follows the EL tests that reset CO;
                ' without it the water term would apply on every side.
                If Wall.ActiveSpringsA(k).IsActive(lid) = True Then If Wall.ActiveSpringsA(k).SoilType(lid) = BinaryResources.GetInt(0) Then COLeft = BinaryResources.GetDouble(8)
                If Wall.ActiveSpringsB(k).IsActive(lid) = True Then If Wall.ActiveSpringsB(k).SoilType(lid) = BinaryResources.GetInt(0) Then CORight = BinaryResources.GetDouble(8)
                If effective_total = False Then
                    UsedPressureLeftAllayer(k) += COLeft * (FactorLeft * Wall.WaterPressureO(k, lid))
                    UsedPressureRightAllayer(k) += CORight * (FactorLeft * Wall.WaterPressureO(k, lid))
                Else
                    Dim facto As Double = Wall.WaterPressureO(k, lid) - Wall.WaterPressureP(k, lid)
                    If LeftRight <= BinaryResources.GetInt(1) Then
                        If facto > BinaryResources.GetDouble(8) Then
                            facto = facto * coeff
                        ElseIf facto < BinaryResources.GetDouble(8) Then
                            facto = BinaryResources.GetDouble(8)
                        End If
                    Else
                        If facto < BinaryResources.GetDouble(8) Then
                            facto = BinaryResources.GetDouble(8)
                        ElseIf facto > BinaryResources.GetDouble(8) Then
                            facto = facto * unrcoeff
                        End If
                    End If
                    UsedPressureLeftAllayer(k) += COLeft * facto
                    UsedPressureRightAllayer(k) += CORight * facto
                End If

            Else
                If Wall.RES.EL(k) > SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Spacing : SPLeft = Wall.Spacing : SPRight = Wall.Spacing : COLeft = Wall.Spacing : CORight = Wall.Spacing : COPLeft = Wall.Spacing : COPRight = Wall.Spacing
                If Wall.RES.EL(k) = SoilTopEL Then StLeft = Wall.Spacing : StRight = Wall.Sact : SPLeft = Wall.Spacing : SPRight = Wall.Spass : COLeft = Wall.Spacing : CORight = Wall.Swater : COPLeft = Wall.Spacing : COPRight = Wall.Sact
                If Wall.RES.EL(k) < SoilTopEL Then StLeft = Wall.Sact : StRight = Wall.Sact : SPLeft = Wall.Spass : SPRight = Wall.Spass : COLeft = Wall.Swater : CORight = Wall.Swater : COPLeft = Wall.Sact : COPRight = Wall.Sact
                ' The absolute value is taken of the whole R times SP product, as in
                ' Place_SidePresRES_Effective, not of R alone as in Place_SidePres_Total.
                UsedPressureLeftAllayer(k) = COPLeft * System.Math.Abs(System.Math.Min(Wall.SurchargeK(k, lid), BinaryResources.GetDouble(8))) + System.Math.Abs(Wall.PassiveSpringsA(k).R(lid) * SPLeft)
                UsedPressureRightAllayer(k) = COPRight * System.Math.Abs(System.Math.Min(Wall.SurchargeL(k, lid), BinaryResources.GetDouble(8))) + System.Math.Abs(Wall.PassiveSpringsB(k).R(lid) * SPRight)
                If Wall.PassiveSpringsA(k).IsActive(lid) = True Then If Wall.PassiveSpringsA(k).SoilType(lid) = BinaryResources.GetInt(0) Then COLeft = BinaryResources.GetDouble(8)
                If Wall.PassiveSpringsB(k).IsActive(lid) = True Then If Wall.PassiveSpringsB(k).SoilType(lid) = BinaryResources.GetInt(0) Then CORight = BinaryResources.GetDouble(8)
                If effective_total = False Then
                    ' FactorRight for both sides, paired with WaterPressureP in this branch; a
                    ' cancelled CO removes the term entirely.
                    UsedPressureLeftAllayer(k) += COLeft * (FactorRight * Wall.WaterPressureP(k, lid))
                    UsedPressureRightAllayer(k) += CORight * (FactorRight * Wall.WaterPressureP(k, lid))
                Else
                    ' Net P minus O, floored at GetDouble(8) and scaled by coeff when LeftRight is
                    ' above GetInt(1), otherwise by unrcoeff.
                    Dim facto As Double = Wall.WaterPressureP(k, lid) - Wall.WaterPressureO(k, lid)
                    If LeftRight > BinaryResources.GetInt(1) Then
                        If facto > BinaryResources.GetDouble(8) Then
                            facto = facto * coeff
                        ElseIf facto < BinaryResources.GetDouble(8) Then
                            facto = BinaryResources.GetDouble(8)
                        End If
                    Else
                        If facto < BinaryResources.GetDouble(8) Then
                            facto = BinaryResources.GetDouble(8)
                        ElseIf facto > BinaryResources.GetDouble(8) Then
                            facto = facto * unrcoeff
                        End If
                    End If

                    UsedPressureLeftAllayer(k) += COLeft * facto
                    UsedPressureRightAllayer(k) += CORight * facto
                End If

            End If

        Next
    End Sub

End Module
