' Geometric helpers and a four-node tetrahedral soil element for a 3D finite-element model.
' FEline3D stores two endpoints and tests points against the line or segment, or projects them
' onto it, using tolerance-scaled cross products. FEplane3D builds a normalized plane equation
' from three points and classifies points against it. FElinearTetrahedral3D takes four nodes and
' computes its centroid and signed volume when constructed. It writes load commands to the file
' already open as file number 1 and adds its one-point stresses into per-node result arrays.
Imports System.Math
Public Class FEline3D
    Private x1 As Double, y1 As Double, x2 As Double, y2 As Double
    Private z1 As Double, z2 As Double
    ''' <summary>
    ''' Each flag is set when both endpoints share that coordinate within Epsilon, so the line is
    ''' parallel to the plane of the other two axes.
    ''' </summary>
    Private eq0x As Boolean, eq0y As Boolean, eq0z As Boolean
    ''' <summary>
    ''' difx holds the larger of |dx| and |dy|, difz the larger of |dz| and |dy|, and dify the
    ''' larger of |dx| and |dz|; each scales the tolerance of the matching cross-product test in
    ''' isInLine.
    ''' </summary>
    Private difx As Double, dify As Double, difz As Double
    ''' <summary>
    ''' Absolute tolerance used by the membership and segment-parameter tests.
    ''' </summary>
    Private eps As Double = 0.00000001

    ' 3D line defined via 2 points
    Public Sub New(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double)
        ' Endpoints are copied into fields; the flags and spans below are computed once here so
        ' every later query reuses them.
        Me.x1 = x1
        Me.y1 = y1
        Me.z1 = z1
        Me.x2 = x2
        Me.y2 = y2
        Me.z2 = z2
        If Abs(x1 - x2) < Epsilon Then
            Me.eq0x = True
        End If
        If Abs(y1 - y2) < Epsilon Then
            Me.eq0y = True
        End If
        If Abs(z1 - z2) < Epsilon Then
            Me.eq0z = True
        End If
        Me.difx = Max(Abs(x2 - x1), Abs(y2 - y1))
        Me.difz = Max(Abs(z2 - z1), Abs(y2 - y1))
        Me.dify = Max(Abs(x2 - x1), Abs(z2 - z1))
    End Sub
    ' Query if a point belongs to a line 3Ds
    Public Function isInLine(ByRef xp As Double, ByRef yp As Double, ByRef zp As Double) As Boolean
        ' A flat axis first forces the point's coordinate to match; then, for each coordinate
        ' plane where both axes vary, the 2D cross product of (P - P1) with (P2 - P1) must be near
        ' zero. For (0,0,0)-(2,2,0), point (1,1,5) fails the z test, while (1,1,0) gives 1*2 - 1*2
        ' = 0 and is accepted.
        If Me.eq0x AndAlso Abs(xp - x1) > Me.eps Then
            Return False
        ElseIf Me.eq0y AndAlso Abs(yp - y1) > Me.eps Then
            Return False
        ElseIf Me.eq0z AndAlso Abs(zp - z1) > Me.eps Then
            Return False
        ElseIf Me.eq0x = False And Me.eq0y = False AndAlso Abs((xp - x1) * (y2 - y1) - (yp - y1) * (x2 - x1)) > Me.eps / difx Then
            Return False
        ElseIf Me.eq0x = False And Me.eq0z = False AndAlso Abs((xp - x1) * (z2 - z1) - (zp - z1) * (x2 - x1)) > Me.eps / dify Then
            Return False
        ElseIf Me.eq0z = False And Me.eq0y = False AndAlso Abs((zp - z1) * (y2 - y1) - (yp - y1) * (z2 - z1)) > Me.eps / difz Then
            Return False
        End If
        Return True
    End Function

    ' Query if a point belongs to a line segment 3d
    Public Function isInLineSegment(ByRef xp As Double, ByRef yp As Double, ByRef zp As Double) As Boolean
        ' The parameter t along the first non-flat axis must lie in [0,1], widened by eps. For
        ' (0,0,0)-(2,2,0), point (3,3,0) is on the line but gives t = 3/2 = 1.5, so it is
        ' rejected.
        If isInLine(xp, yp, zp) Then
            If Me.eq0x = False Then
                Dim tp As Double = (xp - x1) / (x2 - x1)
                If tp <= 1 + Me.eps And tp >= 0 - Me.eps Then
                    Return True
                Else : Return False
                End If
            ElseIf eq0y = False Then
                Dim tp As Double = (yp - y1) / (y2 - y1)
                If tp <= 1 + Me.eps And tp >= 0 - Me.eps Then
                    Return True
                Else : Return False
                End If
            ElseIf Me.eq0z = False Then
                Dim tp As Double = (zp - z1) / (z2 - z1)
                If tp <= 1 + Me.eps And tp >= 0 - Me.eps Then
                    Return True
                Else : Return False
                End If
            End If
        Else
            Return False
        End If
    End Function
    ' project a point into a 3D line
    Public Function ProjectPointToLine(ByRef xp As Double, ByRef yp As Double, ByRef zp As Double) As Double()
        Dim proj(2) As Double
        Dim vec(2) As Double
        Dim uu As Double = 0

        ' proj is the direction P2 - P1 and vec runs from P1 to the point; u =
        ' (vec·proj)/(proj·proj) is the foot's position along the line, unclamped. For
        ' (0,0,0)-(2,0,0) and point (1,5,0), u = 2/4 = 0.5, giving (1,0,0).
        proj = New Double() {(x2 - x1), (y2 - y1), (z2 - z1)}
        vec = New Double() {(xp - x1), (yp - y1), (zp - z1)}
        uu = VectorMath.dotproduct3D(proj, proj)
        Dim u As Double = VectorMath.dotproduct3D(vec, proj) / uu
        Return New Double() {x1 + u * proj(0), y1 + u * proj(1), z1 + u * proj(2)}
    End Function


