' Reads the load-test rows for one selection from the database into LoadTestRecord objects, one
' record per row. For each row, the load and the displacement are each taken from the first usable
' column in a fixed priority order. The chosen value and its source label go to
' FieldConverter.ConvertFHWALoadTestValue, and the absolute value of the result is stored. The
' value from BinaryResources.GetDouble(8) both marks candidates to skip and fills fields that
' cannot be converted. Failures are written to the console, and whatever records were built before
' the failure are returned.
Partial Friend Module SectionPropertyQueries

    Partial Public Class ProjectRepository

        ''' <summary>
        ''' Exceptions thrown inside the Try are caught, so callers get a partial or empty list
        ''' instead of an error.
        ''' </summary>
        Private Function GetStaticLoadTestData(ByVal connection As System.Data.IDbConnection, ByVal typeId As Integer, ByVal holeId As Integer, ByVal sequenceNumber As Integer) As List(Of SectionPropertyQueries.LoadTestRecord)
            Dim results As New List(Of SectionPropertyQueries.LoadTestRecord)
            Dim sql As String = TextDecoder.Decode("Lskvot[-,+]kvotSETINOPsGbaseST IDqq@loadtestidparent_hole_idsequence_numberWHEREID IDtypetest_depthtest_displacementgage_level_start (m)sres_comp_ult (kPa)tj_ult (kPa)tip_ult (kPa)pressure (MPa)measurement_depthtest_directionunload_perc (%)tbs_ult (mm)temp_comp_ult (kPa)resil_disp (mm)NOTE", 63119)
            Try
                ' The Using blocks dispose the reader and command before the success message is
                ' written, and also when reading fails partway through.
                Using command As System.Data.IDbCommand = Me._database.CreateCommand(sql, connection)
                    ' The arguments are bound in the order typeId, holeId, sequenceNumber, each to
                    ' the parameter name that its decoded string produces.
                    Me._database.CreateParameter(TextDecoder.Decode("skv@hole_id", 61656), typeId, command)
                    Me._database.CreateParameter(TextDecoder.Decode("t@seq_nbr", 60157), holeId, command)
                    Me._database.CreateParameter(TextDecoder.Decode("p@type", 62759), sequenceNumber, command)

                    Using reader As System.Data.IDataReader = command.ExecuteReader()
                        Do While reader.Read()
                            Dim dataPoint As New SectionPropertyQueries.LoadTestRecord()

                            ' BinaryResources.GetInt(1) is passed as the default, so a missing
                            ' step number does not fail the row.
                            dataPoint.StepNumber = SafeGetInt32(reader, TextDecoder.Decode("kv", 60028), BinaryResources.GetInt(1))

                            ' Each candidate is read with Nothing as its default, so a missing or
                            ' null column leaves HasValue false and its branch is skipped.
                            Dim load As System.Nullable(Of Double) = SafeGetDouble(reader, TextDecoder.Decode("qq@load", 61471), Nothing)

                            Dim testDepth As System.Nullable(Of Double) = SafeGetDouble(reader, TextDecoder.Decode("pth", 59954), Nothing)
                            Dim tipUlt As System.Nullable(Of Double) = SafeGetDouble(reader, TextDecoder.Decode("ult", 63367), Nothing)
                            Dim resilDisp As System.Nullable(Of Double) = SafeGetDouble(reader, TextDecoder.Decode("esi", 60300), Nothing)

                            Dim finalLoadValue As System.Nullable(Of Double) = Nothing
                            Dim finalLoadUnit As String = ""

                            ' The load candidates are tried in the order testDepth, resilDisp,
                            ' tipUlt, and any of them equal to the fallback is skipped. The last
                            ' candidate, load, is accepted whenever it is present, even if it
                            ' equals the fallback. For example, if testDepth equals the fallback
                            ' and resilDisp is 12.5, then 12.5 is used with resilDisp's label.
                            If testDepth.HasValue AndAlso testDepth.Value <> BinaryResources.GetDouble(8) Then
                                finalLoadValue = testDepth.Value
                                finalLoadUnit = TextDecoder.Decode("pth", 59954)
                            ElseIf resilDisp.HasValue AndAlso resilDisp.Value <> BinaryResources.GetDouble(8) Then
                                finalLoadValue = resilDisp.Value
                                finalLoadUnit = TextDecoder.Decode("esi", 60300)
                            ElseIf tipUlt.HasValue AndAlso tipUlt.Value <> BinaryResources.GetDouble(8) Then
                                finalLoadValue = tipUlt.Value
                                finalLoadUnit = TextDecoder.Decode("ult", 63367)
                            ElseIf load.HasValue Then
                                finalLoadValue = load.Value
                                finalLoadUnit = TextDecoder.Decode("qq@load", 61471)
                            End If

                            If (finalLoadValue.HasValue) Then
                                ' The label is passed along with the value so the converter knows
                                ' which column the value came from. A converted -40 is stored as
                                ' 40. If the converter returns Nothing, the fallback is stored
                                ' instead.
                                Dim convertedValue As System.Nullable(Of Double) = SectionPropertyQueries.FieldConverter.ConvertFHWALoadTestValue(finalLoadValue, finalLoadUnit, TextDecoder.Decode("pr", 58908), TextDecoder.Decode("bas", 60263))
                                dataPoint.Load = If((convertedValue.HasValue), System.Math.Abs(convertedValue.Value), BinaryResources.GetDouble(8))
                            Else
                                dataPoint.Load = BinaryResources.GetDouble(8)
                            End If

                            Dim displacement As System.Nullable(Of Double) = SafeGetDouble(reader, TextDecoder.Decode("1_d", 58691), Nothing)
                            Dim reacDisp1 As System.Nullable(Of Double) = SafeGetDouble(reader, TextDecoder.Decode("455", 59334), Nothing)
                            Dim reacDisp2_2 As System.Nullable(Of Double) = SafeGetDouble(reader, TextDecoder.Decode("1_2", 59393), Nothing)
                            Dim tipDisp As System.Nullable(Of Double) = SafeGetDouble(reader, TextDecoder.Decode("spmnt", 61652), Nothing)
                            Dim tipSettle As System.Nullable(Of Double) = SafeGetDouble(reader, TextDecoder.Decode("ttle", 63477), Nothing)

                            Dim finalDispValue As System.Nullable(Of Double) = Nothing
                            Dim finalDispUnit As String = ""

                            ' The displacement priority order is reacDisp1, tipDisp, reacDisp2_2,
                            ' tipSettle, and finally displacement, which is accepted whenever
                            ' present. Note that tipDisp is checked before reacDisp2_2 even though
                            ' it is read after it.
                            If reacDisp1.HasValue AndAlso reacDisp1.Value <> BinaryResources.GetDouble(8) Then
                                finalDispValue = reacDisp1.Value
                                finalDispUnit = TextDecoder.Decode("455", 59334)
                            ElseIf tipDisp.HasValue AndAlso tipDisp.Value <> BinaryResources.GetDouble(8) Then
                                finalDispValue = tipDisp.Value
                                finalDispUnit = TextDecoder.Decode("spmnt", 61652)
                            ElseIf reacDisp2_2.HasValue AndAlso reacDisp2_2.Value <> BinaryResources.GetDouble(8) Then
                                finalDispValue = reacDisp2_2.Value
                                finalDispUnit = TextDecoder.Decode("1_2", 59393)
                            ElseIf tipSettle.HasValue AndAlso tipSettle.Value <> BinaryResources.GetDouble(8) Then
                                finalDispValue = tipSettle.Value
                                finalDispUnit = TextDecoder.Decode("ttle", 63477)
                            ElseIf (displacement.HasValue) Then
                                finalDispValue = displacement.Value
                                finalDispUnit = TextDecoder.Decode("1_d", 58691)
                            End If


                            If (finalDispValue.HasValue) Then
                                ' Same conversion as for the load, but with the displacement
                                ' target strings; the absolute value or the fallback is stored.
                                Dim convertedValue As System.Nullable(Of Double) = SectionPropertyQueries.FieldConverter.ConvertFHWALoadTestValue(finalDispValue, finalDispUnit, TextDecoder.Decode("sp", 61896), TextDecoder.Decode("mm", 60765))
                                dataPoint.Displacement = If((convertedValue.HasValue), System.Math.Abs(convertedValue.Value), BinaryResources.GetDouble(8))
                            Else
                                dataPoint.Displacement = BinaryResources.GetDouble(8)
                            End If


                            ' Time is stored exactly as read, with no conversion, no absolute
                            ' value and no fallback substitution.
                            dataPoint.Time = SafeGetDouble(reader, TextDecoder.Decode("ick_pert", 62664), Nothing)


                            ' Every row is added, even one whose load and displacement both ended
                            ' up as the fallback.
                            results.Add(dataPoint)

                        Loop
                    End Using
                End Using
                ' Reached only when every row was read without an exception. The format arguments
                ' are the record count, holeId and sequenceNumber, in that order.
                System.Console.WriteLine(String.Format(TextDecoder.Decode("ded LTD {templevel} points for (sn={seq}, hole={hole})", 62048), results.Count, holeId, sequenceNumber))
            Catch ex As Exception
                System.Console.WriteLine(String.Format(TextDecoder.Decode("ror getting loadtest data: {msg}", 58219), ex.Message))

            End Try
            ' Empty if the query failed before the first row was read.
            Return results
        End Function

    End Class
End Module
