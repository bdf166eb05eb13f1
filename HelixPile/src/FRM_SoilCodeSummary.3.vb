Imports System.ComponentModel
Partial Public Class FRM_SoilCodeSummary
    Inherits System.Windows.Forms.Form

    'privates

    Private Sub BTN_Import_Combination_Click(sender As Object, e As EventArgs) Handles CancelStandardButton.Click

        ' Runs for CancelStandardButton. Setting CodeComboBox2 to the index from
        ' BinaryResources.GetInt(1) raises its SelectedIndexChanged when the index actually
        ' changes, which refills StandardCombo. Every editing control then takes its Enabled state
        ' from GetInt(1), while CombinationGroup takes its visibility from GetInt(0). The OK and
        ' cancel handlers below use the opposite pairing.
        CodeComboBox2.SelectedIndex = BinaryResources.GetInt(1)
        SummaryGrid.Enabled = BinaryResources.GetInt(1) <> 0
        AddComboButton.Enabled = BinaryResources.GetInt(1) <> 0
        CancelStandardButton.Enabled = BinaryResources.GetInt(1) <> 0
        AddCombinationButton.Enabled = BinaryResources.GetInt(1) <> 0
        ImportTextButton.Enabled = BinaryResources.GetInt(1) <> 0
        ImportButton.Enabled = BinaryResources.GetInt(1) <> 0
        CancelImportButton.Enabled = BinaryResources.GetInt(1) <> 0
        ImportCombinationButton.Enabled = BinaryResources.GetInt(1) <> 0
        CombinationGroup.Visible = BinaryResources.GetInt(0) <> 0
        ' Focus moves to the panel so that keyboard input goes to the choice made there.
        CombinationGroup.Focus()

    End Sub

    ''' <summary>
    ''' Reverses the control states set when the panel was opened. Then replaces the current
    ''' SummaryGrid row's code set with the chosen default code, reduced to the one case picked in
    ''' StandardCombo.
    ''' </summary>
    Private Sub BTN_Okstandard_Click(sender As Object, e As EventArgs) Handles OkStandardButton.Click

        CombinationGroup.Visible = BinaryResources.GetInt(1) <> 0
        SummaryGrid.Enabled = BinaryResources.GetInt(0) <> 0
        AddComboButton.Enabled = BinaryResources.GetInt(0) <> 0
        CancelStandardButton.Enabled = BinaryResources.GetInt(0) <> 0
        AddCombinationButton.Enabled = BinaryResources.GetInt(0) <> 0
        ImportTextButton.Enabled = BinaryResources.GetInt(0) <> 0
        ImportButton.Enabled = BinaryResources.GetInt(0) <> 0
        CancelImportButton.Enabled = BinaryResources.GetInt(0) <> 0
        ImportCombinationButton.Enabled = BinaryResources.GetInt(0) <> 0

        ' All three selections are read before the Try. The row comes from SummaryGrid's current
        ' cell, so the row that gets replaced is whichever one holds focus.
        Dim selcode As Integer = CodeComboBox2.SelectedIndex
        Dim selsub As Integer = StandardCombo.SelectedIndex
        Dim selrow As Integer = SummaryGrid.CurrentCell.RowIndex
        Try
            Dim mult As New SoilCodeDefaults.SoilCodeSet
            ' The cloned default column has its case list emptied and refilled with a clone of
            ' only the StandardCombo case, so the stored set carries exactly one case.
            mult = SoilCodeDefaults.Columns(selcode).Clone

            mult.Cases.Clear()
            mult.Cases.Add(SoilCodeDefaults.Columns(selcode).Cases(selsub).Clone)

            ' _rows is indexed in step with SummaryGrid rows, so the set is stored at the grid's
            ' row index and then pushed back into that same row. Any exception in this block is
            ' discarded.
            _rows(selrow) = mult.Clone
            UpdateROWfromCB(selrow, SummaryGrid, _rows(selrow), BinaryResources.GetInt(1))
        Catch ex As Exception

        End Try

        If BinaryResources.GetInt(0) <> 0 Then
            ' selrow is reused as the last index of CountryLookup.DesignSections along dimension
            ' GetInt(1), so both loops below visit one DesignSectionGrid row per design section.
            selrow = CountryLookup.DesignSections.GetUpperBound(BinaryResources.GetInt(1))
            Dim dss As String, ds(selrow) As Integer
            For i = BinaryResources.GetInt(1) To selrow
                dss = DesignSectionGrid(BinaryResources.GetInt(0), i).Value.ToString
                ' The text is cut by Substring, starting at GetInt(1) with a length equal to the
                ' position of the decoded marker. A cell lacking the marker makes IndexOf return
                ' -1 and Substring throw, outside any Try.
                dss = dss.Substring(BinaryResources.GetInt(1), dss.IndexOf(TextDecoder.Decode("", 57873)))
                ' ds is an Integer array, so the cut text is converted on assignment and must read
                ' as a whole number.
                ds(i) = dss
            Next
            Try
                ' The indices are captured before UpdateUserCombList and written back after it.
                ' Each design-section row therefore keeps its choice, restored as the text of the
                ' CodeTypeColumn item at the saved index.
                UpdateUserCombList(_rows)
            Catch ex As Exception

            End Try
            For i = BinaryResources.GetInt(1) To selrow
                DesignSectionGrid(BinaryResources.GetInt(0), i).Value = CodeTypeColumn.Items(ds(i)).ToString
            Next
        End If

    End Sub

    ''' <summary>
    ''' Applies the same control states as the OK handler but leaves _rows and the grid row
    ''' untouched, so the pick is dropped.
    ''' </summary>
    Private Sub BTN_CancelStand_Click(sender As Object, e As EventArgs) Handles CancelStandButton.Click
        CombinationGroup.Visible = BinaryResources.GetInt(1) <> 0
        SummaryGrid.Enabled = BinaryResources.GetInt(0) <> 0
        AddComboButton.Enabled = BinaryResources.GetInt(0) <> 0
        CancelStandardButton.Enabled = BinaryResources.GetInt(0) <> 0
        AddCombinationButton.Enabled = BinaryResources.GetInt(0) <> 0
        ImportTextButton.Enabled = BinaryResources.GetInt(0) <> 0
        ImportButton.Enabled = BinaryResources.GetInt(0) <> 0
        CancelImportButton.Enabled = BinaryResources.GetInt(0) <> 0
        ImportCombinationButton.Enabled = BinaryResources.GetInt(0) <> 0
    End Sub

    Private Sub CBX_SoilCode2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CodeComboBox2.SelectedIndexChanged
        Dim dscod As Integer = CodeComboBox2.SelectedIndex
        Try
            ' Clearing runs first inside the Try, so if the chosen code cannot be read,
            ' StandardCombo is left empty rather than holding the previous code's case names.
            ' Names are added in case order, and the OK handler reads StandardCombo.SelectedIndex
            ' straight back as a case index.
            StandardCombo.Items.Clear()
            For i = BinaryResources.GetInt(1) To SoilCodeDefaults.Columns(dscod).Cases.Count - BinaryResources.GetInt(0)
                StandardCombo.Items.Add(SoilCodeDefaults.Columns(dscod).Cases(i).Name)
            Next
            StandardCombo.SelectedIndex = BinaryResources.GetInt(1)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Appends a grid row and a new SoilCodeSet in _rows. Copies the default column at GetInt(1)
    ''' into _rows(selcode) through CopySoilCode, then refreshes the new row, the design-section
    ''' grid and the row headers. Each step has its own Try, so one failure does not stop the later
    ''' refreshes.
    ''' </summary>
    Private Sub BTN_Add_Combination_Click(sender As Object, e As EventArgs) Handles AddComboButton.Click
        SummaryGrid.Rows.Add()
        ' Index of the row just added, counted back from the end of the grid by GetInt(0).
        Dim selrow = SummaryGrid.Rows.Count - BinaryResources.GetInt(0)
        Dim selcode As Integer
        Try
            _rows.Add(New SoilCodeDefaults.SoilCodeSet(BinaryResources.GetInt(1)))
            SoilCodeDefaults.CopySoilCode(SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), _rows(selcode))
        Catch ex As Exception

        End Try
        Try
            UpdateROWfromCB(selrow, SummaryGrid, _rows(selcode), BinaryResources.GetInt(1))
        Catch ex As Exception

        End Try
        Try
            Update_DGR_UserDSnew(DesignSectionGrid, CountryLookup.DesignSections, _rows, BinaryResources.GetInt(0) <> 0)
        Catch ex As Exception

        End Try
        Try
            UpdateDGRuserRowHeaders()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors a user deletion in _rows and _selectionMatrix before the grid removes the row.
    ''' </summary>
    Private Sub DGR_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles SummaryGrid.UserDeletingRow
        Dim selrow As Integer
        Try
            selrow = SummaryGrid.CurrentCell.RowIndex
            ' Throwing sends control to the Catch, which sets e.Cancel from GetInt(0). Any other
            ' failure in this block takes the same path.
            If (SummaryGrid.Rows.Count - BinaryResources.GetInt(0)) = 0 Then
                Throw New Exception
            End If
            'get rid of user DS combs using this comb
            _rows.RemoveAt(selrow)
            ' _selectionMatrix is read below as (i, J), with J running over _rows. The entry for
            ' the deleted combination is removed so that J stays aligned with _rows after
            ' RemoveAt.
            GeometryHelpers.Array2by2_RemoveJitem(_selectionMatrix, selrow)
            ' A section that still has any selected combination jumps to NextSection. A section
            ' left with none gets entry GetInt(1) set from GetInt(0) and its _rowFlags entry set
            ' from GetInt(1). For example, if a section's only selected combination was the
            ' deleted one, every J now reads False and it falls back to combination GetInt(1).
            For i = BinaryResources.GetInt(1) To _selectionMatrix.GetUpperBound(BinaryResources.GetInt(1))
                For J = BinaryResources.GetInt(1) To _rows.Count - BinaryResources.GetInt(0)
                    If _selectionMatrix(i, J) Then GoTo NextSection
                Next
                _selectionMatrix(i, BinaryResources.GetInt(1)) = BinaryResources.GetInt(0) <> 0
                _rowFlags(i) = BinaryResources.GetInt(1) <> 0
