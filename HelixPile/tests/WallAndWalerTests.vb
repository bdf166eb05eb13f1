Namespace HelixPile.Tests
    ' The wall's bending stiffness (EI per node, node 0 at the top) as the wall analysis sets it
    ' up: a pile added to a stage lays its EI over its own nodes on top of the base wall's, and a
    ' secant pile's EI is one mean value over the pile's length; and the cracked inertia of a
    ' secant pile section.
    Public Class WallAndWalerTests
        Private Shared Function Solver(nodes As Integer, baseEI As Double) As Global.HelixPile.WallAnalysis.WallSolver
            Dim s As New Global.HelixPile.WallAnalysis.WallSolver
            Dim lastStage As Integer = 0, lastNode As Integer = nodes - 1
            s.RedimWallResults(lastStage, lastNode)
            For k = 0 To lastNode
                s.RES.ElementLengths(k) = -k
                s.RES.EL(k) = -k
                s.FlexuralStiffness(k, 0) = baseEI
            Next
            Return s
        End Function

        <Fact>
        Public Sub AddedCustomWallAddsItsStiffnessOnlyOverItsOwnNodes()
            ' Base wall EI 100 on nodes 0 to 4; a custom wall (I 2, E 10: EI 20) added over nodes
            ' 1 to 3 gives 120 there and leaves 100 at nodes 0 and 4.
            Dim s = Solver(5, 100)
            Dim added As New Global.HelixPile.WallDesign.Wall
            added.WallType = 6
            added.UserBeams = {New Global.HelixPile.UnitConversions.UserBeam With {.MomentOfInertia = 2, .ElasticModulus = 10}}
            Dim section As New Global.HelixPile.SummaryTableBuilder.DesignSection
            Dim moments(4) As Double
            Dim units As Integer = 1, cohesionless As Boolean = False, wallNo As Integer = 0
            Dim project As Global.HelixPile.CountryLookup.ProjectModel = Nothing
            Dim lastNode As Integer = 3
            Global.HelixPile.WallDesign.SetUpWallEI_WithAddition(s, 0, moments, units, section, added, cohesionless, wallNo, project, 1, lastNode, True)
            Assert.Equal({100.0, 120.0, 120.0, 120.0, 100.0}, Enumerable.Range(0, 5).Select(Function(k) s.FlexuralStiffness(k, 0)).ToArray())
        End Sub

        <Fact>
        Public Sub AddedSecantPileAddsItsStiffnessOverItsOwnNodesOnly()
            ' Base EI 100 on nodes 0 to 4; a secant pile with a bare steel section (Esteel 2, Ixx
            ' 10: EI 20 a node) added over nodes 1 to 3 averages to 20 over those three nodes and
            ' adds to the base there: 120; nodes 0 and 4 keep 100.
            Dim s = Solver(5, 100)
            Dim pile As New Global.HelixPile.WallDesign.Wall
            pile.WallType = 2
            pile.Esteel = 2
            pile.Beam.Type = -1
            pile.Beam.Ixx = 10
            Dim info As New Global.HelixPile.ProjectInfoHelper.ProjectInfo2
            Dim moments(4) As Double
            Dim units As Integer = 1
            Global.HelixPile.WallDesign.SetUpSecantPileEI(s, 0, moments, 1, 3, units, info, pile, Nothing, True)
            Assert.Equal({100.0, 120.0, 120.0, 120.0, 100.0}, Enumerable.Range(0, 5).Select(Function(k) s.FlexuralStiffness(k, 0)).ToArray())
        End Sub

        <Fact>
        Public Sub CrackedSecantInertiaTakesTheSteelAreaTimesTheSquaredOffset()
            ' Equal moduli, flange 48, web as wide as the section (1), depth 4: the neutral axis is
            ' the root of 48 x^2 + 8 x - 16 = 0, x = 0.5. Steel Ix 10 and area 2 sit 2 - 0.5 = 1.5
            ' from it: 10 + 2 * 1.5^2 = 14.5, plus the compression block 48 * 0.5^3 / 3 = 2.
            Dim icr = Global.HelixPile.WallDesign.ICrack_SecantWall(48, 4, 0.5, 1, 10, 2, 1, 1, 1)
            Assert.Equal(16.5, icr, 9)
        End Sub
    End Class
End Namespace
