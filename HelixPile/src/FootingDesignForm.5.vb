Partial Friend Class FootingDesignForm
    Inherits Form

    ''' <summary>
    ''' A Control keypress sets HasChanges2, and the flag stays set until a paste runs and clears
    ''' it. Because of that, a later V keypress starts the paste even if Control was released in
    ''' between. Delete removes the selected point-load rows.
    ''' </summary>
    Private Sub DGV_pointloads_KeyDown(sender As Object, e As KeyEventArgs) Handles LoadsGrid.KeyDown
        If e.KeyCode = Keys.ControlKey Or e.KeyCode = Keys.Control Or e.KeyCode = Keys.LControlKey Or e.KeyCode = Keys.RControlKey Then  ' Ctrl+V
            HasChanges2 = True
        End If

        'if ctrl+v paste from clipboard
        If e.KeyCode = Keys.V And HasChanges2 Then
            pastePpointLoadsClipboard()
            Return
        End If

        If e.KeyCode = Keys.Delete Then
            deletePointLoads()
        End If

    End Sub

    ''' <summary>
    ''' Pasted tab-separated rows replace the existing point loads. New groups are appended first,
    ''' and the older ones are removed afterwards, so the grid and MyLoads stay in step throughout.
    ''' </summary>
    Private Sub pastePpointLoadsClipboard()
        HasChanges2 = False
        ' Clipboard text is split into lines on vbNewLine. Each line is then split on tabs, and
        ' only lines with exactly 19 fields become load groups.
        Dim text As String = Clipboard.GetText

        Dim fields As String() = Split(vbTab, vbNewLine)
        Dim lines As String() = Split(text, vbNewLine)

        'add pasted lines
        Dim vl As Integer
        ' This is the index of the last load that existed before the paste. The removal loop at
        ' the end uses it to delete only the old loads, which sit in front of the appended ones.
        Dim oldnumlines As Integer = _footing.MyLoads.Count - 1

        For Each item As String In lines

            fields = Split(item, vbTab)

            'add new load
            If fields.Length = 19 Then

                ' AddLoadGroup appends, so MyLoads.Last is the group being filled from this line.
                _footing.AddLoadGroup()


                _footing.MyLoads.Last.Name = (fields(0))
                _footing.MyLoads.Last.X = fields(1)
                _footing.MyLoads.Last.Y = fields(2)
                ' vl is the last stage index of the selected load case's design section.
                ' AddLoad(vl) sizes the load so that VAL(0) to VAL(vl) exist for the loop below.
                vl = CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages.Count - 1
                _footing.MyLoads.Last.AddLoad(vl)

                '-------------------------------
                'look below this is wrong b/c
                'u r trying fill ALL LC with the values u read for this stage
                'only for now this is the same since we store 1 load per LC
                '--------------------------------
                'add all load stages for all design stages
                For i As Integer = 0 To vl
                    'add load stages for that design stage
                    _footing.MyLoads.Last.MyLoads(0).VAL(i).FX = fields(3)
                    _footing.MyLoads.Last.MyLoads(0).VAL(i).FY = fields(15)
                    _footing.MyLoads.Last.MyLoads(0).VAL(i).FZ = fields(16)
                    _footing.MyLoads.Last.MyLoads(0).VAL(i).Mxx = fields(17)
                    _footing.MyLoads.Last.MyLoads(0).VAL(i).Myy = fields(18)
                Next

                'add grid row
                LoadsGrid.Rows.Add()
                ' The grid row was just added, so grid row lastIndex and MyLoads(lastIndex) are
                ' the same load.
                Dim lastIndex As Integer = _footing.MyLoads.Count - 1
                UpdateLoadGroupGridRow(_footing.MyLoads(lastIndex), LoadsGrid, lastIndex)
            ElseIf item <> "" Then
                MsgBox("Incorrect point load format" & vbCrLf &
                   "Please try pasting from a file", MsgBoxStyle.Exclamation)
                Return
            End If
        Next

        ' Old loads are removed from the highest index down so the lower indices still point at
        ' the same rows. For example, with 2 old loads and 3 pasted rows, indices 1 and then 0 are
        ' removed, which leaves the 3 pasted loads at 0 to 2.
        For n As Integer = oldnumlines To 0 Step -1
            LoadsGrid.Rows.RemoveAt(n)
            _footing.MyLoads.RemoveAt(n)
        Next
    End Sub
    ''' <summary>
    ''' Removes the selected rows from both LoadsGrid and _footing.MyLoads. This relies on grid row
    ''' i always showing MyLoads(i).
    ''' </summary>
    Public Sub deletePointLoads()
        'delete selected rows
        If Me.LoadsGrid.SelectedRows.Count < 1 Then
            MsgBox("Select row(s)!", MsgBoxStyle.Exclamation)
            Return
        End If

        Dim n As New List(Of Integer)
        ' Get the rows in descended order
        For I As Integer = 0 To LoadsGrid.SelectedRows.Count - 1
            n.Add(Me.LoadsGrid.SelectedRows(I).Index)
        Next
        ' Indices are sorted in descending order so that each RemoveAt leaves the remaining lower
        ' indices valid. For example, selected rows 1 and 3 are removed as 3 and then 1.
        n = (From jj In n Order By jj Descending Select jj).ToList
        ' Delete each row.

        For i As Integer = 0 To n.Count - 1
            Me.LoadsGrid.Rows.RemoveAt(n(i))
            Me._footing.MyLoads.RemoveAt(n(i))
        Next


    End Sub


    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

    Private Sub BTN_ADD_PILE_Click(sender As Object, e As EventArgs) Handles AddPileButton.Click
        Dim i As Integer
        ' AddPile appends the new pile to _footing.Piles. The new grid row is then filled from the
        ' last pile, which keeps row i paired with Piles(i).
        _footing.AddPile(CountryLookup.DesignSections(SectionIndex), CountryLookup.Project3D)
        PilesGrid.Rows.Add()
        i = _footing.Piles.Count - 1
        UpdatePileGridRow(_footing.Piles(i), Me.PilesGrid, i)
        ' The detail panel and auto-size option are shown once at least one pile exists.
        DetailPanel.Visible = True
        AutoSizeCheckBox.Visible = True
    End Sub

    Private Sub CHK_Treat_As_PointLoad_CheckedChanged(sender As Object, e As EventArgs) Handles TreatAsPointLoadCheckBox.CheckedChanged
        Me.SettingsGroupBox.Visible = TreatAsPointLoadCheckBox.Checked

    End Sub

    ''' <summary>
    ''' Only column 5 reacts. It opens the helical pile dialog for that row's pile and refreshes the
    ''' row if the dialog returns values. Any exception is swallowed, including the one raised when
    ''' a header cell gives RowIndex -1.
    ''' </summary>
    Private Sub DGV_PILES_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles PilesGrid.CellContentClick

        Dim r As Integer = e.RowIndex
        ' optimize_for is never assigned, so the dialog always receives the Boolean default False.
        Dim optimize_for As Boolean
        Dim c As Integer = e.ColumnIndex

        Select Case c
            Case 0
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
                Try
                    With Me._footing.Piles(r)
                        Dim fh As New HelixPile.FRM_HelicalPileSupport(.Element.MyPile, 0, optimize_for, UnitConversions.SelectedLoadCase, .Element.MyRes)
                        If fh.GetValues Then
                            UpdatePileGridRow(Me._footing.Piles(r), Me.PilesGrid, r)
                        End If
                    End With

                Catch ex As Exception
                End Try

        End Select

    End Sub

    ''' <summary>
    ''' Upadates selected cell with value after editing and hit enter or hit enter for checkbox
    ''' </summary>
    Private Sub DGV_PILES_CellContentValidated(sender As Object, e As DataGridViewCellEventArgs) Handles PilesGrid.CellValidated
        Dim r As Integer = e.RowIndex
        ' The embedment and header-plate columns are found by IndexOf at run time rather than by
        ' fixed numbers. They are used as Select Case values after the fixed cases, so if one of
        ' them ever equals 0 to 3 or 15 to 19, the fixed case wins.
        Dim Index_EmbedmentIntoCap As Integer = Me.PilesGrid.Columns.IndexOf(Me.EmbedmentColumn)
        Dim Index_PileUsedHeaderPlate As Integer = Me.PilesGrid.Columns.IndexOf(Me.StripSelectColumn)
        Dim Index_PileHeaderPlateB As Integer = Me.PilesGrid.Columns.IndexOf(Me.PlateBColumn)
        Dim Index_PileHeaderPlateT As Integer = Me.PilesGrid.Columns.IndexOf(Me.PlateTColumn)

        Dim c As Integer = e.ColumnIndex
        ' Cell values are Object and are converted implicitly on assignment. A non-numeric length
        ' would throw here, because this handler has no Try.
        Dim xx As Double

        Select Case c
            Case 0 'name
                _footing.Piles(r).Element.MyPile.Name = PilesGrid.Item(0, r).Value
            Case 1 ' x
                _footing.Piles(r).localX = PilesGrid.Item(1, r).Value
            Case 2 'y
                _footing.Piles(r).localY = PilesGrid.Item(2, r).Value
            Case 3 'length
                xx = PilesGrid.Item(3, r).Value
                ' Length is not stored directly. UpdatePileLength spreads it into Lfix and the
                ' pile's sections.
                Me.UpdatePileLength(_footing.Piles(r), xx)
            Case 15 'rotation
                _footing.Piles(r).localROT = PilesGrid.Item(15, r).Value
            Case 16
                'intensity dont change
            Case 17 'MX
                _footing.Piles(r).PyGroup.FourthFactor = PilesGrid.Item(17, r).Value
            Case 18 'My
                _footing.Piles(r).PyGroup.FifthFactor = PilesGrid.Item(18, r).Value
            Case 19 'Mz
                _footing.Piles(r).PyGroup.SixthFactor = PilesGrid.Item(19, r).Value
            Case Index_EmbedmentIntoCap
                Try
                    ' If the cell value cannot be converted, the embedment falls back to 0.2.
                    _footing.Piles(r).EmbedmentIntoCap = PilesGrid.Item(Index_EmbedmentIntoCap, r).Value
                Catch ex As Exception
                    _footing.Piles(r).EmbedmentIntoCap = 0.2
                End Try
            Case Index_PileUsedHeaderPlate
                _footing.Piles(r).UseHeaderPlate = PilesGrid.Item(Index_PileUsedHeaderPlate, r).Value
            Case Index_PileHeaderPlateB
                _footing.Piles(r).PlateB = PilesGrid.Item(Index_PileHeaderPlateB, r).Value
            Case Index_PileHeaderPlateT
                _footing.Piles(r).PlateT = PilesGrid.Item(Index_PileHeaderPlateT, r).Value

        End Select
    End Sub


    ''' <summary>
    ''' The entered value is total length, so Lfix becomes length minus Lfree. With one section,
    ''' that section's end Lf becomes the full length. With several sections, only the last
    ''' section's Lf changes, by the new MyPile.Lfix minus the Element.Lfix value read before the
    ''' change. In both cases dL is recomputed as Lf minus Li. For example, with Lfree 1 and length
    ''' 10, Lfix becomes 9; a single section starting at Li 0 gets Lf 10 and dL 10.
    ''' </summary>
    Private Sub UpdatePileLength(ByRef pile As FootingModule.FootingPile, ByRef length As Double)
        Dim lold As Double

        lold = pile.Element.Lfix
        pile.Element.MyPile.Lfix = length - pile.Element.MyPile.Lfree
        If pile.Element.MyPile.Li.Count = 1 Then
            pile.Element.MyPile.Li(0).Lf = length
            pile.Element.MyPile.Li(0).dL = pile.Element.MyPile.Li(0).Lf - pile.Element.MyPile.Li(0).Li
        Else
            Dim i As Integer = pile.Element.MyPile.Li.Count - 1
            pile.Element.MyPile.Li(i).Lf += (pile.Element.MyPile.Lfix - lold)
            pile.Element.MyPile.Li(i).dL = pile.Element.MyPile.Li(i).Lf - pile.Element.MyPile.Li(i).Li
        End If
    End Sub

    ''' <summary>
    ''' All six shape toggles share this handler. The late-bound sender's Tag carries the
    ''' Footing.Shape code, and its images and text are copied onto the split button so that it
    ''' shows the chosen shape.
    ''' </summary>
    Private Sub TOG_SHAPE_RECT_CLICK(sender As Object, e As EventArgs) _
    Handles ShapeRectToggle1.Click, ShapeRectToggle2.Click,
    ShapeRectToggle3.Click, ShapeRectToggle4.Click,
    ShapeRectToggle5.Click, ShapeRectToggle6.Click

        _footing.Shape = sender.tag
        Me.SplitButton.DefaultLargeImage = sender.DefaultLargeImage
        Me.SplitButton.DefaultSmallImage = sender.DefaultSmallImage
        ' UpdateMyDims runs after Shape is stored so it works from the new code.
        UpdateMyDims(_footing.Shape)
        Me.SplitButton.Text = sender.Text
        Me.Refresh()

    End Sub
    ''' <summary>
    ''' Maps a stored shape code back to its toggle and copies that toggle's images onto the split
    ''' button. A code outside ShapeTypes leaves Pic as Nothing, and the late-bound image access
    ''' then throws.
    ''' </summary>
    Private Sub UpdateShapeImg(ByRef shape As Integer)
        Dim Pic

        Select Case shape
            Case ShapeTypes.CyclicPolygon
                Pic = Me.ShapeRectToggle6
            Case ShapeTypes.MultiRect
                Pic = Me.ShapeRectToggle5
            Case ShapeTypes.Polygon
                Pic = Me.ShapeRectToggle3
            Case ShapeTypes.Rect
                Pic = Me.ShapeRectToggle1
            Case ShapeTypes.Ellips
                Pic = Me.ShapeRectToggle2
            Case ShapeTypes.IShape
                Pic = Me.ShapeRectToggle4
        End Select

        'have to redo it to refresh image 

        Me.SplitButton.DefaultLargeImage = Pic.DefaultLargeImage
        Me.SplitButton.DefaultSmallImage = Pic.DefaultSmallImage

    End Sub


    Private Sub BTN_EDIT_USER_PTS_Click(sender As Object, e As EventArgs) Handles EditUserPointsButton.Click
        ' Creating the editor with the footing's UserPerimeter is all this handler does.
        Dim y As New HelixPile.FRM_EditSurfaceLine(Me._footing.UserPerimeter)
    End Sub
    ''' <summary>
    ''' The selected index is stored as the footing's LoadType, and UpdateLoadingOpts then shows or
    ''' hides the matching parts of the form.
    ''' </summary>
    Private Sub CBX_LoadingType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LoadingTypeComboBox.SelectedIndexChanged
        _footing.LoadType = Me.LoadingTypeComboBox.SelectedIndex
        With LoadingTypeComboBox
            UpdateLoadingOpts(.SelectedIndex)
        End With

    End Sub

    Public Sub Form_loading(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub
    Public Sub Form_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
    End Sub

    ''' <summary>
    ''' Initializes pile grid
    ''' </summary>
    Private Sub UpdatePileGrid(ByRef footingData As FootingModule.Footing, ByRef grid As DataGridView)
        ' The grid is rebuilt from scratch, so after this, row i always shows Piles(i).
        grid.Rows.Clear()
        If footingData.Piles.Count = 0 Then Return

        Dim i As Integer
        For i = 0 To footingData.Piles.Count - 1
            grid.Rows.Add()
            UpdatePileGridRow(footingData.Piles(i), grid, i)
        Next

        ' This is reached only when there is at least one pile. With no piles, the panel's
        ' visibility is left as it was.
        Me.DetailPanel.Visible = True
        Me.AutoSizeCheckBox.Visible = True

    End Sub
    ''' <summary>
    ''' Fills one grid row from a pile. Columns 4 to 14 are not written here. Columns 20 to 23 must
    ''' stay where the IndexOf lookups in the CellValidated handler find the same columns.
    ''' </summary>
    Private Sub UpdatePileGridRow(ByRef pile As FootingModule.FootingPile, ByRef grid As DataGridView, ByRef row As Integer)
        grid(0, row).Value = pile.Element.MyPile.Name
        grid(1, row).Value = pile.localX
        grid(2, row).Value = pile.localY
        grid(3, row).Value = pile.Element.MyPile.GetLength
        grid(15, row).Value = pile.localROT
        ' The intensity column is always shown blank, and its edits are ignored on validation.
        grid(16, row).Value = ""
        grid(17, row).Value = pile.PyGroup.FourthFactor
        grid(18, row).Value = pile.PyGroup.FifthFactor
        grid(19, row).Value = pile.PyGroup.SixthFactor

        ' An embedment below this is shown as 0.
        Dim toolerance As Double = 0.000001
        If pile.EmbedmentIntoCap < toolerance Then
            grid(20, row).Value = "0"
        Else
            grid(20, row).Value = pile.EmbedmentIntoCap
        End If

        grid(21, row).Value = pile.UseHeaderPlate
        grid(22, row).Value = pile.PlateB
        grid(23, row).Value = pile.PlateT

    End Sub

    ''' <summary>
    ''' Load type 1 is treated as a raft: the pile detail panel is hidden and the loads tab is
    ''' shown. Type 0 and any other value are treated as a pile foundation, which shows the panel
    ''' and removes the tab.
    ''' </summary>
    Private Sub UpdateLoadingOpts(ByRef loadType As Integer)
        Dim is_pile_fnd As Boolean = True
        Dim is_raft_fnd As Boolean = False

        'AXIALLOADING TAB
        Select Case loadType
            Case 0
            Case 1
                is_pile_fnd = False
                is_raft_fnd = True
        End Select

        DetailPanel.Visible = is_pile_fnd

        If is_raft_fnd Then
            ' The Contains checks stop the tab being added twice or removed when it is absent.
            If Not MainTabControl.TabPages.Contains(LoadsTab) Then MainTabControl.TabPages.Add(LoadsTab)
        Else
            If MainTabControl.TabPages.Contains(LoadsTab) Then MainTabControl.TabPages.Remove(LoadsTab)
        End If
    End Sub

    Private Sub UpdateLoadGroupGrid(ByRef footingData As FootingModule.Footing, ByRef grid As DataGridView)

        ' Rebuilds the point-load grid so that row i shows MyLoads(i). Every row-level handler
        ' depends on that pairing.
        grid.Rows.Clear()
        If footingData.MyLoads.Count = 0 Then Return

        Dim i As Integer
        For i = 0 To footingData.MyLoads.Count - 1
            grid.Rows.Add()
            UpdateLoadGroupGridRow(footingData.MyLoads(i), grid, i)
        Next

    End Sub
    Private Sub UpdateLoadGroupGridRow(ByRef group As Loads.LoadGroup, ByRef grid As DataGridView, ByRef row As Integer)
        ' An unnamed group gets a default name built from its row, for example "PointLoad_2" for
        ' row 2. The name is written back to the group, not only shown in the grid.
        If group.Name = "" Then
            group.Name = "PointLoad_" & row
        End If
        grid(0, row).Value = group.Name
        grid(1, row).Value = group.X
        grid(2, row).Value = group.Y
        ' Column 3 holds the caption of the edit button, which opens the load-group editor when
        ' clicked.
        grid(3, row).Value = "Edit loadings"

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Adds an empty load group plus its grid row, filled at the last index so the lists stay
        ' parallel.
        _footing.AddLoadGroup()
        Me.LoadsGrid.Rows.Add()
        Dim n As Integer = _footing.MyLoads.Count - 1
        UpdateLoadGroupGridRow(_footing.MyLoads(n), Me.LoadsGrid, n)
    End Sub

    Private Sub CBX_LateralPY_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LateralPyComboBox.SelectedIndexChanged

        ' The strip depth and bar columns are shown only for lateral option 2. Indices outside 0
        ' to 3 leave them as they are.
        Select Case LateralPyComboBox.SelectedIndex
            Case 0, 1, 3
                StripDepthColumn.Visible = False
                StripBarColumn.Visible = False
            Case 2
                StripDepthColumn.Visible = True
                StripBarColumn.Visible = True
        End Select

    End Sub

    Private Sub CBX_AxialPfactors_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AxialPFactorsComboBox.SelectedIndexChanged
        ' The spacing column is made visible first and hidden again only for option 2, so every
        ' other index leaves it visible.
        StripSpacingColumn.Visible = True
        Select Case AxialPFactorsComboBox.SelectedIndex
            Case 0
                'LB
            Case 1
                'LS
            Case 2
                StripSpacingColumn.Visible = False
        End Select
    End Sub


    ''' <summary>
    ''' Rebuilds the area-load grid so that row i shows MyAreaLoads(i).
    ''' </summary>
    Private Sub UpdateAreaLoadGroupGrid(ByRef footingData As FootingModule.Footing, ByRef grid As DataGridView)

        grid.Rows.Clear()
        If footingData.MyAreaLoads.Count = 0 Then Return

        Dim i As Integer
        For i = 0 To footingData.MyAreaLoads.Count - 1
            grid.Rows.Add()
            UpdateAreaLoadGroupGridRow(footingData.MyAreaLoads(i), grid, i)
        Next

    End Sub
    Private Sub UpdateAreaLoadGroupGridRow(ByRef load As AreaLoads.AreaLoad, ByRef grid As DataGridView, ByRef row As Integer)
        ' An unnamed area load is given a default name built from its row, for example
        ' "AreaLoad_0", and the name is stored on the load.
        If load.Name = "" Then load.Name = "AreaLoad_" & row
        grid(0, row).Value = load.Name
        grid(1, row).Value = "Edit loadings"
    End Sub

    Private Sub DGV_AreaLoads_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles AreaLoadsGrid.CellContentClick

        Dim r As Integer = e.RowIndex
        Dim c As Integer = e.ColumnIndex

        Select Case c
            Case 0 'name
            ' The editor changes the area load in place. Only the name cell is refreshed, and only
            ' when GetVals reports that the user accepted.
            Case 1 'edit

                Try

                    Dim fh As New HelixPile.FRM_AreaLoad(Me._footing.MyAreaLoads(r), _formIndex)
                    If fh.GetVals Then
                        AreaLoadsGrid(0, r).Value = Me._footing.MyAreaLoads(r).Name
                    End If
                Catch ex As Exception

                End Try

        End Select
    End Sub
    Private Sub DGV_AreaLoads_CellContentValidated(sender As Object, e As DataGridViewCellEventArgs) Handles AreaLoadsGrid.CellValidated
        Dim r As Integer = e.RowIndex
        Dim c As Integer = e.ColumnIndex

        Select Case c
            Case 0
                Me._footing.MyAreaLoads(r).Name = AreaLoadsGrid(0, r).Value
        End Select

    End Sub
    Private Sub DVG_AREALOADS_UserDeletedRow(sender As Object, e As DataGridViewRowEventArgs) Handles AreaLoadsGrid.UserDeletedRow

    End Sub
    ''' <summary>
    ''' This runs before the grid removes the row, and the matching MyAreaLoads entry is removed at
    ''' the current row's index. e.Cancel is left unset, so the grid then deletes its row as well.
    ''' Failures are ignored.
    ''' </summary>
    Private Sub DVG_AREALOADS_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles AreaLoadsGrid.UserDeletingRow
        Try
            Dim i As Integer = Me.AreaLoadsGrid.CurrentRow.Index
            Me._footing.MyAreaLoads.RemoveAt(i)
        Catch ex As Exception

        End Try
        Me.Refresh()
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles AreaLoadsButton.Click
        ' The new area load is sized by nStages and added to the footing only if the editor
        ' confirms. The whole grid is then rebuilt rather than a single row being appended.
        Dim al As New AreaLoads.AreaLoad(nStages)
        Dim jg As New HelixPile.FRM_AreaLoad(al, _formIndex)
        If jg.GetVals Then
            Me._footing.MyAreaLoads.Add(al)
            UpdateAreaLoadGroupGrid(Me._footing, Me.AreaLoadsGrid)
        End If
    End Sub
    Private Sub CHK_TreatAsPileRaft_CheckedChanged(sender As Object, e As EventArgs) Handles TreatAsPileRaftCheckBox.CheckedChanged
        ' The three pile-raft combos are shown only while the checkbox is ticked.
        PileMethodsCombo.Visible = TreatAsPileRaftCheckBox.Checked
        TypeComboBox.Visible = TreatAsPileRaftCheckBox.Checked
        SelectionComboBox.Visible = TreatAsPileRaftCheckBox.Checked
    End Sub
    Private Sub DGV_LOADGROUPS_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles LoadsGrid.CellContentClick
        ' any_rslts is always False when passed to the load-group editor.
        Dim any_rslts As Boolean = False
        Dim r As Integer = e.RowIndex
        Dim c As Integer = e.ColumnIndex

        Select Case c
            Case 3 'edit

                Try
                    ' The editor works on MyLoads(r) directly. The grid row is not refreshed
                    ' afterwards, and exceptions are swallowed.
                    Dim ff As New HelixPile.FRM_LoadGroup(Me._footing.MyLoads(r), _formIndex, any_rslts)
                Catch ex As Exception
                End Try
        End Select
    End Sub

    Private Sub DGV_LOADGROUPS_CellContentValidated(sender As Object, e As DataGridViewCellEventArgs) Handles LoadsGrid.CellValidated
        Dim r As Integer = e.RowIndex
        Dim c As Integer = e.ColumnIndex

        Select Case c
            Case 0
                Me._footing.MyLoads(r).Name = LoadsGrid(0, r).Value
            Case 1
                Me._footing.MyLoads(r).X = LoadsGrid(1, r).Value
            Case 2
                Me._footing.MyLoads(r).Y = LoadsGrid(2, r).Value
            ' Column 3 holds the edit button, so its validation changes nothing.
            Case 3
                'do nothing cause value is not editable
        End Select

    End Sub


    ' Footing.Shape codes by the toggle that shows them (the same toggles the footing loader presses).
    Private Enum ShapeTypes As Integer
        CyclicPolygon = 0
        MultiRect = 1
        IShape = 2
        Polygon = 3
        Ellips = 4
        Rect = 5
    End Enum
End Class
