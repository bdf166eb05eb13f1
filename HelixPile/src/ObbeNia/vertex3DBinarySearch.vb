' Speeds up finding points by coordinate: generateSortedLists orders the ids from a vertexProvider
' three times, by x, by y and by z, and the search functions binary-search those orderings. Range
' searches return the ids of points whose coordinate lies in an interval widened by a tolerance,
' and can narrow an earlier result list, so findPointID and findPointsInRange chain x, then y,
' then optionally z. Searches read coordinates back from the provider at call time, so the lists
' must be rebuilt after points are added, removed or moved, or the orderings stop matching.
Namespace obbeNia
Friend Class vertex3DBinarySearch

    'implements the "point index3D" class used for fast comparison search in 3DSearch

    Private pointRef As vertexProvider
    ''' <summary>
    ''' Each list holds point ids, not coordinates: position i in sortedX is the id with the i-th
    ''' smallest x.
    ''' </summary>
    Friend sortedX, sortedY, sortedZ As New List(Of Integer)
    Friend flagInitialized As Boolean = False

    ''' <summary>
    ''' Pairs a copy of a vertex's coordinates with its id, so sorting keeps track of which point
    ''' each coordinate came from.
    ''' </summary>
    Friend Class indexedVertex
        Inherits HelixPile.ObbeNia.sVertexType
        Public Property id As Integer
        Public Sub New(ByRef ver As HelixPile.ObbeNia.sVertexType, ByVal index As Integer)
            MyBase.x = ver.x
            MyBase.y = ver.y
            MyBase.z = ver.z
            Me.id = index
        End Sub
    End Class

    Public Sub New(ByRef vertexProviderReference As vertexProvider)
        pointRef = vertexProviderReference
    End Sub
    Friend Function generateSortedLists()
        Dim SortedVertices As New List(Of indexedVertex)

        Dim pointIDlist As List(Of Integer) = pointRef.getPointIndicesList
        For Each index As Integer In pointIDlist 'copy all the vertices in the array of indexed vertices
            Dim v3D As New indexedVertex(pointRef.getPointByIndex(index), index)
            SortedVertices.Add(v3D)
        Next

        Dim newSortedX As New List(Of Integer)
        Dim newSortedY As New List(Of Integer)
        Dim newSortedZ As New List(Of Integer)

        ' The same list is re-sorted for each axis; List.Sort does not keep the order of equal
        ' values, so points with equal coordinates may end up in any order.
        SortedVertices.Sort(Function(p1, p2) p1.x.CompareTo(p2.x))
        For Each ver As indexedVertex In SortedVertices
            newSortedX.Add(ver.id)
        Next
        SortedVertices.Sort(Function(p1, p2) p1.y.CompareTo(p2.y))
        For Each ver As indexedVertex In SortedVertices
            newSortedY.Add(ver.id)
        Next
        SortedVertices.Sort(Function(p1, p2) p1.z.CompareTo(p2.z))
        For Each ver As indexedVertex In SortedVertices
            newSortedZ.Add(ver.id)
        Next
        ' The old lists are replaced only after all three new ones are complete.
        sortedX = newSortedX
        sortedY = newSortedY
        sortedZ = newSortedZ
        flagInitialized = True ' at the end of generation
    End Function
    Public Function getXYZsortedVal(ByVal index As Integer, ByVal coordindex As Integer) As Double
        Select Case coordindex
            Case 0
                Return pointRef.getPointByIndex(sortedX(index)).getPosition.x
            Case 1
                Return pointRef.getPointByIndex(sortedY(index)).getPosition.y
            Case 2
                Return pointRef.getPointByIndex(sortedZ(index)).getPosition.z
            ' Any other coordindex returns 0, the default value of Double.
            Case Else
        End Select
    End Function
    Friend Function getXYZsortedIndex(ByVal index As Integer, ByVal coordindex As Integer) As Integer
        Select Case coordindex
            Case 0
                Return sortedX(index)
            Case 1
                Return sortedY(index)
            Case 2
                Return sortedZ(index)
            ' Any other coordindex returns id 0.
            Case Else
        End Select
    End Function
    Public Function findFirstMatchingIndex(ByVal target As Double, ByVal coordindex As Integer, Optional ByVal tolerance As Double = 0.0001) As Integer
        ' The result is a sorted position, not a point id, and -1 means nothing lay within
        ' tolerance.
        Dim foundIndex As Integer = -1 'initialize at not found
        Dim low As Integer = 0
        ' All three lists hold the same ids, so the count of sortedX serves for every axis.
        Dim high As Integer = sortedX.Count - 1
        Dim mid As Integer
        Dim comparisonCoord As Double

        While low <= high
            ' Floating division with CInt rounds halves to even: low 0 and high 5 give mid 2,
            ' while low 0 and high 7 give mid 4.
            mid = CInt((low + high) / 2)
            comparisonCoord = getXYZsortedVal(mid, coordindex)
            If Math.Abs(target - comparisonCoord) < tolerance Then
                foundIndex = mid
                Exit While 'this is needed as we need to search backwards for adjacent values too!
            ElseIf target < comparisonCoord Then
                high = mid - 1
            Else
                low = mid + 1
            End If
        End While
        'Now scan for adjacent values (the values found may not be the first ones in the ordered array!)
        If foundIndex > 0 Then
            ' The search stops at any matching position, not necessarily the first, so this walks
            ' left while the values stay within tolerance.
            For i As Integer = mid - 1 To 0 Step -1
                comparisonCoord = getXYZsortedVal(i, coordindex)
                If Math.Abs(target - comparisonCoord) < tolerance Then
                    foundIndex = i
                Else
                    Exit For
                End If
            Next
        End If
        Return foundIndex
    End Function
    ''' <summary>
    ''' Returns the lowest sorted position whose value is greater than bound, or -1.
    ''' </summary>
    Private Function findFirstIndexAbove(ByVal bound As Double, ByVal coordindex As Integer) As Integer
        Dim low As Integer = 0
        Dim high As Integer = sortedX.Count - 1
        Dim result As Integer = -1
        While low <= high
            Dim mid As Integer = (low + high) \ 2
            ' Moving left on every value above bound finds the lowest such position: for values 1,
            ' 2, 2, 3 and bound 2 the search checks positions 1, 2 and 3 and returns 3.
            If getXYZsortedVal(mid, coordindex) > bound Then
                result = mid
                high = mid - 1
            Else
                low = mid + 1
            End If
        End While
        Return result
    End Function
    Friend Function findAllMatchingIndexRange(ByVal startTarget As Double, ByVal endTarget As Double, ByVal coordindex As Integer, ByRef hitList As List(Of Integer), Optional ByVal tolerance As Double = 0.0001) As List(Of Integer)
        Dim foundIndexList As New List(Of Integer)
        ' Starting above startTarget minus tolerance and stopping once a value passes endTarget
        ' plus tolerance collects the widened interval: for x values 0, 1, 1.00005, 2 with start
        ' and end 1 and tolerance 0.0001, it returns the ids at positions 1 and 2.
        Dim foundIndex1 As Integer = findFirstIndexAbove(startTarget - tolerance, coordindex)
        Dim foundIndex2 As Integer
        If foundIndex1 > -1 AndAlso getXYZsortedVal(foundIndex1, coordindex) <= endTarget + tolerance Then
            ' A hitList that is not Nothing keeps only ids also found in it, which intersects this
            ' axis with an earlier result; Contains scans the whole list, so long hit lists slow
            ' each step.
            If hitList IsNot Nothing Then
                If hitList.Contains(getXYZsortedIndex(foundIndex1, coordindex)) Then
                    foundIndexList.Add(getXYZsortedIndex(foundIndex1, coordindex))
                End If
            Else
                foundIndexList.Add(getXYZsortedIndex(foundIndex1, coordindex))
            End If
            For index As Integer = foundIndex1 + 1 To sortedX.Count - 1
                Dim testCoord As Double = getXYZsortedVal(index, coordindex)
                If Not (testCoord <= endTarget + tolerance) Then
                    Exit For
                Else
                    foundIndex2 = getXYZsortedIndex(index, coordindex)
                    If hitList IsNot Nothing Then
                        If hitList.Contains(foundIndex2) Then
                            foundIndexList.Add(foundIndex2)
                        End If
                    Else
                        foundIndexList.Add(foundIndex2)
                    End If
                End If
            Next
        End If
        Return foundIndexList
    End Function
    Friend Function findPointID(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal flag3Dsearch As Boolean, Optional ByVal tolerance As Double = 0.0001) As Integer
        ' The result keeps the order of the last axis searched, so the id returned is the match
        ' with the smallest y, or the smallest z in a 3D search.
        Dim l1 As List(Of Integer) = findAllMatchingIndexRange(X, X, 0, Nothing, tolerance)
        Dim l2 As List(Of Integer) = findAllMatchingIndexRange(Y, Y, 1, l1, tolerance)
        Dim l3 As List(Of Integer)
        If flag3Dsearch Then
            l3 = findAllMatchingIndexRange(Z, Z, 2, l2, tolerance)
        Else
            l3 = l2
        End If
        If l3.Count > 0 Then Return l3(0)
        Return -1
    End Function

    Friend Function findPointsInRange(ByRef p1 As HelixPile.ObbeNia.sVertexType, ByVal p2 As HelixPile.ObbeNia.sVertexType, ByVal flag3Dsearch As Boolean) As List(Of Integer)
        Dim xmin As Double = Math.Min(p1.x, p2.x)
        Dim xmax As Double = Math.Max(p1.x, p2.x)
        Dim ymin As Double = Math.Min(p1.y, p2.y)
        Dim ymax As Double = Math.Max(p1.y, p2.y)
        Dim zmin As Double = Math.Min(p1.z, p2.z)
        Dim zmax As Double = Math.Max(p1.z, p2.z)

        ' x and y are searched with a tolerance of 0.01, while z uses the default of 0.0001.
        Dim l1 As List(Of Integer) = findAllMatchingIndexRange(xmin, xmax, 0, Nothing, 0.01)
        Dim l2 As List(Of Integer) = findAllMatchingIndexRange(ymin, ymax, 1, l1, 0.01)
        If flag3Dsearch Then
            Return findAllMatchingIndexRange(zmin, zmax, 2, l2)
        Else
            Return l2
        End If
    End Function

End Class
End Namespace
