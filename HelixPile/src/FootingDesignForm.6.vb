Partial Friend Class FootingDesignForm
    Inherits System.Windows.Forms.Form

    Private Sub UpdateLinearLoadGroupGrid(ByRef footing As FootingModule.Footing, ByRef grid As DataGridView)
        '###################################################################################################
        '### This subroutine updates the spreadsheet to represent the Load Group collection passed to it ###
        '###################################################################################################

        grid.Rows.Clear() 'removes all the rows of the spreadsheet
        If Not footing.MyLinearLoads.Count = 0 Then
            'populates each row of the spreadsheet with the information of the relevant load group
            For c = 0 To footing.MyLinearLoads.Count - 1
                grid.Rows.Add()
                UpdateLinearLoadGroupGridRow(footing.MyLinearLoads(c), grid, c)
            Next
        End If
    End Sub
    Private Sub UpdateLinearLoadGroupGridRow(ByRef load As LinearLoadModule.LinearLoad, ByRef grid As DataGridView, ByRef index As Integer)
        '###########################################################################################
        '### This subroutine updates the spreadsheet row to represent the Load Group information ###
        '###########################################################################################

        If load.Name = "" Then load.Name = "Group " & index 'if the group has no name it will be named Group + its relevant index

        grid.Item(0, index).Value = load.Name            'name of linear load
        grid.Item(1, index).Value = DesignLoad3DPic() 'linear load visualization
    End Sub
    ' Caption of the grid button that opens a linear load group's editor (FRM_LinearLoading).
    Private Function DesignLoad3DPic() As String
        Return "Edit..."
    End Function
    ' Caption of the grid button that opens a slab spring's editor.
    Private Function DesignLoad3DPic_slabspring() As String
        Return "Edit..."
    End Function
    ''' <summary>
    ''' Column 1 opens the linear-load editor on the row's load in place. The name cell is refreshed
    ''' only when GetVals reports acceptance. Any exception, including one from a header click with
    ''' RowIndex -1, is swallowed.
    ''' </summary>
    Private Sub DGV_LinearLoads_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles LinearLoadsGrid.CellContentClick
        Dim rowIndex As Integer = e.RowIndex
        Dim columnIndex As Integer = e.ColumnIndex

        Select Case columnIndex
            Case 0

            Case 1
                'open form to edit linear load 
                Try
                    Dim sceneform = New HelixPile.FRM_LinearLoading(Me._footing.MyLinearLoads(rowIndex), _formIndex)
                    If sceneform.GetVals Then
                        LinearLoadsGrid.Item(0, rowIndex).Value = _footing.MyLinearLoads(rowIndex).Name
                    End If
                Catch ex As Exception

                End Try
        End Select
    End Sub
    ''' <summary>
    ''' SelectionChangeCommitted fires only when the user commits a choice, not when SelectedIndex
    ''' is set in code. Method 1 asks whether to assume a free pile head, and on Yes sets every
    ''' pile's Lfree to BinaryResources.GetDouble(16).
    ''' </summary>
    Private Sub CBX_PileRaftPileMethods_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PileMethodsCombo.SelectionChangeCommitted
        Dim i As Integer = PileMethodsCombo.SelectedIndex

        Select Case i
            Case 0
                'individual
            Case 1
                If MsgBox("Assume free pile head fixity for pile group analysis?", MsgBoxStyle.YesNo, UnitConversions.AppTitle) = vbYes Then
                    For Each o In Me._footing.Piles
                        o.Element.MyPile.Lfree = BinaryResources.GetDouble(16)
                    Next
                End If
        End Select
    End Sub
    Private Sub DGV_LinearLoads_CellContentValidated(sender As Object, e As DataGridViewCellEventArgs) Handles LinearLoadsGrid.CellValidated
        Dim rowIndex As Integer = e.RowIndex
        Dim columnIndex As Integer = e.ColumnIndex

        ' Only the name column is editable. Column 1 holds the edit button.
        If columnIndex = 0 Then
            _footing.MyLinearLoads(rowIndex).Name = LinearLoadsGrid.Item(0, rowIndex).Value
        End If
    End Sub
    ''' <summary>
    ''' Runs on UserDeletedRow, after the grid has already removed its row. It then removes the
    ''' MyLinearLoads entry at the grid's current row index, and failures are ignored.
    ''' </summary>
    Private Sub DVG_LINEARLOADS_UserDeletingRow(sender As Object, e As DataGridViewRowEventArgs) Handles LinearLoadsGrid.UserDeletedRow
        'remove the row from the table
        Try
            Dim Index = LinearLoadsGrid.CurrentRow.Index
            _footing.MyLinearLoads.RemoveAt(Index)
        Catch ex As Exception

        End Try

        Me.Refresh()
    End Sub
    Private Sub BTN_AddLinearLoad_Click(sender As Object, e As EventArgs) Handles AddLinearLoadButton.Click
        'add new linear load group
        Dim RL As New LinearLoadModule.LinearLoad(Me.nStages)
        Dim sceneform = New HelixPile.FRM_LinearLoading(RL, _formIndex)
        If sceneform.GetVals Then
            Me._footing.MyLinearLoads.Add(RL)
            UpdateLinearLoadGroupGrid(_footing, LinearLoadsGrid)
        End If
    End Sub
    Private Sub BTN_addspring_Click(sender As Object, e As EventArgs) Handles AddSpringButton.Click
        ' AddSlabSpring appends to RestrainSlabSprings, so the new grid row is filled from the
        ' last spring.
        Me._footing.AddSlabSpring()                  'adds a new slab spring 
        SpringsGrid.Rows.Add()                        'creates new row in the data grid view
        Dim Index = _footing.RestrainSlabSprings.Count - 1       'creates index
        UpdateSpringsGridRow(_footing.RestrainSlabSprings(Index), SpringsGrid, Index)   'updates grid
    End Sub
    Private Sub UpdateSpringsGrid(ByRef footing As FootingModule.Footing, ByRef grid As DataGridView)
        '###################################################################################################
        '### This subroutine updates the spreadsheet to represent the slab spring collection passed to it ###
        '###################################################################################################

        grid.Rows.Clear() 'removes all the rows of the spreadsheet
        If Not footing.RestrainSlabSprings.Count = 0 Then
            'populates each row of the spreadsheet with the information of the relevant spring
            For c = 0 To footing.RestrainSlabSprings.Count - 1
                grid.Rows.Add()
                UpdateSpringsGridRow(footing.RestrainSlabSprings(c), grid, c)
            Next
        End If
    End Sub
    Private Sub UpdateSpringsGridRow(ByRef spring As HelixPile.slabSpring, ByRef grid As DataGridView, ByRef index As Integer)
        '###########################################################################################
        '### This subroutine updates the spreadsheet row to represent the slab spring information ###
        '###########################################################################################

        If spring.name = "" Then spring.name = "Spring " & index 'if the spring has no name it will be named Spring + its relevant index

        grid.Item(0, index).Value = spring.name      'name of spring
        grid.Item(1, index).Value = DesignLoad3DPic_slabspring() 'spring visualization
    End Sub
    Private Sub BTN_importPiles_Click(sender As Object, e As EventArgs) Handles ImportPilesButton.Click
        'Importing piles from a text file
        'This function is not public at this time
        'The text file must be formatted as follows:
        'pileName,xcoordinate,ycoordinate

        Dim openFileDialog1 As New OpenFileDialog
        openFileDialog1.ShowDialog()
        ' A cancelled dialog leaves FileName empty, so nothing is changed. Otherwise every
        ' existing pile and its grid row is removed, from the last index down, before the file is
        ' read.
        If Not openFileDialog1.FileName = "" Then
            For c As Integer = _footing.Piles.Count - 1 To 0 Step -1
                PilesGrid.Rows.RemoveAt(c)
                _footing.Piles.RemoveAt(c)
            Next

            Dim reader = New IO.StreamReader(openFileDialog1.FileName)
            ' The first line is read and split but its values are never used, so it acts as a
            ' header.
            Dim line = reader.ReadLine()
            Dim values() = line.Split({vbTab, vbNewLine}, StringSplitOptions.RemoveEmptyEntries)

            Do While reader.EndOfStream = False
                Dim newrow = reader.ReadLine()
                ' Each later line is split on tab, newline or comma, and empty entries are
                ' dropped. An upper bound of 2 therefore means 3 fields (name, x, y), and 4 means
                ' 5 fields.
                Dim values1() = newrow.Split({vbTab, vbNewLine, ","}, StringSplitOptions.RemoveEmptyEntries)
                If values1.GetUpperBound(0) = 2 Then
                    _footing.AddPile(CountryLookup.DesignSections(SectionIndex), CountryLookup.Project3D)
                    _footing.Piles.Last.Element.MyPile.Name = values1(0)
                    Dim xx As Double = CDbl(values1(1))
                    Dim yy As Double = CDbl(values1(2))

                    _footing.Piles.Last.localX = xx
                    _footing.Piles.Last.localY = yy

                    PilesGrid.Rows.Add()
                    Dim Index2 As Integer = _footing.Piles.Count - 1
                    UpdatePileGridRow(_footing.Piles(Index2), PilesGrid, Index2)
                    DetailPanel.Visible = True
                    AutoSizeCheckBox.Visible = True
                ElseIf values1.GetUpperBound(0) = 4 Then
                    _footing.AddPile(CountryLookup.DesignSections(SectionIndex), CountryLookup.Project3D)
                    _footing.Piles.Last.Element.MyPile.Name = values1(0)
                    Dim xx As Double = CDbl(values1(1))
                    Dim yy As Double = CDbl(values1(2))

                    _footing.Piles.Last.localX = xx
                    _footing.Piles.Last.localY = yy

                    ' A 5-field line also replaces the pile's sections with a single section.
                    ' Field 3 is its length and field 4 is a 1-based section number, capped at the
                    ' last non-helical section. For example, "3" selects index 2.
                    _footing.Piles.Last.Element.MyPile.Li.Clear()
                    _footing.Piles.Last.Element.MyPile.Li.Add(New HelixPile.Lsection(values1(3), Math.Min(Convert.ToInt32(values1(4)) - 1, CountryLookup.NonHelicalSections().Count - 1)))


                    ' Lfree and Lfix are set as fixed multiples of the imported length, using
                    ' factors from BinaryResources.
                    _footing.Piles.Last.Element.MyPile.Lfree = BinaryResources.GetDouble(16) * CDbl(values1(3))
                    _footing.Piles.Last.Element.MyPile.Lfix = BinaryResources.GetDouble(247) * CDbl(values1(3))
                    PilesGrid.Rows.Add()
                    Dim Index2 As Integer = _footing.Piles.Count - 1
                    UpdatePileGridRow(_footing.Piles(Index2), PilesGrid, Index2)
                    DetailPanel.Visible = True
                    AutoSizeCheckBox.Visible = True
                ElseIf Not values1.GetUpperBound(0) = 0 Then
                    MsgBox("Error: Incorrect data format")
                    Exit Sub
                End If
            Loop
        End If

    End Sub
    Private Sub BTN_importPointLoads_Click(sender As Object, e As EventArgs) Handles ImportPointLoadsButton.Click
        Dim openFileDialog1 As New OpenFileDialog
        openFileDialog1.ShowDialog()
        ' A cancelled dialog changes nothing. Otherwise all point loads and their grid rows are
        ' removed, from the last index down, before importing.
        If Not openFileDialog1.FileName = "" Then
            For c As Integer = _footing.MyLoads.Count - 1 To 0 Step -1
                LoadsGrid.Rows.RemoveAt(c)
                _footing.MyLoads.RemoveAt(c)
            Next

            Dim reader = New IO.StreamReader(openFileDialog1.FileName)
            ' The first line is treated as a header and its values are not used.
            Dim line = reader.ReadLine()
            Dim values() = line.Split({vbTab, vbNewLine}, StringSplitOptions.RemoveEmptyEntries)

            Do While reader.EndOfStream = False
                Dim newrow = reader.ReadLine()
                Dim values1() = newrow.Split({vbTab, vbNewLine, ","}, StringSplitOptions.RemoveEmptyEntries)
                ' Only 8-field lines are imported, in the order name, x, y, FX, FY, FZ, Mxx, Myy.
                If values1.GetUpperBound(0) = 7 Then
                    _footing.AddLoadGroup()
                    _footing.MyLoads.Last.Name = values1(0)
                    _footing.MyLoads.Last.X = CDbl(values1(1))
                    _footing.MyLoads.Last.Y = CDbl(values1(2))

                    ' LS is the last stage index of the selected load case's design section. Every
                    ' stage from 0 to LS receives the same five values.
                    Dim LS = CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages().Count - 1
                    _footing.MyLoads.Last.AddLoad(LS)
                    For c = 0 To LS
                        _footing.MyLoads.Last.MyLoads(0).VAL(c).FX = CDbl(values1(3))
                        _footing.MyLoads.Last.MyLoads(0).VAL(c).FY = CDbl(values1(4))
                        _footing.MyLoads.Last.MyLoads(0).VAL(c).FZ = CDbl(values1(5))
                        _footing.MyLoads.Last.MyLoads(0).VAL(c).Mxx = CDbl(values1(6))
                        _footing.MyLoads.Last.MyLoads(0).VAL(c).Myy = CDbl(values1(7))

                    Next

                    LoadsGrid.Rows.Add()
                    Dim Index2 As Integer = _footing.MyLoads.Count - 1
                    UpdateLoadGroupGridRow(_footing.MyLoads(Index2), LoadsGrid, Index2)
                ElseIf Not values1.GetUpperBound(0) = 0 Then
                    MsgBox("Error: Incorrect data format")
                    Exit Sub
                End If
            Loop
        End If

    End Sub
    Private Sub BTN_REGEN_REINF_Click(sender As Object, e As EventArgs) Handles RegenReinforcementButton.Click
        ' Slab strips are regenerated from scratch, so any existing strips are discarded.
        Me._footing.SlabStrips.Clear()
        ' A zero centre coordinate on the bottom primary layer is taken to mean no reinforcement
        ' preferences are set yet, so defaults are loaded before strips are generated.
        If Me._footing.SlabDesignData.BottomPrimary.CentreCoord = 0 Then Me._footing.SlabDesignData.SetDefaultPreferredReinforcements(CountryLookup.GeneralInfo())
        ' Shape code 0 uses GenerateSlabStripsRect, and every other code uses
        ' GenerateSlabAnyShape.
        If Me._footing.Shape = 0 Then
            Me._footing.SlabStrips.AddRange(MOD_SlabStripGenerator.SlabStripGenerator.GenerateSlabStripsRect(_footing, 1))
        Else
            Me._footing.SlabStrips.AddRange(MOD_SlabStripGenerator.SlabStripGenerator.GenerateSlabAnyShape(_footing, 1))
        End If
        ' Standard reinforcements are applied after the strips exist, and then the strip grid is
        ' redrawn.
        MOD_SlabStripGenerator.SlabStripGenerator.PassStandardReinforcements(_footing)
        UpdateDVG_SlabStrips(SlabStripGrid, _footing)
    End Sub
    Private Sub DGV_springs_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles SpringsGrid.CellContentClick
        Dim rowIndex As Integer = e.RowIndex
        Dim columnIndex As Integer = e.ColumnIndex

        Select Case columnIndex
            Case 0

            Case 1
                'open form to edit slab spring
                Try
                    ' The spring editor is shown modally and edits the spring in place. The name
                    ' cell is refreshed whatever the dialog result, and exceptions are swallowed.
                    Dim sceneform = New HelixPile.FRM_slabspring(Me._footing.RestrainSlabSprings(rowIndex), _formIndex)
                    sceneform.ShowDialog()
                    SpringsGrid.Item(0, rowIndex).Value = _footing.RestrainSlabSprings(rowIndex).name
                Catch ex As Exception

                End Try
        End Select
    End Sub
    Private Sub DGV_slabsprings_CellContentValidated(sender As Object, e As DataGridViewCellEventArgs) Handles SpringsGrid.CellValidated
        Dim rowIndex As Integer = e.RowIndex
        Dim columnIndex As Integer = e.ColumnIndex

        ' Only the name column is written back. Column 1 holds the edit button.
        If columnIndex = 0 Then
            _footing.RestrainSlabSprings(rowIndex).name = SpringsGrid.Item(0, rowIndex).Value
        End If
    End Sub
    Private Sub DVG_slabspring_UserDeletedRow(sender As Object, e As DataGridViewRowEventArgs) Handles SpringsGrid.UserDeletedRow

    End Sub

    ''' <summary>
    ''' Both this handler and the empty one above handle SpringsGrid.UserDeletedRow. This one runs
    ''' after the grid row is gone and removes the spring at the current row index, ignoring
    ''' failures.
    ''' </summary>
    Private Sub DVG_slabspring_UserDeletingRow(sender As Object, e As DataGridViewRowEventArgs) Handles SpringsGrid.UserDeletedRow
        'remove the row from the table
        Try
            Dim Index = SpringsGrid.CurrentRow.Index
            _footing.RestrainSlabSprings.RemoveAt(Index)
        Catch ex As Exception

        End Try

        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Copies the footing's four reinforcement layers into the form. Each layer's centre coordinate
    ''' and spacing go to text boxes and its bar to a combo. Category selects the design code by
    ''' index, and MaxSpacing fills GeneralNotesBox.
    ''' </summary>
    Private Sub UpdateSlabStripFormData(ByRef footing As FootingModule.Footing)
        BottomXCoverBox.Text = footing.SlabDesignData.BottomPrimary.CentreCoord         'Slabstrip.Coverbottom
        CTopTextBox.Text = footing.SlabDesignData.TopPrimary.CentreCoord         'Slabstrip.CovertopX
        BottomYCoverBox.Text = footing.SlabDesignData.BottomSecondary.CentreCoord
        CenterValueTextBox.Text = footing.SlabDesignData.TopSecondary.CentreCoord

        BottomXSpaceBox.Text = footing.SlabDesignData.BottomPrimary.Space
        RTopTextBox.Text = footing.SlabDesignData.TopPrimary.Space
        BottomYSpaceBox.Text = footing.SlabDesignData.BottomSecondary.Space
        RightTopValueTextBox.Text = footing.SlabDesignData.TopSecondary.Space

        UpdateRcbxCombo(BottomXRebarCombo, footing.SlabDesignData.BottomPrimary.Bar)
        UpdateRcbxCombo(BottomRightRowComboBox, footing.SlabDesignData.BottomSecondary.Bar)
        UpdateRcbxCombo(RTopComboBox, footing.SlabDesignData.TopPrimary.Bar)
        UpdateRcbxCombo(TopRightComboBox, footing.SlabDesignData.TopSecondary.Bar)

        DesignCodeCombo.SelectedIndex = footing.SlabDesignData.Category
        GeneralNotesBox.Text = footing.SlabDesignData.MaxSpacing
    End Sub
    ''' <summary>
    ''' A rebar with no name clears the combo text. A Nothing rebar throws on Name, which is caught,
    ''' so the combo text is left unchanged.
    ''' </summary>
    Private Sub UpdateRcbxCombo(ByRef combo As ComboBox, ByRef rebar As SlabDesign.Rebar)
        Try
            If Not rebar.Name = "" Then
                combo.Text = rebar.Name
            Else
                combo.Text = ""
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub UpdateSlabReinfGeneral()
        ' All four bar combos are filled from the rebar list using the size standard of the first
        ' design section. The same section's ProjectInfo.Finish text is then copied to seven other
        ' labels.
        Dim sizeStandard As Integer = CountryLookup.DesignSections(0).SizeStandard
        SlabDesign.UploadARebarCBX(RTopComboBox, CountryLookup.Rebars(), sizeStandard)        'upper rebar in x direction
        SlabDesign.UploadARebarCBX(BottomXRebarCombo, CountryLookup.Rebars(), sizeStandard)        'lower rebar in x direction
        SlabDesign.UploadARebarCBX(TopRightComboBox, CountryLookup.Rebars(), sizeStandard)        'upper rebar in y direction
        SlabDesign.UploadARebarCBX(BottomRightRowComboBox, CountryLookup.Rebars(), sizeStandard)        'lower rebar in y direction
        CBottomLabel.Text = CountryLookup.DesignSections(0).ProjectInfo.Finish
        RBottomLabel.Text = CBottomLabel.Text
        BottomXLabel.Text = CBottomLabel.Text
        RBottomUnitLabel.Text = CBottomLabel.Text
        BottomYLabel.Text = CBottomLabel.Text
        RebarLabelD.Text = CBottomLabel.Text
        LeftLabel.Text = CBottomLabel.Text
        BottomLabel.Text = CBottomLabel.Text
    End Sub
    ''' <summary>
    ''' The error marker is cleared and the typed text is looked up as a bar; the bar's SteelArea is
    ''' copied onto the layer. If the lookup throws, the previous bar and area stay. The same
    ''' pattern is repeated in the three handlers below for the other layers.
    ''' </summary>
    Private Sub CBX_RTop_xx_Validated(sender As Object, e As EventArgs) Handles RTopComboBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim selectedText As String = sender.Text
        Try
            _footing.SlabDesignData.TopPrimary.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), selectedText)
            _footing.SlabDesignData.TopPrimary.SteelArea = (_footing.SlabDesignData.TopPrimary.Bar.SteelArea)
        Catch
        End Try
        ' Invalidate schedules a repaint so any drawing that uses the reinforcement shows the new
        ' bar.
        Me.Invalidate()
    End Sub
    Private Sub CBX_RTop_yy_Validated(sender As Object, e As EventArgs) Handles TopRightComboBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim selectedText As String = sender.Text
        Try
            ' This updates the top secondary layer's bar and copies that bar's SteelArea onto the
            ' layer.
            _footing.SlabDesignData.TopSecondary.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), selectedText)
            _footing.SlabDesignData.TopSecondary.SteelArea = (_footing.SlabDesignData.TopSecondary.Bar.SteelArea)
        Catch
        End Try
        Me.Invalidate()
    End Sub
    Private Sub CBX_RBOT_xx_Validated(sender As Object, e As EventArgs) Handles BottomXRebarCombo.Validated
        InputErrorProvider.SetError(sender, "")
        Dim selectedText As String = sender.Text
        Try
            ' This updates the bottom primary layer. Its CentreCoord, not its bar, decides whether
            ' regeneration loads default preferences.
            _footing.SlabDesignData.BottomPrimary.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), selectedText)
            _footing.SlabDesignData.BottomPrimary.SteelArea = (_footing.SlabDesignData.BottomPrimary.Bar.SteelArea)
        Catch
        End Try
        Me.Invalidate()
    End Sub
    Private Sub CBX_RBOT_yy_Validated(sender As Object, e As EventArgs) Handles BottomRightRowComboBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim selectedText As String = sender.Text
        Try
            ' This updates the bottom secondary layer's bar and copies its SteelArea, keeping the
            ' previous values if the lookup throws.
            _footing.SlabDesignData.BottomSecondary.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), selectedText)
            _footing.SlabDesignData.BottomSecondary.SteelArea = (_footing.SlabDesignData.BottomSecondary.Bar.SteelArea)
        Catch
        End Try
        Me.Invalidate()
    End Sub

End Class
