' Reads one triaxial test export out of a single string by walking a shared cursor from quote to
' quote and copying selected fields into a TriaxialTest. Import_Geotac_Test works strictly in file
' order: the header and specimen fields first, then instrument IDs, then per-channel calibration,
' expected, offset and range rows, and finally one TriaxialInstrumentReading per data row until
' endPos. The cursor pos is ByRef, so the caller sees where parsing stopped, including after an
' exception. Option Compare Text makes the = tests on strings here compare as text rather than
' binary.
Option Compare Text

Partial Module GeotacImporter
    Partial Class TriaxialTest

        ''' <summary>
        ''' Every step finds the next double quote with IndexOf and takes Substring(pos, quotePos -
        ''' pos), so a field is the text from pos up to, but not including, the next quote. If no
        ''' quote is found, IndexOf returns -1, which gives a negative length, and Substring throws
        ''' ArgumentOutOfRangeException. CDbl calls outside a Try also throw on empty or non-numeric
        ''' text, so the test can be left partly filled.
        ''' </summary>
        Public Shared Sub Import_Geotac_Test(ByRef test As GeotacImporter.TriaxialTest, ByRef source As String, ByRef pos As Integer, ByRef endPos As Integer)
            Dim field As String
            ' The first two fields are read and discarded. Each pos = quotePos + 2 steps over the
            ' closing quote and one more character, so a quote at 10 moves pos to 12.
            Dim quotePos As Integer = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            pos = quotePos + 2
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            pos = quotePos + 2

            '"Specimen Info"
            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            ' Unlike the other reads, the length here is quotePos - 1 - pos, which drops the last
            ' character before the closing quote. With pos 5 and the quote at 12, this takes 6
            ' characters, indices 5 to 10. The field is not stored.
            field = source.Substring(pos, quotePos - 1 - pos)
            ' An empty field becomes a string of two quote marks.
            If field = "" Then field = """"""
            pos = quotePos + 2

            '"Date & Time","Time (sec)","Sample No.","end"
            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            ' These two searches step past the closing quote of the field just read and into the
            ' next one, so CDate receives the second field, not the one read above.
            pos = source.IndexOf("""", pos) + 1
            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            If field = "" Then field = """"""
            ' If CDate rejects the text, the exception is swallowed and StartTime keeps whatever
            ' value it had.
            Try : test.StartTime = CDate(field) : Catch ex As Exception : field = field : End Try

            pos = quotePos + 2


            '"01/03/21 02:43:59 PM","                     0","A9.FB.1.72@BAR","end"
            pos = source.IndexOf("""", pos) + 3
            quotePos = source.IndexOf("""", pos) - 18
            field = source.Substring(pos, quotePos - pos)
            If field = "" Then field = """"""
            pos = quotePos + 1

            ' SampleNo likewise starts three characters past the found quote, so the two
            ' characters after that quote are not part of it.
            pos = source.IndexOf("""", pos) + 3
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            If field = "" Then field = """"""
            ' An empty sample number is stored as the two-quote string, not as an empty string.
            test.SampleNo = field
            pos = quotePos + 2

            '"Specimen 7 (Insitu)","Depth =","7.9","Height","4.49"...
            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            If field = "" Then field = """"""
            test.Specimen = field
            ' This leaves pos directly after the Specimen closing quote, so the next search finds
            ' the opening quote of the following field.
            pos = quotePos + 1

            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            If field = "" Then field = """"""
            ' A Depth that does not convert becomes 0.
            Try : test.Depth = CDbl(field) : Catch ex As Exception : test.Depth = 0 : End Try
            ' pos advances from the start of the value just read, not from its closing quote. With
            ' a value of two or more characters, such as 7.9, the next IndexOf therefore lands on
            ' that value's own closing quote.
            pos = pos + 2

            '"Diameter","2","Piston Correction","0"...
            pos = source.IndexOf("""", pos) + 1
            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            ' Integer 1 is implicitly converted to the string "1", so an empty Diameter yields
            ' 1.0. Non-numeric text is not caught and throws out of the method.
            If field = "" Then field = 1
            test.Diameter = CDbl(field)
            pos = quotePos + 1
            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            ' Height uses the same empty default of 1, but non-numeric text is caught and gives 0.
            If field = "" Then field = 1
            Try : test.Height = CDbl(field) : Catch ex As Exception : test.Height = 0 : End Try
            pos = pos + 2

            '"Diameter","2","Piston Correction","0"...
            pos = source.IndexOf("""", pos) + 1
            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            ' Piston_Correction also defaults to 1 when empty and throws on non-numeric text.
            If field = "" Then field = 1
            test.Piston_Correction = CDbl(field)
            pos = quotePos + 2

            '"Comments"..."",

            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            If field = "" Then field = """"""
            test.Comments = field
            pos = quotePos + 2

            '"ID"     ,"Internal Model"
            pos = source.IndexOf("""", pos) + 2
            pos = source.IndexOf("""", pos) + 2
            pos = source.IndexOf("""", pos) + 2

            '"Load Cell",               "141",            "14/05/20 04:24:09 PM","end"
            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            If field = "" Then field = """"""
            test.ID_LoadCell = field
            pos = quotePos + 1

            '"DCDT",                   "UNHTC-5-00420",    "13/06/20 12:42:07 PM","end"
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            If field = "" Then field = """"""
            test.ID_DCDT = field
            pos = quotePos + 1

            '"Pore Pressure",          "? 1 - GT-500-179", "13/06/20 12:42:07 PM","end"
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            If field = "" Then field = """"""
            test.ID_PorePress = field
            pos = quotePos + 1

            '"Cell Pressure",          "002-GT-500-240",   "13/06/20 12:42:07 PM","end"
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            If field = "" Then field = """"""
            test.ID_CellPress = field
            pos = quotePos + 1

            '"LoadFrame Encoder"      ,"140",            "14/05/20 04:24:09 PM","end"
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            If field = "" Then field = """"""
            test.ID_LoadFrameEncoder = field
            ' Again pos moves from the start of the last value rather than past its quote.
            pos = pos + 3

            '"RUN CALIBRATION DATA"        ,"                   Load Cell","               Platten DCDT","           Pore Pressure","           Cell Pressure","       LoadFrame Encoder"...
            pos = source.IndexOf("""", pos) + 3
            pos = source.IndexOf("""", pos) + 3
            pos = source.IndexOf("""", pos) + 3
            pos = source.IndexOf("""", pos) + 3

            '"Time = 02/09/13 12:06:48 PM"      ,"2.50"             ,"2.5"              ,"762.0000"          ,"2000"               ,"2.2143"     ,"end"
            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.CAL_LoadCell = CDbl(field)
            pos = quotePos + 1

            ' As with the IDs, the remaining channels read from just after the previous quote with
            ' no extra search.
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.CAL_DCDT = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.CAL_PorePress = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.CAL_CellPress = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.CAL_LoadFrameEncoder = CDbl(field)
            pos = pos + 3

            '"EXPECTED VALUE AT OFFSET",                   "45.50000","                40.364",...
            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.EX_LoadCell = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.EX_DCDT = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.EX_PorePress = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.EX_CellPress = CDbl(field)
            pos = quotePos + 1

            '         ""             ,"         mm^3/S"   ,"        kPa"   ,"        kPa"    ,"        mm"  
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            pos = pos + 3

            '"OFFSET VALUE"                    ,"       2184.49"         ,"           548",...
            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.Zero_LoadCell = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.Zero_DCDT = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.Zero_PorePress = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.Zero_CellPress = CDbl(field)
            pos = quotePos + 1

            '"CHANNEL INUSE"                   ,"        No",               "       YES",               "       YES",               "       YES",               "       YES"...
            quotePos = source.IndexOf("""", pos)
            ' The CHANNEL INUSE cell is read and discarded, and pos moves three characters from
            ' its start.
            field = source.Substring(pos, quotePos - pos)
            pos = pos + 3

            '"   HIGH"             ,"       5000"                ,"         30"                ,"       3500"                ,"       1750"                ,"         50"...
            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.MIN_LoadCell = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.MIN_DCDT = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.MIN_PorePress = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.MIN_CellPress = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.MIN_LoadFrame = CDbl(field)
            pos = pos + 3

            '"   LOW"             ,"        -200"              ,"        -1.25"             ,"        -150"             ,"           -630"             ,"           -50","none"...
            pos = source.IndexOf("""", pos) + 1
            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.MAX_LoadCell = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.MAX_DCDT = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.MAX_PorePress = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.MAX_CellPress = CDbl(field)
            pos = quotePos + 1

            quotePos = source.IndexOf("""", pos)
            field = source.Substring(pos, quotePos - pos)
            test.MAX_LoadFrame = CDbl(field)
            pos = pos + 3

            '"TEST RESULTS",
            pos = source.IndexOf("""", pos) + 3

            '   "                    Date & Time  ","               Load Cell","               Platten DCDT","           Pore Pressure","           Cell Pressure","       LoadFrame Encoder","         LoadFrame Ramp","         Temperature","end"
            pos = source.IndexOf("""", pos) + 3
            pos = source.IndexOf("""", pos) + 3

            '"31/08/21 08:22:00 AM              ","        76.8812         ","         0.037231       ","           7478.41        ","           1966.06        ","        1.4736          ","                         ","     26.1          ","end
            '"23/09/21 05:21:13 PM","0.1","12.4930","8.5007","2101.3254","0.0045",End "/// Stage 1 (Drying Period) - SETTLEMENT STARTS"
            Dim rowIndex As Integer = -1
            ' Readings are cleared first, so importing into the same test twice never keeps rows
            ' from the earlier call, even if no row parses.
            test.Readings.Clear()
            ' The condition uses the quotePos left from the last header read, so if that already
            ' reached endPos, no reading is added. Inside the loop, pos is also checked against
            ' endPos.
            Do Until quotePos >= endPos
                rowIndex += 1


                Dim reading As New TriaxialInstrumentReading

                pos = pos
                If pos >= endPos Then Exit Do

                quotePos = source.IndexOf("""", pos)
                field = source.Substring(pos, quotePos - pos)
                Try
                    ' TestTime is set to Now before CDate runs. If CDate fails, Continue Do
                    ' abandons this reading without adding it.
                    reading.TestTime = Now
                    reading.TestTime = CDate(field)
                Catch ex As Exception : Continue Do : End Try
                ' This search finds the same quote that closed the timestamp, so pos lands just
                ' after it and READ_LOAD is the text up to the next quote.
                pos = source.IndexOf("""", pos) + 1
                quotePos = source.IndexOf("""", pos)
                field = source.Substring(pos, quotePos - pos)
                ' The five READ_ conversions are unguarded. A non-numeric cell throws and leaves
                ' Readings holding only the earlier rows.
                reading.READ_LOAD = CDbl(field)
                pos = quotePos + 1
                quotePos = source.IndexOf("""", pos)
                field = source.Substring(pos, quotePos - pos)
                reading.READ_DCDT = CDbl(field)
                pos = quotePos + 1

                quotePos = source.IndexOf("""", pos)
                field = source.Substring(pos, quotePos - pos)
                reading.READ_PORE = CDbl(field)

                pos = quotePos + 1

                quotePos = source.IndexOf("""", pos)
                field = source.Substring(pos, quotePos - pos)
                reading.READ_CELL = CDbl(field)
                pos = quotePos + 1

                quotePos = source.IndexOf("""", pos)
                field = source.Substring(pos, quotePos - pos)
                reading.READ_PLATTEN = CDbl(field)

                ' pos moves three characters past the last closing quote. The next iteration reads
                ' its timestamp from there up to the following quote.
                pos = quotePos + 3

                ' Only rows whose timestamp and all five values convert reach this Add.
                test.Readings.Add(reading)
            Loop
        End Sub
    End Class

End Module
