Namespace HelixPile.Tests
    ' A building saved to its file and read back, its activity before its deactivation stage,
    ' the side of a wall it lies on in a rotated cross section, setting buildings on the
    ' ground of a project with no topo surfaces, and the turn of a wall's footing.
    Public Class BuildingDamageTests
        <Fact>
        Public Sub SavedBuildingReadsItsMeshAndWallsBackFromItsFile()
            ' A building with one mesh point (1, 2, 3) and one wall without footing (start x 4, end x
            ' 5, live load 6, dead load 7, strutted extent 8) saved by SaveXMLFile comes back from
            ' GetFromXMLfile with them.
            Dim b As New Global.HelixPile.BuildingDamageAnalysis.Building With {.Name = "B1"}
            b.ElevationPoints.Add(New Global.HelixPile.NodeTools.Node(False) With {.X = 1, .Y = 2, .Z = 3})
            Dim wall As New Global.HelixPile.BuildingDamageAnalysis.Wall2 With {.LiveLoad = 6, .DeadLoad = 7}
            wall.StartNode.X = 4 : wall.EndNode.X = 5 : wall.TLIST.Add(8)
            wall.Foot = Nothing
            b.Walls.Add(wall)
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "BuildingDamageTests_" & Guid.NewGuid().ToString("N") & ".xml")
            Try
                Global.HelixPile.BuildingDamageAnalysis.Building.SaveXMLFile(path, "", "", "", New List(Of Global.HelixPile.BuildingDamageAnalysis.Building) From {b})
                Dim read As New List(Of Global.HelixPile.BuildingDamageAnalysis.Building)
                Global.HelixPile.BuildingDamageAnalysis.Building.GetFromXMLfile(path, read, New Global.HelixPile.ProjectInfoHelper.ProjectInfo2)
                Dim p = read(0).ElevationPoints(0), w = read(0).Walls(0)
                Assert.Equal({1.0, 2.0, 3.0, 4.0, 5.0, 6.0, 7.0, 8.0}, {p.X, p.Y, p.Z, w.StartNode.X, w.EndNode.X, w.LiveLoad, w.DeadLoad, w.TLIST.FirstOrDefault()})
            Finally
                IO.File.Delete(path)
            End Try
        End Sub

        <Fact>
        Public Sub BuildingIsActiveBeforeItsDeactivationStage()
            ' Deactivated at stage 5 without keeping its external walls: still active at stage 2.
            Dim b As New Global.HelixPile.BuildingDamageAnalysis.Building With {.Deactivate = 5, .KeepExternalWalls = False}
            Assert.True(b.IsActive(2))
        End Sub

        <Fact>
        Public Sub BuildingSideIsTakenInTheRotatedSection()
            ' Section at 180 degrees from Y, walls at x 0 and 10: a building at (3, 3) in plan lies
            ' at (-3, -3) in the section, so left of the first wall (side -1, not between the walls).
            Dim section As New Global.HelixPile.SummaryTableBuilder.DesignSection With {.AngleFromY = 180, .UseRightWall = True}
            section.Walls.Add(New Global.HelixPile.StageHelpers.WallModel)
            section.Walls.Add(New Global.HelixPile.StageHelpers.WallModel)
            section.Walls(1).MyWall.X = 10
            Dim b As New Global.HelixPile.BuildingDamageAnalysis.Building
            b.AveLocation.X = 3 : b.AveLocation.Y = 3
            Assert.Equal(-1, b.GetWallSide(section.Walls(0).MyWall, section))
            Assert.Equal(0, b.ApplicableToWallSimple(section))
        End Sub

        <Fact>
        Public Sub BuildingsStayWhereTheyAreWithoutTopoSurfaces()
            ' A project with no topo surfaces (none in the list, or no list) leaves base elevation 4.
            Dim b As New Global.HelixPile.BuildingDamageAnalysis.Building With {.BaseEL = 4}
            Dim list As New List(Of Global.HelixPile.BuildingDamageAnalysis.Building) From {b}
            Dim project As New Global.HelixPile.CountryLookup.ProjectModel
            Global.HelixPile.BuildingDamageAnalysis.Building.SetBuildingsForTopoAtGround(list, project)
            project.TopoSurfaces = Nothing
            Global.HelixPile.BuildingDamageAnalysis.Building.SetBuildingsForTopoAtGround(list, project)
            Assert.Equal(4.0, b.BaseEL)
        End Sub

        <Fact>
        Public Sub WallFootingTurnsWithTheWall()
            ' A wall from (0, 0) to (1, 1), 45 degrees from X: its footing's length runs along it,
            ' so the footing turns 45 - 90 = -45 degrees.
            Dim w As New Global.HelixPile.BuildingDamageAnalysis.Wall2
            w.EndNode.X = 1 : w.EndNode.Y = 1
            w.SetFooting(New Global.HelixPile.ProjectInfoHelper.ProjectInfo2, 0)
            Assert.Equal(-45.0, w.Foot.THETA, 9)
        End Sub
    End Class
End Namespace
