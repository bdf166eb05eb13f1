Imports ETABSv1

Partial Module ShearDesign

    Partial Public Class ShearCalculator



        ''' <summary>
        ''' Computes a two-way shear stress. The first argument is converted to N-mm length units
        ''' and its square root is taken. fc enters only through the factor 1 + 2 / fc. The result
        ''' is the smaller of vr1 = 0.19 * Kr * (1 + 2 / fc) * root and vr2 = 0.38 * root. For
        ''' example, a root of 5 with fc 4 gives vr1 1.425 and vr2 1.9, so vr is 1.425.
        ''' </summary>
        Public Function CSA_23_2019_Shear_stress_vr_TwoWay(ByRef bo As Double, ByRef Vv As FormulaFormatting.FractionBuilder, ByRef fc As Double, ByRef st_unit As ProjectInfoHelper.ProjectInfo2) As Double

            Dim u1 As Double = bo

            ' The conversion multiplies by the ratio of the L entries for the project's unit
            ' system and mmN. It is skipped when the project already uses mmN.
            If st_unit.UnitSystem <> eUnitSystemType.mmN Then
                u1 = u1 * (UnitConversions.MaterialTable(st_unit.UnitSystem).L / UnitConversions.MaterialTable(eUnitSystemType.mmN).L)
            End If

            Dim Kr = 1.0


            Dim SqrtFc = System.Math.Sqrt(u1)
            Dim V1 = 0.19 * Kr * (1 + 2 / fc) * SqrtFc


            Vv.Add_SimpleEqual("fck", "=", System.Math.Round(u1, 3), "MPa")
            Vv.Add_TwoParameterLastParenthesesPower("vr1", "=", "", "", "0.19", "∙", "λ", System.Math.Round(SqrtFc, 3), "MPa")

            Vv.Add_ThreeParameterMerge("vr1", "=", "0.19" & GeometryHelpers.CaptionText, "∙", "", "", "1", "∙", "", "", "", "(1+2/20)", "∙", "", "", Math.Round(V1, 2), "MPa")

            Dim V2 = 0.38 * SqrtFc
            Vv.Add_TwoParameterMultiply("vr2", "=", "0.38", "", "∙", "", Math.Round(V2, 3), "MPa")

            Dim vrMin = System.Math.Min(V1, V2)
            Vv.Add_TwoParameterMinComma("vr", "=", "Min", "vr1", ",", "vr2", System.Math.Round(vrMin, 2), "MPa")

            ' The inverse L ratio converts the minimum back to the project's units before it is
            ' returned.
            vrMin = vrMin * (UnitConversions.MaterialTable(eUnitSystemType.mmN).L / UnitConversions.MaterialTable(st_unit.UnitSystem).L)


            Vv.Add_TwoParameterMultiply("", "", Kr, "", "", "  ", Math.Round(SqrtFc, st_unit.Style), st_unit.Solvent)


            Return vrMin

        End Function

        ''' <summary>
        ''' Returns 0.5 times the square root of the strength in MPa. For example, 25 MPa gives 2.5.
        ''' In non-mmN unit systems the value is then scaled by DetermineUnitConvertorFy.
        ''' </summary>
        Function CalculateCsaTensileStrength(ByRef fc As Double, ByRef g As ProjectInfoHelper.ProjectInfo2) As Double

            Dim fct = 1.0

            Dim R = 0.5

            Dim Rt As Double = System.Math.Sqrt(Return_FcMPA(fc, g))
            Dim cfctm = R * Rt

            If g.UnitSystem <> eUnitSystemType.mmN Then
                fct = UnitConversions.DetermineUnitConvertorFy(eUnitSystemType.mmN, g.UnitSystem)
                cfctm *= fct
            End If

            Return cfctm

        End Function

        ''' <summary>
        ''' Dispatches on the design code, and the order of the tests matters: EC2, then AS3600,
        ''' then CSA, then IS456, with ACI for everything else. In the CSA call, Vp goes into the bo
        ''' slot and FcMPa into the fc slot.
        ''' </summary>
        Public Function PunchingShearStressStrength(ByRef Vp As Double, ByRef Vv As FormulaFormatting.FractionBuilder, ByRef St_Unit As ProjectInfoHelper.ProjectInfo2,
                                                    ByRef bo As Double, ByRef d As Double, ByRef fc As Double, ByRef e As Double, ByVal Psi As Boolean,
                                                    ByRef Lb As ConcreteCodeDefaults.ConcreteCode, ByRef cc As Double, ByRef FcMPa As Double) As Object

            Dim vc As Double

            If Lb.IsEC2() Then

                vc = CDbl(EC2_PunchingStrength(fc, e, Vp, bo, St_Unit, Lb, Vv, d, Psi, cc))

            ElseIf Lb.IsAS3600_2018() Or Lb.IsAS3600() Then

                Dim pS = If(AS3600_2028_Vvo_ShearStrengthSlabs(Vp, St_Unit, True, FcMPa, cc, Lb.AllowShear) = 0, 1, 0)

            ElseIf Lb.IsCSA() Then

                vc = CSA_23_2019_Shear_stress_vr_TwoWay(Vp, Vv, FcMPa, St_Unit)

            ElseIf Lb.IsIS456() Then

                vc = CDbl(IS456_TcTwoWay(Vp, St_Unit, FcMPa))

            Else

                vc = ACI_318_2019_PunchingShearStressVc(Vp, Vv, St_Unit)

            End If


            Return vc

        End Function

        ''' <summary>
        ''' Returns a crack width chosen by code family. With Select Case True, the first true case
        ''' wins. ACI passes a fixed 0.47 as the tensile value, CSA passes 0.5√f'c, and AS3600 and
        ''' IS456 pass ConcreteTensileStrength. A code that matches no case returns Nothing, which
        ''' is zero for Double.
        ''' </summary>
        Public Function RectSectionSimpleCrackWidth(ByRef Lb As ConcreteCodeDefaults.ConcreteCode, ByRef gradeConc As SectionModule.ConcreteSection, ByRef lRebar As MaterialRoutines.Material, ByRef rRebar As MaterialRoutines.Material, ByRef sttUnit As ProjectInfoHelper.ProjectInfo2, ByRef Ast As Double, ByRef d As Double, ByVal Psi As Boolean,
                                                    Optional ByRef θ As Double = 1.0) As Double
            Dim ooPsi = True
            ' ooPsi is switched off for depths below 80 and replaces the incoming Psi in every
            ' ACI_RectCrackWidth call.
            If d < 80 Then ooPsi = False

            RectSectionSimpleCrackWidth = Nothing
            Dim crackState As Object
            Dim crackText As String
            Select Case True
                Case Lb.IsACI()
                    RectSectionSimpleCrackWidth = ACI_RectCrackWidth(gradeConc, lRebar, rRebar, sttUnit, Ast, d, ooPsi, θ, 0.47)
                Case Lb.IsCSA()
                    Dim fcr = CalculateCsaTensileStrength(lRebar.CompressiveStrength, sttUnit)
                    RectSectionSimpleCrackWidth = ACI_RectCrackWidth(gradeConc, lRebar, rRebar, sttUnit, Ast, d, ooPsi, θ, fcr)
                Case Lb.IsEC2()
                    ' srm is the rebar stress divided by BaseStrength times sttUnit.Ratio. The
                    ' EC7_CrackWidth result is then multiplied by 240 and by sttUnit.Scale.
                    Dim srm = RECT_Simple_RebarStress(gradeConc, lRebar, rRebar, sttUnit, Ast, d, ooPsi, θ) / (rRebar.BaseStrength * sttUnit.Ratio)

                    RectSectionSimpleCrackWidth = EC7_CrackWidth(Lb, gradeConc, True, ooPsi, srm, sttUnit, Psi, crackText, crackState, rRebar) * 240
                    RectSectionSimpleCrackWidth *= sttUnit.Scale
                Case Lb.IsAS3600(), Lb.IsIS456()
                    Dim fcr = ConcreteTensileStrength(lRebar.CompressiveStrength, sttUnit)
                    RectSectionSimpleCrackWidth = ACI_RectCrackWidth(gradeConc, lRebar, rRebar, sttUnit, Ast, d, ooPsi, θ, fcr)

            End Select
        End Function


    End Class

    ' ProjectInfo2.UnitSystem numbers (1-based, MaterialTable index + 1): 3 is the N-mm set (Dx 0.1, E 1) of SetNewUnitConversions.
    Public Enum eUnitSystemType
        mmN = 3
    End Enum
End Module
