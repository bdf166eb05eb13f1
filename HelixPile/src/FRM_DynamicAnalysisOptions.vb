''' <summary>
''' Dialog for editing the time step (DYN_dt) and count (DYN_N) of one stage's dynamic-analysis
''' settings. The constructor keeps the design section and stage index and fills both text boxes
''' from that stage's current settings. When a box loses focus, its handler checks the entry and, if
''' it is rejected, shows a message and puts a default value back in the box. OK converts both boxes
''' and writes them to the stage's settings; Cancel closes without writing anything.
''' </summary>
Public Class FRM_DynamicAnalysisOptions
    Dim Foundation As SummaryTableBuilder.DesignSection
    Dim StageNo As Integer

    Friend Sub New(ByRef FND As SummaryTableBuilder.DesignSection, ByRef Stage As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Foundation = FND
        StageNo = Stage

        DtTextBox.Text = FND.Stages(Stage).Model.AnalysisSettings.DYN_dt
        NTextBox.Text = FND.Stages(Stage).Model.AnalysisSettings.DYN_N

    End Sub

    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Despite its name, this runs on Validated, after focus leaves the box. The entry must be
    ''' numeric and above the GetDouble(8) threshold, or it is reset to GetDouble(241).
    ''' </summary>
    Private Sub TXT_dt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DtTextBox.Validated
        If IsNumeric(DtTextBox.Text) Then
            If CDbl(DtTextBox.Text) <= NumericConstants.GetDouble(8) Then
                MsgBox(StringResources.Decode("", 58771), CType(NumericConstants.GetInt(27), MsgBoxStyle))
                DtTextBox.Text = NumericConstants.GetDouble(241)
            End If
        Else
            MsgBox(StringResources.Decode("", 61194), CType(NumericConstants.GetInt(27), MsgBoxStyle))
            DtTextBox.Text = NumericConstants.GetDouble(241)
        End If
    End Sub

    Private Sub TXT_N_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NTextBox.Validated
        If IsNumeric(NTextBox.Text) Then
            If CDbl(NTextBox.Text) > NumericConstants.GetDouble(8) Then
                Dim value As Integer
                ' A decimal entry such as 2.5 passes IsNumeric but fails Integer.TryParse, so it
                ' is reset here.
                If Not Integer.TryParse(NTextBox.Text, value) Then
                    MsgBox(StringResources.Decode("", 58076), CType(NumericConstants.GetInt(27), MsgBoxStyle))
                    NTextBox.Text = NumericConstants.GetInt(45)
                End If
            Else
                MsgBox(StringResources.Decode("", 57562), CType(NumericConstants.GetInt(27), MsgBoxStyle))
                NTextBox.Text = NumericConstants.GetInt(45)
            End If
        Else
            MsgBox(StringResources.Decode("", 57830), CType(NumericConstants.GetInt(27), MsgBoxStyle))
            NTextBox.Text = NumericConstants.GetInt(45)
        End If
    End Sub

    ''' <summary>
    ''' The settings change only here; CDbl and CInt convert whatever text the boxes hold at this
    ''' moment.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click
        Foundation.Stages(StageNo).Model.AnalysisSettings.DYN_dt = CDbl(DtTextBox.Text)
        Foundation.Stages(StageNo).Model.AnalysisSettings.DYN_N = CInt(NTextBox.Text)
        Me.Close()
    End Sub

End Class
