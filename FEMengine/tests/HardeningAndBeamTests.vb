''' <summary>
''' The hardening laws with stresses in N/m2 and equal in-plane principal stresses, and the 2D
''' beam's distributed load on a member that is not horizontal.
''' </summary>
Public Class HardeningAndBeamTests

    <Fact>
    Public Sub HardeningModelTakesStressesInPascal()
        ' The kPa step of ContinuumLawTests with every stress and modulus times 1000.
        Dim hs As New HardeningModel(1, 20000000.0, 60000000.0, 100000.0, 0.2, 1000.0, Math.PI / 6, 0.0)
        hs.ImposeInitialStress(-100000.0, -100000.0, -100000.0, 0.0, 0.0, 0.0)
        Dim Sn As New DenseMatrix(6, 1), Dep As New DenseMatrix(6, 6)
        hs.CalculationDepSn3D(DenseMatrix.OfColumnMajor(6, 1, {-0.00001, 0, 0, 0, 0, 0}), Dep, Sn)
        Assert.InRange(Sn(0, 0), -100666.7, -100100.0)
    End Sub

    <Fact>
    Public Sub HardeningReturnFromEqualInPlaneStressesKeepsThemOnTheAxes()
        ' Equal in-plane strains give sxx = syy and no shear; the yielded stress keeps that.
        Dim hsOld As New hardeningOptold(1, 20000.0, 60000.0, 0.5, 100.0, 0.2, 1.0, Math.PI / 6, 0.0, 0.0)
        Dim Sn(3) As Double
        hsOld.CalculationSnPlaneStrain({-0.001, -0.001, 0.0}, Sn)
        Assert.True(hsOld.IsYielded)
        Assert.Equal(0.0, Sn(2), 6)
        Assert.Equal(Sn(0), Sn(1), 6)
    End Sub

    <Fact>
    Public Sub DistributedLoadTurnsWithAVerticalBeam()
        Dim sec As New FiberSection(1.0)
        sec.addSingle(New uniaxialMultilinearElastic(1, {-1.0, 0.0, 1.0}, {-1000.0, 0.0, 1000.0}), 0.0, 0.0, 1.0)
        sec.calculateCentroid()
        Dim flat As New DispBeam2Dex(New node2d With {.nodeId = 1, .x = 0, .y = 0}, New node2d With {.nodeId = 2, .x = 2, .y = 0}, sec, 1.0, 0.0, 5, 0)
        Dim upright As New DispBeam2Dex(New node2d With {.nodeId = 1, .x = 0, .y = 0}, New node2d With {.nodeId = 2, .x = 0, .y = 2}, sec, 1.0, 0.0, 5, 0)
        flat.addDistributedLoad(1.0, 1.0)
        upright.addDistributedLoad(1.0, 1.0)
        Dim f As DenseMatrix = flat.getDistributedLoad()
        Dim u As DenseMatrix = upright.getDistributedLoad()
        ' Turned 90 degrees counterclockwise with the member, the nodal load (0, f) becomes (-f, 0).
        Assert.Equal(-f(1, 0), u(0, 0), 6)
        Assert.Equal(0.0, u(1, 0), 6)
        ' The end forces written are local, so both members report the same ones.
        Dim wf As New System.IO.StringWriter(), wu As New System.IO.StringWriter()
        flat.getStress(wf, 0)
        upright.getStress(wu, 0)
        Assert.Equal(wf.ToString(), wu.ToString())
    End Sub
End Class
