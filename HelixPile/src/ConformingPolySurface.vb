''' <summary>
''' Builds a triangulated surface over a rectangular plan area and answers point queries against it.
''' The surface comes either from meshing the given 3D polygons with Gmsh or from meshing a flat
''' rectangle and lifting its nodes onto a terrain model. Both constructors store the bounding box
''' and fill meshTriangles at once. The terrain path also rebuilds ConformingPolygonPlanes from
''' those triangles, so CalcZmax, CalcZmin and addMesh then see the draped surface.
''' pointaboveSurface casts a segment from a fixed point below the box to the query point and counts
''' triangle crossings. It uses IntersectSurface for the solve and two edge lists so that a crossing
''' on a shared edge is counted once.
''' </summary>
Public Class ConformingPolySurface

    ''' <summary>
    ''' The tolerance is compared against the dimensionless ray and triangle parameters returned by
    ''' IntersectSurface, not against coordinates.
    ''' </summary>
    Dim tolerance As Double = BinaryResources.GetDouble(455)
    Public xmin As Double
    Public xmax As Double
    Public ymin As Double
    Public ymax As Double
    ''' <summary>
    ''' zmin only places the ray's start point below the surface; no zmax is stored, and CalcZmax
    ''' derives one from the polygons instead.
    ''' </summary>
    Public zmin As Double
    Public ConformingPolygonPlanes As New List(Of FEperimeter3D)
    ''' <summary>
    ''' Cleared and refilled by each generate method; pointaboveSurface, pointOnSurface and
    ''' IntersectSurface read only this list, never the polygons.
    ''' </summary>
    Public meshTriangles As New List(Of surfaceTriangle)

    Sub New(ByRef xmin As Double, ByRef xmax As Double, ByRef ymin As Double, ByRef ymax As Double, ByRef zmin As Double, ByRef ConformingPolygonPlanes As List(Of FEperimeter3D))
        Me.ConformingPolygonPlanes = ConformingPolygonPlanes
        Me.xmin = xmin
        Me.xmax = xmax
        Me.ymin = ymin
        Me.ymax = ymax
        Me.zmin = zmin
        ' Meshing runs inside the constructor, so the polygon list must be complete when it is
        ' passed in.
        generateLocationMesh()
    End Sub

    Friend Sub New(ByRef xmin As Double, ByRef xmax As Double, ByRef ymin As Double, ByRef ymax As Double, ByRef zmin As Double, ByRef topo As List(Of SlabReinforcement.SlabPoint), ByRef terrain As SurfaceModel.Surface3D)
        ' No polygon list is a parameter of this overload, so the name resolves to the field,
        ' which keeps its New list until generateLocationMeshTopoPoints clears and refills it.
        Me.ConformingPolygonPlanes = ConformingPolygonPlanes
        Me.xmin = xmin
        Me.xmax = xmax
        Me.ymin = ymin
        Me.ymax = ymax
        Me.zmin = zmin
        generateLocationMeshTopoPoints(topo, terrain)
    End Sub
    Public Sub generateLocationMesh()
        meshTriangles.Clear()
        Dim mesh3d As New Gmsh3D
        mesh3d.IgnoreBox = False
        mesh3d.lsoil = BinaryResources.GetDouble(236)
        ' Every polygon adds its geometry to the one shared Gmsh model, so all planes are meshed
        ' in a single run.
        For i = 0 To ConformingPolygonPlanes.Count - 1
            ConformingPolygonPlanes(i).addMesh(mesh3d)
        Next
        ' The model is written, meshed in 2D and read back, in that order; ReadMesh depends on the
        ' file produced by rungmsh2D, which depends on the file from outMesh.
        mesh3d.outMesh(UnitConversions.ErrorMessage & "surface.msh")
        mesh3d.rungmsh2D(UnitConversions.ErrorMessage)
        mesh3d.ReadMesh(UnitConversions.ErrorMessage)
        For i = 0 To mesh3d.TriangleLinearElements.Count - 1
            ' Each node is copied into a new surfacePoint with id 0; the queries in this class
            ' never read that id.
            Dim p1, p2, p3 As surfacePoint
            p1 = New surfacePoint(0, mesh3d.TriangleLinearElements(i).Node1.x, mesh3d.TriangleLinearElements(i).Node1.y, mesh3d.TriangleLinearElements(i).Node1.z)
            p2 = New surfacePoint(0, mesh3d.TriangleLinearElements(i).Node2.x, mesh3d.TriangleLinearElements(i).Node2.y, mesh3d.TriangleLinearElements(i).Node2.z)
            p3 = New surfacePoint(0, mesh3d.TriangleLinearElements(i).Node3.x, mesh3d.TriangleLinearElements(i).Node3.y, mesh3d.TriangleLinearElements(i).Node3.z)
            meshTriangles.Add(New surfaceTriangle(0, p1, p2, p3))
        Next
    End Sub
    Friend Sub generateLocationMeshTopoPoints(ByRef lib_z As List(Of SlabReinforcement.SlabPoint), ByRef terrain As SurfaceModel.Surface3D)
        meshTriangles.Clear()
        Dim mesh3d As New Gmsh3D
        mesh3d.IgnoreBox = False
        ' The element size is one sixtieth of the shorter side; for a 120 by 60 box it is
        ' Math.Min(2, 1) = 1.
        mesh3d.lsoil = Math.Min((xmax - xmin) / 60, (ymax - ymin) / 60)

        ' The flat rectangle sits at the first topo point's Z. An empty list raises an index
        ' exception here.
        Dim minz As Double = lib_z(0).Z

        ' The corners are given in the order (xmin,ymin), (xmax,ymin), (xmax,ymax), (xmin,ymax),
        ' tracing the rectangle's perimeter.
        mesh3d.addplanarSurfaceMultiPoints(New Double() {xmin, xmax, xmax, xmin}, New Double() {ymin, ymin, ymax, ymax}, New Double() {minz, minz, minz, minz})
        mesh3d.AllPointsInSurfaces = False
        mesh3d.outMesh(UnitConversions.ErrorMessage & "surface.msh")
        mesh3d.rungmsh2D(UnitConversions.ErrorMessage)
        mesh3d.ReadMesh(UnitConversions.ErrorMessage)
        Dim surface As New FEsurface3D
        ' The terrain's DTM triangles are converted into an FEsurface3D that serves only as the
        ' elevation lookup for the flat mesh nodes below.
        Dim dtm_ As ObbeNiaMark2.Dtm.sDtm = terrain.GetDtm()
        For Each tr In dtm_.triangleList
            Dim p1, p2, p3 As surfacePoint
            p1 = New surfacePoint(0, dtm_.GetPoint(tr.v0).x, dtm_.GetPoint(tr.v0).y, dtm_.GetPoint(tr.v0).z)
            p2 = New surfacePoint(0, dtm_.GetPoint(tr.v1).x, dtm_.GetPoint(tr.v1).y, dtm_.GetPoint(tr.v1).z)
            p3 = New surfacePoint(0, dtm_.GetPoint(tr.v2).x, dtm_.GetPoint(tr.v2).y, dtm_.GetPoint(tr.v2).z)
            surface.meshTriangles.Add(New surfaceTriangle(0, p1, p2, p3))
        Next

        ' When Zuser is set, its first entry replaces terrain.Z as the third argument to each
        ' elevation lookup.
        Dim constractor_zuser = terrain.Z
        If terrain.Zuser IsNot Nothing Then
            constractor_zuser = terrain.Zuser(0)
        End If

        For i = 0 To mesh3d.TriangleLinearElements.Count - 1
            Dim p1, p2, p3 As surfacePoint
            p1 = New surfacePoint(0,
                                   mesh3d.TriangleLinearElements(i).Node1.x,
                                   mesh3d.TriangleLinearElements(i).Node1.y,
                                   mesh3d.TriangleLinearElements(i).Node1.z)
            p2 = New surfacePoint(0,
                                   mesh3d.TriangleLinearElements(i).Node2.x,
                                   mesh3d.TriangleLinearElements(i).Node2.y,
                                   mesh3d.TriangleLinearElements(i).Node2.z)
            p3 = New surfacePoint(0,
                                   mesh3d.TriangleLinearElements(i).Node3.x,
                                   mesh3d.TriangleLinearElements(i).Node3.y,
                                   mesh3d.TriangleLinearElements(i).Node3.z)
            ' Only Z is replaced; X and Y stay where Gmsh put them on the flat rectangle, so the
            ' plan layout of the mesh is kept.
            p1.Z = surface.SurfaceElevationAtHorPoint(p1.X, p1.Y, constractor_zuser)
            p2.Z = surface.SurfaceElevationAtHorPoint(p2.X, p2.Y, constractor_zuser)
            p3.Z = surface.SurfaceElevationAtHorPoint(p3.X, p3.Y, constractor_zuser)
            meshTriangles.Add(New surfaceTriangle(0, p1, p2, p3))
        Next

        ' The polygons are rebuilt as one three-point FEperimeter3D per draped triangle, which
        ' keeps CalcZmax, CalcZmin and addMesh consistent with meshTriangles.
        ConformingPolygonPlanes.Clear()
        For Each triangle In meshTriangles
            ConformingPolygonPlanes.Add(New FEperimeter3D(New Double() {triangle.Point1.X, triangle.Point2.X, triangle.Point3.X},
                                                    New Double() {triangle.Point1.Y, triangle.Point2.Y, triangle.Point3.Y},
                                                    New Double() {triangle.Point1.Z, triangle.Point2.Z, triangle.Point3.Z}))
        Next
    End Sub
    Public Function CalcZmax() As Double
        ' The scan starts from a stored resource value, which is returned unchanged when there are
        ' no polygons.
        Dim maximum As Double = BinaryResources.GetDouble(717)
        For i = 0 To ConformingPolygonPlanes.Count - 1
            For j = 0 To ConformingPolygonPlanes(i).ZCoords.GetUpperBound(0)
                maximum = Math.Max(maximum, ConformingPolygonPlanes(i).ZCoords(j))
            Next
        Next
        Return maximum
    End Function
    Public Function CalcZmin() As Double
        Dim minimum As Double = BinaryResources.GetDouble(252)
        For i = 0 To ConformingPolygonPlanes.Count - 1
            For j = 0 To ConformingPolygonPlanes(i).ZCoords.GetUpperBound(0)
                minimum = Math.Min(minimum, ConformingPolygonPlanes(i).ZCoords(j))
            Next
        Next
        Return minimum
    End Function

    ''' <summary>
    ''' Adds interior grid points at zuser to the Gmsh model, skipping any grid point that lies
    ''' within gridDstep/60 of a topo point by Node_DistancePlan, so points already supplied by the
    ''' topography are not added twice.
    ''' </summary>
    Friend Sub AddInternalGridPointsToMesh(ByRef mesh3d As Gmsh3D,
                                           ByRef topo As List(Of SlabReinforcement.SlabPoint),
                                           ByRef startx As Double,
                                           ByRef endx As Double,
                                           ByRef startY As Double,
                                           ByRef endY As Double,
                                           ByRef gridDstep As Double,
                                           ByRef zuser As Double)
        ' CInt rounds the division, so the grid spacing is only approximately gridDstep; for a
        ' span of 10 and a step of 3, sizeX is 3 and the interior points fall at start+10/3 and
        ' start+20/3.
        Dim sizeY = CInt((endY - startY) / gridDstep)
        Dim sizeX = CInt((endx - startx) / gridDstep)
        Dim tol = gridDstep / 60
        ' The loops start at 1 and stop one short of the size, so points on the rectangle's border
        ' are never added.
        For i = 1 To sizeX - 1
            For j = 1 To sizeY - 1
                Dim p As New SlabReinforcement.SlabPoint With {
                    .X = startx + (endx - startx) * i / sizeX,
                    .Y = startY + (endY - startY) * j / sizeY,
                    .Z = zuser
                }
                Dim found As Boolean = False
                For k = 0 To topo.Count - 1
                    If GeometryHelpers.Node_DistancePlan(p, topo(k)) <= tol Then
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    mesh3d.addgetPointInVolume(p.X, p.Y, p.Z)
                End If
            Next
        Next
    End Sub
    Public Function pointaboveSurface(xp As Double, yp As Double, zp As Double)
        Dim ptest(2) As Double
        ptest(0) = xmin * 0.5 + xmax * 0.5
        ptest(1) = ymin * 0.5 + ymax * 0.5
        ptest(2) = zmin - 100.0#
        If ptest(2) = 0.0 Then ptest(2) = 1.0E-05
        Dim r(2) As Double
        Dim p(2) As Double
        p(0) = xp : p(1) = yp : p(2) = zp
        ' r is the full vector from the start point to the query point, so ray parameter 0 is the
        ' start and 1 is the query point itself.
        r(0) = p(0) - ptest(0)
        r(1) = p(1) - ptest(1)
        r(2) = p(2) - ptest(2)
        ' The counter starts at 1, so an odd number of counted crossings leaves it even, and the
        ' final test returns True.
        Dim countCuts As Integer = 1
        Dim oe_n1 As New List(Of surfacePoint)
        Dim oe_n2 As New List(Of surfacePoint)
        Dim xi(2) As Double
        For i = 0 To meshTriangles.Count - 1
            IntersectSurface(i, r, ptest, xi)
            ' When IntersectSurface returns NaN for a parallel triangle, every comparison is
            ' False, so these tests skip that triangle.
            If xi(1) >= 0.0 - tolerance = False Or xi(1) <= 1.0 + tolerance = False Then Continue For
            If xi(2) >= 0.0 - tolerance = False Or xi(2) <= 1.0 + tolerance = False Then Continue For
            If xi(1) + xi(2) > 1.0 + tolerance Then Continue For
            ' A hit strictly between the start point and the query point counts as a crossing,
            ' unless it falls on an edge already recorded for an earlier triangle.
            If xi(0) > 0.0 And xi(0) < (1.0 - tolerance) Then
                If OnEdgePreexistingInterfacePoint(xi, meshTriangles(i), oe_n1, oe_n2) = False Then
                    countCuts = countCuts + 1
                End If
            ElseIf Math.Abs(xi(0) - 1.0) <= tolerance Then
                Return True
            End If
        Next
        ' Example: a single crossing makes countCuts 2, giving True; no crossings leave it at 1,
        ' giving False.
        If countCuts Mod 2 = 0 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Parameter u near 0 puts the hit on edge Point1–Point3, v near 0 on Point1–Point2, and u+v
    ''' near 1 on Point2–Point3. An edge already recorded in either direction returns True; a new
    ''' edge is recorded and returns False.
    ''' </summary>
    Function OnEdgePreexistingInterfacePoint(ByRef x() As Double, ByRef triangle As surfaceTriangle, ByRef oe_n1 As List(Of surfacePoint), ByRef oe_n2 As List(Of surfacePoint)) As Boolean
        If Math.Abs(x(1)) <= tolerance Then
            If PreexistingEdgeNodesOnList(triangle.Point1, triangle.Point3, oe_n1, oe_n2) Then Return True
            If PreexistingEdgeNodesOnList(triangle.Point3, triangle.Point1, oe_n1, oe_n2) Then Return True
            oe_n1.Add(triangle.Point1)
            oe_n2.Add(triangle.Point3)
        ElseIf Math.Abs(x(2)) <= tolerance Then
            If PreexistingEdgeNodesOnList(triangle.Point1, triangle.Point2, oe_n1, oe_n2) Then Return True
            If PreexistingEdgeNodesOnList(triangle.Point2, triangle.Point1, oe_n1, oe_n2) Then Return True
            oe_n1.Add(triangle.Point1)
            oe_n2.Add(triangle.Point2)
        ElseIf Math.Abs(x(1) + x(2) - 1.0) <= tolerance Then
            If PreexistingEdgeNodesOnList(triangle.Point2, triangle.Point3, oe_n1, oe_n2) Then Return True
            If PreexistingEdgeNodesOnList(triangle.Point3, triangle.Point2, oe_n1, oe_n2) Then Return True
            oe_n1.Add(triangle.Point2)
            oe_n2.Add(triangle.Point3)
        End If
        Return False
    End Function
    ''' <summary>
    ''' Endpoints are matched by exact coordinate equality, in the stored order only; the caller
    ''' checks both directions. With no match the function ends without a Return and yields the
    ''' default False.
    ''' </summary>
    Function PreexistingEdgeNodesOnList(ByRef pi As surfacePoint, ByRef pj As surfacePoint, ByRef oe_n1 As List(Of surfacePoint), ByRef oe_n2 As List(Of surfacePoint)) As Boolean
        For i = 0 To oe_n1.Count - 1
            If oe_n1(i).X = pi.X And oe_n1(i).Y = pi.Y And oe_n1(i).Z = pi.Z Then
                If oe_n2(i).X = pj.X And oe_n2(i).Y = pj.Y And oe_n2(i).Z = pj.Z Then
                    Return True
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Solves P1 + u·(P2−P1) + v·(P3−P1) = la + t·lab, moving the unknowns to the left as columns
    ''' −lab, P2−P1 and P3−P1. The result is x = (t, u, v).
    ''' </summary>
    Sub IntersectSurface(ByRef id As Integer, ByRef lab() As Double, ByRef la() As Double, ByRef x() As Double)
        Dim A(2, 2) As Double
        A(0, 0) = -lab(0) : A(1, 0) = -lab(1) : A(2, 0) = -lab(2)
        A(0, 1) = meshTriangles(id).Point2.X - meshTriangles(id).Point1.X : A(1, 1) = meshTriangles(id).Point2.Y - meshTriangles(id).Point1.Y : A(2, 1) = meshTriangles(id).Point2.Z - meshTriangles(id).Point1.Z
        A(0, 2) = meshTriangles(id).Point3.X - meshTriangles(id).Point1.X : A(1, 2) = meshTriangles(id).Point3.Y - meshTriangles(id).Point1.Y : A(2, 2) = meshTriangles(id).Point3.Z - meshTriangles(id).Point1.Z
        ' A zero determinant means the segment is parallel to the triangle's plane or the triangle
        ' is degenerate; the ByRef array is replaced with NaNs, which the caller's range tests
        ' reject.
        If CDbl(VectorMath.det3x3(A)) = 0.0 Then x = New Double() {Double.NaN, Double.NaN, Double.NaN} : Exit Sub
        Dim c(2) As Double
        c(0) = la(0) - meshTriangles(id).Point1.X
        c(1) = la(1) - meshTriangles(id).Point1.Y
        c(2) = la(2) - meshTriangles(id).Point1.Z
        x = VectorMath.solve3x3(A, c)
    End Sub
    ''' <summary>
    ''' Returns True at the first triangle whose withinTriangle test accepts the point, and False
    ''' for an empty mesh.
    ''' </summary>
    Function pointOnSurface(xo As Double, yo As Double, zo As Double) As Boolean
        For i = 0 To meshTriangles.Count - 1
            If meshTriangles(i).withinTriangle(xo, yo, zo) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Forwards to each polygon, so after generateLocationMeshTopoPoints this adds the draped
    ''' triangles rather than the polygons passed in.
    ''' </summary>
    Sub addMesh(ByRef mesh3d As Gmsh3D)
        For i = 0 To ConformingPolygonPlanes.Count - 1
            ConformingPolygonPlanes(i).addMesh(mesh3d)
        Next
    End Sub
    Sub addMeshBoundaries(ByRef mesh3d As Gmsh3D)
    End Sub

End Class
