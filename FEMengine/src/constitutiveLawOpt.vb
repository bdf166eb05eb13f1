' Three constitutive laws share the constitutiveLawOpt interface: a linear elastic law, a
' user-defined law driven by external parameter arrays, and a friction-cone plasticity law with an
' apex return. Each keeps committed state (etot, stot or sDevtot/Ptot) and trial copies with a
' Temp suffix. The Calculation…Sn methods read committed state and write only the trial copies,
' and update() then copies trial into committed once the increment is accepted. Plane-strain
' vectors use the order xx, yy, xy, zz, while 3D vectors use xx, yy, zz, xy, then the two
' remaining shears. Shear strains arrive as engineering values and are halved into tensor
' components.
Option Strict Off
Option Explicit On


Imports MathNet.Numerics.LinearAlgebra
Imports System.Math
Imports MathNet.Numerics.LinearAlgebra.Double
Public Class elasticOpt
    Inherits constitutiveLawOpt
    ''' <summary>
    ''' Per-instance text tag; it hides nothing in the base because it is declared as a new public
    ''' field here.
    ''' </summary>
    Public ModelType As String = "Elastic"
    ''' <summary>
    ''' G and K are derived once in the constructor. For example, E=200 and v=0.25 give G=80 and
    ''' K≈133.33.
    ''' </summary>
    Dim v, E, G, K As Double
    ''' <summary>
    ''' Committed 3D total strain (tensor shears) and stress, in the order xx, yy, zz, xy and the
    ''' two remaining shears.
    ''' </summary>
    Dim etot(5), stot(5) As Double
    ''' <summary>
    ''' Trial values written by CalculationSn3D and copied into etot/stot only by update(), so a
    ''' rejected increment can be recomputed from the same committed state.
    ''' </summary>
    Dim etotTemp(5), stotTemp(5) As Double


    ''' <summary>
    ''' Returns a copy, so callers cannot alter the committed strain through the result.
    ''' </summary>
    Public Function getetot()
        Return CType(etot.Clone, Double())
    End Function
    Public Sub New(MATid, E, v, Kw)
        Me.Kw = Kw
        Me.MATid = MATid
        Me.E = E
        Me.v = v

        ' These are the shear and bulk moduli from isotropic elasticity. v=0.5 divides by zero in
        ' K.
        Me.G = E / 2 / (1 + v)
        Me.K = E / 3 / (1 - 2 * v)

    End Sub


    Public Overrides Sub ModifyStrengthOnlyVals(cN As Double, phiN As Double, psiN As Double)
    End Sub
    ''' <summary>
    ''' Maps the plane-strain order xx, yy, xy, zz onto 3D slots, with zero out-of-plane strain
    ''' increments, and maps the result back. The incoming Sn values are overwritten, because
    ''' CalculationSn3D starts from committed stot.
    ''' </summary>
    Public Overrides Sub CalculationSnPlaneStrain(ByRef de() As Double, ByRef Sn() As Double)
        Dim vec3(5), vec(5) As Double
        vec(0) = Sn(0)
        vec(1) = Sn(1)
        vec(2) = Sn(3) 'zz
        vec(3) = Sn(2)
        vec(4) = 0
        vec(5) = 0
        vec3(0) = de(0)
        vec3(1) = de(1)
        vec3(2) = 0 'zz
        vec3(3) = de(2) 'xy
        vec3(4) = 0
        vec3(5) = 0
        Me.CalculationSn3D(vec3, vec)
        ' Sn is replaced by a new 4-element array in plane-strain order, so the caller's ByRef
        ' variable points to a fresh array.
        Sn = New Double() {vec(0), vec(1), vec(3), vec(2)}
    End Sub

    ''' <summary>
    ''' Builds the 3x3 plane-strain stiffness from 2G times DEVPRJ plus K times the outer product of
    ''' SOPID. It matches CalculationDnPlaneStrain because the elastic tangent equals the elastic
    ''' stiffness.
    ''' </summary>
    Public Overrides Sub CalculationDnPlaneStrainElastic(ByRef Dn(,) As Double)
        Dim i, j As Integer
        'definizione delal matrice elastica
        For i = 0 To 2
            For j = 0 To 2
                Dn(i, j) = 2 * G * DEVPRJ(i, j) + K * SOPID(i) * SOPID(j)
            Next
        Next
    End Sub


    Public Overrides Sub CalculationDnPlaneStrain(ByRef Dn(,) As Double)
        Dim i, j As Integer
        'definizione delal matrice elastica
        For i = 0 To 2
            For j = 0 To 2
                Dn(i, j) = 2 * G * DEVPRJ(i, j) + K * SOPID(i) * SOPID(j)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Computes the elastic stress increment as 2G times the deviatoric strain plus K times the
    ''' volumetric strain, added to committed stot. For de = [0.001,0,0,0.002,0,0], E=200 and
    ''' v=0.25: dem=0.001, so stress xx = 160·0.000667 + 133.33·0.001 = 0.24 and xy = 160·0.001 =
    ''' 0.16.
    ''' </summary>
    Public Overrides Sub CalculationSn3D(ByRef de() As Double, ByRef Sn() As Double)
        ' modificata il 6 8 2020
        ' update the stress
        Dim dem, ds(5), stemp(5) As Double
        Dim I1 As Double

        'calcolo dem e dev(de)
        dem = de(0) + de(1) + de(2)
        ' dev(de)
        ds(0) = de(0) - dem / 3
        ds(1) = de(1) - dem / 3
        ds(2) = de(2) - dem / 3
        ' Engineering shear is halved into a tensor component, so that 2G·ds equals G times the
        ' engineering strain.
        ds(3) = de(3) / 2
        ds(4) = de(4) / 2
        ds(5) = de(5) / 2
        'incremento dello stress
        stemp(0) = stot(0) + 2 * G * ds(0) + K * dem
        stemp(1) = stot(1) + 2 * G * ds(1) + K * dem
        stemp(2) = stot(2) + 2 * G * ds(2) + K * dem
        stemp(3) = stot(3) + 2 * G * ds(3)
        stemp(4) = stot(4) + 2 * G * ds(4)
        stemp(5) = stot(5) + 2 * G * ds(5)
        'definition of the mean stress
        I1 = (stemp(0) + stemp(1) + stemp(2)) / 3

        'updating stress and strain
        Sn(0) = stemp(0)
        Sn(1) = stemp(1)
        Sn(2) = stemp(2)
        Sn(3) = stemp(3)
        Sn(4) = stemp(4)
        Sn(5) = stemp(5)
        ' The stress result is held as trial only, and stot changes only in update().
        stotTemp(0) = Sn(0)
        stotTemp(1) = Sn(1)
        stotTemp(2) = Sn(2)
        stotTemp(3) = Sn(3)
        stotTemp(4) = Sn(4)
        stotTemp(5) = Sn(5)

        etotTemp(0) = etot(0) + de(0)
        etotTemp(1) = etot(1) + de(1)
        etotTemp(2) = etot(2) + de(2)
        ' Shear strain is stored as the tensor value, i.e. half the engineering increment.
        etotTemp(3) = etot(3) + de(3) / 2
        etotTemp(4) = etot(4) + de(4) / 2
        etotTemp(5) = etot(5) + de(5) / 2
    End Sub
    ''' <summary>
    ''' Writes only the normal block and the shear diagonal. Off-diagonal shear entries keep
    ''' whatever the caller's array held, so Dn must arrive zeroed. With E=200 and v=0.25, ee=320,
    ''' the diagonal is 240, the off-diagonal normal terms are 80, and the shear diagonal is 80
    ''' (=G).
    ''' </summary>
    Public Overrides Sub CalculationDn3Delastic(ByRef Dn(,) As Double)
        Dim ee As Double
        ee = Me.E / (1 + Me.v) / (1 - 2 * Me.v)
        Dn(0, 0) = (1 - v) * ee
        Dn(1, 1) = (1 - v) * ee
        Dn(2, 2) = (1 - v) * ee
        Dn(0, 1) = v * ee
        Dn(1, 0) = v * ee
        Dn(0, 2) = v * ee
        Dn(2, 0) = v * ee
        Dn(1, 2) = v * ee
        Dn(2, 1) = v * ee
        Dn(3, 3) = (1 - 2 * v) / 2 * ee
        Dn(4, 4) = (1 - 2 * v) / 2 * ee
        Dn(5, 5) = (1 - 2 * v) / 2 * ee

    End Sub
    Public Overrides Sub CalculationDn3D(ByRef Dn(,) As Double)
        Dim ee As Double
        ee = Me.E / (1 + Me.v) / (1 - 2 * Me.v)
        Dn(0, 0) = (1 - v) * ee
        Dn(1, 1) = (1 - v) * ee
        Dn(2, 2) = (1 - v) * ee
        Dn(0, 1) = v * ee
        Dn(1, 0) = v * ee
        Dn(0, 2) = v * ee
        Dn(2, 0) = v * ee
        Dn(1, 2) = v * ee
        Dn(2, 1) = v * ee
        Dn(3, 3) = (1 - 2 * v) / 2 * ee
        Dn(4, 4) = (1 - 2 * v) / 2 * ee
        Dn(5, 5) = (1 - 2 * v) / 2 * ee

    End Sub
    ''' <summary>
    ''' Principal-space variant that zeroes every shear, runs the 3D update, and replaces both Sn
    ''' and de with new 3-element arrays.
    ''' </summary>
    Public Overrides Sub CalculationSnPrinc(ByRef de() As Double, ByRef Sn() As Double)
        Dim vec3(5), vec(5) As Double
        vec(0) = Sn(0)
        vec(1) = Sn(1)
        vec(2) = Sn(2) 'zz
        vec(3) = 0 'xy
        vec(4) = 0
        vec(5) = 0
        vec3(0) = de(0)
        vec3(1) = de(1)
        vec3(2) = de(2) 'zz
        vec3(3) = 0 'xy
        vec3(4) = 0
        vec3(5) = 0
        Me.CalculationSn3D(vec3, vec)
        Sn = New Double() {vec(0), vec(1), vec(2)}
        de = New Double() {vec3(0), vec3(1), vec3(2)}
    End Sub

    ''' <summary>
    ''' 3x3 principal stiffness: (1-v)E/((1+v)(1-2v)) on the diagonal and vE/((1+v)(1-2v))
    ''' elsewhere, giving 240 and 80 for E=200 and v=0.25.
    ''' </summary>
    Public Overrides Sub CalculationDnPrinc(ByRef Dn(,) As Double)
        Dim Cf, CfN As Double
        Dim i, j As Integer
        ' elastic relation
        Cf = (1 - Me.v) / (1 + Me.v) / (1 - 2 * Me.v) * Me.E
        CfN = Me.v / (1 + Me.v) / (1 - 2 * Me.v) * Me.E
        For i = 0 To 2
            For j = 0 To 2
                If i = j Then
                    Dn(i, j) = Cf / 1
                Else
                    Dn(i, j) = CfN / 1
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' All six components are committed, while only components 0 to 3 (xx, yy, zz, xy) are saved
    ''' and restored.
    ''' </summary>
    Public Overrides Sub update()
        Dim i As Integer
        For i = 0 To 5
            etot(i) = etotTemp(i)
        Next
        For i = 0 To 5
            stot(i) = stotTemp(i)
        Next
        SexcessPore = SexcessPoreTemp
    End Sub
    ''' <summary>
    ''' Produces nine values, each preceded by a space: strain 0..3, stress 0..3, then SexcessPore.
    ''' The order must match overwritestressStrainState.
    ''' </summary>
    Public Overrides Function getstressStrainState()
        Dim Line As String = ""
        Dim i As Integer
        For i = 0 To 3
            Line = Line + " " + CStr(etot(i))
        Next
        For i = 0 To 3
            Line = Line + " " + CStr(stot(i))
        Next
        Line = Line + " " + CStr(SexcessPore)
        Return Line
    End Function
    ''' <summary>
    ''' Reads the same nine values from words, starting at 12·z+1, so record z occupies a 12-word
    ''' slot. For z=2, reading starts at word 25.
    ''' </summary>
    Public Overrides Sub overwritestressStrainState(ByRef words() As String, ByRef z As Integer)
        Dim stride As Integer = 12 * z + 1
        For i = 0 To 3
            etot(i) = CDbl(words(stride))
            ' Setting the trial copy as well keeps a following update() from replacing the
            ' restored values with stale trial data.
            etotTemp(i) = etot(i)
            stride = stride + 1
        Next
        For i = 0 To 3
            stot(i) = CDbl(words(stride))
            stotTemp(i) = stot(i)
            stride = stride + 1
        Next
        SexcessPore = CDbl(words(stride))
        SexcessPoreTemp = SexcessPore
        stride = stride + 1
    End Sub
    Public Overrides Function StateLocation()
        Return 0 ' there is no location
    End Function
    ''' <summary>
    ''' The new instance gets the same parameters but starts from zero strain and stress, so state
    ''' is not carried over.
    ''' </summary>
    Public Function CopyMat()
        Dim Kw As Double
        Kw = Me.Kw

        Return New elasticOpt(MATid, E, v, Kw)
    End Function
    ''' <summary>
    ''' Reorders the committed 3D stress into the plane-strain order xx, yy, xy, zz.
    ''' </summary>
    Public Overrides Function getStress()
        ' case of the plane strain
        Dim temp(3) As Double
        temp(0) = stot(0)
        temp(1) = stot(1)
        temp(2) = stot(3)
        temp(3) = stot(2)
        Return temp
    End Function

    Public Overrides Function getStress3D()
        ' Returns the stot array itself rather than a copy as getetot does, so writes through the
        ' result alter committed stress.
        Return stot
    End Function
    Public Overrides Sub imposeStressStatePlainStrain(ByRef Sxx As Double, ByRef Syy As Double, ByRef Szz As Double, ByRef Sxy As Double)
        ' Places the four plane-strain values into 3D order, with zero for the two remaining
        ' shears.
        Me.imposeStressState3D(New Double() {Sxx, Syy, Szz, Sxy, 0, 0})
    End Sub
    Public Overrides Sub imposeStressState3D(ByRef Simp() As Double)
        ' stot now refers to the caller's array, and stotTemp is not changed.
        stot = Simp
    End Sub
