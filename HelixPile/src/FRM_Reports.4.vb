Imports System.IO
Imports Microsoft.Office.Interop
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Public Class FRM_Reports
    Inherits System.Windows.Forms.Form

    'EXPORT DOC MENU
    Private Sub askExportWord(ByRef report As XtraReport)
        ' Same flow as askExportPDF, except the filter text comes from the localized strings and
        ' ReportModule.exportToWord writes the file.
        If report Is Nothing = False Then
            Dim dialog As SaveFileDialog = New SaveFileDialog()
            dialog.Filter = RM.ObtenerCadena(RK.Strings, 0)
            dialog.FilterIndex = 0
            dialog.AddExtension = True

            If dialog.ShowDialog() = DialogResult.OK Then
                Call ReportModule.exportToWord(report, dialog.FileName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Word export in which ReportModule builds the document from the template rather than from a
    ''' finished report. A False result or any exception from the export produces one localized
    ''' message. The outer catch shows the raw exception text for failures outside that, such as the
    ''' dialog.
    ''' </summary>
    Private Sub askExportWordSelDS(ByRef template As ReportTemplate)
        If Not template Is Nothing Then
            Try

                Dim dialog As SaveFileDialog = New SaveFileDialog()
                dialog.Filter = RM.ObtenerCadena(RK.Strings, 1)
                dialog.FilterIndex = 0
                dialog.AddExtension = True

                If dialog.ShowDialog() = DialogResult.OK Then
                    Me.Cursor = Cursors.WaitCursor
                    Try
                        If Not ReportModule.exportToWordSelDS(template, dialog.FileName, OptionIncludeWallElementsB) Then
                            ' Throwing here routes a False result to the same message as a real
                            ' exception.
                            Throw New Exception
                        End If
                    Catch
                        MessageBox.Show(RM.ObtenerCadena(RK.Strings, 2))
                    End Try
                    ' Runs after both success and the inner message, so the wait cursor is always
                    ' reset once a file has been chosen.
                    Me.Cursor = Cursors.Default
                End If

            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        End If
    End Sub


    'CREATE REPORT
    Private Sub brep112_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SecondReportButton.Click
        ' Each export handler builds the same report as its matching preview button, then hands it
        ' to askExportPDF or askExportWord. The wait cursor stays on through both the build and
        ' the dialog.
        Me.Cursor = Cursors.WaitCursor
        Dim rep As XtraReport = ReportModule.createReportQuickSummary(UnitConversions.SelectedLoadCase, True, True)
        askExportPDF(rep)
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub brep113_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ThirdReportButton.Click
        ' Same quick summary as brep112, sent to Word instead of PDF.
        Me.Cursor = Cursors.WaitCursor
        Dim rep As XtraReport = ReportModule.createReportQuickSummary(UnitConversions.SelectedLoadCase, True, True)
        askExportWord(rep)
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub brep122_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FifthReportButton.Click
        ' AllDS quick summary to PDF; brep123 sends the same report to Word.
        Me.Cursor = Cursors.WaitCursor
        Dim rep As XtraReport = ReportModule.createReportQuickSummaryAllDS
        askExportPDF(rep)
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub brep123_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SixthReportButton.Click
        Me.Cursor = Cursors.WaitCursor
        Dim rep As XtraReport = ReportModule.createReportQuickSummaryAllDS
        askExportWord(rep)
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub brep132_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TenthReportButton.Click
        ' Screen summary for the current stage of the selected section.
        Me.Cursor = Cursors.WaitCursor
        Dim rep As XtraReport = ReportModule.createReportQuickSummaryScreen(UnitConversions.SelectedLoadCase, CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage)
        askExportPDF(rep)
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub brep133_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EleventhReportButton.Click
        Me.Cursor = Cursors.WaitCursor
        Dim rep As XtraReport = ReportModule.createReportQuickSummaryScreen(UnitConversions.SelectedLoadCase, CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage)
        askExportWord(rep)
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub brep212_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NinthReportButton.Click
        ' Template report built exactly as in brep211, sent to PDF.
        Me.Cursor = Cursors.WaitCursor
        Dim rep As XtraReport = ReportModule.createReportFromTemplate(template, UnitConversions.SelectedLoadCase, True, True, OptionIncludeWallElementsB)
        askExportPDF(rep)
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub brep213_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TwelfthReportButton.Click
        Me.Cursor = Cursors.WaitCursor
        Dim rep As XtraReport = ReportModule.createReportFromTemplate(template, UnitConversions.SelectedLoadCase, True, True, OptionIncludeWallElementsB)
        askExportWord(rep)
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub brep222_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FourteenthReportButton.Click, TwentiethReportButton.Click
        ' Two buttons share this SelDS template export to PDF.
        Me.Cursor = Cursors.WaitCursor

        Dim rep As XtraReport = ReportModule.createReportFromTemplateSelDS(template, OptionIncludeWallElementsB)
        askExportPDF(rep)
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub brep223_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FifteenthReportButton.Click, ActionButton.Click
        ' askExportWordSelDS builds the document itself, so no report is created here.
        Me.Cursor = Cursors.WaitCursor
        askExportWordSelDS(template)
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub brep232_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SeventeenthReportButton.Click
        ' AllDS template builder to PDF; brep233 sends the same report to Word.
        Me.Cursor = Cursors.WaitCursor

        Dim rep As XtraReport = ReportModule.createReportFromTemplateAllDS(template, OptionIncludeWallElementsB)
        askExportPDF(rep)
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub brep233_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EighteenthReportButton.Click
        Me.Cursor = Cursors.WaitCursor

        Dim rep As XtraReport = ReportModule.createReportFromTemplateAllDS(template, OptionIncludeWallElementsB)
        askExportWord(rep)
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Picks a logo image and returns it through bmp, with its file name through fileName. If the
    ''' image is not already the stored one, it is copied as logo.png into a folder named by
    ''' UnitConversions.FileNameZ under My Documents\PNG. Returns True only when the image loaded
    ''' and any needed copy succeeded; a cancelled dialog returns False.
    ''' </summary>
    Public Shared Function selectReportLogo(ByRef fileName As String, ByRef bmp As Bitmap) As Boolean
        Dim bOK As Boolean
        Dim dialog As OpenFileDialog = New OpenFileDialog()
        dialog.Filter = RM.ObtenerCadena(RK.Strings, 17)
        dialog.FilterIndex = 0
        dialog.AddExtension = True
        Dim pngDir As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).ToString + "\PNG\" + UnitConversions.FileNameZ + "\"
        Dim defaultFile As String = pngDir + "logo.png"
        ' The dialog opens in that folder only if logo.png already exists there; otherwise
        ' reportLogoDirectory keeps its last value.
        If My.Computer.FileSystem.DirectoryExists(pngDir) AndAlso My.Computer.FileSystem.FileExists(defaultFile) Then
            reportLogoDirectory = pngDir
        End If
        dialog.InitialDirectory = reportLogoDirectory
        If dialog.ShowDialog() = DialogResult.OK And File.Exists(dialog.FileName) Then
            Try
                ' Image.FromFile throws for unreadable or non-image files, and the catch reports
                ' this with a localized message.
                Dim bmp1 As Bitmap = CType(Image.FromFile(dialog.FileName), Bitmap)
                defaultLogoFile = extractFileName(dialog.FileName)
                ' The outputs are set before the copy. fileName therefore receives the chosen
                ' file's own name, not "logo.png", and a failed copy still leaves bmp and fileName
                ' changed while False is returned.
                If Not fileName Is Nothing Then fileName = defaultLogoFile
                If Not bmp1 Is Nothing Then bmp = bmp1
                ' Choosing the stored logo itself skips the copy; any other file overwrites it,
                ' and defaultLogoFile then names the copy. File.Copy throws if pngDir does not
                ' exist.
                If dialog.FileName <> defaultFile Then
                    File.Copy(dialog.FileName, defaultFile, True)
                    defaultLogoFile = "logo.png"
                End If
                bOK = True
            Catch ex As Exception
                MessageBox.Show(RM.ObtenerCadena(RK.Strings, 18), RM.ObtenerCadena(RK.Strings, 19), MessageBoxButtons.OK)
                bOK = False
            End Try
        End If
        Return bOK
    End Function

    Private Sub btnBrowseLogo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseLogoButton.Click
        ' LogoPathBox.Text is passed ByRef, so VB copies the chosen name back into the text box.
        ' After a cancel, the current LogoImage is simply redrawn, and the template's logoFile
        ' follows the box in either case.
        selectReportLogo(LogoPathBox.Text, ReportModule.LogoImage)
        imgReportLogo.Image = Image.FromHbitmap(ReportModule.LogoImage.GetHbitmap)

        template.logoFile = LogoPathBox.Text
    End Sub
    ''' <summary>
    ''' Each of these five handlers copies one check box into a template flag. Handling both Click
    ''' and CheckedChanged writes the same value from sender twice.
    ''' </summary>
    Private Sub chkBldWallDetails_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WallDetailsCheckBox.Click, WallDetailsCheckBox.CheckedChanged
        If Not template Is Nothing Then
            template.showBldGeneralWallDetails = CType(sender, Elegant.Ui.CheckBox).Checked
        End If
    End Sub
    Private Sub chkBldFloorDetails_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FloorDetailsCheckBox.Click, FloorDetailsCheckBox.CheckedChanged
        If Not template Is Nothing Then
            template.showBldFloorDetails = CType(sender, Elegant.Ui.CheckBox).Checked
        End If
    End Sub
    Private Sub chkBldColumnDetails_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ColumnDetailsCheckBox.Click, ColumnDetailsCheckBox.CheckedChanged
        If Not template Is Nothing Then
            template.showBldColumnDetails = CType(sender, Elegant.Ui.CheckBox).Checked
        End If
    End Sub
    Private Sub chkBldFootingDetails_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FootingDetailsCheckBox.Click, FootingDetailsCheckBox.CheckedChanged
        If Not template Is Nothing Then
            template.showBldFootingDetails = CType(sender, Elegant.Ui.CheckBox).Checked
        End If
    End Sub
    ''' <summary>
    ''' The second wall box sets showBldWallDetails; the first wall box sets
    ''' showBldGeneralWallDetails.
    ''' </summary>
    Private Sub chkBldWallDetails_CheckedChanged_1(ByVal sender As Object, ByVal e As EventArgs) Handles SecondWallDetailsCheckBox.Click, SecondWallDetailsCheckBox.CheckedChanged
        If Not template Is Nothing Then
            template.showBldWallDetails = CType(sender, Elegant.Ui.CheckBox).Checked
        End If
    End Sub


    ''' <summary>
    ''' Top-level nodes whose ModelElement has stage -1 are design sections, and their children are
    ''' stages. This sets every include flag and check mark to True. Setting Checked raises
    ''' modelTree_AfterCheck, which writes the same flag again.
    ''' </summary>
    Private Sub btnSelAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllButton.Click
        For Each node1 As TreeNode In ModelTree.Nodes
            Dim element As ModelElement = node1.Tag
            If element.stage = -1 Then
                CountryLookup.DesignSections(element.designSection).IncludeInReport = True
                For Each node2 As TreeNode In node1.Nodes
                    Dim element2 As ModelElement = node2.Tag
                    CountryLookup.DesignSections(element2.designSection).Stages(element2.stage).IncludeInReport = True
                    node2.Checked = True
                Next
                node1.Checked = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same walk as btnSelAll_Click, setting every flag and check to False.
    ''' </summary>
    Private Sub btnSelNot_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectNotButton.Click
        For Each node1 As TreeNode In ModelTree.Nodes
            Dim element As ModelElement = node1.Tag
            If element.stage = -1 Then
                CountryLookup.DesignSections(element.designSection).IncludeInReport = False
                For Each node2 As TreeNode In node1.Nodes
                    Dim element2 As ModelElement = node2.Tag
                    CountryLookup.DesignSections(element2.designSection).Stages(element2.stage).IncludeInReport = False
                    node2.Checked = False
                Next
                node1.Checked = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Right-clicking a design-section node flips all its stages together. The direction comes from
    ''' the first stage's flag: if it is included, all stages are excluded; otherwise all are
    ''' included. The node must have a child, since Nodes.Item(0) is read unconditionally, and the
    ''' section's own flag is left as it is.
    ''' </summary>
    Private Sub modelTree_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles ModelTree.NodeMouseClick
        If e.Button = MouseButtons.Right Then
            Dim element As ModelElement = e.Node.Tag
            If element.stage = -1 Then
                Dim element1 As ModelElement = e.Node.Nodes.Item(0).Tag
                Dim includeReport As Boolean = CountryLookup.DesignSections(element1.designSection).Stages(element1.stage).IncludeInReport
                If includeReport Then
                    For Each node2 As TreeNode In e.Node.Nodes
                        Dim element2 As ModelElement = node2.Tag
                        CountryLookup.DesignSections(element2.designSection).Stages(element2.stage).IncludeInReport = False
                        node2.Checked = False
                    Next
                Else
                    For Each node2 As TreeNode In e.Node.Nodes
                        Dim element2 As ModelElement = node2.Tag
                        CountryLookup.DesignSections(element2.designSection).Stages(element2.stage).IncludeInReport = True
                        node2.Checked = True
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub InitFormLocale()
        ' Hands the form to FormLocalizer.InitFormLocale for its localized texts.
        FormLocalizer.InitFormLocale(Me)
    End Sub


    Private Sub btnErase_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EraseButton.Click
        removeSelectedSections()
    End Sub

    ''' <summary>
    ''' Selects every row, so EraseButton or the Delete key can clear the whole list.
    ''' </summary>
    Private Sub btnSelAllV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllVisibleButton.Click
        For i As Integer = 0 To SectionListBox.Items.Count - 1
            SectionListBox.SetSelected(i, True)
        Next
    End Sub
    Private Sub btnSelNotV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectNotVisibleButton.Click
        ' Clears the selection on every row; no rows are removed.
        For i As Integer = 0 To SectionListBox.Items.Count - 1
            SectionListBox.SetSelected(i, False)
        Next
    End Sub

    ''' <summary>
    ''' A row's check box is that graph's print flag. CType turns Unchecked into False and any other
    ''' state into True. Events are ignored until the constructor finishes, so filling the list at
    ''' start-up does not overwrite template values.
    ''' </summary>
    Private Sub lstStageGraphs_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles StageGraphList.ItemCheck
        If initialized Then
            Dim index As Integer = e.Index
            If index >= 0 And index <= StageGraphList.Items.Count - 1 Then
                Dim graphIndex As Integer = CType(CType(StageGraphList.Items(e.Index), ListElement).item, Integer)
                template.stageGraphs(graphIndex).print = CType(e.NewValue, Boolean)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Empty; curve changes are handled in chkStageCurves_ItemCheck.
    ''' </summary>
    Private Sub chkStageCurves_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StageCurvesCheckedList.SelectedIndexChanged
    End Sub
End Class


''' <summary>
''' Wrapper for list rows: ToString supplies the displayed text, and item carries the id (a section,
''' detail or graph index) that the handlers read back.
''' </summary>
Public Class ListElement
    Public text As String
    Public item As Object
    Sub New(ByRef text As String, ByRef item As Object)
        Me.text = text
        Me.item = item
    End Sub
    Public Overrides Function ToString() As String
        Return Me.text
    End Function
End Class
''' <summary>
''' Tag for model tree nodes. A stage of -1 means the node is the design section itself; otherwise
''' it is the stage index within designSection.
''' </summary>
Public Class ModelElement
    Public designSection As Integer
    Public stage As Integer
    Sub New(ByVal ds As Integer, ByVal st As Integer)
        Me.designSection = ds
        Me.stage = st
    End Sub
End Class

''' <summary>
''' Ordered section ids kept by the template. The array starts as Nothing and grows by one slot on
''' each addSection, so count is 0 until the first add.
''' </summary>
Public Class SectionList
    Private values() As Integer
    Public Sub New()
        values = Nothing
    End Sub
    ''' <summary>
    ''' An index out of range, or an empty list, gives -1 instead of throwing.
    ''' </summary>
    Function getSection(ByVal index As Integer) As Integer
        Dim value As Integer
        If values Is Nothing = False AndAlso (index >= values.GetLowerBound(0) And index <= values.GetUpperBound(0)) Then
            value = values(index)
        Else
            value = -1
        End If
        Return value
    End Function
    Public Sub addSection(ByVal value As Integer)
        Dim n As Integer
        If values Is Nothing Then
            n = 0
        Else
            n = values.GetUpperBound(0) + 1
        End If
        ' ReDim Preserve copies the whole array on each add, so n additions copy about n²/2
        ' elements in total.
        ReDim Preserve values(n)
        values(n) = value
    End Sub
    ''' <summary>
    ''' Drops the array; the next addSection starts again at index 0.
    ''' </summary>
    Sub clear()
        values = Nothing
    End Sub
    Public Function count() As Integer
        Dim value As Integer
        If values Is Nothing Then
            value = 0
        Else
            value = values.Length
        End If
        Return value
    End Function
End Class

''' <summary>
''' Detail settings for a template: a step flag, a step count and one print flag per detail index,
''' all False at first.
''' </summary>
Public Class DetailResult
    Public useStep As Boolean
    Public steps As Integer
    Private details() As Boolean
    ''' <summary>
    ''' detailCount defaults to FRM_Reports.SECN_AREA_LOADS, so the valid indices run from 0 to that
    ''' value minus 1.
    ''' </summary>
    Public Sub New(ByVal useStep As Boolean, ByVal steps As Integer, Optional ByVal detailCount As Integer = FRM_Reports.SECN_AREA_LOADS)
        Me.useStep = useStep
        Me.steps = steps
        ReDim Me.details(detailCount - 1)
        For i As Integer = 0 To detailCount - 1
            details(i) = False
        Next
    End Sub
    Public Function getDetail(ByVal index As Integer) As Boolean
        Dim print As Boolean
        ' An index out of range reads as False rather than throwing.
        If details Is Nothing = False AndAlso (index >= details.GetLowerBound(0) And index <= details.GetUpperBound(0)) Then
            print = details(index)
        Else
            print = False
        End If
        Return print
    End Function
    ''' <summary>
    ''' Writes out of range are dropped, so an unknown detail id changes nothing.
    ''' </summary>
    Public Sub setDetail(ByVal index As Integer, ByVal value As Boolean)
        If details Is Nothing = False AndAlso (index >= details.GetLowerBound(0) And index <= details.GetUpperBound(0)) Then
            details(index) = value
        End If
    End Sub
    Public Function count() As Integer
        Return Me.details.Length
    End Function
