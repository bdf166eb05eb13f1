Imports System.Text.RegularExpressions

Partial Module LoadTestHelpers

    Private Function LightenColor(ByVal baseColor As Color, ByVal brightness As Double) As Color
        Try
        Dim hue As Single
        Dim saturation As Single
        Dim value As Single

            ColorToHSV(baseColor, hue, saturation, value)

            Dim adjustedValue As Single = CSng(brightness)
            Dim adjustedSaturation As Single = saturation

            If value < BinaryResources.GetDouble(82) Then adjustedSaturation = Math.Min(saturation, BinaryResources.GetFloat(60))

            Return HSVToColor(hue, adjustedSaturation, adjustedValue)
        Catch ex As Exception
            Dim brightnessRatio As Double = brightness / Math.Max(GetColorBrightness(baseColor), BinaryResources.GetDouble(241))
            brightnessRatio = Math.Min(brightnessRatio, BinaryResources.GetDouble(43))

            Dim newR As Integer = Math.Min(255, CInt(baseColor.R * brightnessRatio))
            Dim newG As Integer = Math.Min(255, CInt(baseColor.G * brightnessRatio))
            Dim newB As Integer = Math.Min(255, CInt(baseColor.B * brightnessRatio))

            Return Color.FromArgb(baseColor.A, newR, newG, newB)
        End Try
    End Function

    ' Helper function to convert RGB to HSV
    Private Sub ColorToHSV(ByVal sourceColor As Color, ByRef hue As Single, ByRef saturation As Single, ByRef value As Single)
        Dim r As Single = sourceColor.R / 255.0F
        Dim g As Single = sourceColor.G / 255.0F
        Dim b As Single = sourceColor.B / 255.0F

        Dim maxVal As Single = Math.Max(r, Math.Max(g, b))
        Dim minVal As Single = Math.Min(r, Math.Min(g, b))
        Dim delta As Single = maxVal - minVal

        value = maxVal

        If maxVal = 0 Then
            saturation = 0
        Else
            saturation = delta / maxVal
        End If

        If delta = 0 Then
            hue = 0
        ElseIf maxVal = r Then
            hue = ((g - b) / delta) Mod 6
        ElseIf maxVal = g Then
            hue = ((b - r) / delta) + 2
        Else
            hue = ((r - g) / delta) + 4
        End If

        hue *= 60
        If hue < 0 Then hue += 360
    End Sub

    ' Helper function to convert HSV to RGB
    Private Function HSVToColor(ByVal hue As Single, ByVal saturation As Single, ByVal value As Single) As Color
        Dim c As Single = value * saturation
        Dim x As Single = c * (1 - Math.Abs((hue / 60) Mod 2 - 1))
        Dim m As Single = value - c

        Dim r As Single, g As Single, b As Single

        If hue >= 0 AndAlso hue < 60 Then
            r = c : g = x : b = 0
        ElseIf hue >= 60 AndAlso hue < 120 Then
            r = x : g = c : b = 0
        ElseIf hue >= 120 AndAlso hue < 180 Then
            r = 0 : g = c : b = x
        ElseIf hue >= 180 AndAlso hue < 240 Then
            r = 0 : g = x : b = c
        ElseIf hue >= 240 AndAlso hue < 300 Then
            r = x : g = 0 : b = c
        Else
            r = c : g = 0 : b = x
        End If

        Dim rInt As Integer = CInt((r + m) * 255)
        Dim gInt As Integer = CInt((g + m) * 255)
        Dim bInt As Integer = CInt((b + m) * 255)

        Return Color.FromArgb(255, rInt, gInt, bInt)
    End Function

