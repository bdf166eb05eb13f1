Partial Module ShearDesign
    Partial Public Class ShearCalculator


        ' the labels the shear report writes beside its values
        Const TEXT_SHEAR As String = "Shear", TEXT_ShearSign As String = "V", TEXT_SUM As String = "Sum"
        Const TEXT_AC318 As String = "ACI 318", TEXT_AS3600 As String = "AS 3600", TEXT_BS8110 As String = "BS 8110", TEXT_NCST As String = "Nominal shear reinforcement"
        Const TEXT_ASSUMED As String = "Assumed spacing", TEXT_USETIE As String = "Use tie spacing", TEXT_CHOOSETIE As String = "Choose tie spacing"
        Const TEXT_V_S_larger_V_S_max As String = "V_s > V_s,max: enlarge the section", TEXT_psi As String = "psi", TEXT_in2 As String = "in2"
        ''' <summary>
        ''' Dispatches by code family, testing IsACI, then IsEC2, then IsAS3600; if none is set
        ''' nothing runs and ok keeps its value. Arguments bind by position, so the names at each
        ''' call site differ from the callee's parameter names, as noted at each call.
        ''' </summary>
        Public Sub Calculate_Shear_Reinforcement_for_Beam_Section(ByRef b As SectionModule.ConcreteSection, ByRef t As String, ByRef p As ProjectInfoHelper.ProjectInfo2, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef f As FormulaFormatting.FractionBuilder, ByRef ok As Boolean, ByRef CHECK_Asw As Boolean, ByRef Vu As Double, ByRef phi As Double, ByRef Av_max As Double, ByRef bar_size As Integer, ByRef Vc_acting_force As Double)
            If code.IsACI = True Then
                ' The caller's ok fills the ACI routine's CHECK_Asw slot and is the value written
                ' back. The routine's own ok gets GetInt(1) converted to Boolean. phi, Av_max, Vu,
                ' Vc_acting_force and phi fill Vu, phi, Av_max, bar_size and Vc_acting_force, in
                ' that order.
                Calculate_Shear_Reinforcement_for_Beam_Section_ACI(b, t, p, code, ok, f, BinaryResources.GetInt(1), phi, Av_max, Vu, Vc_acting_force, phi)
            ElseIf code.IsEC2 Then
                ' The caller's phi lands in the EC2 parameter Vc_acting_force, which that routine
                ' uses as its concrete resistance.
                Calculate_Shear_Reinforcement_for_Beam_Section_EC2(b, t, p, code, f, CHECK_Asw, Vu, phi, Av_max, bar_size)
                ' The EC2 routine has no ok parameter, so ok is set from a resource integer; VB
                ' converts any nonzero integer to True.
                ok = BinaryResources.GetInt(0)
            ElseIf code.IsAS3600 Then
                ' The caller's ok again fills the CHECK_Asw slot. is_console is True when the 1/0
                ' form of CHECK_Asw equals GetInt(1), and skip_avmin is passed ByVal from
                ' GetInt(1).
                Calculate_Shear_Reinforcement_for_Beam_Section_AS3600(b, t, p, code, ok, f, BinaryResources.GetInt(1), Vu, Vc_acting_force, phi, Av_max, If(CHECK_Asw, 1, 0) = BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            End If

        End Sub

        ''' <summary>
        ''' Runs the EC2 sequence: the Return_ helpers fill t and f in call order, then the routine
        ''' decides whether links are needed, checks the web limit, and derives Asw, spacing and the
        ''' provided ratio. Spacing is carried in b.ShearSpacingVertical, which is passed by
        ''' reference to several helpers.
        ''' </summary>
        Public Sub Calculate_Shear_Reinforcement_for_Beam_Section_EC2(ByRef b As SectionModule.ConcreteSection, ByRef t As String, ByRef p As ProjectInfoHelper.ProjectInfo2, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef f As FormulaFormatting.FractionBuilder, ByRef CHECK_Asw As Boolean, ByRef Vu As Double, ByRef Vc_acting_force As Double, ByRef Av_max As Double, ByRef bar_size As Integer)
            Dim Vrdc As Double
            Dim Checky As Boolean
            Dim Checky_max As Boolean
            Dim VminB As Double
            Dim v1 As Double
            Dim z As Double
            Dim s As Double
            Dim Asw As Double
            Dim Bw As Double
            Dim fcd As Double
            Dim VRDmax_2 As Double

            Return_CRDC(code.gConc, t, p, f)
            Return_k_shear_beams(b, t, p, f)
            Return_pl(b, t, p, f, CHECK_Asw)
            return_SCP(b, t, p, f, Vu)
            Return_D(b)
            z = Return_Z(b, t, p, f)
            Bw = b.WebThickness
            fcd = b.ConcreteDesignStrength
            v1 = Return_V1(b, t, p, f, code)
            ' Vrdc is taken directly from the argument rather than computed here.
            Vrdc = Vc_acting_force


            Is_Shear_reinf_needed(Vrdc, VminB, t, Checky, BinaryResources.GetInt(0), f)


            ' When no reinforcement is needed, the minimum routine writes its spacings into
            ' b.ShearSpacingVertical and b.Sv_crit through its ByRef parameters, and z fills its
            ' Sv slot; nothing after this point runs.
            If Checky = 0 Then
                Return_minimum_shear_reinf_String_Beams(b, b.ShearSpacingVertical, b.Sv_crit, z, t, p, f)
                Exit Sub
            End If

            ' Resource value 9 is passed as alphaCw, v1 fills the fcd slot and fcd fills the nu
            ' slot; Return_VRDmax only multiplies these, so the product is the same.
            VRDmax_2 = Return_VRDmax(b, Bw, z, fcd, v1, BinaryResources.GetDouble(9), t, p, f)

            ' Checks the Av_max argument against VRDmax_2; the outcome goes to Checky_max and the
            ' report.
            Is_Shear_reinf_needed(Av_max, VRDmax_2, t, Checky_max, BinaryResources.GetInt(1), f)

            ' determine Asw
            Asw = Return_Asw(b, t, p, f)

            Return_Calculated_Spacing_String(b, z, b.ShearSpacingVertical, t, p, f, Av_max, code)

            ' s is read after Return_Calculated_Spacing_String, so it sees any spacing that call
            ' stored through its ByRef argument.
            s = b.ShearSpacingVertical

            Dim PW_MIN = Return_pw_min(b, t, p, f)

            Return_pw(b, Asw, s, Bw, z, t, p, f)

            Return_Placed_Shear_Reinf_String(b, Asw, Bw, PW_MIN, b.ShearSpacingVertical, z, t, p, f, bar_size)


        End Sub

        ''' <summary>
        ''' Runs the ACI-family check. It picks a minimum-area routine by code index, derives the
        ''' concrete share and compares |Vu| with it, then sets the spacing from either the minimum
        ''' rule or the required steel share, and stores the total capacity. ok chooses which fields
        ''' are written: False writes the vertical spacing and Sv_crit, True writes the horizontal
        ''' spacing and Sh_crit.
        ''' </summary>
        Public Sub Calculate_Shear_Reinforcement_for_Beam_Section_ACI(ByRef b As SectionModule.ConcreteSection, ByRef t As String, ByRef p As ProjectInfoHelper.ProjectInfo2, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef CHECK_Asw As Boolean, ByRef f As FormulaFormatting.FractionBuilder, ByRef ok As Boolean, ByRef Vu As Double, ByRef phi As Double, ByRef Av_max As Double, ByRef bar_size As Double, ByRef Vc_acting_force As Double)

            Dim S_assumed As Double

            Dim d = Return_D(b)
            Dim bw = b.WebThickness
            Dim fc_Mpa = b.ConcreteStrength
            Dim Fyksi = b.SteelYieldStrength
            Dim ds = b.Area
            Dim Theta As Double
            Dim Vc As Double
            Dim shear_Reinforcement_is_Needed As Boolean
            ' Calculate Stirrup Spacing for and shear resistance for Beam Concrete Section
            Dim pw_min = b.Return_ACI_pw(d)
            ' Calculate the shear area Asw already placed in Stirrup Balanced section
            Dim Asw = Return_Asw(b, t, p, f)

            Dim Av = ACI_ReturnConcreteShearArea(b, BinaryResources.GetInt(1), f, p)

            Dim PH As Double

            ' The offset of code.Index from GetInt(73) picks the routine: 0 uses AREMA_AvMin, 3
            ' uses AREMA_AvMin_2021, 2 uses CSA_23_2019_AvMin, and anything else, including 1,
            ' uses ACI_AvMin.
            Select Case code.Index - BinaryResources.GetInt(73)
                Case 0
                    PH = AREMA_AvMin(fc_Mpa, f, Av, code, b.ShearSpacingVertical, Fyksi, d, bw, p, BinaryResources.GetDouble(8))
                Case 3
                    PH = AREMA_AvMin_2021(fc_Mpa, f, Av, code, b.ShearSpacingVertical, Fyksi, d, bw, p, BinaryResources.GetDouble(8))
                Case 2
                    PH = CSA_23_2019_AvMin(fc_Mpa, f, Av, code, b.ShearSpacingVertical, Fyksi, d, bw, p)
                Case Else
                    PH = ACI_AvMin(fc_Mpa, f, Av, code, b.ShearSpacingVertical, Fyksi, d, bw, p)
            End Select

            ' V1 is the depth divided by a resource divisor; prestressed sections use the full
            ' Height instead of d.
            Dim V1 = d / BinaryResources.GetDouble(ShearDesign.ShearCalculator.DepthDivisor)

            Dim ispre = b.PrestressType

            If ispre Then V1 = b.Height / BinaryResources.GetDouble(ShearDesign.ShearCalculator.DepthDivisor)

            Dim is_Prestress1 = False
            ' is_Prestress1 stays False for non-prestressed sections and otherwise takes GetInt(0)
            ' converted to Boolean.
            If ispre Then is_Prestress1 = BinaryResources.GetInt(0)

            Vc = ACI_318_Shear_stress_vc(fc_Mpa, f, Asw, PH, Av_max,
                                 b.Area, pw_min, d, code, p, is_Prestress1, V1, bar_size, Vc_acting_force, BinaryResources.GetInt(1))
            ' Theta holds whatever ACI_Return_PHI_Vc returns from Vc and AllowShear, not an angle;
            ' the need check, the steel share and the final sum all use it.
            Theta = ACI_Return_PHI_Vc(Av, code.AllowShear, Vc, f, p)

            Dim vu_used = Vu
            ' Only the magnitude of the design shear is used, so a Vu of -120 is checked as 120.
            vu_used = Math.Abs(vu_used)

            ' write Vu


            f.Add_SimpleEqual("V_{u}", TEXT_ShearSign, Math.Round(vu_used, p.Style), p.Material)


            ' write equation
            f.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo & " *" & TEXT_ShearSign & GeometryHelpers.ConfigTextTwo & " c", TEXT_AC318,
                              Math.Round(BinaryResources.GetDouble(ShearDesign.ShearCalculator.IndexSeventeen) * Theta, p.Style), p.Material)
            ' write eq

            Is_Shear_reinf_needed(vu_used, BinaryResources.GetDouble(ShearDesign.ShearCalculator.IndexSeventeen) * Theta, t, shear_Reinforcement_is_Needed, BinaryResources.GetInt(0), f)
            ' StirrupFreeShear keeps the same threshold the need check just used, so later code
            ' can compare against it without recomputing.
            b.StirrupFreeShear = BinaryResources.GetDouble(ShearDesign.ShearCalculator.IndexSeventeen) * Theta

            Dim Vs = ACI_Shear_Required_SteelResistance_PHI_Vs(code.AllowShear, Theta, vu_used, f, p)
            Dim Vs_max = ACI_MaxShearReinforcementStrength(Theta, code.AllowShear, f, p)

            ' This branch runs when the need check left the flag False.
            If shear_Reinforcement_is_Needed = 0 Then
                S_assumed = ACI_ShearReinforcementSpacingMinReinf(d, f, p)
                If ok = 0 Then
                    b.ShearSpacingVertical = S_assumed
                    b.Sv_crit = S_assumed

                Else
                    ' For column ties, a smaller maximum spacing is only reported; S_assumed keeps
                    ' the value from the minimum rule.
                    Dim S_assumed_To_Check = ACI_Column_ShearTies_MaxSpacing(b, b.ShearRebar, f, p)

                    If S_assumed_To_Check < S_assumed Then _
                        f.Add_SimpleEqual("S_{assumed}", TEXT_ASSUMED, Math.Round(S_assumed_To_Check, p.Alignment), p.Finish)


                    b.ShearSpacingHorizontal = S_assumed
                    b.Sh_crit = S_assumed
                End If

                Asw = Return_Asw(b, t, p, f)
                CHECK_Asw = BinaryResources.GetInt(0)
            Else

                ' CHECK_Asw records whether the required steel share exceeds Vs_max; the spacing
                ' below is computed in both cases.
                If Vs <= Vs_max Then
                    CHECK_Asw = BinaryResources.GetInt(0)
                Else
                    f.Add_SimpleText("V_{s}>V_{s(max)}" & " " & "(Eq: 8-25)")
                    CHECK_Asw = BinaryResources.GetInt(1)
                End If

                Asw = Return_Asw(b, t, p, f)
                S_assumed = ACI_ShearReinforcementSpacing(Vs, d, Asw, Fyksi, f, p)

                If ok Then
                    Dim S_assumed_To_Check = ACI_Column_ShearTies_MaxSpacing(b, b.ShearRebar, f, p)
                    If S_assumed_To_Check < S_assumed Then _
                                f.Add_SimpleEqual("S_{assumed}", TEXT_ASSUMED, Math.Round(S_assumed_To_Check, p.Alignment), p.Finish)
                End If

                ' The spacing is rounded to GetInt(1) decimals before being stored, so the stored
                ' fields and the steel resistance below use the rounded value.
                S_assumed = Math.Round(S_assumed, BinaryResources.GetInt(1))

                ' write
                f.Add_SimpleEqual("S_{assumed}", TEXT_USETIE, Math.Round(S_assumed, p.Alignment), p.Finish)


                If ok = 0 Then
                    b.ShearSpacingVertical = S_assumed
                    b.Sv_crit = S_assumed
                Else
                    b.ShearSpacingHorizontal = S_assumed
                    b.Sh_crit = S_assumed
                End If
            End If

            ' calculate ACI Vsm
            Dim VsMax = ACI_Shear_ResistanceSteel(code.AllowShear, Asw, Fyksi, S_assumed, d, f, p)
            ' The provided steel resistance is capped at Vs_max and then added to Theta: e.g. 180
            ' capped to 150, plus Theta 90, stores 240 in b.AxialLoad.
            VsMax = Math.Min(VsMax, Vs_max)

            b.AxialLoad = VsMax + Theta

            f.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & "  *" & TEXT_ShearSign & GeometryHelpers.ConfigTextTwo & " n", TEXT_AC318,
                                  GeometryHelpers.ConfigTextTwo & "  *" & TEXT_ShearSign & GeometryHelpers.ConfigTextTwo & " c",
                              TEXT_SUM, GeometryHelpers.ConfigTextTwo & "  *" & TEXT_ShearSign & GeometryHelpers.ConfigTextTwo & " s", TEXT_AC318,
                                  Math.Round(b.AxialLoad, p.Style), p.Material)


        End Sub

        ''' <summary>
        ''' Follows the steps of the ACI routine for AS 3600. The concrete share comes from one of
        ''' two strength routines chosen by code.GeneralType; the need check, spacing selection,
        ''' field choice by ok and capped total then follow. The design shear magnitude here comes
        ''' from the phi parameter, not from Vu.
        ''' </summary>
        Public Sub Calculate_Shear_Reinforcement_for_Beam_Section_AS3600(ByRef b As SectionModule.ConcreteSection, ByRef Section_Capacity_String As String, ByRef p As ProjectInfoHelper.ProjectInfo2, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef CHECK_Asw As Boolean, ByRef f As FormulaFormatting.FractionBuilder, ByRef ok As Boolean,
                                                                         ByRef Vu As Double, ByRef Vc_acting_force As Double, ByRef phi As Double, ByRef Av_max As Double, ByRef is_console As Boolean, ByVal skip_avmin As Boolean)

            '   Vc = ϕ Vco {[ 1 + ( f'c / 155) ] × [ As / (bwd0)]1/3} ≤ 2 ϕ Vco
            Dim Vc As Double
            ' Vs = As fyd d0 / s
            ' ϕVs = f′y (Av/s) d0
            Dim Vs As Double
            Dim Vs_max As Double
            Dim S_assumed As Double
            Dim Asw As Double
            ' Est is the E of the RebarSteel entry at GetInt(1), passed to the 2018 strength
            ' routine.
            Dim Est = CountryLookup.RebarSteel(BinaryResources.GetInt(1)).E

            Dim d = Return_D(b)
            Dim f_prime_c = b.ConcreteStrength
            Dim Fsy = b.SteelYieldStrength
            Dim tw = b.WebThickness
            Dim v_data As Double
            Dim vu_used = phi
            vu_used = Math.Abs(vu_used)

            Dim Av_for_Console As Double

            Dim Bv = AS_ReturnConcreteShearArea(b, is_console, f, p)

            Select Case code.GeneralType
                Case BinaryResources.GetInt(3)

                    Vc = AS_BeamConcreteShearStrength(b, Vu, Vc_acting_force, f, BinaryResources.GetInt(0), p, is_console)

                Case Else

                    ' When skip_avmin is True, Av_for_Console keeps its default of 0 when the 2018
                    ' routine receives it.
                    If skip_avmin = 0 Then _
                        Av_for_Console = AS3600_AvMin(b.ConcreteStrength, f, Bv, code, b.ShearSpacingVertical, b.SteelYieldStrength, d,
                                    b.WebThickness, p)


                    Vc = AS3600_2018_BeamConcreteShearStrength(b, Vu, Vc_acting_force, f, BinaryResources.GetInt(0), p, is_console,
                                                                    vu_used, Est, BinaryResources.GetDouble(9), Av_for_Console, v_data)
            End Select

            Dim PHI_Shear = AS_Return_PHI_Vc(code.AllowShear, Vc, f, p)

            ' write Vu
            f.Add_SimpleEqual("V_{u}", TEXT_SHEAR, Math.Round(vu_used, p.Style), p.Material)

            '    ' write equation
            f.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo & " *" & TEXT_SHEAR & GeometryHelpers.ConfigTextTwo & " c(is < 2 *" & GeometryHelpers.ConfigTextTwo & " *" & TEXT_SHEAR & GeometryHelpers.ConfigTextTwo & " c)", TEXT_AS3600,
                              Math.Round(BinaryResources.GetDouble(ShearDesign.ShearCalculator.IndexSeventeen) * PHI_Shear, p.Style), p.Material)

            ' Check It! 
            Dim CHECK_AS3600 = AS_ShearReinforcement_needed(b.Height, vu_used, Vc, code.AllowShear, p)

            ' The need check uses the section Height together with |phi| and Vc; the steel share
            ' and its limit reuse the ACI helpers with PHI_Shear.
            Vs = AS_Shear_Required_SteelResistance_PHI_Vs(code.AllowShear, PHI_Shear, vu_used, f, p)
            Vs_max = ACI_MaxShearReinforcementStrength(PHI_Shear, code.AllowShear, f, p)

            ' When CHECK_AS3600 is False the minimum-spacing rule applies; as in the ACI routine,
            ' a tighter tie limit is reported without replacing S_assumed.
            If CHECK_AS3600 = 0 Then
                S_assumed = ACI_ShearReinforcementSpacingMinReinf(d, f, p)
                If ok = 0 Then
                    b.ShearSpacingVertical = S_assumed
                    b.Sv_crit = S_assumed

                Else
                    Dim S_assumed_To_Check = ACI_Column_ShearTies_MaxSpacing(b, b.ShearRebar, f, p)

                    If S_assumed_To_Check < S_assumed Then _
                        f.Add_SimpleEqual("S_{assumed}", TEXT_ASSUMED, Math.Round(S_assumed_To_Check, p.Alignment), p.Finish)


                    b.ShearSpacingHorizontal = S_assumed
                    b.Sh_crit = S_assumed
                End If
                Asw = Return_Asw(b, Section_Capacity_String, p, f)
                CHECK_Asw = BinaryResources.GetInt(0)
            Else

                If Vs <= Vs_max Then
                    CHECK_Asw = BinaryResources.GetInt(0)
                Else
                    f.Add_SimpleText(TEXT_V_S_larger_V_S_max)
                    CHECK_Asw = BinaryResources.GetInt(1)
                End If

                Asw = Return_Asw(b, Section_Capacity_String, p, f)
                ' The spacing from the required steel share uses Fsy and the Asw just recomputed.
                S_assumed = ACI_ShearReinforcementSpacing(Vs, d, Asw, Fsy, f, p)

                If ok Then
                    Dim S_assumed_To_Check = ACI_Column_ShearTies_MaxSpacing(b, b.ShearRebar, f, p)
                    If S_assumed_To_Check < S_assumed Then _
                                f.Add_SimpleEqual("S_{assumed}", TEXT_ASSUMED, Math.Round(S_assumed_To_Check, p.Alignment), p.Finish)
                End If

                S_assumed = Math.Round(S_assumed, BinaryResources.GetInt(1))

                ' write
                f.Add_SimpleEqual("S_{assumed}", TEXT_CHOOSETIE, Math.Round(S_assumed, p.Alignment), p.Finish)


                If ok = 0 Then
                    b.ShearSpacingVertical = S_assumed
                    b.Sv_crit = S_assumed
                Else
                    b.ShearSpacingHorizontal = S_assumed
                    b.Sh_crit = S_assumed
                End If
            End If

            ' calculate ACI Vsm
            Dim VsMax = ACI_Shear_ResistanceSteel(code.AllowShear, Asw, Fsy, S_assumed, d, f, p)
            VsMax = Math.Min(VsMax, Vs_max)

            ' The total stored in b.AxialLoad is the capped steel share plus PHI_Shear, as in the
            ' ACI routine.
            b.AxialLoad = VsMax + PHI_Shear

            f.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & " *" & TEXT_SHEAR & GeometryHelpers.ConfigTextTwo & " n", TEXT_AS3600,
                                  GeometryHelpers.ConfigTextTwo & " *" & TEXT_SHEAR & GeometryHelpers.ConfigTextTwo & " c",
                              TEXT_SUM, GeometryHelpers.ConfigTextTwo & " *" & TEXT_SHEAR & GeometryHelpers.ConfigTextTwo & " s", TEXT_AS3600,
                                  Math.Round(b.AxialLoad, p.Style), p.Material)

        End Sub
        ''' <summary>
        ''' Computes a minimum shear area as the larger of two terms: A2, which uses √fc, and k,
        ''' which does not. Both terms are proportional to b_w·s1 and inversely proportional to Fy.
        ''' Inputs are copied to locals, so the ByRef arguments are not rescaled, and f gets a line
        ''' for each step.
        ''' </summary>
        Public Function ACI_AvMin(ByRef fc_Mpa As Double, ByRef f As FormulaFormatting.FractionBuilder, ByRef Av As Double, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef S As Double, ByRef Fyksi As Double, ByRef d As Double, ByRef bw As Double, ByRef p As ProjectInfoHelper.ProjectInfo2)
            Dim fc As Double = fc_Mpa
            Dim Fy As Double = Fyksi
            Dim b_w As Double = bw
            Dim k As Double
            Dim A1 As Double
            Dim pw As Double
            Dim A2 As Double
            Dim s1 As Double = S

            ' For unit systems above GetInt(0), strengths are scaled by SectionModulus ratios and
            ' lengths by L ratios, so the formulas run in one basis.
            If p.UnitSystem > BinaryResources.GetInt(0) Then
                fc = fc * UnitConversions.MaterialTable(p.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus
                Fy = Fy * UnitConversions.MaterialTable(p.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus

                b_w = b_w * UnitConversions.MaterialTable(p.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).L
                s1 = s1 * UnitConversions.MaterialTable(p.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).L
            End If

            f.Add_SimpleText(TEXT_NCST)
            ' Both strengths get the same resource factor after conversion; A1 then takes the
            ' square root of the scaled fc.
            fc = fc * BinaryResources.GetDouble(86)
            Fy = Fy * BinaryResources.GetDouble(86)

            f.Add_SimpleEqual("f'_{c}", TEXT_BS8110, Math.Round(fc, BinaryResources.GetInt(3)), TEXT_psi)

            A1 = Math.Sqrt(fc)

            f.Add_TwoParameterLastParenthesesPower("A_{v} =0.35 bS/F_{y})", TEXT_NCST, "", "", "(A_", TEXT_BS8110, " =0.35 bS/F", Math.Round(A1, BinaryResources.GetInt(0)), TEXT_psi)

            A2 = BinaryResources.GetDouble(234) * A1 * b_w * s1 / Fy
            f.Add_FractionTwoByOne("A_{v \min}", TextDecoder.Decode("", 60086), "0.35 b", TextDecoder.Decode("", 57639), "", "S/", "", " =0.35 bS/F", "(A_", TextDecoder.Decode("", 62551), "", Math.Round(A2, BinaryResources.GetInt(2)), TEXT_in2)
            k = BinaryResources.GetDouble(87) * b_w * s1 / Fy
            f.Add_FractionTwoByOne("A_{v \min}", TextDecoder.Decode("", 60343), "1.66b", "", "", "S/", TextDecoder.Decode("", 57639), "", "(A_", TextDecoder.Decode("", 62551), "", Math.Round(k, BinaryResources.GetInt(2)), TEXT_in2)
            ' The larger term governs: k of 0.10 and A2 of 0.12 give 0.12; a zero Fy makes both
            ' terms infinite.
            pw = Math.Max(k, A2)
            f.Add_TwoParameterMaxComma("A_{v \min}", TextDecoder.Decode("", 58085), "A_{v \min}", TextDecoder.Decode("", 60086), "A_{v \min}", TextDecoder.Decode("", 63572), Math.Round(pw, BinaryResources.GetInt(2)), TEXT_in2)

            ' For those same unit systems, the area is converted back with the CrossSectionArea
            ' ratio in the opposite order from the input scaling, so the returned value is in the
            ' project's units.
            If p.UnitSystem > BinaryResources.GetInt(0) Then
                pw = pw * UnitConversions.MaterialTable(BinaryResources.GetInt(1)).CrossSectionArea / UnitConversions.MaterialTable(p.UnitSystem - BinaryResources.GetInt(0)).CrossSectionArea
                f.Add_SimpleEqual("A_{v \min}", TextDecoder.Decode("", 58085), Math.Round(pw, p.Precision + BinaryResources.GetInt(0)), p.Texture)
            End If
            Return pw
        End Function
    End Class
End Module
