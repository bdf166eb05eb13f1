Public Class DruckerPragerOpt2
    Inherits constitutiveLawOpt
    Public ModelType As String = "DruckerPrager"

    Private E, v, G, co, eta, etaBar, ksi As Double
    Private K As Double
    Private tol As Double = 0.000001 'tolerance    
    Private dg As Double
    Private RetrunSurface As Integer
    Private edev(3) As Double 'deviatoric elastic strain tensor
    Private ph, ps As Double 'friction angle and flow angle
    Private ee(5), etot(5), stot(5) As Double
    Private eeTemp(5), etotTemp(5), stotTemp(5) As Double

    Public TensionCUTOFF As Boolean = False
    Public Pt As Double

    ''' <summary>
    ''' Returns a copy, so callers cannot alter the committed strain.
    ''' </summary>
    Public Function getetot()
        getetot = etot.Clone
    End Function

    Sub New(ByVal MATid, ByVal E, ByVal v, ByVal co, ByVal phi, ByVal psi, ByVal Kw)

        Me.Kw = Kw
        Me.MATid = MATid
        Me.E = E
        Me.v = v
        Me.G = E / 2 / (1 + v)
        ' K divides by 1 - 2v, so v must stay below 0.5.
        Me.K = E / 3 / (1 - 2 * v)
        Me.co = co

        ph = phi
        ps = psi
        ' Drucker-Prager constants
        eta = 3 * Math.Tan(phi) / Math.Sqrt(9 + 12 * Math.Tan(phi) ^ 2)
        ksi = 3 / Math.Sqrt(9 + 12 * Math.Tan(phi) ^ 2)
        etaBar = 3 * Math.Tan(psi) / Math.Sqrt(9 + 12 * Math.Tan(psi) ^ 2)


        ' The constructor always switches the cutoff on, overriding the field default.
        TensionCUTOFF = True     ' True:1 = cut off tension, False:0 = no cut off
        Pt = co ' tension

    End Sub

    Overrides Sub CalculationSnPlaneStrain(ByRef de() As Double, ByRef Sn() As Double)
        'De(4):           incremental strain
        'Sn(4):           new stress
        '	
        'RETURN MAPPING = 1 regular return mapping point at stress corner
        'MAPPING = 2 apex return mapping point
        'MAPPING = 3 tension chopped region

        Dim evol, p, q As Double

        'trial deviatoric strain components,
        'which at most will be modified by the returing algorithm

        'first compute trial mean pressure and deviatoric strain components
        evol = ee(0) + de(0) + ee(1) + de(1) + ee(2)
        p = K * evol

        edev(0) = ee(0) + de(0) - evol / 3
        edev(1) = ee(1) + de(1) - evol / 3
        ' de(2) is engineering shear strain. Halving it gives the tensor component that ee(5) and
        ' edev(2) hold. The out-of-plane strain ee(2) gets no increment under plane strain.
        edev(2) = ee(5) + de(2) / 2.0F
        edev(3) = ee(2) - evol / 3

        Dim es(3) As Double
        'compute trial stress and then invariant measures
        es(0) = 2 * G * edev(0)
        es(1) = 2 * G * edev(1)
        es(2) = G * edev(2) * 2
        es(3) = 2 * G * edev(3)

        ' sqrt(J2): the xy shear appears twice in s:s, so 0.5*(2*sxy^2) leaves es(2)^2 unscaled.
        q = Math.Sqrt(es(2) ^ 2.0F + 0.5F * (es(0) ^ 2.0F + es(1) ^ 2.0F + es(3) ^ 2.0F)) 'only stress deviator is taken in acount
        Dim PHYI As Double = q + eta * p - ksi * co
        Dim yieldP As Double = PHYI
        ' Scaling by |co| makes tol a relative tolerance. With co = 0 the raw yield value is
        ' compared.
        If co <> 0 Then
            yieldP = yieldP / Math.Abs(co)
        End If

        If yieldP <= tol Then
            'trial status is elastic
            'but first check for tension cutoff

            If TensionCUTOFF = True And p > Pt Then
                IsYielded = True
                RetrunSurface = 3
                dg = (p - Pt) / 3 / K

                Sn(0) = es(0) + Pt
                Sn(1) = es(1) + Pt
                Sn(2) = es(2)
                Sn(3) = es(3) + Pt

                'update elastic strains
                evol = Pt / K
                ' Elastic strains are rebuilt from the returned stress: the deviator divided by
                ' 2G, plus a third of Pt/K on each normal component.
                eeTemp(0) = es(0) / 2 / G + evol / 3
                eeTemp(1) = es(1) / 2 / G + evol / 3
                eeTemp(2) = es(3) / 2 / G + evol / 3
                eeTemp(5) = es(2) / 2 / G

                'update total stress
                stotTemp(0) = Sn(0)
                stotTemp(1) = Sn(1)
                stotTemp(2) = Sn(2)
                stotTemp(3) = Sn(3)

                'update total strain
                etotTemp(0) = etot(0) + de(0)
                etotTemp(1) = etot(1) + de(1)
                etotTemp(5) = etot(5) + de(2) / 2.0F


            Else

                'TRIAL STATE IS ELASTIC
                Sn(0) = es(0) + p
                Sn(1) = es(1) + p
                Sn(2) = es(2)
                Sn(3) = es(3) + p

                'update total stress
                stotTemp(0) = Sn(0)
                stotTemp(1) = Sn(1)
                stotTemp(2) = Sn(2)
                stotTemp(3) = Sn(3)

                'update elastic strains
                eeTemp(0) = ee(0) + de(0)
                eeTemp(1) = ee(1) + de(1)
                eeTemp(2) = ee(2)
                eeTemp(5) = ee(5) + de(2) / 2.0F

                'update total strain
                etotTemp(0) = etot(0) + de(0)
                etotTemp(1) = etot(1) + de(1)
                etotTemp(2) = etot(2)
                etotTemp(5) = etot(5) + de(2) / 2.0F

                IsYielded = False
            End If

        Else ' Plastic behavior

            IsYielded = True
            ' Closed-form plastic multiplier. The yield function is linear in dg: q - G*dg +
            ' eta*(p - K*etaBar*dg) - ksi*co = PHYI - dg*(G + K*eta*etaBar), so setting it to zero
            ' needs no iteration.
            dg = PHYI / (G + K * eta * etaBar)

            'compute value for take out of yielding surface
            Dim toutd As Double = q - G * dg
            Dim Sm As Double

            ' A negative toutd means the return would give a negative deviatoric norm, so the
            ' point cannot map onto the cone surface and goes to the apex instead.
            If toutd >= 0.0 Then
                'regular return mapping point at stress corner
                RetrunSurface = 1
                Sm = p - K * etaBar * dg
                'compute scalar x and normal vector
                PHYI = toutd + eta * Sm - ksi * co

                Dim x As Double
                If q = 0 Then
                    x = 0
                Else
                    ' x shrinks the trial deviator so that its norm drops from q to q - G*dg.
                    x = 1.0 - (G * dg / q)
                End If
                'update meam pressure
                Sn(0) = x * es(0) + Sm
                Sn(1) = x * es(1) + Sm
                Sn(2) = x * es(2)
                Sn(3) = x * es(3) + Sm

                'update total stress
                stotTemp(0) = Sn(0)
                stotTemp(1) = Sn(1)
                stotTemp(2) = Sn(2)
                stotTemp(3) = Sn(3)

                'update elastic strain
                x = x / 2 / G
                evol = Sm / K
                eeTemp(0) = x * es(0) + evol / 3
                eeTemp(1) = x * es(1) + evol / 3
                eeTemp(2) = x * es(3) + evol / 3
                eeTemp(5) = x * es(2)

                'update total strain
                etotTemp(0) = etot(0) + de(0)
                etotTemp(1) = etot(1) + de(1)
                etotTemp(5) = etot(5) + de(2) / 2.0F
            Else
                'apex return
                RetrunSurface = 2
                Dim etaR As Double = ksi / eta
                Dim Uterm As Double = -(co * etaR - p) / K

                ' Sm reduces to co*ksi/eta, the pressure where q = 0 on the cone. With a zero
                ' friction angle, eta is 0 and this division gives an infinite value.
                Sm = p - K * Uterm

                'update mean pressure
                Sn(0) = Sm
                Sn(1) = Sm
                Sn(3) = Sm

                stotTemp(0) = Sn(0)
                stotTemp(1) = Sn(1)
                stotTemp(2) = Sn(2)
                stotTemp(3) = Sn(3)

                'update elastic strains
                Dim ebar As Double = Sm / (K * 3)
                eeTemp(0) = ebar
                eeTemp(1) = ebar
                eeTemp(2) = ebar
                ' The deviator vanishes at the apex, so no elastic shear strain remains.
                eeTemp(5) = 0.0#

                'update total strain
                etotTemp(0) = etot(0) + de(0)
                etotTemp(1) = etot(1) + de(1)
                etotTemp(5) = etot(5) + de(2) / 2.0F
            End If

            ' Checked after either return, using the mean pressure Sm that the return produced.
            If TensionCUTOFF = True And Sm > Pt Then
                'apply tension cutoff
                RetrunSurface = 3
                dg = (p - Pt) / 3 / K
                Sm = Pt

                ' If the unscaled trial deviator still lies inside the cone at pressure Pt, only
                ' the pressure is cut. That is mode 3, whose tangent is purely deviatoric.
                If q + eta * Sm - ksi * co < tol Then
                    'update stress
                    Sn(0) = es(0) + Sm
                    Sn(1) = es(1) + Sm
                    Sn(2) = es(2)
                    Sn(3) = es(3) + Sm

                    'update elastic strain
                    evol = Sm / K
                    eeTemp(0) = es(0) / 2 / G + evol / 3 'update elastic strains
                    eeTemp(1) = es(1) / 2 / G + evol / 3
                    eeTemp(2) = es(3) / 2 / G + evol / 3
                    eeTemp(5) = es(2) / 2 / G

                    'update total stress
                    stotTemp(0) = Sn(0)
                    stotTemp(1) = Sn(1)
                    stotTemp(2) = Sn(2)
                    stotTemp(3) = Sn(3)

                    'update total strain
                    etotTemp(0) = etot(0) + de(0)
                    etotTemp(1) = etot(1) + de(1)
                    etotTemp(5) = etot(5) + de(2) / 2.0F

                Else
                    'apply apex return to tension changed yield surface
                    RetrunSurface = 4
                    ' Multiplier from q - G*dg + eta*Pt - ksi*co = 0, the cone evaluated at the
                    ' cutoff pressure.
                    dg = (q + eta * Pt - ksi * co) / G
                    Dim Uterm As Double = (p - Pt - K * etaBar * dg) / K / 3

                    Sm = Pt

                    toutd = q - G * dg
                    Dim x As Double

                    If q = 0 Then
                        x = 0
                    Else
                        x = 1.0F - (G * dg / q)
                    End If

                    Sn(0) = x * es(0) + Sm
                    Sn(1) = x * es(1) + Sm
                    Sn(2) = x * es(2)
                    Sn(3) = x * es(3) + Sm
                    'update total stress
                    stotTemp(0) = Sn(0)
                    stotTemp(1) = Sn(1)
                    stotTemp(2) = Sn(2)
                    stotTemp(3) = Sn(3)

                    'update elastic strain
                    x = x / 2 / G
                    evol = Sm / K
                    eeTemp(0) = x * es(0) + evol / 3
                    eeTemp(1) = x * es(1) + evol / 3
                    eeTemp(2) = x * es(3) + evol / 3
                    eeTemp(5) = x * es(2)

                    'update total strain
                    etotTemp(0) = etot(0) + de(0)
                    etotTemp(1) = etot(1) + de(1)
                    etotTemp(5) = etot(5) + de(2) / 2.0F
                End If
            End If

        End If

    End Sub
    Overrides Sub CalculationDnPlaneStrain(ByRef Dn(,) As Double)
        'Dn(5,5):            consistent tangent moduli

        If Not IsYielded Then
            'elastic point, return elastic tangent moduli
            For i = 0 To 2
                For j = 0 To 2
                    Dn(i, j) = 2 * G * DEVPRJ(i, j) + K * SOPID(i) * SOPID(j)
                Next
            Next
        Else
            If RetrunSurface = 2 Then

            ElseIf RetrunSurface = 1 Then
                'return is on yield surface, deviatoric and dilatant tangent moduli are computed
                Dim de As Double = Math.Sqrt(edev(0) ^ 2 + edev(1) ^ 2 + 2 * edev(2) ^ 2 + edev(3) ^ 2)
                Dim dep As Double 'dep=1.0/equivalent deviatoric strain, used to form the n-tensor
                If de = 0 Then
                    dep = 0.0#
                Else
                    dep = 1.0 / de
                End If

                'form unit tensor nN, which includes the sqrt(2) factor
                Dim nN(2) As Double
                For i = 0 To 2
                    nN(i) = edev(i) * dep
                Next

                'compute the scalars alpha, beta, gamma, zeta, and xsi
                Dim alpha As Double = 1.0 / (G + K * eta * etaBar)
                ' Since q = sqrt(2)*G*de, the term dg/(sqrt(2)*de) equals G*dg/q = 1 - x. So beta
                ' = 2*G*x, the deviatoric scaling used in the stress update.
                Dim beta As Double = 2 * G * (1 - (dg / (Math.Sqrt(2) * de)))
                Dim zeta As Double = beta / 3
                Dim gamma As Double = 2 * G * ((dg / (Math.Sqrt(2) * de)) - G * alpha)
                Dim delta As Double = -Math.Sqrt(2) * G * K * alpha
                Dim xsi As Double = K * ((1.0 - K * eta * etaBar * alpha))

                'compute the deviatoric and dilatant elasto-plastic consistent tangent moduli
                For i = 0 To 2
                    For j = 0 To 2
                        Dn(i, j) = beta * FOID(i, j) + gamma * nN(i) * nN(j) + delta * (eta * nN(i) * SOPID(j) + etaBar * SOPID(i) * nN(j)) + (xsi - zeta) * SOPID(i) * SOPID(j)
                    Next
                Next

            ElseIf RetrunSurface = 3 Then
                'return is on tension cut off surface, only deviatoric tangent moduli are computed
                For i = 0 To 2
                    For j = 0 To 2
                        Dn(i, j) = 2 * G * DEVPRJ(i, j)
                    Next
                Next
            ElseIf RetrunSurface = 4 Then
                Dim de As Double = Math.Sqrt(edev(0) ^ 2 + edev(1) ^ 2 + 2 * edev(2) ^ 2 + edev(3) ^ 2)
                Dim dep As Double 'dep=1.0/equivalent deviatoric strain, used to form the n-tensor
                If de = 0 Then
                    dep = 0.0#
                Else
                    dep = 1.0 / de
                End If

                'form unit tensor nN, which includes the sqrt(2) factor
                Dim nN(2) As Double
                For i = 0 To 2
                    nN(i) = edev(i) * dep
                Next

                'compute the scalars alpha, beta, gamma, zeta, and xsi
                Dim alpha As Double = 1.0 / G
                Dim beta As Double = 2 * G * (1 - (dg / (Math.Sqrt(2) * de)))
                Dim zeta As Double = beta / 3
                Dim gamma As Double = 2 * G * ((dg / (Math.Sqrt(2) * de)) - G * alpha)
                Dim xsi As Double = K * (1)

                'compute the deviatoric and dilatant elasto-plastic consistent tangent moduli
                For i = 0 To 2
                    For j = 0 To 2
                        Dn(i, j) = beta * FOID(i, j) + gamma * nN(i) * nN(j) + (xsi - zeta) * SOPID(i) * SOPID(j)
                    Next
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits the trial state. CalculationSnPlaneStrain reads only ee and etot and writes the Temp
    ''' arrays, so it can be rerun from the same committed state until this is called.
    ''' </summary>
    Public Overrides Sub update()

        For i = 0 To 5
            ee(i) = eeTemp(i)
            etot(i) = etotTemp(i)
            stot(i) = stotTemp(i)
        Next
        SexcessPore = SexcessPoreTemp

    End Sub

    Function YieldingStress(ByRef etotalplastic, ByRef Syo, ByRef Ho)
        YieldingStress = Syo + Ho * etotalplastic
    End Function


    ''' <summary>
    ''' Only the constants are passed on. Committed strains and stresses start fresh, and
    ''' TensionCUTOFF and Pt take their constructor values.
    ''' </summary>
    Public Function CopyMat()
        CopyMat = New DruckerPragerOpt2(Me.MATid, Me.E, Me.v, Me.co, Me.ph, Me.ps, Me.Kw)
    End Function

    ''' <summary>
    ''' Returns the array itself, not a copy. Writes by the caller change the committed stress.
    ''' </summary>
    Public Overrides Function getStress()
        getStress = stot
    End Function

End Class
