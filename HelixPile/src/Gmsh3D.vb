Public Class Gmsh3D

    ''' <summary>
    ''' if True a coarse uniform soil mesh size is used and the mesh size fields are not written
    ''' </summary>
    ''' <remarks></remarks>
    Public SuperCoarseMesh As Boolean = False

    ''' <summary>
    ''' if False it makes a box in all the model where mesh size is lsoil
    ''' </summary>
    ''' <remarks></remarks>
    Public IgnoreBox As Boolean = False

    ''' <summary>
    ''' if True the meshing algorithm ([gmsh/mesh/2dAlgorithm]; default 5 (see Gmsh help for details))
    ''' is set to delautay’s
    ''' </summary>
    ''' <remarks></remarks>
    Public useDelaunay As Boolean = False

    ''' <summary>
    ''' It is highly experimental. It forces Gmsh to mesh all points
    ''' used to define the curves in the surfaces.
    ''' </summary>
    ''' <remarks></remarks>
    Public AllPointsInSurfaces As Boolean = False

    ''' <summary>
    ''' If False it writes additional characteristic length settings for the 3D model
    ''' </summary>
    ''' <remarks></remarks>
    Public LimitToSurfaceOnVolumes As Boolean = False
    ''' <summary>
    ''' tolerance (decimal digits) for 3D geometry definition
    ''' </summary>
    ''' <remarks></remarks>
    Public tolLength As Integer = 4
    ''' <summary>
    ''' Gmsh element order
    ''' </summary>
    ''' <remarks></remarks>
    Public meshorder As Integer = 1

    Public points As New List(Of MeshNode3D)
    Public segments As New List(Of MeshSegment3D)
    Public Surfaces As New List(Of MeshSurface3D)
    Public nodes As New List(Of FEnode3D)
    Public TriangleLinearElements As New List(Of FElinearTriangle3D)
    Public TetraLinearElements As New List(Of FElinearTetrahedral3D)
    Public TriangleQuadElements As New List(Of FEquadTriangle3D)
    Public TetraQuadElements As New List(Of FEquadTetrahedral3D)
    Public meshEdgeFields As New List(Of MeshFieldedge3D)
    Public meshFvalFields As New List(Of MeshFieldFval)
    Public meshBoxFields As New List(Of MeshFieldBox3D)
    Public Sub New()
    End Sub
    Friend Sub New(ByRef xi As Double, yi As Double, zi As Double,
                   xf As Double, yf As Double, zf As Double, ByRef regularSize As Double)
        Me.xi = xi
        Me.yi = yi
        Me.zi = zi
        Me.xf = xf
        Me.yf = yf
        Me.zf = zf
        Me.lsoil = regularSize
    End Sub
    Friend Sub New(ByRef xi As Double, yi As Double, zi As Double,
                   xf As Double, yf As Double, zf As Double, GlobalExportModel As CountryLookup.ProjectModel)
        Me.xi = xi
        Me.yi = yi
        Me.zi = zi
        Me.xf = xf
        Me.yf = yf
        Me.zf = zf
        If GlobalExportModel.ModelProperties.FE_UserdefinedMesh3D Then
            Me.lsoil = GlobalExportModel.ModelProperties.FE_soilmesh3D
        Else
            Me.lsoil = (Math.Sqrt((xi - xf) ^ 2 + (zi - zf) ^ 2 + (yi - yf) ^ 2) / 2 / GlobalExportModel.ModelProperties.Soilrefinement)
        End If
        Me.lsoil = Math.Min(Me.lsoil, Math.Abs(zi - zf) / 2)
        Me.lsoil = Math.Min(Me.lsoil, Math.Abs(xi - xf) / 2)
        Me.lsoil = Math.Min(Me.lsoil, Math.Abs(yi - yf) / 2)
        If SuperCoarseMesh Then
            Me.lsoil = 0.5
        End If
        If Me.lsoil = 0 Then
            Me.lsoil = 0.5
        End If
    End Sub

    ''' <summary>
    ''' The soil box of one design section's model: its soil mesh size is the section's own
    ''' (meshSoilFEM) where the user sets it, else as the project model's.
    ''' </summary>
    Friend Sub New(ByRef xi As Double, yi As Double, zi As Double,
                   xf As Double, yf As Double, zf As Double, DS As SummaryTableBuilder.DesignSection)
        Me.New(xi, yi, zi, xf, yf, zf, CountryLookup.Project3D)
        If DS.userMesh Then Me.lsoil = DS.meshSoilFEM
    End Sub

    Public xi As Double
    Public yi As Double
    Public zi As Double
    Public xf As Double
    Public yf As Double
    Public zf As Double
    Public lsoil As Double

    ''' <summary>
    ''' Add a node to this list and  check if the point is identical to others 
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="z"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function addgetPoint(x As Double, y As Double, z As Double) As Integer
        For pp = 0 To points.Count - 1
            If Math.Round(x, tolLength) = Math.Round(points(pp).x, tolLength) Then
                If Math.Round(y, tolLength) = Math.Round(points(pp).y, tolLength) Then
                    If Math.Round(z, tolLength) = Math.Round(points(pp).z, tolLength) Then
                        Return points(pp).id
                    End If
                End If
            End If
        Next
        points.Add(New MeshNode3D(points.Count, x, y, z))
        Return points(points.Count - 1).id
    End Function
    Public Function addgetPointInVolume(x As Double, y As Double, z As Double) As Integer
        For pp = 0 To points.Count - 1
            If Math.Round(x, tolLength) = Math.Round(points(pp).x, tolLength) Then
                If Math.Round(y, tolLength) = Math.Round(points(pp).y, tolLength) Then
                    If Math.Round(z, tolLength) = Math.Round(points(pp).z, tolLength) Then
                        Return points(pp).id
                    End If
                End If
            End If
        Next
        points.Add(New MeshNode3D(points.Count, x, y, z))
        points(points.Count - 1).addInVolume = True
        Return points(points.Count - 1).id
    End Function
    ''' <summary>
    ''' Collect and retrieve the correct segment number to be ready for Gmsh Assessment
    ''' </summary>
    ''' <param name="n1"></param>
    ''' <param name="n2"></param>
    ''' <param name="dir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function addgetsegment(ByRef n1 As MeshNode3D, ByRef n2 As MeshNode3D, ByRef dir As Integer) As Integer
        For pp = 0 To segments.Count - 1
            If segments(pp).type = 0 Then
                If segments(pp).n1.id = n1.id Then
                    If segments(pp).n2.id = n2.id Then
                        dir = 1
                        Return segments(pp).id
                    End If
                End If
                If segments(pp).n1.id = n2.id Then
                    If segments(pp).n2.id = n1.id Then
                        dir = -1
                        Return segments(pp).id
                    End If
                End If
            End If
        Next
        segments.Add(New MeshSegment3D(segments.Count, n1, n2))
        dir = 1
        Return segments(segments.Count - 1).id
    End Function
    ''' <summary>
    ''' add a circular arc of 3 points: n1, n2 and n3. n3 is the center of rotation.
    ''' </summary>
    ''' <param name="n1"></param>
    ''' <param name="n2"></param>
    ''' <param name="n3"></param>
    ''' <param name="dir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function addgetarcsegment(ByRef n1 As MeshNode3D, ByRef n2 As MeshNode3D, ByRef n3 As MeshNode3D, ByRef dir As Integer) As Integer
        For pp = 0 To segments.Count - 1
            If segments(pp).type = 1 Then
                If segments(pp).n3.id = n3.id Then
                    If segments(pp).n1.id = n1.id Then
                        If segments(pp).n2.id = n2.id Then
                            dir = 1
                            Return segments(pp).id
                        End If
                    End If
                    If segments(pp).n1.id = n2.id Then
                        If segments(pp).n2.id = n1.id Then
                            dir = -1
                            Return segments(pp).id
                        End If
                    End If
                End If
            End If
        Next
        segments.Add(New MeshSegment3D(segments.Count, n1, n2, n3))
        dir = 1
        Return segments(segments.Count - 1).id
    End Function

    ''' <summary>
    ''' add a plnar surface from 4 point of cartesian objects
    ''' </summary>
    ''' <param name="surfquad"></param>
    ''' <remarks></remarks>
    Public Sub addplanarsurface(ByRef surfquad As surfaceQuad)
        Dim x1 As Double = surfquad.Point1.x
        Dim y1 As Double = surfquad.Point1.y
        Dim z1 As Double = surfquad.Point1.z
        Dim x2 As Double = surfquad.Point2.x
        Dim y2 As Double = surfquad.Point2.y
        Dim z2 As Double = surfquad.Point2.z
        Dim x3 As Double = surfquad.Point3.x
        Dim y3 As Double = surfquad.Point3.y
        Dim z3 As Double = surfquad.Point3.z
        Dim x4 As Double = surfquad.Point4.x
        Dim y4 As Double = surfquad.Point4.y
        Dim z4 As Double = surfquad.Point4.z
        addplanarsurface(x1, y1, z1, x2, y2, z2, x3, y3, z3, x4, y4, z4)
    End Sub
    ''' <summary>
    ''' add a surface from 4 points in x,y,z coordinates to the GMSH model
    ''' </summary>
    ''' <param name="x1"></param>
    ''' <param name="y1"></param>
    ''' <param name="z1"></param>
    ''' <param name="x2"></param>
    ''' <param name="y2"></param>
    ''' <param name="z2"></param>
    ''' <param name="x3"></param>
    ''' <param name="y3"></param>
    ''' <param name="z3"></param>
    ''' <param name="x4"></param>
    ''' <param name="y4"></param>
    ''' <param name="z4"></param>
    ''' <remarks></remarks>
    Public Sub addplanarsurface(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double,
                                ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double,
                                ByRef x3 As Double, ByRef y3 As Double, ByRef z3 As Double,
                                ByRef x4 As Double, ByRef y4 As Double, ByRef z4 As Double)

        Dim pointIndex1 As Integer = addgetPoint(x1, y1, z1)
        Dim pointIndex2 As Integer = addgetPoint(x2, y2, z2)
        Dim pointIndex3 As Integer = addgetPoint(x3, y3, z3)
        Dim pointIndex4 As Integer = addgetPoint(x4, y4, z4)

        Dim s1 As Integer 'number of segment 1
        Dim t1 As Integer 'indicating  direction 
        Dim s2, t2, s3, t3, s4, t4 As Integer

        s1 = addgetsegment(points(pointIndex1), points(pointIndex2), t1)

        s2 = addgetsegment(points(pointIndex2), points(pointIndex3), t2)

        s3 = addgetsegment(points(pointIndex3), points(pointIndex4), t3)

        s4 = addgetsegment(points(pointIndex4), points(pointIndex1), t4)

        Surfaces.Add(New MeshSurface3D(Surfaces.Count, New List(Of MeshSegment3D) From {segments(s1), segments(s2), segments(s3), segments(s4)}, 0))
        Surfaces(Surfaces.Count - 1).dir = New List(Of Integer) From {t1, t2, t3, t4}
    End Sub
    ''' <summary>
    ''' Add a planar surface with multiple background points created from CadImport
    ''' </summary>
    ''' <param name="x">double array x</param>
    ''' <param name="y">double array y </param>
    ''' <param name="z">double array z </param>
    ''' <remarks></remarks>
    Public Sub addplanarSurfaceMultiPoints(ByRef x() As Double, ByRef y() As Double, ByRef z() As Double)
        Dim n(x.GetUpperBound(0)) As Integer
        For cpin = 0 To x.GetUpperBound(0) 'define all points (replicas are checked by addgetPoint)
            n(cpin) = addgetPoint(x(cpin), y(cpin), z(cpin))
        Next
        Dim s(x.GetUpperBound(0)) As Integer
        Dim t(x.GetUpperBound(0)) As Integer

        For ctp = 0 To x.GetUpperBound(0) - 1 'define the n-1 segments of the polyline
            t(ctp) = addgetsegment(points(n(ctp)), points(n(ctp + 1)), s(ctp))
        Next
        t(x.GetUpperBound(0)) = addgetsegment(points(n(x.GetUpperBound(0))), points(n(0)), s(x.GetUpperBound(0)))

        Dim sl As New List(Of MeshSegment3D)
        Dim dl As New List(Of Integer)
        For ctp = 0 To x.GetUpperBound(0)
            sl.Add(segments(t(ctp)))
            dl.Add(s(ctp))
        Next
        Surfaces.Add(New MeshSurface3D(Surfaces.Count, sl, 0))
        Surfaces(Surfaces.Count - 1).dir = dl
    End Sub
    Friend Sub addplanarSurfaceMultiPoints(ByRef INPN As List(Of SlabReinforcement.SlabPoint))
        Dim n(INPN.Count - 1) As Integer
        For cpin = 0 To INPN.Count - 1 'define all points (replicas are checked by addgetPoint)
            n(cpin) = addgetPoint(INPN.Item(cpin).X, INPN.Item(cpin).Y, INPN.Item(cpin).Z)
        Next
        Dim np As Integer = INPN.Count - 1
        Dim s(np) As Integer
        Dim t(np) As Integer

        For ctp = 0 To np - 1 'define the n-1 segments of the polyline
            t(ctp) = addgetsegment(points(n(ctp)), points(n(ctp + 1)), s(ctp))
        Next
        t(np) = addgetsegment(points(n(np)), points(n(0)), s(np))

        Dim sl As New List(Of MeshSegment3D)
        Dim dl As New List(Of Integer)
        For ctp = 0 To np
            sl.Add(segments(t(ctp)))
            dl.Add(s(ctp))
        Next
        Surfaces.Add(New MeshSurface3D(Surfaces.Count, sl, 0))
        Surfaces(Surfaces.Count - 1).dir = dl
    End Sub
    ''' <summary>
    ''' add a quad surface with the point at the lower left corner of the potted outside box 
    ''' </summary>
    ''' <param name="x11"></param>
    ''' <param name="x21"></param>
    ''' <param name="z1"></param>
    ''' <param name="z2"></param>
    ''' <param name="DZ"></param>
    ''' <param name="y1"></param>
    ''' <param name="ignoreXsegment"></param>
    ''' <remarks></remarks>
    Friend Sub AddPlanarSurfaceWithIntermediateBoxPoints(ByRef x11 As Double, ByRef x21 As Double, ByRef z1 As Double, ByRef z2 As Double, ByRef DZ As Double, ByRef y1 As Double,
                Optional ByVal ignoreXsegment As Boolean = True)
        Dim inpn As New List(Of SlabReinforcement.SlabPoint)
        Dim nz As Integer = (z2 - z1) / DZ

        inpn.Add(New SlabReinforcement.SlabPoint With {.X = x11, .Y = z1, .Z = y1})
        If ignoreXsegment = True Then
            nz = (x21 - x11) / DZ
            For cpz = 1 To nz - 1
                inpn.Add(New SlabReinforcement.SlabPoint With {.Y = z1, .X = x11 + Math.Round(cpz * (x21 - x11) / nz, 5), .Z = y1})
            Next
            nz = (z2 - z1) / DZ
        End If
        inpn.Add(New SlabReinforcement.SlabPoint With {.X = x21, .Y = z1, .Z = y1})
        If ignoreXsegment = True Then
            For cpz = 1 To nz - 1
                inpn.Add(New SlabReinforcement.SlabPoint With {.X = x21, .Y = z1 + Math.Round(cpz * (z2 - z1) / nz, 5), .Z = y1})
            Next
        End If
        inpn.Add(New SlabReinforcement.SlabPoint With {.X = x21, .Y = z2, .Z = y1})
        If ignoreXsegment = True Then
            nz = (x21 - x11) / DZ
            For cpz = nz - 1 To 1 Step -1
                inpn.Add(New SlabReinforcement.SlabPoint With {.Y = z2, .X = x11 + Math.Round(cpz * (x21 - x11) / nz, 5), .Z = y1})
            Next
        End If
        inpn.Add(New SlabReinforcement.SlabPoint With {.X = x11, .Y = z2, .Z = y1})
        If ignoreXsegment = True Then
            nz = (z2 - z1) / DZ
            For cpz = nz - 1 To 1 Step -1
                inpn.Add(New SlabReinforcement.SlabPoint With {.X = x11, .Y = z1 + Math.Round(cpz * (z2 - z1) / nz, 5), .Z = y1})
            Next
        End If
        Dim np As Integer = inpn.Count - 1
        Dim xp(np) As Double
        Dim zp(np) As Double
        Dim yp(np) As Double
        For cp1 = 0 To np
            xp(cp1) = inpn.Item(cp1).X
            zp(cp1) = inpn.Item(cp1).Y
            yp(cp1) = inpn.Item(cp1).Z
        Next
        addplanarSurfaceMultiPoints(xp, zp, yp)
    End Sub


    ''' <summary>
    ''' Add a segment included as interpolation point in the body of a GMSH surface
    ''' </summary>
    ''' <param name="x1"></param>
    ''' <param name="y1"></param>
    ''' <param name="z1"></param>
    ''' <param name="x2"></param>
    ''' <param name="y2"></param>
    ''' <param name="z2"></param>
    ''' <remarks></remarks>
    Public Sub addLineInVolume(x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double)
        Dim pointIndex1 As Integer = addgetPoint(x1, y1, z1)
        Dim pointIndex2 As Integer = addgetPoint(x2, y2, z2)
        Dim s1 As Integer 'number of segment 1
        Dim t1 As Integer 'indicating  direction 
        s1 = addgetsegment(points(pointIndex1), points(pointIndex2), t1)
        segments(s1).addInVolume = True
    End Sub
    ''' <summary>
    ''' Add a 2D extruded cylinder  from a list of extruded coordinate into the 3D FEM object in Gmsh
    ''' </summary>
    ''' <param name="N">number of rotating segment around the main axis</param>
    ''' <param name="R">Radius at the second section of the prismoidal object</param>
    ''' <param name="x1">Vertex 1 in the Input point</param>
    ''' <param name="y1">Vertex 1 in the Input point</param>
    ''' <param name="z1">Vertex 1 in the Input point</param>
    ''' <param name="x2">Vertex 2 in the Output point</param>
    ''' <param name="y2">Vertex 2 in the Output point</param>
    ''' <param name="z2">Vertex 2 in the Output point</param>
    ''' <remarks></remarks>
    Public Sub addExtrudedNgon(N As Double, R As Double, x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double)
        Dim XM(CInt(N - 1)) As Double
        Dim YM(CInt(N - 1)) As Double
        For ac = 1 To CInt(N)
            XM(ac - 1) = R * Math.Cos(ac / N * 2 * Math.PI)
            YM(ac - 1) = R * Math.Sin(ac / N * 2 * Math.PI)
        Next
        addExtrudedPolygon(XM, YM, x1, y1, z1, x2, y2, z2)
    End Sub
    ''' <summary>
    ''' Add a 2D extruded polyhedral gmsh face from a list of extruded coordinate into the 3D FEM object in Gmsh
    ''' </summary>
    ''' <param name="Xi">List of X coordinate of the input side</param>
    ''' <param name="Yi">List of Y coordinate of the input side</param>
    ''' <param name="Zi">List of Z coordinate of the input side</param>
    ''' <param name="Xf">List of X coordinate of the output side</param>
    ''' <param name="Yf">List of Y coordinate of the output side</param>
    ''' <param name="Zf">List of Z coordinate of the output side</param>
    ''' <remarks></remarks>
    Public Sub addExtrudedPolygonArb(Xi() As Double, Yi() As Double, ByRef Zi() As Double,
                                     Xf() As Double, Yf() As Double, ByRef Zf() As Double)

        Dim pronz1(Xi.GetUpperBound(0)) As Integer
        For cp1 = 0 To Xi.GetUpperBound(0)
            pronz1(cp1) = addgetPoint(Xi(cp1), Yi(cp1), Zi(cp1)) 'define all points (replicas are checked by addgetPoint)
        Next
        Dim pronzt1(Xi.GetUpperBound(0)) As Integer
        Dim pronzs1(Xi.GetUpperBound(0)) As Integer
        For ctp = 0 To Xi.GetUpperBound(0) - 1 'defici his n-1 segment
            pronzt1(ctp) = addgetsegment(points(pronz1(ctp)), points(pronz1(ctp + 1)), pronzs1(ctp))
        Next
        pronzt1(Xi.GetUpperBound(0)) = addgetsegment(points(pronz1(Xi.GetUpperBound(0))), points(pronz1(0)), pronzs1(Xi.GetUpperBound(0)))
        Dim sl As New List(Of MeshSegment3D)
        Dim dl As New List(Of Integer)
        For ctp = 0 To Xi.GetUpperBound(0)
            sl.Add(segments(pronzt1(ctp)))
            dl.Add(pronzs1(ctp))
        Next
        Surfaces.Add(New MeshSurface3D(Surfaces.Count, sl, 0))
        Surfaces(Surfaces.Count - 1).dir = dl

        Dim pronz2(Xf.GetUpperBound(0)) As Integer
        For cp1 = 0 To Xf.GetUpperBound(0)
            pronz2(cp1) = addgetPoint(Xf(cp1), Yf(cp1), Zf(cp1)) 'define all points (replicas are checked by addgetPoint)
        Next
        Dim pronzt2(Xf.GetUpperBound(0)) As Integer
        Dim pronzs2(Xf.GetUpperBound(0)) As Integer
        For ctp = 0 To Xf.GetUpperBound(0) - 1 'defici his n-1 segment
            pronzt2(ctp) = addgetsegment(points(pronz2(ctp)), points(pronz2(ctp + 1)), pronzs2(ctp))
        Next
        pronzt2(Xf.GetUpperBound(0)) = addgetsegment(points(pronz2(Xf.GetUpperBound(0))), points(pronz2(0)), pronzs2(Xf.GetUpperBound(0)))
        Dim sl2 As New List(Of MeshSegment3D)
        Dim dl2 As New List(Of Integer)
        For ctp = 0 To Xf.GetUpperBound(0)
            sl2.Add(segments(pronzt2(ctp)))
            dl2.Add(pronzs2(ctp))
        Next
        Surfaces.Add(New MeshSurface3D(Surfaces.Count, sl2, 0))
        Surfaces(Surfaces.Count - 1).dir = dl2

        Dim pronzd1(Xf.GetUpperBound(0)) As Integer 'defici n segmenti delle basi
        Dim pronzds1(Xf.GetUpperBound(0)) As Integer
        For ctp = 0 To Xf.GetUpperBound(0) 'defici gli n segmenti da i a f
            pronzd1(ctp) = addgetsegment(points(pronz1(ctp)), points(pronz2(ctp)), pronzds1(ctp))
        Next


        For cpj = 0 To Xf.GetUpperBound(0) - 1
            Surfaces.Add(New MeshSurface3D(Surfaces.Count,
                                            New List(Of MeshSegment3D) From {segments(pronzt1(cpj)),
                                             segments(pronzd1(cpj + 1)),
                                             segments(pronzt2(cpj)),
                                             segments(pronzd1(cpj))}, 0))
            Surfaces(Surfaces.Count - 1).dir = New List(Of Integer) From {pronzs1(cpj), pronzds1(cpj + 1), -pronzs2(cpj), -pronzds1(cpj)}
        Next

        Surfaces.Add(New MeshSurface3D(Surfaces.Count,
                                        New List(Of MeshSegment3D) From {segments(pronzt1(pronzt1.GetUpperBound(0))),
                                         segments(pronzd1(0)),
                                         segments(pronzt2(pronzt2.GetUpperBound(0))),
                                         segments(pronzd1(pronzd1.GetUpperBound(0)))}, 0))
        Surfaces(Surfaces.Count - 1).dir = New List(Of Integer) From {pronzs1(pronzt1.GetUpperBound(0)), pronzds1(0), -pronzs2(pronzt1.GetUpperBound(0)), -pronzds1(pronzd1.GetUpperBound(0))}
    End Sub

    ''' <summary>
    ''' Add a 2D extruded polyhedral gmsh face from a list of extruded coordinate into the 3D FEM object in Gmsh
    ''' </summary>
    ''' <param name="Xpol">List of X coordinate of the input face (coplanar)</param>
    ''' <param name="Ypol">List of Y coordinate of the input face (coplanar)</param>
    ''' <param name="x1">Vertex 1 in the Input point</param>
    ''' <param name="y1">Vertex 1 in the Input point</param>
    ''' <param name="z1">Vertex 1 in the Input point</param>
    ''' <param name="x2">Vertex 2 in the Output point</param>
    ''' <param name="y2">Vertex 2 in the Output point</param>
    ''' <param name="z2">Vertex 2 in the Output point</param>
    ''' <remarks></remarks>
    Public Sub addExtrudedPolygon(Xpol() As Double, Ypol() As Double, x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double)
        Dim pronz1(Xpol.GetUpperBound(0)) As Integer
        For cp1 = 0 To Xpol.GetUpperBound(0)
            pronz1(cp1) = addgetPoint(x1 + Xpol(cp1), y1 + Ypol(cp1), z1) 'define all points (replicas are checked by addgetPoint)
        Next
        Dim pronzt1(Xpol.GetUpperBound(0)) As Integer
        Dim pronzs1(Xpol.GetUpperBound(0)) As Integer
        For ctp = 0 To Xpol.GetUpperBound(0) - 1 'defici his n-1 segment
            pronzt1(ctp) = addgetsegment(points(pronz1(ctp)), points(pronz1(ctp + 1)), pronzs1(ctp))
        Next
        pronzt1(Xpol.GetUpperBound(0)) = addgetsegment(points(pronz1(Xpol.GetUpperBound(0))), points(pronz1(0)), pronzs1(Xpol.GetUpperBound(0)))
        Dim sl As New List(Of MeshSegment3D)
        Dim dl As New List(Of Integer)
        For ctp = 0 To Xpol.GetUpperBound(0)
            sl.Add(segments(pronzt1(ctp)))
            dl.Add(pronzs1(ctp))
        Next
        Surfaces.Add(New MeshSurface3D(Surfaces.Count, sl, 0))
        Surfaces(Surfaces.Count - 1).dir = dl

        Dim pronz2(Xpol.GetUpperBound(0)) As Integer
        For cp1 = 0 To Xpol.GetUpperBound(0)
            pronz2(cp1) = addgetPoint(x2 + Xpol(cp1), y2 + Ypol(cp1), z2) 'define all points (replicas are checked by addgetPoint)
        Next
        Dim pronzt2(Xpol.GetUpperBound(0)) As Integer
        Dim pronzs2(Xpol.GetUpperBound(0)) As Integer
        For ctp = 0 To Xpol.GetUpperBound(0) - 1 'defici his n-1 segment
            pronzt2(ctp) = addgetsegment(points(pronz2(ctp)), points(pronz2(ctp + 1)), pronzs2(ctp))
        Next
        pronzt2(Xpol.GetUpperBound(0)) = addgetsegment(points(pronz2(Xpol.GetUpperBound(0))), points(pronz2(0)), pronzs2(Xpol.GetUpperBound(0)))
        Dim sl2 As New List(Of MeshSegment3D)
        Dim dl2 As New List(Of Integer)
        For ctp = 0 To Xpol.GetUpperBound(0)
            sl2.Add(segments(pronzt2(ctp)))
            dl2.Add(pronzs2(ctp))
        Next
        Surfaces.Add(New MeshSurface3D(Surfaces.Count, sl2, 0))
        Surfaces(Surfaces.Count - 1).dir = dl2

        Dim pronzd1(Xpol.GetUpperBound(0)) As Integer 'defici n segmenti delle basi
        Dim pronzds1(Xpol.GetUpperBound(0)) As Integer
        For ctp = 0 To Xpol.GetUpperBound(0) 'defici gli n segmenti da i a f
            pronzd1(ctp) = addgetsegment(points(pronz1(ctp)), points(pronz2(ctp)), pronzds1(ctp))
        Next


        For cpj = 0 To Xpol.GetUpperBound(0) - 1
            Surfaces.Add(New MeshSurface3D(Surfaces.Count,
                                            New List(Of MeshSegment3D) From {segments(pronzt1(cpj)),
                                             segments(pronzd1(cpj + 1)),
                                             segments(pronzt2(cpj)),
                                             segments(pronzd1(cpj))}, 0))
            Surfaces(Surfaces.Count - 1).dir = New List(Of Integer) From {pronzs1(cpj), pronzds1(cpj + 1), -pronzs2(cpj), -pronzds1(cpj)}
        Next

        Surfaces.Add(New MeshSurface3D(Surfaces.Count,
                                        New List(Of MeshSegment3D) From {segments(pronzt1(pronzt1.GetUpperBound(0))),
                                         segments(pronzd1(0)),
                                         segments(pronzt2(pronzt2.GetUpperBound(0))),
                                         segments(pronzd1(pronzd1.GetUpperBound(0)))}, 0))
        Surfaces(Surfaces.Count - 1).dir = New List(Of Integer) From {pronzs1(pronzt1.GetUpperBound(0)), pronzds1(0), -pronzs2(pronzt1.GetUpperBound(0)), -pronzds1(pronzd1.GetUpperBound(0))}
    End Sub
    ''' <summary>
    ''' add a 3d cylinder from 1 point diameter of the first surface x1,y1,z1 and the diamater of the top surface defined by
    ''' </summary>
    ''' <param name="R"></param>
    ''' <param name="x1"></param>
    ''' <param name="y1"></param>
    ''' <param name="z1"></param>
    ''' <param name="x2"></param>
    ''' <param name="y2"></param>
    ''' <param name="z2"></param>
    ''' <remarks></remarks>
    Public Sub addCylinder(R As Double, x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double)
        Dim previosnodenumber = points.Count - 1

        Dim r1 As Integer = addgetPoint(x1 + R / 2, y1, z1)
        Dim r2 As Integer = addgetPoint(x1, y1 + R / 2, z1)
        Dim r3 As Integer = addgetPoint(x1 - R / 2, y1, z1)
        Dim r4 As Integer = addgetPoint(x1, y1 - R / 2, z1)
        Dim c1 As Integer = addgetPoint(x1, y1, z1)

        Dim s12, s13, s14, s21, s23, s24, s31, s32, s34, s41, s42, s43 As Integer 'indicating  direction 
        Dim t12, t13, t14, t21, t23, t24, t31, t32, t34, t41, t42, t43 As Integer 'number of segment

        t12 = addgetarcsegment(points(r1), points(r2), points(c1), s12)
        t21 = addgetarcsegment(points(r2), points(r3), points(c1), s21)
        t34 = addgetarcsegment(points(r3), points(r4), points(c1), s34)
        t43 = addgetarcsegment(points(r4), points(r1), points(c1), s43)

        Surfaces.Add(New MeshSurface3D(Surfaces.Count, New List(Of MeshSegment3D) From {segments(t12), segments(t21), segments(t34), segments(t43)}, 0))
        Surfaces(Surfaces.Count - 1).dir = New List(Of Integer) From {s12, s21, s34, s43}

        Dim r12 As Integer = addgetPoint(x2 + R / 2, y2, z2)
        Dim r22 As Integer = addgetPoint(x2, y2 + R / 2, z2)
        Dim r32 As Integer = addgetPoint(x2 - R / 2, y2, z2)
        Dim r42 As Integer = addgetPoint(x2, y2 - R / 2, z2)
        Dim c12 As Integer = addgetPoint(x2, y2, z2)

        t12 = addgetarcsegment(points(r12), points(r22), points(c12), s12)
        t21 = addgetarcsegment(points(r22), points(r32), points(c12), s21)
        t34 = addgetarcsegment(points(r32), points(r42), points(c12), s34)
        t43 = addgetarcsegment(points(r42), points(r12), points(c12), s43)


        Surfaces.Add(New MeshSurface3D(Surfaces.Count, New List(Of MeshSegment3D) From {segments(t12), segments(t21), segments(t34), segments(t43)}, 0))
        Surfaces(Surfaces.Count - 1).dir = New List(Of Integer) From {s12, s21, s34, s43}
    End Sub
    ''' <summary>
    ''' Create a Mesh output file for gmsh in *.geo format with respect to the input boundary coordinates
    ''' </summary>
    ''' <param name="url">Destination output file of *.geo extension, string format</param>
    ''' <remarks></remarks>
    Public Sub outMesh(ByRef url As String)
        Using outputfile As New System.IO.StreamWriter(url)
            outputfile.WriteLine("SetFactory(""OpenCASCADE"");") 'new *.geo version 4.x  ;)
            outPoints(outputfile)
            outSegments(outputfile)
            outSurfaces(outputfile)
            If Me.IgnoreBox = False Then
                outputfile.WriteLine("Box(1) = {")
                outputfile.WriteLine(Me.xi & "," & Me.yi & "," & Me.zi & "," & Me.xf - Me.xi & "," & Me.yf - Me.yi & "," & Me.zf - Me.zi & "};")
            End If
            outputfile.WriteLine("Surface Loop(1) = {1:};")
            Dim Entitystring As String = "Volume(1) = "
            For cpsv = 1 To Me.Surfaces.Count - 1
                Entitystring = Entitystring & "," & cpsv + 1
            Next
            Dim pointinvolume As New List(Of Integer)
            For cpsegmCnt = 0 To Me.segments.Count - 1
                If Me.segments(cpsegmCnt).addInVolume = True Then pointinvolume.Add(cpsegmCnt + 1)
            Next
            If pointinvolume.Count > 0 Then
                Dim STRPROP As String = pointinvolume(0)
                For cptrinv = 1 To pointinvolume.Count - 1
                    STRPROP = STRPROP & "," & pointinvolume(cptrinv)
                Next
            End If
            Dim pointinvolume1 As New List(Of Integer)
            For cpCnt = 0 To Me.points.Count - 1
                If Me.points(cpCnt).addInVolume = True Then pointinvolume1.Add(cpCnt + 1)
            Next
            If pointinvolume1.Count > 0 Then
                Dim STRPROP As String = pointinvolume1(0)
                For cptrinv = 1 To pointinvolume1.Count - 1
                    STRPROP = STRPROP & "," & pointinvolume1(cptrinv)
                Next
                outputfile.WriteLine("Point{" & STRPROP & "}In Volume{1};")
            End If
            outputfile.WriteLine("Physical Volume(1) = {1};")
            If AllPointsInSurfaces Then
                outputfile.WriteLine("Mesh.CharacteristicLengthFromPoints = 1;")
            End If
            If LimitToSurfaceOnVolumes = False Then
                outputfile.WriteLine("Mesh.CharacteristicLengthFromPoints = 1;")
                outputfile.WriteLine("Mesh.CharacteristicLengthExtendFromBoundary=1;")
                outputfile.WriteLine("Mesh.CharacteristicLengthMin=0.1;")
            End If
            outputfile.WriteLine("General.Terminal=0;") 'Gmsh terminal off
            If (Me.meshEdgeFields.Count > 0 Or Me.meshBoxFields.Count > 0) And SuperCoarseMesh = False Then
                Dim Listapunti As String = ""
                For cpe = 0 To Me.meshEdgeFields.Count - 1
                    Me.meshEdgeFields(cpe).recordFieldOpenCascade(outputfile)
                    If Listapunti = "" = True Then
                        Listapunti = CStr(2 * cpe + 2)
                    Else
                        Listapunti = Listapunti & "," & CStr(2 * cpe + 2)
                    End If
                Next
                Dim idf As Integer
                For cpf = 0 To Me.meshBoxFields.Count - 1
                    idf = 2 * (Me.meshEdgeFields.Count - 1) + 2 + cpf + 1
                    Me.meshBoxFields(cpf).recordField(idf, outputfile)
                    If Listapunti = "" = True Then
                        Listapunti = CStr(idf)
                    Else
                        Listapunti = Listapunti & "," & CStr(idf)
                    End If
                Next
                outputfile.WriteLine("Field[" & CStr(2 * Me.meshEdgeFields.Count + Me.meshBoxFields.Count + 1) & "] = Min;")
                outputfile.WriteLine("Field[" & 2 * Me.meshEdgeFields.Count + Me.meshBoxFields.Count + 1 & "].FieldsList = {" & Listapunti & "};")
                outputfile.WriteLine("Background Field = " & CStr(2 * Me.meshEdgeFields.Count + Me.meshBoxFields.Count + 1) & ";")
                outputfile.WriteLine("Mesh.CharacteristicLengthExtendFromBoundary = 0;")
                outputfile.WriteLine("Mesh.MeshSizeExtendFromBoundary=0;")
                outputfile.WriteLine("Mesh.MeshSizeFromCurvature=0;")
                outputfile.WriteLine("Mesh.CharacteristicLengthFactor = 0.8;")
            Else
                outputfile.WriteLine("Mesh.MeshSizeFromPoints = 0;")
                outputfile.WriteLine("Mesh.CharacteristicLengthMin = " & Me.lsoil & " ;")
                outputfile.WriteLine("Background Field = " & 1 & ";")
                outputfile.WriteLine("Mesh.CharacteristicLengthExtendFromBoundary = 0;")
                outputfile.WriteLine("Mesh.MeshSizeExtendFromBoundary=0;")
                outputfile.WriteLine("Mesh.MeshSizeFromCurvature=0;")
                outputfile.WriteLine("Mesh.CharacteristicLengthFactor = 0.8;")
            End If
            If useDelaunay Then
                outputfile.WriteLine("Mesh.Algorithm=5;")
            End If
        End Using
    End Sub
    Public Sub outMesh2Dsurfaces(ByRef url As String)
        Using outputfile As New System.IO.StreamWriter(url)
            outputfile.WriteLine("SetFactory(""OpenCASCADE"");")
            outPoints(outputfile)
            outSegments(outputfile)
            outSurfaces(outputfile)
            outputfile.WriteLine("Mesh.CharacteristicLengthFactor = 0.8;")
            outputfile.WriteLine("Mesh.MeshSizeFromPoints = 1;")
            outputfile.WriteLine("Mesh.CharacteristicLengthExtendFromBoundary=1;")
            outputfile.WriteLine("Mesh.Algorithm=5;")
        End Using
    End Sub
    ''' <summary>
    ''' Add the segment List into the Gmsh model; for direct control of lines/triangles/boundaries/surfaces use the appropriate query
    ''' </summary>
    ''' <param name="outputfile"></param>
    ''' <remarks></remarks>
    Public Sub outSegments(ByVal outputfile As System.IO.StreamWriter)
        For cp As Integer = 0 To Me.segments.Count - 1
            If Me.segments(cp).Active = False Then Continue For
            If Me.segments(cp).type = 0 Then 'segment
                outputfile.WriteLine("Line(" & Me.segments(cp).id + 1 & ")={" & Me.segments(cp).n1.id + 1 & "," & Me.segments(cp).n2.id + 1 & "};")
            ElseIf Me.segments(cp).type = 1 Then 'arc of circle
                outputfile.WriteLine("Circle(" & Me.segments(cp).id + 1 & ")={" & Me.segments(cp).n1.id + 1 & "," & Me.segments(cp).n3.id + 1 & "," & Me.segments(cp).n2.id + 1 & "};")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Assemble the point list in the Gmsh model
    ''' </summary>
    ''' <param name="outputfile"></param>
    ''' <remarks></remarks>
    Public Sub outPoints(ByVal outputfile)
        For cpn As Integer = 0 To Me.points.Count - 1
            outputfile.WriteLine("Point(" & Me.points(cpn).id + 1 & ")={" & Me.points(cpn).x & "," & Me.points(cpn).y & "," & Me.points(cpn).z & "," & 4 & "};")
        Next
    End Sub
    ''' <summary>
    ''' Assemble the Surfaces in the Gmsh model
    ''' </summary>
    ''' <param name="outputfile"></param>
    ''' <remarks></remarks>
    Public Sub outSurfaces(ByVal outputfile)
        For cps As Integer = 0 To Me.Surfaces.Count - 1
            Dim nwireco As Integer = Me.segments.Count + 2 * cps + 1
            If Me.Surfaces(cps).type = 0 Then
                Dim segstring As String = "Line Loop(" & nwireco & ")={" & Me.Surfaces(cps).dir(0) * (Me.Surfaces(cps).segmentlist(0).id + 1)
                For cpp As Integer = 1 To Me.Surfaces(cps).segmentlist.Count - 1
                    segstring = segstring & "," & Me.Surfaces(cps).dir(cpp) * (Me.Surfaces(cps).segmentlist(cpp).id + 1)
                Next
                outputfile.WriteLine(segstring & "};")
                outputfile.WriteLine("Plane Surface(" & Me.Surfaces(cps).id + 1 & ")={" & nwireco & "};")
            ElseIf Me.Surfaces(cps).type = 1 Then
                Dim segstring As String = "Table{" & nwireco & ")={" & Me.Surfaces(cps).dir(0) * (Me.Surfaces(cps).segmentlist(0).id + 1)
                For cpp As Integer = 1 To Me.Surfaces(cps).segmentlist.Count - 1
                    segstring = segstring & "," & Me.Surfaces(cps).dir(cpp) * (Me.Surfaces(cps).segmentlist(cpp).id + 1)
                Next
                outputfile.WriteLine(segstring & "};")
                outputfile.WriteLine("Ruled Surface(" & Me.Surfaces(cps).id + 1 & ")={" & nwireco & "};")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Execute GMSH 3D
    ''' </summary>
    ''' <param name="meshDir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function rungmsh3D(ByRef meshDir As String)
        Dim gmshio As Process = Process.Start(New ProcessStartInfo With
        {.FileName = meshDir & "gmsh.exe", .Arguments = "-noconsole" & " " & "-3" & " -order " & Me.meshorder,
            .WorkingDirectory = meshDir, .WindowStyle = ProcessWindowStyle.Normal})

        gmshio.WaitForExit()
        Return gmshio.ExitCode
    End Function

    ''' <summary>
    ''' Execute GMSH 2D 
    ''' </summary>
    ''' <param name="meshDir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function rungmsh2D(ByRef meshDir As String)
        Dim gmshio As Process = Process.Start(New ProcessStartInfo With
        {.FileName = meshDir & "gmsh2d.exe", .Arguments = "-noconsole" & " " & "-2" & " -order " & Me.meshorder,
            .WorkingDirectory = meshDir, .WindowStyle = ProcessWindowStyle.Normal})
        gmshio.WaitForExit()
        Return gmshio.ExitCode
    End Function

    Public Sub ReadMesh(ByVal meshdir As String)
        Dim url As String = meshdir & "\noset.msh"
        Dim sr As New System.IO.StreamReader(url)
        Dim Wr As Boolean = True
        While Not sr.EndOfStream
            Dim line As String = sr.ReadLine
            Dim splitarr() As String = line.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
            If Wr = True And splitarr.GetUpperBound(0) = 3 Then
                Me.nodes.Add(New FEnode3D(splitarr(0), CDbl(splitarr(1)), CDbl(splitarr(2)), CDbl(splitarr(3)), 3))
            ElseIf Wr = False And splitarr.GetUpperBound(0) > 1 Then
                Select Case splitarr(0)
                    Case "2"
                        Me.TriangleLinearElements.Add(New FElinearTriangle3D(Me.nodes(CDbl(splitarr(5)) - 1), Me.nodes(CDbl(splitarr(7)) - 1), Me.nodes(CDbl(splitarr(6)) - 1)))
                    Case "4"
                        Try 'tetrahedral 
                            Me.TetraLinearElements.Add(New FElinearTetrahedral3D(Me.nodes(CDbl(splitarr(5)) - 1), Me.nodes(CDbl(splitarr(8)) - 1), Me.nodes(CDbl(splitarr(6)) - 1), Me.nodes(CDbl(splitarr(7)) - 1)))
                        Catch ex As Exception

                        End Try
                    Case "9"
                        Try 'triangle second order (6 nodes)
                            Me.TriangleQuadElements.Add(New FEquadTriangle3D(Me.nodes(CDbl(splitarr(5)) - 1),
                                                                             Me.nodes(CDbl(splitarr(6)) - 1),
                                                                            Me.nodes(CDbl(splitarr(7)) - 1),
                                                                            Me.nodes(CDbl(splitarr(8)) - 1),
                                                                           Me.nodes(CDbl(splitarr(9)) - 1),
                                                                          Me.nodes(CDbl(splitarr(10)) - 1)))
                        Catch ex As Exception
                            MsgBox("missing first-order triangle elements :/additional message:" & ex.Message)
                        End Try
                    Case "11"
                        Try 'tetrahedral 10 nodes (second order)
                            Me.TetraQuadElements.Add(New FEquadTetrahedral3D(Me.nodes(CDbl(splitarr(5)) - 1),
                                                                             Me.nodes(CDbl(splitarr(6)) - 1),
                                                                            Me.nodes(CDbl(splitarr(7)) - 1),
                                                                           Me.nodes(CDbl(splitarr(8)) - 1),
                                                                          Me.nodes(CDbl(splitarr(9)) - 1),
                                                                         Me.nodes(CDbl(splitarr(10)) - 1),
                                                                        Me.nodes(CDbl(splitarr(11)) - 1),
                                                                       Me.nodes(CDbl(splitarr(12)) - 1),
                                                                      Me.nodes(CDbl(splitarr(14)) - 1),
                                                                     Me.nodes(CDbl(splitarr(13)) - 1)))
                        Catch ex As Exception
                            MsgBox("missing first-order tetra elements :/additional message:" & ex.Message)
                        End Try
                End Select
            End If
            If splitarr(0) = "$Elements" Then Wr = False
        End While
        sr.Close()
    End Sub
End Class
