' Holds a closed polygon and a uniform load intensity, tests points against the polygon, and
' writes nodal load lines for triangular elements. The point-taking constructor copies the
' vertices into XCoords and YCoords, repeats the first one to close the ring, and tracks MaxX and
' MaxY. withinperimeter uses those maxima to place the far end of a test ray and counts edge
' crossings through SlabAreaLoad.SegmentsIntersecting. recordOpensees loads every triangle when
' WriteAllNodes is set, otherwise only those whose centroid isInArea accepts.
Partial Friend Class PolygonArea

    Public Thickness As Double
    Public WriteAllNodes As Boolean = True
    '   polygon perimeter
    Public Points() As GraphDrawing2.DataPoint
    '   perimeter
    Public MaxX As Double = BinaryResources.GetDouble(676)
    Public MaxY As Double = BinaryResources.GetDouble(676)
    '   polygon
    Public XCoords As New List(Of Double)
    Public YCoords As New List(Of Double)

    ''' <summary>
    ''' Builds no polygon: XCoords stays empty, so withinperimeter checks no edges and returns
    ''' False, and recordOpensees writes only when WriteAllNodes is True.
    ''' </summary>
    Sub New(magnitude, isUniformLoad)

        Thickness = magnitude
        WriteAllNodes = isUniformLoad

    End Sub
    Sub New(magnitude As Double, isUniformLoad As Boolean, ByRef PT() As GraphDrawing2.DataPoint)

        Points = PT
        Thickness = magnitude
        WriteAllNodes = isUniformLoad

        ' An empty PT array skips this loop and then fails at Points(0), so at least one vertex is
        ' required.
        For i = 0 To Points.GetUpperBound(0)
            MaxX = Math.Max(MaxX, Points(i).X)
            MaxY = Math.Max(MaxY, Points(i).Y)
            XCoords.Add(Points(i).X)
            YCoords.Add(Points(i).Y)
        Next
        '   close polygon
        XCoords.Add(Points(0).X)
        YCoords.Add(Points(0).Y)

    End Sub
    Function isInArea(ByVal px As Double, ByVal py As Double)

        Return withinperimeter(px, py)

    End Function
    Function withinperimeter(ByVal px As Double, ByVal py As Double) As Boolean

        Dim a1 As Integer = 0

        ' The ray's far end is pushed beyond the largest coordinates so that it leaves the
        ' polygon; the zero checks keep it off exact zero when a maximum is zero.
        Dim xprim = MaxX + Math.Abs(BinaryResources.GetDouble(1648) * MaxX)
        If xprim = 0 Then xprim = 10 ^ -12
        Dim yprim = MaxY + Math.Abs(BinaryResources.GetDouble(1649) * MaxY)
        If yprim = 0 Then yprim = 10 ^ -12

        Dim tmp

        For i = 0 To XCoords.Count - 2

            ' Result code 1 goes to the bounding-box test, code 2 either returns at once or goes
            ' to the vertex rule, and code 3 adds one crossing.
            tmp = SlabAreaLoad.SegmentsIntersecting(New dpSegment(New dpNode(0, XCoords(i), YCoords(i), 0), New dpNode(0, XCoords(i + 1), YCoords(i + 1), 0)), New dpSegment(New dpNode(0, xprim, yprim, 0), New dpNode(0, px, py, 0)))

            If tmp(0) = 1 Then
                ' The ray runs along this edge's line; only a point lying on the edge touches it.
                If px >= Math.Min(XCoords(i), XCoords(i + 1)) And px <= Math.Max(XCoords(i), XCoords(i + 1)) And py >= Math.Min(YCoords(i), YCoords(i + 1)) And py <= Math.Max(YCoords(i), YCoords(i + 1)) Then Return True
            ElseIf tmp(0) = 2 And (tmp.Length = 1 OrElse tmp(1) = 1) Then
                Return True
            ElseIf tmp(0) = 2 Then
                ' The ray passes through a vertex: count the edge only if its other end lies left of the ray.
                Dim k As Integer
                If tmp(2) = 2 Then k = i Else k = i + 1
                If (px - xprim) * (YCoords(k) - yprim) - (py - yprim) * (XCoords(k) - xprim) > 0 Then a1 += 1
            End If
            If tmp(0) = 3 Then a1 += 1

        Next

        ' An odd count means inside: for a square, a point inside crosses one edge, and a point
        ' outside crosses two or none.
        If (a1 Mod 2 = 0) Then Return False

        Return True

    End Function
    '   record points
    Sub recordOpensees(ByRef triangles As List(Of FElinearTriangle3D))

        For i = 0 To triangles.Count - 1

            If WriteAllNodes = True Then
                ' Area divided by 1000 squared, times Thickness, is written negated at each node:
                ' an area of 2,000,000 with Thickness 5 gives -10. File number 1 must already be
                ' open.
                Dim thexsectarea = (triangles(i).area) / ((1000) ^ 2)
                Dim fileNumber As Integer = 1
                FileSystem.PrintLine(fileNumber, "load " & triangles(i).Node1.id & "" & 0 & "" & 0 & "" & -thexsectarea * Thickness & "" & 0 & "" & 0 & "" & 0)
                FileSystem.PrintLine(fileNumber, "load " & triangles(i).Node2.id & "" & 0 & "" & 0 & "" & -thexsectarea * Thickness & "" & 0 & "" & 0 & "" & 0)
                FileSystem.PrintLine(fileNumber, "load " & triangles(i).Node3.id & "" & 0 & "" & 0 & "" & -thexsectarea * Thickness & "" & 0 & "" & 0 & "" & 0)
            ElseIf isInArea(triangles(i).CentroidX, triangles(i).CentroidY) Then
                Dim thexsectarea = (triangles(i).area) / ((1000) ^ 2)
                Dim fileNumber As Integer = 1
                FileSystem.PrintLine(fileNumber, "load " & triangles(i).Node1.id & "" & 0 & "" & 0 & "" & -thexsectarea * Thickness & "" & 0 & "" & 0 & "" & 0)
                FileSystem.PrintLine(fileNumber, "load " & triangles(i).Node2.id & "" & 0 & "" & 0 & "" & -thexsectarea * Thickness & "" & 0 & "" & 0 & "" & 0)
                FileSystem.PrintLine(fileNumber, "load " & triangles(i).Node3.id & "" & 0 & "" & 0 & "" & -thexsectarea * Thickness & "" & 0 & "" & 0 & "" & 0)
            End If

        Next

    End Sub
    Function dotProduct(ByVal u, ByVal v)
        Return u.x * v.x + u.y * v.y
    End Function
    Function cross2D(ByVal u, ByVal v)
        Return u.x * v.y - u.y * v.x
    End Function
    Function distance(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        Return Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)
    End Function

End Class
