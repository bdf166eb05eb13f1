Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>Steel section shapes of SteelBeamSection.Type (4 square hollow, as sType.SHS)</summary>
        Private Enum Shape_Type
            ''' <summary>
            ''' Compared against SteelBeamSection.Type to choose the plain bf/tf ratio in
            ''' AASHTO_9TH_H_MnxLocal; every other Type value takes the bf/(11·tf) path.
            ''' </summary>
            HSS_Box = 4
        End Enum
        ''' <summary>
        ''' Computes a strong-axis moment by placing the flange ratio mLambda against the limits
        ''' mLambdap and mLambdar and writing the steps to OCR_Report. It returns the result
        ''' multiplied by 0.1129848290276167, the kip·in to kN·m factor that matches the report
        ''' label. It calls AASHTO_9TH_fyr, whose own lines land in the same report before the
        ''' mLambdar line.
        ''' </summary>
        Public Function AASHTO_9TH_H_MnxLocal(ByRef mSteelType As SteelBeamXml.SteelBeamSection, ByRef mShape As SteelBeamXml.BeamCheckData, ByRef mDeckType As ProjectInfoHelper.ProjectInfo2, ByRef OCR_Report As FormulaFormatting.FractionBuilder, ByRef Eta_bendingCoefficient As Double) As Double

            OCR_Report.Add_SimpleText(Add_FootnoteAASHTO_Load & AASHTO_LRFD_Article_Title & ": 6.10.8.2.2-5~6.6.10.8.2.2.2-1")
            ' For E = 29000 and Fy = 50, mLambdap = 0.38 × 24.08 ≈ 9.15.
            Dim mLambdap = 0.38 * Math.Sqrt(mSteelType.E / mSteelType.Fy)

            Dim mh_tw As Double

            ' Welded or custom sections derive mh_tw from D/tw; for example, D = 40 and tw = 0.5
            ' give 15/Sqrt(80) ≈ 1.677. All other sections use the fixed 970.0.
            If mSteelType.IsWelded = True Or mSteelType.IsCustom = True Then
                OCR_Report.Add_SimpleText(Add_FootnoteAASHTO_LoadWShape)
                mh_tw = 15.0 / Math.Sqrt(mSteelType.D / mSteelType.tw)
                OCR_Report.Add_SimpleEqual(Add_FootnoteAASHTO_Dim & AASHTO_LRFD_6_10_8_2_2_5, OCR_hbyW_W, " = " & Math.Round(mh_tw, 4), AASHTO_LRFD_6_10_8_2_2_5)
            Else

                mh_tw = 970.0
                OCR_Report.Add_SimpleEqual(Add_FootnoteAASHTO_Dim & AASHTO_LRFD_6_10_8_2_2_5, OCR_hbyW_W, " = " & OCR_hbyW_Unequal, AASHTO_LRFD_6_10_8_2_2_5)
            End If

            Dim Stress_r = AASHTO_9TH_fyr(mSteelType, OCR_Report)

            ' With mh_tw = 1.677, E = 29000 and a Stress_r of 35, mLambdar = 1.49·Sqrt(29000 ×
            ' 1.677 / 35) ≈ 55.54.
            Dim mLambdar As Double = 1.49 * Math.Sqrt((mSteelType.E * mh_tw) / Stress_r)

            Dim OCR_Lambdar As String = AASHTO_LRFD_6_10_8_2_2_7

            OCR_Report.Formulas.Add(Add_FootnoteAASHTO_AllowableWidth & GeometryHelpers.ConfigTextOne & " = " & Math.Round(mLambdar, 3) & OCR_Lambdar & AASHTO_LRFD_6_10_8_2_2)

            Dim mLambda As Double
            If mSteelType.Type = Shape_Type.HSS_Box Then
                mLambda = mSteelType.bf / mSteelType.tf
                OCR_Report.Add_FractionSimple(GeometryHelpers.ConfigTextOne, " = ", "", " <= ", " = ", "", "", Add_FootnoteAASHTO_NominalWidth & AASHTO_LRFD_6_10_8_2_2_6, " = ", "", "", Math.Round(mLambda, 3), rc01)
            Else
                mLambda = mSteelType.bf / (11 * mSteelType.tf)
                OCR_Report.Add_FractionSimple(GeometryHelpers.ConfigTextOne, " = ", "", " <= ", " = ", "", "", Add_FootnoteAASHTO_NominalWidth & AASHTO_LRFD_6_10_8_2_2_6, " = ", "", "", Math.Round(mLambda, 3), rc01)
            End If


            OCR_Report.Formulas.Add(Add_FootnoteAASHTO_AllowableWidth & GeometryHelpers.ConfigTextOne & " = " & OCR_Lambdap & " = " & Math.Round(mLambdap, 3) & AASHTO_LRFD_6_10_8_2_2)

            Dim mMnx As Double
            Dim C2 As Double


            ' At or below mLambdap the moment is Fy·Zxx, between the two limits it is
            ' interpolated, and above mLambdar the constant 4.54 is used.
            If mLambda <= mLambdap Then
                OCR_Report.Add_SimpleText(Add_FootnoteAASHTO_CategoryCase1 & ": " & AASHTO_LRFD_6_10_8_2_2_1 & "~" & AASHTO_LRFD_6_10_8_2_2_2)
                mMnx = mSteelType.Fy * mSteelType.Zxx

                OCR_Report.Add_TwoParameterMultiply(Add_FootnoteAASHTO_Mnx, Add_FootnoteAASHTO_Nominal, AASHTO_LRFD_MomentDesignType, Fy, " = ", Text_multiply, Math.Round(mMnx, 3), "Kip" & Text_multiply & "in")



            ElseIf mLambda > mLambdap And mLambda <= mLambdar Then
                Dim Mp As Double = mSteelType.Fy * mSteelType.Sxx
                OCR_Report.Add_TwoParameterMultiply(Add_FootnoteAASHTO_Mnx, "Mp", Sxx, Fy, " = ", Text_multiply, Math.Round(Mp, 3), "Kip" & Text_multiply & "in")
                ' Because Mp is Fy·Sxx, mAlpha reduces to 9 − Stress_r/(Eta·Fy); Stress_r = 35, Fy
                ' = 50 and Eta = 1 give 8.3. An Eta of zero drives mAlpha to negative infinity.
                Dim mAlpha As Double = 9 - ((Stress_r * mSteelType.Sxx) / (Eta_bendingCoefficient * Mp))

                OCR_Report.Add_OneParameterMergeTwoParameterFraction(OCR_Rc_Plastic, AASHTO_LRFD_Alfadw, AASHTO_LRFD_Alfadw, "", AASHTO_LRFD_fyrXSxx, ".", Fy, "E" & Text_multiply & AASHTO_LRFD_ETAbc, "Mp", Math.Round(mAlpha, 3), " " & AASHTO_LRFD_Comma & " " & Rc01 & " ≤ C2" & " ≤ 1.0")
                OCR_Report.Add_FractionTwoByOne(OCR_Rc_Plastic, "Rpc ", GeometryHelpers.ConfigTextOne, " = ", "", AASHTO_LRFD_fyrXSxx & GeometryHelpers.ConfigTextOne, ".", "", GeometryHelpers.ConfigTextOne & " - " & GeometryHelpers.ConfigTextOne, ".", "", Math.Round(C2, 3), " " & AASHTO_LRFD_Comma & " " & Rc01 & " ≤ C2" & " ≤ 1.0")
                ' C2 is where mLambda sits between the two limits. mLambda = 20 gives (20 −
                ' 9.15)/(55.54 − 9.15) ≈ 0.234, so mMnx = (9 − 8.3 × 0.234)·Eta·Mp ≈ 7.06·Eta·Mp.
                C2 = (mLambda - mLambdap) / (mLambdar - mLambdap)
                mMnx = (9 - mAlpha * C2) * Eta_bendingCoefficient * Mp

                OCR_Report.Add_ThreeParameterMerge(Add_FootnoteAASHTO_Mnx, Add_FootnoteAASHTO_Nominal, AASHTO_LRFD_Slenderweb, "", "", "", "", " = ", Text_multiply, "", "", AASHTO_LRFD_MomentDesignType, "Mp", "", "", Math.Round(mMnx, 3), "Kip" & Text_multiply & "in")

            Else

                OCR_Report.Add_SimpleText(Add_FootnoteAASHTO_Mnx & " " & (Nonslender06) & " ≥ 4.54M ") : mMnx = 4.54

            End If

            ' The unit factor applies to every branch, including the 4.54 constant, so 1000 kip·in
            ' is returned as about 112.98 kN·m.
            mMnx *= 0.1129848290276167
            OCR_Report.Add_SimpleEqual(Add_FootnoteAASHTO_Mnx, Add_FootnoteAASHTO_Nominal, Math.Round(mMnx, 3), "KN" & Text_multiply & "m")
            Return mMnx

        End Function
    End Class


End Module
