Namespace HelixPile.Tests
    ' The wall solver's spring and span rules (SoilSpringSetup), called as the FEM and cantilever
    ' solutions call them. Elevations run down the wall, node 0 at the top.
    Public Class SpringPressureTests
        Private Shared Function Wall(elevations() As Double, stages As Integer) As Global.HelixPile.WallAnalysis.WallSolver
            Dim w As New Global.HelixPile.WallAnalysis.WallSolver
            w.RedimWallResults(stages - 1, elevations.Length - 1)
            For k = 0 To elevations.Length - 1
                w.RES.ElementLengths(k) = elevations(k)
                w.RES.EL(k) = elevations(k)
            Next
            Return w
        End Function

        <Fact>
        Public Sub FixedLevelCorrectionLeavesTheMomentAboveTheFixedLevel()
            ' Fixed level at node 3 (EL 6), bottom at node 5 (EL 2). The bottom moment 10 is brought
            ' in linearly from 0 at the fixed level: 5 at EL 4, 10 at EL 2; node 2 above is elastic.
            Dim w = Wall({12, 10, 8, 6, 4, 2}, 1)
            Dim m(5) As Double
            Dim fixedNode As Integer = 3, bottomNode As Integer = 5
            Global.HelixPile.SoilSpringSetup.Recorrect_Fixed_FEM_M(m, w, fixedNode, bottomNode, 0.0, 10.0)
            Assert.Equal({0.0, 0.0, 0.0, 0.0, 5.0, 10.0}, m)
        End Sub

        <Fact>
        Public Sub WallBentByAMomentDeflectsMoreTowardsItsTop()
            ' No slope, shear or pressure: only the bending moment on each element moves the wall.
            Dim w = Wall({6, 4, 2, 0}, 1)
            For k = 0 To 3
                w.FlexuralStiffness(k, 0) = 1
            Next
            Dim defl(3), rot(3), slope(3), moment(3), shear(3), shearJ(3), pA(3), pB(3), lineLoads(3) As Double
            For k = 0 To 3
                moment(k) = 6
            Next
            Global.HelixPile.SoilSpringSetup.Place_CantDeflections(0, w, defl, rot, slope, moment, shear, shearJ, pA, pB, lineLoads,
                                                                    New Global.HelixPile.ProjectInfoHelper.ProjectInfo2, New Global.HelixPile.WallAnalysis.RetainingWall)
            Assert.NotEqual(0.0, defl(2))
            Assert.True(Math.Abs(defl(1)) > Math.Abs(defl(2)))
            Assert.True(Math.Abs(defl(0)) > Math.Abs(defl(1)))
        End Sub

        <Fact>
        Public Sub RangePressuresTakeTheNetWaterAsTheNodePressureDoes()
            ' A node under water with ditch -1 and the net water 30 - 10 taken with its factor: the
            ' range routine must give the node routine's totals.
            Dim w = Wall({4, 2, 0}, 1)
            w.Sact = 0.6 : w.Spass = 2.5 : w.Swater = 1.0 : w.Spacing = 1.0
            w.WaterPressureO(1, 0) = 30 : w.WaterPressureP(1, 0) = 10
            Dim sa, sg As Double
            Global.HelixPile.SoilSpringSetup.Place_TotalWAtI(0, w, 1, sa, sg, 3.0, -1, 1.5, 0.8, True)
            Dim sat(2), sgt(2) As Double
            Global.HelixPile.SoilSpringSetup.Place_TotalPresI1toI2(0, w, 1, 1, sat, sgt, 3.0, -1, 1.5, 0.8, True)
            Assert.NotEqual(0.0, sa)
            Assert.Equal(sa, sat(1), 9)
            Assert.Equal(sg, sgt(1), 9)
        End Sub

        <Fact>
        Public Sub SpringsSolvedAtTheWaterLevelGiveBackTheAskedReaction()
            ' Node 1 sits exactly at the water level, where side B takes Sact and Spass while side A
            ' keeps Spacing. Solving the passive springs for reactions 5 and 12 and reading the soil
            ' load back must give -5 and -12.
            Dim w = Wall({4, 2, 0}, 1)
            w.Sact = 0.6 : w.Spass = 2.5 : w.Spacing = 1.0
            Dim ak(2), al(2), am(2), ao(2), akn(2), aln(2), amn(2), aon(2) As Double
            ak(1) = 3 : al(1) = 4
            amn(1) = 1000000000.0 : aon(1) = 1000000000.0
            Global.HelixPile.SoilSpringSetup.Place_RsoilAtIforW(0, w, 1, 5.0, 12.0, 2.0, -1, ak, al, am, ao, akn, aln, amn, aon)
            Dim sa, sg As Double
            Global.HelixPile.SoilSpringSetup.Place_SOILWAtI(0, w, 1, sa, sg, 2.0, -1)
            Assert.Equal(-5.0, sa, 9)
            Assert.Equal(-12.0, sg, 9)
        End Sub

        <Fact>
        Public Sub PointLoadAtMidspanGivesEqualFixedEndMomentsAtBothEnds()
            ' One span from EL 10 to EL 0 with a single point load 12 at EL 5 and no distributed
            ' load: the end moments P a b^2 / L^2 and P a^2 b / L^2 are equal, of opposite sign.
            Dim w = Wall({10, 5, 0}, 1)
            Dim none(2), q(2) As Double
            q(1) = 12
            Dim top As Double = Global.HelixPile.SoilSpringSetup.CalculateMomentIntegralOne(0, none, none, q, 0, 2, w, New Global.HelixPile.WallAnalysis.RetainingWall)
            Dim bottom As Double = Global.HelixPile.SoilSpringSetup.CalculateMomentIntegralTwo(0, none, none, q, 0, 2, w)
            Assert.NotEqual(0.0, bottom)
            Assert.Equal(-bottom, top, 9)
        End Sub
    End Class
End Namespace
