Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Partial Module BoreholeImport
    Partial Public Class DingoExcelImporter
        Private ReadOnly _columnAliases As Dictionary(Of String, String)

        ''' <summary>
        ''' Import Dingo Format from Excel (.xlsm)
        ''' </summary>
        ''' <param name="filePath">Path to Excel file</param>
        ''' <returns>Project data object with all extracted data</returns>
        Public Function ImportDingoFileExcel(ByVal filePath As String) As ProjectData2
            Dim dingoData As New ProjectData2()
            Dim parsedTables As New Dictionary(Of String, BoringTable)
            Dim excelApp As Object = Nothing
            Dim excelWorkbook As Object = Nothing
            Dim excelSheet As Object = Nothing

            Try

                excelApp = CreateObject(TextDecoder.Decode("T", 61325))
                excelApp.Visible = False
                excelApp.DisplayAlerts = False


                excelWorkbook = excelApp.Workbooks.Open(filePath)


                For s As Integer = 1 To excelWorkbook.Worksheets.Count
                    excelSheet = excelWorkbook.Worksheets(s)
                    ProcessWorksheet(excelSheet, parsedTables)
                Next


                dingoData.ProjectInfo = ExtractProjectInfo(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 61964), Nothing))
                dingoData.Samples = ExtractLocations(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 58245), Nothing))
                dingoData.StrengthPoints = ExtractGeology(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 59850), Nothing))
                dingoData.PressureRecords = ExtractPiezometricHead(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 57543), Nothing))
                dingoData.ValueRanges = ExtractParameters(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 62777), Nothing))
                dingoData.DepthRecords = ExtractSPTData(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 60934), Nothing))
                dingoData.SoilLayers = ExtractCPTData(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 57879), Nothing))
                dingoData.LayerProperties = ExtractAtterbergLimits(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 59455), Nothing))
                dingoData.TriaxialTests = ExtractTriaxialTests(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 59432), Nothing))
                dingoData.ShearBoxTests = ExtractPiles(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 60838), Nothing))
                dingoData.PermeabilityTests = ExtractBoredDetails(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 62455), Nothing))
                dingoData.CompactionTests = ExtractDrivenDetails(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 60462), Nothing))
                dingoData.CbrTests = ExtractPileTests(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 60220), Nothing))
                dingoData.DensityTests = ExtractStaticLoadTests(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 60803), Nothing))
                dingoData.AtterbergTests = ExtractCyclicLoadTests(GetValueOrDefault(parsedTables, TextDecoder.Decode("T", 63554), Nothing))

            Catch ex As Exception
                Console.WriteLine(TextDecoder.Decode("T", 61339) & ex.Message)

            Finally
                If excelSheet IsNot Nothing Then
                    Marshal.ReleaseComObject(excelSheet)
                End If
                If excelWorkbook IsNot Nothing Then
                    CallByName(excelWorkbook, TextDecoder.Decode("T", 62259), CallType.Method, False)
                    Marshal.ReleaseComObject(excelWorkbook)
                End If
                If excelApp IsNot Nothing Then
                    CallByName(excelApp, TextDecoder.Decode("T", 61518), CallType.Method)
                    ' Release COM object
                    Marshal.ReleaseComObject(excelApp)
                End If
                GC.Collect()
                GC.WaitForPendingFinalizers()
            End Try
            Return dingoData
        End Function

        Private Sub ProcessWorksheet(ws As Object, parsedTables As Dictionary(Of String, BoringTable), Optional ByVal _numberOfRowsForHeader As Integer = 2)
            Dim sheetName As String = ws.Name
            Dim usedRange As Object = ws.UsedRange
            Dim rowCount As Integer = usedRange.Rows.Count
            Dim colCount As Integer = usedRange.Columns.Count
            Dim data(rowCount, colCount) As Object

            data = usedRange.Value2

            'RUN CODE
            If sheetName.ToUpper = TextDecoder.Decode("T", 63129) Then
                'PROJECT INFO SHEET - Treat as single-row table (name in column A, value in column B)
                ProcessProjSheet(data, rowCount, colCount, parsedTables)
            Else
                'OTHER SHEETS - Look for tables identified by TABLE: headers
                Dim tableLocations As New List(Of KeyValuePair(Of Integer, String))
                ' Search for table headers in column A
                Dim row As Integer
                For row = 1 To rowCount
                    ' Check column A for TABLE: identifiers
                    If data(row, 1) IsNot Nothing AndAlso data(row, 1).ToString() = TextDecoder.Decode("T", 57871) AndAlso data(row, 2) IsNot Nothing Then
                        Dim tableName As String = data(row, 2).ToString().Trim()
                        tableLocations.Add(New KeyValuePair(Of Integer, String)(row, tableName))
                    End If
                Next

                If tableLocations.Count > 0 Then
                    'ONE OR MORE TABLES ON SINGLE SHEET
                    Dim i As Integer
                    For i = 0 To tableLocations.Count - 1
                        Dim tableStart As Integer = tableLocations(i).Key
                        Dim tableName As String = tableLocations(i).Value

                        Dim tableEnd As Integer
                        If i < tableLocations.Count - 1 Then
                            ' End this table just before the next table starts
                            tableEnd = tableLocations(i + 1).Key - 1
                        Else
                            ' Last table on sheet, extends to end
                            tableEnd = rowCount
                        End If

                        Dim tableData = ParseTableFromExcel(data, tableStart, tableEnd, colCount, tableName, _numberOfRowsForHeader)
                        If tableData IsNot Nothing Then
                            parsedTables(tableName) = tableData
                        End If
                    Next

                Else
                    Dim tableStartRow As Integer = 1
                    Dim tableName As String = IdentifyTableTypeFromSheetName(sheetName)

                    If tableName = "" Then
                        ' Try to detect table name from headers
                        If sheetName = TextDecoder.Decode("T", 59734) Then
                            tableName = TextDecoder.Decode("T", 59734)
                        Else
                            ' Use existing function to identify header rows (look for "TABLE:" or "SECTION:" markers)
                            For searchRow = 1 To Math.Min(BinaryResources.GetInt(16), rowCount) ' Search first rows for table marker
                                For searchCol = 1 To colCount
                                    If data(searchRow, searchCol) IsNot Nothing Then
                                        Dim cellText As String = data(searchRow, searchCol).ToString()
                                        If cellText.StartsWith(TextDecoder.Decode("T", 61353)) OrElse cellText.StartsWith(TextDecoder.Decode("T", 61558)) OrElse cellText.StartsWith(TextDecoder.Decode("T", 60946)) OrElse cellText.StartsWith(TextDecoder.Decode("T", 62146)) OrElse cellText.StartsWith(TextDecoder.Decode("T", 58551)) Then
                                            tableStartRow = searchRow
                                            tableName = GetTableNameFromHeaderIdentifier(cellText)
                                            Exit For
                                        End If
                                    End If
                                Next
                                If tableName <> "" Then Exit For
                            Next
                        End If
                    End If
                    If tableName = "" Then
                        'If identifier is not set then set to sheet name
                        tableName = sheetName
                    End If
                    ' Parse the table with the determined start and end rows
                    Dim endRow As Integer = rowCount
                    Dim singleTableData = ParseWholeSheetAsTable(data, tableStartRow, endRow, colCount, tableName, _numberOfRowsForHeader)
                    If singleTableData IsNot Nothing AndAlso singleTableData.Rows.Count > 0 Then
                        parsedTables(tableName) = singleTableData
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Parse a table from Excel data between specified row boundaries
        ''' </summary>
        Private Function ParseTableFromExcel(data As Object(,), startRow As Integer, endRow As Integer,
                              colCount As Integer, tableName As String, Optional ByVal _numberOfRowsForHeader As Integer = 2) As BoringTable

            Dim table As New BoringTable()
            table.Title = tableName

            ' Ensure we have at least the minimum rows needed
            If endRow - startRow < BinaryResources.GetInt(2) Then Return table ' Need at least header row, name row and one data row

            ' Extract units from first row after table name
            Dim unitsRow As Integer = startRow + 1
            ' Extract names from the row after the header rows
            Dim nameInputsRow As Integer = startRow + _numberOfRowsForHeader
            Dim actualDataStartRow As Integer = nameInputsRow + 1

            'Ensure data rows exist and don't overflow into the next table or beyond the end of the sheet
            If nameInputsRow > endRow Then Return table ' No data rows available

            ' Extract column names, input names and units for every column
            Dim columnNames As String() = New String(colCount) {}
            Dim dataNames As String() = New String(colCount) {}
            Dim dataUnits As String() = New String(colCount) {}

            For col = 1 To colCount


                columnNames(col - 1) = If(data(unitsRow, col) IsNot Nothing, data(unitsRow, col).ToString(), "")
                dataNames(col - 1) = If(data(nameInputsRow, col) IsNot Nothing, data(nameInputsRow, col).ToString(), "")
                If actualDataStartRow <= endRow Then
                    dataUnits(col - 1) = If(data(actualDataStartRow, col) IsNot Nothing, data(actualDataStartRow, col).ToString(), "")
                Else
                    dataUnits(col - 1) = ""
                End If
            Next
            table.Headers = columnNames
            table.Codes = dataNames
            table.Units = dataUnits

            ' Start actual data rows after the units row
            For row = actualDataStartRow + 1 To endRow
                ' Skip empty rows
                Dim hasData As Boolean = False
                For col = 1 To colCount
                    If data(row, col) IsNot Nothing AndAlso data(row, col).ToString().Trim() <> "" Then
                        hasData = True
                        Exit For
                    End If
                Next

                If hasData Then
                    ' Create dictionary for this row
                    Dim rowData As New Dictionary(Of String, String)()

                    For col = 1 To colCount
                        If col - 1 < dataNames.Length AndAlso Not String.IsNullOrEmpty(dataNames(col - 1)) Then
                            Dim cellValue As String = ""
                            If data(row, col) IsNot Nothing Then
                                cellValue = data(row, col).ToString()
                            End If

                            rowData(dataNames(col - 1)) = cellValue
                        End If
                    Next

                    If rowData.Count > 0 Then ' Skip if no meaningful data
                        table.Rows.Add(rowData)
                    End If
                End If
            Next

            Return table
        End Function

        ' Parses an entire sheet as a table, starting from the given header row.
        ' This allows handling cases where header/metadata appears before the actual data table in the sheet.

        Private Function ParseWholeSheetAsTable(data As Object(,), startRow As Integer, endRow As Integer, colCount As Integer, tableName As String, Optional ByVal _numberOfRowsForHeader As Integer = 2) As BoringTable
            Dim table As New BoringTable()
            table.Title = tableName
            Dim tableNameRow As Integer = startRow
            Dim dataNameRow As Integer = _numberOfRowsForHeader

            If dataNameRow < 1 Or dataNameRow > endRow Then
                dataNameRow = startRow
            End If
            ' Extract column names from table name row (every column)
            Dim columnNames As String() = New String(colCount) {}
            For col = 1 To colCount
                If data(tableNameRow, col) IsNot Nothing Then
                    columnNames(col - 1) = data(tableNameRow, col).ToString().Trim()
                Else
                    columnNames(col - 1) = ""
                End If
            Next
            Dim dataNames As String() = New String(colCount) {}
            ' Extract column names from header row (every column )
            For col = 1 To colCount
                If dataNameRow <= endRow AndAlso data(dataNameRow, col) IsNot Nothing Then
                    dataNames(col - 1) = data(dataNameRow, col).ToString().Trim()
                    ' Add table name prefix to column name
                    If Not dataNames(col - 1).Contains(TextDecoder.Decode("T", 63043)) AndAlso Not String.IsNullOrEmpty(tableName) Then
                        dataNames(col - 1) = tableName.ToUpper & TextDecoder.Decode("T", 63043) & dataNames(col - 1).ToUpper.Replace(TextDecoder.Decode("T", 63176), TextDecoder.Decode("T", 63043))
                    End If
                Else
                    dataNames(col - 1) = ""
                End If
            Next

            table.Headers = columnNames
            table.Codes = dataNames

            ' Extract units from first row after table name
            Dim unitsRow As Integer = dataNameRow + 1
            Dim actualDataStartRow As Integer
            Dim dataUnits As String() = New String(colCount) {}

            If unitsRow <= endRow Then
                For col = 1 To colCount
                    If data(unitsRow, col) IsNot Nothing Then
                        Dim unitValue = data(unitsRow, col).ToString().Trim()
                        If IsUnitValue(unitValue) Then
                            dataUnits(col - 1) = unitValue
                        Else
                            dataUnits(col - 1) = ""
                        End If
                    Else
                        dataUnits(col - 1) = ""
                    End If
                Next
            Else
                For col = 0 To colCount - 1
                    dataUnits(col) = ""
                Next
            End If

            table.Units = dataUnits

            ' Check if row after table name contains units
            Dim hasUnitsRow As Boolean = False
            For col = 0 To colCount - 1
                If dataUnits(col) <> "" AndAlso IsUnitValue(dataUnits(col)) Then
                    hasUnitsRow = True
                    Exit For
                End If
            Next

            ' Calculate actual data start row considering units rows
            Dim maxHeaderRow As Integer = Math.Max(startRow, dataNameRow)
            actualDataStartRow = maxHeaderRow + 1 ' Skip past all header rows
            If hasUnitsRow Then
                actualDataStartRow = unitsRow + 1
            End If


            ' Start actual data rows after the header rows
            For row = actualDataStartRow To endRow
                ' Skip empty rows
                Dim hasData As Boolean = False
                For col = 1 To colCount
                    If data(row, col) IsNot Nothing AndAlso data(row, col).ToString().Trim() <> "" Then
                        hasData = True
                        Exit For
                    End If
                Next

                If hasData Then
                    ' Create dictionary for this row
                    Dim rowData As New Dictionary(Of String, String)()

                    For col = 1 To colCount
                        If col - 1 < dataNames.Length AndAlso Not String.IsNullOrEmpty(dataNames(col - 1)) Then
                            Dim cellValue As String = ""
                            If data(row, col) IsNot Nothing Then
                                cellValue = data(row, col).ToString()
                            End If
                            rowData(dataNames(col - 1)) = cellValue
                        End If
                    Next

                    If rowData.Count > 0 Then ' Skip if no meaningful data
                        table.Rows.Add(rowData)
                    End If
                End If
            Next
            Return table
        End Function

        Private Sub ProcessProjSheet(data(,) As Object, rowCount As Integer, colCount As Integer, parsedTables As Dictionary(Of String, BoringTable))
            ' Special handling for project info sheet
            ' We will create a table with two columns: Name and Value
            'We will assume the name is in column A and the value is in column B
            Dim projInfo As New BoringTable()
            projInfo.Title = TextDecoder.Decode("T", 59817)
            projInfo.Headers = {TextDecoder.Decode("T", 60120), TextDecoder.Decode("T", 60595)} ' Set column names for project info table
            projInfo.Codes = {TextDecoder.Decode("T", 63544), TextDecoder.Decode("T", 61193)} ' Set input names for project info table
            projInfo.Units = {"", ""} ' No units for project info table

            For row = 1 To rowCount
                If data(row, 1) IsNot Nothing Then
                    Dim rowData As New Dictionary(Of String, String)()
                    Dim name = data(row, 1).ToString().Trim()
                    Dim value = If(data(row, 2) IsNot Nothing, data(row, 2).ToString().Trim(), "")
                    If name <> "" Then
                        rowData(TextDecoder.Decode("T", 63544)) = name
                        rowData(TextDecoder.Decode("T", 61193)) = value
                        projInfo.Rows.Add(rowData)
                    End If

                End If
            Next
            If projInfo.Rows.Count > 0 Then
                parsedTables(TextDecoder.Decode("T", 59817)) = projInfo
            End If
            Return

        End Sub

    End Class

End Module
