Imports System.Math

Partial Module SteelDesignChecks

    Partial Public Class BeamChecker

        ''' <summary>
        ''' Classifies the web from the T/tw ratio against three limits and returns one of four
        ''' integer codes. Each step of the working is added to r as formatted rows. The return
        ''' starts at the code used for compact, which stands when no slender-range test matches.
        ''' </summary>
        Private Function HK2021_Classify_WebClass(ByRef A As SteelBeamXml.SteelBeamSection, ByRef Fy2 As Double, ByRef Fy_type As Integer, ByRef r As FormulaFormatting.FractionBuilder, ByRef ses As ProjectInfoHelper.ProjectInfo2) As Integer
            ' E starts as a stored value. When Fy_type differs from a stored code, E is rescaled
            ' by the ratio of two MaterialTable entries so that it is in the same units as Fy2.
            Dim E As Double = BinaryResources.GetDouble(1045)
            HK2021_Classify_WebClass = BinaryResources.GetInt(0)
            If Fy_type <> BinaryResources.GetInt(3) Then
                E *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(Fy_type - BinaryResources.GetInt(0)).d
            End If

            ' rt_E = sqrt(E/Fy2) is the shared factor, and every limit is a stored multiple of it.
            ' Raising Fy2 therefore lowers all three limits together.
            Dim rt_E As Double = Math.Sqrt(E / Fy2)

            r.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", "Strong Axis Web Slenderness", "", "", "λ", "p_r = ", "", Round(rt_E, BinaryResources.GetInt(2)), ",", Round(E, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Round(Fy2, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            ' The If chain below relies on lp2 ≤ lr2 ≤ lp2_. If the stored multipliers were in
            ' another order, some ratios would fall through to the compact result.
            Dim lp2 As Double = BinaryResources.GetDouble(324) * rt_E
            Dim lr2 As Double = BinaryResources.GetDouble(88) * rt_E
            Dim lp2_ As Double = BinaryResources.GetDouble(99) * rt_E


            r.Add_TwoParameterMultiply("", "", "=", "", GeometryHelpers.ConfigTextTwelve, "", Round(lp2, BinaryResources.GetInt(2)), "")
            r.Add_TwoParameterMultiply("", "", "=", "", GeometryHelpers.ConfigTextTwelve, "", Round(lr2, BinaryResources.GetInt(2)), "")
            r.Add_TwoParameterMultiply("", "", "=", "", GeometryHelpers.ConfigTextTwelve, "", Round(lp2_, BinaryResources.GetInt(2)), "")

            Dim lambda_web = A.T / A.tw

            r.Add_TwoParameterFractionExtended("Web:", "", "", "", "", "λ=", "h/t_w=", "", Round(lambda_web, BinaryResources.GetInt(2)), ",", Round(A.T, ses.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Round(A.tw, ses.Alignment))


            ' Upper bounds are inclusive. A ratio exactly at lp2 stays compact, and one exactly at
            ' lr2 takes the partially compact code.
            If lambda_web > lp2 And lambda_web <= lr2 Then
                HK2021_Classify_WebClass = BinaryResources.GetInt(3)
                r.Add_SimpleText("The web is HK2021_Class2PartiallyCompact")
            ElseIf lambda_web > lr2 And lambda_web <= lp2_ Then
                HK2021_Classify_WebClass = BinaryResources.GetInt(2)
                r.Add_SimpleText("The web is HK2021_Class3Semicompact")
            ElseIf lambda_web > lp2_ Then
                HK2021_Classify_WebClass = BinaryResources.GetInt(15)

                r.Add_SimpleText("The web is Slender")

            Else
                r.Add_SimpleText("The web is compact")
            End If

        End Function

        ''' <summary>
        ''' Same scheme as the web classification, but applied to the flange. The limit set depends
        ''' on the flags: box wins over r_clas when both are true, and the last set is used when
        ''' neither is.
        ''' </summary>
        Private Function HK2021_Classify_FlangeClass(ByRef A As SteelBeamXml.SteelBeamSection, ByRef Fy2 As Double, ByRef Fy_type As Integer, ByRef r As FormulaFormatting.FractionBuilder, ByRef ses As ProjectInfoHelper.ProjectInfo2, ByRef box As Boolean, ByRef r_clas As Boolean) As Integer
            Dim E As Double = BinaryResources.GetDouble(1045)
            HK2021_Classify_FlangeClass = BinaryResources.GetInt(0)
            If Fy_type <> BinaryResources.GetInt(3) Then
                E *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(Fy_type - BinaryResources.GetInt(0)).d
            End If

            Dim rt_E As Double = Math.Sqrt(E / Fy2)

            r.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", "Strong Axis Web Slenderness", "", "", "λ", "p_r = ", "", Round(rt_E, BinaryResources.GetInt(2)), ",", Round(E, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Round(Fy2, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            Dim lp2, lr2, lp2_ As Double
            ' The r_clas set and the default set share one multiplier at different positions:
            ' GetDouble(690) is lr2 in the r_clas set and lp2 in the default set.
            If box Then
                lp2 = BinaryResources.GetDouble(367) * rt_E
                lr2 = BinaryResources.GetDouble(135) * rt_E
                lp2_ = BinaryResources.GetDouble(359) * rt_E
            ElseIf r_clas Then
                lp2 = BinaryResources.GetDouble(93) * rt_E
                lr2 = BinaryResources.GetDouble(690) * rt_E
                lp2_ = BinaryResources.GetDouble(1022) * rt_E
            Else


                lp2 = BinaryResources.GetDouble(690) * rt_E
                lr2 = BinaryResources.GetDouble(85) * rt_E
                lp2_ = BinaryResources.GetDouble(96) * rt_E
            End If

            r.Add_TwoParameterMultiply("", "", "=", "", GeometryHelpers.ConfigTextTwelve, "", Round(lp2, BinaryResources.GetInt(2)), ",")
            r.Add_TwoParameterMultiply("", "", "=", "", GeometryHelpers.ConfigTextTwelve, "", Round(lr2, BinaryResources.GetInt(2)), ",")
            r.Add_TwoParameterMultiply("", "", "=", "", GeometryHelpers.ConfigTextTwelve, "", Round(lp2_, BinaryResources.GetInt(2)), "")

            ' Flange slenderness scales bf/tf by a stored factor before it is compared. The
            ' printed fraction shows the unscaled bf and tf.
            Dim lambda_flange = BinaryResources.GetDouble(17) * A.bf / A.tf

            r.Add_TwoParameterFractionExtended("Flange", "", "", "", "", "λ=", "b/tf=", "", Round(lambda_flange, BinaryResources.GetInt(2)), ",", Round(A.bf, ses.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Round(A.tf, ses.Alignment))


            ' Upper bounds are inclusive, as for the web. A ratio equal to lp2 is compact, and one
            ' equal to lr2 takes the partially compact code.
            If lambda_flange > lp2 And lambda_flange <= lr2 Then
                HK2021_Classify_FlangeClass = BinaryResources.GetInt(3)
                r.Add_SimpleText("The flange is HK2021_Class2PartiallyCompact")
            ElseIf lambda_flange > lr2 And lambda_flange <= lp2_ Then
                HK2021_Classify_FlangeClass = BinaryResources.GetInt(2)
                r.Add_SimpleText("The flange is HK2021_Class3Semicompact")
            ElseIf lambda_flange > lp2_ Then
                HK2021_Classify_FlangeClass = BinaryResources.GetInt(15)
                r.Add_SimpleText("The flange is Slender")
            Else
                r.Add_SimpleText("The flange is compact")
            End If

        End Function


        ''' <summary>
        ''' Classifies a channel with a single limit and returns only two codes. The flange and
        ''' combined ratios are only printed; the decision uses the web ratio T/tw alone.
        ''' </summary>
        Private Function HK2021_Classify_ChannelClass(ByRef A As SteelBeamXml.SteelBeamSection, ByRef Fy2 As Double, ByRef Fy_type As Integer, ByRef r As FormulaFormatting.FractionBuilder, ByRef ses As ProjectInfoHelper.ProjectInfo2) As Integer
            Dim E As Double = BinaryResources.GetDouble(1045)
            HK2021_Classify_ChannelClass = BinaryResources.GetInt(0)
            If Fy_type <> BinaryResources.GetInt(3) Then
                E *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(Fy_type - BinaryResources.GetInt(0)).d
            End If

            Dim rt_E As Double = Math.Sqrt(E / Fy2)

            r.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", "Strong Axis Web Slenderness", "", "", "λ", "p_r = ", "", Round(rt_E, BinaryResources.GetInt(2)), ",", Round(E, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Round(Fy2, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            Dim lp2 As Double

            ' Only one limit is built from rt_E here, so no semicompact band exists for this
            ' shape.
            lp2 = BinaryResources.GetDouble(359) * rt_E

            r.Add_TwoParameterMultiply("", "", "=", "", GeometryHelpers.ConfigTextTwelve, "", Round(lp2, BinaryResources.GetInt(2)), "")

            Dim lambda_flange = A.T / A.tw

            r.Add_TwoParameterFractionExtended("Flange", "", "", "", "", "λ=", "b/tf=", "", Round(lambda_flange, BinaryResources.GetInt(2)), ",", Round(A.bf, ses.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Round(A.tf, ses.Alignment))


            Dim lambda_web = A.T / A.tw
            r.Add_TwoParameterFractionExtended("Web", "", "", "", "", "λ=", "h/t_w=", "", Round(lambda_web, BinaryResources.GetInt(2)), ",", Round(A.T, ses.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Round(A.tw, ses.Alignment))

            Dim lambda_comb = ((A.T + A.bf) / A.tw)

            r.Add_TwoParameterFractionExtended("Web+tf ", "", "", "", "", "λ=", "(d+b)/t_w=", "", Round(lambda_comb, BinaryResources.GetInt(2)), ",", Round(A.T, ses.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Round(A.tw, ses.Alignment))

            ' A ratio exactly equal to lp2 takes the non-slender code, and anything above it is
            ' slender.
            If lambda_web > lp2 Then
                HK2021_Classify_ChannelClass = BinaryResources.GetInt(15)
                r.Add_SimpleText("The web is Slender")
            Else
                HK2021_Classify_ChannelClass = BinaryResources.GetInt(2)
                r.Add_SimpleText("The web is HK2021_Class2PartiallyCompact")

            End If

        End Function


    End Class

End Module
