Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Builds elastic buckling loads and nominal moment strengths for the beam check, writing
        ''' each intermediate value to the FractionBuilder passed in. AASHTO_9TH_PE_TB_FTB and
        ''' AASHTO_9TH_Pez_6_9_4_1_3_5 share one torsional term: a warping part from Cw over A2
        ''' raised to GetDouble(11), plus a part from J. They then scale that term by different
        ''' factors. AASHTO_9TH_PE_TB_FTB_EQ_6_9_4_1_3_2 combines a y-axis Euler load with the Pez
        ''' result and reduces the sum by a factor built from both loads. AASHTO_9TH_Mnx and
        ''' AASHTO_9TH_Mny pick a per-shape routine by shape.Type, and their ByRef plasticmod hands
        ''' a flag back to the caller.
        ''' </summary>
        Public Function AASHTO_9TH_PE_TB_FTB(ByRef shape As SteelBeamXml.SteelBeamSection, ByRef Pn As Double, ByRef boltDetails As ProjectInfoHelper.ProjectInfo2, ByRef steelDetails As SteelBeamXml.BeamCheckData, ByRef m_resultSummary As FormulaFormatting.FractionBuilder) As Double
            Dim pu_pe = BinaryResources.GetDouble(886) * shape.E
            ' A2 is Lb times Kx, scaled by boltDetails.Scale; it serves as the length in the
            ' warping term.
            Dim A2 = boltDetails.Scale * steelDetails.Lb * steelDetails.Kx

            m_resultSummary.Add_TwoParameterMultiply(TextDecoder.Decode("", 63082), TextDecoder.Decode("", 57830), TextDecoder.Decode("", 63082), TextDecoder.Decode("", 62577), TextDecoder.Decode("", 60369), TextDecoder.Decode("", 63230), CStr(Math.Round(A2, boltDetails.Alignment)), boltDetails.Finish)

            Dim Nbolt = BinaryResources.GetDouble(9)
            m_resultSummary.Add_SimpleEqual("N = ", " = ", CStr(Math.Round(Nbolt, BinaryResources.GetInt(2))), "")

            m_resultSummary.Add_TwoParameterMultiply("RT_b = ", "", "p_{e} = ", "", "p_u \times ", "", CStr(Math.Round(pu_pe, BinaryResources.GetInt(2))), boltDetails.Hardener)
            ' The warping part divides by A2 ^ GetDouble(11) and by boltDetails.Spacing, and the J
            ' part adds pu_pe × J. Because these are Double divisions, a zero length or spacing
            ' yields an infinite or NaN value rather than an exception.
            Dim CW = (BinaryResources.GetDouble(10) ^ BinaryResources.GetDouble(11)) * shape.E * boltDetails.Width / boltDetails.Spacing * shape.Cw / (A2 ^ BinaryResources.GetDouble(11)) + pu_pe * shape.J
            m_resultSummary.Add_FractionTwoByOneMergeParameter(TextDecoder.Decode("", 62172), TextDecoder.Decode("", 58276), TextDecoder.Decode("", 58782), TextDecoder.Decode("", 61436), "", GeometryHelpers.SecondaryLabel, "", TextDecoder.Decode("", 58062), TextDecoder.Decode("", 63082), TextDecoder.Decode("", 57830), TextDecoder.Decode("", 58062), TextDecoder.Decode("", 62400), TextDecoder.Decode("", 57408), "", CStr(Math.Round(CW, boltDetails.Alignment)), boltDetails.Material & TextDecoder.Decode("", 59493) & boltDetails.Finish & TextDecoder.Decode("", 58062))
            ' beta_ft is area over the sum of both moments of inertia; for example, A = 10 and Ixx
            ' + Iyy = 500 give 0.02. The returned load is CW × beta_ft.
            Dim beta_ft = shape.A / (shape.Ixx + shape.Iyy)
            m_resultSummary.Add_FractionOneByTwo(TextDecoder.Decode("", 62900), TextDecoder.Decode("", 58062), TextDecoder.Decode("", 58667), TextDecoder.Decode("", 61188), "", TextDecoder.Decode("", 60920), TextDecoder.Decode("", 58044), "", TextDecoder.Decode("", 60920), TextDecoder.Decode("", 61916), "", CStr(Math.Round(beta_ft, boltDetails.Alignment)), TextDecoder.Decode("", 59493))
            Dim Pe1 = CW * beta_ft
            m_resultSummary.Add_TwoParameterMultiply(TextDecoder.Decode("", 60259), TextDecoder.Decode("", 60349), TextDecoder.Decode("", 62302), TextDecoder.Decode("", 58276), TextDecoder.Decode("", 62302), TextDecoder.Decode("", 58062), CStr(Math.Round(Pe1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62776))
            Return Pe1
        End Function

        ''' <summary>
        ''' Combines the y-axis Euler load with the torsional load from AASHTO_9TH_Pez_6_9_4_1_3_5,
        ''' then reduces their combination by lambd1, which is found from both loads and beta_ft.
        ''' </summary>
        Public Function AASHTO_9TH_PE_TB_FTB_EQ_6_9_4_1_3_2(ByRef shape As SteelBeamXml.SteelBeamSection, ByRef steelDetails As SteelBeamXml.BeamCheckData, ByRef boltDetails As ProjectInfoHelper.ProjectInfo2, ByRef m_resultSummary As FormulaFormatting.FractionBuilder) As Double
            Dim L_cy_x = steelDetails.Lx * steelDetails.Kx
            Euler_Buckling_Load(shape.E, shape.Ixx, L_cy_x, boltDetails, m_resultSummary, TextDecoder.Decode("", 61154), TextDecoder.Decode("", 62181), TextDecoder.Decode("", 63702), TextDecoder.Decode("", 58835))

            ' The y-axis load, from Iyy and Ly × Ky, is stored as pe_Ncx and is the Euler load
            ' that enters the formulas below.
            Dim L_cy_y = steelDetails.Ly * steelDetails.Ky
            Dim pe_Ncx = Euler_Buckling_Load(shape.E, shape.Iyy, L_cy_y, boltDetails, m_resultSummary, TextDecoder.Decode("", 60791), TextDecoder.Decode("", 61762), TextDecoder.Decode("", 60773), TextDecoder.Decode("", 58835))

            ' x0 keeps the Double default of zero. As a result, r0_sq is 0 ^ GetDouble(11) plus
            ' (Ixx + Iyy) / A, and beta_ft is GetDouble(9) minus 0 ^ GetDouble(11) / r0_sq.
            Dim x0 As Double
            Dim r0_sq = x0 ^ BinaryResources.GetDouble(11) + (shape.Ixx + shape.Iyy) / shape.A
            ' r0_sq fills the Pu slot and shape.Fy the Pn slot of AASHTO_9TH_Pez_6_9_4_1_3_5. That
            ' function divides GetDouble(9) by Pu, so the torsional load varies inversely with
            ' r0_sq.
            Dim pE_pez = AASHTO_9TH_Pez_6_9_4_1_3_5(shape, shape.Fy, boltDetails, steelDetails, m_resultSummary, r0_sq)

            Dim beta_ft = BinaryResources.GetDouble(9) - x0 ^ BinaryResources.GetDouble(11) / r0_sq

            ' Pn is the sum of both loads divided by GetDouble(11) × beta_ft.
            Dim Pn = (pe_Ncx + pE_pez) / (BinaryResources.GetDouble(11) * beta_ft)

            m_resultSummary.Add_FractionTwoByOne(TextDecoder.Decode("", 63558), TextDecoder.Decode("", 60370), TextDecoder.Decode("", 58835), TextDecoder.Decode("", 63360), "", TextDecoder.Decode("", 63482), TextDecoder.Decode("", 62425), "", TextDecoder.Decode("", 58139), "", "", CStr(Math.Round(Pn, BinaryResources.GetInt(2))), boltDetails.Material)

            ' If both loads are zero, the denominator is zero and CP becomes NaN, which carries
            ' through lambd1 and the returned Pnt.
            Dim CP = BinaryResources.GetDouble(15) * pe_Ncx * pE_pez * beta_ft / ((pe_Ncx + pE_pez) ^ BinaryResources.GetDouble(11))
            m_resultSummary.Add_SimpleText("C_p = " & CStr(Math.Round(CP, BinaryResources.GetInt(2))))
            ' Math.Sqrt returns NaN when CP exceeds GetDouble(9), so lambd1 and Pnt are finite
            ' only for CP no greater than that value.
            Dim lambd1 = BinaryResources.GetDouble(9) - Math.Sqrt(BinaryResources.GetDouble(9) - CP)
            m_resultSummary.Add_SimpleText("\lambda = " & CStr(Math.Round(lambd1, BinaryResources.GetInt(2))))
            ' The returned strength is Pn reduced by lambd1; for example, Pn = 500 and lambd1 =
            ' 0.4 return 200.
            Dim Pnt = Pn * lambd1
            m_resultSummary.Add_TwoParameterMultiply(TextDecoder.Decode("", 58835), TextDecoder.Decode("", 59685), TextDecoder.Decode("", 60242), TextDecoder.Decode("", 60370), TextDecoder.Decode("", 60242), TextDecoder.Decode("", 59473), CStr(Math.Round(Pnt, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62063))
            Return Pnt
        End Function

        ''' <summary>
        ''' Builds the same warping-plus-J term as AASHTO_9TH_PE_TB_FTB, but scales it by
        ''' GetDouble(9) / Pu instead of by area over the inertia sum.
        ''' </summary>
        Public Function AASHTO_9TH_Pez_6_9_4_1_3_5(ByRef shape As SteelBeamXml.SteelBeamSection, ByRef Pn As Double, ByRef boltDetails As ProjectInfoHelper.ProjectInfo2, ByRef steelDetails As SteelBeamXml.BeamCheckData, ByRef m_resultSummary As FormulaFormatting.FractionBuilder, ByRef Pu As Double) As Double
            Dim pu_pe = BinaryResources.GetDouble(886) * shape.E
            Dim A2 = boltDetails.Scale * steelDetails.Lb * steelDetails.Kx

            m_resultSummary.Add_TwoParameterMultiply(TextDecoder.Decode("", 63046), TextDecoder.Decode("", 60685), TextDecoder.Decode("", 63046), TextDecoder.Decode("", 57836), TextDecoder.Decode("", 61537), TextDecoder.Decode("", 60168), CStr(Math.Round(A2, boltDetails.Alignment)), boltDetails.Finish)

            Dim Nbolt = BinaryResources.GetDouble(9)
            m_resultSummary.Add_SimpleEqual("N = ", " = ", CStr(Math.Round(Nbolt, BinaryResources.GetInt(2))), "")

            m_resultSummary.Add_TwoParameterMultiply("RT_b = ", "", "p_{u} = ", "", "p_u \times ", "", CStr(Math.Round(pu_pe, BinaryResources.GetInt(2))), boltDetails.Hardener)
            ' This CW matches the one in AASHTO_9TH_PE_TB_FTB term for term, so both functions
            ' give the same CW for the same inputs, and a change to one should be made to the
            ' other.
            Dim CW = (BinaryResources.GetDouble(10) ^ BinaryResources.GetDouble(11)) * shape.E * boltDetails.Width / boltDetails.Spacing * shape.Cw / (A2 ^ BinaryResources.GetDouble(11)) + pu_pe * shape.J
            m_resultSummary.Add_FractionTwoByOneMergeParameter(TextDecoder.Decode("", 63143), TextDecoder.Decode("", 59748), TextDecoder.Decode("", 61567), TextDecoder.Decode("", 60829), "", GeometryHelpers.SecondaryLabel, "", TextDecoder.Decode("", 57741), TextDecoder.Decode("", 63046), TextDecoder.Decode("", 60685), TextDecoder.Decode("", 57741), TextDecoder.Decode("", 63161), TextDecoder.Decode("", 57574), "", CStr(Math.Round(CW, boltDetails.Alignment)), boltDetails.Material & TextDecoder.Decode("", 60939) & boltDetails.Finish & TextDecoder.Decode("", 57741))

            ' A zero Pu gives an infinite lambd and Perb. In AASHTO_9TH_PE_TB_FTB_EQ_6_9_4_1_3_2,
            ' the value arriving here is r0_sq.
            Dim lambd = BinaryResources.GetDouble(9) / Pu
            m_resultSummary.Add_FractionSimple(TextDecoder.Decode("", 63143), TextDecoder.Decode("", 57741), "", TextDecoder.Decode("", 59748), "", "", "", TextDecoder.Decode("", 59654), TextDecoder.Decode("", 60030), TextDecoder.Decode("", 57741), "", CStr(Math.Round(lambd, BinaryResources.GetInt(15))), TextDecoder.Decode("", 60939))

            Dim Perb = CW * lambd
            m_resultSummary.Add_TwoParameterMultiply(TextDecoder.Decode("", 63087), TextDecoder.Decode("", 62745), TextDecoder.Decode("", 62289), TextDecoder.Decode("", 59748), TextDecoder.Decode("", 62289), TextDecoder.Decode("", 57741), CStr(Math.Round(Perb, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59966))
            Return Perb
        End Function

        ''' <summary>
        ''' Selects the x-axis nominal moment routine by shape.Type. A Type not listed falls through
        ''' the Select, and the function returns the Double default of zero.
        ''' AASHTO_9TH_LRFD_BeamCheck passes B as plasticmod and reads back whatever flag is set
        ''' here.
        ''' </summary>
        Public Function AASHTO_9TH_Mnx(ByRef shape As SteelBeamXml.SteelBeamSection, ByRef steelDetails As SteelBeamXml.BeamCheckData, ByRef boltDetails As ProjectInfoHelper.ProjectInfo2, ByRef m_resultSummary As FormulaFormatting.FractionBuilder, ByRef pn As Double,
                                                 ByRef plasticmod As Boolean, ByRef beta_ft As Double, ByRef Cp As Double, ByRef pe_ftb As Double) As Double
            Select Case shape.Type
                Case 1
                    ' The Boolean is False here and True in AASHTO_9TH_Mny. For pipes, rectangular
                    ' bars and boxes, it is the only argument that differs between the x and y
                    ' calls.
                    Return AASHTO_9TH_PIPE_HSS_Mnx_Mny(shape, steelDetails, boltDetails, m_resultSummary, False, plasticmod)
                Case 5, 6
                    Return AASHTO_9TH_RECT_BARS_Mnx(shape, steelDetails, boltDetails, m_resultSummary, False)
                Case 3
                    Return AASHTO_9TH_Channel_Mnx(shape, steelDetails, boltDetails, m_resultSummary)
                ' For Type 0, the nominal moment is the smaller of the AASHTO_9TH_H_Mnx result and
                ' the LTB result; for example, 900 and 750 give 750.
                Case 0
                    m_resultSummary.Add_SimpleText("M_{nx} = Min. of (M_{nx}.FTB, M_{nx}.LTB)")
                    Dim minMn = AASHTO_9TH_H_Mnx(shape, steelDetails, boltDetails, m_resultSummary, pn, plasticmod)
                    ' ltbFlag starts False, so unless the LTB routine sets it, plasticmod is
                    ' forced True below. This code only ever sets plasticmod to True, never back
                    ' to False.
                    Dim ltbFlag As Boolean
                    Dim Mnx_lt = AASHTO_9TH_H_Mnx_LTB(shape, steelDetails, boltDetails, pn, m_resultSummary, ltbFlag)
                    minMn = Math.Min(minMn, Mnx_lt)
                    If Not ltbFlag Then
                        plasticmod = True
                    End If
                    m_resultSummary.Add_TwoParameterMinComma(TextDecoder.Decode("", 58406), TextDecoder.Decode("", 57827), TextDecoder.Decode("", 58406), TextDecoder.Decode("", 63210), TextDecoder.Decode("", 58406), TextDecoder.Decode("", 62695), CStr(Math.Round(minMn, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57532))
                    Return minMn
                ' Type 10 runs the same two routines and the same flag rule, but returns the
                ' AASHTO_9TH_H_Mnx value without taking the minimum with the LTB result.
                Case 10
                    m_resultSummary.Add_SimpleText("M_{nx} = Min. of (M_{nx}.FTB, M_{nx}.LTB)")
                    Dim minMn = AASHTO_9TH_H_Mnx(shape, steelDetails, boltDetails, m_resultSummary, pn, plasticmod)
                    Dim ltbFlag As Boolean
                    AASHTO_9TH_H_Mnx_LTB(shape, steelDetails, boltDetails, pn, m_resultSummary, ltbFlag)
                    If Not ltbFlag Then
                        plasticmod = True
                    End If
                    m_resultSummary.Add_TwoParameterMinComma(TextDecoder.Decode("", 58406), TextDecoder.Decode("", 57827), TextDecoder.Decode("", 60275), TextDecoder.Decode("", 63210), TextDecoder.Decode("", 58406), TextDecoder.Decode("", 62695), CStr(Math.Round(minMn, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57532))
                    Return minMn
                ' Box shapes pass beta_ft, Cp and pe_ftb through. AASHTO_9TH_LRFD_BeamCheck fills
                ' these slots with FlangeSlenderness, WebSlenderness and C1.
                Case 2
                    Return AASHTO_9TH_BOX_Mnx_Mny(shape, steelDetails, boltDetails, m_resultSummary, False, plasticmod, beta_ft, Cp, pe_ftb)
            End Select
        End Function

        ''' <summary>
        ''' Selects the y-axis routine by shape.Type. Types 0, 3 and 10 all use AASHTO_9TH_H_Mny,
        ''' and any unlisted Type returns zero. The caller passes E as plasticmod, and E later
        ''' combines with B into Sb.
        ''' </summary>
        Public Function AASHTO_9TH_Mny(ByRef shape As SteelBeamXml.SteelBeamSection, ByRef steelDetails As SteelBeamXml.BeamCheckData, ByRef boltDetails As ProjectInfoHelper.ProjectInfo2, ByRef m_resultSummary As FormulaFormatting.FractionBuilder, ByRef pn As Double,
                                                 ByRef plasticmod As Boolean, ByRef beta_ft As Double, ByRef Cp As Double, ByRef pe_ftb As Double) As Double
            Select Case shape.Type
                Case 1
                    Return AASHTO_9TH_PIPE_HSS_Mnx_Mny(shape, steelDetails, boltDetails, m_resultSummary, True, plasticmod)
                Case 5, 6
                    Return AASHTO_9TH_RECT_BARS_Mnx(shape, steelDetails, boltDetails, m_resultSummary, True)
                Case 3
                    Return AASHTO_9TH_H_Mny(shape, steelDetails, boltDetails, m_resultSummary, pn, plasticmod)
                Case 0, 10
                    Return AASHTO_9TH_H_Mny(shape, steelDetails, boltDetails, m_resultSummary, pn, plasticmod)
                Case 2
                    Return AASHTO_9TH_BOX_Mnx_Mny(shape, steelDetails, boltDetails, m_resultSummary, True, plasticmod, beta_ft, Cp, pe_ftb)
            End Select
        End Function
    End Class

End Module
