' Computes stress values at a point from surcharge strip loads and line loads. SZ_StripLoad reads
' the end points of a surcharge for stage i and splits it into H pieces, stepping along x, or
' along z when both ends share one x. For each piece it interpolates stage values and passes the
' piece to DZ_StripLoad, summing the results. DZ_StripLoad reduces one piece to two components and
' a point of action, then calls SZ_LineLoad with the offsets to the stress point. SH_LineLoad is
' separate: it picks one of several closed-form expressions from KK, BH and JS, then adds a term
' driven by Qx.
Partial Module SoilSpringSetup
    Partial Public Class MseCalculator

        ''' <summary>
        ''' Returns Total, which starts at a resource constant and gains one DZ_StripLoad term per
        ''' piece. There are three routes: surface loads, where each piece follows the ground line;
        ''' sloped loads, where each piece follows the straight load line; and vertical loads,
        ''' stepped in z. A wall load, an early match of P on the load, or any exception leaves the
        ''' function at once.
        ''' </summary>
        Public Shared Function SZ_StripLoad(ByRef TPD As SurchargeCalculations.Surcharge, ByVal i As Integer, ByVal P As GraphDrawing2.DataPoint, ByVal G0 As Double, ByVal NoCrossSurf As Boolean, ByRef Wall As StageListHelpers.StageSettings, ByRef BdryRef As WallAnalysis.WallSolver, ByRef SDMCData As CountryLookup.ProjectModel) As Double
            Dim FirstPnt As New GraphDrawing2.DataPoint, S As New GraphDrawing2.DataPoint, E As New GraphDrawing2.DataPoint, SNext As New GraphDrawing2.DataPoint
            Dim Xvalue As Double, Zvalue As Double, XEnd As Double, ZEnd As Double, Ymin As Double, Slope As Double, SlopeX As Double, SlopeZ As Double, dx As Double, dz As Double, Inc As Double
            ' H is the number of pieces each load is split into. For example, with dx = 6 and H =
            ' 3, Inc = 2 and the pieces end at the first x plus 2, 4 and 6.
            Dim H As Integer = BinaryResources.GetInt(54)
            Dim Total As Double = BinaryResources.GetDouble(8)
            Dim Descending As Boolean
            ' dx and dz run from the end at index GetInt(1) to the end at GetInt(0), so every
            ' later step starts from the GetInt(1) end.
            dx = TPD.GetX(BinaryResources.GetInt(0)) - TPD.GetX(BinaryResources.GetInt(1))
            dz = TPD.GetZ(BinaryResources.GetInt(0), i) - TPD.GetZ(BinaryResources.GetInt(1), i)
            Try
                ' A load on a wall adds no pieces, and Total is returned with its starting value.
                If TPD.IsOnWall Then GoTo Line46
                If TPD.IsSurface Then
                    Inc = dx / H
                    FirstPnt.X = TPD.GetX(BinaryResources.GetInt(1))
                    FirstPnt.Y = TPD.GetZ(BinaryResources.GetInt(1), i)
                    S.X = TPD.GetStageX(BinaryResources.GetInt(1), i)
                    S.Y = TPD.GetStageZ(BinaryResources.GetInt(1), i)
                    ' When dx equals the same constant Total starts from, no pieces are summed and
                    ' the result is that constant.
                    If dx = BinaryResources.GetDouble(8) Then
                        Total = BinaryResources.GetDouble(8)
                    Else
                        Try
                            ' SlopeX and SlopeZ are the change in stage X and stage Z per unit x
                            ' between the two ends. They are used to interpolate the stage values
                            ' at each step.
                            SlopeX = (TPD.GetStageX(BinaryResources.GetInt(0), i) - TPD.GetStageX(BinaryResources.GetInt(1), i)) / dx
                        Catch ex As Exception
                            SlopeX = BinaryResources.GetDouble(8)
                        End Try
                        Try
                            SlopeZ = (TPD.GetStageZ(BinaryResources.GetInt(0), i) - TPD.GetStageZ(BinaryResources.GetInt(1), i)) / dx
                        Catch ex As Exception
                            SlopeZ = BinaryResources.GetDouble(8)
                        End Try
                        ' P is matched exactly, with floating-point equality, against the ground
                        ' height at P.X, and its x is tested against both ends. On a match the
                        ' interpolated stage Z is returned and no pieces are summed.
                        If (P.Y = SurfaceCalculations.Y_SurfaceNoWalls(i, P.X, Wall)) And (If(P.X >= FirstPnt.X, 0, 1) = BinaryResources.GetInt(1)) And (If(P.X <= TPD.GetX(BinaryResources.GetInt(0)), 0, 1) = BinaryResources.GetInt(1)) Then
                            ' For example, with FirstPnt.X = 2, P.X = 4, SlopeZ = 0.5 and a start
                            ' stage Z of 10, Total = 0.5 × 2 + 10 = 11.
                            Total = SlopeZ * (P.X - FirstPnt.X) + TPD.GetStageZ(BinaryResources.GetInt(1), i)
                            GoTo Line46
                        End If
                        Xvalue = TPD.GetX(BinaryResources.GetInt(1)) + Inc
                        XEnd = TPD.GetX(BinaryResources.GetInt(0))
                        ' Descending holds the sign test on Inc. It selects the <= or >=
                        ' comparison against XEnd, so one loop handles loads stored in either x
                        ' order.
                        Descending = (If(Inc >= BinaryResources.GetDouble(8), 0, 1) = BinaryResources.GetInt(1))
                        Do While If(Descending, If(Xvalue <= XEnd, 0, 1) = BinaryResources.GetInt(1), If(Xvalue >= XEnd, 0, 1) = BinaryResources.GetInt(1))
                            FirstPnt.X = Xvalue - Inc
                            ' Both ends of the piece are taken from the ground surface, not from
                            ' the straight load line, so a surface load follows the terrain
                            ' between its end points.
                            FirstPnt.Y = SurfaceCalculations.Y_SurfaceNoWalls(i, Xvalue - Inc, Wall)
                            E.X = Xvalue
                            E.Y = SurfaceCalculations.Y_SurfaceNoWalls(i, Xvalue, Wall)
                            SNext.X = TPD.GetStageX(BinaryResources.GetInt(1), i) + SlopeX * (Xvalue - TPD.GetX(BinaryResources.GetInt(1)))
                            SNext.Y = TPD.GetStageZ(BinaryResources.GetInt(1), i) + SlopeZ * (Xvalue - TPD.GetX(BinaryResources.GetInt(1)))
                            Total = Total + DZ_StripLoad(S, SNext, FirstPnt, E, P, G0, NoCrossSurf)
                            ' The next piece starts at this piece's stage end. FirstPnt needs no
                            ' update here because the next pass recomputes it.
                            S = SNext
                            Xvalue = Xvalue + Inc
                        Loop
                    End If
                Else
                    ' This branch handles a buried or sloped load whose ends differ in x; equal x
                    ' values fall through to the z-stepping branch.
                    If TPD.GetX(BinaryResources.GetInt(1)) <> TPD.GetX(BinaryResources.GetInt(0)) Then
                        Inc = dx / H
                        FirstPnt.X = TPD.GetX(BinaryResources.GetInt(1))
                        FirstPnt.Y = TPD.GetZ(BinaryResources.GetInt(1), i)
                        S.X = TPD.GetStageX(BinaryResources.GetInt(1), i)
                        S.Y = TPD.GetStageZ(BinaryResources.GetInt(1), i)
                        Try
                            ' Slope is the geometric z change per unit x of the load line itself,
                            ' used to place E on a straight line rather than on the ground.
                            Slope = (TPD.GetZ(BinaryResources.GetInt(0), i) - TPD.GetZ(BinaryResources.GetInt(1), i)) / dx
                        Catch ex As Exception
                            Slope = BinaryResources.GetDouble(8)
                        End Try
                        Try
                            SlopeX = (TPD.GetStageX(BinaryResources.GetInt(0), i) - TPD.GetStageX(BinaryResources.GetInt(1), i)) / dx
                        Catch ex As Exception
                            SlopeX = BinaryResources.GetDouble(8)
                        End Try
                        Try
                            SlopeZ = (TPD.GetStageZ(BinaryResources.GetInt(0), i) - TPD.GetStageZ(BinaryResources.GetInt(1), i)) / dx
                        Catch ex As Exception
                            SlopeZ = BinaryResources.GetDouble(8)
                        End Try

                        ' This tests whether P lies exactly on the straight load line between the
                        ' ends. If so, the interpolated stage Z at P.X is returned without summing
                        ' pieces.
                        If (If(P.X >= FirstPnt.X, 0, 1) = BinaryResources.GetInt(1)) And (If(P.X <= TPD.GetX(BinaryResources.GetInt(0)), 0, 1) = BinaryResources.GetInt(1)) AndAlso (P.Y = FirstPnt.Y + dz / dx * (P.X - FirstPnt.X)) Then
                            Total = SlopeZ * (P.X - FirstPnt.X) + TPD.GetStageZ(BinaryResources.GetInt(1), i)
                            GoTo Line46
                        End If

                        Xvalue = TPD.GetX(BinaryResources.GetInt(1)) + Inc
                        XEnd = TPD.GetX(BinaryResources.GetInt(0))
                        Descending = (If(Inc >= BinaryResources.GetDouble(8), 0, 1) = BinaryResources.GetInt(1))

                        Do While If(Descending, If(Xvalue <= XEnd, 0, 1) = BinaryResources.GetInt(1), If(Xvalue >= XEnd, 0, 1) = BinaryResources.GetInt(1))
                            E.X = Xvalue
                            Ymin = SurfaceCalculations.Y_SurfaceNoWalls(i, Xvalue, Wall)
                            ' E follows the straight load line, while Ymin holds the ground height
                            ' at the same x. Comparing the two decides how this piece is weighted.
                            E.Y = TPD.GetZ(BinaryResources.GetInt(1), i) + Slope * (Xvalue - TPD.GetX(BinaryResources.GetInt(1)))

                            ' Where the load line is above ground, both stage values of SNext are
                            ' set to the resource constant instead of being interpolated.
                            If E.Y > Ymin Then
                                SNext.X = BinaryResources.GetDouble(8)
                                SNext.Y = BinaryResources.GetDouble(8)
                            Else
                                ' A point exactly on the ground and a point below it both
                                ' interpolate SNext the same way, but they set NoCrossSurf to
                                ' different resource flags. NoCrossSurf is ByVal, so the change
                                ' only reaches the later DZ_StripLoad calls made here.
                                If E.Y = Ymin Then
                                    SNext.X = TPD.GetStageX(BinaryResources.GetInt(1), i) + SlopeX * (Xvalue - TPD.GetX(BinaryResources.GetInt(1)))
                                    SNext.Y = TPD.GetStageZ(BinaryResources.GetInt(1), i) + SlopeZ * (Xvalue - TPD.GetX(BinaryResources.GetInt(1)))
                                    NoCrossSurf = CBool(BinaryResources.GetInt(0))
                                Else
                                    SNext.X = TPD.GetStageX(BinaryResources.GetInt(1), i) + SlopeX * (Xvalue - TPD.GetX(BinaryResources.GetInt(1)))
                                    SNext.Y = TPD.GetStageZ(BinaryResources.GetInt(1), i) + SlopeZ * (Xvalue - TPD.GetX(BinaryResources.GetInt(1)))
                                    NoCrossSurf = CBool(BinaryResources.GetInt(1))
                                End If
                            End If
                            Total = Total + DZ_StripLoad(S, SNext, FirstPnt, E, P, G0, NoCrossSurf)

                            ' Each piece starts where the previous one ended, both in geometry
                            ' (FirstPnt) and in stage values (S).
                            FirstPnt = E
                            S = SNext
                            Xvalue = Xvalue + Inc
                        Loop
                    Else
                        ' With both ends at the same x, the line is walked in z. Inc is dz split
                        ' into H steps, and SlopeX and SlopeZ become rates per unit z.
                        Inc = dz / H
                        FirstPnt.X = TPD.GetX(BinaryResources.GetInt(1))
                        FirstPnt.Y = TPD.GetZ(BinaryResources.GetInt(1), i)
                        S.X = TPD.GetStageX(BinaryResources.GetInt(1), i)
                        S.Y = TPD.GetStageZ(BinaryResources.GetInt(1), i)
                        Try
                            SlopeX = (TPD.GetStageX(BinaryResources.GetInt(0), i) - TPD.GetStageX(BinaryResources.GetInt(1), i)) / dz
                        Catch ex As Exception
                            SlopeX = BinaryResources.GetDouble(8)
                        End Try
                        Try
                            SlopeZ = (TPD.GetStageZ(BinaryResources.GetInt(0), i) - TPD.GetStageZ(BinaryResources.GetInt(1), i)) / dz
                        Catch ex As Exception
                            SlopeZ = BinaryResources.GetDouble(8)
                        End Try

                        Zvalue = TPD.GetZ(BinaryResources.GetInt(1), i) + Inc
                        ZEnd = TPD.GetZ(BinaryResources.GetInt(0), i)
                        Descending = (If(Inc >= BinaryResources.GetDouble(8), 0, 1) = BinaryResources.GetInt(1))

                        Do While If(Descending, If(Zvalue <= ZEnd, 0, 1) = BinaryResources.GetInt(1), If(Zvalue >= ZEnd, 0, 1) = BinaryResources.GetInt(1))
                            E.X = FirstPnt.X
                            E.Y = Zvalue
                            ' The ground height is sampled at the fixed x of the line. A piece is
                            ' summed only when that height is not below E.Y; otherwise SNext keeps
                            ' its last computed value.
                            Ymin = SurfaceCalculations.Y_SurfaceNoWalls(i, FirstPnt.X, Wall)

                            If Not (Ymin < E.Y) Then
                                SNext.X = TPD.GetStageX(BinaryResources.GetInt(1), i) + SlopeX * (Zvalue - TPD.GetZ(BinaryResources.GetInt(1), i))
                                SNext.Y = TPD.GetStageZ(BinaryResources.GetInt(1), i) + SlopeZ * (Zvalue - TPD.GetZ(BinaryResources.GetInt(1), i))

                                Total = Total + DZ_StripLoad(S, SNext, FirstPnt, E, P, G0, NoCrossSurf)
                            End If
                            FirstPnt = E
                            S = SNext
                            Zvalue = Zvalue + Inc
                        Loop
                    End If
                End If
            Catch ex As Exception
                ' Any exception in the routes above turns the whole result into the resource
                ' constant.
                Total = BinaryResources.GetDouble(8)
            End Try
Line46:
            Return Total
        End Function

        ''' <summary>
        ''' Treats Q1 and Q2 as load values at the ends B1 and B2 of one piece. Slope and Beta are
        ''' not gradients: they are the X and Y components passed to SZ_LineLoad. BX and BZ are the
        ''' point of action, and Ymin and T are the absolute offsets of Stress_Point from it. An
        ''' exception returns the resource constant.
        ''' </summary>
        Public Shared Function DZ_StripLoad(ByVal Q1 As GraphDrawing2.DataPoint, ByVal Q2 As GraphDrawing2.DataPoint, ByVal B1 As GraphDrawing2.DataPoint, ByVal B2 As GraphDrawing2.DataPoint, ByVal Stress_Point As GraphDrawing2.DataPoint, ByVal G0 As Double, ByVal NoCrossSurf As Boolean) As Double
            Dim Total As Double = BinaryResources.GetDouble(8), Beta As Double, Slope As Double, T As Double, DX As Double, DZ As Double, BX As Double, BZ As Double, R As Double, Ymin As Double
            Try
                DX = B2.X - B1.X
                DZ = B2.Y - B1.Y
                ' R combines the piece's x and y extents through resource exponents. It scales
                ' both components and the offset of the point of action along the piece.
                R = (DX ^ BinaryResources.GetDouble(11) + DZ ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)
                Slope = (Q1.X + Q2.X) * R / BinaryResources.GetDouble(11)
                Beta = (Q1.Y + Q2.Y) * R / BinaryResources.GetDouble(11)
                ' When a component equals the resource constant, its coordinate falls back to the
                ' end-point sum divided by constant 11. This also skips the division by that
                ' component in the other case.
                If Slope = BinaryResources.GetDouble(8) Then
                    BX = (B1.X + B2.X) / BinaryResources.GetDouble(11)
                Else
                    ' Otherwise the point of action is moved from B1 by a term in Q1 plus a term
                    ' in Q2 − Q1, each divided by the component and scaled by DX and R. Unequal
                    ' end values therefore shift the point toward one end.
                    BX = B1.X + (Q1.X / Slope * DX / BinaryResources.GetDouble(11) + (Q2.X - Q1.X) / Slope * DX / BinaryResources.GetDouble(43)) * R
                End If
                If Beta = BinaryResources.GetDouble(8) Then
                    BZ = (B1.Y + B2.Y) / BinaryResources.GetDouble(11)
                Else
                    BZ = B1.Y + (Q1.Y / Beta * DZ / BinaryResources.GetDouble(11) + (Q2.Y - Q1.Y) / Beta * DZ / BinaryResources.GetDouble(43)) * R
                End If
                Ymin = Math.Abs(BZ - Stress_Point.Y)
                T = Math.Abs(Stress_Point.X - BX)
                ' Only the absolute offsets reach SZ_LineLoad, so a stress point on either side of
                ' the point of action gives the same result.
                Total = SZ_LineLoad(Slope, Beta, G0, Ymin, T, NoCrossSurf)
            Catch ex As Exception
                Total = BinaryResources.GetDouble(8)
            End Try
            Return Total
        End Function

        ''' <summary>
        ''' When KK is above GetInt(1), KK − GetInt(0) jumps straight to one of three formula
        ''' labels, ignoring BH and JS; other values fall through. With BH true, JS picks the
        ''' Cwt-normalised formula, otherwise the expression at Line55 applies. With BH false, the
        ''' Else branch builds a geometry in B, X, Y and Z. Every path then passes Line31, where the
        ''' Qx term is added.
        ''' </summary>
        Public Shared Function SH_LineLoad(ByVal Qx As Double, ByVal Qz As Double, ByVal Z As Double, ByVal X As Double, ByVal Y As Double, ByVal BH As Boolean, ByRef B As Double, ByVal Cwt As Double, ByRef JS As Boolean, ByRef KK As Integer, ByRef KK1 As ProjectInfoHelper.ProjectInfo2) As Double
            SH_LineLoad = 0
            Dim L0 As Double, LX As Double, LY As Double, Beta As Double, R1 As Double, Rt As Double, Rx As Double, C1 As Double, C2 As Double, C3 As Double, WZ0 As Double, WZB As Double, WYX As Double, WYB As Double

            ' Cases 1 and 3 both go to Line66; any value outside the four cases continues to the
            ' BH test.
            If KK > BinaryResources.GetInt(1) Then
                Select Case KK - BinaryResources.GetInt(0)
                    Case 0
                        GoTo Line55
                    Case 1
                        GoTo Line66
                    Case 2
                        GoTo Line77
                    Case 3
                        GoTo Line66
                End Select
            End If

            If BH = True Then
                If JS = True Then
                    GoTo Line66
                End If
