Namespace HelixPile.Tests
    ' The stage surfaces beside a wall, as the section set-up (StageArrayUtils.5) rechecks them
    ' after putting the wall back in place (SummaryTableBuilder.34.vb).
    Public Class SurfaceAndSummaryTests
        Private Shared Function Pt(x As Double, y As Double) As Global.HelixPile.GraphDrawing2.DataPoint
            Return New Global.HelixPile.GraphDrawing2.DataPoint With {.X = x, .Y = y}
        End Function

        <Fact>
        Public Sub RecheckOfAOneWallSectionKeepsTheSnappedFirstRightPointAndTheSurfacesBeyondIt()
            ' A vertical wall at X 5, ground 10 on the left and 4 on the right. The right surface
            ' starts at the wall's far face (X 5 plus the section width); its other points lie
            ' well beyond it, so nothing is to be erased.
            Dim stage As New Global.HelixPile.StageListHelpers.StageSettings
            stage.LeftSurface = {Pt(0, 10), Pt(5, 10)}
            stage.RightSurface = {Pt(6, 4), Pt(30, 4), Pt(60, 4)}
            Dim stages As New List(Of Global.HelixPile.StageListHelpers.StageSettings) From {stage}
            Dim wall As New Global.HelixPile.WallAnalysis.RetainingWall With {.X = 5, .Top = 10, .MyWallIndex = 0}
            Dim designs() As Global.HelixPile.WallDesign.Wall = {New Global.HelixPile.WallDesign.Wall With {.Width = 0.5}}
            Dim face As Double = 5 + designs(0).GetSectionWidth
            Global.HelixPile.SummaryTableBuilder.Recheck_StagePoints_OneWall(stages, wall, Nothing, Nothing, designs, Nothing)
            Assert.Equal({0.0, 5.0}, stage.LeftSurface.Select(Function(p) p.X).ToArray())
            Assert.Equal({face, 30.0, 60.0}, stage.RightSurface.Select(Function(p) p.X).ToArray())
        End Sub
    End Class
End Namespace
