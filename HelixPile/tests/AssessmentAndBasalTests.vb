Namespace HelixPile.Tests
    ' Damage assessment limits: a limit range keeps the active flag it is built with, so the
    ' displacement lookups of an action level set and a pipe's damage category see it; and the
    ' topographic alert level looks the total displacement up in the total limits.
    Public Class AssessmentAndBasalTests
        Private Shared Function Range(active As Boolean, kind As Integer, low As Double, high As Double) As Global.HelixPile.AssessmentData.LimitRange
            Dim r As New Global.HelixPile.AssessmentData.LimitRange(active, kind)
            r.ValMin = low
            r.ValMax = high
            Return r
        End Function

        <Fact>
        Public Sub HorizontalLookupFindsTheLevelWhoseActiveLimitsHoldTheValue()
            ' One action level, horizontal limits active from 0 to 10: a horizontal displacement
            ' of 5 finds that level.
            Dim levels As New Global.HelixPile.AssessmentData.DamageActionLevelSet
            Dim level As New Global.HelixPile.AssessmentData.DamageActionLevel With {.CAT = 1}
            level.HorizontalDisplacementLimits = Range(True, 1, 0, 10)
            levels.ActionLevels.Add(level)
            Assert.Same(level, levels.ReturnHorizontalDisplacementLimitFromValue(5.0))
        End Sub

        <Fact>
        Public Sub PipeStrainAboveAnActiveLimitTakesTheProfileCategory()
            ' A pipe profile of category 1 with tensile strain limits 0 to 0.0003 (built active,
            ' kind 5): a strain of 0.001 lies above them and gives category 1, not the 3 of an
            ' inactive limit.
            Dim profile As New Global.HelixPile.DamageModels.DamageProfileSet With {.Category = 1}
            profile.TensileStrainLimits = Range(True, 5, 0, 0.0003)
            Assert.Equal(1.0, profile.ReturnCatSimple(profile.TensileStrainLimits, 0.001))
        End Sub

        <Fact>
        Public Sub TopographicAlertLevelLooksTheTotalDisplacementUpInTheTotalLimits()
            ' Level A (category 1): horizontal limits 0 to 10 active, total limits inactive.
            ' Level B (category 7): horizontal limits inactive, total limits 0 to 100 active.
            ' Horizontal 3, axial 4, settlement 0: the total displacement falls in B's total
            ' limits, so the alert level is 7.
            Dim levels As New Global.HelixPile.AssessmentData.DamageActionLevelSet
            Dim a As New Global.HelixPile.AssessmentData.DamageActionLevel With {.CAT = 1}
            a.HorizontalDisplacementLimits = Range(True, 1, 0, 10)
            a.TotalDisplacementLimits = Range(False, 3, 0, 100)
            Dim b As New Global.HelixPile.AssessmentData.DamageActionLevel With {.CAT = 7}
            b.HorizontalDisplacementLimits = Range(False, 1, 0, 10)
            b.TotalDisplacementLimits = Range(True, 3, 0, 100)
            levels.ActionLevels.Add(a)
            levels.ActionLevels.Add(b)
            Assert.Equal(7, levels.ReturnAlertMaxLevelTopo(3.0, 4.0, 0.0))
        End Sub
    End Class
End Namespace
