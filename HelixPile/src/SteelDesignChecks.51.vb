Partial Module SteelDesignChecks
    Partial Public Class BeamChecker


        ''' <summary>
        ''' Computes the biaxial bending interaction (|MEd_y|/MRd_y)^n_value +
        ''' (|MEd_z|/MRd_z)^m_value. The exponents are picked by section type, and for types 0, 10
        ''' and 2 they also depend on the shear ratio eta. Every step is written to s. The
        ''' interaction sum is returned as the utilization. As side outputs it sets MnyRd and MnzRd,
        ''' the moment capacity left about each axis when the other axis's term is held. VRd, MRd_y
        ''' and MRd_z must be nonzero, or the divisions yield infinity or NaN.
        ''' </summary>
        Private Function EC7_Combined_Check_Class_1_2(ByRef a_Section As SteelBeamXml.SteelBeamSection, ByRef VEd As Double, ByRef VRd As Double, ByRef MEd_y As Double, ByRef MRd_y As Double, ByRef MEd_z As Double, ByRef MRd_z As Double, ByRef s As FormulaFormatting.FractionBuilder, ByRef o As ProjectInfoHelper.ProjectInfo2, ByRef MnyRd As Double, ByRef MnzRd As Double) As Double
            'Returns Degree of utilization

            Dim n_value, m_value As Double
            ' The sign of the ratio is dropped, so positive and negative shear give the same
            ' exponents. VEd and VRd both zero gives NaN, which then flows into the type 0/10 and
            ' type 2 exponents.
            Dim eta As Double = Math.Abs(VEd / VRd)

            ' This prints eta rounded to the number of decimals held in BinaryResources integer 2.
            ' The same rounding is reused below for every dimensionless result.
            s.Add_TwoParameterFraction(TextDecoder.Decode("", 61473), "", TextDecoder.Decode("", 63604), TextDecoder.Decode("", 62132), TextDecoder.Decode("", 63604), TextDecoder.Decode("", 58189), Math.Round(eta, BinaryResources.GetInt(2)), "")

            ' A section type not listed here matches no case, so n_value and m_value keep their
            ' default of 0. Each power then evaluates to 1, making eq_Value 2, and the divisions
            ' by n_value and m_value in the MnyRd and MnzRd steps become infinite.
            Select Case a_Section.Type
                Case 0, 10
                    ' For types 0 and 10 the y exponent is fixed. The z exponent grows linearly
                    ' with eta through BinaryResources value 60, and Math.Max keeps it from
                    ' falling below BinaryResources value 9, however small the shear.
                    n_value = BinaryResources.GetDouble(11)
                    m_value = BinaryResources.GetDouble(60) * eta
                    m_value = Math.Max(m_value, BinaryResources.GetDouble(9))

                    s.Add_SimpleText(TextDecoder.Decode("", 60686))
                    s.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 62677), "")
                    s.Add_TwoParameterMaxComma(GeometryHelpers.CaptionText, "", TextDecoder.Decode("", 59130), "", TextDecoder.Decode("", 57766), "", Math.Round(m_value, BinaryResources.GetInt(2)), "")
                Case 2
                    ' The denominator shrinks as eta grows, so n_value rises with shear. Math.Min
                    ' bounds it only from above, at BinaryResources value 92. A denominator that
                    ' reaches zero gives infinity, which the Min then replaces with the cap.
                    n_value = BinaryResources.GetDouble(1031) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(1032) * eta ^ BinaryResources.GetDouble(11))
                    n_value = Math.Min(n_value, BinaryResources.GetDouble(92))
                    ' Type 2 uses one shared exponent for both axes, so the printed formula shows
                    ' only n_value.
                    m_value = n_value
                    s.Add_SimpleText(TextDecoder.Decode("", 62955))
                    s.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "", GeometryHelpers.CaptionText, "")
                    s.Add_TwoParameterFractionExtended(GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 59948), "", "", TextDecoder.Decode("", 63466), "", TextDecoder.Decode("", 62677), Math.Round(n_value, BinaryResources.GetInt(2)), "")
                Case 1, 9
                    ' Types 1 and 9 use the same fixed exponent on both axes whatever the shear,
                    ' so eta is printed but does not affect the result.
                    n_value = BinaryResources.GetDouble(11)
                    m_value = BinaryResources.GetDouble(11)
                    s.Add_SimpleText(TextDecoder.Decode("", 61480))
                    s.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 62677), "")
                    s.Add_SimpleEqual(GeometryHelpers.CaptionText, "", TextDecoder.Decode("", 62677), "")
                Case 3
                    ' Type 3 uses fixed, different exponents about y and z, also independent of
                    ' eta.
                    n_value = BinaryResources.GetDouble(11)
                    m_value = BinaryResources.GetDouble(9)
                    s.Add_SimpleText(TextDecoder.Decode("", 59411))
                    s.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 62677), "")
                    s.Add_SimpleEqual(GeometryHelpers.CaptionText, "", TextDecoder.Decode("", 57766), "")
            End Select


            ' This holds the two rendered term strings handed to Add_GenericEquations. They are
            ' stored at the indices given by BinaryResources integers 1 and 0.
            Dim eq_Str(BinaryResources.GetInt(3) - 1) As String
            ' Example with made-up exponents n_value 2 and m_value 1: moment ratios 0.5 and 0.4
            ' give 0.25 + 0.4 = 0.65. Only the design moments are taken as absolute values; the
            ' capacities are used as passed in.
            Dim eq_Value As Double = (Math.Abs(MEd_y) / MRd_y) ^ n_value + (Math.Abs(MEd_z) / MRd_z) ^ m_value

            ' These are part-buffers for Return_FractionGeneric. A_str, Op_Str and F_Str are left
            ' empty, and only B, C, D and E receive text.
            Dim A_str(BinaryResources.GetInt(0) - 1) As String
            Dim B_str(BinaryResources.GetInt(0) - 1) As String
            Dim C_str(BinaryResources.GetInt(0) - 1) As String
            Dim D_str(BinaryResources.GetInt(0) - 1) As String
            Dim Op_Str(BinaryResources.GetInt(0) - 1) As String
            Dim E_Str(BinaryResources.GetInt(0) - 1) As String
            Dim F_Str(BinaryResources.GetInt(0) - 1) As String

            ' These fill the pieces of the y-axis term. B and C are shared with the z-axis term
            ' rendered next, so the y term must be rendered before D and E are overwritten.
            B_str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57744)
            D_str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59874)
            C_str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57744)
            E_Str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61302)

            ' The term label comes from GeometryHelpers.ConfigTextSeven, the same symbol used for
            ' n_value in the Select above.
            eq_Str(BinaryResources.GetInt(1)) = s.Return_FractionGeneric("", "", A_str, B_str, D_str, Op_Str, F_Str, C_str, E_Str, Op_Str, GeometryHelpers.ConfigTextSeven)

            ' Only D and E change for the z term; B and C carry over unchanged from the y term.
            D_str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62915)
            E_Str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58345)
            ' The z term carries a prefix string that the y term lacks, so the two render as one
            ' summed expression.
            eq_Str(BinaryResources.GetInt(0)) = s.Return_FractionGeneric(TextDecoder.Decode("", 63311), "", A_str, B_str, D_str, Op_Str, F_Str, C_str, E_Str, Op_Str, GeometryHelpers.CaptionText)

            ' The printed total is eq_Value rounded, while the unrounded value is what the
            ' function returns.
            s.Add_GenericEquations(TextDecoder.Decode("", 59397), TextDecoder.Decode("", 58182), eq_Str, Math.Round(eq_Value, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62234))


            ' This solves the interaction for the y moment with the z term fixed: MRd_y times
            ' (BinaryResources value 9 minus the z term) raised to (BinaryResources value 9
            ' divided by n_value). Math.Max then floors it at BinaryResources value 8.
            MnyRd = MRd_y * (BinaryResources.GetDouble(9) - (Math.Abs(MEd_z) / MRd_z) ^ m_value) ^ (BinaryResources.GetDouble(9) / n_value)
            MnyRd = Math.Max(MnyRd, BinaryResources.GetDouble(8))
            ' Capacities are rounded to o.Flags decimals and labelled with o.Packaging plus a
            ' fixed suffix, unlike the dimensionless values above.
            s.Add_SimpleEqual(TextDecoder.Decode("", 62722), TextDecoder.Decode("", 63539), Math.Round(MnyRd, o.Flags), o.Packaging & TextDecoder.Decode("", 58322))
            ' This mirrors the MnyRd step, swapping the axes and using 1/m_value as the outer
            ' exponent.
            MnzRd = MRd_z * (BinaryResources.GetDouble(9) - (Math.Abs(MEd_y) / MRd_y) ^ n_value) ^ (BinaryResources.GetDouble(9) / m_value)
            MnzRd = Math.Max(MnzRd, BinaryResources.GetDouble(8))
            s.Add_SimpleEqual(TextDecoder.Decode("", 59785), TextDecoder.Decode("", 63267), Math.Round(MnzRd, o.Flags), o.Packaging & TextDecoder.Decode("", 58322))

            ' Only the interaction sum is returned; callers get the reduced capacities through the
            ' ByRef MnyRd and MnzRd.
            Return eq_Value

        End Function

        ''' <summary>
        ''' Computes a plastic shear resistance and prints its formula into s. sClass is spliced
        ''' only into the printed labels and does not affect the value. A zero GammaQuotients.Lower
        ''' makes the result infinite.
        ''' </summary>
        Public Function EC7_Shear_VplRD(ByRef fy_v As Double, ByRef A_v As Double, ByRef GammaQuotients As SteelCodes.SteelCode, ByRef o As ProjectInfoHelper.ProjectInfo2, ByRef s As FormulaFormatting.FractionBuilder, ByRef sClass As String) As Double

            ' The result is fy_v times A_v times o.Ratio, divided by the square root of
            ' BinaryResources value 43 times GammaQuotients.Lower. For example, with Lower at 1
            ' the divisor is just that square root.
            Dim VplRD As Double = fy_v * A_v * o.Ratio / (Math.Sqrt(BinaryResources.GetDouble(43)) * GammaQuotients.Lower)

            ' The printed divisor is recomputed and rounded separately. The result is rounded to
            ' o.Style, fy_v to o.Precision and A_v to BinaryResources integer 2 decimals.
            s.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 63014), TextDecoder.Decode("", 63401) & sClass & TextDecoder.Decode("", 62202), TextDecoder.Decode("", 57537), TextDecoder.Decode("", 57505) & sClass, "", TextDecoder.Decode("", 60366), TextDecoder.Decode("", 59936), "", TextDecoder.Decode("", 63149) & GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 62037), "", Math.Round(VplRD, o.Style), TextDecoder.Decode("", 57731), Math.Round(fy_v, o.Precision), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(A_v, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), Math.Round(Math.Sqrt(BinaryResources.GetDouble(43)) * GammaQuotients.Lower, BinaryResources.GetInt(2)))
            Return VplRD

        End Function

        ''' <summary>
        ''' Returns the shear area for the section type and prints the formula used. Types not
        ''' listed print nothing and return 0.
        ''' </summary>
        Private Function EC7_ShearArea_Avy(ByRef a_Section As SteelBeamXml.SteelBeamSection, ByRef s As FormulaFormatting.FractionBuilder, ByRef o As ProjectInfoHelper.ProjectInfo2) As Double
            Dim out_value As Double

            Select Case a_Section.Type
                Case 0, 3
                    ' For types 0 and 3 the area is the gross area less T times tw.
                    out_value = a_Section.A - a_Section.T * a_Section.tw
                    s.Add_TwoParameterSubtract(TextDecoder.Decode("", 59999), TextDecoder.Decode("", 59342), TextDecoder.Decode("", 63493), TextDecoder.Decode("", 61182), TextDecoder.Decode("", 59007), TextDecoder.Decode("", 62730), Math.Round(out_value, o.Precision), TextDecoder.Decode("", 63182))
                Case 10
                    ' Type 10 differs from types 0 and 3 only by the BinaryResources value 11
                    ' multiplier on T times tw, plus one printed label.
                    out_value = a_Section.A - BinaryResources.GetDouble(11) * a_Section.T * a_Section.tw
                    s.Add_TwoParameterSubtract(TextDecoder.Decode("", 59999), TextDecoder.Decode("", 59342), TextDecoder.Decode("", 63493), TextDecoder.Decode("", 61182), TextDecoder.Decode("", 62627), TextDecoder.Decode("", 62730), Math.Round(out_value, o.Precision), TextDecoder.Decode("", 63182))
                Case 2
                    ' This is the bf share of the gross area. Example: A 1000, bf 100, D 300 gives
                    ' 1000 × 100 / 400 = 250. If bf + D is zero, the division gives infinity or
                    ' NaN.
                    out_value = (a_Section.A * a_Section.bf / (a_Section.bf + a_Section.D))
                    s.Add_TwoParameterFraction(TextDecoder.Decode("", 58337), TextDecoder.Decode("", 59342), TextDecoder.Decode("", 59289), TextDecoder.Decode("", 61182), TextDecoder.Decode("", 57371), TextDecoder.Decode("", 57580), Math.Round(out_value, o.Precision), "")
                Case 1, 9
                    ' Types 1 and 9 take a fixed fraction of A, namely BinaryResources value 11
                    ' over value 10, with no dependence on dimensions.
                    out_value = BinaryResources.GetDouble(11) * a_Section.A / BinaryResources.GetDouble(10)
                    s.Add_TwoParameterFraction(TextDecoder.Decode("", 63188), TextDecoder.Decode("", 59342), TextDecoder.Decode("", 57500), TextDecoder.Decode("", 61182), GeometryHelpers.SecondaryLabel, "", Math.Round(out_value, o.Precision), "")
            End Select

            Return out_value
        End Function

        ''' <summary>
        ''' Returns the shear area in the other direction, choosing the formula by section type.
        ''' print_options is read only for type 9 and must then be supplied, since its members are
        ''' accessed directly. Types not listed return 0.
        ''' </summary>
        Public Function EC7_ShearArea_Avx(ByRef a_Section As SteelBeamXml.SteelBeamSection, ByRef s As FormulaFormatting.FractionBuilder, ByRef o As ProjectInfoHelper.ProjectInfo2, Optional ByRef print_options As SheetPileTools.SheetPileSection = Nothing) As Double
            Dim out_value As Double

            Select Case a_Section.Type
                Case 0
                    ' The gross area loses BinaryResources value 11 times bf·tf and regains (tw +
                    ' that same value times (k − tf)) times tf.
                    out_value = a_Section.A - BinaryResources.GetDouble(11) * a_Section.bf * a_Section.tf + (a_Section.tw + BinaryResources.GetDouble(11) * (a_Section.k - a_Section.tf)) * a_Section.tf
                    ' Each term is rounded on its own before printing, so the shown terms may not
                    ' add up exactly to the shown result.
                    s.Add_ThreeParameterAdd(TextDecoder.Decode("", 60802), TextDecoder.Decode("", 59546), TextDecoder.Decode("", 59090), TextDecoder.Decode("", 59437), "", TextDecoder.Decode("", 59396), TextDecoder.Decode("", 58845), "", "", TextDecoder.Decode("", 57418), TextDecoder.Decode("", 59653), "", "", Math.Round(a_Section.A, o.Precision), Math.Round(BinaryResources.GetDouble(11) * a_Section.bf * a_Section.tf, o.Precision), Math.Round((a_Section.tw + BinaryResources.GetDouble(11) * (a_Section.k - a_Section.tf)) * a_Section.tf, o.Precision), Math.Round(out_value, o.Precision), TextDecoder.Decode("", 63656))
                    ' This floors the area at tw times T. The first printout shows the value
                    ' before this floor and the second shows it after.
                    out_value = Math.Max(out_value, a_Section.tw * a_Section.T)
                    s.Add_TwoParameterMultiply(TextDecoder.Decode("", 59090), TextDecoder.Decode("", 59546), TextDecoder.Decode("", 57362), TextDecoder.Decode("", 57414), TextDecoder.Decode("", 58318), "", Math.Round(out_value, o.Precision), "")
                Case 3
                    ' This is identical to type 0 except that (k − tf) is not multiplied by
                    ' BinaryResources value 11.
                    out_value = a_Section.A - BinaryResources.GetDouble(11) * a_Section.bf * a_Section.tf + (a_Section.tw + (a_Section.k - a_Section.tf)) * a_Section.tf
                    s.Add_ThreeParameterAdd(TextDecoder.Decode("", 60802), TextDecoder.Decode("", 59546), TextDecoder.Decode("", 59090), TextDecoder.Decode("", 59437), "", TextDecoder.Decode("", 59396), TextDecoder.Decode("", 58845), "", "", TextDecoder.Decode("", 57418), TextDecoder.Decode("", 58500), "", "", Math.Round(a_Section.A, o.Precision), Math.Round(BinaryResources.GetDouble(11) * a_Section.bf * a_Section.tf, o.Precision), Math.Round((a_Section.tw + (a_Section.k - a_Section.tf)) * a_Section.tf, o.Precision), Math.Round(out_value, o.Precision), TextDecoder.Decode("", 63656))
                    out_value = Math.Max(out_value, a_Section.tw * a_Section.T)
                    s.Add_TwoParameterMultiply(TextDecoder.Decode("", 59090), TextDecoder.Decode("", 59546), TextDecoder.Decode("", 57362), TextDecoder.Decode("", 57414), TextDecoder.Decode("", 58318), "", Math.Round(out_value, o.Precision), "")
                Case 2, 10
                    ' This is the D share of A, the complement of the type-2 formula in
                    ' EC7_ShearArea_Avy, so for type 2 the two areas sum to A. Example: A 1000, bf
                    ' 100, D 300 gives 750.
                    out_value = a_Section.A * a_Section.D / (a_Section.bf + a_Section.D)
                    s.Add_TwoParameterFraction(TextDecoder.Decode("", 63349), TextDecoder.Decode("", 59546), TextDecoder.Decode("", 59176), TextDecoder.Decode("", 59437), TextDecoder.Decode("", 61697), TextDecoder.Decode("", 60101), Math.Round(out_value, o.Precision), "")
                Case 1
