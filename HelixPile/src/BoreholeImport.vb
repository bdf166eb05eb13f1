Partial Friend Module BoreholeImport
    ''' <summary>
    ''' Safely gets a value from a Dictionary, with a default value
    ''' </summary>
    Public Function GetValueOrDefault(Of TKey, TValue)(
    dict As Dictionary(Of TKey, TValue),
    key As TKey,
    Optional defaultValue As TValue = Nothing) As TValue
        ' A Nothing dictionary is rejected with an exception, whereas a missing key returns
        ' defaultValue, which is Nothing unless given. ImportDingoFile relies on this, so an
        ' absent table reaches its extractor as Nothing.
        If dict Is Nothing Then
            Throw New ArgumentNullException(NameOf(dict))
        End If

        Dim value As TValue = Nothing
        If dict.TryGetValue(key, value) Then
            Return value
        End If

        Return defaultValue
    End Function
    Partial Public Class BoreholeRowExtractor
        ' Unit system of the project read in SI (metres), the one the imported values are in.
        Private Enum enumUnitSystem
            ''' <summary>
            ''' Compared against UI.GeneralInfo.UnitSystem. Any other value makes the import convert
            ''' the model's units first.
            ''' </summary>
            Metric = 2
        End Enum
        ''' <summary>
        ''' Maps section names to labels. Every entry maps a name to itself except Client, which
        ''' maps to Location. Lookups use the default string comparer, which is case-sensitive.
        ''' </summary>
        Private ReadOnly _labelTranslations As New Dictionary(Of String, String) From {
                {"Borings", "Borings"},
                {"Client", "Location"},
                {"GeneralNotesInTable", "GeneralNotesInTable"},
                {"Geology", "Geology"},
                {"RockClass", "RockClass"},
                {"TestType", "TestType"},
                {"WaterStrata", "WaterStrata"},
                {"AtterbergLimits", "AtterbergLimits"},
                {"Remarks", "Remarks"},
                {"PointLoad", "PointLoad"},
                {"StaticLoad", "StaticLoad"},
                {"MaterialList", "MaterialList"},
                {"BearingStrata", "BearingStrata"},
                {"DynaticTesting", "DynaticTesting"},
                {"Parameters", "Parameters"},
                {"BoredPiles", "BoredPiles"},
                {"PilesBored", "PilesBored"},
                {"Driving", "Driving"}
                                           }
        ''' <summary>
        ''' Reads the whole file, cuts it into lines, finds each table by its indicator line and
        ''' parses it with ParseTable into a dictionary keyed by table name. Each known table is
        ''' then handed to its extractor. Tables are fetched by fixed names, so a table under any
        ''' other name is parsed but not used, and a missing one arrives at its extractor as
        ''' Nothing. The result is a new ProjectData2, not Nothing.
        ''' </summary>
        Public Function ImportDingoFile(filePath As String) As ProjectData2

            Dim imortInfo As New ProjectData2()
            Dim data As New Dictionary(Of String, BoringTable)

            ' Read the file content
            Dim content As String = System.IO.File.ReadAllText(filePath)

            ' Split into sections at line breaks and paragraph tags
            Dim sections() As String = content.Split(New String() {Environment.NewLine,
                                                          "<p>",
                                                          "</p>"},
                                             StringSplitOptions.None)

            ' Detect tables based on indicator lines (like 'Field Text Type')

            Dim tableStartIndices As New List(Of KeyValuePair(Of Integer, String))

            ' StringSplitOptions.None keeps empty pieces, so blank lines and adjacent tags give
            ' empty entries that count as lines of the current table. Only the Environment.NewLine
            ' sequence splits lines; a break of another form stays inside one entry.
            For i = 0 To sections.Length - 1
                If sections(i).StartsWith("Field Text Type") Then
                    ' Extract the name after 'Field Text Type' up to ':'
                    Dim nameLine As String = sections(i)
                    ' Example: "Field Text Type: Geology" splits into "Field Text Type" and "
                    ' Geology", giving the name "Geology". A name containing a further colon is
                    ' cut at that colon. An indicator line with no colon at all does not start a
                    ' table.
                    Dim parts() As String = nameLine.Split(New Char() {":"c})
                    If parts.Length >= 2 Then
                        Dim tableName As String = parts(1).Replace("Field Text Type", "").Trim()
                        tableStartIndices.Add(New KeyValuePair(Of Integer, String)(i, tableName))
                    End If
                End If
            Next

            ' Now, process each table based on the identified starting indices
            For i = 0 To tableStartIndices.Count - 1
                Dim startIndex As Integer = tableStartIndices(i).Key
                Dim tableName As String = tableStartIndices(i).Value

                Dim endIndex As Integer

                ' Determine the end index based on the next table's start
                If i < tableStartIndices.Count - 1 Then
                    endIndex = tableStartIndices(i + 1).Key - 1
                Else
                    endIndex = sections.Length - 1
                End If

                ' Extract the table lines
                Dim tableLines((endIndex - startIndex)) As String
                ' VB array bounds are inclusive, so tableLines has endIndex - startIndex + 1
                ' slots, exactly the count copied. The indicator line itself is the first element
                ' handed to ParseTable. Two tables with the same name make data.Add throw an
                ' ArgumentException.
                Array.Copy(sections, startIndex, tableLines, 0, endIndex - startIndex + 1)

                ' Parse the table
                Dim table As BoringTable = ParseTable(tableLines, tableName)


                ' Store in dictionary
                data.Add(tableName, table)
            Next

            ' Continue with project info extraction and other parsing tasks
            imortInfo.ProjectInfo = ExtractProjectInfo(GetValueOrDefault(data, "Borings"))

            ' Table names and result properties do not line up by name: Client feeds Samples,
            ' PointLoad feeds DepthRecords, Remarks feeds TriaxialTests and StaticLoad feeds
            ' DensityTests. Changing a key here changes which table each extractor reads.
            imortInfo.Samples = ExtractLocations(
            GetValueOrDefault(data, "Client"))

            imortInfo.StrengthPoints = ExtractGeology(
            GetValueOrDefault(data, "Geology"))

            imortInfo.PressureRecords = ExtractPiezometricHead(
            GetValueOrDefault(data, "WaterStrata"))

            imortInfo.ValueRanges = ExtractParameters(
            GetValueOrDefault(data, "Parameters"))

            imortInfo.DepthRecords = ExtractSPTData(
            GetValueOrDefault(data, "PointLoad"))

            imortInfo.LayerProperties = ExtractAtterbergLimits(
            GetValueOrDefault(data, "AtterbergLimits"))

            imortInfo.TriaxialTests = ExtractTriaxialTests(
            GetValueOrDefault(data, "Remarks"))

            imortInfo.ShearBoxTests = ExtractPiles(
            GetValueOrDefault(data, "MaterialList"))

            imortInfo.PermeabilityTests = ExtractBoredDetails(
            GetValueOrDefault(data, "BoredPiles"))

            imortInfo.CompactionTests = ExtractDrivenDetails(
            GetValueOrDefault(data, "Driving"))

            imortInfo.CbrTests = ExtractPileTests(
            GetValueOrDefault(data, "DynaticTesting"))

            imortInfo.DensityTests = ExtractStaticLoadTests(
            GetValueOrDefault(data, "StaticLoad"))


            imortInfo.AtterbergTests = ExtractCyclicLoadTests(
            GetValueOrDefault(data, "PilesBored"))


            ' Return the populated structure
            Return imortInfo

        End Function
        ''' <summary>
        ''' Runs the text import and writes the result into the project model in a fixed order.
        ''' Units are handled first, then old load tests and NonHelicalSections are cleared. Project
        ''' info goes into GeneralInfo and the first design section, followed by location, load
        ''' tests, borings, SPT records, triaxial tests and piles. SPT averaging is assigned to the
        ''' soils last, after all of these.
        ''' </summary>
        Public Sub ImportDingoFileToDeepFND(filePath As String, ByRef UI As CountryLookup.ProjectModel)
            Dim imortInfo As ProjectData2 = ImportDingoFile(filePath)
            If imortInfo IsNot Nothing Then
                ' When the project unit system is anything but Metric (2), the existing model is
                ' run through ModifyUnitsNew before any imported value is written. The first
                ' argument is the unit system value minus one, so a value of 1 passes 0.
                If UI.GeneralInfo.UnitSystem <> enumUnitSystem.Metric Then
                    UnitConversions.ModifyUnitsNew(UI.GeneralInfo.UnitSystem - 1, 1, UnitConversions.MaterialTable, False, UI.DesignSections, False)
                End If
                ' Earlier load tests are discarded here. They stay Nothing when the file yields no
                ' compression or tension groups, because ImportDingoLoadTests assigns these arrays
                ' only when it has results.
                UI.LoadTestRecords = Nothing
                UI.SecondaryLoadTests = Nothing
                CountryLookup.NonHelicalSections.Clear()

                SetProjectInfoFromInfo(imortInfo, UI.GeneralInfo)

                ' ReDim Preserve shrinks DesignSections to one element, keeping the first section
                ' and dropping the rest, so the project info below lands on the only remaining
                ' section.
                ReDim Preserve UI.DesignSections(0)

                SetProjectInfoFromInfo(imortInfo, UI.DesignSections(0).ProjectInfo)

                ImportLocationSiteToMapRef(imortInfo, UI.MapRef, UI.GeneralInfo)
                ' Load tests come from DensityTests, which holds the StaticLoad table. CbrTests is
                ' read inside for tension classification and test type.
                ImportDingoLoadTests(imortInfo.DensityTests, imortInfo, UI)

                ImportBoringsFromDingo(imortInfo, UI)
                ImporSPTrecordsToDeepFND(imortInfo, UI)

                ImportTriaxialTests(imortInfo, UI)
                ImportPilesToDeepFND(imortInfo, UI)
                SptAnalysis.SoilSptAveraging.AssignSPTaveragesToSoil(UI, UI.Sleeves)

            End If

        End Sub

        ''' <summary>
        ''' Same sequence as ImportDingoFileToDeepFND but fed by the Excel importer. It also resets
        ''' the CPT and SPT lists and imports CPT records. After the piles, it builds soils from the
        ''' CPT log, adds design-section stages, writes detailed soil descriptions and brightens
        ''' dark soil colours, all before SPT averaging.
        ''' </summary>
        Public Sub ImportDingoFileExcelToDeepFND(filePath As String, ByRef UI As CountryLookup.ProjectModel)
            Dim imortInfo As ProjectData2 = New DingoExcelImporter().ImportDingoFileExcel(filePath)
            If imortInfo IsNot Nothing Then
                If UI.GeneralInfo.UnitSystem <> enumUnitSystem.Metric Then
                    UnitConversions.ModifyUnitsNew(UI.GeneralInfo.UnitSystem - 1, 1, UnitConversions.MaterialTable, False, UI.DesignSections, False)
                End If
                UI.LoadTestRecords = Nothing
                UI.SecondaryLoadTests = Nothing
                ' CPT and SPT lists are replaced with empty ones, so records left from the model's
                ' earlier content are not mixed with the imported ones.
                UI.CptRecords = New List(Of CptAnalysis.CptSounding)
                UI.SptRecords = New List(Of SptAnalysis.BoringRecord)
                CountryLookup.NonHelicalSections.Clear()

                SetProjectInfoFromInfo(imortInfo, UI.GeneralInfo)

                ReDim Preserve UI.DesignSections(0)

                SetProjectInfoFromInfo(imortInfo, UI.DesignSections(0).ProjectInfo)

                ImportLocationSiteToMapRef(imortInfo, UI.MapRef, UI.GeneralInfo)
                ImportDingoLoadTests(imortInfo.DensityTests, imortInfo, UI)

                ImportBoringsFromDingo(imortInfo, UI)
                ImporSPTrecordsToDeepFND(imortInfo, UI)
                ImportCPTrecordsToDeepFND(imortInfo, UI)

                ImportTriaxialTests(imortInfo, UI)
                ImportPilesToDeepFND(imortInfo, UI)

                HandleCPTlogSoilCreation(imortInfo, UI, True)
                AddDesignSectionStagesForCPTmethods(UI)
                ' Descriptions are generated only for sections whose CPTindex and BoringIndex are
                ' both zero or more. These indices then pick the boring and the CPT record passed
                ' in.
                For Each section In UI.DesignSections
                    If section.CPTindex >= 0 And section.BoringIndex >= 0 Then
                        SoilProfiling.SoilProfile.GenerateDetailedSoilDescriptionForBoringSoils(UI.Borings(section.BoringIndex), UI.CptRecords(section.CPTindex), UI.Sleeves, UI.GeneralInfo)
                    End If
                Next
                ' Each sleeve gets one pass of BrightenColor, so a colour still dark after +30
                ' stays dark. For example, (50,50,50) has luminance 50 and becomes (80,80,80) with
                ' luminance 80, still below 128.
                For l = 0 To UI.Sleeves.Count - 1
                    If IsDarkColor(UI.Sleeves(l).Color) Then
                        UI.Sleeves(l).Color = BrightenColor(UI.Sleeves(l).Color)
                    End If
                Next
                SptAnalysis.SoilSptAveraging.AssignSPTaveragesToSoil(UI, UI.Sleeves)

            End If

        End Sub

        ''' <summary>
        ''' Weighted sum of the channels on a 0 to 255 scale, ignoring alpha. For example, pure red
        ''' (255,0,0) gives 76.2 and counts as dark, while pure green (0,255,0) gives 149.7 and does
        ''' not.
        ''' </summary>
        Private Function IsDarkColor(color As System.Drawing.Color) As Boolean
            ' A common way to estimate a color's darkness is by converting it to grayscale 
            ' using the luminance formula. Colors with luminance below a certain threshold can be considered "dark".
            Dim luminance As Double = 0.299 * color.R + 0.587 * color.G + 0.114 * color.B

            ' Colors with luminance lower than this value are considered dark.
            Dim darkThreshold As Double = 128

            Return luminance < darkThreshold
        End Function
        ''' <summary>
        ''' Adds 30 to each channel and clamps at 255, so (240,10,100) becomes (255,40,130).
        ''' FromArgb with three arguments sets alpha to 255, so any transparency of the input is
        ''' lost.
        ''' </summary>
        Private Function BrightenColor(color As System.Drawing.Color) As System.Drawing.Color
            ' Brightness increase per channel
            Dim brightnessIncrease As Integer = 30

            ' Increase the brightness of the color
            Dim r As Integer = Math.Min(color.R + brightnessIncrease, 255)
            Dim g As Integer = Math.Min(color.G + brightnessIncrease, 255)
            Dim b As Integer = Math.Min(color.B + brightnessIncrease, 255)

            Return System.Drawing.Color.FromArgb(r, g, b)
        End Function
        ''' <summary>
        ''' Linear search returning the first test whose Aquifer equals id. A Nothing list, a
        ''' Nothing or empty id, or no match all return Nothing.
        ''' </summary>
        Public Function GetTestById(testList As List(Of PileTest), id As String) As PileTest
            If testList Is Nothing OrElse String.IsNullOrEmpty(id) Then Return Nothing

            For Each test In testList
                If test.Aquifer = id Then
                    Return test
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Splits static load test rows into compression and tension sets, groups each set by
        ''' SpecimenId and then SoilType2, and turns each group into one LoadTestData with a curve
        ''' from ExtractPYDataFromDingoTests. Compression tests go to DFND.LoadTestRecords and
        ''' tension tests to DFND.SecondaryLoadTests. An empty or Nothing list returns at once and
        ''' touches neither array.
        ''' </summary>
        Public Sub ImportDingoLoadTests(LoadTestList As List(Of StaticLoadTest), ByRef dingoinfo As ProjectData2, ByRef DFND As CountryLookup.ProjectModel)
            If LoadTestList Is Nothing OrElse LoadTestList.Count = 0 Then Return

            Dim LoadTestRecords1 As New Dictionary(Of String, List(Of StaticLoadTest))
            Dim LoadTestRecords_Tension As New Dictionary(Of String, List(Of StaticLoadTest))

            ' List of valid remark prefixes
            Dim validRemarks As New List(Of String) From {"OPEN END STEEL PIPE PILE", "I BEAM PILE", "I-BEAM PILE"}
            ' A row counts as tension when some CbrTests entry whose Remarks starts with one of
            ' validRemarks has WellId equal to the row's SpecimenId and Aquifer equal to its
            ' SoilType2. StartsWith is case-sensitive, so a lower-case remark does not qualify.
            Dim validTestTuples As New List(Of Tuple(Of String, String))


            If dingoinfo.CbrTests IsNot Nothing Then
                For Each test1 In dingoinfo.CbrTests
                    If test1 IsNot Nothing AndAlso test1.Remarks IsNot Nothing Then
                        For Each remark In validRemarks
                            If test1.Remarks.StartsWith(remark) Then
                                validTestTuples.Add(New Tuple(Of String, String)(test1.WellId, test1.Aquifer))
                                Exit For
                            End If
                        Next
                    End If
                Next
            End If


            For Each test In LoadTestList
                ' Rows with an empty SpecimenId go into neither set and are dropped.
                If Not String.IsNullOrEmpty(test.SpecimenId) Then
                    Dim IsValidTest As Boolean = False
                    If validTestTuples.Count > 0 Then
                        For Each tuple In validTestTuples
                            If tuple.Item1 = test.SpecimenId AndAlso tuple.Item2 = test.SoilType2 Then
                                IsValidTest = True
                                Exit For
                            End If
                        Next
                    End If
                    If IsValidTest Then
                        ' Process only valid tests
                        If Not LoadTestRecords_Tension.ContainsKey(test.SpecimenId) Then
                            LoadTestRecords_Tension(test.SpecimenId) = New List(Of StaticLoadTest)
                        End If
                        LoadTestRecords_Tension(test.SpecimenId).Add(test)

                    Else

                        If Not LoadTestRecords1.ContainsKey(test.SpecimenId) Then
                            LoadTestRecords1(test.SpecimenId) = New List(Of StaticLoadTest)
                        End If

                        LoadTestRecords1(test.SpecimenId).Add(test)
                    End If

                End If
            Next


            Dim processedTests As New List(Of LoadTestModule.LoadTestData)

            ' Grouping and processing load test records for compression
            For Each loadTestGroup In LoadTestRecords1.Keys
                Dim loadTestsInGroup = LoadTestRecords1(loadTestGroup)
                Dim groupedByPileNo As New Dictionary(Of String, List(Of StaticLoadTest))

                ' Sub-group by pile number
                For Each test In loadTestsInGroup
                    ' Rows with an empty SoilType2 are dropped, so a SpecimenId whose rows all
                    ' lack it yields no load test. Each group built here holds at least one row,
                    ' which ExtractPYDataFromDingoTests needs because it reads element 0.
                    If Not String.IsNullOrEmpty(test.SoilType2) Then
                        If Not groupedByPileNo.ContainsKey(test.SoilType2) Then
                            groupedByPileNo(test.SoilType2) = New List(Of StaticLoadTest)
                        End If
                        groupedByPileNo(test.SoilType2).Add(test)
                    End If
                Next

                ' Create a LoadTest for each pile number group
                For Each pileNoId In groupedByPileNo.Keys
                    Dim pileTestsInGroup = groupedByPileNo(pileNoId)

                    ' The name joins mark and pile number; for example, SpecimenId TP1 with
                    ' SoilType2 3 gives TP1_3. PileID holds the SpecimenId alone.
                    Dim newLoadTest As New LoadTestModule.LoadTestData With {
                                                    .Name = $"{loadTestGroup}_{pileNoId}", 'name is mark plus number 
                                                    .PileID = loadTestGroup,
                                                    .LoadTestType = enumLoadTestType.PY,
                                                .IsTensionTest = False
                                               }
                    If newLoadTest.IsTensionTest = True Then

                        newLoadTest.SortOrder = 2
                    Else
                        newLoadTest.SortOrder = 1
                    End If

                    newLoadTest.Curve = ExtractPYDataFromDingoTests(pileTestsInGroup)

                    processedTests.Add(newLoadTest)
                    Dim load_test_auger_dingo = GetTestById(dingoinfo.CbrTests, pileNoId)
                    ' The type is set to TypeL for every group. It becomes typeASTM when the
                    ' CbrTests entry whose Aquifer equals this pile number has a Source beginning
                    ' with "ae" in any letter case.
                    newLoadTest.LoadTestType = LoadTestType.TypeL
                    If load_test_auger_dingo IsNot Nothing Then
                        If load_test_auger_dingo.Source IsNot Nothing Then
                            If load_test_auger_dingo.Source.ToLower.StartsWith("ae") Then
                                newLoadTest.LoadTestType = LoadTestType.typeASTM
                            End If
                        End If
                    End If
                Next
            Next

            ' Add to DFND.LoadTestRecords if any processed tests exist
            If processedTests.Count > 0 Then
                ' The array is sized to the result count, replacing any earlier one. SortOrder is
                ' replaced by what GetLoadTypeFromDisplacementSum returns, and a Pull_Slow result
                ' has IsTensionTest set to False.
                ReDim DFND.LoadTestRecords(processedTests.Count - 1)
                For i = 0 To processedTests.Count - 1
                    DFND.LoadTestRecords(i) = processedTests(i)
                    DFND.LoadTestRecords(i).SortOrder = DFND.LoadTestRecords(i).GetLoadTypeFromDisplacementSum
                    If DFND.LoadTestRecords(i).SortOrder = enumLoadTestType.Pull_Slow Then

                        DFND.LoadTestRecords(i).IsTensionTest = False

                    End If
                Next
            End If

            Dim processedExtraTestsPU As New List(Of LoadTestModule.LoadTestData)

            ' Grouping and processing load test records for tension
            For Each loadTestGroup In LoadTestRecords_Tension.Keys
                ' Same grouping and naming as the compression pass, applied to the rows matched to
                ' a tension remark.
                Dim loadTestsInGroup = LoadTestRecords_Tension(loadTestGroup)
                Dim groupedByPileNo As New Dictionary(Of String, List(Of StaticLoadTest))

                ' Sub-group by pile number
                For Each test In loadTestsInGroup
                    If Not String.IsNullOrEmpty(test.SoilType2) Then
                        If Not groupedByPileNo.ContainsKey(test.SoilType2) Then
                            groupedByPileNo(test.SoilType2) = New List(Of StaticLoadTest)
                        End If
                        groupedByPileNo(test.SoilType2).Add(test)
                    End If
                Next

                ' Create a LoadTest for each pile number group
                For Each pileNoId In groupedByPileNo.Keys
                    Dim pileTestsInGroup = groupedByPileNo(pileNoId)

                    Dim newLoadTest As New LoadTestModule.LoadTestData With {
                                                    .Name = $"{loadTestGroup}_{pileNoId}", 'name is mark plus number 
                                                    .PileID = loadTestGroup,
                                                    .IsCompressionTest = False,
                                                    .LoadTestType = enumLoadTestType.PY,
                                                    .IsTensionTest = False
                                               }
                    newLoadTest.Curve = ExtractPYDataFromDingoTests(pileTestsInGroup)


                    processedExtraTestsPU.Add(newLoadTest)
                    Dim load_test_auger_dingo = GetTestById(dingoinfo.CbrTests, pileNoId)
                    newLoadTest.LoadTestType = LoadTestType.TypeL
                    If load_test_auger_dingo IsNot Nothing Then
                        If load_test_auger_dingo.Source IsNot Nothing Then
                            If load_test_auger_dingo.Source.ToLower.StartsWith("ae") Then
                                newLoadTest.LoadTestType = LoadTestType.typeASTM
                            End If
                        End If
                    End If
                Next
            Next

            'now add the tension tests to the data
            If processedExtraTestsPU.Count > 0 Then
                ' Tension groups land in SecondaryLoadTests with IsCompressionTest forced to
                ' False. SortOrder is not recomputed for them.
                ReDim DFND.SecondaryLoadTests(processedExtraTestsPU.Count - 1)
                For i = 0 To processedExtraTestsPU.Count - 1
                    DFND.SecondaryLoadTests(i) = processedExtraTestsPU(i)
                    DFND.SecondaryLoadTests(i).IsCompressionTest = False


                Next
            End If

        End Sub
        ''' <summary>
        ''' Builds the P and y arrays with one point per row in list order. P is the absolute
        ''' MoistureBefore value, and y is MoistureAfter divided by 25.4, so 12.7 becomes 0.5. The
        ''' list must hold at least one row, because element 0 is read after the loop.
        ''' </summary>
        Private Function ExtractPYDataFromDingoTests(TestList As List(Of StaticLoadTest)) As MOD_HelicalPileResults.PYresponse
            ' A reading the test lacks is taken as 0, and the curve is started at the origin (as the
            ' other Dingo reader does); INCH is the millimetres in an inch the settlement is divided by.
            Const BAD_NUM As Double = 0
            Const INCH As Double = 25.4
            Dim LoadSet As MOD_HelicalPileResults.PYresponse = Nothing
            With TestList

                ReDim LoadSet.P(.Count - 1)
                ReDim LoadSet.y(.Count - 1)
                For i = 0 To .Count - 1
                    If .Item(i).MoistureBefore.HasValue Then
                        LoadSet.P(i) = Math.Abs(.Item(i).MoistureBefore.Value)
                    Else
                        LoadSet.P(i) = BAD_NUM
                    End If
                    If .Item(i).MoistureAfter.HasValue Then
                        LoadSet.y(i) = .Item(i).MoistureAfter.Value / INCH

                    Else

                        LoadSet.y(i) = BAD_NUM
                    End If

                Next
                ' Only the first load is checked. A curve whose first load is already 0 keeps its
                ' points as they are. Otherwise a (0, 0) point is put in front of both arrays, so
                ' loads 10 and 20 become 0, 10, 20.
                If LoadSet.P(0) <> BAD_NUM Then
                    Array_InsertPoint(LoadSet.P, BAD_NUM, 0)
                    Array_InsertPoint(LoadSet.y, BAD_NUM, 0)

                End If

                LoadSet.Name = "Pile"

            End With

            Return LoadSet
        End Function
    End Class

    ''' <summary>Load test standard of a LoadTestData</summary>
    Private Enum LoadTestType
        TypeL = 0
        typeASTM = 1
    End Enum
    ''' <summary>Load test kinds; Pull_Slow is the tension direction that GetLoadTypeFromDisplacementSum returns</summary>
    Private Enum enumLoadTestType
        PY = 0
        Pull_Slow = 2
    End Enum
End Module
