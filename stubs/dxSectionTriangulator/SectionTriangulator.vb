' Replacement for dxSectionTriangulator, the program family's section and surface mesher (not the
' real library). HelixPile hands it a deepSectionGenerator as an XML copy of its own
' HelixPile.ObbeNia.deepSectionGenerator, so the classes here carry the same type and member
' names for the data the mesher reads, and its sDtmLite has the XML shape of the other sDtmLite
' classes. TriangulatorConnector meshes the generator's outer boundary (or the pi* rectangle when
' there is none) with a constrained Delaunay triangulation (ObbeNiaMark2.Dtm.sConstrainedDelaunay):
' the boundary corners and sides, the generator's points inside it, and, unless generateSimpleDTM,
' the soil and water surface lines, the walls and a grid at stepHorizontal by stepVertical.
' It does no refinement by triangle quality and no support or densifier meshing.
Namespace Global.dxSectionTriangulator.ObbeNiaExtras

    Public Class sVertexType
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
    End Class

    Public Class sPolylineVertexType
        Inherits sVertexType
        Public Property bulge As Double
    End Class

    Public Class sPolylineType
        Public Property layer As String
        Public Property vertex As New List(Of sPolylineVertexType)
        Public Property closed As Boolean
    End Class

    Public Class sTopoPointType
        Public Property position As New sVertexType
        Public Property name As String
    End Class

    Public Class deepSectionGenerator
        Public Property pointArray As New List(Of sTopoPointType)
        Public Property outerBound As New sPolylineType
        Public Property surfacesLeft As New List(Of sPolylineType)
        Public Property surfacesMid As New List(Of sPolylineType)
        Public Property surfacesRight As New List(Of sPolylineType)
        Public Property waterSurfaces As New List(Of sPolylineType)
        Public Property piLeft As Double
        Public Property piRight As Double
        Public Property piTop As Double
        Public Property piBottom As Double
        Public Property Wall0 As generatorWall
        Public Property Wall1 As generatorWall
        Public Property useRightWall As Boolean
        Public Property stepHorizontal As Double
        Public Property stepVertical As Double
        Public Property generateSimpleDTM As Boolean

        Public Class generatorWall
            Public Property XPosition As Double
            Public Property TopLevel As Double
            Public Property Length As Double
            Public Property Width As Double
        End Class
    End Class

    Public Class sDtmVertexL
        Inherits sVertexType
        Public Property id As Integer
        Public Property name As String
    End Class

    Public Class sDtmTriangleL
        Public Property Vertex0 As Integer
        Public Property Vertex1 As Integer
        Public Property Vertex2 As Integer
        Public Property id As Integer
        Public Property isActive As Boolean = True
    End Class

    Public Class sDtmLite
        Public Property vertexList As New List(Of sDtmVertexL)
        Public Property triangleList As New List(Of sDtmTriangleL)
    End Class

    Public Class TriangulatorConnector

        ''' <summary>Most grid points a mesh may take; a finer grid is coarsened to fit.</summary>
        Public Const MaxGridPoints As Integer = 40000

        ''' <summary>Meshes the generator; Nothing when it gives no boundary with an area.</summary>
        Public Function TriangulateUnattended(generator As deepSectionGenerator) As sDtmLite
            Dim boundary = BoundaryOf(generator)
            If boundary Is Nothing Then Return Nothing
            Dim bx = boundary.Select(Function(v) v.X).ToArray(), by = boundary.Select(Function(v) v.Y).ToArray()

            Dim pts As New List(Of sDtmVertexL)
            Dim constraints As New List(Of Integer())
            Dim ring As New List(Of Integer)
            For Each v In boundary
                ring.Add(pts.Count)
                pts.Add(New sDtmVertexL With {.X = v.X, .Y = v.Y, .Z = v.Z})
            Next
            For i As Integer = 0 To ring.Count - 1
                constraints.Add({ring(i), ring((i + 1) Mod ring.Count)})
            Next
            For Each p In generator.pointArray
                If p.position IsNot Nothing AndAlso InsideOrOn(bx, by, p.position.X, p.position.Y) Then
                    pts.Add(New sDtmVertexL With {.X = p.position.X, .Y = p.position.Y, .Z = p.position.Z, .name = p.name})
                End If
            Next
            If Not generator.generateSimpleDTM Then
                Dim lines As New List(Of sPolylineType)
                lines.AddRange(generator.surfacesLeft)
                lines.AddRange(generator.surfacesMid)
                lines.AddRange(generator.surfacesRight)
                lines.AddRange(generator.waterSurfaces)
                lines.Add(WallOutline(generator.Wall0))
                If generator.useRightWall Then lines.Add(WallOutline(generator.Wall1))
                For Each line In lines
                    If line Is Nothing Then Continue For
                    Dim previous As Integer = -1
                    For Each v In line.vertex
                        If InsideOrOn(bx, by, v.X, v.Y) Then
                            If previous >= 0 Then constraints.Add({previous, pts.Count})
                            previous = pts.Count
                            pts.Add(New sDtmVertexL With {.X = v.X, .Y = v.Y, .Z = v.Z})
                        Else
                            previous = -1
                        End If
                    Next
                    If line.closed AndAlso previous >= 0 AndAlso line.vertex.Count > 2 Then
                        Dim first = pts.FindIndex(Function(q) q.X = line.vertex(0).X AndAlso q.Y = line.vertex(0).Y)
                        If first >= 0 Then constraints.Add({previous, first})
                    End If
                Next
                AddGrid(generator, bx, by, pts, ring, constraints)
            End If
            Return Mesh(pts, constraints, ring)
        End Function

        ''' <summary>The corners of the outer boundary, or of the pi rectangle; Nothing without an area.</summary>
        Private Shared Function BoundaryOf(g As deepSectionGenerator) As List(Of sVertexType)
            Dim b As New List(Of sVertexType)
            If g.outerBound IsNot Nothing AndAlso g.outerBound.vertex IsNot Nothing Then
                For Each v In g.outerBound.vertex
                    If b.Count = 0 OrElse Math.Abs(b(b.Count - 1).X - v.X) > 0.0000001 OrElse Math.Abs(b(b.Count - 1).Y - v.Y) > 0.0000001 Then b.Add(v)
                Next
                If b.Count > 2 AndAlso Math.Abs(b(0).X - b(b.Count - 1).X) < 0.0000001 AndAlso Math.Abs(b(0).Y - b(b.Count - 1).Y) < 0.0000001 Then b.RemoveAt(b.Count - 1)
            End If
            If b.Count < 3 Then
                b.Clear()
                If g.piRight > g.piLeft AndAlso g.piTop > g.piBottom Then
                    b.Add(New sVertexType With {.X = g.piLeft, .Y = g.piBottom})
                    b.Add(New sVertexType With {.X = g.piRight, .Y = g.piBottom})
                    b.Add(New sVertexType With {.X = g.piRight, .Y = g.piTop})
                    b.Add(New sVertexType With {.X = g.piLeft, .Y = g.piTop})
                End If
            End If
            Dim area As Double = 0
            For i As Integer = 0 To b.Count - 1
                Dim j = (i + 1) Mod b.Count
                area += b(i).X * b(j).Y - b(j).X * b(i).Y
            Next
            If b.Count < 3 OrElse Math.Abs(area) < 0.000000000001 Then Return Nothing
            Return b
        End Function

        Private Shared Function WallOutline(w As deepSectionGenerator.generatorWall) As sPolylineType
            If w Is Nothing OrElse w.Length <= 0 Then Return Nothing
            Dim p As New sPolylineType With {.closed = True}
            p.vertex.Add(New sPolylineVertexType With {.X = w.XPosition, .Y = w.TopLevel})
            p.vertex.Add(New sPolylineVertexType With {.X = w.XPosition + w.Width, .Y = w.TopLevel})
            p.vertex.Add(New sPolylineVertexType With {.X = w.XPosition + w.Width, .Y = w.TopLevel - w.Length})
            p.vertex.Add(New sPolylineVertexType With {.X = w.XPosition, .Y = w.TopLevel - w.Length})
            Return p
        End Function

        ''' <summary>Grid points inside the boundary, with elevations from the mesh of the other points.</summary>
        Private Shared Sub AddGrid(g As deepSectionGenerator, bx As Double(), by As Double(), pts As List(Of sDtmVertexL), ring As List(Of Integer), constraints As List(Of Integer()))
            Dim sx = g.stepHorizontal, sy = g.stepVertical
            If sx <= 0 OrElse sy <= 0 Then Return
            Dim x0 = bx.Min(), x1 = bx.Max(), y0 = by.Min(), y1 = by.Max()
            While ((x1 - x0) / sx + 1) * ((y1 - y0) / sy + 1) > MaxGridPoints
                sx *= 2
                sy *= 2
            End While
            Dim coarse = Mesh(pts, constraints, ring)
            Dim terrain As New ObbeNiaMark2.Dtm.sDtm
            For Each v In coarse.vertexList
                terrain.vertexList.Add(New ObbeNiaMark2.Dtm.sDtmVertexL With {.X = v.X, .Y = v.Y, .Z = v.Z})
            Next
            For Each t In coarse.triangleList
                terrain.triangleList.Add(New ObbeNiaMark2.Dtm.sDtmTriangleL With {.v0 = t.Vertex0, .v1 = t.Vertex1, .v2 = t.Vertex2, .id = t.id})
            Next
            Dim x = x0 + sx
            While x < x1
                Dim y = y0 + sy
                While y < y1
                    If ObbeNiaMark2.Dtm.sDtm.pointInPolygon(bx, by, x, y) Then
                        Dim probe As New ObbeNiaMark2.Dtm.sDtmVertexL With {.X = x, .Y = y}
                        Dim found = terrain.FindTriangleContainingPointInRange(probe, False, Double.MaxValue)
                        Dim z = If(found.Count > 0, terrain.InterpolatePointElevationInTriangle(x, y, found(0).id), 0)
                        pts.Add(New sDtmVertexL With {.X = x, .Y = y, .Z = z})
                    End If
                    y += sy
                End While
                x += sx
            End While
        End Sub

        ''' <summary>The constrained Delaunay mesh of the points inside the ring.</summary>
        Private Shared Function Mesh(pts As List(Of sDtmVertexL), constraints As List(Of Integer()), ring As List(Of Integer)) As sDtmLite
            Dim engine As New ObbeNiaMark2.Dtm.sConstrainedDelaunay(pts.Select(Function(p) p.X).ToList(), pts.Select(Function(p) p.Y).ToList())
            For Each c In constraints
                engine.AddConstraint(c(0), c(1))
            Next
            Dim result As New sDtmLite
            Dim newIndex(pts.Count - 1) As Integer
            For i As Integer = 0 To pts.Count - 1
                Dim rep = engine.PointFor(i)
                If rep = i Then
                    newIndex(i) = result.vertexList.Count
                    result.vertexList.Add(New sDtmVertexL With {.X = pts(i).X, .Y = pts(i).Y, .Z = pts(i).Z, .name = pts(i).name, .id = result.vertexList.Count})
                Else
                    newIndex(i) = newIndex(rep)
                    Dim kept = result.vertexList(newIndex(rep))
                    If String.IsNullOrEmpty(kept.name) Then kept.name = pts(i).name
                End If
            Next
            For Each t In engine.Triangles(ring)
                result.triangleList.Add(New sDtmTriangleL With {.Vertex0 = newIndex(t(0)), .Vertex1 = newIndex(t(1)), .Vertex2 = newIndex(t(2)), .id = result.triangleList.Count})
            Next
            Return result
        End Function

        Private Shared Function InsideOrOn(bx As Double(), by As Double(), x As Double, y As Double) As Boolean
            If ObbeNiaMark2.Dtm.sDtm.pointInPolygon(bx, by, x, y) Then Return True
            Dim size = Math.Max(bx.Max() - bx.Min(), by.Max() - by.Min())
            For i As Integer = 0 To bx.Length - 1
                Dim j = (i + 1) Mod bx.Length
                Dim dx = bx(j) - bx(i), dy = by(j) - by(i)
                Dim len2 = dx * dx + dy * dy
                Dim t = If(len2 = 0, 0, Math.Max(0, Math.Min(1, ((x - bx(i)) * dx + (y - by(i)) * dy) / len2)))
                If Math.Sqrt((bx(i) + t * dx - x) ^ 2 + (by(i) + t * dy - y) ^ 2) <= 0.000000001 * size Then Return True
            Next
            Return False
        End Function
    End Class

End Namespace
