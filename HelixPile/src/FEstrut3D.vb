' Holds a straight strut between a start point and an end point, with section stiffness fields,
' and builds its beam-section graphics, optionally shifted by an offset. The constructor stores
' the endpoints and an FEline3D over them. ModifyOffset changes only where the graphics are drawn,
' not the stored coordinates or Line. Each update method must run before its render method, which
' draws the wireframe and then the lit surfaces from the stored buffer.
Imports OpenTK
Imports OpenTK.Graphics.OpenGL
Imports DeepEx
Imports DeepEx.Gmsh3D

Public Class FEstrut3D
    Public tag As String
    Public startConnectionTag As String
    Public endConnectionTag As String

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

    Public Sub New(ByRef tag As String, ByRef xs As Double, ByRef ys As Double, ByRef zs As Double, ByRef xf As Double, ByRef yf As Double, ByRef zf As Double, ByRef isactive As Boolean(), ByRef GraphicsSection As Graphics3DbeamSection)
        Me.tag = tag
        Me.xs = xs
        Me.ys = ys
        Me.zs = zs
        Me.xf = xf
        Me.yf = yf
        Me.zf = zf

        ' Line uses the unshifted endpoints, so offsets never affect it.
        Line = New FEline3D(xs, ys, zs, xf, yf, zf)
        Me.isActive = isactive
        Me.GraphicsSection = GraphicsSection
    End Sub

    Public Sub ModifyOffset(ByRef offsetX As Double, ByRef offsetY As Double, ByRef offsetZ As Double)
        Me.offsetX = offsetX
        Me.offsetY = offsetY
        Me.offsetZ = offsetZ
    End Sub

    Public Sub updateGraphics_Pre()
        ' Offsets stay zero until ModifyOffset is called, so by default the strut is drawn at its
        ' true endpoints.
        graphicsData = GraphicsSection.createGraphics(xs + offsetX, ys + offsetY, zs + offsetZ, xf + offsetX, yf + offsetY, zf + offsetZ)
    End Sub

    Public Sub renderGraphics_Pre()
        graphicsData.drawWire()
        graphicsData.drawGraphicsLight()
    End Sub

    Public Sub updateGraphics_Mesh()
        ' Same build as the pre-processing stage; both stages share graphicsData.
        graphicsData = GraphicsSection.createGraphics(xs + offsetX, ys + offsetY, zs + offsetZ, xf + offsetX, yf + offsetY, zf + offsetZ)
    End Sub

    Public Sub renderGraphics_Mesh()
        graphicsData.drawWire()
        graphicsData.drawGraphicsLight()
    End Sub

End Class
