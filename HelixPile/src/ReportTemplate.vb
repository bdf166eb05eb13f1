' Holds the settings of one report layout (which sections appear, which detail indices and stage
' graphs are selected, five building-detail flags and a logo path) and moves them to and from XML.
' writeXMLString and writeXML emit the same TEMPLATE element tree, save writes the string form to
' a file, and load feeds a file's text to readXMLString, while readXML reads a TEMPLATE node
' already parsed into a DOM. Both readers first replace sections, detailResults and stageGraphs,
' then fill them from the elements they meet. The flags and logo path keep their current values
' unless the XML sets them. The shared members list the .REP files in the application directory
' and open a report preview from one of them.
Imports System.Text
Imports System.Xml

Public Class ReportTemplate
    ''' <summary>
    ''' The report's section list. New fills it with every ReportSection member in declaration
    ''' order, and both readers swap in a new empty list before adding what the XML names.
    ''' </summary>
    Public sections As SectionList = Nothing
    ''' <summary>
    ''' Selection of detail indices plus the USESTEP and STEPS values. Only indices whose getDetail
    ''' is True are written, each as a NODE element.
    ''' </summary>
    Public detailResults As DetailResult = Nothing
    ''' <summary>
    ''' Graph groups for stage results. The writers emit one STAGEGRAPH per slot from lower to upper
    ''' bound, and readXMLString rebuilds the array with one slot per STAGEGRAPH element it meets.
    ''' </summary>
    Public stageGraphs() As StageGraph = Nothing
    ''' <summary>
    ''' These five building-detail flags are written under BLDDETAILS as Boolean.ToString text.
    ''' readXMLString sets each to True only when the text equals True.ToString exactly.
    ''' </summary>
    Public showBldGeneralWallDetails As Boolean = True
    Public showBldFloorDetails As Boolean = False
    Public showBldColumnDetails As Boolean = False
    Public showBldFootingDetails As Boolean = False
    Public showBldWallDetails As Boolean = False


    ''' <summary>
    ''' Starts as the logo path FRM_Reports gives as default. It is written as LOGOFILE, and a
    ''' reader leaves it unchanged when the XML has no LOGOFILE element.
    ''' </summary>
    Public logoFile As String = FRM_Reports.defaultLogoFile

    ''' <summary>
    ''' Not part of the XML form. launchFromFile takes a parameter of the same name rather than
    ''' reading this field.
    ''' </summary>
    Public OptionIncludeWallElementsB As Boolean = True

    ' The sections a new template lists; no file gives their codes, so they are numbered in the order New adds them.
    Public Enum ReportSection
        ''' <summary>
        ''' TitlePage is 0 and InstalationTorque is 9. Both readers parse each SECTION text as an
        ''' integer and pass it to addSection, so inserting or reordering members shifts the meaning
        ''' of templates already saved.
        ''' </summary>
        TitlePage
        TableOfContents
        ModelDescription
        ModelForHelixPiles
        ModelBuilding
        LoadCases
        Stages
        IdealResults
        DetailedResultsMainText
        InstalationTorque
    End Enum

    ''' <summary>
    ''' Builds the starting template: all ten sections in enum order, every detail index selected,
    ''' and four stage graph groups with fixed graph indices.
    ''' </summary>
    Public Sub New()
        sections = New SectionList
        sections.addSection(ReportSection.TitlePage)
        sections.addSection(ReportSection.TableOfContents)
        sections.addSection(ReportSection.ModelDescription)
        sections.addSection(ReportSection.ModelForHelixPiles)
        sections.addSection(ReportSection.ModelBuilding)
        sections.addSection(ReportSection.LoadCases)
        sections.addSection(ReportSection.Stages)
        sections.addSection(ReportSection.IdealResults)
        sections.addSection(ReportSection.DetailedResultsMainText)
        sections.addSection(ReportSection.InstalationTorque)

        ' DetailResult is created with the same arguments the readers use. Then every index from 0
        ' to count-1 is marked selected, so a fresh template includes all details.
        detailResults = New DetailResult(True, 2)
        For i As Integer = 0 To detailResults.count() - 1 Step 1
            detailResults.setDetail(i, True)
        Next

        ' ReDim with upper bound 14 gives slots 0 to 14. The lines below fill slots 0 to 3, each
        ' with its title constant, an empty description and the graph indices passed to setGraph.
        ReDim stageGraphs(14)
        stageGraphs(0) = New StageGraph(True, Res.RSG_General_Load_Diagram, "")
        stageGraphs(0).setGraph(0, True)
        stageGraphs(0).setGraph(1, True)
        stageGraphs(0).setGraph(2, True)
        stageGraphs(0).setGraph(3, True)
        stageGraphs(0).setGraph(18, True)
        stageGraphs(1) = New StageGraph(True, Res.RSG_Longitudinal_Force, "")
        stageGraphs(1).setGraph(15, True)
        stageGraphs(2) = New StageGraph(True, Res.RSG_Bending_Moment_and_Shear, "")
        stageGraphs(2).setGraph(17, True)
        stageGraphs(3) = New StageGraph(True, Res.RSG_Momenty, "")
        stageGraphs(3).setGraph(16, True)
    End Sub

    ''' <summary>
    ''' Reads FRM_Reports.defaultTemplate and returns it, so nothing in this instance is used for
    ''' the result.
    ''' </summary>
    Public Function defaultTemplate() As ReportTemplate
        defaultTemplate = FRM_Reports.defaultTemplate
    End Function

    ''' <summary>
    ''' Serialises the template to an indented XML string. TEMPLATE holds SECTIONS, DETAILS,
    ''' BLDDETAILS, LOGOFILE and STAGEGRAPHS in that order, the layout readXMLString walks. Any
    ''' exception makes it return an empty string instead of partial XML.
    ''' </summary>
    Public Function writeXMLString() As String
        Dim stringBuilder As New StringBuilder
        Dim settings As XmlWriterSettings = Nothing
        Try
            settings = New XmlWriterSettings()
            settings.Indent = True
            settings.IndentChars = ("  ")
            settings.Encoding = New UTF8Encoding
            Dim w As XmlWriter = XmlWriter.Create(stringBuilder, settings)
            w.WriteStartElement("TEMPLATE")

            w.WriteStartElement("SECTIONS")
            For i As Integer = 0 To sections.count() - 1 Step 1
                w.WriteElementString("SECTION", sections.getSection(i))
            Next
            w.WriteEndElement()

            w.WriteStartElement("DETAILS")
            ' Unlike the detail selection, USESTEP and STEPS are written every time.
            ' Boolean.ToString gives the exact text readXMLString compares against, so the value
            ' round-trips.
            w.WriteElementString("USESTEP", CStr(detailResults.useStep.ToString))
            w.WriteElementString("STEPS", CStr(detailResults.steps.ToString))
            ' Only selected indices are stored. With count 5 and indices 1 and 3 selected, two
            ' NODE elements holding 1 and 3 are written, and the reader sets those two back to
            ' True.
            For i As Integer = 0 To detailResults.count() - 1 Step 1
                If detailResults.getDetail(i) Then
                    w.WriteElementString("NODE", i)
                End If
            Next
            w.WriteEndElement()


            w.WriteStartElement("BLDDETAILS")
            w.WriteElementString("showBldGeneralWallDetails", CStr(showBldGeneralWallDetails.ToString))
            w.WriteElementString("showBldFloorDetails", CStr(showBldFloorDetails.ToString))
            w.WriteElementString("showBldColumnDetails", CStr(showBldColumnDetails.ToString))
            w.WriteElementString("showBldFootingDetails", CStr(showBldFootingDetails.ToString))
            w.WriteElementString("showBldWallDetails", CStr(showBldWallDetails.ToString))

            w.WriteEndElement()

            ' LOGOFILE sits directly under TEMPLATE, not inside BLDDETAILS.
            w.WriteElementString("LOGOFILE", logoFile)

            w.WriteStartElement("STAGEGRAPHS")
            ' A Nothing array still produces an empty STAGEGRAPHS element, which readXMLString
            ' turns back into a Nothing array.
            If Not stageGraphs Is Nothing Then
                Dim lb As Integer = stageGraphs.GetLowerBound(0)
                For i As Integer = lb To stageGraphs.GetUpperBound(0) Step 1
                    w.WriteStartElement("STAGEGRAPH")
                    w.WriteElementString("PRINT", stageGraphs(i).print.ToString())
                    w.WriteElementString("TITLE", stageGraphs(i).title)
                    w.WriteElementString("DESCR", stageGraphs(i).descr)
                    ' As with details, only graph indices whose getGraph is True become ITEM
                    ' elements. A group with graphs 0 and 18 set yields ITEM 0 and ITEM 18.
                    For j As Integer = 0 To stageGraphs(i).graphCount() - 1 Step 1
                        If stageGraphs(i).getGraph(j) Then
                            w.WriteElementString("ITEM", j.ToString)
                        End If
                    Next
                    w.WriteEndElement()
                Next
            End If
            w.WriteEndElement()


            w.WriteEndElement()
            ' Flush and Close must run before the StringBuilder is read, or text still buffered in
            ' the writer would be missing from the result.
            w.Flush()
            w.Close()
        Catch ex As Exception
            Return ""
        End Try
        Return stringBuilder.ToString
    End Function
    ''' <summary>
    ''' Writes the same TEMPLATE tree into a writer the caller owns and leaves that writer open, so
    ''' the template can sit inside a larger document. An exception ends writing silently, leaving
    ''' whatever was already emitted in the caller's writer.
    ''' </summary>
    Public Sub writeXML(ByRef Writer As System.Xml.XmlWriter)
        Dim stringBuilder As New StringBuilder
        Try
            Writer.WriteStartElement("TEMPLATE")

            Writer.WriteStartElement("SECTIONS")
            For i As Integer = 0 To sections.count() - 1 Step 1
                Writer.WriteElementString("SECTION", sections.getSection(i))
            Next
            Writer.WriteEndElement()

            Writer.WriteStartElement("DETAILS")
            Writer.WriteElementString("USESTEP", CStr(detailResults.useStep.ToString))
            Writer.WriteElementString("STEPS", CStr(detailResults.steps.ToString))
            For i As Integer = 0 To detailResults.count() - 1 Step 1
                If detailResults.getDetail(i) Then
                    Writer.WriteElementString("NODE", i)
                End If
            Next
            Writer.WriteEndElement()

            Writer.WriteStartElement("BLDDETAILS")
            Writer.WriteElementString("showBldGeneralWallDetails", CStr(showBldGeneralWallDetails.ToString))
            Writer.WriteElementString("showBldFloorDetails", CStr(showBldFloorDetails.ToString))
            Writer.WriteElementString("showBldColumnDetails", CStr(showBldColumnDetails.ToString))
            Writer.WriteElementString("showBldFootingDetails", CStr(showBldFootingDetails.ToString))
            Writer.WriteElementString("showBldWallDetails", CStr(showBldWallDetails.ToString))
            Writer.WriteEndElement()

            Writer.WriteElementString("LOGOFILE", logoFile)

            Writer.WriteStartElement("STAGEGRAPHS")
            If Not stageGraphs Is Nothing Then
                Dim lb As Integer = stageGraphs.GetLowerBound(0)
                For i As Integer = lb To stageGraphs.GetUpperBound(0) Step 1
                    Writer.WriteStartElement("STAGEGRAPH")
                    Writer.WriteElementString("PRINT", stageGraphs(i).print.ToString())
                    Writer.WriteElementString("TITLE", stageGraphs(i).title)
                    Writer.WriteElementString("DESCR", stageGraphs(i).descr)
                    For j As Integer = 0 To stageGraphs(i).graphCount() - 1 Step 1
                        If stageGraphs(i).getGraph(j) Then
                            Writer.WriteElementString("ITEM", j.ToString)
                        End If
                    Next
                    Writer.WriteEndElement()
                Next
            End If
            Writer.WriteEndElement()


            Writer.WriteEndElement()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the template from XML text with a forward-only reader, matching elements by name
    ''' wherever they occur rather than by their parent. Returns False on any exception and keeps
    ''' the fields read up to that point.
    ''' </summary>
    Public Function readXMLString(ByRef xml As String) As Boolean
        Try
            ' Sections, details and graphs are reset before reading so the XML replaces the
            ' defaults instead of adding to them. The five flags and logoFile are not reset.
            sections = New SectionList
            detailResults = New DetailResult(True, 2)
            stageGraphs = Nothing

            Dim reader = XmlReader.Create(New System.IO.StringReader(xml))
            While reader.Read()
                If reader.NodeType = XmlNodeType.Element Then
                    Select Case reader.Name
                        Case "SECTION"
                            ' Each value case steps once from the start tag to its text node and
                            ' takes that node's Value. Here the number goes to addSection as a
                            ' ReportSection integer.
                            reader.Read()
                            ' Convert.ToInt32 throws on non-numeric text, which ends the read and
                            ' makes the function return False.
                            Dim sectionT As Integer = Convert.ToInt32(reader.Value)
                            sections.addSection(sectionT)

                        Case "NODE"
                            reader.Read()
                            Dim v As Integer = Convert.ToInt32(reader.Value)
                            detailResults.setDetail(v, True)

                        Case "USESTEP"
                            reader.Read()
                            Dim v As String = reader.Value
                            ' The comparison is exact, so text such as true or 1 yields False.
                            If v = True.ToString Then
                                detailResults.useStep = True
                            Else
                                detailResults.useStep = False
                            End If

                        Case "showBldGeneralWallDetails"
                            reader.Read()
                            Dim v As String = reader.Value
                            If v = True.ToString Then
                                showBldGeneralWallDetails = True
                            Else
                                showBldGeneralWallDetails = False
                            End If

                        Case "showBldFloorDetails"
                            reader.Read()
                            Dim v As String = reader.Value
                            If v = True.ToString Then
                                showBldFloorDetails = True
                            Else
                                showBldFloorDetails = False
                            End If

                        Case "showBldColumnDetails"
                            reader.Read()
                            Dim v As String = reader.Value
                            If v = True.ToString Then
                                showBldColumnDetails = True
                            Else
                                showBldColumnDetails = False
                            End If

                        Case "showBldFootingDetails"
                            reader.Read()
                            Dim v As String = reader.Value
                            If v = True.ToString Then
                                showBldFootingDetails = True
                            Else
                                showBldFootingDetails = False
                            End If

                        Case "showBldWallDetails"
                            reader.Read()
                            Dim v As String = reader.Value
                            If v = True.ToString Then
                                showBldWallDetails = True
                            Else
                                showBldWallDetails = False
                            End If

                        Case "LOGOFILE"
                            reader.Read()
                            logoFile = reader.Value

                        Case "STEPS"
                            reader.Read()
                            Dim steps As Integer = Convert.ToInt32(reader.Value)
                            detailResults.steps = steps

                        ' Each STAGEGRAPH grows the array by one slot and fills it, so the first
                        ' gets index 0 and a third gets index 2. ReDim Preserve keeps the groups
                        ' already read.
                        Case "STAGEGRAPH"
                            Dim upper As Integer
                            If stageGraphs Is Nothing Then
                                upper = 0
                            Else
                                upper = stageGraphs.GetUpperBound(0) + 1
                            End If
                            ReDim Preserve stageGraphs(upper)
                            stageGraphs(upper) = New StageGraph("")
                            ' The inner loop consumes children up to this STAGEGRAPH's end tag.
                            ' PRINT, TITLE, DESCR and ITEM are therefore only matched inside a
                            ' group, and the outer loop resumes after it.
                            While reader.Read And (reader.NodeType = XmlNodeType.EndElement And reader.Name = "STAGEGRAPH") = False
                                If reader.NodeType = XmlNodeType.Element Then
                                    If reader.Name = "PRINT" Then
                                        reader.Read()
                                        Dim v As String = reader.Value
                                        If v = True.ToString Then
                                            stageGraphs(upper).print = True
                                        Else
                                            stageGraphs(upper).print = False
                                        End If
                                    ElseIf reader.Name = "TITLE" Then
                                        reader.Read()
                                        stageGraphs(upper).title = reader.Value
                                    ElseIf reader.Name = "DESCR" Then
                                        reader.Read()
                                        stageGraphs(upper).descr = reader.Value
                                    ElseIf reader.Name = "ITEM" Then
                                        reader.Read()
                                        ' ITEM text is a graph index, passed to setGraph as
                                        ' selected.
                                        Dim i As Integer = Convert.ToInt32(reader.Value)
                                        stageGraphs(upper).setGraph(i, True)
                                    End If
                                End If
                            End While
                    End Select
                End If
            End While
            reader.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Reads a TEMPLATE element already loaded into a DOM, looking only at its direct children and
    ''' their children by local name. No exception is caught here, so unconvertible text stops the
    ''' read and reaches the caller.
    ''' </summary>
    Public Sub readXML(ByRef xml As Xml.XmlNode)
        sections = New SectionList
        detailResults = New DetailResult(True, 2)
        stageGraphs = Nothing

        For Each xmlchild As Xml.XmlNode In xml.ChildNodes
            Select Case xmlchild.LocalName
                Case "SECTIONS"
                    For Each xmlchild2 As Xml.XmlNode In xmlchild.ChildNodes
                        If xmlchild2.LocalName = "SECTION" Then
                            Dim sectionT As Integer = Convert.ToInt32(xmlchild2.InnerText)
                            sections.addSection(sectionT)
                        End If
                    Next
                Case "DETAILS"
                    For Each xmlchild2 As Xml.XmlNode In xmlchild.ChildNodes
                        Select Case xmlchild2.LocalName
                            Case "NODE"
                                Dim d As Integer = Convert.ToInt32(xmlchild2.InnerText)
                                detailResults.setDetail(d, True)
                            Case "USESTEP"
                                ' CBool converts True or False text and throws on text it cannot
                                ' convert, unlike the plain string comparison in readXMLString.
                                detailResults.useStep = CBool(xmlchild2.InnerText)
                            Case "STEPS"
                                detailResults.steps = CInt(xmlchild2.InnerText)
                        End Select
                    Next
                Case "BLDDETAILS"
                    For Each xmlchild2 As Xml.XmlNode In xmlchild.ChildNodes
                        Select Case xmlchild2.LocalName
                            Case "showBldGeneralWallDetails"
                                showBldGeneralWallDetails = CBool(xmlchild2.InnerText)
                            Case "showBldFloorDetails"
                                showBldFloorDetails = CBool(xmlchild2.InnerText)
                            Case "showBldColumnDetails"
                                showBldColumnDetails = CBool(xmlchild2.InnerText)
                            Case "showBldFootingDetails"
                                showBldFootingDetails = CBool(xmlchild2.InnerText)
                            Case "showBldWallDetails"
                                showBldWallDetails = CBool(xmlchild2.InnerText)
                        End Select
                    Next
                ' LOGOFILE is read only as a direct child of the node passed in.
                Case "LOGOFILE"
                    logoFile = xmlchild.InnerText

                Case "STAGEGRAPHS"
                    Dim upper As Integer
                    If stageGraphs Is Nothing Then
                        upper = 0
                    Else
                        upper = stageGraphs.GetUpperBound(0) + 1
                    End If
                    ReDim Preserve stageGraphs(upper)
                    stageGraphs(upper) = New StageGraph("")

                    For Each xmlchild2 As Xml.XmlNode In xmlchild.ChildNodes
                        Select Case xmlchild2.LocalName
                            Case "PRINT"
                                stageGraphs(upper).print = CBool(xmlchild2.InnerText)
                            Case "TITLE"
                                stageGraphs(upper).title = xmlchild2.InnerText
                            Case "DESCR"
                                stageGraphs(upper).descr = xmlchild2.InnerText
                            Case "ITEM"
                                Dim i As Integer = Convert.ToInt32(xmlchild2.InnerText)
                                stageGraphs(upper).setGraph(i, True)
                        End Select
                    Next
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Writes the XML string to fileName, replacing any existing file. An exception creating or
    ''' writing the file returns False.
    ''' </summary>
    Public Function save(ByRef fileName As String) As Boolean
        Try
            Dim writer As New System.IO.StreamWriter(fileName)
            writer.WriteLine(writeXMLString())
            writer.Close()
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Reads the whole file and returns readXMLString's result. An exception while opening or
    ''' reading the file returns False before the template is touched.
    ''' </summary>
    Public Function load(ByRef fileName As String) As Boolean
        Try
            Dim reader As New System.IO.StreamReader(fileName)
            Dim result As Boolean = readXMLString(reader.ReadToEnd())
            reader.Close()
            Return result
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lists the .REP files in the application directory and cuts each path down to a name: the
    ''' part after the last backslash, minus its last 16 characters. For a file name of 20
    ''' characters the first 4 are kept, and a name shorter than 16 characters makes Substring
    ''' throw.
    ''' </summary>
    Public Shared Function getTemplateList() As String()
        Dim list() As String = System.IO.Directory.GetFiles(ReportModule.TextBlocks.AppDirectory + "", "*.REP")
        If list Is Nothing = False Then
            For i As Integer = 0 To list.Length - 1 Step 1
                Dim qq As Integer = list(i).LastIndexOf("\") + 1
                list(i) = list(i).Substring(qq, list(i).Length - qq - 16)
            Next
        End If
        getTemplateList = list
    End Function

    ''' <summary>
    ''' Builds the path to a .REP file in the application directory from name and asks ReportModule
    ''' for a report using the selected load case. If a report comes back, it is shown in a preview
    ''' centred on screen. As a Shared method it uses no instance state, and its
    ''' OptionIncludeWallElementsB parameter hides the field of that name.
    ''' </summary>
    Public Shared Sub launchFromFile(ByRef name As String, ByVal OptionIncludeWallElementsB As Boolean)
        Dim path As String = ReportModule.TextBlocks.AppDirectory + "" + name + ".REP"
        Dim report As DevExpress.XtraReports.UI.XtraReport = ReportModule.createReportFromTemplate(path, UnitConversions.SelectedLoadCase, True, True, OptionIncludeWallElementsB)
        If report Is Nothing = False Then

            Dim printTool As New DevExpress.XtraReports.UI.ReportPrintTool(report)
            ' SaveState is turned off on the preview form before ShowPreviewDialog, which blocks
            ' until the preview is closed.
            printTool.PreviewForm.SaveState = False
            printTool.PreviewForm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            printTool.ShowPreviewDialog()
        End If
    End Sub

    ' The titles of the default stage graphs (Res.RSG_*): no resource file of the program holds them, so
    ' each reads as its own name (as the program's other resource strings without a file do). Nested here
    ' so that the name Res, a local in many files, means this class only in the template.
    Private NotInheritable Class Res
        Public Const RSG_General_Load_Diagram As String = "RSG_General_Load_Diagram"
        Public Const RSG_Longitudinal_Force As String = "RSG_Longitudinal_Force"
        Public Const RSG_Bending_Moment_and_Shear As String = "RSG_Bending_Moment_and_Shear"
        Public Const RSG_Momenty As String = "RSG_Momenty"
    End Class

End Class
