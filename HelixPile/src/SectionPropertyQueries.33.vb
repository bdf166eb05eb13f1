' Reads pile load-test data from a database through a shared `_database` helper and maps the rows
' into `LoadTest` and `LoadTestRecord` objects. `GetLoadTests` fetches the test headers for a
' batch of piles over a caller's open connection, then fills each test's steps from
' `GetLoadTestSteps`, which picks the load and displacement columns by test type.
' `GetLoadTestDataPoints` opens its own connection, looks up the stored type name and routes it to
' a Statnamic, Osterberg or static reader. The two classifier functions decide that route, checked
' in that order.
Partial Module SectionPropertyQueries

    Partial Public Class ProjectRepository

        ''' <summary>
        ''' Gets all load tests for specified boreholes
        ''' </summary>
        Private Function GetLoadTests(conn As IDbConnection, boreholes As List(Of PileRecord)) As List(Of LoadTest)
            Dim loadTests As New List(Of LoadTest)

            ' An empty input returns at once, before `boreholes(0)` is indexed and before an empty
            ' `IN ()` list could be built.
            If boreholes.Count = 0 Then
                Return loadTests
            End If

            Dim projectId = boreholes(0).SectionCount
            ' Each pile number becomes literal text in the `IN` clause, not a parameter; for
            ' example, piles 3 and 7 give "3,7".
            Dim boreholeIds = String.Join(",", boreholes.Select(Function(b) b.PileNumber.ToString()))

            Dim sql = $"
                SELECT 
                    TestID, BoreholeID, C_TestD, C_TestType, 
                    ZeroLoad, ZeroDisp, BoreholeNumber, Contractor
                FROM LoadTest 
                WHERE BoreholeID IN ({boreholeIds})"

            Using cmd = _database.CreateCommand(sql, conn)
                _database.CreateParameter("@projectId", projectId, cmd)

                Using reader = cmd.ExecuteReader()
                    While reader.Read()

                        ' Columns map onto fields whose names differ: BoreholeID goes to
                        ' `CycleCount`, BoreholeNumber to `Operator`, ZeroLoad to `MaxLoad` and
                        ' ZeroDisp to `HoldTime`, each with its own fallback default.
                        Dim test As New LoadTest With {
                            .TestNumber = SafeGetInt32(reader, "TestID", 0),
                            .CycleCount = SafeGetInt32(reader, "BoreholeID", 0),
                            .TestDate = SafeGetDateTime(reader, "C_TestD"),
                            .TestType = SafeGetString(reader, "C_TestType", ""),
                            .[Operator] = SafeGetString(reader, "BoreholeNumber", ""),
                            .MaxLoad = SafeGetDouble(reader, "ZeroLoad", Nothing),
                            .HoldTime = SafeGetDouble(reader, "ZeroDisp", Nothing),
                            .Weather = SafeGetString(reader, "Weather", ""),
                            .Contractor = SafeGetString(reader, "Contractor", "")
                        }

                        loadTests.Add(test)
                    End While
                End Using
            End Using

            ' Get load test steps
            For Each test In loadTests
                ' Steps are loaded only after the header reader is disposed, with one query per
                ' test, and the test type chooses the step columns.
                test.Steps = GetLoadTestSteps(conn, test.TestNumber, test.TestType)
            Next

            Return loadTests
        End Function

        ''' <summary>
        ''' Returns the first matching C_TestType as text, or an empty string when no row matches or
        ''' any error occurs; errors are written to the console.
        ''' </summary>
        Private Function GetLoadTestType(conn As IDbConnection, projectId As Integer, borehole As Integer, reference As Integer) As String
            Try
                Dim sql = "
                    SELECT C_TestType
                    FROM LoadTest 
                    WHERE Projekt_ID = @projectId AND BoreholeID = @borehole AND Reference = @reference
                "

                Using cmd = _database.CreateCommand(sql, conn)
                    _database.CreateParameter("@projectId", projectId, cmd)
                    _database.CreateParameter("@borehole", borehole, cmd)
                    _database.CreateParameter("@reference", reference, cmd)

                    Dim result = cmd.ExecuteScalar()

                    ' `ExecuteScalar` gives `Nothing` when no row matches, which maps to an empty
                    ' string here.
                    Return If(result IsNot Nothing, result.ToString(), "")
                End Using

            Catch ex As Exception
                Console.WriteLine($"Error getting Load Test Type: {ex.Message}")

                Return ""
            End Try
        End Function

        ''' <summary>
        ''' A null or empty name counts as Statnamic, so untyped tests take the Statnamic path.
        ''' Matching ignores case through `ToUpper`, and kentledge names also match; for example,
        ''' "Kentledge Static" becomes "KENTLEDGE STATIC", which contains KENTLEDGE and returns
        ''' True.
        ''' </summary>
        Private Function IsStatnamicTest(typeName As String) As Boolean

            If String.IsNullOrEmpty(typeName) Then

                Return True ' Default to Statnamic
            End If


            Dim typeUpper = typeName.ToUpper()

            Return typeUpper = "STATNAMIC" OrElse
                typeUpper.Contains("STATNAMIC") OrElse
                typeUpper = "KENTLEDGE" OrElse
                typeUpper.Contains("KENTLEDGE")


        End Function

        ''' <summary>
        ''' This also returns True for an empty name, but the dispatcher checks `IsStatnamicTest`
        ''' first, so empty names never reach this branch. It accepts both the OSTERBERG and
        ''' OSTERBURG spellings and several semi-static variants.
        ''' </summary>
        Private Function IsOsterbergTest(typeName As String) As Boolean


            If String.IsNullOrEmpty(typeName) Then
                Return True
            End If

            Dim typeUpper = typeName.ToUpper()
            Return typeUpper = "OSTERBERG" OrElse
                typeUpper.Contains("OSTERBERG") OrElse
                typeUpper.Contains("OSTERBURG") OrElse
                typeUpper = "SEMISTATIC" OrElse
                typeUpper.Contains("SEMI-STATIC") OrElse
                typeUpper = "SEMI STATIC" OrElse
                typeUpper.Contains("SEMISTATIC")


        End Function

        ''' <summary>
        ''' Gets load test step data points with validation
        ''' </summary>
        Private Function GetLoadTestSteps(conn As IDbConnection, loadTestId As Integer, testType As String) As List(Of LoadTestRecord)
            Dim steps As New List(Of LoadTestRecord)

            ' Determine field names based on test type
            Dim loadField = "A_Load"
            ' These defaults apply to every test type that contains neither Osterberg spelling.
            Dim dispField = "B_mm"
            Dim termField = "TerminalRead"

            If testType IsNot Nothing Then
                ' Only the two Osterberg spellings switch columns here; the semi-static names that
                ' `IsOsterbergTest` accepts keep the default columns.
                If testType.ToUpper().Contains("OSTERBERG") OrElse testType.ToUpper().Contains("OSTERBURG") Then

                    loadField = "C_Osterberg_Load"
                    dispField = "D_mm_JackSG"
                    termField = "TerminalRead"
                End If
            End If


            ' Placeholder order is `{0}` displacement, `{1}` terminal and `{2}` load. For an
            ' Osterberg test this yields "C_Osterberg_Load AS StepLoad" and "D_mm_JackSG AS
            ' Displacement".
            Dim sql = String.Format("
    SELECT 
        LStep, {2} AS StepLoad, {0} AS Displacement, {1} AS TerminalReading 
    FROM LoadTestStep 
    WHERE TestID = @loadTestId 
", dispField, termField, loadField)
            ' Any exception is swallowed, and the caller gets whatever steps were read before the
            ' failure, possibly none.
            Try
                Using cmd = _database.CreateCommand(sql, conn)
                    _database.CreateParameter("@loadTestId", loadTestId, cmd)
                    Using reader = cmd.ExecuteReader()
                        While reader.Read()
                            ' Load and Displacement fall back to 0.0 and are unwrapped with
                            ' `.Value`, while Time stays nullable when the terminal reading is
                            ' absent.
                            Dim loadTestStep As New LoadTestRecord() With {
                                .StepNumber = SafeGetInt32(reader, "LStep", 0),
                                .Load = SafeGetDouble(reader, "StepLoad", 0.0).Value,
                                .Displacement = SafeGetDouble(reader, "Displacement", 0.0).Value,
                                .Time = SafeGetDouble(reader, "TerminalReading", Nothing)
                            }

                            steps.Add(loadTestStep)
                        End While
                    End Using
                End Using
            Catch ex As Exception

            End Try


            Return steps
        End Function

        ''' <summary>
        ''' Gets load test data points for visualization and analysis
        ''' </summary>
        ''' <param name="projectId">Project ID</param>
        ''' <param name="borehole">Borehole ID</param>
        Public Function GetLoadTestDataPoints(projectId As Integer,
                                            borehole As Integer, referenceID As Integer) As List(Of LoadTestRecord)
            Dim dataPoints As New List(Of LoadTestRecord)
            Try
                Using conn = _database.CreateConnection()
                    ' The connection is opened here and disposed at the end of the `Using` block;
                    ' the Statnamic branch is called without it.
                    conn.Open()

                    Dim loadTestType = GetLoadTestType(conn, referenceID, projectId, borehole)
                    ' Order matters: an empty or unknown type is caught here as Statnamic before
                    ' the Osterberg check, so static data is read only for names that neither
                    ' classifier accepts.
                    If IsStatnamicTest(loadTestType) Then
                        ' The Statnamic reader is asked for cleaned data with the Auto analysis
                        ' preference.
                        dataPoints = GetStatnamicLoadTestDataCleaned(projectId, borehole, referenceID, True, StatnamicAnalysisPreference.Auto)

                    ElseIf IsOsterbergTest(loadTestType) Then
                        dataPoints = GetOsterbergLoadTestData(conn, referenceID, projectId, borehole)
                    Else
                        dataPoints = GetStaticLoadTestData(conn, referenceID, projectId, borehole)
                    End If

                End Using
            Catch ex As Exception
                ' On failure the error is logged and the list is returned as it stood, empty
                ' unless a branch had already assigned it.
                Console.WriteLine($"Error getting load test data points: {ex.Message}")
            End Try

            Return dataPoints
        End Function

    End Class

End Module
