' Computes stress and tangent stiffness for a Drucker-Prager elastoplastic material with linear
' isotropic hardening. Tensors are stored as 6x1 Voigt columns (11, 22, 33, 23, 13, 12), with
' tensor rather than engineering shear. CalculationDepSnPlaneStrain takes a 3-component strain
' increment and makes an elastic trial state. If that state yields, it returns it to the cone or,
' beyond it, to the apex, and writes the 3-component stress and 3x3 tangent. The results go into
' the Temp fields, so repeated calls within an increment start from the same committed state. Only
' update copies them into the committed fields.
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double

Public Class DruckerPrager
    Inherits constitutiveLaw
    Public ModelType As String = "DruckerPrager"
    ''' <summary>
    ''' hta weights pressure in the yield function and htapaula weights it in the flow rule. ksi
    ''' scales the yield stress, co is the initial yield value and Ho the hardening modulus.
    ''' </summary>
    Dim E As Double, v As Double, G As Double, K As Double, hta As Double, htapaula As Double, ksi As Double, co, Ho As Double
    ''' <summary>
    ''' Committed state: elastic strain, total strain and the accumulated plastic variable that
    ''' drives hardening.
    ''' </summary>
    Dim ee As New DenseMatrix(6, 1), etot As New DenseMatrix(6, 1), etotalplastic As Double
    Dim eeTemp As New DenseMatrix(6, 1), etotTemp As New DenseMatrix(6, 1), etotalplasticTemp As Double
    ''' <summary>
    ''' Isotropic elastic stiffness in Voigt form. Its shear diagonal equals G, so it must be
    ''' applied to engineering shear strains.
    ''' </summary>
    Dim Cel As New DenseMatrix(6, 6)
    ''' <summary>
    ''' Volumetric unit vector (1,1,1,0,0,0), used for pressure terms of the tangent.
    ''' </summary>
    Private Identity As New DenseMatrix(6, 1)
    Function getetot()
        Return etot.Clone
    End Function

    Sub New(ByVal MATid, ByVal E, ByVal v, c, ksi, hta, H)
        Identity(0, 0) = 1
        Identity(1, 0) = 1
        Identity(2, 0) = 1
        Me.MATid = MATid
        Me.E = E
        Me.v = v
        ' Example: E=200, v=0.25 gives G=80 and K=133.33.
        Me.G = E / 2 / (1 + v)
        Me.K = E / 3 / (1 - 2 * v)
        ' With E=200 and v=0.25, c1=320, so Cel(0,0)=240, the off-diagonal terms are 80 and the
        ' shear terms are 0.25*320=80=G.
        Dim c1 = E / (1 - 2 * v) / (1 + v)
        Cel(0, 0) = (1 - v) * (c1)      '1111or1
        Cel(0, 1) = (v) * (c1)      '1122or1
        Cel(0, 2) = (v) * (c1)
        Cel(1, 0) = (v) * (c1)      '2211or2
        Cel(1, 1) = (1 - v) * (c1)      '2222or2
        Cel(1, 2) = (v) * (c1)      '2233or2 plane strain
        Cel(2, 0) = (v) * (c1)      '3311or3
        Cel(2, 1) = (v) * (c1)      '3322or3 
        Cel(2, 2) = (1 - v) * (c1)      '3233or3
        Cel(3, 3) = (0.5 - v) * (c1)
        Cel(4, 4) = (0.5 - v) * (c1)      '1313or4
        Cel(5, 5) = (0.5 - v) * (c1)  '2323or2
        Me.hta = hta
        Me.ksi = ksi
        co = c
        Ho = H
        ' htapaula starts equal to hta, so flow follows the yield surface normal.
        htapaula = hta
    End Sub

    Public Overrides Sub CalculationDepSn3D(ByRef dePS As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)

    End Sub
    ''' <summary>
    ''' Must run only after the global step is accepted; otherwise the next step restarts from the
    ''' previous committed state.
    ''' </summary>
    Public Overrides Sub update()
        ee = eeTemp.Clone
        etot = etotTemp.Clone
        etotalplastic = etotalplasticTemp
    End Sub
    Public Overrides Sub CalculationDepSnPlaneStrain(ByRef dePS As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)
        Dim de As New DenseMatrix(6, 1), dettotal
        ' dePS holds e11, e22 and engineering gamma12; e33 stays zero for plane strain.
        de(0, 0) = dePS(0, 0)             'simple traction loading  supossed the others are zero
        de(1, 0) = dePS(1, 0)
        ' Halves engineering shear to the tensor component kept at index 5.
        de(5, 0) = dePS(2, 0) / 2
        ' Elastic predictor: the whole increment is first assumed elastic.
        Dim eetrial As Matrix(Of Double) = de + ee
        Dim volstrial As Double = eetrial(0, 0) + eetrial(1, 0) + eetrial(2, 0)
        ' Multiply(1.0) yields a new matrix, so removing the mean strain leaves eetrial intact.
        Dim etrialdev = (eetrial.Multiply(1.0R))
        etrialdev(0, 0) -= volstrial / 3
        etrialdev(1, 0) -= volstrial / 3
        etrialdev(2, 0) -= volstrial / 3
        Dim strial As Matrix(Of Double) = etrialdev.Multiply(2 * G)
        Dim Ptrial As Double = K * volstrial
        Dim sigtrialeffect As Matrix(Of Double) = strial.Clone
        sigtrialeffect(0, 0) += Ptrial
        sigtrialeffect(1, 0) += Ptrial
        sigtrialeffect(2, 0) += Ptrial

        Dim dg                                         'delta gamma

        ' Consistency: the deviatoric norm drops by G*dg, pressure by K*htapaula*dg, and the yield
        ' stress rises by Ho*ksi^2*dg. Example: a trial excess of 10 with G=80, K*hta*htapaula=12
        ' and Ho=0 gives dg=10/92=0.109.
        dg = (Math.Sqrt(J2s(strial)) + hta * Ptrial - ksi * YieldingStress(etotalplastic, co, Ho)) / (G + K * hta * htapaula + Ho * ksi ^ 2)         'for plastic polarization loading

        ' Adding Ptrial to the diagonal leaves the deviator unchanged, so this tests
        ' sqrt(J2)+hta*p-ksi*yield stress. Zero counts as plastic, with dg=0.
        If yieldingcriterion(sigtrialeffect, YieldingStress(etotalplastic, co, Ho), Ptrial) < 0.0 Then
            Sn(0, 0) = sigtrialeffect(0, 0)
            Sn(1, 0) = sigtrialeffect(1, 0)
            Sn(2, 0) = sigtrialeffect(5, 0)

            etotTemp = etot + de
            eeTemp = ee + de
            IsYielded = False
        Else
            IsYielded = True
            dg = (Math.Sqrt(J2s(strial)) + hta * Ptrial - ksi * YieldingStress(etotalplastic, co, Ho)) / (G + K * hta * htapaula + Ho * ksi ^ 2)
            ' The cone return holds while the reduced deviatoric norm stays nonnegative; otherwise
            ' the state goes to the apex.
            If (Math.Sqrt(J2s(strial)) - G * dg >= 0) Then

                ' Radial return: the deviator is scaled by 1-G*dg/sqrt(J2) and keeps its
                ' direction.
                Dim snelastoplastic As Matrix(Of Double) = strial.Multiply(1 - G * dg / (Math.Sqrt(J2s(strial))))
                Dim snh = Ptrial - K * htapaula * dg
                Sn = snelastoplastic.Clone
                Sn(0, 0) += snh
                Sn(1, 0) += snh
                Sn(2, 0) += snh
                ' Sn is passed ByRef, so the caller receives this new 3x1 stress (11, 22, 12).
                Sn = DenseMatrix.OfArray({{Sn(0, 0)}, {Sn(1, 0)}, {Sn(5, 0)}})

                ' Recovers the elastic strain from the returned stress as s/(2G) plus p/(3K) on
                ' the diagonal.
                eeTemp = snelastoplastic.Multiply(1 / (2 * G))
                eeTemp(0, 0) += snh / 3 / K
                eeTemp(1, 0) += snh / 3 / K
                eeTemp(2, 0) += snh / 3 / K

                etotTemp = etot + de
                etotalplasticTemp = etotalplastic + ksi * dg
                UnitTest(strial, dg)
            Else

                ' Apex: dg makes the returned pressure equal the hardened yield stress times
                ' ksi/htapaula, with zero deviator.
                Dim ksi1 As Double = ksi / hta, htapaula1 As Double = ksi / htapaula
                dg = -(YieldingStress(etotalplastic, co, Ho) * htapaula1 - Ptrial) / (ksi1 * htapaula1 * Ho + K)
                Dim snh = Ptrial - K * dg
                Sn(0, 0) = snh
                Sn(1, 0) = snh
                Sn(2, 0) = 0
                ' de*0 gives a zero 6x1 column, so only volumetric elastic strain remains.
                eeTemp = de * 0
                eeTemp(0, 0) = snh / 3 / K
                eeTemp(1, 0) = snh / 3 / K
                eeTemp(2, 0) = snh / 3 / K
                etotTemp = etot + de
                etotalplasticTemp = etotalplastic + ksi1 * dg

                YieldingStress(etotalplastic, co, Ho)
                Dim dyieldingstressdeffective = (YieldingStress(etotalplastic, co, Ho)) * htapaula1 - snh             'optional put to 0

            End If
        End If

        ' Uses the same committed hardening value as the stress branch, so the tangent branch
        ' matches it.
        If True = (yieldingcriterion(sigtrialeffect, YieldingStress(etotalplastic, co, Ho), Ptrial) < 0.0) Then
            ' Plane-strain elastic tangent from Voigt rows and columns 0, 1 and 5.
            Dep(0, 0) = Cel(0, 0)
            Dep(0, 1) = Cel(0, 1)
            Dep(1, 0) = Cel(1, 0)
            Dep(1, 1) = Cel(1, 1)
            Dep(2, 2) = Cel(5, 5)
        Else
            If (Math.Sqrt(J2s(strial)) - G * dg >= 0) Then

                Dim Ndesviadortrial = l2normTensor(strial)
                Dim nsttrial = strial.Multiply(1 / Ndesviadortrial)
                ' theta is the reciprocal of the dg denominator, reused by the consistent tangent.
                Dim theta = 1.0 / (G + K * hta * htapaula + (ksi ^ 2 * Ho))


                ' The consistent tangent adds a scaled deviatoric term, a -G*theta n⊗n correction,
                ' pressure-deviator coupling and a reduced bulk term.
                Dim ten As DenseMatrix = Id.Multiply((2 * G) * (1 - (dg / (Math.Sqrt(2) / 2)) / (Ndesviadortrial)))
                ten = (ten + nsttrial.TransposeAndMultiply(nsttrial).Multiply(-G * theta))
                ten = (ten - Identity.TransposeAndMultiply(nsttrial).Multiply(Math.Sqrt(2) * G * theta * K * hta))
                ten = (ten + Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K * hta * htapaula * theta)))

                ' Keeps the in-plane 11, 22 and 12 entries of the 6x6 result.
                Dep(0, 0) = ten(0, 0)
                Dep(0, 1) = ten(0, 1)
                Dep(1, 0) = ten(1, 0)
                Dep(1, 1) = ten(1, 1)
                Dep(0, 2) = ten(0, 5)
                Dep(2, 0) = ten(5, 0)
                Dep(2, 1) = ten(5, 1)
                Dep(1, 2) = ten(1, 5)
                Dep(2, 2) = ten(5, 5)
            Else
                Dim ksi1 As Double = ksi / hta, htapaula1 As Double = ksi / htapaula

                ' The apex tangent is purely volumetric; with Ho=0 the factor 1-K/K makes it zero.
                Dim ten As DenseMatrix = Identity.TransposeAndMultiply(Identity).Multiply(K * (1 - K / (K + ksi1 * htapaula1 * Ho)))

                Dep(0, 0) = ten(0, 0)
                Dep(0, 1) = ten(0, 1)
                Dep(1, 0) = ten(1, 0)
                Dep(1, 1) = ten(1, 1)
                Dep(0, 2) = ten(0, 5)
                Dep(2, 0) = ten(5, 0)
                Dep(2, 1) = ten(5, 1)
                Dep(1, 2) = ten(1, 5)
                Dep(2, 2) = ten(5, 5)
            End If


        End If
    End Sub
    ''' <summary>
    ''' Builds the symmetric 3x3 tensor from Voigt components and returns the square root of the
    ''' diagonal sum of multiplyMatrix(A, A).
    ''' </summary>
    Function l2normTensor(ByRef Svg)
        Dim A(2, 2) As Double
        A(0, 0) = Svg(0, 0)
        A(0, 1) = Svg(5, 0)
        A(1, 0) = Svg(5, 0)
        A(1, 1) = Svg(1, 0)
        A(1, 2) = Svg(3, 0)
        A(2, 1) = Svg(3, 0)
        A(2, 2) = Svg(2, 0)
        A(0, 2) = Svg(4, 0)
        A(2, 0) = Svg(4, 0)


        Dim B = (LinearAlgebra.multiplyMatrix(A, A))
        Return Math.Sqrt(B(0, 0) + B(1, 1) + B(2, 2))
    End Function
    ''' <summary>
    ''' Here co receives the current yield stress, not the initial value; a negative result means
    ''' elastic.
    ''' </summary>
    Function yieldingcriterion(ByRef s, ByRef co, ByRef p)
        Dim J2 = (1.0 / 6 * ((s(0, 0) - s(1, 0)) ^ 2 + (s(1, 0) - s(2, 0)) ^ 2 + (s(2, 0) - s(0, 0)) ^ 2) + s(3, 0) ^ 2 + s(4, 0) ^ 2 + s(5, 0) ^ 2)
        Return Math.Sqrt(J2) + hta * p - ksi * co

    End Function
    ''' <summary>
    ''' Uses tensor shear components, so shear enters with weight one.
    ''' </summary>
    Function J2calc(ByRef s)  'as normal
        Return (1.0 / 6 * ((s(0, 0) - s(1, 0)) ^ 2 + (s(1, 0) - s(2, 0)) ^ 2 + (s(2, 0) - s(0, 0)) ^ 2) + s(3, 0) ^ 2 + s(4, 0) ^ 2 + s(5, 0) ^ 2)
    End Function
    ''' <summary>
    ''' Half of s:s; for a deviatoric s this equals J2.
    ''' </summary>
    Function J2s(ByRef s)     'as isotropic strain
        Return innerProduct(s, s) / 2
    End Function
    ''' <summary>
    ''' Linear hardening: co=10, Ho=100 and etotalplastic=0.01 give 11.
    ''' </summary>
    Function YieldingStress(ByRef etotalplastic, ByRef co, ByRef Ho)
        Return (co + Ho * etotalplastic)
    End Function

    ''' <summary>
    ''' Stress from the committed elastic strain. Shear is doubled to engineering form to match Cel,
    ''' so a tensor shear of 0.001 gives 0.002*G.
    ''' </summary>
    Public Overrides Function getStress() As Object
        Dim ee As Matrix(Of Double) = Me.ee.Clone
        ee(3, 0) *= 2
        ee(4, 0) *= 2
        ee(5, 0) *= 2
        Return Cel.Multiply(ee)
    End Function
    ''' <summary>
    ''' Rebuilds the stress from eeTemp after a cone return and evaluates the squared yield
    ''' residual, flow direction and stress differences as locals; nothing is stored or returned.
    ''' </summary>
    Sub UnitTest(ByVal strial, ByVal dg)

        Dim etrial As Matrix(Of Double) = eeTemp.Clone
        Dim volstrial As Double = etrial(0, 0) + etrial(1, 0) + etrial(2, 0)
        Dim etrialdev = (etrial.Multiply(1.0R))
        etrialdev(0, 0) -= volstrial / 3
        etrialdev(1, 0) -= volstrial / 3
        etrialdev(2, 0) -= volstrial / 3
        Dim strial1 As Matrix(Of Double) = etrialdev.Multiply(2 * G)
        Dim Ptrial As Double = K * volstrial
        Dim a = (Math.Sqrt(J2s(strial1)) + hta * Ptrial - ksi * YieldingStress(etotalplastic, co, Ho)) ^ 2
        Dim Cela = strial1.Multiply(1 / (Math.Sqrt((J2s(strial1)))) / 2)

        Cela(0, 0) += (htapaula / 3)
        Cela(1, 0) += (htapaula / 3)
        Cela(2, 0) += (htapaula / 3)
        etrial(5, 0) = etrial(5, 0) * 2
        Cela(5, 0) = Cela(5, 0) * 2

        Dim Traccion = (Cel.Multiply(etrial)) - strial
        Dim thetota = Cel.Multiply(Cela * dg)
    End Sub

    ''' <summary>
    ''' The copy has the same parameters, but its strain and hardening state start at zero.
    ''' </summary>
    Public Function CopyMat() As Object
        Return New DruckerPrager(MATid, E, v, co, ksi, hta, Ho)
    End Function

    ''' <summary>
    ''' Double contraction of two Voigt tensors: the trace of TA transposed times TB sums
    ''' TA(i,j)*TB(i,j), so off-diagonal terms count twice. Two columns holding only 1 at index 5
    ''' give 2.
    ''' </summary>
    Public Function InnerProduct(ByVal A, ByVal B)
        Dim TA As New DenseMatrix(3, 3)
        Dim TB As New DenseMatrix(3, 3)
        TA(0, 0) = A(0, 0)
        TA(1, 1) = A(1, 0)
        TA(2, 2) = A(2, 0)
        TA(1, 2) = A(3, 0)
        TA(2, 1) = A(3, 0)
        TA(0, 2) = A(4, 0)
        TA(2, 0) = A(4, 0)
        TA(0, 1) = A(5, 0)
        TA(1, 0) = A(5, 0)
        TB(0, 0) = B(0, 0)
        TB(1, 1) = B(1, 0)
        TB(2, 2) = B(2, 0)
        TB(1, 2) = B(3, 0)
        TB(2, 1) = B(3, 0)
        TB(0, 2) = B(4, 0)
        TB(2, 0) = B(4, 0)
        TB(0, 1) = B(5, 0)
        TB(1, 0) = B(5, 0)
        Return TA.TransposeThisAndMultiply(TB).Trace
    End Function
End Class
