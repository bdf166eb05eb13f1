''' <summary>
''' Converts a pressure acting on a surface element into equivalent nodal force entries in Feq. The
''' base class has zero pressure and leaves Feq untouched. The subclasses override both methods: one
''' spreads a constant value evenly, and the other samples a plane-defined pressure at three points
''' and weights it by shape functions.
''' </summary>
Public Class FEpressureField3D
    Public Sub New()

    End Sub


    Public Overridable Function getP(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Double
        Return 0.0
    End Function

    Public Overridable Sub getEquivalentNodalForce(ByRef p1 As FEnode3D, ByRef p2 As FEnode3D, ByRef p3 As FEnode3D, ByRef p4 As FEnode3D, ByRef p5 As FEnode3D, ByRef p6 As FEnode3D, ByRef Feq() As Double, ByRef area As Double)


    End Sub

End Class
Public Class FEpressureField3D_Constant
    Inherits FEpressureField3D
    Private Po As Double
    Public Sub New(ByRef Po As Double)
        Me.Po = Po
    End Sub


    Public Overrides Function getP(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Double
        Return Po
    End Function

    ''' <summary>
    ''' The total force Po*area is split into sixths, and each of Feq(3) to Feq(5) gets one sixth.
    ''' For Po = 12 and area = 2, each entry is 4.
    ''' </summary>
    Public Overrides Sub getEquivalentNodalForce(ByRef p1 As FEnode3D, ByRef p2 As FEnode3D, ByRef p3 As FEnode3D, ByRef p4 As FEnode3D, ByRef p5 As FEnode3D, ByRef p6 As FEnode3D, ByRef Feq() As Double, ByRef area As Double)
        Feq(3) = Po * area / 6.0
        Feq(4) = Po * area / 6.0
        Feq(5) = Po * area / 6.0
    End Sub
End Class

Public Class FEpressureField3D_linear
    Inherits FEpressureField3D
    Dim a, b, c, d As Double
    Dim N1(), N2(), N3() As Double
    Dim N4(), N5(), N6() As Double
    Dim ta(), tb(), tc() As Double


    ''' <summary>
    ''' Pressure varies as the plane a*x + b*y + c*z + d. For example, a = 1, d = 2 and other
    ''' coefficients zero gives 5 at x = 3.
    ''' </summary>
    Public Overrides Function getP(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Double
        Return a * x + b * y + c * z + d
    End Function

    Public Overrides Sub getEquivalentNodalForce(ByRef p1 As FEnode3D, ByRef p2 As FEnode3D, ByRef p3 As FEnode3D, ByRef p4 As FEnode3D, ByRef p5 As FEnode3D, ByRef p6 As FEnode3D, ByRef Feq() As Double, ByRef area As Double)

        ' Index i of N1..N6 holds the six shape values at sample point i, so each sum interpolates
        ' the node coordinates to that sample.
        Dim xi(2), yi(2), zi(2) As Double
        For i = 0 To 2
            xi(i) = N1(i) * p1.x + N2(i) * p2.x + N3(i) * p3.x + N4(i) * p4.x + N5(i) * p5.x + N6(i) * p6.x
            yi(i) = N1(i) * p1.y + N2(i) * p2.y + N3(i) * p3.y + N4(i) * p4.y + N5(i) * p5.y + N6(i) * p6.y
            zi(i) = N1(i) * p1.z + N2(i) * p2.z + N3(i) * p3.z + N4(i) * p4.z + N5(i) * p5.z + N6(i) * p6.z
        Next

        Dim pp1 = getP(xi(0), yi(0), zi(0))
        Dim pp2 = getP(xi(1), yi(1), zi(1))
        Dim pp3 = getP(xi(2), yi(2), zi(2))


        ' Each entry weights the three sampled pressures by that node's shape value, then
        ' multiplies by 2/6, a third per sample.
        Feq(0) = (pp1 * N1(0) + pp2 * N1(1) + pp3 * N1(2)) * 2 / 6.0
        Feq(1) = (pp1 * N2(0) + pp2 * N2(1) + pp3 * N2(2)) * 2 / 6.0
        Feq(2) = (pp1 * N3(0) + pp2 * N3(1) + pp3 * N3(2)) * 2 / 6.0

        Feq(3) = (pp1 * N4(0) + pp2 * N4(1) + pp3 * N4(2)) * 2 / 6.0
        Feq(4) = (pp1 * N5(0) + pp2 * N5(1) + pp3 * N5(2)) * 2 / 6.0
        Feq(5) = (pp1 * N6(0) + pp2 * N6(1) + pp3 * N6(2)) * 2 / 6.0

    End Sub

End Class
