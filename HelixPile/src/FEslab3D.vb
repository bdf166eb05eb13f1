' Turns one planar slab outline into shell elements for a staged finite element model and handles
' its results. The constructors store material data, normalize the local axes, average the
' vertices into a centroid, fix WallPlane and triangulate the outline for point tests. addMesh
' feeds the outline, loads, holes and edge fields into a shared Gmsh3D mesh. ConstructModel then
' keeps the nodes and elements lying on the slab and splits each six-node triangle into four
' numbered linear triangles. defineActivity and recordStage write per-stage activity and loads.
' ImportStress, SmoothingStresses and the lookup functions bring results back for 3D and plan
' drawing.
Imports System.IO

Public Class FEslab3D
    ''' <summary>
    ''' Identifier of this slab. It is given to the soil and shell connections as the owner tag, and
    ''' recordStage writes it as the elset name.
    ''' </summary>
    Public tag As String
    ''' <summary>
    ''' Perimeter vertex coordinates in input order. The outline closes from the last vertex back to
    ''' the first. The upper bound (3 for four vertices, 2 for three) selects the triangulation,
    ''' reordering and edge-field branches.
    ''' </summary>
    Public PerimeterX(), PerimeterY(), PerimeterZ() As Double
    ''' <summary>
    ''' Plain average of the perimeter vertices, not an area centroid. The graphics methods scale
    ''' drawn vertex positions about this point.
    ''' </summary>
    Public CentroidX, CentroidY, CentroidZ As Double
    Public isotropic As Boolean
    ''' <summary>
    ''' Thickness is written with the elements and drawn when graphics are extruded. h_graphics is
    ''' the drawn thickness otherwise.
    ''' </summary>
    Public Thickness As Double, h_graphics As Double = NumericConstants.GetDouble(241)
    ''' <summary>
    ''' Isotropic slabs use only YoungsModulus, PoissonRatio and Thickness. The stiffness, inertia
    ''' and second Poisson terms are filled by the plate constructor and written by recordOtho.
    ''' LocalAxis1 and LocalAxis2 are stored at unit length, and LocalAxis3 is their cross product.
    ''' </summary>
    Public YoungsModulus, Inertia1, Inertia2, Inertia12, MembraneStiffness1, MembraneStiffness2, MembraneStiffness12, MembraneStiffness13, MembraneStiffness23, PoissonRatio, PoissonRatio12, LocalAxis1(2), LocalAxis2(2), LocalAxis3(2), Density As Double
    '
    Public isActive() As Boolean
    ''' <summary>
    ''' Target mesh size along this slab. addMesh adds edge refinement fields only when the soil
    ''' size mh.lsoil is larger than this value.
    ''' </summary>
    Public MeshRefinement As Double
    '
    Public renumberMeshorder As Boolean = False
    ''' <summary>
    ''' Vertex order that addMesh uses once renumberSurfaceMeshOrder has set renumberMeshorder. It
    ''' is unset until that call.
    ''' </summary>
    Public ReversedPerimeterX(), ReversedPerimeterY(), ReversedPerimeterZ() As Double
    ''' <summary>
    ''' When true, the constructor creates a ConnectionShellToSoil. Locating the soil interface,
    ''' creating it, recording it and staging it are then delegated to that object.
    ''' </summary>
    Public EmbededInSoil As Boolean = False
    '
    Public Pointloads As New List(Of FEpointload3D)
    ''' <summary>
    ''' Load lists are meshed in addMesh, bound to slab nodes or elements at the end of
    ''' ConstructModel, and written per stage by recordStage. arealoads_meshless is not passed to
    ''' addMesh or ConstructModel; it is only written and drawn.
    ''' </summary>
    Public Lineloads As New List(Of FEslabLineLoad3D)
    Public arealoads As New List(Of FEslabAreaload3D)
    Public arealoads_meshless As New List(Of FEShellAreaLoad3D_meshless)
    '
    Public ImposedDisplacementField As FEimposedDispShell3D
    ''' <summary>
    ''' Holes are meshed in addMesh. A hole active in a stage deactivates every element whose
    ''' centroid falls inside it (defineActivity) and hides those elements in the mesh graphics.
    ''' </summary>
    Public SlabHoles As New List(Of FEslabHole3D)
    '
    Public WallPlane As FEplane3D
    ''' <summary>
    ''' Coarse triangulation of the outline from createLocTriangles. withinperimeter uses it for
    ''' point inclusion and updateGraphics_Pre uses it for the preview; it plays no part in the
    ''' analysis elements.
    ''' </summary>
    Public meshTriangles As New List(Of surfaceTriangle)
    '
    Dim Use_ModifiedGeometry As Boolean = False
    Dim ModifiedGeometry As postConGeom
    '
    Public slabNodes As New List(Of FEnode3D)
    ''' <summary>
    ''' Linear triangles built by ConstructModel, four per six-node mesh triangle, with consecutive
    ''' ElementId values.
    ''' </summary>
    Public slabElements As New List(Of FElinearTriangle3D)
    '
    Public ConnectionSoil As ConnectionShellToSoil
    ''' <summary>
    ''' Connections to other shells and to volumes. Their interface elements are built in
    ''' ConstructInterfaces, and they are written by recordInterfaces and recordStage.
    ''' </summary>
    Public ShelltoShellConnections As New List(Of ConnectionShellToShell)()
    Public ShelltoVolumeConnections As New List(Of ConnectionShellToVolume)()
    '
    Public shellResults As New shellDKTResults3D
    '
    Public Sub New(ByRef tag As String, ByRef perimeter As List(Of FEnode3D), ByRef h As Double, ByRef E As Double, ByRef v As Double, ByRef rho As Double,
                   ByRef refinement As Double, ByRef isActive() As Boolean, ByRef embedInSoil As Boolean, ByRef v1() As Double, ByRef v2() As Double)
        '
        Me.tag = tag
        ' Isotropic constructor. It stores scalar material data and sets isotropic so that record
        ' writes the isotropic element format. It keeps the caller's isActive array itself (arrays
        ' are reference types), one flag per stage indexed from 0.
        Me.MeshRefinement = refinement
        Me.Thickness = h
        Me.YoungsModulus = E
        Me.PoissonRatio = v
        Me.Density = rho
        Me.isotropic = True
        Me.isActive = isActive
        '
        Me.EmbededInSoil = embedInSoil
        '
        If embedInSoil Then ConnectionSoil = New ConnectionShellToSoil(Me.tag, 1)
        '
        Dim d1, d2 As Double
        ' Each axis is divided by its Euclidean length; for example, v1 = (3, 0, 4) has length 5
        ' and becomes (0.6, 0, 0.8). LocalAxis3 is their cross product, which has unit length only
        ' when the two inputs are perpendicular.
        d1 = Math.Sqrt(v1(0) ^ 2 + v1(1) ^ 2 + v1(2) ^ 2)
        d2 = Math.Sqrt(v2(0) ^ 2 + v2(1) ^ 2 + v2(2) ^ 2)
        LocalAxis1 = {v1(0) / d1, v1(1) / d1, v1(2) / d1}
        LocalAxis2 = {v2(0) / d2, v2(1) / d2, v2(2) / d2}
        LocalAxis3 = VectorMath.crossproduct3D(LocalAxis1, LocalAxis2)
        Dim ix, a As Integer
        ' Copies the perimeter into the coordinate arrays while summing for the centroid. For
        ' example, vertices (0,0,0), (4,0,0), (4,2,0) and (0,2,0) give the centroid (2, 1, 0).
        ReDim PerimeterX(perimeter.Count - 1)
        ReDim PerimeterY(perimeter.Count - 1)
        ReDim PerimeterZ(perimeter.Count - 1)
        For ix = 0 To perimeter.Count - 1
            PerimeterX(ix) = perimeter(ix).x
            PerimeterY(ix) = perimeter(ix).y
            PerimeterZ(ix) = perimeter(ix).z
            CentroidX = CentroidX + PerimeterX(ix)
            CentroidY = CentroidY + PerimeterY(ix)
            CentroidZ = CentroidZ + PerimeterZ(ix)
        Next
        CentroidX = CentroidX / perimeter.Count
        CentroidY = CentroidY / perimeter.Count
        CentroidZ = CentroidZ / perimeter.Count
        '
        Dim p3x, p3y, p3z As Double
        ' Searches from vertex 2 onward for the first vertex whose offset from vertex 0 is not
        ' parallel to edge 0-1. This way three independent points define WallPlane even when the
        ' outline has collinear intermediate vertices. If all vertices are collinear, p3 keeps its
        ' default of zero.
        For a = 2 To PerimeterX.GetUpperBound(0)
            If Colinear({PerimeterX(1) - PerimeterX(0), PerimeterY(1) - PerimeterY(0), PerimeterZ(1) - PerimeterZ(0)}, {PerimeterX(a) - PerimeterX(0), PerimeterY(a) - PerimeterY(0), PerimeterZ(a) - PerimeterZ(0)}) = False Then
                p3x = PerimeterX(a)
                p3y = PerimeterY(a)
                p3z = PerimeterZ(a)
                Exit For
            End If
        Next
        ' WallPlane and meshTriangles are both built here, before any mesh exists. constructNodes
        ' and ConstructModel filter mesh nodes and elements through WallPlane.IsInPlane and
        ' withinperimeter.
        WallPlane = New FEplane3D(PerimeterX(0), PerimeterY(0), PerimeterZ(0), PerimeterX(1), PerimeterY(1), PerimeterZ(1), p3x, p3y, p3z)
        '
        createLocTriangles()
        '
    End Sub
    ''' <summary>
    ''' Builds a new node list from the perimeter arrays on every call, with id 0 and a trailing
    ''' argument of 0.
    ''' </summary>
    Public Function getPerimeter() As List(Of FEnode3D)
        Dim aux As New List(Of FEnode3D)
        For i As Integer = 0 To PerimeterX.Count - 1
            aux.Add(New FEnode3D(0, PerimeterX(i), PerimeterY(i), PerimeterZ(i), 0))
        Next
        Return aux
    End Function
    ''' <summary>
    ''' Plate constructor. It follows the same geometry steps as the isotropic constructor but takes
    ''' the membrane, inertia and Poisson data from a UserPlate. It sets isotropic to False so that
    ''' record writes the orthotropic format, and Density comes from E.gamma.
    ''' </summary>
    Friend Sub New(ByRef tag As String, ByRef perimeter As List(Of FEnode3D), ByRef h As Double, ByRef E As WallDesign.UserPlate, ByRef refinement As Double, ByRef isActive() As Boolean, ByRef embedInSoil As Boolean, ByRef v1() As Double, ByRef v2() As Double)
        '
        Me.tag = tag
        Me.MeshRefinement = refinement
        Me.Thickness = h
        Me.YoungsModulus = E.ElasticModulus1
        Me.PoissonRatio = E.PoissonRatio
        Me.MembraneStiffness1 = E.Area1
        Me.MembraneStiffness2 = E.Area2
        ' Keeps the larger of Area12 and a NumericConstants multiple of Area2. The shear membrane
        ' term therefore follows Area2 when the plate supplies a smaller Area12.
        Me.MembraneStiffness12 = Math.Max(E.Area12, NumericConstants.GetDouble(241) * E.Area2)
        Me.MembraneStiffness13 = E.Area13
        Me.MembraneStiffness23 = E.Area23
        Me.Inertia1 = E.Inertia1
        Me.Inertia2 = E.Inertia2
        Me.Inertia12 = E.Inertia12
        ' PoissonRatio12 likewise gets a lower bound taken from NumericConstants.
        Me.PoissonRatio12 = Math.Max(E.PoissonRatio12, NumericConstants.GetDouble(240))
        Me.Density = E.gamma
        Me.isotropic = False
        Me.isActive = isActive
        '
        Me.EmbededInSoil = embedInSoil
        '
        If embedInSoil Then ConnectionSoil = New ConnectionShellToSoil(Me.tag, 1)
        '
        Dim d1, d2 As Double
        ' Axis normalization, perimeter copy, centroid and plane point search repeat the isotropic
        ' constructor step for step, so both need the same changes.
        d1 = Math.Sqrt(v1(0) ^ 2 + v1(1) ^ 2 + v1(2) ^ 2)
        d2 = Math.Sqrt(v2(0) ^ 2 + v2(1) ^ 2 + v2(2) ^ 2)
        LocalAxis1 = {v1(0) / d1, v1(1) / d1, v1(2) / d1}
        LocalAxis2 = {v2(0) / d2, v2(1) / d2, v2(2) / d2}
        LocalAxis3 = VectorMath.crossproduct3D(LocalAxis1, LocalAxis2)
        Dim ix, a As Integer
        ReDim PerimeterX(perimeter.Count - 1)
        ReDim PerimeterY(perimeter.Count - 1)
        ReDim PerimeterZ(perimeter.Count - 1)
        For ix = 0 To perimeter.Count - 1
            PerimeterX(ix) = perimeter(ix).x
            PerimeterY(ix) = perimeter(ix).y
            PerimeterZ(ix) = perimeter(ix).z
            CentroidX = CentroidX + PerimeterX(ix)
            CentroidY = CentroidY + PerimeterY(ix)
            CentroidZ = CentroidZ + PerimeterZ(ix)
        Next
        CentroidX = CentroidX / perimeter.Count
        CentroidY = CentroidY / perimeter.Count
        CentroidZ = CentroidZ / perimeter.Count
        '
        Dim p3x, p3y, p3z As Double
        For a = 2 To PerimeterX.GetUpperBound(0)
            If Colinear({PerimeterX(1) - PerimeterX(0), PerimeterY(1) - PerimeterY(0), PerimeterZ(1) - PerimeterZ(0)}, {PerimeterX(a) - PerimeterX(0), PerimeterY(a) - PerimeterY(0), PerimeterZ(a) - PerimeterZ(0)}) = False Then
                p3x = PerimeterX(a)
                p3y = PerimeterY(a)
                p3z = PerimeterZ(a)
                Exit For
            End If
        Next
        WallPlane = New FEplane3D(PerimeterX(0), PerimeterY(0), PerimeterZ(0), PerimeterX(1), PerimeterY(1), PerimeterZ(1), p3x, p3y, p3z)
        '
        createLocTriangles()
        '
    End Sub
    '
    Public Sub Use_R_soil_interface(ByRef InterfaceRegionName As String)
        ' Switches the soil connection to type 2 with a named interface region. ConnectionSoil
        ' exists only for slabs built with embedInSoil true, so this call applies only to such
        ' slabs.
        ConnectionSoil.InterfaceRegionName = InterfaceRegionName
        ConnectionSoil.connectionType = 2
    End Sub
    ''' <summary>
    ''' Tests two vectors for parallelism by an exact zero cross product, with no tolerance. For
    ''' example, (1,0,0) and (2,0,0) give (0,0,0) and return True, while any rounding residue in a
    ''' component gives False.
    ''' </summary>
    Public Function Colinear(ByRef v1() As Double, ByRef v2() As Double) As Boolean
        Dim s() As Double = VectorMath.crossproduct3D(v1, v2)
        If s(0) = 0 And s(1) = 0 And s(2) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Rebuilds meshTriangles. Four vertices are split along diagonal 0-2 into triangles 0-1-2 and
    ''' 0-2-3, and three vertices form one triangle. Any other count is meshed through a separate
    ''' Gmsh3D run, whose linear triangles are copied in.
    ''' </summary>
    Public Sub createLocTriangles()
        '
        meshTriangles.Clear()
        If PerimeterX.GetUpperBound(0) = 3 Then
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, PerimeterX(0), PerimeterY(0), PerimeterZ(0)), New surfacePoint(0, PerimeterX(1), PerimeterY(1), PerimeterZ(1)), New surfacePoint(0, PerimeterX(2), PerimeterY(2), PerimeterZ(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, PerimeterX(0), PerimeterY(0), PerimeterZ(0)), New surfacePoint(0, PerimeterX(2), PerimeterY(2), PerimeterZ(2)), New surfacePoint(0, PerimeterX(3), PerimeterY(3), PerimeterZ(3))))
        ElseIf PerimeterX.GetUpperBound(0) = 2 Then
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, PerimeterX(0), PerimeterY(0), PerimeterZ(0)), New surfacePoint(0, PerimeterX(1), PerimeterY(1), PerimeterZ(1)), New surfacePoint(0, PerimeterX(2), PerimeterY(2), PerimeterZ(2))))
        Else
            ' A separate Gmsh3D object handles this first-order outline mesh, independent of the
            ' shared model mesh passed to addMesh. Its files go under the
            ' UnitConversions.ErrorMessage path.
            Dim gmesh3D As New Gmsh3D
            '
            gmesh3D.addplanarSurfaceMultiPoints(PerimeterX, PerimeterY, PerimeterZ)
            gmesh3D.outMesh2Dsurfaces(UnitConversions.ErrorMessage + "planarSurfaceMesh3D.txt")
            gmesh3D.meshorder = 1
            gmesh3D.rungmsh3D(UnitConversions.ErrorMessage)
            gmesh3D.ReadMesh(UnitConversions.ErrorMessage)
            ' Only corner coordinates are kept. Every surfacePoint and surfaceTriangle gets id 0
            ' because these triangles serve only inclusion tests and preview drawing.
            For i As Integer = 0 To gmesh3D.TriangleLinearElements.Count - 1
                meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, gmesh3D.TriangleLinearElements(i).Node1.x, gmesh3D.TriangleLinearElements(i).Node1.y, gmesh3D.TriangleLinearElements(i).Node1.z), New surfacePoint(0, gmesh3D.TriangleLinearElements(i).Node2.x, gmesh3D.TriangleLinearElements(i).Node2.y, gmesh3D.TriangleLinearElements(i).Node2.z), New surfacePoint(0, gmesh3D.TriangleLinearElements(i).Node3.x, gmesh3D.TriangleLinearElements(i).Node3.y, gmesh3D.TriangleLinearElements(i).Node3.z)))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads are only stored here. They reach the mesh in addMesh and find their nodes or elements
    ''' in ConstructModel, so they must be added before those calls.
    ''' </summary>
    Public Sub AddAreaLoad(ByRef areaload As FEslabAreaload3D)
        arealoads.Add(areaload)
    End Sub
    Public Sub AddLineLoad(ByRef lineload As FEslabLineLoad3D)
        Lineloads.Add(lineload)
    End Sub
    Public Sub AddPointLoad(ByRef pointload As FEpointload3D)
        Pointloads.Add(pointload)
    End Sub
    ''' <summary>
    ''' Stores a connection from this slab to shell shelltag with six spring stiffnesses. Its
    ''' interface elements are built later in ConstructInterfaces.
    ''' </summary>
    Public Sub addSlabToSlabConnection(ByRef shelltag As String, ByRef connectionType As Integer, ByRef kx As Double, ByRef ky As Double, ByRef kz As Double, ByRef krx As Double, ByRef kry As Double, ByRef krz As Double)
        ShelltoShellConnections.Add(New ConnectionShellToShell(tag, shelltag, kx, ky, kz, krx, kry, krz))
    End Sub
    ''' <summary>
    ''' Volume counterpart with three stiffnesses. ConstructInterfaces resolves it against the
    ''' component named volumetag.
    ''' </summary>
    Public Sub addSlabToVolumeConnection(ByRef volumetag As String, ByRef connectionType As Integer, ByRef kx As Double, ByRef ky As Double, ByRef kz As Double)
        ShelltoVolumeConnections.Add(New ConnectionShellToVolume(tag, volumetag, kx, ky, kz))
    End Sub
    ''' <summary>
    ''' Sets the flag that addMesh reads and fills the alternate vertex order. A four-vertex outline
    ''' is rotated by one so that it starts at vertex 3 (3, 0, 1, 2). Other outlines reuse the
    ''' perimeter arrays unchanged.
    ''' </summary>
    Public Sub renumberSurfaceMeshOrder()
        renumberMeshorder = True
        If PerimeterX.GetUpperBound(0) = 3 Then
            ReversedPerimeterX = {PerimeterX(3), PerimeterX(0), PerimeterX(1), PerimeterX(2)}
            ReversedPerimeterY = {PerimeterY(3), PerimeterY(0), PerimeterY(1), PerimeterY(2)}
            ReversedPerimeterZ = {PerimeterZ(3), PerimeterZ(0), PerimeterZ(1), PerimeterZ(2)}
        Else
            ' Array assignment copies the reference, so these fields point to the same arrays as
            ' PerimeterX, PerimeterY and PerimeterZ.
            ReversedPerimeterX = PerimeterX
            ReversedPerimeterY = PerimeterY
            ReversedPerimeterZ = PerimeterZ
        End If
        '
    End Sub
    ''' <summary>
    ''' Stores the geometry modifier. It is applied only when ConstructModifiedGeometry runs, after
    ''' slab and contact nodes exist.
    ''' </summary>
    Public Sub EnableModifiedGeometry(ByRef ModifiedGeom As postConGeom)
        Me.Use_ModifiedGeometry = True
        Me.ModifiedGeometry = ModifiedGeom
    End Sub
    ''' <summary>
    ''' Registers this slab in the shared mesh. The outline goes first, in the alternate order if
    ''' renumberSurfaceMeshOrder ran. Then come its point, line and area loads and its holes, and
    ''' finally optional edge refinement fields. The outline edge fields always use the original
    ''' perimeter order.
    ''' </summary>
    Friend Sub addMesh(ByRef mh As Gmsh3D)
        '
        If renumberMeshorder = True Then
            mh.addplanarSurfaceMultiPoints(ReversedPerimeterX, ReversedPerimeterY, ReversedPerimeterZ)
        Else
            mh.addplanarSurfaceMultiPoints(PerimeterX, PerimeterY, PerimeterZ)
        End If
        '
        Dim s As Integer
        '
        For s = 0 To Pointloads.Count - 1
            Pointloads(s).addMesh(mh)
        Next
        '
        For s = 0 To Lineloads.Count - 1
            Lineloads(s).addMesh(mh)
        Next
        '
        For s = 0 To arealoads.Count - 1
            arealoads(s).addMesh(mh)
        Next
        '
        For s = 0 To SlabHoles.Count - 1
            SlabHoles(s).addMesh(mh)
        Next
        '
        If mh.lsoil > MeshRefinement Then
            For i As Integer = 0 To PerimeterX.GetUpperBound(0) - 1
                mh.meshEdgeFields.Add(New MeshFieldedge3D(mh.meshEdgeFields.Count + 1, Math.Min(PerimeterX(i), PerimeterX(i + 1)), Math.Min(PerimeterY(i), PerimeterY(i + 1)), Math.Min(PerimeterZ(i), PerimeterZ(i + 1)), Math.Max(PerimeterX(i), PerimeterX(i + 1)), Math.Max(PerimeterY(i), PerimeterY(i + 1)), Math.Max(PerimeterZ(i), PerimeterZ(i + 1)), MeshRefinement, mh.lsoil, MeshRefinement * 2, 3 * mh.lsoil))
            Next
            ' Closing edge from the last vertex back to vertex 0, which the loop above does not
            ' reach.
            mh.meshEdgeFields.Add(New MeshFieldedge3D(mh.meshEdgeFields.Count + 1, Math.Min(PerimeterX(PerimeterX.GetUpperBound(0)), PerimeterX(0)), Math.Min(PerimeterY(PerimeterY.GetUpperBound(0)), PerimeterY(0)), Math.Min(PerimeterZ(PerimeterZ.GetUpperBound(0)), PerimeterZ(0)), Math.Max(PerimeterX(PerimeterX.GetUpperBound(0)), PerimeterX(0)), Math.Max(PerimeterY(PerimeterY.GetUpperBound(0)), PerimeterY(0)), Math.Max(PerimeterZ(PerimeterZ.GetUpperBound(0)), PerimeterZ(0)), MeshRefinement, mh.lsoil, MeshRefinement * 2, 3 * mh.lsoil))
            ' Four-vertex outlines also get boxes over both diagonals, 0-2 and 1-3.
            If PerimeterX.GetUpperBound(0) = 3 Then
                mh.meshEdgeFields.Add(New MeshFieldedge3D(mh.meshEdgeFields.Count + 1, Math.Min(PerimeterX(0), PerimeterX(2)), Math.Min(PerimeterY(0), PerimeterY(2)), Math.Min(PerimeterZ(0), PerimeterZ(2)), Math.Max(PerimeterX(0), PerimeterX(2)), Math.Max(PerimeterY(0), PerimeterY(2)), Math.Max(PerimeterZ(0), PerimeterZ(2)), MeshRefinement, mh.lsoil, MeshRefinement * 2, 3 * mh.lsoil))
                mh.meshEdgeFields.Add(New MeshFieldedge3D(mh.meshEdgeFields.Count + 1, Math.Min(PerimeterX(1), PerimeterX(3)), Math.Min(PerimeterY(1), PerimeterY(3)), Math.Min(PerimeterZ(1), PerimeterZ(3)), Math.Max(PerimeterX(1), PerimeterX(3)), Math.Max(PerimeterY(1), PerimeterY(3)), Math.Max(PerimeterZ(1), PerimeterZ(3)), MeshRefinement, mh.lsoil, MeshRefinement * 2, 3 * mh.lsoil))
            End If
            '
        End If
        '
    End Sub
    ''' <summary>
    ''' Passes the importer's Nodes2 and InterfaceGroups to the soil connection. Slabs not embedded
    ''' in soil do nothing here.
    ''' </summary>
    Friend Sub locateSoilInterface(ByRef mh As FeModelImporter)
        If EmbededInSoil Then ConnectionSoil.locateSoilInterface(Me, mh.Nodes2, mh.InterfaceGroups)
    End Sub
    ''' <summary>
    ''' Turns the shared mesh into this slab's analysis model. NodeId and EleId are global counters
    ''' passed ByRef and advanced here. Nodes is the global node list; it must already hold all
    ''' earlier nodes so that position id - 1 holds node id, which is the layout verifyElement
    ''' reads. Loads are bound last, once slabNodes and slabElements are complete.
    ''' </summary>
    Public Sub ConstructModel(ByRef mesh3D As Gmsh3D, ByRef Nodes As List(Of FEnode3D), ByRef NodeId As Integer, ByRef EleId As Integer, ByRef geotol As Double)
        ' Maps each shared-mesh node position to the NodeId value held just before that node was
        ' numbered. The node's new id is that value plus one.
        Dim SlabMeshBinary(mesh3D.nodes.Count - 1) As Integer
        constructNodes(SlabMeshBinary, mesh3D, NodeId, geotol)
        '
        Dim i As Integer
        For i = 0 To slabNodes.Count - 1
            Nodes.Add(slabNodes(i))
        Next
        '
        For i = 0 To mesh3D.TriangleQuadElements.Count - 1
            ' An element is kept only when its centroid lies on WallPlane and inside the outline
            ' triangles. Elements belonging to other components in the shared mesh are skipped
            ' this way.
            If WallPlane.IsInPlane(mesh3D.TriangleQuadElements(i).xc, mesh3D.TriangleQuadElements(i).yc, mesh3D.TriangleQuadElements(i).zc) Then
                If withinperimeter(mesh3D.TriangleQuadElements(i).xc, mesh3D.TriangleQuadElements(i).yc, mesh3D.TriangleQuadElements(i).zc) Then
                    ' The split treats N4, N5 and N6 as the mid-side nodes of edges N1-N2, N2-N3
                    ' and N3-N1. This gives corner triangles N1-N4-N6, N4-N2-N5 and N5-N3-N6 plus
                    ' the middle triangle N4-N5-N6, all oriented with LocalAxis3.
                    slabElements.Add(New FElinearTriangle3D(mesh3D.TriangleQuadElements(i).N1.copyme, mesh3D.TriangleQuadElements(i).N4.copyme, mesh3D.TriangleQuadElements(i).N6.copyme, LocalAxis3))
                    ' Mesh node ids are 1-based, so id - 1 indexes SlabMeshBinary. For example,
                    ' with NodeId 100 on entry, the first slab node has SlabMeshBinary = 100 and
                    ' id 101, the same id constructNodes gave it.
                    slabElements(slabElements.Count - 1).Node1.id = SlabMeshBinary(slabElements(slabElements.Count - 1).Node1.id - 1) + 1
                    slabElements(slabElements.Count - 1).Node2.id = SlabMeshBinary(slabElements(slabElements.Count - 1).Node2.id - 1) + 1
                    slabElements(slabElements.Count - 1).Node3.id = SlabMeshBinary(slabElements(slabElements.Count - 1).Node3.id - 1) + 1
                    ' Element ids continue the global counter. mass holds the slab Density, which
                    ' recordStage also uses for the self-weight area load.
                    slabElements(slabElements.Count - 1).ElementId = EleId + 1
                    slabElements(slabElements.Count - 1).mass = Density
                    EleId = EleId + 1
                    ' Cross-checks the renumbered corners against the global node list. A mismatch
                    ' shows a message box, but construction continues.
                    verifyElement(slabElements(slabElements.Count - 1), Nodes)
                    '
                    slabElements.Add(New FElinearTriangle3D(mesh3D.TriangleQuadElements(i).N4.copyme, mesh3D.TriangleQuadElements(i).N2.copyme, mesh3D.TriangleQuadElements(i).N5.copyme, LocalAxis3))
                    slabElements(slabElements.Count - 1).Node1.id = SlabMeshBinary(slabElements(slabElements.Count - 1).Node1.id - 1) + 1
                    slabElements(slabElements.Count - 1).Node2.id = SlabMeshBinary(slabElements(slabElements.Count - 1).Node2.id - 1) + 1
                    slabElements(slabElements.Count - 1).Node3.id = SlabMeshBinary(slabElements(slabElements.Count - 1).Node3.id - 1) + 1
                    slabElements(slabElements.Count - 1).ElementId = EleId + 1
                    slabElements(slabElements.Count - 1).mass = Density
                    EleId = EleId + 1
                    verifyElement(slabElements(slabElements.Count - 1), Nodes)
                    '
                    slabElements.Add(New FElinearTriangle3D(mesh3D.TriangleQuadElements(i).N4.copyme, mesh3D.TriangleQuadElements(i).N5.copyme, mesh3D.TriangleQuadElements(i).N6.copyme, LocalAxis3))
                    slabElements(slabElements.Count - 1).Node1.id = SlabMeshBinary(slabElements(slabElements.Count - 1).Node1.id - 1) + 1
                    slabElements(slabElements.Count - 1).Node2.id = SlabMeshBinary(slabElements(slabElements.Count - 1).Node2.id - 1) + 1
                    slabElements(slabElements.Count - 1).Node3.id = SlabMeshBinary(slabElements(slabElements.Count - 1).Node3.id - 1) + 1
                    slabElements(slabElements.Count - 1).ElementId = EleId + 1
                    slabElements(slabElements.Count - 1).mass = Density
                    EleId = EleId + 1
                    verifyElement(slabElements(slabElements.Count - 1), Nodes)
                    '
                    slabElements.Add(New FElinearTriangle3D(mesh3D.TriangleQuadElements(i).N5.copyme, mesh3D.TriangleQuadElements(i).N3.copyme, mesh3D.TriangleQuadElements(i).N6.copyme, LocalAxis3))
                    slabElements(slabElements.Count - 1).Node1.id = SlabMeshBinary(slabElements(slabElements.Count - 1).Node1.id - 1) + 1
                    slabElements(slabElements.Count - 1).Node2.id = SlabMeshBinary(slabElements(slabElements.Count - 1).Node2.id - 1) + 1
                    slabElements(slabElements.Count - 1).Node3.id = SlabMeshBinary(slabElements(slabElements.Count - 1).Node3.id - 1) + 1
                    slabElements(slabElements.Count - 1).ElementId = EleId + 1
                    slabElements(slabElements.Count - 1).mass = Density
                    EleId = EleId + 1
                    verifyElement(slabElements(slabElements.Count - 1), Nodes)
                End If
            End If
        Next
        '
        If EmbededInSoil Then ConnectionSoil.CreateInterface(Me, EleId)
        '
        For i = 0 To Pointloads.Count - 1
            ' The soil interface above receives EleId so that its elements continue the same
            ' numbering. Point and line loads then search slabNodes and area loads search
            ' slabElements, which are complete only at this point.
            Pointloads(i).FindNode(slabNodes)
        Next
        '
        For i = 0 To Lineloads.Count - 1
            Lineloads(i).FindSlabNodes(slabNodes)
        Next
        '
        For i = 0 To arealoads.Count - 1
            arealoads(i).FindSlabElements(slabElements)
        Next
        '
    End Sub
    ''' <summary>
    ''' Compares each corner's coordinates exactly with the global node at index id - 1. It shows
    ''' one message box per differing component, up to nine per element, and changes nothing.
    ''' </summary>
    Public Sub verifyElement(ByRef tt As FElinearTriangle3D, ByRef Nodes As List(Of FEnode3D))
        If tt.Node1.x <> Nodes(tt.Node1.id - 1).x Then MsgBox("Node Error")
        If tt.Node1.y <> Nodes(tt.Node1.id - 1).y Then MsgBox("Node Error")
        If tt.Node1.z <> Nodes(tt.Node1.id - 1).z Then MsgBox("Node Error")
        If tt.Node2.x <> Nodes(tt.Node2.id - 1).x Then MsgBox("Node Error")
        If tt.Node2.y <> Nodes(tt.Node2.id - 1).y Then MsgBox("Node Error")
        If tt.Node2.z <> Nodes(tt.Node2.id - 1).z Then MsgBox("Node Error")
        If tt.Node3.x <> Nodes(tt.Node3.id - 1).x Then MsgBox("Node Error")
        If tt.Node3.y <> Nodes(tt.Node3.id - 1).y Then MsgBox("Node Error")
        If tt.Node3.z <> Nodes(tt.Node3.id - 1).z Then MsgBox("Node Error")
    End Sub
    ''' <summary>
    ''' Numbers, in mesh order, every shared-mesh node that lies on WallPlane and inside the
    ''' outline. Each one is appended to slabNodes with id NodeId + 1 and trailing argument 6, so
    ''' slab ids are consecutive. SlabMeshBinary is first filled with a NumericConstants value,
    ''' which nodes outside the slab keep.
    ''' </summary>
    Public Sub constructNodes(ByRef SlabMeshBinary() As Integer, ByRef mesh3D As Gmsh3D, ByRef NodeId As Integer, ByRef geotol As Double)
        Dim i As Integer
        For i = 0 To SlabMeshBinary.GetUpperBound(0)
            SlabMeshBinary(i) = NumericConstants.GetInt(3327)
        Next
        For i = 0 To mesh3D.nodes.Count - 1
            If WallPlane.IsInPlane(mesh3D.nodes(i).x, mesh3D.nodes(i).y, mesh3D.nodes(i).z) Then
                If withinperimeter(mesh3D.nodes(i).x, mesh3D.nodes(i).y, mesh3D.nodes(i).z) Then
                    slabNodes.Add(New FEnode3D(NodeId + 1, mesh3D.nodes(i).x, mesh3D.nodes(i).y, mesh3D.nodes(i).z, 6))
                    SlabMeshBinary(i) = NodeId
                    NodeId = NodeId + 1
                End If
            End If
        Next
        '
    End Sub
    ''' <summary>
    ''' Builds each stored shell and volume connection against the component the importer returns
    ''' for its stored tag. stg is passed through unchanged.
    ''' </summary>
    Friend Sub ConstructInterfaces(ByRef mh As FeModelImporter, ByRef stg As Integer)
        Dim i As Integer
        For i = 0 To ShelltoShellConnections.Count - 1
            ShelltoShellConnections(i).createInterface(Me, mh.getComponent(ShelltoShellConnections(i).ShellTag2), stg)
        Next
        For i = 0 To ShelltoVolumeConnections.Count - 1
            ShelltoVolumeConnections(i).createInterface(Me, mh.getComponent(ShelltoVolumeConnections(i).volumeTag), stg)
        Next
    End Sub
    ''' <summary>
    ''' Point inclusion over the outline triangles. It returns True at the first triangle whose
    ''' withinTriangle accepts the point, and False when none does or meshTriangles is empty.
    ''' </summary>
    Public Function withinperimeter(ByVal xo As Double, ByVal yo As Double, ByVal zo As Double) As Boolean
        Dim i As Integer
        For i = 0 To meshTriangles.Count - 1
            If meshTriangles(i).withinTriangle(xo, yo, zo) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Z component of the cross product of two in-plane vectors. The parameters are untyped, so x
    ''' and y are resolved at run time.
    ''' </summary>
    Public Function cross2D(ByVal u, ByVal v)
        Return (u.x * v.y - u.y * v.x)
    End Function
    ''' <summary>
    ''' Linear search for the first slab node within a NumericConstants tolerance on each coordinate
    ''' separately, which is a box test rather than a distance test. The function has no declared
    ''' type, so it returns either the FEnode3D or, after a message box, the integer -1.
    ''' </summary>
    Public Function getNode(ByRef x As Double, ByRef y As Double, ByRef z As Double)
        Dim a As Integer
        For a = 0 To slabNodes.Count - 1
            If Math.Abs(slabNodes(a).x - x) <= NumericConstants.GetDouble(426) Then
                If Math.Abs(slabNodes(a).y - y) <= NumericConstants.GetDouble(426) Then
                    If Math.Abs(slabNodes(a).z - z) <= NumericConstants.GetDouble(426) Then
                        Return slabNodes(a)
                    End If
                End If
            End If
        Next
        MsgBox("slab Node not found ")
        Return -1
    End Function
    ''' <summary>
    ''' Builds per-stage activity flags for elements and nodes. The arrays run from 0 to nstages, so
    ''' isActive must have at least nstages + 1 entries. In stages where the slab is inactive, every
    ''' flag stays False. Call this after ConstructModel and after the holes are set.
    ''' </summary>
    Public Sub defineActivity(ByRef nstages As Integer)
        Dim i, a, c As Integer
        '
        For a = 0 To slabNodes.Count - 1
            slabNodes(a).Active = New Boolean(nstages) {}
        Next
        For a = 0 To slabElements.Count - 1
            slabElements(a).Active = New Boolean(nstages) {}
        Next
        For i = 0 To nstages
            If isActive(i) = True Then
                'Slab
                For a = 0 To slabElements.Count - 1
                    ' An element is active unless its centroid lies inside a hole that is active
                    ' in the same stage; the first such hole ends the search.
                    slabElements(a).Active(i) = True
                    For c = 0 To SlabHoles.Count - 1
                        If SlabHoles(c).isactive(i) Then
                            If SlabHoles(c).InPolygon(slabElements(a).CentroidX, slabElements(a).CentroidY, slabElements(a).CentroidZ) Then
                                slabElements(a).Active(i) = False
                                Exit For
                            End If
                        End If
                    Next
                Next
            End If
        Next
        '
        For i = 0 To nstages
            If isActive(i) = True Then
                ' A node is active in a stage exactly when at least one active element uses it.
                ' auxb is indexed by id offset from the first slab node; for example, first id 101
                ' puts node 105 at position 4. A fresh array per stage starts all False.
                Dim auxb(slabNodes.Count - 1) As Boolean
                For c = 0 To slabElements.Count - 1
                    If slabElements(c).Active(i) = True Then
                        auxb(slabElements(c).Node1.id - slabNodes(0).id) = True
                        auxb(slabElements(c).Node2.id - slabNodes(0).id) = True
                        auxb(slabElements(c).Node3.id - slabNodes(0).id) = True
                    End If
                Next
                '
                For c = 0 To slabNodes.Count - 1
                    slabNodes(c).Active(i) = auxb(c)
                Next
            End If
        Next
        '
    End Sub
    ''' <summary>
    ''' Applies the geometry modifier to the slab nodes and to both soil contact node lists. Because
    ''' it reads ConnectionSoil, a slab using modified geometry must be embedded in soil.
    ''' </summary>
    Public Sub ConstructModifiedGeometry()
        If Use_ModifiedGeometry Then
            Dim i As Integer
            For i = 0 To slabNodes.Count - 1
                ModifiedGeometry.ModifyNode(slabNodes(i))
            Next
            For i = 0 To ConnectionSoil.ContactN1.Count - 1
                ModifiedGeometry.ModifyNode(ConnectionSoil.ContactN1(i))
            Next
            For i = 0 To ConnectionSoil.ContactN2.Count - 1
                ModifiedGeometry.ModifyNode(ConnectionSoil.ContactN2(i))
            Next
        End If
    End Sub
    '
    Public Sub record(ByRef outputfile As StreamWriter)
        ' Writes every element's definition, in isotropic or orthotropic format according to the
        ' constructor used, then the soil connection if there is one. Stage-dependent data are
        ' written by recordStage.
        Dim a As Integer
        For a = 0 To slabElements.Count - 1
            If isotropic Then
                slabElements(a).record(outputfile, YoungsModulus, Thickness, PoissonRatio, LocalAxis1, LocalAxis2)
            Else
                slabElements(a).recordOtho(outputfile, YoungsModulus, MembraneStiffness1, MembraneStiffness2, MembraneStiffness12, MembraneStiffness13, MembraneStiffness23, PoissonRatio, PoissonRatio12, Inertia1, Inertia2, Inertia12, LocalAxis1, LocalAxis2)
            End If
        Next
        If EmbededInSoil Then ConnectionSoil.record(outputfile)
    End Sub
    ''' <summary>
    ''' Writes the shell and volume connections in their stored order. The soil connection is
    ''' written by record instead.
    ''' </summary>
    Public Sub recordInterfaces(ByRef outputfile As StreamWriter)
        Dim a As Integer
        For a = 0 To ShelltoShellConnections.Count - 1
            ShelltoShellConnections(a).record(outputfile)
        Next
        '
        For a = 0 To ShelltoVolumeConnections.Count - 1
            ShelltoVolumeConnections(a).record(outputfile)
        Next
    End Sub
    ''' <summary>
    ''' Writes one stage's changes. If the structure is disabled or the slab is inactive in stg,
    ''' every element is removed and every node marked inactive. Otherwise only elements and nodes
    ''' flagged False by defineActivity are removed or marked, and each active element gets a
    ''' self-weight load. Connections receive a flag meaning the slab is present; loads receive its
    ''' negation.
    ''' </summary>
    Public Sub recordStage(ByRef outputfile As IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        Dim a As Integer
        If disablestruct = True Or isActive(stg) = False Then
            For a = 0 To slabElements.Count - 1
                outputfile.WriteLine("set removele " + CStr(slabElements(a).ElementId))
            Next
            '
            For a = 0 To slabNodes.Count - 1
                outputfile.WriteLine("nodeset inactive " + CStr(slabNodes(a).id))
            Next
        Else
            For a = 0 To slabElements.Count - 1
                If slabElements(a).Active(stg) = False Then
                    outputfile.WriteLine("set removele " + CStr(slabElements(a).ElementId))
                End If
            Next
            '
            For a = 0 To slabNodes.Count - 1
                If slabNodes(a).Active(stg) = False Then
                    outputfile.WriteLine("nodeset inactive " + CStr(slabNodes(a).id))
                End If
            Next
            '
            For a = 0 To slabElements.Count - 1
                If slabElements(a).Active(stg) Then
                    ' Self-weight is written per active element as the area load (0, 0, -Density)
                    ' with the last three components zero, so removed elements carry none.
                    slabElements(a).recordAreaLoad(outputfile, 0, 0, -Density, 0, 0, 0)
                End If
            Next
        End If
        '
        If EmbededInSoil Then ConnectionSoil.recordStage(outputfile, stg, (disablestruct = True Or isActive(stg) = False) = False)
        '
        For a = 0 To ShelltoShellConnections.Count - 1
            ' The third argument is True only when the structure is enabled and the slab is
            ' active. For example, disablestruct False with isActive(stg) True gives True, and
            ' either condition failing gives False.
            ShelltoShellConnections(a).recordStage(stg, outputfile, (disablestruct = True Or isActive(stg) = False) = False)
        Next
        '
        For a = 0 To ShelltoVolumeConnections.Count - 1
            ShelltoVolumeConnections(a).recordStage(stg, outputfile, (disablestruct = True Or isActive(stg) = False) = False)
        Next
        '
        For a = 0 To Pointloads.Count - 1
            ' Loads get the opposite sense: True here means the structure is switched off for this
            ' stage.
            Pointloads(a).record(outputfile, stg, disablestruct Or isActive(stg) = False)
        Next
        '
        For a = 0 To Lineloads.Count - 1
            Lineloads(a).record(outputfile, stg, disablestruct Or isActive(stg) = False)
        Next
        '
        For a = 0 To arealoads.Count - 1
            arealoads(a).record(outputfile, stg, disablestruct Or isActive(stg) = False)
        Next
        '
        If IsNothing(ImposedDisplacementField) = False Then
            ' Imposed displacements are written only for soil contact nodes active in the stage,
            ' at those nodes' coordinates. Because this reads ConnectionSoil, an imposed field
            ' needs a soil-embedded slab.
            If disablestruct = False And ImposedDisplacementField.IsActive(stg) Then
                For a = 0 To ConnectionSoil.ContactN1.Count - 1
                    If ConnectionSoil.ContactN1(a).Active(stg) Then
                        ImposedDisplacementField.record(outputfile, stg, ConnectionSoil.ContactN1(a).id, ConnectionSoil.ContactN1(a).x, ConnectionSoil.ContactN1(a).y, ConnectionSoil.ContactN1(a).z)
                    End If
                Next
            End If
        End If
        '
        outputfile.WriteLine("*elset,elset=" + tag)
        For a = 0 To arealoads_meshless.Count - 1
            arealoads_meshless(a).record(outputfile, stg, disablestruct Or isActive(stg) = False)
        Next
    End Sub
    ''' <summary>
    ''' Writes one node line per slab node, each element's definition with the isotropic data, and,
    ''' for soil-embedded slabs, one PyLiq1 element line per spring. Each spring line links nodei
    ''' and nodej and ends with the fixed values 1 1 -1.
    ''' </summary>
    Public Sub recordopensees(ByRef outputfile As StreamWriter, ByRef stg As Integer)
        Dim a As Integer
        For a = 0 To slabNodes.Count - 1
            outputfile.WriteLine("node " + CStr(slabNodes(a).id) + " " + CStr(slabNodes(a).x) + " " + CStr(slabNodes(a).y) + " " + CStr(slabNodes(a).z))
        Next
        For a = 0 To slabElements.Count - 1
            slabElements(a).recordOpensees(outputfile, YoungsModulus, PoissonRatio, Thickness)
        Next
        If EmbededInSoil Then
            For a = 0 To ConnectionSoil.springElements.Count - 1
                outputfile.WriteLine("element PyLiq1 " + CStr(ConnectionSoil.springElements(a).eleid) + " " + CStr(ConnectionSoil.springElements(a).nodei.id) + " " + CStr(ConnectionSoil.springElements(a).nodej.id) + " 1 1 -1")
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes the area loads for stage stg, passing True when the slab is inactive in that stage.
    ''' </summary>
    Public Sub recordLoadsOpensees(ByRef outputfile As StreamWriter, ByRef stg As Integer)
        For a = 0 To arealoads.Count - 1
            arealoads(a).recordOpensees(outputfile, stg, isActive(stg) = False)
        Next
    End Sub
    ' Post-processing
    Public Sub Import(ByRef stg As Integer)
        ' File-based overload; it reads this stage's shell result file and smooths the values.
        ImportStress(stg)
    End Sub
    Public Sub Import(ByRef stresses(,) As Double, ByRef stg As Integer)
        ' Array overload: row ElementId - 1 of stresses holds element ElementId. Columns 1 to 32
        ' hold four groups of eight values for slots 0 to 3; for example, slot 2 uses columns 17
        ' to 24. Column 0 is not read, and unlike ImportStress, Membrane11 keeps its sign.
        If slabElements.Count = 0 Then Exit Sub
        Dim i As Integer
        For i = 0 To slabElements.Count - 1
            slabElements(i).Stiffness11(0) = stresses(slabElements(i).ElementId - 1, 1)
            slabElements(i).Stiffness22(0) = stresses(slabElements(i).ElementId - 1, 2)
            slabElements(i).Stiffness12(0) = stresses(slabElements(i).ElementId - 1, 3)
            slabElements(i).Membrane11(0) = stresses(slabElements(i).ElementId - 1, 4)
            slabElements(i).Membrane22(0) = stresses(slabElements(i).ElementId - 1, 5)
            slabElements(i).Membrane12(0) = stresses(slabElements(i).ElementId - 1, 6)
            slabElements(i).ShearForce1(0) = stresses(slabElements(i).ElementId - 1, 7)
            slabElements(i).ShearForce2(0) = stresses(slabElements(i).ElementId - 1, 8)
            ' 
            slabElements(i).Stiffness11(1) = stresses(slabElements(i).ElementId - 1, 9)
            slabElements(i).Stiffness22(1) = stresses(slabElements(i).ElementId - 1, 10)
            slabElements(i).Stiffness12(1) = stresses(slabElements(i).ElementId - 1, 11)
            slabElements(i).Membrane11(1) = stresses(slabElements(i).ElementId - 1, 12)
            slabElements(i).Membrane22(1) = stresses(slabElements(i).ElementId - 1, 13)
            slabElements(i).Membrane12(1) = stresses(slabElements(i).ElementId - 1, 14)
            slabElements(i).ShearForce1(1) = stresses(slabElements(i).ElementId - 1, 15)
            slabElements(i).ShearForce2(1) = stresses(slabElements(i).ElementId - 1, 16)
            '
            slabElements(i).Stiffness11(2) = stresses(slabElements(i).ElementId - 1, 17)
            slabElements(i).Stiffness22(2) = stresses(slabElements(i).ElementId - 1, 18)
            slabElements(i).Stiffness12(2) = stresses(slabElements(i).ElementId - 1, 19)
            slabElements(i).Membrane11(2) = stresses(slabElements(i).ElementId - 1, 20)
            slabElements(i).Membrane22(2) = stresses(slabElements(i).ElementId - 1, 21)
            slabElements(i).Membrane12(2) = stresses(slabElements(i).ElementId - 1, 22)
            slabElements(i).ShearForce1(2) = stresses(slabElements(i).ElementId - 1, 23)
            slabElements(i).ShearForce2(2) = stresses(slabElements(i).ElementId - 1, 24)
            '
            slabElements(i).Stiffness11(3) = stresses(slabElements(i).ElementId - 1, 25)
            slabElements(i).Stiffness22(3) = stresses(slabElements(i).ElementId - 1, 26)
            slabElements(i).Stiffness12(3) = stresses(slabElements(i).ElementId - 1, 27)
            slabElements(i).Membrane11(3) = stresses(slabElements(i).ElementId - 1, 28)
            slabElements(i).Membrane22(3) = stresses(slabElements(i).ElementId - 1, 29)
            slabElements(i).Membrane12(3) = stresses(slabElements(i).ElementId - 1, 30)
            slabElements(i).ShearForce1(3) = stresses(slabElements(i).ElementId - 1, 31)
            slabElements(i).ShearForce2(3) = stresses(slabElements(i).ElementId - 1, 32)
            '
        Next
        ' Nodal averages are recomputed as soon as the element values change.
        SmoothingStresses()
    End Sub
    ''' <summary>
    ''' Reads Shell_results_Stg&lt;stg+1&gt;.txt under the UnitConversions.ColumnHeaderText path, so
    ''' stage 0 reads Stg1. The file needs one line per element in id order with no header. Skipping
    ''' ElementId - 1 lines lands on the first slab element; for example, first id 51 skips 50
    ''' lines. Tokens split on spaces or tabs, token 0 is ignored, and tokens 1 to 32 fill slots 0
    ''' to 3 with Membrane11 negated.
    ''' </summary>
    Public Sub ImportStress(ByRef stg As Integer)
        If slabElements.Count = 0 Then Exit Sub
        Dim filebin As String = UnitConversions.ColumnHeaderText + "Shell_results_Stg" + CStr(stg + 1) + ".txt"
        Dim inputfile As New StreamReader(filebin)
        Dim i, n As Integer
        For n = 1 To slabElements(0).ElementId - 1
            inputfile.ReadLine()
        Next
        Dim varstr() As String
        For i = 0 To slabElements.Count - 1
            ' A line that fails to parse, or a read past the end of the file, is caught and
            ' skipped. That element keeps its previous values, and reading continues with the next
            ' line.
            Try
                varstr = inputfile.ReadLine.Split({" ", ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                slabElements(i).Stiffness11(0) = CType(varstr(1), Double)
                slabElements(i).Stiffness22(0) = CType(varstr(2), Double)
                slabElements(i).Stiffness12(0) = CType(varstr(3), Double)
                slabElements(i).Membrane11(0) = -CType(varstr(4), Double)
                slabElements(i).Membrane22(0) = CType(varstr(5), Double)
                slabElements(i).Membrane12(0) = CType(varstr(6), Double)
                slabElements(i).ShearForce1(0) = CType(varstr(7), Double)
                slabElements(i).ShearForce2(0) = CType(varstr(8), Double)
                ' 
                slabElements(i).Stiffness11(1) = CType(varstr(9), Double)
                slabElements(i).Stiffness22(1) = CType(varstr(10), Double)
                slabElements(i).Stiffness12(1) = CType(varstr(11), Double)
                slabElements(i).Membrane11(1) = -CType(varstr(12), Double)
                slabElements(i).Membrane22(1) = CType(varstr(13), Double)
                slabElements(i).Membrane12(1) = CType(varstr(14), Double)
                slabElements(i).ShearForce1(1) = CType(varstr(15), Double)
                slabElements(i).ShearForce2(1) = CType(varstr(16), Double)
                '
                slabElements(i).Stiffness11(2) = CType(varstr(17), Double)
                slabElements(i).Stiffness22(2) = CType(varstr(18), Double)
                slabElements(i).Stiffness12(2) = CType(varstr(19), Double)
                slabElements(i).Membrane11(2) = -CType(varstr(20), Double)
                slabElements(i).Membrane22(2) = CType(varstr(21), Double)
                slabElements(i).Membrane12(2) = CType(varstr(22), Double)
                slabElements(i).ShearForce1(2) = CType(varstr(23), Double)
                slabElements(i).ShearForce2(2) = CType(varstr(24), Double)
                '
                slabElements(i).Stiffness11(3) = CType(varstr(25), Double)
                slabElements(i).Stiffness22(3) = CType(varstr(26), Double)
                slabElements(i).Stiffness12(3) = CType(varstr(27), Double)
                slabElements(i).Membrane11(3) = -CType(varstr(28), Double)
                slabElements(i).Membrane22(3) = CType(varstr(29), Double)
                slabElements(i).Membrane12(3) = CType(varstr(30), Double)
                slabElements(i).ShearForce1(3) = CType(varstr(31), Double)
                slabElements(i).ShearForce2(3) = CType(varstr(32), Double)
            Catch ex As Exception
            End Try
        Next
        inputfile.Close()
        SmoothingStresses()
    End Sub
    ''' <summary>
    ''' Averages element values at the nodes. Node1 takes slot 3, Node2 slot 2 and Node3 slot 1, so
    ''' slot 0 is not used. Each node sums the contributions of its elements and divides by their
    ''' count; for example, s11 values 2, 4 and 6 from three elements give 4. Indexing by id minus
    ''' the first id relies on consecutive slab node ids.
    ''' </summary>
    Public Sub SmoothingStresses()
        Dim numberpertinentelem(slabNodes.Count - 1) As Integer
        shellResults.redimResults(slabNodes.Count - 1)
        Dim ix As Integer
        For i = 0 To slabElements.Count - 1
            ix = slabElements(i).Node1.id - slabNodes(0).id
            shellResults.s11(ix) += slabElements(i).Stiffness11(3)
            shellResults.s22(ix) += slabElements(i).Stiffness22(3)
            shellResults.s12(ix) += slabElements(i).Stiffness12(3)
            shellResults.m11(ix) += slabElements(i).Membrane11(3)
            shellResults.m22(ix) += slabElements(i).Membrane22(3)
            shellResults.m12(ix) += slabElements(i).Membrane12(3)
            shellResults.q1(ix) += slabElements(i).ShearForce1(3)
            shellResults.q2(ix) += slabElements(i).ShearForce2(3)
            numberpertinentelem(ix) += 1
            '
            ix = slabElements(i).Node2.id - slabNodes(0).id
            shellResults.s11(ix) += slabElements(i).Stiffness11(2)
            shellResults.s22(ix) += slabElements(i).Stiffness22(2)
            shellResults.s12(ix) += slabElements(i).Stiffness12(2)
            shellResults.m11(ix) += slabElements(i).Membrane11(2)
            shellResults.m22(ix) += slabElements(i).Membrane22(2)
            shellResults.m12(ix) += slabElements(i).Membrane12(2)
            shellResults.q1(ix) += slabElements(i).ShearForce1(2)
            shellResults.q2(ix) += slabElements(i).ShearForce2(2)
            numberpertinentelem(ix) += 1
            '
            ix = slabElements(i).Node3.id - slabNodes(0).id
            shellResults.s11(ix) += slabElements(i).Stiffness11(1)
            shellResults.s22(ix) += slabElements(i).Stiffness22(1)
            shellResults.s12(ix) += slabElements(i).Stiffness12(1)
            shellResults.m11(ix) += slabElements(i).Membrane11(1)
            shellResults.m22(ix) += slabElements(i).Membrane22(1)
            shellResults.m12(ix) += slabElements(i).Membrane12(1)
            shellResults.q1(ix) += slabElements(i).ShearForce1(1)
            shellResults.q2(ix) += slabElements(i).ShearForce2(1)
            numberpertinentelem(ix) += 1
        Next
        For i = 0 To slabNodes.Count - 1
            shellResults.s11(i) = shellResults.s11(i) / numberpertinentelem(i)
            shellResults.s22(i) = shellResults.s22(i) / numberpertinentelem(i)
            shellResults.s12(i) = shellResults.s12(i) / numberpertinentelem(i)
            shellResults.m11(i) = shellResults.m11(i) / numberpertinentelem(i)
            shellResults.m22(i) = shellResults.m22(i) / numberpertinentelem(i)
            shellResults.m12(i) = shellResults.m12(i) / numberpertinentelem(i)
            shellResults.q1(i) = shellResults.q1(i) / numberpertinentelem(i)
            shellResults.q2(i) = shellResults.q2(i) / numberpertinentelem(i)
        Next
    End Sub
    ''' <summary>
    ''' Reads Struct_node_displacements_Stg&lt;stg+1&gt;.txt, skipping lines up to the first slab
    ''' node id so that line k holds node k. Tokens 1 to 3 give ux, uy and uz per slab node. Those
    ''' values are then interpolated at each point of ndis into duxp, duyp and duzp, which must be
    ''' at least as long as ndis. Lines that fail to parse leave zeros.
    ''' </summary>
    Friend Sub ImportPointResults(ByRef stg As Integer, ByRef ndis() As NodeTools.Node, ByRef duxp() As Double, ByRef duyp() As Double, ByRef duzp() As Double)
        Dim filebin As String = UnitConversions.ColumnHeaderText + "Struct_node_displacements_Stg" + CStr((stg + 1)) + ".txt"
        Dim inputfile As New StreamReader(filebin)
        Dim i, n As Integer
        For n = 1 To slabNodes(0).id - 1
            inputfile.ReadLine()
        Next
        Dim uxp(slabNodes.Count - 1), uyp(slabNodes.Count - 1), uzp(slabNodes.Count - 1) As Double
        Dim varstr() As String
        For i = 0 To slabNodes.Count - 1
            Try
                varstr = inputfile.ReadLine.Split({" ", ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                uxp(i) = CType(varstr(1), Double)
                uyp(i) = CType(varstr(2), Double)
                uzp(i) = CType(varstr(3), Double)
            Catch ex As Exception
            End Try
        Next
        For i = 0 To ndis.GetUpperBound(0)
            Dim valstri(2) As Double
            getTriangleWithP(ndis(i).X, ndis(i).Y, ndis(i).Z, uxp, uyp, uzp, valstri)
            duxp(i) = valstri(0)
            duyp(i) = valstri(1)
            duzp(i) = valstri(2)
        Next
        inputfile.Close()
    End Sub
    ''' <summary>
    ''' Interpolates nodal values at a point using the three weights PointInTriangle returns for the
    ''' containing element. Every element is tested without stopping, so when a point lies on shared
    ''' edges the last matching element wins. If none matches, vals keeps its incoming values.
    ''' </summary>
    Public Sub getTriangleWithP(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef ux() As Double, ByRef uy() As Double, ByRef uz() As Double, ByRef vals() As Double)
        Dim a, b, c As Double
        Dim pt As Integer = slabNodes(0).id
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                vals(0) = a * ux(slabElements(i).Node1.id - pt) + b * ux(slabElements(i).Node2.id - pt) + c * ux(slabElements(i).Node3.id - pt)
                vals(1) = a * uy(slabElements(i).Node1.id - pt) + b * uy(slabElements(i).Node2.id - pt) + c * uy(slabElements(i).Node3.id - pt)
                vals(2) = a * uz(slabElements(i).Node1.id - pt) + b * uz(slabElements(i).Node2.id - pt) + c * uz(slabElements(i).Node3.id - pt)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Feeds each node's displacements, rotations and smoothed results into the coordinator's
    ''' running minima and maxima, which Plot later reads as colour ranges.
    ''' </summary>
    Public Sub adjustMinMax(shellResultsCoordinator As shellResultsCoordinator)
        For a = 0 To slabNodes.Count - 1
            shellResultsCoordinator.updateDuMinMax(slabNodes(a).ux, slabNodes(a).uy, slabNodes(a).uz, slabNodes(a).rx, slabNodes(a).ry, slabNodes(a).rz)
            shellResultsCoordinator.updatestressMinMax(shellResults.s11(a), shellResults.s22(a), shellResults.s12(a), shellResults.m11(a), shellResults.m22(a), shellResults.m12(a), shellResults.q1(a), shellResults.q2(a))
        Next
    End Sub
    ''' <summary>
    ''' Cached draw buffers: preGraphics holds the outline preview and meshGraphics the latest mesh
    ''' or result view. The render methods draw whichever buffer was built last.
    ''' </summary>
    Private preGraphics As GraphicsObjectInt
    Private meshGraphics As GraphicsObjectInt
    ''' <summary>
    ''' Builds an unindexed triangle list from meshTriangles. Each triangle has nine vertex floats,
    ''' nine normal floats (the face normal repeated at each corner) and nine gray colour channels.
    ''' The indices simply count up; for example, two triangles give indices 0 to 5.
    ''' </summary>
    Public Sub updateGraphics_Pre()
        '
        Dim gr As New GraphicsObjectInt
        Dim lefa As Integer = meshTriangles.Count
        ReDim gr.vertices(9 * lefa - 1)
        ReDim gr.normals(9 * lefa - 1)
        ReDim gr.colors(9 * lefa - 1)
        ReDim gr.indices(3 * lefa - 1)
        Dim coColor As Color = Color.Gray
        Dim i, j As Integer
        Dim normalX, normalY, normalZ As Single
        j = 0
        For i = 0 To meshTriangles.Count - 1
            gr.vertices(9 * j) = meshTriangles(i).Point1.X
            gr.vertices(9 * j + 1) = meshTriangles(i).Point1.Y
            gr.vertices(9 * j + 2) = meshTriangles(i).Point1.Z
            gr.vertices(9 * j + 3) = meshTriangles(i).Point2.X
            gr.vertices(9 * j + 4) = meshTriangles(i).Point2.Y
            gr.vertices(9 * j + 5) = meshTriangles(i).Point2.Z
            gr.vertices(9 * j + 6) = meshTriangles(i).Point3.X
            gr.vertices(9 * j + 7) = meshTriangles(i).Point3.Y
            gr.vertices(9 * j + 8) = meshTriangles(i).Point3.Z
            meshTriangles(i).normal(normalX, normalY, normalZ)
            gr.normals(9 * j) = normalX
            gr.normals(9 * j + 1) = normalY
            gr.normals(9 * j + 2) = normalZ
            gr.normals(9 * j + 3) = normalX
            gr.normals(9 * j + 4) = normalY
            gr.normals(9 * j + 5) = normalZ
            gr.normals(9 * j + 6) = normalX
            gr.normals(9 * j + 7) = normalY
            gr.normals(9 * j + 8) = normalZ
            '
            gr.colors(9 * j) = coColor.R / 255
            gr.colors(9 * j + 1) = coColor.G / 255
            gr.colors(9 * j + 2) = coColor.B / 255
            gr.colors(9 * j + 3) = coColor.R / 255
            gr.colors(9 * j + 4) = coColor.G / 255
            gr.colors(9 * j + 5) = coColor.B / 255
            gr.colors(9 * j + 6) = coColor.R / 255
            gr.colors(9 * j + 7) = coColor.G / 255
            gr.colors(9 * j + 8) = coColor.B / 255
            '
            gr.indices(3 * j) = 3 * j
            gr.indices(3 * j + 1) = 3 * j + 1
            gr.indices(3 * j + 2) = 3 * j + 2
            j += 1
        Next
        '
        gr.Wirevertices = New Single(((PerimeterX.GetUpperBound(0) + 1) * 3) - 1) {}
        gr.Wirecolors = New Single(((PerimeterX.GetUpperBound(0) + 1) * 3) - 1) {}
        gr.Wireindices = New Integer(((PerimeterX.GetUpperBound(0) + 1) * 2) - 1) {}
        Dim s As Integer
        For s = 0 To PerimeterX.GetUpperBound(0)
            gr.Wirevertices(3 * s) = PerimeterX(s)
            gr.Wirevertices(3 * s + 1) = PerimeterY(s)
            gr.Wirevertices(3 * s + 2) = PerimeterZ(s)
        Next
        For s = 0 To PerimeterX.GetUpperBound(0) - 1
            gr.Wireindices(2 * s) = s
            gr.Wireindices(2 * s + 1) = s + 1
        Next
        gr.Wireindices(2 * (PerimeterX.GetUpperBound(0) + 1) - 2) = PerimeterX.GetUpperBound(0)
        gr.Wireindices(2 * (PerimeterX.GetUpperBound(0) + 1) - 1) = 0
        '
        preGraphics = gr
    End Sub
    ''' <summary>
    ''' Hole previews are rebuilt per stage; the slab outline preview does not depend on the stage.
    ''' </summary>
    Public Sub updateGraphics_Pre_Holes(ByRef stg As Integer)
        For a = 0 To SlabHoles.Count - 1
            SlabHoles(a).updateGraphics_Pre(stg)
        Next
    End Sub
    ''' <summary>
    ''' Holes are drawn before the slab surface. preGraphics must already have been built by
    ''' updateGraphics_Pre.
    ''' </summary>
    Public Sub renderGraphics_Pre()
        For a = 0 To SlabHoles.Count - 1
            SlabHoles(a).renderGraphics_Pre()
        Next
        preGraphics.renderingStyle = 1
        preGraphics.drawWire()
        preGraphics.drawGraphicsLight()
    End Sub
    ''' <summary>
    ''' Draws the mesh as a solid plate. Each node appears twice, offset by plus and minus half the
    ''' drawn thickness along the plane normal, and both copies are scaled about the centroid by
    ''' h_localz. Extruded graphics use Thickness with one NumericConstants scale; otherwise
    ''' h_graphics is used with another. Elements inside holes active in stg are left out.
    ''' </summary>
    Public Sub updateGraphics_Mesh(ByRef stg As Integer, ByRef ExtrudeGraphics As Boolean)
        If slabNodes.Count = 0 Then Exit Sub
        '
        Dim h_local, h_localz As Double
        If ExtrudeGraphics Then
            h_local = Thickness
            h_localz = NumericConstants.GetDouble(1689)
        Else
            h_local = h_graphics
            h_localz = NumericConstants.GetDouble(9)
        End If
        Dim gr As New GraphicsObjectInt
        gr.renderingStyle = 1
        gr.PlotGraphicsType = 0
        ' Maps a node id to its position in slabNodes. It is sized by the last node's id, which is
        ' the largest because ids increase through the list.
        Dim nodelocate(slabNodes(slabNodes.Count - 1).id) As Integer
        ' Vertices 0 to n-1 form the plus-normal layer and n to 2n-1 the minus-normal layer, where
        ' n is the node count, with three floats per vertex.
        ReDim gr.vertices(((slabNodes.Count * 6) - 1))
        ReDim gr.Wirevertices(((slabNodes.Count * 6) - 1))
        ReDim gr.colors(((slabNodes.Count * 6) - 1))
        ReDim gr.texcoords(((slabNodes.Count * 4) - 1))
        Dim ix As Integer = 0
        For i = 0 To slabNodes.Count - 1
            gr.vertices(ix) = (slabNodes(i).x + WallPlane.norm(0) * h_local / 2 - CentroidX) * h_localz + CentroidX
            gr.vertices(ix + 1) = (slabNodes(i).y + WallPlane.norm(1) * h_local / 2 - CentroidY) * h_localz + CentroidY
            gr.vertices(ix + 2) = (slabNodes(i).z + WallPlane.norm(2) * h_local / 2 - CentroidZ) * h_localz + CentroidZ
            gr.Wirevertices(ix) = (slabNodes(i).x + WallPlane.norm(0) * h_local / 2 - CentroidX) * h_localz + CentroidX
            gr.Wirevertices(ix + 1) = (slabNodes(i).y + WallPlane.norm(1) * h_local / 2 - CentroidY) * h_localz + CentroidY
            gr.Wirevertices(ix + 2) = (slabNodes(i).z + WallPlane.norm(2) * h_local / 2 - CentroidZ) * h_localz + CentroidZ
            ix = ix + 3
            nodelocate(slabNodes(i).id) = i
        Next
        For i = 0 To slabNodes.Count - 1
            gr.vertices(ix) = (slabNodes(i).x - WallPlane.norm(0) * h_local / 2 - CentroidX) * h_localz + CentroidX
            gr.vertices(ix + 1) = (slabNodes(i).y - WallPlane.norm(1) * h_local / 2 - CentroidY) * h_localz + CentroidY
            gr.vertices(ix + 2) = (slabNodes(i).z - WallPlane.norm(2) * h_local / 2 - CentroidZ) * h_localz + CentroidZ
            gr.Wirevertices(ix) = (slabNodes(i).x - WallPlane.norm(0) * h_local / 2 - CentroidX) * h_localz + CentroidX
            gr.Wirevertices(ix + 1) = (slabNodes(i).y - WallPlane.norm(1) * h_local / 2 - CentroidY) * h_localz + CentroidY
            gr.Wirevertices(ix + 2) = (slabNodes(i).z - WallPlane.norm(2) * h_local / 2 - CentroidZ) * h_localz + CentroidZ
            ix = ix + 3
        Next
        Dim j As Integer = 0
        Dim ii As Integer = 0
        ' Colours and texture coordinates are written for both layers in one pass. The second
        ' layer is offset by 3n colour floats and 2n texture floats.
        For i = 0 To slabNodes.Count - 1
            Dim a As Double = 0
            Dim coColor As Color = Color.LightGray
            gr.colors(j) = coColor.R / 255
            gr.colors(j + 1) = coColor.G / 255
            gr.colors(j + 2) = coColor.B / 255
            ' The texture coordinate is the value a clamped between two NumericConstants bounds;
            ' here a is 0 for every node, so the whole mesh gets one light gray shade.
            gr.texcoords(ii) = Math.Min(Math.Max(a, NumericConstants.GetDouble(241)), NumericConstants.GetDouble(478))
            gr.texcoords(ii + 1) = NumericConstants.GetFloat(0)
            gr.colors(j + 3 * slabNodes.Count) = coColor.R / 255
            gr.colors(j + 1 + 3 * slabNodes.Count) = coColor.G / 255
            gr.colors(j + 2 + 3 * slabNodes.Count) = coColor.B / 255
            gr.texcoords(ii + 2 * slabNodes.Count) = Math.Min(Math.Max(a, NumericConstants.GetDouble(241)), NumericConstants.GetDouble(478))
            gr.texcoords(ii + 1 + 2 * slabNodes.Count) = NumericConstants.GetFloat(0)
            j = j + 3
            ii = ii + 2
        Next
        Dim lefa As Integer = 0
        ' Hole flags are counted first so that the index arrays hold only visible elements; for
        ' example, 200 elements with 30 in holes give 170 × 24 indices.
        Dim hole(slabElements.Count - 1) As Boolean
        For i = 0 To slabElements.Count - 1
            For j = 0 To SlabHoles.Count - 1
                If SlabHoles(j).isactive(stg) AndAlso SlabHoles(j).InPolygon(slabElements(i).CentroidX, slabElements(i).CentroidY, slabElements(i).CentroidZ) Then
                    hole(i) = True
                    lefa = lefa + 1
                    Exit For
                End If
            Next
        Next
        lefa = slabElements.Count - lefa
        ReDim gr.indices((24 * lefa) - 1)
        ix = 0
        For i = 0 To slabElements.Count - 1
            If hole(i) = False Then
                ' Each visible element gets 24 indices. They cover its triangle on each layer,
                ' then three side faces of two triangles each, on edges 1-2, 1-3 and 2-3, which
                ' close the plate's thickness.
                gr.indices(ix) = nodelocate(slabElements(i).Node1.id)
                gr.indices(ix + 1) = nodelocate(slabElements(i).Node2.id)
                gr.indices(ix + 2) = nodelocate(slabElements(i).Node3.id)
                gr.indices(ix + 3) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.indices(ix + 4) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.indices(ix + 5) = nodelocate(slabElements(i).Node3.id) + slabNodes.Count
                gr.indices(ix + 6) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.indices(ix + 7) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.indices(ix + 8) = nodelocate(slabElements(i).Node2.id)
                gr.indices(ix + 9) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.indices(ix + 10) = nodelocate(slabElements(i).Node2.id)
                gr.indices(ix + 11) = nodelocate(slabElements(i).Node1.id)
                gr.indices(ix + 12) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.indices(ix + 13) = nodelocate(slabElements(i).Node3.id) + slabNodes.Count
                gr.indices(ix + 14) = nodelocate(slabElements(i).Node3.id)
                gr.indices(ix + 15) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.indices(ix + 16) = nodelocate(slabElements(i).Node3.id)
                gr.indices(ix + 17) = nodelocate(slabElements(i).Node1.id)
                gr.indices(ix + 18) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.indices(ix + 19) = nodelocate(slabElements(i).Node3.id) + slabNodes.Count
                gr.indices(ix + 20) = nodelocate(slabElements(i).Node3.id)
                gr.indices(ix + 21) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.indices(ix + 22) = nodelocate(slabElements(i).Node3.id)
                gr.indices(ix + 23) = nodelocate(slabElements(i).Node2.id)
                ix = ix + 24
            End If
        Next
        '
        gr.Wirecolors = New Single(((slabNodes.Count * 6) - 1)) {}
        ' Each element gets 18 wire indices: the three edges on each layer plus one segment
        ' joining each corner to its copy on the other layer.
        gr.Wireindices = New Integer((18 * lefa) - 1) {}
        ix = 0
        For i = 0 To slabElements.Count - 1
            If hole(i) = False Then
                gr.Wireindices(ix) = nodelocate(slabElements(i).Node1.id)
                gr.Wireindices(ix + 1) = nodelocate(slabElements(i).Node2.id)
                gr.Wireindices(ix + 2) = nodelocate(slabElements(i).Node2.id)
                gr.Wireindices(ix + 3) = nodelocate(slabElements(i).Node3.id)
                gr.Wireindices(ix + 4) = nodelocate(slabElements(i).Node3.id)
                gr.Wireindices(ix + 5) = nodelocate(slabElements(i).Node1.id)
                gr.Wireindices(ix + 6) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.Wireindices(ix + 7) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.Wireindices(ix + 8) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.Wireindices(ix + 9) = nodelocate(slabElements(i).Node3.id) + slabNodes.Count
                gr.Wireindices(ix + 10) = nodelocate(slabElements(i).Node3.id) + slabNodes.Count
                gr.Wireindices(ix + 11) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.Wireindices(ix + 12) = nodelocate(slabElements(i).Node1.id)
                gr.Wireindices(ix + 13) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.Wireindices(ix + 14) = nodelocate(slabElements(i).Node2.id)
                gr.Wireindices(ix + 15) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.Wireindices(ix + 16) = nodelocate(slabElements(i).Node3.id)
                gr.Wireindices(ix + 17) = nodelocate(slabElements(i).Node3.id) + slabNodes.Count
                ix = ix + 18
            End If
        Next
        meshGraphics = gr
    End Sub
    ''' <summary>
    ''' Draws the last built meshGraphics, if any, as wire plus surface.
    ''' </summary>
    Public Sub renderGraphics_Mesh()
        If Not IsNothing(meshGraphics) Then
            meshGraphics.renderingStyle = 1
            meshGraphics.drawWire()
            meshGraphics.drawgraphicsAuto()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds load arrows for the stage, with each load kind in its own colour. Point loads
    ''' receive scale_trap for two parameters.
    ''' </summary>
    Public Sub updateGraphics_Mesh_Loads(ByRef Arrow_t As Double, ByRef scale_trap As Double, ByRef stg As Integer)
        For a = 0 To arealoads_meshless.Count - 1
            arealoads_meshless(a).updateGraphics(Arrow_t, scale_trap, stg, Color.SkyBlue)
        Next
        For a = 0 To arealoads.Count - 1
            arealoads(a).updateGraphics(Arrow_t, scale_trap, stg, Color.Red)
        Next
        For a = 0 To Lineloads.Count - 1
            Lineloads(a).updateGraphics(Arrow_t, scale_trap, stg, Color.Coral)
        Next
        For a = 0 To Pointloads.Count - 1
            Pointloads(a).updateGraphics(Arrow_t, scale_trap, scale_trap, stg, Color.Magenta)
        Next
    End Sub
    ''' <summary>
    ''' Meshless area loads are drawn only when active in stg. The other loads draw whatever their
    ''' last updateGraphics built.
    ''' </summary>
    Public Sub renderGraphics_Mesh_Loads(ByRef stg As Integer)
        For a = 0 To arealoads_meshless.Count - 1
            If arealoads_meshless(a).isActive(stg) Then
                arealoads_meshless(a).renderGraphics()
            End If
        Next
        For a = 0 To Pointloads.Count - 1
            Pointloads(a).renderGraphics()
        Next
        For a = 0 To Lineloads.Count - 1
            Lineloads(a).renderGraphics()
        Next
        For a = 0 To arealoads.Count - 1
            arealoads(a).renderGraphics()
        Next
    End Sub
    ''' <summary>
    ''' Result view with the same doubled-layer geometry as updateGraphics_Mesh, with
    ''' culture_reverse taking the place of ExtrudeGraphics. When Smooth_graphics is set, vertices
    ''' also move by dscale times the nodal displacement times a NumericConstants factor; otherwise
    ''' h_plotx is 0 and the mesh stays undeformed. restype -1 selects plot type 0 and any other
    ''' value selects type 1.
    ''' </summary>
    Friend Sub updateGraphics_Post(ByRef stg As Integer, ByRef culture_reverse As Boolean, ByRef restype As Integer, ByRef shellResultsCoordinator As shellResultsCoordinator,
                                   ByRef Smooth_graphics As Boolean, ByRef dscale As Double, ByRef mh As FeModelImporter)
        If slabNodes.Count = 0 Then Exit Sub
        '
        Dim h_local, h_localz As Double
        If culture_reverse Then
            h_local = Thickness
            h_localz = NumericConstants.GetDouble(1689)
        Else
            h_local = h_graphics
            h_localz = NumericConstants.GetDouble(9)
        End If
        '
        Dim h_plotx As Double = 0
        If Smooth_graphics Then h_plotx = NumericConstants.GetDouble(9)
        '
        Dim gr As New GraphicsObjectInt
        gr.renderingStyle = 1
        If restype = -1 Then
            gr.PlotGraphicsType = 0
        Else
            gr.PlotGraphicsType = 1
        End If
        '
        Dim nodelocate(slabNodes(slabNodes.Count - 1).id) As Integer
        ReDim gr.vertices(((slabNodes.Count * 6) - 1))
        ReDim gr.Wirevertices(((slabNodes.Count * 6) - 1))
        ReDim gr.colors(((slabNodes.Count * 6) - 1))
        ReDim gr.texcoords(((slabNodes.Count * 4) - 1))
        Dim ix As Integer = 0
        For i = 0 To slabNodes.Count - 1
            gr.vertices(ix) = (slabNodes(i).x + WallPlane.norm(0) * h_local / 2 - CentroidX) * h_localz + CentroidX + h_plotx * dscale * slabNodes(i).ux
            gr.vertices(ix + 1) = (slabNodes(i).y + WallPlane.norm(1) * h_local / 2 - CentroidY) * h_localz + CentroidY + h_plotx * dscale * slabNodes(i).uy
            gr.vertices(ix + 2) = (slabNodes(i).z + WallPlane.norm(2) * h_local / 2 - CentroidZ) * h_localz + CentroidZ + h_plotx * dscale * slabNodes(i).uz
            gr.Wirevertices(ix) = (slabNodes(i).x + WallPlane.norm(0) * h_local / 2 - CentroidX) * h_localz + CentroidX + h_plotx * dscale * slabNodes(i).ux
            gr.Wirevertices(ix + 1) = (slabNodes(i).y + WallPlane.norm(1) * h_local / 2 - CentroidY) * h_localz + CentroidY + h_plotx * dscale * slabNodes(i).uy
            gr.Wirevertices(ix + 2) = (slabNodes(i).z + WallPlane.norm(2) * h_local / 2 - CentroidZ) * h_localz + CentroidZ + h_plotx * dscale * slabNodes(i).uz
            ix = ix + 3
            nodelocate(slabNodes(i).id) = i
        Next
        For i = 0 To slabNodes.Count - 1
            gr.vertices(ix) = (slabNodes(i).x - WallPlane.norm(0) * h_local / 2 - CentroidX) * h_localz + CentroidX + h_plotx * dscale * slabNodes(i).ux
            gr.vertices(ix + 1) = (slabNodes(i).y - WallPlane.norm(1) * h_local / 2 - CentroidY) * h_localz + CentroidY + h_plotx * dscale * slabNodes(i).uy
            gr.vertices(ix + 2) = (slabNodes(i).z - WallPlane.norm(2) * h_local / 2 - CentroidZ) * h_localz + CentroidZ + h_plotx * dscale * slabNodes(i).uz
            gr.Wirevertices(ix) = (slabNodes(i).x - WallPlane.norm(0) * h_local / 2 - CentroidX) * h_localz + CentroidX + h_plotx * dscale * slabNodes(i).ux
            gr.Wirevertices(ix + 1) = (slabNodes(i).y - WallPlane.norm(1) * h_local / 2 - CentroidY) * h_localz + CentroidY + h_plotx * dscale * slabNodes(i).uy
            gr.Wirevertices(ix + 2) = (slabNodes(i).z - WallPlane.norm(2) * h_local / 2 - CentroidZ) * h_localz + CentroidZ + h_plotx * dscale * slabNodes(i).uz
            ix = ix + 3
        Next
        Dim j As Integer = 0
        Dim ii As Integer = 0
        Dim mi, ma As Double
        ' mi and ma are filled by the importer from the coordinator for this restype before any
        ' node is coloured.
        mh.GetShellResultsMinMax(shellResultsCoordinator, mi, ma, restype)
        For i = 0 To slabNodes.Count - 1
            Dim coColor As Color
            Dim a As Double
            ' restype picks the field. Values 0 to 7 select the smoothed s11, s22, s12, m11, m22,
            ' m12, q1 and q2; 8 to 10 select ux, uy and uz, and 11 to 13 select rx, ry and rz.
            ' Value 14 selects sqrt(s11² + s22²), so 3 and 4 give 5, and 15 selects the length of
            ' (ux, uy). Other values give light gray at position 0.
            Select Case restype
                Case 0
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(shellResults.s11(i), ma, mi, False)
                Case 1
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(shellResults.s22(i), ma, mi, False)
                Case 2
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(shellResults.s12(i), ma, mi, False)
                Case 3
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(shellResults.m11(i), ma, mi, False)
                Case 4
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(shellResults.m22(i), ma, mi, False)
                Case 5
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(shellResults.m12(i), ma, mi, False)
                Case 6
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(shellResults.q1(i), ma, mi, False)
                Case 7
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(shellResults.q2(i), ma, mi, False)
                Case 8
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(slabNodes(i).ux, ma, mi, False)
                Case 9
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(slabNodes(i).uy, ma, mi, False)
                Case 10
                    coColor = CType(ColorMath.getColor(slabNodes(i).uz, ma, mi, False), Color)
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(slabNodes(i).uz, ma, mi, False)
                Case 11
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(slabNodes(i).rx, ma, mi, False)
                Case 12
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(slabNodes(i).ry, ma, mi, False)
                Case 13
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(slabNodes(i).rz, ma, mi, False)
                Case 14
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(Math.Sqrt(shellResults.s11(i) ^ 2 + shellResults.s22(i) ^ 2), ma, mi, False)
                Case 15
                    coColor = Color.White
                    a = ColorMath.getColorBarPosition(Math.Sqrt(slabNodes(i).ux ^ 2 + slabNodes(i).uy ^ 2), ma, mi, False)
                Case Else
                    a = 0
                    coColor = Color.LightGray
            End Select
            '
            gr.colors(j) = coColor.R / 255
            gr.colors(j + 1) = coColor.G / 255
            gr.colors(j + 2) = coColor.B / 255
            ' Both layers get the same clamped bar position as texture coordinate, so a node is
            ' coloured alike on both faces.
            gr.texcoords(ii) = Math.Min(Math.Max(a, NumericConstants.GetDouble(241)), NumericConstants.GetDouble(478))
            gr.texcoords(ii + 1) = NumericConstants.GetFloat(0)
            gr.colors(j + 3 * slabNodes.Count) = coColor.R / 255
            gr.colors(j + 1 + 3 * slabNodes.Count) = coColor.G / 255
            gr.colors(j + 2 + 3 * slabNodes.Count) = coColor.B / 255
            gr.texcoords(ii + 2 * slabNodes.Count) = Math.Min(Math.Max(a, NumericConstants.GetDouble(241)), NumericConstants.GetDouble(478))
            gr.texcoords(ii + 1 + 2 * slabNodes.Count) = NumericConstants.GetFloat(0)
            j = j + 3
            ii = ii + 2
        Next
        Dim lefa As Integer = 0
        Dim hole(slabElements.Count - 1) As Boolean
        ' Hole filtering and the index layout below match updateGraphics_Mesh.
        For i = 0 To slabElements.Count - 1
            For j = 0 To SlabHoles.Count - 1
                If SlabHoles(j).isactive(stg) AndAlso SlabHoles(j).InPolygon(slabElements(i).CentroidX, slabElements(i).CentroidY, slabElements(i).CentroidZ) Then
                    hole(i) = True
                    lefa = lefa + 1
                    Exit For
                End If
            Next
        Next
        lefa = slabElements.Count - lefa
        '
        ReDim gr.indices((24 * lefa) - 1)
        ix = 0
        For i = 0 To slabElements.Count - 1
            If hole(i) = False Then
                gr.indices(ix) = nodelocate(slabElements(i).Node1.id)
                gr.indices(ix + 1) = nodelocate(slabElements(i).Node2.id)
                gr.indices(ix + 2) = nodelocate(slabElements(i).Node3.id)
                gr.indices(ix + 3) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.indices(ix + 4) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.indices(ix + 5) = nodelocate(slabElements(i).Node3.id) + slabNodes.Count
                gr.indices(ix + 6) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.indices(ix + 7) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.indices(ix + 8) = nodelocate(slabElements(i).Node2.id)
                gr.indices(ix + 9) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.indices(ix + 10) = nodelocate(slabElements(i).Node2.id)
                gr.indices(ix + 11) = nodelocate(slabElements(i).Node1.id)
                gr.indices(ix + 12) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.indices(ix + 13) = nodelocate(slabElements(i).Node3.id) + slabNodes.Count
                gr.indices(ix + 14) = nodelocate(slabElements(i).Node3.id)
                gr.indices(ix + 15) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.indices(ix + 16) = nodelocate(slabElements(i).Node3.id)
                gr.indices(ix + 17) = nodelocate(slabElements(i).Node1.id)
                gr.indices(ix + 18) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.indices(ix + 19) = nodelocate(slabElements(i).Node3.id) + slabNodes.Count
                gr.indices(ix + 20) = nodelocate(slabElements(i).Node3.id)
                gr.indices(ix + 21) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.indices(ix + 22) = nodelocate(slabElements(i).Node3.id)
                gr.indices(ix + 23) = nodelocate(slabElements(i).Node2.id)
                ix = ix + 24
            End If
        Next
        gr.Wirecolors = New Single(((slabNodes.Count * 6) - 1)) {}
        gr.Wireindices = New Integer((18 * lefa) - 1) {}
        ix = 0
        For i = 0 To slabElements.Count - 1
            If hole(i) = False Then
                gr.Wireindices(ix) = nodelocate(slabElements(i).Node1.id)
                gr.Wireindices(ix + 1) = nodelocate(slabElements(i).Node2.id)
                gr.Wireindices(ix + 2) = nodelocate(slabElements(i).Node2.id)
                gr.Wireindices(ix + 3) = nodelocate(slabElements(i).Node3.id)
                gr.Wireindices(ix + 4) = nodelocate(slabElements(i).Node3.id)
                gr.Wireindices(ix + 5) = nodelocate(slabElements(i).Node1.id)
                gr.Wireindices(ix + 6) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.Wireindices(ix + 7) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.Wireindices(ix + 8) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.Wireindices(ix + 9) = nodelocate(slabElements(i).Node3.id) + slabNodes.Count
                gr.Wireindices(ix + 10) = nodelocate(slabElements(i).Node3.id) + slabNodes.Count
                gr.Wireindices(ix + 11) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.Wireindices(ix + 12) = nodelocate(slabElements(i).Node1.id)
                gr.Wireindices(ix + 13) = nodelocate(slabElements(i).Node1.id) + slabNodes.Count
                gr.Wireindices(ix + 14) = nodelocate(slabElements(i).Node2.id)
                gr.Wireindices(ix + 15) = nodelocate(slabElements(i).Node2.id) + slabNodes.Count
                gr.Wireindices(ix + 16) = nodelocate(slabElements(i).Node3.id)
                gr.Wireindices(ix + 17) = nodelocate(slabElements(i).Node3.id) + slabNodes.Count
                ix = ix + 18
            End If
        Next
        meshGraphics = gr
    End Sub
    ''' <summary>
    ''' Draws the same shared meshGraphics buffer as renderGraphics_Mesh.
    ''' </summary>
    Public Sub renderGraphics_Post()
        If Not IsNothing(meshGraphics) Then
            meshGraphics.renderingStyle = 1
            meshGraphics.drawWire()
            meshGraphics.drawgraphicsAuto()
        End If
    End Sub
    ''' <summary>
    ''' Largest getMaxLoad over all four load lists, starting from 0. A slab with no loads, or only
    ''' negative maxima, returns 0.
    ''' </summary>
    Public Function GetMaxLoad() As Double
        Dim maxaux As Double = 0
        Dim indexa As Integer
        For indexa = 0 To arealoads_meshless.Count - 1
            maxaux = Math.Max(maxaux, arealoads_meshless(indexa).getMaxLoad())
        Next
        For indexa = 0 To arealoads.Count - 1
            maxaux = Math.Max(maxaux, arealoads(indexa).getMaxLoad())
        Next
        For indexa = 0 To Lineloads.Count - 1
            maxaux = Math.Max(maxaux, Lineloads(indexa).getMaxLoad())
        Next
        For indexa = 0 To Pointloads.Count - 1
            maxaux = Math.Max(maxaux, Pointloads(indexa).getMaxLoad())
        Next
        Return maxaux
    End Function
    ''' <summary>
    ''' Fills each element as a plan-view triangle, ignoring z. x maps to oxp + (x - Xmin) × scale
    ''' and y to oyp + (Ymax - y) × scale, flipped because screen y grows downward. For example,
    ''' Xmin 0, Ymax 10 and scale 20 put node (2, 3) at (oxp + 40, oyp + 140). The path gradient
    ''' brush gets one colour per corner and the mean value at its centre.
    ''' </summary>
    Friend Sub Plot(ByRef oxp As Double, ByRef oyp As Double, ByRef grid_def As GraphDrawing2.GraphSettings, ByRef soil_gr_scale As Double, ByRef gr As Graphics, ByRef restype As Integer, ByRef shellResultsCoordinator As shellResultsCoordinator)
        For a = 0 To slabElements.Count - 1
            Dim labelPoint(2) As Drawing.Point
            labelPoint(0).X = oxp + (slabElements(a).Node1.x - grid_def.Xmin) * soil_gr_scale
            labelPoint(0).Y = oyp + (grid_def.Ymax - slabElements(a).Node1.y) * soil_gr_scale
            labelPoint(1).X = oxp + (slabElements(a).Node2.x - grid_def.Xmin) * soil_gr_scale
            labelPoint(1).Y = oyp + (grid_def.Ymax - slabElements(a).Node2.y) * soil_gr_scale
            labelPoint(2).X = oxp + (slabElements(a).Node3.x - grid_def.Xmin) * soil_gr_scale
            labelPoint(2).Y = oyp + (grid_def.Ymax - slabElements(a).Node3.y) * soil_gr_scale
            Dim path As New System.Drawing.Drawing2D.GraphicsPath()
            path.AddLines(labelPoint)
            path.CloseFigure()
            ' Any exception while building the brush or filling the path skips that triangle
            ' without a message.
            Try
                Dim pthGrBrush As New System.Drawing.Drawing2D.PathGradientBrush(path)
                Dim stmin, stmax, st11, st22, st33, stcenter As Double
                ' restype 1 to 3 colour the interpolated ux, uy and uz against the coordinator's
                ' displacement ranges, 4 and 5 colour q1 and q2, and 6 and 7 colour m11 and m22.
                ' restype 8 colours every corner with 0 against a fixed NumericConstants range.
                ' Other values set no brush colours before filling.
                If restype = 1 Then
                    stmin = shellResultsCoordinator.Dxmin
                    stmax = shellResultsCoordinator.Dxmax
                    ' Corner values are looked up by location, so each comes from the first
                    ' element whose PointInTriangle accepts that corner point.
                    st11 = getUxGslabValue(slabElements(a).Node1.x, slabElements(a).Node1.y, slabElements(a).Node1.z)
                    st22 = getUxGslabValue(slabElements(a).Node2.x, slabElements(a).Node2.y, slabElements(a).Node2.z)
                    st33 = getUxGslabValue(slabElements(a).Node3.x, slabElements(a).Node3.y, slabElements(a).Node3.z)
                    Dim Col(2) As Color
                    Col(0) = CType(ColorMath.getColor(st11, stmin, stmax, False), Color)
                    Col(1) = CType(ColorMath.getColor(st22, stmin, stmax, False), Color)
                    Col(2) = CType(ColorMath.getColor(st33, stmin, stmax, False), Color)
                    ' The centre colour uses the plain mean of the three corner values.
                    stcenter = (st11 + st22 + st33) / 3
                    pthGrBrush.CenterColor = CType(ColorMath.getColor(stcenter, stmin, stmax, False), Color)
                    pthGrBrush.SurroundColors = Col
                ElseIf restype = 2 Then
                    stmin = shellResultsCoordinator.Dymin
                    stmax = shellResultsCoordinator.Dymax
                    st11 = getUyGslabValue(slabElements(a).Node1.x, slabElements(a).Node1.y, slabElements(a).Node1.z)
                    st22 = getUyGslabValue(slabElements(a).Node2.x, slabElements(a).Node2.y, slabElements(a).Node2.z)
                    st33 = getUyGslabValue(slabElements(a).Node3.x, slabElements(a).Node3.y, slabElements(a).Node3.z)
                    Dim Col(2) As Color
                    Col(0) = CType(ColorMath.getColor(st11, stmin, stmax, False), Color)
                    Col(1) = CType(ColorMath.getColor(st22, stmin, stmax, False), Color)
                    Col(2) = CType(ColorMath.getColor(st33, stmin, stmax, False), Color)
                    stcenter = (st11 + st22 + st33) / 3
                    pthGrBrush.CenterColor = CType(ColorMath.getColor(stcenter, stmin, stmax, False), Color)
                    pthGrBrush.SurroundColors = Col
                ElseIf restype = 3 Then
                    stmin = shellResultsCoordinator.Dzmin
                    stmax = shellResultsCoordinator.Dzmax
                    st11 = getUzGslabValue(slabElements(a).Node1.x, slabElements(a).Node1.y, slabElements(a).Node1.z)
                    st22 = getUzGslabValue(slabElements(a).Node2.x, slabElements(a).Node2.y, slabElements(a).Node2.z)
                    st33 = getUzGslabValue(slabElements(a).Node3.x, slabElements(a).Node3.y, slabElements(a).Node3.z)
                    Dim Col(2) As Color
                    Col(0) = CType(ColorMath.getColor(st11, stmin, stmax, False), Color)
                    Col(1) = CType(ColorMath.getColor(st22, stmin, stmax, False), Color)
                    Col(2) = CType(ColorMath.getColor(st33, stmin, stmax, False), Color)
                    stcenter = (st11 + st22 + st33) / 3
                    pthGrBrush.CenterColor = CType(ColorMath.getColor(stcenter, stmin, stmax, False), Color)
                    pthGrBrush.SurroundColors = Col
                ElseIf restype = 4 Then
                    stmin = shellResultsCoordinator.q1min
                    stmax = shellResultsCoordinator.q1max
                    st11 = getQ1slabValue(slabElements(a).Node1.x, slabElements(a).Node1.y, slabElements(a).Node1.z)
                    st22 = getQ1slabValue(slabElements(a).Node2.x, slabElements(a).Node2.y, slabElements(a).Node2.z)
                    st33 = getQ1slabValue(slabElements(a).Node3.x, slabElements(a).Node3.y, slabElements(a).Node3.z)
                    Dim Col(2) As Color
                    Col(0) = CType(ColorMath.getColor(st11, stmin, stmax, False), Color)
                    Col(1) = CType(ColorMath.getColor(st22, stmin, stmax, False), Color)
                    Col(2) = CType(ColorMath.getColor(st33, stmin, stmax, False), Color)
                    stcenter = (st11 + st22 + st33) / 3
                    pthGrBrush.CenterColor = CType(ColorMath.getColor(stcenter, stmin, stmax, False), Color)
                    pthGrBrush.SurroundColors = Col
                ElseIf restype = 5 Then
                    stmin = shellResultsCoordinator.q2min
                    stmax = shellResultsCoordinator.q2max
                    st11 = getQ2slabValue(slabElements(a).Node1.x, slabElements(a).Node1.y, slabElements(a).Node1.z)
                    st22 = getQ2slabValue(slabElements(a).Node2.x, slabElements(a).Node2.y, slabElements(a).Node2.z)
                    st33 = getQ2slabValue(slabElements(a).Node3.x, slabElements(a).Node3.y, slabElements(a).Node3.z)
                    Dim Col(2) As Color
                    Col(0) = CType(ColorMath.getColor(st11, stmin, stmax, False), Color)
                    Col(1) = CType(ColorMath.getColor(st22, stmin, stmax, False), Color)
                    Col(2) = CType(ColorMath.getColor(st33, stmin, stmax, False), Color)
                    stcenter = (st11 + st22 + st33) / 3
                    pthGrBrush.CenterColor = CType(ColorMath.getColor(stcenter, stmin, stmax, False), Color)
                    pthGrBrush.SurroundColors = Col
                ElseIf restype = 6 Then
                    stmin = shellResultsCoordinator.m11min
                    stmax = shellResultsCoordinator.m11max
                    st11 = getM11slabValue(slabElements(a).Node1.x, slabElements(a).Node1.y, slabElements(a).Node1.z)
                    st22 = getM11slabValue(slabElements(a).Node2.x, slabElements(a).Node2.y, slabElements(a).Node2.z)
                    st33 = getM11slabValue(slabElements(a).Node3.x, slabElements(a).Node3.y, slabElements(a).Node3.z)
                    Dim Col(2) As Color
                    Col(0) = CType(ColorMath.getColor(st11, stmin, stmax, False), Color)
                    Col(1) = CType(ColorMath.getColor(st22, stmin, stmax, False), Color)
                    Col(2) = CType(ColorMath.getColor(st33, stmin, stmax, False), Color)
                    stcenter = (st11 + st22 + st33) / 3
                    pthGrBrush.CenterColor = CType(ColorMath.getColor(stcenter, stmin, stmax, False), Color)
                    pthGrBrush.SurroundColors = Col
                ElseIf restype = 7 Then
                    stmin = shellResultsCoordinator.m22min
                    stmax = shellResultsCoordinator.m22max
                    st11 = getM22slabValue(slabElements(a).Node1.x, slabElements(a).Node1.y, slabElements(a).Node1.z)
                    st22 = getM22slabValue(slabElements(a).Node2.x, slabElements(a).Node2.y, slabElements(a).Node2.z)
                    st33 = getM22slabValue(slabElements(a).Node3.x, slabElements(a).Node3.y, slabElements(a).Node3.z)
                    Dim Col(2) As Color
                    Col(0) = CType(ColorMath.getColor(st11, stmin, stmax, False), Color)
                    Col(1) = CType(ColorMath.getColor(st22, stmin, stmax, False), Color)
                    Col(2) = CType(ColorMath.getColor(st33, stmin, stmax, False), Color)
                    stcenter = (st11 + st22 + st33) / 3
                    pthGrBrush.CenterColor = CType(ColorMath.getColor(stcenter, stmin, stmax, False), Color)
                    pthGrBrush.SurroundColors = Col
                ElseIf restype = 8 Then
                    stmin = NumericConstants.GetDouble(3)
                    stmax = NumericConstants.GetDouble(9)
                    st11 = 0
                    st22 = 0
                    st33 = 0
                    Dim Col(2) As Color
                    Col(0) = CType(ColorMath.getColor(st11, stmin, stmax, False), Color)
                    Col(1) = CType(ColorMath.getColor(st22, stmin, stmax, False), Color)
                    Col(2) = CType(ColorMath.getColor(st33, stmin, stmax, False), Color)
                    stcenter = (st11 + st22 + st33) / 3
                    pthGrBrush.CenterColor = CType(ColorMath.getColor(stcenter, stmin, stmax, False), Color)
                    pthGrBrush.SurroundColors = Col
                End If
                gr.FillPath(pthGrBrush, path)
            Catch ex As Exception
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Outlines each element in black using the same plan mapping as Plot, without results.
    ''' </summary>
    Friend Sub PlotOriginal(ByRef oxp As Double, ByRef oyp As Double, ByRef grid_def As GraphDrawing2.GraphSettings, ByRef soil_gr_scale As Double, ByRef gr As Graphics)
        For a = 0 To slabElements.Count - 1
            Dim labelPoint(2) As Drawing.Point
            labelPoint(0).X = oxp + (slabElements(a).Node1.x - grid_def.Xmin) * soil_gr_scale
            labelPoint(0).Y = oyp + (grid_def.Ymax - slabElements(a).Node1.y) * soil_gr_scale
            labelPoint(1).X = oxp + (slabElements(a).Node2.x - grid_def.Xmin) * soil_gr_scale
            labelPoint(1).Y = oyp + (grid_def.Ymax - slabElements(a).Node2.y) * soil_gr_scale
            labelPoint(2).X = oxp + (slabElements(a).Node3.x - grid_def.Xmin) * soil_gr_scale
            labelPoint(2).Y = oyp + (grid_def.Ymax - slabElements(a).Node3.y) * soil_gr_scale
            Dim path As New System.Drawing.Drawing2D.GraphicsPath()
            path.AddLines(labelPoint)
            path.CloseFigure()
            gr.DrawPath(Pens.Black, path)
        Next
    End Sub
    ''' <summary>
    ''' Outlines the deformed mesh in slate gray, moving each corner by dscale times its
    ''' interpolated ux and uy before mapping. uy is subtracted on screen because the y axis is
    ''' flipped. For example, dscale 100 and ux 0.01 shift a corner one model unit to the right.
    ''' </summary>
    Friend Sub PlotDeformedMesh(ByRef oxp As Double, ByRef oyp As Double, ByRef grid_def As GraphDrawing2.GraphSettings, ByRef soil_gr_scale As Double, ByRef gr As Graphics, ByRef dscale As Double)
        For a = 0 To slabElements.Count - 1
            Dim labelPoint(2) As Drawing.Point
            labelPoint(0).X = oxp + (slabElements(a).Node1.x + dscale * getUxGslabValue(slabElements(a).Node1.x, slabElements(a).Node1.y, slabElements(a).Node1.z) - grid_def.Xmin) * soil_gr_scale
            labelPoint(0).Y = oyp + (grid_def.Ymax - slabElements(a).Node1.y - dscale * getUyGslabValue(slabElements(a).Node1.x, slabElements(a).Node1.y, slabElements(a).Node1.z)) * soil_gr_scale
            labelPoint(1).X = oxp + (slabElements(a).Node2.x + dscale * getUxGslabValue(slabElements(a).Node2.x, slabElements(a).Node2.y, slabElements(a).Node2.z) - grid_def.Xmin) * soil_gr_scale
            labelPoint(1).Y = oyp + (grid_def.Ymax - slabElements(a).Node2.y - dscale * getUyGslabValue(slabElements(a).Node2.x, slabElements(a).Node2.y, slabElements(a).Node2.z)) * soil_gr_scale
            labelPoint(2).X = oxp + (slabElements(a).Node3.x + dscale * getUxGslabValue(slabElements(a).Node3.x, slabElements(a).Node3.y, slabElements(a).Node3.z) - grid_def.Xmin) * soil_gr_scale
            labelPoint(2).Y = oyp + (grid_def.Ymax - slabElements(a).Node3.y - dscale * getUyGslabValue(slabElements(a).Node3.x, slabElements(a).Node3.y, slabElements(a).Node3.z)) * soil_gr_scale
            Dim path As New System.Drawing.Drawing2D.GraphicsPath()
            path.AddLines(labelPoint)
            path.CloseFigure()
            gr.DrawPath(Pens.SlateGray, path)
        Next
    End Sub
    ''' <summary>
    ''' General lookup: interpolates the chosen nodal field at a point from the first element
    ''' containing it. It returns 0 when no element does or when the type is unknown. The numbering
    ''' differs from updateGraphics_Post: here 1 is s12, 2 is s22, 4 is m12 and 5 is m22.
    ''' </summary>
    Public Function getslabValue(ByRef type As Integer, ByRef x As Double, ByRef y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Select Case type
                    Case 0
                        Return a * shellResults.s11(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.s11(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.s11(slabElements(i).Node3.id - slabNodes(0).id)
                    Case 1
                        Return a * shellResults.s12(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.s12(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.s12(slabElements(i).Node3.id - slabNodes(0).id)
                    Case 2
                        Return a * shellResults.s22(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.s22(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.s22(slabElements(i).Node3.id - slabNodes(0).id)
                    Case 3
                        Return a * shellResults.m11(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.m11(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.m11(slabElements(i).Node3.id - slabNodes(0).id)
                    Case 4
                        Return a * shellResults.m12(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.m12(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.m12(slabElements(i).Node3.id - slabNodes(0).id)
                    Case 5
                        Return a * shellResults.m22(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.m22(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.m22(slabElements(i).Node3.id - slabNodes(0).id)
                    Case 6
                        Return a * shellResults.q1(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.q1(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.q1(slabElements(i).Node3.id - slabNodes(0).id)
                    Case 7
                        Return a * shellResults.q2(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.q2(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.q2(slabElements(i).Node3.id - slabNodes(0).id)
                    Case 8
                        ' The displacement and rotation cases index slabNodes by id offset, which
                        ' relies on the consecutive ids from constructNodes.
                        Return a * slabNodes(slabElements(i).Node1.id - slabNodes(0).id).ux + b * slabNodes(slabElements(i).Node2.id - slabNodes(0).id).ux + c * slabNodes(slabElements(i).Node3.id - slabNodes(0).id).ux
                    Case 9
                        Return a * slabNodes(slabElements(i).Node1.id - slabNodes(0).id).uy + b * slabNodes(slabElements(i).Node2.id - slabNodes(0).id).uy + c * slabNodes(slabElements(i).Node3.id - slabNodes(0).id).uy
                    Case 10
                        Return a * slabNodes(slabElements(i).Node1.id - slabNodes(0).id).uz + b * slabNodes(slabElements(i).Node2.id - slabNodes(0).id).uz + c * slabNodes(slabElements(i).Node3.id - slabNodes(0).id).uz
                    Case 11
                        Return a * slabNodes(slabElements(i).Node1.id - slabNodes(0).id).rx + b * slabNodes(slabElements(i).Node2.id - slabNodes(0).id).rx + c * slabNodes(slabElements(i).Node3.id - slabNodes(0).id).rx
                    Case 12
                        Return a * slabNodes(slabElements(i).Node1.id - slabNodes(0).id).ry + b * slabNodes(slabElements(i).Node2.id - slabNodes(0).id).ry + c * slabNodes(slabElements(i).Node3.id - slabNodes(0).id).ry
                    Case 13
                        Return a * slabNodes(slabElements(i).Node1.id - slabNodes(0).id).rz + b * slabNodes(slabElements(i).Node2.id - slabNodes(0).id).rz + c * slabNodes(slabElements(i).Node3.id - slabNodes(0).id).rz
                End Select
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' The field-specific lookups follow one pattern: the first element accepting the point
    ''' supplies three weights for its corner values. Outside the slab they return 0, which looks
    ''' the same as a genuine zero result.
    ''' </summary>
    Public Function getN11slabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * shellResults.s11(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.s11(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.s11(slabElements(i).Node3.id - slabNodes(0).id)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Same lookup applied to the smoothed s12 values.
    ''' </summary>
    Public Function getN12slabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * shellResults.s12(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.s12(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.s12(slabElements(i).Node3.id - slabNodes(0).id)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Same lookup applied to the smoothed s22 values.
    ''' </summary>
    Public Function getN22slabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * shellResults.s22(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.s22(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.s22(slabElements(i).Node3.id - slabNodes(0).id)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Same lookup for m11; Plot calls it for restype 6.
    ''' </summary>
    Public Function getM11slabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * shellResults.m11(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.m11(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.m11(slabElements(i).Node3.id - slabNodes(0).id)
            End If
        Next
        Return 0
    End Function
    Public Function getM12slabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * shellResults.m12(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.m12(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.m12(slabElements(i).Node3.id - slabNodes(0).id)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Same lookup for m22; Plot calls it for restype 7.
    ''' </summary>
    Public Function getM22slabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * shellResults.m22(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.m22(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.m22(slabElements(i).Node3.id - slabNodes(0).id)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Same lookup for q1 and, below, q2; Plot calls them for restype 4 and 5.
    ''' </summary>
    Public Function getQ1slabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * shellResults.q1(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.q1(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.q1(slabElements(i).Node3.id - slabNodes(0).id)
            End If
        Next
        Return 0
    End Function
    Public Function getQ2slabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * shellResults.q2(slabElements(i).Node1.id - slabNodes(0).id) + b * shellResults.q2(slabElements(i).Node2.id - slabNodes(0).id) + c * shellResults.q2(slabElements(i).Node3.id - slabNodes(0).id)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' The displacement lookups read ux, uy and uz stored on the slab nodes, not in shellResults.
    ''' Plot and PlotDeformedMesh call these.
    ''' </summary>
    Public Function getUxGslabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * slabNodes(slabElements(i).Node1.id - slabNodes(0).id).ux + b * slabNodes(slabElements(i).Node2.id - slabNodes(0).id).ux + c * slabNodes(slabElements(i).Node3.id - slabNodes(0).id).ux
            End If
        Next
        Return 0
    End Function
    Public Function getUyGslabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * slabNodes(slabElements(i).Node1.id - slabNodes(0).id).uy + b * slabNodes(slabElements(i).Node2.id - slabNodes(0).id).uy + c * slabNodes(slabElements(i).Node3.id - slabNodes(0).id).uy
            End If
        Next
        Return 0
    End Function
    Public Function getUzGslabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * slabNodes(slabElements(i).Node1.id - slabNodes(0).id).uz + b * slabNodes(slabElements(i).Node2.id - slabNodes(0).id).uz + c * slabNodes(slabElements(i).Node3.id - slabNodes(0).id).uz
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' The rotation lookups follow the same pattern, reading rx, ry and rz from the slab nodes.
    ''' </summary>
    Public Function getRxGslabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * slabNodes(slabElements(i).Node1.id - slabNodes(0).id).rx + b * slabNodes(slabElements(i).Node2.id - slabNodes(0).id).rx + c * slabNodes(slabElements(i).Node3.id - slabNodes(0).id).rx
            End If
        Next
        Return 0
    End Function
    Public Function getRyGslabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * slabNodes(slabElements(i).Node1.id - slabNodes(0).id).ry + b * slabNodes(slabElements(i).Node2.id - slabNodes(0).id).ry + c * slabNodes(slabElements(i).Node3.id - slabNodes(0).id).ry
            End If
        Next
        Return 0
    End Function
    Public Function getRzGslabValue(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        Dim a, b, c As Double
        For i = 0 To slabElements.Count - 1
            If slabElements(i).PointInTriangle(x, y, z, a, b, c) Then
                Return a * slabNodes(slabElements(i).Node1.id - slabNodes(0).id).rz + b * slabNodes(slabElements(i).Node2.id - slabNodes(0).id).rz + c * slabNodes(slabElements(i).Node3.id - slabNodes(0).id).rz
            End If
        Next
        Return 0
    End Function
    Public Function getMyyslabValue(ByVal MyN As Integer, ByVal x As Double, ByVal y As Double) As Double
        Return 0
    End Function
    Public Function getqxslabValue(ByVal MyN As Integer, ByVal x As Double, ByVal y As Double) As Double
        Return 0
    End Function
    Public Function getqyslabValue(ByVal MyN As Integer, ByVal x As Double, ByVal y As Double) As Double
        Return 0
    End Function
End Class
