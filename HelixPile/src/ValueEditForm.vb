''' <summary>
''' Edits the Scale of the SeismicAnalyzer passed in. The box starts with its current value, and
''' Confirm stores the text as a Double only when IsNumeric accepts it, then closes.
''' </summary>
Friend Class ValueEditForm
    Public Settings As SeismicAnalyzer

    Public Sub New(ByRef analyzer As Object)
        InitializeComponent()
        Settings = analyzer
        ValueBox.Text = Settings.Scale
    End Sub

    Private Sub Ok_Click(sender As Object, e As EventArgs) Handles ConfirmButton.Click
        If IsNumeric(ValueBox.Text) Then
            Settings.Scale = CDbl(ValueBox.Text)
        Else
            MsgBox("", MsgBoxStyle.OkCancel)
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub
End Class
