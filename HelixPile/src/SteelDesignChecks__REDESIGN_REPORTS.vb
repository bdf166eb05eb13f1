Imports DeepEx2.PostProcessing.AASHTO

Partial Module SteelDesignChecks

    Partial Public Class BeamChecker
        ' SteelBeamSection.Type codes as the section drawings read them (2 box/tube, 3 channel).
        Private Enum AASHTOshapeType
            RECT_TUBE = 2
            ''' <summary>
            ''' Both tube names equal 2, so the test on RECT_TUBE or SQR_TUBE is a single check for
            ''' Type 2.
            ''' </summary>
            SQR_TUBE = 2
            CHANNEL = 3
        End Enum
        ''' <summary>
        ''' Returns the area used for capacity. Type 2 returns gross A at once and writes nothing to
        ''' the report. A Type 3 section first passes a D / tP slenderness gate. The selected flange
        ''' and web elements then lower the gross area by the width each one loses, and the stress
        ''' argument sets how much width stays effective.
        ''' </summary>
        Function AASHTO_9th_A_EFFECTIVE(ByRef section As SteelBeamXml.SteelBeamSection, ByRef flangeOption As Integer, ByRef webOption As Integer,
                                        ByRef report As FormulaFormatting.FractionBuilder,
                                        ByRef info As ProjectInfoHelper.ProjectInfo2,
                                        ByRef webLimit As Double, ByRef flangeLimit As Double, ByRef stress As Double) As Double
            Dim w As Double
            Dim CALCULATE_G_FLANGE As Boolean
            Dim FLANGE_C1 As Double, FLANGE_C2 As Double, FLANGE_C3 As Double, FLANGE_G As Double
            Dim WEB_G As Double
            Dim FLANGE_BE As Double, WEB_BE As Double
            Dim A_NET As Double
            Dim WITH_LIPS As Boolean
            Dim FLANGE_T As Double
            Dim WITH_LIPS2 As Boolean
            w = section.A
            If section.Type = AASHTOshapeType.RECT_TUBE Or section.Type = AASHTOshapeType.SQR_TUBE Then
                AASHTO_9th_A_EFFECTIVE = w
                GoTo ExitProc
            End If
            If section.Type = AASHTOshapeType.CHANNEL Then CALCULATE_G_FLANGE = True
            Dim SLENDERNESS As Double
            Dim LIMIT1 As Double
            Dim LIMIT2 As Double
            ' For Type 3 the gate compares D / tP with 0.97·E/Fy and 1.052·E/Fy; E = 29000 and Fy
            ' = 50 give 562.6 and 605.16. At or below the first limit the gross area is returned.
            ' Between the two limits the code goes on to the width reductions. Above the second it
            ' returns 0.00001, which keeps the area positive.
            If CALCULATE_G_FLANGE Then
                SLENDERNESS = section.D / section.tP
                LIMIT1 = 0.97 * section.E / section.Fy
                LIMIT2 = 1.052 * section.E / section.Fy
                report.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 63019), "", TextDecoder.Decode("", 62676), "", "", "", TextDecoder.Decode("", 58895), TextDecoder.Decode("", 57910), "", "", Math.Round(LIMIT1, 3), TextDecoder.Decode("", 58431))
                report.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59686), "", TextDecoder.Decode("", 59298), "", "", "", TextDecoder.Decode("", 58895), TextDecoder.Decode("", 57910), "", "", Math.Round(LIMIT2, 3), TextDecoder.Decode("", 58431))
                report.Add_FractionSimple(TextDecoder.Decode("", 57890), TextDecoder.Decode("", 60598), "", TextDecoder.Decode("", 59532), "", "", "", TextDecoder.Decode("", 63243), TextDecoder.Decode("", 57861), "", "", Math.Round(SLENDERNESS, 3), "")
                If SLENDERNESS <= LIMIT1 Then
                    report.Add_SimpleText(TextDecoder.Decode("", 58177) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63019))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61049), TextDecoder.Decode("", 61511), Math.Round(section.A, info.Precision), info.Texture & TextDecoder.Decode("", 61716))
                    AASHTO_9th_A_EFFECTIVE = w
                    Exit Function
                ElseIf SLENDERNESS > LIMIT1 And SLENDERNESS <= LIMIT2 Then
                    report.Add_SimpleText(TextDecoder.Decode("", 58713) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63306) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59686))
                    report.Add_FractionSimple(TextDecoder.Decode("", 62501), TextDecoder.Decode("", 59686), "", TextDecoder.Decode("", 59532), "", "", "", TextDecoder.Decode("", 63243), TextDecoder.Decode("", 57861), "", "", Math.Round(SLENDERNESS, 3), "")
                Else
                    report.Add_SimpleText(TextDecoder.Decode("", 58595) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58932))
                    AASHTO_9th_A_EFFECTIVE = 0.00001
                    Exit Function
                End If
            End If
            Dim WIDTHS As New List(Of Double)
            Dim EFFECTIVE_WIDTHS As New List(Of Double)
            Dim THICKNESSES As New List(Of Double)
            ' The flange thickness starts at section.tw and goes ByRef into AASHTO_9TH_SET_C1C2C3
            ' together with the width G and the lip flag, so that call may change it. When the
            ' flag comes back True, the element's width, effective width and thickness are added
            ' twice.
            If flangeOption > 0 Then
                FLANGE_T = section.tw
                report.Add_SimpleText(TextDecoder.Decode("", 58093))
                AASHTO_9TH_SET_C1C2C3(section, True, FLANGE_C1, FLANGE_C2, FLANGE_C3, FLANGE_G, FLANGE_T, WITH_LIPS2)
                report.Add_SimpleEqual(TextDecoder.Decode("", 57898), TextDecoder.Decode("", 60598), Math.Round(FLANGE_C1, 3), TextDecoder.Decode("", 58431))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57898), TextDecoder.Decode("", 59686), Math.Round(FLANGE_C2, 3), TextDecoder.Decode("", 58431))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57898), TextDecoder.Decode("", 58152), Math.Round(FLANGE_C3, 3), TextDecoder.Decode("", 58431))
                FLANGE_BE = AASHTO_9TH_be(FLANGE_G, FLANGE_T, flangeLimit, section.Fy, stress, FLANGE_C1, FLANGE_C2, FLANGE_C3, report)
                EFFECTIVE_WIDTHS.Add(FLANGE_BE)
                WIDTHS.Add(FLANGE_G)
                THICKNESSES.Add(FLANGE_T)
                If WITH_LIPS2 Then
                    EFFECTIVE_WIDTHS.Add(FLANGE_BE)
                    WIDTHS.Add(FLANGE_G)
                    THICKNESSES.Add(FLANGE_T)
                End If
            End If
            Dim WEB_T As Double
            ' The web call reuses the FLANGE_C1 to FLANGE_C3 variables. The flange coefficients
            ' must therefore be used in AASHTO_9TH_be before this call overwrites them.
            If webOption > 0 Then
                WEB_T = section.tw
                report.Add_SimpleText(TextDecoder.Decode("", 61391))
                AASHTO_9TH_SET_C1C2C3(section, False, FLANGE_C1, FLANGE_C2, FLANGE_C3, WEB_G, WEB_T, WITH_LIPS)
                report.Add_SimpleEqual(TextDecoder.Decode("", 57898), TextDecoder.Decode("", 60598), Math.Round(FLANGE_C1, 3), TextDecoder.Decode("", 58431))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57898), TextDecoder.Decode("", 59686), Math.Round(FLANGE_C2, 3), TextDecoder.Decode("", 58431))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57898), TextDecoder.Decode("", 58152), Math.Round(FLANGE_C3, 3), TextDecoder.Decode("", 58431))
                WEB_BE = AASHTO_9TH_be(WEB_G, WEB_T, webLimit, section.Fy, stress, FLANGE_C1, FLANGE_C2, FLANGE_C3, report)
                EFFECTIVE_WIDTHS.Add(WEB_BE)
                WIDTHS.Add(WEB_G)
                THICKNESSES.Add(WEB_T)
                If WITH_LIPS Then
                    EFFECTIVE_WIDTHS.Add(WEB_BE)
                    WIDTHS.Add(WEB_G)
                    THICKNESSES.Add(WEB_T)
                End If
            End If
            ' Each entry removes (width - effective width) × thickness from A. For A = 10, width
            ' 6, effective width 4.5 and thickness 0.2, it removes 0.3 and gives 9.7, or 9.4 when
            ' the lips double the entry. The result never falls below 0.00001, and with no entries
            ' the gross area is returned.
            A_NET = w
            If EFFECTIVE_WIDTHS.Count = 0 Then
                AASHTO_9th_A_EFFECTIVE = A_NET
            Else
                For i = 0 To EFFECTIVE_WIDTHS.Count - 1
                    A_NET += -(WIDTHS(i) - EFFECTIVE_WIDTHS(i)) * THICKNESSES(i)
                Next
                AASHTO_9th_A_EFFECTIVE = Math.Max(A_NET, 0.00001)
            End If
