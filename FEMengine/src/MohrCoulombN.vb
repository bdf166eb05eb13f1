' Implements an elastoplastic Mohr-Coulomb material with separate stress updates for full 3D and
' for plane strain. Each update adds the strain increment to the committed elastic strain, turns
' that into a trial stress, and splits it into principal values and projection matrices; CalcEigen
' also sets the shared fields s1, s2, s3 that the yield checks then read. A yielding trial stress
' is returned in principal space to the main yield plane, then to an edge of two planes if the
' principal order breaks, and finally to the apex. Results go only into eeTemp and etotTemp, and
' update must be called to commit them, so repeated calls within one step all start from the same
' committed state. In plane strain, the main-plane branch also builds a consistent tangent in
' principal space and maps it back to Cartesian components.
Imports System.Math
Imports MathNet.Numerics
Imports MathNet.Numerics.ComplexExtensions
Imports System.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports MathNet.Numerics.LinearAlgebra.Solvers
Public Class MohrCoulombN
    Inherits constitutiveLaw
    Private E, v, G, K, co As Double
    ''' <summary>
    ''' Friction and dilatancy angles go straight into Math.Sin and Math.Cos, so they are in
    ''' radians; being Single, they carry only single precision.
    ''' </summary>
    Private phi, psi As Single
    ''' <summary>
    ''' Invariants written by the calcPrincipal methods. As Decimal, a Double outside the Decimal
    ''' range throws OverflowException when assigned.
    ''' </summary>
    Private I1, I2, I3 As Decimal
    ''' <summary>
    ''' s1 &gt;= s2 &gt;= s3 are the principal values of the last decomposed stress, shared between
    ''' CalcEigen (or calcPrincipal*) and the yield checks that follow it; f is the angle of the
    ''' trigonometric cubic solution.
    ''' </summary>
    Private f, s1, s2, s3 As Double
    ''' <summary>
    ''' b1, b2, b3 are the principal elastic stiffness applied to the flow direction (1+sin psi, 0,
    ''' sin psi-1), i.e. the stress change per unit plastic multiplier on the main plane.
    ''' </summary>
    Private b1, b2, b3 As Double
    ''' <summary>
    ''' Returns a copy, so a caller cannot change the committed total strain through it.
    ''' </summary>
    Public Function getetot()
        Return etot.Clone
    End Function
    ''' <summary>
    ''' Committed elastic strain in Voigt order xx, yy, zz, yz, xz, xy, with shear stored as tensor
    ''' components (half the engineering shear).
    ''' </summary>
    Private ee As New DenseMatrix(6, 1)
    ''' <summary>
    ''' Committed total strain, in the same convention and with the same halved shear as ee.
    ''' </summary>
    Public etot As New DenseMatrix(6, 1)
    ''' <summary>
    ''' Trial strains from the latest stress update; they become committed only when update copies
    ''' them into ee and etot.
    ''' </summary>
    Private eeTemp As New DenseMatrix(6, 1)
    Private etotTemp As New DenseMatrix(6, 1)
    ''' <summary>
    ''' Isotropic stiffness acting on engineering shear strain; Celprin is its normal 3x3 block,
    ''' which is the stiffness used in principal space.
    ''' </summary>
    Private Cel As New DenseMatrix(6, 6)
    Private Celprin As New DenseMatrix(3, 3)
    Private Identity As New DenseMatrix(6, 1)
    Sub New(MATid, E, v, c, phi, psi)
        Me.ModelType = "MohrCoulomb"
        Identity(0, 0) = 1
        Identity(1, 0) = 1
        Identity(2, 0) = 1
        Me.MATid = MATid
        Me.E = E
        Me.v = v
        co = c
        ' Example: E = 1000 and v = 0.25 give Efactor = 1000 / (0.5 * 1.25) = 1600, so Cel(0,0) =
        ' 1200 and Cel(0,1) = 400. A value of v = 0.5 or v = -1 divides by zero.
        Dim Efactor As Double = E / (1 - 2 * v) / (1 + v)
        Cel(0, 0) = Efactor * (1 - v)
        Cel(0, 1) = Efactor * (v)
        Cel(0, 2) = Efactor * (v)
        Cel(1, 0) = Efactor * (v)
        Cel(1, 1) = Efactor * (1 - v)
        Cel(1, 2) = Efactor * (v)
        Cel(2, 0) = Efactor * (v)
        Cel(2, 1) = Efactor * (v)
        Cel(2, 2) = Efactor * (1 - v)
        ' Efactor * (1/2 - v) reduces to E / (2(1+v)) = G; in the example above it is 1600 * 0.25
        ' = 400.
        Cel(3, 3) = Efactor * (1 / 2 - v)
        Cel(4, 4) = Efactor * (1 / 2 - v)
        Cel(5, 5) = Efactor * (1 / 2 - v)
        Celprin(0, 0) = Efactor * (1 - v)
        Celprin(0, 1) = Efactor * (v)
        Celprin(0, 2) = Efactor * (v)
        Celprin(1, 0) = Efactor * (v)
        Celprin(1, 1) = Efactor * (1 - v)
        Celprin(1, 2) = Efactor * (v)
        Celprin(2, 0) = Efactor * (v)
        Celprin(2, 1) = Efactor * (v)
        Celprin(2, 2) = Efactor * (1 - v)
        Me.phi = phi
        Me.psi = psi
        ' With E = 1000 and v = 0.25, G = 400 and K = 666.67; K links mean stress to volumetric
        ' strain in the trial split.
        G = E / 2 / (1 + v)
        K = E / 3 / (1 - 2 * v)
        ' These values are the deviatoric part of the flow gradient times 2G plus its trace (2 sin
        ' psi) times K. With psi = 0 they reduce to b = (2G, 0, -2G).
        b1 = 2 * G * (1 + Sin(psi) / 3) + K * 2 * Sin(psi)
        b2 = -4 * G * (Sin(psi) / 3) + K * 2 * Sin(psi)
        b3 = 2 * G * (-1 + Sin(psi) / 3) + K * 2 * Sin(psi)
    End Sub
    ''' <summary>
    ''' Full 3D update: writes the elastic tangent into Dep and the updated stress into Sn. Dep
    ''' stays elastic on every branch here, including the plastic ones.
    ''' </summary>
    Public Overrides Sub CalculationDepSn3D(ByRef dePS As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)
        ' The loop counters are the invariant fields I1 and I2, so this copy overwrites their
        ' values.
        For I1 = 0 To 5
            For I2 = 0 To 5
                Dep(I1, I2) = Cel(I1, I2)
            Next
        Next
        ' Converts the engineering shear increments to tensor shear, to match how ee and etot
        ' store shear.
        Dim dee As New DenseMatrix(6, 1)
        dee(0, 0) = dePS(0, 0)
        dee(1, 0) = dePS(1, 0)
        dee(2, 0) = dePS(2, 0)
        dee(3, 0) = dePS(3, 0) / 2
        dee(4, 0) = dePS(4, 0) / 2
        dee(5, 0) = dePS(5, 0) / 2

        ' The trial elastic strain builds on committed ee, which is left untouched, so every
        ' iteration in a step starts from the same base.
        Dim eeT = dee.Add(ee)
        Dim eekk = eeT(0, 0) + eeT(1, 0) + eeT(2, 0)
        Dim eeP = eeT.Multiply(1)
        eeP(0, 0) = eeP(0, 0) - eekk / 3
        eeP(1, 0) = eeP(1, 0) - eekk / 3
        eeP(2, 0) = eeP(2, 0) - eekk / 3
        ' Trial stress is 2G times the deviatoric strain plus the mean stress K * eekk on the
        ' normal entries; shear entries come out as tensor shear stress.
        Dim sdev = eeP.Multiply(2 * G)
        Dim press As Double = K * (eekk)
        Dim Sp = sdev.Clone
        Sp(0, 0) = Sp(0, 0) + press
        Sp(1, 0) = Sp(1, 0) + press
        Sp(2, 0) = Sp(2, 0) + press
        Dim Ep1 As New DenseMatrix(3, 3) 'Principal directions (in matrix form)
        Dim Ep2 As New DenseMatrix(3, 3)
        Dim Ep3 As New DenseMatrix(3, 3)
        ' After this call s1 is the largest principal stress, and Ep3 is its projection matrix;
        ' Ep1 belongs to the smallest value, s3.
        CalcEigen(Sp, Ep1, Ep2, Ep3)
        ' Tension is positive. Example: sin phi = 0.5, c = 10, s1 = 0, s3 = -100 gives 100 - 50 -
        ' 17.32 = 32.68 > 0, so the point yields.
        Dim yieldingF = yieldingFunction(s1, s3)
        If yieldingF <= 0 Then      'principal elastic domain
            '	 ELASTIC CONFIGURATION
            Sn = Sp.Clone
            etotTemp = etot.Add(dee)
            eeTemp = ee.Add(dee)
            IsYielded = False
        Else
            ' L is the yield gradient (1+sin phi, 0, sin phi-1) dotted with b. Because the yield
            ' function is linear in stress, Q = f / L lands the return exactly on the main plane.
            Dim L = 4 * G * (1 + Sin(phi) * Sin(psi) / 3) + 4 * K * Sin(phi) * Sin(psi)
            Dim dif As Double
            Dim dif2, dif3 As Double
            Dim Q = yieldingF / L
            dif = s1 - Q * b1    'now this variable has a different value and meaning
            dif2 = s2 - Q * b2
            dif3 = s3 - Q * b3

            ' Checks that the returned pair sits on the yield plane, and shows a message box if
            ' the residual exceeds 1e-6 in absolute terms.
            UnitTestYield(dif, dif3)

            If dif >= dif2 And dif2 >= dif3 Then    'smooth surface (not tip of the cone)


                '   corrector
                etotTemp = etot.Add(dee)
                ' Rebuilds the stress tensor spectrally. The smallest returned value goes with
                ' Ep1, because Ep1 belongs to s3.
                Sn = voigtToNormal(Ep1 * dif3 + Ep2 * dif2 + Ep3 * dif)

                ' Recovers the elastic strain from the returned stress by inverting the split:
                ' deviator / 2G, plus mean / 3K on each normal entry, so the trace equals shydro /
                ' K.
                Dim shydro As Double = (Sn(0, 0) + Sn(1, 0) + Sn(2, 0)) / 3
                Dim sdev1 = Sn.Clone
                sdev1(0, 0) = sdev1(0, 0) - shydro
                sdev1(1, 0) = sdev1(1, 0) - shydro
                sdev1(2, 0) = sdev1(2, 0) - shydro

                eeTemp = sdev1.Multiply(1 / (2 * G))
                eeTemp(0, 0) = eeTemp(0, 0) + shydro / 3 / K
                eeTemp(1, 0) = eeTemp(1, 0) + shydro / 3 / K
                eeTemp(2, 0) = eeTemp(2, 0) + shydro / 3 / K


            Else                                  'at tip of the cone

                Dim DQ1, DQ3 As Double
                Dim L1 As Double
                ' The sign of this combination picks which second plane forms the edge. Case A
                ' pairs f(s1,s3) with f(s1,s2), and case B pairs f(s1,s3) with f(s2,s3).
                If ((1 - Sin(psi)) * s1 - 2 * s2 + (1 + Sin(psi)) * s3) > 0 Then   'case A
                    ' L1 is the coupling between the two planes: one plane's yield gradient dotted
                    ' with the other plane's stiffness-scaled flow.
                    L1 = 2 * G * (1 + Sin(phi) + Sin(psi) - Sin(phi) * Sin(psi) / 3) + 4 * K * Sin(phi) * Sin(psi)
                    ' Solves [L L1; L1 L][DQ1; DQ3] = [f_a; f_b] by its explicit inverse. The
                    ' system is singular when L equals plus or minus L1.
                    DQ1 = -(-L / (L ^ 2 - L1 ^ 2) * yieldingF + L1 / (L ^ 2 - L1 ^ 2) * yieldingFunction(s1, s2))
                    DQ3 = -(L1 / (L ^ 2 - L1 ^ 2) * yieldingF - L / (L ^ 2 - L1 ^ 2) * yieldingFunction(s1, s2))
                    ' The flow of plane f(s1,s2) scales to (b1, b3, b2) in principal order, which
                    ' is why b2 and b3 swap roles for DQ3.
                    dif = s1 - (DQ1 + DQ3) * b1
                    dif2 = s2 - DQ1 * b2 - DQ3 * b3
                    dif3 = s3 - DQ1 * b3 - DQ3 * b2

                Else  'case B
                    ' For case B, the flow of plane f(s2,s3) scales to (b2, b1, b3).
                    L1 = 2 * G * (1 - Sin(phi) - Sin(psi) - Sin(phi) * Sin(psi) / 3) + 4 * K * Sin(phi) * Sin(psi)

                    DQ1 = -(-L / (L ^ 2 - L1 ^ 2) * yieldingF + L1 / (L ^ 2 - L1 ^ 2) * yieldingFunction(s2, s3))
                    DQ3 = -(L1 / (L ^ 2 - L1 ^ 2) * yieldingF - L / (L ^ 2 - L1 ^ 2) * yieldingFunction(s2, s3))
                    dif = s1 - DQ1 * b1 - DQ3 * b2
                    dif2 = s2 - DQ1 * b2 - DQ3 * b1
                    dif3 = s3 - (DQ1 + DQ3) * b3


                End If

                If dif >= dif2 And dif2 >= dif3 Then    'smooth surface (not tip of the cone)
                    '   corrector
                    etotTemp = etot.Add(dee)
                    Sn = voigtToNormal(Ep1 * dif3 + Ep2 * dif2 + Ep3 * dif)
                    Dim shydro As Double = (Sn(0, 0) + Sn(1, 0) + Sn(2, 0)) / 3
                    Dim sdev1 = Sn.Clone
                    sdev1(0, 0) = sdev1(0, 0) - shydro
                    sdev1(1, 0) = sdev1(1, 0) - shydro
                    sdev1(2, 0) = sdev1(2, 0) - shydro
                    eeTemp = sdev1.Multiply(1 / (2 * G))
                    eeTemp(0, 0) = eeTemp(0, 0) + shydro / 3 / K
                    eeTemp(1, 0) = eeTemp(1, 0) + shydro / 3 / K
                    eeTemp(2, 0) = eeTemp(2, 0) + shydro / 3 / K

                Else  'TIP RETURN (single or double)
                    Dim DQ As Double  'so single visco-plastic return
                    ' DQ is chosen so that press - K * DQ equals c * cos phi / sin phi, the apex.
                    ' Example: c = 10, phi = 30 degrees gives all three principal stresses 17.32.
                    ' A phi of zero divides by zero.
                    DQ = -(co * Cos(phi) / Sin(phi) - press) / K
                    dif = press - K * DQ
                    dif2 = press - K * DQ
                    dif3 = press - K * DQ

                    'corrector
                    etotTemp = etot.Add(dee)
                    ' All three values are equal here, so their order against Ep1..Ep3 does not
                    ' matter; the result is hydrostatic.
                    Sn = voigtToNormal(Ep1 * dif + Ep2 * dif2 + Ep3 * dif3)
                    'update
                    Dim shydro As Double = (Sn(0, 0) + Sn(1, 0) + Sn(2, 0)) / 3
                    Dim sdev1 = Sn.Clone
                    sdev1(0, 0) = sdev1(0, 0) - shydro
                    sdev1(1, 0) = sdev1(1, 0) - shydro
                    sdev1(2, 0) = sdev1(2, 0) - shydro
                    eeTemp = sdev1.Multiply(1 / (2 * G))
                    eeTemp(0, 0) = eeTemp(0, 0) + shydro / 3 / K
                    eeTemp(1, 0) = eeTemp(1, 0) + shydro / 3 / K
                    eeTemp(2, 0) = eeTemp(2, 0) + shydro / 3 / K

                End If
            End If
            'END PRINCIPAL PLASTIC CONFIGURATION
        End If
    End Sub
    ''' <summary>
    ''' Plane-strain update. Dep and Sn are 3-component forms in the order xx, yy, xy, and only the
    ''' listed entries of Dep are written.
    ''' </summary>
    Public Overrides Sub CalculationDepSnPlaneStrain(ByRef dePS As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)
        Dep(0, 0) = Cel(0, 0)
        Dep(0, 1) = Cel(0, 1)
        Dep(1, 0) = Cel(1, 0)
        Dep(1, 1) = Cel(1, 1)
        ' The xy row takes the shear diagonal G, which acts on engineering shear.
        Dep(2, 2) = Cel(5, 5)
        Dim dif, dif2, dif3 As Double
        Dim dee As New DenseMatrix(6, 1)
        ' Only xx, yy and xy increments are used; the zz and out-of-plane shear increments stay
        ' zero, which is the plane-strain constraint.
        dee(0, 0) = dePS(0, 0)
        dee(1, 0) = dePS(1, 0)

        dee(5, 0) = dePS(2, 0) / 2

        Dim eeT = dee.Add(ee)
        Dim eekk = eeT(0, 0) + eeT(1, 0) + eeT(2, 0)
        Dim eeP = eeT.Multiply(1)
        eeP(0, 0) = eeP(0, 0) - eekk / 3
        eeP(1, 0) = eeP(1, 0) - eekk / 3
        eeP(2, 0) = eeP(2, 0) - eekk / 3
        Dim sdev = eeP.Multiply(2 * G)
        Dim press As Double = K * (eekk)
        Dim Sp = sdev.Clone
        Sp(0, 0) = Sp(0, 0) + press
        Sp(1, 0) = Sp(1, 0) + press
        Sp(2, 0) = Sp(2, 0) + press
        Dim Ep1 As New DenseMatrix(3, 3) 'Principal directions (in matrix form)
        Dim Ep2 As New DenseMatrix(3, 3)
        Dim Ep3 As New DenseMatrix(3, 3)
        CalcEigen(Sp, Ep1, Ep2, Ep3)
        Dim yieldingF = yieldingFunction(s1, s3)
        If yieldingF <= 0 Then      'principal elastic domain
            '	 ELASTIC CONFIGURATION
            Sn(0, 0) = Sp(0, 0)
            Sn(1, 0) = Sp(1, 0)
            ' Sn takes xy from Voigt index 5 of the trial stress.
            Sn(2, 0) = Sp(5, 0)
            etotTemp = etot.Add(dee)
            eeTemp = ee.Add(dee)
            IsYielded = False
        Else
            Dim L = 4 * G * (1 + Sin(phi) * Sin(psi) / 3) + 4 * K * Sin(phi) * Sin(psi)
            Dim Q = yieldingF / L
            dif = s1 - Q * b1    'now this variable has a different value and meaning
            dif2 = s2 - Q * b2
            dif3 = s3 - Q * b3

            ' A relative tolerance lets near-ties keep the main-plane return. Example: dif = 100
            ' and dif2 = 100.00005 give tol of about 1e-4, so the order check passes.
            Dim tol = Max(Abs(dif3), Max(Abs(dif), Abs(dif2))) * 0.000001
            If dif + tol >= dif2 And dif2 + tol >= dif3 Then    'smooth surface (not tip of the cone)

                '   corrector
                etotTemp = etot.Add(dee)
                ' The full 6-entry stress is kept because the tangent and the strain recovery need
                ' zz, which Sn does not hold.
                Dim theSn As Object = voigtToNormal(Ep1 * dif3 + Ep2 * dif2 + Ep3 * dif)
                Sn(0, 0) = theSn(0, 0)
                Sn(1, 0) = theSn(1, 0)
                Sn(2, 0) = theSn(5, 0)
                Dim shydro = (theSn(0, 0) + theSn(1, 0) + theSn(2, 0)) / 3
                Dim sdev1 As Object = theSn.Clone
                sdev1(0, 0) = sdev1(0, 0) - shydro
                sdev1(1, 0) = sdev1(1, 0) - shydro
                sdev1(2, 0) = sdev1(2, 0) - shydro
                'end update
                eeTemp = sdev1.Multiply(1 / (2 * G))
                eeTemp(0, 0) = eeTemp(0, 0) + shydro / 3 / K
                eeTemp(1, 0) = eeTemp(1, 0) + shydro / 3 / K
                eeTemp(2, 0) = eeTemp(2, 0) + shydro / 3 / K


                'start Planestrain modification
                Dim sinPhi, sinPsi As Double
                sinPhi = Sin(phi)
                sinPsi = Sin(psi)
                Dim sp4 As Double = 4 * (G + (K + G / 3) * sinPsi * sinPhi)

                Dim deNOverN As New DenseVector(3)
                ' Each entry is (aᵀD)_j / L. sp4 expands to the same value as L.
                deNOverN(0) = ((Cel(0, 0) - Cel(2, 0) + (Cel(0, 0) + Cel(2, 0)) * sinPhi) / sp4)
                deNOverN(1) = ((Cel(0, 1) - Cel(2, 1) + (Cel(0, 1) + Cel(2, 1)) * sinPhi) / sp4)
                deNOverN(2) = ((Cel(0, 2) - Cel(2, 2) + (Cel(0, 2) + Cel(2, 2)) * sinPhi) / sp4)

                ' MGs is the flow-potential gradient in principal order; its middle entry stays
                ' zero from construction.
                Dim MGs As New DenseVector(3)
                MGs(0) = (1 + sinPsi)
                MGs(2) = (-1 + sinPsi)

                ' Principal consistent tangent for one plane: D - D n (a^T D) / L, with n = MGs
                ' and a the yield gradient.
                Dim CelP = (Celprin - Celprin * (MGs.OuterProduct(deNOverN)))
                ' Maps CelP onto the xx, yy, xy block of Dep using the trial strain's in-plane
                ' principal directions. The edge and apex branches leave Dep elastic.
                calculateStiffness(eeT, theSn, CelP, Dep)
                'end Planestrain modification


            Else  'at tip of the cone

                Dim DQ1, DQ3 As Double
                Dim L1 As Double
                ' A combination of exactly zero goes to case A here.
                If ((1 - Sin(psi)) * s1 - 2 * s2 + (1 + Sin(psi)) * s3) >= 0 Then   'case A
                    L1 = 2 * G * (1 + Sin(phi) + Sin(psi) - Sin(phi) * Sin(psi) / 3) + 4 * K * Sin(phi) * Sin(psi)
                    DQ1 = -(-L / (L ^ 2 - L1 ^ 2) * yieldingF + L1 / (L ^ 2 - L1 ^ 2) * yieldingFunction(s1, s2))
                    DQ3 = -(L1 / (L ^ 2 - L1 ^ 2) * yieldingF - L / (L ^ 2 - L1 ^ 2) * yieldingFunction(s1, s2))
                    dif = s1 - (DQ1 + DQ3) * b1
                    dif2 = s2 - DQ1 * b2 - DQ3 * b3
                    dif3 = s3 - DQ1 * b3 - DQ3 * b2

                Else  'case B

                    L1 = 2 * G * (1 - Sin(phi) - Sin(psi) - Sin(phi) * Sin(psi) / 3) + 4 * K * Sin(phi) * Sin(psi)
                    DQ1 = -(-L / (L ^ 2 - L1 ^ 2) * yieldingF + L1 / (L ^ 2 - L1 ^ 2) * yieldingFunction(s2, s3))
                    DQ3 = -(L1 / (L ^ 2 - L1 ^ 2) * yieldingF - L / (L ^ 2 - L1 ^ 2) * yieldingFunction(s2, s3))
                    dif = s1 - DQ1 * b1 - DQ3 * b2
                    dif2 = s2 - DQ1 * b2 - DQ3 * b1
                    dif3 = s3 - (DQ1 + DQ3) * b3

                End If
                ' The tolerance is recomputed from the edge-return values before the order is
                ' checked again.
                tol = Max(Abs(dif3), Max(Abs(dif), Abs(dif2))) * 0.000001
                If dif + tol >= dif2 And dif2 + tol >= dif3 Then    'smooth surface (not tip of the cone)
                    '   corrector
                    etotTemp = etot.Add(dee)
                    Dim theSn As Object = voigtToNormal(Ep1 * dif3 + Ep2 * dif2 + Ep3 * dif)
                    Sn(0, 0) = theSn(0, 0)
                    Sn(1, 0) = theSn(1, 0)
                    Sn(2, 0) = theSn(5, 0)
                    Dim shydro = (theSn(0, 0) + theSn(1, 0) + theSn(2, 0)) / 3
                    Dim sdev1 As Object = theSn.Clone
                    sdev1(0, 0) = sdev1(0, 0) - shydro
                    sdev1(1, 0) = sdev1(1, 0) - shydro
                    sdev1(2, 0) = sdev1(2, 0) - shydro
                    'end update
                    eeTemp = sdev1.Multiply(1 / (2 * G))
                    eeTemp(0, 0) = eeTemp(0, 0) + shydro / 3 / K
                    eeTemp(1, 0) = eeTemp(1, 0) + shydro / 3 / K
                    eeTemp(2, 0) = eeTemp(2, 0) + shydro / 3 / K
                Else  'TIP RETURN (single or double)
                    Dim DQ As Double  'so single visco-plastic return
                    DQ = -(co * Cos(phi) / Sin(phi) - press) / K
                    dif = press - K * DQ
                    dif2 = press - K * DQ
                    dif3 = press - K * DQ
                    'corrector
                    etotTemp = etot.Add(dee)
                    Dim theSn As Object = voigtToNormal(Ep1 * dif3 + Ep2 * dif2 + Ep3 * dif)
                    Sn(0, 0) = theSn(0, 0)
                    Sn(1, 0) = theSn(1, 0)
                    Sn(2, 0) = theSn(5, 0)
                    'update
                    Dim shydro = (theSn(0, 0) + theSn(1, 0) + theSn(2, 0)) / 3
                    Dim sdev1 As Object = theSn.Clone
                    sdev1(0, 0) = sdev1(0, 0) - shydro
                    sdev1(1, 0) = sdev1(1, 0) - shydro
                    sdev1(2, 0) = sdev1(2, 0) - shydro
                    eeTemp = sdev1.Multiply(1 / (2 * G))
                    eeTemp(0, 0) = eeTemp(0, 0) + shydro / 3 / K
                    eeTemp(1, 0) = eeTemp(1, 0) + shydro / 3 / K
                    eeTemp(2, 0) = eeTemp(2, 0) + shydro / 3 / K

                End If
            End If
            'END PRINCIPAL PLASTIC CONFIGURATION
        End If
    End Sub

    ''' <summary>
    ''' Same plane-strain return mapping without tolerances or tangent. It starts from the ee passed
    ''' in, which hides the field, while etotTemp still builds on the field etot.
    ''' </summary>
    Sub CalcForce(ByRef ee As DenseMatrix, ByRef dePS As DenseMatrix, ByRef Sn As DenseMatrix)
        Dim dif, dif2, dif3 As Double
        Dim dee As New DenseMatrix(6, 1)
        dee(0, 0) = dePS(0, 0)
        dee(1, 0) = dePS(1, 0)

        dee(5, 0) = dePS(2, 0) / 2

        Dim eeT = dee.Add(ee)
        Dim eekk = eeT(0, 0) + eeT(1, 0) + eeT(2, 0)
        Dim eeP = eeT.Multiply(1)
        eeP(0, 0) = eeP(0, 0) - eekk / 3
        eeP(1, 0) = eeP(1, 0) - eekk / 3
        eeP(2, 0) = eeP(2, 0) - eekk / 3
        Dim sdev = eeP.Multiply(2 * G)
        Dim press As Double = K * (eekk)
        Dim Sp = sdev.Clone
        Sp(0, 0) = Sp(0, 0) + press
        Sp(1, 0) = Sp(1, 0) + press
        Sp(2, 0) = Sp(2, 0) + press
        Dim Ep1 As New DenseMatrix(3, 3) 'Principal directions (in matrix form)
        Dim Ep2 As New DenseMatrix(3, 3)
        Dim Ep3 As New DenseMatrix(3, 3)
        CalcEigen(Sp, Ep1, Ep2, Ep3)
        Dim yieldingF = yieldingFunction(s1, s3)
        If yieldingF <= 0 Then      'principal elastic domain
            '	 ELASTIC CONFIGURATION
            Sn(0, 0) = Sp(0, 0)
            Sn(1, 0) = Sp(1, 0)
            Sn(2, 0) = Sp(5, 0)
            etotTemp = etot.Add(dee)
            ' eeTemp is built from the ee argument, not from the committed field.
            eeTemp = ee.Add(dee)
            IsYielded = False
        Else
            Dim L = 4 * G * (1 + Sin(phi) * Sin(psi) / 3) + 4 * K * Sin(phi) * Sin(psi)
            Dim Q = yieldingF / L
            dif = s1 - Q * b1    'now this variable has a different value and meaning
            dif2 = s2 - Q * b2
            dif3 = s3 - Q * b3

            If dif >= dif2 And dif2 >= dif3 Then    'smooth surface (not tip of the cone)

                '   corrector
                etotTemp = etot.Add(dee)
                Dim theSn As Object = voigtToNormal(Ep1 * dif3 + Ep2 * dif2 + Ep3 * dif)
                Sn(0, 0) = theSn(0, 0)
                Sn(1, 0) = theSn(1, 0)
                Sn(2, 0) = theSn(5, 0)
                Dim shydro = (theSn(0, 0) + theSn(1, 0) + theSn(2, 0)) / 3
                Dim sdev1 As Object = theSn.Clone
                sdev1(0, 0) = sdev1(0, 0) - shydro
                sdev1(1, 0) = sdev1(1, 0) - shydro
                sdev1(2, 0) = sdev1(2, 0) - shydro
                'end update
                eeTemp = sdev1.Multiply(1 / (2 * G))
                eeTemp(0, 0) = eeTemp(0, 0) + shydro / 3 / K
                eeTemp(1, 0) = eeTemp(1, 0) + shydro / 3 / K
                eeTemp(2, 0) = eeTemp(2, 0) + shydro / 3 / K


            Else  'at tip of the cone

                Dim DQ1, DQ3 As Double
                Dim L1 As Double
                If ((1 - Sin(psi)) * s1 - 2 * s2 + (1 + Sin(psi)) * s3) > 0 Then   'case A
                    L1 = 2 * G * (1 + Sin(phi) + Sin(psi) - Sin(phi) * Sin(psi) / 3) + 4 * K * Sin(phi) * Sin(psi)
                    DQ1 = -(-L / (L ^ 2 - L1 ^ 2) * yieldingF + L1 / (L ^ 2 - L1 ^ 2) * yieldingFunction(s1, s2))
                    DQ3 = -(L1 / (L ^ 2 - L1 ^ 2) * yieldingF - L / (L ^ 2 - L1 ^ 2) * yieldingFunction(s1, s2))
                    dif = s1 - (DQ1 + DQ3) * b1
                    dif2 = s2 - DQ1 * b2 - DQ3 * b3
                    dif3 = s3 - DQ1 * b3 - DQ3 * b2

                Else  'case B
                    L1 = 2 * G * (1 - Sin(phi) - Sin(psi) - Sin(phi) * Sin(psi) / 3) + 4 * K * Sin(phi) * Sin(psi)

                    DQ1 = -(-L / (L ^ 2 - L1 ^ 2) * yieldingF + L1 / (L ^ 2 - L1 ^ 2) * yieldingFunction(s2, s3))
                    DQ3 = -(L1 / (L ^ 2 - L1 ^ 2) * yieldingF - L / (L ^ 2 - L1 ^ 2) * yieldingFunction(s2, s3))
                    dif = s1 - DQ1 * b1 - DQ3 * b2
                    dif2 = s2 - DQ1 * b2 - DQ3 * b1
                    dif3 = s3 - (DQ1 + DQ3) * b3


                End If

                If dif >= dif2 And dif2 >= dif3 Then    'smooth surface (not tip of the cone)
                    '   corrector
                    etotTemp = etot.Add(dee)
                    Dim theSn As Object = voigtToNormal(Ep1 * dif3 + Ep2 * dif2 + Ep3 * dif)
                    Sn(0, 0) = theSn(0, 0)
                    Sn(1, 0) = theSn(1, 0)
                    Sn(2, 0) = theSn(5, 0)
                    Dim shydro = (theSn(0, 0) + theSn(1, 0) + theSn(2, 0)) / 3
                    Dim sdev1 As Object = theSn.Clone
                    sdev1(0, 0) = sdev1(0, 0) - shydro
                    sdev1(1, 0) = sdev1(1, 0) - shydro
                    sdev1(2, 0) = sdev1(2, 0) - shydro
                    'end update
                    eeTemp = sdev1.Multiply(1 / (2 * G))
                    eeTemp(0, 0) = eeTemp(0, 0) + shydro / 3 / K
                    eeTemp(1, 0) = eeTemp(1, 0) + shydro / 3 / K
                    eeTemp(2, 0) = eeTemp(2, 0) + shydro / 3 / K

                Else  'TIP RETURN (single or double)
                    Dim DQ As Double  'so single visco-plastic return
                    DQ = -(co * Cos(phi) / Sin(phi) - press) / K
                    dif = press - K * DQ
                    dif2 = press - K * DQ
                    dif3 = press - K * DQ

                    'corrector
                    etotTemp = etot.Add(dee)
                    Dim theSn As Object = voigtToNormal(Ep1 * dif + Ep2 * dif2 + Ep3 * dif3)
                    Sn(0, 0) = theSn(0, 0)
                    Sn(1, 0) = theSn(1, 0)
                    Sn(2, 0) = theSn(5, 0)
                    'update
                    Dim shydro = (theSn(0, 0) + theSn(1, 0) + theSn(2, 0)) / 3
                    Dim sdev1 As Object = theSn.Clone
                    sdev1(0, 0) = sdev1(0, 0) - shydro
                    sdev1(1, 0) = sdev1(1, 0) - shydro
                    sdev1(2, 0) = sdev1(2, 0) - shydro
                    'end update
                    eeTemp = sdev1.Multiply(1 / (2 * G))
                    eeTemp(0, 0) = eeTemp(0, 0) + shydro / 3 / K
                    eeTemp(1, 0) = eeTemp(1, 0) + shydro / 3 / K
                    eeTemp(2, 0) = eeTemp(2, 0) + shydro / 3 / K

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits the latest trial strains. Call it only once a step is accepted, because the stress
    ''' updates read ee and etot as the last converged state.
    ''' </summary>
    Public Overrides Sub update()
        ee = eeTemp.Clone
        etot = etotTemp.Clone
    End Sub

    ''' <summary>
    ''' Mohr-Coulomb function in terms of the major and minor principal stresses, tension positive;
    ''' the arguments are late-bound Objects.
    ''' </summary>
    Public Function yieldingFunction(ByRef s1, ByRef s3)
        Return s1 - s3 + (s1 + s3) * Sin(phi) - 2 * co * Cos(phi)
    End Function

    Public Sub calcPrincipalStressesWithDirs(ByRef s, ByRef Dir1, ByRef Dir2, ByRef Dir3)

        ' Rounds the caller's normal entries in place, since s is a shared matrix object.
        s(0, 0) = Math.Round(s(0, 0), 6)
        s(1, 0) = Math.Round(s(1, 0), 6)
        s(2, 0) = Math.Round(s(2, 0), 6)
        I1 = (s(0, 0) + s(1, 0) + s(2, 0))
        I2 = (s(0, 0) * s(1, 0) + s(1, 0) * s(2, 0) +
               s(2, 0) * s(0, 0) -
              s(3, 0) ^ 2 - s(4, 0) ^ 2 - s(5, 0) ^ 2)
        I3 = (s(0, 0) * s(1, 0) * s(2, 0) +
              2 * s(3, 0) * s(4, 0) * s(5, 0) -
              s(0, 0) * s(3, 0) ^ 2 - s(1, 0) * (s(4, 0) ^ 2) -
               s(2, 0) * s(5, 0) ^ 2)

        ' This is the discriminant of the characteristic cubic; it is near zero when two principal
        ' values coincide.
        Dim sdet As Double = 18 * I1 * I2 * I3 - 4 * (I1 ^ 3) * I3 + ((I1 ^ 2) * (I2 ^ 2)) - 4 * (I2 ^ 3) - 27 * (I3 ^ 2)
        If Math.Abs(sdet) < 0.00000001 Or _
            (s(0, 0) = s(1, 0) And s(0, 0) = s(2, 0) And s(3, 0) = 0 And s(4, 0) = 0 And s(5, 0) = 0) Then
            ' g0 = I1^2 - 3 I2 is zero only when all three principal values are equal.
            Dim g0 = (I1 ^ 2 - 3 * I2)
            If Math.Abs(g0) < 0.00000001 Or _
                (s(0, 0) = s(1, 0) And s(0, 0) = s(2, 0) And s(3, 0) = 0 And s(4, 0) = 0 And s(5, 0) = 0) Then
                s1 = I1 / 3
                s2 = (I1 / 3)
                s3 = I1 / 3
            Else
                ' Closed forms for a double root r and a single root t. Example: stresses (1,1,0)
                ' give I1 = 2, I2 = 1, I3 = 0, g0 = 1, so s1 = 1 and s3 = 0.
                s1 = (-9 * I3 + I1 * I2) / 2 / g0
                s2 = s1
                s3 = (-4 * I1 * I2 + 9 * I3 + I1 ^ 3) / g0
                ' Keeps s1 >= s3. For (0,0,1), the formulas give s1 = 0 and s3 = 1, so the swap
                ' yields s1 = 1 and s2 = s3 = 0.
                If s1 < s3 Then
                    s1 = s3
                    s3 = s2
                End If
            End If
        Else
            ' Trigonometric roots with the Acos argument clamped to [-1, 1]. Example: (3,1,2)
            ' gives I1 = 6, I2 = 11, I3 = 6, an argument of 0 and f = pi/6, so the roots are 3, 2,
            ' 1 in descending order.
            f = (1 / 3) * Acos(Max(-1, Min(1, (2 * I1 ^ 3 - 9 * I1 * I2 + 27 * I3) / (2 * (I1 ^ 2 - 3 * I2) ^ 1.5))))
            s1 = I1 / 3 + 2 / 3 * Sqrt(I1 ^ 2 - 3 * I2) * Cos(f)
            s2 = I1 / 3 + 2 / 3 * Sqrt(I1 ^ 2 - 3 * I2) * Cos(f - (2 * PI) / 3)
            s3 = I1 / 3 + 2 / 3 * Sqrt(I1 ^ 2 - 3 * I2) * Cos(f - (4 * PI) / 3)
        End If

        ' With all three values equal, any basis works, so unit projections are used.
        If s1 = s2 And s2 = s3 Then
            Dir1(0, 0) = 1
            Dir2(1, 1) = 1
            Dir3(2, 2) = 1
        Else
            ' Symmetric tensor rebuilt from Voigt order xx, yy, zz, yz, xz, xy.
            Dim Dtemp As New DenseMatrix(3, 3)
            Dtemp(0, 0) = s(0, 0)
            Dtemp(1, 1) = s(1, 0)
            Dtemp(2, 2) = s(2, 0)
            Dtemp(1, 2) = s(3, 0)
            Dtemp(2, 1) = s(3, 0)
            Dtemp(0, 2) = s(4, 0)
            Dtemp(2, 0) = s(4, 0)
            Dtemp(0, 1) = s(5, 0)
            Dtemp(1, 0) = s(5, 0)
            If s1 = s2 Then
                ' Eigenprojection from the characteristic polynomial. It divides by the principal
                ' value, so a zero value there gives a division by zero; only the distinct value's
                ' projection is computed this way.
                Dir3 = s3 / (2 * s3 ^ 3 - I1 * s3 ^ 2 + I3) * (Dtemp * Dtemp - (I1 - s3) * Dtemp + I3 / s3 * ConstantValues.IdentityV3)
                Dir1(2, 2) = 1
                Dir2(1, 1) = 1
            ElseIf s1 = s3 Then
                Dir2 = s2 / (2 * s2 ^ 3 - I1 * s2 ^ 2 + I3) * (Dtemp * Dtemp - (I1 - s2) * Dtemp + I3 / s2 * ConstantValues.IdentityV3)
                Dir1(2, 2) = 1
                Dir3(0, 0) = 1
            ElseIf s3 = s2 Then
                Dir1 = s1 / (2 * s1 ^ 3 - I1 * s1 ^ 2 + I3) * (Dtemp * Dtemp - (I1 - s1) * Dtemp + I3 / s1 * ConstantValues.IdentityV3)
                Dir2(1, 1) = 1
                Dir3(0, 0) = 1
            Else
                Dir1 = s1 / (2 * s1 ^ 3 - I1 * s1 ^ 2 + I3) * (Dtemp * Dtemp - (I1 - s1) * Dtemp + I3 / s1 * ConstantValues.IdentityV3)
                Dir2 = s2 / (2 * s2 ^ 3 - I1 * s2 ^ 2 + I3) * (Dtemp * Dtemp - (I1 - s2) * Dtemp + I3 / s2 * ConstantValues.IdentityV3)
                Dir3 = s3 / (2 * s3 ^ 3 - I1 * s3 ^ 2 + I3) * (Dtemp * Dtemp - (I1 - s3) * Dtemp + I3 / s3 * ConstantValues.IdentityV3)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same principal-value solution without directions; here the discriminant is held as Decimal.
    ''' </summary>
    Public Sub calcPrincipalStresses(ByRef s)
        s(0, 0) = Math.Round(s(0, 0), 6)
        s(1, 0) = Math.Round(s(1, 0), 6)
        s(2, 0) = Math.Round(s(2, 0), 6)
        I1 = (s(0, 0) + s(1, 0) + s(2, 0))
        I2 = (s(0, 0) * s(1, 0) + s(1, 0) * s(2, 0) + s(2, 0) * s(0, 0) - s(3, 0) ^ 2 - s(4, 0) ^ 2 - s(5, 0) ^ 2)
        I3 = (s(0, 0) * s(1, 0) * s(2, 0) + 2 * s(3, 0) * s(4, 0) * s(5, 0) - s(0, 0) * s(3, 0) ^ 2 - s(1, 0) * (s(4, 0) ^ 2) - s(2, 0) * s(5, 0) ^ 2)

        Dim sdet As Decimal = 18 * I1 * I2 * I3 - 4 * (I1 ^ 3) * I3 + ((I1 ^ 2) * (I2 ^ 2)) - 4 * (I2 ^ 3) - 27 * (I3 ^ 2)
        If Math.Abs(sdet) < 0.00000001 Or _
            (s(0, 0) = s(1, 0) And s(0, 0) = s(2, 0) And s(3, 0) = 0 And s(4, 0) = 0 And s(5, 0) = 0) Then
            Dim g0 = (I1 ^ 2 - 3 * I2)
            If Math.Abs(g0) < 0.00000001 Or _
                (s(0, 0) = s(1, 0) And s(0, 0) = s(2, 0) And s(3, 0) = 0 And s(4, 0) = 0 And s(5, 0) = 0) Then
                s1 = I1 / 3
                s2 = (I1 / 3)
                s3 = I1 / 3
            Else
                s1 = (-9 * I3 + I1 * I2) / 2 / g0
                s2 = s1
                s3 = (-4 * I1 * I2 + 9 * I3 + I1 ^ 3) / g0
                If s1 < s3 Then
                    s1 = s3
                    s3 = s2
                End If
            End If
        Else

            f = (1 / 3) * Acos(Max(-1, Min(1, (2 * I1 ^ 3 - 9 * I1 * I2 + 27 * I3) / (2 * (I1 ^ 2 - 3 * I2) ^ 1.5))))
            s1 = I1 / 3 + 2 / 3 * Sqrt(I1 ^ 2 - 3 * I2) * Cos(f)
            s2 = I1 / 3 + 2 / 3 * Sqrt(I1 ^ 2 - 3 * I2) * Cos(f - (2 * PI) / 3)
            s3 = I1 / 3 + 2 / 3 * Sqrt(I1 ^ 2 - 3 * I2) * Cos(f - (4 * PI) / 3)
        End If
    End Sub
    ''' <summary>
    ''' In-plane eigen-solution of the xx, yy, xy entries (indices 0, 1, 5): two eigenvalues go into
    ''' EIGX and their projection components (xx, yy, xy) go into the EIGPRJ columns.
    ''' </summary>
    Public Sub calcPrincipalFortran(ByRef X, ByRef REPEAT, ByRef EIGX, ByRef EIGPRJ)
        REPEAT = False
        Dim P As Object
        Dim Q As Double
        Dim TM As Object
        Dim TMAX As Object
        P = (X(0, 0) + X(1, 0))
        Q = Math.Sqrt((X(0, 0) - X(1, 0)) ^ 2 + 4 * X(5, 0) * X(5, 0))
        EIGX(0) = 0.5 * (P + Q)
        EIGX(1) = 0.5 * (P - Q)
        ' Relative gap between the two eigenvalues. When both are zero, TMAX is 0 and TM stays 0,
        ' so the pair counts as repeated.
        TM = Math.Abs(EIGX(0) - EIGX(1))
        TMAX = Math.Max(Math.Abs(EIGX(0)), Math.Abs(EIGX(1)))
        If TMAX <> 0 Then
            TM = TM / TMAX
        End If
        If TM < 0.00001 Then
            REPEAT = True
            Dim Dp1 As New DenseMatrix(3, 3)
            Dim Dp2 As New DenseMatrix(3, 3)
            Dim Dp3 As New DenseMatrix(3, 3)
            ' This call overwrites the shared fields s1, s2, s3.
            CalcEigen(X, Dp1, Dp2, Dp3)
            Dim map(2) As Integer

            Dim ssTemp() = {s1, s2, s3}
            If s1 = X(2, 0) And Dp1(0, 0) = 1 Then map(2) = 0
            If s2 = X(2, 0) And Dp2(1, 1) = 1 Then map(2) = 1
            If s3 = X(2, 0) And Dp3(2, 2) = 1 Then map(2) = 2

        Else
            ' Q becomes minus the other eigenvalue, so FACT = 1/(lambda_i - lambda_j) and the
            ' column is (X - lambda_j I)/(lambda_i - lambda_j). Example: (3, 1, 0) gives (1, 0, 0)
            ' for lambda = 3.
            For IT = 0 To 1
                '		FIND EIGENVALUES OF PROJECTION MATRIX
                Q = EIGX(IT) - P
                Dim FACT = 1 / (EIGX(IT) + Q)
                EIGPRJ(0, IT) = FACT * (X(0, 0) + Q)
                EIGPRJ(1, IT) = FACT * (X(1, 0) + Q)
                EIGPRJ(2, IT) = FACT * X(5, 0)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Turns a principal-space tangent Dprin into Cartesian in-plane entries of Dcart, using
    ''' eigenprojections of the trial strain and the current stress.
    ''' </summary>
    Public Sub calculateStiffness(ByVal etrial, ByVal STRES, ByVal Dprin, ByVal Dcart)
        Dim REPEAT As Boolean
        Dim DP As New DenseVector(3)
        Dim EIGPRJ As New DenseMatrix(3, 2)
        Dim SINV As New DenseVector(3)
        calcPrincipalFortran(etrial, REPEAT, DP, EIGPRJ)

        ' The in-plane principal stresses are the projections contracted with the stress; xy
        ' counts twice because it is a tensor shear. The third entry is the zz stress.
        SINV(0) = STRES(0, 0) * EIGPRJ(0, 0) + STRES(1, 0) * EIGPRJ(1, 0) + 2 * STRES(5, 0) * EIGPRJ(2, 0)
        SINV(1) = STRES(0, 0) * EIGPRJ(0, 1) + STRES(1, 0) * EIGPRJ(1, 1) + 2 * STRES(5, 0) * EIGPRJ(2, 1)
        SINV(2) = STRES(2, 0)
        ' map sends each strain eigenvalue slot to its rank in Dprin (0 for largest, 2 for
        ' smallest). Example: DP = (3, 1, 2) gives map = (0, 2, 1).
        Dim map() As Integer = {-1, -1, -1}
        ' The sentinels bound the values the search can pick. With ties, the last maximum and the
        ' first minimum are taken, so jmax and jmin always differ.
        Dim Max As Double = -10000000
        Dim min As Double = 10000000
        Dim jmax, jmin As Integer
        For I = 0 To 2
            If DP(I) >= Max Then
                jmax = I
                Max = DP(I)
            End If
            If DP(I) < min Then
                jmin = I
                min = DP(I)
            End If
        Next
        map(jmax) = 0
        map(jmin) = 2
        For I = 0 To 2
            If I <> jmax And I <> jmin Then
                map(I) = 1
                Exit For
            End If
        Next
        DPrincipalToCartesian(Dcart, Dprin, map, EIGPRJ, DP, SINV, REPEAT)

    End Sub
    ''' <summary>
    ''' Symmetric eigen-decomposition of a Voigt stress. The code assigns column 0 to the smallest
    ''' value, relying on ascending eigenvalue order, and returns each projection as v v^T.
    ''' </summary>
    Public Sub CalcEigen(ByRef s, ByRef Dir1, ByRef Dir2, ByRef Dir3)


        Dim A As DenseMatrix = VoigtToNorm(s)
        Dim evd As MathNet.Numerics.LinearAlgebra.Factorization.Evd(Of Double) = A.Evd(Symmetricity.Symmetric)
        Dim eigenvals As MathNet.Numerics.LinearAlgebra.Complex.Vector = evd.EigenValues
        Dim eigenvecs As Matrix(Of Double) = evd.EigenVectors
        s3 = eigenvals.Real(0)
        s2 = eigenvals.Real(1)
        s1 = eigenvals.Real(2)
        Dim B1 As Vector(Of Double) = Vector(Of Double).Build.Dense({eigenvecs(0, 0), eigenvecs(1, 0), eigenvecs(2, 0)})
        Dim B2 As Vector(Of Double) = Vector(Of Double).Build.Dense({eigenvecs(0, 1), eigenvecs(1, 1), eigenvecs(2, 1)})
        Dim B3 As Vector(Of Double) = Vector(Of Double).Build.Dense({eigenvecs(0, 2), eigenvecs(1, 2), eigenvecs(2, 2)})
        Dir1 = B1.OuterProduct(B1)
        Dir2 = B2.OuterProduct(B2)
        Dir3 = B3.OuterProduct(B3)

    End Sub

    ''' <summary>
    ''' Despite its name, it packs a symmetric 3x3 tensor into Voigt order xx, yy, zz, yz, xz, xy,
    ''' rounding to 7 decimals to trim round-off in the spectral rebuild.
    ''' </summary>
    Public Function voigtToNormal(ByVal B)
        Dim A As New DenseMatrix(6, 1)
        A(0, 0) = Math.Round(B(0, 0), 7)
        A(1, 0) = Math.Round(B(1, 1), 7)
        A(2, 0) = Math.Round(B(2, 2), 7)
        A(3, 0) = Math.Round(B(1, 2), 7)
        A(4, 0) = Math.Round(B(0, 2), 7)
        A(5, 0) = Math.Round(B(0, 1), 7)
        voigtToNormal = A
    End Function

    ''' <summary>
    ''' Unpacks a Voigt 6x1 into a full symmetric 3x3 tensor.
    ''' </summary>
    Public Function VoigtToNorm(ByVal Voigt) As Object

        Dim A As New DenseMatrix(3, 3)
        A(0, 0) = Voigt(0, 0)
        A(1, 1) = Voigt(1, 0)
        A(2, 2) = Voigt(2, 0)
        A(1, 2) = Voigt(3, 0)
        A(2, 1) = Voigt(3, 0)
        A(0, 2) = Voigt(4, 0)
        A(2, 0) = Voigt(4, 0)
        A(0, 1) = Voigt(5, 0)
        A(1, 0) = Voigt(5, 0)
        VoigtToNorm = A
    End Function
    ''' <summary>
    ''' Stress from the committed elastic strain. Shear is doubled back to engineering form because
    ''' Cel's shear diagonal is G; for example, a tensor xy of 0.001 with G = 400 gives 0.8.
    ''' </summary>
    Public Overrides Function getStress()
        Dim ee2 = ee.Clone
        ee2(3, 0) = 2 * ee2(3, 0)
        ee2(4, 0) = 2 * ee2(4, 0)
        ee2(5, 0) = 2 * ee2(5, 0)
        getStress = Cel.Multiply(ee2)
    End Function


    ''' <summary>
    ''' Dcart is passed ByVal, but it is a matrix object, so these writes land in the caller's Dep.
    ''' </summary>
    Public Sub DPrincipalToCartesian(ByVal Dcart, ByVal Dprin, ByVal map, ByVal E, ByVal ep, ByVal sp, ByVal REPEAT)
        ' For repeated in-plane eigenvalues only the map(0) row of Dprin is used, in an isotropic
        ' combination of two ConstantValues tensors.
        If REPEAT Then
            For I = 0 To 2
                For J = 0 To 2
                    Dcart(I, J) = (Dprin(map(0), map(0)) - Dprin(map(0), map(1))) * _
                        (ConstantValues.FOID(I, J)) + Dprin(map(0), map(1)) * ConstantValues.SOPID(I) * _
                        ConstantValues.SOPID(J)
                Next
            Next
        Else
            ' The denominator cannot be zero here, because REPEAT is false only when the
            ' eigenvalues differ by at least 1e-5 relative.
            Dim FACT1 = (sp(0) - sp(1)) / (ep(0) - ep(1))
            For I = 0 To 2
                For J = 0 To 2
                    Dcart(I, J) = FACT1 * (ConstantValues.FOID(I, J) - E(I, 0) * E(J, 0) _
                        - E(I, 1) * E(J, 1)) + _
                        Dprin(map(0), map(0)) * E(I, 0) * E(J, 0) + _
                        Dprin(map(0), map(1)) * E(I, 0) * E(J, 1) + _
                        Dprin(map(1), map(0)) * E(I, 1) * E(J, 0) + _
                        Dprin(map(1), map(1)) * E(I, 1) * E(J, 1)
                Next
            Next
        End If
    End Sub

