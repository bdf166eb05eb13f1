''' <summary>
''' Shows the analysis's angleTH in a text box and writes the typed value back on OK only if it is
''' numeric. Otherwise it shows a message, and the form closes either way.
''' </summary>
Friend Class Form_TimeHistoryOptions
    Public stochasticanalysisref As BridgeAnalysis


    Sub New(ByRef stochasticanalysis As Object)

        ' This call is required by the designer.
        InitializeComponent()

        stochasticanalysisref = stochasticanalysis
        angle.Text = stochasticanalysisref.angleTH


    End Sub

    Private Sub Ok_Click(sender As Object, e As EventArgs) Handles Ok.Click
        If IsNumeric(angle.Text) Then
            stochasticanalysisref.angleTH = angle.Text
        Else
            MsgBox("add Numeric ")
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

End Class
