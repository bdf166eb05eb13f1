''' <summary>
''' Modal picker: a constructor loads strings starting at index 1 into ChoiceBox, optionally sets
''' the title and preselects an entry, then blocks in ShowDialog. OK stores the chosen list index in
''' val and Cancel stores -1; both hide the form, so the caller reads val once the constructor
''' returns.
''' </summary>
Public Class FRM_SelectFromList
    Public val As Integer = -1
    Sub New(ByRef S() As String, ByRef nSelect As Integer, Optional Title As String = "")
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Element 0 is skipped, so source item i lands at list position i-1.
        For i As Integer = 1 To S.GetUpperBound(0)
            ChoiceBox.Items.Add(S(i))
        Next
        If Title <> "" Then Me.Text = Title
        ' An out-of-range nSelect throws here and is swallowed, leaving nothing selected.
        Try
            If nSelect >= 1 Then
                ChoiceBox.SelectedIndex = nSelect
            End If
        Catch ex As Exception

        End Try

        'aspetto che venga fatta una selezione
        Me.ShowDialog()
    End Sub
    Sub New(ByRef S As List(Of String), ByRef nSelect As Integer, Optional Title As String = "")
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        For i As Integer = 1 To S.Count - 1
            ChoiceBox.Items.Add(S(i))
        Next
        If Title <> "" Then Me.Text = Title
        Try
            If nSelect >= 1 Then
                ChoiceBox.SelectedIndex = nSelect
            End If
        Catch ex As Exception

        End Try

        'aspetto che venga fatta una selezione
        Me.ShowDialog()
    End Sub





    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        val = ChoiceBox.SelectedIndex
        Hide()
    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' If the window is closed without either button, val keeps its initial -1.
        val = -1
        Hide()
    End Sub


End Class
