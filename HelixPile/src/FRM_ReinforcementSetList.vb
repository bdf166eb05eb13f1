' Edits a list of rebar groups in a grid dialog. The constructor clones each group into L, fills
' one grid row per group and shows the form modally. Edits, additions and deletions change only L,
' and each grid row index matches its list index. After the dialog closes, the caller's list is
' replaced by L only if OK set GetVALS, so Cancel leaves it unchanged.
Imports Elegant.Ui

Public Class FRM_ReinforcementSetList
    Public GetVALS As Boolean
    Private L As New List(Of SectionModule.RebarGroup)

    Friend Sub New(ByRef RSV As List(Of SectionModule.RebarGroup))
        InitializeComponent()
        Dim SizeStandard As Integer = CountryLookup.DesignSections(0).SizeStandard
        SlabDesign.UploadARebarCBX(RebarColumn, CountryLookup.Rebars, SizeStandard, 0)
        For Each R As SectionModule.RebarGroup In RSV
            L.Add(R.clone)
        Next R

        UpdateDGV(L, ReinforcementGrid)
        ' ShowDialog blocks until either button calls Hide, and only then does the copy-back below
        ' run.
        ShowDialog()
        If GetVALS Then
            RSV.Clear()
            RSV.AddRange(L)
        End If
    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetVALS = True
        Hide()
    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Hide()
    End Sub

    Private Sub UpdateDGVrow(ByRef ir As Integer, ByRef r As SectionModule.RebarGroup, ByRef DGV As DataGridView)
        ' Column 0 shows the combo item that matches the bar's name. Columns 1 to 5 hold the
        ' centre, the spacing flag as 1 or 0, the spacing, Position2 and the offset.
        DGV.Item(0, ir).Value = RebarColumn.Items(RebarColumn.Items.IndexOf(r.Bar.Name)).ToString
        DGV.Item(1, ir).Value = r.CentreCoord
        Select Case r.UseSpacing
            Case True : DGV.Item(2, ir).Value = 1
            Case False : DGV.Item(2, ir).Value = 0
        End Select
        DGV.Item(3, ir).Value = r.Space
        DGV.Item(4, ir).Value = r.Position2
        DGV.Item(5, ir).Value = r.OffsetX
    End Sub

    Private Sub UpdateDGV(ByRef A As List(Of SectionModule.RebarGroup), ByRef BP As DataGridView)
        BP.Rows.Clear()
        For I As Integer = 0 To A.Count - 1 Step 1
            BP.Rows.Add()
            UpdateDGVrow(I, A(I), BP)
        Next I
    End Sub

    ''' <summary>
    ''' Writes each validated cell straight into the group at the same row index. A value that fails
    ''' conversion, such as text in a numeric column, throws; the catch cancels validation and keeps
    ''' the user in the cell.
    ''' </summary>
    Private Sub DGV_CellValueCommited(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles ReinforcementGrid.CellValidating
        Dim IR As Integer = e.RowIndex
        Try
            Select Case e.ColumnIndex
                Case 0 : ' "Rebar"
                    Dim R As New SlabDesign.Rebar
                    R = SlabDesign.RebarFrom(CountryLookup.Rebars(), CStr(e.FormattedValue))
                    L(IR).Bar = New SlabDesign.Rebar With {.SteelArea = R.SteelArea, .IsTension = R.IsTension, .Name = R.Name, .Standard = R.Standard, .Diameter = R.Diameter}
                Case 1 : ' "C", 
                    L(IR).CentreCoord = CDbl(e.FormattedValue)
                Case 2 : ' "UseSpacing"
                    Select Case e.FormattedValue
                        Case 0 : L(IR).UseSpacing = False
                        Case 1, True : L(IR).UseSpacing = True
                    End Select
                Case 3 : ' "Space"
                    L(IR).Space = CDbl(e.FormattedValue)
                Case 4 : ' "N"
                    L(IR).Position2 = CDbl(e.FormattedValue)
                Case 5 : ' "OffsetX"
                    L(IR).OffsetX = CDbl(e.FormattedValue)
            End Select
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub

    Private Sub BTN_SET_NEW_Click(sender As Object, e As EventArgs) Handles SetNewButton.Click
        Dim RS As New SectionModule.RebarGroup
        RS.Bar = CountryLookup.Rebars(0)
        ' A new group copies the last one. With an empty list it uses the first lookup rebar and
        ' default values for the other fields.
        If L.Count > 0 Then
            RS = L(L.Count - 1).clone
        End If
        L.Add(RS)
        ReinforcementGrid.Rows.Add()
        UpdateDGVrow(ReinforcementGrid.Rows.Count - 1, RS, ReinforcementGrid)
    End Sub

    Private Sub DGV_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles ReinforcementGrid.UserDeletingRow
        Try
            ' Removing the same index from L keeps the list in step with the grid rows. If removal
            ' fails, the row deletion is cancelled.
            L.RemoveAt(e.Row.Index)
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub
End Class
