''' <summary>
''' Models a planar slab bounded by a polygon perimeter at elevation zc as a layer of linear
''' triangular shell elements, and carries it from meshing through an OpenSees run to result
''' display. The constructor sizes one load list per stage, and the add methods fill those lists.
''' addMesh puts the perimeter and every load location into the Gmsh3D model before meshing. After
''' meshing, ConstructModel keeps the nodes and triangles lying at zc inside the perimeter, numbers
''' them from the caller's counters and links them to coincident soil nodes. The record methods then
''' write Tcl to file number 1, and importOutputOPENSEES reads the displacements and stresses back
''' in node and element order. The graphics, plot and lookup methods read PileCapResults by node id
''' minus the first slab node id, so they all depend on slab ids being consecutive.
''' </summary>
Public Class FEfoundationslab3D
    'geometry
    Public perimeter As New List(Of MeshNode3D)
    ''' <summary>
    ''' Perimeter coordinates copied out of perimeter. addMesh fills them as an open ring of Count
    ''' entries. ConstructModel refills them as a closed ring of Count + 1 entries whose last entry
    ''' repeats the first, which is the form withinperimeter walks edge by edge.
    ''' </summary>
    Public xp(), yp(), zp() As Double 'coordinates for each point of the perimeter
    ''' <summary>
    ''' zc is the elevation that selects slab nodes and triangles from the mesh (within geotol) and
    ''' the height of point loads and area-load outlines. h is passed as the thickness in element
    ''' output, multiplies the self-weight load and offsets the top face in the 3D graphics.
    ''' </summary>
    Public xc, yc, zc, h As Double 'slab properties
    'slab thickness
    'slab properties
    Public E, v, g As Double
    ''' <summary>
    ''' Self weight is written with the static loads only when this is False.
    ''' </summary>
    Public IgnorePileCapWeight As Boolean = True
    ''' <summary>
    ''' When True, recordElementsOpensees ties each slab node to its coincident soil node in DOFs 1
    ''' to 3.
    ''' </summary>
    Public treatasraft As Boolean
    'loading
    Public slabpointloads() As List(Of SlabPointLoad) 'for numbered stage
    Public slabLineLoads() As List(Of SlabLineLoad) 'for numbered stage
    ''' <summary>
    ''' Area loads carry no dynamic flag and are always written with the static loads of their
    ''' stage.
    ''' </summary>
    Friend slabArealoadS() As List(Of SlabAreaLoad)
    Public Springs As New List(Of slabSpring)
    Public FixNodeSpring As meshNodePY 'in case of fixed displacement meshnodePY is given
    'mesh
    Public slabnodes As New List(Of FEnode3D)
    ''' <summary>
    ''' Parallel to slabnodes by index: the id of the soil node at the same rounded coordinates, or
    ''' -1 when none matched; filled by constructSoilInterface.
    ''' </summary>
    Public interfaceSoilnodes As New List(Of Integer)
    ''' <summary>
    ''' Elements get consecutive ElementId values in list order, which the stress output loop and
    ''' the stress import both rely on.
    ''' </summary>
    Public slabElements As New List(Of FElinearTriangle3D)
    Public MeshLc As Double = 10
    'results
    Public graphicObject3D As New GraphicsObjectInt 'visualisation
    ''' <summary>
    ''' Filled by importOutputOPENSEES; its nodal lists are indexed like slabnodes, which the
    ''' graphics, plot and lookup methods rely on.
    ''' </summary>
    Public PileCapResults As New PileCapResults3D
    ''' <summary>
    ''' Copies the scalar inputs and keeps a reference to the passed perimeter list. ReDim takes an
    ''' upper bound, so each load array gets DS.Nstages + 1 empty lists; for example Nstages 3 gives
    ''' valid stages 0, 1, 2 and 3.
    ''' </summary>
    Friend Sub New(ByVal perimeter As List(Of MeshNode3D),
                   ByRef DS As SummaryTableBuilder.DesignSection,
                   ByRef xc As Double,
                   ByRef yc As Double,
                   ByRef zc As Double,
                   ByRef h As Double,
                   ByRef E As Double,
                   ByRef v As Double,
                   ByRef g As Double,
                   ByRef ignorepilecapweight As Boolean,
                   ByRef treatasslab As Boolean)
        Me.perimeter = perimeter
        Me.h = h
        Me.E = E
        Me.v = v
        Me.g = g
        IgnorePileCapWeight = ignorepilecapweight
        treatasraft = treatasslab
        Me.xc = xc
        Me.yc = yc
        Me.zc = zc
        ' Use array to store object
        ReDim slabpointloads(DS.Nstages)
        ReDim slabLineLoads(DS.Nstages)
        ReDim slabArealoadS(DS.Nstages)
        For i = 0 To DS.Nstages
            slabpointloads(i) = New List(Of SlabPointLoad)
            slabLineLoads(i) = New List(Of SlabLineLoad)
            slabArealoadS(i) = New List(Of SlabAreaLoad)
        Next
    End Sub
    'loads
    Public Sub addSlabPointLoad(ByVal stg As Integer, ByVal Px As Double, ByVal Py As Double, ByVal N As Double, ByVal Mx As Double, ByVal My As Double, ByVal T As Double, ByVal xc As Double, ByVal yc As Double, ByVal isdyn As Boolean, ByVal excid As Integer)
        ' The elevation comes from the field zc, not from the caller, so every point load sits on
        ' the slab plane; xc and yc here are the load position and shadow the slab fields of the
        ' same names.
        slabpointloads(stg).Add(New SlabPointLoad(Px, Py, N, Mx, My, T, xc, yc, zc, isdyn, excid))
    End Sub
    ''' <summary>
    ''' Stores a line load for stage stg between (x1,y1,z1) and (x2,y2,z2); addMesh later embeds
    ''' this segment in the mesh so nodes fall along it. forcetype, q1 and q2 are passed through
    ''' unchanged.
    ''' </summary>
    Public Sub addSlabLoad(ByVal stg As Integer, ByVal forcetype As Integer, ByRef q1 As Double, ByRef q2 As Double, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByVal isdyn As Boolean, ByVal excid As Integer)
        slabLineLoads(stg).Add(New SlabLineLoad(forcetype, q1, q2, x1, y1, z1, x2, y2, z2, isdyn, excid))
    End Sub
    ''' <summary>
    ''' Area load bounded by the points in PTs; when fullarea is False, addMesh embeds the outline
    ''' as a closed polygon at zc, using only the X and Y of each point.
    ''' </summary>
    Public Sub addSAreaLoad(ByVal stg As Integer, ByVal fullarea As Boolean, ByVal q As Double, ByVal PTs As Object)
        slabArealoadS(stg).Add(New SlabAreaLoad(q, fullarea, PTs))
    End Sub
    ''' <summary>
    ''' Overload with no outline, for loads on the whole area. stg is a Double and is converted to
    ''' Integer by rounding when used as the index, so whole stage numbers should be passed.
    ''' </summary>
    Public Sub addSAreaLoad(ByVal stg As Double, ByVal q As Double, ByVal fullarea As Boolean)
        slabArealoadS(stg).Add(New SlabAreaLoad(q, fullarea))
    End Sub

    ''' <summary>
    ''' Must run before the mesh is generated. It adds the slab surface from the perimeter and
    ''' forces mesh points and segments at every load location across all stages, so later load
    ''' output can find nodes at exactly those spots.
    ''' </summary>
    Friend Sub addMesh(ByRef mesh3d As Gmsh3D, ByRef DS As SummaryTableBuilder.DesignSection)
        ' Open ring: Count entries, with no repeated closing point.
        ReDim xp(perimeter.Count - 1)
        ReDim yp(perimeter.Count - 1)
        ReDim zp(perimeter.Count - 1)
        Dim i As Integer
        For i = 0 To perimeter.Count - 1
            xp(i) = perimeter(i).x
            yp(i) = perimeter(i).y
            zp(i) = perimeter(i).z
        Next
        mesh3d.addplanarSurfaceMultiPoints(xp, yp, zp)
        'perimeter
        For s = 0 To slabpointloads.Count - 1
            For p = 0 To slabpointloads(s).Count - 1
                Dim pid = mesh3d.addgetPoint(slabpointloads(s)(p).xc, slabpointloads(s)(p).yc, slabpointloads(s)(p).zc)
                mesh3d.points(pid).addInVolume = True
            Next
        Next
        ' Each line load's two end points become a segment flagged addInVolume, so the mesh has
        ' edges along the load line.
        For s = 0 To slabLineLoads.Count - 1
            For p = 0 To slabLineLoads(s).Count - 1
                Dim pid = mesh3d.addgetPoint(slabLineLoads(s)(p).x1, slabLineLoads(s)(p).y1, slabLineLoads(s)(p).z1)
                Dim pid2 = mesh3d.addgetPoint(slabLineLoads(s)(p).x2, slabLineLoads(s)(p).y2, slabLineLoads(s)(p).z2)
                Dim segid = mesh3d.addgetsegment(mesh3d.points(pid), mesh3d.points(pid2), 0)
                mesh3d.segments(segid).addInVolume = True
            Next
        Next
        ' Outlines of partial area loads become embedded segments at the slab elevation zc; loads
        ' on the whole area need no geometry.
        For s = 0 To slabArealoadS.Count - 1
            For p = 0 To slabArealoadS(s).Count - 1
                If slabArealoadS(s)(p).applyOnWholeArea = False Then
                    ' Edges from point i to i + 1. The loop stops at Count - 2 because the closing
                    ' edge is added by the next block; a 4-point outline gives edges 0-1, 1-2 and
                    ' 2-3 here and 3-0 below.
                    For i = 0 To slabArealoadS(s)(p).PT.Count - 2
                        Dim pid = mesh3d.addgetPoint(slabArealoadS(s)(p).PT(i).X, slabArealoadS(s)(p).PT(i).Y, zc)
                        Dim pid2 = mesh3d.addgetPoint(slabArealoadS(s)(p).PT(i + 1).X, slabArealoadS(s)(p).PT(i + 1).Y, zc)
                        Dim segid = mesh3d.addgetsegment(mesh3d.points(pid), mesh3d.points(pid2), 0)
                        mesh3d.segments(segid).addInVolume = True
                    Next
                End If
                ' Closing edge from the last outline point back to the first.
                If slabArealoadS(s)(p).applyOnWholeArea = False Then
                    Dim pid = mesh3d.addgetPoint(slabArealoadS(s)(p).PT.Last.X, slabArealoadS(s)(p).PT.Last.Y, zc)
                    Dim pid2 = mesh3d.addgetPoint(slabArealoadS(s)(p).PT(0).X, slabArealoadS(s)(p).PT(0).Y, zc)
                    Dim segId = mesh3d.addgetsegment(mesh3d.points(pid), mesh3d.points(pid2), 0)
                    mesh3d.segments(segId).addInVolume = True
                End If
            Next
        Next
        ' With a user mesh, each perimeter edge gets an edge field over the edge's bounding box,
        ' carrying DS.meshraftFEM and DS.meshSoilFEM and twice each value.
        If DS.userMesh Then
            ' xp is open here, so i runs to the second-last index and the last-to-first edge is
            ' added after the loop. A 4-point perimeter has upper bound 3, giving edges 0-1, 1-2,
            ' 2-3 and then 3-0.
            For i = 0 To xp.GetUpperBound(0) - 1
                ' Min and max of each coordinate give the box corners whatever the edge direction.
                ' The id is the current field count + 1, so ids continue from the fields already
                ' present.
                mesh3d.meshEdgeFields.Add(New MeshFieldedge3D(mesh3d.meshEdgeFields.Count + 1, Math.Min(xp(i), xp(i + 1)), Math.Min(yp(i), yp(i + 1)), Math.Min(zp(i), zp(i + 1)), Math.Max(xp(i), xp(i + 1)), Math.Max(yp(i), yp(i + 1)), Math.Max(zp(i), zp(i + 1)), DS.meshraftFEM, DS.meshSoilFEM, 2 * DS.meshraftFEM, 2 * DS.meshSoilFEM))
            Next
            mesh3d.meshEdgeFields.Add(New MeshFieldedge3D(mesh3d.meshEdgeFields.Count + 1, Math.Min(xp.Last, xp(0)), Math.Min(yp.Last, yp(0)), Math.Min(zp.Last, zp(0)), Math.Max(xp.Last, xp(0)), Math.Max(yp.Last, yp(0)), Math.Max(zp.Last, zp(0)), DS.meshraftFEM, DS.meshSoilFEM, 2 * DS.meshraftFEM, 2 * DS.meshSoilFEM))
        End If
    End Sub
    ''' <summary>
    ''' Call after meshing. Selects slab nodes and triangles from mesh3D and numbers them from
    ''' NodeId + 1 and EleId + 1. Both counters are ByRef and come back holding the last id used, so
    ''' the next model part continues the sequence. Ends by linking slab nodes to soilnodes.
    ''' </summary>
    Public Sub ConstructModel(ByRef mesh3D As Gmsh3D, ByRef soilnodes As List(Of FEnode3D), ByRef NodeId As Integer, ByRef EleId As Integer, ByRef geotol As Double)
        ' Closed ring: Count + 1 entries with the first point repeated at the end, so the pairwise
        ' edge loop in withinperimeter includes the closing edge.
        ReDim xp(perimeter.Count)
        ReDim yp(perimeter.Count)
        ReDim zp(perimeter.Count)
        For i = 0 To perimeter.Count - 1
            xp(i) = perimeter(i).x
            yp(i) = perimeter(i).y
            zp(i) = perimeter(i).z
        Next
        xp(perimeter.Count) = perimeter(0).x
        yp(perimeter.Count) = perimeter(0).y
        zp(perimeter.Count) = perimeter(0).z
        ' Maps each mesh node index to the NodeId value held just before that node's slab id was
        ' assigned, or -100 for mesh nodes that are not slab nodes.
        Dim SlabMeshBinary(mesh3D.nodes.Count - 1) As Integer
        constructNodes(SlabMeshBinary, mesh3D, NodeId, geotol)
        For i = 0 To mesh3D.TriangleLinearElements.Count - 1
            ' A triangle belongs to the slab when its centroid is within geotol of zc and inside
            ' the perimeter, the same tests constructNodes applies to nodes.
            If mesh3D.TriangleLinearElements(i).CentroidZ <= zc + geotol And mesh3D.TriangleLinearElements(i).CentroidZ >= zc - geotol Then
                If withinperimeter(mesh3D.TriangleLinearElements(i).CentroidX, mesh3D.TriangleLinearElements(i).CentroidY) Then
                    slabElements.Add(New FElinearTriangle3D(mesh3D.TriangleLinearElements(i).Node1.copyme, mesh3D.TriangleLinearElements(i).Node2.copyme, mesh3D.TriangleLinearElements(i).Node3.copyme))
                    ' Mesh node ids are 1-based, hence id - 1 as the index; adding 1 to the stored
                    ' value gives the slab id. Example: with NodeId 100 on entry, the first slab
                    ' node gets id 101 and SlabMeshBinary holds 100, so its reference becomes 101.
                    slabElements.Last.Node1.id = SlabMeshBinary(slabElements.Last.Node1.id - 1) + 1
                    slabElements.Last.Node2.id = SlabMeshBinary(slabElements.Last.Node2.id - 1) + 1
                    slabElements.Last.Node3.id = SlabMeshBinary(slabElements.Last.Node3.id - 1) + 1
                    ' Element ids follow on from the caller's EleId without gaps.
                    slabElements.Last.ElementId = EleId + 1
                    EleId += 1
                End If
            End If
        Next
        ' Needs slabnodes complete, so it runs last.
        constructSoilInterface(soilnodes)
    End Sub
    ''' <summary>
    ''' Scans every mesh node and keeps those within geotol of zc and inside the perimeter as 6-DOF
    ''' slab nodes with consecutive ids from NodeId + 1. That contiguity is relied on by the node
    ''' loop in recordResultsOPENSEES and by every id - slabnodes(0).id index.
    ''' </summary>
    Public Sub constructNodes(ByRef SlabMeshBinary() As Integer, ByRef mesh3D As Gmsh3D, ByRef NodeId As Integer, ByRef geotol As Double)
        ' -100 marks mesh nodes that are not on the slab.
        For i = 0 To SlabMeshBinary.Count - 1
            SlabMeshBinary(i) = -100
        Next
        For i = 0 To mesh3D.nodes.Count - 1
            ' Tolerance band; for example zc 0 and geotol 0.001 accept z from -0.001 to 0.001.
            If mesh3D.nodes(i).z <= zc + geotol And mesh3D.nodes(i).z >= zc - geotol Then
                If withinperimeter(mesh3D.nodes(i).x, mesh3D.nodes(i).y) Then
                    slabnodes.Add(New FEnode3D(NodeId + 1, mesh3D.nodes(i).x, mesh3D.nodes(i).y, mesh3D.nodes(i).z, 6))
                    slabnodes.Last.Ndof = 6
                    ' Stores the value before the increment; ConstructModel adds 1 to recover the
                    ' id.
                    SlabMeshBinary(i) = NodeId
                    NodeId += 1
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' For each slab node, finds the first soil node whose x, y and z agree after rounding to 4
    ''' decimals, checking every pair. Rounding, not distance, decides a match: 0.00004 and -0.00004
    ''' both round to 0 and match, while 0.00004 and 0.00006 round to 0 and 0.0001 and do not.
    ''' </summary>
    Public Sub constructSoilInterface(ByRef soilnodes As List(Of FEnode3D))
        ' Every entry starts at -1, so the list has one slot per slab node even when nothing
        ' matches.
        For i = 0 To slabnodes.Count - 1
            interfaceSoilnodes.Add(-1)
        Next
        For i = 0 To slabnodes.Count - 1
            For j = 0 To soilnodes.Count - 1
                If Math.Round(slabnodes(i).x, 4) = Math.Round(soilnodes(j).x, 4) AndAlso
                  Math.Round(slabnodes(i).y, 4) = Math.Round(soilnodes(j).y, 4) AndAlso
                  Math.Round(slabnodes(i).z, 4) = Math.Round(soilnodes(j).z, 4) Then
                    interfaceSoilnodes(i) = soilnodes(j).id
                    ' Leaves the soil loop, so only the first coincident soil node is kept.
                    Exit For
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' Ray test. It counts crossings between the perimeter edges and a segment from the
    ''' query point to a point beyond the largest x and y. An odd count means inside.
    ''' </summary>
    Public Function withinperimeter(ByVal xo As Double, ByVal yo As Double) As Boolean
        ' xe and ye become the largest x and y of the ring. This needs the closed ring built by
        ' ConstructModel; with the open ring from addMesh the last-to-first edge is not tested.
        Dim xe, ye As Double
        xe = -1000000
        ye = -1000000
        For i = 0 To xp.Count - 1
            xe = Math.Max(xe, xp(i))
            ye = Math.Max(ye, yp(i))
        Next
        Dim intersections As Integer = 0
        Dim extremexp, extremeyp As Double
        ' The far end sits beyond the largest coordinate by a share of its size. Example: max x 10
        ' and max y 10 give (11.7, 10.63), and max x -5 gives -4.15, still beyond. A max of 0
        ' would leave the point on it, so 1 is used.
        extremexp = xe + Math.Abs(0.17 * xe)
        If extremexp = 0 Then extremexp = 1
        extremeyp = ye + Math.Abs(0.063 * ye)
        If extremeyp = 0 Then extremeyp = 1

        ' Edge i, from point i to i + 1, is passed as seg1 and the ray from the far point to the
        ' query point as seg2. In SegmentsIntersecting, Ia is therefore the position along the
        ' edge and Ib the position along the ray, with Ib 1 at the query point.
        For i = 0 To xp.Count - 2
            Dim segmentsintersect = SegmentsIntersecting(New dpSegment(New dpNode(0, xp(i), yp(i), 0), New dpNode(0, xp(i + 1), yp(i + 1), 0)), New dpSegment(New dpNode(0, extremexp, extremeyp, 0), New dpNode(0, xo, yo, 0)))
            ' A point on an edge or vertex ends the test at once as inside. Code 3 crossings are
            ' counted, and so is an edge whose end the ray passes through when its other end lies
            ' left of the ray.
            If segmentsintersect(0) = 1 Then
                ' Code 1 is collinear; the query point is on the edge only if it lies in the
                ' edge's bounding box.
                If xo >= Math.Min(xp(i), xp(i + 1)) And xo <= Math.Max(xp(i), xp(i + 1)) And yo >= Math.Min(yp(i), yp(i + 1)) And yo <= Math.Max(yp(i), yp(i + 1)) Then Return True
            ElseIf segmentsintersect(0) = 2 And (segmentsintersect.Length = 1 OrElse segmentsintersect(1) = 1) Then
                Return True
            ElseIf segmentsintersect(0) = 2 Then
                ' segmentsintersect(2) = 2 means the ray hit the edge's end (Ia 1), so the other
                ' end is point i; otherwise the ray hit the start and the other end is i + 1. Both
                ' edges at a hit vertex are tested, so a crossing vertex counts once and a
                ' touching vertex 0 or 2 times. Example: far (2,2) and query (0,0); end (1,0)
                ' gives (-2)(-2)-(-2)(-1) = 2 and is counted, end (0,1) gives -2 and is not.
                Dim k As Integer
                If segmentsintersect(2) = 2 Then k = i Else k = i + 1
                If (xo - extremexp) * (yp(k) - extremeyp) - (yo - extremeyp) * (xp(k) - extremexp) > 0 Then intersections = intersections + 1
            ElseIf segmentsintersect(0) = 3 Then
                intersections = intersections + 1
            End If
        Next
        ' Odd count means inside. Example: square 0 to 10 with far point (11.7, 10.63); query
        ' (5,5) crosses only the edge x = 10 near y 9.2, one hit, so it is inside, while query
        ' (15,5) meets no edge and is outside.
        If intersections Mod 2 = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Classifies how two 2D segments meet, ignoring z. Returns {0} for no contact, identical or
    ''' reversed segments, or parallel distinct lines; {1} for collinear; {2} for contact at ends of
    ''' both. {2,a,b} means an end of one touches the other's interior, and {3,x,y} is a proper
    ''' crossing with its point. The return type is Object, so callers index the result late-bound.
    ''' </summary>
    Public Function SegmentsIntersecting(ByVal seg1 As dpSegment, ByVal seg2 As dpSegment)
        ' Absolute tolerance applied to the cross products D and Ua, which grow with the square of
        ' the segment lengths.
        Dim Tol As Double = 0.0000001


        ' u and v are the two direction vectors; w runs from seg1's start to seg2's start.
        Dim u = New dpNode(0, seg1.EndNode.x - seg1.StartNode.x, seg1.EndNode.y - seg1.StartNode.y, 0)
        Dim v = New dpNode(0, seg2.EndNode.x - seg2.StartNode.x, seg2.EndNode.y - seg2.StartNode.y, 0)
        Dim w = New dpNode(0, seg2.StartNode.x - seg1.StartNode.x, seg2.StartNode.y - seg1.StartNode.y, 0)

        ' D is zero for parallel segments; if Ua is zero as well, seg2's start lies on seg1's line
        ' and the segments are collinear.
        Dim D As Double = cross2D(u, v)
        Dim Ua As Double = cross2D(w, u)
        Dim Ub As Double = cross2D(w, v)

        ' Exact coordinate matches are tested before the tolerance checks, so a segment compared
        ' with itself or its reverse is reported as no intersection.
        If seg1.StartNode.x = seg2.EndNode.x And seg1.StartNode.y = seg2.EndNode.y And seg1.EndNode.x = seg2.StartNode.x And seg1.EndNode.y = seg2.StartNode.y Then
            Return New Integer() {0}

        ElseIf seg1.StartNode.x = seg2.StartNode.x And seg1.StartNode.y = seg2.StartNode.y And seg1.EndNode.x = seg2.EndNode.x And seg1.EndNode.y = seg2.EndNode.y Then
            Return New Integer() {0}

        ElseIf Math.Abs(D) <= Tol And Math.Abs(Ua) <= Tol Then
            Return New Integer() {1}

        ElseIf Math.Abs(D) <= Tol And Ua <> 0 Then
            Return New Integer() {0}

        Else
            ' Ia is the parameter along seg1 and Ib along seg2, 0 at the start and 1 at the end.
            ' Rounding to 8 decimals lets a value such as 0.999999999 compare equal to 1.
            Dim Ia As Double = Math.Round(Ub / D, 8)
            Dim Ib As Double = Math.Round(Ua / D, 8)

            ' Both parameters at an end: the segments meet at a shared end point.
            If ((Ia = 1 Or Ia = 0) And (Ib = 1 Or Ib = 0)) Then
                Return New Integer() {2}
            ElseIf Ia = 1 And (Ib > 0 And Ib < 1) Then
                Return New Integer() {2, 2, 2}
            ElseIf Ia = 0 And (Ib > 0 And Ib < 1) Then
                Return New Integer() {2, 2, 1}
            ElseIf Ib = 1 And (Ia > 0 And Ia < 1) Then
                Return New Integer() {2, 1, 2}
            ElseIf Ib = 0 And (Ia > 0 And Ia < 1) Then
                Return New Integer() {2, 1, 1}
            ElseIf D <> 0 And (Ia >= 0 And Ia <= 1) And (Ib >= 0 And Ib <= 1) Then
                Return {3, Math.Round(seg1.StartNode.x + Ia * u.x, 8), Math.Round(seg1.StartNode.y + Ia * u.y, 8)}
            Else
                Return New Integer() {0}
            End If
        End If
    End Function
    ''' <summary>
    ''' Z component of the 2D cross product. The parameters are untyped, so any object with x and y
    ''' works. Example: (1,0) and (0,1) give 1; reversed order gives -1.
    ''' </summary>
    Public Function cross2D(ByVal u, ByVal v)
        Return u.x * v.y - u.y * v.x
    End Function

    ''' <summary>
    ''' Returns the id of the first slab node whose x and y match after rounding to 4 decimals; z is
    ''' not compared. When nothing matches it shows a message box and returns -1, so callers must
    ''' check for -1.
    ''' </summary>
    Public Function getNode(ByRef x As Double, ByRef y As Double)
        For i = 0 To slabnodes.Count - 1
            If Math.Round(slabnodes(i).x, 4) = Math.Round(x, 4) And Math.Round(slabnodes(i).y, 4) = Math.Round(y, 4) Then
                Return slabnodes(i).id
            End If
        Next
        MsgBox("node not found (pilgroup slab)!!!")
        Return -1
    End Function
    ''' <summary>
    ''' Writes each slab node through its own recordOpensees, in slabnodes order.
    ''' </summary>
    Public Sub recordNodesOpensees()
        For i = 0 To slabnodes.Count - 1
            slabnodes(i).recordOpensees()
        Next
    End Sub
    ''' <summary>
    ''' Writes each triangle with the slab's E, v and h, then, when treatasraft is set, one equalDOF
    ''' for each slab node that found a soil node. All output goes to file number 1, which the
    ''' caller must have opened.
    ''' </summary>
    Public Sub recordElementsOpensees()
        For i = 0 To slabElements.Count - 1
            slabElements(i).recordOpensees(E, v, h)
        Next
        If treatasraft Then
            For i = 0 To slabnodes.Count - 1
                ' -1 marks slab nodes with no coincident soil node; those get no constraint.
                If interfaceSoilnodes(i) > -1 Then
                    ' Links the slab node and the soil node in translational DOFs 1, 2 and 3 only;
                    ' the slab's rotations stay independent.
                    PrintLine(1, "equalDOF " & slabnodes(i).id & " " & interfaceSoilnodes(i) & " 1 2 3 ")
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Static loads of stage stg: point and line loads with isdynamic False, every area load, and
    ''' the self weight when IgnorePileCapWeight is False. Dynamic loads are written by
    ''' recorddynamicLoadsOPENSEES instead.
    ''' </summary>
    Public Sub recordLoadsOPENSEES(ByRef stg As Integer)
        For i = 0 To slabpointloads(stg).Count - 1
            If slabpointloads(stg)(i).isdynamic = False Then
                slabpointloads(stg)(i).recordLoadOpensees(slabnodes)
            End If
        Next
        For i = 0 To slabLineLoads(stg).Count - 1
            If slabLineLoads(stg)(i).isdynamic = False Then
                slabLineLoads(stg)(i).recordLoadOpensees(slabnodes)
            End If
        Next
        For i = 0 To slabArealoadS(stg).Count - 1
            slabArealoadS(stg)(i).recordOpensees(slabElements)
        Next
        If IgnorePileCapWeight = False Then
            recordselfweightOpensees()
        End If
    End Sub
    ''' <summary>
    ''' Wraps each dynamic point or line load of the stage in its own Plain pattern tagged
    ''' loadpatternid, whose time-series tag is excitationid + 1, so excitation 0 uses series 1.
    ''' loadpatternid is ByRef and comes back one past the last pattern written.
    ''' </summary>
    Public Sub recorddynamicLoadsOPENSEES(ByRef stg As Integer, ByRef loadpatternid As Integer)
        For i = 0 To slabpointloads(stg).Count - 1
            If slabpointloads(stg)(i).isdynamic Then
                PrintLine(1, "pattern Plain " & loadpatternid & "  " & slabpointloads(stg)(i).excitationid + 1 & " {")
                slabpointloads(stg)(i).recordLoadOpensees(slabnodes)
                loadpatternid += 1
                PrintLine(1, "}")
            End If
        Next
        For i = 0 To slabLineLoads(stg).Count - 1
            If slabLineLoads(stg)(i).isdynamic Then
                PrintLine(1, "pattern Plain " & loadpatternid & " " & slabLineLoads(stg)(i).excitationid + 1 & " {")
                slabLineLoads(stg)(i).recordLoadOpensees(slabnodes)
                loadpatternid += 1
                PrintLine(1, "}")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes one remove per dynamic load, in the same order as recorddynamicLoadsOPENSEES. Pass
    ''' the same stage and starting loadpatternid so the removed tags match those created; for
    ''' example, start 5 with two dynamic point loads and one dynamic line load removes 5, 6 and 7.
    ''' </summary>
    Public Sub deletedynamicLoadsOPENSEES(ByRef stg As Integer, ByRef loadpatternid As Integer)
        For i = 0 To slabpointloads(stg).Count - 1
            If slabpointloads(stg)(i).isdynamic Then
                PrintLine(1, "remove loadPattern " & loadpatternid)
                loadpatternid += 1
            End If
        Next
        For i = 0 To slabLineLoads(stg).Count - 1
            If slabLineLoads(stg)(i).isdynamic Then
                PrintLine(1, "remove loadPattern " & loadpatternid)
                loadpatternid += 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Puts an equal downward force in the third DOF on each corner node of every triangle.
    ''' Example: area 0.6, g 24 and h 0.5 give 2.4 per node and 7.2 for the triangle. A node shared
    ''' by several triangles gets one load line from each.
    ''' </summary>
    Public Sub recordselfweightOpensees()
        For i = 0 To slabElements.Count - 1
            ' each node 1/3 of the area of the element
            Dim qweightTriangle As Double = (slabElements(i).area / 3) * g * h
            PrintLine(1, "load " & slabElements(i).Node1.id & " " & 0 & " " & 0 & " " & -qweightTriangle & " " & 0 & " " & 0 & " " & 0)
            PrintLine(1, "load " & slabElements(i).Node2.id & " " & 0 & " " & 0 & " " & -qweightTriangle & " " & 0 & " " & 0 & " " & 0)
            PrintLine(1, "load " & slabElements(i).Node3.id & " " & 0 & " " & 0 & " " & -qweightTriangle & " " & 0 & " " & 0 & " " & 0)
        Next
    End Sub
    ''' <summary>
    ''' Writes Tcl that dumps nodeDisp for each slab node and the stresses response for each
    ''' element, one line each, into files named by pile group and stage. tclsaveDir must end with a
    ''' separator because names are appended, and backslashes become forward slashes for Tcl. The id
    ''' loops rely on consecutive ids and need at least one node and one element.
    ''' </summary>
    Public Sub recordResultsOPENSEES(ByRef PilegroupId As Integer, ByRef tclsaveDir As String, ByRef stgId As String)
        PrintLine(1, "set Disp  [ open " & """" & tclsaveDir.Replace("\", "/") & "dispPilegroupFEM" & PilegroupId & "stg" & stgId & ".txt" & """" & " w+]")
        PrintLine(1, "for {set i " & slabnodes(0).id & "} {$i < " & slabnodes.Last.id + 1 & "} {incr i} {")
        PrintLine(1, "puts $Disp [nodeDisp $i]")
        PrintLine(1, "}")
        PrintLine(1, "close $Disp")
        PrintLine(1, "set stress  [ open " & """" & tclsaveDir.Replace("\", "/") & "stressPilegroupFEM" & PilegroupId & "stg" & stgId & ".txt" & """" & " w+]")
        PrintLine(1, "for {set i " & slabElements(0).ElementId & "} {$i < " & slabElements.Last.ElementId + 1 & "} {incr i} {")
        PrintLine(1, "puts $stress [eleResponse $i  stresses]")
        PrintLine(1, "}")
        PrintLine(1, "close $stress")
    End Sub
    ''' <summary>
    ''' Reads back the two files from recordResultsOPENSEES. Line n of each file belongs to
    ''' slabnodes(n) or slabElements(n), because the Tcl loops ran in ascending id order and the ids
    ''' are consecutive in list order.
    ''' </summary>
    Public Sub importOutputOPENSEES(ByRef pilegroupid As Integer, ByRef tclsaveDir As String, ByRef stg As String)
        ' Clears displacements first so a repeated import does not append to old values.
        PileCapResults.Dx.Clear()
        PileCapResults.Dy.Clear()
        PileCapResults.Dz.Clear()
        Dim debug As Boolean = debugLateralAnalysis
        ModMain.WaitFileToOpen(tclsaveDir & "dispPilegroupFEM" & pilegroupid & "stg" & stg & ".txt", 0.1, 1.5)
        ModMain.WaitIfFileExists(tclsaveDir & "dispPilegroupFEM" & pilegroupid & "stg" & stg & ".txt", 0.1, 1.5)
        Dim fname As String = tclsaveDir & "dispPilegroupFEM" & pilegroupid & "stg" & stg & ".txt"
        Dim file_reader As New System.IO.StreamReader(fname)
        Dim i As Integer = 0
        Try
        While Not file_reader.EndOfStream
            ' Split on spaces with empty entries removed, so runs of spaces act as one separator.
            ' The first three values are the translations, scaled by ConvLD; any further values on
            ' the line are not read.
            Dim SplitLine() As String = file_reader.ReadLine().Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
            PileCapResults.Dx.Add(CDbl(SplitLine(0)) * MOD_3D_Project.GeneralInfo().ConvLD)
            PileCapResults.Dy.Add(CDbl(SplitLine(1)) * MOD_3D_Project.GeneralInfo().ConvLD)
            PileCapResults.Dz.Add(CDbl(SplitLine(2)) * MOD_3D_Project.GeneralInfo().ConvLD)
            i = i + 1
        End While
        Finally
            file_reader.Dispose()
        End Try
        ' Min and max are computed only after the whole list is read.
        PileCapResults.getDuMinMax()
        ModMain.WaitFileToOpen(tclsaveDir & "stressPilegroupFEM" & pilegroupid & "stg" & stg & ".txt", 0.1, 1.5)
        ModMain.WaitIfFileExists(tclsaveDir & "stressPilegroupFEM" & pilegroupid & "stg" & stg & ".txt", 0.1, 1.5)
        fname = tclsaveDir & "stressPilegroupFEM" & pilegroupid & "stg" & stg & ".txt"
        file_reader = New System.IO.StreamReader(fname)
        i = 0
        Try
        While Not file_reader.EndOfStream
            ' Each line holds 32 values in four groups of eight, group k going to index k of each
            ' array; for example index 8 starts group 1 and index 24 starts group 3.
            Dim SplitLine() As String = file_reader.ReadLine().Split(New String() {" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
            ' linear triangle(per point) --->  sig11,sig22,sig12,M11,M22,M12,Q1,Q2
            slabElements(i).Stiffness11(0) = CDbl(SplitLine(0))
            slabElements(i).Stiffness22(0) = CDbl(SplitLine(1))
            slabElements(i).Stiffness12(0) = CDbl(SplitLine(2))
            slabElements(i).Membrane11(0) = CDbl(SplitLine(3))
            slabElements(i).Membrane22(0) = CDbl(SplitLine(4))
            slabElements(i).Membrane12(0) = CDbl(SplitLine(5))
            slabElements(i).ShearForce1(0) = CDbl(SplitLine(6))
            slabElements(i).ShearForce2(0) = CDbl(SplitLine(7))
            slabElements(i).Stiffness11(1) = CDbl(SplitLine(8))
            slabElements(i).Stiffness22(1) = CDbl(SplitLine(9))
            slabElements(i).Stiffness12(1) = CDbl(SplitLine(10))
            slabElements(i).Membrane11(1) = CDbl(SplitLine(11))
            slabElements(i).Membrane22(1) = CDbl(SplitLine(12))
            slabElements(i).Membrane12(1) = CDbl(SplitLine(13))
            slabElements(i).ShearForce1(1) = CDbl(SplitLine(14))
            slabElements(i).ShearForce2(1) = CDbl(SplitLine(15))
            slabElements(i).Stiffness11(2) = CDbl(SplitLine(16))
            slabElements(i).Stiffness22(2) = CDbl(SplitLine(17))
            slabElements(i).Stiffness12(2) = CDbl(SplitLine(18))
            slabElements(i).Membrane11(2) = CDbl(SplitLine(19))
            slabElements(i).Membrane22(2) = CDbl(SplitLine(20))
            slabElements(i).Membrane12(2) = CDbl(SplitLine(21))
            slabElements(i).ShearForce1(2) = CDbl(SplitLine(22))
            slabElements(i).ShearForce2(2) = CDbl(SplitLine(23))
            slabElements(i).Stiffness11(3) = CDbl(SplitLine(24))
            slabElements(i).Stiffness22(3) = CDbl(SplitLine(25))
            slabElements(i).Stiffness12(3) = CDbl(SplitLine(26))
            slabElements(i).Membrane11(3) = CDbl(SplitLine(27))
            slabElements(i).Membrane22(3) = CDbl(SplitLine(28))
            slabElements(i).Membrane12(3) = CDbl(SplitLine(29))
            slabElements(i).ShearForce1(3) = CDbl(SplitLine(30))
            slabElements(i).ShearForce2(3) = CDbl(SplitLine(31))
            ' Called once per element, after all four groups are set.
            slabElements(i).allocateStressesandRotate()
            i = i + 1
        End While
        Finally
            file_reader.Dispose()
        End Try
        ' Smoothing needs every element's stresses, so it runs after the loop.
        PileCapResults.SmoothingStresses(slabnodes, slabElements)
        PileCapResults.getStressMinMax()
        ' Import output from push over pile groups
        If MOD_3D_Project.DesignSections(nDesignSection).Stages(stg).GeneralInfo.LateralAssume.AnalysisType = MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions.AnalysisType_PushOver Then
            ' Import output from push over pile groups (as a result of the piles constructed and initiated reactions) 'list of list    first list (pile groups) second point of few lists containing the unbalanced forces for each pile and for each pushover step
            ModMain.WaitFileToOpen(tclsaveDir & "PushOverOut.out", 0.1, 1.5)
            ' Only for pushover analysis: waits for PushOverOut.out, then reads the pile group
            ' forces into PileCapResults.
            ModMain.WaitIfFileExists(tclsaveDir & "PushOverOut.out", 0.1, 1.5)
            OpenSeesOperator.getPushoverFYpilegroup(tclsaveDir, PileCapResults, 0)
        End If
    End Sub
    ''' <summary>
    ''' Builds a 3D prism of the slab. With n slab nodes, vertices 0 to n-1 form the top face at z +
    ''' h and n to 2n-1 the bottom face at z. The global SLabFEMresults picks the plotted quantity,
    ''' and the result replaces graphicObject3D.
    ''' </summary>
    Public Sub updateGraphics(ByRef ShowResults As Boolean, ByRef stg As Integer)
        Dim mesh3d As New GraphicsObjectInt 'default as non appear mesh
        mesh3d.renderingStyle = 1
        ' SLabFEMresults 0 means no result plot.
        If SLabFEMresults = 0 Then 'no results
            mesh3d.PlotGraphicsType = 0
        Else
            mesh3d.PlotGraphicsType = 1
        End If
        ' Maps a slab node id to its vertex index. It is sized by the last node's id, which is the
        ' largest because ids ascend.
        Dim gidtomeshid(slabnodes(slabnodes.Count - 1).id) As Integer 'mesh3d id and graphics id is the index of arrays iN (vectices, texcoord, colors use three coordinates(3tids) for a single vector
        ' Three floats per vertex for 2n vertices; texcoords hold two per vertex, hence 4n.
        mesh3d.vertices = System.Array.CreateInstance(GetType(Single), 6 * slabnodes.count) 'coordinates,·normals,·texcoords,·colors x,y,z, x,y,z,
        mesh3d.Wirevertices = System.Array.CreateInstance(GetType(Single), 6 * slabnodes.count)
        mesh3d.colors = System.Array.CreateInstance(GetType(Single), 6 * slabnodes.count)
        mesh3d.texcoords = System.Array.CreateInstance(GetType(Single), 4 * slabnodes.count)
        Dim count As Integer = 0
        Dim counttextcoord As Integer = 0
        For i = 0 To slabnodes.count - 1
            mesh3d.vertices(count) = slabnodes(i).x
            mesh3d.vertices(count + 1) = slabnodes(i).y
            mesh3d.vertices(count + 2) = slabnodes(i).z + h
            mesh3d.Wirevertices(count) = slabnodes(i).x
            mesh3d.Wirevertices(count + 1) = slabnodes(i).y
            mesh3d.Wirevertices(count + 2) = slabnodes(i).z + h
            count = count + 3
            gidtomeshid(slabnodes(i).id) = i
        Next
        ' Second pass writes the bottom face in the same node order, so node i's bottom vertex is
        ' i + n.
        For i = 0 To slabnodes.count - 1
            mesh3d.vertices(count) = slabnodes(i).x
            mesh3d.vertices(count + 1) = slabnodes(i).y
            mesh3d.vertices(count + 2) = slabnodes(i).z
            mesh3d.Wirevertices(count) = slabnodes(i).x
            mesh3d.Wirevertices(count + 1) = slabnodes(i).y
            mesh3d.Wirevertices(count + 2) = slabnodes(i).z
            count = count + 3
        Next
        'coloring
        count = 0
        counttextcoord = 0
        ' Modes 1 to 8 read Dx, Dy, Dz, q1, q2, m11, m22 and Reaction at index i. The vertex
        ' colour ends up white, and the value reaches the renderer as the u texture coordinate
        ' from getColorBarPosition. Any other mode gives light grey and u 0.
        For i = 0 To slabnodes.count - 1
            Dim colorg As Color
            Dim xp As Double
            If SLabFEMresults = 1 Then
                colorg = Coloring.getColor(PileCapResults.Dx(i), PileCapResults.Dxmin, PileCapResults.Dxmax, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.Dx(i), PileCapResults.Dxmin, PileCapResults.Dxmax, False)
            ElseIf SLabFEMresults = 2 Then
                colorg = Coloring.getColor(PileCapResults.Dy(i), PileCapResults.Dymin, PileCapResults.Dymax, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.Dy(i), PileCapResults.Dymin, PileCapResults.Dymax, False)
            ElseIf SLabFEMresults = 3 Then
                colorg = Coloring.getColor(PileCapResults.Dz(i), PileCapResults.Dzmin, PileCapResults.Dzmax, True)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.Dz(i), PileCapResults.Dzmin, PileCapResults.Dzmax, True)
            ElseIf SLabFEMresults = 4 Then
                colorg = Coloring.getColor(PileCapResults.q1(i), PileCapResults.q1min, PileCapResults.q1max, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.q1(i), PileCapResults.q1min, PileCapResults.q1max, False)
            ElseIf SLabFEMresults = 5 Then
                colorg = Coloring.getColor(PileCapResults.q2(i), PileCapResults.q2min, PileCapResults.q2max, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.q2(i), PileCapResults.q2min, PileCapResults.q2max, False)
            ElseIf SLabFEMresults = 6 Then
                colorg = Coloring.getColor(PileCapResults.m11(i), PileCapResults.m11min, PileCapResults.m11max, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.m11(i), PileCapResults.m11min, PileCapResults.m11max, False)
            ElseIf SLabFEMresults = 7 Then
                colorg = Coloring.getColor(PileCapResults.m22(i), PileCapResults.m22min, PileCapResults.m22max, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.m22(i), PileCapResults.m22min, PileCapResults.m22max, False)
            ElseIf SLabFEMresults = 8 Then
                colorg = Coloring.getColor(PileCapResults.Reaction(i), PileCapResults.Recmin, PileCapResults.Recmax, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.Reaction(i), PileCapResults.Recmin, PileCapResults.Recmax, False)
            Else
                xp = 0
                colorg = System.Drawing.Color.LightGray ' for top side
            End If
            mesh3d.colors(count) = colorg.R / 255
            mesh3d.colors(count + 1) = colorg.G / 255
            mesh3d.colors(count + 2) = colorg.B / 255
            ' u is clamped to the range 0.01 to 0.99 and v is fixed at 1; a position of 1.2
            ' becomes 0.99 and -0.1 becomes 0.01.
            mesh3d.texcoords(counttextcoord) = Math.Min(Math.Max(xp, 0.01), 0.99)
            mesh3d.texcoords(counttextcoord + 1) = 1

            ' Same colour and texture value for the node's bottom vertex, offset by n vertices,
            ' which is 3n floats or 2n texcoords.
            mesh3d.colors(count + 3 * slabnodes.count) = colorg.R / 255
            mesh3d.colors(count + 1 + 3 * slabnodes.count) = colorg.G / 255
            mesh3d.colors(count + 2 + 3 * slabnodes.count) = colorg.B / 255
            mesh3d.texcoords(counttextcoord + 2 * slabnodes.count) = Math.Min(Math.Max(xp, 0.01), 0.99)
            mesh3d.texcoords(counttextcoord + 1 + 2 * slabnodes.count) = 1
            count = count + 3
            counttextcoord = counttextcoord + 2
        Next
        ' Eight triangles per element, 24 indices: top, bottom, and two per side for the three
        ' sides.
        mesh3d.indices = System.Array.CreateInstance(GetType(Integer), 4 * 3 * 2 * slabElements.Count)
        count = 0
        ' Example with n 10 and nodes at vertex indices 0, 1, 2: top (0,1,2), bottom (10,11,12),
        ' side 1-2 as (10,11,1) and (10,1,0).
        For i = 0 To slabElements.Count - 1
            'top
            mesh3d.indices(count) = gidtomeshid(slabElements(i).Node1.id)
            mesh3d.indices(count + 1) = gidtomeshid(slabElements(i).Node2.id)
            mesh3d.indices(count + 2) = gidtomeshid(slabElements(i).Node3.id)
            'bottom
            mesh3d.indices(count + 3) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count 'anticlockwise orientation because in open3mod top render is not visible due to cull face 
            mesh3d.indices(count + 4) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.indices(count + 5) = gidtomeshid(slabElements(i).Node3.id) + slabnodes.Count
            'sides
            'side 1-2
            mesh3d.indices(count + 6) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.indices(count + 7) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.indices(count + 8) = gidtomeshid(slabElements(i).Node2.id)
            mesh3d.indices(count + 9) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.indices(count + 10) = gidtomeshid(slabElements(i).Node2.id)
            mesh3d.indices(count + 11) = gidtomeshid(slabElements(i).Node1.id)
            'side 1-3
            mesh3d.indices(count + 12) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.indices(count + 13) = gidtomeshid(slabElements(i).Node3.id) + slabnodes.Count
            mesh3d.indices(count + 14) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.indices(count + 15) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.indices(count + 16) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.indices(count + 17) = gidtomeshid(slabElements(i).Node1.id)
            'side 2-3
            mesh3d.indices(count + 18) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.indices(count + 19) = gidtomeshid(slabElements(i).Node3.id) + slabnodes.Count
            mesh3d.indices(count + 20) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.indices(count + 21) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.indices(count + 22) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.indices(count + 23) = gidtomeshid(slabElements(i).Node2.id)
            count = count + 24
        Next
        'wires
        mesh3d.Wirecolors = System.Array.CreateInstance(GetType(Single), 6 * slabnodes.count)
        ' Nine lines per element, 18 indices: three top edges, three bottom edges and three
        ' verticals joining each top vertex to its bottom vertex.
        mesh3d.Wireindices = System.Array.CreateInstance(GetType(Integer), 2 * 3 * 3 * slabElements.Count)
        count = 0
        For i = 0 To slabElements.Count - 1
            mesh3d.Wireindices(count) = gidtomeshid(slabElements(i).Node1.id)
            mesh3d.Wireindices(count + 1) = gidtomeshid(slabElements(i).Node2.id)
            mesh3d.Wireindices(count + 2) = gidtomeshid(slabElements(i).Node2.id)
            mesh3d.Wireindices(count + 3) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.Wireindices(count + 4) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.Wireindices(count + 5) = gidtomeshid(slabElements(i).Node1.id)
            mesh3d.Wireindices(count + 6) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.Wireindices(count + 7) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.Wireindices(count + 8) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.Wireindices(count + 9) = gidtomeshid(slabElements(i).Node3.id) + slabnodes.Count
            mesh3d.Wireindices(count + 10) = gidtomeshid(slabElements(i).Node3.id) + slabnodes.Count
            mesh3d.Wireindices(count + 11) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.Wireindices(count + 12) = gidtomeshid(slabElements(i).Node1.id)
            mesh3d.Wireindices(count + 13) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.Wireindices(count + 14) = gidtomeshid(slabElements(i).Node2.id)
            mesh3d.Wireindices(count + 15) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.Wireindices(count + 16) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.Wireindices(count + 17) = gidtomeshid(slabElements(i).Node3.id) + slabnodes.Count
            count = count + 18
        Next
        ' Replaces the previous object rather than updating it.
        graphicObject3D = mesh3d
    End Sub
    ''' <summary>
    ''' Same prism as updateGraphics, with each vertex moved by scale times its displacement, so
    ''' importOutputOPENSEES must already have filled Dx, Dy and Dz with one entry per slab node.
    ''' Example: scale 100 and Dz -0.002 lower both faces at that node by 0.2.
    ''' </summary>
    Public Sub updateGraphicsDeformed(ByRef ShowResults As Boolean, ByRef stg As Integer, ByRef scale As Double)
        Dim mesh3d As New GraphicsObjectInt 'default as non appear mesh
        mesh3d.renderingStyle = 1
        If SLabFEMresults = 0 Then 'no results
            mesh3d.PlotGraphicsType = 0
        Else
            mesh3d.PlotGraphicsType = 1
        End If
        Dim gidtomeshid(slabnodes(slabnodes.Count - 1).id) As Integer 'mesh3d id and graphics id is the index of arrays iN (vectices, texcoord, colors use three coordinates(3tids) for a single vector
        mesh3d.vertices = System.Array.CreateInstance(GetType(Single), 6 * slabnodes.count) 'coordinates,·normals,·texcoords,·colors x,y,z, x,y,z,
        mesh3d.Wirevertices = System.Array.CreateInstance(GetType(Single), 6 * slabnodes.count)
        mesh3d.colors = System.Array.CreateInstance(GetType(Single), 6 * slabnodes.count)
        mesh3d.texcoords = System.Array.CreateInstance(GetType(Single), 4 * slabnodes.count)
        Dim count As Integer = 0
        Dim counttextcoord As Integer = 0
        For i = 0 To slabnodes.count - 1
            ' Displacement index i matches slabnodes(i) because the results file was read in node
            ' order.
            mesh3d.vertices(count) = slabnodes(i).x + scale * PileCapResults.Dx(i)
            mesh3d.vertices(count + 1) = slabnodes(i).y + scale * PileCapResults.Dy(i)
            mesh3d.vertices(count + 2) = slabnodes(i).z + h + scale * PileCapResults.Dz(i)
            mesh3d.Wirevertices(count) = slabnodes(i).x + scale * PileCapResults.Dx(i)
            mesh3d.Wirevertices(count + 1) = slabnodes(i).y + scale * PileCapResults.Dy(i)
            mesh3d.Wirevertices(count + 2) = slabnodes(i).z + h + scale * PileCapResults.Dz(i)
            count = count + 3
            gidtomeshid(slabnodes(i).id) = i
        Next
        For i = 0 To slabnodes.count - 1
            mesh3d.vertices(count) = slabnodes(i).x + scale * PileCapResults.Dx(i)
            mesh3d.vertices(count + 1) = slabnodes(i).y + scale * PileCapResults.Dy(i)
            mesh3d.vertices(count + 2) = slabnodes(i).z + scale * PileCapResults.Dz(i)
            mesh3d.Wirevertices(count) = slabnodes(i).x + scale * PileCapResults.Dx(i)
            mesh3d.Wirevertices(count + 1) = slabnodes(i).y + scale * PileCapResults.Dy(i)
            mesh3d.Wirevertices(count + 2) = slabnodes(i).z + scale * PileCapResults.Dz(i)
            count = count + 3
        Next
        'coloring
        count = 0
        counttextcoord = 0
        For i = 0 To slabnodes.count - 1
            Dim colorg As Color
            Dim xp As Double
            If SLabFEMresults = 1 Then
                colorg = Coloring.getColor(PileCapResults.Dx(i), PileCapResults.Dxmin, PileCapResults.Dxmax, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.Dx(i), PileCapResults.Dxmin, PileCapResults.Dxmax, False)
            ElseIf SLabFEMresults = 2 Then
                colorg = Coloring.getColor(PileCapResults.Dy(i), PileCapResults.Dymin, PileCapResults.Dymax, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.Dy(i), PileCapResults.Dymin, PileCapResults.Dymax, False)
            ElseIf SLabFEMresults = 3 Then
                colorg = Coloring.getColor(PileCapResults.Dz(i), PileCapResults.Dzmin, PileCapResults.Dzmax, True)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.Dz(i), PileCapResults.Dzmin, PileCapResults.Dzmax, True)
            ElseIf SLabFEMresults = 4 Then
                colorg = Coloring.getColor(PileCapResults.q1(i), PileCapResults.q1min, PileCapResults.q1max, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.q1(i), PileCapResults.q1min, PileCapResults.q1max, False)
            ElseIf SLabFEMresults = 5 Then
                colorg = Coloring.getColor(PileCapResults.q2(i), PileCapResults.q2min, PileCapResults.q2max, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.q2(i), PileCapResults.q2min, PileCapResults.q2max, False)
            ElseIf SLabFEMresults = 6 Then
                colorg = Coloring.getColor(PileCapResults.m11(i), PileCapResults.m11min, PileCapResults.m11max, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.m11(i), PileCapResults.m11min, PileCapResults.m11max, False)
            ElseIf SLabFEMresults = 7 Then
                colorg = Coloring.getColor(PileCapResults.m22(i), PileCapResults.m22min, PileCapResults.m22max, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.m22(i), PileCapResults.m22min, PileCapResults.m22max, False)
            ElseIf SLabFEMresults = 8 Then
                colorg = Coloring.getColor(PileCapResults.Reaction(i), PileCapResults.Recmin, PileCapResults.Recmax, False)
                colorg = System.Drawing.Color.White
                xp = Coloring.getColorBarPosition(PileCapResults.Reaction(i), PileCapResults.Recmin, PileCapResults.Recmax, False)
            Else
                xp = 0
                colorg = System.Drawing.Color.LightGray ' for top side
            End If
            mesh3d.colors(count) = colorg.R / 255
            mesh3d.colors(count + 1) = colorg.G / 255
            mesh3d.colors(count + 2) = colorg.B / 255
            mesh3d.texcoords(counttextcoord) = Math.Min(Math.Max(xp, 0.01), 0.99)
            mesh3d.texcoords(counttextcoord + 1) = 1

            mesh3d.colors(count + 3 * slabnodes.count) = colorg.R / 255
            mesh3d.colors(count + 1 + 3 * slabnodes.count) = colorg.G / 255
            mesh3d.colors(count + 2 + 3 * slabnodes.count) = colorg.B / 255
            mesh3d.texcoords(counttextcoord + 2 * slabnodes.count) = Math.Min(Math.Max(xp, 0.01), 0.99)
            mesh3d.texcoords(counttextcoord + 1 + 2 * slabnodes.count) = 1
            count = count + 3
            counttextcoord = counttextcoord + 2
        Next
        mesh3d.indices = System.Array.CreateInstance(GetType(Integer), 4 * 3 * 2 * slabElements.Count)
        count = 0
        For i = 0 To slabElements.Count - 1
            'top
            mesh3d.indices(count) = gidtomeshid(slabElements(i).Node1.id)
            mesh3d.indices(count + 1) = gidtomeshid(slabElements(i).Node2.id)
            mesh3d.indices(count + 2) = gidtomeshid(slabElements(i).Node3.id)
            'bottom
            mesh3d.indices(count + 3) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count 'anticlockwise orientation because in open3mod top render is not visible due to cull face 
            mesh3d.indices(count + 4) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.indices(count + 5) = gidtomeshid(slabElements(i).Node3.id) + slabnodes.Count
            'sides
            'side 1-2
            mesh3d.indices(count + 6) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.indices(count + 7) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.indices(count + 8) = gidtomeshid(slabElements(i).Node2.id)
            mesh3d.indices(count + 9) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.indices(count + 10) = gidtomeshid(slabElements(i).Node2.id)
            mesh3d.indices(count + 11) = gidtomeshid(slabElements(i).Node1.id)
            'side 1-3
            mesh3d.indices(count + 12) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.indices(count + 13) = gidtomeshid(slabElements(i).Node3.id) + slabnodes.Count
            mesh3d.indices(count + 14) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.indices(count + 15) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.indices(count + 16) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.indices(count + 17) = gidtomeshid(slabElements(i).Node1.id)
            'side 2-3
            mesh3d.indices(count + 18) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.indices(count + 19) = gidtomeshid(slabElements(i).Node3.id) + slabnodes.Count
            mesh3d.indices(count + 20) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.indices(count + 21) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.indices(count + 22) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.indices(count + 23) = gidtomeshid(slabElements(i).Node2.id)
            count = count + 24
        Next
        'wires
        mesh3d.Wirecolors = System.Array.CreateInstance(GetType(Single), 6 * slabnodes.count)
        mesh3d.Wireindices = System.Array.CreateInstance(GetType(Integer), 2 * 3 * 3 * slabElements.Count)
        count = 0
        For i = 0 To slabElements.Count - 1
            mesh3d.Wireindices(count) = gidtomeshid(slabElements(i).Node1.id)
            mesh3d.Wireindices(count + 1) = gidtomeshid(slabElements(i).Node2.id)
            mesh3d.Wireindices(count + 2) = gidtomeshid(slabElements(i).Node2.id)
            mesh3d.Wireindices(count + 3) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.Wireindices(count + 4) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.Wireindices(count + 5) = gidtomeshid(slabElements(i).Node1.id)
            mesh3d.Wireindices(count + 6) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.Wireindices(count + 7) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.Wireindices(count + 8) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.Wireindices(count + 9) = gidtomeshid(slabElements(i).Node3.id) + slabnodes.Count
            mesh3d.Wireindices(count + 10) = gidtomeshid(slabElements(i).Node3.id) + slabnodes.Count
            mesh3d.Wireindices(count + 11) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.Wireindices(count + 12) = gidtomeshid(slabElements(i).Node1.id)
            mesh3d.Wireindices(count + 13) = gidtomeshid(slabElements(i).Node1.id) + slabnodes.Count
            mesh3d.Wireindices(count + 14) = gidtomeshid(slabElements(i).Node2.id)
            mesh3d.Wireindices(count + 15) = gidtomeshid(slabElements(i).Node2.id) + slabnodes.Count
            mesh3d.Wireindices(count + 16) = gidtomeshid(slabElements(i).Node3.id)
            mesh3d.Wireindices(count + 17) = gidtomeshid(slabElements(i).Node3.id) + slabnodes.Count
            count = count + 18
        Next
        graphicObject3D = mesh3d
    End Sub
    ''' <summary>
    ''' Draws the wireframe before the filled mesh.
    ''' </summary>
    Public Sub rendergraphics()
        graphicObject3D.drawWire()
        graphicObject3D.drawgraphicsAuto()
    End Sub
    ''' <summary>
    ''' Fills each triangle in plan with a gradient: each corner is coloured from its node's value
    ''' and the centre from the mean of the three. slabfemresults picks the quantity, numbered 1 to
    ''' 8 as in updateGraphics. Result lists are indexed by node id minus the first slab node id.
    ''' </summary>
    Friend Sub Plot(ByRef Myxo As Double, ByRef Myyo As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Sclp As Double, ByRef g As Graphics, ByRef slabfemresults As Integer)


        For i = 0 To slabElements.Count - 1
            Dim ptpoly(2) As Point
            ' Maps model x and y to pixels, flipping y because screen y grows downward. Example:
            ' Xmin 0, Ymax 10, Sclp 20, Myxo 50 and Myyo 30 put node (2,3) at (90,170); Point
            ' fields are integers, so values are rounded.
            ptpoly(0).X = Myxo + (slabElements(i).Node1.x - MyG.Xmin) * Sclp
            ptpoly(0).Y = Myyo + (MyG.Ymax - slabElements(i).Node1.y) * Sclp
            ptpoly(1).X = Myxo + (slabElements(i).Node2.x - MyG.Xmin) * Sclp
            ptpoly(1).Y = Myyo + (MyG.Ymax - slabElements(i).Node2.y) * Sclp
            ptpoly(2).X = Myxo + (slabElements(i).Node3.x - MyG.Xmin) * Sclp
            ptpoly(2).Y = Myyo + (MyG.Ymax - slabElements(i).Node3.y) * Sclp
            Using g2 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
            g2.AddLines(ptpoly)
            g2.CloseFigure()
            ' Any exception while building or filling this triangle's brush is caught; that
            ' triangle is left unfilled and the loop goes on.
            Try
                Using Br As Drawing2D.PathGradientBrush = New Drawing2D.PathGradientBrush(g2)
                If slabfemresults = 1 Then
                    Dim min As Double = PileCapResults.Dxmin
                    Dim max As Double = PileCapResults.Dxmax
                    ' Example: first slab node id 101 and a corner id 104 read index 3.
                    Dim val1 As Double = PileCapResults.Dx(slabElements(i).Node1.id - slabnodes(0).id)
                    Dim val2 As Double = PileCapResults.Dx(slabElements(i).Node2.id - slabnodes(0).id)
                    Dim val3 As Double = PileCapResults.Dx(slabElements(i).Node3.id - slabnodes(0).id)
                    Dim cols() As System.Drawing.Color = New System.Drawing.Color() {Coloring.getColor(val1, min, max, False),
                                                                    Coloring.getColor(val2, min, max, False),
                                                                    Coloring.getColor(val3, min, max, False)}
                    Br.CenterColor = Coloring.getColor((val1 + val2 + val3) / 3, min, max, False)
                    Br.SurroundColors = cols
                ElseIf slabfemresults = 2 Then
                    Dim min As Double = PileCapResults.Dymin
                    Dim max As Double = PileCapResults.Dymax
                    Dim val1 As Double = PileCapResults.Dy(slabElements(i).Node1.id - slabnodes(0).id)
                    Dim val2 As Double = PileCapResults.Dy(slabElements(i).Node2.id - slabnodes(0).id)
                    Dim val3 As Double = PileCapResults.Dy(slabElements(i).Node3.id - slabnodes(0).id)
                    Dim cols() As System.Drawing.Color = New System.Drawing.Color() {Coloring.getColor(val1, min, max, False),
                                                                    Coloring.getColor(val2, min, max, False),
                                                                    Coloring.getColor(val3, min, max, False)}
                    Br.CenterColor = Coloring.getColor((val1 + val2 + val3) / 3, min, max, False)
                    Br.SurroundColors = cols
                ElseIf slabfemresults = 3 Then
                    Dim min As Double = PileCapResults.Dzmin
                    Dim max As Double = PileCapResults.Dzmax
                    Dim val1 As Double = PileCapResults.Dz(slabElements(i).Node1.id - slabnodes(0).id)
                    Dim val2 As Double = PileCapResults.Dz(slabElements(i).Node2.id - slabnodes(0).id)
                    Dim val3 As Double = PileCapResults.Dz(slabElements(i).Node3.id - slabnodes(0).id)
                    Dim cols() As System.Drawing.Color = New System.Drawing.Color() {Coloring.getColor(val1, min, max, False),
                                                                    Coloring.getColor(val2, min, max, False),
                                                                    Coloring.getColor(val3, min, max, False)}
                    Br.CenterColor = Coloring.getColor((val1 + val2 + val3) / 3, min, max, False)
                    Br.SurroundColors = cols
                ElseIf slabfemresults = 4 Then
                    Dim min As Double = PileCapResults.q1min
                    Dim max As Double = PileCapResults.q1max
                    Dim val1 As Double = PileCapResults.q1(slabElements(i).Node1.id - slabnodes(0).id)
                    Dim val2 As Double = PileCapResults.q1(slabElements(i).Node2.id - slabnodes(0).id)
                    Dim val3 As Double = PileCapResults.q1(slabElements(i).Node3.id - slabnodes(0).id)
                    Dim cols() As System.Drawing.Color = New System.Drawing.Color() {Coloring.getColor(val1, min, max, False),
                                                                    Coloring.getColor(val2, min, max, False),
                                                                    Coloring.getColor(val3, min, max, False)}
                    Br.CenterColor = Coloring.getColor((val1 + val2 + val3) / 3, min, max, False)
                    Br.SurroundColors = cols
                ElseIf slabfemresults = 5 Then
                    Dim min As Double = PileCapResults.q2min
                    Dim max As Double = PileCapResults.q2max
                    Dim val1 As Double = PileCapResults.q2(slabElements(i).Node1.id - slabnodes(0).id)
                    Dim val2 As Double = PileCapResults.q2(slabElements(i).Node2.id - slabnodes(0).id)
                    Dim val3 As Double = PileCapResults.q2(slabElements(i).Node3.id - slabnodes(0).id)
                    Dim cols() As System.Drawing.Color = New System.Drawing.Color() {Coloring.getColor(val1, min, max, False),
                                                                    Coloring.getColor(val2, min, max, False),
                                                                    Coloring.getColor(val3, min, max, False)}
                    Br.CenterColor = Coloring.getColor((val1 + val2 + val3) / 3, min, max, False)
                    Br.SurroundColors = cols
                ElseIf slabfemresults = 6 Then
                    Dim min As Double = PileCapResults.m11min
                    Dim max As Double = PileCapResults.m11max
                    Dim val1 As Double = PileCapResults.m11(slabElements(i).Node1.id - slabnodes(0).id)
                    Dim val2 As Double = PileCapResults.m11(slabElements(i).Node2.id - slabnodes(0).id)
                    Dim val3 As Double = PileCapResults.m11(slabElements(i).Node3.id - slabnodes(0).id)
                    Dim cols() As System.Drawing.Color = New System.Drawing.Color() {Coloring.getColor(val1, min, max, False),
                                                                    Coloring.getColor(val2, min, max, False),
                                                                    Coloring.getColor(val3, min, max, False)}
                    Br.CenterColor = Coloring.getColor((val1 + val2 + val3) / 3, min, max, False)
                    Br.SurroundColors = cols
                ElseIf slabfemresults = 7 Then
                    Dim min As Double = PileCapResults.m22min
                    Dim max As Double = PileCapResults.m22max
                    Dim val1 As Double = PileCapResults.m22(slabElements(i).Node1.id - slabnodes(0).id)
                    Dim val2 As Double = PileCapResults.m22(slabElements(i).Node2.id - slabnodes(0).id)
                    Dim val3 As Double = PileCapResults.m22(slabElements(i).Node3.id - slabnodes(0).id)
                    Dim cols() As System.Drawing.Color = New System.Drawing.Color() {Coloring.getColor(val1, min, max, False),
                                                                    Coloring.getColor(val2, min, max, False),
                                                                    Coloring.getColor(val3, min, max, False)}
                    Br.CenterColor = Coloring.getColor((val1 + val2 + val3) / 3, min, max, False)
                    Br.SurroundColors = cols
                ElseIf slabfemresults = 8 Then
                    ' min and max are passed in reverse order for reactions, so the colour scale
                    ' runs the other way from the other modes.
                    Dim max As Double = PileCapResults.Recmax
                    Dim min As Double = PileCapResults.Recmin
                    Dim val1 As Double = PileCapResults.Reaction(slabElements(i).Node1.id - slabnodes(0).id)
                    Dim val2 As Double = PileCapResults.Reaction(slabElements(i).Node2.id - slabnodes(0).id)
                    Dim val3 As Double = PileCapResults.Reaction(slabElements(i).Node3.id - slabnodes(0).id)
                    Dim cols() As System.Drawing.Color = New System.Drawing.Color() {Coloring.getColor(val1, max, min, False),
                                                                    Coloring.getColor(val2, max, min, False),
                                                                    Coloring.getColor(val3, max, min, False)}
                    Br.CenterColor = Coloring.getColor((val1 + val2 + val3) / 3, max, min, False)
                    Br.SurroundColors = cols
                End If
                g.FillPath(Br, g2)
                End Using
            Catch ex As Exception

            End Try
            End Using
        Next
    End Sub
    ''' <summary>
    ''' Outlines each triangle in black at its undeformed plan position, using the same pixel
    ''' mapping as Plot.
    ''' </summary>
    Friend Sub PlotOriginal(ByRef Myxo As Double, ByRef Myyo As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Sclp As Double, ByRef g As Graphics)

        For i = 0 To slabElements.Count - 1
            Dim ptpoly(2) As Point
            ptpoly(0).X = Myxo + (slabElements(i).Node1.x - MyG.Xmin) * Sclp
            ptpoly(0).Y = Myyo + (MyG.Ymax - slabElements(i).Node1.y) * Sclp
            ptpoly(1).X = Myxo + (slabElements(i).Node2.x - MyG.Xmin) * Sclp
            ptpoly(1).Y = Myyo + (MyG.Ymax - slabElements(i).Node2.y) * Sclp
            ptpoly(2).X = Myxo + (slabElements(i).Node3.x - MyG.Xmin) * Sclp
            ptpoly(2).Y = Myyo + (MyG.Ymax - slabElements(i).Node3.y) * Sclp
            Dim g2 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
            g2.AddLines(ptpoly)
            g2.CloseFigure()
            g.DrawPath(Pens.Black, g2)
        Next
    End Sub
    ''' <summary>
    ''' Outlines triangles at x + scale*Dx and y + scale*Dy. Dy is subtracted inside the flipped y
    ''' mapping, so a positive Dy moves a corner up the screen.
    ''' </summary>
    Friend Sub PlotDeformedMesh(ByRef Myxo As Double, ByRef Myyo As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Sclp As Double, ByRef g As Graphics, ByRef scale As Double)
        For i = 0 To slabElements.Count - 1
            Dim ptpoly(2) As Point
            ptpoly(0).X = Myxo + (slabElements(i).Node1.x + scale * PileCapResults.Dx(slabElements(i).Node1.id - slabnodes(0).id) - MyG.Xmin) * Sclp
            ptpoly(0).Y = Myyo + (MyG.Ymax - slabElements(i).Node1.y - scale * PileCapResults.Dy(slabElements(i).Node1.id - slabnodes(0).id)) * Sclp
            ptpoly(1).X = Myxo + (slabElements(i).Node2.x + scale * PileCapResults.Dx(slabElements(i).Node2.id - slabnodes(0).id) - MyG.Xmin) * Sclp
            ptpoly(1).Y = Myyo + (MyG.Ymax - slabElements(i).Node2.y - scale * PileCapResults.Dy(slabElements(i).Node2.id - slabnodes(0).id)) * Sclp
            ptpoly(2).X = Myxo + (slabElements(i).Node3.x + scale * PileCapResults.Dx(slabElements(i).Node3.id - slabnodes(0).id) - MyG.Xmin) * Sclp
            ptpoly(2).Y = Myyo + (MyG.Ymax - slabElements(i).Node3.y - scale * PileCapResults.Dy(slabElements(i).Node3.id - slabnodes(0).id)) * Sclp
            Dim g2 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
            g2.AddLines(ptpoly)
            g2.CloseFigure()
            g.DrawPath(Pens.SlateGray, g2)
        Next
    End Sub
    ''' <summary>
    ''' Interpolates Dz at (xc,yc) from the first triangle that PointInTriangle accepts, weighting
    ''' its three nodal values by the K1, K2 and K3 it returns. Example: weights 0.2, 0.3, 0.5 and
    ''' Dz -1, -2, -3 give -2.3. A point in no triangle returns 0, the same as a true zero.
    ''' </summary>
    Public Function getDZslabValue(ByRef MyN As Integer, ByRef xc As Double, ByRef yc As Double)
        Dim K1, K2, K3 As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(xc, yc, K1, K2, K3) Then
                Return K1 * PileCapResults.Dz(slabElements(i).Node1.id - slabnodes(0).id) + K2 * PileCapResults.Dz(slabElements(i).Node2.id - slabnodes(0).id) + K3 * PileCapResults.Dz(slabElements(i).Node3.id - slabnodes(0).id)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Same lookup as getDZslabValue, reading m11.
    ''' </summary>
    Public Function getMxslabValue(ByRef MyN As Integer, ByRef xc As Double, ByRef yc As Double)
        Dim K1, K2, K3 As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(xc, yc, K1, K2, K3) Then
                Return K1 * PileCapResults.m11(slabElements(i).Node1.id - slabnodes(0).id) + K2 * PileCapResults.m11(slabElements(i).Node2.id - slabnodes(0).id) + K3 * PileCapResults.m11(slabElements(i).Node3.id - slabnodes(0).id)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Same lookup as getDZslabValue, reading m22.
    ''' </summary>
    Public Function getMyslabValue(ByRef MyN As Integer, ByRef xc As Double, ByRef yc As Double)
        Dim K1, K2, K3 As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(xc, yc, K1, K2, K3) Then
                Return K1 * PileCapResults.m22(slabElements(i).Node1.id - slabnodes(0).id) + K2 * PileCapResults.m22(slabElements(i).Node2.id - slabnodes(0).id) + K3 * PileCapResults.m22(slabElements(i).Node3.id - slabnodes(0).id)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Same lookup as getDZslabValue, reading q1.
    ''' </summary>
    Public Function getQxslabValue(ByRef MyN As Integer, ByRef xc As Double, ByRef yc As Double)
        Dim K1, K2, K3 As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(xc, yc, K1, K2, K3) Then
                Return K1 * PileCapResults.q1(slabElements(i).Node1.id - slabnodes(0).id) + K2 * PileCapResults.q1(slabElements(i).Node2.id - slabnodes(0).id) + K3 * PileCapResults.q1(slabElements(i).Node3.id - slabnodes(0).id)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Same lookup as getDZslabValue, reading q2; it also returns 0 outside every triangle.
    ''' </summary>
    Public Function getQyslabValue(ByRef MyN As Integer, ByRef xc As Double, ByRef yc As Double)
        Dim K1, K2, K3 As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(xc, yc, K1, K2, K3) Then
                Return K1 * PileCapResults.q2(slabElements(i).Node1.id - slabnodes(0).id) + K2 * PileCapResults.q2(slabElements(i).Node2.id - slabnodes(0).id) + K3 * PileCapResults.q2(slabElements(i).Node3.id - slabnodes(0).id)
            End If
        Next
        Return 0
    End Function
End Class
