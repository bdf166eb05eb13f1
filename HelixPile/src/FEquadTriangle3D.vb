' Holds a six-node triangle whose first three nodes are the corners, with its centroid and
' plan-view area fixed at construction from those corners. PointInTriangle and normal also use
' only N1 to N3, and recordOpensees writes the element to an already open file.
Imports System.Math
Public Class FEquadTriangle3D
    Public N1 As FEnode3D
    Public N2 As FEnode3D
    Public N3 As FEnode3D
    Public N4 As FEnode3D
    Public N5 As FEnode3D
    Public N6 As FEnode3D
    Public eleId As Integer
    Public xc, yc, zc As Double
    Public area As Double
    Public active As Boolean = True
    ''' <summary>
    ''' Arrays of four entries each (indices 0 to 3), not filled by any code here.
    ''' </summary>
    Public S11g(3), S22g(3), S12g(3), M11g(3), M22g(3), M12g(3), Q1g(3), Q2g(3) As Double
    Sub New(ByRef N1 As FEnode3D, ByRef N2 As FEnode3D, ByRef N3 As FEnode3D, ByRef N4 As FEnode3D, ByRef N5 As FEnode3D, ByRef N6 As FEnode3D)
        Me.N1 = N1
        Me.N2 = N2
        Me.N3 = N3
        Me.N4 = N4
        Me.N5 = N5
        Me.N6 = N6
        xc = (N1.x + N2.x + N3.x) / 3
        yc = (N1.y + N2.y + N3.y) / 3
        zc = (N1.z + N2.z + N3.z) / 3
        ' Shoelace formula on x and y only, so this is the area of the projection onto the
        ' horizontal plane and z is ignored.
        area = Abs(N1.x * N2.y + N2.x * N3.y + N3.x * N1.y - N1.x * N3.y - N2.x * N1.y - N3.x * N2.y) / 2
    End Sub
    ''' <summary>
    ''' Writes through file number 1, which the caller must already have opened. The first line
    ''' carries the element id with E, v and h, and the second carries the corner node ids.
    ''' </summary>
    Public Sub recordOpensees(ByRef E As Double, ByRef v As Double, ByRef h As Double)

        '**********************rcord Element**************************
        PrintLine(1, "" & eleId & "" & E & "" & v & "" & h & "")
        PrintLine(1, "" & eleId & "" & N1.id & "" & N2.id & "" & N3.id & "" & eleId)
    End Sub

    Public Function PointInTriangle(ByRef vx As Double, ByRef vy As Double, ByRef w1 As Double, ByRef w2 As Double, ByRef w3 As Double)
        Dim epslon As Double = 0.000001
        ' Barycentric weights in the x-y plane, returned through w1 to w3. If the corners are
        ' collinear in plan, the shared denominator is zero, the weights become non-finite and the
        ' test fails. Example: a point at N3 gives w1 = 0, w2 = 0, w3 = 1 and returns True.
        w1 = ((N2.y - N3.y) * (vx - N3.x) + (N3.x - N2.x) * (vy - N3.y)) / ((N2.y - N3.y) * (N1.x - N3.x) + (N3.x - N2.x) * (N1.y - N3.y))
        w2 = ((N3.y - N1.y) * (vx - N3.x) + (N1.x - N3.x) * (vy - N3.y)) / ((N2.y - N3.y) * (N1.x - N3.x) + (N3.x - N2.x) * (N1.y - N3.y))
        w3 = 1 - w1 - w2
        ' The tolerance accepts points on an edge or within 1e-6 in weight outside it.
        If w1 >= -epslon And w2 >= -epslon And w3 >= -epslon Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Sub normal(ByRef nx, ByRef ny, ByRef nz)
        Dim uv As Double
        ' Cross product of N1→N2 and N1→N3; collinear corners give a zero length and NaN
        ' components.
        nx = (N2.y - N1.y) * (N3.z - N1.z) - (N3.y - N1.y) * (N2.z - N1.z)
        ny = (N2.z - N1.z) * (N3.x - N1.x) - (N3.z - N1.z) * (N2.x - N1.x)
        nz = (N2.x - N1.x) * (N3.y - N1.y) - (N3.x - N1.x) * (N2.y - N1.y)
        uv = Sqrt(nx ^ 2 + ny ^ 2 + nz ^ 2)
        nx = nx / uv
        ny = ny / uv
        ' Only nz is forced non-negative; nx and ny keep the sign set by the node order, so a raw
        ' normal pointing down does not come back fully flipped.
        nz = Math.Abs(nz / uv)
    End Sub
End Class
