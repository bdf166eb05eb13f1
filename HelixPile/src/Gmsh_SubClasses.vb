''' <summary>
''' Small mesh records: a line joins two node numbers and starts inactive, and a line loop collects
''' line numbers in the order added.
''' </summary>
Public Class GmshLine
    Public Node1, Node2 As Integer
    Public Active As Boolean = False
    Sub New(ByVal n1 As Integer, ByVal n2 As Integer)
        Me.Node1 = n1
        Me.Node2 = n2
    End Sub
End Class

Public Class GmshLineloop
    Public lines As List(Of Integer)
    Sub New()
        lines = New List(Of Integer)
    End Sub

    Sub AddLine(ByVal line)
        Me.lines.Add(line)
    End Sub
End Class
