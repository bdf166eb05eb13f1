''' <summary>
''' Jobs 3 and 4: a linear-elastic rectangular fiber section (E = 1000, b = 0.2 along y, h = 0.4
''' along z) and the beam elements built on it.
''' </summary>
Public Class SectionAndBeamTests
    Const A As Double = 0.08
    Const Iy As Double = 0.2 ^ 3 * 0.4 / 12   ' sum of A*y^2
    Const Iz As Double = 0.2 * 0.4 ^ 3 / 12   ' sum of A*z^2

    Shared Function Section() As FiberSection
        Dim s As New FiberSection(1.0)
        s.addRectanglePatch(New uniaxialMultilinearElastic(1, {-1.0, 0.0, 1.0}, {-1000.0, 0.0, 1000.0}), -0.1, -0.2, 0.1, 0.2, 40, 80)
        s.calculateCentroid()
        Return s
    End Function

    <Fact>
    Public Sub SectionStrainsGiveAxialForceMomentsAndTorque()
        Dim s(3) As Double
        Section().calculateStress({0.001, 0.01, 0.02, 0.5}, s)
        Assert.Equal(1000 * A * 0.001, s(0), 6)
        Assert.InRange(s(1) / (1000 * Iy * 0.01), 0.999, 1.0)
        Assert.InRange(s(2) / (1000 * Iz * 0.02), 0.999, 1.0)
        Assert.Equal(0.5, s(3), 9)
    End Sub

    <Fact>
    Public Sub Beam2DGivesEulerBernoulliStiffnessAndResistingForces()
        Dim beam As New DispBeam2Dex(New node2d With {.nodeId = 1, .x = 0, .y = 0}, New node2d With {.nodeId = 2, .x = 2, .y = 0}, Section(), 1.0, 0.0, 5, 0)
        Dim K As New DenseMatrix(6, 6)
        beam.calculateStiffnessElastic(K)
        Dim EI = 1000 * Iz
        Assert.Equal(1000 * A / 2, K(0, 0), 4)
        Assert.InRange(K(1, 1) / (12 * EI / 8), 0.999, 1.0)
        Assert.InRange(K(2, 2) / (4 * EI / 2), 0.999, 1.0)
        Assert.InRange(K(2, 5) / (2 * EI / 2), 0.999, 1.0)
        ' Tip deflection 0.01 at node j: shear 12EI/L^3*0.01 and the fixed-end moments 6EI/L^2*0.01.
        Dim du As New DenseMatrix(6, 1)
        du(4, 0) = 0.01
        Dim Fin As New DenseMatrix(6, 1)
        beam.calculateForce(du, Fin)
        Assert.Equal((K * du)(4, 0), Fin(4, 0), 9)
        Assert.Equal((K * du)(2, 0), Fin(2, 0), 9)
        beam.update()
        Assert.Equal(Fin(4, 0), beam.returnForceContributiontoDOF(2, 1), 9)
        Assert.Equal(0.0, beam.getMassMatrix(0, 0))
    End Sub

    <Fact>
    Public Sub Beam3DGivesStiffnessForcesLumpedMassAndNoDamping()
        Dim beam As New DispBeam3D(New node2d With {.nodeId = 1}, New node2d With {.nodeId = 2, .x = 2}, Section(), 0.0, 3.0, 5, 0)
        Dim K As New DenseMatrix(12, 12)
        beam.calculateStiffnessElastic(K)
        Assert.Equal(1000 * A / 2, K(0, 0), 4)
        Assert.InRange(K(1, 1) / (12 * 1000 * Iy / 8), 0.999, 1.0)
        Assert.InRange(K(2, 2) / (12 * 1000 * Iz / 8), 0.999, 1.0)
        Assert.Equal(0.5, K(3, 3), 5)
        Dim du As New DenseMatrix(12, 1)
        du(6, 0) = 0.001 : du(8, 0) = 0.01
        Dim Fin As New DenseMatrix(12, 1), Kt As New DenseMatrix(12, 12)
        beam.calculateStiffnessForce(du, Kt, Fin)
        Assert.Equal((K * du)(6, 0), Fin(6, 0), 9)
        Assert.Equal((K * du)(8, 0), Fin(8, 0), 9)
        Assert.Equal(K(8, 8), Kt(8, 8), 9)
        ' Lumped mass rho*L/2 = 3 on each translational dof, none on rotations.
        Assert.Equal(3.0, beam.getMassMatrix(7, 7))
        Assert.Equal(0.0, beam.getMassMatrix(4, 4))
        Assert.Equal(0.0, beam.getDampingMatrix(0, 0))
    End Sub
End Class
