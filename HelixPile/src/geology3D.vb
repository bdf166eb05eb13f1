''' <summary>
''' Builds terrain surfaces for soil layers from scattered (x, y, z) samples, turning them into
''' triangle meshes and optional bicubic patches that can be queried for elevation and drawn.
''' TriangleMeshGEO3D sends the rectangle corners and sample plan positions to Gmsh at the marker
''' elevation ElevationBase and reads back the triangles. It then assigns real z values, first by
''' exact match to samples, then by nearest sample or nearest fully known triangle plane. layerGEO3D
''' holds one layer's samples, runs those steps in a fixed order, optionally fits 4×4-sample bicubic
''' patches over the base mesh, and packs triangles into vertex, normal, colour and index arrays for
''' rendering.
''' </summary>
Public Class TriangleMeshGEO3D
    Public Triangles As New List(Of surfaceTriangle)
    ''' <summary>
    ''' Marker elevation: every mesh node is created at this z, and any z still exactly equal to it
    ''' is treated as not yet assigned by the methods below.
    ''' </summary>
    Dim ElevationBase As Integer = 322213
    ''' <summary>
    ''' Gives every vertex the elevation zel while keeping plan positions, and builds new points so
    ''' this mesh is not changed.
    ''' </summary>
    Public Function singleElevationCopy(ByRef zel As Double) As TriangleMeshGEO3D
        Dim newTMGEO As New TriangleMeshGEO3D
        For Each ll In Triangles
            newTMGEO.Triangles.Add(New surfaceTriangle(0, New surfacePoint(0, ll.Point1.x, ll.Point1.y, zel), New surfacePoint(0, ll.Point2.x, ll.Point2.y, zel), New surfacePoint(0, ll.Point3.x, ll.Point3.y, zel)))
        Next
        Return newTMGEO
    End Function
    ''' <summary>
    ''' Rebuilds each triangle from its own point objects, so whatever the surfaceTriangle
    ''' constructor derives from them is recomputed after z values were edited in place.
    ''' </summary>
    Sub ResetPlaneCoordinates()
        For ll As Integer = 0 To Triangles.Count - 1
            Triangles(ll) = New surfaceTriangle(0, Triangles(ll).Point1, Triangles(ll).Point2, Triangles(ll).Point3)
        Next
    End Sub
    ''' <summary>
    ''' Output file path is UnitConversions.ErrorMessage with "GEO3Dmesh.msh" appended; outMesh,
    ''' rungmsh2D and ReadMesh must run in that order on the same path.
    ''' </summary>
    Friend Sub TriangleMeshCreation(ByRef lsoil As Double, ByRef x As List(Of Double), ByRef y As List(Of Double), ByRef Xmin As Double, ByRef Xmax As Double, ByRef Ymin As Double, ByRef Ymax As Double)
        Triangles.Clear()
        Dim tringen As New Gmsh3D
        tringen.IgnoreBox = True
        tringen.lsoil = lsoil
        Dim ELBASE_2 As Double = ElevationBase
        ' The bounding rectangle is added at the marker elevation, so boundary nodes start
        ' unassigned too.
        tringen.addplanarSurfaceMultiPoints({Xmin, Xmax, Xmax, Xmin}, {Ymin, Ymin, Ymax, Ymax}, {ELBASE_2, ELBASE_2, ELBASE_2, ELBASE_2})
        'first add all points
        For mm As Integer = 0 To x.Count - 1
            ' Sample points become mesh nodes at ELBASE_2, not at their real z, so the fill steps
            ' can detect them by the marker value.
            tringen.addgetPoint(x(mm), y(mm), ELBASE_2)
        Next
        tringen.useDelaunay = True
        tringen.AllPointsInSurfaces = True
        tringen.outMesh(UnitConversions.ErrorMessage & "GEO3Dmesh.msh")
        tringen.rungmsh2D(UnitConversions.ErrorMessage)
        tringen.ReadMesh(UnitConversions.ErrorMessage)
        ' Each element gets three new surfacePoints, so a node shared by several triangles is a
        ' separate object in each, and later z updates must visit every triangle.
        For mm As Integer = 0 To tringen.TriangleLinearElements.Count - 1
            Dim ppp1 As New surfacePoint(0, tringen.TriangleLinearElements(mm).Node1.x, tringen.TriangleLinearElements(mm).Node1.y, tringen.TriangleLinearElements(mm).Node1.z)
            Dim ppp2 As New surfacePoint(0, tringen.TriangleLinearElements(mm).Node2.x, tringen.TriangleLinearElements(mm).Node2.y, tringen.TriangleLinearElements(mm).Node2.z)
            Dim ppp3 As New surfacePoint(0, tringen.TriangleLinearElements(mm).Node3.x, tringen.TriangleLinearElements(mm).Node3.y, tringen.TriangleLinearElements(mm).Node3.z)
            Triangles.Add(New surfaceTriangle(0, ppp1, ppp2, ppp3))
        Next


    End Sub
    ''' <summary>
    ''' Matches vertices to samples by exact Double equality of x and y. Only vertices still at the
    ''' marker are overwritten, so with duplicate sample positions the first sample in list order
    ''' wins. Cost grows with triangles times samples.
    ''' </summary>
    Friend Sub ImposeKnownPoints(ByRef x As List(Of Double), ByRef y As List(Of Double), ByRef ztop As List(Of Double))
        For mm As Integer = 0 To Triangles.Count - 1
            For nn As Integer = 0 To x.Count - 1
                If x(nn) = Triangles(mm).Point1.x And y(nn) = Triangles(mm).Point1.y And Triangles(mm).Point1.z = ElevationBase Then
                    Triangles(mm).Point1.z = ztop(nn)
                End If
                If x(nn) = Triangles(mm).Point2.x And y(nn) = Triangles(mm).Point2.y And Triangles(mm).Point2.z = ElevationBase Then
                    Triangles(mm).Point2.z = ztop(nn)
                End If
                If x(nn) = Triangles(mm).Point3.x And y(nn) = Triangles(mm).Point3.y And Triangles(mm).Point3.z = ElevationBase Then
                    Triangles(mm).Point3.z = ztop(nn)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Sets every vertex still at the marker to the z of the closest sample in plan. The sample
    ''' lists must be non-empty, or index -1 is read.
    ''' </summary>
    Friend Sub NearestNeighborExtrapolation(ByRef x As List(Of Double), ByRef y As List(Of Double), ByRef ztop As List(Of Double))
        For mm As Integer = 0 To Triangles.Count - 1
            If Triangles(mm).Point1.z = ElevationBase Then
                Dim val1() As Integer = GetClosestVals(Triangles(mm).Point1, x, y, ztop)
                Triangles(mm).Point1.z = ztop(val1(0))
            End If
            If Triangles(mm).Point2.z = ElevationBase Then
                Dim val2() As Integer = GetClosestVals(Triangles(mm).Point2, x, y, ztop)
                Triangles(mm).Point2.z = ztop(val2(0))
            End If
            If Triangles(mm).Point3.z = ElevationBase Then
                Dim val3() As Integer = GetClosestVals(Triangles(mm).Point3, x, y, ztop)
                Triangles(mm).Point3.z = ztop(val3(0))
            End If

        Next
    End Sub
    ''' <summary>
    ''' Returns the indices of the nearest (element 0) and second-nearest (element 1) samples by
    ''' plan distance, with 999 serving as the "not yet set" value. Example, distances 5, 2, 3:
    ''' first gives nearest 0; second moves 0 to second and sets nearest 1; third beats the second
    ''' only, giving {1, 2}.
    ''' </summary>
    Function GetClosestVals(ByVal Point As surfacePoint, ByRef x As List(Of Double), ByRef y As List(Of Double), ByRef ztop As List(Of Double))
        Dim mind As Double = 999
        Dim secmind As Double = 999
        Dim returnedIndex(2) As Integer
        returnedIndex(0) = -1
        returnedIndex(1) = -1
        For mm As Integer = 0 To x.Count - 1
            ' The "mind = 999" test forces the first sample to be accepted even when it lies
            ' farther than 999 away.
            If Math.Sqrt((x(mm) - Point.x) * (x(mm) - Point.x) + (y(mm) - Point.y) * (y(mm) - Point.y)) < mind Or mind = 999 Then
                secmind = mind
                returnedIndex(1) = returnedIndex(0)
                mind = Math.Sqrt((x(mm) - Point.x) * (x(mm) - Point.x) + (y(mm) - Point.y) * (y(mm) - Point.y))
                returnedIndex(0) = mm
            ElseIf Math.Sqrt((x(mm) - Point.x) * (x(mm) - Point.x) + (y(mm) - Point.y) * (y(mm) - Point.y)) < secmind Or secmind = 999 Then
                secmind = Math.Sqrt((x(mm) - Point.x) * (x(mm) - Point.x) + (y(mm) - Point.y) * (y(mm) - Point.y))
                returnedIndex(1) = mm
            End If
        Next
        Return returnedIndex
    End Function
    ''' <summary>
    ''' Fills unassigned vertices from the plane of the closest triangle whose three vertices are
    ''' all known. The caller must call ResetPlaneCoordinates first so those planes reflect the
    ''' imposed z values.
    ''' </summary>
    Friend Sub LinearExtrapolation(ByRef x As List(Of Double), ByRef y As List(Of Double), ByRef ztop As List(Of Double))
        Dim areinconvex(Triangles.Count - 1) As Boolean
        For mm As Integer = 0 To Triangles.Count - 1
            ' CInt(True) is -1 and CInt(False) is 0, so this tests that no vertex is at the
            ' marker.
            If CInt(Triangles(mm).Point1.z = ElevationBase) = 0 And CInt(Triangles(mm).Point2.z = ElevationBase) = 0 And CInt(Triangles(mm).Point3.z = ElevationBase) = 0 Then
                areinconvex(mm) = True
            Else
                areinconvex(mm) = False
            End If
        Next
        ' Eligibility is fixed before this pass, so vertices filled here never make further
        ' triangles eligible; a vertex with no eligible triangle keeps the marker value.
        For mm As Integer = 0 To Triangles.Count - 1
            If Triangles(mm).Point1.z = ElevationBase Then
                Dim indclo As Integer = GetClosestTriangle(areinconvex, Triangles(mm).Point1)
                If indclo > -1 Then
                    Triangles(mm).Point1.z = Triangles(indclo).plane.getZ(Triangles(mm).Point1.x, Triangles(mm).Point1.y)
                End If
            End If
            If Triangles(mm).Point2.z = ElevationBase Then
                Dim indclo As Integer = GetClosestTriangle(areinconvex, Triangles(mm).Point2)
                If indclo > -1 Then
                    Triangles(mm).Point2.z = Triangles(indclo).plane.getZ(Triangles(mm).Point2.x, Triangles(mm).Point2.y)
                End If

            End If
            If Triangles(mm).Point3.z = ElevationBase Then
                Dim indclo As Integer = GetClosestTriangle(areinconvex, Triangles(mm).Point3)
                If indclo > -1 Then
                    Triangles(mm).Point3.z = Triangles(indclo).plane.getZ(Triangles(mm).Point3.x, Triangles(mm).Point3.y)
                End If

            End If

        Next
    End Sub
    ''' <summary>
    ''' Compares plan distance to triangle centroids; triangles 1000000 or more away are never
    ''' picked, and -1 means none qualified.
    ''' </summary>
    Function GetClosestTriangle(ByRef AreInConvex() As Boolean, ByRef Point As surfacePoint)
        Dim mind As Double = 1000000
        Dim returnedIndex As Integer = -1
        For mm As Integer = 0 To Triangles.Count - 1
            If AreInConvex(mm) Then
                Dim dist As Double = Math.Sqrt((Point.x - Triangles(mm).CentroidX) ^ 2 + (Point.y - Triangles(mm).CentroidY) ^ 2)
                If dist < mind Then
                    mind = dist
                    returnedIndex = mm
                End If
            End If
        Next
        Return returnedIndex
    End Function
    ''' <summary>
    ''' Returns z from the first triangle containing (x, y) in plan, so a point on a shared edge
    ''' uses whichever triangle comes first. Outside the mesh it shows a message box and returns 0.
    ''' </summary>
    Public Function getZ(ByRef x As Double, ByRef y As Double) As Double
        For mm As Integer = 0 To Triangles.Count - 1
            If Triangles(mm).withinTriangleHor(x, y) Then
                Return Triangles(mm).getZfromXY(x, y)
            End If
        Next
        MsgBox("get z failed")
        Return 0
    End Function
