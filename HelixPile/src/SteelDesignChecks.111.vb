Imports System.Math

Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Returns a compression capacity. It takes a critical stress from AISC_360_22_Fcr_E3_E4,
        ''' reduces it by an area ratio in the branches below for slender parts, then multiplies it
        ''' by Load.Thickness. Intermediate values are appended to Checks as report text.
        ''' SavedData_Buckling is written only through the ByRef byttxt parameter of
        ''' AISC_360_22_Fcr_E3_E4.
        ''' </summary>
        Public Function Fu_Comp_AISC_360_22(ByRef section As SteelBeamXml.SteelBeamSection, ByRef Memb As SteelBeamXml.BeamCheckData, ByRef Load As SteelCodes.SteelCode, ByRef SavedData_Buckling As String, ByRef Checks As FormulaFormatting.FractionBuilder) As Double
            Dim L As Double = Max(Max(Memb.Lx, Memb.Ly), Memb.Lb)
            Dim Lamx As Double
            Dim Lamy As Double
            Dim Lamb As Double
            Dim Pn As Double
            Dim Pcr As Double
            Dim Fcr As Double
            Dim Lam_r As Double
            Dim Lam As Double
            Dim Lam_P As Double
            Dim Lam_RW As Double
            Dim Lam_r_Lim As Double
            Dim Lam_P_Lim As Double
            Dim Eq_call As String = TextDecoder.Decode("", 62386)
            Dim Pu As Double

            ' The header line uses the decoded label first held in Eq_call. Eq_call is later
            ' reused for other report text, so this first value appears only here.
            Checks.Formulas.Add("     S.L.L)  Compression Capacity -" + Eq_call + ": ")

            'Find Lamdas
            Lamx = Memb.Kx * Memb.Lb * BinaryResources.GetDouble(95) / section.rX
            Lamy = Memb.Ky * Memb.Ly * BinaryResources.GetDouble(95) / section.rY
            Lamb = Memb.Kx * Memb.Lx * BinaryResources.GetDouble(95) / section.rX

            Dim Lamb_Orig As Double
            Dim Lamy_Orig As Double
            ' The unmaxed ratios are kept because AISC_360_22_Fcr_E3_E4 receives them as MFy, FTF
            ' and Fyz, in the order Lamb, Lamy, Lamx. Its torsional branch builds one elastic
            ' stress from each.
            Dim Lamx_Orig As Double = Lamx
            Lamy_Orig = Lamy
            Lamb_Orig = Lamb

            Checks.Formulas.Add("rx = " + CStr(Round(Lamx, BinaryResources.GetInt(2))) + ": ")
            Checks.Formulas.Add("ry = " + CStr(Round(Lamy, BinaryResources.GetInt(2))) + ": ")
            Checks.Formulas.Add("rT = " + CStr(Round(Lamb, BinaryResources.GetInt(2))) + ": ")


            ' The governing ratio is the largest of the three; for example, 80, 95 and 60 give 95.
            ' Lamx_temp carries it as the Lc argument of every AISC_360_22_Fcr_E3_E4 call below.
            Lamx = Max(Lamx, Lamy)
            Lamx = Max(Lamx, Lamb)
            Dim Lamx_temp As Double = Lamx

            Eq_call = "L<sub>allowable</sub> = " + CStr(Round(Lamx, BinaryResources.GetInt(2)))
            Checks.Formulas.Add("     S.L.L)  Compression Capacity -" + Eq_call + ": ")

            Eq_call = "<nobr>L<sub>allowable</sub></nobr> = Max(r<sub>x</sub>, r<sub>y</sub>)"

            Checks.Formulas.Add("     S.L.L)  Compression Capacity -" + Eq_call + ": ")

            ' Each compactness flag is mapped to 1 when it is above GetInt(0) and to 0 otherwise,
            ' and both must equal GetInt(1) for this block to run. The type branches below may
            ' call the same function again and replace Pcr.
            If If(section.WebIsCompact > BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) And If(section.FlangeIsCompact > BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Then
                Checks.Formulas.Add("λ = " + CStr(Round(Lamy, BinaryResources.GetInt(3))) + ": ")
                Pcr = AISC_360_22_Fcr_E3_E4(Lamx_temp, section, Memb, SavedData_Buckling, Checks, Lamb_Orig, Lamy_Orig, Lamx_Orig, TextDecoder.Decode("", 59461))
            End If

            ' Sections whose Type differs from GetInt(0) take the plate-slenderness reduction.
            ' Type equal to GetInt(0) goes to the Else branch, which reduces by an effective area.
            ' If neither this call nor the one above runs, Pcr stays at its declared zero and so
            ' does the returned capacity.
            If section.Type <> BinaryResources.GetInt(0) Then
                If section.WebIsCompact > BinaryResources.GetInt(0) Or section.FlangeIsCompact > BinaryResources.GetInt(0) Then
                    Eq_call = "F<sub>cr Nominal</sub>"
                    Checks.Formulas.Add("     S.L.L)  Compression Capacity -" + Eq_call + ": ")
                    Pcr = AISC_360_22_Fcr_E3_E4(Lamx_temp, section, Memb, SavedData_Buckling, Checks, Lamb_Orig, Lamy_Orig, Lamx_Orig, TextDecoder.Decode("", 59461))
                    ' Type GetInt(3) takes one pair of stored limits and every other type takes
                    ' another pair. Both limits are reported and passed to AISC_360_EQ_E7_3 for
                    ' the flange and for the web.
                    If section.Type = BinaryResources.GetInt(3) Then
                        Lam_r_Lim = BinaryResources.GetDouble(82)
                        Lam_P_Lim = BinaryResources.GetDouble(1006)
                    Else
                        Lam_r_Lim = BinaryResources.GetDouble(7)
                        Lam_P_Lim = BinaryResources.GetDouble(969)
                    End If
                    Checks.Add_SimpleEqual(TextDecoder.Decode("", 59241), TextDecoder.Decode("", 63093), CStr(Round(Lam_r_Lim, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58364))
                    Checks.Add_SimpleEqual(TextDecoder.Decode("", 59241), TextDecoder.Decode("", 59455), CStr(Round(Lam_P_Lim, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58364))
                    ' The four ratios read below are whatever AISC_360_16_SetLamdasAndLimits
                    ' leaves in these ByRef variables; before this call they hold zero.
                    Call AISC_360_16_SetLamdasAndLimits(section, Lam_RW, Lam_r, Lam_P, Lam)

                    ' Type GetInt(0) cannot reach here because of the enclosing test, so in effect
                    ' only Type GetInt(17) skips the reduction. That type keeps the unreduced Pcr
                    ' from the call above.
                    If section.Type <> BinaryResources.GetInt(0) AndAlso section.Type <> BinaryResources.GetInt(17) Then
                        Checks.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "<sub>whitmore</sub>", CStr(Round(Lam_RW, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57959))
                        Checks.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "<sub>width</sub>", CStr(Round(Lam_r, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57959))
                        Checks.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "<sub>limit</sub>", CStr(Round(Lam, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57959))
                        Checks.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "<sub>effective</sub>", CStr(Round(Lam_P, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57959))
                        ' Fcr scales Lam by the square root of Fy over the critical stress. It is
                        ' used only as report text in the two lines that follow, and Pcr is not
                        ' changed by it.
                        Fcr = Lam * Sqrt(section.Fy / Pcr)
                        Sqrt(section.Fy / Pcr)
                        Checks.Add_OneParameterMergeTwoParameterFractionWithExponent(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60198), GeometryHelpers.ConfigTextOne, "<sub>limit</sub>", "", TextDecoder.Decode("", 62263), TextDecoder.Decode("", 62732), TextDecoder.Decode("", 62263), TextDecoder.Decode("", 58793), CStr(Round(Fcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60297), TextDecoder.Decode("", 61552))
                        Checks.Add_OneParameterMergeTwoParameterFractionWithExponent(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60536), GeometryHelpers.ConfigTextOne, "<sub>effective</sub>", "", TextDecoder.Decode("", 62263), TextDecoder.Decode("", 62732), TextDecoder.Decode("", 62263), TextDecoder.Decode("", 58793), CStr(Round(Fcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60297), TextDecoder.Decode("", 61552))


                        ' The flange result goes to Pu. The web result, from the same equation
                        ' with Lam_RW and the width D less Lf·tf, goes to Pn. Both use the same
                        ' limit pair and the unreduced Pcr.
                        Pu = AISC_360_EQ_E7_3(section.bf, Lam_r, Lam_P, Lam_r_Lim, Lam_P_Lim, Pcr, section.Fy, Checks, "S<sub>cl</sub>,b<sub>f</sub>")
                        Dim Lw As Double
                        Dim tw As Double
                        Dim tf As Double
                        Dim Lf As Double


                        ' Lf and Lw are multipliers on the flange and web thicknesses. They set
                        ' how many flange thicknesses are taken off the depth, and how much of
                        ' each plate enters PW.
                        tf = section.tf
                        tw = section.tw
                        Lf = BinaryResources.GetDouble(11)
                        Lw = BinaryResources.GetDouble(9)

                        ' Type GetInt(3) uses the plate thickness tP for both parts and gives the
                        ' web the same multiplier as the flange. Type GetInt(18) instead gives the
                        ' flange the web multiplier.
                        If section.Type = BinaryResources.GetInt(3) Then
                            tf = section.tP
                            tw = section.tP
                            Lw = BinaryResources.GetDouble(11)
                        End If
                        If section.Type = BinaryResources.GetInt(18) Then
                            Lf = BinaryResources.GetDouble(9)
                        End If

                        Checks.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62263), CStr(Round(Lf, BinaryResources.GetInt(3))), "")

                        Checks.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60917), CStr(Round(Lw, BinaryResources.GetInt(3))), "")


                        ' The web width is the depth less Lf flange thicknesses. section.bf is
                        ' left unchanged and remains the width used for Pu.
                        Dim bf = section.D - Lf * tf
                        Pn = AISC_360_EQ_E7_3(bf, Lam_RW, Lam_P, Lam_r_Lim, Lam_P_Lim, Pcr, section.Fy, Checks, "S<sub>cl</sub>,b<sub>w</sub>")
                        ' PW sums each part's result times its thickness and multiplier, so it has
                        ' the form of an effective area.
                        Dim PW As Double = Lw * Pn * tw + Lf * Pu * tf
                        Checks.Add_SimpleEqual(TextDecoder.Decode("", 61855), TextDecoder.Decode("", 60013), TextDecoder.Decode("", 58402) + CStr(Round(PW, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60127))

                        ' Pcr is scaled by PW over the gross area; for example, PW equal to 0.8 of
                        ' A leaves 80 percent of the critical stress. A must be nonzero here.
                        Pcr *= PW / section.A

                        Checks.Add_FractionSimple(TextDecoder.Decode("", 60150), TextDecoder.Decode("", 58793), TextDecoder.Decode("", 61855), TextDecoder.Decode("", 60013), TextDecoder.Decode("", 61855), TextDecoder.Decode("", 60643), CStr(Round(Pcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62446))

                    End If

                End If
            Else
                'Code check for HSS Rectancs
                Dim lam_h As Double
                Dim lamr As Double
                Dim lamp As Double
                ' Wall slenderness is depth over plate thickness; for example, 200 over 10 gives
                ' 20. Both limits grow linearly with E/Fy.
                lam_h = section.D / section.tP
                lamp = BinaryResources.GetDouble(970) * section.E / section.Fy
                lamr = BinaryResources.GetDouble(23) * section.E / section.Fy

                Pcr = AISC_360_22_Fcr_E3_E4(Lamx_temp, section, Memb, SavedData_Buckling, Checks, Lamb_Orig, Lamy_Orig, Lamx_Orig, TextDecoder.Decode("", 59461))

                Checks.Add_FractionSimple(TextDecoder.Decode("", 58549), TextDecoder.Decode("", 57673), TextDecoder.Decode("", 61665), "", TextDecoder.Decode("", 62263), TextDecoder.Decode("", 62732), CStr(Round(lamp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58364))
                Checks.Add_FractionSimple(TextDecoder.Decode("", 58549), TextDecoder.Decode("", 57381), TextDecoder.Decode("", 61219), "", TextDecoder.Decode("", 62263), TextDecoder.Decode("", 62732), CStr(Round(lamr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58364))
                Checks.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60643), "S<sub>cl</sub>,b<sub>w</sub>", "", TextDecoder.Decode("", 62258), TextDecoder.Decode("", 57673), CStr(Round(lam_h, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59622))

                Dim Ae As Double
                ' There are three cases. Up to and including lamp, the full area counts. Above
                ' lamr, Ae takes the stored value GetDouble(8) without multiplying by A. Between
                ' them, including lam_h equal to lamr, Ae is A times a term that falls as lam_h
                ' grows.
                If lam_h <= lamp Then
                    Ae = section.A
                    Checks.Add_TwoParameterMultiply(TextDecoder.Decode("", 61855), TextDecoder.Decode("", 60013), "", "", TextDecoder.Decode("", 61855), "", CStr(Round(Ae, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59197))
                Else
                    If lam_h > lamr Then
                        Ae = BinaryResources.GetDouble(8)
                        Checks.Add_SimpleEqual(TextDecoder.Decode("", 61855), TextDecoder.Decode("", 60013), TextDecoder.Decode("", 59615), TextDecoder.Decode("", 61097))
                    Else
                        Ae = (BinaryResources.GetDouble(1594) * section.E / (section.Fy * lam_h) + BinaryResources.GetDouble(431)) * section.A
                        Checks.Add_SimpleEqual(TextDecoder.Decode("", 61855), TextDecoder.Decode("", 60013), TextDecoder.Decode("", 61560) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 63048) + CStr(Round(Ae, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63368))
                    End If
                End If
                ' This applies the same area-ratio scaling as the plate branch; for example, Ae of
                ' 0.9 A gives 90 percent of Pcr.
                Pcr *= Ae / section.A

                Checks.Add_FractionSimple(TextDecoder.Decode("", 60150), TextDecoder.Decode("", 58793), TextDecoder.Decode("", 61855), TextDecoder.Decode("", 60013), TextDecoder.Decode("", 61855), TextDecoder.Decode("", 60643), CStr(Round(Pcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62446))

            End If

            ' The report shows the product rounded to GetInt(3) digits, while the value returned
            ' below is unrounded.
            Checks.Formulas.Add(TextDecoder.Decode("", 62170) + CStr(Round(Load.Thickness, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 58619) + CStr(Round(Load.Thickness * Pcr, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 58722))

            Return Pcr * Load.Thickness
        End Function

    End Class
End Module
