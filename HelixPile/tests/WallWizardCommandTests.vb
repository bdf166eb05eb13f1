Namespace HelixPile.Tests
    ' Wall commands of the command handler (CalculationModule.5 and .13): the wall
    ' reinforcement change over all walls and the left and right slope commands.
    Public Class WallWizardCommandTests
        <Fact>
        Public Sub CommandsOnAllWallsReachTheSecondWall()
            ' All walls (-1): wall 0 is of a type without reinforcement, wall 1 of one with it.
            ' The rebar amount 5 (command code 3345) reaches wall 1's bottom bars, and the
            ' support spacing 3 reaches the anchor on wall 1 as well as the one on wall 0.
            Dim saved = Global.HelixPile.WallTypeCatalog.WallTypeClasses
            Try
                Global.HelixPile.WallTypeCatalog.WallTypeClasses = {New Global.HelixPile.WallTypeCatalog.WallTypeClass With {.UseReinforcement = False},
                                                                     New Global.HelixPile.WallTypeCatalog.WallTypeClass With {.UseReinforcement = True}}
                Dim s As New Global.HelixPile.SummaryTableBuilder.DesignSection
                Dim project As New Global.HelixPile.CountryLookup.ProjectModel With {.DesignSections = {s}}
                project.Walls = {New Global.HelixPile.WallDesign.Wall With {.WallTypeClassIndex = 0}, New Global.HelixPile.WallDesign.Wall With {.WallTypeClassIndex = 1}}
                For w = 0 To 1
                    s.Walls.Add(New Global.HelixPile.StageHelpers.WallModel)
                    s.Walls(w).MyWall.MyWallIndex = w
                Next
                ' A bare section (its constructor reads the project's rebars) with bottom bars.
                Dim di As Global.HelixPile.SectionModule.ConcreteSection = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Global.HelixPile.SectionModule.ConcreteSection))
                di.RSbot = {New Global.HelixPile.SectionModule.RebarGroup}
                project.Walls(1).Diaphragm = {di}
                Dim cmd As New Global.HelixPile.VoiceCommands.ReasonData
                cmd.OrderNumbers.Add(3345 Mod 256 + 1) : cmd.NumericValues.Add(5)
                Call New Global.HelixPile.CalculationModule.CommandHandler().ChangeWallReinforcement(0, -1, project, cmd)
                Assert.Equal(5.0, di.RSbot(0).Position2)
                For w = 0 To 1
                    s.Supports2.Add(New Global.HelixPile.SoilReinforcement.Support With {.WallIndex = w, .WallIndexEnd = -1})
                Next
                cmd.NumericValues(0) = 3
                Call New Global.HelixPile.CalculationModule.CommandHandler().ChangeSupportSpacingHorizontal(0, -1, project, cmd)
                Assert.Equal({3.0, 3.0}, {s.Supports2(0).Spacing, s.Supports2(1).Spacing})
            Finally
                Global.HelixPile.WallTypeCatalog.WallTypeClasses = saved
            End Try
        End Sub

        <Fact>
        Public Sub SlopeCommandsEndTheGroundOnTheWallAndTheFarEdge()
            ' Wall at 0, left ground (-20, 5) to (0, 5), right ground (1, 0) to (20, 0), slope 0:
            ' the left ground still ends on the wall at 5 and the right one at its far edge at 0.
            Dim s As New Global.HelixPile.SummaryTableBuilder.DesignSection
            s.Walls.Add(New Global.HelixPile.StageHelpers.WallModel)
            Dim st As New Global.HelixPile.StageListHelpers.StageSettings
            st.LeftSurface = {New Global.HelixPile.GraphDrawing2.DataPoint With {.X = -20, .Y = 5}, New Global.HelixPile.GraphDrawing2.DataPoint With {.Y = 5}}
            st.RightSurface = {New Global.HelixPile.GraphDrawing2.DataPoint With {.X = 1}, New Global.HelixPile.GraphDrawing2.DataPoint With {.X = 20}}
            Dim h As New Global.HelixPile.CalculationModule.CommandHandler
            h.SetLeftSlope(st, 0.0, True, s, 0, 5.0)
            h.SetRightSlope(st, 0.0, True, s, 0, 0.0)
            Assert.Equal({0.0, 5.0}, {st.GetSurfaceELleftX, st.GetSurfaceELleft})
            Assert.Equal({20.0, 0.0}, {st.RightSurface(st.RightSurface.GetUpperBound(0)).X, st.GetRightLimitEL})
        End Sub
    End Class
End Namespace
