' Represents a solid whose shape is given by paired start points (Xi, Yi, Zi) and end points (Xf,
' Yf, Zf), extruded between them. The constructor meshes that shape on its own into surface
' triangles and sets the bounding box. ConstructModel later picks the nodes and quadratic
' tetrahedra of a shared Gmsh3D mesh that fall inside the shape, renumbers them from the caller's
' counters and stamps the properties set by modifyProperties. defineActivity, record and
' recordStage then write them out per stage. Import or ImportStress read element stresses back
' from a table or a per-stage file.
Partial Public Class FEgenericExtrudedVolume3D
    Inherits FEvolume3D

    Public tag As String
    Public isActive() As Boolean

    Public Mycolor As System.Drawing.Color

    ''' <summary>
    ''' When True, the constructor creates ConnectionToSoil; when False it stays Nothing, which is
    ''' why each later use is guarded by this flag.
    ''' </summary>
    Public EmbeddedInSoil As Boolean = True
    Public Xi() As Double
    Public Yi() As Double
    Public Zi() As Double
    Public Xf() As Double
    Public Yf() As Double
    Public Zf() As Double

    'Permeability constants
    Dim kx As Double
    Dim ky As Double
    Dim kz As Double

    'Dynamic constants
    Dim rho As Double

    'Body load constants
    Dim wx As Double
    Dim wy As Double
    Dim wz As Double

    ''' <summary>
    ''' Filled only by constructNodes (and, for soil zones, elements by FindSoilNodesAndElements);
    ''' empty until ConstructModel runs.
    ''' </summary>
    Public volumeNodes As New List(Of FEnode3D)
    Public volumeElements As New List(Of FEquadTetrahedral3D)

    Public ConnectionToSoil As connectionVolumeToSoil

    Public ConnectionsVolumeToVolume As New List(Of ConnectionVolumeToVolume)

    Sub New(ByRef tag As String, ByRef Xi() As Double, ByRef Yi() As Double, ByRef Zi() As Double,
            ByRef Xf() As Double, ByRef Yf() As Double, ByRef Zf() As Double, ByRef isactive() As Boolean,
            ByRef EmbeddedInSoil As Boolean)
        Me.tag = tag
        ' Arrays are reference types, so these fields share the caller's arrays rather than
        ' holding copies.
        Me.Xi = Xi
        Me.Yi = Yi
        Me.Zi = Zi
        Me.Xf = Xf
        Me.Yf = Yf
        Me.Zf = Zf
        Me.isActive = isactive
        Mycolor = Drawing.Color.Red

        Me.EmbeddedInSoil = EmbeddedInSoil
        If EmbeddedInSoil Then
            ConnectionToSoil = New connectionVolumeToSoil(Me.tag, 1)
        End If

        ' The surface triangles are built before calculateMinMaxCord runs, and both must exist
        ' before InMinMaxBox or pointInVolume are used by ConstructModel.
        CreatelocTriangles()
        calculateMinMaxCord()
    End Sub

    ''' <summary>
    ''' K and w each need at least three entries, read as x, y, z. Call this before ConstructModel,
    ''' since that is where the values are stamped onto each element.
    ''' </summary>
    Sub modifyProperties(ByRef matid As Integer, ByRef rho As Double, ByRef K() As Double, ByRef w() As Double)
        Me.matid = matid
        Me.rho = rho
        Me.kx = K(0)
        Me.ky = K(1)
        Me.kz = K(2)
        Me.wx = w(0)
        Me.wy = w(1)
        Me.wz = w(2)
    End Sub

    ''' <summary>
    ''' Meshes this extrusion alone as first-order, runs gmsh, reads the result and turns each
    ''' linear surface triangle into a surfaceTriangle with id 0. It appends to meshTriangles
    ''' without clearing, so each call adds another set.
    ''' </summary>
    Public Sub CreatelocTriangles()
        Dim mesh3d As New Gmsh3D
        mesh3d.addExtrudedPolygonArb(Xi, Yi, Zi, Xf, Yf, Zf)
        ' The surface description is written to a file whose path starts with
        ' UnitConversions.ErrorMessage, the same prefix gmsh is run and read with below.
        mesh3d.outMesh2Dsurfaces(UnitConversions.ErrorMessage + "3DExtrusionSurfaceMesh.txt")
        mesh3d.meshorder = 1
        mesh3d.rungmsh3D(UnitConversions.ErrorMessage)
        mesh3d.ReadMesh(UnitConversions.ErrorMessage)

        'create triangles onsurface
        For i = 0 To mesh3d.TriangleLinearElements.Count - 1
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, mesh3d.TriangleLinearElements(i).Node1.x, mesh3d.TriangleLinearElements(i).Node1.y, mesh3d.TriangleLinearElements(i).Node1.z),
                                                     New surfacePoint(0, mesh3d.TriangleLinearElements(i).Node2.x, mesh3d.TriangleLinearElements(i).Node2.y, mesh3d.TriangleLinearElements(i).Node2.z),
                                                     New surfacePoint(0, mesh3d.TriangleLinearElements(i).Node3.x, mesh3d.TriangleLinearElements(i).Node3.y, mesh3d.TriangleLinearElements(i).Node3.z)))
        Next
    End Sub

    Public Sub addVolumeToVolumeConnection(ByRef voltag As String, ByRef connectionType As Integer, ByRef kx As Double, ByRef ky As Double, ByRef kz As Double)
        ConnectionsVolumeToVolume.Add(New ConnectionVolumeToVolume(Me.tag, voltag, kx, ky, kz))
    End Sub


    ''' <summary>
    ''' Adds only the geometry to the shared mesh; which of its nodes and elements belong to this
    ''' volume is decided later in ConstructModel.
    ''' </summary>
    Public Overrides Sub AddMesh(ByRef mesh3d As Gmsh3D)
        mesh3d.addExtrudedPolygonArb(Xi, Yi, Zi, Xf, Yf, Zf)
    End Sub

    Public Function calculateTop() As Double
        ' Starts from a large negative floor so the result is the highest Z among all start and
        ' end points, or that floor if both arrays are empty.
        Dim Z As Double = -999999.9
        For i = 0 To Zi.GetUpperBound(0)
            Z = Math.Max(Z, Zi(i))
        Next
        For i = 0 To Zf.GetUpperBound(0)
            Z = Math.Max(Z, Zf(i))
        Next
        Return Z
    End Function

    Friend Sub locateSoilInterface(ByRef boreholenset As FeModelImporter)
        If EmbeddedInSoil Then
            ConnectionToSoil.locateSoilInterface(Me, boreholenset.Nodes2)
        End If
    End Sub

    Public Sub ConstructModel(ByRef mesh3D As Gmsh3D, ByRef Nodes As List(Of FEnode3D), ByRef NodeId As Integer,
                              ByRef EleId As Integer, ByRef geotol As Double)

        ' MeshBinary maps each shared-mesh node index (0-based) to the new id minus one, or to -1
        ' when the node lies outside this volume.
        Dim MeshBinary(mesh3D.nodes.Count - 1) As Integer
        constructNodes(MeshBinary, mesh3D, NodeId, geotol)
        For i = 0 To volumeNodes.Count - 1
            Nodes.Add(volumeNodes(i))
        Next

        ' Elements are chosen by centroid, separately from the node test, so an element whose
        ' corner node failed the node test gets id MeshBinary(-1)+1 = 0 for that node.
        For i = 0 To mesh3D.TetraQuadElements.Count - 1
            If InMinMaxBox(mesh3D.TetraQuadElements(i).CentroidX, mesh3D.TetraQuadElements(i).CentroidY, mesh3D.TetraQuadElements(i).CentroidZ) AndAlso
                CBool(pointInVolume(mesh3D.TetraQuadElements(i).CentroidX, mesh3D.TetraQuadElements(i).CentroidY, mesh3D.TetraQuadElements(i).CentroidZ)) Then
                volumeElements.Add(mesh3D.TetraQuadElements(i).copyme())
                ' Gmsh node ids are 1-based, hence the -1 to index MeshBinary and the +1 back.
                ' Example: NodeId=100 and only mesh nodes 0 and 2 inside gives MeshBinary(0)=100
                ' and MeshBinary(2)=101, so element node id 3 becomes 102.
                volumeElements(volumeElements.Count - 1).Node1.id = MeshBinary(volumeElements(volumeElements.Count - 1).Node1.id - 1) + 1
                volumeElements(volumeElements.Count - 1).Node2.id = MeshBinary(volumeElements(volumeElements.Count - 1).Node2.id - 1) + 1
                volumeElements(volumeElements.Count - 1).Node3.id = MeshBinary(volumeElements(volumeElements.Count - 1).Node3.id - 1) + 1
                volumeElements(volumeElements.Count - 1).Node4.id = MeshBinary(volumeElements(volumeElements.Count - 1).Node4.id - 1) + 1
                volumeElements(volumeElements.Count - 1).Node5.id = MeshBinary(volumeElements(volumeElements.Count - 1).Node5.id - 1) + 1
                volumeElements(volumeElements.Count - 1).Node6.id = MeshBinary(volumeElements(volumeElements.Count - 1).Node6.id - 1) + 1
                volumeElements(volumeElements.Count - 1).Node7.id = MeshBinary(volumeElements(volumeElements.Count - 1).Node7.id - 1) + 1
                volumeElements(volumeElements.Count - 1).Node8.id = MeshBinary(volumeElements(volumeElements.Count - 1).Node8.id - 1) + 1
                volumeElements(volumeElements.Count - 1).Node9.id = MeshBinary(volumeElements(volumeElements.Count - 1).Node9.id - 1) + 1
                volumeElements(volumeElements.Count - 1).Node10.id = MeshBinary(volumeElements(volumeElements.Count - 1).Node10.id - 1) + 1
                'assign the new properties to the element
                volumeElements(volumeElements.Count - 1).MaterialId = matid
                volumeElements(volumeElements.Count - 1).BodyLoadX = Me.wx
                volumeElements(volumeElements.Count - 1).BodyLoadY = Me.wy
                volumeElements(volumeElements.Count - 1).BodyLoadZ = Me.wz
                volumeElements(volumeElements.Count - 1).Density = Me.rho
                volumeElements(volumeElements.Count - 1).PermeabilityX = Me.kx
                volumeElements(volumeElements.Count - 1).PermeabilityY = Me.ky
                volumeElements(volumeElements.Count - 1).PermeabilityZ = Me.kz

                ' Elements are numbered EleId+1, EleId+2 and so on. Because EleId is ByRef, the
                ' caller and the soil interface below continue from the last number used.
                volumeElements(volumeElements.Count - 1).ElementId = EleId + 1
                EleId += 1
            End If
        Next

        If EmbeddedInSoil Then
            ' Runs after the elements exist and continues the element numbering through EleId.
            ConnectionToSoil.CreateInterface(Me, EleId)
        End If
    End Sub


    ''' <summary>
    ''' Every entry is reset to -1 first, so nodes outside the volume stay marked. Each inside node
    ''' gets id NodeId+1, while MeshBinary keeps NodeId before the increment.
    ''' </summary>
    Public Sub constructNodes(ByRef MeshBinary() As Integer, ByRef mesh3D As Gmsh3D, ByRef NodeId As Integer, ByRef geotol As Double)
        For i = 0 To MeshBinary.GetUpperBound(0)
            MeshBinary(i) = -1
        Next
        For i = 0 To mesh3D.nodes.Count - 1
            If InMinMaxBox(mesh3D.nodes(i).x, mesh3D.nodes(i).y, mesh3D.nodes(i).z) AndAlso
                CBool(pointInVolume(mesh3D.nodes(i).x, mesh3D.nodes(i).y, mesh3D.nodes(i).z)) Then
                volumeNodes.Add(New FEnode3D(NodeId + 1, mesh3D.nodes(i).x, mesh3D.nodes(i).y, mesh3D.nodes(i).z, 3))
                MeshBinary(i) = NodeId
                NodeId += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each volume-to-volume link, the second volume is looked up by its tag in boreholenset
    ''' and the interface elements continue numbering from EleId.
    ''' </summary>
    Friend Sub ConstructInterfaces(ByRef boreholenset As FeModelImporter, ByRef EleId As Integer)
        For i = 0 To ConnectionsVolumeToVolume.Count - 1
            'locate in the coordinator
            ConnectionsVolumeToVolume(i).createInterface(Me, boreholenset.getComponent(ConnectionsVolumeToVolume(i).volTag2), EleId)
        Next
    End Sub

    ''' <summary>
    ''' A cheap bounding-box test widened by tolEle on every side, used before the costlier
    ''' pointInVolume check.
    ''' </summary>
    Function InMinMaxBox(ByRef xo As Double, ByRef yo As Double, ByRef zo As Double) As Boolean
        If (xo <= xmax + tolEle And xo >= xmin - tolEle) AndAlso
        (yo <= ymax + tolEle And yo >= ymin - tolEle) AndAlso
        (zo <= zmax + tolEle And zo >= zmin - tolEle) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Activity arrays are sized nstages+1 (stages 0 to nstages), so isActive must have at least
    ''' nstages+1 entries. Every node and element gets the volume's flag for each stage.
    ''' </summary>
    Public Sub defineActivity(ByRef nstages As Integer)
        For i = 0 To volumeNodes.Count - 1
            ReDim volumeNodes(i).Active(nstages)
        Next
        For i = 0 To volumeElements.Count - 1
            ReDim volumeElements(i).Active(nstages)
        Next
        For i = 0 To nstages
            For j = 0 To volumeNodes.Count - 1
                volumeNodes(j).Active(i) = isActive(i)
            Next
            For j = 0 To volumeElements.Count - 1
                volumeElements(j).Active(i) = isActive(i)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes each element's definition, then the soil interface if there is one.
    ''' </summary>
    Public Sub record(ByRef outputfile As System.IO.StreamWriter)
        For i = 0 To volumeElements.Count - 1
            volumeElements(i).record(outputfile)
        Next

        If EmbeddedInSoil Then
            ConnectionToSoil.record(outputfile)
        End If

    End Sub


    Public Sub recordInterfaces(ByRef outputfile As System.IO.StreamWriter)

        For i = 0 To ConnectionsVolumeToVolume.Count - 1
            ConnectionsVolumeToVolume(i).record(outputfile)
        Next
    End Sub

    ''' <summary>
    ''' When the structure is disabled or this volume is inactive at stage stg, an "ele id" line is
    ''' written for each element and a "mass id" line for each node. Otherwise only body loads are
    ''' written. The same combined flag goes to the soil and volume connections.
    ''' </summary>
    Public Sub recordStage(ByRef outputfile As System.IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        If disablestruct Or isActive(stg) = False Then
            For j = 0 To volumeElements.Count - 1
                outputfile.WriteLine("ele " & volumeElements(j).ElementId)
            Next
            For j = 0 To volumeNodes.Count - 1
                outputfile.WriteLine("mass " & volumeNodes(j).id)
            Next
        Else
            For j = 0 To volumeElements.Count - 1
                volumeElements(j).recordBodyLoad(outputfile)
            Next
        End If

        If EmbeddedInSoil Then
            ConnectionToSoil.recordStage(outputfile, stg, disablestruct Or CBool(isActive(stg)) = False)
        End If

        For j = 0 To ConnectionsVolumeToVolume.Count - 1
            ConnectionsVolumeToVolume(j).recordStage(outputfile, disablestruct Or CBool(isActive(stg)) = False)
        Next

    End Sub

    ''' <summary>
    ''' Rows are indexed by ElementId-1. For each of the four stress points j of an element, the six
    ''' components sit in columns 6j+1 to 6j+6, so j=2 uses columns 13 to 18. Column 0 is not read
    ''' here.
    ''' </summary>
    Public Sub Import(ByRef stresses(,) As Double, ByRef stg As Integer)
        If volumeElements.Count = 0 Then
            Exit Sub
        End If

        Dim st As Integer
        For i = 0 To volumeElements.Count - 1
            For j = 0 To 3
                st = 6 * j
                volumeElements(i).StressXX(j) = stresses(volumeElements(i).ElementId - 1, st + 1)
                volumeElements(i).StressYY(j) = stresses(volumeElements(i).ElementId - 1, st + 2)
                volumeElements(i).StressZZ(j) = stresses(volumeElements(i).ElementId - 1, st + 3)
                volumeElements(i).StressXY(j) = stresses(volumeElements(i).ElementId - 1, st + 4)
                volumeElements(i).StressZX(j) = stresses(volumeElements(i).ElementId - 1, st + 5)
                volumeElements(i).StressYZ(j) = stresses(volumeElements(i).ElementId - 1, st + 6)
            Next
        Next
        SmoothingStresses()
    End Sub

    Public Sub Import(ByRef stg As Integer)
        ImportStress(stg)
    End Sub
    Public Sub ImportStress(ByRef stg As Integer)
        If volumeElements.Count = 0 Then
            Exit Sub
        End If
        Dim tab() As String
        Dim newposintab As Integer
        ' One file per stage, numbered stg+1, with the path starting with
        ' UnitConversions.ColumnHeaderText.
        Dim path As String = UnitConversions.ColumnHeaderText + "tmp_psqStress\3DFEM_Stress_" & stg + 1 & ".txt"
        Dim myreader As New System.IO.StreamReader(path)
        ' Skips the lines of earlier elements. This relies on this volume's element ids being
        ' consecutive, as ConstructModel numbers them, so line k holds element ElementId k.
        For i = 1 To volumeElements(0).ElementId - 1
            myreader.ReadLine()
        Next
        For i = 0 To volumeElements.Count - 1
            Try
                Dim tmpstr As String = myreader.ReadLine()
                Dim delimiterChars As String() = {ChrW(9), " "}
                ' Splits on tabs and spaces and drops empty pieces; tab(0) is not used, and the
                ' same 6j+1 to 6j+6 layout as the table overload follows.
                tab = tmpstr.Split(delimiterChars, System.StringSplitOptions.RemoveEmptyEntries)
                For j = 0 To 3
                    newposintab = 6 * j
                    volumeElements(i).StressXX(j) = tab(newposintab + 1)
                    volumeElements(i).StressYY(j) = tab(newposintab + 2)
                    volumeElements(i).StressZZ(j) = tab(newposintab + 3)
                    volumeElements(i).StressXY(j) = tab(newposintab + 4)
                    volumeElements(i).StressZX(j) = tab(newposintab + 5)
                    volumeElements(i).StressYZ(j) = tab(newposintab + 6)
                Next
            Catch ex As Exception
            End Try
        Next
        myreader.Close()
        SmoothingStresses()
    End Sub

    Public Sub SmoothingStresses()

    End Sub

    Public Sub adjustMinMax(ByVal shellResultsCoordinator As shellResultsCoordinator)
        For i = 0 To volumeNodes.Count - 1
        Next
    End Sub
    ''' <summary>
    ''' Cache of render objects, filled by updateGraphics_Mesh and drawn by renderGraphics_Mesh, so
    ''' the update must run before rendering.
    ''' </summary>
    Dim Mygraphics As New List(Of GraphicsObjectInt)

    Public Sub updateGraphics_Mesh()
        ' With no nodes the method returns before clearing, leaving any earlier cache in place.
        If volumeNodes.Count = 0 Then
            Exit Sub
        End If
        Mygraphics.Clear()
        For i = 0 To volumeElements.Count - 1
            Mygraphics.Add(volumeElements(i).renderObject(Mycolor, False, 8.0!))
        Next
    End Sub

    Public Sub renderGraphics_Mesh()
        For i = 0 To Mygraphics.Count - 1
            Mygraphics(i).drawWire()
            Mygraphics(i).drawGraphicsLight()
        Next
    End Sub

    Sub updateGraphics_Post(ByRef slabFEMresults As Integer, ByRef shellResultsCoordinator As shellResultsCoordinator, ByRef showdeform As Boolean, ByRef deformscale As Double)
    End Sub

    Sub renderGraphics_Post()
    End Sub
    Private defaultGraphics As GraphicsObjectInt