#Region "Import PILOT DB"
    Private Sub ImportLoadTestsFromPILOT(ByVal context As LoadTestHelpers.ImportContext, ByRef project As CountryLookup.ProjectModel)
        Try
            If context.IsTest AndAlso context.Samples IsNot Nothing AndAlso context.Samples.Count > 0 Then
                ImportStaticLoadTestFromPILOT(context, project)
            End If

        Catch ex As Exception
            Console.WriteLine($"Error importing load tests for Borehole {context.ProjectNumber}: {ex.Message}")
        End Try
    End Sub

    ' Import static load tests
    Private Sub ImportStaticLoadTestFromPILOT(ByVal context As LoadTestHelpers.ImportContext, ByRef project As CountryLookup.ProjectModel)
        Try
            Dim loadTest As New LoadTestModule.LoadTestData() With {
            .Name = $"Load Test #{context.ProjectNumber}",
            .LoadTestType = 0, 'static
            .SortOrder = 1,
            .IsTensionTest = False,
            .IsCompressionTest = False,
            .PileID = CStr(context.ID)
        }

            If context.StartDate.HasValue Then loadTest.MyDate = context.StartDate.Value
            loadTest.MyOperator = context.RevisionNote
            loadTest.MyCompany = "Pile2Core"

            'import the graph
            Dim PiledepthS As New List(Of Double)
            Dim loadS As New List(Of Double)

            For i As Integer = 0 To context.Samples.Count - 1
                Dim fr As LoadTestHelpers.DataPoint = context.Samples(i)

                Dim myPiledepth As Double = fr.TopDepth * BinaryResources.GetDouble(11)
                Dim myload As Double = fr.BottomDepth

                PiledepthS.Add(myPiledepth)
                loadS.Add(myload)

            Next

            'correct the first elements from created zigzag background if is made it
            If PiledepthS.Count > BinaryResources.GetInt(3) Then
                If PiledepthS(0) <= BinaryResources.GetDouble(155) = True And loadS(0) > BinaryResources.GetDouble(8) Then
                    PiledepthS.Add(PiledepthS(0))
                    loadS.Add(loadS(0))
                    PiledepthS.RemoveAt(0)
                    loadS.RemoveAt(0)
                ElseIf PiledepthS(1) = BinaryResources.GetDouble(8) And loadS(1) > BinaryResources.GetDouble(8) Then
                    PiledepthS.Add(PiledepthS(1))
                    loadS.Add(loadS(1))
                    PiledepthS.RemoveAt(1)
                    loadS.RemoveAt(1)
                End If
            End If

            'end of correction

            For i As Integer = 0 To loadS.Count - 1
                loadS(i) = Math.Round(loadS(i), BinaryResources.GetInt(15))
            Next

            If project.LoadTestRecords Is Nothing Then
                ReDim project.LoadTestRecords(0)
            Else
                ReDim Preserve project.LoadTestRecords(project.LoadTestRecords.Length)
            End If

            If PiledepthS.Count > 0 Then
                ReDim loadTest.Curve.P(PiledepthS.Count - 1)
                ReDim loadTest.Curve.y(PiledepthS.Count - 1)

                For i As Integer = 0 To PiledepthS.Count - 1
                    loadTest.Curve.P(i) = PiledepthS(i)
                    loadTest.Curve.y(i) = loadS(i)
                Next
            End If

            project.LoadTestRecords(project.LoadTestRecords.Length - 1) = loadTest
        Catch ex As Exception
            Console.WriteLine($"Error importing static load tests for Borehole {context.ProjectNumber}: {ex.Message}")
        End Try
    End Sub

    Private Sub CleanLoadTestZigzags(ByRef LoadS As List(Of Double), ByRef PileDepth As List(Of Double))
        If LoadS.Count < BinaryResources.GetInt(2) Then Return

        Dim maxIndex As Integer = 0 ' Start assuming highest value is at the first position
        Dim maxValue As Double = LoadS(0)

        ' Step 1: Find the maximum value position
        For i As Integer = 0 To LoadS.Count - 1
            If LoadS(i) > maxValue Then
                maxValue = LoadS(i)
                maxIndex = i
            End If
        Next

        ' Step 2: Remove points from start until max value is reached
        Dim j As Integer = 1
        Do While j <= maxIndex
            If LoadS(j) < LoadS(j - 1) Then
                ' Current point breaks the pattern (lower than previous)
                ' Remove this point
                LoadS.RemoveAt(j)
                PileDepth.RemoveAt(j)
                maxIndex -= 1 ' Adjust max index since we removed an element
            Else
                j += 1 ' Move to next point
            End If
        Loop
    End Sub

    ' Import dynamic load tests
    Private Sub ImportDynamicLoadTestFromPILOT(ByVal context As LoadTestHelpers.ImportContext, ByRef project As CountryLookup.ProjectModel)
        Try
            Dim loadTest As New LoadTestModule.LoadTestData() With {
            .Name = $"High Strain Test #{context.ProjectNumber}",
            .LoadTestType = BinaryResources.GetInt(2), 'dynamic
            .SortOrder = 1,
            .IsTensionTest = False,
            .IsCompressionTest = False,
            .PileID = context.ProjectNumber
        }

            If context.InstallDate.HasValue Then
                loadTest.MyDate = context.InstallDate.Value
            ElseIf context.StartDate.HasValue Then
                loadTest.MyDate = context.StartDate.Value
            End If
            loadTest.MyOperator = context.RevisionNote
            loadTest.MyCompany = "Pile2Core"

            If project.LoadTestRecords Is Nothing Then
                ReDim project.LoadTestRecords(0)
            Else
                ReDim Preserve project.LoadTestRecords(project.LoadTestRecords.Length)
            End If

            project.LoadTestRecords(project.LoadTestRecords.Length - 1) = loadTest
        Catch ex As Exception
            Console.WriteLine($"Error importing high strain tests for Borehole {context.ProjectNumber}: {ex.Message}")
        End Try
    End Sub

    Private Sub CleanUpLoadTestNamesWithDefaults(ByVal loadTests As LoadTestModule.LoadTestData())
        If loadTests Is Nothing OrElse loadTests.Count = 0 Then Exit Sub

        Try
            For i = 0 To loadTests.Count - 1
                Dim item = loadTests(i)
                If String.IsNullOrEmpty(item.Name) Then
                    item.Name = "load test"
                End If
            Next
            CleanUpLoadTestNames(loadTests)
        Catch ex As Exception
            Windows.Forms.MessageBox.Show($"Error in CleanUpLoadTestNamesWithDefaults: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CleanUpLoadTestNames(ByVal loadTests As LoadTestModule.LoadTestData())
        If loadTests Is Nothing OrElse loadTests.Count = 0 Then Exit Sub

        Try
            Dim grouped As New Dictionary(Of String, List(Of LoadTestModule.LoadTestData))(StringComparer.OrdinalIgnoreCase)

            'Group existing load tests by their base name (ignoring continuation suffixes)
            For Each item In loadTests
                If item IsNot Nothing Then
                    Dim baseName As String = GetBaseLoadTestName(item.Name)
                    If Not grouped.ContainsKey(baseName) Then
                        grouped(baseName) = New List(Of LoadTestModule.LoadTestData)()
                    End If
                    grouped(baseName).Add(item)
                End If
            Next

            'Process each group
            For Each kvp In grouped
                Dim baseName As String = kvp.Key
                Dim group = kvp.Value

                If group.Count = 1 Then
                    Dim loadTestItem = group(0)
                    If loadTestItem.Name <> baseName Then
                        loadTestItem.Name = baseName
                    End If
                Else
                    'Multiple load tests with same base name - add numeric index only
                    For j = 0 To group.Count - 1
                        Dim loadTestItem = group(j)
                        Dim sExpectedName As String

                        If j = 0 Then
                            'First item without index
                            sExpectedName = baseName
                        Else
                            'Additional items with numeric index
                            sExpectedName = $"{baseName} - {j + 1}"
                        End If

                        If loadTestItem.Name <> sExpectedName Then
                            loadTestItem.Name = sExpectedName
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            Windows.Forms.MessageBox.Show($"Error in CleanUpLoadTestNames: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function GetBaseLoadTestName(ByVal sName As String) As String
        If String.IsNullOrEmpty(sName) Then Return "load test"

        ' Define the numeric continuation pattern regex
        Dim pattern As String = " - \d+$|\(continued \([^)]*test point from previous[^)]*\)\)$"

        ' Remove the numeric continuation pattern to get base name
        Dim baseName As String = Regex.Replace(sName, pattern, "")

        Return If(String.IsNullOrEmpty(baseName.Trim()), "load test", baseName.Trim())
    End Function

    ' Main cleanup function after all operations
    Private Sub MergeLoadTests(ByRef project As CountryLookup.ProjectModel)
        For i As Integer = project.DesignSections.GetUpperBound(0) To 0 Step -1
            Dim section As SummaryTableBuilder.DesignSection = project.DesignSections(i)

            Dim loadTestIndexes As New List(Of Integer)()

            ' Collect all unique load test indexes used in this section
            For y As Integer = 0 To section.GetNumberOfStages()
                If section.Stages(y).LoadTestIndex >= 0 AndAlso Not loadTestIndexes.Contains(section.Stages(y).LoadTestIndex) Then
                    loadTestIndexes.Add(section.Stages(y).LoadTestIndex)
                End If
            Next

            If loadTestIndexes.Count > 1 Then
                loadTestIndexes.Sort() '1, 2, 3...

                ' Merge all continuation test points into the first test
                Dim bMerged = MergeContinuationLoadTests(loadTestIndexes)

                If bMerged Then
                    ' Replace all references to merged tests with the first test index
                    ReassignLoadTestIndexes(project.DesignSections, i, loadTestIndexes, loadTestIndexes(0))

                    ' Clear the data from merged tests (but keep the test records in the array)
                    For j As Integer = 1 To loadTestIndexes.Count - 1
                        If CountryLookup.LoadTestRecords(loadTestIndexes(j)) IsNot Nothing Then
                            CountryLookup.LoadTestRecords(loadTestIndexes(j)).Curve.P = Nothing
                            CountryLookup.LoadTestRecords(loadTestIndexes(j)).Curve.y = Nothing
                            CountryLookup.LoadTestRecords(loadTestIndexes(j)).Name = "NU"
                        End If
                    Next

                    'Now remove the stage entries that reference merged tests
                    For y As Integer = section.GetNumberOfStages() To 1 Step -1
                        If section.Stages(y).LoadTestIndex >= 0 AndAlso CountryLookup.LoadTestRecords(section.Stages(y).LoadTestIndex).Name = "NU" Then
                            section.DeleteStage(section.Stages(), y)
                        End If
                    Next
                End If
            End If
        Next

        ' Clean up the array after merging
        CleanupMergedLoadTests(project)
    End Sub

    ' Handle merging continuation load tests
    Private Function MergeContinuationLoadTests(ByVal loadTestIndexes As List(Of Integer)) As Boolean
        Try
            ' Get the first load test (the one to merge into)
            Dim firstLoadTest = CountryLookup.LoadTestRecords(loadTestIndexes(0))
            If firstLoadTest Is Nothing OrElse firstLoadTest.Curve.P Is Nothing OrElse firstLoadTest.Curve.P.Length = 0 Then
                Return False
            End If

            'Track which tests were merged for renaming
            Dim mergedNames As New List(Of String)()
            mergedNames.Add(firstLoadTest.Name)
            Dim mergedIndexes As New List(Of Integer) From {loadTestIndexes(0)}

            'Process each continuation test
            For i As Integer = 1 To loadTestIndexes.Count - 1
                Dim nextLoadTest = CountryLookup.LoadTestRecords(loadTestIndexes(i))
                If nextLoadTest Is Nothing OrElse nextLoadTest.Curve.P Is Nothing OrElse nextLoadTest.Curve.P.Length = 0 OrElse firstLoadTest.IsTensionTest <> nextLoadTest.IsTensionTest OrElse firstLoadTest.IsCompressionTest <> nextLoadTest.IsCompressionTest Then
                    Continue For
                End If

                ' Check if this is actually a continuation test (should start with 0 or near 0)
                Dim startIndex As Integer = FindContinuationStartIndex(nextLoadTest)
                If startIndex < 0 Then
                    Continue For
                End If

                ' Check continuity - last value of first test should match first value of continuation test
                Dim firstLastLoad As Double = firstLoadTest.Curve.y(firstLoadTest.Curve.y.Length - 1)
                Dim nextFirstLoad As Double = nextLoadTest.Curve.y(startIndex)

                If Math.Abs(nextFirstLoad - firstLastLoad) > BinaryResources.GetDouble(1) Then
                    Continue For
                End If

                ' Merge the continuation test into the first test
                MergeSingleContinuationTest(firstLoadTest, nextLoadTest, startIndex)
                mergedNames.Add(nextLoadTest.Name)
                mergedIndexes.Add(loadTestIndexes(i))
                Console.WriteLine($"Merged load test '{nextLoadTest.Name}' into '{firstLoadTest.Name}'")
            Next

            'Update the name of the merged test to include all original names
            If mergedNames.Count > 1 Then
                Dim mergedName As String = mergedNames(0)
                For j As Integer = 1 To mergedNames.Count - 1
                    mergedName &= $" + {mergedNames(j)}"
                Next
                firstLoadTest.Name = mergedName
                Console.WriteLine($"Renamed merged test to: '{firstLoadTest.Name}'")
                loadTestIndexes.RemoveAll(Function(x) Not mergedIndexes.Contains(x))
                Return True
            End If

            Return False
        Catch ex As Exception
            Console.WriteLine($"Error in MergeContinuationLoadTests: {ex.Message}")
            Return False
        End Try
    End Function

    ' Find where the actual continuation data starts (ignoring padding zeros)
    Private Function FindContinuationStartIndex(ByVal loadTest As LoadTestModule.LoadTestData) As Integer
        Try
            Dim paddingCount As Integer = 0
            Dim foundData As Boolean = False

            'Find first significant load value that indicates the continuation data
            For i As Integer = 0 To loadTest.Curve.P.Length - 1
                If Math.Abs(loadTest.Curve.P(i)) <= BinaryResources.GetDouble(9) Then 'skip near-zero padding values
                    paddingCount += 1
                    If loadTest.Curve.y(i) > BinaryResources.GetDouble(1) Then 'found significant data
                        foundData = True
                    End If
                Else
                    Exit For 'found significant value
                End If
            Next

            'If we found continuation data (more than just padding), return the start index
            If paddingCount >= BinaryResources.GetInt(3) AndAlso foundData Then
                'Look for the first point that indicates the continuation starts
                For i As Integer = 0 To loadTest.Curve.P.Length - 1
                    If Math.Abs(loadTest.Curve.P(i)) > BinaryResources.GetDouble(9) Then 'first significant value
                        Return Math.Max(0, i - 1) 'Start from previous point for overlap
                    End If
                Next
            End If

            Return -1 'No valid continuation found
        Catch ex As Exception
            Console.WriteLine($"Error in FindContinuationStartIndex: {ex.Message}")
            Return -1
        End Try
    End Function

    ' Merge a single continuation test into the target test
    Private Sub MergeSingleContinuationTest(ByVal targetTest As LoadTestModule.LoadTestData, ByVal continuationTest As LoadTestModule.LoadTestData, ByVal continuationStartIndex As Integer)
        Try
            Dim pointsToAdd = continuationTest.Curve.P.Length - continuationStartIndex

            If pointsToAdd <= 0 Then Return

            'Get current size of target test
            Dim originalLength = targetTest.Curve.P.Length

            'Resize target test arrays to accommodate new data
            Dim newLength = originalLength + pointsToAdd
            ReDim Preserve targetTest.Curve.P(newLength - 1)
            ReDim Preserve targetTest.Curve.y(newLength - 1)

            'Copy data from continuation test (starting from continuationStartIndex to avoid duplicate at merge point)
            For k As Integer = 0 To pointsToAdd - 1
                Dim cIndex = continuationStartIndex + k
                Dim targetIndex = originalLength + k

                'Copy depth and load values
                targetTest.Curve.P(targetIndex) = continuationTest.Curve.P(cIndex)
                targetTest.Curve.y(targetIndex) = continuationTest.Curve.y(cIndex)
            Next
            Console.WriteLine($"Merged {pointsToAdd} data points from continuation test starting at index {continuationStartIndex}")
        Catch ex As Exception
            Console.WriteLine($"Error in MergeSingleContinuationTest: {ex.Message}")
        End Try
    End Sub

    ' Update all references to point to the first load test
    Private Sub ReassignLoadTestIndexes(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef sectionIndex As Integer, ByRef indexes As List(Of Integer), ByRef newIndex As Integer)
        For k As Integer = 0 To sections.GetUpperBound(0)
            If k <> sectionIndex Then
                Dim section = sections(k)
                For z As Integer = 0 To section.GetNumberOfStages()
                    ' If this stage references any of the load tests to merge, point it to the first one
                    If indexes.Contains(section.Stages(z).LoadTestIndex) Then
                        section.Stages(z).LoadTestIndex = newIndex
                    End If
                Next
            End If
        Next
    End Sub

#End Region

End Module
