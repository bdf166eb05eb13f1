Imports System.ComponentModel
''' <summary>
''' Edits a working copy of the project's load tests. BL holds deep copies, and RecIndex records
''' which original record each copy came from. The constructor blocks on ShowDialog and, only after
''' OK, writes the copies back and renumbers each stage's LoadTestIndex to match.
''' </summary>
Public Class FRM_LoadTest
    ''' <summary>
    ''' Working copies of the load tests; the project records are untouched until OK is pressed.
    ''' </summary>
    Dim BL As LoadTestModule.LoadTestData()
    Public GetValues As Boolean
    ''' <summary>
    ''' Parallel to BL: the original record index of each entry, or -1 for one added in this dialog.
    ''' </summary>
    Dim RecIndex As Integer()
    ''' <summary>
    ''' True while code fills the grid, so DGV2_CellValidated does not write grid values back into
    ''' BL.
    ''' </summary>
    Dim SuspendDataEntry As Boolean = False
    Public IsDeletingRow As Boolean = False
    ''' <summary>
    ''' Setting ListLoadTests.SelectedIndex below raises BoringList_SelectedIndexChanged, which
    ''' loads that test into the controls. A negative iRec selects the first test.
    ''' </summary>
    Public Sub New(ByRef nSEC As Integer, ByRef iRec As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        AddHandler DialogOpenFile.FileOk, AddressOf OpenFileDialog1_FileOk

        ' Add any initialization after the InitializeComponent() call.
        GridPoints.Columns(0).HeaderText &= " (" & CountryLookup.GeneralInfo().ForceUnit & ")"
        GridPoints.Columns(1).HeaderText &= " (" & CountryLookup.GeneralInfo().LengthUnit & ")"

        Dim uBO As Integer
        If CountryLookup.LoadTestRecords() Is Nothing = False Then
            ' An empty array has upper bound -1, so BL stays Nothing and EnableBoxes disables the
            ' editing controls.
            uBO = CountryLookup.LoadTestRecords().GetUpperBound(0)
            If uBO >= 0 Then
                ReDim RecIndex(uBO)
                ReDim BL(uBO)
                For i = 0 To CountryLookup.LoadTestRecords().GetUpperBound(0)
                    RecIndex(i) = i
                    BL(i) = New LoadTestModule.LoadTestData
                    ' CopyTo fills a fresh object, so editing BL(i) does not change the project
                    ' record.
                    CountryLookup.LoadTestRecords(i).CopyTo(BL(i))
                    ListLoadTests.Items.Add(CountryLookup.LoadTestRecords(i).Name)
                Next
                ListLoadTests.SelectedIndex = Math.Max(iRec, 0)
            End If
        End If

        EnableBoxes(BL)
        ' Returns when BtnOk or BtnCancel hides the form; only BtnOk sets GetValues first.
        Me.ShowDialog()

        If GetValues Then
            If BL Is Nothing = False Then
                uBO = BL.GetUpperBound(0)
                ' The project array is replaced with one of the same length as BL, so deleted
                ' tests disappear and added ones are appended in list order.
                CountryLookup.Project3D.LoadTestRecords = New LoadTestModule.LoadTestData(uBO) {}
                For i = 0 To uBO
                    CountryLookup.Project3D.LoadTestRecords(i) = New LoadTestModule.LoadTestData
                    BL(i).CopyTo(CountryLookup.LoadTestRecords(i))
                Next
            Else
                ' With every test deleted, RecIndex is cleared too, so the renumbering below sets
                ' each stage's test index to -1.
                CountryLookup.Project3D.LoadTestRecords = Nothing
                RecIndex = Nothing
            End If
            Dim DS = CountryLookup.DesignSections()
            ' Must run after the write-back: stages still hold original record numbers, which
            ' RecIndex translates to the new positions.
            ExamineDSforLST(DS, RecIndex)

        End If

    End Sub

    ''' <summary>
    ''' Lateral variant: the only role of OptLateral is to select this overload. Records are read
    ''' from LoadTestRecordsLat and written to SecondaryLoadTests, and each one is marked
    ''' IsCompressionTest before copying.
    ''' </summary>
    Public Sub New(ByRef nSEC As Integer, ByRef iRec As Integer, OptLateral As Boolean)

        ' This call is required by the designer.
        InitializeComponent()
        AddHandler DialogOpenFile.FileOk, AddressOf OpenFileDialog1_FileOk

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "Lateral Load Tests"
        ColumnY.HeaderText = "Mob Resistance (" & CountryLookup.GeneralInfo().LengthUnit & ")"

        Dim uBO As Integer
        If CountryLookup.LoadTestRecordsLat() Is Nothing = False Then
            uBO = CountryLookup.LoadTestRecordsLat().GetUpperBound(0)
            If uBO >= 0 Then
                ReDim RecIndex(uBO)
                ReDim BL(uBO)
                For i = 0 To CountryLookup.LoadTestRecordsLat().GetUpperBound(0)
                    RecIndex(i) = i
                    BL(i) = New LoadTestModule.LoadTestData
                    CountryLookup.LoadTestRecordsLat(i).CopyTo(BL(i))
                    ListLoadTests.Items.Add(CountryLookup.LoadTestRecordsLat(i).Name)
                Next
                ListLoadTests.SelectedIndex = Math.Max(iRec, 0)
            End If
        End If

        EnableBoxes(BL)
        Me.ShowDialog()

        If GetValues Then
            If BL Is Nothing = False Then
                uBO = BL.GetUpperBound(0)
                CountryLookup.Project3D.SecondaryLoadTests = New LoadTestModule.LoadTestData(uBO) {}
                For i = 0 To uBO
                    CountryLookup.Project3D.SecondaryLoadTests(i) = New LoadTestModule.LoadTestData
                    BL(i).IsCompressionTest = True
                    BL(i).CopyTo(CountryLookup.Project3D.SecondaryLoadTests(i))
                Next
            Else
                CountryLookup.Project3D.SecondaryLoadTests = Nothing
                RecIndex = Nothing
            End If
            Dim DS = CountryLookup.DesignSections()
            ExamineDSforLST(DS, RecIndex)

        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the grid from a.Curve with SuspendDataEntry set, so the writes are not read back as
    ''' user edits. If Rows.Clear throws and rows remain, those rows are reused and rows are added
    ''' only past their end. A curve with no P array, or with y shorter than P, stops the fill at
    ''' that point.
    ''' </summary>
    Private Sub UpdateSPTgrid(ByRef a As LoadTestModule.LoadTestData)
        Dim i1 As Integer
        Dim RowCount As Integer
        Dim KeepRows As Boolean = False
        SuspendDataEntry = True
        Try
            GridPoints.Rows.Clear()
        Catch ex As Exception
            If GridPoints.Rows.Count > 0 Then KeepRows = True
        End Try

        Try
            With a.Curve
                For i1 = 0 To .P.GetUpperBound(0)
                    RowCount = GridPoints.Rows.Count - 1
                    If KeepRows = False Or i1 > RowCount Then
                        GridPoints.Rows.Add()
                    End If
                    GridPoints(0, i1).Value = .P(i1)
                    GridPoints(1, i1).Value = .y(i1)
                Next
            End With

        Catch ex As Exception

        End Try
        SuspendDataEntry = False
    End Sub

    ''' <summary>
    ''' Hiding rather than closing lets the blocked ShowDialog in the constructor return and commit
    ''' BL.
    ''' </summary>
    Private Sub BTNok_Click(a As Object, b As EventArgs) Handles BtnOk.Click
        GetValues = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' GetValues stays False, so the constructor discards every edit.
    ''' </summary>
    Private Sub BTNcancel_Click(a As Object, b As EventArgs) Handles BtnCancel.Click
        Me.Hide()
        Return
    End Sub

    Private Sub RBTN_Add_Click(a As Object, b As EventArgs) Handles BtnAdd.Click
        Dim u As Integer = -1
        If BL Is Nothing = False Then u = BL.GetUpperBound(0)
        u += 1
        ' The new entry's RecIndex of -1 never matches a stage's LoadTestIndex, so no stage points
        ' to a freshly added test.
        ReDim Preserve BL(u)
        BL(u) = New LoadTestModule.LoadTestData

        ReDim Preserve RecIndex(u)
        RecIndex(u) = -1

        ' A test added after others starts as a copy of the previous test, with its curve cut down
        ' to one point (the first). The first test starts empty.
        If u > 0 Then
            BL(u - 1).CopyTo(BL(u))
            ReDim Preserve BL(u).Curve.P(0)
            ReDim Preserve BL(u).Curve.y(0)
        End If
        ' The name uses the one-based position: the third test becomes "new_3".
        BL(u).Name = "new_" + CStr(u + 1)
        ListLoadTests.Items.Add(BL(u).Name)
        ListLoadTests.SelectedIndex = u
        EnableBoxes(BL)
    End Sub

    Private Sub RBTN_Delete_Click(a As Object, b As EventArgs) Handles BtnDelete.Click
        If BL Is Nothing = False Then
            Dim i As Integer = ListLoadTests.SelectedIndex
            ' BL is passed so that RemoveAt can shrink it; it is checked for Nothing again below
            ' before a list entry is reselected.
            BL(0).RemoveAt(i, BL)
            ListLoadTests.Items.RemoveAt(i)
            ' Keeps RecIndex parallel to BL so that renumbering after OK still lines up.
            GeometryHelpers.Array_RemoveItem(RecIndex, i)
            EnableBoxes(BL)
            If BL Is Nothing = False Then
                i = Math.Max(i - 1, 0)
                ' Selects the entry before the deleted one, or the first entry when the first was
                ' deleted.
                ListLoadTests.SelectedIndex = i
            End If
        End If
    End Sub
    ''' <summary>
    ''' BtnAdd is not in this list, so a new test can still be added when BL is empty.
    ''' </summary>
    Private Sub EnableBoxes(ByRef a() As LoadTestModule.LoadTestData)
        Dim value As Boolean = True
        If a Is Nothing Then value = False
        GroupBoxDetails.Enabled = value
        GroupBoxPoints.Enabled = value
        ListLoadTests.Enabled = value
        BtnDelete.Enabled = value
    End Sub
    Private Sub BTN_DeleteLayer_Click(a As Object, b As EventArgs) Handles BtnDeleteLayer.Click

        Dim i As Integer = GridPoints.CurrentRow.Index
        Dim j As Integer = ListLoadTests.SelectedIndex
        Dim RowCount = GridPoints.Rows.Count
        IsDeletingRow = True
        Try
            ' Deletion needs more than one grid row, a valid current row, and a P array with upper
            ' bound above 1, which means at least three points. A two-point curve only shows the
            ' message.
            If RowCount > 1 And i < 0 = False And BL(j).Curve.P.GetUpperBound(0) > 1 Then
                BL(j).DeletePoint(i)
                GridPoints.Rows.RemoveAt(i)
            Else
                MsgBox("There is only one row. Can not delete it..", MsgBoxStyle.OkOnly, "Can not delete row")
            End If
        Catch ex As Exception

        End Try
        IsDeletingRow = False
        Return
    End Sub

    Private Sub BTNinsert_Click(a As Object, b As EventArgs) Handles BtnInsert.Click

        Dim i As Integer = GridPoints.CurrentRow.Index
        Dim j As Integer = ListLoadTests.SelectedIndex
        Dim RowCount = GridPoints.Rows.Count
        Dim N As Integer = ListLoadTests.SelectedIndex

        Dim E As Double
        Dim P As Double
        ' Clamps the row to the curve's index range. At row 0 nothing is inserted, because both
        ' paths reach an Exit Sub.
        i = Math.Max(0, i)
        i = Math.Min(i, BL(N).Curve.P.GetUpperBound(0))
        If i = 0 Then
            P = GridPoints(0, 0).Value
            If E = P Then Exit Sub
        Else
            ' The new point is the midpoint of the rows above and at the cursor. Loads 10 and 20
            ' with displacements 1 and 3 give 15 and 2.
            E = 0.5 * (GridPoints(0, i - 1).Value + GridPoints(0, i).Value)
            P = 0.5 * (GridPoints(1, i - 1).Value + GridPoints(1, i).Value)
            Dim RC As Integer = GridPoints.Rows.Count
            If i < RC - 1 Then
                BL(j).InsertPoint(i, E, P)
            Else
                ' At the last grid row the arrays just grow by one element, which keeps its
                ' default value instead of the midpoint.
                i = i + 1
                ReDim Preserve BL(j).Curve.P(i)
                ReDim Preserve BL(j).Curve.y(i)
            End If
        End If
        If i = 0 Then Exit Sub
        UpdateSPTgrid(BL(j))
        Return

    End Sub

    Private Sub DGV2_CellValidating(a As Object, b As DataGridViewCellValidatingEventArgs) Handles GridPoints.CellValidating
        Dim BoringIndex As Integer
        Try
            BoringIndex = ListLoadTests.SelectedIndex + 1
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes an edited cell back to the selected test unless the grid is being filled by code. A
    ''' load edit rebuilds the whole grid; a displacement edit only updates y.
    ''' </summary>
    Private Sub DGV2_CellValidated(a As Object, b As DataGridViewCellEventArgs) Handles GridPoints.CellValidated
        Dim i As Integer
        Dim j As Integer
        Dim BoringIndex As Integer
        Dim CellVal As String

        If SuspendDataEntry = True Then
            Exit Sub
        End If
        Try
            BoringIndex = ListLoadTests.SelectedIndex
            j = b.ColumnIndex
            i = b.RowIndex
            CellVal = a(j, i).Value.ToString()
            Select Case j
                Case 0
                    Dim Val As Double = CType(CellVal, Double)
                    BL(BoringIndex).Curve.P(i) = CType(CellVal, Double)
                    UpdateSPTgrid(BL(BoringIndex))
                Case 1
                    BL(BoringIndex).Curve.y(i) = CType(CellVal, Double)
            End Select
        Catch ex As Exception
            'the input data width wrong format. get old value
            Try
                Select Case j
                    Case 0
                        CellVal = BL(BoringIndex).Curve.P(i)
                    Case 1
                        CellVal = BL(BoringIndex).Curve.y(i)
                End Select
                GridPoints(j, i).Value = CellVal

            Catch ex2 As Exception
            End Try
        End Try
    End Sub

    Private Sub DGV2_AddRow(a As Object, b As DataGridViewRowEventArgs) Handles GridPoints.UserAddedRow

        Dim i As Integer = b.Row.Index
        Dim bj As Integer = ListLoadTests.SelectedIndex
        Dim RowCount = GridPoints.Rows.Count

        ' The curve arrays are grown to an upper bound of Rows.Count + 176. The point at that
        ' index copies the one before it, and its grid load is offset by NewValPp.
        RowCount = RowCount + 176

        Dim NewValPp As Double = 60
        ' The offset for the new row's load is 60 in unit system 1 and 85 in the others.
        If CountryLookup.GeneralInfo().UnitSystem > 1 Then NewValPp = 85

        Try
            ReDim Preserve BL(bj).Curve.P(RowCount)
            ReDim Preserve BL(bj).Curve.y(RowCount)
            SuspendDataEntry = True
            Try
                i = RowCount
                BL(bj).Curve.P(i) = BL(bj).Curve.P(i - 1)
                BL(bj).Curve.y(i) = BL(bj).Curve.y(i - 1)

                GridPoints(0, i).Value = BL(bj).Curve.P(i) + NewValPp
                GridPoints(1, i).Value = BL(bj).Curve.y(i)
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
        SuspendDataEntry = False

    End Sub

    Sub DGV2_UserDeletingRow(a As Object, b As DataGridViewRowCancelEventArgs) Handles GridPoints.UserDeletingRow
        If IsDeletingRow = True Then Exit Sub
        Dim i As Integer = b.Row.Index
        Dim bj As Integer = ListLoadTests.SelectedIndex
        Dim RowCount = GridPoints.Rows.Count
        ' Removes the point from the model and the grid together. The last remaining row cannot be
        ' deleted, because the event is cancelled.
        If RowCount > 1 Then 'keep at least 1 row
            BL(bj).DeletePoint(i)
            GridPoints.Rows.RemoveAt(i)
        Else
            b.Cancel = True
        End If
    End Sub

    Private Sub DGV2_UserDeletedRow(a As Object, b As DataGridViewRowEventArgs) Handles GridPoints.UserDeletedRow
        Dim i As Integer = b.Row.Index
        Dim bj As Integer = ListLoadTests.SelectedIndex
        Dim RowCount = GridPoints.Rows.Count
        Dim NewRow As Boolean = True
    End Sub
    Private Sub GetBoringFromDG(ByRef a As LoadTestModule.LoadTestData, ByRef b As DataGridView)
        Try

            Dim i As Integer
            Dim i2 As Integer = b.Rows.Count - 1
            ' The grid's trailing new-row placeholder is not counted as a point.
            If b.Rows(i2).IsNewRow = True Then
                i2 = i2 - 1
            End If
            ReDim Preserve a.Curve.P(i2)
            ReDim Preserve a.Curve.y(i2)
            Dim n As Integer = i2 - 1
            For i = 0 To n
                a.Curve.P(i) = b.Item(0, i).Value
                a.Curve.y(i) = b.Item(1, i).Value
            Next

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' The list entry is renamed as well, so the list matches BL. By the time this runs,
    ''' TXTName_Validating has already replaced an empty name with "-".
    ''' </summary>
    Private Sub TXTName_Validated(a As Object, b As EventArgs) Handles TextName.Validated
        ErrorValidation.SetError(a, "")
        Dim j As Integer = ListLoadTests.SelectedIndex
        Dim value As String = a.text
        BL(j).Name = value
        ListLoadTests.Items.Item(ListLoadTests.SelectedIndex) = BL(j).Name

    End Sub

    Private Sub TXTOperator_Validated(a As Object, b As EventArgs) Handles TextOperator.Validated
        ErrorValidation.SetError(a, "")
        Dim j As Integer = ListLoadTests.SelectedIndex
        Dim value As String = a.text
        BL(j).MyOperator = value
    End Sub
    Private Sub TXTMyCompany_Validated(a As Object, b As EventArgs) Handles TextCompany.Validated
        ErrorValidation.SetError(a, "")
        Dim j As Integer = ListLoadTests.SelectedIndex
        Dim value As String = a.text
        BL(j).MyCompany = value
    End Sub
    ''' <summary>
    ''' The date comes from the picker's Value, not from its text.
    ''' </summary>
    Private Sub MyDate_Validated(a As Object, b As EventArgs) Handles PickerDate.Validated
        ErrorValidation.SetError(a, "")
        Dim j As Integer = ListLoadTests.SelectedIndex
        Dim value As String = a.text
        BL(j).MyDate = PickerDate.Value
    End Sub

    ''' <summary>
    ''' Shared by the name, operator and company boxes, so none of those fields is ever saved empty.
    ''' If an exception occurs, focus stays in the box and the error icon is shown; the Validated
    ''' handlers clear it.
    ''' </summary>
    Private Sub TXTName_Validating(a As Object, b As CancelEventArgs) Handles TextOperator.Validating, TextCompany.Validating, TextName.Validating
        Try
            If CStr(a.text) = "" Then
                a.text = "-"
            End If

        Catch ex As Exception
            b.Cancel = True
            ErrorValidation.SetError(a, ex.Message)
        End Try
    End Sub


    Private Sub BoringList_SelectedIndexChanged(a As Object, b As EventArgs) Handles ListLoadTests.SelectedIndexChanged
        Dim i As Integer = ListLoadTests.SelectedIndex
        ' No selection (-1) is treated as the first test.
        i = Math.Max(ListLoadTests.SelectedIndex, 0)
        UpdateSPT(BL(i))
    End Sub
    Private Sub BTN_Import_Click(a As Object, b As EventArgs) Handles BtnImport.Click
        ' Closes file number 35 in case an earlier import left it open, because
        ' OpenFileDialog1_FileOk reopens that same number.
        FileClose(35)
        DialogOpenFile.ShowDialog()
    End Sub
    ''' <summary>
    ''' Reads the load-displacement points of the selected test from the file chosen after Import:
    ''' one point a line, load then displacement, separated by commas, semicolons, tabs or spaces.
    ''' Lines that do not start with two numbers (headers) are skipped; a file with no point leaves
    ''' the test as it was.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(a As Object, b As CancelEventArgs)
        If BL Is Nothing OrElse ListLoadTests.SelectedIndex < 0 Then Exit Sub
        Dim loads As New List(Of Double), displacements As New List(Of Double)
        FileOpen(35, DialogOpenFile.FileName, OpenMode.Input)
        Try
            Do While Not EOF(35)
                ' A line such as "10, 0.25" gives load 10 and displacement 0.25. A header such as
                ' "Load;Disp" fails TryParse and is skipped.
                Dim parts() As String = LineInput(35).Split(New Char() {","c, ";"c, ControlChars.Tab, " "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim x, y As Double
                ' Invariant culture means a decimal point is always ".". "1,5" splits into two
                ' fields at the comma instead of being read as one number.
                If parts.Length >= 2 AndAlso Double.TryParse(parts(0), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, x) AndAlso
                   Double.TryParse(parts(1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, y) Then
                    loads.Add(x)
                    displacements.Add(y)
                End If
            Loop
        Finally
            ' Finally closes file 35 even when reading throws.
            FileClose(35)
        End Try
        If loads.Count = 0 Then Exit Sub
        ' The imported points replace the test's whole curve instead of being merged into it.
        BL(ListLoadTests.SelectedIndex).Curve.P = loads.ToArray
        BL(ListLoadTests.SelectedIndex).Curve.y = displacements.ToArray
        UpdateSPTgrid(BL(ListLoadTests.SelectedIndex))
    End Sub
    ''' <summary>
    ''' Walks every stage of every design section, translating each stage's LoadTestIndex from an
    ''' original record number to its new position.
    ''' </summary>
    Private Sub ExamineDSforLST(ByRef a() As SummaryTableBuilder.DesignSection, ByRef b() As Integer)
        For i = 0 To a.GetUpperBound(0)
            ExamineDSforLST(a(i), b)
        Next
    End Sub
    Private Sub ExamineDSforLST(ByRef a As SummaryTableBuilder.DesignSection, ByRef b() As Integer)
        For i = 0 To a.Stages().Count - 1
            ExamineDSforLST(a.Stages(i), b)
        Next
    End Sub
    ''' <summary>
    ''' Example: with RecIndex {0, 2} after record 1 was deleted, a stage on 2 moves to 1 and a
    ''' stage on 1 becomes -1. A negative index is left as it is.
    ''' </summary>
    Private Sub ExamineDSforLST(ByRef a As StageListHelpers.StageSettings, ByRef b() As Integer)
        If a.LoadTestIndex >= 0 Then
            If b Is Nothing Then
                a.LoadTestIndex = -1
            Else
                For i = 0 To b.GetUpperBound(0)
                    If b(i) = a.LoadTestIndex Then
                        a.LoadTestIndex = i
                        Exit Sub
                    End If
                Next
                a.LoadTestIndex = -1
            End If
        End If
    End Sub
    Private Sub BTN_DeleteAll_Click(a As Object, b As EventArgs) Handles BtnDeleteAll.Click
        Dim ii As Integer = ListLoadTests.SelectedIndex
        ' Leaves the test with no points. Later grid refreshes stop at the missing array, so the
        ' grid stays empty.
        BL(ii).Curve.P = Nothing
        BL(ii).Curve.y = Nothing
        GridPoints.Rows.Clear()
    End Sub

    Private Sub BTN_MoveTo0_Click(a As Object, b As EventArgs) Handles BtnMoveTo0.Click
        Dim ii As Integer = ListLoadTests.SelectedIndex
        If ii < 0 Then Exit Sub
        ' Each curve operation is followed by a grid rebuild, so the rows always show the changed
        ' arrays.
        With BL(ii)
            .MoveToZeroPt()
            UpdateSPTgrid(BL(ii))
        End With
    End Sub

    Private Sub BTN_ReverseY_Click(a As Object, b As EventArgs) Handles BtnReverseY.Click
        Dim ii As Integer = ListLoadTests.SelectedIndex
        If ii < 0 Then Exit Sub
        With BL(ii)
            .ReverseY()
            UpdateSPTgrid(BL(ii))
        End With
    End Sub

    Private Sub BTN_ReverseP_Click(a As Object, b As EventArgs) Handles BtnReverseP.Click
        Dim ii As Integer = ListLoadTests.SelectedIndex
        If ii < 0 Then Exit Sub
        With BL(ii)
            .ReverseP()
            UpdateSPTgrid(BL(ii))
        End With
    End Sub

    Private Sub CBX_LoadTestType_SelectionChangeCommitted(a As Object, b As EventArgs) Handles ComboTestType.SelectionChangeCommitted
        Dim ii As Integer = ListLoadTests.SelectedIndex
        If ii < 0 Then Exit Sub
        With BL(ii)
            .LoadTestType = ComboTestType.SelectedIndex

        End With
    End Sub
    ''' <summary>
    ''' Runs on Click, despite the name, and stores the state the box has after the click.
    ''' </summary>
    Private Sub CHK_IsTension_CheckedChanged(a As Object, b As EventArgs) Handles CheckTension.Click
        Dim ii As Integer = ListLoadTests.SelectedIndex
        If ii < 0 Then Exit Sub
        With BL(ii)
            .IsTensionTest = CheckTension.Checked

        End With

    End Sub
    Private Sub DGV_KeyDown(a As Object, b As KeyEventArgs) Handles GridPoints.KeyDown
        If b.Control AndAlso b.KeyCode = Keys.V Then
            PasteFromClipboard()
            ' Handled stops the grid's own Ctrl+V handling, so only PasteFromClipboard runs.
            b.Handled = True
        End If
    End Sub

    Private Sub PasteFromClipboard()
        Try
            If Not Clipboard.ContainsText() Then Return

            Dim clipText As String = Clipboard.GetText()
            ' Blank lines are dropped, and pasting starts at the current row. Pasting three lines
            ' at row 2 makes the arrays hold at least five points.
            Dim lines() As String = clipText.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim startRow As Integer = 0
            If GridPoints.CurrentCell IsNot Nothing Then
                startRow = GridPoints.CurrentCell.RowIndex
            End If

            SuspendDataEntry = True
            Dim BoringIndex As Integer = ListLoadTests.SelectedIndex
            If BoringIndex < 0 Then Return

            Dim GBL As LoadTestModule.LoadTestData = BL(BoringIndex)
            Dim maxNewRow As Integer = startRow + lines.Length
            If GBL.Curve.P Is Nothing Then

                ReDim GBL.Curve.P(maxNewRow - 1)
                ReDim GBL.Curve.y(maxNewRow - 1)
            Else
                Dim currentUpperBound As Integer = GBL.Curve.P.GetUpperBound(0) + 1
                If maxNewRow > currentUpperBound Then
                    ReDim Preserve GBL.Curve.P(maxNewRow - 1)
                    ReDim Preserve GBL.Curve.y(maxNewRow - 1)
                End If
            End If

            For iline As Integer = 0 To lines.Length - 1
                ' Fields are split on tab or comma, and only the first two are used. A field that
                ' is not numeric leaves the stored value unchanged. IsNumeric and CDbl follow the
                ' current culture, unlike the file import.
                Dim fields() As String = lines(iline).Split(New Char() {ControlChars.Tab, ","c})
                Dim ir As Integer = startRow + iline
                While GridPoints.Rows.Count <= ir
                    GridPoints.Rows.Add()
                End While
                If fields.Length > 0 AndAlso IsNumeric(fields(0).Trim()) Then
                    Dim val As Double = CDbl(fields(0).Trim())
                    GBL.Curve.P(ir) = val
                End If
                If fields.Length > 1 AndAlso IsNumeric(fields(1).Trim()) Then
                    Dim val As Double = CDbl(fields(1).Trim())
                    GBL.Curve.y(ir) = val
                End If
            Next

            SuspendDataEntry = False
            ' SuspendDataEntry is cleared before the rebuild, which sets it again while filling
            ' the grid.
            UpdateSPTgrid(BL(BoringIndex))
        Catch ex As Exception
            MessageBox.Show("Error pasting from clipboard: " & ex.Message, "Paste Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            SuspendDataEntry = False
        End Try
    End Sub

    Private Sub BTN_CONS_Click(a As Object, b As EventArgs) Handles BtnRemoveDuplicates.Click
        Dim K As Integer = ListLoadTests.SelectedIndex
        If K < 0 Then Exit Sub
        With BL(K)
            .RemoveDuplicateConsecutivePoints()
            UpdateSPTgrid(BL(K))
        End With
    End Sub

    Private Sub UpdateSPT(ByRef a As LoadTestModule.LoadTestData)
        TextName.Text = a.Name
        TextOperator.Text = a.MyOperator
        TextCompany.Text = a.MyCompany
        PickerDate.Value = a.MyDate
        CheckTension.Checked = a.IsTensionTest
        ' A stored type outside the combo's item range leaves the current selection as it was.
        If a.LoadTestType < ComboTestType.Items.Count Then ComboTestType.SelectedIndex = a.LoadTestType
        UpdateSPTgrid(a)
    End Sub
End Class
