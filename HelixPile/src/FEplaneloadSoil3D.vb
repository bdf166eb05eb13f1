' Stores a tagged planar load patch, given by its perimeter nodes and a traction for each stage,
' as constant vectors or, in the second constructor, as pressure fields. It finds the faces of
' soil tetrahedra lying on the patch and writes a traction record for each at a stage. Both
' constructors stretch the per-stage inputs to nSTmax+1 entries, copy the perimeter, build the
' plane from the first three vertices and triangulate the patch. addMesh adds the patch to the
' gmsh model, with edge refinement when needed. FindSoilNodesAndElements then fills the paired
' lists loadElements and loadElementFaces, which record and updateGraphics_Mesh read. The
' updateGraphics methods fill GraphicsEl for the render methods.
Imports System.IO

Public Class FEplaneloadSoil3D
    Public tag As String
    Public xp(), yp(), zp() As Double
    Public qx(), qy(), qz() As Double
    Public NonConstantPressure As Boolean = False
    Public qx_NC(), qy_NC(), qz_NC() As FEpressureField3D
    Public Plane As FEplane3D
    Public meshTriangles As New List(Of surfaceTriangle)
    Public isActive() As Boolean
    Public loadElements As New List(Of FEquadTetrahedral3D)
    Public loadElementFaces As New List(Of Integer)
    Public MeshRefinement As Double

    Sub New(ByRef tag As String, ByRef perimeter As List(Of FEnode3D), ByRef qx1() As Double, ByRef qy1() As Double, ByRef qz1() As Double, ByRef isActive1() As Boolean, ByRef meshrefinement As Double, ByRef nSTmax As Integer)
        Me.tag = tag
        Me.MeshRefinement = meshrefinement
        ' Arrays get nSTmax+1 stages; stages past the last supplied one reuse it. For example,
        ' with isActive1 of upper bound 1 and nSTmax 3, stages 2 and 3 take index 1. qx1, qy1 and
        ' qz1 need at least as many entries as isActive1.
        ReDim Preserve qz(nSTmax), qx(nSTmax), qy(nSTmax)
        Dim nSTappLoad As Integer = isActive1.GetUpperBound(0)
        ReDim Preserve isActive(nSTmax)
        For i = 0 To nSTmax
            Dim k As Integer = Math.Min(nSTappLoad, i)
            ' Only qz is stored with the opposite sign; qx and qy are kept as given.
            qz(i) = -qz1(k)
            qx(i) = qx1(k)
            qy(i) = qy1(k)
            isActive(i) = isActive1(k)
        Next
        ReDim Preserve xp(perimeter.Count - 1), yp(perimeter.Count - 1), zp(perimeter.Count - 1)
        For i = 0 To perimeter.Count - 1
            xp(i) = perimeter(i).x
            yp(i) = perimeter(i).y
            zp(i) = perimeter(i).z
        Next
        Plane = New FEplane3D(xp(1), yp(1), zp(1), xp(0), yp(0), zp(0), xp(2), yp(2), zp(2))
        'create triangles
        createLocTriangles()
    End Sub
    Sub New(ByRef tag As String, ByRef perimeter As List(Of FEnode3D), ByRef qx1() As FEpressureField3D, ByRef qy1() As FEpressureField3D, ByRef qz1() As FEpressureField3D, ByRef isActive1() As Boolean, ByRef meshrefinement As Double, ByRef nSTmax As Integer)
        Me.tag = tag
        Me.MeshRefinement = meshrefinement
        ' The fields are copied without any sign change, and the flag makes record use the field
        ' version and updateGraphics_Mesh draw nothing.
        NonConstantPressure = True
        ReDim Preserve qz_NC(nSTmax), qx_NC(nSTmax), qy_NC(nSTmax)
        Dim nSTappLoad As Integer = isActive1.GetUpperBound(0)
        ReDim Preserve isActive(nSTmax)
        For i = 0 To nSTmax
            Dim k As Integer = Math.Min(nSTappLoad, i)
            qz_NC(i) = qz1(k)
            qx_NC(i) = qx1(k)
            qy_NC(i) = qy1(k)
            isActive(i) = isActive1(k)
        Next
        ReDim Preserve xp(perimeter.Count - 1), yp(perimeter.Count - 1), zp(perimeter.Count - 1)
        For i = 0 To perimeter.Count - 1
            xp(i) = perimeter(i).x
            yp(i) = perimeter(i).y
            zp(i) = perimeter(i).z
        Next
        Plane = New FEplane3D(xp(1), yp(1), zp(1), xp(0), yp(0), zp(0), xp(2), yp(2), zp(2))
        'create triangles
        createLocTriangles()
    End Sub

    Sub createLocTriangles()
        meshTriangles.Clear()
        ' Only three or four vertices produce triangles; with more, meshTriangles stays empty, so
        ' withinperimeter returns False and no faces are found.
        If xp.GetUpperBound(0) = 3 Then
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, xp(1), yp(1), zp(1)), New surfacePoint(0, xp(0), yp(0), zp(0)), New surfacePoint(0, xp(2), yp(2), zp(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, xp(1), yp(1), zp(1)), New surfacePoint(0, xp(2), yp(2), zp(2)), New surfacePoint(0, xp(3), yp(3), zp(3))))

        ElseIf xp.GetUpperBound(0) = 2 Then
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, xp(1), yp(1), zp(1)), New surfacePoint(0, xp(0), yp(0), zp(0)), New surfacePoint(0, xp(2), yp(2), zp(2))))
        End If
    End Sub
    Friend Sub addMesh(ByRef gmsh As Gmsh3D)
        ' The patch is added as a planar surface in the gmsh model before any refinement fields
        ' are attached.
        gmsh.addplanarSurfaceMultiPoints(xp, yp, zp) 'now make embedded mesh refined

        ' Fields are added only when gmsh.lsoil is larger than MeshRefinement. Each edge gets a
        ' MeshFieldedge3D over the axis-aligned box of its two end points, passing MeshRefinement,
        ' gmsh.lsoil and twice each.
        If gmsh.lsoil > Me.MeshRefinement Then
            For i = 0 To xp.GetUpperBound(0) - 1
                ' Ids are one more than the current field count, so fields are numbered from 1 in
                ' the order added; the third field gets id 3.
                Dim k As Integer = gmsh.meshEdgeFields.Count + 1
                Dim x1 = Math.Min(xp(i), xp(i + 1))
                Dim y1 = Math.Min(yp(i), yp(i + 1))
                Dim z1 = Math.Min(zp(i), zp(i + 1))
                Dim x2 = Math.Max(xp(i), xp(i + 1))
                Dim y2 = Math.Max(yp(i), yp(i + 1))
                Dim z2 = Math.Max(zp(i), zp(i + 1))
                gmsh.meshEdgeFields.Add(New MeshFieldedge3D(k, x1, y1, z1, x2, y2, z2, Me.MeshRefinement, gmsh.lsoil, Me.MeshRefinement * 2, 2 * gmsh.lsoil))
            Next
            'last one 
            Dim k1 As Integer = gmsh.meshEdgeFields.Count + 1
            ' Closing edge from the last vertex back to vertex 0, which the loop above leaves out.
            Dim x11 = Math.Min(xp(xp.GetUpperBound(0)), xp(0))
            Dim y11 = Math.Min(yp(yp.GetUpperBound(0)), yp(0))
            Dim z11 = Math.Min(zp(zp.GetUpperBound(0)), zp(0))
            Dim x22 = Math.Max(xp(xp.GetUpperBound(0)), xp(0))
            Dim y22 = Math.Max(yp(yp.GetUpperBound(0)), yp(0))
            Dim z22 = Math.Max(zp(zp.GetUpperBound(0)), zp(0))
            gmsh.meshEdgeFields.Add(New MeshFieldedge3D(k1, x11, y11, z11, x22, y22, z22, Me.MeshRefinement, gmsh.lsoil, Me.MeshRefinement * 2, 2 * gmsh.lsoil))

            ' A four-vertex patch also gets fields along the lines from vertex 0 to vertex 2 and
            ' from vertex 1 to vertex 3.
            If xp.GetUpperBound(0) = 3 Then
                k1 = gmsh.meshEdgeFields.Count + 1
                x11 = Math.Min(xp(0), xp(2))
                y11 = Math.Min(yp(0), yp(2))
                z11 = Math.Min(zp(0), zp(2))
                x22 = Math.Max(xp(0), xp(2))
                y22 = Math.Max(yp(0), yp(2))
                z22 = Math.Max(zp(0), zp(2))
                gmsh.meshEdgeFields.Add(New MeshFieldedge3D(k1, x11, y11, z11, x22, y22, z22, Me.MeshRefinement, gmsh.lsoil, Me.MeshRefinement * 2, 2 * gmsh.lsoil))
                k1 = gmsh.meshEdgeFields.Count + 1
                x11 = Math.Min(xp(1), xp(3))
                y11 = Math.Min(yp(1), yp(3))
                z11 = Math.Min(zp(1), zp(3))
                x22 = Math.Max(xp(1), xp(3))
                y22 = Math.Max(yp(1), yp(3))
                z22 = Math.Max(zp(1), zp(3))
                gmsh.meshEdgeFields.Add(New MeshFieldedge3D(k1, x11, y11, z11, x22, y22, z22, Me.MeshRefinement, gmsh.lsoil, Me.MeshRefinement * 2, 2 * gmsh.lsoil))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each element adds at most one face: the first of its four faces whose centroid is on the
    ''' plane and inside the patch. loadElements(i) and loadElementFaces(i) stay paired by index,
    ''' and results are appended to the existing lists.
    ''' </summary>
    Public Sub FindSoilNodesAndElements(ByRef soilelements As List(Of FEquadTetrahedral3D))
        For i = 0 To soilelements.Count - 1
            For j = 0 To 3
                If Plane.IsInPlane(soilelements(i).FaceCentroidX(j), soilelements(i).FaceCentroidY(j), soilelements(i).FaceCentroidZ(j)) Then
                    If withinperimeter(soilelements(i).FaceCentroidX(j), soilelements(i).FaceCentroidY(j), soilelements(i).FaceCentroidZ(j)) Then
                        loadElements.Add(soilelements(i))
                        loadElementFaces.Add(j)
                        ' Leaves only the face loop, so the search moves on to the next element.
                        Exit For
                    End If
                End If
            Next
        Next
    End Sub
    Public Function withinperimeter(ByVal xo As Double, ByVal yo As Double, ByVal zo As Double) As Boolean
        Dim within As Boolean = False
        For i = 0 To meshTriangles.Count - 1
            If meshTriangles(i).withinTriangle(xo, yo, zo) Then
                within = True
                GoTo jumpout
            End If
        Next
jumpout:
        Return within
    End Function

    Sub record(ByRef outputfile As StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        ' stg must index isActive even when disablestruct is True, because Or evaluates both
        ' operands.
        If disablestruct Or Me.isActive(stg) = False Then Exit Sub
        For i = 0 To loadElements.Count - 1
            If loadElements(i).Active(stg) Then
                ' Each element active at this stage writes the traction on its recorded face, from
                ' the stage's pressure fields or from its constant components.
                If NonConstantPressure Then
                    loadElements(i).recordTractionLoad_NC(outputfile, loadElementFaces(i), qx_NC(stg), qy_NC(stg), qz_NC(stg))
                Else
                    loadElements(i).recordTractionLoad(outputfile, loadElementFaces(i), qx(stg), qy(stg), qz(stg))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Filled by updateGraphics or updateGraphics_Mesh and drawn by the matching render method.
    ''' </summary>
    Private GraphicsEl As New List(Of GraphicsObjectInt)
    Sub updateGraphics(ByRef Arrow_t As Double, ByRef scale_trap As Double, ByRef stg1 As Integer, ByRef color As Color)
        Dim stg As Integer
        If isActive Is Nothing Then Exit Sub
        ' The stage is clamped to the last entry of isActive, so stage 7 with bound 4 draws stage
        ' 4. Since color is ByRef, an inactive stage also turns the caller's color variable
        ' DarkSlateGray.
        stg = Math.Min(stg1, isActive.GetUpperBound(0))
        If isActive(stg) = False Then
            color = Color.DarkSlateGray
        End If

        GraphicsEl.Clear()
        'create the boundary of the projected load at the reversed curtain wall. but put the arrows at the 
        'site
        For i = 0 To xp.Count - 1
            Dim g As New GraphicsObjectInt
            g.createArrow(New Single() {xp(i), yp(i), 100 + zp(i)}, New Single() {qx(stg), qy(stg), qz(stg)}, Arrow_t, scale_trap * Math.Sqrt((qx(stg) ^ 2 + qy(stg) ^ 2 + qz(stg) ^ 2)), color)
            GraphicsEl.Add(g)
        Next
        'create soil perimeter 
        Dim gP_soil As New GraphicsObjectInt
        ' A second outline is offset from the raised vertices by minus the load times scale_trap.
        ' With qz = -4 and scale_trap = 0.5, z ends up 2 above the raised outline.
        Dim xpN(xp.Count - 1), ypN(yp.Count - 1), zpN(zp.Count - 1) As Double
        For i = 0 To xp.Count - 1
            xpN(i) = xp(i) - qx(stg) * scale_trap
            ypN(i) = yp(i) - qy(stg) * scale_trap
            zpN(i) = zp(i) + 100 - qz(stg) * scale_trap
        Next
        gP_soil.createPerimeter(xpN, ypN, zpN, color)
        GraphicsEl.Add(gP_soil)
        'create the surface perimeter on the ground surface;
        Dim gp As New GraphicsObjectInt
        ' A third outline at the vertices raised by 100. Together with the one above, these are
        ' the last two entries of GraphicsEl.
        Dim zp1(zp.Count - 1) As Double
        For i = 0 To zp.Count - 1
            zp1(i) = zp(i) + 100
        Next
        gp.createPerimeter(xp, yp, zp1, color)
        GraphicsEl.Add(gp)
    End Sub
    Sub updateGraphics_Mesh(ByRef Arrow_t As Double, ByRef scale_trap As Double, ByRef stg1 As Integer, ByRef color As Color)
        Dim stg As Integer
        If isActive Is Nothing Then Exit Sub
        stg = Math.Min(stg1, isActive.GetUpperBound(0))
        If isActive(stg) = False Then
            color = Color.DarkSlateGray
        End If

        GraphicsEl.Clear()
        'create the boundary of the projected load at the reversed curtain wall. but put the arrows at the 
        'site
        If NonConstantPressure Then Exit Sub
        For i = 0 To loadElements.Count - 1
            If loadElements(i).Active(stg) Then
                loadElements(i).AddGraphicsTractionLoad(GraphicsEl, loadElementFaces(i), qx(stg), qy(stg), qz(stg), Arrow_t, scale_trap)
            End If

        Next
    End Sub
    Sub renderGraphics()
        ' Draws wire and fill for every entry except the last two outlines, which get wire only.
        ' This order holds only after updateGraphics, and it needs at least two entries.
        For i = 0 To GraphicsEl.Count - 3
            GraphicsEl(i).drawWire()
            GraphicsEl(i).drawGraphics()
        Next
        GraphicsEl(GraphicsEl.Count - 2).drawWire()
        GraphicsEl.Last.drawWire()
    End Sub
    Sub renderGraphics_mesh()
        ' Every entry made by updateGraphics_Mesh is drawn with both wire and fill.
        For i = 0 To GraphicsEl.Count - 1
            GraphicsEl(i).drawWire()
            GraphicsEl(i).drawGraphics()
        Next

    End Sub


    ''' <summary>
    ''' Largest traction magnitude over all stages, starting from 0. Stages (0,0,-10) and (3,4,0)
    ''' give 10; the stored sign flip of qz does not change magnitudes.
    ''' </summary>
    Public Function getMaxLoad() As Double
        Dim maxval As Double = 0.0#
        For i = 0 To qz.GetUpperBound(0)
            maxval = Math.Max(maxval, Math.Sqrt(qx(i) ^ 2 + qy(i) ^ 2 + qz(i) ^ 2))
        Next
        Return maxval
    End Function
End Class
