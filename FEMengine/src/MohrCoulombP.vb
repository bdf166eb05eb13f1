''' <summary>
''' Implements an elastic–plastic law with a cone-shaped yield surface sqrt(J2) + hta·p − ksi·c = 0,
''' for 3D and plane-strain elements. The cohesion c grows linearly with accumulated plastic strain,
''' and a separate coefficient htapaula sets the volume change of plastic flow. Each CalculationDep
''' call takes a strain increment and forms an elastic trial stress. If the yield function is
''' positive, it returns that stress in closed form either to the smooth cone or to its apex,
''' writing the stress into Sn and the tangent into Dep. Results go only into the *Temp fields.
''' update copies them into the committed fields that the next call starts from, so calls made
''' before update all read the same committed state.
''' </summary>
Public Class MohrCoulombP
    Inherits constitutiveLaw

    Public ModelType As String = "MohrCoulombP"

    ''' <summary>
    ''' Poisson's ratio; the modulus formulas divide by 1 − 2v and 1 + v, so v = 0.5 gives an
    ''' infinite bulk modulus.
    ''' </summary>
    Private v As Double

    Private Eo As Double
    Private Go As Double
    Private Ko As Double

    ''' <summary>
    ''' Current moduli, set by calcEGK before each stress calculation.
    ''' </summary>
    Private E As Double
    Private G As Double
    Private K As Double

    ''' <summary>
    ''' Pressure coefficient of the yield function, from the friction angle; htapaula uses the same
    ''' formula with psi and scales the volumetric part of plastic flow.
    ''' </summary>
    Private hta As Double
    Private htapaula As Double

    ''' <summary>
    ''' At zero mean stress the yield function gives sqrt(J2) = ksi·c.
    ''' </summary>
    Private ksi As Double
    Private co As Double
    ''' <summary>
    ''' Cohesion rises by Ho per unit of etotalplastic, as computed in YieldingStress.
    ''' </summary>
    Private Ho As Double
    Private phi As Single
    Private psi As Single
    Dim factor As Double

    Dim pref As Double
    Dim Emin As Double
    'Plastic Variables
    Dim ee As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
    ''' <summary>
    ''' Committed total strain in Voigt order, with tensor (halved) shear components.
    ''' </summary>
    Public etot As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
    ''' <summary>
    ''' Committed stress; the plane-strain method takes the previous pressure and deviator from it,
    ''' so it holds all six components including σzz.
    ''' </summary>
    Public sno As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
    Private etotalplastic As Double
    Dim eeTemp As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
    Dim etotTemp As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
    Public snoTemp As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
    Dim etotalplasticTemp As Double
    ''' <summary>
    ''' Elastic matrix without its scale; multiplied by factor it gives the isotropic stiffness, and
    ''' the shear diagonal 1/2 − v then yields G.
    ''' </summary>
    Dim Cel As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 6)
    ''' <summary>
    ''' Voigt identity with ones only in the three normal rows; outer products with it build the
    ''' volumetric terms of the tangents.
    ''' </summary>
    Dim Identity As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)


    ''' <summary>
    ''' Returns a copy, so callers cannot alter the stored total strain.
    ''' </summary>
    Public Function getetot() As Object
        Return etot.Clone
    End Function

    ''' <summary>
    ''' phi and psi are passed to Math.Tan, which takes radians.
    ''' </summary>
    Sub New(ByVal MATid As Object, ByVal E As Object, ByVal v As Object, ByVal c As Object,
            ByVal phi As Object, ByVal psi As Object, ByVal H As Object)
        Identity(0, 0) = 1
        Identity(1, 0) = 1
        Identity(2, 0) = 1

        Me.MATid = MATid
        Me.Eo = E
        Me.v = v

        ' Example: E = 10000 and v = 0.25 give Go = 4000 and Ko ≈ 6666.7.
        Me.Go = E / 2 / (1 + v)
        Me.Ko = E / 3 / (1 - 2 * v)
        ' With the same numbers, factor = 16000, so factor·Cel(0,0) = 12000 and factor·Cel(3,3) =
        ' 4000 = Go.
        factor = E / (1 - 2 * v) / (1 + v)
        Cel(0, 0) = 1 - v
        Cel(0, 1) = v
        Cel(0, 2) = v
        Cel(1, 0) = v
        Cel(1, 1) = 1 - v
        Cel(1, 2) = v
        Cel(2, 0) = v
        Cel(2, 1) = v
        Cel(2, 2) = 1 - v
        Cel(3, 3) = 1 / 2 - v
        Cel(4, 4) = 1 / 2 - v
        Cel(5, 5) = 1 / 2 - v

        Me.phi = phi
        Me.psi = psi

        ' For phi = 30° (tan ≈ 0.577), the root is sqrt(13) ≈ 3.606, so hta ≈ 0.480 and ksi ≈
        ' 0.832.
        hta = 3 * Math.Tan(phi) / Math.Sqrt(9 + 12 * (Math.Tan(phi) ^ 2))


        ksi = 3 / Math.Sqrt(9 + 12 * (Math.Tan(phi) ^ 2))


        ' psi = 0 gives htapaula = 0, so plastic flow then causes no volume change.
        htapaula = 3 * Math.Tan(psi) / Math.Sqrt(9 + 12 * (Math.Tan(psi) ^ 2))

        Me.co = c

        Me.Ho = H

        pref = 100
        Emin = 0.1 * Eo
    End Sub

    ''' <summary>
    ''' E is taken from Eo, so G and K come out equal to Go and Ko.
    ''' </summary>
    Public Sub calcEGK(ByVal p)
        E = Eo
        G = E / 2 / (1 + v)

        K = E / 3 / (1 - 2 * v)
    End Sub

    ''' <summary>
    ''' dePS is the six-component strain increment with engineering shears, Sn enters as the prior
    ''' stress and leaves as the new one, and Dep receives the 6×6 tangent.
    ''' </summary>
    Public Overrides Sub CalculationDepSn3D(ByRef dePS As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix,
                                            ByRef Dep As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix,
                                            ByRef Sn As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)

        Dim b As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
        b(0, 0) = dePS(0, 0)
        b(1, 0) = dePS(1, 0)
        b(2, 0) = dePS(2, 0)
        ' Shears are halved so that J2s and l2normTensor, which count each off-diagonal entry
        ' twice, see the true tensor.
        b(3, 0) = dePS(3, 0) / 2
        b(4, 0) = dePS(4, 0) / 2
        b(5, 0) = dePS(5, 0) / 2

        calcEGK(sno(0, 0) + sno(1, 0) + sno(2, 0))
        Dim Eaux As Double = E

        Dim G As Double = Eaux / 2 / (1 + v)
        Dim K As Double = Eaux / 3 / (1 - 2 * v)

        'elastic predictor
        Dim dedev1 As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = b.Clone
        Dim vol1 As Double = dedev1(0, 0) + dedev1(1, 0) + dedev1(2, 0)
        Dim dD1 As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = dedev1.Multiply(1.0#)
        dD1(0, 0) -= vol1 / 3
        dD1(1, 0) -= vol1 / 3
        dD1(2, 0) -= vol1 / 3
        ' Deviatoric stress increment 2G·dD1; pmean is K times the volumetric strain increment.
        Dim saux1 As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = dD1.Multiply(2 * G)
        Dim pmean As Double = K * vol1 ' helmostresstensor 
        Dim strialaux As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = saux1.Clone
        strialaux(0, 0) += pmean
        strialaux(1, 0) += pmean
        strialaux(2, 0) += pmean

        ' Only strialaux includes the incoming Sn; the yield check below uses saux1 and pmean,
        ' which come from this increment alone.
        strialaux = strialaux.Add(Sn)
        Dim ds As Double
        ' A result of f ≤ 0 keeps the elastic trial stress; c is taken at the committed plastic
        ' strain.
        Dim yieldline As Double = Math.Sqrt(J2s(saux1)) + hta * pmean - ksi * YieldingStress(etotalplastic, co, Ho)
        If yieldline <= 0 Then ''elastic step
            Sn(0, 0) = strialaux(0, 0)
            Sn(1, 0) = strialaux(1, 0)
            Sn(2, 0) = strialaux(2, 0)
            Sn(3, 0) = strialaux(3, 0)
            Sn(4, 0) = strialaux(4, 0)
            Sn(5, 0) = strialaux(5, 0)
            etotTemp = etot.Add(b)
            eeTemp = ee.Add(b)

            IsYielded = False
        Else
            IsYielded = True
            ' Closed-form plastic multiplier for the smooth cone, valid because hardening is
            ' linear. Example: G = 1000, K = 2000, hta = htapaula = 0.5, Ho = 0 and f = 10 give ds
            ' = 10/1500 ≈ 0.00667.
            ds = (Math.Sqrt(J2s(saux1)) + hta * pmean - ksi * YieldingStress(etotalplastic, co, Ho)) / (G + K * hta * htapaula + Ho * ksi ^ 2)
            ' The return shrinks sqrt(J2) by G·ds; if that would go negative, the stress lies past
            ' the cone tip and the apex branch runs. In the example, sqrt(J2) = 20 leaves 13.33.
            If (Math.Sqrt(J2s(saux1)) - G * ds >= 0) Then
                ''yield check
                Dim nAux As Object = saux1.Multiply(1 - ((ds * (G)) / Math.Sqrt(J2s(saux1))))
                ' The deviator is scaled by 1 − G·ds/sqrt(J2), which is 2/3 in the example, and
                ' the mean stress drops by K·htapaula·ds ≈ 6.67.
                Dim pAux As Object = pmean - (K * htapaula * ds)
                Dim GetStrial As Object = nAux.Clone
                GetStrial(0, 0) += pAux
                GetStrial(1, 0) += pAux
                GetStrial(2, 0) += pAux
                Sn(0, 0) = GetStrial(0, 0)
                Sn(1, 0) = GetStrial(1, 0)
                Sn(2, 0) = GetStrial(2, 0)
                Sn(3, 0) = GetStrial(3, 0)
                Sn(4, 0) = GetStrial(4, 0)
                Sn(5, 0) = GetStrial(5, 0)
                ' Elastic strain is recovered from the returned stress: the deviator over 2G, plus
                ' p/(3K) on each normal row.
                eeTemp = nAux.Multiply(1 / (2 * G))
                eeTemp(0, 0) += pAux / 3 / K
                eeTemp(1, 0) += pAux / 3 / K
                eeTemp(2, 0) += pAux / 3 / K

                etotTemp = etot.Add(b)


                ' The added ksi·ds raises the cohesion that takes effect once update runs.
                etotalplasticTemp = etotalplastic + ksi * ds
            Else
                'apex
                Dim minasteriscos As Double = ksi / htapaula
                ' Apex return to the tip pressure of the hardened cone. Example: c = 10, ksi/hta =
                ' 2, pmean = 30, K = 2000 and Ho = 0 give dl = 0.005 and pAux = 20 = c·ksi/hta.
                Dim minasterisco As Double = ksi / hta
                Dim dl As Double = -(YieldingStress(etotalplastic, co, Ho) * minasterisco - pmean) / (minasteriscos * minasterisco * Ho + K)

                Dim pAux As Object = pmean - (K * dl)


                ' Only the three normal entries of Sn are written here.
                Sn(0, 0) = pAux
                Sn(1, 0) = pAux
                Sn(2, 0) = pAux


                eeTemp = b.Multiply(0.0#)

                eeTemp(0, 0) = pAux / 3 / K
                eeTemp(1, 0) = pAux / 3 / K
                eeTemp(2, 0) = pAux / 3 / K

                etotTemp = etot.Add(b)
                etotalplasticTemp = etotalplastic + minasteriscos * dl
            End If

        End If
        ''calculating the continuum
        If yieldline <= 0 Then
            ''elastic step
            For i As Integer = 0 To 5
                For j As Integer = 0 To 5
                    Dep(i, j) = factor * Cel(i, j)
                Next
            Next
        Else
            If Math.Sqrt(J2s(saux1)) - G * ds >= 0 Then
                ' Consistent tangent built from the unit deviatoric strain direction; normdev is
                ' the Frobenius norm of dD1, so a zero dD1 divides by zero.
                Dim normdev As Object = l2normTensor(dD1)
                Dim ndev As Object = dD1.Multiply(1 / normdev)
                Dim denomi As Double = 1 / (G + K * hta * htapaula + (ksi ^ 2) * Ho)
                ' The first term has reduced shear stiffness, a correction lies along ndev⊗ndev,
                ' couplings weighted by hta and htapaula make the matrix unsymmetric when they
                ' differ, and the last term is a reduced bulk stiffness.
                Dim idmet As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = ConstantValues.Id.Multiply(2 * G * (1 - ds / Math.Sqrt(2) / normdev))
                idmet = idmet.Add(ndev.TransposeAndMultiply(ndev).Multiply(2 * G * (ds / Math.Sqrt(2) / normdev - G * denomi)))
                ' TransposeAndMultiply forms A·Bᵀ, so two 6×1 vectors give a 6×6 outer product.
                idmet = idmet.Subtract(ndev.TransposeAndMultiply(Identity).Multiply(Math.Sqrt(2) * G * denomi * K * hta))
                idmet = idmet.Subtract(Identity.TransposeAndMultiply(ndev).Multiply(Math.Sqrt(2) * G * denomi * K * htapaula))
                idmet = idmet.Add(Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K * hta * htapaula * denomi)))

                For i As Integer = 0 To 5
                    For j As Integer = 0 To 5
                        Dep(i, j) = idmet(i, j)
                    Next
                Next
            Else
                'apex
                Dim minasteriscos As Double = ksi / hta
                ' The product of the two ratios is ksi²/(hta·htapaula) either way, matching the
                ' stress return.
                Dim minasterisco As Double = ksi / htapaula

                ' Only a volumetric stiffness remains at the apex; with Ho = 0 it is zero.
                Dim corrd1 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K / (K + minasteriscos * minasterisco * Ho)))

                For i As Integer = 0 To 5
                    For j As Integer = 0 To 5
                        Dep(i, j) = corrd1(i, j)
                    Next
                Next

            End If
        End If


    End Sub

    ''' <summary>
    ''' Call this only once a step is accepted; both calculation methods read the committed fields
    ''' and never change them.
    ''' </summary>
    Public Overrides Sub update()
        ee = eeTemp.Clone
        sno = snoTemp.Clone
        etot = etotTemp.Clone
        etotalplastic = etotalplasticTemp
    End Sub

    ''' <summary>
    ''' dePS holds εxx, εyy and engineering γxy; Sn receives σxx, σyy and σxy, and Dep a 3×3
    ''' tangent.
    ''' </summary>
    Public Overrides Sub CalculationDepSnPlaneStrain(ByRef dePS As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix,
                                                     ByRef Dep As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix,
                                                     ByRef Sn As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)


        ' εzz and the out-of-plane shears stay zero; γxy is halved into row 5.
        Dim b As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
        b(0, 0) = dePS(0, 0)
        b(1, 0) = dePS(1, 0)
        b(5, 0) = dePS(2, 0) / 2

        'from previous step
        Dim p As Double = sno(0, 0) + sno(1, 0) + sno(2, 0)
        ' p is the sum of the normal stresses, three times the mean, hence the p/3 terms below.
        calcEGK(p)


        'elastic predictor
        Dim dev1 As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = sno.Clone
        dev1(0, 0) -= p / 3
        dev1(1, 0) -= p / 3
        dev1(2, 0) -= p / 3

        Dim dedev1 As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = b.Clone
        Dim vol1 As Double = dedev1(0, 0) + dedev1(1, 0) + dedev1(2, 0)
        Dim dD1 As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = dedev1.Multiply(1.0#)
        dD1(0, 0) -= vol1 / 3
        dD1(1, 0) -= vol1 / 3
        dD1(2, 0) -= vol1 / 3
        ' Here the trial stress builds on the committed sno, so saux1 and pmean are the full trial
        ' deviator and mean stress.
        Dim saux1 As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = dD1.Multiply(2 * G) + dev1
        Dim pmean As Double = K * vol1 + p / 3 ' helmostresstensor

        calcEGK(p + K * vol1 / 2)

        ' The predictor is rebuilt after the moduli are recalculated, so saux1 and pmean use the
        ' current G and K.
        saux1 = dD1.Multiply(2 * G) + dev1
        pmean = K * vol1 + p / 3

        Dim strialaux As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = saux1.Clone
        strialaux(0, 0) += pmean
        strialaux(1, 0) += pmean
        strialaux(2, 0) += pmean

        Dim ds As Double
        Dim yieldline As Double = Math.Sqrt(J2s(saux1)) + hta * pmean - ksi * YieldingStress(etotalplastic, co, Ho)
        ' In-plane components come from rows 0, 1 and 5; all six components go to snoTemp for
        ' update.
        If yieldline <= 0 Then
            Sn(0, 0) = strialaux(0, 0)
            Sn(1, 0) = strialaux(1, 0)
            Sn(2, 0) = strialaux(5, 0)

            etotTemp = etot.Add(b)
            snoTemp = strialaux.Clone

            IsYielded = False
        Else
            IsYielded = True

            ' Moduli are reset from the committed pressure, and the predictor is rebuilt with them
            ' before the return.
            calcEGK(p)

            'elastic predictor
            saux1 = dD1.Multiply(2 * G) + dev1
            pmean = K * vol1 + p / 3 ' helmostresstensor

            'newton stress update
            ds = (Math.Sqrt(J2s(saux1)) + hta * pmean - ksi * YieldingStress(etotalplastic, co, Ho)) / (G + K * hta * htapaula + Ho * ksi ^ 2)
            If (Math.Sqrt(J2s(saux1)) - G * ds >= 0) Then
                ''yield check
                Dim nAux As Object = saux1.Multiply(1 - ((ds * (G)) / Math.Sqrt(J2s(saux1))))
                Dim pAux As Object = pmean - K * htapaula * ds
                Dim GetStrial As Object = nAux.Clone
                GetStrial(0, 0) += pAux
                GetStrial(1, 0) += pAux
                GetStrial(2, 0) += pAux

                Sn(0, 0) = GetStrial(0, 0)
                Sn(1, 0) = GetStrial(1, 0)
                Sn(2, 0) = GetStrial(5, 0)

                ' The full returned stress, including σzz, is kept for update.
                snoTemp = GetStrial.clone

                etotTemp = etot.Add(b)


                etotalplasticTemp = etotalplastic + ksi * ds
            Else
                'apex
                Dim minasteriscos As Double = ksi / htapaula
                Dim minasterisco As Double = ksi / hta
                Dim dl As Double = -(YieldingStress(etotalplastic, co, Ho) * minasterisco - pmean) / (minasteriscos * minasterisco * Ho + K)

                Dim pAux As Object = pmean - (K * dl)

                ' The apex stress is hydrostatic, so the in-plane shear is zero.
                Sn(0, 0) = pAux
                Sn(1, 0) = pAux
                Sn(2, 0) = 0

                snoTemp(0, 0) = pAux
                snoTemp(1, 0) = pAux
                snoTemp(2, 0) = pAux
                snoTemp(3, 0) = 0
                snoTemp(4, 0) = 0
                snoTemp(5, 0) = 0
                etotTemp = etot.Add(b)

                etotalplasticTemp = etotalplastic + minasteriscos * dl
            End If

        End If
        ''calculating the continuum
        If yieldline <= 0 Then
            ''elastic step
            factor = E / (1 - 2 * v) / (1 + v)
            ' factor is recomputed from the current E; only the normal block and the shear
            ' diagonal of Dep are written.
            Dep(0, 0) = factor * Cel(0, 0) : Dep(0, 1) = factor * Cel(0, 1)
            Dep(1, 0) = factor * Cel(1, 0) : Dep(1, 1) = factor * Cel(1, 1)
            Dep(2, 2) = factor * Cel(5, 5)
        Else

            If Math.Sqrt(J2s(saux1)) - G * ds >= 0 Then
                Dim normdev As Object = l2normTensor(dD1)
                Dim ndev As Object = dD1.Multiply(1 / normdev)
                Dim denomi As Double = 1 / (G + K * hta * htapaula + (ksi ^ 2) * Ho)
                Dim idmet As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = ConstantValues.Id.Multiply(2 * G * (1 - ds / Math.Sqrt(2) / normdev))
                idmet = idmet.Add(ndev.TransposeAndMultiply(ndev).Multiply(2 * G * (ds / Math.Sqrt(2) / normdev - G * denomi)))
                idmet = idmet.Subtract(ndev.TransposeAndMultiply(Identity).Multiply(Math.Sqrt(2) * G * denomi * K * hta))
                idmet = idmet.Subtract(Identity.TransposeAndMultiply(ndev).Multiply(Math.Sqrt(2) * G * denomi * K * htapaula))
                idmet = idmet.Add(Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K * hta * htapaula * denomi)))
                ' Rows and columns 0, 1 and 5 (xx, yy, xy) of the 6×6 tangent form the 3×3 one;
                ' the zz entries are dropped because εzz is zero.
                Dep(0, 0) = idmet(0, 0) : Dep(0, 1) = idmet(0, 1)
                Dep(1, 0) = idmet(1, 0) : Dep(1, 1) = idmet(1, 1)

                Dep(0, 2) = idmet(0, 5) : Dep(2, 0) = idmet(5, 0)
                Dep(2, 1) = idmet(5, 1) : Dep(1, 2) = idmet(1, 5)
                Dep(2, 2) = idmet(5, 5)

            Else
                'apex
                Dim minasteriscos As Double = ksi / hta
                Dim minasterisco As Double = ksi / htapaula

                Dim corrd1 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K / (K + minasteriscos * minasterisco * Ho)))
                Dep(0, 0) = corrd1(0, 0) : Dep(0, 1) = corrd1(0, 1)
                Dep(1, 0) = corrd1(1, 0) : Dep(1, 1) = corrd1(1, 1)

                Dep(0, 2) = corrd1(0, 5) : Dep(2, 0) = corrd1(5, 0)
                Dep(2, 1) = corrd1(5, 1) : Dep(1, 2) = corrd1(1, 5)
                Dep(2, 2) = corrd1(5, 5)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the symmetric 3×3 tensor and returns sqrt(trace(A·A)). Example: only row 5 equal to 1
    ''' gives trace 2 and norm sqrt(2).
    ''' </summary>
    Function l2normTensor(ByRef Svg) As Object

        Dim AuxMat(2, 2) As Double
        AuxMat(0, 0) = Svg(0, 0)
        AuxMat(0, 1) = Svg(5, 0)
        AuxMat(1, 0) = Svg(5, 0)

        AuxMat(1, 1) = Svg(1, 0)
        AuxMat(1, 2) = Svg(3, 0)
        AuxMat(2, 1) = Svg(3, 0)
        AuxMat(2, 2) = Svg(2, 0)
        AuxMat(0, 2) = Svg(4, 0)
        AuxMat(2, 0) = Svg(4, 0)
        Dim Res As Double(,) = LinearAlgebra.multiplyMatrix(AuxMat, AuxMat)
        Return Math.Sqrt(Res(0, 0) + Res(1, 1) + Res(2, 2))

    End Function

    ''' <summary>
    ''' J2 comes from differences of normal stresses, so s need not be deviatoric; shear rows must
    ''' be tensor components.
    ''' </summary>
    Function yieldingcriterion(ByRef s, ByRef co, ByRef p) As Object
        'J2

        Dim si2 As Double = 1 / 6 * ((s(0, 0) - s(1, 0)) ^ 2 + (s(1, 0) - s(
        2, 0)) ^ 2 + (s(2, 0) - s(0, 0)) ^ 2) + s(3, 0) ^ 2 + s(
        4, 0) ^ 2 + s(5, 0) ^ 2


        Return Math.Sqrt(si2) + hta * p - ksi * co

    End Function


    Function J2calc(ByRef s) As Object
        Return 1 / 6 * ((s(0, 0) - s(1, 0)) ^ 2 + (s(1, 0) - s(
        2, 0)) ^ 2 + (s(2, 0) - s(0, 0)) ^ 2) + s(3, 0) ^ 2 + s(
        4, 0) ^ 2 + s(5, 0) ^ 2
    End Function


    ''' <summary>
    ''' Half of s:s, which equals J2 only for a deviatoric s, as saux1 is in both calculation
    ''' methods.
    ''' </summary>
    Function J2s(ByRef s) As Object
        Return InnerProduct(s, s) / 2
    End Function

    ''' <summary>
    ''' Example: co = 10, Ho = 100 and etotalplastic = 0.02 give 12.
    ''' </summary>
    Function YieldingStress(ByRef etotalplastic, ByRef co, ByRef Ho) As Object
        Return co + Ho * etotalplastic
    End Function

    ''' <summary>
    ''' Returns the stored object without cloning, so a caller that changes it changes the committed
    ''' stress.
    ''' </summary>
    Public Overrides Function getStress() As Object
        Return sno
    End Function

    Sub UnitTest(ByVal strial, ByVal dg)


    End Sub


    ''' <summary>
    ''' Same parameters, with fresh zero state; no stress or strain history is carried over.
    ''' </summary>
    Function CopyMat() As Object
        Return New MohrCoulombP(MATid, Eo, v, co, phi, psi, Ho)
    End Function

    ''' <summary>
    ''' Both vectors become symmetric 3×3 tensors, and trace(AᵀB) sums all nine products, so each
    ''' shear pair counts twice.
    ''' </summary>
    Function InnerProduct(ByVal A, ByVal B) As Object
        Dim A1 = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, 3)
        Dim B1 = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, 3)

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
