' Shear design routines for reinforced concrete members, all working through ByRef arguments so
' the caller's variables and section objects change in place. Column_Shear_Capacity_Design
' collects bending capacities from one column, the column sharing its end node and every beam
' meeting either of its nodes. It sums the beam values into two totals and passes everything to
' Return_Shear_Capacity_Design_V_for_Column_EC8, which scales the column values by capped beam
' ratios. Calculate_Shear_Reinforcement_for_Beam_Section_CSA is separate: it picks minimum or
' required stirrups for one section, writes the spacing back and logs each step to the Rebar
' report.
Partial Friend Module ShearDesign
    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Works on the column at index i only. Its results leave through the last call, whose
        ''' ByRef outputs are bound to the caller's fc and Fy, so those two arguments come back
        ''' overwritten.
        ''' </summary>
        Public Sub Column_Shear_Capacity_Design(ByRef ContinuousColumnsNode() As SectionXmlHelper.ConcreteElement, ByRef ContinuousBeams() As SectionXmlHelper.ConcreteElement, ByRef i As Integer, ByRef fc As Double, ByRef Fy As Double, ByRef b As Double, ByRef d As Double, ByRef Material As ConcreteCodeDefaults.ConcreteCode,
                                             ByRef Seismic_Design_Status As Boolean, ByRef Reinf_Links() As MaterialRoutines.Material, ByRef Reinf_Lng() As MaterialRoutines.Material, ByRef RebarArea As ProjectInfoHelper.ProjectInfo2, ByRef Rebar As CountryLookup.ProjectModel)

            ' j_plus_one walks the column array and i_plus_one walks the beam array. Both loops
            ' start at GetInt(1), not at the lower bound of the array.
            Dim i_plus_one, j_plus_one As Integer
            ' The column capacities start at GetDouble(8). Each ReturnBendingCapacity_XX_YY call
            ' below writes its outputs into these slots.
            Dim MRDtopMaxColumn As Double = BinaryResources.GetDouble(8)
            Dim MRDbotMaxColumn As Double = BinaryResources.GetDouble(8)
            Dim Column_MRD_top_Failure_capacity As Double = BinaryResources.GetDouble(8)
            Dim Column_MRD_bot_Failure_capacity As Double = BinaryResources.GetDouble(8)
            Dim Vmin_independent2 As Double = BinaryResources.GetDouble(8)
            Dim Vmin_independent1 As Double = BinaryResources.GetDouble(8)

            ' These eight slots hold beam end capacities. The suffix tells which total at the end
            ' a value joins: the i groups feed the top total and the j groups feed the bottom
            ' total. The "2" groups come from beams whose end node touches the column.
            Dim MRDtopi2 As Double = BinaryResources.GetDouble(8)
            Dim MRDboti2 As Double = BinaryResources.GetDouble(8)
            Dim MRDtopi As Double = BinaryResources.GetDouble(8)
            Dim MRDboti As Double = BinaryResources.GetDouble(8)
            Dim MRDtopj As Double = BinaryResources.GetDouble(8)
            Dim MRDbotj As Double = BinaryResources.GetDouble(8)
            Dim MRDtopj2 As Double = BinaryResources.GetDouble(8)
            Dim MRDbotj2 As Double = BinaryResources.GetDouble(8)

            Dim Beams_MRD_top_Failure_capacity As Double = BinaryResources.GetDouble(8)
            Dim Beams_MRD_bot_Failure_capacity As Double = BinaryResources.GetDouble(8)
            Dim BeamAngle As Double

            ' Starts at GetInt(1)<>0. Any beam joint that is not at the column's Node_index1
            ' resets it, and the last such beam decides the value.
            Dim Seismic_right_side As Boolean = BinaryResources.GetInt(1) <> 0

            Dim j As Integer
            ' j is the last valid index of the column array and bounds both column loops.
            j = ContinuousColumnsNode.GetUpperBound(BinaryResources.GetInt(1)) 'All columns

            Dim k As Integer
            k = ContinuousBeams.GetUpperBound(BinaryResources.GetInt(1))

            ' Chooses which side of column i supplies the MRDtopMaxColumn/MRDbotMaxColumn pair and
            ' which side supplies the failure-capacity pair. The Else branch does the same work
            ' with the roles of the two columns swapped.
            If ContinuousColumnsNode(i).Node_index2 = BinaryResources.GetInt(1) Or ContinuousColumnsNode(i).Node_index2 = BinaryResources.GetInt(0) Then

                ' Column i's own capacity is taken from section and load index GetInt(0). The
                ' other branch uses index GetInt(1) for it.
                Call ContinuousColumnsNode(i).ReturnBendingCapacity_XX_YY(ContinuousColumnsNode(i).ConcreteSections(BinaryResources.GetInt(0)), ContinuousColumnsNode(i).TopLoads(BinaryResources.GetInt(0)).N, BinaryResources.GetInt(1) <> 0, MRDtopMaxColumn, Vmin_independent2, MRDbotMaxColumn, Vmin_independent1, BarCountBottom, BarCount3, Reinf_Links, Reinf_Lng, RebarArea, Rebar)

                For j_plus_one = BinaryResources.GetInt(1) To j
                    ' Finds the column that starts where column i ends, meaning the two share a
                    ' node.
                    If ContinuousColumnsNode(j_plus_one).Node_index1 = ContinuousColumnsNode(i).Node_index2 Then
                        ' Rotations are compared after rounding to GetInt(IndexFifteen) digits, so
                        ' tiny floating-point differences still count as equal.
                        If Math.Round(ContinuousColumnsNode(j_plus_one).Rotation, BinaryResources.GetInt(IndexFifteen)) = Math.Round(ContinuousColumnsNode(i).Rotation, BinaryResources.GetInt(IndexFifteen)) Then
                            Call ContinuousColumnsNode(j_plus_one).ReturnBendingCapacity_XX_YY(ContinuousColumnsNode(j_plus_one).ConcreteSections(BinaryResources.GetInt(1)), ContinuousColumnsNode(j_plus_one).TopLoads(BinaryResources.GetInt(1)).N, BinaryResources.GetInt(1) <> 0, Vmin_independent2, Column_MRD_top_Failure_capacity, Vmin_independent1, Column_MRD_bot_Failure_capacity, BarCountBottom, BarCount3, Reinf_Links, Reinf_Lng, RebarArea, Rebar)
                        Else
                            ' When the rotations differ, the top and bottom outputs are swapped so
                            ' that each value still lands in the slot named for the column's own
                            ' axis.
                            Call ContinuousColumnsNode(j_plus_one).ReturnBendingCapacity_XX_YY(ContinuousColumnsNode(j_plus_one).ConcreteSections(BinaryResources.GetInt(1)), ContinuousColumnsNode(j_plus_one).TopLoads(BinaryResources.GetInt(1)).N, BinaryResources.GetInt(1) <> 0, Vmin_independent2, Column_MRD_bot_Failure_capacity, Vmin_independent1, Column_MRD_top_Failure_capacity, BarCountBottom, BarCount3, Reinf_Links, Reinf_Lng, RebarArea, Rebar)
                        End If
                    End If
                Next

                Math.Abs(MRDtopMaxColumn)
                Math.Abs(Column_MRD_top_Failure_capacity)
                Math.Abs(MRDbotMaxColumn)
                Math.Abs(Column_MRD_bot_Failure_capacity)

            Else
                ' Mirror of the first branch: column i now supplies the failure-capacity pair from
                ' index GetInt(1).
                Call ContinuousColumnsNode(i).ReturnBendingCapacity_XX_YY(ContinuousColumnsNode(i).ConcreteSections(BinaryResources.GetInt(1)), ContinuousColumnsNode(i).TopLoads(BinaryResources.GetInt(1)).N, BinaryResources.GetInt(1) <> 0, Vmin_independent2, Column_MRD_top_Failure_capacity, Vmin_independent1, Column_MRD_bot_Failure_capacity, BarCountBottom, BarCount3, Reinf_Links, Reinf_Lng, RebarArea, Rebar)

                For j_plus_one = BinaryResources.GetInt(1) To j
                    ' Looks for the column that ends where column i starts.
                    If ContinuousColumnsNode(j_plus_one).Node_index2 = ContinuousColumnsNode(i).Node_index1 Then
                        If Math.Round(ContinuousColumnsNode(j_plus_one).Rotation, BinaryResources.GetInt(IndexFifteen)) = Math.Round(ContinuousColumnsNode(i).Rotation, BinaryResources.GetInt(IndexFifteen)) Then
                            Call ContinuousColumnsNode(j_plus_one).ReturnBendingCapacity_XX_YY(ContinuousColumnsNode(j_plus_one).ConcreteSections(BinaryResources.GetInt(0)), ContinuousColumnsNode(j_plus_one).TopLoads(BinaryResources.GetInt(0)).N, BinaryResources.GetInt(1) <> 0, MRDtopMaxColumn, Vmin_independent2, MRDbotMaxColumn, Vmin_independent1, BarCountBottom, BarCount3, Reinf_Links, Reinf_Lng, RebarArea, Rebar)
                        Else
                            ' The Max pair is bound in swapped order because the rotation differs,
                            ' as in the branch above.
                            Call ContinuousColumnsNode(j_plus_one).ReturnBendingCapacity_XX_YY(ContinuousColumnsNode(j_plus_one).ConcreteSections(BinaryResources.GetInt(0)), ContinuousColumnsNode(j_plus_one).TopLoads(BinaryResources.GetInt(0)).N, BinaryResources.GetInt(1) <> 0, MRDbotMaxColumn, Vmin_independent2, MRDtopMaxColumn, Vmin_independent1, BarCountBottom, BarCount3, Reinf_Links, Reinf_Lng, RebarArea, Rebar)
                        End If
                    End If
                Next

                Math.Abs(MRDtopMaxColumn)
                Math.Abs(Column_MRD_top_Failure_capacity)
                Math.Abs(MRDbotMaxColumn)
                Math.Abs(Column_MRD_bot_Failure_capacity)

            End If

            'Contribution from the beam/beams: Beam/Beams: Mpr+, Mpr-
            For i_plus_one = BinaryResources.GetInt(1) To k

                ' The angle is measured from the end node to the start node. Only its value after
                ' rounding is compared with the column rotation below.
                BeamAngle = GeometryHelpers.FindAnglefromX(ContinuousBeams(i_plus_one).EndNode.X, ContinuousBeams(i_plus_one).EndNode.Y, ContinuousBeams(i_plus_one).StartNode.X, ContinuousBeams(i_plus_one).StartNode.Y)

                If ContinuousBeams(i_plus_one).Node_index1 = ContinuousColumnsNode(i).Node_index1 Or ContinuousBeams(i_plus_one).Node_index1 = ContinuousColumnsNode(i).Node_index2 Then

                    ' A start joint at the column's second node clears the seismic side flag.
                    If ContinuousBeams(i_plus_one).Node_index1 <> ContinuousColumnsNode(i).Node_index1 Then Seismic_right_side = BinaryResources.GetInt(0) <> 0
                    'Does the rotation of the column match with the rotation of the beam?
                    If Math.Round(ContinuousColumnsNode(i).Rotation, BinaryResources.GetInt(IndexFifteen)) <> Math.Round(BeamAngle, BinaryResources.GetInt(IndexFifteen)) Then
                        'Rotation of the beam is different from the rotation of the column, then invert axes
                        If Math.Round(ContinuousColumnsNode(i).Rotation, BinaryResources.GetInt(IndexFifteen)) = BinaryResources.GetDouble(8) Then
                            ' The slot chosen depends on two things: whether the beam angle
                            ' matches the column rotation, and whether the column rotation equals
                            ' GetDouble(8). A mismatch with that rotation routes the beam to the j
                            ' group, a match routes it to the i group. If two beams reach the same
                            ' slot, the later beam in the array overwrites the earlier one.
                            Calc_MRDtop_MRDbot_for_each_beam(ContinuousBeams(i_plus_one), ContinuousBeams(i_plus_one).Node_index1, MRDtopj, MRDbotj, Seismic_Design_Status)
                        Else
                            Calc_MRDtop_MRDbot_for_each_beam(ContinuousBeams(i_plus_one), ContinuousBeams(i_plus_one).Node_index1, MRDtopi, MRDboti, Seismic_Design_Status)
                        End If
                    Else
                        ' With matching rotations the routing is reversed compared with the
                        ' mismatch branch.
                        If Math.Round(ContinuousColumnsNode(i).Rotation, BinaryResources.GetInt(IndexFifteen)) = BinaryResources.GetDouble(8) Then
                            Calc_MRDtop_MRDbot_for_each_beam(ContinuousBeams(i_plus_one), ContinuousBeams(i_plus_one).Node_index1, MRDtopi, MRDboti, Seismic_Design_Status)
                        Else
                            Calc_MRDtop_MRDbot_for_each_beam(ContinuousBeams(i_plus_one), ContinuousBeams(i_plus_one).Node_index1, MRDtopj, MRDbotj, Seismic_Design_Status)
                        End If
                    End If
                End If

                ' Same routing as above for beams whose end node (Node_index2) touches column i.
                ' It fills the "2" slot groups.
                If ContinuousBeams(i_plus_one).Node_index2 = ContinuousColumnsNode(i).Node_index1 Or ContinuousBeams(i_plus_one).Node_index2 = ContinuousColumnsNode(i).Node_index2 Then

                    ' An end joint that is not at the column's first node clears the seismic side
                    ' flag.
                    If ContinuousBeams(i_plus_one).Node_index2 <> ContinuousColumnsNode(i).Node_index1 Then Seismic_right_side = BinaryResources.GetInt(0) <> 0
                    'Does the rotation of the column match with the rotation of the beam?
                    If Math.Round(ContinuousColumnsNode(i).Rotation, BinaryResources.GetInt(IndexFifteen)) <> Math.Round(BeamAngle, BinaryResources.GetInt(IndexFifteen)) Then
                        'Rotation of the beam is different from the rotation of the column, then invert axes
                        If Math.Round(ContinuousColumnsNode(i).Rotation, BinaryResources.GetInt(IndexFifteen)) = BinaryResources.GetDouble(8) Then
                            Calc_MRDtop_MRDbot_for_each_beam(ContinuousBeams(i_plus_one), ContinuousBeams(i_plus_one).Node_index2, MRDtopj2, MRDbotj2, Seismic_Design_Status)
                        Else
                            Calc_MRDtop_MRDbot_for_each_beam(ContinuousBeams(i_plus_one), ContinuousBeams(i_plus_one).Node_index2, MRDtopi2, MRDboti2, Seismic_Design_Status)
                        End If
                    Else
                        If Math.Round(ContinuousColumnsNode(i).Rotation, BinaryResources.GetInt(IndexFifteen)) = BinaryResources.GetDouble(8) Then
                            Calc_MRDtop_MRDbot_for_each_beam(ContinuousBeams(i_plus_one), ContinuousBeams(i_plus_one).Node_index2, MRDtopi2, MRDboti2, Seismic_Design_Status)
                        Else
                            Calc_MRDtop_MRDbot_for_each_beam(ContinuousBeams(i_plus_one), ContinuousBeams(i_plus_one).Node_index2, MRDtopj2, MRDbotj2, Seismic_Design_Status)
                        End If
                    End If
                End If

            Next
            ' Absolute values are used, so sagging and hogging moments add by magnitude. For
            ' example, i2 = -120, 40 and i = 0, 0 give a top total of 160.
            Beams_MRD_top_Failure_capacity = Math.Abs(MRDtopi2) + Math.Abs(MRDboti2) + Math.Abs(MRDtopi) + Math.Abs(MRDboti)
            Beams_MRD_bot_Failure_capacity = Math.Abs(MRDtopj) + Math.Abs(MRDbotj) + Math.Abs(MRDtopj2) + Math.Abs(MRDbotj2)

            ' The arguments bind by position: b becomes Vr, d becomes Fy, fc receives Vu and Fy
            ' receives VOL1.
            Return_Shear_Capacity_Design_V_for_Column_EC8(b, MRDtopMaxColumn, Column_MRD_top_Failure_capacity, MRDbotMaxColumn, Column_MRD_bot_Failure_capacity, Beams_MRD_top_Failure_capacity, Beams_MRD_bot_Failure_capacity, Material, d, Seismic_right_side, fc, Fy)

        End Sub

        ''' <summary>
        ''' Uses beam/column ratios on one side of the joint only. The side is chosen by
        ''' Seismic_right_side, and every factor on the other side is set to GetDouble(9).
        ''' </summary>
        Public Sub Return_Shear_Capacity_Design_V_for_Column_EC8(ByRef Vr As Double, ByRef PHIvc As Double, ByRef PHIv1 As Double, ByRef PHIvs2 As Double, ByRef PHIv2 As Double, ByRef Beams_MRD_top_Failure_capacity As Double, ByRef Beams_MRD_bot_Failure_capacity As Double, ByRef Material As ConcreteCodeDefaults.ConcreteCode,
                                                         ByRef Fy As Double, ByRef Seismic_right_side As Boolean, ByRef Vu As Double, ByRef VOL1 As Double)

            ' The Part_1 factors scale PHIvc and PHIv1 into Vu. The Part_2 factors scale PHIvs2
            ' and PHIv2 into VOL1.
            Dim VOL1_Part_1, VOL1_Part_2 As Double

            Dim VOL2_Part_1, VOL2_Part_2 As Double

            ' Only one pair of factors is computed from ratios. The other pair is fixed at
            ' GetDouble(9).
            If Seismic_right_side = True Then

                ' The comparison with GetDouble(8) guards the division. When a beam total equals
                ' that value, the factor falls back to GetDouble(9). Otherwise the absolute ratio
                ' is capped at GetDouble(9) by Math.Min.
                If Beams_MRD_top_Failure_capacity <> BinaryResources.GetDouble(8) Then VOL1_Part_1 = Math.Min(BinaryResources.GetDouble(9), Math.Abs(PHIvc / Beams_MRD_top_Failure_capacity)) Else VOL1_Part_1 = BinaryResources.GetDouble(9)
                If Beams_MRD_bot_Failure_capacity <> BinaryResources.GetDouble(8) Then VOL1_Part_2 = Math.Min(BinaryResources.GetDouble(9), Math.Abs(PHIvs2 / Beams_MRD_bot_Failure_capacity)) Else VOL1_Part_2 = BinaryResources.GetDouble(9)
                VOL2_Part_1 = BinaryResources.GetDouble(9)
                VOL2_Part_2 = BinaryResources.GetDouble(9)
            Else
                VOL1_Part_1 = BinaryResources.GetDouble(9)
                VOL1_Part_2 = BinaryResources.GetDouble(9)
                ' Non-seismic side: PHIv1 is scaled by the top beam total. In the next line, PHIv2
                ' is scaled by the bottom total without taking Math.Abs, so that ratio keeps its
                ' sign.
                If Beams_MRD_top_Failure_capacity <> BinaryResources.GetDouble(8) Then VOL2_Part_1 = Math.Min(BinaryResources.GetDouble(9), Math.Abs(PHIv1 / Beams_MRD_top_Failure_capacity)) Else VOL2_Part_1 = BinaryResources.GetDouble(9)
                If Beams_MRD_bot_Failure_capacity <> BinaryResources.GetDouble(8) Then VOL2_Part_2 = Math.Min(BinaryResources.GetDouble(9), PHIv2 / Beams_MRD_bot_Failure_capacity) Else VOL2_Part_2 = BinaryResources.GetDouble(9)
            End If

            ' Example: VOL1_Part_1 = 0.8, PHIvc = 250, PHIv1 = 0, Fy = 1.2 and Vr = 3 give Vu =
            ' 1.2 × 200 / 3 = 80. Vr must not be zero.
            Vu = Fy * (VOL1_Part_1 * PHIvc + VOL2_Part_1 * PHIv1) / Vr
            ' Has the same form as Vu, built from the bottom-side values PHIvs2 and PHIv2.
            VOL1 = Fy * (VOL1_Part_2 * PHIvs2 + VOL2_Part_2 * PHIv2) / Vr

        End Sub

        ''' <summary>
        ''' Results are stored in BeamSection (spacing fields, Sv_crit/Sh_crit and AxialLoad) and in
        ''' Shear_Check_Status. Each step is appended to Rebar.
        ''' </summary>
        Public Sub Calculate_Shear_Reinforcement_for_Beam_Section_CSA(ByRef BeamSection As SectionModule.ConcreteSection, ByRef Code As String, ByRef RebarInputReport As ProjectInfoHelper.ProjectInfo2, ByRef Seismic_Design As ConcreteCodeDefaults.ConcreteCode,
                                                                  ByRef Shear_Check_Status As Boolean, ByRef Rebar As FormulaFormatting.FractionBuilder, ByRef ColumnTies As Boolean, ByRef Vu As Double, ByRef midφVc_kN As Double,
                                                                  ByRef Az As Double, ByRef Tcr_kN_m As Double, ByRef Tr_kN_m As Double)

            Dim Stirrups_on_both_sides_Report As Boolean = False
            ' d, bw, fc, Fy and ρw are read from the section once. Later steps reuse them even
            ' after the section's spacing fields are changed.
            Dim d As Double = Return_D(BeamSection)
            Dim bw As Double = BeamSection.WebThickness
            Dim fc As Double = BeamSection.ConcreteStrength
            Dim Fy As Double = BeamSection.SteelYieldStrength
            Dim A As Double = BeamSection.Area
            Dim ρw, S_prov, Vcr, Vs As Double
            ρw = BeamSection.Return_ACI_pw(d)

            ' Asw is read here from the current spacing. It is read again below after the new
            ' spacing is written to the section.
            Dim Asw As Double = Return_Asw(BeamSection, Code, RebarInputReport, Rebar)
            Dim Av As Double = ACI_ReturnConcreteShearArea(BeamSection, BinaryResources.GetInt(1) <> 0, Rebar, RebarInputReport)
            Dim AvMin As Double
            ' The minimum stirrup area formula depends on the code index: GetInt(73) selects
            ' ACI_AvMin, GetInt(76) selects AREMA_AvMin_2021 and any other index selects
            ' AREMA_AvMin.
            Select Case Seismic_Design.Index
                Case BinaryResources.GetInt(73)
                    AvMin = CDbl(ACI_AvMin(fc, Rebar, Av, Seismic_Design, BeamSection.ShearSpacingVertical, Fy, d, bw, RebarInputReport))
                Case BinaryResources.GetInt(76)
                    AvMin = AREMA_AvMin_2021(fc, Rebar, Av, Seismic_Design, BeamSection.ShearSpacingVertical, Fy, d, bw, RebarInputReport, BinaryResources.GetDouble(8))
                Case Else
                    AvMin = AREMA_AvMin(fc, Rebar, Av, Seismic_Design, BeamSection.ShearSpacingVertical, Fy, d, bw, RebarInputReport, BinaryResources.GetDouble(8))
            End Select
            Dim be As Double = d / BinaryResources.GetDouble(DepthDivisor)
            If BeamSection.PrestressType() <> 0 Then

                Dim Hp As Double = BeamSection.Height / BinaryResources.GetDouble(DepthDivisor)
            End If
            ' Concrete shear resistance combines the stirrup areas, the shear area Az, the gross
            ' area and ρw. PHIv1 below is this value with the factor from ACI_Return_PHI_Vc
            ' applied.
            Vcr = CSA_23_2019_Shear_stress_vc(fc, Rebar, Asw, AvMin, Az, BeamSection.Area, ρw, d, RebarInputReport)
            Dim PHIv1 As Double = ACI_Return_PHI_Vc(Av, Seismic_Design.AllowShear, Vcr, Rebar, RebarInputReport)

            ' Vu is copied before taking the magnitude, so the caller's Vu keeps its sign.
            Dim Vu_abs As Double = Vu
            Vu_abs = Math.Abs(Vu_abs)
            Call Rebar.Add_SimpleEqual(TextDecoder.Decode("", 59033), TextDecoder.Decode("V<sub><i>u</i></sub> = ", 62465), CStr(Math.Round(Vu_abs, RebarInputReport.Style)), RebarInputReport.Material)
            ' The concrete resistance is shown multiplied by GetDouble(IndexSeventeen), and the
            ' same product is passed to the next check.
            Call Rebar.Add_SimpleEqual(TextDecoder.Decode("", 59089) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59030), TextDecoder.Decode("φv<sub>c</sub> = ", 63130), CStr(Math.Round(BinaryResources.GetDouble(IndexSeventeen) * PHIv1, RebarInputReport.Style)), RebarInputReport.Material)
            Call Is_Shear_reinf_needed(Vu_abs, BinaryResources.GetDouble(IndexSeventeen) * PHIv1, Code, Stirrups_on_both_sides_Report, BinaryResources.GetInt(0) <> 0, Rebar)
            ' PHIv2 is the steel resistance still required after the concrete share. It is
            ' compared with Vs_max to decide whether the section must grow.
            Dim PHIv2 As Double = ACI_Shear_Required_SteelResistance_PHI_Vs(Seismic_Design.AllowShear, PHIv1, Vu_abs, Rebar, RebarInputReport)
            Dim Vs_max As Double = ACI_MaxShearReinforcementStrength(PHIv1, Seismic_Design.AllowShear, Rebar, RebarInputReport)

            ' False means only minimum stirrups are used and no strength check is made on them.
            If Stirrups_on_both_sides_Report = False Then 'Minimum reinforcemnet
                ' Beams write the vertical spacing fields. Column ties write the horizontal
                ' spacing fields.
                S_prov = ACI_ShearReinforcementSpacingMinReinf(d, Rebar, RebarInputReport)
                Dim Max_spacing As Double
                If ColumnTies = False Then
                    BeamSection.ShearSpacingVertical = S_prov
                    BeamSection.Sv_crit = S_prov
                Else
                    ' For ties, the maximum spacing is only reported when it is smaller than
                    ' S_prov. S_prov keeps its own value.
                    Max_spacing = ACI_Column_ShearTies_MaxSpacing(BeamSection, BeamSection.ShearRebar, Rebar, RebarInputReport)
                    If Max_spacing < S_prov Then Call Rebar.Add_SimpleEqual(TextDecoder.Decode("", 57712), TextDecoder.Decode("S<sub><i>max</i></sub> = ", 59145), CStr(Math.Round(Max_spacing, RebarInputReport.Alignment)), RebarInputReport.Finish)
                    BeamSection.ShearSpacingHorizontal = S_prov
                    BeamSection.Sh_crit = S_prov
                End If
                ' Asw is read again after the spacing fields have been written.
                Asw = Return_Asw(BeamSection, Code, RebarInputReport, Rebar)
                Shear_Check_Status = BinaryResources.GetInt(0) <> 0
            Else
                ' The required steel resistance must not exceed Vs_max. Above that limit the
                ' section size governs, and no stirrup spacing can satisfy it.
                If PHIv2 <= Vs_max Then
                    Shear_Check_Status = BinaryResources.GetInt(0) <> 0
                Else
                    ' The status flag set on this path is the only state that tells the caller
                    ' about the failure. The spacing is still computed below.
                    Call Rebar.Add_SimpleText(TextDecoder.Decode("Increse section dimensions", 63089))
                    Shear_Check_Status = BinaryResources.GetInt(1) <> 0
                End If
                Asw = Return_Asw(BeamSection, Code, RebarInputReport, Rebar)
                ' The spacing comes from the required resistance PHIv2. A larger PHIv2 gives a
                ' smaller S_prov.
                S_prov = ACI_ShearReinforcementSpacing(PHIv2, d, Asw, Fy, Rebar, RebarInputReport)

                If ColumnTies = True Then
                    Dim Max_spacing As Double
                    Max_spacing = ACI_Column_ShearTies_MaxSpacing(BeamSection, BeamSection.ShearRebar, Rebar, RebarInputReport)
                    If Max_spacing < S_prov Then Call Rebar.Add_SimpleEqual(TextDecoder.Decode("", 57712), TextDecoder.Decode("S<sub><i>max</i></sub> = ", 59145), CStr(Math.Round(Max_spacing, RebarInputReport.Alignment)), RebarInputReport.Finish)
                End If

                ' S_prov is rounded to GetInt(1) digits before it is reported and stored, so the
                ' stored spacing matches the rounded value.
                S_prov = Math.Round(S_prov, BinaryResources.GetInt(1))
                Call Rebar.Add_SimpleEqual(TextDecoder.Decode("", 61736), TextDecoder.Decode("S<sub><i>prov </i></sub> = ", 57818), CStr(Math.Round(S_prov, RebarInputReport.Alignment)), RebarInputReport.Finish)
                If ColumnTies = False Then
                    BeamSection.ShearSpacingVertical = S_prov
                    BeamSection.Sv_crit = S_prov
                Else
                    BeamSection.ShearSpacingHorizontal = S_prov
                    BeamSection.Sh_crit = S_prov
                End If
            End If
            ' Steel resistance is computed from the spacing actually stored, minimum or required.
            ' It is then capped at Vs_max.
            Vs = ACI_Shear_ResistanceSteel(Seismic_Design.AllowShear, Asw, Fy, S_prov, d, Rebar, RebarInputReport)
            Vs = Math.Min(Vs, Vs_max)

            ' The section's AxialLoad field receives the total shear resistance, Vs plus PHIv1,
            ' and the report line below shows that value.
            BeamSection.AxialLoad = Vs + PHIv1

            ' This report line shows both the nominal and the expected-yield forms of the Vs,prov
            ' formula, followed by the stored total.
            Call Rebar.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59030), TextDecoder.Decode("V<sub><i>s,prov</i></sub> = (A<sub>v,prov</sub> f<sub>yt</sub> d) / S<sub><i>prov </i></sub></SUP> = (", 57632), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58431), TextDecoder.Decode("V<sub><i>s,prov,1</i></sub> = (A<sub>v,prov</sub> f<sub>yt,exp</sub> d) / S<sub><i>prov </i></sub></SUP> = (", 58173), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58431), TextDecoder.Decode("", 63130), CStr(Math.Round(BeamSection.AxialLoad, RebarInputReport.Style)), RebarInputReport.Material)

        End Sub

    End Class
End Module
