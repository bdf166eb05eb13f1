''' <summary>
''' Modal editor for a list of pile fin configurations. The constructor clones the caller's list
''' into L, fills the list box with names and shows the dialog. On OK it replaces the caller's list
''' with a clone of L. Selecting a list entry copies that configuration into the detail controls
''' through UpdateFRM, UpdateFinGrid and UpdateFinRow, and each control's Validating, Validated or
''' selection event writes edits back into L at the selected index. Grid row events keep
''' ProfilePoints matched to grid rows by position, and the iMode flag stops some handlers from
''' writing back values while a fin is being loaded.
''' </summary>
Public Class FRM_PileFins
    '-----------------------------------------------------------------------------------------------------------------
    '   GLOBAL VARIABLES
    Public GetVals As Boolean
    ''' <summary>
    ''' Working copy edited by the dialog; its indexes match FinListBox items one to one, which
    ''' every handler relies on when it reads L.Item(FinListBox.SelectedIndex).
    ''' </summary>
    Private L As New List(Of PileFinModule.PileFinConfiguration)
    ''' <summary>
    ''' False only while UpdateFRM loads a configuration into the controls; handlers that check it
    ''' skip writing those loaded values back into L.
    ''' </summary>
    Private iMode As Boolean = True
    '-----------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------
    Friend Sub New(ByRef a As List(Of PileFinModule.PileFinConfiguration), Optional ByVal b As Integer = -1)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UpdateUnits(CountryLookup.Project3D.GeneralInfo)
        ' Editing a clone means Cancel leaves the caller's list untouched.
        L = PileFinModule.PileFinConfiguration.CloneList(a)
        UpdateFinList(L, FinListBox)

        ' A requested index b is used only if it exists, e.g. b = 3 with two fins leaves nothing
        ' selected; the default -1 selects the first fin when there is one.
        If b >= 0 Then
            If (FinListBox.Items.Count - 1) >= b Then
                FinListBox.SelectedIndex = b
            End If
        ElseIf FinListBox.Items.Count > 0 Then
            FinListBox.SelectedIndex = 0
        End If

        If FinListBox.Items.Count > 0 Then
            FinListBox.Enabled = True
        End If
        ' ShowDialog blocks until OK or Cancel hides the form, so the code below runs once the
        ' user is done.
        ShowDialog()

        ' Because a is ByRef, assigning the clone replaces the caller's variable; the Clear
        ' beforehand also empties the list object the caller originally passed in.
        If Me.GetVals Then
            a.Clear()
            a = PileFinModule.PileFinConfiguration.CloneList(L)
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the names from a in order, so each item index equals the position in the list, and
    ''' enables Delete only when there is at least one fin.
    ''' </summary>
    Private Sub UpdateFinList(ByRef a As List(Of PileFinModule.PileFinConfiguration), ByRef b As ListBox)

        b.Items.Clear()
        For Each ITEM As PileFinModule.PileFinConfiguration In a
            b.Items.Add(ITEM.NAME)
        Next
        If a.Count = 0 Then
            FinListBox.Enabled = False
            DeleteButton.Enabled = False
        Else
            FinListBox.Enabled = False
            DeleteButton.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' The headers use += to append the unit suffix, so this must run only once, as it does from
    ''' the constructor.
    ''' </summary>
    Private Sub UpdateUnits(ByRef a As ProjectInfoHelper.ProjectInfo2)

        PointXColumn.HeaderText += " [" & a.Finish & "]"
        PointZColumn.HeaderText += " [" & a.Finish & "]"
        HeightUnitLabel.Text = a.Finish
        DiameterUnitLabel.Text = a.Finish
        LengthUnitLabel.Text = a.Finish
        WidthUnitLabel.Text = a.Finish

    End Sub
    ''' <summary>
    ''' Setting the profile and section combo indexes here also fires their SelectedIndexChanged
    ''' handlers, which switch group and panel visibility to match the loaded fin.
    ''' </summary>
    Private Sub UpdateFRM(ByRef a As PileFinModule.PileFinConfiguration)
        iMode = False
        NameTextBox.Text = a.NAME
        DiameterTextBox.Text = a.Diameter
        ThicknessTextBox.Text = a.WebThickness
        LengthTextBox.Text = a.Length
        PlatesComboBox.Text = a.NPLATES
        ProfileTypeComboBox.SelectedIndex = a.PROFILE_TYPE
        WidthTextBox.Text = a.FlangeWidth
        SectionTypeComboBox.SelectedIndex = a.SECTION_TYPE
        UpdateFinGrid(a, PointsGrid)
        iMode = True
    End Sub
    ''' <summary>
    ''' Adds one row per profile point so a row index equals the point's position in ProfilePoints,
    ''' which the grid handlers depend on.
    ''' </summary>
    Private Sub UpdateFinGrid(ByRef a As PileFinModule.PileFinConfiguration, ByRef b As DataGridView)

        b.Rows.Clear()
        Dim i As Integer = -1
        For Each ITEM As SlabReinforcement.SlabPoint In a.ProfilePoints
            i += 1
            b.Rows.Add()
            UpdateFinRow(ITEM, b, i)
        Next
    End Sub
    ''' <summary>
    ''' Column 0 holds X and column 1 holds Z.
    ''' </summary>
    Private Sub UpdateFinRow(ByRef a As SlabReinforcement.SlabPoint, ByRef b As DataGridView, ByRef c As Integer)

        b.Item(0, c).Value = a.X
        b.Item(1, c).Value = a.Z

    End Sub
    Private Sub CBX_TYPE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProfileTypeComboBox.SelectedIndexChanged

        ' Index 0 shows the dimension inputs and index 1 the point grid; any other index leaves
        ' visibility unchanged.
        Select Case ProfileTypeComboBox.SelectedIndex
            Case 0
                DimensionsGroup.Visible = True
                PointsGroup.Visible = False
            Case 1
                DimensionsGroup.Visible = False
                PointsGroup.Visible = True
        End Select

    End Sub
    ''' <summary>
    ''' SelectionChangeCommitted fires only for user selections, so loading a fin in UpdateFRM does
    ''' not write back through this handler.
    ''' </summary>
    Private Sub CBX_TYPE_SelectedValCom(sender As Object, e As EventArgs) Handles ProfileTypeComboBox.SelectionChangeCommitted

        Dim i As Integer = FinListBox.SelectedIndex
        If i >= 0 Then
            L.Item(i).PROFILE_TYPE = ProfileTypeComboBox.SelectedIndex
        End If

    End Sub
    ''' <summary>
    ''' Runs after Validating has passed; if the text does not convert to an integer, the stored
    ''' plate count is put back.
    ''' </summary>
    Private Sub CBX_PLATES_SelectedValueChanged(sender As Object, e As EventArgs) Handles PlatesComboBox.Validated

        Dim i As Integer = FinListBox.SelectedIndex
        If i >= 0 Then
            Try
                Dim a As Integer = CInt(PlatesComboBox.Text)
                ' Counts below 2 are stored as 2, e.g. typing 1 stores 2.
                L.Item(i).NPLATES = Math.Max(a, 2)
                PlatesComboBox.Text = a
            Catch ex As Exception
                PlatesComboBox.Text = CInt(L.Item(i).NPLATES)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Cancelling keeps focus on the combo box while its text cannot be converted to an integer.
    ''' </summary>
    Private Sub CBX_PLATES_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles PlatesComboBox.Validating

        Dim i As Integer = FinListBox.SelectedIndex
        If i >= 0 Then
            Try
                Dim a As Integer = CInt(sender.Text())
                L.Item(i).NPLATES = Math.Max(a, 2)
                PlatesComboBox.Text = a
            Catch ex As Exception
                e.Cancel = True
            End Try
        End If

    End Sub
    Private Sub TXT_Name_Validated(sender As Object, e As EventArgs) Handles NameTextBox.Validated

        Dim i As Integer = FinListBox.SelectedIndex
        If i >= 0 Then
            ' Stores the text as typed whenever a fin is selected.
            L.Item(i).NAME = NameTextBox.Text
        End If

    End Sub
    Private Sub TXT_Dp_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles DiameterTextBox.Validating

        Try
            ' ValidatePositiveNumber reports bad input by throwing; the catch cancels the focus
            ' change and shows the message through InputErrors.
            UnitConversions.ValidatePositiveNumber(sender)
            Dim i As Integer = FinListBox.SelectedIndex
            ' With no fin selected the input is still checked but nothing is stored.
            If i < 0 Then Exit Sub
            L.Item(i).Diameter = DiameterTextBox.Text
        Catch ex As Exception
            e.Cancel = True
            InputErrors.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Tp_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ThicknessTextBox.Validating

        Try
            ' Same check and error display as the diameter box, storing into WebThickness.
            UnitConversions.ValidatePositiveNumber(sender)
            Dim i As Integer = FinListBox.SelectedIndex
            If i < 0 Then Exit Sub
            L.Item(i).WebThickness = ThicknessTextBox.Text
        Catch ex As Exception
            e.Cancel = True
            InputErrors.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_L_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles LengthTextBox.Validating

        Try
            ' Same check and error display as the diameter box, storing into Length.
            UnitConversions.ValidatePositiveNumber(sender)
            Dim i As Integer = FinListBox.SelectedIndex
            If i < 0 Then Exit Sub
            L.Item(i).Length = LengthTextBox.Text
        Catch ex As Exception
            e.Cancel = True
            InputErrors.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub LST_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FinListBox.SelectedIndexChanged

        ' This is the only path that loads a fin into the details; an index of -1 disables the
        ' details group instead of reading L.
        Dim i As Integer = FinListBox.SelectedIndex
        If i < 0 Then
            DetailsGroup.Enabled = False
        Else
            DetailsGroup.Enabled = True
            UpdateFRM(L.Item(i))
        End If

    End Sub
    Private Sub RBTN_New1_Click(sender As Object, e As EventArgs) Handles NewButton.Click
        'new name 
        Dim p As New PileFinModule.PileFinConfiguration(True)
        ' The name uses the count before adding plus one, e.g. with two fins the new one is Fin3.
        p.NAME = "Fin" & L.Count + 1
        L.Add(p)
        FinListBox.Items.Add(p.NAME)
        ' Selecting the new entry fires the index changed handler, which loads the new fin's
        ' default values into the details.
        FinListBox.SelectedIndex = FinListBox.Items.Count - 1
        FinListBox.Enabled = True
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles ClearAllButton.Click
        ' L and the list box are cleared together so their indexes stay aligned.
        L.Clear()
        FinListBox.Items.Clear()
        FinListBox.Enabled = False
        DeleteButton.Enabled = False
    End Sub
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Hiding without setting GetVals makes the constructor skip copying L back to the caller.
        Me.Hide()
    End Sub
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Me.GetVals = True
        Me.Hide()
    End Sub
    Private Sub DGV_Validating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles PointsGrid.CellValidating

        ' Skipped while UpdateFRM refills the grid, so loaded values are not written back as
        ' edits.
        If iMode = False Then Exit Sub
        Dim i As Integer = FinListBox.SelectedIndex
        If i >= 0 Then
            If PointsGrid.Rows(e.RowIndex).IsNewRow Then Exit Sub
            Dim j As Integer = e.RowIndex
            ' When the edited row has no point yet (j equals Count), an empty point is appended so
            ' index j is valid before X or Z is assigned.
            If j = L.Item(i).ProfilePoints.Count Then L.Item(i).ProfilePoints.Add(New SlabReinforcement.SlabPoint)
            Dim p As Integer = e.ColumnIndex
            Select Case p
                Case 0
                    Try
                        If Not IsNumeric(e.FormattedValue) Then Throw New Exception
                        L.Item(i).ProfilePoints.Item(j).X = e.FormattedValue
                    Catch ex As Exception
                        e.Cancel = True
                    End Try
                Case 1
                    Try
                        If Not IsNumeric(e.FormattedValue) Then Throw New Exception
                        ' Z is rejected when below the value from NumericConstants.GetDouble(8); X
                        ' only has to be numeric.
                        If CDbl(e.FormattedValue) < NumericConstants.GetDouble(8) Then Throw New Exception
                        L.Item(i).ProfilePoints.Item(j).Z = e.FormattedValue
                    Catch ex As Exception
                        e.Cancel = True
                    End Try
            End Select
        End If


    End Sub
    Private Sub DGV_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles PointsGrid.UserDeletingRow
        Dim i As Integer = FinListBox.SelectedIndex
        If i >= 0 Then
            ' The placeholder new row has no matching point, so nothing is removed for it.
            If PointsGrid.Rows(e.Row.Index).IsNewRow Then Exit Sub
            ' Removes the point at the same position as the deleted row.
            L.Item(i).ProfilePoints.RemoveAt(e.Row.Index)
        End If
    End Sub
    Private Sub DGV_UserAddedRow(sender As Object, e As EventArgs) Handles PointsGrid.UserAddedRow

        Dim i As Integer = FinListBox.SelectedIndex
        If i >= 0 Then
            ' r is the index of the last point, or -1 when the fin has none yet.
            Dim r As Integer = L.Item(i).ProfilePoints.Count - 1
            If r < 0 Then
                Dim pi As New SlabReinforcement.SlabPoint
                ' The first point gets X from GetDouble(8) and Z equal to Scale times
                ' GetDouble(17).
                pi.X = NumericConstants.GetDouble(8)
                pi.Z = CountryLookup.Project3D.GeneralInfo.Scale * NumericConstants.GetDouble(17)
                L.Item(i).ProfilePoints.Add(pi)
            Else
                Dim nextPoint As New SlabReinforcement.SlabPoint
                ' Later points copy the last point and raise Z by Scale times GetDouble(17), so
                ' each new row continues the profile one step lower in the list.
                nextPoint = L.Item(i).ProfilePoints.Item(r).Clone
                nextPoint.Z += (CountryLookup.Project3D.GeneralInfo.Scale * NumericConstants.GetDouble(17))
                L.Item(i).ProfilePoints.Add(nextPoint)
            End If
            r = L.Item(i).ProfilePoints.Count - 1
            ' Shows the appended point in the grid row at the same index, the row the user just
            ' added.
            UpdateFinRow(L.Item(i).ProfilePoints.Item(r), PointsGrid, r)

        End If

    End Sub
    Private Sub CBX_PLATES_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PlatesComboBox.SelectedIndexChanged

        ' Skipped while UpdateFRM sets the combo text; otherwise stores the value of the chosen
        ' list item.
        If iMode = False Then Exit Sub
        Dim i As Integer = FinListBox.SelectedIndex
        If i >= 0 Then
            Dim a As Integer = PlatesComboBox.SelectedIndex
            If a >= 0 Then
                L.Item(i).NPLATES = PlatesComboBox.Items.Item(a)
            End If
        End If

    End Sub
    Private Sub CBX_SHAPE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SectionTypeComboBox.SelectedIndexChanged

        ' Index 1 shows SectionPanel and index 0 hides it.
        Select Case SectionTypeComboBox.SelectedIndex
            Case 0
                SectionPanel.Visible = False
            Case 1
                SectionPanel.Visible = True
        End Select

    End Sub
    Private Sub CBX_SHAPE_SelectedCCommitted(sender As Object, e As EventArgs) Handles SectionTypeComboBox.SelectionChangeCommitted

        ' Fires only for user choices, and the iMode check also skips it during loading.
        If iMode = False Then Exit Sub
        Dim i As Integer = FinListBox.SelectedIndex
        If i >= 0 Then
            L.Item(i).SECTION_TYPE = SectionTypeComboBox.SelectedIndex
        End If

    End Sub
    Private Sub TXT_Bf_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles WidthTextBox.Validating

        Try
            ' Same check and error display as the diameter box, storing into FlangeWidth.
            UnitConversions.ValidatePositiveNumber(sender)
            Dim i As Integer = FinListBox.SelectedIndex
            If i < 0 Then Exit Sub
            L.Item(i).FlangeWidth = WidthTextBox.Text
        Catch ex As Exception
            e.Cancel = True
            InputErrors.SetError(sender, ex.Message)
        End Try

    End Sub
End Class
