' Two private ProjectRepository functions each read one PileSections row, matched on PileID and
' SectionIndex, through the shared _database command helpers and return its values in a dictionary
' keyed by name. The monotube version stores plain doubles, while the step-taper version mixes
' integers, strings and dates with doubles passed through FieldConverter, and also writes
' diagnostic lines to the console. Neither rethrows: a failure is reported as an "Error" entry in
' the returned dictionary, so callers must check for that key. The caller supplies the connection
' that each command runs on.
Partial Module SectionPropertyQueries

    Partial Public Class ProjectRepository
#Region "Get Section Properties"

        ''' <summary>
        ''' Retrieve monotube section properties for specified PileID and SectionIndex.
        ''' </summary>
        Private Function GetMonotubeSectionProperties(Conn As IDbConnection, PileID As Integer, SectionIndex As Integer) As Dictionary(Of String, Object)
            ' If no row matches, this dictionary comes back empty, and the only way to tell that
            ' from a failure is that no "Error" key is present.
            Dim Something As New Dictionary(Of String, Object)
            Dim CommandText As String = "SELECT OD, WT, Grade, FY, Length FROM PileSections WHERE PileID = @PileID AND SectionIndex = @SectionIndex"
            Try
                ' Both keys are bound as named parameters instead of being spliced into the SQL,
                ' and the Using blocks dispose the command and the reader before the result is
                ' returned.
                Using cmd As IDbCommand = _database.CreateCommand(CommandText, Conn)
                    _database.CreateParameter("@PileID", PileID, cmd)
                    _database.CreateParameter("@SectionIndex", SectionIndex, cmd)
                    Using reader As IDataReader = cmd.ExecuteReader()
                        ' Only the first matching row is read; any further rows with the same
                        ' PileID and SectionIndex are ignored.
                        If reader.Read() Then
                            ' Nothing is passed as the fallback, so whatever SafeGetDouble yields
                            ' for that case is what gets stored under the key.
                            Something("OD") = SafeGetDouble(reader, "OD", Nothing)
                            Something("WT") = SafeGetDouble(reader, "WT", Nothing)
                            Something("Grade") = SafeGetDouble(reader, "Grade", Nothing)
                            Something("FY") = SafeGetDouble(reader, "FY", Nothing)
                            Something("Length") = SafeGetDouble(reader, "Length", Nothing)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' Keys filled before the exception stay in the dictionary next to "Error", so a
                ' partial result can come back with an error message.
                Something("Error") = $" Error getting monotube section properties: {ex.Message}"
            End Try
            Return Something
        End Function

        ''' <summary>
        ''' Reads a step-taper section using the same lookup, no-row and error behaviour as the
        ''' monotube query, but with the wider column set of a tapered section.
        ''' </summary>
        Private Function GetStepTaperSectionProperties(Conn As IDbConnection, PileID As Integer, SectionIndex As Integer) As Dictionary(Of String, Object)
            Dim Something As New Dictionary(Of String, Object)
            Dim CommandText As String = "SELECT LayerCount, Layer, IsTipDiameterLayer, GradeTop, GradeBot, FyTop, FyBot, WTTop, WTBot, OD, DesignatorTop, DesignatorBot, HeatNumberTop, DateStart, HeatNumberBot, DateEndWeld, Length FROM PileSections WHERE PileID = @PileID AND SectionIndex = @SectionIndex"
            Try
                Using cmd As IDbCommand = _database.CreateCommand(CommandText, Conn)
                    _database.CreateParameter("@PileID", PileID, cmd)
                    _database.CreateParameter("@SectionIndex", SectionIndex, cmd)
                    Using reader As IDataReader = cmd.ExecuteReader()
                        If reader.Read() Then
                            ' LayerCount and Layer both pass 1 as their fallback, while the
                            ' converted fields below pass Nothing.
                            Something("LayerCount") = SafeGetInt32(reader, "LayerCount", 1)

                            Something("Layer") = SafeGetInt32(reader, "Layer", 1)
                            ' The converted OD is stored under "TipDiameter", and the raw value is
                            ' kept in TempODField so the log lines can print both, labelling the
                            ' raw value as inches and the converted one as feet.
                            Dim TempODField As Double? = SafeGetDouble(reader, "OD", Nothing)
                            Something("TipDiameter") = FieldConverter.ConvertFHWAFieldToDeepFND(TempODField, "OD", "OD")
                            Dim TempMidDiameterField As Double? = SafeGetDouble(reader, "MidDiameter", Nothing)
                            Something("MidDiameter") = FieldConverter.ConvertFHWAFieldToDeepFND(TempMidDiameterField, "OD", "MidDiameter")
                            Dim TempGradeTopField As Double? = SafeGetDouble(reader, "GradeTop", Nothing)
                            ' The grade and yield fields all go through the same converter call,
                            ' with "OD" as the second argument and their own name as the third.
                            Something("GradeTop") = FieldConverter.ConvertFHWAFieldToDeepFND(TempGradeTopField, "OD", "GradeTop")
                            Dim TempGradeBotField As Double? = SafeGetDouble(reader, "GradeBot", Nothing)
                            Something("GradeBot") = FieldConverter.ConvertFHWAFieldToDeepFND(TempGradeBotField, "OD", "GradeBot")
                            Dim TempFyTopField As Double? = SafeGetDouble(reader, "FyTop", Nothing)
                            Something("FyTop") = FieldConverter.ConvertFHWAFieldToDeepFND(TempFyTopField, "OD", "FyTop")
                            Dim TempFyBotField As Double? = SafeGetDouble(reader, "FyBot", Nothing)
                            Something("FyBot") = FieldConverter.ConvertFHWAFieldToDeepFND(TempFyBotField, "OD", "FyBot")

                            ' Text fields fall back to an empty string, while the date fields are
                            ' read without a fallback argument.
                            Something("DesignatorTop") = SafeGetString(reader, "DesignatorTop", "")
                            Something("DesignatorBot") = SafeGetString(reader, "DesignatorBot", "")
                            Something("DateStart") = SafeGetDateTime(reader, "DateStart")
                            Something("HeatNumberTop") = SafeGetString(reader, "HeatNumberTop", "")
                            Something("DateEndWeld") = SafeGetDateTime(reader, "DateEndWeld")

                            ' This header line prints the PileID, even though it calls it the
                            ' section.
                            Console.WriteLine($" Raw DB data for section {PileID}:")
                            Console.WriteLine($"  - TipDiameterFeet = {Something("TipDiameter")} (ft) = {TempODField} (in)")

                            Console.WriteLine($"  - MidDiameterField = {Something("MidDiameter")} (ft) = {TempMidDiameterField} (in)")
                            Console.WriteLine($"  - DaiGradeTop = {Something("DesignatorTop")}")
                            Console.WriteLine($"  - DaiGradeBottomIn = {Something("GradeBot")}")

                            Console.WriteLine($"  - FyBot = {Something("FyBot")}")
                            Console.WriteLine($"  - TipDiameter = {TempODField} (in) = {Something("TipDiameter")}")
                        End If
                    End Using
                End Using
            Catch ex As Exception

                ' The failure is both recorded in the dictionary and printed to the console, so it
                ' shows up even if the caller ignores the "Error" key.
                Something("Error") = $" Error getting step taper section properties: {ex.Message}"
                Console.WriteLine($" Error getting step taper section {PileID} properties: {ex.Message}")
            End Try
            Return Something
        End Function

#End Region


    End Class

End Module
