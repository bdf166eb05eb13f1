' Reads one project's geotechnical records through parameterised queries and turns each row into
' an object: soil layers, borings and foundation-to-exploration assignments. GetBorings calls
' GetBoringFinalDepth once per boring, on the same connection, while its own reader is still open.
' Every column value passes through the Safe* readers, which turn nulls, missing columns and read
' errors into defaults. Commands and parameters come from the dbConnection helper, so parameters
' must be added in the same order as the ? marks appear in the SQL. UniversalDatabaseConnection
' picks OleDb or SqlClient from the connection string, and HPPileConverter maps metric HP section
' names to imperial ones.
Imports HelixPile.MOD_LoadTest
Imports RenveVoLandXML
Imports Elegant.Ui
Imports Microsoft.Office.Interop
Imports RenveVo
Imports DevExpress.Data.Helpers

Partial Module MOD_ImportFHWAdatabase
    Partial Public Class FHWADataRetriever

        ' =====================================================================================
        ' EXPLORATION POINT LOADING FUNCTIONALITY
        ' =====================================================================================
        Private Function GetExplorationSoilLayers(connection As IDbConnection, projectKey As Integer) As List(Of FHWAExplorationSoilLayer)
            ' Collects one layer object per returned row; a project with no soil layers gives an
            ' empty list, not Nothing.
            Dim layers As New List(Of FHWAExplorationSoilLayer)()

            ' Rows are grouped by exploration name and then sorted by bottom depth ascending, so
            ' each exploration's layers come out top to bottom and each row's depth marks the
            ' bottom of that layer.
            Dim sql As String = "
SELECT 
    lng_KeyProject,
    txt_KeyExplorationName,
    dbl_KeyDepthToBottom,
    txt_USCSCode,
    txt_ASTMCode,
    txt_PrimarySoilDescriptionCode,
    txt_SecondarySoilDescriptionCode,
    txt_PlasticityDescriptionCode,
    txt_LayerDescription,
    txt_GeologicUnit,
    dbl_BlowCountInterpreted,
    dbl_BlowIncrement,
    dbl_CohesionInterpreted,
    dbl_FrictionAngleInterpreted,
    dbl_CptqcInterpreted,
    dbl_CptfsInterpreted,
    dbl_UnitWeightInterpreted,
    dbl_ShearVelocityInterpreted,
    dbl_YoungsModulusInterpreted,
    dbl_ShearModulusInterpreted,
    dbl_KoInterpreted,
    dbl_OCRInterpreted,
    dbl_WaterContentInterpreted,
    dbl_LLInterpreted,
    dbl_PLInterpreted,
    dbl_PIInterpreted,
    dbl_RQDInterpreted
