Partial Module ShearDesign

    Partial Public Class ShearCalculator


        ''' <summary>
        ''' Designs the stirrups of column n1. The steps are: clear height, then critical length,
        ''' then end design shears, then a confinement spacing Sv from a quadratic, then rule
        ''' limits, then a load-based spacing, then the stored minima, drawing offsets and bar
        ''' positions. The sub returns early, storing nothing, when the quadratic has no usable
        ''' positive root.
        ''' </summary>
        Public Sub Calculate_Shear_Reinforcement_for_One_Column_EC8(ByRef Lines() As SectionXmlHelper.ConcreteElement, ByRef n1 As Integer, ByRef n_b_sorted() As SectionXmlHelper.ConcreteElement, ByRef Check_l_u_H As Boolean, ByRef Mater As ConcreteCodeDefaults.ConcreteCode, ByRef Utot As ProjectInfoHelper.ProjectInfo2, ByRef NC_DC As Boolean, ByRef r As FormulaFormatting.FractionBuilder, ByRef n_Col_Flan As MaterialRoutines.Material(), ByRef n_Col_Web As MaterialRoutines.Material(), ByRef u As ProjectInfoHelper.ProjectInfo2, ByRef Enot As CountryLookup.ProjectModel)
            Dim txt As String
            Dim txt1 As String
            Dim tS_fl As Double, tS_w As Double, tq_D As Double, tq_h As Double, Fyd_steel As Double, Hclear As Double
            Dim fi0 As Double = BinaryResources.GetDouble(8), fi1 As Double = BinaryResources.GetDouble(8)
            Dim Column_small_side As Double, tNode_start As Double
            Dim q_RD_Start As Double
            Dim phi2_Informative As Double
            Dim x0 As Double, y1 As Double, r7 As Double, w_ratio As Double
            Dim d_col As Double
            Dim Nodeall As Double
            Dim s_L As Double, e_L As Double, e_syd As Double, bm As Double
            Dim a_w_req As Double, Lw As Double, Atemp2 As Double, Atemp1 As Double, sq As Double, x1 As Double, x2 As Double, Sc As Double, Smax As Double, Sv As Double, Sd_col As Double
            Dim Sh_req As Double, pw_req As Double, Vmax As Double
            Dim babi As Double
            Dim ph0 As Double, td As Double

            ' q_RD_Start is only used later as an argument to Return_pw.
            q_RD_Start = Return_Z(Lines(n1), BinaryResources.GetInt(1), txt, Utot, r)

            ' phi2_Informative depends on BarCount and is only passed into
            ' Column_Shear_Capacity_Design.
            Select Case BarCount
                Case 0 To BinaryResources.GetInt(0)
                    phi2_Informative = BinaryResources.GetDouble(102)
                Case BinaryResources.GetInt(3)
                    phi2_Informative = BinaryResources.GetDouble(4)
            End Select

            ' d_col is later used as the numerator of the load-based spacing and in the
            ' confinement parameter Atemp2.
            d_col = Return_Asw(Lines(n1).ConcreteSections(BinaryResources.GetInt(1)), txt, Utot, r)

            ' Fyd_steel and tS_w come from identical calls, so they hold the same value.
            tS_fl = Return_Fcd(Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).ConcreteStrength, Mater.gConc, Mater.TensionStrength, Mater.ShearLimit)
            Fyd_steel = Return_Fyd(Mater, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).SteelYieldStrength, Mater.gSteel, Utot)
            tS_w = Return_Fyd(Mater, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).SteelYieldStrength, Mater.gSteel, Utot)

            'Clear distance between two RC columns
            Hclear = Return_Hclear(Lines(n1), n_b_sorted, u)

            r.Formulas.Add("")
            r.Formulas.Add(TextDecoder.Decode("", 60167) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2948)) & Lines(n1).Label & ":")
            r.Formulas.Add("")
            'Critical Length (Lcrit) EC8 
            Lines(n1).Lcrit_Start = Return_Column_Lctit_EC8(Lines(n1), Hclear, u)
            ' Both ends of the column get the same critical length.
            Lines(n1).Lcrit_End = Lines(n1).Lcrit_Start

            ' For sections whose Type matches a stored code, both side values are derived from
            ' Height. Otherwise, the rounded Rotation decides which of WebThickness and Height is
            ' treated as the small side.
            If Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).Type = BinaryResources.GetInt(IndexFifteen) Then
                Column_small_side = Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).Height / BinaryResources.GetDouble(DepthDivisor)
                tNode_start = Column_small_side
            Else
                If Math.Round(Lines(n1).Rotation, BinaryResources.GetInt(IndexFifteen)) = BinaryResources.GetDouble(8) Then
                    Column_small_side = Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).WebThickness
                    tNode_start = Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).Height
                Else
                    Column_small_side = Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).Height
                    tNode_start = Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).WebThickness
                End If
            End If

            If IsActive Then
                r.Formulas.Add(TextDecoder.Decode("", 60167) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2942)) & ":")
            End If
            'Designshear
            Column_Shear_Capacity_Design(Lines, n_b_sorted, n1, fi0, fi1, Hclear, phi2_Informative, Mater, NC_DC, n_Col_Flan, n_Col_Web, u, Enot)

            If IsActive Then
                r.Formulas.Add("            " & "1.0*Ved,Column ,0=" & Math.Round(fi0, BinaryResources.GetInt(2)) & " " & u.Material & "")
                r.Formulas.Add("            " & "1.0*Ved,Column ,1=" & Math.Round(fi1, BinaryResources.GetInt(2)) & " " & u.Material & "")
            End If

            ' Each end shear is compared with the analysis load at TopLoads index GetInt(1). babi
            ' uses odj and bm uses c, keeping the larger magnitude.
            babi = Math.Max(Math.Abs(fi0), Math.Abs(Lines(n1).TopLoads(BinaryResources.GetInt(1)).odj))
            bm = Math.Max(Math.Abs(fi1), Math.Abs(Lines(n1).TopLoads(BinaryResources.GetInt(1)).c))
            Dim Check_support_direct As Boolean
            ' Check_support_direct is only written to the report; nothing below reads it.
            Select Case BarCount
                Case 0 To BinaryResources.GetInt(0)
                    If Lines(n1).Node_index2 = BinaryResources.GetInt(1) Or Lines(n1).Node_index2 = BinaryResources.GetInt(0) Then
                        Check_support_direct = CBool(BinaryResources.GetInt(0))
                    Else
                        Check_support_direct = CBool(BinaryResources.GetInt(1))
                    End If
                Case BinaryResources.GetInt(3)
                    If Lines(n1).Node_index2 = BinaryResources.GetInt(1) Or Lines(n1).Node_index2 = BinaryResources.GetInt(0) Then
                        Check_support_direct = CBool(BinaryResources.GetInt(0))
                    Else
                        Check_support_direct = CBool(BinaryResources.GetInt(0))
                    End If
            End Select

            If IsActive Then
                r.Formulas.Add(TextDecoder.Decode("", 60167) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2949)) & Check_support_direct & "")
            End If

            ' Of the spectrum outputs, only td is used further down, through Return_mf_EC8.
            Calculate_TB_TC_TD_S_Spectrum_parameters(DisplayMode, SpectrumB, ph0, td, tq_h, tq_D)

            s_L = Return_mf_EC8(td)
            ' Tnode_start and Column_small_side are passed in swapped order. Return_vd_col_EC8
            ' only multiplies them, so the result is the same.
            e_L = Return_vd_col_EC8(Lines(n1), tNode_start, Column_small_side, tS_fl, u)
            e_syd = Return_esyd_EC8(Fyd_steel, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).ElasticModulus)
            ' Lw and sq are confined lengths along the long and the small side. Each subtracts
            ' cover coordinates and stirrup diameters from that side.
            Lw = Return_Section_Length_in_stirrups(Lines(n1), tNode_start, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).RSbot(BinaryResources.GetInt(1)).CentreCoord, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).ShearRebar.Diameter, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).N_stirrup_legs)
            sq = Return_Section_Length_in_stirrups(Lines(n1), Column_small_side, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).RSleft(BinaryResources.GetInt(1)).CentreCoord, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).ShearRebar.Diameter, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).N_stirrup_legs)
            a_w_req = Return_a_w_required_EC8(s_L, e_L, e_syd, Column_small_side, sq)
            Dim y As Double = Return_L_wd(Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).N_stirrup_legs, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).N_stirrup_legs, sq, Lw)
            Atemp2 = Return_temp_A2_parameter_Shear_EC8(Lines(n1), y, d_col, Fyd_steel, sq, Lw, tS_fl)
            Atemp1 = Return_Temp_A1_parameter_shear_EC8(sq, Lw, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).N_stirrup_legs, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).N_stirrup_legs)
            ' w_ratio divides the required confinement value by the product of the two shape
            ' parameters.
            w_ratio = a_w_req / (Atemp1 * Atemp2)
            x0 = BinaryResources.GetDouble(9)
            ' These three values are the quadratic coefficients handed to
            ' GeometryHelpers.Solve_Quadratic. Both y1 and r7 scale with Lw · sq.
            y1 = -(BinaryResources.GetDouble(IndexFifteen) * Lw * sq * w_ratio + BinaryResources.GetDouble(DepthDivisor) * sq + BinaryResources.GetDouble(DepthDivisor) * Lw)
            r7 = BinaryResources.GetDouble(IndexFifteen) * Lw * sq

            ' The smallest positive root wins. Roots 120 and 400 give 120; roots 120 and -30 also
            ' give 120. With no positive root, or no solution, the sub exits and nothing is
            ' stored.
            If GeometryHelpers.Solve_Quadratic(x1, x2, x0, y1, r7) Then
                If x1 > BinaryResources.GetDouble(8) And x2 > BinaryResources.GetDouble(8) Then
                    Sv = Math.Min(x1, x2)
                ElseIf x1 > BinaryResources.GetDouble(8) And x2 <= BinaryResources.GetDouble(8) Then
                    Sv = x1
                ElseIf x1 <= BinaryResources.GetDouble(8) And x2 > BinaryResources.GetDouble(8) Then
                    Sv = x2
                Else
                    Exit Sub
                End If
                Sv = Math.Round(Sv, BinaryResources.GetInt(1))
            Else
                Exit Sub
            End If

            ' Argument order matters here. Sc receives the callee's Sd, which does not depend on
            ' BarCount. Smax receives the callee's Sc, which does depend on BarCount.
            Calc_Smax_Column_EC8(Lines(n1), Sc, Smax, sq, Lw, u)

            txt1 = TextDecoder.Decode("", 60167) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2945)) & Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).ShearRebar.Name & TextDecoder.Decode("", 62562) & Smax * BinaryResources.GetDouble(85) & " mm"
            r.Formulas.Add(txt1)
            txt1 = TextDecoder.Decode("", 60167) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2946)) & Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).ShearRebar.Name & TextDecoder.Decode("", 62562) & Sc * BinaryResources.GetDouble(85) & " mm"
            r.Formulas.Add(txt1)
            Vmax = Math.Max(Math.Abs(babi), Math.Abs(bm))
            ' Hclear in the callee receives Vmax, so the shear drives the calculation. pw_req and
            ' Sh_req come back as the required ratio and the raw spacing.
            Calc_Req_shear_reinf_col_from_loads_EC8(Lines(n1), BinaryResources.GetDouble(8), pw_req, Vmax, Sh_req, tNode_start, Column_small_side, Mater, d_col, Utot, tS_w, txt, r)
            Sh_req = Int(Sh_req)
            ' x1 = min(Sv, Sh_req, Sc) becomes ShearSpacingHorizontal, and x2 = min(Sv, Sh_req,
            ' Smax) becomes Sh_crit. For example, Sv = 140, Sh_req = 180, Sc = 100 and Smax = 200
            ' give 100 and 140.
            x1 = Math.Min(Sv, Sh_req)
            x1 = Math.Min(x1, Sc)
            x2 = Math.Min(Sv, Sh_req)
            x2 = Math.Min(x2, Smax)
            ' Both column sections get the same pair of spacings.
            Lines(n1).ConcreteSections(BinaryResources.GetInt(0)).ShearSpacingHorizontal = x1
            Lines(n1).ConcreteSections(BinaryResources.GetInt(0)).Sh_crit = x2
            Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).ShearSpacingHorizontal = x1
            Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).Sh_crit = x2
            If IsActive Then
                txt1 = TextDecoder.Decode("", 60167) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2865)) & Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).ShearRebar.Name & TextDecoder.Decode("", 62562) & Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).Sh_crit & " mm"
                r.Formulas.Add(txt1)
            End If

            ' The provided ratio is reported twice, once at the critical spacing and once at the
            ' normal spacing. It is scaled by stored factor 88.
            Sd_col = Return_pw(Lines(n1).ConcreteSections(BinaryResources.GetInt(1)), d_col, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).Sh_crit, Column_small_side, q_RD_Start, txt, Utot, r)
            If IsActive Then
                r.Formulas.Add(TextDecoder.Decode("", 60167) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2947)) & Math.Round(Sd_col * BinaryResources.GetDouble(88), BinaryResources.GetInt(3)) & " cm2/m")
            End If

            If IsActive Then
                txt1 = TextDecoder.Decode("", 60167) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2866)) & Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).ShearRebar.Name & TextDecoder.Decode("", 62562) & Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).ShearSpacingHorizontal * BinaryResources.GetDouble(85) & " mm"
                r.Formulas.Add(txt1)
            End If

            Sd_col = Return_pw(Lines(n1).ConcreteSections(BinaryResources.GetInt(1)), d_col, Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).ShearSpacingHorizontal, Column_small_side, q_RD_Start, txt, Utot, r)
            If IsActive Then
                r.Formulas.Add(TextDecoder.Decode("", 60167) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2947)) & Math.Round(Sd_col * BinaryResources.GetDouble(88), BinaryResources.GetInt(3)) & " cm2/m")
            End If

            ' The integer spacing fields are truncated copies of the Double spacings just stored.
            Lines(n1).ConcreteSections(BinaryResources.GetInt(0)).Shear_Spacing = Int(Lines(n1).ConcreteSections(BinaryResources.GetInt(0)).ShearSpacingHorizontal)
            Lines(n1).ConcreteSections(BinaryResources.GetInt(0)).Shear_Spacing_Critical = Int(Lines(n1).ConcreteSections(BinaryResources.GetInt(0)).Sh_crit)
            Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).Shear_Spacing = Int(Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).ShearSpacingHorizontal)
            Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).Shear_Spacing_Critical = Int(Lines(n1).ConcreteSections(BinaryResources.GetInt(1)).Sh_crit)

            'define spacing value for columns
            Lines(n1).SpacingValue = Lines(n1).ConcreteSections(BinaryResources.GetInt(0)).ShearSpacingHorizontal
            'define starting and end transverse reinforcements
            Define_Reinf_Drawing_Lengths_for_Column(Lines(n1), n_b_sorted, u)

            ' fi0 and fi1 are reused as lengths. fi0 is the critical length, and fi1 is what
            ' remains of the column after the critical zones, offsets and first-bar distances are
            ' removed.
            Nodeall = Lines(n1).Length
            fi0 = Lines(n1).Lcrit_Start
            fi1 = Nodeall - BinaryResources.GetDouble(DepthDivisor) * fi0 - Lines(n1).L_offser_Start - Lines(n1).L_offset_End - Lines(n1).L_first_bar_End - Lines(n1).L_first_bar_Start

            Calculate_shear_reinf_possition_table_columns(Lines(n1), Nodeall, fi0, fi1, u)

            Exit Sub

        End Sub

        ''' <summary>
        ''' Finds the tallest section height among the elements in Lines that share the column's
        ''' Node_index2 at either end. It then sets the end offset to that height times Span, minus
        ''' L_first_bar_End. When the count check fails, Hmax keeps the Double default of 0.
        ''' </summary>
        Public Sub Define_Reinf_Drawing_Lengths_for_Column(ByRef l As SectionXmlHelper.ConcreteElement, ByRef Lines() As SectionXmlHelper.ConcreteElement, ByRef u As ProjectInfoHelper.ProjectInfo2)
            Dim i As Integer
            Dim Hmax As Double
            Dim H_list() As Double
            Dim j As Integer
            Dim n As Integer = -1
            For i = BinaryResources.GetInt(1) To Lines.GetUpperBound(BinaryResources.GetInt(1))
                If l.Node_index2 = Lines(i).Node_index1 Or l.Node_index2 = Lines(i).Node_index2 Then
                    n = n + BinaryResources.GetInt(0)
                    ReDim Preserve H_list(n)
                    H_list(n) = Lines(i).ConcreteSections(BinaryResources.GetInt(1)).Height
                End If
            Next
            If n >= BinaryResources.GetInt(1) Then
                Hmax = H_list(BinaryResources.GetInt(1))
                For j = BinaryResources.GetInt(1) To n
                    If H_list(j) > Hmax Then
                        Hmax = H_list(j)
                    End If
                Next
            End If
            l.L_offser_Start = BinaryResources.GetDouble(8)
            l.L_offset_End = Hmax * u.Span - l.L_first_bar_End
        End Sub

        ''' <summary>
        ''' Fills l.Offsets with cumulative stirrup positions in three zones: start critical,
        ''' middle, and end. Each zone's length is split into equal steps. The start zone uses
        ''' section GetInt(1) Sh_crit and L_offser_Start; the middle uses SpacingValue; the end uses
        ''' section GetInt(0) Sh_crit and L_offset_End.
        ''' </summary>
        Public Sub Calculate_shear_reinf_possition_table_columns(ByRef l As SectionXmlHelper.ConcreteElement, ByRef L_total As Double, ByRef Lcr_total As Double, ByRef Lo_total As Double, ByRef u As ProjectInfoHelper.ProjectInfo2)
            Dim i As Integer, j As Integer, er As Integer, s As Integer, wi As Integer
            Dim Lcr_start As Double
            Dim Lo_inter As Double
            Dim step1 As Double
            Dim y1 As Double = l.ConcreteSections(BinaryResources.GetInt(1)).Sh_crit * u.Span
            ' i, j and s are bar counts. Each is a truncated length-to-spacing ratio plus a stored
            ' increment. A zero spacing would make the division infinite.
            i = Int((Lcr_total + l.L_offser_Start) / y1) + BinaryResources.GetDouble(DepthDivisor)
            If i > BinaryResources.GetInt(1) Then
                Lcr_start = (Lcr_total + l.L_offser_Start) / (i - BinaryResources.GetInt(0))
            Else
                Lcr_start = BinaryResources.GetDouble(8)
            End If
            Dim y2 As Double = l.ConcreteSections(BinaryResources.GetInt(0)).Sh_crit * u.Span
            s = Int((Lcr_total + l.L_offset_End) / y2) + BinaryResources.GetDouble(9)
            step1 = (Lcr_total + l.L_offset_End) / s

            Dim y0 As Double = l.SpacingValue * u.Span
            j = Int(Lo_total / y0) + BinaryResources.GetDouble(9)
            ' Lo_inter divides the middle length evenly; for example, 2000 over j = 14 gives about
            ' 142.9.
            Lo_inter = Lo_total / j
            er = i + j + s - BinaryResources.GetInt(0)
            ' Offsets is resized to er + 1 entries. It starts at L_first_bar_Start, and each later
            ' entry adds its zone's step to the previous one.
            ReDim l.Offsets(er)
            l.Offsets(BinaryResources.GetInt(1)) = l.L_first_bar_Start
            For wi = BinaryResources.GetInt(0) To i - BinaryResources.GetInt(0)
                l.Offsets(wi) = l.Offsets(wi - BinaryResources.GetInt(0)) + Lcr_start
            Next
            For wi = i To i + j - BinaryResources.GetInt(0)
                l.Offsets(wi) = l.Offsets(wi - BinaryResources.GetInt(0)) + Lo_inter
            Next
            For wi = i + j To er
                l.Offsets(wi) = l.Offsets(wi - BinaryResources.GetInt(0)) + step1
            Next

        End Sub
        ''' <summary>
        ''' Computes the load-based ratio through the beam formula, then the spacing. NodeEnd
        ''' returns the ratio and tSimax returns the unrounded spacing. The Double node_start is
        ''' used as the section index for Alpha and the stirrup name. Shnow is only the whole-number
        ''' value shown in the report.
        ''' </summary>
        Public Sub Calc_Req_shear_reinf_col_from_loads_EC8(ByRef l As SectionXmlHelper.ConcreteElement, ByRef node_start As Double, ByRef NodeEnd As Double, ByRef Hclear As Double, ByRef tSimax As Double, ByRef tNode_start As Double, ByRef tColumn_small_side As Double, ByRef Mater As ConcreteCodeDefaults.ConcreteCode, ByRef d As Double, ByRef u As ProjectInfoHelper.ProjectInfo2, ByRef Fyd_steel_w As Double, ByRef txt As String, ByRef r As FormulaFormatting.FractionBuilder)
            Dim x3 As Double
            Dim Shnow As Double
            Dim msg As String
            x3 = tNode_start
            NodeEnd = Return_pw_req_beam_EC8(Hclear, l, tColumn_small_side, x3, Fyd_steel_w, Mater, r, u)
            tSimax = Return_sw_calc_EC8(d, NodeEnd, tColumn_small_side, l.ConcreteSections(node_start).Alpha)
            If IsActive Then
                Shnow = Int(tSimax)
                r.Formulas.Add("            " & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2859)) & TextDecoder.Decode("", 63562) & Math.Round(tSimax, BinaryResources.GetInt(2)) & " <= ")
                msg = "            " & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2860)) & l.ConcreteSections(node_start).ShearRebar.Name & "  o " & Shnow & " mm "
                r.Formulas.Add(msg)
            End If

        End Sub
        ''' <summary>
        ''' q is the smaller confined length. Sc follows BarCount; for any other BarCount, the
        ''' caller's value is only truncated. Sd is the minimum of a bar-diameter term, q and a
        ''' unit-converted fixed length. Both end up truncated to whole numbers.
        ''' </summary>
        Public Sub Calc_Smax_Column_EC8(ByRef l As SectionXmlHelper.ConcreteElement, ByRef Sd As Double, ByRef Sc As Double, ByRef tColumn_small_side As Double, ByRef tNode_start As Double, ByRef u As ProjectInfoHelper.ProjectInfo2)
            Dim d As Double
            Dim q As Double = Math.Min(tColumn_small_side, tNode_start)
            Dim Look_enot As Double
            d = l.ConcreteSections(BinaryResources.GetInt(1)).RSbot(BinaryResources.GetInt(1)).Bar.Diameter
            Look_enot = UnitConversions.MaterialTable(BinaryResources.GetInt(0)).D / UnitConversions.MaterialTable(u.UnitSystem - BinaryResources.GetInt(0)).D
            Select Case BarCount
                Case 0 To BinaryResources.GetInt(0)
                    Sc = Math.Min(BinaryResources.GetDouble(93) * d, q / BinaryResources.GetDouble(DepthDivisor))
                    Sc = Math.Min(Sc, BinaryResources.GetDouble(1875) * Look_enot)
                Case BinaryResources.GetInt(3)
                    Sc = Math.Min(BinaryResources.GetDouble(92) * d, q / BinaryResources.GetDouble(43))
                    Sc = Math.Min(Sc, BinaryResources.GetDouble(494) * Look_enot)
            End Select
            Sd = Math.Min(BinaryResources.GetDouble(97) * d, q)
            Sd = Math.Min(Sd, BinaryResources.GetDouble(359) * Look_enot)
            Sd = Int(Sd)
            Sc = Int(Sc)

        End Sub
        ''' <summary>
        ''' VB evaluates s1 / (n1 - k) * w1 left to right, as (s1 / (n1 - k)) · w1. The column
        ''' routine passes N_stirrup_legs for both n1 and n2, so both terms are equal.
        ''' </summary>
        Public Function Return_Temp_A1_parameter_shear_EC8(ByRef s1 As Double, ByRef w1 As Double, ByRef n1 As Double, ByRef n2 As Double) As Double
            Return (BinaryResources.GetDouble(9) - (s1 / (n1 - BinaryResources.GetDouble(9)) * w1 + w1 / (n2 - BinaryResources.GetDouble(9)) * s1) / BinaryResources.GetDouble(43))
        End Function
        Public Function Return_temp_A2_parameter_Shear_EC8(ByRef l As SectionXmlHelper.ConcreteElement, ByRef y As Double, ByRef d_col As Double, ByRef tS_w As Double, ByRef sq As Double, ByRef Lw As Double, ByRef tS_fl As Double) As Double
            If l.ConcreteSections(BinaryResources.GetInt(1)).Type = BinaryResources.GetInt(IndexFifteen) Then
                ' For the matching section Type, the denominator carries stored factor 10 as well.
                Return (y * d_col * tS_w / (sq * Lw * BinaryResources.GetDouble(10) * tS_fl))
            Else
                Return (y * d_col * tS_w / (sq * Lw * tS_fl))
            End If
        End Function
        ''' <summary>
        ''' With 4 legs on each side, si = 300 and wi = 400, the result is 4·300 + 4·400 = 2800.
        ''' </summary>
        Public Function Return_L_wd(ByRef n1 As Double, ByRef n2 As Double, ByRef si As Double, ByRef wi As Double) As Double
            Return (n1 * si + n2 * wi)
        End Function

        Public Function Return_a_w_required_EC8(ByRef s_L As Double, ByRef e_L As Double, ByRef bm As Double, ByRef Column_small_side As Double, ByRef sq As Double) As Double
            ' The caller passes e_syd in bm. The result is linear in s_L · e_L · bm · side / sq,
            ' minus a stored constant.
            Return (BinaryResources.GetDouble(195) * s_L * e_L * bm * Column_small_side / sq - BinaryResources.GetDouble(133))
        End Function

        Public Function Return_Section_Length_in_stirrups(ByRef l As SectionXmlHelper.ConcreteElement, ByRef tNode_start As Double, ByRef dcr As Double, ByRef d As Double, ByRef tN_stir_dir As Int32) As Double
            If l.ConcreteSections(BinaryResources.GetInt(1)).Type = BinaryResources.GetInt(IndexFifteen) Then
                ' The matching Type removes one cover coordinate and one diameter. Other types
                ' remove DepthDivisor times each. tN_stir_dir does not affect the result.
                Return (tNode_start - dcr - d)
            Else
                Return (tNode_start - BinaryResources.GetDouble(DepthDivisor) * dcr - BinaryResources.GetDouble(DepthDivisor) * d)
            End If
        End Function
        Public Function Return_vd_col_EC8(ByRef l As SectionXmlHelper.ConcreteElement, ByRef Column_small_side As Double, ByRef tNode_start As Double, ByRef tS_fl As Double, ByRef u As ProjectInfoHelper.ProjectInfo2) As Double
            If l.ConcreteSections(BinaryResources.GetInt(1)).Type = BinaryResources.GetInt(IndexFifteen) Then
                ' Normalised axial load: |N| / (side · side · fcd · Ratio). Because the two sides
                ' are only multiplied, their order is irrelevant.
                Return Math.Abs(l.TopLoads(BinaryResources.GetInt(1)).N / (Column_small_side * tNode_start * BinaryResources.GetDouble(10) * tS_fl * u.Ratio))
            Else
                Return (Math.Abs(l.TopLoads(BinaryResources.GetInt(1)).N / (Column_small_side * tNode_start * tS_fl * u.Ratio)))
            End If
        End Function

        Public Function Return_mf_EC8(ByRef s_y As Double) As Double
            If s_y > Depth2 Then
                ' Piecewise in s_y around Depth2. Above Depth2 the term grows linearly with s_y /
                ' Depth2; otherwise it is a constant based on Depth.
                Return (BinaryResources.GetDouble(9) + (BinaryResources.GetDouble(DepthDivisor) * Depth - BinaryResources.GetDouble(9)) * s_y / Depth2)
            Else
                Return (BinaryResources.GetDouble(DepthDivisor) * Depth - BinaryResources.GetDouble(9))
            End If
        End Function
        Public Function Return_esyd_EC8(ByRef tS_w As Double, ByRef E As Double) As Double
            ' For example, 434.8 / 200000 gives a yield strain of about 0.00217.
            Return (tS_w / E)
        End Function
        Public Function Return_Column_Lctit_EC8(ByRef l As SectionXmlHelper.ConcreteElement, ByRef Hclear As Double, ByRef u As ProjectInfoHelper.ProjectInfo2) As Double
            Dim tS_fl As Double, s_L As Double, q As Double
            ' The fixed minimum length depends on the unit system. For UnitSystem equal to
            ' GetInt(0), it is rounded to GetInt(2) digits.
            If u.UnitSystem = BinaryResources.GetInt(0) Then
                tS_fl = Math.Round(BinaryResources.GetDouble(1876), BinaryResources.GetInt(2))
                s_L = Math.Round(BinaryResources.GetDouble(1877), BinaryResources.GetInt(2))
            Else
                tS_fl = BinaryResources.GetDouble(IndexTwentyThree)
                s_L = BinaryResources.GetDouble(111)
            End If

            ' The critical length is the largest of the section dimensions times Span (scaled for
            ' one branch), the fixed minimum and Hclear over a stored divisor. For a BarCount
            ' outside both cases, q keeps its default of 0, so 0 is returned.
            Select Case BarCount
                Case 0 To BinaryResources.GetInt(0)
                    q = Math.Max(l.ConcreteSections(BinaryResources.GetInt(1)).Height * u.Span, l.ConcreteSections(BinaryResources.GetInt(1)).WebThickness * u.Span)
                    q = Math.Max(q, tS_fl)
                    q = Math.Max(q, Hclear / BinaryResources.GetDouble(60))
                Case BinaryResources.GetInt(3)

                    q = Math.Max(BinaryResources.GetDouble(83) * l.ConcreteSections(BinaryResources.GetInt(1)).Height * u.Span, BinaryResources.GetDouble(83) * l.ConcreteSections(BinaryResources.GetInt(1)).WebThickness * u.Span)
                    q = Math.Max(q, s_L)
                    q = Math.Max(q, Hclear / BinaryResources.GetDouble(60))

            End Select


            Return Math.Round(q, BinaryResources.GetInt(2))

        End Function


    End Class
End Module
