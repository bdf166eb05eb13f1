''' <summary>
''' A modal dialog that edits a slab strip's segment list through a grid, working on a clone. The
''' constructor clones the reference, fills the grid and shows the dialog. It copies the clone back
''' only when OK has set GetVals. Grid events keep ELE.Strips and the rows in the same order: adding
''' appends a copy of the last segment, deleting removes the segment at the same index, and
''' validated cells write the placement and lengths back.
''' </summary>
Public Class FRM_SlabStrip
    Public GetVals As Boolean
    Dim ELE As New StripModel.SlabStrip
    Friend Sub New(ByRef ref As StripModel.SlabStrip)
        InitializeComponent()
        ELE = ref.Clone
        UpdateDGV(ELE, StripsGrid)

        ' ShowDialog blocks until the form hides, and OK hides it, so GetVals is read only after
        ' the user is done.
        Me.ShowDialog()

        ' If the dialog is closed without OK, GetVals stays False and ref keeps its old value.
        If GetVals Then ref = ELE.Clone
    End Sub

    Private Sub UpdateDGV(ByRef a As StripModel.SlabStrip, ByRef b As DataGridView)
        b.Rows.Clear()
        Dim i As Integer = -1
        For Each Element In a.Strips
            i += 1
            b.Rows.Add()
            UpdateDVGrow(i, Element, b)
        Next
    End Sub
    Private Sub UpdateDVGrow(ByRef a As Integer,
                             ByRef b As StripModel.StripSegment,
                             ByRef c As DataGridView)
        ' PlacementType is used as a position in the combo column's items, and validation turns it
        ' back into a position with IndexOf.
        c.Item(0, a).Value = PlacementColumn.Items(b.PlacementType)
        c.Item(1, a).Value = b.GetReinfDescribeTop(CountryLookup.Project3D.GeneralInfo)
        c.Item(2, a).Value = b.GetReinfDescribebot(CountryLookup.Project3D.GeneralInfo)
        c.Item(3, a).Value = b.Length1
        c.Item(4, a).Value = b.Length2
    End Sub
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetVals = True
        Me.Hide()
    End Sub

    Private Sub DGV_DeletedRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles StripsGrid.UserDeletingRow
        Dim i As Integer = e.Row.Index
        Try
            ' Row index equals list index because rows are built in list order; if removal throws,
            ' the row deletion is cancelled.
            ELE.Strips.RemoveAt(i)
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub
    Private Sub BTN_SET_NEW_Click(sender As Object, e As EventArgs) Handles AddStripButton.Click
        ELE.Strips.Add(New StripModel.StripSegment)
        Dim i As Integer = ELE.Strips.Count
        If i > 1 Then
            ' The new segment becomes a clone of the one before it; with three segments, Strips(2)
            ' becomes a clone of Strips(1).
            ELE.Strips(i - 1) = ELE.Strips.Item(i - 2).Clone
        End If
        StripsGrid.Rows.Add()
        i += -1
        UpdateDVGrow(i, ELE.Strips.Item(i), StripsGrid)
    End Sub
    Private Sub DGV_CellValueCommited(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles StripsGrid.CellValidating
        Dim ro As Integer = e.RowIndex
        With ELE.Strips.Item(ro)
            Try
                Select Case e.ColumnIndex
                    Case 0 : .PlacementType = PlacementColumn.Items.IndexOf(e.FormattedValue)
                    ' Text that CDbl cannot convert cancels validation, which keeps the user in
                    ' the cell.
                    Case 3 : .Length1 = CDbl(e.FormattedValue)
                    Case 4 : .Length2 = CDbl(e.FormattedValue)
                End Select

            Catch ex As Exception
                e.Cancel = True
            End Try

        End With
    End Sub
    Private Sub DGV_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles StripsGrid.CellContentClick
        Dim ro As Integer = e.RowIndex
        ' Header clicks report row -1.
        If ro < 0 Then Exit Sub
        With ELE.Strips.Item(ro)
            Select Case e.ColumnIndex
                Case 1
                    ' Columns 1 and 2 open the reinforcement editor on the segment's top or bottom
                    ' set.
                    Dim vals = New FRM_ReinforcementSetList(.RTOP).GetVALS
                Case 2
                    Dim vals = New FRM_ReinforcementSetList(.RBOT).GetVALS
            End Select
        End With
    End Sub
End Class
