Imports DeepEx
Imports System.IO
Imports System.Xml

Partial Public Class FRM_Reports
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies a template into the controls. The section list is rebuilt with each caption taken
    ''' from reportSectionStrings by section id, the stage and detail settings are set, the
    ''' stage-graph list is rebuilt, and the building detail boxes follow the template flags. The
    ''' logo is loaded last.
    ''' </summary>
    Public Sub applyTemplate(ByRef tpl As ReportTemplate)
        template = tpl
        SectionListBox.Items.Clear()
        For i As Integer = 1 To template.sections.count
            SectionListBox.Items.Add(New ListElement(reportSectionStrings([template].sections.getSection(i)), [template].sections.getSection(i)))
        Next

        '(5) Detailed ModelResults Template - stage
        StepCheckBox.Checked = template.detailResults.useStep
        StepNumeric.Value = template.detailResults.steps

        '(5) Detailed ModelResults Template - detailResults
        For i As Integer = 1 To template.detailResults.count
            ' Checked list position i holds detailResultStrings(i), because populateDetailResults
            ' adds the captions from index 0, so detail i of the template checks the item for
            ' caption i.
            DetailsCheckedList.SetItemChecked(i, template.detailResults.getDetail(i))
        Next

        ' These four controls are disabled each time a template is applied, whatever the template
        ' holds.
        PrintCheckBox.Enabled = False
        GraphLine1TextBox.Enabled = False
        GraphLine2TextBox.Enabled = False
        StageCurvesCheckedList.Enabled = False

        '(6a) Individual Stage Graphs
        StageGraphList.Items.Clear()
        If template.stageGraphs IsNot Nothing Then
            ' This loop starts at 1, so stageGraphs(0) is not listed here, while
            ' populateStageGraphs lists it; each item carries its array index and is checked by
            ' the graph's print flag.
            For i As Integer = 1 To template.stageGraphs.GetUpperBound(0)
                StageGraphList.Items.Add(New ListElement(template.stageGraphs(i).title, i), [template].stageGraphs(i).print)
            Next
        End If

        '(6b) Building details shown with the stage graphs
        WallDetailsCheckBox.Checked = template.showBldGeneralWallDetails
        FloorDetailsCheckBox.Checked = template.showBldFloorDetails
        ColumnDetailsCheckBox.Checked = template.showBldColumnDetails
        FootingDetailsCheckBox.Checked = template.showBldFootingDetails
        SecondWallDetailsCheckBox.Checked = template.showBldWallDetails

        '(1) Report Logo:
        Try
            LogoPathBox.Text = template.logoFile
            ' If the template's logo cannot be loaded, the template is switched to the default
            ' logo name and that file is tried. If it also fails, the path box shows the default
            ' name and the picture is left as it was.
            imgReportLogo.Image = Image.FromFile(reportLogoDirectory & template.logoFile)
        Catch ex As Exception

            Try
                template.logoFile = "DefaultLogo_small.png"
                LogoPathBox.Text = template.logoFile
                imgReportLogo.Image = Image.FromFile(reportLogoDirectory & template.logoFile)
            Catch exx As Exception
            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Loads the report strings file and fills the three caption arrays from its LookupTable,
    ''' ModelResults and StageGraphs elements. It returns False on any exception, for instance when
    ''' an element is missing and SelectSingleNode yields Nothing. Index 0 of each array is never
    ''' filled.
    ''' </summary>
    Public Function populateStrings(ByRef fileName As String) As Boolean
        Try

            ' The arrays are re-created before the file is read, so a failed load still leaves
            ' them emptied.
            ReDim reportSectionStrings(SECN_TOTAL_VERTICAL_STRESS)
            ReDim detailResultStrings(SECN_AREA_LOADS)
            ReDim stageGraphStrings(SECN_VEHICLES)

            Dim XmlDoc As System.Xml.XmlDataDocument
            XmlDoc = New System.Xml.XmlDataDocument
            XmlDoc.Load(fileName)

            ' These two nodes are stored in ReportModule before the captions are read, and they
            ' stay set even if a later lookup fails.
            ReportModule.ConfigNode = XmlDoc.SelectSingleNode("ZalreRel").SelectSingleNode("section")
            ReportModule.SecondaryConfigNode = XmlDoc.SelectSingleNode("ZalreRel").SelectSingleNode("outputs").SelectSingleNode("LookupTable")

            Dim mySections As XmlNode = Nothing
            Dim myDepth = XmlDoc.SelectSingleNode("ZalreRel").SelectSingleNode("outputs")
            mySections = myDepth.SelectSingleNode("LookupTable")
            For i As Integer = 1 To SECN_TOTAL_VERTICAL_STRESS
                ' With strSection set to sectionID, i = 3 reads the element sectionID3.
                reportSectionStrings(i) = mySections.SelectSingleNode(strSection & i).InnerText
            Next

            mySections = myDepth.SelectSingleNode("ModelResults")
            For i As Integer = 1 To SECN_3D_POINT_LOADS
                detailResultStrings(i) = mySections.SelectSingleNode("resultID" & i).InnerText
            Next

            mySections = myDepth.SelectSingleNode("StageGraphs")
            For i As Integer = 1 To SECN_BUILDINGS
                stageGraphStrings(i) = mySections.SelectSingleNode("curveID" & i).InnerText
            Next

        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the model tree with one node per design section, checked by its IncludeInReport
    ''' flag and tagged ModelElement(i, -1), while stage nodes carry their stage index in place of
    ''' -1. Sections not yet calculated get " ~" after their name.
    ''' </summary>
    Public Sub populateModelTree()

        ModelTree.Nodes.Clear()

        Dim oNode As TreeNode = Nothing

        'Just add selected items in each list
        'doesn't need to be ordered
        If CountryLookup.designSections IsNot Nothing Then

            For i As Integer = CountryLookup.designSections.GetLowerBound(0) To CountryLookup.designSections.GetUpperBound(0)
                'assume that it won't be deleted, negating requirement for unique ID
                oNode = ModelTree.Nodes.Add("S" & i, CountryLookup.designSections(i).Name)
                oNode.Checked = CountryLookup.designSections(i).IncludeInReport
                oNode.Tag = New ModelElement(i, -1)
                If CountryLookup.designSections(i).IsCalculated = False Then
                    oNode.Text = oNode.Text & " ~"
                End If
                If CountryLookup.designSections(i).Stages IsNot Nothing Then
                    Dim nofstages As Integer = CountryLookup.designSections(i).GetNumberOfStages()
                    ' Stages are listed from GetNumberOfStages up to the last index. With 2
                    ' returned and 5 stages in section 0, stages 2, 3 and 4 get nodes keyed S0St2
                    ' to S0St4; a result of 5 or more adds none.
                    For j As Integer = nofstages To CountryLookup.designSections(i).Stages.Count - 1
                        Dim oStgNode As TreeNode = oNode.Nodes.Add("S" & i & "St" & j, "Stage " & j)
                        oStgNode.Checked = CountryLookup.designSections(i).Stages(j).IncludeInReport
                        oStgNode.Tag = New ModelElement(i, j)
                    Next
                End If

            Next

        End If

    End Sub

    'load each section
    Public Function addChild(ByRef node As TreeNode, ByVal item As Integer) As TreeNode
        ' Adds a report section under a tree node, keyed by its id as text, captioned from
        ' reportSectionStrings and tagged with the id. It returns the new node so further sections
        ' can nest below it; the id must lie within the caption array.
        Dim subItem As TreeNode = node.Nodes.Add(item.ToString, reportSectionStrings(item))
        subItem.Tag = item
        Return subItem
    End Function

    ''' <summary>
    ''' Same as the overload above, but adds at the top level of a tree.
    ''' </summary>
    Public Function addChild(ByRef node As TreeView, ByVal item As Integer) As TreeNode
        Dim subItem As TreeNode = node.Nodes.Add(item.ToString, reportSectionStrings(item))
        subItem.Tag = item
        Return subItem
    End Function

    ''' <summary>
    ''' Rebuilds the report tree in a fixed layout. Each top-level node from addChild becomes the
    ''' parent of the entries that follow until the next one, and siblings keep the order in which
    ''' they are added.
    ''' </summary>
    Public Sub populateReportTree()

        ReportTree.Nodes.Clear()

        Dim secnNode As TreeNode
        Dim secnLoadTables As TreeNode

        addChild(ReportTree, NumericConstants.GetInt2(16))
        addChild(ReportTree, NumericConstants.GetInt2(294))
        addChild(ReportTree, NumericConstants.GetInt2(SECN_CLOUGH_DX))

        secnNode = addChild(ReportTree, 0)
        addChild(secnNode, NumericConstants.GetInt2(291))
        addChild(secnNode, NumericConstants.GetInt2(290))
        addChild(secnNode, NumericConstants.GetInt2(286))
        addChild(secnNode, NumericConstants.GetInt2(334))
        addChild(secnNode, NumericConstants.GetInt2(SECN_FOOTINGS))
        addChild(secnNode, NumericConstants.GetInt2(SECN_BUILDINGS))
        addChild(secnNode, NumericConstants.GetInt2(333))

        secnNode = addChild(ReportTree, 1)
        addChild(secnNode, NumericConstants.GetInt2(SECN_HELICAL))
        addChild(secnNode, NumericConstants.GetInt2(SECN_SETTLEMENTS))
        addChild(secnNode, NumericConstants.GetInt2(1086))

        secnNode = addChild(ReportTree, NumericConstants.GetInt2(3))
        ' secnLoadTables is a child of secnNode that gets its own two entries further down;
        ' filling it later does not move it among its siblings.
        secnLoadTables = addChild(secnNode, NumericConstants.GetInt2(SECN_PY_RESPONSE_DATA))

        addChild(secnNode, NumericConstants.GetInt2(396))
        addChild(secnNode, NumericConstants.GetInt2(389))
        addChild(secnNode, NumericConstants.GetInt2(350))
        addChild(secnNode, NumericConstants.GetInt2(344))

        addChild(secnLoadTables, NumericConstants.GetInt2(256))
        addChild(secnLoadTables, NumericConstants.GetInt2(257))

        addChild(secnNode, NumericConstants.GetInt2(405))
        addChild(secnNode, NumericConstants.GetInt2(364))
        addChild(secnNode, NumericConstants.GetInt2(297))
        addChild(secnNode, NumericConstants.GetInt2(458))
        addChild(secnNode, NumericConstants.GetInt2(410))
        addChild(secnNode, NumericConstants.GetInt2(359))
        addChild(secnNode, NumericConstants.GetInt2(305))

        secnNode = addChild(ReportTree, NumericConstants.GetInt2(830))
        addChild(secnNode, NumericConstants.GetInt2(374))
        addChild(secnNode, NumericConstants.GetInt2(362))
        addChild(secnNode, NumericConstants.GetInt2(448))
        addChild(secnNode, NumericConstants.GetInt2(786))
        addChild(secnNode, NumericConstants.GetInt2(1089))
        addChild(secnNode, NumericConstants.GetInt2(1088))
        addChild(secnNode, NumericConstants.GetInt2(1087))
        addChild(secnNode, NumericConstants.GetInt2(843))
        addChild(secnNode, NumericConstants.GetInt2(461))
        addChild(secnNode, NumericConstants.GetInt2(SECN_LINE_LOADS_TABLES))

    End Sub

    ''' <summary>
    ''' Adds one item per caption from the array's lower bound, so index 0 is listed too and list
    ''' position equals caption index.
    ''' </summary>
    Public Sub populateDetailResults()

        DetailsCheckedList.Items.Clear()

        For i As Integer = detailResultStrings.GetLowerBound(0) To detailResultStrings.GetUpperBound(0)
            DetailsCheckedList.Items.Add(New ListElement(detailResultStrings(i), i))
        Next

    End Sub

    Public Sub populateDetailResultsDefault()
        ' Re-creates the defaults array with upper bound SECN_AREA_LOADS - 1 and sets only the
        ' listed indexes; the detail list is then rebuilt from the captions.
        ReDim detailResultDefault(SECN_AREA_LOADS - 1)
        detailResultDefault(1) = False
        detailResultDefault(0) = True
        detailResultDefault(3) = False
        detailResultDefault(2) = False
        detailResultDefault(4) = False
        detailResultDefault(16) = False
        detailResultDefault(17) = False
        detailResultDefault(28) = True
        detailResultDefault(29) = True
        populateDetailResults()
    End Sub

    ''' <summary>
    ''' The list is not cleared first, so each call appends another full set of captions.
    ''' </summary>
    Public Sub populateStageCurves()

        For i As Integer = detailResultStrings.GetLowerBound(0) To detailResultStrings.GetUpperBound(0)
            StageCurvesCheckedList.Items.Add(New ListElement(detailResultStrings(i), i))
        Next

    End Sub

    ''' <summary>
    ''' Flattens a node to at most two levels. A leaf yields itself; otherwise each leaf child is
    ''' taken as is, and each child with children contributes its own children. For children A (a
    ''' leaf) and B (holding B1 and B2) the result is A, B1, B2.
    ''' </summary>
    Private Function getNodeLeaves(ByRef parentNode As TreeNode) As ListElement()
        'each of its children's leaves, or the node itself when it has none
        Dim i As Integer = 0

        ' Starts with one slot; each ReDim Preserve grows the array to i + 1 items, so it ends
        ' exactly as long as the number of entries added.
        Dim output(i) As ListElement
        If parentNode.Nodes.Count = 0 Then
            output(0) = New ListElement(parentNode.Text, parentNode.Tag)
        Else
            For Each childNode As TreeNode In parentNode.Nodes
                If childNode.Nodes.Count = 0 Then
                    ReDim Preserve output(i)
                    output(i) = New ListElement(childNode.Text, childNode.Tag)
                    i += 1
                Else
                    For Each leafNode As TreeNode In childNode.Nodes
                        ReDim Preserve output(i)
                        output(i) = New ListElement(leafNode.Text, leafNode.Tag)
                        i += 1
                    Next
                End If
            Next
        End If

        Return output

    End Function

    Public Sub populateStageGraphsDefault()

        ' Replaces any existing graphs with a new array of upper bound SECN_RAKERS - 1. Slots 0 to
        ' 3 are then filled, each not printed and with some graphs switched off, before the list
        ' is rebuilt.
        ReDim template.stageGraphs(SECN_RAKERS - 1)
        template.stageGraphs(1) = New StageGraph(False, "Room details:", "", SECN_AREA_LOADS)
        template.stageGraphs(1).setGraph(1, False)
        template.stageGraphs(1).setGraph(0, False)
        template.stageGraphs(1).setGraph(3, False)
        template.stageGraphs(1).setGraph(2, False)
        template.stageGraphs(1).setGraph(SECN_BUILDINGS, False)

        template.stageGraphs(0) = New StageGraph(False, "Stage details:", "", SECN_AREA_LOADS)
        template.stageGraphs(0).setGraph(SECN_RAKERS, False)

        template.stageGraphs(3) = New StageGraph(False, "Pad footings details:", "", SECN_AREA_LOADS)
        template.stageGraphs(3).setGraph(SECN_FOOTINGS, False)

        template.stageGraphs(2) = New StageGraph(False, "Wall details:", "", SECN_AREA_LOADS)
        template.stageGraphs(2).setGraph(16, False)

        populateStageGraphs()

    End Sub

    Public Sub populateStageGraphs()

        StageGraphList.Items.Clear()

        If template.stageGraphs IsNot Nothing Then
            ' Every slot from the lower bound is listed, carrying its index as value and checked
            ' by its print flag, so list position matches array index.
            For i As Integer = template.stageGraphs.GetLowerBound(0) To template.stageGraphs.GetUpperBound(0)
                StageGraphList.Items.Add(New ListElement(template.stageGraphs(i).title, i), template.stageGraphs(i).print)
            Next
        End If

    End Sub

    '(x) Template request
    Private Sub tplSave_Click(sender As Object, e As EventArgs) Handles SaveTemplateButton.Click

        ' With a template file already chosen, Save overwrites it and reapplies the template only
        ' when saving succeeds; otherwise the user picks a file.
        If Not currentTemplate = "" Then

            If template.save(currentTemplate) Then
                applyTemplate(template)
            End If

        Else

            Dim sfd As New SaveFileDialog
            sfd.Filter = templateExtension
            sfd.FilterIndex = 1
            sfd.AddExtension = False
            sfd.FileName = SummaryTableBuilder.ProjectFilePath
            sfd.InitialDirectory = Application.StartupPath
            ' Drops the last four characters, so a start folder ending in \bin is replaced by its
            ' parent, for example Tools\bin becomes Tools.
            If sfd.InitialDirectory.EndsWith("bin") Then
                sfd.InitialDirectory = sfd.InitialDirectory.Substring(0, sfd.InitialDirectory.Length - 4)
            End If
            sfd.InitialDirectory = sfd.InitialDirectory & templateFolder

            Dim dialoger As DialogResult
            dialoger = sfd.ShowDialog()
            If dialoger = DialogResult.OK Then
                ' Remembering the chosen file lets later Save clicks overwrite it without asking
                ' again.
                currentTemplate = sfd.FileName
                NotesTextBox.Text = extractFileName(currentTemplate)
                template.save(sfd.FileName)
            End If

        End If

    End Sub

    Private Sub tplSaveAs_Click(sender As Object, e As EventArgs) Handles SaveTemplateAsButton.Click
        Dim sfd As New SaveFileDialog
        sfd.Filter = templateExtension
        sfd.FilterIndex = 1
        sfd.AddExtension = False

        Dim pos As Integer = currentTemplate.LastIndexOf(".")
        If Not currentTemplate = "" Then
            ' The suggested name is the current template's name without its folder.
            sfd.FileName = extractFileName(currentTemplate)
        Else
            sfd.FileName = "*" & templateExtension
        End If
        sfd.InitialDirectory = Application.StartupPath
        If sfd.InitialDirectory.EndsWith("\bin") Then
            sfd.InitialDirectory = sfd.InitialDirectory.Substring(0, sfd.InitialDirectory.Length - 4)
        End If

        sfd.InitialDirectory = sfd.InitialDirectory & templateFolder

        Dim dialoger As DialogResult
        dialoger = sfd.ShowDialog()
        If dialoger = DialogResult.OK Then
            currentTemplate = sfd.FileName
            NotesTextBox.Text = extractFileName(currentTemplate)
            template.save(sfd.FileName)
        End If

    End Sub

    Private Sub tplLoad_Click(sender As Object, e As EventArgs) Handles LoadTemplateButton.Click

        Dim ofd As New OpenFileDialog
        ofd.Filter = templateExtension
        ofd.FilterIndex = 1
        ofd.AddExtension = False
        ofd.InitialDirectory = Application.StartupPath
        If ofd.InitialDirectory.EndsWith("bin") Then
            ofd.InitialDirectory = ofd.InitialDirectory.Substring(0, ofd.InitialDirectory.Length - 4)
        End If
        ofd.InitialDirectory = ofd.InitialDirectory & templateFolder

        Dim dialoger As DialogResult, exists As Boolean
        dialoger = ofd.ShowDialog()
        exists = IO.File.Exists(ofd.FileName)
        ' The template is loaded only when the user chose OK and the file exists; a cancelled
        ' dialog leaves FileName empty, which File.Exists reports as missing.
        If dialoger = DialogResult.OK And exists Then
            currentTemplate = ofd.FileName
            NotesTextBox.Text = extractFileName(currentTemplate)
            ' The shown name has already changed, but the template is reapplied only when load
            ' succeeds.
            If template.load(ofd.FileName) Then
                applyTemplate(template)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns what follows the last backslash, so Templates\a.xml gives a.xml; a path without a
    ''' backslash is returned whole.
    ''' </summary>
    Public Shared Function extractFileName(ByRef path As String) As String
        Dim pos As Integer = path.LastIndexOf("\")
        If pos >= 0 Then
            extractFileName = path.Substring(pos + 1)
        Else
            extractFileName = path
        End If
        Return extractFileName
    End Function

    ' Filter of the template open/save dialogs: ReportTemplate.save/load write and read XML, so the files are *.xml
    ' (the filter's display part is the extension itself; "*" & templateExtension gives the default file name).
    Private Const templateExtension As String = ".xml|*.xml"
    ' The code names no folder for the templates: they stand in the program's own folder.
    Private Const templateFolder As String = ""
    ' The report strings file that the form reads at its start: dir & REPORT_XML_DIR & project name & REPORT_XML_FILE_NAME.
    ' The code names no folder for it, and it is XML, so it is the project's name with the .xml extension beside the program.
    Private Const REPORT_XML_DIR As String = ""
    Private Const REPORT_XML_FILE_NAME As String = ".xml"
    ' The project whose name the report strings file bears: the program's own (its assembly).
    Private ReadOnly Property CURRENT_PROJECT As System.Reflection.AssemblyName
        Get
            ' The name of the assembly that holds this form's type.
            Return Me.GetType.Assembly.GetName()
        End Get
    End Property
    ' The demo version reads the report strings file from the program's folder (ProjectFolder holds no trailing separator).
    Private ReadOnly Property PROJECT_DIR As String
        Get
            ' A backslash is appended so file names can be joined directly.
            Return UnitConversions.ProjectFolder & "\"
        End Get
    End Property
    ' The report strings file names its section strings like its result and curve strings (resultID1, curveID1 …).
    Private Const strSection As String = "sectionID"
End Class
