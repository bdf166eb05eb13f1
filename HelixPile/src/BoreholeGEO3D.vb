''' <summary>
''' Holds a public integer list that starts empty, and the constructor leaves it empty.
''' </summary>
Public Class BoreholeGEO3D
    Public SoilIndexes As New List(Of Integer)

    Friend Sub New(ByRef borehole As BoringHelpers.Boring)
    End Sub
End Class
