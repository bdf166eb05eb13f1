Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Returns an effective major-axis modulus for an I-type section in the Class 3 range. It
        ''' derives epsilon from a reference strength, builds one blend between Sxx and Zxx governed
        ''' by the web and another governed by the flange, and writes each step to report. It then
        ''' returns the smallest of the two blends and Zxx. isRolledSection is tested before
        ''' isWeldedSection, so a section flagged as both takes the rolled limits. The ByRef
        ''' arguments are only read here.
        ''' </summary>
        Private Function BS5950_ZxEff_Isection_Class3(ByRef section As SteelBeamSection, ByRef yieldStrength As Double, ByRef unitSystem As Integer, ByRef report As FormulaFormatting.FractionBuilder, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef isRolledSection As Boolean, ByRef isWeldedSection As Boolean) As Double

            Dim webLimit1 As Double
            Dim webLimit2 As Double
            ' refStrength starts as a fixed resource value and becomes the numerator of epsilon.
            ' It is rescaled only when unitSystem differs from the code tested just below.
            Dim refStrength As Double = BinaryResources.GetDouble(1045)

            If unitSystem <> BinaryResources.GetInt(3) Then
                ' The scale factor is a ratio of two MaterialTable d entries: the fixed entry at
                ' GetInt(0) over the entry picked by unitSystem offset by GetInt(0). unitSystem
                ' must therefore map to a valid table index, or the lookup fails before any report
                ' line is written.
                refStrength *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)).d
            End If

            ' epsilon scales every slenderness limit below, so a higher yieldStrength gives
            ' tighter limits. Under Double arithmetic, a yieldStrength of zero makes epsilon
            ' infinite rather than raising an exception.
            Dim epsilon As Double = Math.Sqrt(refStrength / yieldStrength)
            report.Add_SimpleText(TextDecoder.Decode("", 58935))

            ' Writes the epsilon derivation as a square root of refStrength over yieldStrength,
            ' with the result and both inputs rounded to GetInt(2) places.
            report.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 61098), "", "", TextDecoder.Decode("", 57549), TextDecoder.Decode("", 58425), "", CStr(Math.Round(epsilon, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60899), Math.Round(refStrength, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(yieldStrength, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            ' Web slenderness is overall depth T over web thickness tw. A zero tw gives an
            ' infinite ratio instead of an error.
            Dim webRatio As Double = section.T / section.tw
            report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57483), "", TextDecoder.Decode("", 58832), "", "", TextDecoder.Decode("", 62658), TextDecoder.Decode("", 63206), "", CStr(Math.Round(webRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60899), Math.Round(section.T, project.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(section.tw, project.Alignment))

            ' webLimit1 is the ratio at which the blend below returns exactly Zxx: with webRatio
            ' equal to webLimit1, webFactor1 and webFactor2 come out identical and their quotient
            ' is one.
            webLimit1 = BinaryResources.GetDouble(88) * epsilon
            webLimit2 = BinaryResources.GetDouble(99) * epsilon

            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62907) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 61692), TextDecoder.Decode("", 60171), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(webLimit1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59380))
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58490) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 60463), TextDecoder.Decode("", 57588), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(webLimit2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59380))
            report.Add_SimpleText(TextDecoder.Decode("", 59834))
            ' Both factors raise a limit-to-ratio quotient to the same power GetDouble(11) and
            ' subtract the same offset. Their quotient is the weight that places webRatio between
            ' the two limits.
            Dim webFactor1 As Double = (webLimit2 / webRatio) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(9)
            Dim webFactor2 As Double = (webLimit2 / webLimit1) ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(9)
            ' A linear blend from Sxx toward Zxx. For example, Sxx = 400, Zxx = 500 and a factor
            ' quotient of 0.5 give 400 + 100 × 0.5 = 450. The quotient is not clamped here; only
            ' the Math.Min on return bounds the result from above.
            Dim Zx As Double = section.Sxx + (section.Zxx - section.Sxx) * webFactor1 / webFactor2

            Dim bf1 As Double, bf2 As Double
            ' The three fabrication branches differ only in which pair of resource constants
            ' multiplies epsilon. The same three pairs appear in the minor-axis I-section method,
            ' so they must be changed together to stay consistent.
            If isRolledSection Then 'IPE,HE
                bf1 = BinaryResources.GetDouble(135) * epsilon
                bf2 = BinaryResources.GetDouble(359) * epsilon

            ElseIf isWeldedSection Then 'Haunched I, welded I
                bf1 = BinaryResources.GetDouble(690) * epsilon
                bf2 = BinaryResources.GetDouble(1022) * epsilon
            Else ' welded box R=1 , or I, RHS, CHS, angle etc
                bf1 = BinaryResources.GetDouble(85) * epsilon
                bf2 = BinaryResources.GetDouble(96) * epsilon

            End If

            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59154) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 58275), TextDecoder.Decode("", 60565), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(bf1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59380))
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 63540) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 62672), TextDecoder.Decode("", 61589), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(bf2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59380))
            ' The flange ratio is bf/tf scaled by the resource factor GetDouble(17). A zero tf
            ' makes the ratio infinite.
            Dim flangeRatio As Double = BinaryResources.GetDouble(17) * section.bf / section.tf
            report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61083), "", TextDecoder.Decode("", 59916), TextDecoder.Decode("", 63365), "", TextDecoder.Decode("", 62658), TextDecoder.Decode("", 63206), "", CStr(Math.Round(flangeRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60899), Math.Round(section.T, project.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(section.tw, project.Alignment))

            ' This blend has the same shape as the web blend but is linear, with no power. A
            ' flangeRatio equal to bf1 makes flangeFactor1 equal flangeFactor2, which gives
            ' exactly Zxx.
            Dim flangeFactor1 As Double = bf2 / flangeRatio - BinaryResources.GetDouble(9)
            Dim flangeFactor2 As Double = bf2 / bf1 - BinaryResources.GetDouble(9)
            ' Despite its name, Zy is a major-axis value governed by the flange, still blended
            ' between Sxx and Zxx. It is not a minor-axis modulus.
            Dim Zy As Double = section.Sxx + (section.Zxx - section.Sxx) * flangeFactor1 / flangeFactor2


            ' The governing value is the lower of the web and flange estimates, capped at Zxx. For
            ' example, Zx = 470, Zy = 455 and Zxx = 480 return 455.
            Return Math.Min(Math.Min(Zx, Zy), section.Zxx)

        End Function

        ''' <summary>
        ''' This is the minor-axis counterpart. Only the flange ratio governs, so no web limits are
        ''' computed or reported, and the blend runs between Syy and Zyy. The epsilon steps and the
        ''' rolled, welded and other limit pairs are the same as in the major-axis I-section method.
        ''' </summary>
        Private Function BS5950_ZyEff_Isection_Class3(ByRef section As SteelBeamSection, ByRef yieldStrength As Double, ByRef unitSystem As Integer, ByRef report As FormulaFormatting.FractionBuilder, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef isRolledSection As Boolean, ByRef isWeldedSection As Boolean) As Double
            Dim bfEff As Double
            Dim refStrength As Double = BinaryResources.GetDouble(1045)

            If unitSystem <> BinaryResources.GetInt(3) Then
                refStrength *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)).d
            End If

            ' epsilon is built exactly as in the major-axis method. The rescaling above must run
            ' before this line, since epsilon reads the final refStrength.
            Dim epsilon As Double = Math.Sqrt(refStrength / yieldStrength)
            report.Add_SimpleText(TextDecoder.Decode("", 63523))
            report.Add_SimpleText(TextDecoder.Decode("", 60525))

            Dim bf1 As Double, bf2 As Double
            If isRolledSection Then 'HE, IPE
                bf1 = BinaryResources.GetDouble(135) * epsilon
                bf2 = BinaryResources.GetDouble(359) * epsilon

            ElseIf isWeldedSection Then 'haunched section, welded I
                bf1 = BinaryResources.GetDouble(690) * epsilon
                bf2 = BinaryResources.GetDouble(1022) * epsilon
            Else ' welded box R=1, or I, RHS, CHS, angle etc
                bf1 = BinaryResources.GetDouble(85) * epsilon
                bf2 = BinaryResources.GetDouble(96) * epsilon

            End If

            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 61844) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 61805), TextDecoder.Decode("", 60206), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(bf1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58012))
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 60303) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 61778), TextDecoder.Decode("", 60465), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(bf2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58012))
            ' bfEff is a slenderness ratio, not a width: it is the same GetDouble(17)-scaled bf/tf
            ' that the major-axis method calls flangeRatio.
            bfEff = BinaryResources.GetDouble(17) * section.bf / section.tf
            report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 62626), "", TextDecoder.Decode("", 57663), TextDecoder.Decode("", 59729), "", TextDecoder.Decode("", 57679), TextDecoder.Decode("", 61425), "", CStr(Math.Round(bfEff, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59235), Math.Round(section.T, project.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(section.tw, project.Alignment))


            ' The weight is linear in the flange ratio: bfEff equal to bf1 makes Zy1 equal Zy2 and
            ' returns exactly Zyy.
            Dim Zy1 As Double = bf2 / bfEff - BinaryResources.GetDouble(9)
            Dim Zy2 As Double = bf2 / bf1 - BinaryResources.GetDouble(9)
            Dim Zy As Double = section.Syy + (section.Zyy - section.Syy) * Zy1 / Zy2

            ' The result is capped at Zyy, so a flange stockier than bf1 still returns the plastic
            ' value. For example, Zy = 130 with Zyy = 120 returns 120.
            Return Math.Min(Zy, section.Zyy)
        End Function

        ''' <summary>
        ''' Major-axis variant for the section kind handled by the RSS methods. Unlike the I-section
        ''' method, the web blend is linear with no power, webLimit1 uses GetDouble(324), the flange
        ''' limits are fixed to a single pair, the flange ratio is plain bf/tf, and the return is
        ''' not capped at Zxx.
        ''' </summary>
        Private Function BS5950_ZxEff_RSSsection_Class3(ByRef section As SteelBeamSection, ByRef yieldStrength As Double, ByRef unitSystem As Integer, ByRef report As FormulaFormatting.FractionBuilder, ByRef project As ProjectInfoHelper.ProjectInfo2) As Double

            Dim webLimit1 As Double, webLimit2 As Double
            Dim refStrength As Double = BinaryResources.GetDouble(1045)

            If unitSystem <> BinaryResources.GetInt(3) Then
                refStrength *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)).d
            End If

            ' epsilon is computed the same way as in every Class 3 method in this class, from the
            ' possibly rescaled refStrength.
            Dim epsilon As Double = Math.Sqrt(refStrength / yieldStrength)
            report.Add_SimpleText(TextDecoder.Decode("", 60741))

            report.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 61173), "", "", TextDecoder.Decode("", 61191), TextDecoder.Decode("", 57573), "", CStr(Math.Round(epsilon, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62040), Math.Round(refStrength, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(yieldStrength, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))
            Dim webRatio As Double = section.T / section.tw
            report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57876), "", TextDecoder.Decode("", 59010), "", "", TextDecoder.Decode("", 61630), TextDecoder.Decode("", 59222), "", CStr(Math.Round(webRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62040), Math.Round(section.T, project.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(section.tw, project.Alignment))

            webLimit1 = BinaryResources.GetDouble(324) * epsilon
            webLimit2 = BinaryResources.GetDouble(99) * epsilon

            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 60059) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 62032), TextDecoder.Decode("", 62660), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(webLimit1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61972))
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58537) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 61204), TextDecoder.Decode("", 58038), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(webLimit2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61972))
            report.Add_SimpleText(TextDecoder.Decode("", 57420))

            ' With webRatio equal to webLimit1, both factors match and Zx equals Zxx. For example,
            ' Sxx 300, Zxx 360 and a quotient of 0.25 give 315.
            Dim webFactor1 As Double = webLimit2 / webRatio - BinaryResources.GetDouble(9)
            Dim webFactor2 As Double = webLimit2 / webLimit1 - BinaryResources.GetDouble(9)
            Dim Zx As Double = section.Sxx + (section.Zxx - section.Sxx) * webFactor1 / webFactor2


            ' There is no rolled or welded switch here. The pair used matches the constants that
            ' the I-section methods apply when isRolledSection is true.
            Dim bf1 As Double = BinaryResources.GetDouble(135) * epsilon 'welded Box section
            Dim bf2 As Double = BinaryResources.GetDouble(359) * epsilon

            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59496) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 61565), TextDecoder.Decode("", 62400), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(bf1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61972))
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 60604) & GeometryHelpers.CaptionText, TextDecoder.Decode("", 61196), TextDecoder.Decode("", 60439), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(bf2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61972))

            ' This is plain bf/tf, without the GetDouble(17) scaling used in the I-section
            ' methods, so the same bf1 and bf2 limits are compared against a different ratio.
            Dim flangeRatio As Double = section.bf / section.tf
            report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61425), "", TextDecoder.Decode("", 63549), TextDecoder.Decode("", 62872), "", TextDecoder.Decode("", 61630), TextDecoder.Decode("", 59222), "", CStr(Math.Round(flangeRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62040), Math.Round(section.T, project.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(section.tw, project.Alignment))

            Dim flangeFactor1 As Double = bf2 / flangeRatio - BinaryResources.GetDouble(9)
            Dim flangeFactor2 As Double = bf2 / bf1 - BinaryResources.GetDouble(9)
            Dim Zy As Double = section.Sxx + (section.Zxx - section.Sxx) * flangeFactor1 / flangeFactor2


            ' Only the smaller of the two blends is returned. Neither blend is capped, so a value
            ' above Zxx comes back when both factor quotients exceed one.
            Return Math.Min(Zx, Zy)
        End Function

    End Class
End Module
