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

Module MeshSegmentGeometry
    ''' <summary>
    ''' How two mesh segments meet: SlabAreaLoad.SegmentsIntersecting's test and codes for the same
    ''' segments as dpSegment ({0} apart, {1} collinear, {2} touching at ends, {2, s, e} an end of one
    ''' lying inside the other, {3, x, y} crossing at (x, y)).
    ''' </summary>
    Public Function SegmentsIntersecting(ByVal seg1 As MeshSegment, ByVal seg2 As MeshSegment) As Object
        Return SlabAreaLoad.SegmentsIntersecting(New dpSegment(New dpNode(0, seg1.StartNode.x, seg1.StartNode.y, 0), New dpNode(0, seg1.EndNode.x, seg1.EndNode.y, 0)),
                                                 New dpSegment(New dpNode(0, seg2.StartNode.x, seg2.StartNode.y, 0), New dpNode(0, seg2.EndNode.x, seg2.EndNode.y, 0)))
    End Function
End Module
