Imports System.Math

Partial Module ShearDesign

    Partial Public Class ShearCalculator


        Public Function Return_maximun_bar_diameter_for_Beam(ByRef aa_cai As SectionXmlHelper.ConcreteElement, ByRef aa_dam() As SectionXmlHelper.ConcreteElement, ByRef Plast_Res_Of_Node() As JointStore.Joint, ByRef aa_od As ConcreteCodeDefaults.ConcreteCode, ByRef ocr As String, ByRef workLog As FormulaFormatting.FractionBuilder, ByRef DB As ProjectInfoHelper.ProjectInfo2) As Double

            Dim uBound_Node As Integer = Plast_Res_Of_Node.GetUpperBound(BinaryResources.GetInt(1))
            Dim uBound_Beam As Integer = aa_dam.GetUpperBound(BinaryResources.GetInt(1))
            Dim Max_longi_1 As Double
            Dim Max_longi_2 As Double
            Dim count As Int32
            Dim d_2So2 As Double
            Dim d_2So2_top As Double
            Dim alp_cw As Double
            ' Kt, Fcd, fcm and Fsydd are computed once, before the loop, and reused for every
            ' beam. count is still 0 here, so Fcd and the web sizes below come from aa_dam(0).
            Dim Kt As Double = Return_kt(DB, aa_od)
            Dim Fcd As Double = Return_Fcd(aa_dam(count).ConcreteSections(BinaryResources.GetInt(1)), aa_od.gConc, aa_od.TensionStrength, Kt)
            Dim fcm As Double = Return_Fcm(aa_cai.ConcreteSections(BinaryResources.GetInt(1)), DB)
            Dim Fsydd As Double = Return_Fyd(aa_od, aa_cai.ConcreteSections(BinaryResources.GetInt(1)), aa_od.gConc, DB)
            Dim tw As Double
            Dim h As Double
            ' Sections whose Type equals the IndexFifteen value take both width and depth as
            ' Height divided by the DepthDivisor value. All other sections use their web thickness
            ' and full height. Both values stay fixed for every beam in the loop.
            If aa_dam(count).ConcreteSections(BinaryResources.GetInt(1)).Type = BinaryResources.GetInt(IndexFifteen) Then
                tw = aa_dam(count).ConcreteSections(BinaryResources.GetInt(1)).Height / BinaryResources.GetDouble(DepthDivisor)
                h = (aa_dam(count).ConcreteSections(BinaryResources.GetInt(1)).Height / BinaryResources.GetDouble(DepthDivisor))
            Else
                tw = aa_dam(count).ConcreteSections(BinaryResources.GetInt(1)).WebThickness
                h = aa_dam(count).ConcreteSections(BinaryResources.GetInt(1)).Height
            End If
            Dim V_ed_bot As Double
            For count = BinaryResources.GetInt(1) To uBound_Beam
                ' Start-node branch: the limit goes to Max_longi_1 and is written to the joint at
                ' the beam's Node_index1, which here is also the column's start node. Beams are
                ' matched only on their own Node_index1.
                If aa_dam(count).Node_index1 = aa_cai.Node_index1 Then
                    If IsActive Then
                        workLog.Formulas.Add(TextDecoder.Decode("", 59303) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2934)) & aa_dam(count).Node_index1 & TextDecoder.Decode("", 63241) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2935)) & TextDecoder.Decode("", 62431))
                    End If
                    d_2So2_top = Return_v_col(aa_dam(count).ConcreteSections(BinaryResources.GetInt(1)), V_ed_bot, tw, h, Fcd, ocr, BinaryResources.GetInt(1) <> 0, workLog, DB)

                    alp_cw = Return_Factor_KD(BarCount, Plast_Res_Of_Node(aa_dam(count).Node_index1), workLog)
                    Dim alp_cw2 As Double
                    alp_cw2 = Return_Factor_K2(alp_cw, workLog)
                    ' Limit = (GetDouble(245) value / gConc) × column Height × (GetDouble(9) value
                    ' + GetDouble(155) value × normalized value from Return_v_col) × fcm / (Fsydd
                    ' × alp_cw2). The limit scales linearly with column height and fcm and
                    ' inversely with Fsydd and alp_cw2: doubling fcm doubles it, and doubling
                    ' Fsydd halves it.
                    Max_longi_1 = ((BinaryResources.GetDouble(245) / aa_od.gConc) * (aa_cai.ConcreteSections(BinaryResources.GetInt(1)).Height) * (BinaryResources.GetDouble(9) + (BinaryResources.GetDouble(155) * d_2So2_top)) * fcm) / (Fsydd * alp_cw2)
                    ' This overwrites any earlier limit for the joint. If two matching beams share
                    ' the node, the value from the later beam remains.
                    Plast_Res_Of_Node(aa_dam(count).Node_index1).Max_bar_diameter = Max_longi_1
                    If IsActive Then
                        workLog.Formulas.Add(TextDecoder.Decode("", 59736) & Max_longi_1 & TextDecoder.Decode("", 57465))
                    End If
                End If

                ' End-node branch: the same computation, stored in Max_longi_2. The match is again
                ' on the beam's Node_index1, so the joint written is the column's end node.
                If aa_dam(count).Node_index1 = aa_cai.Node_index2 Then
                    If IsActive Then
                        workLog.Formulas.Add(TextDecoder.Decode("", 59303) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2934)) & aa_dam(count).Node_index1 & TextDecoder.Decode("", 63241) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2936)) & TextDecoder.Decode("", 62431))
                    End If
                    d_2So2 = Return_v_col(aa_dam(count).ConcreteSections(BinaryResources.GetInt(1)), V_ed_bot, tw, h, Fcd, ocr, BinaryResources.GetInt(1) <> 0, workLog, DB)

                    alp_cw = Return_Factor_KD(BarCount, Plast_Res_Of_Node(aa_dam(count).Node_index1), workLog)
                    Dim alp_cw2 As Double
                    alp_cw2 = Return_Factor_K2(alp_cw, workLog)
                    Max_longi_2 = ((BinaryResources.GetDouble(245) / aa_od.gConc) * (aa_cai.ConcreteSections(BinaryResources.GetInt(1)).Height) * (BinaryResources.GetDouble(9) + (BinaryResources.GetDouble(155) * d_2So2)) * fcm) / (Fsydd * alp_cw2)
                    Plast_Res_Of_Node(aa_dam(count).Node_index1).Max_bar_diameter = Max_longi_2
                    If IsActive Then
                        workLog.Formulas.Add(TextDecoder.Decode("", 62647) & Max_longi_2 & TextDecoder.Decode("", 57465))
                    End If
                End If
                ' Both running limits start at 0 and keep their values across iterations. A branch
                ' that has not matched yet therefore contributes 0 to this minimum. The function
                ' value is reassigned on every pass, so the caller gets the minimum as it stands
                ' after the last beam.
                Return_maximun_bar_diameter_for_Beam = Min(Max_longi_1, Max_longi_2)
                If IsActive Then
                    workLog.Formulas.Add(TextDecoder.Decode("", 63397) & Return_maximun_bar_diameter_for_Beam & TextDecoder.Decode("", 57465))
                End If

            Next

        End Function


        ''' <summary>
        ''' Across sections GetInt(1) to GetInt(3), picks the largest top bar in row GetInt(1) as
        ''' the corner rebar and the largest bottom bar in that row as the side rebar. It then looks
        ''' up rebar entries for the overall largest diameter and for that diameter reduced by the
        ''' GetDouble(82) value. Max_Long_D lets the caller force a larger diameter than any bar
        ''' found in the sections.
        ''' </summary>
        Public Sub Find_maximum_minimum_Rebar_diameter_EC8(ByRef aa_element As SectionXmlHelper.ConcreteElement, ByRef Max_Long_D As Double)

            ' Both diameters are reset to the GetDouble(8) value first. Only bars strictly larger
            ' than that value replace them.
            aa_element.CornerRebar.Diameter = BinaryResources.GetDouble(8)
            aa_element.SideRebar.Diameter = BinaryResources.GetDouble(8)

            For count = BinaryResources.GetInt(1) To BinaryResources.GetInt(3)
                If aa_element.ConcreteSections(count).RStop(BinaryResources.GetInt(1)).Bar.Diameter > aa_element.CornerRebar.Diameter Then
                    ' The whole bar record is taken, not just its diameter, so the corner rebar
                    ' carries the other properties of that bar too.
                    aa_element.CornerRebar = aa_element.ConcreteSections(count).RStop(BinaryResources.GetInt(1)).Bar
                End If
                If aa_element.ConcreteSections(count).RSbot(BinaryResources.GetInt(1)).Bar.Diameter > aa_element.SideRebar.Diameter Then
                    aa_element.SideRebar = aa_element.ConcreteSections(count).RSbot(BinaryResources.GetInt(1)).Bar
                End If
            Next

            Dim DL_D_MAX As Double
            ' DL_D_MAX is the largest of the side, corner and caller-supplied diameters. For
            ' example, bars of 16 and 20 with Max_Long_D 25 give 25.
            DL_D_MAX = Max(aa_element.SideRebar.Diameter, aa_element.CornerRebar.Diameter)
            DL_D_MAX = Max(DL_D_MAX, Max_Long_D)
            Dim DL_D_MIN As Double
            DL_D_MIN = DL_D_MAX - BinaryResources.GetDouble(82)
            aa_element.Rmax = SlabDesign.RebarFromDiameter(CountryLookup.Rebars(), DL_D_MAX)
            aa_element.Rmin = SlabDesign.RebarFromDiameter(CountryLookup.Rebars(), DL_D_MIN)
        End Sub

        Public Function Return_BeamSection_MRD(ByRef aa_gg As SectionXmlHelper.ConcreteElement) As Double

        End Function

        Public Function Return_K_Capacity_design_EC8(ByRef aa_gg As SectionXmlHelper.ConcreteElement) As Double

        End Function
        Public Function Return_a_for_long_cols_EC8(ByRef aa_gg As SectionXmlHelper.ConcreteElement) As Double

        End Function

        ''' <summary>
        ''' Fills Aalpha with one reinforcement ratio per pair of moment components. The normalized
        ''' axial value Nrd is computed once. Normalized moments about z and about y are built from
        ''' Alaph_top_for_Mz and Alaph_top_for_My at the same index, and each pair is read from
        ''' Return_Graph_Omega with the negated axial value. The working arrays are sized from
        ''' Alaph_top_for_Mz, so Alaph_top_for_My and Aalpha need at least as many elements.
        ''' </summary>
        Public Sub Calculate_omega_for_top_and_bot_all_combinations(ByRef aa_section As SectionModule.ConcreteSection, ByRef Aalpha() As Double, ByRef Alaph_top_for_Mz() As Double, ByRef Alaph_top_for_My() As Double, ByRef aa_Pr As Double, ByRef bending_in_L_postive As Boolean, ByRef alpha_top_My As Double, ByRef alpha_top_Mz As Double, ByRef alpha_bot_My As Double, ByRef alpha_bot_Mz As Double, ByRef Work_log As FormulaFormatting.FractionBuilder, ByRef I_node As Integer, ByRef DB As ProjectInfoHelper.ProjectInfo2)
            Dim uBound_Slice As Integer = Aalpha.GetUpperBound(BinaryResources.GetInt(1))
            Dim uBound_Dir_alpha_top As Integer = Alaph_top_for_Mz.GetUpperBound(BinaryResources.GetInt(1))
            Dim count_Slice As Integer
            Dim count_Dir As Integer
            Dim Amyr(uBound_Dir_alpha_top) As Double
            Dim Amzr(uBound_Dir_alpha_top) As Double
            Dim Apur_bot(uBound_Dir_alpha_top) As Double
            Dim Apur_top(uBound_Dir_alpha_top) As Double

            Dim Column_Parameters_Of_Alpha As String
            Dim Nrd As Double
            Dim H As Double = aa_section.WebThickness
            Dim B As Double = aa_section.Height
            Return_D(aa_section)
            Dim B_sent As Double = Return_B_st(aa_section)

            Dim d_2_div_h As Double = Return_d_div_h(aa_section, B, Column_Parameters_Of_Alpha, BinaryResources.GetInt(1) <> 0, Work_log)

            Nrd = Return_v_col(aa_section, aa_Pr, H, B, alpha_bot_Mz, Column_Parameters_Of_Alpha, BinaryResources.GetInt(1) <> 0, Work_log, DB)
            For count_Slice = BinaryResources.GetInt(1) To uBound_Dir_alpha_top
                Amzr(count_Slice) = Return_mmz_col(aa_section, Alaph_top_for_Mz(count_Slice), H, B, alpha_bot_Mz, Column_Parameters_Of_Alpha, BinaryResources.GetInt(1) <> 0, Work_log, DB)
            Next
            For count_Dir = BinaryResources.GetInt(1) To uBound_Dir_alpha_top
                Amyr(count_Dir) = Return_mmy_col(aa_section, Alaph_top_for_My(count_Dir), H, B, alpha_bot_Mz, Column_Parameters_Of_Alpha, BinaryResources.GetInt(1) <> 0, Work_log, DB)

            Next

            ' Pairs are processed in index order. The first failed chart reading sets
            ' bending_in_L_postive and stops the method, so later Aalpha entries keep their
            ' previous values. On full success the flag is left untouched.
            For count_Slice = BinaryResources.GetInt(1) To uBound_Dir_alpha_top
                If Not Return_Graph_Omega(aa_section, I_node, Amyr(count_Slice), Amzr(count_Slice), -Nrd, d_2_div_h, Aalpha(count_Slice),
                                          Column_Parameters_Of_Alpha) Then
                    bending_in_L_postive = BinaryResources.GetInt(1) <> 0
                    Exit Sub
                End If
            Next

        End Sub

        ''' <summary>
        ''' Projects each considered moment onto one axis, sums the projections and splits the sum
        ''' between y and z in the proportion Num0y to Num0z. Msdz is always Num_ratio times Msdy.
        ''' For example, Num0y 30 and Num0z 10 give Num_ratio 3, so Msdz is three times Msdy.
        ''' </summary>
        Public Sub Calc_MSDy_for_each_column(ByRef Num0y As Double, ByRef Num0z As Double, ByRef Msdz As Double, ByRef Msdy As Double, ByRef Considered_Msd() As Double, ByRef Considered_theta() As Double, ByRef aa_plane_Msd As Boolean)

            Dim uBound_Slice As Integer
            Dim count_Slice As Integer
            Dim Num_ratio As Double
            Dim NUm_Mi_SD As Double
            NUm_Mi_SD = BinaryResources.GetDouble(8)
            uBound_Slice = Considered_Msd.GetUpperBound(BinaryResources.GetInt(1))
            ' aa_plane_Msd selects the cosine component of each moment; otherwise the sine
            ' component is used. Math.Cos and Math.Sin take radians, and Considered_theta must be
            ' at least as long as Considered_Msd.
            If aa_plane_Msd Then

                For count_Slice = BinaryResources.GetInt(1) To uBound_Slice

                    NUm_Mi_SD = NUm_Mi_SD + (Considered_Msd(count_Slice) * Cos(Considered_theta(count_Slice)))

                Next

            Else

                For count_Slice = BinaryResources.GetInt(1) To uBound_Slice

                    NUm_Mi_SD = NUm_Mi_SD + (Considered_Msd(count_Slice) * Sin(Considered_theta(count_Slice)))

                Next

            End If
            ' When Num0z equals the GetDouble(8) value, no division is made and the ratio falls
            ' back to the GetDouble(9) value.
            If Num0z <> BinaryResources.GetDouble(8) Then
                Num_ratio = (Num0y / Num0z)
            Else
                Num_ratio = BinaryResources.GetDouble(9)
            End If
            Msdy = (BinaryResources.GetDouble(4) * NUm_Mi_SD) / (Num_ratio + BinaryResources.GetDouble(9))
            Msdz = (Num_ratio * Msdy)

        End Sub

        ''' <summary>
        ''' Returns the design moments at the beam end that meets Selected_node. Without
        ''' aa_for_MsDz_calc, it evaluates the moment envelope of the first or last detailed
        ''' section. With it, it takes the absolute values of Vb and Va from the first or last
        ''' external resistance entry. If Selected_node matches neither node, both outputs keep the
        ''' values passed in. If it matches both, the first Case wins.
        ''' </summary>
        Public Sub Calc_MRDtop_MRDbot_for_each_beam(ByRef aa_beam As SectionXmlHelper.ConcreteElement, ByRef Selected_node As Integer, ByRef MRDtop As Double, ByRef MRDbot As Double, ByRef aa_for_MsDz_calc As Boolean)
            Dim USpanType As Integer = aa_beam.DetailedSections.GetUpperBound(BinaryResources.GetInt(1))
            If Not aa_for_MsDz_calc Then
                Select Case Selected_node
                    Case aa_beam.Node_index1
                        'Return the Mrdtop of the node1 side
                        aa_beam.DetailedSections(BinaryResources.GetInt(1)).DetermineAllowableMomentsFromEnvelope(MRDbot, MRDtop, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0)
                    Case aa_beam.Node_index2

                        aa_beam.DetailedSections(USpanType).DetermineAllowableMomentsFromEnvelope(MRDbot, MRDtop, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0)
                End Select
            Else
                ' The upper bound is taken again from ExternalResistances, because that array's
                ' length does not depend on DetailedSections.
                USpanType = aa_beam.ExternalResistances.GetUpperBound(BinaryResources.GetInt(1))
                Select Case Selected_node
                    Case aa_beam.Node_index1
                        'Return the Mrdtop of the node1 side
                        MRDbot = Math.Abs(aa_beam.ExternalResistances(BinaryResources.GetInt(1)).Vb)
                        MRDtop = Math.Abs(aa_beam.ExternalResistances(BinaryResources.GetInt(1)).Va)

                    Case aa_beam.Node_index2

                        MRDbot = Math.Abs(aa_beam.ExternalResistances(USpanType).Vb)
                        MRDtop = Math.Abs(aa_beam.ExternalResistances(USpanType).Va)

                End Select
            End If
        End Sub

    End Class
End Module
