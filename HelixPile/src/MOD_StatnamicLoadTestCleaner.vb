Module MOD_StatnamicLoadTestCleaner

    ''' <summary>
    ''' Represents a raw Statnamic data point with Force (dbl_StatnamicForce) and Displacement (dbl_StatnamicDisplacement)
    ''' </summary>
    Public Class StatnamicDataPoint
        Public Property Force As Double ' dbl_StatnamicForce
        Public Property Displacement As Double ' dbl_StatnamicDisplacement

        Public Sub New(force As Double, displacement As Double)
            Me.Force = force
            Me.Displacement = displacement
        End Sub

        Public Overrides Function ToString() As String
            Return $"Force: {Force:F2}, Displacement: {Displacement:F6}"
        End Function
    End Class

    ''' <summary>
    ''' Statnamic Data Cleaner - Reduces 100+ raw points to 5-8 clean points for graphing
    ''' </summary>
    Public Class StatnamicDataCleaner

        ''' <summary>
        ''' Cleans raw Statnamic data by keeping only representative points
        ''' Keeps max 5 points per unique displacement, preferring smaller force changes
        ''' </summary>
        ''' <param name="rawData">Raw data from Excel with ALL columns (Force, Displacement)</param>
        ''' <param name="maxPointsPerDisplacement">Maximum points to keep per displacement level (default 5)</param>
        ''' <param name="forceTolerancePercent">Percent tolerance for "similar" forces (default 2%)</param>
        ''' <param name="displacementTolerance">Tolerance for grouping "same" displacements (default 0.001)</param>
        ''' <param name="maxReasonableDisplacement">Maximum reasonable displacement magnitude (default 100)</param>
        ''' <returns>Clean dataset suitable for graphing</returns>
        Public Shared Function CleanData(rawData As List(Of StatnamicDataPoint),
                                        Optional maxPointsPerDisplacement As Integer = 5,
                                        Optional forceTolerancePercent As Double = 2.0,
                                        Optional displacementTolerance As Double = 0.001,
                                        Optional maxReasonableDisplacement As Double = 100.0) As List(Of StatnamicDataPoint)

            If rawData Is Nothing OrElse rawData.Count = 0 Then
                Return New List(Of StatnamicDataPoint)()
            End If

            Console.WriteLine($"Starting cleanup with {rawData.Count} points")

            ' Step 1: Handle obvious measurement errors (unreasonable displacements)
            Dim filteredData = rawData.Where(Function(p) Math.Abs(p.Displacement) <= maxReasonableDisplacement).ToList()

            ' The filter above compares the magnitude against an inclusive limit; a NaN
            ' displacement fails the comparison and is dropped.
            If filteredData.Count < rawData.Count Then
                Console.WriteLine($"Filtered out {rawData.Count - filteredData.Count} points with unreasonable displacements (>{maxReasonableDisplacement})")
            End If

            ' Step 2: Group by displacement (with tolerance for measurement variations)
            Dim displacementGroups = GroupByDisplacement(filteredData, displacementTolerance)
            Console.WriteLine($"Found {displacementGroups.Count} displacement groups")

            ' Step 3: For each displacement group, keep the best representative points
            Dim cleanedPoints As New List(Of StatnamicDataPoint)()

            For Each group In displacementGroups
                Dim displacement = group.Key
                Dim pointsAtThisDisplacement = group.Value

                Console.WriteLine($"Processing displacement {displacement:F6} with {pointsAtThisDisplacement.Count} points")

                ' Groups that are already small enough are kept as they are
                Dim representativePoints As List(Of StatnamicDataPoint)
                ' Groups at or under the limit also skip RemoveSimilarForces, so near-duplicate
                ' forces survive in them.
                If pointsAtThisDisplacement.Count <= maxPointsPerDisplacement Then
                    representativePoints = pointsAtThisDisplacement
                Else
                    representativePoints = ReducePointsInGroup(
                        pointsAtThisDisplacement,
                        maxPointsPerDisplacement,
                        forceTolerancePercent)
                End If

                ' The final OrderBy is stable, so points with equal displacement keep the order in
                ' which they are added here.
                cleanedPoints.AddRange(representativePoints)
                Console.WriteLine($"Kept {representativePoints.Count} points for displacement {displacement:F6}")
            Next

            ' Step 4: Sort final results by displacement for proper graphing
            cleanedPoints = cleanedPoints.OrderBy(Function(p) p.Displacement).ToList()

            ' The percentage divides by the raw count, including filtered points; the early return
            ' for empty input keeps the divisor nonzero.
            Console.WriteLine($"Cleanup complete: {rawData.Count} -> {cleanedPoints.Count} points ({cleanedPoints.Count / CDbl(rawData.Count) * 100:F1}% retained)")

            Return cleanedPoints
        End Function

        ''' <summary>
        ''' Displays data quality analysis before cleanup
        ''' </summary>
        ''' <param name="data">Raw data to analyze</param>
        Public Shared Sub AnalyzeDataQuality(data As List(Of StatnamicDataPoint))
            If data Is Nothing OrElse data.Count = 0 Then
                Console.WriteLine("No data to analyze")
                Return
            End If

            Console.WriteLine("=== DATA QUALITY ANALYSIS ===")

            Dim displacements = data.Select(Function(p) p.Displacement).ToList()
            Dim maxDisp = displacements.Max()
            Dim minDisp = displacements.Min()

            Console.WriteLine($"Displacement range: {minDisp:F3} to {maxDisp:F3}")

            ' Check for obviously problematic displacement values
            Dim largeDisplacements = data.Where(Function(p) Math.Abs(p.Displacement) > 50.0).ToList()
            If largeDisplacements.Count > 0 Then
                Console.WriteLine($"WARNING: {largeDisplacements.Count} points with displacement > 50mm detected")
                Console.WriteLine("These may be measurement errors:")
                For Each point In largeDisplacements.Take(5)
                    Console.WriteLine($"  Force: {point.Force:F0}, Displacement: {point.Displacement:F3}")
                Next
            End If

            ' Check for systematic issues
            Dim suspiciousData = data.Where(Function(p) Math.Abs(Math.Abs(p.Displacement) - 1200.0) < 1.0 OrElse
                               Math.Abs(Math.Abs(p.Displacement) - 2400.0) < 1.0).ToList()
            If suspiciousData.Count > 0 Then
                Console.WriteLine($"WARNING: {suspiciousData.Count} points with systematic large displacements (~1200 or ~2400)")
                Console.WriteLine("These are likely instrumentation errors and should be filtered out")
            End If

            ' Check average displacement magnitude for possible unit issues
            Dim avgNonZeroDisp As Double = displacements.Where(Function(d) d <> 0).Select(Function(d) Math.Abs(d)).DefaultIfEmpty(0).Average()
            Console.WriteLine($"Average non-zero displacement magnitude: {avgNonZeroDisp:F3}")

            If avgNonZeroDisp > 100 Then
                Console.WriteLine("WARNING: Large average displacements suggest possible unit issues")
                Console.WriteLine("Consider if displacements should be in mm rather than current units")
            End If

            Console.WriteLine()
        End Sub

        ''' <summary>
        ''' Groups data points by displacement with tolerance for small measurement variations
        ''' </summary>
        Private Shared Function GroupByDisplacement(data As List(Of StatnamicDataPoint), tolerance As Double) As Dictionary(Of Double, List(Of StatnamicDataPoint))
            Dim groups As New Dictionary(Of Double, List(Of StatnamicDataPoint))()

            For Each point In data
                ' Find existing key within tolerance or create new group
                Dim keyToUse As Double = 0
                Dim found As Boolean = False

                For Each existingKey In groups.Keys
                    ' A point joins the first group whose key (that group's first displacement)
                    ' lies within tolerance. Keys are therefore more than tolerance apart, but one
                    ' group can span twice the tolerance, and the grouping depends on input order.
                    ' With tolerance 0.001, the points 0.0009, 0.0000, -0.0009 form two groups,
                    ' since -0.0009 is 0.0018 from the key 0.0009.
                    If Math.Abs(point.Displacement - existingKey) <= tolerance Then
                        keyToUse = existingKey
                        found = True
                        Exit For
                    End If
                Next

                If Not found Then
                    keyToUse = point.Displacement
                    groups(keyToUse) = New List(Of StatnamicDataPoint)()
                End If

                groups(keyToUse).Add(point)
            Next

            Return groups
        End Function

        ''' <summary>
        ''' Reduces points in a displacement group to the most representative ones
        ''' Keeps points with smallest force changes to maintain smooth curves
        ''' </summary>
        Private Shared Function ReducePointsInGroup(points As List(Of StatnamicDataPoint),
                                                   maxPoints As Integer,
                                                   forceTolerancePercent As Double) As List(Of StatnamicDataPoint)

            ' Step 1: Remove points with very similar forces
            Dim dedupedPoints = RemoveSimilarForces(points, forceTolerancePercent)

            ' Step 2: If still too many, keep the most representative ones
            If dedupedPoints.Count <= maxPoints Then
                Return dedupedPoints
            End If

            ' Step 3: Smart reduction - keep points that provide the most value
            Dim keepPoints = KeepStatisticalRepresentatives(dedupedPoints, maxPoints)

            ' Step 4: If we can't reduce enough, use even spacing as fallback
            If keepPoints.Count <= maxPoints Then
                Return keepPoints
            End If

            ' The input here is in the order it was added (min, max, middle, quarters), not force
            ' order, so sampling picks by that position. With 5 points and maxPoints 4 the spacing
            ' is 1.25 and CInt rounds half to even, giving indices 0, 1, 2, 4, which drops the
            ' first quarter point.
            Return EvenSampling(keepPoints, maxPoints)
        End Function

        ''' <summary>
        ''' Removes points whose force is within tolerance percentage of the last kept point
        ''' Always keeps the smallest force point, and significant force changes
        ''' </summary>
        Private Shared Function RemoveSimilarForces(points As List(Of StatnamicDataPoint),
                                                   tolerancePercent As Double) As List(Of StatnamicDataPoint)

            ' A list of zero or one point is returned as the same instance.
            If points.Count <= 1 Then
                Return points
            End If

            ' Always sort by force for consistent processing
            Dim sortedPoints = points.OrderBy(Function(p) Math.Abs(p.Force)).ToList()
            Dim result As New List(Of StatnamicDataPoint)()

            ' Always keep the smallest force point
            result.Add(sortedPoints(0))

            For i = 1 To sortedPoints.Count - 1
                Dim current = sortedPoints(i)
                ' Each point is compared with the last kept point, not its neighbour, so a slow
                ' drift collapses until it passes the tolerance. At 2%, forces 100, 101, 102, 103
                ' keep only 100 and 103: 102 differs from 100 by 2/101 = 1.98%, and 103 by 3/101.5
                ' = 2.96%.
                Dim previous = result.Last()

                ' Calculate percent difference based on average of force magnitudes
                Dim avgForceMagnitude = (Math.Abs(current.Force) + Math.Abs(previous.Force)) / 2.0

                ' The average is zero only when both forces are zero, so every zero-force point is
                ' kept rather than merged.
                If avgForceMagnitude > 0 Then
                    ' Forces of equal magnitude and opposite sign differ by 200% here and are both
                    ' kept.
                    Dim percentDiff = Math.Abs(current.Force - previous.Force) / avgForceMagnitude * 100

                    ' Only keep if difference is significant
                    If percentDiff > tolerancePercent Then
                        result.Add(current)
                    End If
                Else
                    ' Handle zero force case
                    result.Add(current)
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Selects statistically representative points, always includes min/max force
        ''' </summary>
        Private Shared Function KeepStatisticalRepresentatives(points As List(Of StatnamicDataPoint),
                                                             maxPoints As Integer) As List(Of StatnamicDataPoint)

            If points.Count <= maxPoints Then
                Return points
            End If

            ' Always include minimum and maximum force points
            Dim sortedByForce = points.OrderBy(Function(p) p.Force).ToList()
            Dim result As New List(Of StatnamicDataPoint)()

            ' Always keep first and last (min and max force)
            result.Add(sortedByForce.First())
            result.Add(sortedByForce.Last())

            ' If we can fit more points, add evenly distributed ones
            If maxPoints > 2 Then
                ' Add middle point if space allows
                Dim middleIndex = sortedByForce.Count \ 2
                ' Duplicates are detected by force value, so a different point with an equal force
                ' is skipped and fewer than maxPoints may be kept. For 8 points the middle index
                ' is 4 and the quarter indices are 2 and 6.
                If Not result.Any(Function(p) p.Force = sortedByForce(middleIndex).Force) Then
                    result.Add(sortedByForce(middleIndex))
                End If
            End If

            If maxPoints > 3 Then
                ' Add quarter points if space allows
                Dim quarter1Index = sortedByForce.Count \ 4
                Dim quarter3Index = (3 * sortedByForce.Count) \ 4

                If Not result.Any(Function(p) p.Force = sortedByForce(quarter1Index).Force) Then
                    result.Add(sortedByForce(quarter1Index))
                End If

                If Not result.Any(Function(p) p.Force = sortedByForce(quarter3Index).Force) Then
                    result.Add(sortedByForce(quarter3Index))
                End If
            End If

            ' Fill remaining slots with evenly spaced points
            While result.Count < maxPoints AndAlso result.Count < points.Count
                Dim spacing = CDbl(sortedByForce.Count) / (maxPoints - result.Count + 1)
                Dim nextIndex = CInt(spacing * (result.Count - 1))

                If nextIndex < sortedByForce.Count AndAlso
                   Not result.Any(Function(p) p.Force = sortedByForce(nextIndex).Force) Then
                    result.Add(sortedByForce(nextIndex))
                Else
                    Exit While
                End If
            End While

            ' StatnamicDataPoint does not override Equals, so Distinct removes only repeated
            ' references to the same instance.
            Return result.Distinct().ToList()
        End Function

        ''' <summary>
        ''' Simple even sampling fallback when other methods don't reduce enough
        ''' </summary>
        Private Shared Function EvenSampling(points As List(Of StatnamicDataPoint),
                                           maxPoints As Integer) As List(Of StatnamicDataPoint)

            If points.Count <= maxPoints Then
                Return points
            End If

            ' Count exceeds maxPoints here, so spacing is above 1 and the rounded indices are
            ' distinct and below Count. A maxPoints of 0 gives infinite spacing and an empty
            ' result.
            Dim spacing = CDbl(points.Count) / maxPoints
            Dim result As New List(Of StatnamicDataPoint)()

            For i = 0 To maxPoints - 1
                Dim index = CInt(i * spacing)
                If index < points.Count Then
                    result.Add(points(index))
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Helper function to read Statnamic data from two-column format
        ''' Expected format: Force in first column, Displacement in second column
        ''' </summary>
        Public Shared Function ReadFromFile(filePath As String) As List(Of StatnamicDataPoint)
            Dim result As New List(Of StatnamicDataPoint)()

            Try
                ' Read a tab-delimited file with Force and Displacement columns
                Dim lines = System.IO.File.ReadAllLines(filePath)

                ' The first line is always skipped as a header. Lines with fewer than two fields
                ' or unparsable numbers are skipped silently, and columns after the second are
                ' ignored.
                For i = 1 To lines.Length - 1 ' Skip header line
                    Dim parts = lines(i).Split(vbTab(0))
                    Dim force As Double
                    Dim displacement As Double
                    ' Parsing here and writing in WriteToFile both use the current culture, so
                    ' files exchange only between machines with the same decimal separator.
                    If parts.Length >= 2 AndAlso Double.TryParse(parts(0), force) AndAlso Double.TryParse(parts(1), displacement) Then
                        result.Add(New StatnamicDataPoint(force, displacement))
                    End If
                Next

            Catch ex As Exception
                ' Only ReadAllLines can fail here, before any parsing, so a read error yields an
                ' empty list that the caller cannot tell from a file with no data.
                Console.WriteLine($"Error reading file: {ex.Message}")
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Helper function to write cleaned data to file matching original format
        ''' </summary>
        Public Shared Sub WriteToFile(data As List(Of StatnamicDataPoint), filePath As String)
            Try
                Using writer As New System.IO.StreamWriter(filePath)
                    ' Write header
                    writer.WriteLine("dbl_StatnamicForce" & vbTab & "dbl_StatnamicDisplacement")

                    ' Write data
                    For Each point In data
                        writer.WriteLine($"{point.Force}" & vbTab & $"{point.Displacement}")
                    Next
                End Using

                Console.WriteLine($"Data written to: {filePath}")

            Catch ex As Exception
                ' Errors are only logged, and a failure midway can leave a partly written file.
                Console.WriteLine($"Error writing file: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Prints a summary of dataset statistics
        ''' </summary>
        Public Shared Sub PrintDataSummary(data As List(Of StatnamicDataPoint), title As String)
            ' data must not be Nothing here.
            Console.WriteLine($"=== {title} ===")
            Console.WriteLine($"Total points: {data.Count}")

            If data.Count > 0 Then
                Dim forces As List(Of Double) = data.Select(Function(p) p.Force).ToList()
                Dim displacements As List(Of Double) = data.Select(Function(p) p.Displacement).ToList()

                Console.WriteLine($"Force range: {forces.Min():F2} to {forces.Max():F2}")
                Console.WriteLine($"Displacement range: {displacements.Min():F6} to {displacements.Max():F6}")
                Console.WriteLine($"Unique displacements: {displacements.Distinct().Count()}")

                ' Show distribution by displacement
                Dim displacementGroups As IOrderedEnumerable(Of IGrouping(Of Double, StatnamicDataPoint)) =
                    data.GroupBy(Function(p) Math.Round(p.Displacement, 6)).
                    OrderBy(Function(g) g.Key)

                Console.WriteLine("Displacement distribution:")
                For Each group In displacementGroups.Take(10) ' Show first 10 levels
                    Console.WriteLine($"  {group.Key:F6}: {group.Count()} points")
                Next

                ' The query is deferred, so each Count() regroups the data.
                If displacementGroups.Count() > 10 Then
                    Console.WriteLine($"  ... and {displacementGroups.Count() - 10} more displacement levels")
                End If
            End If

            Console.WriteLine()
        End Sub
    End Class

End Module
