Partial Module SteelDesignChecks


    Partial Public Class BeamChecker


#Region "Steel Beam AASHTO 2000 LRFD"
        ''' <summary>
        ''' Returns the factored x-axis moment capacity and sets rs_ to a label naming the governing
        ''' case. Vux carries the x moment demand that the caller passes in. The function's own
        ''' return variable is first used as a combined axial-plus-bending stress and is only
        ''' replaced by the capacity on the last line.
        ''' </summary>
        Public Function MuX_AASHTO_2000_LRFD(ByRef steelProfile As SteelBeamXml.SteelBeamSection, ByRef bp As SteelBeamXml.BeamCheckData, ByVal Pmax As Double, ByVal Vux As Double, ByVal Eux As Double, ByRef cF As SteelCodes.SteelCode, ByRef rs_ As String) As Double
            Dim Mn As Double
            Dim Mu As Double
            Dim Mu_ As Double
            Dim Fmin As Double
            Dim Lp As Double
            Dim Lr As Double
            Dim plasticStress As Double = BinaryResources.GetDouble(8)
            ' Combined demand stress P/A + |M·factor|/Sxx. It is floored at the resource 455 value
            ' so that the square roots taken of it in the Rpg formulas always see a bounded value.
            MuX_AASHTO_2000_LRFD = Pmax / steelProfile.A + Math.Abs(Vux * BinaryResources.GetDouble(95)) / steelProfile.Sxx
            MuX_AASHTO_2000_LRFD = Math.Max(BinaryResources.GetDouble(455), MuX_AASHTO_2000_LRFD)
            Dim rt As Double
            Dim Rpg As Double
            ' The Eccentricity field serves as the moment-gradient factor Cb, with a lower bound.
            ' Example: an Eccentricity of zero yields the floor value.
            Dim Cb As Double = Math.Max(bp.Eccentricity, BinaryResources.GetDouble(890))
            'Web factors
            Dim Aw As Double
            Dim Iyc As Double
            Dim ValueFromTable_1999 As Double
            Dim halfDepth As Double
            Dim SxcAASHTO As Double
            Dim hc As Double
            Dim FslZXX As Double
            Dim tempVal_2 As Double
            Dim yieldMoment As Double
            Dim Lamba As Double
            Dim FL As Double
            Dim Lambda_rw As Double

            ' This is the flange-and-web branch. Every formula inside it reads the scaled Fy set
            ' on the next line.
            If steelProfile.Type = BinaryResources.GetInt(1) Or steelProfile.Type = BinaryResources.GetInt(2) Or steelProfile.IsCustom Or steelProfile.Type = BinaryResources.GetInt(21) Then
                ' Fy is scaled in place on the caller's section and divided back by the same
                ' factor at the end of this block. Code added in between must not return early, or
                ' the section keeps the scaled Fy.
                steelProfile.Fy *= BinaryResources.GetDouble(86)
                Eux = steelProfile.Sxx * steelProfile.Fy
                ' plasticStress stays at its initial resource 8 value. FslZXX is therefore Fy,
                ' capped by the Fmax that IsCompact may have lowered.
                FslZXX = steelProfile.Fy - plasticStress
                FslZXX = Math.Min(FslZXX, steelProfile.Fmax)
                Mu_ = MuX_AASHTO_2000_LRFD * steelProfile.Sxx * FslZXX
                ' When there is a moment, the shift is (P/A) divided by |M/Ixx|, which is the
                ' stress-to-curvature ratio. When there is no moment, the shift equals the
                ' clear-depth term itself.
                If Vux <> BinaryResources.GetDouble(8) Then
                    tempVal_2 = Pmax / steelProfile.A
                    tempVal_2 /= Math.Abs(Vux / steelProfile.Ixx)
                Else
                    tempVal_2 = steelProfile.D / BinaryResources.GetDouble(11) - steelProfile.tf
                End If
                ' hc is clamped between the floor at resource 455 and the clear-depth term
                ' D/GetDouble(11) − tf. With zero moment, the unclamped value is twice that term,
                ' so the min returns the term itself.
                hc = steelProfile.D / BinaryResources.GetDouble(11) - steelProfile.tf + tempVal_2
                hc = Math.Min(hc, steelProfile.D / BinaryResources.GetDouble(11) - steelProfile.tf)
                hc = Math.Max(hc, BinaryResources.GetDouble(455))
                ' Aw and Iyc describe the compression flange plus the web strip of height hc. rt =
                ' √(Iyc/Aw) is their radius of gyration about the weak axis.
                Aw = steelProfile.tw * hc + steelProfile.bf * steelProfile.tf
                Iyc = (steelProfile.tf * steelProfile.bf ^ BinaryResources.GetDouble(43) + hc * steelProfile.tw ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)
                rt = Math.Sqrt(Iyc / Aw)
                SxcAASHTO = AASHTO_Sxc(steelProfile.bf, steelProfile.tw, steelProfile.tf, hc)
                SxcAASHTO = steelProfile.Sxx
                Lambda_rw = BinaryResources.GetDouble(992) * rt / Math.Sqrt(steelProfile.Fy)
                FL = BinaryResources.GetDouble(993) * Iyc * steelProfile.D
                ' Fmin is a flange local-buckling stress that grows with tf/bf and is never
                ' allowed above Fy.
                Fmin = (BinaryResources.GetDouble(994) * steelProfile.tf / steelProfile.bf)
                Fmin = Fmin ^ BinaryResources.GetDouble(11)
                Fmin = Math.Min(Fmin, steelProfile.Fy)
                ' hc is compared with D/GetDouble(11), which picks the web slenderness constant
                ' used in both Rpg formulas.
                If hc <= (steelProfile.D / BinaryResources.GetDouble(11)) Then
                    'Zone 1
                    Lamba = BinaryResources.GetDouble(995)
                Else
                    Lamba = BinaryResources.GetDouble(996)
                End If
                ' This first branch is taken when the braced-length, flange-ratio and
                ' web-thickness terms all fall on the same side of their limits. The second branch
                ' is an alternative. If neither matches, Mn keeps its default of 0, and so the
                ' returned capacity is 0.
                If If(Not (bp.Lb * BinaryResources.GetDouble(95) <= BinaryResources.GetDouble(997) * steelProfile.bf * steelProfile.tf / (steelProfile.Fy * steelProfile.D)), 1, 0) = BinaryResources.GetInt(1) And If(Not (steelProfile.bf / steelProfile.tf <= BinaryResources.GetDouble(306)), 1, 0) = BinaryResources.GetInt(1) And If(Not (steelProfile.tw >= steelProfile.D / BinaryResources.GetDouble(91)), 1, 0) = BinaryResources.GetInt(1) Then
                    ' The compactness flags come from AASHTO_2000_LRFD_IsCompact, called earlier
                    ' in AASHTO_2000_LRFD_BeamCheck. Compact sections get the plastic moment
                    ' Fmax·Zxx.
                    If steelProfile.WebIsCompact = BinaryResources.GetInt(1) And steelProfile.FlangeIsCompact = BinaryResources.GetInt(1) Then
                        Mn = steelProfile.Fmax * steelProfile.Zxx
                        rs_ = TextDecoder.Decode("Compact", 62957)
                    Else
                        ' Rpg reduces the moment for web slenderness, measured as D/tw against a
                        ' limit that shrinks with the square root of the demand stress.
                        Rpg = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(679) * (hc * steelProfile.tw / (steelProfile.bf * steelProfile.tf)) * (steelProfile.D / steelProfile.tw - Lamba / Math.Sqrt(MuX_AASHTO_2000_LRFD))
                        yieldMoment = steelProfile.Fy * steelProfile.Sxx
                        Mn = Fmin * SxcAASHTO * Rpg
                        ' The reduced moment Fmin·Sxx·Rpg is capped at the yield moment Fy·Sxx,
                        ' with Fy still scaled. The label records whether the cap was applied.
                        If yieldMoment < Mn Then
                            rs_ = TextDecoder.Decode("", 61317)
                            Mn = yieldMoment
                        Else
                            rs_ = TextDecoder.Decode("", 61611)
                        End If
                    End If
                ElseIf bp.Lb * BinaryResources.GetDouble(95) > BinaryResources.GetDouble(997) * steelProfile.bf * steelProfile.tf / (steelProfile.Fy * steelProfile.D) Or steelProfile.bf / steelProfile.tf > BinaryResources.GetDouble(306) Or (steelProfile.tw < steelProfile.D / BinaryResources.GetDouble(91) And If(Not (Iyc / steelProfile.Iyy >= BinaryResources.GetDouble(16)), 1, 0) = BinaryResources.GetInt(1) And If(Not (Iyc / steelProfile.Iyy <= BinaryResources.GetDouble(247)), 1, 0) = BinaryResources.GetInt(1)) Then
                    halfDepth = steelProfile.D / BinaryResources.GetDouble(11)
                    Dim depthRatio As Double = steelProfile.D / halfDepth
                    ' ValueFromTable_1999 is the largest of a depth-ratio term, a D/hc term and a
                    ' fixed floor. The hc threshold at resource 22 chooses which depth ratio feeds
                    ' the first term.
                    If hc >= BinaryResources.GetDouble(22) Then
                        ValueFromTable_1999 = BinaryResources.GetDouble(998) * depthRatio ^ BinaryResources.GetDouble(11)
                        ValueFromTable_1999 = Math.Max(ValueFromTable_1999, BinaryResources.GetDouble(690) * (steelProfile.D / hc) ^ BinaryResources.GetDouble(11))
                        ValueFromTable_1999 = Math.Max(ValueFromTable_1999, BinaryResources.GetDouble(999))
                    Else
                        ValueFromTable_1999 = BinaryResources.GetDouble(1000) * (steelProfile.D / (steelProfile.D - halfDepth)) ^ BinaryResources.GetDouble(11)
                        ValueFromTable_1999 = Math.Max(ValueFromTable_1999, BinaryResources.GetDouble(690) * (steelProfile.D / hc) ^ BinaryResources.GetDouble(11))
                        ValueFromTable_1999 = Math.Max(ValueFromTable_1999, BinaryResources.GetDouble(999))
                    End If
                    Mu_ = BinaryResources.GetDouble(8)
                    ' A compact web, measured as hc/tw within Lamba/√Fy, uses the closed-form
                    ' buckling moment built from Cb, Iyc, J and Lb, capped at Sxx·Fy. Otherwise
                    ' the moment is found by comparing the braced length with Lp and Lr.
                    If hc / steelProfile.tw <= Lamba / Math.Sqrt(steelProfile.Fy) Then
                        Mu_ = BinaryResources.GetDouble(1001) * bp.Eccentricity * (Iyc / (bp.Lb * BinaryResources.GetDouble(95))) * Math.Sqrt(BinaryResources.GetDouble(1002) * steelProfile.J / Iyc + BinaryResources.GetDouble(986) * (steelProfile.D / (bp.Lb * BinaryResources.GetDouble(95)) ^ BinaryResources.GetDouble(11)))
                        Mu_ = Math.Min(Mu_, steelProfile.Sxx * steelProfile.Fy)
                        rs_ = TextDecoder.Decode("Mn2", 60087)
                    Else
                        Dim lmb As Double = bp.Lb * BinaryResources.GetDouble(95)
                        ' The braced length is split into three ranges. Up to Lp the full moment
                        ' Sxx·Fy applies. Between Lp and Lr the moment falls linearly with
                        ' distance and is scaled by Cb. Beyond Lr the moment falls with a power of
                        ' Lr/lmb.
                        If lmb <= Lp Then
                            Mu_ = (steelProfile.Sxx * steelProfile.Fy)
                            rs_ = TextDecoder.Decode("Mn3", 58369)
                        ElseIf lmb > Lp And If(Not (lmb <= Lr), 1, 0) = BinaryResources.GetInt(1) Then
                            Mu_ = Cb * steelProfile.Fy * SxcAASHTO * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * (lmb - Lp) / (Lr - Lp))
                            rs_ = TextDecoder.Decode("Mn4", 60981)
                        ElseIf lmb > Lr Then
                            Mu_ = Cb * steelProfile.Fy * SxcAASHTO / BinaryResources.GetDouble(11) * (Lr / lmb) ^ BinaryResources.GetDouble(11)
                            rs_ = TextDecoder.Decode("Mn5", 58909)
                        End If
                    End If
                    ' Rpg is 1 while D/tw stays within a limit set by ValueFromTable_1999 and the
                    ' demand stress. Otherwise Rpg is reduced and clamped between the resource 8
                    ' and 9 values.
                    If steelProfile.D / steelProfile.tw <= BinaryResources.GetDouble(1003) * Math.Sqrt(ValueFromTable_1999 / MuX_AASHTO_2000_LRFD) Then
                        Rpg = BinaryResources.GetDouble(9)
                    Else
                        Rpg = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(679) * (hc * steelProfile.tw / (steelProfile.bf * steelProfile.tf)) * (steelProfile.D / steelProfile.tw - Lamba / Math.Sqrt(Mu_ / SxcAASHTO))
                        Rpg = Math.Min(Rpg, BinaryResources.GetDouble(9))
                        Rpg = Math.Max(Rpg, BinaryResources.GetDouble(8))
                    End If

                    ' Whichever moment case was chosen above is scaled by Rpg, and a suffix is
                    ' appended to the label.
                    Mn = Mu_ * Rpg
                    rs_ = rs_ & TextDecoder.Decode("", 61300)
                End If

                ' This restores Fy. It undoes the scaling at the start of the branch and must stay
                ' paired with it.
                steelProfile.Fy /= BinaryResources.GetDouble(86)
                Mu = Mn

            End If

            'Circular sections
            If steelProfile.Type = BinaryResources.GetInt(0) Or steelProfile.Type = BinaryResources.GetInt(3) Then
                ' Round-section path. Its three slenderness limits are proportional to E/Fy, and
                ' this path reads the unscaled Fy.
                Dim lamda_pipe As Double = steelProfile.D / steelProfile.tP
                Dim lamba_p_pipe As Double = BinaryResources.GetDouble(963) * steelProfile.E / steelProfile.Fy
                Dim lamba_r_pipe As Double = BinaryResources.GetDouble(964) * steelProfile.E / steelProfile.Fy
                Dim lamba_r_pipe_1979 As Double = BinaryResources.GetDouble(965) * steelProfile.E / steelProfile.Fy

                ' Any ratio above the largest limit gets zero capacity. The remaining cases step
                ' down from the plastic moment Fy·Zxx, to an inelastic reduction of Fy·Sxx, to an
                ' elastic moment proportional to E·Sxx/(D/tP).
                If (lamda_pipe > lamba_r_pipe_1979) Then
                    Mu = BinaryResources.GetDouble(8)
                    rs_ = TextDecoder.Decode("LTB, Lamda_p", 62307)
                Else
                    If (lamda_pipe <= lamba_r_pipe) Then
                        Mu = (steelProfile.Fy * steelProfile.Zxx)
                        rs_ = TextDecoder.Decode("LTB, Lamda_p", 60549)

                    ElseIf lamda_pipe > lamba_r_pipe And If(Not (lamda_pipe <= lamba_p_pipe), 1, 0) = BinaryResources.GetInt(1) Then
                        Mu = (BinaryResources.GetDouble(966) * steelProfile.E / (steelProfile.D * steelProfile.Fy / steelProfile.tP) + BinaryResources.GetDouble(9)) * steelProfile.Fy * steelProfile.Sxx
                        rs_ = TextDecoder.Decode("LTB, Lamda_p inelastic", 61841)

                    ElseIf lamda_pipe > lamba_p_pipe And If(Not (lamda_pipe <= lamba_r_pipe_1979), 1, 0) = BinaryResources.GetInt(1) Then
                        Mu = BinaryResources.GetDouble(429) * steelProfile.E * steelProfile.Sxx / (steelProfile.D / steelProfile.tP)
                        rs_ = TextDecoder.Decode("LTB, Lamda local buckling", 63727)
                    End If
                    ' The same prefix is added to every round-section label except the
                    ' zero-capacity case.
                    rs_ = TextDecoder.Decode("", 62941) & rs_
                End If

            End If

            ' Mu is converted back with the unit factor from the start of the function and scaled
            ' by cF.Width. A section type matching neither branch leaves Mu at 0.
            MuX_AASHTO_2000_LRFD = cF.Width * Mu / BinaryResources.GetDouble(95)

        End Function

        ''' <summary>
        ''' Returns the factored y-axis moment capacity. It starts from the plastic moment and keeps
        ''' the smallest candidate found, using cF.Height as the final multiplier. rs_ ends with a
        ''' label for the governing case.
        ''' </summary>
        Public Function MuY_AASHTO_2000_LRFD(ByRef steelProfile As SteelBeamXml.SteelBeamSection, ByRef bp As SteelBeamXml.BeamCheckData, ByRef cF As SteelCodes.SteelCode, ByRef rs_ As String) As Double

            Dim Mp_ As Double
            Dim Mu_ As Double
            Dim Mysn As Double
            ' The local Fy is a fixed resource value. It is subtracted from the section's Fy to
            ' form lamda, and lamda feeds the Lambda_PF limits.
            Dim Fy As Double = BinaryResources.GetDouble(85)
            Dim lamda As Double
            Dim Mn_ As Double
            Dim LambdaF As Double
            Dim Lambda_PF As Double
            Dim Lambda_RF As Double
            Dim lamba_p_pipe As Double
            Dim lamba_r_pipe As Double
            Dim lamda_pipe As Double
            If steelProfile.Type = BinaryResources.GetInt(1) Or steelProfile.Type = BinaryResources.GetInt(2) Or steelProfile.IsCustom Or steelProfile.Type = BinaryResources.GetInt(21) Then

                ' Mp_ = Zyy·Fy is the starting capacity. Mysn uses Syy. Each later candidate
                ' replaces Mu_ only if it is lower.
                Mp_ = (steelProfile.Zyy * steelProfile.Fy)
                Mysn = BinaryResources.GetDouble(9) * steelProfile.Fy * steelProfile.Syy
                lamda = steelProfile.Fy - Fy
                LambdaF = steelProfile.bf / (BinaryResources.GetDouble(11) * steelProfile.tf)
                ' Flange slenderness bf/(c·tf) is compared against two limits. Lambda_RF uses
                ' E/Fy, and Lambda_PF uses E/lamda.
                Lambda_RF = BinaryResources.GetDouble(968) * (steelProfile.E / steelProfile.Fy) ^ BinaryResources.GetDouble(17)
                Lambda_PF = BinaryResources.GetDouble(893) * (steelProfile.E / lamda) ^ BinaryResources.GetDouble(17)
                Mu_ = Mp_
                rs_ = TextDecoder.Decode("", 57406)

                If CDbl((Lambda_RF < LambdaF) < CBool(BinaryResources.GetInt(1))) <= Lambda_PF Then
                    ' The candidate interpolates linearly between Mp_ and Mysn by where LambdaF
                    ' lies between the two limits. It is then scaled by the Eccentricity field.
                    Mn_ = bp.Eccentricity * (Mp_ - (Mp_ - Mysn) * (LambdaF - Lambda_RF) / (Lambda_PF - Lambda_RF))
                    If (Mn_ < Mu_) Then
                        rs_ = TextDecoder.Decode("Interpolated Mn ", 63443)
                        Mu_ = Mn_
                    End If
                    If (LambdaF > Lambda_PF) Then
                        ' For flanges beyond Lambda_PF an elastic candidate is used, proportional
                        ' to E/LambdaF² and multiplied by Sxx.
                        Mn_ = BinaryResources.GetDouble(972) * steelProfile.E / LambdaF ^ BinaryResources.GetDouble(11) * steelProfile.Sxx
                        If (Mn_ < Mu_) Then
                            rs_ = TextDecoder.Decode("Elastic Mn = ", 62663)
                            Mu_ = Mn_
                        End If
                    End If
                End If
                ' Sections whose name at this offset does not match the decoded text get a second,
                ' web-based slenderness check. Section must be long enough for this Substring, or
                ' it throws.
                If StrComp(steelProfile.Section.Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(3)).ToUpper(), TextDecoder.Decode("", 63234), CType(BinaryResources.GetInt(1), CompareMethod)) <> 0 Then
                    ' Here the slenderness is (D − c·k)/tw. It uses different limit constants but
                    ' the same interpolation between Mp_ and Mysn.
                    LambdaF = (steelProfile.D - BinaryResources.GetDouble(11) * steelProfile.k) / steelProfile.tw
                    Lambda_RF = BinaryResources.GetDouble(973) * (steelProfile.E / steelProfile.Fy) ^ BinaryResources.GetDouble(17)
                    Lambda_PF = BinaryResources.GetDouble(445) * (steelProfile.E / lamda) ^ BinaryResources.GetDouble(17)

                    If CDbl((Lambda_RF < LambdaF) < CBool(BinaryResources.GetInt(1))) <= Lambda_PF Then
                        Mn_ = bp.Eccentricity * (Mp_ - (Mp_ - Mysn) * (LambdaF - Lambda_RF) / (Lambda_PF - Lambda_RF))
                        If (Mn_ < Mu_) Then
                            rs_ = TextDecoder.Decode("Interpolated Mn = ", 62918)
                            Mu_ = Mn_
                        End If

                    End If
                    rs_ = rs_ & TextDecoder.Decode("Limit State Of Flange Local Buckling", 63261)

                Else
                    rs_ = rs_ & TextDecoder.Decode("Limit State Of Flange Local Buckling For Tees", 60346)

                End If

            End If

            'Circular Sections
            If steelProfile.Type = BinaryResources.GetInt(0) Or steelProfile.Type = BinaryResources.GetInt(3) Then
                ' This is the same round-section ladder as in MuX_AASHTO_2000_LRFD, but built on
                ' Zyy and Syy. The largest limit is tested first, so very slender sections get
                ' zero capacity.
                lamda = steelProfile.D / steelProfile.tP
                lamba_p_pipe = BinaryResources.GetDouble(963) * steelProfile.E / steelProfile.Fy
                lamba_r_pipe = BinaryResources.GetDouble(964) * steelProfile.E / steelProfile.Fy
                lamda_pipe = BinaryResources.GetDouble(965) * steelProfile.E / steelProfile.Fy


                If (lamda > lamda_pipe) Then
                    Mu_ = BinaryResources.GetDouble(8)
                    rs_ = TextDecoder.Decode("LTB, Lamda_p, case 3", 58926)

                ElseIf (lamda <= lamba_r_pipe) Then
                    Mu_ = (steelProfile.Fy * steelProfile.Zyy)
                    rs_ = TextDecoder.Decode("LTB, Lamda_p, case 1", 61008)

                ElseIf lamda > lamba_r_pipe And If(Not (lamda <= lamba_p_pipe), 1, 0) = BinaryResources.GetInt(1) Then
                    Mu_ = (BinaryResources.GetDouble(966) * steelProfile.E / (steelProfile.D * steelProfile.Fy / steelProfile.tP) + BinaryResources.GetDouble(9)) * steelProfile.Fy * steelProfile.Syy
                    rs_ = TextDecoder.Decode("LTB, Lamda_p, case 2", 62520)

                ElseIf lamda > lamba_p_pipe And If(Not (lamda <= lamda_pipe), 1, 0) = BinaryResources.GetInt(1) Then
                    Mu_ = BinaryResources.GetDouble(429) * steelProfile.E * steelProfile.Syy / (steelProfile.D / steelProfile.tP)
                    rs_ = TextDecoder.Decode("LTB, Lamda_p, case 3", 60834)
                End If

            End If

            ' The prefix is added after the branches run, so it leads the label for every section
            ' type.
            rs_ = TextDecoder.Decode("", 60021) & rs_
            ' The result is scaled by cF.Height and converted back by the unit factor.
            MuY_AASHTO_2000_LRFD = cF.Height * Mu_ / BinaryResources.GetDouble(95)

        End Function

        ''' <summary>
        ''' Computes the unity value for axial force plus biaxial bending. Pa, SlendernessRatio
        ''' (Mnx) and TorsionalDemand (Mny) in bp must already be set. rs_ is the caller's label and
        ''' is overwritten here.
        ''' </summary>
        Public Function Check_SteelBeam_AASHTO_2000_LRFD(ByRef steelProfile As SteelBeamXml.SteelBeamSection, ByRef bp As SteelBeamXml.BeamCheckData, ByRef cF As SteelCodes.SteelCode, ByRef rs_ As String, ByVal Pu As Double, ByVal Eux As Double, ByVal Muy As Double) As Double


            Dim Pr As Double = Math.Abs(Pu / steelProfile.A)
            Dim Mcx As Double = Math.Abs(Eux * BinaryResources.GetDouble(95) / steelProfile.Sxx)
            Dim Mcy As Double = Math.Abs(Muy * BinaryResources.GetDouble(95) / steelProfile.Syy)
            Dim C2 As Double
            Dim C3 As Double
            ' Euler stresses for each axis are E times the resource 10 value squared, divided by a
            ' power of K·L·factor/r. They feed the amplification in the first branch.
            Dim pex As Double = steelProfile.E * BinaryResources.GetDouble(10) * BinaryResources.GetDouble(10) / (bp.Kx * bp.Lx * BinaryResources.GetDouble(95) / steelProfile.rX) ^ BinaryResources.GetDouble(11)
            Dim pey As Double = steelProfile.E * BinaryResources.GetDouble(10) * BinaryResources.GetDouble(10) / (bp.Ky * bp.Ly * BinaryResources.GetDouble(95) / steelProfile.rY) ^ BinaryResources.GetDouble(11)
            Dim mpx As Double = steelProfile.Fy * steelProfile.Zxx / BinaryResources.GetDouble(95)
            Dim mpy As Double = steelProfile.Fy * steelProfile.Zyy / BinaryResources.GetDouble(95)
            ' The axial ratio is |Pu/Pa|. Every branch adds the bending ratios to it.
            Dim Check_Pr_pc As Double = Math.Abs(Pu / bp.Pa)
            ' When Pu is below the resource 8 threshold and also below Pa, the bending terms are
            ' amplified. Each is multiplied by the FlexuralCapacity or ShearCapacity factor and
            ' divided by its capacity times (1 − Pu/(A·pe)).
            If If(Not (Pu >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1) And Pu < bp.Pa Then

                Try
                    C2 = Math.Abs(Eux) * bp.FlexuralCapacity / (bp.SlendernessRatio * (BinaryResources.GetDouble(9) - Pu / (steelProfile.A * pex)))
                    C3 = Math.Abs(Muy) * bp.ShearCapacity / (bp.TorsionalDemand * (BinaryResources.GetDouble(9) - Pu / (steelProfile.A * pey)))
                Catch ex As Exception
                    C2 = BinaryResources.GetDouble(9)
                    C3 = BinaryResources.GetDouble(9)
                    rs_ = TextDecoder.Decode("Lateral torsional buckling", 61616)
                End Try

                ' Both the amplified total and the plain linear total are computed, and the larger
                ' one is kept. When the plain sum wins, the label is changed.
                Check_SteelBeam_AASHTO_2000_LRFD = Check_Pr_pc + C2 + C3
                rs_ = TextDecoder.Decode("", 59976)

                Check_Pr_pc += Math.Abs(Eux) / bp.SlendernessRatio + Math.Abs(Muy) / bp.TorsionalDemand

                If Check_Pr_pc > Check_SteelBeam_AASHTO_2000_LRFD Then
                    Check_SteelBeam_AASHTO_2000_LRFD = Check_Pr_pc
                    rs_ = TextDecoder.Decode("Compression Controls Solution!", 62813)

                End If
            ElseIf Pu > bp.Pa And If(Not (Pu >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1) Then
                ' The plain linear sum is used. Example: Pu/Pa = 0.3, Mx/Mnx = 0.4 and My/Mny =
                ' 0.1 give 0.8.
                Check_SteelBeam_AASHTO_2000_LRFD = Check_Pr_pc + Math.Abs(Eux) / bp.SlendernessRatio + Math.Abs(Muy) / bp.TorsionalDemand
            Else
                Check_SteelBeam_AASHTO_2000_LRFD = Check_Pr_pc + Math.Abs(Eux) / bp.SlendernessRatio + Math.Abs(Muy) / bp.TorsionalDemand
            End If

        End Function

        ''' <summary>
        ''' Computes the section modulus of a tee made of a flange A wide and C thick over a stem B
        ''' wide, reaching a total depth h = D + C. MuX_AASHTO_2000_LRFD passes bf, tw, tf and hc in
        ''' that order.
        ''' </summary>
        Public Function AASHTO_Sxc(ByRef BeamA As Double, ByVal BeamB As Double, ByVal BeamC As Double, ByVal BeamD As Double) As Double

            Dim A As Double = BeamA
            Dim B As Double = BeamB
            Dim C As Double = BeamC
            Dim D As Double = BeamD
            ' e_ is the flange overhang, A − B, meaning the flange area not already counted as
            ' part of the full-depth stem.
            Dim e_ As Double = (A - B)
            Dim h As Double = (D + C)
            e_ = A - B
            Dim x As Double = (BinaryResources.GetDouble(11) * e_ * C + BinaryResources.GetDouble(11) * B * h)
            Dim B_prime As Double = (-e_ * C ^ BinaryResources.GetDouble(11) - B * h ^ BinaryResources.GetDouble(11))
            ' c_prime is the neutral-axis distance from the flange face, found as a ratio of first
            ' moments of area.
            Dim c_prime As Double = (-B_prime / x)
            ' A_prime and B_2prime are the two parts of the moment of inertia about that axis,
            ' taken from the flange side and the stem side.
            Dim A_prime As Double = A * c_prime ^ BinaryResources.GetDouble(43) - e_ * (c_prime - C) ^ BinaryResources.GetDouble(43)
            A_prime /= BinaryResources.GetDouble(43)
            Dim B_2prime As Double = (B * (h - c_prime) ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(43)
            ' The modulus is the inertia divided by the distance to the flange face, so it refers
            ' to the flange fibre.
            Return (A_prime + B_2prime) / c_prime

        End Function


#End Region


    End Class


End Module
