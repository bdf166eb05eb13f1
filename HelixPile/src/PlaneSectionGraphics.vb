''' <summary>
''' Cuts a tetrahedral soil mesh with a plane at CutPosition, normal to the x, y or z axis, and
''' keeps the section as triangles that can be coloured and drawn. createTriangles picks the axis
''' builder, which empties PlaneTriangles, keeps each element whose bounds reach the plane, gathers
''' the points where the plane meets its edges or vertices, and turns three points into one triangle
''' or four into two. Each triangle keeps its element id and the barycentric weights of its corners,
''' so the updateGraphics overloads can interpolate nodal values without redoing the geometry.
''' createTriangles must run before the update and render methods, which look up soilElements by
''' eleid - 1 and skip elements inactive in the given stage.
''' </summary>
Public Class PlaneSectionGraphics
    ''' <summary>
    ''' Chooses the cut axis: 0 cuts at constant x, 1 at constant y, 2 at constant z, matching the
    ''' constants below; any other value leaves createTriangles building nothing.
    ''' </summary>
    Public PLaneType As Integer
    Public Const PlaneType_xct = 0
    Public Const PlaneType_yct = 1
    Public Const PlaneType_zct = 2
    ''' <summary>
    ''' Coordinate of the plane along the chosen axis, in the same units as the node coordinates.
    ''' </summary>
    Public CutPosition As Double = 0
    ''' <summary>
    ''' Output of the builders, cleared and refilled on every rebuild and read by the update and
    ''' render methods.
    ''' </summary>
    Public PlaneTriangles As List(Of PlaneSectionTriangle) = New List(Of PlaneSectionTriangle)
    Public Sub New(ByRef planetype As Integer, ByRef v_ct As Double)
        PLaneType = planetype
        Me.CutPosition = v_ct
    End Sub
    ''' <summary>
    ''' Builds the section, then overwrites every triangle's colour with the colour of its element's
    ''' entry in b.Sleeves; this replaces the yellow, blue or red set while splitting quads.
    ''' </summary>
    Friend Sub createTriangles(ByRef a As List(Of FEquadTetrahedral3D), ByRef b As CountryLookup.ProjectModel)
        If PLaneType = 0 Then
            createTriangles_xct(a)
        ElseIf PLaneType = 1 Then
            createTriangles_Yct(a)
        ElseIf PLaneType = 2 Then
            createTriangles_Zct(a)
        End If
        ' eleid is one-based, so element 5 is read from a(4); the sleeve index is MaterialId + 1,
        ' so material 0 takes Sleeves(1).
        For i = 0 To PlaneTriangles.Count - 1
            PlaneTriangles(i).color = b.Sleeves(a(PlaneTriangles(i).eleid - 1).MaterialId + 1).Color
        Next

    End Sub
    ''' <summary>
    ''' Clearing first keeps repeated calls from piling up triangles from earlier cuts.
    ''' </summary>
    Public Sub createTriangles_xct(ByRef soilElements As List(Of FEquadTetrahedral3D))
        PlaneTriangles.Clear()
        For i = 0 To soilElements.Count - 1
            ' The bounds test is inclusive, so an element that only touches the plane at a face,
            ' edge or vertex is still examined.
            If CutPosition <= soilElements(i).Xmax AndAlso CutPosition >= soilElements(i).Xmin Then
                Dim intersecpoints = GetVerticeIntersections_xct(soilElements(i))
                addTrianglesfromIntersections(intersecpoints, soilElements(i))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same as the x builder, but tests the y range of each element.
    ''' </summary>
    Public Sub createTriangles_Yct(ByRef soilElements As List(Of FEquadTetrahedral3D))
        PlaneTriangles.Clear()
        For i = 0 To soilElements.Count - 1
            If CutPosition <= soilElements(i).MaxY AndAlso CutPosition >= soilElements(i).Ymin Then
                Dim intersecpoints = GetVerticeIntersections_Yct(soilElements(i))
                addTrianglesfromIntersections(intersecpoints, soilElements(i))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same as the x builder, but tests the z range of each element.
    ''' </summary>
    Public Sub createTriangles_Zct(ByRef soilElements As List(Of FEquadTetrahedral3D))
        PlaneTriangles.Clear()
        For i = 0 To soilElements.Count - 1
            If CutPosition <= soilElements(i).MaxZ AndAlso CutPosition >= soilElements(i).Zmin Then
                Dim intersecpoints = GetVerticeIntersections_zct(soilElements(i))
                addTrianglesfromIntersections(intersecpoints, soilElements(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Tests the six edges of the tetrahedron in the order 1-2, 1-3, 1-4, 2-3, 2-4, 3-4, then the
    ''' four vertices. Edge tests use strict bounds, so an edge ending on the plane adds no point;
    ''' that vertex is added once by the exact-equality checks below instead. With Node1 at x = 0,
    ''' the other nodes at x = 1 and a cut at 0.5, edges 1-2, 1-3 and 1-4 cross, giving three
    ''' points. With Node1 and Node2 at 0 and Node3 and Node4 at 1, edges 1-3, 1-4, 2-3 and 2-4
    ''' cross, giving four points.
    ''' </summary>
    Public Function GetVerticeIntersections_xct(ByRef ele As FEquadTetrahedral3D) As List(Of surfacePoint)
        Dim surface_points = New List(Of surfacePoint)
        If CutPosition > Math.Min(ele.Node1.x, ele.Node2.x) AndAlso CutPosition < Math.Max(ele.Node1.x, ele.Node2.x) Then
            Dim surface_point1 = intersectionLinePlane_Xct(ele.Node1, ele.Node2)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node1.x, ele.Node3.x) AndAlso CutPosition < Math.Max(ele.Node1.x, ele.Node3.x) Then
            Dim surface_point1 = intersectionLinePlane_Xct(ele.Node1, ele.Node3)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node1.x, ele.Node4.x) AndAlso CutPosition < Math.Max(ele.Node1.x, ele.Node4.x) Then
            Dim surface_point1 = intersectionLinePlane_Xct(ele.Node1, ele.Node4)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node2.x, ele.Node3.x) AndAlso CutPosition < Math.Max(ele.Node2.x, ele.Node3.x) Then
            Dim surface_point1 = intersectionLinePlane_Xct(ele.Node2, ele.Node3)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node2.x, ele.Node4.x) AndAlso CutPosition < Math.Max(ele.Node2.x, ele.Node4.x) Then
            Dim surface_point1 = intersectionLinePlane_Xct(ele.Node2, ele.Node4)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node3.x, ele.Node4.x) AndAlso CutPosition < Math.Max(ele.Node3.x, ele.Node4.x) Then
            Dim surface_point1 = intersectionLinePlane_Xct(ele.Node3, ele.Node4)
            surface_points.Add(surface_point1)
        End If
        ' Exact comparison: a vertex lying on the plane is added with its own coordinates, but a
        ' vertex a rounding error away is not.
        If CutPosition = ele.Node1.x Then
            surface_points.Add(New surfacePoint(0, ele.Node1.x, ele.Node1.y, ele.Node1.z))
        End If
        If CutPosition = ele.Node2.x Then
            surface_points.Add(New surfacePoint(0, ele.Node2.x, ele.Node2.y, ele.Node2.z))
        End If
        If CutPosition = ele.Node3.x Then
            surface_points.Add(New surfacePoint(0, ele.Node3.x, ele.Node3.y, ele.Node3.z))
        End If
        If CutPosition = ele.Node4.x Then
            surface_points.Add(New surfacePoint(0, ele.Node4.x, ele.Node4.y, ele.Node4.z))
        End If
        Return surface_points
    End Function
    ''' <summary>
    ''' Same as the x version, comparing y coordinates and interpolating with
    ''' intersectionLinePlane_Yct.
    ''' </summary>
    Public Function GetVerticeIntersections_Yct(ByRef ele As FEquadTetrahedral3D) As List(Of surfacePoint)
        Dim surface_points = New List(Of surfacePoint)
        If CutPosition > Math.Min(ele.Node1.y, ele.Node2.y) AndAlso CutPosition < Math.Max(ele.Node1.y, ele.Node2.y) Then
            Dim surface_point1 = intersectionLinePlane_Yct(ele.Node1, ele.Node2)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node1.y, ele.Node3.y) AndAlso CutPosition < Math.Max(ele.Node1.y, ele.Node3.y) Then
            Dim surface_point1 = intersectionLinePlane_Yct(ele.Node1, ele.Node3)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node1.y, ele.Node4.y) AndAlso CutPosition < Math.Max(ele.Node1.y, ele.Node4.y) Then
            Dim surface_point1 = intersectionLinePlane_Yct(ele.Node1, ele.Node4)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node2.y, ele.Node3.y) AndAlso CutPosition < Math.Max(ele.Node2.y, ele.Node3.y) Then
            Dim surface_point1 = intersectionLinePlane_Yct(ele.Node2, ele.Node3)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node2.y, ele.Node4.y) AndAlso CutPosition < Math.Max(ele.Node2.y, ele.Node4.y) Then
            Dim surface_point1 = intersectionLinePlane_Yct(ele.Node2, ele.Node4)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node3.y, ele.Node4.y) AndAlso CutPosition < Math.Max(ele.Node3.y, ele.Node4.y) Then
            Dim surface_point1 = intersectionLinePlane_Yct(ele.Node3, ele.Node4)
            surface_points.Add(surface_point1)
        End If
        If CutPosition = ele.Node1.y Then
            surface_points.Add(New surfacePoint(0, ele.Node1.x, ele.Node1.y, ele.Node1.z))
        End If
        If CutPosition = ele.Node2.y Then
            surface_points.Add(New surfacePoint(0, ele.Node2.x, ele.Node2.y, ele.Node2.z))
        End If
        If CutPosition = ele.Node3.y Then
            surface_points.Add(New surfacePoint(0, ele.Node3.x, ele.Node3.y, ele.Node3.z))
        End If
        If CutPosition = ele.Node4.y Then
            surface_points.Add(New surfacePoint(0, ele.Node4.x, ele.Node4.y, ele.Node4.z))
        End If
        Return surface_points
    End Function
    ''' <summary>
    ''' Same as the x version, comparing z coordinates and interpolating with
    ''' intersectionLinePlane_Zct.
    ''' </summary>
    Public Function GetVerticeIntersections_Zct(ByRef ele As FEquadTetrahedral3D) As List(Of surfacePoint)
        Dim surface_points = New List(Of surfacePoint)
        If CutPosition > Math.Min(ele.Node1.z, ele.Node2.z) AndAlso CutPosition < Math.Max(ele.Node1.z, ele.Node2.z) Then
            Dim surface_point1 = intersectionLinePlane_Zct(ele.Node1, ele.Node2)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node1.z, ele.Node3.z) AndAlso CutPosition < Math.Max(ele.Node1.z, ele.Node3.z) Then
            Dim surface_point1 = intersectionLinePlane_Zct(ele.Node1, ele.Node3)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node1.z, ele.Node4.z) AndAlso CutPosition < Math.Max(ele.Node1.z, ele.Node4.z) Then
            Dim surface_point1 = intersectionLinePlane_Zct(ele.Node1, ele.Node4)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node2.z, ele.Node3.z) AndAlso CutPosition < Math.Max(ele.Node2.z, ele.Node3.z) Then
            Dim surface_point1 = intersectionLinePlane_Zct(ele.Node2, ele.Node3)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node2.z, ele.Node4.z) AndAlso CutPosition < Math.Max(ele.Node2.z, ele.Node4.z) Then
            Dim surface_point1 = intersectionLinePlane_Zct(ele.Node2, ele.Node4)
            surface_points.Add(surface_point1)
        End If
        If CutPosition > Math.Min(ele.Node3.z, ele.Node4.z) AndAlso CutPosition < Math.Max(ele.Node3.z, ele.Node4.z) Then
            Dim surface_point1 = intersectionLinePlane_Zct(ele.Node3, ele.Node4)
            surface_points.Add(surface_point1)
        End If
        If CutPosition = ele.Node1.z Then
            surface_points.Add(New surfacePoint(0, ele.Node1.x, ele.Node1.y, ele.Node1.z))
        End If
        If CutPosition = ele.Node2.z Then
            surface_points.Add(New surfacePoint(0, ele.Node2.x, ele.Node2.y, ele.Node2.z))
        End If
        If CutPosition = ele.Node3.z Then
            surface_points.Add(New surfacePoint(0, ele.Node3.x, ele.Node3.y, ele.Node3.z))
        End If
        If CutPosition = ele.Node4.z Then
            surface_points.Add(New surfacePoint(0, ele.Node4.x, ele.Node4.y, ele.Node4.z))
        End If
        Return surface_points
    End Function

    ''' <summary>
    ''' Adds one triangle for three points, or two for four, and nothing for any other count. It
    ''' stores getBarycentric weights for each corner so values can be interpolated later. Four
    ''' points arrive in edge order, not in order around the quad, so the crossing tests work out
    ''' which pair is a diagonal before splitting.
    ''' </summary>
    Public Sub addTrianglesfromIntersections(ByRef intersecpoints As List(Of surfacePoint), ByRef ele As FEquadTetrahedral3D)
        If intersecpoints.Count = 3 Then
            Dim w1 = ele.getBarycentric(intersecpoints(0).X, intersecpoints(0).Y, intersecpoints(0).Z)
            Dim w2 = ele.getBarycentric(intersecpoints(1).X, intersecpoints(1).Y, intersecpoints(1).Z)
            Dim w3 = ele.getBarycentric(intersecpoints(2).X, intersecpoints(2).Y, intersecpoints(2).Z)
            PlaneTriangles.Add(New PlaneSectionTriangle(ele.ElementId, intersecpoints(0), intersecpoints(1), intersecpoints(2), w1, w2, w3))
        ElseIf intersecpoints.Count = 4 Then
            Dim w1 = ele.getBarycentric(intersecpoints(0).X, intersecpoints(0).Y, intersecpoints(0).Z)
            Dim w2 = ele.getBarycentric(intersecpoints(1).X, intersecpoints(1).Y, intersecpoints(1).Z)
            Dim w3 = ele.getBarycentric(intersecpoints(2).X, intersecpoints(2).Y, intersecpoints(2).Z)
            Dim w4 = ele.getBarycentric(intersecpoints(3).X, intersecpoints(3).Y, intersecpoints(3).Z)
            ' If neither pair of opposite sides in the order 0-1-2-3 crosses, that order runs
            ' around the quad, and the split is along 0-2.
            If SegmentsNotIntersecting({intersecpoints(1), intersecpoints(2)}, {intersecpoints(3), intersecpoints(0)}) And SegmentsNotIntersecting({intersecpoints(0), intersecpoints(1)}, {intersecpoints(2), intersecpoints(3)}) Then
                PlaneTriangles.Add(New PlaneSectionTriangle(ele.ElementId, intersecpoints(0), intersecpoints(1), intersecpoints(2), w1, w2, w3))
                PlaneTriangles.Add(New PlaneSectionTriangle(ele.ElementId, intersecpoints(2), intersecpoints(3), intersecpoints(0), w3, w4, w1))
                PlaneTriangles(PlaneTriangles.Count - 2).Color = Color.Yellow
                PlaneTriangles(PlaneTriangles.Count - 1).Color = Color.Yellow
            ElseIf SegmentsNotIntersecting({intersecpoints(0), intersecpoints(2)}, {intersecpoints(1), intersecpoints(3)}) And SegmentsNotIntersecting({intersecpoints(1), intersecpoints(2)}, {intersecpoints(0), intersecpoints(3)}) Then
                PlaneTriangles.Add(New PlaneSectionTriangle(ele.ElementId, intersecpoints(0), intersecpoints(1), intersecpoints(2), w1, w2, w3))
                PlaneTriangles.Add(New PlaneSectionTriangle(ele.ElementId, intersecpoints(0), intersecpoints(1), intersecpoints(3), w1, w2, w4))
                PlaneTriangles(PlaneTriangles.Count - 2).Color = Color.Blue
                PlaneTriangles(PlaneTriangles.Count - 1).Color = Color.Blue
            Else
                PlaneTriangles.Add(New PlaneSectionTriangle(ele.ElementId, intersecpoints(1), intersecpoints(2), intersecpoints(0), w2, w3, w1))
                PlaneTriangles.Add(New PlaneSectionTriangle(ele.ElementId, intersecpoints(1), intersecpoints(2), intersecpoints(3), w2, w3, w4))
                PlaneTriangles(PlaneTriangles.Count - 2).Color = Color.Red
                PlaneTriangles(PlaneTriangles.Count - 1).Color = Color.Red
            End If
        End If
    End Sub
    ''' <summary>
    ''' Projects both segments onto the two axes lying in the cut plane and solves p0 + s*u = q0 +
    ''' t*v with 2D cross products. It returns False only when the lines are not parallel and both
    ''' parameters fall in [0, 1], so segments that share an endpoint count as intersecting.
    ''' </summary>
    Public Function SegmentsNotIntersecting(ByRef seg1 As surfacePoint(), ByRef seg2 As surfacePoint()) As Object
        Dim Eps As Double = 0.000000001
        Dim p0 = seg1(0)
        Dim p1 = seg1(1)
        Dim q0 = seg2(0)
        Dim q1 = seg2(1)

        Dim u As surfacePoint
        Dim v As surfacePoint
        Dim w As surfacePoint

        ' The in-plane components go into the X and Y fields of u, v and w; the third field stays
        ' 0 and cross2D ignores it.
        If PLaneType = HelixPile.PlaneSectionGraphics.PlaneType_xct Then
            u = New surfacePoint(0, p1.Y - p0.Y, p1.Z - p0.Z, 0)
            v = New surfacePoint(0, q1.Y - q0.Y, q1.Z - q0.Z, 0)
            w = New surfacePoint(0, q0.Y - p0.Y, q0.Z - p0.Z, 0)
        ElseIf PLaneType = HelixPile.PlaneSectionGraphics.PlaneType_yct Then
            u = New surfacePoint(0, p1.X - p0.X, p1.Z - p0.Z, 0)
            v = New surfacePoint(0, q1.X - q0.X, q1.Z - q0.Z, 0)
            w = New surfacePoint(0, q0.X - p0.X, q0.Z - p0.Z, 0)
        ElseIf PLaneType = HelixPile.PlaneSectionGraphics.PlaneType_zct Then
            u = New surfacePoint(0, p1.X - p0.X, p1.Y - p0.Y, 0)
            v = New surfacePoint(0, q1.X - q0.X, q1.Y - q0.Y, 0)
            w = New surfacePoint(0, q0.X - p0.X, q0.Y - p0.Y, 0)
        End If

        ' D = u x v is zero for parallel segments. Solving gives s = (w x v)/D along the first
        ' segment and t = (w x u)/D along the second.
        Dim D As Double = cross2D(u, v)
        Dim sI As Double = cross2D(w, u)
        Dim tI As Double = cross2D(w, v)

        ' Parallel segments that are not on the same line can never meet.
        If (Math.Abs(D) <= Eps) And (sI <> 0) Then
            Return True
        End If

        ' Rounding to 10 decimals lets a parameter a hair past 0 or 1 count as touching the end of
        ' a segment.
        Dim s As Double = Math.Round(tI / D, 10)
        Dim t As Double = Math.Round(sI / D, 10)

        If D <> 0 And (s >= 0) And (s <= 1) And (t >= 0) And (t <= 1) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns the z component of the cross product of two vectors whose components sit in X and Y.
    ''' The parameters are untyped, so the members are resolved at run time.
    ''' </summary>
    Public Function cross2D(u, v)
        Return u.X * v.Y - u.Y * v.X
    End Function
    ''' <summary>
    ''' Interpolates linearly along the edge from N1 to N2. With N1.x = 0, N2.x = 2 and a cut at
    ''' 0.5, t = 0.25 and y = N1.y + 0.25 * (N2.y - N1.y). Callers use it only when the cut lies
    ''' strictly between the two ends, so the divisor is never zero.
    ''' </summary>
    Public Function intersectionLinePlane_Xct(ByRef N1 As FEnode3D, ByRef N2 As FEnode3D) As surfacePoint
        Dim t = (CutPosition - N1.x) / (N2.x - N1.x)
        Return New surfacePoint(0, CutPosition, N1.y + t * (N2.y - N1.y), N1.z + t * (N2.z - N1.z))
    End Function
    ''' <summary>
    ''' Same interpolation along y, with x and z following the edge.
    ''' </summary>
    Public Function intersectionLinePlane_Yct(ByRef N1 As FEnode3D, ByRef N2 As FEnode3D) As surfacePoint
        Dim t = (CutPosition - N1.y) / (N2.y - N1.y)
        Return New surfacePoint(0, N1.x + t * (N2.x - N1.x), CutPosition, N1.z + t * (N2.z - N1.z))
    End Function
    ''' <summary>
    ''' Same interpolation along z, with x and y following the edge.
    ''' </summary>
    Public Function intersectionLinePlane_Zct(ByRef N1 As FEnode3D, ByRef N2 As FEnode3D) As surfacePoint
        Dim t = (CutPosition - N1.z) / (N2.z - N1.z)
        Return New surfacePoint(0, N1.x + t * (N2.x - N1.x), N1.y + t * (N2.y - N1.y), CutPosition)
    End Function

    ''' <summary>
    ''' Refreshes each triangle's plain graphics only if its element is active in stage stg;
    ''' triangles of inactive elements keep their previous state.
    ''' </summary>
    Public Sub updateGraphics(ByRef soilElements As List(Of FEquadTetrahedral3D), ByRef stg As Integer)
        For i = 0 To PlaneTriangles.Count - 1

            If soilElements(PlaneTriangles(i).eleid - 1).Active(stg) Then
                PlaneTriangles(i).updateGraphics()
            Else
                Continue For
            End If

        Next
    End Sub
    ''' <summary>
    ''' Colours the section from nodal results. Values is indexed by node id - 1. Each corner value
    ''' is the sum of the element's four nodal values times that corner's weights, in Node1 to Node4
    ''' order. For example, weights (0.5, 0.5, 0, 0) with node values 10 and 20 give 15. Corner
    ''' values are mapped to colour-bar positions using vmin, vmax and reverse. Without Values the
    ''' method does nothing.
    ''' </summary>
    Public Sub updateGraphics(ByRef soilElements As List(Of FEquadTetrahedral3D), ByRef stg As Integer, ByRef Values As List(Of Double), ByRef vmin As Double, ByRef vmax As Double, ByRef reverse As Boolean)
        If Values Is Nothing Then Return
        For i = 0 To PlaneTriangles.Count - 1

            Dim N1 = soilElements(PlaneTriangles(i).eleid - 1).Node1.id - 1
            Dim N2 = soilElements(PlaneTriangles(i).eleid - 1).Node2.id - 1
            Dim N3 = soilElements(PlaneTriangles(i).eleid - 1).Node3.id - 1
            Dim N4 = soilElements(PlaneTriangles(i).eleid - 1).Node4.id - 1
            Dim r1 = Values(N1) * PlaneTriangles(i).Weights1(0) + Values(N2) * PlaneTriangles(i).Weights1(1) + Values(N3) * PlaneTriangles(i).Weights1(2) + Values(N4) * PlaneTriangles(i).Weights1(3)
            Dim r2 = Values(N1) * PlaneTriangles(i).Weights2(0) + Values(N2) * PlaneTriangles(i).Weights2(1) + Values(N3) * PlaneTriangles(i).Weights2(2) + Values(N4) * PlaneTriangles(i).Weights2(3)
            Dim r3 = Values(N1) * PlaneTriangles(i).Weights3(0) + Values(N2) * PlaneTriangles(i).Weights3(1) + Values(N3) * PlaneTriangles(i).Weights3(2) + Values(N4) * PlaneTriangles(i).Weights3(3)

            Dim p1 As Double = ColorMath.getColorBarPosition(r1, vmin, vmax, reverse)
            Dim p2 As Double = ColorMath.getColorBarPosition(r2, vmin, vmax, reverse)
            Dim p3 As Double = ColorMath.getColorBarPosition(r3, vmin, vmax, reverse)

            ' Positions are computed for every triangle, but only those of elements active in stg
            ' are passed on.
            If soilElements(PlaneTriangles(i).eleid - 1).Active(stg) Then
                PlaneTriangles(i).updateGraphicsPost({p1, p2, p3})
            Else
                Continue For
            End If

        Next
    End Sub
    ''' <summary>
    ''' Draws only the triangles whose element is active in stage stg.
    ''' </summary>
    Public Sub renderGraphics(ByRef soilElements As List(Of FEquadTetrahedral3D), ByRef stg As Integer)
        For i = 0 To PlaneTriangles.Count - 1
            If soilElements(PlaneTriangles(i).eleid - 1).Active(stg) Then
                PlaneTriangles(i).renderGraphics()
            Else
                Continue For
            End If
        Next
    End Sub
End Class
