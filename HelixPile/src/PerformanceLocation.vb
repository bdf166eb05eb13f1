''' <summary>
''' Holds a component name together with a list copied from the first dimension of locations.
''' </summary>
Public Class PerformanceLocation
    Public component As String
    Public location As New List(Of String)
    Public Sub New(ByVal component, ByVal locations)

        Me.component = component
        location.Clear()
        For l = 0 To locations.GetUpperBound(0)
            location.Add(locations(l))
        Next
    End Sub

End Class
