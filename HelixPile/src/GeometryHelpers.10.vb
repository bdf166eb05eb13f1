Partial Module GeometryHelpers
    ''' <summary>
    ''' Keeps the whole path or drops it, depending on which side of the main baseline segment a
    ''' sample path point lies. The sample is the point at index Count \ 3 (10 points give index 3).
    ''' pathPoints must therefore not be empty, and baselinePoints needs at least two points.
    ''' </summary>
    Public Function DetermineKeepEntirePath(pathPoints As List(Of GraphDrawing2.DataPoint), baselinePoints As List(Of GraphDrawing2.DataPoint), removeGreater As Boolean) As List(Of GraphDrawing2.DataPoint)
        Dim ret As List(Of GraphDrawing2.DataPoint)

        'Finding Find Main Cut Point
        Dim nPoint As Integer = pathPoints.Count \ 3
        Dim mainCutPoint As GraphDrawing2.DataPoint = pathPoints(nPoint)

        'Finding Find Main Cut Segment
        Dim nMainCutSegment As Integer = FindMainCutSegment(baselinePoints)
        Dim cSegmentPoint1 As GraphDrawing2.DataPoint = baselinePoints(nMainCutSegment)
        Dim cSegmentPoint2 As GraphDrawing2.DataPoint = baselinePoints(nMainCutSegment + 1)

        Dim segDirectionX As Double = cSegmentPoint2.X - cSegmentPoint1.X
        Dim segDirectionY As Double = cSegmentPoint2.Y - cSegmentPoint1.Y
        Dim pointVectorX As Double = mainCutPoint.X - cSegmentPoint1.X
        Dim pointVectorY As Double = mainCutPoint.Y - cSegmentPoint1.Y
        ' 2D cross product of the segment direction with the vector to the sample point. A
        ' positive or zero value means the point lies on or to the left of the segment direction.
        ' Example: segment (0,0) to (10,0) and point (4,2) give 10*2 - 0*4 = 20.
        Dim crossProduct As Double = segDirectionX * pointVectorY - segDirectionY * pointVectorX

        'Which side
        Dim InsideSection As Boolean
        If removeGreater Then
            InsideSection = ((crossProduct < 0) = False)
        Else
            InsideSection = ((crossProduct < 0) = False)
        End If

        ' The path is kept when the cross product is zero or positive. The point (4,-2) in the
        ' example above gives -20 and an empty list.
        If InsideSection Then
            ret = pathPoints
        Else
            'Return empty list
            ret = New List(Of GraphDrawing2.DataPoint)
        End If

        Return ret
    End Function


    ''' <summary>
    ''' Returns the index i of the chosen baseline segment, which runs from point i to point i+1,
    ''' and defaults to 0. Segments starting at indexes 0 to Count-3 are scanned. A segment counts
    ''' as horizontal when its vertical rise is under 0.24.
    ''' </summary>
    Public Function FindMainCutSegment(baselinePoints As List(Of GraphDrawing2.DataPoint)) As Integer
        'Find main segment (horizontal) to cut (the largest)
        Dim maxLength As Double = 0
        Dim nMainCutSegment As Integer = 0

        For i As Integer = 0 To baselinePoints.Count - 3
            Dim segmentLength As Double = DistanceBetweenPoints(baselinePoints(i), baselinePoints(i + 1))
            Dim dY As Double = Math.Abs(baselinePoints(i + 1).Y - baselinePoints(i).Y)

            'Horizontal segment
            If dY < 0.24 Then
                ' The longest horizontal segment wins. Example: for points (0,0), (5,0.1), (5,3),
                ' (12,3), (12,3.5), segment 0 is horizontal with length about 5. Segment 1 rises
                ' 2.9 and is skipped. Segment 2 is horizontal with length 7, so 2 is returned.
                If segmentLength > maxLength Then
                    maxLength = segmentLength
                    nMainCutSegment = i
                End If
            Else  'Non-horizontal (segment)
                'No horizontal segment found => get the longest segment
                If maxLength = 0 Then
                    If segmentLength > maxLength Then
                        maxLength = segmentLength
                        nMainCutSegment = i
                    End If
                End If
            End If
        Next

        Return nMainCutSegment
    End Function

    ''' <summary>
    ''' Cuts the path at the intersection. With removeGreater it keeps the intersection point
    ''' followed by the points after it; otherwise it keeps the points up to the cut followed by the
    ''' intersection point. Example: ArcLength 3.4 on 8 points gives the intersection plus points 4
    ''' to 7, or points 0 to 3 plus the intersection.
    ''' </summary>
    Public Function BuildCutPath(ByVal pathPoints As List(Of GraphDrawing2.DataPoint), intersection As PathIntersection, removeGreater As Boolean) As List(Of GraphDrawing2.DataPoint)
        Dim newCutPath As List(Of GraphDrawing2.DataPoint) = New List(Of GraphDrawing2.DataPoint)

        ' Only the integer part is used, as the index of the last path point before the cut.
        Dim archCutIndex As Double = intersection.ArcLength

        Dim intersectionPoint As GraphDrawing2.DataPoint = intersection.Point

        If removeGreater Then
            newCutPath.Add(intersectionPoint)

            For i As Integer = Math.Floor(archCutIndex) + 1 To pathPoints.Count - 1
                newCutPath.Add(pathPoints(i))
            Next

        Else
            For i As Integer = 0 To Math.Floor(archCutIndex)
                newCutPath.Add(pathPoints(i))
            Next

            newCutPath.Add(intersectionPoint)
        End If

        Return newCutPath
    End Function

    Function AdjustPathPointsToBaseline(pathPoints As List(Of GraphDrawing2.DataPoint), cBaselineData As List(Of GraphDrawing2.DataPoint)) As List(Of GraphDrawing2.DataPoint)
        Dim ret As List(Of GraphDrawing2.DataPoint)
        ' Inputs with no path points, or with fewer than three baseline points, are returned as
        ' the same list object, not a copy.
        If pathPoints Is Nothing OrElse pathPoints.Count = 0 OrElse cBaselineData Is Nothing OrElse cBaselineData.Count < 3 Then
            ret = pathPoints
            Return ret
        End If

        ret = New List(Of GraphDrawing2.DataPoint)
        ' n is declared once and passed on every call, so any change the lookup makes to it
        ' carries over to the next point.
        Dim n As Integer = 0

        For i As Integer = 0 To pathPoints.Count - 1
            Dim p As GraphDrawing2.DataPoint = pathPoints(i)
            Dim yb As Double = 0 ' baseline Y

            ' Use your function for interpolating Y at given X using a data index hint
            If Find_VALatX(cBaselineData, p.X, yb, n) Then
                ' If Y of path point is lower than baseline, push it up
                If p.Y < yb Then
                    ' A new point replaces one that lies below the baseline, so the original point
                    ' object is not modified. Example: (3, 1) under a baseline height of 2.5
                    ' becomes (3, 2.5).
                    Dim newPt As New GraphDrawing2.DataPoint
                    newPt.X = p.X
                    newPt.Y = yb ' same X, adjusted Y
                    ret.Add(newPt)
                Else
                    ret.Add(p)
                End If
            Else
                ' If no intersection, keep point as is
                ret.Add(p)
            End If
        Next

        Return ret
    End Function


    ''' <summary>
    ''' Replaces each element with a new point whose X and Y are rounded to numerOfDecimals.
    ''' Math.Round rounds half to even by default, so with 0 decimals 2.5 becomes 2 and 3.5 becomes
    ''' 4.
    ''' </summary>
    Public Sub RoundCoordinatesDpoint(ByRef points() As GraphDrawing2.DataPoint, numerOfDecimals As Integer)
        ' GetUpperBound(0) is -1 for an empty array, which ends the call here.
        If points Is Nothing OrElse points.GetUpperBound(0) < 0 Then
            Return
        End If

        For n As Integer = 0 To points.GetUpperBound(0)
            points(n) = New GraphDrawing2.DataPoint With {
            .X = Math.Round(points(n).X, numerOfDecimals),
            .Y = Math.Round(points(n).Y, numerOfDecimals)
        }
        Next
    End Sub


    ''' <summary>
    ''' List overload with the same rounding. It writes each rounded point back through the indexer,
    ''' so the list object itself is kept.
    ''' </summary>
    Public Sub RoundCoordinatesDpoint(ByRef points As List(Of GraphDrawing2.DataPoint), numerOfDecimals As Integer)
        Dim nPoints As Integer
        If points Is Nothing OrElse points.Count = 0 Then
            Return
        End If

        nPoints = points.Count - 1
        For n As Integer = 0 To nPoints
            points(n) = New GraphDrawing2.DataPoint With {
            .X = Math.Round(points(n).X, numerOfDecimals),
            .Y = Math.Round(points(n).Y, numerOfDecimals)
        }
        Next

    End Sub

    ''' <summary>
    ''' Builds a closed polygon from paired x and y values, using only as many vertices as the
    ''' shorter array holds, and splits it along the line through (xa, ya) and (xb, yb). It returns
    ''' the first piece whose vertex average lies left of that line, as a list holding an x array
    ''' and a y array.
    ''' </summary>
    Public Function calcCroppedPolygon(ByRef polX() As Double, ByRef polY() As Double, xa As Double, ya As Double, xb As Double, yb As Double) As List(Of Double())
        'Converting
        Dim inPoly As New ObbeNia.sPolylineType
        For i As Integer = 0 To Math.Min(polX.Length - 1, polY.Length - 1)
            inPoly.addVertex(New ObbeNia.sVertexType(polX(i), polY(i), 0))
        Next i
        inPoly.closed = True

        Dim fracLine As New ObbeNia.slineType
        fracLine.setFromPoints(New ObbeNia.sVertexType(xa, ya, 0), New ObbeNia.sVertexType(xb, yb, 0))

        'Splitting polygon
        Dim splitPolys As List(Of ObbeNia.sPolylineType) = New List(Of ObbeNia.sPolylineType)
        ' The empty list created above is discarded and replaced by the result of the split.
        splitPolys = inPoly.splitByLine(fracLine)

        For Each splitPoly As ObbeNia.sPolylineType In splitPolys
            Dim middleOfPoly As ObbeNia.sVertexType = splitPoly.calcVertexAverage()
            ' WhichSide returns -1 for the left side of the direction from (xa, ya) to (xb, yb). A
            ' piece whose average lies on the line or to the right is skipped.
            If WhichSide(middleOfPoly.X, middleOfPoly.Y, xa, ya, xb, yb) = -1 Then
                'Convertion from polygon to 2 arrays
                Dim nPoints As Integer = splitPoly.vertex.Count
                Dim xx(nPoints - 1) As Double
                Dim yy(nPoints - 1) As Double
                For i As Integer = 0 To nPoints - 1
                    xx(i) = splitPoly.vertex(i).X
                    yy(i) = splitPoly.vertex(i).Y
                Next i

                Return New List(Of Double()) From {xx, yy}
            End If
        Next

        ' Nothing signals that no piece lies left of the line.
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the same closed polygon as calcCroppedPolygon and asks the polyline whether it
    ''' contains (x0, y0).
    ''' </summary>
    Public Function checkPointInPolygon(ByRef polX() As Double, ByRef polY() As Double, x0 As Double, y0 As Double) As Boolean
        Dim inPoly As New ObbeNia.sPolylineType
        For i As Integer = 0 To Math.Min(polX.Length - 1, polY.Length - 1)
            inPoly.addVertex(New ObbeNia.sVertexType(polX(i), polY(i), 0))
        Next i
        inPoly.closed = True

        Return inPoly.containsVertex(New ObbeNia.sVertexType(x0, y0, 0))
    End Function

    ''' <summary>
    ''' Takes the sign of the cross product of (d - c) with (p - c) and maps it to -1 for left, 0
    ''' for on the line and 1 for right. Example: c (0,0), d (1,0) and p (0,1) give 1*1 - 0*0 = 1,
    ''' so the result is -1.
    ''' </summary>
    Friend Function WhichSide(px As Double, py As Double, cx As Double, cy As Double, dx As Double, dy As Double) As Integer
        Dim cross As Double = (py - cy) * (dx - cx) - (dy - cy) * (px - cx)
        If cross > 0 Then
            Return -1
        ElseIf cross = 0 Then
            Return 0
        Else
            Return 1
        End If
    End Function

    Public Class NodeWithLayers
        Public Name As String 'Name
        Public TAG As String  'Tag
        Public X As Double    'X 
        Public Y As Double    'Y
        Public Z() As Double

        ''' <summary>
        ''' Passing True takes a new tag from the shared counter. False leaves TAG unset so that
        ''' Clone can assign it.
        ''' </summary>
        Public Sub New(ByVal bCreateTag As Boolean)
            If bCreateTag Then TAG = SetNextTag()
        End Sub

        ''' <summary>
        ''' With bClonetag False the copy has no tag, so tag lookups will not find it.
        ''' </summary>
        Public Function Clone(ByVal bClonetag As Boolean) As GeometryHelpers.NodeWithLayers
            Dim ret As New GeometryHelpers.NodeWithLayers(False)

            ret.Name = Name
            ret.X = X
            ret.Y = Y
            GeometryHelpers.Array_Copy(Z, ret.Z)

            If bClonetag Then ret.TAG = TAG

            Return ret
        End Function

        ''' <summary>
        ''' Shared by all instances. SetNextTag only increases it, so each tag it creates differs
        ''' from the earlier ones.
        ''' </summary>
        Public Shared TagCounter As Integer 'Last Tag number

        ''' <summary>
        ''' The counter is incremented first, so the first tag is "#1", then "#2".
        ''' </summary>
        Public Shared Function SetNextTag() As String
            TagCounter += 1
            Return "#" & TagCounter
        End Function

        ''' <summary>
        ''' Linear search that returns the index of the first node with that tag, or -1 for a null
        ''' or empty list or when nothing matches.
        ''' </summary>
        Public Shared Function ReturnNodeIndexFromTag(ByRef n As List(Of GeometryHelpers.NodeWithLayers), ByRef sTag As String) As Integer
            If n Is Nothing Then
                Return -1
            ElseIf n.Count = 0 Then
                Return -1
            End If

            For i As Integer = 0 To n.Count - 1
                If n(i).TAG = sTag Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Returns an empty string for a null or empty list, or for an index outside 0 to Count-1.
        ''' </summary>
        Public Shared Function ReturnNodeTagFromIndex(ByRef n As List(Of GeometryHelpers.NodeWithLayers), ByRef nIndex As Integer) As String
            If n Is Nothing Then
                Return ""
            ElseIf n.Count = 0 Then
                Return ""
            ElseIf nIndex < 0 Then
                Return ""
            ElseIf nIndex > n.Count - 1 Then
                Return ""
            Else
                Return n(nIndex).TAG
            End If
        End Function

        ''' <summary>
        ''' Leaves all six outputs unchanged for an empty list. With bresetVars True the bounds
        ''' start from the first node. With False they extend the values passed in, so several lists
        ''' can be combined by repeated calls.
        ''' </summary>
        Public Shared Sub FindMaxMinXY(ByRef n As List(Of GeometryHelpers.NodeWithLayers), ByRef minx As Double, ByRef maxx As Double, ByRef miny As Double, ByRef maxy As Double, ByRef minz As Double, ByRef maxz As Double, Optional ByVal bresetVars As Boolean = True)
            If n.Count = 0 Then Exit Sub

            If bresetVars Then
                minx = n(0).X
                maxx = minx
                miny = n(0).Y
                maxy = miny

                If Not (n(0).Z Is Nothing) Then
                    minz = GeometryHelpers.Array_FindMin(n(0).Z)
                    maxz = minz
                End If

            End If


            For i As Integer = 0 To n.Count - 1
                minx = Math.Min(n(i).X, minx)
                maxx = Math.Max(maxx, n(i).X)
                miny = Math.Min(n(i).Y, miny)
                maxy = Math.Max(n(i).Y, maxy)

                ' Z bounds are updated only when the first node has a Z array. In that case every
                ' node's Z array is read.
                If Not (n(0).Z Is Nothing) Then
                    minz = Math.Min(GeometryHelpers.Array_FindMin(n(i).Z), minz)
                    maxz = Math.Max(GeometryHelpers.Array_FindMax(n(i).Z), maxz)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Tags are cloned as well, so tag lookups on the copy find the same positions as on the
        ''' source.
        ''' </summary>
        Public Shared Function CloneList(ByRef sourceList As List(Of GeometryHelpers.NodeWithLayers)) As List(Of GeometryHelpers.NodeWithLayers)
            CloneList = New List(Of GeometryHelpers.NodeWithLayers)
            For Each n As GeometryHelpers.NodeWithLayers In sourceList
                CloneList.Add(n.Clone(True))
            Next
        End Function

        Public Shared Function ReturnFromTag(ByRef n As List(Of GeometryHelpers.NodeWithLayers), ByRef tag As String) As GeometryHelpers.NodeWithLayers
            If n Is Nothing Then
                Return Nothing
            ElseIf n.Count = 0 Then
                Return Nothing
            End If

            For i As Integer = 0 To n.Count - 1
                If n(i).TAG = tag Then Return n(i)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Passes the same stageIndex to every node's own DeleteStage, keeping their Z arrays in
        ''' step.
        ''' </summary>
        Public Shared Sub DeleteStage(ByRef stageIndex As Integer, ByRef n As List(Of GeometryHelpers.NodeWithLayers))
            For Each qq As GeometryHelpers.NodeWithLayers In n
                qq.DeleteStage(stageIndex)
            Next
        End Sub

        Public Sub DeleteStage(ByRef stageIndex As Integer)
            GeometryHelpers.Array_RemoveItem(Z, stageIndex)
        End Sub

    End Class


    Public Class OffsetPoint
        Public Name As String
        Public OriginX As Double
        Public OriginY As Double
        Public OriginZ As Double
        Public DirectionX As Double 'x' direction
        Public DirectionY As Double 'y' direction
        Public Offset As Double 'z' direction

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Moves the origin along (DirectionX, DirectionY, Offset) by r. Because r is an Object,
        ''' each product is resolved at run time. Example: direction (0, 1), Offset 0 and r = 2 add
        ''' 2 to OriginY.
        ''' </summary>
        Public Sub ParallelOffset(ByVal r As Object)
            OriginX += DirectionX * r
            OriginY += DirectionY * r
            OriginZ += Offset * r
        End Sub

        ''' <summary>
        ''' Places the origin at p1 with a zero Offset. The direction becomes the unit vector a
        ''' quarter turn from the angle FindAnglefromX returns for the two points.
        ''' </summary>
        Public Sub SetVerticalFromTwoPoints(ByVal p1 As NodeTools.Node, ByVal p2 As NodeTools.Node)
            OriginX = p1.X
            OriginY = p1.Y
            OriginZ = p1.Z
            Offset = 0
            ' If the angle calculation throws, the direction keeps its previous values while the
            ' origin has already been updated.
            Try
                Dim angle As Double = GeometryHelpers.FindAnglefromX(p2.X, p2.Y, p1.X, p1.Y)
                angle += Math.PI / 2
                DirectionX = Math.Cos(angle)
                DirectionY = Math.Sin(angle)
            Catch ex As Exception
            End Try
        End Sub

    End Class


    Public Class Plane3D
        Public Property Point1() As SlabReinforcement.SlabPoint
            Get
                Return Me._firstPoint
            End Get
            Set(ByVal value As SlabReinforcement.SlabPoint)
                Me._firstPoint = value
            End Set
        End Property

        Public Property Point2() As SlabReinforcement.SlabPoint
            Get
                Return Me._secondPoint
            End Get
            Set(ByVal value As SlabReinforcement.SlabPoint)
                Me._secondPoint = value
            End Set
        End Property

        Public Property Point3() As SlabReinforcement.SlabPoint
            Get
                Return _thirdPoint
            End Get
            Set(ByVal value As SlabReinforcement.SlabPoint)
                _thirdPoint = value
            End Set
        End Property

        Public Property Normal() As SlabReinforcement.SlabPoint
            Get
                Return _normalValue
            End Get
            Set(ByVal value As SlabReinforcement.SlabPoint)
                _normalValue = value
            End Set
        End Property

        Public Property Distance() As Double
            Get
                Return _offsetValue
            End Get
            Set(ByVal value As Double)
                _offsetValue = value
            End Set
        End Property

        Private _firstPoint As SlabReinforcement.SlabPoint

        Private _secondPoint As SlabReinforcement.SlabPoint

        Private _thirdPoint As SlabReinforcement.SlabPoint

        Private _normalValue As SlabReinforcement.SlabPoint

        Private _offsetValue As Double

        ''' <summary>
        ''' The normal is the cross product v x w of the two edge vectors from N1 and is not
        ''' normalised. Distance makes Normal · P + Distance = 0 hold for every point on the plane.
        ''' Example: (0,0,0), (1,0,0), (0,1,0) give normal (0,0,1) and Distance 0. Collinear points
        ''' give a zero normal.
        ''' </summary>
        Public Sub New(ByVal N1 As SlabReinforcement.SlabPoint, ByVal N2 As SlabReinforcement.SlabPoint, ByVal N3 As SlabReinforcement.SlabPoint)
            Me.Point1 = N1.Clone
            Me.Point2 = N2.Clone
            Me.Point3 = N3.Clone

            Dim v As New SlabReinforcement.SlabPoint(N2.X - N1.X, N2.Y - N1.Y, N2.Z - N1.Z)
            Dim w As New SlabReinforcement.SlabPoint(N3.X - N1.X, N3.Y - N1.Y, N3.Z - N1.Z)

            Me.Normal = New SlabReinforcement.SlabPoint(v.Y * w.Z - v.Z * w.Y, v.Z * w.X - v.X * w.Z, v.X * w.Y - v.Y * w.X)
            Me.Distance = -(Me.Normal.X * N1.X + Me.Normal.Y * N1.Y + Me.Normal.Z * N1.Z)
        End Sub
    End Class

    ''' <summary>
    ''' Describes where a cut meets a path. BuildCutPath uses Point and the integer part of
    ''' ArcLength.
    ''' </summary>
    Public Structure PathIntersection
        Public Point As GraphDrawing2.DataPoint  ' Intersection point
        Public ArcLength As Double        ' Arch line index (cutoff arch line)
        Public SegmentIndex As Integer   ' Path point index (integer)
    End Structure

End Module
