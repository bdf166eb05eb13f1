' Computes stresses in soil from point loads and from footing pressures. Loads buried below the
' surface use closed-form expressions with a mirrored image depth, while loads at it go to the
' Boussinesq routines. The footing integrators split a footing's plan into NX by NY cells and give
' each cell an equal share of the stage pressure as a point load at a node. Each node is rotated
' about the footing centre, and the stress every node induces at the evaluation point (S1, S2, S3)
' is summed. Fnd.IsSurface and the base elevation against the stage surface level SL decide
' whether a node is a surface or buried load. The remaining functions project two horizontal
' stress components onto one direction or give point-load stresses normalized by a length BL, with
' numeric constants mostly read through BinaryResources lookups.
Partial Module SoilSpringSetup

#Region "Subroutines and Functions"

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Returns a vertical stress from a buried point load Px at (XL, YL, ZL) under a surface at
        ''' SL, evaluated at (Xd, Yd, Zd). IntegrateFootingLoad_SZ passes a footing node as the load
        ''' point and (S1, S2, S3) as the evaluation point. Only absolute horizontal offsets enter,
        ''' so mirroring the offset in X or Y gives the same result.
        ''' </summary>
        Public Shared Function Point_Load_Mindlin_Sz_3D(ByRef Px As Double, ByRef SL As Double, ByRef XL As Double, ByRef YL As Double, ByRef ZL As Double,
                                                        ByRef Xd As Double, ByRef Yd As Double, ByRef Zd As Double, ByVal nu As Double, ByRef Win_Angle_XY As Double) As Double
            Dim Dx As Double
            Dim Dy As Double
            Dim Xp As Double
            Dim Xpp As Double
            Dim Xm As Double
            Dim Rd As Double
            Dim Ra As Double
            Dim Rc As Double
            Dim R_lp As Double

            ' The result starts at this constant, so every early Exit Try and any exception
            ' swallowed by the empty Catch return it unchanged, because the closing assignment is
            ' the last statement in the block.
            Point_Load_Mindlin_Sz_3D = BinaryResources.GetDouble(8)
            Try

                ' Absolute offsets: Xd = 3 with XL = 1 gives Dx = 2, and so does Xd = -1 with XL =
                ' 1.
                Dx = Math.Abs(Xd - XL)
                Dy = Math.Abs(YL - Yd)

                Xp = SL - ZL           ' load depth
                Xpp = ZL - Zd + BinaryResources.GetDouble(11) * Xp ' Image Point Depth
                ' Adding and then subtracting the same multiple of Xp leaves Xm equal to ZL - Zd,
                ' the vertical offset between load and evaluation point, apart from rounding.
                Xm = Xpp - BinaryResources.GetDouble(11) * Xp
                ' A load above the surface level (SL below ZL) or an image depth beneath the
                ' threshold ends the calculation with the initial value.
                If Xp < BinaryResources.GetDouble(8) Then Exit Try
                If Xpp < BinaryResources.GetDouble(8) Then Exit Try

                ' Rd is the plan distance, and Rc and R_lp combine it with the real offset Xm and
                ' the image offset Xpp + Xp. The formula divides by powers of both, so a zero Rc
                ' gives an infinite or NaN result, which is returned without any check.
                Rd = Math.Sqrt(Math.Pow(Dx, BinaryResources.GetDouble(11)) + Math.Pow(Dy, BinaryResources.GetDouble(11)))
                Ra = Math.Sqrt(Math.Pow(Rd, BinaryResources.GetDouble(11)) + Math.Pow(Xpp, BinaryResources.GetDouble(11)))
                Rc = Math.Sqrt(Math.Pow(Rd, BinaryResources.GetDouble(11)) + Math.Pow(Xm, BinaryResources.GetDouble(11)))
                R_lp = Math.Sqrt(Math.Pow(Rd, BinaryResources.GetDouble(11)) + Math.Pow(Xpp + Xp, BinaryResources.GetDouble(11)))

                ' The prefactor scales by Px and divides by a constant times (GetDouble(9) - nu).
                ' The terms use Xpp - Xp and Xpp + Xp over Rc and R_lp raised to looked-up powers,
                ' and the whole bracket is negated by the leading minus.
                Point_Load_Mindlin_Sz_3D = -(Px / (BinaryResources.GetDouble(483) * (BinaryResources.GetDouble(9) - nu))) *
                    (-(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * nu) * (Xpp - Xp) / Math.Pow(Rc, BinaryResources.GetDouble(43)) +
                     (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * nu) * (Xpp - Xp) / Math.Pow(R_lp, BinaryResources.GetDouble(11)) -
                     BinaryResources.GetDouble(43) * Math.Pow(Xpp - Xp, BinaryResources.GetDouble(43)) / Math.Pow(Rc, BinaryResources.GetDouble(60)) -
                     (BinaryResources.GetDouble(43) * (BinaryResources.GetDouble(43) - BinaryResources.GetDouble(15) * nu) * Xpp * Math.Pow(Xpp + Xp, BinaryResources.GetDouble(11)) -
                      BinaryResources.GetDouble(43) * Xp * (Xpp + Xp) * (BinaryResources.GetDouble(60) * Xpp - Xp)) / Math.Pow(R_lp, BinaryResources.GetDouble(60)) -
                     BinaryResources.GetDouble(195) * Xp * Xpp * Math.Pow(Xpp + Xp, BinaryResources.GetDouble(43)) / Math.Pow(R_lp, BinaryResources.GetDouble(94)))

            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' Returns a horizontal stress at (Xd, Yd, Zd) from a buried horizontal point load Px at
        ''' (XL, YL, ZL), using the same depth, image-depth and distance set-up as
        ''' Point_Load_Mindlin_Sz_3D with G_E in the place of nu. Two components are formed and
        ''' projected onto the direction Win_Angle, which is in radians because it goes straight
        ''' into Math.Cos and Math.Sin.
        ''' </summary>
        Public Shared Function Point_Load_Mindlin_Sx_3D_HorLoad(ByRef Px As Double, ByRef SL As Double, ByRef XL As Double, ByRef YL As Double, ByRef ZL As Double,
                                                                ByRef Xd As Double, ByRef Yd As Double, ByRef Zd As Double,
                                                                ByVal G_E As Double, ByRef Win_Angle As Double) As Double
            Dim Dx As Double
            Dim Dy As Double
            Dim Xp As Double
            Dim Xpp As Double
            Dim Xm As Double
            Dim Rd As Double
            Dim Ra As Double
            Dim Rc As Double
            Dim R_lp As Double
            Dim Sx As Double
            Dim Sy As Double

            Point_Load_Mindlin_Sx_3D_HorLoad = BinaryResources.GetDouble(8)

            Try

                Dx = Math.Abs(Xd - XL)
                Dy = Math.Abs(YL - Yd)

                Xp = SL - ZL           ' load depth
                Xpp = ZL - Zd + BinaryResources.GetDouble(11) * Xp ' Image Point Depth
                Xm = Xpp - BinaryResources.GetDouble(11) * Xp
                If Xp < BinaryResources.GetDouble(8) Then Exit Try
                If Xpp < BinaryResources.GetDouble(8) Then Exit Try

                Rd = Math.Sqrt(Math.Pow(Dx, BinaryResources.GetDouble(11)) + Math.Pow(Dy, BinaryResources.GetDouble(11)))
                Ra = Math.Sqrt(Math.Pow(Rd, BinaryResources.GetDouble(11)) + Math.Pow(Xpp, BinaryResources.GetDouble(11)))
                Rc = Math.Sqrt(Math.Pow(Rd, BinaryResources.GetDouble(11)) + Math.Pow(Xm, BinaryResources.GetDouble(11)))
                R_lp = Math.Sqrt(Math.Pow(Rd, BinaryResources.GetDouble(11)) + Math.Pow(Xpp + Xp, BinaryResources.GetDouble(11)))

                ' Both Sx and Sy carry the factor Px * Dx, so when Xd equals XL both are zero for
                ' finite terms. Sx uses Dx squared inside its bracket and Sy uses Dy squared.
                Sx = -(Px * Dx / (BinaryResources.GetDouble(483) * (BinaryResources.GetDouble(9) - G_E))) *
                    (-(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * G_E) / Math.Pow(Rc, BinaryResources.GetDouble(43)) -
                     (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * G_E) * (BinaryResources.GetDouble(60) - BinaryResources.GetDouble(15) * G_E) / Math.Pow(R_lp, BinaryResources.GetDouble(43)) -
                     BinaryResources.GetDouble(43) * Math.Pow(Dx, BinaryResources.GetDouble(11)) / Math.Pow(Rc, BinaryResources.GetDouble(60)) -
                     BinaryResources.GetDouble(43) * (BinaryResources.GetDouble(43) - BinaryResources.GetDouble(15) * G_E) * Math.Pow(Dx, BinaryResources.GetDouble(11)) / Math.Pow(R_lp, BinaryResources.GetDouble(60)) -
                     BinaryResources.GetDouble(15) * (BinaryResources.GetDouble(9) - G_E) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * G_E) / (R_lp * Math.Pow(R_lp + Xpp + Xp, BinaryResources.GetDouble(11))) *
                       (BinaryResources.GetDouble(43) - Math.Pow(Dx, BinaryResources.GetDouble(11)) * (BinaryResources.GetDouble(43) * R_lp + Xpp + Xp) / (Math.Pow(R_lp, BinaryResources.GetDouble(11)) * (R_lp + Xpp + Xp))) +
                     BinaryResources.GetDouble(92) * Xp / Math.Pow(R_lp, BinaryResources.GetDouble(60)) *
                       (BinaryResources.GetDouble(43) * Xp - (BinaryResources.GetDouble(43) - BinaryResources.GetDouble(11) * G_E) * (Xpp + Xp) + BinaryResources.GetDouble(60) * Math.Pow(Dx, BinaryResources.GetDouble(11)) * Xpp / Math.Pow(R_lp, BinaryResources.GetDouble(11))))

                Sy = -(Px * Dx / (BinaryResources.GetDouble(483) * (BinaryResources.GetDouble(9) - G_E))) *
                    ((BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * G_E) / Math.Pow(Rc, BinaryResources.GetDouble(43)) +
                     (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * G_E) * (BinaryResources.GetDouble(43) - BinaryResources.GetDouble(15) * G_E) / Math.Pow(R_lp, BinaryResources.GetDouble(43)) -
                     BinaryResources.GetDouble(43) * Math.Pow(Dy, BinaryResources.GetDouble(11)) / Math.Pow(Rc, BinaryResources.GetDouble(60)) -
                     BinaryResources.GetDouble(43) * (BinaryResources.GetDouble(43) - BinaryResources.GetDouble(15) * G_E) * Math.Pow(Dy, BinaryResources.GetDouble(11)) / Math.Pow(R_lp, BinaryResources.GetDouble(60)) -
                     BinaryResources.GetDouble(15) * (BinaryResources.GetDouble(9) - G_E) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * G_E) / (R_lp * Math.Pow(R_lp + Xpp + Xp, BinaryResources.GetDouble(11))) *
                       (BinaryResources.GetDouble(9) - Math.Pow(Dy, BinaryResources.GetDouble(11)) * (BinaryResources.GetDouble(43) * R_lp + Xpp + Xp) / (Math.Pow(R_lp, BinaryResources.GetDouble(11)) * (R_lp + Xpp + Xp))) +
                     BinaryResources.GetDouble(92) * Xp / Math.Pow(R_lp, BinaryResources.GetDouble(60)) *
                       (Xp - (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * G_E) * (Xpp + Xp) + BinaryResources.GetDouble(60) * Math.Pow(Dy, BinaryResources.GetDouble(11)) * Xpp / Math.Pow(R_lp, BinaryResources.GetDouble(11))))

                ' A NaN, for example 0 times an infinite term when the evaluation point coincides
                ' with the load, is replaced by the initial-value constant so the projection stays
                ' defined. Infinities are not replaced and pass through.
                If Double.IsNaN(Sx) Then
                    Sx = BinaryResources.GetDouble(8)
                End If
                If Double.IsNaN(Sy) Then
                    Sy = BinaryResources.GetDouble(8)
                End If

                ' Win_Angle = 0 returns Sx alone, and Win_Angle = π/2 returns Sy alone apart from
                ' rounding in the cosine.
                Point_Load_Mindlin_Sx_3D_HorLoad = Sx * Math.Cos(Win_Angle) + Sy * Math.Sin(Win_Angle)
            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' Sums the horizontal-stress responses to two load components, Px and Py, by calling
        ''' Point_Load_Mindlin_Sx_3D_HorLoad twice with the same depths and G_E.
        ''' </summary>
        Public Shared Function Point_Load_Mindlin_Sx_3D_HorLoadXY(ByRef Px As Double, ByRef Py As Double, ByRef SL As Double, ByRef XL As Double, ByRef YL As Double, ByRef ZL As Double,
                                                                  ByRef Xd As Double, ByRef Yd As Double, ByRef Zd As Double,
                                                                  ByVal G_E As Double, ByRef Win_Angle_XY As Double) As Double
            Dim Px_Sx As Double, Px_Sy As Double

            Px_Sx = Point_Load_Mindlin_Sx_3D_HorLoad(Px, SL, XL, YL, ZL, Xd, Yd, Zd, G_E, Win_Angle_XY)
            ' The second call passes YL for both load coordinates, swaps Xd and Yd and offsets the
            ' projection angle by a looked-up constant, so Py's response is evaluated with the
            ' horizontal axes exchanged.
            Px_Sy = Point_Load_Mindlin_Sx_3D_HorLoad(Py, SL, YL, YL, ZL, Yd, Xd, Zd, G_E, Win_Angle_XY + BinaryResources.GetDouble(12))
            Point_Load_Mindlin_Sx_3D_HorLoadXY = Px_Sx + Px_Sy
        End Function

        ''' <summary>
        ''' Returns the summed stress at (S1, S2, S3) from footing Fnd in stage k. The footing
        ''' pressure is spread over a grid of cells, and the Point_Load_Boussinesq_Sx_3D response of
        ''' each cell node is added. cSBEM supplies the surface level used for footings that are not
        ''' at the surface.
        ''' </summary>
        Public Shared Function IntegrateFootingLoad(ByRef Fnd As FootingModule.Footing, ByRef k As Double, ByRef cSBEM As StageListHelpers.StageSettings, ByRef ZZ As WallAnalysis.WallSolver,
                                                    ByRef S1 As Double, ByRef S2 As Double, ByRef S3 As Double, ByRef v As Double, ByRef Win_Angle_XY As Double, ByRef Use_Dz As Boolean, ByRef Project As CountryLookup.ProjectModel) As Double
            '------- INTEGRATE UP UNDER FOOTING
            Dim NX, NY As Integer, I As Integer, J As Integer
            Dim SumS2 As Double, Px As Double
            ' The cell count is the larger of BaseWidthX / DepthX and Eccentricity2, rounded by
            ' CInt with banker's rounding (2.5 becomes 2), then raised to at least a looked-up
            ' minimum. A zero DepthX makes the ratio infinite, and CInt then throws
            ' OverflowException.
            NX = CInt(Math.Max(Fnd.BaseWidthX / Fnd.DepthX, Fnd.Eccentricity2))
            NX = Math.Max(NX, BinaryResources.GetInt(0))
            NY = CInt(Math.Max(Fnd.BaseWidthY / Fnd.DepthY, Fnd.Eccentricity2))
            NY = Math.Max(NY, BinaryResources.GetInt(0))

            Dim CX As Double, CY As Double, Area As Double, SL As Double
            ' Cells are equal in size, so NX cells of width CX span BaseWidthX exactly, and
            ' likewise in Y.
            CX = Fnd.BaseWidthX / NX
            CY = Fnd.BaseWidthY / NY
            Area = CX * CY

            ' Each node load is the stage pressure times the cell's share of the base area, which
            ' equals Pressures / (NX * NY); NX = 4 and NY = 2 give one eighth per node. The stage
            ' index k is capped at an upper bound of Fnd.IsActive before Pressures is indexed.
            Px = Fnd.Pressures(Math.Min(Fnd.IsActive.GetUpperBound(BinaryResources.GetInt(1)), k)) * (Area) / (Fnd.BaseWidthX * Fnd.BaseWidthY)

            Dim XP As Double, YP As Double
            Dim SigmaNodes(NX - BinaryResources.GetInt(0), NY - BinaryResources.GetInt(0)) As Double

            For I = BinaryResources.GetInt(1) To NX - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                For J = BinaryResources.GetInt(1) To NY - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    ' The node position starts from the footing centre offset by the base width
                    ' over a constant, advances one cell width per index and adds a constant
                    ' fraction of a cell. This places the node in its cell in the unrotated
                    ' footing frame.
                    XP = Fnd.CenterX - (Fnd.BaseWidthX / BinaryResources.GetDouble(11)) + (CX * I) + (BinaryResources.GetDouble(17) * CX)
                    YP = Fnd.CenterY - (Fnd.BaseWidthY / BinaryResources.GetDouble(11)) + (CY * J) + (BinaryResources.GetDouble(17) * CY)
                    ' The node is rotated about the footing centre by THETA, converted with two
                    ' constants, plus Win_Angle_XY. The rotation is skipped when that sum is
                    ' exactly zero.
                    If (Fnd.THETA * BinaryResources.GetDouble(10)) / BinaryResources.GetDouble(90) + Win_Angle_XY <> BinaryResources.GetDouble(8) Then _
                        GeometryHelpers.Rotate_Coordinates(XP, YP, Fnd.CenterX, Fnd.CenterY, Fnd.THETA * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) + Win_Angle_XY)
                    ' Surface footings skip the surface-level lookup and always use the Boussinesq
                    ' response at the base elevation.
                    If Fnd.IsSurface Then
                        SumS2 = SumS2 + Point_Load_Boussinesq_Sx_3D(Px, XP, YP, Fnd.BaseElevation, S1, S2, S3, v, Win_Angle_XY)
                    Else
                        '' calculates Y at surface AT (X,Z)  Solve Y of Surface in "Fnd.X"
                        SL = SurfaceCalculations.Y_SurfaceNoWalls(k, Fnd.CenterX, cSBEM)
                        ' SL depends only on k and Fnd.CenterX, so it is the same for every node.
                        ' A base above the surface therefore sets the sum to this constant on
                        ' every pass, and that constant is the result.
                        If Fnd.BaseElevation > SL Then
                            SumS2 = BinaryResources.GetDouble(8)
                        ElseIf Fnd.BaseElevation = SL Then
                            SumS2 = SumS2 + Point_Load_Boussinesq_Sx_3D(Px, XP, YP, Fnd.BaseElevation, S1, S2, S3, v, Win_Angle_XY)
                        ElseIf Fnd.BaseElevation < SL Then '' Two Shapes :: 1:Node In Soil 2:An Under Node  
                            ' Buried bases use the same Boussinesq response as surface ones here,
                            ' and each node's value is also stored in SigmaNodes.
                            SigmaNodes(I, J) = Point_Load_Boussinesq_Sx_3D(Px, XP, YP, Fnd.BaseElevation, S1, S2, S3, v, Win_Angle_XY)
                            SumS2 = SumS2 + SigmaNodes(I, J)
                        End If
                    End If

                Next
            Next

            ' The sum is returned only when its text form differs from the decoded string.
            ' Otherwise the function ends with the Double default of zero.
            If SumS2.ToString <> TextDecoder.Decode("", 57762) Then IntegrateFootingLoad = SumS2

        End Function

        ''' <summary>
        ''' Vertical-stress counterpart of IntegrateFootingLoad with the same grid and node loads.
        ''' Pressures(k) is indexed here without capping, and an evaluation point at the base
        ''' elevation takes a separate path.
        ''' </summary>
        Public Shared Function IntegrateFootingLoad_SZ(ByRef Fnd As FootingModule.Footing, ByRef k As Double, ByRef cSBEM As StageListHelpers.StageSettings, ByRef ZZ As WallAnalysis.WallSolver,
                                                       ByRef S1 As Double, ByRef S2 As Double, ByRef S3 As Double, ByRef v As Double, ByRef Win_Angle_XY As Double, ByRef Project As CountryLookup.ProjectModel) As Double
            '------- INTEGRATE UP UNDER FOOTING
            Dim NX, NY As Integer, I As Integer, J As Integer
            Dim SumS2 As Double, Px As Double
            NX = CInt(Math.Max(Fnd.BaseWidthX / Fnd.DepthX, Fnd.Eccentricity2))
            NX = Math.Max(NX, BinaryResources.GetInt(0))
            NY = CInt(Math.Max(Fnd.BaseWidthY / Fnd.DepthY, Fnd.Eccentricity2))
            NY = Math.Max(NY, BinaryResources.GetInt(0))

            Dim CX As Double, CY As Double, Area As Double, SL As Double
            CX = Fnd.BaseWidthX / NX
            CY = Fnd.BaseWidthY / NY
            Area = CX * CY

            Px = Fnd.Pressures(k) * (Area) / (Fnd.BaseWidthX * Fnd.BaseWidthY)

            Dim XP As Double, YP As Double

            ' When the evaluation depth S3 equals the base elevation exactly, the stress is
            ' treated as contact pressure. It is decided only by whether the point lies inside the
            ' footing outline, with no point-load integration.
            If S3 = Fnd.BaseElevation Then
                Dim YArr(), XArr() As Double

                ' The arrays hold outline corners. The four index constants fill a rectangle
                ' running from CenterX minus BaseWidthX over a constant to that plus BaseWidthX in
                ' X, and from CenterY minus to CenterY plus BaseWidthY over the same constant in
                ' Y.
                ReDim XArr(BinaryResources.GetInt(15) - 1), YArr(BinaryResources.GetInt(15) - 1)
                XArr(BinaryResources.GetInt(1)) = Fnd.CenterX - (Fnd.BaseWidthX / BinaryResources.GetDouble(11))
                YArr(BinaryResources.GetInt(1)) = Fnd.CenterY - (Fnd.BaseWidthY / BinaryResources.GetDouble(11))
                XArr(BinaryResources.GetInt(0)) = XArr(BinaryResources.GetInt(1)) + Fnd.BaseWidthX
                YArr(BinaryResources.GetInt(0)) = YArr(BinaryResources.GetInt(1))
                XArr(BinaryResources.GetInt(3)) = XArr(BinaryResources.GetInt(0))
                YArr(BinaryResources.GetInt(3)) = Fnd.CenterY + (Fnd.BaseWidthY / BinaryResources.GetDouble(11))
                XArr(BinaryResources.GetInt(2)) = XArr(BinaryResources.GetInt(1))
                YArr(BinaryResources.GetInt(2)) = YArr(BinaryResources.GetInt(3))

                ' Only THETA rotates the outline here; Win_Angle_XY, which the node loops add, is
                ' not applied.
                If Fnd.THETA <> BinaryResources.GetDouble(8) Then
                    GeometryHelpers.Rotate_CoordinatesMult(XArr, YArr, Fnd.CenterX, Fnd.CenterY, Fnd.THETA * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                End If

                Dim XX() As Double
                ' The helper gets the outline, the coordinate S1 and a flag built by comparing S2
                ' with a constant, and it writes values into XX. A False return gives the constant
                ' result.
                If GeometryHelpers.Inter_ClosedPath_MultiYatX(XArr, YArr, XX, S1, If(S2 = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Then

                    ' S2 counts as inside when it lies between the first and last entries of XX,
                    ' whichever is larger; entries in between are not examined.
                    If (S2 <= Math.Max(XX(BinaryResources.GetInt(1)), XX(XX.GetUpperBound(BinaryResources.GetInt(1))))) And
                    (S2 >= Math.Min(XX(BinaryResources.GetInt(1)), XX(XX.GetUpperBound(BinaryResources.GetInt(1))))) Then

                        ' Inside the outline the result is the full stage pressure divided by the
                        ' plan area BaseWidthX * BaseWidthY, not the per-node load Px.
                        SumS2 = Fnd.Pressures(k) / (Fnd.BaseWidthX * Fnd.BaseWidthY)
                    Else
                        SumS2 = BinaryResources.GetDouble(8)
                    End If

                Else
                    SumS2 = BinaryResources.GetDouble(8)
                End If

            Else
                ' Away from the base level, nodes are summed as in IntegrateFootingLoad but with
                ' the Sz responses.
                For I = BinaryResources.GetInt(1) To NX - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    For J = BinaryResources.GetInt(1) To NY - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                        XP = Fnd.CenterX - (Fnd.BaseWidthX / BinaryResources.GetDouble(11)) + (CX * I) + (BinaryResources.GetDouble(17) * CX)
                        YP = Fnd.CenterY - (Fnd.BaseWidthY / BinaryResources.GetDouble(11)) + (CY * J) + (BinaryResources.GetDouble(17) * CY)
                        If (Fnd.THETA * BinaryResources.GetDouble(10)) / BinaryResources.GetDouble(90) + Win_Angle_XY <> BinaryResources.GetDouble(8) Then _
                            GeometryHelpers.Rotate_Coordinates(XP, YP, Fnd.CenterX, Fnd.CenterY, Fnd.THETA * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) + Win_Angle_XY)
                        If Fnd.IsSurface Then
                            SumS2 = SumS2 + Point_Load_Boussinesq_Sz_3D(Px, XP, YP, Fnd.BaseElevation, S1, S2, S3, v, Win_Angle_XY)
                        Else
                            '' calculates Y at surface AT (X,Z)  Solve Y of Surface in "Fnd.X"
                            SL = SurfaceCalculations.Y_SurfaceNoWalls(k, Fnd.CenterX, cSBEM)
                            If Fnd.BaseElevation > SL Then
                                SumS2 = BinaryResources.GetDouble(8)
                            ElseIf Fnd.BaseElevation = SL Then
                                SumS2 = SumS2 + Point_Load_Boussinesq_Sz_3D(Px, XP, YP, Fnd.BaseElevation, S1, S2, S3, v, Win_Angle_XY)
                            ElseIf Fnd.BaseElevation < SL Then '' Two Shapes :: 1:Node In Soil 2:An Under Node  
                                ' Buried bases switch to the Mindlin response with surface level
                                ' SL, so the load depth is SL minus the base elevation.
                                ' Point_Load_Mindlin_Sz_3D returns its initial constant when that
                                ' depth is below its threshold.
                                SumS2 = SumS2 + Point_Load_Mindlin_Sz_3D(Px, SL, XP,
                                           YP, Fnd.BaseElevation, S1, S2, S3, v, Win_Angle_XY)

                            End If
                        End If

                    Next
                Next

            End If

            ' This is the same text check as in IntegrateFootingLoad: on a match the function
            ' returns the Double default of zero.
            If SumS2.ToString <> TextDecoder.Decode("", 61918) Then IntegrateFootingLoad_SZ = SumS2

        End Function

        ''' <summary>
        ''' Returns a stress at (Xd, Yd, Zd) from point load Px at (XL, YL, ZL), with all offsets
        ''' normalized by the length BL. The result is boxed as Object.
        ''' </summary>
        Public Shared Function Point_Load_Sx_3D_DB33(ByRef Px As Double, ByRef Xd As Double,
                                 ByRef Yd As Double, ByRef Zd As Double, ByRef XL As Double, ByRef YL As Double,
                                                     ByRef ZL As Double, ByRef BL As Double, ByRef D As Double) As Object
            Dim rxy As Double
            Dim xx As Double
            Dim YY As Double
            Dim zz As Double
            Dim S1 As Double
            Dim Sx As Double

            ' The body runs only when ZL is not greater than Zd. Otherwise Sx keeps its default of
            ' zero, and that zero is returned.
            If Not (ZL > Zd) Then 'z is positive downwards.....zL must be greater than z
                rxy = Math.Abs(XL - Xd)
                ' zz first holds the Y offset, which moves into S1 as a ratio before zz is reused
                ' for the normalized vertical offset. So xx, S1 and zz are the X, Y and vertical
                ' offsets over BL; for example, BL = 2 and |XL - Xd| = 4 give xx = 2.
                zz = Math.Abs(YL - Yd)
                YY = Math.Abs(Zd - ZL)
                xx = rxy / BL
                S1 = zz / BL
                zz = YY / BL

                ' The Y ratio S1 enters only the denominator, so the Y offset changes the value
                ' only through that sum. BL = 0 gives an infinite or NaN result rather than an
                ' exception.
                Sx = BinaryResources.GetDouble(43) * Px / (BinaryResources.GetDouble(397) * Math.Pow(BL, BinaryResources.GetDouble(11))) *
                    (Math.Pow(xx, BinaryResources.GetDouble(11)) * zz /
                     Math.Pow(Math.Pow(xx, BinaryResources.GetDouble(11)) + Math.Pow(zz, BinaryResources.GetDouble(11)) + Math.Pow(S1, BinaryResources.GetDouble(11)), BinaryResources.GetDouble(101)))

            End If
            Return Sx
        End Function

        ''' <summary>
        ''' Returns a stress at (Xd, Yd, Zd) from point load Px at (XL, YL, ZL), normalized by BL.
        ''' One of two closed forms is chosen by the normalized X offset, and the result is then
        ''' scaled by an angular factor from the plan offsets.
        ''' </summary>
        Public Shared Function Point_Load_Sx_3D_AREMA(ByRef Px As Double, ByRef Xd As Double, ByRef Yd As Double, ByRef Zd As Double, ByRef XL As Double, ByRef YL As Double, ByRef ZL As Double, ByRef BL As Double, ByRef D As Double) As Double
            Dim rxy, ry, YY, xx, zz, Angle As Double

            ' As in Point_Load_Sx_3D_DB33, nothing is computed when ZL is greater than Zd, and the
            ' function then returns the Double default of zero.
            If Not (ZL > Zd) Then

                rxy = Math.Abs(XL - Xd)
                ry = Math.Abs(YL - Yd)
                YY = Math.Abs(Zd - ZL)

                xx = rxy / BL
                zz = YY / BL
                ' Above the threshold on xx, the form uses both normalized offsets. At or below it
                ' a constant replaces the xx term, so there the value does not depend on the X
                ' offset.
                If xx > BinaryResources.GetDouble(22) Then
                    Point_Load_Sx_3D_AREMA = BinaryResources.GetDouble(484) * (Px / Math.Pow(BL, BinaryResources.GetDouble(11))) *
                        (Math.Pow(xx, BinaryResources.GetDouble(11)) * Math.Pow(zz, BinaryResources.GetDouble(11))) /
                        Math.Pow(Math.Pow(xx, BinaryResources.GetDouble(11)) + Math.Pow(zz, BinaryResources.GetDouble(11)), BinaryResources.GetDouble(43))
                Else
                    ' Only zz varies in this branch, so points within the threshold at the same
                    ' depth share one value before the angle factor.
                    Point_Load_Sx_3D_AREMA = BinaryResources.GetDouble(68) * (Px / Math.Pow(BL, BinaryResources.GetDouble(11))) *
                        Math.Pow(zz, BinaryResources.GetDouble(11)) /
                        Math.Pow(BinaryResources.GetDouble(460) + Math.Pow(zz, BinaryResources.GetDouble(11)), BinaryResources.GetDouble(43))
                End If

                Angle = BinaryResources.GetDouble(8)
                ' Angle is the plan angle of the offset from the X direction and lies in [0, π/2)
                ' because both offsets are absolute; ry = rxy gives Atan(1) = π/4. When rxy is not
                ' above the constant, the angle stays at the constant. ry is not normalized, but
                ' only its ratio to rxy matters.
                If rxy > BinaryResources.GetDouble(8) Then Angle = Math.Atan(ry / rxy)
                ' The same cosine is applied twice, so the factor is its square and is never
                ' negative.
                Point_Load_Sx_3D_AREMA = Point_Load_Sx_3D_AREMA * Math.Cos(BinaryResources.GetDouble(102) * Angle) * Math.Cos(BinaryResources.GetDouble(102) * Angle)

            End If

        End Function

    End Class
#End Region

End Module