End Class
Public Class FEplane3D

    'Declare Variables
    Public CoefficientA As Double, CoefficientB As Double, CoefficientC As Double, CoefficientD As Double
    ''' <summary>
    ''' Unit normal, filled only by the three-point constructor; the empty constructor leaves it and
    ''' the coefficients at zero.
    ''' </summary>
    Public norm(2) As Double
    Sub New()

    End Sub
    ' 3D plane added via 3 points
    Sub New(ByRef Ax As Double, ByRef Ay As Double, ByRef Az As Double, ByRef Bx As Double, ByRef By As Double, ByRef Bz As Double, ByRef Cx As Double, ByRef Cy As Double, ByRef Cz As Double)

        'Plane equation holds three unknown variables a, b and c in a three-dimensional
        'space. By providing three known points, a point P, Q and R, the variables can be solved.

        'Assigning the Rule Of Sarrus for determinants to a determinant defined with our 4x4 matrix,
        'provides us with an equation for the plane.
        'https://en.wikipedia.org/wiki/Rule_of_Sarrus
        'Population of coefficients and constant
        'Plane equation coefficients
        CoefficientA = (By - Ay) * (Cz - Az) - (Cy - Ay) * (Bz - Az)
        ' The coefficients are the components of (B - A) x (C - A), and D makes A satisfy the
        ' equation. For A=(0,0,1), B=(1,0,1), C=(0,1,1) they give 0, 0, 1 and D = -1, the plane z
        ' - 1 = 0.
        CoefficientB = (Bz - Az) * (Cx - Ax) - (Cz - Az) * (Bx - Ax)
        CoefficientC = (Bx - Ax) * (Cy - Ay) - (Cx - Ax) * (By - Ay)
        CoefficientD = -(CoefficientA * Ax + CoefficientB * Ay + CoefficientC * Az)

        'Normalizing Coefficients
        Dim MaxValue As Double = Max(Max(Abs(CoefficientA), Abs(CoefficientB)), Max(Abs(CoefficientC), Abs(CoefficientD)))
        ' Dividing by the largest magnitude makes the biggest coefficient ±1 without changing
        ' orientation, so planes built from different point triples become directly comparable in
        ' SamePlane and the fixed 1e-9 tolerances apply to a consistent scale.
        CoefficientA /= MaxValue
        CoefficientB /= MaxValue
        CoefficientC /= MaxValue
        CoefficientD /= MaxValue

        'Plane normal vector
        Dim nLen As Double = Sqrt(CoefficientA ^ 2 + CoefficientB ^ 2 + CoefficientC ^ 2)
        ' nLen is taken after scaling, so norm has unit length and points the same way as (A, B,
        ' C).
        norm(0) = CoefficientA / nLen
        norm(1) = CoefficientB / nLen
        norm(2) = CoefficientC / nLen

    End Sub

    'Checks if a point is inside of the plane plane
    Public Function IsInPlane(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Boolean
        ' The tolerance is applied to the normalized equation value, not to a geometric distance.
        If Abs(CoefficientA * x + CoefficientB * y + z * CoefficientC + CoefficientD) <= 0.000000001 Then
            Return True
        Else
            Return False
        End If
    End Function

    'Returns 0 if a point is on the plane, 1 if it is below and 2 if it is above.
    Public Function SideOfPlane(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Integer

        ' The sign follows the normal: side 2 is where (A, B, C) points, side 1 the opposite side;
        ' swapping two of the construction points swaps them.
        Dim temp As Double = CoefficientA * x + CoefficientB * y + z * CoefficientC + CoefficientD

        If Abs(temp) <= 0.000000001 Then
            Return 0
        ElseIf temp < 0 Then
            Return 1
        ElseIf temp > 0 Then
            Return 2
        End If


    End Function

    'Returns z for a given (x,y)
    Public Function getZ(ByRef x As Double, ByRef y As Double) As Double
        If Me.CoefficientC = 0 Then
            MsgBox("Z Cannot be solved as coefficient is zero", MsgBoxStyle.OkOnly)
        End If
        ' Solves A x + B y + C z + D = 0 for z; for the plane z - 1 = 0 this gives (1 - 0 - 0)/1 =
        ' 1 for any (x, y).
        Return (-CoefficientD - CoefficientA * x - CoefficientB * y) / CoefficientC
    End Function

    'Compares this plane to another
    'plane2 (the argument provided) is the one that is compared
    Public Function SamePlane(ByRef plane2 As FEplane3D) As Boolean

        Dim tollerance As Double = Epsilon
        ' The first test matches identical coefficients; the second matches negated ones, which
        ' arise when the same plane is built from points in reversed winding order.
        If Abs(Me.CoefficientA - plane2.CoefficientA) <= tollerance AndAlso
            Abs(Me.CoefficientB - plane2.CoefficientB) <= tollerance AndAlso
            Abs(Me.CoefficientC - plane2.CoefficientC) <= tollerance AndAlso
            Abs(Me.CoefficientD - plane2.CoefficientD) <= tollerance Then
            Return True
        ElseIf Abs(Me.CoefficientA + plane2.CoefficientA) <= tollerance AndAlso
            Abs(Me.CoefficientB + plane2.CoefficientB) <= tollerance AndAlso
            Abs(Me.CoefficientC + plane2.CoefficientC) <= tollerance AndAlso
            Abs(Me.CoefficientD + plane2.CoefficientD) <= tollerance Then
            Return True
        Else
            Return False
        End If
    End Function


End Class
''' <summary>
''' Linear four-node tetrahedron holding geometry, material reference, body weights and one stress
''' value per component.
''' </summary>
Public Class FElinearTetrahedral3D
    Public Node1 As FEnode3D
    Public Node2 As FEnode3D
    Public Node3 As FEnode3D
    Public Node4 As FEnode3D
    Public WeightX As Double
    Public WeightY As Double
    Public WeightZ As Double
    Public MaterialId As Integer
    Public ElementId As Integer
    Public CentroidX As Double
    Public CentroidY As Double
    Public CentroidZ As Double
    Public StiffnessX As Double
    Public StiffnessY As Double
    Public StiffnessZ As Double
    Public Volume As Double
    Public Active As Boolean()
    ''' <summary>
    ''' Each stress array has a single entry, index 0, holding the element's one constant stress
    ''' state.
    ''' </summary>
    Public StressXX As Double() = New Double(0) {}
    Public StressYY As Double() = New Double(0) {}
    Public StressZZ As Double() = New Double(0) {}
    Public StressXY As Double() = New Double(0) {}
    Public StressYZ As Double() = New Double(0) {}
    Public StressZX As Double() = New Double(0) {}


    ''' <summary>
    ''' Centroid is the plain average of the four node coordinates; volume is fixed here, so moving
    ''' nodes later leaves Volume stale.
    ''' </summary>
    Public Sub New(ByRef N1 As FEnode3D, ByRef N2 As FEnode3D, ByRef N3 As FEnode3D, ByRef N4 As FEnode3D)
        Me.Node1 = N1
        Me.Node2 = N2
        Me.Node3 = N3
        Me.Node4 = N4
        Me.CentroidX = (N1.x + N2.x + N3.x + N4.x) / 4
        Me.CentroidY = (N1.y + N2.y + N3.y + N4.y) / 4
        Me.CentroidZ = (N1.z + N2.z + N3.z + N4.z) / 4
        Me.Volume = ComputeVolume()
    End Sub
    ''' <summary>
    ''' Writes the self-weight command using the element id, node ids, material id and the three
    ''' weight components.
    ''' </summary>
    Sub recordOpensees()
        PrintLine(1, "eleLoad -ele " & ElementId & " -type -BrickSelfWeight -" & Node1.id & ", " & Node2.id & ", " & Node3.id & ", " & Node4.id & "  -linear -mat " & MaterialId & " -Wx " & WeightX & " -Wy " & WeightY & " -Wz " & WeightZ)
    End Sub
    Sub deleteOpensees()
        PrintLine(1, "remove eleLoad -ele " & ElementId)
    End Sub
    ''' <summary>
    ''' Splits V * WeightZ equally over the four nodes as vertical loads. For V = 1/6 and WeightZ =
    ''' -18 each node gets -0.75. The volume sign, and so the load sign, depends on node order.
    ''' </summary>
    Sub recordBodyloadOpensees()
        PrintLine(1, "load " & Node1.id & " 0 0 " & ComputeVolume() * WeightZ / 4)
        PrintLine(1, "load " & Node2.id & " 0 0 " & ComputeVolume() * WeightZ / 4)
        PrintLine(1, "load " & Node3.id & " 0 0 " & ComputeVolume() * WeightZ / 4)
        PrintLine(1, "load " & Node4.id & " 0 0 " & ComputeVolume() * WeightZ / 4)
    End Sub
    ''' <summary>
    ''' Rows are [1, x, y, z] per node, and the determinant over 6 is the signed volume. For nodes
    ''' (0,0,0), (1,0,0), (0,1,0), (0,0,1) the matrix is lower triangular with unit diagonal, so the
    ''' volume is 1/6; swapping two nodes negates it.
    ''' </summary>
    Function ComputeVolume()
        Dim A(3, 3) As Double
        A(0, 0) = 1
        A(0, 1) = Node1.x
        A(0, 2) = Node1.y
        A(0, 3) = Node1.z

        A(1, 0) = 1
        A(1, 1) = Node2.x
        A(1, 2) = Node2.y
        A(1, 3) = Node2.z

        A(2, 0) = 1
        A(2, 1) = Node3.x
        A(2, 2) = Node3.y
        A(2, 3) = Node3.z

        A(3, 0) = 1
        A(3, 1) = Node4.x
        A(3, 2) = Node4.y
        A(3, 3) = Node4.z
        Return Determinant4(A) / 6
    End Function
    Function Determinant4(ByRef A(,) As Double)
        Dim a11 As Double = A(0, 0)
        Dim a22 As Double = A(1, 1)
        Dim a33 As Double = A(2, 2)

        Dim a12 As Double = A(0, 1)
        Dim a21 As Double = A(1, 0)

        Dim a23, a32 As Double
        Dim a13 As Double = A(0, 2)
        Dim a31 As Double = A(2, 0)

        a23 = A(1, 2)
        a32 = A(2, 1)

        Dim a41, a42, a43, a14, a24, a34 As Double
        Dim a44 As Double = A(3, 3)

        a41 = A(3, 0)
        a42 = A(3, 1)
        a43 = A(3, 2)

        a14 = A(0, 3)
        a24 = A(1, 3)
        a34 = A(2, 3)

        ' Cofactor expansion written as twelve pair products times 2x2 minors; for the
        ' unit-triangular example only a11*a22*(a33*a44 - a43*a34) = 1 is non-zero.
        Return a31 * a12 * (a23 * a44 - a43 * a24) - a33 * a12 * (a21 * a44 - a41 * a24) + a34 * a12 * (a21 * a43 - a41 * a23) + a11 * a22 * (a33 * a44 - a43 * a34) + -(a31 * a22 * (a13 * a44 - a43 * a14)) + a41 * a22 * (a13 * a34 - a33 * a14) + -(a11 * a32 * (a23 * a44 - a43 * a24)) + a13 * a32 * (a21 * a44 - a41 * a24) + -(a14 * a32 * (a21 * a43 - a41 * a23)) + a11 * a42 * (a23 * a34 - a33 * a24) + -(a21 * a42 * (a13 * a34 - a33 * a14)) + a31 * a42 * (a13 * a24 - a23 * a14)


        '        determinant of a 4th order matrix

    End Function
    Function Determinant3(ByRef A(,) As Double)
        Dim a11 As Double = A(0, 0)
        Dim a22 As Double = A(1, 1)
        Dim a33 As Double = A(2, 2)

        Dim a12 As Double = A(0, 1)
        Dim a21 As Double = A(1, 0)

        Dim a23, a32 As Double
        Dim a13 As Double = A(0, 2)
        Dim a31 As Double = A(2, 0)

        a23 = A(1, 2)
        a32 = A(2, 1)

        ' Expansion along the second column: -a12*M12 + a22*M22 - a32*M32.
        Return -(a12 * (a21 * a33 - a31 * a23)) - a32 * (a11 * a23 - a21 * a13) + a22 * (a11 * a33 - a31 * a13)

    End Function
    ''' <summary>
    ''' Node ids are 1-based, so each is shifted by one to index the result arrays. Every call adds
    ''' this element's stresses to all four of its nodes and bumps their visit counts, so calling it
    ''' twice for one element double-counts.
    ''' </summary>
    Friend Sub UpdateStresses(ByRef sResults3D As soilMediumResults3D, ByRef visited() As Integer)
        'Averaging Nodal stresses between adjacent elements
        'nodal Stress that will be used in plotting

        sResults3D.sxx(Me.Node1.id - 1) += StressXX(0)
        sResults3D.sxx(Me.Node2.id - 1) += StressXX(0)
        sResults3D.sxx(Me.Node3.id - 1) += StressXX(0)
        sResults3D.sxx(Me.Node4.id - 1) += StressXX(0)

        sResults3D.syy(Me.Node1.id - 1) += StressYY(0)
        sResults3D.syy(Me.Node2.id - 1) += StressYY(0)
        sResults3D.syy(Me.Node3.id - 1) += StressYY(0)
        sResults3D.syy(Me.Node4.id - 1) += StressYY(0)

        sResults3D.szz(Me.Node1.id - 1) += StressZZ(0)
        sResults3D.szz(Me.Node2.id - 1) += StressZZ(0)
        sResults3D.szz(Me.Node3.id - 1) += StressZZ(0)
        sResults3D.szz(Me.Node4.id - 1) += StressZZ(0)

        'Shear results
        sResults3D.txy(Me.Node1.id - 1) += StressXY(0)
        sResults3D.txy(Me.Node2.id - 1) += StressXY(0)
        sResults3D.txy(Me.Node3.id - 1) += StressXY(0)
        sResults3D.txy(Me.Node4.id - 1) += StressXY(0)

        ' txz receives the ZX component, and tyz below receives YZ.
        sResults3D.txz(Me.Node1.id - 1) += StressZX(0)
        sResults3D.txz(Me.Node2.id - 1) += StressZX(0)
        sResults3D.txz(Me.Node3.id - 1) += StressZX(0)
        sResults3D.txz(Me.Node4.id - 1) += StressZX(0)

        sResults3D.tyz(Me.Node1.id - 1) += StressYZ(0)
        sResults3D.tyz(Me.Node2.id - 1) += StressYZ(0)
        sResults3D.tyz(Me.Node3.id - 1) += StressYZ(0)
        sResults3D.tyz(Me.Node4.id - 1) += StressYZ(0)

        'visited nodes
        visited(Me.Node1.id - 1) += 1
        ' visited counts how many elements contributed to each node, the divisor for turning these
        ' sums into averages.
        visited(Me.Node2.id - 1) += 1
        visited(Me.Node3.id - 1) += 1
        visited(Me.Node4.id - 1) += 1
    End Sub

End Class
