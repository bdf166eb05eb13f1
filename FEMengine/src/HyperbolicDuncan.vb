' Computes stress and tangent stiffness for a nonlinear elastic hyperbolic soil law. Stiffness
' depends on the minor principal stress and on how close the deviatoric stress is to its failure
' value. A strain increment given to CalculationDepSn3D or CalculationDepSnPlaneStrain is split
' into equal substeps. Each substep takes a stiffness factor from ExplicitMidpointMethod and adds
' factor times CelNorm times the substep to the trial stress snTemp. Trial results stay in snTemp
' and etotTemp until update copies them into snc and etot, and methods pass principal stresses and
' factor through shared fields rather than return values.
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.[Double]
Public Class HyperbolicDuncan
    Inherits constitutiveLaw

    ''' <summary>
    ''' phi goes straight into Math.Sin, Math.Tan and Math.Cos, so it is read as radians; qa is
    ''' overwritten on every stiffness evaluation.
    ''' </summary>
    Dim Eoref, v, qa, phi, c, E50ref, sigmaref, initialPressure As Double


    ''' <summary>
    ''' Failure ratio: calcQa divides the failure deviator by it, so the hyperbola's asymptote sits
    ''' about 1.11 times above failure.
    ''' </summary>
    Dim Rf As Double = 0.9

    ''' <summary>
    ''' Committed total strain; etotTemp holds the trial value until update.
    ''' </summary>
    Public etot As New DenseMatrix(6, 1)
    Dim etotTemp As New DenseMatrix(6, 1)

    ''' <summary>
    ''' Committed stress in six components, normals at 0 to 2 and shears at 3 to 5; snTemp is the
    ''' trial stress and snMidpoint the midpoint predictor.
    ''' </summary>
    Dim snc As New DenseMatrix(6, 1)
    Dim snTemp As New DenseMatrix(6, 1)
    Dim snMidpoint As New DenseMatrix(6, 1)
    ''' <summary>
    ''' Isotropic elastic matrix divided by E/((1+v)(1-2v)), so multiplying by factor gives the full
    ''' tangent matrix.
    ''' </summary>
    Dim CelNorm As New DenseMatrix(6, 6)
    Dim Cel As New DenseMatrix(6, 6)

    ''' <summary>
    ''' sigma1 to sigma3 hold principal stresses sorted ascending, so sigma1 is the most compressive
    ''' when compression is negative.
    ''' </summary>
    Dim s1, s2, s3, sigma1, sigma2, sigma3 As Double
    Dim I1, I2, I3, f, Et, factor, qs, E50 As Double

    Public Function getetot()
        Return etot.Clone()
    End Function

    ''' <summary>
    ''' Sets only the normal components; any shear already in snc is kept.
    ''' </summary>
    Sub ApplyInitialConditions(pressure)
        snc(0, 0) = CDbl(pressure)
        snc(1, 0) = CDbl(pressure)
        snc(2, 0) = CDbl(pressure)
    End Sub

    Public Sub New(MATid, Eoref, sigmaref, v, phi, c, initialpressure)
        Me.MATid = MATid
        Me.Eoref = CDbl(Eoref)
        ' Halved so that 2*E50 in the Et formula gives back the initial modulus when qs is zero.
        E50ref = CDbl(Eoref / 2)
        Me.v = CDbl(v)
        Me.phi = CDbl(phi)
        Me.c = CDbl(c)
        Me.sigmaref = CDbl(sigmaref)
        Me.initialPressure = CDbl(initialpressure)
        snc(0, 0) = initialpressure
        snc(1, 0) = initialpressure
        snc(2, 0) = initialpressure

        CelNorm(0, 0) = 1 - v
        CelNorm(0, 1) = v
        CelNorm(0, 2) = v
        CelNorm(1, 0) = v
        CelNorm(1, 1) = 1 - v
        CelNorm(1, 2) = v
        CelNorm(2, 0) = v
        CelNorm(2, 1) = v
        CelNorm(2, 2) = 1 - v
        ' (1-2v)/2 on the shear diagonal matches shear entries of the strain vector being
        ' engineering shear strains.
        CelNorm(3, 3) = 1 / 2 - v
        CelNorm(4, 4) = 1 / 2 - v
        CelNorm(5, 5) = 1 / 2 - v
    End Sub

    ''' <summary>
    ''' Always starts from the committed snc, so repeated calls before update recompute from the
    ''' same state.
    ''' </summary>
    Public Overrides Sub CalculationDepSn3D(ByRef dePS As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)
        snTemp = CType(snc.Clone, DenseMatrix)
        Dim delta As New DenseMatrix(6, 1)
        delta(0, 0) = dePS(0, 0)
        delta(1, 0) = dePS(1, 0)
        delta(2, 0) = dePS(2, 0)
        ' The shear components are taken as given, and etotTemp accumulates these values.
        delta(3, 0) = dePS(3, 0)
        delta(4, 0) = dePS(4, 0)
        delta(5, 0) = dePS(5, 0)

        ' etotTemp is only promoted to etot by update.
        etotTemp = CType(etot.Add(delta), DenseMatrix)
        'calc stress
        Dim m As Integer = 20
        ' With 20 substeps a strain increment of 0.002 is applied as 0.0001 per step, each using
        ' the midpoint factor.
        For i = 1 To m
            ExplicitMidpointMethod(delta / m)
            snTemp = CType(snTemp + CelNorm.Multiply(factor).Multiply(delta / m), DenseMatrix)
        Next

        Sn(0, 0) = snTemp(0, 0)
        Sn(1, 0) = snTemp(1, 0)
        Sn(2, 0) = snTemp(2, 0)
        Sn(3, 0) = snTemp(3, 0)
        Sn(4, 0) = snTemp(4, 0)
        Sn(5, 0) = snTemp(5, 0)

        ' Recomputes factor at the end stress so Dep is the tangent at the new state rather than
        ' the last substep's.
        ExplicitEulerMethod()

        Cel = CType(CelNorm.Multiply(factor), DenseMatrix)
        ' The invariant fields I1 and I2 serve as loop counters here; this is harmless only
        ' because the next principal stress call recomputes them.
        For I1 = 0 To 5
            For I2 = 0 To 5
                Dep(I1, I2) = Cel(I1, I2)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Call only after accepting a step; without it the next calculation starts again from the old
    ''' snc.
    ''' </summary>
    Public Overrides Sub update()
        snc = CType(snTemp.Clone, DenseMatrix)
        etot = CType(etotTemp.Clone, DenseMatrix)
    End Sub

    ''' <summary>
    ''' Works on a three-component vector (xx, yy, xy); the out-of-plane strain stays zero, yet
    ''' snTemp(2) still grows through the v coupling in CelNorm and feeds the invariants.
    ''' </summary>
    Public Overrides Sub CalculationDepSnPlaneStrain(ByRef dePS As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)
        snTemp = CType(snc.Clone, DenseMatrix)
        Dim delta As New DenseMatrix(6, 1)
        delta(0, 0) = dePS(0, 0)
        delta(1, 0) = dePS(1, 0)
        ' The plane shear strain goes to slot 5, the xy shear position in the six-component
        ' layout.
        delta(5, 0) = dePS(2, 0)

        'calc stress
        Dim m As Integer = 10
        For i = 1 To m
            If i = 4 Then
                Dim p As Integer = 3
            End If
            ExplicitMidpointMethod(delta / m)
            snTemp = CType(snTemp + CelNorm.Multiply(factor).Multiply(delta / m), DenseMatrix)
            If Double.IsNaN(snTemp(0, 0)) Then
                Dim p As Integer = 3
            End If
        Next

        Sn(0, 0) = snTemp(0, 0)
        Sn(1, 0) = snTemp(1, 0)
        ' Only in-plane stresses are returned; the out-of-plane normal stress stays internal.
        Sn(2, 0) = snTemp(5, 0)
        ExplicitEulerMethod()

        Cel = CType(CelNorm.Multiply(factor), DenseMatrix)
        Dep(0, 0) = Cel(0, 0)
        Dep(0, 1) = Cel(0, 1)
        Dep(1, 0) = Cel(1, 0)
        Dep(1, 1) = Cel(1, 1)
        ' Dep(2,2) takes the xy shear stiffness; other entries of Dep are left untouched.
        Dep(2, 2) = Cel(5, 5)
    End Sub

    ''' <summary>
    ''' Sets factor from the current snTemp alone, with no substep.
    ''' </summary>
    Sub ExplicitEulerMethod()
        calcPrincipalStresses()
        qs = Math.Abs(sigma1 - sigma3)
        E50 = calcE50(sigma3)
        qa = calcQa(sigma3)
        ' The clamp keeps qs/qa at most 1/1.01, so Et never falls below about 0.0002 times 2*E50
        ' and the tangent never becomes singular.
        qa = Math.Max(1.01 * qs, qa)
        If qs > qa Then
            MsgBox("qa:" & qa & " qs:" & qs)
        End If
        ' Hyperbolic tangent modulus: at qs=0 it is 2*E50; at qs=qa/2 it is a quarter of that.
        Et = (1 - qs / qa) ^ 2 * E50 * 2
        factor = Et / (1 - 2 * v) / (1 + v)
    End Sub

    ''' <summary>
    ''' Second-order midpoint step: factor at the start predicts stress after half of dej, then
    ''' factor is recomputed at that midpoint for the caller's full substep.
    ''' </summary>
    Sub ExplicitMidpointMethod(dej)
        calcPrincipalStresses()
        qs = Math.Abs(sigma1 - sigma3)
        E50 = calcE50(sigma3)
        qa = calcQa(sigma3)
        qa = Math.Max(1.01 * qs, qa)
        If qs > qa Then
            MsgBox("qa:" & qa & " qs:" & qs)
        End If
        Et = (1 - qs / qa) ^ 2 * E50 * 2
        factor = Et / (1 - 2 * v) / (1 + v)
        snMidpoint = snTemp + CelNorm.Multiply(factor).Multiply(dej / 2)
        calcPrincipalStressesMid()
        qs = Math.Abs(sigma1 - sigma3)
        E50 = calcE50(sigma3)
        qa = calcQa(sigma3)
        qa = Math.Max(1.01 * qs, qa)
        If qs > qa Then
            MsgBox("qa:" & qa & " qs:" & qs)
        End If
        Et = (1 - qs / qa) ^ 2 * E50 * 2
        factor = Et / (1 - 2 * v) / (1 + v)
    End Sub

    ''' <summary>
    ''' Same as calcPrincipalStresses but reads snMidpoint and treats a near-zero spread (below
    ''' 0.0001) as hydrostatic.
    ''' </summary>
    Sub calcPrincipalStressesMid()
        ' Rounds the stored normal stresses in place, so tiny differences vanish and the
        ' equal-stress test can match.
        snMidpoint(0, 0) = Math.Round(snMidpoint(0, 0), 5)
        snMidpoint(1, 0) = Math.Round(snMidpoint(1, 0), 5)
        snMidpoint(2, 0) = Math.Round(snMidpoint(2, 0), 5)


        I1 = snMidpoint(0, 0) + snMidpoint(1, 0) + snMidpoint(2, 0)
        I2 = snMidpoint(0, 0) * snMidpoint(1, 0) + snMidpoint(1, 0) * snMidpoint(2, 0) + snMidpoint(2, 0) * snMidpoint(0, 0) - snMidpoint(3, 0) ^ 2 - snMidpoint(4, 0) ^ 2 - snMidpoint(5, 0) ^ 2
        I3 = snMidpoint(0, 0) * snMidpoint(1, 0) * snMidpoint(2, 0) + 2 * snMidpoint(3, 0) * snMidpoint(4, 0) * snMidpoint(5, 0) - snMidpoint(0, 0) * snMidpoint(3, 0) ^ 2 - snMidpoint(1, 0) * snMidpoint(4, 0) ^ 2 - snMidpoint(2, 0) * snMidpoint(5, 0) ^ 2


        If Double.IsNaN(I1) Or Double.IsNaN(I2) Or Double.IsNaN(I1) Then
            Dim p = 3

        End If

        ' Discriminant of the characteristic cubic; near zero means two roots coincide and the
        ' trigonometric formula becomes unstable.
        Dim d = 18 * I1 * I2 * I3 - 4 * I1 ^ 3 * I3 + I1 ^ 2 * I2 ^ 2 - 4 * I2 ^ 3 - 27 * I3 ^ 2
        If snMidpoint(0, 0) = snMidpoint(1, 0) And snMidpoint(1, 0) = snMidpoint(2, 0) And snMidpoint(3, 0) = 0 And snMidpoint(4, 0) = 0 And snMidpoint(5, 0) = 0 Then
            s1 = I1 / 3
            s2 = I1 / 3
            s3 = I1 / 3
        ElseIf d < 0.0001 Then
            ' delta equals (a-b)^2 for roots a,a,b.
            Dim delta = I1 ^ 2 - 3 * I2
            If delta < 0.0001 Then
                s1 = I1 / 3
                s2 = I1 / 3
                s3 = I1 / 3
            Else
                ' Double-root formula; for roots -100,-100,-200 it gives I1=-400, I2=50000,
                ' I3=-2e6, delta=10000, so s1=s2=-100 and s3=-200.
                s1 = (-9 * I3 + I1 * I2) / 2 / delta
                s2 = (-9 * I3 + I1 * I2) / 2 / delta
                s3 = (-4 * I1 * I2 + 9 * I3 + I1 ^ 3) / delta
            End If
        Else
            ' Trigonometric cubic solution; the acos argument is clamped to [-1,1] so rounding
            ' cannot produce NaN.
            f = 1 / 3 * Math.Acos(Math.Max(-1, Math.Min(1, (2 * I1 ^ 3 - 9 * I1 * I2 + 27 * I3) / (2 * (I1 ^ 2 - 3 * I2) ^ (1.5)))))
            s1 = I1 / 3 + 2 / 3 * Math.Sqrt(I1 ^ 2 - 3 * I2) * Math.Cos(f)
            s2 = I1 / 3 + 2 / 3 * Math.Sqrt(I1 ^ 2 - 3 * I2) * Math.Cos(f - (2 * Math.PI) / 3)
            s3 = I1 / 3 + 2 / 3 * Math.Sqrt(I1 ^ 2 - 3 * I2) * Math.Cos(f - (4 * Math.PI) / 3)
        End If
        sigma1 = s1
        sigma2 = s2
        sigma3 = s3
        'sort
        Dim sigmatemp As Double
        ' Three compare-and-swap steps leave sigma1 <= sigma2 <= sigma3.
        If sigma1 > sigma2 Then
            sigmatemp = sigma2
            sigma2 = sigma1
            sigma1 = sigmatemp
        End If
        If sigma2 > sigma3 Then
            sigmatemp = sigma3
            sigma3 = sigma2
            sigma2 = sigmatemp

            If sigma1 > sigma2 Then
                sigmatemp = sigma2
                sigma2 = sigma1
                sigma1 = sigmatemp
            End If
        End If
    End Sub


    ''' <summary>
    ''' Principal stresses of snTemp from invariants I1, I2, I3 of the symmetric stress tensor, with
    ''' shears in slots 3 to 5.
    ''' </summary>
    Sub calcPrincipalStresses()
        snTemp(0, 0) = Math.Round(snTemp(0, 0), 5)
        snTemp(1, 0) = Math.Round(snTemp(1, 0), 5)
        snTemp(2, 0) = Math.Round(snTemp(2, 0), 5)


        I1 = snTemp(0, 0) + snTemp(1, 0) + snTemp(2, 0)
        I2 = snTemp(0, 0) * snTemp(1, 0) + snTemp(1, 0) * snTemp(2, 0) + snTemp(2, 0) * snTemp(0, 0) - snTemp(3, 0) ^ 2 - snTemp(4, 0) ^ 2 - snTemp(5, 0) ^ 2
        I3 = snTemp(0, 0) * snTemp(1, 0) * snTemp(2, 0) + 2 * snTemp(3, 0) * snTemp(4, 0) * snTemp(5, 0) - snTemp(0, 0) * snTemp(3, 0) ^ 2 - snTemp(1, 0) * snTemp(4, 0) ^ 2 - snTemp(2, 0) * snTemp(5, 0) ^ 2


        If Double.IsNaN(I1) Or Double.IsNaN(I2) Or Double.IsNaN(I1) Then
            Dim p = 3

        End If

        Dim d = 18 * I1 * I2 * I3 - 4 * I1 ^ 3 * I3 + I1 ^ 2 * I2 ^ 2 - 4 * I2 ^ 3 - 27 * I3 ^ 2
        If snTemp(0, 0) = snTemp(1, 0) And snTemp(1, 0) = snTemp(2, 0) And snTemp(3, 0) = 0 And snTemp(4, 0) = 0 And snTemp(5, 0) = 0 Then
            s1 = I1 / 3
            s2 = I1 / 3
            s3 = I1 / 3
        ElseIf d < 0.0001 Then
            Dim delta = I1 ^ 2 - 3 * I2
            If delta = 0 Then
                s1 = I1 / 3
                s2 = I1 / 3
                s3 = I1 / 3
            Else
                s1 = (-9 * I3 + I1 * I2) / 2 / delta
                s2 = (-9 * I3 + I1 * I2) / 2 / delta
                s3 = (-4 * I1 * I2 + 9 * I3 + I1 ^ 3) / delta
            End If
        Else
            f = 1 / 3 * Math.Acos(Math.Max(-1, Math.Min(1, (2 * I1 ^ 3 - 9 * I1 * I2 + 27 * I3) / (2 * (I1 ^ 2 - 3 * I2) ^ (1.5)))))
            s1 = I1 / 3 + 2 / 3 * Math.Sqrt(I1 ^ 2 - 3 * I2) * Math.Cos(f)
            s2 = I1 / 3 + 2 / 3 * Math.Sqrt(I1 ^ 2 - 3 * I2) * Math.Cos(f - (2 * Math.PI) / 3)
            s3 = I1 / 3 + 2 / 3 * Math.Sqrt(I1 ^ 2 - 3 * I2) * Math.Cos(f - (4 * Math.PI) / 3)
        End If
        sigma1 = s1
        sigma2 = s2
        sigma3 = s3
        'sort
        Dim sigmatemp As Double
        If sigma1 > sigma2 Then
            sigmatemp = sigma2
            sigma2 = sigma1
            sigma1 = sigmatemp
        End If
        If sigma2 > sigma3 Then
            sigmatemp = sigma3
            sigma3 = sigma2
            sigma2 = sigmatemp

            If sigma1 > sigma2 Then
                sigmatemp = sigma2
                sigma2 = sigma1
                sigma1 = sigmatemp
            End If
        End If
    End Sub
    ''' <summary>
    ''' E50 grows linearly with confinement -sigma3 plus c/tan(phi); when sigma3 equals sigmaref it
    ''' returns E50ref exactly.
    ''' </summary>
    Function calcE50(sigma3)
        'constant phi
        Return (E50ref * (-sigma3 + 0.001 + c / Math.Tan(phi))) / (-sigmaref + 0.001 + c / Math.Tan(phi))
    End Function

    'qa is ultimate deviatoric stress at which shear stress reaches its max value
    Function calcQa(s3in)
        ' With phi=0.5236 (sin 0.5), c=0 and s3in=-100 this gives about 200/0.9, roughly 222.2;
        ' the 0.001 keeps qa above zero when confinement and cohesion are zero.
        Return (2 * ((-s3in + 0.001) * Math.Sin(phi) + c * Math.Cos(phi))) / (1 - Math.Sin(phi)) / Rf
    End Function

    ''' <summary>
    ''' Returns the committed matrix itself, unlike getetot which returns a copy.
    ''' </summary>
    Public Overrides Function getStress()
        Return snc
    End Function

    Public Function CopyMat()
        ' The copy gets the same parameters but starts from the initial pressure with zero total
        ' strain, not from this instance's current state.
        Return New HyperbolicDuncan(MATid, Eoref, sigmaref, v, phi, c, initialPressure)
    End Function



End Class