FROM tbl_ExplorationSoilLayerBoring 
WHERE lng_KeyProject = ?
ORDER BY txt_KeyExplorationName, dbl_KeyDepthToBottom"

            Using cmd As IDbCommand = dbConnection.CreateCommand(sql, connection)
                ' The project key fills the single ? mark by position, so the parameter name does
                ' not choose which mark it fills.
                dbConnection.CreateParameter("@ProjectKey", projectKey, cmd)

                Using reader As IDataReader = cmd.ExecuteReader()
                    ' There is no Try here, so a failed query or read escapes to the caller, and
                    ' the Using blocks still close the reader and command.
                    While reader.Read()
                        Dim layer As New FHWAExplorationSoilLayer()

                        ' Basic identification
                        layer.ProjectKey = SafeGetInt32(reader, "lng_KeyProject")
                        layer.ExplorationName = SafeGetString(reader, "txt_KeyExplorationName")
                        ' DepthToBottom falls back to 0 when the column is null, while every other
                        ' numeric property below stays Nothing.
                        layer.DepthToBottom = SafeGetDouble(reader, "dbl_KeyDepthToBottom", 0)

                        ' Classification
                        layer.USCSCode = SafeGetString(reader, "txt_USCSCode")
                        layer.ASTMCode = SafeGetString(reader, "txt_ASTMCode")
                        layer.PrimarySoilDescriptionCode = SafeGetString(reader, "txt_PrimarySoilDescriptionCode")
                        layer.SecondarySoilDescriptionCode = SafeGetString(reader, "txt_SecondarySoilDescriptionCode")
                        layer.PlasticityDescriptionCode = SafeGetString(reader, "txt_PlasticityDescriptionCode")
                        layer.LayerDescription = SafeGetString(reader, "txt_LayerDescription")

                        ' Geology
                        layer.GeologicUnit = SafeGetString(reader, "txt_GeologicUnit")

                        ' Interpreted properties
                        Dim blowCount As Double? = SafeGetDouble(reader, "dbl_BlowCountInterpreted")
                        ' CInt rounds to the nearest integer with ties going to even, so 12.6
                        ' becomes 13 and 12.5 becomes 12; a null blow count stays null.
                        layer.BlowCountInterpreted = If(blowCount.HasValue, CInt(blowCount.Value), CType(Nothing, Integer?))
                        layer.BlowIncrement = SafeGetDouble(reader, "dbl_BlowIncrement")
                        layer.CohesionInterpreted = SafeGetDouble(reader, "dbl_CohesionInterpreted")
                        layer.FrictionAngleInterpreted = SafeGetDouble(reader, "dbl_FrictionAngleInterpreted")
                        layer.CptqcInterpreted = SafeGetDouble(reader, "dbl_CptqcInterpreted")
                        layer.CptfsInterpreted = SafeGetDouble(reader, "dbl_CptfsInterpreted")
                        layer.UnitWeightInterpreted = SafeGetDouble(reader, "dbl_UnitWeightInterpreted")
                        layer.ShearVelocityInterpreted = SafeGetDouble(reader, "dbl_ShearVelocityInterpreted")
                        layer.YoungsModulusInterpreted = SafeGetDouble(reader, "dbl_YoungsModulusInterpreted")
                        layer.ShearModulusInterpreted = SafeGetDouble(reader, "dbl_ShearModulusInterpreted")
                        layer.KoInterpreted = SafeGetDouble(reader, "dbl_KoInterpreted")
                        layer.OCRInterpreted = SafeGetDouble(reader, "dbl_OCRInterpreted")
                        layer.WaterContentInterpreted = SafeGetDouble(reader, "dbl_WaterContentInterpreted")
                        layer.LLInterpreted = SafeGetDouble(reader, "dbl_LLInterpreted")
                        layer.PLInterpreted = SafeGetDouble(reader, "dbl_PLInterpreted")
                        layer.PIInterpreted = SafeGetDouble(reader, "dbl_PIInterpreted")
                        layer.RQDInterpreted = SafeGetDouble(reader, "dbl_RQDInterpreted")

                        layers.Add(layer)
                    End While
                End Using
            End Using

            Return layers
        End Function

        Private Function GetBorings(connection As IDbConnection, projectKey As Integer) As List(Of FHWABoring)
            ' Borings are numbered by their position in this list, so a boring's key depends on
            ' the query order below.
            Dim borings As New List(Of FHWABoring)()

            ' Sorting by exploration name fixes the order, so the sequence keys follow the names
            ' alphabetically within the project.
            Dim sql As String = "
SELECT 
    lng_KeyProject,
    txt_KeyExplorationName,
    txt_KeyExplorationType,
    dte_ExplorationDate,
    dbl_GroundElevation,
    dbl_Easting,
    dbl_Northing,
    dbl_Latitude,
    dbl_Longitude,
    dbl_DepthToWaterStatic,
    txt_USCSCodePredominant,
    txt_ASTMCodePredominant,
    mem_Remarks
