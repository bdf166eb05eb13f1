''' <summary>
''' Dialog that edits a bridge deck's plan length, curvature, vertical inclination and pier
''' positions. The constructor fills the text boxes and pier grid from the given BridgeModel. The
''' Validated and TextChanged handlers replace bad entries with fixed defaults. OK writes the values
''' back into that same source model, either building the deck, a zero section and the piers, or
''' adjusting existing ones. When opened with LastForm set, OK raises the source model's SolverMode
''' by one and Cancel lowers it by one.
''' </summary>
Friend Class DeckEditForm
    Public Sub New(ByRef hw As BridgeModel, Optional ByRef LastForm As Boolean = False)

        ' Esta llamada es exigida por el Windows Form Designer.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        _sourceBridge = hw
        _editedBridge = hw.copyMe
        Me.LengthTextBox.Text = hw.Deck.DeckPlanGeometry.Length
        ' Curvature is shown as PI divided by the radius, with 0.001 added so a zero radius cannot
        ' divide by zero. For example, radius 100 shows 0.03142.
        Me.CurvatureTextBox.Text = Math.Round(Math.PI / (hw.Deck.DeckPlanGeometry.RadiusCurv + 0.001), 5)
        ' A zero radius would otherwise show PI/0.001, about 3141.59, so it is displayed as 0
        ' instead.
        If hw.Deck.DeckPlanGeometry.RadiusCurv = 0 Then
            Me.CurvatureTextBox.Text = 0
        End If
        Me.ElevationTextBox.Text = hw.Deck.DeckVerticalGeometry.inclination
        ' There is one grid row per boundary between spans, so spans.Count - 1 rows. For example,
        ' 3 spans give P1 and P2, holding the end positions of spans 0 and 1.
        For i As Integer = 0 To hw.Deck.spans.Count - 2
            PierGrid.Rows.Add()
            PierGrid.Rows(i).Cells(0).Value = "P" & (i + 1)
            PierGrid.Rows(i).Cells(1).Value = hw.Deck.spans(i).EndPosition
        Next
        ' The LastForm flag is kept so that OK and Cancel know to adjust SolverMode on the source
        ' model.
        _isViewOnly = LastForm
        If LastForm = True Then
            StartPosition = Windows.Forms.FormStartPosition.CenterScreen
            OkButton.Text = "Añadir Pila"
        End If
    End Sub
    Public _editedBridge As BridgeModel
    Public _sourceBridge As BridgeModel
    Public _isViewOnly As Boolean = False

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        If _isViewOnly Then
            ' This undoes one step of SolverMode when the dialog is dismissed in LastForm mode.
            _sourceBridge.SolverMode -= 1
        End If
        Me.Close()
    End Sub

    Private Sub Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' All three text boxes must parse as numbers before anything is written to the model. The
        ' grid values are read as they stand.
        If IsNumeric(LengthTextBox.Text) And IsNumeric(CurvatureTextBox.Text) And IsNumeric(ElevationTextBox.Text) Then
            Dim x As New List(Of Double)
            For i As Integer = 0 To PierGrid.Rows.Count - 1
                x.Add(PierGrid.Rows(i).Cells(1).Value)
            Next
            If Not _sourceBridge.Deck.DeckIsDefined Then
                ' The radius is rebuilt from the curvature by the inverse formula, so curvature 0
                ' gives a radius of PI/0.001, about 3141.59. The elevation is passed divided by
                ' 100.
                _sourceBridge.addDeckProperties(New HelixPile.XYdeckGeometry(Math.PI / (CurvatureTextBox.Text + 0.001), LengthTextBox.Text), New HelixPile.VerticalGeometry(ElevationTextBox.Text / 100), x, True)
                _sourceBridge.Deck.AddZeroSection()
                _sourceBridge.addPiers(x.Count, x)
            Else
                ' An already defined deck keeps its sections and has its geometry and piers
                ' adjusted, instead of being rebuilt.
                _sourceBridge.addDeckPropertiesAdjustExisting(LengthTextBox.Text, Math.PI / (CurvatureTextBox.Text + 0.001), ElevationTextBox.Text / 100, x, True)
                _sourceBridge.adjustPiers(x)
            End If
            ' Setting this flag makes the next OK take the adjust branch.
            _sourceBridge.Deck.DeckIsDefined = True
            If _isViewOnly Then
                _sourceBridge.SolverMode += 1
            End If
            Close()
        Else
            MsgBox("Los valores deben ser numéricos", MsgBoxStyle.Critical)
        End If

    End Sub

    Private Sub lengthdeck_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles LengthTextBox.Validated
        If IsNumeric(LengthTextBox.Text) Then
            ' A non-positive or non-numeric length is replaced by 45 after a message.
            If LengthTextBox.Text <= 0 Then
                MsgBox("El valor de la longitud del tablero debe ser mayor a la unidad", MsgBoxStyle.Critical)
                LengthTextBox.Text = 45
            End If
        Else
            MsgBox("El valor de la longitud del tablero debe ser mayor a la unidad", MsgBoxStyle.Critical)
            LengthTextBox.Text = 45
        End If
    End Sub

    Private Sub deckcurvature_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurvatureTextBox.Validated
        If IsNumeric(CurvatureTextBox.Text) Then
            ' A negative or non-numeric curvature is replaced by 0, which means a straight deck.
            If CurvatureTextBox.Text < 0 Then
                MsgBox("El valor de la curvatura debe ser positivo", MsgBoxStyle.Critical)
                CurvatureTextBox.Text = 0
            End If
        Else
            MsgBox("El valor de la curvatura debe ser positivo", MsgBoxStyle.Critical)
            CurvatureTextBox.Text = 0
        End If
    End Sub

    Private Sub deckelevation_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElevationTextBox.TextChanged
        ' This check runs on every keystroke, so any non-numeric text is reset to 0 right away.
        If Not IsNumeric(ElevationTextBox.Text) Then
            MsgBox("The value of the elevation must be positive", MsgBoxStyle.Critical)
            ElevationTextBox.Text = 0
        End If

    End Sub


    Private Sub addpierlocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPierButton.Click
        ' The new row is labelled from the current row count and gets a blank position. That blank
        ' fails the grid's Validated check and is set to 0.
        PierGrid.Rows.Add("P" & (PierGrid.RowCount + 1), "")
    End Sub

    Private Sub deletepierlocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePierButton.Click
        ' The row is removed for each selected cell.
        For Each row In PierGrid.SelectedCells
            If row.Selected Then
                PierGrid.Rows.RemoveAt(row.RowIndex)
            End If
        Next
    End Sub

    Private Sub DataGridView1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PierGrid.Validated
        Dim noLong As Boolean = False
        ' Negative or non-numeric positions are set to 0, and only one message is shown for all of
        ' them.
        For i As Integer = 0 To PierGrid.Rows.Count - 1
            If IsNumeric(PierGrid.Rows(i).Cells(1).Value) Then
                If PierGrid.Rows(i).Cells(1).Value < 0 Then
                    noLong = True
                    PierGrid.Rows(i).Cells(1).Value = 0
                End If
            Else
                noLong = True
                PierGrid.Rows(i).Cells(1).Value = 0
            End If
        Next
        If noLong Then MsgBox("Las posiciones de apoyo deben ser numéricas y positivas", MsgBoxStyle.Critical)
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PierGrid.CellContentClick

    End Sub

End Class
