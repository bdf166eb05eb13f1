' Finds the supports that act on a given wall under one load combination. It writes their
' positions in the support list into a caller's array and returns the last filled index, so the
' count is the result plus one and -1 means none. All three overloads use the same match rule: the
' support must be active for the combination and must start or end on the wall. The second and
' third overloads can also drop supports below a minimum elevation. The third returns those
' elevations in a parallel array and clears both arrays first.
Partial Friend Module SoilSpringSetup
    Public Function GetActiveSupportsOnWall(ByRef wallNum As Integer, ByRef LoadCombinationIndex As Integer, ByRef Supports As List(Of SoilReinforcement.Support), ByRef SuppNumInTheWall() As Integer) As Integer
        Dim i As Integer
        ' Starts at -1 so the first match lands at index 0; e.g. if only list entries 1 and 3
        ' qualify, the array becomes {1, 3} and the function returns 1.
        Dim FoundSupports As Integer = -1
        If Supports.Count Then
            Try
                For i = 0 To Supports.Count - 1
                    ' A support whose start and end both lie on this wall is counted once, since
                    ' the two wall tests are joined in one condition.
                    If Supports(i).IsActive(LoadCombinationIndex) AndAlso (Supports(i).WallIndex = wallNum Or Supports(i).WallIndexEnd = wallNum) Then
                        FoundSupports = FoundSupports + 1
                        ' The array grows by one slot per match; when nothing matches it is never
                        ' resized, so it keeps whatever the caller passed in.
                        ReDim Preserve SuppNumInTheWall(FoundSupports)
                        SuppNumInTheWall(FoundSupports) = i
                    End If
                Next
            Catch Exception As Exception
            End Try
        End If
        Return FoundSupports
    End Function
    ''' <summary>
    ''' returns the supports which are attached to the wall
    ''' </summary>
    Public Function GetActiveSupportsOnWall(ByRef wallNum As Integer, ByRef LoadCombinationIndex As Integer, ByRef Supports As List(Of SoilReinforcement.Support), ByRef SuppNumInTheWall() As Integer,
                                            ByRef checkpolysolid As Boolean, ByRef minSuppZ As Double) As Integer
        Dim i As Integer
        Dim FoundSupports As Integer = -1
        If Supports IsNot Nothing Then
            Try
                For i = 0 To Supports.Count - 1
                    If Supports(i).IsActive(LoadCombinationIndex) AndAlso (Supports(i).WallIndex = wallNum Or Supports(i).WallIndexEnd = wallNum) Then
                        ' With the filter on, a support exactly at minSuppZ is kept: for minSuppZ
                        ' 2.0, elevations 1.5, 2.0 and 3.0 keep only the last two.
                        If checkpolysolid = False OrElse Not (Supports(i).Elevation < minSuppZ) Then
                            FoundSupports = FoundSupports + 1
                            ReDim Preserve SuppNumInTheWall(FoundSupports)
                            SuppNumInTheWall(FoundSupports) = i
                        End If
                    End If
                Next
            Catch Exception As Exception
            End Try
        End If
        Return FoundSupports
    End Function
    Public Function GetActiveSupportsOnWall(ByRef wallNum As Integer, ByRef LoadCombinationIndex As Integer, ByRef Supports As List(Of SoilReinforcement.Support), ByRef SuppNumInTheWall() As Integer,
                                    ByRef checkpolysolid As Boolean, ByRef minSuppZ As Double, ByRef SuppNumInTheWall_suppZ() As Double) As Integer
        Dim i As Integer
        Dim FoundSupports As Integer = -1
        ' Both outputs are reset, so with no match the caller gets Nothing rather than an array
        ' left over from an earlier call.
        SuppNumInTheWall_suppZ = Nothing
        SuppNumInTheWall = Nothing
        If Supports.Count Then
            Try
                For i = 0 To Supports.Count - 1
                    If Supports(i).IsActive(LoadCombinationIndex) AndAlso (Supports(i).WallIndex = wallNum Or Supports(i).WallIndexEnd = wallNum) Then
                        If checkpolysolid = False OrElse Not (Supports(i).Elevation < minSuppZ) Then
                            FoundSupports = FoundSupports + 1
                            ReDim Preserve SuppNumInTheWall(FoundSupports)
                            ReDim Preserve SuppNumInTheWall_suppZ(FoundSupports)
                            SuppNumInTheWall(FoundSupports) = i
                            ' Elevations stay aligned with the indices, so position k in each
                            ' array describes the same support.
                            SuppNumInTheWall_suppZ(FoundSupports) = Supports(i).Elevation
                        End If
                    End If
                Next
            Catch Exception As Exception
            End Try
        End If
        Return FoundSupports
    End Function
End Module
