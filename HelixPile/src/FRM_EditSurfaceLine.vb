Imports System.Xml

Public Class FRM_EditSurfaceLine


    ''' <summary>
    ''' After the editing constructor runs, this holds the parent design section returned by
    ''' GetMyDSparent rather than the index passed in, and that parent is what ExamineAllLinks
    ''' receives.
    ''' </summary>
    Dim nDES As Integer
    Dim iST1 As Integer
    Dim CHORD1 As Double
    Dim CHORD2 As Double


    ''' <summary>
    ''' Only the OK button sets this. Each dialog-showing constructor reads it after ShowDialog
    ''' returns to decide whether the grid is copied back; Cancel leaves it False, so edits are
    ''' discarded.
    ''' </summary>
    Private GetVals As Boolean = False
    ''' <summary>
    ''' A working copy of the caller's line; the caller's object is overwritten only after OK.
    ''' </summary>
    Dim EditedLine As SurfaceLineModule.SurfaceLine


    ''' <summary>
    ''' Builds the form only so FormLocalizer can record its controls into the given XML node; no
    ''' dialog is shown.
    ''' </summary>
    Public Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' Copies SLINE into EditedLine, sets up the panels for its GeneralType, and shows the form
    ''' modally. After OK it reads the grids back into the copy and copies that into SLINE. Type 1
    ''' shows the OCR group with a sleeve picker, types 0 and 2 show only the points, and type 3
    ''' adds the parameters grid.
    ''' </summary>
    Public Sub New(ByRef SLINE As Object, ByRef DS As Object, ByVal nDES As Integer, ByVal iST1 As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        EditedLine = New SurfaceLineModule.SurfaceLine
        EditedLine.Copy(SLINE, EditedLine)

        ' Reads a property of a property of DS by name through late binding, so DS must expose
        ' both members or the constructor throws.
        CHORD2 = CallByName(CallByName(DS, StringResources.Decode("", 57442), CallType.Get), StringResources.Decode("", 58849), CallType.Get)
        CHORD1 = CallByName(CallByName(DS, StringResources.Decode("", 57442), CallType.Get), StringResources.Decode("", 58685), CallType.Get)
        Me.nDES = nDES
        Me.nDES = MOD_DesignSection.GetMyDSparent(CountryLookup.DesignSections(), Me.nDES)
        Me.iST1 = iST1

        If EditedLine.GeneralType = 1 Then
            Me.OcrGroup.Visible = True
            Me.ParametersGroup.Visible = False

            OcrGroup.Dock = DockStyle.Fill

            Dim i As Integer
            ' Sleeves are added in order, so combo index i matches Sleeves(i).
            For i = 0 To CountryLookup.Project3D.Sleeves.Count - 1
                ItemComboBox.Items.Add(CountryLookup.Project3D.Sleeves(i).Name)
            Next i


            OcrTextBox.Text = EditedLine.OCR

        End If

        If EditedLine.GeneralType = 0 Then

            Me.OcrGroup.Visible = False
            Me.ParametersGroup.Visible = False

            ' The form narrows to the points group's width plus NumericConstants.GetInt(21),
            ' because both side groups are hidden.
            Me.Width = PointsGroup.Width + NumericConstants.GetInt(21)
        End If

        If EditedLine.GeneralType = 2 Then

            Me.OcrGroup.Visible = False
            Me.ParametersGroup.Visible = False

            Me.Width = PointsGroup.Width + NumericConstants.GetInt(21)
        End If

        If EditedLine.GeneralType = 3 Then
            Me.OcrGroup.Visible = False

            Me.ParametersGroup.Visible = True

            Me.ParametersGroup.Dock = DockStyle.Fill

            Update_GRIDPROP(EditedLine)
        End If

        Update_GRID(EditedLine)


        If EditedLine.GeneralType = 1 Then
            ' EditedLine.Index is 1-based: Index 3 selects combo item 2, and Index 0 gives -1,
            ' which clears the selection.
            ItemComboBox.SelectedIndex = EditedLine.Index - 1
        End If

        ' The call blocks until OK or Cancel hides the form, which ends the modal loop.
        Me.ShowDialog()


        If GetVals Then
            ' GetGrid may replace the array, and because it is passed ByRef the new array ends up
            ' in EditedLine.Points.
            GetGrid(EditedLine.Points)
            If EditedLine.GeneralType = 1 Then
                ' Adding 1 restores the 1-based index, the reverse of the -1 used when the combo
                ' was filled.
                EditedLine.Index = ItemComboBox.SelectedIndex + 1
                EditedLine.OCR = OcrTextBox.Text

            End If

            If EditedLine.GeneralType = 3 Then
                GetParameterGrid(EditedLine.ParametersUsed, EditedLine)

            End If

            ' Only the first and last X are compared: Xs 5, 2, 8 raise no prompt, while 8, 2, 5
            ' do.
            If EditedLine.Points(0).X > EditedLine.Points(EditedLine.Points.GetUpperBound(0)).X Then
                If MsgBox("Points are not in increasing order. Do you wish me to sort them?", vbYesNo, "Attention") = vbYes Then
                    EditedLine.Sort()
                End If
            End If

            ' Copies the edited line back into the caller's object, after which ExamineAllLinks
            ' runs over the design sections.
            EditedLine.Copy(EditedLine, SLINE)
            SummaryTableBuilder.ExamineAllLinks(Me.nDES, CountryLookup.DesignSections())

        End If

    End Sub
    ''' <summary>
    ''' Sets only the move-button caption, which depends on whether StageCount is 1, and shows the
    ''' stage group when asked; this constructor does not show the dialog.
    ''' </summary>
    Public Sub New(ByRef SLINE() As Object, ByRef iSEL As Integer, ByRef EnableStages As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()


        If UnitConversions.StageCount = 1 Then
            MoveUpButton.Text = "Move Quake"
        Else
            MoveUpButton.Text = "Move Earth"
        End If

        If EnableStages Then

            Me.StageGroup.Visible = True


        End If

    End Sub

    ''' <summary>
    ''' Fills the grid straight from the caller's object, shows both side groups, and after OK
    ''' writes the grid back into its Points through late binding.
    ''' </summary>
    Public Sub New(ByRef SLINE As Object)

        ' This call is required by the Windows Form Designer. 
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        If UnitConversions.StageCount = 1 Then
            MoveUpButton.Text = "DZ0"
        Else
            MoveUpButton.Text = "Depth 0"
        End If


        Me.OcrGroup.Visible = True
        Me.ParametersGroup.Visible = True

        Update_GRID(SLINE)

        ShowDialog()

        If GetVals Then
            Dim SLINE1 As Object
            SLINE1 = SLINE
            GetGrid(SLINE1.Points)
        End If

    End Sub

    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

    ''' <summary>
    ''' GetVals must be set before Hide, because Hide returns control to the constructor waiting on
    ''' ShowDialog.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click

        GetVals = True


        Hide()

    End Sub

    ''' <summary>
    ''' Rebuilds the points grid from the line, labelling rows P0, P1 and so on. Exceptions are
    ''' swallowed, so a failure part-way leaves a partly filled grid.
    ''' </summary>
    Private Sub Update_GRID(ByRef line As SurfaceLineModule.SurfaceLine)


        Dim i As Integer
        Dim maxI As Integer
        Dim myR(1) As String

        Dim x As Integer

        Try
            PointsGrid.Rows.Clear()


            maxI = line.Points.GetUpperBound(0)
            For i = 0 To maxI

                myR(0) = line.Points(i).X
                myR(1) = line.Points(i).Y
                PointsGrid.Rows.Add(myR)
                PointsGrid.Rows(i).HeaderCell.Value = "P" + i.ToString

            Next i

        Catch ex As Exception

        End Try


        x = PointsGrid.Rows.Count - 1
        ' With 4 points (maxI 3), a grid holding an extra blank entry row gives x = 4, so that row
        ' is targeted for removal; any exception is ignored.
        If x > maxI Then

            Try
                PointsGrid.Rows.RemoveAt(x)

            Catch ex As Exception

            End Try


        End If

    End Sub

    Private Sub Update_GRIDPROP(ByRef line As SurfaceLineModule.SurfaceLine)


        Dim i As Integer
        Dim myR() As String

        If line.ParametersUsed = 0 Then
            ' Column 2 is removed before column 1, because removing 1 first would shift the third
            ' column into index 1.
            ParametersGrid.Columns.RemoveAt(2)
            ParametersGrid.Columns.RemoveAt(1)
            ParametersGrid.Columns(0).HeaderText = line.Labels(0).ToString

            ReDim myR(0)
        End If

        Try
            ParametersGrid.Rows.Clear()


            For i = 0 To line.Property1.GetUpperBound(0)

                myR(0) = line.Property1(i)
                ParametersGrid.Rows.Add(myR)
                ParametersGrid.Rows(i).HeaderCell.Value = "P" + i.ToString

            Next i

        Catch ex As Exception

        End Try

    End Sub



    ''' <summary>
    ''' Rebuilds the points array from the grid, skipping the blank entry row. A grid with only that
    ''' row (myI 0 → -1) yields a zero-length array, and a grid with no rows yields Nothing.
    ''' </summary>
    Private Sub GetGrid(ByRef points As GraphDrawing2.DataPoint())

        Dim myI As Integer
        Dim i As Integer

        Try
            myI = PointsGrid.Rows.Count - 1
        Catch ex As Exception
            myI = -1
        End Try


        If myI >= 0 Then

            If PointsGrid.Rows(myI).IsNewRow Then
                myI = myI - 1
            End If

            Try
                ReDim points(myI)
            Catch ex As Exception

            End Try

            ReDim Preserve points(myI)

            For i = 0 To myI

                ' A cell whose Value is Nothing converts to 0 here.
                points(i).X = PointsGrid.Rows(i).Cells(0).Value
                points(i).Y = PointsGrid.Rows(i).Cells(1).Value

            Next i

        Else
            points = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Reads the parameter grid back into the line's properties, one row per segment: the first column
    ''' only when the line uses one parameter (ParametersUsed 0, as Update_GRIDPROP shows it), else all three.
    ''' </summary>
    Private Sub GetParameterGrid(ByVal parametersUsed As Integer, ByRef line As SurfaceLineModule.SurfaceLine)
        Dim lastRow As Integer = ParametersGrid.Rows.Count - 1
        ' The blank entry row is not data, so it is excluded before sizing the arrays.
        If lastRow >= 0 AndAlso ParametersGrid.Rows(lastRow).IsNewRow Then lastRow -= 1
        If lastRow < 0 Then Exit Sub
        ' Preserve resizes all three arrays to the row count; with ParametersUsed 0, Property2 and
        ' Property3 keep their old leading values, and any added slots hold 0.
        ReDim Preserve line.Property1(lastRow)
        ReDim Preserve line.Property2(lastRow)
        ReDim Preserve line.Property3(lastRow)
        For i As Integer = 0 To lastRow
            line.Property1(i) = ParametersGrid.Rows(i).Cells(0).Value
            If parametersUsed <> 0 Then
                line.Property2(i) = ParametersGrid.Rows(i).Cells(1).Value
                line.Property3(i) = ParametersGrid.Rows(i).Cells(2).Value
            End If
        Next
    End Sub

    ''' <summary>
    ''' Protects the first and last points by comparing the current cell's row with 0 and Rows.Count
    ''' - 1 and cancelling the deletion.
    ''' </summary>
    Private Sub DGR_L_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles PointsGrid.UserDeletingRow


        Dim CI As Integer
        CI = PointsGrid.CurrentCell.RowIndex

        Dim MI As Integer
        MI = PointsGrid.Rows.Count - 1

        If CI = 0 Then
            MsgBox("Cannot delete Headline Point", MsgBoxStyle.OkOnly, StringResources.Decode("", 57909))
            e.Cancel = True
            Return
        End If

        If CI = MI Then
            MsgBox("Cannot delete Ultimate Line Point", MsgBoxStyle.OkOnly, StringResources.Decode("", 57909))
            e.Cancel = True
            Return
        End If

        CI = e.Row.Index

    End Sub

    ''' <summary>
    ''' Renumbers the row headers as plain numbers (0, 1, 2 and so on) rather than the P0 form that
    ''' Update_GRID writes.
    ''' </summary>
    Private Sub DGR_L_UserDeletedRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles PointsGrid.UserDeletedRow
        Try
            Dim i As Integer
            For i = 0 To PointsGrid.Rows.Count - 1
                PointsGrid.Rows(i).HeaderCell.Value = i
            Next i
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Converts the current cell's value to Double; if that fails, the full exception text is shown
    ''' and the event is cancelled, keeping the user in the cell.
    ''' </summary>
    Private Sub DGR_L_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles PointsGrid.CellValidating

        Dim ColumnIndex As Integer
        Dim RowIndex As Integer
        Dim M As Integer
        Dim DVal As Double

        ColumnIndex = PointsGrid.CurrentCell.ColumnIndex
        RowIndex = PointsGrid.CurrentCell.RowIndex
        M = PointsGrid.Rows.Count - 1

        Try
            DVal = PointsGrid.Rows(RowIndex).Cells(ColumnIndex).Value
        Catch ex As Exception

            MsgBox(ex.ToString, , "Error")
            e.Cancel = True
        End Try

    End Sub

    Private Sub DGR_L_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PointsGrid.CellValidated

        Dim ColumnIndex As Integer
        Dim RowIndex As Integer
        Dim M As Integer
        Dim DVal As Double

        ColumnIndex = PointsGrid.CurrentCell.ColumnIndex
        RowIndex = PointsGrid.CurrentCell.RowIndex
        M = PointsGrid.Rows.Count - 1

        Try
            DVal = PointsGrid.Rows(RowIndex).Cells(ColumnIndex).Value
        Catch ex As Exception

        End Try

    End Sub



    ''' <summary>
    ''' Hides the form without setting GetVals, so the caller discards the edits.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click

        Hide()

    End Sub
    ''' <summary>
    ''' Shifts EditedLine by the typed amount and redraws the grid from it, so grid edits not yet
    ''' read back are replaced. Non-numeric text is silently ignored.
    ''' </summary>
    Private Sub BTN_MoveUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoveUpButton.Click
        Try

            Dim DZ As Double
            DZ = MoveUpValueBox.Text
            EditedLine.Move(NumericConstants.GetDouble(8), DZ)
            Update_GRID(EditedLine)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_MoveDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoveDownButton.Click
        Try

            Dim DZ As Double
            DZ = MoveDownValueBox.Text
            ' The amount is negated: typing 2.5 passes -2.5.
            EditedLine.Move(NumericConstants.GetDouble(8), -DZ)
            Update_GRID(EditedLine)

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Inserts a point at the current row whose coordinates are NumericConstants.GetDouble(17)
    ''' times the sum of that row's point and the point before it. Nothing happens on row 0 or when
    ''' the line has fewer than four points (upper bound 2 or less).
    ''' </summary>
    Private Sub BTN_Insert_L_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InsertButton.Click


        Try
            Dim pointIndex As Integer

            pointIndex = PointsGrid.CurrentRow.Index

            If pointIndex >= 1 And EditedLine.Points.GetUpperBound(0) > 1 Then
                Dim JX As Double = NumericConstants.GetDouble(17) * (EditedLine.Points(pointIndex - 1).X + EditedLine.Points(pointIndex).X)
                Dim JY As Double = NumericConstants.GetDouble(17) * (EditedLine.Points(pointIndex - 1).Y + EditedLine.Points(pointIndex).Y)
                EditedLine.InsertPoint(EditedLine, pointIndex, JX, JY)
                Update_GRID(EditedLine)

            End If

        Catch ex As Exception

        End Try


    End Sub
    Private Sub TXT_OCR_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles OcrTextBox.Validated

        ValidationErrors.SetError(sender, "")

    End Sub
    ''' <summary>
    ''' A positive value below NumericConstants.GetDouble(9) is replaced by 1 rather than rejected.
    ''' </summary>
    Private Sub TXT_OCR_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OcrTextBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(sender)
            If CDbl(sender.text) < NumericConstants.GetDouble(9) Then
                OcrTextBox.Text = 1
            End If
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
            Exit Sub
        End Try
    End Sub


End Class
