' Computes the ultimate bearing pressure of a footing as c·Nc·Sc·Dc + q·Nq·Sq·dq +
' 0.5·g·B·Ng·Sg·Dg, with qU picking one of three factor sets by an equation code. The Meyerhoff
' and Hansen sets share the Vesic Nq and Nc and the Meyerhoff shape and depth factors, and differ
' only in Ng. The Vesic set takes its shape factors from a shape code. Every helper that takes
' both plan dimensions re-orders them itself, so callers may pass them either way round.
' Nc_Footing_SKempton is a separate Nc rule capped at 9 that qU does not call.
Option Explicit On

Module MOD_BearingCapacityFactors
    Public Class BearingCapacityFactors
        ''' <summary>
        ''' Shape codes read by the Vesic shape factors: only Shape_Rect and Shape_CIRC change Sc
        ''' and Sq, while Sg also gives 0.6 to the triangle, hexagon and octagon codes; Shape_USER
        ''' and any other value leave all three at 1.
        ''' </summary>
        Public Const Shape_Rect As Integer = 0
        Public Const Shape_CIRC As Integer = 1
        Public Const Shape_TRIANGLE As Integer = 2
        Public Const Shape_HEX As Integer = 3
        Public Const Shape_OCT As Integer = 4
        Public Const Shape_USER As Integer = 5 'UES CROSS SETION OF HP
        ''' <summary>
        ''' Equation codes for qU; any other value matches no Case, so every N, shape and depth
        ''' factor stays 1 and qU returns c + q + 0.5·g·B1.
        ''' </summary>
        Public Const EQUATION_MEYERHOFF As Integer = 3
        Public Const EQUATION_HANSEN As Integer = 1
        Public Const EQUATION_VESIC = 0
        'PAY ATTENTION B IS THE SMALLER DIMENSION

        Public Shared Function qU(ByRef EQUATION As Integer, ByRef SHAPE As Integer, ByRef PHIrad As Double, ByRef c As Double, ByRef g As Double, ByRef q As Double, ByRef B2 As Double, ByRef L2 As Double, ByRef D As Double) As Double



            ' B1 becomes the smaller and L1 the larger plan dimension, so B2 and L2 may arrive in
            ' either order; B1 is also the width used in the g term.
            Dim B1, L1 As Double
            B1 = Math.Min(B2, L2)
            L1 = Math.Max(B2, L2)
            ' Every factor starts at 1 so an unmatched equation code leaves neutral multipliers
            ' instead of zeros.
            Dim Nq As Double = 1
            Dim Nc As Double = 1
            Dim Ng As Double = 1
            Dim Sc As Double = 1
            Dim Sq As Double = 1
            Dim Sg As Double = 1
            Dim Dc As Double = 1
            Dim dq As Double = 1
            Dim Dg As Double = 1

            Dim kP1, kP2 As Double
            Dim PHIdeg As Double
            ' The Meyerhoff shape and depth helpers take degrees for their 10-degree cutoff, while
            ' the N factors use radians.
            PHIdeg = PHIrad * 180 / (Math.PI)

            Select Case EQUATION
                Case EQUATION_MEYERHOFF
                    Nq = Meyerhoff_Nq(PHIrad)
                    Nc = Meyerhoff_Nc(PHIrad)
                    Ng = Meyerhoff_Ng(PHIrad, Nq)
                    ' The one kP1 from MODsoils.Rankine_Kp feeds all six Meyerhoff shape and depth
                    ' factors, and Ng is built from the Nq computed just above.
                    kP1 = MODsoils.Rankine_Kp(PHIrad, True)
                    Sc = Meyerhoff_Sc(kP1, B1, L1)
                    Sq = Meyerhoff_Sq(PHIdeg, kP1, B1, L1)
                    Sg = Meyerhoff_Sg(PHIdeg, kP1, B1, L1)
                    Dc = Meyerhoff_Dc(kP1, B1, L1, D)
                    dq = Meyerhoff_dq(PHIdeg, kP1, B1, L1, D)
                    Dg = Meyerhoff_Dg(PHIdeg, kP1, B1, L1, D)

                ' Hansen differs from Meyerhoff only in Ng (1.8·(Nq−1)·tan φ instead of (Nq−1)·tan
                ' 1.4φ); Nq, Nc and every shape and depth factor are the same.
                Case EQUATION_HANSEN
                    Nq = Hansen_Nq(PHIrad)
                    Nc = Hansen_Nc(PHIrad)
                    Ng = Hansen_Ng(PHIrad)
                    kP2 = MODsoils.Rankine_Kp(PHIrad, True)
                    Sc = Meyerhoff_Sc(kP2, B1, L1)
                    Sq = Meyerhoff_Sq(PHIdeg, kP2, B1, L1)
                    Sg = Meyerhoff_Sg(PHIdeg, kP2, B1, L1)
                    Dc = Meyerhoff_Dc(kP2, B1, L1, D)
                    dq = Meyerhoff_dq(PHIdeg, kP2, B1, L1, D)
                    Dg = Meyerhoff_Dg(PHIdeg, kP2, B1, L1, D)

                ' Vesic shape factors depend on SHAPE, depth factors only on D/B1, and Dg is fixed
                ' at 1, so depth never raises the g term.
                Case EQUATION_VESIC
                    Nq = Vesic_Nq(PHIrad)
                    Nc = Vesic_Nc(PHIrad)
                    Ng = Vesic_Ng(PHIrad)
                    Sc = Vesic_Sc(SHAPE, B1, L1, Nq, Nc, PHIrad)
                    Sq = Vesic_Sq(SHAPE, B1, L1, Nq, Nc, PHIrad)
                    Sg = Vesic_Sg(SHAPE, B1, L1, Nq, Nc, PHIrad)


                    Dc = Vesic_Dc(D, B1)
                    dq = Vesic_Dq(D, B1, PHIrad)
                    Dg = Vesic_Dg()
            End Select

            Dim CalcUlt As Double
            ' Vesic, rectangle 1 by 2, φ 30°, c 0, q 10, g 18, D 1: Sq = 1.29, dq = 1 +
            ' 2·0.577·0.25 = 1.29, Ng = 22.4, Sg = 0.8, so 10·18.40·1.29·1.29 + 0.5·18·1·22.4·0.8
            ' ≈ 306 + 161 = 467.
            CalcUlt = c * Nc * Sc * Dc + q * Nq * Sq * dq + 0.5 * g * B1 * Ng * Sg * Dg
            Return CalcUlt
        End Function

        ''' <summary>
        ''' Meyerhoff, Hansen and Vesic share one Nq and one Nc expression; these Meyerhoff and
        ''' Hansen versions just forward to the Vesic ones.
        ''' </summary>
        Public Shared Function Meyerhoff_Nq(ByRef PHIrad As Double) As Double
            Return Vesic_Nq(PHIrad)
        End Function

        Public Shared Function Meyerhoff_Nc(ByRef PHIrad As Double) As Double
            Return Vesic_Nc(PHIrad)
        End Function

        ''' <summary>
        ''' Nq comes from the caller rather than being recomputed, so it must be the Nq for the same
        ''' PHIrad.
        ''' </summary>
        Public Shared Function Meyerhoff_Ng(ByRef PHIrad As Double, ByRef Nq As Double) As Double
            ' At phi 30, (18.40 - 1) * tan 42 = 15.67.
            Return (Nq - 1) * Math.Tan(1.4 * PHIrad)
        End Function

        ''' <summary>
        ''' Df/B of 2.5 splits two rules: shallower footings scale 5 (IsRect) or 6 (otherwise) by
        ''' depth and by B/L, deeper ones use 7.5·(1 + 0.2·B/L) or a flat 9, and every result is
        ''' capped at 9. A negative depth counts as 0.
        ''' </summary>
        Public Shared Function Nc_Footing_SKempton(ByVal IsRect As Boolean, ByRef Df1 As Double, ByRef B1 As Double, ByRef L1 As Double) As Double
            Dim Nc As Double
            Dim B2, L2 As Double
            B2 = Math.Min(B1, L1)
            L2 = Math.Max(B1, L1)
            Dim Df2 As Double
            Df2 = Math.Max(Df1, 0)

            ' Square footing with Df/B = 1: rectangular gives 5·1.2·1.2 = 7.2, otherwise 6·1.2·1.2
            ' = 8.64; at Df/B = 2 the latter reaches 6·1.4·1.2 = 10.08 and is cut to 9.
            If Df2 / B2 < 2.5 Then
                If IsRect Then
                    Nc = 5 * (1 + 0.2 * Df2 / B2) * (1 + 0.2 * B2 / L2)
                Else
                    Nc = 6 * (1 + 0.2 * Df2 / B2) * (1 + 0.2 * B2 / L2)
                End If

                Nc = Math.Min(Nc, 9)
            Else
                If IsRect Then
                    ' A deep rectangle with B/L = 0.5 gives 7.5·1.1 = 8.25; only a square reaches
                    ' the cap of 9.
                    Nc = 7.5 * (1 + 0.2 * B2 / L2)
                    Nc = Math.Min(Nc, 9)
                Else
                    Nc = 9
                End If
            End If

            Nc_Footing_SKempton = Nc


        End Function

        ''' <summary>
        ''' Grows linearly with B/L: a square with Kp 3 gives 1 + 0.2·3 = 1.6, and a long strip
        ''' tends to 1. Unlike Sq and Sg there is no angle cutoff.
        ''' </summary>
        Public Shared Function Meyerhoff_Sc(ByRef Kp As Double, ByRef B1 As Double, ByRef L1 As Double) As Double
            Dim B2, L2 As Double
            B2 = Math.Min(L1, B1)
            L2 = Math.Max(L1, B1)
            Meyerhoff_Sc = 1 + 0.2 * Kp * B2 / L2

        End Function

        ''' <summary>
        ''' Below 10 degrees the factor is 1 whatever the geometry; above it a square with Kp 3
        ''' gives 1.3. Meyerhoff_Sg returns this same value.
        ''' </summary>
        Public Shared Function Meyerhoff_Sq(ByRef PHIdeg As Double, ByRef kP As Double, ByRef B1 As Double, ByRef L1 As Double) As Double
            If PHIdeg < 10 Then Return 1
            Dim B2, L2 As Double
            B2 = Math.Min(L1, B1)
            L2 = Math.Max(L1, B1)
            Meyerhoff_Sq = 1 + 0.1 * kP * B2 / L2

        End Function

        Public Shared Function Meyerhoff_Sg(ByRef PHIdeg As Double, ByRef kP As Double, ByRef B1 As Double, ByRef L1 As Double) As Double
            Return Meyerhoff_Sq(PHIdeg, kP, B1, L1)
        End Function

        ''' <summary>
        ''' Depth factor from D over the smaller dimension: Kp 3 and D/B 1 give 1 + 0.2·1.732 =
        ''' 1.35, with no angle cutoff and no cap on D/B.
        ''' </summary>
        Public Shared Function Meyerhoff_Dc(ByRef Kp As Double, ByRef B1 As Double, ByRef L1 As Double, ByRef D As Double) As Double
            Dim B2, L2 As Double
            B2 = Math.Min(L1, B1)
            L2 = Math.Max(L1, B1)
            Meyerhoff_Dc = 1 + 0.2 * Math.Sqrt(Kp) * D / B2
        End Function

        ''' <summary>
        ''' Half the slope of Dc, and 1 below 10 degrees; Meyerhoff_dq returns this same value, so
        ''' dq equals Dg in the Meyerhoff and Hansen branches of qU.
        ''' </summary>
        Public Shared Function Meyerhoff_Dg(ByRef PHIdeg As Double, ByRef kP As Double, ByRef B1 As Double, ByRef L1 As Double, ByRef D As Double) As Double
            If PHIdeg < 10 Then Return 1
            Dim B2, L2 As Double
            B2 = Math.Min(L1, B1)
            L2 = Math.Max(L1, B1)
            Meyerhoff_Dg = 1 + 0.1 * Math.Sqrt(kP) * D / B2
        End Function
        Public Shared Function Meyerhoff_dq(ByRef PHIdeg As Double, ByRef kP As Double, ByRef B1 As Double, ByRef L1 As Double, ByRef D As Double) As Double
            Return Meyerhoff_Dg(PHIdeg, kP, B1, L1, D)
        End Function

        Public Shared Function Hansen_Nq(ByRef PHIrad As Double) As Double
            Return Vesic_Nq(PHIrad)
        End Function
        Public Shared Function Hansen_Nc(ByRef PHIrad As Double) As Double
            Return Vesic_Nc(PHIrad)
        End Function
        Public Shared Function Hansen_Ng(ByRef PHIrad As Double) As Double
            Dim Nq As Double
            Nq = Hansen_Nq(PHIrad)
            ' At phi 30, 1.8 * 17.40 * 0.577 = 18.1.
            Hansen_Ng = 1.8 * (Nq - 1) * Math.Tan(PHIrad)
        End Function

        Public Shared Function Vesic_Nq(ByRef PHIrad As Double) As Double
            ' At phi 30, e^(pi * 0.577) * tan^2 60 = 6.13 * 3 = 18.40; at phi 0 it is 1.
            Vesic_Nq = Math.E ^ (Math.PI * Math.Tan(PHIrad)) * Math.Tan(Math.PI / 4 + PHIrad / 2) ^ 2
        End Function
        ''' <summary>
        ''' At exactly zero it returns 9, since tan 0 would give 0/0; any nonzero angle, however
        ''' small, goes through (Nq − 1)/tan φ, e.g. 30.14 at 30 degrees.
        ''' </summary>
        Public Shared Function Vesic_Nc(ByRef PHIrad As Double) As Double
            If PHIrad = 0.0 Then Return 9
            Vesic_Nc = (Vesic_Nq(PHIrad) - 1) / Math.Tan(PHIrad)
        End Function

        Public Shared Function Vesic_Ng(ByRef PHIrad As Double) As Double
            ' At phi 30, 2 * 19.40 * 0.577 = 22.4.
            Vesic_Ng = 2 * (Vesic_Nq(PHIrad) + 1) * Math.Tan(PHIrad)
        End Function

        Public Shared Function Vesic_Sc(ByRef SHAPE As Integer, ByRef B1 As Double, ByRef L1 As Double, ByRef Nq As Double, ByRef Nc As Double, ByRef PHIrad As Double) As Double
            ' returns Circular or Squared footing

            Vesic_Sc = 1

            Dim B2, L2 As Double
            B2 = Math.Min(B1, L1)
            L2 = Math.Max(B1, L1)
            ' The ratio puts the smaller dimension on top, so it lies in (0, 1] for positive
            ' sizes.
            Select Case SHAPE
                Case Shape_Rect
                    ' Rectangle, B/L = 0.5, phi 30: 1 + 0.5 * 18.40 / 30.14 = 1.31. Shapes other
                    ' than Rect and Circ stay at 1.
                    Vesic_Sc = 1 + (B2 / L2) * (Nq / Nc)
                Case Shape_CIRC
                    Vesic_Sc = 1 + (Nq / Nc)
            End Select

        End Function
        Public Shared Function Vesic_Sq(ByRef SHAPE As Integer, ByRef B1 As Double, ByRef L1 As Double, ByRef Nq As Double, ByRef Nc As Double, ByRef PHIrad As Double) As Double
            ' returns Circular or Squared footing
            Vesic_Sq = 1

            Dim B2, L2 As Double
            B2 = Math.Min(B1, L1)
            L2 = Math.Max(B1, L1)
            ' A rectangle with B/L 0.5 at 30 degrees gives 1 + 0.5·0.577 = 1.29, and a circle gets
            ' the full 1 + tan φ = 1.58.
            Select Case SHAPE
                Case Shape_Rect
                    Vesic_Sq = 1 + (B2 / L2) * (Math.Tan(PHIrad))
                Case Shape_CIRC
                    Vesic_Sq = 1 + (Math.Tan(PHIrad))
            End Select

        End Function

        Public Shared Function Vesic_Sg(ByRef SHAPE As Integer, ByRef B1 As Double, ByRef L1 As Double, ByRef Nq As Double, ByRef Nc As Double, ByRef PHIrad As Double) As Double
            ' returns Circular or Squared footing
            Vesic_Sg = 1

            Dim B2, L2 As Double
            B2 = Math.Min(B1, L1)
            L2 = Math.Max(B1, L1)
            ' A square rectangle (B/L 1) gives 0.6, the same fixed value as the circle and the
            ' three polygon codes; B/L 0.5 gives 0.8.
            Select Case SHAPE
                Case Shape_Rect
                    Vesic_Sg = 1 - 0.4 * (B2 / L2)
                Case Shape_CIRC, Shape_HEX, Shape_OCT, Shape_TRIANGLE
                    Vesic_Sg = 0.6
            End Select

        End Function
        ''' <summary>
        ''' Grows without limit with D/B, e.g. D/B 2 gives 1.8; qU passes its B1, the smaller
        ''' dimension, as B.
        ''' </summary>
        Public Shared Function Vesic_Dc(ByRef D As Double, ByRef B As Double) As Double
            Return (1 + 0.4 * D / B)
        End Function
        ''' <summary>
        ''' At 30 degrees (1 − sin φ)² = 0.25, so dq = 1 + 0.289·D/B; at φ = 0 it is 1.
        ''' </summary>
        Public Shared Function Vesic_Dq(ByRef D As Double, ByRef B As Double, ByRef PHIrad As Double) As Double
            Return (1 + 2 * Math.Tan(PHIrad) * ((1 - Math.Sin(PHIrad)) ^ 2) * (D / B))
        End Function
        Public Shared Function Vesic_Dg() As Double
            Return (1)
        End Function
    End Class

End Module
