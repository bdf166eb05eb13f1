Namespace HelixPile.Tests
    ' The rules that the wall, slope and soil jobs rest on, called as the program calls them: the
    ' resultant of a pressure diagram on a wall (its force and the elevation it acts at, which the
    ' slope job puts on the slices and the pile and footing jobs take as the thrust's lever arm),
    ' the wall's moment and shear envelopes, the strength band a slice base's direction falls in,
    ' and the slip surface's base under a point (the anchors' bond length starts there). Elevations
    ' run down the wall, node 0 at the top.
    Public Class SoilWallRuleTests
        Private Shared Function Wall(elevations() As Double, stages As Integer) As Global.HelixPile.WallAnalysis.WallSolver
            Dim w As New Global.HelixPile.WallAnalysis.WallSolver
            w.RedimWallResults(stages - 1, elevations.Length - 1)
            For k = 0 To elevations.Length - 1
                w.RES.ElementLengths(k) = elevations(k)
                w.RES.EL(k) = elevations(k)
            Next
            Return w
        End Function

        <Fact>
        Public Sub PressureResultantOfTheWholeDiagramActsAtItsCentroid()
            ' Column 1: a triangle from 0 at EL 10 to 6 at EL 4: F = 6 * 6 / 2 = 18, a third of the
            ' height above the base: 4 + 2 = 6.
            Dim el() As Double = {10, 8, 6, 4}
            Dim p(3, 1) As Double
            p(1, 1) = 2 : p(2, 1) = 4 : p(3, 1) = 6
            Dim c As Integer = 1, level As Double = 4, resultantEL As Double
            Assert.Equal(18.0, Global.HelixPile.WallAnalysis.WallSolver.ForceAndLocation(p, el, c, level, resultantEL), 9)
            Assert.Equal(6.0, resultantEL, 9)
            ' No pressures: no force, and the elevation is left as it was.
            Dim none(,) As Double = Nothing
            Dim untouched As Double = -1
            Assert.Equal(0.0, Global.HelixPile.WallAnalysis.WallSolver.ForceAndLocation(none, el, c, level, untouched))
            Assert.Equal(-1.0, untouched)
        End Sub

        <Fact>
        Public Sub WaveAndFloodResultantActsAtTheCentroidOfTheLoad()
            ' EL 10 to 6. Stage 0: a uniform wave load of 3: F = 12, at mid-height 8.
            ' Stage 1: a flood load growing from 0 to 3: F = 6, a third above the base: 6 + 4/3.
            Dim w = Wall({10, 8, 6}, 2)
            For k = 0 To 2
                w.WaveLoad(k, 0) = 3
                w.WaveAa(k, 1) = 1.5 * k
            Next
            Dim uniform As Integer = 0, growing As Integer = 1
            Assert.Equal(12.0, w.WaveAndFloodForcesLineLoad(uniform), 9)
            Assert.Equal(8.0, w.WaveFloodForceMomentCenter(uniform), 9)
            Assert.Equal(6.0, w.WaveAndFloodForcesLineLoad(growing), 9)
            Assert.Equal(6 + 4 / 3.0, w.WaveFloodForceMomentCenter(growing), 9)
        End Sub

        <Fact>
        Public Sub TotalThrustActsAtTheCentroidOfThePressures()
            ' Water from EL 10 down to 6, 0 at the water table and 20 at the base (nodes 1 to 3;
            ' node 0 at EL 12 is dry): F = 20 * 4 / 2 = 40, a third above the base: 6 + 4/3.
            Dim w = Wall({12, 10, 8, 6}, 1)
            w.WaterPressureO(2, 0) = 10 : w.WaterPressureO(3, 0) = 20
            Dim stage As Integer = 0, soilPressureLeftOut As Integer = -1
            Assert.Equal(6 + 4 / 3.0, w.TotalForceMomentCenter(stage, False, soilPressureLeftOut), 9)
        End Sub

        <Fact>
        Public Sub MomentAndShearEnvelopesTakeTheStagesExtremesPerUnitWidth()
            ' Two stages on EL 10, 8, 6, items 2 apart. The envelope starts at 0 and takes -M (the
            ' program's sign) and |V| at either element end, divided by the spacing.
            Dim w = Wall({10, 8, 6}, 2)
            w.Spacing = 2
            w.RES.Moment(1, 0) = -30 : w.RES.Moment(2, 0) = 10
            w.RES.Moment(1, 1) = 20 : w.RES.Moment(2, 1) = -40
            w.RES.ShearI(1, 0) = -6 : w.RES.ShearJ(1, 1) = 4
            Dim allStages As Integer = -1, perWidth As Boolean = True, noFactor As Boolean = False
            Dim minM() As Double = Nothing, maxM() As Double = Nothing, maxV() As Double = Nothing
            w.SetEnvelopeMoments(allStages, allStages, minM, maxM, perWidth, noFactor, Nothing)
            Assert.Equal({0.0, 15.0, 20.0}, maxM)
            Assert.Equal({0.0, -10.0, -5.0}, minM)
            w.SetEnvelopeShears(allStages, allStages, maxV, perWidth, noFactor, Nothing)
            Assert.Equal({0.0, 3.0, 0.0}, maxV)
            ' The second stage alone, per item.
            Dim second As Integer = 1, perItem As Boolean = False
            w.SetEnvelopeMoments(second, second, minM, maxM, perItem, noFactor, Nothing)
            Assert.Equal({0.0, 0.0, 40.0}, maxM)
            Assert.Equal({0.0, -20.0, 0.0}, minM)
        End Sub

        <Fact>
        Public Sub StrengthBandAppliesToItsDirectionsAndWithTheFlagToTheOppositeOnes()
            ' A band of 0 to 45 degrees (a slice base's inclination picks the soil's strength).
            Dim band As New Global.HelixPile.EarthPressure.AngleBand(0, 45, 50, 30, 20)
            Assert.True(band.AppliesToAngle(30))
            ' -330 is 30 once brought into 0 to 360.
            Assert.True(band.AppliesToAngle(-330))
            Assert.False(band.AppliesToAngle(100))
            ' 200 is the opposite of 20: in the band while the flag is set (its default), not after.
            Assert.True(band.AppliesToAngle(200))
            band.IsEnabled = False
            Assert.False(band.AppliesToAngle(200))
        End Sub

        <Fact>
        Public Sub SlipSurfaceBaseIsInterpolatedUnderAPointAndMissingBeyondTheSlices()
            ' Two slices: x 0 to 4 with the base from 10 to 12, x 4 to 8 from 12 to 14.
            Dim a As New Global.HelixPile.SlopeStability2.SlopeAnalysis
            ReDim a.Slices(1)
            For i = 0 To 1
                a.Slices(i) = New Global.HelixPile.SlopeStability2.Slice(i)
                a.Slices(i).LeftX = 4 * i : a.Slices(i).RightX = 4 * i + 4 : a.Slices(i).DeltaX = 4
                a.Slices(i).BottomLeftY = 10 + 2 * i : a.Slices(i).BottomLevel = 12 + 2 * i
            Next
            Dim z As Double
            Assert.True(a.Y_SlidingSurfaceBase(a, 6.0, z))
            Assert.Equal(13.0, z, 9)
            ' Beyond the last slice there is no base: False and 0.
            Assert.False(a.Y_SlidingSurfaceBase(a, 9.0, z))
            Assert.Equal(0.0, z)
        End Sub

        <Fact>
        Public Sub PassiveWaterMomentTakesTheArmOfThePassiveWaterPressure()
            ' EL 10 to 8, passive side (iAtT1D2 > 0): water grows from 0 to 20, F = 20, its centroid
            ' 2/3 of the 2 m down: arm 10 - 4/3. The active side's uniform 5 would put it at 9.
            Dim w = Wall({10, 8}, 1)
            w.WaterPressureP(1, 0) = 20
            w.WaterPressureO(0, 0) = 5 : w.WaterPressureO(1, 0) = 5
            Assert.Equal(20 * (10 - 4 / 3.0), Global.HelixPile.SlopeStability.WaterMomentOnWallSide(w, 0, 0, 1, False, 1, False, 0.0, 0.0), 9)
        End Sub
    End Class
End Namespace
