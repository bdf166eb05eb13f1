Friend Class BridgeEditorForm
    ''' <summary>
    ''' Working copy that every handler and the child editor dialogs act on; it starts as a new
    ''' BridgeModel and the constructor may replace it.
    ''' </summary>
    Public Bridge As BridgeModel = New BridgeModel() 'Trial copy that progressively collects the user input
    ''' <summary>
    ''' Holds the caller's reference and is only touched in the constructor and the OK handler, so
    ''' closing through Cancel copies nothing back into it.
    ''' </summary>
    Public _originalBridge As BridgeModel 'this is the real bridge: it is only updated by the form when the user click ok

    'Initilization procedure when the form is loaded
    Public Sub New(ByRef materials As SummaryTableBuilder.DesignSection, ByRef [structure] As BridgeModel)
        ' Initialize the components
        InitializeComponent()

        'pass the original object
        _originalBridge = [structure]

        'create a trial object compatible with original
        If _originalBridge.IsContinuous = False Then
            ' When the original's IsContinuous is False, the trial is filled by createDefaultNEW
            ' from the materials section instead of being copied from the original.
            Bridge.createDefaultNEW(materials)
        Else
            ' Otherwise the trial is what copyMe returns; the DirectCast throws
            ' InvalidCastException if that object is not a BridgeModel.
            Bridge = DirectCast(_originalBridge.copyMe, BridgeModel)
        End If

        'load the object into the form
        BridgeViewBinder.LoadBridgeonForm(Me, Bridge)

    End Sub

    'Pier location subroutines
    Private Sub addpierlocation_Click(a As Object, b As EventArgs) Handles AddPierButton.Click
        ' The label is computed before the row is added, e.g. with 2 rows the new one is "Location
        ' 3"; its value cell starts empty, which the Validated handler later turns into 0.0 with a
        ' warning.
        PierGrid.Rows.Add("Location " & (PierGrid.RowCount + 1), "")
    End Sub

    Private Sub deletepierlocation_Click(a As Object, b As EventArgs) Handles DeletePierButton.Click
        For Each cell In PierGrid.SelectedCells
            If cell.RowIndex >= 0 AndAlso cell.Selected Then PierGrid.Rows.RemoveAt(cell.rowindex)
        Next
    End Sub

    Private Sub DataGridView_Validated(a As Object, b As EventArgs) Handles PierGrid.Validated
        Dim mistake As Boolean = False
        ' Every row's value column (index 1) is checked, and any non-numeric or negative entry is
        ' replaced by 0.0, e.g. "abc" and "-3" both become 0.0 while "2.5" is kept.
        For i As Integer = 0 To PierGrid.Rows.Count - 1 Step 1
            If IsNumeric(PierGrid.Rows(i).Cells(1).Value) Then
                ' The late-bound comparison is only reached after IsNumeric succeeds, and "Not ...
                ' >= 0.0" is what catches negative numbers.
                If Not PierGrid.Rows(i).Cells(1).Value >= 0.0 Then mistake = True : PierGrid.Rows(i).Cells(1).Value = 0.0
            Else
                mistake = True : PierGrid.Rows(i).Cells(1).Value = 0.0
            End If
        Next
        ' One message is shown after the loop, however many cells were reset.
        If mistake = True Then MsgBox("Please, input numeric values superior or equal to zero into the table.", vbExclamation + vbOKOnly)

        ' The corrected grid is passed with the trial copy to loadBridgeGeoOnModel and then to
        ' LoadBridgeonForm, the same pair the geometry text boxes call.
        BridgeViewBinder.loadBridgeGeoOnModel(Me, Bridge)
        BridgeViewBinder.LoadBridgeonForm(Me, Bridge)
    End Sub

    'Subroutine to update cross-section drawing
    Public Sub GraphicsUpdateGeom()

        'Horizontal cross-section
        If IsNothing(Bridge) = False Then
            ' CreateGraphics draws at once outside a Paint event; the Paint handlers below draw
            ' the same views with the event's Graphics.
            Bridge.Deck.DeckPlanGeometry.Draw2DSection(HorizontalPreview, HorizontalPreview.CreateGraphics)
        End If

        'Vertical deck cross-section
        If IsNothing(Bridge) = False Then
            ' The vertical view takes decklength from the plan geometry, so both previews use the
            ' same deck length.
            Bridge.Deck.DeckVerticalGeometry.Draw2DSection(VerticalPreview, VerticalPreview.CreateGraphics, Bridge.Deck.DeckPlanGeometry.decklength)
        End If


    End Sub

    'Subroutines when the user changes geometry properties
    Private Sub lengthdeck_Validated(a As Object, b As EventArgs) Handles LengthBox.Validated
        ' Non-numeric text or a value of 8 or less is reset to 45 after a message, e.g. "8"
        ' becomes 45 while "8.5" is kept.
        If IsNumeric(LengthBox.Text) Then
            If LengthBox.Text <= 8 Then
                MsgBox("Please, input a value larger than 8 meters.", vbExclamation + vbOKOnly)
                LengthBox.Text = 45
            End If
        Else
            MsgBox("Please, input a value larger than 8 meters.", vbExclamation + vbOKOnly)
            LengthBox.Text = 45
        End If
        BridgeViewBinder.loadBridgeGeoOnModel(Me, Bridge)
        BridgeViewBinder.LoadBridgeonForm(Me, Bridge)
        GraphicsUpdateGeom()
    End Sub
    Private Sub deckcurvature_Validated(a As Object, b As EventArgs) Handles CurvatureBox.Validated
        If IsNumeric(CurvatureBox.Text) Then
            ' Only values below 8 are rejected here, so "8" is kept and "5" or non-numeric text
            ' becomes 0.
            If CurvatureBox.Text < 8 Then
                MsgBox("Please, input a value larger or equal to 8 meters.", vbExclamation + vbOKOnly)
                CurvatureBox.Text = 0
            End If
        Else
            MsgBox("Please, input a value larger or equal to 8 meters.", vbExclamation + vbOKOnly)
            CurvatureBox.Text = 0
        End If
        BridgeViewBinder.loadBridgeGeoOnModel(Me, Bridge)
        BridgeViewBinder.LoadBridgeonForm(Me, Bridge)
        GraphicsUpdateGeom()
    End Sub
    ''' <summary>
    ''' Despite its name this runs on Validated; any numeric value, negatives included, is kept and
    ''' only non-numeric text is reset to 0.
    ''' </summary>
    Private Sub deckelevation_TextChanged(a As Object, b As EventArgs) Handles ElevationBox.Validated
        If Not IsNumeric(ElevationBox.Text) Then
            MsgBox("Please, only input numeric values", vbExclamation + vbOKOnly)
            ElevationBox.Text = 0
        End If
        BridgeViewBinder.loadBridgeGeoOnModel(Me, Bridge)
        BridgeViewBinder.LoadBridgeonForm(Me, Bridge)
        GraphicsUpdateGeom()
    End Sub

    'Subroutine that hopefully is performed when the graphs need updating
    Private Sub PICB_horizontal_Paint(a As Object, b As PaintEventArgs) Handles HorizontalPreview.Paint
        If IsNothing(Bridge) = False Then
            Bridge.Deck.DeckPlanGeometry.Draw2DSection(HorizontalPreview, b.Graphics)
        End If
    End Sub
    Private Sub PCB_vertical_paint(a As Object, b As PaintEventArgs) Handles VerticalPreview.Paint

        If IsNothing(Bridge) = False Then
            Bridge.Deck.DeckVerticalGeometry.Draw2DSection(VerticalPreview, b.Graphics, Bridge.Deck.DeckPlanGeometry.decklength)
        End If

    End Sub

    Private Sub DGV_spans_CellContentClick(ByVal a As System.Object, ByVal b As System.Windows.Forms.DataGridViewCellEventArgs) Handles SpanGrid.CellContentClick

        'If click on column 2 then open form. First we check that is a button column.
        If TypeOf DirectCast(a, DataGridView).Columns(b.ColumnIndex) Is DataGridViewButtonColumn Then

            ' The clicked row index selects the span in Bridge.Deck.spans that the dialog
            ' receives; ShowDialog blocks until that dialog closes.
            Dim form As HelixPile.Form_spanEdit = New HelixPile.Form_spanEdit(Bridge.Deck.spans(b.RowIndex))
            form.ShowDialog()

        End If

    End Sub
    Private Sub DGV_piers_CellContentClick(ByVal a As System.Object, ByVal b As System.Windows.Forms.DataGridViewCellEventArgs) Handles PiersGrid.CellContentClick

        ' RowIndex > -1 ignores clicks on the column header row, which report -1.
        If TypeOf DirectCast(a, DataGridView).Columns(b.ColumnIndex) Is DataGridViewButtonColumn AndAlso b.RowIndex > -1 Then
            Dim form As PierEditorForm = New PierEditorForm(0)
            form.ShowDialog()
        End If
    End Sub
    Private Sub DGV_abutments_CellContentClick(ByVal a As System.Object, ByVal b As System.Windows.Forms.DataGridViewCellEventArgs) Handles AbutmentGrid.CellContentClick

        If TypeOf DirectCast(a, DataGridView).Columns(b.ColumnIndex) Is DataGridViewButtonColumn Then
            ' Row 0 maps to StartAbutment and row 1 to EndAbutment; clicks on any other row open
            ' nothing.
            If b.RowIndex = 0 Then
                Dim form As HelixPile.Form_AbutmentEdit = New HelixPile.Form_AbutmentEdit(Bridge.StartAbutment)
                form.ShowDialog()
            ElseIf b.RowIndex = 1 Then
                Dim form As HelixPile.Form_AbutmentEdit = New HelixPile.Form_AbutmentEdit(Bridge.EndAbutment)
                form.ShowDialog()
            End If
        End If
    End Sub

    'Subroutine linked to the OK button
    Private Sub BTNOk_Click(a As Object, b As EventArgs) Handles OkButton.Click

        'Save object into original
        _originalBridge.IsContinuous = True
        ' IsContinuous is set before the trial copy is copied into the original; the constructor
        ' branches on this flag when the form is opened again.
        _originalBridge.copyFromExisting(Bridge)

        Me.Close()
    End Sub

    'Subroutine linked to the cancel button
    Private Sub BTNCancel_Click(a As Object, b As EventArgs) Handles CancelButton.Click
        ' Closes without calling copyFromExisting, so edits made to the trial copy are not copied
        ' to _originalBridge.
        Me.Close()
    End Sub

End Class
