Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' 7.5.3.5.1
        ''' AASHTO_9TH_PIPE_HSS_Mnx_Mny: Function to compute y-axis/x-axis moment of pipe/HSS section
        ''' </summary>
        Public Function AASHTO_9TH_PIPE_HSS_Mnx_Mny(ByRef Steel As SteelBeamXml.SteelBeamSection, ByRef Steel_Level As SteelBeamXml.BeamCheckData, ByRef AISC360_Sec As ProjectInfoHelper.ProjectInfo2, ByRef c_Report As FormulaFormatting.FractionBuilder, ByRef Major_Bending As Boolean, ByRef Flag_is_Noncompact As Boolean) As Double
            'D/tp
            Dim lam_f As Double = (0.045 * Steel.E / Steel.Fy)
            ' λ is the wall slenderness D/tP. Each limit below is a fixed coefficient times E/Fy,
            ' so all three limits move together when Fy changes.
            Dim λ = Steel.D / Steel.tP

            'Report
            c_Report.Add_FractionSimple(GeometryHelpers.ConfigTextOne, "λ", "", "D", "", "", "", "t", "p", "", "", CStr(Math.Round(λ, 2)), "(7.5.3.5.1)")

            c_Report.Add_FractionSimple(GeometryHelpers.ConfigTextOne, "λf", "", "0.045", "E", "", "", "F", "y", "", "", CStr(Math.Round(lam_f, 2)), "(7.5.3.5.1)")

            ' A section over the λf limit gets no capacity. The method returns 0 before the
            ' compactness limits are reported and before the 1.1 factor, so callers see a zero
            ' moment rather than an error. Example: D = 10 and tP = 0.5 give λ = 20; with E =
            ' 29000 and Fy = 50, λf = 0.045 × 580 = 26.1, so the check continues.
            If λ > lam_f Then
                'Report
                c_Report.Add_SimpleText("λ > λf" & GeometryHelpers.ConfigTextOne & "The section is not permitted")
                Return 0
            End If

            ' λp is the compact limit: a λ at or below it takes the plastic moment Z·Fy.
            Dim lam_P = 0.19 * Steel.E / Steel.Fy
            'Report
            c_Report.Add_FractionSimple(GeometryHelpers.ConfigTextOne, "λp", "", "0.19", "E", "", "", "F", "y", "", "", CStr(Math.Round(lam_P, 2)), "(7.5.3.5.1)")

            Dim Mn_1 As Double

            'If λ <= λp --------------------------------------------------------------------
            If λ <= lam_P Then
                ' Flag_is_Noncompact is a ByRef output, so the caller reads back this assignment;
                ' 0 converts to False.
                Flag_is_Noncompact = 0
                c_Report.Add_SimpleText(GeometryHelpers.ConfigTextOne & "λ ≤ λp" & GeometryHelpers.ConfigTextOne & "The section is compact")
                'Mn = Compact case------------------------------
                If Major_Bending Then
                    ' Major_Bending picks the axis: Zxx and Sxx for x, Zyy and Syy for y.
                    ' Continuing the example with Zxx = 40, Mn = 40 × 50 = 2000 before the 1.1
                    ' factor.
                    Mn_1 = Steel.Zxx * Steel.Fy
                    c_Report.Add_TwoParameterMultiply("Mn", "x", "Z", "x", "F", "y", CStr(Math.Round(Mn_1, 2)), "(7.5.3.5.3-1)")
                Else
                    Mn_1 = Steel.Zyy * Steel.Fy
                    c_Report.Add_TwoParameterMultiply("Mn", "y", "Z", "y", "F", "y", CStr(Math.Round(Mn_1, 2)), "(7.5.3.5.3-1)")
                End If
            Else
                ' Despite its name, λp here holds the upper limit 0.505·E/Fy, which the report
                ' labels λr.
                Dim λp = 0.505 * Steel.E / Steel.Fy
                'Report
                c_Report.Add_FractionSimple(GeometryHelpers.ConfigTextOne, "λr", "", "0.505", "E", "", "", "F", "y", "", "", CStr(Math.Round(λp, 2)), "(7.5.3.5.1)")

                If λ <= λp Then
                    'Noncompact case
                    If Major_Bending Then
                        ' Noncompact strength adds 0.021·E/λ to Fy and multiplies the sum by the
                        ' elastic modulus, so the stress rises as λ falls.
                        Mn_1 = (0.021 * Steel.E / λ + Steel.Fy) * Steel.Sxx
                        c_Report.Add_SimpleEqual("Mn", "x", "(0.021 * E / λ + Fy)" & GeometryHelpers.ConfigTextOne & " * Sx = " & CStr(Math.Round(Mn_1, 2)), "(7.5.3.5.3-2)")
                    Else
                        Mn_1 = (0.021 * Steel.E / λ + Steel.Fy) * Steel.Syy
                        c_Report.Add_SimpleEqual("Mn", "y", "(0.021 * E / λ + Fy)" & GeometryHelpers.ConfigTextOne & " * Sy = " & CStr(Math.Round(Mn_1, 2)), "(7.5.3.5.3-2)")
                    End If
                Else
                    'Slender case
                    If Major_Bending Then
                        ' Slender sections use the critical stress Fcr = 0.34·E/λ times the
                        ' elastic modulus.
                        Dim Fcr = 0.34 * Steel.E / λ
                        'Report
                        c_Report.Add_FractionSimple("F", "cr", "", "0.34", "E", "", "", GeometryHelpers.ConfigTextOne, "λ", "", "", CStr(Math.Round(Fcr, 2)), "(7.5.3.5.3-3)")
                        Mn_1 = Fcr * Steel.Sxx
                        c_Report.Add_TwoParameterMultiply("Mn", "x", "S", "x", "F", "y", CStr(Math.Round(Mn_1, 2)), "(7.5.3.5.3-2)")
                    Else
                        Dim Fcr = 0.34 * Steel.E / λ
                        'Report
                        c_Report.Add_FractionSimple("F", "cr", "", "0.34", "E", "", "", GeometryHelpers.ConfigTextOne, "λ", "", "", CStr(Math.Round(Fcr, 2)), "(7.5.3.5.3-3)")
                        Mn_1 = Fcr * Steel.Syy
                        c_Report.Add_TwoParameterMultiply("Mn", "y", "S", "y", "F", "y", CStr(Math.Round(Mn_1, 2)), "(7.5.3.5.3-2)")
                    End If
                End If
            End If

            ' Every branch that reaches here scales the nominal moment by 1.1, so in the running
            ' example 2000 becomes 2200. The reported value and the returned value are both this
            ' scaled figure.
            Mn_1 *= 1.1

            'Report
            If Major_Bending Then
                c_Report.Add_SimpleEqual("Mn", "x", CStr(Math.Round(Mn_1, 2)), "(1.1 Mn)")
            Else
                c_Report.Add_SimpleEqual("Mn", "y", CStr(Math.Round(Mn_1, 2)), "(1.1 Mn)")
            End If

            Return Mn_1
        End Function
    End Class
End Module
