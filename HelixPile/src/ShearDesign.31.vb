Partial Module ShearDesign
#Region "Beam Shear Reinforcement"

    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Σε αυτή τη Sub υπολογίζεται ο οπλισμός διάτμησης 
        ''' της δοκού με βάση τους παραπάνω ορισμούς.
        ''' </summary>
        Public Sub Calculate_one_beam_shear_reinf_EC8(ByRef this_beam As SectionXmlHelper.ConcreteElement,
                                                      ByRef all_beams() As SectionXmlHelper.ConcreteElement,
                                                      ByRef Is_Dynamic As Boolean,
                                                      ByRef gSteel As ConcreteCodeDefaults.ConcreteCode,
                                                      ByVal Change_Concrete As Boolean,
                                                      ByRef Check_ As FormulaFormatting.FractionBuilder,
                                                      ByRef Cover_Flag As Boolean,
                                                      ByRef Stirrups() As MaterialRoutines.Material, ByRef Ties() As MaterialRoutines.Material,
                                                      ByRef base_quantities As ProjectInfoHelper.ProjectInfo2,
                                                      ByRef LEC8 As CountryLookup.ProjectModel)

            ' Calculate_Critical_Shear_Force_Beam
            ' οταν υπολογιστεί αυτό το μέγεθος,
            ' δίνει την ανάληψη τη δοκού εισάγοντας 
            ' την πραγματική ανωτέρω κατανομή
            ' Στην προκειμένη περίπτωση διάτμησης="σεισμος + κατακόρυφη φόρτιση"
            Dim Mtem_left_bot As Double = BinaryResources.GetDouble(8)
            Dim Mtem_left As Double = BinaryResources.GetDouble(8)
            Dim Mtem_right_bot As Double = BinaryResources.GetDouble(8)
            Dim Mtem_right As Double = BinaryResources.GetDouble(8)
            Dim Mtem_bot_left As Double = BinaryResources.GetDouble(8)
            Dim Mtem_bot_right As Double = BinaryResources.GetDouble(8)
            Dim VsV1 As Double = BinaryResources.GetDouble(8)
            Dim VsV2 As Double = BinaryResources.GetDouble(8)
            Dim VsV3 As Double = BinaryResources.GetDouble(8)
            Dim VsV4 As Double = BinaryResources.GetDouble(8)
            Dim Vr_max_beta As Double = BinaryResources.GetDouble(8)
            Dim Vr_max_beta_end As Double = BinaryResources.GetDouble(8)
            Dim MRD_start_top As Double = BinaryResources.GetDouble(8)
            Dim MRD_start_Bot As Double = BinaryResources.GetDouble(8)
            Dim MRD_End_top As Double = BinaryResources.GetDouble(8)
            Dim MRD_End_bot As Double = BinaryResources.GetDouble(8)
            Dim MRD2_start_top As Double = BinaryResources.GetDouble(8)
            Dim MRD2_start_Bot As Double = BinaryResources.GetDouble(8)
            Dim MRD2_End_top As Double = BinaryResources.GetDouble(8)
            Dim MRD2_End_bot As Double = BinaryResources.GetDouble(8)
            Dim my_bot, my_top As Double

            Dim V_eff_crit, L As Double

            Dim Npe As Integer
            Dim i, k1, k2 As Integer
            Dim Shear_left, Shear_right As Double
            Dim Vrd_support, Vrd_1set As Double
            Dim ACI_Part As String
            Dim Asw As Double
            Dim db, hb As Double
            Dim dR_combination, rotation As Double
            Dim bw_i, bw_i_2 As Double
            Dim Vrd_1set_top, Vrd_2set_top As Double
            Dim Vrd_1set_bot_R, Vrd_2set_bot_R As Double
            Dim VsV, VsV_2 As Double
            Dim beam_angle, beam_angle_2 As Double
            Dim Maximum_rebar_diameter, Maximum_rebar_diameter_2 As Double
            Dim base_LEC8 As ProjectInfoHelper.ProjectInfo2
            Dim Fyd As Double

            Dim Vrdmax As Double
            ' Width, depth and design steel strength are all read from the same section entry, the
            ' one indexed by BinaryResources.GetInt(1), so the three section calls below work with
            ' one consistent cross-section. The width also depends on Cover_Flag.
            db = Return_b(this_beam.ConcreteSections(BinaryResources.GetInt(1)), Cover_Flag)
            hb = Return_D(this_beam, BinaryResources.GetInt(1))
            Fyd = Return_Fyd(gSteel, this_beam.ConcreteSections(BinaryResources.GetInt(1)), gSteel.gSteel, base_quantities)

            ' base_LEC8 takes its value from base_quantities and is the variable handed to
            ' Return_Z, Return_Asw and the section calls, while base_quantities itself goes to the
            ' other helpers.
            base_LEC8 = base_quantities

            ' V_eff_crit comes from Return_Z, which also receives Check_, so it may append report
            ' formulas. The value is passed unchanged to all three section calls.
            V_eff_crit = Return_Z(this_beam, BinaryResources.GetInt(1), ACI_Part, base_LEC8, Check_)


            ' The upper shear limit depends on BarCount. Cases 0 and 1 read the same resource
            ' value and case 2 reads a different one. Any other BarCount leaves Vrdmax at the
            ' Double default of zero.
            Select Case Me.BarCount
                Case 0
                    Vrdmax = BinaryResources.GetDouble(9)
                Case 1
                    Vrdmax = BinaryResources.GetDouble(9)
                Case 2
                    Vrdmax = BinaryResources.GetDouble(974)
            End Select


            ' Asw is computed once from the section and reused by all three section calls, so only
            ' the design shear and the output variables differ between them.
            Asw = Return_Asw(this_beam.ConcreteSections(BinaryResources.GetInt(1)), ACI_Part, base_LEC8, Check_)

            ' L is the clear length used for the shear capacity and the middle zone. The only
            ' place rotation and dR_combination appear as arguments before the loops is this call,
            ' so the rotation test below uses whatever value rotation holds after it.
            L = Return_L_clean_for_beam_EC8(this_beam, all_beams, rotation, dR_combination, base_quantities)

            ' Npe is the upper bound of BarSizesMetric and is the last member index the outer loop
            ' visits.
            Npe = SectionModule.BarSizesMetric.GetUpperBound(BinaryResources.GetInt(1))

            Calc_MRDtop_MRDbot_for_each_beam(this_beam, this_beam.Node_index1, Mtem_left_bot, Mtem_left, Change_Concrete)

            Mtem_bot_left = Mtem_left_bot + Mtem_left

            ' This is the same step at the end node. Mtem_right_bot and Mtem_right swap roles
            ' between the start and end capacity calls below.
            Calc_MRDtop_MRDbot_for_each_beam(this_beam, this_beam.Node_index2, Mtem_right_bot, Mtem_right, Change_Concrete)

            Mtem_bot_right = Mtem_right_bot + Mtem_right

            ' The whole design, including spacings, offsets and critical lengths, sits inside this
            ' test. A beam whose start-node entry has no SecondaryBars gets none of these from
            ' this call.
            If SectionModule.ConcreteGrades(this_beam.Node_index1).SecondaryBars IsNot Nothing Then

                Dim max1, max2 As Integer
                max1 = SectionModule.ConcreteGrades(this_beam.Node_index1).SecondaryBars.GetUpperBound(BinaryResources.GetInt(1))
                max2 = SectionModule.ConcreteGrades(this_beam.Node_index2).SecondaryBars.GetUpperBound(BinaryResources.GetInt(1))


                ' For each member i, the code first scans the entries at the start node (k1), then
                ' those at the end node (k2). A member counts when an entry's Number equals the
                ' member's Grade.
                For i = BinaryResources.GetInt(1) To Npe
                    For k1 = BinaryResources.GetInt(1) To max1
                        ' Orientation decides which outputs are filled. If the member starts at
                        ' this node, its capacities land in MRD_start_Bot and MRD_End_bot. If it
                        ' ends here, they land in MRD_start_top and MRD_End_top. The other output
                        ' positions go to my_bot and my_top, which this method never reads.
                        If SectionModule.ConcreteGrades(this_beam.Node_index1).SecondaryBars(k1).Number = SectionModule.BarSizesMetric(i).Grade Then
                            If SectionModule.BarSizesMetric(i).Node_index1 = this_beam.Node_index1 Then
                                SectionModule.BarSizesMetric(i).ReturnBendingCapacity_XX_YY(SectionModule.BarSizesMetric(i).ConcreteSections(BinaryResources.GetInt(1)), SectionModule.BarSizesMetric(i).TopLoads(BinaryResources.GetInt(1)).N, BinaryResources.GetInt(1) <> 0, my_bot, MRD_start_Bot, my_top, MRD_End_bot, Me.BarCountBottom, Me.BarCount3, Stirrups, Ties, base_quantities, LEC8)
                            End If
                            If SectionModule.BarSizesMetric(i).Node_index2 = this_beam.Node_index1 Then
                                SectionModule.BarSizesMetric(i).ReturnBendingCapacity_XX_YY(SectionModule.BarSizesMetric(i).ConcreteSections(BinaryResources.GetInt(1)), SectionModule.BarSizesMetric(i).TopLoads(BinaryResources.GetInt(1)).N, BinaryResources.GetInt(1) <> 0, MRD_start_top, my_bot, MRD_End_top, my_top, Me.BarCountBottom, Me.BarCount3, Stirrups, Ties, base_quantities, LEC8)
                            End If
                        End If

                        ' These sums run on every k1 pass, matching or not, so they use the most
                        ' recent capacities written. For example, MRD_start_top = -120 and
                        ' MRD_start_Bot = 80 give VsV1 = 200.
                        VsV1 = Math.Abs(MRD_start_top) + Math.Abs(MRD_start_Bot)
                        VsV2 = Math.Abs(MRD_End_top) + Math.Abs(MRD_End_bot)
                        ' Vr_max_beta takes VsV1 when the member's rotation, rounded to GetInt(15)
                        ' digits, equals the beam's rotation, and VsV2 otherwise. Because it is
                        ' reassigned on every pass, the value that survives is the one from the
                        ' last (i, k1) pair visited.
                        If Math.Round(SectionModule.BarSizesMetric(i).Rotation, BinaryResources.GetInt(15)) = Math.Round(rotation, BinaryResources.GetInt(15)) Then
                            Vr_max_beta = VsV1
                        Else
                            Vr_max_beta = VsV2
                        End If
                    Next

                    ' This mirrors the start-node scan for the end node. It fills the MRD2_
                    ' variables, and through them VsV3, VsV4 and finally Vr_max_beta_end.
                    For k2 = BinaryResources.GetInt(1) To max2
                        If SectionModule.ConcreteGrades(this_beam.Node_index2).SecondaryBars(k2).Number = SectionModule.BarSizesMetric(i).Grade Then
                            If SectionModule.BarSizesMetric(i).Node_index1 = this_beam.Node_index2 Then
                                SectionModule.BarSizesMetric(i).ReturnBendingCapacity_XX_YY(SectionModule.BarSizesMetric(i).ConcreteSections(BinaryResources.GetInt(1)), SectionModule.BarSizesMetric(i).TopLoads(BinaryResources.GetInt(1)).N, BinaryResources.GetInt(1) <> 0, my_bot, MRD2_start_Bot, my_top, MRD2_End_bot, Me.BarCountBottom, Me.BarCount3, Stirrups, Ties, base_quantities, LEC8)
                            End If
                            If SectionModule.BarSizesMetric(i).Node_index2 = this_beam.Node_index2 Then
                                SectionModule.BarSizesMetric(i).ReturnBendingCapacity_XX_YY(SectionModule.BarSizesMetric(i).ConcreteSections(BinaryResources.GetInt(1)), SectionModule.BarSizesMetric(i).TopLoads(BinaryResources.GetInt(1)).N, BinaryResources.GetInt(1) <> 0, MRD2_start_top, my_bot, MRD2_End_top, my_top, Me.BarCountBottom, Me.BarCount3, Stirrups, Ties, base_quantities, LEC8)
                            End If
                        End If
                        VsV3 = Math.Abs(MRD2_start_top) + Math.Abs(MRD2_start_Bot)
                        VsV4 = Math.Abs(MRD2_End_top) + Math.Abs(MRD2_End_bot)
                        ' Vr_max_beta_end is chosen on the same rotation test as Vr_max_beta and
                        ' is likewise left at the value from the last (i, k2) pair.
                        If Math.Round(SectionModule.BarSizesMetric(i).Rotation, BinaryResources.GetInt(15)) = Math.Round(rotation, BinaryResources.GetInt(15)) Then
                            Vr_max_beta_end = VsV3
                        Else
                            Vr_max_beta_end = VsV4
                        End If
                    Next

                Next


                ' Report lines are added only while ShearDesign.IsActive. The text comes from
                ' TextDecoder and ReportModule config entries, and the design values are not
                ' affected.
                If ShearDesign.IsActive Then
                    Check_.Formulas.Add(TextDecoder.Decode("", 60781))
                    Check_.Formulas.Add(TextDecoder.Decode("", 62359) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2942)) & TextDecoder.Decode("", 59277))
                End If


                'For Start Of Beam 
                Vrd_support = Return_Shear_Capacity_Design_V_for_beam_EC8(this_beam, L, Shear_left, this_beam.BottomLoads(BinaryResources.GetInt(1)).phi, this_beam.TopLoads(BinaryResources.GetInt(1)).phi, Mtem_left_bot, Mtem_right, Mtem_bot_left, Mtem_bot_right, Vr_max_beta, Vr_max_beta_end, gSteel, Vrdmax)

                ' The end capacity mirrors the start capacity above. It reads the loads of section
                ' GetInt(3) instead of GetInt(1), and passes Mtem_left and Mtem_right_bot where
                ' the start call passed Mtem_left_bot and Mtem_right. Both calls share the summed
                ' moments, the two Vr_max values and Vrdmax.
                Vrd_1set = Return_Shear_Capacity_Design_V_for_beam_EC8(this_beam, L, Shear_right, this_beam.BottomLoads(BinaryResources.GetInt(3)).phi, this_beam.TopLoads(BinaryResources.GetInt(3)).phi, Mtem_left, Mtem_right_bot, Mtem_bot_left, Mtem_bot_right, Vr_max_beta, Vr_max_beta_end, gSteel, Vrdmax)


                ' Vs_V_3d is the design shear handed to the third section call. Nothing between
                ' here and that call changes it.
                Dim Vs_V_3d As Double = BinaryResources.GetDouble(8)

                ' Both capacities are reported rounded to GetInt(2) decimals, followed by
                ' base_quantities.Material.
                If ShearDesign.IsActive Then
                    Check_.Formulas.Add(TextDecoder.Decode("", 60781))
                    Check_.Formulas.Add(TextDecoder.Decode("", 60279) & Math.Round(Vrd_support, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59391) & base_quantities.Material & TextDecoder.Decode("", 59277))
                    Check_.Formulas.Add(TextDecoder.Decode("", 60781))
                    Check_.Formulas.Add(TextDecoder.Decode("", 61176) & Math.Round(Vrd_1set, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59391) & base_quantities.Material & TextDecoder.Decode("", 59277))
                End If

                ' This heading precedes the first section call, which designs against Vrd_support
                ' and fills the first-set outputs Vrd_1set_top, Vrd_1set_bot_R, bw_i, VsV,
                ' beam_angle and Maximum_rebar_diameter.
                If ShearDesign.IsActive Then
                    Check_.Formulas.Add(TextDecoder.Decode("", 60781))
                    Check_.Formulas.Add(TextDecoder.Decode("", 62359) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2871)) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2943)) & TextDecoder.Decode("", 59277))
                    Check_.Formulas.Add(TextDecoder.Decode("", 61452))
                End If

                'SHEAR REINFORCEMENT BODY = 1 TOP
                Calc_shear_reinf_beam_one_section_EC8(this_beam, BinaryResources.GetDouble(8), Vrd_1set_top, Vrd_1set_bot_R, Vrd_support, bw_i, hb, db, gSteel, VsV, Asw, beam_angle, Maximum_rebar_diameter, V_eff_crit, base_LEC8, Fyd, ACI_Part, L, Check_)

                ' The second section call that follows designs against Vrd_1set, the end capacity,
                ' and writes into the second-set variables.
                If ShearDesign.IsActive Then
                    Check_.Formulas.Add(TextDecoder.Decode("", 60781))
                    Check_.Formulas.Add(TextDecoder.Decode("", 62359) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2872)) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2943)) & TextDecoder.Decode("", 59277))
                    Check_.Formulas.Add(TextDecoder.Decode("", 61452))
                End If

                'SHEAR REINFORCEMENT BODY = 2 TOP
                Calc_shear_reinf_beam_one_section_EC8(this_beam, BinaryResources.GetDouble(11), Vrd_2set_top, Vrd_2set_bot_R, Vrd_1set, bw_i_2, hb, db, gSteel, VsV_2, Asw, beam_angle_2, Maximum_rebar_diameter_2, V_eff_crit, base_LEC8, Fyd, ACI_Part, L, Check_)

                ' The third call reuses the second-set output variables. Whatever it writes into
                ' Vrd_2set_top, bw_i_2, VsV_2 and the others replaces what the second call left
                ' there.
                If ShearDesign.IsActive Then
                    Check_.Formulas.Add(TextDecoder.Decode("", 60781))
                    Check_.Formulas.Add(TextDecoder.Decode("", 62359) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2849)) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2944)) & TextDecoder.Decode("", 59277))
                    Check_.Formulas.Add(TextDecoder.Decode("", 61452))
                End If

                'FOR THE END OF THE BEAM BODY = 3 TOP
                Calc_shear_reinf_beam_one_section_EC8(this_beam, BinaryResources.GetDouble(9), Vrd_2set_top, Vrd_2set_bot_R, Vs_V_3d, bw_i_2, hb, db, gSteel, VsV_2, Asw, beam_angle_2, Maximum_rebar_diameter_2, V_eff_crit, base_LEC8, Fyd, ACI_Part, L, Check_)

                'rounding of the Vertical spacing

                this_beam.ConcreteSections(BinaryResources.GetInt(1)).Shear_Spacing = Int(this_beam.ConcreteSections(BinaryResources.GetInt(1)).ShearSpacingVertical)
                ' Int drops the fractional part of the computed spacings. For example, Sv_crit =
                ' 12.8 is stored as 12, so the stored spacing never exceeds the computed one.
                this_beam.ConcreteSections(BinaryResources.GetInt(1)).Shear_Spacing_Critical = Int(this_beam.ConcreteSections(BinaryResources.GetInt(1)).Sv_crit)

                ' Section GetInt(3) gets the same truncation as section GetInt(1).
                this_beam.ConcreteSections(BinaryResources.GetInt(3)).Shear_Spacing = Int(this_beam.ConcreteSections(BinaryResources.GetInt(3)).ShearSpacingVertical)
                this_beam.ConcreteSections(BinaryResources.GetInt(3)).Shear_Spacing_Critical = Int(this_beam.ConcreteSections(BinaryResources.GetInt(3)).Sv_crit)


                ' Section GetInt(0) takes the tighter of the two end spacings. For example, 15 and
                ' 12 give 12. The position tables later use it for the middle zone.
                this_beam.ConcreteSections(BinaryResources.GetInt(0)).Shear_Spacing = Math.Min(this_beam.ConcreteSections(BinaryResources.GetInt(1)).Shear_Spacing, this_beam.ConcreteSections(BinaryResources.GetInt(3)).Shear_Spacing)
                this_beam.ConcreteSections(BinaryResources.GetInt(0)).Shear_Spacing_Critical = BinaryResources.GetDouble(8)

                ' SpacingValue must be set here, before the drawing and position steps.
                this_beam.SpacingValue = Int(this_beam.ConcreteSections(BinaryResources.GetInt(0)).Shear_Spacing)
                ' This call must come before the position table, because it sets L_offser_Start,
                ' which is where the first stirrup offset is measured from.
                Define_Reinf_Drawing_Lengths_for_beams(this_beam, all_beams, base_quantities)

                ' The start critical length is a resource factor times the section height times
                ' Span, and the end length is set equal to it.
                this_beam.Lcrit_Start = BinaryResources.GetDouble(11) * this_beam.ConcreteSections(BinaryResources.GetInt(1)).Height * base_quantities.Span
                this_beam.Lcrit_End = this_beam.Lcrit_Start

                Dim L_total, L_crit, L_mid As Double
                L_total = this_beam.Length
                L_crit = this_beam.Lcrit_Start
                ' The middle zone is the clear length minus a factor times the critical length,
                ' held no lower than the GetDouble(8) value. L_total, not L, is what feeds the
                ' Lcurrent argument.
                L_mid = Math.Max(L - BinaryResources.GetDouble(11) * L_crit, BinaryResources.GetDouble(8))

                ' Five arguments select the overload that applies one critical length at both
                ' ends.
                Calculate_Shear_reinf_possitions_Table_Beams(this_beam, L_total, L_crit, L_mid, base_quantities)

            End If

        End Sub
        ''' <summary>
        ''' For each member whose Node_index2 is this beam's start or end node, this picks a depth
        ''' to use for the top-bar offset. If this_beam is itself in all_beams, the end-node test
        ''' matches that entry too, and the last match in array order wins.
        ''' </summary>
        Public Sub Define_Reinf_Drawing_Lengths_for_beams(ByRef this_beam As SectionXmlHelper.ConcreteElement, ByRef all_beams() As SectionXmlHelper.ConcreteElement, ByRef base_quantities As ProjectInfoHelper.ProjectInfo2)
            ' cat_rot is the angle of the line from the end node to the start node. Each member's
            ' rounded rotation is compared to it exactly.
            Dim cat_rot As Double
            Dim idx As Integer
            ' Both depths start from this resource value and keep it when no member meets the node
            ' test.
            Dim L_Top_Bars_1st_span As Double = BinaryResources.GetDouble(8)
            Dim L_Top_Bars_2nd_span As Double = BinaryResources.GetDouble(8)

            ' Stirrups_body_1
            ' Left/Right part with/without web
            ' where is  web - the section is larger
            cat_rot = GeometryHelpers.FindAnglefromX(this_beam.EndNode.X, this_beam.EndNode.Y, this_beam.StartNode.X, this_beam.StartNode.Y)

            For idx = BinaryResources.GetInt(1) To all_beams.GetUpperBound(BinaryResources.GetInt(1))
                If all_beams(idx).Node_index2 = this_beam.Node_index1 Then
                    ' For sections whose Type equals the GetInt(15) value, Height is used. Other
                    ' sections use WebThickness only when the member is aligned with cat_rot, and
                    ' Height otherwise.
                    If all_beams(idx).ConcreteSections(BinaryResources.GetInt(1)).Type = BinaryResources.GetInt(15) Then
                        L_Top_Bars_1st_span = all_beams(idx).ConcreteSections(BinaryResources.GetInt(1)).Height
                    Else
                        If Math.Round(all_beams(idx).Rotation, BinaryResources.GetInt(15)) = cat_rot Then
                            L_Top_Bars_1st_span = all_beams(idx).ConcreteSections(BinaryResources.GetInt(1)).WebThickness
                        Else
                            L_Top_Bars_1st_span = all_beams(idx).ConcreteSections(BinaryResources.GetInt(1)).Height
                        End If
                    End If
                End If
                ' The end-node test is independent of the start-node test, so one member can set
                ' both depths.
                If all_beams(idx).Node_index2 = this_beam.Node_index2 Then
                    If all_beams(idx).ConcreteSections(BinaryResources.GetInt(1)).Type = BinaryResources.GetInt(15) Then
                        L_Top_Bars_2nd_span = all_beams(idx).ConcreteSections(BinaryResources.GetInt(1)).Height
                    Else
                        If Math.Round(all_beams(idx).Rotation, BinaryResources.GetInt(15)) = cat_rot Then
                            L_Top_Bars_2nd_span = all_beams(idx).ConcreteSections(BinaryResources.GetInt(1)).WebThickness
                        Else
                            L_Top_Bars_2nd_span = all_beams(idx).ConcreteSections(BinaryResources.GetInt(1)).Height
                        End If
                    End If
                End If
            Next
            ' Each offset is depth times Span divided by a resource factor. For example, a depth
            ' of 0.40 with Span 100 gives 40 divided by that factor.
            this_beam.L_offser_Start = L_Top_Bars_1st_span * base_quantities.Span / BinaryResources.GetDouble(11)
            this_beam.L_offset_End = L_Top_Bars_2nd_span * base_quantities.Span / BinaryResources.GetDouble(11)

        End Sub

        ''' <summary>
        ''' Fills this_beam.Offsets with cumulative stirrup positions from the beam start: a left
        ''' critical zone, a middle zone and a right critical zone. Each entry is the previous one
        ''' plus that zone's spacing.
        ''' </summary>
        Public Sub Calculate_Shear_reinf_possitions_Table_Beams(ByRef this_beam As SectionXmlHelper.ConcreteElement, ByRef Lcurrent As Double, ByRef Lcrit As Double, ByRef Lmid As Double, ByRef base_quantities As ProjectInfoHelper.ProjectInfo2)
            Dim idx, NumberOf_V_Left, NumberOf_Bars_Mid, NumberOf_V_Right, NumberOf_Bars_Total As Integer
            Dim Spacing_Mid, Spacing_Critic_Left, Spacing_Critic_Right, Shear_Reinf_Spacin_Left, Shear_Reinf_Spacin_Right As Double

            ' A critical length above the GetDouble(8) threshold gives three zones. Otherwise the
            ' else branch spaces the bars uniformly over the middle length.
            If Lcrit > BinaryResources.GetDouble(8) Then
                ' Sv_crit is scaled by Span into length units. The bar count is the whole number
                ' of spacings that fit after the first bar, plus a resource value. For example,
                ' Lcrit 100, first bar 5 and spacing 10 give Int(9.5) = 9 before the addition.
                Shear_Reinf_Spacin_Left = this_beam.ConcreteSections(BinaryResources.GetInt(1)).Sv_crit * base_quantities.Span
                NumberOf_V_Left = CInt(Int((Lcrit - this_beam.L_first_bar_Start) / Shear_Reinf_Spacin_Left) + BinaryResources.GetDouble(11))
                ' The spacing is recomputed from the rounded count, so the left bars fill the zone
                ' evenly rather than stopping short.
                Spacing_Critic_Left = (Lcrit - this_beam.L_first_bar_Start) / (NumberOf_V_Left - BinaryResources.GetInt(0))
                Shear_Reinf_Spacin_Right = this_beam.ConcreteSections(BinaryResources.GetInt(3)).Sv_crit * base_quantities.Span
                ' The right zone adds a different resource value to its count. Its even spacing is
                ' computed only when the count exceeds the GetInt(1) value, and otherwise falls
                ' back to GetDouble(8).
                NumberOf_V_Right = CInt(Int((Lcrit - this_beam.L_first_bar_End) / Shear_Reinf_Spacin_Right) + BinaryResources.GetDouble(9))
                If NumberOf_V_Right > BinaryResources.GetInt(1) Then
                    Spacing_Critic_Right = (Lcrit - this_beam.L_first_bar_End) / NumberOf_V_Right
                Else
                    Spacing_Critic_Right = BinaryResources.GetDouble(8)
                End If
                ' The middle spacing is the minimum end spacing stored in section GetInt(0) by the
                ' main method, scaled by Span.
                Dim Shear_Reinf_Spacin_Mid As Double = this_beam.ConcreteSections(BinaryResources.GetInt(0)).Shear_Spacing * base_quantities.Span
                NumberOf_Bars_Mid = CInt(Int(Lmid / Shear_Reinf_Spacin_Mid) + BinaryResources.GetDouble(9))
                Spacing_Mid = Lmid / NumberOf_Bars_Mid
                ' ReDim without Preserve discards any earlier offsets. The array gets
                ' NumberOf_Bars_Total as its upper bound.
                NumberOf_Bars_Total = NumberOf_V_Left + NumberOf_Bars_Mid + NumberOf_V_Right - BinaryResources.GetInt(0)
                ReDim this_beam.Offsets(NumberOf_Bars_Total)
                ' The first position is the start offset plus the first-bar distance, and every
                ' later position builds on it.
                this_beam.Offsets(BinaryResources.GetInt(1)) = this_beam.L_offser_Start + this_beam.L_first_bar_Start
                ' The left critical positions step by Spacing_Critic_Left. The middle loop and the
                ' right loop continue from the last index this loop wrote.
                For idx = BinaryResources.GetInt(0) To NumberOf_V_Left - BinaryResources.GetInt(0)
                    this_beam.Offsets(idx) = this_beam.Offsets(idx - BinaryResources.GetInt(0)) + Spacing_Critic_Left
                Next
                For idx = NumberOf_V_Left To NumberOf_V_Left + NumberOf_Bars_Mid - BinaryResources.GetInt(0)
                    this_beam.Offsets(idx) = this_beam.Offsets(idx - BinaryResources.GetInt(0)) + Spacing_Mid
                Next
                ' The right loop runs to the last index, so the table ends with right-zone
                ' spacing.
                For idx = NumberOf_V_Left + NumberOf_Bars_Mid To NumberOf_Bars_Total
                    this_beam.Offsets(idx) = this_beam.Offsets(idx - BinaryResources.GetInt(0)) + Spacing_Critic_Right
                Next

            Else
                ' In the branch with no critical zones, both end counts take the GetInt(1) value
                ' and the spacing spans the middle length minus both first-bar distances.
                NumberOf_V_Left = BinaryResources.GetInt(1)
                Spacing_Critic_Left = BinaryResources.GetDouble(8)
                NumberOf_V_Right = BinaryResources.GetInt(1)
                Spacing_Critic_Right = BinaryResources.GetDouble(8)
                Dim Shear_Reinf_Spacin_Mid As Double = this_beam.ConcreteSections(BinaryResources.GetInt(0)).Shear_Spacing * base_quantities.Span
                NumberOf_Bars_Mid = CInt(Int((Lmid - this_beam.L_first_bar_End - this_beam.L_first_bar_Start) / Shear_Reinf_Spacin_Mid) + BinaryResources.GetDouble(9))
                Spacing_Mid = (Lmid - this_beam.L_first_bar_End - this_beam.L_first_bar_Start) / (NumberOf_Bars_Mid - BinaryResources.GetInt(0))
                NumberOf_Bars_Total = NumberOf_V_Left + NumberOf_Bars_Mid + NumberOf_V_Right - BinaryResources.GetInt(0)
                ReDim this_beam.Offsets(NumberOf_Bars_Total)
                this_beam.Offsets(BinaryResources.GetInt(1)) = this_beam.L_offser_Start + this_beam.L_first_bar_Start
                ' Every position in this branch steps by the one middle spacing.
                For idx = BinaryResources.GetInt(0) To NumberOf_Bars_Total
                    this_beam.Offsets(idx) = this_beam.Offsets(idx - BinaryResources.GetInt(0)) + Spacing_Mid
                Next
            End If
        End Sub

        ''' <summary>
        ''' This overload takes separate start and end critical lengths. A zone whose length is not
        ''' above the threshold keeps its count and spacing at the Integer and Double defaults of
        ''' zero, so it adds no bars.
        ''' </summary>
        Public Sub Calculate_Shear_reinf_possitions_Table_Beams(ByRef this_beam As SectionXmlHelper.ConcreteElement, ByRef Lcurrent As Double, ByRef Lcrit_start As Double, ByRef Lcrit_end As Double, ByRef Lmid As Double, ByRef base_quantities As ProjectInfoHelper.ProjectInfo2)
            Dim idx, NumberOf_V_Left, NumberOf_Bars_Mid, NumberOf_V_Right, NumberOf_Bars_Total As Integer
            Dim Spacing_Mid, Spacing_Critic_Left, Spacing_Critic_Right, Shear_Reinf_Spacin_Left, Shear_Reinf_Spacin_Right As Double

            If Lcrit_start > BinaryResources.GetDouble(8) Then
                Shear_Reinf_Spacin_Left = this_beam.ConcreteSections(BinaryResources.GetInt(1)).Sv_crit * base_quantities.Span
                NumberOf_V_Left = CInt(Int((Lcrit_start - this_beam.L_first_bar_Start) / Shear_Reinf_Spacin_Left) + BinaryResources.GetDouble(11))
                Spacing_Critic_Left = (Lcrit_start - this_beam.L_first_bar_Start) / (NumberOf_V_Left - BinaryResources.GetInt(0))
            End If

            ' The end zone is tested independently of the start zone, so a beam can have a
            ' critical zone at one end only.
            If Lcrit_end > BinaryResources.GetDouble(8) Then

                Shear_Reinf_Spacin_Right = this_beam.ConcreteSections(BinaryResources.GetInt(3)).Sv_crit * base_quantities.Span
                NumberOf_V_Right = CInt(Int((Lcrit_end - this_beam.L_first_bar_End) / Shear_Reinf_Spacin_Right) + BinaryResources.GetDouble(9))
                If NumberOf_V_Right > BinaryResources.GetInt(1) Then
                    Spacing_Critic_Right = (Lcrit_end - this_beam.L_first_bar_End) / NumberOf_V_Right
                Else
                    Spacing_Critic_Right = BinaryResources.GetDouble(8)
                End If
            End If

            ' The middle zone is always computed, whichever critical zones exist, using the
            ' GetInt(0) section spacing.
            Dim Shear_Reinf_Spacin_Mid As Double = this_beam.ConcreteSections(BinaryResources.GetInt(0)).Shear_Spacing * base_quantities.Span
            NumberOf_Bars_Mid = CInt(Int(Lmid / Shear_Reinf_Spacin_Mid) + BinaryResources.GetDouble(9))
            Spacing_Mid = Lmid / NumberOf_Bars_Mid
            NumberOf_Bars_Total = NumberOf_V_Left + NumberOf_Bars_Mid + NumberOf_V_Right - BinaryResources.GetInt(0)

            ' The offsets are rebuilt the same way as in the five-argument overload, with each
            ' zone's positions following the previous zone's last entry.
            ReDim this_beam.Offsets(NumberOf_Bars_Total)
            this_beam.Offsets(BinaryResources.GetInt(1)) = this_beam.L_offser_Start + this_beam.L_first_bar_Start
            For idx = BinaryResources.GetInt(0) To NumberOf_V_Left - BinaryResources.GetInt(0)
                this_beam.Offsets(idx) = this_beam.Offsets(idx - BinaryResources.GetInt(0)) + Spacing_Critic_Left
            Next
            For idx = NumberOf_V_Left To NumberOf_V_Left + NumberOf_Bars_Mid - BinaryResources.GetInt(0)
                this_beam.Offsets(idx) = this_beam.Offsets(idx - BinaryResources.GetInt(0)) + Spacing_Mid
            Next
            For idx = NumberOf_V_Left + NumberOf_Bars_Mid To NumberOf_Bars_Total
                this_beam.Offsets(idx) = this_beam.Offsets(idx - BinaryResources.GetInt(0)) + Spacing_Critic_Right
            Next
        End Sub
    End Class

#End Region

End Module