End Class
''' <summary>
''' Holds one soil layer's sample points in parallel lists x, y and ztop, which AddTopPoint keeps
''' the same length.
''' </summary>
Public Class layerGEO3D
    Public Soilindex As Double
    Public x, y As New List(Of Double)
    Public ztop As New List(Of Double)
    Public Ztop_mean As Double
    Public TriangleBasicMesh As TriangleMeshGEO3D
    Public TriangleSmoothedMesh As TriangleMeshGEO3D
    Public VolTriangles As New List(Of surfaceTriangle)

    Sub New(ByRef index As Integer)
        Soilindex = index
    End Sub
    Public Sub AddTopPoint(ByRef xp As Double, ByRef yp As Double, ByRef zp As Double)
        x.Add(xp)
        y.Add(yp)
        ztop.Add(zp)
    End Sub
    Sub calcZmean()
        Ztop_mean = 0.0
        For nn As Integer = 0 To ztop.Count - 1
            Ztop_mean += ztop(nn)
        Next
        ' With no samples this is 0/0 in Double, giving NaN.
        Ztop_mean /= ztop.Count()
    End Sub
    ''' <summary>
    ''' Nearest-sample version: mesh, exact matches, then nearest-sample fill, then a rebuild so
    ''' triangles reflect the final z values.
    ''' </summary>
    Public Sub CreateTriangleBasis_NNextrap(ByRef Xmin As Double, ByRef Xmax As Double, ByRef Ymin As Double, ByRef Ymax As Double)
        TriangleBasicMesh = New TriangleMeshGEO3D
        TriangleBasicMesh.TriangleMeshCreation(10000, x, y, Xmin, Xmax, Ymin, Ymax)
        TriangleBasicMesh.ImposeKnownPoints(x, y, ztop)
        TriangleBasicMesh.NearestNeighborExtrapolation(x, y, ztop)
        TriangleBasicMesh.ResetPlaneCoordinates()


    End Sub
    Public Sub CreateTriangleBasis_LinearExtrap(ByRef Xmin As Double, ByRef Xmax As Double, ByRef Ymin As Double, ByRef Ymax As Double)
        TriangleBasicMesh = New TriangleMeshGEO3D
        TriangleBasicMesh.TriangleMeshCreation(10000, x, y, Xmin, Xmax, Ymin, Ymax)
        TriangleBasicMesh.ImposeKnownPoints(x, y, ztop)
        ' Needed before LinearExtrapolation, which reads the planes of triangles completed by
        ' ImposeKnownPoints.
        TriangleBasicMesh.ResetPlaneCoordinates()
        TriangleBasicMesh.LinearExtrapolation(x, y, ztop)
        TriangleBasicMesh.ResetPlaneCoordinates()
    End Sub

    ''' <summary>
    ''' TriangleSmoothedMesh is read before the bicubic choice, so it must be set even when
    ''' usebicubic is True.
    ''' </summary>
    Public Overridable Sub updateGraphics(ByRef color As Color,ByRef usebicubic As Boolean)
        Dim newGraphics = New GraphicsObjectInt()
        Dim triangles = TriangleSmoothedMesh.Triangles
        If usebicubic Then triangles=Cubicmesh.Triangles 
        Dim numTriangles As Integer = triangles.Count
        ' Upper bound 9n-1 gives 9n floats, three coordinates for each of three vertices; with n =
        ' 0 the bound is -1 and the array is empty.
        newGraphics.vertices = New Single((9*numTriangles - 1) + 0){}
        newGraphics.normals = New Single((9*numTriangles - 1) + 0){}
        newGraphics.colors = New Single((9*numTriangles - 1) + 0){}
        newGraphics.indices = New Integer((3*numTriangles - 1) + 0){}
        Dim counter As Integer = 0
        For iii As Integer = 0 To triangles.Count - 1
            ' Multiply by 9 to get the base memory address for the vertex.
            newGraphics.vertices(9*counter) = CSng(triangles(iii).Point1.x)
            newGraphics.vertices(9*counter + 1) = CSng(triangles(iii).Point1.y)
            newGraphics.vertices(9*counter + 2) = CSng(triangles(iii).Point1.z)
            newGraphics.vertices(9*counter + 3) = CSng(triangles(iii).Point2.x)
            newGraphics.vertices(9*counter + 4) = CSng(triangles(iii).Point2.y)
            newGraphics.vertices(9*counter + 5) = CSng(triangles(iii).Point2.z)
            newGraphics.vertices(9*counter + 6) = CSng(triangles(iii).Point3.x)
            newGraphics.vertices(9*counter + 7) = CSng(triangles(iii).Point3.y)
            newGraphics.vertices(9*counter + 8) = CSng(triangles(iii).Point3.z)
            Dim tmpx As Single,tmpy As Single,tmpz As Single
            triangles(iii).normal(tmpx, tmpy, tmpz)
            ' The same face normal is stored for all three vertices, so shading is flat per
            ' triangle.
            newGraphics.normals(9*counter) = tmpx
            newGraphics.normals(9*counter + 1) = tmpy
            newGraphics.normals(9*counter + 2) = tmpz
            newGraphics.normals(9*counter + 3) = tmpx
            newGraphics.normals(9*counter + 4) = tmpy
            newGraphics.normals(9*counter + 5) = tmpz
            newGraphics.normals(9*counter + 6) = tmpx
            newGraphics.normals(9*counter + 7) = tmpy
            newGraphics.normals(9*counter + 8) = tmpz
            ' Colour bytes are scaled to 0–1; e.g. R = 51 gives 0.2.
            newGraphics.colors(9*counter) = CSng(color.R/255)
            newGraphics.colors(9*counter + 1) = CSng(color.G/255)
            newGraphics.colors(9*counter + 2) = CSng(color.B/255)
            newGraphics.colors(9*counter + 3) = CSng(color.R/255)
            newGraphics.colors(9*counter + 4) = CSng(color.G/255)
            newGraphics.colors(9*counter + 5) = CSng(color.B/255)
            newGraphics.colors(9*counter + 6) = CSng(color.R/255)
            newGraphics.colors(9*counter + 7) = CSng(color.G/255)
            newGraphics.colors(9*counter + 8) = CSng(color.B/255)
            ' Multiply by 3 to get the base memory address for the face.
            ' Don't need to assign color since same as vertex.
            newGraphics.indices(3*counter) = 3*counter
            newGraphics.indices(3*counter + 1) = 3*counter + 1
            newGraphics.indices(3*counter + 2) = 3*counter + 2
            counter+=1
        Next
        ' The wire buffer refers to the same vertex array instead of a copy.
        newGraphics.Wirevertices = newGraphics.vertices
        ' Left at Single's default 0 for every channel.
        newGraphics.Wirecolors = New Single((9*numTriangles - 1) + 0){}
        newGraphics.Wireindices = New Integer((6*numTriangles - 1) + 0){}
        counter = 0
        For iii As Integer = 0 To triangles.Count - 1
            ' Each triangle becomes three line segments, (0,1), (1,2) and (2,0), hence six indices
            ' per triangle.
            newGraphics.Wireindices(6*counter) = 3*counter
            newGraphics.Wireindices(6*counter + 1) = 3*counter + 1

            newGraphics.Wireindices(6*counter + 2) = 3*counter + 1
            newGraphics.Wireindices(6*counter + 3) = 3*counter + 2
            newGraphics.Wireindices(6*counter + 4) = 3*counter + 2
            newGraphics.Wireindices(6*counter + 5) = 3*counter

            counter+=1
        next
        graphics3D = newGraphics
    End Sub
    Public overridable Sub renderGraphics()
        ' Nothing is drawn until updateGraphics has set graphics3D.
        If isnothing(graphics3D)=false Then
            Const renderingStyle = 1 ' 1 solid 0 transparent
            graphics3D.renderingStyle = renderingStyle
            graphics3D.drawWire()
            graphics3D.drawGraphicsLight()
        End If
    End Sub
    ''' <summary>
    ''' Returns z from the first patch whose IsInRec accepts (x, y), or 0.0 when none does.
    ''' </summary>
    Public Function getCubicZ(ByRef x As Double, ByRef y As Double) As Double
        For mm As Integer = 0 To CubicInterpolationPlains.Count - 1
            If CubicInterpolationPlains(mm).IsInRec(x, y) Then
                Return CubicInterpolationPlains(mm).Get_Z_for_XY(x, y)
            End If
        Next
        Return 0.0
    End Function

    Public CubicInterpolationPlains As New List(Of BycubicInterp_Rec)
    ''' <summary>
    ''' Splits the rectangle into NumberOfPlains × NumberOfPlains cells and fits one bicubic patch
    ''' per cell from 16 samples of TriangleBasicMesh, which must exist and cover every sample. New
    ''' patches are appended, so repeated calls accumulate.
    ''' </summary>
    Sub CreateCubicPlains(ByRef Xmin As Double, ByRef Xmax As Double, ByRef Ymin As Double, ByRef Ymax As Double, ByRef NumberOfPlains As Integer)
        Dim subwidth As Double = (Xmax - Xmin) / (NumberOfPlains)
        Dim sublength As Double = (Ymax - Ymin) / (NumberOfPlains)
        For iii As Integer = 0 To NumberOfPlains - 1
            For jjj As Integer = 0 To NumberOfPlains - 1
                Dim pts As New List(Of surfacePoint)
                For mm As Integer = 0 To 3
                    For nn As Integer = 0 To 3
                        ' mm/4 runs 0 to 3/4, so samples never reach the cell's far edge; e.g.
                        ' Xmin 0, Xmax 100, two cells: cell 1 samples x = 50, 62.5, 75, 87.5.
                        Dim Xcurr = Xmin + subwidth*iii + subwidth*mm/4
                        Dim Ycurr = Ymin + sublength*jjj + sublength*nn/4
                        Dim surfaceZ = TriangleBasicMesh.getZ(Xcurr, Ycurr)
                        Dim tmpp As New surfacePoint(0, Xcurr, Ycurr, surfaceZ)
                        ' Points are added with x as the outer loop and y as the inner one.
                        pts.Add(tmpp)
                    Next
                Next
                Dim CuBi As New BycubicInterp_Rec(pts)
                CubicInterpolationPlains.Add(CuBi)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns the first non-Nothing value from the patches, calling Get_Z_for_XY twice for that
    ''' patch, and Nothing when no patch gives one.
    ''' </summary>
    Function get_z(ByRef x As Double, ByRef y As Double)
        For Each interpPlane In CubicInterpolationPlains
            If Not interpPlane.Get_Z_for_XY(x, y) Is Nothing Then
                Return CDbl(interpPlane.Get_Z_for_XY(x, y))
            End If
        Next
        Return Nothing
    End Function
    Public CubicMesh As New TriangleMeshGEO3D
    ''' <summary>
    ''' Appends each patch's GenTriangles in patch order to CubicMesh without clearing it first.
    ''' </summary>
    Sub CreateCubicTriangles()
        For Each interpPlane In CubicInterpolationPlains
            For nn As Integer = 0 To interpPlane.GenTriangles.Count - 1
                CubicMesh.Triangles.Add(interpPlane.GenTriangles(nn))
            Next
        Next
    End Sub
    ''' <summary>
    ''' Written by updateGraphics and drawn by renderGraphics.
    ''' </summary>
    Public graphics3D As GraphicsObjectInt
End Class
