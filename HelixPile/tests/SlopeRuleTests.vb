Namespace HelixPile.Tests
    ' The slope job's share of a vertical strip (line) load, called as the program calls it: only
    ' the part of the load line between the lower and upper limit of the area (a bearing area, or
    ' a slice's base and top) is integrated. The loads here fall linearly with elevation, q = 12 - z.
    Public Class SlopeRuleTests
        Private Shared Function VerticalLoad(zStart As Double, zEnd As Double, stages As Integer) As Global.HelixPile.SurchargeCalculations.Surcharge
            Dim s As New Global.HelixPile.SurchargeCalculations.Surcharge
            s.IsSurface = False
            s.X1 = 2 : s.X2 = 2
            For k = 0 To stages - 1
                Dim p As New Global.HelixPile.SurchargeCalculations.SurchargeStageParameters
                p.IsActive = True
                p.Z1 = zStart : p.Z2 = zEnd
                p.qZ1 = 12 - zStart : p.qZ2 = 12 - zEnd
                s.Stages.Add(p)
            Next
            Return s
        End Function

        <Fact>
        Public Sub VerticalLoadCrossingTheWholeBearingAreaIsCutAtBothLimits()
            ' Area from x 0 to 4 between z 4 and 10: the integral of 12 - z from 4 to 10 is 30,
            ' whichever end of the line is given first.
            Dim stage As Integer = 0, x0 As Double = 0, x1 As Double = 4, lower As Double = 4, upper As Double = 10
            Dim qMin, qMax As Double, factor As Double = 1
            For Each ends In {New Double() {12, 0}, New Double() {0, 12}}
                Dim load = VerticalLoad(ends(0), ends(1), 1)
                Assert.Equal(30.0, Global.HelixPile.SlopeStability2.Qy_StripLoad(stage, load, x0, lower, x1, lower, upper, upper, Nothing, Nothing, qMin, qMax, factor, Nothing), 9)
            Next
        End Sub

        <Fact>
        Public Sub VerticalLoadIsCutAtTheSliceBaseAndTopAtTheStageAsked()
            ' Slice from x 0 to 4, base at 4, top at 10. Stage 1 is asked; stage 0 holds other loads.
            Dim a As New Global.HelixPile.SlopeStability2.SlopeAnalysis
            Dim stage As Integer = 1, xl As Double = 0, xr As Double = 4, bottom As Double = 4, top As Double = 10
            Dim pj, pi As Double, factor As Double = 1
            ' From below the base up into the slice (z 0 to 8): the integral from 4 to 8 is 24.
            Dim load = VerticalLoad(0, 8, 2)
            load.Stages(0).qZ1 = 100 : load.Stages(0).qZ2 = 100
            Assert.Equal(24.0, a.Qy_StripLoad(stage, load, xl, bottom, xr, bottom, top, top, Nothing, pj, pi, factor, Nothing), 9)
            ' Through the whole slice (z 12 to 0): the integral from 4 to 10 is 30.
            Dim through = VerticalLoad(12, 0, 2)
            Assert.Equal(30.0, a.Qy_StripLoad(stage, through, xl, bottom, xr, bottom, top, top, Nothing, pj, pi, factor, Nothing), 9)
        End Sub
    End Class
End Namespace
