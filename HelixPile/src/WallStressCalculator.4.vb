' Assigns an inclination angle to each solver node: front-face angles go into WaterLoadAw and base
' angles into BottomReaction. The outline in NodeX/NodeY is split at the node matching the top
' elevation and the node matching the bottom elevation. Each non-horizontal segment's slope is
' then stamped onto the solver nodes whose elevation falls within that segment. For one wall type,
' and for inclined walls, later passes refine those front angles. Set_InclinedWallB instead fills
' both arrays uniformly from BetaWall alone.
Partial Module WallStressCalculator

    ''' <summary>
    ''' User-point walls take the USER path and the others take the BASE path; the two callees
    ''' receive the solver and the retaining wall in opposite argument order.
    ''' </summary>
    Sub Set_RT_Wall_Angles(ByRef a As WallData, ByRef b As WallAnalysis.WallSolver, ByRef c As WallAnalysis.RetainingWall)

        If a.useUserPTS Then

            Set_RT_Wall_Angles_USER(a, c, b)

        Else

            Set_RT_Wall_Angles_BASE(a, b, c)

        End If

    End Sub
    Sub Set_RT_Wall_Angles_BASE(ByRef a As WallData, ByRef b As WallAnalysis.WallSolver, ByRef c As WallAnalysis.RetainingWall)

        ' RES_TOP_PT is the first node whose Y, after rounding, matches the solver's top
        ' elevation; it divides the outline into front segments before it and base segments after
        ' it.
        Dim RES_TOP_PT As Integer
        Dim Found_Top As Boolean
        For i = BinaryResources.GetInt(1) To a.NodeX.GetUpperBound(BinaryResources.GetInt(1))
            If Math.Round(a.NodeY(i), BinaryResources.GetInt(15)) = Math.Round(b.RES.Top, BinaryResources.GetInt(15)) Then
                RES_TOP_PT = i : Found_Top = True : Exit For
            End If
        Next
        ' If no node matched, inclined walls get a fallback search. Depending on how BetaWall
        ' compares with a stored threshold, it takes the first node at or above the top, or the
        ' first node at or above a line rising from the top point at BetaWall.
        If Not Found_Top AndAlso (c.WallIsInclined And (c.BetaWall = BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1))) AndAlso RES_TOP_PT = 0 Then

            If c.BetaWall > BinaryResources.GetDouble(8) Then

                For i = BinaryResources.GetInt(1) To a.NodeX.GetUpperBound(BinaryResources.GetInt(1))

                    If a.NodeY(i) >= Math.Round(b.RES.Top, BinaryResources.GetInt(15)) Then RES_TOP_PT = i : Exit For

                Next

            Else

                Dim eltemp As Double

                For i = BinaryResources.GetInt(1) To a.NodeX.GetUpperBound(BinaryResources.GetInt(1))

                    eltemp = b.RES.Top + (a.NodeX(i) - b.RES.x) * Math.Tan(GeometryHelpers.ToRadians(c.BetaWall))

                    If a.NodeY(i) >= Math.Round(eltemp, BinaryResources.GetInt(15)) Then RES_TOP_PT = i : Exit For

                Next

            End If

        End If

        ' RANGE_L1 is the first node, searching from the top node on, whose rounded Y equals Top
        ' minus L; if none matches, it stays at the last node.
        Dim RANGE_L0 As Integer = RES_TOP_PT, RANGE_L1 As Integer = a.NodeX.GetUpperBound(BinaryResources.GetInt(1))
        For i = RANGE_L0 To a.NodeX.GetUpperBound(BinaryResources.GetInt(1))
            If Math.Round(a.NodeY(i), BinaryResources.GetInt(2)) = Math.Round(b.RES.Top - b.RES.L, BinaryResources.GetInt(2)) Then
                RANGE_L1 = i : Exit For
            End If
        Next
        Dim yi = a.NodeY(RES_TOP_PT), ii As Integer = RES_TOP_PT, yim1 = a.NodeY(ii - BinaryResources.GetInt(0))
        Dim t As Double

        ' For each non-horizontal front segment, the angle t is the Atan of rise over run, and it
        ' is written to the solver nodes whose elevation tests against the segment's end
        ' elevations yi and yim1.
        For ii = BinaryResources.GetInt(1) To RES_TOP_PT - BinaryResources.GetInt(0)
            yi = a.NodeY(ii) : yim1 = a.NodeY(ii + BinaryResources.GetInt(0))
            If yi = yim1 Then Continue For
            ' A vertical segment has no run, so t keeps the stored Asin value instead of dividing
            ' by zero inside Atan.
            t = Math.Asin(BinaryResources.GetDouble(9))
            If a.NodeX(ii + BinaryResources.GetInt(0)) <> a.NodeX(ii) Then t = Math.Atan((yim1 - yi) / (a.NodeX(ii + BinaryResources.GetInt(0)) - a.NodeX(ii)))

            For j = BinaryResources.GetInt(1) To b.NodeCount()

                If (Not (b.RES.EL(j) <= yim1)) = CBool(BinaryResources.GetInt(1)) And (Not (b.RES.EL(j) >= yi)) = CBool(BinaryResources.GetInt(1)) Then b.WaterLoadAw(j) = t

            Next

        Next


        yi = a.NodeY(RANGE_L0) : ii = RANGE_L0 : yim1 = a.NodeY(ii + BinaryResources.GetInt(0))
        ' Base segments between the top and bottom nodes use the negated slope and are written to
        ' BottomReaction.
        For ii = RANGE_L0 To RANGE_L1 - BinaryResources.GetInt(0)

            yi = a.NodeY(ii) : yim1 = a.NodeY(ii + BinaryResources.GetInt(0))
            If yi = yim1 Then Continue For
            t = Math.Asin(BinaryResources.GetDouble(9))
            If a.NodeX(ii + BinaryResources.GetInt(0)) <> a.NodeX(ii) Then t = Math.Atan(-(yim1 - yi) / (a.NodeX(ii + BinaryResources.GetInt(0)) - a.NodeX(ii)))

            For j = BinaryResources.GetInt(1) To b.NodeCount()

                If (Not (b.RES.EL(j) <= yi)) = CBool(BinaryResources.GetInt(1)) And (Not (b.RES.EL(j) >= yim1)) = CBool(BinaryResources.GetInt(1)) Then b.BottomReaction(j) = t

            Next

        Next

        If a.UseKey = True Then

            ' With a key, both arrays are reset to a stored constant from the node that Find_iAtEL
            ' returns for the base elevation (top minus WallHeight) through the last node.
            Dim beginKeepWall As Integer = WallDesign.Find_iAtEL(b, b.RES.Top - a.WallHeight)

            For i = beginKeepWall To b.NodeCount()
                b.WaterLoadAw(i) = BinaryResources.GetDouble(12) : b.BottomReaction(i) = BinaryResources.GetDouble(12)
            Next

        End If

        ' The thrust-line and inclined-wall refinements below run only for one wall type.
        If a.Type <> BinaryResources.GetInt(25) Then Exit Sub

        For i = BinaryResources.GetInt(1) To b.WaterLoadAw.GetUpperBound(BinaryResources.GetInt(1))

            If b.WaterLoadAw(i) < BinaryResources.GetDouble(8) Then

                Dim RES_THRUST_PT As Integer = -1

                Dim rng As Integer = a.NodeY.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)

                ' For a node whose angle falls below a stored threshold, RES_THRUST_PT becomes the
                ' first outline node at or above that node's elevation; if none qualifies, the For
                ' leaves it one step past rng.
                For RES_THRUST_PT = BinaryResources.GetInt(1) To rng

                    If a.NodeY(RES_THRUST_PT) >= b.RES.EL(i) Then Exit For

                Next

                If RES_THRUST_PT > BinaryResources.GetInt(0) Then

                    Dim A_Up, A_Dwn, sl As Double

                    A_Up = GeometryHelpers.FindAnglefromX(a.NodeX(RES_THRUST_PT), a.NodeY(RES_THRUST_PT + BinaryResources.GetInt(0)), a.NodeX(RES_THRUST_PT - BinaryResources.GetInt(0)), a.NodeY(RES_THRUST_PT - BinaryResources.GetInt(0)))

                    ' Walking back from that node, the loop takes the first earlier segment whose
                    ' angle passes the threshold and whose sine exceeds the magnitude of the upper
                    ' segment's sine. The node then gets the angle of the straight line from that
                    ' earlier node to RES_THRUST_PT.
                    For j = RES_THRUST_PT - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1

                        A_Dwn = GeometryHelpers.FindAnglefromX(a.NodeX(j + BinaryResources.GetInt(0)), a.NodeY(j + BinaryResources.GetInt(0)), a.NodeX(j), a.NodeY(j))

                        If A_Dwn >= BinaryResources.GetDouble(8) AndAlso Math.Round(Math.Sin(A_Dwn), BinaryResources.GetInt(15)) > Math.Round(Math.Abs(Math.Sin(A_Up)), BinaryResources.GetInt(15)) Then

                            sl = GeometryHelpers.FindAnglefromX(a.NodeX(RES_THRUST_PT), a.NodeY(RES_THRUST_PT), a.NodeX(j), a.NodeY(j))
                            b.WaterLoadAw(i) = sl
                            Exit For

                        End If

                    Next

                ElseIf RES_THRUST_PT = BinaryResources.GetInt(0) Then

                    Dim A_Up As Double

                    ' In this case the angle of the segment around RES_THRUST_PT is used directly,
                    ' with no search back.
                    A_Up = GeometryHelpers.FindAnglefromX(a.NodeX(RES_THRUST_PT), a.NodeY(RES_THRUST_PT + BinaryResources.GetInt(0)), a.NodeX(RES_THRUST_PT - BinaryResources.GetInt(0)), a.NodeY(RES_THRUST_PT - BinaryResources.GetInt(0)))

                    b.WaterLoadAw(i) = A_Up

                End If

            End If

        Next


        If c.WallIsInclined And (c.BetaWall = BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1)) Then

            ' Upper_Corner_2 is the outline's top-left wall point; the line searches below never
            ' pass it.
            Dim Upper_Corner_2 As Integer = a.ReturnTopLeftWallPT(c)

            Dim txA As Double = Math.Round(Math.Abs(Math.Tan(GeometryHelpers.ToRadians(c.BetaWall))), BinaryResources.GetInt(15))
            Dim relief_angle As Double = GeometryHelpers.ToRadians(c.BetaWall)

            ' Scanning from the last node backwards, only nodes whose current angle has the same
            ' tangent magnitude as BetaWall, i.e. nodes lying along the wall's batter, are
            ' reconsidered.
            For i = b.WaterLoadAw.GetUpperBound(BinaryResources.GetInt(1)) To BinaryResources.GetInt(1) Step -1

                If Math.Round(Math.Abs(Math.Tan(b.WaterLoadAw(i))), BinaryResources.GetInt(15)) = txA Then

                    Dim Corner_2 As Integer = a.FindRTPointFromLeft(b.RES.EL(i))

                    If Corner_2 < Upper_Corner_2 - BinaryResources.GetInt(0) And Corner_2 > BinaryResources.GetInt(1) Then

                        Dim Angle_Found As Boolean
                        Dim Angle_Feasible As Double = relief_angle

                        ' If the segment ending at Corner_2 is not at the relief angle, Corner_2
                        ' is advanced one node, so that the pivot node before it lies on such a
                        ' segment.
                        If Not Math.Round(GeometryHelpers.FindAnglefromX(a.NodeX(Corner_2), a.NodeY(Corner_2), a.NodeX(Corner_2 - BinaryResources.GetInt(0)), a.NodeY(Corner_2 - BinaryResources.GetInt(0))), BinaryResources.GetInt(15)) = Math.Round(relief_angle, BinaryResources.GetInt(15)) Then Corner_2 += BinaryResources.GetInt(0)

                        Dim Angle_Max As Double = relief_angle

                        Dim Not_Feasible As Boolean

                        ' Each later node up to Upper_Corner_2 is tried as the far end of a line
                        ' from the pivot. A line steeper than the best so far is kept only if
                        ' LineSegmentsIntersectLine1InMiddle reports no crossing with the outline
                        ' segments between the two points.
                        For j = Corner_2 + BinaryResources.GetInt(0) To Upper_Corner_2

                            Angle_Feasible = GeometryHelpers.FindAnglefromX(a.NodeX(j), a.NodeY(j), a.NodeX(Corner_2 - BinaryResources.GetInt(0)), a.NodeY(Corner_2 - BinaryResources.GetInt(0)))

                            If Not Angle_Feasible > Angle_Max Then Continue For
                            Not_Feasible = CBool(BinaryResources.GetInt(1))

                            For s = Corner_2 + BinaryResources.GetInt(0) To j - BinaryResources.GetInt(0)

                                If GeometryHelpers.LineSegmentsIntersectLine1InMiddle(a.NodeX(j), a.NodeY(j), a.NodeX(Corner_2 - BinaryResources.GetInt(0)), a.NodeY(Corner_2 - BinaryResources.GetInt(0)), a.NodeX(s - BinaryResources.GetInt(0)), a.NodeY(s - BinaryResources.GetInt(0)), a.NodeX(s), a.NodeY(s), BinaryResources.GetInt(16)) Then Not_Feasible = CBool(BinaryResources.GetInt(0)) : Exit For

                            Next

                            If Not_Feasible Then Continue For
                            Angle_Max = Angle_Feasible : Angle_Found = CBool(BinaryResources.GetInt(0))

                        Next

                        ' When a clear line was found, the node takes the steepest such angle
                        ' instead of the batter angle.
                        If Angle_Found Then b.WaterLoadAw(i) = Angle_Max


                    End If


                End If

            Next

            ' Both smoothing passes copy the neighbour's value and then bump the For counter,
            ' which VB permits, so the node after a changed one is skipped.
            For i = BinaryResources.GetInt(3) To b.WaterLoadAw.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(3)
                If b.WaterLoadAw(i - BinaryResources.GetInt(0)) = b.WaterLoadAw(i + BinaryResources.GetInt(0)) And (b.WaterLoadAw(i) = b.WaterLoadAw(i - BinaryResources.GetInt(0))) = CBool(BinaryResources.GetInt(1)) Then
                    b.WaterLoadAw(i) = b.WaterLoadAw(i - BinaryResources.GetInt(0)) : i += BinaryResources.GetInt(0)
                End If
            Next

            For i = b.WaterLoadAw.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(3) To BinaryResources.GetInt(16) Step -1
                If Not b.WaterLoadAw(i - BinaryResources.GetInt(0)) = b.WaterLoadAw(i + BinaryResources.GetInt(0)) _
                AndAlso ((b.WaterLoadAw(i) = b.WaterLoadAw(i - BinaryResources.GetInt(0))) = CBool(BinaryResources.GetInt(1)) _
                And (b.WaterLoadAw(i) = b.WaterLoadAw(i + BinaryResources.GetInt(0))) = CBool(BinaryResources.GetInt(1))) Then
                    b.WaterLoadAw(i) = b.WaterLoadAw(i - BinaryResources.GetInt(0)) : i += BinaryResources.GetInt(0)
                End If
            Next


        End If

    End Sub
    ''' <summary>
    ''' Stamps angles the same way as the BASE path, but the top node is the first one with rounded
    ''' Y at or above b.Top, and the bottom node matches b.Top minus b.L. No key reset, thrust or
    ''' inclined refinement follows.
    ''' </summary>
    Sub Set_RT_Wall_Angles_USER(ByRef a As WallData, ByRef b As WallAnalysis.RetainingWall, ByRef c As WallAnalysis.WallSolver)

        Dim RES_TOP_PT As Integer

        For i = BinaryResources.GetInt(1) To a.NodeX.GetUpperBound(BinaryResources.GetInt(1))

            If Math.Round(a.NodeY(i), BinaryResources.GetInt(2)) >= Math.Round(b.Top, BinaryResources.GetInt(2)) Then

                RES_TOP_PT = i : Exit For

            End If

        Next


        Dim RANGE_L0 As Integer = RES_TOP_PT, RANGE_L1 As Integer = a.NodeX.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)

        For i = RANGE_L0 To a.NodeX.GetUpperBound(BinaryResources.GetInt(1))

            If Math.Round(a.NodeY(i), BinaryResources.GetInt(16)) = Math.Round(b.Top - b.L, BinaryResources.GetInt(16)) Then

                RANGE_L1 = i : Exit For

            End If

        Next


        Dim yi = a.NodeY(RES_TOP_PT), ii As Integer = RES_TOP_PT, yim1 = a.NodeY(ii - BinaryResources.GetInt(0))
        Dim t As Double


        For ii = BinaryResources.GetInt(1) To RES_TOP_PT - BinaryResources.GetInt(0)


            yi = a.NodeY(ii) : yim1 = a.NodeY(ii + BinaryResources.GetInt(0))


            If yi = yim1 Then Continue For
            t = Math.Asin(BinaryResources.GetDouble(9))


            If a.NodeX(ii + BinaryResources.GetInt(0)) <> a.NodeX(ii) Then

                t = Math.Atan((yim1 - yi) / (a.NodeX(ii + BinaryResources.GetInt(0)) - a.NodeX(ii)))

            End If



            ' Front segments test every entry of RES.EL, whereas the base loop below stops at
            ' b.Nd.
            For j As Integer = BinaryResources.GetInt(1) To c.RES.EL.GetUpperBound(BinaryResources.GetInt(1))

                If (Not (c.RES.EL(j) <= yim1)) = CBool(BinaryResources.GetInt(1)) And (Not (c.RES.EL(j) >= yi)) = CBool(BinaryResources.GetInt(1)) Then c.WaterLoadAw(j) = t
            Next

        Next

        yi = a.NodeY(RANGE_L0) : ii = RANGE_L0 : yim1 = a.NodeY(ii + BinaryResources.GetInt(0))

        For ii = RANGE_L0 To RANGE_L1 - BinaryResources.GetInt(0)

            yi = a.NodeY(ii) : yim1 = a.NodeY(ii + BinaryResources.GetInt(0))

            If yi = yim1 Then Continue For

            t = Math.Asin(BinaryResources.GetDouble(9))

            If a.NodeX(ii + BinaryResources.GetInt(0)) <> a.NodeX(ii) Then
                t = Math.Atan(-(yim1 - yi) / (a.NodeX(ii + BinaryResources.GetInt(0)) - a.NodeX(ii)))
            End If

            For j As Integer = BinaryResources.GetInt(1) To b.Nd

                If (Not (c.RES.EL(j) <= yi)) = CBool(BinaryResources.GetInt(1)) And (Not (c.RES.EL(j) >= yim1)) = CBool(BinaryResources.GetInt(1)) Then c.BottomReaction(j) = t
            Next

        Next

    End Sub
    ''' <summary>
    ''' Skips the outline entirely: every node gets the same pair of values. For an inclined wall,
    ''' BetaWall scaled by a stored ratio is added to the front angle and subtracted from the base
    ''' angle, so the two shift in opposite directions.
    ''' </summary>
    Sub Set_InclinedWallB(ByRef a As WallAnalysis.WallSolver, ByRef b As WallAnalysis.RetainingWall)

        Dim inclinacion1 As Double = BinaryResources.GetDouble(12)
        Dim inclinacion2 As Double = BinaryResources.GetDouble(12)

        If b.WallIsInclined Then inclinacion1 += b.BetaWall * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) : inclinacion2 += -b.BetaWall * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

        For n As Integer = BinaryResources.GetInt(1) To a.WaterLoadAw.GetUpperBound(BinaryResources.GetInt(1)) : a.WaterLoadAw(n) = inclinacion1 : a.BottomReaction(n) = inclinacion2 : Next

    End Sub

End Module
