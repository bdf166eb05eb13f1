' Replacement for ObbeNiaMark2, the program family's terrain-model library (not the real library):
' the terrain models (sDtm to build and query, sDtmLite to store), their vertices and triangles,
' the building mesh, and contour and iso-band cutting of triangles, with the members HelixPile
' calls. Triangulation runs in sConstrainedDelaunay.
Namespace Global.ObbeNiaMark2.Dtm

    Public Class sDtmVertexL
        Inherits sVector3
        Public Property id As Integer
        Public Property name As String

        Public Function getClone() As sDtmVertexL
            Return DirectCast(MemberwiseClone(), sDtmVertexL)
        End Function
    End Class

    Public Class sDtmTriangleL
        <Xml.Serialization.XmlElement("Vertex0")> Public Property v0 As Integer
        <Xml.Serialization.XmlElement("Vertex1")> Public Property v1 As Integer
        <Xml.Serialization.XmlElement("Vertex2")> Public Property v2 As Integer
        Public Property id As Integer
        Public Property isActive As Boolean = True

        Private Function Corners(vList As List(Of sDtmVertexL)) As sDtmVertexL()
            If v0 < 0 OrElse v1 < 0 OrElse v2 < 0 OrElse v0 >= vList.Count OrElse v1 >= vList.Count OrElse v2 >= vList.Count Then Return Nothing
            Return {vList(v0), vList(v1), vList(v2)}
        End Function

        ''' <summary>The average of the three corners, or Nothing when an index is out of the list.</summary>
        Public Function GetCentroid2D(vList As List(Of sDtmVertexL)) As sDtmVertexL
            Dim c = Corners(vList)
            If c Is Nothing Then Return Nothing
            Return New sDtmVertexL With {.X = (c(0).X + c(1).X + c(2).X) / 3, .Y = (c(0).Y + c(1).Y + c(2).Y) / 3, .Z = (c(0).Z + c(1).Z + c(2).Z) / 3, .id = -1}
        End Function

        ''' <summary>The highest multiple of the step not above the value.</summary>
        Public Shared Function GetBelowContourHeight(value As Double, stepValue As Double) As Double
            Return Math.Floor(value / stepValue) * stepValue
        End Function

        ''' <summary>The lowest multiple of the step not below the value.</summary>
        Public Shared Function GetAboveContourHeight(value As Double, stepValue As Double) As Double
            Return Math.Ceiling(value / stepValue) * stepValue
        End Function

        ''' <summary>The contour segments (two points each) at the multiples of the step that cross the triangle.</summary>
        Public Function GetContourLines(stepValue As Double, vList As List(Of sDtmVertexL)) As List(Of List(Of sVector3))
            Dim result As New List(Of List(Of sVector3))
            Dim c = Corners(vList)
            If c Is Nothing OrElse stepValue <= 0 Then Return result
            Dim zMin = Math.Min(c(0).Z, Math.Min(c(1).Z, c(2).Z)), zMax = Math.Max(c(0).Z, Math.Max(c(1).Z, c(2).Z))
            Dim h = GetAboveContourHeight(zMin, stepValue)
            While h <= zMax AndAlso zMax > zMin
                Dim seg As New List(Of sVector3)
                For k As Integer = 0 To 2
                    Dim a = c(k), b = c((k + 1) Mod 3)
                    If (a.Z - h) * (b.Z - h) < 0 OrElse (a.Z = h AndAlso b.Z <> h) Then
                        Dim t = (h - a.Z) / (b.Z - a.Z)
                        seg.Add(New sVector3(a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y), h))
                    End If
                Next
                If seg.Count >= 2 Then result.Add(New List(Of sVector3) From {seg(0), seg(1)})
                h += stepValue
            End While
            Return result
        End Function

        ''' <summary>The parts of the triangle between consecutive multiples of the step (one polygon a band).</summary>
        Public Function GetIsoPolys(stepValue As Double, vList As List(Of sDtmVertexL)) As List(Of List(Of sVector3))
            Dim result As New List(Of List(Of sVector3))
            Dim c = Corners(vList)
            If c Is Nothing OrElse stepValue <= 0 Then Return result
            Dim poly As New List(Of sVector3) From {New sVector3(c(0).X, c(0).Y, c(0).Z), New sVector3(c(1).X, c(1).Y, c(1).Z), New sVector3(c(2).X, c(2).Y, c(2).Z)}
            Dim zMin = poly.Min(Function(p) p.Z), zMax = poly.Max(Function(p) p.Z)
            Dim low = GetBelowContourHeight(zMin, stepValue)
            Do
                Dim band = ClipZ(ClipZ(poly, low, True), low + stepValue, False)
                If band.Count >= 3 Then result.Add(band)
                low += stepValue
            Loop While low < zMax
            Return result
        End Function

        ''' <summary>Keeps the part of the polygon above (or below) the level.</summary>
        Private Shared Function ClipZ(poly As List(Of sVector3), level As Double, keepAbove As Boolean) As List(Of sVector3)
            Dim out As New List(Of sVector3)
            For i As Integer = 0 To poly.Count - 1
                Dim a = poly(i), b = poly((i + 1) Mod poly.Count)
                Dim aIn = If(keepAbove, a.Z >= level, a.Z <= level), bIn = If(keepAbove, b.Z >= level, b.Z <= level)
                If aIn Then out.Add(a)
                If aIn <> bIn Then
                    Dim t = (level - a.Z) / (b.Z - a.Z)
                    out.Add(New sVector3(a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y), level))
                End If
            Next
            Return out
        End Function
    End Class

    ''' <summary>A building roof triangle with its heights, loads, colours and normal.</summary>
    Public Class sBuildingMeshTriangleL
        Inherits sDtmTriangleL
        Public Property H1 As Double
        Public Property H2 As Double
        Public Property H3 As Double
        Public Property Q1 As Double
        Public Property Q2 As Double
        Public Property Q3 As Double
        Public Property Color1 As Double
        Public Property Color2 As Double
        Public Property Color3 As Double
        Public Property Type As Integer
        Public Property Normal As New sVector3
    End Class

    ''' <summary>A building mesh: vertices in project and in geographic coordinates, and its triangles.</summary>
    Public Class sMeshBuilding
        Public Property vertexList As New List(Of sDtmVertexL)
        Public Property vertexGeoCoordList As New List(Of sDtmVertexL)
        Public Property triangleList As New List(Of sBuildingMeshTriangleL)
    End Class

    ''' <summary>The stored terrain model: indexed vertices and triangles.</summary>
    Public Class sDtmLite
        Public Property vertexList As New List(Of sDtmVertexL)
        Public Property triangleList As New List(Of sDtmTriangleL)

        ''' <summary>
        ''' Reorders each triangle's corners: by rising elevation, or with counterClockwise True,
        ''' counter-clockwise seen from above.
        ''' </summary>
        Public Sub normalizeTriangles(Optional counterClockwise As Boolean = False)
            For Each t In triangleList
                If t.v0 >= vertexList.Count OrElse t.v1 >= vertexList.Count OrElse t.v2 >= vertexList.Count OrElse t.v0 < 0 OrElse t.v1 < 0 OrElse t.v2 < 0 Then Continue For
                Dim idx = {t.v0, t.v1, t.v2}
                If counterClockwise Then
                    Dim a = vertexList(idx(0)), b = vertexList(idx(1)), c = vertexList(idx(2))
                    If (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X) < 0 Then
                        t.v1 = idx(2)
                        t.v2 = idx(1)
                    End If
                Else
                    Dim sorted = idx.OrderBy(Function(i) vertexList(i).Z).ToArray()
                    t.v0 = sorted(0) : t.v1 = sorted(1) : t.v2 = sorted(2)
                End If
            Next
        End Sub

        Public Shared Function importFromXML(fileName As String) As sDtmLite
            Dim ser As New Xml.Serialization.XmlSerializer(GetType(sDtmLite))
            Using r As New StreamReader(fileName)
                Return CType(ser.Deserialize(r), sDtmLite)
            End Using
        End Function
    End Class

    ''' <summary>The working terrain model: triangulates points and answers elevation queries.</summary>
    Public Class sDtm
        Public Property vertexList As New List(Of sDtmVertexL)
        Public Property triangleList As New List(Of sDtmTriangleL)
        ''' <summary>The plan distance within which a vertex of a triangle holding a point lies (the longest side).</summary>
        Public Property VertexSearchRange As Double = Double.MaxValue
        Private ReadOnly constraints As New List(Of Integer())

        Public Sub Initialize()
            vertexList.Clear()
            triangleList.Clear()
            constraints.Clear()
            VertexSearchRange = Double.MaxValue
        End Sub

        Public Sub importFromTopoPoints(points As IEnumerable(Of Entities.sTopoPoint))
            Initialize()
            For Each p In points
                vertexList.Add(New sDtmVertexL With {.X = p.X, .Y = p.Y, .Z = p.Z, .name = p.Name, .id = vertexList.Count})
            Next
        End Sub

        Public Sub importFromDTMlite(lite As sDtmLite)
            Initialize()
            For Each v In lite.vertexList
                vertexList.Add(v.getClone())
            Next
            For Each t In lite.triangleList
                triangleList.Add(New sDtmTriangleL With {.v0 = t.v0, .v1 = t.v1, .v2 = t.v2, .id = triangleList.Count, .isActive = t.isActive})
            Next
            UpdateSearchRange()
        End Sub

        Public Function generateDTMlite() As sDtmLite
            Dim lite As New sDtmLite
            For i As Integer = 0 To vertexList.Count - 1
                Dim v = vertexList(i).getClone()
                v.id = i
                lite.vertexList.Add(v)
            Next
            For Each t In triangleList
                lite.triangleList.Add(New sDtmTriangleL With {.v0 = t.v0, .v1 = t.v1, .v2 = t.v2, .id = lite.triangleList.Count, .isActive = t.isActive})
            Next
            Return lite
        End Function

        Public Function GetPoint(index As Integer) As sDtmVertexL
            Return vertexList(index)
        End Function

        ''' <summary>Delaunay triangulation of the vertices (keeping the edges added by SplitByPolygon).</summary>
        Public Sub Triangulate()
            triangleList.Clear()
            If vertexList.Count < 3 Then Return
            Dim engine As New sConstrainedDelaunay(vertexList.Select(Function(v) v.X).ToList(), vertexList.Select(Function(v) v.Y).ToList())
            For Each c In constraints
                engine.AddConstraint(c(0), c(1))
            Next
            For Each t In engine.Triangles()
                triangleList.Add(New sDtmTriangleL With {.v0 = t(0), .v1 = t(1), .v2 = t(2), .id = triangleList.Count, .isActive = True})
            Next
            For i As Integer = 0 To vertexList.Count - 1
                vertexList(i).id = i
            Next
            UpdateSearchRange()
        End Sub

        Private Sub UpdateSearchRange()
            Dim longest As Double = 0
            For Each t In triangleList
                Dim c = {vertexList(t.v0), vertexList(t.v1), vertexList(t.v2)}
                For k As Integer = 0 To 2
                    longest = Math.Max(longest, Math.Sqrt((c(k).X - c((k + 1) Mod 3).X) ^ 2 + (c(k).Y - c((k + 1) Mod 3).Y) ^ 2))
                Next
            Next
            VertexSearchRange = If(triangleList.Count > 0, longest, Double.MaxValue)
        End Sub

        ''' <summary>Smallest angle, in degrees, below which a triangle counts as distorted.</summary>
        Public Const BadTriangleAngle As Double = 2.0

        ''' <summary>Deactivates the sliver triangles (smallest angle under BadTriangleAngle).</summary>
        Public Sub DisableBadTriangles()
            For Each t In triangleList
                Dim c = {vertexList(t.v0), vertexList(t.v1), vertexList(t.v2)}
                Dim smallest As Double = 180
                For k As Integer = 0 To 2
                    Dim p = c(k), a = c((k + 1) Mod 3), b = c((k + 2) Mod 3)
                    Dim ax = a.X - p.X, ay = a.Y - p.Y, bx = b.X - p.X, by = b.Y - p.Y
                    Dim la = Math.Sqrt(ax * ax + ay * ay), lb = Math.Sqrt(bx * bx + by * by)
                    If la = 0 OrElse lb = 0 Then
                        smallest = 0
                    Else
                        smallest = Math.Min(smallest, Math.Acos(Math.Max(-1, Math.Min(1, (ax * bx + ay * by) / (la * lb)))) * 180 / Math.PI)
                    End If
                Next
                If smallest < BadTriangleAngle Then t.isActive = False
            Next
        End Sub

        ''' <summary>Barycentric coordinates of (x, y) in triangle t; Nothing for a flat triangle.</summary>
        Private Function Barycentric(t As sDtmTriangleL, x As Double, y As Double) As Double()
            Dim a = vertexList(t.v0), b = vertexList(t.v1), c = vertexList(t.v2)
            Dim det = (b.Y - c.Y) * (a.X - c.X) + (c.X - b.X) * (a.Y - c.Y)
            If det = 0 Then Return Nothing
            Dim l0 = ((b.Y - c.Y) * (x - c.X) + (c.X - b.X) * (y - c.Y)) / det
            Dim l1 = ((c.Y - a.Y) * (x - c.X) + (a.X - c.X) * (y - c.Y)) / det
            Return {l0, l1, 1 - l0 - l1}
        End Function

        ''' <summary>
        ''' The triangles holding the point in plan (on an edge, both), only active ones when
        ''' activeOnly, looking only at triangles with a vertex within range of the point.
        ''' </summary>
        Public Function FindTriangleContainingPointInRange(point As sDtmVertexL, activeOnly As Boolean, range As Double) As List(Of sDtmTriangleL)
            Dim result As New List(Of sDtmTriangleL)
            Const eps As Double = 0.000000001
            For Each t In triangleList
                If activeOnly AndAlso Not t.isActive Then Continue For
                Dim a = vertexList(t.v0), b = vertexList(t.v1), c = vertexList(t.v2)
                If Not (Near(a, point, range) OrElse Near(b, point, range) OrElse Near(c, point, range)) Then Continue For
                Dim l = Barycentric(t, point.X, point.Y)
                If l IsNot Nothing AndAlso l(0) >= -eps AndAlso l(1) >= -eps AndAlso l(2) >= -eps Then result.Add(t)
            Next
            Return result
        End Function

        Private Shared Function Near(v As sDtmVertexL, p As sDtmVertexL, range As Double) As Boolean
            Return Math.Abs(v.X - p.X) <= range AndAlso Math.Abs(v.Y - p.Y) <= range
        End Function

        ''' <summary>The elevation at (x, y) on the plane of the triangle with that id.</summary>
        Public Function InterpolatePointElevationInTriangle(x As Double, y As Double, triangleId As Integer) As Double
            Dim t As sDtmTriangleL = Nothing
            If triangleId >= 0 AndAlso triangleId < triangleList.Count AndAlso triangleList(triangleId).id = triangleId Then t = triangleList(triangleId)
            If t Is Nothing Then t = triangleList.FirstOrDefault(Function(tr) tr.id = triangleId)
            If t Is Nothing Then Throw New ArgumentException("No triangle with id " & triangleId)
            Dim l = Barycentric(t, x, y)
            If l Is Nothing Then Return (vertexList(t.v0).Z + vertexList(t.v1).Z + vertexList(t.v2).Z) / 3
            Return l(0) * vertexList(t.v0).Z + l(1) * vertexList(t.v1).Z + l(2) * vertexList(t.v2).Z
        End Function

        ''' <summary>Elevation at (x, y) from the triangles, or Nothing outside them.</summary>
        Private Function ElevationAt(x As Double, y As Double) As Double?
            Dim tl = FindTriangleContainingPointInRange(New sDtmVertexL With {.X = x, .Y = y}, False, VertexSearchRange)
            If tl.Count = 0 Then Return Nothing
            Return InterpolatePointElevationInTriangle(x, y, tl(0).id)
        End Function

        ''' <summary>
        ''' The points where the plan line from lineStart to lineEnd crosses the triangle edges, in
        ''' order from lineStart, with the terrain elevation (with includeEndPoints, also the two
        ''' ends where they lie on the model; with interpolateZ False the points keep the line's
        ''' own elevation). With insertVertices the points become vertices of the model and the
        ''' line's pieces become edges.
        ''' </summary>
        Public Function SplitByLine(lineStart As sDtmVertexL, lineEnd As sDtmVertexL, includeEndPoints As Boolean, interpolateZ As Boolean, insertVertices As Boolean) As List(Of sDtmVertexL)
            Dim hits As New List(Of KeyValuePair(Of Double, sDtmVertexL))
            Dim dx = lineEnd.X - lineStart.X, dy = lineEnd.Y - lineStart.Y
            Dim seen As New HashSet(Of Long)
            For Each t In triangleList
                Dim idx = {t.v0, t.v1, t.v2}
                For k As Integer = 0 To 2
                    Dim i = idx(k), j = idx((k + 1) Mod 3)
                    If Not seen.Add((CLng(Math.Min(i, j)) << 32) Or CLng(Math.Max(i, j))) Then Continue For
                    Dim a = vertexList(i), b = vertexList(j)
                    Dim ex = b.X - a.X, ey = b.Y - a.Y
                    Dim den = dx * ey - dy * ex
                    If den = 0 Then Continue For
                    Dim tl = ((a.X - lineStart.X) * ey - (a.Y - lineStart.Y) * ex) / den
                    Dim s = ((a.X - lineStart.X) * dy - (a.Y - lineStart.Y) * dx) / den
                    If tl < 0 OrElse tl > 1 OrElse s < 0 OrElse s > 1 Then Continue For
                    Dim z = If(interpolateZ, a.Z + s * (b.Z - a.Z), lineStart.Z + tl * (lineEnd.Z - lineStart.Z))
                    hits.Add(New KeyValuePair(Of Double, sDtmVertexL)(tl, New sDtmVertexL With {.X = lineStart.X + tl * dx, .Y = lineStart.Y + tl * dy, .Z = z, .id = -1}))
                Next
            Next
            If includeEndPoints Then
                For Each pair In {New KeyValuePair(Of Double, sDtmVertexL)(0, lineStart), New KeyValuePair(Of Double, sDtmVertexL)(1, lineEnd)}
                    Dim z = ElevationAt(pair.Value.X, pair.Value.Y)
                    If z.HasValue Then hits.Add(New KeyValuePair(Of Double, sDtmVertexL)(pair.Key, New sDtmVertexL With {.X = pair.Value.X, .Y = pair.Value.Y, .Z = If(interpolateZ, z.Value, pair.Value.Z), .name = pair.Value.name, .id = -1}))
                Next
            End If
            Dim result As New List(Of sDtmVertexL)
            Dim lastT As Double = -1
            Dim length = Math.Sqrt(dx * dx + dy * dy)
            For Each h In hits.OrderBy(Function(p) p.Key)
                If result.Count > 0 AndAlso (h.Key - lastT) * length < 0.000001 Then Continue For
                result.Add(h.Value)
                lastT = h.Key
            Next
            If insertVertices AndAlso result.Count > 0 Then
                InsertPath(result)
                Triangulate()
            End If
            Return result
        End Function

        ''' <summary>Adds the points as vertices and the pieces between them as edges to keep.</summary>
        Private Sub InsertPath(points As List(Of sDtmVertexL))
            Dim previous As Integer = -1
            For Each p In points
                Dim index = vertexList.Count
                p.id = index
                vertexList.Add(p)
                If previous >= 0 Then constraints.Add({previous, index})
                previous = index
            Next
        End Sub

        ''' <summary>
        ''' Cuts the model along the polygon: its corners and its crossings with the triangle edges
        ''' become vertices (with the terrain elevation) and its sides become triangle edges.
        ''' </summary>
        Public Sub SplitByPolygon(polygon As List(Of sVector3), closed As Boolean)
            If polygon Is Nothing OrElse polygon.Count < 2 Then Return
            Dim path As New List(Of sDtmVertexL)
            Dim sides = If(closed, polygon.Count, polygon.Count - 1)
            For i As Integer = 0 To sides - 1
                Dim a = polygon(i), b = polygon((i + 1) Mod polygon.Count)
                Dim piece = SplitByLine(New sDtmVertexL With {.X = a.X, .Y = a.Y, .Z = a.Z}, New sDtmVertexL With {.X = b.X, .Y = b.Y, .Z = b.Z}, True, True, False)
                For Each p In piece
                    If path.Count > 0 AndAlso Math.Abs(path(path.Count - 1).X - p.X) < 0.000001 AndAlso Math.Abs(path(path.Count - 1).Y - p.Y) < 0.000001 Then Continue For
                    path.Add(p)
                Next
            Next
            If path.Count < 2 Then Return
            InsertPath(path)
            If closed AndAlso path.Count > 2 Then constraints.Add({path(path.Count - 1).id, path(0).id})
            Triangulate()
        End Sub

        ''' <summary>True when (x, y) lies inside the polygon given by its corner coordinates.</summary>
        Public Shared Function pointInPolygon(polyX As Double(), polyY As Double(), x As Double, y As Double) As Boolean
            Dim inside As Boolean = False
            Dim j = polyX.Length - 1
            For i As Integer = 0 To polyX.Length - 1
                If ((polyY(i) > y) <> (polyY(j) > y)) AndAlso (x < (polyX(j) - polyX(i)) * (y - polyY(i)) / (polyY(j) - polyY(i)) + polyX(i)) Then inside = Not inside
                j = i
            Next
            Return inside
        End Function
    End Class

    Public Class sExternalTriangulators
        ''' <summary>
        ''' A regular grid of numDivs by numDivs cells over the points' extent, with the elevations
        ''' of the points' triangulation; cells with a corner outside it are left out.
        ''' </summary>
        Public Shared Function TriangulatePointGrid(points As List(Of Entities.sTopoPoint), numDivs As Integer) As sDtmLite
            Dim lite As New sDtmLite
            If points Is Nothing OrElse points.Count < 3 OrElse numDivs < 1 Then Return lite
            Dim source As New sDtm
            source.importFromTopoPoints(points)
            source.Triangulate()
            Dim x0 = points.Min(Function(p) p.X), x1 = points.Max(Function(p) p.X)
            Dim y0 = points.Min(Function(p) p.Y), y1 = points.Max(Function(p) p.Y)
            Dim index(numDivs, numDivs) As Integer
            For i As Integer = 0 To numDivs
                For j As Integer = 0 To numDivs
                    Dim x = x0 + (x1 - x0) * i / numDivs, y = y0 + (y1 - y0) * j / numDivs
                    Dim tl = source.FindTriangleContainingPointInRange(New sDtmVertexL With {.X = x, .Y = y}, False, source.VertexSearchRange)
                    If tl.Count = 0 Then
                        index(i, j) = -1
                    Else
                        index(i, j) = lite.vertexList.Count
                        lite.vertexList.Add(New sDtmVertexL With {.X = x, .Y = y, .Z = source.InterpolatePointElevationInTriangle(x, y, tl(0).id), .id = lite.vertexList.Count})
                    End If
                Next
            Next
            For i As Integer = 0 To numDivs - 1
                For j As Integer = 0 To numDivs - 1
                    Dim a = index(i, j), b = index(i + 1, j), c = index(i + 1, j + 1), d = index(i, j + 1)
                    If a < 0 OrElse b < 0 OrElse c < 0 OrElse d < 0 Then Continue For
                    lite.triangleList.Add(New sDtmTriangleL With {.v0 = a, .v1 = b, .v2 = c, .id = lite.triangleList.Count})
                    lite.triangleList.Add(New sDtmTriangleL With {.v0 = a, .v1 = c, .v2 = d, .id = lite.triangleList.Count})
                Next
            Next
            Return lite
        End Function
    End Class

End Namespace
