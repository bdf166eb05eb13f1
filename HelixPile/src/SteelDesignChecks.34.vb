Partial Module SteelDesignChecks
    Partial Class BeamChecker

        ''' <summary>
        ''' Computes a channel moment in four steps. The effective length Lp is compared with Lr,
        ''' the moment is either interpolated or taken as Fcr·Sxx, the result is capped at My, and
        ''' it is then scaled by a stored factor. Coefficients come from BinaryResources.GetDouble
        ''' by index and labels from TextDecoder.Decode. Displayed numbers are rounded to GetInt(2)
        ''' places, while the returned value is not.
        ''' </summary>
        Public Function AASHTO_9TH_Channel_Mnx(ByRef SteelSection As SteelBeamXml.SteelBeamSection, ByRef SteelFactors As SteelBeamXml.BeamCheckData, ByRef Force As ProjectInfoHelper.ProjectInfo2, ByRef Mmax_Steps As FormulaFormatting.FractionBuilder) As Double
            ' Lp is the product Lb·Kx·Scale, e.g. 120 × 1 × 1 = 120; it is the length tested
            ' against Lr below.
            Dim Lp As Double = SteelFactors.Lb * SteelFactors.Kx * Force.Scale

            ' Mp is a coefficient times rY·Sqrt(E/Fy) and acts as the lower length bound of the
            ' interpolation, so Lp equal to Mp yields the full Eccentricity·My.
            Dim Mp As Double = BinaryResources.GetDouble(971) * SteelSection.rY * Math.Sqrt(SteelSection.E / SteelSection.Fy)
            Mmax_Steps.Formulas.Add(TextDecoder.Decode("{1 < }^{L_{p}}} = ", 60298) & Math.Round(Mp, BinaryResources.GetInt(2)) & TextDecoder.Decode("K-in", 61999))

            Dim Lr, X1, BF, J_Lr As Double

            ' X1 = Sqrt(Iyy·Cw)/Sxx; for example, Iyy = 4, Cw = 100 and Sxx = 10 give 20/10 = 2.
            ' X1 enters Lr and scales Lp in the Fcr branch, and an Sxx of zero makes it infinite.
            X1 = Math.Sqrt(SteelSection.Iyy * SteelSection.Cw) / SteelSection.Sxx
            Mmax_Steps.Add_SimpleEqual(TextDecoder.Decode("{1r}}^{y}}^{2}}}^{C_{w}}}}/ {S}^{x}}^{2}}} =", 62319), TextDecoder.Decode("", 58592), TextDecoder.Decode("Sqrt (", 61184) & Math.Round(X1, BinaryResources.GetInt(2)), TextDecoder.Decode("in", 61179))

            ' h_bf is D − tf and serves as the depth term in BF, J_Lr, Lr and Fcr.
            Dim h_bf As Double = SteelSection.D - SteelSection.tf
            Mmax_Steps.Add_TwoParameterSubtract(TextDecoder.Decode("{h = d - 2*k}_{des}}", 60135), TextDecoder.Decode("in", 61361), TextDecoder.Decode("d", 57721), "", TextDecoder.Decode("k", 58073), TextDecoder.Decode("in", 59003), Math.Round(h_bf, BinaryResources.GetInt(2)), TextDecoder.Decode("in", 61477))
            BF = BinaryResources.GetDouble(17) * h_bf * Math.Sqrt(SteelSection.Iyy / SteelSection.Cw)
            Mmax_Steps.Formulas.Add(TextDecoder.Decode("{b}_{f}}}^{5}/ (h)>", 57457) & Math.Round(BF, BinaryResources.GetInt(2)) & TextDecoder.Decode("in/K", 62305))

            Dim My As Double = SteelSection.Fy * SteelSection.Zxx
            ' E appears in both the numerator and the denominator, so J_Lr depends only on
            ' Sxx·h_bf/(J·BF) and the stored coefficients. A zero J or BF makes it non-finite.
            J_Lr = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(978) * (BinaryResources.GetDouble(2) * SteelSection.E * SteelSection.Sxx * h_bf / (SteelSection.E * SteelSection.J * BF))
            Mmax_Steps.Add_SimpleEqual(TextDecoder.Decode("{{S}^{x}}}^{2}{h}_{0}}/ {J}) ^ {2}", 57884), TextDecoder.Decode("", 63711), TextDecoder.Decode("", 58691), TextDecoder.Decode("= ", 61283) & Math.Round(J_Lr, BinaryResources.GetInt(2)))
            Mmax_Steps.Add_TwoParameterMultiply(TextDecoder.Decode("{F}^{y} {S}_{y}}", 62545), TextDecoder.Decode("", 62344), TextDecoder.Decode("In equation 6.12-4 or 6.12-5 F_cr can be found", 59003), TextDecoder.Decode("K-in", 57973), TextDecoder.Decode("M_y", 59593), TextDecoder.Decode("=", 59122), Math.Round(My, BinaryResources.GetInt(2)), TextDecoder.Decode("k-in", 61561))

            ' A negative J_Lr makes Math.Sqrt return NaN, which makes Lr NaN. The Lp <= Lr test is
            ' then False, so the Fcr branch is taken.
            Lr = BinaryResources.GetDouble(888) * X1 * (SteelSection.E / (BinaryResources.GetDouble(2) * SteelSection.Fy)) * Math.Sqrt(SteelSection.J / (SteelSection.Sxx * h_bf)) * Math.Sqrt(BinaryResources.GetDouble(9) + Math.Sqrt(J_Lr))
            Mmax_Steps.Add_SimpleEqual(TextDecoder.Decode("{1}^{r}}""", 59153), TextDecoder.Decode("", 62319), TextDecoder.Decode("", 60523), Math.Round(Lr, BinaryResources.GetInt(2)) & TextDecoder.Decode("in", 61396))

            Dim Mn As Double
            If Lp <= Lr Then
                ' Linear interpolation on length: Lp = Mp leaves Eccentricity·My, and Lp = Lr
                ' leaves Eccentricity·GetDouble(2)·Fy·Sxx. Lr equal to Mp divides by zero.
                Mn = SteelFactors.Eccentricity * (My - (My - BinaryResources.GetDouble(2) * SteelSection.Fy * SteelSection.Sxx) * (Lp - Mp) / (Lr - Mp))
                Mmax_Steps.Add_SimpleEqual(TextDecoder.Decode("{M}_{n}", 62545), TextDecoder.Decode("", 61574), TextDecoder.Decode("= ", 57911) & Math.Round(Mn, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62416))
            Else
                ' Fcr falls as Lp/X1 grows, because that ratio raised to GetDouble(11) divides E.
                ' The same power also appears under the root, and Eccentricity scales the stress
                ' before Sxx turns it into a moment.
                Dim Fcr As Double = SteelFactors.Eccentricity * BinaryResources.GetDouble(953) * SteelSection.E / ((Lp / X1) ^ BinaryResources.GetDouble(11)) * Math.Sqrt(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(832) * (SteelSection.J * BF / (SteelSection.Sxx * h_bf)) * ((Lp / X1) ^ BinaryResources.GetDouble(11)))
                Mmax_Steps.Add_SimpleEqual(TextDecoder.Decode("{F}_{cr}= ", 60006), TextDecoder.Decode("", 62988), TextDecoder.Decode("", 62427) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode(" ", 58159) & Math.Round(Fcr, BinaryResources.GetInt(2)), TextDecoder.Decode("K/r{^{2}}}", 57781))
                Mn = Fcr * SteelSection.Sxx
                Mmax_Steps.Add_TwoParameterMultiply(TextDecoder.Decode("{M}_{n}}}", 62545), TextDecoder.Decode("", 61574), TextDecoder.Decode("F}_{cr}} {S}_{s}}={", 60006), TextDecoder.Decode("in", 62988), TextDecoder.Decode("F", 62459), TextDecoder.Decode("", 59122), Math.Round(Mn, BinaryResources.GetInt(2)), TextDecoder.Decode("k-in", 61907))
            End If
            ' My (Fy·Zxx) caps both branches, so an Eccentricity above 1 cannot lift Mn past it.
            Mn = Math.Min(Mn, My)
            Mmax_Steps.Add_TwoParameterMinComma(TextDecoder.Decode("{M}_{n}}}", 62545), TextDecoder.Decode("", 61574), TextDecoder.Decode("M}_{n}}}", 62545), TextDecoder.Decode("", 61574), TextDecoder.Decode("M}_{n}}}", 62545), TextDecoder.Decode("", 62344), Math.Round(Mn, BinaryResources.GetInt(2)), TextDecoder.Decode("k-in", 61561))

            ' GetDouble(304) is the same final factor that AASHTO_9TH_H_Mnx_LTB applies.
            Mn *= BinaryResources.GetDouble(304)
            Mmax_Steps.Add_SimpleEqual(TextDecoder.Decode("{M}_{n}}}""=", 62545), TextDecoder.Decode("", 61574), Math.Round(Mn, BinaryResources.GetInt(2)), TextDecoder.Decode("K-in", 57536))

            Return Mn
        End Function

        ''' <summary>
        ''' Returns Max(Min(first, second), third) of three stress candidates and writes the
        ''' candidates and both comparisons to Mmax_Steps. AASHTO_9TH_H_MnxLocal and
        ''' AASHTO_9TH_H_Mnx_LTB both call it, so these lines appear inside their reports.
        ''' </summary>
        Public Function AASHTO_9TH_fyr(ByRef SteelSection As SteelBeamXml.SteelBeamSection, ByRef Mmax_Steps As FormulaFormatting.FractionBuilder) As Double
            Dim Const_FyrT As Double = BinaryResources.GetDouble(2) * SteelSection.Fy
            ' Multiplication and division bind before addition, so this is GetDouble(9)·Fy·Sxx/Sxx
            ' + Fy, where Sxx cancels when nonzero. An Sxx of zero gives 0/0 = NaN, which Math.Min
            ' and Math.Max below carry through to the result.
            Dim Const_Fyr_cIf1_2 As Double = BinaryResources.GetDouble(9) * SteelSection.Fy * SteelSection.Sxx / SteelSection.Sxx + SteelSection.Fy
            Dim Const_Fyr_eif As Double = BinaryResources.GetDouble(17) * SteelSection.Fy

            Mmax_Steps.Add_SimpleText(TextDecoder.Decode("{F}_{y}}r}} must be taken as the lesser of the following:", 58282))
            Mmax_Steps.Add_TwoParameterMultiply(TextDecoder.Decode("{", 63547), TextDecoder.Decode("F}", 60267), TextDecoder.Decode("y}", 63324), "", TextDecoder.Decode("", 58373), TextDecoder.Decode("F}", 58654), Math.Round(Const_FyrT, BinaryResources.GetInt(2)), TextDecoder.Decode("ksi", 58992))
            Mmax_Steps.Add_FractionTwoByOneMergeParameter(TextDecoder.Decode("{", 63547), TextDecoder.Decode("F}", 60362), TextDecoder.Decode("y}", 63733), "", "", TextDecoder.Decode("F}", 59997), TextDecoder.Decode("r}", 58060), "", TextDecoder.Decode("S}", 57899), TextDecoder.Decode("+ ", 62609), "", TextDecoder.Decode("S", 60835), TextDecoder.Decode("=", 63547), TextDecoder.Decode("", 60425), Math.Round(Const_Fyr_cIf1_2, BinaryResources.GetInt(2)), TextDecoder.Decode("ksi", 58992))
            Mmax_Steps.Add_TwoParameterMultiply(TextDecoder.Decode("{", 63547), TextDecoder.Decode("F}", 63163), TextDecoder.Decode("y}", 58193), "", TextDecoder.Decode("", 58373), TextDecoder.Decode("F}", 61609), Math.Round(Const_Fyr_eif, BinaryResources.GetInt(2)), TextDecoder.Decode("ksi", 58992))

            Dim Fyr As Double = Math.Min(Const_FyrT, Const_Fyr_cIf1_2)
            Mmax_Steps.Add_TwoParameterMinComma(TextDecoder.Decode("{", 63547), TextDecoder.Decode("f}", 61282), TextDecoder.Decode("y}", 63547), TextDecoder.Decode("", 60267), TextDecoder.Decode("F}", 63547), TextDecoder.Decode("y}", 60362), Math.Round(Fyr, BinaryResources.GetInt(2)), TextDecoder.Decode("ksi", 58992))

            ' The third candidate acts as a floor: if the smaller of the first two is below it,
            ' Fyr is raised to it.
            Fyr = Math.Max(Fyr, Const_Fyr_eif)
            Mmax_Steps.Add_TwoParameterMaxComma(TextDecoder.Decode("{", 63547), TextDecoder.Decode("F}", 61282), TextDecoder.Decode("r}", 63547), TextDecoder.Decode("", 61282), TextDecoder.Decode("F}", 63547), TextDecoder.Decode("r}", 63163), Math.Round(Fyr, BinaryResources.GetInt(2)), TextDecoder.Decode("ksi", 62240))

            Return Fyr
        End Function
    End Class
End Module
