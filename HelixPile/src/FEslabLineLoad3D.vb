''' <summary>
''' Applies a force and moment per unit length along a straight segment, with values chosen per
''' construction stage. After meshing, FindSlabNodes picks the slab nodes on the segment, orders
''' them from the start point and gives each a tributary length. record then writes nodal loads as
''' the per-length values times those lengths. updateGraphics rebuilds arrows and outlines for one
''' stage, and renderGraphics draws them.
''' </summary>
Public Class FEslabLineLoad3D
    ''' <summary>
    ''' These arrays are indexed by stage. record and updateGraphics read the same index from all
    ''' six arrays.
    ''' </summary>
    Public LoadX(), LoadY(), LoadZ() As Double
    Public MomentX(), MomentY(), MomentZ() As Double
    Public StartX As Double
    Public StartY As Double
    Public StartZ As Double
    Public EndX As Double
    Public EndY As Double
    Public EndZ As Double
    Public Line As FEline3D
    ''' <summary>
    ''' record skips a stage whose flag is False, and updateGraphics greys it out.
    ''' </summary>
    Public isActive() As Boolean
    Public MeshRefinement As Double
    ''' <summary>
    ''' LoadNodes is ordered by distance from the start point. Leq holds each node's tributary
    ''' length at the same index.
    ''' </summary>
    Public LoadNodes As New List(Of FEnode3D)
    Public Leq As New List(Of Double)

    Sub New(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef qx() As Double, ByRef qy() As Double, ByRef qz() As Double, ByRef mx() As Double, ByRef my() As Double, ByRef mz() As Double, ByRef isActive() As Boolean, ByRef meshrefinement As Double)
        Me.MeshRefinement = meshrefinement
        Me.isActive = isActive
        Me.StartX = x1
        Me.StartY = y1
        Me.StartZ = z1
        Me.EndX = x2
        Me.EndY = y2
        Me.EndZ = z2
        Me.LoadX = qx
        Me.LoadY = qy
        Me.LoadZ = qz
        Me.MomentX = mx
        Me.MomentY = my
        Me.MomentZ = mz
        Line = New FEline3D(x1, y1, z1, x2, y2, z2)
    End Sub

    ''' <summary>
    ''' addgetPoint returns the indices of the start and end points in the mesher. A segment is then
    ''' added between those two points, so the load line becomes mesh geometry.
    ''' </summary>
    Friend Sub addMesh(ByRef a As Gmsh3D)
        Dim i As Integer = a.addgetPoint(StartX, StartY, StartZ)
        Dim j As Integer = a.addgetPoint(EndX, EndY, EndZ)
        Dim k0 As Integer
        Dim edge3 As Integer = a.addgetsegment(a.points(i), a.points(j), k0)

    End Sub

    ''' <summary>
    ''' Repeated calls append to LoadNodes and Leq rather than replacing them.
    ''' </summary>
    Public Sub FindSlabNodes(ByRef slabNodes As List(Of FEnode3D))
        For i As Integer = 0 To slabNodes.Count - 1
            If Line.isInLineSegment(slabNodes(i).x, slabNodes(i).y, slabNodes(i).z) Then
                LoadNodes.Add(slabNodes(i))
            End If
        Next
        ' Passing 0 makes keepIds False, so ids move together with their coordinates.
        NodeSortBydistance(StartX, StartY, StartZ, LoadNodes, 0)
        adjustLeq()
    End Sub


    ''' <summary>
    ''' Runs an insertion sort by distance from (xo,yo,zo) on new FEnode3D copies, then replaces the
    ''' ByRef list with the sorted copy. As a result, LoadNodes holds copies rather than the slab's
    ''' node objects. For example, distances 3, 1, 2 come out as 1, 2, 3.
    ''' </summary>
    Public Sub NodeSortBydistance(ByRef xo As Double, ByRef yo As Double, ByRef zo As Double, ByRef nodelist As List(Of FEnode3D), ByRef keepIds As Boolean)
        Dim nodelist2 As New List(Of FEnode3D)
        Dim tempid As Integer
        Dim tempx, tempy, tempz As Double
        Dim L As Double

        For i As Integer = 0 To nodelist.Count - 1
            nodelist2.Add(New FEnode3D(nodelist(i).id, nodelist(i).x, nodelist(i).y, nodelist(i).z, nodelist(i).Ndof))
        Next

        For k = 1 To nodelist2.Count - 1
            L = Math.Sqrt((nodelist2(k).y - yo) ^ 2 + (nodelist2(k).x - xo) ^ 2 + (nodelist2(k).z - zo) ^ 2)
            ' When keepIds is True, only the coordinates shift and each id stays at its original
            ' slot.
            If Not keepIds Then tempid = nodelist2(k).id
            tempx = nodelist2(k).x
            tempy = nodelist2(k).y
            tempz = nodelist2(k).z
            Dim j As Integer = CInt(k - 1)
            Do While j >= CInt(0)
                ' The <= test stops before nodes at an equal distance, so those keep their input
                ' order.
                If Math.Sqrt((nodelist2(j).y - yo) ^ 2 + (nodelist2(j).x - xo) ^ 2 + (nodelist2(j).z - zo) ^ 2) <= L Then Exit Do
                nodelist2(j + 1).y = nodelist2(j).y
                If Not keepIds Then nodelist2(j + 1).id = nodelist2(j).id
                nodelist2(j + 1).x = nodelist2(j).x
                nodelist2(j + 1).z = nodelist2(j).z
                j = CInt(j - 1)
            Loop
            nodelist2(j + 1).y = tempy
            nodelist2(j + 1).x = tempx
            nodelist2(j + 1).z = tempz
            If Not keepIds Then nodelist2(j + 1).id = tempid
        Next k
        nodelist = nodelist2
    End Sub


    ''' <summary>
    ''' Each node gets half the distance to each neighbour, and the two end nodes get only one half.
    ''' Nodes at 0, 2 and 5 along the line get 1, 2.5 and 1.5, which sum to the length 5. With fewer
    ''' than two nodes, Leq stays empty.
    ''' </summary>
    Public Sub adjustLeq()
        If LoadNodes.Count < 2 Then Exit Sub
        Leq.Add(NodeDist(LoadNodes(0), LoadNodes(1)) / 2)
        For i = 1 To LoadNodes.Count - 2
            Leq.Add(NodeDist(LoadNodes(i), LoadNodes(i - 1)) / 2 + NodeDist(LoadNodes(i), LoadNodes(i + 1)) / 2)
        Next
        Leq.Add(NodeDist(LoadNodes(LoadNodes.Count - 1), LoadNodes(LoadNodes.Count - 2)) / 2)
    End Sub


    Public Function NodeDist(ByRef n1 As FEnode3D, ByRef n2 As FEnode3D) As Double
        Return Math.Sqrt((n1.x - n2.x) ^ 2 + (n1.y - n2.y) ^ 2 + (n1.z - n2.z) ^ 2)
    End Function

    ''' <summary>
    ''' Writes one tab-separated line per load node: its id, then the stage's three forces and three
    ''' moments, each times that node's Leq. This turns per-length loads into nodal values and needs
    ''' one Leq entry per load node. Nothing is written when disablestruct is True or the stage is
    ''' inactive.
    ''' </summary>
    Public Sub record(ByRef outputfile As IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        If disablestruct Or isActive(stg) = 0 Then Exit Sub
        For i = 0 To LoadNodes.Count - 1
            outputfile.WriteLine("" & LoadNodes(i).id & vbTab & _
            LoadX(stg) * Leq(i) & vbTab & _
            LoadY(stg) * Leq(i) & vbTab & _
            LoadZ(stg) * Leq(i) & vbTab & _
            MomentX(stg) * Leq(i) & vbTab & _
            MomentY(stg) * Leq(i) & vbTab & _
            MomentZ(stg) * Leq(i))
        Next
    End Sub

    ''' <summary>
    ''' updateGraphics refills this list for one stage, and renderGraphics draws it.
    ''' </summary>
    Dim graphicObjects As New List(Of GraphicsObjectInt)
    Public Sub updateGraphics(ByRef Arrow_t As Double, ByRef scale_trap As Double, ByRef stg As Integer, ByRef color As Color)
        ' color is ByRef, so the caller's variable is also set to grey.
        If Not isActive(stg) Then color = Color.DarkSlateGray
        graphicObjects.Clear()

        If LoadX(stg) <> 0.0 Or LoadY(stg) <> 0.0 Or LoadZ(stg) <> 0.0 Then

            Dim g1 As New GraphicsObjectInt
            ' Arrow length is scale_trap times the load magnitude. The 16 added to every z lifts
            ' all drawn items by the same amount.
            g1.createArrow({CSng(StartX), CSng(StartY), CSng(16 + StartZ)}, {CSng(LoadX(stg)), CSng(LoadY(stg)), CSng(LoadZ(stg))}, Arrow_t, scale_trap * Math.Sqrt(LoadX(stg) ^ 2 + LoadY(stg) ^ 2 + LoadZ(stg) ^ 2), color)
            graphicObjects.Add(g1)

            Dim g2 As New GraphicsObjectInt
            g2.createArrow({CSng(EndX), CSng(EndY), CSng(16 + EndZ)}, {CSng(LoadX(stg)), CSng(LoadY(stg)), CSng(LoadZ(stg))}, Arrow_t, scale_trap * Math.Sqrt(LoadX(stg) ^ 2 + LoadY(stg) ^ 2 + LoadZ(stg) ^ 2), color)
            graphicObjects.Add(g2)

            Dim loadperimeter As New GraphicsObjectInt
            ' The quadrilateral joins both ends to points set back by load*scale_trap, outlining
            ' the distributed load.
            loadperimeter.createPerimeter(
            {StartX - LoadX(stg) * scale_trap, EndX - LoadX(stg) * scale_trap, EndX, StartX},
            {StartY - LoadY(stg) * scale_trap, EndY - LoadY(stg) * scale_trap, EndY, StartY},
            {StartZ - LoadZ(stg) * scale_trap + 16, EndZ - LoadZ(stg) * scale_trap + 16, EndZ + 16, StartZ + 16}, color)
            graphicObjects.Add(loadperimeter)

        End If

        If MomentX(stg) <> 0.0 Or MomentY(stg) <> 0.0 Or MomentZ(stg) <> 0.0 Then

            Dim g1 As New GraphicsObjectInt
            g1.createArrow({CSng(StartX), CSng(StartY), CSng(16 + StartZ)}, {CSng(MomentX(stg)), CSng(MomentY(stg)), CSng(MomentZ(stg))}, Arrow_t, scale_trap * Math.Sqrt(MomentX(stg) ^ 2 + MomentY(stg) ^ 2 + MomentZ(stg) ^ 2), color)
            graphicObjects.Add(g1)

            Dim dir As New GraphicsObjectInt
            ' mo is nonzero here because this branch requires at least one nonzero moment
            ' component.
            Dim mo = Math.Sqrt(MomentX(stg) ^ 2 + MomentY(stg) ^ 2 + MomentZ(stg) ^ 2)
            Dim ve() = {MomentX(stg) / mo, MomentY(stg) / mo, MomentZ(stg) / mo}
            ' This extra arrow is set back by Arrow_t along the unit moment direction, which draws
            ' a double head that marks a moment.
            dir.createArrow({CSng(StartX - Arrow_t * ve(0)), CSng(StartY - Arrow_t * ve(1)), CSng(16 + StartZ - Arrow_t * ve(2))}, {CSng(MomentX(stg)), CSng(MomentY(stg)), CSng(MomentZ(stg))}, Arrow_t, scale_trap * Math.Sqrt(MomentX(stg) ^ 2 + MomentY(stg) ^ 2 + MomentZ(stg) ^ 2), color)
            graphicObjects.Add(dir)

            Dim g2 As New GraphicsObjectInt
            g2.createArrow({CSng(EndX), CSng(EndY), CSng(16 + EndZ)}, {CSng(MomentX(stg)), CSng(MomentY(stg)), CSng(MomentZ(stg))}, Arrow_t, scale_trap * Math.Sqrt(MomentX(stg) ^ 2 + MomentY(stg) ^ 2 + MomentZ(stg) ^ 2), color)
            graphicObjects.Add(g2)

            Dim dir2 As New GraphicsObjectInt
            dir2.createArrow({CSng(EndX - Arrow_t * ve(0)), CSng(EndY - Arrow_t * ve(1)), CSng(16 + EndZ - Arrow_t * ve(2))}, {CSng(MomentX(stg)), CSng(MomentY(stg)), CSng(MomentZ(stg))}, Arrow_t, scale_trap * Math.Sqrt(MomentX(stg) ^ 2 + MomentY(stg) ^ 2 + MomentZ(stg) ^ 2), color)
            graphicObjects.Add(dir2)

            Dim moperimeter As New GraphicsObjectInt
            moperimeter.createPerimeter(
            {StartX - MomentX(stg) * scale_trap, EndX - MomentX(stg) * scale_trap, EndX, StartX},
            {StartY - MomentY(stg) * scale_trap, EndY - MomentY(stg) * scale_trap, EndY, StartY},
            {StartZ - MomentZ(stg) * scale_trap + 16, EndZ - MomentZ(stg) * scale_trap + 16, EndZ + 16, StartZ + 16}, color)
            graphicObjects.Add(moperimeter)

        End If

    End Sub
    Public Sub renderGraphics()
        For i As Integer = 0 To graphicObjects.Count - 1
            graphicObjects(i).drawWire()
            graphicObjects(i).drawGraphics()
        Next
    End Sub

    ''' <summary>
    ''' Returns the largest force or moment magnitude over all stages, never below 0; a force of
    ''' (3,4,0) gives 5. Both loops run to LoadZ's upper bound, so the other arrays need at least as
    ''' many entries.
    ''' </summary>
    Public Function getMaxLoad() As Double
        Dim result As Double = 0.0
        For j = 0 To LoadZ.GetUpperBound(0)
            result = Math.Max(result, Math.Sqrt(LoadX(j) ^ 2 + LoadY(j) ^ 2 + LoadZ(j) ^ 2))
        Next
        For j = 0 To LoadZ.GetUpperBound(0)
            result = Math.Max(result, Math.Sqrt(MomentX(j) ^ 2 + MomentY(j) ^ 2 + MomentZ(j) ^ 2))
        Next
        Return result
    End Function

End Class
