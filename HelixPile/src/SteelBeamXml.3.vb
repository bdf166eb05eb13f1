Partial Module SteelBeamXml

    ' SteelBeamSection.Type as files older than the Type field give it by flags: no flag is the
    ' plain (I) section, 0 as SteelBeamXml.8 draws it; the two flagged kinds are numbered after it
    ' in the order the reader lists them.
    Private Enum EnumSteelSectionType
        INDEX = 0
        ''' <summary>
        ''' BUILD (1) is the value the writer turns into the INDEX flag and the value the reader
        ''' rebuilds from that flag. Keep these numbers stable, because records at or past the
        ''' Type-field version store Type as a plain integer.
        ''' </summary>
        BUILD = 1
        SECTION = 2
    End Enum

    ''' <summary>
    ''' Appends one section record to oData rather than replacing it, so a caller can put a header
    ''' in front first. Name and Section end with a tab. The numeric and flag fields end with cDel,
    ''' and Zyy closes that block with a tab. Every field gated on ver must use the same threshold
    ''' as in StringToSteelBeam, or the reader loses its place. Because beam is ByRef, filling in an
    ''' empty Name or Section also changes the caller's object.
    ''' </summary>
    Public Sub SteelBeamToString(ByRef oData As String,
                                 ByRef beam As SteelBeamSection,
                                 ByRef cDel As String,
                                 ByRef ver As Double)

        If beam.Name = "" Then
            beam.Name = "NO NAME SECTION"
        End If
        If beam.Section = "" Then
            beam.Section = "NO NAME SECTION"
        End If

        '-------Flag
        Dim Khoa As Boolean = False
        Dim TiredColumn As Boolean = False
        Dim INDEX As Boolean = False


        ' Type is also written as three booleans so that readers of older records can still
        ' recover the section kind. Type 1 (BUILD) sets the flag written after rY, Type 0 (INDEX)
        ' sets the flag written after Fy, and Type 2 (SECTION) sets the flag written after
        ' IsComposite. Any other Type leaves all three False.
        Select Case beam.Type
            Case EnumSteelSectionType.BUILD
                INDEX = True
            Case EnumSteelSectionType.INDEX
                Khoa = True
            Case EnumSteelSectionType.SECTION
                TiredColumn = True
        End Select

        ' Name and Section end with a tab, not cDel, so either may contain the cDel character
        ' without splitting the field on reading.
        oData &= beam.Name & vbTab
        oData &= beam.Section & vbTab

        ' From here the order is fixed and unlabelled. StringToSteelBeam reads the fields purely
        ' by position, so inserting, removing or reordering one shifts every later field in both
        ' methods.
        oData &= beam.A & cDel
        oData &= beam.bf & cDel
        oData &= beam.Cw & cDel
        oData &= beam.D & cDel
        oData &= beam.E & cDel
        oData &= beam.Fy & cDel
        oData &= Khoa & cDel
        oData &= beam.IsComposite & cDel

        oData &= TiredColumn & cDel
        oData &= beam.IsCustom & cDel
        oData &= beam.IsFlat & cDel
        oData &= beam.Ixx & cDel
        oData &= beam.Iyy & cDel
        oData &= beam.J & cDel
        oData &= beam.k & cDel
        oData &= beam.Rotation & cDel
        oData &= beam.rT & cDel
        oData &= beam.rX & cDel
        oData &= beam.rY & cDel

        ' The INDEX flag exists only from version GetDouble(259) on. The reader checks the same
        ' threshold and otherwise goes straight from rY to Sxx.
        If ver >= BinaryResources.GetDouble(259) Then
            oData &= INDEX & cDel
        End If
        oData &= beam.Sxx & cDel
        oData &= beam.Syy & cDel
        oData &= beam.T & cDel

        oData &= beam.tf & cDel
        oData &= beam.tP & cDel
        oData &= beam.tw & cDel

        oData &= beam.W & cDel
        oData &= beam.Zxx & cDel
        ' Zyy ends with a tab. The reader therefore stops it at vbTab and advances by length plus
        ' two, not plus one.
        oData &= beam.Zyy & vbTab

        ' Type is written as its integer value. Records that carry it are read back directly
        ' instead of rebuilding Type from the three flags.
        If ver >= BinaryResources.GetDouble(3623) Then
            oData &= beam.Type & vbTab
        End If

        ' The last two booleans exist only from version GetDouble(4320) on. The reader gives both
        ' False for older records.
        If ver >= BinaryResources.GetDouble(4320) Then
            oData &= beam.IsWelded & cDel
            oData &= beam.IsColdFormed & vbTab
        End If

    End Sub
    ''' <summary>
    ''' Parses one record laid out by SteelBeamToString, starting at startChar, and fills beam field
    ''' by field. It returns the cursor position so a caller can go on parsing from there. Each
    ''' field is cut by UnitConversions.GetTextToChar up to its terminator, and the cursor then
    ''' moves past the text. Text that CDbl, CBool or CInt cannot convert throws, leaving beam only
    ''' partly filled.
    ''' </summary>
    Public Function StringToSteelBeam(ByRef oData As String,
                                     startChar As Integer,
                                     ByRef beam As SteelBeamSection,
                                     ByRef cDel As String,
                                     ByRef ver As Double) As Integer

        Dim nChar As Integer, tempStr As String
        ' nChar is the last valid index of oData and is passed as the end bound for every field
        ' read.
        nChar = oData.Length - 1
        Dim newStartChar As Integer = startChar
        beam.Name = UnitConversions.GetTextToChar(oData, newStartChar, nChar, vbTab, True)
        tempStr = beam.Name.ToString
        ' After a tab-ended field the cursor moves by length plus two, and after a cDel-ended
        ' field by length plus one. Example: Name "W10" read from startChar 0 moves the cursor to
        ' 0 + 3 + 2 = 5.
        newStartChar += tempStr.Length + 2

        beam.Section = UnitConversions.GetTextToChar(oData, newStartChar, nChar, vbTab, True)
        tempStr = beam.Section.ToString
        newStartChar += tempStr.Length + 2

        ' DES is not stored in the record; it is taken from Section.
        beam.DES = beam.Section
        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'A
        beam.A = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'bf
        beam.bf = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'Cw
        beam.Cw = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'D
        beam.D = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'E
        beam.E = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'fy
        beam.Fy = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True)
        ' Khoa is read so that the cursor steps over its field and stays aligned with the writer's
        ' order.
        Dim Khoa As Boolean = CBool(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True)
        beam.IsComposite = CBool(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True)
        ' TiredColumn is kept for rebuilding Type when the record has no Type field.
        Dim TiredColumn As Boolean = CBool(tempStr)
        newStartChar += tempStr.Length + 1
        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True)
        beam.IsCustom = CBool(tempStr)
        newStartChar += tempStr.Length + 1
        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True)
        beam.IsFlat = CBool(tempStr)
        newStartChar += tempStr.Length + 1
        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'Ixx
        beam.Ixx = CDbl(tempStr)
        newStartChar += tempStr.Length + 1
        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'Iyy
        beam.Iyy = CDbl(tempStr)
        newStartChar += tempStr.Length + 1
        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'J
        beam.J = CDbl(tempStr)
        newStartChar += tempStr.Length + 1
        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'k
        beam.k = CDbl(tempStr)
        newStartChar += tempStr.Length + 1
        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True)
        beam.Rotation = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True)
        beam.rT = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True)
        beam.rX = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True)
        beam.rY = CDbl(tempStr)
        newStartChar += tempStr.Length + 1
        ' Records older than the INDEX flag default it to False. Such records can therefore only
        ' rebuild Type as INDEX or SECTION.
        Dim INDEX As Boolean
        If ver >= BinaryResources.GetDouble(259) Then
            tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True)
            INDEX = CBool(tempStr)
            newStartChar += tempStr.Length + 1
        Else
            INDEX = False
        End If

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'Sxx
        beam.Sxx = CDbl(tempStr)
        newStartChar += tempStr.Length + 1
        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'Syy
        beam.Syy = CDbl(tempStr)
        newStartChar += tempStr.Length + 1
        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'T
        beam.T = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'tf
        beam.tf = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'tP
        beam.tP = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'tw
        beam.tw = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'W
        beam.W = CDbl(tempStr)
        newStartChar += tempStr.Length + 1

        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, cDel, True) 'Zxx
        beam.Zxx = CDbl(tempStr)
        newStartChar += tempStr.Length + 1
        ' Zyy is the tab-ended field that closes the numeric block, matching the writer.
        tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, vbTab, True) 'Zyy
        beam.Zyy = CDbl(tempStr)
        newStartChar += tempStr.Length + 2

        ' Newer records give Type directly; older ones rebuild it from the flags. TiredColumn is
        ' checked last, so it wins when both flags are set. Examples: INDEX True alone gives BUILD
        ' (1); INDEX and TiredColumn both True give SECTION (2); neither gives INDEX (0).
        If ver >= BinaryResources.GetDouble(3623) Then
            tempStr = UnitConversions.GetTextToChar(oData, newStartChar, nChar, vbTab, True) 'Type
            beam.Type = CInt(tempStr)
            newStartChar += tempStr.Length + 2
        Else
            beam.Type = EnumSteelSectionType.INDEX
            If INDEX Then
                beam.Type = EnumSteelSectionType.BUILD
            End If
            If TiredColumn Then
                beam.Type = EnumSteelSectionType.SECTION
            End If
        End If
        ' From version GetDouble(4320) on, two booleans follow, and IsColdFormed is read up to a
        ' carriage return. Older records get False for both.
        If ver >= BinaryResources.GetDouble(4320) Then
            beam.IsWelded = UnitConversions.GetTextToCharNew(oData, newStartChar, cDel)
            beam.IsColdFormed = UnitConversions.GetTextToCharNew(oData, newStartChar, ControlChars.Cr)
        Else
            beam.IsWelded = False
            beam.IsColdFormed = False
        End If
        ' The returned position lets the caller continue reading after this record.
        Return newStartChar
    End Function

    ''' <summary>
    ''' Builds a standalone record: the version and unit system come first, then the section fields
    ''' appended by SteelBeamToString. db starts as Nothing, which VB's &amp; operator treats as an
    ''' empty string.
    ''' </summary>
    Public Function SteelBeamToDatabase(ByRef beam As SteelBeamSection, ByRef ver As Double, ByRef u As ProjectInfoHelper.ProjectInfo2, ByRef cDel As String) As String

        Dim db As String
        db = db & ver & cDel & u.UnitSystem & vbTab

        ' The ver written in the header is the same ver that gates the optional fields. A reader
        ' that takes ver from the header therefore knows which fields follow.
        SteelBeamToString(db, beam, cDel, ver)

        Return db
    End Function

    ''' <summary>
    ''' Draws a nine-column results table for Mat on the print page, with the title at (index1, i).
    ''' It returns the y of the bottom edge of the last drawn row so the caller can continue
    ''' printing below it. values(column, row) holds the headers in row 0, the unit labels in row 1
    ''' and one Mat element per row from row 2 on.
    ''' </summary>
    Public Function PrintBeamCheckData(ByRef Mat As BeamCheckData(), ByVal index1 As Integer, ByVal i As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef _u As ProjectInfoHelper.ProjectInfo2) As Integer
        Dim ACTION As Integer
        Dim FontSize As Integer = 14
        Dim f As New Font("Arial", FontSize, FontStyle.Bold)
        Dim newPen As New Pen(Color.Black)
        Dim newBrush As New System.Drawing.SolidBrush(Color.Black)

        ' j is Mat's last index, so the data rows are 2 to j + 2. An empty array gives j = -1 and
        ' no data rows.
        Dim j As Integer = Mat.GetUpperBound(0)
        Dim values(20, j + 2) As String
        Dim cwidth() As Integer
        ReDim cwidth(20)
        Dim pointTextY As Integer
        Dim pointTextX As Integer
        Dim iPrint As Integer
        Dim kk As Single
        values(1, 0) = "No."
        values(2, 0) = "Sect. no."
        values(3, 0) = "Le."
        values(4, 0) = "Lex"
        values(5, 0) = "Ley"
        values(6, 0) = "Lb"
        values(7, 0) = "e"
        values(8, 0) = "f"
        values(9, 0) = "NS"


        ' Row 1 holds the unit labels; SI and Metric set the same labels.
        Select Case _u.UnitSystem
            Case eUnitSystem.SI
                values(1, 1) = "(kN)"
                values(2, 1) = "(kN)"
                values(3, 1) = "(kN)"
                values(4, 1) = "(m)"
                values(5, 1) = "(m)"
                values(6, 1) = "(m)"
                values(7, 1) = "(t/m3)"
                values(8, 1) = "(t/m3)"
                values(9, 1) = "(t/m3)"

            Case eUnitSystem.Metric
                values(1, 1) = "(kN)"
                values(2, 1) = "(kN)"
                values(3, 1) = "(kN)"
                values(4, 1) = "(m)"
                values(5, 1) = "(m)"
                values(6, 1) = "(m)"
                values(7, 1) = "(t/m3)"
                values(8, 1) = "(t/m3)"
                values(9, 1) = "(t/m3)"
        End Select

        ' Row ACTION shows Mat(ACTION - 2). Numeric members become text through the implicit
        ' conversion on assignment to the String array.
        For ACTION = 2 To j + 2
            values(1, ACTION) = Mat(ACTION - 2).GoverningClause
            values(2, ACTION) = Mat(ACTION - 2).AppliedLoad
            values(3, ACTION) = Mat(ACTION - 2).PhiFactor
            values(4, ACTION) = Mat(ACTION - 2).Lx
            values(5, ACTION) = Mat(ACTION - 2).Ly
            values(6, ACTION) = Mat(ACTION - 2).Lb
            values(7, ACTION) = Mat(ACTION - 2).Eccentricity
            values(8, ACTION) = Mat(ACTION - 2).FlexuralCapacity
            values(9, ACTION) = Mat(ACTION - 2).ShearCapacity
        Next

        ' Column widths are in page units: column 1 is 364 wide, and columns 3 to 9 are 54 each.
        cwidth(1) = 60 + 304
        For iPrint = 3 To 9
            cwidth(iPrint) = 54
        Next

        f = New Font("Bahnschrift", 9, FontStyle.Underline)
        Dim s8 As String = "TABLE  1.    RESULT AFTER  CHECKING  STABILITY"
        ev.Graphics.DrawString(s8, f, newBrush, index1, i)


        ' The header cells start 71 units below the title.
        i = i + 71
        pointTextY = index1
        pointTextX = index1
        cwidth(0) = 0

        ' pointTextX adds up the widths of the previous columns, so each column starts where the
        ' last one ended. cwidth(0) = 0 makes column 1 start at index1, and column 2 starts at
        ' index1 + 364.
        For ACTION = 1 To 9

            Dim iW As Single = cwidth(ACTION)
            Dim iH As Single = 13 * 1.3

            pointTextX += cwidth(ACTION - 1)
            pointTextY = pointTextX
            Dim YY As Single = i

            ev.Graphics.DrawRectangle(newPen, pointTextY, YY, iW, iH)


            f = New Font("Bahnschrift", 7, FontStyle.Italic)
            ' Text is centred roughly: half the cell width, minus 3.7 units per character for the
            ' italic header and 3 per character for the data.
            Dim center_W As Integer = pointTextY + iW / 2 - values(ACTION, 0).Length * 3.7
            ev.Graphics.DrawString(values(ACTION, 0), f, newBrush, center_W, i + 10)

            f = New Font("Bahnschrift", 7, FontStyle.Regular)
            center_W = pointTextY + iW / 2 - values(ACTION, 1).Length * 3.7
            ev.Graphics.DrawString(values(ACTION, 1), f, newBrush, center_W, i + 71)

            ' Data cells stack below the header cell, each 13 * 1.3 = 16.9 units high. kk restarts
            ' for every column, so after the last column it marks the bottom of the table.
            kk = YY + iH
            For iPrint = 2 To j + 2
                ev.Graphics.DrawRectangle(newPen, pointTextY, kk, iW, CSng(13 * 1.3))
                center_W = CInt(pointTextY + iW / 2 - values(ACTION, iPrint).Length * 3)
                ev.Graphics.DrawString(values(ACTION, iPrint), f, newBrush, center_W, kk + 3)
                kk += CSng(13 * 1.3)

            Next
        Next
        ' The bottom of the final column is returned, rounded to an integer.
        Return CInt(kk)
    End Function


End Module
