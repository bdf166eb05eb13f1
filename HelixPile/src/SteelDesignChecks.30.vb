' Classifies a steel beam section by comparing its width-to-thickness ratios with limits built
' from E and Fy, choosing the ratio and limit formulas from ST.Type and the custom, welded and
' cold-formed flags. Each step is written into the STOCR report as it is computed, so the report
' follows the calculation order. Results come back through the ByRef arguments: flag codes in
' WFAisc_LTB, WFTi_f, WFAisc_FLB and WFTi_w, and limit ratios in RPSc and RPSt. The two main flags
' are defaulted first, and the return value is the larger of them.
Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        'AASHTO04
        Function AASHTO_9TH_IS_SLENDER(ByRef ST As SteelBeamXml.SteelBeamSection, Lb_In As Double, ByRef WFTi_f As Integer, ByRef WFTi_w As Integer, ByRef WFAisc_LTB As Integer, ByRef WFAisc_FLB As Integer, ByRef STOCR As FormulaFormatting.FractionBuilder, ByRef RPSc As Double, ByRef RPSt As Double) As Integer
            Dim SR As String
            Dim Lamda As Double
            Dim Lamdap As Double
            Dim Lamdar As Double

            ' Both flags are set before any type test, so the early return and any Type matching
            ' no block still leave defined codes, and the return value is then the larger of two
            ' equal defaults.
            WFAisc_LTB = BinaryResources.GetInt(1) ' If not a built-up will stay compact
            WFTi_f = BinaryResources.GetInt(1) ' If not a built-up will stay compact

            ' These two section types leave with no report output; WFAisc_FLB, WFTi_w, RPSc and
            ' RPSt keep whatever the caller passed in.
            If ST.Type = BinaryResources.GetInt(16) Or ST.Type = BinaryResources.GetInt(17) Then
                Return BinaryResources.GetInt(1)
            End If

            ' The Type tests are separate If blocks, not ElseIf, so a custom section whose Type
            ' also matches a later block runs both, and the later block overwrites the flags and
            ' limits set here.
            If ST.Type = BinaryResources.GetInt(1) Or ST.Type = BinaryResources.GetInt(2) Or ST.IsCustom Or ST.Type = BinaryResources.GetInt(21) Then
                SR = TextDecoder.Decode("", 61419)
                STOCR.Formulas.Add(TextDecoder.Decode("", 59788) & SR & TextDecoder.Decode("", 59174))


                ' Coefficient on bf/tf: GetDouble(17) by default, replaced by GetDouble(9) only
                ' for type GetInt(2).
                Dim C2 As Double = BinaryResources.GetDouble(17)
                If ST.Type = BinaryResources.GetInt(2) Then
                    C2 = BinaryResources.GetDouble(9)
                End If

                ' Double division, so a zero tf gives Infinity for positive bf rather than an
                ' exception; that exceeds any finite limit and takes the exceeding branch below.
                Dim Lamda_panges As Double = C2 * ST.bf / ST.tf
                If ST.Type = BinaryResources.GetInt(2) Then
                    ' The array holds GetInt(16) slots and String.Concat joins them by index, so
                    ' the text order follows the index values rather than the order of the
                    ' assignments; an unassigned slot stays Nothing and adds nothing.
                    Dim eq1 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                    eq1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61575)
                    eq1(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                    eq1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59014)
                    eq1(BinaryResources.GetInt(2)) = CStr(Math.Round(Lamda_panges, BinaryResources.GetInt(2)))
                    eq1(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60120)
                    SR = String.Concat(eq1)
                    STOCR.Formulas.Add(TextDecoder.Decode("", 58239) & SR & TextDecoder.Decode("", 63316))
                    ' For this type the flange limit depends only on E/Fy. It is copied to RPSc at
                    ' once because Lamdar is reused for the web limit further down.
                    Lamdar = BinaryResources.GetDouble(23) * (ST.E / ST.Fy) ^ BinaryResources.GetDouble(17)
                    RPSc = Lamdar
                    Dim eq2 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                    eq2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59788)
                    eq2(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                    eq2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58924)
                    eq2(BinaryResources.GetInt(2)) = CStr(Math.Round(Lamdar, BinaryResources.GetInt(2)))
                    eq2(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59174)
                    STOCR.Formulas.Add(String.Concat(eq2))

                Else
                    Dim eq3 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                    eq3(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61575)
                    eq3(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                    eq3(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61652)
                    eq3(BinaryResources.GetInt(2)) = CStr(Math.Round(Lamda_panges, BinaryResources.GetInt(2)))
                    eq3(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60120)
                    SR = String.Concat(eq3)
                    STOCR.Formulas.Add(TextDecoder.Decode("", 58239) & SR & TextDecoder.Decode("", 63316))

                    'For other built-up I sections, E3 of the AISC 360
                    If ST.IsWelded = True Then
                        ' Welded sections scale the limit with KC, a factor derived from the web.
                        ' Other sections use a fixed coefficient times E/Fy raised to the same
                        ' exponent.
                        STOCR.Add_SimpleText(TextDecoder.Decode("", 59695))

                        ' KC falls as the web gets more slender: with D/tw = 100 the root is 10,
                        ' so KC is GetDouble(15)/10. The report line that follows shows this raw
                        ' value before clamping.
                        Dim KC As Double = BinaryResources.GetDouble(15) / Math.Sqrt(ST.D / ST.tw)
                        STOCR.Add_FractionTwoByOne(TextDecoder.Decode("", 61775), TextDecoder.Decode("", 58076), TextDecoder.Decode("", 58869), "", "", TextDecoder.Decode("", 62892), TextDecoder.Decode("", 58750), TextDecoder.Decode("", 58837), TextDecoder.Decode("", 60963), "", TextDecoder.Decode("", 58837), CStr(Math.Round(KC, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58411))
                        ' Clamps KC into the range GetDouble(103) to GetDouble(979). Because Max
                        ' runs before Min, a lower bound above the upper bound would always yield
                        ' the upper bound.
                        KC = Math.Max(KC, BinaryResources.GetDouble(103))
                        KC = Math.Min(KC, BinaryResources.GetDouble(979))
                        STOCR.Add_SimpleText(TextDecoder.Decode("", 59807))
                        STOCR.Add_SimpleEqual(TextDecoder.Decode("", 61775), TextDecoder.Decode("", 58076), CStr(Math.Round(KC, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57857))


                        ' The clamped KC enters the limit, so the limit can differ from one built
                        ' on the unclamped KC shown earlier in the report.
                        Lamdar = BinaryResources.GetDouble(926) * (ST.E * KC / ST.Fy) ^ BinaryResources.GetDouble(17)
                        RPSc = Lamdar
                        Dim eq5 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        eq5(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59788)
                        eq5(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                        eq5(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58332)
                        eq5(BinaryResources.GetInt(2)) = CStr(Math.Round(Lamdar, BinaryResources.GetInt(2)))
                        eq5(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59174)
                        STOCR.Formulas.Add(String.Concat(eq5))
                    Else

                        ' Without the welded flag, the limit uses a fixed coefficient with no web
                        ' factor.
                        Lamdar = BinaryResources.GetDouble(967) * (ST.E / ST.Fy) ^ BinaryResources.GetDouble(17)
                        RPSc = Lamdar
                        Dim eq6 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        eq6(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59788)
                        eq6(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                        eq6(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61355)
                        eq6(BinaryResources.GetInt(2)) = CStr(Math.Round(Lamdar, BinaryResources.GetInt(2)))
                        eq6(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59174)
                        STOCR.Formulas.Add(String.Concat(eq6))
                    End If
                End If

                ' A ratio equal to the limit counts as within it. The flag becomes GetInt(1)
                ' within and GetInt(3) beyond, the same pair the web check below uses.
                If Lamda_panges <= Lamdar Then
                    WFAisc_LTB = BinaryResources.GetInt(1)
                    SR = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60744) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63128)
                Else
                    WFAisc_LTB = BinaryResources.GetInt(3)
                    SR = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57811) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59951)
                End If
                STOCR.Add_SimpleText(SR)

                SR = TextDecoder.Decode("", 58076)

                STOCR.Formulas.Add(TextDecoder.Decode("", 59788) & SR & TextDecoder.Decode("", 59174))

                ' The web ratio takes the depth less GetDouble(11) times k, divided by tw. For
                ' example, D = 20, k = 1 and tw = 0.5 give (20 - GetDouble(11)) / 0.5.
                Lamda = (ST.D - ST.k * BinaryResources.GetDouble(11)) / ST.tw
                ' Lamdar now holds the web limit, so from here on the flange limit survives only
                ' in RPSc.
                Lamdar = BinaryResources.GetDouble(969) * (ST.E / ST.Fy) ^ BinaryResources.GetDouble(17)
                Dim eq7 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                eq7(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63497)
                eq7(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                eq7(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63174)
                eq7(BinaryResources.GetInt(2)) = CStr(Math.Round(Lamda, BinaryResources.GetInt(2)))
                eq7(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60120)
                SR = String.Concat(eq7)
                STOCR.Formulas.Add(TextDecoder.Decode("", 58239) & SR & TextDecoder.Decode("", 63316))


                Dim eq8 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                eq8(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59788)
                eq8(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                eq8(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62954)
                eq8(BinaryResources.GetInt(2)) = CStr(Math.Round(Lamdar, BinaryResources.GetInt(2)))
                eq8(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60052)
                STOCR.Formulas.Add(String.Concat(eq8))

                ' Same tie rule as the flange: equality counts as within the limit.
                If Lamda <= Lamdar Then
                    WFTi_f = BinaryResources.GetInt(1)
                    SR = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60744) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59145)
                Else
                    WFTi_f = BinaryResources.GetInt(3)
                    SR = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57811) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57751)
                End If
                ' The web verdict is added through Formulas, while the flange verdict above went
                ' through Add_SimpleText.
                STOCR.Formulas.Add(TextDecoder.Decode("", 59788) & SR & TextDecoder.Decode("", 59174))
                ' RPSt receives the web limit. WFAisc_FLB and WFTi_w are not assigned anywhere on
                ' this path.
                RPSt = Lamdar
            End If

            If ST.Type = BinaryResources.GetInt(0) Then
                'Table B4.1a AISC360-16
                SR = TextDecoder.Decode("", 61419)
                STOCR.Add_SimpleText(SR)

                ' A single ratio, D/tP, governs both flags for this type, and its limit is linear
                ' in E/Fy rather than a power of it.
                Lamda = ST.D / ST.tP
                Lamdap = BinaryResources.GetDouble(970) * ST.E / ST.Fy
                ' GetInt(19) slots, more than the other arrays, to carry D, tP and the ratio in
                ' one line.
                Dim eq4 As String() = New String(BinaryResources.GetInt(19) - 1) {}
                eq4(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63519)
                eq4(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                eq4(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60756)
                eq4(BinaryResources.GetInt(2)) = CStr(Math.Round(ST.D, BinaryResources.GetInt(2)))
                eq4(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57871)
                eq4(BinaryResources.GetInt(16)) = CStr(Math.Round(ST.tP, BinaryResources.GetInt(2)))
                eq4(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 58752)
                eq4(BinaryResources.GetInt(18)) = CStr(Math.Round(Lamda, BinaryResources.GetInt(2)))
                SR = String.Concat(eq4)
                STOCR.Add_SimpleText(SR)

                SR = TextDecoder.Decode("", 57849) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61640) & CStr(Math.Round(Lamdap, BinaryResources.GetInt(2)))
                STOCR.Add_SimpleText(SR)
                ' Ties count as within the limit. Exceeding gives GetInt(0) here, not the
                ' GetInt(3) of the first branch, so the return value's meaning depends on the
                ' section type.
                If Lamda <= Lamdap Then
                    WFAisc_LTB = BinaryResources.GetInt(1)
                    WFTi_f = BinaryResources.GetInt(1)
                    SR = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60744) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63206)
                Else
                    WFAisc_LTB = BinaryResources.GetInt(0)
                    WFTi_f = BinaryResources.GetInt(0)
                    SR = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57811) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61558)
                End If
                STOCR.Add_SimpleText(SR)

                ' One limit serves both RPSc and RPSt, and the secondary flags simply mirror the
                ' two main ones.
                RPSc = Lamdap
                RPSt = Lamdap
                WFAisc_FLB = WFAisc_LTB
                WFTi_w = WFTi_f
            End If

            If ST.Type = BinaryResources.GetInt(3) Then
                SR = TextDecoder.Decode("", 57371)
                STOCR.Add_SimpleText(SR)

                ' The flange ratio subtracts GetDouble(43) times the wall thickness from bf before
                ' dividing by tP. For example, bf = 8 and tP = 0.5 give (8 - 0.5 × GetDouble(43))
                ' / 0.5.
                Lamda = (ST.bf - BinaryResources.GetDouble(43) * ST.tP) / ST.tP
                Dim eq9 As String() = New String(BinaryResources.GetInt(19) - 1) {}
                eq9(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63519)
                eq9(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                eq9(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63377)
                eq9(BinaryResources.GetInt(2)) = CStr(Math.Round(ST.D, BinaryResources.GetInt(2)))
                eq9(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57871)
                eq9(BinaryResources.GetInt(16)) = CStr(Math.Round(ST.tP, BinaryResources.GetInt(2)))
                eq9(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 58752)
                eq9(BinaryResources.GetInt(18)) = CStr(Math.Round(Lamda, BinaryResources.GetInt(2)))
                SR = String.Concat(eq9)
                STOCR.Add_SimpleText(SR)

                ' The cold-formed flag picks the coefficient. Both choices scale the square root
                ' of E/Fy, and the resulting single limit is used for both walls.
                If ST.IsColdFormed = True Then
                    Lamdar = BinaryResources.GetDouble(461) * Math.Sqrt(ST.E / ST.Fy)
                    SR = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59652) & CStr(Math.Round(Lamdar, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61433)
                    STOCR.Add_SimpleText(SR)
                Else
                    Lamdar = BinaryResources.GetDouble(52) * Math.Sqrt(ST.E / ST.Fy)
                    SR = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61402) & CStr(Math.Round(Lamdar, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61729)
                    STOCR.Add_SimpleText(SR)
                End If

                RPSc = Lamdar

                ' Ties count as within the limit. If Lamda were NaN, neither branch would run, so
                ' WFAisc_LTB would keep its earlier value and SR would still hold the limit text.
                If Lamda <= Lamdar Then
                    WFAisc_LTB = BinaryResources.GetInt(1)
                    SR = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57941) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59107)

                ElseIf Lamda > Lamdar Then
                    WFAisc_LTB = BinaryResources.GetInt(0)
                    SR = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57811) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59958)
                End If
                STOCR.Add_SimpleText(SR)
                WFAisc_FLB = WFAisc_LTB

                SR = TextDecoder.Decode("", 62342)
                STOCR.Add_SimpleText(SR)
                ' The second ratio has the same form using D, and it is tested against the same
                ' Lamdar as the flange ratio.
                Lamda = (ST.D - BinaryResources.GetDouble(43) * ST.tP) / ST.tP
                Dim eq10 As String() = New String(BinaryResources.GetInt(19) - 1) {}
                eq10(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63519)
                eq10(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
                eq10(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59259)
                eq10(BinaryResources.GetInt(2)) = CStr(Math.Round(ST.D, BinaryResources.GetInt(2)))
                eq10(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57871)
                eq10(BinaryResources.GetInt(16)) = CStr(Math.Round(ST.tP, BinaryResources.GetInt(2)))
                eq10(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 58752)
                eq10(BinaryResources.GetInt(18)) = CStr(Math.Round(Lamda, BinaryResources.GetInt(2)))
                SR = String.Concat(eq10)
                STOCR.Add_SimpleText(SR)

                If Lamda <= Lamdar Then
                    WFTi_f = BinaryResources.GetInt(1)
                    SR = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57941) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59625)
                ElseIf Lamda > Lamdar Then
                    WFTi_f = BinaryResources.GetInt(0)
                    SR = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57811) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62505)
                End If
                STOCR.Add_SimpleText(SR)
                ' The secondary web flag mirrors WFTi_f, just as WFAisc_FLB mirrored WFAisc_LTB
                ' above.
                WFTi_w = WFTi_f
                ' On this path RPSt equals RPSc, since both walls share one limit.
                RPSt = Lamdar
            End If

            ' The result is the numerically larger code, so which verdict governs depends on how
            ' the GetInt values order. For type GetInt(0) the two flags are equal, so the return
            ' is just that code.
            Return Math.Max(WFTi_f, WFAisc_LTB)
        End Function
    End Class
End Module
