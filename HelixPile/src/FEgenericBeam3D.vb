''' <summary>
''' Models one straight 3D beam or pile between a start and an end point and turns it into a chain
''' of Euler beam elements for a staged finite-element model. Setup calls store section data,
''' offsets, loads and connections. addMesh and contructnodes_Edgepoints_additionalConnectionPoints
''' then decide where nodes fall: either at mesh nodes lying on the segment, or at the end points
''' plus connection, load and displacement points. ConstructModel sorts those nodes outward from the
''' start point, chains consecutive pairs into elements, builds the soil interface and attaches
''' loads; ConstructInterfaces then links the other components. record and recordStage write the
''' model and its per-stage changes, Import and ImportStress read element end forces back, and the
''' Get functions and graphics methods interpolate and draw those results along the beam using the
''' shared local axes ex, ey and ez.
''' </summary>
Public Class FEgenericBeam3D
    Public tag As String
    Public xs, ys, zs As Double 'beam's start node
    Public xf, yf, zf As Double 'beam's end node
    Public theta As Double 'beam's inclination angle
    Public L As Double 'beam's length
    Public offsetXs, offsetYs, offsetZs As Double
    Public offsetXf, offsetYf, offsetZf As Double
    ''' <summary>
    ''' One flag per construction stage, indexed by the stage number that recordStage receives. Its
    ''' upper bound also sizes IsPrestressed in the constructor.
    ''' </summary>
    Public isActive() As Boolean
    Public E, G, A, Iy, Iz, J As Double
    Public WarpingConstant As Double
    Public IsInelastic As Boolean
    Public FiberSectionId As Integer
    Public Pointloads As New List(Of FEpointload3D)
    Public PointImposedDisps As New List(Of FEpointImposedDisp3D)
    ''' <summary>
    ''' Stays True until AddPrestressAtInstallation is called. While it is False, ConstructModel
    ''' adds a cable element in parallel with each beam element, and record, recordStage and the
    ''' import methods also handle those cables.
    ''' </summary>
    Public IgnorePrestress As Boolean = True
    ''' <summary>
    ''' Same length as isActive. AddPrestressAtInstallation sets at most one entry, and recordStage
    ''' writes the prestress force only in that stage.
    ''' </summary>
    Public IsPrestressed() As Boolean
    Public PrestressFoce As Double
    ''' <summary>
    ''' Chooses how nodes are found. MeshType_lineSeg takes every mesh node lying on the segment.
    ''' MeshType_EdgePoints takes the two end points plus the points gathered in
    ''' AdditionalConnectionNodes.
    ''' </summary>
    Public MeshType As Integer
    Public Const MeshType_EdgePoints As Integer = 0
    Public Const MeshType_lineSeg As Integer = 1
    Public Line As FEline3D      'element's line segment
    ''' <summary>
    ''' Only set by addMeshRefinement. addMesh adds an edge refinement field only while this is
    ''' True.
    ''' </summary>
    Dim addMeshRefinementOption As Boolean = False
    Dim meshrefinement As Double
    Dim geotol As Double 'node tolerance handed in by ConstructModel, read by getNode
    ' Connection kinds, numbered as the connection classes' own constants: 1 translational
    ' (hinged; the soil connection's 3-DOF springs), 2 elastic springs.
    Public Enum FEconnectionTYpe
        Hinged = 1
        elasticConnection = 2
    End Enum
    ''' <summary>
    ''' Each connection entry is built with this beam's tag first. ConstructInterfaces later
    ''' resolves the partner's tag through the model importer.
    ''' </summary>
    Public beamToBeamConnections As New List(Of ConnectionBeamToBeam)
    Public beamToShellConnections As New List(Of ConnectionBeamToShell)
    Public EmbbededinSoil As Boolean = False
    Public ConnectionSoil As connectionBeamToSoil
    Public beamToSpringConnections As New List(Of ConnectionBeamToFixedSpring)
    ''' <summary>
    ''' After ConstructModel this holds the beam's own nodes, ordered by distance from the start
    ''' point. Element i joins entries i and i+1, and the Get functions rely on that ordering.
    ''' </summary>
    Public beamNodes As New List(Of FEnode3D)
    ''' <summary>
    ''' Filled before node construction with interior points where other beams, springs, loads or
    ''' imposed displacements meet an EdgePoints beam. Exact duplicates and the two end points are
    ''' never stored.
    ''' </summary>
    Public AdditionalConnectionNodes As New List(Of FEnode3D)
    Public beamElements As New List(Of FEbeamEuler3D)
    ''' <summary>
    ''' Stays empty unless prestress is active. It then holds one cable per beam element over the
    ''' same node pair, numbered after all beam elements.
    ''' </summary>
    Public axialElements As New List(Of FEcable3D)
    Public WallSegmentTag As String = ""
    Public GraphicsSection As Graphics3DbeamSection
    Dim GraphicsBody As GraphicsObjectInt
    Dim GraphicsinternalForces As New List(Of GraphicsObjectInt)
    Dim GraphicsinternalForcesOpacity As New List(Of GraphicsObjectInt)
    Dim labelsQ As New List(Of DigitalText)
    Dim labelsMNQ As New List(Of GenText3D)
    ''' <summary>
    ''' ex, ey and ez are the local axes computed by calcLocalCoordinates. They are passed to
    ''' body-load output, to force import and to the shear and moment queries, so they must be
    ''' current before those calls.
    ''' </summary>
    Dim ex(2) As Double
    Dim ey(2) As Double
    Dim ez(2) As Double
    Public Sub New(ByRef tag As String, ByRef MeshType As Integer, ByRef xs As Double, ByRef ys As Double, ByRef zs As Double, ByRef xf As Double, ByRef yf As Double, ByRef zf As Double,
                   ByRef isactive() As Boolean, ByRef GraphicsSection As Graphics3DbeamSection, ByRef EmbbededinSoil As Boolean)
        Me.tag = tag
        Me.xs = xs
        Me.ys = ys
        Me.zs = zs
        Me.xf = xf
        Me.yf = yf
        Me.zf = zf
        Me.MeshType = MeshType
        Me.EmbbededinSoil = EmbbededinSoil
        ' ConnectionSoil is only created when the beam is embedded. Every later use is guarded by
        ' EmbbededinSoil, so ConnectionSoil may stay Nothing for free beams.
        If EmbbededinSoil = True Then
            ConnectionSoil = New connectionBeamToSoil(Me.tag, FEconnectionTYpe.Hinged)
        End If
        Me.Line = New FEline3D(xs, ys, zs, xf, yf, zf)
        Me.isActive = isactive
        Me.GraphicsSection = GraphicsSection
        ' The straight-line length from start to end point. The result interpolation and the
        ' offset interpolation in the graphics methods divide by it.
        Me.L = Math.Sqrt((xf - xs) ^ 2 + (yf - ys) ^ 2 + (zf - zs) ^ 2)
        ' ReDim gives one False entry per stage, matching isActive index for index, so
        ' IsPrestressed(stg) is valid for every stage recordStage can receive.
        ReDim IsPrestressed(isActive.GetUpperBound(0))
        ' theta is still 0 here, so the axes use the unrotated reference. ModifyProperties
        ' recomputes them once a rotation angle is known.
        calcLocalCoordinates()
    End Sub
    ''' <summary>
    ''' Setting the flag to False keeps any earlier ConnectionSoil object, but every use checks the
    ''' flag first, so that object is then ignored. Setting it to True again creates a fresh hinged
    ''' soil connection.
    ''' </summary>
    Public Sub ConnectionToSoil(ByRef EmbbededinSoil As Boolean)
        Me.EmbbededinSoil = EmbbededinSoil
        If EmbbededinSoil = True Then
            ConnectionSoil = New connectionBeamToSoil(Me.tag, FEconnectionTYpe.Hinged)
        End If
    End Sub
    ''' <summary>
    ''' Switches the beam to the prestressed layout, which makes ConstructModel build
    ''' beam-plus-cable pairs, so this must be called before ConstructModel.
    ''' </summary>
    Public Sub AddPrestressAtInstallation(ByRef PrestressFoce As Double)
        IgnorePrestress = False
        Me.PrestressFoce = PrestressFoce
        ' Only the first active stage is flagged, because Exit Sub leaves at the first hit.
        ' Example: isActive {False, True, True} sets only IsPrestressed(1). If no stage is active,
        ' nothing is flagged even though IgnorePrestress is now False.
        For i As Integer = 0 To isActive.GetUpperBound(0)
            If isActive(i) = True Then
                IsPrestressed(i) = True
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds the local axes from the end points and theta. ex points from start to end. ey comes
    ''' from a reference direction projected off ex and then rotated by theta about ex. ez is the
    ''' cross product of ey and ex.
    ''' </summary>
    Public Sub calcLocalCoordinates()
        ' Recomputed from the coordinates rather than taken from L. Double division does not
        ' throw, so a zero-length beam yields NaN or infinite axes.
        Dim beamLength As Double = Math.Sqrt((xf - xs) ^ 2 + (yf - ys) ^ 2 + (zf - zs) ^ 2)
        '-----local x axis unit vector----
        ex(0) = (xf - xs) / beamLength
        ex(1) = (yf - ys) / beamLength
        ex(2) = (zf - zs) / beamLength
        '----local z direction---
        Dim ezl(2) As Double
        ' The reference direction is (0,0,-1). It is projected onto the plane normal to ex to give
        ' the unrotated ey.
        ezl(2) = -1
        ' For an exactly vertical beam the downward reference is parallel to ex, and projecting it
        ' would give a zero vector. The reference is therefore swapped to (-1,0,0). The test is
        ' exact, so a nearly vertical beam keeps (0,0,-1).
        If ex(0) = 0 And ex(1) = 0 And (ex(2) = 1 Or ex(2) = -1) Then
            ezl(0) = -1
            ezl(2) = 0
        End If
        If theta = 0 Then
            ' Subtracting the part along ex leaves ey perpendicular to ex without rescaling it.
            ' Example: ex = (1,0,0) gives ey = (0,0,-1). ex = (0.6,0,0.8) gives dot = -0.8 and ey
            ' = (0.48,0,-0.36), whose length is 0.6.
            ey(0) = ezl(0) - ex(0) * dotproduct3D(ezl, ex)
            ey(1) = ezl(1) - ex(1) * dotproduct3D(ezl, ex)
            ey(2) = ezl(2) - ex(2) * dotproduct3D(ezl, ex)
            ez = crossproduct3D(ey, ex)
        Else
            ' N is the same projected reference as in the theta = 0 branch. It is then rotated
            ' about the unit axis ex by the angle theta, in radians because Math.Cos and Math.Sin
            ' are used.
            Dim dot As Double = dotproduct3D(ezl, ex)
            Dim Nx As Double = ezl(0) - ex(0) * dot
            Dim Ny As Double = ezl(1) - ex(1) * dot
            Dim Nz As Double = ezl(2) - ex(2) * dot
            Dim C As Double = Math.Cos(theta)
            Dim S As Double = Math.Sin(theta)
            Dim ux As Double = ex(0)
            Dim uy As Double = ex(1)
            Dim uz As Double = ex(2)
            ' Rodrigues rotation: N cos(theta) + (ex × N) sin(theta) + ex (ex·N)(1 − cos(theta)).
            ' N is already perpendicular to ex, so the last term is zero apart from rounding, and
            ' ey stays perpendicular to the beam.
            ey(0) = Nx * C + (uy * Nz - uz * Ny) * S + ux * (ux * Nx + uy * Ny + uz * Nz) * (1 - C)
            ey(1) = Ny * C + (uz * Nx - ux * Nz) * S + uy * (ux * Nx + uy * Ny + uz * Nz) * (1 - C)
            ey(2) = Nz * C + (ux * Ny - uy * Nx) * S + uz * (ux * Nx + uy * Ny + uz * Nz) * (1 - C)
            ez = crossproduct3D(ey, ex)
        End If
    End Sub
    ''' <summary>
    ''' Selects an elastic section. ConstructModel then builds elements from A, E, G, Iy, Iz and J.
    ''' The axes are recomputed because theta may have changed.
    ''' </summary>
    Public Sub ModifyProperties(ByRef E As Double, ByRef G As Double, ByRef A As Double, ByRef Iy As Double, ByRef Iz As Double, ByRef J As Double, ByRef theta As Double, ByRef gw As Double)
        Me.IsInelastic = False
        Me.E = E
        Me.G = G
        Me.A = A
        Me.Iy = Iy
        Me.Iz = Iz
        Me.J = J
        Me.theta = theta
        Me.WarpingConstant = gw
        calcLocalCoordinates()
    End Sub
    ''' <summary>
    ''' Selects a fiber section referenced by its id. The elastic constants are left as they were
    ''' but are not used while IsInelastic is True and prestress is ignored.
    ''' </summary>
    Public Sub ModifyProperties(ByRef fibersectionid As Integer, ByRef theta As Double, ByRef gw As Double)
        Me.IsInelastic = True
        Me.FiberSectionId = fibersectionid
        Me.theta = theta
        Me.WarpingConstant = gw
        calcLocalCoordinates()
    End Sub
    ''' <summary>
    ''' The spring's point (x, y, z) later becomes an additional node on EdgePoints beams, so it
    ''' should lie on this beam's segment.
    ''' </summary>
    Public Sub addBeamToFixedSpringConnection(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef isactive() As Boolean, ByRef uniaxialMats() As Integer)
        beamToSpringConnections.Add(New ConnectionBeamToFixedSpring(tag, x, y, z, isactive, uniaxialMats))
    End Sub
    ''' <summary>
    ''' A spring link to another beam, given by tag, with three translational and three rotational
    ''' stiffnesses. It is stored as an elasticConnection.
    ''' </summary>
    Public Sub addBeamToBeamConnectionSprings(ByRef beamtag As String, ByRef kx As Double, ByRef ky As Double, ByRef kz As Double, ByRef krx As Double, ByRef kry As Double, ByRef krz As Double)
        beamToBeamConnections.Add(New ConnectionBeamToBeam(tag, beamtag, FEconnectionTYpe.elasticConnection, kx, ky, kz, krx, kry, krz))
    End Sub
    ''' <summary>
    ''' The connectionType is passed through as an integer, so it takes the numbering of
    ''' FEconnectionTYpe (1 hinged, 2 elastic).
    ''' </summary>
    Public Sub addBeamToBeamConnection(ByRef beamtag As String, ByRef connectionType As Integer)
        beamToBeamConnections.Add(New ConnectionBeamToBeam(tag, beamtag, connectionType))
    End Sub
    Public Sub addBeamToSlabConnection(ByRef shelltag As String, ByRef connectionType As Integer, ByRef kx As Double, ByRef ky As Double, ByRef kz As Double, ByRef krx As Double, ByRef kry As Double, ByRef krz As Double)
        beamToShellConnections.Add(New ConnectionBeamToShell(tag, shelltag, kx, ky, kz, krx, kry, krz))
    End Sub
    Public Sub addBeamToSlabConnection(ByRef shelltag As String, ByRef connectionType As Integer)
        beamToShellConnections.Add(New ConnectionBeamToShell(tag, shelltag, connectionType))
    End Sub
    Public Sub ModifyOffset(ByRef offsetXs As Double, ByRef offsetYs As Double, ByRef offsetZs As Double, ByRef offsetXf As Double, ByRef offsetYf As Double, ByRef offsetZf As Double)
        Me.offsetXs = offsetXs
        Me.offsetYs = offsetYs
        Me.offsetZs = offsetZs
        Me.offsetXf = offsetXf
        Me.offsetYf = offsetYf
        Me.offsetZf = offsetZf
    End Sub
    ''' <summary>
    ''' The mesh size to be used near this beam. addMesh only applies it where it is finer than the
    ''' importer's lsoil size.
    ''' </summary>
    Public Sub addMeshRefinement(ByRef meshrefinement As Double)
        addMeshRefinementOption = True
        Me.meshrefinement = meshrefinement
    End Sub
    ''' <summary>
    ''' Exact floating-point equality with either end point, with no tolerance, so a point computed
    ''' slightly off an end returns False.
    ''' </summary>
    Public Function PointOnEdges(ByRef xo As Double, ByRef yo As Double, ByRef zo As Double) As Boolean
        If xo = xs And yo = ys And zo = zs Then
            Return True
        ElseIf xo = xf And yo = yf And zo = zf Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Sub AddPointLoad(ByRef pointload As FEpointload3D)
        Me.Pointloads.Add(pointload)
    End Sub
    Public Sub AddPointImposedDisp(ByRef pointImposedDIsp As FEpointImposedDisp3D)
        Me.PointImposedDisps.Add(pointImposedDIsp)
    End Sub
    ''' <summary>
    ''' Feeds this beam's geometry to the mesher before meshing. A lineSeg beam inserts its whole
    ''' segment, plus the points of its loads and imposed displacements, so mesh nodes fall on it.
    ''' An EdgePoints beam inserts only its two end points.
    ''' </summary>
    Friend Sub addMesh(ByRef mesh3D As Gmsh3D)
        If MeshType = MeshType_lineSeg Then
            mesh3D.addLineInVolume(xs, ys, zs, xf, yf, zf)
            For i As Integer = 0 To Pointloads.Count - 1
                Pointloads(i).addMesh(mesh3D)
            Next
            For i As Integer = 0 To PointImposedDisps.Count - 1
                PointImposedDisps(i).addMesh(mesh3D)
            Next
        ElseIf MeshType = MeshType_EdgePoints Then
            mesh3D.addgetPointInVolume(xs, ys, zs)
            mesh3D.addgetPointInVolume(xf, yf, zf)
        End If
        ' The refinement field is only added when it would refine, that is when lsoil exceeds the
        ' requested size. Its id is the current field count plus one, so ids stay consecutive.
        If addMeshRefinementOption And mesh3D.lsoil > meshrefinement Then
            mesh3D.meshEdgeFields.Add(New MeshFieldedge3D(mesh3D.meshEdgeFields.Count + 1, xs, ys, zs, xf, yf, zf, meshrefinement, mesh3D.lsoil, meshrefinement * 1, 1 * mesh3D.lsoil))
        End If
    End Sub
    ''' <summary>
    ''' Must run on the meshed model, because the soil connection searches the importer's Nodes2 for
    ''' the soil side of the interface.
    ''' </summary>
    Friend Sub locateSoilInterface(ByRef mesh3D As FeModelImporter)
        If EmbbededinSoil = True Then
            Me.ConnectionSoil.locateSoilInterface(Me, mesh3D.Nodes2)
        End If
    End Sub
    ''' <summary>
    ''' Builds the nodes, then the elements joining consecutive sorted nodes, then the soil
    ''' interface, and finally attaches loads to nodes. NodeId and EleId are ByRef counters, so ids
    ''' run on from the previous component. geotol is kept for getNode.
    ''' </summary>
    Public Sub ConstructModel(ByRef mesh3D As Gmsh3D, ByRef nodes As List(Of FEnode3D), ByRef NodeId As Integer, ByRef EleId As Integer, ByRef geotol As Double)
        Me.geotol = geotol
        If MeshType = MeshType_lineSeg Then
            ' Both node builders leave beamNodes sorted from the start point, which the element
            ' loop below needs.
            ConstructNodes_lineseg(mesh3D, nodes, NodeId, EleId, geotol)
        ElseIf MeshType = MeshType_EdgePoints Then
            ConstructNodes_EdgePoints(mesh3D, nodes, NodeId, EleId, geotol)
        End If
        '------Connectivity
        If IgnorePrestress = True Then
            ' N nodes give N−1 elements with ids EleId+1, EleId+2 and so on. Example: EleId = 10
            ' and 4 nodes give elements 11, 12 and 13, leaving EleId = 13.
            For i As Integer = 0 To beamNodes.Count - 2
                If IsInelastic = True Then
                    beamElements.Add(New FEbeamEuler3D(EleId + 1, beamNodes(i), beamNodes(i + 1),
                             FiberSectionId, theta,
                             WarpingConstant))
                Else
                    beamElements.Add(New FEbeamEuler3D(EleId + 1, beamNodes(i), beamNodes(i + 1),
                         A, E, G, Iy, Iz, J, theta,
                         WarpingConstant))
                End If
                EleId = EleId + 1
            Next
        Else
            ' In prestress mode the beam element gets 100 times the area and each cable gets the
            ' plain A and E on the same node pair. Example: EleId = 10 and 4 nodes give beams
            ' 11–13, then cables 14–16.
            For i As Integer = 0 To beamNodes.Count - 2
                beamElements.Add(New FEbeamEuler3D(EleId + 1, beamNodes(i), beamNodes(i + 1),
                         100 * A, E, G, Iy, Iz, J, theta,
                         WarpingConstant))
                EleId = EleId + 1
            Next
            For i As Integer = 0 To beamNodes.Count - 2
                axialElements.Add(New FEcable3D(EleId + 1, beamNodes(i), beamNodes(i + 1),
                         A, E))
                EleId = EleId + 1
            Next
        End If
        If Me.EmbbededinSoil Then
            ' Runs after the elements exist, so the interface can use beamNodes. It continues
            ' numbering from EleId, which it receives ByRef.
            ConnectionSoil.CreateInterface(Me, EleId)
        End If
        For i As Integer = 0 To Pointloads.Count - 1
            ' Loads and imposed displacements find their node among this beam's nodes only, so
            ' their points must coincide with nodes created above.
            Me.Pointloads(i).FindNode(Me.beamNodes)
        Next
        For i As Integer = 0 To PointImposedDisps.Count - 1
            Me.PointImposedDisps(i).FindNode(Me.beamNodes)
        Next
    End Sub
    ''' <summary>
    ''' Node ids are handed out in creation order: start, then each additional node, then end.
    ''' Example: NodeId = 20 with one additional node gives ids 21 (start), 22 and 23 (end), leaving
    ''' NodeId = 23.
    ''' </summary>
    Public Sub ConstructNodes_EdgePoints(ByRef mesh3D As Gmsh3D, ByRef nodes As List(Of FEnode3D), ByRef NodeId As Integer, ByRef EleId As Integer, ByRef geotol As Double)
        Me.beamNodes.Add(New FEnode3D(NodeId + 1, xs, ys, zs, 6))
        NodeId = NodeId + 1
        '----Additional
        For i As Integer = 0 To AdditionalConnectionNodes.Count - 1
            Me.beamNodes.Add(New FEnode3D(NodeId + 1,
                                          AdditionalConnectionNodes(i).x,
                                          AdditionalConnectionNodes(i).y,
                                          AdditionalConnectionNodes(i).z, 6))
            NodeId = NodeId + 1
        Next
        Me.beamNodes.Add(New FEnode3D(NodeId + 1, xf, yf, zf, 6))
        NodeId = NodeId + 1
        ' With keepIds = True the coordinates are sorted but the ids stay in place, so ids rise
        ' along the beam from start to end. Example: ids 21, 22, 23 at positions start,
        ' end-adjacent, end keep that order while coordinates move into distance order.
        NodeSortBydistance(xs, ys, zs, beamNodes, True)
        For i As Integer = 0 To beamNodes.Count - 1
            ' The copies produced by the sort are what enter the global node list, so the sort
            ' must come before this loop.
            nodes.Add(beamNodes(i))
        Next
    End Sub
    ''' <summary>
    ''' Ignores a point that is already stored or that equals either end point, all by exact
    ''' coordinate equality. Connections, loads and displacements at the same spot therefore share
    ''' one node.
    ''' </summary>
    Public Sub AddAdditionalConnectionNode(ByRef node As FEnode3D)
        For i As Integer = 0 To AdditionalConnectionNodes.Count - 1
            If AdditionalConnectionNodes(i).x = node.x And AdditionalConnectionNodes(i).y = node.y And AdditionalConnectionNodes(i).z = node.z Then
                Exit Sub
            End If
        Next
        If node.x = xs And node.y = ys And node.z = zs Then
        ElseIf node.x = xf And node.y = yf And node.z = zf Then
        Else
            Me.AdditionalConnectionNodes.Add(node)
        End If
    End Sub
    ''' <summary>
    ''' Only EdgePoints beams need this step. It collects interior points where something attaches,
    ''' so that ConstructNodes_EdgePoints can split the beam there. It must run before
    ''' ConstructModel on both beams of each connection.
    ''' </summary>
    Friend Sub contructnodes_Edgepoints_additionalConnectionPoints(ByRef mesh3D As FeModelImporter)
        If MeshType = MeshType_EdgePoints Then
            For i As Integer = 0 To beamToBeamConnections.Count - 1
                Dim beam2 As FEgenericBeam3D = mesh3D.getComponent(beamToBeamConnections(i).Beam2Tag)
                ' Only partner beams that are themselves EdgePoints are handled here. A lineSeg
                ' partner gets its nodes from the mesh instead.
                If beam2.MeshType = 0 Then
                    ' If the two beams share an end point, a node already exists there on both
                    ' beams and nothing is added.
                    If (xs = beam2.xs And ys = beam2.ys And zs = beam2.zs) Or
                    (xf = beam2.xs And yf = beam2.ys And zf = beam2.zs) Then
                    ElseIf (xs = beam2.xf And ys = beam2.yf And zs = beam2.zf) Or
                    (xf = beam2.xf And yf = beam2.yf And zf = beam2.zf) Then
                    Else
                        ' The four cases are tried in order and only the first match adds a node.
                        ' Either a partner end lies inside this beam and splits it, or one of this
                        ' beam's ends lies inside the partner and is pushed onto the partner's
                        ' list.
                        If Line.isInLineSegment(beam2.xs, beam2.ys, beam2.zs) Then
                            Dim nod As New FEnode3D(0, beam2.xs, beam2.ys, beam2.zs, 6)
                            AddAdditionalConnectionNode(nod)
                        ElseIf Line.isInLineSegment(beam2.xf, beam2.yf, beam2.zf) Then
                            Dim nod As New FEnode3D(0, beam2.xf, beam2.yf, beam2.zf, 6)
                            AddAdditionalConnectionNode(nod)
                        ElseIf beam2.Line.isInLineSegment(xs, ys, zs) Then
                            Dim nod As New FEnode3D(0, xs, ys, zs, 6)
                            beam2.AddAdditionalConnectionNode(nod)
                        ElseIf beam2.Line.isInLineSegment(xf, yf, zf) Then
                            Dim nod As New FEnode3D(0, xf, yf, zf, 6)
                            beam2.AddAdditionalConnectionNode(nod)
                        End If
                    End If


                End If
            Next
            ' Spring, load and imposed-displacement points become nodes. Their FindNode and
            ' interface calls later need a node at exactly that point.
            For i As Integer = 0 To beamToSpringConnections.Count - 1
                Dim nod As New FEnode3D(0, beamToSpringConnections(i).xc, beamToSpringConnections(i).yc, beamToSpringConnections(i).zc, 6)
                AddAdditionalConnectionNode(nod)
            Next
            For i As Integer = 0 To Pointloads.Count - 1
                Dim nod As New FEnode3D(0, Pointloads(i).x, Pointloads(i).y, Pointloads(i).z, 6)
                AddAdditionalConnectionNode(nod)
            Next
            For i As Integer = 0 To PointImposedDisps.Count - 1
                Dim nod As New FEnode3D(0, PointImposedDisps(i).x, PointImposedDisps(i).y, PointImposedDisps(i).z, 6)
                AddAdditionalConnectionNode(nod)
            Next
        End If
    End Sub
    ''' <summary>
    ''' The node ids follow the scan order of the mesh nodes, and keepIds = True then reassigns them
    ''' by position, so ids rise from start to end.
    ''' </summary>
    Public Sub ConstructNodes_lineseg(ByRef mesh3D As Gmsh3D, ByRef nodes As List(Of FEnode3D), ByRef NodeId As Integer, ByRef EleId As Integer, ByRef geotol As Double)
        constructNodes(mesh3D, NodeId, geotol)
        NodeSortBydistance(xs, ys, zs, beamNodes, True)

        For i As Integer = 0 To beamNodes.Count - 1
            nodes.Add(beamNodes(i))
        Next
    End Sub
    ''' <summary>
    ''' Scans every mesh node, which costs one isInLineSegment test per mesh node. The mesh node
    ''' order is arbitrary, so the result still needs sorting.
    ''' </summary>
    Public Sub constructNodes(ByRef mesh3D As Gmsh3D, ByRef NodeId As Integer, ByRef geotol As Double)
        For i As Integer = 0 To mesh3D.nodes.Count - 1
            If Line.isInLineSegment(mesh3D.nodes(i).x, mesh3D.nodes(i).y, mesh3D.nodes(i).z) Then
                beamNodes.Add(New FEnode3D(NodeId + 1, mesh3D.nodes(i).x, mesh3D.nodes(i).y, mesh3D.nodes(i).z, 6))
                NodeId = NodeId + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Matches a node when each coordinate lies within geotol, so the test is a box rather than a
    ''' sphere. geotol is set only in ConstructModel. If no node matches, a message box is shown and
    ''' -1 is returned.
    ''' </summary>
    Public Function getNode(ByRef x As Double, ByRef y As Double, ByRef z As Double)
        For i As Integer = 0 To beamNodes.Count - 1
            If Math.Abs(beamNodes(i).x - x) <= geotol And Math.Abs(beamNodes(i).y - y) <= geotol And Math.Abs(beamNodes(i).z - z) <= geotol Then
                Return beamNodes(i)
            End If
        Next
        MsgBox("No defined segmentation node at specified point" & Me.tag)
        Return -1
    End Function
    ''' <summary>
    ''' Insertion sort by distance from (xo, yo, zo) on copies of the nodes. The caller's list is
    ''' replaced by the copies because the parameter is ByRef, while the original objects are left
    ''' unchanged. Ndof is copied but never moved.
    ''' </summary>
    Public Sub NodeSortBydistance(ByRef xo As Double, ByRef yo As Double, ByRef zo As Double, ByRef nodelist As List(Of FEnode3D), ByRef keepIds As Boolean)
        Dim newlist As New List(Of FEnode3D)
        For i As Integer = 0 To nodelist.Count - 1
            newlist.Add(New FEnode3D(nodelist(i).id, nodelist(i).x, nodelist(i).y, nodelist(i).z, nodelist(i).Ndof))
        Next
        ' Starts at index 1 because a single element is already sorted. The start node is at
        ' distance 0 and stays first.
        For i As Integer = 1 To newlist.Count - 1
            'distance
            Dim d As Double = Math.Sqrt((newlist(i).y - yo) ^ 2 + (newlist(i).x - xo) ^ 2 + (newlist(i).z - zo) ^ 2)
            Dim id As Integer
            ' When keepIds is True the ids are never moved, so each position keeps its original id
            ' and only the coordinates travel.
            If keepIds = False Then
                id = newlist(i).id
            End If
            Dim x As Double = newlist(i).x
            Dim y As Double = newlist(i).y
            Dim z As Double = newlist(i).z
            Dim j As Integer = i - 1
            Do Until j < 0
                ' The loop stops at the first earlier node that is not farther away, so nodes at
                ' equal distance keep their order. Example: distances 0, 5, 2 shift the node at 5
                ' up and place the node at 2 in slot 1, giving 0, 2, 5.
                If Math.Sqrt((newlist(j).y - yo) ^ 2 + (newlist(j).x - xo) ^ 2 + (newlist(j).z - zo) ^ 2) <= d Then
                    Exit Do
                End If
                newlist(j + 1).y = newlist(j).y
                If keepIds = False Then
                    newlist(j + 1).id = newlist(j).id
                End If
                newlist(j + 1).x = newlist(j).x
                newlist(j + 1).z = newlist(j).z
                j -= 1
            Loop
            newlist(j + 1).y = y
            newlist(j + 1).x = x
            newlist(j + 1).z = z
            If keepIds = False Then
                newlist(j + 1).id = id
            End If

        Next
        nodelist = newlist
    End Sub
    ''' <summary>
    ''' Runs after every component has built its nodes, because each interface needs the partner
    ''' component that getComponent returns. EleId keeps counting ByRef across all interfaces.
    ''' </summary>
    Friend Sub ConstructInterfaces(ByRef mesh3D As FeModelImporter, ByRef EleId As Integer)
        'beame kai opla
        For i As Integer = 0 To beamToShellConnections.Count - 1
            beamToShellConnections(i).createInterface(Me, mesh3D.getComponent(beamToShellConnections(i).ShellTag), EleId)
        Next
        For i As Integer = 0 To beamToBeamConnections.Count - 1
            beamToBeamConnections(i).createInterface(Me, mesh3D.getComponent(beamToBeamConnections(i).Beam2Tag), EleId)
        Next
        For i As Integer = 0 To beamToSpringConnections.Count - 1
            beamToSpringConnections(i).createInterface(Me, EleId)
        Next
    End Sub
    Public Sub checkWarnings(ByRef Warnings As List(Of String))
        For i As Integer = 0 To Me.beamNodes.Count - 2
            ' Flags only consecutive nodes that coincide exactly, since the squared distance can
            ' only be 0 at its smallest. Near-coincident nodes pass.
            If (beamNodes(i).x - beamNodes(i + 1).x) ^ 2 + (beamNodes(i).y - beamNodes(i + 1).y) ^ 2 + (beamNodes(i).z - beamNodes(i + 1).z) ^ 2 <= 0.0 Then
                Warnings.Add("Nodes overlap for beam: " & tag)
            End If
        Next
        For i As Integer = 0 To beamToBeamConnections.Count - 1
            beamToBeamConnections(i).checkWarnings(Warnings)
        Next
    End Sub
    ''' <summary>
    ''' Writes this beam's element definitions, then its cables only in prestress mode, then the
    ''' soil interface. Connection interfaces are written separately by recordInterfaces.
    ''' </summary>
    Public Sub record(ByRef outputfile As System.IO.StreamWriter)
        For i As Integer = 0 To beamElements.Count - 1
            beamElements(i).record(outputfile)
        Next
        If IgnorePrestress = False Then
            For i As Integer = 0 To axialElements.Count - 1
                axialElements(i).record(outputfile)
            Next
        End If
        If EmbbededinSoil Then
            ConnectionSoil.record(outputfile)
        End If
    End Sub
    Public Sub recordInterfaces(ByRef outputfile As System.IO.StreamWriter)
        For i As Integer = 0 To beamToShellConnections.Count - 1
            beamToShellConnections(i).record(outputfile)
        Next
        For i As Integer = 0 To beamToBeamConnections.Count - 1
            beamToBeamConnections(i).record(outputfile)
        Next
        For i As Integer = 0 To beamToSpringConnections.Count - 1
            beamToSpringConnections(i).record(outputfile)
        Next
    End Sub
    ''' <summary>
    ''' When the structure is disabled or inactive in this stage, one removal-style line is written
    ''' per beam element, per cable and per node. Otherwise, in prestress mode, each cable gets its
    ''' force only in the stage flagged in IsPrestressed. Body loads are written in every case.
    ''' </summary>
    Public Sub recordStage(ByRef outputfile As System.IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        If disablestruct = True Or isActive(stg) = False Then
            For i As Integer = 0 To beamElements.Count - 1
                outputfile.WriteLine("PROP_addBeam#" & beamElements(i).eleid)
            Next
            For i As Integer = 0 To axialElements.Count - 1
                outputfile.WriteLine("PROP_addBeam#" & axialElements(i).eleid)
            Next
            For i As Integer = 0 To beamNodes.Count - 1
                outputfile.WriteLine("PROP_addConcreteBeam#" & beamNodes(i).id)
            Next
        Else
            If IgnorePrestress = False Then
                For i As Integer = 0 To axialElements.Count - 1
                    If IsPrestressed(stg) = True Then
                        outputfile.WriteLine("PROP_addPrestressingCable#" & axialElements(i).eleid & "#" & PrestressFoce)
                    End If
                Next
            End If
        End If
        'Body Loads
        For i As Integer = 0 To beamElements.Count - 1
            ' ey and ez orient the body load, so calcLocalCoordinates must have run with the final
            ' theta.
            beamElements(i).recordBodyLoad(outputfile, ey, ez)
        Next
        If EmbbededinSoil Then
            ' Connections receive an 'active' flag, which is the negation of the disabled
            ' condition, while the point loads and imposed displacements below receive the
            ' disabled condition itself.
            ConnectionSoil.recordStage(stg, outputfile, (disablestruct Or isActive(stg) = False) = False)
        End If
        For i As Integer = 0 To beamToShellConnections.Count - 1
            beamToShellConnections(i).recordStage(stg, outputfile, (disablestruct Or isActive(stg) = False) = False)
        Next
        For i As Integer = 0 To beamToBeamConnections.Count - 1
            beamToBeamConnections(i).recordStage(outputfile, (disablestruct Or isActive(stg) = False) = False)
        Next
        For i As Integer = 0 To beamToSpringConnections.Count - 1
            beamToSpringConnections(i).recordStage(outputfile, stg, (disablestruct Or isActive(stg) = False) = False)
        Next
        For i As Integer = 0 To Pointloads.Count - 1
            Me.Pointloads(i).record(outputfile, stg, disablestruct Or isActive(stg) = False)
        Next
        For i As Integer = 0 To PointImposedDisps.Count - 1
            Me.PointImposedDisps(i).record(outputfile, stg, disablestruct Or isActive(stg) = False)
        Next
    End Sub
    Public Sub updateGraphics_Pre()
        ' The body is drawn between the end points shifted by their offsets, so the drawing can
        ' differ from the analysed axis.
        GraphicsBody = GraphicsSection.createGraphics(xs + offsetXs, ys + offsetYs, zs + offsetZs, xf + offsetXf, yf + offsetYf, zf + offsetZf)
    End Sub
    Public Sub renderGraphics_Pre()
        GraphicsBody.drawWire()
        GraphicsBody.drawGraphicsLight()
    End Sub
    Public Sub updateGraphics_Mesh()
        GraphicsBody = GraphicsSection.createGraphics(xs + offsetXs, ys + offsetYs, zs + offsetZs, xf + offsetXf, yf + offsetYf, zf + offsetZf)
    End Sub
    Public Sub renderGraphics_Mesh()
        GraphicsBody.drawWire()
        GraphicsBody.drawGraphicsLight()
    End Sub
    ''' <summary>
    ''' Result indices 0 to 5 draw force diagrams with labels. Higher indices colour the tubes by
    ''' value, and the diagram list is then cleared so that renderGraphics_Post skips it.
    ''' </summary>
    Public Sub updateGraphics_Post(ByRef beamResults As EulerBeamResults3D, ByRef resultIndex As Integer, ByRef showdeform As Boolean, ByRef deformscale As Double)
        Dim font As New font3D(0)
        font.load14Font()
        If resultIndex <= 5 Then
            updateGraphics_PostMNQ(beamResults, resultIndex, font, showdeform, deformscale)
        Else
            updateGraphics_PostContour(beamResults, resultIndex, showdeform, deformscale)
            Me.GraphicsinternalForcesOpacity.Clear()
        End If
    End Sub
    Public Sub updateGraphics_PostContour(ByRef beamResults As EulerBeamResults3D, ByRef resultIndex As Integer, ByRef showdeform As Boolean, ByRef deformscale As Double)
        GraphicsinternalForces.Clear()

        For i As Integer = 0 To Me.beamElements.Count - 1
            Dim value1 As Double
            Dim value2 As Double
            beamElements(i).getValue(value1, value2, resultIndex)
            Dim def_0 As Double = 0.0
            ' def_0 is a 0 or 1 switch, so nodal displacements times deformscale are added only
            ' when showdeform is set.
            If showdeform Then
                def_0 = 1.0
            End If

            ' r1 and r2 are the element end distances from the beam start. Dividing by L
            ' interpolates the offsets linearly. Example: offsetZs = 0, offsetZf = 0.2, L = 10 and
            ' r1 = 2.5 give zoffS = 0.05.
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            Dim xoffS As Double = offsetXs + (offsetXf - offsetXs) * r1 / L
            Dim yoffS As Double = offsetYs + (offsetYf - offsetYs) * r1 / L
            Dim zoffS As Double = offsetZs + (offsetZf - offsetZs) * r1 / L
            Dim xoffF As Double = offsetXs + (offsetXf - offsetXs) * r2 / L
            Dim yoffF As Double = offsetYs + (offsetYf - offsetYs) * r2 / L
            Dim zoffF As Double = offsetZs + (offsetZf - offsetZs) * r2 / L

            ' Each element becomes a tube coloured from its two end values by the results' colour
            ' scale.
            Me.GraphicsinternalForces.Add(GraphicsSection.createGraphicsColor(beamResults.getColor(value1, resultIndex), beamResults.getColor(value2, resultIndex),
                                                              beamElements(i).nodei.x + xoffS + def_0 * deformscale * beamElements(i).nodei.ux,
                                                              beamElements(i).nodei.y + yoffS + def_0 * deformscale * beamElements(i).nodei.uy,
                                                                beamElements(i).nodei.z + zoffS + def_0 * deformscale * beamElements(i).nodei.uz,
                                                                beamElements(i).nodej.x + xoffF + def_0 * deformscale * beamElements(i).nodej.ux,
                                                                beamElements(i).nodej.y + yoffF + def_0 * deformscale * beamElements(i).nodej.uy,
                                                                beamElements(i).nodej.z + zoffF + def_0 * deformscale * beamElements(i).nodej.uz))
        Next

    End Sub
    Public Sub updateGraphics_PostMNQ(ByRef beamResults As EulerBeamResults3D, ByRef resultIndex As Integer, ByRef font As font3D, ByRef showdeform As Boolean, ByRef deformscale As Double)
        GraphicsinternalForces.Clear()
        GraphicsinternalForcesOpacity.Clear()
        labelsQ.Clear()
        labelsMNQ.Clear()
        ' The diagram lists and labels are cleared first, so repeated calls replace the previous
        ' plot instead of adding to it.
        Dim def_0 As Double = 0.0
        If showdeform Then
            def_0 = 1.0
        End If
        For i As Integer = 0 To Me.beamElements.Count - 1
            Dim value1 As Double
            Dim value2 As Double
            beamElements(i).getValue(value1, value2, resultIndex)
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            Dim xoffS As Double = offsetXs + (offsetXf - offsetXs) * r1 / L
            Dim yoffS As Double = offsetYs + (offsetYf - offsetYs) * r1 / L
            Dim zoffS As Double = offsetZs + (offsetZf - offsetZs) * r1 / L
            Dim xoffF As Double = offsetXs + (offsetXf - offsetXs) * r2 / L
            Dim yoffF As Double = offsetYs + (offsetYf - offsetYs) * r2 / L
            Dim zoffF As Double = offsetZs + (offsetZf - offsetZs) * r2 / L

            Me.GraphicsinternalForces.Add(GraphicsSection.createGraphics(
                                                              beamElements(i).nodei.x + xoffS + def_0 * deformscale * beamElements(i).nodei.ux,
                                                              beamElements(i).nodei.y + yoffS + def_0 * deformscale * beamElements(i).nodei.uy,
                                                                beamElements(i).nodei.z + zoffS + def_0 * deformscale * beamElements(i).nodei.uz,
                                                                beamElements(i).nodej.x + xoffF + def_0 * deformscale * beamElements(i).nodej.ux,
                                                                beamElements(i).nodej.y + yoffF + def_0 * deformscale * beamElements(i).nodej.uy,
                                                                beamElements(i).nodej.z + zoffF + def_0 * deformscale * beamElements(i).nodej.uz))
            ' The scale factor is the length given by getLmnq divided by the largest absolute
            ' result, so the largest ordinate of any diagram is drawn at that length.
            beamElements(i).MNQplotMultiPoints(GraphicsinternalForcesOpacity, beamResults, value1, value2, {xoffS, yoffS, zoffS}, {xoffF, yoffF, zoffF}, CountryLookup.Project3D.ModelProperties.getLmnq() / beamResults.getMaxAbsValue(resultIndex),
                                               resultIndex, ex, ey, ez, beamResults.getColor(value1, resultIndex), beamResults.getColor(value2, resultIndex),
                                               labelsQ, labelsMNQ, font)
        Next

    End Sub
    ''' <summary>
    ''' Tubes are drawn opaque and diagrams at half opacity, followed by both kinds of labels.
    ''' </summary>
    Public Sub renderGraphics_Post()
        For i As Integer = 0 To GraphicsinternalForces.Count - 1
            GraphicsinternalForces(i).drawWire()
            GraphicsinternalForces(i).drawGraphicsLight()
        Next
        For i As Integer = 0 To GraphicsinternalForcesOpacity.Count - 1
            GraphicsinternalForcesOpacity(i).drawWire()
            GraphicsinternalForcesOpacity(i).drawGraphicsOpacity(0.5)
        Next
        For i As Integer = 0 To labelsQ.Count - 1
            labelsQ(i).renderGraphics()
        Next
        For i As Integer = 0 To labelsMNQ.Count - 1
            labelsMNQ(i).drawGraphics3D()
        Next
    End Sub
    Public Sub Import(ByRef stg As Integer)
        ImportStress(stg)
    End Sub
    ''' <summary>
    ''' Row eleid−1 holds one element's end forces: columns 1–6 for end i and columns 7–12 for end
    ''' j. The i-end axial force and the j-end shears, torsion and moments are negated, so both ends
    ''' share one sign.
    ''' </summary>
    Public Sub Import(ByRef stresses(,) As Double, ByRef stg As Integer)
        If beamElements.Count = 0 Then Exit Sub

        For i As Integer = 0 To beamElements.Count - 1
            Dim orientation As Double = 1
            ' Only horizontal elements, meaning equal z, whose i node has the larger x get
            ' orientation −1, which flips all components except N. Example: nodei.x = 5, nodej.x =
            ' 2 at equal z gives −1. Vertical or sloped elements keep 1.
            If beamElements(i).nodei.z = beamElements(i).nodej.z Then
                If beamElements(i).nodei.x > beamElements(i).nodej.x Then
                    orientation = -1
                End If
            End If
            beamElements(i).N(0) = -stresses(beamElements(i).eleid - 1, 1)
            beamElements(i).Q3(0) = orientation * stresses(beamElements(i).eleid - 1, 2)
            beamElements(i).Q2(0) = orientation * stresses(beamElements(i).eleid - 1, 3)
            beamElements(i).T(0) = orientation * stresses(beamElements(i).eleid - 1, 4)
            beamElements(i).M3(0) = orientation * stresses(beamElements(i).eleid - 1, 5)
            beamElements(i).M2(0) = orientation * stresses(beamElements(i).eleid - 1, 6)
            beamElements(i).N(1) = stresses(beamElements(i).eleid - 1, 7)
            beamElements(i).Q3(1) = orientation * -stresses(beamElements(i).eleid - 1, 8)
            beamElements(i).Q2(1) = orientation * -stresses(beamElements(i).eleid - 1, 9)
            beamElements(i).T(1) = orientation * -stresses(beamElements(i).eleid - 1, 10)
            beamElements(i).M3(1) = orientation * -stresses(beamElements(i).eleid - 1, 11)
            beamElements(i).M2(1) = orientation * -stresses(beamElements(i).eleid - 1, 12)
            ' Corrects the end forces using ey and ez, so the axes must be current before import.
            beamElements(i).AdjustForEquivalentWorkNodalLoads(ey, ez)
        Next
        If IgnorePrestress = False Then
            For i As Integer = 0 To axialElements.Count - 1
                beamElements(i).N(0) = -stresses(axialElements(i).eleid - 1, 1)
                beamElements(i).N(1) = stresses(axialElements(i).eleid - 1, 2)
            Next
        End If
        'spritings
        For i As Integer = 0 To beamToSpringConnections.Count - 1
            For k As Integer = 0 To 5
                beamToSpringConnections(i).spring.Fres(k) = stresses(beamToSpringConnections(i).spring.eleid - 1, k + 1)
            Next
        Next

    End Sub
    ''' <summary>
    ''' Reads the stress file for stage stg, whose name ends in 'Element ' &amp; stg+1 &amp; '.txt',
    ''' so stage 0 reads file 1. The file is assumed to have one line per element, with element id n
    ''' on line n.
    ''' </summary>
    Public Sub ImportStress(ByRef stg As Integer)
        If beamElements.Count = 0 Then Exit Sub
        Dim filename As String = UnitConversions.ColumnHeaderText & "Stress beams3D Element " & stg + 1 & ".txt"
        Dim sr As New System.IO.StreamReader(filename)
        Dim strArray() As String
        'skip lines
        Dim lineNo As Integer = 1
        Do Until lineNo >= beamElements(0).eleid
            sr.ReadLine()
            lineNo += 1
        Loop
        For i As Integer = 0 To beamElements.Count - 1
            Dim orientation As Double = 1
            If beamElements(i).nodei.z = beamElements(i).nodej.z Then
                If beamElements(i).nodei.x > beamElements(i).nodej.x Then
                    orientation = -1
                End If
            End If
            Try
                ' Tokens are split on tabs and spaces with empties removed. Arithmetic on the
                ' string tokens converts them to Double using the current culture.
                strArray = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
                lineNo += 1
                beamElements(i).N(0) = -strArray(1)
                beamElements(i).Q3(0) = orientation * strArray(2)
                beamElements(i).Q2(0) = orientation * strArray(3)
                beamElements(i).T(0) = orientation * strArray(4)
                beamElements(i).M3(0) = orientation * strArray(5)
                beamElements(i).M2(0) = orientation * strArray(6)
                beamElements(i).N(1) = strArray(7)
                beamElements(i).Q3(1) = orientation * -strArray(8)
                beamElements(i).Q2(1) = orientation * -strArray(9)
                beamElements(i).T(1) = orientation * -strArray(10)
                beamElements(i).M3(1) = orientation * -strArray(11)
                beamElements(i).M2(1) = orientation * -strArray(12)
                beamElements(i).AdjustForEquivalentWorkNodalLoads(ey, ez)
            Catch ex As Exception
            End Try

        Next
        If IgnorePrestress = False Then
            For i As Integer = 0 To axialElements.Count - 1
                strArray = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
                lineNo += 1
                beamElements(i).N(0) = -strArray(1)
                beamElements(i).N(1) = strArray(2)
            Next
        End If
        'spritings
        If beamToSpringConnections.Count > 0 Then
            ' Skips to the first spring's line, which assumes the spring element ids come after
            ' the lines already read and are consecutive.
            Do Until lineNo >= beamToSpringConnections(0).spring.eleid
                sr.ReadLine()
                lineNo += 1
            Loop
            For i As Integer = 0 To beamToSpringConnections.Count - 1
                strArray = sr.ReadLine().Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
                beamToSpringConnections(i).spring.Fres = {strArray(1), strArray(2), strArray(3), strArray(4), strArray(5), strArray(6)}
            Next
        End If
        sr.Close()
    End Sub
    ''' <summary>
    ''' Widens the result ranges with every node displacement and with each element's shear and
    ''' moment extremes. Those extremes depend on ey and ez, which fixes the colour and diagram
    ''' scales.
    ''' </summary>
    Public Sub adjustMinMax(ByVal beamResults As EulerBeamResults3D)
        For i As Integer = 0 To beamNodes.Count - 1
            beamResults.updateDuMinMax(beamNodes(i).ux, beamNodes(i).uy, beamNodes(i).uz, beamNodes(i).rx, beamNodes(i).ry, beamNodes(i).rz)
        Next
        For i As Integer = 0 To beamElements.Count - 1
            beamResults.updatestressMinMax(
                             beamElements(i).N,
        {beamElements(i).getQ3min(ez),
        beamElements(i).getQ3max(ez)},
        {beamElements(i).getQ2min(ey),
        beamElements(i).getQ2max(ey)},
        beamElements(i).T,
        {beamElements(i).getM3min(ey),
        beamElements(i).getM3max(ey)},
        {beamElements(i).getM2min(ez),
        beamElements(i).getM2max(ez)})
        Next
    End Sub
    ''' <summary>
    ''' lc is a distance from the start point. The first element whose end distances bracket lc is
    ''' used, with linear interpolation. Example: r1 = 2, r2 = 4, N = 10 and 20, and lc = 3 give 15.
    ''' Outside the beam, 0 is returned, and at a shared node the earlier element wins.
    ''' </summary>
    Public Function GetN(ByRef lc As Double) As Double
        'element check
        For i As Integer = 0 To beamElements.Count - 1
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            If lc >= r1 And lc <= r2 Then
                Return beamElements(i).N(0) + (lc - r1) * (beamElements(i).N(1) - beamElements(i).N(0)) / (r2 - r1)
            End If
        Next
        Return 0.0
    End Function
    Public Function GetNmin() As Double
        ' Starting from 0 means the result is never above 0. Example: axial forces all between 5
        ' and 8 return 0. GetNmax and the moment extremes below behave the same way about 0.
        Dim value As Double = 0.0
        For i As Integer = 0 To beamElements.Count - 1
            value = Math.Min(value, Math.Min(beamElements(i).N(0), beamElements(i).N(1)))
        Next
        Return value
    End Function
    Public Function GetNmax() As Double
        Dim value As Double = 0.0
        For i As Integer = 0 To beamElements.Count - 1
            value = Math.Max(value, Math.Max(beamElements(i).N(0), beamElements(i).N(1)))
        Next
        Return value
    End Function
    Public Function GetQ1(ByRef lc As Double) As Double
        'element check
        For i As Integer = 0 To beamElements.Count - 1
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            If lc >= r1 And lc <= r2 Then
                ' GetQ1 reads the element's Q3 along ez, GetQ2 its Q2 along ey, GetM1 its M3 along
                ' ey and GetM2 its M2 along ez. Each is passed the distance measured from the
                ' element's i node.
                Return beamElements(i).getQ3(lc - r1, ez)
            End If
        Next
        Return 0.0
    End Function
    Public Function GetQ2(ByRef lc As Double) As Double
        'element check
        For i As Integer = 0 To beamElements.Count - 1
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            If lc >= r1 And lc <= r2 Then
                Return beamElements(i).getQ2(lc - r1, ey)
            End If
        Next
        Return 0.0
    End Function
    Public Function GetM1(ByRef lc As Double) As Double
        'element check
        For i As Integer = 0 To beamElements.Count - 1
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            If lc >= r1 And lc <= r2 Then
                Return beamElements(i).getM3(lc - r1, ey)
            End If
        Next
        Return 0.0
    End Function
    Public Function GetM2(ByRef lc As Double) As Double
        'element check
        For i As Integer = 0 To beamElements.Count - 1
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            If lc >= r1 And lc <= r2 Then
                Return beamElements(i).getM2(lc - r1, ez)
            End If
        Next
        Return 0.0
    End Function
    Public Function GetM1max() As Double
        Dim Value As Double = 0.0
        For i As Integer = 0 To beamElements.Count - 1
            Value = Math.Max(Value, CDbl(beamElements(i).getM3max(ey)))
        Next
        Return Value
    End Function
    Public Function GetM1min() As Double
        Dim Value As Double = 0.0
        For i As Integer = 0 To beamElements.Count - 1
            Value = Math.Min(Value, CDbl(beamElements(i).getM3min(ey)))
        Next
        Return Value
    End Function
    Public Function GetM2max() As Double
        Dim Value As Double = 0.0
        For i As Integer = 0 To beamElements.Count - 1
            Value = Math.Max(Value, CDbl(beamElements(i).getM2max(ez)))
        Next
        Return Value
    End Function
    Public Function GetM2min() As Double
        Dim Value As Double = 0.0
        For i As Integer = 0 To beamElements.Count - 1
            Value = Math.Min(Value, CDbl(beamElements(i).getM2min(ez)))
        Next
        Return Value
    End Function
    Public Function GetT(ByRef lc As Double) As Double
        'element check
        For i As Integer = 0 To beamElements.Count - 1
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            If lc >= r1 And lc <= r2 Then
                ' Torsion and the displacement and rotation queries below interpolate linearly
                ' between the two end values, with the same bracket search as GetN.
                Return beamElements(i).T(0) + (lc - r1) * (beamElements(i).T(1) - beamElements(i).T(0)) / (r2 - r1)
            End If
        Next
        Return 0.0
    End Function
    Public Function GetDX(ByRef lc As Double) As Double
        'element check
        For i As Integer = 0 To beamElements.Count - 1
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            If lc >= r1 And lc <= r2 Then
                Return beamElements(i).nodei.ux + (lc - r1) * (beamElements(i).nodej.ux - beamElements(i).nodei.ux) / (r2 - r1)
            End If
        Next
        Return 0.0
    End Function
    Public Function GetDY(ByRef lc As Double) As Double
        'element check
        For i As Integer = 0 To beamElements.Count - 1
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            If lc >= r1 And lc <= r2 Then
                Return beamElements(i).nodei.uy + (lc - r1) * (beamElements(i).nodej.uy - beamElements(i).nodei.uy) / (r2 - r1)
            End If
        Next
        Return 0.0
    End Function
    Public Function GetDZ(ByRef lc As Double) As Double
        'element check
        For i As Integer = 0 To beamElements.Count - 1
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            If lc >= r1 And lc <= r2 Then
                Return beamElements(i).nodei.uz + (lc - r1) * (beamElements(i).nodej.uz - beamElements(i).nodei.uz) / (r2 - r1)
            End If
        Next
        Return 0.0
    End Function
    Public Function GetRX(ByRef lc As Double) As Double
        'element check
        For i As Integer = 0 To beamElements.Count - 1
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            If lc >= r1 And lc <= r2 Then
                Return beamElements(i).nodei.rx + (lc - r1) * (beamElements(i).nodej.rx - beamElements(i).nodei.rx) / (r2 - r1)
            End If
        Next
        Return 0.0
    End Function
    Public Function GetRY(ByRef lc As Double) As Double
        'element check
        For i As Integer = 0 To beamElements.Count - 1
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            If lc >= r1 And lc <= r2 Then
                Return beamElements(i).nodei.ry + (lc - r1) * (beamElements(i).nodej.ry - beamElements(i).nodei.ry) / (r2 - r1)
            End If
        Next
        Return 0.0
    End Function
    Public Function GetRZ(ByRef lc As Double) As Double
        'element check
        For i As Integer = 0 To beamElements.Count - 1
            Dim r1 As Double = Math.Sqrt((beamElements(i).nodei.x - xs) ^ 2 + (beamElements(i).nodei.y - ys) ^ 2 + (beamElements(i).nodei.z - zs) ^ 2)
            Dim r2 As Double = Math.Sqrt((beamElements(i).nodej.x - xs) ^ 2 + (beamElements(i).nodej.y - ys) ^ 2 + (beamElements(i).nodej.z - zs) ^ 2)
            If lc >= r1 And lc <= r2 Then
                Return beamElements(i).nodei.rz + (lc - r1) * (beamElements(i).nodej.rz - beamElements(i).nodei.rz) / (r2 - r1)
            End If
        Next
        Return 0.0
    End Function
    Public Sub healthCheck()
        For i As Integer = 0 To beamElements.Count - 1
            ' Warns when the squared element length is below 0.001, that is, when the length is
            ' under about 0.032 in model units.
            If (beamElements(i).nodei.x - beamElements(i).nodej.x) ^ 2 + (beamElements(i).nodei.y - beamElements(i).nodej.y) ^ 2 + (beamElements(i).nodei.z - beamElements(i).nodej.z) ^ 2 < 0.001 Then
                MsgBox("Zero element length at beam element " & tag)
            End If
            If beamNodes.Count = 0 Then
                MsgBox("No defined segmentation node at beam element " & tag)
            End If
            If EmbbededinSoil Then
                ' An embedded beam's node count must equal the number of beam-side nodes in its
                ' soil interface, because the interface pairs with the beam node by node.
                If beamNodes.Count <> ConnectionSoil.nodesBeam.Count Then
                    MsgBox("Found inconsistency among shell nodes for beam" & tag)
                End If
            Else
                If beamNodes.Count <> beamToShellConnections(0).nodei.Count Then
                    MsgBox("Found inconsistency among shell nodes for beam" & tag)
                End If
            End If

        Next
    End Sub

End Class
