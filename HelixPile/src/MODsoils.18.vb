' Builds a fixed lookup of soil classification codes and answers description queries against it.
' CreateUSCSCodeTable fills a DataTable through AddUSCSCodeRow. GetUSCSCodeDescription rebuilds
' that table on every call and filters it by code. The Integer overload first turns a number into
' a code string through GetUSCSCodeString and then reuses the string lookup. GetAllUSCSCodes
' separately hands out the same 32 codes, numbered 1 to 32 in the table's row order, and no state
' is kept between calls.
Partial Module MODsoils

    Partial Public Class USCSCodeUtility

        ' Function to create the DataTable with all the rows
        Public Shared Function CreateUSCSCodeTable() As DataTable
            ' Create the DataTable and define columns
            Dim dt As New DataTable("lkp_USCSCode")
            ' These column names are the keys that AddUSCSCodeRow writes and that the Select
            ' filter in GetUSCSCodeDescription reads, so renaming one means changing it in those
            ' places too.
            dt.Columns.Add("txt_USCSCode", GetType(String))
            dt.Columns.Add("txt_USCSDescription", GetType(String))
            dt.Columns.Add("txt_CreatedBy", GetType(String))
            dt.Columns.Add("dte_AddDate", GetType(DateTime))
            dt.Columns.Add("txt_ModifiedBy", GetType(String))
            dt.Columns.Add("dte_ModifiedDate", GetType(DateTime))

            ' Define the common date for all rows
            Dim commonDate As DateTime = New DateTime(635725961330000000L)

            ' Add rows with data
            AddUSCSCodeRow(dt, "CH", "High plasticity clay", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "CH-MH", "High plasticity clay-silt", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "CL", "Low plasticity clay", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "CL-CH", "Low to high plasticity clay", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "CL-ML", "Low plasticity clay-silt", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "CL-OL", "Low plasticity clay-organic", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "GC", "Clayey gravel", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "GM", "Silty gravel", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "GP", "Poorly graded gravel", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "GP-GC", "Poorly graded gravel with clay", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "GP-GM", "Poorly graded gravel with silt", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "GW", "Well-graded gravel", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "GW-GC", "Well-graded gravel with clay", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "GW-GM", "Well-graded gravel with silt", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "MH", "High plasticity silt", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "ML", "Low plasticity silt", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "NA", "Not applicable", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "OH", "High plasticity organic", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "OL", "Low plasticity organic", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "OL/OH", "Low to high plasticity organic", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "PT", "Peat", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "ROCK", "Rock", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "SC", "Clayey sand", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "SM", "Silty sand", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "SM-ML", "Silty sand-silt", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "SP", "Poorly graded sand", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "SP-SC", "Poorly graded sand with clay", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "SP-SM", "Poorly graded sand with silt", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "SW", "Well-graded sand", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "SW-SC", "Well-graded sand with clay", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "SW-SM", "Well-graded sand with silt", "JD", commonDate, "JD", commonDate)
            AddUSCSCodeRow(dt, "UNKNOWN", "Unknown soil type", "JD", commonDate, "JD", commonDate)

            Return dt
        End Function

        ' Helper method to add a row to the DataTable
        Private Shared Sub AddUSCSCodeRow(dt As DataTable, code As String, description As String, createdBy As String, addDate As DateTime, modifiedBy As String, modifiedDate As DateTime)
            ' NewRow gives a row with this table's schema, but the row only becomes part of the
            ' table once Rows.Add runs at the end.
            Dim row As DataRow = dt.NewRow()
            row("txt_USCSCode") = code
            row("txt_USCSDescription") = description
            row("txt_CreatedBy") = createdBy
            row("dte_AddDate") = addDate
            row("txt_ModifiedBy") = modifiedBy
            row("dte_ModifiedDate") = modifiedDate
            dt.Rows.Add(row)
        End Sub

        ' Function to get USCS Code Description by USCS Code string (e.g., "SW")
        Public Shared Function GetUSCSCodeDescription(ByVal uscsCode As String) As String
            Dim dt As DataTable = CreateUSCSCodeTable() ' Get the table of USCS codes
            ' Null input becomes an empty string, which matches no code and falls through to the
            ' not-found text. Doubling single quotes keeps a quote inside the input from ending
            ' the filter literal, so O'X is searched as that exact text. DataTable comparisons
            ' ignore case by default, so "sw" also finds "SW".
            Dim rows() As DataRow = dt.Select($"txt_USCSCode = '{If(uscsCode, "").Replace("'", "''")}'") ' Search for the row with the matching code

            ' Because no code repeats in the table, rows(0) is the only match whenever any match
            ' exists.
            If rows.Length > 0 Then
                Return rows(0)("txt_USCSDescription").ToString() ' Return the description if found
            Else
                ' Callers get this text instead of Nothing or an exception, so they must compare
                ' against it to detect a miss.
                Return "Description not found" ' Return a default message if no match is found
            End If
        End Function

        ' Overload for Integer
        Public Shared Function GetUSCSCodeDescription(ByVal uscsCodeValue As Integer) As String
            ' The returned string is looked up as is, so any string that matches no row ends in
            ' "Description not found".
            Dim uscsCodeString As String = GetUSCSCodeString(uscsCodeValue)
            Return GetUSCSCodeDescription(uscsCodeString)
        End Function

        ''' <summary>
        ''' Returns a new Dictionary on each call, so a caller can change it without affecting other
        ''' callers. Unlike the table filter, its key lookups are case-sensitive by default, so "sw"
        ''' is not a key. For example, "GP-GC" maps to 10, and it is also the tenth row added in
        ''' CreateUSCSCodeTable.
        ''' </summary>
        Public Shared Function GetAllUSCSCodes() As Dictionary(Of String, Integer)
            Dim uscsCodes As New Dictionary(Of String, Integer) From {
        {"CH", 1},
        {"CH-MH", 2},
        {"CL", 3},
        {"CL-CH", 4},
        {"CL-ML", 5},
        {"CL-OL", 6},
        {"GC", 7},
        {"GM", 8},
        {"GP", 9},
        {"GP-GC", 10},
        {"GP-GM", 11},
        {"GW", 12},
        {"GW-GC", 13},
        {"GW-GM", 14},
        {"MH", 15},
        {"ML", 16},
        {"NA", 17},
        {"OH", 18},
        {"OL", 19},
        {"OL/OH", 20},
        {"PT", 21},
        {"ROCK", 22},
        {"SC", 23},
        {"SM", 24},
        {"SM-ML", 25},
        {"SP", 26},
        {"SP-SC", 27},
        {"SP-SM", 28},
        {"SW", 29},
        {"SW-SC", 30},
        {"SW-SM", 31},
        {"UNKNOWN", 32}
    }
            Return uscsCodes
        End Function

    End Class
End Module
