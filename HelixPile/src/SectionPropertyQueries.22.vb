Partial Module SectionPropertyQueries

    Partial Public Class ProjectRepository

        ''' <summary>
        ''' Quick check if a project has CPT data (for performance)
        ''' Returns False if no CPT data exists, avoiding unnecessary loading
        ''' </summary>
        Public Function HasCPTData(ByVal conn As IDbConnection, ByVal projectId As Integer) As Boolean
            Try
                ' Check holes table
                Dim query As String = "SELECT COUNT(*) FROM Holes WHERE FK_ProjectId = @projectId"
                Using cmd As IDbCommand = _database.CreateCommand(query, conn)
                    _database.CreateParameter("@projectId", projectId, cmd)
                    Dim result = cmd.ExecuteScalar()
                    If result IsNot Nothing AndAlso CInt(result) > 0 Then
                        ' Check if any CPT test data exists - check CPT_Data individual layer table if CPTTest table is empty
                        query = "SELECT COUNT(*) FROM CPT_Data WHERE CPTTestPK IN (SELECT PK FROM CPTTest WHERE FK_HolesId IN (SELECT PK FROM Holes WHERE FK_ProjectId = @projectId))"
                        Using cmd2 As IDbCommand = _database.CreateCommand(query, conn)
                            _database.CreateParameter("@projectId", projectId, cmd2)
                            Dim testResult = cmd2.ExecuteScalar()
                            Return If(testResult Is Nothing, False, CInt(testResult) > 0)
                        End Using
                    End If
                End Using
            Catch ex As Exception
                ' If check fails, assume no data to avoid errors
                Return False
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Quick check if a project has SPT data (for performance)
        ''' Returns False if no SPT data exists, avoiding unnecessary loading
        ''' </summary>
        Public Function HasSPTData(ByVal conn As IDbConnection, ByVal projectId As Integer) As Boolean
            Try
                ' Check holes table
                Dim query As String = "SELECT COUNT(*) FROM Holes WHERE FK_ProjectId = @projectId"
                Using cmd As IDbCommand = _database.CreateCommand(query, conn)
                    _database.CreateParameter("@projectId", projectId, cmd)
                    Dim result = cmd.ExecuteScalar()
                    If result IsNot Nothing AndAlso CInt(result) > 0 Then
                        ' Check if any SPT test data exists - check SPT_Data individual layer table if SPTTest table is empty
                        query = "SELECT COUNT(*) FROM SPT_Data WHERE FK_TestId IN (SELECT PK FROM SPTTest WHERE FK_HolesId IN (SELECT PK FROM Holes WHERE FK_ProjectId = @projectId))"
                        Using cmd2 As IDbCommand = _database.CreateCommand(query, conn)
                            _database.CreateParameter("@projectId", projectId, cmd2)
                            Dim testResult = cmd2.ExecuteScalar()
                            Return If(testResult Is Nothing, False, CInt(testResult) > 0)
                        End Using
                    End If
                End Using
            Catch ex As Exception
                ' If check fails, assume no data to avoid errors
                Return False
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Lightweight connection-specific CPT data check (COUNT-only, no data transfer)
        ''' Public wrapper for UI code
        ''' </summary>
        Public Function QuickCheckForCPTData(ByVal projectId As Integer) As Boolean
            Try
                Using conn As IDbConnection = _database.CreateConnection()
                    conn.Open()
                    Return HasCPTData(conn, projectId)
                End Using
            Catch
                ' If check fails, assume no data to avoid errors
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Lightweight connection-specific SPT data check (COUNT-only, no data transfer)
        ''' Public wrapper for UI code
        ''' </summary>
        Public Function QuickCheckForSPTData(ByVal projectId As Integer) As Boolean
            Try
                Using conn As IDbConnection = _database.CreateConnection()
                    conn.Open()
                    Return HasSPTData(conn, projectId)
                End Using
            Catch
                ' If check fails, assume no data to avoid errors
                Return False
            End Try
        End Function

        Private Function CheckForCPTData(ByVal projectId As Integer) As Boolean
            Try
                Using conn As IDbConnection = _database.CreateConnection()
                    conn.Open()
                    Dim query As String = ""
                    Using cmd As IDbCommand = _database.CreateCommand(query, conn)
                        _database.CreateParameter("", projectId, cmd)
                        Dim result = cmd.ExecuteScalar()
                        If result IsNot Nothing AndAlso CInt(result) > 0 Then
                            query = ""
                            Using cmd2 As IDbCommand = _database.CreateCommand(query, conn)
                                _database.CreateParameter("", projectId, cmd2)
                                Dim testResult = cmd2.ExecuteScalar()
                                Return If(testResult Is Nothing, False, CInt(testResult) > 0)
                            End Using
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' If check fails, assume no data to avoid errors
                Return False
            End Try
            Return False
        End Function

        Private Function CheckForSPTData(ByVal projectId As Integer) As Boolean
            Try
                Using conn As IDbConnection = _database.CreateConnection()
                    conn.Open()
                    Dim query As String = ""
                    Using cmd As IDbCommand = _database.CreateCommand(query, conn)
                        _database.CreateParameter("", projectId, cmd)
                        Dim result = cmd.ExecuteScalar()
                        If result IsNot Nothing AndAlso CInt(result) > 0 Then
                            query = ""
                            Using cmd2 As IDbCommand = _database.CreateCommand(query, conn)
                                _database.CreateParameter("", projectId, cmd2)
                                Dim testResult = cmd2.ExecuteScalar()
                                Return If(testResult Is Nothing, False, CInt(testResult) > 0)
                            End Using
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' If check fails, assume no data to avoid errors
                Return False
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Return ALL projects with basic info for MDI sub-project manager dialog.
        ''' Reads project info from the Project table.
        ''' Returns: List of (Number, Client, Location, Engineer, UnitSystem)
        ''' </summary>
        Public Function GetAvailableProjectsSimple() As List(Of ProjectInfo2)
            Dim projects As New List(Of ProjectInfo2)()

            Try
                Using conn As IDbConnection = _database.CreateConnection()
                    conn.Open()

                    Dim sql As String =
                "SELECT PK, Number, Name, County, State " &
                "FROM Project " &
                "ORDER BY PK"

                    Using cmd As IDbCommand = _database.CreateCommand(sql, conn)
                        Using reader As IDataReader = cmd.ExecuteReader()
                            While reader.Read()
                                Dim p As New ProjectInfo2()
                                p.ProjectNumber = SafeGetInt32(reader, "Number", 0)
                                p.Client = SafeGetString(reader, "Name", "")
                                p.Location = SafeGetString(reader, "County", "") & ", " & SafeGetString(reader, "State", "")  ' Combined location string
                                p.Engineer = CountryLookup.GeneralInfo.Engineer  ' Default from settings
                                p.UnitSystem = 0  ' Default to Imperial
                                projects.Add(p)
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                Throw New Exception($"Failed to load projects for MDI manager: {ex.Message}", ex)
            End Try

            Return projects
        End Function

    End Class

End Module