Line55:
                'Line loads
                L0 = (Y ^ BinaryResources.GetDouble(11) + X ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11)
                ' L0 is built from Y and X with resource exponents. The result scales Qz by Y and
                ' X over a multiple of L0.
                SH_LineLoad = BinaryResources.GetDouble(11) * Qz * Y ^ BinaryResources.GetDouble(11) * X / (BinaryResources.GetDouble(10) * L0)
                GoTo Line31
Line66:
                ' A non-positive Cwt is replaced by a resource constant before LX and LY divide by
                ' it.
                If Cwt <= BinaryResources.GetDouble(8) Then Cwt = BinaryResources.GetDouble(9)
                ' LX and LY are Y and X expressed in units of Cwt, each floored at the resource
                ' constant. LX takes the absolute value of Y but LY keeps the sign of X before
                ' flooring.
                LX = Math.Max(Math.Abs(Y / Cwt), BinaryResources.GetDouble(8))
                LY = Math.Max(X / Cwt, BinaryResources.GetDouble(8))
                ' The threshold on LX chooses between a form that depends on LY alone and a form
                ' that mixes LX and LY.
                If LX <= BinaryResources.GetDouble(22) Then
                    SH_LineLoad = BinaryResources.GetDouble(459) * Qz / Cwt * LY / (BinaryResources.GetDouble(460) + LY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11)
                Else
                    SH_LineLoad = BinaryResources.GetDouble(461) * Qz / Cwt * (LY * LX ^ BinaryResources.GetDouble(11)) / (LX ^ BinaryResources.GetDouble(11) + LY ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11)
                End If
                GoTo Line31
