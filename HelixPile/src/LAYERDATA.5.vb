Partial Public Class LayerData
    Inherits Form

    ' Below this an OCR or Ko typed in is taken as not given; a row added to the grid starts one
    ' elevation step below the last one.
    Private Const SMALLNUM As Double = 0.0000001
    Private Const ElStep As Double = 1

    ''' <summary>
    ''' Refills LayerGrid2 from boring L, showing layer k in grid row k − 1, so layer 0 of the list
    ''' is never shown; GetBoringFromDG rebuilds the list with a blank layer at index 0 for the same
    ''' reason. _allowEdit stays True while cells are written, so DGV2_CellValidated returns at once
    ''' instead of writing each value back into _boringList and re-sorting.
    ''' </summary>
    Private Sub Update_DGV2(L As BoringHelpers.Boring)
        Dim k As Integer
        Dim LastTVIDX As Integer = L.Layers.Count - 1
        _allowEdit = True

        BoringNameTextBox.Text = L.Name
        XCoordinateTextBox.Text = L.X
        YCoordinateTextBox.Text = L.Y
        MaxValueBox.Text = L.Z

        Dim txtbox As String
        Dim KeepRows As Boolean = False
        Dim RowCount As Integer
        ' If clearing the rows throws and rows are left, KeepRows makes the loop below write over
        ' the existing rows and add rows only past their count.
        Try
            _layerTable.Rows.Clear()
            LayerGrid2.Rows.Clear()
        Catch ex As Exception
            If LayerGrid2.Rows.Count > 0 Then
                KeepRows = True
            End If
        End Try
        Try
            RowCount = LayerGrid2.Rows.Count
        Catch ex As Exception
            RowCount = 0
        End Try

        Try
            ' For a boring with Layers.Count = 4, LastTVIDX is 3 and layers 1 to 3 fill grid rows
            ' 0 to 2. Any exception, for example a SoilTypeIndex outside Sleeves, ends the filling
            ' at that layer and is swallowed.
            For k = 1 To LastTVIDX
                RowCount = LayerGrid2.Rows.Count
                If KeepRows = False Or k > RowCount Then
                    LayerGrid2.Rows.Add()
                End If
                LayerGrid2(0, k - 1).Value = L.Layers.Item(k).EL
                ' The soil column shows the name of the Sleeves entry at the layer's
                ' SoilTypeIndex; DGV2_CellValidated and GetBoringFromDG map the name back to an
                ' index by searching Sleeves.
                LayerGrid2(1, k - 1).Value = CountryLookup.Project3D.Sleeves.Item(L.Layers.Item(k).SoilTypeIndex).Name
                LayerGrid2(2, k - 1).Value = L.Layers.Item(k).OCR
                LayerGrid2(3, k - 1).Value = L.Layers.Item(k).Ko
                LayerGrid2.Rows(k - 1).Cells(3).Style.BackColor = Color.LightGray

                ' Column 15 holds an icon character, one of two depending on whether StageCount is
                ' 1; COL_EDIT_PRESSED reacts to clicks in this column.
                If UnitConversions.StageCount = 1 Then
                    LayerGrid2(15, k - 1).Value = ChrW(&HF45A)
                Else
                    LayerGrid2(15, k - 1).Value = ChrW(&HF358)
                End If

            Next
        Catch ex As Exception

        End Try

        Try
            ' A row whose elevation cell holds Nothing makes ToString throw while txtbox is still
            ' empty, and that row is removed; an exception from the removal reaches the outer Try
            ' and ends the sweep.
            For k = 0 To LayerGrid2.Rows.Count - 1
                Try
                    txtbox = ""
                    txtbox = LayerGrid2(0, k).Value.ToString
                Catch ex As Exception
                    If txtbox = "" Then
                        LayerGrid2.Rows.RemoveAt(k)
                    End If
                End Try
            Next
        Catch ex As Exception

        End Try

        ' The button is enabled only when the boring has at least one layer beyond the placeholder
        ' at index 0.
        If L.Layers.Count > 1 Then
            EditButton.Enabled = True
        Else
            EditButton.Enabled = False
        End If
        _allowEdit = False

    End Sub

    Private Sub DGV2_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles LayerGrid2.CellValidating
        Dim ActiveBoring As Integer
        Try
            ActiveBoring = BoringListBox.SelectedIndex + 1
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Writes a finished cell edit back into layer ActiveRow + 1 of the selected boring; list box
    ''' item i shows _boringList(i + 1), as UpdateBoringList fills it, hence the + 1 on
    ''' SelectedIndex. Text that fails to convert, or any other exception, goes to the Catch, which
    ''' puts the stored value back into the cell.
    ''' </summary>
    Private Sub DGV2_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles LayerGrid2.CellValidated
        ' Returns when the change was made by code in Update_DGV2 or DGV2_AddRow rather than typed
        ' by the user.
        If _allowEdit = True Then
            Exit Sub
        End If
        Dim ActiveBoring As Integer
        Dim ActiveColumn As Integer
        Dim ActiveRow As Integer
        Dim DGVTEXT As String
        Dim DGVDBL As Double
        Dim k As Integer
        Try
            ActiveBoring = BoringListBox.SelectedIndex + 1
            ActiveColumn = e.ColumnIndex
            ActiveRow = e.RowIndex
            ' sender is the grid, indexed late-bound by column and row; an empty cell makes
            ' ToString throw and goes straight to the Catch.
            DGVTEXT = sender(ActiveColumn, ActiveRow).Value.ToString
            Select Case ActiveColumn
                Case 0
                    DGVDBL = CDbl(DGVTEXT)
                    _boringList(ActiveBoring).Layers(ActiveRow + 1).EL = CDbl(DGVTEXT)
                    ' A new elevation can move the layer, so the list is re-sorted and the grid
                    ' redrawn so that row indices match layer indices again.
                    SortLayerData(_boringList(ActiveBoring))
                    Update_DGV2(_boringList(ActiveBoring))
                Case 1
                    ' The typed name is looked up in Sleeves from index 0; with no match the layer
                    ' keeps its soil type and nothing else changes.
                    For k = 0 To CountryLookup.Project3D.Sleeves.Count - 1
                        If DGVTEXT = CountryLookup.Project3D.Sleeves(k).Name Then
                            _boringList(ActiveBoring).Layers(ActiveRow + 1).SoilTypeIndex = k
                            If ActiveCheckBox.Checked Then
                                ' Ko = KoNormallyConsolidated · OCR ^ NormalisedOcr, rounded to 3
                                ' decimals, since ^ binds tighter than *. For example
                                ' KoNormallyConsolidated 0.5, OCR 4 and exponent 0.5 give 0.5 · 2
                                ' = 1.000.
                                DGVDBL = Math.Round(CountryLookup.Project3D.Sleeves(_boringList(ActiveBoring).Layers(ActiveRow + 1).SoilTypeIndex).KoNormallyConsolidated * _boringList(ActiveBoring).Layers(ActiveRow + 1).OCR ^ CountryLookup.Project3D.Sleeves(_boringList(ActiveBoring).Layers(ActiveRow + 1).SoilTypeIndex).NormalisedOcr, 3)
                                _boringList(ActiveBoring).Layers(ActiveRow + 1).Ko = DGVDBL
                                LayerGrid2(3, ActiveRow).Value = DGVDBL
                            End If
                            Exit Sub
                        End If
                    Next
                Case 2
                    DGVDBL = CDbl(DGVTEXT)
                    ' An OCR below SMALLNUM, zero and negative values included, is stored as 1, so
                    ' typing 0 gives the layer an OCR of 1.
                    If DGVDBL < SMALLNUM Then
                        DGVTEXT = 1
                    End If
                    _boringList(ActiveBoring).Layers(ActiveRow + 1).OCR = CDbl(DGVTEXT)
                    If ActiveCheckBox.Checked Then
                        ' Same formula as in the soil-type case, recomputed because the OCR it
                        ' depends on has just changed.
                        DGVDBL = Math.Round(CountryLookup.Project3D.Sleeves(_boringList(ActiveBoring).Layers(ActiveRow + 1).SoilTypeIndex).KoNormallyConsolidated * _boringList(ActiveBoring).Layers(ActiveRow + 1).OCR ^ CountryLookup.Project3D.Sleeves(_boringList(ActiveBoring).Layers(ActiveRow + 1).SoilTypeIndex).NormalisedOcr, 3)
                        _boringList(ActiveBoring).Layers(ActiveRow + 1).Ko = DGVDBL
                        LayerGrid2(3, ActiveRow).Value = DGVDBL
                    End If
                Case 3
                    DGVDBL = CDbl(DGVTEXT)
                    ' A Ko below SMALLNUM, negative values included, is stored as 0.
                    If DGVDBL < SMALLNUM Then
                        DGVTEXT = 0
                    End If
                    _boringList(ActiveBoring).Layers(ActiveRow + 1).Ko = CDbl(DGVTEXT)
            End Select
            ActiveRow = ActiveRow
        Catch ex As Exception
            ' Restores the cell from the stored layer for the numeric columns; for column 1
            ' DGVTEXT still holds the typed text, so that text is written back unchanged. Any
            ' failure here is swallowed.
            Try
                Select Case ActiveColumn
                    Case 0
                        DGVTEXT = _boringList(ActiveBoring).Layers(ActiveRow + 1).EL
                    Case 2
                        DGVTEXT = _boringList(ActiveBoring).Layers(ActiveRow + 1).OCR
                    Case 3
                        DGVTEXT = _boringList(ActiveBoring).Layers(ActiveRow + 1).Ko
                End Select
                LayerGrid2(ActiveColumn, ActiveRow).Value = DGVTEXT
            Catch ex0 As Exception

            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Runs when the user commits the grid's new row: appends a SoilLayer to the selected boring
    ''' and seeds it from the grid row at index Rows.Count − 1, with elevation ElStep lower, the
    ''' same OCR and Ko, and the soil type of the layer before it. Each value that cannot be read
    ''' falls back to SMALLNUM.
    ''' </summary>
    Private Sub DGV2_AddRow(ByVal s As Object, ByVal e As DataGridViewRowEventArgs) Handles LayerGrid2.UserAddedRow
        Dim LastLayerNum As Integer = _layerIndex
        Dim LayerNum As Integer = BoringListBox.SelectedIndex + 1
        Dim NewDGVRowIndex As Integer
        Dim DGVSoilIrd As Integer
        Dim KO As Double
        Dim OCR As Double
        Dim EL As Double
        NewDGVRowIndex = LayerGrid2.Rows.Count
        _layerTable.NewRow()
        NewDGVRowIndex = NewDGVRowIndex

        Try
            ' For example a seed elevation of 12.5 gives 11.5 for the new layer.
            EL = CDbl(LayerGrid2.Item(0, NewDGVRowIndex - 1).Value - ElStep)
        Catch ex As Exception
            EL = SMALLNUM
        End Try
        Try
            OCR = LayerGrid2(2, NewDGVRowIndex - 1).Value
        Catch ex As Exception
            OCR = SMALLNUM
        End Try
        Try
            KO = LayerGrid2.Item(3, NewDGVRowIndex - 1).Value
        Catch ex As Exception
            KO = SMALLNUM
        End Try
        Try
            _boringList(LayerNum).Layers.Add(New BoringHelpers.SoilLayer)
            ' The index is reused for the new layer's position in Layers; because of the
            ' placeholder at index 0, its grid row is one lower, DGVSoilIrd − 1.
            NewDGVRowIndex = _boringList(LayerNum).Layers.Count - 1
            _boringList(LayerNum).Layers(NewDGVRowIndex).EL = EL
            _boringList(LayerNum).Layers(NewDGVRowIndex).OCR = OCR
            _boringList(LayerNum).Layers(NewDGVRowIndex).Ko = KO
            ' If the boring had only the placeholder, the soil type is copied from layer 0.
            _boringList(LayerNum).Layers(NewDGVRowIndex).SoilTypeIndex = _boringList(LayerNum).Layers(NewDGVRowIndex - 1).SoilTypeIndex
            ' Set before the cell writes below so DGV2_CellValidated ignores them; it is reset at
            ' the end even when a write failed.
            _allowEdit = True
            Try
                DGVSoilIrd = NewDGVRowIndex
                LayerGrid2(0, DGVSoilIrd - 1).Value = _boringList(LayerNum).Layers.Item(DGVSoilIrd).EL
                LayerGrid2(1, DGVSoilIrd - 1).Value = CountryLookup.Project3D.Sleeves.Item(_boringList(LayerNum).Layers.Item(DGVSoilIrd).SoilTypeIndex).Name
                LayerGrid2(2, DGVSoilIrd - 1).Value = _boringList(LayerNum).Layers.Item(DGVSoilIrd).OCR
                LayerGrid2(3, DGVSoilIrd - 1).Value = _boringList(LayerNum).Layers.Item(DGVSoilIrd).Ko
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        _allowEdit = False
    End Sub

    ''' <summary>
    ''' Removes the row itself, rebuilds the boring's layers from the remaining rows with
    ''' GetBoringFromDG and re-sorts them. With one row or fewer in the grid the deletion is
    ''' cancelled, so the grid keeps at least one row.
    ''' </summary>
    Private Sub DGV2_UserDeletingRow(ByVal s As Object, ByVal e As DataGridViewRowCancelEventArgs) Handles LayerGrid2.UserDeletingRow
        Dim DelRowInd As Integer = e.Row.Index
        Dim BoringIndex As Integer = BoringListBox.SelectedIndex + 1
        If LayerGrid2.Rows.Count > 1 Then
            LayerGrid2.Rows.RemoveAt(DelRowInd)
            GetBoringFromDG(_boringList(BoringIndex), LayerGrid2)
            SortLayerData(_boringList(BoringIndex))
        Else
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Redraws the grid from the selected boring after a deletion, as long as a row remains.
    ''' </summary>
    Private Sub DGV2_UserDeletedRow(s As Object, e As DataGridViewRowEventArgs) Handles LayerGrid2.UserDeletedRow
        Dim DelRowInd As Integer = e.Row.Index
        Dim BoringIndex As Integer = BoringListBox.SelectedIndex + 1
        If LayerGrid2.Rows.Count >= 1 Then
            Update_DGV2(_boringList(BoringIndex))
        End If
    End Sub
    ''' <summary>
    ''' Records the list box count as the boring count and as LayerCounter, and passes the working
    ''' list with the project's borings to CopyTo of _boringList(0); an exception is swallowed and
    ''' leaves the later steps undone.
    ''' </summary>
    Private Sub GetLayerSections(ByVal ActiveBoring As Integer)

        Try
            _boringCount = BoringListBox.Items.Count
            _boringList(0).CopyTo(_boringList, CountryLookup.Project3D.Borings)
            SurfaceLineModule.LayerCounter = _boringCount
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the boring's layers from LayerGrid, one layer per _layerTable row after a blank
    ''' placeholder at index 0, mapping soil names through GetSoilNumber with LayerComboBox. X, Y
    ''' and Z are converted before the Try, so non-numeric text there reaches the caller as an
    ''' exception; a failure inside the loop shows the exception with the layer number reached.
    ''' </summary>
    Private Sub GetTemporaryBoring(ActiveBoring As Integer)
        Dim AllLayer As Integer
        Dim LayerNum As Integer
        Dim SoilIndex As String
        AllLayer = _layerTable.Rows.Count
        _boringList(ActiveBoring).X = XCoordinateTextBox.Text
        _boringList(ActiveBoring).Y = YCoordinateTextBox.Text
        _boringList(ActiveBoring).Z = MaxValueBox.Text
        Try
            _boringList(ActiveBoring).Layers.Clear()
            _boringList(ActiveBoring).Layers.Add(New BoringHelpers.SoilLayer)
            For LayerNum = 1 To AllLayer
                _boringList(ActiveBoring).Layers.Add(New BoringHelpers.SoilLayer)
                _boringList(ActiveBoring).Layers(LayerNum).EL = LayerGrid.Item(LayerNum - 1, 0)
                SoilIndex = LayerGrid.Item(LayerNum - 1, 1)
                _boringList(ActiveBoring).Layers(LayerNum).SoilTypeIndex = GetSoilNumber(SoilIndex, LayerComboBox)
                _boringList(ActiveBoring).Layers(LayerNum).OCR = LayerGrid.Item(LayerNum - 1, 2)
                _boringList(ActiveBoring).Layers(LayerNum).Ko = LayerGrid.Item(LayerNum - 1, 3)
            Next
        Catch ex As Exception
            MsgBox(ex.ToString & vbNewLine & "Layer: " & LayerNum)
        End Try
    End Sub
    ''' <summary>
    ''' Sorts the layers by elevation and refreshes the grid only when the sort returns True; if the
    ''' sort throws, the exception is shown and Passed stays False, so the grid is left as it was.
    ''' </summary>
    Private Sub SortLayerData(ByRef L As BoringHelpers.Boring)
        Dim Passed As Boolean
        Try
            Passed = L.SortLayersBasedOnElevation
        Catch ex As Exception
            MsgBox(ex)
        End Try
        Try
            If Passed = True Then
                Update_DGV2(L)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Inverse of Update_DGV2: clears the layers, adds the placeholder at index 0, then builds
    ''' layer k from grid row k − 1 for all rows except the last. With 4 grid rows, rows 0 to 2
    ''' become layers 1 to 3. A soil name not found in Sleeves leaves the layer's default
    ''' SoilTypeIndex, and an exception leaves the list built only up to that row.
    ''' </summary>
    Private Sub GetBoringFromDG(ByRef L As BoringHelpers.Boring, ByRef DGV As DataGridView)

        Try
            Dim LastLayerIdx As Integer = DGV.Rows.Count - 1
            L.Layers.Clear()
            L.Layers.Add(New BoringHelpers.SoilLayer)
            For k = 1 To LastLayerIdx
                L.Layers.Add(New BoringHelpers.SoilLayer)
                L.Layers(k).EL = DGV(0, k - 1).Value
                L.Layers(k).OCR = DGV(2, k - 1).Value
                L.Layers(k).Ko = DGV(3, k - 1).Value

                Dim txtKoY As String = DGV(1, k - 1).Value
                For i = 0 To CountryLookup.Project3D.Sleeves.Count - 1
                    If txtKoY = CountryLookup.Project3D.Sleeves(i).Name Then
                        L.Layers(k).SoilTypeIndex = i
                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' List box item i shows BORINGS(i + 1), since index 0 is left out; every handler that adds 1
    ''' to SelectedIndex relies on this mapping. BeginUpdate and EndUpdate keep the box from
    ''' redrawing per item.
    ''' </summary>
    Private Sub UpdateBoringList(ByRef BORINGS As List(Of BoringHelpers.Boring))
        Dim N As Integer = BORINGS.Count - 1
        BoringListBox.BeginUpdate()
        BoringListBox.Items.Clear()
        For k = 1 To N
            BoringListBox.Items.Add(BORINGS.Item(k).Name)
        Next
        BoringListBox.EndUpdate()

    End Sub

    Private Sub BTNdelBoring_Click(sender As Object, e As EventArgs) Handles DeleteBoringButton.Click
        Dim fbe As Integer
        Dim Msg As String = My.Resources.RemoveBoringMessage
        Msg += My.Resources.WHint
        Dim ActiveBoring As Integer
        Try
            ActiveBoring = BoringListBox.SelectedIndex + 1
            ' Deletion is offered only while more than one boring beyond index 0 exists, so the
            ' last one cannot be removed.
            If _boringList.Count - 1 > 1 Then
                Dim ExitANS As Integer = MsgBox(Msg, vbYesNoCancel, UnitConversions.AppTitle & My.Resources.RemoveBoring)
                If ExitANS = vbYes Then
                    _boringList.RemoveAt(ActiveBoring)
                    fbe = Math.Max(0, Math.Min(ActiveBoring - 1, _boringList.Count - 1))
                    Update_DGV2(_boringList(fbe))
                    BoringListBox.Items.RemoveAt(ActiveBoring - 1)
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' Runs whether or not a boring was removed, re-selecting a valid boring. For example
            ' with _boringList.Count 3 after deleting boring 3, fbe = Min(3, 2) = 2 and list item
            ' 1 is selected.
            fbe = Math.Max(0, Math.Min(ActiveBoring, _boringList.Count - 1))
            Update_DGV2(_boringList(fbe))
            BoringListBox.SelectedIndex = fbe - 1
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the soil editor for the soil type of the layer in the grid's current row; any failure,
    ''' such as no current row, is swallowed.
    ''' </summary>
    Private Sub EditSoilPropertiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditSoilPropertiesMenuItem.Click
        Try
            Dim ActiveBoring As Integer
            Dim ActiveLayer As Integer
            Dim ActiveSoil As Integer
            ActiveBoring = BoringListBox.SelectedIndex + 1
            ActiveLayer = LayerGrid2.CurrentRow.Index + 1
            ActiveSoil = _boringList(ActiveBoring).Layers(ActiveLayer).SoilTypeIndex
            Call (New SoilData(UnitConversions.SelectedLoadCase, ActiveSoil, True)).ShowDialog()

        Catch ex As Exception

        End Try


    End Sub

    Private Sub DGV2_MouseClick(sender As Object, e As MouseEventArgs) Handles LayerGrid2.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu opens at the click point, which is given relative to the grid.
            LayerContextMenu.Show(sender, e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Localizes the form, then each item of the layer context menu, passing the form's Name.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
        For Each tool As ToolStripMenuItem In LayerContextMenu.Items
            FormLocalizer.InitToolMenuItem(tool, Name)
        Next
    End Sub

    Private Sub BTN_DeleteLayer_Click(sender As Object, e As EventArgs) Handles DeleteLayerButton.Click
        Dim rowIndex As Integer
        Dim TotLayNum As Integer
        Dim LayerNum As Integer
        rowIndex = LayerGrid2.CurrentRow.Index
        LayerNum = BoringListBox.SelectedIndex + 1
        TotLayNum = LayerGrid2.Rows.Count
        Try
            ' And evaluates every condition. A boring whose Layers holds 3 entries, placeholder
            ' included, passes; one with 2 entries is refused with a hint, so a boring keeps at
            ' least one real layer.
            If TotLayNum > 1 And (rowIndex < 0) = False And _boringList(LayerNum).Layers.Count - 1 > 1 Then
                LayerGrid2.Rows.RemoveAt(rowIndex)
                ' The row is removed from the grid first, then the layers are rebuilt from the
                ' grid, sorted and redrawn.
                GetBoringFromDG(_boringList(LayerNum), LayerGrid2)
                SortLayerData(_boringList(LayerNum))
                Update_DGV2(_boringList(LayerNum))

            Else
                MsgBox(My.Resources.LayerDataHint, , My.Resources.StatusError)

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A click in column 15 opens the soil editor for the current row's soil; afterwards the soil
    ''' names in ProfileColumn are reloaded from Sleeves starting at index 1, and the grid is
    ''' redrawn from _boringList(_baseIndex).
    ''' </summary>
    Private Sub COL_EDIT_PRESSED(sender As Object, e As DataGridViewCellMouseEventArgs) Handles LayerGrid2.CellMouseClick
        If e.ColumnIndex = 15 Then
            Try

                Dim ActiveBoring As Integer
                Dim ActiveLayer As Integer
                Dim ActiveSoil As Integer
                ActiveBoring = BoringListBox.SelectedIndex + 1
                ActiveLayer = LayerGrid2.CurrentRow.Index + 1
                ActiveSoil = _boringList(ActiveBoring).Layers(ActiveLayer).SoilTypeIndex
                Call (New SoilData(UnitConversions.SelectedLoadCase, ActiveSoil, True)).ShowDialog()
                Try
                    ProfileColumn.Items.Clear()
                    For k As Integer = 1 To CountryLookup.Project3D.Sleeves.Count - 1
                        ProfileColumn.Items.Add(CountryLookup.Project3D.Sleeves.Item(k).Name)
                    Next
                    Update_DGV2(_boringList(_baseIndex))
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' The first item is the undefined entry, so combo index i + 1 stands for SPTs(i);
    ''' BTN_EditSPT_Click subtracts 1 for this. A Nothing or empty list leaves only that entry.
    ''' </summary>
    Private Sub UpdateSPTrecs(ByRef SPTs As List(Of SptAnalysis.BoringRecord), ByRef CBSPT As ComboBox)
        Dim j As Integer
        CBSPT.Items.Clear()
        CBSPT.Items.Add(My.Resources.Global_Undefined)
        If SPTs IsNot Nothing Then
            If SPTs.Count > 0 Then
                j = SPTs.Count - 1
                For i = 0 To j
                    CBSPT.Items.Add(SPTs(i).Name)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same layout as UpdateSPTrecs with a none entry first; an empty list gives j = −1 and the
    ''' loop does not run.
    ''' </summary>
    Private Sub UpdateCPTrecs(ByRef CPTs As List(Of CptAnalysis.CptSounding), ByRef CBCPT As ComboBox)
        Dim j As Integer
        CBCPT.Items.Clear()
        CBCPT.Items.Add(My.Resources.STR_None)
        If CPTs IsNot Nothing Then
            j = CPTs.Count - 1
            For i = 0 To j
                CBCPT.Items.Add(CPTs(i).Name)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Opens the SPT dialog on the selected record, or on −1 when there are no records, and when it
    ''' returns True reloads the combo and chooses a selection. With the option box checked, the
    ''' boring's SPTindex is then set from CptCombo's selection minus 1.
    ''' </summary>
    Private Sub BTN_EditSPT_Click(sender As Object, e As EventArgs) Handles EditSptButton.Click
        Dim OldSelectedSPTIndex As Integer = SptCombo.SelectedIndex
        Dim SPTindex As Integer = -1
        Dim layerindex As Integer
        If CountryLookup.Project3D.SptRecords IsNot Nothing Then
            SPTindex = SptCombo.SelectedIndex - 1
        End If
        If (New FRM_SPT(UnitConversions.SelectedLoadCase, SPTindex)).GetValues = True Then
            UpdateSPTrecs(CountryLookup.Project3D.SptRecords, SptCombo)
            ' When the dialog started without a record and records now exist, the first record,
            ' combo index 1, is selected.
            If (SPTindex < 0) And (CountryLookup.Project3D.SptRecords.Count - 1 < 0) = False Then
                SptCombo.SelectedIndex = 1
            Else
                ' Otherwise the old index is clamped to 0..Count, which allows for the leading
                ' entry; for example an old index of 5 with 3 records gives 3.
                OldSelectedSPTIndex = Math.Max(0, OldSelectedSPTIndex)
                OldSelectedSPTIndex = Math.Min(OldSelectedSPTIndex, CountryLookup.Project3D.SptRecords.Count)
                SptCombo.SelectedIndex = OldSelectedSPTIndex
            End If
            If OptionCheckBox.Checked = True Then
                layerindex = BoringListBox.SelectedIndex + 1

                _boringList(layerindex).SPTindex = CptCombo.SelectedIndex - 1
            End If
        End If

    End Sub


End Class
