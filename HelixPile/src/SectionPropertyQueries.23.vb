' Reads project rows from the database into ProjectInfo2 objects, either every row the project
' query returns or only those matching one state, opening and disposing a connection, command and
' reader on each call. Both methods map columns the same way: ProjectID falls back to 1, Location
' joins the non-empty State and County with " - ", and Engineer falls back from ProjectEngineer to
' AppliedBy. Any failure is rethrown as a new Exception whose message is built from a resource
' string, with the original kept as the inner exception. Only the unfiltered method sets
' ReportDate and the default unit system, and only the state method falls back from Name to
' ProjectName for the client.
Partial Module SectionPropertyQueries


    ''' <summary>
    ''' Manager class for database operations
    ''' </summary>
    Partial Public Class ProjectRepository

        ''' <summary>
        ''' Gets all available projects
        ''' </summary>
        ''' <returns>List of project information</returns>
        Public Function GetAvailableProjects() As List(Of ProjectInfo2)
            ' The list is filled completely before it is returned, and any error throws, so a
            ' caller never receives a partial list.
            Dim projects As New List(Of ProjectInfo2)()

            Try
                Using connection As IDbConnection = _database.CreateConnection()
                    ' The connection must be open before the command is created and executed on
                    ' it.
                    connection.Open()

                    Dim query As String = SQL.FoundationModel.SELECT_PROJECTS
                    Using command As IDbCommand = _database.CreateCommand(query, connection)
                        Using reader As IDataReader = command.ExecuteReader()
                            While reader.Read()
                                Dim project As New ProjectInfo2()
                                ' The third argument is the fallback used by SafeGetInt32, so rows
                                ' without a usable ProjectID come back numbered 1.
                                project.ProjectNumber = SafeGetInt32(reader, "ProjectID", 1)
                                project.Client = SafeGetString(reader, "Name", "")
                                project.Description = SafeGetString(reader, "Description", "")

                                ' Build location string from state and county
                                Dim locationParts As New List(Of String)
                                ' Each part is added only when non-empty, so State "OH" with an
                                ' empty County gives "OH", and both empty give an empty Location.
                                If Not String.IsNullOrEmpty(SafeGetString(reader, "State", "")) Then
                                    locationParts.Add(SafeGetString(reader, "State", ""))
                                End If
                                If Not String.IsNullOrEmpty(SafeGetString(reader, "County", "")) Then
                                    locationParts.Add(SafeGetString(reader, "County", ""))
                                End If

                                ' With State "OH" and County "Franklin" this yields "OH -
                                ' Franklin".
                                project.Location = String.Join(" - ", locationParts)
                                project.Engineer = SafeGetString(reader, "ProjectEngineer", "")
                                ' If ProjectEngineer is empty, try to get AppliedBy as fallback
                                If String.IsNullOrEmpty(project.Engineer) Then
                                    ' AppliedBy is read only when ProjectEngineer came back null
                                    ' or empty.
                                    project.Engineer = SafeGetString(reader, "AppliedBy", "")
                                End If
                                ' No fallback value is passed here, unlike the other reads.
                                project.ReportDate = SafeGetDateTime(reader, "Date")

                                ' Default unit system
                                project.UnitSystem = My.Resources.DatabaseStringsDU.FHWAUnit

                                projects.Add(project)
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ' This also catches errors thrown while reading rows, so earlier rows are
                ' discarded; ex.Message fills the resource format and ex is kept as the inner
                ' exception.
                Throw New Exception(String.Format(My.Resources.DatabaseStringsDU.Msg_ProjectsGetFailed, ex.Message), ex)
            End Try

            ' Returns an empty list when the query yields no rows.
            Return projects
        End Function

        ''' <summary>
        ''' Gets available projects filtered by state
        ''' </summary>
        ''' <param name="state">The state name to filter by</param>
        ''' <returns>List of project info objects filtered by state</returns>
        Public Function GetFHWAProjectsByState(ByVal state As String) As List(Of ProjectInfo2)
            Dim projects As New List(Of ProjectInfo2)()

            Try
                Using connection As IDbConnection = _database.CreateConnection()
                    connection.Open()

                    ' Query filtered by state
                    Dim query As String = SQL.FoundationModel.SELECT_PROJECTS_BY_STATE
                    Using command As IDbCommand = _database.CreateCommand(query, connection)
                        ' The state value is bound as a command parameter before ExecuteReader
                        ' runs, so it is never spliced into the SQL text.
                        _database.CreateParameter(SQL.FoundationModel.PARAM_STATE, state, command)

                        Using reader As IDataReader = command.ExecuteReader()
                            While reader.Read()
                                Dim project As New ProjectInfo2()
                                project.ProjectNumber = SafeGetInt32(reader, "ProjectID", 1)
                                project.Client = SafeGetString(reader, "Name", "")
                                If String.IsNullOrEmpty(project.Client) Then
                                    ' ProjectName is consulted only when Name is null or empty.
                                    project.Client = SafeGetString(reader, "ProjectName", "")
                                End If
                                project.Description = SafeGetString(reader, "Description", "")

                                ' Build location string from state and county
                                Dim locationParts As New List(Of String)
                                If Not String.IsNullOrEmpty(SafeGetString(reader, "State", "")) Then
                                    locationParts.Add(SafeGetString(reader, "State", ""))
                                End If
                                If Not String.IsNullOrEmpty(SafeGetString(reader, "County", "")) Then
                                    locationParts.Add(SafeGetString(reader, "County", ""))
                                End If

                                ' ReportDate and UnitSystem are not assigned in this method, so
                                ' they keep whatever values a new ProjectInfo2 starts with.
                                project.Location = String.Join(" - ", locationParts)
                                project.Engineer = SafeGetString(reader, "ProjectEngineer", "")
                                ' If ProjectEngineer is empty, try to get AppliedBy as fallback
                                If String.IsNullOrEmpty(project.Engineer) Then
                                    project.Engineer = SafeGetString(reader, "AppliedBy", "")
                                End If

                                projects.Add(project)
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ' The format receives the state first and the error message second, so the
                ' resource string needs both placeholders in that order.
                Throw New Exception(String.Format(My.Resources.DatabaseStringsDU.Msg_ProjectsByStateGetFailed, state, ex.Message), ex)
            End Try

            Return projects
        End Function


    End Class

End Module
