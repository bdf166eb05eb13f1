Imports MathNet.Numerics
Imports Microsoft.Office.Interop

Imports netDxf
Imports netDxf.Entities
Imports netDxf.Tables

Partial Module BoreholeImport
    Partial Public Class DingoExcelImporter

        ''' <summary>
        ''' Maps a sheet name to a table type name by comparing the upper-cased name with each Case.
        ''' Any casing of the literal names therefore matches, and most groups also accept a
        ''' "#"-prefixed form. An unknown name returns an empty string.
        ''' </summary>
        Private Function IdentifyTableTypeFromSheetName(sheetName As String) As String

            ' Select Case takes the first matching Case, so a name listed in two groups would map
            ' to the earlier group.
            Select Case sheetName.ToUpper()

                Case aswh(0), aswh(3), "SPT DATA", "#SPT DATA"
                    Return aswf(1)

                Case aswh(1), "CPT DATA", "PCPT DATA", "#CPT DATA", "#PCPT DATA"
                    Return aswf(3)

                Case "BH DATA", "#BH DATA"
                    Return aswf(4)

                Case "PS DATA", "PSAND DATA", "#PS DATA", "#PSAND DATA"
                    Return "Pressuremeter"

                Case "PB DATA", "PBORE DATA", "PSBORE DATA", "#PB DATA", "#PBORE DATA", "#PSBORE DATA"
                    Return aswf(12)

                Case "VST DATA", "VSTEST DATA", "VSDATA", "VANE DATA", "#VST DATA", "#VANE DATA"
                    Return aswf(6)

                Case "WT DATA", "WASHBORING", "WASHBORING DATA", "#WT DATA"
                    Return aswf(21)

                Case "V DATA", "VT DATA", "VTEST DATA", "VELOCITY DATA", "#VTEST DATA", "#VELOCITY DATA"
                    Return aswf(13)

                Case "PR DATA", "PLRES DATA", "PRES DATA", "#PLRES DATA",
                     "#PRES DATA"
                    Return aswf(14)

                Case "PT DATA", "PTP DATA", "PHEATP DATA", "PHEAT DATA", "#PHEATP DATA",
                     "#PHEAT DATA"

                    Return aswf(15)

                Case "CT DATA", "CROSSHOLE DATA", "#CROSSHOLE DATA"
                    Return aswf(8)

                Case "MLT DATA", "MPTEST DATA", "#MLT DATA", "#MPTEST DATA"
                    Return aswf(22)
                Case Else
                    Return ""
            End Select

        End Function

        ''' <summary>
        ''' Tests the prefixes in a fixed order and returns on the first hit. If one aswh entry
        ''' begins with another, whichever is tested first decides the result. An identifier that
        ''' matches no prefix returns an empty string.
        ''' </summary>
        Private Function GetTableNameFromHeaderIdentifier(headerId As String) As String

            If headerId.StartsWith(aswh(2)) Then Return aswf(3)
            If headerId.StartsWith(aswh(3)) Then Return aswf(4)
            If headerId.StartsWith(aswh(4)) Then Return aswf(0)
            If headerId.StartsWith(aswh(5)) Then Return aswf(1)
            If headerId.StartsWith(aswh(6)) Then Return aswf(12)
            If headerId.StartsWith(aswh(7)) Then Return aswf(6)
            If headerId.StartsWith(aswh(8)) Then Return aswf(14)
            If headerId.StartsWith(aswh(9)) Then Return aswf(7)
            If headerId.StartsWith(aswh(10)) Then Return aswf(15)
            If headerId.StartsWith(aswh(11)) Then Return aswf(13)
            If headerId.StartsWith(aswh(12)) Then Return aswf(21)
            If headerId.StartsWith(aswh(13)) Then Return aswf(22)
            If headerId.StartsWith(aswh(14)) Then Return aswf(8)
            If headerId.StartsWith(aswh(15)) Then Return aswf(9)

            Return ""
        End Function

        ''' <summary>
        ''' Returns True when any listed unit occurs anywhere in the text as a substring, so a unit
        ''' embedded in longer text also counts. Nothing or empty text returns False.
        ''' </summary>
        Private Function IsUnitValue(text As String) As Boolean
            If String.IsNullOrEmpty(text) Then Return False 'giá trị rỗng -> không đơn vị

            'kiểm tra theo unit
            Dim units() As String = {asws(35), asws(34), asws(27), asws(0), asws(13), asws(49), asws(50),
                                asws(12), asws(51), asws(52), asws(53), asws(54), asws(55), asws(46), asws(36), asws(30),
                                asws(56), asws(11), asws(57), asws(58), asws(59), asws(60), asws(61), asws(62),
                                asws(63), asws(64), asws(65)}

            For Each unit As String In units
                If text.Contains(unit) Then Return True
            Next

            Return False
        End Function

        ''' <summary>
        ''' Reads one block from a 1-based cell array. Row startRow+1 holds headers, +2 holds codes,
        ''' +3 holds units, and data rows run from startRow+4 to endRow inclusive. With startRow 5
        ''' and endRow 8 only the three header rows exist. With endRow 7 the difference is 2, below
        ''' 3, so only the titled empty table is returned.
        ''' </summary>
        Private Function ParseTableFromExcel(data(,) As Object, startRow As Integer, endRow As Integer, lastColumn As Integer, sheetName As String) As BoringTable
            Dim table As New BoringTable With {.Title = sheetName}

            If endRow - startRow < 3 Then Return table

            ' VB array sizes are upper bounds, so each array has lastColumn+1 slots and the last
            ' slot stays Nothing. Column col is stored at index col-1.
            Dim headers(lastColumn) As String
            Dim codes(lastColumn) As String
            Dim units(lastColumn) As String 'Units
            For col = 1 To lastColumn
                headers(col - 1) = If(data(startRow + 1, col) IsNot Nothing, data(startRow + 1,
                    col).ToString(), "")
                codes(col - 1) = If(data(startRow + 2, col) IsNot Nothing, data(startRow + 2,
                    col).ToString(), "")
                units(col - 1) = If(data(startRow + 3, col) IsNot Nothing, data(startRow + 3, col).ToString(), "") 'Unit
            Next

            table.Headers = headers
            table.Codes = codes
            table.Units = units

            For row = startRow + 4 To endRow
                ' A row is kept only when its first cell is non-empty, so blank rows inside the
                ' block are skipped.
                If data(row, 1) IsNot Nothing Then 'first column of every row
                    Dim rowValues As New Dictionary(Of String, String)

                    For col = 1 To lastColumn
                        ' Columns with an empty code are not stored. If two columns share a code,
                        ' the later column overwrites the earlier value.
                        If col - 1 < codes.Length AndAlso Not String.IsNullOrEmpty(codes(col - 1)) Then
                            Dim value = "" 'value
                            If data(row, col) IsNot Nothing Then 'column
                                value = data(row, col).ToString()
                            End If
                            rowValues(codes(col - 1)) = value
                        End If
                    Next

                    ' A row produces no entries only when no column has a code; in that case the
                    ' table ends up with no rows.
                    If rowValues.Count > 0 Then
                        table.Rows.Add(rowValues)
                    End If
                End If
            Next

            Return table
        End Function

        ''' <summary>
        ''' Builds project details from a key/value table. Id comes from the second header cell. For
        ''' each row, the first and second dictionary values, in enumeration order, serve as key and
        ''' value.
        ''' </summary>
        Private Function ExtractProjectInfo(table As BoringTable) As ProjectDetails
            Dim details As New ProjectDetails

            ' Nothing, or a table with no rows, yields an empty ProjectDetails rather than
            ' Nothing.
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return details
            If table.Headers.Length >= 2 Then
                details.Id = table.Headers(1)  'Project id
            End If

            For i = 0 To table.Rows.Count - 1
                Dim ws = table.Rows.Item(i)
                ' Rows with fewer than two stored cells are ignored, because a key needs a value
                ' beside it.
                If ws.Count >= 2 Then
                    Dim v As String
                    Dim key As String = ws.Values.ToArray(0)  'first column
                    If ws.Count > 1 Then
                        v = ws.Values.ToArray(1)  'second column
                    Else
                        v = ""
                    End If
                    Select Case key
                        Case aswf(10)
                            details.Location = v
                        Case aswf(11)
                            details.Year = v
                        Case aswf(23)
                            details.Remarks = v
                        Case aswf(12)
                            details.Contractor = v
                        Case aswf(25)
                            ' Only the first row whose key matches sets Elevation; later matching
                            ' rows are ignored. The value is the first regex match in the text,
                            ' parsed as a double, and Elevation stays unset if either step fails.
                            If details.Elevation Is Nothing Then
                                Dim parsedValue As Double
                                Dim depthMatch = System.Text.RegularExpressions.Regex.Match(v,
                                    asws(31))

                                If depthMatch.Success AndAlso Double.TryParse(depthMatch.Value, parsedValue) Then
                                    details.Elevation = parsedValue
                                End If
                            End If
                    End Select
                End If
            Next

            ' The loop never sets Name. Whenever there are at least two codes, Name becomes the
            ' first two codes joined by a hyphen, so codes "A" and "B" give "A-B".
            If String.IsNullOrEmpty(details.Name) AndAlso table.Codes.Length >= 2 Then
                details.Name = $"{table.Codes(0)}-{table.Codes(1)}"
            End If

            Return details
        End Function

        ''' <summary>
        ''' Turns each row into a FieldRecord by code lookup. Missing codes leave their fields
        ''' Nothing, and rows without a non-empty Id are dropped.
        ''' </summary>
        Private Function ExtractLocations(table As BoringTable) As List(Of FieldRecord)

            Dim records As New List(Of FieldRecord)

            If table Is Nothing OrElse table.Rows.Count = 0 Then Return records

            For Each row As Dictionary(Of String, String) In table.Rows
                Dim record As New FieldRecord

                If row.ContainsKey(aswf(16)) Then record.Id = row(aswf(16)) 'id of every bh
                If row.ContainsKey(aswf(17)) Then record.Kind = row(aswf(17))
                If row.ContainsKey(aswf(18)) Then record.Origin = row(aswf(18))
                If row.ContainsKey(aswf(19)) Then record.Reference = row(aswf(19))
                If row.ContainsKey(aswf(20)) Then record.Label = row(aswf(20))
                If row.ContainsKey(aswf(21)) Then record.Method = row(aswf(21))
                If row.ContainsKey(aswf(22)) Then record.Remarks = row(aswf(22)) 'remarks

                If record.Id IsNot Nothing AndAlso record.Id <> "" Then
                    records.Add(record)
                End If
            Next

            Return records
        End Function

        ''' <summary>
        ''' Follows the same pattern for geology rows. Stress and Strain go through SafeParseDouble,
        ''' and rows without a non-empty Label are discarded.
        ''' </summary>
        Private Function ExtractGeology(table As BoringTable) As List(Of GeologyRecord)

            Dim records As New List(Of GeologyRecord)

            If table Is Nothing OrElse table.Rows.Count = 0 Then Return records

            For Each row As Dictionary(Of String, String) In table.Rows
                Dim record As New GeologyRecord

                If row.ContainsKey(aswf(24)) Then record.Label = row(aswf(24))
                If row.ContainsKey(aswf(26)) Then record.Stress = SafeParseDouble(row(aswf(26)))
                If row.ContainsKey(aswf(27)) Then record.Strain = SafeParseDouble(row(aswf(27)))
                If row.ContainsKey(aswf(5)) Then record.Method = row(aswf(5))
                If row.ContainsKey(aswf(2)) Then record.Notes = row(aswf(2))
                If row.ContainsKey(aswf(28)) Then record.Description = row(aswf(28))

                If record.Label IsNot Nothing AndAlso record.Label <> "" Then
                    records.Add(record)
                End If
            Next

            Return records
        End Function


    End Class

End Module
