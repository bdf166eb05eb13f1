' One-dimensional spring force law. The elastic trial Pn + Kur·du is checked first against a
' hardening limit ±Po_hard, which grows when exceeded, with the excess taken at slope Kv. The
' result is then clipped so it is neither above Pa nor below Pp. getF stores the result in the
' trial fields Pntemp and Po_hardtemp and returns it shifted by P_Ko; update commits both.
Imports System.Math

Public Class uniaxialLawParatie
    Inherits uniaxialLaw
    Public Pa As Double
    Public Pp As Double
    Public P_Ko As Double
    Public Kur As Double
    Public Kv As Double
    ''' <summary>
    ''' Starts at zero, so the first nonzero increment already counts as passing the hardening
    ''' limit.
    ''' </summary>
    Private Po_hard As Double
    Private Po_hardtemp As Double
    Public Pn As Double = 0
    Public Pntemp As Double = 0

    Public Sub New(ByVal matid As Integer, ByVal Pa_Pko As Double, ByVal Pp_Pko As Double, ByVal P_Ko As Double, ByVal Kur As Double, ByVal Kv As Double)
        MATid = matid

        Pa = Pa_Pko
        Pp = Pp_Pko
        Me.P_Ko = P_Ko
        Me.Kur = Kur
        Me.Kv = Kv
    End Sub
    Public Overrides Function copyMe()
        Return New uniaxialLawParatie(MATid, Pa, Pp, P_Ko, Kur, Kv) With {.MATid = MATid}
    End Function
    Public Overrides Function getF(ByRef du As Double) As Double
        Dim Pntrial As Double = Pn + Kur * du
        Po_hardtemp = Po_hard
        If isYielding_Hardening(Pntrial) = True Then
            Pntemp = returnHardening(Pntrial, du)
            If isYielding_Ultimate(Pntemp) = True Then
                Pntemp = returnUltimate(Pntrial, du)
            End If
        ElseIf isYielding_Ultimate(Pntrial) = True Then
            Pntemp = returnUltimate(Pntrial, du)
        Else
            Pntemp = Pntrial
        End If
        ' P_Ko is added only to the returned force; Pn stays measured from it.
        Return Pntemp + P_Ko
    End Function
    Public Function isYielding_Hardening(ByRef P As Double) As Boolean
        If Abs(P) <= Po_hard Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Splits the increment at the limit. With Pn = 0, Po_hard = 10, Kur = 100, Kv = 10 and du =
    ''' 0.2, the trial 20 exceeds 10, the elastic share 10/100 = 0.1 reaches the limit, and the
    ''' remaining 0.1 adds 10·0.1, giving 11, which also becomes the new limit. When Pn already sits
    ''' on the limit on the trial's side, the whole increment is taken at Kv.
    ''' </summary>
    Public Function returnHardening(ByRef Pntrial As Double, ByRef du As Double) As Double
        Po_hardtemp = Max(Po_hard, Abs(Pn + Kv * du))
        Dim correction As Double = 0.0
        Dim Psig As Double = Pn
        Dim Pmax As Double = Po_hard

        If Abs(Sign(Pntrial) * Pmax - Psig) > 0.00000001 Then
            'Compression along positive axis
            Dim dee_corrected As Double = du - (Sign(Pntrial) * Po_hard - Pn) / Kur
            correction = Pn + (Sign(Pntrial) * Po_hard - Pn) + Kv * dee_corrected
        Else
            'Return New stress
            correction = Pn + Kv * du
        End If
        Po_hardtemp = Max(Po_hard, Abs(correction))
        Return correction
    End Function
    ''' <summary>
    ''' Performs the same steps as returnHardening.
    ''' </summary>
    Public Function returnHardening2(ByRef Pntrial As Double, ByRef du As Double) As Double
        Po_hardtemp = Max(Po_hard, Abs(Pn + Kv * du))
        Dim correction As Double = 0.0
        Dim Psig As Double = Pn
        Dim Pmax As Double = Po_hard

        If Abs(Sign(Pntrial) * Pmax - Psig) > 0.00000001 Then
            'Compression along positive axis
            Dim dee_corrected As Double = du - (Sign(Pntrial) * Po_hard - Pn) / Kur
            correction = Pn + (Sign(Pntrial) * Po_hard - Pn) + Kv * dee_corrected
        Else
            'Return New stress
            correction = Pn + Kv * du
        End If
        Po_hardtemp = Max(Po_hard, Abs(correction))
        Return correction
    End Function
    Public Function isYielding_Ultimate(ByRef P As Double) As Boolean
        If P > Pa Then
            Return True
        ElseIf P < Pp Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Clips the given force to the range from Pp to Pa.
    ''' </summary>
    Public Function returnUltimate(ByRef Pntrial As Double, ByRef du As Double) As Double
        If Pntrial > Pa Then
            Return Pa
        ElseIf Pntrial < Pp Then
            Return Pp
        Else
            Return Pntrial
        End If
    End Function
    Public Overrides Function getKel() As Double
        Return Kur
    End Function
    ''' <summary>
    ''' Always returns Kur, whatever branch getF took.
    ''' </summary>
    Public Overrides Function getK(ByRef du As Double) As Double
        Return Kur
    End Function
    Public Overrides Sub update()
        Pn = Pntemp
        Po_hard = Po_hardtemp
    End Sub
End Class
