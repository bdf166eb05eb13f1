Imports DeepEx2

Partial Module ShearDesign
    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Shear Force
        ''' </summary>
        Public Const ModeZero = 0
        ''' <summary>
        ''' Normal Force
        ''' </summary>

#Region "Minimum shear reinforcement"

        ''' <summary>
        ''' min shear reinf by ShearRebar at dist on L points
        ''' </summary>
        Public Function Return_minimum_shear_reinf_String_Columns(ByRef RC_Col As SectionModule.ConcreteSection, ByRef ReturnASwProvided As Double, ByRef ReturnAsbProvidedTrue As Double, ByRef Sv As Double, ByRef Sv_true As Double, ByRef fdfe As Double, ByRef Tempstr As String, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder) As String

            ' Spacing limits come from the first bottom bar's diameter times 0.85, and the cap of
            ' 674 only binds for large bars. Sv and Sv_true are then divided by 0.85 and truncated
            ' with Int, so the spacings printed are whole multiples of 0.85. Example: diameter 16
            ' gives AsTemp 13.6, Sv 10.88 and Sv_true 6.528, which become 12 and 7 and print as
            ' 10.2 and 5.95.
            Dim AsTemp As Double = RC_Col.RSbot(0).Bar.Diameter * 0.85

            Sv = Math.Min(0.8 * AsTemp, 674)
            ' Sv_true is always 0.6 of the capped Sv, so it is the tighter of the two spacings.
            Sv_true = 0.6 * Sv
            Sv = Int(Sv / 0.85)
            Sv_true = Int(Sv_true / 0.85)

            Dim stri As String = RC_Col.ShearRebar.Name & " 8 / " & Sv * 0.85
            Dim minShearRebarText As String = RC_Col.ShearRebar.Name & " 8 / " & Sv_true * 0.85
            Dim Temp_Str As String

            ' Tempstr is ByRef and is appended to, never replaced, so repeated calls accumulate
            ' lines in the caller's string.
            Tempstr = Tempstr & vbNewLine & "Minimum Shear reinforcement (9.6.3.4)" & vbNewLine & minShearRebarText & vbNewLine
            Tempstr = Tempstr & vbNewLine & stri & vbNewLine


            ' Report lines are added only when IsActive is set; Sv and Sv_true are written back
            ' through ByRef regardless.
            If IsActive Then
                Temp_Str = "" & ReportModule.SelectConfigTextByIndex(2868) & ""
                Temp_Str = Temp_Str & " " & RC_Col.ShearRebar.Name & " / " & Sv_true * 0.85 & "mm" & " Max Spacing"
                report.Formulas.Add(Temp_Str)
                Temp_Str = "" & ReportModule.SelectConfigTextByIndex(2869) & ""
                Temp_Str = Temp_Str & " " & RC_Col.ShearRebar.Name & " / " & Sv * 0.85 & "mm" & " Max Spacing"
                report.Formulas.Add(Temp_Str)
            End If


            ' The caller receives the tighter Sv_true text; the wider Sv text appears only in
            ' Tempstr and the report.
            Return minShearRebarText
        End Function


        ''' <summary>
        ''' min shear reinf by ShearRebar at dist on l points
        ''' </summary>
        Public Function Return_minimum_shear_reinf_String_Beams(ByRef RC_Beam As SectionModule.ConcreteSection, ByRef ReturnASw As Double, ByRef ReturnAsbProvidedTrue As Double, ByRef Sv As Double, ByRef Tempstr As String, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder) As String

            Dim D As Double = Return_D(RC_Beam)

            ' The value scales with effective depth and the ratio Span over Clearance: D 400 with
            ' equal Span and Clearance gives 25, which the division by 0.85 and Int turn into 29,
            ' printed as 24.65.
            ReturnASw = 0.0625 * D * projectInfo.Span / projectInfo.Clearance

            ' Both ByRef outputs start from the same value, so the two texts built below carry the
            ' same spacing.
            ReturnAsbProvidedTrue = ReturnASw

            ReturnASw = Int(ReturnASw / 0.85)
            ReturnAsbProvidedTrue = Int(ReturnAsbProvidedTrue / 0.85)


            Dim stri As String = RC_Beam.ShearRebar.Name & " 8 / " & ReturnASw * 0.85
            Dim minShearRebarText As String = RC_Beam.ShearRebar.Name & " 8 / " & ReturnAsbProvidedTrue * 0.85
            Dim Temp_Str As String

            Tempstr = Tempstr & vbNewLine & "Minimum Shear reinforcement (11.4.6.3)" & vbNewLine & minShearRebarText & vbNewLine
            Tempstr = Tempstr & vbNewLine & stri & vbNewLine


            ' Only the ReturnAsbProvidedTrue line goes to the report, and only when IsActive is
            ' set.
            If IsActive Then
                Temp_Str = "" & ReportModule.SelectConfigTextByIndex(2867) & ""
                Temp_Str = Temp_Str & " " & RC_Beam.ShearRebar.Name & " / " & ReturnAsbProvidedTrue * 0.85 & "mm" & " Max Spacing"
                report.Formulas.Add(Temp_Str)

            End If

            Return minShearRebarText
        End Function


