Imports System.Math

Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Shared, read-only table of label and operator text handed to the builder; one instance
        ''' serves every BeamChecker, so nothing in it carries per-check state.
        ''' </summary>
        Private Shared ReadOnly nn As New NnStringTable



        ''' <summary>
        ''' Computes a design bending capacity for the section and writes each step to builder as
        ''' formula lines. It derives epsilon from a reference stress, picks a capacity formula by
        ''' section.Type, slenderness, shear level and sectionClass, then for some types takes the
        ''' lower of that result and a lateral-torsional buckling moment. The parameters are read
        ''' but not reassigned here, and the return value is the unrounded capacity.
        ''' </summary>
        Private Function IS800_Moment_Mdz(ByRef section As SteelBeamXml.SteelBeamSection, ByRef yieldStrength As Double, ByRef designStrength As Double, ByRef steelCode As SteelCodes.SteelCode, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef sectionClass As Integer, ByRef loadCase As Integer, ByRef gammaM0 As Double, ByRef builder As FormulaFormatting.FractionBuilder, ByRef otherValue As Double, ByRef shearCapacity As Double, ByRef shearForce As Double, ByRef checkData As SteelBeamXml.BeamCheckData) As Double
            ' Every path through the first Select Case assigns momentCapacity, so this starting
            ' value is overwritten before the return.
            Dim momentCapacity As Double = BinaryResources.GetDouble(3)
            ' Multiplies every capacity expression computed directly in this method, including the
            ' caps, so changing Ratio or Span rescales them all together. For example, Ratio 0.5
            ' and Span 2 give a factor of 1 and leave modulus × stress unchanged.
            Dim unitFactor As Double = info.Ratio * info.Span

            Dim axialCapacity As Double = section.A * yieldStrength * info.Ratio / gammaM0
            ' Reference stress used to build epsilon; it starts from the resource table in one
            ' unit system.
            Dim referenceStress As Double = BinaryResources.GetDouble(619)
            ' For any other unit system the reference stress is rescaled by the ratio of two
            ' MaterialTable d factors. info.UnitSystem − GetInt(0) must be a valid index into
            ' MaterialTable. For example, a first factor of 10 and a project factor of 1 multiply
            ' the stress by 10.
            If info.UnitSystem <> BinaryResources.GetInt(3) Then
                referenceStress *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(info.UnitSystem - BinaryResources.GetInt(0)).d ''cm.mm.kg unit>>Mpa
            End If

            ' yieldStrength must be positive: zero gives an infinite epsilon and a negative value
            ' gives NaN. For example, a reference of 200 and a yield of 320 give sqrt(0.625) ≈
            ' 0.79, so higher strength lowers epsilon and with it the slenderness limit below.
            Dim epsilon As Double = Sqrt(referenceStress / yieldStrength)


            ' Only the displayed values are rounded; the unrounded epsilon feeds the limit
            ' calculation.
            builder.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve,
                             "",
                             nn.QQCR_Rem_Sqrt,
                             "",
                             "",
                             nn.OpIntervalSlash,
                             nn.OpIntervalCross,
                             "",
                             Math.Round(epsilon, BinaryResources.GetInt(2)),
                             nn.qi,
                             Math.Round(referenceStress, BinaryResources.GetInt(2)),
                             BinaryResources.GetDouble(8),
                             BinaryResources.GetDouble(8),
                             Math.Round(yieldStrength, BinaryResources.GetInt(2)),
                             BinaryResources.GetInt(0))

            ' Type 0 and the range GetInt(3) to 2·GetInt(3) take the path with the slenderness
            ' check and the shear-dependent capacity. Every other type falls to Case Else and uses
            ' the full moduli directly.
            Select Case section.Type
                Case 0, BinaryResources.GetInt(3) To BinaryResources.GetInt(3) + BinaryResources.GetInt(3)
                    ' Ratio of section.T to section.tw. For example, 300 over 10 gives 30. A tw of
                    ' zero gives infinity, which exceeds any finite limit and sends the section
                    ' down the reduced-modulus path.
                    Dim ratio As Double = section.T / section.tw
                    builder.Add_FractionSimple(nn.QQ_Rem_Flange & nn.QQCR_Rem_fraction & nn.OpSubtract & nn.QQ_Rem_Web,
                                         "1.05",
                                         "",
                                         nn.OpEqual,
                                         "",
                                         "",
                                         "",
                                         nn.OpSubtract,
                                         nn.QQCR_Rem_Over,
                                         "",
                                         "",
                                         Math.Round(ratio, BinaryResources.GetInt(2)),
                                         "")
                    ' The limit scales with epsilon. With a resource constant c and epsilon 0.79,
                    ' the limit is 0.79c.
                    Dim limit As Double = BinaryResources.GetDouble(1626) * epsilon

                    builder.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextEighteen, nn.qi, nn.QQCR_Rem_Cut,
                                               "",
                                               GeometryHelpers.ConfigTextTwelve,
                                               "",
                                               Math.Round(limit, BinaryResources.GetInt(2)),
                                               nn.qi)
                    ' The test is strict, so a ratio exactly equal to the limit counts as within
                    ' it and goes to the Else branch.
                    If ratio > limit Then
                        builder.Add_SimpleText(nn.QQCR_Rem_noCutForTorsionalBucklin)
                        builder.Add_SimpleText(nn.QQCR_Rem_Ref1)
                        ' Rectangle properties are built from (tw, T) in that argument order. The
                        ' Mdy counterpart passes (T, tw), which gives the same rectangle turned
                        ' about the other axis.
                        Dim webZ As Double = SteelBeamXml.RectZxx(section.tw, section.T)
                        Dim webS As Double = SteelBeamXml.RectSxx(section.tw, section.T)
                        Dim webI As Double = SteelBeamXml.RectIxx(section.tw, section.T)

                        ' The moduli are shown rounded to info.Alignment with info.Pattern as the
                        ' unit text, and inertia to info.Rounding with info.Primer. The
                        ' calculations below use the unrounded values.
                        builder.Add_SimpleEqual(nn.QQ_Rem_Wz,
                        nn.OpEqual,
                        Math.Round(webZ, info.Alignment),
                        info.Pattern)

                        builder.Add_SimpleEqual(nn.QQ_Rem_Wz,
                        nn.OpEqual,
                        Math.Round(webS, info.Alignment),
                        info.Pattern)
                        builder.Add_SimpleEqual(nn.QQ_Rem_IY,
                       nn.OpEqual,
                       Math.Round(webI, info.Rounding),
                       info.Primer)
                        ' Only for the single type equal to GetInt(3), the web plastic modulus and
                        ' inertia are scaled by GetDouble(11) before they are subtracted, and the
                        ' scaled values are printed again. The elastic value webS is not scaled.
                        If section.Type = BinaryResources.GetInt(3) Then
                            webZ = webZ * BinaryResources.GetDouble(11)
                            webI = webI * BinaryResources.GetDouble(11)
                            builder.Add_SimpleText(nn.QQ_Rem_PZEqual1dot5)
                            builder.Add_SimpleEqual(nn.QQ_Rem_Wz,
                            nn.OpEqual,
                            Math.Round(webZ, info.Alignment),
                            info.Pattern)
                            builder.Add_SimpleEqual(nn.QQ_Rem_IY,
                           nn.OpEqual,
                           Math.Round(webI, info.Rounding),
                           info.Primer)
                        End If
                        ' The remaining plastic modulus is the full Zxx minus the web part, scaled
                        ' or not according to the type test above.
                        Dim reducedZ As Double = section.Zxx - webZ
                        ' Turns the remaining inertia into a modulus-like value by dividing by a
                        ' resource constant times section.D. For example, a remaining inertia of
                        ' 8000 over a divisor of 40 gives 200. A section.D of zero makes the
                        ' divisor zero.
                        Dim reducedI As Double = (section.Ixx - webI) / (BinaryResources.GetDouble(17) * section.D)

                        builder.Add_TwoParameterSubtract(nn.QQ_Rem_Wz,
                                                    nn.QQ_Rem_Wz,
                                                    nn.QQ_Rem_Wz,
                                                    nn.QQCR_Rem_Flange,
                                                    nn.QQ_Rem_Wz,
                                                    nn.QQCR_Rem_Web,
                                                    Math.Round(reducedZ, info.Alignment),
                                                    info.Pattern)

                        builder.Add_FractionTwoByOne(nn.QQ_Rem_Wz,
                                                    nn.QQ_Rem_Iy,
                                                    nn.QQ_Rem_Wz,
                                                    nn.QQ_Rem_Flange,
                                                    "",
                                                    "",
                                                    nn.OpEqual,
                                                    "",
                                                    nn.QQCR_Rem_Over,
                                                    "",
                                                    "",
                                                    Math.Round(reducedI, info.Alignment),
                                                    info.Pattern)

                        ' Classes up to GetInt(3) use the reduced plastic modulus; higher classes
                        ' use the inertia-derived value. Both use designStrength.
                        If sectionClass <= BinaryResources.GetInt(3) Then
                            ' For example, reducedZ 500, designStrength 2, unitFactor 1 and
                            ' gammaM0 1.1 give 1000 / 1.1 ≈ 909.09.
                            momentCapacity = reducedZ * designStrength * unitFactor / gammaM0
                            ' The printed result is momentCapacity rounded to info.Flags with
                            ' info.Packaging plus nn.qi as its unit. Modulus and strength are
                            ' rounded separately, so the shown factors may not multiply exactly to
                            ' the shown result.
                            builder.Add_FractionTwoByOneExtended(nn.QQCR_Rem_Md,
                                                        nn.QQ_Rem_fy,
                                                            nn.QQ_Rem_Wz,
                                                            nn.QQCR_Rem_Web,
                                                            "",
                                                            nn.OpIntervalSlash,
                                                            nn.OpIntervalCross,
                                                             "",
                                                             GeometryHelpers.ConfigTextNine,
                                                            nn.QQCR_Rem_OverWithGamma,
                                                            "",
                                                            Math.Round(momentCapacity, info.Flags),
                                                            info.Packaging & nn.qi,
                                                            Math.Round(reducedZ, info.Decimals),
                                                            BinaryResources.GetDouble(9),
                                                            BinaryResources.GetDouble(9),
                                                            Math.Round(designStrength, info.Style),
                                                            BinaryResources.GetDouble(9),
                                                            Math.Round(gammaM0, BinaryResources.GetInt(2)))
                        Else
                            ' This is the same expression as the plastic case with reducedI in
                            ' place of reducedZ, so the two differ only by the modulus used.
                            momentCapacity = reducedI * designStrength * unitFactor / gammaM0
                            builder.Add_FractionTwoByOneExtended(nn.QQCR_Rem_Md,
                                                        nn.QQ_Rem_fy,
                                                            nn.QQ_Rem_Wz,
                                                            nn.QQ_Rem_Iy,
                                                            "",
                                                            nn.OpIntervalSlash,
                                                            nn.OpIntervalCross,
                                                            "",
                                                            GeometryHelpers.ConfigTextNine,
                                                            nn.QQCR_Rem_OverWithGamma,
                                                            "",
                                                            Math.Round(momentCapacity, info.Flags),
                                                            info.Packaging & nn.qi,
                                                            Math.Round(reducedI, info.Decimals),
                                                            BinaryResources.GetDouble(9),
                                                            BinaryResources.GetDouble(9),
                                                            Math.Round(designStrength, info.Style),
                                                            BinaryResources.GetDouble(9),
                                                            Math.Round(gammaM0, BinaryResources.GetInt(2)))
                        End If
                    Else
                        ' The slenderness is within the limit, so the full section moduli are used
                        ' and the formula depends on the shear level.
                        builder.Add_SimpleText(nn.QQCR_Rem_OkForCut)
                        ' A shear force equal to the threshold counts as low shear. For example,
                        ' shearCapacity 100 with factor f gives a threshold of 100f.
                        If shearForce <= BinaryResources.GetDouble(111) * shearCapacity Then
                            builder.Add_SimpleText(nn.QQCR_Rem_mxls60)
                            Dim gammaFactor As Double
                            ' The first test wins, so the ElseIf only sees classes above the
                            ' GetInt(3) threshold. Classes that match neither test fall through to
                            ' GetDouble(8).
                            If sectionClass <= BinaryResources.GetInt(3) Then
                                gammaFactor = BinaryResources.GetDouble(9)

                                builder.Add_SimpleEqual(nn.QQCR_Rem_gamma, nn.OpEqual, "1.05", "1.05")
                            ElseIf sectionClass = BinaryResources.GetInt(2) Then
                                ' The factor is the elastic-to-plastic modulus ratio; a Zxx of
                                ' zero makes it infinite.
                                gammaFactor = section.Sxx / section.Zxx
                                builder.Add_FractionSimple(nn.QQCR_Rem_gamma,
                                                  nn.OpEqual,
                                                  "",
                                                  nn.QQ_Rem_Wz,
                                                  nn.QQ_Rem_Sy,
                                                  "",
                                                  "",
                                                  nn.QQ_Rem_Wz,
                                                  nn.QQCR_Rem_gamma,
                                                  "",
                                                  "",
                                                  Math.Round(gammaFactor, BinaryResources.GetInt(2)),
                                                  "")
                            Else
                                gammaFactor = BinaryResources.GetDouble(8)
                                builder.Add_SimpleEqual(nn.QQCR_Rem_gamma, nn.OpEqual, "1", "1")
                            End If
                            ' The low-shear capacity uses yieldStrength, while the high-shear
                            ' branch below uses designStrength. For example, factor 1, Zxx 500,
                            ' yieldStrength 2, unitFactor 1 and gammaM0 1.1 give about 909.09.
                            momentCapacity = gammaFactor * section.Zxx * yieldStrength * unitFactor / gammaM0
                            builder.Add_FractionTwoByOne(nn.QQCR_Rem_Md,
                                                    nn.QQ_Rem_fy,
                                                    nn.QQ_Rem_Wy,
                                                    nn.QQCR_Rem_gamma,
                                                             "",
                                                            nn.OpIntervalSlash,
                                                            nn.OpIntervalCross,
                                                            "",
                                                            GeometryHelpers.ConfigTextNine,
                                                            nn.QQCR_Rem_OverWithGamma,
                                                            "",
                                                            Math.Round(momentCapacity, info.Flags),
                                                            info.Packaging)
                            ' This cap is built from the elastic modulus Sxx. The capacity becomes
                            ' the smaller of the two, so with a cap of 800 the 909.09 above drops
                            ' to 800.
                            Dim limitMoment As Double = BinaryResources.GetDouble(51) * section.Sxx * yieldStrength * unitFactor / gammaM0
                            momentCapacity = Min(momentCapacity, limitMoment)
                            builder.Add_TwoParameterMinComma(nn.QQCR_Rem_Md, nn.QQ_Rem_fy, nn.QQCR_Rem_Md, nn.QQ_Rem_fy, "0.51" & nn.OpIntervalCross,
                                                   nn.QQCR_Rem_Wz,
                                                   Math.Round(momentCapacity, info.Flags),
                                                   info.Packaging & nn.qi)
                        Else
                            ' High shear repeats the factor selection of the low-shear branch, but
                            ' the capacity and its cap use designStrength instead of
                            ' yieldStrength.
                            builder.Add_SimpleText(nn.QQCR_Rem_mxgr60)
                            Dim reducedGamma As Double
                            If sectionClass <= BinaryResources.GetInt(3) Then
                                reducedGamma = BinaryResources.GetDouble(9)

                                builder.Add_SimpleEqual(nn.QQCR_Rem_gamma, nn.OpEqual, "1.05", "1.05")
                            ElseIf sectionClass = BinaryResources.GetInt(2) Then
                                reducedGamma = section.Sxx / section.Zxx
                                builder.Add_FractionSimple(nn.QQCR_Rem_gamma,
                                                 nn.OpEqual,
                                                 "",
                                                 nn.QQ_Rem_Wz,
                                                 nn.QQ_Rem_Sy,
                                                 "",
                                                 "",
                                                 nn.QQ_Rem_Wz,
                                                 nn.QQCR_Rem_gamma,
                                                 "",
                                                 "",
                                                 Math.Round(reducedGamma, BinaryResources.GetInt(2)),
                                                 "")
                            Else
                                reducedGamma = BinaryResources.GetDouble(8)
                                builder.Add_SimpleEqual(nn.QQCR_Rem_gamma, nn.OpEqual, "1", "1")
                            End If
                            ' This is the same product as the low-shear case apart from the
                            ' strength, so the two branches agree whenever designStrength equals
                            ' yieldStrength.
                            momentCapacity = reducedGamma * section.Zxx * designStrength * unitFactor / gammaM0

                            builder.Add_FractionTwoByOne(nn.QQCR_Rem_Md,
                                                    nn.QQ_Rem_fy,
                                                    nn.QQ_Rem_Wy,
                                                    nn.QQCR_Rem_gamma,
                                                             "",
                                                      nn.OpIntervalSlash,
                                                            nn.OpIntervalCross,
                                                             "",
                                                             GeometryHelpers.ConfigTextNine,
                                                            nn.QQCR_Rem_OverWithGamma,
                                                            "",
                                                            Math.Round(momentCapacity, info.Flags),
                                                            info.Packaging)
                            ' The elastic cap again uses designStrength, matching the capacity
                            ' above it, and the lower value wins.
                            Dim limitMoment As Double = BinaryResources.GetDouble(51) * section.Sxx * designStrength * unitFactor / gammaM0
                            momentCapacity = Min(momentCapacity, limitMoment)
                            builder.Add_TwoParameterMinComma(nn.QQCR_Rem_Md, nn.QQ_Rem_fy, nn.QQCR_Rem_Md, nn.QQ_Rem_fy, "0.51" & nn.OpIntervalCross,
                                                   nn.QQCR_Rem_Wy,
                                                   Math.Round(momentCapacity, info.Flags),
                                                   info.Packaging & nn.qi)
                        End If

                    End If

                ' These types skip the slenderness and shear tests; the class alone chooses
                ' between Zxx and Sxx.
                Case Else

                    builder.Add_SimpleText(nn.QQCR_Rem_NotRollingCrossSection)
                    ' Classes up to GetInt(3) use the plastic modulus Zxx, higher classes the
                    ' elastic Sxx. Both divide by gammaM0 and scale by unitFactor.
                    If sectionClass <= BinaryResources.GetInt(3) Then
                        momentCapacity = section.Zxx * designStrength * unitFactor / gammaM0
                        builder.Add_FractionTwoByOne(nn.QQCR_Rem_Md,
                                                             nn.QQ_Rem_fy,
                                                                 nn.QQ_Rem_Wz,
                                                             nn.QQCR_Rem_gamma,
                                                              "",
                                                            nn.OpIntervalSlash,
                                                            nn.OpIntervalCross,
                                                              "",
                                                              GeometryHelpers.ConfigTextNine,
                                                            nn.QQCR_Rem_OverWithGamma_c,
                                                            "",
                                                            Math.Round(momentCapacity, info.Flags),
                                                            info.Packaging & nn.qi)
                    Else
                        ' For example, Sxx 400, designStrength 2, unitFactor 1 and gammaM0 1.1
                        ' give 800 / 1.1 ≈ 727.27.
                        momentCapacity = section.Sxx * designStrength * unitFactor / gammaM0
                        builder.Add_FractionTwoByOne(nn.QQCR_Rem_Md,
                                                             nn.QQ_Rem_fy,
                                                                 nn.QQ_Rem_Wz,
                                                             nn.QQ_Rem_Sy,
                                                              "",
                                                            nn.OpIntervalSlash,
                                                            nn.OpIntervalCross,
                                                              "",
                                                              GeometryHelpers.ConfigTextNine,
                                                            nn.QQCR_Rem_OverWithGamma_c,
                                                            "",
                                                            Math.Round(momentCapacity, info.Flags),
                                                            info.Packaging & nn.qi)

                    End If

            End Select
            ' The buckling step uses its own type grouping, 0 and GetInt(2) to
            ' GetInt(2)+GetInt(0), which is not the grouping of the first Select. Types outside it
            ' return the capacity from above unchanged.
            Select Case section.Type
                Case 0, BinaryResources.GetInt(2) To BinaryResources.GetInt(2) + BinaryResources.GetInt(0)
                    builder.Add_SimpleText(nn.QQCR_Rem_MCRITRef2)

                    builder.Add_SimpleText(nn.QQCR_Rem_Ref2)
                    ' The buckling moment is computed from yieldStrength, not designStrength, with
                    ' steelCode.Upper and a literal 0 as further inputs. It receives the same
                    ' builder, so any lines it adds appear between the reference text and the
                    ' result line.
                    Dim ltbMoment As Double = EC7_LateralTorsionalBucklign_MbRd(section, yieldStrength, checkData, sectionClass, info, steelCode.Upper, 0, builder)
                    builder.Add_SimpleEqual(nn.QQCR_Rem_Md, nn.QQ_Math_OmegaLT & "^",
                                       Math.Round(ltbMoment, info.Flags),
                                       info.Packaging)
                    ' The governing capacity is the lower value; for example, 800 against a
                    ' buckling moment of 650 gives 650.
                    momentCapacity = Min(momentCapacity, ltbMoment)
                    builder.Add_TwoParameterMinComma(nn.QQCR_Rem_Md,
                                                 nn.QQ_Rem_fy,
                                                 nn.QQCR_Rem_Md,
                                                 nn.QQ_Rem_fy,
                                                 nn.QQCR_Rem_Md,
                                                 "EC7" & nn.QQCR_Rem_Unbracedlen,
                                                 Math.Round(momentCapacity, info.Flags),
                                                 info.Packaging & nn.QQ_Math_OmegaLT & "^")
            End Select
            ' Only displayed values were rounded; the caller receives the full-precision capacity.
            Return momentCapacity
        End Function

    End Class

End Module
