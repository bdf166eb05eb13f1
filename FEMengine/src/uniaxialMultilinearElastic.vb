''' <summary>
''' Models a nonlinear elastic spring whose force follows a piecewise-linear curve through the (U,
''' P) points, with straight-line extrapolation beyond U(0) and U.Last. getF and getK evaluate at
''' the committed displacement Uo plus an increment. getF stores that trial displacement in Uotemp
''' and update commits it, so force depends only on the total displacement, not on the path taken.
''' </summary>
Public Class uniaxialMultilinearElastic
    Inherits uniaxialLaw
    Public P() As Double
    Public U() As Double
    Public Kel As Double
    Public Uo As Double = 0
    Public Uotemp As Double = 0
    Public Sub New(ByRef matid As Integer, ByRef U() As Double, ByRef F() As Double)
        MyBase.new()
        Me.MATid = matid
        ReDim Me.U(U.GetUpperBound(0))
        ReDim P(F.GetUpperBound(0))
        For i As Integer = 0 To U.GetUpperBound(0)
            Me.U(i) = U(i)
            P(i) = F(i)
        Next
        Call CalcKel()
    End Sub
    ''' <summary>
    ''' Kel is the steepest slope among segments whose ends bracket zero; e.g. U={-1,0,1},
    ''' P={-10,0,20} gives slopes 10 and 20, so Kel=20. If no segment brackets zero, S stays empty
    ''' and S(0) throws.
    ''' </summary>
    Sub CalcKel()
        Dim S As New List(Of Double)
        For i As Integer = 0 To U.Count - 2
            If 0.0# >= U(i) And 0.0# <= U(i + 1) Then
                S.Add((P(i + 1) - P(i)) / (U(i + 1) - U(i)))
            End If
        Next
        Kel = S(0)
        For i As Integer = 1 To S.Count - 1
            Kel = Math.Max(Kel, S(i))
        Next
    End Sub

    Overrides Function copyMe() As Object
        Dim UE As New uniaxialMultilinearElastic(MATid, U, P)
        UE.MATid = MATid
        Return UE
    End Function
    Overrides Function getF(ByRef du As Double) As Double
        Uotemp = Uo + du
        Return getP(Uotemp)
    End Function
    ''' <summary>
    ''' Inside the range the first segment containing Uc is used, so a breakpoint takes the left
    ''' segment's line; with the example above, getP(1.5) extrapolates to 20+0.5*20=30.
    ''' </summary>
    Function getP(ByRef Uc As Double)
        Dim p1 As Object
        If Uc < U(0) Then
            p1 = P(0) + (Uc - U(0)) * (P(0) - P(1)) / (U(0) - U(1))
        ElseIf Uc > U.Last() Then
            p1 = P.Last() + (Uc - U.Last()) * (P.Last() - P(P.Count - 2)) / (U.Last() - U(P.Count - 2))
        Else
            For i As Integer = 0 To U.Count - 2
                If (Uc >= U(i) And Uc <= U(i + 1)) Then
                    p1 = P(i) + (Uc - U(i)) * (P(i + 1) - P(i)) / (U(i + 1) - U(i))

                    Return p1
                End If
            Next
            p1 = -1 'error
        End If
        Return p1
    End Function
    Overrides Function getKel() As Double
        Return Me.Kel
    End Function
    ''' <summary>
    ''' Returns the slope only and sets no trial state, so update commits the displacement from the
    ''' last getF call.
    ''' </summary>
    Overrides Function getK(ByRef du As Double) As Double
        If Me.Uo + du < U(0) Then
            Return (P(1) - P(0)) / (U(1) - U(0))
        ElseIf Me.Uo + du > U.Last() Then
            Return (P.Last() - P(P.Count - 2)) / (U.Last() - U(P.Count - 2))
        Else
            For i As Integer = 0 To U.Count - 2
                If (Me.Uo + du >= U(i) And Me.Uo + du <= U(i + 1)) Then
                    Return (P(i + 1) - P(i)) / (U(i + 1) - U(i))
                End If
            Next
        End If

        Return Me.Kel
    End Function
    Overrides Sub update()
        Me.Uo = Uotemp
    End Sub
End Class
