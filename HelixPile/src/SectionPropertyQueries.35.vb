' Reads the Statnamic load-test rows for one pile, CAPWAP analysis and Statnamic test, and turns
' each row into a LoadTestRecord. For every row it takes the step number, picks one load column
' and one movement column from a fixed order of candidates, converts them with
' FieldConverter.ConvertFHWALoadTestValue to UNIT_KN and UNIT_M, and stores their absolute values.
' Any error is caught and logged, so the caller always gets a list back, holding whatever records
' were built before the failure, possibly none.
Imports System.Math

Partial Module SectionPropertyQueries


    Partial Public Class ProjectRepository

        ''' <summary>
        ''' The caller supplies the connection, and Me._database builds the command and parameters
        ''' on it. Each row read becomes exactly one record, in reader order.
        ''' </summary>
        Private Function GetStatnamicLoadTestData(ByVal connection As IDbConnection, ByVal pileId As Integer, ByVal capwapId As Integer, ByVal statnamicId As Integer) As List(Of LoadTestRecord)
            Dim results As New List(Of LoadTestRecord)()

            ' Define SELECT query for Statnamic tests
            Dim query As String = "} WHERE PileID = @PileID AND CAPWAPAnalysisID = @CapwapID AND StatnamicID = @StaticID"

            ' The catch does not rethrow, so a failed query or a bad row only shortens the
            ' returned list.
            Try
                Using cmd As IDbCommand = Me._database.CreateCommand(query, connection)
                    ' Add parameters
                    Me._database.CreateParameter("@PileID", pileId, cmd)
                    Me._database.CreateParameter("@CapwapID", capwapId, cmd)
                    ' statnamicId is bound to the @StaticID placeholder, so the parameter name
                    ' must match the query text rather than the argument name.
                    Me._database.CreateParameter("@StaticID", statnamicId, cmd)

                    Using reader As IDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            Dim record As New LoadTestRecord()

                            ' BinaryResources.GetInt(1) is passed as the fallback value for the
                            ' step number.
                            record.StepNumber = SafeGetInt32(reader, "}", BinaryResources.GetInt(1))

                            ' Get Ground Surface Load - use enhanced method with unit detection
                            ' Try different column names as database may use different conventions
                            Dim gsl_lb As Double? = SafeGetDouble(reader, "}", Nothing)
                            Dim gsl_kn As Double? = SafeGetDouble(reader, "}", Nothing)
                            Dim gsl_tsf As Double? = SafeGetDouble(reader, "}", Nothing)
                            Dim gsl_lbx1000 As Double? = SafeGetDouble(reader, "}", Nothing)
                            Dim gsl_tn As Double? = SafeGetDouble(reader, "}", Nothing)

                            ' Determine which column has data and use appropriate unit
                            Dim gsl As Double? = Nothing
                            Dim gslUnit As String = ""
                            ' The first candidate whose value differs from
                            ' BinaryResources.GetDouble(8) wins, and its unit travels with it into
                            ' the conversion. The last candidate is taken whenever it has any
                            ' value. For example, if the first column holds the fallback value and
                            ' the second holds 250, gsl becomes 250 with the second column's unit.
                            If gsl_lb.HasValue AndAlso gsl_lb.Value <> BinaryResources.GetDouble(8) Then
                                gsl = gsl_lb
                                gslUnit = "}"
                            ElseIf gsl_kn.HasValue AndAlso gsl_kn.Value <> BinaryResources.GetDouble(8) Then
                                gsl = gsl_kn
                                gslUnit = "}"
                            ElseIf gsl_tsf.HasValue AndAlso gsl_tsf.Value <> BinaryResources.GetDouble(8) Then
                                gsl = gsl_tsf
                                gslUnit = "}"
                            ElseIf gsl_lbx1000.HasValue AndAlso gsl_lbx1000.Value <> BinaryResources.GetDouble(8) Then
                                gsl = gsl_lbx1000
                                gslUnit = "}"
                            ElseIf gsl_tn.HasValue Then
                                gsl = gsl_tn
                                gslUnit = "}"
                            End If

                            If gsl.HasValue Then
                                Dim convertedForce = FieldConverter.ConvertFHWALoadTestValue(gsl, gslUnit, UNIT_KN, "Ground_Surface_Load")
                                ' Math.Abs drops the sign of the load. A conversion that returns
                                ' Nothing stores BinaryResources.GetDouble(8) instead, so Load is
                                ' never left empty.
                                record.Load = If(convertedForce.HasValue, Math.Abs(convertedForce.Value), BinaryResources.GetDouble(8))
                            Else
                                ' Reached only when none of the five load columns had a value.
                                record.Load = BinaryResources.GetDouble(8)
                            End If

                            ' Get Movement - use enhanced method with unit detection
                            ' Try different column names as database may use different conventions
                            Dim mv_in As Double? = SafeGetDouble(reader, "}", Nothing)
                            Dim mv_mm As Double? = SafeGetDouble(reader, "}", Nothing)
                            Dim mv_ft As Double? = SafeGetDouble(reader, "}", Nothing)
                            Dim mv_cm As Double? = SafeGetDouble(reader, "}", Nothing)
                            Dim mv_m As Double? = SafeGetDouble(reader, "}", Nothing)

                            ' Determine which column has data and use appropriate unit
                            Dim mv As Double? = Nothing
                            Dim mvUnit As String = ""
                            ' Movement uses the same first-usable-column order as the load, with
                            ' the same rule that the last candidate is taken whenever it has any
                            ' value.
                            If mv_in.HasValue AndAlso mv_in.Value <> BinaryResources.GetDouble(8) Then
                                mv = mv_in
                                mvUnit = "}"
                            ElseIf mv_mm.HasValue AndAlso mv_mm.Value <> BinaryResources.GetDouble(8) Then
                                mv = mv_mm
                                mvUnit = "}"
                            ElseIf mv_ft.HasValue AndAlso mv_ft.Value <> BinaryResources.GetDouble(8) Then
                                mv = mv_ft
                                mvUnit = "}"
                            ElseIf mv_cm.HasValue AndAlso mv_cm.Value <> BinaryResources.GetDouble(8) Then
                                mv = mv_cm
                                mvUnit = "}"
                            ElseIf mv_m.HasValue Then
                                mv = mv_m
                                mvUnit = "}"
                            End If

                            If mv.HasValue Then
                                Dim convertedMovement = FieldConverter.ConvertFHWALoadTestValue(mv, mvUnit, UNIT_M, "Movement")
                                ' As with the load, the sign is dropped and a failed conversion
                                ' falls back to BinaryResources.GetDouble(8).
                                record.Displacement = If(convertedMovement.HasValue, Math.Abs(convertedMovement.Value), BinaryResources.GetDouble(8))
                            Else
                                record.Displacement = BinaryResources.GetDouble(8)
                            End If

                            ' Time gets no conversion or fallback, so it stays Nothing when its
                            ' column is missing or empty.
                            record.Time = SafeGetDouble(reader, "}", Nothing)

                            results.Add(record)
                        End While
                    End Using
                End Using

                ' Logged only when every row was read without error, since an exception skips this
                ' line.
                Console.WriteLine($"  Found {results.Count} Statnamic test records for PileID={capwapId}, StaticID={statnamicId}")

            Catch ex As Exception
                Console.WriteLine($"  ˇ Error querying Statnamic data: {ex.Message}")
            End Try

            ' Reached on both paths, so an error yields the partial list rather than Nothing.
            Return results
        End Function
    End Class

End Module
