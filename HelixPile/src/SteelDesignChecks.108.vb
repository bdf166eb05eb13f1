Partial Friend Module SteelDesignChecks

    Partial Public Class BeamChecker


        Public Function AREMA_2021_Fa_Bending(ByRef L As Double, ByRef X As SteelBeamXml.SteelBeamSection, ByRef Y As ProjectInfoHelper.ProjectInfo2, ByRef Z As FormulaFormatting.FractionBuilder, ByRef Section As String, ByRef Param As Double, ByRef Major As Boolean, ByRef Lb As Double) As Double
            Dim Fa As Double = 0.55 * X.Fy
            ' h enters only the square root in the angle and channel Parameter formula.
            Dim h As Double = 26.2
            Select Case X.Type
                Case SteelProfileType.Angle

                    If Not Major Then
                        Z.Add_SimpleText("For minor axis bending of single angle, special theories may be used, otherwise follow provisions applicable to pure compression")

                        ' Falls linearly with Lb·Scale/rY, since ^ binds before the multiply; for
                        ' example Fy = 36, E = 29000 and a ratio of 100 give 19.8 −
                        ' 712.8/52,200,000 × 100 ≈ 19.7986.
                        Dim FaCell As Double = 0.55 * X.Fy - 0.55 * X.Fy ^ 2 / (1800 * X.E) * (Lb * Y.Scale / X.rY)
                        Z.Add_SimpleEqual("Fa", Section, "L" & GeometryHelpers.SecondaryLabel & "r", Math.Round(FaCell, Y.Style) & Y.Solvent)

                        ' Zero bf or tf makes Parameter infinite, so the division that follows
                        ' gives CFa = 0 rather than an error.
                        Dim Parameter As Double = Lb * X.D * Y.Scale * Math.Sqrt(4 + h) / (X.bf * X.tf)
                        Z.Add_SimpleEqual("l /", Section, "bt", Math.Round(Parameter, Y.Style + 0))
                        Dim CFa As Double = 720000 * X.E / Parameter
                        Z.Add_FractionSimple("Fa", Section, "", "12000" & GeometryHelpers.SecondaryLabel, "", "", "", "l /", Section, "", "", Math.Round(Fa, Y.Style) & Y.Solvent, "")
                        Dim FaMin As Double = Math.Min(FaCell, CFa)
                        Z.Add_TwoParameterMinComma("Fa", Section, "Fa", Section, "Fa", Section, Math.Round(FaMin, Y.Style) & Y.Solvent, "")
                        Z.Add_TwoParameterMinComma("Fa", Section, "Fa", Section, "Fa", Section, Math.Round(Fa, Y.Style) & Y.Solvent, "")
                        Dim FaY As Double = 0.55 * X.Fy
                        Z.Add_TwoParameterMultiply("Fa", Section, "", "", "Fa", "", Math.Round(FaY, Y.Style), Y.Solvent)
                        Fa = Math.Min(Fa, FaY)
                        Z.Add_TwoParameterMinComma("Fa", Section, "Fa", Section, "Fa", Section, Math.Round(Fa, Y.Style) & Y.Solvent, "")
                    Else
                        ' Major-axis angle bending keeps the 0.55·Fy cap.
                        Dim FaY As Double = 0.55 * X.Fy
                        Z.Add_TwoParameterMultiply("Fa", Section, "", "", "Fa", "", Math.Round(FaY, Y.Style), Y.Solvent)
                        Fa = Math.Min(Fa, FaY)
                    End If
                Case SteelProfileType.Channel


                    Z.Add_SimpleText("l /")
                    Dim Parameter As Double = Lb * X.D * Y.Scale * Math.Sqrt(4 + h) / (X.bf * X.tf)
                    Z.Add_SimpleEqual("l /", Section, "bt", Math.Round(Parameter, Y.Style + 0))
                    Dim Cfa As Double = 720000 * X.E / Parameter
                    Z.Add_FractionSimple("Fa", Section, "", "12000" & GeometryHelpers.SecondaryLabel, "", "", "", "l /", Section, "", "", Math.Round(Fa, Y.Style) & Y.Solvent, "")
                    ' The flange limit governs only when 720000·E/Parameter is below 0.55·Fy; for
                    ' example E = 29000 and Parameter = 1.5e9 give 13.92, which replaces 19.8 for
                    ' Fy = 36.
                    Fa = Math.Min(Fa, Cfa)
                    Z.Add_TwoParameterMinComma("Fa", Section, "Fa", Section, "Fa", Section, Math.Round(Fa, Y.Style) & Y.Solvent, "")
                    Dim FaY As Double = 0.55 * X.Fy
                    Z.Add_TwoParameterMultiply("Fa", Section, "", "", "Fa", "", Math.Round(FaY, Y.Style), Y.Solvent)
                    Fa = Math.Min(Fa, FaY)
                    Z.Add_TwoParameterMinComma("Fa", Section, "Fa", Section, "Fa", Section, Math.Round(Fa, Y.Style) & Y.Solvent, "")

                Case SteelProfileType.I_H_Shaped
                    Z.Add_SimpleText("fa")
                    ' With positive inputs the subtracted term is non-negative, so Cfa never
                    ' exceeds 0.55·Fy and wins the Min below; no lower bound is applied, so a
                    ' large L can make it negative.
                    Dim Cfa As Double = 0.55 * X.Fy - 0.55 * X.Fy ^ 2 / (1800 * X.E) * L
                    Z.Add_SimpleEqual("Fa", Section, "L" & GeometryHelpers.SecondaryLabel & "r", Math.Round(Cfa, Y.Style) & Y.Solvent)
                    Fa = Math.Min(Cfa, Fa)

                    Z.Add_TwoParameterMinComma("Fa", Section, "Fa", Section, "Fa", Section, Math.Round(Fa, Y.Style) & Y.Solvent, "")
            End Select
            Return Fa
        End Function

        ''' <summary>
        ''' Major-axis allowable bending stress: slenderness Kx·Lx·Scale/rX goes to
        ''' AREMA_2021_Fa_Bending with Major = True; for example Kx = 1, Lx = 10, Scale = 12 and rX
        ''' = 4 give 30.
        ''' </summary>
        Public Function AREMA_2021_Fb1(ByRef X As SteelBeamXml.SteelBeamSection, ByRef A As SteelBeamXml.BeamCheckData, ByRef Y As ProjectInfoHelper.ProjectInfo2, ByRef Z As FormulaFormatting.FractionBuilder, ByRef SecondOrderStep As Double, ByRef psi As Double) As Double
            Dim L As Double = A.Kx * A.Lx * Y.Scale / X.rX
            Dim Fa As Double = AREMA_2021_Fa_Bending(L, X, Y, Z, "", psi, True, A.Lb)
            ' Overstress scales the result only when HasOverstress is set; for example 19.8 × 1.33
            ' ≈ 26.33.
            If A.HasOverstress Then
                Fa *= A.Overstress
                Z.Add_TwoParameterMultiply("Fb", "", "Fb", "", Math.Round(A.Overstress, 2), "", Math.Round(Fa, Y.Style), Y.Solvent & "(with overstress factor)")
            End If
            Return Fa
        End Function
        ''' <summary>
        ''' Minor-axis counterpart of AREMA_2021_Fb1: Ky and Ly replace Kx and Lx, and Major = False
        ''' sends angles down the minor-axis branch.
        ''' </summary>
        Public Function AREMA_2021_Fb2(ByRef X As SteelBeamXml.SteelBeamSection, ByRef A As SteelBeamXml.BeamCheckData, ByRef Y As ProjectInfoHelper.ProjectInfo2, ByRef Z As FormulaFormatting.FractionBuilder, ByRef SecondOrderStep As Double, ByRef psi As Double) As Double
            Dim L As Double = A.Ky * A.Ly * Y.Scale / X.rX
            Dim Fa As Double = AREMA_2021_Fa_Bending(L, X, Y, Z, "", psi, False, A.Lb)
            If A.HasOverstress Then
                Fa *= A.Overstress
                Z.Add_TwoParameterMultiply("Fb", "", "Fb", "", Math.Round(A.Overstress, 2), "", Math.Round(Fa, Y.Style), Y.Solvent & "(with overstress factor)")
            End If
            Return Fa
        End Function

    End Class

End Module