Public Overrides Sub changeMaterialsStrength(ByRef FS As Double)

End Sub

End Class
''' <summary>
''' User-defined law whose stiffness comes from calcElasticTensor, fed by fixed input parameters and
''' internal variables that are committed in update().
''' </summary>
Public Class UserDefinedOpt
    Inherits constitutiveLawOpt

    Public ModelType As String = "UserDefined"
    Dim PythonScript As String
    Dim inputParameters() As Double
    Dim etot(5), stot(5) As Double
    ''' <summary>
    ''' Internal variables; the count is set by Ninternal in the constructor and committed from
    ''' ChangingParametersTemp in update().
    ''' </summary>
    Dim ChangingParameters() As Double
    Dim etotTemp(5), stotTemp(5) As Double
    Dim ChangingParametersTemp() As Double
    Public Sub New(ByRef Ninternal As Double, ByRef PythonScript As String, ByRef inputParameters() As Double)

        Me.inputParameters = inputParameters
        Me.PythonScript = PythonScript
        ' Ninternal is a Double converted implicitly under Option Strict Off. For example, 3.0
        ' gives indices 0 to 2.
        ReDim ChangingParameters(Ninternal - 1)
        ReDim ChangingParametersTemp(Ninternal - 1)
        Dim i As Integer
        For i = 0 To Ninternal - 1
            ChangingParametersTemp(i) = ChangingParameters(i)
        Next
        InitializePythonInterface()
    End Sub
    Public Sub InitializePythonInterface()

    End Sub
    Public Sub calcStressforstrainincrement()

    End Sub
    Public Sub calcElasticTensor(ByRef elastic_matrix() As Double, ByRef inputParameters() As Double, ByRef ChangingParameters() As Double)

    End Sub

    Public Overrides Sub CalculationSnPlaneStrain(ByRef de() As Double, ByRef Sn() As Double)
        Dim vec3(5), vec(5) As Double
        vec(0) = Sn(0)
        vec(1) = Sn(1)
        vec(2) = Sn(3) 'zz
        vec(3) = Sn(2)
        vec(4) = 0
        vec(5) = 0
        vec3(0) = de(0)
        vec3(1) = de(1)
        vec3(2) = 0 'zz
        vec3(3) = de(2) 'xy
        vec3(4) = 0
        vec3(5) = 0
        ' Uses the same plane-strain to 3D mapping as elasticOpt.
        Me.CalculationSn3D(vec3, vec)
        Sn = New Double() {vec(0), vec(1), vec(3), vec(2)}
    End Sub

    Public Overrides Sub CalculationDnPlaneStrainElastic(ByRef Dn(,) As Double)
        ' Condenses a 6x6 matrix to plane strain by keeping the xx/yy block and the xy shear term
        ' D6(3,3). Entries of Dn that couple normal and shear terms are not written.
        Dim D6(5, 5) As Double
        Me.CalculationDn3Delastic(D6)
        Dn(0, 0) = D6(0, 0)
        Dn(1, 1) = D6(1, 1)
        Dn(0, 1) = D6(0, 1)
        Dn(1, 0) = D6(1, 0)
        Dn(2, 2) = D6(3, 3)
    End Sub
    Public Overrides Sub CalculationDnPlaneStrain(ByRef Dn(,) As Double)
        Dim D6(5, 5) As Double
        Me.CalculationDn3D(D6)
        'producing from the DE from 3D to 2D
        Dn(0, 0) = D6(0, 0)
        Dn(1, 1) = D6(1, 1)
        Dn(0, 1) = D6(0, 1)
        Dn(1, 0) = D6(1, 0)
        Dn(2, 2) = D6(3, 3)
    End Sub

    ''' <summary>
    ''' Stress output is copied from stotTemp as it stands, and only the trial strain is advanced by
    ''' de.
    ''' </summary>
    Public Overrides Sub CalculationSn3D(ByRef de() As Double, ByRef Sn() As Double)
        ' modificata il 6 8 2020
        ' update the stress
        Sn(0) = stotTemp(0)
        Sn(1) = stotTemp(1)
        Sn(2) = stotTemp(2)
        Sn(3) = stotTemp(3)
        Sn(4) = stotTemp(4)
        Sn(5) = stotTemp(5)

        etotTemp(0) = etot(0) + de(0)
        etotTemp(1) = etot(1) + de(1)
        etotTemp(2) = etot(2) + de(2)
        etotTemp(3) = etot(3) + de(3) / 2
        etotTemp(4) = etot(4) + de(4) / 2
        etotTemp(5) = etot(5) + de(5) / 2
    End Sub
    Public Overrides Sub CalculationDn3Delastic(ByRef Dn(,) As Double)
        Dim a(35) As Double
        Dim i, j As Integer
        ' elasticity and stiffness matrix

        For i = 0 To 5
            For j = 0 To 5
                ' Unpacks a 36-entry row-major array, taking entry (i,j) from a(6·i+j). For
                ' example, a(7) fills Dn(1,1).
                Dn(i, j) = a(6 * i + j)
            Next
        Next

    End Sub
    Public Overrides Sub CalculationDn3D(ByRef Dn(,) As Double)
        Dim i, j As Integer
        ' elasticity and stiffness matrix
        Me.CalculationDn3Delastic(Dn)
        Dim a(35) As Double
        ' Every one of the 36 entries is then overwritten from the tensor returned by
        ' calcElasticTensor, so only this result reaches the caller.
        calcElasticTensor(a, inputParameters, ChangingParameters)
        For i = 0 To 5
            For j = 0 To 5
                Dn(i, j) = a(6 * i + j)
            Next
        Next

    End Sub

    Public Overrides Sub CalculationSnPrinc(ByRef de() As Double, ByRef Sn() As Double)

        Dim vec3(5), vec(5) As Double
        vec(0) = Sn(0)
        vec(1) = Sn(1)
        vec(2) = Sn(2)
        vec(3) = 0
        vec(4) = 0
        vec(5) = 0

        vec3(0) = de(0)
        vec3(1) = de(1)
        vec3(2) = de(2)
        vec3(3) = 0
        vec3(4) = 0
        vec3(5) = 0
        ' Uses the same principal-space mapping as elasticOpt, with all shears zero.
        Me.CalculationSn3D(vec3, vec)
        Sn = New Double() {vec(0), vec(1), vec(2)}
        de = New Double() {vec3(0), vec3(1), vec3(2)}
    End Sub
    Public Overrides Sub CalculationDnPrinc(ByRef Dn(,) As Double)
        Dim D6(5, 5) As Double
        Dim i, j As Integer
        ' elastic relation

        Me.CalculationDn3Delastic(D6)
        ' Keeps the upper-left 3x3 normal block of the 6x6 matrix.
        For i = 0 To 2
            For j = 0 To 2
                Dn(i, j) = D6(i, j)
            Next
        Next
    End Sub
    Public Overrides Sub update()
        Dim i As Integer
        For i = 0 To 5
            etot(i) = etotTemp(i)
        Next
        For i = 0 To 5
            stot(i) = stotTemp(i)
        Next

        ' The commit covers the internal variables as well, over their full declared length.
        For i = 0 To ChangingParameters.GetUpperBound(0)
            ChangingParameters(i) = ChangingParametersTemp(i)
        Next

        SexcessPore = SexcessPoreTemp

    End Sub
    Public Overrides Function getstressStrainState()
        Dim Line As String = ""
        Dim i As Integer
        For i = 0 To 3
            Line = Line + " " + CStr(etot(i))
        Next
        For i = 0 To 3
            Line = Line + " " + CStr(stot(i))
        Next
        Line = Line + " " + CStr(SexcessPore)

        Return Line
    End Function
    Public Overrides Sub overwritestressStrainState(ByRef words() As String, ByRef z As Integer)
        ' Uses the same 12·z+1 record layout as elasticOpt, with nine values read.
        Dim stride As Integer = 12 * z + 1
        For i = 0 To 3
            etot(i) = CDbl(words(stride))
            etotTemp(i) = etot(i)
            stride = stride + 1
        Next
        For i = 0 To 3
            stot(i) = CDbl(words(stride))
            stotTemp(i) = stot(i)
            stride = stride + 1
        Next
        SexcessPore = CDbl(words(stride))
        SexcessPoreTemp = SexcessPore
        stride = stride + 1

    End Sub
    Public Overrides Function StateLocation()
        Return 0 ' there is no location

    End Function
    Public Function CopyMat()
        Dim ChangingParameters_length As Integer
        ChangingParameters_length = ChangingParameters.Count
        ' The input parameters are copied element by element, so the new law does not share the
        ' array with this one.
        Dim inputParameters2(inputParameters.Count - 1) As Double
        For i = 0 To inputParameters.Count - 1
            inputParameters2(i) = inputParameters(i)
        Next
        Dim NParams As Double
        NParams = ChangingParameters_length
        ' The copy keeps the internal-variable count, but its values start again from zero.
        Dim UserDefinedMat As New UserDefinedOpt(NParams, PythonScript, inputParameters2)
        ChangingParameters_length = NParams
        Return UserDefinedMat
    End Function
    Public Overrides Function getStress()
        ' case of the plane strain
        Dim temp(3) As Double
        temp(0) = stot(0)
        temp(1) = stot(1)
        temp(2) = stot(3)
        temp(3) = stot(2)
        Return temp
    End Function


    Public Overrides Function getStress3D()
        Return stot
    End Function


    Public Overrides Sub imposeStressStatePlainStrain(ByRef Sxx As Double, ByRef Syy As Double, ByRef Szz As Double, ByRef Sxy As Double)
        Me.imposeStressState3D(New Double() {Sxx, Syy, Szz, Sxy, 0, 0})
    End Sub
    Public Overrides Sub imposeStressState3D(ByRef Simp() As Double)

    End Sub