ExitProc:
        End Function
        ''' <summary>
        ''' Computes Fel as (c2 × limitRatio / (width / thickness)) raised to 1/4, times
        ''' yieldStress, and writes it to the report. With c2 = 1.5, limitRatio = 20 and
        ''' width/thickness = 30 the base is 1, so Fel equals yieldStress.
        ''' </summary>
        Function AASHTO_9TH_Fel(ByRef width As Double, ByRef thickness As Double, ByRef yieldStress As Double, ByRef limitRatio As Double, ByRef c2 As Double, ByRef report As FormulaFormatting.FractionBuilder) As Double
            Dim FEL = (c2 * limitRatio / (width / thickness)) ^ (1 / 4) * yieldStress
            report.Add_SimpleText(TextDecoder.Decode("", 61735) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63041) & Math.Round(FEL, 3) & TextDecoder.Decode("", 61483))
            Return FEL
        End Function
        ''' <summary>
        ''' An element is fully effective when width/thickness is at most limitRatio × √(yieldStress
        ''' / stress). Beyond that, the width is scaled by (1 - c1·√(Fel/stress))·√(Fel/stress) -
        ''' c3. With Fel/stress = 1, c1 = 0.2 and c3 = 0 the width falls to 80 percent. Fel is
        ''' reported even when the full width is kept.
        ''' </summary>
        Function AASHTO_9TH_be(ByRef width As Double, ByRef thickness As Double, ByRef limitRatio As Double, ByRef yieldStress As Double, ByRef stress As Double, ByRef c1 As Double, ByRef c2 As Double, ByRef c3 As Double, ByRef report As FormulaFormatting.FractionBuilder) As Double
            Dim Fel = AASHTO_9TH_Fel(width, thickness, yieldStress, limitRatio, c2, report)
            If width / thickness <= limitRatio * Math.Sqrt(yieldStress / stress) Then
                AASHTO_9TH_be = width
            Else
                AASHTO_9TH_be = width * ((1 - c1 * Math.Sqrt(Fel / stress)) * Math.Sqrt(Fel / stress) - c3)
            End If
        End Function
        ''' <summary>
        ''' Gets the critical load from AASHTO_9TH_Pcr_Pn and turns it into a stress, FinalQs = Pcr
        ''' / A, returned through the ByRef argument. That stress must exist before
        ''' AASHTO_9th_A_EFFECTIVE is called, since it is passed there. The result is FinalQs times
        ''' the effective area: Pcr 400 and A 10 give 40, and an effective area of 9.7 gives 388.
        ''' </summary>
        Function AASHTO_9TH_Pn(ByRef section As SteelBeamXml.SteelBeamSection, ByRef checkData As SteelBeamXml.BeamCheckData, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder, ByRef flangeOption As Integer, ByRef webOption As Integer, ByRef webLimit As Double, ByRef flangeLimit As Double, ByRef FinalQs As Double) As Double
            Dim u As Double
            Dim Pcr_Pn As Double
            u = section.A
            report.Add_SimpleText(TextDecoder.Decode("", 62187))
            Pcr_Pn = AASHTO_9TH_Pcr_Pn(section, checkData, info, report)
            FinalQs = Pcr_Pn / section.A
            report.Add_FractionSimple(TextDecoder.Decode("", 57812), TextDecoder.Decode("", 61673), "", TextDecoder.Decode("", 59937), TextDecoder.Decode("", 61673), "", "", TextDecoder.Decode("", 59436), TextDecoder.Decode("", 57760), "", "", Math.Round(FinalQs, 2), TextDecoder.Decode("", 62984))
            u = AASHTO_9th_A_EFFECTIVE(section, flangeOption, webOption, report, info, webLimit, flangeLimit, FinalQs)
            AASHTO_9TH_Pn = FinalQs * u
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59937), TextDecoder.Decode("", 59915), TextDecoder.Decode("", 57812), TextDecoder.Decode("", 61673), TextDecoder.Decode("", 59436), TextDecoder.Decode("", 62380), Math.Round(AASHTO_9TH_Pn, 3), info.Material & TextDecoder.Decode("", 59101))
        End Function
        ''' <summary>
        ''' Starts from the yield load Fy × A and the governing elastic load from AASHTO_9TH_Pe, and
        ''' returns the critical load, not a ratio. For Pn / Pe up to 2.25 the result is
        ''' 0.658^(Pn/Pe) × Pn; above that it is 0.877 × Pe. Fy 50, A 10 and Pe 1000 give Pn 500, a
        ''' ratio of 0.5 and about 405.6. A Pe of 0 makes the ratio infinite and the result 0.
        ''' </summary>
        Function AASHTO_9TH_Pcr_Pn(ByRef section As SteelBeamXml.SteelBeamSection, ByRef checkData As SteelBeamXml.BeamCheckData, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder) As Double
            Dim Pn = section.Fy * section.A
            Dim Pe As Double, Pcr_Pn As Double
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59718), TextDecoder.Decode("", 62222), TextDecoder.Decode("", 61063), TextDecoder.Decode("", 62403), TextDecoder.Decode("", 62036), TextDecoder.Decode("", 63433), Math.Round(Pn, 3), info.Material)
            Pe = AASHTO_9TH_Pe(section, checkData, info, report)
            Pcr_Pn = Pn / Pe
            report.Add_FractionSimple(TextDecoder.Decode("", 63045), TextDecoder.Decode("", 58730), "", TextDecoder.Decode("", 59718), TextDecoder.Decode("", 62222), "", "", TextDecoder.Decode("", 59718), TextDecoder.Decode("", 57944), "", "", Math.Round(Pcr_Pn, 3), TextDecoder.Decode("", 63433))
            If Pcr_Pn <= 2.25 Then
                report.Add_SimpleText(TextDecoder.Decode("", 58368))
                AASHTO_9TH_Pcr_Pn = (0.658 ^ Pcr_Pn) * Pn
                report.Add_OneParameterMultiplyLastParenthesesPower(TextDecoder.Decode("", 59718), TextDecoder.Decode("", 62755), TextDecoder.Decode("", 59718), TextDecoder.Decode("", 62222), TextDecoder.Decode("", 58871), "", TextDecoder.Decode("", 60692), Math.Round(AASHTO_9TH_Pcr_Pn, info.Style), TextDecoder.Decode("", 63538))
            Else
                report.Add_SimpleText(TextDecoder.Decode("", 57824))
                AASHTO_9TH_Pcr_Pn = 0.877 * Pe
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59718), TextDecoder.Decode("", 62755), TextDecoder.Decode("", 57742), "", TextDecoder.Decode("", 59718), TextDecoder.Decode("", 57944), Math.Round(AASHTO_9TH_Pcr_Pn, info.Style), TextDecoder.Decode("", 61162))
            End If
        End Function

        ' COMBINED PE
        Function AASHTO_9TH_Pe(ByRef section As SteelBeamXml.SteelBeamSection, ByRef checkData As SteelBeamXml.BeamCheckData, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder) As Double
            ' Builds a list of buckling cases from the section Type and returns the smallest load
            ' among them. Types 0 and 10 always take case 0, and add case 1 only when Lb × Kx
            ' exceeds Ly × Ky. Types 3 and 4 take cases 0 and 2. Types 1, 2, 5 and 7 take case 0
            ' alone. Any other Type adds no case, so the result stays 0.
            Dim Cases As New List(Of Integer)
            Dim Pes As New List(Of Double)

            Select Case section.Type
                Case 0, 10
                    Cases.Add(0)
                    If (checkData.Lb * checkData.Kx > checkData.Ly * checkData.Ky) = True Then Cases.Add(1)
                Case 3, 4
                    Cases.Add(0)
                    Cases.Add(2)
                Case 1
                    Cases.Add(0)
                Case 2
                    Cases.Add(0)
                Case 7
                    Cases.Add(0)
                Case 5
                    Cases.Add(0)
            End Select
            Dim Pe As Double
            Dim A As Double, B As Double
            For Each CaseNo As Integer In Cases
                Select Case CaseNo
                    Case 0
                        report.Add_SimpleText(TextDecoder.Decode("", 57902))
                        report.Add_SimpleText(TextDecoder.Decode("", 62230))
                        ' Case 0 takes the smaller Euler_Buckling_Load result about the two axes.
                        ' Each one uses E, that axis's inertia and that axis's effective length L
                        ' × K.
                        A = Euler_Buckling_Load(section.E, section.Ixx, checkData.Lx * checkData.Kx, info, report, TextDecoder.Decode("", 59264), TextDecoder.Decode("", 58558), TextDecoder.Decode("", 62111), TextDecoder.Decode("", 58376))
                        B = Euler_Buckling_Load(section.E, section.Iyy, checkData.Ly * checkData.Ky, info, report, TextDecoder.Decode("", 59364), TextDecoder.Decode("", 62694), TextDecoder.Decode("", 63604), TextDecoder.Decode("", 58376))
                        Pe = Math.Min(A, B)
                    Case 1
                        report.Add_SimpleText(TextDecoder.Decode("", 57619))
                        Pe = AASHTO_9TH_PE_TB_FTB(section, section.Fy, info, checkData, report)
                    Case 2
                        report.Add_SimpleText(TextDecoder.Decode("", 59726))
                        Pe = AASHTO_9TH_PE_TB_FTB_EQ_6_9_4_1_3_2(section, checkData, info, report)
                End Select
                ' Every case's load is appended, and the return value is seeded with the latest
                ' one, so the loop below leaves the minimum. Loads of 800 and 650 return 650.
                Pes.Add(Pe)
                AASHTO_9TH_Pe = Pe
            Next

            For Each P As Double In Pes
                AASHTO_9TH_Pe = Math.Min(P, AASHTO_9TH_Pe)
            Next

        End Function

    End Class

End Module
