' Reads one row of section data for a given model and frame from a timber table or a polyconcrete
' table and returns it as a string-keyed dictionary. Both methods take the same path: build a
' parameterized query through _database, bind the model and frame ids, read the first matching row
' only, and copy selected columns under fixed keys. When no row matches, the dictionary comes back
' empty. When any step throws, the exception message is stored under "E2KError" instead of
' propagating, so callers must check that key rather than catch.
Option Strict Off
Option Explicit On

Partial Module SectionPropertyQueries

    Partial Public Class ProjectRepository

        ''' <summary>
        ''' Processes Timber section frames from the database and logs their properties.
        ''' </summary>
        ''' <param name="conn">Database connection.</param>
        ''' <param name="modelId">Model identifier.</param>
        ''' <param name="baseObjId">Base object identifier.</param>
        ''' <returns>Dictionary of timber section properties.</returns>
        Private Function GetTimberSectionProperties(conn As IDbConnection, modelId As Integer, baseObjId As Integer) As Dictionary(Of String, Object)
            ' Created before the Try so that the catch block can add its error entry, and entries
            ' written before a failure stay in the returned dictionary.
            Dim frameProperties As New Dictionary(Of String, Object)
            ' Both ids are bound as parameters rather than concatenated, so the SQL text is the
            ' same for every call.
            Dim sqlQuery As String = "SELECT h, b, tw, tf, lc, rx, ry, bf, sht, type FROM st_wood WHERE ModelId = @ModelId AND frame_Id = @FrameId"

            Try
                ' Nested Using blocks dispose the reader and then the command, even when reading
                ' throws.
                Using command As IDbCommand = _database.CreateCommand(sqlQuery, conn)
                    _database.CreateParameter("@ModelId", modelId, command)
                    _database.CreateParameter("@FrameId", baseObjId, command)
                    Using reader As IDataReader = command.ExecuteReader()
                        ' Only the first row is read, so further rows for the same model and frame
                        ' are ignored. With no row, nothing is added.
                        If reader.Read() Then
                            frameProperties("H") = SafeGetDouble(reader, "h", Nothing)
                            frameProperties("B") = SafeGetDouble(reader, "b", Nothing)
                            frameProperties("tw") = SafeGetDouble(reader, "tw", Nothing)
                            frameProperties("tf") = SafeGetDouble(reader, "tf", Nothing)
                            frameProperties("lc") = SafeGetDouble(reader, "lc", Nothing)
                            ' Keys differ from column names here: the key "bf" receives the text
                            ' of column type, while the numeric column bf is stored under
                            ' "bottomwitdh". Consumers must look up these exact keys.
                            frameProperties("bf") = SafeGetString(reader, "type", "")
                            frameProperties("bottomwitdh") = SafeGetDouble(reader, "bf", Nothing)
                            frameProperties("sht") = SafeGetDouble(reader, "sht", Nothing)
                            ' Logs only H and B, formatted from the boxed values just stored.
                            Console.WriteLine($"Sección de madera {baseObjId} en modelo {modelId}: H={frameProperties("H")}, B={frameProperties("B")}")
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' The error is returned rather than rethrown, so a caller may get "E2KError"
                ' alongside dimension entries that were read before the failure.
                frameProperties("E2KError") = $"Error al leer sección de madera: {ex.Message}"
                Console.WriteLine($"Error procesando sección de madera {baseObjId} en modelo {modelId}: {ex.Message}")
            End Try

            ' The result is one of three shapes: populated, empty (no row), or holding "E2KError".
            Return frameProperties
        End Function

        ''' <summary>
        ''' Processes Polyconcrete section frames from the database.
        ''' </summary>
        ''' <param name="conn">Database connection.</param>
        ''' <param name="modelId">Model identifier.</param>
        ''' <param name="baseObjId">Base object identifier.</param>
        ''' <returns>Dictionary of polyconcrete section properties.</returns>
        Private Function GetPolyconcreteSectionProperties(conn As IDbConnection, modelId As Integer, baseObjId As Integer) As Dictionary(Of String, Object)
            Dim frameProperties As New Dictionary(Of String, Object)

            ' This uses the same model and frame filter as the timber query, but against the
            ' polyconcrete table.
            Dim sqlQuery As String = "SELECT area, nseg, height, largestarch, rise, dismatarch, dismactvert, dismacthoriz, baseareaconcrete, hconcrete, baseareasteel, nsteel, hsteel, hosteel, sprectype FROM st_polyconcrete WHERE ModelId = @ModelId AND frame_Id = @FrameId"

            Try
                Using command As IDbCommand = _database.CreateCommand(sqlQuery, conn)
                    _database.CreateParameter("@ModelId", modelId, command)
                    _database.CreateParameter("@FrameId", baseObjId, command)
                    Using reader As IDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            frameProperties("Area") = SafeGetDouble(reader, "area", Nothing)
                            ' 1 is passed as the fallback argument here, unlike the Nothing passed
                            ' for the double columns.
                            frameProperties("nseg") = SafeGetInt32(reader, "nseg", 1)
                            frameProperties("height") = SafeGetDouble(reader, "height", Nothing)
                            frameProperties("largestarch") = SafeGetDouble(reader, "largestarch", Nothing)
                            frameProperties("rise") = SafeGetDouble(reader, "rise", Nothing)
                            frameProperties("dismatarch") = SafeGetDouble(reader, "dismatarch", Nothing)
                            frameProperties("dismactvert") = SafeGetDouble(reader, "dismactvert", Nothing)
                            frameProperties("dismacthoriz") = SafeGetDouble(reader, "dismacthoriz", Nothing)
                            frameProperties("baseareaconcrete") = SafeGetDouble(reader, "baseareaconcrete", Nothing)
                            frameProperties("hconcrete") = SafeGetDouble(reader, "hconcrete", Nothing)
                            frameProperties("baseareasteel") = SafeGetDouble(reader, "baseareasteel", Nothing)
                            ' hosteel and sprectype are read as text, with an empty-string
                            ' fallback.
                            frameProperties("hosteel") = SafeGetString(reader, "hosteel", "")
                            frameProperties("sprectype") = SafeGetString(reader, "sprectype", "")
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' This has the same error contract as the timber reader but writes no console
                ' message, so failures here surface only through the "E2KError" entry.
                frameProperties("E2KError") = $"Error al leer sección de policoncreto: {ex.Message}"
            End Try

            Return frameProperties
        End Function

    End Class

End Module
