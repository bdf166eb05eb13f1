Partial Friend Module ShearDesign


    Partial Public Class ShearCalculator



        ''' <summary>
        ''' Computes the concrete shear stress v_c, writes each step to myProcedure, and returns v_c
        ''' in the project's stress units. Inputs are copied into *_Temp locals, so of the arguments
        ''' only Vu changes; it is ByRef and scaled in place, so after the call the caller's Vu
        ''' carries the unit and GetDouble(86) scaling applied here. IsAfterDetailing picks the
        ''' formula: False chooses by whether Nu equals GetDouble(8), True uses the Vu·d/Mu form
        ''' with its own coefficients.
        ''' </summary>
        Public Function AREMA_2021_Shear_stress_vc(ByRef f_c As Double, ByRef myProcedure As FormulaFormatting.FractionBuilder, ByRef T_u As Double, ByRef VuFactor As Double, ByRef Nu As Double, ByRef A_g As Double, ByRef rho_w As Double, ByRef d As Double, ByRef UnitLibrary As ProjectInfoHelper.ProjectInfo2, ByRef Mu As Double, ByRef Vu As Double, IsAfterDetailing As Boolean) As Double

            Dim f_c_Temp As Double = f_c
            Dim Nu_Temp As Double = Nu
            Dim v_c As Double
            Dim A_g_Temp As Double = A_g
            Dim d_Temp As Double = d
            Dim Mu_Temp As Double = Mu


            ' Rescaling happens only when UnitSystem exceeds GetInt(0). Each quantity is
            ' multiplied by the ratio of its own property (SectionModulus for stress, PoissonRatio
            ' for forces, Area, L, Moment) between the project's table row (UnitSystem offset by
            ' GetInt(0)) and the reference row GetInt(1). Nu and Vu share the PoissonRatio ratio,
            ' so both forces move together.
            If UnitLibrary.UnitSystem > BinaryResources.GetInt(0) Then

                f_c_Temp *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus
                Nu_Temp *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).PoissonRatio / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio
                Vu *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).PoissonRatio / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio

                A_g_Temp *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).Area / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Area
                d_Temp *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).L

                Mu_Temp *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).Moment / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Moment

            End If


            ' Nu, f'c, Mu and Vu get the same GetDouble(86) factor after unit conversion, while
            ' A_g_Temp and d_Temp do not. The ratios below (Nu/A_g and Vu·d/Mu) are formed from
            ' that mix.
            Nu_Temp *= BinaryResources.GetDouble(86)
            f_c_Temp *= BinaryResources.GetDouble(86)
            Mu_Temp *= BinaryResources.GetDouble(86)
            Vu *= BinaryResources.GetDouble(86)

            Dim v_c_Max As Double

            With myProcedure

                .Add_SimpleEqual(TextDecoder.Decode("", 61956), TextDecoder.Decode("", 57675), CStr(Math.Round(f_c_Temp, BinaryResources.GetInt(3))), TextDecoder.Decode("", 60594))

                ' The shown axial term divides Nu_Temp by GetDouble(92) times A_g_Temp; it only
                ' goes to the procedure and does not feed v_c.
                .Add_TwoParameterFraction(TextDecoder.Decode("", 59498), TextDecoder.Decode("", 62258), TextDecoder.Decode("", 57567), TextDecoder.Decode("", 60600), TextDecoder.Decode("", 63105), TextDecoder.Decode("", 57558), CStr(Math.Round(Nu_Temp / (BinaryResources.GetDouble(92) * A_g_Temp), BinaryResources.GetInt(3))), TextDecoder.Decode("", 60460))

                If Not IsAfterDetailing Then

                    ' Before detailing, the Nu test selects the formula. An axial load equal to
                    ' GetDouble(8) takes the Vu·d/Mu form, and any other value takes the
                    ' axial-load form with its own v_c_Max coefficient.
                    If Nu_Temp = BinaryResources.GetDouble(8) Then

                        v_c_Max = BinaryResources.GetDouble(315) * Math.Sqrt(f_c_Temp)

                        .Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 58827), TextDecoder.Decode("", 59044), TextDecoder.Decode("", 57715), "", TextDecoder.Decode("", 59498), TextDecoder.Decode("", 57675), TextDecoder.Decode("", 59828), CStr(Math.Round(v_c_Max, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62978))

                        ' VuD_Mu defaults to GetDouble(9), so when Mu equals GetDouble(8) the
                        ' ratio term uses that default and no division by Mu_Temp is made.
                        Dim VuD_Mu As Double = BinaryResources.GetDouble(9)

                        ' The test reads the raw Mu argument rather than the scaled Mu_Temp.
                        If Mu <> BinaryResources.GetDouble(8) Then

                            ' Abs makes the signs of Vu and Mu irrelevant, and Min caps the ratio
                            ' at GetDouble(9). A computed ratio above that bound is replaced by
                            ' it, so the reinforcement term never exceeds
                            ' GetDouble(1882)·rho_w·GetDouble(9).
                            VuD_Mu = Math.Abs(Vu * d_Temp / (Mu_Temp * BinaryResources.GetDouble(95)))
                            VuD_Mu = Math.Min(VuD_Mu, BinaryResources.GetDouble(9))

                            .Add_FractionTwoByOne(TextDecoder.Decode("", 62845), TextDecoder.Decode("", 63596), TextDecoder.Decode("", 62325), TextDecoder.Decode("", 60600), "", TextDecoder.Decode("", 63385), "", "", TextDecoder.Decode("", 61197), TextDecoder.Decode("", 60600), "", CStr(Math.Round(VuD_Mu, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61300))

                        End If

                        ' v_c is a √f'c term plus a reinforcement term in rho_w·VuD_Mu; with rho_w
                        ' equal to zero, only the √f'c part remains.
                        v_c = BinaryResources.GetDouble(1014) * Math.Sqrt(f_c_Temp) + BinaryResources.GetDouble(1882) * rho_w * VuD_Mu

                        .Add_ThreeParameterMerge(TextDecoder.Decode("", 58994), TextDecoder.Decode("", 57675), TextDecoder.Decode("", 57897), TextDecoder.Decode("", 57675), TextDecoder.Decode("", 59828), TextDecoder.Decode("", 61777), "", TextDecoder.Decode("", 59054), TextDecoder.Decode("", 59803), "", "", TextDecoder.Decode("", 62845), TextDecoder.Decode("", 63596), "", "", CStr(Math.Round(v_c, BinaryResources.GetInt(3))), TextDecoder.Decode("", 60473))

                    Else

                        v_c_Max = BinaryResources.GetDouble(IndexFifteen) * Math.Sqrt(f_c_Temp)

                        .Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 58827), TextDecoder.Decode("", 59044), TextDecoder.Decode("", 61958), "", TextDecoder.Decode("", 59498), TextDecoder.Decode("", 57675), TextDecoder.Decode("", 59828), CStr(Math.Round(v_c_Max, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62978))

                        ' The axial branch scales √f'c by (GetDouble(9) + GetDouble(454)·Nu/A_g),
                        ' so the sign of Nu_Temp raises or lowers v_c. An A_g_Temp of zero makes
                        ' the result Infinity or NaN.
                        v_c = BinaryResources.GetDouble(DepthDivisor) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(454) * Nu_Temp / A_g_Temp) * Math.Sqrt(f_c_Temp)

                        .Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 58827), TextDecoder.Decode("", 57675), TextDecoder.Decode("", 63378), "", TextDecoder.Decode("", 59498), TextDecoder.Decode("", 57675), TextDecoder.Decode("", 59828), CStr(Math.Round(v_c, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62522))

                    End If

                Else

                    ' After detailing, v_c_Max uses the IndexFifteen coefficient whatever Nu is,
                    ' and Nu takes no part in v_c on this path.
                    v_c_Max = BinaryResources.GetDouble(IndexFifteen) * Math.Sqrt(f_c_Temp)

                    .Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 58827), TextDecoder.Decode("", 59044), TextDecoder.Decode("", 61958), "", TextDecoder.Decode("", 59498), TextDecoder.Decode("", 57675), TextDecoder.Decode("", 59828), CStr(Math.Round(v_c_Max, BinaryResources.GetInt(3))), TextDecoder.Decode("", 60644))

                    Dim VuD_Mu As Double = BinaryResources.GetDouble(9)

                    If Mu <> BinaryResources.GetDouble(8) Then

                        VuD_Mu = Math.Abs(Vu * d_Temp / (Mu_Temp * BinaryResources.GetDouble(95)))
                        VuD_Mu = Math.Min(VuD_Mu, BinaryResources.GetDouble(9))

                        .Add_FractionTwoByOne(TextDecoder.Decode("", 62845), TextDecoder.Decode("", 63596), TextDecoder.Decode("", 62325), TextDecoder.Decode("", 60600), "", TextDecoder.Decode("", 63385), "", "", TextDecoder.Decode("", 61197), TextDecoder.Decode("", 60600), "", CStr(Math.Round(VuD_Mu, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61300))

                    Else

                        ' When Mu equals GetDouble(8), the procedure records the ratio at its
                        ' default instead of a computed fraction.
                        .Add_SimpleEqual(TextDecoder.Decode("", 62845), TextDecoder.Decode("", 63596), TextDecoder.Decode("", 63596), TextDecoder.Decode("", 59250))

                    End If

                    ' The coefficients GetDouble(1886) and GetDouble(1887) replace the
                    ' pre-detailing pair, so the same inputs can give a different v_c in the two
                    ' modes.
                    v_c = BinaryResources.GetDouble(1886) * Math.Sqrt(f_c_Temp) + BinaryResources.GetDouble(1887) * rho_w * Math.Abs(VuD_Mu)

                    .Add_ThreeParameterMerge(TextDecoder.Decode("", 58994), TextDecoder.Decode("", 57675), TextDecoder.Decode("", 61325), TextDecoder.Decode("", 57675), TextDecoder.Decode("", 59828), TextDecoder.Decode("", 61777), "", TextDecoder.Decode("", 60533), TextDecoder.Decode("", 59803), "", "", TextDecoder.Decode("", 62845), TextDecoder.Decode("", 63596), "", "", CStr(Math.Round(v_c, BinaryResources.GetInt(3))), TextDecoder.Decode("", 57808))

                End If

                ' Every path caps v_c at its own v_c_Max. For example, v_c of 180 with v_c_Max of
                ' 150 gives 150, while 120 stays 120.
                v_c = Math.Min(v_c, v_c_Max)

                .Add_TwoParameterMinComma(TextDecoder.Decode("", 58994), TextDecoder.Decode("", 57675), TextDecoder.Decode("", 58994), TextDecoder.Decode("", 63330), TextDecoder.Decode("", 58994), TextDecoder.Decode("", 61888), CStr(Math.Round(v_c, BinaryResources.GetInt(3))), TextDecoder.Decode("", 60594))

                ' After capping, v_c is multiplied by GetDouble(240) and floored at GetDouble(8).
                ' A result pushed down by a large negative Nu term therefore cannot be returned
                ' below that floor.
                v_c *= BinaryResources.GetDouble(240)
                v_c = Math.Max(v_c, BinaryResources.GetDouble(8))
                ' The SectionModulus ratio is the inverse of the input conversion and returns v_c
                ' to the project's stress units. It sits outside the unit-system check, so it runs
                ' for every unit system.
                v_c *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus / UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).SectionModulus

                ' The final line rounds with UnitLibrary.Style and labels with
                ' UnitLibrary.Solvent, unlike the fixed GetInt(3) rounding of the intermediate
                ' steps.
                .Add_SimpleEqual(TextDecoder.Decode("", 59928), TextDecoder.Decode("", 63330), CStr(Math.Round(v_c, UnitLibrary.Style)), UnitLibrary.Solvent)

            End With

            Return v_c

        End Function



        ''' <summary>
        ''' Returns the minimum shear reinforcement area for the prestressed case in project area
        ''' units and logs the derivation to myProcedure. F_c, f_y, s and b_w are converted to the
        ''' reference row, the strengths are scaled by GetDouble(86), and f_y is capped at
        ''' GetDouble(1888). Av_min is GetDouble(87)·s·b_w/f_y, optionally raised to an absolute
        ''' floor, then converted back.
        ''' </summary>
        Public Function AREMA_AvMin_2021_Prestressed(ByRef F_c As Double, ByRef myProcedure As FormulaFormatting.FractionBuilder, ByRef Distance As Double, ByRef MyRowCategory As ConcreteCodeDefaults.ConcreteCode, ByRef b_w As Double, ByRef f_y As Double, ByRef Deck_thickness As Double, ByRef s As Double, ByRef UnitLibrary As ProjectInfoHelper.ProjectInfo2, ByRef Mu As Double) As Double

            Dim F_c_Temp As Double = F_c
            Dim f_y_Temp As Double = f_y
            Dim s_Temp As Double = s
            Dim fcSqrt As Double
            Dim b_w_Temp As Double = b_w
            Dim Av_min As Double
            Dim Av_min_Final As Double

            If UnitLibrary.UnitSystem > BinaryResources.GetInt(0) Then

                F_c_Temp *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus
                f_y_Temp *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus
                s_Temp *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).L
                b_w_Temp *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).L

            End If

            With myProcedure

                .Add_SimpleText(TextDecoder.Decode("", 61950))

                ' Both strengths get the GetDouble(86) factor, while s and b_w are only
                ' unit-converted, so Av_min = k·s·b_w/f_y combines the two scalings.
                F_c_Temp *= BinaryResources.GetDouble(86)
                f_y_Temp *= BinaryResources.GetDouble(86)

                ' The cap bounds f_y before the division, so a higher yield strength cannot shrink
                ' Av_min further. Any f_y above GetDouble(1888) gives the same Av_min as f_y equal
                ' to it.
                If f_y_Temp > BinaryResources.GetDouble(1888) Then

                    f_y_Temp = BinaryResources.GetDouble(1888)

                    .Add_SimpleEqual(TextDecoder.Decode("", 58763), TextDecoder.Decode("", 62445), TextDecoder.Decode("", 58252), TextDecoder.Decode("", 63041))

                End If

                .Add_SimpleEqual(TextDecoder.Decode("", 62136), TextDecoder.Decode("", 59032), CStr(Math.Round(F_c_Temp, BinaryResources.GetInt(3))), TextDecoder.Decode("", 63692))

                fcSqrt = Math.Sqrt(F_c_Temp)

                .Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 58084), TextDecoder.Decode("", 60297), "", "", TextDecoder.Decode("", 58763), TextDecoder.Decode("", 59032), TextDecoder.Decode("", 63450), CStr(Math.Round(fcSqrt, BinaryResources.GetInt(0))), TextDecoder.Decode("", 63692))

                ' Example: with s = 10 and b_w = 12 and f_y = 60, Av_min is GetDouble(87)·120/60,
                ' twice the coefficient. An f_y of zero gives Infinity.
                Av_min = BinaryResources.GetDouble(87) * s_Temp * b_w_Temp / f_y_Temp

                .Add_FractionTwoByOne(TextDecoder.Decode("", 62543), TextDecoder.Decode("", 60896), TextDecoder.Decode("", 58194), "", "", TextDecoder.Decode("", 59358), TextDecoder.Decode("", 62492), "", TextDecoder.Decode("", 58763), TextDecoder.Decode("", 62445), "", CStr(Math.Round(Av_min, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60076))

                Av_min_Final = Av_min

                ' The inline If gives 1 when Mu equals GetDouble(8) and 0 otherwise. The absolute
                ' floor GetDouble(1883) applies only when that flag matches GetInt(1), and Max
                ' then keeps the larger area.
                If If(Mu = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then

                    Dim Av_min_Absolute As Double = BinaryResources.GetDouble(1883)

                    .Add_SimpleEqual(TextDecoder.Decode("", 62543), TextDecoder.Decode("", 61569), CStr(Math.Round(Av_min_Absolute, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59794))

                    Av_min_Final = Math.Max(Av_min_Final, Av_min_Absolute)

                End If

                ' The area is converted back with the Area ratio inverted from the input
                ' direction, under the same UnitSystem test. Otherwise Av_min_Final is returned as
                ' computed and no converted line is written.
                If UnitLibrary.UnitSystem > BinaryResources.GetInt(0) Then

                    Av_min_Final *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Area / UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).Area

                    .Add_SimpleEqual(TextDecoder.Decode("", 62543), TextDecoder.Decode("", 60896), CStr(Math.Round(Av_min_Final, UnitLibrary.Precision + BinaryResources.GetInt(0))), UnitLibrary.Texture)

                End If

            End With

            Return Av_min_Final

        End Function


        ''' <summary>
        ''' Follows the same steps as AREMA_AvMin_2021_Prestressed, but without the yield-strength
        ''' cap and with coefficient GetDouble(98) in place of GetDouble(87). The absolute floor and
        ''' the back-conversion are identical.
        ''' </summary>
        Public Function AREMA_AvMin_2021(ByRef F_c As Double, ByRef myProcedure As FormulaFormatting.FractionBuilder, ByRef Distance As Double, ByRef MyRowCategory As ConcreteCodeDefaults.ConcreteCode, ByRef b_w As Double, ByRef f_y As Double, ByRef Deck_thickness As Double, ByRef s As Double, ByRef UnitLibrary As ProjectInfoHelper.ProjectInfo2, ByRef Mu As Double) As Double

            Dim F_c_Temp As Double = F_c
            Dim f_y_Temp As Double = f_y
            Dim s_Temp As Double = s
            Dim fcSqrt As Double
            Dim b_w_Temp As Double = b_w
            Dim Av_min As Double
            Dim Av_min_Final As Double

            If UnitLibrary.UnitSystem > BinaryResources.GetInt(0) Then

                F_c_Temp *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus
                f_y_Temp *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus
                s_Temp *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).L
                b_w_Temp *= UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).L

            End If

            With myProcedure

                .Add_SimpleText(TextDecoder.Decode("", 61066))

                F_c_Temp *= BinaryResources.GetDouble(86)
                f_y_Temp *= BinaryResources.GetDouble(86)

                .Add_SimpleEqual(TextDecoder.Decode("", 58734), TextDecoder.Decode("", 58327), CStr(Math.Round(F_c_Temp, BinaryResources.GetInt(3))), TextDecoder.Decode("", 63317))

                fcSqrt = Math.Sqrt(F_c_Temp)

                .Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 62246), TextDecoder.Decode("", 63308), "", "", TextDecoder.Decode("", 63390), TextDecoder.Decode("", 58327), TextDecoder.Decode("", 57922), CStr(Math.Round(fcSqrt, BinaryResources.GetInt(0))), TextDecoder.Decode("", 63317))

                ' Doubling s doubles Av_min, and doubling f_y halves it. An f_y of zero yields
                ' Infinity, since nothing bounds it on this path.
                Av_min = BinaryResources.GetDouble(98) * s_Temp * b_w_Temp / f_y_Temp

                .Add_FractionTwoByOne(TextDecoder.Decode("", 62539), TextDecoder.Decode("", 60301), TextDecoder.Decode("", 59071), "", "", TextDecoder.Decode("", 58476), TextDecoder.Decode("", 60262), "", TextDecoder.Decode("", 63390), TextDecoder.Decode("", 59942), "", CStr(Math.Round(Av_min, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58617))

                Av_min_Final = Av_min

                If If(Mu = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then

                    Dim Av_min_Absolute As Double = BinaryResources.GetDouble(1883)

                    .Add_SimpleEqual(TextDecoder.Decode("", 62539), TextDecoder.Decode("", 61440), CStr(Math.Round(Av_min_Absolute, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58850))

                    Av_min_Final = Math.Max(Av_min_Final, Av_min_Absolute)

                End If

                ' The result leaves in project area units only when the input was converted; for
                ' other unit systems it is returned in the units it was computed in.
                If UnitLibrary.UnitSystem > BinaryResources.GetInt(0) Then

                    Av_min_Final *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Area / UnitConversions.MaterialTable(UnitLibrary.UnitSystem - BinaryResources.GetInt(0)).Area

                    .Add_SimpleEqual(TextDecoder.Decode("", 62539), TextDecoder.Decode("", 60301), CStr(Math.Round(Av_min_Final, UnitLibrary.Precision + BinaryResources.GetInt(0))), UnitLibrary.Texture)

                End If

            End With

            Return Av_min_Final

        End Function


        ''' <summary>
        ''' Returns GetDouble(93)·f_c/lambda with no unit conversion, so f_c and the result share
        ''' the caller's units. A lambda of zero gives Infinity, or NaN when f_c is also zero. The
        ''' display rounds with UnitLibrary.Style and appends a suffix to UnitLibrary.Material.
        ''' </summary>
        Public Function AREMA_2021_MaxShearReinforcementStrength(ByRef f_c As Double, ByRef lambda As Double, ByRef myProcedure As FormulaFormatting.FractionBuilder, ByRef UnitLibrary As ProjectInfoHelper.ProjectInfo2) As Double

            Dim v_u_Max_SI As Double = BinaryResources.GetDouble(93) * f_c / lambda

            myProcedure.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 63658), TextDecoder.Decode("", 58856), TextDecoder.Decode("", 63083) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60132), TextDecoder.Decode("", 60120),
                                                     "", GeometryHelpers.ConfigTextTwo, "", "",
                                                     CStr(Math.Round(v_u_Max_SI, UnitLibrary.Style)), UnitLibrary.Material & TextDecoder.Decode("", 58276))

            Return v_u_Max_SI

        End Function


    End Class


End Module
