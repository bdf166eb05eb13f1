Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' C1 grows linearly with the share (A+f)/(A+f+Ac). It starts at GetDouble(1), adds
        ''' GetDouble(43) times that share, and is then capped at GetDouble(2). For example, A+f=20
        ''' and Ac=80 give a share of 0.2. If all three are zero, the result is NaN.
        ''' </summary>
        Public Function AISC_360_22_C1(ByRef A_Section As SteelBeamXml.SteelBeamSection, ByRef REPORT As FormulaFormatting.FractionBuilder) As Double
            Dim Ratio1 = BinaryResources.GetDouble(1) + BinaryResources.GetDouble(43) * (A_Section.A + A_Section.FlexuralStiffness) / (A_Section.A + A_Section.FlexuralStiffness + A_Section.Ac)
            REPORT.Add_OneParameterMergeTwoParameterFraction("C1", "=1.0+0.25*(", "A+f", "", "", "", "", ")", "= ", Math.Round(Ratio1, BinaryResources.GetInt(2)), "")
            ' The cap comes after the first report line, so the report shows the uncapped value
            ' first and then the min.
            Ratio1 = Math.Min(Ratio1, BinaryResources.GetDouble(2))
            REPORT.Add_TwoParameterMinComma("C1", "=min(1.5,", "1.0+0.25*(A+f)/(A+f+Ac)", "=min(1.5,", "1.0+0.25*(", "", Math.Round(Ratio1, BinaryResources.GetInt(2)), "")
            Return Ratio1
        End Function

        ''' <summary>
        ''' C3 has the same share form, with base GetDouble(23) and cap GetDouble(247). The
        ''' EIeffective methods use it for IsSeismic sections instead of C1.
        ''' </summary>
        Public Function AISC_360_22_C3(ByRef A_Section As SteelBeamXml.SteelBeamSection, ByRef REPORT As FormulaFormatting.FractionBuilder) As Double
            Dim Ratio = BinaryResources.GetDouble(23) + BinaryResources.GetDouble(43) * (A_Section.A + A_Section.FlexuralStiffness) / (A_Section.A + A_Section.FlexuralStiffness + A_Section.Ac)
            REPORT.Add_OneParameterMergeTwoParameterFraction("C3", "=0.7+0.3*(", "A+f", "", "", "", "", ")", "= ", Math.Round(Ratio, BinaryResources.GetInt(2)), "")
            Ratio = Math.Min(Ratio, BinaryResources.GetDouble(247))
            REPORT.Add_TwoParameterMinComma("C3", "=min(0.9,", "0.7+0.3*(A+f)/(A+f+Ac)", "=min(0.9,", "0.7+0.3*(", "", Math.Round(Ratio, BinaryResources.GetInt(2)), "")
            Return Ratio
        End Function

        ''' <summary>
        ''' Pno is Fy·A + Cisa·ShearArea·(Ac + f·E/Ec), where the f term is converted by E/Ec. FyR 0
        ''' returns Pno. FyR equal to GetInt(0) interpolates from Pno toward Pn2. Any other FyR
        ''' replaces Fy with Fn from FnComposite. sFunc only labels report lines.
        ''' </summary>
        Public Function AISC_360_22_Pno_FilleSection(ByRef A_Section As SteelBeamXml.SteelBeamSection, ByRef FyR As Integer, ByRef _c As ProjectInfoHelper.ProjectInfo2, ByRef REPORT As FormulaFormatting.FractionBuilder, ByRef K As Double, ByRef r1 As Double, ByRef r As Double, ByRef Code As SteelCodes.SteelCode, ByRef sFunc As String) As Double
            Dim Cisa As Double = BinaryResources.GetDouble(251)
            ' Cisa defaults to GetDouble(251) and switches to GetDouble(248) only when Type equals
            ' GetInt(0).
            If A_Section.Type = BinaryResources.GetInt(0) Then Cisa = BinaryResources.GetDouble(248)
            REPORT.Add_SimpleEqual("Cisa", "=", Math.Round(Cisa, BinaryResources.GetInt(2)), "")
            Dim Pno As Double = A_Section.Fy * A_Section.A + Cisa * A_Section.ShearArea * (A_Section.Ac + A_Section.FlexuralStiffness * A_Section.E / A_Section.Ec)
            REPORT.Add_SimpleEqual("Pno", "=", "Fy*A+Cisa*g*(Ac+f*E/Ec)=" & Math.Round(Pno, _c.Style), "")

            Dim Pn As Double
            Select Case FyR
                Case 0
                    Pn = Pno
                    REPORT.Add_SimpleEqual("Pn(K)", "=" & sFunc, "Pno=" & Math.Round(Pno, _c.Style), "")
                Case BinaryResources.GetInt(0)
                    ' Pn2 has the same form as Pno, but with GetDouble(2) in place of Cisa.
                    Dim Pn2 As Double = A_Section.Fy * A_Section.A + BinaryResources.GetDouble(2) * A_Section.ShearArea * (A_Section.Ac + A_Section.FlexuralStiffness * A_Section.E / A_Section.Ec)
                    REPORT.Add_SimpleEqual("Pn(L)", "=", "Fy*A+2*g*(Ac+f*E/Ec)=" & Math.Round(Pn2, _c.Style), "")
                    ' For example, K=40, r1=30 and r=50 give a ratio of 0.5. With Pno=1000 and
                    ' Pn2=800, Pn is 1000 − 200·0.5^n, where n is GetDouble(11). K equal to r1
                    ' returns Pno, and r equal to r1 divides by zero.
                    Pn = Pno - (Pno - Pn2) * ((K - r1) / (r - r1)) ^ BinaryResources.GetDouble(11)
                    ' The array has GetInt(16) slots. String.Concat joins them in index order and
                    ' treats unset Nothing slots as empty, so the text order depends on the
                    ' indexes, not on the order of assignment.
                    Dim Part1(BinaryResources.GetInt(16) - 1) As String
                    Part1(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                    Part1(BinaryResources.GetInt(0)) = "K"
                    Part1(BinaryResources.GetInt(3)) = sFunc
                    Part1(BinaryResources.GetInt(2)) = "-"
                    Part1(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextOne
                    Dim Part2(BinaryResources.GetInt(16) - 1) As String
                    Part2(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                    Part2(BinaryResources.GetInt(0)) = "r"
                    Part2(BinaryResources.GetInt(3)) = sFunc
                    Part2(BinaryResources.GetInt(2)) = "-"
                    Part2(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextOne
                    REPORT.Add_OneParameterMergeTwoParameterFractionWithExponent("Pn(KL)", "=" & sFunc, "+(", "-", ")*((", String.Concat(Part1), "r1" & sFunc, String.Concat(Part2), "r1" & sFunc, Math.Round(Pn, _c.Style), _c.Material & "|", "))^2")
                Case Else
                    ' The slenderness K passed in reaches FnComposite as KLr.
                    Dim Fn As Double = AISC_360_22_FnComposite(A_Section, K, REPORT)
                    REPORT.Add_SimpleEqual("Fn", "=", Math.Round(Fn, _c.Style), _c.Solvent)
                    Pn = Fn * A_Section.A + BinaryResources.GetDouble(2) * A_Section.ShearArea * (A_Section.Ac + A_Section.FlexuralStiffness * A_Section.E / A_Section.Ec)
                    REPORT.Add_SimpleEqual("Pn(M)", "=" & sFunc, "Fn*A+2*g*(Ac+f*E/Ec)=" & Math.Round(Pn, _c.Style), "")
            End Select
            Return Pn
        End Function

        ''' <summary>
        ''' The formula for Fe depends on section Type. For Type GetInt(0), it uses (D/tP·Fy/E)
        ''' raised to GetDouble(82) and ignores KLr. For other types, it is a constant times E over
        ''' KLr raised to GetDouble(11), so Fe falls as KLr grows.
        ''' </summary>
        Public Function AISC_360_22_FnComposite(ByRef A_Section As SteelBeamXml.SteelBeamSection, ByRef KLr As Double, ByRef REPORT As FormulaFormatting.FractionBuilder) As Double
            Dim Fe As Double
            If A_Section.Type = BinaryResources.GetInt(0) Then
                Fe = BinaryResources.GetDouble(791) * (A_Section.Fy) / ((A_Section.D / A_Section.tP * A_Section.Fy / A_Section.E) ^ BinaryResources.GetDouble(82))
                REPORT.Add_SimpleEqual("Fn", "=", "*Fy/((D/tw*Fy/E)^2.5)=" & Math.Round(Fe, BinaryResources.GetInt(2)), "")
            Else
                Fe = BinaryResources.GetDouble(690) * A_Section.E / (KLr ^ BinaryResources.GetDouble(11))
                REPORT.Add_SimpleEqual("Fn", "=", "0.658^(Fy/" & GeometryHelpers.ConfigTextOne & ")*Fy=" & Math.Round(Fe, BinaryResources.GetInt(2)), "")
            End If
            Return Fe
        End Function

        ''' <summary>
        ''' This writes two capacities into aSBR.Utilization and aSBR.Deflection according to
        ''' A_Section.Type, then scales both by _c.Ratio. Types other than 0 to 3 skip the
        ''' assignments, so their existing field values are scaled instead.
        ''' </summary>
        Public Sub SteelBeam_SetGeneralShearCaps(ByRef aSBR As SteelBeamXml.BeamCheckData, ByRef A_Section As SteelBeamXml.SteelBeamSection, ByRef phiv As Double, ByRef omegaV As Double, ByRef _c As ProjectInfoHelper.ProjectInfo2)
            Select Case A_Section.Type
                Case Is = 0
                    ' Types 0 and 3 use identical formulas: tw times the depth D − k·tf, and a
                    ' flange term k·tf·bf·Fy. Here k is GetDouble(11).
                    aSBR.Utilization = A_Section.tw * (A_Section.D - BinaryResources.GetDouble(11) * A_Section.tf) * phiv * omegaV
                    aSBR.Deflection = BinaryResources.GetDouble(11) * A_Section.tf * A_Section.bf * phiv * A_Section.Fy
                Case Is = 2
                    ' Type 2 sets both fields to the same expression, built on tP and the depth
                    ' reduced by flange thickness.
                    aSBR.Utilization = BinaryResources.GetDouble(11) * A_Section.tP * (A_Section.D - BinaryResources.GetDouble(11) * A_Section.tf) * phiv * omegaV
                    aSBR.Deflection = BinaryResources.GetDouble(11) * A_Section.tP * (A_Section.D - BinaryResources.GetDouble(11) * A_Section.tf) * phiv * omegaV
                Case Is = 3
                    aSBR.Utilization = A_Section.tw * (A_Section.D - BinaryResources.GetDouble(11) * A_Section.tf) * phiv * omegaV
                    aSBR.Deflection = BinaryResources.GetDouble(11) * A_Section.tf * A_Section.bf * phiv * A_Section.Fy
                Case Is = 1
                    ' Type 1 takes D and D − k·tP, raises each to k, subtracts the second from the
                    ' first, and scales by GetDouble(12)/GetDouble(15). Here k is GetDouble(11).
                    ' Deflection then copies the result.
                    aSBR.Utilization = BinaryResources.GetDouble(12) * (A_Section.D ^ BinaryResources.GetDouble(11) - (A_Section.D - BinaryResources.GetDouble(11) * A_Section.tP) ^ BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15) * phiv * omegaV
                    aSBR.Deflection = aSBR.Utilization
            End Select
            ' For Types 0 to 3, each call reassigns both fields before this scaling, so repeated
            ' calls do not compound. For other Types the scaling compounds on each call.
            aSBR.Utilization *= _c.Ratio
            aSBR.Deflection *= _c.Ratio
        End Sub

    End Class
End Module
