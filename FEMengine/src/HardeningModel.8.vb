' Computes the principal stresses of a symmetric stress state held as a six-row column: normals in
' rows 0 to 2, then the yz, xz and xy shears. It can also compute their eigenprojections. The
' invariants I1, I2 and I3 feed the discriminant of the characteristic cubic, which picks a closed
' form for a triple root, a double root or three distinct roots. The raw roots go to s1, s2 and
' s3. The ByRef outputs return them sorted, and soriginal records the permutation.
Imports FEMmath.mathClass
Imports MathNet.Numerics.Integration
Imports Microsoft.SolverFoundation
Imports MathNet.Numerics.LinearAlgebra.Double
Imports MathNet.Numerics.LinearAlgebra.Generic
Imports MathNet.Numerics
Imports FEMmath.mathOpt.MathOpt

''' <summary>
''' This class stores hardening data
''' </summary>
''' <remarks></remarks>
Partial Public Class HardeningModel
    Inherits constitutiveLaw
#Region "Variables and auxiliares"

    'Preallocate auxiliaries to accelerate code: variables that need to be accesed later
#End Region



    Public Sub calcPrincipalStressesOld(ByRef sigma1, ByRef sigma2, ByRef sigma3, ByRef s, ByRef soriginal,
                                        Optional ByVal GetDirs = False, Optional ByRef Dir1 = False, Optional ByRef Dir2 = False, Optional ByRef Dir3 = False)

        ' Rounding the normals to six decimals lets nearly equal diagonals pass the exact
        ' hydrostatic test below; the rounded values are written back into the caller's s.
        s(0, 0) = Math.Round(s(0, 0), 6)
        s(1, 0) = Math.Round(s(1, 0), 6)
        s(2, 0) = Math.Round(s(2, 0), 6)

        I1 = s(0, 0) + s(1, 0) + s(2, 0)
        I2 = (s(0, 0) * s(1, 0) + s(1, 0) * s(2, 0) + s(2, 0) * s(0, 0)) - s(3, 0) ^ 2 - s(4, 0) ^ 2 - s(5, 0) ^ 2
        I3 = (s(0, 0) * s(1, 0) * s(2, 0)) + (2 * s(3, 0) * s(4, 0) * s(5, 0)) - (s(0, 0) * s(3, 0) ^ 2) - (s(1, 0) * s(4, 0) ^ 2) - (s(2, 0) * s(5, 0) ^ 2)

        ' L is the discriminant of λ³ − I1λ² + I2λ − I3 and is zero when roots coincide; small
        ' negative values from rounding also take the repeated-root branch.
        Dim L As Double = 18 * CDbl(I1) * I2 * I3 - 4 * I1 ^ 3 * I3 + I1 ^ 2 * I2 ^ 2 - 4 * I2 ^ 3 - 27 * I3 ^ 2

        'Hydrostatic states 
        If s(0, 0) = s(1, 0) And s(1, 0) = s(2, 0) And s(3, 0) = 0 And s(4, 0) = 0 And s(5, 0) = 0 Then  'hydrostatic state
            Me.s1 = I1 / 3
            Me.s2 = I1 / 3
            Me.s3 = I1 / 3

            'Case 1: 3 principal stress equals
        ElseIf L < 0.00000001 Then
            ' For roots a, a, b, M equals (a − b)², so a near-zero M means all three roots
            ' coincide.
            Dim M As Double = I1 ^ 2 - 3 * I2
            'Case 1b: 2 principal stresses equals
            If M < 0.00000001 Then       'Hydrostatic state in situ
                Me.s1 = I1 / 3
                Me.s2 = I1 / 3
                Me.s3 = I1 / 3
            Else
                ' Example: roots 1, 1, 4 give I1 = 6, I2 = 9, I3 = 4 and M = 9, so s1 = s2 = (54 −
                ' 36)/2/9 = 1 and s3 = (216 − 216 + 36)/9 = 4.
                Me.s1 = ((-9 * I3 + I1 * I2) / 2) / M
                Me.s2 = ((-9 * I3 + I1 * I2) / 2) / M
                Me.s3 = (-4 * I1 * I2 + 9 * I3 + I1 ^ 3) / M
            End If
        Else        'Case 2b
            ' Clamping keeps Acos from returning NaN when rounding pushes the argument past ±1.
            ' theta lies in [0, π/3], which gives s1 >= s2 >= s3.
            Dim theta As Double = 1 / 3 * Math.Acos(Math.Max(-1, Math.Min(1, (2 * I1 ^ 3 - 9 * I1 * I2 + 27 * I3) / (2 * (I1 ^ 2 - 3 * I2) ^ (3 / 2)))))
            Me.f = theta
            Me.s1 = I1 / 3 + 2 / 3 * Math.Sqrt(I1 ^ 2 - 3 * I2) * Math.Cos(theta)
            Me.s2 = I1 / 3 + 2 / 3 * Math.Sqrt(I1 ^ 2 - 3 * I2) * Math.Cos(theta - 2 * Math.PI / 3)
            Me.s3 = I1 / 3 + 2 / 3 * Math.Sqrt(I1 ^ 2 - 3 * I2) * Math.Cos(theta - 4 * Math.PI / 3)
        End If

        sigma1 = s1
        sigma2 = s2
        sigma3 = s3

        'Sort principal stresses
        soriginal(0) = 0
        soriginal(1) = 1
        soriginal(2) = 2

        Dim dummy As Double
        ' The swaps sort ascending, so sigma1 ends smallest, and soriginal(k) tells which of s1,
        ' s2, s3 sits in slot k. Example: s1 = 5, s2 = 2, s3 = −1 ends as −1, 2, 5 with soriginal
        ' = 2, 1, 0.
        If sigma1 > sigma2 Then
            dummy = sigma2
            sigma2 = sigma1
            sigma1 = dummy
            dummy = soriginal(1)
            soriginal(1) = soriginal(0)
            soriginal(0) = dummy
        End If
        If sigma2 > sigma3 Then
            dummy = sigma3
            sigma3 = sigma2
            sigma2 = dummy
            dummy = soriginal(2)
            soriginal(2) = soriginal(1)
            soriginal(1) = dummy
            ' After the second swap, the new sigma2 may be below sigma1, so the first pair is
            ' checked again.
            If sigma1 > sigma2 Then
                dummy = sigma2
                sigma2 = sigma1
                sigma1 = dummy
                dummy = soriginal(1)
                soriginal(1) = soriginal(0)
                soriginal(0) = dummy
            End If
        End If

        ' Dir1 to Dir3 must be indexable 3×3 matrices when GetDirs is set, because some branches
        ' write single entries into them instead of replacing them.
        If GetDirs Then
            If s1 = s2 And s2 = s3 Then
                Dir1(2, 2) = 1
                Dir2(1, 1) = 1
                Dir3(0, 0) = 1
            Else
                Dim a As New DenseMatrix(3, 3)
                a(0, 0) = s(0, 0)
                a(1, 1) = s(1, 0)
                a(2, 2) = s(2, 0)
                a(1, 2) = s(3, 0)
                a(2, 1) = s(3, 0)
                a(0, 2) = s(4, 0)
                a(2, 0) = s(4, 0)
                a(0, 1) = s(5, 0)
                a(1, 0) = s(5, 0)

                ' The denominator 3s² − 2I1·s + I2 is the cubic's derivative at the root, equal to
                ' (s_i − s_j)(s_i − s_k). It vanishes at a repeated root, so only the lone root of
                ' a double pair gets a projection, and the other two outputs get one unit diagonal
                ' entry each.
                If s1 = s2 Then
                    ' Eigenprojection of a for root s_i: (a - s_j I)(a - s_k
                    ' I)/((s_i-s_j)(s_i-s_k)), with s_j+s_k = I1-s_i and s_j*s_k = I2-s_i*(I1-s_i).
                    Dir3 = 1 / (3 * s3 ^ 2 - 2 * I1 * s3 + I2) * ((a * a) - (I1 - s3) * a + (I2 - s3 * (I1 - s3)) * ConstantValues.IdentityV3)
                    Dir1(2, 2) = 1
                    Dir2(1, 1) = 1
                ElseIf s1 = s3 Then
                    Dir2 = 1 / (3 * s2 ^ 2 - 2 * I1 * s2 + I2) * ((a * a) - (I1 - s2) * a + (I2 - s2 * (I1 - s2)) * ConstantValues.IdentityV3)
                    Dir1(2, 2) = 1
                    Dir3(0, 0) = 1
                ElseIf s3 = s2 Then
                    Dir1 = 1 / (3 * s1 ^ 2 - 2 * I1 * s1 + I2) * ((a * a) - (I1 - s1) * a + (I2 - s1 * (I1 - s1)) * ConstantValues.IdentityV3)
                    Dir2(1, 1) = 1
                    Dir3(0, 0) = 1
                Else
                    Dir1 = 1 / (3 * s1 ^ 2 - 2 * I1 * s1 + I2) * ((a * a) - (I1 - s1) * a + (I2 - s1 * (I1 - s1)) * ConstantValues.IdentityV3)
                    Dir2 = 1 / (3 * s2 ^ 2 - 2 * I1 * s2 + I2) * ((a * a) - (I1 - s2) * a + (I2 - s2 * (I1 - s2)) * ConstantValues.IdentityV3)
                    Dir3 = 1 / (3 * s3 ^ 2 - 2 * I1 * s3 + I2) * ((a * a) - (I1 - s3) * a + (I2 - s3 * (I1 - s3)) * ConstantValues.IdentityV3)
                End If
            End If
        End If

    End Sub


End Class
