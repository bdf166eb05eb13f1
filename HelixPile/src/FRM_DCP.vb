' Edits a working list of DCP records in a modal dialog: each record's details in text boxes and
' its depth and blow-count points in a grid, with points that can be typed, inserted, deleted or
' imported from a text file. The constructor copies every project record into the private Layers
' list and records each copy's source position in DCPindex_To_DSindex, then blocks in ShowDialog.
' Only when OK set GetValues does it copy Layers back over the project list and renumber the
' design sections' DCP links through ExamineDSforDCP. The grid handlers keep Layers and GridPoints
' in step, with GridLoaded raised and lowered around each reload of the grid.
Partial Public Class FRM_DCP
    Public GetValues As Boolean
    Private Layers As New List(Of MOD_DCP.DCP_Record)
    Private GridLoaded As Boolean = False
    Private DCPindex_To_DSindex As Integer()

    ''' <summary>
    ''' nSEC is not read here; iRec picks the record shown first and is clamped to 0, so -1 selects
    ''' the first record. Edits go to CopyTo copies, so Cancel, which leaves GetValues False, leaves
    ''' the project records as they were.
    ''' </summary>
    Public Sub New(ByRef nSEC As Integer, ByRef iRec As Integer)
        ' This call is required by the designer.
        InitializeComponent()
        AddHandler BtnInsertPoint.Click, AddressOf BTNinsert_Click
        AddHandler DialogImport.FileOk, AddressOf OpenFileDialog1_Ok

        ' The map starts as the identity, so entry i holds i, meaning "Layers(i) came from project
        ' record i".
        If CountryLookup.Project3D.DCP_Records.Count > 0 Then
            Dim nn As Integer = CountryLookup.Project3D.DCP_Records.Count - 1
            If nn >= 0 Then
                ReDim DCPindex_To_DSindex(nn)
                For i As Integer = 0 To CountryLookup.Project3D.DCP_Records.Count - 1
                    DCPindex_To_DSindex(i) = i
                    Layers.Add(New MOD_DCP.DCP_Record)
                    CountryLookup.Project3D.DCP_Records(i).CopyTo(Layers(i))
                    ListLayers.Items.Add(CountryLookup.Project3D.DCP_Records(i).Name)
                Next
                ListLayers.SelectedIndex = Math.Max(iRec, 0)
            End If
        End If
        EnableBoxes(Layers)
        LabelTopElevationUnit.Text = CountryLookup.GeneralInfo().Panel

        ' ShowDialog blocks until OK or Cancel hides the form; the code after it runs once the
        ' dialog has closed.
        ShowDialog()

        If GetValues Then
            If Layers.Count > 0 Then
                Dim n As Integer = Layers.Count - 1
                CountryLookup.Project3D.DCP_Records.Clear()
                For i As Integer = 0 To n
                    CountryLookup.Project3D.DCP_Records.Add(New MOD_DCP.DCP_Record)
                    Layers(i).CopyTo(CountryLookup.Project3D.DCP_Records(i))
                Next
            Else
                CountryLookup.Project3D.DCP_Records.Clear()
            End If
            ' Design sections still point at the old record positions, so they are remapped to the
            ' new ones. Example: with records 0, 1, 2 and record 1 deleted, the map is {0, 2}, so
            ' a section linked to 2 becomes 1 and one linked to 1 becomes -1.
            ExamineDSforDCP(CountryLookup.DesignSections(), DCPindex_To_DSindex)
        End If
    End Sub
#Region "Layers"
    ''' <summary>
    ''' Reloads the grid from a's points, column 0 depth and column 1 blow count. GridLoaded stays
    ''' False for the whole load and is set to True at the end.
    ''' </summary>
    Private Sub UpdateDCPgrid(ByRef a As MOD_DCP.DCP_Record)
        Dim i As Integer
        Dim CLRamax As Boolean = False
        GridLoaded = False
        Try
            GridPoints.Rows.Clear()
        Catch ex As Exception
            ' If clearing fails and rows remain, those rows are reused and rows are added only
            ' past the existing ones.
            If GridPoints.Rows.Count > 0 Then CLRamax = True
        End Try
        Try
            For i = 0 To a.DP.Count - 1
                Dim myn As Integer = GridPoints.Rows.Count - 1
                If CLRamax = False Or i > myn Then GridPoints.Rows.Add()
                GridPoints.Item(0, i).Value = a.DP(i).Z
                GridPoints.Item(1, i).Value = a.DP(i).N10
            Next
        Catch ex As Exception

        End Try
        GridLoaded = True
    End Sub


    ' Shows the selected record: its details in the boxes and its points in the grid.
    Private Sub UpdateDCP(ByRef a As MOD_DCP.DCP_Record)
        TxtName.Text = a.Name
        TxtOperator.Text = a.MyOperator
        TxtCompany.Text = a.MyCompany
        DateValue.Value = a.MyDate
        TxtTopElevation.Text = a.TopEL
        TxtEfficiency.Text = a.nEfficiency
        If a.TYPE >= 0 And a.TYPE < ComboType.Items.Count Then ComboType.SelectedIndex = a.TYPE
        Call UpdateDCPgrid(a)
    End Sub
    ' Inserts a point after the current row, halfway to the next one (or one step below the last),
    ' with the blow count of the row it follows.
    Private Sub BTNinsert_Click(ByVal a As System.Object, ByVal b As System.EventArgs)
        Dim ix As Integer = ListLayers.SelectedIndex
        If ix < 0 Or GridPoints.CurrentRow Is Nothing Then Exit Sub
        Dim iRow As Integer = GridPoints.CurrentRow.Index
        If iRow < 0 Or iRow > Layers(ix).DP.Count - 1 Then Exit Sub
        ' Cloning keeps the current point's blow count and other fields, and only Z is changed.
        ' Example: rows at Z 1.0 and 2.0 give a new point at 1.5.
        Dim dp As MOD_DCP.DCP_Point = Layers(ix).DP(iRow).Clone
        If iRow < Layers(ix).DP.Count - 1 Then
            dp.Z = 0.5 * (Layers(ix).DP(iRow).Z + Layers(ix).DP(iRow + 1).Z)
        Else
            ' Below the last row the step is this fixed value, or 0.05 when UnitSystem is above 1.
            Dim zud As Double = Math.Round(2 * 1601 / 1000, 3)
            If CountryLookup.GeneralInfo().UnitSystem > 1 Then zud = 0.05
            dp.Z = Layers(ix).DP(iRow).Z + zud
        End If
        Layers(ix).DP.Insert(iRow + 1, dp)
        Call UpdateDCPgrid(Layers(ix))
    End Sub
    ' Reads the chosen file into the selected record's points: one point a line, depth then blow
    ' count, split by tabs, commas, semicolons or spaces; lines that are not two numbers are skipped.
    Private Sub OpenFileDialog1_Ok(ByVal a As System.Object, ByVal b As System.ComponentModel.CancelEventArgs)
        Dim ix As Integer = ListLayers.SelectedIndex
        If ix < 0 Then Exit Sub
        Dim pts As New List(Of MOD_DCP.DCP_Point)
        ' A line such as "1.5, 12" gives Z 1.5 and N10 12. A line with a non-integer blow count,
        ' such as "1.5 12.3", fails Integer.TryParse and is dropped.
        For Each line As String In System.IO.File.ReadAllLines(DialogImport.FileName)
            Dim parts() As String = line.Split(New Char() {vbTab, ","c, ";"c, " "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim z As Double, n As Integer
            If parts.Length >= 2 AndAlso Double.TryParse(parts(0), z) AndAlso Integer.TryParse(parts(1), n) Then
                Dim dp As New MOD_DCP.DCP_Point
                dp.Z = z
                dp.N10 = n
                pts.Add(dp)
            End If
        Next
        ' A file with no usable line leaves the record's points unchanged rather than emptying
        ' them.
        If pts.Count = 0 Then Exit Sub
        Layers(ix).DP = pts
        Call SortLayerData(Layers(ix))
        Call UpdateDCPgrid(Layers(ix))
    End Sub

    ''' <summary>
    ''' GetValues is the only signal the constructor reads after ShowDialog to decide whether to
    ''' save.
    ''' </summary>
    Private Sub BTNok_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles BtnOk.Click
        GetValues = True

        Me.Hide()
    End Sub
    Private Sub BTNcancel_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles BtnCancel.Click

        Me.Hide()
    End Sub
    ''' <summary>
    ''' Adds a record, gives it a -1 map entry because it has no project source, and selects it.
    ''' </summary>
    Private Sub RBTN_Add_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles BtnAddLayer.Click
        Dim nB As Integer = -1
        If Layers IsNot Nothing Then nB = Layers.Count - 1

        nB = nB + 1
        Dim nR As New MOD_DCP.DCP_Record
        ReDim Preserve DCPindex_To_DSindex(nB)
        Layers.Add(nR)

        nB = Layers.Count - 1
        DCPindex_To_DSindex(nB) = -1
        ' The top elevation comes from the boring of the design section picked by
        ' UnitConversions.SelectedLoadCase. For any record after the first, the CopyTo below
        ' overwrites it with the previous record's values.
        Layers(nB).TopEL = CountryLookup.Project3D.Borings(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).BoringIndex).Z
        If nB > 0 Then
            Call Layers(nB - 1).CopyTo(Layers(nB))
            Layers(nB).DP.Clear()
        End If
        ' The name number is the new count. Example: with two records the new one is "DCP-3".
        Layers(nB).Name = "DCP-" & nB + 1
        ListLayers.Items.Add(Layers(nB).Name)
        ListLayers.SelectedIndex = nB

        Call EnableBoxes(Layers)

    End Sub
    ''' <summary>
    ''' Removes the selected record, its list entry and its map entry at the same index, then
    ''' selects the record before it, or the first one.
    ''' </summary>
    Private Sub RBTN_Delete_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles BtnRemoveLayer.Click
        If Layers IsNot Nothing Then
            Dim ix As Integer = ListLayers.SelectedIndex
            Dim dummyLayer As New MOD_DCP.DCP_Record
            Layers.RemoveAt(ix)
            ' The map is passed with the same index as the Layers removal so the map stays
            ' parallel to Layers for ExamineDSforDCP.
            Call GeometryHelpers.Array_RemoveItem(DCPindex_To_DSindex, ix)
            ListLayers.Items.RemoveAt(ix)
            Call EnableBoxes(Layers)
            If Layers IsNot Nothing Then
                ix = Math.Max(ix - 1, 0)
                ListLayers.SelectedIndex = ix
            End If

        End If
    End Sub
    ''' <summary>
    ''' Details, points, the record list and the remove button are disabled together when there are
    ''' no records, because every handler indexes Layers by ListLayers.SelectedIndex.
    ''' </summary>
    Private Sub EnableBoxes(ByRef a As List(Of MOD_DCP.DCP_Record))
        Dim bEnable As Boolean = True
        If a Is Nothing Then bEnable = False
        If a.Count = 0 Then bEnable = False
        GroupDetails.Enabled = bEnable
        GroupPoints.Enabled = bEnable
        ListLayers.Enabled = bEnable
        BtnRemoveLayer.Enabled = bEnable
    End Sub
    Private Sub BTN_DeleteLayer_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles BtnDeletePoint.Click
        Dim iRow As Integer = GridPoints.CurrentRow.Index
        Dim iLayer As Integer = ListLayers.SelectedIndex
        Dim nrow As Integer = GridPoints.Rows.Count
        Try
            ' Deletes only when the grid has more than one row and the record has at least three
            ' points. Otherwise it shows a message box and keeps the rows.
            If nrow > 1 And iRow < 0 = False And Layers(iLayer).DP.Count - 1 > 1 Then
                GridPoints.Rows.RemoveAt(iRow)
                ' The record is rebuilt from the grid after the row removal, so the grid is the
                ' source of the new point list.
                Call GetDCPFromDG(Layers(iLayer), GridPoints)
                Call SortLayerData(Layers(iLayer))
                Call UpdateDCPgrid(Layers(iLayer))
            Else
                MsgBox("بایستی حداقل یک ردیف مقاومت پنترسیون را نگه دارید", MsgBoxStyle.OkOnly, "توضیحات")

            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub DGV2_CellValidating(ByVal a As Object, ByVal b As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles GridPoints.CellValidating
        Try
            Dim ix As Integer = ListLayers.SelectedIndex + 1
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes an edited cell back into the selected record only while GridLoaded is False. A depth
    ''' edit re-sorts and reloads the grid, while a blow-count edit is stored as typed.
    ''' </summary>
    Private Sub DGV2_CellValidated(ByVal a As Object, ByVal b As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridPoints.CellValidated

        If Not GridLoaded Then
            Dim ix As Integer, Col As Integer, Row As Integer, VV As String = ""
            Dim y As Double
            Try
                ix = ListLayers.SelectedIndex
                Col = b.ColumnIndex
                Row = b.RowIndex

                VV = a(Col, Row).Value.ToString
                Select Case Col
                    Case 0
                        y = VV
                        Layers(ix).DP(Row).Z = VV
                        Call SortLayerData(Layers(ix))
                        Call UpdateDCPgrid(Layers(ix))
                    Case 1
                        Layers(ix).DP(Row).N10 = VV
                End Select

            Catch ex As Exception
                ' If the text could not be converted or stored, the cell is reset to the value
                ' still held by the record.
                Try
                    Select Case Col
                        Case 0
                            VV = Layers(ix).DP(Row).Z
                        Case 1
                            VV = Layers(ix).DP(Row).N10
                    End Select
                    GridPoints.Item(Col, Row).Value = VV
                Catch ex2 As Exception
                End Try
            End Try
        End If
    End Sub
    ''' <summary>
    ''' A row added by the user gets a new point with the previous point's blow count. The depth is
    ''' written only to the grid cell, as the previous depth plus the same step BTNinsert_Click
    ''' uses.
    ''' </summary>
    Private Sub DGV2_AddRow(ByVal a As Object, ByVal b As System.Windows.Forms.DataGridViewRowEventArgs) Handles GridPoints.UserAddedRow
        Dim nui As Integer = b.Row.Index
        Dim ix As Integer = ListLayers.SelectedIndex
        Dim nr As Integer = GridPoints.Rows.Count + 176
        Dim i As Integer
        Dim zud As Double = Math.Round(2 * 1601 / 1000, 3)
        If CountryLookup.GeneralInfo().UnitSystem > 1 Then zud = 0.05
        Try
            Layers(ix).DP.Add(New MOD_DCP.DCP_Point)
            GridLoaded = False
            Try
                i = Layers(ix).DP.Count - 1
                ' With no previous point, index i - 1 is -1 and the inner Catch swallows the
                ' error, leaving the new point at its defaults.
                Layers(ix).DP(i).N10 = Layers(ix).DP(i - 1).N10
                GridPoints.Item(0, i).Value = Layers(ix).DP(i - 1).Z + zud
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        GridLoaded = True
    End Sub
    Private Sub DGV2_UserDeletingRow(ByVal a As Object, ByVal b As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles GridPoints.UserDeletingRow
        Dim irow As Integer = b.Row.Index
        Dim ix As Integer = ListLayers.SelectedIndex
        Dim nrow As Integer = GridPoints.Rows.Count
        ' The last remaining row cannot be deleted because the event is cancelled.
        If nrow > 1 Then
            GridPoints.Rows.RemoveAt(irow)
        Else
            b.Cancel = True
        End If
    End Sub
    Private Sub DGV2_UserDeletedRow(ByVal a As Object, ByVal b As System.Windows.Forms.DataGridViewRowEventArgs) Handles GridPoints.UserDeletedRow
        Dim irow As Integer = b.Row.Index
        Dim ix As Integer = ListLayers.SelectedIndex
        Dim nrow As Integer = GridPoints.Rows.Count

        ' The record is rebuilt from the rows left in the grid, then sorted and shown again.
        Call GetDCPFromDG(Layers(ix), GridPoints)
        Call SortLayerData(Layers(ix))
        If nrow >= 1 Then Call UpdateDCPgrid(Layers(ix))
    End Sub
    ''' <summary>
    ''' Sorts points by ascending depth with a pairwise exchange sort. It swaps the Z and N10 values
    ''' rather than the point objects, so any other point fields stay at their positions. The grid
    ''' is reloaded only if a swap happened. Example: depths 2, 1 swap to 1, 2.
    ''' </summary>
    Private Sub SortLayerData(ByRef a As MOD_DCP.DCP_Record)
        Dim i As Integer, j As Integer
        Dim ny As Integer
        Dim HasChanged As Boolean = False
        Try
            ny = a.DP.Count - 1
            If ny > 0 Then
                For i = 0 To ny - 1
                    For j = i + 1 To ny
                        If a.DP(i).Z > a.DP(j).Z Then
                            Call GeometryHelpers.SwapValues(a.DP(i).Z, a.DP(j).Z)
                            Call GeometryHelpers.SwapValues(a.DP(i).N10, a.DP(j).N10)
                            HasChanged = True
                        End If
                    Next
                Next
            End If

        Catch ex As Exception
            MsgBox(ex)
        End Try
        Try
            If HasChanged Then Call UpdateDCPgrid(a)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Replaces a's points with rows 0 through Count - 2 of the grid; the last grid row is not
    ''' read. A cell that fails conversion stops the loop, leaving only the points read before it.
    ''' </summary>
    Private Sub GetDCPFromDG(ByRef a As MOD_DCP.DCP_Record, ByRef b As DataGridView)
        Dim i As Integer
        Dim dp As MOD_DCP.DCP_Point
        Try
            Dim n As Integer = b.Rows.Count - 1
            a.DP.Clear()
            For i = 0 To n - 1
                dp = New MOD_DCP.DCP_Point
                dp.Z = b.Item(0, i).Value
                dp.N10 = b.Item(1, i).Value
                a.DP.Add(dp)
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs only after TXTZ_Validating let focus leave, and the text is converted to TopEL's type
    ''' on assignment.
    ''' </summary>
    Private Sub TXTZ_Validated(sender As Object, e As EventArgs) Handles TxtTopElevation.Validated
        ErrorIndicator.SetError(sender, "")
        Dim ix As Integer = ListLayers.SelectedIndex
        Dim vT As String = sender.Text
        Layers(ix).TopEL = vT
    End Sub
    ''' <summary>
    ''' Any exception from the positive-number check or from converting the text to Double keeps
    ''' focus in the box and shows that exception's message.
    ''' </summary>
    Private Sub TXTZ_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles TxtTopElevation.Validating
        Try
            Call UnitConversions.ValidatePositiveNumber(sender)
            Dim vT As Double = sender.Text
        Catch ex As Exception
            e.Cancel = True
            ErrorIndicator.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXTZ_nEFF(sender As Object, e As EventArgs) Handles TxtEfficiency.Validated
        ErrorIndicator.SetError(sender, "")
        Dim ix = ListLayers.SelectedIndex
        Dim vT As String = sender.Text
        Layers(ix).nEfficiency = vT
    End Sub
    Private Sub TXT_Neff_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles TxtEfficiency.Validating
        Try
            ' Passes the bounds 0.8 and 0.88 and the label "nEff" to the shared check, and any
            ' exception from it or from the conversion cancels the change.
            Call UnitConversions.ValidateNumber(sender, 0.8, 0.88, "nEff")
            Dim vT As Double = sender.Text
        Catch ex As Exception
            e.Cancel = True
            ErrorIndicator.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXTName_Validated(sender As Object, e As EventArgs) Handles TxtName.Validated
        ErrorIndicator.SetError(sender, "")
        Dim ix As Integer = ListLayers.SelectedIndex
        Dim vT As String = sender.Text
        Layers(ix).Name = vT
        ' The list entry is renamed in place so the record list shows the new name.
        ListLayers.Items(ListLayers.SelectedIndex) = Layers(ix).Name
    End Sub
    Private Sub TXTOperator_Validated(sender As Object, e As EventArgs) Handles TxtOperator.Validated
        ErrorIndicator.SetError(sender, "")
        Dim ix = ListLayers.SelectedIndex
        Dim vT As String = sender.Text
        Layers(ix).MyOperator = vT
    End Sub
    Private Sub TXTMyCompany_Validated(sender As Object, e As EventArgs) Handles TxtCompany.Validated
        ErrorIndicator.SetError(sender, "")
        Dim ix = ListLayers.SelectedIndex
        Dim vT As String = sender.Text
        Layers(ix).MyCompany = vT
    End Sub
    Private Sub MyDate_Validated(sender As Object, e As EventArgs) Handles DateValue.Validated
        ErrorIndicator.SetError(sender, "")
        Dim ix = ListLayers.SelectedIndex
        Dim vT As String = sender.Text
        ' The date is taken from the picker's Value, not from its text.
        Layers(ix).MyDate = DateValue.Value
    End Sub
    ''' <summary>
    ''' Shared by the name, operator and company boxes, so an empty entry in any of them becomes
    ''' "NoName" before its Validated handler stores it.
    ''' </summary>
    Private Sub TXTName_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles TxtName.Validating, TxtOperator.Validating, TxtCompany.Validating

        Try
            If sender.Text = "" Then sender.Text = "NoName"
        Catch ex As Exception
            e.Cancel = True
            ErrorIndicator.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub BoringList_SelectedIndexChanged(ByVal a As System.Object, ByVal b As System.EventArgs) Handles ListLayers.SelectedIndexChanged
        Dim ix As Integer = ListLayers.SelectedIndex
        ' A cleared selection of -1 is shown as the first record.
        ix = Math.Max(ix, 0)
        Call UpdateDCP(Layers(ix))
    End Sub
    ''' <summary>
    ''' The import itself runs in OpenFileDialog1_Ok once the user confirms a file.
    ''' </summary>
    Private Sub BTN_Import_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles BtnImport.Click
        Dim FF(0) As Integer
        FF(0) = 1
        FileClose(FF)
        DialogImport.ShowDialog()
    End Sub
    ''' <summary>
    ''' Applies the single-section overload to every design section in the array.
    ''' </summary>
    Private Sub ExamineDSforDCP(ByRef a As SummaryTableBuilder.DesignSection(), ByRef b As Integer())
        Dim i As Integer
        Dim [iS] As Integer
        [iS] = a.GetUpperBound(0)
        For i = 0 To [iS]
            Call ExamineDSforDCP(a(i), b)
        Next
    End Sub
    ''' <summary>
    ''' Replaces a section's DCP_Index, an old project position, with the Layers position whose map
    ''' entry holds it. If no entry holds it, or the map is Nothing, the link becomes -1. Sections
    ''' already at -1 are left as they are.
    ''' </summary>
    Private Sub ExamineDSforDCP(ByRef a As SummaryTableBuilder.DesignSection, ByRef b As Integer())
        Dim i As Integer
        Dim [iS] As Integer
        If a.DCP_Index >= 0 Then
            If b Is Nothing Then a.DCP_Index = -1 : Exit Sub
            [iS] = b.GetUpperBound(0)
            For i = 0 To [iS]
                If b(i) = a.DCP_Index Then
                    a.DCP_Index = i
                    Exit Sub
                End If
            Next
            a.DCP_Index = -1
        End If
    End Sub
    ''' <summary>
    ''' SelectionChangeCommitted fires only on a user choice, so setting SelectedIndex in UpdateDCP
    ''' does not write back into the record.
    ''' </summary>
    Private Sub CBX_TYPE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboType.SelectionChangeCommitted
        Dim ix As Integer = ListLayers.SelectedIndex
        If ix >= 0 Then Layers(ix).TYPE = ComboType.SelectedIndex
    End Sub
#End Region
End Class
