Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Friend Module SectionPropertyQueries

    Partial Public Class ProjectRepository

        Private Function GetBorings(connection As IDbConnection, projectId As Integer) As List(Of BoringLog)
            Dim borings As New List(Of BoringLog)()
            Dim sql As String = TextDecoder.Decode("", 57903)
            ' Built through _database so the command's provider (OLE DB or SQL Server) matches the
            ' type of the connection it runs on.
            Using cmd As IDbCommand = _database.CreateCommand(sql, connection)
                _database.CreateParameter(TextDecoder.Decode("", 57833), projectId, cmd)
                ' Each row becomes one BoringLog, added in reader order; no rows gives an empty
                ' list, and errors from the query itself are not caught here but reach the caller.
                Using reader As IDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim boring As New BoringLog()
                        ' The SafeGet helpers return their default when the column is absent, null
                        ' or of another type, so a partly matching schema still yields a record
                        ' instead of an exception.
                        boring.TestId = SafeGetInt32(reader, TextDecoder.Decode("", 58849), BinaryResources.GetInt(1))
                        boring.TestNumber = SafeGetInt32(reader, TextDecoder.Decode("", 58849), BinaryResources.GetInt(1))
                        boring.Operator = SafeGetString(reader, TextDecoder.Decode("", 60145), "")
                        ' Passing Nothing as the default leaves the nullable value empty, not
                        ' zero, when the column is missing or null.
                        boring.Load = SafeGetDouble(reader, TextDecoder.Decode("", 62505), Nothing)
                        boring.Settlement = SafeGetDouble(reader, TextDecoder.Decode("", 60355), Nothing)
                        boring.Stress = SafeGetDouble(reader, TextDecoder.Decode("", 62291), Nothing)
                        boring.Pressure = SafeGetDouble(reader, TextDecoder.Decode("", 58649), Nothing)
                        ' A scalar query on the same connection runs while this reader is still
                        ' open; it yields Nothing on no row or any error, so the field then stays
                        ' empty.
                        boring.Strain = GetBoringFinalDepth(connection, projectId, boring.Operator)
                        borings.Add(boring)
                    End While
                End Using
            End Using
            Return borings
        End Function

        ''' <summary>
        ''' Reads the records of one exploration in a project; any failure while reading is written
        ''' to the console and the records read so far are returned, so an empty list can mean
        ''' either no rows or an error.
        ''' </summary>
        Public Function GetFHWAExplorationAssignments(connection As IDbConnection, projectId As Integer, explorationId As Integer) As List(Of BoringRecord)
            Dim assignments As New List(Of BoringRecord)()
            Dim sql As String = TextDecoder.Decode("", 57954)
            Try
                Using cmd As IDbCommand = _database.CreateCommand(sql, connection)
                    ' Both ids are bound as parameters in this order; with OLE DB the binding is
                    ' by position, so the order must match the placeholders in the SQL.
                    _database.CreateParameter(TextDecoder.Decode("", 60771), projectId, cmd)
                    _database.CreateParameter(TextDecoder.Decode("", 60878), explorationId, cmd)
                    Using reader As IDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            Dim record As New BoringRecord()
                            record.SampleLabel = SafeGetString(reader, TextDecoder.Decode("", 63009), "")
                            record.SampleNote = SafeGetString(reader, TextDecoder.Decode("", 59305), TextDecoder.Decode("", 61932))
                            Dim rawValue As Double? = SafeGetDouble(reader, TextDecoder.Decode("", 57872), Nothing)
                            ' Only a reading that is present and above the threshold is divided by
                            ' the scale factor; a null reading, or one at or below the threshold,
                            ' leaves SampleValue empty.
                            If rawValue.HasValue AndAlso rawValue.Value > BinaryResources.GetDouble(8) Then
                                record.SampleValue = rawValue.Value / BinaryResources.GetDouble(86)
                                record.IsValid = CBool(BinaryResources.GetInt(1))
                            Else
                                record.SampleValue = Nothing
                                record.IsValid = CBool(BinaryResources.GetInt(0))
                            End If
                            assignments.Add(record)
                        End While
                    End Using
                End Using
            Catch ex As Exception
                ' The exploration id and message are logged and the exception is not rethrown.
                Console.WriteLine(String.Format(TextDecoder.Decode("", 57821), explorationId, ex.Message))
            End Try
            Return assignments
        End Function

        ''' <summary>
        ''' Builds a text key for a soil layer: the trimmed type, or the trimmed material when there
        ''' is no type, then part of the status after a separator, and a fixed fallback key when
        ''' nothing was set.
        ''' </summary>
        Private Function CreateSoilKeyFromExplorationLayer(layer As ElementRecord) As String
            Dim key As String = ""
            If Not String.IsNullOrEmpty(layer.ElementType) Then
                key = layer.ElementType.Trim()
            ElseIf Not String.IsNullOrEmpty(layer.ElementMaterial) Then
                key = layer.ElementMaterial.Trim()
            End If
            If Not String.IsNullOrEmpty(layer.ElementStatus) Then
                ' The separator goes in only when there is already text before it, so a key built
                ' from status alone does not start with it.
                If Not String.IsNullOrEmpty(key) Then
                    key &= TextDecoder.Decode("", 63178)
                End If
                Dim status As String = layer.ElementStatus.Trim().Replace(TextDecoder.Decode("", 59469), TextDecoder.Decode("", 63178))
                ' Math.Min bounds the length by the status length.
                key &= status.Substring(BinaryResources.GetInt(1), Math.Min(BinaryResources.GetInt(42), status.Length))
            End If
            ' Empty or null type, material and status all end here with the fallback key.
            If String.IsNullOrEmpty(key) Then
                key = TextDecoder.Decode("", 60714)
            End If
            Return key
        End Function

        ''' <summary>
        ''' Returns Nothing when the query finds no row, finds a null value or throws, so a missing
        ''' depth never reaches the caller as an exception.
        ''' </summary>
        Private Function GetBoringFinalDepth(connection As IDbConnection, projectId As Integer, boringName As String) As Double?
            Try
                Dim sql As String = TextDecoder.Decode("", 63454)
                Using cmd As IDbCommand = _database.CreateCommand(sql, connection)
                    _database.CreateParameter(TextDecoder.Decode("", 62340), projectId, cmd)
                    _database.CreateParameter(TextDecoder.Decode("", 59070), boringName, cmd)
                    Dim result As Object = cmd.ExecuteScalar()
                    ' ExecuteScalar gives Nothing for an empty result set and DBNull for a null
                    ' value; both count as no depth.
                    If result IsNot Nothing AndAlso Not IsDBNull(result) Then
                        ' CDbl also accepts other numeric column types such as Decimal or Single.
                        Return CDbl(result)
                    End If
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' GetOrdinal throws for an unknown column name, and GetString throws for a value of
        ''' another type; the catch turns all of these into the default.
        ''' </summary>
        Private Function SafeGetString(reader As IDataReader, columnName As String, Optional defaultValue As String = "") As String
            Try
                Dim ordinal As Integer = reader.GetOrdinal(columnName)
                If reader.IsDBNull(ordinal) Then
                    Return defaultValue
                End If
                Return reader.GetString(ordinal)
            Catch
                Return defaultValue
            End Try
        End Function

        ''' <summary>
        ''' GetInt32 does not convert, so a value the provider cannot return as Int32 falls to the
        ''' default rather than being coerced.
        ''' </summary>
        Private Function SafeGetInt32(reader As IDataReader, columnName As String, Optional defaultValue As Integer = 0) As Integer
            Try
                Dim ordinal As Integer = reader.GetOrdinal(columnName)
                If reader.IsDBNull(ordinal) Then
                    Return defaultValue
                End If
                Return reader.GetInt32(ordinal)
            Catch
                Return defaultValue
            End Try
        End Function

        ''' <summary>
        ''' Unlike SafeGetInt32, an absent, null or unreadable value comes back as Nothing, so
        ''' callers can tell no value from zero.
        ''' </summary>
        Private Function SafeGetInt32Nullable(reader As IDataReader, columnName As String) As Integer?
            Try
                Dim ordinal As Integer = reader.GetOrdinal(columnName)
                If reader.IsDBNull(ordinal) Then
                    Return Nothing
                End If
                Return reader.GetInt32(ordinal)
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The default is itself nullable, so a caller can choose either an empty result or a
        ''' fallback number.
        ''' </summary>
        Private Function SafeGetDouble(reader As IDataReader, columnName As String, Optional defaultValue As Double? = Nothing) As Double?
            Try
                Dim ordinal As Integer = reader.GetOrdinal(columnName)
                If reader.IsDBNull(ordinal) Then
                    Return defaultValue
                End If
                Return reader.GetDouble(ordinal)
            Catch
                Return defaultValue
            End Try
        End Function

        ''' <summary>
        ''' Absent, null or unreadable values all come back as Nothing.
        ''' </summary>
        Private Function SafeGetDateTime(reader As IDataReader, columnName As String) As Date?
            Try
                Dim ordinal As Integer = reader.GetOrdinal(columnName)
                If reader.IsDBNull(ordinal) Then
                    Return Nothing
                End If
                Return reader.GetDateTime(ordinal)
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Maps a behaviour-type number to a soil label; no value and any zone outside the listed
        ''' cases get the same label.
        ''' </summary>
        Private Function GetSoilTypeFromSBT(sbt As Double?) As String
            If Not sbt.HasValue Then
                Return TextDecoder.Decode("", 61813)
            Else
                ' CInt rounds half to even instead of truncating: 2.5 becomes 2, 3.5 becomes 4 and
                ' 2.6 becomes 3.
                Dim zone As Integer = CInt(sbt.Value)
                Select Case zone - BinaryResources.GetInt(0)
                    Case 0
                        Return TextDecoder.Decode("", 57729)
                    Case 1
                        Return TextDecoder.Decode("", 57751)
                    Case 2
                        Return TextDecoder.Decode("", 62464)
                    Case 3
                        Return TextDecoder.Decode("", 58594)
                    Case 4
                        Return TextDecoder.Decode("", 60087)
                    Case 5
                        Return TextDecoder.Decode("", 61066)
                    Case 6
                        Return TextDecoder.Decode("", 59995)
                    Case 7
                        Return TextDecoder.Decode("", 60185)
                    Case 8
                        Return TextDecoder.Decode("", 58886)
                    Case Else
                        Return TextDecoder.Decode("", 61813)
                End Select
            End If
        End Function

        ' Statnamic analysis preference enumeration
        Public Enum StatnamicAnalysisPreference
            Conservative = 1           ' Low nominal resistance values - conservative design
            Standard = 2               ' Single curves - original Statnamic analysis
            Middendorp = 3             ' Average curves - Middendorp method
            MaximumCapacity = 4        ' High nominal resistance values - maximum capacity
            DataAvailability = 5       ' Based on what data is available in the database
            ''' <summary>
            ''' An alias with the value 5, so Auto and DataAvailability compare equal and cannot be
            ''' told apart once stored.
            ''' </summary>
            Auto = DataAvailability    ' the reader picks by the data it finds
            ProrationInterpolation = 6 ' value orders of SelectBestStatnamicValue
            RaymondInterpolation = 7
            SmithMullins = 8
            All = 9
        End Enum

    End Class

    ''' <summary>
    ''' Picks the provider once, from the connection string given at construction; connections,
    ''' commands and parameters from one instance all follow that choice.
    ''' </summary>
    Public Class DatabaseAccess
        Private _connectionString As String
        Private _useOleDb As Boolean

        Public Sub New(connectionString As String)
            _connectionString = connectionString
            ' ToLower makes the check case-insensitive.
            _useOleDb = connectionString.ToLower().Contains(TextDecoder.Decode("", 61657))
        End Sub

        Public Function CreateConnection() As IDbConnection
            If _useOleDb Then
                Return New OleDbConnection(_connectionString)
            Else
                Return New SqlConnection(_connectionString)
            End If
        End Function

        Public Function CreateCommand(sql As String, connection As IDbConnection) As IDbCommand
            If _useOleDb Then
                ' The CType fails with InvalidCastException if the connection came from the other
                ' provider, so connection and command must come from the same instance.
                Return New OleDbCommand(sql, CType(connection, OleDbConnection))
            Else
                Return New SqlCommand(sql, CType(connection, SqlConnection))
            End If
        End Function

        ''' <summary>
        ''' Creates the parameter and also adds it to the command, so each call adds one parameter
        ''' and repeated calls do not replace earlier ones.
        ''' </summary>
        Public Function CreateParameter(name As String, value As Object, command As IDbCommand) As IDataParameter
            If _useOleDb Then
                ' OLE DB text commands bind parameters by position, not by name, so calls must
                ' follow the placeholder order in the SQL.
                Dim oleParam As New OleDbParameter(name, value)
                command.Parameters.Add(oleParam)
                Return oleParam
            Else
                Dim sqlParam As New SqlParameter(name, value)
                CType(command, SqlCommand).Parameters.Add(sqlParam)
                Return sqlParam
            End If
        End Function
    End Class

    Partial Public Class ImperialUnitConverter
        ''' <summary>
        ''' Shared, so every instance of the class uses this one dictionary.
        ''' </summary>
        Private Shared _lookup As Dictionary(Of String, String)
    End Class

End Module
