Namespace HelixPile.Tests
    ' Slope and support jobs called as the program calls them: a buried strip load that lies wholly
    ' inside a slice (MP_StripLoadAddQx_MFX passes it to every slice), a support stage deleted
    ' ahead of the last one, and the flood load factors stored from the load
    ' combination screen.
    Public Class SlopeSearchTests
        <Fact>
        Public Sub BuriedStripLoadInsideASliceLoadsThatSlice()
            ' Slice x 0 to 4, base at 0, top at 10. The load runs from (1, 4) to (3, 6) with a
            ' vertical pressure of 10: both ends lie inside the slice.
            Dim sl As New Global.HelixPile.SlopeStability2.Slice(0)
            sl.LeftX = 0 : sl.RightX = 4 : sl.DeltaX = 4
            sl.LeftHead = 10 : sl.RightHead = 10
            sl.BottomLeftY = 0 : sl.BottomLevel = 0
            Dim load As New Global.HelixPile.SurchargeCalculations.Surcharge
            load.X1 = 1 : load.X2 = 3
            load.Stages.Add(New Global.HelixPile.SurchargeCalculations.SurchargeStageParameters With {.IsActive = True, .Z1 = 4, .Z2 = 6, .qZ1 = 10, .qZ2 = 10})
            Dim stage As Integer = 0, side As Integer = 0, factor As Double = 1.0
            Dim before As Double = sl.BottomWaterForce
            sl.Surcharge_GenerateMFXonSlice(load, stage, side, factor, True, True)
            Assert.True(sl.BottomWaterForce > before)
        End Sub

        <Fact>
        Public Sub DeletingAStageShiftsEveryStageArray()
            ' Stages 0..2; deleting stage 0 leaves the data of stages 1 and 2.
            Dim s As Global.HelixPile.SoilReinforcement.Support = Nothing
            Global.HelixPile.SoilReinforcement.Redim_Support_Nstages(s, 2, 0)
            For k = 0 To 2
                s.AxialForces(k) = 100 + k
                s.FxBasic(k) = 10 + k
                s.Depth(k) = 20 + k
                s.DisplacementsEnd(k) = 30 + k
            Next
            s.DeleteStage(0, 2)
            Assert.Equal(New Double() {101, 102}, s.AxialForces)
            Assert.Equal(New Double() {11, 12}, s.FxBasic)
            Assert.Equal(New Double() {21, 22}, s.Depth)
            Assert.Equal(New Double() {31, 32}, s.DisplacementsEnd)
        End Sub

        <Fact>
        Public Sub FloodAndFifthAdditionalFactorsKeepTheGivenMinimum()
            Dim c As New Global.HelixPile.SoilCodeDefaults.SoilCodeCase
            Dim fmax As Double = 1.5, fmin As Double = 0.9
            For Each column In {52, 53, 58}
                Global.HelixPile.SoilCodeDefaults.SetValuesToSoilCaseLoadFactors(column, c, fmax, fmin)
            Next
            Assert.Equal(0.9, c.FS_FLOOD_COASTAL.ValMin)
            Assert.Equal(0.9, c.FS_FLOOD_NONCOASTAL.ValMin)
            Assert.Equal(0.9, c.FS_Additional5.ValMin)
            Assert.Equal(1.5, c.FS_Additional5.ValMax)
        End Sub
    End Class
End Namespace
