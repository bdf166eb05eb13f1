Partial Module ShearDesign

    Partial Public Class ShearCalculator


#Region "Longitudinal reinf column"
        ' Goal: Dimension: cm2 cm, it calculates necessary longitudinal reinforcement of a column
        Public Sub Calculate_column_longitudinal_Reinf_EC8(ByRef pr_col As SectionXmlHelper.ConcreteElement, ByRef Minimum_Longitudinal_Percentage_of_reinforcement As Double,
                                                           ByRef pr_mat_pr As ConcreteCodeDefaults.ConcreteCode, ByRef Section_is_ok As Boolean,
                                                           ByRef pr_code_sett As ProjectInfoHelper.ProjectInfo2, ByRef flag_length_less_than_buckling As Boolean, ByRef which_load As String,
                                                           ByRef CALCULATION_resistance_check As Integer, ByRef pr_ocr_for_if As FormulaFormatting.FractionBuilder)
            ' The recommended area starts as the chart-based requirement. It is then clamped
            ' between the code minimum and maximum and stored on both faces of the column.
            Dim As_odporucany As Double
            Dim Ned As Double
            Dim Your_M_y_ed, Your_M_z_ed As Double
            Dim v_col As Double

            Dim kt As Double

            kt = Return_kt(pr_code_sett, pr_mat_pr)  'Load duration coefficient

            Dim index_NM_load As String
            Dim index_NON_NM_load As String
            Dim which_moment As Integer

            ' CALCULATION_resistance_check sets which_moment: 0 selects index 1, and any other
            ' value selects index 0. which_moment then serves both as the load index for Ned and
            ' the moments and as the section index for the normalizations. The two report labels
            ' swap along with it.
            If CALCULATION_resistance_check = 0 Then
                index_NM_load = ReportModule.SelectConfigTextByIndex(2937)
                index_NON_NM_load = ReportModule.SelectConfigTextByIndex(2938)

                which_moment = 1
            Else
                index_NM_load = ReportModule.SelectConfigTextByIndex(2938)
                index_NON_NM_load = ReportModule.SelectConfigTextByIndex(2937)

                which_moment = 0
            End If

            If IsActive Then
                pr_ocr_for_if.Formulas.Add(TextDecoder.Decode("", 59464))
                pr_ocr_for_if.Formulas.Add(TextDecoder.Decode("", 58046) & ReportModule.SelectConfigTextByIndex(2939) & pr_col.Label & TextDecoder.Decode("", 60609))
                pr_ocr_for_if.Formulas.Add(TextDecoder.Decode("", 59464))
                pr_ocr_for_if.Formulas.Add(TextDecoder.Decode("", 58046) & ReportModule.SelectConfigTextByIndex(2940) & index_NM_load & TextDecoder.Decode("", 61863))
                pr_ocr_for_if.Formulas.Add(TextDecoder.Decode("", 58046) & ReportModule.SelectConfigTextByIndex(2941) & index_NON_NM_load & TextDecoder.Decode("", 60609))
            End If

            ' fcd, fyd and the web sizes always come from section 0, even when which_moment
            ' selects section 1.
            Dim fcd = Return_Fcd(pr_col.ConcreteSections(0), pr_mat_pr.gConc, pr_mat_pr.TensionStrength, kt)
            Dim A_w, h_w As Double

            ' Type 4 sections use half the height for both width and depth, so Height 60 gives A_w
            ' 30 and h_w 30. Other sections use web thickness and full height.
            If pr_col.ConcreteSections(0).Type = 4 Then
                A_w = pr_col.ConcreteSections(0).Height / 2
                h_w = pr_col.ConcreteSections(0).Height / 2
            Else
                A_w = pr_col.ConcreteSections(0).WebThickness
                h_w = pr_col.ConcreteSections(0).Height
            End If

            Return_D(pr_col, 0)

            Return_B_st(pr_col.ConcreteSections(0))

            Dim fyd As Double = Return_Fyd(pr_mat_pr, pr_col.ConcreteSections(0), pr_mat_pr.gSteel, pr_code_sett)

            Dim fck = pr_col.ConcreteSections(0).ConcreteStrength
            Dim fyk = pr_col.ConcreteSections(0).SteelYieldStrength

            Ned = Return_Ned(pr_col, which_moment)

            Your_M_y_ed = Return_MedY(pr_col, which_moment)
            Your_M_z_ed = Return_MedZ(pr_col, which_moment)

            Dim d_div_h As Double
            d_div_h = Return_d_div_h(pr_col.ConcreteSections(which_moment), h_w, which_load, False, pr_ocr_for_if)
            v_col = Return_v_col(pr_col.ConcreteSections(which_moment), Ned, A_w, h_w, fcd, which_load, IsActive, pr_ocr_for_if, pr_code_sett)

            If pr_col.ConcreteSections(which_moment).Type = 4 Then
                Return_Comp_Moment(Your_M_y_ed, Your_M_z_ed, pr_code_sett, pr_ocr_for_if)

                Return_mm_circ_col(Your_M_y_ed, A_w, h_w, fcd, which_load, pr_ocr_for_if, pr_code_sett)

            End If
            Dim MyEd, MzEd, Oy As Double
            MyEd = Return_mmy_col(pr_col.ConcreteSections(which_moment), Your_M_y_ed, A_w, h_w, fcd, which_load, IsActive, pr_ocr_for_if, pr_code_sett)
            MzEd = Return_mmz_col(pr_col.ConcreteSections(which_moment), Your_M_z_ed, A_w, h_w, fcd, which_load, IsActive, pr_ocr_for_if, pr_code_sett)

            ' A failed chart reading clears flag_length_less_than_buckling and exits before
            ' anything is stored. RequiredAs1, RequiredAs2 and the bars then keep their previous
            ' values.
            If Return_Graph_Omega(pr_col.ConcreteSections(which_moment), pr_col.LayoutType, MyEd, MzEd, -v_col, d_div_h, Oy, which_load) = False Then flag_length_less_than_buckling = False : Exit Sub
            If IsActive Then pr_ocr_for_if.Formulas.Add(TextDecoder.Decode("", 58046) & ReportModule.SelectConfigTextByIndex(2877) & Math.Round(Oy, 4) & TextDecoder.Decode("", 60609))

            ' The mechanical ratio is never below the caller's minimum percentage. A minimum of
            ' 0.1 with a chart value of 0.06 gives 0.1.
            Dim Oy1 = Math.Max(Minimum_Longitudinal_Percentage_of_reinforcement, Oy)

            ' Unlike the header lines, this comparison line is written regardless of IsActive.
            pr_ocr_for_if.Formulas.Add(TextDecoder.Decode("", 57891) & Math.Round(Minimum_Longitudinal_Percentage_of_reinforcement, 4) & TextDecoder.Decode("", 62642) & Math.Round(Oy, 4) &
                                       TextDecoder.Decode("", 63637) & Math.Round(Oy1, 4) & TextDecoder.Decode("", 60609))

            ' The required area comes from Oy1 and the section sizes, scaled by a multiplier that
            ' depends on Oy1, v_col and the material code.
            Dim As_reqY As Double = Return_As_Rot_Req(pr_col.ConcreteSections(which_moment), Oy1, A_w, h_w, fcd,
                                           fyd, which_load, pr_code_sett, Return_reduction_multiplier(Oy1, v_col, pr_mat_pr),
                                                      pr_ocr_for_if)

            Dim As_min = Return_As_col_min_EC8(pr_col, 0, A_w, h_w, fcd, Ned, which_load, pr_code_sett, pr_ocr_for_if)
            Dim As_max = Return_As_col_max(pr_col.ConcreteSections(0), A_w, h_w, which_load, pr_code_sett, pr_ocr_for_if, pr_mat_pr)

            ' Clamping order matters: the maximum is applied last, so if As_min exceeds As_max the
            ' result is As_max. For a requirement of 12, a minimum of 15 and a maximum of 80, the
            ' stored area is 15.
            As_odporucany = As_reqY
            If As_odporucany < As_min Then As_odporucany = As_min
            If As_odporucany > As_max Then As_odporucany = As_max


            ' Both faces get the same area, so As_design below equals As_odporucany.
            pr_col.RequiredAs1 = As_odporucany
            pr_col.RequiredAs2 = As_odporucany

            ' which_load is ByRef, so the caller receives the load label extended with the rounded
            ' area and c.Texture.
            which_load = which_load & TextDecoder.Decode("", 62259) & Math.Round(As_odporucany, 2) & TextDecoder.Decode("", 63146) & pr_code_sett.Texture & TextDecoder.Decode("", 62744)

            ' The units text is a literal, and the line is written regardless of IsActive.
            Dim Report_line As String = TextDecoder.Decode("", 58046) & ReportModule.SelectConfigTextByIndex(2893) & " " & Math.Round(As_odporucany, 2) & " " & "cm2"
            pr_ocr_for_if.Formulas.Add(Report_line)

            ' Reached only after a successful chart reading and a stored area.
            flag_length_less_than_buckling = True

            Dim As_design As Double = Math.Max(pr_col.RequiredAs1, pr_col.RequiredAs2)
            ' Bars for sections 0 and 1 are laid out from the same design area before the provided
            ' area is evaluated.
            pr_col.SetBarsFromAutoDesign(False, As_design, pr_col.ConcreteSections(0), Me, pr_code_sett)
            pr_col.SetBarsFromAutoDesign(False, As_design, pr_col.ConcreteSections(1), Me, pr_code_sett)

            Calculate_Column_Provided_As(pr_col, pr_col.RequiredAs1, pr_col.RequiredAs2, ResultLog, pr_code_sett, SlabDesign.MaterialCodes(BarCount3), pr_ocr_for_if)

        End Sub


        ''' <summary>
        ''' Returns the column length minus half the depth of the beam framing at each column node,
        ''' with each half scaled by pr_code_sett.Span. The bottom-node half is passed back through
        ''' b. A beam counts when its Node_index2 equals the column node. Its Height is used when
        ''' its rotation matches rot to four decimals, otherwise its WebThickness. With several
        ''' matching beams the last one wins, and a node with none contributes 0. For Length 3.0,
        ''' depths 0.5 and 0.6 and Span 1, the result is 2.45 and b is 0.25.
        ''' </summary>
        Public Function Return_L_clean_for_beam_EC8(ByRef pr_col As SectionXmlHelper.ConcreteElement, ByRef pr_beams() As SectionXmlHelper.ConcreteElement, ByRef rot As Double, ByRef b As Double, ByRef pr_code_sett As ProjectInfoHelper.ProjectInfo2) As Double
            Dim P_beam_I_height, P_beam_J_height As Double

            For i = 0 To pr_beams.GetUpperBound(0)


                If pr_col.Node_index1 = pr_beams(i).Node_index2 Then
                    ' Rounding both rotations to four decimals lets nearly equal values count as
                    ' the same orientation.
                    If Math.Round(rot, 4) = Math.Round(pr_beams(i).Rotation, 4) Then
                        P_beam_I_height = pr_beams(i).ConcreteSections(1).Height
                    Else
                        P_beam_I_height = pr_beams(i).ConcreteSections(1).WebThickness
                    End If

                End If


                If pr_col.Node_index2 = pr_beams(i).Node_index2 Then
                    If Math.Round(rot, 4) = Math.Round(pr_beams(i).Rotation, 4) Then
                        P_beam_J_height = pr_beams(i).ConcreteSections(1).Height
                    Else
                        P_beam_J_height = pr_beams(i).ConcreteSections(1).WebThickness
                    End If

                End If

            Next

            Dim L_clean_for_bar_model As Double = pr_col.Length - P_beam_I_height / 2 * pr_code_sett.Span - P_beam_J_height / 2 * pr_code_sett.Span

            b = P_beam_I_height / 2 * pr_code_sett.Span
            Return L_clean_for_bar_model
        End Function

        ''' <summary>
        ''' Writes a heading to the log unconditionally, then delegates to
        ''' Calculate_one_beam_shear_reinf_EC8 for One_Beam(0) only, passing every other argument
        ''' through unchanged. One_Beam must hold at least one element.
        ''' </summary>
        Public Sub Calculate_beams_shear_reinf_EC8(ByRef One_Beam() As SectionXmlHelper.ConcreteElement, ByRef arr() As SectionXmlHelper.ConcreteElement, ByRef Use_punctual_shear_reinf As Boolean, ByRef pr_mat_pr As ConcreteCodeDefaults.ConcreteCode,
                                                  ByRef Have_reinforcement As Boolean, ByRef pr_ocr_for_if As FormulaFormatting.FractionBuilder, ByRef Use_dowels As Boolean,
                                                  ByRef pr_spring_supp() As MaterialRoutines.Material, ByRef pr_node_supp() As MaterialRoutines.Material,
                                                  ByRef pr_code_sett As ProjectInfoHelper.ProjectInfo2, ByRef pr_dowel_prop As CountryLookup.ProjectModel)

            pr_ocr_for_if.Formulas.Add(" ")
            pr_ocr_for_if.Formulas.Add(TextDecoder.Decode("", 60811) & ReportModule.SelectConfigTextByIndex(2870) & " " & " NEAR This column are two beams-one driect and other diagonal or one driect single and one inclined single at node XY")
            pr_ocr_for_if.Formulas.Add("")
            Calculate_one_beam_shear_reinf_EC8(One_Beam(0), arr, Use_punctual_shear_reinf, pr_mat_pr, Have_reinforcement, pr_ocr_for_if, Use_dowels, pr_spring_supp, pr_node_supp, pr_code_sett, pr_dowel_prop)

        End Sub


#End Region
    End Class
End Module
