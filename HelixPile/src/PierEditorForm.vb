''' <summary>
''' Edits a working list of Pile objects that the constructor fills with copyMe copies of
''' UnitConversions.ResultsStore.Entries, and OK writes copies of that list back to the store.
''' SectionList holds one name per pile in the same order, and its SelectedIndex picks the pile that
''' every handler reads and writes. LoadPierToForm pushes a pile into the check boxes and the
''' columns grid. loadFormToPier pulls them back into the selected pile and runs from the check box
''' and grid handlers. Sub-dialogs get the selected pile's own objects, and Cancel closes without
''' writing the list back.
''' </summary>
Class PierEditorForm
    ''' <summary>
    ''' Index i here matches item i of SectionList, because the constructor and updateListBox
    ''' rebuild the items from this list in order.
    ''' </summary>
    Dim piers As New List(Of Pile)
    ''' <summary>
    ''' lp must be a valid index into the copied list, or setting SelectedIndex and indexing piers
    ''' throws.
    ''' </summary>
    Sub New(ByRef lp As Integer)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        'copy of the piers.
        For i = 0 To UnitConversions.ResultsStore.Entries.Count - 1
            piers.Add(UnitConversions.ResultsStore.Entries(i).copyMe)
        Next
        'update the Listbox.
        For i = 0 To piers.Count - 1
            SectionList.Items.Add(piers(i).name)
        Next
        ' Moving the selection from -1 raises SelectedIndexChanged, which fills SectionNameBox and
        ' loads the pier before the explicit load below runs.
        SectionList.SelectedIndex = lp

        LoadPierToForm(piers(SectionList.SelectedIndex))
    End Sub


    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' The store is cleared and refilled, so it ends with the same count and order as the
        ' working list, including any added or deleted sections.
        UnitConversions.ResultsStore.Entries.Clear()
        For i = 0 To piers.Count - 1
            UnitConversions.ResultsStore.Entries.Add(piers(i).copyMe)
        Next
        Me.Close()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub


    Private Sub BTN_editCapBeam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditCapBeamButton.Click
        ' The dialog receives the selected pile's Cap object itself, so its edits land in the
        ' working copy.
        Dim Form_capEditialog As New HelixPile.Form_capEdit(piers(SectionList.SelectedIndex).Cap)
        Form_capEditialog.ShowDialog()
    End Sub

    Private Sub BTN_editCommonFoundation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditCommonFoundationButton.Click
        Dim iop As New FootingDesignForm(1, piers(SectionList.SelectedIndex).PileCap, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.UnitSystem, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage, False, -1, -1, -1, UnitConversions.SelectedLoadCase)
    End Sub

    Private Sub CHBX_AlignWithDeck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlignWithDeckCheck.CheckedChanged
        ' The deck offset can be edited only while the pier is not aligned with the deck.
        If AlignWithDeckCheck.Checked Then
            DeckOffsetLabel.Enabled = False
            DeckOffsetBox.Enabled = False
        Else
            DeckOffsetLabel.Enabled = True
            DeckOffsetBox.Enabled = True
        End If
    End Sub

    Private Sub CHBX_hasCapBeam_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HasCapBeamCheck.CheckedChanged
        If HasCapBeamCheck.Checked Then
            EditCapBeamButton.Enabled = True
        Else
            EditCapBeamButton.Enabled = False
        End If
        loadFormToPier()
    End Sub

    Private Sub CHBX_commonFoundation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommonFoundationCheck.CheckedChanged
        If CommonFoundationCheck.Checked Then
            EditCommonFoundationButton.Enabled = True
            FoundationLabel.Enabled = True
            FoundationCombo.Enabled = True
        Else
            EditCommonFoundationButton.Enabled = False
            FoundationLabel.Enabled = False
            FoundationCombo.Enabled = False
        End If
        loadFormToPier()

    End Sub
   
    Private Sub DGV_columns_CellValidate(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ColumnsGrid.CellValidated
        ' Only column 0 holds a value, because columns 1 and 2 are edit buttons.
        If e.ColumnIndex = 0 Then
            validateCoordinate(ColumnsGrid, e.RowIndex, e.ColumnIndex)
        End If
        loadFormToPier()

    End Sub

    Private Sub DGV_columns_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ColumnsGrid.CellContentClick
        ' Row -1 is the header row, so header clicks are ignored.
        If TypeOf Me.ColumnsGrid.Columns(e.ColumnIndex) Is DataGridViewButtonColumn AndAlso e.RowIndex > -1 Then
            ' Grid row i maps to Bents(i) and PileCaps(i) because LoadPierToForm adds one row per
            ' bent in order.
            If e.ColumnIndex = 1 Then
                Dim pierDialog As New HelixPile.Form_pierEdit(piers(SectionList.SelectedIndex).Bents(e.RowIndex))
                pierDialog.ShowDialog()
            ElseIf e.ColumnIndex = 2 Then
                Dim footingDialog As New FootingDesignForm(1, piers(SectionList.SelectedIndex).PileCaps(e.RowIndex), CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.UnitSystem, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage, False, -1, -1, -1, UnitConversions.SelectedLoadCase)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the four check box states and each grid row's column 0 value into
    ''' Bents(i).startpoint.Y of the selected pier, so the grid must not have more rows than the
    ''' pier has bents.
    ''' </summary>
    Public Sub loadFormToPier()

        piers(SectionList.SelectedIndex).IsHinged = FixedFoundationCheck.Checked
        piers(SectionList.SelectedIndex).HasCapBeam = HasCapBeamCheck.Checked
        ' The check boxes map to properties as written here: FixedFoundationCheck to IsHinged and
        ' CommonFoundationCheck to FoundationsDisabled.
        piers(SectionList.SelectedIndex).FoundationsDisabled = CommonFoundationCheck.Checked
        piers(SectionList.SelectedIndex).IsRotated = AlignWithDeckCheck.Checked
        'replace coordinates of the rafts.
        For i = 0 To ColumnsGrid.RowCount - 1
            piers(SectionList.SelectedIndex).Bents(i).startpoint.Y = CDbl(ColumnsGrid.Rows(i).Cells(0).Value)
        Next


    End Sub

    ''' <summary>
    ''' Sets the enabled states directly instead of relying on the check box handlers, because
    ''' assigning Checked its current value raises no CheckedChanged.
    ''' </summary>
    Public Sub LoadPierToForm(ByVal prj As Pile)

        FixedFoundationCheck.Checked = prj.IsHinged
        HasCapBeamCheck.Checked = prj.HasCapBeam
        If HasCapBeamCheck.Checked Then
            EditCapBeamButton.Enabled = True
        Else
            EditCapBeamButton.Enabled = False
        End If

        CommonFoundationCheck.Checked = prj.FoundationsDisabled

        If CommonFoundationCheck.Checked Then
            EditCommonFoundationButton.Enabled = True
            FoundationLabel.Enabled = True
            FoundationCombo.Enabled = True
        Else
            EditCommonFoundationButton.Enabled = False
            FoundationLabel.Enabled = False
            FoundationCombo.Enabled = False
        End If

        AlignWithDeckCheck.Checked = prj.IsRotated
        If AlignWithDeckCheck.Checked Then
            DeckOffsetLabel.Enabled = False
            DeckOffsetBox.Enabled = False
        Else
            DeckOffsetLabel.Enabled = True
            DeckOffsetBox.Enabled = True
            ' The offset text is refreshed only when not aligned, so an aligned pier leaves the
            ' box holding its previous text.
            DeckOffsetBox.Text = prj.Offset
        End If

        ' Rebuilds the grid from scratch so that row i always shows Bents(i), with both button
        ' cells captioned "Edit".
        ColumnsGrid.Rows.Clear()
        For i = 0 To prj.Bents.Count - 1
            ColumnsGrid.Rows.Add(prj.Bents(i).startpoint.Y, "Edit", "Edit")
        Next


    End Sub

    Private Sub BTN_editPierDeckConn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditPierDeckConnButton.Click
        Dim form_deckPierConn_DPconn As New BearingConnectionForm(piers(SectionList.SelectedIndex))
        form_deckPierConn_DPconn.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs on Validated, when focus leaves the box. If another pier already has the name, the box
    ''' is reset to the old name, so renaming B to an existing A leaves B.
    ''' </summary>
    Private Sub TXT_sectionName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SectionNameBox.Validated
        Dim isUniqueName As Boolean = True
        For i = 0 To piers.Count - 1
            If SectionNameBox.Text = piers(i).name And i <> SectionList.SelectedIndex = True Then
                isUniqueName = False
            End If
        Next
        If isUniqueName = False Then
            MsgBox("the section name already exist.", MsgBoxStyle.Critical)
            SectionNameBox.Text = piers(SectionList.SelectedIndex).name
        Else
            piers(SectionList.SelectedIndex).name = SectionNameBox.Text
        End If


        ' The list item takes the box text in both cases, which after a rejection is the old name
        ' again.
        SectionList.Items(SectionList.SelectedIndex) = SectionNameBox.Text

    End Sub


    Private Sub addpiercopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPierCopyButton.Click
        If SectionList.SelectedIndex > -1 Then
            ' The copy is appended at the end with a "_Copy" suffix, so "P1" becomes "P1_Copy",
            ' and updateListBox then selects it.
            piers.Add(piers(SectionList.SelectedIndex).copyMe)
            piers(piers.Count - 1).name = piers(SectionList.SelectedIndex).name & "_Copy"
            updateListBox(piers.Count - 1)
        Else
            MsgBox("Please select a section to copy first.", MsgBoxStyle.OkOnly)
        End If
    End Sub

    Private Sub AddSection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSectionButton.Click
        ' The default name uses the count before adding, so with three piers the new one is
        ' "empty3".
        piers.Add(New Pile("empty" + CStr(piers.Count)))
        updateListBox(piers.Count - 1)
    End Sub

    Private Sub DeleteSection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteSectionButton.Click
        ' At least one pier is kept, because the handlers index piers by SelectedIndex. After a
        ' deletion, the first pier is selected.
        If piers.Count = 1 Then
            MsgBox("the list is already empty", MsgBoxStyle.Critical)
            Exit Sub
        End If
        piers.RemoveAt(SectionList.SelectedIndex)
        updateListBox(0)
    End Sub

    ''' <summary>
    ''' Items.Clear drops the selection to -1, which the SelectedIndexChanged guard skips. Setting
    ''' index then reloads the form for that pier.
    ''' </summary>
    Public Sub updateListBox(ByVal index)

        SectionList.Items.Clear()
        For i = 0 To piers.Count - 1
            SectionList.Items.Add(piers(i).name)
        Next
        SectionList.SelectedIndex = index
    End Sub


    Private Sub LSB_piercomponents_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SectionList.SelectedIndexChanged
        If SectionList.SelectedIndex > -1 Then
            SectionNameBox.Text = piers(SectionList.SelectedIndex).name
            LoadPierToForm(piers(SectionList.SelectedIndex))
        End If
    End Sub

    Private Sub CHBX_fixedFoundation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FixedFoundationCheck.CheckedChanged
        loadFormToPier()
    End Sub

    ''' <summary>
    ''' With no selected cell, a new bent at the origin is added. Otherwise, only the first selected
    ''' cell's bent is copied, because of Exit For.
    ''' </summary>
    Private Sub BTN_addColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddColumnButton.Click
        If ColumnsGrid.SelectedCells.Count < 1 Then
            piers(SectionList.SelectedIndex).Bents.Add(New HelixPile.Bent(New HelixPile.pointLornetia(0, 0, 0, 0), 1, 0))
        Else
            For Each cell In ColumnsGrid.SelectedCells
                piers(SectionList.SelectedIndex).Bents.Add(piers(SectionList.SelectedIndex).Bents(cell.RowIndex).copyMe)
                Exit For
            Next
        End If
        ColumnsGrid.Rows.Add(New String() {0, "Edit", "Edit"})
        ' Reloading rebuilds the grid from Bents, so it replaces the row added just above.
        LoadPierToForm(piers(SectionList.SelectedIndex))
    End Sub

    Private Sub BTN_deleteColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteColumnButton.Click
        For Each cell In ColumnsGrid.SelectedCells
            If cell.Selected Then
                piers(SectionList.SelectedIndex).Bents.RemoveAt(cell.RowIndex)
                ColumnsGrid.Rows.RemoveAt(cell.RowIndex)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A non-numeric cell is reset to 0 after the message, so the later CDbl in loadFormToPier
    ''' reads a number.
    ''' </summary>
    Public Sub validateCoordinate(ByVal grid As System.Windows.Forms.DataGridView, ByVal rowIndex As Integer, ByVal columnIndex As Integer)
        If IsNumeric(grid.Rows(rowIndex).Cells(columnIndex).Value) = False Then
            MsgBox("wrong format.. type in a number", MsgBoxStyle.Critical)
            grid.Rows(rowIndex).Cells(columnIndex).Value = 0
        End If
    End Sub
End Class