Line77:
                'All other loads
                If (If(X >= BinaryResources.GetDouble(8), 0, 1) = BinaryResources.GetInt(1)) And Y > BinaryResources.GetDouble(8) Then
                    SH_LineLoad = SH_LineLoad_ChinaDB33_T1008_2014(Qz, Z, X, Y, BH, B, Cwt, BinaryResources.GetDouble(11))
                End If
                GoTo Line31
            Else
                ' Beta is derived from Z and divides several terms below, so Z must be nonzero
                ' here. Rt is X shifted by B, and Rx is the distance from the point to an offset
                ' built from B and Rt.
                Beta = (BinaryResources.GetDouble(9) - Z) / Z
                R1 = Math.Sqrt(Y ^ BinaryResources.GetDouble(11) + X ^ BinaryResources.GetDouble(11))
                Rt = X + B
                Rx = Math.Sqrt(Y ^ BinaryResources.GetDouble(11) + (B + Rt) ^ BinaryResources.GetDouble(11))
                C1 = (Rt - B) * Y ^ BinaryResources.GetDouble(11) / R1 ^ BinaryResources.GetDouble(15)
                C2 = ((Rt + B) * (Y ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(11) * B ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(11) * B * Y ^ BinaryResources.GetDouble(11)) / Rx ^ BinaryResources.GetDouble(15)
                C3 = BinaryResources.GetDouble(93) * B * Rt * (B + Rt) * Y ^ BinaryResources.GetDouble(11) / Rx ^ BinaryResources.GetDouble(92)
                WZ0 = C1 + C2 + C3
                ' WZ0 is scaled by (Beta + c) / (c × Beta), and WZB below by a matching (Beta − c)
                ' factor. The two parts are summed and multiplied by Qz.
                WZ0 = WZ0 * (Beta + BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(11) * Beta)
                C1 = (-1 * (Rt - B) / R1 ^ BinaryResources.GetDouble(11)) + (Rt + BinaryResources.GetDouble(43) * B) / Rx ^ BinaryResources.GetDouble(11)
                C3 = (BinaryResources.GetDouble(15) * Rt * (Y ^ BinaryResources.GetDouble(11)) / (Rx ^ BinaryResources.GetDouble(15)))
                WZB = C1 + C3
                WZB = WZB * (Beta - BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(15) * Beta)
                SH_LineLoad = Qz / BinaryResources.GetDouble(10) * (WZ0 + WZB)
            End If
Line31:
            ' The Qx term is added on top of whichever Qz result was reached. When Qx equals the
            ' resource constant, nothing is added.
            If Qx <> BinaryResources.GetDouble(8) Then
                If BH = True Then
                    L0 = (Y ^ BinaryResources.GetDouble(11) + X ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11)
                    SH_LineLoad = SH_LineLoad + BinaryResources.GetDouble(11) * Qx * Y ^ BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(10) * L0)
                Else
                    ' Rx is only assigned in the BH-false Qz branch. When it still compares equal
                    ' to the resource constant, the geometry is rebuilt here so the Qx terms have
                    ' Beta, R1, Rt and Rx.
                    If Rx = BinaryResources.GetDouble(8) Then
                        Beta = (BinaryResources.GetDouble(9) - Z) / Z
                        R1 = Math.Sqrt(Y ^ BinaryResources.GetDouble(11) + X ^ BinaryResources.GetDouble(11))
                        Rt = X + B
                        Rx = Math.Sqrt(Y ^ BinaryResources.GetDouble(11) + (B + Rt) ^ BinaryResources.GetDouble(11))
                    End If
                    If Rx > BinaryResources.GetDouble(8) Then
                        ' WYX and WYB mirror WZ0 and WZB but with terms in B, Rt and Y suited to
                        ' the Qx contribution. They use the same Beta scaling factors.
                        WYX = Y ^ BinaryResources.GetDouble(11) / R1 ^ BinaryResources.GetDouble(15) + (Y ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(93) * B * Rt + BinaryResources.GetDouble(92) * B ^ BinaryResources.GetDouble(11)) / Rx ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(93) * B * Rt * (B + Rt) ^ BinaryResources.GetDouble(11) / Rx ^ BinaryResources.GetDouble(92)
                        WYX = WYX * (Beta + BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(11) * Beta)
                        C1 = (BinaryResources.GetDouble(9) / R1 ^ BinaryResources.GetDouble(11)) + (BinaryResources.GetDouble(43) / Rx ^ BinaryResources.GetDouble(11))
                        C3 = BinaryResources.GetDouble(15) * Rt * (B + Rt) / Rx ^ BinaryResources.GetDouble(15)
                        WYB = C1 - C3
                        WYB = WYB * (Beta - BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(15) * Beta)
                        SH_LineLoad = SH_LineLoad + Qx * Y / BinaryResources.GetDouble(10) * (WYX + WYB)
                    End If
                End If
            End If
            If SH_LineLoad < BinaryResources.GetDouble(8) Then SH_LineLoad = SH_LineLoad
            Return SH_LineLoad
        End Function

    End Class
End Module
