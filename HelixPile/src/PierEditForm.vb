''' <summary>
''' Lists each pier of the bridge model in a grid, with its start coordinates, and opens a modal
''' editor for the pier whose button is clicked. In edit mode the form is centred, shows a back
''' button, and its two buttons step the model's SolverMode forward or back before closing.
''' </summary>
Friend Class PierEditForm
    ''' <summary>
    ''' Модель моста, с опорами которой работает форма
    ''' </summary>
    ''' <remarks></remarks>
    Public Source As BridgeModel

    Public EditMode As Boolean
    Public Sub New(ByRef fld As BridgeModel, Optional ByRef IsEditGrid1 As Boolean = False)
        InitializeComponent()
        Source = fld
        ' Rows are added in pier order, so row r always maps to Piers(r), which the click handler
        ' relies on.
        For r As Integer = 0 To fld.Piers.Count - 1
            PierGrid.Rows.Add()
            PierGrid.Rows(r).Cells(0).Value = "опора " & CStr(r + 1) & " x: " & Math.Round(fld.Piers(r).startpoint.x, 2) & " y: " & Math.Round(fld.Piers(r).startpoint.y, 2) & " "
            PierGrid.Rows(r).Cells(1).Value = "Открыть"

        Next
        EditMode = IsEditGrid1
        If EditMode Then
            OkButton.Text = "ОК"
            Me.StartPosition = FormStartPosition.CenterScreen
            PreviousButton.Visible = True
        End If
    End Sub

    Private Sub DataGridView2_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles PierGrid.CellContentClick
        With CType(sender, DataGridView)
            ' A RowIndex of -1 is the header row, so header clicks open nothing.
            If TypeOf .Columns(e.ColumnIndex) Is DataGridViewButtonColumn AndAlso e.RowIndex > -1 Then
                'button clicked
                Dim l As New HelixPile.Form_pierEdit(Source.Piers(e.RowIndex))
                l.ShowDialog()
            End If
        End With
    End Sub

    Private Sub Ok_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        ' Outside edit mode both buttons only close the form and leave SolverMode unchanged.
        If EditMode Then Source.SolverMode += 1
        Me.Close()
    End Sub

    Private Sub PreviousStep_Click(sender As Object, e As EventArgs) Handles PreviousButton.Click
        If EditMode Then Source.SolverMode -= 1
        Me.Close()
    End Sub
End Class
