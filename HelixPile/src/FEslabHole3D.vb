' Represents a planar slab opening given by polygon corner arrays. It is meshed once with Gmsh
' into flat triangles, which serve both point containment tests and pre-processing graphics. The
' constructor writes the polygon as a surface, runs Gmsh in the folder held in
' UnitConversions.ErrorMessage, and reads the linear triangles back into inPlaneTriangles.
' InPolygon and updateGraphics_Pre then read that list. addMesh re-adds the same polygon to a
' caller's shared mesh, and updateGraphics_Pre must run before renderGraphics_Pre because
' rendering uses the buffer it builds.
Imports DeepEx

Public Class FEslabHole3D

    Public xp() As Double
    Public yp() As Double
    Public zp() As Double

    ''' <summary>
    ''' Per-stage activity flags; updateGraphics_Pre indexes this with the stage number, so it needs
    ''' an entry for every stage that is drawn.
    ''' </summary>
    Public isactive As Boolean()
    ''' <summary>
    ''' Filled once in the constructor; if Gmsh returns no triangles it stays empty and InPolygon
    ''' always returns False.
    ''' </summary>
    Dim inPlaneTriangles As New List(Of surfaceTriangle)

    Private slabGraphicsData As GraphicsObjectInt

    Public Sub New(ByRef xp() As Double, ByRef yp() As Double, ByRef zp() As Double, isactive As Boolean())

        Me.isactive = isactive

        Dim mesh2D As New Gmsh3D()

        ' Arrays are reference types, so these fields share the caller's arrays and later edits to
        ' their elements reach addMesh.
        Me.xp = xp
        Me.yp = yp
        Me.zp = zp

        'Generate triangle mesh in plane 
        mesh2D.addplanarSurfaceMultiPoints(xp, yp, zp)
        ' The msh file is written, meshed and read back from the same folder, so these calls must
        ' keep this order.
        mesh2D.outMesh2Dsurfaces(UnitConversions.ErrorMessage & "\gmsh3D.msh")
        ' First order yields three-node triangles, which is what TriangleLinearElements is read
        ' from below.
        mesh2D.meshorder = 1
        mesh2D.rungmsh3D(UnitConversions.ErrorMessage)
        mesh2D.ReadMesh(UnitConversions.ErrorMessage)

        'create triangles
        For i = 0 To mesh2D.TriangleLinearElements.Count - 1
            ' Each Gmsh triangle is copied as a surfaceTriangle with zero ids; only the corner
            ' coordinates matter for containment and drawing.
            inPlaneTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, mesh2D.TriangleLinearElements(i).Node1.x, mesh2D.TriangleLinearElements(i).Node1.y, mesh2D.TriangleLinearElements(i).Node1.z),
                                                 New surfacePoint(0, mesh2D.TriangleLinearElements(i).Node2.x, mesh2D.TriangleLinearElements(i).Node2.y, mesh2D.TriangleLinearElements(i).Node2.z),
                                                 New surfacePoint(0, mesh2D.TriangleLinearElements(i).Node3.x, mesh2D.TriangleLinearElements(i).Node3.y, mesh2D.TriangleLinearElements(i).Node3.z)))
        Next

    End Sub

    Friend Sub addMesh(ByRef mesh As Gmsh3D)
        mesh.addplanarSurfaceMultiPoints(xp, yp, zp)
    End Sub

    Public Function InPolygon(ByRef xc As Double, ByRef yc As Double, ByRef zc As Double) As Boolean
        'Function returns whether a point with x,y is inside teh wall polygon
        For i = 0 To inPlaneTriangles.Count - 1
            ' Returns at the first triangle containing the point, so a point on an edge shared by
            ' two triangles is accepted without checking the rest.
            If inPlaneTriangles(i).withinTriangle(xc, yc, zc) Then
                InPolygon = True
                Exit Function
            End If
        Next
        InPolygon = False
    End Function

    Public Sub updateGraphics_Pre(ByRef stg As Integer)
        Dim modelGraphics As New GraphicsObjectInt
        Dim planeCount = inPlaneTriangles.Count

        ' Each triangle gets its own three vertices with no sharing: 9 floats each for positions,
        ' normals and colors, plus 3 indices; 4 triangles give 36 floats per array and 12 indices.
        ReDim modelGraphics.vertices(9 * planeCount - 1)
        ReDim modelGraphics.normals(9 * planeCount - 1)
        ReDim modelGraphics.colors(9 * planeCount - 1)
        ReDim modelGraphics.indices(3 * planeCount - 1)

        Dim rgbGraphics As Color = Color.SlateGray
        ' IndianRed marks a hole active at stage stg, SlateGray an inactive one.
        If isactive(stg) = True Then rgbGraphics = Color.IndianRed
        Dim index = 0
        For i = 0 To inPlaneTriangles.Count - 1
            modelGraphics.vertices(9 * index) = inPlaneTriangles(i).Point1.X
            modelGraphics.vertices(9 * index + 1) = inPlaneTriangles(i).Point1.Y
            modelGraphics.vertices(9 * index + 2) = inPlaneTriangles(i).Point1.Z

            modelGraphics.vertices(9 * index + 3) = inPlaneTriangles(i).Point2.X
            modelGraphics.vertices(9 * index + 4) = inPlaneTriangles(i).Point2.Y
            modelGraphics.vertices(9 * index + 5) = inPlaneTriangles(i).Point2.Z

            modelGraphics.vertices(9 * index + 6) = inPlaneTriangles(i).Point3.X
            modelGraphics.vertices(9 * index + 7) = inPlaneTriangles(i).Point3.Y
            modelGraphics.vertices(9 * index + 8) = inPlaneTriangles(i).Point3.Z

            Dim nx As Single, ny As Single, nz As Single
            ' One face normal is repeated on all three corners, giving flat shading per triangle.
            inPlaneTriangles(i).normal(nx, ny, nz)

            modelGraphics.normals(9 * index) = nx
            modelGraphics.normals(9 * index + 1) = ny
            modelGraphics.normals(9 * index + 2) = nz

            modelGraphics.normals(9 * index + 3) = nx
            modelGraphics.normals(9 * index + 4) = ny
            modelGraphics.normals(9 * index + 5) = nz

            modelGraphics.normals(9 * index + 6) = nx
            modelGraphics.normals(9 * index + 7) = ny
            modelGraphics.normals(9 * index + 8) = nz


            ' Color channels are scaled from 0..255 to 0..1, so a channel of 255 becomes 1.0.
            modelGraphics.colors(9 * index) = rgbGraphics.R / 255.0
            modelGraphics.colors(9 * index + 1) = rgbGraphics.G / 255.0
            modelGraphics.colors(9 * index + 2) = rgbGraphics.B / 255.0


            modelGraphics.colors(9 * index + 3) = rgbGraphics.R / 255.0
            modelGraphics.colors(9 * index + 4) = rgbGraphics.G / 255.0
            modelGraphics.colors(9 * index + 5) = rgbGraphics.B / 255.0

            modelGraphics.colors(9 * index + 6) = rgbGraphics.R / 255.0
            modelGraphics.colors(9 * index + 7) = rgbGraphics.G / 255.0
            modelGraphics.colors(9 * index + 8) = rgbGraphics.B / 255.0


            ' Indices run 0,1,2 for triangle 0, then 3,4,5 for triangle 1, and so on, pointing at
            ' the unshared vertices just written.
            modelGraphics.indices(3 * index) = 3 * index
            modelGraphics.indices(3 * index + 1) = 3 * index + 1
            modelGraphics.indices(3 * index + 2) = 3 * index + 2


            index = index + 1

        Next i
        slabGraphicsData = modelGraphics
    End Sub
    Public Sub renderGraphics_Pre()
        slabGraphicsData.renderingStyle = 1
        slabGraphicsData.drawGraphicsLight()
    End Sub

End Class
