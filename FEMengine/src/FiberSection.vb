' Models a beam cross-section as a list of fibers built from single points, rectangular and
' annular patches, and straight or circular layers, then sums the fiber responses into section
' forces and stiffness. Each fiber's strain is de(0) - y*de(1) + z*de(2), with y and z measured
' from (yctr, zctr), so calculateCentroid must run after all fibers are added and before any
' stress or stiffness call. Torsion is linear and handled apart from the fibers through GJ.
' calculateStress leaves a trial torque in Ttemp, and update commits it to T together with each
' fiber's law state.
Imports System.Math

Public Class FiberSection
    Public Fibers As New List(Of Fiber)
    Public yctr As Double
    Public zctr As Double
    ''' <summary>
    ''' T is the committed torque and Ttemp is the trial torque from the last calculateStress.
    ''' </summary>
    Dim T As Double
    Dim Ttemp As Double
    Dim GJ As Double
    Public Sub New(ByRef GJ As Double)
        Me.GJ = GJ
    End Sub
    ''' <summary>
    ''' Fibers and the centroid are copied, but T is not, so the clone starts from zero torque.
    ''' </summary>
    Public Function cloneMe() As FiberSection
        Dim newsection As New FiberSection(GJ)
        For i = 0 To Fibers.Count - 1
            newsection.Fibers.Add(Fibers(i).CloneMe)
        Next
        newsection.yctr = yctr
        newsection.zctr = zctr
        Return newsection
    End Function
    Public Sub calculateCentroid()
        yctr = 0
        zctr = 0
        Dim area As Double = 0
        For i = 0 To Fibers.Count - 1
            area = area + Fibers(i).A
            yctr = yctr + Fibers(i).Yloc * Fibers(i).A
            zctr = zctr + Fibers(i).Zloc * Fibers(i).A
        Next
        ' With no fibers, or a total area of zero, this is 0/0, and both centroid coordinates
        ' become NaN.
        yctr = yctr / area
        zctr = zctr / area
    End Sub
    Public Sub addSingle(ByRef uniaxiallaw As uniaxialLaw, ByRef y As Double, ByRef z As Double, ByRef A As Double)
        Fibers.Add(New Fiber(y, z, A, CType(uniaxiallaw.copyMe, uniaxialLaw)))
    End Sub
    Public Sub addRectanglePatch(ByRef uniaxiallaw As uniaxialLaw, ByRef ys As Double, ByRef zs As Double,
                                 ByRef yf As Double, ByRef zf As Double,
                                 ByRef Ny As Integer, ByRef Nz As Integer)
        Dim Am As Double
        Dim deltay As Double
        Dim deltaz As Double
        ' Every cell gets the same area; ys=0, yf=2, Ny=2, zs=0, zf=1, Nz=1 gives Am=1 and fibers
        ' at (0.5,0.5) and (1.5,0.5).
        Am = (zf - zs) * (yf - ys) / (Ny * Nz)
        deltay = (yf - ys) / Ny
        deltaz = (zf - zs) / Nz
        For i = 0 To Ny - 1
            For j = 0 To Nz - 1
                ' Each fiber sits at the center of its grid cell.
                Fibers.Add(New Fiber(ys + i * (yf - ys) / Ny + deltay / 2, zs + j * (zf - zs) / Nz + deltaz / 2, Am, CType(uniaxiallaw.copyMe, uniaxialLaw)))
            Next
        Next
    End Sub
    Public Sub addCirclePatch(ByRef uniaxiallaw As uniaxialLaw, ByRef yc As Double, ByRef zc As Double, ByRef Ri As Double, ByRef Rf As Double,
                              ByRef thetaS As Double, ByRef thetaF As Double,
                              ByRef Nr As Integer, ByRef Ntheta As Integer)
        Dim Am As Double
        Dim Deltatheta As Double
        Dim r As Double
        ' Angles are in degrees and are turned into radians below by /360*2*PI.
        Deltatheta = (thetaF - thetaS) / Ntheta
        For i = 0 To Nr - 1
            ' r is the mid-radius of ring i.
            r = (Rf - Ri) * (i + 0.5) / Nr + Ri
            ' Each ring's annulus area within the arc is split over Ntheta sectors; a full circle with
            ' Ri = 0, Rf = 2, Nr = 2, Ntheta = 4 gives pi/4 at r = 0.5 and 3pi/4 at r = 1.5.
            Am = PI * (Math.Pow((Ri + (Rf - Ri) * (i + 1) / Nr), 2) - Math.Pow(Ri + (Rf - Ri) * i / Nr, 2)) * (thetaF - thetaS) / 360 / Ntheta
            For j = 0 To Ntheta - 1
                Fibers.Add(New Fiber(yc + r * Math.Cos((thetaS + (j + 0.5) * Deltatheta) / 360 * 2 * PI),
                                     zc + r * Math.Sin((thetaS + (j + 0.5) * Deltatheta) / 360 * 2 * PI),
                                     Am, CType(uniaxiallaw.copyMe, uniaxialLaw)))
            Next
        Next
    End Sub
    Public Sub addStraightLayer(ByRef uniaxiallaw As uniaxialLaw, ByRef A As Double,
                                ByRef ys As Double, ByRef zs As Double,
                                ByRef yf As Double, ByRef zf As Double,
                                ByRef N As Integer)
        For i = 0 To N - 1
            ' Spacing by N-1 includes both endpoints, so N=3 from (0,0) to (2,0) places fibers at
            ' y=0, 1, 2. N=1 gives 0/0 and NaN coordinates.
            Fibers.Add(New Fiber(ys + (yf - ys) * i / (N - 1), zs + (zf - zs) * i / (N - 1), A, CType(uniaxiallaw.copyMe, uniaxialLaw)))
        Next
    End Sub
    Public Sub addCircleLayer(ByRef uniaxiallaw As uniaxialLaw, ByRef A As Double,
                                ByRef yc As Double, ByRef zc As Double, ByRef R As Double,
                                ByRef ThetaI As Double, ByRef ThetaF As Double,
                                ByRef N As Integer)
        Dim Deltatheta As Double
        ' With N below 2 nothing is added. Otherwise the N fibers are spread evenly over a full
        ' turn from angle 0, so N=4 places them at 0, 90, 180 and 270 degrees.
        If N >= 2 Then
            Deltatheta = 360 / N
            For i = 0 To N - 1
                Fibers.Add(New Fiber(yc + R * Math.Cos(i * Deltatheta / 360 * 2 * PI),
                                      zc + R * Math.Sin(i * Deltatheta / 360 * 2 * PI),
                                     A, CType(uniaxiallaw.copyMe, uniaxialLaw)))
            Next
        End If
        Dim y As New List(Of Double)
        Dim z As New List(Of Double)
        For i = 0 To Fibers.Count - 1
            y.Add(Fibers(i).Yloc)
            z.Add(Fibers(i).Zloc)
        Next
    End Sub
    ''' <summary>
    ''' s must hold at least four entries. s(0) is the axial force, s(1) is -sum(f*y) and s(2) is
    ''' sum(f*z). These signs match the strain formula, so each resultant pairs with the matching
    ''' entry of de.
    ''' </summary>
    Public Sub calculateStress(ByRef de() As Double, ByRef s() As Double)
        Dim df As Double
        Dim f As Double
        Dim y As Double
        Dim z As Double
        Dim s0 As Double = 0
        Dim s2 As Double = 0
        Dim s1 As Double = 0
        For i = 0 To Fibers.Count - 1
            y = Fibers(i).Yloc - yctr
            z = Fibers(i).Zloc - zctr
            df = de(0) - y * de(1) + z * de(2)
            f = Fibers(i).A * Fibers(i).getStress(df)
            s0 += f
            s1 -= f * y
            s2 += f * z
        Next
        s(0) = s0
        s(1) = s1
        s(2) = s2
        ' The torque is the committed T plus GJ times de(3). It is held in Ttemp until update is
        ' called.
        Ttemp = T + GJ * de(3)
        s(3) = Ttemp
    End Sub
    ''' <summary>
    ''' Adds into D with +=, so the caller must pass a matrix that is zeroed or already holds terms
    ''' to be summed. Only the lower triangle is accumulated and then mirrored. D(3,3) is
    ''' overwritten with GJ, and row and column 3 get no coupling terms.
    ''' </summary>
    Public Sub calculateTangentStiffness(ByRef de() As Double, ByRef D(,) As Double)
        Dim dfi As Double
        Dim y As Double
        Dim z As Double
        Dim k As Double
        For i = 0 To Fibers.Count - 1
            y = Fibers(i).Yloc - yctr
            z = Fibers(i).Zloc - zctr
            dfi = de(0) - y * de(1) + z * de(2)

            k = Fibers(i).getKtangent(dfi) * Fibers(i).A
            D(0, 0) += k
            D(1, 0) += -y * k
            D(2, 0) += z * k
            D(1, 1) += y ^ 2 * k
            D(2, 1) += -y * z * k
            D(2, 2) += z ^ 2 * k
        Next
        D(0, 1) = D(1, 0)
        D(0, 2) = D(2, 0)
        D(1, 2) = D(2, 1)
        D(3, 3) = GJ
    End Sub
    ''' <summary>
    ''' Same assembly as the tangent version, but it uses each law's elastic modulus, so the result
    ''' does not depend on the current strain.
    ''' </summary>
    Public Sub calculateElasticStiffness(ByRef D(,) As Double)
        Dim y As Double
        Dim z As Double
        Dim k As Double
        For i = 0 To Fibers.Count - 1
            y = Fibers(i).Yloc - yctr
            z = Fibers(i).Zloc - zctr
            k = Fibers(i).getKelastic * Fibers(i).A
            D(0, 0) += k
            D(1, 0) += -y * k
            D(2, 0) += z * k
            D(1, 1) += y ^ 2 * k
            D(2, 1) += -y * z * k
            D(2, 2) += z ^ 2 * k
        Next
        D(0, 1) = D(1, 0)
        D(0, 2) = D(2, 0)
        D(1, 2) = D(2, 1)
        D(3, 3) = GJ
    End Sub
    ''' <summary>
    ''' Commits each fiber's law state and the trial torque. Until this runs, repeated
    ''' calculateStress calls all start from the same committed state.
    ''' </summary>
    Public Sub update()
        For i = 0 To Fibers.Count - 1
            Fibers(i).update()
        Next
        T = Ttemp
    End Sub
End Class
