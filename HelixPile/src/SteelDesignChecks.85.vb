Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Returns the design bending capacity about the x axis. It picks a modulus according to
        ''' whether the element ratio stays within 0.673 of its limit and according to the section
        ''' class. It then multiplies by strength and unitFactor, divides by resistanceFactor, and
        ''' appends each step to report as a fraction built around demandText and capacityText.
        ''' </summary>
        Private Function HK2021_Moment_Mb_XX(ByRef section As SteelBeamXml.SteelBeamSection, ByRef strength As Double, ByRef code As SteelCodes.SteelCode, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef sectionClass As Integer, ByRef resistanceFactor As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef demandText As String, ByVal capacityText As String, ByRef momentCapacity As Double, ByRef ratio As Double, ByRef ratioLimit As Double) As Double
            ' unitFactor multiplies every capacity in this method, so the project Ratio and Span
            ' settings scale the result directly; a zero in either gives zero capacity.
            Dim unitFactor As Double = info.Ratio * info.Span
            ' The split point is 0.673·ratioLimit. With ratioLimit 20 the threshold is 13.46, so a
            ' ratio of 13 takes the unbuckled path and 14 the buckled one; a ratio exactly equal
            ' to the threshold counts as unbuckled.
            If ratio <= (0.673 * ratioLimit) Then
                report.Add_SimpleText("No buckling of the flange or compression lip.")
                If sectionClass <= 3 Then
                    ' The modulus is the smaller of 1.5·Sxx and Zxx. For Sxx 100 and Zxx 140 that
                    ' is min(150, 140) = 140, so the plastic modulus governs until it exceeds one
                    ' and a half times the elastic one.
                    Dim modulus As Double = Math.Min(1.5 * section.Sxx, section.Zxx)
                    report.Add_TwoParameterMinComma("M_b", "min", "1.5S_x", "Z_c", "S_eff", "Z_c", CStr(Math.Round(modulus, info.Decimals)), info.Pattern & " ")
                    ' Capacity = modulus × strength × unitFactor / resistanceFactor. With modulus
                    ' 140, strength 2, unitFactor 1 and resistanceFactor 0.7 this is 400; a zero
                    ' resistanceFactor yields infinity.
                    HK2021_Moment_Mb_XX = modulus * strength * unitFactor / resistanceFactor
                    ' The printed fraction rounds the capacity with info.Flags, the modulus with
                    ' info.Decimals and the strength with info.Style. The shown numbers may
                    ' therefore not reproduce the returned value exactly.
                    report.Add_FractionTwoByOneExtended("M_(ns,1,11)^",
                                                           demandText & " ≥ " & capacityText,
                                                           "M_b",
                                                           "min",
                                                           "",
                                                           "λ",
                                                           "1.5S_x",
                                                           "",
                                                           GeometryHelpers.ConfigTextNine,
                                                           "ϕ_b b",
                                                           "",
                                                           CStr(Math.Round(HK2021_Moment_Mb_XX, info.Flags)),
                                                           info.Packaging & " ",
                                                           Math.Round(modulus, info.Decimals),
                                                           1.0,
                                                           1.0,
                                                           Math.Round(strength, info.Style),
                                                           1.0,
                                                           Math.Round(resistanceFactor, 2))
                ElseIf sectionClass = 2 Then
                    HK2021_Moment_Mb_XX = momentCapacity * strength * unitFactor / resistanceFactor
                    report.Add_FractionTwoByOneExtended("M_(ns,1,11)^",
                                           demandText & " ≥ " & capacityText,
                                           "M_b",
                                           "S_f R_y F_y",
                                           "",
                                           "λ",
                                           "1.5S_x",
                                           "",
                                           GeometryHelpers.ConfigTextNine,
                                           "ϕ_b b",
                                           "",
                                           CStr(Math.Round(HK2021_Moment_Mb_XX, info.Flags)),
                                           info.Packaging & " ",
                                           Math.Round(momentCapacity, info.Decimals),
                                           1.0,
                                           1.0,
                                           Math.Round(strength, info.Style),
                                           1.0,
                                           Math.Round(resistanceFactor, 2))
                Else
                    ' Section classes above 3 land here, and the result is the fixed value 1.34,
                    ' independent of section, strength and factors.
                    HK2021_Moment_Mb_XX = 1.34
                    report.Add_SimpleEqual("M_(ns,1,11)^", demandText & " ≥ " & capacityText, CStr(Math.Round(HK2021_Moment_Mb_XX, info.Flags)), info.Packaging & " ")
                End If
            Else
                ' Beyond the threshold, each assignment below applies a lamda-based reduction to
                ' the modulus. A sectionClass above 3 reaches no assignment in this branch, so the
                ' function returns the Double default of zero.
                report.Add_SimpleText("Compression elements are bucked.")

                ' lamda = (2·ratio/ratioLimit − 1)². At the threshold ratio of 0.673·ratioLimit it
                ' is (1.346 − 1)² ≈ 0.12, and at ratio = ratioLimit it is 1, so the reduction
                ' grows quadratically as the ratio nears and passes its limit. A zero ratioLimit
                ' gives infinity.
                Dim lamda As Double = (2 * ratio / ratioLimit - 1.0) ^ 2

                report.Add_SimpleEqual("λ", "", "(1.28k/l-0.1)^2" & CStr(Math.Round(lamda, 2)), "")


                'Calculate Effective  Section Modulus

                Dim Seff As Double = 0
                ' Seff is the modulus that lamda reduces, chosen by section.Type. Types 0 and 3
                ' take the RectZxx term for tw over D less 2·tf, type 2 doubles the term for tw
                ' over D less 2k, type 1 takes 0.673 of Zxx, and types 5 and 6 take the whole Zxx.
                ' Any other type leaves Seff at zero, so the reductions below vanish.
                Select Case section.Type
                    Case 2 ' Lipped C-Chanel
                        Seff = 2 * SteelBeamXml.RectZxx(section.tw, section.D - 2 * section.k)
                    Case 1 'Lipped Zsection
                        Seff = 0.673 * section.Zxx
                    Case 0, 3
                        Seff = SteelBeamXml.RectZxx(section.tw, section.D - 2 * section.tf)
                    Case 5, 6
                        Seff = section.Zxx
                End Select

                ' Prints the chosen Seff, rounded with info.Decimals, before it enters the reduced
                ' modulus.
                report.Add_SimpleEqual("S_eff", "k=0,l=0", CStr(Math.Round(Seff, info.Decimals)), info.Pattern & " ")

                If sectionClass <= 3 Then
                    ' Both candidates are reduced: the elastic one by lamda·Seff/16.5 before the
                    ' 1.5 factor, the plastic one by the full lamda·Seff. For Sxx 100, Zxx 120,
                    ' Seff 33 and lamda 1 that is min(1.5·98, 87) = min(147, 87) = 87. No lower
                    ' bound is applied, so a lamda·Seff larger than Zxx gives a negative modulus
                    ' and capacity.
                    Dim Meff As Double = Math.Min(1.5 * (section.Sxx - lamda * Seff / 16.5), section.Zxx - lamda * Seff)
                    report.Add_TwoParameterMinComma("M_b", "min", "S_eff - λ*S_eff/16.5", "", "1.5S_x", "", CStr(Math.Round(Meff, info.Decimals)), info.Pattern & " ")
                    ' Same scaling as the unbuckled path: Meff × strength × unitFactor /
                    ' resistanceFactor.
                    HK2021_Moment_Mb_XX = Meff * strength * unitFactor / resistanceFactor
                    report.Add_FractionTwoByOneExtended("M_(ns,1,11)^",
                                                           demandText & " ≥ " & capacityText,
                                                           "M_b",
                                                           "min",
                                                           "",
                                                           "λ",
                                                           "1.5S_x",
                                                           "",
                                                           GeometryHelpers.ConfigTextNine,
                                                           "ϕ_b b",
                                                           "",
                                                           CStr(Math.Round(HK2021_Moment_Mb_XX, info.Flags)),
                                                           info.Packaging & " ",
                                                           Math.Round(Meff, info.Decimals),
                                                           1.0,
                                                           1.0,
                                                           Math.Round(strength, info.Style),
                                                           1.0,
                                                           Math.Round(resistanceFactor, 2))
                ElseIf sectionClass = 2 Then
                    Dim Mm As Double = momentCapacity - lamda * Seff / 16.5
                    report.Add_SimpleEqual("M_b", "M_m - λ*S_eff/16.5", CStr(Math.Round(Mm, info.Decimals)), info.Pattern)
                    HK2021_Moment_Mb_XX = Mm * strength * unitFactor / resistanceFactor
                    report.Add_FractionTwoByOneExtended("M_(ns,1,11)^",
                                           demandText & " ≥ " & capacityText,
                                           "M_b",
                                           "M_m - λ*S_eff/16.5",
                                           "",
                                           "λ",
                                           "1.5S_x",
                                           "",
                                           GeometryHelpers.ConfigTextNine,
                                           "ϕ_b b",
                                           "",
                                           CStr(Math.Round(HK2021_Moment_Mb_XX, info.Flags)),
                                           info.Packaging & " ",
                                           Math.Round(momentCapacity, info.Decimals),
                                           1.0,
                                           1.0,
                                           Math.Round(strength, info.Style),
                                           1.0,
                                           Math.Round(resistanceFactor, 2))
                End If


            End If

        End Function

        ''' <summary>
        ''' Minor-axis counterpart of HK2021_Moment_Mb_XX, with the same 0.673 threshold, lamda
        ''' formula and section-class branching. The unbuckled path uses the same min(1.5·Sxx, Zxx)
        ''' modulus as the x-axis method. The buckled path instead reduces Syy and Zyy with a
        ''' minor-axis Seff.
        ''' </summary>
        Private Function HK2021_Moment_Mb_YY(ByRef section As SteelBeamXml.SteelBeamSection, ByRef strength As Double, ByRef code As SteelCodes.SteelCode, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef sectionClass As Integer, ByRef resistanceFactor As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef demandText As String, ByRef capacityText As String, ByRef momentCapacity As Double, ByRef ratio As Double, ByRef ratioLimit As Double) As Double
            ' As for the x axis, Ratio × Span scales every capacity returned here.
            Dim unitFactor As Double = info.Ratio * info.Span

            ' Same 0.673·ratioLimit split: a ratio of 13 against a limit of 20 stays unbuckled,
            ' while 14 takes the buckled branch.
            If ratio <= (0.673 * ratioLimit) Then
                report.Add_SimpleText("No buckling of the flange or compression lip.")
                If sectionClass <= 3 Then
                    Dim modulus As Double = Math.Min(1.5 * section.Sxx, section.Zxx)
                    report.Add_TwoParameterMinComma("M_b", "min", "1.5S_x", "Z_c", "S_eff", "Z_c", CStr(Math.Round(modulus, info.Decimals)), info.Pattern & " ")
                    HK2021_Moment_Mb_YY = modulus * strength * unitFactor / resistanceFactor
                    report.Add_FractionTwoByOneExtended("M_(ns,2,12)^",
                                                           demandText & " ≥ " & capacityText,
                                                           "M_b",
                                                           "min",
                                                           "",
                                                           "λ",
                                                           "1.5S_x",
                                                           "",
                                                           GeometryHelpers.ConfigTextNine,
                                                           "ϕ_b b",
                                                           "",
                                                           CStr(Math.Round(HK2021_Moment_Mb_YY, info.Flags)),
                                                           info.Packaging & " ",
                                                           Math.Round(modulus, info.Decimals),
                                                           1.0,
                                                           1.0,
                                                           Math.Round(strength, info.Style),
                                                           1.0,
                                                           Math.Round(resistanceFactor, 2))
                ElseIf sectionClass = 2 Then
                    HK2021_Moment_Mb_YY = momentCapacity * strength * unitFactor / resistanceFactor
                    report.Add_FractionTwoByOneExtended("M_(ns,2,12)^",
                                           demandText & " ≥ " & capacityText,
                                           "M_b",
                                           "S_f R_y F_y",
                                           "",
                                           "λ",
                                           "1.5S_x",
                                           "",
                                           GeometryHelpers.ConfigTextNine,
                                           "ϕ_b b",
                                           "",
                                           CStr(Math.Round(HK2021_Moment_Mb_YY, info.Flags)),
                                           info.Packaging & " ",
                                           Math.Round(momentCapacity, info.Decimals),
                                           1.0,
                                           1.0,
                                           Math.Round(strength, info.Style),
                                           1.0,
                                           Math.Round(resistanceFactor, 2))
                Else
                    ' Classes above 3 again return the constant 1.34 and print it as the capacity.
                    HK2021_Moment_Mb_YY = 1.34
                    report.Add_SimpleEqual("M_(ns,2,12)^", demandText & " ≥ " & capacityText, CStr(Math.Round(HK2021_Moment_Mb_YY, info.Flags)), info.Packaging & " ")
                End If
            Else

                ' As on the x axis, a sectionClass above 3 matches neither inner branch here, so
                ' the function returns zero.
                report.Add_SimpleText("Compression elements are bucked.")

                'Calculate Lamda factor
                Dim lamda As Double = (2 * ratio / ratioLimit - 1.0) ^ 2
                ' lamda follows the x-axis formula (2·ratio/ratioLimit − 1)²; for example, a ratio
                ' of 16 against a limit of 20 gives (1.6 − 1)² = 0.36. It is printed rounded to
                ' two decimals.
                report.Add_SimpleEqual("λ", "", "(1.28k/l-0.1)^2" & CStr(Math.Round(lamda, 2)), "")


                'Calculate Effective Section Modulus

                Dim Seff As Double = 0
                ' Minor-axis Seff by section.Type. Type 2 doubles the term for tw over bf less 2k,
                ' type 0 doubles the flange term for tf and bf, and type 3 takes it once. Types 5
                ' and 6 take Zyy, while type 1 takes 0.673 of Zxx. Other types leave Seff at zero,
                ' removing the lamda reduction.
                Select Case section.Type
                    Case 2 ' Lipped C-Chanel
                        Seff = 2 * SteelBeamXml.RectZxx(section.tw, section.bf - 2 * section.k)
                    Case 1 'Lipped Zsection
                        Seff = 0.673 * section.Zxx
                    Case 0
                        Seff = 2 * SteelBeamXml.RectZxx(section.tf, section.bf)
                    Case 3
                        Seff = SteelBeamXml.RectZxx(section.tf, section.bf)
                    Case 5, 6
                        Seff = section.Zyy
                End Select
                report.Add_SimpleEqual("S_eff", "k=0,l=0", CStr(Math.Round(Seff, info.Decimals)), info.Pattern & " ")

                If sectionClass <= 3 Then
                    ' Example: Syy 50, Zyy 75, Seff 16.5 and lamda 0.36 give min(1.5·(50 − 0.36),
                    ' 75 − 5.94) = min(74.46, 69.06) = 69.06. That value is then scaled by
                    ' strength, unitFactor and resistanceFactor; as on the x axis, nothing keeps
                    ' it above zero.
                    Dim Meff As Double = Math.Min(1.5 * (section.Syy - lamda * Seff / 16.5), section.Zyy - lamda * Seff)
                    report.Add_TwoParameterMinComma("M_b", "min", "S_eff - λ*S_eff/16.5", "", "1.5S_y", "", CStr(Math.Round(Meff, info.Decimals)), info.Pattern & " ")
                    HK2021_Moment_Mb_YY = Meff * strength * unitFactor / resistanceFactor
                    report.Add_FractionTwoByOneExtended("M_(ns,2,12)^",
                                                           demandText & " ≥ " & capacityText,
                                                           "M_b",
                                                           "min",
                                                           "",
                                                           "λ",
                                                           "1.5S_x",
                                                           "",
                                                           GeometryHelpers.ConfigTextNine,
                                                           "ϕ_b b",
                                                           "",
                                                           CStr(Math.Round(HK2021_Moment_Mb_YY, info.Flags)),
                                                           info.Packaging & " ",
                                                           Math.Round(Meff, info.Decimals),
                                                           1.0,
                                                           1.0,
                                                           Math.Round(strength, info.Style),
                                                           1.0,
                                                           Math.Round(resistanceFactor, 2))
                ElseIf sectionClass = 2 Then
                    Dim Mm As Double = momentCapacity - lamda * Seff / 16.5
                    report.Add_SimpleEqual("M_b", "M_m - λ*S_eff/16.5", CStr(Math.Round(Mm, info.Decimals)), info.Pattern)
                    HK2021_Moment_Mb_YY = Mm * strength * unitFactor / resistanceFactor
                    report.Add_FractionTwoByOneExtended("M_(ns,2,12)^",
                                           demandText & " ≥ " & capacityText,
                                           "M_b",
                                           "M_m - λ*S_eff/16.5",
                                           "",
                                           "λ",
                                           "1.5S_x",
                                           "",
                                           GeometryHelpers.ConfigTextNine,
                                           "ϕ_b b",
                                           "",
                                           CStr(Math.Round(HK2021_Moment_Mb_YY, info.Flags)),
                                           info.Packaging & " ",
                                           Math.Round(momentCapacity, info.Decimals),
                                           1.0,
                                           1.0,
                                           Math.Round(strength, info.Style),
                                           1.0,
                                           Math.Round(resistanceFactor, 2))
                End If
            End If

        End Function

        ''' <summary>
        ''' Plastic shear capacity: area × web yield × info.Ratio / √3, with no resistance factor
        ''' applied. For an area of 1000, a yield of 275 and a Ratio of 1 it returns 275000 / 1.732
        ''' ≈ 158771. It writes one multiply line to the report before returning.
        ''' </summary>
        Public Function HK2021_Shear_VplRD(ByRef shearArea As Double, ByRef webYield As Double, ByRef code As SteelCodes.SteelCode, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder, ByRef unitText As String) As Double
            Dim shearCapacity As Double = shearArea * webYield * info.Ratio / Math.Sqrt(3)

            ' The printed line rounds the capacity with info.Style and the web yield to two
            ' decimals. The area shown is scaled before rounding with info.Precision, so it
            ' differs from shearArea itself.
            report.Add_TwoParameterMultiply("V_p", "A_w * F_yw" & unitText, "A_w = ", "F_yw = " & unitText, "A_w", "F_yw", CStr(Math.Round(shearCapacity, info.Style)), " ", CStr(Math.Round(1599 * shearArea, info.Precision)), CStr(Math.Round(webYield, 2)))
            Return shearCapacity
        End Function
    End Class
End Module