FROM tbl_Exploration
WHERE lng_KeyProject = ?
ORDER BY txt_KeyExplorationName"

            Using cmd As IDbCommand = dbConnection.CreateCommand(sql, connection)
                dbConnection.CreateParameter("@ProjectKey", projectKey, cmd)

                Using reader As IDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim boring As New FHWABoring()

                        ' Basic identification
                        boring.BoringKey = borings.Count + 1  ' Use sequence number within the project as unique ID
                        ' The BoringKey set just above is Count + 1, taken before Add, so keys run
                        ' 1, 2, 3 and are unique only inside the list returned by this call.
                        boring.ProjectKey = SafeGetInt32(reader, "lng_KeyProject")
                        boring.BoringName = SafeGetString(reader, "txt_KeyExplorationName")

                        ' Location data
                        boring.Easting = SafeGetDouble(reader, "dbl_Easting")
                        boring.Northing = SafeGetDouble(reader, "dbl_Northing")
                        ' A null elevation or coordinate stays Nothing, because SafeGetDouble's
                        ' default is Nothing.
                        boring.GroundElevation = SafeGetDouble(reader, "dbl_GroundElevation")

                        ' Water level
                        boring.WaterLevel = SafeGetDouble(reader, "dbl_DepthToWaterStatic")

                        ' Calculate FinalDepth from boring data
                        boring.FinalDepth = GetBoringFinalDepth(connection, projectKey, boring.BoringName)

                        ' FinalDepth has already run a second query on this connection for this
                        ' boring name; it is Nothing when that boring has no depth rows or the
                        ' query failed.
                        borings.Add(boring)
                    End While
                End Using
            End Using

            Return borings
        End Function

        ' =====================================================================================
        ' EXPLORATION ASSIGNMENT FUNCTIONALITY - Enhanced to handle manual assignments
        ' =====================================================================================

        Public Function GetFHWAExplorationAssignments(connection As IDbConnection, projectKey As Integer, foundationKey As Integer) As List(Of FHWAExplorationAssignment)
            ' Rows read before an exception are kept, so a failure part-way through returns a
            ' partial list, or an empty one.
            Dim assignments As New List(Of FHWAExplorationAssignment)()

            ' Query to get exploration assignments for foundation
            ' The table tbl_DeepFoundationDistToExploration stores distance assignments
            ' Case 1: Automatic assignment - has positive distance
            ' Case 2: Manual assignment - has no positive distance
            Dim assignmentSql As String = "
        SELECT 
            dfe.txt_KeyExplorationName,
            dfe.dbl_DistanceToExploration,
            e.txt_KeyExplorationType
        FROM tbl_DeepFoundationDistToExploration dfe
        LEFT JOIN tbl_Exploration e ON dfe.txt_KeyExplorationName = e.txt_KeyExplorationName 
            AND dfe.lng_KeyProject = e.lng_KeyProject
        WHERE dfe.lng_KeyProject = ? 
        AND dfe.lng_KeyDeepFoundation = ?
        ORDER BY dfe.dbl_DistanceToExploration ASC, dfe.txt_KeyExplorationName"

            ' Unlike the other loaders, this one catches every exception so that a single
            ' foundation's failure does not stop the caller.
            Try
                Using cmd As IDbCommand = dbConnection.CreateCommand(assignmentSql, connection)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, cmd)
                    dbConnection.CreateParameter("@FoundationKey", foundationKey, cmd)

                    Using reader As IDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            Dim assignment As New FHWAExplorationAssignment()
                            ' The exploration name defaults to an empty string when it is null.
                            assignment.ExplorationName = SafeGetString(reader, "txt_KeyExplorationName", "")
                            ' The type defaults to "BOR" when the LEFT JOIN finds no matching
                            ' exploration row, or when the stored type is null.
                            assignment.ExplorationType = SafeGetString(reader, "txt_KeyExplorationType", "BOR")

                            ' Handle distance from DB (in meters, convert to km for HelixPile)
                            Dim dist As Double? = SafeGetDouble(reader, "dbl_DistanceToExploration", Nothing)

                            ' Case 1: Automatic assignment - positive distance found in database
                            ' Case 2: Manual assignment - no positive distance in database
                            If dist.HasValue AndAlso dist.Value > 0 Then
                                ' Database has distance in meters - convert to km for HelixPile
                                assignment.Distance = dist.Value / 1000.0
                                ' For example, a stored 250 becomes 0.25.
                                assignment.IsManualAssignment = False  ' Case 1: Automatic assignment with positive distance
                            Else
                                ' Missing or zero distance in DB indicates manual assignment
                                assignment.Distance = Nothing
                                ' A distance that is null, zero or negative is treated the same
                                ' way: no distance and a manual flag.
                                assignment.IsManualAssignment = True  ' Case 2: Manual assignment
                            End If

                            assignments.Add(assignment)
                        End While
                    End Using
                End Using

            Catch ex As Exception
                ' The error only goes to the console and is not rethrown, so the caller cannot
                ' tell a failed read from a foundation with no assignments.
                Console.WriteLine($"Error getting exploration assignments for foundation {foundationKey}: {ex.Message}")
            End Try

            Return assignments
        End Function

        ''' <summary>
        ''' Builds the key as a code, an underscore, then at most 20 characters of the description.
        ''' For example, USCS "CL" with "silty clay with sand and gravel" gives
        ''' "CL_silty_clay_with_sand".
        ''' </summary>
        Private Function CreateSoilKeyFromExplorationLayer(explorationLayer As FHWAExplorationSoilLayer) As String
            ' Create a unique soil key from exploration layer properties
            ' Priority: USCS Code, ASTM Code, Layer Description

            Dim soilKey As String = ""

            ' A code made only of spaces passes this test but trims to "", so the ASTM code is not
            ' tried and the key starts from the description.
            If Not String.IsNullOrEmpty(explorationLayer.USCSCode) Then
                soilKey = explorationLayer.USCSCode.Trim()
            ElseIf Not String.IsNullOrEmpty(explorationLayer.ASTMCode) Then
                soilKey = explorationLayer.ASTMCode.Trim()
            End If

            ' Add description if available
            If Not String.IsNullOrEmpty(explorationLayer.LayerDescription) Then
                If Not String.IsNullOrEmpty(soilKey) Then
                    ' The underscore is added only when a code was found, so a key built from the
                    ' description alone has no leading separator.
                    soilKey += "_"
                End If
                ' Only space characters are replaced; tabs and other whitespace are kept.
                Dim description As String = explorationLayer.LayerDescription.Trim().Replace(" ", "_")
                ' Math.Min keeps Substring in range for descriptions shorter than 20 characters.
                soilKey += description.Substring(0, Math.Min(20, description.Length))
            End If

            If String.IsNullOrEmpty(soilKey) Then
                ' A layer with no codes and no description gets this same fallback key, so such
                ' layers cannot be told apart by key.
                soilKey = "UNKNOWN"
            End If

            Return soilKey
        End Function

        ' Get boring final depth from boring data
        Private Function GetBoringFinalDepth(connection As IDbConnection, projectKey As Integer, explorationName As String) As Double?
            ' Any query or conversion error is swallowed, and the result is Nothing.
            Try
                ' Get the maximum depth from tbl_ExplorationBoring for this boring
                Dim sql As String = "
SELECT MAX(dbl_KeyDepth) as MaxDepth
FROM tbl_ExplorationBoring
WHERE lng_KeyProject = ? AND txt_KeyExplorationName = ?"

                Using cmd As IDbCommand = dbConnection.CreateCommand(sql, connection)
                    dbConnection.CreateParameter("@ProjectKey", projectKey, cmd)
                    dbConnection.CreateParameter("@ExplorationName", explorationName, cmd)

                    Dim result As Object = cmd.ExecuteScalar()
                    ' MAX over no matching rows returns a database null rather than no result, so
                    ' both checks are needed before CDbl.
                    If result IsNot Nothing AndAlso Not IsDBNull(result) Then
                        Return CDbl(result)
                    End If
                End Using
            Catch ex As Exception
                ' If error occurs, return Nothing
                Return Nothing
            End Try

            Return Nothing
        End Function

        ' Safe reading methods for database values
        Private Function SafeGetString(reader As IDataReader, columnName As String, Optional defaultValue As String = "") As String
            ' Returns the default when the column is null, when GetOrdinal cannot find the column
            ' name, or when GetString rejects the column's type.
            Try
                Dim ordinal As Integer = reader.GetOrdinal(columnName)
                If reader.IsDBNull(ordinal) Then
                    Return defaultValue
                Else
                    Return reader.GetString(ordinal)
                End If
            Catch
                Return defaultValue
            End Try
        End Function

        ''' <summary>
        ''' Any failure, including a column whose type GetInt32 will not read, quietly becomes 0
        ''' unless a different default is given.
        ''' </summary>
        Private Function SafeGetInt32(reader As IDataReader, columnName As String, Optional defaultValue As Integer = 0) As Integer
            Try
                Dim ordinal As Integer = reader.GetOrdinal(columnName)
                If reader.IsDBNull(ordinal) Then
                    Return defaultValue
                Else
                    Return reader.GetInt32(ordinal)
                End If
            Catch
                Return defaultValue
            End Try
        End Function

        ''' <summary>
        ''' Works like SafeGetInt32 but returns Nothing instead of a default, so a real 0 can be
        ''' told apart from a missing value.
        ''' </summary>
        Private Function SafeGetInt32Nullable(reader As IDataReader, columnName As String) As Integer?
            Try
                Dim ordinal As Integer = reader.GetOrdinal(columnName)
                If reader.IsDBNull(ordinal) Then
                    Return Nothing
                Else
                    Return reader.GetInt32(ordinal)
                End If
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The default is Nothing, so callers get null for missing data unless they pass a default;
        ''' the layer depth above passes 0.
        ''' </summary>
        Private Function SafeGetDouble(reader As IDataReader, columnName As String, Optional defaultValue As Double? = Nothing) As Double?
            Try
                Dim ordinal As Integer = reader.GetOrdinal(columnName)
                If reader.IsDBNull(ordinal) Then
                    Return defaultValue
                Else
                    Return reader.GetDouble(ordinal)
                End If
            Catch
                Return defaultValue
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing for a null value, a missing column or a value the reader cannot return
        ''' as a DateTime.
        ''' </summary>
        Private Function SafeGetDateTime(reader As IDataReader, columnName As String) As DateTime?
            Try
                Dim ordinal As Integer = reader.GetOrdinal(columnName)
                If reader.IsDBNull(ordinal) Then
                    Return Nothing
                Else
                    Return reader.GetDateTime(ordinal)
                End If
            Catch
                Return Nothing
            End Try
        End Function

        Private Function GetSoilTypeFromSBT(sbtCode As Double?) As String
            ' Convert Soil Behavior Type (SBT) code to readable soil type
            If Not sbtCode.HasValue Then Return "Unknown"

            ' CInt rounds before the match, so 5.6 counts as code 6, "Clean sand"; anything that
            ' rounds outside 1 to 9 gives "Unknown".
            Select Case CInt(sbtCode.Value)
                Case 1
                    Return "Sensitive fine grained"
                Case 2
                    Return "Organic material"
                Case 3
                    Return "Clay"
                Case 4
                    Return "Silt mixtures"
                Case 5
                    Return "Sand mixtures"
                Case 6
                    Return "Clean sand"
                Case 7
                    Return "Gravelly sand"
                Case 8
                    Return "Very stiff sand"
                Case 9
                    Return "Very stiff fine grained"
                Case Else
                    Return "Unknown"
            End Select
        End Function

        ''' <summary>
        ''' Each member has an explicit number, so its integer value stays fixed even if the members
        ''' are reordered.
        ''' </summary>
        Public Enum StatnamicAnalysisPreference
            Conservative = 1
            Standard = 2
            Middendorp = 3
            MaximumCapacity = 4
            DataAvailability = 5
        End Enum

    End Class

    ''' <summary>
    ''' Universal database connection helper for Access and SQL Server compatibility
    ''' </summary>
    Public Class UniversalDatabaseConnection
        Private connectionString As String
        Private isAccessDatabase As Boolean

        Public Sub New(connString As String)
            connectionString = connString
            ' The test ignores case and looks for a Provider keyword, which OleDb connection
            ' strings carry. Every other string is treated as SQL Server.
            isAccessDatabase = connString.ToLower().Contains("provider=")
        End Sub

        Public Function CreateConnection() As IDbConnection
            If isAccessDatabase Then
                ' The connection object passed later to CreateCommand must match this choice, or
                ' the CType cast there fails.
                Return New OleDb.OleDbConnection(connectionString)
            Else
                Return New SqlClient.SqlConnection(connectionString)
            End If
        End Function

        Public Function CreateCommand(sql As String, connection As IDbConnection) As IDbCommand
            If isAccessDatabase Then
                Return New OleDb.OleDbCommand(sql, CType(connection, OleDb.OleDbConnection))
            Else
                ' SqlClient does not accept positional ? marks, so they are rewritten to @p0, @p1
                ' and so on before the command is built.
                Return New SqlClient.SqlCommand(ToNamedPlaceholders(sql), CType(connection, SqlClient.SqlConnection))
            End If
        End Function

        Public Function CreateParameter(name As String, value As Object, command As IDbCommand) As IDataParameter
            If isAccessDatabase Then
                Dim param As New OleDb.OleDbParameter(name, value)
                command.Parameters.Add(param)
                Return param
            Else
                ' The name argument is ignored for SQL Server. The parameter is named @p plus the
                ' number already added, so the first is @p0, which matches the first ? rewritten
                ' by ToNamedPlaceholders.
                Dim param As New SqlClient.SqlParameter("@p" & command.Parameters.Count, value)
                CType(command, SqlClient.SqlCommand).Parameters.Add(param)
                Return param
            End If
        End Function

        Private Shared Function ToNamedPlaceholders(sql As String) As String
            ' Positional ? placeholders become @p0, @p1, ... in order of appearance.
            Dim sb As New System.Text.StringBuilder()
            Dim index As Integer = 0
            For Each c As Char In sql
                If c = "?"c Then
                    sb.Append("@p").Append(index)
                    index += 1
                Else
                    sb.Append(c)
                End If
            Next
            Return sb.ToString()
        End Function
    End Class

    ' Helper class for converting metric HP pile names to imperial
    Public Class HPPileConverter
        ''' <summary>
        ''' Keys are stored in upper case with no spaces, matching the form ConvertToImperial
        ''' produces before its lookup.
        ''' </summary>
        Private Shared pileNameMap As New Dictionary(Of String, String) From {
            {"HP200X54", "HP8X36"},
            {"HP250X63", "HP10X42"},
            {"HP250X85", "HP10X57"},
            {"HP310X79", "HP12X53"},
            {"HP310X94", "HP12X63"},
            {"HP310X110", "HP12X74"},
            {"HP310X125", "HP12X84"},
            {"HP310X132", "HP12X89"},
            {"HP310X152", "HP12X102"},
            {"HP310X174", "HP12X117"},
            {"HP360X109", "HP14X73"},
            {"HP360X132", "HP14X89"},
            {"HP360X152", "HP14X102"},
            {"HP360X174", "HP14X117"},
            {"HP410X131", "HP16X88"},
            {"HP410X150", "HP16X101"},
            {"HP410X180", "HP16X121"},
            {"HP410X210", "HP16X141"},
            {"HP410X241", "HP16X162"},
            {"HP410X272", "HP16X183"},
            {"HP460X201", "HP18X135"},
            {"HP460X234", "HP18X157"},
            {"HP460X269", "HP18X181"},
            {"HP460X304", "HP18X204"}
        }

        Public Shared Function ConvertToImperial(metricName As String) As String
            Try
                ' Normalize the input name: remove spaces and convert to uppercase
                Dim normalized As String = metricName.Trim().ToUpper()

                ' Remove common variations of spacing
                normalized = normalized.Replace(" ", "")

                ' Check if we have a match
                If pileNameMap.ContainsKey(normalized) Then
                    ' For example, " hp 310x79 " is trimmed and upper-cased, then has its spaces
                    ' removed, giving "HP310X79", which maps to "HP12X53".
                    Return pileNameMap(normalized)
                End If

                ' If no match, return nothing (let warning be shown in calling code)
                Return Nothing
            Catch ex As Exception
                ' A null name throws on Trim inside the Try, so it also ends up here and returns
                ' Nothing.
                Return Nothing
            End Try
        End Function

        Public Shared Function GetAvailableMetricNames() As List(Of String)
            ' Each call builds a new list, so changing the returned list does not change the map.
            Return pileNameMap.Keys.ToList()
        End Function

        Public Shared Function GetAvailableImperialNames() As List(Of String)
            Return pileNameMap.Values.ToList()
        End Function
    End Class

End Module
