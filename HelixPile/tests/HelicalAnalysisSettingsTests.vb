Namespace HelixPile.Tests
    ' Rules of the helical pile analysis settings: the AS2159 testing benefit factor K of the
    ' geotechnical reduction factor (MOD_HelicalPileAnalysisSettings.7.vb), and the recommended
    ' non-helical methods applied to the settings (MOD_HelicalPileAnalysisSettings.5.vb) and to
    ' every stage (Helical_Pile.2.vb, SummaryTableBuilder.50.vb).
    Public Class HelicalAnalysisSettingsTests

        <Fact>
        Public Sub TestingFactorTakesThePercentageOfTestedPiles()
            Dim s As New Global.HelixPile.MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings()
            s.PileTestingMethod = 2 ' static
            ' K = 1.33 p / (p + 3.3) with p in percent: 10 % gives 1.0, 1 % gives 1.33 / 4.3.
            Assert.Equal(1.0, s.Return_KtestingAS2159(10.0), 9)
            Assert.Equal(1.33 / 4.3, s.Return_KtestingAS2159(1.0), 9)
        End Sub

        <Fact>
        Public Sub RecommendedMethodsKeepTheStageSettingsForAnUnlistedInstallMethod()
            Dim pile As New Global.HelixPile.MOD_Helical.Helical_Pile
            pile.GeneralType = 0
            pile.PileInstallMethod = 0
            Dim h As New Global.HelixPile.MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings()
            h.BearingCapacityFormulation = 3
            h.Shaft_Friction_Method = 2
            h.MyTB.Adhesion_Mode = 3
            h.ApplyRecommendedNHmethods(h, False, 0)
            Assert.Equal(3, h.BearingCapacityFormulation)
            Assert.Equal(2, h.Shaft_Friction_Method)
            Assert.Equal(3, h.MyTB.Adhesion_Mode)
            pile.ApplyRecommendedNHmethods(h)
            Assert.Equal(3, h.BearingCapacityFormulation)
            Assert.Equal(2, h.Shaft_Friction_Method)
            Assert.Equal(3, h.MyTB.Adhesion_Mode)
            Assert.True(pile.RecommendedNHmethodsAreSame(h))
        End Sub

    End Class
End Namespace
