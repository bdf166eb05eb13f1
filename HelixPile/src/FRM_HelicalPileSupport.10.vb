Partial Public Class FRM_HelicalPileSupport
    Inherits Form

    ''' <summary>
    ''' Runs after a CellGrid cell value is committed. IsDirty works as a guard: InitiateDataGridSC
    ''' and UpdateCheckboxStatus set it False while they write cells, so their writes skip the
    ''' linking logic. A column 2 tick links a row to the row above only when both rows name
    ''' sections whose NonHelicalSections value is 2, or both 15.
    ''' </summary>
    Public Sub dataGridView1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles CellGrid.CellValueChanged
        ' AdjustForEmptyLI runs on every value change, before the IsDirty check, whenever HelixEnd
        ' exists and its GeneralType is 1 or more.
        If HelixEnd IsNot Nothing AndAlso HelixEnd.GeneralType >= 1 Then
            AdjustForEmptyLI()
        End If
        If IsDirty Then
            If e.ColumnIndex = 2 Then
                Dim checkCell As DataGridViewCheckBoxCell = CellGrid.Rows(e.RowIndex).Cells(2)

                Dim cbxcell As DataGridViewCheckBoxCell = CellGrid(e.ColumnIndex, e.RowIndex)

                If cbxcell.EditedFormattedValue <> CellGrid.Rows(e.RowIndex).Cells(2).EditedFormattedValue Then
                    MessageBox.Show(cbxcell.EditedFormattedValue.ToString)
                End If

                ' Row 0 has no row above to link to, and a row with no type chosen has no section
                ' to compare, so both are refused; Or does not short-circuit, so the type cell is
                ' read even for row 0.
                If CellGrid.Rows(e.RowIndex).Cells(1).Value = "" Or e.RowIndex = 0 Then
                    MessageBox.Show("HP_CannotChange", "HP_ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ElseIf CellGrid.Rows(e.RowIndex - 1).Cells(1).Value <> "" Then
                    ' UpdateSectionLists fills LayerTypeColumn.Items in the same order as
                    ' CountryLookup.NonHelicalSections, so a name's list position is also its
                    ' index in that collection.
                    Dim NewIndexPrev As Integer = LayerTypeColumn.Items.IndexOf(CellGrid.Rows(e.RowIndex).Cells(1).Value)
                    Dim PreviousNewIndexPrev As Integer = LayerTypeColumn.Items.IndexOf(CellGrid.Rows(e.RowIndex - 1).Cells(1).Value)
                    If CountryLookup.NonHelicalSections(NewIndexPrev).NonHelicalSections = 2 And CountryLookup.NonHelicalSections(PreviousNewIndexPrev).NonHelicalSections = 2 Then
                        ' Example: rows 3 and 2 hold sections at list positions 4 and 1, both with
                        ' value 2; ticking row 3 sets HelixEnd.Li(3).IsTampered to True and
                        ' PreviousSection to 1, and unticking sets them back to False and 0.
                        If CellGrid.Rows(e.RowIndex).Cells(2).EditedFormattedValue = True Then
                            HelixEnd.Li(e.RowIndex).IsTampered = True
                            HelixEnd.Li(e.RowIndex).PreviousSection = PreviousNewIndexPrev
                            GraphicsUpdate()
                        Else
                            HelixEnd.Li(e.RowIndex).IsTampered = False
                            HelixEnd.Li(e.RowIndex).PreviousSection = 0
                            GraphicsUpdate()
                        End If

                    ElseIf CountryLookup.NonHelicalSections(NewIndexPrev).NonHelicalSections = 15 And CountryLookup.NonHelicalSections(PreviousNewIndexPrev).NonHelicalSections = 15 Then
                        If CellGrid.Rows(e.RowIndex).Cells(2).EditedFormattedValue = True Then
                            HelixEnd.Li(e.RowIndex).IsTampered = True
                            HelixEnd.Li(e.RowIndex).PreviousSection = PreviousNewIndexPrev
                            GraphicsUpdate()
                        Else
                            HelixEnd.Li(e.RowIndex).IsTampered = False
                            HelixEnd.Li(e.RowIndex).PreviousSection = 0
                            GraphicsUpdate()
                        End If

                    Else
                        MessageBox.Show("HP_CannotChange", "HP_ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    MessageBox.Show("HP_CannotChange", "HP_ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                ' The redraw and repaint happen for every column 2 change, whether the link was
                ' accepted or refused.
                GraphicsUpdate()
                CellGrid.Invalidate()
            End If
            UpdateCheckboxStatus()
        End If
    End Sub

    ''' <summary>
    ''' HelixEnd is passed to the bell dialog, so its edits land on the working pile; a form shown
    ''' with ShowDialog is not disposed when it closes, hence the explicit Dispose before redrawing.
    ''' </summary>
    Private Sub BTN_EditBell_Click(sender As Object, e As EventArgs) Handles EditBellButton.Click
        Dim tmpBelledCaisson As New FRM_BelledCaisson(HelixEnd)
        tmpBelledCaisson.ShowDialog()
        tmpBelledCaisson.Dispose()
        GraphicsUpdate()
    End Sub
    Private Sub Slider2_Scroll(sender As Object, e As EventArgs) Handles ScaleSlider.Scroll

    End Sub
    Private Sub CHK_IncludePostTensioning_CheckedChanged(sender As Object, e As EventArgs) Handles IncludePostTensioningCheckBox.CheckedChanged
        PostTensioningTextBox.Enabled = IncludePostTensioningCheckBox.Checked
    End Sub

    Private Sub CHK_UseBell_CheckedChanged(sender As Object, e As EventArgs) Handles UseBellCheckBox.CheckedChanged
        ' Writes straight to HelixEnd, so the drawing shows or drops the bell at once.
        HelixEnd.UseBelledCaisson = UseBellCheckBox.Checked
        GraphicsUpdate()
    End Sub
    ''' <summary>
    ''' Loads a stone column grid from HelixStart with IsDirty held False so its cell writes skip
    ''' the event logic. The grid must already have a row for each entry of HelixStart.Li, and the
    ''' array from getIdonChangedNames must reach index Rows.Count, since the last loop reads it
    ''' 1-based.
    ''' </summary>
    Friend Sub InitiateDataGridSC(ByRef MydataGridView As DataGridView)
        IsDirty = False
        Dim NonHelicalIndexChanged() As Integer = getIdonChangedNames(MydataGridView)
        Dim AllSCNames As Integer
        For I = 0 To MydataGridView.Rows.Count - 1
            MydataGridView.Rows.Item(I).Cells(3).Value = "HP_General"
        Next

        LayerSoilColumn.Items.Clear()
        If CountryLookup.Project3D.StoneColumnSections.Count = 0 Then CountryLookup.Project3D.SetDefaultStoneColSections()
        ' AllSCNames is the highest valid index, not a count: with three sections it is 2.
        AllSCNames = CountryLookup.Project3D.StoneColumnSections.Count - 1
        For i = 0 To AllSCNames
            LayerSoilColumn.Items.Add(CountryLookup.Project3D.StoneColumnSections(i).Name)
        Next


        For P = 0 To HelixStart.Li.Count - 1
            Dim NewIndex As Integer = HelixStart.Li(P).NonHelicalIndex
            ' An index past the end is reset to 0 in HelixStart as well as for display, and -1
            ' marks a layer with no section, leaving its cell untouched. Example: with three
            ' sections, a stored 5 becomes 0 and the cell shows the first name.
            If NewIndex > AllSCNames Then
                NewIndex = 0
                HelixStart.Li(P).NonHelicalIndex = 0
            End If
            If NewIndex = -1 Then
            Else

                MydataGridView.Item(1, P).Value = LayerSoilColumn.Items.Item(NewIndex)
            End If

        Next


        ' Both branches write the same thing, so every row's column 2 checkbox ends unticked and
        ' read-only.
        For P = 1 To MydataGridView.Rows.Count

            If MydataGridView.Rows.Item(P - 1).Cells(1).Value = "" Or P - 1 = 0 Or NonHelicalIndexChanged(P) = -1 Then
                MydataGridView.Item(2, P - 1).Value = False
                MydataGridView.Item(2, P - 1).ReadOnly = True
            Else
                MydataGridView.Item(2, P - 1).Value = False
                MydataGridView.Item(2, P - 1).ReadOnly = True
            End If
        Next
        IsDirty = True

    End Sub
    ''' <summary>
    ''' Handles ScGrid clicks while IsDirty is True. The button column opens the stone column
    ''' section picker at the row's stored index and, if accepted, rebuilds the grid, refreshes
    ''' checkboxes, pushes the grid into the pile through updateFormToPile and redraws. Column 2
    ''' links or unlinks the row with the one above in HelixEnd.Li; any other column only refreshes
    ''' checkbox states.
    ''' </summary>
    Friend Sub DGV_SC_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ScGrid.CellContentClick

        If IsDirty Then
            Dim activeDGV As DataGridView = sender
            If Not ScGrid.Rows.Item(e.RowIndex).Cells(1).Value = "" Then LayerTypeColumn.Items.IndexOf(ScGrid.Rows.Item(e.RowIndex).Cells(1).Value)
            Dim inData As Integer
            If TypeOf activeDGV.Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then
                If Not ScGrid.Rows(e.RowIndex).IsNewRow Then
                    inData = HelixStart.Li(e.RowIndex).NonHelicalIndex
                    Dim NewSecSel As New FRM_StoneColumnSections(CountryLookup.Project3D.StoneColumnSections, inData)
                    ' GetVALS is read straight after the constructor returns, with no Show call
                    ' here, so any interaction with the picker happens during its construction.
                    If NewSecSel.GetVALS Then
                        InitiateDataGridSC(ScGrid)
                        UpdateCheckboxStatusStoneC(ScGrid)
                        updateFormToPile(ScGrid, LayerSoilColumn)

                        GraphicsUpdate()
                    End If
                End If
            ElseIf e.ColumnIndex = 2 Then

                Dim checkCell As DataGridViewCheckBoxCell = ScGrid.Rows(e.RowIndex).Cells(2)


                Dim cbxcell As DataGridViewCheckBoxCell = ScGrid(e.ColumnIndex, e.RowIndex)

                If cbxcell.EditedFormattedValue <> ScGrid.Rows(e.RowIndex).Cells(2).EditedFormattedValue Then
                    MessageBox.Show(cbxcell.EditedFormattedValue.ToString)
                End If

                ' A first row, or a row with no section chosen, cannot link upward, so the tapered
                ' instructions form is shown instead of changing anything.
                If ScGrid.Rows(e.RowIndex).Cells(1).Value = "" Or e.RowIndex = 0 Then
                    Dim NewFrm As New FRM_TaperedInstructions()
                    NewFrm.ShowDialog()
                ElseIf ScGrid.Rows(e.RowIndex - 1).Cells(1).Value <> "" Then
                    Dim NewIndex As Integer = LayerTypeColumn.Items.IndexOf(ScGrid.Rows(e.RowIndex).Cells(1).Value)
                    Dim PreviousNewIndex As Integer = LayerTypeColumn.Items.IndexOf(ScGrid.Rows(e.RowIndex - 1).Cells(1).Value)

                    ' EditedFormattedValue gives the tick as the user now sees it; unlike the
                    ' CellGrid handler, no section type check is made before linking.
                    If ScGrid.Rows(e.RowIndex).Cells(2).EditedFormattedValue = True Then
                        HelixEnd.Li(e.RowIndex).IsTampered = True
                        HelixEnd.Li(e.RowIndex).PreviousSection = PreviousNewIndex
                        GraphicsUpdate()
                    Else
                        HelixEnd.Li(e.RowIndex).IsTampered = False
                        HelixEnd.Li(e.RowIndex).PreviousSection = 0
                    End If
                End If

                GraphicsUpdate()
                ScGrid.Invalidate()
            Else

                UpdateCheckboxStatusStoneC(ScGrid)

                GraphicsUpdate()
            End If
        End If

    End Sub
    ''' <summary>
    ''' The fin dialog works on HelixStart.MyFins rather than HelixEnd, and the form is repainted
    ''' only when GetVals reports accepted values.
    ''' </summary>
    Private Sub BTN_FINS_Click(sender As Object, e As EventArgs) Handles FinishButton.Click

        Dim NewFrm As New FRM_FIN_ARRANGEMENTS(HelixStart.MyFins)
        If NewFrm.GetVals Then Refresh()
    End Sub
    ''' <summary>
    ''' Commits as soon as the current ScGrid cell turns dirty, so a checkbox click changes the
    ''' cell's Value immediately instead of when focus leaves the cell.
    ''' </summary>
    Public Sub dgv_SC_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScGrid.CurrentCellDirtyStateChanged
        If ScGrid.IsCurrentCellDirty Then
            ScGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds both combo column lists. A section with an empty SectionStart is renamed SC plus
    ''' its index, so the third becomes SC2; this changes the shared section object itself. Both
    ''' lists keep collection order, which lets other methods turn a list position straight back
    ''' into a collection index.
    ''' </summary>
    Private Sub UpdateSectionLists()
        Dim NameID0 As Integer
        LayerTypeColumn.Items.Clear()
        For I = 0 To CountryLookup.NonHelicalSections.Count - 1
            If CountryLookup.NonHelicalSections(I).SectionStart = "" Then
                CountryLookup.NonHelicalSections(I).SectionStart = "SC" & I
            End If
        Next
        NameID0 = CountryLookup.NonHelicalSections.Count - 1
        For I = 0 To NameID0
            LayerTypeColumn.Items.Add(CountryLookup.NonHelicalSections(I).SectionStart)
        Next

        LayerSoilColumn.Items.Clear()
        NameID0 = CountryLookup.Project3D.StoneColumnSections.Count - 1
        For I = 0 To NameID0
            LayerSoilColumn.Items.Add(CountryLookup.Project3D.StoneColumnSections(I).Name)
        Next
    End Sub
    ''' <summary>
    ''' Appends 29, 29, 20, 25, 4 and 18 entries without clearing first, so a second call would list
    ''' everything twice. An entry's position equals its code, which lets the handlers below store
    ''' SelectedIndex directly: picking the sixth drive sequence entry stores 5.
    ''' </summary>
    Private Sub UpdateFHWADFLTOpts()
        For I = 0 To 28
            DeepFoundationTypeComboBox.Items.Add(MOD_Helical.Helical_Pile.DeepFoundationTypeCodeShort(I) & " - " & MOD_Helical.Helical_Pile.DeepFoundationTypeDescription(I))
        Next

        For I = 0 To 28
            FhwaTipTreatmentBox.Items.Add(MOD_Helical.Helical_Pile.GetPileTipTreatmentCode(I) & " - " & MOD_Helical.Helical_Pile.GetPileTipTreatmentDescription(I))
        Next
        For I = 0 To 19
            DriveSequenceBox.Items.Add(CodeTables.WorkHandler.DriveSequenceDescription(I))
        Next
        For I = 0 To 24
            DriveSequence2Box.Items.Add(CodeTables.WorkHandler.DriveSequence2Description(I))
        Next
        For I = 0 To 3
            ConcretePlacementBox.Items.Add(CodeTables.WorkHandler.ConcretePlacementDescription(I))
        Next
        For I = 0 To 17
            BottomCleanOutBox.Items.Add(CodeTables.WorkHandler.BottomCleanOutDescription(I))
        Next
    End Sub
    ''' <summary>
    ''' SelectionChangeCommitted fires only when the user picks an item, not when code sets
    ''' SelectedIndex, so filling the form never writes back into HelixEnd through these handlers.
    ''' </summary>
    Private Sub CBX_DriveSequence_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DriveSequenceBox.SelectionChangeCommitted
        HelixEnd.DriveSequenceCode = DriveSequenceBox.SelectedIndex
    End Sub
    Private Sub CBX_DriveSequence2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DriveSequence2Box.SelectionChangeCommitted
        HelixEnd.DriveSequence2Code = DriveSequence2Box.SelectedIndex
    End Sub
    Private Sub CBX_ConcretePlacement_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ConcretePlacementBox.SelectionChangeCommitted
        HelixEnd.ConcretePlacementMethod = ConcretePlacementBox.SelectedIndex
    End Sub
    Private Sub CBX_BottomCleanOut_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BottomCleanOutBox.SelectionChangeCommitted
        HelixEnd.BottomCleanOutMethod = BottomCleanOutBox.SelectedIndex
    End Sub

    Private Sub CBX_FHWA_DBCODE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DeepFoundationTypeComboBox.SelectionChangeCommitted
        HelixEnd.DeepFoundationTypeCode = DeepFoundationTypeComboBox.SelectedIndex
    End Sub
    Private Sub CBX_FHWA_TipTreatment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FhwaTipTreatmentBox.SelectionChangeCommitted
        HelixEnd.PileTipTreatment = FhwaTipTreatmentBox.SelectedIndex

    End Sub
End Class
