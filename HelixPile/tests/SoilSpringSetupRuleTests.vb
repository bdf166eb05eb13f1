Namespace HelixPile.Tests
    ' The wall friction angle taken from the wall's settings, the lateral load a surcharge puts on
    ' the springs across the wall, and the lateral stress from a buried point load (Mindlin), as
    ' the spring setup calls them.
    Public Class SoilSpringSetupRuleTests
        <Fact>
        Public Sub FixedWallFrictionAngleIsTakenFromDegreesToRadians()
            ' Friction type 2 takes DFR in degrees: 30 degrees on the active side is pi / 6.
            Dim wall As New Global.HelixPile.WallAnalysis.RetainingWall
            wall.DFrictionType = 2
            wall.DFR = 30
            Dim phi As Double = 0.5, theta As Double = Math.PI / 2, sinDw As Double
            Dim delta As Double = Global.HelixPile.SoilSpringSetup.Return_WallFriction(phi, wall, theta, sinDw, True, False)
            Assert.Equal(Math.PI / 6, delta, 9)
            Assert.Equal(Math.Sin(theta - Math.PI / 6), sinDw, 9)
        End Sub

        <Fact>
        Public Sub LoadRightOfTheWallAtTheGroundNodeActsThroughTheLowerPassiveSpring()
            ' At the ground node the upper passive spring (A) is off and the lower one (B) is on, as
            ' the spring setup marks them. The right-of-wall stress of the lower side (10, Ko 0.5)
            ' takes 5 off SurchargeL; the upper side's goes to SurchargeK through spring A (off).
            Dim solver As New Global.HelixPile.WallAnalysis.WallSolver
            ReDim solver.SurchargeK(0, 0), solver.SurchargeL(0, 0)
            solver.ActiveSpringsA = {Spring(True, 0.4)}
            solver.ActiveSpringsB = {Spring(True, 0.4)}
            solver.PassiveSpringsA = {Spring(False, 0.5)}
            solver.PassiveSpringsB = {Spring(True, 0.5)}
            Dim stage As New Global.HelixPile.StageListHelpers.StageSettings
            stage.AnalysisMethod = 1
            Dim left() As Double = {0.0}, leftInc() As Double = {0.0}
            Dim rightLower() As Double = {10.0}, rightUpper() As Double = {10.0}
            Dim iLP As Integer = 0, first As Integer = 0, last As Integer = 0
            Global.HelixPile.SoilSpringSetup.MseCalculator.Surcharge_ApplySVE_toQ(solver, iLP, stage, left, leftInc, rightLower, rightUpper, first, last)
            Assert.Equal(-5.0, solver.SurchargeL(0, 0), 9)
            Assert.Equal(0.0, solver.SurchargeK(0, 0), 9)
        End Sub

        Private Shared Function Spring(active As Boolean, ko As Double) As Global.HelixPile.SoilMath.SoilData2
            Dim s As New Global.HelixPile.SoilMath.SoilData2
            s.IsActive = {active}
            s.Ko = {ko}
            Return s
        End Function

        <Fact>
        Public Sub MindlinLateralStressBesideABuriedLoadAtItsOwnDepthIsSmall()
            ' A load of 100 buried 5 below the ground and a point 1 beside it at the same depth: the
            ' terms of the load itself vanish there, and only the small terms of its image above the
            ' ground remain (about 0.16).
            Dim py As Double = 100, zSur As Double = 0, xL As Double = 0, yL As Double = 0, zL As Double = -5
            Dim xC As Double = 1, yC As Double = 0, zC As Double = -5, theta As Double = 0
            Dim sx As Double = Global.HelixPile.MOD_ElasticitySurcharges.ElasticityEquations.Point_Load_Mindlin_Sx_3D(py, zSur, xL, yL, zL, xC, yC, zC, 0.3, theta)
            Assert.InRange(sx, 0.1, 0.2)
        End Sub
    End Class
End Namespace
