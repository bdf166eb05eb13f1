Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports System.Math

Public Class ModCamClay
    Inherits constitutiveLaw

    ''' <summary>
    ''' Commits the trial state of the last stress call. Until then ee, etot and etotalplastic hold
    ''' the last accepted step, so an iteration is discarded by not calling this.
    ''' </summary>
    Public Overrides Sub update()
        ee = eeTemp.Clone
        etot = etotTemp.Clone
        etotalplastic = etotalplasticTemp
    End Sub

    Public ModelType As String = "MohrCoulomb"
    Dim E As Double 'Young's modulus
    Dim v As Double 'Poisson's ratio
    Dim G As Double 'Shear modulus
    Dim K As Double 'Bulk modulus
    Dim hta As Double 'friction variable of the yielding function
    Dim htapaula As Double 'dilation variable of the plastic potential function
    Dim ksi As Double 'variable for cohesion part of yielding function
    Dim co As Double 'cohesion
    Dim Ho As Double 'Hardening parameter
    Dim phi As Single
    Dim psi As Single

    Dim ee As New DenseMatrix(6, 1) 'elastic strain vector
    Public etot As New DenseMatrix(6, 1) 'total strain vector
    Dim etotalplastic As Double 'total plastic strain
    Dim eeTemp As New DenseMatrix(6, 1) 'elastic strain vector
    Dim etotTemp As New DenseMatrix(6, 1) 'total strain vector
    Dim etotalplasticTemp As Double 'total plastic strain
    Dim Cel As New DenseMatrix(6, 6) 'Elastic stiffness matrix
    Dim Identity As New DenseMatrix(6, 1)

    ''' <summary>
    ''' Returns a copy so callers cannot alter the stored total strain.
    ''' </summary>
    Public Function getetot()
        Return etot.Clone

    End Function

    Public Sub New(ByVal MATid, ByVal E, ByVal v, ByVal c, ByVal phi, ByVal psi, ByVal H) 'psi = dilation angle

        Identity(0, 0) = 1.0
        Identity(1, 0) = 1.0
        Identity(2, 0) = 1.0
        Me.MATid = MATid
        Me.E = E
        Me.v = v

        'elastic constants
        G = E / 2 / (1 + v)
        ' v must stay below 0.5, since 1 - 2*v divides here and in lam.
        K = E / 3 / (1 - 2 * v)
        Dim lam As Double
        lam = E / (1 - 2 * v) / (1 + v)

        Cel(0, 0) = (1 - v) * lam
        Cel(0, 1) = v * lam
        Cel(0, 2) = v * lam
        Cel(1, 0) = v * lam
        Cel(1, 1) = (1 - v) * lam
        Cel(1, 2) = v * lam
        Cel(2, 0) = v * lam
        Cel(2, 1) = v * lam
        Cel(2, 2) = (1 - v) * lam
        ' The shear diagonal equals G, so Cel acts on engineering shear. With E = 1000 and v =
        ' 0.25: lam = 1600, Cel(0,0) = 1200, Cel(0,1) = 400, Cel(3,3) = 400 = G.
        Cel(3, 3) = (0.5 - v) * lam
        Cel(4, 4) = (0.5 - v) * lam
        Cel(5, 5) = (0.5 - v) * lam

        'variables of the yielding and plastic potential functions
        Me.phi = phi
        Me.psi = psi
        ' Math.Tan takes radians. For phi = 30 degrees: tan = 0.577, root = 3.606, hta = 0.480,
        ' ksi = 0.832. htapaula enters only the flow direction, so flow is non-associated when psi
        ' differs from phi.
        hta = 3 * Tan(phi) / Sqrt(9 + 12 * (Tan(phi)) ^ 2)
        ksi = 3 / Sqrt(9 + 12 * (Tan(phi)) ^ 2)
        htapaula = 3 * Tan(psi) / Sqrt(9 + 12 * (Tan(psi)) ^ 2)

        'parameters for hardening
        co = c
        Ho = H

    End Sub

    ''' <summary>
    ''' Increment is ordered xx, yy, zz, yz, xz, xy with engineering shear. Stress goes into Sn and
    ''' tangent into Dep; only the Temp fields change here.
    ''' </summary>
    Public Overrides Sub CalculationDepSn3D(ByRef dePS As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)

        'laws based on reference [1]

        'writing the strain vector in 3D
        Dim estr As New DenseMatrix(6, 1)
        estr(0, 0) = dePS(0, 0)
        estr(1, 0) = dePS(1, 0)
        estr(2, 0) = dePS(2, 0)
        ' Engineering shear strains are halved to tensor shear strains, the form in which ee and
        ' eeTemp are kept; getStress doubles them back before multiplying by Cel.
        estr(3, 0) = dePS(3, 0) / 2
        estr(4, 0) = dePS(4, 0) / 2
        estr(5, 0) = dePS(5, 0) / 2

        'trial stress calculation
        'calculation of mean stress and trial stress vector
        Dim eeTrial As Matrix(Of Double) = (estr.Add(ee))
        Dim tr As Double = eeTrial(0, 0) + eeTrial(1, 0) + eeTrial(2, 0) 'trace of the trial elastic strain tensor in voigt form
        ' Multiply(1) yields a separate matrix, so removing the mean from eed leaves eeTrial intact.
        Dim eed As Matrix(Of Double) = eeTrial.Multiply(1)
        eed(0, 0) = eed(0, 0) - tr / 3
        eed(1, 0) = eed(1, 0) - tr / 3
        eed(2, 0) = eed(2, 0) - tr / 3
        Dim trial_s_dev As Matrix(Of Double) = eed.Multiply(2 * G)
        Dim trialsmean As Double = K * tr 'mean stress trial
        Dim st As Matrix(Of Double) = trial_s_dev.Clone
        st(0, 0) += trialsmean
        st(1, 0) += trialsmean
        st(2, 0) += trialsmean

        'boundary checking
        Dim fc As Double
        Dim dg As Double
        ' Drucker-Prager form sqrt(J2) + hta*p - ksi*cohesion; fc <= 0 means the trial state is
        ' admissible.
        fc = Sqrt(J2s(trial_s_dev)) + hta * trialsmean - ksi * YieldingStress(etotalplastic, co, Ho)

        If (fc <= 0) Then
            'elastic

            'normal stress
            Sn(0, 0) = st(0, 0)
            Sn(1, 0) = st(1, 0)
            Sn(2, 0) = st(2, 0)
            Sn(3, 0) = st(3, 0)
            Sn(4, 0) = st(4, 0)
            Sn(5, 0) = st(5, 0)

            'Store trial values of plastic deviatoric strain and elastic deviatoric strain
            'the values will be updated or dumped at the end of the iteration
            etotTemp = etot.Add(estr)
            eeTemp = ee.Add(estr)

            IsYielded = False
        Else
            'yielding
            IsYielded = True

            'calculation of scalar multiplier dg

            dg = (Sqrt(J2s(trial_s_dev)) + hta * trialsmean - ksi * YieldingStress(etotalplastic, co, Ho)) / (G + K * hta * htapaula + Ho * ksi ^ 2)

            'find stress depending on boundary
            If (Sqrt(J2s(trial_s_dev)) - G * dg >= 0) Then

                'plasticity at the main surface
                Dim sig As Object = trial_s_dev.Multiply(1 - dg * G / Sqrt(J2s(trial_s_dev)))
                ' The deviator was scaled by 1 - G*dg/sqrt(J2), which the branch test keeps at
                ' zero or above; a negative factor would carry the stress past the cone tip, which
                ' the apex branch handles instead.
                Dim Sigma_New As Object = trialsmean - K * htapaula * dg
                Dim sig_corr As Object = sig.Clone
                sig_corr(0, 0) = sig_corr(0, 0) + Sigma_New
                sig_corr(1, 0) = sig_corr(1, 0) + Sigma_New
                sig_corr(2, 0) = sig_corr(2, 0) + Sigma_New
                Sn(0, 0) = sig_corr(0, 0)
                Sn(1, 0) = sig_corr(1, 0)
                Sn(2, 0) = sig_corr(2, 0)
                Sn(3, 0) = sig_corr(3, 0)
                Sn(4, 0) = sig_corr(4, 0)
                Sn(5, 0) = sig_corr(5, 0)

                'Store trial values of plastic deviatoric strain and elastic deviatoric strain
                'the values will be updated or dumped at the end of the iteration

                eeTemp = sig.Multiply(1 / (2 * G))
                ' Elastic strain is rebuilt from the corrected stress: deviator over 2G plus mean
                ' stress over 3K on each normal entry, since volumetric strain is p/K split over
                ' three axes.
                eeTemp(0, 0) = eeTemp(0, 0) + Sigma_New / 3 / K
                eeTemp(1, 0) = eeTemp(1, 0) + Sigma_New / 3 / K
                eeTemp(2, 0) = eeTemp(2, 0) + Sigma_New / 3 / K

                etotTemp = etot.Add(estr)

                ' etotalplastic is the hardening variable read by YieldingStress: it grows by
                ' ksi*dg on the cone and by h11*depsv at the apex.
                etotalplasticTemp = etotalplastic + ksi * dg

            Else
                'plasticity at the apex
                Dim h11 As Double
                Dim h12 As Double
                Dim depsv As Double

                h11 = ksi / htapaula
                h12 = ksi / hta

                ' depsv is the volumetric plastic strain increment: it makes (co +
                ' Ho*(etotalplastic + h11*depsv))*h12 equal the new mean stress trialsmean
                ' - K*depsv. Linear hardening allows this closed form.
                depsv = -(YieldingStress(etotalplastic, co, Ho) * h12 - trialsmean) / (h11 * h12 * Ho + K)

                Dim Sigma_New As Object = trialsmean - K * depsv

                Sn(0, 0) = Sigma_New
                Sn(1, 0) = Sigma_New
                Sn(2, 0) = Sigma_New

                'Store trial values of plastic deviatoric strain and elastic deviatoric strain
                'the values will be updated or dumped at the end of the iteration

                eeTemp = estr.Multiply(0)
                ' At the apex the elastic strain is purely volumetric; deviatoric entries stay
                ' zero.
                eeTemp(0, 0) = Sigma_New / 3 / K
                eeTemp(1, 0) = Sigma_New / 3 / K
                eeTemp(2, 0) = Sigma_New / 3 / K
                etotTemp = etot.Add(estr)
                etotalplasticTemp = etotalplastic + h11 * depsv
            End If
        End If

        'If yield is violated 
        If (fc <= 0) Then
            'elastic
            For i As Integer = 0 To 5
                For j As Integer = 0 To 5
                    Dep(i, j) = Cel(i, j)
                Next
            Next

        Else

            'plastic

            If (Sqrt(J2s(trial_s_dev)) - G * dg >= 0) Then
                'parts of eq.(3.40), p. 87-88
                Dim sempl = l2normTensor(eed)
                ' On this branch fc > 0 and sqrt(J2) >= G*dg; with positive G, K, hta, htapaula
                ' and Ho, dg > 0, so sempl is not zero. sqrt(J2) of the trial deviator equals
                ' sqrt(2)*G*sempl, so dg/sqrt(2)/sempl matches G*dg/sqrt(J2) from the stress
                ' update.
                Dim F1 As Object = eed.Multiply(1 / sempl)
                Dim s5 As Double = 1 / (G + K * hta * htapaula + ksi ^ 2 * Ho)

                ' The deviatoric stiffness 2G is reduced by the same factor the stress update
                ' used, then coupling terms are added; hta and htapaula enter separately, so Dep
                ' is unsymmetric when phi and psi differ.
                Dim a1 As DenseMatrix = ConstantValues.Id.Multiply(2.0 * G * (1 - dg / Sqrt(2.0) / sempl))
                a1 = a1.Add(F1.TransposeAndMultiply(F1).Multiply(2.0 * G * (dg / Sqrt(2.0) / sempl - G * s5)))
                a1 = a1.Subtract(F1.TransposeAndMultiply(Identity).Multiply(Sqrt(2.0) * G * s5 * K * hta))
                a1 = a1.Subtract(Identity.TransposeAndMultiply(F1).Multiply(Sqrt(2.0) * G * s5 * K * htapaula))
                a1 = a1.Add(Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K * hta * htapaula * s5)))

                For i As Integer = 0 To 5
                    For j As Integer = 0 To 5
                        Dep(i, j) = a1(i, j)
                    Next
                Next

            Else
                'apex
                Dim h11 As Double = ksi / hta
                Dim h12 As Double = ksi / htapaula
                ' At the apex only volumetric stiffness remains; with Ho = 0 it is zero.
                Dim Dij As DenseMatrix = Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K / (K + h11 * h12 * Ho)))
                For i As Integer = 0 To 5
                    For j As Integer = 0 To 5
                        Dep(i, j) = Dij(i, j)
                    Next
                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Increment is xx, yy and engineering xy, with zz taken as zero. Sn and Dep use the same three
    ''' entries, taken from 3D rows and columns 0, 1 and 5.
    ''' </summary>
    Public Overrides Sub CalculationDepSnPlaneStrain(ByRef dePS As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)

        'laws based on reference [1]

        'writing the strain vector in 3D
        Dim estr As New DenseMatrix(6, 1)
        estr(0, 0) = dePS(0, 0)
        estr(1, 0) = dePS(1, 0)
        estr(5, 0) = dePS(2, 0) / 2

        'trial stress calculation
        'calculation of mean and deviatoric stress

        'calculation of mean stress and trial stress vector
        Dim eeTrial As Matrix(Of Double) = (estr.Add(ee))
        ' ee(2,0) is kept although the zz increment is zero: after plastic steps the out-of-plane
        ' elastic strain need not vanish, and it feeds the trace.
        Dim tr As Double = eeTrial(0, 0) + eeTrial(1, 0) + eeTrial(2, 0)
        Dim eed As Matrix(Of Double) = eeTrial.Multiply(1)
        eed(0, 0) = eed(0, 0) - tr / 3
        eed(1, 0) = eed(1, 0) - tr / 3
        eed(2, 0) = eed(2, 0) - tr / 3
        Dim trial_s_dev As Matrix(Of Double) = eed.Multiply(2 * G)
        Dim trialsmean As Double = K * tr 'mean stress trial
        Dim st As Matrix(Of Double) = trial_s_dev.Clone
        st(0, 0) += trialsmean
        st(1, 0) += trialsmean
        st(2, 0) += trialsmean

        'boundary checking
        Dim fc As Double
        Dim dg As Double
        fc = Sqrt(J2s(trial_s_dev)) + hta * trialsmean - ksi * YieldingStress(etotalplastic, co, Ho)

        If (fc <= 0) Then
            'elastic

            'normal stress
            Sn(0, 0) = st(0, 0)
            Sn(1, 0) = st(1, 0)
            ' Only xx, yy and xy go back; the out-of-plane normal stress st(2,0) is computed but
            ' not returned.
            Sn(2, 0) = st(5, 0)

            ' Store trial values of plastic deviatoric strain and elastic deviatoric strain
            'the values will be updated or dumped at the end of the iteration
            etotTemp = etot.Add(estr)
            eeTemp = ee.Add(estr)

            IsYielded = False
        Else
            'yielding
            IsYielded = True

            'calculation of scalar multiplier dg

            dg = (Sqrt(J2s(trial_s_dev)) + hta * trialsmean - ksi * YieldingStress(etotalplastic, co, Ho)) / (G + K * hta * htapaula + Ho * ksi ^ 2)

            'find stress depending on boundary
            If (Sqrt(J2s(trial_s_dev)) - G * dg >= 0) Then

                'plasticity at the main surface
                Dim sig As Object = trial_s_dev.Multiply(1 - dg * G / Sqrt(J2s(trial_s_dev)))
                Dim Sigma_New As Object = trialsmean - K * htapaula * dg
                Dim sig_corr As Object = sig.Clone
                sig_corr(0, 0) = sig_corr(0, 0) + Sigma_New
                sig_corr(1, 0) = sig_corr(1, 0) + Sigma_New
                sig_corr(2, 0) = sig_corr(2, 0) + Sigma_New
                Sn(0, 0) = sig_corr(0, 0)
                Sn(1, 0) = sig_corr(1, 0)
                Sn(2, 0) = sig_corr(5, 0)

                'Store trial values of plastic deviatoric strain and elastic deviatoric strain
                'the values will be updated or dumped at the end of the iteration

                eeTemp = sig.Multiply(1 / (2 * G))
                eeTemp(0, 0) = eeTemp(0, 0) + Sigma_New / 3 / K
                eeTemp(1, 0) = eeTemp(1, 0) + Sigma_New / 3 / K
                eeTemp(2, 0) = eeTemp(2, 0) + Sigma_New / 3 / K

                etotTemp = etot.Add(estr)

                etotalplasticTemp = etotalplastic + ksi * dg

                UnitTest(st, dg)

            Else
                'plasticity at the apex
                Dim h11 As Double
                Dim h12 As Double
                Dim depsv As Double

                h11 = ksi / htapaula
                h12 = ksi / hta

                depsv = -(YieldingStress(etotalplastic, co, Ho) * h12 - trialsmean) / (h11 * h12 * Ho + K)

                Dim Sigma_New As Object = trialsmean - K * depsv

                Sn(0, 0) = Sigma_New
                Sn(1, 0) = Sigma_New
                ' At the apex the stress is hydrostatic, so the xy shear is zero.
                Sn(2, 0) = 0

                'Store trial values of plastic deviatoric strain and elastic deviatoric strain
                'the values will be updated or dumped at the end of the iteration

                eeTemp = estr.Multiply(0)
                eeTemp(0, 0) = Sigma_New / 3 / K
                eeTemp(1, 0) = Sigma_New / 3 / K
                eeTemp(2, 0) = Sigma_New / 3 / K
                etotTemp = etot.Add(estr)
                etotalplasticTemp = etotalplastic + h11 * depsv
            End If
        End If

        'If yield is violated 
        If (fc <= 0) Then
            'elastic
            Dep(0, 0) = Cel(0, 0)
            Dep(0, 1) = Cel(0, 1)
            Dep(1, 0) = Cel(1, 0)
            Dep(1, 1) = Cel(1, 1)
            Dep(2, 2) = Cel(5, 5)

        Else

            'plastic

            If (Sqrt(J2s(trial_s_dev)) - G * dg >= 0) Then
                'parts of eq.(3.40), p. 87-88
                Dim sempl = l2normTensor(eed)
                Dim F1 As Object = eed.Multiply(1 / sempl)
                Dim s5 As Double = 1 / (G + K * hta * htapaula + ksi ^ 2 * Ho)

                Dim a1 As DenseMatrix = ConstantValues.Id.Multiply(2.0 * G * (1 - dg / Sqrt(2.0) / sempl))
                a1 = a1.Add(F1.TransposeAndMultiply(F1).Multiply(2.0 * G * (dg / Sqrt(2.0) / sempl - G * s5)))
                a1 = a1.Subtract(F1.TransposeAndMultiply(Identity).Multiply(Sqrt(2.0) * G * s5 * K * hta))
                a1 = a1.Subtract(Identity.TransposeAndMultiply(F1).Multiply(Sqrt(2.0) * G * s5 * K * htapaula))
                a1 = a1.Add(Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K * hta * htapaula * s5)))

                ' Row and column 5 of the 3D tangent (xy) map to index 2 here.
                Dep(0, 0) = a1(0, 0)
                Dep(0, 1) = a1(0, 1)
                Dep(1, 0) = a1(1, 0)
                Dep(1, 1) = a1(1, 1)
                Dep(0, 2) = a1(0, 5)
                Dep(2, 0) = a1(5, 0)
                Dep(2, 1) = a1(5, 1)
                Dep(1, 2) = a1(1, 5)
                Dep(2, 2) = a1(5, 5)

            Else
                'apex
                Dim h11 As Double = ksi / hta
                Dim h12 As Double = ksi / htapaula
                Dim Dij As DenseMatrix = Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K / (K + h11 * h12 * Ho)))
                Dep(0, 0) = Dij(0, 0)
                Dep(0, 1) = Dij(0, 1)
                Dep(1, 0) = Dij(1, 0)
                Dep(1, 1) = Dij(1, 1)
                Dep(0, 2) = Dij(0, 5)
                Dep(2, 0) = Dij(5, 0)
                Dep(2, 1) = Dij(5, 1)
                Dep(1, 2) = Dij(1, 5)
                Dep(2, 2) = Dij(5, 5)

                'end of finding elastoplastic constitutive tensor for plane strain
            End If

        End If

    End Sub

    ''' <summary>
    ''' Norm of a symmetric tensor in Voigt order, each shear entry placed twice. For Svg =
    ''' (1,0,0,0,0,1) the result is sqrt(3).
    ''' </summary>
    Public Function l2normTensor(ByRef Svg) 'vector voight to symmetrical matrix form

        Dim tens(2, 2) As Double

        tens(0, 0) = Svg(0, 0)
        tens(0, 1) = Svg(5, 0)
        tens(1, 0) = Svg(5, 0)
        tens(1, 1) = Svg(1, 0)
        tens(1, 2) = Svg(3, 0)
        tens(2, 1) = Svg(3, 0)
        tens(2, 2) = Svg(2, 0)
        tens(0, 2) = Svg(4, 0)
        tens(2, 0) = Svg(4, 0)

        Dim t(,) As Double
        t = multiplyMatrix(tens, tens)

        Return Sqrt(t(0, 0) + t(1, 1) + t(2, 2))

    End Function

    Function yieldingcriterion(ByRef s, ByRef co, ByRef p) 'yielding criterion

        Dim j2 As Double
        ' Shear components are squared once, so s must hold tensor shear stresses.
        j2 = 1 / 6 * ((s(0, 0) - s(1, 0)) ^ 2 + (s(1, 0) - s(2, 0)) ^ 2 + (s(2, 0) - s(0, 0)) ^ 2) + s(3, 0) ^ 2 + s(4, 0) ^ 2 + s(5, 0) ^ 2

        Return Sqrt(j2) + hta * p - ksi * co

    End Function

    Function J2calc(ByRef s) 'principal deviatoric invariant

        Dim j2 As Double
        j2 = 1 / 6 * ((s(0, 0) - s(1, 0)) ^ 2 + (s(1, 0) - s(2, 0)) ^ 2 + (s(2, 0) - s(0, 0)) ^ 2) + s(3, 0) ^ 2 + s(4, 0) ^ 2 + s(5, 0) ^ 2

        Return j2

    End Function

    ''' <summary>
    ''' InnerProduct counts shear entries twice, so this is s:s/2. For pure xy shear with s(5,0) = 1
    ''' it gives 1.
    ''' </summary>
    Function J2s(ByRef s) 'second invariant of deviatoric stress vector
        Return InnerProduct(s, s) / 2
    End Function


    ''' <summary>
    ''' Linear hardening: with co = 10, Ho = 100 and etotalplastic = 0.02 the value is 12.
    ''' </summary>
    Function YieldingStress(ByRef etotalplastic, ByRef co, ByRef Ho)

        Return co + Ho * etotalplastic

    End Function

    ''' <summary>
    ''' Built from ee, so it gives the stress of the last accepted step, not of the current trial.
    ''' </summary>
    Public Overrides Function getStress()
        Dim dum As Matrix(Of Double) = ee.Clone
        ' Doubling restores engineering shear, which Cel expects.
        dum(3, 0) = 2 * dum(3, 0)
        dum(4, 0) = 2 * dum(4, 0)
        dum(5, 0) = 2 * dum(5, 0)

        Return Cel.Multiply(dum)
    End Function

    ''' <summary>
    ''' Rebuilds the stress from eeTemp, so it must run after eeTemp is set for this step.
    ''' </summary>
    Public Sub UnitTest(ByVal strial, ByVal dg) 'this function finds the correct stress after correction return 

        Dim tr As Double
        Dim eeTrial As Matrix(Of Double)
        eeTrial = eeTemp.Clone

        tr = eeTrial(0, 0) + eeTrial(1, 0) + eeTrial(2, 0)

        ' Calculate trial stress and convert to mandel form (if needed)
        Dim eed As Matrix(Of Double) = eeTrial.Multiply(1)
        eed(0, 0) = eed(0, 0) - tr / 3
        eed(1, 0) = eed(1, 0) - tr / 3
        eed(2, 0) = eed(2, 0) - tr / 3
        Dim trial_s_dev As Matrix(Of Double) = eed.Multiply(2 * G)
        Dim trialsmean As Double = K * tr

        Dim fyield As Object
        Dim dfds As Matrix(Of Double)
        Dim residual As Object

        fyield = Sqrt(J2s(trial_s_dev)) + hta * trialsmean - ksi * YieldingStress(etotalplastic, co, Ho)

        'gradient of the plastic potential
        dfds = trial_s_dev.Multiply(1 / Sqrt(J2s(trial_s_dev)) / 2)
        dfds(0, 0) = dfds(0, 0) + htapaula / 3
        dfds(1, 0) = dfds(1, 0) + htapaula / 3
        dfds(2, 0) = dfds(2, 0) + htapaula / 3
        ' Only the xy entry is doubled to engineering form, matching the plane strain call.
        eeTrial(5, 0) = eeTrial(5, 0) * 2
        dfds(5, 0) = dfds(5, 0) * 2

        residual = Cel.Multiply(eeTrial) - strial + Cel.Multiply(dfds.Multiply(dg))
    End Sub

    Public Function CopyMat()
        Return New ModCamClay(MATid, E, v, co, phi, psi, Ho)
    End Function

    ''' <summary>
    ''' Double contraction A:B of two symmetric tensors in Voigt order xx, yy, zz, yz, xz, xy; shear
    ''' entries count twice, unlike a dot product of the 6-vectors.
    ''' </summary>
    Function InnerProduct(ByVal A, ByVal B)
        Dim at1 As New DenseMatrix(3, 3)
        Dim bt1 As New DenseMatrix(3, 3)

        at1(0, 0) = A(0, 0)
        at1(1, 1) = A(1, 0)
        at1(2, 2) = A(2, 0)
        at1(1, 2) = A(3, 0)
        at1(2, 1) = A(3, 0)
        at1(0, 2) = A(4, 0)
        at1(2, 0) = A(4, 0)
        at1(0, 1) = A(5, 0)
        at1(1, 0) = A(5, 0)

        bt1(0, 0) = B(0, 0)
        bt1(1, 1) = B(1, 0)
        bt1(2, 2) = B(2, 0)
        bt1(1, 2) = B(3, 0)
        bt1(2, 1) = B(3, 0)
        bt1(0, 2) = B(4, 0)
        bt1(2, 0) = B(4, 0)
        bt1(0, 1) = B(5, 0)
        bt1(1, 0) = B(5, 0)

        Return at1.TransposeThisAndMultiply(bt1).Trace
    End Function

End Class
