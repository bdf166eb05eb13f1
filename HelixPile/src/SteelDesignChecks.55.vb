' Computes a chain of coefficients from the section data in sec and section, the magnitude of Ned
' and the other inputs, and passes every intermediate value to the FractionBuilder rl as it goes.
' First come the ratio terms (Wxx, Wyy, Wp, Wy, npl, aLT) and the first correction term bLT. Next
' come the Cm factors, which take one of two forms depending on how the slenderness value dp
' returned by EC7_LateralTorsional_Lamda0 compares with a computed limit. Then come the correction
' terms cLT, dLT and eLT and four coefficients (Cxx, Cyy, Cxy, Cyx), each floored by a
' section-ratio minimum. Finally the range that numberofwebs falls in decides how four products
' are formed and written back through the ByRef parameters Mxc, Sy, Sx and Leff. Every numeric
' constant inside the formulas comes from BinaryResources.GetDouble and every label from
' TextDecoder, and Round is applied only to values sent to rl, so later steps always use unrounded
' values.
Imports System.Math

Partial Module SteelDesignChecks
    Partial Class BeamChecker
        ''' <summary>
        ''' Results leave through ByRef parameters: dp is replaced by the value from
        ''' EC7_LateralTorsional_Lamda0, and Mxc, Sy, Sx and Leff are assigned inside the final
        ''' Select Case. Within this method the other parameters are only read, and Mxc is never
        ''' read before it is written. Mxed, Myed, hw, len, Ncr, C_prime, bp, Sxx, Syy, Zxx and Zyy
        ''' all appear as divisors, so a zero among them yields an infinite or NaN Double rather
        ''' than an exception, and that value then flows into the report and the outputs.
        ''' </summary>
        Private Function EC7_Interaction_Factor_Kii_Method1(ByRef sec As SteelBeamXml.SteelBeamSection, ByRef section As SteelBeamXml.BeamCheckData, ByRef numberofwebs As Integer, ByRef Fyb As Double,
                ByRef member As ProjectInfoHelper.ProjectInfo2, ByRef Ned As Double, ByRef Mxed As Double, ByRef Myed As Double, ByRef hw As Double,
                ByRef len As Double, ByRef k1 As Double, ByRef k2 As Double, ByRef Ncr As Double, ByRef Lamda_d As Double,
                ByRef Mx_cr As Double, ByRef My_cr As Double, ByRef C As Double, ByRef C_prime As Double,
                ByRef bp As Double, ByRef dp As Double, ByRef bw As Double, ByRef Myc As Double, ByRef Mxc As Double,
                ByRef Leff As Double, ByRef Sx As Double, ByRef Sy As Double, ByRef rl As FormulaFormatting.FractionBuilder) As Double

            rl.Add_SimpleText(TextDecoder.Decode("", 59930))

            Dim Ned_t As Double
            ' Only the magnitude of Ned is used from here on, because Ned is read nowhere else.
            ' Ned = -250 and Ned = 250 both give Ned_t = 250, so the sign never changes any
            ' coefficient. Ned_t is also what is passed to EC7_LateralTorsional_Lamda0.
            Ned_t = Abs(Ned)
            ' bs and hs only feed the two display lines that follow. The later formulas read
            ' section.FlexuralCapacity and section.ShearCapacity directly, so changing bs or hs
            ' here would alter the report but no computed result.
            Dim bs = section.FlexuralCapacity
            Dim hs = section.ShearCapacity
            rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 58933), Round(bs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58574))
            rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 63192), Round(hs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58574))

            ' abs_max is the larger of bw and Myc, e.g. bw = 0.4 and Myc = 0.7 gives 0.7. This is
            ' the only place bw enters the calculation, and abs_max then appears in Cxx, Cyy, Cxy
            ' and Cyx.
            Dim abs_max = Max(bw, Myc)
            rl.Add_TwoParameterMaxComma(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 57665), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62396), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59584), Round(abs_max, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63060))

            Dim Wxx, Wyy As Double
            ' Wxx and Wyy are the Zxx/Sxx and Zyy/Syy ratios capped above by GetDouble(83), e.g.
            ' Zxx = 1.14 and Sxx = 1.0 gives 1.14 unless the cap is smaller. If Sxx is zero and
            ' Zxx is positive, the ratio is infinite and the cap is returned. Both values later
            ' serve as multipliers and as divisors, and their ratio goes under the square roots in
            ' Cyy_min, Cxy_min, Sy and Sx.
            Wxx = Min(sec.Zxx / sec.Sxx, BinaryResources.GetDouble(83))
            Wyy = Min(sec.Zyy / sec.Syy, BinaryResources.GetDouble(83))

            rl.Add_OperatorTwoParameterFractionCommaValue(TextDecoder.Decode("", 61697), TextDecoder.Decode("", 62396), TextDecoder.Decode("", 59486), TextDecoder.Decode("", 62647), TextDecoder.Decode("", 58359), TextDecoder.Decode("", 62647), TextDecoder.Decode("", 58357), TextDecoder.Decode("", 60567), Round(Wxx, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))
            rl.Add_OperatorTwoParameterFractionCommaValue(TextDecoder.Decode("", 61697), TextDecoder.Decode("", 59584), TextDecoder.Decode("", 59486), TextDecoder.Decode("", 62647), TextDecoder.Decode("", 61757), TextDecoder.Decode("", 62647), TextDecoder.Decode("", 57948), TextDecoder.Decode("", 60567), Round(Wyy, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))

            ' Two groups of label arrays are passed together to every Add_FractionGeneric call:
            ' Ar, AL, Az and AP, and AS1 to AS4. New string arrays start with every slot Nothing,
            ' so any slot a block does not assign reaches rl as Nothing.
            Dim Ar(BinaryResources.GetInt(2) - 1), AL(BinaryResources.GetInt(2) - 1), Az(BinaryResources.GetInt(2) - 1), AP(BinaryResources.GetInt(2) - 1) As String
            Dim AS1(BinaryResources.GetInt(15) - 1), AS2(BinaryResources.GetInt(15) - 1), AS3(BinaryResources.GetInt(15) - 1), AS4(BinaryResources.GetInt(15) - 1) As String

            AP(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59519)
            AP(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61057)

            AS4(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59519)
            AS4(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61057)

            Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57408)
            Ar(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60725)
            AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61191)
            Ar(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60725)
            AL(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57471)

            AS1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57408)
            AS1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59337)
            AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62396)
            AS1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60725)
            AS2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61191)
            AS1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60725)
            AS2(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 57471)

            Dim Wp, Wy As Double

            ' Wp = (GetDouble(9) - Ned_t/Mxed) / (GetDouble(9) - k1*Ned_t/Mxed). With Ned = 0 both
            ' brackets equal GetDouble(9), so Wp is exactly 1 for any non-zero value of that
            ' constant, whatever k1 is. If the denominator bracket reaches zero, Wp becomes
            ' infinite or NaN.
            Wp = (BinaryResources.GetDouble(9) - Ned_t / Mxed) / (BinaryResources.GetDouble(9) - k1 * Ned_t / Mxed)

            rl.Add_FractionGeneric(GeometryHelpers.ConfigTextFifteen, TextDecoder.Decode("", 62396), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(Wp, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))

            ' Wy has the same form as Wp but uses k2 and Myed, so with Ned = 0 it is likewise
            ' exactly 1.
            Wy = (BinaryResources.GetDouble(9) - Ned_t / Myed) / (BinaryResources.GetDouble(9) - k2 * Ned_t / Myed)

            ' The Wy fraction reuses the arrays filled for Wp and swaps only these three entries.
            ' Any label added to the Wp block will therefore also show up in the Wy line.
            AL(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60033)
            AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57505)
            AS2(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60033)
            rl.Add_FractionGeneric(GeometryHelpers.ConfigTextFifteen, TextDecoder.Decode("", 59584), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(Wy, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))

            Dim npl As Double
            ' npl = Ned_t / (len / Lamda_d), which equals Ned_t * Lamda_d / len; e.g. Ned_t = 200,
            ' len = 4 and Lamda_d = 2 gives 200 / 2 = 100. npl multiplies the main bracket of all
            ' four C coefficients, so a zero Ned removes that bracket from each of them.
            npl = Ned_t / (len / Lamda_d)
            rl.Add_FractionOneByTwo(TextDecoder.Decode("", 63225), TextDecoder.Decode("", 58882), TextDecoder.Decode("", 60725), TextDecoder.Decode("", 61191), "", TextDecoder.Decode("", 60725), TextDecoder.Decode("", 60733), "", TextDecoder.Decode("", 61057) & GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61320), "", Round(npl, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))

            Dim aLT As Double
            ' aLT = Max(GetDouble(9) - J/Ixx, GetDouble(8)), so however large J is relative to
            ' Ixx, aLT never drops below GetDouble(8). It scales bLT, cLT, dLT and eLT, and in the
            ' second Cm branch it also scales both Cmx and CmLT.
            aLT = Max(BinaryResources.GetDouble(9) - sec.J / sec.Ixx, BinaryResources.GetDouble(8))
            rl.Add_TwoParameterMaxComma(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59454), TextDecoder.Decode("", 60343), TextDecoder.Decode("", 63465), TextDecoder.Decode("", 59948), "", Round(aLT, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))

            Dim bLT As Double
            ' bLT uses dp as the caller passed it, because dp is overwritten by the call to
            ' EC7_LateralTorsional_Lamda0 further down. cLT, dLT and eLT all use the new value, so
            ' moving this line after that call would change bLT and, through it, Cxx and Mxc.
            bLT = BinaryResources.GetDouble(17) * aLT * dp ^ BinaryResources.GetDouble(11) * (My_cr * C / (Ncr * C_prime * bp))

            ' ReDim without Preserve discards the earlier labels. Each fraction block resizes the
            ' arrays to cover the slots it fills before assigning them, and any index past the new
            ' upper bound would throw IndexOutOfRangeException.
            ReDim Ar(BinaryResources.GetInt(15) - 1), AL(BinaryResources.GetInt(15) - 1), Az(BinaryResources.GetInt(15) - 1), AP(BinaryResources.GetInt(15) - 1)
            ReDim AS1(BinaryResources.GetInt(2) - 1), AS2(BinaryResources.GetInt(2) - 1), AS3(BinaryResources.GetInt(2) - 1), AS4(BinaryResources.GetInt(2) - 1)
            Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58874) & GeometryHelpers.ConfigTextSeven
            AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59454)
            Ar(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
            AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59948)
            Az(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63497)
            Ar(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62650)
            AL(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59055)
            Ar(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62650)
            AL(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63103)
            AS1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59337)
            AS2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59454)
            AS1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62650)
            AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61897)
            AS1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62650)
            AS2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63520)
            rl.Add_FractionGeneric(GeometryHelpers.CaptionText, TextDecoder.Decode("", 59454), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(bLT, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))

            ' Cmx first takes section.Eccentricity and is displayed, but both branches of the
            ' slenderness test below reassign it, so this value reaches only the report.
            ' Lamda0_lim reads section.Eccentricity directly rather than through Cmx.
            Dim Cmx, Cmy, CmLT As Double
            Cmx = section.Eccentricity
            rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 62976), Round(Cmx, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58736))

            ' dp is a ByRef parameter, so the caller also sees this returned value once the method
            ' ends. The call receives Ned_t rather than the signed Ned, and it receives the same
            ' rl, so any lines it adds fall between the Cmx line and the limit line.
            dp = EC7_LateralTorsional_Lamda0(sec, Fyb, section, numberofwebs, member, Ned_t, rl)

            Dim Lamda0_lim As Double
            ' Lamda0_lim = GetDouble(82) * Sqrt(section.Eccentricity) * ((GetDouble(9) -
            ' Ned_t/Myed) * (GetDouble(9) - Ned_t/hw))^GetDouble(1). A negative Eccentricity makes
            ' Sqrt return NaN, and dp <= NaN is False, which sends control into the Else branch.
            ' The same bracket product appears again in the CmLT denominator.
            Lamda0_lim = BinaryResources.GetDouble(82) * Sqrt(section.Eccentricity) * ((BinaryResources.GetDouble(9) - Ned_t / Myed) * (BinaryResources.GetDouble(9) - Ned_t / hw)) ^ BinaryResources.GetDouble(1)
            rl.Add_SimpleEqual(TextDecoder.Decode("", 61136) & GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 57843), TextDecoder.Decode("", 59561) & Round(Lamda0_lim, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58806))

            ' This test decides how Cmx, Cmy and CmLT are formed; a dp exactly equal to the limit
            ' takes the first branch. In the first branch all three come straight from section and
            ' the constant GetDouble(9). In the second, Cmx is blended using eps_x and aLT, and
            ' CmLT is derived from Cmx and then floored.
            If dp <= Lamda0_lim Then
                rl.Add_SimpleText(GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59194) & Round(dp, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59040) & GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59927))
                Cmx = section.FlexuralCapacity
                Cmy = section.ShearCapacity
                CmLT = BinaryResources.GetDouble(9)
                rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 62976), Round(Cmx, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60279))
                rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 62189), Round(Cmy, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63112))
                rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 63020), Round(CmLT, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63060))
            Else
                rl.Add_SimpleText(GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59194) & Round(dp, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61229) & GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 59927))
                Dim eps_x As Double
                ' eps_x = My_cr / Ned_t * A / Sxx, evaluated left to right; e.g. My_cr = 300,
                ' Ned_t = 150, A = 20 and Sxx = 400 gives 2 * 20 / 400 = 0.1. If this branch runs
                ' with Ned_t = 0, eps_x is infinite and the Cmx expression below evaluates to NaN.
                ' eps_x is displayed with GetInt(15) decimals rather than GetInt(2).
                eps_x = My_cr / Ned_t * sec.A / sec.Sxx
                rl.Add_FractionTwoByTwo(GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("", 62396), TextDecoder.Decode("", 62650), TextDecoder.Decode("", 59055), "", TextDecoder.Decode("", 61931), "", "", TextDecoder.Decode("", 60725), TextDecoder.Decode("", 61191), "", TextDecoder.Decode("", 62647), TextDecoder.Decode("", 58357), "", Round(eps_x, BinaryResources.GetInt(15)), TextDecoder.Decode("", 58806))
                ' Cmx = F + (GetDouble(9) - F) * s / (GetDouble(9) + s), where F =
                ' section.FlexuralCapacity and s = Sqrt(eps_x) * aLT. When s = 0, Cmx = F, and as
                ' s grows Cmx moves toward GetDouble(9), so for positive s and constant it lies
                ' between the two. A negative eps_x makes Sqrt return NaN.
                Cmx = section.FlexuralCapacity + (BinaryResources.GetDouble(9) - section.FlexuralCapacity) * Sqrt(eps_x) * aLT / (BinaryResources.GetDouble(9) + Sqrt(eps_x) * aLT)
                rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 62976), TextDecoder.Decode("", 57579) & GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 61289) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58405) & GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 61289) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59926) & Round(Cmx, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60252))
                ' Cmy is section.ShearCapacity on both paths; only Cmx and CmLT depend on the
                ' branch taken.
                Cmy = section.ShearCapacity
                rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 62189), Round(Cmy, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63112))
                ' CmLT = Cmx^GetDouble(11) * aLT / Sqrt((GetDouble(9) - Ned_t/Myed) *
                ' (GetDouble(9) - Ned_t/hw)), reusing the bracket product from Lamda0_lim. If that
                ' product is negative, Sqrt returns NaN, and Math.Max then also returns NaN, so
                ' the floor on the next step does not replace it.
                CmLT = Cmx ^ BinaryResources.GetDouble(11) * aLT / Sqrt((BinaryResources.GetDouble(9) - Ned_t / Myed) * (BinaryResources.GetDouble(9) - Ned_t / hw))
                rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 63020), TextDecoder.Decode("", 60511) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 61915) & Round(CmLT, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60252))
                ' For any non-NaN result, this floor makes CmLT at least GetDouble(9), the value
                ' the first branch assigns outright, so CmLT never falls below that constant on
                ' either path.
                CmLT = Max(CmLT, BinaryResources.GetDouble(9))
                rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 63020), Round(CmLT, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59572))
            End If

            Dim Cxx As Double
            ' Cxx = GetDouble(9) + (Wxx - GetDouble(9)) * (B * npl - bLT), where B = GetDouble(11)
            ' - GetDouble(230)/Wxx * Cmx^GetDouble(11) * (abs_max + abs_max^GetDouble(11)). If Wxx
            ' equals GetDouble(9), the correction vanishes and Cxx equals that constant before
            ' flooring. With Ned = 0 (so npl = 0), Cxx = GetDouble(9) - (Wxx - GetDouble(9)) *
            ' bLT.
            Cxx = BinaryResources.GetDouble(9) + (Wxx - BinaryResources.GetDouble(9)) * ((BinaryResources.GetDouble(11) - BinaryResources.GetDouble(230) / Wxx * Cmx ^ BinaryResources.GetDouble(11) * abs_max - BinaryResources.GetDouble(230) / Wxx * Cmx ^ BinaryResources.GetDouble(11) * abs_max ^ BinaryResources.GetDouble(11)) * npl - bLT)
            rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 63465), TextDecoder.Decode("", 60651) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62176) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61329) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 63733) & Round(Cxx, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63496))
            ' Cxx is floored at Sxx/Zxx, the inverse of the ratio that gave Wxx before its cap;
            ' e.g. Zxx = 1.14 and Sxx = 1.0 floors Cxx at about 0.877. The display line above
            ' shows the unfloored value and the next one shows the final value.
            Cxx = Max(Cxx, sec.Sxx / sec.Zxx)
            rl.Add_TwoParameterMaxComma(TextDecoder.Decode("", 61847), TextDecoder.Decode("", 63465), TextDecoder.Decode("", 62950), TextDecoder.Decode("", 63465), TextDecoder.Decode("", 61527), "", Round(Cxx, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))

            Dim cLT As Double
            ' cLT = GetDouble(85) * aLT * dp^GetDouble(11) / (GetDouble(60) + Myc^GetDouble(15)) *
            ' My_cr / (Cmx * Ncr * C_prime). It uses the branch-dependent Cmx and the dp returned
            ' by EC7_LateralTorsional_Lamda0, so it must stay after both. A zero Cmx, Ncr or
            ' C_prime makes cLT infinite or NaN.
            cLT = BinaryResources.GetDouble(85) * aLT * dp ^ BinaryResources.GetDouble(11) / (BinaryResources.GetDouble(60) + Myc ^ BinaryResources.GetDouble(15)) * (My_cr / (Cmx * Ncr * C_prime))
            ReDim Ar(BinaryResources.GetInt(2) - 1), AL(BinaryResources.GetInt(2) - 1), Az(BinaryResources.GetInt(2) - 1), AP(BinaryResources.GetInt(2) - 1)
            ReDim AS1(BinaryResources.GetInt(15) - 1), AS2(BinaryResources.GetInt(15) - 1), AS3(BinaryResources.GetInt(15) - 1), AS4(BinaryResources.GetInt(15) - 1)
            Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58040) & GeometryHelpers.ConfigTextSeven
            AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59454)
            Ar(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
            AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59948)
            Az(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63497)
            Ar(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62650)
            AL(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59055)
            AS1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61005) & GeometryHelpers.ConfigTextOne
            AS2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59584)
            AS3(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58818)
            AS1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63117)
            AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62976)
            AS1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59337)
            AS2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59454)
            AS1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62650)
            AS2(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61181)
            rl.Add_FractionGeneric(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 59454), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(cLT, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))

            Dim Cyy As Double
            ' Cyy follows the Cxx shape on the minor axis with Wyy and Cmy. Its bracket holds a
            ' single subtracted term, GetDouble(368) * Cmy^GetDouble(11) * abs_max^GetDouble(11) /
            ' Wyy^GetDouble(60), and cLT is subtracted after the npl product.
            Cyy = BinaryResources.GetDouble(9) + (Wyy - BinaryResources.GetDouble(9)) * ((BinaryResources.GetDouble(11) - BinaryResources.GetDouble(368) * Cmy ^ BinaryResources.GetDouble(11) * abs_max ^ BinaryResources.GetDouble(11) / Wyy ^ BinaryResources.GetDouble(60)) * npl - cLT)
            rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 62712), TextDecoder.Decode("", 60244) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60507) & Round(Cyy, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))
            Dim Cyy_min As Double
            ' Cyy_min = GetDouble(111) * Sqrt(Wxx/Wyy) * Syy/Zyy. The floor is applied before the
            ' fraction below is added, so that fraction and the line after it show the floored
            ' Cyy, while the line above shows the unfloored value.
            Cyy_min = BinaryResources.GetDouble(111) * Sqrt(Wxx / Wyy) * (sec.Syy / sec.Zyy)
            Cyy = Max(Cyy, Cyy_min)
            ReDim Ar(BinaryResources.GetInt(2) - 1), AL(BinaryResources.GetInt(2) - 1), Az(BinaryResources.GetInt(2) - 1), AP(BinaryResources.GetInt(2) - 1)
            ReDim AS1(BinaryResources.GetInt(3) - 1), AS2(BinaryResources.GetInt(3) - 1), AS3(BinaryResources.GetInt(3) - 1), AS4(BinaryResources.GetInt(3) - 1)
            Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61345)
            AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62396)
            Az(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59643)
            Ar(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62647)
            AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57948)
            AS1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61697)
            AS2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59584)
            AS3(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59643)
            AS1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62647)
            AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58045)
            rl.Add_FractionGeneric(TextDecoder.Decode("", 60171), TextDecoder.Decode("", 62712), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(Cyy, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))
            rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 62712), Round(Cyy, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63060))

            Dim dLT As Double
            ' dLT has the cLT structure with different constants: GetDouble(11) replaces
            ' GetDouble(85) and GetDouble(16) replaces GetDouble(60). It raises dp only to the
            ' first power and adds a factor C / (Cmy * bp), so a zero Cmy or bp also makes it
            ' infinite or NaN.
            dLT = BinaryResources.GetDouble(11) * aLT * (dp / (BinaryResources.GetDouble(16) + Myc ^ BinaryResources.GetDouble(15))) * (My_cr / (Cmx * Ncr * C_prime)) * (C / (Cmy * bp))
            ReDim Ar(BinaryResources.GetInt(15) - 1), AL(BinaryResources.GetInt(15) - 1), Az(BinaryResources.GetInt(15) - 1), AP(BinaryResources.GetInt(15) - 1)
            ' This fraction fills AS slots up to index GetInt(16), which is why the AS arrays here
            ' are sized from GetInt(17). Adding a label at a higher index would need a matching
            ' change to this ReDim.
            ReDim AS1(BinaryResources.GetInt(17) - 1), AS2(BinaryResources.GetInt(17) - 1), AS3(BinaryResources.GetInt(17) - 1), AS4(BinaryResources.GetInt(17) - 1)
            Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59656) & GeometryHelpers.ConfigTextSeven
            AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59454)
            Ar(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
            AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59948)
            Ar(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62650)
            AL(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59055)
            Ar(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62650)
            AL(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63103)
            AS1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58000) & GeometryHelpers.ConfigTextOne
            AS2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59584)
            AS3(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58818)
            AS1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63117)
            AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62976)
            AS1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59337)
            AS2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59454)
            AS1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62650)
            AS2(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61325)
            AS1(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62950)
            AS2(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62189)
            AS1(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 62650)
            AS2(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 61181)
            rl.Add_FractionGeneric(TextDecoder.Decode("", 61267), TextDecoder.Decode("", 59454), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(dLT, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))

            Dim Cxy As Double
            ' Cxy repeats the Cyy form on the major axis: Wxx and Cmx replace Wyy and Cmy, and dLT
            ' is subtracted after the npl product. As with Cxx, a Wxx equal to GetDouble(9)
            ' reduces Cxy to that constant before flooring.
            Cxy = BinaryResources.GetDouble(9) + (Wxx - BinaryResources.GetDouble(9)) * ((BinaryResources.GetDouble(11) - BinaryResources.GetDouble(368) * Cmx ^ BinaryResources.GetDouble(11) * abs_max ^ BinaryResources.GetDouble(11) / Wxx ^ BinaryResources.GetDouble(60)) * npl - dLT)
            rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 61263), TextDecoder.Decode("", 59370) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58094) & Round(Cxy, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))
            Dim Cxy_min As Double
            ' Cxy_min uses GetDouble(111) * Sqrt(Wxx/Wyy) like Cyy_min, but with Sxx/Zxx. Unlike
            ' Cyy, the floor is applied only after the fraction line is added, so that line shows
            ' the unfloored Cxy and only the SimpleEqual after the Max shows the floored value.
            Cxy_min = BinaryResources.GetDouble(111) * Sqrt(Wxx / Wyy) * (sec.Sxx / sec.Zxx)
            ReDim Ar(BinaryResources.GetInt(2) - 1), AL(BinaryResources.GetInt(2) - 1), Az(BinaryResources.GetInt(2) - 1), AP(BinaryResources.GetInt(2) - 1)
            ReDim AS1(BinaryResources.GetInt(3) - 1), AS2(BinaryResources.GetInt(3) - 1), AS3(BinaryResources.GetInt(3) - 1), AS4(BinaryResources.GetInt(3) - 1)
            Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61345)
            AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62396)
            Az(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59643)
            Ar(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62647)
            AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58357)
            AS1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61697)
            AS2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59584)
            AS3(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59643)
            AS1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62647)
            AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58359)
            rl.Add_FractionGeneric(TextDecoder.Decode("", 60171), TextDecoder.Decode("", 61263), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(Cxy, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))
            Cxy = Max(Cxy, Cxy_min)
            rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 61263), Round(Cxy, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63060))

            Dim eLT As Double
            ' eLT has the dLT structure without the C / (Cmy * bp) factor and with GetDouble(475)
            ' as its leading multiplier. It shares the denominator constant GetDouble(16) with dLT
            ' and uses the same dp and Cmx.
            eLT = BinaryResources.GetDouble(475) * aLT * dp / (BinaryResources.GetDouble(16) + Myc ^ BinaryResources.GetDouble(15)) * (My_cr / (Cmx * Ncr * C_prime))
            ReDim Ar(BinaryResources.GetInt(2) - 1), AL(BinaryResources.GetInt(2) - 1), Az(BinaryResources.GetInt(2) - 1), AP(BinaryResources.GetInt(2) - 1)
            ReDim AS1(BinaryResources.GetInt(16) - 1), AS2(BinaryResources.GetInt(16) - 1), AS3(BinaryResources.GetInt(16) - 1), AS4(BinaryResources.GetInt(16) - 1)
            Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59573) & GeometryHelpers.ConfigTextSeven
            AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59454)
            Ar(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
            AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59948)
            Ar(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62650)
            AL(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59055)
            AS1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58000) & GeometryHelpers.ConfigTextOne
            AS2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59584)
            AS3(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58818)
            AS1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63117)
            AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62976)
            AS1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59337)
            AS2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59454)
            AS1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62650)
            AS2(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61325)
            AS1(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62950)
            AS2(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62189)
            rl.Add_FractionGeneric(TextDecoder.Decode("", 62163), TextDecoder.Decode("", 59454), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(eLT, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))

            Dim Cyx As Double
            ' Cyx is grouped differently from Cxx: here eLT is subtracted inside the bracket, and
            ' the whole bracket is then multiplied by npl. With Ned = 0 and finite terms, npl = 0
            ' and Cyx reduces to GetDouble(9) whatever eLT is. The floor Syy/Zyy is applied on the
            ' following step.
            Cyx = BinaryResources.GetDouble(9) + (Wyy - BinaryResources.GetDouble(9)) * (BinaryResources.GetDouble(11) - BinaryResources.GetDouble(230) / Wyy * Cmy ^ BinaryResources.GetDouble(11) * abs_max - BinaryResources.GetDouble(230) / Wyy * Cmy ^ BinaryResources.GetDouble(11) * abs_max ^ BinaryResources.GetDouble(11) - eLT) * npl
            rl.Add_SimpleEqual(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 63292), TextDecoder.Decode("", 59718) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60063) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59173) & Round(Cyx, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58007))
            Cyx = Max(Cyx, sec.Syy / sec.Zyy)
            rl.Add_TwoParameterMaxComma(TextDecoder.Decode("", 62950), TextDecoder.Decode("", 63292), TextDecoder.Decode("", 62950), TextDecoder.Decode("", 63292), TextDecoder.Decode("", 63311), "", Round(Cyx, BinaryResources.GetInt(2)), "")

            ' numberofwebs selects how the four outputs are formed. The first range divides by the
            ' floored Cxx, Cyy, Cxy and Cyx, and scales Sy and Sx by GetDouble(111) and a
            ' square-root W ratio. The second range leaves out those divisions and scalings. A
            ' value outside both ranges assigns nothing, so Mxc, Sy, Sx and Leff keep whatever the
            ' caller passed in.
            Select Case numberofwebs
                Case BinaryResources.GetInt(0) To BinaryResources.GetInt(0) + BinaryResources.GetInt(0)
                    ' Mxc = Cmx * CmLT * Wp / (GetDouble(9) - Ned_t/Mxed) * GetDouble(9) / Cxx,
                    ' evaluated left to right. Cxx is the divisor here, so its floor at Sxx/Zxx is
                    ' what keeps it away from zero whenever that ratio is positive.
                    Mxc = Cmx * CmLT * Wp / (BinaryResources.GetDouble(9) - Ned_t / Mxed) * BinaryResources.GetDouble(9) / Cxx
                    ReDim Ar(BinaryResources.GetInt(2) - 1), AL(BinaryResources.GetInt(2) - 1), Az(BinaryResources.GetInt(2) - 1), AP(BinaryResources.GetInt(2) - 1)
                    ReDim AS1(BinaryResources.GetInt(15) - 1), AS2(BinaryResources.GetInt(15) - 1), AS3(BinaryResources.GetInt(15) - 1), AS4(BinaryResources.GetInt(15) - 1)
                    Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62950)
                    AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62976)
                    Ar(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62950)
                    AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63020)
                    Ar(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63060) & GeometryHelpers.ConfigTextFifteen
                    AL(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62396)
                    AS1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62950)
                    AS2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63465)
                    AS1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59740)
                    AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61191)
                    AS1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57479)
                    AS2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57471)
                    AS1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60772)
                    rl.Add_FractionGeneric(TextDecoder.Decode("", 58940), TextDecoder.Decode("", 63465), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(Mxc, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58287))

                    ' Sy pairs Cmy (without CmLT) with Wp and the Myed bracket, and divides by
                    ' Cyy. It is then scaled by GetDouble(111) * Sqrt(Wyy/Wxx), the inverse of the
                    ' square-root ratio used in Cyy_min.
                    Sy = Cmy * Wp / (BinaryResources.GetDouble(9) - Ned_t / Myed) * (BinaryResources.GetDouble(9) / Cyy) * BinaryResources.GetDouble(111) * Sqrt(Wyy / Wxx)
                    ReDim Ar(BinaryResources.GetInt(2) - 1), AL(BinaryResources.GetInt(2) - 1), Az(BinaryResources.GetInt(2) - 1), AP(BinaryResources.GetInt(2) - 1)
                    ReDim AS1(BinaryResources.GetInt(16) - 1), AS2(BinaryResources.GetInt(16) - 1), AS3(BinaryResources.GetInt(16) - 1), AS4(BinaryResources.GetInt(16) - 1)
                    Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59826)
                    AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62189)
                    Ar(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFifteen
                    AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62396)
                    Ar(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61697)
                    AL(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59584)
                    Az(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59643)
                    AS1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62950)
                    AS2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62712)
                    AS1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59740)
                    AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61191)
                    AS1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57479)
                    AS2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60033)
                    AS1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60772)
                    AS1(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61697)
                    AS2(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62396)
                    AS3(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59643)
                    rl.Add_FractionGeneric(TextDecoder.Decode("", 58940), TextDecoder.Decode("", 62712), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(Sy, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58287))

                    ' Sx pairs Cmx * CmLT with Wy and the Mxed bracket, and divides by the floored
                    ' Cxy. It is then scaled by GetDouble(111) * Sqrt(Wxx/Wyy), so Mxc uses Wp
                    ' while Sx uses Wy.
                    Sx = Cmx * CmLT * Wy / (BinaryResources.GetDouble(9) - Ned_t / Mxed) * (BinaryResources.GetDouble(9) / Cxy) * BinaryResources.GetDouble(111) * Sqrt(Wxx / Wyy)
                    ReDim Ar(BinaryResources.GetInt(15) - 1), AL(BinaryResources.GetInt(15) - 1), Az(BinaryResources.GetInt(15) - 1), AP(BinaryResources.GetInt(15) - 1)
                    ReDim AS1(BinaryResources.GetInt(16) - 1), AS2(BinaryResources.GetInt(16) - 1), AS3(BinaryResources.GetInt(16) - 1), AS4(BinaryResources.GetInt(16) - 1)
                    Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59826)
                    AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62976)
                    Ar(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62950)
                    AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63020)
                    Ar(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextFifteen
                    AL(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62396)
                    Ar(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61697)
                    AL(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62396)
                    Az(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59643)
                    AS1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62950)
                    AS2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62712)
                    AS1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59740)
                    AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61191)
                    AS1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57479)
                    AS2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57471)
                    AS1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60772)
                    AS1(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61697)
                    AS2(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59584)
                    AS3(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59643)
                    rl.Add_FractionGeneric(TextDecoder.Decode("", 58940), TextDecoder.Decode("", 61263), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(Sx, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58287))

                    ' Leff pairs Cmy with Wy and the Myed bracket and divides by the floored Cyx,
                    ' with no square-root scaling. Whatever Leff the caller passed is replaced.
                    Leff = Cmy * Wy / (BinaryResources.GetDouble(9) - Ned_t / Myed) * (BinaryResources.GetDouble(9) / Cyx)
                    ReDim Ar(BinaryResources.GetInt(3) - 1), AL(BinaryResources.GetInt(3) - 1), Az(BinaryResources.GetInt(3) - 1), AP(BinaryResources.GetInt(3) - 1)
                    ReDim AS1(BinaryResources.GetInt(15) - 1), AS2(BinaryResources.GetInt(15) - 1), AS3(BinaryResources.GetInt(15) - 1), AS4(BinaryResources.GetInt(15) - 1)
                    Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62950)
                    AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62189)
                    Ar(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFifteen
                    AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57505)
                    AS1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62950)
                    AS2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63292)
                    AS1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59740)
                    AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61191)
                    AS1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57479)
                    AS2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60033)
                    AS1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60772)
                    rl.Add_FractionGeneric(TextDecoder.Decode("", 58940), TextDecoder.Decode("", 63292), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(Leff, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58287))

                Case BinaryResources.GetInt(2) To BinaryResources.GetInt(2) + BinaryResources.GetInt(0)
                    ' These are the same products as in the first range without the division by
                    ' Cxx. On this path Cxx, Cyy, Cxy and Cyx still appear in the report but
                    ' affect no output.
                    Mxc = Cmx * CmLT * Wp / (BinaryResources.GetDouble(9) - Ned_t / Mxed)
                    ReDim Ar(BinaryResources.GetInt(2) - 1), AL(BinaryResources.GetInt(2) - 1), Az(BinaryResources.GetInt(2) - 1), AP(BinaryResources.GetInt(2) - 1)
                    ReDim AS1(BinaryResources.GetInt(3) - 1), AS2(BinaryResources.GetInt(3) - 1), AS3(BinaryResources.GetInt(3) - 1), AS4(BinaryResources.GetInt(3) - 1)
                    Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62950)
                    AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62976)
                    Ar(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62950)
                    AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63020)
                    Ar(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextFifteen
                    AL(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62396)
                    AS1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60935)
                    AS2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61191)
                    AS1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57479)
                    AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57471)
                    rl.Add_FractionGeneric(TextDecoder.Decode("", 58940), TextDecoder.Decode("", 63465), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(Mxc, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58287))

                    Sy = Cmy * Wp / (BinaryResources.GetDouble(9) - Ned_t / Myed)
                    ' Only Ar, AL, Az and AP are resized here. AS1 to AS4 keep the labels set in
                    ' the Mxc block, with one AS2 entry replaced, so any edit to the Mxc block's
                    ' AS labels also changes this line.
                    ReDim Ar(BinaryResources.GetInt(3) - 1), AL(BinaryResources.GetInt(3) - 1), Az(BinaryResources.GetInt(3) - 1), AP(BinaryResources.GetInt(3) - 1)
                    Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62950)
                    AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62976)
                    Ar(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFifteen
                    AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62396)
                    AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60033)
                    rl.Add_FractionGeneric(TextDecoder.Decode("", 58940), TextDecoder.Decode("", 62712), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(Sy, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58287))

                    Sx = Cmx * CmLT * Wy / (BinaryResources.GetDouble(9) - Ned_t / Mxed)
                    ' Ar at index GetInt(1) is not assigned in this block, so that slot stays
                    ' Nothing after the ReDim.
                    ReDim Ar(BinaryResources.GetInt(2) - 1), AL(BinaryResources.GetInt(2) - 1), Az(BinaryResources.GetInt(2) - 1), AP(BinaryResources.GetInt(2) - 1)
                    ReDim AS1(BinaryResources.GetInt(3) - 1), AS2(BinaryResources.GetInt(3) - 1), AS3(BinaryResources.GetInt(3) - 1), AS4(BinaryResources.GetInt(3) - 1)
                    AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62976)
                    Ar(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62950)
                    AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63020)
                    Ar(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextFifteen
                    AL(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57505)
                    AS1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60935)
                    AS2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61191)
                    AS1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57479)
                    AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57471)
                    rl.Add_FractionGeneric(TextDecoder.Decode("", 58940), TextDecoder.Decode("", 61263), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(Sx, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58287))

                    Leff = Cmy * Wy / (BinaryResources.GetDouble(9) - Ned_t / Myed)
                    ' As with Sy, only the Ar group is resized. The AS arrays still carry the
                    ' labels from the Sx block, with one AS2 entry replaced before the Leff
                    ' fraction is added.
                    ReDim Ar(BinaryResources.GetInt(3) - 1), AL(BinaryResources.GetInt(3) - 1), Az(BinaryResources.GetInt(3) - 1), AP(BinaryResources.GetInt(3) - 1)
                    Ar(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62950)
                    AL(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62976)
                    Ar(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFifteen
                    AL(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62396)
                    AS2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60033)
                    rl.Add_FractionGeneric(TextDecoder.Decode("", 58940), TextDecoder.Decode("", 63292), AP, Ar, AL, Az, AS4, AS1, AS2, AS3, Round(Leff, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58287))
            End Select
        End Function
    End Class
End Module
