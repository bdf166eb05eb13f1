Imports BinaryResources
Imports TextDecoder

Partial Public Class FRM_HelicalPileSupport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The combo box selection picks which SectionSetting routine paints into the supplied
    ''' Graphics, and every branch falls back to DrawEmpty when its inputs are not ready, so each
    ''' paint pass draws something.
    ''' </summary>
    Private Sub PictureBox2_Paint(sender As Object, e As PaintEventArgs) Handles SectionPictureBox.Paint
        Select Case SectionComboBox.SelectedIndex
            Case 0
                ' IsNumeric guards the four boxes whose raw Text strings are handed on as numbers
                ' to addL and DrawSidePlot; any unparsable box blanks the picture instead.
                If IsNumeric(DgroutBox.Text) And IsNumeric(FixedLengthTextBox.Text) And IsNumeric(FreeLengthTextBox2.Text) And IsNumeric(ShaftGroutOffsetTextBox.Text) Then
                    ' The scale is the slider position as a fraction of its maximum, e.g. a value
                    ' of 25 on a maximum of 100 gives 0.25, since the / operator yields a Double.
                    SectionSetting.addL(FreeLengthTextBox2.Text, FixedLengthTextBox.Text, ScaleSlider.Value / ScaleSlider.Maximum)
                    ' The anchor drawn is the CountryLookup.HelicalAnchors entry at the anchor
                    ' combo's index, so the combo's item order must match that list.
                    SectionSetting.DrawSidePlot(CountryLookup.HelicalAnchors(AnchorComboBox.SelectedIndex), SectionPictureBox, e.Graphics, ShaftIsGroutedCheckBox.Checked, ShaftGroutLimitLengthCheckBox.Checked, DgroutBox.Text, ShaftGroutOffsetTextBox.Text, FreeLengthTextBox.Text, ScaleToFitCheckBox.Checked)
                Else
                    SectionSetting.DrawEmpty(SectionPictureBox, e.Graphics)
                End If
            Case Is = 1
                ' The section-list branches draw only when HelixEnd.Li holds more entries than the
                ' GetInt threshold; otherwise the picture is blanked.
                If HelixEnd.Li.Count > GetInt(1) Then
                    ' SectionSetting is given the current section list before the drawing call,
                    ' which also receives the same list.
                    SectionSetting.addLandIndex(HelixEnd.Li)
                    SectionSetting.DrawSidePlotNH(HelixEnd, SectionPictureBox, e.Graphics, HelixEnd.Li, ScaleSlider.Value / ScaleSlider.Maximum, ScaleToFitCheckBox.Checked)
                Else
                    SectionSetting.DrawEmpty(SectionPictureBox, e.Graphics)
                End If
            Case Is = 2
                If HelixEnd.Li.Count > GetInt(1) Then
                    SectionSetting.addLandIndex(HelixEnd.Li)
                    ' This branch matches the one above except that it draws through the stone
                    ' column routine.
                    SectionSetting.DrawSidePlotStoneC(HelixEnd, SectionPictureBox, e.Graphics, HelixEnd.Li, ScaleSlider.Value / ScaleSlider.Maximum, ScaleToFitCheckBox.Checked)
                Else
                    SectionSetting.DrawEmpty(SectionPictureBox, e.Graphics)
                End If
        End Select
    End Sub

    Private Sub TXT_Lfree_TextChanged(sender As Object, e As EventArgs) Handles FreeLengthTextBox2.TextChanged
        ' Each input-change handler only calls GraphicsUpdate, the shared refresh path; the paint
        ' handler then reads the controls directly rather than event data.
        GraphicsUpdate()
    End Sub

    Private Sub Slider1_ValueChanged(sender As Object, e As EventArgs) Handles ScaleSlider.ValueChanged
        GraphicsUpdate()
    End Sub


    Private Sub TXT_Lfix_TextChanged(sender As Object, e As EventArgs) Handles FixedLengthTextBox.TextChanged
        GraphicsUpdate()
    End Sub

    Private Sub TXT_Lexternal_TextChanged(sender As Object, e As EventArgs) Handles FreeLengthTextBox.TextChanged
        GraphicsUpdate()
    End Sub

    Private Sub TXT_Dgrout_TextChanged(sender As Object, e As EventArgs) Handles DgroutBox.TextChanged
        GraphicsUpdate()
    End Sub

    Private Sub TXT_ShaftGrout_Offset_TextChanged(sender As Object, e As EventArgs) Handles ShaftGroutOffsetTextBox.TextChanged
        GraphicsUpdate()
    End Sub

    ''' <summary>
    ''' GraphicsUpdate runs first. The selected anchor's HasExternalPipe and HasExternalRC flags
    ''' then decide the load group's visibility and caption and the finish group's visibility.
    ''' </summary>
    Private Sub CBX_Index_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AnchorComboBox.SelectedIndexChanged
        GraphicsUpdate()
        ' isTestRC keeps its GetInt-derived default unless the anchor has an external RC; it ends
        ' up as FinishGroup.Visible in every path.
        Dim isTestRC As Boolean = GetInt(1)
        ' Or is not short-circuiting, so both anchor properties are read even when the first is
        ' True.
        If CountryLookup.HelicalAnchors(AnchorComboBox.SelectedIndex).HasExternalPipe Or CountryLookup.HelicalAnchors(AnchorComboBox.SelectedIndex).HasExternalRC Then
            LoadInputGroupBox.Visible = GetInt(0)
            ' When both flags are set, the external RC caption wins over the pipe caption.
            If CountryLookup.HelicalAnchors(AnchorComboBox.SelectedIndex).HasExternalRC Then
                isTestRC = GetInt(0)
                LoadInputGroupBox.Text = Decode("", 63568)
            Else
                LoadInputGroupBox.Text = Decode("", 62292)
            End If
        Else
            LoadInputGroupBox.Visible = GetInt(1)
        End If
        FinishGroup.Visible = isTestRC
    End Sub

    Private Sub FRM_HelicalPileSupport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With SizeMode Fixed, every tab uses this ItemSize instead of sizing to its caption.
        MainTabControl2.ItemSize = New System.Drawing.Size(GetInt(1), GetInt(0))
        MainTabControl2.SizeMode = TabSizeMode.Fixed

    End Sub

    ''' <summary>
    ''' The matching tab is shown and the selection is mapped to a general pile type wTps. Only when
    ''' that differs from HelixEnd.GeneralType are the section lists clamped and the grids rebuilt;
    ''' graphics are refreshed in every case.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SectionComboBox.SelectedIndexChanged
        MainTabControl2.SelectTab(SectionComboBox.SelectedIndex)
        ' Any index not matched by the Select Case keeps this default type.
        Dim wTps As Integer = GetInt(0)
        Select Case SectionComboBox.SelectedIndex
            Case Is = GetInt(0) : wTps = GetInt(1)
            Case Is = GetInt(3) : wTps = GetInt(3)
        End Select
        ' Reselecting an index that maps to the current type skips the clamping and grid
        ' initialisation below.
        If wTps <> HelixEnd.GeneralType Then

            HelixEnd.GeneralType = wTps
            Select Case wTps
                ' After AdjustForEmptyLI guarantees at least one section, each stored
                ' NonHelicalIndex is capped at a bound taken from the NonHelicalSections count.
                ' For example, with a cap of 4, an index of 7 becomes 4 and an index of 2 stays 2.
                Case Is = 0 : Dim IndexOfTamp As Integer = CountryLookup.NonHelicalSections.Count - GetInt(0)
                    AdjustForEmptyLI()
                    For Each irwLi As Lsection In HelixEnd.Li
                        irwLi.NonHelicalIndex = Math.Min(irwLi.NonHelicalIndex, IndexOfTamp)
                    Next
                    InitiateDataGrid()
                    UpdateDataGridsFromPileType(HelixEnd.GeneralType, HelixEnd)
                ' Same cap, but against the stone column section list, before the stone column
                ' grid is initialised.
                Case Is = GetInt(3) : Dim IndexOfSCTamp As Integer = CountryLookup.Project3D.StoneColumnSections.Count - GetInt(0)
                    For Each irwLi As Lsection In HelixEnd.Li
                        irwLi.NonHelicalIndex = Math.Min(irwLi.NonHelicalIndex, IndexOfSCTamp)
                    Next
                    InitiateDataGridSC(ScGrid)
                    UpdateDataGridsFromPileType(HelixEnd.GeneralType, HelixEnd)
            End Select
        End If
        GraphicsUpdate()
    End Sub

    ''' <summary>
    ''' HelixEnd.Li is rebuilt from the grid. Each qualifying row becomes a new Lsection holding its
    ''' increment, the position of its type text in the combo column's Items, and its taper flag,
    ''' and updateLi then recomputes all bounds. IsDirty is set on entry and reset on exit, and the
    ''' grid handlers check it before acting.
    ''' </summary>
    Friend Sub updateFormToPile(ByRef grid As System.Windows.Forms.DataGridView, ByRef column As System.Windows.Forms.DataGridViewComboBoxColumn)
        IsDirty = GetInt(1)
        ' Clearing and refilling drops any Lsection state not stored in the grid; bounds are
        ' restored only through updateLi.
        HelixEnd.Li.Clear()
        For im = 1 To grid.RowCount
            ' And evaluates both the IsNumeric test on the value cell and the IsNothing test on
            ' the type cell, even when the first fails.
            If IsNumeric(grid.Rows(im - GetInt(0)).Cells(GetInt(1)).Value) And IsNothing(grid.Rows(im - GetInt(0)).Cells(GetInt(0)).Value) = GetInt(1) Then
                Dim irwLi1 As New Lsection(GetInt(1), GetInt(1))
                irwLi1.Increment = grid.Rows(im - GetInt(0)).Cells(GetInt(1)).Value
                ' IndexOf returns -1 when the cell text is not among the column items, so an
                ' unlisted name yields NonHelicalIndex -1.
                irwLi1.NonHelicalIndex = column.Items.IndexOf(grid.Rows(im - GetInt(0)).Cells(GetInt(0)).Value)
                irwLi1.IsTampered = grid.Rows(im - GetInt(0)).Cells(GetInt(2)).Value
                ' PreviousSection comes from the type cell of an earlier row, and is set only for
                ' rows marked tapered that pass the position test.
                If irwLi1.IsTampered And (im < GetInt(3)) = GetInt(1) Then irwLi1.PreviousSection = column.Items.IndexOf(grid.Rows(im - GetInt(3)).Cells(GetInt(0)).Value)
                HelixEnd.Li.Add(irwLi1)
            End If
        Next
        updateLi(HelixEnd.Li)
        IsDirty = GetInt(0)
    End Sub

    Friend Sub updatePileToForm()
        IsDirty = GetInt(1)
        IsDirty = GetInt(0)
    End Sub
    'Updates the required chainage and level at the bottom of each pile section as the different sections change.
    Friend Sub updateLi(ByRef sections As List(Of Lsection))
        ' Bounds are chained: the seed section runs from a GetFloat value up to its own Increment,
        ' and every later section starts at its predecessor's UpperBound. For example, increments
        ' 2, 3 and 4 give upper bounds 2, 5 and 9.
        If sections.Count > GetInt(1) Then
            sections(GetInt(1)).LowerBound = GetFloat(20)
            sections(GetInt(1)).UpperBound = sections(GetInt(1)).Increment
            For Iin = GetInt(0) To sections.Count - GetInt(0)
                sections(Iin).LowerBound = sections(Iin - GetInt(0)).UpperBound
                sections(Iin).UpperBound = sections(Iin).LowerBound + sections(Iin).Increment
            Next
        End If
    End Sub

    ''' <summary>
    ''' The type column's Items are rebuilt from CountryLookup.NonHelicalSections while each row
    ''' keeps its chosen section. getIdonChangedNames first saves every row's item position and
    ''' blanks its cell, because a combo cell whose value is missing from Items raises DataError.
    ''' Values are then restored by position, with unmatched rows getting a default item, and each
    ''' row's taper check box is reset or locked.
    ''' </summary>
    Friend Sub InitiateDataGrid()
        IsDirty = GetInt(1)
        ' The saved positions refer to the old Items list and are reapplied by position, so they
        ' map to the same sections only while the section order is unchanged.
        Dim OSecIndxListTest() As Integer = getIdonChangedNames(CellGrid)
        For Z = GetInt(0) To CellGrid.Rows.Count
            CellGrid.Rows(Z - GetInt(0)).Cells(GetInt(3)).Value = Decode("", 60236)
        Next
        LayerTypeColumn.Items.Clear()
        For Z = GetInt(0) To CountryLookup.NonHelicalSections.Count
            LayerTypeColumn.Items.Add(CountryLookup.NonHelicalSections(Z - GetInt(0)).SectionName)
        Next
        For Z = GetInt(0) To CellGrid.Rows.Count
            ' -1 marks a row whose type cell was empty or unlisted before the rebuild.
            If OSecIndxListTest(Z) <> -1 Then ' if an already existing row
                CellGrid(GetInt(0), Z - GetInt(0)).Value = LayerTypeColumn.Items(OSecIndxListTest(Z))
            Else
                CellGrid(GetInt(0), Z - GetInt(0)).Value = LayerTypeColumn.Items(GetInt(1))
            End If
        Next
        For Z = GetInt(0) To CellGrid.Rows.Count


            ' Rows with no type, the row at index GetInt(1), or no saved selection get their taper
            ' cell reset. Otherwise a pair of this row and the previous one that both have PType
            ' GetInt(2), or both GetInt(15), gets only a ReadOnly change, and any other pair has
            ' its value and ReadOnly state reset.
            If CellGrid.Rows(Z - GetInt(0)).Cells(GetInt(0)).Value = "" Or Z - GetInt(0) = GetInt(1) Or OSecIndxListTest(Z) = -1 Then
                CellGrid(GetInt(2), Z - GetInt(0)).Value = GetInt(1)
                CellGrid(GetInt(2), Z - GetInt(0)).ReadOnly = GetInt(0)
            Else
                If CountryLookup.NonHelicalSections(OSecIndxListTest(Z)).PType = GetInt(2) And CountryLookup.NonHelicalSections(OSecIndxListTest(Z - GetInt(0))).PType = GetInt(2) Then
                    CellGrid(GetInt(2), Z - GetInt(0)).ReadOnly = GetInt(1)
                ElseIf CountryLookup.NonHelicalSections(OSecIndxListTest(Z)).PType = GetInt(15) And CountryLookup.NonHelicalSections(OSecIndxListTest(Z - GetInt(0))).PType = GetInt(15) Then
                    CellGrid(GetInt(2), Z - GetInt(0)).ReadOnly = GetInt(1)
                Else
                    CellGrid(GetInt(2), Z - GetInt(0)).Value = GetInt(1)
                    CellGrid(GetInt(2), Z - GetInt(0)).ReadOnly = GetInt(0)

                End If
            End If
        Next
        IsDirty = GetInt(0)                                     'True

    End Sub

    ''' <summary>
    ''' For each row this returns the type text's position in LayerTypeColumn.Items, or -1 when the
    ''' cell is empty, and it blanks every non-empty cell as a side effect, so callers must write
    ''' the values back. The result is typed Object, and callers assign it to an Integer array.
    ''' </summary>
    Function getIdonChangedNames(ByRef D As DataGridView) As Object
        ' The upper bound is Rows.Count, so the array has Rows.Count + 1 slots.
        Dim Res(D.Rows.Count) As Integer

        For Z = GetInt(0) To D.Rows.Count
            ' Text not found in Items also gives -1 through IndexOf, so it is later treated like
            ' an empty cell.
            If D.Rows(Z - GetInt(0)).Cells(GetInt(0)).Value <> "" Then
                Res(Z) = LayerTypeColumn.Items.IndexOf(D.Rows(Z - GetInt(0)).Cells(GetInt(0)).Value)
                D.Rows(Z - GetInt(0)).Cells(GetInt(0)).Value = ""
            Else
                Res(Z) = -1
            End If
        Next

        getIdonChangedNames = Res
    End Function

    ''' <summary>
    ''' Clicks act only while IsDirty is set, and they branch by column. The button column runs the
    ''' concrete sections form and then rebuilds the grid and pile sections. The taper check box
    ''' column decides whether tapering is allowed against the previous row. Any other column
    ''' refreshes check box state and graphics.
    ''' </summary>
    Friend Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles CellGrid.CellContentClick
        If IsDirty Then
            Dim senderGrid As DataGridView = DirectCast(sender, DataGridView)
            Dim IOfObjCombo As Integer
            ' An empty type cell falls back to a GetInt index, so the sections form always
            ' receives an index.
            If CellGrid.Rows(e.RowIndex).Cells(GetInt(0)).Value = "" Then
                IOfObjCombo = GetInt(1)
            Else
                IOfObjCombo = LayerTypeColumn.Items.IndexOf(CellGrid.Rows(e.RowIndex).Cells(GetInt(0)).Value)
            End If
            If TypeOf senderGrid.Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then
                Dim ImM As Integer = GetInt(0)
                ' The sections form is constructed with a mode value and the row's section index,
                ' then disposed once the grid has been reinitialised.
                Dim AA As New FRM_ConcreteSectionsNew(ImM, IOfObjCombo)
                InitiateDataGrid()
                AA.Dispose()
                UpdateCheckboxStatus()
                updateFormToPile(CellGrid, LayerTypeColumn)
                ' Each tapered HelixStart section past index GetInt(1) is rechecked against the
                ' one before it. A pair that both have PType GetInt(15) keeps its flag, a PType
                ' GetInt(2) pair keeps it only when both pass the IsPilotPipe test, and every
                ' other pair has IsTampered reset.
                For t = GetInt(0) To Me.HelixStart.Li.Count
                    If Me.HelixStart.Li(t - GetInt(0)).IsTampered And t - GetInt(0) > GetInt(1) Then
                        If CountryLookup.NonHelicalSections(Me.HelixStart.Li(t - GetInt(0)).NonHelicalIndex).PType = GetInt(15) And CountryLookup.NonHelicalSections(Me.HelixStart.Li(t - GetInt(3)).NonHelicalIndex).PType = GetInt(15) Then
                        ElseIf CountryLookup.NonHelicalSections(Me.HelixStart.Li(t - GetInt(0)).NonHelicalIndex).PType = GetInt(2) And CountryLookup.NonHelicalSections(Me.HelixStart.Li(t - GetInt(3)).NonHelicalIndex).PType = GetInt(2) Then
                            If CountryLookup.NonHelicalSections(Me.HelixStart.Li(t - GetInt(0)).NonHelicalIndex).IsPilotPipe = GetInt(0) And CountryLookup.NonHelicalSections(Me.HelixStart.Li(t - GetInt(3)).NonHelicalIndex).IsPilotPipe = GetInt(0) Then
                            Else
                                Me.HelixStart.Li(t - GetInt(0)).IsTampered = GetInt(1)
                            End If
                        Else
                            Me.HelixStart.Li(t - GetInt(0)).IsTampered = GetInt(1)
                        End If
                    End If
                Next
                GraphicsUpdate()
            ElseIf e.ColumnIndex = GetInt(2) Then

                Dim wBX As DataGridViewCheckBoxCell = DirectCast(CellGrid.Rows(e.RowIndex).Cells(GetInt(2)), DataGridViewCheckBoxCell)
                Dim wBXc As DataGridViewCheckBoxCell = DirectCast(CellGrid(e.ColumnIndex, e.RowIndex), DataGridViewCheckBoxCell)
                If wBXc.EditedFormattedValue <> CellGrid.Rows(e.RowIndex).Cells(GetInt(2)).EditedFormattedValue Then
                    MessageBox.Show(wBXc.EditedFormattedValue.ToString)
                End If
                ' A taper click on a row with no type, or on the row at index GetInt(1), only
                ' shows the instructions dialog and leaves HelixEnd unchanged.
                If CellGrid.Rows(e.RowIndex).Cells(GetInt(0)).Value = "" Or e.RowIndex = GetInt(1) Then
                    Dim BC As New FRM_TaperedInstructions
                    BC.ShowDialog()
                ElseIf CellGrid.Rows(e.RowIndex - GetInt(0)).Cells(GetInt(0)).Value <> "" Then
                    Dim thisIndex As Integer = LayerTypeColumn.Items.IndexOf(CellGrid.Rows(e.RowIndex).Cells(GetInt(0)).Value)
                    Dim previousIndex As Integer = LayerTypeColumn.Items.IndexOf(CellGrid.Rows(e.RowIndex - GetInt(0)).Cells(GetInt(0)).Value)
                    ' Tapering between two PType GetInt(2) sections is accepted only when both
                    ' pass the IsPilotPipe test; two PType GetInt(15) sections are accepted
                    ' without that test; any other pair only shows the instructions dialog.
                    If CountryLookup.NonHelicalSections(thisIndex).PType = GetInt(2) And CountryLookup.NonHelicalSections(previousIndex).PType = GetInt(2) Then
                        If CountryLookup.NonHelicalSections(thisIndex).IsPilotPipe = GetInt(0) And CountryLookup.NonHelicalSections(previousIndex).IsPilotPipe = GetInt(0) Then
                            ' EditedFormattedValue is read because the check box change is still
                            ' uncommitted at click time. When it matches CBool(GetInt(0)), the row
                            ' records the previous row's section as PreviousSection; otherwise
                            ' both fields are reset.
                            If CellGrid.Rows(e.RowIndex).Cells(GetInt(2)).EditedFormattedValue = CBool(GetInt(0)) Then
                                ' HelixEnd.Li is indexed by grid row, which lines up only while
                                ' every grid row produced a section in updateFormToPile.
                                HelixEnd.Li(e.RowIndex).IsTampered = GetInt(0)
                                HelixEnd.Li(e.RowIndex).PreviousSection = previousIndex
                                GraphicsUpdate()                     'Should update graphics at the "DataGridView1_cell_update" Event. butn  works differently when the cell is property is a checkbox.
                            Else
                                HelixEnd.Li(e.RowIndex).IsTampered = GetInt(1)
                                HelixEnd.Li(e.RowIndex).PreviousSection = GetInt(1)

                            End If
                        Else
                            Dim instructionsForm As New FRM_TaperedInstructions
                            instructionsForm.ShowDialog()
                        End If
                    ElseIf CountryLookup.NonHelicalSections(thisIndex).PType = GetInt(15) And CountryLookup.NonHelicalSections(previousIndex).PType = GetInt(15) Then
                        If CellGrid.Rows(e.RowIndex).Cells(GetInt(2)).EditedFormattedValue = CBool(GetInt(0)) Then
                            HelixEnd.Li(e.RowIndex).IsTampered = GetInt(0)
                            HelixEnd.Li(e.RowIndex).PreviousSection = previousIndex
                            GraphicsUpdate()                     'Should update graphics at the "DataGridView1_cell_update" Event. butn  works differently when the cell is property is a checkbox.
                        Else
                            HelixEnd.Li(e.RowIndex).IsTampered = GetInt(1)
                            HelixEnd.Li(e.RowIndex).PreviousSection = GetInt(1)

                        End If
                    Else
                        Dim DGS As New FRM_TaperedInstructions
                        DGS.ShowDialog()
                    End If
                Else
                    Dim DGS As New FRM_TaperedInstructions
                    DGS.ShowDialog()
                End If
                GraphicsUpdate()
                ' Invalidate repaints the grid so that check box states set in code show at once.
                CellGrid.Invalidate()
            Else
                UpdateCheckboxStatus()
                GraphicsUpdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The grid reuses one editing control for the type column, so the handler is removed before
    ''' being added; this keeps it from being attached once per edit.
    ''' </summary>
    Private Sub DataGridView1_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles CellGrid.EditingControlShowing
        'referencing the ComboBox control 
        'https://www.c-sharpcorner.com/blogs/combobox-in-datagridview
        If CellGrid.CurrentCell.ColumnIndex = GetInt(0) Then 'Desired Column
            Dim cb As ComboBox = DirectCast(e.Control, ComboBox)
            If cb IsNot Nothing Then
                RemoveHandler cb.SelectionChangeCommitted, AddressOf ComboBox_SelectionchangeCommitted
                AddHandler cb.SelectionChangeCommitted, AddressOf ComboBox_SelectionchangeCommitted
            End If
        End If
    End Sub




End Class
