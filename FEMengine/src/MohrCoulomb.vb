Imports MathNet.Numerics.LinearAlgebra.Double

Public Class MohrCoulomb
    Inherits constitutiveLaw

    Public ModelType As String = "MohrCoulomb"
    Private E As Double
    Private v As Double
    Private G As Double
    Private K As Double
    Private hta As Double
    Private htapaula As Double 'Variable used for the non associative part
    Private ksi As Double
    Private co As Double 'Yielding Stress
    Private Ho As Double 'Hardening parameter
    Private phi As Single
    Private psi As Single
    ''' <summary>
    ''' ee holds the committed elastic strain in the order xx, yy, zz, yz, xz, xy with tensor (not
    ''' engineering) shear components.
    ''' </summary>
    Private ee As DenseMatrix = New DenseMatrix(6, 1)  'elastic deformation axctually elastic volumetric deformations
    Public etot As DenseMatrix = New DenseMatrix(6, 1)   'total deformation tensor
    Private etotalplastic As Double
    Private eeTemp As DenseMatrix = New DenseMatrix(6, 1) 'temporary variable to save the converget values of the model
    Private etotTemp As DenseMatrix = New DenseMatrix(6, 1) 'temporary variable to save the converget values of the model
    Private etotalplasticTemp As Double
    Private Cel As DenseMatrix = New DenseMatrix(6, 6)
    Private Identity As DenseMatrix = New DenseMatrix(6, 1) '1rst invariant

    Function getetot()
        Return etot.Clone
    End Function

    Sub New(ByVal MATid, ByVal E, ByVal v, ByVal c, ByVal phi, ByVal psi, ByVal H)

        Identity(0, 0) = 1
        Identity(1, 0) = 1
        Identity(2, 0) = 1

        Me.MATid = MATid
        Me.E = E
        Me.v = v
        ' v must stay below 0.5, since K and ce divide by 1 - 2v. Example: E=1000, v=0.25 gives
        ' G=400, K=666.67, ce=1600, Cel(0,0)=1200, Cel(0,1)=400.
        G = E / 2 / (1 + v)
        K = E / 3 / (1 - 2 * v)
        Dim ce As Double = E / (1 - 2 * v) / (1 + v)

        Cel(0, 0) = (1 - v) * ce
        Cel(0, 1) = (v) * ce
        Cel(0, 2) = (v) * ce
        Cel(1, 0) = (v) * ce
        Cel(1, 1) = (1 - v) * ce
        Cel(1, 2) = (v) * ce
        Cel(2, 0) = (v) * ce
        Cel(2, 1) = (v) * ce
        Cel(2, 2) = (1 - v) * ce
        ' (0.5 - v)*ce equals G, so the shear diagonal multiplies engineering shear strains;
        ' getStress doubles the stored tensor shears for this reason.
        Cel(3, 3) = (0.5 - v) * ce
        Cel(4, 4) = (0.5 - v) * ce
        Cel(5, 5) = (0.5 - v) * ce

        Me.phi = phi
        Me.psi = psi
        ' Math.Tan works in radians, so phi and psi must be given in radians. Example: tan(phi)=1
        ' gives sqrt(21)=4.583, so hta=ksi=0.6547.
        hta = 3 * Math.Tan(phi) / Math.Sqrt(9 + 12 * (Math.Tan(phi)) ^ 2)
        ksi = 3 / Math.Sqrt(9 + 12 * (Math.Tan(phi)) ^ 2)
        htapaula = 3 * Math.Tan(psi) / Math.Sqrt(9 + 12 * (Math.Tan(psi)) ^ 2)
        co = c
        Me.Ho = H

    End Sub

    Public Overrides Sub CalculationDepSn3D(ByRef dePS As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)
        Dim dStrain = New DenseMatrix(6, 1)
        dStrain(0, 0) = dePS(0, 0)
        dStrain(1, 0) = dePS(1, 0)
        dStrain(2, 0) = dePS(2, 0)
        ' dePS carries engineering shear strains; they are halved because ee, etot and the norms
        ' store tensor shear components.
        dStrain(3, 0) = dePS(3, 0) / 2
        dStrain(4, 0) = dePS(4, 0) / 2
        dStrain(5, 0) = dePS(5, 0) / 2

        Dim estrial = (dStrain.Add(ee))

        'I have to chcke if it is yielded or not that means that I am in The yielding surface or not.
        '==============================================================================
        Dim eekk As Double = estrial(0, 0) + estrial(1, 0) + estrial(2, 0)
        Dim e1trial = estrial.Multiply(1)
        e1trial(0, 0) -= eekk / 3
        e1trial(1, 0) -= eekk / 3
        e1trial(2, 0) -= eekk / 3

        Dim strialdev = e1trial.Multiply(2 * G)
        Dim smtrial = K * eekk
        Dim strial = (strialdev.Clone)
        strial(0, 0) += smtrial
        strial(1, 0) += smtrial
        strial(2, 0) += smtrial

        Dim dg As Double
        ' Trial value of sqrt(J2) + hta*p - ksi*c(etotalplastic); positive means the elastic trial
        ' lies outside the cone.
        Dim phistrial As Double = Math.Sqrt(J2s(strialdev)) + hta * smtrial - ksi * yieldingStress(etotalplastic, co, Ho)

        If phistrial <= 0 Then ' This is an admissible stress state
            'does not change: no plastic flow
            Sn(0, 0) = strial(0, 0)
            Sn(1, 0) = strial(1, 0)
            Sn(2, 0) = strial(2, 0)
            Sn(3, 0) = strial(3, 0)
            Sn(4, 0) = strial(4, 0)
            Sn(5, 0) = strial(5, 0)

            etotTemp = etot.Add(dStrain)

            eeTemp = ee.Add(dStrain)
            IsYielded = False
        Else  'yielding is occuring
            IsYielded = True
            ' The yield residual is linear in dg with linear hardening, so this single division
            ' lands exactly on the cone without iterating. Example: G=400, K=666.67,
            ' hta=htapaula=ksi=0.6547, Ho=0 gives a denominator of 400+285.7=685.7.
            dg = (Math.Sqrt(J2s(strialdev)) + hta * smtrial - ksi * yieldingStress(etotalplastic, co, Ho)) / (G + K * hta * htapaula + Ho * ksi ^ 2)

            'then we calculate dg2 and test the yielding functio
            'dg2' is the derivate respect to ep to find a solution for ep+dg that gives the stress to be at the yielding surface
            '========================================================================
            'Here I have to compute the elastic perfectic plastic solution because i don't have a return mapping instead of an hardening
            If Math.Sqrt(J2s(strialdev)) - G * dg >= 0 Then
                Dim Sdev As Object = strialdev.Multiply(1 - (G * dg) / (Math.Sqrt(J2s(strialdev))))
                Dim smean As Double = K * eekk - K * htapaula * dg  'careful if KeD not like yhat 
                Dim S: S = Sdev.Clone
                S(0, 0) += smean
                S(1, 0) += smean
                S(2, 0) += smean

                Sn(0, 0) = S(0, 0)
                Sn(1, 0) = S(1, 0)
                Sn(2, 0) = S(2, 0)
                Sn(3, 0) = S(3, 0)
                Sn(4, 0) = S(4, 0)
                Sn(5, 0) = S(5, 0)

                ' The elastic strain is rebuilt from the returned stress as s/(2G) plus mean/(3K)
                ' on the diagonal, so ee stays consistent with Sn.
                eeTemp = Sdev.Multiply(1 / (2 * G))
                eeTemp(0, 0) += smean / 3 / K
                eeTemp(1, 0) += smean / 3 / K
                eeTemp(2, 0) += smean / 3 / K

                etotTemp = etot.Add(dStrain)
                etotalplasticTemp = etotalplastic + ksi * dg
            Else '  'apex
                ' hta and htapaula are divisors here, so the apex branch needs phi and psi
                ' nonzero.
                Dim dgv = ksi / htapaula
                Dim dgs = ksi / hta

                ' Here depsv holds the plastic volumetric strain increment, solved from (c +
                ' Ho*dgv*depsv)*dgs = smtrial - K*depsv, where c is the current yieldingStress; S
                ' is then the apex mean stress.
                Dim depsv As Double = -(yieldingStress(etotalplastic, co, Ho) * dgs - smtrial) / (dgv * dgs * Ho + K)
                Dim S = smtrial - K * depsv
                Sn(0, 0) = S
                Sn(1, 0) = S
                Sn(2, 0) = S

                ' At the apex the deviatoric stress is zero, so the deviatoric elastic strain is
                ' reset to zero and only the volumetric part is kept.
                eeTemp = dStrain.Multiply(0)
                eeTemp(0, 0) = S / 3 / K
                eeTemp(1, 0) = S / 3 / K
                eeTemp(2, 0) = S / 3 / K

                etotTemp = etot.Add(dStrain)
                etotalplasticTemp = etotalplastic + dgv * depsv
            End If
        End If
        'this is all for charic model. We have now the Dep which is fourth order tensor (for D multy) and we need the Csigmaepsilon stress tensor in actual configuration
        'hence we obtain the Csigmaepsilon tensor
        ' ============================================================================

        If phistrial <= 0 Then
            For i = 0 To 5
                For j = 0 To 5
                    Dep(i, j) = Cel(i, j)
                Next
            Next

        Else
            ' This test must stay identical to the one in the stress branch above, because dg is
            ' only set when phistrial > 0 and Dep has to match the branch that produced Sn.
            If Math.Sqrt(J2s(strialdev)) - G * dg >= 0 Then 'here our stress state is Sdev is under return mapping and not the apex
                'the stress state is not the apex, with that we can continue
                '1) Compute the overlaping because It is not as in charic where he does not have an apex, here he have the Sigmava
                ' and the Sigmabar=Sigmas  I have to do this chek
                '===========================================================================================
                Dim n = l2normTensor(e1trial)
                Dim nVector = e1trial.Multiply(1 / (n))

                'here is to compute Ced = De  because the elastoplastic tangent moulos is this one
                '==========================================================================================
                Dim AA As Double = 1 / (G + K * hta * htapaula + ksi ^ 2 * Ho)
                Dim Aij As DenseMatrix
                '=============================================================================================
                'this is for the ++ part
                Aij = ConstantValues.Id.Multiply(2 * G * (1 - dg / Math.Sqrt(2) / n))
                Aij = Aij.Add(nVector.TransposeAndMultiply(nVector).Multiply(2 * G * (dg / Math.Sqrt(2) / n - G * AA)))
                '=============================================================================================================================
                'three terms in the De but if htapaula different to hta we have four terms
                'this is for the +- part or -+ part that is the same
                'hta could be different to hta bar
                Aij = Aij.Subtract(nVector.TransposeAndMultiply(Identity).Multiply(Math.Sqrt(2) * G * AA * K * hta))
                Aij = Aij.Subtract(Identity.TransposeAndMultiply(nVector).Multiply(Math.Sqrt(2) * G * AA * K * htapaula))
                'this is for the -- part
                Aij = Aij.Add(Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K * hta * htapaula * AA)))
                For i = 0 To 5
                    For j = 0 To 5
                        Dep(i, j) = Aij(i, j)
                    Next
                Next
                'end of De calculation we continue with plastoelastic solution
            Else  'apex

                Dim dgv = ksi / hta
                Dim dgs = ksi / htapaula


                ' The apex tangent has only a volumetric part; with Ho = 0 it is all zeros.
                Dim Aij As DenseMatrix = Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K / (K + dgv * dgs * Ho)))
                For i = 0 To 5
                    For j = 0 To 5
                        Dep(i, j) = Aij(i, j)
                    Next
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Commits the trial state of the last calculation call. Repeated calls before this always
    ''' start again from the committed ee, so calling it before convergence commits an unconverged
    ''' state.
    ''' </summary>
    Public Overrides Sub update()
        ee = eeTemp.Clone
        etot = etotTemp.Clone
        etotalplastic = etotalplasticTemp
    End Sub

    Public Overrides Sub CalculationDepSnPlaneStrain(ByRef dePS As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)
        Dim dStrain = New DenseMatrix(6, 1)
        dStrain(0, 0) = dePS(0, 0)
        dStrain(1, 0) = dePS(1, 0)
        ' dePS is ordered xx, yy, xy with engineering shear; the zz increment stays zero, so the
        ' trial zz strain comes only from the committed ee.
        dStrain(5, 0) = dePS(2, 0) / 2
        Dim estrial = (dStrain.Add(ee))

        'I have to chcke if it is yielded or not that means that I am in The yielding surface or not.
        '==============================================================================
        Dim eekk As Double = estrial(0, 0) + estrial(1, 0) + estrial(2, 0)
        Dim e1trial = estrial.Multiply(1)
        e1trial(0, 0) -= eekk / 3
        e1trial(1, 0) -= eekk / 3
        e1trial(2, 0) -= eekk / 3

        Dim strialdev = e1trial.Multiply(2 * G)
        Dim smtrial = K * eekk
        Dim strial = (strialdev.Clone)
        strial(0, 0) += smtrial
        strial(1, 0) += smtrial
        strial(2, 0) += smtrial

        Dim dg As Double
        Dim phistrial As Double = Math.Sqrt(J2s(strialdev)) + hta * smtrial - ksi * yieldingStress(etotalplastic, co, Ho)


        If phistrial <= 0 Then ' This is an admissible stress state
            'does not change: no plastic flow
            Sn(0, 0) = strial(0, 0)
            Sn(1, 0) = strial(1, 0)
            ' Only xx, yy and xy are returned; the zz stress computed in strial is not passed out.
            Sn(2, 0) = strial(5, 0)

            etotTemp = etot.Add(dStrain)
            eeTemp = ee.Add(dStrain)
            IsYielded = False


        Else  'yielding is occuring
            IsYielded = True
            dg = (Math.Sqrt(J2s(strialdev)) + hta * smtrial - ksi * yieldingStress(etotalplastic, co, Ho)) / (G + K * hta * htapaula + Ho * ksi ^ 2)

            'then we calculate dg2 and test the yielding functio
            'dg2' is the derivate respect to ep to find a solution for ep+dg that gives the stress to be at the yielding surface
            '========================================================================
            'Here I have to compute the elastic perfectic plastic solution because i don't have a return mapping instead of an hardening
            If Math.Sqrt(J2s(strialdev)) - G * dg >= 0 Then
                Dim Sdev As Object = strialdev.Multiply(1 - (G * dg) / (Math.Sqrt(J2s(strialdev))))
                Dim smean As Double = K * eekk - K * htapaula * dg  'careful if KeD not like yhat 
                Dim S: S = Sdev.Clone
                S(0, 0) += smean
                S(1, 0) += smean
                S(2, 0) += smean

                Sn(0, 0) = S(0, 0)
                Sn(1, 0) = S(1, 0)
                Sn(2, 0) = S(5, 0)

                eeTemp = Sdev.Multiply(1 / (2 * G))
                eeTemp(0, 0) += smean / 3 / K
                eeTemp(1, 0) += smean / 3 / K
                eeTemp(2, 0) += smean / 3 / K
                etotTemp = etot.Add(dStrain)
                etotalplasticTemp = etotalplastic + ksi * dg
                UnitTest(strial, dg)

            Else '  'apex

                Dim dgv = ksi / htapaula
                Dim dgs = ksi / hta
                Dim depsv As Double = -(yieldingStress(etotalplastic, co, Ho) * dgs - smtrial) / (dgv * dgs * Ho + K)
                Dim S = smtrial - K * depsv
                Sn(0, 0) = S
                Sn(1, 0) = S
                Sn(2, 0) = 0

                eeTemp = dStrain.Multiply(0)
                eeTemp(0, 0) = S / 3 / K
                eeTemp(1, 0) = S / 3 / K
                eeTemp(2, 0) = S / 3 / K
                etotTemp = etot.Add(dStrain)

                'Following lines are only used to check the results
                '==========================================================================================
                etotalplasticTemp = etotalplastic + dgv * depsv 'Here the sign is + dg because hta is <0 (dilatancy)

                'Calculations to check the results
                Dim fapex = yieldingStress(etotalplastic, co, Ho) * dgs - S
            End If
        End If
        'this is all for charic model. We have now the Dep which is fourth order tensor (for D multy) and we need the Csigmaepsilon stress tensor in actual configuration
        'hence we obtain the Csigmaepsilon tensor
        ' ============================================================================

        If phistrial <= 0 Then
            Dep(0, 0) = Cel(0, 0)
            Dep(0, 1) = Cel(0, 1)
            Dep(1, 0) = Cel(1, 0)
            Dep(1, 1) = Cel(1, 1)
            Dep(2, 2) = Cel(5, 5)

        Else
            If Math.Sqrt(J2s(strialdev)) - G * dg >= 0 Then 'here our stress state is Sdev is under return mapping and not the apex
                'the stress state is not the apex, with that we can continue
                '1) Compute the overlaping because It is not as in charic where he does not have an apex, here he have the Sigmava
                ' and the Sigmabar=Sigmas  I have to do this chek
                '===========================================================================================
                Dim n = l2normTensor(e1trial)
                Dim nVector = e1trial.Multiply(1 / (n))

                'here is to compute Ced = De  because the elastoplastic tangent moulos is this one
                '==========================================================================================
                Dim AA As Double = 1 / (G + K * hta * htapaula + ksi ^ 2 * Ho)
                Dim Aij As DenseMatrix
                '=============================================================================================
                'this is for the ++ part
                Aij = ConstantValues.Id.Multiply(2 * G * (1 - dg / Math.Sqrt(2) / n))
                Aij = Aij.Add(nVector.TransposeAndMultiply(nVector).Multiply(2 * G * (dg / Math.Sqrt(2) / n - G * AA)))
                '=============================================================================================================================
                'three terms in the De but if htapaula different to hta we have four terms
                'this is for the +- part or -+ part that is the same
                'hta could be different to hta bar
                Aij = Aij.Subtract(nVector.TransposeAndMultiply(Identity).Multiply(Math.Sqrt(2) * G * AA * K * hta))
                Aij = Aij.Subtract(Identity.TransposeAndMultiply(nVector).Multiply(Math.Sqrt(2) * G * AA * K * htapaula))
                'this is for the -- part
                Aij = Aij.Add(Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K * hta * htapaula * AA)))
                ' The 3x3 plane-strain tangent is taken from rows and columns 0, 1 and 5 of the
                ' 6x6 matrix.
                Dep(0, 0) = Aij(0, 0)
                Dep(0, 1) = Aij(0, 1)
                Dep(1, 0) = Aij(1, 0)
                Dep(1, 1) = Aij(1, 1)
                Dep(0, 2) = Aij(0, 5)
                Dep(2, 0) = Aij(5, 0)
                Dep(2, 1) = Aij(5, 1)
                Dep(1, 2) = Aij(1, 5)
                Dep(2, 2) = Aij(5, 5)

                'end of De calculation we continue with plastoelastic solution
            Else  'apex
                Dim dgv = ksi / hta
                Dim dgs = ksi / htapaula


                Dim Aij As DenseMatrix = Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K / (K + dgv * dgs * Ho)))
                Dep(0, 0) = Aij(0, 0)
                Dep(0, 1) = Aij(0, 1)
                Dep(1, 0) = Aij(1, 0)
                Dep(1, 1) = Aij(1, 1)
                Dep(0, 2) = Aij(0, 5)
                Dep(2, 0) = Aij(5, 0)
                Dep(2, 1) = Aij(5, 1)
                Dep(1, 2) = Aij(1, 5)
                Dep(2, 2) = Aij(5, 5)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Frobenius norm of a symmetric tensor stored in Voigt order with tensor shear, so each shear
    ''' entry counts twice. Example: only xx=1 and yy=-1 gives Sqrt(2).
    ''' </summary>
    Function l2normTensor(ByRef Svg)
        Dim stressTensor(2, 2) As Double
        stressTensor(0, 0) = Svg(0, 0)
        stressTensor(0, 1) = Svg(5, 0)
        stressTensor(1, 0) = Svg(5, 0)
        stressTensor(1, 1) = Svg(1, 0)
        stressTensor(1, 2) = Svg(3, 0)
        stressTensor(2, 1) = Svg(3, 0)
        stressTensor(2, 2) = Svg(2, 0)
        stressTensor(0, 2) = Svg(4, 0)
        stressTensor(2, 0) = Svg(4, 0)

        Dim stres As Double(,) = LinearAlgebra.multiplyMatrix(stressTensor, stressTensor)
        Return (Math.Sqrt(stres(0, 0) + stres(1, 1) + stres(2, 2)))
    End Function

    Function yieldingcriterion(ByRef s, ByRef co, ByRef p)
        Return (Math.Sqrt((1.0 / 6.0) * (((s(0, 0) - s(1, 0)) ^ 2) + ((s(1, 0) - s(2, 0)) ^ 2) + ((s(2, 0) - s(0, 0)) ^ 2)) + (s(3, 0) ^ 2) + (s(4, 0) ^ 2) + (s(5, 0) ^ 2)) _
                                + hta * p - ksi * co)
    End Function
    Function J2calc(ByRef s)
        Return (((1.0 / 6.0) * (((s(0, 0) - s(1, 0)) ^ 2) + ((s(1, 0) - s(2, 0)) ^ 2) + ((s(2, 0) - s(0, 0)) ^ 2)) + (s(3, 0) ^ 2) + (s(4, 0) ^ 2) + (s(5, 0) ^ 2)))
    End Function

    ''' <summary>
    ''' Valid as J2 only for a deviatoric argument, as strialdev is here.
    ''' </summary>
    Function J2s(ByRef s)
        Return (InnerProduct(s, s) / 2)
    End Function

    ''' <summary>
    ''' VB names are case-insensitive, so the yieldingStress calls above resolve here; the ByRef
    ''' parameters shadow the fields of the same names.
    ''' </summary>
    Function YieldingStress(ByRef etotalplastic, ByRef co, ByRef Ho)
        Return co + Ho * etotalplastic
    End Function

    ''' <summary>
    ''' Stress is rebuilt from the committed ee, so it reflects the last update and not the trial
    ''' state; shears are doubled to match the engineering-shear Cel.
    ''' </summary>
    Public Overrides Function getStress()
        Dim cj = ee.Clone

        cj(3, 0) = 2 * cj(3, 0)
        cj(4, 0) = 2 * cj(4, 0)
        cj(5, 0) = 2 * cj(5, 0)
        Return Cel.Multiply(cj)

    End Function

    Sub UnitTest(ByVal strial, ByVal dg)
        Dim cj = eeTemp.Clone

        Dim eekk As Double = cj(0, 0) + cj(1, 0) + cj(2, 0)
        Dim e1 = cj.Multiply(1)
        e1(0, 0) -= eekk / 3
        e1(1, 0) -= eekk / 3
        e1(2, 0) -= eekk / 3

        Dim sdev = e1.Multiply(2 * G)
        Dim sm As Double = K * eekk

        Dim eq = Math.Sqrt(J2s(sdev)) + hta * sm - ksi * yieldingStress(etotalplastic, co, Ho)
        Dim A = sdev.Multiply(1 / Math.Sqrt(J2s(sdev)) / 2)

        A(0, 0) += htapaula / 3
        A(1, 0) += htapaula / 3
        A(2, 0) += htapaula / 3

        cj(5, 0) = cj(5, 0) * 2
        A(5, 0) = A(5, 0) * 2

        Dim eeps = Cel.Multiply(cj) - strial + Cel.Multiply(A.Multiply(dg))
    End Sub

    ''' <summary>
    ''' Copies only the material parameters; the new instance starts with zero strains and zero
    ''' accumulated plastic strain.
    ''' </summary>
    Function CopyMat()
        Return New MohrCoulomb(MATid, E, v, co, phi, psi, Ho)
    End Function

    ''' <summary>
    ''' Full double contraction A:B of two Voigt vectors with tensor shear; each shear product
    ''' counts twice. Example: A=B with only xy=1 gives 2.
    ''' </summary>
    Function InnerProduct(ByVal A, ByVal B)
        Dim A1 As New DenseMatrix(3, 3)
        Dim B1 As New DenseMatrix(3, 3)
        A1(0, 0) = A(0, 0)
        A1(1, 1) = A(1, 0)
        A1(2, 2) = A(2, 0)
        A1(1, 2) = A(3, 0)
        A1(2, 1) = A(3, 0)
        A1(0, 2) = A(4, 0)
        A1(2, 0) = A(4, 0)
        A1(0, 1) = A(5, 0)
        A1(1, 0) = A(5, 0)

        B1(0, 0) = B(0, 0)
        B1(1, 1) = B(1, 0)
        B1(2, 2) = B(2, 0)
        B1(1, 2) = B(3, 0)
        B1(2, 1) = B(3, 0)
        B1(0, 2) = B(4, 0)
        B1(2, 0) = B(4, 0)
        B1(0, 1) = B(5, 0)
        B1(1, 0) = B(5, 0)
        Return A1.TransposeThisAndMultiply(B1).Trace
    End Function

End Class
