''' <summary>
''' Lists every deck span of the model as a grid row and opens a modal editor for the span whose
''' row's button cell is clicked. In wizard mode the OK button reads "next step", the form is
''' centred and a previous-step button appears. These two buttons then move the model's SolverMode
''' up or down by one before closing.
''' </summary>
Friend Class Form_Span
    Public mainModelRef As BridgeModel

    Private wizard As Boolean

    Sub New(ByRef model As BridgeModel, Optional ByRef wizard As Boolean = False)
        InitializeComponent()
        mainModelRef = model

        ' Rows are added in span order, so row i always matches spans(i); the click handler
        ' depends on this. For example, a first span from 0 to 30 is labelled "span 1, 0m to 30m
        ' ".
        For i = 0 To model.Deck.spans.Count - 1
            DataGridView2.Rows.Add()
            DataGridView2.Rows(i).Cells(0).Value = "span " & i + 1 & ", " & model.Deck.spans(i).StartPosition & "m to " & model.Deck.spans(i).EndPosition & "m "
            DataGridView2.Rows(i).Cells(1).Value = "edit"
        Next

        addComboboxValues()
        Me.wizard = wizard
        If Me.wizard Then
            Ok.Text = "next step"
            Me.StartPosition = FormStartPosition.CenterScreen
            PreviousStep.Visible = True
        End If

    End Sub

    Private Sub DataGridView2_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick
        ' RowIndex is -1 for the header row, so header clicks and clicks in non-button columns
        ' open nothing.
        If e.RowIndex >= 0 AndAlso TypeOf CType(sender, DataGridView).Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then
            ' The span object itself is handed to the editor, and ShowDialog blocks until the
            ' editor closes.
            Dim editForm = New Form_spanEdit(mainModelRef.Deck.spans(e.RowIndex))
            editForm.ShowDialog()
        End If
    End Sub

    Sub addComboboxValues()

    End Sub

    Private Sub Ok_Click(sender As Object, e As EventArgs) Handles Ok.Click
        If wizard Then
            ' Only these buttons move SolverMode; closing by the title bar leaves the step
            ' unchanged.
            mainModelRef.SolverMode = mainModelRef.SolverMode + 1
        End If
        Me.Close()
    End Sub

    Private Sub PreviousStep_Click(sender As Object, e As EventArgs) Handles PreviousStep.Click
        If wizard Then
            ' Outside wizard mode, both buttons only close the form.
            mainModelRef.SolverMode = mainModelRef.SolverMode - 1
        End If
        Me.Close()
    End Sub
End Class
