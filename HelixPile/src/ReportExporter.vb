''' <summary>
''' Turns task-versus-file results and batch data into string grids, DataGridView displays and XML.
''' ResultTable keeps task names, file names and a task-by-file Boolean grid. ResetFromArrayFiles
''' sizes these, GenerateArrayText turns the grid into Yes/No text with the file name in the first
''' column, and PopulateDataGrid shows that text in green and red cells. CreateXMLNodeDS writes one
''' cross_sections element from design sections and a summary table. RetrieveXMLreaderDS reads
''' cross_section elements back into DesignSection objects, whose parallel arrays are sized from a
''' count element before data elements fill them, and SummaryRow grids colour each measured and
''' expected pair by whether they match.
''' </summary>
Public Module ReportExporter
    Public IsEnabled As Boolean

    Friend Class ResultTable
        Public Title As String
        Public FileNames() As String
        Public TaskNames() As String
        ''' <summary>
        ''' Indexed as (task, file). GenerateArrayText takes its bounds from this array alone, so
        ''' TaskNames and FileNames must be sized to match it, as ResetFromArrayFiles does.
        ''' </summary>
        Public CellFlags(,) As Boolean

        Sub New(ByVal size As Integer)
        End Sub

        ''' <summary>
        ''' Replaces TaskNames with a new array of the same bounds and copies each entry, so later
        ''' changes to the caller's array do not reach this table. An empty input array, with upper
        ''' bound -1, leaves TaskNames empty, and a Nothing input throws at GetUpperBound.
        ''' </summary>
        Sub ResetTasks(ByRef tasks() As String)
            Dim index As Integer
            Dim upper As Integer


            upper = tasks.GetUpperBound(0)
            ReDim Me.TaskNames(upper)


            For index = 0 To upper
                Me.TaskNames(index) = tasks(index)
            Next

        End Sub

        ''' <summary>
        ''' Task names are stored on this instance, but the flag grid and the file names go to the
        ''' table argument, so callers pass this same table to keep all three consistent. The flag
        ''' grid is recreated all False, so every cell reads No until a flag is set.
        ''' </summary>
        Sub ResetFromArrayFiles(ByRef files() As IO.FileInfo, ByRef table As ReportExporter.ResultTable, ByRef tasks() As String)
            Dim taskUpper As Integer
            Dim fileUpper As Integer
            Dim file As IO.FileInfo

            ' Determines the number of tasks
            Call ResetTasks(tasks)
            ' Counting with For Each leaves the upper bound rather than the count: four files give
            ' 3, and no files give -1.
            fileUpper = -1
            For Each file In files
                fileUpper = fileUpper + 1
            Next file
            taskUpper = tasks.GetUpperBound(0)
            ' Example: three tasks and four files give a grid with bounds (2, 3), which is 3 by 4
            ' cells.
            ReDim table.CellFlags(taskUpper, fileUpper)
            ReDim table.FileNames(fileUpper)

            ' Reset so that the second pass writes each name at the same index the first pass
            ' counted.
            fileUpper = -1
            For Each file In files
                fileUpper = fileUpper + 1
                table.FileNames(fileUpper) = file.Name
            Next
        End Sub

        ''' <summary>
        ''' Builds the text grid from this table, then adds one unnamed leading column for file
        ''' names and one column per task name. The grid columns only line up with the text columns
        ''' while TaskNames has as many entries as the first dimension of CellFlags.
        ''' </summary>
        Sub PopulateDataGrid(ByRef grid As System.Windows.Forms.DataGridView)
            Dim column As Integer
            Dim columnUpper As Integer
            Dim cells(,) As String
            Dim row As Integer
            Dim upper As Integer

            Call grid.Rows.Clear()
            Call grid.Columns.Clear()

            ' Me is passed as the table, so the text comes from this instance's own CellFlags and
            ' FileNames.
            Call GenerateArrayText(cells, Me)

            columnUpper = cells.GetUpperBound(0)

            ' Definition of the column headers
            Call grid.Columns.Add("", "")                          ' Task number        (  0 )
            ' Definition of the extra headers

            upper = Me.TaskNames.GetUpperBound(0)
            For column = 0 To upper
                Call grid.Columns.Add("task" & column, Me.TaskNames(column))         ' Task
            Next
            ' Definition of the rows
            upper = cells.GetUpperBound(1)
            ' Adds all rows at once so that every row index the loop writes to already exists.
            Call grid.Rows.Add(upper + 1)
            For row = 0 To upper                 '  Case of the loading conditions
                For column = 0 To columnUpper        '  tasks
                    grid.Item(column, row).Value = cells(column, row)
                    ' The test ignores case, so Yes cells turn green and No cells turn red. The
                    ' file-name column is tinted only if a name itself reads yes or no.
                    If cells(column, row).ToUpper = "YES" Then grid.Rows(row).Cells(column).Style.BackColor = Color.LightGreen
                    If cells(column, row).ToUpper = "NO" Then grid.Rows(row).Cells(column).Style.BackColor = Color.Red
                Next


            Next
        End Sub

        ''' <summary>
        ''' Rebuilds the array as (column, row). Column 0 holds the file name and column t+1 holds
        ''' the flag of task t, with one row per file. Example: two tasks and three files give
        ''' bounds (2, 2), and cells(1, 0) is Yes when CellFlags(0, 0) is True.
        ''' </summary>
        Sub GenerateArrayText(ByRef cells(,) As String, ByRef table As ReportExporter.ResultTable)
            Dim fileIndex As Integer
            Dim columnUpper As Integer
            Dim fileUpper As Integer
            Dim taskUpper As Integer
            Dim taskIndex As Integer
            Dim column As Integer

            ' this procedure do only one summary table.... This generates a character table, from which the table in the datagrid can be generated

            fileUpper = table.CellFlags.GetUpperBound(1)      ' files
            taskUpper = table.CellFlags.GetUpperBound(0)  ' tasks


            columnUpper = taskUpper + 1 ' columns

            ReDim cells(columnUpper, fileUpper)  ' number of columns, number of rows

            ' Definition of the extra headers
            For fileIndex = 0 To fileUpper
                cells(0, fileIndex) = table.FileNames(fileIndex)
                ' Definition of the rows
                For taskIndex = 0 To taskUpper
                    column = taskIndex + 1
                    ' Any False flag becomes No, including a flag never set after the grid was
                    ' sized.
                    If table.CellFlags(taskIndex, fileIndex) Then cells(column, fileIndex) = "Yes" Else cells(column, fileIndex) = "No"
                Next taskIndex
            Next fileIndex
        End Sub
        ''' <summary>
        ''' Asks for a folder, starting from My Documents. On OK it passes the two fixed file names
        ''' inside that folder, together with the folder itself, to LogFile.CompareBatchFiles.
        ''' Cancelling does nothing, and exceptions raised inside the Try are caught with no further
        ''' action.
        ''' </summary>
        Sub CompareBatchFiles()
            Dim logFile As FileUtilities.LogFile
            Dim dialog As FolderBrowserDialog
            Dim result As System.Windows.Forms.DialogResult
            Dim scriptPath As String
            Dim batchPath As String
            Dim folder As String


            logFile = New FileUtilities.LogFile

            dialog = New FolderBrowserDialog
            dialog.RootFolder = Environment.SpecialFolder.MyDocuments
            dialog.Description = "Select the working directory"
            result = dialog.ShowDialog
            Try
                If result = DialogResult.OK Then
                    folder = dialog.SelectedPath
                    scriptPath = folder & "\Batch_Linux.sh"
                    batchPath = folder & "\batch.xml"
                    Call logFile.CompareBatchFiles(scriptPath, batchPath, folder)
                End If
            Catch ex As Exception

            End Try


        End Sub
        ''' <summary>
        ''' Creates inventory.xml, a relative name resolved against the process's current directory,
        ''' as UTF-8 with a standalone declaration and two-space indentation, then closes the
        ''' writer.
        ''' </summary>
        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim writer As System.Xml.XmlTextWriter

            ' Opens a .XML file
            writer = New System.Xml.XmlTextWriter("inventory.xml", System.Text.Encoding.UTF8)
            ' Initiates the document
            writer.WriteStartDocument(True)
            ' Give formatting type
            writer.Formatting = System.Xml.Formatting.Indented
            writer.Indentation = 2
            ' Ends the document
            writer.WriteEndElement()
            writer.WriteEndDocument()
            writer.Close()


        End Sub

        ''' <summary>
        ''' Writes a single cross_sections element, so the caller must have started the document and
        ''' must close it. The database text joins three fields of the first section, so sections
        ''' must hold at least one entry. Each task child pairs a section with the summary entries
        ''' at the same index.
        ''' </summary>
        Sub CreateXMLNodeDS(ByRef writer As System.Xml.XmlTextWriter, ByRef sections() As SummaryTableBuilder.DesignSection, ByRef batchName As String)

            Dim index As Integer
            ' batchName        batch name
            ' write the data set

            Call writer.WriteStartElement("cross_sections")
            Call writer.WriteAttributeString("batch_file", batchName)
            Call writer.WriteElementString("database", sections(0).ProjectInfo.d & " " & sections(0).ProjectInfo.pan & " " & sections(0).ProjectInfo.b) ' this information can be retrieved directly from the .db file
            ' This is the upper bound, not the count: three sections write 2.
            Call writer.WriteElementString("tasks", CStr(sections.GetUpperBound(0)))
            Dim extendedView As Boolean
            Dim summary(,) As String
            extendedView = False
            ' The summary is built from the project's own design sections rather than from the
            ' sections argument, yet it is read by the same index as sections, so both lists are
            ' expected to line up.
            Call SummaryTableBuilder.CreateSummaryTableAllDesignSectionsExtendedView(CountryLookup.Project3D.DesignSections, summary, extendedView, CountryLookup.Project3D)
            For index = 0 To sections.GetUpperBound(0)
                Call writer.WriteStartElement("task")
                Call writer.WriteElementString("index", CStr(index))
                Call writer.WriteElementString("file", sections(index).Name)
                ' this information must be exported as string..... 0, -1
                Call writer.WriteElementString("calculated", sections(index).IsCalculated.ToString)
                ' Summary columns 2, 4 and 13 (first index) become Mc, Mt_max and R_max. An empty
                ' cell is replaced by one space before writing, so these elements never carry
                ' empty text, and the replacement also changes the local summary array.
                If summary(2, index) = "" Then summary(2, index) = " "
                Call writer.WriteElementString("Mc", summary(2, index))
                If summary(4, index) = "" Then summary(4, index) = " "
                Call writer.WriteElementString("Mt_max", summary(4, index))
                If summary(13, index) = "" Then summary(13, index) = " "
                Call writer.WriteElementString("R_max", summary(13, index))
                Call writer.WriteEndElement()
            Next index
            Call writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Loads the file; on failure it shows the full exception text in a message box and
        ''' returns. It then visits every task element at any depth, reading its index attribute and
        ''' the text of its first two children. The per-node Try lets a node that lacks the
        ''' attribute or a second child be passed over while the loop continues.
        ''' </summary>
        Sub RetrieveXMLbatcth(ByRef fileName As String)
            Dim document As System.Xml.XmlDocument
            Dim nodes As System.Xml.XmlNodeList
            Dim node As System.Xml.XmlNode
            Dim index As String
            Dim firstText As String
            Dim secondText As String

            document = New System.Xml.XmlDocument
            Try
                ' Create an XML reader for this file.
                document.Load(fileName)
            Catch ex As System.Exception
                MsgBox(ex.ToString)
                Exit Sub
            End Try


            nodes = document.SelectNodes("//task")
            ' read the nodes
            ' loop through the nodes

            For Each node In nodes
                Try
                    index = node.Attributes.GetNamedItem("index").Value
                    firstText = node.ChildNodes.Item(0).InnerText
                    secondText = node.ChildNodes.Item(1).InnerText
                Catch ex As Exception
                End Try
            Next

        End Sub
        Sub RetrieveXMLnodeDS(ByRef document As System.Xml.XmlDocument, ByRef table As ReportExporter.ResultTable)
        End Sub
        ''' <summary>
        ''' Reads every cross_section element into a new DesignSection, taking Id from its index
        ''' attribute. A section's arrays only exist after its count child has called ResetNDS, so
        ''' count must come before data. Otherwise the first write into a data array fails, the
        ''' per-child Try catches it, and the rest of that data element is skipped.
        ''' </summary>
        Sub RetrieveXMLreaderDS(ByVal fileName As String, ByRef sections() As ReportExporter.DesignSection)

            ' Retrieves all the DS for a particular route

            Dim document As System.Xml.XmlDocument
            Dim sectionNodes As System.Xml.XmlNodeList
            Dim childNodes As System.Xml.XmlNodeList
            Dim childIndex As Integer
            Dim sectionIndex As Integer
            Dim dataIndex As Integer
            Dim itemIndex As Integer
            Dim count As Integer
            Dim text As String


            ' Open an XML file of the project
            document = New System.Xml.XmlDocument


            Try
                ' Create an XML reader for this file.
                document.Load(fileName)
                ' data sets
                sectionNodes = document.GetElementsByTagName("cross_section")
            Catch ex As System.Exception
                MsgBox(ex.ToString)
            End Try

            ' The result starts as Nothing and grows by one with ReDim Preserve per element. A
            ' file with no cross_section elements, or one that failed to load, therefore leaves
            ' sections as Nothing.
            sections = Nothing
            count = -1
            If sectionNodes Is Nothing Then Exit Sub
            For sectionIndex = 0 To sectionNodes.Count - 1

                ' A cross_section without an index attribute throws here, outside any Try, and
                ' ends the whole read with an exception.
                text = sectionNodes.Item(sectionIndex).Attributes.Item("index").Value
                count = count + 1
                ReDim Preserve sections(count)
                sections(count) = New ReportExporter.DesignSection
                sections(count).Id = text

                ' Loads one data set
                ' determines the number of items to obtain
                childNodes = sectionNodes(sectionIndex).ChildNodes
                itemIndex = -1
                For childIndex = 0 To childNodes.Count - 1

                    Try
                        text = childNodes(childIndex).Name.ToString
                        Select Case text
                            Case "unit"
                                sections(count).Units = childNodes(childIndex).InnerText
                            Case "count"
                                text = childNodes(childIndex).InnerText
                                ' CInt rejects non-numeric text; the Try then skips this child and
                                ' leaves the arrays unsized. A count of 3 gives slots 0 to 3.
                                sections(count).SectionCount = CInt(text)
                                Call sections(count).ResetNDS(sections(count).SectionCount)
                            Case "data"
                                Dim dataNodes As System.Xml.XmlNodeList
                                dataNodes = childNodes(childIndex).ChildNodes
                                ' Within one data element, each index child sets the slot that the
                                ' following fields write to, and fields that come before any index
                                ' child go to slot 0. An index above the count throws and ends
                                ' that data element.
                                itemIndex = 0
                                For dataIndex = 0 To dataNodes.Count - 1
                                    Select Case dataNodes(dataIndex).Name
                                        Case "index"
                                            itemIndex = CInt(dataNodes.Item(dataIndex).InnerText)
                                        Case "task_file"
                                            sections(count).Labels(itemIndex) = dataNodes.Item(dataIndex).InnerText
                                        Case "is_calculated"
                                            ' CBool accepts True or False text or numeric text,
                                            ' where 0 gives False and any other number gives True.
                                            sections(count).IsCalculated(itemIndex) = CBool(dataNodes.Item(dataIndex).InnerText)
                                        Case "message"
                                            sections(count).Notes(itemIndex) = dataNodes.Item(dataIndex).InnerText
                                        Case "Mmax"
                                            sections(count).Mmax(itemIndex) = dataNodes.Item(dataIndex).InnerText
                                        Case "Rmax"
                                            sections(count).Rmax(itemIndex) = dataNodes.Item(dataIndex).InnerText
                                    End Select
                                Next


                        End Select

                    Catch ex As System.Exception
                    End Try
                Next
            Next

        End Sub
    End Class

    ''' <summary>
    ''' Holds one cross section as five arrays indexed alike, with one slot per item.
    ''' </summary>
    Public Class DesignSection
        Public Id As String                        ' Route index
        Public Units As String                     ' Length units
        Public SectionCount As Integer                      '  number of data
        Public Labels() As String
        Public Notes() As String
        Public Mmax() As String
        Public Rmax() As String
        Public IsCalculated() As Boolean
        ''' <summary>
        ''' Reallocates all five arrays with upper bound count, so a count of 2 gives three slots
        ''' (0, 1, 2); earlier contents are discarded.
        ''' </summary>
        Sub ResetNDS(ByRef count As Integer)
            ReDim Me.Labels(count)
            ReDim Me.Notes(count)
            ReDim Me.Mmax(count)
            ReDim Me.Rmax(count)
            ReDim Me.IsCalculated(count)
        End Sub

    End Class

    ''' <summary>
    ''' Pairs each measured field with an expected field. PopulateDataGrid compares IsValid with
    ''' IsExpected, MeasuredValue with ExpectedValue, MeasuredUnit with ExpectedUnit, and
    ''' MeasuredLimit with ExpectedLimit.
    ''' </summary>
    Public Class SummaryRow
        Public ItemName As String
        Public ItemCode As String
        Public IsComplete As Boolean
        Public IsValid As Boolean
        Public MeasuredUnit As String
        Public MeasuredValue As String
        Public MeasuredLimit As String
        Public IsExpected As Boolean
        Public ExpectedUnit As String
        Public ExpectedValue As String
        Public ExpectedLimit As String


#Region "Utility functions to write to data grids"
        ''' <summary>
        ''' Works only on the rows argument, not on this instance, and produces 11 columns per row.
        ''' They are name, code, the two flags as True/False text, measured value, unit and limit,
        ''' the expected flag, and expected value, unit and limit. Each column c from 3 to 6
        ''' therefore faces its counterpart at c + 4.
        ''' </summary>
        Sub GenerateArrayText(ByRef cells(,) As String, ByRef rows() As ReportExporter.SummaryRow)
            Dim index As Integer
            Dim upper As Integer

            upper = rows.GetUpperBound(0)     ' tasks
            ReDim cells(10, upper)

            ' Definition of the extra headers
            For index = 0 To upper
                cells(0, index) = rows(index).ItemName
                cells(1, index) = rows(index).ItemCode
                cells(2, index) = CStr(rows(index).IsComplete)
                cells(3, index) = CStr(rows(index).IsValid)
                cells(4, index) = rows(index).MeasuredValue
                cells(5, index) = rows(index).MeasuredUnit
                cells(6, index) = rows(index).MeasuredLimit
                cells(7, index) = CStr(rows(index).IsExpected)
                cells(8, index) = rows(index).ExpectedValue
                cells(9, index) = rows(index).ExpectedUnit
                cells(10, index) = rows(index).ExpectedLimit

            Next index
        End Sub
        ''' <summary>
        ''' Clears the grid, adds eleven fixed headers to match the eleven text columns, fills every
        ''' cell, then tints cells row by row. A Nothing value in any measured or expected value,
        ''' unit or limit field throws at ToUpper.
        ''' </summary>
        Sub PopulateDataGrid(ByRef grid As System.Windows.Forms.DataGridView, ByRef rows() As ReportExporter.SummaryRow)
            Dim column As Integer
            Dim columnUpper As Integer
            Dim rowUpper As Integer
            Dim row As Integer

            Dim cells(,) As String

            Call grid.Rows.Clear()
            Call grid.Columns.Clear()

            Call GenerateArrayText(cells, rows)

            ' Definition of the column headers
            grid.Columns.Add("C1", "Hazard")     ' Task number        (  0 )
            grid.Columns.Add("C2", "No Message")
            grid.Columns.Add("C3", "Hmax 1")
            grid.Columns.Add("C4", "Hgross 2")
            grid.Columns.Add("C5", "Mtn_max 3")
            grid.Columns.Add("C6", "Mt_max 4")
            grid.Columns.Add("C7", "R_max 5")
            grid.Columns.Add("C8", "Mc 6")
            grid.Columns.Add("C9", "Met_max 7")
            grid.Columns.Add("C10", "Sigma1 8")
            grid.Columns.Add("C11", "batch_file")

            columnUpper = cells.GetUpperBound(0)
            rowUpper = cells.GetUpperBound(1)

            ' Definition of the rows

            grid.Rows.Add(rowUpper + 1)
            For row = 0 To rowUpper
                For column = 0 To columnUpper
                    grid.Item(column, row).Value = cells(column, row)
                Next

                column = 2

                If cells(column, row).ToUpper = "YES" Then
                    grid.Rows(row).Cells(column).Style.BackColor = Color.LightGreen
                End If
                If cells(column, row).ToUpper = "NO" Then
                    grid.Rows(row).Cells(column).Style.BackColor = Color.Red
                End If

                ' Each measured and expected pair turns green when the texts match ignoring case,
                ' and red otherwise. The comparison is textual, so 12.5 against 12.50 shows red.
                If cells(3, row).ToUpper = cells(7, row).ToUpper Then
                    grid.Rows(row).Cells(3).Style.BackColor = Color.LightGreen
                    grid.Rows(row).Cells(7).Style.BackColor = Color.LightGreen
                Else
                    grid.Rows(row).Cells(3).Style.BackColor = Color.Red
                    grid.Rows(row).Cells(7).Style.BackColor = Color.Red

                End If
                If cells(4, row).ToUpper = cells(8, row).ToUpper Then
                    grid.Rows(row).Cells(4).Style.BackColor = Color.LightGreen
                    grid.Rows(row).Cells(8).Style.BackColor = Color.LightGreen
                Else
                    grid.Rows(row).Cells(4).Style.BackColor = Color.Red
                    grid.Rows(row).Cells(8).Style.BackColor = Color.Red

                End If

                If cells(5, row).ToUpper = cells(9, row).ToUpper Then
                    grid.Rows(row).Cells(5).Style.BackColor = Color.LightGreen
                    grid.Rows(row).Cells(9).Style.BackColor = Color.LightGreen
                Else
                    grid.Rows(row).Cells(5).Style.BackColor = Color.Red
                    grid.Rows(row).Cells(9).Style.BackColor = Color.Red
                End If

                If cells(6, row).ToUpper = cells(10, row).ToUpper Then
                    grid.Rows(row).Cells(6).Style.BackColor = Color.LightGreen
                    grid.Rows(row).Cells(10).Style.BackColor = Color.LightGreen
                Else
                    grid.Rows(row).Cells(6).Style.BackColor = Color.Red
                    grid.Rows(row).Cells(10).Style.BackColor = Color.Red
                End If

            Next
        End Sub
#End Region


    End Class

End Module
