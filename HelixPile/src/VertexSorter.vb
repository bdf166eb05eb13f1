''' <summary>
''' Builds three lists of provider point IDs, ordered by X, by Y and by Z, and answers value and
''' range lookups on them by binary search. generateSortedLists must run before any lookup, because
''' the lists start empty and only it fills them and sets IsSorted. findAllMatchingIndexRange is the
''' core query. findPointID and findPointsInRange chain it one axis at a time, passing each axis's
''' hits as the filter for the next, so only points inside every axis interval remain.
''' </summary>
Class VertexSorter

    ''' <summary>
    ''' Pairs a copy of a vertex's X, Y and Z with its provider ID, so the ID stays with the
    ''' coordinates while the list is sorted again.
    ''' </summary>
    Friend Class SortedVertex
        Inherits HelixPile.ObbeNia.sVertexType
        Public Property id As Integer

        Public Sub New(ByRef vrt As HelixPile.ObbeNia.sVertexType, vID As Integer)
            X = vrt.X
            Y = vrt.Y
            Z = vrt.Z
            id = vID
        End Sub
    End Class

    ''' <summary>
    ''' Coordinates are read back through this provider on every probe. If its points move after
    ''' generateSortedLists, the lists no longer match their order until it runs again.
    ''' </summary>
    Private pointProvider As HelixPile.obbeNia.vertexProvider
    ''' <summary>
    ''' Each list holds every provider ID once, in ascending order of one coordinate. A position in
    ''' a list is the sorted index that the lookup methods take, and all three lists have the same
    ''' length.
    ''' </summary>
    Friend XSortedIndices, YSortedIndices, ZSortedIndices As List(Of Integer)
    Friend IsSorted As Boolean = False
    Public Sub New(ByRef vp As HelixPile.obbeNia.vertexProvider)
        pointProvider = vp
        XSortedIndices = New List(Of Integer)
        YSortedIndices = New List(Of Integer)
        ZSortedIndices = New List(Of Integer)

    End Sub
    ''' <summary>
    ''' Sorts one list of copies three times and records the IDs after each sort. The new lists
    ''' replace the old ones only at the end. List.Sort is not stable, so IDs with equal coordinates
    ''' may come out in any order.
    ''' </summary>
    Friend Function generateSortedLists()

        Dim vctList As List(Of SortedVertex)
        vctList = New List(Of SortedVertex)
        For Each vId As Integer In pointProvider.getPointIndicesList
            Dim vp As HelixPile.ObbeNia.sVertexType = pointProvider.getPointByIndex(vId)
            Dim sv As New SortedVertex(vp, vId)
            vctList.Add(sv)
        Next

        Dim stix As New List(Of Integer)
        Dim stiy As New List(Of Integer)
        Dim stiz As New List(Of Integer)

        vctList.Sort(Function(p1, p2) p1.X.CompareTo(p2.X))
        For Each v1 As SortedVertex In vctList
            stix.Add(v1.id)
        Next
        vctList.Sort(Function(p1, p2) p1.Y.CompareTo(p2.Y))
        For Each v1 As SortedVertex In vctList
            stiy.Add(v1.id)
        Next
        vctList.Sort(Function(p1, p2) p1.Z.CompareTo(p2.Z))
        For Each v1 As SortedVertex In vctList
            stiz.Add(v1.id)
        Next


        Me.XSortedIndices = stix
        Me.YSortedIndices = stiy
        Me.ZSortedIndices = stiz
        Me.IsSorted = True


    End Function
    Public Function getXYZsortedVal(sortedIndex As Integer, whichAxis As Integer) As Double
        Select Case whichAxis
            Case 0
                Return pointProvider.getPointByIndex(XSortedIndices(sortedIndex)).getPosition.X
            Case 1
                Return pointProvider.getPointByIndex(YSortedIndices(sortedIndex)).getPosition.Y
            Case 2
                Return pointProvider.getPointByIndex(ZSortedIndices(sortedIndex)).getPosition.Z
        End Select

    End Function

    ''' <summary>
    ''' sortedIndex must lie between 0 and Count - 1 of the chosen axis list.
    ''' </summary>
    Friend Function getXYZsortedIndex(sortedIndex As Integer, whichAxis As Integer) As Integer
        Select Case whichAxis
            Case 0
                Return XSortedIndices(sortedIndex)
            Case 1
                Return YSortedIndices(sortedIndex)
            Case 2
                Return ZSortedIndices(sortedIndex)
        End Select

    End Function

    ''' <summary>
    ''' The bisection stops at any match within errCeiling, not necessarily the first one. The
    ''' backward scan then walks left while neighbours still match. Example: for the values 1, 2, 2,
    ''' 2, 5 and a search for 2, the probe hits position 2, the scan moves to 1 and stops at 0, so
    ''' the result is 1.
    ''' </summary>
    Public Function findFirstMatchingIndex(val As Double, whichAxis As Integer, Optional errCeiling As Double = 0.0001) As Integer
        findFirstMatchingIndex = -1
        Dim botIndex As Integer = 0
        Dim topIndex As Integer = XSortedIndices.Count - 1
        Dim midIndex As Integer
        Dim valX As Double
        Do While botIndex <= topIndex
            midIndex = CInt(topIndex + botIndex) / 2
            valX = Me.getXYZsortedVal(midIndex, whichAxis)
            If Math.Abs(val - valX) < errCeiling Then
                findFirstMatchingIndex = midIndex
                Exit Do
            Else
                If val < valX Then
                    topIndex = midIndex - 1
                Else
                    botIndex = midIndex + 1
                End If
            End If
        Loop

        ' A hit at position 0 is already the first match, and -1 means no match, so neither needs
        ' the scan.
        If findFirstMatchingIndex > 0 Then
            'looping from first to find previous match, if any
            Dim ffmi As Integer
            For ffmi = midIndex - 1 To 0 Step -1
                Dim valX2 As Double = Me.getXYZsortedVal(ffmi, whichAxis)
                If Math.Abs(val - valX2) < errCeiling Then
                    findFirstMatchingIndex = ffmi
                Else
                    Exit For
                End If
            Next
        End If

    End Function


    ''' <summary>
    ''' Returns the lowest sorted position whose value is greater than bound, or -1.
    ''' </summary>
    Private Function findFirstIndexAbove(bound As Double, whichAxis As Integer) As Integer
        Dim result As Integer = -1
        Dim botIndex As Integer = 0
        Dim topIndex As Integer = XSortedIndices.Count - 1
        Do While botIndex <= topIndex
            ' Records each position above bound and keeps searching left, so the loop ends on the
            ' leftmost one. Example: for the values 1, 3, 3, 7 with bound 2, the result is
            ' position 1.
            Dim midIndex As Integer = (topIndex + botIndex) \ 2
            If Me.getXYZsortedVal(midIndex, whichAxis) > bound Then
                result = midIndex
                topIndex = midIndex - 1
            Else
                botIndex = midIndex + 1
            End If
        Loop
        Return result
    End Function

    ''' <summary>
    ''' Returns the IDs whose coordinate lies between minVal - errCeiling and maxVal + errCeiling,
    ''' in ascending order on that axis. A subSetList that is not Nothing keeps only the IDs it
    ''' contains, and this is how the axis queries are intersected. An empty subset gives an empty
    ''' result.
    ''' </summary>
    Friend Function findAllMatchingIndexRange(minVal As Double, maxVal As Double, whichAxis As Integer, ByRef subSetList As List(Of Integer), Optional errCeiling As Double = 0.0001) As List(Of Integer)
        findAllMatchingIndexRange = New List(Of Integer)
        ' i1 is the first sorted position above minVal - errCeiling, so a range whose lower
        ' bound matches no point still finds the points inside it.
        Dim i1 As Integer = findFirstIndexAbove(minVal - errCeiling, whichAxis)
        ' -1 means no value lies above the lower bound. The second test rejects a first candidate
        ' that is already past the upper bound. Example: for the values 1, 2, 8 and the range 3 to
        ' 5, i1 is 2, and 8 fails, so nothing is added.
        If i1 > -1 AndAlso Me.getXYZsortedVal(i1, whichAxis) <= maxVal + errCeiling Then  'valid minimum found: not outside list boundaries
            If Not subSetList Is Nothing Then
                If subSetList.Contains(Me.getXYZsortedIndex(i1, whichAxis)) Then
                    findAllMatchingIndexRange.Add(Me.getXYZsortedIndex(i1, whichAxis))
                End If
            Else
                findAllMatchingIndexRange.Add(Me.getXYZsortedIndex(i1, whichAxis))
            End If

            ' The ordering means the first value past the upper bound ends the range, so the scan
            ' can stop there.
            For i2 As Integer = i1 + 1 To Me.XSortedIndices.Count - 1
                If Me.getXYZsortedVal(i2, whichAxis) > maxVal + errCeiling Then Exit For
                Dim tID As Integer = Me.getXYZsortedIndex(i2, whichAxis)
                If Not subSetList Is Nothing Then
                    If subSetList.Contains(tID) Then
                        findAllMatchingIndexRange.Add(tID)
                    End If
                Else
                    findAllMatchingIndexRange.Add(tID)
                End If
            Next

        End If
    End Function
    ''' <summary>
    ''' With is3d False, zVal is ignored. The first surviving ID is returned in ascending Y order,
    ''' or Z order in 3D, and -1 is returned if none survives.
    ''' </summary>
    Friend Function findPointID(xVal As Double, yVal As Double, zVal As Double, is3d As Boolean, Optional errCeiling As Double = 0.0001) As Integer

        Dim minX As Double = xVal
        Dim maxX As Double = xVal
        Dim VmatchX As List(Of Integer) = Nothing
        Dim VmatchY As List(Of Integer) = Nothing
        Dim VmatchXY As List(Of Integer) = Nothing
        ' VmatchX is still Nothing here, so the X query runs unfiltered.
        VmatchX = Me.findAllMatchingIndexRange(minX, maxX, 0, VmatchX, errCeiling)
        VmatchY = Me.findAllMatchingIndexRange(yVal, yVal, 1, VmatchX, errCeiling)
        If is3d = True Then
            VmatchXY = Me.findAllMatchingIndexRange(zVal, zVal, 2, VmatchY, errCeiling)
        Else
            VmatchXY = VmatchY
        End If
        If VmatchXY.Count > 0 Then
            findPointID = VmatchXY(0)
        Else
            findPointID = -1
        End If

    End Function


    ''' <summary>
    ''' The corners may be given in either order, because Min and Max are taken per axis. Example:
    ''' corners (5, 0, 0) and (1, 2, 0) give X from 1 to 5 and Y from 0 to 2. The tolerances are
    ''' fixed at 0.001 for X and Y and 0.0017 for Z.
    ''' </summary>
    Friend Function findPointsInRange(ByRef v1 As HelixPile.ObbeNia.sVertexType, v2 As HelixPile.ObbeNia.sVertexType, is3d As Boolean) As List(Of Integer)

        Dim minX As Double = Math.Min(v1.X, v2.X)
        Dim maxX As Double = Math.Max(v1.X, v2.X)
        Dim minY As Double = Math.Min(v1.Y, v2.Y)
        Dim maxY As Double = Math.Max(v1.Y, v2.Y)
        Dim minZ As Double = Math.Min(v1.Z, v2.Z)
        Dim maxZ As Double = Math.Max(v1.Z, v2.Z)

        Dim minV As Double = minX
        Dim maxV As Double = maxX

        Dim VmatchX As List(Of Integer) = Nothing
        Dim VmatchY As List(Of Integer) = Nothing
        Dim VmatchXY As List(Of Integer) = Nothing
        VmatchX = Me.findAllMatchingIndexRange(minV, maxV, 0, VmatchX, 0.001)
        VmatchY = Me.findAllMatchingIndexRange(minY, maxY, 1, VmatchX, 0.001)
        If is3d = True Then
            VmatchXY = Me.findAllMatchingIndexRange(minZ, maxZ, 2, VmatchY, 0.0017)
        Else
            VmatchXY = VmatchY
        End If
        findPointsInRange = VmatchXY

    End Function
End Class
