' Reads project-level records from the FHWA pile database through the shared dbConnection helper
' and the SafeGet* reader functions, which turn missing or null columns into caller-chosen
' defaults. Each public method opens, uses and disposes its own connection; GetProjectInfo instead
' works on a connection the caller has already opened. Every query uses ? placeholders, which are
' bound by position, so the CreateParameter calls must follow the order of the ? marks. Failures
' are handled three ways: the project-list methods wrap and rethrow, the statistics method stores
' fallback entries section by section, and the SPT check returns False.
Imports HelixPile
Imports System.Data
Imports System.Data.OleDb
Imports System.Text.RegularExpressions

Namespace Global.HelixPile
Partial Module MOD_ImportFHWAdatabase

#Region "FHWA Data Retriever"

    ''' <summary>
    ''' FHWA Database Data Retrieval Class v2
    ''' Retrieves project and pile data from FHWA database using documented schema structure
    ''' </summary>
    Partial Public Class FHWADataRetriever

        ''' <summary>
        ''' Check if project has SPT data
        ''' </summary>
        Private Function CheckForSPTData(ByVal projectKey As Integer) As Boolean
            ' Two-stage check on a shared connection: it first counts the project's explorations
            ' of type BOR, and only if there is at least one does it count boring rows with a
            ' positive blow count. It returns True only when both counts are above zero.
            Try
                Using connection As IDbConnection = dbConnection.CreateConnection()
                    connection.Open()

                    Dim checkQuery As String = "
                SELECT COUNT(*) as BoringCount
                FROM tbl_Exploration
                WHERE lng_KeyProject = ? 
                AND txt_KeyExplorationType = 'BOR'"

                    Using checkCommand As IDbCommand = dbConnection.CreateCommand(checkQuery, connection)
                        dbConnection.CreateParameter("@ProjectKey", projectKey, checkCommand)
                        Dim boringCount As Object = checkCommand.ExecuteScalar()

                        ' The second query filters tbl_ExplorationBoring by project key alone. It
                        ' is not limited to the explorations counted by the first query; that
                        ' first count only decides whether the second query runs.
                        If boringCount IsNot Nothing AndAlso CInt(boringCount) > 0 Then
                            ' Check if any boring has SPT data
                            Dim sptCheckQuery As String = "
                        SELECT COUNT(*) 
                        FROM tbl_ExplorationBoring 
                        WHERE lng_KeyProject = ? 
                        AND dbl_FieldBlowCount IS NOT NULL 
                        AND dbl_FieldBlowCount > 0"

                            Using sptCommand As IDbCommand = dbConnection.CreateCommand(sptCheckQuery, connection)
                                ' This is a separate command with its own parameter collection, so
                                ' the project key is bound again. The different parameter name has
                                ' no effect on positional binding.
                                dbConnection.CreateParameter("@ProjectKey2", projectKey, sptCommand)
                                Dim sptCount As Object = sptCommand.ExecuteScalar()
                                ' Example: 4 BOR explorations and 0 rows with a blow count above
                                ' zero give False; 4 and 1 give True.
                                Return sptCount IsNot Nothing AndAlso CInt(sptCount) > 0
                            End Using
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' Any failure, such as an unreachable database or a missing table or column, gives
                ' the same False as a project without SPT data, so callers cannot tell the two
                ' apart.
                Return False
            End Try

            ' Reached when the first query returns no value or a count of zero, so the boring
            ' table is never queried.
            Return False
        End Function

        ''' <summary>
        ''' Get available projects - HANDLES NULL VALUES
        ''' </summary>
        Public Function GetAvailableProjectsSimple() As List(Of FHWAProjectInfo)
            ' Fast listing that maps only key, name, city and state. Engineer and UnitSystem are
            ' filled with fixed values.
            Dim projects As New List(Of FHWAProjectInfo)()

            Try
                Using connection As IDbConnection = dbConnection.CreateConnection()
                    connection.Open()

                    ' Very simple query with only the most basic fields that likely exist
                    Dim query As String = "
                SELECT 
                    lng_KeyProject,
                    txt_ProjectName,
                    txt_City,
                    txt_StateCode
                FROM tbl_Project 
                ORDER BY lng_KeyProject"

                    Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                        Using reader As IDataReader = command.ExecuteReader()
                            While reader.Read()
                                Dim project As New FHWAProjectInfo()

                                ' Null keys become 0 and null names become "", so every entry has
                                ' a non-null key and name.
                                project.ProjectKey = SafeGetInt32(reader, "lng_KeyProject", 0)
                                project.ProjectName = SafeGetString(reader, "txt_ProjectName", "")

                                ' Build location
                                Dim city As String = SafeGetString(reader, "txt_City", "")
                                Dim state As String = SafeGetString(reader, "txt_StateCode", "")
                                ' The separator is always added, unlike in GetAvailableProjects.
                                ' City "" and state "TX" give ", TX", and both empty give ", ".
                                project.Location = city & ", " & state
                                project.Engineer = "TBD"
                                project.UnitSystem = 1

                                projects.Add(project)
                            End While
                        End Using
                    End Using
                End Using

                Return projects

            Catch ex As Exception
                ' A failure part-way through the read discards the rows already read. The caller
                ' gets a new exception that carries the original as its inner exception.
                Throw New Exception($"Error retrieving available projects: {ex.Message}", ex)
            End Try
        End Function

        ''' <summary>
        ''' Get available projects
        ''' </summary>
        Public Function GetAvailableProjects() As List(Of FHWAProjectInfo)
            ' Full listing of all projects ordered by key. Location and Engineer are built from
            ' whichever columns hold values.
            Dim projects As New List(Of FHWAProjectInfo)()

            Try
                Using connection As IDbConnection = dbConnection.CreateConnection()
                    connection.Open()

                    Dim query As String = "
                SELECT 
                    lng_KeyProject,
                    txt_ProjectName,
                    txt_Address,
                    txt_City,
                    txt_County,
                    txt_StateCode,
                    txt_CountryCode,
                    dbl_Latitude,
                    dbl_Longitude,
                    txt_GeneralSoilDescription,
                    txt_Owner,
                    txt_DataSourceCompanyAgency,
                    txt_GeotechnicalConsultant,
                    dte_AddDate,
                    mem_Remarks
                FROM tbl_Project 
                ORDER BY lng_KeyProject"

                    Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                        Using reader As IDataReader = command.ExecuteReader()
                            While reader.Read()
                                Dim project As New FHWAProjectInfo()

                                project.ProjectKey = SafeGetInt32(reader, "lng_KeyProject", 0)
                                project.ProjectName = SafeGetString(reader, "txt_ProjectName", "")
                                project.Description = SafeGetString(reader, "mem_Remarks", "")

                                ' Build location from available components
                                Dim locationParts As New List(Of String)()

                                Dim city As String = SafeGetString(reader, "txt_City", "")
                                If Not String.IsNullOrEmpty(city) Then
                                    locationParts.Add(city)
                                End If

                                Dim state As String = SafeGetString(reader, "txt_StateCode", "")
                                If Not String.IsNullOrEmpty(state) Then
                                    locationParts.Add(state)
                                End If

                                project.Location = String.Join(", ", locationParts)

                                ' Use geotechnical consultant or data source for engineer
                                project.Engineer = SafeGetString(reader, "txt_GeotechnicalConsultant", "")
                                If String.IsNullOrEmpty(project.Engineer) Then
                                    project.Engineer = SafeGetString(reader, "txt_DataSourceCompanyAgency", "")
                                End If

                                ' SafeGetDateTime returns a nullable value, so DateCreated has no
                                ' value when dte_AddDate is null.
                                project.DateCreated = SafeGetDateTime(reader, "dte_AddDate")
                                project.UnitSystem = 1 ' Default to English

                                projects.Add(project)
                            End While
                        End Using
                    End Using
                End Using

                Return projects

            Catch ex As Exception
                ' As in the simple listing, any error discards the partial list and is rethrown
                ' wrapped, with the original as inner exception.
                Throw New Exception($"Error retrieving available projects: {ex.Message}", ex)
            End Try
        End Function

        ''' <summary>
        ''' Get FHWA projects filtered by state code
        ''' </summary>
        Public Function GetFHWAProjectsByState(ByVal state As String) As List(Of FHWAProjectInfo)
            ' Returns only projects whose state code equals the given value, ordered by name
            ' rather than by key.
            Dim projects As New List(Of FHWAProjectInfo)()

            Try
                Using connection As IDbConnection = dbConnection.CreateConnection()
                    connection.Open()

                    Dim query As String = "
                SELECT 
                    lng_KeyProject,
                    txt_ProjectName,
                    txt_Title,
                    txt_Address,
                    txt_City,
                    txt_County,
                    txt_StateCode,
                    txt_GeotechnicalConsultant,
                    txt_DataSourceCompanyAgency,
                    mem_Remarks
                FROM tbl_Project 
                WHERE txt_StateCode = ?
                ORDER BY txt_ProjectName"

                    Using command As IDbCommand = dbConnection.CreateCommand(query, connection)
                        ' The state value is passed as a parameter rather than joined into the SQL
                        ' text, so quotes in it cannot change the query.
                        dbConnection.CreateParameter("@State", state, command)

                        Using reader As IDataReader = command.ExecuteReader()
                            While reader.Read()
                                Dim project As New FHWAProjectInfo()

                                project.ProjectKey = SafeGetInt32(reader, "lng_KeyProject", 0)
                                project.ProjectName = SafeGetString(reader, "txt_ProjectName", "")
                                ' A project with an empty name falls back to its title, as
                                ' GetProjectInfo also does.
                                If String.IsNullOrEmpty(project.ProjectName) Then
                                    project.ProjectName = SafeGetString(reader, "txt_Title", "")
                                End If

                                project.Description = SafeGetString(reader, "mem_Remarks", "")

                                ' Build location
                                Dim locationParts As New List(Of String)()
                                Dim city As String = SafeGetString(reader, "txt_City", "")
                                If Not String.IsNullOrEmpty(city) Then
                                    locationParts.Add(city)
                                End If
                                ' The state is appended without a check, because every returned
                                ' row matched the filter. City "Reno" with state "NV" gives "Reno,
                                ' NV", and an empty city gives "NV".
                                locationParts.Add(SafeGetString(reader, "txt_StateCode", ""))
                                project.Location = String.Join(", ", locationParts)

                                ' Use geotechnical consultant or data source
                                project.Engineer = SafeGetString(reader, "txt_GeotechnicalConsultant", "")
                                If String.IsNullOrEmpty(project.Engineer) Then
                                    project.Engineer = SafeGetString(reader, "txt_DataSourceCompanyAgency", "")
                                End If

                                projects.Add(project)
                            End While
                        End Using
                    End Using
                End Using

                Return projects

            Catch ex As Exception
                ' The error message names the requested state so the failing filter can be
                ' identified.
                Throw New Exception($"Error retrieving projects for state {state}: {ex.Message}", ex)
            End Try
        End Function

        ''' <summary>
        ''' Get detailed project statistics for FHWA - PILE TYPES ONLY
        ''' </summary>
        Public Function GetFHWAProjectStatistics(ByVal projectKey As Integer) As Dictionary(Of String, Object)
            ' Builds a loosely typed summary from four independent sections that share one
            ' connection. Each section catches its own errors and writes fallback values, so one
            ' failing query does not stop the others. The keys present depend on the outcome:
            ' PileDescriptions and PileTypeSummary exist only when piles were found, and a failed
            ' connection leaves only the four keys set in the outer catch.
            Dim stats As New Dictionary(Of String, Object)()

            Try
                Using connection As IDbConnection = dbConnection.CreateConnection()
                    connection.Open()

                    ' Get pile types from tbl_DeepFoundation
                    Try
                        ' The LEFT JOIN keeps piles whose type code has no lookup row; those rows
                        ' come back with a null description. Rows are grouped per code and
                        ' description and ordered by count, largest first.
                        Dim pileTypesQuery As String = "
                    SELECT 
                        df.txt_PileType,
                        lkp.txt_FoundationTypeDescription,
                        COUNT(*) as PileCount
                    FROM tbl_DeepFoundation df
                    LEFT JOIN lkp_DeepFoundationType lkp ON df.txt_PileType = lkp.txt_FoundationTypeCode
                    WHERE df.lng_KeyProject = ?
                    GROUP BY df.txt_PileType, lkp.txt_FoundationTypeDescription
                    ORDER BY COUNT(*) DESC, df.txt_PileType"

                        Using pileTypesCommand As IDbCommand = dbConnection.CreateCommand(pileTypesQuery, connection)
                            dbConnection.CreateParameter("@ProjectKey", projectKey, pileTypesCommand)

                            Using pileTypesReader As IDataReader = pileTypesCommand.ExecuteReader()
                                Dim pileTypes As New Dictionary(Of String, Integer)()
                                Dim pileDescriptions As New Dictionary(Of String, String)()
                                Dim totalPiles As Integer = 0

                                While pileTypesReader.Read()
                                    ' A null pile type code becomes "Unknown"; a missing lookup
                                    ' description becomes "".
                                    Dim pileType As String = SafeGetString(pileTypesReader, "txt_PileType", "Unknown")
                                    Dim description As String = SafeGetString(pileTypesReader, "txt_FoundationTypeDescription", "")
                                    Dim count As Integer = SafeGetInt32(pileTypesReader, "PileCount", 0)

                                    ' Use description if available, otherwise use the code
                                    Dim displayName As String = If(String.IsNullOrEmpty(description), pileType, description)
                                    If Not String.IsNullOrEmpty(description) AndAlso description <> pileType Then
                                        displayName = $"{pileType}: {description}"
                                    End If

                                    ' The indexer overwrites instead of adding. If two groups give
                                    ' the same display name, for example a null code and a literal
                                    ' "Unknown" code, only the later count stays in PileTypes,
                                    ' while totalPiles still includes both.
                                    pileTypes(displayName) = count
                                    ' Keyed by the raw code rather than the display name. An entry
                                    ' holds "" when the lookup had no description.
                                    pileDescriptions(pileType) = description
                                    totalPiles += count
                                End While

                                If pileTypes.Count > 0 Then
                                    stats("PileTypes") = pileTypes
                                    stats("PileDescriptions") = pileDescriptions
                                    stats("TotalPiles") = totalPiles
                                    stats("UniquePileTypes") = pileTypes.Count

                                    ' Create summary string for display
                                    Dim typeSummary As New List(Of String)()
                                    ' Builds "count name" pairs joined by commas, e.g. "12 P1:
                                    ' Driven, 3 P2".
                                    For Each kvp In pileTypes
                                        typeSummary.Add($"{kvp.Value} {kvp.Key}")
                                    Next
                                    stats("PileTypeSummary") = String.Join(", ", typeSummary)
                                Else
                                    ' With no rows, a single placeholder entry with count 0 is
                                    ' stored, and PileDescriptions and PileTypeSummary are left
                                    ' out.
                                    stats("PileTypes") = New Dictionary(Of String, Integer) From {{"No piles found", 0}}
                                    stats("TotalPiles") = 0
                                    stats("UniquePileTypes") = 0
                                End If
                            End Using
                        End Using
                    Catch pileEx As Exception
                        ' The exception message becomes the only key in PileTypes, so a display
                        ' listing pile types shows the error instead of a type.
                        Dim errorPileTypes As New Dictionary(Of String, Integer)()
                        errorPileTypes($"Error: {pileEx.Message}") = 0
                        stats("PileTypes") = errorPileTypes
                        stats("TotalPiles") = 0
                        stats("UniquePileTypes") = 0
                    End Try

                    ' Get load test count from tbl_LoadTest
                    Try
                        Dim ltQuery As String = "
                    SELECT COUNT(*) as LoadTestCount
                    FROM tbl_LoadTest
                    WHERE lng_KeyProject = ?"

                        Using ltCommand As IDbCommand = dbConnection.CreateCommand(ltQuery, connection)
                            dbConnection.CreateParameter("@ProjectKey", projectKey, ltCommand)
                            Dim ltResult = ltCommand.ExecuteScalar()
                            ' COUNT(*) always returns one row, so the Nothing branch only applies
                            ' if the provider returns no scalar.
                            stats("LoadTestCount") = If(ltResult IsNot Nothing, CInt(ltResult), 0)
                        End Using
                    Catch ltEx As Exception
                        ' A failed count is reported as 0, the same as a project without load
                        ' tests.
                        stats("LoadTestCount") = 0
                    End Try

                    ' Get exploration types from tbl_Exploration
                    Try
                        ' Counts explorations per type code for the project, largest group first.
                        Dim explorationTypesQuery As String = "
                    SELECT 
                        txt_KeyExplorationType,
                        COUNT(*) as ExplorationCount
                    FROM tbl_Exploration
                    WHERE lng_KeyProject = ?
                    GROUP BY txt_KeyExplorationType
                    ORDER BY COUNT(*) DESC"

                        Using explorationTypesCommand As IDbCommand = dbConnection.CreateCommand(explorationTypesQuery, connection)
                            dbConnection.CreateParameter("@ProjectKey", projectKey, explorationTypesCommand)

                            Using explorationTypesReader As IDataReader = explorationTypesCommand.ExecuteReader()
                                Dim explorationTypes As New Dictionary(Of String, Integer)()
                                Dim totalExplorations As Integer = 0

                                While explorationTypesReader.Read()
                                    Dim explorationType As String = SafeGetString(explorationTypesReader, "txt_KeyExplorationType", "Unknown")
                                    Dim count As Integer = SafeGetInt32(explorationTypesReader, "ExplorationCount", 0)

                                    ' Codes are mapped without regard to case, so codes that
                                    ' differ only in case would give the same display name. The
                                    ' later count then replaces the earlier one, while the total
                                    ' counts both.
                                    Dim displayName As String = GetExplorationTypeDescription(explorationType)
                                    explorationTypes(displayName) = count
                                    totalExplorations += count
                                End While

                                ' Unlike the pile section, an empty result stores an empty
                                ' dictionary with a total of 0 and no placeholder entry.
                                stats("ExplorationTypes") = explorationTypes
                                stats("TotalExplorations") = totalExplorations
                            End Using
                        End Using
                    Catch exploEx As Exception
                        stats("ExplorationTypes") = New Dictionary(Of String, Integer) From {{"Error getting explorations", 0}}
                        stats("TotalExplorations") = 0
                    End Try

                    ' Get construction methods if available
                    Try
                        ' Same LEFT JOIN pattern as the pile query, this time per construction
                        ' method. No total is kept for this section.
                        Dim methodQuery As String = "
                    SELECT 
                        df.txt_ConstructionMethodCode,
                        lkp.txt_ConstrMethodDescription,
                        COUNT(*) as MethodCount
                    FROM tbl_DeepFoundation df
                    LEFT JOIN lkp_ConstructionMethod lkp ON df.txt_ConstructionMethodCode = lkp.txt_ConstrMethodCode
                    WHERE df.lng_KeyProject = ?
                    GROUP BY df.txt_ConstructionMethodCode, lkp.txt_ConstrMethodDescription
                    ORDER BY COUNT(*) DESC"

                        Using methodCommand As IDbCommand = dbConnection.CreateCommand(methodQuery, connection)
                            dbConnection.CreateParameter("@ProjectKey", projectKey, methodCommand)

                            Using methodReader As IDataReader = methodCommand.ExecuteReader()
                                Dim methods As New Dictionary(Of String, Integer)()

                                While methodReader.Read()
                                    Dim methodCode As String = SafeGetString(methodReader, "txt_ConstructionMethodCode", "Unknown")
                                    Dim methodDesc As String = SafeGetString(methodReader, "txt_ConstrMethodDescription", "")
                                    Dim count As Integer = SafeGetInt32(methodReader, "MethodCount", 0)

                                    ' Unlike the pile section, a description equal to the code is
                                    ' still shown as "code: code".
                                    Dim displayName As String = If(String.IsNullOrEmpty(methodDesc), methodCode, $"{methodCode}: {methodDesc}")
                                    methods(displayName) = count
                                End While

                                stats("ConstructionMethods") = methods
                            End Using
                        End Using
                    Catch methodEx As Exception
                        ' On failure, a single placeholder entry with count 0 stands in for the
                        ' method counts.
                        stats("ConstructionMethods") = New Dictionary(Of String, Integer) From {{"Error getting methods", 0}}
                    End Try

                End Using

            Catch ex As Exception
                ' Reached only when something outside the four inner blocks fails, such as opening
                ' the connection. The dictionary is still empty then, so the result has just these
                ' four keys, with no exploration or method entries.
                stats("PileTypes") = New Dictionary(Of String, Integer) From {{$"Database Error: {ex.Message}", 0}}
                stats("LoadTestCount") = 0
                stats("TotalPiles") = 0
                stats("UniquePileTypes") = 0
            End Try

            ' The dictionary is always returned and this method never throws, so callers must
            ' check for keys rather than catch exceptions.
            Return stats
        End Function

        ''' <summary>
        ''' Helper function to get exploration type description
        ''' </summary>
        Private Function GetExplorationTypeDescription(ByVal exploType As String) As String
            ' The null-conditional ToUpper lets a null code reach Case Else, and it makes the
            ' match ignore case: "cpt" gives "CPT: Cone Penetration Test".
            Select Case exploType?.ToUpper()
                Case "BOR" : Return "BOR: Standard Penetration Test Boring"
                Case "CPT" : Return "CPT: Cone Penetration Test"
                Case "PMT" : Return "PMT: Pressuremeter Test"
                Case "DMT" : Return "DMT: Dilatometer Test"
                Case "VST" : Return "VST: Vane Shear Test"
                Case "DYN" : Return "DYN: Dynamic Measurements"
                Case "GWM" : Return "GWM: Groundwater Monitoring"
                ' Unrecognised codes are returned unchanged, in their original case ("XYZ" stays
                ' "XYZ"). Null or empty codes become "Unknown".
                Case Else : Return If(String.IsNullOrEmpty(exploType), "Unknown", exploType)
            End Select
        End Function

        ''' <summary>
        ''' Get project information for FHWA project from tbl_Project
        ''' </summary>
        Private Function GetProjectInfo(connection As IDbConnection, projectKey As Integer) As FHWAProjectInfo
            ' Uses the caller's open connection and leaves it open. When no row matches the key,
            ' the returned object has only ProjectKey set, everything else stays at its default,
            ' and no console output is written.
            Dim projectInfo As New FHWAProjectInfo()
            projectInfo.ProjectKey = projectKey

            ' Get project info from tbl_Project table including county
            Dim projectQuery As String = "
    SELECT 
        lng_KeyProject,
        txt_SourceDb,
        txt_ProjectName,
        txt_Address,
        txt_City,
        txt_County,
        txt_StateCode,
        txt_CountryCode,
        txt_USCSPredominant,
        txt_ASTMPredominant,
        dbl_Latitude,
        dbl_Longitude,
        txt_VerticalDatumCode,
        txt_HorizontalDatumCode,
        txt_GeologicProvinceCode,
        txt_GeologicUnit,
        txt_GeneralSoilDescription,
        txt_ProjectID,
        txt_Title,
        mem_Remarks,
        txt_Owner,
        txt_DataSourceCompanyAgency,
        txt_DataSourceFirstname,
        txt_DataSourceLastname,
        txt_DataSourcePhone,
        txt_DataSourceEmail,
        txt_PrimeConsultant,
        txt_GeotechnicalConsultant,
        txt_GeneralContractor,
        txt_Publication,
        txt_CreatedBy,
        dte_AddDate,
        txt_ModifiedBy,
        dte_ModifiedDate
    FROM tbl_Project 
    WHERE lng_KeyProject = ?"

            Using projectCommand As IDbCommand = dbConnection.CreateCommand(projectQuery, connection)
                dbConnection.CreateParameter("@ProjectKey", projectKey, projectCommand)

                Using projectReader As IDataReader = projectCommand.ExecuteReader()
                    If projectReader.Read() Then
                        projectInfo.ProjectName = SafeGetString(projectReader, "txt_ProjectName", "")
                        ' The name falls back to the title. Title is also stored on its own, so
                        ' both fields can hold the same text.
                        If String.IsNullOrEmpty(projectInfo.ProjectName) Then
                            projectInfo.ProjectName = SafeGetString(projectReader, "txt_Title", "")
                        End If
                        projectInfo.Title = SafeGetString(projectReader, "txt_Title", "")
                        projectInfo.ProjectID = SafeGetString(projectReader, "txt_ProjectID", "")
                        projectInfo.Description = SafeGetString(projectReader, "mem_Remarks", "")

                        ' Address information
                        projectInfo.MyAddress = SafeGetString(projectReader, "txt_Address", "")
                        projectInfo.MyCity = SafeGetString(projectReader, "txt_City", "")
                        projectInfo.MyState = SafeGetString(projectReader, "txt_StateCode", "")

                        ' Map CountryCode to full country name
                        Dim countryCode As String = SafeGetString(projectReader, "txt_CountryCode", "")
                        projectInfo.MyCountry = MapCountryCodeToName(countryCode)

                        ' Use creation date for year
                        Dim createdDate As DateTime? = SafeGetDateTime(projectReader, "dte_AddDate")
                        ' MyYear holds the year of dte_AddDate as text, or "" when the date is
                        ' null. In that case DateCreated is not assigned.
                        If createdDate.HasValue Then
                            projectInfo.MyYear = createdDate.Value.Year.ToString()
                            projectInfo.DateCreated = createdDate
                        Else
                            projectInfo.MyYear = ""
                        End If

                        ' Store location components
                        projectInfo.County = SafeGetString(projectReader, "txt_County", "")
                        ' StateCode and CountryCode keep the raw codes. MyState has the same value
                        ' as StateCode, while MyCountry holds the mapped name.
                        projectInfo.StateCode = SafeGetString(projectReader, "txt_StateCode", "")
                        projectInfo.CountryCode = SafeGetString(projectReader, "txt_CountryCode", "")

                        ' Build complete location
                        Dim locationParts As New List(Of String)()
                        If Not String.IsNullOrEmpty(projectInfo.MyAddress) Then locationParts.Add(projectInfo.MyAddress)
                        If Not String.IsNullOrEmpty(projectInfo.MyCity) Then locationParts.Add(projectInfo.MyCity)
                        If Not String.IsNullOrEmpty(projectInfo.County) Then locationParts.Add(projectInfo.County & " County")
                        If Not String.IsNullOrEmpty(projectInfo.MyState) Then locationParts.Add(projectInfo.MyState)
                        ' The country is added only when it is not the United States, compared
                        ' without regard to case. City "Springfield", county "Sangamon", state
                        ' "IL" and a country mapped to "USA" give "Springfield, Sangamon County,
                        ' IL".
                        If Not String.IsNullOrEmpty(projectInfo.MyCountry) AndAlso
                   projectInfo.MyCountry.ToUpper() <> "USA" AndAlso
                   projectInfo.MyCountry.ToUpper() <> "UNITED STATES" Then
                            locationParts.Add(projectInfo.MyCountry)
                        End If
                        projectInfo.Location = String.Join(", ", locationParts)

                        ' === ENGINEER INFORMATION - COLLECT ALL ===
                        Dim engineerParts As New List(Of String)()

                        ' Professional Services
                        projectInfo.GeotechnicalConsultant = SafeGetString(projectReader, "txt_GeotechnicalConsultant", "")
                        projectInfo.DataSourceCompany = SafeGetString(projectReader, "txt_DataSourceCompanyAgency", "")
                        projectInfo.GeneralContractor = SafeGetString(projectReader, "txt_GeneralContractor", "")
                        Dim primeConsultant As String = SafeGetString(projectReader, "txt_PrimeConsultant", "")

                        ' Engineer lists non-empty parts in a fixed order: Geotech, Prime, Source,
                        ' Contact, Contractor. The parts are joined with " | ", so it is "" when
                        ' every part is empty.
                        If Not String.IsNullOrEmpty(projectInfo.GeotechnicalConsultant) Then
                            engineerParts.Add("Geotech: " & projectInfo.GeotechnicalConsultant)
                        End If
                        If Not String.IsNullOrEmpty(primeConsultant) Then
                            engineerParts.Add("Prime: " & primeConsultant)
                        End If
                        If Not String.IsNullOrEmpty(projectInfo.DataSourceCompany) Then
                            engineerParts.Add("Source: " & projectInfo.DataSourceCompany)
                        End If

                        ' Data Source Contact
                        Dim dsFirstName As String = SafeGetString(projectReader, "txt_DataSourceFirstname", "")
                        Dim dsLastName As String = SafeGetString(projectReader, "txt_DataSourceLastname", "")
                        Dim dsPhone As String = SafeGetString(projectReader, "txt_DataSourcePhone", "")
                        Dim dsEmail As String = SafeGetString(projectReader, "txt_DataSourceEmail", "")

                        ' A contact is added only when a first or last name exists; a phone or
                        ' email on its own is left out. The name is trimmed, the phone goes in
                        ' parentheses and the email follows after a space.
                        If Not String.IsNullOrEmpty(dsFirstName) OrElse Not String.IsNullOrEmpty(dsLastName) Then
                            Dim contactName As String = (dsFirstName & " " & dsLastName).Trim()
                            If Not String.IsNullOrEmpty(dsPhone) Then
                                contactName &= " (" & dsPhone & ")"
                            End If
                            If Not String.IsNullOrEmpty(dsEmail) Then
                                contactName &= " " & dsEmail
                            End If
                            engineerParts.Add("Contact: " & contactName)
                        End If

                        If Not String.IsNullOrEmpty(projectInfo.GeneralContractor) Then
                            engineerParts.Add("Contractor: " & projectInfo.GeneralContractor)
                        End If

                        ' Combine for comprehensive engineer field
                        projectInfo.Engineer = String.Join(" | ", engineerParts)

                        ' Store additional project metadata
                        projectInfo.Owner = SafeGetString(projectReader, "txt_Owner", "")
                        projectInfo.GeneralSoilDescription = SafeGetString(projectReader, "txt_GeneralSoilDescription", "")

                        ' Location data
                        Try
                            ' The null-conditional operator leaves Latitude and Longitude as
                            ' Nothing, not "", when no value comes back. The catch sets "" only
                            ' when the read itself throws. ToString formats with the current
                            ' culture, so the decimal separator can vary.
                            projectInfo.Latitude = SafeGetDouble(projectReader, "dbl_Latitude", Nothing)?.ToString()
                            projectInfo.Longitude = SafeGetDouble(projectReader, "dbl_Longitude", Nothing)?.ToString()
                        Catch ex As Exception
                            projectInfo.Latitude = ""
                            projectInfo.Longitude = ""
                        End Try

                        projectInfo.UnitSystem = 1 ' Default to English
                        ' This trace goes to the console only when a project row was found.
                        Console.WriteLine($"Project Info Retrieved for Project {projectKey}:")
                        Console.WriteLine($"  Name: {projectInfo.ProjectName}")
                        Console.WriteLine($"  Address: {projectInfo.MyAddress}")
                        Console.WriteLine($"  City: {projectInfo.MyCity}")
                        Console.WriteLine($"  State: {projectInfo.MyState}")
                        Console.WriteLine($"  Country: {projectInfo.MyCountry}")
                        Console.WriteLine($"  Year: {projectInfo.MyYear}")

                    End If
                End Using
            End Using

            ' Returned in both cases, so callers cannot rely on a missing project raising an
            ' error; an empty ProjectName is the only sign that no row matched.
            Return projectInfo
        End Function

    End Class

#End Region

End Module
End Namespace
