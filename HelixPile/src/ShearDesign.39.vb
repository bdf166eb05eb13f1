Imports System.Math

Partial Friend Module ShearDesign

    Partial Public Class ShearCalculator


        ''' <summary>
        ''' Computes a scaled square-root term times fc, writes three display lines to Formula, and
        ''' returns the unrounded result. bw is copied into r before any scaling, so the caller's bw
        ''' is never changed even though it is passed ByRef.
        ''' </summary>
        Public Function ACI_318_Shear_stress_vc_times_Factor(ByRef bw As Double,
                                                           ByRef Formula As FormulaFormatting.FractionBuilder,
                                                           ByRef MySettings As ProjectInfoHelper.ProjectInfo2,
                                                           ByRef fc As Double,
                                                           ByVal SubscriptFC As String) As Double
            Dim r As Double
            r = bw
            If MySettings.UnitSystem > BinaryResources.GetInt(0) Then
                r *= UnitConversions.MaterialTable(MySettings.UnitSystem - BinaryResources.GetInt(0)).PoissonRatio / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio
            End If

            r *= BinaryResources.GetDouble(86)

            ' Shows the scaled r, rounded to GetInt(3) places, before the square root is taken.
            Formula.Add_SimpleEqual("", "ผลคูณ ค่าน้ำหนักบรรทุก ", Math.Round(r, BinaryResources.GetInt(3)), "")

            Dim Vcf_Before As Double

            ' Vcf_Before stays in the scaled unit basis here. The display on the next line
            ' multiplies it back by GetDouble(86), so the shown value is fc times Sqrt(r).
            Vcf_Before = fc * Sqrt(r) / BinaryResources.GetDouble(86)
            Formula.Add_TwoParameterLastParenthesesPower("Concrete Compressive strength ", "<math>√f'<sub>c</sub></math> = ", fc, "",
                                     " = ", "", "", Math.Round(Vcf_Before * BinaryResources.GetDouble(86), BinaryResources.GetInt(0)), "")

            Vcf_Before *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio / UnitConversions.MaterialTable(MySettings.UnitSystem - BinaryResources.GetInt(0)).PoissonRatio
            ' Rounding to MySettings.Style digits affects only the displayed text. The value
            ' returned on the next line is not rounded.
            Formula.Add_SimpleEqual("√f'<sub>c</sub> * ∑Q<sub>Loads</sub>", "&phi;<sub>v</sub> * " & SubscriptFC,
                              Math.Round(Vcf_Before, MySettings.Style), MySettings.Solvent)
            ACI_318_Shear_stress_vc_times_Factor = Vcf_Before

        End Function

        ''' <summary>
        ''' Builds the same scaled square-root term as the function above, then derives V2 from it
        ''' and the depth H, and returns V2 rather than vc. The inputs bw and H are copied into r
        ''' and d, so the caller's values are not altered.
        ''' </summary>
        Public Function ACI_318_Shear_stress_MaxSteelForce(ByRef bw As Double, ByRef H As Double,
                                                           ByRef Formula As FormulaFormatting.FractionBuilder,
                                                           ByRef MySettings As ProjectInfoHelper.ProjectInfo2) As Double
            Dim r As Double
            r = bw
            Dim d = H
            If MySettings.UnitSystem > BinaryResources.GetInt(0) Then
                r *= UnitConversions.MaterialTable(MySettings.UnitSystem - BinaryResources.GetInt(0)).PoissonRatio / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio
                ' d is converted with the D column of the same two table rows used for r. This
                ' happens only under the same UnitSystem guard, so d stays equal to H otherwise.
                d *= UnitConversions.MaterialTable(MySettings.UnitSystem - BinaryResources.GetInt(0)).D / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).D
            End If

            r *= BinaryResources.GetDouble(86)

            Formula.Add_SimpleEqual("", "ผลคูณ ค่าน้ำหนักบรรทุก ", Math.Round(r, BinaryResources.GetInt(3)), "")

            Dim vc As Double
            vc = BinaryResources.GetDouble(DepthDivisor) * Sqrt(r) / BinaryResources.GetDouble(86)
            Formula.Add_TwoParameterLastParenthesesPower("", "  = ", "f'<sub>c</sub> * " & ChrW(8730) & "fc", "",
                                     " = ", "", "", Round(vc * BinaryResources.GetDouble(86), BinaryResources.GetInt(0)), "")

            Dim V2 = BinaryResources.GetDouble(IndexFifteen) * vc * d
            vc *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio / UnitConversions.MaterialTable(MySettings.UnitSystem - BinaryResources.GetInt(0)).PoissonRatio
            Formula.Add_SimpleEqual("", "  = ", Math.Round(vc, MySettings.Style), MySettings.Solvent)

            V2 *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio / UnitConversions.MaterialTable(MySettings.UnitSystem - BinaryResources.GetInt(0)).PoissonRatio
            ' The displayed V2 is rounded to GetInt(2) digits. The returned V2 is the unrounded
            ' product of the constant, vc and d, after conversion.
            Formula.Add_TwoParameterMultiply("", "∑Q<sub>Loads</sub> <sub>required</sub> =", "", "", "", "", Math.Round(V2, BinaryResources.GetInt(2)), MySettings.Material)
            Return V2

        End Function

        Public Function ACI_318_square_root_fc(ByRef fc As Double, ByRef MySettings As ProjectInfoHelper.ProjectInfo2) As Double
            Dim r As Double
            r = fc
            If MySettings.UnitSystem > BinaryResources.GetInt(0) Then
                r *= UnitConversions.MaterialTable(MySettings.UnitSystem - BinaryResources.GetInt(0)).PoissonRatio / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio
            End If

            r *= BinaryResources.GetDouble(86)

            Return Sqrt(r) / BinaryResources.GetDouble(86) * (UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio / UnitConversions.MaterialTable(MySettings.UnitSystem - BinaryResources.GetInt(0)).PoissonRatio)

        End Function

        ''' <summary>
        ''' Returns an area chosen by SM.Type offset by GetInt(IndexFifteen). Every case except Case
        ''' 4 also writes a labelled line to Formula. The result is assigned to the function name,
        ''' which VB also lets the Formula calls read as a plain variable.
        ''' </summary>
        Public Function ACI_ReturnConcreteShearArea(ByRef SM As SectionModule.ConcreteSection, ByRef CreateVariable_As_Aw As Boolean, ByRef Formula As FormulaFormatting.FractionBuilder, ByRef MySettings As ProjectInfoHelper.ProjectInfo2) As Double

            Select Case SM.Type - BinaryResources.GetInt(IndexFifteen)

                Case 0
                    ' The area depends only on SM.Height raised to the GetDouble(DepthDivisor)
                    ' power, with constant factors before and after.
                    ACI_ReturnConcreteShearArea = BinaryResources.GetDouble(10) * SM.Height ^ BinaryResources.GetDouble(DepthDivisor) / BinaryResources.GetDouble(IndexFifteen)

                    Formula.Add_TwoParameterLastParenthesesPower("0.85*A<sub>g</sub>", "= (r<sub>o</sub>)<sup>2</sup>", "r<sub>o</sub> = " & GeometryHelpers.SecondaryLabel, "",
                                             "", "", " = ", Math.Round(ACI_ReturnConcreteShearArea, MySettings.Precision), MySettings.Texture)

                Case 3
                    ' Uses the same expression as Case 0, but subtracts the power of (Height -
                    ' Dinside). A Dinside equal to Height gives the same value as Case 0.
                    ACI_ReturnConcreteShearArea = BinaryResources.GetDouble(10) * (SM.Height ^ BinaryResources.GetDouble(DepthDivisor) - (SM.Height - SM.Dinside) ^ BinaryResources.GetDouble(DepthDivisor)) / BinaryResources.GetDouble(IndexFifteen)

                    Formula.Add_TwoParameterLastParenthesesPower("0.85*A<sub>g</sub>", "= [(r<sub>o</sub>)<sup>2</sup> - (r<sub>o</sub> - t)<sup>2</sup>]", "r<sub>o</sub> = " & GeometryHelpers.SecondaryLabel, "",
                                             " , t = ", "", " = ", Math.Round(ACI_ReturnConcreteShearArea, MySettings.Precision), MySettings.Texture)

                Case 4
                    ' The angle is a fixed constant, so the Cos and Sin factors are constant. The
                    ' result scales with Height squared. No Formula line is written for this case.
                    ACI_ReturnConcreteShearArea = BinaryResources.GetDouble(93) * (BinaryResources.GetDouble(9) * SM.Height * Cos(BinaryResources.GetDouble(1858)) * SM.Height * Sin(BinaryResources.GetDouble(1858)))

                Case Else
                    If CreateVariable_As_Aw = False Then
                        ' Example: Height 400, RStop(GetInt(1)).CentreCoord 50, and WebThickness
                        ' 10 give 10 * 350 = 3500.
                        ACI_ReturnConcreteShearArea = SM.WebThickness * (SM.Height - SM.RStop(BinaryResources.GetInt(1)).CentreCoord)

                        Formula.Add_ThreeParameterMerge("0.85*", "<strong>A<sub>w</sub></strong>",
                                               "", "", "", "", "= h * t<sub>w</sub> ", "", "", "",
                                               "", "", "", "", "          = ", Math.Round(ACI_ReturnConcreteShearArea, MySettings.Precision), MySettings.Texture)
                    Else
                        ' With the flag True, the coordinate is scaled by GetDouble(DepthDivisor)
                        ' and subtracted from WebThickness instead of from Height. The overload
                        ' below reverses which flag value selects this form.
                        ACI_ReturnConcreteShearArea = SM.Height * (SM.WebThickness - BinaryResources.GetDouble(DepthDivisor) * SM.RStop(BinaryResources.GetInt(1)).CentreCoord)

                        Formula.Add_ThreeParameterMerge("0.85*", "<strong>A<sub>w</sub></strong>",
                                               "  ", "", "", "", "= t<sub>w</sub> * h ", "", "", "",
                                               "", "", "", "", "          = ", Math.Round(ACI_ReturnConcreteShearArea, MySettings.Precision), MySettings.Texture)

                    End If
            End Select
        End Function

        ''' <summary>
        ''' Same cases as the overload above, with CheckMinorAxis choosing between the RStop and
        ''' RSbot rows. Note the flag sense differs from the other overload: here
        ''' CreateVariable_As_Aw = True selects WebThickness * (Height - coordinate).
        ''' </summary>
        Public Function ACI_ReturnConcreteShearArea(ByRef SM As SectionModule.ConcreteSection, ByRef CreateVariable_As_Aw As Boolean, ByRef Formula As FormulaFormatting.FractionBuilder, CheckMinorAxis As Boolean, ByRef MySettings As ProjectInfoHelper.ProjectInfo2) As Double

            'CheckMinorAxis = false checking major with aw0
            'CheckMinorAxis = true checking minor with aw90

            Select Case SM.Type - BinaryResources.GetInt(IndexFifteen)

                ' Cases 0, 3 and 4 ignore both flags and match the other overload exactly.
                Case 0
                    ACI_ReturnConcreteShearArea = BinaryResources.GetDouble(10) * SM.Height ^ BinaryResources.GetDouble(DepthDivisor) / BinaryResources.GetDouble(IndexFifteen)

                    Formula.Add_TwoParameterLastParenthesesPower("0.85*A<sub>g</sub>", "= (r<sub>o</sub>)<sup>2</sup>", "r<sub>o</sub> = " & GeometryHelpers.SecondaryLabel, "",
                                             "", "", " = ", Math.Round(ACI_ReturnConcreteShearArea, MySettings.Precision), MySettings.Texture)

                Case 3
                    ACI_ReturnConcreteShearArea = BinaryResources.GetDouble(10) * (SM.Height ^ BinaryResources.GetDouble(DepthDivisor) - (SM.Height - SM.Dinside) ^ BinaryResources.GetDouble(DepthDivisor)) / BinaryResources.GetDouble(IndexFifteen)

                    Formula.Add_TwoParameterLastParenthesesPower("0.85*A<sub>g</sub>", "= [(r<sub>o</sub>)<sup>2</sup> - (r<sub>o</sub> - t)<sup>2</sup>]", "r<sub>o</sub> = " & GeometryHelpers.SecondaryLabel, "",
                                             " , t = ", "", " = ", Math.Round(ACI_ReturnConcreteShearArea, MySettings.Precision), MySettings.Texture)

                Case 4
                    ACI_ReturnConcreteShearArea = BinaryResources.GetDouble(93) * (BinaryResources.GetDouble(9) * SM.Height * Cos(BinaryResources.GetDouble(1858)) * SM.Height * Sin(BinaryResources.GetDouble(1858)))

                Case Else

                    If CreateVariable_As_Aw = True Then
                        If CheckMinorAxis = False Then
                            ' Major-axis form, using the RStop entry at index GetInt(1).
                            ACI_ReturnConcreteShearArea = SM.WebThickness * (SM.Height - SM.RStop(BinaryResources.GetInt(1)).CentreCoord)

                            Formula.Add_ThreeParameterMerge("0.85*", "<strong>A<sub>w0</sub></strong>",
                                               "", "", "", "", "= t<sub>w</sub> (h-2t<sub>f</sub>)<sub>0</sub> ", "", "", "",
                                               "", "", "", "", "          = ",
                                               Math.Round(ACI_ReturnConcreteShearArea, MySettings.Precision), MySettings.Texture)

                        Else

                            ACI_ReturnConcreteShearArea = SM.WebThickness * (SM.Height - SM.RSbot(BinaryResources.GetInt(1)).CentreCoord)

                            Formula.Add_ThreeParameterMerge("0.85*", "<strong>A<sub>w90</sub></strong>",
                                               "  ", "", "", "", "= t<sub>w</sub> * (h-2t<sub>f</sub>)<sub> z </sub>", "", "", "",
                                               "", "", "", "", "          = ",
                                               Math.Round(ACI_ReturnConcreteShearArea, MySettings.Precision), MySettings.Texture)
                        End If

                    Else
                        If CheckMinorAxis = False Then
                            ' Major-axis form with the coordinate scaled by
                            ' GetDouble(DepthDivisor) and subtracted from WebThickness, then
                            ' multiplied by Height.
                            ACI_ReturnConcreteShearArea = SM.Height * (SM.WebThickness - BinaryResources.GetDouble(DepthDivisor) * SM.RStop(BinaryResources.GetInt(1)).CentreCoord)

                            Formula.Add_ThreeParameterMerge("0.85*", "<strong>Aw<sub>0</sub></strong>",
                                               "", "", "", "", "= (h-2t<sub>f</sub>)<sub>y</sub> * t<sub>w</sub>", "", "", "",
                                               "", "", "", "", "          = ",
                                               Math.Round(ACI_ReturnConcreteShearArea, MySettings.Precision), MySettings.Texture)
                        Else
                            ACI_ReturnConcreteShearArea = SM.Height * (SM.WebThickness - BinaryResources.GetDouble(DepthDivisor) * SM.RSbot(BinaryResources.GetInt(1)).CentreCoord)

                            Formula.Add_ThreeParameterMerge("0.85*", "<strong>Aw<sub>90</sub></strong>",
                                               "", "", "", "", "= (h-2t<sub>f</sub>)<sub>z</sub> * t<sub>w</sub>", "", "", "",
                                               "", "", "", "", "          = ",
                                               Math.Round(ACI_ReturnConcreteShearArea, MySettings.Precision), MySettings.Texture)
                        End If
                    End If
            End Select
        End Function

        ''' <summary>
        ''' Plain product of the three inputs and MySettings.Ratio. Example: b = 2, bf = 3, m = 4
        ''' and Ratio 0.5 give 12.
        ''' </summary>
        Public Function ACI_Return_PHI_Vc(ByRef b As Double, ByRef m As Double, ByRef bf As Double, ByRef Formula As FormulaFormatting.FractionBuilder, ByRef MySettings As ProjectInfoHelper.ProjectInfo2) As Double

            ACI_Return_PHI_Vc = b * bf * m * MySettings.Ratio

            ' Each factor is rounded separately for display: m to GetInt(2) digits, b to
            ' Precision, and bf to Style. The shown product can therefore differ slightly from the
            ' returned unrounded value.
            Formula.Add_ThreeParameterMultiply(GeometryHelpers.ConfigTextTwo & " V<sub>c</sub>", "= 0.85*2<em><sup>", GeometryHelpers.ConfigTextTwo, "",
                                               "</sup></em> * ", "*", " * Sqrt(fc)*b<sub>w</sub>*d" & ChrW(10) & " = ", "*",
                                               Math.Round(m, BinaryResources.GetInt(2)), Math.Round(b, MySettings.Precision), Math.Round(bf, MySettings.Style),
                                               Math.Round(ACI_Return_PHI_Vc, MySettings.Style), MySettings.Material)

        End Function

        Public Function ACI_Shear_Required_SteelResistance_PHI_Vs(ByRef vc As Double, ByRef phiv As Double, ByRef Vreq As Double, ByRef Formula As FormulaFormatting.FractionBuilder, ByRef MySettings As ProjectInfoHelper.ProjectInfo2) As Double

            ' Subtracts the constant multiple of phiv from Vreq, then divides by vc. A vc of zero
            ' gives an infinite or NaN Double rather than an exception.
            ACI_Shear_Required_SteelResistance_PHI_Vs = (Vreq - BinaryResources.GetDouble(IndexSeventeen) * phiv) / vc
            Formula.Add_FractionTwoByOne("<strong><math>V<sub>s required</sub> = (|V<sub>max</sub>|-8 b<sub>w</sub>cos(" & ChrW(952) & ")d) / <em>d</em></math></strong>", "<math>V<sub>s required</sub> = ", "(", " - 8" & ChrW(215), "",
                                         ") / (" & GeometryHelpers.ConfigTextTwo & ChrW(215), ")</math>", "", GeometryHelpers.ConfigTextTwo, "", "",
                                         Math.Round(ACI_Shear_Required_SteelResistance_PHI_Vs, MySettings.Style), MySettings.Material)

            ' The result never falls below the constant multiple of phiv. Example: Vreq 100,
            ' constant times phiv 30 and vc 2 give 35, and Max(35, 30) keeps 35. Vreq 40 would
            ' give 5, which is raised to 30.
            ACI_Shear_Required_SteelResistance_PHI_Vs = Max(ACI_Shear_Required_SteelResistance_PHI_Vs, BinaryResources.GetDouble(IndexSeventeen) * phiv)

            Formula.Add_TwoParameterMaxComma("V<sub>s required</sub>", "= Max(", "V<sub>s required</sub>", ",",
                                             "8" & GeometryHelpers.ConfigTextTwo & ChrW(215) & "1" & ChrW(215) & "<em>b<sub>w</sub> cos(" & ChrW(952) & ")</em>d",
                                             ")", Math.Round(ACI_Shear_Required_SteelResistance_PHI_Vs, MySettings.Style), MySettings.Material)

        End Function

        ''' <summary>
        ''' Caps fc at a limit, writes the limit and the capped value to Formula, then returns a
        ''' steel resistance. Only Ag, fyt, fcu, C8, Ratio and dv enter the result.
        ''' </summary>
        Public Function ACI_Shear_ResistanceSteel(ByRef Ag As Double, ByRef fyt As Double, ByRef fc As Double, ByRef dv As Double, ByRef C8 As Double,
                                                  ByRef Formula As FormulaFormatting.FractionBuilder,
                                                  ByRef MySettings As ProjectInfoHelper.ProjectInfo2) As Double
            Dim br_Dig As Double

            br_Dig = BinaryResources.GetDouble(98)
            ' The guard here is not-equal rather than the greater-than used in the other
            ' functions. The conversion also multiplies by row GetInt(1) over the UnitSystem row.
            If MySettings.UnitSystem <> BinaryResources.GetInt(0) Then
                br_Dig *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio / UnitConversions.MaterialTable(MySettings.UnitSystem - BinaryResources.GetInt(0)).PoissonRatio
            End If

            Dim fcu As Double
            ' fcu takes the smaller of fc and the converted cap, so a larger fc has no further
            ' effect.
            fcu = Min(fc, br_Dig)
            Formula.Add_SimpleEqual("Max cuurent value of f'c", "f'c_max", Math.Round(br_Dig, MySettings.Style),
                                MySettings.Solvent)
            Formula.Add_SimpleEqual("", "f'c", Math.Round(fcu, MySettings.Style),
                                    MySettings.Solvent)
            Dim br As Double
            ' Division by dv happens only when dv exceeds GetDouble(8). Otherwise the threshold
            ' value itself is returned. Example: Ag 2, fyt 3, fcu 4, C8 1, Ratio 1 and dv 6 give
            ' 24 / 6 = 4.
            If dv > BinaryResources.GetDouble(8) Then
                br = Ag * fyt * fcu * C8 * MySettings.Ratio / dv
            Else

                br = BinaryResources.GetDouble(8)
            End If

            Formula.Add_ThreeParameterMerge("V<sub>s</sub> = " & GeometryHelpers.ConfigTextTwo & "(A<sub>v</sub>" & ChrW(215) & "f<sub>yt</sub>" & ChrW(215) & "d<sub>v</sub>" & ChrW(215),
                                            "C<sub>8</sub>)/S", GeometryHelpers.ConfigTextTwo & "0.66 Sqrt(f'<sub>c</sub>) <em>lambda</em>",
                                            "", "", "", "", "", "", "", "", "V<sub>s</sub> = ",
                                            "", "", "", Math.Round(br, MySettings.Style), MySettings.Material)

            Return br

        End Function

        Public Function ACI_MaxShearReinforcementStrength(ByRef Ag As Double, ByRef hv2_1 As Double, ByRef Formula As FormulaFormatting.FractionBuilder, ByRef MySettings As ProjectInfoHelper.ProjectInfo2) As Double

            ' The constant multiple of Ag is divided by hv2_1. A zero hv2_1 yields Infinity or NaN
            ' as a Double, and nothing here checks for it.
            ACI_MaxShearReinforcementStrength = BinaryResources.GetDouble(IndexFifteen) * Ag / hv2_1

            ' The displayed value is rounded to MySettings.Style digits. The returned value is not
            ' rounded.
            Formula.Add_TwoParameterFractionExtended("<math>φ<sub>v </sub> V<sub>s</sub></math>", "<math>= A<sub>g</sub>  / s </math>",
                                                     "<math> =  " & GeometryHelpers.ConfigTextTwo & " A<sub>v</sub>  b<sub>ws</sub> * d<sub>v</sub>/" & ChrW(10) & " s<sup><em>2</em></sup> </math>",
                                                     "= ", "", GeometryHelpers.ConfigTextTwo, "", "",
                                                     Math.Round(ACI_MaxShearReinforcementStrength, MySettings.Style), MySettings.Material)

        End Function
    End Class

End Module
