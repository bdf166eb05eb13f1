Partial Module SteelDesignChecks
    Partial Public Class BeamChecker


#Region "HK 2021 Table"

        ''' <summary>
        ''' Computes an effective x-axis modulus for an I-section between Sxx and Zxx. It builds two
        ''' candidates: one from the web ratio T/tw and one from the flange ratio
        ''' GetDouble(17)·bf/tf. Each candidate linearly blends Sxx toward Zxx using a factor
        ''' measured against its class-2 and class-3 limits. The smaller candidate, capped at Zxx,
        ''' is returned, and every intermediate value is written to st.
        ''' </summary>
        Private Function HK2021_ZxEff_Isection_Class3(ByRef CS As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef profile_index As Integer, ByRef st As FormulaFormatting.FractionBuilder, ByRef RNd As ProjectInfoHelper.ProjectInfo2, ByRef DPL As Boolean, ByRef DPU As Boolean) As Double
            ' refStress is rescaled through the SectionModulus column of MaterialTable, not the d
            ' column the classifiers use, unless profile_index equals GetInt(3).
            Dim refStress As Double = BinaryResources.GetDouble(1045)

            If profile_index <> BinaryResources.GetInt(3) Then
                refStress *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(profile_index - BinaryResources.GetInt(0)).SectionModulus
            End If

            ' epsilon falls as fy rises. For example, fy four times refStress gives epsilon = 0.5
            ' and halves every limit.
            Dim epsilon As Double = Math.Sqrt(refStress / fy)

            st.Add_SimpleText(TextDecoder.Decode("", 57447))
            st.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 59444), "", "", TextDecoder.Decode("", 57521), TextDecoder.Decode("", 58736), "", Math.Round(epsilon, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58989), Math.Round(refStress, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(fy, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            Dim webRatio As Double = CS.T / CS.tw
            st.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61715), "", TextDecoder.Decode("", 60625), "", "", TextDecoder.Decode("", 61432), TextDecoder.Decode("", 59864), "", Math.Round(webRatio, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58989), Math.Round(CS.T, RNd.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(CS.tw, RNd.Alignment))

            ' The web limits use fixed coefficients and depend only on epsilon.
            Dim webClass2Limit As Double = BinaryResources.GetDouble(88) * epsilon
            Dim webClass3Limit As Double = BinaryResources.GetDouble(99) * epsilon

            st.Add_TwoParameterMultiply(TextDecoder.Decode("", 58254) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 58677), TextDecoder.Decode("", 61428), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(webClass2Limit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63044))
            st.Add_TwoParameterMultiply(TextDecoder.Decode("", 63093) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 61394), TextDecoder.Decode("", 59430), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(webClass3Limit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63044))

            st.Add_SimpleText(TextDecoder.Decode("", 60624))

            ' webFactor and webRange have the same form, the GetDouble(11) power of limit over
            ' ratio minus GetDouble(9). When webRatio equals webClass2Limit, the two are identical
            ' and their quotient is exactly 1.
            Dim webFactor As Double = Math.Pow(webClass3Limit / webRatio, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(9)
            Dim webRange As Double = Math.Pow(webClass3Limit / webClass2Limit, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(9)

            ' A quotient of 0 gives Sxx and a quotient of 1 gives Zxx. Values between those blend
            ' linearly.
            Dim zxWeb As Double = CS.Sxx + (CS.Zxx - CS.Sxx) * webFactor / webRange

            Dim flangeClass2Limit As Double
            Dim flangeClass3Limit As Double

            ' DPL takes precedence over DPU, and with neither set the third coefficient pair
            ' applies. Both flags are ByRef but are only read.
            If DPL Then
                flangeClass2Limit = BinaryResources.GetDouble(135) * epsilon
                flangeClass3Limit = BinaryResources.GetDouble(359) * epsilon
            ElseIf DPU Then
                flangeClass2Limit = BinaryResources.GetDouble(690) * epsilon
                flangeClass3Limit = BinaryResources.GetDouble(1022) * epsilon
            Else
                flangeClass2Limit = BinaryResources.GetDouble(85) * epsilon
                flangeClass3Limit = BinaryResources.GetDouble(96) * epsilon
            End If

            st.Add_TwoParameterMultiply(TextDecoder.Decode("", 61332) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 60762), TextDecoder.Decode("", 61493), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(flangeClass2Limit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63044))
            st.Add_TwoParameterMultiply(TextDecoder.Decode("", 57749) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 59656), TextDecoder.Decode("", 57428), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(flangeClass3Limit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63044))

            ' The flange ratio is bf/tf scaled by GetDouble(17), the same factor the RHS flange
            ' classifier applies to D/tw in its second cap.
            Dim flangeRatio As Double = BinaryResources.GetDouble(17) * CS.bf / CS.tf
            st.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57912), "", TextDecoder.Decode("", 62745), TextDecoder.Decode("", 63368), "", TextDecoder.Decode("", 61432), TextDecoder.Decode("", 59864), "", Math.Round(flangeRatio, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58989), Math.Round(CS.T, RNd.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(CS.tw, RNd.Alignment))

            ' The flange blend has no power term, unlike the web. A flangeRatio equal to
            ' flangeClass2Limit makes the quotient 1, so zxFlange equals Zxx.
            Dim flangeFactor As Double = flangeClass3Limit / flangeRatio - BinaryResources.GetDouble(9)
            Dim flangeRange As Double = flangeClass3Limit / flangeClass2Limit - BinaryResources.GetDouble(9)
            Dim zxFlange As Double = CS.Sxx + (CS.Zxx - CS.Sxx) * flangeFactor / flangeRange

            ' The smaller candidate governs. The outer Min keeps the result at or below Zxx when a
            ' quotient exceeds 1.
            Return Math.Min(Math.Min(zxWeb, zxFlange), CS.Zxx)

        End Function


        ''' <summary>
        ''' Y-axis counterpart of the I-section routine. Only the flange ratio is used, with the
        ''' same DPL/DPU limit choice and the same linear blend between Syy and Zyy, capped at Zyy.
        ''' epsilon is computed here but is not written to st as a formula line.
        ''' </summary>
        Private Function HK2021_ZyEff_Isection_Class3(ByRef CS As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef profile_index As Integer, ByRef st As FormulaFormatting.FractionBuilder, ByRef RNd As ProjectInfoHelper.ProjectInfo2, ByRef DPL As Boolean, ByRef DPU As Boolean) As Double
            Dim refStress As Double = BinaryResources.GetDouble(1045)

            If profile_index <> BinaryResources.GetInt(3) Then
                refStress *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(profile_index - BinaryResources.GetInt(0)).SectionModulus
            End If

            Dim epsilon As Double = Math.Sqrt(refStress / fy)

            st.Add_SimpleText(TextDecoder.Decode("", 59938))
            st.Add_SimpleText(TextDecoder.Decode("", 62874))

            Dim flangeClass2Limit As Double
            Dim flangeClass3Limit As Double

            ' The limit selection is the same as the x-axis routine, so both axes of one section
            ' use matching flange limits.
            If DPL Then
                flangeClass2Limit = BinaryResources.GetDouble(135) * epsilon
                flangeClass3Limit = BinaryResources.GetDouble(359) * epsilon
            ElseIf DPU Then
                flangeClass2Limit = BinaryResources.GetDouble(690) * epsilon
                flangeClass3Limit = BinaryResources.GetDouble(1022) * epsilon
            Else
                flangeClass2Limit = BinaryResources.GetDouble(85) * epsilon
                flangeClass3Limit = BinaryResources.GetDouble(96) * epsilon
            End If

            st.Add_TwoParameterMultiply(TextDecoder.Decode("", 63124) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 59514), TextDecoder.Decode("", 61752), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(flangeClass2Limit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60313))
            st.Add_TwoParameterMultiply(TextDecoder.Decode("", 59167) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 63675), TextDecoder.Decode("", 58800), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(flangeClass3Limit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60313))

            Dim flangeRatio As Double = BinaryResources.GetDouble(17) * CS.bf / CS.tf
            st.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 62522), "", TextDecoder.Decode("", 63223), TextDecoder.Decode("", 58263), "", TextDecoder.Decode("", 63588), TextDecoder.Decode("", 59866), "", Math.Round(flangeRatio, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60147), Math.Round(CS.T, RNd.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(CS.tw, RNd.Alignment))

            ' A flangeRatio equal to flangeClass2Limit makes flangeFactor equal flangeRange, so
            ' the blend returns exactly Zyy.
            Dim flangeFactor As Double = flangeClass3Limit / flangeRatio - BinaryResources.GetDouble(9)
            Dim flangeRange As Double = flangeClass3Limit / flangeClass2Limit - BinaryResources.GetDouble(9)

            ' Math.Min stops a quotient above 1 from returning more than Zyy.
            Return Math.Min(CS.Syy + (CS.Zyy - CS.Syy) * flangeFactor / flangeRange, CS.Zyy)

        End Function


        ''' <summary>
        ''' Effective x-axis modulus for an RSS section. The web T/tw and flange bf/tf ratios each
        ''' blend between Sxx and Zxx using plain limit-over-ratio quotients. Neither quotient has a
        ''' power term, and the flange ratio carries no GetDouble(17) factor. The smaller of the two
        ''' candidates is returned.
        ''' </summary>
        Private Function HK2021_ZxEff_RSSsection_Class3(ByRef CS As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef profile_index As Integer, ByRef st As FormulaFormatting.FractionBuilder, ByRef RNd As ProjectInfoHelper.ProjectInfo2) As Double
            Dim refStress As Double = BinaryResources.GetDouble(1045)
            If profile_index <> BinaryResources.GetInt(3) Then
                refStress = refStress * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(profile_index - BinaryResources.GetInt(0)).SectionModulus
            End If

            ' This uses the same SectionModulus-based rescaling and square root as the I-section
            ' routines.
            Dim epsilon As Double = Math.Sqrt(refStress / fy)

            st.Add_SimpleText(TextDecoder.Decode("", 62089))
            st.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 59176), "", "", TextDecoder.Decode("", 58678), TextDecoder.Decode("", 61086), "", Math.Round(epsilon, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59014), Math.Round(refStress, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(fy, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            Dim webRatio As Double = CS.T / CS.tw
            st.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 63350), "", TextDecoder.Decode("", 57807), "", "", TextDecoder.Decode("", 58659), TextDecoder.Decode("", 62000), "", Math.Round(webRatio, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59014), Math.Round(CS.T, RNd.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(CS.tw, RNd.Alignment))

            ' The web limits are fixed coefficients times epsilon. There is no flexion or DPL/DPU
            ' choice here.
            Dim webClass2Limit As Double = BinaryResources.GetDouble(324) * epsilon
            Dim webClass3Limit As Double = BinaryResources.GetDouble(99) * epsilon

            st.Add_TwoParameterMultiply(TextDecoder.Decode("", 62138) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 58542), TextDecoder.Decode("", 63345), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(webClass2Limit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63241))
            st.Add_TwoParameterMultiply(TextDecoder.Decode("", 62808) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 62529), TextDecoder.Decode("", 63715), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(webClass3Limit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63241))

            st.Add_SimpleText(TextDecoder.Decode("", 60036))

            ' Example: webRatio equal to webClass2Limit makes webFactor equal webRange, so zxWeb
            ' equals Zxx.
            Dim webFactor As Double = webClass3Limit / webRatio - BinaryResources.GetDouble(9)
            Dim webRange As Double = webClass3Limit / webClass2Limit - BinaryResources.GetDouble(9)
            Dim zxWeb As Double = CS.Sxx + (CS.Zxx - CS.Sxx) * webFactor / webRange

            ' The flange limits reuse the DPL coefficient pair of the I-section routines,
            ' GetDouble(135) and GetDouble(359).
            Dim flangeClass2Limit As Double = BinaryResources.GetDouble(135) * epsilon
            Dim flangeClass3Limit As Double = BinaryResources.GetDouble(359) * epsilon

            st.Add_TwoParameterMultiply(TextDecoder.Decode("", 58050) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 60033), TextDecoder.Decode("", 61639), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(flangeClass2Limit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63241))
            st.Add_TwoParameterMultiply(TextDecoder.Decode("", 57488) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 61954), TextDecoder.Decode("", 59208), "", GeometryHelpers.ConfigTextTwelve, "", Math.Round(flangeClass3Limit, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63241))

            ' This is the plain bf/tf ratio, unlike the scaled ratio in the I-section routines.
            Dim flangeRatio As Double = CS.bf / CS.tf
            st.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 63524), "", TextDecoder.Decode("", 58332), TextDecoder.Decode("", 61605), "", TextDecoder.Decode("", 58659), TextDecoder.Decode("", 62000), "", Math.Round(flangeRatio, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59014), Math.Round(CS.T, RNd.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(CS.tw, RNd.Alignment))

            Dim flangeFactor As Double = flangeClass3Limit / flangeRatio - BinaryResources.GetDouble(9)
            Dim flangeRange As Double = flangeClass3Limit / flangeClass2Limit - BinaryResources.GetDouble(9)
            Dim zxFlange As Double = CS.Sxx + (CS.Zxx - CS.Sxx) * flangeFactor / flangeRange

            ' The more slender element governs, because the smaller of the web and flange
            ' candidates is returned.
            Return Math.Min(zxWeb, zxFlange)

        End Function


#End Region


    End Class

End Module
