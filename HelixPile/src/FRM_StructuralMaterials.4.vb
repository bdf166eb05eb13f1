Partial Public Class FRM_StructuralMaterials
    Inherits Form


#Region "STEEL"
    ''' <summary>
    ''' Runs whenever a SectionGrid cell is left after editing, and does nothing while _isLoaded is
    ''' True. Each column is parsed with CDbl. Text that cannot be converted is replaced by the
    ''' value stored for that row in the selected steel material. A number under amin sets e.Cancel
    ''' so the cell keeps focus. The bare Throw after e.Cancel only jumps to the empty outer Catch,
    ''' which leaves the method with the cancel still set.
    ''' </summary>
    Private Sub DGR_SteelM_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles SectionGrid.CellValidating
        'En este sub se valida el contenido de cada una de las celdas del datagridview
        Dim colIndex As Integer
        Dim rowindex As Integer
        Dim str As String
        Dim new_string As String
        Dim num As Double
        ' Columns 0 to 2 reject values strictly below amin, but column 3 uses <= and so also
        ' rejects a value equal to amin.
        Dim amin As Double = NumericConstants.GetDouble(8)

        Try
            If _isLoaded = True Then Exit Sub
            ' Grid row i of SectionGrid corresponds to element i of the arrays of the material
            ' selected in SteelList, so the reverts below index those arrays with rowindex
            ' directly.
            Dim matIndex As Integer = SteelList.SelectedIndex
            colIndex = e.ColumnIndex
            rowindex = e.RowIndex
            str = sender(colIndex, rowindex).value.ToString


            Select Case colIndex
                Case 0
                    Try
                        num = CDbl(str)
                    Catch ex As Exception
                        ' Reverts to the stored strain. On a row typed past the end of Strains the
                        ' index is out of range, and the outer Catch ends the handler.
                        SectionGrid(colIndex, rowindex).Value = _steelMaterials(matIndex).Strains(rowindex)
                        Exit Select
                    End Try

                    If num < amin Then
                        e.Cancel = True
                        Throw New Exception
                    End If
                    SectionGrid(colIndex, rowindex).Value = str
                Case 1
                    '-FT
                    Try
                        num = CDbl(str)
                    Catch ex As Exception
                        SectionGrid(colIndex, rowindex).Value = _steelMaterials(matIndex).Stresses(rowindex)
                        Exit Select
                    End Try

                    If num < amin Then
                        e.Cancel = True
                        Throw New Exception
                    End If
                Case 2
                    '-FuT
                    Try
                        num = CDbl(str)
                    Catch ex As Exception
                        SectionGrid(colIndex, rowindex).Value = _steelMaterials(matIndex).UltimateStresses(rowindex)
                        Exit Select
                    End Try

                    If num < amin Then
                        e.Cancel = True
                        Throw New Exception
                    End If
                Case 3
                    '-FtA (δ-Ft)
                    Try
                        num = CDbl(str)
                    Catch ex As Exception
                        ' Column 3 is the only column that accepts non-numeric text. The cell
                        ' shows NOT DEFINED and the stored reference stress for the row becomes
                        ' NumericConstants.GetDouble(3) instead of being reverted.
                        new_string = "NOT DEFINED"
                        SectionGrid(colIndex, rowindex).Value = new_string
                        _steelMaterials(matIndex).ReferenceStresses(rowindex) = NumericConstants.GetDouble(3)
                        Exit Select
                    End Try

                    If num <= amin Then
                        e.Cancel = True
                        Throw New Exception
                    End If
            End Select


            rowindex = rowindex


        Catch ex As Exception

        End Try


    End Sub
    Private Sub DGR_SteelM_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles SectionGrid.CellValidated
        Dim colIndex As Integer
        Dim rowIndex As Integer
        Dim str As String
        Dim num As Double

        Try
            Dim matIndex As Integer = SteelList.SelectedIndex
            colIndex = e.ColumnIndex
            rowIndex = e.RowIndex
            str = sender(colIndex, rowIndex).value.ToString
            num = CDbl(str)
            Select Case colIndex
                Case 0

                Case 1
                    '-FT

                Case 2
                    '-FuT

                Case 3
                    '-FtA (δ-Ft)


            End Select

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Runs once focus leaves SectionGrid. It copies every grid row back into the four arrays of
    ''' the material selected in SteelList, then refreshes the Ft and Fu boxes from row 0. The
    ''' arrays are resized first so their length matches the grid, which keeps the row-to-index
    ''' mapping that the validation and deletion handlers rely on.
    ''' </summary>
    Private Sub DGR_SteelM_Validated(sender As Object, e As EventArgs) Handles SectionGrid.Validated
        'En este sub se listan los objetos materiales de acero
        Dim ll_ssMatID As Integer
        Dim i As Integer

        Dim _rowsCount As Integer


        Try
            ll_ssMatID = SteelList.SelectedIndex
            ' Subtracting 2 drops the new-row placeholder and turns a count into an upper bound.
            ' Three data rows plus the new row give Count 4, so each array gets bound 2, which is
            ' three elements. With only the placeholder row the bound is -1, giving empty arrays
            ' and no loop passes.
            _rowsCount = SectionGrid.Rows.Count - 2
            ' ReDim Preserve keeps values up to the new bound and drops those beyond it, so rows
            ' removed from the grid are cut off here too.
            ReDim Preserve _steelMaterials(ll_ssMatID).Strains(_rowsCount)
            'Ft
            ReDim Preserve _steelMaterials(ll_ssMatID).ReferenceStresses(_rowsCount)
            'Fuk
            ReDim Preserve _steelMaterials(ll_ssMatID).UltimateStresses(_rowsCount)
            'Ft
            ReDim Preserve _steelMaterials(ll_ssMatID).Stresses(_rowsCount)
            For i = 0 To _rowsCount
                ' Each row has its own Try, so a cell that cannot be converted stops only that
                ' row. Fields after the failing column keep their previous values and the loop
                ' continues with the next row.
                Try
                    _steelMaterials(ll_ssMatID).Strains(i) = SectionGrid(0, i).Value
                    _steelMaterials(ll_ssMatID).Stresses(i) = SectionGrid(1, i).Value
                    _steelMaterials(ll_ssMatID).UltimateStresses(i) = SectionGrid(2, i).Value
                    _steelMaterials(ll_ssMatID).ReferenceStresses(i) = SectionGrid(3, i).Value
                Catch ex As Exception

                End Try

            Next


        Catch ex As Exception

        End Try

        Try
            ' Row 0 drives the summary boxes. When the arrays are empty, the index fails and the
            ' boxes keep their old text.
            FutValueBox.Text = _steelMaterials(ll_ssMatID).UltimateStresses(0)
            FtValueBox.Text = _steelMaterials(ll_ssMatID).Stresses(0)
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Keeps the four stress-strain arrays of the selected steel material aligned with SectionGrid
    ''' when the user deletes a row. The delete is refused while the grid holds at most one row, and
    ''' the handler does nothing while _isLoaded is True.
    ''' </summary>
    Private Sub DGR_SteelM_UserDeletingRow(ByVal sender As Object, ByVal e As DataGridViewRowCancelEventArgs) Handles SectionGrid.UserDeletingRow
        Dim lastRow As Integer
        Dim rowIndex As Integer

        If _isLoaded = True Then Exit Sub
        Try
            lastRow = sender.Rows.Count - 1

            If lastRow > 0 Then
                rowIndex = e.Row.Index
            Else
                e.Cancel = True
                Exit Sub
            End If

            ' The row is removed from all four arrays at the same index, so element i of each
            ' still describes grid row i after the delete.
            Dim matIndex As Integer = SteelList.SelectedIndex

            'In the material sets
            GeometryHelpers.Array_RemoveItem(_steelMaterials(matIndex).Strains, rowIndex)
            GeometryHelpers.Array_RemoveItem(_steelMaterials(matIndex).Stresses, rowIndex)
            GeometryHelpers.Array_RemoveItem(_steelMaterials(matIndex).UltimateStresses, rowIndex)
            GeometryHelpers.Array_RemoveItem(_steelMaterials(matIndex).ReferenceStresses, rowIndex)


        Catch ex As Exception

        End Try




    End Sub

