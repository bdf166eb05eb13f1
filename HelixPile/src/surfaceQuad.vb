''' <summary>
''' Holds an Id and four surfacePoint references stored as given. No geometry is computed, and the
''' empty constructor leaves all four points Nothing.
''' </summary>
Public Class surfaceQuad
    Public Id As Integer
    Public Point1, Point2, Point3, Point4 As surfacePoint

    Public Sub New(id As Integer, p1 As surfacePoint, p2 As surfacePoint, p3 As surfacePoint, p4 As surfacePoint)
        Me.Id = id
        Me.Point1 = p1
        Me.Point2 = p2
        Me.Point3 = p3
        Me.Point4 = p4
    End Sub
    Public Sub New()

    End Sub
End Class
