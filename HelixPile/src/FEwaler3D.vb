' Represents a straight waler line whose beam nodes are taken from an existing 3D mesh rather than
' created on their own. addMesh embeds the segment into the caller's Gmsh volume so the mesh
' places nodes on it. After meshing, ConstructModel scans the mesh nodes, keeps those lying on the
' segment as FEnode3D entries in waleNodes, and advances the shared NodeId counter. getNode then
' maps a plan position back to one of these node ids, and the graphics methods draw the section at
' the offset endpoints.
Imports OpenTK
Imports OpenTK.Graphics.OpenGL
Imports DeepEx
Imports DeepEx.Gmsh3D

Public Class FEwaler3D
    Public tag As String

    Public xs As Double
    Public ys As Double
    Public zs As Double
    Public xf As Double
    Public yf As Double
    Public zf As Double

    Public offsetX As Double
    Public offsetY As Double
    Public offsetZ As Double

    Public isActive As Boolean()

    Public E As Double
    Public G As Double
    Public A As Double
    Public Iy As Double
    Public Iz As Double
    Public J As Double

    Public Line As FEline3D

    Public waleNodes As New List(Of FEnode3D)
    Public waleElements As New List(Of FEbeamEuler3D)

    Dim GraphicsSection As Graphics3DbeamSection

    Private graphicsData As GraphicsObjectInt
    Private supportWedge As GraphicsObjectInt

    Public Sub New(ByRef tag As String, ByRef xs As Double, ByRef ys As Double, ByRef zs As Double, ByRef xf As Double, ByRef yf As Double, ByRef zf As Double, ByRef wallindex As Integer, ByRef isactive As Boolean(), ByRef GraphicsSection As Graphics3DbeamSection)
        Me.tag = tag
        Me.xs = xs
        Me.ys = ys
        Me.zs = zs
        Me.xf = xf
        Me.yf = yf
        Me.zf = zf

        Line = New FEline3D(xs, ys, zs, xf, yf, zf)
        Me.isActive = isactive
        Me.GraphicsSection = GraphicsSection
    End Sub

    Public Sub ModifyOffset(ByRef offsetX As Double, ByRef offsetY As Double, ByRef offsetZ As Double)
        Me.offsetX = offsetX
        Me.offsetY = offsetY
        Me.offsetZ = offsetZ
    End Sub

    Friend Sub addMesh(ByRef mesh As Gmsh3D)
        ' Must be added before meshing; otherwise constructNodes only finds mesh nodes that happen
        ' to fall on the segment.
        mesh.addLineInVolume(xs, ys, zs, xf, yf, zf)
    End Sub

    Public Sub ConstructModel(ByRef mesh3D As Gmsh3D, ByRef NodeId As Integer, ByRef EleId As Integer, ByRef geotol As Double)
        'Add nodes of the wall that coincide with nodes of the slab mesh
        Dim slabMeshBinary(0 To mesh3D.nodes.Count - 1) As Integer ' stores either -1 if node does not coincide, or Node id if it does

        constructNodes(slabMeshBinary, mesh3D, NodeId, geotol)

    End Sub

    Public Sub constructNodes(ByRef SlabMeshBinary() As Integer, ByRef mesh3D As Gmsh3D, ByRef NodeId As Integer, ByRef geotol As Double)
        'Modifies NodeID
        'Next line initializes slabmesh index
        For i = 0 To SlabMeshBinary.GetUpperBound(0)
            ' Every entry starts at -1, so mesh nodes off the segment stay marked as not
            ' coinciding.
            SlabMeshBinary(i) = -1
        Next
        For i = 0 To mesh3D.nodes.Count - 1
            'create waler nodes from mesh3D
            If Line.isInLineSegment(mesh3D.nodes(i).x, mesh3D.nodes(i).y, mesh3D.nodes(i).z) Then
                'Add to list
                waleNodes.Add(New FEnode3D(NodeId + 1, mesh3D.nodes(i).x, mesh3D.nodes(i).y, mesh3D.nodes(i).z, 6))
                SlabMeshBinary(i) = NodeId
                NodeId = NodeId + 1
            End If
        Next

    End Sub

    Public Function getNode(ByRef x As Double, ByRef y As Double)
        For i = 0 To waleNodes.Count - 1
            ' Only x and y are compared, after rounding to 4 decimals, so z is ignored and the
            ' first node at that plan position is returned.
            If Math.Round(waleNodes(i).x, 4) = Math.Round(x, 4) And Math.Round(waleNodes(i).y, 4) = Math.Round(y, 4) Then
                getNode = waleNodes(i).id
                Exit Function
            End If
        Next
        ' With no match the user is shown a message and -1 is returned.
        MsgBox("Node is not shared across model!. This is an error.")
        Return -1
    End Function

    Public Sub updateGraphics_Pre()
        ' Offsets shift only the drawn section; the mesh segment and Line keep the unshifted
        ' endpoints.
        graphicsData = GraphicsSection.createGraphics(xs + offsetX, ys + offsetY, zs + offsetZ, xf + offsetX, yf + offsetY, zf + offsetZ)
    End Sub

    Public Sub renderGraphics_Pre()
        ' Needs a prior update call; draws the wireframe first, then the lit surfaces.
        graphicsData.drawWire()
        graphicsData.drawGraphicsLight()
    End Sub

    Public Sub updateGraphics_Mesh()
        graphicsData = GraphicsSection.createGraphics(xs + offsetX, ys + offsetY, zs + offsetZ, xf + offsetX, yf + offsetY, zf + offsetZ)
    End Sub

    Public Sub renderGraphics_Mesh()
        graphicsData.drawWire()
        graphicsData.drawGraphicsLight()
    End Sub

End Class
