Imports System.Math

Partial Module SteelDesignChecks
    Partial Public Class BeamChecker


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
        ''' <summary>
        ''' Minor-axis effective modulus for the same section kind as
        ''' BS5950_ZxEff_RSSsection_Class3. It derives et from the reference strength, builds flange
        ''' limits from one fixed pair of constants, takes the flange ratio bf/tf, and returns a
        ''' linear blend between Syy and Zyy capped at Zyy. With no Return on some paths, VB returns
        ''' the value last assigned to the function name.
        ''' </summary>
        Private Function BS5950_ZyEff_RSSsection_Class3(ByRef a As SteelBeamXml.SteelBeamSection,
                                           ByRef Fy As Double,
                                           ByRef CurrentSteelCode As Integer,
                                           ByRef ResultSteps As FormulaFormatting.FractionBuilder,
                                           ByRef Res_unit As ProjectInfoHelper.ProjectInfo2) As Double
            'Effective Section Modulus
            Dim i, j As Double
            ' lambda_p is reused: it first holds the reference strength for et and is later
            ' overwritten with the lower flange limit. The order of assignments therefore matters,
            ' and et must be computed before lambda_p is reassigned.
            Dim lambda_p, lambda_r, Theta, et, Beta As Double
            'Class1dot4
            lambda_p = BinaryResources.GetDouble(1045)
            'if other Steel Code is used, convert it according to Euro Code by CSC 
            If CurrentSteelCode <> BinaryResources.GetInt(3) Then
                ' MaterialTable must contain an entry at CurrentSteelCode minus GetInt(0), or this
                ' lookup fails.
                lambda_p *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(CurrentSteelCode - BinaryResources.GetInt(0)).d
            End If
            ' et plays the role that epsilon has in the other Class 3 methods; both flange limits
            ' below are proportional to it.
            et = Math.Sqrt(lambda_p / Fy)
            ResultSteps.Add_SimpleText(TextDecoder.Decode("", 57591))
            ' The rounded et is passed as a number here, whereas the major-axis methods pass it
            ' through CStr.
            ResultSteps.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 60927), "",
                        "", TextDecoder.Decode("", 62303), TextDecoder.Decode("", 61196), "", Math.Round(et, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63515), Math.Round(lambda_p, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(Fy, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))
            ResultSteps.Add_SimpleText(TextDecoder.Decode("", 63470))

            'compute class3_equivllent
            Theta = i / j - BinaryResources.GetDouble(9)
            Beta = i / lambda_r - BinaryResources.GetDouble(9)
            Dim Zyeff As Double = a.Sxx + (a.Zxx - a.Sxx) * Theta / Beta
            ' From here on, lambda_p and lambda_r are the lower and upper flange limits. They use
            ' the same pair of constants as the rolled I-section branch and the major-axis method
            ' for this section kind.
            lambda_p = BinaryResources.GetDouble(135) * et
            lambda_r = BinaryResources.GetDouble(359) * et
            ' Both limit lines share the decoded suffix passed as the last argument and are
            ' rounded to GetInt(2) places.
            ResultSteps.Add_TwoParameterMultiply(TextDecoder.Decode("", 63598) + GeometryHelpers.CaptionText, TextDecoder.Decode("", 58954),
                                            TextDecoder.Decode("", 60360), "", GeometryHelpers.ConfigTextTwelve, "",
                                           Math.Round(lambda_p, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58716))
            ResultSteps.Add_TwoParameterMultiply(TextDecoder.Decode("", 62703) + GeometryHelpers.CaptionText, TextDecoder.Decode("", 62992),
                                               TextDecoder.Decode("", 60921), "", GeometryHelpers.ConfigTextTwelve, "",
                                              Math.Round(lambda_r, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58716))

            ' j now holds the flange ratio bf/tf, and the Theta and Beta computed from it below
            ' are the values the return uses.
            j = a.bf / a.tf
            ResultSteps.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 62265), "",
                        TextDecoder.Decode("", 58819), TextDecoder.Decode("", 62769), "", TextDecoder.Decode("", 62530), TextDecoder.Decode("", 58920), "", Math.Round(j, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63515), Math.Round(a.T, Res_unit.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(a.tw, Res_unit.Alignment))
            ' The weight is linear: j equal to lambda_p makes Theta equal Beta and yields exactly
            ' Zyy.
            Theta = lambda_r / j - BinaryResources.GetDouble(9)
            ' Worked example for the return: Syy 200, Zyy 240 and Theta/Beta of 0.5 give 200 + 40
            ' × 0.5 = 220, which is below the Zyy cap and is returned as is.
            Beta = lambda_r / lambda_p - BinaryResources.GetDouble(9)
            'the section capacity must not be greater than Zyy
            Return Math.Min(a.Syy + (a.Zyy - a.Syy) * Theta / Beta, a.Zyy)
        End Function


        ''' <summary>
        ''' Major-axis Class 3 modulus for a circular hollow section. Slenderness is diameter D over
        ''' wall thickness tP, and the result is Sxx plus a resource-scaled fraction of (Zxx − Sxx),
        ''' capped at Zxx. Nothing is written to ResultSteps and Res_unit is not read; those
        ''' parameters only keep the call shape of the other effective-modulus methods.
        ''' </summary>
        Private Function BS5950_ZxEff_CHSsection_Class3(ByRef a As SteelBeamXml.SteelBeamSection,
                                          ByRef Fy As Double,
                                          ByRef CurrentSteelCode As Integer,
                                          ByRef ResultSteps As FormulaFormatting.FractionBuilder,
                                          ByRef Res_unit As ProjectInfoHelper.ProjectInfo2) As Double
            Dim j As Double
            Dim Class3_Equ_lambda, e As Double
            ' e starts as the reference strength and, after rescaling for CurrentSteelCode, feeds
            ' the strength factor.
            e = BinaryResources.GetDouble(1045)
            If CurrentSteelCode <> BinaryResources.GetInt(3) Then
                e *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(CurrentSteelCode - BinaryResources.GetInt(0)).d
            End If
            ' Despite its name, Class3_Equ_lambda is the same square-root strength ratio called
            ' epsilon elsewhere.
            Class3_Equ_lambda = Math.Sqrt(e / Fy)
            ' j is the diameter-to-thickness ratio. A zero tP makes it infinite.
            j = a.D / a.tP
            ' The blend weight is GetDouble(1049) times ((GetDouble(109)/j) raised to
            ' GetDouble(17), times the strength factor, minus GetDouble(9)). It has no lower
            ' clamp, so only the Zxx cap bounds the result. For example, Sxx 100, Zxx 130 and a
            ' weight of 0.4 give 112.
            Return Math.Min(a.Zxx, a.Sxx + BinaryResources.GetDouble(1049) * (Math.Pow(BinaryResources.GetDouble(109) / j, BinaryResources.GetDouble(17)) * Class3_Equ_lambda - BinaryResources.GetDouble(9)) * (a.Zxx - a.Sxx))
        End Function
        ''' <summary>
        ''' Minor-axis twin of the major-axis circular hollow section method. The steps are
        ''' identical except that Syy and Zyy replace Sxx and Zxx, so a section with equal moduli
        ''' about both axes gets the same value from both methods.
        ''' </summary>
        Private Function BS5950_ZyEff_CHSsection_Class3(ByRef a As SteelBeamXml.SteelBeamSection,
                                          ByRef Fy As Double,
                                          ByRef CurrentSteelCode As Integer,
                                          ByRef ResultSteps As FormulaFormatting.FractionBuilder,
                                          ByRef Res_unit As ProjectInfoHelper.ProjectInfo2) As Double
            Dim j As Double
            Dim Class3_Equ_lambda, e As Double
            e = BinaryResources.GetDouble(1045)
            If CurrentSteelCode <> BinaryResources.GetInt(3) Then
                e *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(CurrentSteelCode - BinaryResources.GetInt(0)).d
            End If
            ' The strength factor is recomputed here instead of shared, so a change to the
            ' rescaling must be made in every Class 3 method.
            Class3_Equ_lambda = Math.Sqrt(e / Fy)
            j = a.D / a.tP
            ' The D/tP weight is the same for both axes; only the moduli it blends between differ.
            Return Math.Min(a.Zyy, a.Syy + BinaryResources.GetDouble(1049) * (Math.Pow(BinaryResources.GetDouble(109) / j, BinaryResources.GetDouble(17)) * Class3_Equ_lambda - BinaryResources.GetDouble(9)) * (a.Zyy - a.Syy))
        End Function
        ''' <summary>
        ''' Design moment about the major axis. C folds Res_unit.Ratio and Res_unit.Span into one
        ''' multiplier, and sectionclass picks the modulus; the class tests run in order, so the
        ''' first match wins. Md_Xx defaults to -1, so any caller relying on the Md_Xx branch must
        ''' pass it, or the moment comes out negative. K is not read.
        ''' </summary>
        Private Function BS5950_Moment_Mb_XX(ByRef a As SteelBeamXml.SteelBeamSection,
                                            ByRef Fy As Double,
                                            ByRef K As SteelCodes.SteelCode,
                                            ByRef Res_unit As ProjectInfoHelper.ProjectInfo2,
                                            ByRef sectionclass As Integer,
                                            ByRef Mp_x As Double,
                                            ByRef ResultSteps As FormulaFormatting.FractionBuilder,
                                            ByRef Garmma_M0_latext As String,
                                            ByVal Garmma_M1_Latext As String,
                                            Optional ByRef Md_Xx As Double = -1) As Double
            Dim C As Double
            ' For example, Ratio 0.5 and Span 2 give C = 1, which leaves the
            ' modulus-times-strength term unchanged.
            C = Res_unit.Ratio * Res_unit.Span
            If sectionclass <= BinaryResources.GetInt(3) Then
                ' The result is divided by Mp_x, so Mp_x must be nonzero. For example, Zxx 500, Fy
                ' 300, C 1 and Mp_x 1000 give 150.
                BS5950_Moment_Mb_XX = a.Zxx * Fy * C / Mp_x
                ' The report rounds the moment to Res_unit.Flags places, Zxx to Decimals, Fy to
                ' Style and Mp_x to GetInt(2). The unit text is Res_unit.Packaging plus a decoded
                ' suffix.
                ResultSteps.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 60417), Garmma_M0_latext & TextDecoder.Decode("", 62982) & Garmma_M1_Latext, TextDecoder.Decode("", 61956),
                TextDecoder.Decode("", 61819), "", TextDecoder.Decode("", 59378), TextDecoder.Decode("", 60388), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 63612), "",
                Math.Round(BS5950_Moment_Mb_XX, Res_unit.Flags), Res_unit.Packaging & TextDecoder.Decode("", 59124), Math.Round(a.Zxx, Res_unit.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9),
                Math.Round(Fy, Res_unit.Style), BinaryResources.GetDouble(9), Math.Round(Mp_x, BinaryResources.GetInt(2)))
            ElseIf sectionclass = BinaryResources.GetInt(2) Then
                ' Same formula as the first branch, with the caller-supplied Md_Xx in place of
                ' Zxx.
                BS5950_Moment_Mb_XX = Md_Xx * Fy * C / Mp_x
                ResultSteps.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 60417), Garmma_M0_latext & TextDecoder.Decode("", 62982) & Garmma_M1_Latext, TextDecoder.Decode("", 61956),
                TextDecoder.Decode("", 63045), "", TextDecoder.Decode("", 59378), TextDecoder.Decode("", 60388), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 63612), "",
                Math.Round(BS5950_Moment_Mb_XX, Res_unit.Flags), Res_unit.Packaging & TextDecoder.Decode("", 59124),
                Math.Round(Md_Xx, Res_unit.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9),
                Math.Round(Fy, Res_unit.Style), BinaryResources.GetDouble(9),
                Math.Round(Mp_x, BinaryResources.GetInt(2)))
            Else
                ' For any other class, the moment is set to a fixed resource value and only a
                ' simple equality is reported.
                BS5950_Moment_Mb_XX = BinaryResources.GetDouble(8)
                ResultSteps.Add_SimpleEqual(TextDecoder.Decode("", 60417), Garmma_M0_latext & TextDecoder.Decode("", 62982) & Garmma_M1_Latext,
                                        Math.Round(BS5950_Moment_Mb_XX, Res_unit.Flags), Res_unit.Packaging & TextDecoder.Decode("", 58120))
            End If
            ' The value assigned to the function name in whichever branch ran is returned here.
            Return BS5950_Moment_Mb_XX
        End Function
        ''' <summary>
        ''' Minor-axis version with the same class branching and the same C multiplier. In the first
        ''' branch the product is not divided by Mp_y, which appears only in the report. There is no
        ''' explicit Return, so VB returns the value last assigned to the function name.
        ''' </summary>
        Private Function BS5950_Moment_Mb_YY(ByRef a As SteelBeamXml.SteelBeamSection,
                                            ByRef Fy As Double,
                                            ByRef K As SteelCodes.SteelCode,
                                            ByRef Res_unit As ProjectInfoHelper.ProjectInfo2,
                                            ByRef sectionclass As Integer,
                                            ByRef Mp_y As Double,
                                            ByRef ResultSteps As FormulaFormatting.FractionBuilder,
                                            ByRef Garmma_M0_latext As String,
                                            ByRef Garmma_M1_Latext As String,
                                            Optional ByRef Md_YY As Double = -1) As Double
            Dim C As Double
            C = Res_unit.Ratio * Res_unit.Span

            If sectionclass <= BinaryResources.GetInt(3) Then
                ' For example, Zyy 100, Fy 300 and C 1 give 30000 in the units of that product.
                BS5950_Moment_Mb_YY = a.Zyy * Fy * C
                ResultSteps.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 61342), Garmma_M0_latext & TextDecoder.Decode("", 62402) & Garmma_M1_Latext, TextDecoder.Decode("", 58416),
                TextDecoder.Decode("", 61717), "", TextDecoder.Decode("", 62474), TextDecoder.Decode("", 62645), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 59919), "",
                Math.Round(BS5950_Moment_Mb_YY, Res_unit.Flags), Res_unit.Packaging & TextDecoder.Decode("", 62080), Math.Round(a.Zyy, Res_unit.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9),
                Math.Round(Fy, Res_unit.Style), BinaryResources.GetDouble(9), Math.Round(Mp_y, BinaryResources.GetInt(2)))
            ElseIf sectionclass = BinaryResources.GetInt(2) Then
                ' Md_YY defaults to -1, so callers relying on this branch must pass it, or the
                ' moment comes out negative.
                BS5950_Moment_Mb_YY = Md_YY * Fy * C
                ResultSteps.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 61342), Garmma_M0_latext & TextDecoder.Decode("", 62402) & Garmma_M1_Latext, TextDecoder.Decode("", 58416),
                TextDecoder.Decode("", 63390), "", TextDecoder.Decode("", 62474), TextDecoder.Decode("", 62645), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 59919), "", Math.Round(BS5950_Moment_Mb_YY, Res_unit.Flags), Res_unit.Packaging & TextDecoder.Decode("", 62080),
                Math.Round(a.Syy, Res_unit.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9),
                Math.Round(Fy, Res_unit.Style), BinaryResources.GetDouble(9), Math.Round(Mp_y, BinaryResources.GetInt(2)))
            Else
                ' Other classes fall back to the fixed resource value, reported as a simple
                ' equality.
                BS5950_Moment_Mb_YY = BinaryResources.GetDouble(8)
                ResultSteps.Add_SimpleEqual(TextDecoder.Decode("", 61342), Garmma_M0_latext & TextDecoder.Decode("", 58893) & Garmma_M1_Latext,
                Math.Round(BS5950_Moment_Mb_YY, Res_unit.Flags), Res_unit.Packaging & TextDecoder.Decode("", 59320))
            End If
        End Function
        ''' <summary>
        ''' Shear capacity: the resource factor GetDouble(111) times Av, Fy and Res_unit.Ratio. K is
        ''' not read. For example, Av 20, Fy 300 and Ratio 1 give 6000 times that factor.
        ''' </summary>
        Public Function BS5950_Shear_VplRD(ByRef Av As Double,
                            ByRef Fy As Double,
                            ByRef K As SteelCodes.SteelCode,
                            ByRef Res_unit As ProjectInfoHelper.ProjectInfo2,
                            ByRef ResultSteps As FormulaFormatting.FractionBuilder,
                            ByRef Garmma_M0_latext As String) As Double
            Dim Vpl_Rd As Double
            Vpl_Rd = BinaryResources.GetDouble(111) * Av * Fy * Res_unit.Ratio
            ' The report shows factor × Av and Fy as the two multiplied terms, rounded to
            ' Precision and GetInt(2) places, with the result rounded to Style places.
            ResultSteps.Add_TwoParameterMultiply(TextDecoder.Decode("", 61840), TextDecoder.Decode("", 60110) & Garmma_M0_latext, TextDecoder.Decode("", 57789), TextDecoder.Decode("", 63365) & Garmma_M0_latext, TextDecoder.Decode("", 57906), TextDecoder.Decode("", 57392),
                    Math.Round(Vpl_Rd, Res_unit.Style), TextDecoder.Decode("", 57777), Math.Round(BinaryResources.GetDouble(111) * Av, Res_unit.Precision), Math.Round(Fy, BinaryResources.GetInt(2)))
            Return Vpl_Rd
        End Function
        ''' <summary>
        ''' Shear area chosen by a.Type. Types 0, 3 and GetInt(21) take the gross area less flange
        ''' areas plus a root strip, then a floor of tw × T. Type 2 proportions the area by depth,
        ''' and type 1 scales it by a ratio of resource constants. Any other type returns 0, the
        ''' default of a Double function value.
        ''' </summary>
        Public Function BS5950_ShearArea_Avx(ByRef a As SteelBeamXml.SteelBeamSection, ByRef ResultSteps As FormulaFormatting.FractionBuilder, ByRef Res_unit As ProjectInfoHelper.ProjectInfo2) As Double
            Select Case a.Type
                Case 0
                    ' The added strip uses (k − tf), so k below tf shrinks the added term under tw
                    ' × tf. The floor applied next can then govern.
                    BS5950_ShearArea_Avx = a.A - BinaryResources.GetDouble(11) * a.bf * a.tf + (a.tw + BinaryResources.GetDouble(11) * (a.k - a.tf)) * a.tf
                    ResultSteps.Add_ThreeParameterAdd(TextDecoder.Decode("", 60720), TextDecoder.Decode("", 58788),
                        TextDecoder.Decode("", 60965), TextDecoder.Decode("", 58800), "", TextDecoder.Decode("", 59990),
                        TextDecoder.Decode("", 62613), "", "",
                        TextDecoder.Decode("", 62725), TextDecoder.Decode("", 61609), "", "",
                        Math.Round(a.A, Res_unit.Precision),
                        Math.Round(BinaryResources.GetDouble(11) * a.bf * a.tf, Res_unit.Precision),
                        Math.Round((a.tw + BinaryResources.GetDouble(11) * (a.k - a.tf)) * a.tf, Res_unit.Precision),
                        Math.Round(BS5950_ShearArea_Avx, Res_unit.Precision),
                        TextDecoder.Decode("", 58860))
                    ' The web area tw × T acts as a floor. For example, a computed 40 with tw 10
                    ' and T 5 returns 50.
                    BS5950_ShearArea_Avx = Math.Max(BS5950_ShearArea_Avx, a.tw * a.T)
                    ResultSteps.Add_TwoParameterMultiply(TextDecoder.Decode("", 60965), TextDecoder.Decode("", 58788),
                        TextDecoder.Decode("", 58111), TextDecoder.Decode("", 59235), TextDecoder.Decode("", 57591), "",
                        Math.Round(BS5950_ShearArea_Avx, Res_unit.Precision), "")
                    Return BS5950_ShearArea_Avx
                Case 3
                    ' Type 3 adds (k − tf) once, without the GetDouble(11) multiplier that type 0
                    ' applies to it.
                    BS5950_ShearArea_Avx = a.A - BinaryResources.GetDouble(11) * a.bf * a.tf + (a.tw + (a.k - a.tf)) * a.tf
                    ResultSteps.Add_ThreeParameterAdd(TextDecoder.Decode("", 60720), TextDecoder.Decode("", 58788),
                        TextDecoder.Decode("", 60965), TextDecoder.Decode("", 58800), "", TextDecoder.Decode("", 59990),
                        TextDecoder.Decode("", 62613), "", "",
                        TextDecoder.Decode("", 62725), TextDecoder.Decode("", 60538), "", "",
                        Math.Round(a.A, Res_unit.Precision),
                        Math.Round(BinaryResources.GetDouble(11) * a.bf * a.tf, Res_unit.Precision),
                        Math.Round((a.tw + (a.k - a.tf)) * a.tf, Res_unit.Precision),
                        Math.Round(BS5950_ShearArea_Avx, Res_unit.Precision),
                        TextDecoder.Decode("", 58860))

                    BS5950_ShearArea_Avx = Math.Max(BS5950_ShearArea_Avx, a.tw * a.T)
                    ResultSteps.Add_TwoParameterMultiply(TextDecoder.Decode("", 60965), TextDecoder.Decode("", 58788),
                        TextDecoder.Decode("", 58111), TextDecoder.Decode("", 59235), TextDecoder.Decode("", 57591), "",
                        Math.Round(BS5950_ShearArea_Avx, Res_unit.Precision), "")
                    Return BS5950_ShearArea_Avx
                ' This case proportions the gross area by depth. For example, A 100, D 300 and bf
                ' 200 give 100 × 300 / 500 = 60. No tw × T floor is applied.
                Case 2
                    '43.59 page 61 of BS5950
                    BS5950_ShearArea_Avx = a.A * a.D / (a.bf + a.D)
                    ResultSteps.Add_TwoParameterFraction(TextDecoder.Decode("", 57499), TextDecoder.Decode("", 58788),
                        TextDecoder.Decode("", 57762), TextDecoder.Decode("", 58800), TextDecoder.Decode("", 58550), TextDecoder.Decode("", 57591),
                        Math.Round(BS5950_ShearArea_Avx, Res_unit.Precision), "")
                    Return BS5950_ShearArea_Avx
                Case 1
                    ' Type 1 uses only the gross area A scaled by GetDouble(111) over
                    ' GetDouble(10), with no floor.
                    BS5950_ShearArea_Avx = BinaryResources.GetDouble(111) * a.A / BinaryResources.GetDouble(10)
                    ResultSteps.Add_TwoParameterMultiply(TextDecoder.Decode("", 61657), TextDecoder.Decode("", 58788),
                        TextDecoder.Decode("", 58403), "", TextDecoder.Decode("", 60965), TextDecoder.Decode("", 58800),
                        Math.Round(BS5950_ShearArea_Avx, Res_unit.Precision), "")
                    Return BS5950_ShearArea_Avx
                Case BinaryResources.GetInt(21)
                    ' The flange deduction uses GetDouble(15) here, where types 0 and 3 use
                    ' GetDouble(11).
                    BS5950_ShearArea_Avx = a.A - BinaryResources.GetDouble(15) * a.bf * a.tf + (a.tw + BinaryResources.GetDouble(11) * (a.k - a.tf)) * a.tf
                    ResultSteps.Add_ThreeParameterAdd(TextDecoder.Decode("", 60720), TextDecoder.Decode("", 58788),
                        TextDecoder.Decode("", 60965), TextDecoder.Decode("", 58800), "", TextDecoder.Decode("", 59990),
                        TextDecoder.Decode("", 60281), "", "",
                        TextDecoder.Decode("", 62725), TextDecoder.Decode("", 61609), "", "",
                        Math.Round(a.A, Res_unit.Precision),
                        Math.Round(BinaryResources.GetDouble(11) * a.bf * a.tf, Res_unit.Precision),
                        Math.Round((a.tw + BinaryResources.GetDouble(11) * (a.k - a.tf)) * a.tf, Res_unit.Precision),
                        Math.Round(BS5950_ShearArea_Avx, Res_unit.Precision),
                        TextDecoder.Decode("", 58860))
                    ' Same tw × T floor as types 0 and 3. This case has no Return, so the value
                    ' assigned here is what the function returns.
                    BS5950_ShearArea_Avx = Math.Max(BS5950_ShearArea_Avx, a.tw * a.T)
                    ResultSteps.Add_TwoParameterMultiply(TextDecoder.Decode("", 60965), TextDecoder.Decode("", 58788),
                        TextDecoder.Decode("", 58111), TextDecoder.Decode("", 59235), TextDecoder.Decode("", 57591), "",
                        Math.Round(BS5950_ShearArea_Avx, Res_unit.Precision), "")
            End Select
        End Function

    End Class
End Module
