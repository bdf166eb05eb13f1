Namespace HelixPile.Tests
    ' Rules of the pile settlement and lateral analysis jobs, called as the program calls them: the
    ' point of a load-settlement curve where it reaches a criterion slope (FindPYatSlope in
    ' modPile_Acceptance_Criteria_Object.vb) and the turn of a lateral pile's results into plan
    ' axes (PileModel.updateGlobalStresses in PileAnalysisModule2.14.vb).
    Public Class PileSettlementRuleTests
        <Fact>
        Public Sub CurveWhoseFirstSegmentMeetsTheSlopeGivesItsStartPoint()
            ' Settlement 0, 1, 3 under loads 0, 10, 20: the first segment's slope 0.1 already
            ' passes the criterion slope 0.05, so the point found is the curve's start.
            Dim curve As New Global.HelixPile.MOD_HelicalPileResults.PYresponse
            curve.P = {0.0, 10.0, 20.0}
            curve.y = {0.0, 1.0, 3.0}
            Dim y, p As Double
            Assert.True(New Global.HelixPile.FailureCriteria.CriterionSettings().FindPYatSlope(curve, 0.05, y, p))
            Assert.Equal(0.0, y, 9)
            Assert.Equal(0.0, p, 9)
        End Sub

        <Fact>
        Public Sub HorizontalReactionKeepsItsSizeWhenTurnedIntoPlanAxes()
            ' A reaction of 3 and 4 on the pile's own axes is 5 in size; turned through the pile's
            ' plan angle it stays 5, whatever that angle is.
            Dim point As New Global.HelixPile.MOD_HelicalPileResults.StressPoint
            ReDim point.PYpileRES(0)
            point.PYpileRES(0).HReaction_XX = 3.0
            point.PYpileRES(0).HReaction_YY = 4.0
            Call New Global.HelixPile.PileAnalysisModule2.PileModel().updateGlobalStresses(point)
            Dim r = point.PYpileRES(0)
            Assert.Equal(5.0, Math.Sqrt(r.HReaction_XX_global ^ 2 + r.HReaction_YY_global ^ 2), 9)
        End Sub
    End Class
End Namespace
