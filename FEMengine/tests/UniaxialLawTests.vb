''' <summary>
''' Job 2: uniaxial laws driven through a strain (or displacement) history with unloading. Each
''' getF takes the increment from the committed state; update commits it.
''' </summary>
Public Class UniaxialLawTests
    Shared Function StepTo(law As uniaxialLaw, de As Double) As Double
        Dim f = law.getF(de)
        law.update()
        Return f
    End Function

    <Fact>
    Public Sub SteelYieldsHardensAndUnloadsElastically()
        ' fy = 400, E0 = 200000 (yield strain 0.002), Ep = b*E0 = 2000, no isotropic hardening.
        Dim steel As New uniaxialLawSteel(1, 400.0, 200000.0, 0.01, 0.0, 1.0, 0.0, 1.0)
        Assert.Equal(200.0, StepTo(steel, 0.001), 6)
        Assert.Equal(404.0, StepTo(steel, 0.003), 6)
        Assert.Equal(2000.0, steel.getK(0.0), 6)
        Assert.Equal(4.0, steel.getF(-0.002), 6)
        Assert.Equal(200000.0, steel.getK(-0.002), 6)
    End Sub

    <Fact>
    Public Sub KentParkConcretePeaksAtFcCarriesNoTensionAndUnloadsTowardZero()
        ' fc = -30, Ec = 30000: peak strain 2*fc/Ec = -0.002.
        Dim kp As New uniaxialConcreteKentPark(1, -30.0, 30000.0, -6.0, -0.004, False)
        Assert.Equal(0.0, kp.getF(0.001), 9)
        Assert.Equal(-30.0, StepTo(kp, -0.002), 6)
        Dim unloaded = kp.getF(0.0005)
        Assert.InRange(unloaded, -29.9, 0.0)
    End Sub

    <Fact>
    Public Sub KentParkTensionIsLinearUpToFtThenSoftens()
        Dim kpt As New uniaxialConcreteKentParkTension(1, -30.0, 30000.0, 3.0, -6.0, -0.004)
        Assert.Equal(1.5, kpt.getF(0.00005), 6)
        Dim cracked = kpt.getF(0.001)
        Assert.InRange(cracked, 0.0, 2.999)
        Assert.Equal(-30.0, kpt.getF(-0.002), 6)
    End Sub

    <Fact>
    Public Sub ParatieSpringStopsAtTheActiveLimitAndUnloadsWithKur()
        ' P_Ko = 100 with limits +50 and -200 about it; Kur = 1000, Kv = 500.
        Dim spring As New uniaxialLawParatie(1, 50.0, -200.0, 100.0, 1000.0, 500.0)
        Assert.Equal(150.0, StepTo(spring, 1.0), 6)
        Assert.Equal(140.0, spring.getF(-0.01), 6)
        Assert.Equal(-100.0, spring.getF(-10.0), 6)
    End Sub

    <Fact>
    Public Sub MultilinearElasticFollowsTheCurveBothWays()
        Dim law As New uniaxialMultilinearElastic(1, {-1.0, 0.0, 2.0}, {-10.0, 0.0, 10.0})
        Assert.Equal(10.0, law.getKel(), 9)
        Assert.Equal(5.0, StepTo(law, 1.0), 9)
        Assert.Equal(5.0, law.getK(0.0), 9)
        Assert.Equal(2.5, law.getF(-0.5), 9)
        Assert.Equal(-15.0, law.getF(-2.5), 9)
    End Sub

    <Fact>
    Public Sub SixDofSpringActsOnTheRelativeDisplacementOfItsNodes()
        Dim laws(5) As uniaxialLaw
        For d = 0 To 5
            laws(d) = New uniaxialMultilinearElastic(d, {-1.0, 0.0, 1.0}, {-(d + 1.0), 0.0, d + 1.0})
        Next
        Dim spring As New UniaxialSpring6Dofs3D(New node2d With {.nodeId = 1}, New node2d With {.nodeId = 2}, laws)
        Dim du As New DenseMatrix(12, 1)
        du(0, 0) = 0.003 : du(6, 0) = 0.001 : du(4, 0) = 0.01
        Dim K As New DenseMatrix(12, 12), Fin As New DenseMatrix(12, 1)
        spring.calculateStiffnessForce(du, K, Fin)
        Assert.Equal(0.002, Fin(0, 0), 12)
        Assert.Equal(0.05, Fin(4, 0), 12)
        Assert.Equal(5.0, K(4, 4), 12)
        Assert.Equal(-5.0, K(4, 10), 12)
    End Sub
End Class