#Region "Tests"

    ''' <summary>
    ''' The copy is built from the parameters only, so it starts with zero elastic and total strain.
    ''' </summary>
    Public Function CopyMat()
        Return New MohrCoulombN(MATid, E, v, co, phi, psi)
    End Function

    ''' <summary>
    ''' Full double contraction of two Voigt tensors, so shear entries count twice. Example: A = B =
    ''' (0,0,0,0,0,1) gives 2.
    ''' </summary>
    Public Function InnerProduct(ByVal A, ByVal B)
        Dim C As New DenseMatrix(3, 3)
        Dim D As New DenseMatrix(3, 3)
        C(0, 0) = A(0, 0)
        C(1, 1) = A(1, 0)
        C(2, 2) = A(2, 0)
        C(1, 2) = A(3, 0)
        C(2, 1) = A(3, 0)
        C(0, 2) = A(4, 0)
        C(2, 0) = A(4, 0)
        C(0, 1) = A(5, 0)
        C(1, 0) = A(5, 0)
        D(0, 0) = B(0, 0)
        D(1, 1) = B(1, 0)
        D(2, 2) = B(2, 0)
        D(1, 2) = B(3, 0)
        D(2, 1) = B(3, 0)
        D(0, 2) = B(4, 0)
        D(2, 0) = B(4, 0)
        D(0, 1) = B(5, 0)
        D(1, 0) = B(5, 0)
        InnerProduct = (C.TransposeThisAndMultiply(D).Trace)
    End Function

    ''' <summary>
    ''' Absolute check against 1e-6; a message box interrupts the run when it fails.
    ''' </summary>
    Public Sub UnitTestYield(ByVal s1, ByVal s3)
        If Math.Abs(yieldingFunction(s1, s3)) > 0.000001 Then MsgBox("error in Yielding Function: " & Math.Abs(yieldingFunction(s1, s3)))
    End Sub

    Public Sub UnitTest(ByVal de, ByVal dl, ByVal sn_1)
    End Sub

#End Region

End Class
