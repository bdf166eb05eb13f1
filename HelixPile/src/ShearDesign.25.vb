Partial Module ShearDesign

#Region "Section Design Material"
    Partial Public Class ShearCalculator

#Region "Extend definitions"


#End Region

#Region "Getting reinforcement information string from spacing..."

        ''' <summary>
        ''' 位置 is scaled by 配筋.Span / 配筋.Clearance, so 位置 = 4 with Span 300 and Clearance 2 prints
        ''' 600. The text is returned and appended to Cmn_para with three trailing spaces. A shorter
        ''' line without 实际配筋间距 goes to OCR_rep.
        ''' </summary>
        Function Return_As_prov_String_from_spacing(
        ByRef 位置 As Double,
        ByRef 钢筋 As SlabDesign.Rebar,
        ByRef 实际配筋间距 As Double,
        ByRef Cmn_para As String,
        ByRef 配筋 As ProjectInfoHelper.ProjectInfo2,
        ByRef OCR_rep As FormulaFormatting.FractionBuilder) As String

            Dim step_length As Double = 配筋.Span / 配筋.Clearance

            Return_As_prov_String_from_spacing =
            钢筋.Name & " @" & 位置 * step_length &
            "mm o.c. @ center spacing  " & 实际配筋间距 & 配筋.Texture

            Cmn_para += Return_As_prov_String_from_spacing & "   "
            Dim OCR_report_one_line_string As String =
            ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2919))

            OCR_report_one_line_string &=
            钢筋.Name & " @  " & 位置 * step_length
            OCR_rep.Formulas.Add(OCR_report_one_line_string)
        End Function

        ''' <summary>
        ''' CAPACITY_DESIGN_Erec_n is multiplied by the same stored constant that serves as the
        ''' default spacing step in the one-way routine. Cmn_para gets the text plus two line
        ''' breaks, and OCR_rep gets a line plus a blank formula.
        ''' </summary>
        Function Return_Extra_reinf_String(
        ByRef CAPACITY_DESIGN_Erec_n As Double,
        ByRef 钢筋 As SlabDesign.Rebar,
        ByRef Cmn_para As String,
        ByRef OCR_rep As FormulaFormatting.FractionBuilder) As String

            Return_Extra_reinf_String = "    With  " & 钢筋.Name &
            "@ " & CAPACITY_DESIGN_Erec_n * BinaryResources.GetDouble(85)

            Cmn_para +=
            Return_Extra_reinf_String & vbNewLine

            Cmn_para += vbNewLine

            Dim OCR_report_one_line_string As String =
            ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2919))

            OCR_report_one_line_string &=
            " With  " & 钢筋.Name & "@ " & CAPACITY_DESIGN_Erec_n * BinaryResources.GetDouble(85) & " perimeter reinforcement, evenly spaced"

            OCR_rep.Formulas.Add(OCR_report_one_line_string)
            OCR_rep.Formulas.Add("")

        End Function
#End Region

#Region "XML cmn and ocr report"
        ''' <summary>
        ''' Adds one text line built as 钢筋布置信息, the bar name, "=", 位置信息 and 配筋.Finish.
        ''' </summary>
        Sub XML_report_AddSpacedReinforcement(
            ByRef 钢筋布置信息 As String,
            ByRef 钢筋 As SlabDesign.Rebar,
            ByRef 位置信息 As Double,
            ByRef clause_name_str As FormulaFormatting.FractionBuilder,
            ByRef 配筋 As ProjectInfoHelper.ProjectInfo2)

            With clause_name_str
                .Add_SimpleText(钢筋布置信息 & 钢筋.Name & "=" & 位置信息 & 配筋.Finish)
            End With

        End Sub

#End Region

    End Class

#End Region

End Module
