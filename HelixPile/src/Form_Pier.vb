' Lists each pier of the model with its start coordinates rounded to two decimals, next to an edit
' button that opens a modal editor for that pier. In wizard mode the form relabels its OK button,
' centers itself and shows a previous-step button. Closing through either button then moves the
' model's SolverMode forward or back by one, and that is how the wizard advances or returns.
Partial Friend Class Form_Pier
    Public mainModelRef As BridgeModel
    Public wizard As Boolean
    Public Sub New(ByRef model As BridgeModel, Optional ByRef wizard As Boolean = False)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Me.mainModelRef = model

        'create the datagridview
        For i = 0 To model.piers.Count - 1
            DataGridView2.Rows.Add()
            DataGridView2.Rows(i).Cells(0).Value = "Pier " & CStr(i + 1) & ", x: " & CStr(Math.Round(model.piers(i).startpoint.x, 2)) & " m , y:" & CStr(Math.Round(model.piers(i).startpoint.y, 2)) & " m "
            DataGridView2.Rows(i).Cells(1).Value = "edit"
        Next
        Me.wizard = wizard
        If Me.wizard Then
            Me.Ok.Text = "next step"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            PreviousStep.Visible = True
        End If
    End Sub
    Private Sub DataGridView2_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick
        ' Only clicks on the button column of a data row open the editor, since header clicks
        ' report RowIndex -1. The row index doubles as the pier index because rows were added in
        ' pier order.
        If TypeOf (DirectCast(sender, DataGridView).Columns(e.ColumnIndex)) Is DataGridViewButtonColumn AndAlso (e.RowIndex > -1) Then
            Dim f As New Form_pierEdit(mainModelRef.piers(e.RowIndex))
            f.ShowDialog()
        End If
    End Sub

    Private Sub Ok_Click(sender As Object, e As EventArgs) Handles Ok.Click
        If wizard Then
            mainModelRef.SolverMode += 1
        End If
        Me.Close()
    End Sub

    Private Sub PreviousStep_Click(sender As Object, e As EventArgs) Handles PreviousStep.Click
        If wizard Then
            mainModelRef.SolverMode -= 1
        End If
        Me.Close()
    End Sub
End Class
