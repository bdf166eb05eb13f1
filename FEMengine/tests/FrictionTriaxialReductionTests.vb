''' <summary>
''' Jobs 5 to 7: interface friction, the triaxial driver and the reduced model.
''' </summary>
Public Class FrictionTriaxialReductionTests
    Shared Function Slip(law As Object, dn As Double, dt As Double) As Double()
        Dim Sn As New DenseMatrix(2, 1), Dep As New DenseMatrix(2, 2)
        law.CalculationDepSnPlaneStrain(DenseMatrix.OfColumnMajor(2, 1, {dn, dt}), Dep, Sn)
        Return Sn.ToColumnMajorArray()
    End Function

    <Fact>
    Public Sub InterfaceShearIsCappedByTheFrictionLimit()
        ' Kt = 100, Kn = 1000, phi = 30 degrees; the law takes h = tan(phi) as its limit factor.
        Dim law As New InterfaceFrictionLaw(30.0, 0.0, 100.0, 1000.0)
        Dim h = Math.Tan(Math.PI / 6)
        ' Under sigma_n = -0.001 the trial shear 1 exceeds h*0.001 = 0.000577, so it slides back to it.
        Dim s = Slip(law, -0.000001, 0.01)
        Assert.Equal(-0.001, s(0), 12)
        Assert.Equal(h * 0.001, s(1), 9)
        ' A shear below the limit (h*1 = 0.577 under sigma_n = -1) stays elastic.
        Assert.Equal(0.1, Slip(law, -0.001, 0.001)(1), 12)
    End Sub

    <Fact>
    Public Sub InterfaceWithLittleDilatancySeparatesUnderTension()
        ' The return would flip the sign of the shear, so the joint is taken as separated.
        Dim law As New InterfaceFrictionLaw(30.0, 0.01, 100.0, 1000.0)
        Assert.Equal({0.0, 0.0}, Slip(law, 0.001, 0.0001))
    End Sub

    <Fact>
    Public Sub SimpleFrictionBondsInCompressionAndReleasesWhenOpen()
        Dim law As New SimpleFrictionLaw(0.0, 0.0, 100.0, 1000.0)
        Assert.Equal({-1.0, 1.0}, Slip(law, -0.001, 0.01))
        Assert.Equal("fully bonded", law.GetStatus())
        Assert.Equal({0.0, 0.0}, Slip(law, 0.001, 0.01))
        Assert.Equal("no contact", law.GetStatus())
    End Sub

    <Fact>
    Public Sub TriaxialDriverPushesTheLawFromTheCellPressureToFailure()
        ' E = 1000, v = 0.25, c = 10, phi = 30 degrees, no hardening, under a cell pressure of 100.
        Dim law As New MohrCoulomb(1, 1000.0, 0.25, 10.0, Math.PI / 6, 0.0, 0.0)
        Dim test As New triaxialTest()
        test.defineTriaxialPushover(-100.0, 0.5, 50, law)
        test.RunTriaxialPushover()
        Assert.Equal(50, test.q.Count)
        ' Elastic start: q = E * axial strain, volumetric strain = -(1 - 2v) * axial strain.
        Assert.Equal(10.0, test.q(0), 3)
        Assert.Equal(0.01, test.eaxial(0), 9)
        Assert.Equal(-0.005, test.ev(0), 9)
        ' The path reaches the law's yield surface and stays on it (no hardening), well below the
        ' elastic line, with the radial stress still at the cell pressure.
        Assert.Equal(0.5, test.eaxial.Last(), 9)
        Assert.True(test.q.Last() < 0.5 * 1000.0 / 2)
        Assert.Equal(test.q(40), test.q.Last(), 6)
        Dim s As DenseMatrix = law.getStress()
        Assert.Equal(-100.0, s(1, 0), 3)
        Assert.Equal(-100.0 - test.q.Last(), s(0, 0), 3)
    End Sub

    <Fact>
    Public Sub ReducedElasticModelAddsKrrTimesDisplacementToCommittedForce()
        Dim red As New ReducedModelElastic()
        red.SetUpStatic(2, DenseMatrix.OfArray({{2.0, -1.0}, {-1.0, 2.0}}))
        Dim K As DenseMatrix = Nothing, F As DenseMatrix = Nothing
        red.calculateStiffnessForce(DenseMatrix.OfColumnMajor(2, 1, {1.0, 0.0}), K, F)
        Assert.Equal({2.0, -1.0}, F.ToColumnMajorArray())
        red.update()
        red.calculateforce(DenseMatrix.OfColumnMajor(2, 1, {0.0, 1.0}), F)
        Assert.Equal({1.0, 1.0}, F.ToColumnMajorArray())
    End Sub

    <Fact>
    Public Sub RenumberingKeepsInterfaceDofsFirstAndMovesTheRestToTheEnd()
        ' Five one-dof nodes; nodes 0, 2 and 4 form the interface, so the flags are F,T,F,T,F.
        Dim fem As New FemSolver()
        For n = 0 To 4
            fem.Nodes.Add(New node2d With {.nodeId = n, .numDof = 1, .initialDof = n + 1, .Restrains = {False}})
        Next
        Dim mor As New ModelOrderRedution()
        mor.interfaceNodes.AddRange({0, 2, 4})
        mor.renumberingRED(fem)
        Dim map = CType(GetType(ModelOrderRedution).GetField("MappingScheme", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(mor), Integer())
        Assert.Equal({0, 3, 1, 4, 2}, map)
    End Sub
End Class
