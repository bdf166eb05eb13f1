Namespace HelixPile.Tests
    ' The tieback calculations table printed for marked bars, and the redesign of a tieback type
    ' in one design section (Calculations.Tieback).
    Public Class TiebackCalculationTests
        <Fact>
        Public Sub PrintedTiebackTableSkipsItsEmptyColumns()
            ' One marked bar in English units: the table (columns 4 to 14 have no header) prints
            ' and returns its height 16 + 42 * 3.
            Dim bars = {New Global.HelixPile.Calculations.Tieback With {.Name = "T1"}}
            Dim info As New Global.HelixPile.ProjectInfoHelper.ProjectInfo2 With {.UnitSystem = 1}
            Using bmp As New Drawing.Bitmap(200, 200), g = Drawing.Graphics.FromImage(bmp)
                Dim e As New Drawing.Printing.PrintPageEventArgs(g, New Drawing.Rectangle(0, 0, 200, 200), New Drawing.Rectangle(0, 0, 200, 200), Nothing)
                Assert.Equal(142, bars(0).PrintTiebacks(bars, 0, 0, e, info))
            End Using
        End Sub

        <Fact>
        Public Sub RedesignedTiebackMovesToTheMatchingTypeAndLeavesTheSharedOneAlone()
            ' Type T0 (4 strands of area 1, Fy 100) under a force of 250 needs 3 strands, area 3;
            ' type T1 has area 3: the support moves to T1 and T0 keeps its name and area.
            Dim saved = Global.HelixPile.UnitConversions.MaterialTable
            Global.HelixPile.UnitConversions.MaterialTable = New Global.HelixPile.UnitConversions.UnitConversion(0) {}
            Global.HelixPile.UnitConversions.MaterialTable(0).D = 1
            Try
                Dim list = {New Global.HelixPile.Calculations.Tieback With {.Name = "T0", .Nstrands = 4, .Astrand = 1, .Afree = 4, .AllSTR = 1, .YieldStrength = 100},
                            New Global.HelixPile.Calculations.Tieback With {.Name = "T1", .Nstrands = 3, .Astrand = 1, .Afree = 3, .AllSTR = 1, .YieldStrength = 100}}
                Dim ds As New Global.HelixPile.SummaryTableBuilder.DesignSection
                ds.Walls.Add(New Global.HelixPile.StageHelpers.WallModel)
                ds.Walls(0).Stages.Add(New Global.HelixPile.StageListHelpers.StageSettings)
                ds.Supports2.Add(New Global.HelixPile.SoilReinforcement.Support With {.IsActive = {True}, .AxialForces = {250.0}, .UtilizationStr = {1.0}, .PallSTR = {0.0}, .PallGEO = {0.0}, .StressCheck = {0.0}, .WallIndexEnd = -1})
                Dim info As New Global.HelixPile.ProjectInfoHelper.ProjectInfo2 With {.UnitSystem = 1, .Width = 1, .Height = 1}
                Dim rows As Integer() = Nothing, note As String = ""
                list(0).Redesign_TiebackSupportSingleDS(0, 0, list, Nothing, Nothing, Nothing, info, rows, Nothing, Nothing, ds, note, New Global.HelixPile.CountryLookup.ProjectModel)
                Assert.Equal(1, ds.Supports2(0).Index)
                Assert.Equal({"T0", "4"}, {list(0).Name, CStr(list(0).Afree)})
                Assert.Contains("Initial Code: T0", note)
            Finally
                Global.HelixPile.UnitConversions.MaterialTable = saved
            End Try
        End Sub
    End Class
End Namespace
