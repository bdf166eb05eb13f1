' Implements von Mises (J2) plasticity with linear isotropic hardening at one material point,
' giving stress and a consistent tangent for either a full 3D strain increment or a plane strain
' increment. Each Calculation call starts from the committed history (elastic strain, total strain
' and accumulated plastic strain). It forms a trial elastic state and then either accepts it or
' applies a radial return, writing the new history only to the Temp fields. update then copies
' Temp into the committed history, so an increment can be evaluated many times during equilibrium
' iterations and must be committed once it converges. Strains are stored as tensor components in
' the order xx, yy, zz, yz, xz, xy, while callers pass engineering shear strains.
Imports MathNet.Numerics.LinearAlgebra.Double
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet 'you must check and verify that external tool is added (project->Add References)
Imports System.Math

Public Class VonMises
    Inherits constitutiveLaw

    Dim ModelType As String = "VonMises"
    Dim E As Double
    Dim v As Double
    Dim G As Double

    ''' <summary>
    ''' Syo and Ho feed YieldingStress as the initial yield stress and hardening slope; K turns
    ''' volumetric strain into pressure.
    ''' </summary>
    Dim Syo As Double
    Dim Ho As Double
    Dim K As Double

    'http://www.math.uiuc.edu/documenta/vol-ismp/32_simo-juan.pdf

    'http://www.colorado.edu/engineering/CAS/courses.d/IFEM.d/IFEM.Ch20.d/IFEM.Ch20.pdf

    'http://www.colorado.edu/engineering/CAS/courses.d/IFEM.d/IFEM.Ch23.d/IFEM.Ch23.pdf

    'http://www.continuummechanics.org/vonmisesyieldcriterion.html

    Dim tol As Double = 0.000001
    'historic values 
    Dim ee As New DenseMatrix(6, 1) 'elastic strain 
    Dim etot As New DenseMatrix(6, 1)
    ''' <summary>
    ''' Sum of deltalamda over committed plastic steps, i.e. the equivalent plastic strain that
    ''' drives hardening.
    ''' </summary>
    Dim etotalplastic As Double
    'temp historic values
    Dim eeTemp As New DenseMatrix(6, 1)
    ''' <summary>
    ''' Written by every Calculation call; copied to the committed fields only by update.
    ''' </summary>
    Dim etotTemp As New DenseMatrix(6, 1)
    Dim etotalplasticTemp As Double

    Dim Cel As New DenseMatrix(6, 6)

    ''' <summary>
    ''' Returns a copy, so callers cannot alter the committed total strain.
    ''' </summary>
    Public Function getetot()
        Return etot.Clone
    End Function

    ''' <summary>
    ''' Example with E=200, v=0.25: G=80, K=133.33, myE=320, Cel(0,0)=240, Cel(0,1)=80. v must stay
    ''' below 0.5, since at 0.5 both K and myE divide by zero.
    ''' </summary>
    Public Sub New(MATid, E, v, Syo, H)
        'Set propertied to material
        Me.MATid = MATid
        Me.E = E
        Me.v = v
        G = E / 2 / (1 + v)
        K = E / 3 / (1 - 2 * v)


        Dim myE As Double = E / (1 - 2 * v) / (1 + v)

        'note reverse order of components
        Cel(0, 0) = (1 - v) * myE
        Cel(0, 1) = (v) * myE
        Cel(0, 2) = (v) * myE

        Cel(1, 0) = (v) * myE
        Cel(1, 1) = (1 - v) * myE
        Cel(1, 2) = (v) * myE

        Cel(2, 0) = (v) * myE
        Cel(2, 1) = (v) * myE
        Cel(2, 2) = (1 - v) * myE

        ' (0.5 - v)*myE reduces to G, so the shear rows give stress from engineering shear strain;
        ' with the example values this is 80.
        Cel(3, 3) = (0.5 - v) * myE
        Cel(4, 4) = (0.5 - v) * myE
        Cel(5, 5) = (0.5 - v) * myE

        Me.Syo = Syo
        Me.Ho = H
    End Sub

    ''' <summary>
    ''' dePS is the 6x1 engineering strain increment; Sn (6x1) and Dep (6x6) are caller-supplied and
    ''' filled in place.
    ''' </summary>
    Public Overrides Sub CalculationDepSn3D(ByRef dePS As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Dep As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Sn As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)

        'note assign in reversed order and put "2 eps xy"
        Dim dStrain As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
        dStrain(0, 0) = dePS(0, 0)
        dStrain(1, 0) = dePS(1, 0)
        dStrain(2, 0) = dePS(2, 0)
        ' Halving turns engineering shear into tensor shear, so the increment can be added to ee.
        dStrain(3, 0) = dePS(3, 0) / 2
        dStrain(4, 0) = dePS(4, 0) / 2
        dStrain(5, 0) = dePS(5, 0) / 2

        'trial stress
        Dim strialRAW As Matrix(Of Double) = dStrain.Add(ee)
        ' ptr is the volumetric part of the trial elastic strain; removing ptr/3 from the normals
        ' leaves the deviator, which times 2G is the trial deviatoric stress.
        Dim ptr = (strialRAW(0, 0) + strialRAW(1, 0) + strialRAW(2, 0))
        ' Multiply(1) works on a copy, so strialRAW keeps the full trial strain.
        Dim strial As Matrix(Of Double) = strialRAW.Multiply(1)
        strial(0, 0) -= ptr / 3
        strial(1, 0) -= ptr / 3
        strial(2, 0) -= ptr / 3
        strial = strial.Multiply(2 * G)
        ' Pressure is added back only to the normal components when Sn is assembled.
        Dim pstrial As Double = K * ptr


        ' Equivalent stress sqrt(3/2)*|s|. For uniaxial σ the deviator is (2σ/3, -σ/3, -σ/3), |s|²
        ' = 2σ²/3, so seq = σ.
        Dim seq As Double = Sqrt(InnerProduct(strial, strial)) * Sqrt(3 / 2)


        'check for plastic state
        Dim ftrial As Double = seq - YieldingStress(etotalplastic, Syo, Ho)
        Dim deltalamda As Double

        'if elastic state
        If ftrial <= 0 Then
            'stress is   
            Sn(0, 0) = strial(0, 0) + pstrial
            Sn(1, 0) = strial(1, 0) + pstrial
            Sn(2, 0) = strial(2, 0) + pstrial
            ' strial(3..5) = 2G*eps = G*gamma, already the shear stress.
            Sn(3, 0) = strial(3, 0)
            Sn(4, 0) = strial(4, 0)
            Sn(5, 0) = strial(5, 0)
            'update temp elastic strain
            etotTemp = etot.Add(dStrain)
            eeTemp = ee.Add(dStrain)
            etotalplasticTemp = etotalplastic
            IsYielded = False
        Else
            IsYielded = True
            ' Radial return. With G=80, Ho=20, seq=300 and yield 250: deltalamda = 50/260 ≈
            ' 0.1923, the scale factor is ≈ 0.846, and the returned seq ≈ 253.85 equals 250 +
            ' 20*0.1923, the hardened yield stress.
            deltalamda = (seq - YieldingStress(etotalplastic, Syo, Ho)) / (3 * G + Ho)
            'obtain stress
            Dim sg As Matrix(Of Double) = strial.Multiply(1 - deltalamda * 3 * G / seq)
            Dim s = sg.Clone
            s(0, 0) = s(0, 0) + pstrial
            s(1, 0) = s(1, 0) + pstrial
            s(2, 0) = s(2, 0) + pstrial
            Sn(0, 0) = s(0, 0)
            Sn(1, 0) = s(1, 0)
            Sn(2, 0) = s(2, 0)
            Sn(3, 0) = s(3, 0)
            Sn(4, 0) = s(4, 0)
            Sn(5, 0) = s(5, 0)
            'update elastic strain
            eeTemp = sg.Multiply(1 / (2 * G))
            eeTemp(0, 0) += ptr / 3
            eeTemp(1, 0) += ptr / 3
            eeTemp(2, 0) += ptr / 3
            'real petot
            'update temp elastic strain
            etotTemp = etot.Add(dStrain)
            'plastic strain
            etotalplasticTemp = etotalplastic + deltalamda
        End If

        ' The same trial test picks the tangent, so Dep matches the branch that set Sn.
        If ftrial <= 0 Then
            'fill Dep DEPARTING from ELASTIC
            For i = 0 To 5
                For j = 0 To 5
                    Dep(i, j) = Cel(i, j)
                Next
            Next
        Else
            'departing
            Dim Ntrial As DenseMatrix = DirectCast(strial.Multiply(1 / Sqrt(InnerProduct(strial, strial))), DenseMatrix)
            Dim NxN As Matrix(Of Double) = Ntrial.TransposeAndMultiply(Ntrial)

            ' Consistent tangent. At the onset of yield (deltalamda=0) it reduces to Cel -
            ' 6G²/(3G+Ho)·NxN; with G=80 and Ho=20 that coefficient is about 147.7.
            Dim MyDep = Cel.Subtract(Id.Multiply(deltalamda * 6 * (G ^ 2) / seq)).Add(NxN.Multiply(6 * (G ^ 2) * (deltalamda / seq - 1 / (3 * G + Ho))))
            'fill Dep
            For i = 0 To 5
                For j = 0 To 5
                    Dep(i, j) = MyDep(i, j)
                Next
            Next


        End If

    End Sub


    ''' <summary>
    ''' dePS holds xx, yy and engineering xy. The zz, yz and xz increments stay zero, as plane
    ''' strain requires.
    ''' </summary>
    Public Overrides Sub CalculationDepSnPlaneStrain(ByRef dePS As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Dep As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Sn As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)

        'note assign in reversed oprder and put "2 eps xy"
        Dim dStrain As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
        dStrain(0, 0) = dePS(0, 0)
        dStrain(1, 0) = dePS(1, 0)
        ' The in-plane shear goes to Voigt slot 5 (xy).
        dStrain(5, 0) = dePS(2, 0) / 2


        Dim strialRAW As Matrix(Of Double) = dStrain.Add(ee)
        Dim ptr = (strialRAW(0, 0) + strialRAW(1, 0) + strialRAW(2, 0))
        Dim strial As Matrix(Of Double) = strialRAW.Multiply(1)
        strial(0, 0) -= ptr / 3
        strial(1, 0) -= ptr / 3
        strial(2, 0) -= ptr / 3
        strial = strial.Multiply(2 * G)
        Dim pstrial As Double = K * ptr

        Dim seq As Double = Sqrt(InnerProduct(strial, strial)) * Sqrt(3 / 2)
        Dim ftrial As Double = seq - YieldingStress(etotalplastic, Syo, Ho) 'check for plastic state
        Dim deltalamda As Double

        'check for plasticity 
        If ((ftrial / YieldingStress(etotalplastic, Syo, Ho)) > tol) = False Then

            Sn(0, 0) = strial(0, 0) + pstrial
            Sn(1, 0) = strial(1, 0) + pstrial
            ' Sn has three components (xx, yy, xy); the zz stress computed from strial is not
            ' included.
            Sn(2, 0) = strial(5, 0)
            'update temp elastic strain
            etotTemp = etot.Add(dStrain)
            eeTemp = ee.Add(dStrain)
            etotalplasticTemp = etotalplastic
            IsYielded = False
            
        Else
            IsYielded = True
            deltalamda = (seq - YieldingStress(etotalplastic, Syo, Ho)) / (3 * G + Ho)
            'obtain stress
            Dim sg As Matrix(Of Double) = strial.Multiply(1 - deltalamda * 3 * G / seq)
            Dim s = sg.Clone
            s(0, 0) = s(0, 0) + pstrial
            s(1, 0) = s(1, 0) + pstrial
            s(2, 0) = s(2, 0) + pstrial
            Sn(0, 0) = s(0, 0)
            Sn(1, 0) = s(1, 0)
            Sn(2, 0) = s(5, 0)
            'update elastic strain
            eeTemp = sg.Multiply(1 / (2 * G))
            eeTemp(0, 0) += ptr / 3
            eeTemp(1, 0) += ptr / 3
            eeTemp(2, 0) += ptr / 3
            'real petot
            'update temp elastic strain
            etotTemp = etot.Add(dStrain)
            etotalplasticTemp = etotalplastic + deltalamda
        End If

        If ((ftrial / YieldingStress(etotalplastic, Syo, Ho)) > tol) = False Then
            'fill Dep DEPARTING from ELASTIC
            Dep(0, 0) = Cel(0, 0)
            Dep(0, 1) = Cel(0, 1)

            Dep(1, 0) = Cel(1, 0)
            Dep(1, 1) = Cel(1, 1)

            Dep(2, 2) = Cel(5, 5)
        Else
            'departing
            Dim Ntrial As DenseMatrix = DirectCast(strial.Multiply(1 / Sqrt(InnerProduct(strial, strial))), DenseMatrix)
            Dim NxN = Ntrial.TransposeAndMultiply(Ntrial)

            Dim MyDep = Cel.Subtract(Id.Multiply(deltalamda * 6 * (G ^ 2) / seq)).Add(NxN.Multiply(6 * (G ^ 2) * (deltalamda / seq - 1 / (3 * G + Ho))))
            'fill Dep
            Dep(0, 0) = MyDep(0, 0)
            Dep(0, 1) = MyDep(0, 1)

            Dep(1, 0) = MyDep(1, 0)
            Dep(1, 1) = MyDep(1, 1)

            ' NxN couples normal and shear components, so the cross terms with slot 5 are copied
            ' in the plastic case.
            Dep(0, 2) = MyDep(0, 5)
            Dep(2, 0) = MyDep(5, 0)
            Dep(2, 1) = MyDep(5, 1)
            Dep(1, 2) = MyDep(1, 5)
            Dep(2, 2) = MyDep(5, 5)

        End If

    End Sub

    ''' <summary>
    ''' Commits the Temp state of the last Calculation call; until then, repeated calls restart from
    ''' the same history.
    ''' </summary>
    Public Overrides Sub update()
        ee = eeTemp.Clone
        etot = etotTemp.Clone
        etotalplastic = etotalplasticTemp
    End Sub

    ''' <summary>
    ''' Builds the symmetric 3x3 tensor from the Voigt vector and returns the square root of the
    ''' trace of multiplyMatrix(myM, myM).
    ''' </summary>
    Function l2normTensor(ByRef Svg)
        Dim myM(2, 2) As Double
        myM(0, 0) = Svg(0, 0)
        myM(0, 1) = Svg(5, 0)
        myM(1, 0) = Svg(5, 0)
        myM(1, 1) = Svg(1, 0)
        myM(1, 2) = Svg(3, 0)
        myM(2, 1) = Svg(3, 0)
        myM(2, 2) = Svg(2, 0)
        myM(0, 2) = Svg(4, 0)
        myM(2, 0) = Svg(4, 0)
      
        Dim SvgD(,) As Double = multiplyMatrix(myM, myM)
        Return Math.Sqrt(SvgD(0,0)+SvgD(1,1)+SvgD(2,2))
    End Function


    ''' <summary>
    ''' Returns the yield function value (positive beyond yield) for the yield stress passed in sy,
    ''' not the hardened one.
    ''' </summary>
    Public Function yieldingcriterion(ByRef s, ByRef sy)

        ' This is J2 from the Voigt stress. For uniaxial s=(σ,0,0,0,0,0), J2=σ²/3, so the
        ' result is σ - sy.
        Dim J2 As Double = 1 / 6 * ((s(0, 0) - s(1, 0)) ^ 2 + (s(1, 0) - s(2, 0)) ^ 2 + (s(2, 0) - s(0, 0)) ^ 2) + s(3, 0) ^ 2 + s(4, 0) ^ 2 + s(5, 0) ^ 2
        Return Math.Sqrt(3 * J2) - sy
    End Function

    ''' <summary>
    ''' Linear hardening. For example, Syo=250, Ho=20 and etotalplastic=0.1 give 252.
    ''' </summary>
    Public Function YieldingStress(ByRef etotalplastic, ByRef Syo, ByRef Ho)
        Return Syo + Ho * etotalplastic
    End Function

    ''' <summary>
    ''' Makes a new instance with the same constants, material id 1 and a zero history.
    ''' </summary>
    Public Function CopyMat()
        Return New VonMises(1, E, v, Syo, Ho)
    End Function

    ''' <summary>
    ''' Uses the committed ee, not the Temp state. Shears are doubled back to engineering strain
    ''' because Cel's shear diagonal is G; for example, ee(5)=0.001 gives 80*0.002=0.16.
    ''' </summary>
    Public Overrides Function getStress()
        Dim edef As Matrix(Of Double) = ee.Clone
        edef(3, 0) = 2 * edef(3, 0)
        edef(4, 0) = 2 * edef(4, 0)
        edef(5, 0) = 2 * edef(5, 0)
        Return Cel.Multiply(edef)
    End Function

    ''' <summary>
    ''' Double contraction trace(AᵀB) of the full symmetric tensors, so each shear counts twice. For
    ''' example, A=B=(0,0,0,0,0,1) gives 2.
    ''' </summary>
    Public Function InnerProduct(ByVal A, ByVal B)
        Dim mA As New DenseMatrix(3, 3), mB As New DenseMatrix(3, 3)
        'This function computes the inner product of the first order tensors 
        'A and B
        mA(0, 0) = A(0, 0)
        mA(1, 1) = A(1, 0)
        mA(2, 2) = A(2, 0)
        mA(1, 2) = A(3, 0)
        mA(2, 1) = A(3, 0)
        mA(0, 2) = A(4, 0)
        mA(2, 0) = A(4, 0)
        mA(0, 1) = A(5, 0)
        mA(1, 0) = A(5, 0)

        mB(0, 0) = B(0, 0)
        mB(1, 1) = B(1, 0)
        mB(2, 2) = B(2, 0)
        mB(1, 2) = B(3, 0)
        mB(2, 1) = B(3, 0)
        mB(0, 2) = B(4, 0)
        mB(2, 0) = B(4, 0)
        mB(0, 1) = B(5, 0)
        mB(1, 0) = B(5, 0)

        Return mA.TransposeThisAndMultiply(mB).Trace
    End Function

    ''' <summary>
    ''' MM(p,q)=A(p)*B(q), with the shear columns scaled so that MM times a tensor-shear vector
    ''' gives A times the double contraction of B with it.
    ''' </summary>
    Public Function tensorProduct(ByVal A, ByVal B)
        Dim MM As New DenseMatrix(6, 6)
        For p = 0 To 5
            For q = 0 To 2
                MM(p, q) = A(p, 0) * B(q, 0)
            Next
            'the factor two parts from fact that we use eps_xy and not gamma_xy (eps_xy is the half ingeneering shear strain)
            For q = 3 To 5
                MM(p, q) = A(p, 0) * B(q, 0) * 2
            Next
        Next
        Return MM
    End Function

End Class
