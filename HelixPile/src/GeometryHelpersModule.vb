' Supplies array and list helpers for numeric data, plus a three-point quadratic fit. Most array
' routines take their arguments ByRef, so the resizing helpers replace the caller's array in place
' through ReDim or ReDim Preserve. These are the insert, remove-column, remove-duplicates and
' column-extract routines. Many routines wrap their body in a Try block with an empty Catch, so an
' out-of-range index or a Nothing argument ends the routine quietly. The routine then keeps
' whatever result or partial change it had reached at that point. Some helpers build on others:
' Array_removeDuplicate trims the array after Array_removeDuplicates compacts it, and
' InsertXpointInArray delegates to Array_InsertPoint.
Partial Friend Module GeometryHelpers


    ''' <summary>
    ''' Returns the minimum from startIndex to the end. startIndex is first clamped to the upper
    ''' bound, and that clamped value is written back to the caller's variable. Example: with four
    ''' elements and startIndex 10, startIndex becomes 3 and the result is values(3).
    ''' </summary>
    Public Function Array_FindMin(ByRef values() As Double, ByRef startIndex As Integer) As Double
        Try
            Dim index As Integer

            startIndex = Math.Min(startIndex, values.GetUpperBound(0))
            Array_FindMin = values(startIndex)
            ' The seed element is compared again on the first pass, which leaves the running
            ' minimum unchanged.
            For index = Math.Max(0, startIndex) To values.GetUpperBound(0)
                Array_FindMin = Math.Min(Array_FindMin, values(index))
            Next index

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the minimum of one column over every row, where rows are dimension 0.
    ''' </summary>
    Public Function Array_FindMin(ByRef values(,) As Double, ByRef column As Integer) As Double
        Try
            Dim row As Integer

            Array_FindMin = values(0, column)
            For row = 0 To values.GetUpperBound(0)
                Array_FindMin = Math.Min(Array_FindMin, values(row, column))
            Next row

        Catch ex As Exception
        End Try
    End Function

    Public Function Array_FindMax(ByRef values() As Double) As Double
        Try
            Dim index As Integer

            Array_FindMax = values(0)
            For index = 0 To values.GetUpperBound(0)
                Array_FindMax = Math.Max(Array_FindMax, values(index))
            Next index

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the maximum of one column over every row, where rows are dimension 0.
    ''' </summary>
    Public Function Array_FindMax(ByRef values(,) As Double, ByRef column As Integer) As Double
        Try
            Dim row As Integer

            Array_FindMax = values(0, column)
            For row = 0 To values.GetUpperBound(0)
                Array_FindMax = Math.Max(Array_FindMax, values(row, column))
            Next row

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' The seed is values(0) as stored, and each element's absolute value is compared against the
    ''' running result. Example: {-5, 2} starts at -5, takes 5, and stays at 5.
    ''' </summary>
    Public Function Array_FindMaxABS(ByRef values() As Double) As Double
        Try
            Dim index As Integer

            Array_FindMaxABS = values(0)
            For index = 0 To values.GetUpperBound(0)
                Array_FindMaxABS = Math.Max(Array_FindMaxABS, Math.Abs(values(index)))
            Next index

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the index of the first largest element; later equal values do not replace it because
    ''' the test is strictly greater. The result stays -1 only when reading values(0) fails, for
    ''' example for an empty or Nothing array, because the Catch keeps the initial value.
    ''' </summary>
    Public Function Array_FindMaxPoint(ByRef values() As Double) As Integer
        Dim maxValue As Double
        Dim index As Integer

        Array_FindMaxPoint = -1

        Try
            maxValue = values(0)

            Array_FindMaxPoint = 0
            For index = 0 To values.GetUpperBound(0)
                If values(index) > maxValue Then
                    Array_FindMaxPoint = index
                    maxValue = values(index)
                End If
            Next index

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Mirrors Array_FindMaxPoint: it returns the first index of the smallest value, or -1 when
    ''' values(0) cannot be read.
    ''' </summary>
    Public Function Array_FindMinPoint(ByRef values() As Double) As Integer
        Dim minValue As Double
        Dim index As Integer

        Array_FindMinPoint = -1

        Try
            minValue = values(0)

            Array_FindMinPoint = 0
            For index = 0 To values.GetUpperBound(0)
                If values(index) < minValue Then
                    Array_FindMinPoint = index
                    minValue = values(index)
                End If
            Next index

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Grows the array by one slot, shifts the later elements up, and writes value at position.
    ''' Example: {1,2,3} with value 9 at position 1 copies 3, then 2, upward and ends as {1,9,2,3}.
    ''' A position equal to the old length appends, because the shift loop does not run. A negative
    ''' position leaves the array untouched.
    ''' </summary>
    Public Function Array_InsertPoint(ByRef values() As Double, ByRef value As Double, ByRef position As Integer)
        Try
            Dim index As Integer
            Dim upperBound As Integer

            upperBound = values.GetUpperBound(0)

            If position >= 0 Then

                upperBound = upperBound + 1

                ReDim Preserve values(upperBound)

                ' Walks downward so that each element is copied before the slot above it is
                ' overwritten.
                For index = upperBound To position + 1 Step -1
                    values(index) = values(index - 1)
                Next index
                values(position) = value
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Integer version of the same insertion.
    ''' </summary>
    Public Function Array_InsertPoint(ByRef values() As Integer, ByRef value As Integer, ByRef position As Integer)
        Try
            Dim index As Integer
            Dim upperBound As Integer

            upperBound = values.GetUpperBound(0)

            If position >= 0 Then

                upperBound = upperBound + 1

                ReDim Preserve values(upperBound)

                For index = upperBound To position + 1 Step -1
                    values(index) = values(index - 1)
                Next index
                values(position) = value
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' String version of the same insertion.
    ''' </summary>
    Public Function Array_InsertPoint(ByRef values() As String, ByRef value As String, ByRef position As Integer)
        Try
            Dim index As Integer
            Dim upperBound As Integer

            upperBound = values.GetUpperBound(0)

            If position >= 0 Then

                upperBound = upperBound + 1

                ReDim Preserve values(upperBound)

                For index = upperBound To position + 1 Step -1
                    values(index) = values(index - 1)
                Next index
                values(position) = value
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Boolean version of the same insertion.
    ''' </summary>
    Public Function Array_InsertPoint(ByRef values() As Boolean, ByRef value As Boolean, ByRef position As Integer)
        Try
            Dim index As Integer
            Dim upperBound As Integer

            upperBound = values.GetUpperBound(0)

            If position >= 0 Then

                upperBound = upperBound + 1

                ReDim Preserve values(upperBound)

                For index = upperBound To position + 1 Step -1
                    values(index) = values(index - 1)
                Next index
                values(position) = value
            End If

        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Scales every element in place; a Nothing or empty list is left alone.
    ''' </summary>
    Public Sub ListMultiplyByVal(ByRef values As Collections.Generic.List(Of Double), ByRef factor As Double)

        Dim index As Integer


        If values Is Nothing Then
            Exit Sub
        End If
        If values.Count = 0 Then
            Exit Sub
        End If

        For index = 0 To values.Count - 1
            values(index) *= factor
        Next index

    End Sub

    ''' <summary>
    ''' Adds amount to every element in place, with the same Nothing and empty checks.
    ''' </summary>
    Public Sub ListAddVal(ByRef values As Collections.Generic.List(Of Double), ByRef amount As Double)

        Dim index As Integer


        If values Is Nothing Then
            Exit Sub
        End If
        If values.Count = 0 Then
            Exit Sub
        End If

        For index = 0 To values.Count - 1
            values(index) += amount
        Next index

    End Sub

    ''' <summary>
    ''' Sums absolute values, so {-2, 3} gives 5; a Nothing or empty list gives 0.
    ''' </summary>
    Public Function ListSumABS(ByRef values As Collections.Generic.List(Of Double)) As Double

        Dim index As Integer
        Dim total As Double

        If values Is Nothing Then
            ListSumABS = 0
            Exit Function
        End If

        total = 0

        For index = 0 To values.Count - 1
            total += Math.Abs(values(index))
        Next

        ListSumABS = total

    End Function

    ''' <summary>
    ''' Copies a one-dimensional array into one column of target, row by row. target is not resized,
    ''' so it needs at least as many rows as source has elements; rows beyond source's length keep
    ''' their values.
    ''' </summary>
    Public Function Array_TransferSingleRowToDoubleArray(ByRef source() As Object, ByRef target(,) As Object, ByVal column As Integer)
        Try
            Dim i As Integer

            For i = 0 To source.GetUpperBound(0)
                target(i, column) = source(i)
            Next i

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Double version of the same column copy.
    ''' </summary>
    Public Sub Array_TransferSingleRowToDoubleArray(ByRef source() As Double, ByRef target(,) As Double, ByVal column As Integer)
        Try
            Dim i As Integer
            Dim ub As Integer = source.GetUpperBound(0)

            For i = 0 To ub
                target(i, column) = source(i)
            Next i

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Extracts one column into target. target is first reallocated to the row count, so the
    ''' caller's previous array and its contents are replaced.
    ''' </summary>
    Public Sub Array_TransferDoubleRowToSingle(ByRef source(,) As Double, ByRef target() As Double, ByVal column As Integer)
        Try
            Dim i As Integer
            Dim UB As Integer = source.GetUpperBound(0)

            ReDim target(UB)

            For i = 0 To UB
                target(i) = source(i, column)
            Next i

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Boolean version of the column extraction.
    ''' </summary>
    Public Sub Array_TransferBoolean2RowToSingle(ByRef source(,) As Boolean, ByRef target() As Boolean, ByVal column As Integer)
        Try
            Dim i As Integer
            Dim UB As Integer = source.GetUpperBound(0)

            ReDim target(UB)

            For i = 0 To UB
                target(i) = source(i, column)
            Next i

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Deletes a column by shifting every later column one place left in each row and then dropping
    ''' the last column. Example: with three columns and column 0 removed, the old columns 1 and 2
    ''' become columns 0 and 1.
    ''' </summary>
    Public Sub Array2by2_RemoveJitem(ByRef values(,) As Boolean, ByVal column As Integer)

        Try
            Dim i As Integer
            Dim X As Integer
            Dim rowBound As Integer = values.GetUpperBound(0)
            Dim columnBound As Integer = values.GetUpperBound(1)

            For i = 0 To rowBound
                For X = column To columnBound - 1
                    values(i, X) = values(i, X + 1)
                Next
            Next

            ' ReDim Preserve may change only the last dimension, which here is the column
            ' dimension, so the row count stays the same.
            ReDim Preserve values(rowBound, columnBound - 1)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Double version of the column removal.
    ''' </summary>
    Public Sub Array2by2_RemoveJitem(ByRef values(,) As Double, ByVal column As Integer)

        Try
            Dim i As Integer
            Dim X As Integer
            Dim rowBound As Integer = values.GetUpperBound(0)
            Dim columnBound As Integer = values.GetUpperBound(1)

            For i = 0 To rowBound
                For X = column To columnBound - 1
                    values(i, X) = values(i, X + 1)
                Next
            Next

            ReDim Preserve values(rowBound, columnBound - 1)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Exchange sort using O(n²) comparisons. Each position is compared with every later position,
    ''' and the pair goes through SwapValues whenever it is out of the requested order. After the
    ''' outer pass for index, that slot holds the largest value (descending) or the smallest value
    ''' (ascending) of those remaining.
    ''' </summary>
    Public Sub Array_Sort(ByRef values() As Double, ByVal descending As Boolean)

        Dim index As Integer
        Dim other As Integer
        Dim upperBound As Integer

        upperBound = values.GetUpperBound(0)

        ' A single element needs no sorting. An empty array has upper bound -1, so both loops are
        ' skipped anyway.
        If upperBound = 0 Then Exit Sub

        If descending Then
            For index = 0 To upperBound - 1
                For other = index + 1 To upperBound
                    If values(index) < values(other) Then
                        SwapValues(values(index), values(other))
                    End If
                Next other
            Next index
        Else
            For index = 0 To upperBound - 1
                For other = index + 1 To upperBound
                    If values(index) > values(other) Then
                        SwapValues(values(index), values(other))
                    End If
                Next other
            Next index
        End If

    End Sub
    ''' <summary>
    ''' Removes repeated values and keeps the first occurrence of each in its original order.
    ''' Array_removeDuplicates compacts the unique values to the front and returns the number of
    ''' duplicates, and the array is then cut by that count.
    ''' </summary>
    Public Sub Array_removeDuplicate(ByRef values() As Double)

        Dim M As Integer, size As Integer

        If values Is Nothing Then Exit Sub

        ' Read before compaction, because the shrink target is computed from the original upper
        ' bound.
        size = values.GetUpperBound(0)

        M = Array_removeDuplicates(values)

        If M > 0 Then
            ' Upper bound size - M keeps exactly Length - M elements, which are the compacted
            ' unique values.
            ReDim Preserve values(size - M)
        End If

    End Sub
    ''' <summary>
    ''' Makes a single pass with a Hashtable of values already seen. Each new value moves back by
    ''' the number of duplicates found so far, and duplicate or vacated slots get a filler from
    ''' BinaryResources. Example: {1,2,1,3} flags index 2 (M = 1), moves 3 to index 2 and fills
    ''' index 3, returning 1. The array is passed ByVal but is the same object, so the caller sees
    ''' the changes.
    ''' </summary>
    Public Function Array_removeDuplicates(ByVal values As System.Array) As Integer

        Dim i As Integer, M As Integer
        Dim TEMP As Object
        ' The capacity is the length scaled by a factor read from BinaryResources; it only sizes
        ' the table.
        Dim hash As New Hashtable(values.Length * BinaryResources.GetInt(3))

        For i = 0 To values.Length - 1
            TEMP = values.GetValue(i)
            ' Boxed Doubles compare by value, so an equal number is found wherever it first
            ' appeared.
            If hash.Contains(TEMP) Then
                'remove the item that is a duplicate
                values.SetValue(BinaryResources.GetInt(6008), i)
                M += 1
            Else
                hash.Add(TEMP, BinaryResources.GetInt(6008))
                If M > 0 Then
                    'move the item back over the removed duplicates
                    values.SetValue(TEMP, i - M)
                    'clear its old position
                    values.SetValue(BinaryResources.GetInt(6008), i)
                End If
            End If
        Next

        Return M

    End Function
    ''' <summary>
    ''' Sorts with the default comparer and then deletes neighbours whose ToString text matches, so
    ''' different objects with identical text count as duplicates. Walking backward keeps the
    ''' indexes of unvisited items valid after each RemoveAt.
    ''' </summary>
    Public Sub ArrayList_RemoveDuplicates(ByRef items As System.Collections.ArrayList)

        Dim i As Integer

        items.Sort()

        For i = items.Count - 1 To 1 Step -1
            If items(i).ToString = items(i - 1).ToString Then
                items.RemoveAt(i)
            End If
        Next

        Exit Sub

    End Sub

    ''' <summary>
    ''' Same exchange sort as Array_Sort, but every swap in values is mirrored in companion, so
    ''' companion(i) travels with values(i). companion needs at least as many elements as values.
    ''' Passing the original positions as companion yields the sort permutation.
    ''' </summary>
    Public Sub Array_Sort_With2ndArray(ByRef values() As Double, ByRef companion() As Integer, ByVal descending As Boolean)

        Dim index As Integer
        Dim upperBound As Integer
        Dim other As Integer

        upperBound = values.GetUpperBound(0)

        If upperBound = 0 Then Exit Sub

        If descending Then
            For index = 0 To upperBound - 1
                For other = index + 1 To upperBound
                    If values(index) < values(other) Then
                        SwapValues(values(index), values(other))
                        SwapValues(companion(index), companion(other))
                    End If
                Next other
            Next index
        Else
            For index = 0 To upperBound - 1
                For other = index + 1 To upperBound
                    If values(index) > values(other) Then
                        SwapValues(values(index), values(other))
                        SwapValues(companion(index), companion(other))
                    End If
                Next other
            Next index
        End If

    End Sub
    ''' <summary>
    ''' Inserts value into a monotonic array where it keeps the order, but only when it lies
    ''' strictly between the first and last elements. Example: {0,10,20} with 15 matches at X = 1
    ''' and becomes {0,10,15,20}. No insertion happens for a value equal to an element, a value out
    ''' of range, a single element, or equal ends.
    ''' </summary>
    Public Sub InsertXpointInArray(ByRef values() As Double, ByRef value As Double)

        Dim X As Integer, m As Integer

        If values Is Nothing Then
            Exit Sub
        End If

        m = values.GetUpperBound(0)
        If m = 0 Then
            Exit Sub
        End If

        ' The direction is judged from the two end elements only.
        If values(0) < values(m) Then

            'ordered increasing order
            If value <= values(0) Then
                Exit Sub
            End If

            If value >= values(m) Then
                Exit Sub
            End If

            ' The bound m is fixed when the loop starts. After an insertion the next comparison
            ' meets the inserted value itself, and the strict tests keep it from matching again.
            For X = 0 To m - 1
                If value > values(X) And value < values(X + 1) Then
                    Array_InsertPoint(values, value, X + 1)
                End If
            Next X

            Exit Sub

        End If

        If values(0) > values(m) Then

            'ordered decreasing order
            If value >= values(0) Then
                Exit Sub
            End If

            If value <= values(m) Then
                Exit Sub
            End If

            For X = 0 To m - 1
                If value < values(X) And value > values(X + 1) Then
                    Array_InsertPoint(values, value, X + 1)
                End If
            Next X

            Exit Sub

        End If

    End Sub
    ''' <summary>
    ''' Converts the array to a list with the GraphDrawing2 helpers, inserts a copy of point at
    ''' position, and copies the list back into points. When points is Nothing or empty, position is
    ''' ignored and the point becomes the only element. List.Insert accepts positions 0 through
    ''' Count, and Count appends.
    ''' </summary>
    Public Sub InsertDpointInArray(ByVal point As GraphDrawing2.DataPoint, ByRef points() As GraphDrawing2.DataPoint, ByRef position As Integer)

        Dim m As Integer
        Dim pointList As New Collections.Generic.List(Of GraphDrawing2.DataPoint)

        m = -1
        If Not points Is Nothing Then
            m = points.GetUpperBound(0)
        End If

        If m >= 0 Then
            GraphDrawing2.DpointArrayCopyToList(points, pointList)
            pointList.Insert(position, New GraphDrawing2.DataPoint With {.X = point.X, .Y = point.Y})
        Else
            pointList.Add(New GraphDrawing2.DataPoint With {.X = point.X, .Y = point.Y})
        End If

        GraphDrawing2.DpointListCopyToArray(pointList, points)

    End Sub
    ''' <summary>
    ''' Returns a new path that ends at the point with the greatest X and drops every point after
    ''' it. Example: X values 0, 3, 7, 4, 2 peak at index 2, so points 0 through 2 are returned. On
    ''' ties the earliest maximum wins because the test is strictly greater. The points are rebuilt
    ''' from X and Y only.
    ''' </summary>
    Public Function RemoveXReversalsFromPath(ByRef path As Collections.Generic.List(Of GraphDrawing2.DataPoint)) As Collections.Generic.List(Of GraphDrawing2.DataPoint)

        Dim X As Integer, maxIndex As Integer
        Dim maxX As Double
        Dim result As Collections.Generic.List(Of GraphDrawing2.DataPoint)

        result = New Collections.Generic.List(Of GraphDrawing2.DataPoint)

        If path.Count > 0 Then
            result.Add(New GraphDrawing2.DataPoint With {.X = path(0).X, .Y = path(0).Y})
        End If

        ' The starting threshold comes from BinaryResources. If no X exceeds it, maxIndex stays -1
        ' and the result holds only the first point.
        maxX = BinaryResources.GetDouble(683)
        maxIndex = -1
        For X = 0 To path.Count - 1
            If path(X).X > maxX Then
                maxX = path(X).X
                maxIndex = X
            End If
        Next X

        ' Starts at 1 because point 0 was already added above.
        For X = 1 To maxIndex
            result.Add(New GraphDrawing2.DataPoint With {.X = path(X).X, .Y = path(X).Y})
        Next X

        Return result

    End Function

    ''' <summary>
    ''' The Double value converts to Integer through Visual Basic's implicit conversion, which
    ''' rounds half to even, so 2.5 gives 2.
    ''' </summary>
    Public Sub ArraySetVal(ByRef values() As Integer, ByVal value As Double)

        Dim X As Integer
        Dim m As Integer
        If values Is Nothing Then
            Exit Sub
        End If
        m = values.GetUpperBound(0)
        For X = 0 To m
            values(X) = value
        Next X

    End Sub
    Public Sub ArraySetVal(ByRef values() As Double, ByVal value As Double)

        Dim X As Integer
        Dim m As Integer
        If values Is Nothing Then
            Exit Sub
        End If
        m = values.GetUpperBound(0)
        For X = 0 To m
            values(X) = value
        Next X

    End Sub
    ''' <summary>
    ''' Under Visual Basic's conversion rules, value 0 gives False and any other value gives True.
    ''' </summary>
    Public Sub ArraySetVal(ByRef values() As Boolean, ByVal value As Double)

        Dim X As Integer
        Dim m As Integer

        If values Is Nothing Then
            Exit Sub
        End If
        m = values.GetUpperBound(0)
        For X = 0 To m
            values(X) = value
        Next X

    End Sub
    ''' <summary>
    ''' Plain sum of the elements; Nothing gives 0.
    ''' </summary>
    Public Function ArraySum(ByRef values() As Double) As Double

        Dim X As Integer
        Dim total As Double

        If values Is Nothing Then
            ArraySum = 0
            Exit Function
        End If

        total = 0


        For X = 0 To values.GetUpperBound(0)
            total = total + values(X)
        Next X

        ArraySum = total

    End Function

    ''' <summary>
    ''' Fills every cell in both dimensions; Nothing is left alone.
    ''' </summary>
    Public Sub DoubleArraySetVal(ByRef values(,) As Double, ByVal value As Double)

        Dim X As Integer
        Dim column As Integer

        If values Is Nothing Then
            Exit Sub
        End If


        For X = 0 To values.GetUpperBound(0)
            For column = 0 To values.GetUpperBound(1)
                values(X, column) = value
            Next column
        Next X

    End Sub
    ''' <summary>
    ''' Sorts ascending so that equal values become neighbours, then deletes from the end backward
    ''' so RemoveAt never shifts an element still to be checked. Example: {3,1,3,2} sorts to
    ''' {1,2,3,3} and ends as {1,2,3}. The caller's original order is lost.
    ''' </summary>
    Public Sub ListRemoveDuplicates(ByRef values As Collections.Generic.List(Of Double))

        Dim X As Integer

        values.Sort()

        For X = values.Count - 1 To 1 Step -1
            If values(X) = values(X - 1) Then
                values.RemoveAt(X)
            End If
        Next

        Exit Sub

    End Sub
    ''' <summary>
    ''' Integer version: sorts, then removes adjacent equal values.
    ''' </summary>
    Public Sub ListRemoveDuplicates(ByRef values As Collections.Generic.List(Of Integer))

        Dim X As Integer

        values.Sort()

        For X = values.Count - 1 To 1 Step -1
            If values(X) = values(X - 1) Then
                values.RemoveAt(X)
            End If
        Next

        Exit Sub

    End Sub
    ''' <summary>
    ''' String version: sorts, then removes adjacent equal strings.
    ''' </summary>
    Public Sub ListRemoveDuplicates(ByRef values As Collections.Generic.List(Of String))

        Dim X As Integer

        values.Sort()

        For X = values.Count - 1 To 1 Step -1
            If values(X) = values(X - 1) Then
                values.RemoveAt(X)
            End If
        Next

        Exit Sub

    End Sub
    ''' <summary>
    ''' Unlike the numeric overloads this one does not sort, so only consecutive repeats collapse
    ''' and the path order is kept: A, A, B, A becomes A, B, A. Two points match only when both X
    ''' and Y are exactly equal.
    ''' </summary>
    Public Sub ListRemoveDuplicates(ByRef values As Collections.Generic.List(Of GraphDrawing2.DataPoint))

        Dim X As Integer

        For X = values.Count - 1 To 1 Step -1
            If values(X).X = values(X - 1).X And values(X).Y = values(X - 1).Y Then
                values.RemoveAt(X)
            End If
        Next

        Exit Sub

    End Sub
    ''' <summary>
    ''' Same consecutive-repeat removal for Vertex lists, compared on x and y.
    ''' </summary>
    Public Sub ListRemoveDuplicates(ByRef values As Collections.Generic.List(Of DeepExLink.Vertex))

        Dim X As Integer

        For X = values.Count - 1 To 1 Step -1
            If values(X).x = values(X - 1).x And values(X).y = values(X - 1).y Then
                values.RemoveAt(X)
            End If
        Next

        Exit Sub

    End Sub

    ''' <summary>
    ''' Mean of all elements: {2,4,6} sums to 12 and divides by 3 to give 4. An empty list returns
    ''' the default 0.
    ''' </summary>
    Public Function List_FindAverage(ByRef values As System.Collections.Generic.List(Of Double)) As Double

        Dim X As Integer, lastIndex As Integer

        If values.Count < 1 Then Exit Function

        lastIndex = values.Count - 1
        For X = 0 To lastIndex
            List_FindAverage += values(X)
        Next
        List_FindAverage /= (lastIndex + 1)

    End Function
    ''' <summary>
    ''' Mean over firstIndex through lastIndex inclusive, where itemCount counts the visited
    ''' elements. Example: {2,4,6,8} with bounds 1 and 2 gives (4+6)/2 = 5. Only the empty list is
    ''' checked, so the bounds must lie within the list.
    ''' </summary>
    Public Function List_FindAverage(ByRef values As System.Collections.Generic.List(Of Double), ByVal firstIndex As Integer, ByVal lastIndex As Integer) As Double

        Dim X As Integer, itemCount As Integer

        If values.Count < 1 Then Exit Function

        itemCount = 0
        For X = firstIndex To lastIndex
            List_FindAverage += values(X)
            itemCount += 1
        Next
        List_FindAverage /= itemCount

    End Function
    ''' <summary>
    ''' Largest element; an empty list returns the default 0.
    ''' </summary>
    Public Function List_FindMAX(ByRef values As System.Collections.Generic.List(Of Double)) As Double
        Dim X As Integer
        If values.Count < 1 Then Exit Function
        List_FindMAX = values(0)
        For X = 0 To values.Count - 1
            List_FindMAX = Math.Max(List_FindMAX, values(X))
        Next
    End Function
    ''' <summary>
    ''' Works in Double and converts back with CInt; an empty list returns 0.
    ''' </summary>
    Public Function List_FindMAX(ByRef values As System.Collections.Generic.List(Of Integer)) As Integer
        Dim X As Integer
        Dim Max As Double
        If values.Count < 1 Then Return CInt(Max)
        Max = values(0)
        For X = 0 To values.Count - 1
            Max = Math.Max(Max, values(X))
        Next
        Return CInt(Max)
    End Function

    ''' <summary>
    ''' Smallest element; an empty list returns the default 0.
    ''' </summary>
    Public Function List_FindMIN(ByRef values As System.Collections.Generic.List(Of Double)) As Double

        Dim X As Integer

        If values.Count < 1 Then Exit Function

        List_FindMIN = values(0)
        For X = 0 To values.Count - 1
            List_FindMIN = Math.Min(List_FindMIN, values(X))
        Next X

    End Function

    ''' <summary>
    ''' Returns the indexes of elements equal to target. A negative decimals, the default, requires
    ''' exact equality. Otherwise both sides are rounded with Math.Round, which rounds midpoints to
    ''' even, before comparing. Example: {1.234, 1.236} with target 1.24 and decimals 2 round to
    ''' 1.23 and 1.24, returning {1}.
    ''' </summary>
    Public Function ListSameValueIndexes(ByRef values As Collections.Generic.List(Of Double), ByRef target As Double, Optional ByVal decimals As Integer = -1) As Collections.Generic.List(Of Integer)

        Dim X As Integer
        Dim m As New List(Of Integer)

        If values.Count = 0 Then
            Return m
        End If


        If decimals < 0 Then
            For X = 0 To values.Count - 1
                If values(X) = target Then
                    m.Add(X)
                End If
            Next
        Else
            For X = 0 To values.Count - 1
                If Math.Round(values(X), decimals) = Math.Round(target, decimals) Then
                    m.Add(X)
                End If
            Next
        End If

        ListSameValueIndexes = m

    End Function

    ''' <summary>
    ''' Returns the index of the first True, or -1 when there is none or flags is Nothing.
    ''' </summary>
    Public Function BooleanArrayReturnFirstTrue(ByRef flags() As Boolean) As Integer

        Dim X As Integer

        If flags Is Nothing Then
            BooleanArrayReturnFirstTrue = -1
            Exit Function
        End If
        ' An empty array returns -1.
        If flags.GetUpperBound(0) < 0 Then
            BooleanArrayReturnFirstTrue = -1
            Exit Function
        End If

        For X = 0 To flags.GetUpperBound(0)
            If flags(X) Then
                BooleanArrayReturnFirstTrue = X
                Exit Function
            End If
        Next X

        BooleanArrayReturnFirstTrue = -1

    End Function
    ''' <summary>
    ''' Returns the index of the first element strictly greater than zero, so zeros are skipped; -1
    ''' when there is none.
    ''' </summary>
    Public Function ArrayFind1stPositiveIndex(ByRef values() As Double) As Integer

        Dim X As Integer

        For X = 0 To values.GetUpperBound(0)
            If values(X) > 0 Then
                ArrayFind1stPositiveIndex = X
                Exit Function
            End If
        Next X

        ArrayFind1stPositiveIndex = -1

    End Function
    ''' <summary>
    ''' Fits y = coefA·x² + coefB·x + coefC through three points. Subtracting the second point's
    ''' equation from the other two removes coefC, and eliminating coefB between the results gives
    ''' coefA; back-substitution then gives coefB and coefC. Example: (0,1), (1,2), (2,5) give coefA
    ''' = 2/2 = 1, coefB = 0 and coefC = 1. The three x values must be distinct.
    ''' </summary>
    Public Sub QUADRATIC_Fit(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByRef coefA As Double, ByRef coefB As Double, ByRef coefC As Double)

        coefA = ((y1 - y2) * (x3 - x2) - (y3 - y2) * (x1 - x2)) / ((x1 ^ 2 - x2 ^ 2) * (x3 - x2) - (x3 ^ 2 - x2 ^ 2) * (x1 - x2))
        coefB = (y1 - y2 - coefA * (x1 ^ 2 - x2 ^ 2)) / (x1 - x2)
        coefC = y1 - coefA * x1 ^ 2 - coefB * x1

    End Sub


End Module
