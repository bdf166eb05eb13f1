''' <summary>
''' Follow-ups of the soil law mends in their twins. E = 1000, v = 0.25 (K = 666.7), c = 10,
''' phi = 30 degrees; compression is negative.
''' </summary>
Public Class LawFollowUpTests
    Shared ReadOnly phi As Double = Math.PI / 6

    <Fact>
    Public Sub ModCamClayApexReturnWithSmallerDilatancyLandsOnTheHardenedApex()
        ' psi = phi/2 and Ho = 100. The apex mean stress S is (c + Ho*ksi/etaPsi*dv)*ksi/eta, where
        ' dv = (pTrial - S)/K is the plastic volume strain (dv = etaPsi*dg, hardening grows by ksi*dg).
        Dim K = 1000.0 / 3 / 0.5
        Dim eta = 3 * Math.Tan(phi) / Math.Sqrt(9 + 12 * Math.Tan(phi) ^ 2), ksi = 3 / Math.Sqrt(9 + 12 * Math.Tan(phi) ^ 2)
        Dim etaPsi = 3 * Math.Tan(phi / 2) / Math.Sqrt(9 + 12 * Math.Tan(phi / 2) ^ 2)
        Dim law As New ModCamClay(1, 1000.0, 0.25, 10.0, phi, phi / 2, 100.0)
        Dim Dep As New DenseMatrix(6, 6), Sn As New DenseMatrix(6, 1)
        law.CalculationDepSn3D(DenseMatrix.OfColumnMajor(6, 1, {0.01, 0.01, 0.01, 0.0, 0.0, 0.0}), Dep, Sn)
        Dim S = Sn(0, 0), dv = (K * 0.03 - S) / K
        Assert.Equal((10.0 + 100.0 * ksi / etaPsi * dv) * ksi / eta, S, 6)
        Assert.Equal(S, Sn(2, 0), 9)
        ' Plane strain: trial mean K*0.04 with a deviator that the cone return cannot absorb.
        law = New ModCamClay(1, 1000.0, 0.25, 10.0, phi, phi / 2, 100.0)
        Dim Dps As New DenseMatrix(3, 3), Sps As New DenseMatrix(3, 1)
        law.CalculationDepSnPlaneStrain(DenseMatrix.OfColumnMajor(3, 1, {0.02, 0.02, 0.0}), Dps, Sps)
        S = Sps(0, 0) : dv = (K * 0.04 - S) / K
        Assert.Equal((10.0 + 100.0 * ksi / etaPsi * dv) * ksi / eta, S, 6)
        Assert.Equal(0.0, Sps(2, 0), 9)
    End Sub
End Class
