' FHWADataRetriever reads one project's records from a database reached through a
' UniversalDatabaseConnection built from a connection string. RetrieveProjectData opens a single
' connection and fills an FHWAProjectData section by section; load tests and soil layers are
' looked up from the deep foundations read earlier in that pass. The CPT and SPT checks run two
' count queries, a type count in tbl_Exploration and then a detail count. The Quick wrappers open
' their own connection around those checks. Check failures come back as False, while retrieval
' failures are rethrown.
Partial Module MOD_ImportFHWAdatabase
    Partial Public Class FHWADataRetriever

        Public Sub New(ByVal connString As String)
            ' Only the connection wrapper is kept; each public call creates and disposes its own
            ' connection from it.
            dbConnection = New UniversalDatabaseConnection(connString)
        End Sub

        Public ReadOnly Property DatabaseConnection As UniversalDatabaseConnection
            Get
                Return dbConnection
            End Get
        End Property

        ''' <summary>
        ''' Retrieve all project data for a given ProjectKey
        ''' </summary>
        ''' <param name="projectKey">Project ID to retrieve</param>
        ''' <returns>FHWAProjectData object with all project information</returns>
        Public Function RetrieveProjectData(projectKey As Integer) As FHWAProjectData
            ' The result is built outside the Try, but it is returned only when every step
            ' succeeds, because the Catch always rethrows.
            Dim projectData As New FHWAProjectData()

            Try
                ' One open connection serves every query in this pass, and the Using block closes
                ' it even when a step throws partway.
                Using connection As IDbConnection = dbConnection.CreateConnection()
                    connection.Open()

                    ' Retrieve project info
                    projectData.ProjectInfo = GetProjectInfo(connection, projectKey)

                    ' Get deep foundations
                    projectData.DeepFoundations = GetDeepFoundations(connection, projectKey)

                    ' Get load tests based on foundation keys
                    projectData.LoadTests = GetLoadTests(connection, projectData.DeepFoundations)

                    ' Get CPT/SPT data
                    projectData.CPTData = GetCPTData(connection, projectKey)
                    ' GetLoadTests and GetSoilLayers take the DeepFoundations list rather than the
                    ' project key, so GetDeepFoundations must stay ahead of both calls.
                    projectData.SPTData = GetSPTData(connection, projectKey)

                    ' Get soil layers based on found foundations
                    projectData.SoilLayers = GetSoilLayers(connection, projectData.DeepFoundations)

                    ' Get exploration soil layers (tbl_ExplorationSoil)
                    projectData.ExplorationSoilLayers = GetExplorationSoilLayers(connection, projectKey)

                    ' Get borings
                    projectData.Borings = GetBorings(connection, projectKey)

                End Using

            Catch ex As Exception
                ' The wrapped exception keeps the original as InnerException, so the caller sees
                ' the cause and never receives a half-filled object.
                Throw New Exception($"Error retrieving project data: {ex.Message}", ex)
            End Try

            Return projectData
        End Function

        ''' <summary>
        ''' The caller must supply an already opened connection and still owns it. The result is
        ''' True only when both counts are positive. For example, 3 CPT explorations with 0 rows in
        ''' tbl_ExplorationCPT gives False.
        ''' </summary>
        Public Function HasCPTData(ByVal connection As IDbConnection, ByVal projectKey As Integer) As Boolean
            Try
                ' First check for any CPT keys in tbl_Exploration
                Dim cptCheckQuery As String = "
            SELECT COUNT(*) as CPTCount
            FROM tbl_Exploration
            WHERE lng_KeyProject = ? 
            AND txt_KeyExplorationType = 'CPT'"

                Using cptCheckCmd As IDbCommand = dbConnection.CreateCommand(cptCheckQuery, connection)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, cptCheckCmd)
                    ' COUNT(*) returns a row even when nothing matches, so the Nothing test below
                    ' only guards an empty result from the provider.
                    Dim cptCount As Object = cptCheckCmd.ExecuteScalar()
                    If cptCount IsNot Nothing AndAlso CInt(cptCount) > 0 Then
                        ' Now check if these CPT keys exist in tbl_ExplorationCPT
                        cptCheckQuery = "SELECT COUNT(*) FROM tbl_ExplorationCPT WHERE lng_KeyProject = ?"
                        Using cptDetailCmd As IDbCommand = dbConnection.CreateCommand(cptCheckQuery, connection)
                            dbConnection.CreateParameter("@ProjectKey2", projectKey, cptDetailCmd)
                            Dim cptDetailCount As Object = cptDetailCmd.ExecuteScalar()
                            Return cptDetailCount IsNot Nothing AndAlso CInt(cptDetailCount) > 0
                        End Using
                    End If
                End Using
            Catch ex As Exception
                ' Any query or conversion error reads as "no CPT data" rather than reaching the
                ' caller.
                Return False
            End Try

            ' Reached when the project has no explorations of type 'CPT', so the detail table is
            ' never queried.
            Return False
        End Function

        ''' <summary>
        ''' Works like HasCPTData, but the second count keeps only boring rows whose field blow
        ''' count is present and above zero. For example, 2 'BOR' explorations whose rows all have a
        ''' null or 0 blow count give False.
        ''' </summary>
        Public Function HasSPTData(ByVal connection As IDbConnection, ByVal projectKey As Integer) As Boolean
            Try
                ' First check for any BOR keys in tbl_Exploration
                Dim boringCheckQuery As String = "
            SELECT COUNT(*) as BoringCount
            FROM tbl_Exploration
            WHERE lng_KeyProject = ? 
            AND txt_KeyExplorationType = 'BOR'"

                Using boringCheckCmd As IDbCommand = dbConnection.CreateCommand(boringCheckQuery, connection)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, boringCheckCmd)
                    Dim boringCount As Object = boringCheckCmd.ExecuteScalar()
                    If boringCount IsNot Nothing AndAlso CInt(boringCount) > 0 Then
                        ' Now check if these BOR keys exist in tbl_ExplorationBoring
                        boringCheckQuery = "
                    SELECT COUNT(*) 
                    FROM tbl_ExplorationBoring 
                    WHERE lng_KeyProject = ? 
                    AND dbl_FieldBlowCount IS NOT NULL 
                    AND dbl_FieldBlowCount > 0"
                        Using boringDetailCmd As IDbCommand = dbConnection.CreateCommand(boringCheckQuery, connection)
                            dbConnection.CreateParameter("@ProjectKey2", projectKey, boringDetailCmd)
                            Dim boringDetailCount As Object = boringDetailCmd.ExecuteScalar()
                            Return boringDetailCount IsNot Nothing AndAlso CInt(boringDetailCount) > 0
                        End Using
                    End If
                End Using
            Catch ex As Exception
                Return False
            End Try

            ' Reached only when no 'BOR' exploration exists for the project.
            Return False
        End Function

        ''' <summary>
        ''' Quick check for CPT data existence based on tbl_ExplorationCPT
        ''' </summary>
        Public Function QuickCheckForCPTData(ByVal projectKey As Integer) As Boolean
            Try

                ' The connection opened here lives only for this check. A failure to open it also
                ' returns False, so an unreachable database looks the same as a project without
                ' CPT data.
                Using connection As IDbConnection = dbConnection.CreateConnection()
                    connection.Open()
                    Return HasCPTData(connection, projectKey)
                End Using
            Catch
                Return False
            End Try


        End Function

        ''' <summary>
        ''' Quick check for SPT data existence based on tbl_ExplorationBoring with blow counts
        ''' </summary>
        Public Function QuickCheckForSPTData(ByVal projectKey As Integer) As Boolean
            Try

                Using connection As IDbConnection = dbConnection.CreateConnection()
                    connection.Open()
                    ' Same pattern as the CPT check: the temporary connection is disposed after
                    ' the check, and any error, including a failed open, yields False.
                    Return HasSPTData(connection, projectKey)
                End Using
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Check for CPT data existence based on tbl_Exploration and tbl_ExplorationCPT
        ''' </summary>
        Private Function CheckForCPTData(ByVal projectKey As Integer) As Boolean
            ' Runs the same two counts as HasCPTData inline on its own connection, so for a given
            ' project it gives the same answer as QuickCheckForCPTData.
            Try

                Using connection As IDbConnection = dbConnection.CreateConnection()
                    connection.Open()

                    ' First check for any CPT keys in tbl_Exploration
                    Dim cptCheckQuery As String = "
                SELECT COUNT(*) as CPTCount
                FROM tbl_Exploration
                WHERE lng_KeyProject = ? 
                AND txt_KeyExplorationType = 'CPT'"

                    Using cptCheckCmd As IDbCommand = dbConnection.CreateCommand(cptCheckQuery, connection)
                        dbConnection.CreateParameter("@ProjectKey", projectKey, cptCheckCmd)
                        Dim cptCount As Object = cptCheckCmd.ExecuteScalar()
                        If cptCount IsNot Nothing AndAlso CInt(cptCount) > 0 Then
                            ' Now check if these CPT keys exist in tbl_ExplorationCPT
                            cptCheckQuery = "SELECT COUNT(*) FROM tbl_ExplorationCPT WHERE lng_KeyProject = ?"
                            Using cptDetailCmd As IDbCommand = dbConnection.CreateCommand(cptCheckQuery, connection)
                                dbConnection.CreateParameter("@ProjectKey2", projectKey, cptDetailCmd)
                                Dim cptDetailCount As Object = cptDetailCmd.ExecuteScalar()
                                ' True requires at least one tbl_ExplorationCPT row for the
                                ' project, on top of the positive type count checked just above.
                                Return cptDetailCount IsNot Nothing AndAlso CInt(cptDetailCount) > 0
                            End Using
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' If there's any error, return False
                Return False
            End Try

            ' Reached when the first count is zero; the error path above also returns False.
            Return False
        End Function

    End Class

End Module