100:                out_value = BinaryResources.GetDouble(11) * a_Section.A / BinaryResources.GetDouble(10)
                    s.Add_TwoParameterFraction(TextDecoder.Decode("", 59254), TextDecoder.Decode("", 59546), TextDecoder.Decode("", 63443), TextDecoder.Decode("", 59437), GeometryHelpers.SecondaryLabel, "", Math.Round(out_value, o.Precision), "")
                Case 9
                    ' When the sheet pile's Tf or FlangeWidth equals BinaryResources value 8,
                    ' control jumps to the labelled type-1 statement. It then uses the fixed
                    ' fraction of A and its printout instead of the sheet-pile web formula.
                    If print_options.Tf = BinaryResources.GetDouble(8) Or print_options.FlangeWidth = BinaryResources.GetDouble(8) Then GoTo 100
                    ' The base value is the sheet pile web area, Height times Tw.
                    out_value = print_options.Height * print_options.Tw
                    ' eta is the ratio of the section area to the sheet pile area; a zero
                    ' print_options.Area makes it infinite.
                    Dim eta As Double = a_Section.A / print_options.Area
                    s.Add_TwoParameterMultiply(TextDecoder.Decode("", 58089), TextDecoder.Decode("", 58272), TextDecoder.Decode("", 58313), TextDecoder.Decode("", 63015), TextDecoder.Decode("", 59843), TextDecoder.Decode("", 57414), Math.Round(out_value, o.Precision), TextDecoder.Decode("", 62630))
                    s.Add_SimpleEqual(TextDecoder.Decode("", 60018), TextDecoder.Decode("", 59872), Math.Round(eta, BinaryResources.GetInt(2)), o.Panel)
                    ' Example: Height 400 and Tw 10 give 4000. With eta 0.5 and FlangeWidth ×
                    ' o.Span equal to 2, the result is 4000 × 0.5 / 2 = 1000.
                    out_value *= eta / (print_options.FlangeWidth * o.Span)
                    s.Add_FractionTwoByOne(TextDecoder.Decode("", 59090), TextDecoder.Decode("", 58272), TextDecoder.Decode("", 59090), TextDecoder.Decode("", 58272), "", TextDecoder.Decode("", 59231), TextDecoder.Decode("", 59872), "", TextDecoder.Decode("", 63015), TextDecoder.Decode("", 59086), "", Math.Round(out_value, o.Precision), o.Texture)
            End Select

            Return out_value
        End Function

    End Class
End Module
