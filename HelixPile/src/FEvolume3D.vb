''' <summary>
''' Closed triangulated surface for one material zone. Bounds (xmin..zmax) must be refreshed with
''' calculateMinMaxCord after meshTriangles changes, since the inside tests and box checks read
''' them.
''' </summary>
Public Class FEvolume3D
    Public matid As Integer
    Public EarthPressureCoefficient As Double
    Public meshTriangles As New List(Of surfaceTriangle)
    Public xmin, ymin, zmin, xmax, ymax, zmax As Double
    Public roundOrder As Integer = 8
    ''' <summary>
    ''' Elevations closer than tolEle are merged into one in getTopBottomForXY, so a shared edge or
    ''' vertex is not counted twice.
    ''' </summary>
    Public tolEle As Double = BinaryResources.GetDouble(426)
    ''' <summary>
    ''' Tolerance on the ray and face parameters in the inside tests, in parameter units rather than
    ''' length.
    ''' </summary>
    Private deltaTest As Double = BinaryResources.GetDouble(455)

    Sub calculateMinMaxCord()
        ' Seed values; with no triangles the bounds keep these seeds unchanged.
        xmin = BinaryResources.GetDouble(308)
        ymin = BinaryResources.GetDouble(308)
        zmin = BinaryResources.GetDouble(308)
        xmax = BinaryResources.GetDouble(1734)
        ymax = BinaryResources.GetDouble(1734)
        zmax = BinaryResources.GetDouble(1734)
        For i = 0 To meshTriangles.Count - 1
            xmin = Math.Min(Math.Min(Math.Min(xmin, meshTriangles(i).Point1.X), meshTriangles(i).Point2.X), meshTriangles(i).Point3.X)
            ymin = Math.Min(Math.Min(Math.Min(ymin, meshTriangles(i).Point1.Y), meshTriangles(i).Point2.Y), meshTriangles(i).Point3.Y)
            zmin = Math.Min(Math.Min(Math.Min(zmin, meshTriangles(i).Point1.Z), meshTriangles(i).Point2.Z), meshTriangles(i).Point3.Z)

            xmax = Math.Max(Math.Max(Math.Max(xmax, meshTriangles(i).Point1.X), meshTriangles(i).Point2.X), meshTriangles(i).Point3.X)
            ymax = Math.Max(Math.Max(Math.Max(ymax, meshTriangles(i).Point1.Y), meshTriangles(i).Point2.Y), meshTriangles(i).Point3.Y)
            zmax = Math.Max(Math.Max(Math.Max(zmax, meshTriangles(i).Point1.Z), meshTriangles(i).Point2.Z), meshTriangles(i).Point3.Z)
        Next
    End Sub

    ''' <summary>
    ''' The parameters shadow the fields, so the passed bounds are used, not the stored ones.
    ''' Comparisons are exact, so a centroid a rounding step off a boundary counts as interior.
    ''' </summary>
    Sub SortTrianglesOnBoundaries(ByRef xmin As Double, ByRef xmax As Double, ByRef ymin As Double, ByRef ymax As Double)
        ' This subroutine sorts the triangles by those that belong to the boundary and those that don't
        ' The main problem is that similar points are created twice in the triangle analysis due to the presences of intersecting lines
        ' Therefore one should check for boundary at the highest order of each coordinate: x=xmin etc.
        ' This first routine sorts the border edges
        Dim meshTrianglesNew As New List(Of surfaceTriangle)
        ' Order of the result: xmin, xmax, ymin, ymax faces, then the rest. A centroid on two
        ' boundaries at once is added twice.
        For i = 0 To meshTriangles.Count - 1
            If meshTriangles(i).CentroidX = xmin Then
                meshTrianglesNew.Add(meshTriangles(i))

            End If
        Next
        For i = 0 To meshTriangles.Count - 1
            If meshTriangles(i).CentroidX = xmax Then
                meshTrianglesNew.Add(meshTriangles(i))

            End If
        Next
        For i = 0 To meshTriangles.Count - 1
            If meshTriangles(i).CentroidY = ymin Then
                meshTrianglesNew.Add(meshTriangles(i))

            End If
        Next
        For i = 0 To meshTriangles.Count - 1
            If meshTriangles(i).CentroidY = ymax Then
                meshTrianglesNew.Add(meshTriangles(i))

            End If
        Next
        For i = 0 To meshTriangles.Count - 1
            ' The interior pass excludes all four boundaries, so every triangle lands in at least
            ' one pass.
            If Not meshTriangles(i).CentroidY = ymax And Not meshTriangles(i).CentroidY = ymin And Not meshTriangles(i).CentroidX = xmax And Not meshTriangles(i).CentroidX = xmin Then
                meshTrianglesNew.Add(meshTriangles(i))

            End If
        Next
        meshTriangles = meshTrianglesNew
    End Sub

    Public Overridable Sub AddMesh(ByRef Mesh3D As Gmsh3D)
        For i = 0 To meshTriangles.Count - 1
            ' One planar surface per triangle, vertices in Point1, Point2, Point3 order.
            Mesh3D.addplanarSurfaceMultiPoints(New Double() {meshTriangles(i).Point1.X, meshTriangles(i).Point2.X, meshTriangles(i).Point3.X}, New Double() {meshTriangles(i).Point1.Y, meshTriangles(i).Point2.Y, meshTriangles(i).Point3.Y}, New Double() {meshTriangles(i).Point1.Z, meshTriangles(i).Point2.Z, meshTriangles(i).Point3.Z})
        Next
    End Sub

    Public Function pointOnSurface(xp As Double, ByRef yp As Double, ByRef zp As Double) As Boolean
        For i = 0 To meshTriangles.Count - 1 'at this point in time i do not reolve the ambiguity problem_i just assume that each point found is part of the zones
            ' The first face containing the point decides; overlapping faces are not told apart.
            If meshTriangles(i).withinTriangle(xp, yp, zp) = True Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Even-odd ray test from origin e2 to the point. In IntersectSurface terms t=0 is e2 and t=1
    ''' is the point, so only crossings with 0&lt;t&lt;1 are counted.
    ''' </summary>
    Function pointInVolume(xp As Double, yp As Double, zp As Double)
        ' Test the plumb-line in the positive x direction:
        ' which means that the counting cannot exceed the total number of triangles
        Dim e2() As Double = {BinaryResources.GetDouble(3169) * xmin, BinaryResources.GetDouble(3170) * ymin, BinaryResources.GetDouble(3178) * zmin}
        ' Scaling a zero minimum gives zero, so that component is replaced by a separate stored
        ' value.
        If e2(0) = 0 Then e2(0) = BinaryResources.GetDouble(3171)
        If e2(1) = 0 Then e2(1) = BinaryResources.GetDouble(3172)
        If e2(2) = 0 Then e2(2) = BinaryResources.GetDouble(3168)
        Dim la As Double() = {xp - e2(0), yp - e2(1), zp - e2(2)}
        Dim count As Integer = 0

        Dim tri_out_total As New List(Of surfacePoint)
        Dim tri_in_total As New List(Of surfacePoint)

        Dim x(2) As Double
        For i = 0 To meshTriangles.Count - 1 'at this point in time i do not reolve the ambiguity problem_i just assume that each point found is part of the zones
            Me.IntersectSurface(i, la, e2, x)
            ' The hit lies in the face's barycentric range (tb, tc >= 0, tb + tc <= 1), widened by
            ' deltaTest so hits on edges are kept.
            If x(1) >= 0 - deltaTest And x(1) <= 1 + deltaTest And x(2) >= 0 - deltaTest And x(2) <= 1 + deltaTest And (x(1) + x(2) <= 1 + deltaTest) Then
                ' The lower side has no tolerance, so a crossing at the origin itself is not
                ' counted.
                If x(0) > 0 And x(0) < 1 - deltaTest Then

                    ' A hit on an edge shared by two faces is counted once only.
                    If OnEdgePreexistingInterfacePoint(x, meshTriangles(i), tri_in_total, tri_out_total) = False Then
                        count = count + 1
                    End If

                ElseIf Math.Abs(x(0) - 1) <= deltaTest Then
                    Return True
                End If
            End If
        Next
        ' An odd number of crossings means inside. For example, 3 crossings give True and 2 give
        ' False.
        If count Mod 2 = 0 Then
            pointInVolume = False
        Else
            pointInVolume = True
        End If
    End Function

    ''' <summary>
    ''' Inclusive on all six bounds, so points on the bounding box count as inside.
    ''' </summary>
    Function InExternalBox(xp As Double, ByVal yp As Double, zp As Double) As Boolean

        If xp >= xmin And xp <= xmax And yp >= ymin And yp <= ymax And zp >= zmin And zp <= zmax Then
            ' Then it would still be part of the interior envelope

            Return True

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same ray test as pointInVolume, but a point lying on a face returns False.
    ''' </summary>
    Function pointInVolumeExcludeSurface(xp As Double, ByVal yp As Double, zp As Double)
        Dim e2() As Double = {BinaryResources.GetDouble(3169) * xmin, BinaryResources.GetDouble(3170) * ymin, BinaryResources.GetDouble(3178) * zmin}
        If e2(0) = 0 Then e2(0) = BinaryResources.GetDouble(3171)
        If e2(1) = 0 Then e2(1) = BinaryResources.GetDouble(3172)
        If e2(2) = 0 Then e2(2) = BinaryResources.GetDouble(3168)
        Dim la As Double() = {xp - e2(0), yp - e2(1), zp - e2(2)}
        Dim count As Integer = 0

        Dim tri_out_total As New List(Of surfacePoint)
        Dim tri_in_total As New List(Of surfacePoint)

        Dim x(2) As Double
        For i = 0 To meshTriangles.Count - 1 'at this point in time i do not reolve the ambiguity problem_i just assume that each point found is part of the zones
            Me.IntersectSurface(i, la, e2, x)
            If x(1) >= 0 - deltaTest And x(1) <= 1 + deltaTest And x(2) >= 0 - deltaTest And x(2) <= 1 + deltaTest And (x(1) + x(2) <= 1 + deltaTest) Then
                If x(0) > 0 And x(0) < 1 - deltaTest Then

                    If OnEdgePreexistingInterfacePoint(x, meshTriangles(i), tri_in_total, tri_out_total) = False Then
                        count = count + 1
                    End If

                ElseIf Math.Abs(x(0) - 1) <= deltaTest Then
                    Return False
                End If
            End If
        Next
        If count Mod 2 = 0 Then
            pointInVolumeExcludeSurface = False
        Else
            pointInVolumeExcludeSurface = True
        End If
    End Function
    ''' <summary>
    ''' The edge is picked from whichever barycentric coordinate is near its limit: tb~0 gives
    ''' P1-P3, tc~0 gives P1-P2, tb+tc~1 gives P2-P3. The first sighting records the edge and
    ''' returns False so it is counted; later sightings return True.
    ''' </summary>
    Function OnEdgePreexistingInterfacePoint(ByRef x() As Double, ByRef triangle As surfaceTriangle, ByRef oe_n1 As List(Of surfacePoint), ByRef oe_n2 As List(Of surfacePoint)) As Boolean
        ' Only the first matching branch runs, so a vertex hit is logged under one edge.
        If Math.Abs(x(1)) <= deltaTest Then
            'test1:
            If PreexistingEdgeNodesOnList(triangle.Point1, triangle.Point3, oe_n1, oe_n2) Then
                ' already on the list
                Return True
            ElseIf PreexistingEdgeNodesOnList(triangle.Point3, triangle.Point1, oe_n1, oe_n2) Then
                Return True

            Else
                ' add the edge pts
                oe_n1.Add(triangle.Point1)
                oe_n2.Add(triangle.Point3)

            End If

        ElseIf Math.Abs(x(2)) <= deltaTest Then
            'test2:
            If PreexistingEdgeNodesOnList(triangle.Point1, triangle.Point2, oe_n1, oe_n2) Then
                Return True
            ElseIf PreexistingEdgeNodesOnList(triangle.Point2, triangle.Point1, oe_n1, oe_n2) Then
                Return True
            Else
                ' add edgepts
                oe_n1.Add(triangle.Point1)
                oe_n2.Add(triangle.Point2)
            End If
        ElseIf Math.Abs(x(1) + x(2) - 1) <= deltaTest Then
            'test3:
            If PreexistingEdgeNodesOnList(triangle.Point2, triangle.Point3, oe_n1, oe_n2) Then
                Return True
            ElseIf PreexistingEdgeNodesOnList(triangle.Point3, triangle.Point2, oe_n1, oe_n2) Then
                Return True
            Else
                ' add edgepts
                oe_n1.Add(triangle.Point2)
                oe_n2.Add(triangle.Point3)
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' oe_n1 and oe_n2 are parallel lists, and index k holds one edge. Coordinates must match
    ''' exactly.
    ''' </summary>
    Function PreexistingEdgeNodesOnList(ByRef pi As surfacePoint, ByRef pj As surfacePoint, ByRef oe_n1 As List(Of surfacePoint), ByRef oe_n2 As List(Of surfacePoint)) As Boolean

        For k = 0 To oe_n1.Count - 1
            If oe_n1(k).X = pi.X And oe_n1(k).Y = pi.Y And oe_n1(k).Z = pi.Z Then
                If oe_n2(k).X = pj.X And oe_n2(k).Y = pj.Y And oe_n2(k).Z = pj.Z Then

                    Return True

                End If

            End If
        Next

    End Function
    ''' <summary>
    ''' x receives {t, tb, tc}. la is the line start a and lab is b - a.
    ''' </summary>
    Sub IntersectSurface(ByRef id As Integer, ByRef lab() As Double, ByRef la() As Double, ByRef x() As Double)
        ' LINESURFACEINTERSET: Compute the intersection between a triangle(patch) and a line.
        ' id is the index of the triangle
        ' lab is the vector containing the line b-a
        ' la is the vctor the line  a
        ' x are the scaling factors of x0=a-ta*(b-a), y0=v0+tb*(v1-v0)+*tc*(v2-v0) with ta the x(1) scaling factor of the triangel
        ' vertices vo, v1 and v2

        Dim m(2, 2) As Double
        Dim e() As Double
        ' Mathematical background
        '--------------------------------------------------------------------------
        '
        'We will solve the following equation system for the unknown x = {t,tb,tc}
        'Where t is the parameter of the line and tb,tc are the scaling factors of
        'each edge vector of the triangle.
        '
        ' a + t * (b - a) = v0 + tb * (v1 - v0) + tc * (v2 - v0)
        '
        '==> a - v0 = -t * (b-a) + tb * (v1 - v0) + tc * (v2 - v0)
        'With la = a, lab = b - a, v00 = v0, v01 = v1 - v0, v02 = v2 - v0
        '
        ' la - v00 = -t * lab + tb * v01 + tc * v02
        '
        ' [-labx v01x v02x] {t } = {ax-v00x}
        ' [-laby v01y v02y]*{tb} = {ay-v00y}
        ' [-labz v01z v02z] {tc} = {az-v00z}
        '
        '
        'Using Cramer's Rule to solve this equation system.
        '
        ' |Ai| = |ax-v00x v01x v02x| |x1|
        ' |ay-v00y v01y v02y|*|x2|
        ' |az-v00z v01z v02z| |x3|
        ' and A = | -labx v01x v02x| |x1|
        ' | -laby v01y v02y|*|x2|
        ' | -labz v01z v02z| |x3|
        '
        ' x1=t  = det(Ai)/det(A)
        ' x2=tb = det(Aj)/det(A)
        ' x3=tc = det(Ak)/det(A)

        m(0, 0) = -lab(0)
        m(1, 0) = -lab(1)
        m(2, 0) = -lab(2)


        m(0, 1) = meshTriangles(id).Point2.X - meshTriangles(id).Point1.X
        m(1, 1) = meshTriangles(id).Point2.Y - meshTriangles(id).Point1.Y
        m(2, 1) = meshTriangles(id).Point2.Z - meshTriangles(id).Point1.Z

        m(0, 2) = meshTriangles(id).Point3.X - meshTriangles(id).Point1.X
        m(1, 2) = meshTriangles(id).Point3.Y - meshTriangles(id).Point1.Y
        m(2, 2) = meshTriangles(id).Point3.Z - meshTriangles(id).Point1.Z


        ' A zero determinant (line parallel to the face, or a degenerate face) sets x to NaN,
        ' so no range test on it passes.
        If CDbl(VectorMath.det3x3(m)) <> 0 Then
            ReDim e(2)
            e(0) = la(0) - meshTriangles(id).Point1.X
            e(1) = la(1) - meshTriangles(id).Point1.Y
            e(2) = la(2) - meshTriangles(id).Point1.Z
            x = VectorMath.solve3x3(m, e)
        Else
            x = New Double() {Double.NaN, Double.NaN, Double.NaN}
        End If

    End Sub


    ''' <summary>
    ''' ztop and zbot are set only when exactly two distinct elevations are found. Points outside
    ''' the plan bounds, and counts of 0, 1 or more than 2, leave the caller's values as they were.
    ''' </summary>
    Public Overridable Sub getTopBottomForXY(ByRef x As Double, ByRef y As Double, ByRef ztop As Double, ByRef zbot As Double)

        If Not (x < xmin Or x > xmax) Then
            If Not (y < ymin Or y > ymax) Then
                ' runs much faster here if we just look for overlaps from min and max values. Or double the search algorithim to reduce the search space.


                Dim ztopzbot As New List(Of Double)
                With ztopzbot

                    For i = 0 To meshTriangles.Count - 1 'at this point in time i do not reolve the ambiguity problem_i just assume that each point found is part of the zones
                        If meshTriangles(i).withinTriangleHor(x, y) Then
                            ' only the first point is tested so this should be relatively fast
                            Dim z As Double = meshTriangles(i).getZfromXY(x, y)

                            Dim test As Boolean = True
                            For j = 0 To .Count - 1
                                ' A point on a shared edge gives the same z from both faces, and
                                ' this check drops the repeat.
                                If Math.Abs(.Item(j) - z) < Me.tolEle Then
                                    ' it is equal and it already exists so don't add (if the distance is less than 1mm then omit it.)
                                    test = False

                                End If
                            Next

                            If test = True Then
                                .Add(z)
                            End If

                        End If
                    Next

                    If ztopzbot.Count = 2 Then
                        ' For example, hits at 12.0 and 4.5 give ztop 12.0 and zbot 4.5.
                        ztop = Math.Max(.Item(0), .Item(1))
                        zbot = Math.Min(.Item(0), .Item(1))


                        'both cannot be null, or will not be true because of the if statement declared before which evaluates if the xp and yp is withing the triangle.
                    ElseIf .Count = 0 Or .Count = 1 Then
                        ' ztop and zbot maintain initial values 

                    End If
                End With
            End If
        End If

    End Sub


    Public graphics3D As GraphicsObjectInt
    ''' <summary>
    ''' Vertices are not shared. Each triangle gets its own three vertices so all three carry the
    ''' face normal and shading stays flat. For example, 2 triangles give 18 floats, 6 indices and
    ''' 12 wire indices. Zero triangles give empty arrays.
    ''' </summary>
    Public Overridable Sub updateGraphics(ByRef color As Color)
        Dim newGraphics As New GraphicsObjectInt

        Dim numbTriangles As Integer
        numbTriangles = meshTriangles.Count
        ReDim newGraphics.vertices(9 * numbTriangles - 1)
        ReDim newGraphics.normals(9 * numbTriangles - 1)
        ReDim newGraphics.colors(9 * numbTriangles - 1)
        ReDim newGraphics.indices(3 * numbTriangles - 1)

        Dim k = 0
        For i = 0 To meshTriangles.Count - 1

            newGraphics.vertices(9 * k) = meshTriangles(i).Point1.X
            newGraphics.vertices(9 * k + 1) = meshTriangles(i).Point1.Y
            newGraphics.vertices(9 * k + 2) = meshTriangles(i).Point1.Z
            newGraphics.vertices(9 * k + 3) = meshTriangles(i).Point2.X
            newGraphics.vertices(9 * k + 4) = meshTriangles(i).Point2.Y
            newGraphics.vertices(9 * k + 5) = meshTriangles(i).Point2.Z
            newGraphics.vertices(9 * k + 6) = meshTriangles(i).Point3.X
            newGraphics.vertices(9 * k + 7) = meshTriangles(i).Point3.Y
            newGraphics.vertices(9 * k + 8) = meshTriangles(i).Point3.Z
            Dim normalX, normalY, normalZ As Single
            meshTriangles(i).normal(normalX, normalY, normalZ)

            newGraphics.normals(9 * k) = normalX
            newGraphics.normals(9 * k + 1) = normalY
            newGraphics.normals(9 * k + 2) = normalZ

            newGraphics.normals(9 * k + 3) = normalX
            newGraphics.normals(9 * k + 4) = normalY
            newGraphics.normals(9 * k + 5) = normalZ
            newGraphics.normals(9 * k + 6) = normalX
            newGraphics.normals(9 * k + 7) = normalY
            newGraphics.normals(9 * k + 8) = normalZ

            ' Color bytes are scaled from 0..255 to 0..1.
            newGraphics.colors(9 * k) = color.R / 255
            newGraphics.colors(9 * k + 1) = color.G / 255
            newGraphics.colors(9 * k + 2) = color.B / 255

            newGraphics.colors(9 * k + 3) = color.R / 255
            newGraphics.colors(9 * k + 4) = color.G / 255
            newGraphics.colors(9 * k + 5) = color.B / 255

            newGraphics.colors(9 * k + 6) = color.R / 255
            newGraphics.colors(9 * k + 7) = color.G / 255
            newGraphics.colors(9 * k + 8) = color.B / 255

            newGraphics.indices(3 * k) = 3 * k : newGraphics.indices(3 * k + 1) = 3 * k + 1 : newGraphics.indices(3 * k + 2) = 3 * k + 2

            k = k + 1
        Next
        ' The wire buffer uses the same array as the solid vertices.
        newGraphics.Wirevertices = newGraphics.vertices
        ReDim newGraphics.Wirecolors(9 * numbTriangles - 1)
        ReDim newGraphics.Wireindices(6 * numbTriangles - 1)

        k = 0
        For i = 0 To meshTriangles.Count - 1
            ' Three segments per triangle (0-1, 1-2, 2-0), two indices each.
            newGraphics.Wireindices(6 * k) = 3 * k : newGraphics.Wireindices(6 * k + 1) = 3 * k + 1 : newGraphics.Wireindices(6 * k + 2) = 3 * k + 1
            newGraphics.Wireindices(6 * k + 3) = 3 * k + 2 : newGraphics.Wireindices(6 * k + 4) = 3 * k + 2 : newGraphics.Wireindices(6 * k + 5) = 3 * k
            k = k + 1

        Next
        Me.graphics3D = newGraphics
    End Sub
    Public Overridable Sub renderGraphics()
        ' Needs updateGraphics first, because graphics3D stays Nothing until then.
        graphics3D.renderingStyle = 1
        graphics3D.drawGraphicsOpacity(BinaryResources.GetDouble(17))

    End Sub

End Class
