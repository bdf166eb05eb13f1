Namespace HelixPile.Tests
    ' The plan and section path helpers (GeometryHelpers.2.vb, GeometryHelpers.4.vb) that the region,
    ' surcharge and boundary jobs use to orient an outline and to find where a level crosses it.
    Public Class PathGeometryTests
        <Fact>
        Public Sub TriangleOrientationCountsEveryEdgeIncludingTheClosingOne()
            ' (0,0) (1,0) (0,1) runs counterclockwise; reversed it runs clockwise.
            Dim x() As Double = {0, 1, 0}, y() As Double = {0, 0, 1}
            Assert.False(Global.HelixPile.GeometryHelpers.Path_IsClockWise(x, y))
            Dim xr() As Double = {0, 1, 0}, yr() As Double = {0, 1, 0}
            Assert.True(Global.HelixPile.GeometryHelpers.Path_IsClockWise(xr, yr))
        End Sub

        <Fact>
        Public Sub LevelAboveAClosedOutlineHasNoCrossing()
            ' Unit square closed by its first point: level 0.5 meets x 0 to 1, level 2 meets nothing.
            Dim x() As Double = {0, 1, 1, 0, 0}, y() As Double = {0, 0, 1, 1, 0}
            Dim level As Double = 0.5, left As Double, right As Double
            Assert.True(Global.HelixPile.GeometryHelpers.Inter_ClosedPath_Y(x, y, level, left, right))
            Assert.Equal(0.0, left, 9)
            Assert.Equal(1.0, right, 9)
            level = 2
            Assert.False(Global.HelixPile.GeometryHelpers.Inter_ClosedPath_Y(x, y, level, left, right))
        End Sub
    End Class
End Namespace
