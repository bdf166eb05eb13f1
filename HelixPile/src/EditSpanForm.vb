''' <summary>
''' Shows one grid row per deck span of a BridgeModel, labelled with its start and end positions,
''' and opens a span editor dialog for a row when its button cell is clicked. In wizard mode, OK and
''' Previous change SolverMode by one before closing.
''' </summary>
Friend Class EditSpanForm
    Public Source As BridgeModel


    Public Sub New(ByRef pp As BridgeModel, Optional ByRef wizard As Boolean = False)
        InitializeComponent()
        Source = pp


        ' Each row is added and filled at index i, so grid row index equals span index, which the
        ' click handler uses to pick the span.
        For i = 0 To pp.Deck.spans.Count - 1
            SpanGrid.Rows.Add()
            SpanGrid.Rows(i).Cells(0).Value = "Пролёт №" & i + 1 & "  ( Li = " & pp.Deck.spans(i).StartPosition & "  Lf = " & pp.Deck.spans(i).EndPosition & " )"
            SpanGrid.Rows(i).Cells(1).Value = "Добавить сеч."
        Next
        addComboboxValues()


        _wizard = wizard
        If _wizard Then
            OkButton.Text = "Начать"
            Me.StartPosition = FormStartPosition.CenterScreen
            PreviousButton.Visible = True
        End If
    End Sub

    Private Sub DataGridView2_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles SpanGrid.CellContentClick
        Dim senderGrid = DirectCast(sender, DataGridView)
        ' Header clicks report index -1 and are ignored; only button-column clicks open the
        ' editor.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso (TypeOf senderGrid.Columns(e.ColumnIndex) Is DataGridViewButtonColumn) Then
            Dim form As HelixPile.Form_spanEdit = New HelixPile.Form_spanEdit(Source.Deck.spans(e.RowIndex))
            form.ShowDialog()
        End If
    End Sub
    Public Sub addComboboxValues()


    End Sub

    Private Sub Ok_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        If _wizard Then
            ' Outside wizard mode the form closes without touching SolverMode.
            Source.SolverMode += 1
        End If

        Me.Close()
    End Sub

    Private Sub PreviousStep_Click(sender As Object, e As EventArgs) Handles PreviousButton.Click
        If _wizard Then
            Source.SolverMode -= 1
        End If

        Me.Close()
    End Sub
    Dim _wizard As Boolean = False
End Class
