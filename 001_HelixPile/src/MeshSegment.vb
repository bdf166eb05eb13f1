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
    ''' How two segments meet, with the codes that SlabAreaLoad.SegmentsIntersecting gives for
    ''' dpSegment: {0} apart (or the same segment), {1} collinear and overlapping, {2} touching at
    ''' ends, {2, s, e} an end of one lying inside the other (s: 2 for seg1, 1 for seg2; e: 1 start,
    ''' 2 end), {3, x, y} crossing at (x, y).
    ''' </summary>
    Public Function SegmentsIntersecting(ByVal seg1 As MeshSegment, ByVal seg2 As MeshSegment) As Object
        Const SMALL_NUM As Double = 0.0000001
        Dim p0 As MeshNode = seg1.StartNode, p1 As MeshNode = seg1.EndNode
        Dim p2 As MeshNode = seg2.StartNode, p3 As MeshNode = seg2.EndNode
        Dim ux As Double = p1.x - p0.x, uy As Double = p1.y - p0.y
        Dim vx As Double = p3.x - p2.x, vy As Double = p3.y - p2.y
        Dim wx As Double = p2.x - p0.x, wy As Double = p2.y - p0.y
        Dim D As Double = ux * vy - uy * vx
        Dim Di As Double = wx * uy - wy * ux
        Dim Ds As Double = wx * vy - wy * vx

        If p0.x = p3.x And p0.y = p3.y And p1.x = p2.x And p1.y = p2.y Then Return New Double() {0}
        If p0.x = p2.x And p0.y = p2.y And p1.x = p3.x And p1.y = p3.y Then Return New Double() {0}

        If Math.Abs(D) <= SMALL_NUM Then
            If Math.Abs(Di) > SMALL_NUM Then Return New Double() {0}
            ' Collinear: they meet when their projections on seg1 overlap.
            Dim uu As Double = ux * ux + uy * uy
            If uu = 0 Then Return New Double() {0}
            Dim t0 As Double = (wx * ux + wy * uy) / uu
            Dim t1 As Double = ((p3.x - p0.x) * ux + (p3.y - p0.y) * uy) / uu
            If Math.Max(t0, t1) < 0 Or Math.Min(t0, t1) > 1 Then Return New Double() {0}
            Return New Double() {1}
        End If

        ' ss runs along seg1, tt along seg2; rounding lets the ends match 0 and 1 exactly.
        Dim ss As Double = Math.Round(Ds / D, 8)
        Dim tt As Double = Math.Round(Di / D, 8)
        If (ss = 1 Or ss = 0) And (tt = 1 Or tt = 0) Then Return New Double() {2}
        If ss = 1 And (tt > 0 And tt < 1) Then Return New Double() {2, 2, 2}
        If ss = 0 And (tt > 0 And tt < 1) Then Return New Double() {2, 2, 1}
        If tt = 1 And (ss > 0 And ss < 1) Then Return New Double() {2, 1, 2}
        If tt = 0 And (ss > 0 And ss < 1) Then Return New Double() {2, 1, 1}
        If (ss >= 0 And ss <= 1) And (tt >= 0 And tt <= 1) Then
            Return New Double() {3, Math.Round(p0.x + ss * ux, 8), Math.Round(p0.y + ss * uy, 8)}
        End If
        Return New Double() {0}
    End Function

    ''' The same test for two dpSegment.
    Public Function SegmentsIntersecting(ByVal seg1 As dpSegment, ByVal seg2 As dpSegment) As Object
        Return SegmentsIntersecting(New MeshSegment(New MeshNode(0, seg1.StartNode.X, seg1.StartNode.Y, 0), New MeshNode(0, seg1.EndNode.X, seg1.EndNode.Y, 0)),
                                    New MeshSegment(New MeshNode(0, seg2.StartNode.X, seg2.StartNode.Y, 0), New MeshNode(0, seg2.EndNode.X, seg2.EndNode.Y, 0)))
    End Function
End Module
