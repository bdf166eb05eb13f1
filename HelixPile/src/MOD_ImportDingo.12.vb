Imports System.IO
Imports System.Text.Json

Partial Module MOD_ImportDingo

#Region "Dingo File Format Classes"

    ''' <summary>
    ''' Class for storing collected pile information from a Dingo file
    ''' </summary>
    Partial Public Class DingoPileInfoData
        ''' <summary>
        ''' Every collection starts empty rather than Nothing, so consumers can add to or iterate
        ''' any of them without a null check.
        ''' </summary>
        Public Sub New()
            ProjectInfo = New DingoProjectInfo()
            Me.Piles = New List(Of DingoPile)()
            BoredPileDetails = New Dictionary(Of String, DingoBoredPileDetail)()
            DrivenPileDetails = New Dictionary(Of String, DingoDrivenPileDetail)()
            PileTypes = New Dictionary(Of String, Integer)()
            PileMaterials = New Dictionary(Of String, Integer)()
            PileDimensions = New DingoPileDimensions()
            PileGeology = New Dictionary(Of String, List(Of GeologyLayer))()
        End Sub
    End Class

    ''' <summary>
    ''' Excel-specific DINGO file importer
    ''' Handles Excel spreadsheet format with multiple worksheets
    ''' </summary>
    Partial Public Class DingoExcelImporter
        ' Define the standard Dingo table structures
        Private ReadOnly tableDefinitions As New Dictionary(Of String, String) From {
            {"PROJ", "Project information"},
            {"LOCA", "Location information"},
            {"GEOL", "Geology information"},
            {"LLPL", "Atterberg Limits"},
            {"ISPT", "Standard Penetration Test data"},
            {"CPT", "Cone Penetrometer Test Data"},
            {"TRIG", "Triaxial test data (undrained shear strength)"},
            {"CULN", "Undrained shear strength design lines"},
            {"CONS", "Consolidation test data"},
            {"WSTG", "Water strike data"},
            {"PIEZ", "Piezometric head data"},
            {"PILE", "Pile details"},
            {"BORE", "Bored pile details"},
            {"DRIV", "Driven pile details"},
            {"PTST", "Pile test details"},
            {"PSLT", "Pile static load test results"},
            {"CTST", "Concrete test data"},
            {"CYCL", "Pile cyclic load test results"}
        }

        ''' <summary>
        ''' Import a Dingo file from Excel format
        ''' </summary>
        Public Function ImportDingoFileExcel(filePath As String) As DingoFile
            Dim dingoFile As New DingoFile()
            Dim dataTables As New Dictionary(Of String, DingoDataTable)()

            ' Store the Excel application, workbook and worksheet COM objects as Object types.
            Dim excelApp As Object = Nothing
            Dim workbook As Object = Nothing
            Dim worksheet As Object = Nothing

            Try
                ' Create late bound Excel instance
                excelApp = CreateObject("Excel.Application")
                ' Hidden with alerts off so that no dialog can block an unattended import waiting
                ' for a user response.
                excelApp.Visible = False
                excelApp.DisplayAlerts = False

                ' Open the workbook
                workbook = excelApp.Workbooks.Open(filePath)

                ' Process all worksheets
                For s As Integer = 1 To workbook.Worksheets.Count
                    worksheet = workbook.Worksheets(s)
                    ' Key row index 2 means field ids sit two rows below the TABLE marker, or on
                    ' absolute row 2 for unmarked sheets. A later sheet or table with the same
                    ' name replaces an earlier one in the dictionary.
                    ProcessWorksheet(worksheet, dataTables, 2)
                Next

                ' Process PROJ table
                dingoFile.ProjectInfo = ExtractProjectInfo(GetValueOrDefault(dataTables, "PROJ", Nothing))

                ' Process LOCA table
                dingoFile.Locations = ExtractLocations(GetValueOrDefault(dataTables, "LOCA", Nothing))

                ' Process GEOL table with proper handling of hierarchical data
                dingoFile.GeologyLayers = ExtractGeology(GetValueOrDefault(dataTables, "GEOL", Nothing))

                ' Process PIEZ table with piezometric pressure points
                dingoFile.Piezometric = ExtractPiezometricHead(GetValueOrDefault(dataTables, "PIEZ", Nothing))

                ' Process PARA table
                dingoFile.Parameters = ExtractParameters(GetValueOrDefault(dataTables, "PARA", Nothing))

                ' Process ISPT data if present
                dingoFile.SPTResults = ExtractSPTData(GetValueOrDefault(dataTables, "ISPT", Nothing))

                ' Process CPT data if present
                dingoFile.CPTPoints = ExtractCPTData(GetValueOrDefault(dataTables, "CPT", Nothing))

                ' Process LLPL table with atterberg limits data
                dingoFile.AtterbergLimits = ExtractAtterbergLimits(GetValueOrDefault(dataTables, "LLPL", Nothing))

                ' Process TRIG table with triaxial test data
                dingoFile.TriaxialTests = ExtractTriaxialTests(GetValueOrDefault(dataTables, "TRIG", Nothing))

                ' Process PILE table with pile data
                dingoFile.Piles = ExtractPiles(GetValueOrDefault(dataTables, "PILE", Nothing))

                ' Process BORE table with bored pile details
                dingoFile.BoredPileDetails = ExtractBoredDetails(GetValueOrDefault(dataTables, "BORE", Nothing))

                ' Process DRIV table with driven pile details
                dingoFile.DrivenPileDetails = ExtractDrivenDetails(GetValueOrDefault(dataTables, "DRIV", Nothing))

                ' Process PTST table with pile test details
                dingoFile.PileTests = ExtractPileTests(GetValueOrDefault(dataTables, "PTST", Nothing))

                ' Process PSLT table with pile static load test data
                dingoFile.StaticLoadTests = ExtractStaticLoadTests(GetValueOrDefault(dataTables, "PSLT", Nothing))

                ' Process CYCL table with pile cyclic load test data
                dingoFile.CyclicLoadTests = ExtractCyclicLoadTests(GetValueOrDefault(dataTables, "CYCL", Nothing))

            Catch ex As Exception
                ' Errors are only written to the console and never rethrown. The caller gets
                ' whatever was extracted before the failure, and a workbook that fails to open
                ' yields an empty DingoFile.
                Console.WriteLine("Error importing Excel file: " & ex.Message)
            Finally
                ' Release Excel object references using the stored Object references.
                If worksheet IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(worksheet)
                End If
                If workbook IsNot Nothing Then
                    ' Closing with False discards any changes without a save prompt; the source
                    ' workbook is never written.
                    workbook.Close(False)
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(workbook)
                End If
                If excelApp IsNot Nothing Then
                    excelApp.Quit()
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(excelApp)
                End If

                ' Collecting twice around the finalizer wait lets any COM wrappers still
                ' unreleased (such as used ranges and earlier worksheets) be finalized, so the
                ' Excel process can exit after Quit.
                GC.Collect()
                GC.WaitForPendingFinalizers()
            End Try

            ' Reached on both success and failure, so an empty result is not by itself proof that
            ' the file had no tables.
            Return dingoFile
        End Function

        ''' <summary>
        ''' Process an Excel worksheet to extract the DINGO file data
        ''' </summary>
        Private Sub ProcessWorksheet(worksheet As Object, tables As Dictionary(Of String, DingoDataTable), Optional keyRowIndex As Integer = 2)
            ' Get sheet name
            Dim sheetName As String = worksheet.Name

            ' Get used range to determine content boundaries
            Dim usedRange = worksheet.UsedRange
            Dim rowCount As Integer = usedRange.Rows.Count
            Dim colCount As Integer = usedRange.Columns.Count

            ' Create array to hold all cell values with explicit dimensions
            Dim data(rowCount, colCount) As Object

            ' Read all cells at once for better performance
            Dim rangeValue As Object = usedRange.Value
            ' An empty or single-cell sheet gives no cell array
            If Not TypeOf rangeValue Is Object(,) Then Return
            ' Value gives a 1-based two-dimensional array whose indices are relative to the used
            ' range, not the sheet. If content starts at C5, data(1, 1) is C5.
            data = DirectCast(rangeValue, Object(,))

            ' Check if this is the PROJ sheet
            If sheetName.ToUpper() = "PROJ" Then
                ' A sheet named PROJ in any letter case is read only as field/value pairs and is
                ' never scanned for TABLE markers.
                ProcessProjSheet(data, rowCount, colCount, tables)
                Return
            End If

            ' For non-PROJ sheets, first try to find explicit TABLE markers
            Dim tableLocations As New List(Of KeyValuePair(Of Integer, String))
            For r As Integer = 1 To rowCount
                ' The marker must be exactly "TABLE" in column 1, case-sensitive, with a non-empty
                ' name in column 2. The name is trimmed but its case is kept.
                If data(r, 1) IsNot Nothing AndAlso data(r, 1).ToString() = "TABLE" AndAlso data(r, 2) IsNot Nothing Then
                    Dim tableName As String = data(r, 2).ToString().Trim()
                    tableLocations.Add(New KeyValuePair(Of Integer, String)(r, tableName))
                End If
            Next

            ' Process tables with explicit markers
            If tableLocations.Count > 0 Then
                Dim i As Integer
                For i = 0 To tableLocations.Count - 1
                    Dim tableStart = tableLocations(i).Key
                    Dim tableName = tableLocations(i).Value

                    ' Find the end of this table (either the start of the next table or EOF)
                    Dim tableEnd As Integer
                    If i < tableLocations.Count - 1 Then
                        ' Each table runs up to the row before the next marker. With markers on
                        ' rows 1 and 10, the first table covers rows 1 to 9.
                        tableEnd = tableLocations(i + 1).Key - 1
                    Else
                        tableEnd = rowCount
                    End If

                    ' Extract the table
                    Dim table = ParseTableFromExcel(data, tableStart, tableEnd, colCount, tableName, keyRowIndex)
                    ' A table too short to parse comes back empty rather than Nothing, so it is
                    ' still stored and can replace an earlier table of the same name.
                    If table IsNot Nothing Then
                        tables(tableName) = table
                    End If
                Next
            Else
                ' No explicit table markers, try to identify the table type from the sheet name
                Dim startRow As Integer = 1
                Dim identifiedTableType As String = IdentifyTableTypeFromSheetName(sheetName)

                If identifiedTableType = "" Then
                    ' Use sheet name as table name for special cases like CTST
                    If sheetName = "CTST" Then
                        identifiedTableType = "CTST"
                    Else
                        ' If the sheet name doesn't identify the table type, look for special header patterns
                        For r As Integer = 1 To Math.Min(5, rowCount)  ' Check first few rows only
                            For c As Integer = 1 To colCount
                                If data(r, c) IsNot Nothing Then
                                    Dim cellValue = data(r, c).ToString()

                                    ' Look for field identifiers with underscores (indicative of a DINGO table header)
                                    If cellValue.StartsWith("LOCA_") OrElse
                                   cellValue.StartsWith("GEOL_") OrElse
                                   cellValue.StartsWith("BORE_") OrElse
                                   cellValue.StartsWith("PILE_") OrElse
                                   cellValue.StartsWith("CPT_") Then

                                        startRow = r
                                        identifiedTableType = GetTableNameFromHeaderIdentifier(cellValue)
                                        Exit For
                                    End If
                                End If
                            Next
                            If identifiedTableType <> "" Then Exit For
                        Next
                    End If
                End If

                ' Generic case - use the sheet name
                If identifiedTableType = "" Then
                    ' The raw sheet name is used as the table key without changing its case, so
                    ' later lookups by code only find it if the sheet name matches exactly.
                    identifiedTableType = sheetName
                End If

                ' Parse the entire sheet as a single table with explicit handling of cell references
                Dim table As DingoDataTable = ParseWholeSheetAsTable(data, startRow, rowCount, colCount, identifiedTableType, keyRowIndex)
                ' Unlike the marked-table path, an unmarked sheet that yields no data rows is not
                ' stored.
                If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                    tables(identifiedTableType) = table
                End If
            End If
        End Sub

        ''' <summary>
        ''' Parse a table from the Excel data
        ''' </summary>
        Private Function ParseTableFromExcel(data As Object(,), startRow As Integer, endRow As Integer, columns As Integer, tableName As String, Optional keyRowIndex As Integer = 2) As DingoDataTable
            Dim table As New DingoDataTable()
            table.TableName = tableName

            ' Check if we have enough rows for a complete table
            If endRow - startRow < 3 Then
                Return table
            End If

            Dim keyRowIdx As Integer
            Dim dataStartIdx As Integer

            ' Use the 1-based startRow
            Dim headerRowIdx = startRow + 1
            ' With key row index 2 and a marker on row 1, the header is on row 2, the field ids on
            ' row 3, the units on row 4 and the data from row 5. This needs the marker plus at
            ' least three more rows, which the length check above enforces.
            keyRowIdx = startRow + keyRowIndex
            dataStartIdx = keyRowIdx + 1

            ' Check if the indicated key row is out of range
            If keyRowIdx > endRow Then
                Return table
            End If

            ' Read the key fields (field identifiers) from the specified row
            Dim fieldIds(columns) As String
            Dim headers(columns) As String
            Dim units(columns) As String

            ' Read the metadata rows
            For c As Integer = 1 To columns
                ' Headers and units are kept untrimmed here, whereas the whole-sheet parser trims
                ' them.
                headers(c - 1) = If(data(headerRowIdx, c) IsNot Nothing, data(headerRowIdx, c).ToString(), "")
                fieldIds(c - 1) = If(data(keyRowIdx, c) IsNot Nothing, data(keyRowIdx, c).ToString(), "")
                units(c - 1) = If(dataStartIdx <= endRow, If(data(dataStartIdx, c) IsNot Nothing, data(dataStartIdx, c).ToString(), ""), "")
            Next

            ' Set table structure
            table.Headers = headers
            table.FieldIds = fieldIds
            table.Units = units

            ' Read data rows (starting after the units row)
            For r As Integer = dataStartIdx + 1 To endRow
                ' Check if this row has any data (non-empty in any column)
                Dim hasData As Boolean = False
                For c As Integer = 1 To columns
                    ' A row counts as data if any column holds non-whitespace text; fully blank
                    ' rows inside a table are skipped.
                    If data(r, c) IsNot Nothing AndAlso data(r, c).ToString().Trim() <> "" Then
                        hasData = True
                        Exit For
                    End If
                Next

                If hasData Then
                    ' This is a valid data row
                    Dim rowData As New Dictionary(Of String, String)

                    For c As Integer = 1 To columns
                        ' Columns with a blank field id are dropped. If two columns share an id,
                        ' the rightmost value wins.
                        If c - 1 < fieldIds.Length AndAlso Not String.IsNullOrEmpty(fieldIds(c - 1)) Then
                            Dim cellValue = If(data(r, c) IsNot Nothing, data(r, c).ToString(), "")
                            rowData(fieldIds(c - 1)) = cellValue
                        End If
                    Next

                    ' Add row to table if it has data
                    If rowData.Count > 0 Then
                        table.Rows.Add(rowData)
                    End If
                End If
            Next

            Return table
        End Function

        ''' <summary>
        ''' Parse a table by treating the entire sheet as a single table with proper cell reference handling
        ''' </summary>
        Private Function ParseWholeSheetAsTable(data As Object(,), headerRow As Integer, endRow As Integer, cols As Integer, tableName As String, Optional keyRowIndex As Integer = 2) As DingoDataTable
            Dim table As New DingoDataTable()
            table.TableName = tableName

            Dim hdrRowIdx = headerRow
            Dim keyRowIdx As Integer = keyRowIndex
            ' The key row is an absolute row of the used range, not an offset from the header row.
            ' It falls back to the header row when it lies outside the sheet, for example on a
            ' one-row sheet.
            If keyRowIdx < 1 Or keyRowIdx > endRow Then keyRowIdx = headerRow

            ' 1. Read human-readable headers from the specified header row
            Dim headers(cols) As String
            For c As Integer = 1 To cols
                headers(c - 1) = If(data(hdrRowIdx, c) IsNot Nothing, data(hdrRowIdx, c).ToString().Trim(), "")
            Next

            ' 2. Read explicit field identifiers from the specified key row
            Dim fieldIds(cols) As String
            For c As Integer = 1 To cols
                If keyRowIdx <= endRow AndAlso data(keyRowIdx, c) IsNot Nothing Then
                    fieldIds(c - 1) = data(keyRowIdx, c).ToString().Trim()
                    ' Apply table prefix to non-standard field identifiers
                    If Not fieldIds(c - 1).Contains("_") AndAlso Not String.IsNullOrEmpty(tableName) Then
                        ' Ids without an underscore get the table name as prefix, with spaces
                        ' turned into underscores. In table GEOL, "Depth top" becomes
                        ' "GEOL_DEPTH_TOP".
                        fieldIds(c - 1) = tableName.ToUpper() & "_" & fieldIds(c - 1).ToUpper().Replace(" ", "_")
                    End If
                Else
                    fieldIds(c - 1) = ""
                End If
            Next

            ' Set the table structure
            table.Headers = headers
            table.FieldIds = fieldIds

            ' 3. Read units row - it's the row immediately after the key row
            Dim unitRowIdx = keyRowIdx + 1
            Dim units(cols) As String

            If unitRowIdx <= endRow Then
                ' Read units from the unit row
                For c As Integer = 1 To cols
                    If data(unitRowIdx, c) IsNot Nothing Then
                        Dim unitValue As String = data(unitRowIdx, c).ToString().Trim()
                        ' Simple check to skip very obvious non-unit strings
                        If IsUnitValue(unitValue) Then
                            units(c - 1) = unitValue
                        Else
                            units(c - 1) = ""
                        End If
                    Else
                        units(c - 1) = ""
                    End If
                Next
            Else
                ' No unit row exists
                For c As Integer = 0 To cols - 1
                    units(c) = ""
                Next
            End If

            table.Units = units

            ' 4. Determine where data starts - after the units row if it exists, otherwise right after key row
            Dim dataStartIdx As Integer

            ' Check if we have a valid units row by examining the content
            Dim hasValidUnitsRow As Boolean = False
            For c As Integer = 0 To cols - 1
                If units(c) <> "" AndAlso IsUnitValue(units(c)) Then
                    hasValidUnitsRow = True
                    Exit For
                End If
            Next

            ' Decide where data begins - after units if we found units, otherwise after key/header rows
            If hasValidUnitsRow Then
                ' If we found valid units, data starts after the units row
                dataStartIdx = unitRowIdx + 1
            Else
                ' No valid units, data starts after the header (key) row
                dataStartIdx = Math.Max(headerRow, keyRowIdx) + 1
            End If

            ' 5. Parse data rows
            For r As Integer = dataStartIdx To endRow
                ' Check if this row has any data
                Dim hasData As Boolean = False
                For c As Integer = 1 To cols
                    If data(r, c) IsNot Nothing AndAlso data(r, c).ToString().Trim() <> "" Then
                        hasData = True
                        Exit For
                    End If
                Next

                If hasData Then
                    ' Create a new data row
                    Dim rowData As New Dictionary(Of String, String)

                    ' Column A (index 1) maps to first FieldId (index 0),
                    ' Column B (index 2) maps to second FieldId (index 1), etc.
                    For c As Integer = 1 To cols
                        If c - 1 < fieldIds.Length AndAlso Not String.IsNullOrEmpty(fieldIds(c - 1)) Then
                            Dim cellValue = If(data(r, c) IsNot Nothing, data(r, c).ToString(), "")
                            rowData(fieldIds(c - 1)) = cellValue
                        End If
                    Next

                    ' Only add rows that have data
                    If rowData.Count > 0 Then
                        table.Rows.Add(rowData)
                    End If
                End If
            Next

            Return table
        End Function

        ''' <summary>
        ''' Process the PROJ sheet in a Dingo Excel file
        ''' </summary>
        Private Sub ProcessProjSheet(data As Object(,), rows As Integer, cols As Integer, tables As Dictionary(Of String, DingoDataTable))
            ' Create the PROJ table
            Dim projTable As New DingoDataTable()
            projTable.TableName = "PROJ"

            ' Set headers and field IDs for PROJ
            projTable.Headers = {"Field", "Value"}
            projTable.FieldIds = {"PROJ_FIELD", "PROJ_VALUE"}
            projTable.Units = {"", ""}

            ' In PROJ sheet, the first two columns contain field names and values
            For r As Integer = 1 To rows
                ' Every row with a non-blank first column becomes a field/value pair, including
                ' any title rows. Duplicate field names are kept as separate rows in sheet order.
                If data(r, 1) IsNot Nothing Then
                    Dim rowData As New Dictionary(Of String, String)
                    Dim fieldName = data(r, 1).ToString().Trim()
                    Dim fieldValue As String = ""

                    If data(r, 2) IsNot Nothing Then
                        fieldValue = data(r, 2).ToString().Trim()
                    End If

                    ' In PROJ, the field name is in column 1, value in column 2
                    If fieldName <> "" Then
                        rowData("PROJ_FIELD") = fieldName
                        rowData("PROJ_VALUE") = fieldValue
                        projTable.Rows.Add(rowData)
                    End If
                End If
            Next

            ' Add the PROJ table to the tables collection if it has data
            If projTable.Rows.Count > 0 Then
                ' PROJ is stored only when at least one field was read, so an empty PROJ sheet
                ' leaves no entry for the project extraction.
                tables("PROJ") = projTable
            End If
        End Sub

        ''' <summary>
        ''' Try to identify the table type from the sheet name
        ''' </summary>
        Private Function IdentifyTableTypeFromSheetName(sheetName As String) As String
            ' Matching is case-insensitive. PROJ and CTST are not mapped here because the caller
            ' handles them by sheet name.
            Select Case sheetName.ToUpper()
                Case "LOCA", "LOCATIONS", "BOREHOLES"
                    Return "LOCA"
                Case "GEOL", "GEOLOGY"
                    Return "GEOL"
                Case "ISPT", "SPT"
                    Return "ISPT"
                Case "LLPL", "ATTERBERG"
                    Return "LLPL"
                Case "TRIG", "TRIAXIAL"
                    Return "TRIG"
                Case "PIEZ", "PIEZOMETER"
                    Return "PIEZ"
                Case "PILE", "PILES"
                    Return "PILE"
                Case "BORE", "BORED"
                    Return "BORE"
                Case "DRIV", "DRIVEN"
                    Return "DRIV"
                Case "PTST", "PILETEST"
                    Return "PTST"
                Case "PSLT", "STATICTEST"
                    Return "PSLT"
                Case "CYCL", "CYCLICTEST"
                    Return "CYCL"
                Case "CPT"
                    Return "CPT"
                Case "PARA", "PARAMETERS"
                    Return "PARA"
                Case Else
                    Return "" ' Unknown sheet type
            End Select
        End Function

        ''' <summary>
        ''' Get the table name from a header identifier (like LOCA_NAME -> LOCA)
        ''' </summary>
        Private Function GetTableNameFromHeaderIdentifier(headerValue As String) As String
            ' The prefixes are mutually exclusive, so the order of these checks does not change
            ' the result. An empty string means no known prefix.
            If headerValue.StartsWith("LOCA_") Then Return "LOCA"
            If headerValue.StartsWith("GEOL_") Then Return "GEOL"
            If headerValue.StartsWith("ISPT_") Then Return "ISPT"
            If headerValue.StartsWith("LLPL_") Then Return "LLPL"
            If headerValue.StartsWith("TRIG_") Then Return "TRIG"
            If headerValue.StartsWith("PIEZ_") Then Return "PIEZ"
            If headerValue.StartsWith("PILE_") Then Return "PILE"
            If headerValue.StartsWith("BORE_") Then Return "BORE"
            If headerValue.StartsWith("DRIV_") Then Return "DRIV"
            If headerValue.StartsWith("PTST_") Then Return "PTST"
            If headerValue.StartsWith("PSLT_") Then Return "PSLT"
            If headerValue.StartsWith("CYCL_") Then Return "CYCL"
            If headerValue.StartsWith("CPT_") Then Return "CPT"
            If headerValue.StartsWith("PARA_") Then Return "PARA"
            Return ""
        End Function

        ''' <summary>
        ''' Check if a string looks like a unit value
        ''' </summary>
        Private Function IsUnitValue(value As String) As Boolean
            ' Matching is a case-sensitive substring test against short tokens. "Medium dense"
            ' passes through "m" while "12.5" does not, so a whole data row can be taken as units.
            If String.IsNullOrEmpty(value) Then Return False

            ' Common units in Dingo format
            Dim units As String() = {
            "m", "mm", "cm", "km", "ft", "in",   ' Length
            "kPa", "MPa", "Pa", "psi", "psf",    ' Pressure
            "kg", "g",                           ' Mass
            "kN", "N", "lb", "ton",              ' Force/Weight
            "°", "deg", "rad",                   ' Angles
            "%",                                 ' Percentage
            "s", "min", "hr", "day"              ' Time
        }

            For Each unit As String In units
                If value.Contains(unit) Then Return True
            Next

            Return False
        End Function

        Private Function ParseTableFromExcel(data As Object(,), startRow As Integer, endRow As Integer, columns As Integer, tableName As String) As DingoDataTable

            Dim table As New DingoDataTable()
            table.TableName = tableName

            ' Check if we have enough rows for a complete table
            If endRow - startRow < 3 Then
                Return table
            End If

            ' Store headers, field IDs and units from the three rows after the start row
            Dim headers(columns) As String
            Dim fieldIds(columns) As String
            Dim units(columns) As String

            For col As Integer = 1 To columns
                headers(col - 1) = If(data(startRow + 1, col) IsNot Nothing, data(startRow + 1, col).ToString(), "")
                fieldIds(col - 1) = If(data(startRow + 2, col) IsNot Nothing, data(startRow + 2, col).ToString(), "")
                units(col - 1) = If(data(startRow + 3, col) IsNot Nothing, data(startRow + 3, col).ToString(), "")
            Next

            table.Headers = headers
            table.FieldIds = fieldIds
            table.Units = units

            ' Process data rows (from the fourth row after the start row onwards)
            For r As Integer = (startRow + 4) To endRow
                ' Here a row is kept only when column 1 is filled. A row with values only in later
                ' columns is skipped, unlike the any-column check in the other overload.
                If data(r, 1) IsNot Nothing Then ' Check if row has data
                    Dim rowData As New Dictionary(Of String, String)

                    For col As Integer = 1 To columns
                        If col - 1 < fieldIds.Length AndAlso Not String.IsNullOrEmpty(fieldIds(col - 1)) Then
                            Dim cellValue = If(data(r, col) IsNot Nothing, data(r, col).ToString(), "")
                            rowData(fieldIds(col - 1)) = cellValue
                        End If
                    Next

                    If rowData.Count > 0 Then
                        table.Rows.Add(rowData)
                    End If
                End If
            Next

            Return table
        End Function
    End Class

#End Region

End Module
