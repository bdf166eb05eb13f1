Namespace HelixPile.Tests
    ' Ground-line searches of the stage geometry (StageArrayUtils.9.vb, StageArrayUtilsVariables.vb)
    ' and a soil element's footing settlement and stress circle (MOD_FootingSettlements.vb, the plain
    ' copy of SoilStressUpdater.vb), called as the program calls them.
    Public Class StageAndStrutTests
        Private Shared Function Element() As Global.HelixPile.MOD_FootingSettlements.SimpleSoilCol
            Dim el As New Global.HelixPile.MOD_FootingSettlements.SimpleSoilCol
            el.sv = 100 : el.svo = 100 : el.Eur = 10000 : el.E = 1000 : el.DL = 0.5 : el.v = 0.3
            el.dsv_qBearingCap = 30
            Return el
        End Function

        <Fact>
        Public Sub LoadPastTheBearingCapSettlesTheExcessOnTheSoftenedModulus()
            Dim calc As New Global.HelixPile.MOD_FootingSettlements.FootingSettlementCalculator(0.1)
            Dim us As New Global.HelixPile.ProjectInfoHelper.ProjectInfo2
            us.UnitSystem = 1
            us.ConvLD = 1
            Dim soil As New Global.HelixPile.EarthPressure.SoilLayer2
            soil.Model = 0
            Dim useCap As Boolean = True
            Dim calib As Double = 0.9230459 ' Poisson calibration at v = 0.3
            ' Reloading 100 + 50 within the past 200, cap 30: 30 on Eur (0.0015), the other 20 on
            ' 1% of Eur (0.1), times the calibration.
            Dim el = Element()
            el.svPast = 200
            Assert.Equal(0.1015 * calib, calc.ElementSettlement(el, 50.0, us, soil, useCap, 0, 0.0, Nothing), 6)
            ' Virgin loading 100 + 50 past 120 on the elastic model: 20 on Eur (0.001), then 10 on E
            ' up to the cap at 130 (0.005) and the last 20 on 1% of E (1.0), times the calibration.
            el = Element()
            el.svPast = 120
            Assert.Equal(1.006 * calib, calc.ElementSettlement(el, 50.0, us, soil, useCap, 0, 0.0, Nothing), 6)
        End Sub

        <Fact>
        Public Sub StressCircleRunsThroughTheVerticalAndHorizontalStressPoints()
            Dim calc As New Global.HelixPile.MOD_FootingSettlements.FootingSettlementCalculator(0.1)
            Dim el As New Global.HelixPile.MOD_FootingSettlements.SimpleSoilCol
            ' Vertical 100 + 20 and horizontal 40 + 10 with a zx shear of 30: the circle through
            ' (120, 30) and (50, 30) is centred at 85 with radius sqrt(35^2 + 30^2) = 46.098; the
            ' y-plane circle through (120, 30) and (40, 0) is smaller (45.625).
            el.sv = 100 : el.dSv = 20 : el.sh0 = 40 : el.dSx = 10 : el.tzx = 30
            calc.SetPQCurrentStress(el)
            Assert.Equal(85.0, el.p, 9)
            Assert.Equal(Math.Sqrt(2125.0), el.q, 9)
        End Sub

        <Fact>
        Public Sub BackwardSlopedSearchNamesTheSegmentItHits()
            Dim xs As Double() = {0.0, 10.0, 20.0}
            Dim ys As Double() = {0.0, 0.0, 0.0}
            Dim slope As Double = -1.0
            Dim xHit, yHit As Double
            Dim segStart As Integer = -1, segEnd As Integer = -1
            ' From (12, 5) falling at 1:1 the line meets the ground at x = 17, on segment 1-2.
            Dim x0 As Double = 12.0, y0 As Double = 5.0
            Assert.True(Global.HelixPile.StageArrayUtils.Find_Line_SurfaceIntersection(x0, y0, slope, xHit, yHit, xs, ys, False, segStart, segEnd))
            Assert.Equal(17.0, xHit, 9)
            Assert.Equal(1, segStart)
            Assert.Equal(2, segEnd)
            ' From (12, 20) the line passes above the last point and is met at its height, x = 32,
            ' beyond the last segment 1-2.
            y0 = 20.0 : segStart = -1 : segEnd = -1
            Assert.True(Global.HelixPile.StageArrayUtils.Find_Line_SurfaceIntersection(x0, y0, slope, xHit, yHit, xs, ys, False, segStart, segEnd))
            Assert.Equal(32.0, xHit, 9)
            Assert.Equal(1, segStart)
            Assert.Equal(2, segEnd)
        End Sub

        <Fact>
        Public Sub LevelLineMeetsAFlatStretchAtItsStartX()
            ' Ground falls from (0, 8) to (10, 3) and is flat at 3 up to x = 20.
            Dim xs As Double() = {0.0, 10.0, 20.0}
            Dim ys As Double() = {8.0, 3.0, 3.0}
            Dim level As Double = 0.0
            Dim y0 As Double = 3.0
            Dim xHit, yHit As Double
            Dim i1, i2 As Integer
            Dim x0 As Double = 10.0
            Assert.True(Global.HelixPile.StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(x0, y0, level, xHit, yHit, xs, ys, True, i1, i2))
            Assert.Equal(10.0, xHit, 9)
            x0 = 15.0
            Assert.True(Global.HelixPile.StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(x0, y0, level, xHit, yHit, xs, ys, False, i1, i2))
            Assert.Equal(10.0, xHit, 9)
        End Sub

        <Fact>
        Public Sub LevelLineBelowTheWholeStageSurfaceFindsNoHit()
            Dim stage As New Global.HelixPile.StageListHelpers.StageSettings
            stage.LeftSurface = {New Global.HelixPile.GraphDrawing2.DataPoint With {.X = 0, .Y = 5},
                                 New Global.HelixPile.GraphDrawing2.DataPoint With {.X = 10, .Y = 4}}
            Dim x0 As Double = 20.0, y0 As Double = 2.0, level As Double = 0.0
            Dim xHit As Double = -1.0, yHit As Double = -1.0
            Assert.False(Global.HelixPile.StageArrayUtils.Find_Line_StageIntersection(True, x0, y0, level, stage, xHit, yHit))
            Assert.Equal(-1.0, xHit)
        End Sub
    End Class
End Namespace
