''' <summary>
''' Holds finite-element results along a support element as parallel Double arrays indexed by node,
''' in two sets: the Original arrays hold results at the computed nodes, and the unprefixed working
''' arrays hold results at points that calculateDenseResults places between those nodes. The usual
''' order is redimOriginalResults, filling the Original arrays, calcLiOriginal, then
''' calculateDenseResults. calculateDenseResults resizes the working arrays, interpolates
''' coordinates, runs calcLi and fills the working results through the get...or lookups. Each lookup
''' turns a point (xo, zo) into a distance from the node at index GetInt(1), scans consecutive node
''' pairs for the pair that contains that distance, and then either copies a node value or blends
''' the pair's values. The getters without the or suffix do the same against the working arrays, and
''' Mmax through MinDz scan the working arrays for extremes, so all of them need the arrays sized
''' and filled first.
''' </summary>
Public Class supportElement_FEMresults

    ''' <summary>
    ''' Project settings passed to the constructor; among the shown methods only getDzor reads it,
    ''' for Span and Scale.
    ''' </summary>
    Friend ProjectInfo As ProjectInfoHelper.ProjectInfo2

    ''' <summary>
    ''' Keeps a reference to the project settings and allocates no result array, so redimResults and
    ''' redimOriginalResults must run before any lookup or extreme scan touches the arrays.
    ''' </summary>
    Friend Sub New(ByVal info As ProjectInfoHelper.ProjectInfo2)
        ProjectInfo = info
    End Sub

    ''' <summary>
    ''' Reallocates each of the 23 working arrays to the same upper bound, nf minus the GetInt(0)
    ''' constant, so index i means the same node in all of them. ReDim without Preserve discards
    ''' earlier contents and zero-fills, so results must be written after this call, not before it.
    ''' nf is untyped, so the subtraction is evaluated late-bound.
    ''' </summary>
    Public Sub redimResults(ByVal nf)
        ReDim x(nf - BinaryResources.GetInt(0)), y(nf - BinaryResources.GetInt(0)), z(nf - BinaryResources.GetInt(0)), dx(nf - BinaryResources.GetInt(0)), dy(nf - BinaryResources.GetInt(0)), dz(nf - BinaryResources.GetInt(0)), ArcLength(nf - BinaryResources.GetInt(0)), TopMoment(nf - BinaryResources.GetInt(0)), BottomMoment(nf - BinaryResources.GetInt(0)), TopShear(nf - BinaryResources.GetInt(0)), BottomShear(nf - BinaryResources.GetInt(0)), TopNormal(nf - BinaryResources.GetInt(0)), BottomNormal(nf - BinaryResources.GetInt(0)), TopReactionY(nf - BinaryResources.GetInt(0)), BottomReactionY(nf - BinaryResources.GetInt(0)), TopReactionX(nf - BinaryResources.GetInt(0)), BottomReactionX(nf - BinaryResources.GetInt(0)), ForceX(nf - BinaryResources.GetInt(0)), ForceY(nf - BinaryResources.GetInt(0)), TopMomentY(nf - BinaryResources.GetInt(0)), BottomMomentY(nf - BinaryResources.GetInt(0)), TopShearY(nf - BinaryResources.GetInt(0)), BottomShearY(nf - BinaryResources.GetInt(0))
    End Sub

    ''' <summary>
    ''' Node coordinates of the working set; every distance-based lookup measures from the x and z
    ''' entries at index GetInt(1), while y is carried along but never enters a distance.
    ''' </summary>
    Public x() As Double
    Public y() As Double
    Public z() As Double
    ''' <summary>
    ''' Distance of each working node from the reference node, written by calcLi; getDx through
    ''' getReactionY bracket against it, so it must be recomputed whenever x or z change.
    ''' </summary>
    Public ArcLength() As Double
    'Lateral displacements
    Public dx() As Double
    Public dy() As Double
    Public dz() As Double
    ''' <summary>
    ''' Top and Bottom arrays hold two values at the same node, so a node can carry a jump; the
    ''' pair-returning lookups give both on an exact node match and one shared value between nodes.
    ''' </summary>
    Public TopMoment() As Double
    Public BottomMoment() As Double
    Public TopShear() As Double
    Public BottomShear() As Double
    Public TopNormal() As Double
    Public BottomNormal() As Double
    ''' <summary>
    ''' Y-direction moment and shear results; calculateDenseResults fills them through getMorY and
    ''' getQory, and MultMomentsShears scales them, while ReverseMomentsShears leaves them
    ''' unchanged.
    ''' </summary>
    Public TopMomentY() As Double
    Public BottomMomentY() As Double
    Public TopShearY() As Double
    Public BottomShearY() As Double
    ''' <summary>
    ''' Per-node reactions; getReactionY and getHreaction read them and ReverseMomentsShears scales
    ''' the Y pair. calculateDenseResults fills only the Y pair, so the X pair and ForceX and ForceY
    ''' keep the zeros that redimResults gave them.
    ''' </summary>
    Public TopReactionY() As Double
    Public BottomReactionY() As Double
    Public TopReactionX() As Double
    Public BottomReactionX() As Double
    Public ForceX() As Double
    Public ForceY() As Double

    ''' <summary>
    ''' Single distributed load for the whole element, used in the between-node shear and moment
    ''' formulas of getQ, getM, getQor, getQory, getMor and getMorY; at zero those formulas reduce
    ''' to the node's top shear and a moment linear in the offset.
    ''' </summary>
    Public UniformLoad As Double

    ''' <summary>
    ''' Fills ArcLength with each node's distance from the node at index GetInt(1), using only x and
    ''' z differences, so y plays no part. The loop runs from index GetInt(0) to x's upper bound,
    ''' and x, z and ArcLength must share that bound, which redimResults provides.
    ''' </summary>
    Public Sub calcLi()
        For i = BinaryResources.GetInt(0) To x.GetUpperBound(BinaryResources.GetInt(1))
            ' The distance is measured directly to the reference node, not summed segment by
            ' segment, so the pair search in the lookups depends on these values rising along the
            ' node order.
            ArcLength(i) = Math.Sqrt((x(i) - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (z(i) - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        Next

    End Sub
    ''' <summary>
    ''' Scales the top and bottom moments, shears and Y reactions in place by the constant
    ''' GetDouble(3), from index GetInt(1) to x's upper bound. Only TopMoment is tested for Nothing,
    ''' so the other five arrays must have been allocated together with it, as redimResults does.
    ''' Normals and the Y moment and shear arrays are not touched.
    ''' </summary>
    Public Sub ReverseMomentsShears()


        If Not TopMoment Is Nothing Then
            For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1))
                TopMoment(i) *= BinaryResources.GetDouble(3)
                BottomMoment(i) *= BinaryResources.GetDouble(3)
                TopShear(i) *= BinaryResources.GetDouble(3)
                BottomShear(i) *= BinaryResources.GetDouble(3)
                BottomReactionY(i) *= BinaryResources.GetDouble(3)
                TopReactionY(i) *= BinaryResources.GetDouble(3)
            Next
        End If

    End Sub


    ''' <summary>
    ''' Multiplies the moments, shears and normal forces in place by FS, top and bottom in both
    ''' directions; reactions, forces and displacements are left unchanged. Each call compounds on
    ''' the last: FS 1.5 applied twice turns a moment of 10 into 22.5. FS is ByRef but is only read.
    ''' </summary>
    Public Sub MultMomentsShears(ByRef FS As Double)
        If Not TopMoment Is Nothing Then
            For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1))
                TopMoment(i) *= FS
                BottomMoment(i) *= FS
                TopShear(i) *= FS
                BottomShear(i) *= FS
                TopMomentY(i) *= FS
                BottomMomentY(i) *= FS
                TopShearY(i) *= FS
                BottomShearY(i) *= FS
                TopNormal(i) *= FS
                BottomNormal(i) *= FS
            Next
        End If

    End Sub

    Public Sub CalculateReactionPressurefromForce()

    End Sub

    ''' <summary>
    ''' Gets Lateral displacement using interpolation 
    ''' </summary>
    Public Sub getDx(ByRef dxa As Double, ByRef xo As Double, ByRef zo As Double)
        ' Works in three steps that every lookup below repeats: turn (xo, zo) into dist from the
        ' reference node, walk the node pairs (i, i + GetInt(0)) from index GetInt(1), and stop at
        ' the first pair whose rounded arc lengths equal or bracket the rounded dist. If no pair
        ' matches, for example for a point past the last node, dxa keeps whatever the caller
        ' passed in.
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            ' Rounding both sides to GetInt(17) decimal places lets a point that should sit
            ' exactly on a node match it despite floating-point error. Because the middle test is
            ' strict on both sides, a pair whose rounded arc lengths are equal can never reach the
            ' division, so a zero-length segment never divides by zero.
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i), BinaryResources.GetInt(17)) Then
                dxa = dx(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(ArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                ' Linear blend by position inside the segment: with ArcLength 2 and 4, dist 3, and
                ' dx 10 and 20, the fraction is 0.5 and dxa is 15. The fraction uses the unrounded
                ' dist, while the tests above compared rounded values.
                dxa = dx(i) + (dist - ArcLength(i)) / (ArcLength(i + BinaryResources.GetInt(0)) - ArcLength(i)) * (dx(i + BinaryResources.GetInt(0)) - dx(i))
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                dxa = dx(i + BinaryResources.GetInt(0))
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gets Lateral displacement using interpolation
    ''' </summary>
    Public Sub getDz(ByRef dza As Double, ByRef xo As Double, ByRef zo As Double)
        ' Same pair search and linear blend as getDx, applied to dz; it reads the working
        ' ArcLength, so calcLi must already have run on the current x and z.
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i), BinaryResources.GetInt(17)) Then
                dza = dz(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(ArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                dza = dz(i) + (dist - ArcLength(i)) / (ArcLength(i + BinaryResources.GetInt(0)) - ArcLength(i)) * (dz(i + BinaryResources.GetInt(0)) - dz(i))
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                dza = dz(i + BinaryResources.GetInt(0))
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Exact node matches copy that node's top and bottom normal forces, while a point strictly
    ''' inside a pair gets TopNormal(i) for both outputs with no blending, so the value is constant
    ''' across the segment.
    ''' </summary>
    Public Sub getN(ByRef Ntop As Double, ByRef Nbot As Double, ByRef xo As Double, ByRef zo As Double)
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i), BinaryResources.GetInt(17)) Then
                Ntop = TopNormal(i)
                Nbot = BottomNormal(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(ArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                Ntop = TopNormal(i)
                Nbot = TopNormal(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                Ntop = TopNormal(i + BinaryResources.GetInt(0))
                Nbot = BottomNormal(i + BinaryResources.GetInt(0))
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Blends from TopReactionX at node i to BottomReactionX at the next node, so a match on the
    ''' first node of a pair reads its top value and a match on the second node reads its bottom
    ''' value. Example: TopReactionX(i) 4, BottomReactionX at the next node 8, and a point halfway
    ''' along give Hreaction 6.
    ''' </summary>
    Public Sub getHreaction(ByRef Hreaction As Double, ByRef xo As Double, ByRef zo As Double)
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i), BinaryResources.GetInt(17)) Then
                Hreaction = TopReactionX(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(ArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                Hreaction = TopReactionX(i) + (dist - ArcLength(i)) / (ArcLength(i + BinaryResources.GetInt(0)) - ArcLength(i)) * (BottomReactionX(i + BinaryResources.GetInt(0)) - TopReactionX(i))
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                Hreaction = BottomReactionX(i + BinaryResources.GetInt(0))
                Return
            End If

        Next
    End Sub
    ''' <summary>
    ''' Inside a segment the shear starts at TopShear(i) and changes linearly with the offset from
    ''' node i at rate UniformLoad: TopShear(i) 10, UniformLoad 2 and offset 1.5 give 13. Both
    ''' outputs receive that single value.
    ''' </summary>
    Public Sub getQ(ByRef Qtop As Double, ByRef Qbot As Double, ByRef xo As Double, ByRef zo As Double)
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i), BinaryResources.GetInt(17)) Then
                Qtop = TopShear(i)
                Qbot = BottomShear(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(ArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                Qtop = TopShear(i) + UniformLoad * (dist - ArcLength(i))
                Qbot = Qtop
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                Qtop = TopShear(i + BinaryResources.GetInt(0))
                Qbot = BottomShear(i + BinaryResources.GetInt(0))
                Return
            End If

        Next
    End Sub

    ''' <summary>
    ''' Inside a segment the moment starts at TopMoment(i), drops by TopShear(i) times the offset,
    ''' and drops further by a UniformLoad term built from the offset and GetDouble(11); with
    ''' UniformLoad zero it is just TopMoment(i) minus TopShear(i) times the offset. Exact node
    ''' matches return the stored top and bottom moments.
    ''' </summary>
    Public Sub getM(ByRef mtop As Double, ByRef mbot As Double, ByRef xo As Double, ByRef zo As Double)
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i), BinaryResources.GetInt(17)) Then
                mtop = TopMoment(i)
                mbot = BottomMoment(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(ArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                mtop = TopMoment(i) - TopShear(i) * (dist - ArcLength(i)) - UniformLoad * (dist - ArcLength(i)) ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(11)
                mbot = mtop
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                mtop = TopMoment(i + BinaryResources.GetInt(0))
                mbot = BottomMoment(i + BinaryResources.GetInt(0))
                Return
            End If

        Next
    End Sub
    ''' <summary>
    ''' Inside a segment TopReactionY is blended linearly between node i and the next node and
    ''' copied to both outputs; BottomReactionY is read only on exact node matches.
    ''' </summary>
    Public Sub getReactionY(ByRef rtop As Double, ByRef rbot As Double, ByRef xo As Double, ByRef zo As Double)
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i), BinaryResources.GetInt(17)) Then
                rtop = TopReactionY(i)
                rbot = BottomReactionY(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(ArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                rtop = TopReactionY(i) + (dist - ArcLength(i)) / (ArcLength(i + BinaryResources.GetInt(0)) - ArcLength(i)) * (TopReactionY(i + BinaryResources.GetInt(0)) - TopReactionY(i))
                rbot = rtop
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(ArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                rtop = TopReactionY(i + BinaryResources.GetInt(0))
                rbot = BottomReactionY(i + BinaryResources.GetInt(0))
                Return
            End If

        Next
    End Sub

    ''' <summary>
    ''' Scans TopMoment and then BottomMoment from index GetInt(1) and keeps the larger value,
    ''' starting from the sentinel GetDouble(797). The function has no declared return type, so the
    ''' result comes back as Object rather than Double.
    ''' </summary>
    Public Function Mmax()
        Dim maxmom As Double = BinaryResources.GetDouble(797)
        For i = BinaryResources.GetInt(1) To TopMoment.GetUpperBound(BinaryResources.GetInt(1))
            maxmom = Math.Max(maxmom, TopMoment(i))
        Next
        For i = BinaryResources.GetInt(1) To BottomMoment.GetUpperBound(BinaryResources.GetInt(1))
            maxmom = Math.Max(maxmom, BottomMoment(i))
        Next

        ' An unchanged sentinel means no element was larger than the start value, including the
        ' case of an empty range, and the caller then gets GetInt(1) instead of the sentinel.
        If maxmom = BinaryResources.GetDouble(797) Then
            Return BinaryResources.GetInt(1)
        Else
            Return maxmom
        End If

    End Function

    ''' <summary>
    ''' Mirrors Mmax over the same two arrays: it keeps the smaller value, starts from the sentinel
    ''' GetDouble(246), and returns GetInt(1) when no element falls below the sentinel.
    ''' </summary>
    Public Function Mmin()
        Dim minmom As Double = BinaryResources.GetDouble(246)
        For i = BinaryResources.GetInt(1) To TopMoment.GetUpperBound(BinaryResources.GetInt(1))
            minmom = Math.Min(minmom, TopMoment(i))
        Next
        For i = BinaryResources.GetInt(1) To BottomMoment.GetUpperBound(BinaryResources.GetInt(1))
            minmom = Math.Min(minmom, BottomMoment(i))
        Next

        If minmom = BinaryResources.GetDouble(246) Then
            Return BinaryResources.GetInt(1)
        Else
            Return minmom
        End If

    End Function

    ''' <summary>
    ''' Largest top or bottom shear, using the same sentinel and fallback as Mmax.
    ''' </summary>
    Public Function Vmax()
        Dim maxmom As Double = BinaryResources.GetDouble(797)
        For i = BinaryResources.GetInt(1) To TopShear.GetUpperBound(BinaryResources.GetInt(1))
            maxmom = Math.Max(maxmom, TopShear(i))
        Next
        For i = BinaryResources.GetInt(1) To BottomShear.GetUpperBound(BinaryResources.GetInt(1))
            maxmom = Math.Max(maxmom, BottomShear(i))
        Next

        If maxmom = BinaryResources.GetDouble(797) Then
            Return BinaryResources.GetInt(1)
        Else
            Return maxmom
        End If

    End Function

    ''' <summary>
    ''' Smallest top or bottom shear, using the same sentinel and fallback as Mmin.
    ''' </summary>
    Public Function Vmin()
        Dim minmom As Double = BinaryResources.GetDouble(246)
        For i = BinaryResources.GetInt(1) To TopShear.GetUpperBound(BinaryResources.GetInt(1))
            minmom = Math.Min(minmom, TopShear(i))
        Next
        For i = BinaryResources.GetInt(1) To BottomShear.GetUpperBound(BinaryResources.GetInt(1))
            minmom = Math.Min(minmom, BottomShear(i))
        Next

        If minmom = BinaryResources.GetDouble(246) Then
            Return BinaryResources.GetInt(1)
        Else
            Return minmom
        End If

    End Function

    ''' <summary>
    ''' Largest top or bottom normal force, using the same sentinel and fallback as Mmax.
    ''' </summary>
    Public Function Nmax()
        Dim maxmom As Double = BinaryResources.GetDouble(797)
        For i = BinaryResources.GetInt(1) To TopNormal.GetUpperBound(BinaryResources.GetInt(1))
            maxmom = Math.Max(maxmom, TopNormal(i))
        Next
        For i = BinaryResources.GetInt(1) To BottomNormal.GetUpperBound(BinaryResources.GetInt(1))
            maxmom = Math.Max(maxmom, BottomNormal(i))
        Next

        If maxmom = BinaryResources.GetDouble(797) Then
            Return BinaryResources.GetInt(1)
        Else
            Return maxmom
        End If

    End Function

    ''' <summary>
    ''' Smallest top or bottom normal force, using the same sentinel and fallback as Mmin.
    ''' </summary>
    Public Function Nmin()
        Dim minmom As Double = BinaryResources.GetDouble(246)
        For i = BinaryResources.GetInt(1) To TopNormal.GetUpperBound(BinaryResources.GetInt(1))
            minmom = Math.Min(minmom, TopNormal(i))
        Next
        For i = BinaryResources.GetInt(1) To BottomNormal.GetUpperBound(BinaryResources.GetInt(1))
            minmom = Math.Min(minmom, BottomNormal(i))
        Next

        If minmom = BinaryResources.GetDouble(246) Then
            Return BinaryResources.GetInt(1)
        Else
            Return minmom
        End If

    End Function

    ''' <summary>
    ''' Largest value in the single dx array, which has no bottom counterpart; the sentinel and
    ''' fallback are as in Mmax.
    ''' </summary>
    Public Function Dxmax()
        Dim maxmom As Double = BinaryResources.GetDouble(797)
        For i = BinaryResources.GetInt(1) To dx.GetUpperBound(BinaryResources.GetInt(1))
            maxmom = Math.Max(maxmom, dx(i))
        Next


        If maxmom = BinaryResources.GetDouble(797) Then
            Return BinaryResources.GetInt(1)
        Else
            Return maxmom
        End If

    End Function

    ''' <summary>
    ''' Smallest value in dx, with the sentinel and fallback of Mmin.
    ''' </summary>
    Public Function Dxmin()
        Dim minmom As Double = BinaryResources.GetDouble(246)
        For i = BinaryResources.GetInt(1) To dx.GetUpperBound(BinaryResources.GetInt(1))
            minmom = Math.Min(minmom, dx(i))
        Next


        If minmom = BinaryResources.GetDouble(246) Then
            Return BinaryResources.GetInt(1)
        Else
            Return minmom
        End If

    End Function

    ''' <summary>
    ''' Largest value in dz, with the sentinel and fallback of Mmax.
    ''' </summary>
    Public Function MaxDz()
        Dim maxmom As Double = BinaryResources.GetDouble(797)
        For i = BinaryResources.GetInt(1) To dz.GetUpperBound(BinaryResources.GetInt(1))
            maxmom = Math.Max(maxmom, dz(i))
        Next


        If maxmom = BinaryResources.GetDouble(797) Then
            Return BinaryResources.GetInt(1)
        Else
            Return maxmom
        End If

    End Function

    ''' <summary>
    ''' Smallest value in dz, with the sentinel and fallback of Mmin.
    ''' </summary>
    Public Function MinDz()
        Dim minmom As Double = BinaryResources.GetDouble(246)
        For i = BinaryResources.GetInt(1) To dz.GetUpperBound(BinaryResources.GetInt(1))
            minmom = Math.Min(minmom, dz(i))
        Next


        If minmom = BinaryResources.GetDouble(246) Then
            Return BinaryResources.GetInt(1)
        Else
            Return minmom
        End If

    End Function
    ''' <summary>
    ''' Reallocates the Original arrays and Qty_fem to the upper bound nf minus GetInt(0) and
    ''' zero-fills them; the caller then writes the computed results before calling calcLiOriginal
    ''' and calculateDenseResults. Qty_fem is sized with the rest because getQory and getMorY read
    ''' it at the same indices as the Original arrays.
    ''' </summary>
    Public Sub redimOriginalResults(ByVal nf)
        ReDim OriginalX(nf - BinaryResources.GetInt(0)), OriginalY(nf - BinaryResources.GetInt(0)), OriginalZ(nf - BinaryResources.GetInt(0)), OriginalDx(nf - BinaryResources.GetInt(0)), OriginalDz(nf - BinaryResources.GetInt(0)), OriginalReactionY(nf - BinaryResources.GetInt(0)), OriginalArcLength(nf - BinaryResources.GetInt(0)), OriginalTopMoment(nf - BinaryResources.GetInt(0)), OriginalBottomMoment(nf - BinaryResources.GetInt(0)), OriginalTopShear(nf - BinaryResources.GetInt(0)), OriginalBottomShear(nf - BinaryResources.GetInt(0)), OriginalTopNormal(nf - BinaryResources.GetInt(0)), OriginalBottomNormal(nf - BinaryResources.GetInt(0)), OriginalTopReactionY(nf - BinaryResources.GetInt(0)), OriginalBottomReactionY(nf - BinaryResources.GetInt(0)), OriginalTopReactionX(nf - BinaryResources.GetInt(0)), OriginalBottomReactionX(nf - BinaryResources.GetInt(0)), OriginalForceX(nf - BinaryResources.GetInt(0)), OriginalForceY(nf - BinaryResources.GetInt(0)), OriginalDy(nf - BinaryResources.GetInt(0)), OriginalTopMomentY(nf - BinaryResources.GetInt(0)), OriginalBottomMomentY(nf - BinaryResources.GetInt(0)), Qty_fem(nf - BinaryResources.GetInt(0)), OriginalBottomShearY(nf - BinaryResources.GetInt(0))
    End Sub
    ''' <summary>
    ''' Node coordinates as the analysis produced them; index GetInt(1) is the reference node for
    ''' OriginalArcLength, and calculateDenseResults copies it as the first working node.
    ''' </summary>
    Public OriginalX() As Double
    Public OriginalY() As Double
    Public OriginalZ() As Double

    ''' <summary>
    ''' Distance of each original node from the reference node, filled by calcLiOriginal; every
    ''' get...or lookup brackets its dist against these values.
    ''' </summary>
    Public OriginalArcLength() As Double
    'originally computed lateral displacementys
    Public OriginalDx() As Double
    Public OriginalDz() As Double
    ''' <summary>
    ''' getDzor and getDzorSplines combine this with OriginalDz in their in-between formula, taking
    ''' one value from each end of the segment.
    ''' </summary>
    Public OriginalReactionY() As Double
    Public OriginalTopMoment() As Double
    Public OriginalBottomMoment() As Double
    Public OriginalTopShear() As Double
    Public OriginalBottomShear() As Double
    ''' <summary>
    ''' getNor reads the top array both at nodes and between them, and reads the bottom array only
    ''' on exact node matches.
    ''' </summary>
    Public OriginalTopNormal() As Double
    Public OriginalBottomNormal() As Double

    Public OriginalTopReactionY() As Double
    Public OriginalBottomReactionY() As Double
    Public OriginalTopReactionX() As Double
    Public OriginalBottomReactionX() As Double
    Public OriginalForceX() As Double
    Public OriginalForceY() As Double

    ''' <summary>
    ''' getDyor reads this to fill the working dy.
    ''' </summary>
    Public OriginalDy() As Double
    Public OriginalTopMomentY() As Double
    Public OriginalBottomMomentY() As Double
    ''' <summary>
    ''' getQory reads this as the top Y shear, and getMorY uses it as the shear term in its
    ''' in-between moment.
    ''' </summary>
    Public Qty_fem() As Double
    Public OriginalBottomShearY() As Double


    ''' <summary>
    ''' Like calcLi, this distance uses only the x and z differences from the reference point, so
    ''' the dense lookups can compare their dist against it.
    ''' </summary>
    Public Sub calcLiOriginal()
        ' Must run after the Original coordinates are filled and before calculateDenseResults,
        ' whose lookups bracket against these values; like calcLi, the loop starts at index
        ' GetInt(0).
        For i = BinaryResources.GetInt(0) To OriginalX.GetUpperBound(BinaryResources.GetInt(1))
            OriginalArcLength(i) = Math.Sqrt((OriginalX(i) - OriginalX(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (OriginalZ(i) - OriginalZ(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        Next
    End Sub
    ''' <summary>
    ''' Builds the working set from the Original set by splitting each original segment into nip
    ''' equal steps, then fills the working result arrays at those points through the get...or
    ''' lookups. n is untyped and converted with CInt, so a fractional n is rounded to the nearest
    ''' integer.
    ''' </summary>
    Public Sub calculateDenseResults(n)
        Dim nip As Integer = CInt(n)

        ' The working arrays are sized from the original upper bound times nip plus the GetInt(0)
        ' constant, so the number of dense nodes grows with both the original node count and nip;
        ' any earlier working results are discarded here.
        redimResults(OriginalX.GetUpperBound(BinaryResources.GetInt(1)) * nip + BinaryResources.GetInt(0))

        ' The reference node is copied first so the dense set shares its origin with the Original
        ' set; every lookup measures dist from x and z at this index.
        x(BinaryResources.GetInt(1)) = OriginalX(BinaryResources.GetInt(1))
        y(BinaryResources.GetInt(1)) = OriginalY(BinaryResources.GetInt(1))
        z(BinaryResources.GetInt(1)) = OriginalZ(BinaryResources.GetInt(1))

        ' count walks the dense index and moves forward once per inner step, so the points of
        ' consecutive original segments are written one after another.
        Dim count As Integer = BinaryResources.GetInt(0)

        For i = BinaryResources.GetInt(1) To OriginalX.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            For j = BinaryResources.GetInt(0) To nip
                ' Each point lies at fraction j / nip of the way from original node i to the next
                ' node, in x, z and y alike; for example, from x 0 to 6 with nip 3, j of 1, 2 and
                ' 3 give 2, 4 and 6.
                x(count) = OriginalX(i) + (OriginalX(i + BinaryResources.GetInt(0)) - OriginalX(i)) * j / nip
                z(count) = OriginalZ(i) + (OriginalZ(i + BinaryResources.GetInt(0)) - OriginalZ(i)) * j / nip
                y(count) = OriginalY(i) + (OriginalY(i + BinaryResources.GetInt(0)) - OriginalY(i)) * j / nip
                count += BinaryResources.GetInt(0)
            Next
        Next

        ' ArcLength is recomputed for the new dense nodes; the lookups below bracket against
        ' OriginalArcLength instead, so this result serves the getters without the or suffix and
        ' outside callers.
        calcLi()


        ' Each lookup writes straight into the array element passed ByRef, and an element whose
        ' point falls outside every original segment keeps the zero that ReDim gave it. x(i) and
        ' z(i) are also passed ByRef but are only read.
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1))
            getNor(TopNormal(i), BottomNormal(i), x(i), z(i))
            getMor(TopMoment(i), BottomMoment(i), x(i), z(i))
            getQor(TopShear(i), BottomShear(i), x(i), z(i))
            getDxor(dx(i), x(i), z(i))
            getDzor(dz(i), x(i), z(i))
            getReactionYor(TopReactionY(i), BottomReactionY(i), x(i), z(i))
            getMorY(TopMomentY(i), BottomMomentY(i), x(i), z(i))
            getQory(TopShearY(i), BottomShearY(i), x(i), z(i))
            getDyor(dy(i), x(i), z(i))
        Next
    End Sub
    ''' <summary>
    ''' Gets Lateral displacement using interpolation 
    ''' </summary>
    Public Sub getDxor(ByRef dxa As Double, ByRef xo As Double, ByRef zo As Double)
        ' Same pair search as getDx, but it brackets against OriginalArcLength and reads
        ' OriginalDx, so a dense point takes its value from the original segment it falls in. dist
        ' is still measured from the working x and z at index GetInt(1), which
        ' calculateDenseResults sets equal to the original reference node.
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) Then
                dxa = OriginalDx(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                ' Linear blend between original nodes; for example, halfway between OriginalDx 0.2
                ' and 0.4 gives 0.3.
                dxa = OriginalDx(i) + (dist - OriginalArcLength(i)) / (OriginalArcLength(i + BinaryResources.GetInt(0)) - OriginalArcLength(i)) * (OriginalDx(i + BinaryResources.GetInt(0)) - OriginalDx(i))
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                dxa = OriginalDx(i + BinaryResources.GetInt(0))
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gets Lateral displacement using interpolation 
    ''' </summary>
    Public Sub getDyor(ByRef dya As Double, ByRef xo As Double, ByRef zo As Double)
        ' Same search and linear blend as getDxor, reading OriginalDy.
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) Then
                dya = OriginalDy(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                dya = OriginalDy(i) + (dist - OriginalArcLength(i)) / (OriginalArcLength(i + BinaryResources.GetInt(0)) - OriginalArcLength(i)) * (OriginalDy(i + BinaryResources.GetInt(0)) - OriginalDy(i))
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                dya = OriginalDy(i + BinaryResources.GetInt(0))
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gets Lateral displacement using interpolation
    ''' </summary>
    Public Sub getDzor(ByRef dza As Double, ByRef xo As Double, ByRef zo As Double)
        ' Same search as getDxor, but inside a segment the displacement is a polynomial
        ' combination of OriginalDz and OriginalReactionY at both end nodes rather than a straight
        ' line.
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) Then
                dza = OriginalDz(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then

                ' Inside this branch the local x is the offset from node i and L is the segment
                ' length, and both feed the four coefficients below.
                Dim x As Double = dist - OriginalArcLength(i)
                Dim L As Double = OriginalArcLength(i + BinaryResources.GetInt(0)) - OriginalArcLength(i)


                ' c1 and c3 weight OriginalDz at node i and at the next node, while c2 and c4
                ' weight OriginalReactionY at the same two nodes; each is a polynomial in x and L
                ' divided by L raised to GetDouble(43), and L is nonzero here because the bracket
                ' test is strict.
                Dim c1 As Double = (BinaryResources.GetDouble(11) * x ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(43) * x ^ BinaryResources.GetDouble(11) * L + L ^ BinaryResources.GetDouble(43)) / L ^ BinaryResources.GetDouble(43)
                Dim c2 As Double = (x ^ BinaryResources.GetDouble(43) * L - BinaryResources.GetDouble(11) * x ^ BinaryResources.GetDouble(11) * L ^ BinaryResources.GetDouble(11) + x * L ^ BinaryResources.GetDouble(43)) / L ^ BinaryResources.GetDouble(43)
                Dim c3 As Double = (BinaryResources.GetDouble(192) * x ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(43) * x ^ BinaryResources.GetDouble(11) * L) / L ^ BinaryResources.GetDouble(43)
                Dim c4 As Double = (x ^ BinaryResources.GetDouble(43) * L - x ^ BinaryResources.GetDouble(11) * L ^ BinaryResources.GetDouble(11)) / L ^ BinaryResources.GetDouble(43)
                ' The displacement terms are multiplied by ProjectInfo.Span and the whole sum by
                ' ProjectInfo.Scale, whereas the exact-node branches return OriginalDz without
                ' either factor.
                dza = (c1 * OriginalDz(i) * ProjectInfo.Span + c2 * OriginalReactionY(i) + c3 * OriginalDz(i + BinaryResources.GetInt(0)) * ProjectInfo.Span + c4 * OriginalReactionY(i + BinaryResources.GetInt(0))) * ProjectInfo.Scale

                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                dza = OriginalDz(i + BinaryResources.GetInt(0))
                Return
            End If
        Next
    End Sub


    ''' <summary>
    ''' Gets Lateral displacement using interpolation
    ''' </summary>
    Public Sub getDzorSplines(ByRef dza As Double, ByRef xo As Double, ByRef zo As Double)
        ' The coefficients are stored as Single, so each one is rounded to single precision before
        ' it multiplies the Double results.
        Dim C(BinaryResources.GetInt(15) - 1) As Single 'values of the vector [c]
        Dim dist As Double
        ' Same search as getDzor; inside a segment the returned value combines OriginalDz and
        ' OriginalReactionY at both end nodes with getDzor's four coefficients held in C, with no
        ' Span or Scale factor.
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) Then
                dza = OriginalDz(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                dza = OriginalDz(i) + (dist - OriginalArcLength(i)) / (OriginalArcLength(i + BinaryResources.GetInt(0)) - OriginalArcLength(i)) * (OriginalDz(i + BinaryResources.GetInt(0)) - OriginalDz(i))

                ' The local x hides the coordinate array and holds the offset from node i.
                Dim x As Double = dist - OriginalArcLength(i)
                Dim L As Double = OriginalArcLength(i + BinaryResources.GetInt(0)) - OriginalArcLength(i)


                ' C slots GetInt(1), GetInt(0), GetInt(3) and GetInt(2) hold the coefficients that
                ' getDzor calls c1, c2, c3 and c4, in that order.
                C(BinaryResources.GetInt(1)) = (BinaryResources.GetDouble(11) * x ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(43) * x ^ BinaryResources.GetDouble(11) * L + L ^ BinaryResources.GetDouble(43)) / L ^ BinaryResources.GetDouble(43)
                C(BinaryResources.GetInt(0)) = (x ^ BinaryResources.GetDouble(43) * L - BinaryResources.GetDouble(11) * x ^ BinaryResources.GetDouble(11) * L ^ BinaryResources.GetDouble(11) + x * L ^ BinaryResources.GetDouble(43)) / L ^ BinaryResources.GetDouble(43)
                C(BinaryResources.GetInt(3)) = (BinaryResources.GetDouble(192) * x ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(43) * x ^ BinaryResources.GetDouble(11) * L) / L ^ BinaryResources.GetDouble(43)
                C(BinaryResources.GetInt(2)) = (x ^ BinaryResources.GetDouble(43) * L - x ^ BinaryResources.GetDouble(11) * L ^ BinaryResources.GetDouble(11)) / L ^ BinaryResources.GetDouble(43)
                dza = C(BinaryResources.GetInt(1)) * OriginalDz(i) + C(BinaryResources.GetInt(0)) * OriginalReactionY(i) + C(BinaryResources.GetInt(3)) * OriginalDz(i + BinaryResources.GetInt(0)) + C(BinaryResources.GetInt(2)) * OriginalReactionY(i + BinaryResources.GetInt(0))

                Return

            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                dza = OriginalDz(i + BinaryResources.GetInt(0))
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lookup of normal forces in the Original set: exact matches copy that original node's top and
    ''' bottom normal, and a point strictly inside a segment gets OriginalTopNormal(i) for both
    ''' outputs, unblended.
    ''' </summary>
    Public Sub getNor(ByRef Ntop As Double, ByRef Nbot As Double, ByRef xo As Double, ByRef zo As Double)
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) Then
                Ntop = OriginalTopNormal(i)
                Nbot = OriginalBottomNormal(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                Ntop = OriginalTopNormal(i)
                Nbot = OriginalTopNormal(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                Ntop = OriginalTopNormal(i + BinaryResources.GetInt(0))
                Nbot = OriginalBottomNormal(i + BinaryResources.GetInt(0))
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Inside a segment the shear starts at OriginalTopShear(i) and falls by UniformLoad times the
    ''' offset, so 10 with UniformLoad 2 and offset 1.5 gives 7; both outputs take that value.
    ''' </summary>
    Public Sub getQor(ByRef Qtop As Double, ByRef Qbot As Double, ByRef xo As Double, ByRef zo As Double)
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) Then
                Qtop = OriginalTopShear(i)
                Qbot = OriginalBottomShear(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                Qtop = OriginalTopShear(i) - UniformLoad * (dist - OriginalArcLength(i))
                Qbot = Qtop
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                Qtop = OriginalTopShear(i + BinaryResources.GetInt(0))
                Qbot = OriginalBottomShear(i + BinaryResources.GetInt(0))
                Return
            End If

        Next
    End Sub
    ''' <summary>
    ''' Y-direction lookup in the style of getQor: Qty_fem supplies the top shear at nodes and the
    ''' starting value of the in-between line, while OriginalBottomShearY is read only on exact node
    ''' matches.
    ''' </summary>
    Public Sub getQory(ByRef Qtop As Double, ByRef Qbot As Double, ByRef xo As Double, ByRef zo As Double)
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) Then
                Qtop = Qty_fem(i)
                Qbot = OriginalBottomShearY(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                Qtop = Qty_fem(i) - UniformLoad * (dist - OriginalArcLength(i))
                Qbot = Qtop
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                Qtop = Qty_fem(i + BinaryResources.GetInt(0))
                Qbot = OriginalBottomShearY(i + BinaryResources.GetInt(0))
                Return
            End If

        Next
    End Sub
    ''' <summary>
    ''' Inside a segment the moment is OriginalTopMoment(i) minus OriginalTopShear(i) times the
    ''' offset, plus a UniformLoad term built from the offset and GetDouble(11); both outputs take
    ''' that value, while node matches return the stored top and bottom moments.
    ''' </summary>
    Public Sub getMor(ByRef mtop As Double, ByRef mbot As Double, ByRef xo As Double, ByRef zo As Double)
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) Then
                mtop = OriginalTopMoment(i)
                mbot = OriginalBottomMoment(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                mtop = OriginalTopMoment(i) - OriginalTopShear(i) * (dist - OriginalArcLength(i)) + UniformLoad * (dist - OriginalArcLength(i)) ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(11)
                mbot = mtop
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                mtop = OriginalTopMoment(i + BinaryResources.GetInt(0))
                mbot = OriginalBottomMoment(i + BinaryResources.GetInt(0))
                Return
            End If

        Next
    End Sub

    ''' <summary>
    ''' Same form as getMor for the Y direction, with Qty_fem(i) as the shear that multiplies the
    ''' offset.
    ''' </summary>
    Public Sub getMorY(ByRef mtop As Double, ByRef mbot As Double, ByRef xo As Double, ByRef zo As Double)
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) Then
                mtop = OriginalTopMomentY(i)
                mbot = OriginalBottomMomentY(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                mtop = OriginalTopMomentY(i) - Qty_fem(i) * (dist - OriginalArcLength(i)) + UniformLoad * (dist - OriginalArcLength(i)) ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(11)
                mbot = mtop
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                mtop = OriginalTopMomentY(i + BinaryResources.GetInt(0))
                mbot = OriginalBottomMomentY(i + BinaryResources.GetInt(0))
                Return
            End If

        Next
    End Sub
    ''' <summary>
    ''' Inside a segment OriginalTopReactionY is blended linearly and copied to both outputs; exact
    ''' node matches return the stored top and bottom Y reactions. Example: end values 100 and 140
    ''' and a point a quarter of the way along give 110.
    ''' </summary>
    Public Sub getReactionYor(ByRef rtop As Double, ByRef rbot As Double, ByRef xo As Double, ByRef zo As Double)
        Dim dist As Double
        dist = Math.Sqrt((xo - x(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (zo - z(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
        For i = BinaryResources.GetInt(1) To x.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            If Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) Then
                rtop = OriginalTopReactionY(i)
                rbot = OriginalBottomReactionY(i)
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) > Math.Round(OriginalArcLength(i), BinaryResources.GetInt(17)) And Math.Round(dist, BinaryResources.GetInt(17)) < Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                rtop = OriginalTopReactionY(i) + (dist - OriginalArcLength(i)) / (OriginalArcLength(i + BinaryResources.GetInt(0)) - OriginalArcLength(i)) * (OriginalTopReactionY(i + BinaryResources.GetInt(0)) - OriginalTopReactionY(i))
                rbot = rtop
                Return
            ElseIf Math.Round(dist, BinaryResources.GetInt(17)) = Math.Round(OriginalArcLength(i + BinaryResources.GetInt(0)), BinaryResources.GetInt(17)) Then
                rtop = OriginalTopReactionY(i + BinaryResources.GetInt(0))
                rbot = OriginalBottomReactionY(i + BinaryResources.GetInt(0))
                Return
            End If

        Next
    End Sub

End Class
