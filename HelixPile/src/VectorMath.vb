''' <summary>
''' Small linear-algebra helpers on plain Double arrays: 2x2 and 3x3 determinants, a direct 3x3
''' solve, cross and dot products, and normalization. solve3x3 builds on det3x3, and norm3D builds
''' on dotproduct3D.
''' </summary>
Friend Module VectorMath
    ''' <summary>
    ''' No return type is declared, so det2 and det3x3 return Object; callers convert the result, as
    ''' solve3x3 does into a Double.
    ''' </summary>
    Function det2(ByRef a(,) As Double)
        Return a(0, 0) * a(1, 1) - a(0, 1) * a(1, 0)
    End Function
    Function det3x3(ByRef a(,) As Double)
        ' Cofactor expansion along the first row; the identity matrix gives 1.
        Return a(0, 0) * (a(1, 1) * a(2, 2) - a(1, 2) * a(2, 1)) - a(0, 1) * (a(1, 0) * a(2, 2) - a(1, 2) * a(2, 0)) + a(0, 2) * (a(1, 0) * a(2, 1) - a(1, 1) * a(2, 0))
    End Function
    Function solve3x3(ByRef a(,) As Double, ByRef b() As Double) As Double()
        Dim det As Double = det3x3(a)
        Dim r(2) As Double
        ' Each component is a row of the adjugate times b, divided by the determinant. A singular
        ' matrix gives det 0 and infinite or NaN results.
        r(0) = (a(1, 1) * a(2, 2) - a(1, 2) * a(2, 1)) * b(0) / det - (a(0, 1) * a(2, 2) - a(0, 2) * a(2, 1)) * b(1) / det + (a(0, 1) * a(1, 2) - a(1, 1) * a(0, 2)) * b(2) / det
        r(1) = -(a(1, 0) * a(2, 2) - a(2, 0) * a(1, 2)) * b(0) / det + (a(0, 0) * a(2, 2) - a(0, 2) * a(2, 0)) * b(1) / det - (a(0, 0) * a(1, 2) - a(0, 2) * a(1, 0)) * b(2) / det
        r(2) = (a(1, 0) * a(2, 1) - a(2, 0) * a(1, 1)) * b(0) / det - (a(0, 0) * a(2, 1) - a(2, 0) * a(0, 1)) * b(1) / det + (a(0, 0) * a(1, 1) - a(1, 0) * a(0, 1)) * b(2) / det
        Return r
    End Function
    Function crossproduct3D(ByRef a() As Double, ByRef b() As Double) As Double()
        Dim r(2) As Double
        r(0) = a(1) * b(2) - a(2) * b(1)
        ' Equal to a(2)*b(0) - a(0)*b(2); for x cross y, a=(1,0,0) and b=(0,1,0) give r=(0,0,1).
        r(1) = -(a(0) * b(2) - a(2) * b(0))
        r(2) = a(0) * b(1) - a(1) * b(0)
        Return r
    End Function
    Function dotproduct3D(ByRef a() As Double, ByRef b() As Double) As Double
        Return a(0) * b(0) + a(1) * b(1) + a(2) * b(2)
    End Function
    Function norm3D(ByRef a() As Double) As Double()
        Dim l As Double = System.Math.Sqrt(dotproduct3D(a, a))
        Dim r(2) As Double
        ' For (3,4,0), l is 5 and the result is (0.6,0.8,0). A zero vector gives NaN in every
        ' component.
        r(0) = a(0) / l
        r(1) = a(1) / l
        r(2) = a(2) / l
        Return r
    End Function


End Module
