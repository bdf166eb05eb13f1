' Computes a minor-axis flexural capacity for a steel beam section, appends its working steps as
' text lines to the list S, and returns that capacity scaled by the code object's Height. The
' method branches on the section's Type code: one group is checked on flange slenderness bf/tf,
' another on wall slenderness D/tP, and a third on two plate slenderness ratios, each handled by a
' Select Case. Each branch can only lower Mny from a starting strength, and records a
' governing-state label in LB, which the caller reads back because it is passed ByRef. All paths
' end at the label J, which logs and returns the final value.
Partial Module SteelDesignChecks

    Partial Public Class BeamChecker

        ''' <summary>
        ''' Lines are appended to S in calculation order, and LB is overwritten by reference. If no
        ''' Type block runs, Mny keeps Double's default of zero, so the return value is zero.
        ''' </summary>
        Public Function MuY_AISC_360_10(ByRef B As SteelBeamXml.SteelBeamSection, ByRef C As SteelBeamXml.BeamCheckData, ByRef E As SteelCodes.SteelCode, ByRef LB As String, ByRef S As List(Of String)) As Double

            ''Check Flexural

            Dim lamda_limit As Integer
            Dim lamda_limit_minor As Integer

            Dim Fe As Double
            Dim My As Double

            Dim F_cr As Double
            Dim Fne As Double

            Dim Lamda_pf As Double
            Dim Lamda_rf As Double
            Dim Lamda_f As Double
            Dim Phi_b As Double
            Dim Mnx As Double
            Dim Mny As Double
            Dim MnX_LTB As Double

            Dim Lp As Double
            Dim Lr As Double
            Dim Lamda_b As Double
            Dim UnBrace As Double 'L

            ' Phi_b is read once here. The first block subtracts it from Fy to form F_cr and
            ' prints it.
            Phi_b = BinaryResources.GetDouble(85)

            ' str is reused as the heading text for later branches, so its content at any S.Add
            ' depends on which branch last assigned it.
            Dim str As String = TextDecoder.Decode("", 61353)

            S.Add(TextDecoder.Decode("", 63300) & str & TextDecoder.Decode("", 63236))


            ' Or evaluates all four tests. The block runs when the Type matches any of the three
            ' codes or the section is marked custom.
            If B.Type = BinaryResources.GetInt(1) Or B.Type = BinaryResources.GetInt(2) Or B.IsCustom = True Or B.Type = BinaryResources.GetInt(21) Then


                ' The larger of Zyy and Syy is multiplied by Fy, e.g. Zyy = 20, Syy = 15, Fy = 50
                ' gives Mnx = 1000.
                Mnx = System.Math.Max(B.Zyy, B.Syy) * B.Fy

                S.Add(TextDecoder.Decode("", 63350) & System.Math.Round(Mnx, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58685))


                My = BinaryResources.GetDouble(9) * B.Fy * B.Syy

                S.Add(TextDecoder.Decode("", 58781) & System.Math.Round(My, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58685))


                F_cr = B.Fy - Phi_b

                S.Add(TextDecoder.Decode("", 57765) & System.Math.Round(Phi_b, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62338))
                S.Add(TextDecoder.Decode("", 60697) & System.Math.Round(F_cr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62338))

                ' Flange ratio, e.g. bf = 8, tf = 0.5 gives 16. The lower limit scales with E/Fy
                ' and the upper with E/F_cr, each raised to the same resource power.
                Lamda_f = B.bf / B.tf
                Lamda_pf = BinaryResources.GetDouble(968) * (B.E / B.Fy) ^ BinaryResources.GetDouble(17)
                Lamda_rf = BinaryResources.GetDouble(9) * (B.E / F_cr) ^ BinaryResources.GetDouble(17)

                ' Mny starts as the smaller of Mnx and a resource multiple of Syy*Fy, and every
                ' later step only replaces it with something smaller.
                Mny = System.Math.Min(Mnx, BinaryResources.GetDouble(230) * B.Syy * B.Fy)

                S.Add(TextDecoder.Decode("", 59719) & System.Math.Round(Mny, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58685))

                ' Default label. The noncompact branch always replaces it, and the slender branch
                ' replaces it only when its strength governs.
                LB = TextDecoder.Decode("", 61275) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59765) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63489)


                ' The two inner Ifs are separate statements, but their tests (<= Lamda_rf and >
                ' Lamda_rf) are complementary, so exactly one of them runs.
                If Lamda_pf < Lamda_f Then
                    If Lamda_f <= Lamda_rf Then
                        LB = TextDecoder.Decode("", 59806) : S.Add(TextDecoder.Decode("", 63300) & LB & TextDecoder.Decode("", 63236))

                        str = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58029) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59765) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59264)
                        S.Add(TextDecoder.Decode("", 63300) & str & TextDecoder.Decode("", 63236))

                        ' Straight-line interpolation from Mnx at Lamda_pf to a resource multiple
                        ' of Syy*Fy at Lamda_rf. With Lamda_f halfway between the limits, MnX_LTB
                        ' lands halfway between those two moments.
                        MnX_LTB = Mnx - (Mnx - BinaryResources.GetDouble(2) * B.Syy * B.Fy) * (Lamda_f - Lamda_pf) / (Lamda_rf - Lamda_pf)

                        S.Add(TextDecoder.Decode("", 62166) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58854) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58541) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63699) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60503) & (System.Math.Round(MnX_LTB, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 57404))

                        If MnX_LTB < Mny Then
                            Mny = MnX_LTB
                            S.Add(TextDecoder.Decode("", 60332) & (System.Math.Round(Mny, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 58685))
                        End If

                    End If
                    If Lamda_f > Lamda_rf Then
                        str = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60855) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59264) : S.Add(TextDecoder.Decode("", 63300) & str & TextDecoder.Decode("", 63236))
                        ' The slender-flange stress falls as Lamda_f rises, following a resource
                        ' power of Lamda_f. It is then applied to Syy.
                        Fne = BinaryResources.GetDouble(972) * B.E / (Lamda_f ^ BinaryResources.GetDouble(11))
                        MnX_LTB = Fne * B.Syy

                        S.Add(TextDecoder.Decode("", 59992) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57460) & (System.Math.Round(Fne, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59234))
                        S.Add(TextDecoder.Decode("", 58930) & (System.Math.Round(MnX_LTB, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 60270))


                        If MnX_LTB < Mny Then
                            LB = TextDecoder.Decode("", 60143)

                            Mny = MnX_LTB
                            S.Add(TextDecoder.Decode("", 60332) & (System.Math.Round(Mny, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 58685))

                        End If
                    End If


                Else
                    ' With a compact flange, only the default label is logged, and Mny keeps the
                    ' value set before the slenderness test.
                    S.Add(TextDecoder.Decode("", 63300) & LB & TextDecoder.Decode("", 63236))
                End If

            End If

            If B.Type = BinaryResources.GetInt(0) Then

                ' All three limits are proportional to E/Fy. Fe holds a slenderness bound here,
                ' since it is compared with Lamda_f.
                Lamda_f = B.D / B.tP
                Lamda_pf = BinaryResources.GetDouble(827) * (B.E / B.Fy)
                Lamda_rf = (BinaryResources.GetDouble(146) * B.E / B.Fy)
                Fe = BinaryResources.GetDouble(23) * B.E / B.Fy

                ' Beyond Fe, Mny is set to a resource constant, and GoTo J skips every later
                ' check.
                If Lamda_f > Fe Then
                    Mny = BinaryResources.GetDouble(8)
                    LB = TextDecoder.Decode("", 59936) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59764) : S.Add(TextDecoder.Decode("", 63300) & LB & TextDecoder.Decode("", 63236))
                    GoTo J
                End If

                ' The ElseIf arms use inline If expressions that yield 1 when Lamda_f exceeds
                ' Lamda_rf or Fe, and compare that result with GetInt(1). If no arm matches, this
                ' block leaves Mny unassigned.
                If Lamda_f <= Lamda_pf Then
                    LB = TextDecoder.Decode("", 59380) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59765) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63505) : S.Add(TextDecoder.Decode("", 63300) & LB & TextDecoder.Decode("", 63236))
                    Mny = B.Fy * B.Zyy
                    S.Add(TextDecoder.Decode("", 62320) & (System.Math.Round(Mny, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 62618))

                ElseIf Lamda_f > Lamda_pf And If(Not Lamda_f <= Lamda_rf, 1, 0) = BinaryResources.GetInt(1) Then

                    LB = TextDecoder.Decode("", 59380) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59765) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63164) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61880) : S.Add(TextDecoder.Decode("", 63300) & LB & TextDecoder.Decode("", 63236))
                    ' A resource multiple of E divided by D/tP, plus Fy, gives a stress, which is
                    ' multiplied by Syy.
                    Mny = (BinaryResources.GetDouble(980) * B.E / (B.D / B.tP) + B.Fy) * B.Syy

                    S.Add(TextDecoder.Decode("", 58494) & (System.Math.Round(Mny, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58129))

                ElseIf Lamda_f > Lamda_rf And If(Not Lamda_f <= Fe, 1, 0) = BinaryResources.GetInt(1) Then

                    ' Here the stress is purely elastic: a resource factor times E over D/tP,
                    ' multiplied by Syy.
                    Mny = BinaryResources.GetDouble(429) * B.E * B.Syy / (B.D / B.tP)
                    LB = TextDecoder.Decode("", 62312) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61923) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60335)

                    S.Add(TextDecoder.Decode("", 59580) & System.Math.Round(Mny, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61926))

                End If

            End If


            'Strong axis


            If B.Type = BinaryResources.GetInt(3) Then

                ' For this type, Mnx uses Zxx and also seeds Mny, so the two plate checks below
                ' can only lower it.
                Mnx = B.Fy * B.Zxx
                Mny = Mnx
                LB = TextDecoder.Decode("", 63462)

                ' First ratio: D minus a multiple of tf, divided by tf. Lp and Lr both scale with
                ' sqrt(E/Fy).
                UnBrace = B.D - BinaryResources.GetDouble(11) * B.tf
                Lp = BinaryResources.GetDouble(974) * System.Math.Sqrt(B.E / B.Fy)
                Lr = BinaryResources.GetDouble(52) * System.Math.Sqrt(B.E / B.Fy)
                Lamda_b = UnBrace / B.tf


                ' The codes come from the resource table and are matched by Select Case against
                ' the literals 1, 2 and 0. A code that matches neither case 1 nor case 2 leaves
                ' Mny unchanged.
                If Lamda_b <= Lp Then
                    lamda_limit = BinaryResources.GetInt(1)
                ElseIf Lamda_b > Lp And If(Not Lamda_b <= Lr, 1, 0) = BinaryResources.GetInt(1) Then
                    lamda_limit = BinaryResources.GetInt(0)
                ElseIf Lamda_b > Lr Then
                    lamda_limit = BinaryResources.GetInt(3)
                End If

                ' F_cr holds a moment here, Fy*Syy, and caps both the second case and the
                ' minor-ratio check.
                F_cr = B.Fy * B.Syy




                Select Case lamda_limit
                    Case 1
                        ' Linear reduction from Mnx toward Fy*Syy, driven by Lamda_b*sqrt(Fy/E).
                        ' Min stops the result from rising above Mnx when the factor turns
                        ' negative.
                        MnX_LTB = Mnx - (Mnx - B.Fy * B.Syy) * (BinaryResources.GetDouble(981) * Lamda_b * System.Math.Sqrt(B.Fy / B.E) - BinaryResources.GetDouble(15))
                        MnX_LTB = System.Math.Min(Mnx, MnX_LTB)

                        If MnX_LTB < Mny Then
                            LB = TextDecoder.Decode("", 57620)
                        End If

                        Mny = System.Math.Min(MnX_LTB, Mny)


                    Case 2
                        Dim Sx As Double
                        Dim SLR As Double
                        Dim lamda_r As Double

                        ' lamda_r is capped at UnBrace. Sx builds a second-moment term from two
                        ' strips of width lamda_r and thickness tw, and SLR subtracts it from Iyy
                        ' and divides by a resource fraction of D.
                        lamda_r = BinaryResources.GetDouble(107) * B.tw * System.Math.Sqrt(B.E / B.Fy) * (BinaryResources.GetDouble(9) - (((BinaryResources.GetDouble(968)) / Lamda_b * System.Math.Sqrt(BinaryResources.GetDouble(193) / B.Fy))))
                        lamda_r = System.Math.Min(lamda_r, UnBrace)
                        Sx = BinaryResources.GetDouble(11) * (lamda_r * B.tw ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95) + lamda_r * B.tw * (BinaryResources.GetDouble(17) * B.D - BinaryResources.GetDouble(17) * B.tw) ^ BinaryResources.GetDouble(11))

                        SLR = (B.Iyy - Sx) / (BinaryResources.GetDouble(17) * B.D)

                        MnX_LTB = B.Fy * (SLR)

                        ' The cap at F_cr keeps this case at or below Fy*Syy.
                        MnX_LTB = System.Math.Min(MnX_LTB, F_cr)
                        If MnX_LTB < Mny Then
                            LB = TextDecoder.Decode("", 60931)
                        End If
                        Mny = System.Math.Min(MnX_LTB, Mny)


                    Case 0

                End Select



                ' The second ratio reuses the same locals with bf, tf and tw, so the first ratio's
                ' values are discarded from here on.
                UnBrace = B.bf - BinaryResources.GetDouble(11) * B.tf
                Lp = BinaryResources.GetDouble(975) * System.Math.Sqrt(B.E / B.Fy)
                Lr = BinaryResources.GetDouble(445) * System.Math.Sqrt(B.E / B.Fy)
                Lamda_b = UnBrace / B.tw

                If Lamda_b <= Lp Then
                    lamda_limit_minor = BinaryResources.GetInt(1)
                ElseIf Lamda_b > Lp And If(Not Lamda_b <= Lr, 1, 0) = BinaryResources.GetInt(1) Then
                    lamda_limit_minor = BinaryResources.GetInt(0)
                ElseIf Lamda_b > Lr Then
                    lamda_limit_minor = BinaryResources.GetInt(3)
                End If

                Select Case lamda_limit_minor

                    Case 0


                    Case 1
                        ' Same linear form as the first ratio, with its own resource factors,
                        ' reduced toward F_cr. Mny and LB change only when the result is smaller.
                        MnX_LTB = Mnx - (Mnx - F_cr) * (BinaryResources.GetDouble(982) * Lamda_b * System.Math.Sqrt(B.Fy / B.E) - BinaryResources.GetDouble(983))

                        MnX_LTB = System.Math.Min(MnX_LTB, Mnx)


                        If MnX_LTB < Mny Then
                            LB = TextDecoder.Decode("", 62680)
                            Mny = MnX_LTB
                        End If

                    Case 2

                        ' This case sets Mny to a resource constant outright, replacing any
                        ' smaller value from the first ratio.
                        Mny = BinaryResources.GetDouble(8)
                        LB = TextDecoder.Decode("", 60945)

                End Select


            End If

' J is reached by falling through or through the wall-slenderness GoTo. The logged figure and the
' return value use the same expression, E.Height*Mny divided by one resource constant, so they
' always match.
J:

            S.Add(TextDecoder.Decode("", 63300) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63625) & (System.Math.Round(E.Height, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58969) & (System.Math.Round(Mny, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 63510) & System.Math.Round(E.Height * Mny / BinaryResources.GetDouble(95), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60325))

            MuY_AISC_360_10 = E.Height * Mny / BinaryResources.GetDouble(95)

        End Function

    End Class

End Module