#End Region

#Region "REBAR"
    ''' <summary>
    ''' Grows _rebarMaterials and _rebarIndices by one slot, fills the new slot from the previous
    ''' last material and names it MSTBH plus the new index. For example, upper bound 2 gives index
    ''' 3 and the name MSTBH3. _rebarMaterials must already be allocated, because GetUpperBound runs
    ''' outside the Try.
    ''' </summary>
    Private Sub DGR_Rebar_AddRow(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs)
        Dim newIndex As Integer
        Dim lastIndex As Integer
        lastIndex = _rebarMaterials.GetUpperBound(0)
        newIndex = lastIndex + 1

        ReDim Preserve _rebarMaterials(newIndex)
        ReDim Preserve _rebarIndices(newIndex)

        _rebarMaterials(newIndex) = _rebarMaterials(lastIndex)
        _rebarIndices(newIndex) = -1

        Try
            _rebarMaterials(newIndex).Name = "MSTBH" & newIndex
            Update_DGR_rebarRow(_rebarMaterials(newIndex), newIndex)

        Catch ex As Exception

        End Try



    End Sub
    Private Sub Update_DGR_rebarRow(ByRef ll_bHM As MaterialRoutines.Material, ByVal ind As Integer)
    End Sub
    ''' <summary>
    ''' Checks rebar grid edits: columns 1 and 2 must convert with CDbl and be at least amin, or
    ''' e.Cancel keeps focus in the cell. Text CDbl cannot convert raises an exception that the
    ''' outer Catch absorbs without setting e.Cancel, so such an edit is not blocked here.
    ''' </summary>
    Private Sub DGR_Rebar_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs)
        Dim colIndex As Integer
        Dim rowindex As Integer
        Dim str As String
        Dim num As Double
        Dim amin As Double = NumericConstants.GetDouble(8)


        Try

            colIndex = e.ColumnIndex
            rowindex = e.RowIndex
            str = sender(colIndex, rowindex).value.ToString

            Select Case colIndex
                Case 0
                    '-Cell type
                    If str = "" Then str = "NOT DEFINED"

                Case 1
                    num = CDbl(str)
                    If num < amin Then
                        e.Cancel = True
                        Throw New Exception
                    End If
                Case 2
                    num = CDbl(str)
                    If num < amin Then
                        e.Cancel = True
                        Throw New Exception
                    End If

            End Select


            rowindex = rowindex


        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Writes a validated rebar cell into _rebarMaterials at the grid row's index. Column 0 sets
    ''' the name, column 1 the first element of Stresses and column 2 the elastic modulus. A failed
    ''' conversion leaves the field unchanged.
    ''' </summary>
    Private Sub DGR_Rebar_CellValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim colIndex As Integer
        Dim rowIndex As Integer
        Dim str As String

        Try

            colIndex = e.ColumnIndex
            rowIndex = e.RowIndex
            str = sender(colIndex, rowIndex).value.ToString

            Select Case colIndex
                Case 0
                    _rebarMaterials(rowIndex).Name = str

                Case 1
                    _rebarMaterials(rowIndex).Stresses(0) = CDbl(str)

                Case 2
                    _rebarMaterials(rowIndex).ElasticModulus = CDbl(str)
            End Select


            rowIndex = rowIndex

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Cancels the delete while the grid has at most one row. Otherwise it removes the material
    ''' through MaterialRoutines.Delete_Material and the matching _rebarIndices entry at the same
    ''' index, keeping both arrays aligned with the rows.
    ''' </summary>
    Private Sub DGR_Rebar_UserDeletingRow(ByVal sender As Object, ByVal e As DataGridViewRowCancelEventArgs)
        Dim rowIndex As Integer
        Try
            rowIndex = sender.Rows.Count - 1

            If rowIndex > 0 Then
                rowIndex = e.Row.Index
            Else
                e.Cancel = True
                Exit Sub
            End If
            MaterialRoutines.Delete_Material(_rebarMaterials, rowIndex)
            GeometryHelpers.Array_RemoveItem(_rebarIndices, rowIndex)


        Catch ex As Exception

        End Try


    End Sub

#End Region

#Region "CONCRETE"

    ''' <summary>
    ''' Appends a concrete material when the user adds a ConcreteGrid row. Both arrays grow by one,
    ''' and the new slot is filled from the previous last material and named C30 plus its index, so
    ''' upper bound 4 gives C305. Update_DGR_ConcRow then writes it into row newIndex.
    ''' </summary>
    Private Sub DGR_Conc_AddRow(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs) Handles ConcreteGrid.UserAddedRow

        Dim newIndex As Integer
        Dim lastIndex As Integer

        lastIndex = _concreteMaterials.GetUpperBound(0)
        newIndex = lastIndex + 1

        ReDim Preserve _concreteMaterials(newIndex)
        ReDim Preserve _concreteIndices(newIndex)

        _concreteMaterials(newIndex) = _concreteMaterials(lastIndex)
        _concreteIndices(newIndex) = -1

        Try
            _concreteMaterials(newIndex).Name = "C30" & newIndex
            Update_DGR_ConcRow(_concreteMaterials(newIndex), newIndex)

        Catch ex As Exception

        End Try
    End Sub
    Private Sub Update_DGR_ConcRow(ByRef ll_ConcM As MaterialRoutines.Material, ByVal ind As Integer)
        'This sub is used to update the concrete material table whenever either the ui was updated or a new concrete material was uploaded by the user.

        Try
            '-Output the information in the corresponding LOCAL datagridview
            ConcreteGrid.Rows(ind).HeaderCell.Value = ind.ToString

            ' This column order (name, compressive strength, unit weight, elastic modulus,
            ' secondary strength) must match the mapping in DGR_Conc_CellValidated.
            ConcreteGrid.Item(0, ind).Value = ll_ConcM.Name
            ConcreteGrid.Item(1, ind).Value = ll_ConcM.CompressiveStrength
            ConcreteGrid.Item(2, ind).Value = ll_ConcM.UnitWeight
            ConcreteGrid.Item(3, ind).Value = ll_ConcM.ElasticModulus
            ConcreteGrid.Item(4, ind).Value = ll_ConcM.SecondaryStrength

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Validates concrete cell edits. A blank name in column 0 is written back as NOT DEFINED.
    ''' Columns 1 and 2 must be numbers of at least amin, or e.Cancel keeps focus in the cell.
    ''' Columns 3 and 4 are not checked here.
    ''' </summary>
    Private Sub DGR_Conc_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles ConcreteGrid.CellValidating
        Dim colIndex As Integer
        Dim rowindex As Integer
        Dim str As String
        Dim num As Double
        Dim amin As Double = NumericConstants.GetDouble(8)


        Try

            colIndex = e.ColumnIndex
            rowindex = e.RowIndex
            str = sender(colIndex, rowindex).value.ToString

            Select Case colIndex
                Case 0
                    '-Cell type
                    If str = "" Then str = "NOT DEFINED"
                    ConcreteGrid.Item(colIndex, rowindex).Value = str

                Case 1
                    num = CDbl(str)
                    If num < amin Then
                        e.Cancel = True

                        Throw New Exception
                    End If
                Case 2
                    num = CDbl(str)
                    If num < amin Then
                        e.Cancel = True

                        Throw New Exception
                    End If
            End Select

            rowindex = rowindex

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Stores each validated concrete cell in _concreteMaterials at the grid row index, in the same
    ''' column order as Update_DGR_ConcRow. A value CDbl cannot convert leaves the field unchanged.
    ''' </summary>
    Private Sub DGR_Conc_CellValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles ConcreteGrid.CellValidated
        Dim colIndex As Integer
        Dim rowIndex As Integer
        Dim str As String

        Try

            colIndex = e.ColumnIndex
            rowIndex = e.RowIndex
            str = sender(colIndex, rowIndex).value.ToString

            Select Case colIndex
                Case 0
                    _concreteMaterials(rowIndex).Name = str

                Case 1
                    _concreteMaterials(rowIndex).CompressiveStrength = CDbl(str)

                Case 2
                    _concreteMaterials(rowIndex).UnitWeight = CDbl(str)
                Case 3
                    _concreteMaterials(rowIndex).ElasticModulus = CDbl(str)
                Case 4
                    _concreteMaterials(rowIndex).SecondaryStrength = CDbl(str)
            End Select
            rowIndex = rowIndex

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Uses the same guard as the rebar grid: with at most one row the delete is cancelled.
    ''' Otherwise the material and its _concreteIndices entry are removed at the deleted row's
    ''' index.
    ''' </summary>
    Private Sub DGR_Conc_UserDeletingRow(ByVal sender As Object, ByVal e As DataGridViewRowCancelEventArgs) Handles ConcreteGrid.UserDeletingRow

        Dim rowIndex As Integer
        Try
            rowIndex = sender.Rows.Count - 1

            If rowIndex > 0 Then
                rowIndex = e.Row.Index
            Else
                e.Cancel = True
                Exit Sub
            End If
            MaterialRoutines.Delete_Material(_concreteMaterials, rowIndex)
            GeometryHelpers.Array_RemoveItem(_concreteIndices, rowIndex)


        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "IMPORTAR ACERO"

    ''' <summary>
    ''' Rebuilds MaterialComboBox from _materialRecords whenever a standard is chosen. Only index 0
    ''' reloads _materialRecords, with the US steel set for the project's unit system. Indexes 1 to
    ''' 3 list whatever _materialRecords already holds. With no selection (-1) the list stays empty,
    ''' and selecting item 0 on an empty list throws and is caught.
    ''' </summary>
    Private Sub CBX_Standard_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StandardComboBox.SelectedIndexChanged
        Dim lastIndex As Integer
        Dim i As Integer
        Dim standardIndex As Integer
        Try

            MaterialComboBox.Items.Clear()

        Catch ex As Exception

        End Try

        Try
            standardIndex = StandardComboBox.SelectedIndex
            Select Case standardIndex
                Case 0 'US STEEL
                    '-Import the steel section database
                    MaterialRoutines.StandardUsSteelMaterials(_materialRecords, CountryLookup.Project3D.GeneralInfo.UnitSystem)


                Case 1

                Case 2

                Case 3
            End Select


            If standardIndex >= 0 Then
                lastIndex = _materialRecords.GetUpperBound(0)
                For i = 0 To lastIndex

                    MaterialComboBox.Items.Add(_materialRecords(i).Name)

                Next
            End If
            MaterialComboBox.SelectedIndex = 0
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Replaces the active steel material with the database entry named by MaterialComboBox.Text,
    ''' then refreshes SteelGrid, the panel and SteelList. The target index comes from SteelGrid's
    ''' current row when edit buttons are shown, otherwise from SteelList. It is clamped to the
    ''' array, so with upper bound 2 an index of 5 becomes 2 and -1 becomes 0.
    ''' </summary>
    Private Sub BTN_ImportSteel_Click(sender As Object, e As EventArgs) Handles ImportSteelButton.Click
        Dim matIndex As Integer
        Dim selIndex As Integer
        '+Obtener el material activo.
        Try
            If _hideEditButtons = False Then
                matIndex = SteelGrid.CurrentRow.Index
            Else
                matIndex = SteelList.SelectedIndex
            End If
        Catch ex As Exception
            matIndex = 0
        End Try


        If matIndex > _steelMaterials.GetUpperBound(0) Then matIndex = _steelMaterials.GetUpperBound(0)
        If matIndex < 0 Then matIndex = 0

        Try
            selIndex = MaterialComboBox.SelectedIndex


        Catch ex As Exception
            selIndex = 0
        End Try
        If selIndex < 0 Then selIndex = 0

        '+Obtener el material seleccionado
        Try
            ' The lookup uses the combo text rather than its index. Any failure is shown in a
            ' message box, and the refresh below still runs.
            MaterialRoutines.Material_fromSteelWDatabase(MaterialComboBox.Text, _databasePath, _steelMaterials(matIndex), CountryLookup.Project3D.GeneralInfo.UnitSystem)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try


        Try
            SteelGrid(0, matIndex).Value = _steelMaterials(matIndex).Name
            SteelGrid(1, matIndex).Value = _steelMaterials(matIndex).Stresses
            SteelGrid(2, matIndex).Value = _steelMaterials(matIndex).ElasticModulus
            SteelGrid(3, matIndex).Value = _steelMaterials(matIndex).UnitWeight
        Catch ex As Exception

        End Try

        ' While _isLoaded is True, DGR_SteelM_CellValidating and DGR_SteelM_UserDeletingRow return
        ' at once and LST_STL_SelectedIndexChanged skips its panel refresh. This means refilling
        ' through Update_STL_Panel does not run the cell validation.
        _isLoaded = True


        Update_STL_Panel(_steelMaterials(matIndex))

        _isLoaded = False

        ' _isLoaded is already False here, so if reselecting raises LST_STL_SelectedIndexChanged,
        ' that handler refreshes the panel again.
        SteelList.Items(matIndex) = _steelMaterials(matIndex).Name
        '+Establecer el material activo a ese que pusimos
        SteelList.SelectedIndex = matIndex

    End Sub


#End Region

End Class
