''' <summary>
''' Holds a list of doubles and a count; InitializeMe resets both.
''' </summary>
Public Class StatisticSet
    Public Data As List(Of Double)
    Public n As Integer

    Public Sub New()
        Me.Data = New List(Of Double)
    End Sub
    Public Sub InitializeMe()
        Me.Data.Clear()
        Me.n = 0
    End Sub

End Class
