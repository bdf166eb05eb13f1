Namespace HelixPile.Tests
    ' Plan drawing of a staged view (PlanDrawing.3.vb), called as the plan view calls it.
    Public Class WaveAndPileAnalysisTests
        <Fact>
        Public Sub StagedAnchorReactionsReadTheLastStateOfAShortActivityList()
            ' The anchor has a state for stage 0 only; the view shows stage 3, so the anchor keeps
            ' its last state (inactive) and nothing is drawn.
            Dim anchor As New Global.HelixPile.AnchorModule2.Anchor()
            anchor.IsActive = {False}
            Dim anchors As New List(Of Global.HelixPile.AnchorModule2.Anchor) From {anchor}
            Dim screen As New Global.HelixPile.GraphDrawing2.GraphSettings With {.XScale = 1000000000000.0, .YScale = 1000000000000.0}
            Dim units As New Global.HelixPile.ProjectInfoHelper.ProjectInfo2
            Dim project As New Global.HelixPile.CountryLookup.ProjectModel()
            Global.HelixPile.PlanDrawing.PlanRenderer.DrawPlan_Anchor_Reactions(3, Nothing, anchors, screen, units, Nothing, 0, 0, True, 0,
                                                                                 Nothing, Nothing, project, False)
        End Sub
    End Class
End Namespace
