''' <summary>
''' Holds eight parallel Double result arrays that redimResults sizes together.
''' </summary>
Public Class shellDKTResults3D
    Public s11(), s22(), s12(),
                   m11(), m22(), m12(),
                   q1(), q2() As Double
    Sub New()

    End Sub
    ''' <summary>
    ''' ReDim without Preserve gives each array N + 1 zeroed entries (indices 0 to N) and discards
    ''' any earlier values.
    ''' </summary>
    Public Sub redimResults(ByRef N As Integer)
        ReDim s11(N), s22(N), s12(N),
                   m11(N), m22(N), m12(N),
                   q1(N), q2(N)
    End Sub


End Class
