' Updates stress and supplies the tangent stiffness for a constitutive law with two surfaces: a
' hyperbolic shear-hardening surface, measured as the deviator against the asymptote calcQa, and a
' Mohr–Coulomb surface behind it, in plane strain and in principal-stress form. Each Sn method
' builds an elastic trial stress and sorts its principal values. It then tests yieldingFunction
' against gp and returns to the main plane, an edge or the apex, falling back to a Mohr–Coulomb
' return when needed. Results go only into the Temp fields and into state, right, strp and sstr,
' which the matching Dn method reads afterwards, so Dn must follow Sn for the same step. update
' then commits strains, stresses and gp.
Imports MathNet.Numerics.LinearAlgebra

''' <summary>
''' Kw, MATid, IsYielded, SexcessPore and SexcessPoreTemp are used below without being declared
''' here, so they come from constitutiveLawOpt; the Sn methods set IsYielded on every call.
''' </summary>
Public Class hardeningOptold
    Inherits constitutiveLawOpt

    'Hardening soil model 3D stress applied on triaxial test order 1 

    Public ModelType As String = "Hardening"

    Private v, G, co, psi, phi, K As Double ' v -> poisson modulus G -> shear modulus co -> cohision psi -> angle of dilantion  phi -> angle of internal friction
    ''' <summary>
    ''' tol is compared with yield values that were divided by |co| when co is not zero, so the
    ''' threshold scales with cohesion: with co = 10 a raw value of 1e-5 becomes 1e-6 and does not
    ''' count as yielding.
    ''' </summary>
    Private tol As Double = 0.000001

    Private sinphi, cosphi, sinpsi As Double

    Private m, E50ref As Double 'm -> validity exponent  of stess lavel  E50ref -> main loading stiffness under triaxial tests  
    ''' <summary>
    ''' The default 100 is replaced by sref in the constructor. CalcE50 and CalcEur use sigmaref
    ''' both as the reference pressure in the denominator and, times 0.1, as the smallest
    ''' compressive stress they accept.
    ''' </summary>
    Private sigmaref As Double = 100
    Private Eurref As Double
    ''' <summary>
    ''' Rf is not a constructor argument, so every instance, CopyMat results included, uses 0.9.
    ''' calcQa divides the failure deviator by Rf, making its result the larger asymptote;
    ''' multiplying by Rf recovers the failure deviator.
    ''' </summary>
    Private Rf As Double = 0.9
    'Eur -> unloading and reloading stiffness  
    'sigmaref -> reference pressure  
    'Rf -> failure ratio           

    Private dg, dgb As Double

    ''' <summary>
    ''' state holds the return taken by the last Sn call and selects the tangent in
    ''' CalculationDnPlaneStrain. In the plane-strain update 0 is elastic, 1 and 2 the hardening
    ''' main plane and edge, 3 the hardening apex or the Mohr–Coulomb main plane, 4 the Mohr–Coulomb
    ''' edge and 5 its apex. CalculationSnPrinc uses 1, 2, 3 for main plane, edge and apex of either
    ''' surface.
    ''' </summary>
    Private state As Integer
    ''' <summary>
    ''' right is the edge side chosen by the last Sn call; the state-4 tangent reads it again, so
    ''' the Dn call must come after the Sn call that set it.
    ''' </summary>
    Private right As Boolean

    ''' <summary>
    ''' In the plane-strain methods the four slots are xx, yy, xy and out-of-plane zz, with etot(2)
    ''' holding half the engineering shear; CalculationSnPrinc uses slots 0 to 2 as principal
    ''' components. sstr keeps the last elastic trial stress and strp its principal values sorted
    ''' largest, middle, smallest; both feed CalculationDnPlaneStrain.
    ''' </summary>
    Private sstr(3), etot(3), stot(3), strp(2) As Double 'VectorDimension=3 (Plane strain case)
    ''' <summary>
    ''' gp changes only through gptemp, which a hardening return sets to gp plus 2(1 + dilatancy
    ''' term) times the multiplier, and update copies it in; yieldingFunction subtracts it, so a
    ''' larger gp needs a larger deviator to yield.
    ''' </summary>
    Private pf, gp As Double 'gp -> volumetric plastic strain in p (between 0 to -0.1)
    'pf -> plastic preconsolidation stress, v.r. kp but kp represent one degree of freedom while pf represents the stress deviator.
    Private Eur, E50 As Double

    ''' <summary>
    ''' The Sn methods write only these temporaries, and update copies etotTemp, stotTemp and gptemp
    ''' into the committed fields, so a repeated Sn call restarts from the same committed state.
    ''' CalculationDnPlaneStrain reads stotTemp, the stress of the latest Sn call.
    ''' </summary>
    Private etotTemp(3), stotTemp(3), gptemp, Eurtemp, E50temp, pftemp As Double

    ''' <summary>
    ''' Set by MCtoHardeningChange. When True, CalculationSnPlaneStrain skips the hardening test and
    ''' applies only the Mohr–Coulomb return at lblHP; CalculationSnPrinc does not read it.
    ''' </summary>
    Private IgnoreHardening As Boolean = False


    ''' <summary>
    ''' Clone hands back a separate array, so a caller editing the result leaves the committed
    ''' strains alone; getStress, by contrast, returns stot itself.
    ''' </summary>
    Public Function getetot()
        Return etot.Clone
    End Function

    ''' <summary>
    ''' Places the committed stress on the hardening surface and then switches hardening off. The
    ''' principal values of stot come from spec2D plus the out-of-plane stot(3). gp is set to the
    ''' hyperbolic strain measure of the largest-minus-smallest deviator, evaluated with E50ref and
    ''' Eurref rather than E50 and Eur. If that deviator already reaches calcQa(maxs),
    ''' yieldingFunction returns 1 and gp becomes 1.
    ''' </summary>
    Public Sub MCtoHardeningChange()
        'divergence issues (check if these modify the material behaviour)

        Dim S(2), EigenVectors(2, 1) As Double
        Dim repeat As Boolean

        ' spec2D fills S(0) and S(1) with the in-plane principal values; S(2) is then overwritten
        ' with the out-of-plane normal stress, which is principal in plane strain.
        spec2D(stot(0), stot(1), stot(2), S, EigenVectors, repeat)
        S(2) = stot(3)
        Dim mins As Double
        Dim maxs As Double

        mins = Math.Min(S(0), Math.Min(S(1), S(2)))
        maxs = Math.Max(S(0), Math.Max(S(1), S(2)))

        ' With gp passed as 0 the call returns qa·q/(E50ref·(qa − q)) − 2q/Eurref. Example: qa =
        ' 200, q = 100, E50ref = 10000 and Eurref = 30000 give 0.02 − 0.00667 = 0.0133 for gp.
        gp = yieldingFunction(calcQa(maxs), E50ref, maxs - mins, Eurref, 0)
        ' From here on every CalculationSnPlaneStrain call goes straight to the Mohr–Coulomb
        ' return.
        IgnoreHardening = True
    End Sub


    ''' <summary>
    ''' Parameters are untyped and bound late. phi and psi go to Math.Sin and Math.Cos, so they are
    ''' in radians. The trig values must be set before CalcE50 and CalcEur run, since both read
    ''' sinphi, cosphi and co.
    ''' </summary>
    Sub New(MATid, E50ref, Eurref, m, sref, vur, co, phi, psi, Kw)

        Me.Kw = Kw
        Me.MATid = MATid
        Me.co = co

        Me.m = m
        Me.E50ref = E50ref
        Me.Eurref = Eurref
        v = vur
        Me.psi = psi
        Me.phi = phi

        sigmaref = sref

        sinphi = Math.Sin(phi)
        cosphi = Math.Cos(phi)
        sinpsi = Math.Sin(psi)

        ' With s1 = 0 the floor 0.1·sigmaref applies: for co = 0 and m = 0.5 the ratio is 0.1,
        ' giving E50 = 0.316·E50ref and likewise Eur = 0.316·Eurref.
        E50 = CalcE50(0)
        Eur = CalcEur(0)
        ' G and K come from Eurref, not the scaled Eur, and drive the plane-strain predictor and
        ' tangents. Example: Eurref = 30000 and vur = 0.2 give G = 12500 and K = 16667; vur = 0.5
        ' makes the K denominator zero.
        G = Eurref / 2 / (1 + v)

        K = Eurref / 3 / (1 - 2 * v)

    End Sub

    ''' <summary>
    ''' de holds the in-plane increments xx, yy and engineering shear xy; the out-of-plane strain
    ''' increment is taken as zero. The method builds the trial stress, sorts its principal values
    ''' and tests the hardening surface. It returns to a plane, edge or apex, or to Mohr–Coulomb at
    ''' lblHP, then rotates the result back with the trial eigenprojections into Sn(0..3) and the
    ''' Temp fields.
    ''' </summary>
    Public Overrides Sub CalculationSnPlaneStrain(ByRef de As Double(), ByRef Sn As Double())


        'Calculate Sn from de and changes state parameter 
        '================================================


        Dim press, coefT As Double
        Dim sigd(3), sigs(3), sp(2), EigenVectors(2, 1) As Double
        Dim repeat As Boolean
        Dim sp0, sp1, sp2 As Double
        Dim ii0, ii1, ii2 As Integer
        Dim S0, S1, S2 As Double

        ' Because zz strain stays zero, the volumetric increment is de(0) + de(1), and coefT =
        ' K·press is the pressure change added to all three normal components.
        press = de(0) + de(1)

        coefT = K * press
        ' sigd is the deviatoric strain increment: normal parts less press/3, tensor shear
        ' de(2)/2, and −press/3 out of plane. Example: de = (0.001, −0.001, 0) gives press = 0, so
        ' only xx and yy change, by ±2G·0.001 = ±25 with G = 12500.
        sigd(0) = de(0) - press / 3
        sigd(1) = de(1) - press / 3
        sigd(2) = de(2) / 2
        sigd(3) = -press / 3
        'sigs array represents the predictor stress
        sigs(0) = stot(0) + 2 * G * sigd(0) + coefT
        sigs(1) = stot(1) + 2 * G * sigd(1) + coefT
        sigs(2) = stot(2) + 2 * G * sigd(2)
        sigs(3) = stot(3) + 2 * G * sigd(3) + coefT

        ' sstr keeps the trial stress; CalculationDnPlaneStrain turns it back into trial strain to
        ' get the principal directions.
        sstr(0) = sigs(0)
        sstr(1) = sigs(1)
        sstr(2) = sigs(2)
        sstr(3) = sigs(3)

        ' EigenVectors receives the in-plane eigenprojections of the trial stress and is reused at
        ' the end to rotate the returned principal values back; sp(2) is the out-of-plane value.
        spec2D(sigs(0), sigs(1), sigs(2), sp, EigenVectors, repeat)
        sp(2) = sigs(3)
        'We find the maximalprincipal stress occurred at the direction ii0 and minimal one at the direction ii1
        'ii2 wont be evaluated (ii2 is the direction of the stres not evaluated so far)
        ii0 = 0
        ii1 = 0
        ii2 = 0
        sp0 = sp(ii0)
        sp2 = sp(ii1)
        ' After the loop ii0 points at the largest, ii1 at the smallest and ii2 at the middle
        ' principal value; ties go to the later index because of >= and <=. Example: sp = (−50,
        ' −200, −100) gives ii0 = 0, ii1 = 1, ii2 = 2, so sp0 = −50, sp1 = −100, sp2 = −200.
        For i = 1 To 2
            If sp(i) >= sp0 Then
                ii0 = i
                sp0 = sp(ii0)
            End If
            If sp(i) <= sp2 Then
                ii1 = i
                sp2 = sp(ii1)
            End If
        Next

        If ii0 <> 1 And ii1 <> 1 Then
            ii2 = 1

        End If
        If ii0 <> 2 And ii1 <> 2 Then
            ii2 = 2

        End If

        sp1 = sp(ii2)

        ' strp keeps the sorted trial principal values for the finite-difference tangent of state
        ' 1.
        strp(0) = sp0
        strp(1) = sp1
        strp(2) = sp2

        Dim gama, ga, DLa, DLb As Double
        Dim dphi, qa As Double
        Dim F As Double
        Dim fTrial, fMC, qaMC, denom, ds, dsb, dss, StolMC, f1, g0, f2, g1 As Double
        Dim pp As Double


        ' When IgnoreHardening is True the empty branch falls past End If into lblHP.
        If IgnoreHardening Then


        Else

            gama = (stot(ii0) - stot(ii1)) * sinphi / (-sinphi * (stot(ii0) - stot(ii1)) + 2 * co * cosphi)

            ga = (sinphi - sinpsi) / (1 - sinphi * sinpsi)

            dphi = 0
            If gama >= ga Then

                dphi = Math.Max(0, (gama - ga) / (1 - gama * ga))

            End If
            dphi = sinpsi
            'change the state parameter

            qa = yieldingFunction(calcQa(sp0), E50, sp0 - sp2, Eur, gp)

            ' qa is the hardening yield value here, not the asymptote: calcQa(sp0) is the
            ' asymptote at the largest principal stress, sp0 − sp2 the trial deviator and gp the
            ' committed hardening parameter. Dividing by |co| makes tol relative to cohesion.
            F = qa
            If co <> 0 Then
                F = F / Math.Abs(co)
            End If

            If F > tol Then

                Dim cp, ccp, dcp, Dd, dd1, dd2, dd3, bb1, ssm, gpn As Double
                Dim ddl1, ddl2, scl, ha, Stol As Double

                'calculate DL
                '=============

                ' 1st order constants
                cp = 2 * G * (1 + dphi / 3) + 2 * K * dphi

                ' cp, ccp and dcp are the changes of the largest, middle and smallest principal
                ' stress per unit multiplier on the main plane, with dphi as dilatancy term: S0 =
                ' sp0 − cp·dg, S1 = sp1 + ccp·dg, S2 = sp2 + dcp·dg. At this point dphi equals
                ' sinpsi.
                ccp = (4 * G / 3 - 2 * K) * dphi

                dcp = 2 * G * (1 - dphi / 3) - 2 * K * dphi

                'Dd=derivative of yield respect to s0 (sigma0) 
                Dd = 2 / (1 - sinphi) / Rf * (-sp0 * sinphi + co * cosphi)

                'dd=derivative of yield respect to the hardening parameter
                dd1 = 2 * sinphi / (1 - sinphi) / Rf * cp

                ' 4th order terms
                '========================

                ssm = sp0 - sp2
                ' Along the return qa(S0) = Dd + dd1·dg, where Dd equals calcQa(sp0) and dd1 is
                ' its rate; the deviator is ssm + dd2·dg and −gp becomes gpn + dd3·dg. Multiplying
                ' the yield condition by (qa − q) gives a quadratic in dg whose constant, linear
                ' and squared coefficients are bb1, ddl1 and ddl2.
                dd2 = -(cp + dcp)
                dd3 = -2 * (1 + dphi)
                gpn = -gp
                ' Solve for deltalamda^2 * A + deltalamda * B = C
                bb1 = Dd * ssm / E50 + gpn * (Dd - ssm) - 2 / Eur * ssm * (Dd - ssm)
                ddl1 = (Dd * dd2 + dd1 * ssm) / E50 + gpn * (dd1 - dd2) + dd3 * (Dd - ssm) - 2 / Eur * (ssm * (dd1 - dd2) + dd2 * (Dd - ssm))
                ddl2 = dd1 * dd2 / E50 + dd3 * (dd1 - dd2) - 2 / Eur * dd2 * (dd1 - dd2)
                ' Dividing all three coefficients by ddl2/100 sets the squared coefficient to 100
                ' without moving the roots. A zero ddl2 gives 0/0 = NaN here, which the test after
                ' the root sends to lblHP.
                scl = ddl2 / 100
                ddl2 = ddl2 / scl
                ddl1 = ddl1 / scl
                bb1 = bb1 / scl


                'find DL solving the second grade equation
                ha = ddl1 ^ 2 - 4 * ddl2 * bb1
                ' dg is the larger root. A negative discriminant makes Math.Sqrt return NaN and
                ' Math.Max passes it on; NaN, or a root at or below zero, sends the step to the
                ' Mohr–Coulomb return.
                dg = Math.Max((-ddl1 + Math.Sqrt(ha)) / (2 * ddl2), (-ddl1 - Math.Sqrt(ha)) / (2 * ddl2))

                If Double.IsNaN(dg) Or dg <= 0 Then

                    GoTo lblHP

                End If

                'state parameters update
                S0 = sp0 - cp * dg
                S1 = sp1 + ccp * dg
                S2 = sp2 + dcp * dg


                ' Each unit of dg raises gp by 2(1 + dphi); with dphi = 0.5 and dg = 0.001, gp
                ' grows by 0.003.
                gptemp = gp + 2 * (1 + dphi) * dg

                ' Stol allows for rounding in the order test: for S = (−100, −100.00005, −300) it
                ' is 0.0003, so S0 + Stol ≥ S1 still holds and the main-plane result stands.
                Stol = Math.Max(Math.Max(Math.Abs(S0), Math.Abs(S1)), Math.Abs(S2)) * 0.000001

                ' Keeping the trial order means the main-plane result is valid (state 1);
                ' otherwise the return crossed an edge and a two-surface return is tried.
                If S0 + Stol >= S1 And S1 + Stol >= S2 Then
                    state = 1

                Else

                    ' For the edge returns ccp and dcp are the negatives of the main-plane values
                    ' and are subtracted below, so each multiplier moves the stresses as on the
                    ' main plane while acting on its own pair of principal values.
                    cp = 2 * G * (1 + dphi / 3) + K * 2 * dphi
                    ccp = -4 * G * (dphi / 3) + K * 2 * dphi
                    dcp = 2 * G * (-1 + dphi / 3) + K * 2 * dphi


                    'check if through an edge or a corner and decide to go to the right or the left corner at the deviatoric plane
                    If sp0 * (1 - dphi) - 2 * sp1 + sp2 * (1 + dphi) >= 0 Then
                        right = True
                    Else
                        right = False
                    End If

                    If right = True Then

                        Dim S, Ss
                        Dim ABt, ABs, gi, r0, r1, corr, res As Double
                        Dim dr0a, dr0b, dr1a, dr1b

                        ' If the trial deviator on either surface already reaches qa,
                        ' yieldingFunction gives its constant 1 there and finite-difference slopes
                        ' vanish, so a starting point is computed from the linear rates; otherwise
                        ' Newton starts from zero.
                        If (calcQa(sp0) <= (sp0 - sp2) Or calcQa(sp0) <= (sp0 - sp1)) Then

                            'in case we are at the first apex limit
                            S = calcQa(sp0) - (sp0 - sp2)
                            Ss = calcQa(sp0) - (sp0 - sp1)

                            ' ABt and ABs are rates of qa - q per unit multiplier with qa linear
                            ' in the stress. Math.Sin(phi) equals sinphi.
                            ABt = 2 * (-(-cp) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / Rf + cp - dcp

                            ABs = 2 * (-(-cp) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / Rf + cp - ccp

                            ' DLb and DLa solve ABs·DLa + ABt·DLb = Ss and ABt·DLa + ABs·DLb = S
                            ' by elimination.
                            DLb = (S - ABt * Ss / ABs) / (ABs - ABt ^ 2 / ABs)
                            DLa = (Ss - ABt * DLb) / ABs
                            ' Negating gives the multipliers that bring qa − q to zero; the factor
                            ' 1.00001 steps slightly past that point so Newton starts on the
                            ' hyperbolic branch.
                            DLa = -1.00001 * DLa
                            DLb = -1.00001 * DLb
                        Else
                            DLa = 0
                            DLb = 0
                        End If

                        ' gi is the forward-difference step for the Jacobian; each Newton pass
                        ' evaluates yieldingFunction six times.
                        gi = 0.0000000001

                        ' This assigns the local res, not the class field tol, which the yield
                        ' tests F > tol and qaMC > tol read. After the loop res holds the last
                        ' residual norm, which is below 1e-8.
                        res = 1000


                        ' Newton on two residuals: r0 with q = S0 − S2 and r1 with q = S0 − S1,
                        ' both against qa(S0) and one gp raised by both multipliers. The loop ends
                        ' only when the residual norm is at most 1e-8. A NaN norm makes the
                        ' comparison False and also ends the loop, and the checks after it send
                        ' NaN multipliers to lblHP.
                        Do While res > 0.00000001
                            r0 = yieldingFunction(calcQa(sp0 - (DLa + DLb) * cp), E50, sp0 - (DLa + DLb) * cp - (sp2 - DLa * dcp - DLb * ccp), Eur, gp + 2 * (DLa + DLb) * (1 + dphi))
                            r1 = yieldingFunction(calcQa(sp0 - (DLa + DLb) * cp), E50, sp0 - (DLa + DLb) * cp - (sp1 - DLa * ccp - DLb * dcp), Eur, gp + 2 * (DLa + DLb) * (1 + dphi))
                            dr0a = (yieldingFunction(calcQa(sp0 - (DLa + gi + DLb) * cp), E50, sp0 - (DLa + gi + DLb) * cp - (sp2 - (DLa + gi) * dcp - DLb * ccp), Eur, gp + 2 * (DLa + gi + DLb) * (1 + dphi)) - r0) / gi
                            dr0b = (yieldingFunction(calcQa(sp0 - (DLa + (DLb + gi)) * cp), E50, sp0 - (DLa + (DLb + gi)) * cp - (sp2 - DLa * dcp - (DLb + gi) * ccp), Eur, gp + 2 * (DLa + DLb + gi) * (1 + dphi)) - r0) / gi
                            dr1a = (yieldingFunction(calcQa(sp0 - (DLa + gi + DLb) * cp), E50, sp0 - (DLa + gi + DLb) * cp - (sp1 - (DLa + gi) * ccp - DLb * dcp), Eur, gp + 2 * (DLa + gi + DLb) * (1 + dphi)) - r1) / gi
                            dr1b = (yieldingFunction(calcQa(sp0 - (DLa + (DLb + gi)) * cp), E50, sp0 - (DLa + (DLb + gi)) * cp - (sp1 - DLa * ccp - (DLb + gi) * dcp), Eur, gp + 2 * (DLa + DLb + gi) * (1 + dphi)) - r1) / gi

                            ' corr is the DLb step from eliminating dr1a between the two Jacobian
                            ' rows, and the DLa step follows from the second row. res uses the
                            ' residuals from before this update.
                            corr = (r0 - dr0a * r1 / dr1a) / (dr0b - dr0a * dr1b / dr1a)
                            DLa = DLa - (r1 - dr1b * corr) / dr1a
                            DLb = DLb - corr

                            res = Math.Sqrt(r0 ^ 2 + r1 ^ 2)
                        Loop



                        ' A negative or NaN multiplier means no usable right-edge return, so the
                        ' step goes to the Mohr–Coulomb return.
                        If Double.IsNaN(DLa) Or DLa < 0 Then
                            GoTo lblHP
                        End If
                        If Double.IsNaN(DLb) Or DLb < 0 Then

                            GoTo lblHP
                        End If


                        S0 = sp0 - (DLa + DLb) * cp
                        S1 = sp1 - DLa * ccp - DLb * dcp
                        S2 = sp2 - DLa * dcp - DLb * ccp
                        gptemp = gp + 2 * (DLa + DLb) * (1 + dphi)
                    Else

                        Dim S, Ss
                        Dim ABt, ABs, gi, gu0, gu1, r0, r1, corr, t0, t1, t2, res As Double
                        Dim dr0a, dr0b, dr1a, dr1b

                        ' Left edge: the surfaces use q = S0 − S2 against qa(S0) and q = S1 − S2
                        ' against qa(S1); the starting point follows the same linearised scheme as
                        ' on the right.
                        If (calcQa(sp0) <= (sp0 - sp2) Or calcQa(sp1) <= (sp1 - sp2)) Then

                            S = calcQa(sp0) - (sp0 - sp2)
                            Ss = calcQa(sp1) - (sp1 - sp2)
                            ABt = 2 * (-(-cp) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / Rf + cp - dcp
                            ABs = 2 * (-(-ccp) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / Rf + ccp - dcp
                            gu1 = (S - ABt * Ss / ABs) / (ABs - ABt ^ 2 / ABs)
                            gu0 = (Ss - ABt * gu1) / ABs
                            gu0 = -1.0000001 * gu0
                            gu1 = -1.0000001 * gu1
                        Else
                            gu0 = 0
                            gu1 = 0
                        End If

                        gi = 0.0000000001

                        res = 1000


                        ' Same Newton scheme as the right edge, except that gp advances only with
                        ' gu0 and r1 takes its asymptote at the middle stress.
                        Do While res > 0.00000001

                            t0 = sp0 - gu0 * cp - gu1 * ccp
                            t1 = sp1 - gu0 * ccp - gu1 * cp
                            t2 = sp2 - (gu0 + gu1) * dcp

                            r0 = yieldingFunction(calcQa(sp0 - gu0 * cp - gu1 * ccp), E50, sp0 - gu0 * cp - gu1 * ccp - (sp2 - (gu0 + gu1) * dcp), Eur, gp + gu0 * 2 * (1 + dphi))
                            r1 = yieldingFunction(calcQa(sp1 - gu0 * ccp - gu1 * cp), E50, sp1 - gu0 * ccp - gu1 * cp - (sp2 - (gu0 + gu1) * dcp), Eur, gp + gu0 * 2 * (1 + dphi))
                            dr0a = (yieldingFunction(calcQa(sp0 - (gu0 + gi) * cp - gu1 * ccp), E50, sp0 - (gu0 + gi) * cp - gu1 * ccp - (sp2 - (gu0 + gi + gu1) * dcp), Eur, gp + (gu0 + gi) * 2 * (1 + dphi)) - r0) / gi
                            dr0b = (yieldingFunction(calcQa(sp0 - gu0 * cp - (gu1 + gi) * ccp), E50, sp0 - gu0 * cp - (gu1 + gi) * ccp - (sp2 - (gu0 + (gu1 + gi)) * dcp), Eur, gp + gu0 * 2 * (1 + dphi)) - r0) / gi
                            dr1a = (yieldingFunction(calcQa(sp1 - (gu0 + gi) * ccp - gu1 * cp), E50, sp1 - (gu0 + gi) * ccp - gu1 * cp - (sp2 - (gu0 + gi + gu1) * dcp), Eur, gp + (gu0 + gi) * 2 * (1 + dphi)) - r1) / gi
                            dr1b = (yieldingFunction(calcQa(sp1 - gu0 * ccp - (gu1 + gi) * cp), E50, sp1 - gu0 * ccp - (gu1 + gi) * cp - (sp2 - (gu0 + (gu1 + gi)) * dcp), Eur, gp + gu0 * 2 * (1 + dphi)) - r1) / gi

                            corr = (r0 - dr0a * r1 / dr1a) / (dr0b - dr0a * dr1b / dr1a)
                            gu0 = gu0 - (r1 - dr1b * corr) / dr1a
                            gu1 = gu1 - corr

                            res = Math.Sqrt(r0 ^ 2 + r1 ^ 2)

                        Loop

                        S0 = sp0 - gu0 * cp - gu1 * ccp
                        S1 = sp1 - gu0 * ccp - gu1 * cp
                        S2 = sp2 - (gu0 + gu1) * dcp
                        gptemp = gp + 2 * (1 + dphi) * gu0
                        S1 = S0

                    End If
                    ' The edge result is kept if the order holds (state 2); otherwise the stress
                    ' goes to the cone apex.
                    Stol = Math.Max(Math.Max(Math.Abs(S0), Math.Abs(S1)), Math.Abs(S2)) * 0.000001

                    If S0 + Stol >= S1 And S1 + Stol >= S2 Then

                        state = 2

                    Else

                        state = 3

                        ' All three principal values become co·cosphi/sinphi; for co = 10 and phi
                        ' = 30° that is 17.32. gp is left unchanged.
                        S0 = cosphi / sinphi * co
                        S1 = cosphi / sinphi * co
                        S2 = cosphi / sinphi * co
                        ' dg here is (coefT − co·cosphi/sinphi)/K, where coefT = K·press is the
                        ' pressure increment of this step.
                        dg = (-cosphi / sinphi * co + coefT) / K
                        gptemp = gp

                    End If

                End If

                IsYielded = True
            Else

                IsYielded = False

            End If

            ' calcQa(S0)·Rf is qa times Rf, the Mohr–Coulomb failure deviator. A returned
            ' deviator above it sends the step to the Mohr–Coulomb return from the trial stresses.
            ' Without hardening yield, S0 to S2 are still 0, so the test reads 0 > 2·co·cosphi/(1
            ' - sinphi).
            If (S0 - S2) > (calcQa(S0) * Rf) Then GoTo lblHP
            GoTo skip

        End If

' Mohr–Coulomb return on the sorted trial values sp0, sp1 and sp2. It is reached when
' IgnoreHardening is set, when a hardening return fails, or when a hardening return exceeds the
' failure deviator.
lblHP:
        ' fMC = (sp0 − sp2) + (sp0 + sp2)·sinphi − 2co·cosphi, with compression negative. Example:
        ' sp0 = −50, sp2 = −200, phi = 30° and co = 0 give 150 − 125 = 25, so the trial stress
        ' yields.
        fTrial = sp0 - sp2 + (sp0 + sp2) * sinphi
        fMC = fTrial - 2 * cosphi * co
        qaMC = fMC
        If co <> 0 Then qaMC = qaMC / Math.Abs(co)
        If qaMC > tol Then
            ' Each unit of dg lowers fMC by denom, so dg = fMC/denom. With G = 12500, K = 16667,
            ' sinphi = 0.5 and sinpsi = 0, denom = 50000, and fMC = 25 gives dg = 0.0005.
            denom = 4 * G * (1 + sinphi * sinpsi / 3) + 4 * K * sinphi * sinpsi
            dg = fMC / denom

            ' ds, dsb and dss are the changes of the largest, middle and smallest principal value
            ' per unit dg, with sinpsi as the dilatancy term. Continuing the example, ds = dss =
            ' 25000, so S0 = −62.5 and S2 = −187.5, where fMC = 125 − 125 = 0.
            ds = 2 * G * (1 + sinpsi / 3) + 2 * K * sinpsi
            dsb = (4 * G / 3 - 2 * K) * sinpsi
            dss = 2 * G * (1 - sinpsi / 3) - 2 * K * sinpsi
            S0 = sp0 - ds * dg
            S1 = sp1 + dsb * dg
            S2 = sp2 + dss * dg


            StolMC = Math.Max(Math.Max(Math.Abs(S0), Math.Abs(S1)), Math.Abs(S2)) * 0.000001

            ' state 3 marks the accepted Mohr–Coulomb main-plane return.
            If S0 + StolMC >= S1 And S1 + StolMC >= S2 Then
                state = 3


            Else
                ' The edge side is chosen as in the hardening return, with sinpsi in place of
                ' dphi.
                If sp0 * (1 - sinpsi) - 2 * sp1 + sp2 * (1 + sinpsi) >= 0 Then
                    right = True
                Else
                    right = False
                End If
                dg = 0
                If right = True Then
                    ' f1 is the second surface: largest against middle on the right, middle
                    ' against smallest on the left; f2 then subtracts the cohesion term.
                    f1 = sp0 - sp1 + (sp0 + sp1) * sinphi
                    g0 = 2 * G * (1 + sinphi + sinpsi - sinphi * sinpsi / 3) + 4 * K * sinphi * sinpsi
                Else
                    f1 = sp1 - sp2 + (sp1 + sp2) * sinphi
                    g0 = 2 * G * (1 - sinphi - sinpsi - sinphi * sinpsi / 3) + 4 * K * sinphi * sinpsi
                End If

                f2 = f1 - 2 * cosphi * co
                ' g1 equals denom and g0 couples the two surfaces. The next two lines invert [[g1,
                ' g0], [g0, g1]] to solve g1·dg + g0·dgb = fMC and g0·dg + g1·dgb = f2; g1 = ±g0
                ' makes the divisor zero.
                g1 = 4 * G * (1 + sinphi * sinpsi / 3) + 4 * K * sinphi * sinpsi

                dg = g1 / (g1 ^ 2 - g0 ^ 2) * fMC - g0 / (g1 ^ 2 - g0 ^ 2) * f2
                dgb = -g0 / (g1 ^ 2 - g0 ^ 2) * fMC + g1 / (g1 ^ 2 - g0 ^ 2) * f2


                ' On the right both multipliers lower S0, and each moves one of S1 and S2 by dsb
                ' and the other by dss; on the left both raise S2.
                If right = True Then
                    S0 = sp0 - ds * (dg + dgb)
                    S1 = sp1 + dsb * dg + dss * dgb
                    S2 = sp2 + dss * dg + dsb * dgb
                Else
                    S0 = sp0 - ds * dg + dsb * dgb
                    S1 = sp1 + dsb * dg - ds * dgb
                    S2 = sp2 + dss * (dg + dgb)
                End If

                StolMC = Math.Max(Math.Max(Math.Abs(S0), Math.Abs(S1)), Math.Abs(S2)) * 0.000001
                ' A valid edge result is state 4; otherwise the stress goes to the apex, state 5.
                If S0 + StolMC >= S1 And S1 + StolMC >= S2 Then
                    state = 4

                Else
                    ' MsgBox only shows a message; the apex values below are still computed with
                    ' the division by sinphi.
                    If sinphi = 0 Then
                        MsgBox("apex return not possible.")
                    End If
                    If sinpsi = 0 Then
                        MsgBox("apex return not possible.")
                    End If
                    state = 5
                    S0 = cosphi / sinphi * co
                    S1 = cosphi / sinphi * co
                    S2 = cosphi / sinphi * co
                    dg = (-cosphi / sinphi * co + coefT) / K
                End If
            End If
            IsYielded = True

        Else
            IsYielded = False

        End If
skip:
        If IsYielded = True Then
            pp = (S0 + S1 + S2) / 3

            pftemp = (S0 + S1 + S2) / 3
            ' The returned values replace the trial values in the slots they came from: S0 goes to
            ' ii0, the smallest value S2 to ii1 and the middle value S1 to ii2.
            sp(ii0) = S0
            sp(ii1) = S2
            sp(ii2) = S1
            ' The rotation back keeps the trial principal directions: each in-plane component is
            ' sp(0)·E0 + sp(1)·E1 using the eigenprojection columns, and Sn(3) takes the
            ' out-of-plane value.
            Sn(0) = sp(0) * EigenVectors(0, 0) + sp(1) * EigenVectors(0, 1)
            Sn(1) = sp(0) * EigenVectors(1, 0) + sp(1) * EigenVectors(1, 1)
            Sn(2) = sp(0) * EigenVectors(2, 0) + sp(1) * EigenVectors(2, 1)
            Sn(3) = sp(2)

            stotTemp(0) = Sn(0)
            stotTemp(1) = Sn(1)
            stotTemp(2) = Sn(2)
            stotTemp(3) = Sn(3)
            ' Shear is stored as the tensor component de(2)/2, and etot(3) is carried unchanged
            ' since zz strain is zero in plane strain.
            etotTemp(0) = etot(0) + de(0)
            etotTemp(1) = etot(1) + de(1)
            etotTemp(2) = etot(2) + de(2) / 2
            etotTemp(3) = etot(3)
        Else
            ' Elastic step: state 0, and the trial stress is returned unchanged.
            pftemp = (sp0 + sp1 + sp2) / 3
            state = 0

            Sn(0) = sigs(0)
            Sn(1) = sigs(1)
            Sn(2) = sigs(2)
            Sn(3) = sigs(3)

            stotTemp(0) = Sn(0)
            stotTemp(1) = Sn(1)
            stotTemp(2) = Sn(2)
            stotTemp(3) = Sn(3)
            etotTemp(0) = etot(0) + de(0)
            etotTemp(1) = etot(1) + de(1)
            etotTemp(2) = etot(2) + de(2) / 2
            etotTemp(3) = etot(3)
        End If

    End Sub

    ''' <summary>
    ''' Builds the 3×3 in-plane tangent Dn for the return recorded by the preceding
    ''' CalculationSnPlaneStrain, reading state, right, strp, sstr, stotTemp and gp. States 0 and 2
    ''' fill Dn directly; the others build a principal tangent Dep and rotate it at lblAlone.
    ''' </summary>
    Public Overrides Sub CalculationDnPlaneStrain(ByRef Dn(,) As Double)
        'Calculate Dn for state calculated from computation of Sn


        Dim check As Boolean
        ' stol = 1.2 divides the elastic matrix for state 2, so that tangent is the elastic one
        ' scaled by 1/1.2.
        Dim stol As Double = 1.2

        If state = 0 Then

            For i = 0 To 2
                For j = 0 To 2
                    Dn(i, j) = 2 * G * ConstantValues.DEVPRJ(i, j) + K * ConstantValues.SOPID(i) * ConstantValues.SOPID(j)

                Next

            Next


        Else

            Dim Dep(2, 2) As Double   'the algorithmic elastoplastic tangent modulus
            Dim G2, G4, K2, N2, N0, f4, f44 As Double
            Dim ii0, ii1, ii2 As Integer
            Dim sr0, sr2 As Double

            G2 = 2 * G
            G4 = 4 * G
            K2 = 2 * K
            N2 = 2 * cosphi
            N0 = N2 * N2

            f4 = 2 * G / 3
            f44 = 4 * G / 3

            Dim sp(2) As Double 'principal stress

            Dim tsp(2) As Double 'trial principal stres

            Dim ed(2, 1) As Double ' vector principals for stress

            ' Trial strain is recovered from sstr through the isotropic compliance with Eur and v,
            ' with shear as the tensor part (1 + v)/Eur·σxy. An isotropic compliance keeps
            ' principal directions, so ed holds the trial-stress directions and tsp the trial
            ' principal strains.
            Dim ets(3) As Double

            'trial strain
            ets(0) = (sstr(0) - sstr(1) * v - sstr(3) * v) / Eur
            ets(1) = (sstr(1) - sstr(0) * v - sstr(3) * v) / Eur
            ets(2) = (1 + v) * sstr(2) / Eur
            ets(3) = (sstr(3) - sstr(0) * v - sstr(1) * v) / Eur

            ' check is True when the two in-plane principal strains nearly coincide; lblAlone then
            ' uses the isotropic form.
            spec2D(ets(0), ets(1), ets(2), tsp, ed, check)

            tsp(2) = ets(3)

            ' The returned stress is projected on each trial direction, σ:E with xy counted twice,
            ' giving its principal values in the trial frame.
            sp(0) = stotTemp(0) * ed(0, 0) + stotTemp(1) * ed(1, 0) + 2 * stotTemp(2) * ed(2, 0)
            sp(1) = stotTemp(0) * ed(0, 1) + stotTemp(1) * ed(1, 1) + 2 * stotTemp(2) * ed(2, 1)
            sp(2) = stotTemp(3)

            ' Here ii0 is the largest, ii2 the smallest and ii1 the middle index, so ii1 and ii2
            ' swap roles relative to the Sn methods.
            ii0 = 0
            ii1 = 0
            ii2 = 0

            sr0 = sp(ii0)
            sr2 = sp(ii2)

            For i = 1 To 2

                If sp(i) >= sr0 Then
                    ii0 = i
                    sr0 = sp(ii0)
                End If
                If sp(i) <= sr2 Then

                    ii2 = i
                    sr2 = sp(ii2)

                End If

            Next

            If ii0 <> 1 And ii2 <> 1 Then ii1 = 1
            If ii0 <> 2 And ii2 <> 2 Then ii1 = 2

            ' Mohr–Coulomb edge tangent in closed form. dr1 equals denom and d21 equals the edge
            ' coupling g0 of the chosen side, and A is their negated symmetric matrix; DL1, DL2
            ' and DL3 equal ds, dsb and dss.
            If state = 4 Then
                'elastoplastic


                Dim Des, dr1, d21, A11, A12, A21, A22, DL1, DL2, DL3, detInv As Double

                Des = sinphi * sinpsi

                dr1 = G4 * (1 + 1 / 3 * Des) + 4 * K * Des

                If right Then
                    d21 = G2 * (1 + sinphi + sinpsi - 1 / 3 * Des) + 4 * K * Des
                Else
                    d21 = G2 * (1 - sinphi - sinpsi - 1 / 3 * Des) + 4 * K * Des
                End If

                A11 = -dr1
                A12 = -d21
                A21 = -d21
                A22 = -dr1

                DL1 = G2 * (1 + 1 / 3 * sinpsi) + K2 * sinpsi
                DL2 = (f44 - K2) * sinpsi
                DL3 = G2 * (1 - 1 / 3 * sinpsi) - K2 * sinpsi

                ' A11·A22 − A12·A21 reduces to dr1² − d21², so dr1 = ±d21 divides by zero.
                detInv = 1 / (A11 * A22 - A12 * A21)

                If right Then
                    Dep(ii0, ii0) = K + f44 + DL1 * (-A12 + A22 + A11 - A21) * (G2 + (K2 + f4) * sinphi) * detInv
                    Dep(ii0, ii1) = K - f4 + DL1 * (G2 * (A12 - A11) + ((-A12 + A22 + A11 - A21) * (K2 + f4) + (A21 - A22) * G2) * sinphi) * detInv
                    Dep(ii0, ii2) = K - f4 + DL1 * (G2 * (A21 - A22) + ((-A12 + A22 + A11 - A21) * (K2 + f4) + (A12 - A11) * G2) * sinphi) * detInv
                    Dep(ii1, ii0) = K - f4 + (DL2 * (A12 - A22) + DL3 * (A21 - A11)) * (G2 + (K2 + f4) * sinphi) * detInv
                    Dep(ii1, ii1) = K + f44 + (DL2 * ((K2 * (A12 - A22) + (A12 * f4 + A22 * f44)) * sinphi - A12 * G2) + DL3 * (A11 * G2 + (K2 * (A21 - A11) - (A11 * f4 + A21 * f44)) * sinphi)) * detInv
                    Dep(ii1, ii2) = K - f4 + (DL2 * ((K2 * (A12 - A22) - (A22 * f4 + A12 * f44)) * sinphi + A22 * G2) + DL3 * ((K2 * (A21 - A11) + (A11 * f44 + A21 * f4)) * sinphi - A21 * G2)) * detInv
                    Dep(ii2, ii0) = K - f4 + (DL2 * (A21 - A11) + DL3 * (A12 - A22)) * ((K2 + f4) * sinphi + G2) * detInv
                    Dep(ii2, ii1) = K - f4 + (DL2 * ((K2 * (A21 - A11) - (A21 * f44 + A11 * f4)) * sinphi + A11 * G2) + DL3 * ((K2 * (A12 - A22) + (A12 * f4 + A22 * f44)) * sinphi - A12 * G2)) * detInv
                    Dep(ii2, ii2) = K + f44 + (DL2 * ((K2 * (A21 - A11) + (A11 * f44 + A21 * f4)) * sinphi - A21 * G2) + DL3 * ((K2 * (A12 - A22) - (A12 * f44 + A22 * f4)) * sinphi + A22 * G2)) * detInv
                Else
                    Dep(ii0, ii0) = K + f44 + (DL1 * ((K2 * (A22 - A12) + (A12 * f44 + A22 * f4)) * sinphi + A22 * G2) + DL2 * ((K2 * (A21 - A11) + (A11 * f44 + A21 * f4)) * sinphi + A21 * G2)) * detInv
                    Dep(ii0, ii1) = K - f4 + (DL1 * ((K2 * (A22 - A12) - (A12 * f4 + A22 * f44)) * sinphi - A12 * G2) + DL2 * ((K2 * (A21 - A11) - (A11 * f4 + A21 * f44)) * sinphi - A11 * G2)) * detInv
                    Dep(ii0, ii2) = K - f4 + (DL1 * (A22 - A12) + DL2 * (A21 - A11)) * ((K2 + f4) * sinphi - G2) * detInv
                    Dep(ii1, ii0) = K - f4 + (DL1 * ((K2 * (A11 - A21) - (A11 * f44 + A21 * f4)) * sinphi - A21 * G2) + DL2 * ((K2 * (A12 - A22) - (A12 * f44 + A22 * f4)) * sinphi - A22 * G2)) * detInv
                    Dep(ii1, ii1) = K + f44 + (DL1 * ((K2 * (A11 - A21) + (A11 * f4 + A21 * f44)) * sinphi + A11 * G2) + DL2 * ((K2 * (A12 - A22) + (A12 * f4 + A22 * f44)) * sinphi + A12 * G2)) * detInv
                    Dep(ii1, ii2) = K - f4 + (DL1 * (A11 - A21) + DL2 * (A12 - A22)) * ((K2 + f4) * sinphi - G2) * detInv
                    Dep(ii2, ii0) = K - f4 + DL3 * ((K2 * (A12 - A22 - A11 + A21) + (A11 - A12) * f44 + (A21 - A22) * f4) * sinphi + (A21 - A22) * G2) * detInv
                    Dep(ii2, ii1) = K - f4 + DL3 * ((K2 * (A12 - A22 - A11 + A21) + (A12 - A11) * f4 + (A22 - A21) * f44) * sinphi + (A12 - A11) * G2) * detInv
                    Dep(ii2, ii2) = K + f44 + DL3 * (A12 - A22 - A11 + A21) * ((K2 + f4) * sinphi - G2) * detInv
                End If


            Else

                ' State 5 goes to lblAlone with Dep still all zeros.
                If state = 5 Then
                    GoTo lblAlone

                End If

                ' State 1 builds Dep column by column by finite differences. The unperturbed
                ' return is solved from strp. Then each trial principal value is shifted by dd
                ' times a column of the elastic principal stiffness, the quadratic is re-solved,
                ' and the change is divided by dd.
                If state = 1 Then

                    Dim dd As Double = 0.0000000001

                    Dim d00, d10, d20, d01, d11, d21, d02, d12, d22, Dl As Double
                    Dim DL0, DL1, DL2, DL3, DL4 As Double
                    Dim da, b0, b1, ga, dda, db, ddc, scl, disc As Double


                    ' Main-plane coefficients with sinpsi as dilatancy, the same values the
                    ' plane-strain update uses. DL4 is the rate of qa and stays constant over the
                    ' perturbations.
                    DL0 = 2 * G * (1 + sinpsi / 3) + 2 * K * sinpsi
                    DL1 = (4 * G / 3 - 2 * K) * sinpsi
                    DL2 = 2 * G * (1 - sinpsi / 3) - 2 * K * sinpsi
                    ' DL3 is calcQa(strp(0)) and is recomputed after each perturbation because qa
                    ' depends on the largest principal value. ga = −gp uses the committed gp.
                    DL3 = 2 / (1 - sinphi) / Rf * (-strp(0) * sinphi + co * cosphi)
                    DL4 = 2 * sinphi / (1 - sinphi) / Rf * DL0 'derivative plast. pot => precalculated derivative beacause constant


                    ' 4th order terms

                    da = strp(0) - strp(2)
                    b0 = -(DL0 + DL2)
                    b1 = -2 * (1 + sinpsi)
                    ga = -gp


                    dda = DL3 * da / E50 + ga * (DL3 - da) - 2 / Eur * da * (DL3 - da)
                    db = (DL3 * b0 + DL4 * da) / E50 + ga * (DL4 - b0) + b1 * (DL3 - da) - 2 / Eur * (da * (DL4 - b0) + b0 * (DL3 - da))
                    ddc = DL4 * b0 / E50 + b1 * (DL4 - b0) - 2 / Eur * b0 * (DL4 - b0)
                    scl = ddc / 100
                    ddc = ddc / scl
                    db = db / scl
                    dda = dda / scl
                    disc = db ^ 2 - 4 * ddc * dda
                    Dl = Math.Max((-db + Math.Sqrt(disc)) / (2 * ddc), (-db - Math.Sqrt(disc)) / (2 * ddc))

                    ' d00, d10 and d20 are the unperturbed returned principal values in sorted
                    ' order.
                    d00 = strp(0) - DL0 * Dl
                    d10 = strp(1) + DL1 * Dl
                    d20 = strp(2) + DL2 * Dl
                    ' Perturbation by a principal strain dd in the largest direction: (K + 4G/3, K
                    ' − 2G/3, K − 2G/3)·dd, for example 3.3e-6 on the first value when K + 4G/3 =
                    ' 33333.
                    d02 = strp(0) + dd * (K + 4 / 3 * G)
                    d12 = strp(1) + dd * (K - 2 / 3 * G)
                    d22 = strp(2) + dd * (K - 2 / 3 * G)

                    DL3 = 2 / (1 - sinphi) / Rf * (-d02 * sinphi + co * cosphi)


                    da = d02 - d22

                    ' 4th order terms
                    dda = DL3 * da / E50 + ga * (DL3 - da) - 2 / Eur * da * (DL3 - da)
                    db = (DL3 * b0 + DL4 * da) / E50 + ga * (DL4 - b0) + b1 * (DL3 - da) - 2 / Eur * (da * (DL4 - b0) + b0 * (DL3 - da))
                    ddc = DL4 * b0 / E50 + b1 * (DL4 - b0) - 2 / Eur * b0 * (DL4 - b0)
                    scl = ddc / 100
                    ddc = ddc / scl
                    db = db / scl
                    dda = dda / scl
                    disc = db ^ 2 - 4 * ddc * dda
                    Dl = Math.Max((-db + Math.Sqrt(disc)) / (2 * ddc), (-db - Math.Sqrt(disc)) / (2 * ddc))

                    d01 = d02 - DL0 * Dl
                    d11 = d12 + DL1 * Dl
                    d21 = d22 + DL2 * Dl

                    ' First column: change of each returned value per unit strain in the largest
                    ' direction.
                    Dep(ii0, ii0) = (d01 - d00) / dd
                    Dep(ii1, ii0) = (d11 - d10) / dd
                    Dep(ii2, ii0) = (d21 - d20) / dd


                    ' Second column: strain dd in the middle direction.
                    d02 = strp(0) + dd * (K - 2 / 3 * G)
                    d12 = strp(1) + dd * (K + 4 / 3 * G)
                    d22 = strp(2) + dd * (K - 2 / 3 * G)

                    DL3 = 2 / (1 - sinphi) / Rf * (-d02 * sinphi + co * cosphi)

                    da = d02 - d22

                    ' 4th order terms
                    dda = DL3 * da / E50 + ga * (DL3 - da) - 2 / Eur * da * (DL3 - da)
                    db = (DL3 * b0 + DL4 * da) / E50 + ga * (DL4 - b0) + b1 * (DL3 - da) - 2 / Eur * (da * (DL4 - b0) + b0 * (DL3 - da))
                    ddc = DL4 * b0 / E50 + b1 * (DL4 - b0) - 2 / Eur * b0 * (DL4 - b0)
                    scl = ddc / 100
                    ddc = ddc / scl
                    db = db / scl
                    dda = dda / scl
                    disc = db ^ 2 - 4 * ddc * dda
                    Dl = Math.Max((-db + Math.Sqrt(disc)) / (2 * ddc), (-db - Math.Sqrt(disc)) / (2 * ddc))

                    d01 = d02 - DL0 * Dl
                    d11 = d12 + DL1 * Dl
                    d21 = d22 + DL2 * Dl

                    Dep(ii0, ii1) = (d01 - d00) / dd
                    Dep(ii1, ii1) = (d11 - d10) / dd
                    Dep(ii2, ii1) = (d21 - d20) / dd


                    ' Third column: strain dd in the smallest direction.
                    d02 = strp(0) + dd * (K - 2 / 3 * G)
                    d12 = strp(1) + dd * (K - 2 / 3 * G)
                    d22 = strp(2) + dd * (K + 4 / 3 * G)


                    DL3 = 2 / (1 - sinphi) / Rf * (-d02 * sinphi + co * cosphi)


                    da = d02 - d22

                    ' 4th order terms
                    dda = DL3 * da / E50 + ga * (DL3 - da) - 2 / Eur * da * (DL3 - da)
                    db = (DL3 * b0 + DL4 * da) / E50 + ga * (DL4 - b0) + b1 * (DL3 - da) - 2 / Eur * (da * (DL4 - b0) + b0 * (DL3 - da))
                    ddc = DL4 * b0 / E50 + b1 * (DL4 - b0) - 2 / Eur * b0 * (DL4 - b0)
                    scl = ddc / 100
                    ddc = ddc / scl
                    db = db / scl
                    dda = dda / scl
                    disc = db ^ 2 - 4 * ddc * dda
                    Dl = Math.Max((-db + Math.Sqrt(disc)) / (2 * ddc), (-db - Math.Sqrt(disc)) / (2 * ddc))

                    d01 = d02 - DL0 * Dl
                    d11 = d12 + DL1 * Dl
                    d21 = d22 + DL2 * Dl

                    Dep(ii0, ii2) = (d01 - d00) / dd
                    Dep(ii1, ii2) = (d11 - d10) / dd
                    Dep(ii2, ii2) = (d21 - d20) / dd

                Else

                    ' State 2: the hardening edge gets the elastic matrix divided by stol on
                    ' either side, and the method returns without the rotation at lblAlone.
                    If state = 2 Then
                        If right = True Then
                            'Apex return right
                            For i As Integer = 0 To 2
                                For j As Integer = 0 To 2
                                    Dn(i, j) = (2 * G * ConstantValues.DEVPRJ(i, j) + K * ConstantValues.SOPID(i) * ConstantValues.SOPID(j)) / stol
                                Next
                            Next
                            Return
                        End If
                        For i As Integer = 0 To 2
                            For j As Integer = 0 To 2
                                Dn(i, j) = (2 * G * ConstantValues.DEVPRJ(i, j) + K * ConstantValues.SOPID(i) * ConstantValues.SOPID(j)) / stol
                            Next
                        Next
                        Return

                    Else
                        ' Closed-form single-plane tangent: DL0 equals the Mohr–Coulomb
                        ' denominator denom, and DL2, DL3 and DL4 are ds, dsb and dss divided by
                        ' −DL0. State 3 is set both by the Mohr–Coulomb main-plane return and by
                        ' the hardening apex, and both get this matrix.
                        If state = 3 Then
                            'apex return

                            Dim Des, DL0, DL1, DL2, DL3, DL4 As Double

                            Des = sinphi * sinpsi
                            DL0 = G4 * (1 + 1 / 3 * Des) + 4 * K * Des
                            DL1 = -DL0

                            DL2 = (G2 * (1 + 1 / 3 * sinpsi) + K2 * sinpsi) / DL1
                            DL3 = (G4 * 1 / 3 - K2) * sinpsi / DL1
                            DL4 = (G2 * (1 - 1 / 3 * sinpsi) - K2 * sinpsi) / DL1

                            Dep(ii0, ii0) = G2 * (0.6666666666666666 + DL2 * (1 + 0.3333333333333333 * sinphi)) + K * (1 + 2 * DL2 * sinphi)
                            Dep(ii0, ii1) = (1 / 3) * (3 * K - G2) * (1 + 2 * DL2 * sinphi)
                            Dep(ii0, ii2) = G2 * (-0.3333333333333333 - DL2 * (1 - 0.3333333333333333 * sinphi)) + K * (1 + 2 * DL2 * sinphi)
                            Dep(ii1, ii0) = G2 * (-0.3333333333333333 - DL3 * (1 + 0.3333333333333333 * sinphi)) + K * (1 - 2 * DL3 * sinphi)
                            Dep(ii1, ii1) = G4 * 1 / 3 * (1 + DL3 * sinphi) + K * (1 - 2 * DL3 * sinphi)
                            Dep(ii1, ii2) = G2 * (-0.3333333333333333 + DL3 * (1 - 0.3333333333333333 * sinphi)) + K * (1 - 2 * DL3 * sinphi)
                            Dep(ii2, ii0) = G2 * (-0.3333333333333333 - DL4 * (1 + 0.3333333333333333 * sinphi)) + K * (1 - 2 * DL4 * sinphi)
                            Dep(ii2, ii1) = (1 / 3) * (3 * K - G2) * (1 - 2 * DL4 * sinphi)
                            Dep(ii2, ii2) = G2 * (0.6666666666666666 + DL4 * (1 - 0.3333333333333333 * sinphi)) + K * (1 - 2 * DL4 * sinphi)

                        End If
                    End If

                End If
            End If

lblAlone:
            ' Repeated trial strains: only Dep(0,0) and Dep(0,1) enter, giving an isotropic form.
            ' For state 5 Dep is zero, so Dn is zero here, and only the sdr term remains in the
            ' other branch.
            If check = True Then
                For i = 0 To 2
                    For j = 0 To 2
                        Dn(i, j) = (Dep(0, 0) - Dep(0, 1)) * ConstantValues.FOID(i, j) + Dep(0, 1) * ConstantValues.SOPID(i) * ConstantValues.SOPID(j)
                    Next
                Next

            Else

                ' Spectral form: sdr is the principal stress difference over the principal strain
                ' difference and multiplies the part outside both in-plane projections; only the
                ' in-plane 2×2 block of Dep is used. Example: sp = (−50, −150) and tsp = (−0.001,
                ' −0.004) give sdr = 100/0.003 = 33333.
                Dim sdr As Double = (sp(0) - sp(1)) / (tsp(0) - tsp(1))
                For i = 0 To 2
                    For j = 0 To 2
                        Dn(i, j) = sdr * (ConstantValues.FOID(i, j) - ed(i, 0) * ed(j, 0) - ed(i, 1) * ed(j, 1)) +
                           Dep(0, 0) * ed(i, 0) * ed(j, 0) +
                           Dep(0, 1) * ed(i, 0) * ed(j, 1) +
                           Dep(1, 0) * ed(i, 1) * ed(j, 0) +
                           Dep(1, 1) * ed(i, 1) * ed(j, 1)
                    Next
                Next

            End If

        End If


    End Sub

    ''' <summary>
    ''' Stress update in principal axes. de holds three principal strain increments and no shear,
    ''' the predictor uses Eur and v rather than G and K, and the returns mirror the plane-strain
    ''' ones with renamed coefficients. No rotation follows: Sn(0..2) are the returned values placed
    ''' back in their original slots.
    ''' </summary>
    Public Overrides Sub CalculationSnPrinc(ByRef de As Double(), ByRef Sn As Double())

        Dim S0, S1, S2, pm As Double
        Dim ii0, ii1, ii2 As Integer
        Dim sigs(2), b00, bl, sr0, sr1, sr2 As Double
        Dim gama, ga, dphi, alese, phiS, qa, f, FF, Stol As Double
        Dim ABt, ABs, H1, H2, Fb, ABt2, ABt3, Deg, g0 As Double
        Dim fTrial, fMC, qaMC, denom, ds, dsb, dss, StolMC, f1, f2, g1 As Double

        ' Isotropic stiffness: with v = 0.2 and Eur = 30000 the diagonal factor is 33333 and the
        ' off-diagonal factor is 8333.
        sigs(0) = stot(0) + (1 - v) / (1 + v) / (1 - 2 * v) * Eur * de(0) + v / (1 + v) / (1 - 2 * v) * Eur * de(1) + v / (1 + v) / (1 - 2 * v) * Eur * de(2)
        sigs(1) = stot(1) + v / (1 + v) / (1 - 2 * v) * Eur * de(0) + (1 - v) / (1 + v) / (1 - 2 * v) * Eur * de(1) + v / (1 + v) / (1 - 2 * v) * Eur * de(2)
        sigs(2) = stot(2) + v / (1 + v) / (1 - 2 * v) * Eur * de(0) + v / (1 + v) / (1 - 2 * v) * Eur * de(1) + (1 - v) / (1 + v) / (1 - 2 * v) * Eur * de(2)

        ' pm, the mean trial stress, sets the apex multiplier further down.
        pm = (sigs(0) + sigs(1) + sigs(2)) / 3

        ii0 = 0
        ii1 = 0
        ii2 = 0

        sr0 = sigs(ii0)
        sr2 = sigs(ii1)

        ' Same sort as in the plane-strain update: ii0 largest, ii1 smallest, ii2 middle.
        For i = 1 To 2

            If sigs(i) >= sr0 Then
                ii0 = i
                sr0 = sigs(ii0)
            End If
            If sigs(i) <= sr2 Then

                ii1 = i
                sr2 = sigs(ii1)

            End If

        Next
        If ii0 <> 1 And ii1 <> 1 Then ii2 = 1
        If ii0 <> 2 And ii1 <> 2 Then ii2 = 2

        sr1 = sigs(ii2)

        ' gama uses committed stot at the sorted indices. If gama ≥ ga, dphi = (gama − ga)/(1 −
        ' gama·ga), else 0, and this dphi is used in the return. Example: stot values −50 and −200
        ' with sinphi = 0.5, co = 0 and sinpsi = 0 give gama = 75/125 = 0.6, ga = 0.5 and dphi =
        ' 0.1/0.7 = 0.143.
        gama = (stot(ii0) - stot(ii1)) * sinphi / (sinphi * (-stot(ii0) - stot(ii1)) + 2 * co * cosphi)

        ga = (sinphi - sinpsi) / (1 - sinphi * sinpsi)

        dphi = 0
        If gama >= ga Then

            dphi = (gama - ga) / (1 - gama * ga)

        End If

        'change the state parameter

        qa = yieldingFunction(calcQa(sr0), E50, sr0 - sr2, Eur, gp)

        f = qa
        If co <> 0 Then
            f = f / Math.Abs(co)
        End If

        ' Same quadratic as the plane-strain return under other names. ABt, ABs and ga (reused
        ' here) play cp, ccp and dcp; Deg is Dd and later the discriminant; H1, ABt2, H2, ABt3 and
        ' g0 are dd1, ssm, dd2, dd3 and gpn.
        If f > tol Then
            ABt = 2 * G * (1 + dphi / 3) + 2 * K * dphi
            ABs = (4 * G / 3 - 2 * K) * dphi
            ga = 2 * G * (1 - dphi / 3) - 2 * K * dphi
            Deg = 2 / (1 - sinphi) / Rf * (-sr0 * sinphi + co * cosphi)
            H1 = 2 * sinphi / (1 - sinphi) / Rf * ABt
            ABt2 = sr0 - sr2
            H2 = -(ABt + ga)
            ABt3 = -2 * (1 + dphi)
            g0 = -gp

            alese = Deg * ABt2 / E50 + g0 * (Deg - ABt2) - 2 / Eur * ABt2 * (Deg - ABt2)
            b00 = (Deg * H2 + H1 * ABt2) / E50 + g0 * (H1 - H2) + ABt3 * (Deg - ABt2) - 2 / Eur * (ABt2 * (H1 - H2) + H2 * (Deg - ABt2))
            bl = H1 * H2 / E50 + ABt3 * (H1 - H2) - 2 / Eur * H2 * (H1 - H2)
            Fb = bl / 100

            bl = bl / Fb
            b00 = b00 / Fb
            alese = alese / Fb
            'find DL solving the second grade equation
            Deg = b00 ^ 2 - 4 * bl * alese
            dg = Math.Max((-b00 + Math.Sqrt(Deg)) / (2 * bl), (-b00 - Math.Sqrt(Deg)) / (2 * bl))

            ' MsgBox does not branch, so a NaN dg carries on into the stresses.
            If Double.IsNaN(dg) Then
                MsgBox("DL is nan")
            End If

            'state parameters update
            S0 = sr0 - ABt * dg
            S1 = sr1 + ABs * dg
            S2 = sr2 + ga * dg
            gptemp = gp + 2 * (1 + dphi) * dg

            FF = yieldingFunction(calcQa(S0), E50, S0 - S2, Eur, gptemp)

            Stol = Math.Max(Math.Max(Math.Abs(S0), Math.Abs(S1)), Math.Abs(S2)) * 0.000001

            ' Order kept: main-plane return, state 1; otherwise an edge return.
            If S0 + Stol >= S1 And S1 + Stol >= S2 Then
                state = 1

            Else

                ABt = 2 * G * (1 + dphi / 3) + K * 2 * dphi
                ABs = -4 * G * (dphi / 3) + K * 2 * dphi
                ga = 2 * G * (-1 + dphi / 3) + K * 2 * dphi

                If sr0 * (1 - dphi) - 2 * sr1 + sr2 * (1 + dphi) >= 0 Then
                    right = True
                Else
                    right = False
                End If

                If right = True Then

                    Dim S, Ss
                    Dim ABa, ABb, gi, gu0, gu1, r0, r1, corr, res As Double
                    Dim dr0a, dr0b, dr1a, dr1b

                    If (calcQa(sr0) <= (sr0 - sr2) Or calcQa(sr0) <= (sr0 - sr1)) Then
                        S = calcQa(sr0) - (sr0 - sr2)
                        Ss = calcQa(sr0) - (sr0 - sr1)

                        ABa = 2 * (-(-ABt) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / Rf + ABt - ga

                        ABb = 2 * (-(-ABt) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / Rf + ABt - ABs

                        gu1 = (S - ABa * Ss / ABb) / (ABb - ABa ^ 2 / ABb)
                        gu0 = (Ss - ABa * gu1) / ABb
                        gu0 = -1.00001 * gu0
                        gu1 = -1.00001 * gu1
                    Else
                        gu0 = 0
                        gu1 = 0
                    End If
                    gi = 0.0000000001


                    ' This is the local res, not the class field tol that the yield tests read.
                    res = 1000

                    ' Right-edge Newton as in the plane-strain update, with gu0 and gu1 in place
                    ' of DLa and DLb.
                    Do While res > 0.00000001
                        r0 = yieldingFunction(calcQa(sr0 - (gu0 + gu1) * ABt), E50, sr0 - (gu0 + gu1) * ABt - (sr2 - gu0 * ga - gu1 * ABs), Eur, gp + 2 * (gu0 + gu1) * (1 + dphi))
                        r1 = yieldingFunction(calcQa(sr0 - (gu0 + gu1) * ABt), E50, sr0 - (gu0 + gu1) * ABt - (sr1 - gu0 * ABs - gu1 * ga), Eur, gp + 2 * (gu0 + gu1) * (1 + dphi))
                        dr0a = (yieldingFunction(calcQa(sr0 - (gu0 + gi + gu1) * ABt), E50, sr0 - (gu0 + gi + gu1) * ABt - (sr2 - (gu0 + gi) * ga - gu1 * ABs), Eur, gp + 2 * (gu0 + gi + gu1) * (1 + dphi)) - r0) / gi
                        dr0b = (yieldingFunction(calcQa(sr0 - (gu0 + (gu1 + gi)) * ABt), E50, sr0 - (gu0 + (gu1 + gi)) * ABt - (sr2 - gu0 * ga - (gu1 + gi) * ABs), Eur, gp + 2 * (gu0 + gu1 + gi) * (1 + dphi)) - r0) / gi
                        dr1a = (yieldingFunction(calcQa(sr0 - (gu0 + gi + gu1) * ABt), E50, sr0 - (gu0 + gi + gu1) * ABt - (sr1 - (gu0 + gi) * ABs - gu1 * ga), Eur, gp + 2 * (gu0 + gi + gu1) * (1 + dphi)) - r1) / gi
                        dr1b = (yieldingFunction(calcQa(sr0 - (gu0 + (gu1 + gi)) * ABt), E50, sr0 - (gu0 + (gu1 + gi)) * ABt - (sr1 - gu0 * ABs - (gu1 + gi) * ga), Eur, gp + 2 * (gu0 + gu1 + gi) * (1 + dphi)) - r1) / gi

                        corr = (r0 - dr0a * r1 / dr1a) / (dr0b - dr0a * dr1b / dr1a)
                        gu0 = gu0 - (r1 - dr1b * corr) / dr1a
                        gu1 = gu1 - corr

                        res = Math.Sqrt(r0 ^ 2 + r1 ^ 2)
                    Loop

                    If Double.IsNaN(gu0) Then
                        MsgBox("DLa is nan")
                    End If
                    If Double.IsNaN(gu1) Then
                        MsgBox("DLb is nan")
                    End If

                    S0 = sr0 - (gu0 + gu1) * ABt
                    S1 = sr1 - gu0 * ABs - gu1 * ga
                    S2 = sr2 - gu0 * ga - gu1 * ABs
                    gptemp = gp + 2 * (gu0 + gu1) * (1 + dphi)

                Else

                    Dim S, Ss
                    Dim ABa, ABb, gi, gu0, gu1, r0, r1, corr, d00, d10, d20, res As Double
                    Dim dr0a, dr0b, dr1a, dr1b

                    ' The left-edge start and Newton steps match the plane-strain version, with gp
                    ' advancing only with gu0.
                    If (calcQa(sr0) <= (sr0 - sr2) Or calcQa(sr1) <= (sr1 - sr2)) Then
                        S = calcQa(sr0) - (sr0 - sr2)
                        Ss = calcQa(sr1) - (sr1 - sr2)

                        ABa = 2 * (-(-ABt) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / Rf + ABt - ga

                        ABb = 2 * (-(-ABs) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / Rf + ABs - ga
                        gu1 = (S - ABa * Ss / ABb) / (ABb - ABa ^ 2 / ABb)
                        gu0 = (Ss - ABa * gu1) / ABb
                        gu0 = -1.0000001 * gu0
                        gu1 = -1.0000001 * gu1
                    Else
                        gu0 = 0
                        gu1 = 0
                    End If

                    gi = 0.0000000001


                    res = 1000

                    Do While res > 0.00000001
                        d00 = sr0 - gu0 * ABt - gu1 * ABs
                        d10 = sr1 - gu0 * ABs - gu1 * ABt
                        d20 = sr2 - (gu0 + gu1) * ga

                        r0 = yieldingFunction(calcQa(sr0 - gu0 * ABt - gu1 * ABs), E50, sr0 - gu0 * ABt - gu1 * ABs - (sr2 - (gu0 + gu1) * ga), Eur, gp + gu0 * 2 * (1 + dphi))
                        r1 = yieldingFunction(calcQa(sr1 - gu0 * ABs - gu1 * ABt), E50, sr1 - gu0 * ABs - gu1 * ABt - (sr2 - (gu0 + gu1) * ga), Eur, gp + gu0 * 2 * (1 + dphi))
                        dr0a = (yieldingFunction(calcQa(sr0 - (gu0 + gi) * ABt - gu1 * ABs), E50, sr0 - (gu0 + gi) * ABt - gu1 * ABs - (sr2 - (gu0 + gi + gu1) * ga), Eur, gp + (gu0 + gi) * 2 * (1 + dphi)) - r0) / gi
                        dr0b = (yieldingFunction(calcQa(sr0 - gu0 * ABt - (gu1 + gi) * ABs), E50, sr0 - gu0 * ABt - (gu1 + gi) * ABs - (sr2 - (gu0 + (gu1 + gi)) * ga), Eur, gp + gu0 * 2 * (1 + dphi)) - r0) / gi
                        dr1a = (yieldingFunction(calcQa(sr1 - (gu0 + gi) * ABs - gu1 * ABt), E50, sr1 - (gu0 + gi) * ABs - gu1 * ABt - (sr2 - (gu0 + gi + gu1) * ga), Eur, gp + (gu0 + gi) * 2 * (1 + dphi)) - r1) / gi
                        dr1b = (yieldingFunction(calcQa(sr1 - gu0 * ABs - (gu1 + gi) * ABt), E50, sr1 - gu0 * ABs - (gu1 + gi) * ABt - (sr2 - (gu0 + (gu1 + gi)) * ga), Eur, gp + gu0 * 2 * (1 + dphi)) - r1) / gi

                        corr = (r0 - dr0a * r1 / dr1a) / (dr0b - dr0a * dr1b / dr1a)
                        gu0 = gu0 - (r1 - dr1b * corr) / dr1a
                        gu1 = gu1 - corr

                        res = Math.Sqrt(r0 ^ 2 + r1 ^ 2)
                    Loop

                    S0 = sr0 - gu0 * ABt - gu1 * ABs
                    S1 = sr1 - gu0 * ABs - gu1 * ABt
                    S2 = sr2 - (gu0 + gu1) * ga
                    phiS = gu0 + (sr0 - sr1) / (ABt - ABs)
                    gptemp = gp + 2 * (1 + dphi) * gu0

                End If

                Stol = Math.Max(Math.Max(Math.Abs(S0), Math.Abs(S1)), Math.Abs(S2)) * 0.000001
                ' A valid edge result is state 2; otherwise the apex, state 3, with dg = (pm −
                ' co·cosphi/sinphi)/K taken from the mean trial stress.
                If S0 + Stol >= S1 And S1 + Stol >= S2 Then
                    state = 2

                Else
                    If sinphi = 0 Then MsgBox("apex return not possible.")
                    If sinpsi = 0 Then MsgBox("apex return not possible.")
                    state = 3
                    S0 = cosphi / sinphi * co
                    S1 = cosphi / sinphi * co
                    S2 = cosphi / sinphi * co
                    dg = (-cosphi / sinphi * co + pm) / K
                End If

            End If

            IsYielded = True

        Else
            IsYielded = False

        End If
        ' Runs after both outcomes of the hardening test. When no hardening return ran, S0 to S2
        ' are zero and, for co ≥ 0 and phi below 90°, the block is skipped. The Mohr–Coulomb
        ' returns inside reuse the state numbers 1, 2 and 3.
        If (S0 - S2) > (calcQa(S0) * Rf) Then

            fTrial = sr0 - sr2 + (sr0 + sr2) * sinphi
            fMC = fTrial - 2 * cosphi * co
            qaMC = fMC
            If co <> 0 Then
                qaMC = qaMC / Math.Abs(co)
            End If
            If qaMC > tol Then
                denom = 4 * G * (1 + sinphi * sinpsi / 3) + 4 * K * sinphi * sinpsi
                dg = fMC / denom

                ds = 2 * G * (1 + sinpsi / 3) + 2 * K * sinpsi
                dsb = (4 * G / 3 - 2 * K) * sinpsi
                dss = 2 * G * (1 - sinpsi / 3) - 2 * K * sinpsi
                S0 = sr0 - ds * dg
                S1 = sr1 + dsb * dg
                S2 = sr2 + dss * dg
                StolMC = Math.Max(Math.Max(Math.Abs(S0), Math.Abs(S1)), Math.Abs(S2)) * 0.000001

                If S0 + StolMC >= S1 And S1 + StolMC >= S2 Then
                    state = 1
                Else
                    If sr0 * (1 - sinpsi) - 2 * sr1 + sr2 * (1 + sinpsi) >= 0 Then
                        right = True
                    Else
                        right = False
                    End If
                    dg = 0
                    If right = True Then
                        f1 = sr0 - sr1 + (sr0 + sr1) * sinphi
                        g0 = 2 * G * (1 + sinphi + sinpsi - sinphi * sinpsi / 3) + 4 * K * sinphi * sinpsi
                    Else
                        f1 = sr1 - sr2 + (sr1 + sr2) * sinphi
                        g0 = 2 * G * (1 - sinphi - sinpsi - sinphi * sinpsi / 3) + 4 * K * sinphi * sinpsi
                    End If

                    f2 = f1 - 2 * cosphi * co
                    g1 = 4 * G * (1 + sinphi * sinpsi / 3) + 4 * K * sinphi * sinpsi
                    dg = g1 / (g1 ^ 2 - g0 ^ 2) * fMC - g0 / (g1 ^ 2 - g0 ^ 2) * f2
                    dgb = -g0 / (g1 ^ 2 - g0 ^ 2) * fMC + g1 / (g1 ^ 2 - g0 ^ 2) * f2

                    If right = True Then
                        S0 = sr0 - ds * (dg + dgb)
                        S1 = sr1 + dsb * dg + dss * dgb
                        S2 = sr2 + dss * dg + dsb * dgb
                    Else
                        S0 = sr0 - ds * dg + dsb * dgb
                        S1 = sr1 + dsb * dg - ds * dgb
                        S2 = sr2 + dss * (dg + dgb)
                    End If
                    StolMC = Math.Max(Math.Max(Math.Abs(S0), Math.Abs(S1)), Math.Abs(S2)) * 0.000001
                    If S0 + StolMC >= S1 And S1 + StolMC >= S2 Then
                        state = 2
                    Else
                        If sinphi = 0 Then
                            MsgBox("apex return not possible.")
                        End If
                        If sinpsi = 0 Then
                            MsgBox("apex return not possible.")
                        End If
                        state = 3
                        S0 = cosphi / sinphi * co
                        S1 = cosphi / sinphi * co
                        S2 = cosphi / sinphi * co
                        dg = (-cosphi / sinphi * co + pm) / K
                    End If
                End If
                IsYielded = True
            Else
                ' A Mohr–Coulomb value at or below tol sets IsYielded False, so below the trial
                ' stress sigs is returned and state becomes 0, even after a hardening return.
                IsYielded = False


            End If


        End If


        If IsYielded = True Then

            ' Returned values go back to their original slots, and no rotation is needed in
            ' principal axes.
            sigs(ii0) = S0
            sigs(ii1) = S2
            sigs(ii2) = S1

            Sn(0) = sigs(0)
            Sn(1) = sigs(1)
            Sn(2) = sigs(2)

            stotTemp(0) = Sn(0)
            stotTemp(1) = Sn(1)
            stotTemp(2) = Sn(2)
            ' Unlike the plane-strain update, the full de(2) is added, since it is a principal
            ' normal strain here.
            etotTemp(0) = etot(0) + de(0)
            etotTemp(1) = etot(1) + de(1)
            etotTemp(2) = etot(2) + de(2)

        Else
            state = 0

            Sn(0) = sigs(0)
            Sn(1) = sigs(1)
            Sn(2) = sigs(2)

            stotTemp(0) = Sn(0)
            stotTemp(1) = Sn(1)
            stotTemp(2) = Sn(2)
            etotTemp(0) = etot(0) + de(0)
            etotTemp(1) = etot(1) + de(1)
            etotTemp(2) = etot(2) + de(2)
        End If
    End Sub
    ''' <summary>
    ''' Tangent for the principal update: the isotropic stiffness with Eur and v divided by fac =
    ''' 1.5, whatever the state. With v = 0.2 and Eur = 30000 the diagonal is 22222 and the
    ''' off-diagonal 5556.
    ''' </summary>
    Public Overrides Sub CalculationDnPrinc(ByRef Dn(,) As Double)


        Dim bb1, bb2, fac As Double

        bb1 = (1 - v) / (1 + v) / (1 - 2 * v) * Eur
        bb2 = v / (1 + v) / (1 - 2 * v) * Eur
        fac = 1.5


        For i = 0 To 2
            For j = 0 To 2
                If i = j Then
                    Dn(i, j) = bb1 / fac
                Else
                    Dn(i, j) = bb2 / fac

                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Commits the last Sn call by copying strains, stresses, gp and the excess pore stress; state
    ''' and right stay as that call left them.
    ''' </summary>
    Public Overrides Sub update()

        For i = 0 To 3
            etot(i) = etotTemp(i)

        Next


        For i = 0 To 3
            stot(i) = stotTemp(i)

        Next

        gp = gptemp
        SexcessPore = SexcessPoreTemp
    End Sub
    ''' <summary>
    ''' Hardening yield value: the hyperbolic axial strain qa·q/(E50(qa − q)), minus its elastic
    ''' part 2q/Eur, minus gp; a positive value means yield. The untyped parameters shadow the
    ''' fields E50, Eur and gp inside the function, and Eur is ByRef but not assigned.
    ''' </summary>
    Public Function yieldingFunction(qa, E50, q, ByRef Eur, gp)

        ' At or beyond the asymptote the value is fixed at 1, so finite-difference slopes there
        ' are zero; this is why the edge returns compute starting points past qa = q.
        If q >= qa Then
            yieldingFunction = 1
        Else

            ' Example: qa = 200, q = 100, E50 = 10000, Eur = 30000 and gp = 0.01 give 0.02 −
            ' 0.00667 − 0.01 = 0.0033.
            yieldingFunction = (qa / E50 * q) / (qa - q) - 2 * q / Eur - gp

        End If

    End Function

    ''' <summary>
    ''' Power law on the confining term, where −s1 is the compressive stress with a floor of
    ''' 0.1·sigmaref. Example: co = 0, m = 0.5, s1 = −400 and sigmaref = 100 give (400/100)^0.5 = 2,
    ''' so E50 = 2·E50ref.
    ''' </summary>
    Public Function CalcE50(s1)

        CalcE50 = E50ref * ((sinphi * Math.Max(-s1, 0.1 * sigmaref) + co * cosphi) / (sinphi * sigmaref + co * cosphi)) ^ m

    End Function

    ''' <summary>
    ''' Same law and exponent as CalcE50, scaled by Eurref.
    ''' </summary>
    Public Function CalcEur(s1)

        CalcEur = Eurref * (((sinphi * Math.Max(-s1, 0.1 * sigmaref) + co * cosphi) / (sinphi * sigmaref + co * cosphi)) ^ m)

    End Function
    ''' <summary>
    ''' Asymptotic deviator: the failure deviator 2(co·cosphi − sigma1·sinphi)/(1 − sinphi) divided
    ''' by Rf. Example: sinphi = 0.5, co = 0 and sigma1 = −100 give 2·50/0.5/0.9 = 222.2.
    ''' </summary>
    Public Function calcQa(sigma1 As Double)
        Return 2 * (-sigma1 * sinphi + co * cosphi) / (1 - sinphi) / Rf
    End Function
    ''' <summary>
    ''' Builds a hardeningOptold from the material parameters only, with MATid 1.
    ''' </summary>
    Public Function CopyMat()
        ' The new object starts with zero stress, strain and gp, and with IgnoreHardening False.
        Return New hardeningOptold(1, E50ref, Eurref, m, sigmaref, v, co, phi, psi, Kw)

    End Function

    ''' <summary>
    ''' Returns the stot array itself, so writes by the caller change the committed stress.
    ''' </summary>
    Public Overrides Function getStress()
        Return stot
    End Function


    ''' <summary>
    ''' Eigenvalues of the 2D tensor (sx, sy, sxy) go into sp(0) ≥ sp(1), and column k of eigproj
    ''' holds the xx, yy and xy components of the projection onto direction k. repeat reports nearly
    ''' equal eigenvalues.
    ''' </summary>
    Sub spec2D(ByVal sx As Double,
              ByVal sy As Double,
              ByVal sxy As Double,
              ByRef sp() As Double,
              ByRef eigproj(,) As Double,
              ByRef repeat As Boolean)
        'Finds the eigenvalues and eigenvectors (represented as
        'eigenprojections) of the 2D stress tensor
        '-----------------------------------------------------------------------
        Dim trace As Double, dum2 As Double
        Dim rad As Double,
          N0 As System.Double,
          ratio As Double

        'Find eigenvalues
        '----------------
        ' Initiate some values
        Dim MaxSigma As Double

        ' Define the trace of stress tensor
        trace = (sx + sy)

        ' Find principal stress: Must solve characteristic equation
        rad = Math.Sqrt((sx - sy) ^ 2 + 4 * sxy ^ 2)

        ' Eigenvalues
        sp(0) = 0.5 * (trace + rad)
        ' sp = (trace ± rad)/2. Example: sx = −100, sy = −50 and sxy = 0 give trace −150 and rad
        ' 50, so sp(0) = −50 and sp(1) = −100.
        sp(1) = 0.5 * (trace - rad)

        ' Find eigenvectors
        '------------------
        ' The eigen direction is found with orthogonality rule

        ' Adjustments for repeated eigenvalues
        ratio = sp(0) - sp(1)

        ' ratio is the eigenvalue gap relative to the larger magnitude, and rad ≥ 0 keeps it
        ' non-negative. For a zero tensor MaxSigma is 0, ratio stays 0 and repeat is set.
        MaxSigma = Math.Max(Math.Abs(sp(0)), Math.Abs(sp(1)))

        If MaxSigma <> 0 Then
            ratio = ratio / MaxSigma

        End If


        repeat = False
        ' Below a relative gap of 1e-5 the closed form would divide by a near-zero gap. Instead,
        ' MathNet's symmetric eigen-decomposition supplies the vectors, and the projections are
        ' built from their components, with row 2 holding the xy product.
        If ratio < 0.00001 Then
            repeat = True
            Dim simA As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(2, 2)
            simA(0, 0) = sx
            simA(0, 1) = sxy
            simA(1, 0) = sxy
            simA(1, 1) = sy

            'Calculate eigenvectors and eigenvalues
            Dim evd3 As MathNet.Numerics.LinearAlgebra.Factorization.Evd(Of Double)
            evd3 = simA.Evd(Symmetricity.Symmetric)

            Dim eigenvector As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = evd3.EigenVectors
            eigproj(0, 0) = eigenvector(0, 0) ^ 2
            eigproj(1, 0) = eigenvector(1, 0) ^ 2
            eigproj(2, 0) = eigenvector(0, 0) * eigenvector(1, 0)

            eigproj(0, 1) = eigenvector(0, 1) ^ 2
            eigproj(1, 1) = eigenvector(1, 1) ^ 2
            eigproj(2, 1) = eigenvector(0, 1) * eigenvector(1, 1)


        Else

            ' Closed form E_k = (σ − λ_other·I)/(λ_k − λ_other), since dum2 = −λ_other. In the
            ' example above k = 0 gives N0 = 1/50 and column (0, 1, 0), the projection onto y.
            For k As Integer = 0 To 1

                dum2 = sp(k) - trace
                N0 = 1 / (sp(k) + dum2)
                eigproj(0, k) = N0 * (sx + dum2)
                eigproj(1, k) = N0 * (sy + dum2)
                eigproj(2, k) = N0 * sxy

            Next


        End If

    End Sub

    ''' <summary>
    ''' Takes untyped N and A, so its indexing is late bound. It sets ATEMP to the identity and
    ''' copies the diagonal of A into C and dummy. For up to 50 passes it sums the magnitudes of the
    ''' entries above the diagonal and compares the sum with tol; the arrays it fills are local.
    ''' </summary>
    Sub numeric(ByVal N As Object,
              ByVal A As Object)
        Dim i, j As Object
        Dim dummy(0 To N) As Double
        Dim ATEMP(0 To N, 0 To N) As Double
        Dim C(0 To N) As Double
        Dim d(0 To N) As Double
        Dim REMAIN, ELEMNT, G As Double
        For i = 0 To N
            For j = 0 To N
                ATEMP(i, j) = 0
            Next j
            ATEMP(i, i) = 1
        Next i

        For i = 0 To N
            C(i) = A(i, i)
            dummy(i) = C(i)
            d(i) = 0
        Next i

        For ITER = 1 To 50
            REMAIN = 0
            For i = 0 To N - 1
                For j = i + 1 To N

                    REMAIN = REMAIN + Math.Abs(A(i, j))

                Next j
            Next i
            If Not (REMAIN > tol) Then
                If ITER > 4 Then
                    ELEMNT = 2 * REMAIN / (N ^ 2)
                Else

                    ELEMNT = 0
                End If

                For i = 0 To N - 1

                    For j = i + 1 To N

                        G = 100 * Math.Abs(A(i, j))

                        If ITER > 4 And Math.Abs(dummy(i)) + G = Math.Abs(dummy(i)) Then
                        End If

                    Next j
                Next i
            End If
        Next ITER
    End Sub

End Class
