Partial Module ShearDesign
    Partial Public Class ShearCalculator
        ''' <summary>
        ''' Computes the GFRP concrete term. bw carries the concrete strength, which is converted to
        ''' base units and multiplied by 4700, the scaled k factor and the root of the strength. The
        ''' result is then converted back to project units.
        ''' </summary>
        Function GFRP_Shear_stress_vc(ByRef case_type As SectionModule.ConcreteSection, ByRef bw As Double, ByRef FileOut As FormulaFormatting.FractionBuilder, ByRef Fpc As ProjectInfoHelper.ProjectInfo2, ByRef rebar As MaterialLibrary.Laminate) As Double
            Dim Fpc_ratio As Double = bw

            ' For UnitSystem above 1, the value is scaled by the ratio of the SectionModulus
            ' entries of the project row and row 1; for 1 it is used as given.
            If Fpc.UnitSystem > 1 Then
                Fpc_ratio = Fpc_ratio * UnitConversions.MaterialTable(Fpc.UnitSystem - 1).SectionModulus / UnitConversions.MaterialTable(1).SectionModulus
            End If


            FileOut.Add_SimpleEqual("wf", "bw", Math.Round(Fpc_ratio, 3), "MPa")

            Dim Kfactor As Double = GFRP_Kfactor(rebar, case_type, Fpc)
            ' Kfactor is multiplied by a resource multiplier.
            Dim ScaledKfactor As Double = BinaryResources.GetDouble(60) * Kfactor

            ' For example, Fpc_ratio 25 and ScaledKfactor 0.3 give 4700 × 0.3 × 5 = 7050.
            Dim Ec = 4700 * ScaledKfactor * Math.Sqrt(Fpc_ratio)
            FileOut.Add_TwoParameterAdd("Ec", "4700", "Ec", "kfactor", "Ec", "Sqrt{f'c}", Math.Round(Ec, 3), "MPa")
            ' Negative results are floored at 0 before the conversion back.
            Ec = Math.Max(Ec, 0)
            ' Converts back with the inverse ratio of the same two table rows.
            Ec = Ec * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(Fpc.UnitSystem - 1).SectionModulus
            FileOut.Add_SimpleEqual("Ec", "Ec", Math.Round(Ec, Fpc.Style), Fpc.Solvent)


            Return Ec

        End Function

        ''' <summary>
        ''' k = √(2ρn + (ρn)²) − ρn, where n is the laminate-to-section modulus ratio and ρ is the
        ''' total longitudinal bar area over the section area. For example, ρ 0.01 and n 0.25 give
        ''' ρn 0.0025 and k ≈ 0.0708 − 0.0025 ≈ 0.0683.
        ''' </summary>
        Function GFRP_Kfactor(ByRef rebar As MaterialLibrary.Laminate, ByRef case_type As SectionModule.ConcreteSection, ByRef F As ProjectInfoHelper.ProjectInfo2) As Double
            Dim As_total As Double = case_type.ReturnTotalLongBarArea

            case_type.ReturnMaxBar()
            Dim Er As Double = rebar.ElasticModulus / case_type.ElasticModulus
            Dim p As Double = As_total / case_type.Return_Area(True, F)
            Return (2 * p * Er + (p * Er) ^ 2) ^ 0.5 - p * Er


        End Function
        ''' <summary>
        ''' Dispatches by section Type. Type 0 goes to the slab or rectangular routine depending on
        ''' Check_Vcw, 1 and 2 go to the rectangular routine either way, and 4 goes to the circular
        ''' routine. Any other type returns Vcap, which is still 0.
        ''' </summary>
        Function CSA_BeamShearCapacity(ByRef Case_Type As SectionModule.ConcreteSection, ByRef rebar As ConcreteCodeDefaults.ConcreteCode, ByRef FileOut As FormulaFormatting.FractionBuilder, ByRef i As BeamLoadFunctions.BeamLoad, ByRef Iterate_Capacity As Boolean, ByRef Final_Iteration As Boolean, ByRef Previous_Capacity As Double, ImposeACIMinimumCheck As Boolean, ByRef F As ProjectInfoHelper.ProjectInfo2, ByRef Check_Vcw As Boolean, Optimization As Boolean) As Double




            Dim Vcap As Double
            Dim Steel As String
            ' Jdv is never assigned, so CSA_Vcap_Rect receives False as Final_Iteration and takes
            ' the depth from the RStop layer.
            Dim Jdv As Boolean
            Select Case Case_Type.Type
                Case Is = 0

                    If Check_Vcw = True Then
                        Return CSA_Vcap_Rect_Slab(Case_Type, rebar, FileOut, Jdv, F, i)


                    Else
                        Return CSA_Vcap_Rect(Case_Type, rebar, FileOut, Jdv, F, i)


                    End If
                Case Is = 1, 2
                    If Check_Vcw = True Then
                        Return CSA_Vcap_Rect(Case_Type, rebar, FileOut, Jdv, F, i)

                    Else
                        Return CSA_Vcap_Rect(Case_Type, rebar, FileOut, Jdv, F, i)

                    End If
                Case Is = 4
                    Vcap = CSA_Vu_CIRCOL(Case_Type, i.MomentX, i.ShearX, Case_Type.IsSpiral, Final_Iteration, Steel, F.UnitSystem, Previous_Capacity, ImposeACIMinimumCheck, rebar, i.AxialForce, Iterate_Capacity, FileOut, F)
                    ' For example, a Vcap of 127 becomes 100 after the 1/1.27 reduction.
                    If Optimization = True Then
                        FileOut.Add_SimpleText("The Capacity is reduced by a factor of 1/1.27")
                        Vcap *= 1 / 1.27

                        FileOut.Add_TwoParameterMultiply("φv", "Vcap", "1/1.27", "", "φv", "Vcap", Math.Round(Vcap, F.Style), "kN")
                    End If

            End Select
            Return Vcap

        End Function



        ''' <summary>
        ''' Gives a concrete term from fc. It takes √fc in base units, caps it at a resource value,
        ''' squares it and multiplies by a resource beta.
        ''' </summary>
        Function CSA_23_2019_Shear_stress_vc(ByRef fc As Double, ByRef FileOut As FormulaFormatting.FractionBuilder, ByRef Vu As Double, ByRef Mu As Double, ByRef bv As Double, ByRef dv As Double, ByRef P As Double, ByRef Av As Double, ByRef Fpc As ProjectInfoHelper.ProjectInfo2) As Double
            Dim fc_ratio As Double = fc
            Dim bv_ratio As Double = bv
            Dim dv_ratio As Double = dv
            Dim Av_ratio As Double = Av
            Dim beta As Double
            ' For any unit system other than 3, the strength is converted through SectionModulus
            ' ratios.
            If Fpc.UnitSystem <> 3 Then

                fc_ratio = fc_ratio * UnitConversions.MaterialTable(Fpc.UnitSystem - 1).SectionModulus / UnitConversions.MaterialTable(1).SectionModulus
                bv_ratio = bv_ratio * UnitConversions.MaterialTable(Fpc.UnitSystem - 1).PoissonRatio / UnitConversions.MaterialTable(1).PoissonRatio
                dv_ratio = dv_ratio * UnitConversions.MaterialTable(Fpc.UnitSystem - 1).CrossSectionArea / UnitConversions.MaterialTable(1).CrossSectionArea
                Av_ratio = Av_ratio * UnitConversions.MaterialTable(Fpc.UnitSystem - 1).D / UnitConversions.MaterialTable(1).D
            End If

            beta = BinaryResources.GetDouble(1012)

            FileOut.Add_SimpleEqual("vu", "Vu", Math.Round(fc_ratio, 3), "MPa")

            Dim v_R1 = BinaryResources.GetDouble(93)
            Dim v_R2 = Math.Sqrt(fc_ratio)

            FileOut.Add_TwoParameterLastParenthesesPower("vr1", "0.8", "", "", "60", "√fc", "MPa", Math.Round(v_R2, 3), ".25")

            FileOut.Add_SimpleEqual("vr1", "0.21", Math.Round(v_R1, 3), "MPa")
            ' For example, fc 25 gives √25 = 5; with a cap above 5 the value stays 5.
            v_R2 = Math.Min(v_R2, v_R1)
            FileOut.Add_TwoParameterMinComma("vr", "vr2", "vr", "0.8", "vr", "0.21", Math.Round(v_R2, 3), "MPa")


            ' r2 is a project-unit copy used only for the report line, and it is overwritten
            ' before the return.
            Dim r2 = v_R2
            r2 = r2 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(Fpc.UnitSystem - 1).SectionModulus
            FileOut.Add_SimpleEqual("vr2", "vr2", Math.Round(r2, Fpc.Style), Fpc.Solvent)
            ' This makes v_R2 its own square times beta, for example 5 × 5 × beta = 25 beta, which
            ' is the returned value.
            v_R2 *= v_R2 * beta

            FileOut.Add_TwoParameterMultiply("vc", "vr2", beta, "", "vc", "vr2", Math.Round(v_R2, Fpc.Style + 1), Fpc.Solvent)

            r2 = v_R2

            Return r2
        End Function
        ''' <summary>
        ''' Takes the same steps as CSA_23_2019_Shear_stress_vc with a different resource beta, and
        ''' appends /m to the reported unit.
        ''' </summary>
        Function CSA_23_2019_Shear_stress_vc_Slab(ByRef fc As Double, ByRef FileOut As FormulaFormatting.FractionBuilder, ByRef Vu As Double, ByRef Mu As Double, ByRef bv As Double, ByRef dv As Double, ByRef P As Double, ByRef Av As Double, ByRef Fpc As ProjectInfoHelper.ProjectInfo2) As Double
            Dim fc_ratio As Double = fc
            Dim bv_ratio As Double = bv
            Dim dv_ratio As Double = dv
            Dim Av_ratio As Double = Av
            Dim beta As Double
            If Fpc.UnitSystem <> 3 Then

                fc_ratio = fc_ratio * UnitConversions.MaterialTable(Fpc.UnitSystem - 1).SectionModulus / UnitConversions.MaterialTable(1).SectionModulus
                bv_ratio = bv_ratio * UnitConversions.MaterialTable(Fpc.UnitSystem - 1).PoissonRatio / UnitConversions.MaterialTable(1).PoissonRatio
                dv_ratio = dv_ratio * UnitConversions.MaterialTable(Fpc.UnitSystem - 1).CrossSectionArea / UnitConversions.MaterialTable(1).CrossSectionArea
                Av_ratio = Av_ratio * UnitConversions.MaterialTable(Fpc.UnitSystem - 1).D / UnitConversions.MaterialTable(1).D
            End If

            beta = BinaryResources.GetDouble(968)

            FileOut.Add_SimpleEqual("vu", "Vu", Math.Round(fc_ratio, 3), "MPa")

            Dim v_R1 = BinaryResources.GetDouble(93)
            Dim v_R2 = Math.Sqrt(fc_ratio)

            FileOut.Add_TwoParameterLastParenthesesPower("vr1", "0.8", "", "", "60", "√fc", "MPa", Math.Round(v_R2, 3), ".25")

            FileOut.Add_SimpleEqual("vr1", "0.21", Math.Round(v_R1, 3), "MPa")
            v_R2 = Math.Min(v_R2, v_R1)
            FileOut.Add_TwoParameterMinComma("vr", "vr2", "vr", "0.8", "vr", "0.21", Math.Round(v_R2, 3), "MPa")


            Dim r2 = v_R2
            r2 = r2 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(Fpc.UnitSystem - 1).SectionModulus
            FileOut.Add_SimpleEqual("vr2", "vr2", Math.Round(r2, Fpc.Style), Fpc.Solvent)
            v_R2 *= v_R2 * beta

            FileOut.Add_TwoParameterMultiply("vc", "vr2", beta, "", "vc", "vr2", Math.Round(v_R2, Fpc.Style + 1), Fpc.Solvent & "/m")

            r2 = v_R2

            Return r2
        End Function



        ''' <summary>
        ''' Minimum shear area is (750/1750) × 0.06 × √fc × b × s / fy. When UnitSystem is not 3,
        ''' fc, fy, b and s are first converted from project units. For UnitSystem above 1, the
        ''' result is converted back.
        ''' </summary>
        Function CSA_23_2019_AvMin(ByRef FC As Double, ByRef FileOut As FormulaFormatting.FractionBuilder, ByRef bv As Double, ByRef rebar As ConcreteCodeDefaults.ConcreteCode, ByRef s As Double,
                         ByRef fy As Double, ByRef dv As Double, ByRef b As Double, ByRef F As ProjectInfoHelper.ProjectInfo2) As Double
            Dim FC_US As Double = FC
            Dim fyv_US As Double = fy
            Dim b_US As Double = b
            Dim s_Prime As Double
            Dim s_US As Double = s


            If F.UnitSystem <> 3 Then

                FC_US = FC_US * UnitConversions.MaterialTable(F.UnitSystem - 1).SectionModulus / UnitConversions.MaterialTable(1).SectionModulus
                fyv_US = fyv_US * UnitConversions.MaterialTable(F.UnitSystem - 1).SectionModulus / UnitConversions.MaterialTable(1).SectionModulus
                b_US = b_US * UnitConversions.MaterialTable(F.UnitSystem - 1).D / UnitConversions.MaterialTable(1).D
                s_US = s_US * UnitConversions.MaterialTable(F.UnitSystem - 1).D / UnitConversions.MaterialTable(1).D


            End If
            FileOut.Add_SimpleText("The minimum spacing is:")
            FileOut.Add_SimpleEqual("Smin", "900", Math.Round(FC_US, 3), "MPa")

            FileOut.Add_TwoParameterLastParenthesesPower("s'", "s", "", "", "dv", "900", "in", Math.Round(s_Prime, 1), ".7")


            ' For example, fc 25, b 300, s 200 and fy 400 give 0.4286 × 0.06 × 5 × 300 × 200 / 400
            ' ≈ 19.3.
            Dim minAv As Double = 750 / 1750 * 0.06 * Math.Sqrt(FC_US) * b_US * s_US / fyv_US
            FileOut.Add_SimpleEqual("AvMin", "Avmin", "0.06" & "In" & Math.Round(minAv, 2), "mm²")
            If F.UnitSystem > 1 Then

                minAv = minAv * UnitConversions.MaterialTable(1).CrossSectionArea / UnitConversions.MaterialTable(F.UnitSystem - 1).CrossSectionArea


                FileOut.Add_SimpleEqual("AvMin", "Avmin", Math.Round(minAv, F.Precision + 1), F.Texture)


            End If

            Return minAv


        End Function
        ''' <summary>
        ''' Rectangular CSA capacity is the steel term plus φVc. The minimum area may be waived for
        ''' deep sections, and capacity is zeroed when shear is high and Av is short.
        ''' </summary>
        Function CSA_Vcap_Rect(ByRef Case_Type As SectionModule.ConcreteSection, ByRef rebar As ConcreteCodeDefaults.ConcreteCode, ByRef FileOut As FormulaFormatting.FractionBuilder, ByRef Final_Iteration As Boolean, ByRef F As ProjectInfoHelper.ProjectInfo2, ByRef i As BeamLoadFunctions.BeamLoad)




            Dim minAv As Double


            Dim Vcap As Double
            Dim v_R As Double
            Dim Steel As String
            Dim d As Double
            Dim Av As Double
            Dim beta As Double
            Dim Vs As Double

            ' Final_Iteration picks the bar layer for d: False uses RStop, True uses RSbot.
            If Final_Iteration = False Then
                d = Case_Type.Height - Case_Type.RStop(1).CentreCoord
            Else
                d = Case_Type.Height - Case_Type.RSbot(1).CentreCoord
            End If
            Dim pw As Double = Case_Type.Return_ACI_pw(d)

            ' The steel term uses ShearSpacingHorizontal, while the minimum-area check uses
            ' ShearSpacingVertical.
            Dim s = Case_Type.ShearSpacingHorizontal
            Dim bv = ACI_ReturnConcreteShearArea(Case_Type, True, FileOut, Final_Iteration, F)
            Dim bw = Case_Type.WebThickness

            Av = Return_Asw(Case_Type, Steel, F, FileOut)

            Vs = ACI_Shear_ResistanceSteel(rebar.AllowShear, Av, Case_Type.SteelYieldStrength, s, d, FileOut, F)
            ' The minimum area is computed with the web thickness as b.
            minAv = CSA_23_2019_AvMin(Case_Type.ConcreteStrength, FileOut, bv, rebar, Case_Type.ShearSpacingVertical, Case_Type.SteelYieldStrength, d, bw, F)


            Dim PrestressTypeNum As Integer = Case_Type.PrestressType
            beta = CSA_23_2019_Shear_stress_vc(Case_Type.ConcreteStrength, FileOut, Av, minAv, i.AxialForce, Case_Type.Area, pw, d, F)

            ' beta holds the concrete stress, and v_R is its φ-factored force over bv.
            v_R = ACI_Return_PHI_Vc(bv, rebar.AllowShear, beta, FileOut, F)


            Dim DepthLimit As Double = BinaryResources.GetDouble(234)
            ' The height is scaled by F.Span, and for UnitSystem 1 by a further resource factor,
            ' before it is compared with DepthLimit.
            Dim ScaledHeight As Double = Case_Type.Height * F.Span
            If F.UnitSystem = 1 Then
                ScaledHeight *= BinaryResources.GetDouble(1890)
            End If
            Dim Vu_Resultant As Double
            If DepthLimit < ScaledHeight Then
                FileOut.Add_SimpleText("The maximum bar depth is 6 inch, therefore the calculations are based on a section having the depth of 6 inch")
                ' Takes the resultant of the two shear components; for example, Vx 30 and Vy 40
                ' give 50.
                Vu_Resultant = (Math.Abs(i.ShearX ^ 2 + i.ShearY ^ 2)) ^ 0.5
                FileOut.Add_SimpleEqual("Vu", "√(Vx² + Vy²)", Math.Round(Vu_Resultant, 2), F.Material)
                ' When the resultant is below the concrete stress value, minAv is set to 0 so the
                ' final check cannot zero the capacity.
                If Math.Abs(Vu_Resultant) < beta Then
                    minAv = 0
                    FileOut.Add_SimpleText("Since Vu is smaller than vc, the minimum shear reinforcement is not required")
                Else
                    FileOut.Add_SimpleText("Since Vu is not smaller than vc, the minimum shear reinforcement is required")
                End If
            End If

            ' Capacity is the steel term plus φVc, before the minimum-area check.
            Vcap = Vs + v_R
            FileOut.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & "vcap", "φvs", GeometryHelpers.ConfigTextTwo & "vu", "φvs", GeometryHelpers.ConfigTextTwo & "vu", "vs", Math.Round(Vcap, F.Style), F.Material)


            ' For example, with v_R 100, an |ShearX| of 60 exceeds half of v_R, so an Av below
            ' minAv makes Vcap 0.
            If Math.Abs(i.ShearX) > 0.5 * v_R AndAlso Av < minAv Then
                FileOut.Add_SimpleText("since Vu/ϕvc > 1, and Av is smaller than Avmin, the stress in steel should not exceed 200Mpa")
                Vcap = 0
            End If

            Return Vcap
        End Function

        ''' <summary>
        ''' Repeats the depth, pw, bv, Av, minimum-area and concrete-stress steps of CSA_Vcap_Rect,
        ''' including their report output, but forms no steel or φ term.
        ''' </summary>
        Function CsaConcreteShearCapacity(ByRef Case_Type As SectionModule.ConcreteSection, ByRef rebar As ConcreteCodeDefaults.ConcreteCode, ByRef FileOut As FormulaFormatting.FractionBuilder, ByRef Final_Iteration As Boolean, ByRef F As ProjectInfoHelper.ProjectInfo2, ByRef i As BeamLoadFunctions.BeamLoad) As Double

            Dim minAv As Double


            Dim Vcap As Double
            Dim Steel As String
            Dim d As Double
            Dim Av As Double
            Dim beta As Double

            ' Uses the same depth selection as CSA_Vcap_Rect.
            If Final_Iteration = False Then
                d = Case_Type.Height - Case_Type.RStop(1).CentreCoord
            Else
                d = Case_Type.Height - Case_Type.RSbot(1).CentreCoord
            End If
            Dim pw As Double = Case_Type.Return_ACI_pw(d)

            Dim bv = ACI_ReturnConcreteShearArea(Case_Type, True, FileOut, Final_Iteration, F)
            Dim bw = Case_Type.WebThickness

            Av = Return_Asw(Case_Type, Steel, F, FileOut)


            minAv = CSA_23_2019_AvMin(Case_Type.ConcreteStrength, FileOut, bv, rebar, Case_Type.ShearSpacingVertical, Case_Type.SteelYieldStrength, d, bw, F)


            Dim PrestressTypeNum As Integer = Case_Type.PrestressType
            beta = CSA_23_2019_Shear_stress_vc(Case_Type.ConcreteStrength, FileOut, Av, minAv, i.AxialForce, Case_Type.Area, pw, d, F)

            Return Vcap

        End Function

    End Class

End Module
