Partial Module SteelDesignChecks

    Partial Public Class BeamChecker


        ''' <summary>
        ''' Builds a weak-axis moment step by step, appending every intermediate to cr1, and returns
        ''' the factored value unrounded; only the report text is rounded to three places.
        ''' mostrarToler is set True only when the first slenderness branch is taken, and otherwise
        ''' keeps the value the caller passed in.
        ''' </summary>
        Public Function AASHTO_9TH_H_Mny(ByRef secao As SteelBeamXml.SteelBeamSection, ByRef dados As SteelBeamXml.BeamCheckData, ByRef dPar As ProjectInfoHelper.ProjectInfo2, ByRef cr1 As FormulaFormatting.FractionBuilder, ByRef Mny As Double, ByRef mostrarToler As Boolean) As Double
            With cr1
                .Add_SimpleText("i. LTB Inelástico:")
                Dim LTB_inel As Double
                Dim LTB_inel_L As Double
                Dim lam_alma As Double
                ' Type 3 sections use bf/tf and all others use bf/(11·tf). With bf = 8 and tf =
                ' 0.5 that is 16 for Type 3 and 8/5.5 ≈ 1.455 otherwise.
                If secao.Type = 3 Then
                    LTB_inel = secao.bf / secao.tf
                    cr1.Add_TwoParameterFraction(GeometryHelpers.ConfigTextOne, "", "2", "t<sub>f</sub>", "", "", Math.Round(LTB_inel, 3), "")
                Else
                    LTB_inel = secao.bf / (11 * secao.tf)
                    cr1.Add_TwoParameterFraction(GeometryHelpers.ConfigTextOne, "", "11", "t<sub>f</sub>", "", "", Math.Round(LTB_inel, 3), "")
                End If
                ' Both limits scale with Sqrt(E/Fy). For E = 29000 and Fy = 50 that root is about
                ' 24.08, which gives lam_alma ≈ 90.55 here and LTB_inel_L ≈ 12.76 below.
                lam_alma = 3.76 * Math.Sqrt(secao.E / secao.Fy)
                .Add_SimpleText("limite para FLB Inelástico:")
                LTB_inel_L = 0.53 * Math.Sqrt(secao.E / secao.Fy)
                .Formulas.Add("<font face='Symbol'>l</font><sub>y</sub>" & GeometryHelpers.ConfigTextOne & "=" & Math.Round(LTB_inel_L, 3))
                cr1.Add_FractionSimple(GeometryHelpers.ConfigTextOne, "", "", "t<sub>f</sub>", "", "", "", "2", "0.3", "", "", Math.Round(LTB_inel, 3), "")
                .Formulas.Add("<font face='Symbol'>l</font><sub>p</sub>" & GeometryHelpers.ConfigTextOne & "=" & Math.Round(lam_alma, 3))
                Dim LTB_inel_S As Double
                ' The slenderness ratio picks one of three moments. The 1.455 ratio from above
                ' falls in the first branch, so the moment is Fy·Zyy, e.g. 50 × 10 = 500.
                If LTB_inel <= lam_alma Then
                    mostrarToler = True
                    .Add_SimpleText("Zona não afetada pela FLB inelástica")
                    LTB_inel_S = secao.Fy * secao.Zyy
                    .Add_TwoParameterMultiply("M<sub>ny</sub>", "", "1", "", "", "F<sub>y</sub>", Math.Round(LTB_inel_S, 3), "Z<sub>yy</sub>")
                ElseIf LTB_inel > lam_alma And LTB_inel <= LTB_inel_L Then
                    .Add_SimpleText("Zona afetada pela FLB inelástica")
                    ' Xalma is 1.5 minus the Syy/Zyy ratio, and kalma is the excess of the ratio
                    ' over lam_alma divided by 5.7·Sqrt(E/Fy). The factor 1.5 − Xalma·kalma then
                    ' multiplies Fy·Zyy.
                    Dim Xalma As Double = 1.5 - (secao.Syy) / secao.Zyy
                    Dim kalma As Double = (LTB_inel - lam_alma) / (5.7 * Math.Sqrt(secao.E / secao.Fy))
                    LTB_inel_S = (1.5 - Xalma * kalma) * secao.Fy * secao.Zyy
                    .Add_OneParameterMergeTwoParameterFraction("M<sub>ny</sub>", "=", "(1", "", "", "l<sub>y</sub>", "-", "l<sub>p</sub>", "", Math.Round(Xalma, 3), "")
                    .Add_FractionTwoByOne("", "", GeometryHelpers.ConfigTextOne, "=", "", "" & GeometryHelpers.ConfigTextOne, "S<sub>yy</sub>", "", "Z<sub>yy</sub>)F<sub>y</sub>Z<sub>yy</sub>", "", "k<sub>alma</sub>", Math.Round(kalma, 3), "")
                    cr1.Add_ThreeParameterMerge("M<sub>ny</sub>", "=", "(1.5", "", "", "", "", "6.77", "S<sub>yy</sub>", "", "", "", "7.8", "", "", Math.Round(LTB_inel_S, 3), "ksi")
                Else
                    ' This branch stores the constant 1.5, which still passes through the Math.Min
                    ' cap below.
                    .Add_SimpleText("Colapso Local da alma:")
                    LTB_inel_S = 1.5
                End If
                ' The result is capped by 1.6·Fy·Syy for Type 3 and by 1.25·Fy·Syy otherwise. With
                ' Fy = 50 and Syy = 6 the non-Type-3 cap is 375, so min(500, 375) = 375.
                If secao.Type = 3 Then
                    Dim lamb As Double = 1.6 * secao.Syy * secao.Fy
                    .Add_TwoParameterMultiply("M<sub>ny</sub>", "=", "1.6", "", "", "F<sub>y</sub>", Math.Round(lamb, 3), "S<sub>yy</sub>")
                    LTB_inel_S = Math.Min(LTB_inel_S, lamb)
                    .Add_TwoParameterMinComma("M<sub>ny</sub>", "=", "A", "", "", "", Math.Round(LTB_inel_S, 3), "")
                Else
                    Dim lamb As Double = 1.25 * secao.Syy * secao.Fy
                    .Add_TwoParameterMultiply("M<sub>ny</sub>", "=", "1.25", "", "", "F<sub>y</sub>", Math.Round(lamb, 3), "S<sub>yy</sub>")
                    LTB_inel_S = Math.Min(LTB_inel_S, lamb)
                    .Add_TwoParameterMinComma("M<sub>ny</sub>", "=", "A", "", "", "", Math.Round(LTB_inel_S, 3), "")
                End If
                ' The 0.9 factor applies after every branch: 375 becomes 337.5, which is both
                ' reported in k.in and returned.
                LTB_inel_S = LTB_inel_S * 0.9
                .Add_SimpleEqual("M<sub>ny</sub>", "", Math.Round(LTB_inel_S, 3), "k.in")
                Return LTB_inel_S
            End With
        End Function

    End Class

End Module
