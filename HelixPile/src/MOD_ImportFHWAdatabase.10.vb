' Merges load-test curves and compacts the shared MOD_LoadTest record arrays once merging is done.
' MergeSingleContinuationTest appends the tail of one test's P/y curve onto another test.
' CleanupMergedLoadTests then drops every record whose name carries the "MERGED - DELETED" marker
' and builds a map from old to new positions. It passes that map to
' UpdateLoadTestIndexesInDesignSections so that stage references follow the moved records, and
' then filters the lateral array the same way. ReassignLoadTestIndexes repoints stages in the
' other design sections to a single new test. Each method catches its own exceptions and writes
' them to the console, so none of them rethrows.
Imports HelixPile.MOD_2D_Section
Imports HelixPile.MOD_3D_Project
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_ElementA
Imports HelixPile.MOD_Geotechnical
Imports HelixPile.MOD_LoadTest

Partial Module MOD_ImportFHWAdatabase
    ''' <summary>
    ''' Appends continuationTest points from startIndex to the end onto baseTest, keeping P and y
    ''' paired by index. For example, a base of 10 points, a continuation of 8 points and startIndex
    ''' 3 give 5 appended points at indexes 10 to 14, for 15 in total.
    ''' </summary>
    Private Sub MergeSingleContinuationTest(baseTest As MOD_LoadTest.LoadTest, continuationTest As MOD_LoadTest.LoadTest, startIndex As Integer)
        Try
            Dim pointsToAdd As Integer = continuationTest.PY.P.Length - startIndex
            ' A startIndex at or past the end of the continuation leaves baseTest unchanged.
            If pointsToAdd <= 0 Then Return

            Dim originalLength As Integer = baseTest.PY.P.Length
            Dim newTotalLength As Integer = originalLength + pointsToAdd

            ' Both arrays are grown to the same length with Preserve, so the existing points stay
            ' in place and only the new tail slots are filled.
            ReDim Preserve baseTest.PY.P(newTotalLength - 1)
            ReDim Preserve baseTest.PY.y(newTotalLength - 1)

            For i As Integer = 0 To pointsToAdd - 1
                Dim sourceIndex As Integer = startIndex + i
                Dim targetIndex As Integer = originalLength + i
                baseTest.PY.P(targetIndex) = continuationTest.PY.P(sourceIndex)
                baseTest.PY.y(targetIndex) = continuationTest.PY.y(sourceIndex)
            Next

            Console.WriteLine($"Added {pointsToAdd} points from continuation test starting at index {startIndex}")

        Catch ex As Exception
            Console.WriteLine($"Error merging single continuation test: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' For every design section except the one at DSindex, any stage whose LoadTestIndex appears in
    ''' ld is pointed at iNEW. Stages are visited from 0 up to the value GetNumberOfStages returns,
    ''' inclusive.
    ''' </summary>
    Private Sub ReassignLoadTestIndexes(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef DSindex As Integer, ByRef ld As List(Of Integer), ByRef iNEW As Integer)
        For i As Integer = 0 To DS.GetUpperBound(0)
            If i <> DSindex Then
                For j As Integer = 0 To DS(i).GetNumberOfStages
                    If ld.Contains(DS(i).Stages(j).LoadTestIndex) Then
                        DS(i).Stages(j).LoadTestIndex = iNEW
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes load tests marked as merged and keeps the rest in their original order. For example,
    ''' the records [A, "x MERGED - DELETED", C] give the mapping {0→0, 1→-1, 2→1} and the new array
    ''' [A, C].
    ''' </summary>
    Private Sub CleanupMergedLoadTests(ByRef P3 As CountryLookup.ProjectModel)
        Try
            If MOD_LoadTest.LoadTestRecords Is Nothing OrElse MOD_LoadTest.LoadTestRecords.Length = 0 Then Return
            Dim originalToNewMapping As New Dictionary(Of Integer, Integer)
            Dim newLoadTestList As New List(Of MOD_LoadTest.LoadTest)

            For i As Integer = 0 To MOD_LoadTest.LoadTestRecords.GetUpperBound(0)
                ' The marker test runs on the upper-cased name, so it ignores case. Null slots
                ' also fall into the delete branch and map to -1.
                If MOD_LoadTest.LoadTestRecords(i) IsNot Nothing AndAlso Not MOD_LoadTest.LoadTestRecords(i).Name.ToUpper().Contains("MERGED - DELETED") Then
                    originalToNewMapping(i) = newLoadTestList.Count
                    newLoadTestList.Add(MOD_LoadTest.LoadTestRecords(i))
                    Console.WriteLine($"Keeping load test {i} -> {newLoadTestList.Count - 1}: {MOD_LoadTest.LoadTestRecords(i).Name}")
                Else
                    originalToNewMapping(i) = -1
                    If MOD_LoadTest.LoadTestRecords(i) IsNot Nothing Then
                        Console.WriteLine($"Deleting load test {i}: {MOD_LoadTest.LoadTestRecords(i).Name}")
                    End If
                End If
            Next

            If newLoadTestList.Count > 0 Then
                ' The array is rebuilt before the design sections are updated, because that step
                ' reads LoadTestRecords at the new indexes.
                ReDim MOD_LoadTest.LoadTestRecords(newLoadTestList.Count - 1)
                For i As Integer = 0 To newLoadTestList.Count - 1
                    MOD_LoadTest.LoadTestRecords(i) = newLoadTestList(i)
                Next
            Else
                ' When no records survive, ReDim with -1 leaves an empty array rather than
                ' Nothing.
                ReDim MOD_LoadTest.LoadTestRecords(-1)
            End If

            UpdateLoadTestIndexesInDesignSections(P3.DesignSections, originalToNewMapping)
            CleanupLateralLoadTests(originalToNewMapping)
            ' The mapping holds one entry per original slot, so its Count equals the length of the
            ' original array.
            Console.WriteLine($"Cleanup complete. Reduced from {originalToNewMapping.Count} to {newLoadTestList.Count} load test records.")

        Catch ex As Exception
            Console.WriteLine($"Error cleaning up merged load tests: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites each stage's LoadTestIndex through indexMapping. Negative indexes and indexes
    ''' missing from the map are left as they are, and an index that maps to -1 becomes -1.
    ''' </summary>
    Private Sub UpdateLoadTestIndexesInDesignSections(designSections As SummaryTableBuilder.DesignSection(), indexMapping As Dictionary(Of Integer, Integer))
        Try
            For dsIdx As Integer = 0 To designSections.GetUpperBound(0)
                Dim ds As SummaryTableBuilder.DesignSection = designSections(dsIdx)
                Dim numStages As Integer = ds.GetNumberOfStages()

                For stageIdx As Integer = 0 To numStages
                    Dim originalIndex As Integer = ds.Stages(stageIdx).LoadTestIndex
                    If originalIndex >= 0 AndAlso indexMapping.ContainsKey(originalIndex) Then
                        Dim newIndex As Integer = indexMapping(originalIndex)
                        If newIndex >= 0 Then
                            ds.Stages(stageIdx).LoadTestIndex = newIndex
                            Dim newLoadTest As MOD_LoadTest.LoadTest = MOD_LoadTest.LoadTestRecords(newIndex)
                            Dim P_ult As Double
                            ' Settlement_Ymax is taken again from the test at its new position, so
                            ' each kept reference also gets its value refreshed from the compacted
                            ' array.
                            P_ult = newLoadTest.ReturnMaxY(5.0#)
                            ds.Stages(stageIdx).GeneralInfo.Settlement_Ymax = P_ult
                            Console.WriteLine($"Updated DS {dsIdx}, Stage {stageIdx}: LoadTestIndex {originalIndex} -> {newIndex}")
                        Else
                            ds.Stages(stageIdx).LoadTestIndex = -1
                            Console.WriteLine($"Warning: DS {dsIdx}, Stage {stageIdx} referenced deleted load test {originalIndex}")
                        End If
                    End If
                Next
            Next

        Catch ex As Exception
            Console.WriteLine($"Error updating load test indexes in design sections: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Filters LoadTestRecordsLat by the same name marker, independently of the axial array. Kept
    ''' records are packed together in order, and the positions they move to are not recorded
    ''' anywhere.
    ''' </summary>
    Private Sub CleanupLateralLoadTests(indexMapping As Dictionary(Of Integer, Integer))
        Try
            If MOD_LoadTest.LoadTestRecordsLat IsNot Nothing AndAlso MOD_LoadTest.LoadTestRecordsLat.Length > 0 Then
                Dim newLateralLoadTestList As New List(Of MOD_LoadTest.LoadTest)

                For i As Integer = 0 To MOD_LoadTest.LoadTestRecordsLat.GetUpperBound(0)
                    If MOD_LoadTest.LoadTestRecordsLat(i) IsNot Nothing AndAlso Not MOD_LoadTest.LoadTestRecordsLat(i).Name.ToUpper().Contains("MERGED - DELETED") Then
                        newLateralLoadTestList.Add(MOD_LoadTest.LoadTestRecordsLat(i))
                        Console.WriteLine($"Keeping lateral load test {i} -> {newLateralLoadTestList.Count - 1}: {MOD_LoadTest.LoadTestRecordsLat(i).Name}")
                    ElseIf MOD_LoadTest.LoadTestRecordsLat(i) IsNot Nothing Then
                        Console.WriteLine($"Deleting lateral load test {i}: {MOD_LoadTest.LoadTestRecordsLat(i).Name}")
                    End If
                Next

                If newLateralLoadTestList.Count > 0 Then
                    ReDim MOD_LoadTest.LoadTestRecordsLat(newLateralLoadTestList.Count - 1)
                    For i As Integer = 0 To newLateralLoadTestList.Count - 1
                        MOD_LoadTest.LoadTestRecordsLat(i) = newLateralLoadTestList(i)
                    Next
                Else
                    ' An all-deleted lateral array becomes empty rather than Nothing, which
                    ' matches how the axial array is handled.
                    ReDim MOD_LoadTest.LoadTestRecordsLat(-1)
                End If

                Console.WriteLine($"Lateral load tests: reduced to {newLateralLoadTestList.Count} records")
            End If

        Catch ex As Exception
            Console.WriteLine($"Error cleaning up lateral load tests: {ex.Message}")
        End Try
    End Sub
End Module
