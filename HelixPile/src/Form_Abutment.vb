''' <summary>
''' Dialog for the bridge's two abutments, shown as two grid rows with edit buttons. Building it
''' moves the start abutment to deck position 0 and the end abutment to the end of the last span. A
''' button click opens the matching editor as a modal dialog. In wizard mode, Finish raises the
''' model's SolverMode by one and Previous lowers it, so the caller can see which way the user went.
''' </summary>
Friend Class Form_Abutment

    Public mainModelRef As BridgeModel
    Public wizard As Boolean

    Sub New(ByRef model As BridgeModel, Optional ByRef wizard As Boolean = False)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mainModelRef = model

        ' Row 0 must be abutment A and row 1 abutment B, because the click handler chooses the
        ' abutment by row index.
        DataGridView2.Rows.Add()
        DataGridView2.Rows(0).Cells(0).Value = "Abutment  A: "
        DataGridView2.Rows(0).Cells(1).Value = "edit"
        DataGridView2.Rows.Add()
        DataGridView2.Rows(1).Cells(0).Value = "Abutment  B: "
        DataGridView2.Rows(1).Cells(1).Value = "edit"

        ' Positions are recomputed from the deck each time this form is built, which overwrites
        ' any earlier starting position.
        model.StartAbutment.modifyStartingPosition(model.Deck.getxyFromLi(0))

        ' Indexing with Count - 1 requires at least one span; an empty span list throws here.
        model.EndAbutment.modifyStartingPosition(model.Deck.getxyFromLi(model.Deck.spans(model.Deck.spans.Count - 1).EndPosition))

        Me.wizard = wizard
        If Me.wizard Then
            Ok.Text = "Finish"
            Me.StartPosition = FormStartPosition.CenterScreen
            PreviousStep.Visible = True
        End If
    End Sub

    Private Sub DataGridView2_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick
        ' The grid is reached through a late-bound sender, and clicks on columns other than the
        ' button column do nothing.
        If TypeOf sender.Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then
            Dim abutmentEdit As Form_AbutmentEdit
            If e.RowIndex = 0 Then
                abutmentEdit = New Form_AbutmentEdit(mainModelRef.StartAbutment)

                abutmentEdit.ShowDialog()
            ElseIf e.RowIndex = 1 Then
                abutmentEdit = New Form_AbutmentEdit(mainModelRef.EndAbutment)
                abutmentEdit.ShowDialog()
            End If
        End If
    End Sub

    Private Sub Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok.Click
        If wizard Then
            mainModelRef.SolverMode += 1
        End If
        Me.Close()
    End Sub

    Private Sub PreviousStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviousStep.Click
        If wizard Then
            mainModelRef.SolverMode -= 1
        End If
        Me.Close()
    End Sub

End Class
