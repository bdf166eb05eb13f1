Namespace HelixPile.Tests
    ' A wall element's axial envelope over its stages, the search for the stage whose ground
    ' levels tell whether the element is secondary, and the stage-zero code settings handed to
    ' the later stages of every wall.
    Public Class WallElementStageTests
        Private Shared Function Section(walls As Integer, stages As Integer) As Global.HelixPile.SummaryTableBuilder.DesignSection
            Dim s As New Global.HelixPile.SummaryTableBuilder.DesignSection
            For w = 0 To walls - 1
                Dim wall As New Global.HelixPile.StageHelpers.WallModel
                For k = 0 To stages - 1
                    Dim st As New Global.HelixPile.StageListHelpers.StageSettings
                    st.LeftSurface = {New Global.HelixPile.GraphDrawing2.DataPoint With {.Y = 0}}
                    st.RightSurface = {New Global.HelixPile.GraphDrawing2.DataPoint With {.Y = 0}}
                    wall.Stages.Add(st)
                Next
                s.Walls.Add(wall)
            Next
            Return s
        End Function

        <Fact>
        Public Sub AxialMinimumEnvelopeKeepsTheCompressiveExtreme()
            ' One stage, axial forces -5 and -2 at the two points: the stage minimum and the
            ' overall minimum are -5, the maximum stays 0.
            Dim el As New Global.HelixPile.BeamDrawing.WallElement
            el.ResetResultElements(1, 0)
            el.AxialForce(0, 0) = -5 : el.AxialForce(1, 0) = -2
            el.Calculate_ResultEnvelope(el, Section(1, 1), True, False)
            Assert.Equal({-5.0, -5.0, 0.0}, {el.AxialForceMin(0), el.MaxAxial, el.Pmax})
        End Sub

        <Fact>
        Public Sub SecondaryCheckWithBracedFramesUpToTheLastStage()
            ' Two active stages, both with the braced-frame wall type (13): the search stops at the
            ' last stage and reads its ground levels (0), so an element from 5 down to 0 is secondary.
            Dim el As New Global.HelixPile.BeamDrawing.WallElement With {.Top = 5, .Bottom = 0, .WallIndex = 0}
            el.IsActive = {True, True} : el.WallProperty = {0, 0}
            Dim walls = {New Global.HelixPile.WallDesign.Wall With {.WallType = 13}}
            Assert.True(el.IsSecondaryElement(Section(1, 2), walls))
        End Sub

        <Fact>
        Public Sub StageZeroCodesReachTheLaterStagesOfTheFirstWall()
            ' Wall 0 stage 0 lists two codes, its stage 1 one other code: after the hand-over stage 1
            ' of wall 0 lists two codes, as do both stages of wall 1, and stage 0 keeps its two.
            Dim s = Section(2, 2)
            s.Walls(0).Stages(0).MultCode.Add(New Global.HelixPile.StageListHelpers.SoilCodeEntry With {.Enabled = True})
            s.Walls(0).Stages(0).MultCode.Add(New Global.HelixPile.StageListHelpers.SoilCodeEntry)
            s.Walls(0).Stages(1).MultCode.Add(New Global.HelixPile.StageListHelpers.SoilCodeEntry)
            Global.HelixPile.SoilSpringSetup.PassZeroStageMultipleCodeSettingsToAllStages(s)
            Assert.Equal({2, 2, 2, 2}, {s.Walls(0).Stages(0).MultCode.Count, s.Walls(0).Stages(1).MultCode.Count,
                                        s.Walls(1).Stages(0).MultCode.Count, s.Walls(1).Stages(1).MultCode.Count})
        End Sub
    End Class
End Namespace
