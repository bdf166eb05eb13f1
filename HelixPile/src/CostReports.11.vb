Partial Module CostReports

    ''' <summary>
    ''' Builds one cost record set by using a delimited template file as the skeleton and putting
    ''' the current project's values into chosen columns. The file at the path held in
    ''' GeneralCost_Array is read whole and its decimal marks are adjusted. Its first 37 rows, each
    ''' of six fields, are then parsed in a fixed order. Each row is rewritten with some fields
    ''' taken from inputs and appended to MS_Array, followed by one or two extra lines chosen by
    ''' FileVersion. MS_Array is only appended to, so whatever the caller put there beforehand stays
    ''' in front of the new rows.
    ''' </summary>
    Public Sub Default_GeneralCost_To_StringNew(ByRef inputs As CostInputs, ByRef GeneralCost_Array As String, ByRef MS_Array As String, ByRef Version As Integer, ByRef DL As String, ByRef FileVersion As Double)

        ' Collects the whole template text. It starts as vbNullString, so if nothing is read it
        ' stays null and the parsing below fails on its first IndexOf call, outside the Try that
        ' guards the read.
        Dim TEMP_STR As String
        TEMP_STR = vbNullString
        ' A fixed legacy file number is used rather than FreeFile, so this method shares file
        ' number 1 with any other code that opens that number.
        Dim Fileindex As Integer = 0
        ' Despite its name, the GeneralCost_Array argument is used only as the path of the
        ' template file to read; it is never written to.
        Dim ANALYSIS_FILE As String = GeneralCost_Array
        Dim Line_text As String
        Try
            ' File number 1 is set inside the Try so that the close below, and the later
            ' FileClose, act on the same number that was opened.
            Fileindex = 1
            Try
                ' Opens the template for sequential text reading. The next step handles the case
                ' where number 1 is still held open from an earlier use.
                FileOpen(Fileindex, ANALYSIS_FILE, OpenMode.Input)
            Catch ex As Exception
                ' If the first open fails, for example because file number 1 is already open,
                ' number 1 is closed and the open is tried once more. A second failure falls
                ' through to the outer Catch, which ignores it.
                FileClose(Fileindex)
                FileOpen(Fileindex, ANALYSIS_FILE, OpenMode.Input)
            End Try


            ' LineInput drops each line's terminator, and the loop appends vbNewLine after every
            ' line, the last one included. The sixth field of each row is found by searching for
            ' vbNewLine, so this keeps the final row parseable even if the file does not end with
            ' a line break.
            Do While Not EOF(Fileindex)
                Line_text = LineInput(Fileindex)
                TEMP_STR = TEMP_STR & Line_text & vbNewLine
            Loop
            ' Gets the decimal symbol currently in force from UnitConversions, so that numbers
            ' copied from the template match the convention of the values written from inputs.
            Dim DEC As String = UnitConversions.Return_CurrentDecimal()

            ' The replacement runs over the whole text, not only over numbers. When the current
            ' symbol is a period, every comma becomes a period, so "12,5" becomes "12.5".
            ' Otherwise every period becomes the current symbol, so "12.5" becomes "12,5" when
            ' that symbol is a comma.
            If DEC = "." Then
                TEMP_STR = TEMP_STR.Replace(",", DEC)
            Else
                ' This branch runs for any symbol other than a period, so periods in descriptions
                ' or in the delimiter are changed as well.
                TEMP_STR = TEMP_STR.Replace(".", DEC)
            End If

            ' Size records the length of the normalised text. Nothing below uses it.
            Dim Size As Integer = TEMP_STR.Length

        Catch ex As Exception
        End Try

        ' The row parser uses two offsets. ind1 marks the start of the current field and ind2
        ' marks the next delimiter. Each field is the text between them, and ind1 then jumps past
        ' the field and its separator. The 37 blocks below repeat this pattern, one block per
        ' template row, in a fixed order.
        Dim ind1, ind2 As Integer
        ind1 = 0
        ' If DL is not found, IndexOf returns -1, and the Substring call then gets a negative
        ' length and throws. That exception is not caught here, so a template with too few rows or
        ' fields ends the method with an exception.
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        Dim DISP As Object
        ' The six field variables are declared As Object so they can later hold either parsed text
        ' or values of other types from inputs. Because of that, the .length calls below are
        ' resolved at run time.
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)

        ' The +1 skips exactly one character of delimiter, so the offsets stay correct only while
        ' DL is a single character.
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        Dim VER As Object
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)

        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        Dim UNIT As Object
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)

        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        Dim LOAD As Object
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)

        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        Dim VAL As Object
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)

        ind1 = ind1 + VAL.length + 1
        ' The sixth field is closed by the line break rather than by DL, so a row holds five
        ' delimiters and then vbNewLine.
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        Dim H As Object
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ' The +2 skips the two-character carriage return and line feed. For example, with DL ";"
        ' and the row "A;B;C;D;E;F" followed by a line break, the fields start at 0, 2, 4, 6, 8
        ' and 10, H is "F" (index 10 up to the break at 11), and ind1 ends at 13, the first
        ' character of the next row.
        ind1 = ind1 + H.length + 2


        ' The overwrites come only after ind1 has been advanced using the lengths of the parsed
        ' text. If a field were replaced before its length was used, the cursor would move by the
        ' wrong amount and every later row would be split wrongly.
        DISP = inputs.CUR.DES
        VER = inputs.CUR.CurveValue
        ' In the first row, fields 1, 2 and 4 are replaced by inputs.CUR.DES,
        ' inputs.CUR.CurveValue and the Version argument, while fields 3, 5 and 6 are kept from
        ' the template.
        LOAD = Version
        ' Each output row uses the same layout it was read in: six fields joined by DL and ended
        ' by vbNewLine. The template's column order and count carry through to MS_Array unchanged.
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        ' Every block parses all six fields again from the next template row. Any field a block
        ' does not assign afterwards therefore carries that row's template text, not a value left
        ' over from the previous block.
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 2 replaces field 3 with the first SP_INST entry and field 4 with SP_ST_D.
        UNIT = inputs.C_WALL.SP_INST(0)
        LOAD = inputs.C_WALL.SP_ST_D
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 3 repeats the row 2 pattern but uses the second SP_INST entry. Both rows share the
        ' same SP_ST_D value in field 4.
        UNIT = inputs.C_WALL.SP_INST(1)
        LOAD = inputs.C_WALL.SP_ST_D
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 4 replaces three fields, 2 to 4, with the first SHP_MAT and SHP_INST entries and
        ' SHP_ST_D.
        VER = inputs.C_WALL.SHP_MAT(0)
        UNIT = inputs.C_WALL.SHP_INST(0)
        LOAD = inputs.C_WALL.SHP_ST_D
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 5 takes the second SHP_MAT and SHP_INST entries. Field 4 is not assigned here, so it
        ' keeps the template's text for this row rather than SHP_ST_D.
        VER = inputs.C_WALL.SHP_MAT(1)
        UNIT = inputs.C_WALL.SHP_INST(1)
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 6 puts the first SCP_INST entry in field 3 and SCP_ST_D in field 4.
        UNIT = inputs.C_WALL.SCP_INST(0)
        LOAD = inputs.C_WALL.SCP_ST_D
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 7 changes only field 3, to the second SCP_INST entry. Field 4 stays as the template
        ' has it.
        UNIT = inputs.C_WALL.SCP_INST(1)
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 8 takes SW_Trench_SOIL for field 3 and SW_ST_D for field 4.
        UNIT = inputs.C_WALL.SW_Trench_SOIL
        LOAD = inputs.C_WALL.SW_ST_D
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 9 changes only field 3, to SW_Trench_ROCK. The template supplies the other five
        ' fields.
        UNIT = inputs.C_WALL.SW_Trench_ROCK
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        '----------------------TB-------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 10 starts the rows filled from C_TB, with grout_MAT in field 2 and grout_INST in
        ' field 3.
        VER = inputs.C_TB.grout_MAT
        UNIT = inputs.C_TB.grout_INST
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 11 uses RC index 1, not index 0, for field 3 and puts C_TB.ST_D in field 4. The next
        ' two rows take indexes 0 and then 2, so the index order here is tied to the template's
        ' row order.
        UNIT = inputs.C_TB.RC(1)
        LOAD = inputs.C_TB.ST_D
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 12 changes only field 3, to RC index 0.
        UNIT = inputs.C_TB.RC(0)
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 13 changes only field 3, to RC index 2.
        UNIT = inputs.C_TB.RC(2)
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 14 puts SC index 0 in field 3 and again sets field 4 to C_TB.ST_D.
        UNIT = inputs.C_TB.SC(0)
        LOAD = inputs.C_TB.ST_D
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 15 changes only field 3, to SC index 1.
        UNIT = inputs.C_TB.SC(1)
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 16 changes only field 3, to SC index 2.
        UNIT = inputs.C_TB.SC(2)
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Rows 17 to 20 each replace only field 2, taking Strand_MAT indexes 0 to 3 in turn.
        ' Fields 3 to 6 come from the template for each of those rows.
        VER = inputs.C_TB.Strand_MAT(0)
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 18 takes Strand_MAT index 1 into field 2.
        VER = inputs.C_TB.Strand_MAT(1)
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 19 takes Strand_MAT index 2 into field 2.
        VER = inputs.C_TB.Strand_MAT(2)
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 20 takes Strand_MAT index 3 into field 2, the last strand row.
        VER = inputs.C_TB.Strand_MAT(3)
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 21 uses StrutRateA for field 2 and C_STR.INST for field 3.
        VER = inputs.C_STR.StrutRateA
        UNIT = inputs.C_STR.INST
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 22 uses StrutRateB for field 2. It puts the same C_STR.INST value in field 3 as row
        ' 21.
        VER = inputs.C_STR.StrutRateB
        UNIT = inputs.C_STR.INST
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 23 takes C_MAT and C_INST from C_SLB into fields 2 and 3.
        VER = inputs.C_SLB.C_MAT
        UNIT = inputs.C_SLB.C_INST
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 24 takes R_MAT and R_INST from C_SLB into fields 2 and 3.
        VER = inputs.C_SLB.R_MAT
        UNIT = inputs.C_SLB.R_INST
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 25 is written exactly as parsed, with none of its fields replaced. It still has to
        ' be read here so that ind1 moves past it to row 26.
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 26 uses WaleRateA for field 2 and C_WALE.INST for field 3.
        VER = inputs.C_WALE.WaleRateA
        UNIT = inputs.C_WALE.INST
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 27 replaces only field 2, with WaleRateB. Unlike the strut rows, field 3 keeps the
        ' template text instead of repeating C_WALE.INST.
        VER = inputs.C_WALE.WaleRateB
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 28 takes B_M and B_L from C_EXC into fields 2 and 3.
        VER = inputs.C_EXC.B_M
        UNIT = inputs.C_EXC.B_L
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 29 takes C_M and C_L from C_EXC into fields 2 and 3.
        VER = inputs.C_EXC.C_M
        UNIT = inputs.C_EXC.C_L
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Rows 30 to 32 each replace field 3 with a different C_EXC value (S_L, then R_L, then
        ' H_E) and set field 4 to the same C_EXC.ST_D.
        UNIT = inputs.C_EXC.S_L
        LOAD = inputs.C_EXC.ST_D
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 31 puts R_L in field 3 and C_EXC.ST_D in field 4.
        UNIT = inputs.C_EXC.R_L
        LOAD = inputs.C_EXC.ST_D
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 32 puts H_E in field 3 and C_EXC.ST_D in field 4.
        UNIT = inputs.C_EXC.H_E
        LOAD = inputs.C_EXC.ST_D
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 33 replaces fields 2, 3 and 4 with the Wells_MAT, Wells_INST and Wells_ST_D values
        ' from C_WTR.
        VER = inputs.C_WTR.Wells_MAT
        UNIT = inputs.C_WTR.Wells_INST
        LOAD = inputs.C_WTR.Wells_ST_D
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 34 changes only field 3, to Pumps_INST. Its fields 2 and 4 come from the template,
        ' not from the wells values.
        UNIT = inputs.C_WTR.Pumps_INST
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 35 changes only field 3, to SP_Lagging_I from C_WALL.
        UNIT = inputs.C_WALL.SP_Lagging_I
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 36 takes SW_Tremie_MAT and SW_Tremie_INST into fields 2 and 3.
        VER = inputs.C_WALL.SW_Tremie_MAT
        UNIT = inputs.C_WALL.SW_Tremie_INST
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine

        ' '-------------------------------------------------------------
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        DISP = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + DISP.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VER = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VER.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        UNIT = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + UNIT.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        LOAD = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + LOAD.length + 1
        ind2 = TEMP_STR.IndexOf(DL, ind1)
        VAL = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + VAL.length + 1
        ind2 = TEMP_STR.IndexOf(vbNewLine, ind1)
        H = TEMP_STR.Substring(ind1, ind2 - ind1)
        ind1 = ind1 + H.length + 2

        ' Row 37, the last template row read, changes only field 3, to C_TB.Header. Template rows
        ' after this one are never parsed or copied.
        UNIT = inputs.C_TB.Header
        MS_Array = MS_Array & DISP & DL & VER & DL & UNIT & DL & LOAD & DL & VAL & DL & H & vbNewLine
        '----------------------------------------------------
        If FileVersion >= 642 Then
            MS_Array = MS_Array & inputs.UnitSystem & vbNewLine
        End If
        If FileVersion >= 644 Then
            ' This line has two fields and no trailing delimiter, unlike the six-field rows above.
            MS_Array = MS_Array & inputs.C_EXC.F_Struts & DL & inputs.C_EXC.F_TopDown & vbNewLine
        End If
        Try
            ' The close is wrapped so that a failure here is ignored. It is reached only when
            ' parsing finished without throwing.
            FileClose(Fileindex)
        Catch ex As Exception
        End Try

    End Sub

End Module
