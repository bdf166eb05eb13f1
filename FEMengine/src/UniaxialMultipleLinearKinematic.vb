''' <summary>
''' Holds two public Double arrays, Fp and Up, and has no behaviour of its own.
''' </summary>
Public Class UniaxialMultipleLinearKinematic
    Public Fp() As Double
    Public Up() As Double
    Public Sub New()

    End Sub
End Class
