Partial Module ShearDesign
    Partial Public Class ShearCalculator


        ''' <summary>
        ''' Designs the stirrups of beam section m. Every argument is ByRef, so pw_req, pw, Sw,
        ''' f_zat, Sw_max, Sw_prev, QCA and, for the special section, Vdes are written back to the
        ''' caller. The special section is the one whose index equals stored value 9. For it, Vdes
        ''' is rebuilt here from the two end shears; for every other section, the caller's Vdes is
        ''' used unchanged.
        ''' </summary>
        Public Sub Calc_shear_reinf_beam_one_section_EC8(ByRef Rv As SectionXmlHelper.ConcreteElement, ByRef m As Double, ByRef pw_req As Double, ByRef pw As Double, ByRef Vdes As Double, ByRef Sw As Double, ByRef L_cr As Double, ByRef Hclear As Double, ByRef f1 As ConcreteCodeDefaults.ConcreteCode, ByRef f_zat As Double, ByRef fi_w As Double, ByRef Sw_max As Double, ByRef Sw_prev As Double, ByRef Rebar_dist As Double, ByRef BeamSW As ProjectInfoHelper.ProjectInfo2, ByRef fp As Double, ByRef QCA As String, ByRef L_clear As Double, ByRef StahovatELCN As FormulaFormatting.FractionBuilder)

            ' V1 and V2 are the shear sampled from each end of the beam. Ls is the sampling
            ' distance, derived from L_cr.
            Dim V1, V2, Ls As Double


            ' zjisteni posouvajici sily pro dany prurez
            If m = BinaryResources.GetDouble(9) Then
                ' Ls is L_cr scaled by the project Span factor and by a stored multiplier.
                Ls = BinaryResources.GetDouble(DepthDivisor) * L_cr * BeamSW.Span ' v kolik vzdalenosti od predepsaneho prurezu budu uvazovat posouvajici sily viz. eurokod
                ' The two calls swap loads 0 and 2, so each end is tried once as the near end.
                ' Vdes keeps the larger of the two results.
                V1 = Return_V_in_Lcrit_distance_from_shear_diagram(Rv.BottomLoads(0).c, Rv.BottomLoads(2).c, Ls, L_clear)
                V2 = Return_V_in_Lcrit_distance_from_shear_diagram(Rv.BottomLoads(2).c, Rv.BottomLoads(0).c, Ls, L_clear)
                Vdes = Math.Max(V1, V2)
            End If

            ' vypocet potrebneho prureznu plochy stremenu
            pw_req = Return_pw_req_beam_EC8(Vdes, Rv, Hclear, L_cr, fp, f1, StahovatELCN, BeamSW)

            ' vypocet pozadovane vzdalenosti stremenu
            Sw = Return_sw_calc_EC8(fi_w, pw_req, Hclear, Rv.ConcreteSections(m).Alpha)
            ' Report text is built only when IsActive is true. The spacing is first shown
            ' unrounded, rounded to 3 digits, then as the whole number f_zat.
            Dim strese As String
            If IsActive = True Then
                f_zat = Int(Sw)
                StahovatELCN.Formulas.Add(TextDecoder.Decode("", 57857) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2859)) & TextDecoder.Decode("", 57466) & Math.Round(Sw, 3) & TextDecoder.Decode("", 59768))

                strese = TextDecoder.Decode("", 57857) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2860)) & Rv.ConcreteSections(m).ShearRebar.Name & TextDecoder.Decode("", 59965) & f_zat & TextDecoder.Decode("", 61357)
                StahovatELCN.Formulas.Add(strese)
            End If

            ' Sections other than the special one get rule-based limits from the minimum-spacing
            ' routine. That routine's m parameter is an Integer, so the Double m is converted on
            ' the way in and copied back on return.
            If m <> BinaryResources.GetDouble(9) Then

                Call Minimum_shear_reinf_String_and_value_Beams_EC8(Rv, m, Sw_max, Sw_prev, fi_w, Rebar_dist, QCA, BeamSW)
                ' Each stored spacing is the smaller of the load-derived spacing and a rule limit.
                ' For example, f_zat = 180, Sw_prev = 150 and Sw_max = 225 give Sv_crit = 150 and
                ' ShearSpacingVertical = 180.
                Rv.ConcreteSections(m).Sv_crit = Math.Min(f_zat, Sw_prev)
                Rv.ConcreteSections(m).ShearSpacingVertical = Math.Min(f_zat, Sw_max)
                If IsActive = True Then
                    Dim text As String = TextDecoder.Decode("", 57857) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2945)) & Rv.ConcreteSections(m).ShearRebar.Name & TextDecoder.Decode("", 59965) & Rv.ConcreteSections(m).Sv_crit * BinaryResources.GetDouble(85) & TextDecoder.Decode("", 62296)
                    StahovatELCN.Formulas.Add(text)
                    text = TextDecoder.Decode("", 57857) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2946)) & Rv.ConcreteSections(m).ShearRebar.Name & TextDecoder.Decode("", 59965) & Rv.ConcreteSections(m).ShearSpacingVertical * BinaryResources.GetDouble(85) & TextDecoder.Decode("", 62296)
                    StahovatELCN.Formulas.Add(text)
                End If


            Else
                Dim prut_Sv_min As Double
                ' The special section is capped by the smaller ShearSpacingVertical of sections 0
                ' and 2. Those two sections must therefore be designed before this one, or their
                ' old values are used.
                prut_Sv_min = Math.Min(Rv.ConcreteSections(0).ShearSpacingVertical, Rv.ConcreteSections(2).ShearSpacingVertical)
                Rv.ConcreteSections(m).ShearSpacingVertical = Math.Min(f_zat, prut_Sv_min)

            End If

            ' The spacing that is reported and passed to Return_pw depends on the section.
            ' Non-special sections use Sv_crit; the special section uses ShearSpacingVertical.
            If m <> BinaryResources.GetDouble(9) Then
                If IsActive = True Then
                    Dim text As String = TextDecoder.Decode("", 57857) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2867)) & Rv.ConcreteSections(m).ShearRebar.Name & TextDecoder.Decode("", 59965) & Rv.ConcreteSections(m).Sv_crit * BinaryResources.GetDouble(85) & TextDecoder.Decode("", 62296)
                    StahovatELCN.Formulas.Add(text)
                End If
                ' Return_pw turns the chosen spacing back into a provided ratio, which is reported
                ' rounded to 4 digits.
                pw = Return_pw(Rv.ConcreteSections(m), fi_w, Rv.ConcreteSections(m).Sv_crit, Hclear, Rebar_dist, QCA, BeamSW, StahovatELCN)
                If IsActive = True Then
                    StahovatELCN.Formulas.Add(TextDecoder.Decode("", 57857) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2947)) & Math.Round(pw, 4) & TextDecoder.Decode("", 61357))
                End If
            Else
                If IsActive = True Then
                    Dim text As String = TextDecoder.Decode("", 57857) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2867)) & Rv.ConcreteSections(m).ShearRebar.Name & TextDecoder.Decode("", 59965) & Rv.ConcreteSections(m).ShearSpacingVertical * BinaryResources.GetDouble(85) & TextDecoder.Decode("", 62296)
                    StahovatELCN.Formulas.Add(text)
                End If
                pw = Return_pw(Rv.ConcreteSections(m), fi_w, Rv.ConcreteSections(m).ShearSpacingVertical, Hclear, Rebar_dist, QCA, BeamSW, StahovatELCN)
                If IsActive = True Then
                    StahovatELCN.Formulas.Add(TextDecoder.Decode("", 57857) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2947)) & Math.Round(pw, 4) & TextDecoder.Decode("", 61357))
                End If
            End If


        End Sub

        ''' <summary>
        ''' Computes two spacing limits for section m and appends both to QCA. Sw_max depends only
        ''' on the effective depth. Sw_prev is the smallest of a bottom-bar-diameter term, a height
        ''' term, a diameter term and a fixed length converted to project units. Which terms apply
        ''' depends on BarCount.
        ''' </summary>
        Public Sub Minimum_shear_reinf_String_and_value_Beams_EC8(ByRef Rv As SectionXmlHelper.ConcreteElement, ByRef m As Integer, ByRef Sw_max As Double, ByRef Sw_prev As Double, ByRef fp As Double, ByRef Rebar_dist As Double, ByRef QCA As String, ByRef BeamSW As ProjectInfoHelper.ProjectInfo2)


            Dim db2, h, bs, d As Double
            Dim Sw_max_text, Sw_text As String

            ' Return_D gives the effective depth; the bottom bar diameter comes from RSbot(0) of
            ' the same section.
            d = Return_D(Rv, m) ' mm
            h = Rv.ConcreteSections(m).Height
            db2 = Rv.ConcreteSections(m).RSbot(0).Bar.Diameter
            bs = Rv.ConcreteSections(m).ShearRebar.Diameter

            ' minimalni prurez stremena:
            Sw_max = BinaryResources.GetDouble(234) * d

            ' nb converts a fixed length into the project's unit system by dividing
            ' MaterialTable(1).D by the entry at UnitSystem - 1. When UnitSystem is 2, the two
            ' entries are the same, so nb is 1.
            Dim nb As Double = UnitConversions.MaterialTable(1).D / UnitConversions.MaterialTable(BeamSW.UnitSystem - 1).D
            ' Only BarCount 0, 1 and 2 are handled. Any other value leaves Sw_prev as the caller
            ' passed it.
            Select Case Me.BarCount
                Case 0, 1
                    Sw_prev = Math.Min(BinaryResources.GetDouble(93) * db2, h / BinaryResources.GetDouble(IndexFifteen))
                    Sw_prev = Math.Min(Sw_prev, BinaryResources.GetDouble(306) * bs)
                    Sw_prev = Math.Min(Sw_prev, BinaryResources.GetDouble(901) * nb)
                Case 2
                    Sw_prev = Math.Min(BinaryResources.GetDouble(92) * db2, h / BinaryResources.GetDouble(IndexFifteen))
                    ' This branch multiplies fp instead of the stirrup diameter bs. The beam
                    ' routine passes its fi_w into fp.
                    Sw_prev = Math.Min(Sw_prev, BinaryResources.GetDouble(306) * fp)
                    Sw_prev = Math.Min(Sw_prev, BinaryResources.GetDouble(1875) * nb)
            End Select


            Sw_max = Sw_max
            Sw_prev = Sw_prev

            ' Int rounds down to a whole number, so 187.6 becomes 187.
            Sw_max = Int(Sw_max)
            Sw_prev = Int(Sw_prev)

            ' Sw_text carries Sw_max and Sw_max_text carries Sw_prev. Both are scaled by stored
            ' factor 85 for display, and QCA receives the Sw_prev text first.
            Sw_text = Rv.ConcreteSections(m).ShearRebar.Name & TextDecoder.Decode("", 62297) & Sw_max * BinaryResources.GetDouble(85)
            Sw_max_text = Rv.ConcreteSections(m).ShearRebar.Name & TextDecoder.Decode("", 62297) & Sw_prev * BinaryResources.GetDouble(85)
            QCA = QCA & TextDecoder.Decode("", 59830) & Sw_max_text & TextDecoder.Decode("", 58949)
            QCA = QCA & TextDecoder.Decode("", 58725) & Sw_text & TextDecoder.Decode("", 58949)
        End Sub

        ''' <summary>
        ''' Scales |V_cis| by L_cr / hclear and by (k + pommer) / pommer, where k is stored value 9.
        ''' pommer is the ratio of the two end shears; for example, V_cis = 120 and V_far = 80 give
        ''' pommer = 1.5. Double division does not throw when V_far is 0: pommer becomes infinite or
        ''' NaN, and that value flows into the result.
        ''' </summary>
        Public Function Return_V_in_Lcrit_distance_from_shear_diagram(ByRef V_cis As Double, ByRef V_far As Double, ByRef L_cr As Double, ByRef hclear As Double) As Double

            Dim pommer As Double = Math.Abs(V_cis) / Math.Abs(V_far)
            Return Math.Abs(V_cis) * L_cr * (BinaryResources.GetDouble(9) + pommer) / (pommer * hclear)

        End Function

        ''' <summary>
        ''' Spacing = fi_w / (pw_req · hclear · sin β). β is alpha scaled by a ratio of two stored
        ''' values, and Math.Sin expects radians. For example, fi_w = 100, pw_req = 0.002, hclear =
        ''' 250 and sin β = 1 give 200. A zero pw_req or sine gives an infinite spacing.
        ''' </summary>
        Public Function Return_sw_calc_EC8(ByRef fi_w As Double, ByRef pw_req As Double, ByRef hclear As Double, ByRef alpha As Double) As Double

            Dim Beta_alpha As Double = alpha * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            Return (fi_w / (pw_req * hclear * Math.Sin(Beta_alpha)))

        End Function

        ''' <summary>
        ''' Required ratio = |Vdes| / (k · Hclear · d · fp · Ratio). The column routine reuses this
        ''' function with a shear in Vdes, the column's small side in Hclear and its long side in d.
        ''' </summary>
        Public Function Return_pw_req_beam_EC8(ByRef Vdes As Double, ByRef Rv As SectionXmlHelper.ConcreteElement, ByRef Hclear As Double, ByRef d As Double, ByRef fp As Double, ByRef f1 As ConcreteCodeDefaults.ConcreteCode, ByRef StahovatELCN As FormulaFormatting.FractionBuilder, ByRef BeamSW As ProjectInfoHelper.ProjectInfo2) As Double

            Dim _pw_req As Double
            _pw_req = Math.Abs(Vdes) / (BinaryResources.GetDouble(247) * Hclear * d * fp * BeamSW.Ratio)
            If IsActive = True Then
                Dim text As String = "pw_req = A_sw\b_w = " & Math.Round(_pw_req, 3) & " <= pw,max"
                StahovatELCN.Formulas.Add(text)
            End If


            Return _pw_req

        End Function

        ''' <summary>
        ''' Each end factor is ry / M, capped at stored value 9. A positive ry over a zero M gives
        ''' infinity, so the cap applies. The combined shear is Ls · (weighted V1 + V2) / L_cr + Vg,
        ''' and the result is never smaller in magnitude than |V_prev|.
        ''' </summary>
        Public Function Return_Shear_Capacity_Design_V_for_beam_EC8(ByRef Rv As SectionXmlHelper.ConcreteElement, ByRef L_cr As Double, ByRef V As Double, ByRef V_prev As Double, ByRef Vg As Double, ByRef V1 As Double, ByRef V2 As Double, ByRef M_left As Double, ByRef M_right As Double, ByRef ry_left As Double, ByRef ry_right As Double, ByRef f1 As ConcreteCodeDefaults.ConcreteCode, ByRef Ls As Double) As Double
            Dim Vleft As Double
            Dim Vright As Double

            Vleft = Math.Min(BinaryResources.GetDouble(9), ry_left / M_left)
            Vright = Math.Min(BinaryResources.GetDouble(9), ry_right / M_right)

            V = Ls * (Vleft * V1 + Vright * V2) / L_cr + Vg

            Return Math.Max(Math.Abs(V), Math.Abs(V_prev))

        End Function

        ''' <summary>
        ''' Runs the single-column design for every index of Rc and returns at once when Rc is
        ''' Nothing. The same ProjectInfo2 object is passed both as b and as BeamSW.
        ''' </summary>
        Public Sub Calculate_shear_reinf_for_ALL_columns_EC8(ByRef Rc As SectionXmlHelper.ConcreteElement(), ByRef Rv As SectionXmlHelper.ConcreteElement(), ByRef Vyvozeni_Dolni_vrstva As Boolean, ByRef f1 As ConcreteCodeDefaults.ConcreteCode, ByRef f7 As Boolean, ByRef StahovatELCN As FormulaFormatting.FractionBuilder, ByRef ulozeni_Dolni As MaterialRoutines.Material(), ByRef ulozeni_horni As MaterialRoutines.Material(), ByRef BeamSW As ProjectInfoHelper.ProjectInfo2, ByRef Sismicka_zatizeni As CountryLookup.ProjectModel)

            Dim i As Integer
            Dim b As ProjectInfoHelper.ProjectInfo2 = BeamSW
            If Rc Is Nothing Then Exit Sub
            For i = 0 To Rc.GetUpperBound(0)
                Call Calculate_Shear_Reinforcement_for_One_Column_EC8(Rc, i, Rv, Vyvozeni_Dolni_vrstva, f1, b, f7, StahovatELCN, ulozeni_Dolni, ulozeni_horni, BeamSW, Sismicka_zatizeni)
            Next

        End Sub


        ''' <summary>
        ''' Clear height equals column length minus the tallest connected beam height times Span. A
        ''' beam counts as connected when its Grade equals a PrimaryBars Number of the column's
        ''' Node_index2 grade entry.
        ''' </summary>
        Public Function Return_Hclear(ByRef Rc As SectionXmlHelper.ConcreteElement, ByRef Rv As SectionXmlHelper.ConcreteElement(), ByRef b As ProjectInfoHelper.ProjectInfo2) As Double

            Dim Hy() As Double
            Dim h_beam As Double = BinaryResources.GetDouble(8)
            Dim j, i, l As Integer
            j = -1
            l = -1
            i = Rv.GetUpperBound(0)
            ' When that PrimaryBars array is Nothing, j stays -1 and the full column length is
            ' returned. Rv must not be Nothing, because GetUpperBound is called on it first.
            If SectionModule.ConcreteGrades(Rc.Node_index2).PrimaryBars IsNot Nothing Then j = SectionModule.ConcreteGrades(Rc.Node_index2).PrimaryBars.GetUpperBound(0)
            If j > -1 Then
                For k As Integer = 0 To i ' radka o Q
                    For z As Integer = 0 To j ' sloupce o Q
                        If SectionModule.ConcreteGrades(Rc.Node_index2).PrimaryBars(z).Number = Rv(k).Grade Then
                            l = l + 1
                            ' A beam that matches several entries is added more than once, which
                            ' does not change the maximum. If nothing matches, h_beam keeps its
                            ' starting value.
                            ReDim Preserve Hy(l)
                            Hy(l) = Rv(k).ConcreteSections(0).Height
                        End If
                    Next
                Next

                For n As Integer = 0 To l
                    h_beam = Math.Max(h_beam, Hy(n))
                Next

                Return Rc.Length - h_beam * b.Span

            Else
                Return Rc.Length

            End If


        End Function

    End Class

End Module
