Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Returns a web class for combined axial force and biaxial bending. It reports λ = T/tw
        ''' and ε, derives a ratio r from the axial force, clamps r, and computes four corner
        ''' stresses from P/A ± Mx/Sxx ± My/Syy. The plastic and compact limits come from r, the
        ''' semi-compact limit comes from the ratio of the smallest corner stress to designStress,
        ''' and λ is then placed against all three. Every parameter is ByRef, but none is assigned
        ''' here, so the caller's values come back unchanged.
        ''' </summary>
        Private Function IS800_Classify_WebClass_CompressionAndBending(ByRef section As SteelBeamXml.SteelBeamSection,
                                                                       ByRef yieldStress As Double,
                                                                       ByRef unitIndex As Integer,
                                                                       ByRef axialForce As Double,
                                                                       ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                                                       ByRef load As BeamLoadFunctions.BeamLoad,
                                                                       ByRef builder As FormulaFormatting.FractionBuilder) As Integer
            Dim stressMinusMinus As Double
            Dim stressMinusPlus As Double
            Dim stressPlusMinus As Double
            Dim stressPlusPlus As Double
            ' stressRef takes the place that E has in the other classifiers: ε is the square root
            ' of stressRef over yieldStress.
            Dim stressRef As Double = BinaryResources.GetDouble(1017)
            Dim epsilon As Double
            Dim webClass As Integer = BinaryResources.GetInt(0)
            Dim momentScale As Double = BinaryResources.GetDouble(9)
            ' designStress equals yieldStress unless the unit block below multiplies it by
            ' projectInfo.Ratio.
            Dim designStress As Double = yieldStress
            Dim slenderness As Double
            Dim ratioR As Double
            Dim limitPlastic As Double
            Dim limitCompact As Double
            Dim limitSemiCompact As Double
            Dim minStress As Double
            Dim stressRatio As Double

            builder.Add_SimpleText(TextDecoder.Decode("", 62183))
            ' λ is a pure ratio of T and tw and is computed before any unit scaling, so unitIndex
            ' has no effect on it.
            slenderness = section.T / section.tw
            builder.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57659), "", TextDecoder.Decode("", 59476), "", "",
                                       TextDecoder.Decode("", 58853), TextDecoder.Decode("", 60903), "", Math.Round(slenderness, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58429),
                                       Math.Round(section.T, projectInfo.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9),
                                       Math.Round(section.tw, projectInfo.Alignment))
            If unitIndex <> BinaryResources.GetInt(3) Then
                ' For other unit systems, stressRef is rescaled by a ratio of MaterialTable
                ' SectionModulus values and designStress picks up projectInfo.Ratio. For example,
                ' a yieldStress of 250 with Ratio 1.1 gives a designStress of 275. unitIndex minus
                ' BinaryResources.GetInt(0) must be a valid table index.
                stressRef *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(unitIndex - BinaryResources.GetInt(0)).SectionModulus
                momentScale = projectInfo.Scale
                designStress = yieldStress * projectInfo.Ratio
            End If
            ' This is assigned on every path, so the moment terms are always multiplied by
            ' projectInfo.Scale whatever the unit system.
            momentScale = projectInfo.Scale
            ' ε uses yieldStress rather than designStress, so projectInfo.Ratio changes r and
            ' stressRatio but not ε.
            epsilon = Math.Sqrt(stressRef / yieldStress)
            builder.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 63218), "", "",
                                       TextDecoder.Decode("", 58037), TextDecoder.Decode("", 57562), "", Math.Round(epsilon, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58429),
                                       Math.Round(stressRef, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8),
                                       Math.Round(yieldStress, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))
            ' r takes D plus an axial term, both scaled by BinaryResources.GetDouble(17),
            ' subtracts k, and multiplies the result by BinaryResources.GetDouble(9)/T. The axial
            ' term divides by tw·yieldStress·Ratio on every path, even where designStress was left
            ' equal to yieldStress. A zero tw, yieldStress or Ratio makes r infinite or NaN.
            ratioR = BinaryResources.GetDouble(9) / section.T * (section.D * BinaryResources.GetDouble(17) + BinaryResources.GetDouble(17) * axialForce / (section.tw * yieldStress * projectInfo.Ratio) - section.k)
            builder.Add_TwoParametersFractionTimesParameterMinusFractionMinusParameter(GeometryHelpers.ConfigTextSeven, "", BinaryResources.GetInt(1), TextDecoder.Decode("", 60106), "",
                                       "", TextDecoder.Decode("", 59476), "", "", BinaryResources.GetInt(1), TextDecoder.Decode("", 57711),
                                       "", "", TextDecoder.Decode("", 59219),
                                       TextDecoder.Decode("", 60174), "", TextDecoder.Decode("", 58853),
                                       TextDecoder.Decode("", 60903), "", TextDecoder.Decode("", 60025),
                                       TextDecoder.Decode("", 57562), "", TextDecoder.Decode("", 58076), "", Math.Round(ratioR, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58429))
            ' The report line above shows r before clamping. Math.Min caps r at
            ' BinaryResources.GetDouble(9), then Math.Max raises it to at least
            ' BinaryResources.GetDouble(8), and both the branch and the limits below use this
            ' clamped value. A NaN r passes through both calls unchanged.
            ratioR = Math.Max(Math.Min(ratioR, BinaryResources.GetDouble(9)), BinaryResources.GetDouble(8))
            builder.Add_SimpleText(GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59270) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 62978) & Math.Round(ratioR, BinaryResources.GetInt(2)))
            builder.Add_SimpleText(TextDecoder.Decode("", 63502))
            ' The four corner stresses differ only in the signs of the two moment terms: ++, +−,
            ' −+ and −−. The axial part P/A is the same in each, and a zero A, Sxx or Syy makes a
            ' stress infinite or NaN.
            stressPlusPlus = axialForce / section.A + load.MomentX * momentScale / section.Sxx + load.MomentY * momentScale / section.Syy
            builder.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57976), TextDecoder.Decode("", 61633), BinaryResources.GetInt(1), TextDecoder.Decode("", 63503), TextDecoder.Decode("", 60174), "", TextDecoder.Decode("", 59504), TextDecoder.Decode("", 59960), "",
                                       TextDecoder.Decode("", 61633), TextDecoder.Decode("", 58658), TextDecoder.Decode("", 60589), TextDecoder.Decode("", 57562), "", TextDecoder.Decode("", 63501), TextDecoder.Decode("", 60090), "", TextDecoder.Decode("", 61633), TextDecoder.Decode("", 58658),
                                       TextDecoder.Decode("", 60589), TextDecoder.Decode("", 62206), "", TextDecoder.Decode("", 63501), TextDecoder.Decode("", 62390), "",
                                       Math.Round(stressPlusPlus, BinaryResources.GetInt(2)), projectInfo.Material & TextDecoder.Decode("", 57751) & projectInfo.Finish & TextDecoder.Decode("", 59708))
            stressPlusMinus = axialForce / section.A + load.MomentX * momentScale / section.Sxx - load.MomentY * momentScale / section.Syy
            builder.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62506), TextDecoder.Decode("", 61633), BinaryResources.GetInt(1), TextDecoder.Decode("", 63503), TextDecoder.Decode("", 60174), "", TextDecoder.Decode("", 59504), TextDecoder.Decode("", 59960), "",
                                       TextDecoder.Decode("", 61633), TextDecoder.Decode("", 58658), TextDecoder.Decode("", 60589), TextDecoder.Decode("", 57562), "", TextDecoder.Decode("", 63501), TextDecoder.Decode("", 60090), "", TextDecoder.Decode("", 60489), TextDecoder.Decode("", 58658),
                                       TextDecoder.Decode("", 60589), TextDecoder.Decode("", 62206), "", TextDecoder.Decode("", 63501), TextDecoder.Decode("", 62390), "",
                                       Math.Round(stressPlusMinus, BinaryResources.GetInt(2)), projectInfo.Material & TextDecoder.Decode("", 57751) & projectInfo.Finish & TextDecoder.Decode("", 59708))
            stressMinusPlus = axialForce / section.A - load.MomentX * momentScale / section.Sxx + load.MomentY * momentScale / section.Syy
            builder.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60068), TextDecoder.Decode("", 61633), BinaryResources.GetInt(1), TextDecoder.Decode("", 63503), TextDecoder.Decode("", 60174), "", TextDecoder.Decode("", 59504), TextDecoder.Decode("", 59960), "",
                                       TextDecoder.Decode("", 60489), TextDecoder.Decode("", 58658), TextDecoder.Decode("", 60589), TextDecoder.Decode("", 57562), "", TextDecoder.Decode("", 63501), TextDecoder.Decode("", 60090), "", TextDecoder.Decode("", 61633), TextDecoder.Decode("", 58658),
                                       TextDecoder.Decode("", 60589), TextDecoder.Decode("", 62206), "", TextDecoder.Decode("", 63501), TextDecoder.Decode("", 62390), "",
                                       Math.Round(stressMinusPlus, BinaryResources.GetInt(2)), projectInfo.Material & TextDecoder.Decode("", 57751) & projectInfo.Finish & TextDecoder.Decode("", 59708))
            stressMinusMinus = axialForce / section.A - load.MomentX * momentScale / section.Sxx - load.MomentY * momentScale / section.Syy
            builder.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61074), TextDecoder.Decode("", 61633), BinaryResources.GetInt(1), TextDecoder.Decode("", 63503), TextDecoder.Decode("", 60174), "", TextDecoder.Decode("", 59504), TextDecoder.Decode("", 59960), "",
                                       TextDecoder.Decode("", 60489), TextDecoder.Decode("", 58658), TextDecoder.Decode("", 60589), TextDecoder.Decode("", 57562), "", TextDecoder.Decode("", 63501), TextDecoder.Decode("", 60090), "", TextDecoder.Decode("", 60489), TextDecoder.Decode("", 58658),
                                       TextDecoder.Decode("", 60589), TextDecoder.Decode("", 62206), "", TextDecoder.Decode("", 63501), TextDecoder.Decode("", 62390), "",
                                       Math.Round(stressMinusMinus, BinaryResources.GetInt(2)), projectInfo.Material & TextDecoder.Decode("", 57751) & projectInfo.Finish & TextDecoder.Decode("", 59708))
            ' Both extremes are also compared with BinaryResources.GetDouble(8), so maxStress is
            ' never below that value and minStress never above it. If all four corners exceed it,
            ' minStress is that value itself.
            Dim maxStress As Double = Math.Max(Math.Max(Math.Max(stressPlusMinus, stressPlusPlus), Math.Max(stressMinusMinus, stressMinusPlus)), BinaryResources.GetDouble(8))
            minStress = Math.Min(Math.Min(Math.Min(stressPlusMinus, stressPlusPlus), Math.Min(stressMinusMinus, stressMinusPlus)), BinaryResources.GetDouble(8))
            ' The clamped r chooses between two coefficient pairs for the plastic and compact
            ' limits. Both pairs share the denominator BinaryResources.GetDouble(1022)·r −
            ' BinaryResources.GetDouble(9), and if that denominator reaches zero the limits become
            ' infinite.
            If ratioR > BinaryResources.GetDouble(17) Then
                builder.Add_SimpleText(GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63096))
                limitPlastic = BinaryResources.GetDouble(1021) * epsilon / (BinaryResources.GetDouble(1022) * ratioR - BinaryResources.GetDouble(9))
                limitCompact = BinaryResources.GetDouble(1023) * epsilon / (BinaryResources.GetDouble(1022) * ratioR - BinaryResources.GetDouble(9))
                builder.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 63269), TextDecoder.Decode("", 60106), TextDecoder.Decode("", 63648) & GeometryHelpers.ConfigTextTwelve, "", "", TextDecoder.Decode("", 58523) & GeometryHelpers.ConfigTextSeven, "", "", TextDecoder.Decode("", 58543), "", "",
                                        Math.Round(limitPlastic, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62251), Math.Round(BinaryResources.GetDouble(1021) * epsilon, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(BinaryResources.GetDouble(1022) * ratioR, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(3))
                builder.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 62962), TextDecoder.Decode("", 59708), TextDecoder.Decode("", 62832) & GeometryHelpers.ConfigTextTwelve, "", "", TextDecoder.Decode("", 58523) & GeometryHelpers.ConfigTextSeven, "", "", TextDecoder.Decode("", 58543), "", "",
                                      Math.Round(limitCompact, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62175), Math.Round(BinaryResources.GetDouble(1023) * epsilon, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(BinaryResources.GetDouble(1022) * ratioR, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(3))
            Else
                builder.Add_SimpleText(GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59555))
                limitPlastic = BinaryResources.GetDouble(325) * epsilon / (BinaryResources.GetDouble(1022) * ratioR - BinaryResources.GetDouble(9))
                limitCompact = BinaryResources.GetDouble(1024) * epsilon / (BinaryResources.GetDouble(1022) * ratioR - BinaryResources.GetDouble(9))
                builder.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 63269), TextDecoder.Decode("", 60106), TextDecoder.Decode("", 57436) & GeometryHelpers.ConfigTextTwelve, "", "", TextDecoder.Decode("", 58523) & GeometryHelpers.ConfigTextSeven, "", "", TextDecoder.Decode("", 58543), "", "",
                                        Math.Round(limitPlastic, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62251), Math.Round(BinaryResources.GetDouble(325) * epsilon, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(BinaryResources.GetDouble(1022) * ratioR, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(3))
                builder.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 62962), TextDecoder.Decode("", 59708), TextDecoder.Decode("", 61996) & GeometryHelpers.ConfigTextTwelve, "", "", TextDecoder.Decode("", 58523) & GeometryHelpers.ConfigTextSeven, "", "", TextDecoder.Decode("", 58543), "", "",
                                      Math.Round(limitCompact, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62175), Math.Round(BinaryResources.GetDouble(1024) * epsilon, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(BinaryResources.GetDouble(1022) * ratioR, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(3))
            End If
            ' stressRatio divides the capped minimum by designStress. A zero designStress gives an
            ' infinite or NaN ratio, which the semi-compact formulas below use unchanged.
            stressRatio = minStress / designStress
            builder.Add_TwoParameterFractionExtended(GeometryHelpers.ConfigTextThree, "", GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61391), "",
                                       TextDecoder.Decode("", 60025), TextDecoder.Decode("", 57562), "", Math.Round(stressRatio, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58429),
                                       Math.Round(minStress, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8),
                                       Math.Round(designStress, BinaryResources.GetInt(2)))
            ' The first semi-compact formula runs when maxStress stays below designStress or
            ' minStress drops below −designStress. The second formula runs only when neither
            ' condition holds.
            If maxStress < designStress Or minStress < -designStress Then
                limitSemiCompact = BinaryResources.GetDouble(651) * epsilon / (BinaryResources.GetDouble(383) + BinaryResources.GetDouble(429) * stressRatio)
                builder.Add_TwoParameterFraction(TextDecoder.Decode("", 57947), TextDecoder.Decode("", 58845), TextDecoder.Decode("", 57595) & GeometryHelpers.ConfigTextTwelve, "",
                                       TextDecoder.Decode("", 60781) & GeometryHelpers.ConfigTextThree, "", Math.Round(limitSemiCompact, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61063))
            Else
                ' Math.Abs keeps the square root real when stressRatio is negative. Without it,
                ' Sqrt would return NaN and every comparison against limitSemiCompact below would
                ' be false.
                limitSemiCompact = BinaryResources.GetDouble(376) * epsilon * (BinaryResources.GetDouble(9) - stressRatio) * Math.Sqrt(Math.Abs(stressRatio))
                builder.Add_ParameterMultiplyParenthesesTwoParametersTimesLastParameterPower(TextDecoder.Decode("", 57947), TextDecoder.Decode("", 58845), TextDecoder.Decode("", 61321) & GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 60106), "",
                                       GeometryHelpers.ConfigTextThree, "", TextDecoder.Decode("", 61245) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 61245), "", TextDecoder.Decode("", 60528), Math.Round(limitSemiCompact, BinaryResources.GetInt(2)),
                                       TextDecoder.Decode("", 62768))
            End If
            ' λ in (limitPlastic, limitCompact] gets BinaryResources.GetInt(3), λ in
            ' (limitCompact, limitSemiCompact] gets BinaryResources.GetInt(2), and λ above
            ' limitSemiCompact gets BinaryResources.GetInt(15); anything else keeps the starting
            ' value. The trailing "= True" compares the Boolean with True and changes nothing. The
            ' limits are not required to increase, so if limitSemiCompact is at or below
            ' limitCompact, a λ above limitCompact goes straight to BinaryResources.GetInt(15).
            If slenderness > limitPlastic And slenderness <= limitCompact = True Then
                webClass = BinaryResources.GetInt(3)
                builder.Add_SimpleText(TextDecoder.Decode("", 63027))
            ElseIf slenderness > limitCompact And slenderness <= limitSemiCompact = True Then
                webClass = BinaryResources.GetInt(2)
                builder.Add_SimpleText(TextDecoder.Decode("", 58525))
            ElseIf slenderness > limitSemiCompact Then
                webClass = BinaryResources.GetInt(15)
                builder.Add_SimpleText(TextDecoder.Decode("", 59801))
            Else
                builder.Add_SimpleText(TextDecoder.Decode("", 60234))
            End If
            Return webClass
        End Function
    End Class

End Module
