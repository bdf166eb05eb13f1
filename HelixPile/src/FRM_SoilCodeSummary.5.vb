' Saves the summary grid to a text file and reads per-row code choices from the design-section
' grid. SaveExternalUserCodes builds one string. It starts with a short header, then adds, for
' each SummaryGrid row, the type text, the name text and forty numeric cells converted with CInt
' or CDbl, each followed by a separator from TextDecoder.Decode. It then writes that string with
' PrintLine on file number 6. GetUserMultipleCodes walks the bounds of userCodes, building a
' SoilCodeEntry for each matching DesignSectionGrid row. Both methods wrap their work in Try
' blocks whose Catch returns without reporting.
Partial Public Class FRM_SoilCodeSummary
    Inherits Form

#Region "User Multiple Choice Codes Save/Load"


    ''' <summary>
    ''' Save the code summary table to an external text file.
    ''' User will load or save these codes in the "File" portion of the code summary input portion 
    ''' </summary>
    ''' <param name="path">path of external text file where the code summary is being saved</param>
    Private Sub SaveExternalUserCodes(ByVal path As String)
        ' An exception from any conversion or file call jumps to the Catch below and ends the
        ' method; if it is raised before FileOpen, no file is written.
        Try
            ' The header holds just the two labels, each followed by "#", and no line break is
            ' added, so the first row's text follows straight after the second "#".
            Dim stringExternalCodes As String = "Code Type" & "#"
            stringExternalCodes = stringExternalCodes & "Code Name" & "#"


            ' With zero grid rows the loop body never runs and only the header is written.
            For i = 0 To SummaryGrid.Rows.Count - 1
                'Each iteration in this for loop stores a single row of the summary table

                'Store the name of elements in the input summary 
                Dim userCodeType As String = SummaryGrid.Item(0, i).Value
                ' An empty cell gives Nothing here, which concatenates below as an empty string
                ' rather than throwing.
                Dim userCodeName As String = SummaryGrid.Item(1, i).Value
                ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4; a blank or
                ' non-numeric cell throws InvalidCastException, which abandons the whole save
                ' through the Catch.
                Dim codeValue1 As Integer = CInt(SummaryGrid.Item(2, i).Value)
                ' Columns 3 to 17 are read in order into fields 2 to 16, and CStr on a Double
                ' follows the current culture, so the decimal separator in the file can differ
                ' between machines.
                Dim codeValue2 As Double = CDbl(SummaryGrid.Item(3, i).Value)
                Dim codeValue3 As Double = CDbl(SummaryGrid.Item(4, i).Value)
                Dim codeValue4 As Double = CDbl(SummaryGrid.Item(5, i).Value)
                Dim codeValue5 As Double = CDbl(SummaryGrid.Item(6, i).Value)
                Dim codeValue6 As Double = CDbl(SummaryGrid.Item(7, i).Value)
                Dim codeValue7 As Double = CDbl(SummaryGrid.Item(8, i).Value)
                Dim codeValue8 As Double = CDbl(SummaryGrid.Item(9, i).Value)
                Dim codeValue9 As Double = CDbl(SummaryGrid.Item(10, i).Value)
                Dim codeValue10 As Double = CDbl(SummaryGrid.Item(11, i).Value)
                Dim codeValue11 As Double = CDbl(SummaryGrid.Item(12, i).Value)
                Dim codeValue12 As Double = CDbl(SummaryGrid.Item(13, i).Value)
                Dim codeValue13 As Double = CDbl(SummaryGrid.Item(14, i).Value)
                Dim codeValue14 As Double = CDbl(SummaryGrid.Item(15, i).Value)
                Dim codeValue15 As Double = CDbl(SummaryGrid.Item(16, i).Value)
                Dim codeValue16 As Double = CDbl(SummaryGrid.Item(17, i).Value)
                ' From field 17 on, the column index comes from a BinaryResources.GetInt lookup
                ' instead of a literal, so the column feeding each of fields 17 to 40 is set by
                ' that lookup, and changing it reorders the saved fields.
                Dim codeValue17 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(14), i).Value)
                Dim codeValue18 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(66), i).Value)
                ' Fields 19 to 21 go through CInt, so any fractional value in those columns is
                ' rounded before saving.
                Dim codeValue19 As Integer = CInt(SummaryGrid.Item(BinaryResources.GetInt(42), i).Value)
                Dim codeValue20 As Integer = CInt(SummaryGrid.Item(BinaryResources.GetInt(67), i).Value)
                Dim codeValue21 As Integer = CInt(SummaryGrid.Item(BinaryResources.GetInt(68), i).Value)
                Dim codeValue22 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(69), i).Value)
                Dim codeValue23 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(70), i).Value)
                Dim codeValue24 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(71), i).Value)
                Dim codeValue25 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(72), i).Value)
                Dim codeValue26 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(73), i).Value)
                Dim codeValue27 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(74), i).Value)
                Dim codeValue28 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(75), i).Value)
                Dim codeValue29 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(76), i).Value)
                Dim codeValue30 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(43), i).Value)
                Dim codeValue31 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(77), i).Value)
                Dim codeValue32 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(78), i).Value)
                Dim codeValue33 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(79), i).Value)
                Dim codeValue34 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(80), i).Value)
                Dim codeValue35 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(81), i).Value)
                Dim codeValue36 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(82), i).Value)
                Dim codeValue37 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(256), i).Value)
                Dim codeValue38 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(257), i).Value)
                Dim codeValue39 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(37), i).Value)
                Dim codeValue40 As Double = CDbl(SummaryGrid.Item(BinaryResources.GetInt(39), i).Value)

                ' Each field is followed by the same separator from TextDecoder.Decode with
                ' argument 62135, in the order type, name, then codeValue1 to codeValue40; reading
                ' the file back depends on that exact order and field count.
                stringExternalCodes = stringExternalCodes & userCodeType & TextDecoder.Decode("", 62135) &
                    userCodeName & TextDecoder.Decode("", 62135) &
                    CStr(codeValue1) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue2) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue3) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue4) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue5) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue6) & TextDecoder.Decode("", 62135)
                ' The row is split over several statements only for layout; the result equals one
                ' long concatenation.
                stringExternalCodes = stringExternalCodes & CStr(codeValue7) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue8) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue9) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue10) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue11) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue12) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue13) & TextDecoder.Decode("", 62135)
                stringExternalCodes = stringExternalCodes & CStr(codeValue14) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue15) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue16) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue17) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue18) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue19) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue20) & TextDecoder.Decode("", 62135)
                stringExternalCodes = stringExternalCodes & CStr(codeValue21) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue22) & TextDecoder.Decode("", 62135)
                stringExternalCodes = stringExternalCodes & CStr(codeValue23) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue24) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue25) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue26) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue27) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue28) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue29) & TextDecoder.Decode("", 62135)
                stringExternalCodes = stringExternalCodes & CStr(codeValue30) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue31) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue32) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue33) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue34) & TextDecoder.Decode("", 62135)
                ' The last field ends with TextDecoder.Decode called with 61109 instead of the
                ' field separator, and this is the only boundary written between one row and the
                ' next.
                stringExternalCodes = stringExternalCodes & CStr(codeValue35) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue36) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue37) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue38) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue39) & TextDecoder.Decode("", 62135) &
                    CStr(codeValue40) & TextDecoder.Decode("", 61109)
            Next


            'Save all the codes
            FileOpen(6, path, OpenMode.Output)
            ' FileOpen in Output mode creates the file or truncates an existing one. Number 6 is
            ' fixed, so if that file number is already open, FileOpen raises an error and the
            ' Catch ends the save. PrintLine adds one line terminator after the whole accumulated
            ' text.
            PrintLine(6, stringExternalCodes)
            ' Closing flushes the written text to disk and frees file number 6 for the next call.
            FileClose(6)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Get the user's selected codes for user multiple choice options from the GUI
    ''' </summary>
    ''' <param name="userCodes">Array of design sections, one per row to read</param>
    ''' <param name="excelExport">Array of soil code sets</param>
    Private Sub GetUserMultipleCodes(ByRef userCodes As SummaryTableBuilder.DesignSection(), ByRef excelExport As SoilCodeDefaults.SoilCodeSet())
        ' Holds the index of the last summary row, one less than the row count.
        Dim numberOfUserAttributes As Integer = SummaryGrid.Rows.Count - 1

        Try

            ' The loop bound comes from the userCodes array and not from the grid, while index i
            ' is used as a DesignSectionGrid row. More array elements than grid rows makes Item
            ' throw and ends the loop in the Catch. An empty array, with upper bound -1, runs no
            ' iteration.
            For i = 0 To userCodes.GetUpperBound(0)
                Dim singleUserCode As New StageListHelpers.SoilCodeEntry
                ' An empty cell makes ToString throw a NullReferenceException, which ends the
                ' loop. The match is exact and case-sensitive, and any other text leaves Enabled
                ' at its default.
                If DesignSectionGrid.Item(0, i).Value.ToString = "String" Then
                    singleUserCode.Enabled = True
                End If

                ' IndexOf gives the position of the column 1 text among CodeTypeColumn's items, or
                ' -1 when it is absent; with items "A" and "B", a cell holding "B" sets CodeIndex
                ' to 1.
                singleUserCode.CodeIndex = CodeTypeColumn.Items.IndexOf(DesignSectionGrid.Item(1, i).Value.ToString)

            Next

        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
