''' <summary>
''' Computes the ultimate bearing capacity of a footing with a general bearing-capacity sum.
''' BearingCapacity.GeneralBearingCapacity takes a method code and picks matching bearing-capacity
''' factors (Nc, Nq, Ng), shape factors and depth factors. It then multiplies each factor set into a
''' cohesion term, a surcharge term and a unit-weight term. The Meyerhoff and Hansen paths share the
''' Meyerhoff shape and depth helpers and a Rankine passive coefficient from EarthPressure. The
''' Vesic path uses its own helpers, which depend on a shape code. Numeric constants all come from
''' BinaryResources lookups.
''' </summary>
Module FoundationMath

    ''' <summary>
    ''' Holds integer method codes and shared factor functions. None of the ByRef parameters is
    ''' assigned in this class, so callers' variables keep their values.
    ''' </summary>
    Public Class BearingCapacity
        Public Const VesicMethod As Integer = 0
        Public Const HansenMethod As Integer = 1
        Public Const CodeTwo As Integer = 2
        Public Const MeyerhoffMethod As Integer = 3
        Public Const CodeFour As Integer = 4
        Public Const CodeFive As Integer = 5

        ''' <summary>
        ''' These duplicate the values of VesicMethod, HansenMethod and MeyerhoffMethod above.
        ''' GeneralBearingCapacity switches on these names.
        ''' </summary>
        Public Const MeyerhoffCode As Integer = 3
        Public Const HansenCode As Integer = 1
        Public Const VesicCode As Integer = 0

        ''' <summary>
        ''' Only the Vesic branch reads shape. Codes CodeTwo, CodeFour and CodeFive match no Case,
        ''' so every factor keeps the initial value assigned before the Select Case.
        ''' </summary>
        Public Shared Function GeneralBearingCapacity(ByRef method As Integer, ByRef shape As Integer, ByRef phi As Double, ByRef cohesion As Double, ByRef unitWeight As Double, ByRef surcharge As Double, ByRef width As Double, ByRef length As Double, ByRef depth As Double) As Double

            Dim nq, nc, ng As Double
            ' The footing's smaller side acts as the width for every factor and for the
            ' unit-weight term. For width 3 and length 2, minSide is 2 and maxSide is 3, so
            ' argument order does not matter.
            Dim minSide As Double = Math.Min(width, length)
            Dim maxSide As Double = Math.Max(width, length)
            ' All nine factors start at the same resource constant. This gives unmatched method
            ' codes, and any factor a branch does not set, a defined value.
            nq = BinaryResources.GetDouble(9)
            nc = BinaryResources.GetDouble(9)
            ng = BinaryResources.GetDouble(9)
            Dim sc, sq, sg, dc, dq, dg As Double
            sc = BinaryResources.GetDouble(9)
            sq = BinaryResources.GetDouble(9)
            sg = BinaryResources.GetDouble(9)
            dc = BinaryResources.GetDouble(9)
            dq = BinaryResources.GetDouble(9)
            dg = BinaryResources.GetDouble(9)
            ' phi goes straight into Tan and Sin in the helpers. phiDeg is phi rescaled by a ratio
            ' of two resource constants, and only Meyerhoff_Sq and Meyerhoff_Dg read it, as a
            ' threshold test.
            Dim phiDeg As Double = phi * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
            Select Case method
                Case MeyerhoffCode
                    nq = Meyerhoff_Nq(phi)
                    nc = Meyerhoff_Nc(phi)
                    ng = Meyerhoff_Ng(phi, nq)
                    ' The passive coefficient feeds every Meyerhoff shape and depth factor. The
                    ' Boolean flag is built from a resource integer.
                    Dim kp As Double = EarthPressure.Rankine_Kp(phi, CBool(BinaryResources.GetInt(0)))
                    sc = Meyerhoff_Sc(kp, minSide, maxSide)
                    sq = Meyerhoff_Sq(phiDeg, kp, minSide, maxSide)
                    sg = Meyerhoff_Sg(phiDeg, kp, minSide, maxSide)
                    dc = Meyerhoff_Dc(kp, minSide, maxSide, depth)
                    dq = Meyerhoff_dq(phiDeg, kp, minSide, maxSide, depth)
                    dg = Meyerhoff_Dg(phiDeg, kp, minSide, maxSide, depth)
                ' Hansen gets its own Nq, Nc and Ng, but reuses the Meyerhoff shape and depth
                ' factors unchanged, including the same kp call.
                Case HansenCode
                    nq = Hansen_Nq(phi)
                    nc = Hansen_Nc(phi)
                    ng = Hansen_Ng(phi)
                    Dim kp As Double = EarthPressure.Rankine_Kp(phi, CBool(BinaryResources.GetInt(0)))
                    sc = Meyerhoff_Sc(kp, minSide, maxSide)
                    sq = Meyerhoff_Sq(phiDeg, kp, minSide, maxSide)
                    sg = Meyerhoff_Sg(phiDeg, kp, minSide, maxSide)
                    dc = Meyerhoff_Dc(kp, minSide, maxSide, depth)
                    dq = Meyerhoff_dq(phiDeg, kp, minSide, maxSide, depth)
                    dg = Meyerhoff_Dg(phiDeg, kp, minSide, maxSide, depth)
                Case VesicCode
                    nq = Vesic_Nq(phi)
                    nc = Vesic_Nc(phi)
                    ng = Vesic_Ng(phi)
                    ' Vesic shape factors need nq and nc, so they must be computed after those two
                    ' lines above.
                    sc = Vesic_Sc(shape, minSide, maxSide, nq, nc, phi)
                    sq = Vesic_Sq(shape, minSide, maxSide, nq, nc, phi)
                    sg = Vesic_Sg(shape, minSide, maxSide, nq, nc, phi)
                    ' Vesic depth factors are passed minSide as the width, so depth is normalised
                    ' by the smaller side.
                    dc = Vesic_Dc(depth, minSide)
                    dq = Vesic_Dq(depth, minSide, phi)
                    dg = Vesic_Dg()
            End Select
            ' The sum has three terms: cohesion × Nc × sc × dc, surcharge × Nq × sq × dq, and a
            ' resource constant × unitWeight × minSide × Ng × sg × dg.
            Return cohesion * nc * sc * dc + surcharge * nq * sq * dq + BinaryResources.GetDouble(17) * unitWeight * minSide * ng * sg * dg

        End Function

        Public Shared Function Meyerhoff_Nq(ByRef phi As Double) As Double
            Meyerhoff_Nq = Vesic_Nq(phi)
        End Function
        Public Shared Function Meyerhoff_Nc(ByRef phi As Double) As Double
            Meyerhoff_Nc = Vesic_Nc(phi)
        End Function
        ''' <summary>
        ''' Unlike Hansen_Ng and Vesic_Ng, this takes nq from the caller instead of recomputing it,
        ''' so the caller must pass the Nq for the same phi.
        ''' </summary>
        Public Shared Function Meyerhoff_Ng(ByRef phi As Double, ByRef nq As Double) As Double
            Meyerhoff_Ng = (nq - BinaryResources.GetDouble(9)) * Math.Tan(BinaryResources.GetDouble(52) * phi)
        End Function

        ''' <summary>
        ''' Returns an Nc value from embedment ratio and plan proportions. It does not depend on
        ''' phi, and every branch that can grow is capped at the resource constant used as the upper
        ''' limit.
        ''' </summary>
        Public Shared Function Nc_Footing_SKempton(isSquare As Boolean, ByRef depth As Double, ByRef side1 As Double, ByRef side2 As Double) As Double
            Dim nc As Double
            Dim minSide As Double = Math.Min(side1, side2)
            Dim maxSide As Double = Math.Max(side1, side2)
            Dim embedDepth As Double
            ' Embedment depth is raised to at least a resource floor before it is divided by the
            ' smaller side.
            embedDepth = Math.Max(depth, BinaryResources.GetDouble(8))
            ' A zero minSide makes the ratio infinite or NaN. Both compare False, so such input
            ' falls to the Else branch.
            If embedDepth / minSide < BinaryResources.GetDouble(101) Then
                If isSquare Then
                    nc = BinaryResources.GetDouble(60) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * embedDepth / minSide) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * minSide / maxSide)
                Else
                    nc = BinaryResources.GetDouble(92) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * embedDepth / minSide) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * minSide / maxSide)
                End If
                ' Caps the shallow result at the same constant that the deep rectangular case
                ' returns outright.
                nc = System.Math.Min(nc, BinaryResources.GetDouble(690))
            Else
                If isSquare Then
                    nc = BinaryResources.GetDouble(245) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * minSide / maxSide)
                    nc = System.Math.Min(nc, BinaryResources.GetDouble(690))
                Else
                    ' In the deep branch, non-square footings ignore side proportions entirely.
                    nc = BinaryResources.GetDouble(690)
                End If
            End If

            Nc_Footing_SKempton = nc
        End Function
        ''' <summary>
        ''' The side ratio runs from near 0 for a long strip to 1 for a square. For sides 2 and 4 it
        ''' is 0.5, which scales the kp term.
        ''' </summary>
        Public Shared Function Meyerhoff_Sc(ByRef kp As Double, ByRef side1 As Double, ByRef side2 As Double) As Double
            Dim minSide As Double = Math.Min(side2, side1)
            Dim maxSide As Double = Math.Max(side2, side1)
            Meyerhoff_Sc = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * kp * minSide / maxSide
        End Function
        Public Shared Function Meyerhoff_Sq(ByRef phiDeg As Double, ByRef kp As Double, ByRef side1 As Double, ByRef side2 As Double) As Double
            ' Below the phiDeg threshold, the factor is fixed at the base constant and kp and the
            ' sides are ignored.
            If phiDeg < BinaryResources.GetDouble(85) Then
                Meyerhoff_Sq = BinaryResources.GetDouble(9)
            Else
                Dim minSide As Double = Math.Min(side2, side1)
                Dim maxSide As Double = Math.Max(side2, side1)
                Meyerhoff_Sq = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(16) * kp * minSide / maxSide
            End If
        End Function
        ''' <summary>
        ''' The unit-weight shape factor is defined to equal the surcharge shape factor.
        ''' </summary>
        Public Shared Function Meyerhoff_Sg(ByRef phiDeg As Double, ByRef kp As Double, ByRef side1 As Double, ByRef side2 As Double) As Double
            Meyerhoff_Sg = Meyerhoff_Sq(phiDeg, kp, side1, side2)
        End Function
        ''' <summary>
        ''' depth is divided by the smaller side, with the square root of kp as a multiplier.
        ''' maxSide plays no part in the result.
        ''' </summary>
        Public Shared Function Meyerhoff_Dc(ByRef kp As Double, ByRef side1 As Double, ByRef side2 As Double, ByRef depth As Double) As Double
            Dim minSide As Double = Math.Min(side2, side1)
            Dim maxSide As Double = Math.Max(side2, side1)
            Meyerhoff_Dc = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * Math.Sqrt(kp) * depth / minSide
        End Function
        ''' <summary>
        ''' This uses the same phiDeg threshold as Meyerhoff_Sq, giving the base constant for low
        ''' friction angles.
        ''' </summary>
        Public Shared Function Meyerhoff_Dg(ByRef phiDeg As Double, ByRef kp As Double, ByRef side1 As Double, ByRef side2 As Double, ByRef depth As Double) As Double
            If phiDeg < BinaryResources.GetDouble(85) Then
                Meyerhoff_Dg = BinaryResources.GetDouble(9)
            Else
                Dim minSide As Double = Math.Min(side2, side1)
                Dim maxSide As Double = Math.Max(side2, side1)
                Meyerhoff_Dg = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(16) * Math.Sqrt(kp) * depth / minSide
            End If
        End Function
        ''' <summary>
        ''' The surcharge depth factor is defined to equal Meyerhoff_Dg.
        ''' </summary>
        Public Shared Function Meyerhoff_dq(ByRef phiDeg As Double, ByRef kp As Double, ByRef side1 As Double, ByRef side2 As Double, ByRef depth As Double) As Double
            Meyerhoff_dq = Meyerhoff_Dg(phiDeg, kp, side1, side2, depth)
        End Function

        Public Shared Function Hansen_Nq(ByRef phi As Double) As Double
            Hansen_Nq = Vesic_Nq(phi)
        End Function
        Public Shared Function Hansen_Nc(ByRef phi As Double) As Double
            Hansen_Nc = Vesic_Nc(phi)
        End Function
        ''' <summary>
        ''' Recomputes Nq from phi, then scales (Nq − constant) × tan(phi) by a Hansen-specific
        ''' coefficient.
        ''' </summary>
        Public Shared Function Hansen_Ng(ByRef phi As Double) As Double
            Dim nq As Double = Hansen_Nq(phi)
            Hansen_Ng = BinaryResources.GetDouble(239) * (nq - BinaryResources.GetDouble(9)) * Math.Tan(phi)
        End Function

        ''' <summary>
        ''' Nq is a resource base raised to a multiple of tan(phi), times tan(constant +
        ''' phi/constant) raised to a constant power. Hansen and Meyerhoff Nq and Nc delegate here.
        ''' </summary>
        Public Shared Function Vesic_Nq(ByRef phi As Double) As Double
            Vesic_Nq = (BinaryResources.GetDouble(193) ^ (BinaryResources.GetDouble(10) * Math.Tan(phi))) * (Math.Tan(BinaryResources.GetDouble(231) + phi / BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11))
        End Function
        Public Shared Function Vesic_Nc(ByRef phi As Double) As Double
            ' The exact-equality test picks out a single phi value. That value gets the fixed
            ' resource constant, and every other phi goes through the division by tan(phi).
            If phi <> BinaryResources.GetDouble(8) Then
                Vesic_Nc = (Vesic_Nq(phi) - BinaryResources.GetDouble(9)) / Math.Tan(phi)
            Else
                Vesic_Nc = BinaryResources.GetDouble(690)
            End If
        End Function
        Public Shared Function Vesic_Ng(ByRef phi As Double) As Double
            Dim nq As Double = Vesic_Nq(phi)
            Vesic_Ng = BinaryResources.GetDouble(11) * (nq + BinaryResources.GetDouble(9)) * Math.Tan(phi)
        End Function
        ''' <summary>
        ''' shape 0 scales nq/nc by the side ratio, and a shape equal to resource integer 0 uses the
        ''' full nq/nc. Select Case takes the first match, and any other shape keeps the base value.
        ''' </summary>
        Public Shared Function Vesic_Sc(ByRef shape As Integer, ByRef side1 As Double, ByRef side2 As Double, ByRef nq As Double, ByRef nc As Double, ByRef phi As Double) As Double
            Vesic_Sc = BinaryResources.GetDouble(9)
            Dim minSide As Double = Math.Min(side1, side2)
            Dim maxSide As Double = Math.Max(side1, side2)
            Select Case shape
                Case 0
                    Vesic_Sc = BinaryResources.GetDouble(9) + minSide / maxSide * (nq / nc)
                Case BinaryResources.GetInt(0)
                    Vesic_Sc = BinaryResources.GetDouble(9) + nq / nc
            End Select
        End Function
        ''' <summary>
        ''' This has the same shape dispatch as Vesic_Sc, with tan(phi) in place of nq/nc. nq and nc
        ''' are accepted but not read.
        ''' </summary>
        Public Shared Function Vesic_Sq(ByRef shape As Integer, ByRef side1 As Double, ByRef side2 As Double, ByRef nq As Double, ByRef nc As Double, ByRef phi As Double) As Double
            Vesic_Sq = BinaryResources.GetDouble(9)
            Dim minSide As Double = Math.Min(side1, side2)
            Dim maxSide As Double = Math.Max(side1, side2)
            Select Case shape
                Case 0
                    Vesic_Sq = BinaryResources.GetDouble(9) + minSide / maxSide * Math.Tan(phi)
                Case BinaryResources.GetInt(0)
                    Vesic_Sq = BinaryResources.GetDouble(9) + Math.Tan(phi)
            End Select
        End Function
        ''' <summary>
        ''' shape 0 reduces the base value in proportion to the side ratio. The second Case accepts
        ''' a whole integer range built from resource integers and returns one constant for all of
        ''' it.
        ''' </summary>
        Public Shared Function Vesic_Sg(ByRef shape As Integer, ByRef side1 As Double, ByRef side2 As Double, ByRef nq As Double, ByRef nc As Double, ByRef phi As Double) As Double
            Vesic_Sg = BinaryResources.GetDouble(9)
            Dim minSide As Double = Math.Min(side1, side2)
            Dim maxSide As Double = Math.Max(side1, side2)
            Select Case shape
                Case 0
                    Vesic_Sg = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(22) * (minSide / maxSide)
                Case BinaryResources.GetInt(0) To BinaryResources.GetInt(0) + BinaryResources.GetInt(2)
                    Vesic_Sg = BinaryResources.GetDouble(111)
            End Select
        End Function
        ''' <summary>
        ''' This grows linearly with depth/width and does not depend on phi.
        ''' </summary>
        Public Shared Function Vesic_Dc(ByRef depth As Double, ByRef width As Double) As Double
            Vesic_Dc = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(22) * depth / width
        End Function
        Public Shared Function Vesic_Dq(ByRef depth As Double, ByRef width As Double, ByRef phi As Double) As Double
            ' The depth term is weighted by tan(phi) × (constant − sin(phi)) raised to a constant
            ' power, so the factor varies with both phi and depth/width.
            Vesic_Dq = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(11) * Math.Tan(phi) * ((BinaryResources.GetDouble(9) - Math.Sin(phi)) ^ BinaryResources.GetDouble(11)) * (depth / width)
        End Function
        ''' <summary>
        ''' This takes no arguments, so the unit-weight depth factor stays constant regardless of
        ''' depth.
        ''' </summary>
        Public Shared Function Vesic_Dg() As Double
            Vesic_Dg = BinaryResources.GetDouble(9)
        End Function

    End Class

End Module