#End Region

        ''' <summary>
        ''' Designs shear reinforcement for a span: section 0 under ReportPrimary, section 2 under
        ''' ReportSecondary, then section 1 only for ACI codes. Each section call writes its ok flag
        ''' into an NEd element by reference, and if any flag ends False the span gets no table and
        ''' Offsets is cleared. Otherwise critical lengths and the needed length are found and the
        ''' position table is built with the spacing from section 1.
        ''' </summary>
        Public Sub Calculate_Shear_Reinforcement_for_Beam(ByRef Span_i As SectionXmlHelper.ConcreteElement, ByRef report As FormulaFormatting.FractionBuilder, ByRef PPN As ConcreteCodeDefaults.ConcreteCode, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            ReportPrimary = "Shear Reinforcement Force : Center"

            ReportPrimary &= vbNewLine & "Is there Shear reinforcement ?"

            ReportPrimary &= vbNewLine & "Calculation of minimum shear reinforcement"

            ReportPrimary &= vbNewLine & "Minimum shear reinforcement"

            ReportPrimary &= vbNewLine & "Is the shear reinforcement at center at least the minimum shear reinforcement ?"

            report.Formulas.Add("EQU 0 = 1  ; Is there Shear reinforcement ? = No ")
            report.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(2870) & "")
            report.Formulas.Add("6.2.3 (7) Minimum shear reinforcement can be omitted in members of minor importance, as defined in the National Annex")

            report.Formulas.Add("EQU 0 = 1  ; Is there Shear reinforcement ? = No ")
            report.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(2871) & "")
            report.Formulas.Add("6.2.3 (7) Minimum shear reinforcement can be omitted in members of minor importance, as defined in the National Annex")

            'Shear Reinforcement Force : Start
            Dim NEd(2) As Boolean
            ' NEd(0) is passed by reference, so the section routine's ok result lands in it; the
            ' literal True fills the CHECK_Asw slot.
            Calculate_Shear_Reinforcement_for_Beam_Section(Span_i.ConcreteSections(0), ReportPrimary, projectInfo, PPN, report, NEd(0), True, Return_Ned(Span_i, 0), Return_VED(Span_i, 0), Return_VE1(Span_i, 0), Span_i.Type, Return_MedZ(Span_i, 0))

            'Shear Reinforcement Force : End
            ReportSecondary = "Shear Reinforcement Force : End"

            ReportSecondary &= vbNewLine & "Is there Shear reinforcement ?"

            ReportSecondary &= vbNewLine & "Calculation of minimum shear reinforcement"

            ReportSecondary &= vbNewLine & "Minimum shear reinforcement"

            ReportSecondary &= vbNewLine & "Is the shear reinforcement at End at least the minimum shear reinforcement ?"

            report.Formulas.Add("EQU 0 = 1  ; Is there Shear reinforcement ? = No ")
            report.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(2872) & "")
            report.Formulas.Add("6.2.3 (7) Minimum shear reinforcement can be omitted in members of minor importance, as defined in the National Annex")

            Calculate_Shear_Reinforcement_for_Beam_Section(Span_i.ConcreteSections(2), ReportSecondary, projectInfo, PPN, report, NEd(2), True, Return_Ned(Span_i, 2), Return_VED(Span_i, 2), Return_VE1(Span_i, 2), Span_i.Type, Return_MedZ(Span_i, 2))

            ' Int floors the spacings to whole units, e.g. 187.6 becomes 187, before they are
            ' reused for the middle section and the table.
            Span_i.ConcreteSections(0).Shear_Spacing = Int(Span_i.ConcreteSections(0).ShearSpacingVertical)
            Span_i.ConcreteSections(0).Shear_Spacing_Critical = Int(Span_i.ConcreteSections(0).Sv_crit)
            Span_i.ConcreteSections(2).Shear_Spacing = Int(Span_i.ConcreteSections(2).ShearSpacingVertical)
            Span_i.ConcreteSections(2).Shear_Spacing_Critical = Int(Span_i.ConcreteSections(2).Sv_crit)

            'Split Shear Reinf Force in Left, Right Part
            Span_i.BottomLoads(1).c = 0

            If PPN.IsACI Then
                Dim AcrosL_C As Double = Beam_ShearForce_AtCenter(Span_i)
                Dim NEdC As Double = Return_Ned(Span_i, 1)
                Dim VEc As Double = Return_VED(Span_i, 1)
                Span_i.BottomLoads(1).c = AcrosL_C

                Calculate_Shear_Reinforcement_for_Beam_Section(Span_i.ConcreteSections(1), ReportCritical, projectInfo, PPN, report, NEd(1), False, NEdC, VEc, 0, Span_i.Type, Return_MedZ(Span_i, 1))

                Span_i.ConcreteSections(1).Shear_Spacing = Int(Span_i.ConcreteSections(1).ShearSpacingVertical)
            Else
                ' Without a centre design, section 1 takes the tighter of the two end spacings,
                ' and NEd(1) is forced True so that it cannot block the table.
                Span_i.ConcreteSections(1).Shear_Spacing = Math.Min(Span_i.ConcreteSections(0).Shear_Spacing, Span_i.ConcreteSections(2).Shear_Spacing)
                NEd(1) = True
            End If

            Dim L As Double = Span_i.Length

            ' These span fields are reset before the early exit below, so values from a previous
            ' call do not survive.
            Span_i.Lcrit_Start = 0
            Span_i.Lcrit_End = 0
            Span_i.L_first_bar_Start = 9999999
            Span_i.L_first_bar_End = 9999999
            Span_i.L_offser_Start = 0
            Span_i.L_offset_End = 0

            Dim NEdagree As Boolean = True
            For i = 0 To NEd.GetUpperBound(0)
                If NEd(i) = False Then
                    NEdagree = False
                End If
            Next

            If NEdagree = False Then
                report.Add_SimpleText("Return Shear Reinforcement Table")
                report.Add_SimpleText("No Shear reinforcement is required")
                Span_i.Offsets = Nothing
                Exit Sub
            End If

            ' dist is the step, in span length units, to which critical lengths are rounded up.
            Dim dist As Double = 0.05


            Dim Ln As Double, LL As Double
            Dim Lneed As Double
            Dim d As Double


            If PPN.IsACI Then
                d = Return_D(Span_i, 0)

                report.Add_SimpleText("Critical Length Lc = 2*d")

                ACI_ShearBeam_ReturnCriticalCenterLengths(Span_i, Ln, LL, report, projectInfo)

                ' Lneed is the length between the two critical zones, clamped at 0 when they meet
                ' or overlap.
                Lneed = LL - Ln

                Lneed = (Math.Max(Lneed, 0))


                If Lneed > 0 Then

                    Span_i.Lcrit_Start = (Ln)
                    Span_i.Lcrit_End = (Span_i.Length - LL)


                    Span_i.Lcrit_Start = Math.Max(Span_i.Lcrit_Start, 0)
                    Span_i.Lcrit_End = Math.Max(Span_i.Lcrit_End, 0)

                    ' Rounds up to the next multiple of dist: 0.62/0.05 is 12.4, Int gives 12,
                    ' plus 1 gives 13, so the length becomes 0.65. The result always exceeds the
                    ' input.
                    Span_i.Lcrit_Start = dist * (Int(Span_i.Lcrit_Start / dist) + 1)
                    Span_i.Lcrit_End = dist * (Int(Span_i.Lcrit_End / dist) + 1)

                    report.Add_SimpleEqual("mesages361", "mesages356", CStr(Math.Round(Span_i.Lcrit_Start, 3)), projectInfo.Panel)
                    report.Add_SimpleEqual("mesages362", "mesages356", CStr(Math.Round(Span_i.Lcrit_End, 3)), projectInfo.Panel)


                    ' Lneed is recomputed from the rounded critical lengths, so it is up to two
                    ' steps of dist shorter than LL - Ln.
                    Lneed = Span_i.Length - Span_i.Lcrit_Start - Span_i.Lcrit_End
                Else
                    ' When the zones meet, section 1 falls back to the tighter end spacing and
                    ' both critical lengths stay 0.
                    Span_i.ConcreteSections(1).Shear_Spacing = Math.Min(Span_i.ConcreteSections(0).Shear_Spacing, Span_i.ConcreteSections(2).Shear_Spacing)
                End If
            Else
                Span_i.ConcreteSections(1).Shear_Spacing = Math.Min(Span_i.ConcreteSections(0).Shear_Spacing, Span_i.ConcreteSections(2).Shear_Spacing)
                d = Return_D(Span_i, 0)
                ' Non-ACI codes take the needed length as the span minus twice the effective depth
                ' at section 0.
                Lneed = L - 2 * d
            End If


            Span_i.ConcreteSections(1).Shear_Spacing_Critical = 0

            ' SpacingValue holds the floored middle spacing used for the table.
            Span_i.SpacingValue = Int(Span_i.ConcreteSections(1).Shear_Spacing)

            ' Two overloads build the table: non-ACI passes d and Lneed, ACI passes the rounded
            ' start and end critical lengths.
            If PPN.IsACI = False Then

                Calculate_Shear_reinf_possitions_Table_Beams(Span_i, L, d, Lneed, projectInfo)

            Else


                Calculate_Shear_reinf_possitions_Table_Beams(Span_i, L, Span_i.Lcrit_Start, Span_i.Lcrit_End, Lneed, projectInfo)

            End If

        End Sub


    End Class

End Module
