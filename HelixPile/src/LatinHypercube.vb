''' <summary>
''' Holds a sample count and an untyped current value, with no methods.
''' </summary>
Public Class LatinHypercube
    Public NumberofSamples As Integer

    Public current

End Class
