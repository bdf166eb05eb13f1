Partial Class AbutmentListForm
    ''' <summary>
    ''' Holds the caller's model itself, so edits made in the abutment dialogs and the SolverMode
    ''' step change are seen by the caller.
    ''' </summary>
    Public Data As BridgeModel
    Public IsStepMode As Boolean
    Public Sub New(ByRef F1 As BridgeModel, Optional ByRef CheckModel As Boolean = False)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Data = F1

        ' Row 0 stands for the start abutment and row 1 for the end abutment. The click handler
        ' below relies on this order.
        AbutmentGrid.Rows.Add()
        AbutmentGrid.Rows(0).Cells(0).Value = "MAT L(000,xxx)"
        AbutmentGrid.Rows(0).Cells(1).Value = ""

        AbutmentGrid.Rows.Add()
        AbutmentGrid.Rows(1).Cells(0).Value = "MÚNG(000,xxx)"
        AbutmentGrid.Rows(1).Cells(1).Value = ""


        ' Places the start abutment at deck position 0 and the end abutment at the end of the last
        ' span. This needs at least one span.
        F1.StartAbutment.modifyStartingPosition(F1.Deck.getxyFromLi(0))
        F1.EndAbutment.modifyStartingPosition(F1.Deck.getxyFromLi(F1.Deck.spans(F1.Deck.spans.Count - 1).EndPosition))

        Me.IsStepMode = CheckModel
        If IsStepMode = True Then
            OkButton.Text = ""
            Me.StartPosition = FormStartPosition.CenterScreen
            PreviousStepButton.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Only clicks in a button column open an editor, and rows other than 0 and 1 do nothing.
    ''' </summary>
    Private Sub DataGridView2_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles AbutmentGrid.CellContentClick
        If TypeOf DirectCast(sender, DataGridView).Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then
            If e.RowIndex = 0 Then
                Dim f As New HelixPile.Form_AbutmentEdit(Data.StartAbutment)
                f.ShowDialog()
            ElseIf e.RowIndex = 1 Then
                Dim f As New HelixPile.Form_AbutmentEdit(Data.EndAbutment)
                f.ShowDialog()
            End If
        End If
    End Sub
    ''' <summary>
    ''' In step mode, SolverMode moves forward by one before the form closes; PreviousStep_Click
    ''' moves it back by one.
    ''' </summary>
    Private Sub Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        If IsStepMode = True Then
            Data.SolverMode = Data.SolverMode + 1
        End If
        Me.Close()
    End Sub

    Private Sub PreviousStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviousStepButton.Click
        If IsStepMode = True Then
            Data.SolverMode = Data.SolverMode - 1
        End If
        Me.Close()
    End Sub

End Class
