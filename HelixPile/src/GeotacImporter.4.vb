' Reads one triaxial test record out of a text export into a TriaxialTest object. A single cursor
' k moves forward through the string d, and each field is taken as the text between the cursor and
' the next '<'. The header fields come first: times, sample, specimen, depth, dimensions, piston
' correction and comments. Next comes a row of five column labels, matched against a small label
' table to learn the column order. That order then routes the instrument ID, calibration, EX,
' zero, minimum and maximum rows to the right channel fields. Data rows follow until the cursor
' reaches q, and each row becomes one reading. Every read depends on the cursor left by the read
' before it, so reads must stay in file order.
Partial Module GeotacImporter

    Partial Public Class TriaxialTest

        ''' <summary>
        ''' fs receives the parsed values. d is the whole export text. k is the start position and
        ''' is passed ByRef, so the caller sees where parsing stopped. q is the index at which
        ''' reading of data rows stops. Any field whose closing '&lt;' is missing makes IndexOf
        ''' return -1. Substring then raises an exception, which this method does not catch.
        ''' </summary>
        Public Sub Import_Geotac_TestFLEX(ByRef fs As TriaxialTest, ByRef d As String, ByRef k As Integer, ByRef q As Integer, ByRef pb As UnitConversions.UnitConversion)
            ' w and x each hold the index of the '<' that ends the field being read; str holds
            ' that field's text.
            Dim w As Integer
            Dim x As Integer
            Dim str As String

            ' Each field is read the same way: find the next '<' from k, take the text before it,
            ' then move k past the delimiter by a fixed offset. For example, if d from k reads
            ' "S-12<...", w lands on the '<' and str becomes "S-12".
            w = d.IndexOf("<", k)
            str = d.Substring(k, w - k)
            k = w + BinaryResources.GetInt(3)

            w = d.IndexOf("<", k)
            str = d.Substring(k, w - k)
            k = w + BinaryResources.GetInt(3)

            ' Here k first jumps past the next '<', skipping a label or tag, so the captured text
            ' is the value that follows it.
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            w = d.IndexOf("<", k)
            ' An extra offset is subtracted from the length here, so the captured text stops short
            ' of the '<' by that amount.
            str = d.Substring(k, w - BinaryResources.GetInt(0) - k)
            ' An empty field is replaced with the text "NONE", so later code never sees an empty
            ' string for this field.
            If str = "" Then str = "NONE"
            k = w + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            w = d.IndexOf("<", k)
            str = d.Substring(k, w - k)
            ' Two more delimiters are skipped from the start of the last value, so the cursor
            ' lands on the start-time text.
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            w = d.IndexOf("<", k)

            str = d.Substring(k, w - k)
            If str = "" Then str = "NONE"
            ' CDate parses using the current culture's date rules. If parsing fails, the catch
            ' block leaves fs.StartTime as it was.
            Try
                fs.StartTime = CDate(str)
            Catch ex As Exception
                str = str
            End Try


            ' k resumes after the start-time delimiter, then skips one more '<' before the next
            ' field.
            k = w + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(3)
            ' w is set back from the found '<' by a fixed offset, so the captured text excludes a
            ' trailing part of the field.
            w = d.IndexOf("<", k) - BinaryResources.GetInt(18)
            str = d.Substring(k, w - k)
            If str = "" Then str = "NONE"

            ' The cursor continues from the adjusted w rather than from the '<' itself, so this
            ' step depends on the offset applied just above.
            k = w + BinaryResources.GetInt(0)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(3)
            w = d.IndexOf("<", k)
            str = d.Substring(k, w - k)
            If str = "" Then str = "NONE"
            ' The sample number is stored as text, with "NONE" standing in when the field is
            ' empty.
            fs.SampleNo = str

            k = w + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            w = d.IndexOf("<", k)
            str = d.Substring(k, w - k)
            If str = "" Then str = "NONE"
            ' The specimen text is stored in the same way, including the "NONE" placeholder.
            fs.Specimen = str

            k = w + BinaryResources.GetInt(0)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            w = d.IndexOf("<", k)
            str = d.Substring(k, w - k)
            If str = "" Then str = "NONE"
            ' A non-numeric depth, including the "NONE" placeholder, makes CDbl throw. Depth then
            ' takes the fallback value from BinaryResources.GetDouble(8).
            Try
                fs.Depth = CDbl(str)
            Catch ex As Exception
                fs.Depth = BinaryResources.GetDouble(8)
            End Try

            ' The cursor advances from k, the start of the depth text, rather than from w. The two
            ' IndexOf jumps that follow then skip past the depth's delimiter and one more.
            k = k + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            w = d.IndexOf("<", k)
            str = d.Substring(k, w - k)
            ' An empty diameter becomes the numeric text of BinaryResources.GetInt(1), so CDbl
            ' succeeds. Diameter has no Try, so any other non-numeric text raises an exception to
            ' the caller.
            If str = "" Then str = CStr(BinaryResources.GetInt(1))
            fs.Diameter = CDbl(str)
            k = w + BinaryResources.GetInt(0)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            w = d.IndexOf("<", k)
            str = d.Substring(k, w - k)
            If str = "" Then str = CStr(BinaryResources.GetInt(1))
            ' Height uses the same empty-field substitute as the diameter. Any other conversion
            ' failure falls back to BinaryResources.GetDouble(8).
            Try
                fs.Height = CDbl(str)
            Catch ex As Exception
                fs.Height = BinaryResources.GetDouble(8)
            End Try

            ' The cursor again advances from the start of the last value, here the height text,
            ' before skipping two delimiters.
            k = k + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            w = d.IndexOf("<", k)
            str = d.Substring(k, w - k)
            If str = "" Then str = CStr(BinaryResources.GetInt(1))
            ' Piston_Correction has no Try, so non-numeric text here stops the import with an
            ' exception.
            fs.Piston_Correction = CDbl(str)
            k = w + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            w = d.IndexOf("<", k)
            str = d.Substring(k, w - k)
            If str = "" Then str = "NONE"
            ' Comments are stored verbatim up to the next '<', so a comment cannot itself contain
            ' '<'.
            fs.Comments = str
            k = w + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(3)
            ' p is the label table. Each expected column label sits at the slot index that later
            ' serves as that channel's key in e and in the Select Case blocks.
            Dim p As String() = New String(BinaryResources.GetInt(16) - 1) {}
            p(BinaryResources.GetInt(1)) = "TIME MS"
            p(BinaryResources.GetInt(0)) = "LOAD CELL"
            p(BinaryResources.GetInt(3)) = "LOAD FRAME, ENC"
            p(BinaryResources.GetInt(2)) = "AX. DCDT"
            p(BinaryResources.GetInt(15)) = "PORE PRESS"
            ' e records, for each of the five column positions, the index in p of the label found
            ' there. New Integer arrays start at zero, so a column whose label matches nothing
            ' keeps key 0.
            Dim e As Integer() = New Integer(BinaryResources.GetInt(16) - 1) {}
            k = d.IndexOf("<", k)
            ' x marks the end of the first header label. The label text starts just past the '<'
            ' at k.
            x = d.IndexOf("<", k + BinaryResources.GetInt(0))
            str = d.Substring(k + BinaryResources.GetInt(0), x - k - BinaryResources.GetInt(0))
            ' Both sides are upper-cased, so the match ignores case. If more than one slot
            ' matched, the last matching L would win.
            For L = BinaryResources.GetInt(1) To BinaryResources.GetInt(15) Step BinaryResources.GetInt(0)
                If str.ToUpper = p(L).ToUpper Then e(BinaryResources.GetInt(1)) = L
            Next
            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            For L = BinaryResources.GetInt(1) To BinaryResources.GetInt(15) Step BinaryResources.GetInt(0)
                ' This comparison uses p(L) as stored. Every stored label is an upper-case
                ' literal, so it matches the same labels as the other loops.
                If str.ToUpper = p(L) Then e(BinaryResources.GetInt(0)) = L
            Next
            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            For L = BinaryResources.GetInt(1) To BinaryResources.GetInt(15) Step BinaryResources.GetInt(0)
                ' The third, fourth and fifth header labels are matched in the same way. Each
                ' result goes into its own slot of e, in the same slot order used by every later
                ' row.
                If str.ToUpper = p(L).ToUpper Then e(BinaryResources.GetInt(3)) = L
            Next
            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            For L = BinaryResources.GetInt(1) To BinaryResources.GetInt(15) Step BinaryResources.GetInt(0)
                If str.ToUpper = p(L).ToUpper Then e(BinaryResources.GetInt(2)) = L
            Next
            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            For L = BinaryResources.GetInt(1) To BinaryResources.GetInt(15) Step BinaryResources.GetInt(0)
                If str.ToUpper = p(L).ToUpper Then e(BinaryResources.GetInt(15)) = L
            Next

            ' This is the instrument ID row. Each of the five values is routed by its column's key
            ' in e to the matching ID field. A key outside 0 to 4 matches no case, and that value
            ' is dropped.
            k = x + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            If str = "" Then str = "NONE"
            Select Case e(BinaryResources.GetInt(1))
                Case 0
                    fs.ID_LoadCell = str
                Case 1
                    fs.ID_DCDT = str
                Case 2
                    fs.ID_PorePress = str
                Case 3
                    fs.ID_CellPress = str
                Case 4
                    fs.ID_LoadFrameEncoder = str
            End Select

            ' This is the second ID column. It is read straight after the first, so columns inside
            ' a row are expected to be adjacent fields separated only by '<'.
            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            If str = "" Then str = "NONE"
            Select Case e(BinaryResources.GetInt(0))
                Case 0
                    fs.ID_LoadCell = str
                Case 1
                    fs.ID_DCDT = str
                Case 2
                    fs.ID_PorePress = str
                Case 3
                    fs.ID_CellPress = str
                Case 4
                    fs.ID_LoadFrameEncoder = str
            End Select

            ' The remaining ID columns follow. Because every column goes through the same Select
            ' Case, a channel's ID lands in the right field whatever order the header listed the
            ' labels in.
            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            If str = "" Then str = "NONE"
            Select Case e(BinaryResources.GetInt(3))
                Case 0
                    fs.ID_LoadCell = str
                Case 1
                    fs.ID_DCDT = str
                Case 2
                    fs.ID_PorePress = str
                Case 3
                    fs.ID_CellPress = str
                Case 4
                    fs.ID_LoadFrameEncoder = str
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            If str = "" Then str = "NONE"
            Select Case e(BinaryResources.GetInt(2))
                Case 0
                    fs.ID_LoadCell = str
                Case 1
                    fs.ID_DCDT = str
                Case 2
                    fs.ID_PorePress = str
                Case 3
                    fs.ID_CellPress = str
                Case 4
                    fs.ID_LoadFrameEncoder = str
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            If str = "" Then str = "NONE"
            Select Case e(BinaryResources.GetInt(15))
                Case 0
                    fs.ID_LoadCell = str
                Case 1
                    fs.ID_DCDT = str
                Case 2
                    fs.ID_PorePress = str
                Case 3
                    fs.ID_CellPress = str
                Case 4
                    fs.ID_LoadFrameEncoder = str
            End Select


            ' Several delimiters are skipped to reach the first calibration value. Calibration
            ' values are converted with CDbl and have no empty-field substitute, so an empty or
            ' non-numeric cell raises an exception.
            k = k + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(1))
                Case 0
                    fs.CAL_LoadCell = CDbl(str)
                Case 1
                    fs.CAL_DCDT = CDbl(str)
                Case 2
                    fs.CAL_PorePress = CDbl(str)
                Case 3
                    fs.CAL_CellPress = CDbl(str)
                Case 4
                    fs.CAL_LoadFrameEncoder = CDbl(str)
            End Select

            ' The second through fifth calibration columns reuse the column keys in e in the same
            ' slot order as the header.
            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(0))
                Case 0
                    fs.CAL_LoadCell = CDbl(str)
                Case 1
                    fs.CAL_DCDT = CDbl(str)
                Case 2
                    fs.CAL_PorePress = CDbl(str)
                Case 3
                    fs.CAL_CellPress = CDbl(str)
                Case 4
                    fs.CAL_LoadFrameEncoder = CDbl(str)
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(3))
                Case 0
                    fs.CAL_LoadCell = CDbl(str)
                Case 1
                    fs.CAL_DCDT = CDbl(str)
                Case 2
                    fs.CAL_PorePress = CDbl(str)
                Case 3
                    fs.CAL_CellPress = CDbl(str)
                Case 4
                    fs.CAL_LoadFrameEncoder = CDbl(str)
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(2))
                Case 0
                    fs.CAL_LoadCell = CDbl(str)
                Case 1
                    fs.CAL_DCDT = CDbl(str)
                Case 2
                    fs.CAL_PorePress = CDbl(str)
                Case 3
                    fs.CAL_CellPress = CDbl(str)
                Case 4
                    fs.CAL_LoadFrameEncoder = CDbl(str)
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(15))
                Case 0
                    fs.CAL_LoadCell = CDbl(str)
                Case 1
                    fs.CAL_DCDT = CDbl(str)
                Case 2
                    fs.CAL_PorePress = CDbl(str)
                Case 3
                    fs.CAL_CellPress = CDbl(str)
                Case 4
                    fs.CAL_LoadFrameEncoder = CDbl(str)
            End Select


            ' This is the EX row. For a column keyed 4, the text is read only to move the cursor;
            ' no field of fs is set from it.
            k = k + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(1))
                Case 0
                    fs.EX_LoadCell = CDbl(str)
                Case 1
                    fs.EX_DCDT = CDbl(str)
                Case 2
                    fs.EX_PorePress = CDbl(str)
                Case 3
                    fs.EX_CellPress = CDbl(str)
                Case 4
                    str = str
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            ' In this column's block, a key of 0 also stores nothing, so the value is skipped for
            ' both key 0 and key 4.
            Select Case e(BinaryResources.GetInt(0))
                Case 1
                    fs.EX_DCDT = CDbl(str)
                Case 2
                    fs.EX_PorePress = CDbl(str)
                Case 3
                    fs.EX_CellPress = CDbl(str)
                Case 4
                    str = str
                Case 0
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(3))
                Case 0
                    fs.EX_LoadCell = CDbl(str)
                Case 1
                    fs.EX_DCDT = CDbl(str)
                Case 2
                    fs.EX_PorePress = CDbl(str)
                Case 3
                    fs.EX_CellPress = CDbl(str)
                Case 4
                    str = str
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(2))
                Case 0
                    fs.EX_LoadCell = CDbl(str)
                Case 1
                    fs.EX_DCDT = CDbl(str)
                Case 2
                    fs.EX_PorePress = CDbl(str)
                Case 3
                    fs.EX_CellPress = CDbl(str)
                Case 4
                    str = str
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            ' The fifth EX column has the same shape as the second: keys 1 to 3 are stored, and
            ' keys 0 and 4 leave fs unchanged.
            Select Case e(BinaryResources.GetInt(15))
                Case 1
                    fs.EX_DCDT = CDbl(str)
                Case 2
                    fs.EX_PorePress = CDbl(str)
                Case 3
                    fs.EX_CellPress = CDbl(str)
                Case 4
                    str = str
                Case 0
            End Select


            ' This is the zero-offset row. It is routed like the EX row: keys 0 to 3 set a Zero_
            ' field, and key 4 only advances the cursor.
            k = k + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(1))
                Case 0
                    fs.Zero_LoadCell = CDbl(str)
                Case 1
                    fs.Zero_DCDT = CDbl(str)
                Case 2
                    fs.Zero_PorePress = CDbl(str)
                Case 3
                    fs.Zero_CellPress = CDbl(str)
                Case 4
                    str = str
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(0))
                Case 0
                    fs.Zero_LoadCell = CDbl(str)
                Case 1
                    fs.Zero_DCDT = CDbl(str)
                Case 2
                    fs.Zero_PorePress = CDbl(str)
                Case 3
                    fs.Zero_CellPress = CDbl(str)
                Case 4
                    str = str
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(3))
                Case 0
                    fs.Zero_LoadCell = CDbl(str)
                Case 1
                    fs.Zero_DCDT = CDbl(str)
                Case 2
                    fs.Zero_PorePress = CDbl(str)
                Case 3
                    fs.Zero_CellPress = CDbl(str)
                Case 4
                    str = str
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(2))
                Case 0
                    fs.Zero_LoadCell = CDbl(str)
                Case 1
                    fs.Zero_DCDT = CDbl(str)
                Case 2
                    fs.Zero_PorePress = CDbl(str)
                Case 3
                    fs.Zero_CellPress = CDbl(str)
                Case 4
                    str = str
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(15))
                Case 0
                    fs.Zero_LoadCell = CDbl(str)
                Case 1
                    fs.Zero_DCDT = CDbl(str)
                Case 2
                    fs.Zero_PorePress = CDbl(str)
                Case 3
                    fs.Zero_CellPress = CDbl(str)
                Case 4
                    str = str
            End Select


            ' This is the minimum row. Unlike the EX and zero rows, key 4 here does set a field,
            ' MIN_LoadFrame.
            k = k + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(1))
                Case 0
                    fs.MIN_LoadCell = CDbl(str)
                Case 1
                    fs.MIN_DCDT = CDbl(str)
                Case 2
                    fs.MIN_PorePress = CDbl(str)
                Case 3
                    fs.MIN_CellPress = CDbl(str)
                Case 4
                    fs.MIN_LoadFrame = CDbl(str)
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(0))
                Case 0
                    fs.MIN_LoadCell = CDbl(str)
                Case 1
                    fs.MIN_DCDT = CDbl(str)
                Case 2
                    fs.MIN_PorePress = CDbl(str)
                Case 3
                    fs.MIN_CellPress = CDbl(str)
                Case 4
                    fs.MIN_LoadFrame = CDbl(str)
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(3))
                Case 0
                    fs.MIN_LoadCell = CDbl(str)
                Case 1
                    fs.MIN_DCDT = CDbl(str)
                Case 2
                    fs.MIN_PorePress = CDbl(str)
                Case 3
                    fs.MIN_CellPress = CDbl(str)
                Case 4
                    fs.MIN_LoadFrame = CDbl(str)
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(2))
                Case 0
                    fs.MIN_LoadCell = CDbl(str)
                Case 1
                    fs.MIN_DCDT = CDbl(str)
                Case 2
                    fs.MIN_PorePress = CDbl(str)
                Case 3
                    fs.MIN_CellPress = CDbl(str)
                Case 4
                    fs.MIN_LoadFrame = CDbl(str)
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(15))
                Case 0
                    fs.MIN_LoadCell = CDbl(str)
                Case 1
                    fs.MIN_DCDT = CDbl(str)
                Case 2
                    fs.MIN_PorePress = CDbl(str)
                Case 3
                    fs.MIN_CellPress = CDbl(str)
                Case 4
                    fs.MIN_LoadFrame = CDbl(str)
            End Select


            ' The maximum row mirrors the minimum row, with key 4 going to MAX_LoadFrame.
            k = k + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(1))
                Case 0
                    fs.MAX_LoadCell = CDbl(str)
                Case 1
                    fs.MAX_DCDT = CDbl(str)
                Case 2
                    fs.MAX_PorePress = CDbl(str)
                Case 3
                    fs.MAX_CellPress = CDbl(str)
                Case 4
                    fs.MAX_LoadFrame = CDbl(str)
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(0))
                Case 0
                    fs.MAX_LoadCell = CDbl(str)
                Case 1
                    fs.MAX_DCDT = CDbl(str)
                Case 2
                    fs.MAX_PorePress = CDbl(str)
                Case 3
                    fs.MAX_CellPress = CDbl(str)
                Case 4
                    fs.MAX_LoadFrame = CDbl(str)
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(3))
                Case 0
                    fs.MAX_LoadCell = CDbl(str)
                Case 1
                    fs.MAX_DCDT = CDbl(str)
                Case 2
                    fs.MAX_PorePress = CDbl(str)
                Case 3
                    fs.MAX_CellPress = CDbl(str)
                Case 4
                    fs.MAX_LoadFrame = CDbl(str)
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(2))
                Case 0
                    fs.MAX_LoadCell = CDbl(str)
                Case 1
                    fs.MAX_DCDT = CDbl(str)
                Case 2
                    fs.MAX_PorePress = CDbl(str)
                Case 3
                    fs.MAX_CellPress = CDbl(str)
                Case 4
                    fs.MAX_LoadFrame = CDbl(str)
            End Select

            k = x + BinaryResources.GetInt(0)
            x = d.IndexOf("<", k)
            str = d.Substring(k, x - k)
            Select Case e(BinaryResources.GetInt(15))
                Case 0
                    fs.MAX_LoadCell = CDbl(str)
                Case 1
                    fs.MAX_DCDT = CDbl(str)
                Case 2
                    fs.MAX_PorePress = CDbl(str)
                Case 3
                    fs.MAX_CellPress = CDbl(str)
                Case 4
                    fs.MAX_LoadFrame = CDbl(str)
            End Select

            ' Several delimiters are skipped to reach the first data row; k then points at that
            ' row's time text.
            k = k + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(3)
            k = d.IndexOf("<", k) + BinaryResources.GetInt(3)
            ' Existing readings are cleared first, so after the import fs.Readings holds only rows
            ' from this text.
            fs.Readings.Clear()
            ' t counts loop passes plus rows rejected for a bad time. It starts at -1, so the
            ' first pass makes it zero.
            Dim t As Integer = -1
            ' x is the index of the last delimiter read, so the loop keeps going while parsing is
            ' still before the bound q.
            Do While x < q
                t = t + BinaryResources.GetInt(0)
                Dim pbg As New GeotacImporter.TriaxialInstrumentReading
                k = k 'In case file doesn't specify all lines
                If (k >= q) Then Exit Do

                x = d.IndexOf("<", k)
                str = d.Substring(k, x - k)

                ' TestTime is set to the current time first and then replaced by the parsed value.
                ' If CDate fails, Continue Do jumps to the next pass before fs.Readings.Add, so
                ' that row is not kept.
                Try
                    pbg.TestTime = Now
                    pbg.TestTime = CDate(str)
                Catch ex As Exception
                    t = t + BinaryResources.GetInt(0)
                    Continue Do
                End Try

                ' The search starts from k, the start of the time text, so it finds the '<' that
                ' ends the time. k then moves past it to the first channel value.
                k = d.IndexOf("<", k) + BinaryResources.GetInt(0)
                x = d.IndexOf("<", k)
                str = d.Substring(k, x - k)
                ' The five channel values in a row are routed by the same column keys as the
                ' header rows, so each reading fills its READ_ fields in header order.
                Select Case e(BinaryResources.GetInt(1))
                    Case 0
                        pbg.READ_LOAD = CDbl(str)
                    Case 1
                        pbg.READ_DCDT = CDbl(str)
                    Case 2
                        pbg.READ_PORE = CDbl(str)
                    Case 3
                        pbg.READ_CELL = CDbl(str)
                    Case 4
                        pbg.READ_PLATTEN = CDbl(str)
                End Select

                k = x + BinaryResources.GetInt(0)
                x = d.IndexOf("<", k)
                str = d.Substring(k, x - k)
                Select Case e(BinaryResources.GetInt(0))
                    Case 0
                        pbg.READ_LOAD = CDbl(str)
                    Case 1
                        pbg.READ_DCDT = CDbl(str)
                    Case 2
                        pbg.READ_PORE = CDbl(str)
                    Case 3
                        pbg.READ_CELL = CDbl(str)
                    Case 4
                        pbg.READ_PLATTEN = CDbl(str)
                End Select

                k = x + BinaryResources.GetInt(0)
                x = d.IndexOf("<", k)
                str = d.Substring(k, x - k)
                Select Case e(BinaryResources.GetInt(3))
                    Case 0
                        pbg.READ_LOAD = CDbl(str)
                    Case 1
                        pbg.READ_DCDT = CDbl(str)
                    Case 2
                        pbg.READ_PORE = CDbl(str)
                    Case 3
                        pbg.READ_CELL = CDbl(str)
                    Case 4
                        pbg.READ_PLATTEN = CDbl(str)
                End Select

                k = x + BinaryResources.GetInt(0)
                x = d.IndexOf("<", k)
                str = d.Substring(k, x - k)
                Select Case e(BinaryResources.GetInt(2))
                    Case 0
                        pbg.READ_LOAD = CDbl(str)
                    Case 1
                        pbg.READ_DCDT = CDbl(str)
                    Case 2
                        pbg.READ_PORE = CDbl(str)
                    Case 3
                        pbg.READ_CELL = CDbl(str)
                    Case 4
                        pbg.READ_PLATTEN = CDbl(str)
                End Select

                k = x + BinaryResources.GetInt(0)
                x = d.IndexOf("<", k)
                str = d.Substring(k, x - k)
                Select Case e(BinaryResources.GetInt(15))
                    Case 0
                        pbg.READ_LOAD = CDbl(str)
                    Case 1
                        pbg.READ_DCDT = CDbl(str)
                    Case 2
                        pbg.READ_PORE = CDbl(str)
                    Case 3
                        pbg.READ_CELL = CDbl(str)
                    Case 4
                        pbg.READ_PLATTEN = CDbl(str)
                End Select


                ' The reading is added only after all five columns have been read; a failed CDbl
                ' on any column raises an exception before this line.
                fs.Readings.Add(pbg)
                ' k skips past the row's closing delimiter by a fixed offset so that the next pass
                ' starts at the next row's time text.
                k = x + BinaryResources.GetInt(3)
            Loop

        End Sub


    End Class

End Module
