' Reads a comma-delimited text file whose tables each start with a "TABLE" marker line, turns
' those tables into a DingoFile of typed records, and loads the result into a project model.
' ImportDingoFile records the line index of every marker, cuts the lines between one marker and
' the next into slices, parses each slice with ParseTable, and then hands each known table key to
' its Extract function. ImportDingoFileToDeepFND and its Excel counterpart first reset the
' module-level load test arrays and the non-helical sections, then fill project info, locations,
' load tests, borings, SPT data, triaxial tests and piles in a fixed order. ImportDingoLoadTests
' splits static load rows into compression and lateral groups and stores one LoadTest per pile and
' test number in the MOD_LoadTest arrays.
Imports System.IO

Partial Module MOD_ImportDingo
    ''' <summary>
    ''' Returns the stored value when the key is present and defaultValue otherwise, so callers can
    ''' ask for tables the file may lack; a Nothing dictionary throws, and a Nothing key throws from
    ''' Dictionary.TryGetValue.
    ''' </summary>
    Function GetValueOrDefault(Of TKey, TValue)(dict As Dictionary(Of TKey, TValue), key As TKey, Optional defaultValue As TValue = Nothing) As TValue
        If dict Is Nothing Then Throw New ArgumentNullException(NameOf(dict))
        Dim value As TValue = Nothing
        If dict.TryGetValue(key, value) Then
            Return value
        Else
            Return defaultValue
        End If
    End Function

    Partial Public Class DingoImporter

        ''' <summary>
        ''' Maps the four-letter table codes to readable descriptions; it is filled only in the
        ''' constructor below.
        ''' </summary>
        Private ReadOnly tableDefinitions As Dictionary(Of String, String)

        Public Sub New()
            tableDefinitions = New Dictionary(Of String, String) From {
                {"PROJ", "Project information"},
                {"LOCA", "Location information"},
                {"GEOL", "Geology information"},
                {"LLPL", "Atterberg Limits"},
                {"ISPT", "Standard Penetration Test data"},
                {"TRIG", "Triaxial test data (undrained shear strength)"},
                {"CULN", "Undrained shear strength design lines"},
                {"CONS", "Consolidation test data"},
                {"WSTG", "Water strike data"},
                {"PIEZ", "Piezometric head data"},
                {"PILE", "Pile details"},
                {"BORE", "Bored pile details"},
                {"DRIV", "Driven pile details"},
                {"PTST", "Pile test details"},
                {"PSLT", "Pile static load test results"},
                {"CTST", "Concrete test data"},
                {"CYCL", "Pile cyclic load test results"}
            }
        End Sub

        ''' <summary>
        ''' Builds a DingoFile from a text file; every table slice keeps its own marker line as its
        ''' first element, so ParseTable sees the header together with the rows that follow it.
        ''' </summary>
        Public Function ImportDingoFile(filePath As String) As DingoFile
            Dim dingoFile As New DingoFile()
            Dim tables As New Dictionary(Of String, DingoDataTable)()

            ' Read all lines from the file
            Dim allLines() As String = File.ReadAllText(filePath).Split({Environment.NewLine, vbCr, vbLf}, StringSplitOptions.None)
            ' Find all table indicators in the file
            Dim tableIndicators As New List(Of KeyValuePair(Of Integer, String))

            ' The split used StringSplitOptions.None, so blank lines stay in allLines and each
            ' index i matches a position in the split text.
            For i As Integer = 0 To allLines.Length - 1
                ' Only a line whose very first characters are the quoted word "TABLE" counts as a
                ' marker; the check is case-sensitive, and a leading space or an unquoted TABLE
                ' will not match.
                If allLines(i).StartsWith("""TABLE""") Then
                    ' The line is split on every comma, so a line such as "TABLE","PROJ" gives
                    ' parts(1) = "PROJ" with quotes, and the name comes out as PROJ; a comma
                    ' inside the quoted name would cut it short.
                    Dim parts() As String = allLines(i).Split(","c)
                    If parts.Length >= 2 Then
                        Dim tableName As String = parts(1).Replace("""", "").Trim()
                        tableIndicators.Add(New KeyValuePair(Of Integer, String)(i, tableName))
                    End If
                End If
            Next
            ' Process each table
            For i As Integer = 0 To tableIndicators.Count - 1
                Dim startLine As Integer = tableIndicators(i).Key
                Dim tableName As String = tableIndicators(i).Value
                Dim endLine As Integer

                ' Determine where this table ends (just before the next table starts, or end of file)
                If i < tableIndicators.Count - 1 Then
                    endLine = tableIndicators(i + 1).Key - 1
                Else
                    endLine = allLines.Length - 1
                End If

                ' Extract the lines for this table
                Dim tableLines(endLine - startLine) As String
                ' The array was declared with upper bound endLine - startLine, which gives endLine
                ' - startLine + 1 elements, exactly the number copied here.
                Array.Copy(allLines, startLine, tableLines, 0, endLine - startLine + 1)

                ' Parse this table
                Dim dataTable As DingoDataTable = ParseTable(tableLines, tableName)
                ' Dictionary.Add throws ArgumentException if the same table name appears on two
                ' markers, which stops the whole import.
                tables.Add(tableName, dataTable)
            Next

            ' Process the extracted tables into structured objects
            dingoFile.ProjectInfo = ExtractProjectInfo(GetValueOrDefault(tables, "PROJ"))
            dingoFile.Locations = ExtractLocations(GetValueOrDefault(tables, "LOCA"))
            dingoFile.GeologyLayers = ExtractGeology(GetValueOrDefault(tables, "GEOL"))
            dingoFile.Piezometric = ExtractPiezometricHead(GetValueOrDefault(tables, "PIEZ"))
            dingoFile.Parameters = ExtractParameters(GetValueOrDefault(tables, "PARA"))
            dingoFile.SPTResults = ExtractSPTData(GetValueOrDefault(tables, "ISPT"))
            dingoFile.AtterbergLimits = ExtractAtterbergLimits(GetValueOrDefault(tables, "LLPL"))
            dingoFile.TriaxialTests = ExtractTriaxialTests(GetValueOrDefault(tables, "TRIG"))
            dingoFile.Piles = ExtractPiles(GetValueOrDefault(tables, "PILE"))
            dingoFile.BoredPileDetails = ExtractBoredDetails(GetValueOrDefault(tables, "BORE"))
            dingoFile.DrivenPileDetails = ExtractDrivenDetails(GetValueOrDefault(tables, "DRIV"))
            dingoFile.PileTests = ExtractPileTests(GetValueOrDefault(tables, "PTST"))
            dingoFile.StaticLoadTests = ExtractStaticLoadTests(GetValueOrDefault(tables, "PSLT"))
            dingoFile.CyclicLoadTests = ExtractCyclicLoadTests(GetValueOrDefault(tables, "CYCL"))

            Return dingoFile
        End Function


        ''' <summary>
        ''' P3 is changed in place; the reset of load tests and sections comes before any import
        ''' step, so the data from an earlier project does not mix with the new file.
        ''' </summary>
        Public Sub ImportDingoFileToDeepFND(filePath As String, ByRef P3 As CountryLookup.ProjectModel)

            Dim DingoF As DingoFile = ImportDingoFile(filePath)

            If DingoF IsNot Nothing Then

                ' When the project does not use English units, ModifyUnitsNew runs on the existing
                ' design sections before any imported value is written into them.
                If P3.GeneralInfo.UnitSystem <> eUnitSystem.English Then
                    Call ModMain.ModifyUnitsNew(P3.GeneralInfo.UnitSystem - 1, 1, UnitConvert, True, P3.DesignSections, False)
                End If

                ' Clearing both arrays matters because ImportDingoLoadTests only redimensions them
                ' when it finds tests; with no compression or lateral tests, the matching array
                ' stays Nothing rather than keeping old records.
                MOD_LoadTest.LoadTestRecords = Nothing
                MOD_LoadTest.LoadTestRecordsLat = Nothing
                ModMain.NonHelicalSections.Clear()

                Call SetProjectInfoFromInfo(DingoF, P3.GeneralInfo)

                ' Shrinks the design section array to one element and keeps the first one, which
                ' then receives the same project info as GeneralInfo.
                ReDim Preserve P3.DesignSections(0)

                Call SetProjectInfoFromInfo(DingoF, P3.DesignSections(0).ProjectInfo)

                'limit importing to one project at a time 

                ImportLocationSiteToMapRef(DingoF, P3.MapRef, P3.GeneralInfo)
                ' The load tests are read from the parsed file and written to the MOD_LoadTest
                ' module arrays instead of P3.
                ImportDingoLoadTests(DingoF.StaticLoadTests, DingoF)
                ImportBoringsFromDingo(DingoF, P3)
                ImporSPTrecordsToDeepFND(DingoF, P3)


                ImportTriaxialTests(DingoF, P3)
                ImportPilesToDeepFND(DingoF, P3, -1)

            End If

        End Sub

        ''' <summary>
        ''' Does the same work as the text import, but reads through DingoExcelImporter and also
        ''' handles CPT data: it resets the CPT and SPT record lists, imports CPT records, and after
        ''' the piles are imported it builds soil logs at the CPT locations and adds design section
        ''' stages for the CPT methods.
        ''' </summary>
        Public Sub ImportDingoFileExcelToDeepFND(filePath As String, ByRef P3 As CountryLookup.ProjectModel)
            Dim dingoImport = New DingoExcelImporter
            Dim DingoF As DingoFile = dingoImport.ImportDingoFileExcel(filePath)
            If DingoF IsNot Nothing Then

                If P3.GeneralInfo.UnitSystem <> eUnitSystem.English Then
                    Call ModMain.ModifyUnitsNew(P3.GeneralInfo.UnitSystem - 1, 1, UnitConvert, True, P3.DesignSections, False)
                End If

                MOD_LoadTest.LoadTestRecords = Nothing
                MOD_LoadTest.LoadTestRecordsLat = Nothing
                ' New empty lists are assigned here so the CPT and SPT imports below append to a
                ' clean set instead of the project's earlier soundings and borings.
                P3.CptRecords = New List(Of CptAnalysis.CptSounding)
                P3.SptRecords = New List(Of SptAnalysis.BoringRecord)
                ModMain.NonHelicalSections.Clear()

                Call SetProjectInfoFromInfo(DingoF, P3.GeneralInfo)

                ReDim Preserve P3.DesignSections(0)

                Call SetProjectInfoFromInfo(DingoF, P3.DesignSections(0).ProjectInfo)

                'limit importing to one project at a time 

                ImportLocationSiteToMapRef(DingoF, P3.MapRef, P3.GeneralInfo)
                ImportDingoLoadTests(DingoF.StaticLoadTests, DingoF)
                ImportBoringsFromDingo(DingoF, P3)
                ImporSPTrecordsToDeepFND(DingoF, P3)
                ImportCPTrecordsToDeepFND(DingoF, P3)

                ImportTriaxialTests(DingoF, P3)
                ImportPilesToDeepFND(DingoF, P3, -1)
                HandleCPTlogSoilCreation(DingoF, P3, True) 'handle the setting of the eff thick to CPT loc
                'this could be handled within a separate routine 
                Call AddDesignSectionStagesForCPTmethods(P3)

            End If


        End Sub


        ''' <summary>
        ''' Runs a linear search and returns the first test whose TestId equals testId; a Nothing
        ''' list or an empty id gives Nothing at once.
        ''' </summary>
        Public Function GetTestById(tests As List(Of DingoPileTest), testId As String) As DingoPileTest
            If tests Is Nothing OrElse String.IsNullOrEmpty(testId) Then Return Nothing

            For Each test As DingoPileTest In tests
                If test.TestId = testId Then
                    Return test
                End If
            Next

            Return Nothing ' No test found with the given testId
        End Function

        ''' <summary>
        ''' Looks for an exact pile and test match first, then falls back to the first test with the
        ''' same id on any pile; for example, a request for pile P2, test 1 returns the P1, test 1
        ''' record when no P2 entry exists.
        ''' </summary>
        Private Function GetTestByPileAndId(tests As List(Of DingoPileTest), pileId As String, testId As String) As DingoPileTest
            If tests Is Nothing OrElse String.IsNullOrEmpty(testId) Then Return Nothing
            For Each test As DingoPileTest In tests
                If test IsNot Nothing AndAlso test.PileId = pileId AndAlso test.TestId = testId Then Return test
            Next
            Return GetTestById(tests, testId)
        End Function

        ''' <summary>
        ''' Sorts static load rows into compression and lateral groups, then builds one LoadTest for
        ''' each (pile, test) pair; a Nothing or empty list leaves both module arrays untouched.
        ''' </summary>
        Public Sub ImportDingoLoadTests(staticLoadTests As List(Of DingoStaticLoadTestResult), ByRef D As DingoFile)
            If staticLoadTests Is Nothing OrElse staticLoadTests.Count = 0 Then Exit Sub
            Dim compressionTestsByPile As New Dictionary(Of String, List(Of DingoStaticLoadTestResult))
            Dim lateralTestsByPile As New Dictionary(Of String, List(Of DingoStaticLoadTestResult))

            ' Step 1: Identify all pile tests and their test numbers

            Dim lateralKeyWords As List(Of String) = New List(Of String)
            ' The matching below uses StartsWith, which is case-sensitive, so these three
            ' spellings are the only ones detected; a remark such as "LATERAL TEST" is treated as
            ' compression.
            lateralKeyWords.Add("Lateral test")
            lateralKeyWords.Add("lateral test")
            lateralKeyWords.Add("Lateral Test")

            Dim lateralTestsIDs As New List(Of Tuple(Of String, String)) 'get the test IDs then filer out these tests 

            If D.PileTests IsNot Nothing Then
                For Each pT As DingoPileTest In D.PileTests
                    If pT IsNot Nothing AndAlso pT.Remarks IsNot Nothing Then
                        For Each lkey As String In lateralKeyWords
                            ' A lateral test is remembered as a pile and test pair, so the same
                            ' test number on another pile stays a compression test.
                            If pT.Remarks.StartsWith(lkey) Then
                                lateralTestsIDs.Add(New Tuple(Of String, String)(pT.PileId, pT.TestId))
                                Exit For ' No need to check rest of keywords
                            End If
                        Next
                    End If
                Next
            End If
            ' Rows without a PileId are skipped entirely and appear in neither group.
            For Each xst As DingoStaticLoadTestResult In staticLoadTests
                If Not String.IsNullOrEmpty(xst.PileId) Then
                    Dim isCompressionTestResult As Boolean = True
                    If lateralTestsIDs.Count > 0 Then
                        For Each lTests As Tuple(Of String, String) In lateralTestsIDs
                            ' A row counts as lateral only when both its PileId and its TestId
                            ' match one remembered pair.
                            If lTests.Item1 = xst.PileId AndAlso lTests.Item2 = xst.TestId Then
                                isCompressionTestResult = False
                                Exit For
                            End If
                        Next
                    End If
                    If isCompressionTestResult Then
                        If Not compressionTestsByPile.ContainsKey(xst.PileId) Then
                            compressionTestsByPile(xst.PileId) = New List(Of DingoStaticLoadTestResult)
                        End If
                        compressionTestsByPile(xst.PileId).Add(xst)
                    Else
                        If Not lateralTestsByPile.ContainsKey(xst.PileId) Then
                            lateralTestsByPile(xst.PileId) = New List(Of DingoStaticLoadTestResult)
                        End If
                        lateralTestsByPile(xst.PileId).Add(xst)
                    End If
                End If
            Next

            Dim cLoadTest As New List(Of MOD_LoadTest.LoadTest)
            ' Step 2: Create one load test per pile per test number
            For Each pileId As String In compressionTestsByPile.Keys
                Dim pileTests As List(Of DingoStaticLoadTestResult) = compressionTestsByPile(pileId)
                ' Group by test number
                Dim testsByNumber As New Dictionary(Of String, List(Of DingoStaticLoadTestResult))
                For Each xst As DingoStaticLoadTestResult In pileTests
                    ' Rows without a TestId are dropped here, so every group that reaches
                    ' ExtractPYDataFromDingoTests holds at least one row.
                    If Not String.IsNullOrEmpty(xst.TestId) Then
                        If Not testsByNumber.ContainsKey(xst.TestId) Then
                            testsByNumber(xst.TestId) = New List(Of DingoStaticLoadTestResult)
                        End If
                        testsByNumber(xst.TestId).Add(xst)
                    End If
                Next

                ' Create a separate load test for each test number
                For Each testId As String In testsByNumber.Keys
                    Dim testData As List(Of DingoStaticLoadTestResult) = testsByNumber(testId)
                    ' Create a new load test
                    Dim lT As New MOD_LoadTest.LoadTest
                    ' The name combines the two keys, for example "Pile P1 - Test 2".
                    lT.Name = $"Pile {pileId} - Test {testId}"
                    lT.PileID = pileId
                    ' This type is provisional; it is replaced at the end of the loop by either
                    ' the toe or the capacity type.
                    lT.LoadTestType = LoadTestClass.LoadTestType.VerticalTensionGround 'we will get this from the test info
                    lT.IsTensionTest = False
                    ' IsTensionTest was just set to False, so this branch always picks Butto here;
                    ' the real load type is assigned later from the displacement data.
                    If lT.IsTensionTest Then
                        lT.LoadType = LoadTestClass.LoadType.UpliftCreep
                    Else
                        lT.LoadType = LoadTestClass.LoadType.Butto
                    End If
                    lT.PY = ExtractPYDataFromDingoTests(testData)
                    cLoadTest.Add(lT)

                    ' The pile test record is looked up after lT has already been added to the
                    ' list, which works because lT is a reference and the type change below still
                    ' shows in the list.
                    Dim test As DingoPileTest = GetTestByPileAndId(D.PileTests, pileId, testId)
                    lT.LoadTestType = LoadTestClass.LoadTestType.VerticalCompressionToe
                    If test IsNot Nothing AndAlso test.LoadingType IsNot Nothing Then
                        ' ToLower makes the check case-insensitive, so a loading type such as
                        ' "Capacity" or "CAP" gives the capacity type, and any other value stays
                        ' toe.
                        If test.LoadingType.ToLower.StartsWith("cap") Then lT.LoadTestType = LoadTestClass.LoadTestType.VerticalCompressionCapacity
                    End If
                Next
            Next
            If cLoadTest.Count > 0 Then
                ' ReDim without Preserve replaces the array, so it holds only the tests from this
                ' file, in the order they were built, pile by pile.
                ReDim MOD_LoadTest.LoadTestRecords(cLoadTest.Count - 1)
                For i As Integer = 0 To cLoadTest.Count - 1
                    MOD_LoadTest.LoadTestRecords(i) = cLoadTest(i)
                    ' The load type is recomputed from the displacement data, and when that gives
                    ' UpliftCreep the test is also marked as a tension test.
                    MOD_LoadTest.LoadTestRecords(i).LoadType = MOD_LoadTest.LoadTestRecords(i).GetLoadTypeFromDisplacementSum
                    If MOD_LoadTest.LoadTestRecords(i).LoadType = LoadTestClass.LoadType.UpliftCreep Then MOD_LoadTest.LoadTestRecords(i).IsTensionTest = True
                Next
            End If


            Dim LatLoadTests As New List(Of MOD_LoadTest.LoadTest)
            ' Step 3: Create one lateral load test per pile per test number
            For Each pileId As String In lateralTestsByPile.Keys
                Dim pileTests As List(Of DingoStaticLoadTestResult) = lateralTestsByPile(pileId)
                ' Group by test number
                Dim testsByNumber As New Dictionary(Of String, List(Of DingoStaticLoadTestResult))
                For Each xst As DingoStaticLoadTestResult In pileTests
                    If Not String.IsNullOrEmpty(xst.TestId) Then
                        If Not testsByNumber.ContainsKey(xst.TestId) Then
                            testsByNumber(xst.TestId) = New List(Of DingoStaticLoadTestResult)
                        End If
                        testsByNumber(xst.TestId).Add(xst)
                    End If
                Next

                ' Create a separate load test for each test number
                For Each testId As String In testsByNumber.Keys
                    Dim testData As List(Of DingoStaticLoadTestResult) = testsByNumber(testId)
                    ' Create a new load test
                    Dim lT As New MOD_LoadTest.LoadTest
                    lT.Name = $"Pile {pileId} - Test {testId}"
                    lT.PileID = pileId
                    ' Lateral tests follow the same grouping and naming as compression tests, but
                    ' they skip the load type step and are flagged as lateral.
                    lT.IsLateralLoadTest = True
                    lT.LoadTestType = LoadTestClass.LoadTestType.VerticalTensionGround 'we will get this from the test info
                    lT.IsTensionTest = False
                    lT.PY = ExtractPYDataFromDingoTests(testData)
                    LatLoadTests.Add(lT)
                    Dim test As DingoPileTest = GetTestByPileAndId(D.PileTests, pileId, testId)
                    lT.LoadTestType = LoadTestClass.LoadTestType.VerticalCompressionToe
                    If test IsNot Nothing AndAlso test.LoadingType IsNot Nothing Then
                        If test.LoadingType.ToLower.StartsWith("cap") Then lT.LoadTestType = LoadTestClass.LoadTestType.VerticalCompressionCapacity
                    End If
                Next
            Next
            If LatLoadTests.Count > 0 Then
                ReDim MOD_LoadTest.LoadTestRecordsLat(LatLoadTests.Count - 1)
                For i As Integer = 0 To LatLoadTests.Count - 1
                    MOD_LoadTest.LoadTestRecordsLat(i) = LatLoadTests(i)
                    ' The flag is set a second time as the records are copied, so every entry in
                    ' LoadTestRecordsLat is marked lateral.
                    MOD_LoadTest.LoadTestRecordsLat(i).IsLateralLoadTest = True
                Next
            End If
        End Sub

        ''' <summary>
        ''' Turns rows into a load-settlement curve in the order they were given; each call receives
        ''' a non-empty list, so P(0) exists when it is checked below.
        ''' </summary>
        Private Function ExtractPYDataFromDingoTests(testResults As List(Of DingoStaticLoadTestResult)) As PYresponse
            Dim x As New PYresponse

            Dim sortedData = testResults
            ReDim x.P(sortedData.Count - 1)
            ReDim x.y(sortedData.Count - 1)
            For i As Integer = 0 To sortedData.Count - 1
                ' Loads are stored as absolute values and missing ones as 0, so a load of -150
                ' becomes 150 and uplift and compression rows give positive P.
                If sortedData(i).Load.HasValue Then x.P(i) = Math.Abs(sortedData(i).Load.Value) Else x.P(i) = 0
                ' Settlement is divided by 10, so a reading of 25 becomes 2.5; a missing
                ' settlement becomes 0.
                If sortedData(i).Settlement.HasValue Then x.y(i) = sortedData(i).Settlement.Value / 10 Else x.y(i) = 0
            Next

            ' When the curve does not start at zero load, Array_InsertPoint is called with 0, 0 on
            ' both P and y alike, so both arrays get the same change and stay the same length.
            If x.P(0) <> 0 Then
                Array_InsertPoint(x.P, 0, 0)
                Array_InsertPoint(x.y, 0, 0)
            End If

            x.Name = "Load-Settlement Data"

            Return x
        End Function
    End Class

End Module