Public Overrides Sub changeMaterialsStrength(ByRef FS As Double)

End Sub
End Class
''' <summary>
''' Plane-strain friction-cone plasticity: yield f = sqrt(J2) + eta·p − ksi·co, with
''' tension-positive mean stress. Inadmissible trials are returned to the cone or to its apex.
''' </summary>
Public Class CapModel
    Inherits constitutiveLawOpt
    Public ModelType As String = "CapModel"
    Dim E, v, G As Double
    ''' <summary>
    ''' tol is the relative yield tolerance. dg is the plastic multiplier from the last stress call,
    ''' reused by the tangent.
    ''' </summary>
    Dim co, eta, etaBar, ksi, K As Double, tol As Double = 0.000001, dg As Double
    Dim ApexReturn As Boolean
    ''' <summary>
    ''' After a stress call this holds the trial deviatoric stress divided by 2G, in the order xx,
    ''' yy, xy, zz. CalculationDnPlaneStrain reads it.
    ''' </summary>
    Dim edev(3) As Double
    ''' <summary>
    ''' The raw angles are kept so that CopyMat can rebuild eta, ksi and etaBar.
    ''' </summary>
    Dim ph, ps As Double

    ''' <summary>
    ''' Committed strain (plane-strain shear stored at index 5), accumulated plastic multiplier, and
    ''' stress split into deviator (xx, yy, xy, zz) and mean stress.
    ''' </summary>
    Dim etot(5), etotalplastic As Double, sDevtot(3), Ptot As Double
    Dim etotTemp(5), etotalplasticTemp As Double, sDevtotTemp(3), PtotTemp As Double
    Public Function getetot()
        Return CType(etot.Clone, Double())
    End Function
    Public Sub New(MATid, E, v, co, phi, psi, Kw)
        Me.Kw = Kw
        Me.MATid = MATid
        Me.E = E
        Me.v = v
        Me.G = E / 2 / (1 + v)
        Me.K = E / 3 / (1 - 2 * v)
        Me.co = co
        ph = phi
        ps = psi

        ' Angles are in radians for Math.Tan. For phi=30°, tan²=1/3, so eta=1.732/3.606≈0.480 and
        ' ksi=3/3.606≈0.832.
        eta = 3 * Tan(phi) / Sqrt(9 + 12 * Tan(phi) ^ 2)
        ksi = 3 / Sqrt(9 + 12 * Tan(phi) ^ 2)
        etaBar = 3 * Tan(psi) / Sqrt(9 + 12 * Tan(psi) ^ 2)

    End Sub
    Public Overrides Sub CalculationSnPlaneStrain(ByRef de() As Double, ByRef Sn() As Double)
        Dim devstr(3), sqrtJ2, ftrialstress As Double
        'Calculating of the deviatoric strain increment tensor
        Dim dev As Double
        ' Volumetric increment; zz adds nothing because plane strain holds that strain at zero.
        dev = de(0) + de(1)
        ' trial mean stress
        Dim Ptrial As Double
        Ptrial = Ptot + K * dev
        edev(0) = de(0) - dev / 3
        edev(1) = de(1) - dev / 3
        edev(2) = de(2) / 2
        ' The zz deviatoric increment is −dev/3 because the zz strain increment is zero.
        edev(3) = -dev / 3
        ' Calculating of the deviatoric stress increment tensor
        devstr(0) = sDevtot(0) + 2 * G * edev(0)
        devstr(1) = sDevtot(1) + 2 * G * edev(1)
        devstr(2) = sDevtot(2) + G * edev(2) * 2
        devstr(3) = sDevtot(3) + 2 * G * edev(3)
        ' comparison of the value of tau and ftrial
        edev(0) = devstr(0) / 2 / G
        ' Stored for the tangent, which needs the trial elastic deviatoric strain.
        edev(1) = devstr(1) / 2 / G
        edev(2) = devstr(2) / 2 / G
        edev(3) = devstr(3) / 2 / G

        ' This is sqrt(J2): the shear term counts in full and the normal
        ' deviators with weight 0.5.
        sqrtJ2 = Sqrt(devstr(2) ^ 2 + 0.5 * (devstr(0) ^ 2 + devstr(1) ^ 2 + devstr(3) ^ 2))
        ' * Calculating of the trial stress state

        ftrialstress = sqrtJ2 + Me.eta * Ptrial - ksi * co
        ' The yield value is divided by |co| when co is nonzero, so tol acts relative to cohesion.
        Dim yield As Double
        yield = ftrialstress
        If Me.co <> 0 Then yield = yield / Abs(co)
        If yield > tol Then
            ' * Compute increments of plastic strain affecting the shear yield
            IsYielded = True
            ' Closed-form cone multiplier. With G=80, K·eta·etaBar=0, sqrtJ2=10, p=0, co=5:
            ' f=10−4.16=5.84, so dg=0.073.
            dg = ftrialstress / (Me.G + Me.K * Me.eta * Me.etaBar)
            ' * Apex return correction
            Dim J2P As Double
            J2P = sqrtJ2 - G * dg
            ' A negative J2P means the radial return would pass the cone axis, so the apex branch
            ' is used instead.
            If J2P >= 0 Then
                '=================================================
                'Standard Return Correction'
                '=================================================
                ApexReturn = False
                Dim Pn As Double
                Pn = Ptrial - K * Me.etaBar * dg
                ' Re-evaluates f after the return. In the example, J2P=4.16 and Pn=0, so
                ' f=4.16−4.16=0.
                ftrialstress = J2P + eta * Pn - ksi * co
                '========================================================================='
                ' * Calculate components of deviatoric stress
                '========================================================================='
                'Calculating of the correction factor'
                Dim a As Double
                If sqrtJ2 = 0 Then
                    a = 0
                Else
                    ' Radial scaling of the deviator. In the example, a=1−5.84/10=0.416.
                    a = (1 - G * dg / sqrtJ2)
                End If
                Dim tranSX, tranSY, tranSXY As Double
                tranSX = a * devstr(0)
                tranSY = a * devstr(1)
                tranSXY = a * devstr(2)

                Sn(0) = tranSX + Pn
                Sn(1) = tranSY + Pn
                Sn(2) = tranSXY
                Sn(3) = a * devstr(3) + Pn

                sDevtotTemp(0) = tranSX
                sDevtotTemp(1) = tranSY
                sDevtotTemp(2) = tranSXY
                sDevtotTemp(3) = a * devstr(3)
                PtotTemp = Pn

                'update strain'
                a = a / 2 / G
                dev = Pn / K
                'Recalculating of the strains'
                etotTemp(0) = etot(0) + de(0)
                etotTemp(1) = etot(1) + de(1)
                ' Plane-strain shear is stored at index 5 as a tensor value.
                etotTemp(5) = etot(5) + de(2) / 2
                ' The plastic measure accumulates dg in both plastic branches.
                etotalplasticTemp = etotalplastic + dg
            Else
                '=================================================
                'Apex Return Correction'
                '=================================================
                ApexReturn = True
                Dim D1, D2 As Double
                D1 = ksi / eta
                ' The return puts the mean stress at the apex, Pn = co·ksi/eta. For co=5 and
                ' phi=30°, this gives 5·0.832/0.480≈8.66.
                D2 = -(co * D1 - Ptrial) / K
                Dim Pn As Double
                Pn = Ptrial - K * D2
                Sn(0) = Pn
                Sn(1) = Pn
                Sn(2) = 0
                Sn(3) = Pn
                ' At the apex the deviatoric stress is zero.
                sDevtotTemp(0) = 0
                sDevtotTemp(1) = 0
                sDevtotTemp(2) = 0
                sDevtotTemp(3) = 0
                PtotTemp = Pn

                'update strain'
                Dim dev2 As Double
                dev2 = Pn / (K * 3)
                etotTemp(0) = etot(0) + de(0)
                etotTemp(1) = etot(1) + de(1)
                etotTemp(5) = etot(5) + de(2) / 2
                etotalplasticTemp = etotalplastic + dg
            End If
        Else
            ' Elastic branch: the trial stress is accepted as it stands.
            Sn(0) = devstr(0) + Ptrial
            Sn(1) = devstr(1) + Ptrial
            Sn(2) = devstr(2)
            Sn(3) = devstr(3) + Ptrial
            sDevtotTemp(0) = devstr(0)
            sDevtotTemp(1) = devstr(1)
            sDevtotTemp(2) = devstr(2)
            sDevtotTemp(3) = devstr(3)
            PtotTemp = Ptrial

            etotTemp(0) = etot(0) + de(0)
            etotTemp(1) = etot(1) + de(1)
            ' Only this branch copies the zz strain forward into the trial array.
            etotTemp(2) = etot(2)
            etotTemp(5) = etot(5) + de(2) / 2
            IsYielded = False

        End If

    End Sub
    ''' <summary>
    ''' Needs IsYielded, ApexReturn, dg and edev from the CalculationSnPlaneStrain call for the same
    ''' increment.
    ''' </summary>
    Public Overrides Sub CalculationDnPlaneStrain(ByRef Dn(,) As Double)

        ' The elastic stiffness is the same as in elasticOpt.
        If IsYielded = False Then
            Dim i, j As Integer
            'definizione delal matrice elastica
            For i = 0 To 2
                For j = 0 To 2
                    Dn(i, j) = 2 * G * DEVPRJ(i, j) + K * SOPID(i) * SOPID(j)
                Next
            Next
        Else
            ' * Tangent modulus for plastic loading
            If ApexReturn = False Then


                Dim edevNorm As Double
                ' Tensor norm with the shear counted twice, matching the symmetric-tensor inner
                ' product.
                edevNorm = Sqrt(edev(0) ^ 2 + edev(1) ^ 2 + 2 * edev(2) ^ 2 + edev(3) ^ 2)
                Dim W As Double
                If edevNorm = 0 Then
                    W = 0
                Else
                    W = 1 / edevNorm
                End If

                ' Unit flow direction in the deviatoric plane, from the trial elastic strain.
                Dim AR(2) As Double
                AR(0) = edev(0) * W
                AR(1) = edev(1) * W
                AR(2) = edev(2) * W

                Dim Halfa = 1 / (Me.G + Me.K * Me.eta * Me.etaBar)
                ' Ct1 to Ct5 form the consistent tangent of the cone return, combining the scaled
                ' deviatoric stiffness, flow-direction terms, friction/dilation coupling and the
                ' volumetric part.
                Dim Ct1 = 2 * Me.G * (1 - dg / (Sqrt(2) * edevNorm))
                Dim Ct2 = Ct1 / 3
                Dim Ct3 = 2 * Me.G * (dg / (Sqrt(2) * edevNorm) - Me.G * Halfa)
                Dim Ct4 = -Sqrt(2) * Me.G * Me.K * Halfa
                Dim Ct5 = Me.K * (1 - K * eta * etaBar * Halfa)

                '=======================================
                'Calculate components of tangent modulus'
                '  * Elastic part
                ' =======================================
                Dim i, j As Integer
                For i = 0 To 2
                    For j = 0 To 2
                        ' Builds the 3x3 tangent from FOID, the direction AR and SOPID. The
                        ' eta/etaBar cross term is unsymmetric unless phi equals psi.
                        Dn(i, j) = Ct1 * FOID(i, j) + Ct3 * AR(i) * AR(j) + Ct4 * (Me.eta * AR(i) * SOPID(j) + Me.etaBar * SOPID(i) * AR(j)) + (Ct5 - Ct2) * SOPID(i) * SOPID(j)

                    Next
                Next

            Else
                ' * no tangent for apexreturn

            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits trial strain, deviator, mean stress, plastic measure and excess pore pressure
    ''' together.
    ''' </summary>
    Public Overrides Sub update()
        Dim i As Integer
        For i = 0 To 5
            etot(i) = etotTemp(i)
        Next
        For i = 0 To 3
            sDevtot(i) = sDevtotTemp(i)
        Next
        Ptot = PtotTemp
        etotalplastic = etotalplasticTemp
        SexcessPore = SexcessPoreTemp
    End Sub
    Public Function YieldingStress(ByRef etotalplastic, ByRef Syo, ByRef Ho)
        ' Linear hardening. For Syo=100, Ho=10 and ep=0.01, the result is 100.1.
        Return Syo + Ho * etotalplastic
    End Function
    Public Function CopyMat()
        ' The new instance uses the same parameters and starts from zero state.
        Return New CapModel(MATid, E, v, co, ph, ps, Kw)
    End Function
    Public Overrides Function getStress()
        ' Total stress in plane-strain order is the deviator plus mean stress on the normal terms,
        ' and the deviator alone for xy.
        Return New Double() {(sDevtot(0) + Ptot), (sDevtot(1) + Ptot), sDevtot(2), (sDevtot(3) + Ptot)}


    End Function

End Class
