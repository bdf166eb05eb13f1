Public Class MeshSegment
    Public StartNode As MeshNode
    Public EndNode As MeshNode
    Public Active As Boolean = False
    Public id As Integer
    Sub New(n1 As MeshNode, n2 As MeshNode)
        Me.StartNode = n1
        Me.EndNode = n2

    End Sub

End Class
