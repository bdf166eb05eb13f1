' PHẦN TÍNH TOÁN KẾT CẤU AISC
Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Computes the y-axis bending capacity, branching on section.Type. Mr2 holds the running
        ''' nominal capacity: each block sets a starting value, and later checks may replace it with
        ''' a lower one. OC receives the text of the governing case, and every intermediate value is
        ''' appended to report.Formulas in the order computed, so moving statements also reorders
        ''' the printed report. Returns steelCode.Height × Mr2 divided by GetDouble(95).
        ''' </summary>
        Public Function MuY_AISC_360_22(ByRef section As SteelBeamXml.SteelBeamSection, ByRef beamData As SteelBeamXml.BeamCheckData, ByRef steelCode As SteelCodes.SteelCode, ByRef OC As String, ByRef report As FormulaFormatting.FractionBuilder) As Double
            Dim l1 As Integer, l2 As Integer
            Dim Mp As Double
            Dim Fr As Double = BinaryResources.GetDouble(85)
            Dim FL As Double

            Dim Mr1, Mr2 As Double, Mcr1, Mcr2 As Double
            Dim lp As Double, lr As Double, l As Double

            ' ocn is scratch text for one report line at a time and is rebuilt before each use.
            Dim ocn As String = TextDecoder.Decode("", 62417)
            ' This report line is written before any section-type test, so it appears on every
            ' call.
            report.Formulas.Add(TextDecoder.Decode("", 62271) & ocn & TextDecoder.Decode("", 62384))
            ' VB Or evaluates every operand. IsCustom sends a custom section here whatever its
            ' Type is, so a custom section whose Type also matches a later block runs both blocks,
            ' and the later block's assignments to Mr2 are the ones that remain.
            If section.Type = BinaryResources.GetInt(1) Or section.Type = BinaryResources.GetInt(2) Or section.IsCustom Then

                ''Vùng cánh chịu nén
                Mp = System.Math.Max(section.Zyy, section.Syy) * section.Fy
                ' Mp takes the larger of Zyy and Syy times Fy, so Mp is never below Syy·Fy.
                report.Formulas.Add(TextDecoder.Decode("", 59076) & System.Math.Round(Mp, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62378))
                'Vùng cánh chịu kéo
                Mr1 = BinaryResources.GetDouble(9) * section.Fy * section.Syy
                report.Formulas.Add(TextDecoder.Decode("", 63198) & System.Math.Round(Mr1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62378))

                FL = section.Fy - Fr
                report.Formulas.Add(TextDecoder.Decode("", 58108) & System.Math.Round(Fr, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60716))
                report.Formulas.Add(TextDecoder.Decode("", 59660) & System.Math.Round(FL, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60716))

                ' Flange slenderness bf/tf. A zero tf gives infinity, which lands in the l > lr
                ' branch.
                l = section.bf / section.tf
                lp = BinaryResources.GetDouble(968) * (section.E / section.Fy) ^ BinaryResources.GetDouble(17)
                lr = BinaryResources.GetDouble(9) * (section.E / FL) ^ BinaryResources.GetDouble(17)
                '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
                ''Nếu thanh cánh nén thuộc hàng 1
                Mr2 = System.Math.Min(Mp, BinaryResources.GetDouble(230) * section.Syy * section.Fy)
                ' Mr2 starts at the smaller of Mp and a constant times Syy·Fy. The slenderness
                ' branches below only replace it with a lower value.
                report.Formulas.Add(TextDecoder.Decode("", 59422) & System.Math.Round(Mr2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62378))

                OC = TextDecoder.Decode("", 62235) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58712) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61822)
                ' Three regimes: l ≤ lp keeps Mr2, lp < l ≤ lr interpolates linearly, and l > lr
                ' uses the elastic formula. The two inner Ifs cannot both run, because one needs l
                ' ≤ lr and the other l > lr.
                If l > lp Then
                    If l <= lr Then
                        OC = TextDecoder.Decode("", 58898)
                        report.Formulas.Add(TextDecoder.Decode("", 62271) & OC & TextDecoder.Decode("", 62384))
                        ocn = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60821) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58712) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63522)
                        report.Formulas.Add(TextDecoder.Decode("", 62271) & ocn & TextDecoder.Decode("", 62384))

                        ' Linear interpolation in l. At l = lp it gives Mp, and at l = lr it gives
                        ' GetDouble(2)·Syy·Fy. Halfway between the limits it gives the average of
                        ' those two moments.
                        Mcr1 = Mp - (Mp - BinaryResources.GetDouble(2) * section.Syy * section.Fy) * (l - lp) / (lr - lp)
                        report.Formulas.Add(TextDecoder.Decode("", 60741) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59407) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58384) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60859) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59002) & System.Math.Round(Mcr1, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61068))
                        If Mcr1 < Mr2 Then
                            Mr2 = Mcr1
                            report.Formulas.Add(TextDecoder.Decode("", 58073) & System.Math.Round(Mr2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62378))
                        End If
                    End If
                    If l > lr Then
                        ocn = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58321) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63522)
                        report.Formulas.Add(TextDecoder.Decode("", 62271) & ocn & TextDecoder.Decode("", 62384))
                        Mcr2 = BinaryResources.GetDouble(2) * section.E / (l ^ BinaryResources.GetDouble(11))
                        Mcr1 = Mcr2 * section.Syy
                        report.Formulas.Add(TextDecoder.Decode("", 59304) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58934) & System.Math.Round(Mcr2, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57465))
                        report.Formulas.Add(TextDecoder.Decode("", 62275) & System.Math.Round(Mcr1, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58959))

                        ' Unlike the interpolation branch, OC changes here only when the elastic
                        ' moment governs.
                        If Mcr1 < Mr2 Then
                            OC = TextDecoder.Decode("", 59130)
                            Mr2 = Mcr1
                            report.Formulas.Add(TextDecoder.Decode("", 58073) & System.Math.Round(Mr2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62378))

                        End If
                    End If
                Else
                    report.Formulas.Add(TextDecoder.Decode("", 62271) & OC & TextDecoder.Decode("", 62384))
                End If
                '%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
            End If
            'Kiểm tra sức kháng uốn của bản bụng(F4.1,table B4.1b):
            If section.Type = BinaryResources.GetInt(0) Then


                ' Web slenderness D/tP is compared against three limits. Mcr1 holds the upper
                ' slenderness limit here, not a moment.
                l = section.D / section.tP
                lr = BinaryResources.GetDouble(146) * section.E / section.Fy
                lp = BinaryResources.GetDouble(827) * section.E / section.Fy
                Mcr1 = BinaryResources.GetDouble(23) * section.E / section.Fy

                ' The upper limit is tested first. Above it, Mr2 becomes a constant and the GoTo
                ' jumps to WriteResult, which skips the type GetInt(3) and GetInt(16)/GetInt(17)
                ' blocks.
                If l > Mcr1 Then
                    Mr2 = BinaryResources.GetDouble(8)


                    OC = TextDecoder.Decode("", 59340) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60031)
                    report.Formulas.Add(TextDecoder.Decode("", 62271) & OC & TextDecoder.Decode("", 62384))
                    GoTo WriteResult
                ElseIf l <= lp Then
                    OC = TextDecoder.Decode("", 61222) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58712) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63194)
                    report.Formulas.Add(TextDecoder.Decode("", 62271) & OC & TextDecoder.Decode("", 62384))
                    ' Web at or below lp: full plastic capacity Fy·Zyy.
                    Mr2 = section.Fy * section.Zyy

                    report.Formulas.Add(TextDecoder.Decode("", 62438) & System.Math.Round(Mr2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60314))

                ElseIf l > lp And l <= lr Then
                    OC = TextDecoder.Decode("", 61222) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58712) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61787) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57850)
                    report.Formulas.Add(TextDecoder.Decode("", 62271) & OC & TextDecoder.Decode("", 62384))
                    ' Stress is constant·E/(D/tP) + Fy, multiplied by Syy. The expression
                    ' recomputes D/tP, which equals l.
                    Mr2 = (BinaryResources.GetDouble(980) * section.E / (section.D / section.tP) + section.Fy) * section.Syy
                    report.Formulas.Add(TextDecoder.Decode("", 59305) & System.Math.Round(Mr2, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60898))


                ElseIf l > lr And l <= Mcr1 Then
                    ' Between lr and the upper limit, the stress constant·E/(D/tP) has no Fy term
                    ' and is multiplied by Syy.
                    Mr2 = BinaryResources.GetDouble(429) * section.E * section.Syy / (section.D / section.tP)
                    OC = TextDecoder.Decode("", 59470) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57566) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62330)
                    report.Formulas.Add(TextDecoder.Decode("", 61543) & System.Math.Round(Mr2, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57599))
                End If
            End If
            'Kiểm tra sức kháng uốn -Trục bất kỳ của tiết diện thép chữ I(F4-6)
            If section.Type = BinaryResources.GetInt(3) Then
                ' Mr2 and Mp both start at Fy·Zyy with a default OC. The web, flange and
                ' lateral-torsional checks that follow may then lower Mr2.
                Mr2 = section.Fy * section.Zyy
                Mp = Mr2
                OC = TextDecoder.Decode("", 61586)

                Dim hc As Double

                Dim l1P, l3, l4 As Double
                hc = section.D - BinaryResources.GetDouble(11) * section.tf
                lp = BinaryResources.GetDouble(974) * System.Math.Sqrt(section.E / section.Fy)
                lr = BinaryResources.GetDouble(52) * System.Math.Sqrt(section.E / section.Fy)
                l = hc / section.tw
                If l <= lp Then
                    l1 = BinaryResources.GetInt(1)
                ElseIf l > lp And l <= lr Then
                    l1 = BinaryResources.GetInt(0)
                ElseIf l > lr Then
                    l1 = BinaryResources.GetInt(3)
                End If
                ' Mry = Syy·Fy is reused by the web reduced-modulus case, the flange interpolation
                ' and the inelastic lateral-torsional formula.
                Dim Mry As Double = section.Syy * section.Fy

                Select Case l1
                    Case 1
                        ' Interpolates from Mp at lp down to Fy·Syy at lr. It is capped at Mp, and
                        ' OC changes only if the result lies below the current Mr2.
                        l1P = Mp - (Mp - section.Fy * section.Syy) * (l - lp) / (lr - lp)
                        ocn = TextDecoder.Decode("", 58422) & System.Math.Round(l1P, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57719)
                        report.Formulas.Add(TextDecoder.Decode("", 58276) & ocn & TextDecoder.Decode("", 62384))
                        l1P = System.Math.Min(Mp, l1P)
                        If l1P < Mr2 Then
                            OC = TextDecoder.Decode("", 62759)
                        End If
                        Mr2 = System.Math.Min(l1P, Mr2)


                    Case 2
                        Dim lambdaa, l4P As Double
                        lambdaa = BinaryResources.GetDouble(107) * section.tw * System.Math.Sqrt(section.E / section.Fy) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(968) / l * System.Math.Sqrt(BinaryResources.GetDouble(193) / section.Fy))
                        lambdaa = System.Math.Min(lambdaa, hc)
                        ocn = TextDecoder.Decode("", 63029) & System.Math.Round(lambdaa, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63083)

                        report.Formulas.Add(TextDecoder.Decode("", 58276) & ocn & TextDecoder.Decode("", 62384))

                        l3 = section.tf * (section.bf - lambdaa) * (BinaryResources.GetDouble(17) * (section.D - BinaryResources.GetDouble(17) * section.tf)) ^ BinaryResources.GetDouble(11)

                        ocn = TextDecoder.Decode("", 59947) & System.Math.Round(l3, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58724)
                        report.Formulas.Add(TextDecoder.Decode("", 58276) & ocn & TextDecoder.Decode("", 62384))

                        ' The reduced inertia divided by GetDouble(17)·D gives l4. Fy·l4, capped
                        ' at Mry, is then compared with Mr2.
                        l4 = (section.Ixx - l3) / (BinaryResources.GetDouble(17) * section.D)
                        ocn = TextDecoder.Decode("", 63596) & System.Math.Round(l4, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58027)
                        l4P = section.Fy * l4
                        l4P = System.Math.Min(l4P, Mry)
                        report.Formulas.Add(TextDecoder.Decode("", 58276) & ocn & TextDecoder.Decode("", 62384))
                        If l4P < Mr2 Then
                            OC = TextDecoder.Decode("", 62618)
                        End If
                        Mr2 = System.Math.Min(l4P, Mr2)


                    Case 0

                End Select
                '##################### kiểm tra cho cánh ############################################
                hc = section.bf - BinaryResources.GetDouble(11) * section.tw
                l = hc / (section.tf)

                lp = BinaryResources.GetDouble(975) * System.Math.Sqrt(section.E / section.Fy)
                lr = BinaryResources.GetDouble(445) * System.Math.Sqrt(section.E / section.Fy)
                If l <= lp Then
                    l2 = BinaryResources.GetInt(1)
                ElseIf l > lp And l <= lr Then
                    l2 = BinaryResources.GetInt(0)
                ElseIf l > lr Then
                    l2 = BinaryResources.GetInt(3)
                End If
                Select Case l2
                    Case 1
                        Dim lambdaar As Double
                        ' Interpolates from Mp at lp to Mry at lr, capped at Mp. Mr2 and OC change
                        ' only when this result is lower.
                        lambdaar = (Mp - (Mp - Mry) * (l - lp) / (lr - lp))
                        ocn = TextDecoder.Decode("", 63251) & System.Math.Round(lambdaar, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60521)
                        report.Formulas.Add(TextDecoder.Decode("", 58276) & ocn & TextDecoder.Decode("", 62384))
                        lambdaar = System.Math.Min(lambdaar, Mp)
                        If lambdaar < Mr2 Then
                            OC = TextDecoder.Decode("", 58637)
                            Mr2 = lambdaar
                        End If

                    Case 2

                        Mr2 = BinaryResources.GetDouble(8)


                        Dim lambdaaf As Double
                        ' tw cancels out, so lambdaaf equals GetDouble(11)·hc/D. For example, hc =
                        ' D/2 gives GetDouble(11)/2.
                        lambdaaf = BinaryResources.GetDouble(11) * hc * section.tw / (section.D * section.tw)
                        ocn = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60642) & System.Math.Round(lambdaaf, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62368)
                        report.Formulas.Add(TextDecoder.Decode("", 62271) & ocn & TextDecoder.Decode("", 62384))
                        Dim k As Double
                        k = BinaryResources.GetDouble(9) - lambdaaf / (BinaryResources.GetDouble(510) + BinaryResources.GetDouble(443) * lambdaaf) * ((section.bf - BinaryResources.GetDouble(11) * section.tw) / (section.tf) - BinaryResources.GetDouble(445) * System.Math.Sqrt(section.E / section.Fy))
                        ocn = TextDecoder.Decode("", 59727) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63356) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59123) & System.Math.Round(k, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59791)
                        report.Formulas.Add(TextDecoder.Decode("", 62271) & ocn & TextDecoder.Decode("", 62384))

                        Mr2 = k * section.Fy * section.Sxx

                        ocn = TextDecoder.Decode("", 62917) & System.Math.Round(Mr2, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61860)
                        OC = TextDecoder.Decode("", 58054)
                    Case 0

                End Select

                Dim lpLtb, lbLtb As Double
                lpLtb = BinaryResources.GetDouble(616) * section.E * section.rX * System.Math.Sqrt(section.J * section.A / Mp)
                lbLtb = System.Math.Min(beamData.Lb * BinaryResources.GetDouble(95), beamData.Ly * BinaryResources.GetDouble(95))
                ' An unbraced length at or below lpLtb leaves Mr2 unchanged. Beyond lrLtb the
                ' elastic formula applies, and between the two limits the inelastic interpolation
                ' applies.
                If lbLtb > lpLtb Then
                    Dim lrLtb As Double = BinaryResources.GetDouble(11) * section.E * section.rX * System.Math.Sqrt(section.J * section.A / (BinaryResources.GetDouble(2) * section.Fy * section.Sxx))
                    If lbLtb > lrLtb Then
                        ' The elastic moment is proportional to beamData.Eccentricity and
                        ' inversely proportional to lbLtb/rY, so doubling lbLtb halves it.
                        Dim mnElastic As Double = BinaryResources.GetDouble(11) * section.E * beamData.Eccentricity * System.Math.Sqrt(section.J * section.A) / (lbLtb / section.rY)
                        If mnElastic < Mr2 Then
                            Mr2 = mnElastic
                            OC = TextDecoder.Decode("", 59778)
                        End If
                    Else
                        ' Interpolates from Mp at lpLtb to GetDouble(2)·Mry at lrLtb, scaled by
                        ' Eccentricity and capped at Mp.
                        Dim mnInelastic As Double = beamData.Eccentricity * (Mp - (Mp - BinaryResources.GetDouble(2) * Mry) * (lbLtb - lpLtb) / (lrLtb - lpLtb))
                        mnInelastic = System.Math.Min(mnInelastic, Mp)
                        If mnInelastic < Mr2 Then
                            Mr2 = mnInelastic
                            OC = TextDecoder.Decode("", 58619)
                        End If
                    End If
                End If
            End If

            If section.Type = BinaryResources.GetInt(17) Or section.Type = BinaryResources.GetInt(16) Then
                ' For these types Mr2 is simply Fy·Syy, replacing any value set earlier.
                Mr2 = section.Fy * section.Syy
            End If

WriteResult:
            report.Formulas.Add(TextDecoder.Decode("", 62271) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57405) & System.Math.Round(steelCode.Height, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62837) & System.Math.Round(Mr2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63216) & System.Math.Round(steelCode.Height * Mr2 / BinaryResources.GetDouble(95), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57825))

            ' If no block matched section.Type, Mr2 keeps the default Double value 0, and the
            ' method returns 0.
            Return steelCode.Height * Mr2 / BinaryResources.GetDouble(95)

        End Function

    End Class

End Module
