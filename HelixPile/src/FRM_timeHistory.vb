' Edits a working set of time-history multiplier records, each a name plus paired time and
' multiplier values. The constructor fills that set from TimeHistoryMultiplierStore through
' copyMe, the list box picks one record, and the grid shows its rows. Grid edits flow back through
' FormToRecord and redraw the chart. Only OK hands the working list to the store, while Cancel
' just closes. The triggerCellChange flag is cleared while a record is loaded into the grid, so
' cell validation during loading does not copy the grid back into a record.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports correlationControl

Public Class FRM_timeHistory
    ''' <summary>
    ''' Set on key down of key codes 2, 16, 17 or 18 and cleared on their key up or after a paste,
    ''' so Ctrl+V is detected across two separate key events.
    ''' </summary>
    Public control_pressed As Boolean = New Boolean
    ''' <summary>
    ''' Indexes match RecordList.Items one to one, so every add or remove must touch both.
    ''' </summary>
    Public timehistoryMultiplierTemp As List(Of timeHistoryMultiplier) = New List(Of timeHistoryMultiplier)
    Public triggerCellChange As Boolean = True
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.RecordList.SelectionMode = SelectionMode.One

        For n = 0 To TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count - 1
            Me.timehistoryMultiplierTemp.Add(TimeHistoryMultiplierStore.TimeHistoryMultipliers(n).copyMe)

        Next
        For n = 0 To timehistoryMultiplierTemp.Count - 1
            RecordList.Items.Add(Me.timehistoryMultiplierTemp(n).name)
        Next
        If timehistoryMultiplierTemp.Count > 0 Then
            Me.RightPanel.Enabled = True


        End If
        ' Setting SelectedIndex raises SelectedIndexChanged, which loads the first record into the
        ' name box and grid before the chart is drawn.
        If (Me.RecordList.Items.Count > 0) Then
            Me.RecordList.SelectedIndex = 0
            drawPoints()
        End If
    End Sub

    ''' <summary>
    ''' Adds one grid row per Multipliers entry, so Times needs at least as many entries. Callers
    ''' clear triggerCellChange around this call.
    ''' </summary>
    Public Sub recordToForm(ByRef record As timeHistoryMultiplier)
        Me.NameTextBox.Text = record.name
        Me.DataGrid.Rows.Clear()
        For n = 0 To record.Multipliers.Count - 1
            Me.DataGrid.Rows.Add(New String() {record.Times(n), record.Multipliers(n)})
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds both lists from scratch, one entry per grid row, so rows deleted in the grid vanish
    ''' from the record on the next call.
    ''' </summary>
    Public Sub FormToRecord(ByRef record As timeHistoryMultiplier)
        record.Times.Clear()
        record.Multipliers.Clear()
        Me.NameTextBox.Text = record.name
        For n = 0 To Me.DataGrid.Rows.Count - 1
            record.Times.Add(Me.DataGrid.Rows(n).Cells(0).Value)
            record.Multipliers.Add(Me.DataGrid.Rows(n).Cells(1).Value)
        Next
    End Sub


    Private Sub New_record_Click(sender As Object, e As EventArgs) Handles NewRecordButton.Click
        ' The default name uses the current count plus one, e.g. with two records the new one is
        ' "Timehistory 3". Names can repeat after deletions.
        Me.timehistoryMultiplierTemp.Add(New timeHistoryMultiplier("Timehistory " & Me.timehistoryMultiplierTemp.Count + 1))
        Me.RecordList.Items.Add(Me.timehistoryMultiplierTemp.Last.name)
        Me.triggerCellChange = False
        recordToForm(Me.timehistoryMultiplierTemp.Last)
        Me.triggerCellChange = True
        ' Selecting the new item raises SelectedIndexChanged, which reloads the same empty record.
        Me.RecordList.SelectedIndex = Me.timehistoryMultiplierTemp.Count - 1
        Me.RightPanel.Enabled = True
    End Sub

    Private Sub RBTN_Delete_TunnelSection_Click(sender As Object, e As EventArgs) Handles DeleteSectionButton.Click
        Dim index = Me.RecordList.SelectedIndex
        Dim elementcount = Me.RecordList.Items.Count
        ' Removes only when an item is selected and more than one record remains, so the list
        ' never becomes empty here.
        If (index < 0 Or elementcount = 1) = False Then
            Me.timehistoryMultiplierTemp.RemoveAt(index)
            RecordList.Items.RemoveAt(index)
        End If
    End Sub

    Private Sub LST_Records_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RecordList.SelectedIndexChanged
        Me.triggerCellChange = False
        If RecordList.SelectedIndex > -1 Then
            recordToForm(Me.timehistoryMultiplierTemp(RecordList.SelectedIndex))
        End If
        Me.triggerCellChange = True

    End Sub

    ''' <summary>
    ''' Runs on Validated rather than on each keystroke, so the name is committed when the box
    ''' passes validation, updating both the record and its list entry.
    ''' </summary>
    Private Sub TXT_Name_TextChanged(sender As Object, e As EventArgs) Handles NameTextBox.Validated
        If RecordList.SelectedIndex > -1 Then
            Me.timehistoryMultiplierTemp(RecordList.SelectedIndex).name = Me.NameTextBox.Text
            Me.RecordList.Items.Item(RecordList.SelectedIndex) = Me.NameTextBox.Text
        End If

    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click

        ' The store receives this form's working list itself, so later changes to either list are
        ' shared.
        TimeHistoryMultiplierStore.TimeHistoryMultipliers = Me.timehistoryMultiplierTemp
        Me.Close()

    End Sub


    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles AddRowButton.Click
        Me.DataGrid.Rows.Add(New String() {0, 0})
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles RemoveRowsButton.Click
        For Each c In Me.DataGrid.SelectedCells
            If c.selected Then
                Me.DataGrid.Rows.RemoveAt(c.rowindex)
            End If

        Next
    End Sub

    Private Sub DGV_data_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGrid.KeyDown
        'Sets a variable when pressing ctrl. Note that ctrl returns keycode 17. Set a variable as form member and hande keydown and keyup independently.
        If e.KeyCode = 2 Or e.KeyCode = 17 Or e.KeyCode = 16 Or e.KeyCode = 18 Then
            Me.control_pressed = True
        End If
        ' Each clipboard line is split at tabs, and only lines with exactly two fields become
        ' rows. For example "0.5<TAB>1.2" adds a row, while a blank line or three fields is
        ' skipped. Pasted rows reach the record only on a later cell validation.
        If e.KeyCode = Keys.V And Me.control_pressed = True Then
            Me.control_pressed = False
            Dim copytext As String = System.Windows.Forms.Clipboard.GetText()

            Dim newvariable As String()
            Dim anothervariable As String()
            newvariable = Split(vbTab, vbNewLine)
            anothervariable = Split(copytext, vbNewLine)
            For n = 0 To anothervariable.Length - 1
                newvariable = Split(anothervariable(n), vbTab)
                If newvariable.Length = 2 Then
                    Me.DataGrid.Rows.Add(New String() {newvariable(0), newvariable(1)})
                End If


            Next
        End If

    End Sub

    Private Sub DGV_data_Keyup(sender As Object, e As KeyEventArgs) Handles DataGrid.KeyUp
        'Sets a variable when pressing ctrl. Note that ctrl returns keycode 17. Set a variable as form member and hande keydown and keyup independently.
        If e.KeyCode = 2 Or e.KeyCode = 17 Or e.KeyCode = 16 Or e.KeyCode = 18 Then
            Me.control_pressed = False
        End If

    End Sub

    ''' <summary>
    ''' Handles CellValidated. A numeric cell copies the whole grid into the selected record, while
    ''' a non-numeric one only warns and leaves the record unchanged. The chart is redrawn either
    ''' way.
    ''' </summary>
    Private Sub DGV_data_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid.CellValidated
        If Me.triggerCellChange = True Then
            If IsNumeric(Me.DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
                If RecordList.SelectedIndex > -1 Then
                    FormToRecord(Me.timehistoryMultiplierTemp(RecordList.SelectedIndex))
                End If

            Else
                MsgBox("Value should be numeric.", MsgBoxStyle.Exclamation)

            End If

        End If
        drawPoints()

    End Sub

    ''' <summary>
    ''' Plots the selected record as one black curve named after it, with X from Times and Y from
    ''' Multipliers, both arrays sized by the Multipliers count. Any exception is swallowed, so the
    ''' chart may be left cleared after clearCurves.
    ''' </summary>
    Sub drawPoints()
        If Me.RecordList.SelectedIndex > -1 Then
            Try
                Me.CorrelationPicker.clearCurves()
                Dim variableX(Me.timehistoryMultiplierTemp(Me.RecordList.SelectedIndex).Multipliers.Count - 1) As Double
                Dim variableY(Me.timehistoryMultiplierTemp(Me.RecordList.SelectedIndex).Multipliers.Count - 1) As Double
                For n = 0 To Me.timehistoryMultiplierTemp(Me.RecordList.SelectedIndex).Multipliers.Count - 1
                    variableX(n) = Me.timehistoryMultiplierTemp(Me.RecordList.SelectedIndex).Times(n)
                    variableY(n) = Me.timehistoryMultiplierTemp(Me.RecordList.SelectedIndex).Multipliers(n)
                Next
                Me.CorrelationPicker.addCurve(New GraphCurve(Me.timehistoryMultiplierTemp(Me.RecordList.SelectedIndex).name, Drawing.Color.Black, variableX, variableY))
            Catch ex As Exception

            End Try

        End If
    End Sub


End Class
