Partial Module SteelDesignChecks

    Partial Public Class BeamChecker

        ''' <summary>
        ''' Classifies a web under axial force plus biaxial bending and logs each step. It takes
        ''' C/tw from SectionB.T / SectionB.tw, derives Lambda_p_w from a unit-scaled reference
        ''' value and computes the factor Local_Alfa_DesignR. It then evaluates four corner stresses
        ''' and forms the ratio PSIC_M from the smallest one. Alpha sets the first two limits and
        ''' PSIC_M the third, and C/tw is then placed in a band. SectionClassGlobal serves only as
        ''' the unit system selector.
        ''' </summary>
        Private Function EC7_Classify_WebClass_CompressionAndBending(ByRef SectionB As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef SectionClassGlobal As Integer, ByRef Ned As Double, ByRef EC3params As ProjectInfoHelper.ProjectInfo2, ByRef NEdCombination As BeamLoadFunctions.BeamLoad, ByRef oDetailedReport As FormulaFormatting.FractionBuilder) As Integer

            Dim ro As Double = BinaryResources.GetDouble(1017)

            Dim SubDivisionClass As Integer = BinaryResources.GetInt(0)
            Dim SubDivisionClass_Of_EC_3_5 As Double = BinaryResources.GetDouble(9)
            ' LocalNEed starts as fy and, outside unit system resource int 3, becomes fy ·
            ' EC3params.Ratio. It is the stress that PSIC_M divides by and the bound in the Psi
            ' branch test.
            Dim LocalNEed As Double = fy
            ' C/t here always comes from T / tw; this routine has no flange-outstand path, unlike
            ' the compression and bending routines.
            Dim LocalC_t As Double = SectionB.T / SectionB.tw
            Dim ogb As FormulaFormatting.FractionBuilder = oDetailedReport

            ogb.Add_TwoParameterFractionExtended("C/tw", "", TextDecoder.Decode("", 63193), "", "", TextDecoder.Decode("", 60211), TextDecoder.Decode("", 60287), "", CStr(System.Math.Round(LocalC_t, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62025), System.Math.Round(SectionB.T, EC3params.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), System.Math.Round(SectionB.tw, EC3params.Alignment))

            ' Outside unit system resource int 3, ro is rescaled by DensityFactor of the
            ' MaterialTable entry at resource int 0 divided by that of the entry for the current
            ' system.
            If SectionClassGlobal <> BinaryResources.GetInt(3) Then
                ro = ro * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).DensityFactor / UnitConversions.MaterialTable(SectionClassGlobal - BinaryResources.GetInt(0)).DensityFactor
                SubDivisionClass_Of_EC_3_5 = EC3params.Scale
                LocalNEed = fy * EC3params.Ratio
            End If

            ' The stress scale is set to EC3params.Scale here for every unit system, so the corner
            ' stresses always use it and the resource double 9 starting value never reaches them.
            SubDivisionClass_Of_EC_3_5 = EC3params.Scale

            ' Lambda_p_w is based on fy, not on LocalNEed, so the unit Ratio affects PSIC_M and
            ' the alpha term but not this root.
            Dim Lambda_p_w As Double = Math.Sqrt(ro / (fy))

            ogb.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 62927), "", "", TextDecoder.Decode("", 57988), TextDecoder.Decode("", 63068), "", CStr(System.Math.Round(Lambda_p_w, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62025), System.Math.Round(ro, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), System.Math.Round(fy, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            ' Local_Alfa_DesignR = (r9 / T) · (D · r17 + r17 · Ned / (tw · fy · Ratio) - k), where
            ' r9 and r17 are the resource doubles at those indices. EC3params.Ratio enters here
            ' whatever the unit system.
            Dim Local_Alfa_DesignR As Double = BinaryResources.GetDouble(9) / SectionB.T * (SectionB.D * BinaryResources.GetDouble(17) + BinaryResources.GetDouble(17) * Ned / (SectionB.tw * fy * EC3params.Ratio) - SectionB.k)

            ogb.Add_TwoParametersFractionTimesParameterMinusFractionMinusParameter(GeometryHelpers.ConfigTextSeven, "", BinaryResources.GetInt(1), TextDecoder.Decode("", 62680), "", "", TextDecoder.Decode("", 63193), "", "", CStr(BinaryResources.GetInt(1)), TextDecoder.Decode("", 59312), "", "", TextDecoder.Decode("", 60048), TextDecoder.Decode("", 59626), "", TextDecoder.Decode("", 60211), TextDecoder.Decode("", 60287), "", TextDecoder.Decode("", 62433), TextDecoder.Decode("", 63068), "", TextDecoder.Decode("", 61943), "", CStr(System.Math.Round(Local_Alfa_DesignR, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62025))

            ' The report line above shows the unclamped value; from here on, alpha is capped at
            ' resource double 9 and then raised to at least resource double 8.
            Local_Alfa_DesignR = Math.Max(Math.Min(Local_Alfa_DesignR, BinaryResources.GetDouble(9)), BinaryResources.GetDouble(8))

            ogb.Add_SimpleText(GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 61444) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 62262) & CStr(System.Math.Round(Local_Alfa_DesignR, BinaryResources.GetInt(2))))
            ogb.Add_SimpleText("End If")

            ' Corner stresses are N/A ± Mx·s/Sxx ± My·s/Syy, with s the stress scale: Low is
            ' (+,+), High (+,-), Left (-,+) and Right (-,-). With N/A 50, an Mx term of 100 and a
            ' My term of 30, they are 180, 120, -20 and -80.
            Dim NEdLow As Double = Ned / SectionB.A + NEdCombination.MomentX * SubDivisionClass_Of_EC_3_5 / SectionB.Sxx + NEdCombination.MomentY * SubDivisionClass_Of_EC_3_5 / SectionB.Syy

            ogb.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57583), TextDecoder.Decode("", 62199), BinaryResources.GetInt(1), TextDecoder.Decode("", 59436), TextDecoder.Decode("", 59626), "", TextDecoder.Decode("", 58277), TextDecoder.Decode("", 61114), "", TextDecoder.Decode("", 62199), TextDecoder.Decode("", 60630), TextDecoder.Decode("", 61800), TextDecoder.Decode("", 63068), "", TextDecoder.Decode("", 59830), TextDecoder.Decode("", 60599), "", TextDecoder.Decode("", 62199), TextDecoder.Decode("", 60630), TextDecoder.Decode("", 61800), TextDecoder.Decode("", 61086), "", TextDecoder.Decode("", 59830), TextDecoder.Decode("", 58558), "", CStr(System.Math.Round(NEdLow, BinaryResources.GetInt(2))), EC3params.Material & TextDecoder.Decode("", 57442) & EC3params.Finish & TextDecoder.Decode("", 61769))

            Dim NEdHigh As Double = Ned / SectionB.A + NEdCombination.MomentX * SubDivisionClass_Of_EC_3_5 / SectionB.Sxx - NEdCombination.MomentY * SubDivisionClass_Of_EC_3_5 / SectionB.Syy

            ogb.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57908), TextDecoder.Decode("", 62199), BinaryResources.GetInt(1), TextDecoder.Decode("", 59436), TextDecoder.Decode("", 59626), "", TextDecoder.Decode("", 58277), TextDecoder.Decode("", 61114), "", TextDecoder.Decode("", 62199), TextDecoder.Decode("", 60630), TextDecoder.Decode("", 61800), TextDecoder.Decode("", 63068), "", TextDecoder.Decode("", 59830), TextDecoder.Decode("", 60599), "", TextDecoder.Decode("", 60159), TextDecoder.Decode("", 60630), TextDecoder.Decode("", 61800), TextDecoder.Decode("", 61086), "", TextDecoder.Decode("", 59830), TextDecoder.Decode("", 58558), "", CStr(System.Math.Round(NEdHigh, BinaryResources.GetInt(2))), EC3params.Material & TextDecoder.Decode("", 57442) & EC3params.Finish & TextDecoder.Decode("", 61769))

            Dim NEdLeft As Double = Ned / SectionB.A - NEdCombination.MomentX * SubDivisionClass_Of_EC_3_5 / SectionB.Sxx + NEdCombination.MomentY * SubDivisionClass_Of_EC_3_5 / SectionB.Syy

            ogb.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61526), TextDecoder.Decode("", 62199), BinaryResources.GetInt(1), TextDecoder.Decode("", 59436), TextDecoder.Decode("", 59626), "", TextDecoder.Decode("", 58277), TextDecoder.Decode("", 61114), "", TextDecoder.Decode("", 60159), TextDecoder.Decode("", 60630), TextDecoder.Decode("", 61800), TextDecoder.Decode("", 63068), "", TextDecoder.Decode("", 59830), TextDecoder.Decode("", 60599), "", TextDecoder.Decode("", 62199), TextDecoder.Decode("", 60630), TextDecoder.Decode("", 61800), TextDecoder.Decode("", 61086), "", TextDecoder.Decode("", 59830), TextDecoder.Decode("", 58558), "", CStr(System.Math.Round(NEdLeft, BinaryResources.GetInt(2))), EC3params.Material & TextDecoder.Decode("", 57442) & EC3params.Finish & TextDecoder.Decode("", 61769))

            Dim NEdRight As Double = Ned / SectionB.A - NEdCombination.MomentX * SubDivisionClass_Of_EC_3_5 / SectionB.Sxx - NEdCombination.MomentY * SubDivisionClass_Of_EC_3_5 / SectionB.Syy

            ogb.Add_ThreeFractionsAddSubtract(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61463), TextDecoder.Decode("", 62199), BinaryResources.GetInt(1), TextDecoder.Decode("", 59436), TextDecoder.Decode("", 59626), "", TextDecoder.Decode("", 58277), TextDecoder.Decode("", 61114), "", TextDecoder.Decode("", 60159), TextDecoder.Decode("", 60630), TextDecoder.Decode("", 61800), TextDecoder.Decode("", 63068), "", TextDecoder.Decode("", 59830), TextDecoder.Decode("", 60599), "", TextDecoder.Decode("", 60159), TextDecoder.Decode("", 60630), TextDecoder.Decode("", 61800), TextDecoder.Decode("", 61086), "", TextDecoder.Decode("", 59830), TextDecoder.Decode("", 58558), "", CStr(System.Math.Round(NEdRight, BinaryResources.GetInt(2))), EC3params.Material & TextDecoder.Decode("", 57442) & EC3params.Finish & TextDecoder.Decode("", 61769))

            ' Only the extremes are used afterwards. Highest_NEd is the largest corner but at
            ' least resource double 8, and Lowest_NEd is the smallest but at most resource double
            ' 8. In the example above they are 180 and -80, unless that constant lies outside that
            ' span.
            Dim Highest_NEd As Double = Math.Max(Math.Max(Math.Max(NEdHigh, NEdLow), Math.Max(NEdRight, NEdLeft)), BinaryResources.GetDouble(8))
            Dim Lowest_NEd As Double = Math.Min(Math.Min(Math.Min(NEdHigh, NEdLow), Math.Min(NEdRight, NEdLeft)), BinaryResources.GetDouble(8))

            Dim Alfa_lim As Double, Beta_Lim As Double

            ' Alpha above resource double 17 picks coefficients 1021 and 1023, otherwise 325 and
            ' 1024. Both branches divide by r1022 · alpha - r9, so when alpha equals r9 / r1022
            ' the denominator is zero and the limits are non-finite.
            If Local_Alfa_DesignR > BinaryResources.GetDouble(17) Then
                ogb.Add_SimpleText(GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59166))
                Alfa_lim = BinaryResources.GetDouble(1021) * Lambda_p_w / (BinaryResources.GetDouble(1022) * Local_Alfa_DesignR - BinaryResources.GetDouble(9))
                Beta_Lim = BinaryResources.GetDouble(1023) * Lambda_p_w / (BinaryResources.GetDouble(1022) * Local_Alfa_DesignR - BinaryResources.GetDouble(9))

                ogb.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 59240), TextDecoder.Decode("", 62680), TextDecoder.Decode("", 59397) & GeometryHelpers.ConfigTextTwelve, "", "", TextDecoder.Decode("", 58152) & GeometryHelpers.ConfigTextSeven, "", "", TextDecoder.Decode("", 60434), "", "", CStr(System.Math.Round(Alfa_lim, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61602), System.Math.Round(BinaryResources.GetDouble(1021) * Lambda_p_w, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), System.Math.Round(BinaryResources.GetDouble(1022) * Local_Alfa_DesignR, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(3))

                ogb.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 63499), TextDecoder.Decode("", 61769), TextDecoder.Decode("", 60063) & GeometryHelpers.ConfigTextTwelve, "", "", TextDecoder.Decode("", 58152) & GeometryHelpers.ConfigTextSeven, "", "", TextDecoder.Decode("", 60434), "", "", CStr(System.Math.Round(Beta_Lim, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57521), System.Math.Round(BinaryResources.GetDouble(1023) * Lambda_p_w, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), System.Math.Round(BinaryResources.GetDouble(1022) * Local_Alfa_DesignR, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(3))
            Else
                ogb.Add_SimpleText(GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58955))
                Alfa_lim = BinaryResources.GetDouble(325) * Lambda_p_w / (BinaryResources.GetDouble(1022) * Local_Alfa_DesignR - BinaryResources.GetDouble(9))
                Beta_Lim = BinaryResources.GetDouble(1024) * Lambda_p_w / (BinaryResources.GetDouble(1022) * Local_Alfa_DesignR - BinaryResources.GetDouble(9))

                ogb.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 59240), TextDecoder.Decode("", 62680), TextDecoder.Decode("", 57867) & GeometryHelpers.ConfigTextTwelve, "", "", TextDecoder.Decode("", 58152) & GeometryHelpers.ConfigTextSeven, "", "", TextDecoder.Decode("", 60434), "", "", CStr(System.Math.Round(Alfa_lim, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61602), System.Math.Round(BinaryResources.GetDouble(325) * Lambda_p_w, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), System.Math.Round(BinaryResources.GetDouble(1022) * Local_Alfa_DesignR, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(3))

                ogb.Add_FractionOneByTwoExtended(TextDecoder.Decode("", 63499), TextDecoder.Decode("", 61769), TextDecoder.Decode("", 61537) & GeometryHelpers.ConfigTextTwelve, "", "", TextDecoder.Decode("", 58152) & GeometryHelpers.ConfigTextSeven, "", "", TextDecoder.Decode("", 60434), "", "", CStr(System.Math.Round(Beta_Lim, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57521), System.Math.Round(BinaryResources.GetDouble(1024) * Lambda_p_w, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), System.Math.Round(BinaryResources.GetDouble(1022) * Local_Alfa_DesignR, BinaryResources.GetInt(15)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(3))
            End If

            ' PSIC_M is the smallest corner stress over LocalNEed: with Lowest_NEd -80 and
            ' LocalNEed 235 it is about -0.34. A LocalNEed of zero makes it non-finite.
            Dim PSIC_M As Double = (Lowest_NEd) / LocalNEed

            ogb.Add_TwoParameterFractionExtended(GeometryHelpers.ConfigTextThree, "", GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63316), "", TextDecoder.Decode("", 62433), TextDecoder.Decode("", 63068), "", CStr(System.Math.Round(PSIC_M, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62025), System.Math.Round(Lowest_NEd, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), System.Math.Round(LocalNEed, BinaryResources.GetInt(2)))

            Dim Psi As Double

            ' The first Psi formula applies when the largest stress stays below LocalNEed or the
            ' smallest is below -LocalNEed; otherwise the second applies. VB's Or evaluates both
            ' sides either way.
            If (Highest_NEd < LocalNEed) Or Lowest_NEd < -LocalNEed Then
                Psi = BinaryResources.GetDouble(651) * Lambda_p_w / (BinaryResources.GetDouble(383) + BinaryResources.GetDouble(429) * PSIC_M)

                ogb.Add_TwoParameterFraction(TextDecoder.Decode("", 60754), TextDecoder.Decode("", 58820), TextDecoder.Decode("", 57803) & GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 60817) & GeometryHelpers.ConfigTextThree, "", CStr(System.Math.Round(Psi, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62390))
            Else
                ' Math.Abs keeps Math.Sqrt from returning NaN for a negative PSIC_M. With PSIC_M
                ' -0.34, the product is (r9 + 0.34) · Sqrt(0.34), about 0.58 · (r9 + 0.34), times
                ' Lambda_p_w and resource double 376.
                Psi = BinaryResources.GetDouble(376) * Lambda_p_w * (BinaryResources.GetDouble(9) - PSIC_M) * Math.Sqrt(Math.Abs(PSIC_M))

                ogb.Add_ParameterMultiplyParenthesesTwoParametersTimesLastParameterPower(TextDecoder.Decode("", 60754), TextDecoder.Decode("", 58820), TextDecoder.Decode("", 59786) & GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 62680), "", GeometryHelpers.ConfigTextThree, "", TextDecoder.Decode("", 58793) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 58793), "", TextDecoder.Decode("", 58622), CStr(System.Math.Round(Psi, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59377))
            End If

            ' The bands follow the other web routines, with Psi as the third limit. Above Alfa_lim
            ' up to Beta_Lim gives resource int 3, up to Psi gives resource int 2, and above Psi
            ' gives resource int 15. The report shows fixed class labels, not the stored number.
            If LocalC_t > Alfa_lim And If(Not (LocalC_t <= Beta_Lim), 1, 0) = BinaryResources.GetInt(1) Then
                SubDivisionClass = BinaryResources.GetInt(3)
                ogb.Add_SimpleText("Class 1")

            ElseIf LocalC_t > Beta_Lim And If(Not (LocalC_t <= Psi), 1, 0) = BinaryResources.GetInt(1) Then
                SubDivisionClass = BinaryResources.GetInt(2)
                ogb.Add_SimpleText("Class 2")

            ElseIf LocalC_t > Psi Then
                SubDivisionClass = BinaryResources.GetInt(15)
                ogb.Add_SimpleText("Class 3")

            Else
                ' In this branch SubDivisionClass keeps its starting value, resource int 0.
                ogb.Add_SimpleText("Class > 3")
            End If
            EC7_Classify_WebClass_CompressionAndBending = SubDivisionClass
        End Function

    End Class

End Module
