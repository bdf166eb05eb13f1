' Simulates a triaxial test on one material point. First the cell pressure is applied alone. Then
' axial strain is pushed in equal steps while the other five stress components are held at their
' targets. ReadTriaxial or defineTriaxialPushover must set the material and test values before
' RunTriaxialPushover is called. Each stage is solved by a Newton loop on the strain increment and
' committed with law.update. Each step then adds one point to q, eaxial and ev.
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports System.Math
Public Class triaxialTest
    ''' <summary>
    ''' Declared without a type, so its calls are late-bound. VB names are case-insensitive, so
    ''' materialModel in the methods below is this same field.
    ''' </summary>
    Public MaterialModel
    Public Pradial As Double
    Public Ptop As Double
    Public eaxialMax As Double
    Public iterations As Integer
    Public q As New List(Of Double)
    Public eaxial As New List(Of Double)
    Public ev As New List(Of Double)
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Lines with exactly one token are skipped. The DruckerPragerOpt angles in tokens 5 and 6 are
    ''' converted from degrees to radians, so 30 gives about 0.5236. Token 9 is read as Pt on both
    ''' branches.
    ''' </summary>
    Public Sub ReadTriaxial(ByVal urlTriaxial)
        Dim URLSoil As String = urlTriaxial
        Dim fileStreamSoil As New IO.StreamReader(URLSoil)
        While fileStreamSoil.EndOfStream = False
            Dim soil As String = fileStreamSoil.ReadLine
            Dim strArraySoil() As String = soil.Split(New String() {" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
            If Not strArraySoil.GetUpperBound(0) = 0 Then
                If strArraySoil(0) = "VonMisesOpt" Then
                    If strArraySoil(5) = "undrained" Then
                        materialModel = New VonMises(strArraySoil(1), strArraySoil(2), strArraySoil(3), strArraySoil(4), strArraySoil(6))
                    Else
                        materialModel = New VonMises(strArraySoil(1), strArraySoil(2), strArraySoil(3), strArraySoil(4), 0)
                    End If
                ElseIf strArraySoil(0) = "DruckerPragerOpt" Then
                    If strArraySoil(7) = "undrained" Then
                        materialModel = New DruckerPragerOpt2(strArraySoil(1), strArraySoil(2), strArraySoil(3), strArraySoil(4), 2 * PI * CDbl(strArraySoil(5)) / 360.0, 2 * PI * CDbl(strArraySoil(6)) / 360.0, strArraySoil(8)) With {.Pt = strArraySoil(9), .TensionCUTOFF = False}
                    Else
                        materialModel = New DruckerPragerOpt2(strArraySoil(1), strArraySoil(2), strArraySoil(3), strArraySoil(4), 2 * PI * CDbl(strArraySoil(5)) / 360.0, 2 * PI * CDbl(strArraySoil(6)) / 360.0, 0) With {.Pt = strArraySoil(9), .TensionCUTOFF = False}
                    End If
                ElseIf strArraySoil(0) = "InitialStress" Then

                End If
            End If
        End While
        fileStreamSoil.Dispose()
    End Sub
    Public Sub defineTriaxialPushover(ByRef Prad, ByRef eaxialMax, ByVal iterations, ByRef law)
        materialModel = law
        Pradial = Prad
        Me.eaxialMax = eaxialMax
        Me.iterations = iterations
        For i = 1 To iterations

        Next
    End Sub
    ''' <summary>
    ''' With eaxialMax = 0.1 and iterations = 50, each step prescribes −0.002 of axial strain. With
    ''' iterations = 0, nothing is recorded.
    ''' </summary>
    Public Sub RunTriaxialPushover()
        q.Clear()
        ev.Clear()
        eaxial.Clear()
        parametrizeConstants()
        Dim parametrizeValues As New List(Of Double)
        Dim v As New List(Of Double)
        ' The normal components take the cell pressure and the shear components stay zero, giving
        ' isotropic loading for the first solve.
        Dim Sexternal As New DenseVector(6)
        Sexternal(0) = Pradial
        Sexternal(1) = Pradial
        Sexternal(2) = Pradial
        SolveNewton(Sexternal, materialModel)
        ' Strains after the isotropic stage become the zero reference for the recorded axial and
        ' volumetric strains.
        Dim ECS = materialModel.GetEtot
        Dim ev0 = ECS(0, 0) + ECS(1, 0) + ECS(2, 0)
        Dim eaxial0 = ECS(0, 0)
        Sexternal(0) = 0
        Sexternal(1) = Pradial
        Sexternal(2) = Pradial
        ' The axial strain is pushed in equal compressive steps up to eaxialMax while the radial
        ' stress stays at the cell pressure; one point is recorded per step.
        For stepIndex = 1 To iterations
            SolveNewtonPushover(Sexternal, -eaxialMax / iterations, materialModel)
            ECS = materialModel.GetEtot
            Dim S = materialModel.getStress
            ' Negated so that an axial stress more compressive than the radial one gives a
            ' positive q.
            q.Add(-1 * (S(0, 0) - S(1, 0)))
            eaxial.Add(-1 * (ECS(0, 0) - eaxial0))
            ev.Add(ECS(0, 0) + ECS(1, 0) + ECS(2, 0) - ev0)
        Next
    End Sub
    ''' <summary>
    ''' Starts from a zero increment and adds ks⁻¹·residual on each pass. The norm is taken before
    ''' the solve, so the correction is still added on the pass that meets the 0.1 tolerance.
    ''' </summary>
    Public Sub SolveNewton(ByRef Sexternal, ByRef law)
        Dim ds As New DenseMatrix(6, 1)
        Dim diafora As New DenseMatrix(6, 1)
        Dim dds As New DenseMatrix(6, 1)
        Dim check As Double = 1000000
        While (check > 0.1)
            Dim sn As New DenseMatrix(6, 1)
            Dim ks As New DenseMatrix(6, 6)
            law.CalculationDepSn3D(ds, ks, sn)
            diafora = calcDiafora(Sexternal, sn)
            check = calcTol(diafora)
            dds = ks.Solve(diafora)
            For i = 0 To 5
                ds(i, 0) = ds(i, 0) + dds(i, 0)
            Next
        End While
        law.update()
    End Sub
    ''' <summary>
    ''' The axial increment ds(0) stays fixed at dea. Only components 1 to 5 are corrected, using
    ''' the lower-right 5×5 tangent block and the matching residual rows, so the axial stress is
    ''' left free.
    ''' </summary>
    Public Sub SolveNewtonPushover(ByRef Sexternal, ByRef dea, ByRef law)
        Dim ds As New DenseMatrix(6, 1)
        Dim diafora As New DenseMatrix(6, 1)
        Dim dds As New DenseMatrix(6, 1)
        Dim check As Double = 1000000
        ds(0, 0) = dea
        Dim conint = 0
        While (check > 0.1)
            Dim sn As New DenseMatrix(6, 1)
            Dim ks As New DenseMatrix(6, 6)
            Dim ksnew As New DenseMatrix(5, 5)
            Dim diafnew As New DenseMatrix(5, 1)
            law.CalculationDepSn3D(ds, ks, sn)
            diafora = calcDiafora(Sexternal, sn)
            For i = 0 To 4
                diafnew(i, 0) = diafora(i + 1, 0)
            Next
            check = calcTol(diafnew)
            For i = 0 To 4
                For j = 0 To 4
                    ksnew(i, j) = ks(i + 1, j + 1)
                Next
            Next
            dds = ksnew.Solve(diafnew)
            For i = 1 To 5
                ds(i, 0) = ds(i, 0) + dds(i - 1, 0)
            Next
            conint += 1
        End While
        law.update()
    End Sub
    Public Function calcDiafora(ByVal sexternal, ByVal sn)
        Dim residual As New DenseMatrix(6, 1)
        For i = 0 To 5
            residual(i, 0) = sexternal(i) - sn(i, 0)
        Next
        Return residual
    End Function
    ''' <summary>
    ''' Euclidean norm over the column's rows, so it serves both the 6-row and the 5-row residual.
    ''' </summary>
    Public Function calcTol(ByVal diafora)
        Dim suma As Double = 0
        For i = 0 To (diafora.RowCount - 1)
            suma += (diafora(i, 0)) ^ 2
        Next
        Return Sqrt(suma)
    End Function
End Class
