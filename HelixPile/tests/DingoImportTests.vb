Namespace HelixPile.Tests
    ' The Dingo data-file import (MOD_ImportDingo*.vb), called as the program calls it: the map
    ' reference of a site from its grid easting and northing (OSGBToWGS84PreciseConverter) and the
    ' load tests built from the static load test readings (DingoImporter.ImportDingoLoadTests).
    Public Class DingoImportTests
        <Fact>
        Public Sub GridPointIsShiftedFromOsgb36ToWgs84()
            ' The Ordnance Survey's worked grid point 651409.903 E, 313177.270 N lies at 52.65757 N,
            ' 1.71792 E on OSGB36; the datum shift to WGS84 moves it to about 52.65798 N, 1.71605 E.
            Dim c = New Global.HelixPile.MOD_ImportDingo.OSGBToWGS84PreciseConverter().ConvertOSGBToWGS84(651409.903, 313177.27)
            Assert.InRange(c.Latitude, 52.6578, 52.6582)
            Assert.InRange(c.Longitude, 1.7158, 1.7163)
        End Sub

        <Fact>
        Public Sub LoadTestTakesTheLoadingTypeOfItsOwnPileWhenTwoPilesShareATestId()
            Dim d As New Global.HelixPile.MOD_ImportDingo.DingoFile
            d.PileTests.Add(New Global.HelixPile.MOD_ImportDingo.DingoPileTest With {.PileId = "P1", .TestId = "1", .LoadingType = "Toe"})
            d.PileTests.Add(New Global.HelixPile.MOD_ImportDingo.DingoPileTest With {.PileId = "P2", .TestId = "1", .LoadingType = "Capacity"})
            For Each pile In {"P1", "P2"}
                d.StaticLoadTests.Add(New Global.HelixPile.MOD_ImportDingo.DingoStaticLoadTestResult With {.PileId = pile, .TestId = "1", .Load = 100.0, .Settlement = 5.0})
            Next
            Call New Global.HelixPile.MOD_ImportDingo.DingoImporter().ImportDingoLoadTests(d.StaticLoadTests, d)
            Dim records = Global.HelixPile.MOD_LoadTest.LoadTestRecords
            Assert.Equal(Global.HelixPile.LoadTestClass.LoadTestType.VerticalCompressionToe, records.Single(Function(t) t.PileID = "P1").LoadTestType)
            Assert.Equal(Global.HelixPile.LoadTestClass.LoadTestType.VerticalCompressionCapacity, records.Single(Function(t) t.PileID = "P2").LoadTestType)
        End Sub
    End Class
End Namespace
