Namespace HelixPile.Tests
    ' Voice commands on a design section: editing a support without an ordinal and the wall
    ' friction reset of walls with a given stage wall type; the pile friction value of a length
    ' above the length cap.
    Public Class SectionCommandTests
        Private Shared Function Section(walls As Integer, stages As Integer) As Global.HelixPile.SummaryTableBuilder.DesignSection
            Dim s As New Global.HelixPile.SummaryTableBuilder.DesignSection
            For w = 0 To walls - 1
                s.Walls.Add(New Global.HelixPile.StageHelpers.WallModel)
                For k = 0 To stages - 1
                    s.Walls(w).Stages.Add(New Global.HelixPile.StageListHelpers.StageSettings)
                Next
            Next
            Return s
        End Function

        <Fact>
        Public Sub EditStrutWithoutOrdinalDoesNotThrow()
            ' "Edit strut" with no ordinal on a section of seven struts: nothing is picked, no throw.
            Dim s = Section(1, 1)
            For k = 0 To 6
                s.Supports2.Add(New Global.HelixPile.SoilReinforcement.Support With {.Type = 3})
            Next
            Dim r As New Global.HelixPile.VoiceCommands.ReasonData
            r.SupportCodes.Add(Global.HelixPile.DataModels.VoiceCmd_Strut)
            Dim ds = {s}
            Global.HelixPile.CalculationModule.DefaultHandler.HandleEditItem(r, ds, 0, 0)
        End Sub

        <Fact>
        Public Sub WallFrictionResetSkipsWallWithoutTheStageType()
            ' Conventional section, stage check on: of walls 2 and 3 (friction type 5), only wall 2
            ' has a stage of the checked type (26), so wall 3 keeps friction type 5.
            Dim s = Section(4, 3)
            s.UseConventional = True
            For w = 0 To 3
                s.Walls(w).MyWall.DFrictionType = 5
            Next
            s.Walls(2).Stages(2).DriveMethod = 26
            Global.HelixPile.CalculationModule.DefaultHandler.Apply_AASHTO17_GSBTW2_WallFriction(s, True)
            Assert.Equal({1, 5}, {s.Walls(2).MyWall.DFrictionType, s.Walls(3).MyWall.DFrictionType})
        End Sub

        <Fact>
        Public Sub PileFrictionTakesTheCappedLength()
            ' Length 4 above the cap (1 here), coefficient 3, unit system of the base units: 3 * sqrt(1).
            Dim pi As New Global.HelixPile.ProjectInfoHelper.ProjectInfo2 With {.UnitSystem = 4}
            Assert.Equal(3.0, New Global.HelixPile.CalculationModule2.StressCalculator().ReturnVal(4, pi, 3, 0))
        End Sub
    End Class
End Namespace
