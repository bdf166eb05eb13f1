Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Computes a lateral-torsional moment by comparing the length term Mp with the limits Lp
        ''' and Lr, writing each step to R1. It returns the result scaled by GetDouble(304). B3safe
        ''' is assigned only in the first branch and keeps the caller's value otherwise.
        ''' </summary>
        Public Function AASHTO_9TH_H_Mnx_LTB(ByRef A1 As SteelBeamXml.SteelBeamSection, ByRef A2 As SteelBeamXml.BeamCheckData, ByRef A3 As ProjectInfoHelper.ProjectInfo2, ByRef CBiz As Double, ByRef R1 As FormulaFormatting.FractionBuilder, ByRef B3safe As Boolean) As Double
            Dim Mnx_LTB As Double
            With R1
                .Add_SimpleText("LTB Check (H.2.2.b):")
            End With
            ' Lp is rT·Sqrt(E/Fy); for rT = 2 and E/Fy = 580 it is about 48.2.
            Dim Lp As Double = A1.rT * Math.Sqrt(A1.E / A1.Fy)
            R1.Formulas.Add("Lp = 1.76ryx*Sqrt(E/Fy) = " & Math.Round(Lp, 2) & Chr(34))
            ' Mp is the product Lb·Kx·Scale, and it is the value compared with Lp and Lr below.
            Dim Mp As Double = A2.Lb * A2.Kx * A3.Scale
            With R1
                .Add_TwoParameterMultiply("Mp", "[M13_2_1]", "L", "K", "Zx", "Mp", CStr(Math.Round(Mp, 2)), Chr(34))
            End With

            Dim Mnx_YLD As Double = A1.Fy * A1.Sxx
            With R1
                .Add_TwoParameterMultiply("Mnx", "[M13_3_1,a]", "Fy", "Sxx", TextDecoder.Decode("", 62298), "Mn(Y)", CStr(Math.Round(Mnx_YLD, 2)), Chr(34))
            End With

            If Mp <= Lp Then
                With R1
                    .Add_SimpleText("Lb<=Lp:")
                End With
                ' Assigning 0 to the Boolean sets B3safe to False.
                B3safe = 0
                Mnx_LTB = CBiz * Mnx_YLD
                With R1
                    .Add_TwoParameterMultiply("Mnx", "[M13_3_1,a]", "Cb", "Mn(Y)", "Mnx", "Mnx", CStr(Math.Round(Mnx_LTB, 2)), Chr(34))
                End With
            Else ' Mp>lp
                ' J_tor adds the web term D·tw³/3 to two identical flange terms of bf·tf³/3·(1 −
                ' 0.63·tf/bf).
                Dim J_tor As Double = A1.D * A1.tw ^ 3 / 3 + A1.bf * A1.tf ^ 3 / 3 * (1 - 0.63 * A1.tf / A1.bf) + A1.bf * A1.tf ^ 3 / 3 * (1 - 0.63 * A1.tf / A1.bf)
                With R1
                    .Add_SimpleEqual("J (in.4)", "", TextDecoder.Decode("", 59562), TextDecoder.Decode("", 61755))
                End With
                With R1
                    .Add_SimpleEqual("J (in.4)", "", CStr(Math.Round(J_tor, BinaryResources.GetInt(3))), Chr(34))
                End With

                Dim Ho As Double = A1.D - A1.tf
                Dim Lr As Double
                ' AASHTO_9TH_fyr appends its candidate lines to R1 here, before the X1 and Lr
                ' lines.
                Dim Fyr As Double = AASHTO_9TH_fyr(A1, R1)
                Dim Xl_1 As Double = Math.Sqrt(1 + 0.78 * (Fyr * A1.Sxx * Ho / (A1.E * J_tor)) ^ 2)
                With R1
                    .Add_SimpleEqual("X1 (ksi)", "X1=", "", CStr(Math.Round(Xl_1, 2)))
                End With
                ' Lr grows with rT and with Sqrt(J_tor/(Sxx·Ho)), and shrinks through E/Fyr as Fyr
                ' rises.
                Lr = 2.78 * A1.rT * (A1.E / Fyr) * Math.Sqrt(J_tor / (A1.Sxx * Ho)) * Math.Sqrt(1 + Xl_1)
                With R1
                    .Add_SimpleEqual("Lr", "[M13_3_4]", "rT", CStr(Math.Round(Lr, 2)) & " in.")
                End With

                If Mp <= Lr Then
                    ' Since Mnx_YLD is Fy·Sxx, the ratio Fy·Sxx/(CBiz·Mnx_YLD) equals 1/CBiz.
                    ' Eccentricity below 1 is raised to 1. With CBiz = 1, Eccentricity ≤ 1, Mp −
                    ' Lp = 30 and Lr − Lp = 120, the factor is 1 − 0.25 = 0.75, so Mnx =
                    ' 0.75·Fy·Sxx.
                    Dim Cbx As Double = Math.Max(A2.Eccentricity, 1) * (1 - A1.Fy * A1.Sxx / (CBiz * Mnx_YLD) * (Mp - Lp) / (Lr - Lp))
                    With R1
                        .Add_SimpleEqual("Cb", "Cb=", "", CStr(Math.Round(Cbx, 2)) & "")
                    End With

                    ' Capping Cbx at 1 keeps this branch at or below Fy·Sxx.
                    Cbx = Math.Min(Cbx, 1)
                    With R1
                        .Add_SimpleEqual("Cb", "AASHTO specifies", CStr(Math.Round(Cbx, 2)), " <= 1.0")
                    End With


                    Mnx_LTB = Cbx * Mnx_YLD
                    With R1
                        .Add_TwoParameterMultiply("Mnx", "[M13_3_2]", "Cb", "Mn(Y)", "Mnx", "Mnx", CStr(Math.Round(Mnx_LTB, 2)), Chr(34))
                    End With
                Else 'Mp>Lr
                    Dim Lambda_ff As Double
                    Dim K_WNA As Double = A1.D / 2 - A1.tf
                    Lambda_ff = A1.bf / Math.Sqrt(BinaryResources.GetDouble(95) * (1 + K_WNA * A1.tw / (3 * A1.bf * A1.tf)))

                    With R1
                        .Add_SimpleEqual("λf", "λf=", "bf/" & CStr(Math.Round(Lambda_ff, 2)), Chr(34))
                    End With

                    ' Beyond Lr, an elastic stress is built from the slenderness Mp/rT, which is
                    ' squared in the divisor and again under the root. Math.Max keeps the
                    ' Eccentricity multiplier at least 1, and multiplying by Sxx turns the stress
                    ' into a moment.
                    Dim Mnx_Elast As Double = Math.Max(A2.Eccentricity, 1) * 161 * A1.E / (Mp / A1.rT) ^ 2 * Math.Sqrt(1 + 0.97 * J_tor * (Mp / A1.rT) ^ 2 / (A1.Sxx * Ho))
                    With R1
                        .Add_SimpleEqual("Mnx(Elas)", "Mnx=", TextDecoder.Decode("", 59951) & GeometryHelpers.SecondaryLabel & "k-ft", TextDecoder.Decode("", 61884))
                    End With
                    With R1
                        .Add_SimpleEqual("Mnx(Elas)", "Mnx=", CStr(Math.Round(Mnx_Elast, 2)), Chr(34))
                    End With

                    Mnx_LTB = Mnx_Elast * A1.Sxx
                    With R1
                        .Add_TwoParameterMultiply("Mnx", "(a13_3_4)", "Mnx(Ela)", "Sxx", "Fy", "Mnx", CStr(Math.Round(Mnx_LTB, 2)), Chr(34))
                    End With
                    Dim Mnx_FLB As Double = CBiz * Mnx_YLD
                    With R1
                        .Add_TwoParameterMultiply("Mnx", "[M13_3_1,a]", "Cb", "Mn(Y)", "Mnx", "Mnx", CStr(Math.Round(Mnx_FLB, 2)), Chr(34))
                    End With
                    ' The elastic moment is capped by CBiz·Fy·Sxx, the same value the first branch
                    ' returns.
                    Mnx_LTB = Math.Min(Mnx_LTB, Mnx_FLB)
                    With R1
                        .Add_SimpleEqual("Mnx", "Mnx= ", CStr(Math.Round(Mnx_LTB, 2)), "Mnx)")
                    End With
                End If 'end If Mp <= Lr Then
            End If

            Mnx_LTB = Mnx_LTB * BinaryResources.GetDouble(304)
            With R1
                .Add_SimpleEqual("Mnx", "Mnx=", CStr(Math.Round(Mnx_LTB, 2)), " kip.ft")
            End With
            Return Mnx_LTB
        End Function


    End Class

End Module
