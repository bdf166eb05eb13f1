Imports System.Math

Partial Module SteelDesignChecks

    Partial Public Class BeamChecker
        ''' <summary>
        ''' Returns the factored bending resistance Mr, chosen by section Type and by the class code
        ''' pmoment, and writes each step to parg. Mr is returned unrounded. A Type or pmoment that
        ''' matches no case returns 0.
        ''' </summary>
        Public Function CalculateBendingResistance(ByRef prp As SteelBeamXml.SteelBeamSection, ByRef psh As SteelBeamXml.BeamCheckData, ByRef pmoment As Integer, ByRef pdp As ProjectInfoHelper.ProjectInfo2, ByRef parg As FormulaFormatting.FractionBuilder) As Double

            Dim slendernessratio_Mx As Double = psh.Ly * psh.Ky * pdp.Scale / prp.rY
            ' Plastic (Zxx) and elastic (Sxx) moments, both scaled by pdp.Ratio and pdp.Span. The
            ' same Span factor is applied to Mu below, so the comparisons use like units.
            Dim Mr1 = prp.Zxx * prp.Fy * pdp.Ratio * pdp.Span
            Dim My1 = prp.Sxx * prp.Fy * pdp.Ratio * pdp.Span

            With parg
                .Add_TwoParameterMultiply("", "Mr1", "ZxxFac", "", "", "=", Round(Mr1, pdp.Flags), pdp.Packaging)
                .Add_TwoParameterMultiply("", "My1", "SyyFac", "", "", "=", Round(My1, pdp.Flags), pdp.Packaging)
            End With

            ' The buckling length uses Kx·Lx·Scale.
            Dim Lvt = psh.Lx * psh.Kx * pdp.Scale


            Dim Mu As Double
            Dim Mr As Double
            parg.Add_TwoParameterMultiply("", "Lvt", "=", "Lvt", "", "Lvt", Round(Lvt, pdp.Alignment), pdp.Finish)

            ' M1 is the shear modulus E/(2·(1 + 0.3)) scaled by Ratio, and M2 is E with the same
            ' scaling. The G line written to parg omits Ratio.
            Dim M1 = prp.E / (2 * (1 + 0.3)) * pdp.Ratio
            Dim M2 = prp.E * pdp.Ratio
            parg.Add_SimpleEqual("", "G", Round(prp.E / (2 * (1 + 0.3)), pdp.Style), pdp.Solvent)

            Select Case prp.Type
                Case 0, 3
                    ' Elastic buckling moment π/Lvt·√(M2·Iyy·M1·J + (π·M2/Lvt)²·Iyy·Cw), with no
                    ' moment-gradient factor. A zero Lvt divides by zero.
                    Mu = PI / Lvt * Sqrt(M2 * prp.Iyy * M1 * prp.J + (PI * M2 / Lvt) ^ 2 * prp.Iyy * prp.Cw)
                    Mu = Mu * pdp.Span
                    parg.Add_SimpleEqual("", "Mo", "π" & "π" & "/" & GeometryHelpers.ConfigTextEighteen & "(" & GeometryHelpers.SecondaryLabel & "π" & "M2Iyy" & "M1J" & GeometryHelpers.SecondaryLabel & "+" & "(" & "π" & "π" & "M2/" & "L" & ")^2" & "IyyCw", Round(Mu, pdp.Flags) & pdp.Packaging)

                    Select Case pmoment
                        Case ClassOne, ClassTwo
                            With parg
                                .Add_SimpleText("")
                                ' VB's / gives Double, so 2/3 and 27/40 are not truncated. For
                                ' example, with Mr1 = 300 and Mu = 600, Mu exceeds 200, so Mr =
                                ' 0.675·300·(1 − 10/9·0.5) = 90, and the Min with 270 keeps 90.
                                ' With Mu = 150, Mr = 0.9·150 = 135.
                                If Mu > 2 / 3 * Mr1 Then
                                    .Add_SimpleText("")
                                    Mr = 27 / 40 * Mr1 * (1 - 10 / 9 * Mr1 / Mu)
                                    .Add_SimpleEqual("", "Mr", "Mo", Round(Mr, pdp.Flags) & pdp.Packaging)
                                    Mr = Min(Mr, 0.9 * Mr1)
                                    .Add_TwoParameterMinComma("", "Mr", "", "Mr", "Mp1x", "Mr1", Round(Mr, pdp.Flags), pdp.Packaging)
                                Else
                                    Mr = 0.9 * Mu
                                    .Add_TwoParameterMultiply("", "Mr", "=", "", "", "Mo", Round(Mr, pdp.Flags), pdp.Packaging)
                                End If

                            End With

                        Case ClassThree
                            With parg
                                .Add_SimpleText("")
                                ' Class three, and pmoment 4 below, repeat the same two-case logic
                                ' with My1 in place of Mr1.
                                If Mu > 2 / 3 * My1 Then
                                    .Add_SimpleText("")
                                    Mr = 27 / 40 * My1 * (1 - 10 / 9 * My1 / Mu)
                                    .Add_SimpleEqual("", "Mr", "=", Round(Mr, pdp.Flags) & pdp.Packaging)
                                    Mr = Min(Mr, 0.9 * My1)
                                    .Add_TwoParameterMinComma("", "Mr", "", "Mr", "Mp1x", "My1", Round(Mr, pdp.Flags), pdp.Packaging)
                                Else
                                    Mr = 0.9 * Mu
                                    .Add_TwoParameterMultiply("", "Mr", "=", "", "", "Mo", Round(Mr, pdp.Flags), pdp.Packaging)
                                End If

                            End With

                        Case 4
                            With parg
                                .Add_SimpleText("")
                                If Mu > 2 / 3 * My1 Then
                                    .Add_SimpleText("")
                                    Mr = 27 / 40 * My1 * (1 - 10 / 9 * My1 / Mu)
                                    .Add_SimpleEqual("", "Mr", "=", Round(Mr, pdp.Flags) & pdp.Packaging)
                                    Mr = Min(Mr, 0.9 * My1)
                                    .Add_TwoParameterMinComma("", "Mr", "", "Mr", "Mp1x", "My1", Round(Mr, pdp.Flags), pdp.Packaging)
                                Else
                                    Mr = 0.9 * Mu
                                    .Add_TwoParameterMultiply("", "Mr", "=", "", "", "Mo", Round(Mr, pdp.Flags), pdp.Packaging)
                                End If

                            End With

                    End Select

                ' Types 1 and 2 skip the buckling moment. Mr is 0.9·Mr1 or 0.9·My1 by class, and
                ' pmoment 4 uses the stress Mr2.
                Case 1
                    Select Case pmoment
                        Case ClassOne, ClassTwo
                            With parg
                                .Add_SimpleText("")
                                Mr = 0.9 * Mr1
                                .Add_TwoParameterMultiply("", "Mr", "=", "", "", "Mr1", Round(Mr, pdp.Flags), pdp.Packaging)
                            End With

                        Case ClassThree
                            With parg
                                .Add_SimpleText("")
                                Mr = 0.9 * My1
                                .Add_TwoParameterMultiply("", "Mr", "=", "", "", "My1", Round(Mr, pdp.Flags), pdp.Packaging)
                            End With

                        Case 4
                            With parg
                                .Add_SimpleText("")
                                ' Mr2 = 1.7·tP/D. When UnitSystem is not 2, it is rescaled by
                                ' MaterialTable(UnitSystem − 1).d over MaterialTable(1).d. The
                                ' first displayed value is rounded to 3 decimals, before that
                                ' rescaling.
                                Dim Mr2 As Double = 1.7 * prp.tP / prp.D
                                .Add_TwoParameterFraction("", "Mr2", "=", "t", "D", "", Round(Mr2, 3), "(")
                                If pdp.UnitSystem <> 2 Then
                                    Mr2 = Mr2 * UnitConversions.MaterialTable(pdp.UnitSystem - 1).d / UnitConversions.MaterialTable(1).d
                                    .Add_SimpleEqual("", "Mr2", Round(Mr2, pdp.Style), pdp.Solvent)
                                End If

                                ' 0.9·Sxx·Mr2, then the same Ratio and Span scaling used for Mr1
                                ' and My1.
                                Mr = 0.9 * prp.Sxx * Mr2 * pdp.Ratio * pdp.Span
                                .Add_TwoParameterMultiply("", "Mr", "=", "", "", "Mr2", Round(Mr, pdp.Flags), pdp.Packaging)
                            End With

                    End Select

                Case 2
                    Select Case pmoment
                        Case ClassOne, ClassTwo
                            With parg
                                .Add_SimpleText("")
                                Mr = 0.9 * Mr1
                                .Add_TwoParameterMultiply("", "Mr", "=", "", "", "Mr1", Round(Mr, pdp.Flags), pdp.Packaging)
                            End With

                        Case ClassThree
                            With parg
                                .Add_SimpleText("")
                                Mr = 0.9 * My1
                                .Add_TwoParameterMultiply("", "Mr", "=", "", "", "My1", Round(Mr, pdp.Flags), pdp.Packaging)
                            End With

                        Case 4
                            With parg
                                .Add_SimpleText("")
                                Dim Mr2 As Double = 1.7 * prp.tP / prp.D
                                .Add_TwoParameterFraction("", "Mr2", "=", "t", "D", "", Round(Mr2, 3), "(")
                                If pdp.UnitSystem <> 2 Then
                                    Mr2 = Mr2 * UnitConversions.MaterialTable(pdp.UnitSystem - 1).d / UnitConversions.MaterialTable(1).d
                                    .Add_SimpleEqual("", "Mr2", Round(Mr2, pdp.Style), pdp.Solvent)
                                End If

                                Mr = 0.9 * prp.Sxx * Mr2 * pdp.Ratio * pdp.Span
                                .Add_TwoParameterMultiply("", "Mr", "=", "", "", "Mr2", Round(Mr, pdp.Flags), pdp.Packaging)
                            End With
                    End Select
                ' Types 5 and 6 ignore pmoment and always give 0.9·Mr1, with no header text added
                ' to parg.
                Case 5, 6
                    With parg
                        Mr = 0.9 * Mr1
                        .Add_TwoParameterMultiply("", "Mr", "=", "", "", "Mr1", Round(Mr, pdp.Flags), pdp.Packaging)
                    End With
            End Select
            ' Mr stays at its default of 0 when no Type or pmoment case matched.
            Return Mr
        End Function

    End Class

End Module
