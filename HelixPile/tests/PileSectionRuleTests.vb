Namespace HelixPile.Tests
    ' Rules the pile, footing and section jobs rest on, called as the program calls them: the tip
    ' resistance of drilled and CFA shafts in the pile capacity job (PileAnalysisCalculator) and the
    ' rock-socket side resistance of the pile settlement analysis (MOD_Pile_DRILLED.vb,
    ' MOD_Pile_CFA.vb), the Vesic Nq of the helical installation torque (BearingCapacityFactors.vb),
    ' a soil element's footing settlement (MOD_FootingSettlements.vb) and the ACI stress-block factor
    ' of the concrete section capacity (SectionAnalysis.12.vb). Unit system 1 is the US set (ksf,
    ' ksi); in system 2 the drilled-shaft rules take Pa = 100.
    Public Class PileSectionRuleTests
        Private Shared Function Project(unitSystem As Integer) As Global.HelixPile.ProjectInfoHelper.ProjectInfo2
            Dim p As New Global.HelixPile.ProjectInfoHelper.ProjectInfo2
            p.UnitSystem = unitSystem
            Return p
        End Function

        <Fact>
        Public Sub ShaftTipNcFollowsRigidityIndexInSoftClayAndTheShallowFactorBelowThreeDiameters()
            Dim drilled As New Global.HelixPile.MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS
            Dim si = Project(2)
            ' Su/Pa = 0.5 and Es/Su = 300: Ir = 100, Nc = 4/3 (ln 100 + 1) = 7.4736.
            Assert.Equal(7.47356, drilled.FHWA_Nc(15000.0, 50.0, 5.0, si), 4)
            ' Su/Pa = 2.5 keeps Nc = 9; at L/D = 1.5 it takes (2/3)(1 + 1.5/6) = 0.8333: 7.5.
            Assert.Equal(9.0, drilled.FHWA_Nc(15000.0, 250.0, 5.0, si), 9)
            Assert.Equal(7.5, drilled.FHWA_Nc(15000.0, 250.0, 1.5, si), 9)
            ' A CFA shaft at L/D = 0 with the soft clay: 7.4736 * 2/3 = 4.9824.
            Dim cfa As New Global.HelixPile.MOD_Pile_CFA.FHWA_CFA_Methods
            Assert.Equal(4.98237, cfa.FHWA_Nc(15000.0, 50.0, 0.0, si), 4)
        End Sub

        <Fact>
        Public Sub RockSocketSideResistanceScalesWithRootQuAndTheJointFactorOfRqd()
            Dim drilled As New Global.HelixPile.MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS
            Dim si = Project(2)
            ' fsn = Pa C sqrt(qu / Pa) with Pa = 100: C = 0.65, qu = 2500 give 325, times ae of RQD.
            Assert.Equal(325.0, drilled.FHWA_Rock_Fsn(2500.0, 0.65, si, 100.0, False), 9)
            ' RQD 60 with closed joints: ae = 0.6 + 0.25 * 10/20 = 0.725; with open joints 0.55.
            Assert.Equal(235.625, drilled.FHWA_Rock_Fsn(2500.0, 0.65, si, 60.0, False), 9)
            Assert.Equal(178.75, drilled.FHWA_Rock_Fsn(2500.0, 0.65, si, 60.0, True), 9)
        End Sub

        <Fact>
        Public Sub ClayTipResistanceGrowsWithEmbedmentAndIsCappedAt80Ksf()
            Dim drilled As New Global.HelixPile.MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS
            Dim us = Project(1)
            ' z/D = 1: Nc = 6 (1 + 0.2) = 7.2, Su = 2 ksf gives 14.4 ksf.
            Assert.Equal(14.4, drilled.FHWA_1999_qtipClays(1.0, 2.0, us), 9)
            ' z/D = 5: Nc = 9, Su = 10 ksf gives 90, capped at 80.
            Assert.Equal(80.0, drilled.FHWA_1999_qtipClays(5.0, 10.0, us), 9)
        End Sub

        <Fact>
        Public Sub CaltransClayTipUsesTheTableDeepTheIgmRuleAboveFiveKsfAndTheSoftClayFactorShallow()
            Dim drilled As New Global.HelixPile.MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS
            Dim us = Project(1)
            Dim report As New Global.HelixPile.FormulaFormatting.FractionBuilder()
            ' z/D = 4, Su = 0.75 ksf: Nc* = 7.25 between (0.5, 6.5) and (1, 8); qp1 = 5.4375 is below
            ' qp2 = (2/3)(1 + 4/6) * 7.25 * 0.75 = 6.04.
            Assert.Equal(5.4375, drilled.CALTRANS8_Qu_Clays(0.75, 4.0, 1.0, us, report), 9)
            ' z/D = 4, Su = 10 ksf is treated as IGM: 5 Su = 50.
            Assert.Equal(50.0, drilled.CALTRANS8_Qu_Clays(10.0, 4.0, 1.0, us, report), 9)
            ' z/D = 1: Nc* = 7.2; Su = 0.4 ksf takes 0.67: 1.9296; Su = 20 gives 144, capped at 80.
            Assert.Equal(1.9296, drilled.CALTRANS8_Qu_Clays(0.4, 1.0, 1.0, us, report), 9)
            Assert.Equal(80.0, drilled.CALTRANS8_Qu_Clays(20.0, 1.0, 1.0, us, report), 9)
        End Sub

        <Fact>
        Public Sub FootingSoilElementSettlesNothingInTensionAndOnTheCalibratedEurWithinItsPastStress()
            Dim calc As New Global.HelixPile.MOD_FootingSettlements.FootingSettlementCalculator(0.1)
            Dim us = Project(1)
            us.ConvLD = 1
            Dim el As New Global.HelixPile.MOD_FootingSettlements.SimpleSoilCol
            el.sv = 100 : el.svPast = 200 : el.Eur = 10000 : el.DL = 0.5 : el.v = 0.3
            Dim noLimit As Boolean = False
            ' 100 + 50 stays below the past 200: 50 * 0.5 / 10000 = 0.0025, times the Poisson
            ' calibration at v = 0.3 (-74.691 v^4 + 99.759 v^3 - 49.744 v^2 + 9.0537 v + 0.5954 = 0.92305).
            Assert.Equal(0.00230761, calc.ElementSettlement(el, 50.0, us, Nothing, noLimit, 0, 0.0, Nothing), 8)
            ' An unloading that leaves the element in tension settles nothing.
            Assert.Equal(0.0, calc.ElementSettlement(el, -150.0, us, Nothing, noLimit, 0, 0.0, Nothing))
        End Sub

        <Fact>
        Public Sub VesicNqIsTheReissnerFactorUsedByTheInstallationTorque()
            ' Nq = e^(pi tan phi) tan^2(45 + phi/2): 18.40 at 30 degrees, 1 at 0.
            Assert.Equal(18.4011, Global.HelixPile.MOD_BearingCapacityFactors.BearingCapacityFactors.Vesic_Nq(Math.PI / 6), 3)
            Assert.Equal(1.0, Global.HelixPile.MOD_BearingCapacityFactors.BearingCapacityFactors.Vesic_Nq(0.0), 9)
        End Sub

        <Fact>
        Public Sub HansenNgTakesNqLessOne()
            ' 1.8 (Nq - 1) tan phi at 30 degrees: 1.8 * 17.4011 * 0.57735 = 18.0839.
            Assert.Equal(18.0839, Global.HelixPile.MOD_BearingCapacityFactors.BearingCapacityFactors.Hansen_Ng(Math.PI / 6), 3)
        End Sub

        <Fact>
        Public Sub AciStressBlockBeta1Is085UpTo4KsiThenDropsToAFloorOf065()
            Dim state As New Global.HelixPile.SectionAnalysis.SectionState
            Dim us = Project(1)
            ' 0.85 - 0.05 (f'c - 4 ksi): 3 ksi gives 0.85 (capped), 6 ksi 0.75, 10 ksi 0.55 raised to 0.65.
            Assert.Equal(0.85, state.ACI_ReturnB1(3.0, us), 9)
            Assert.Equal(0.75, state.ACI_ReturnB1(6.0, us), 9)
            Assert.Equal(0.65, state.ACI_ReturnB1(10.0, us), 9)
        End Sub

        <Fact>
        Public Sub Ec7TipOfPileType6TakesAlphaP08()
            ' CPT tip resistance (MOD_CPT_EC7_Methods.vb), type 6, no enlarged base, phi 0, L/D 1:
            ' 0.5 * (0.8 * 0.5) * ((10000 + 8000) / 2 + 6000) = 3000, below the 15000 cap.
            Dim ec7 As New Global.HelixPile.MOD_CPT_EC7_Methods.CPT_EC7_Method
            Assert.Equal(3000.0, ec7.Return_qUlt(6, 0, 10000.0, 8000.0, 6000.0, Project(2), 0.0, 1.0, 0.0, 0.3, 0.3), 9)
        End Sub

        <Fact>
        Public Sub DuctileIronPileFactorRunsFromLowAt10ThroughAverageAt50ToHighAt90Percent()
            ' MOD_CPT_DUCTILE_IRON_PILES.vb: low 50, average 60, high 70; 30% lies halfway to low.
            Dim dip As New Global.HelixPile.MOD_CPT_DUCTILE_IRON_PILES.CPT_DIP_TRM_Piles
            Assert.Equal(50.0, dip.ReturnValBetweenLowAveHigh(50.0, 60.0, 70.0, 10.0), 9)
            Assert.Equal(55.0, dip.ReturnValBetweenLowAveHigh(50.0, 60.0, 70.0, 30.0), 9)
            Assert.Equal(60.0, dip.ReturnValBetweenLowAveHigh(50.0, 60.0, 70.0, 50.0), 9)
            Assert.Equal(70.0, dip.ReturnValBetweenLowAveHigh(50.0, 60.0, 70.0, 90.0), 9)
        End Sub
    End Class
End Namespace
