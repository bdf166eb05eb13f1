Imports System.Math

Partial Module SteelDesignChecks

    Partial Public Class BeamChecker


        ''' <summary>
        ''' Computes the allowable axial stress Fa and writes each step to prop. A main member skips
        ''' slenderness and takes a fixed multiple of Fy. Any other member gets KL/r about both
        ''' axes, runs each through AREMA_2021_Fa_GrossSection, and keeps the smaller stress. Both
        ''' paths multiply by EL.Overstress only when EL.HasOverstress is set.
        ''' </summary>
        Public Function AREMA_2021_Fa_Full(ByRef SEC As SteelBeamXml.SteelBeamSection, ByRef EL As SteelBeamXml.BeamCheckData, ByRef specs As ProjectInfoHelper.ProjectInfo2, ByRef prop As FormulaFormatting.FractionBuilder, ByVal Is_Main_Member As Boolean, ByRef CF As Double) As Double

            Dim y As Double

            prop.Add_SimpleText("")

            If Is_Main_Member Then

                ' 177 × Fy is the same value AREMA_2021_Fa_GrossSection returns for its lowest
                ' slenderness range.
                y = 177 * SEC.Fy


                'adding a final equation at the end for "Fa"

                prop.Add_TwoParameterMultiply("", "", "", "", "", "Fa", CStr(Math.Round(y, specs.Style)), specs.Solvent)

                'adding overstress
                'do not add second equation unless there is overstress
                If EL.HasOverstress Then

                    ' The overstress factor scales the returned stress; for example, 100 with
                    ' Overstress 1.2 becomes 120. The first report line keeps the unscaled value.
                    y = y * EL.Overstress

                    prop.Add_TwoParameterMultiply("Fa", "", "", "", CStr(Math.Round(EL.Overstress, 2)), "", CStr(Math.Round(y, specs.Style)), specs.Solvent)
                End If


                Return y


            Else

                ' K is capped at 1.5, and specs.Scale converts the length to the units of the
                ' radius of gyration. For example, Kx = 2, Lx = 10, Scale = 12 and rX = 4 give 1.5
                ' × 10 × 12 / 4 = 45.
                Dim y1 As Double = Min(EL.Kx, 1.5) * EL.Lx * specs.Scale / SEC.rX
                ' The smaller of the two axis stresses governs, so the axis with the lower
                ' allowable stress decides Fa.
                Dim y2 As Double = Min(EL.Ky, 1.5) * EL.Ly * specs.Scale / SEC.rY


                'Requesting minimum of y1 or y2
                y = Min(AREMA_2021_Fa_GrossSection(y1, SEC, specs, prop, "KL/r" & X_Axis_subscript, CF, True, EL.Lb), AREMA_2021_Fa_GrossSection(y2, SEC, specs, prop, "KL/r" & Y_Axis_subscript, CF, False, EL.Lb))

                'adding a final equation at the end for "Fa"

                prop.Add_TwoParameterMinComma("", "", "", "", "", "Fa", CStr(Math.Round(y, specs.Style)), specs.Solvent)

                'adding overstress
                'do not add second equation unless there is overstress
                If EL.HasOverstress Then

                    y = y * EL.Overstress

                    prop.Add_TwoParameterMultiply("Fa", "", "", "", CStr(Math.Round(EL.Overstress, 2)), "", CStr(Math.Round(y, specs.Style)), specs.Solvent)
                End If

                Return y


            End If

        End Function

        'Here, we use actual buckling of members to get the Fa bending (used for DCR of bending, not axial)
        Public Function AREMA_2021_Fa_GrossSection(ByRef KL_r As Double, ByRef SEC As SteelBeamXml.SteelBeamSection, ByRef specs As ProjectInfoHelper.ProjectInfo2, ByRef prop As FormulaFormatting.FractionBuilder, ByRef KL_ry_eq As String, ByRef CF As Double, ByRef Is_Major_Axis_Buckling As Boolean, ByRef Lb As Double) As Double

            ' Picks one of three formulas by comparing KL_r with two limits, both proportional to
            ' 1 / Sqrt(Fy / E). Because 1627 < 1628, Fc_Prime is below the upper limit for
            ' positive Fy and E, so a middle band always exists.
            Dim Fa_2, Fa_3 As Double


            'Fc prime
            Dim Fc_Prime As Double = 1627 / Sqrt(SEC.Fy / SEC.E)

            ' Despite its name, Fa here is the upper slenderness limit, not a stress.
            Dim Fa As Double = 1628 / Sqrt(SEC.Fy / SEC.E)


            ' At or below Fc_Prime, the stress does not depend on KL_r.
            If KL_r <= Fc_Prime Then


                prop.Add_FractionTwoByOne("", "", "", "", "", "", "", "", "", "", "Fc ≤ ", CStr(Math.Round(Fc_Prime, 2)), "")


                prop.Add_SimpleEqual("", KL_ry_eq, CStr(Math.Round(KL_r, 2)), " < ")


                Fa_2 = 177 * SEC.Fy

                prop.Add_TwoParameterMultiply("", KL_ry_eq, "", "", "", "Fa", CStr(Math.Round(Fa_2, specs.Style)), specs.Solvent)

                Return Fa_2

            ElseIf KL_r >= Fa Then

                prop.Add_FractionTwoByOne("", "", "E", "", "", "", "", "", "", "", "Fc ≥ ", CStr(Math.Round(Fa, 2)), "")

                prop.Add_SimpleEqual("", KL_ry_eq, CStr(Math.Round(KL_r, 2)), " > ")

                ' Above the upper limit, the stress falls with the eleventh power of KL_r, so
                ' doubling KL_r divides it by 2048.
                Fa_2 = 1629 * SEC.E / (KL_r ^ 11)

                prop.Add_FractionTwoByOne("", KL_ry_eq, "1629 E", "", "", GeometryHelpers.SecondaryLabel, "", "Fa =", "", KL_ry_eq, "", CStr(Math.Round(Fa_2, specs.Style)), specs.Solvent)

                Return Fa_2

                'If 1/r.. between
            Else

                prop.Add_FractionTwoByOne("", "", "", "", "", "", "", "", "", "", "Fa < ", CStr(Math.Round(Fc_Prime, 2)), "")

                prop.Add_FractionTwoByOne("", "", "E", "", "", "", "", "", "", "", "Fc ≥ ", CStr(Math.Round(Fa, 2)), "")


                prop.Add_SimpleEqual("", KL_ry_eq, CStr(Math.Round(KL_r, 2)), " < ")

                ' The exponent applies first, then the division by 86, then the multiplication by
                ' KL_r, so the stress drops linearly as KL_r grows.
                Fa_3 = 111 * (SEC.Fy) - (1630 * SEC.Fy / SEC.E) ^ 2 / (86) * KL_r

                ' This line shows Fa_3 before the floor below, so a result raised to 8 appears
                ' with its raw value.
                prop.Add_SimpleEqual("", KL_ry_eq, " = ", CStr(Math.Round(Fa_3, 2)) & "ksi")


                ' Only this middle branch is floored at 8; the other two branches return their
                ' formula directly.
                Fa_3 = Max(Fa_3, 8)

                Return Fa_3

            End If

        End Function

    End Class

End Module
