Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        '-----------------------------------------------------------------------------------------
        'EC7-2003
        '-----------------------------------------------------------------------------------------
        Private Function EC7_Classify_FlangeHSClass_CompressionAndBending(ByRef HSClass As SteelBeamXml.SteelBeamSection, ByRef Fy As Double, ByRef LoadCase As Integer, ByRef Nsd As Double, ByRef DCRIn As ProjectInfoHelper.ProjectInfo2, ByRef LoadComboName As BeamLoadFunctions.BeamLoad, ByRef RTBox As FormulaFormatting.FractionBuilder) As Integer
            ' Ranks a flange by comparing its width-to-thickness ratio CoverT with three limits:
            ' lamda1, lamda2 and PhiS. The limits come from the material factor e, the clamped
            ' factor Fcr and the stress ratio EtaX. Each intermediate value is also appended to
            ' RTBox as a formatted equation, in the same order it is computed. S04 to S07 are the
            ' combined axial-plus-biaxial-bending stresses for the four sign combinations of the
            ' two moment terms.
            Dim S07, S05, S04, S06 As Double
            ' Es starts as a stored reference constant and is rescaled only when LoadCase selects
            ' another unit index. It is the numerator inside e, so every limit below depends on
            ' it.
            Dim Es As Double = BinaryResources.GetDouble(1017)
            Dim e As Double
            ' [Class] keeps this initial value when CoverT exceeds none of the limits. Only the
            ' ranking branches at the end overwrite it.
            Dim [Class] As Integer = BinaryResources.GetInt(0)
            Dim FyLimit As Double = BinaryResources.GetDouble(9)
            ' FExtended is the divisor for EtaX and the bound in the PhiS formula test. It equals
            ' Fy unless the unit-conversion branch scales it by DCRIn.Ratio.
            Dim FExtended As Double = Fy
            ' The same stored multiplier is applied to tw and to k, and the larger product is
            ' deducted from bf. For example, with tw = 10 and k = 20, the k term is the one
            ' subtracted.
            Dim c As Double = HSClass.bf - Math.Max(BinaryResources.GetDouble(11) * HSClass.tw, BinaryResources.GetDouble(11) * HSClass.k)
            Dim b As Double = HSClass.bf
            ' CoverT is the only quantity tested by the final ranking, so changing how c or tf is
            ' taken changes the class directly.
            Dim CoverT As Double = c / HSClass.tf
            Dim Fcr, lamda1, lamda2, PhiS, mmin, EtaX As Double
            ' Writes the CoverT equation to the report, rounding the displayed section dimensions
            ' to DCRIn.Alignment decimal places.
            RTBox.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 60824), "", TextDecoder.Decode("", 59878), "", "", TextDecoder.Decode("", 62026), TextDecoder.Decode("", 57639), "", CStr(Math.Round(CoverT, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61200), Math.Round(HSClass.T, DCRIn.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(HSClass.tw, DCRIn.Alignment))
            ' When LoadCase differs from the reference index, Es is multiplied by the ratio of two
            ' MaterialTable factors. The second factor is taken from the entry offset from
            ' LoadCase by a stored integer, so LoadCase must map to a valid table index. FExtended
            ' is scaled by DCRIn.Ratio in the same branch.
            If LoadCase <> BinaryResources.GetInt(3) Then
                Es *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(LoadCase - BinaryResources.GetInt(0)).d
                FyLimit = DCRIn.Scale
                FExtended = Fy * DCRIn.Ratio
            End If
            ' FyLimit ends as DCRIn.Scale in both unit cases. It multiplies each moment before
            ' division by Sxx or Syy, so the moment terms are scaled to combine with Nsd / A.
            FyLimit = DCRIn.Scale
            ' e is the square root of the possibly converted Es over Fy, so it falls as Fy rises.
            ' lamda1, lamda2 and PhiS are all proportional to it.
            e = Math.Sqrt(Es / Fy)
            RTBox.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 62972), "", "", TextDecoder.Decode("", 61000), TextDecoder.Decode("", 59231), "", CStr(Math.Round(e, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61200), Math.Round(Es, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(Fy, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))
            ' Fcr combines the flange width, an axial term Nsd / (tf·Fy·Ratio) and k, all over c.
            ' Its raw value is reported first and clamped on the next step before it selects the
            ' limit formulas.
            Fcr = BinaryResources.GetDouble(9) / c * (b * BinaryResources.GetDouble(17) + BinaryResources.GetDouble(17) * Nsd / (HSClass.tf * Fy * DCRIn.Ratio) - HSClass.k)
            RTBox.Add_TwoParametersFractionTimesParameterMinusFractionMinusParameter(GeometryHelpers.ConfigTextSeven, "", BinaryResources.GetInt(1), TextDecoder.Decode("", 62233), "", "", TextDecoder.Decode("", 59878), "", "", CStr(BinaryResources.GetInt(1)), TextDecoder.Decode("", 60906), "", "", TextDecoder.Decode("", 63682), TextDecoder.Decode("", 62139), "", TextDecoder.Decode("", 62026), TextDecoder.Decode("", 57639), "", TextDecoder.Decode("", 57639), TextDecoder.Decode("", 59231), "", TextDecoder.Decode("", 61877), "", CStr(Math.Round(Fcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61200))
            ' The inner Min caps Fcr at one stored bound and the outer Max floors it at another,
            ' so only a bounded Fcr reaches the threshold test and the lamda denominators.
            Fcr = Math.Max(Math.Min(Fcr, BinaryResources.GetDouble(9)), BinaryResources.GetDouble(8))
            RTBox.Add_SimpleText(TextDecoder.Decode("", 63719) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 62810) & GeometryHelpers.ConfigTextSeven & CStr(Math.Round(Fcr, BinaryResources.GetInt(2))))
            RTBox.Add_SimpleText(TextDecoder.Decode("", 63016))

            ' S06 adds both moment stresses to Nsd / A. The next three cases flip the sign of
            ' MomentY, MomentX, or both, so the four values cover every sign pair regardless of
            ' moment direction.
            S06 = Nsd / HSClass.A + LoadComboName.MomentX * FyLimit / HSClass.Sxx + LoadComboName.MomentY * FyLimit / HSClass.Syy
            RTBox.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62831), TextDecoder.Decode("", 60587), BinaryResources.GetInt(1), TextDecoder.Decode("", 61413), TextDecoder.Decode("", 62139), "", TextDecoder.Decode("", 62694), TextDecoder.Decode("", 62801), "", TextDecoder.Decode("", 60587), TextDecoder.Decode("", 58153), TextDecoder.Decode("", 59703), TextDecoder.Decode("", 59231), "", TextDecoder.Decode("", 58726), TextDecoder.Decode("", 58043), "", TextDecoder.Decode("", 60587), TextDecoder.Decode("", 58153), TextDecoder.Decode("", 59703), TextDecoder.Decode("", 60389), "", TextDecoder.Decode("", 58726), TextDecoder.Decode("", 58941), "", CStr(Math.Round(S06, BinaryResources.GetInt(2))), DCRIn.Material & TextDecoder.Decode("", 62128) & DCRIn.Finish & TextDecoder.Decode("", 57556))

            S04 = Nsd / HSClass.A + LoadComboName.MomentX * FyLimit / HSClass.Sxx - LoadComboName.MomentY * FyLimit / HSClass.Syy
            RTBox.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57577), TextDecoder.Decode("", 60587), BinaryResources.GetInt(1), TextDecoder.Decode("", 61413), TextDecoder.Decode("", 62139), "", TextDecoder.Decode("", 62694), TextDecoder.Decode("", 62801), "", TextDecoder.Decode("", 60587), TextDecoder.Decode("", 58153), TextDecoder.Decode("", 59703), TextDecoder.Decode("", 59231), "", TextDecoder.Decode("", 58726), TextDecoder.Decode("", 58043), "", TextDecoder.Decode("", 59013), TextDecoder.Decode("", 58153), TextDecoder.Decode("", 59703), TextDecoder.Decode("", 60389), "", TextDecoder.Decode("", 58726), TextDecoder.Decode("", 58941), "", CStr(Math.Round(S04, BinaryResources.GetInt(2))), DCRIn.Material & TextDecoder.Decode("", 62128) & DCRIn.Finish & TextDecoder.Decode("", 57556))

            S05 = Nsd / HSClass.A - LoadComboName.MomentX * FyLimit / HSClass.Sxx + LoadComboName.MomentY * FyLimit / HSClass.Syy
            RTBox.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58576), TextDecoder.Decode("", 60587), BinaryResources.GetInt(1), TextDecoder.Decode("", 61413), TextDecoder.Decode("", 62139), "", TextDecoder.Decode("", 62694), TextDecoder.Decode("", 62801), "", TextDecoder.Decode("", 59013), TextDecoder.Decode("", 58153), TextDecoder.Decode("", 59703), TextDecoder.Decode("", 59231), "", TextDecoder.Decode("", 58726), TextDecoder.Decode("", 58043), "", TextDecoder.Decode("", 60587), TextDecoder.Decode("", 58153), TextDecoder.Decode("", 59703), TextDecoder.Decode("", 60389), "", TextDecoder.Decode("", 58726), TextDecoder.Decode("", 58941), "", CStr(Math.Round(S05, BinaryResources.GetInt(2))), DCRIn.Material & TextDecoder.Decode("", 62128) & DCRIn.Finish & TextDecoder.Decode("", 57556))

            S07 = Nsd / HSClass.A - LoadComboName.MomentX * FyLimit / HSClass.Sxx - LoadComboName.MomentY * FyLimit / HSClass.Syy
            RTBox.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60679), TextDecoder.Decode("", 60587), BinaryResources.GetInt(1), TextDecoder.Decode("", 61413), TextDecoder.Decode("", 62139), "", TextDecoder.Decode("", 62694), TextDecoder.Decode("", 62801), "", TextDecoder.Decode("", 59013), TextDecoder.Decode("", 58153), TextDecoder.Decode("", 59703), TextDecoder.Decode("", 59231), "", TextDecoder.Decode("", 58726), TextDecoder.Decode("", 58043), "", TextDecoder.Decode("", 59013), TextDecoder.Decode("", 58153), TextDecoder.Decode("", 59703), TextDecoder.Decode("", 60389), "", TextDecoder.Decode("", 58726), TextDecoder.Decode("", 58941), "", CStr(Math.Round(S07, BinaryResources.GetInt(2))), DCRIn.Material & TextDecoder.Decode("", 62128) & DCRIn.Finish & TextDecoder.Decode("", 57556))

            ' jjMax is the largest of the four stresses but never below the stored comparison
            ' value. mmin is the smallest but never above that value. If all four stresses exceed
            ' it, mmin takes that value.
            Dim jjMax As Double = Math.Max(Math.Max(Math.Max(S04, S06), Math.Max(S07, S05)), BinaryResources.GetDouble(8))
            mmin = Math.Min(Math.Min(Math.Min(S04, S06), Math.Min(S07, S05)), BinaryResources.GetDouble(8))
            ' Fcr above a stored threshold selects one pair of numerator coefficients for lamda1
            ' and lamda2, otherwise another pair. Both branches share the same Fcr-based
            ' denominator.
            If Fcr > BinaryResources.GetDouble(17) Then
                RTBox.Add_SimpleText(GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 62339))
                lamda1 = BinaryResources.GetDouble(1021) * e / (BinaryResources.GetDouble(1022) * Fcr - BinaryResources.GetDouble(9))
                lamda2 = BinaryResources.GetDouble(1023) * e / (BinaryResources.GetDouble(1022) * Fcr - BinaryResources.GetDouble(9))
                ' The numerator and the Fcr term are displayed rounded with a separate precision
                ' index, while the result uses the two-place rounding.
                RTBox.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 62921), TextDecoder.Decode("", 62233), TextDecoder.Decode("", 61332) & GeometryHelpers.ConfigTextTwelve, "", "", TextDecoder.Decode("", 62137) & GeometryHelpers.ConfigTextSeven, "", "", TextDecoder.Decode("", 59984), "", "", CStr(Math.Round(lamda1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62483), Math.Round(BinaryResources.GetDouble(1021) * e, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(BinaryResources.GetDouble(1022) * Fcr, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(3))
                RTBox.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 59882), TextDecoder.Decode("", 57556), TextDecoder.Decode("", 63485) & GeometryHelpers.ConfigTextTwelve, "", "", TextDecoder.Decode("", 62137) & GeometryHelpers.ConfigTextSeven, "", "", TextDecoder.Decode("", 59984), "", "", CStr(Math.Round(lamda2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62942), Math.Round(BinaryResources.GetDouble(1023) * e, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(BinaryResources.GetDouble(1022) * Fcr, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(3))
            Else
                RTBox.Add_SimpleText(GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58308))
                lamda1 = BinaryResources.GetDouble(325) * e / (BinaryResources.GetDouble(1022) * Fcr - BinaryResources.GetDouble(9))
                lamda2 = BinaryResources.GetDouble(1024) * e / (BinaryResources.GetDouble(1022) * Fcr - BinaryResources.GetDouble(9))
                RTBox.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 62921), TextDecoder.Decode("", 62233), TextDecoder.Decode("", 62044) & GeometryHelpers.ConfigTextTwelve, "", "", TextDecoder.Decode("", 62137) & GeometryHelpers.ConfigTextSeven, "", "", TextDecoder.Decode("", 59984), "", "", CStr(Math.Round(lamda1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62483), Math.Round(BinaryResources.GetDouble(325) * e, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(BinaryResources.GetDouble(1022) * Fcr, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(3))
                RTBox.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 59882), TextDecoder.Decode("", 57556), TextDecoder.Decode("", 60412) & GeometryHelpers.ConfigTextTwelve, "", "", TextDecoder.Decode("", 62137) & GeometryHelpers.ConfigTextSeven, "", "", TextDecoder.Decode("", 59984), "", "", CStr(Math.Round(lamda2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62942), Math.Round(BinaryResources.GetDouble(1024) * e, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(BinaryResources.GetDouble(1022) * Fcr, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(3))
            End If

            ' EtaX is mmin relative to FExtended. It is the only stress input to PhiS in either
            ' branch.
            EtaX = mmin / FExtended
            RTBox.Add_TwoParameterFractionExtended(GeometryHelpers.ConfigTextThree, "", GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57675), "", TextDecoder.Decode("", 57639), TextDecoder.Decode("", 59231), "", CStr(Math.Round(EtaX, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61200), Math.Round(mmin, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(FExtended, BinaryResources.GetInt(2)))
            ' Or evaluates both comparisons. If the peak stress stays below FExtended, or the
            ' minimum drops below -FExtended, the rational formula in EtaX is used; otherwise the
            ' product formula is used.
            If jjMax < FExtended Or mmin < -FExtended Then
                PhiS = BinaryResources.GetDouble(651) * e / (BinaryResources.GetDouble(383) + BinaryResources.GetDouble(429) * EtaX)
                RTBox.Add_TwoParameterFraction(TextDecoder.Decode("", 62491), TextDecoder.Decode("", 62790), TextDecoder.Decode("", 62985) & GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 61186) & GeometryHelpers.ConfigTextThree, "", CStr(Math.Round(PhiS, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62551))
            Else
                ' Math.Abs keeps the square root defined when EtaX is negative, while (constant -
                ' EtaX) keeps the sign information.
                PhiS = BinaryResources.GetDouble(376) * e * (BinaryResources.GetDouble(9) - EtaX) * Math.Sqrt(Math.Abs(EtaX))
                RTBox.Add_ParameterMultiplyParenthesesTwoParametersTimesLastParameterPower(TextDecoder.Decode("", 62491), TextDecoder.Decode("", 62790), TextDecoder.Decode("", 61823) & GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 62233), "", GeometryHelpers.ConfigTextThree, "", TextDecoder.Decode("", 57376) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 57376), "", TextDecoder.Decode("", 61424), CStr(Math.Round(PhiS, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62957))
            End If
            ' Conditions are tested top-down, so the first match wins. Each one pairs CoverT >
            ' lower limit with a 1/0 flag for CoverT above the upper limit, compared with a stored
            ' integer. Which side of the upper limit qualifies therefore depends on that stored
            ' value. And evaluates both sides.
            If CoverT > lamda1 And If(Not (CoverT <= lamda2), 1, 0) = BinaryResources.GetInt(1) Then
                [Class] = BinaryResources.GetInt(3)
                RTBox.Add_SimpleText(TextDecoder.Decode("", 58063))
            ElseIf CoverT > lamda2 And If(Not (CoverT <= PhiS), 1, 0) = BinaryResources.GetInt(1) Then
                [Class] = BinaryResources.GetInt(2)
                RTBox.Add_SimpleText(TextDecoder.Decode("", 59342))
            ElseIf CoverT > PhiS Then
                [Class] = BinaryResources.GetInt(15)
                RTBox.Add_SimpleText(TextDecoder.Decode("", 61121))
            Else
                ' No limit was exceeded. [Class] keeps its initial value and only the closing
                ' message is written.
                RTBox.Add_SimpleText(TextDecoder.Decode("", 61720))
            End If
            ' The returned code is one of the stored integers assigned above, or the initial
            ' value.
            Return [Class]
        End Function
    End Class
End Module
