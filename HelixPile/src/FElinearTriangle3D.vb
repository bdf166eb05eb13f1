''' <summary>
''' Describes one flat three-node shell element in 3D. The constructors fix the node order and then
''' compute the centroid, the area, the largest centroid-to-node distance and a surfaceTriangle copy
''' of the geometry, all once. Because these values are stored once, moving a node afterwards does
''' not update any of them. The record methods write connectivity, material values and mass, or each
''' node's share of an area load, as text lines. The point tests and the in-place local-to-global
''' rotation of the per-point force arrays read the node coordinates directly.
''' </summary>
Public Class FElinearTriangle3D
    Public Node1 As FEnode3D
    Public Node2 As FEnode3D
    Public Node3 As FEnode3D
    Public ElementId As Integer
    Public GeometryTriangle As surfaceTriangle
    Public CentroidX As Double
    Public CentroidY As Double
    Public CentroidZ As Double
    Public CircumRadius As Double
    Public area As Double
    ''' <summary>
    ''' Declared without a size; nothing in this class sizes or reads it.
    ''' </summary>
    Public Active() As Boolean
    ''' <summary>
    ''' Written out by record and recordOtho; nothing in this class sets it.
    ''' </summary>
    Public mass As Double

    Public Stiffness11(3) As Double
    Public Stiffness22(3) As Double
    Public Stiffness12(3) As Double
    Public Membrane11(3) As Double
    Public Membrane22(3) As Double
    Public Membrane12(3) As Double
    Public ShearForce1(3) As Double
    Public ShearForce2(3) As Double


    Public Sub New(ByRef N1 As FEnode3D, ByRef N2 As FEnode3D, ByRef N3 As FEnode3D)
        Me.Node1 = N1
        Me.Node2 = N2
        Me.Node3 = N3

        CentroidX = (N1.x + N2.x + N3.x) / 3.0
        CentroidY = (N1.y + N2.y + N3.y) / 3.0
        CentroidZ = (N1.z + N2.z + N3.z) / 3.0

        area = 0.0
        ' Each line adds the square of one component of (N2-N1)×(N3-N1), and the area is half the
        ' length of that vector. For nodes (0,0,0), (1,0,0), (0,1,0) the components are 0, 0 and
        ' 1, so area = 0.5*sqrt(1) = 0.5.
        area += ((N2.y - N1.y) * (N3.z - N1.z) - (N2.z - N1.z) * (N3.y - N1.y)) ^ 2
        area += ((N2.z - N1.z) * (N3.x - N1.x) - (N2.x - N1.x) * (N3.z - N1.z)) ^ 2
        area += ((N2.x - N1.x) * (N3.y - N1.y) - (N2.y - N1.y) * (N3.x - N1.x)) ^ 2
        area = 0.5 * Math.Sqrt(area)

        ' Keeps the largest centroid-to-node distance. For the triangle above, the centroid is
        ' (1/3,1/3,0), the distances are 0.471, 0.745 and 0.745, and the result is 0.745.
        CircumRadius = Math.Sqrt((CentroidX - N1.x) ^ 2 + (CentroidY - N1.y) ^ 2 + (CentroidZ - N1.z) ^ 2)
        CircumRadius = Math.Max(CircumRadius, Math.Sqrt((CentroidX - N2.x) ^ 2 + (CentroidY - N2.y) ^ 2 + (CentroidZ - N2.z) ^ 2))
        CircumRadius = Math.Max(CircumRadius, Math.Sqrt((CentroidX - N3.x) ^ 2 + (CentroidY - N3.y) ^ 2 + (CentroidZ - N3.z) ^ 2))
        ' Coordinates are passed as numbers, so this copy keeps the positions from construction
        ' time.
        GeometryTriangle = New surfaceTriangle(0, New surfacePoint(0, N1.x, N1.y, N1.z), New surfacePoint(0, N2.x, N2.y, N2.z), New surfacePoint(0, N3.x, N3.y, N3.z))
    End Sub

    ''' <summary>
    ''' Orders the nodes so that (Node2-Node1)×(Node3-Node1) points to the same side as dir3.
    ''' </summary>
    Public Sub New(ByRef N1 As FEnode3D, ByRef N2 As FEnode3D, ByRef N3 As FEnode3D, ByRef dir3() As Double)
        Dim n() As Double : Dim t As Double
        Dim v1(2) As Double : v1(0) = N2.x - N1.x : v1(1) = N2.y - N1.y : v1(2) = N2.z - N1.z
        Dim v2(2) As Double : v2(0) = N3.x - N1.x : v2(1) = N3.y - N1.y : v2(2) = N3.z - N1.z
        n = VectorMath.crossproduct3D(v1, v2)
        ' The sign of t tells whether the normal from the given order already faces dir3.
        t = VectorMath.dotproduct3D(n, dir3)

        If t > 0.0 Then
            Me.Node1 = N1
            Me.Node2 = N2
            Me.Node3 = N3
        ElseIf t < 0.0 Then
            Me.Node1 = N1
            Me.Node2 = N3
            Me.Node3 = N2
        Else
            Me.Node1 = N1
            Me.Node2 = N2
            Me.Node3 = N3
        End If
        ' The same derived values as in the first constructor, computed from the reordered nodes;
        ' only GeometryTriangle's vertex order depends on the swap.
        CentroidX = (Me.Node1.x + Me.Node2.x + Me.Node3.x) / 3.0
        CentroidY = (Me.Node1.y + Me.Node2.y + Me.Node3.y) / 3.0
        CentroidZ = (Me.Node1.z + Me.Node2.z + Me.Node3.z) / 3.0
        area = 0.0
        area += ((Me.Node2.y - Me.Node1.y) * (Me.Node3.z - Me.Node1.z) - (Me.Node2.z - Me.Node1.z) * (Me.Node3.y - Me.Node1.y)) ^ 2
        area += ((Me.Node2.z - Me.Node1.z) * (Me.Node3.x - Me.Node1.x) - (Me.Node2.x - Me.Node1.x) * (Me.Node3.z - Me.Node1.z)) ^ 2
        area += ((Me.Node2.x - Me.Node1.x) * (Me.Node3.y - Me.Node1.y) - (Me.Node2.y - Me.Node1.y) * (Me.Node3.x - Me.Node1.x)) ^ 2
        area = 0.5 * Math.Sqrt(area)
        CircumRadius = Math.Sqrt((CentroidX - Me.Node1.x) ^ 2 + (CentroidY - Me.Node1.y) ^ 2 + (CentroidZ - Me.Node1.z) ^ 2)
        CircumRadius = Math.Max(CircumRadius, Math.Sqrt((CentroidX - Me.Node2.x) ^ 2 + (CentroidY - Me.Node2.y) ^ 2 + (CentroidZ - Me.Node2.z) ^ 2))
        CircumRadius = Math.Max(CircumRadius, Math.Sqrt((CentroidX - Me.Node3.x) ^ 2 + (CentroidY - Me.Node3.y) ^ 2 + (CentroidZ - Me.Node3.z) ^ 2))
        GeometryTriangle = New surfaceTriangle(0, New surfacePoint(0, Me.Node1.x, Me.Node1.y, Me.Node1.z), New surfacePoint(0, Me.Node2.x, Me.Node2.y, Me.Node2.z), New surfacePoint(0, Me.Node3.x, Me.Node3.y, Me.Node3.z))
    End Sub
    ''' <summary>
    ''' Writes two lines: material values, then the element id with its three node ids in stored
    ''' order.
    ''' </summary>
    Public Sub recordOpensees(ByRef outputfile As System.IO.StreamWriter, ByRef E As Double, ByRef v As Double, ByRef h As Double)
        outputfile.WriteLine("" & ElementId & "" & E & "" & v & "" & h & "2) ;")
        outputfile.WriteLine("" & ElementId & "" & Node1.id & "" & Node2.id & "" & Node3.id & "" & ElementId)
    End Sub
    ' the same two lines with PrintLine to file number 1, which the slab's recordElementsOpensees caller has opened
    Public Sub recordOpensees(ByRef E As Double, ByRef v As Double, ByRef h As Double)
        PrintLine(1, "" & ElementId & "" & E & "" & v & "" & h & "2) ;")
        PrintLine(1, "" & ElementId & "" & Node1.id & "" & Node2.id & "" & Node3.id & "" & ElementId)
    End Sub
    ''' <summary>
    ''' One colon-separated line with the three node ids, E, v and h, the two direction vectors and
    ''' mass. v is written before h even though h comes first in the parameter list.
    ''' </summary>
    Public Sub record(ByRef outputfile As System.IO.StreamWriter, ByRef E As Double, ByRef h As Double, ByRef v As Double, ByRef dir1() As Double, ByRef dir2() As Double)
        outputfile.WriteLine("" & Node1.id & ":" & Node2.id & ":" & Node3.id & ":" & E & ":" & v & ":" & h & ";" & dir1(0) & ":" & dir1(1) & ":" & dir1(2) & "|" & dir2(0) & ":" & dir2(1) & ":" & dir2(2) & ":" & mass)
    End Sub
    ''' <summary>
    ''' The same layout with the orthotropic section values in parameter order; the direction
    ''' vectors are wrapped in brackets.
    ''' </summary>
    Public Sub recordOtho(ByRef outputfile As System.IO.StreamWriter, ByRef E As Double, ByRef A1 As Double, ByRef A2 As Double, ByRef A12 As Double, ByRef A13 As Double, ByRef A23 As Double, ByRef v As Double, ByRef v12 As Double, ByRef I1 As Double, ByRef I2 As Double, ByRef I12 As Double, ByRef dir1() As Double, ByRef dir2() As Double)
        outputfile.WriteLine("" & Node1.id & ":" & Node2.id & ":" & Node3.id & ":" & E & ":" & A1 & ":" & A2 & ":" & A12 & ":" & A13 & ":" & A23 & ":" & v & ":" & v12 & ":" & I1 & ":" & I2 & ":" & I12 & ":[" & dir1(0) & ":" & dir1(1) & ":" & dir1(2) & "]:[" & dir2(0) & ":" & dir2(1) & ":" & dir2(2) & ":" & mass)
    End Sub

    ''' <summary>
    ''' Lumps a uniform area load equally: each node gets one third of load times area. With area
    ''' 0.5 and qz = -6, every node receives -1.
    ''' </summary>
    Public Sub recordAreaLoad(ByRef outputfile As System.IO.StreamWriter, ByRef qx As Double, ByRef qy As Double, ByRef qz As Double, ByRef mx As Double, ByRef my As Double, ByRef mz As Double)
        outputfile.WriteLine("" & Node1.id & ":" & qx * area / 3.0 & ":" & qy * area / 3.0 & ":" & qz * area / 3.0 & ":" & mx * area / 3.0 & ":" & my * area / 3.0 & ":" & mz * area / 3.0)
        outputfile.WriteLine("" & Node2.id & ":" & qx * area / 3.0 & ":" & qy * area / 3.0 & ":" & qz * area / 3.0 & ":" & mx * area / 3.0 & ":" & my * area / 3.0 & ":" & mz * area / 3.0)
        outputfile.WriteLine("" & Node3.id & ":" & qx * area / 3.0 & ":" & qy * area / 3.0 & ":" & qz * area / 3.0 & ":" & mx * area / 3.0 & ":" & my * area / 3.0 & ":" & mz * area / 3.0)
    End Sub

    ''' <summary>
    ''' Same three values per node as recordAreaLoad, separated by commas instead of colons.
    ''' </summary>
    Public Sub recordAreaLoadOpensees(ByRef outputfile As System.IO.StreamWriter, ByRef qx As Double, ByRef qy As Double, ByRef qz As Double, ByRef mx As Double, ByRef my As Double, ByRef mz As Double)
        outputfile.WriteLine("" & Node1.id & "," & qx * area / 3.0 & "," & qy * area / 3.0 & "," & qz * area / 3.0 & "," & mx * area / 3.0 & "," & my * area / 3.0 & "," & mz * area / 3.0)
        outputfile.WriteLine("" & Node2.id & "," & qx * area / 3.0 & "," & qy * area / 3.0 & "," & qz * area / 3.0 & "," & mx * area / 3.0 & "," & my * area / 3.0 & "," & mz * area / 3.0)
        outputfile.WriteLine("" & Node3.id & "," & qx * area / 3.0 & "," & qy * area / 3.0 & "," & qz * area / 3.0 & "," & mx * area / 3.0 & "," & my * area / 3.0 & "," & mz * area / 3.0)
    End Sub
    ''' <summary>
    ''' Delegates to GeometryTriangle, so the test uses the node positions from construction time.
    ''' </summary>
    Public Function PointInTriangle(ByRef vx As Double, ByRef vy As Double, ByRef vz As Double, ByRef w1 As Double, ByRef w2 As Double, ByRef w3 As Double)
        Return GeometryTriangle.withinTriangle(vx, vy, vz, w1, w2, w3)
    End Function
    ' in plan (x, y): w1 to w3 receive the point's weights on Node1 to Node3, as FEquadTriangle3D does it
    Public Function PointInTriangle(ByRef vx As Double, ByRef vy As Double, ByRef w1 As Double, ByRef w2 As Double, ByRef w3 As Double)
        ' The tolerance lets points lying on an edge or a vertex count as inside despite rounding.
        Dim epslon As Double = 0.000001
        ' These are the plan barycentric weights. For nodes (0,0), (1,0), (0,1) and the point
        ' (0.25,0.25), the denominator is 1, w1 = 0.5 and w2 = 0.25.
        w1 = ((Node2.y - Node3.y) * (vx - Node3.x) + (Node3.x - Node2.x) * (vy - Node3.y)) / ((Node2.y - Node3.y) * (Node1.x - Node3.x) + (Node3.x - Node2.x) * (Node1.y - Node3.y))
        w2 = ((Node3.y - Node1.y) * (vx - Node3.x) + (Node1.x - Node3.x) * (vy - Node3.y)) / ((Node2.y - Node3.y) * (Node1.x - Node3.x) + (Node3.x - Node2.x) * (Node1.y - Node3.y))
        ' The weights sum to 1 by construction, so w3 = 0.25 in that example.
        w3 = 1 - w1 - w2
        Return w1 >= -epslon And w2 >= -epslon And w3 >= -epslon
    End Function
    ' the forces read at the four points are in the element's local axes (axis 1 from Node1 to
    ' Node2, in plan): turn them to the global x, y axes that the slab results are smoothed in
    Public Sub allocateStressesandRotate()
        ' c and s are the cosine and sine of the angle from global x to the plan edge Node1→Node2.
        Dim L As Double = Math.Sqrt((Node2.x - Node1.x) ^ 2 + (Node2.y - Node1.y) ^ 2)
        ' If Node2 lies directly above or below Node1 in plan, L is zero and the values are left
        ' in local axes.
        If L = 0 Then Exit Sub
        Dim c As Double = (Node2.x - Node1.x) / L
        Dim s As Double = (Node2.y - Node1.y) / L
        For k As Integer = 0 To 3
            RotateTensor(Stiffness11(k), Stiffness22(k), Stiffness12(k), c, s)
            RotateTensor(Membrane11(k), Membrane22(k), Membrane12(k), c, s)
            ' Both old components are copied first because each new component needs both of them.
            Dim q1 As Double = ShearForce1(k)
            Dim q2 As Double = ShearForce2(k)
            ShearForce1(k) = c * q1 - s * q2
            ShearForce2(k) = s * q1 + c * q2
        Next
    End Sub
    ''' <summary>
    ''' Computes R·T·Rᵀ with R = [[c,-s],[s,c]]. For c = 0 and s = 1 (edge along global y), the old
    ''' t11 becomes t22, the old t22 becomes t11, and t12 changes sign.
    ''' </summary>
    Private Shared Sub RotateTensor(ByRef t11 As Double, ByRef t22 As Double, ByRef t12 As Double, ByVal c As Double, ByVal s As Double)
        ' The ByRef inputs are overwritten below, so their old values are kept here.
        Dim a11 As Double = t11, a22 As Double = t22, a12 As Double = t12
        t11 = c * c * a11 + s * s * a22 - 2 * c * s * a12
        t22 = s * s * a11 + c * c * a22 + 2 * c * s * a12
        t12 = c * s * (a11 - a22) + (c * c - s * s) * a12
    End Sub
    ''' <summary>
    ''' Returns the unit cross product in the same node order as the area. Only nz is forced
    ''' non-negative by Abs; nx and ny keep the sign that follows from the node order.
    ''' </summary>
    Public Sub normal(ByRef nx, ByRef ny, ByRef nz)
        nx = (Node2.y - Node1.y) * (Node3.z - Node1.z) - (Node3.y - Node1.y) * (Node2.z - Node1.z)
        ny = (Node2.z - Node1.z) * (Node3.x - Node1.x) - (Node3.z - Node1.z) * (Node2.x - Node1.x)
        nz = (Node2.x - Node1.x) * (Node3.y - Node1.y) - (Node3.x - Node1.x) * (Node2.y - Node1.y)
        Dim temp = Math.Sqrt((nx ^ 2 + ny ^ 2 + nz ^ 2))
        nx = nx / temp : ny = ny / temp : nz = Math.Abs(nz / temp)
    End Sub
End Class