NextSection:
            Next
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
        End Try
        Try
            ' Runs even when the deletion was cancelled, so the design-section grid is redrawn
            ' from whatever _rows holds.
            Update_DGR_UserDSnew(DesignSectionGrid, CountryLookup.DesignSections, _rows, BinaryResources.GetInt(0) <> 0)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub DGR_UserDeletedRow(sender As Object, e As DataGridViewRowEventArgs) Handles SummaryGrid.UserDeletedRow
        Try
            Dim selrow As Integer = e.Row.Index

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Handling DataError, even with an empty body, stops DataGridView from showing its default
    ''' error dialog, so invalid DesignSectionGrid values are dropped silently.
    ''' </summary>
    Private Sub DGR_DSuser_Error(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DesignSectionGrid.DataError


    End Sub

    Private Sub OpenFileOK(sender As Object, e As CancelEventArgs) Handles ImportDialog.FileOk
        ' The filter is set after the file has been picked, so it only applies from the next time
        ' ImportDialog is shown.
        ImportDialog.Filter = TextDecoder.Decode("", 57915)
        Dim File As String = ImportDialog.FileName
        If Not (File = "") Then
            ' When the reply equals GetInt(17), the existing grid rows are cleared first;
            ' otherwise the imported rows are appended after them.
            If MsgBox(TextDecoder.Decode("", 59343), CType(BinaryResources.GetInt(15), MsgBoxStyle), (UnitConversions.AppTitle & TextDecoder.Decode("", 60280))) = BinaryResources.GetInt(17) Then
                Try
                    SummaryGrid.Rows.Clear()
                Catch ex As Exception
                End Try ' Clear Table
            End If
            Try
                InsertCombsFromFIle1(File)
            Catch ex As Exception
            End Try
            Try
                GetUserMultipleCodesOnly(_rows)
            Catch ex As Exception

            End Try
        End If
        Dim i As Integer
        Try

            ' ReDim Preserve may only change the last dimension. The first dimension is kept at
            ' its current upper bound i, and the last is resized to _rows.Count minus GetInt(0)
            ' before the design-section grid is rebuilt.
            i = _selectionMatrix.GetUpperBound(BinaryResources.GetInt(1))
            Dim selcode = _rows.Count - BinaryResources.GetInt(0)
            ReDim Preserve _selectionMatrix(i, selcode)
            Update_DGR_UserDSnew(DesignSectionGrid, CountryLookup.DesignSections, _rows, BinaryResources.GetInt(0) <> 0)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_ImportFromTXT_Click(sender As Object, e As EventArgs) Handles CancelImportButton.Click
        ' Only shows the dialog; the import itself runs in OpenFileOK once a file is confirmed.
        ImportDialog.ShowDialog()
    End Sub

    Private Sub BTN_ImportDatabase_Click(sender As Object, e As EventArgs) Handles ImportButton.Click
        ' Uses a fixed file in the project folder rather than one picked by the user. The same
        ' path is built again below before reading.
        Dim File As String = UnitConversions.ProjectFolder & TextDecoder.Decode("", 57839)
        Try
            ' Asks the same clear-or-append question as OpenFileOK. The prompt and the read share
            ' one Try, so a failure in either skips the read and moves on to the steps below.
            If MsgBox(TextDecoder.Decode("", 62273), CType(BinaryResources.GetInt(15), MsgBoxStyle), (UnitConversions.AppTitle & TextDecoder.Decode("", 57674))) = BinaryResources.GetInt(17) Then
                Try
                    SummaryGrid.Rows.Clear()
                Catch ex As Exception
                End Try ' Clear Table
            End If
            File = UnitConversions.ProjectFolder
            File &= TextDecoder.Decode("", 57839)
            InsertCombsFromFIle1(File)
        Catch ex As Exception
        End Try
        Try
            GetUserMultipleCodesOnly(_rows)
        Catch ex As Exception
        End Try
        Dim i As Integer
        Try

            i = _selectionMatrix.GetUpperBound(BinaryResources.GetInt(1))
            Dim selcode = _rows.Count - BinaryResources.GetInt(0)
            ReDim Preserve _selectionMatrix(i, selcode)
            Update_DGR_UserDSnew(DesignSectionGrid, CountryLookup.DesignSections, _rows, BinaryResources.GetInt(0) <> 0)
        Catch ex As Exception

        End Try
    End Sub


End Class
