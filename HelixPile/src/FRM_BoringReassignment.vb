''' <summary>
''' A modal WinForms dialog that lists reassignment candidates in a grid and lets the user tick the
''' ones whose boring type should be swapped. The constructor stores the candidate list, builds the
''' controls and columns, then fills one row per candidate. Each row keeps its candidate in Tag so
''' the formatting handler can recolour cells from the candidate's data rather than from cell text.
''' Fitness and method values are looked up from the candidate's Candidates list by matching the
''' original boring index. When OK is clicked, the ticked rows are copied into
''' ReassignmentDecisions, keyed by section index, for the caller to read after the dialog closes.
''' </summary>
Public Class FRM_BoringReassignment
    ''' <summary>
    ''' Candidates passed in by the caller, enumerated once by PopulateDataGrid to build one grid
    ''' row each.
    ''' </summary>
    Private _boringResults As List(Of BoringReassignment.ReassignmentEngine.ReassignmentCandidate)
    Private _dataGridView As DataGridView
    Private _buttonPanel As Panel
    Private _btnOK As Button
    Private _btnCancel As Button
    Private _commentLabel As Label

    ' Results storage
    Public Property ReassignmentDecisions As Dictionary(Of Integer, Boolean) = New Dictionary(Of Integer, Boolean)

    ' Constructor that accepts current boring results
    Friend Sub New(ByVal boringResults As List(Of BoringReassignment.ReassignmentEngine.ReassignmentCandidate))
        ' The grid and its named columns must exist before PopulateDataGrid runs, because it looks
        ' up cells by column name.
        _boringResults = boringResults
        InitializeForm()
        PopulateDataGrid()
    End Sub

    ''' <summary>
    ''' Builds the label, the button panel and the grid, and wires the Load handler that places the
    ''' OK and Cancel buttons once the panel has its final width.
    ''' </summary>
    Private Sub InitializeForm()
        ' Form properties - Set form size and position FIRST
        Text = "Re-evaluar Reasignacion de Tipos"
        Size = New Size(3353, 316)
        StartPosition = FormStartPosition.CenterScreen
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False   ' Prevent maximizing
        MinimizeBox = False   ' Prevent minimizing
        ShowInTaskbar = False
        ShowIcon = False

        Me.Font = New Font("Consolas", 12)

        _commentLabel = New System.Windows.Forms.Label()
        _commentLabel.Text = "Select boring types from the comparison table below. Sort by 'Fitness' column to find the best mechanical fit by type. Different types can be considered the same if user wants."
        _commentLabel.Font = New Font("Consolas", 8, FontStyle.Bold)
        _commentLabel.Dock = System.Windows.Forms.DockStyle.Top
        _commentLabel.Height = 260
        _commentLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        _commentLabel.BackColor = Color.FromKnownColor(KnownColor.Control)
        _commentLabel.Padding = New System.Windows.Forms.Padding(16)

        ' Create button panel at bottom
        _buttonPanel = New Panel()
        _buttonPanel.Height = 293
        _buttonPanel.Dock = DockStyle.Bottom

        ' Create OK button
        _btnOK = New Button()
        _btnOK.Text = "SI"
        _btnOK.Size = New Size(38, 76)
        _btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        ' Setting DialogResult on the buttons closes the dialog with that result when it is shown
        ' modally, without any close call in code.
        _btnOK.DialogResult = DialogResult.OK

        ' Create Cancel button
        _btnCancel = New Button()
        _btnCancel.Text = "NO"
        _btnCancel.Size = New Size(45, 76)
        _btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        _btnCancel.DialogResult = DialogResult.Cancel

        ' Only OK gets a Click handler, so cancelling leaves ReassignmentDecisions as it was
        ' before the dialog was shown.
        AddHandler _btnOK.Click, AddressOf btnOK_Click

        ' Add buttons to panel
        _buttonPanel.Controls.Add(_btnOK)
        _buttonPanel.Controls.Add(_btnCancel)

        ' The grid itself is editable, but every text column is set ReadOnly in
        ' SetupDataGridColumns, so in practice only the Check column takes user input.
        _dataGridView = New DataGridView()
        _dataGridView.Dock = DockStyle.Fill
        _dataGridView.AllowUserToAddRows = False
        _dataGridView.AllowUserToDeleteRows = False
        _dataGridView.AllowUserToResizeRows = False
        _dataGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        _dataGridView.MultiSelect = False
        _dataGridView.ReadOnly = False
        _dataGridView.RowHeadersVisible = False
        _dataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        _dataGridView.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
        _dataGridView.BorderStyle = BorderStyle.Fixed3D
        _dataGridView.CellBorderStyle = DataGridViewCellBorderStyle.Single
        _dataGridView.GridColor = Color.FromKnownColor(KnownColor.ControlDark)
        _dataGridView.Font = New Font("Consolas", 12)
        _dataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        _dataGridView.ColumnHeadersHeight = 37

        ' Setup columns
        SetupDataGridColumns()

        ' Add controls in proper order for docking
        Me.Controls.Add(_commentLabel)
        Me.Controls.Add(_buttonPanel)
        Me.Controls.Add(_dataGridView)

        ' Set docking order - comment at top, grid fills remaining
        _commentLabel.SendToBack()
        ' WinForms lays out docked controls from the back of the z-order forward. The label is
        ' sent to the back so it claims the top edge first, and the panel takes the bottom. The
        ' grid is brought to the front, so its Fill docking receives only the space left between
        ' them.
        _dataGridView.BringToFront()

        ' Handle form load event to position buttons correctly
        AddHandler Load, AddressOf Form_Load
    End Sub

    ''' <summary>
    ''' The column Name values are the keys every other method uses to read and write cells, so
    ''' renaming one breaks those lookups at run time.
    ''' </summary>
    Private Sub SetupDataGridColumns()
        ' Add columns
        Dim idColumn As New DataGridViewTextBoxColumn()
        idColumn.Name = "SoilReportID"
        idColumn.HeaderText = "SoilReportID"
        idColumn.ReadOnly = True
        idColumn.FillWeight = 8 ' Percentage of total width
        _dataGridView.Columns.Add(idColumn)

        Dim boringColumn As New DataGridViewTextBoxColumn()
        boringColumn.Name = "Boring"
        boringColumn.HeaderText = "Sondeo"
        boringColumn.ReadOnly = True
        boringColumn.FillWeight = 33 ' Percentage of total width
        _dataGridView.Columns.Add(boringColumn)

        Dim methodColumn As New DataGridViewTextBoxColumn()
        methodColumn.Name = "Method"
        methodColumn.HeaderText = "Método de Ajuste"
        methodColumn.ReadOnly = True
        methodColumn.FillWeight = 54 ' Percentage of total width
        _dataGridView.Columns.Add(methodColumn)

        Dim sondeoTipoColumn As New DataGridViewTextBoxColumn()
        sondeoTipoColumn.Name = "SondeoTipo"
        sondeoTipoColumn.HeaderText = "Tipo Sondeo"
        sondeoTipoColumn.ReadOnly = True
        sondeoTipoColumn.FillWeight = 33 ' Percentage of total width
        _dataGridView.Columns.Add(sondeoTipoColumn)

        Dim ajusteTipoColumn As New DataGridViewTextBoxColumn()
        ajusteTipoColumn.Name = "AjusteTipo"
        ajusteTipoColumn.HeaderText = "Tipo Ajuste"
        ajusteTipoColumn.ReadOnly = True
        ajusteTipoColumn.FillWeight = 33 ' Percentage of total width
        _dataGridView.Columns.Add(ajusteTipoColumn)

        ' New columns after AjusteTipo
        Dim currentMethodColumn As New DataGridViewTextBoxColumn()
        currentMethodColumn.Name = "CurrentMethod"
        currentMethodColumn.HeaderText = "Método Actual"
        currentMethodColumn.ReadOnly = True
        currentMethodColumn.FillWeight = 54 ' Percentage of total width
        _dataGridView.Columns.Add(currentMethodColumn)

        Dim fitnessColumn As New DataGridViewTextBoxColumn()
        fitnessColumn.Name = "Fitness"
        fitnessColumn.HeaderText = "Ajuste"
        fitnessColumn.ReadOnly = True
        fitnessColumn.FillWeight = 33 ' Percentage of total width
        _dataGridView.Columns.Add(fitnessColumn)

        Dim checkColumn As New DataGridViewCheckBoxColumn()
        checkColumn.Name = "Check"
        checkColumn.HeaderText = "Trocar"
        checkColumn.ReadOnly = False
        checkColumn.FillWeight = 8 ' Percentage of total width (narrow column)
        _dataGridView.Columns.Add(checkColumn)

        ' Hidden columns for additional data
        Dim invisibleIDColumn As New DataGridViewTextBoxColumn()
        ' Holds the candidate's SectionIndex as an Integer. btnOK_Click reads it back as the
        ' dictionary key.
        invisibleIDColumn.Name = "BoringID"
        invisibleIDColumn.Visible = False
        _dataGridView.Columns.Add(invisibleIDColumn)

        Dim methodIndexColumn As New DataGridViewTextBoxColumn()
        ' Holds whether the selected boring index differs from the original one. The formatting
        ' handler reads it to grey out the Check cell, and btnOK_Click stores it as the dictionary
        ' value.
        methodIndexColumn.Name = "MethodIndex"
        methodIndexColumn.Visible = False
        _dataGridView.Columns.Add(methodIndexColumn)

        ' Add header styling
        _dataGridView.ColumnHeadersDefaultCellStyle.Font = New Font("Consolas", 12, FontStyle.Bold)
        _dataGridView.ColumnHeadersDefaultCellStyle.BackColor = Color.FromKnownColor(KnownColor.ControlLight)
        _dataGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        _dataGridView.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True

        ' Add event handlers
        AddHandler _dataGridView.CellFormatting, AddressOf dgvResults_CellFormatting
        AddHandler _dataGridView.CellValueChanged, AddressOf dgvResults_CellValueChanged
        AddHandler _dataGridView.CurrentCellDirtyStateChanged, AddressOf dgvResults_CurrentCellDirtyStateChanged
    End Sub

    ''' <summary>
    ''' Rebuilds all rows from _boringResults, so calling it again replaces the grid contents rather
    ''' than appending to them.
    ''' </summary>
    Private Sub PopulateDataGrid()
        _dataGridView.Rows.Clear()

        For Each boring In _boringResults
            ' Get current fitness from boring settings
            Dim currentFitness As Double = GetCurrentBoringFitness(boring)
            Dim currentMethod As String = GetCurrentBoringMethod(boring)

            ' A type change means the engine picked a boring index other than the original. Only
            ' such rows get an editable Check cell further down.
            Dim sondeoTipoChanged As Boolean = boring.SelectedBoringIndex <> boring.OriginalBoringIndex

            ' Checked component (Boolean logic)
            Dim fitnessChanged As Boolean = boring.Settlement >= 0.797 AndAlso boring.Settlement <= 1.26
            Dim methodNotBest As Boolean = currentFitness < 0.797 OrElse currentFitness > 1.26
            ' Example: original index 2, selected index 5, Settlement 1.05 and current fitness
            ' 0.60. The index differs, 1.05 lies within 0.797–1.26 and 0.60 lies outside it, so
            ' the row starts checked. With a current fitness of 0.95 instead, the row starts
            ' unchecked but stays editable.
            Dim shouldBeChecked As Boolean = sondeoTipoChanged AndAlso fitnessChanged AndAlso methodNotBest

            Dim rowIndex As Integer = _dataGridView.Rows.Add()
            Dim row As DataGridViewRow = _dataGridView.Rows(rowIndex)

            ' Populate cells
            row.Cells("SoilReportID").Value = boring.SectionIndex.ToString()
            ' The Boring column shows the original boring index, and SondeoTipo further down shows
            ' the selected one, so the two can be compared side by side.
            row.Cells("Boring").Value = boring.OriginalBoringIndex.ToString()
            row.Cells("Method").Value = currentMethod ' Show current method, not best method
            ' GetCurrentBoringFitness returns exactly 0.001 when no valid candidate matches, and
            ' this strict comparison turns that case into N/A.
            If currentFitness > 0.001 Then
                row.Cells("Fitness").Value = currentFitness.ToString("N8")
            Else
                row.Cells("Fitness").Value = "N/A"
            End If
            row.Cells("SondeoTipo").Value = boring.SelectedBoringIndex.ToString()
            row.Cells("CurrentMethod").Value = If(String.IsNullOrEmpty(boring.MethodName), "NO DETERMINADO", boring.MethodName)

            ' This write replaces the value set above, so the Fitness column ends up showing
            ' Settlement to eight decimals, or N/A when Settlement is at most 0.001.
            If boring.Settlement > 0.001 Then
                row.Cells("Fitness").Value = boring.Settlement.ToString("N8")
            Else
                row.Cells("Fitness").Value = "N/A"
            End If

            ' Handle read-only state for Check column based on sondeoTipoChanged
            If sondeoTipoChanged Then
                ' The initial tick follows the rule computed above, while rows without a type
                ' change are forced unchecked and locked.
                row.Cells("Check").Value = shouldBeChecked
                row.Cells("Check").ReadOnly = False
            Else
                row.Cells("Check").Value = False
                row.Cells("Check").ReadOnly = True
            End If

            ' Populate hidden columns for intermediate tracking
            row.Cells("BoringID").Value = boring.SectionIndex
            row.Cells("MethodIndex").Value = sondeoTipoChanged

            ' Tag row for easy reference during selection changes
            row.Tag = boring
        Next
    End Sub


    ''' <summary>
    ''' Runs for every cell paint, so it recomputes colours from the row's candidate each time
    ''' instead of storing styles on the cells.
    ''' </summary>
    Private Sub dgvResults_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
        If e.RowIndex < 0 Then Return

        Dim row As DataGridViewRow = _dataGridView.Rows(e.RowIndex)
        Dim boring As BoringReassignment.ReassignmentEngine.ReassignmentCandidate
        Dim potentialBoring As BoringReassignment.ReassignmentEngine.ReassignmentCandidate = CType(row.Tag, BoringReassignment.ReassignmentEngine.ReassignmentCandidate)
        boring = potentialBoring

        ' A candidate whose SectionIndex and OriginalBoringIndex are both zero gets no styling at
        ' all, not even the centred alignment applied at the end.
        If boring.SectionIndex = 0 AndAlso boring.OriginalBoringIndex = 0 Then Return

        ' Color coding based on column
        If e.ColumnIndex = _dataGridView.Columns("Fitness").Index Then
            ' Fitness column color coding based on current method
            Dim fitness As Double = GetCurrentBoringFitness(boring)
            ApplyFitnessColorCoding(e.CellStyle, fitness)
        ElseIf e.ColumnIndex = _dataGridView.Columns("Ajuste").Index Then
            ' Ajuste column color coding based on best method
            ApplyFitnessColorCoding(e.CellStyle, boring.Settlement)
        ElseIf e.ColumnIndex = _dataGridView.Columns("AjusteTipo").Index Then
            ' AjusteTipo column color coding based on best method - bold and blue if different
            If boring.SelectedBoringIndex <> boring.OriginalBoringIndex Then
                e.CellStyle.Font = New Font("Consolas", 12, FontStyle.Bold)
                e.CellStyle.ForeColor = Color.Blue
            End If
        ElseIf e.ColumnIndex = _dataGridView.Columns("CurrentMethod").Index Then
            ' CurrentMethod column bolding and green color when different from the current method
            Dim currentMethod As String = GetCurrentBoringMethod(boring)
            ' Applies the same empty-name fallback as PopulateDataGrid, so an empty MethodName is
            ' compared as NO DETERMINADO.
            Dim bestMethod As String = If(String.IsNullOrEmpty(boring.MethodName), "NO DETERMINADO", boring.MethodName)
            If bestMethod <> currentMethod Then
                e.CellStyle.Font = New Font("Consolas", 12, FontStyle.Bold)
                e.CellStyle.ForeColor = Color.DarkGreen
            End If
        ElseIf e.ColumnIndex = _dataGridView.Columns("Method").Index OrElse e.ColumnIndex = _dataGridView.Columns("CurrentMethod").Index Then
            ' Method column color coding based on its text
            ApplyMethodColorCoding(e.CellStyle, e.Value?.ToString())
        ElseIf e.ColumnIndex = _dataGridView.Columns("Check").Index Then
            ' Check column - only available if sondeoTipoChanged is the method index value
            If CBool(row.Cells("MethodIndex").Value) = False Then
                e.CellStyle.BackColor = Color.LightGray
                e.CellStyle.ForeColor = Color.DarkGray
            End If
        End If

        e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
    End Sub

    ''' <summary>
    ''' Values at or below 0.001, including the 0.001 fallback from GetCurrentBoringFitness, are
    ''' grey. Values from 0.797 to 1.26 inclusive are green, so a fitness of 1.30 falls through to
    ''' pink.
    ''' </summary>
    Private Sub ApplyFitnessColorCoding(cellStyle As DataGridViewCellStyle, fitness As Double)
        If fitness > 0.001 Then
            If fitness >= 0.797 AndAlso fitness <= 1.26 Then
                cellStyle.BackColor = Color.LightGreen
            ElseIf fitness >= 0.853 AndAlso fitness <= 1.19 Then
                cellStyle.BackColor = Color.LightYellow
            Else
                cellStyle.BackColor = Color.LightPink
            End If
        Else
            cellStyle.BackColor = Color.LightGray
        End If
    End Sub

    ''' <summary>
    ''' The comparison ignores case through ToUpper. A null or empty text leaves the style
    ''' untouched, while any other unlisted text gets a white background.
    ''' </summary>
    Private Sub ApplyMethodColorCoding(cellStyle As DataGridViewCellStyle, methodText As String)
        ' Apply method-specific coloring
        If Not String.IsNullOrEmpty(methodText) Then
            Select Case methodText.ToUpper
                Case "SUELO"
                    cellStyle.BackColor = Color.LightBlue
                Case "ROCA"
                    cellStyle.BackColor = Color.LightCyan
                Case "AGUA", "AZOLVE", "TUBO"
                    cellStyle.BackColor = Color.LightSalmon
                Case Else
                    cellStyle.BackColor = Color.White
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Checkbox cells otherwise hold their new value only as a pending edit. Committing here pushes
    ''' it into the cell value right away.
    ''' </summary>
    Private Sub dgvResults_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs)
        ' Commit edit when checkbox value changes
        If _dataGridView.IsCurrentCellDirty Then
            _dataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub dgvResults_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        If e.RowIndex < 0 Then Return

        ' Handle checkbox changes and other cell value changes
        Dim column As Integer = e.ColumnIndex
        Dim checkColumnIndex As Integer = _dataGridView.Columns("Check").Index
    End Sub

    ''' <summary>
    ''' Returns the fitness of the first valid candidate for the original boring index. The 0.001
    ''' fallback sits exactly at the display threshold, so callers treat it as no data.
    ''' </summary>
    Private Function GetCurrentBoringFitness(boringParams As BoringReassignment.ReassignmentEngine.ReassignmentCandidate) As Double
        ' Get the current fitness from the valid candidate of the current boring
        For Each soilType In boringParams.Candidates
            If soilType.BoringIndex = boringParams.OriginalBoringIndex AndAlso soilType.IsValid Then
                Return soilType.Fitness
            End If
        Next
        Return 0.001 ' Default fitness if no settings found
    End Function

    ''' <summary>
    ''' Same lookup as GetCurrentBoringFitness, but returns the method name. An empty name on the
    ''' matching candidate gives NO DETERMINADO rather than moving on to a later candidate.
    ''' </summary>
    Private Function GetCurrentBoringMethod(boringParams As BoringReassignment.ReassignmentEngine.ReassignmentCandidate) As String
        For Each soilType In boringParams.Candidates
            If soilType.BoringIndex = boringParams.OriginalBoringIndex AndAlso soilType.IsValid Then
                Return If(String.IsNullOrEmpty(soilType.Method), "NO DETERMINADO", soilType.Method)
            End If
        Next
        Return "NO DETERMINADO"
    End Function

    ''' <summary>
    ''' Unlike GetCurrentBoringMethod, this takes any boring index, skips matches with an empty
    ''' method so a later candidate can answer, and returns NO DETERMINADO if enumeration throws.
    ''' </summary>
    Private Function DetermineMethodFromSettings(boringParams As BoringReassignment.ReassignmentEngine.ReassignmentCandidate, boringIndex As Integer) As String
        ' Check candidates to find the method of the given boring
        Try
            For Each soilType In boringParams.Candidates
                If soilType.BoringIndex = boringIndex AndAlso soilType.IsValid AndAlso Not String.IsNullOrEmpty(soilType.Method) Then
                    Return soilType.Method
                End If
            Next
            Return "NO DETERMINADO"
        Catch ex As Exception
            Return "NO DETERMINADO"
        End Try
    End Function

    ''' <summary>
    ''' Runs before the dialog returns OK, so the caller sees a dictionary holding only the rows
    ''' ticked at that moment.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs)
        ' Clear previous results
        ReassignmentDecisions.Clear()

        ' Collect checked reassignment decisions
        For Each row As DataGridViewRow In _dataGridView.Rows
            ' The Nothing check guards the CBool conversion for a Check cell that was never
            ' assigned a value.
            If row.Cells("Check").Value IsNot Nothing AndAlso CBool(row.Cells("Check").Value) = True Then
                Dim boringID As Integer = CInt(row.Cells("BoringID").Value)
                Dim methodIndex As Boolean = CBool(row.Cells("MethodIndex").Value)
                ' Indexer assignment overwrites on a duplicate key, so if two ticked rows share a
                ' SectionIndex, the later row's flag wins.
                ReassignmentDecisions(boringID) = methodIndex
            End If
        Next
    End Sub

    ''' <summary>
    ''' Public and not called from the constructor, so the caller must invoke it to add the mark and
    ''' unmark buttons. They use fixed positions on the panel and are not anchored.
    ''' </summary>
    Public Sub AddSelectAllButtons()
        ' Create select all button
        Dim selectAllButton As New Button()
        selectAllButton.Text = "Marcar todos los Sondeos"
        selectAllButton.Size = New Size(364, 76)
        selectAllButton.Location = New Point(21, 23) ' To the left of OK button
        AddHandler selectAllButton.Click, Sub() SetAllCheckboxes(True)

        ' Create deselect all button
        Dim selectAllTrueButton As New Button()
        selectAllTrueButton.Text = "Desmarcar todos los Sondeos"
        selectAllTrueButton.Size = New Size(364, 76)
        selectAllTrueButton.Location = New Point(45, 23) ' To the left of OK and Cancel button
        AddHandler selectAllTrueButton.Click, Sub() SetAllCheckboxes(False)

        ' Add to panel
        _buttonPanel.Controls.Add(selectAllButton)
        _buttonPanel.Controls.Add(selectAllTrueButton)
    End Sub

    ''' <summary>
    ''' Only rows whose SondeoTipo cell converts to True through CBool are changed, and the Check
    ''' value is written directly, without going through the cell's edit control.
    ''' </summary>
    Private Sub SetAllCheckboxes(value As Boolean)
        For Each row As DataGridViewRow In _dataGridView.Rows
            If row.Cells("SondeoTipo").Value IsNot Nothing AndAlso CBool(row.Cells("SondeoTipo").Value) = True Then
                row.Cells("Check").Value = value
            End If
        Next
    End Sub

    ''' <summary>
    ''' Positions depend on the panel's docked width, which is final only after layout, so they are
    ''' set at Load. The bottom-right anchors then keep the buttons in place on later resizes.
    ''' Example: with a panel width of 1000, Cancel lands at x = 1000 − 45 − 26 = 929 and OK at x =
    ''' 929 − 38 − 21 = 870.
    ''' </summary>
    Private Sub Form_Load(sender As Object, e As EventArgs)
        ' Position buttons after form is loaded and sized
        _btnCancel.Location = New Point(_buttonPanel.Width - _btnCancel.Width - 26, 23)
        _btnOK.Location = New Point(_btnCancel.Left - _btnOK.Width - 21, 23)
    End Sub

End Class
