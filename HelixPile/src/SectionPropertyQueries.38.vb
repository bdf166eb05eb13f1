' Reads three kinds of field-test rows (Osterberg static load, CPT and SPT) from the database and
' maps each row into a record object, returning the rows as a list in query order. All three
' methods take an already open connection from the caller and build commands and parameters
' through the shared _database helper. The Osterberg method catches and logs any failure and
' returns whatever rows it had collected, while the CPT and SPT methods let exceptions reach the
' caller. Load and displacement values are chosen from two candidate columns, unit-converted, made
' non-negative, and set to -1 when no usable value exists.
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization

Partial Module SectionPropertyQueries
    Partial Public Class ProjectRepository

#Region "Load FHWA"
        ''' <summary>
        ''' Get Osterberg Load Test data from petgeochemical_staticload table
        ''' </summary>
        Private Function GetOsterbergLoadTestData(connection As System.Data.IDbConnection, geoaxisId As Integer, soilId As Integer, rockId As Integer) As List(Of LoadTestRecord)
            ' Created before the Try so the method still returns a list on failure, holding any
            ' rows read before the exception.
            Dim results As New List(Of LoadTestRecord)
            ' Sorting by elapsed_time within each geoaxisid returns the readings of a test in time
            ' sequence.
            Dim sql As String = "SELECT geoaxisid, short_load, long_load, total_displ, short_displ, long_displ, elapsed_time FROM petgeochemical_staticload WHERE geoaxisid = @geoaxisid AND petsoil_id = @soilid AND petbroken_rock_id = @rockid ORDER BY geoaxisid, elapsed_time"

            ' Covers command creation, execution and reading, so a failure anywhere is logged
            ' instead of thrown.
            Try
                Using cmd As IDbCommand = _database.CreateCommand(sql, connection)

                    ' These parameter names must match the placeholders in the SQL text above.
                    _database.CreateParameter("@geoaxisid", geoaxisId, cmd)
                    _database.CreateParameter("@soilid", soilId, cmd)
                    _database.CreateParameter("@rockid", rockId, cmd)

                    Using reader As IDataReader = cmd.ExecuteReader()

                        While reader.Read()

                            Dim data As New LoadTestRecord()
                            ' StepNumber is filled from geoaxisid, with -1 as the fallback passed
                            ' to SafeGetInt32.
                            data.StepNumber = SafeGetInt32(reader, "geoaxisid", -1)

                            Dim shortLoad As Double? = SafeGetDouble(reader, "short_load", Nothing)
                            Dim longLoad As Double? = SafeGetDouble(reader, "long_load", Nothing)

                            Dim loadValue As Double? = Nothing
                            Dim loadFieldName As String = ""

                            ' A stored -1 counts as missing, and short_load wins over long_load;
                            ' for example, short_load -1 with long_load 250 selects long_load.
                            If shortLoad.HasValue AndAlso shortLoad.Value <> -1 Then
                                loadValue = shortLoad.Value
                                loadFieldName = "short_load"
                            ElseIf longLoad.HasValue AndAlso longLoad.Value <> -1 Then
                                loadValue = longLoad.Value
                                loadFieldName = "long_load"
                            End If

                            If loadValue.HasValue Then

                                ' The chosen column name goes to the converter with the kips-to-kN
                                ' unit pair.
                                Dim convertedLoad As Double? = FieldConverter.ConvertFHWALoadTestValue(loadValue, loadFieldName, "kips", "kN")
                                ' Math.Abs makes every converted load non-negative, so -1 stays
                                ' unambiguous as the missing marker.
                                data.Load = If(convertedLoad.HasValue, Math.Abs(convertedLoad.Value), -1)
                            Else
                                data.Load = -1
                            End If

                            ' Displacement uses the same rule as load: the short column first,
                            ' then the long one, skipping a stored -1.
                            Dim shortDisplacement As Double? = SafeGetDouble(reader, "total_displ_short", Nothing)
                            Dim longDisplacement As Double? = SafeGetDouble(reader, "total_displ_long", Nothing)

                            Dim displacementValue As Double? = Nothing
                            Dim displacementFieldName As String = ""

                            If shortDisplacement.HasValue AndAlso shortDisplacement.Value <> -1 Then
                                displacementValue = shortDisplacement.Value
                                displacementFieldName = "total_displ_short"
                            ElseIf longDisplacement.HasValue AndAlso longDisplacement.Value <> -1 Then
                                displacementValue = longDisplacement.Value
                                displacementFieldName = "total_displ_long"
                            End If

                            If displacementValue.HasValue Then

                                ' Displacements are converted from inches to millimetres under the
                                ' chosen column name.
                                Dim convertedDisplacement As Double? = FieldConverter.ConvertFHWALoadTestValue(displacementValue, displacementFieldName, "inch", "mm")
                                data.Displacement = If(convertedDisplacement.HasValue, Math.Abs(convertedDisplacement.Value), -1)
                            Else
                                data.Displacement = -1
                            End If

                            ' Time is nullable, and Nothing is the fallback, so no -1 marker is
                            ' used here.
                            data.Time = SafeGetDouble(reader, "elapsed_time", Nothing)

                            results.Add(data)
                        End While
                    End Using
                End Using

                ' The count includes every row added, including rows whose load or displacement is
                ' -1.
                Console.WriteLine(String.Format("Loaded {0} Osterberg Load Test records for SoilID: {1}, RockID: {2}", results.Count, soilId, rockId))

            Catch ex As Exception

                ' Only the message is logged; the caller cannot tell a failed query from a test
                ' with no rows.
                Console.WriteLine(String.Format("Error getting Osterberg Load Test data: {0}", ex.Message))
            End Try

            Return results
        End Function

        ''' <summary>
        ''' Get CPT test data from petcptgroundtest table
        ''' </summary>
        Private Function GetCPTData(connection As System.Data.IDbConnection, boreholeId As Integer) As List(Of SoilLayer2)
            Dim results As New List(Of SoilLayer2)
            Dim sql As String = "SELECT cpt_response_id, borehole_id, borehole_name, total_depth, axial_friction, point_stress, conus_stress, lateral_stress, wall_pressure, soil_type FROM petcptgroundtest WHERE borehole_id = @geoaxisid ORDER BY cpt_response_id"

            ' Unlike the Osterberg method, there is no Try here, so database errors propagate to
            ' the caller.
            Using cmd As IDbCommand = _database.CreateCommand(sql, connection)
                _database.CreateParameter("@geoaxisid", boreholeId, cmd)
                Using reader As IDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim data As New SoilLayer2()
                        ' SampleCount holds the cpt_response_id, with -1 as the fallback passed to
                        ' SafeGetInt32.
                        data.SampleCount = SafeGetInt32(reader, "cpt_response_id", -1)
                        data.LayerName = SafeGetString(reader, "borehole_name", "")
                        ' Depth is a plain Double, unwrapped with .Value from a read whose
                        ' fallback is -1.
                        data.Depth = SafeGetDouble(reader, "total_depth", -1).Value
                        ' These CPT columns stay nullable and are copied as-is into the SoilLayer2
                        ' properties shown.
                        data.SpecificGravity = SafeGetDouble(reader, "axial_friction", Nothing)
                        data.Moisture = SafeGetDouble(reader, "point_stress", Nothing)
                        data.LiquidLimit = SafeGetDouble(reader, "conus_stress", Nothing)
                        data.PlasticLimit = SafeGetDouble(reader, "lateral_stress", Nothing)
                        data.Density = SafeGetDouble(reader, "wall_pressure", Nothing)
                        data.SoilType = SafeGetString(reader, "soil_type", "")
                        results.Add(data)
                    End While
                End Using
            End Using

            Return results
        End Function

        ''' <summary>
        ''' Get SPT test data from petspttest table
        ''' </summary>
        Private Function GetSPTData(connection As System.Data.IDbConnection, boreholeId As Integer) As List(Of CoreRun)
            Dim results As New List(Of CoreRun)
            Dim sql As String = "SELECT spt_test_id, borehole_id, borehole_name, total_depth, soil_type, rqd, spt_number_of_strike FROM petspttest WHERE borehole_id = @boreholeid ORDER BY spt_test_id"

            Using cmd As IDbCommand = _database.CreateCommand(sql, connection)

                ' The parameter name matches the @boreholeid placeholder in the SQL.
                _database.CreateParameter("@boreholeid", boreholeId, cmd)

                Using reader As IDataReader = cmd.ExecuteReader()
                    While reader.Read()

                        Dim data As New CoreRun()
                        ' Hardness receives spt_test_id, with -1 as the fallback passed to
                        ' SafeGetInt32.
                        data.Hardness = SafeGetInt32(reader, "spt_test_id", -1)
                        data.RunName = SafeGetString(reader, "borehole_name", "")
                        data.Depth = SafeGetDouble(reader, "total_depth", -1).Value
                        ' CInt rounds to the nearest integer, with halves going to the even
                        ' neighbour, so 2.5 becomes 2.
                        data.PieceCount = CInt(SafeGetDouble(reader, "rqd", -1).Value)
                        ' Rqd is taken from spt_number_of_strike, with -1 as the fallback.
                        data.Rqd = SafeGetDouble(reader, "spt_number_of_strike", -1).Value
                        Dim strikeCount As Double? = SafeGetDouble(reader, "spt_n_value", Nothing)
                        ' When this value is present it replaces the PieceCount set from rqd two
                        ' lines above, so the later assignment takes precedence.
                        If strikeCount.HasValue Then
                            data.PieceCount = CInt(strikeCount.Value)
                        End If
                        results.Add(data)
                    End While
                End Using
            End Using

            Return results
        End Function
#End Region

    End Class
End Module
