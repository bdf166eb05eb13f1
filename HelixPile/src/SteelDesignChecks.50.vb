' Computes reduced moment resistances of a steel beam section under an axial force and writes each
' step of the derivation into a formatted report. The single method forms the ratio of |NED| to
' Hweb and then branches on Section.Type to choose a reduction rule for each of its two results.
' Results leave through the ByRef arguments MnyRD and MnyRDh. Every intermediate value is appended
' to the FractionBuilder passed in, in calculation order, so the report reads as a worked
' calculation. Labels come from TextDecoder and numeric constants from BinaryResources.
Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Only MnyRD, MnyRDh and the buffer are changed; the other ByRef arguments are read but
        ''' never assigned here. Each result is either hwcomp or twcomp unchanged, or that value
        ''' scaled by a factor built from the axial ratio temp.
        ''' </summary>
        Public Sub EC7_Moment_Class_1_2_MnyRD_XX(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef Beff As Double, ByRef Code As SteelCodes.SteelCode, ByRef ParameterEC3 As ProjectInfoHelper.ProjectInfo2,
                                                 ByRef hwcomp As Double, ByRef twcomp As Double, ByRef NED As Double, ByRef Hweb As Double,
                                                 ByRef MnyRD As Double, ByRef MnyRDh As Double, ByRef buffer As FormulaFormatting.FractionBuilder)
            'Moment resistance of class 1 or 2 cross-sections

            Dim temp As Double
            ' rou holds an area-based ratio that enters the denominators of the reduction
            ' formulas. It is set in the Type 0, 2, 3 and 10 branches and is capped at
            ' BinaryResources.GetDouble(17) in each of them.
            Dim rou As Double
            '----(1)--------------------
            MnyRD = BinaryResources.GetDouble(8)
            MnyRDh = BinaryResources.GetDouble(8)

            ' The heading is written before the Hweb check, so it appears in the report even when
            ' the method exits early.
            buffer.Add_SimpleText(TextDecoder.Decode("", 63168))

            ' This guard runs before the division by Hweb in the next step. A Hweb at or below the
            ' BinaryResources.GetDouble(8) threshold writes one line to the report and leaves both
            ' results at their reset values.
            If Hweb <= BinaryResources.GetDouble(8) Then
                buffer.Add_SimpleEqual(TextDecoder.Decode("", 57547), TextDecoder.Decode("", 58437), CStr(BinaryResources.GetInt(1)), ParameterEC3.Material)
                Exit Sub
            Else
                '----(2)--------------------
                temp = Math.Abs(NED / Hweb)

                ' temp is the magnitude of NED/Hweb, so the sign of NED is dropped; for example,
                ' NED = -450 with Hweb = 1500 gives temp = 0.3. The report shows it rounded to
                ' BinaryResources.GetInt(2) digits, while the unrounded value feeds the formulas.
                buffer.Add_TwoParameterFraction(TextDecoder.Decode("", 61521), TextDecoder.Decode("", 58203), TextDecoder.Decode("", 61521), TextDecoder.Decode("", 63488), TextDecoder.Decode("", 61521), TextDecoder.Decode("", 62246), CStr(Math.Round(temp, BinaryResources.GetInt(2))), "")
                ' Section.Type picks the rule: Types 3, 0 and 10 share one procedure, and Type 2
                ' and Types 1 and 9 each have their own formulas. Types 4 to 8, and any Type not
                ' listed in a Case, assign neither result.
                Select Case Section.Type
                    ' Type 3 differs from Types 0 and 10 only by the two extra text lines written
                    ' first; the computations below are duplicated, so editing one branch leaves
                    ' the other unchanged.
                    Case 3
                        '----(3)--------------------
                        buffer.Add_SimpleText(TextDecoder.Decode("", 63604))

                        '----(4)--------------------
                        buffer.Add_SimpleText(TextDecoder.Decode("", 61141))

                        '----(5)--------------------
                        Dim NLimit As Double = BinaryResources.GetDouble(1) * Hweb

                        '----(6)--------------------
                        Dim VEff As Double = BinaryResources.GetDouble(17) * Section.T * Section.tw * Beff * ParameterEC3.Ratio

                        ' NLimit scales Hweb by BinaryResources.GetDouble(1). VEff multiplies
                        ' Section.T, Section.tw, Beff and ParameterEC3.Ratio by
                        ' BinaryResources.GetDouble(17). NED is checked against both values before
                        ' MnyRD is reduced.
                        buffer.Add_TwoParameterMultiply(TextDecoder.Decode("", 59352), TextDecoder.Decode("", 61739), TextDecoder.Decode("", 58532), "", TextDecoder.Decode("", 61521), TextDecoder.Decode("", 58437), CStr(Math.Round(NLimit, ParameterEC3.Style)), ParameterEC3.Material & TextDecoder.Decode("", 58794))

                        ' The factor GetDouble(17)*Section.T is shown as a single rounded operand.
                        ' Section dimensions are rounded to ParameterEC3.Alignment digits, while
                        ' Beff and the result use ParameterEC3.Style.
                        buffer.Add_ThreeParameterMultiply(TextDecoder.Decode("", 59352), TextDecoder.Decode("", 61605), TextDecoder.Decode("", 63225), "", TextDecoder.Decode("", 57419), TextDecoder.Decode("", 62350), TextDecoder.Decode("", 62183), TextDecoder.Decode("", 59496), Math.Round(BinaryResources.GetDouble(17) * Section.T, ParameterEC3.Alignment), Math.Round(Section.tw, ParameterEC3.Alignment), Math.Round(Beff, ParameterEC3.Style), CStr(Math.Round(VEff, ParameterEC3.Style)), ParameterEC3.Material & TextDecoder.Decode("", 58505))
                        '----(7)--------------------
                        rou = (Section.A - BinaryResources.GetDouble(11) * Section.bf * Section.tf) / Section.A
                        ' rou is the share of Section.A left after subtracting GetDouble(11) times
                        ' bf*tf. Because this is Double arithmetic, a Section.A of zero yields NaN
                        ' or infinity here instead of throwing.
                        buffer.Add_TwoParameterFraction(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62350), TextDecoder.Decode("", 63542), "", TextDecoder.Decode("", 61099), "", CStr(Math.Round(rou, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59370))
                        ' rou is lowered to the cap, and the cap noted in the report, only when it
                        ' exceeds the cap; otherwise the computed ratio is kept as is.
                        If rou > BinaryResources.GetDouble(17) Then
                            rou = Math.Min(rou, BinaryResources.GetDouble(17))
                            buffer.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62350), TextDecoder.Decode("", 57967), "")
                        End If

                        ' Both conditions must hold for the full hwcomp to be kept. NED is
                        ' compared here with its sign, whereas temp uses its magnitude. VB's And
                        ' evaluates both sides, which matters nothing here since both are plain
                        ' comparisons.
                        If NED <= NLimit And NED <= VEff Then
                            buffer.Add_SimpleText(TextDecoder.Decode("", 62524))

                            ' Within both limits MnyRD is hwcomp itself, with no reduction
                            ' applied.
                            MnyRD = hwcomp
                            buffer.Add_TwoParameterMultiply(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61360), "", "", TextDecoder.Decode("", 61982), TextDecoder.Decode("", 57870), CStr(Math.Round(MnyRD, ParameterEC3.Style)), ParameterEC3.Packaging)
                        Else
                            buffer.Add_SimpleText(TextDecoder.Decode("", 58856))

                            ' Otherwise hwcomp is scaled by (GetDouble(9) - temp) / (GetDouble(9)
                            ' - GetDouble(17)*rou). temp enters only the numerator and rou only
                            ' the denominator.
                            MnyRD = hwcomp * (BinaryResources.GetDouble(9) - temp) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * rou)
                            buffer.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61360), TextDecoder.Decode("", 61982), TextDecoder.Decode("", 57870), "", TextDecoder.Decode("", 60076), TextDecoder.Decode("", 58203), TextDecoder.Decode("", 57347) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62350), CStr(Math.Round(MnyRD, ParameterEC3.Style)), ParameterEC3.Packaging & TextDecoder.Decode("", 60172))
                            ' The scaled value exceeds hwcomp whenever the numerator factor is
                            ' larger than the denominator factor, and this step caps it. For
                            ' example, hwcomp = 200 with a computed 230 gives MnyRD = 200, and the
                            ' capped value gets its own report line.
                            If hwcomp < MnyRD Then
                                MnyRD = Math.Min(MnyRD, hwcomp)
                                buffer.Add_SimpleEqual(TextDecoder.Decode("", 60490), TextDecoder.Decode("", 61360), CStr(Math.Round(MnyRD, ParameterEC3.Style)), ParameterEC3.Packaging)
                            End If
                        End If

                        '----(8)--------------------
                        Dim NwebRd As Double = Section.T * Section.tw * Section.Fy * ParameterEC3.Ratio
                        ' NwebRd is Section.T*Section.tw*Section.Fy*ParameterEC3.Ratio. When NED
                        ' does not exceed it, MnyRDh keeps twcomp unreduced and the method
                        ' returns.
                        buffer.Add_ThreeParameterMultiply(TextDecoder.Decode("", 58187), TextDecoder.Decode("", 61445), TextDecoder.Decode("", 59838), "", TextDecoder.Decode("", 57419), TextDecoder.Decode("", 62350), TextDecoder.Decode("", 62183), TextDecoder.Decode("", 59496), Math.Round(Section.T, ParameterEC3.Alignment), Math.Round(Section.tw, ParameterEC3.Alignment), Math.Round(Beff, ParameterEC3.Style), CStr(Math.Round(NwebRd, ParameterEC3.Style)), ParameterEC3.Material)
                        If NED <= NwebRd Then
                            MnyRDh = twcomp

                            buffer.Add_SimpleText(TextDecoder.Decode("", 62080))

                            buffer.Add_TwoParameterMultiply(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61315), "", "", TextDecoder.Decode("", 61982), TextDecoder.Decode("", 58197), CStr(Math.Round(MnyRDh, ParameterEC3.Style)), ParameterEC3.Packaging)

                            Exit Sub
                        Else
                            ' When NED exceeds NwebRd, temp is compared with rou. At or below rou
                            ' no reduction applies and MnyRDh is still twcomp; only the report
                            ' text differs from the branch above.
                            If temp <= rou Then
                                buffer.Add_SimpleEqual(TextDecoder.Decode("", 61521), TextDecoder.Decode("", 58203), CStr(Math.Round(temp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57718) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60354))
                                MnyRDh = twcomp
                                buffer.Add_TwoParameterMultiply(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61315), "", "", TextDecoder.Decode("", 61982), TextDecoder.Decode("", 58197), CStr(Math.Round(MnyRDh, ParameterEC3.Style)), ParameterEC3.Packaging & TextDecoder.Decode("", 58864))
                            Else

                                buffer.Add_SimpleEqual(TextDecoder.Decode("", 61521), TextDecoder.Decode("", 58203), CStr(Math.Round(temp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62006) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 61484))

                                ' Above rou, twcomp is scaled by GetDouble(9) minus ((temp -
                                ' rou)/(GetDouble(9) - rou)) raised to GetDouble(11), so the
                                ' reduction depends on how far temp lies beyond rou.
                                MnyRDh = twcomp * (BinaryResources.GetDouble(9) - ((temp - rou) / (BinaryResources.GetDouble(9) - rou)) ^ BinaryResources.GetDouble(11))
                                ' The result is floored at GetDouble(8), so the power term cannot
                                ' drive MnyRDh below that value however large temp grows.
                                MnyRDh = Math.Max(MnyRDh, BinaryResources.GetDouble(8))
                                buffer.Add_OneParameterMergeOneParamMergeTwoParameterFraction(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61315), TextDecoder.Decode("", 61982), TextDecoder.Decode("", 58197), TextDecoder.Decode("", 57908), "", TextDecoder.Decode("", 63027), "", TextDecoder.Decode("", 60198) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62350), TextDecoder.Decode("", 63092) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62350), TextDecoder.Decode("", 59578), CStr(Math.Round(MnyRDh, ParameterEC3.Style)), ParameterEC3.Packaging & TextDecoder.Decode("", 60289))

                            End If
                        End If
                    ' Same steps and formulas as the Type 3 branch, without its two leading text
                    ' lines.
                    Case 0, 10
                        '----(5)--------------------
                        Dim NLimit As Double = BinaryResources.GetDouble(1) * Hweb

                        '----(6)--------------------
                        Dim VEff As Double = BinaryResources.GetDouble(17) * Section.T * Section.tw * Beff * ParameterEC3.Ratio

                        buffer.Add_TwoParameterMultiply(TextDecoder.Decode("", 59352), TextDecoder.Decode("", 61739), TextDecoder.Decode("", 58532), "", TextDecoder.Decode("", 61521), TextDecoder.Decode("", 58437), CStr(Math.Round(NLimit, ParameterEC3.Style)), ParameterEC3.Material & TextDecoder.Decode("", 58794))

                        buffer.Add_ThreeParameterMultiply(TextDecoder.Decode("", 59352), TextDecoder.Decode("", 61605), TextDecoder.Decode("", 63225), "", TextDecoder.Decode("", 57419), TextDecoder.Decode("", 62350), TextDecoder.Decode("", 62183), TextDecoder.Decode("", 59496), Math.Round(BinaryResources.GetDouble(17) * Section.T, ParameterEC3.Alignment), Math.Round(Section.tw, ParameterEC3.Alignment), Math.Round(Beff, ParameterEC3.Style), CStr(Math.Round(VEff, ParameterEC3.Style)), ParameterEC3.Material & TextDecoder.Decode("", 58505))
                        '----(7)--------------------
                        rou = (Section.A - BinaryResources.GetDouble(11) * Section.bf * Section.tf) / Section.A
                        buffer.Add_TwoParameterFraction(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62350), TextDecoder.Decode("", 63542), "", TextDecoder.Decode("", 61099), "", CStr(Math.Round(rou, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59370))
                        If rou > BinaryResources.GetDouble(17) Then
                            rou = Math.Min(rou, BinaryResources.GetDouble(17))
                            buffer.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62350), TextDecoder.Decode("", 57967), "")
                        End If

                        If NED <= NLimit And NED <= VEff Then
                            buffer.Add_SimpleText(TextDecoder.Decode("", 62524))

                            MnyRD = hwcomp
                            buffer.Add_TwoParameterMultiply(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61360), "", "", TextDecoder.Decode("", 61982), TextDecoder.Decode("", 57870), CStr(Math.Round(MnyRD, ParameterEC3.Style)), ParameterEC3.Packaging)
                        Else
                            buffer.Add_SimpleText(TextDecoder.Decode("", 58856))

                            MnyRD = hwcomp * (BinaryResources.GetDouble(9) - temp) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * rou)
                            buffer.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61360), TextDecoder.Decode("", 61982), TextDecoder.Decode("", 57870), "", TextDecoder.Decode("", 60076), TextDecoder.Decode("", 58203), TextDecoder.Decode("", 57347) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62350), CStr(Math.Round(MnyRD, ParameterEC3.Style)), ParameterEC3.Packaging & TextDecoder.Decode("", 60172))
                            If hwcomp < MnyRD Then
                                MnyRD = Math.Min(MnyRD, hwcomp)
                                buffer.Add_SimpleEqual(TextDecoder.Decode("", 60490), TextDecoder.Decode("", 61360), CStr(Math.Round(MnyRD, ParameterEC3.Style)), ParameterEC3.Packaging)
                            End If
                        End If

                        '----(8)--------------------
                        Dim NwebRd As Double = Section.T * Section.tw * Section.Fy * ParameterEC3.Ratio
                        buffer.Add_ThreeParameterMultiply(TextDecoder.Decode("", 58187), TextDecoder.Decode("", 61445), TextDecoder.Decode("", 59838), "", TextDecoder.Decode("", 57419), TextDecoder.Decode("", 62350), TextDecoder.Decode("", 62183), TextDecoder.Decode("", 59496), Math.Round(Section.T, ParameterEC3.Alignment), Math.Round(Section.tw, ParameterEC3.Alignment), Math.Round(Beff, ParameterEC3.Style), CStr(Math.Round(NwebRd, ParameterEC3.Style)), ParameterEC3.Material)
                        If NED <= NwebRd Then
                            MnyRDh = twcomp

                            buffer.Add_SimpleText(TextDecoder.Decode("", 62080))

                            buffer.Add_TwoParameterMultiply(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61315), "", "", TextDecoder.Decode("", 61982), TextDecoder.Decode("", 58197), CStr(Math.Round(MnyRDh, ParameterEC3.Style)), ParameterEC3.Packaging)

                            Exit Sub
                        Else
                            If temp <= rou Then
                                buffer.Add_SimpleEqual(TextDecoder.Decode("", 61521), TextDecoder.Decode("", 58203), CStr(Math.Round(temp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57718) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60354))
                                MnyRDh = twcomp
                                buffer.Add_TwoParameterMultiply(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61315), "", "", TextDecoder.Decode("", 61982), TextDecoder.Decode("", 58197), CStr(Math.Round(MnyRDh, ParameterEC3.Style)), ParameterEC3.Packaging & TextDecoder.Decode("", 58864))
                            Else

                                buffer.Add_SimpleEqual(TextDecoder.Decode("", 61521), TextDecoder.Decode("", 58203), CStr(Math.Round(temp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62006) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 61484))

                                MnyRDh = twcomp * (BinaryResources.GetDouble(9) - ((temp - rou) / (BinaryResources.GetDouble(9) - rou)) ^ BinaryResources.GetDouble(11))
                                MnyRDh = Math.Max(MnyRDh, BinaryResources.GetDouble(8))
                                buffer.Add_OneParameterMergeOneParamMergeTwoParameterFraction(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61315), TextDecoder.Decode("", 61982), TextDecoder.Decode("", 58197), TextDecoder.Decode("", 57908), "", TextDecoder.Decode("", 63027), "", TextDecoder.Decode("", 60198) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62350), TextDecoder.Decode("", 63092) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62350), TextDecoder.Decode("", 59578), CStr(Math.Round(MnyRDh, ParameterEC3.Style)), ParameterEC3.Packaging & TextDecoder.Decode("", 60289))

                            End If
                        End If
                    Case 2
                        '----(4)--------------------
                        rou = (Section.A - BinaryResources.GetDouble(11) * Section.bf * Section.tP) / Section.A
                        ' For Type 2, rou uses Section.tP in place of tf. It is capped
                        ' unconditionally, with no separate cap line in the report.
                        rou = Math.Min(rou, BinaryResources.GetDouble(17))
                        buffer.Add_TwoParameterFraction(TextDecoder.Decode("", 61245) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62350), TextDecoder.Decode("", 63542), "", TextDecoder.Decode("", 61099), "", CStr(Math.Round(rou, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59370))

                        '----(5)--------------------
                        Dim rou_der As Double = (Section.A - BinaryResources.GetDouble(11) * Section.D * Section.tP) / Section.A
                        ' rou_der is the same ratio built from Section.D instead of bf. It feeds
                        ' only MnyRDh, while rou feeds only MnyRD.
                        rou_der = Math.Min(rou_der, BinaryResources.GetDouble(17))
                        buffer.Add_TwoParameterFraction(TextDecoder.Decode("", 62041) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62183), TextDecoder.Decode("", 58759), "", TextDecoder.Decode("", 61099), "", CStr(Math.Round(rou_der, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59370))

                        '----(6)--------------------

                        MnyRD = hwcomp * (BinaryResources.GetDouble(9) - temp) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * rou)

                        ' Type 2 has no NED limit check, so the reduction formula is always
                        ' applied. The report shows MnyRD before the clamps that follow, rounded
                        ' to ParameterEC3.Flags digits, so the printed value can differ from the
                        ' final result.
                        buffer.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61360), TextDecoder.Decode("", 61982), TextDecoder.Decode("", 57870), "", TextDecoder.Decode("", 60076), TextDecoder.Decode("", 58203), TextDecoder.Decode("", 57347) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62350), CStr(Math.Round(MnyRD, ParameterEC3.Flags)), ParameterEC3.Packaging & TextDecoder.Decode("", 61254))
                        '----(7)--------------------

                        MnyRD = Math.Min(MnyRD, hwcomp)
                        ' MnyRD is clamped to hwcomp and then floored at GetDouble(8); for
                        ' example, hwcomp = 200 with a computed 230 ends at 200. Max runs last, so
                        ' it wins if hwcomp is below GetDouble(8).
                        MnyRD = Math.Max(MnyRD, BinaryResources.GetDouble(8))

                        '----(7')--------------------

                        MnyRDh = twcomp * (BinaryResources.GetDouble(9) - temp) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * rou_der)
                        ' MnyRDh follows the same formula, using twcomp and rou_der.
                        buffer.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61315), TextDecoder.Decode("", 61982), TextDecoder.Decode("", 58197), "", TextDecoder.Decode("", 60076), TextDecoder.Decode("", 58203), TextDecoder.Decode("", 57347) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61608), CStr(Math.Round(MnyRDh, ParameterEC3.Flags)), ParameterEC3.Packaging & TextDecoder.Decode("", 60642))
                        MnyRDh = Math.Min(MnyRDh, twcomp)
                        ' MnyRDh is clamped in the same order as MnyRD, and no report line shows
                        ' the clamped value.
                        MnyRDh = Math.Max(MnyRDh, BinaryResources.GetDouble(8))
                    Case 1, 9
                        ' Types 1 and 9 use no rou. Each result is its unreduced value times
                        ' (GetDouble(9) - temp^GetDouble(475)), floored at GetDouble(8).
                        MnyRD = Math.Max(hwcomp * (BinaryResources.GetDouble(9) - temp ^ BinaryResources.GetDouble(475)), BinaryResources.GetDouble(8))
                        ' hwcomp, GetDouble(9) and the rounded power term are passed as separate
                        ' operands, so each factor appears in the printed formula.
                        buffer.Add_ThreeParameterMerge(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61360), TextDecoder.Decode("", 61982), TextDecoder.Decode("", 57870), "", "", TextDecoder.Decode("", 57839), TextDecoder.Decode("", 57908), "", "", TextDecoder.Decode("", 63027), TextDecoder.Decode("", 61521), TextDecoder.Decode("", 58203), TextDecoder.Decode("", 59685), TextDecoder.Decode("", 58405), Math.Round(hwcomp, ParameterEC3.Flags), BinaryResources.GetDouble(9), Math.Round(temp ^ BinaryResources.GetDouble(475), BinaryResources.GetInt(2)), CStr(Math.Round(MnyRD, ParameterEC3.Flags)), ParameterEC3.Packaging & TextDecoder.Decode("", 60857))

                        MnyRDh = Math.Max(twcomp * (BinaryResources.GetDouble(9) - temp ^ BinaryResources.GetDouble(475)), BinaryResources.GetDouble(8))
                        ' This mirrors the MnyRD step above, built from twcomp, and uses the same
                        ' temp term.
                        buffer.Add_ThreeParameterMerge(TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61315), TextDecoder.Decode("", 61982), TextDecoder.Decode("", 58197), "", "", TextDecoder.Decode("", 57839), TextDecoder.Decode("", 57908), "", "", TextDecoder.Decode("", 63027), TextDecoder.Decode("", 61521), TextDecoder.Decode("", 58203), TextDecoder.Decode("", 59685), TextDecoder.Decode("", 58405), Math.Round(twcomp, ParameterEC3.Flags), BinaryResources.GetDouble(9), Math.Round(temp ^ BinaryResources.GetDouble(475), BinaryResources.GetInt(2)), CStr(Math.Round(MnyRDh, ParameterEC3.Flags)), ParameterEC3.Packaging & TextDecoder.Decode("", 60857))
                    ' Types 4 to 8 compute nothing. Both results keep the reset value from the top
                    ' of the method, and the report holds only the lines written before the Select
                    ' Case.
                    Case 4, 5, 6, 7, 8
                End Select
            End If

        End Sub

    End Class
End Module
