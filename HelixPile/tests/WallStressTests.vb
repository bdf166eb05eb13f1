Namespace HelixPile.Tests
    ' Faults the wall and slab load jobs showed on plain input, called as the program calls them.
    Public Class WallStressTests
        <Fact>
        Public Sub AreaLoadLeavesOutPointsWhoseRayMeetsAVertexOrAnEdgeLineFromOutside()
            ' A slab area load (slabAreaLoad.vb) with a notch: its far ray point is (11.7, 10.63), and
            ' the edge (10,10)-(6.6,8.74) lies on the line from that point through the corner (10,10).
            Dim pts(4) As Global.HelixPile.GraphDrawing2.DataPoint
            pts(0).X = 0 : pts(0).Y = 0
            pts(1).X = 10 : pts(1).Y = 0
            pts(2).X = 10 : pts(2).Y = 10
            pts(3).X = 6.6 : pts(3).Y = 8.74
            pts(4).X = 0 : pts(4).Y = 10
            Dim area As New Global.HelixPile.SlabAreaLoad(10.0, False, pts)
            ' Below the slab, on the line from the far point through the corner (10, 0).
            Assert.False(area.isInArea(9.83, -1.063))
            ' Right of the slab, on the notch edge's line but off the edge.
            Assert.False(area.isInArea(10.85, 10.315))
            ' Inside, on the same line past the notch edge.
            Assert.True(area.isInArea(4.9, 8.11))
        End Sub
    End Class
End Namespace
