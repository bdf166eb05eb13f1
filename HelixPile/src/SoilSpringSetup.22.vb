Partial Module SoilSpringSetup

    ''' <summary>
    ''' Scales the spring values at index i of ga by how much the full coefficient sum outweighs the
    ''' phi-only sum once effective stress and cohesion are included. Each effective value is Pa *
    ''' Sum_Phi_Z_Effective + GetDouble(11) * Cohesion(i) * Sqrt(Pa * (GetDouble(9) + Effect_Of_c)).
    ''' The ratio d_a multiplies Pak into R(i) and Pkr into Flow(i), and both are written back into
    ''' ga through ByRef. Example: SR_EFF = 30 and SQ_EFF = 20 give d_a = 1.5, so Pak = 2 gives R =
    ''' 3 and Pkr = 4 gives Flow = 6.
    ''' </summary>
    Public Sub Resist_AdjustSoilSpringR_Bwall(ByRef ga As SoilMath.SoilData2, ByRef bf As WallAnalysis.RetainingWall, ByRef Pa_Full_Sum As Double, ByRef Pa_Phi_Sum As Double, ByRef A2 As StageListHelpers.StageSettings, ByRef i As Integer, ByRef Sum_Phi_Z_Effective As Double, ByRef Pak As Double, ByRef Pkr As Double)

        Dim d_a, SR_EFF, SQ_EFF As Double

        ' Effect_Of_c stays 0 unless A2.UseWallKpC is set and the wall's adhesionPerSu is above
        ' the GetDouble(8) threshold. It then adds adhesionPerSu / GetDouble(88) inside both
        ' square roots below, so it changes SR_EFF and SQ_EFF together rather than just one of
        ' them.
        Dim Effect_Of_c As Double = 0
        'effect of clay layer on the spring coefficient for retaining walls
        If A2.UseWallKpC Then
            If bf.adhesionPerSu > BinaryResources.GetDouble(8) Then
                Effect_Of_c = bf.adhesionPerSu / BinaryResources.GetDouble(88)
            End If
        End If

        ' SR_EFF and SQ_EFF use the same formula and differ only in the coefficient sum. The
        ' cohesion term therefore grows with the square root of each sum and not linearly, which
        ' is why d_a differs from a plain ratio of the two sums.
        SR_EFF = Pa_Full_Sum * Sum_Phi_Z_Effective + BinaryResources.GetDouble(11) * ga.Cohesion(i) * Math.Sqrt(Pa_Full_Sum * (BinaryResources.GetDouble(9) + Effect_Of_c))
        SQ_EFF = Pa_Phi_Sum * Sum_Phi_Z_Effective + BinaryResources.GetDouble(11) * ga.Cohesion(i) * Math.Sqrt(Pa_Phi_Sum * (BinaryResources.GetDouble(9) + Effect_Of_c))
        ' The effective ratio is used only when the denominator clears the GetDouble(8) threshold.
        ' Otherwise the code falls back to the bare coefficient ratio below, dropping both the
        ' effective-stress and the cohesion terms.
        If SQ_EFF > BinaryResources.GetDouble(8) Then

            d_a = SR_EFF / SQ_EFF

            ga.R(i) = Pak * d_a
            ga.Flow(i) = Pkr * d_a

        Else
            ' In the fallback, Pa_Full_Sum = 6 and Pa_Phi_Sum = 4 give a factor of 1.5, so Pak = 2
            ' gives R = 3 and Pkr = 4 gives Flow = 6, the same values as the example above.
            ga.R(i) = Pak * Pa_Full_Sum / Pa_Phi_Sum
            ga.Flow(i) = Pkr * Pa_Full_Sum / Pa_Phi_Sum
        End If
    End Sub
    ''' <summary>
    ''' Converts a Coulomb-based Kp_sum into the equivalent for the passive method chosen by
    ''' A2.PassiveKpMethod, offset by GetInt(0). It multiplies Kp_sum by Kp_method / Kp_Coul, with
    ''' both coefficients evaluated for the same soil friction, wall adhesion and wall friction.
    ''' Example: Kp_sum = 6, Kp_Coul = 3 and a method value of 4.5 give 9. A selector value matching
    ''' no case returns Kp_sum unchanged.
    ''' </summary>
    Public Function Resist_AdjustKcoul_ForCaquotLancellota(ByRef Kp_sum As Double, ByRef A2 As StageListHelpers.StageSettings, ByRef Phi_Soil As Double, ByRef WallAdh As Double, ByRef WallPhi As Double, ByRef gam_Soil As Double)
        Dim Kp_Four_Eq As Double = Kp_sum
        Dim Kp_lancel As Double
        ' Kp_Coul is the denominator of every conversion below, so it is computed once before the
        ' Select.
        Dim Kp_Coul As Double = EarthPressure.Coulomb_Kp(Phi_Soil, BinaryResources.GetDouble(8), BinaryResources.GetDouble(12), WallAdh, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, WallPhi, gam_Soil)
        ' This numbering (Butte table 0, Caquot-Kerisel 1, Lancellota 2, Eurocode 3 and 4) is not
        ' the one Return_KP uses for Def_Wall_Start (Coulomb 0, Butte 1, Caquot 2, Lancellota 3,
        ' Eurocode 4 and 5). A value must not be carried from one selector to the other.
        Select Case A2.PassiveKpMethod - BinaryResources.GetInt(0)
            Case 2
                Kp_lancel = EarthPressure.Lancellota_Kp(Phi_Soil, BinaryResources.GetDouble(8), WallAdh, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, WallPhi, gam_Soil)
                Kp_Four_Eq = (Kp_sum * Kp_lancel / Kp_Coul)

            Case 0
                ' Kp_ButteeTable takes its angle arguments in a different order from the other
                ' methods: the GetDouble(8) value and WallAdh come first and Phi_Soil third.
                Kp_lancel = EarthPressure.Kp_ButteeTable(BinaryResources.GetDouble(8), WallAdh, Phi_Soil, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                Kp_Four_Eq = (Kp_sum * Kp_lancel / Kp_Coul)

            Case 1
                Kp_lancel = EarthPressure.Kp_CaquotKerisel(Phi_Soil, WallAdh, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                Kp_Four_Eq = (Kp_sum * Kp_lancel / Kp_Coul)

            Case 3
                Kp_lancel = EarthPressure.EurocodePassiveCoefficient(Phi_Soil, BinaryResources.GetDouble(8), BinaryResources.GetDouble(12), WallAdh, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                Kp_Four_Eq = (Kp_sum * Kp_lancel / Kp_Coul)
            Case 4
                Kp_lancel = EarthPressure.EurocodePassiveCoefficientAlternate(Phi_Soil, BinaryResources.GetDouble(8), BinaryResources.GetDouble(12), WallAdh, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                Kp_Four_Eq = (Kp_sum * Kp_lancel / Kp_Coul)
        End Select
        ' When no case matched, Kp_Four_Eq still holds its initial copy of Kp_sum.
        Return Kp_Four_Eq
    End Function


    ''' <summary>
    ''' Computes, for stage n_Stage, a passive resistance at every node of one spring family and
    ''' writes it to both R and Flow of each active spring. It also appends the seismic and per-soil
    ''' Kp report lines to Z_Soil_Or_Rock_items. When j = GetInt(0), it works on ActiveSpringsA/B,
    ''' with the slope from WaterLoadAw and the stress from AtRestV. When j = -1, it works on
    ''' PassiveSpringsA/B, with the slope from BottomReaction and the stress from ResultsRa. Any
    ''' other j only produces the header and seismic text.
    ''' </summary>
    Public Sub Resist_Kp_Alpha_DFR(ByRef n_Stage As Integer, ByRef DWS As WallAnalysis.WallSolver, ByRef A2 As StageListHelpers.StageSettings, ByRef j As Integer, ByRef Sum_Phi_Z_Effective As Double, ByRef DF_WallStart As Integer, ByVal Calc_Passive_string_name As Boolean, ByVal Calc_Passive_withXML As Boolean, ByRef Kp_String_Name As String, ByRef Kp_String_Description As String, ByRef stageRef As SoilCodeDefaults.SoilCodeSet, ByRef Z_Soil_Or_Rock_items As FormulaFormatting.FractionBuilder, ByRef wall As WallAnalysis.RetainingWall, ByRef KpRecords As List(Of EarthPressure.SoilLayer2), ByRef DataCols As ProjectInfoHelper.ProjectInfo2)

        Dim i As Integer
        Dim kp_Total_z_i, Adh_ws, Phi_ws, Rak, nak As Double
        Dim Kp_Alpha_Sum, cos_alph, sin_alph, Kp_breve_sum As Double

        ' When A2.EQ_Use is false, Kp_Alpha_Sum and Kp_breve_sum keep the default Double value 0
        ' of VB locals. They are still passed to every Return_KP call.
        Dim b_color As Boolean = A2.EQ_Use

        With Z_Soil_Or_Rock_items

            .Add_SimpleText("    For all Bedding Planes Below the Computing Point (Y) " & A2.Name)

            If b_color Then

                .Add_SimpleText("         Refer to Eurocode 7 Part 1 Chapter 9(Clause 9.3.3.3(5))" & A2.Name)

                Kp_Alpha_Sum = -A2.EQ_ay
                ' The sign of the horizontal seismic term follows j. With j = -1 and EQ_ax = 0.1,
                ' Kp_breve_sum is 0.1, and a case factor F_EQ of 1.2 later makes it 0.12.
                Kp_breve_sum = -A2.EQ_ax * j

                .Add_SimpleEqual("         Equivalent (Earthquake) Kp*" & GeometryHelpers.ConfigTextSeven, " = ", CStr(Math.Round(Kp_Alpha_Sum, BinaryResources.GetInt(2))), " &nbsp")
                .Add_SimpleEqual("         Equivalent (Earthquake) Kp*" & GeometryHelpers.ConfigTextSeven, " = ", CStr(Math.Round(Kp_breve_sum, BinaryResources.GetInt(2))), " kN.m<sup> -2 </sup>")

                Kp_breve_sum *= stageRef.Cases(BinaryResources.GetInt(1)).F_EQ
                Kp_Alpha_Sum *= stageRef.Cases(BinaryResources.GetInt(1)).F_EQ

                ' The report shows the multiplication by F_EQ only when the factor differs from
                ' GetDouble(9). Otherwise it reprints the two values already shown above.
                If stageRef.Cases(BinaryResources.GetInt(1)).F_EQ <> BinaryResources.GetDouble(9) Then
                    .Add_TwoParameterMultiply("         Equivalent (Earthquake) Kp*" & GeometryHelpers.ConfigTextSeven, " = ", CStr(Math.Round(-A2.EQ_ay, BinaryResources.GetInt(2))), "", CStr(Math.Round(stageRef.Cases(BinaryResources.GetInt(1)).F_EQ, BinaryResources.GetInt(2))), "", CStr(Math.Round(Kp_Alpha_Sum, BinaryResources.GetInt(2))), " &nbsp")
                    .Add_TwoParameterMultiply("         Equivalent (Earthquake) Kp*" & GeometryHelpers.ConfigTextSeven, " = ", CStr(Math.Round(A2.EQ_ax, BinaryResources.GetInt(2))), "", CStr(Math.Round(stageRef.Cases(BinaryResources.GetInt(1)).F_EQ, BinaryResources.GetInt(2))), "", CStr(Math.Round(Kp_breve_sum, BinaryResources.GetInt(2))), " kN.m<sup> -2 </sup>")
                Else
                    .Add_SimpleEqual("         Equivalent (Earthquake) Kp*" & GeometryHelpers.ConfigTextSeven, " = ", CStr(Math.Round(Kp_Alpha_Sum, BinaryResources.GetInt(2))), " &nbsp")
                    .Add_SimpleEqual("         Equivalent (Earthquake) Kp*" & GeometryHelpers.ConfigTextSeven, " = ", CStr(Math.Round(Kp_breve_sum, BinaryResources.GetInt(2))), " kN.m<sup> -2 </sup>")
                End If

            End If

            Dim soilIndexB As Integer

            ' soilIndexB holds the soil index of the last node sent to KP_calculation_RecordXML.
            ' This limits the detailed record to nodes where the soil changes rather than writing
            ' one per node. Sides A and B share soilIndexB, and it is set to -1 only here, before
            ' either loop.
            soilIndexB = -1
            If j = BinaryResources.GetInt(0) Then
                ' The loop visits nodes from GetInt(1) through NodeCount inclusive. For each node,
                ' side A is handled before side B, so the soilIndexB left by A is what B compares
                ' against.
                For i = BinaryResources.GetInt(1) To DWS.NodeCount() Step BinaryResources.GetInt(0)

                    sin_alph = DWS.WaterLoadAw(i)   'angle of the surface leading to a compressive force, with the horizontal
                    ' cos_alph starts at GetDouble(9). Calc_Passive_string_name forces the slope
                    ' to GetDouble(12), and Calc_Passive_withXML replaces cos_alph with the sine
                    ' of the slope. Both angles then feed Return_WallFriction.
                    cos_alph = BinaryResources.GetDouble(9)
                    If Calc_Passive_string_name Then sin_alph = BinaryResources.GetDouble(12)
                    If Calc_Passive_withXML Then cos_alph = Math.Sin(sin_alph)

                    'Passive Pressure Coefficient Pasive Side
                    If DWS.ActiveSpringsA(i).IsActive(n_Stage) Then
                        ' VoidRatio is read as the wall-friction input here and is also what
                        ' Return_KP reads as its first angle argument. The Rak read here is
                        ' overwritten below, and nak is read but not used.
                        Adh_ws = DWS.ActiveSpringsA(i).VoidRatio(n_Stage)
                        Rak = DWS.ActiveSpringsA(i).R(n_Stage)
                        nak = DWS.ActiveSpringsA(i).Porosity(n_Stage)

                        Phi_ws = Return_WallFriction(Adh_ws, wall, sin_alph, cos_alph, A2.UseWallFRP, BinaryResources.GetInt(1) <> 0)

                        kp_Total_z_i = Return_KP(DWS.ActiveSpringsA(i), DF_WallStart, n_Stage, A2, Sum_Phi_Z_Effective, sin_alph, Phi_ws, Calc_Passive_withXML, Kp_breve_sum, Kp_Alpha_Sum, BinaryResources.GetInt(1) <> 0, Z_Soil_Or_Rock_items)

                        ' Resistance is vertical stress * Kp + GetDouble(11) * cohesion *
                        ' Sqrt(Kp), floored at GetDouble(8) by Math.Max. Example: stress 50, Kp 3
                        ' and cohesion 10 give 150 + GetDouble(11) * 10 * 1.732.
                        Rak = Math.Max((DWS.AtRestV(i, n_Stage) * kp_Total_z_i + BinaryResources.GetDouble(11) * DWS.ActiveSpringsA(i).Cohesion(n_Stage) * Math.Sqrt(kp_Total_z_i)), BinaryResources.GetDouble(8))

                        'to avoid repeat
                        If (DWS.ActiveSpringsA(i).SoilIndex(n_Stage) = soilIndexB) = (BinaryResources.GetInt(1) <> 0) Or i = DWS.NodeCount() Then
                            KP_calculation_RecordXML(Kp_String_Name, Kp_String_Description, DWS, A2, DF_WallStart, i, n_Stage, DWS.ActiveSpringsA(i), DWS.AtRestV(i, n_Stage), Rak, kp_Total_z_i, Kp_breve_sum, Kp_Alpha_Sum, Z_Soil_Or_Rock_items, Sum_Phi_Z_Effective, Phi_ws, Calc_Passive_withXML, sin_alph, KpRecords, DataCols)
                            soilIndexB = DWS.ActiveSpringsA(i).SoilIndex(n_Stage)
                        End If

                        ' Flow and R receive the same value, so anything reading either one sees
                        ' the recomputed resistance.
                        DWS.ActiveSpringsA(i).Flow(n_Stage) = Rak
                        DWS.ActiveSpringsA(i).R(n_Stage) = Rak
                    End If

                    'Passive Pressure Coefficient active Side
                    If DWS.ActiveSpringsB(i).IsActive(n_Stage) Then
                        Adh_ws = DWS.ActiveSpringsB(i).VoidRatio(n_Stage)
                        Rak = DWS.ActiveSpringsB(i).R(n_Stage)
                        nak = DWS.ActiveSpringsB(i).Porosity(n_Stage)

                        Phi_ws = Return_WallFriction(Adh_ws, wall, sin_alph, cos_alph, A2.UseWallFRP, BinaryResources.GetInt(1) <> 0)

                        kp_Total_z_i = Return_KP(DWS.ActiveSpringsB(i), DF_WallStart, n_Stage, A2, Sum_Phi_Z_Effective, sin_alph, Phi_ws, Calc_Passive_withXML, Kp_breve_sum, Kp_Alpha_Sum, BinaryResources.GetInt(1) <> 0, Z_Soil_Or_Rock_items)

                        Rak = Math.Max((DWS.AtRestV(i, n_Stage) * kp_Total_z_i + BinaryResources.GetDouble(11) * DWS.ActiveSpringsB(i).Cohesion(n_Stage) * Math.Sqrt(kp_Total_z_i)), BinaryResources.GetDouble(8))

                        'to avoid repeat
                        If DWS.ActiveSpringsB(i).SoilIndex(n_Stage) <> soilIndexB Then
                            KP_calculation_RecordXML(Kp_String_Name, Kp_String_Description, DWS, A2, DF_WallStart, i, n_Stage, DWS.ActiveSpringsB(i), DWS.AtRestV(i, n_Stage), Rak, kp_Total_z_i, Kp_breve_sum, Kp_Alpha_Sum, Z_Soil_Or_Rock_items, Sum_Phi_Z_Effective, Phi_ws, Calc_Passive_withXML, sin_alph, KpRecords, DataCols)
                            soilIndexB = DWS.ActiveSpringsB(i).SoilIndex(n_Stage)
                        End If

                        DWS.ActiveSpringsB(i).Flow(n_Stage) = Rak
                        DWS.ActiveSpringsB(i).R(n_Stage) = Rak
                    End If
                Next i
                ' After the loop, R of the B spring at the last node is set to GetDouble(8),
                ' replacing the value the loop just wrote there. Flow at that node keeps the
                ' computed value.
                DWS.ActiveSpringsB(DWS.NodeCount()).R(n_Stage) = BinaryResources.GetDouble(8)
            End If
            ' This branch mirrors the one above for the other spring family. The slope comes from
            ' BottomReaction and the stress from ResultsRa instead of AtRestV.
            If j = -1 Then


                For i = BinaryResources.GetInt(1) To DWS.NodeCount() Step BinaryResources.GetInt(0)

                    sin_alph = DWS.BottomReaction(i)   'angle of the surface leading to a compressive force, with the horizontal
                    cos_alph = BinaryResources.GetDouble(9)
                    If Calc_Passive_string_name Then sin_alph = BinaryResources.GetDouble(12)
                    If Calc_Passive_withXML Then cos_alph = Math.Sin(sin_alph)

                    'Passive Pressure Coefficient for laterals Pasive Side
                    If DWS.PassiveSpringsA(i).IsActive(n_Stage) Then
                        Adh_ws = DWS.PassiveSpringsA(i).VoidRatio(n_Stage)
                        Rak = DWS.PassiveSpringsA(i).R(n_Stage)
                        nak = DWS.PassiveSpringsA(i).Porosity(n_Stage)

                        Phi_ws = Return_WallFriction(Adh_ws, wall, sin_alph, cos_alph, A2.UseWallFRP, BinaryResources.GetInt(1) <> 0)

                        kp_Total_z_i = Return_KP(DWS.PassiveSpringsA(i), DF_WallStart, n_Stage, A2, Sum_Phi_Z_Effective, sin_alph, Phi_ws, Calc_Passive_withXML, Kp_breve_sum, Kp_Alpha_Sum, BinaryResources.GetInt(1) <> 0, Z_Soil_Or_Rock_items)

                        ' Same resistance formula as the first family, with ResultsRa as the
                        ' stress multiplied by Kp.
                        Rak = Math.Max((DWS.ResultsRa(i, n_Stage) * kp_Total_z_i + BinaryResources.GetDouble(11) * DWS.PassiveSpringsA(i).Cohesion(n_Stage) * Math.Sqrt(kp_Total_z_i)), BinaryResources.GetDouble(8))

                        'to avoid repeat
                        If (DWS.PassiveSpringsA(i).SoilIndex(n_Stage) = soilIndexB) = (BinaryResources.GetInt(1) <> 0) Or i = DWS.NodeCount() Then
                            KP_calculation_RecordXML(Kp_String_Name, Kp_String_Description, DWS, A2, DF_WallStart, i, n_Stage, DWS.PassiveSpringsA(i), DWS.ResultsRa(i, n_Stage), Rak, kp_Total_z_i, Kp_breve_sum, Kp_Alpha_Sum, Z_Soil_Or_Rock_items, Sum_Phi_Z_Effective, Phi_ws, Calc_Passive_withXML, sin_alph, KpRecords, DataCols)
                            soilIndexB = DWS.PassiveSpringsA(i).SoilIndex(n_Stage)
                        End If

                        DWS.PassiveSpringsA(i).Flow(n_Stage) = Rak
                        DWS.PassiveSpringsA(i).R(n_Stage) = Rak

                    End If

                    'Passive Pressure Coefficient for laterals active Side
                    If DWS.PassiveSpringsB(i).IsActive(n_Stage) Then
                        Adh_ws = DWS.PassiveSpringsB(i).VoidRatio(n_Stage)
                        Rak = DWS.PassiveSpringsB(i).R(n_Stage)
                        nak = DWS.PassiveSpringsB(i).Porosity(n_Stage)

                        Phi_ws = Return_WallFriction(Adh_ws, wall, sin_alph, cos_alph, A2.UseWallFRP, BinaryResources.GetInt(1) <> 0)

                        kp_Total_z_i = Return_KP(DWS.PassiveSpringsB(i), DF_WallStart, n_Stage, A2, Sum_Phi_Z_Effective, sin_alph, Phi_ws, Calc_Passive_withXML, Kp_breve_sum, Kp_Alpha_Sum, BinaryResources.GetInt(1) <> 0, Z_Soil_Or_Rock_items)

                        Rak = Math.Max((DWS.ResultsRa(i, n_Stage) * kp_Total_z_i + BinaryResources.GetDouble(11) * DWS.PassiveSpringsB(i).Cohesion(n_Stage) * Math.Sqrt(kp_Total_z_i)), BinaryResources.GetDouble(8))

                        'to avoid repeat
                        If DWS.PassiveSpringsB(i).SoilIndex(n_Stage) <> soilIndexB Then
                            KP_calculation_RecordXML(Kp_String_Name, Kp_String_Description, DWS, A2, DF_WallStart, i, n_Stage, DWS.PassiveSpringsB(i), DWS.ResultsRa(i, n_Stage), Rak, kp_Total_z_i, Kp_breve_sum, Kp_Alpha_Sum, Z_Soil_Or_Rock_items, Sum_Phi_Z_Effective, Phi_ws, Calc_Passive_withXML, sin_alph, KpRecords, DataCols)
                            soilIndexB = DWS.PassiveSpringsB(i).SoilIndex(n_Stage)
                        End If

                        DWS.PassiveSpringsB(i).Flow(n_Stage) = Rak
                        DWS.PassiveSpringsB(i).R(n_Stage) = Rak
                    End If


                Next i
                ' As in the first branch, the bottom B spring's R is overridden with GetDouble(8)
                ' after the loop.
                DWS.PassiveSpringsB(DWS.NodeCount()).R(n_Stage) = BinaryResources.GetDouble(8)

            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns the passive coefficient for stage i of GAD, with the method chosen by
    ''' Def_Wall_Start. Without ConsiderTensionCrack, cases 0 to 5 run and write nothing to the
    ''' report. With it, cases 0 to 6 run, some of them log intermediate Kp values, and the Eurocode
    ''' cases call variants that write to Z_Soil_Or_Rock_items. A selector matching no case leaves
    ''' Kp_Value at 0 unless the final override applies. Resist_Kp_Alpha_DFR always calls this with
    ''' the GetInt(1) flag.
    ''' </summary>
    Public Function Return_KP(ByRef GAD As SoilMath.SoilData2, ByRef Def_Wall_Start As Integer, ByRef i As Integer, ByRef A2 As StageListHelpers.StageSettings, ByRef Phi_z_effective As Double, ByRef Alpha_slope As Double, ByRef Delta_soil As Double, ByRef Calc_Passive_withXML As Boolean, ByRef Kp_breve_sum As Double, ByRef Kp_Alpha_Sum As Double, ByRef ConsiderTensionCrack As Boolean, ByRef Z_Soil_Or_Rock_items As FormulaFormatting.FractionBuilder) As Double

        Dim Kp_Value As Double

        If Not ConsiderTensionCrack Then
            Select Case Def_Wall_Start
                Case 0
                    Kp_Value = EarthPressure.Coulomb_Kp(GAD.VoidRatio(i), Phi_z_effective, Alpha_slope, Delta_soil, BinaryResources.GetInt(0) <> 0, Calc_Passive_withXML, Kp_breve_sum, Kp_Alpha_Sum)
                Case 1
                    Kp_Value = EarthPressure.Kp_ButteeTable(Phi_z_effective, Delta_soil, GAD.VoidRatio(i), BinaryResources.GetInt(0) <> 0, Calc_Passive_withXML)
                    ' The Butte, Caquot and Lancellota coefficients are adjusted for an inclined
                    ' wall only when the slope differs from GetDouble(12), both rounded to
                    ' GetInt(15) digits. The rounding keeps tiny floating-point differences from
                    ' triggering the adjustment. The Coulomb and Eurocode methods take the slope
                    ' directly as an argument, so they skip this step.
                    If Math.Round(Alpha_slope, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                        Dim kpCalculator As New KpFactorModule.InclinedWallKpCalculator
                        Kp_Value = kpCalculator.Adjust_Kp_InclinedWall(Kp_Value, GAD.VoidRatio(i), Alpha_slope, BinaryResources.GetInt(0) <> 0)
                    End If
                Case 2
                    Kp_Value = EarthPressure.Caquot_Kp(GAD.VoidRatio(i), Delta_soil, Phi_z_effective, BinaryResources.GetInt(0) <> 0, Calc_Passive_withXML)
                    If Math.Round(Alpha_slope, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                        Dim kpCalculator As New KpFactorModule.InclinedWallKpCalculator
                        Kp_Value = kpCalculator.Adjust_Kp_InclinedWall(Kp_Value, GAD.VoidRatio(i), Alpha_slope, BinaryResources.GetInt(0) <> 0)
                    End If
                Case 4
                    Kp_Value = EarthPressure.EurocodePassiveCoefficient(GAD.VoidRatio(i), Phi_z_effective, Alpha_slope, Delta_soil, BinaryResources.GetInt(0) <> 0, Calc_Passive_withXML)
                Case 5
                    Kp_Value = EarthPressure.EurocodePassiveCoefficientAlternate(GAD.VoidRatio(i), Phi_z_effective, Alpha_slope, Delta_soil, BinaryResources.GetInt(0) <> 0, Calc_Passive_withXML)
                Case 3
                    Kp_Value = EarthPressure.Lancellota_Kp(GAD.VoidRatio(i), Phi_z_effective, Delta_soil, BinaryResources.GetInt(0) <> 0, Calc_Passive_withXML, Kp_breve_sum, Kp_Alpha_Sum)
                    If Math.Round(Alpha_slope, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                        Dim kpCalculator As New KpFactorModule.InclinedWallKpCalculator
                        Kp_Value = kpCalculator.Adjust_Kp_InclinedWall(Kp_Value, GAD.VoidRatio(i), Alpha_slope, BinaryResources.GetInt(0) <> 0)
                    End If
            End Select
        Else
            Select Case Def_Wall_Start
                Case 0
                    Kp_Value = EarthPressure.Coulomb_Kp(GAD.VoidRatio(i), Phi_z_effective, Alpha_slope, Delta_soil, BinaryResources.GetInt(0) <> 0, Calc_Passive_withXML, Kp_breve_sum, Kp_Alpha_Sum)
                Case 1
                    Kp_Value = EarthPressure.Kp_ButteeTable(Phi_z_effective, Delta_soil, GAD.VoidRatio(i), BinaryResources.GetInt(0) <> 0, Calc_Passive_withXML)
                    ' In the tension-crack branch, the Butte case logs Kp both before and after
                    ' the inclined-wall adjustment. The Lancellota case logs it only after the
                    ' adjustment, and the Caquot case does not log it at all.
                    Z_Soil_Or_Rock_items.Add_SimpleEqual("         Public Property e As Double Update with: Kp,a,(Φ,β,δ) * [0,πÍ2]  ", "=", CStr(Math.Round(Kp_Value, BinaryResources.GetInt(2))), "")
                    If Math.Round(Alpha_slope, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                        Dim kpCalculator As New KpFactorModule.InclinedWallKpCalculator
                        Kp_Value = kpCalculator.Adjust_Kp_InclinedWall(Kp_Value, GAD.VoidRatio(i), Alpha_slope, BinaryResources.GetInt(0) <> 0)
                        Z_Soil_Or_Rock_items.Add_SimpleEqual("         Public Property e As Double Update with: Kp,a,(Φ,β,δ) * [0,πÍ2]  ", "=", CStr(Math.Round(Kp_Value, BinaryResources.GetInt(2))), " &nbsp")
                    End If
                Case 2
                    Kp_Value = EarthPressure.Caquot_Kp(GAD.VoidRatio(i), Delta_soil, Phi_z_effective, BinaryResources.GetInt(0) <> 0, Calc_Passive_withXML)


                    If Math.Round(Alpha_slope, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                        Dim kpCalculator As New KpFactorModule.InclinedWallKpCalculator
                        Kp_Value = kpCalculator.Adjust_Kp_InclinedWall(Kp_Value, GAD.VoidRatio(i), Alpha_slope, BinaryResources.GetInt(0) <> 0)
                    End If
                Case 3
                    Kp_Value = EarthPressure.Lancellota_Kp(GAD.VoidRatio(i), Phi_z_effective, Delta_soil, BinaryResources.GetInt(0) <> 0, Calc_Passive_withXML, Kp_breve_sum, Kp_Alpha_Sum)

                    If Math.Round(Alpha_slope, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                        Dim kpCalculator As New KpFactorModule.InclinedWallKpCalculator
                        Kp_Value = kpCalculator.Adjust_Kp_InclinedWall(Kp_Value, GAD.VoidRatio(i), Alpha_slope, BinaryResources.GetInt(0) <> 0)
                        Z_Soil_Or_Rock_items.Add_SimpleEqual("         Public Property e As Double Update with: Kp,a,(Φ,β,δ) * [0,πÍ2]  ", "=", CStr(Math.Round(Kp_Value, BinaryResources.GetInt(2))), " &nbsp")
                    End If
                Case 4
                    Kp_Value = EarthPressure.EurocodePassiveCoefficientWithReport(GAD.VoidRatio(i), Phi_z_effective, Alpha_slope, Delta_soil, BinaryResources.GetInt(0) <> 0, Calc_Passive_withXML, Z_Soil_Or_Rock_items)

                Case 5
                    Kp_Value = EarthPressure.ComputeEc7KpOrr(GAD.VoidRatio(i), Phi_z_effective, Alpha_slope, Delta_soil, BinaryResources.GetInt(0) <> 0, Calc_Passive_withXML, Z_Soil_Or_Rock_items)
                Case 6
                    ' Case 6 (Coulomb_Kp_DAS) exists only in the tension-crack branch. Without
                    ' tension crack, Def_Wall_Start = 6 returns 0 unless the override below
                    ' applies.
                    Kp_Value = EarthPressure.Coulomb_Kp_DAS(GAD.VoidRatio(i), Phi_z_effective, Alpha_slope, Delta_soil, BinaryResources.GetInt(0) <> 0, Calc_Passive_withXML, Kp_breve_sum, Kp_Alpha_Sum)
            End Select
        End If

        ' This override runs after every method. When GAD.VoidRatio(i) equals GetDouble(8) and the
        ' equality of Phi_z_effective with GetDouble(8) matches the GetInt(1) flag, the method
        ' result is replaced by TriangleAreaRatioWithBhorizontal(GetDouble(231), Phi_z_effective).
        If GAD.VoidRatio(i) = BinaryResources.GetDouble(8) And (Phi_z_effective = BinaryResources.GetDouble(8)) = (BinaryResources.GetInt(1) <> 0) Then
            Kp_Value = GeometryHelpers.TriangleAreaRatioWithBhorizontal(BinaryResources.GetDouble(231), Phi_z_effective)
        End If

        Return Kp_Value

    End Function

End Module
