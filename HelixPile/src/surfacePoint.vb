''' <summary>
''' A mutable 3D point with an integer Id. copyme returns a new surfacePoint with the same Id and
''' coordinates, typed as Object.
''' </summary>
Public Class surfacePoint
    Public Id As Integer
    Public X, Y, Z As Double


    Public Sub New(id As Integer, x As Double, y As Double, z As Double)
        Me.Id = id
        Me.X = x
        Me.Y = y
        Me.Z = z
    End Sub

    Public Sub New()

    End Sub

    Public Function copyme() As Object
        Return New surfacePoint(Id, X, Y, Z)
    End Function

End Class
