Public Class StatisticSet
    Public Data As List(Of Double)

    Public Sub New()
        Me.Data = New List(Of Double)
    End Sub
    Public Sub clear()
        Me.Data.Clear()
    End Sub

End Class
