Public Class meshArcSegment

    Public Node1 As MeshNode, Node2 As MeshNode, Node3 As MeshNode
    Public Active As Boolean = True
    ' This class saved the CW, CCW of a CIRCULAR ARC segment 
    Public id As Integer

    Public angle As Double

    Public Sub New(ByVal n1 As MeshNode, ByVal n2 As MeshNode, ByVal n3 As MeshNode)
        Me.Node1 = n1
        Me.Node2 = n2
        Me.Node3 = n3
    End Sub

End Class
