Imports HelixPile.mathUtility
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

Partial Public Class FRM_Reports
    Inherits Form

    Dim OptionIncludeWallElementsB As Boolean = True

    Dim initialized As Boolean = False

    ''' <summary>
    ''' Starts a copy drag of the tree node under the pointer. DoDragDrop does not return until the
    ''' drag ends, so templateView_DragDrop has already run by the time the selection is reapplied
    ''' to the node. A press on empty tree space starts no drag.
    ''' </summary>
    Private Sub reportTree_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ReportTree.MouseDown
        Dim hoverNode As TreeNode = ReportTree.GetNodeAt(e.X, e.Y)
        If Not hoverNode Is Nothing Then
            ' _selectedNode passes the node to the drop handler, which clears it after inserting
            ' the node's leaves.
            _selectedNode = hoverNode
            ReportTree.SelectedNode = hoverNode
            ReportTree.DoDragDrop(_selectedNode, DragDropEffects.Copy)
            ReportTree.SelectedNode = hoverNode
        End If
    End Sub

    ''' <summary>
    ''' Accepts the drag only while a tree node is pending; otherwise the effect stays at its
    ''' default and the list refuses the drop.
    ''' </summary>
    Private Sub templateView_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles SectionListBox.DragEnter
        If Not _selectedNode Is Nothing Then e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' Tracks the list row under the pointer so the drop knows where to insert. Below the last row,
    ''' IndexFromPoint gives -1, which clears the selection here and later makes the drop append.
    ''' </summary>
    Private Sub templateView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles SectionListBox.DragOver
        ' Drag events report screen coordinates in e.X/e.Y, hence the conversion with
        ' PointToClient before the hit test.
        _lastIndex = SectionListBox.IndexFromPoint(SectionListBox.PointToClient(New Point(e.X, e.Y)))
        SectionListBox.SelectedIndex = _lastIndex
    End Sub

    ''' <summary>
    ''' Insertion row left by the last DragOver; -1, or a value not below the row count, means the
    ''' leaves are appended.
    ''' </summary>
    Private _lastIndex As Integer = -1

    ''' <summary>
    ''' Inserts every leaf of the dragged node into the section list, then rebuilds
    ''' template.sections from the rows so the template keeps the on-screen order.
    ''' </summary>
    Private Sub templateView_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles SectionListBox.DragDrop

        If Not _selectedNode Is Nothing Then
            Dim leaves() As ListElement = getNodeLeaves(_selectedNode)
            Dim i, imin As Integer
            ' Example: three rows, pointer over row 1, a node with two leaves. The leaves land at
            ' rows 1 and 2 and the old row 1 moves to row 3. VB arrays start at 0, so _lastIndex +
            ' i counts up from _lastIndex and the leaves keep their order.
            If _lastIndex < SectionListBox.Items.Count And _lastIndex >= 0 Then
                imin = leaves.GetLowerBound(0)
                For i = imin To leaves.GetUpperBound(0)
                    SectionListBox.Items.Insert(_lastIndex + i, leaves(i))
                Next
            Else
                imin = leaves.GetLowerBound(0)
                For i = imin To leaves.GetUpperBound(0)
                    SectionListBox.Items.Add(leaves(i))
                Next
            End If
            ' Leaves the last inserted leaf selected. This needs getNodeLeaves to have returned at
            ' least one element, because an empty array makes this index -1.
            SectionListBox.SelectedItem = leaves(leaves.GetUpperBound(0))
            _selectedNode = Nothing

            ' template.sections is cleared and refilled from the rows after every change, so its
            ' order matches the list. Each ListElement.item is a section id and is cast to Integer
            ' here.
            template.sections.clear()
            For Each el As ListElement In SectionListBox.Items
                template.sections.addSection(CType(el.item, Integer))
            Next
        End If
    End Sub

    ''' <summary>
    ''' _isUpdating marks the right-button reorder mode. _pageIndex is the row where the held
    ''' element was last placed. _detailFlag is raised while the mouse moves in that mode and
    ''' lowered on release.
    ''' </summary>
    Dim _isUpdating As Boolean = False
    Dim _pageIndex As Integer = -1
    Dim _detailFlag As Boolean = False

    ''' <summary>
    ''' A right press on a row starts reorder mode for that row's element. On empty space
    ''' IndexFromPoint returns -1, Items.Item(-1) throws, and the catch leaves no element, so no
    ''' mode starts.
    ''' </summary>
    Private Sub templateView_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles SectionListBox.MouseDown
        Try
            _currentElement = SectionListBox.Items.Item(SectionListBox.IndexFromPoint(e.X, e.Y))
        Catch ex As Exception
            _currentElement = Nothing
        End Try
        If Not _currentElement Is Nothing Then
            If e.Button = MouseButtons.Right Then
                _isUpdating = True
                SectionListBox.Cursor = Cursors.Hand
            End If
        End If
    End Sub

    ''' <summary>
    ''' In reorder mode, the held element moves each time the pointer enters a different row; over
    ''' empty space it goes to the end. Comparing with _pageIndex avoids re-inserting on every move
    ''' within the same row.
    ''' </summary>
    Private Sub templateView_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles SectionListBox.MouseMove
        If _isUpdating Then
            _detailFlag = True
            Dim index As Integer = -1
            Try
                index = SectionListBox.IndexFromPoint(e.X, e.Y)
            Catch ex As Exception

            End Try
            ' Example: rows A B C D with A held, pointer moves to row 2. Removing A gives B C D,
            ' and inserting at 2 gives B C A D, so A ends after the two rows that were below it.
            If index <> _pageIndex Then
                SectionListBox.Items.Remove(_currentElement)
                If index = -1 Then
                    SectionListBox.Items.Add(_currentElement)
                Else
                    SectionListBox.Items.Insert(index, _currentElement)
                End If

                _pageIndex = index
            End If
        End If
    End Sub

    ''' <summary>
    ''' A right release ends reorder mode. The template's section order is resynchronised on release
    ''' of any button, so a plain left click also rebuilds it.
    ''' </summary>
    Private Sub templateView_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles SectionListBox.MouseUp
        If e.Button = MouseButtons.Right Then
            _isUpdating = False
            _currentElement = Nothing
            SectionListBox.Cursor = Cursors.Arrow
            _detailFlag = False
        End If

        template.sections.clear()
        For Each el As ListElement In SectionListBox.Items
            template.sections.addSection(CType(el.item, Integer))
        Next


    End Sub

    ''' <summary>
    ''' Deletes every selected row. The selection flags are copied first because removing rows
    ''' shifts indices, and rows are removed from the last index down so each pending index still
    ''' names its original row. Example: in four rows with 1 and 3 selected, row 3 goes first, then
    ''' row 1. An empty list gives an empty flag array and the loop is skipped.
    ''' </summary>
    Private Sub removeSelectedSections()
        Dim UBnd As Integer = SectionListBox.Items.Count - 1
        Dim selected(UBnd) As Boolean
        For i = 0 To UBnd
            selected(i) = SectionListBox.GetSelected(i)
        Next

        ' BeginUpdate/EndUpdate suspend repainting while the rows are removed.
        SectionListBox.BeginUpdate()
        Do While UBnd >= 0
            If selected(UBnd) Then
                SectionListBox.Items.RemoveAt(UBnd)
            End If
            UBnd -= 1
        Loop
        SectionListBox.EndUpdate()

        ' Refills template.sections in the list's remaining order.
        template.sections.clear()
        For Each el As ListElement In SectionListBox.Items
            template.sections.addSection(CType(el.item, Integer))
        Next

        SectionListBox.ClearSelected()
    End Sub

    ''' <summary>
    ''' The Delete key removes the selected rows, the same as EraseButton.
    ''' </summary>
    Private Sub templateView_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SectionListBox.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Delete Then
            removeSelectedSections()
        End If

    End Sub

    ''' <summary>
    ''' Removes only the single SelectedItem, then keeps a selection near it: the row that moved
    ''' into its place, else the new last row, else none. Example: with three rows and row 2
    ''' removed, 2 is not below the new count of 2, so row 1 is selected.
    ''' </summary>
    Private Sub btDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteTemplateButton.Click
        If Not SectionListBox.SelectedItem Is Nothing Then
            Dim sel As Integer = SectionListBox.SelectedIndex
            Dim item As Object = SectionListBox.SelectedItem
            SectionListBox.Items.Remove(item)
            If sel < SectionListBox.Items.Count Then
                SectionListBox.SelectedIndex = sel
            ElseIf (sel - 1 >= 0 And sel - 1 < SectionListBox.Items.Count) Then
                SectionListBox.SelectedIndex = sel - 1
            Else
                SectionListBox.SelectedIndex = -1
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shows the one settings panel that matches the chosen report section. initializeForm stacks
    ''' all five panels at StageGroup's position, so this swaps them in place. Any tag not listed
    ''' here shows the stage panel.
    ''' </summary>
    Private Sub reportTree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles ReportTree.AfterSelect
        Dim tag As Object = e.Node.Tag

        ' tag is typed Object, so these comparisons with the section constants are late-bound.
        If tag = SECN_MOMENT_TABLES Then
            StageGroup.Hide()
            GraphGroup.Hide()
            TemplateGroup.Show()
            OptionsGroupBox.Hide()
            DetailsGroupBox.Hide()
        ElseIf tag = SECN_WATER_HEAD_GRID Then
            StageGroup.Hide()
            GraphGroup.Show()
            TemplateGroup.Hide()
            OptionsGroupBox.Hide()
            DetailsGroupBox.Hide()
        ElseIf tag = SECN_WALEBEAM_RESULTS Then
            StageGroup.Hide()
            GraphGroup.Hide()
            TemplateGroup.Hide()
            OptionsGroupBox.Show()
            DetailsGroupBox.Hide()
        ElseIf tag = SECN_TIEBACKS Then
            StageGroup.Hide()
            GraphGroup.Hide()
            TemplateGroup.Hide()
            OptionsGroupBox.Hide()
            DetailsGroupBox.Show()
        Else
            StageGroup.Show()
            GraphGroup.Hide()
            TemplateGroup.Hide()
            OptionsGroupBox.Hide()
            DetailsGroupBox.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Button alternative to dragging: it starts the same drag from the selected tree node. It then
    ''' inserts the leaves itself only if _selectedNode is still set, meaning no drop consumed it.
    ''' Exceptions are swallowed, so a failed insert leaves the list as far as it got.
    ''' </summary>
    Private Sub BTN_Drag_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DragButton.Click
        Try
            Dim sourceNode As TreeNode = ReportTree.SelectedNode
            If Not sourceNode Is Nothing Then
                _selectedNode = sourceNode
                ReportTree.SelectedNode = sourceNode
                ReportTree.DoDragDrop(_selectedNode, DragDropEffects.Copy)
                ReportTree.SelectedNode = sourceNode
            End If

            If Not _selectedNode Is Nothing Then
                Dim leaves() As ListElement = getNodeLeaves(_selectedNode)
                Dim i, imin As Integer
                ' Same insertion as templateView_DragDrop, using whatever _lastIndex the last
                ' DragOver left.
                If _lastIndex < SectionListBox.Items.Count And _lastIndex >= 0 Then
                    imin = leaves.GetLowerBound(0)
                    For i = imin To leaves.GetUpperBound(0)
                        SectionListBox.Items.Insert(_lastIndex + i, leaves(i))
                    Next
                Else
                    imin = leaves.GetLowerBound(0)
                    For i = imin To leaves.GetUpperBound(0)
                        SectionListBox.Items.Add(leaves(i))
                    Next
                End If
                SectionListBox.SelectedItem = leaves(leaves.GetUpperBound(0))
                _selectedNode = Nothing

                template.sections.clear()
                For Each el As ListElement In SectionListBox.Items
                    template.sections.addSection(CType(el.item, Integer))
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies a model tree check onto the matching include flag. Stage -1 marks a design-section
    ''' node; any other value is a stage inside that section. A missing or non-ModelElement tag
    ''' throws and the change is ignored.
    ''' </summary>
    Private Sub modelTree_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles modelTree.AfterCheck
        Try
            Dim md As ModelElement = e.Node.Tag
            Dim i As Integer = md.designSection
            Dim j As Integer = md.stage
            If j = -1 Then
                CountryLookup.DesignSections(i).IncludeInReport = e.Node.Checked
            Else
                CountryLookup.DesignSections(i).Stages(j).IncludeInReport = e.Node.Checked
            End If
        Catch ex As Exception

        End Try
    End Sub

    '###################################################################################################################
    Public Sub initializeForm(Optional ByRef PARDIR As String = "")

        ' Stacks the four other panels on StageGroup so reportTree_AfterSelect can swap them
        ' without moving anything.
        TemplateGroup.Top = StageGroup.Top
        TemplateGroup.Left = StageGroup.Left

        GraphGroup.Top = StageGroup.Top
        GraphGroup.Left = StageGroup.Left

        OptionsGroupBox.Top = StageGroup.Top
        OptionsGroupBox.Left = StageGroup.Left

        DetailsGroupBox.Top = StageGroup.Top
        DetailsGroupBox.Left = StageGroup.Left

        ' Both branches build the report XML path as a directory plus REPORT_XML_DIR, the project
        ' name and REPORT_XML_FILE_NAME; they differ only in the base directory.
        If Not ModMain.VersionDemo Then
            Dim dir As String = System.Windows.Forms.Application.StartupPath

            Try
                ' Trims the last folder from the startup path but keeps its backslash, e.g.
                ' "X:\a\b" becomes "X:\a\". A path whose only backslash is at index 0 is left
                ' unchanged.
                Dim n As Integer = dir.LastIndexOf("\")
                If n > 0 Then
                    dir = dir.Remove(n + 1)
                End If

            Catch e As Exception
            End Try

            Dim s As String = dir + REPORT_XML_DIR + CURRENT_PROJECT.name + REPORT_XML_FILE_NAME

            populateStrings(s)
        Else
            Dim dir As String = System.Windows.Forms.Application.StartupPath
            Dim s As String = PROJECT_DIR + REPORT_XML_DIR + CURRENT_PROJECT.name + REPORT_XML_FILE_NAME

            populateStrings(s)
        End If

        ' The model tree, the report tree and the stage curve list are filled only after the
        ' strings have been loaded.
        populateModelTree()
        populateReportTree()
        populateStageCurves()
    End Sub

    ''' <summary>
    ''' Builds and localises the controls, then passes the form, document and node to
    ''' AddControlFormToXml. It skips ReportModule.initlialize, initializeForm and applyTemplate, so
    ''' no tree or template is loaded by this path.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        MyBase.new()
        InitializeComponent()
        InitFormLocale()

        AddControlFormToXml(Me, xDoc, node)

    End Sub
    Public Sub New()
        MyBase.new()

        ' ReportModule is initialised before any control exists. initializeForm runs after
        ' InitializeComponent because it positions and fills those controls.
        ReportModule.initlialize()

        InitializeComponent()

        Dim PARDIR As String = ""

        initializeForm(PARDIR)

        InitFormLocale()

        If LogoImage IsNot Nothing Then
            ' Displays a new bitmap built from LogoImage's GDI handle rather than the LogoImage
            ' object itself.
            imgReportLogo.Image = Image.FromHbitmap(LogoImage.GetHbitmap)
        End If

        ' The default template is created only when the flag is unset; while the flag stays set,
        ' later constructions reuse the same object.
        If Not defaultTemplateInitialized Then
            defaultTemplate = New ReportTemplate
            defaultTemplateInitialized = True
        End If

        ' Detail defaults are filled before the template is applied. initialized is set last, so
        ' ItemCheck events raised while applying the template are ignored by
        ' lstStageGraphs_ItemCheck.
        populateDetailResultsDefault()
        applyTemplate(defaultTemplate)

        initialized = True
    End Sub

    ''' <summary>
    ''' Each row's ListElement.item is the detail index. The new state is stored from e.NewValue
    ''' because the list has not applied it yet. setDetail ignores indices outside the template's
    ''' detail array.
    ''' </summary>
    Private Sub chkDetails_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles DetailsCheckedList.ItemCheck
        template.detailResults.setDetail(CType(CType(DetailsCheckedList.Items.Item(e.Index), ListElement).item, Integer), IIf(e.NewValue = CheckState.Checked, True, False))
    End Sub

    Dim currentTemplate As String = ""

    ''' <summary>
    ''' Loads the editors from the selected graph, using list row i directly as the stageGraphs
    ''' index, and sets each curve check to that graph's flag. With no valid selection, all editors
    ''' are disabled.
    ''' </summary>
    Public Sub updateStageGraphs()
        Dim i As Integer = StageGraphList.SelectedIndex
        If i >= 0 And i <= StageGraphList.Items.Count - 1 Then
            GraphLine1TextBox.Text = template.stageGraphs(i).title
            GraphLine2TextBox.Text = template.stageGraphs(i).descr
            PrintCheckBox.Checked = template.stageGraphs(i).print
            For k = 0 To StageCurvesCheckedList.Items.Count - 1
                ' SetItemChecked raises ItemCheck, so each restored check passes through setGraph
                ' again.
                StageCurvesCheckedList.SetItemChecked(k, template.stageGraphs(i).getGraph(k))
            Next
            PrintCheckBox.Enabled = True
            GraphLine1TextBox.Enabled = True
            GraphLine2TextBox.Enabled = True
            StageCurvesCheckedList.Enabled = True
        Else
            PrintCheckBox.Enabled = False
            GraphLine1TextBox.Enabled = False
            GraphLine2TextBox.Enabled = False
            StageCurvesCheckedList.Enabled = False
        End If
    End Sub

    Private Sub lstGraphs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StageGraphList.SelectedIndexChanged
        updateStageGraphs()
    End Sub

    ''' <summary>
    ''' Writes the first line to the graph named by the row's ListElement.item. Replacing the row
    ''' with a new ListElement makes the list show the edited title, since the row text comes from
    ''' ToString.
    ''' </summary>
    Private Sub grLine1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles GraphLine1TextBox.Validated
        Dim current As Integer = StageGraphList.SelectedIndex
        If current >= 0 And current <= (StageGraphList.Items.Count - 1) Then
            Dim FGindx As Integer = CInt(CType(StageGraphList.SelectedItem, ListElement).item)
            template.stageGraphs(FGindx).title = GraphLine1TextBox.Text
            StageGraphList.Items(current) = New ListElement(template.stageGraphs(FGindx).title, FGindx)
        End If

    End Sub

    ''' <summary>
    ''' Same lookup as grLine1_Validated. The description is not shown in the list, so the row is
    ''' not replaced.
    ''' </summary>
    Private Sub grLine2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles GraphLine2TextBox.Validated
        Dim current As Integer = StageGraphList.SelectedIndex
        If current >= 0 And current <= (StageGraphList.Items.Count - 1) Then
            Dim FGindx As Integer = CInt(CType(StageGraphList.SelectedItem, ListElement).item)
            template.stageGraphs(FGindx).descr = GraphLine2TextBox.Text
        End If
    End Sub

    ''' <summary>
    ''' Writes the print flag for the selected graph; lstStageGraphs_ItemCheck also writes it when
    ''' the row's own check box changes.
    ''' </summary>
    Private Sub chkToPrint_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintCheckBox.Validated
        Dim current As Integer = StageGraphList.SelectedIndex
        If current >= 0 And current <= (StageGraphList.Items.Count - 1) Then
            Dim FGindx As Integer = CInt(CType(StageGraphList.SelectedItem, ListElement).item)
            template.stageGraphs(FGindx).print = PrintCheckBox.Checked
        End If
    End Sub

    ''' <summary>
    ''' Lets setGraph decide: a check its rules refuse is turned back to unchecked before the list
    ''' applies it. Example: with curves 0 and 2 on, checking 15 returns False, so 15 stays
    ''' unchecked.
    ''' </summary>
    Private Sub chkStageCurves_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles StageCurvesCheckedList.ItemCheck
        Dim current As Integer = StageGraphList.SelectedIndex
        If current >= 0 And current <= (StageGraphList.Items.Count - 1) Then
            Dim FGindx As Integer = CInt(CType(StageGraphList.SelectedItem, ListElement).item)
            e.NewValue = IIf(template.stageGraphs(FGindx).setGraph(e.Index, IIf(e.NewValue = CheckState.Checked, True, False)), CheckState.Checked, CheckState.Unchecked)
        End If
    End Sub

    ''' <summary>
    ''' Counter appended to each new graph's default title; it only increases, so titles created in
    ''' this form differ.
    ''' </summary>
    Dim _selectedIndex As Integer = 0

    ''' <summary>
    ''' Grows stageGraphs by one slot, or creates it, and adds a graph with curve 0 already on. It
    ''' then refreshes the list and selects the new last row.
    ''' </summary>
    Private Sub grNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewGraphButton.Click
        If template.stageGraphs Is Nothing Then
            ReDim template.stageGraphs(0)
        Else
            ' ReDim Preserve to the old Length adds exactly one slot at the end.
            ReDim Preserve template.stageGraphs(template.stageGraphs.Length)
        End If
        template.stageGraphs(template.stageGraphs.GetUpperBound(0)) = New StageGraph(True, "graph line 1 :" & _selectedIndex, "")
        _selectedIndex += 1
        template.stageGraphs(template.stageGraphs.GetUpperBound(0)).setGraph(0, True)
        populateStageGraphs()
        If StageGraphList.Items.Count > 0 Then
            StageGraphList.SelectedIndex = StageGraphList.Items.Count - 1
        End If
        updateStageGraphs()
    End Sub

    ''' <summary>
    ''' Shifts every later graph down one slot over the selected one, then shrinks the array by one.
    ''' Deleting the only graph leaves an empty array rather than Nothing, which grNew_Click can
    ''' still grow.
    ''' </summary>
    Private Sub grDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteGraphButton.Click
        Dim i As Integer = StageGraphList.SelectedIndex

        Dim j As Integer
        If i >= 0 And i <= (StageGraphList.Items.Count - 1) Then
            For j = i To template.stageGraphs.GetUpperBound(0) - 1
                template.stageGraphs(j) = template.stageGraphs(j + 1)
            Next
            ReDim Preserve template.stageGraphs(template.stageGraphs.GetUpperBound(0) - 1)
            populateStageGraphs()
            updateStageGraphs()
        End If

    End Sub

    ''' <summary>
    ''' Does nothing while no template is set.
    ''' </summary>
    Private Sub chkStep_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StepCheckBox.Click
        If Not template Is Nothing Then
            template.detailResults.useStep = StepCheckBox.Checked
        End If
    End Sub


    ''' <summary>
    ''' Runs on every edit of the box. CInt rounds a fractional Decimal value to the nearest whole
    ''' step count.
    ''' </summary>
    Private Sub numStep_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StepNumeric.TextChanged
        If Not template Is Nothing Then
            template.detailResults.steps = CInt(StepNumeric.Value)
        End If
    End Sub

    ''' <summary>
    ''' Preview pattern shared by the brep*1 handlers: build an XtraReport, show it modally and
    ''' centred with SaveState off, then restore the cursor. A Nothing report shows nothing. This
    ''' one builds the quick summary for UnitConversions.SelectedLoadCase.
    ''' </summary>
    Private Sub brep111_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrepSplitButton.ButtonClick, FirstReportButton.Click
        Me.Cursor = Cursors.WaitCursor

        Dim rp As XtraReport = ReportModule.createReportQuickSummary(UnitConversions.SelectedLoadCase, True, True)

        If Not rp Is Nothing Then
            Dim pt As New ReportPrintTool(rp)
            pt.PreviewForm.SaveState = False
            pt.PreviewForm.StartPosition = FormStartPosition.CenterScreen
            pt.ShowPreviewDialog()
        End If

        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub brep121_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FourthReportButton.Click
        Me.Cursor = Cursors.WaitCursor

        ' Quick summary from the AllDS builder, which takes no selection.
        Dim rp As XtraReport = ReportModule.createReportQuickSummaryAllDS()

        If Not rp Is Nothing Then
            Dim pt As New ReportPrintTool(rp)
            pt.PreviewForm.SaveState = False
            pt.PreviewForm.StartPosition = FormStartPosition.CenterScreen
            pt.ShowPreviewDialog()
        End If

        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub brep131_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SeventhReportButton.Click
        Me.Cursor = Cursors.WaitCursor

        ' Uses the CurrentStage of the design section at SelectedLoadCase.
        Dim rp As XtraReport = ReportModule.createReportQuickSummaryScreen(UnitConversions.SelectedLoadCase, CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage)

        If Not rp Is Nothing Then
            Dim pt As New ReportPrintTool(rp)
            pt.PreviewForm.SaveState = False
            pt.PreviewForm.StartPosition = FormStartPosition.CenterScreen
            pt.ShowPreviewDialog()
        End If

        Me.Cursor = Cursors.Arrow
    End Sub


    Private Sub brep211_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReportSplitButton.ButtonClick, EighthReportButton.Click
        Me.Cursor = Cursors.WaitCursor

        ' Full template report for the selected load case, carrying OptionIncludeWallElementsB.
        Dim rp As XtraReport = ReportModule.createReportFromTemplate(template, UnitConversions.SelectedLoadCase, True, True, OptionIncludeWallElementsB)

        If Not rp Is Nothing Then
            Dim pt As New ReportPrintTool(rp)
            pt.PreviewForm.SaveState = False
            pt.PreviewForm.StartPosition = FormStartPosition.CenterScreen
            pt.ShowPreviewDialog()
        End If

        Me.Cursor = Cursors.Arrow

    End Sub

    Private Sub brep221_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ThirteenthReportButton.Click, NineteenthReportButton.Click
        Me.Cursor = Cursors.WaitCursor

        ' SelDS template builder; brep231 calls the same builder with the same arguments.
        Dim rp As XtraReport = ReportModule.createReportFromTemplateSelDS(template, OptionIncludeWallElementsB)

        If Not rp Is Nothing Then
            Dim pt As New ReportPrintTool(rp)
            pt.PreviewForm.SaveState = False
            pt.PreviewForm.StartPosition = FormStartPosition.CenterScreen
            pt.ShowPreviewDialog()
        End If

        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub brep231_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SixteenthReportButton.Click
        Me.Cursor = Cursors.WaitCursor

        Dim rp As XtraReport = ReportModule.createReportFromTemplateSelDS(template, OptionIncludeWallElementsB)

        If Not rp Is Nothing Then
            Dim pt As New ReportPrintTool(rp)
            pt.PreviewForm.SaveState = False
            pt.PreviewForm.StartPosition = FormStartPosition.CenterScreen
            pt.ShowPreviewDialog()
        End If

        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Asks for a .pdf path and exports the report there. Cancelling writes nothing, and a Nothing
    ''' report opens no dialog.
    ''' </summary>
    Private Sub askExportPDF(ByRef report As XtraReport)
        If Not report Is Nothing Then
            Dim saveFile As New SaveFileDialog
            saveFile.Filter = "PDF Files(*.pdf)|*.pdf"
            saveFile.FilterIndex = 0
            saveFile.AddExtension = True
            Dim x As DialogResult = saveFile.ShowDialog()
            If x = Windows.Forms.DialogResult.OK Then
                report.ExportToPdf(saveFile.FileName)
            End If
        End If
    End Sub


End Class
