''' <summary>
''' Describes a force and moment area load on a slab, with one value per stage for each component,
''' and hands it to the slab's triangular elements. One constructor covers the whole slab and takes
''' its triangles from the caller. The other covers a planar polygon, building a plane from its
''' first three corners and a local triangulation of the polygon. FindSlabElements then selects the
''' loaded elements, and record and recordOpensees pass the stage values to each of them.
''' updateGraphics builds the outlines and arrows that renderGraphics draws.
''' </summary>
Public Class FEslabAreaload3D
    Public LoadX() As Double
    Public LoadY() As Double
    Public LoadZ() As Double
    Public MomentX() As Double
    Public MomentY() As Double
    Public MomentZ() As Double
    ''' <summary>
    ''' When True, every slab element is loaded and Plane stays unset. When False, elements are
    ''' filtered by Plane and meshTriangles.
    ''' </summary>
    Public onWholeSlab As Boolean = True
    Public PerimeterX() As Double
    Public PerimeterY() As Double
    Public PerimeterZ() As Double
    Public Plane As FEplane3D
    Public meshTriangles As New List(Of surfaceTriangle)
    Public isActive() As Boolean
    Public loadElements As New List(Of FElinearTriangle3D)
    Public loadElementFaces As New List(Of Int32)
    Public MeshRefinement As Double
    Private outlineLines As New List(Of GraphicsObjectInt)
    Public Sub New(ByRef perimeter As List(Of FEnode3D), ByRef qx() As Double, ByRef qy() As Double, ByRef qz() As Double, ByRef mx() As Double, ByRef my() As Double, ByRef mz() As Double, ByRef isActive As Boolean(), ByRef meshTriangles As List(Of surfaceTriangle), ByRef refinement As Double)

        onWholeSlab = True
        Me.meshTriangles.Clear()
        MeshRefinement = refinement
        Me.isActive = isActive
        Me.LoadX = qx
        Me.LoadY = qy
        Me.LoadZ = qz
        Me.MomentX = mx
        Me.MomentY = my
        Me.MomentZ = mz
        ReDim PerimeterX(perimeter.Count - 1)
        ReDim PerimeterY(perimeter.Count - 1)
        ReDim PerimeterZ(perimeter.Count - 1)
        For i = 0 To perimeter.Count - 1
            PerimeterX(i) = perimeter(i).x
            PerimeterY(i) = perimeter(i).y
            PerimeterZ(i) = perimeter(i).z
        Next
        ' Stores the caller's list object itself rather than a copy.
        Me.meshTriangles = meshTriangles
    End Sub
    Public Sub New(ByRef perimeter As List(Of FEnode3D), ByRef qx() As Double, ByRef qy() As Double, ByRef qz() As Double, ByRef mx() As Double, ByRef my() As Double, ByRef mz() As Double, ByRef isActive As Boolean(), ByRef refinement As Double)
        onWholeSlab = False
        meshTriangles.Clear()

        MeshRefinement = refinement
        Me.LoadX = qx
        Me.LoadY = qy
        Me.LoadZ = qz
        Me.MomentX = mx
        Me.MomentY = my
        Me.MomentZ = mz
        Me.isActive = isActive

        ReDim PerimeterX(perimeter.Count - 1)
        ReDim PerimeterY(perimeter.Count - 1)
        ReDim PerimeterZ(perimeter.Count - 1)

        For i = 0 To perimeter.Count - 1
            PerimeterX(i) = perimeter(i).x
            PerimeterY(i) = perimeter(i).y
            PerimeterZ(i) = perimeter(i).z
        Next
        ' Needs at least three perimeter points. FindSlabElements uses this plane to reject
        ' elements whose centroid lies off the loaded surface.
        Plane = New FEplane3D(PerimeterX(0), PerimeterY(0), PerimeterZ(0), PerimeterX(1), PerimeterY(1), PerimeterZ(1), PerimeterX(2), PerimeterY(2), PerimeterZ(2))
        createLocTriangles()
    End Sub

    ''' <summary>
    ''' Four corners become triangles 0-1-2 and 0-2-3, which share the diagonal from corner 0 to
    ''' corner 2. Three corners become one triangle, and any other count is meshed by Gmsh3D.
    ''' </summary>
    Sub createLocTriangles()
        meshTriangles.Clear()
        If PerimeterX.GetUpperBound(0) = 3 Then
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, PerimeterX(0), PerimeterY(0), PerimeterZ(0)), New surfacePoint(0, PerimeterX(1), PerimeterY(1), PerimeterZ(1)), New surfacePoint(0, PerimeterX(2), PerimeterY(2), PerimeterZ(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, PerimeterX(0), PerimeterY(0), PerimeterZ(0)), New surfacePoint(0, PerimeterX(2), PerimeterY(2), PerimeterZ(2)), New surfacePoint(0, PerimeterX(3), PerimeterY(3), PerimeterZ(3))))
        ElseIf PerimeterX.GetUpperBound(0) = 2 Then
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, PerimeterX(0), PerimeterY(0), PerimeterZ(0)), New surfacePoint(0, PerimeterX(1), PerimeterY(1), PerimeterZ(1)), New surfacePoint(0, PerimeterX(2), PerimeterY(2), PerimeterZ(2))))
        Else
            ' Steps run in order: add the planar surface, write it out, select first-order
            ' elements, run the mesher and read the result back. Each linear triangle's corners
            ' are then copied.
            Dim pgmsh As New Gmsh3D
            pgmsh.addplanarSurfaceMultiPoints(PerimeterX, PerimeterY, PerimeterZ)
            pgmsh.outMesh2Dsurfaces(UnitConversions.ErrorMessage + "\")
            pgmsh.meshorder = 1
            pgmsh.rungmsh3D(UnitConversions.ErrorMessage)

            pgmsh.ReadMesh(UnitConversions.ErrorMessage)

            For j = 0 To pgmsh.TriangleLinearElements.Count - 1
                meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, pgmsh.TriangleLinearElements(j).Node1.x, pgmsh.TriangleLinearElements(j).Node1.y, pgmsh.TriangleLinearElements(j).Node1.z), New surfacePoint(0, pgmsh.TriangleLinearElements(j).Node2.x, pgmsh.TriangleLinearElements(j).Node2.y, pgmsh.TriangleLinearElements(j).Node2.z), New surfacePoint(0, pgmsh.TriangleLinearElements(j).Node3.x, pgmsh.TriangleLinearElements(j).Node3.y, pgmsh.TriangleLinearElements(j).Node3.z)))
            Next
        End If
    End Sub
    Friend Sub addMesh(ByRef mesh As Gmsh3D)

    End Sub
    ''' <summary>
    ''' Appends to loadElements, so a second call loads elements twice. For a partial load, an
    ''' element qualifies only when its centroid lies in Plane and inside one of the local
    ''' triangles.
    ''' </summary>
    Sub FindSlabElements(ByRef slabelements As List(Of FElinearTriangle3D))

        If onWholeSlab = True Then
            For i = 0 To slabelements.Count - 1
                loadElements.Add(slabelements(i))
            Next

        Else
            For i = 0 To slabelements.Count - 1
                If Plane.IsInPlane(slabelements(i).CentroidX, slabelements(i).CentroidY, slabelements(i).CentroidZ) = True Then
                    If withinperimeter(slabelements(i).CentroidX, slabelements(i).CentroidY, slabelements(i).CentroidZ) = True Then
                        loadElements.Add(slabelements(i))
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns True as soon as one triangle contains the point, and False when meshTriangles is
    ''' empty.
    ''' </summary>
    Function withinperimeter(ByVal xo As Double, ByVal yo As Double, ByVal zo As Double) As Boolean
        For i = 0 To meshTriangles.Count - 1
            If meshTriangles(i).withinTriangle(xo, yo, zo) = True Then
                Return True
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' Nothing is written when the load is inactive at stg or disablestruct is set. Each element
    ''' must also be active itself at that stage before it receives the six stage values.
    ''' </summary>
    Sub record(ByRef outputfile As IO.StreamWriter, ByRef stg As Int32, ByRef disablestruct As Boolean)
        If isActive(stg) = False Or disablestruct = True Then Exit Sub
        For i = 0 To loadElements.Count - 1
            If loadElements(i).Active(stg) Then
                loadElements(i).recordAreaLoad(outputfile, LoadX(stg), LoadY(stg), LoadZ(stg), MomentX(stg), MomentY(stg), MomentZ(stg))
            End If
        Next

    End Sub
    ''' <summary>
    ''' Uses the same filtering as record, but each element writes its OpenSees form of the load.
    ''' </summary>
    Sub recordOpensees(ByRef outputfile As IO.StreamWriter, ByRef stg As Int32, ByRef disablestruct As Boolean)
        If isActive(stg) = False Or disablestruct = True Then Exit Sub
        For i = 0 To loadElements.Count - 1
            If loadElements(i).Active(stg) Then
                loadElements(i).recordAreaLoadOpensees(outputfile, LoadX(stg), LoadY(stg), LoadZ(stg), MomentX(stg), MomentY(stg), MomentZ(stg))
            End If
        Next

    End Sub
    ''' <summary>
    ''' Builds one arrow per perimeter corner along the force vector, lifted 16 in z. It also builds
    ''' two outlines: the lifted perimeter, and the same perimeter moved by minus the force times
    ''' scale_trap. Example: LoadZ(stg) = -5 and scale_trap = 0.2 put the second outline 1 unit
    ''' above the first. Moments are not drawn.
    ''' </summary>
    Public Sub updateGraphics(ByRef Arrow_t As Double, ByRef scale_trap As Double, ByRef stg As Int32, ByRef color As Color)

        ' color is ByRef, so an inactive stage also turns the caller's color grey.
        If isActive(stg) = False Then
            color = Color.DarkSlateGray
        End If
        outlineLines.Clear()
        For i = 0 To PerimeterX.Count - 1
            Dim gLoadArrows As New GraphicsObjectInt
            gLoadArrows.createArrow({CSng(PerimeterX(i)), CSng(PerimeterY(i)), CSng(16 + PerimeterZ(i))}, {CSng(LoadX(stg)), CSng(LoadY(stg)), CSng(LoadZ(stg))}, Arrow_t, scale_trap * Math.Sqrt(LoadX(stg) ^ 2 + LoadY(stg) ^ 2 + LoadZ(stg) ^ 2), color)
            outlineLines.Add(gLoadArrows)
        Next
        Dim gobj As New GraphicsObjectInt
        Dim xdeformed(PerimeterX.Count - 1), ydeformed(PerimeterX.Count - 1), zdeformed(PerimeterX.Count - 1) As Double

        For i = 0 To PerimeterX.Count - 1
            xdeformed(i) = PerimeterX(i) - LoadX(stg) * scale_trap
            ydeformed(i) = PerimeterY(i) - LoadY(stg) * scale_trap
            zdeformed(i) = PerimeterZ(i) + 16 - LoadZ(stg) * scale_trap
        Next
        gobj.createPerimeter(xdeformed, ydeformed, zdeformed, color)
        outlineLines.Add(gobj)

        Dim gobj0 As New GraphicsObjectInt
        Dim zdeformed1(PerimeterX.Count - 1) As Double
        For i = 0 To PerimeterX.Count - 1
            zdeformed1(i) = PerimeterZ(i) + 16
        Next
        gobj0.createPerimeter(PerimeterX, PerimeterY, zdeformed1, color)
        outlineLines.Add(gobj0)
    End Sub
    ''' <summary>
    ''' Draws the objects from the latest updateGraphics call, wire before graphics.
    ''' </summary>
    Public Sub renderGraphics()

        For i = 0 To outlineLines.Count - 1
            outlineLines(i).drawWire()
            outlineLines(i).drawGraphics()

        Next
    End Sub
    ''' <summary>
    ''' Largest force or moment magnitude over all stages. It starts from 0.0000001, so the result
    ''' is always positive even when every value is zero. Both loops walk LoadZ's bounds, so the
    ''' other five arrays must be at least as long.
    ''' </summary>
    Public Function getMaxLoad() As Double
        getMaxLoad = 0.0000001
        For i = 0 To LoadZ.GetUpperBound(0)
            getMaxLoad = Math.Max(getMaxLoad, Math.Sqrt(LoadX(i) ^ 2 + LoadY(i) ^ 2 + LoadZ(i) ^ 2))
        Next
        For i = 0 To LoadZ.GetUpperBound(0)
            getMaxLoad = Math.Max(getMaxLoad, Math.Sqrt(MomentX(i) ^ 2 + MomentY(i) ^ 2 + MomentZ(i) ^ 2))
        Next

    End Function

End Class
