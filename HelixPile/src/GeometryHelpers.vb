' Collects array helpers that remove elements by index, copy with an optional cap on the last
' index, reverse, scale, offset, average and find extremes. It also holds two parity tests, a
' search for either of two decoded markers, and module-level strings and a character built at
' initialization from TextDecoder and BinaryResources. Arrays are passed ByRef so a helper can
' replace the caller's array with a resized copy from ReDim or with Nothing. The multi-index
' removals call Array_RemoveItem once per index, and the reversals snapshot their input through
' Array_Copy before writing back. Most helpers swallow exceptions, leaving the array unchanged or
' returning the function's default value.
Imports System.Math

Partial Module GeometryHelpers
    ''' <summary>
    ''' Each public string here is produced by TextDecoder.Decode from a literal and a numeric key
    ''' when the module's shared fields are initialized, so the values stay fixed for the rest of
    ''' the run.
    ''' </summary>
    Public ConfigTextOne As String = TextDecoder.Decode("Làm mới", 60175)
    Public ConfigTextTwo As String = TextDecoder.Decode("Làm mới thủy văn mạng lưới: dòng chảy, cao độ mực nước", 59165)
    Public ConfigTextThree As String = TextDecoder.Decode("Làm mới phân tích ngập", 59171)
    Public ConfigTextFour As String = TextDecoder.Decode("Phương rơi tự do", 59186)
    Public PrimaryLabel As String = TextDecoder.Decode("TVMD2", 57507)
    Public SecondaryLabel As String = TextDecoder.Decode("Thông số vẽ", 57950)
    Public ConfigTextSeven As String = TextDecoder.Decode("Xóa mạng và phân tích thủy văn, thủy lực", 62784)
    Public CaptionText As String = TextDecoder.Decode("Làm mới mức nước", 62961)
    Public ConfigTextNine As String = TextDecoder.Decode("Cập nhật kết quả thủy văn", 58715)
    Public ConfigTextTen As String = TextDecoder.Decode("Vector quy trình", 61916)
    Public ConfigTextEleven As String = TextDecoder.Decode("Thêm bản đồ trực tuyến", 60934)
    Public ConfigTextTwelve As String = TextDecoder.Decode("Khẩu độ cột", 59117)
    Public ConfigTextThirteen As String = TextDecoder.Decode("Đê từ không gian 3 chiều", 57750)
    Public ConfigTextFourteen As String = TextDecoder.Decode("Loại giữ lại", 60224)
    Public ConfigTextFifteen As String = TextDecoder.Decode("Trung bình", 57360)
    Public ConfigTextSixteen As String = TextDecoder.Decode("Gần nhất", 57375)
    Public ConfigTextSeventeen As String = TextDecoder.Decode("Sông cắt", 63075)
    Public ConfigTextEighteen As String = TextDecoder.Decode("Đóng (1 nét)", 57407)
    ''' <summary>
    ''' The first marker IndexOfGetDaggerSymbol looks for; as a field it is decoded once rather than
    ''' on every call.
    ''' </summary>
    Public DaggerSearchText As String = TextDecoder.Decode("‡", 62868)
    ''' <summary>
    ''' A single character whose code is the integer BinaryResources returns for 397, converted by
    ''' Chr when the module initializes.
    ''' </summary>
    Public SymbolCharText As String = Chr(BinaryResources.GetInt(397))
    ''' <summary>
    ''' Returns the position of the first DaggerSearchText at or after startIndex. Only when there
    ''' is none does it return the first position of a second decoded marker, or -1 when neither
    ''' occurs. A second-marker hit that comes before a later DaggerSearchText is therefore ignored.
    ''' String.IndexOf throws when text is Nothing or startIndex lies beyond text's length, and
    ''' nothing here catches it.
    ''' </summary>
    Public Function IndexOfGetDaggerSymbol(ByRef text As String, ByRef startIndex As Integer) As Integer
        Dim result As Integer
        Dim position As Integer = text.IndexOf(DaggerSearchText, startIndex)
        If position >= 0 Then
            result = position
        Else
            ' Unlike the first marker, this one is decoded again on every call that reaches the
            ' fallback.
            position = text.IndexOf(TextDecoder.Decode("+", 58143), startIndex)
            If position >= 0 Then result = position Else result = -1
        End If
        Return result
    End Function
    ''' <summary>
    ''' Divides value by the double BinaryResources returns for 11 and rounds the quotient with
    ''' CInt, which rounds halves to the even neighbour. It then multiplies by the integer returned
    ''' for 3 and checks that the original value comes back. value is ByRef but never written.
    ''' </summary>
    Public Function IsEven(ByRef value As Integer) As Boolean
        Dim result As Boolean
        If CInt(value / BinaryResources.GetDouble(11)) * BinaryResources.GetInt(3) = value Then result = True Else result = False
        Return result
    End Function
    ''' <summary>
    ''' Same arithmetic as IsEven with the outcomes swapped, so for any value the two functions
    ''' return opposite results.
    ''' </summary>
    Public Function IsOdd(ByRef value As Integer) As Boolean
        Dim result As Boolean
        If CInt(value / BinaryResources.GetDouble(11)) * BinaryResources.GetInt(3) = value Then result = False Else result = True
        Return result
    End Function
    ''' <summary>
    ''' Deletes the element at index by shifting every later element down one slot, then shrinks the
    ''' array with ReDim Preserve, which hands the caller a shorter array through ByRef. Example:
    ''' {10, 20, 30, 40} with index 1 has upper 3; the loop copies 30 to slot 1 and 40 to slot 2,
    ''' and the resize leaves {10, 30, 40}. A negative index, an index past the upper bound or an
    ''' empty array changes nothing. A Nothing array throws inside the Try and is ignored.
    ''' </summary>
    Public Sub Array_RemoveItem(ByRef values As Double(), ByRef index As Integer)
        Try
            Dim i As Integer
            Dim upper As Integer = values.GetUpperBound(0)
            ' Removing the last slot needs no shifting, only truncation.
            If upper = index Then
                If upper = 0 Then
                    ' Deleting the only element yields Nothing rather than a zero-length array, so
                    ' callers must check for Nothing before using the result again.
                    values = Nothing
                ElseIf upper >= 1 Then
                    ReDim Preserve values(upper - 1)
                End If
            ElseIf index >= 0 And index < upper And upper >= 0 Then
                For i = index To upper - 1
                    values(i) = values(i + 1)
                Next i
                ReDim Preserve values(upper - 1)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Boolean version of the single-element removal, with the same rules for the last slot, a sole
    ''' element and out-of-range indices.
    ''' </summary>
    Public Sub Array_RemoveItem(ByRef values As Boolean(), ByRef index As Integer)
        Try
            Dim i As Integer
            Dim upper As Integer = values.GetUpperBound(0)
            If upper = index Then
                If upper = 0 Then
                    values = Nothing
                ElseIf upper >= 1 Then
                    ReDim Preserve values(upper - 1)
                End If
            ElseIf index >= 0 And index < upper And upper >= 0 Then
                For i = index To upper - 1
                    values(i) = values(i + 1)
                Next i
                ReDim Preserve values(upper - 1)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Integer version of the same removal; deleting the only element again leaves values as
    ''' Nothing.
    ''' </summary>
    Public Sub Array_RemoveItem(ByRef values As Integer(), ByRef index As Integer)
        Try
            Dim i As Integer
            Dim upper As Integer = values.GetUpperBound(0)
            If upper = index Then
                If upper = 0 Then
                    values = Nothing
                ElseIf upper >= 1 Then
                    ReDim Preserve values(upper - 1)
                End If
            ElseIf index >= 0 And index < upper And upper >= 0 Then
                For i = index To upper - 1
                    values(i) = values(i + 1)
                Next i
                ReDim Preserve values(upper - 1)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' String version of the same removal, including the Nothing result when the sole element goes.
    ''' </summary>
    Public Sub Array_RemoveItem(ByRef values As String(), ByRef index As Integer)
        Try
            Dim i As Integer
            Dim upper As Integer = values.GetUpperBound(0)
            If upper = index Then
                If upper = 0 Then
                    values = Nothing
                ElseIf upper >= 1 Then
                    ReDim Preserve values(upper - 1)
                End If
            ElseIf index >= 0 And index < upper And upper >= 0 Then
                For i = index To upper - 1
                    values(i) = values(i + 1)
                Next i
                ReDim Preserve values(upper - 1)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' GraphDrawing2.DataPoint version of the same removal; elements are moved down by assignment,
    ''' as in the other overloads.
    ''' </summary>
    Public Sub Array_RemoveItem(ByRef values As GraphDrawing2.DataPoint(), ByRef index As Integer)
        Try
            Dim i As Integer
            Dim upper As Integer = values.GetUpperBound(0)
            If upper = index Then
                If upper = 0 Then
                    values = Nothing
                ElseIf upper >= 1 Then
                    ReDim Preserve values(upper - 1)
                End If
            ElseIf index >= 0 And index < upper And upper >= 0 Then
                For i = index To upper - 1
                    values(i) = values(i + 1)
                Next i
                ReDim Preserve values(upper - 1)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sorts a private copy of indices in ascending order and calls Array_RemoveItem from the
    ''' highest index down. Example: indices {3, 1} on {a, b, c, d, e} remove slot 3, giving {a, b,
    ''' c, e}, then slot 1, giving {a, c, e}. A repeated index removes two neighbouring elements,
    ''' because the second call hits the element that slid into place. Out-of-range indices are
    ''' skipped.
    ''' </summary>
    Public Sub Array_RemoveItems(ByRef values As Double(), ByRef indices As Integer())
        Try
            Dim sorted As Integer()
            Dim i As Integer
            Dim upper As Integer = indices.GetUpperBound(0)
            ReDim sorted(upper)
            For i = 0 To upper
                sorted(i) = indices(i)
            Next
            ' Sorting the copy leaves the caller's indices array in its original order.
            Array.Sort(Of Integer)(sorted)
            ' Descending order matters: removing a low index first would shift higher elements
            ' down, and each remaining index would then point one slot too far.
            For i = upper To 0 Step -1
                Array_RemoveItem(values, sorted(i))
            Next i
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Boolean version of the multi-index removal, with the same descending order and the same
    ''' effect for duplicate indices.
    ''' </summary>
    Public Sub Array_RemoveItems(ByRef values As Boolean(), ByRef indices As Integer())
        Try
            Dim sorted As Integer()
            Dim i As Integer
            Dim upper As Integer = indices.GetUpperBound(0)
            ReDim sorted(upper)
            For i = 0 To upper
                sorted(i) = indices(i)
            Next
            Array.Sort(Of Integer)(sorted)
            For i = upper To 0 Step -1
                Array_RemoveItem(values, sorted(i))
            Next i
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Integer version of the multi-index removal. An empty indices array leaves values untouched;
    ''' a Nothing one throws inside the Try and is ignored.
    ''' </summary>
    Public Sub Array_RemoveItems(ByRef values As Integer(), ByRef indices As Integer())
        Try
            Dim sorted As Integer()
            Dim i As Integer
            Dim upper As Integer = indices.GetUpperBound(0)
            ReDim sorted(upper)
            For i = 0 To upper
                sorted(i) = indices(i)
            Next
            Array.Sort(Of Integer)(sorted)
            For i = upper To 0 Step -1
                Array_RemoveItem(values, sorted(i))
            Next i
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Point version of the single-element removal, following the same last-slot and range rules.
    ''' </summary>
    Public Sub Array_RemoveItem(ByRef values As Point(), ByRef index As Integer)
        Try
            Dim i As Integer
            Dim upper As Integer = values.GetUpperBound(0)
            If upper = index Then
                If upper = 0 Then
                    values = Nothing
                ElseIf upper >= 1 Then
                    ReDim Preserve values(upper - 1)
                End If
            ElseIf index >= 0 And index < upper And upper >= 0 Then
                For i = index To upper - 1
                    values(i) = values(i + 1)
                Next i
                ReDim Preserve values(upper - 1)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Color version of the single-element removal.
    ''' </summary>
    Public Sub Array_RemoveItem(ByRef values As Color(), ByRef index As Integer)
        Try
            Dim i As Integer
            Dim upper As Integer = values.GetUpperBound(0)
            If upper = index Then
                If upper = 0 Then
                    values = Nothing
                ElseIf upper >= 1 Then
                    ReDim Preserve values(upper - 1)
                End If
            ElseIf index >= 0 And index < upper And upper >= 0 Then
                For i = index To upper - 1
                    values(i) = values(i + 1)
                Next i
                ReDim Preserve values(upper - 1)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Drops elements 0 through lastIndex, moves the rest to the front and trims the array with
    ''' ReDim Preserve. Example: {a, b, c, d, e} with lastIndex 1 copies c, d and e into slots 0 to
    ''' 2 and resizes to upper bound 2. There is no Try, so a Nothing array, or a lastIndex below
    ''' -1, raises an exception to the caller. A lastIndex of -1 leaves the array unchanged.
    ''' </summary>
    Public Sub Array_RemoveItems(ByRef values As Double(), ByRef lastIndex As Integer)
        Dim i As Integer
        Dim upper As Integer = values.GetUpperBound(0)
        ' Removing through the last slot or beyond empties the array, which is represented as
        ' Nothing.
        If lastIndex >= upper Then
            values = Nothing
            Return
        End If
        Dim source As Integer
        For i = 0 To upper - lastIndex - 1
            source = i + lastIndex + 1
            values(i) = values(source)
        Next
        ' The new upper bound is the number of surviving elements minus one.
        source = upper - lastIndex - 1
        ReDim Preserve values(source)
    End Sub
    ''' <summary>
    ''' Reverses values in place from a snapshot, because reading the live array would, past the
    ''' midpoint, return slots that were already overwritten. Nothing returns at once. A zero-length
    ''' array gives a zero-length copy, and the loop is skipped.
    ''' </summary>
    Public Sub Array_ReverseOrder(ByRef values As Integer())
        If values Is Nothing Then Return
        Dim i As Integer
        Dim upper As Integer = values.GetUpperBound(0)
        Dim copy(upper) As Integer
        ' Passing -1 selects the Integer overload, whose cap applies only to a positive maxIndex,
        ' so the whole array is copied.
        Array_Copy(values, copy, -1)
        Dim source As Integer = upper
        For i = 0 To upper
            source = upper - i
            values(i) = copy(source)
        Next
    End Sub
    ''' <summary>
    ''' Double version of the in-place reversal.
    ''' </summary>
    Public Sub Array_ReverseOrder(ByRef values As Double())
        If values Is Nothing Then Return
        Dim i As Integer
        Dim upper As Integer = values.GetUpperBound(0)
        Dim copy(upper) As Double
        ' This call reaches the capped Double overload, so whether the snapshot covers the whole
        ' array depends on how the value BinaryResources returns for 3 compares with that
        ' overload's threshold.
        Array_Copy(values, copy, BinaryResources.GetDouble(3))
        Dim source As Integer = upper
        For i = 0 To upper
            source = upper - i
            values(i) = copy(source)
        Next
    End Sub
    ''' <summary>
    ''' Boolean version of the in-place reversal.
    ''' </summary>
    Public Sub Array_ReverseOrder(ByRef values As Boolean())
        If values Is Nothing Then Return
        Dim i As Integer
        Dim upper As Integer = values.GetUpperBound(0)
        Dim copy(upper) As Boolean
        ' The Boolean Array_Copy overload sizes its target from the source's full upper bound, so
        ' the snapshot matches values in length.
        Array_Copy(values, copy, BinaryResources.GetDouble(3))
        Dim source As Integer = upper
        For i = 0 To upper
            source = upper - i
            values(i) = copy(source)
        Next
    End Sub
    ''' <summary>
    ''' Keeps every row. When maxIndex exceeds the double BinaryResources returns for 8, only
    ''' columns 0 through maxIndex are kept, and a cap beyond the last column changes nothing. Min
    ''' returns a Double that rounds half to even when assigned to cols, so a maxIndex of 2.5 keeps
    ''' columns 0 to 2. A Nothing source throws inside the Try and leaves target as it was.
    ''' </summary>
    Public Sub Array_Copy(ByRef source As Double(,), ByRef target As Double(,), ByVal maxIndex As Double)
        Try
            Dim i As Integer
            Dim j As Integer
            Dim rows As Integer = source.GetUpperBound(0)
            Dim cols As Integer = source.GetUpperBound(1)
            If maxIndex > BinaryResources.GetDouble(8) Then
                cols = Min(cols, maxIndex)
            End If
            ' ReDim without Preserve discards whatever target held and replaces the caller's array
            ' through ByRef.
            ReDim target(rows, cols)
            For i = 0 To rows
                For j = 0 To cols
                    target(i, j) = source(i, j)
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Replaces target with a new Boolean array of the source's length holding the same values.
    ''' Errors in either block are swallowed, so a Nothing source leaves target as it was.
    ''' </summary>
    Public Sub Array_Copy(ByRef source As Boolean(), ByRef target As Boolean(), ByVal maxIndex As Double)
        Try
            Dim upper As Integer = source.GetUpperBound(0)
            If maxIndex > BinaryResources.GetDouble(8) Then
                upper = Min(upper, maxIndex)
            End If
            Try
                upper = source.GetUpperBound(0)
                ReDim target(upper)
                Array.Copy(source, target, upper + 1)
            Catch exb As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Uncapped element-by-element copy of a 2-D array; a Nothing source sets target to Nothing as
    ''' well.
    ''' </summary>
    Public Sub Array_Copy(ByRef source As Double(,), ByRef target As Double(,))
        Try
            If source Is Nothing Then
                target = Nothing
                Return
            End If
            Dim i As Integer
            Dim j As Integer
            Dim rows As Integer = source.GetUpperBound(0)
            Dim cols As Integer = source.GetUpperBound(1)
            ReDim target(rows, cols)
            For i = 0 To rows
                For j = 0 To cols
                    target(i, j) = source(i, j)
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copies a 1-D Double array into a new target of equal length with Array.Copy; a Nothing
    ''' source likewise clears target.
    ''' </summary>
    Public Sub Array_Copy(ByRef source As Double(), ByRef target As Double())
        Try
            If source Is Nothing Then
                target = Nothing
                Return
            End If
            Dim upper As Integer = source.GetUpperBound(0)
            ReDim target(upper)
            System.Array.Copy(source, target, upper + 1)
        Catch exb As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Integer counterpart of the uncapped 1-D copy.
    ''' </summary>
    Public Sub Array_Copy(ByRef source As Integer(), ByRef target As Integer())
        Try
            If source Is Nothing Then
                target = Nothing
                Return
            End If
            Dim upper As Integer = source.GetUpperBound(0)
            ReDim target(upper)
            Array.Copy(source, target, upper + 1)
        Catch exb As Exception

        End Try
    End Sub
    ''' <summary>
    ''' When maxIndex is above the double BinaryResources returns for 8, target receives elements 0
    ''' through the smaller of the source's upper bound and maxIndex. Otherwise the whole array is
    ''' copied. The Double result of Min is rounded as in the 2-D overload.
    ''' </summary>
    Public Sub Array_Copy(ByRef source As Double(), ByRef target As Double(), ByVal maxIndex As Double)
        Try
            If source Is Nothing Then
                target = Nothing
                Return
            End If
            Dim i As Integer
            Dim upper As Integer = source.GetUpperBound(0)
            If maxIndex > BinaryResources.GetDouble(8) Then
                upper = Min(upper, maxIndex)
            End If
            ReDim target(upper)
            For i = 0 To upper
                target(i) = source(i)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Example: a five-element source with maxIndex 2 yields three elements, while maxIndex 0 or
    ''' any negative value turns the cap off and copies all five, which is why Array_ReverseOrder
    ''' passes -1.
    ''' </summary>
    Public Sub Array_Copy(ByRef source As Integer(), ByRef target As Integer(), ByVal maxIndex As Integer)
        Try
            If source Is Nothing Then
                target = Nothing
                Return
            End If
            Dim i As Integer
            Dim upper As Integer = source.GetUpperBound(0)
            If maxIndex > 0 Then
                upper = Min(upper, maxIndex)
            End If
            ReDim target(upper)
            For i = 0 To upper
                target(i) = source(i)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Integer 2-D copy with the same column cap as the Double 2-D overload. A Nothing source sets
    ''' target to Nothing.
    ''' </summary>
    Public Sub Array_Copy(ByRef source As Integer(,), ByRef target As Integer(,), ByVal maxIndex As Double)
        Try
            If source Is Nothing Then
                target = Nothing
                Return
            End If
            Dim i As Integer
            Dim j As Integer
            Dim rows As Integer = source.GetUpperBound(0)
            Dim cols As Integer = source.GetUpperBound(1)
            If maxIndex > BinaryResources.GetDouble(8) Then
                cols = Min(cols, maxIndex)
            End If
            ReDim target(rows, cols)
            For i = 0 To rows
                For j = 0 To cols
                    target(i, j) = source(i, j)
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new DataPoint array up to the capped upper bound, using the same threshold test as
    ''' the Double overloads, and copies only the X and Y members of each element.
    ''' </summary>
    Public Sub Array_Copy(ByRef source As GraphDrawing2.DataPoint(), ByRef target As GraphDrawing2.DataPoint(), ByVal maxIndex As Double)
        Try
            If source Is Nothing Then
                target = Nothing
                Return
            End If
            Dim i As Integer
            Dim upper As Integer = source.GetUpperBound(0)
            If maxIndex > BinaryResources.GetDouble(8) Then
                upper = Min(upper, maxIndex)
            End If
            ReDim target(upper)
            For i = 0 To upper
                target(i).X = source(i).X
                target(i).Y = source(i).Y
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Scales every element in place; a Nothing array throws inside the Try and is ignored.
    ''' </summary>
    Public Sub Array_Multiply(ByRef values As Double(), ByVal factor As Double)
        Try
            Dim i As Integer
            Dim upper As Integer = values.GetUpperBound(0)
            For i = 0 To upper
                values(i) *= factor
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the row index of the largest value in the given column, or -1 when the first read
    ''' fails because values is Nothing, has no rows or column is out of range. The strict
    ''' greater-than keeps the earliest row on ties: column values {3, 7, 7, 2} give 1.
    ''' </summary>
    Public Function DoubleArray_FindMaxPoint(ByRef values As Double(,), ByRef column As Integer) As Integer
        Dim best As Double
        Dim i As Integer
        DoubleArray_FindMaxPoint = -1
        Try
            ' Seeding from row 0 makes a one-row array return 0; the loop then revisits row 0
            ' without effect.
            best = values(0, column)
            DoubleArray_FindMaxPoint = 0
            For i = 0 To values.GetUpperBound(0)
                If values(i, column) > best Then
                    DoubleArray_FindMaxPoint = i
                    best = values(i, column)
                End If
            Next
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Mirror of DoubleArray_FindMaxPoint for the smallest value, with the same -1 result on a
    ''' failed first read and the same earliest-row rule on ties.
    ''' </summary>
    Public Function DoubleArray_FindMinPoint(ByRef values As Double(,), ByRef column As Integer) As Integer
        Dim best As Double
        Dim i As Integer
        DoubleArray_FindMinPoint = -1
        Try
            best = values(0, column)
            DoubleArray_FindMinPoint = 0
            For i = 0 To values.GetUpperBound(0)
                If values(i, column) < best Then
                    DoubleArray_FindMinPoint = i
                    best = values(i, column)
                End If
            Next
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Sums the elements into the return variable, then multiplies the sum by the double
    ''' BinaryResources returns for 9 divided by the element count. An empty array gives NaN, since
    ''' dividing by a zero count yields an infinity or NaN that then multiplies a zero sum. A
    ''' Nothing array throws inside the Try and returns 0.
    ''' </summary>
    Public Function Array_FindAverage(ByRef values As Double()) As Double
        Try
            Dim i As Integer
            For i = 0 To values.GetUpperBound(0)
                Array_FindAverage += values(i)
            Next
            Array_FindAverage *= BinaryResources.GetDouble(9) / (values.GetUpperBound(0) + 1)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Averages elements 0 through maxIndex, or the whole array when maxIndex is negative. Example:
    ''' {2, 4, 6, 8} with maxIndex 1 gives (2 + 4) / 2 = 3. maxIndex 0 averages just the first
    ''' element, unlike the Integer Array_Copy, where 0 turns the cap off. An empty array returns 0,
    ''' and with no Try a Nothing array throws to the caller.
    ''' </summary>
    Public Function Array_FindAverage(ByRef values As Double(), ByRef maxIndex As Integer) As Double
        If values.GetUpperBound(0) < 0 Then Return 0
        Dim upper As Integer = values.GetUpperBound(0)
        If maxIndex >= 0 Then upper = Math.Min(upper, maxIndex)
        Dim i As Integer
        For i = 0 To upper
            Array_FindAverage += values(i)
        Next
        ' The / operator divides as Double, so the count is never truncated.
        Array_FindAverage /= upper + 1
    End Function
    ''' <summary>
    ''' Multiplies the elements together, starting from values(0), and raises the product to the
    ''' double BinaryResources returns for 9 divided by the element count. An empty or Nothing array
    ''' fails at values(0) and returns 0. A negative product with a non-integer exponent gives NaN,
    ''' and a long run of large values can overflow the product to infinity.
    ''' </summary>
    Public Function Array_FindGeometricAverage(ByRef values As Double()) As Double
        Try
            Dim i As Integer
            Array_FindGeometricAverage = values(0)
            Dim upper As Integer = values.GetUpperBound(0)
            For i = 1 To upper
                Array_FindGeometricAverage *= values(i)
            Next
            Array_FindGeometricAverage ^= BinaryResources.GetDouble(9) / (upper + 1)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Scales every element of a 2-D array in place, column by column; the order of visits does not
    ''' change the result, and factor is only read.
    ''' </summary>
    Public Sub ArrayDouble_Multiply(ByRef values As Double(,), ByRef factor As Double)
        Try
            Dim i As Integer
            Dim j As Integer
            Dim rows As Integer = values.GetUpperBound(0)
            For j = 0 To values.GetUpperBound(1)
                For i = 0 To rows
                    values(i, j) *= factor
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds amount to each element in place; a Nothing array is ignored.
    ''' </summary>
    Public Sub Array_AddVal(ByRef values As Double(), ByVal amount As Double)
        Try
            Dim i As Integer
            Dim upper As Integer = values.GetUpperBound(0)
            For i = 0 To upper
                values(i) += amount
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Integer version of the in-place offset. If an exception stops the loop, elements already
    ''' visited keep their new values because the Catch restores nothing.
    ''' </summary>
    Public Sub Array_AddVal(ByRef values As Integer(), ByVal amount As Integer)
        Try
            Dim i As Integer
            Dim upper As Integer = values.GetUpperBound(0)
            For i = 0 To upper
                values(i) += amount
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the smallest element, seeded with values(0); an empty or Nothing array fails there
    ''' and returns 0.
    ''' </summary>
    Public Function Array_FindMin(ByRef values As Double()) As Double
        Try
            Dim i As Integer
            Array_FindMin = values(0)
            For i = 0 To values.GetUpperBound(0)
                ' Math.Min returns NaN when either argument is NaN, so a single NaN element makes
                ' the result NaN. DoubleArray_FindMinPoint differs: its less-than test skips NaN
                ' values after the first row.
                Array_FindMin = Min(Array_FindMin, values(i))
            Next
        Catch ex As Exception
        End Try
    End Function

End Module
