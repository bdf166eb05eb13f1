' Shifts 2D polylines sideways by a signed distance and measures the area of a path clipped to a
' rectangle. Offset_Path holds the corner-offset algorithm over parallel X and Y arrays.
' Offset_Path_DPoint repeats the same algorithm over a list of GraphDrawing2.DataPoint. The two
' Offset_NodePathXYplane overloads copy node or slab-point coordinates into arrays, call
' Offset_Path and copy the results back. Each inner vertex moves along a direction built from the
' angles of its two neighbouring segments, stretched by a cosine factor; depending on closedPath,
' the end vertices get either a shift from their single adjacent segment or the same two-neighbour
' treatment with wrap-around. Path_Area_WithinBoundaries closes a path, adds boundary crossings,
' clamps it into a box and passes it to Region_Area.
Partial Module GeometryHelpers

    'Offsets path using distance in D to the left (-)ve (facing direction of the path) or right (+)ve
    Public Sub Offset_Path(ByRef X() As Double, ByRef Y() As Double, ByRef newX() As Double, ByRef newY() As Double, ByRef D As Double, ByVal closedPath As Boolean)
        ' The result goes into newX and newY, which are resized in place, so the caller's arrays
        ' can change length while X and Y are only read. xTmp and yTmp collect the offset points
        ' first, and the outputs are written in one pass at the end.
        Dim prevAng As Double
        Dim nextAng As Double
        Dim ParAng As Double
        Dim angDiff As Double
        Dim angDiffAdjust As Double
        Dim M As Integer
        Dim N2 As Integer
        Dim xChng As Double
        Dim yChng As Double
        Dim xTmp() As Double = Nothing
        Dim yTmp() As Double = Nothing
        Dim closedFlag As Boolean
        ' N2 starts as the last index. It becomes the last distinct vertex index when a repeated
        ' closing point is dropped below.
        N2 = X.GetUpperBound(0)
        ReDim xTmp(N2)
        ReDim yTmp(N2)
        closedFlag = False
        ' A path whose last point repeats the first is treated as a ring: the duplicate is left
        ' out of the offset work and re-added at the end as a copy of the first offset point. For
        ' example, 5 points with point 4 equal to point 0 gives N2 = 3, vertices 0 to 3 are
        ' offset, and the output again has 5 points.
        If X(0) = X(N2) And Y(0) = Y(N2) Then
            N2 = N2 - 1
            ReDim xTmp(N2)
            ReDim yTmp(N2)
            closedFlag = True
        End If
        ' If the last distinct index falls below the GetInt(3) value, the corner calculation is
        ' skipped and the two-point branch further down is used.
        If N2 >= BinaryResources.GetInt(3) Then
            For M = 1 To N2 - 1
                Try
                    ' prevAng comes from the segment joining the previous point to this one, and
                    ' nextAng from the next point to this one, with the current vertex passed
                    ' second both times. If FindAnglefromX throws, the GetDouble(8) value is used
                    ' so one bad segment does not stop the loop.
                    prevAng = FindAnglefromX(X(M - 1), Y(M - 1), X(M), Y(M))
                Catch ex As Exception
                    prevAng = BinaryResources.GetDouble(8)
                End Try
                Try
                    nextAng = FindAnglefromX(X(M + 1), Y(M + 1), X(M), Y(M))
                Catch ex As Exception
                    nextAng = BinaryResources.GetDouble(8)
                End Try
                ' A nextAng equal to the fallback value is replaced by the GetDouble(397) value
                ' before it enters the average.
                If nextAng = BinaryResources.GetDouble(8) Then
                    nextAng = BinaryResources.GetDouble(397)
                End If
                ' ParAng is the sum of both segment angles divided by the GetDouble(11) value,
                ' minus the GetDouble(10) value. The sign of D then decides which side of the path
                ' the vertex moves to.
                ParAng = (nextAng + prevAng) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(10)

                ' Before the cosine correction the shift has length |D| in the ParAng direction,
                ' so D = 2 gives a raw move of 2 units.
                xChng = Math.Cos(ParAng) * D
                yChng = Math.Sin(ParAng) * D

                ' angDiff measures how far ParAng sits from prevAng shifted by the GetDouble(12)
                ' value. Dividing by its cosine lengthens the shift as the two directions diverge,
                ' and the guard skips the division when the cosine equals the GetDouble(8) value.
                angDiff = prevAng - BinaryResources.GetDouble(12) - ParAng
                If Math.Cos(angDiff) <> BinaryResources.GetDouble(8) Then
                    angDiffAdjust = BinaryResources.GetDouble(9) / Math.Cos(angDiff)
                    xChng = xChng * angDiffAdjust
                    yChng = yChng * angDiffAdjust
                End If
                xTmp(M) = X(M) + xChng
                yTmp(M) = Y(M) + yChng
            Next
            ' With closedPath True the first and last vertices do not look across the gap. Each is
            ' shifted by D along its single adjacent segment's angle plus the GetDouble(12) value.
            If closedPath = True Then
                Try
                    prevAng = FindAnglefromX(X(1), Y(1), X(0), Y(0))
                Catch ex As Exception
                    prevAng = BinaryResources.GetDouble(8)
                End Try
                xChng = D * Math.Cos(prevAng + BinaryResources.GetDouble(12))
                yChng = D * Math.Sin(prevAng + BinaryResources.GetDouble(12))
                xTmp(0) = X(0) + xChng
                yTmp(0) = Y(0) + yChng
                Try
                    ' As for vertex 0, the later point of the segment is passed first, so both end
                    ' segments are measured in the same sense and the rotation puts the shift on
                    ' the same side of the path.
                    prevAng = FindAnglefromX(X(N2), Y(N2), X(N2 - 1), Y(N2 - 1))
                Catch ex As Exception
                    prevAng = BinaryResources.GetDouble(8)
                End Try
                xChng = D * Math.Cos(prevAng + BinaryResources.GetDouble(12))
                yChng = D * Math.Sin(prevAng + BinaryResources.GetDouble(12))
                xTmp(N2) = X(N2) + xChng
                yTmp(N2) = Y(N2) + yChng
            Else
                ' Otherwise the end vertices are handled like interior ones with the path wrapping
                ' round. Vertex N2 uses vertex 0 as its next point, and vertex 0 below uses vertex
                ' N2 as its previous point.
                M = N2
                Try
                    prevAng = FindAnglefromX(X(N2 - 1), Y(N2 - 1), X(N2), Y(N2))
                Catch ex As Exception
                    prevAng = BinaryResources.GetDouble(8)
                End Try
                Try
                    nextAng = FindAnglefromX(X(0), Y(0), X(N2), Y(N2))
                Catch ex As Exception
                    nextAng = BinaryResources.GetDouble(8)
                End Try
                If nextAng = BinaryResources.GetDouble(8) Then
                    nextAng = BinaryResources.GetDouble(397)
                End If
                ParAng = (nextAng + prevAng) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(10)
                xChng = Math.Cos(ParAng) * D
                yChng = Math.Sin(ParAng) * D
                angDiff = prevAng - BinaryResources.GetDouble(12) - ParAng
                If Math.Cos(angDiff) <> BinaryResources.GetDouble(8) Then
                    angDiffAdjust = BinaryResources.GetDouble(9) / Math.Cos(angDiff)
                    xChng = xChng * angDiffAdjust
                    yChng = yChng * angDiffAdjust
                End If
                xTmp(M) = X(M) + xChng
                yTmp(M) = Y(M) + yChng
                M = 0
                Try
                    prevAng = FindAnglefromX(X(N2), Y(N2), X(0), Y(0))
                Catch ex As Exception
                    prevAng = BinaryResources.GetDouble(8)
                End Try
                Try
                    nextAng = FindAnglefromX(X(1), Y(1), X(0), Y(0))
                Catch ex As Exception
                    nextAng = BinaryResources.GetDouble(8)
                End Try
                ParAng = (nextAng + prevAng) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(10)
                xChng = Math.Cos(ParAng) * D
                yChng = Math.Sin(ParAng) * D
                angDiff = prevAng - BinaryResources.GetDouble(12) - ParAng
                If Math.Cos(angDiff) <> BinaryResources.GetDouble(8) Then
                    angDiffAdjust = BinaryResources.GetDouble(9) / Math.Cos(angDiff)
                    xChng = xChng * angDiffAdjust
                    yChng = yChng * angDiffAdjust
                End If
                xTmp(M) = X(M) + xChng
                yTmp(M) = Y(M) + yChng
            End If
        Else
            ' Short paths get one shared shift, computed from the segment between points 0 and 1.
            ' Both points move by the same xChng and yChng, and N2 is set to 1 so exactly two
            ' offset points are copied out.
            Try
                prevAng = FindAnglefromX(X(1), Y(1), X(0), Y(0))
            Catch ex As Exception
                prevAng = BinaryResources.GetDouble(8)
            End Try
            xChng = D * Math.Cos(prevAng + BinaryResources.GetDouble(12))
            yChng = D * Math.Sin(prevAng + BinaryResources.GetDouble(12))
            xTmp(0) = X(0) + xChng
            yTmp(0) = Y(0) + yChng
            N2 = 1
            xTmp(N2) = X(N2) + xChng
            yTmp(N2) = Y(N2) + yChng
        End If
        ' The outputs are written only here, so if an exception escapes the corner work above, the
        ' caller's newX and newY keep their previous contents.
        If N2 >= 1 Then
            ReDim Preserve newX(N2), newY(N2)
            For M = 0 To N2
                newX(M) = xTmp(M)
                newY(M) = yTmp(M)
            Next
            ' For a ring, one extra slot is added and filled with the first offset point,
            ' restoring the closing duplicate dropped at the start.
            If closedFlag = True Then
                N2 = N2 + 1
                ReDim Preserve newX(N2), newY(N2)
                newX(N2) = newX(0)
                newY(N2) = newY(0)
            End If
        End If
    End Sub

    'Offsets path using distance in D to the left (-)ve (facing direction of the path) or right (+)ve
    Public Function Offset_Path_DPoint(ByVal path As List(Of GraphDrawing2.DataPoint), ByVal D As Double, ByVal closedPath As Boolean) As List(Of GraphDrawing2.DataPoint)
        ' A Nothing list, or one with fewer points than the GetInt(3) value, returns an empty list
        ' instead of an offset path.
        If path Is Nothing OrElse path.Count < BinaryResources.GetInt(3) Then Return New List(Of GraphDrawing2.DataPoint)
        Dim prevAng As Double
        Dim nextAng As Double
        Dim ParAng As Double
        Dim angDiff As Double
        Dim angDiffAdjust As Double
        Dim M As Integer
        Dim N2 As Integer
        Dim xChng As Double
        Dim yChng As Double
        N2 = path.Count - 1
        ' The points are copied into npath so that removing a closing duplicate below leaves the
        ' caller's list untouched.
        Dim npath As New List(Of GraphDrawing2.DataPoint)
        For Each pt As GraphDrawing2.DataPoint In path
            Dim npt As New GraphDrawing2.DataPoint
            npt.X = pt.X : npt.Y = pt.Y
            npath.Add(npt)
        Next
        Dim closedFlag As Boolean = False
        If path(0).X = path(N2).X And path(0).Y = path(N2).Y Then
            N2 = N2 - 1
            npath.RemoveAt(npath.Count - 1)
            closedFlag = True
        End If
        ' res is filled with blank points in advance so each offset vertex can be stored by index,
        ' in the order the interior loop and the end cases produce them.
        Dim res As New List(Of GraphDrawing2.DataPoint)
        For M = 0 To N2
            res.Add(New GraphDrawing2.DataPoint)
        Next
        If N2 >= BinaryResources.GetInt(3) Then
            For M = 1 To N2 - 1
                Try
                    prevAng = FindAnglefromX(npath(M - 1).X, npath(M - 1).Y, npath(M).X, npath(M).Y)
                Catch ex As Exception
                    prevAng = BinaryResources.GetDouble(8)
                End Try
                Try
                    nextAng = FindAnglefromX(npath(M + 1).X, npath(M + 1).Y, npath(M).X, npath(M).Y)
                Catch ex As Exception
                    nextAng = BinaryResources.GetDouble(8)
                End Try
                If nextAng = BinaryResources.GetDouble(8) Then
                    nextAng = BinaryResources.GetDouble(397)
                End If
                ParAng = (nextAng + prevAng) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(10)

                xChng = Math.Cos(ParAng) * D
                yChng = Math.Sin(ParAng) * D

                angDiff = prevAng - BinaryResources.GetDouble(12) - ParAng
                ' Here the cosine is rounded to GetInt(2) decimal places before the comparison, so
                ' a cosine close to the GetDouble(8) value also skips the division. The end-vertex
                ' checks below compare the unrounded cosine.
                If Math.Round(Math.Cos(angDiff), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
                    angDiffAdjust = BinaryResources.GetDouble(9) / Math.Cos(angDiff)
                    xChng = xChng * angDiffAdjust
                    yChng = yChng * angDiffAdjust
                End If
                Dim pt As New GraphDrawing2.DataPoint
                pt.X = npath(M).X + xChng
                pt.Y = npath(M).Y + yChng
                res(M) = pt
            Next
            ' End handling matches Offset_Path: with closedPath True, vertices 0 and N2 are
            ' shifted by D along their single adjacent segment rotated by the GetDouble(12) value.
            ' Otherwise they use wrap-around neighbours.
            If closedPath = True Then
                Try
                    prevAng = FindAnglefromX(npath(1).X, npath(1).Y, npath(0).X, npath(0).Y)
                Catch ex As Exception
                    prevAng = BinaryResources.GetDouble(8)
                End Try
                xChng = D * Math.Cos(prevAng + BinaryResources.GetDouble(12))
                yChng = D * Math.Sin(prevAng + BinaryResources.GetDouble(12))
                Dim pt1 As New GraphDrawing2.DataPoint
                pt1.X = npath(0).X + xChng
                pt1.Y = npath(0).Y + yChng
                res(0) = pt1
                Try
                    prevAng = FindAnglefromX(npath(N2).X, npath(N2).Y, npath(N2 - 1).X, npath(N2 - 1).Y)
                Catch ex As Exception
                    prevAng = BinaryResources.GetDouble(8)
                End Try
                xChng = D * Math.Cos(prevAng + BinaryResources.GetDouble(12))
                yChng = D * Math.Sin(prevAng + BinaryResources.GetDouble(12))
                Dim pt2 As New GraphDrawing2.DataPoint
                pt2.X = npath(N2).X + xChng
                pt2.Y = npath(N2).Y + yChng
                res(N2) = pt2
            Else
                M = N2
                Try
                    prevAng = FindAnglefromX(npath(N2 - 1).X, npath(N2 - 1).Y, npath(N2).X, npath(N2).Y)
                Catch ex As Exception
                    prevAng = BinaryResources.GetDouble(8)
                End Try
                Try
                    nextAng = FindAnglefromX(npath(0).X, npath(0).Y, npath(N2).X, npath(N2).Y)
                Catch ex As Exception
                    nextAng = BinaryResources.GetDouble(8)
                End Try
                If nextAng = BinaryResources.GetDouble(8) Then
                    nextAng = BinaryResources.GetDouble(397)
                End If
                ParAng = (nextAng + prevAng) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(10)
                xChng = Math.Cos(ParAng) * D
                yChng = Math.Sin(ParAng) * D
                angDiff = prevAng - BinaryResources.GetDouble(12) - ParAng
                If Math.Cos(angDiff) <> BinaryResources.GetDouble(8) Then
                    angDiffAdjust = BinaryResources.GetDouble(9) / Math.Cos(angDiff)
                    xChng = xChng * angDiffAdjust
                    yChng = yChng * angDiffAdjust
                End If
                Dim pt1 As New GraphDrawing2.DataPoint
                pt1.X = npath(M).X + xChng
                pt1.Y = npath(M).Y + yChng
                res(M) = pt1
                M = 0
                Try
                    prevAng = FindAnglefromX(npath(N2).X, npath(N2).Y, npath(0).X, npath(0).Y)
                Catch ex As Exception
                    prevAng = BinaryResources.GetDouble(8)
                End Try
                Try
                    nextAng = FindAnglefromX(npath(1).X, npath(1).Y, npath(0).X, npath(0).Y)
                Catch ex As Exception
                    nextAng = BinaryResources.GetDouble(8)
                End Try
                ParAng = (nextAng + prevAng) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(10)
                xChng = Math.Cos(ParAng) * D
                yChng = Math.Sin(ParAng) * D
                angDiff = prevAng - BinaryResources.GetDouble(12) - ParAng
                If Math.Cos(angDiff) <> BinaryResources.GetDouble(8) Then
                    angDiffAdjust = BinaryResources.GetDouble(9) / Math.Cos(angDiff)
                    xChng = xChng * angDiffAdjust
                    yChng = yChng * angDiffAdjust
                End If
                Dim pt As New GraphDrawing2.DataPoint
                pt.X = npath(M).X + xChng
                pt.Y = npath(M).Y + yChng
                res(M) = pt
            End If
        Else
            ' Below the threshold, the first two points get the same shift from the first segment.
            ' Any other entries of res keep the blank DataPoint placed there earlier.
            If npath.Count > 1 Then
                Try
                    prevAng = FindAnglefromX(npath(1).X, npath(1).Y, npath(0).X, npath(0).Y)
                Catch ex As Exception
                    prevAng = BinaryResources.GetDouble(8)
                End Try
                xChng = D * Math.Cos(prevAng + BinaryResources.GetDouble(12))
                yChng = D * Math.Sin(prevAng + BinaryResources.GetDouble(12))
                Dim pt As New GraphDrawing2.DataPoint
                pt.X = npath(0).X + xChng
                pt.Y = npath(0).Y + yChng
                res(0) = pt
                Dim pt1 As New GraphDrawing2.DataPoint
                pt1.X = npath(1).X + xChng
                pt1.Y = npath(1).Y + yChng
                res(1) = pt1
            End If
        End If
        ' The closing point is a separate DataPoint holding res(0)'s coordinates, added after all
        ' offsets so the ring shape of the input is reproduced.
        If closedFlag Then
            Dim pt As New GraphDrawing2.DataPoint
            pt.X = res(0).X
            pt.Y = res(0).Y
            res.Add(pt)
        End If
        Return res
    End Function

    ''' <summary>
    ''' Offsets an array of nodes in the XY plane. Only X and Y are copied out and written back, so
    ''' the other node members are kept, and npath is resized with ReDim Preserve to the input's
    ''' upper bound. Any exception is swallowed, which can leave npath partly updated.
    ''' </summary>
    Public Sub Offset_NodePathXYplane(ByRef path() As NodeTools.Node, ByRef npath() As NodeTools.Node, ByRef D As Double, ByVal closedpath As Boolean)
        Dim i As Object
        Try
            Dim Len As Object = path.GetUpperBound(0)
            Dim xloc(Len) As Double
            Dim yloc(Len) As Double
            Dim nxloc(Len) As Double
            Dim nyloc(Len) As Double
            For i = 0 To Len
                xloc(i) = path(i).X
                yloc(i) = path(i).Y
            Next
            ' nxloc and nyloc are passed ByRef, so their final length is whatever Offset_Path sets
            ' when it resizes its outputs.
            Offset_Path(xloc, yloc, nxloc, nyloc, D, closedpath)
            ReDim Preserve npath(Len)
            For i = 0 To Len
                npath(i).X = nxloc(i)
                npath(i).Y = nyloc(i)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Does the same conversion for slab points and returns a new list in which each result keeps
    ''' the Z of the input point at the same index. If an exception occurs, the points added so far
    ''' are returned; a Nothing path gives an empty list because the failure is caught.
    ''' </summary>
    Public Function Offset_NodePathXYplane(ByRef path As List(Of SlabReinforcement.SlabPoint), ByRef D As Double, ByVal closedpath As Boolean) As List(Of SlabReinforcement.SlabPoint)
        Dim xloc() As Double
        Dim yloc() As Double
        Dim nxloc() As Double
        Dim nyloc() As Double
        Dim i As Object
        Dim res As New List(Of SlabReinforcement.SlabPoint)
        Try
            Dim Len As Object = path.Count - 1
            ReDim xloc(Len)
            ReDim yloc(Len)
            ReDim nxloc(Len)
            ReDim nyloc(Len)
            For i = 0 To Len
                xloc(i) = path(i).X
                yloc(i) = path(i).Y
            Next
            Offset_Path(xloc, yloc, nxloc, nyloc, D, closedpath)
            For i = 0 To Len
                res.Add(New SlabReinforcement.SlabPoint With {.X = nxloc(i), .Y = nyloc(i), .Z = path(i).Z})
            Next
        Catch ex As Exception
        End Try
        Return res
    End Function

    Public Function Path_Area_WithinBoundaries(ByRef xloc() As Double, ByRef yloc() As Double,
                                               ByVal Xmax As Double, ByVal Xmin As Double,
                                               ByVal Ymax As Double, ByVal Ymin As Double) As Double

        'Complies with General(region) Polygon Algorithm to calculate area which is not dependent on order of points and allow areas with holes
        Dim revX() As Double = Nothing
        Dim revY() As Double = Nothing
        Dim i As Integer
        Dim Nmax As Integer
        Try

            Nmax = xloc.GetUpperBound(0)
            Array_Copy(xloc, revX, Nmax)
            Array_Copy(yloc, revY, Nmax)

            Nmax = revX.GetUpperBound(0)
            ' If the last point does not already repeat the first, one slot holding the first
            ' input point is added, so the ring is closed before crossings are inserted.
            If revX(0) = revX(Nmax) And revY(0) = revY(Nmax) Then
            Else
                ReDim Preserve revX(Nmax + 1)
                ReDim Preserve revY(Nmax + 1)
                Nmax = Nmax + 1
                revX(Nmax) = xloc(0)
                revY(Nmax) = yloc(0)
            End If

            Try
                ' Path_Insert_Xintersect is called once per bound, with the Y arrays passed first
                ' for Ymax and Ymin so the same routine serves the other axis. Each call has its
                ' own Try, so a failure on one bound does not block the others.
                Path_Insert_Xintersect(revX, revY, Xmin)
            Catch ex As Exception

            End Try
            Try
                Path_Insert_Xintersect(revX, revY, Xmax)
            Catch ex As Exception

            End Try

            Try
                Path_Insert_Xintersect(revY, revX, Ymax)
            Catch ex As Exception

            End Try
            Try
                Path_Insert_Xintersect(revY, revX, Ymin)
            Catch ex As Exception

            End Try


            ' Nmax is read again because the calls above receive the arrays ByRef and may resize
            ' them.
            Nmax = revX.GetUpperBound(0)

            ' Each coordinate is then clamped into the box, which moves any point outside onto the
            ' nearest edge. For example, with Xmax = 10 a point at (12, 5) becomes (10, 5).
            For i = 0 To Nmax
                revX(i) = Math.Max(revX(i), Xmin)
            Next

            For i = 0 To Nmax
                revX(i) = Math.Min(revX(i), Xmax)
            Next

            For i = 0 To Nmax
                revY(i) = Math.Max(revY(i), Ymin)
            Next

            For i = 0 To Nmax
                revY(i) = Math.Min(revY(i), Ymax)
            Next

            'Calculate total area and deduct holes
            Return Region_Area(revX, revY, True)

        Catch ex As Exception
            ' Any exception, such as one from a Nothing input array, returns the GetDouble(8)
            ' value instead of raising an error.
            Return BinaryResources.GetDouble(8)
        End Try
    End Function
End Module
