Imports System.Text.RegularExpressions

Partial Module MOD_ImportFHWAdatabase
    ' the load test kinds of MOD_LoadTest.LoadTest.LoadTestType that the FHWA test types map to
    Public Enum LoadTestTypes
        [Static] = MOD_LoadTest.LoadTest.LoadTestType_STD
        STATNAMIC = MOD_LoadTest.LoadTest.LoadTestType_STA
        CAPWAP = MOD_LoadTest.LoadTest.LoadTestType_CAP
    End Enum
    ' the SPT friction angle methods of HelicalSettings.SoilFrictionFromSPT: 0 none, 3 Kulhawy 2007
    ' as FHWA GEC 10 gives it
    Public Enum SoilInputType
        None = 0
        FHWA = 3
    End Enum

    ''' <summary>
    ''' Set FHWA pile position in DeepFND coordinate system
    ''' </summary>
    Private Sub SetFHWAPilePositionFixed(ByRef pile As MOD_PileClass.Pile, foundation As FHWAFoundation, projectData As FHWAProjectData)
        ' Convert ground elevation to meters for DeepFND
        If foundation.GroundElevation.HasValue Then
            ' Ground elevation takes precedence, then the project reference elevation, then 0. If
            ' this conversion returns no value, Z keeps its previous value and the reference
            ' elevation is not tried.
            Dim elevationM As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(foundation.GroundElevation, "tbl_DeepFoundation", "dbl_GroundElevation")
            If elevationM.HasValue Then
                pile.MyPile.Z = elevationM.Value
                Console.WriteLine($"Converted ground elevation: {foundation.GroundElevation} mm -> {elevationM.Value} m")
            End If
        ElseIf projectData.ProjectInfo.ReferenceElevation.HasValue Then
            Dim elevationM As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(projectData.ProjectInfo.ReferenceElevation, "tbl_Project", "dbl_GroundElevation")
            If elevationM.HasValue Then pile.MyPile.Z = elevationM.Value
        Else
            pile.MyPile.Z = 0.0
        End If

        ' Convert geographic coordinates to project coordinate system if needed
        If foundation.Latitude.HasValue And foundation.Longitude.HasValue Then
            ' Convert from decimal degrees to project coordinates (meters)
            Dim eastingM As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(foundation.Longitude * 100000, "tbl_DeepFoundation", "dbl_Easting")
            ' Degrees are multiplied by 100000 before conversion. For example, a latitude of 40.5
            ' is passed as 4050000.
            Dim northingM As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(foundation.Latitude * 100000, "tbl_DeepFoundation", "dbl_Northing")

            ' A conversion that returns no value leaves the existing X or Y unchanged.
            If eastingM.HasValue Then pile.MyPile.X = eastingM.Value
            If northingM.HasValue Then pile.MyPile.Y = northingM.Value
        Else
            ' Use foundation key as reference point
            pile.MyPile.X = foundation.FoundationKey * 10 ' Offset based on foundation key
            ' Piles without coordinates lie along the X axis at 10 × FoundationKey. For example,
            ' key 7 gives X = 70, so each key gets its own position.
            pile.MyPile.Y = 0
        End If
    End Sub

    ''' <summary>
    ''' Set FHWA pile installation method
    ''' </summary>
    Private Sub SetFHWAPileInstallationMethod(ByRef pile As MOD_PileClass.Pile, foundation As FHWAFoundation)
        ' Map FHWA construction method to DeepFND installation method
        Select Case foundation.ConstructionMethod?.ToUpper()
            ' A null ConstructionMethod falls through to Case Else, where the pile type decides.
            Case "ID" ' Impressed and Driven
                pile.MyPile.PileInstallMethod = 2 'Driven cast in place

                ' Map FHWA pile type to DeepFND
                Select Case foundation.PileType?.ToUpper()
                    ' For impressed/driven piles, type FC overrides the value 2 set just above.
                    Case "FC"
                        pile.MyPile.PileInstallMethod = 6  ' 6 = Driven precast
                End Select

            Case "VD" ' Vibrated and Driven
                pile.MyPile.PileInstallMethod = 2  ' 2 = Driven cast in place

            Case "DS" ' Driven Steel
                pile.MyPile.PileInstallMethod = 1  ' 1 = Driven steel pile

            Case "CFA" ' Continuous Flight Auger
                pile.MyPile.PileInstallMethod = 5  ' 5 = CFA

            Case "SP" ' Screwed Piles
                pile.MyPile.PileInstallMethod = 2  ' 2 = Cast in place

            Case "CMP" ' Composite Precast
                pile.MyPile.PileInstallMethod = 2  ' 2 = Cast in place

            Case Else
                ' Default based on pile type
                Select Case foundation.PileType?.ToUpper()
                    Case "SH", "SPC", "SPO", "T", "CC", "MO"
                        pile.MyPile.PileInstallMethod = 2 ' Cast in place types
                    Case "BC", "RC"
                        pile.MyPile.PileInstallMethod = 1 ' Driven steel types
                    Case "MI" 'Micropile
                        pile.MyPile.PileInstallMethod = 4 '4 = Micropile
                    Case "AC"
                        pile.MyPile.PileInstallMethod = 5 'CFA
                    Case "FC"
                        pile.MyPile.PileInstallMethod = 6 ' Precast in place types
                    Case Else
                        pile.MyPile.PileInstallMethod = 1 ' Default to driven steel
                End Select
        End Select

        ' This runs after the method mapping, so pile type CMP forces method 2 whatever the
        ' construction method was. CMP leaves PileTipPlugCondition untouched. A null PileType
        ' counts as closed.
        Select Case foundation.PileType?.ToUpper()
            Case "SPC"
                pile.MyPile.PileTipPlugCondition = 1 'closed
            Case "CMP"
                pile.MyPile.PileInstallMethod = 2
            Case "SPO"
                pile.MyPile.PileTipPlugCondition = 0 'open
            Case Else
                pile.MyPile.PileTipPlugCondition = 1 'closed
        End Select

        pile.MyPile.IsPermanent = True
    End Sub

    ''' <summary>
    ''' Set FHWA construction details
    ''' </summary>
    Private Sub SetFHWAConstructionDetails(ByRef pile As MOD_PileClass.Pile, foundation As FHWAFoundation)
        ' Set construction dates
        If foundation.InstallDate.HasValue Then
            ' CStr formats the date with the current culture.
            pile.MyPile.InstallationDate = CStr(foundation.InstallDate.Value)
        End If

        ' Set contractor information
        If Not String.IsNullOrEmpty(foundation.InstallationSubcontractor) Then
            pile.MyPile.Contractor = foundation.InstallationSubcontractor
        End If

        ' Set remarks as notes
        If Not String.IsNullOrEmpty(foundation.Remarks) Then
            pile.MyPile.Notes = foundation.Remarks
        End If
    End Sub

    ''' <summary>
    ''' Import load tests from FHWA data with improved characteristic handling
    ''' </summary>
    Private Sub ImportLoadTestsFromFHWA(projectData As FHWAProjectData, ByRef P3 As CountryLookup.ProjectModel, retriever As FHWADataRetriever)
        Dim loadTests As New List(Of MOD_LoadTest.LoadTest)

        ' Import individual load tests
        For Each lt As FHWALoadTest In projectData.LoadTests
            ' A failure on one test is logged and skips only that test. The rest are still
            ' imported.
            Try
                ' Create DeepFND load test
                Dim deepfndLoadTest As New MOD_LoadTest.LoadTest()

                ' Find associated foundation for naming and reference
                Dim associatedFoundation As FHWAFoundation = projectData.DeepFoundations.FirstOrDefault(
                Function(f) f.FoundationKey = lt.FoundationKey)

                If associatedFoundation IsNot Nothing Then
                    ' Names built here are later grouped and renumbered by CleanUpLoadTestNames.
                    deepfndLoadTest.Name = $"Pile {associatedFoundation.PileDesignation} - {lt.TestType}"
                    deepfndLoadTest.PileID = associatedFoundation.PileDesignation
                Else
                    deepfndLoadTest.Name = $"Foundation {lt.FoundationKey} - Test {lt.LoadTestKey}"
                    deepfndLoadTest.PileID = lt.FoundationKey.ToString()
                End If

                ' Set load test type
                Select Case lt.TestType?.ToUpper()
                    Case "STD", "STATIC", "STANDARD"
                        deepfndLoadTest.LoadTestType = LoadTestTypes.Static
                    Case "CAP", "CAPWAP", "DYNAMIC"
                        deepfndLoadTest.LoadTestType = LoadTestTypes.CAPWAP
                    Case "STA", "STATNAMIC"
                        deepfndLoadTest.LoadTestType = LoadTestTypes.STATNAMIC
                    Case Else
                        deepfndLoadTest.LoadTestType = LoadTestTypes.Static ' Default
                End Select

                ' Set load type and direction
                Select Case lt.LoadDirection?.ToUpper()
                    Case "C", "COMPRESSION", "DOWN"
                        deepfndLoadTest.LoadType = 1 ' Compression
                        deepfndLoadTest.IsTensionTest = False
                    Case "T", "TENSION", "UP"
                        deepfndLoadTest.LoadType = 2 ' Tension
                        deepfndLoadTest.IsTensionTest = True
                    ' Lateral tests leave LoadType and IsTensionTest unset. Lateral tests are
                    ' routed to LoadTestRecordsLat by this flag.
                    Case "L", "LATERAL", "HORIZONTAL"
                        deepfndLoadTest.IsLateralLoadTest = True
                    Case Else
                        ' Unrecognised or null directions become compression but leave
                        ' IsTensionTest as it was.
                        deepfndLoadTest.LoadType = 1 ' Default to compression
                End Select

                ' Import load test data points
                Dim dataPoints As List(Of FHWALoadTestStep) = retriever.GetLoadTestDataPoints(
                lt.FoundationKey, lt.LoadTestKey, projectData.ProjectInfo.ProjectKey)

                ' A test with no data points is still added below, just without a PY curve.
                If dataPoints.Count > 0 Then
                    deepfndLoadTest.PY = New MOD_HelicalPileResults.PYresponse()
                    ReDim deepfndLoadTest.PY.P(dataPoints.Count - 1)
                    ReDim deepfndLoadTest.PY.y(dataPoints.Count - 1)

                    ' DeepFND: Load [kN], Displacement [cm]
                    For i As Integer = 0 To dataPoints.Count - 1
                        ' Absolute values make uplift readings positive. Direction is carried by
                        ' LoadType and IsTensionTest, not by sign.
                        deepfndLoadTest.PY.P(i) = Math.Abs(dataPoints(i).Load) ' Load is already in kN from FHWA
                        deepfndLoadTest.PY.y(i) = Math.Abs(dataPoints(i).Displacement)
                        Console.WriteLine($"Load test point {i}: Load = {deepfndLoadTest.PY.P(i)} kN, Disp = {deepfndLoadTest.PY.y(i)} cm")
                    Next

                    ' Ensure origin point (0,0) is included at the beginning
                    If deepfndLoadTest.PY.P(0) <> 0 Or deepfndLoadTest.PY.y(0) <> 0 Then
                        ' Applies when either the first load or the first displacement is
                        ' non-zero. For example, a first point of (50 kN, 0.1 cm) gets (0, 0)
                        ' inserted before it, and both arrays grow by one in step.
                        Array_InsertPoint(deepfndLoadTest.PY.P, 0.0, 0)
                        Array_InsertPoint(deepfndLoadTest.PY.y, 0.0, 0)
                    End If

                    Console.WriteLine($"Imported load test {deepfndLoadTest.Name} with {deepfndLoadTest.PY.P.Length} data points (kN vs cm)")
                Else
                    Console.WriteLine($"No data points found for load test {deepfndLoadTest.Name}")
                End If

                loadTests.Add(deepfndLoadTest)

            Catch ex As Exception
                Console.WriteLine($"Error importing load test {lt.LoadTestKey}: {ex.Message}")
            End Try
        Next

        ' Separate axial and lateral load tests and create final arrays
        Dim axialLoadTests As List(Of MOD_LoadTest.LoadTest) = loadTests.Where(Function(lt) Not lt.IsLateralLoadTest).ToList()
        Dim lateralLoadTests As List(Of MOD_LoadTest.LoadTest) = loadTests.Where(Function(lt) lt.IsLateralLoadTest).ToList()

        ' Create the load test arrays
        If axialLoadTests.Count > 0 Then
            ' LoadTestRecords is only replaced when there are axial tests. Otherwise the previous
            ' array stays as it was.
            ReDim MOD_LoadTest.LoadTestRecords(axialLoadTests.Count - 1)
            For i As Integer = 0 To axialLoadTests.Count - 1
                MOD_LoadTest.LoadTestRecords(i) = axialLoadTests(i)
                ' This overwrites the direction parsed from LoadDirection with one derived from
                ' the curve. IsTensionTest is only ever set to True here, never cleared.
                MOD_LoadTest.LoadTestRecords(i).LoadType = MOD_LoadTest.LoadTestRecords(i).GetLoadTypeFromDisplacementSum
                If MOD_LoadTest.LoadTestRecords(i).LoadType = 2 Then MOD_LoadTest.LoadTestRecords(i).IsTensionTest = True ' 2 = Tension
            Next
            Console.WriteLine($"Created {axialLoadTests.Count} axial load test records with proper units (kN, cm)")
        End If

        If lateralLoadTests.Count > 0 Then
            ' As with the axial records, LoadTestRecordsLat is only replaced when lateral tests
            ' exist.
            ReDim MOD_LoadTest.LoadTestRecordsLat(lateralLoadTests.Count - 1)
            For i As Integer = 0 To lateralLoadTests.Count - 1
                MOD_LoadTest.LoadTestRecordsLat(i) = lateralLoadTests(i)
                MOD_LoadTest.LoadTestRecordsLat(i).IsLateralLoadTest = True
            Next
            Console.WriteLine($"Created {lateralLoadTests.Count} lateral load test records with proper units (kN, cm)")
        End If
    End Sub

    ''' <summary>
    ''' Clean up load test names by removing pile designation and ensuring unique sequential naming
    ''' </summary>
    ''' <param name="L">Array of LoadTest objects to clean up</param>
    Private Sub CleanUpLoadTestNames(L() As MOD_LoadTest.LoadTest)
        ' Validate input
        If L Is Nothing OrElse L.Count = 0 Then Return

        Try
            Dim renamedCount As Integer = 0

            ' Group load tests by base name (without sequence numbers)
            Dim testGroups As New Dictionary(Of String, List(Of MOD_LoadTest.LoadTest))(StringComparer.OrdinalIgnoreCase)

            ' Grouping ignores case. "Static" and "static-2" land in one group, and the key keeps
            ' the spelling of the first name seen.
            For Each lt As MOD_LoadTest.LoadTest In L
                ' Null entries are skipped and never renamed.
                If lt Is Nothing Then Continue For

                Dim baseName As String = GetBaseLoadTestName(lt.Name)

                ' Add to appropriate group
                If Not testGroups.ContainsKey(baseName) Then
                    testGroups(baseName) = New List(Of MOD_LoadTest.LoadTest)()
                End If
                testGroups(baseName).Add(lt)
            Next

            ' Process each group and assign clean names
            For Each kvp As KeyValuePair(Of String, List(Of MOD_LoadTest.LoadTest)) In testGroups
                Dim baseName As String = kvp.Key
                Dim tests As List(Of MOD_LoadTest.LoadTest) = kvp.Value

                If tests.Count = 1 Then
                    ' Single test - use clean name without sequence number
                    Dim singleTest As MOD_LoadTest.LoadTest = tests(0)
                    If singleTest.Name <> baseName Then
                        singleTest.Name = baseName
                        renamedCount += 1
                    End If
                ElseIf tests.Count > 1 Then
                    ' Multiple tests with same base name - add sequence numbers
                    For i As Integer = 0 To tests.Count - 1
                        Dim lt As MOD_LoadTest.LoadTest = tests(i)
                        Dim newName As String

                        ' Order within a group follows array order. Three tests based on "Pile A"
                        ' become "Pile A", "Pile A-2" and "Pile A-3".
                        If i = 0 Then
                            ' First test gets clean name
                            newName = baseName
                        Else
                            ' Subsequent tests get sequence numbers
                            newName = String.Format("{0}-{1}", baseName, i + 1)
                        End If

                        If lt.Name <> newName Then
                            lt.Name = newName
                            renamedCount += 1
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(String.Format("Error cleaning up load test names: {0}", ex.Message), "Cleanup Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Extract base load test name without sequence numbers
    ''' </summary>
    ''' <param name="fullName">Full load test name possibly with sequence number</param>
    ''' <returns>Base name without sequence number</returns>
    Private Function GetBaseLoadTestName(fullName As String) As String
        If String.IsNullOrEmpty(fullName) Then
            Return "LoadTest"
        End If

        ' Remove sequence numbers in format "-2", "-3", etc. at the end
        ' Examples: "Compression-2" → "Compression", "LoadTest-3" → "LoadTest"
        Dim sequenceRegex As String = "-\d+$"
        ' Only one trailing hyphen-number is removed, including one that belongs to a pile
        ' designation. "Test-1-2" becomes "Test-1", and "Pile B-12" becomes "Pile B".
        Dim baseName As String = Regex.Replace(fullName, sequenceRegex, "")

        ' If after removing sequence the result is empty, return default
        If String.IsNullOrEmpty(baseName.Trim()) Then
            ' A name made only of a suffix, such as "-5", or only of spaces, falls back to
            ' "LoadTest".
            Return "LoadTest"
        End If

        ' Trimming means "Static -2" and "Static" share the base name "Static".
        Return baseName.Trim()
    End Function

    ''' <summary>
    ''' Clean up load test names after merging
    ''' </summary>
    Private Sub CleanUpLoadTestNamesWithDefaults(L() As MOD_LoadTest.LoadTest)
        If L Is Nothing OrElse L.Count = 0 Then Return

        Try
            ' Fix any empty names first
            Dim fixedCount As Integer = 0
            For i As Integer = 0 To L.Count - 1
                ' Empty names are set first so they join the "LoadTest" group and get numbered
                ' with the others.
                If String.IsNullOrEmpty(L(i).Name) Then
                    L(i).Name = "LoadTest"
                    fixedCount += 1
                End If
            Next

            ' Then run the main cleanup
            CleanUpLoadTestNames(L)

        Catch ex As Exception
            MessageBox.Show(String.Format("Error cleaning up load test names: {0}", ex.Message), "Cleanup Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' automatically identifies where displacement control becomes significant
    ''' and extracts only those relevant points from the continuation test
    ''' </summary>
    Private Sub MergeLoadTests(ByRef P3 As CountryLookup.ProjectModel)
        ' Process each design section to find and merge load tests
        For i As Integer = P3.DesignSections.GetUpperBound(0) To 0 Step -1
            ' Each design section is handled on its own. Merged records stay in place as markers
            ' until CleanupMergedLoadTests runs after the loop.
            Dim DS As SummaryTableBuilder.DesignSection = P3.DesignSections(i)
            Dim loadTestIndices As New List(Of Integer)

            ' Collect all unique load test indices used in this design section
            ' Exclude negative indices (no load test)
            For j As Integer = 0 To DS.GetNumberOfStages
                ' Collects distinct non-negative indices in stage order. Duplicates referring to
                ' the same test count once.
                If DS.Stages(j).LoadTestIndex >= 0 AndAlso Not loadTestIndices.Contains(DS.Stages(j).LoadTestIndex) Then
                    loadTestIndices.Add(DS.Stages(j).LoadTestIndex)
                End If
            Next

            ' If we have more than one load test, and they can be merged, proceed with consolidation
            If loadTestIndices.Count > 1 Then
                Dim primaryIndex As Integer = loadTestIndices(0)
                ' After sorting, the lowest record index becomes the primary test that the others
                ' merge into.
                loadTestIndices.Sort()

                ' Find and merge continuation tests
                If MergeContinuationLoadTests(loadTestIndices) Then
                    ' Step 1: Reassign load test indexes for continuation tests
                    ReassignLoadTestIndexes(P3.DesignSections, i, loadTestIndices, loadTestIndices(0))

                    ' Step 2: Delete the merged load tests from load test collection
                    For j As Integer = 1 To loadTestIndices.Count - 1
                        ' Records are blanked and renamed instead of removed. Removing them now
                        ' would shift the indices still held by stages in other design sections.
                        If MOD_LoadTest.LoadTestRecords(loadTestIndices(j)) IsNot Nothing Then
                            ' Mark the load test for deletion (don't remove from array yet)
                            MOD_LoadTest.LoadTestRecords(loadTestIndices(j)).PY.P = Nothing
                            MOD_LoadTest.LoadTestRecords(loadTestIndices(j)).PY.y = Nothing
                            MOD_LoadTest.LoadTestRecords(loadTestIndices(j)).Name = "MERGED - DELETED"
                        End If
                    Next

                    ' Step 3: Remove merged load test stages from foundation design section
                    For stageIndex As Integer = DS.GetNumberOfStages To 1 Step -1
                        ' Stages are deleted from the highest index down, so each deletion does
                        ' not move stages still to be checked. Stage 0 is never deleted.
                        If DS.Stages(stageIndex).LoadTestIndex >= 0 AndAlso
                      MOD_LoadTest.LoadTestRecords(DS.Stages(stageIndex).LoadTestIndex).Name = "MERGED - DELETED" Then
                            DS.DeleteStage(DS.Stages, stageIndex)
                        End If
                    Next
                End If
            End If
        Next i

        ' Final cleanup - remove all marked "MERGED - DELETED" load tests
        CleanupMergedLoadTests(P3)
    End Sub

    ''' <summary>
    ''' Merges continuation load tests using simple start point detection
    ''' </summary>
    Private Function MergeContinuationLoadTests(ld As List(Of Integer)) As Boolean
        Try
            ' ld(0) is the lowest index, because the caller sorted the list.
            Dim primaryTest As MOD_LoadTest.LoadTest = MOD_LoadTest.LoadTestRecords(ld(0))
            If primaryTest Is Nothing OrElse primaryTest.PY.P Is Nothing OrElse primaryTest.PY.P.Length = 0 Then
                Return False
            End If

            Dim mergedNames As New List(Of String)
            mergedNames.Add(primaryTest.Name)
            Dim mergedIndices As New List(Of Integer) From {ld(0)}

            ' Process each continuation test
            For i As Integer = 1 To ld.Count - 1
                Dim continuationIndex As Integer = ld(i)
                Dim continuationTest As MOD_LoadTest.LoadTest = MOD_LoadTest.LoadTestRecords(continuationIndex)

                If continuationTest Is Nothing OrElse continuationTest.PY.P Is Nothing OrElse continuationTest.PY.P.Length = 0 Then
                    Continue For
                End If

                ' Ensure they're the same test type
                If primaryTest.IsTensionTest <> continuationTest.IsTensionTest OrElse
               primaryTest.IsLateralLoadTest <> continuationTest.IsLateralLoadTest Then
                    ' Tension and lateral flags must match the primary, or the curves describe
                    ' different loadings.
                    Continue For
                End If

                ' Simple logic: find where load increases significantly
                Dim startIndex As Integer = FindContinuationStartIndex(continuationTest)

                If startIndex < 0 Then
                    Continue For ' Skip - no valid continuation found
                End If

                ' Check displacement continuity
                Dim primaryLastDisp As Double = primaryTest.PY.y(primaryTest.PY.y.Length - 1)
                Dim continuationDisp As Double = continuationTest.PY.y(startIndex)

                ' The continuation must start within 0.25 of the primary's last displacement, in
                ' the cm used on import. For example, a primary ending at 1.80 with a start at
                ' 1.95 (gap 0.15) merges, while a start at 2.10 (gap 0.30) is skipped.
                If Math.Abs(continuationDisp - primaryLastDisp) > 0.25 Then
                    Continue For ' Displacement gap too large
                End If

                ' Merge the continuation test
                MergeSingleContinuationTest(primaryTest, continuationTest, startIndex)
                mergedNames.Add(continuationTest.Name)
                mergedIndices.Add(continuationIndex)

                Console.WriteLine($"Merged continuation test {continuationTest.Name} into {primaryTest.Name}")
            Next

            ' Update merged test name
            If mergedNames.Count > 1 Then
                Dim finalName As String = mergedNames(0)
                For i As Integer = 1 To mergedNames.Count - 1
                    ' Names chain in merge order, for example "A - Merge (B) - Merge (C)".
                    finalName &= $" - Merge ({mergedNames(i)})"
                Next
                primaryTest.Name = finalName

                Console.WriteLine($"Created merged test: {primaryTest.Name}")
                ld.RemoveAll(Function(x) Not mergedIndices.Contains(x))
                ' True only when at least one continuation was actually merged. Otherwise the
                ' caller leaves indices and stages untouched.
                Return True
            End If

            Return False

        Catch ex As Exception
            Console.WriteLine($"Error merging continuation load tests: {ex.Message}")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Simple logic: find where continuation begins (where load increases after initial seating) 
    ''' </summary>
    Private Function FindContinuationStartIndex(continuationTest As MOD_LoadTest.LoadTest) As Integer
        Try
            ' Step 1: Skip past initial seating points (≤ 1 kN with small settlement)
            Dim seatingPointCount As Integer = 0
            Dim hasSignificantSettlement As Boolean = False

            For i As Integer = 0 To continuationTest.PY.P.Length - 1
                ' Counting stops at the first load above 1 kN, so only leading low-load points
                ' count as seating.
                If Math.Abs(continuationTest.PY.P(i)) <= 1.0 Then
                    seatingPointCount += 1
                    If continuationTest.PY.y(i) > 0.25 Then
                        hasSignificantSettlement = True
                    End If
                Else
                    Exit For ' Found start of main loading
                End If
            Next

            ' Validate we found a reasonable seating sequence
            If seatingPointCount < 2 OrElse Not hasSignificantSettlement Then
                ' At least two leading points must be at or below 1 kN, and one of them must have
                ' settled more than 0.25. For example, P = 0, 0.5, 120 with y = 0, 1.9, 2.0
                ' passes.
                Return -1 ' Invalid seating pattern
            End If

            ' Step 2: Find where load starts increasing significantly (continuation begins)
            For i As Integer = 0 To continuationTest.PY.P.Length - 1
                ' The first load above 1 kN is always at index seatingPointCount, so the result is
                ' the last seating point. In the example above that is index 1 (y = 1.9), which is
                ' then compared with the primary's final displacement.
                If Math.Abs(continuationTest.PY.P(i)) > 1.0 Then
                    ' Found significant load - this is where continuation starts
                    ' Return one point back to capture the transition
                    Return Math.Max(0, i - 1)
                End If
            Next

            ' Reached when every load in the test is at or below 1 kN.
            Return -1 ' No continuation found

        Catch ex As Exception
            Console.WriteLine($"Error finding continuation start index: {ex.Message}")
            Return -1
        End Try
    End Function

End Module
