' Models one 2D frame member with three degrees of freedom per node (axial, transverse, rotation).
' Its local stiffness has no rotational stiffness at the start node, so the member carries no
' moment at that end. Call inputProperties first, because it sets the length and angle every other
' method uses. GlobalKbeam and GlobalForce add the member's stiffness and equivalent nodal loads
' into caller-owned global arrays; GlobalForce also stores the fixed-end forces in Po. After the
' global solve, updateElements reads back nodal displacements and forms end forces, which
' GetInternalForces and GetU use to evaluate shear, moment and deflection along the span.
Imports System.Math

Public Class Beam2DRi
    Public type As Integer = 1 'ユニーク
    Public StartNode As Integer 'ノードi
    Public EndNode As Integer 'ノードj
    ''' <summary>
    ''' Stored as the given value minus one, so the default 0 becomes -1; record writes it back plus
    ''' one.
    ''' </summary>
    Public nifem As Integer 'femノードi　RenveVoLinkに格納する番号

    Private E As Single 'ヤング係数
    Private A As Single '断面積
    Private Iy As Single '断面二次モーメント(y軸まわり)
    Private L As Single '長さ
    Private theta As Single
    Private lsPointLoad As New List(Of FemPointLoad)
    Private lsDistributedLoad As New List(Of FemDistributedLoad)

    ''' <summary>
    ''' All arrays are 1-based and row or column 0 is unused. U holds the two nodes' global
    ''' displacements, Rd the end forces from deformation, Po the fixed-end forces from member
    ''' loads, P their combination, and D the four bending values fed to GetU.
    ''' </summary>
    Private U(6, 1), Rd(6, 1), Po(6, 1), P(6, 1), D(4, 1) As Single

    Public Function getL()
        Return L
    End Function
    ''' <summary>
    ''' ni and nj are 1-based on input and stored 0-based; nodes is indexed with the 0-based values.
    ''' </summary>
    Public Sub inputProperties(ByRef nodes, ni, nj, E, I, A, Optional nifem = 0)
        Me.StartNode = ni - 1
        Me.EndNode = nj - 1
        Me.E = E
        Me.A = A
        Iy = I
        Me.nifem = nifem - 1

        L = Sqrt((nodes(Me.EndNode).X - nodes(Me.StartNode).X) ^ 2 + (nodes(Me.EndNode).Y - nodes(Me.StartNode).Y) ^ 2)
        ' Atan of the slope gives an angle between -π/2 and π/2 only.
        theta = Atan((nodes(Me.EndNode).Y - nodes(Me.StartNode).Y) / (nodes(Me.EndNode).X - nodes(Me.StartNode).X))
    End Sub

    Public Sub inputPointLoad(x, P)
        Dim p3 As New FemPointLoad
        p3.X = x
        p3.P = P
        lsPointLoad.Add(p3)
    End Sub
    Public Sub inputDistributedLoad(x1, x2, w1, w2)
        Dim p2 As New FemDistributedLoad
        p2.x1 = x1
        p2.x2 = x2
        p2.w1 = w1
        p2.w2 = w2
        lsDistributedLoad.Add(p2)
    End Sub
    Public Sub clearLoads()
        lsPointLoad.Clear()
        lsDistributedLoad.Clear()
    End Sub
    Public Sub AddStiffnessToGlobalMatrix(ByRef GlobalK)
        GlobalKbeam(GlobalK)
    End Sub
    Public Sub AddLoadToGlobalLoadMatrix(ByRef GlobalF)
        GlobalForce(GlobalF)
    End Sub
    ''' <summary>
    ''' Needs GlobalForce or recordLoads to have run first, so that Po already holds the fixed-end
    ''' forces; GetU also depends on the D set here.
    ''' </summary>
    Public Sub updateElements(ByRef Ug(,) As Single)
        U(1, 1) = Ug(3 * StartNode + 1, 1)
        U(2, 1) = Ug(3 * StartNode + 2, 1)
        U(3, 1) = Ug(3 * StartNode + 3, 1)
        U(4, 1) = Ug(3 * EndNode + 1, 1)
        U(5, 1) = Ug(3 * EndNode + 2, 1)
        U(6, 1) = Ug(3 * EndNode + 3, 1)
        D(1, 1) = U(2, 1)
        D(2, 1) = -U(3, 1)
        D(3, 1) = U(5, 1)
        D(4, 1) = -U(6, 1)
        ' Global displacements are rotated to local axes by getLocalT, then multiplied by the
        ' local stiffness. Row 3 of that stiffness is zero, so Rd(3,1) is always zero.
        Rd = MatrixOperations.multiplyMatrix(getLocalK, MatrixOperations.multiplyMatrix(getLocalT, U))
        P(1, 1) = Po(1, 1) + Rd(1, 1)
        P(2, 1) = Po(2, 1) + Rd(2, 1)
        P(3, 1) = Po(3, 1) + Rd(3, 1)
        P(4, 1) = Po(4, 1) + Rd(4, 1)
        ' The end-node shear and moment are subtracted rather than added, which flips their sign
        ' relative to the start-node terms.
        P(5, 1) = Po(5, 1) - Rd(5, 1)
        P(6, 1) = Po(6, 1) - Rd(6, 1)

    End Sub

    ''' <summary>
    ''' Writes the member line with 1-based indices followed by E, A and Iy.
    ''' </summary>
    Public Sub record(ByRef outputfile)
        outputfile.writeLine("BeamElement2D, " & nifem + 1 & ", " & Me.EndNode + 1 & ", " & Me.E & ", " & Me.A & ", " & Me.Iy)
    End Sub
    ''' <summary>
    ''' Repeats GlobalForce's load summation but writes the two nodal load vectors to the file
    ''' instead of adding them to a global array.
    ''' </summary>
    Public Sub recordLoads(ByRef outputfile)
        Dim ReactionVg(6, 1) As Single
        Dim ReactionV(6, 1) As Single
        For i = 1 To lsPointLoad.Count
            Dim lf As Single(,) = GetEquivNodalForcesPoint(lsPointLoad(i - 1).X, lsPointLoad(i - 1).P)
            ReactionV(2, 1) -= lf(2, 1)
            ReactionV(3, 1) -= lf(3, 1)
            ReactionV(5, 1) -= lf(5, 1)
            ReactionV(6, 1) -= lf(6, 1)
        Next
        For i = 1 To lsDistributedLoad.Count
            If (Not lsDistributedLoad(i - 1).x1 = lsDistributedLoad(i - 1).x2) Then
                Dim lf As Single(,) = GetEquivNodalForcesDist(L, lsDistributedLoad(i - 1).x1, lsDistributedLoad(i - 1).x2, lsDistributedLoad(i - 1).w1, lsDistributedLoad(i - 1).w2)
                ReactionV(2, 1) -= lf(2, 1)
                ReactionV(3, 1) -= lf(3, 1)
                ReactionV(5, 1) -= lf(5, 1)
                ReactionV(6, 1) -= lf(6, 1)
            End If
        Next
        ' Po is overwritten rather than accumulated, so repeated calls leave the same values. Its
        ' axial entries 1 and 4 are never set and stay zero.
        Po(2, 1) = -ReactionV(2, 1)
        Po(3, 1) = -ReactionV(3, 1)
        Po(5, 1) = ReactionV(5, 1)
        Po(6, 1) = ReactionV(6, 1)

        If (Not theta = 0) Then
            ReactionVg = MatrixOperations.multiplyMatrix(MatrixOperations.TransposeMatrix(getLocalT), ReactionV)
        Else
            ReactionVg = ReactionV
        End If

        outputfile.writeLine("Node, " & nifem + 1 & ", " & ReactionVg(1, 1) & ", " & ReactionVg(2, 1) & ", " & ReactionVg(3, 1))
        outputfile.writeLine("Node, " & Me.EndNode + 1 & ", " & ReactionVg(4, 1) & ", " & ReactionVg(5, 1) & ", " & ReactionVg(6, 1))
    End Sub
    ''' <summary>
    ''' x is measured from the start node. Shear and moment start from the end forces at node i,
    ''' then each load to the left of x is added with its lever arm to x.
    ''' </summary>
    Public Function GetInternalForces(ByVal x)
        Dim nqm(3, 1) As Single
        '軸力
        nqm(1, 1) = P(1, 1)
        nqm(2, 1) = P(2, 1)
        ' P(3,1) is always zero, since both Rd(3,1) and Po(3,1) are zero, so the moment starts at
        ' zero at node i.
        nqm(3, 1) = P(3, 1) + P(2, 1) * x
        For i = 1 To lsPointLoad.Count
            Dim x1 As Single = lsPointLoad(i - 1).X
            ' The comparison is strict, so a point load sitting exactly at x is excluded and the
            ' value is the one just before the jump.
            If (x > x1) Then
                nqm(2, 1) = nqm(2, 1) + lsPointLoad(i - 1).P
                nqm(3, 1) = nqm(3, 1) + lsPointLoad(i - 1).P * (x - x1)
            End If
        Next
        For i = 1 To lsDistributedLoad.Count
            If (Not lsDistributedLoad(i - 1).x1 = lsDistributedLoad(i - 1).x2) Then
                Dim x1 As Single = lsDistributedLoad(i - 1).x1
                Dim x2 As Single = lsDistributedLoad(i - 1).x2
                Dim w1 As Single = lsDistributedLoad(i - 1).w1
                Dim w2 As Single = lsDistributedLoad(i - 1).w2
                If (x < x1) Then
                    nqm(2, 1) = nqm(2, 1)
                    nqm(3, 1) = nqm(3, 1)
                ElseIf ((x >= x1) And (x <= x2)) Then
                    Dim w As Single = w1 + (w2 - w1) * (x - x1) / (x2 - x1)
                    nqm(2, 1) = nqm(2, 1) + w1 * (x - x1) + (w - w1) * (x - x1) / 2
                    nqm(3, 1) = nqm(3, 1) + w1 * (x - x1) * (x - x1) / 2 + (w - w1) * (x - x1) / 2 * (x - x1) / 3
                ElseIf (x > x2) Then
                    nqm(2, 1) = nqm(2, 1) + w1 * (x2 - x1) + (w2 - w1) * (x2 - x1) / 2
                    nqm(3, 1) = nqm(3, 1) + w1 * (x2 - x1) * ((x2 - x1) / 2 + (x - x2)) + (w2 - w1) * (x2 - x1) / 2 * ((x2 - x1) / 3 + (x - x2))
                End If
            End If
        Next
        Return nqm
    End Function
    Public Function GetInternalForcesInclusive(ByVal x)
        Dim nqm(3, 1) As Single
        '軸力
        nqm(1, 1) = P(1, 1)
        nqm(2, 1) = P(2, 1)
        nqm(3, 1) = P(3, 1) + P(2, 1) * x
        For i = 1 To lsPointLoad.Count
            Dim x1 As Single = lsPointLoad(i - 1).X
            ' Same as GetInternalForces except that a point load at x, or just past it by rounding
            ' within the 1.0000001 factor, is included, giving the value after the jump.
            If (1.0000001 * x >= x1) Then
                nqm(2, 1) = nqm(2, 1) + lsPointLoad(i - 1).P
                nqm(3, 1) = nqm(3, 1) + lsPointLoad(i - 1).P * (x - x1)
            End If
        Next
        For i = 1 To lsDistributedLoad.Count
            If (Not lsDistributedLoad(i - 1).x1 = lsDistributedLoad(i - 1).x2) Then
                Dim x1 As Single = lsDistributedLoad(i - 1).x1
                Dim x2 As Single = lsDistributedLoad(i - 1).x2
                Dim w1 As Single = lsDistributedLoad(i - 1).w1
                Dim w2 As Single = lsDistributedLoad(i - 1).w2
                If (x < x1) Then
                    nqm(2, 1) = nqm(2, 1)
                    nqm(3, 1) = nqm(3, 1)
                ElseIf ((x >= x1) And (x <= x2)) Then
                    Dim w As Single = w1 + (w2 - w1) * (x - x1) / (x2 - x1)
                    nqm(2, 1) = nqm(2, 1) + w1 * (x - x1) + (w - w1) * (x - x1) / 2
                    nqm(3, 1) = nqm(3, 1) + w1 * (x - x1) * (x - x1) / 2 + (w - w1) * (x - x1) / 2 * (x - x1) / 3
                ElseIf (x > x2) Then
                    nqm(2, 1) = nqm(2, 1) + w1 * (x2 - x1) + (w2 - w1) * (x2 - x1) / 2
                    nqm(3, 1) = nqm(3, 1) + w1 * (x2 - x1) * ((x2 - x1) / 2 + (x - x2)) + (w2 - w1) * (x2 - x1) / 2 * ((x2 - x1) / 3 + (x - x2))
                End If
            End If
        Next
        Return nqm
    End Function


    ''' <summary>
    ''' Uses cubic Hermite shape functions on D. At x=0 only the first term is 1, and at x=L only
    ''' the third, so the result equals the nodal transverse values there.
    ''' </summary>
    Public Function GetU(ByVal x)
        Dim Nm(1, 4) As Single
        Nm(1, 1) = (2 * x ^ 3 - 3 * x ^ 2 * L + L ^ 3) / L ^ 3
        Nm(1, 2) = (x ^ 3 * L - 2 * x ^ 2 * L ^ 2 + x * L ^ 3) / L ^ 3
        Nm(1, 3) = (-2 * x ^ 3 + 3 * x ^ 2 * L) / L ^ 3
        Nm(1, 4) = (x ^ 3 * L - x ^ 2 * L ^ 2) / L ^ 3
        Return MatrixOperations.multiplyMatrix(Nm, D)(1, 1)
    End Function
    ''' <summary>
    ''' GlobalK must be zeroed by the caller, because terms are added with +=. The transform T^T·k·T
    ''' is skipped when theta is zero, since T is then the identity.
    ''' </summary>
    Public Sub GlobalKbeam(ByRef GlobalK)
        Dim kp As Single(,) = getLocalK()
        Dim k(6, 6) As Single
        Dim ig, jg As Integer
        If (Not theta = 0) Then
            Dim t As Single(,) = getLocalT()
            k = MatrixOperations.multiplyMatrix(MatrixOperations.multiplyMatrix(MatrixOperations.TransposeMatrix(t), kp), t)
        Else
            k = kp
        End If
        For ii = 1 To 6
            For jj = 1 To 6
                ' The local index is mapped to 3·node plus 1..3. For example, StartNode=2 and
                ' EndNode=5 fill rows 7..9 and 16..18.
                If (ii <= 3) Then ig = StartNode * 3 + ii Else ig = EndNode * 3 + ii - 3
                If (jj <= 3) Then jg = StartNode * 3 + jj Else jg = EndNode * 3 + jj - 3
                GlobalK(ig, jg) += k(ii, jj)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Sums the negated equivalent nodal forces of all point and distributed loads, stores the
    ''' fixed-end forces in Po, rotates the sum to global axes and adds it to GlobalF. GlobalF
    ''' accumulates, so calling this twice adds the loads twice.
    ''' </summary>
    Public Sub GlobalForce(ByRef GlobalF)
        Dim ReactionVg(6, 1) As Single
        Dim ReactionV(6, 1) As Single
        Dim ig As Integer
        For i = 1 To lsPointLoad.Count
            Dim lf As Single(,) = GetEquivNodalForcesPoint(lsPointLoad(i - 1).X, lsPointLoad(i - 1).P)
            ReactionV(2, 1) -= lf(2, 1)
            ReactionV(3, 1) -= lf(3, 1)
            ReactionV(5, 1) -= lf(5, 1)
            ReactionV(6, 1) -= lf(6, 1)
        Next
        For i = 1 To lsDistributedLoad.Count
            ' Zero-length distributed loads are skipped; GetEquivNodalForcesDist divides by x2-x1.
            If (Not lsDistributedLoad(i - 1).x1 = lsDistributedLoad(i - 1).x2) Then
                Dim lf As Single(,) = GetEquivNodalForcesDist(L, lsDistributedLoad(i - 1).x1, lsDistributedLoad(i - 1).x2, lsDistributedLoad(i - 1).w1, lsDistributedLoad(i - 1).w2)
                ReactionV(2, 1) -= lf(2, 1)
                ReactionV(3, 1) -= lf(3, 1)
                ReactionV(5, 1) -= lf(5, 1)
                ReactionV(6, 1) -= lf(6, 1)
            End If
        Next
        Po(2, 1) = -ReactionV(2, 1)
        Po(3, 1) = -ReactionV(3, 1)
        Po(5, 1) = ReactionV(5, 1)
        Po(6, 1) = ReactionV(6, 1)
        If (Not theta = 0) Then
            ReactionVg = MatrixOperations.multiplyMatrix(MatrixOperations.TransposeMatrix(getLocalT), ReactionV)
        Else
            ReactionVg = ReactionV
        End If
        For ii = 1 To 6
            If (ii <= 3) Then ig = StartNode * 3 + ii Else ig = EndNode * 3 + ii - 3
            GlobalF(ig, 1) += ReactionVg(ii, 1)
        Next
    End Sub
    ''' <summary>
    ''' The rotation at node i has a zero row and column, and the bending terms use 3EI factors
    ''' instead of 12EI and 6EI, so the member carries no moment at its start end.
    ''' </summary>
    Public Function getLocalK()
        Dim k(6, 6) As Single
        k(1, 1) = E * A / L
        k(2, 2) = 3 * E * Iy / (L ^ 3)
        k(3, 3) = 0
        k(4, 4) = E * A / L
        k(5, 5) = 3 * E * Iy / (L ^ 3)
        k(6, 6) = 3 * E * Iy / L
        k(1, 4) = -E * A / L
        k(4, 1) = k(1, 4)
        k(2, 5) = -3 * E * Iy / (L ^ 3)
        k(5, 2) = k(2, 5)
        k(2, 6) = -3 * E * Iy / (L ^ 2)
        k(6, 2) = k(2, 6)
        k(5, 6) = 3 * E * Iy / (L ^ 2)
        k(6, 5) = k(5, 6)
        Return k
    End Function

    ''' <summary>
    ''' Maps global to local for both nodes with the same 2×2 rotation; rotations pass through
    ''' unchanged.
    ''' </summary>
    Public Function getLocalT()
        Dim t(6, 6) As Single
        t(1, 1) = Cos(theta)
        t(2, 2) = Cos(theta)
        t(1, 2) = Sin(theta)
        t(2, 1) = -Sin(theta)
        t(3, 3) = 1
        t(4, 4) = t(1, 1)
        t(5, 5) = t(2, 2)
        t(4, 5) = t(1, 2)
        t(5, 4) = t(2, 1)
        t(6, 6) = 1
        Return t
    End Function
    ''' <summary>
    ''' Linear load w1..w2 over x1..x2 measured from node i. Entry 3 is never set and stays zero.
    ''' </summary>
    Public Function GetEquivNodalForcesDist(ByVal l, ByRef x1, ByRef x2, ByRef w1, ByRef w2)
        Dim LF(6, 1) As Single
        Dim a As Single = x1
        Dim dx As Single = x2 - x1
        Dim x, R1 As Single
        ' R1 and R2 are the simply supported reactions, signed opposite to the load, from load
        ' resultants and moments about node i.
        Dim R2 As Single = -(w1 * dx * (dx / 2 + a) + (w2 - w1) * dx / 2 * (2 * dx / 3 + a)) / l
        R1 = -(w1 + (w2 - w1) / 2) * dx - R2
        Dim sum0 As Single = 0
        x = a
        ' Integrates along the span in three pieces, [0,a], [a,a+dx] and [a+dx,l], each as the
        ' antiderivative at its upper bound minus the lower. The first piece integrates R1·x²/l.
        Dim sum1 As Single = sum0 + R1 * x ^ 3 / (3 * l)
        x = 0
        Dim sum2 As Single = sum1 - R1 * x ^ 3 / (3 * l)
        x = a + dx
        Dim sum3 As Single = sum2 + x ^ 2 * ((w1 - w2) * (10 * a ^ 3 - 20 * a ^ 2 * x + 15 * a * x ^ 2 - 4 * x ^ 3) + 5 * dx * (6 * a ^ 2 * w1 - 8 * a * w1 * x + x * (8 * R1 + 3 * w1 * x))) / (120 * dx * l)
        x = a
        Dim sum4 As Single = sum3 - x ^ 2 * ((w1 - w2) * (10 * a ^ 3 - 20 * a ^ 2 * x + 15 * a * x ^ 2 - 4 * x ^ 3) + 5 * dx * (6 * a ^ 2 * w1 - 8 * a * w1 * x + x * (8 * R1 + 3 * w1 * x))) / (120 * dx * l)
        x = l
        Dim sum5 As Single = sum4 + (-(dx * (3 * a * (w1 + w2) + dx * (w1 + 2 * w2)) * x ^ 2) / 2 + (2 * R1 + dx * (w1 + w2)) * x ^ 3) / (6 * l)
        x = a + dx
        Dim sum6 As Single = sum5 - (-(dx * (3 * a * (w1 + w2) + dx * (w1 + 2 * w2)) * x ^ 2) / 2 + (2 * R1 + dx * (w1 + w2)) * x ^ 3) / (6 * l)
        Dim lDiv3 As Single = l / 3
        ' Worked case: uniform w over the full span (a=0, dx=l) gives R1=R2=-wl/2, sum6=-wl³/24
        ' and Mj=-wl²/8. So LF(2)=-3wl/8, LF(5)=-5wl/8 and LF(6)=-wl²/8.
        Dim Mj As Single = sum6 / lDiv3
        LF(2, 1) += R1 - Mj / l
        LF(5, 1) += R2 + Mj / l
        LF(6, 1) += Mj
        Return LF
    End Function
    ''' <summary>
    ''' X is measured from node i and b is the distance to node j. Only entries 2, 5 and 6 are
    ''' filled.
    ''' </summary>
    Public Function GetEquivNodalForcesPoint(ByVal X, ByVal P)
        Dim a As Single = X
        Dim b As Single = L - a
        Dim Lf(6, 1) As Single
        ' At X=0 (b=L) this gives Lf(2)=-P and zero for the others; at X=L (b=0) it gives
        ' Lf(5)=-P.
        Lf(2, 1) = -1 * P * b / L / 2 * (3 - b ^ 2 / L ^ 2)
        Lf(5, 1) = -1 * P / 2 * (2 - 3 * b / L + b ^ 3 / L ^ 3)
        Lf(6, 1) = P * b / 2 * (1 - b ^ 2 / L ^ 2)
        Return Lf
    End Function

End Class