End Class

''' <summary>
''' Marks soil elements whose centroid lies inside a given extruded volume and switches their
''' material at the stages flagged in MatChange, to the id in MatIdChange. Both arrays are indexed
''' by stage.
''' </summary>
Public Class FEsoilzoneVolume3D
    Public Tag As String
    Public volume As FEgenericExtrudedVolume3D
    Public MatChange() As Boolean
    Public MatIdChange() As Integer

    Sub New(ByRef tag As String, ByRef vol As FEgenericExtrudedVolume3D, ByRef MatChange() As Boolean, ByRef MatIdchange() As Integer)
        Me.Tag = tag
        Me.volume = vol
        Me.MatChange = MatChange
        MatIdChange = MatIdchange
    End Sub
    ''' <summary>
    ''' Adds the soil elements whose centroid passes both the box and the volume test to the
    ''' volume's list, as they are, without renumbering.
    ''' </summary>
    Public Sub FindSoilNodesAndElements(ByRef soilelements As List(Of FEquadTetrahedral3D))

        'add elements
        For i = 0 To soilelements.Count - 1
            If volume.InMinMaxBox(soilelements(i).CentroidX, soilelements(i).CentroidY, soilelements(i).CentroidZ) AndAlso CBool(volume.pointInVolume(soilelements(i).CentroidX, soilelements(i).CentroidY, soilelements(i).CentroidZ)) Then
                volume.volumeElements.Add(soilelements(i))
            End If
        Next
    End Sub
    Public Sub updateGraphics(ByRef stg As Integer)
        If MatChange(stg) Then
            ' The colour comes from the Sleeves entry indexed by the material id for this stage.
            volume.updateGraphics(CountryLookup.Project3D.Sleeves(MatIdChange(stg)).Color)
        End If
    End Sub
    Public Sub renderGraphics(ByRef stg As Integer)
        If MatChange(stg) Then
            volume.renderGraphics()
        End If
    End Sub

    Sub recordStage(ByRef outputfile As System.IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        If MatChange(stg) Then
            ' Writes only on a new change: at stage 0, or when the previous stage had no change or
            ' a different id. Example: MatChange {F,T,T} with ids {0,4,4} writes at stage 1 but
            ' not at stage 2. OrElse keeps stage 0 from reading index -1.
            If stg <= 0 OrElse Not (MatChange(stg - 1) And MatIdChange(stg) = MatIdChange(stg - 1)) Then
                ' At stage 0 the lines are written only when disablestruct is True.
                If Not (stg = 0 And disablestruct = False) Then
                    For i = 0 To volume.volumeElements.Count - 1
                        outputfile.WriteLine("ele " & volume.volumeElements(i).ElementId & " mat  " & MatIdChange(stg))
                    Next
                End If
            End If
        End If
    End Sub
End Class
