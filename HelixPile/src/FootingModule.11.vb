Partial Module FootingModule
    Partial Public Class Footing

        ''' <summary>
        ''' A Method For Calculation Bearing Capacity
        ''' </summary>
        ''' <param name="c">Unit Cohesion</param>
        ''' <param name="PSI">Friction Angle</param>
        Public Function BearingCapacityEquation_qU(ByRef erfunit As FileUtilities.LogFile, ByVal B As Double, ByRef cc As Double, ByVal CircularFoot As Boolean, ByVal IsBaseSquare As Boolean, ByRef Df As Double, ByRef PHG As Double, ByRef Gamma As Double, ByRef c As Double, ByRef PSI As Double, ByRef Overburden As Double, ByRef BaseTilt As Double, ByRef LateObliq As Double, ByRef MAxial As Double, ByRef MLateral As Double, ByRef shape As Integer, ByRef equation As FormulaFormatting.FractionBuilder) As Double

            Dim qU As Double
            Dim Nc As Double, Nq As Double, Ng As Double
            Dim Fcs As Double, Fqs As Double, Fgs As Double
            Dim Fcd As Double, Fqd As Double, Fgd As Double
            Dim Fci As Double, Fqi As Double, Fgi As Double
            ' The tilt factors keep this resource value unless BaseTilt differs from the no-tilt
            ' resource value below. They multiply only the overburden and unit-weight terms of qU.
            Dim Fqt As Double = BinaryResources.GetDouble(9)
            Dim Fgt As Double = BinaryResources.GetDouble(9)

            ' zee replaces B only in the three inclination factors; the shape and depth factors
            ' and the unit-weight term still use B, even for a circular footing.
            Dim zee As Double = B

            If CircularFoot Then zee = BinaryResources.GetDouble(8)  '//Multiplier For B in case of Circular Foot

            Dim thaRad As Double, teta As Double, Lp As Double
            Dim ShapeNo As Integer

            ' Inputs are written to the equation display rounded to GetInt(2) digits; the rounding
            ' affects only the text. equation is called without a null check, unlike erfunit, so
            ' it must be set.
            equation.Add_SimpleEqual(TextDecoder.Decode("", 61156),
                                     (""),
                                     Math.Round(B, BinaryResources.GetInt(2)),
                                     (CountryLookup.Project3D.GeneralInfo.pan & TextDecoder.Decode("", 59829)))
            equation.Add_SimpleEqual(TextDecoder.Decode("", 57481),
                                     (""),
                                     Math.Round(cc, BinaryResources.GetInt(2)),
                                     (CountryLookup.Project3D.GeneralInfo.pan & TextDecoder.Decode("", 57727)))
            equation.Add_SimpleEqual(GeometryHelpers.ConfigTextThirteen,
                                     (TextDecoder.Decode("", 61838)),
                                     Math.Round(PHG, BinaryResources.GetInt(2)),
                                     (TextDecoder.Decode("", 59729)))

            thaRad = GeometryHelpers.ToRadians(PSI)
            ' teta comes out in radians from Math.Atan: MAxial = 3, MLateral = 1 and LateObliq = 2
            ' give Atan(3/3) = Atan(1), about 0.785. A zero denominator gives pi/2 for a nonzero
            ' MAxial, or NaN when MAxial is also zero.
            teta = System.Math.Atan(System.Math.Abs(MAxial) / (System.Math.Abs(MLateral) + LateObliq))
            ' Lp is LateObliq times the tangent of the converted friction angle and is passed only
            ' to FOOT_Fci.
            Lp = LateObliq * System.Math.Tan(thaRad)

            equation.Add_FractionOneByTwo(GeometryHelpers.ConfigTextThirteen,
                                          (TextDecoder.Decode("", 57729)),
                                          (TextDecoder.Decode("", 61019)),
                                          (""),
                                          (""),
                                          (TextDecoder.Decode("", 59740)),
                                          (TextDecoder.Decode("", 57718)),
                                          (""),
                                          GeometryHelpers.ConfigTextSeven, (TextDecoder.Decode("", 61760)), (""), Math.Round(teta, BinaryResources.GetInt(2)), (TextDecoder.Decode("", 62980)))

            ShapeNo = shape

            equation.Add_SimpleText(TextDecoder.Decode("", 58529))

            ' Nc and Nq are computed first because the shape and depth factors take both as
            ' inputs. FOOT_Nq receives no equation, so it adds no display lines.
            Nc = FOOT_Nc(PSI, equation)
            Nq = FOOT_Nq(PSI)
            Ng = FOOT_Ng(ShapeNo, PSI, equation)

            equation.Add_SimpleText(TextDecoder.Decode("", 61229))

            Fcs = FOOT_Fcs(ShapeNo, B, cc, CircularFoot, PSI, Nq, Nc, equation)
            Fqs = FOOT_Fqs(ShapeNo, B, cc, CircularFoot, PSI, equation)
            Fgs = FOOT_Fgs(ShapeNo, B, cc, CircularFoot, PSI, equation)

            ' For a square base, the Fgs from FOOT_Fgs is replaced by a resource value. FOOT_Fgs
            ' has already run, so its display lines come before the override line.
            If IsBaseSquare Then
                Fgs = BinaryResources.GetDouble(111)
                equation.Add_SimpleEqual(TextDecoder.Decode("", 58518),
                                         (TextDecoder.Decode("", 58745)),
                                         (TextDecoder.Decode("", 58467)),
                                         (TextDecoder.Decode("", 63645)))
            End If

            equation.Add_SimpleText(TextDecoder.Decode("", 59670))

            Fcd = FOOT_Fcd(ShapeNo, B, Df, CircularFoot, PSI, Nq, Nc, equation)
            Fqd = FOOT_Fqd(ShapeNo, B, Df, PSI, equation)
            Fgd = FOOT_Fgd(ShapeNo, B, Df, PSI, equation)

            equation.Add_SimpleText(TextDecoder.Decode("", 63150))

            ' Fqi is computed before Fci because Fci takes it as an input.
            Fqi = FOOT_Fqi(ShapeNo, PHG, teta, zee, cc, MAxial, MLateral, LateObliq, equation)
            Fci = FOOT_Fci(ShapeNo, PHG, Fqi, Nq, PSI, Lp, MAxial, zee, cc, Nc, equation)
            Fgi = FOOT_Fgi(ShapeNo, PHG, PSI, zee, cc, teta, MAxial, MLateral, LateObliq, equation)

            ' Every log write is guarded, so erfunit may be Nothing, in which case only the
            ' equation display is produced.
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 61461))

            ' BaseTilt is compared exactly against the resource value, so any other value, however
            ' close, takes the tilt branch.
            If BaseTilt <> BinaryResources.GetDouble(8) Then

                If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 57437))

                ' Foot_bq and Foot_bg receive the friction angle after ToRadians, while BaseTilt
                ' is passed unchanged.
                Fqt = Foot_bq(BaseTilt, GeometryHelpers.ToRadians(PSI), equation)
                Fgt = Foot_bg(BaseTilt, GeometryHelpers.ToRadians(PSI), equation)

                If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 62398) & Math.Round(Fqt, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62572))
                If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 59554) & Math.Round(Fgt, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62572))

            Else

                ' Without tilt, Fqt and Fgt keep their starting values, and this branch only adds
                ' log and display lines.
                If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 59532))

                equation.Add_SimpleEqual(TextDecoder.Decode("", 61897), (TextDecoder.Decode("", 60727)), (TextDecoder.Decode("", 60664)), (TextDecoder.Decode("", 61650)))
                equation.Add_SimpleEqual((TextDecoder.Decode("", 61897)), (TextDecoder.Decode("", 58068)), (TextDecoder.Decode("", 60664)), (TextDecoder.Decode("", 61650)))
            End If

            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 61461))

            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 58328) & Math.Round(Nc, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 60811) & Math.Round(Fcs, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 62029) & Math.Round(Fcd, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 58607) & Math.Round(Fci, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 57769) & Math.Round(c, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 62441) & Math.Round(Nq, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 62275) & Math.Round(Overburden, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 57676) & Math.Round(Fqs, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 63262) & Math.Round(Fqd, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 60018) & Math.Round(Fqi, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 62178) & Math.Round(Ng, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 61445) & Math.Round(Gamma, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 59951) & Math.Round(B, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 60409) & Math.Round(Fgs, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 60537) & Math.Round(Fgd, BinaryResources.GetInt(2)))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 61119) & Math.Round(Fgi, BinaryResources.GetInt(2)))

            ' qU sums three terms. The first is c times Nc and its factors. The second is
            ' Overburden times Nq and its factors, including Fqt. The third is Gamma times B times
            ' Ng, a resource coefficient and its factors, including Fgt. The c used here is the
            ' same one logged above, while the shape factors received cc.
            qU = Nc * Fcs * Fcd * Fci * c +
                 Nq * Overburden * Fqs * Fqd * Fqi * Fqt +
                 Ng * BinaryResources.GetDouble(17) * Gamma * B * Fgs * Fgd * Fgi * Fgt

            equation.Add_SimpleEqual((TextDecoder.Decode("", 60727)),
                                     (TextDecoder.Decode("", 58418)),
                                     (TextDecoder.Decode("", 59830) & Math.Round(qU, BinaryResources.GetInt(2))),
                                     CountryLookup.Project3D.GeneralInfo.UnitName)

            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 61461))
            If erfunit IsNot Nothing Then erfunit.WriteMSG(TextDecoder.Decode("", 61044) & Math.Round(qU, BinaryResources.GetInt(2)))

            ' The returned qU is unrounded; only the displayed and logged copies are rounded.
            Return qU
        End Function

    End Class

End Module