End Class

''' <summary>
''' One stage graph: a print flag, a title, a description and one on/off flag per curve index, sized
''' by graphCount and all off at first.
''' </summary>
Public Class StageGraph
    Public print As Boolean
    Public title As String
    Public descr As String
    Dim print_graph() As Boolean
    Public Sub New(ByRef title As String, Optional ByVal graphCount As Integer = FRM_Reports.SECN_AREA_LOADS)
        ' This overload always starts with print on and an empty description.
        Me.print = True
        Me.title = title
        Me.descr = ""
        ReDim Me.print_graph(graphCount - 1)
        For i As Integer = 0 To graphCount - 1
            print_graph(i) = False
        Next
    End Sub
    Public Sub New(ByVal print As Boolean, ByRef title As String, ByRef description As String, Optional ByVal graphCount As Integer = FRM_Reports.SECN_AREA_LOADS)
        Me.print = print
        Me.title = title
        Me.descr = description
        ReDim Me.print_graph(graphCount - 1)
        For i As Integer = 0 To graphCount - 1
            print_graph(i) = False
        Next
    End Sub
    Public Function getGraph(ByVal index As Integer) As Boolean
        Dim print As Boolean
        If print_graph Is Nothing = False AndAlso (index >= print_graph.GetLowerBound(0) And index <= print_graph.GetUpperBound(0)) Then
            print = print_graph(index)
        Else
            print = False
        End If
        Return print
    End Function
    ''' <summary>
    ''' Stores a curve flag after enforcing which curves may be combined, and returns the value
    ''' actually used; chkStageCurves_ItemCheck relies on this to refuse a check. Turning a curve
    ''' off is always accepted.
    ''' </summary>
    Public Function setGraph(ByVal index As Integer, ByVal value As Boolean) As Boolean
        If value = True Then
            ' Curves 0 to 3 and 18 cannot be turned on while any of 15, 16 or 17 is on.
            If index = 1 Or index = 0 Or index = 3 Or index = 2 Or index = 18 Then
                If Me.getGraph(15) Or Me.getGraph(16) Or Me.getGraph(17) Then value = False
            End If
            ' Curve 15 may only be combined with 19, curve 16 only with 20, and curve 17 only when
            ' no other curve is on. Curve 19 may only be combined with 15, and 20 only with 16.
            ' Example: with 15 on, setGraph(19, True) scans 0 to 20, skips 19 and 15, finds
            ' nothing else on, and stores True.
            If index = 15 Then
                For k As Integer = 0 To 20
                    If Me.getGraph(k) And k <> index And k <> 19 Then
                        value = False
                        Exit For
                    End If
                Next
            End If
            If index = 16 Then
                For k As Integer = 0 To 20
                    If Me.getGraph(k) And k <> index And k <> 20 Then
                        value = False
                        Exit For
                    End If
                Next
            End If
            If index = 17 Then
                For k As Integer = 0 To 20
                    If Me.getGraph(k) And k <> index Then
                        value = False
                        Exit For
                    End If
                Next
            End If
            If index = 19 Then
                For k As Integer = 0 To 20
                    If Me.getGraph(k) And k <> index And k <> 15 Then
                        value = False
                        Exit For
                    End If
                Next
            End If
            If index = 20 Then
                For k As Integer = 0 To 20
                    If Me.getGraph(k) And k <> index And k <> 16 Then
                        value = False
                        Exit For
                    End If
                Next
            End If
        End If
        ' Indices outside print_graph are not stored, but the computed value is still returned, so
        ' an out-of-range True comes back as True.
        If Me.print_graph Is Nothing = False AndAlso (index >= Me.print_graph.GetLowerBound(0) And index <= Me.print_graph.GetUpperBound(0)) Then
            Me.print_graph(index) = value
        End If
        Return value
    End Function
    ''' <summary>
    ''' Number of curve slots, which equals the graphCount passed to the constructor.
    ''' </summary>
    Public Function graphCount() As Integer
        Return Me.print_graph.Length
    End Function
End Class
