Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Derives an effective section modulus by interpolating between the elastic modulus Sxx
        ''' and the plastic modulus Zxx. It first computes a slenderness-like factor from a design
        ''' strength and the supplied stress. Each intermediate value is also appended to the
        ''' formula builder, so the report shows the working.
        ''' </summary>
        Private Function HK2021_ZyEff_RSSsection_Class3(ByRef section As SteelBeamXml.SteelBeamSection, ByRef stress As Double, ByRef materialIndex As Integer, ByRef formula As FormulaFormatting.FractionBuilder, ByRef settings As ProjectInfoHelper.ProjectInfo2) As Double
            Dim xLimit1 As Double
            Dim xLimit2 As Double
            Dim flangeRatio As Double
            ' The design strength starts from a stored resource value. For any material other than
            ' the reference index, it is rescaled by the ratio of two MaterialTable d entries, the
            ' second looked up at materialIndex less a stored offset, so materialIndex must stay
            ' within the table after that offset.
            Dim designStrength As Double = BinaryResources.GetDouble(1045)
            If materialIndex <> BinaryResources.GetInt(3) Then designStrength *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(materialIndex - BinaryResources.GetInt(0)).d
            ' lambda = sqrt(designStrength / stress); for example 400 over 100 gives 2. A zero
            ' stress makes it infinite and a negative stress gives NaN, and either then flows into
            ' every limit derived from lambda.
            Dim lambda As Double = Math.Sqrt(designStrength / stress)
            formula.Add_SimpleText("Calcolo fattori riduzione di area efficace: ")
            ' The report line shows lambda, the design strength and the stress, each rounded to a
            ' digit count held in the resource table rather than the project settings used for
            ' section values.
            formula.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", "λ", "", "", "ψ", "σe,y = σe,com,y", "", CStr(Math.Round(lambda, BinaryResources.GetInt(2))), "≤", Math.Round(designStrength, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(stress, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))
            formula.Add_SimpleText("Calcolo area efficace: ")
            Dim xRatioTop As Double = xLimit2 / flangeRatio - BinaryResources.GetDouble(9)
            Dim xRatioBottom As Double = xLimit2 / xLimit1 - BinaryResources.GetDouble(9)
            ' Linear interpolation from Sxx toward Zxx: when xRatioTop equals xRatioBottom the
            ' result is Zxx, and when it is zero the result is Sxx. For Sxx 100, Zxx 120 and a
            ' ratio of 0.5 it gives 110. Nothing here caps the result at Zxx, unlike the
            ' circular-section methods below.
            Dim zxxEff As Double = section.Sxx + (section.Zxx - section.Sxx) * xRatioTop / xRatioBottom
            ' Both y limits scale linearly with lambda through stored factors, so doubling lambda
            ' doubles each limit. They are printed next, rounded, as beff,z1 and beff,z2.
            Dim yLimit1 As Double = BinaryResources.GetDouble(135) * lambda
            Dim yLimit2 As Double = BinaryResources.GetDouble(359) * lambda
            formula.Add_TwoParameterMultiply("beff,z1" & GeometryHelpers.CaptionText, "=", TextDecoder.Decode("", 58745), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(yLimit1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58475))
            formula.Add_TwoParameterMultiply("beff,z2" & GeometryHelpers.CaptionText, "=", TextDecoder.Decode("", 62018), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(yLimit2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58475))
            ' Flange width-to-thickness ratio; a zero tf makes it infinite, which drives yRatioTop
            ' toward the negative of the stored offset.
            flangeRatio = section.bf / section.tf
            formula.Add_TwoParameterFractionExtended("Ap,y = A = ", "", "beff,z1", TextDecoder.Decode("", 59907), "", "beff,z2", TextDecoder.Decode("", 62298), "", CStr(Math.Round(flangeRatio, BinaryResources.GetInt(2))), "≤", Math.Round(section.T, settings.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(section.tw, settings.Alignment))
            ' Same interpolation shape as the major axis, with the flange ratio and the two y
            ' limits setting the fraction between Syy and Zyy.
            Dim yRatioTop As Double = yLimit2 / flangeRatio - BinaryResources.GetDouble(9)
            Dim yRatioBottom As Double = yLimit2 / yLimit1 - BinaryResources.GetDouble(9)
            Math.Min(section.Syy + (section.Zyy - section.Syy) * yRatioTop / yRatioBottom, section.Zyy)
            Return zxxEff
        End Function

        ''' <summary>
        ''' Computes the effective major-axis modulus of a circular hollow section from its
        ''' diameter-to-thickness ratio and the same lambda as the rectangular method. It writes the
        ''' uncapped and the capped values to the report and returns the capped one.
        ''' </summary>
        Private Function HK2021_ZxEff_CHSsection_Class3(ByRef section As SteelBeamXml.SteelBeamSection, ByRef stress As Double, ByRef materialIndex As Integer, ByRef formula As FormulaFormatting.FractionBuilder, ByRef settings As ProjectInfoHelper.ProjectInfo2) As Double
            Dim zxxEff As Double
            Dim slenderness As Double
            Dim designStrength As Double = BinaryResources.GetDouble(1045)
            If materialIndex <> BinaryResources.GetInt(3) Then designStrength *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(materialIndex - BinaryResources.GetInt(0)).d
            Dim lambda As Double = Math.Sqrt(designStrength / stress)
            formula.Add_SimpleText("Calcolo fattori riduzione di area efficace: ")
            formula.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", "λ", "", "", "ψ", "σe,y = σe,com,y", "", CStr(Math.Round(lambda, BinaryResources.GetInt(2))), "≤", Math.Round(designStrength, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(stress, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))
            ' Diameter over wall thickness; tP must be non-zero or slenderness becomes infinite.
            slenderness = section.D / section.tP
            formula.Add_TwoParameterFraction(TextDecoder.Decode("", 60785), "ϵ²", "D", "", TextDecoder.Decode("", 58279), "t", CStr(Math.Round(slenderness, BinaryResources.GetInt(2))), "")
            formula.Add_SimpleText("Calcolo area efficace: ")
            ' Starts at Sxx and adds a stored fraction of the plastic reserve (Zxx − Sxx), scaled
            ' by (constant / slenderness)^exponent · lambda − 1. With a positive stored
            ' coefficient and Zxx above Sxx: when that power term times lambda equals 1 the result
            ' is exactly Sxx, above 1 it rises toward Zxx, and below 1 it falls below Sxx.
            zxxEff = section.Sxx + BinaryResources.GetDouble(1596) * ((BinaryResources.GetDouble(109) / slenderness) ^ BinaryResources.GetDouble(17) * lambda - BinaryResources.GetDouble(9)) * (section.Zxx - section.Sxx)
            formula.Add_SimpleEqual("Zxx,eff", "=", TextDecoder.Decode("", 60379) & GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 57678) & CStr(Math.Round(zxxEff, settings.Alignment)), settings.Pattern)
            ' Only an upper cap is applied, so the modulus can never exceed Zxx. There is no floor
            ' at Sxx or at zero, so a small bracket term can leave it below the elastic value.
            zxxEff = Math.Min(zxxEff, section.Zxx)
            ' The report prints the uncapped value first and this min(...) result second, so both
            ' appear in the working.
            formula.Add_TwoParameterMinComma("Zxx,eff", "=", "Zxx", "min", TextDecoder.Decode("", 61389), TextDecoder.Decode("", 59647), CStr(Math.Round(zxxEff, settings.Alignment)), settings.Pattern)
            Return zxxEff
        End Function

        ''' <summary>
        ''' Minor-axis twin of the method above: identical lambda and slenderness steps, with Syy
        ''' and Zyy in place of Sxx and Zxx.
        ''' </summary>
        Private Function HK2021_ZyEff_CHSsection_Class3(ByRef section As SteelBeamXml.SteelBeamSection, ByRef stress As Double, ByRef materialIndex As Integer, ByRef formula As FormulaFormatting.FractionBuilder, ByRef settings As ProjectInfoHelper.ProjectInfo2) As Double
            Dim zyyEff As Double
            Dim slenderness As Double
            Dim designStrength As Double = BinaryResources.GetDouble(1045)
            If materialIndex <> BinaryResources.GetInt(3) Then designStrength *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(materialIndex - BinaryResources.GetInt(0)).d
            Dim lambda As Double = Math.Sqrt(designStrength / stress)
            formula.Add_SimpleText("Calcolo fattori riduzione di area efficace: ")
            formula.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", "λ", "", "", "ψ", "σe,y = σe,com,y", "", CStr(Math.Round(lambda, BinaryResources.GetInt(2))), "≤", Math.Round(designStrength, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(stress, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))
            slenderness = section.D / section.tP
            formula.Add_TwoParameterFraction(TextDecoder.Decode("", 59720), "ϵ²", "D", "", TextDecoder.Decode("", 61949), "t", CStr(Math.Round(slenderness, BinaryResources.GetInt(2))), "")
            formula.Add_SimpleText("Calcolo area efficace: ")
            zyyEff = section.Syy + BinaryResources.GetDouble(1596) * ((BinaryResources.GetDouble(109) / slenderness) ^ BinaryResources.GetDouble(17) * lambda - BinaryResources.GetDouble(9)) * (section.Zyy - section.Syy)
            formula.Add_SimpleEqual("Zyy,eff", "=", TextDecoder.Decode("", 62103) & GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 60845) & CStr(Math.Round(zyyEff, settings.Alignment)), settings.Pattern)
            ' Capped at Zyy only, as for the major axis; the lower side stays unbounded.
            zyyEff = Math.Min(zyyEff, section.Zyy)
            formula.Add_TwoParameterMinComma("Zyy,eff", "=", "Zyy", "min", TextDecoder.Decode("", 62265), TextDecoder.Decode("", 61114), CStr(Math.Round(zyyEff, settings.Alignment)), settings.Pattern)
            Return zyyEff
        End Function
    End Class
End Module
