''' <summary>
''' Applies a straight line load between (x1, y1, z1) and (x2, y2, z2) to soil nodes, with separate
''' qx, qy, qz intensities for each stage. FindSoilNodes copies the soil nodes lying on the segment,
''' sorts them by distance from the first end and derives a tributary length for each into Leq.
''' record then writes one force line per node from those parallel lists, so it must run after
''' FindSoilNodes. updateGraphics builds arrows and an outline for one stage, and renderGraphics
''' draws them.
''' </summary>
Public Class FElinearloadSoil3D
    ''' <summary>
    ''' Indexed by the stage number stg. qx and qy must be at least as long as qz, because
    ''' getMaxLoad walks qz's bounds.
    ''' </summary>
    Public qx As Double()
    Public qy As Double()
    Public qz As Double()
    Public x1, y1, z1, x2, y2, z2 As Double
    Public Line As FEline3D
    Public isActive As Boolean()
    Public MeshRefinement As Double
    Public LoadNodes As New List(Of FEnode3D)
    Public Leq As New List(Of Double)
    Private graphicsObjects As New List(Of GraphicsObjectInt)
    Sub New(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef qx As Double(), ByRef qy As Double(), ByRef qz As Double(), ByRef isActive() As Boolean, ByRef refinement As Double)
        Me.MeshRefinement = refinement
        Me.isActive = isActive
        Me.x1 = x1
        Me.y1 = y1
        Me.z1 = z1
        Me.x2 = x2
        Me.y2 = y2
        Me.z2 = z2
        Me.qx = qx
        Me.qy = qy
        Me.qz = qz
        Me.Line = New FEline3D(x1, y1, z1, x2, y2, z2)
    End Sub
    ''' <summary>
    ''' Gets or adds both end points through addgetPoint, then a segment between the returned point
    ''' indices.
    ''' </summary>
    Friend Sub addMesh(ByRef mesh As Gmsh3D)
        Dim n1 As Integer = mesh.addgetPoint(Me.x1, Me.y1, Me.z1)
        Dim n2 As Integer = mesh.addgetPoint(Me.x2, Me.y2, Me.z2)
        Dim newid As Integer
        Dim segmentId As Integer = mesh.addgetsegment(mesh.points(n1), mesh.points(n2), newid)
    End Sub
    ''' <summary>
    ''' Keeps copies made by copyme, so later edits to the soil nodes do not reach LoadNodes. A
    ''' second call appends a second set.
    ''' </summary>
    Sub FindSoilNodes(ByRef soilNodes As List(Of HelixPile.FEnode3D))
        For i = 0 To soilNodes.Count - 1
            If Line.isInLineSegment(soilNodes(i).x, soilNodes(i).y, soilNodes(i).z) Then
                LoadNodes.Add(soilNodes(i).copyme())
            End If
        Next
        ' Sorting must come before adjustLeq, because tributary lengths are built from neighbour
        ' distances in this order.
        NodeSortBydistance(x1, y1, z1, LoadNodes, False)
        adjustLeq()
    End Sub
    ''' <summary>
    ''' Insertion sort by straight-line distance from (xo, yo, zo), done on fresh copies; the ByRef
    ''' argument is then pointed at the sorted copy list. Only x, y, z and, when keepIds is False,
    ''' id move between slots. Ndof stays at its index, and with keepIds True the ids also stay
    ''' while the coordinates reorder.
    ''' </summary>
    Sub NodeSortBydistance(ByRef xo As Double, ByRef yo As Double, ByRef zo As Double, ByRef nodelist As List(Of FEnode3D), ByRef keepIds As Boolean)
        Dim k As Integer
        Dim id As Integer
        Dim d As Double
        Dim x As Double
        Dim y As Double
        Dim z As Double

        Dim nodeCopies As New List(Of FEnode3D)
        For i = 0 To nodelist.Count - 1
            nodeCopies.Add(New FEnode3D(nodelist(i).id, nodelist(i).x, nodelist(i).y, nodelist(i).z, nodelist(i).Ndof))
        Next
        For p = 1 To nodeCopies.Count - 1
            d = Math.Sqrt((nodeCopies(p).y - yo) ^ 2 + (nodeCopies(p).x - xo) ^ 2 + (nodeCopies(p).z - zo) ^ 2)
            If Not keepIds Then
                id = nodeCopies(p).id
            End If
            x = nodeCopies(p).x
            y = nodeCopies(p).y
            z = nodeCopies(p).z
            ' Shifts farther nodes up one slot. Afterwards k + 1 is the insertion slot, which is 0
            ' when the loop runs out with k at -1.
            For k = p - 1 To 0 Step -1
                If Math.Sqrt((nodeCopies(k).y - yo) ^ 2 + (nodeCopies(k).x - xo) ^ 2 + (nodeCopies(k).z - zo) ^ 2) > d Then
                    nodeCopies(k + 1).y = nodeCopies(k).y
                    If Not keepIds Then
                        nodeCopies(k + 1).id = nodeCopies(k).id
                    End If
                    nodeCopies(k + 1).x = nodeCopies(k).x
                    nodeCopies(k + 1).z = nodeCopies(k).z
                Else
                    Exit For
                End If
            Next
            nodeCopies(k + 1).y = y
            nodeCopies(k + 1).x = x
            nodeCopies(k + 1).z = z
            If Not keepIds Then
                nodeCopies(k + 1).id = id
            End If
        Next
        nodelist = nodeCopies
    End Sub
   ''' <summary>
   ''' Each node takes half the gap to each neighbour, and the end nodes take half of one gap.
   ''' Example: nodes at 0, 1 and 3 along the line give 0.5, 1.5 and 1.0, which sum to the covered
   ''' length 3. With fewer than two nodes nothing is added.
   ''' </summary>
   Sub adjustLeq()
        If LoadNodes.Count >= 2 Then
            Leq.Add(NodeDist(LoadNodes(0), LoadNodes(1)) / 2)
            For i = 1 To LoadNodes.Count - 2
                Leq.Add((NodeDist(LoadNodes(i), LoadNodes(i - 1)) / 2 + NodeDist(LoadNodes(i), LoadNodes(i + 1)) / 2))
            Next
            Leq.Add(NodeDist(LoadNodes(LoadNodes.Count - 1), LoadNodes(LoadNodes.Count - 2)) / 2)
        End If
    End Sub
    Function NodeDist(ByRef n1 As FEnode3D, ByRef n2 As FEnode3D) As Double
        Return Math.Sqrt((n1.x - n2.x) ^ 2 + (n1.y - n2.y) ^ 2 + (n1.z - n2.z) ^ 2)
    End Function
    ''' <summary>
    ''' Skipped when disablestruct is set or the stage is inactive. Otherwise each line holds the
    ''' node id and the stage intensity times Leq(i); for example, qz(stg) = -10 and Leq(i) = 1.5
    ''' give -15.
    ''' </summary>
    Sub record(ByRef outputfile As System.IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        If Not (disablestruct Or isActive(stg) = False) Then
            For i = 0 To LoadNodes.Count - 1
                outputfile.WriteLine("load" & vbTab & LoadNodes(i).id & vbTab & qx(stg) * Leq(i) & vbTab & qy(stg) * Leq(i) & vbTab & qz(stg) * Leq(i))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds an arrow at each end along the load vector, with length scale_trap times the load
    ''' magnitude. It also builds a quadrilateral joining both ends to the same ends moved by minus
    ''' the load times scale_trap, all lifted by zOffset. Nothing is built when the stage load is
    ''' zero.
    ''' </summary>
    Sub updateGraphics(ByRef Arrow_t As Double, ByRef scale_trap As Double, ByRef stg As Integer, ByRef color As System.Drawing.Color)
        ' color is ByRef, so the grey is written back to the caller's variable too.
        If Not isActive(stg) Then
            color = System.Drawing.Color.DarkSlateGray
        End If
        graphicsObjects.Clear()
        If qx(stg) <> 0 Or qy(stg) <> 0 Or qz(stg) <> 0 Then
            Dim zOffset As Double = NumericConstants.GetDouble(16)
            Dim arrow1 As New GraphicsObjectInt
            Dim start1 As Single() = {CSng(x1), CSng(y1), CSng(zOffset + z1)}
            Dim dir1 As Single() = {CSng(qx(stg)), CSng(qy(stg)), CSng(qz(stg))}
            Dim length As Double = scale_trap * Math.Sqrt(qx(stg) ^ 2 + qy(stg) ^ 2 + qz(stg) ^ 2)
            arrow1.createArrow(start1, dir1, Arrow_t, length, color)
            graphicsObjects.Add(arrow1)
            Dim arrow2 As New GraphicsObjectInt
            Dim start2 As Single() = {CSng(x2), CSng(y2), CSng(zOffset + z2)}
            Dim dir2 As Single() = {CSng(qx(stg)), CSng(qy(stg)), CSng(qz(stg))}
            length = scale_trap * Math.Sqrt(qx(stg) ^ 2 + qy(stg) ^ 2 + qz(stg) ^ 2)
            arrow2.createArrow(start2, dir2, Arrow_t, length, color)
            graphicsObjects.Add(arrow2)
            Dim trap As New GraphicsObjectInt
            ' Example: qz(stg) = -10 and scale_trap = 0.1 put the far corners 1 unit above the
            ' lifted ends.
            Dim px As Double() = {x1 - qx(stg) * scale_trap, x2 - qx(stg) * scale_trap, x2, x1}
            Dim py As Double() = {y1 - qy(stg) * scale_trap, y2 - qy(stg) * scale_trap, y2, y1}
            Dim pz As Double() = {z1 - qz(stg) * scale_trap + zOffset, z2 - qz(stg) * scale_trap + zOffset, z2 + zOffset, z1 + zOffset}
            trap.createPerimeter(px, py, pz, color)
            graphicsObjects.Add(trap)
        End If
    End Sub
    Sub renderGraphics()
        For i = 0 To graphicsObjects.Count - 1
            graphicsObjects(i).drawWire()
            graphicsObjects(i).drawGraphics()
        Next
    End Sub
 ''' <summary>
 ''' Largest load magnitude over all stages, or 0 when every stage is zero.
 ''' </summary>
 Function getMaxLoad() As Double
        Dim max As Double = 0
        For i = 0 To qz.GetUpperBound(0)
            max = Math.Max(max, Math.Sqrt(qx(i) ^ 2 + qy(i) ^ 2 + qz(i) ^ 2))
        Next
        getMaxLoad = max
    End Function
End Class
