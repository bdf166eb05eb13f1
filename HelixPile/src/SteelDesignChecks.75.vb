Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' AISC-360-16, Final Version , November 2016
        ''' </summary>
        ''' <remarks>
        ''' Check the figure flow chart of code and details in AISC-360-16 pages 16.1 - 81
        ''' </remarks>
        ' E3 FLEXURAL BUCKLING OF MEMBERS WITHOUT SLENDER ELEMENTS
        ' E4 FLEXURAL-TORSIONAL BUCKLING OF MEMBERS WITHOUT SLENDER ELEMENTS
        Public Function AISC_360_16_Fcr_E3_E4(ByRef Lambda As Double, ByRef Section As SteelBeamXml.SteelBeamSection, ByRef Report As SteelBeamXml.BeamCheckData, ByRef PageNote As String, ByRef s As List(Of String), ByRef Fe_YY As Double, ByRef Fe_ZZ As Double, ByRef Fez As Double, Optional ByVal code As String = "16") As Double
            ' PassSection starts False and turns True only for the Type values listed below, which
            ' enables the E4 torsional check.
            Dim PassSection As Boolean
            Dim Fe_Torsional As Double
            Dim Fcr As Double
            Dim Msg As String
            ' finding intersection between inelastic and elastic buckling when Lambda = Limit_Lambda. Page 16.1-26 in AISC-360-16
            Dim Limit_Lambda As Double = 4.71 * ((Section.E / Section.Fy) ^ 0.5)
            ''equation AISC-360-16 E3-4 , page 16.1-26
            Dim Fe As Double = (Math.PI ^ 2) * Section.E / (Lambda ^ 2)
            s.Add("Fe = Elastic critical buckling stress " & GeometryHelpers.SecondaryLabel & vbNewLine & "Fe = π²E/(KL/r)² = " & Math.Round(Fe, 2) & " ksi")
            ' Worked case with E = 29000 and Fy = 50: Limit_Lambda = 4.71·√580 ≈ 113.4. Lambda =
            ' 80 gives Fe ≈ 44.7 ksi and, in this inelastic branch, Fcr = 0.658^(50/44.7)·50 ≈
            ' 31.3 ksi. Lambda = 130 gives Fe ≈ 16.9 ksi and the elastic branch's 0.877·Fe ≈ 14.9
            ' ksi. A Lambda exactly equal to the limit stays inelastic.
            If Lambda <= Limit_Lambda Then
                Msg = "Condition : KL/r <= 4.71 x Sqrt(E/Fy) = " & Math.Round(Limit_Lambda, 2) & " (inelastic buckling)"
                s.Add("- " & Msg & vbNewLine)
                Fcr = 0.658 ^ (Section.Fy / Fe) * Section.Fy ''equation AISC-360-16 E3-2
                s.Add("critical stress Fcr = (0.658^(Fy/Fe)) x Fy = " & Math.Round(Fcr, 2) & " ksi, Equation E3-2")
                ' PageNote is ByRef, so the caller's string holds the latest note; the E4 block
                ' below may overwrite it again.
                PageNote = "Fcr has been calculated. Page 16.1-26 - AISC-360-" & code & " (E3-2)"
            Else
                Msg = "Condition : KL/r > 4.71 x Sqrt(E/Fy) = " & Math.Round(Limit_Lambda, 2) & " (elastic buckling)"
                s.Add("- " & Msg & vbNewLine)
                Fcr = 0.877 * Fe ''equation AISC-360-16 E3-3
                Msg = "critical stress Fcr = 0.877Fe = " & Math.Round(Fcr, 2) & " ksi, Equation E3-3"
                s.Add("- " & Msg & vbNewLine)
                PageNote = "Fcr has been calculated. Page 16.1-26 - AISC-360-" & code & " (E3-3)"
            End If
            ' Types 0, 3, 4 and 10 enable the flexural-torsional block; every other Type returns
            ' the E3 Fcr.
            If Section.Type = 0 Then
                PassSection = True
            End If
            If Section.Type = 3 Then
                PassSection = True
            End If
            If Section.Type = 4 Then
                PassSection = True
            End If
            If Section.Type = 10 Then
                PassSection = True
            End If
            If PassSection Then
                Msg = "F.4.3.E4 FLEXURAL-TORSIONAL BUCKLING:"
                s.Add("- " & Msg & vbNewLine)
                Dim Fcr_Torsion As Double
                ' EffectiveLength uses Kx·Lb with the same BinaryResources scale as the
                ' slenderness ratios in Fu_Comp_AISC_360_16. ShearModulus is E times a ratio of
                ' two BinaryResources constants.
                Dim EffectiveLength As Double = Report.Kx * Report.Lb * BinaryResources.GetDouble(95)
                Dim ShearModulus As Double = Section.E * BinaryResources.GetDouble(962) / BinaryResources.GetDouble(624)
                Select Case Section.Type
                    Case 0
                        ' Equation AISC-360-16 E4-2, pages 16.1-38
                        Fe_Torsional = ((Math.PI ^ 2) * Section.E * Section.Cw / (EffectiveLength ^ 2) + ShearModulus * Section.J) * (1 / (Section.Ixx + Section.Iyy))
                        ' Type 0 divides the torsional term by Ixx + Iyy.
                        Msg = "Fez = Elastic torsional buckling stress " & GeometryHelpers.SecondaryLabel & vbNewLine & "Fez = (π²ECw/(KzL)² + GJ) x 1/(Ix + Iy) = " & Math.Round(Fe_Torsional, 2) & " ksi, Equation E4-2"
                        s.Add("- " & Msg & vbNewLine)
                    Case 3
                        ' Type 3 uses the three ByRef Fe_ parameters as slenderness values in
                        ' π²E/x². Fu_Comp_AISC_360_16 passes RT1, RY1 and RX1 into Fe_YY, Fe_ZZ
                        ' and Fez, so FeAxisY comes from RT1, FeAxisZ from RY1, and FeTorsion from
                        ' RX1.
                        Dim FeAxisY As Double = (Math.PI ^ 2) * Section.E / (Fe_YY ^ 2)
                        Dim FeAxisZ As Double = (Math.PI ^ 2) * Section.E / (Fe_ZZ ^ 2)
                        Dim FeTorsion As Double = ((Math.PI ^ 2) * Section.E * Section.Cw / (Fez ^ 2) + ShearModulus * Section.J) * 1 / (Section.A * (Section.rT ^ 2))
                        Dim H As Double = 1
                        ' H is fixed at 1, so the division and the H factor inside the root do not
                        ' change the result.
                        Fe_Torsional = (FeAxisZ + FeTorsion) / H * (1 - Math.Sqrt(1 - BinaryResources.GetDouble(15) * FeAxisZ * FeTorsion * H / ((FeAxisY + FeTorsion) ^ 2)))
                        Msg = "Fe = Elastic flexural-torsional buckling stress = " & Math.Round(Fe_Torsional, 2) & " ksi"
                        s.Add("- " & Msg & vbNewLine)
                End Select
                Msg = "Fcr_E4: Fe is taken as the torsional or flexural-torsional buckling stress"
                ' Fe is reused for the torsional value so that the same E3-2 or E3-3 forms apply
                ' to it.
                Fe = Fe_Torsional
                s.Add("- " & Msg & vbNewLine)
                ' The branch is still chosen by the flexural Lambda against Limit_Lambda, not by
                ' the torsional Fe.
                If Lambda <= Limit_Lambda Then
                    Msg = "Condition : KL/r <= 4.71 x Sqrt(E/Fy) = " & Math.Round(Limit_Lambda, 2) & " (inelastic buckling)"
                    s.Add("- " & Msg & vbNewLine)
                    Fcr_Torsion = 0.658 ^ (Section.Fy / Fe) * Section.Fy
                    s.Add("critical stress Fcr_E4 = (0.658^(Fy/Fe)) x Fy = " & Math.Round(Fcr_Torsion, 2) & " ksi, Equation E3-2")
                    PageNote = "Fcr has been calculated. Page 16.1-26 - AISC-360-" & code & " (E3-2)"
                Else
                    Msg = "Condition : KL/r > 4.71 x Sqrt(E/Fy) = " & Math.Round(Limit_Lambda, 2) & " (elastic buckling)"
                    s.Add("- " & Msg & vbNewLine)
                    Fcr_Torsion = 0.877 * Fe
                    Msg = "critical stress Fcr_E4 = 0.877Fe = " & Math.Round(Fcr_Torsion, 2) & " ksi, Equation E3-3"
                    s.Add("- " & Msg & vbNewLine)
                    PageNote = "Fcr has been calculated. Page 16.1-26 - AISC-360-" & code & " (E3-3)"
                End If
                ' The smaller stress governs; on a tie the E3 value is kept and no governing line
                ' is written.
                If Fcr_Torsion < Fcr Then
                    Fcr = Fcr_Torsion
                    Msg = "Flexural-torsional buckling governs: Fcr = min(Fcr_E3 , Fcr_E4) = Fcr_E4"
                    s.Add("- " & Msg & vbNewLine)
                End If
            End If
            Return Fcr
        End Function

        ''' <summary>
        ''' E7 MEMBERS UNDER FLEXURAL BUCKLING WITH SLENDER ELEMENTS, AISC-360-16 page 16.1-57
        ''' </summary>
        Public Function AISC_360_EQ_E7_3(ByRef Fn As Double, ByRef Lambda As Double, ByRef Lambda_r As Double, ByRef Qs As Double, ByRef Lambda_rs As Double, ByRef Fey As Double, ByRef Fez As Double, ByRef X As FormulaFormatting.FractionBuilder, ByRef st As String) As Double
            '360-16 page 16.1-57
            Dim Fcr As Double
            ' When Lambda <= Lambda_r, Fn is returned unchanged. Otherwise Fez0 =
            ' (Lambda_rs·Lambda_r/Lambda)²·Fez and, with r = √(Fez0/Fey), Fcr = Fn·(1 − Qs·r)·r.
            ' Example: Fn = 100, Lambda_r = 20, Lambda = 25, Lambda_rs = 1, Fez = Fey = 50 and Qs
            ' = 0.2 give Fez0 = 32, r = 0.8 and Fcr = 100·0.84·0.8 = 67.2.
            If Lambda <= Lambda_r Then
                Fcr = Fn
                X.Add_TwoParameterMultiply(st, "Fcr", "", "", st, " = Fn = ", Math.Round(Fcr, 3), " ksi")
            Else
                '360-16 page 16.1-58
                X.Add_SimpleText("E7 Members under Flexural Buckling with slender elements")
                Dim Fez0 As Double = ((Lambda_rs * Lambda_r / Lambda) ^ 2) * Fez
                X.Add_SimpleEqual("Fez₀", "", "(c2 x λr / λ)² x Fy = " & Math.Round(Fez0, 3), "ksi")
                Fcr = Fn * (1 - Qs * Math.Sqrt(Fez0 / Fey)) * Math.Sqrt(Fez0 / Fey)
                X.Add_SimpleEqual(st, "Fcr", st & " = " & Math.Round(Fcr, 3), "ksi")
            End If
            Return Fcr
        End Function

        ''' <summary>
        ''' Sets the four ByRef outputs by Type; any Type not listed leaves them as the caller
        ''' passed them. For the flange ratio, Type 0 uses half of bf over tf and Type 3 the full
        ''' bf.
        ''' </summary>
        Public Sub AISC_360_16_SetLamdasAndLimits(ByRef UserSection As SteelBeamXml.SteelBeamSection, ByRef Lamda As Double, ByRef Lamda_Flange As Double, ByRef Limit_λr_Flange As Double, ByRef Limit_Lambda_r_Web As Double)
            Select Case UserSection.Type
                Case 0
                    Lamda_Flange = UserSection.bf * 0.5 / UserSection.tf
                    Lamda = UserSection.T / UserSection.tw  ''in the AISC code, T represents the distance between fillets, which are the roundings at the junction of
                    ''the web and flanges, and is applied to a rolled section. In the case of a welded section, T is set equal to D, as there are no fillets.
                    Limit_λr_Flange = BinaryResources.GetDouble(967) * (UserSection.E / UserSection.Fy) ^ 0.5
                    Limit_Lambda_r_Web = BinaryResources.GetDouble(969) * (UserSection.E / UserSection.Fy) ^ 0.5
                Case 3
                    Lamda_Flange = UserSection.bf / UserSection.tf
                    Lamda = UserSection.T / UserSection.tw
                    Limit_λr_Flange = BinaryResources.GetDouble(967) * (UserSection.E / UserSection.Fy) ^ 0.5
                    Limit_Lambda_r_Web = BinaryResources.GetDouble(969) * (UserSection.E / UserSection.Fy) ^ 0.5
                ' Types 5 and 6 replace the D/tP ratio with the fixed value 2. All three types use
                ' one limit for both outputs, linear in E/Fy: with E/Fy = 580 it is 0.11·580 =
                ' 63.8.
                Case 1, 5, 6 ''AISC-360-16 table B4.1-A Case: 9
                    Lamda = UserSection.D / UserSection.tP
                    If UserSection.Type <> 1 Then
                        Lamda = 2
                    End If
                    Lamda_Flange = Lamda
                    Limit_λr_Flange = 0.11 * (UserSection.E / UserSection.Fy)
                    Limit_Lambda_r_Web = Limit_λr_Flange
                Case 2 ''AISC-360-16 table B4.1-A Case 6
                    ' Two thicknesses come off the width before dividing: bf = 10 and tP = 0.5
                    ' give (10 − 1)/0.5 = 18, against 1.4·√580 ≈ 33.7 when E/Fy = 580.
                    Lamda_Flange = (UserSection.bf - 2 * UserSection.tP) / UserSection.tP
                    Lamda = (UserSection.D - 2 * UserSection.tP) / UserSection.tP
                    Limit_λr_Flange = 1.4 * (UserSection.E / UserSection.Fy) ^ 0.5
                    Limit_Lambda_r_Web = Limit_λr_Flange
                Case 10 ''AISC-360-16 table B4.1-A case 6
                    Lamda_Flange = (UserSection.bf - 2 * UserSection.tf) / UserSection.tf
                    Lamda = (UserSection.D - 2 * UserSection.tw) / UserSection.tw
                    Limit_λr_Flange = 1.4 * (UserSection.E / UserSection.Fy) ^ 0.5
                    Limit_Lambda_r_Web = Limit_λr_Flange
                Case 7
                    Lamda_Flange = UserSection.bf / UserSection.tf
                    Lamda = UserSection.D / UserSection.tf
                    Limit_λr_Flange = 0.38 * (UserSection.E / UserSection.Fy) ^ 0.5
                    Limit_Lambda_r_Web = Limit_λr_Flange
            End Select
        End Sub
    End Class
End Module
