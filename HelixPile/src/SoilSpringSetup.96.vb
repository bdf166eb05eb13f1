' Finds the horizontal displacement and moment profiles for a wall, measured at the nodes that
' W.RES.EL describes, and scales the stored wall and support results by partial factors.
' CALC_WallDX builds DX by adding up a per-segment polynomial term divided by stiffness. The
' Reallign routines then shift and tilt DX or M to fit support points. The moment-integral
' functions integrate linear load segments and point loads Q over a span from ST to ENDD, and they
' break each trapezoid into rectangle and triangle pieces. The Multiply_ and Copy_ routines change
' W.RES and the support arrays in place, for each stage or combination column.
Imports BinaryResources

Partial Module SoilSpringSetup

    ''' <summary>
    ''' Builds a displacement profile one segment at a time, walking node indices down from ST. Each
    ''' segment has a length L taken from the elevations, a linear load between M(i) and Q(i -
    ''' GetInt(0)), an end shear -BotM(i), and a correction dM that reconciles this with the solver
    ''' moments in column Ws. The caller must set DX(ST) before the call, because it is read as the
    ''' starting value.
    ''' </summary>
    Public Sub CALC_WallDX(ByVal Ws As Integer, ByRef W As WallAnalysis.WallSolver, ByRef M() As Double, ByRef Q() As Double, ByRef EI() As Double, ByRef TopM() As Double, ByRef BotM() As Double, ByRef TopV() As Double, ByVal pp As Double, ByRef DX() As Double, ByVal ST As Integer)
        Dim i As Integer 'on y axis

        Dim tfimax As Double
        Dim EIx As Double
        Dim pd As Double
        Dim k As Double
        Dim FX As Double
        Dim dxTop As Double
        Dim L As Double
        Dim M1 As Double
        Dim M2 As Double
        Dim V0 As Object
        Dim dM As Object
        Dim qi As Object
        Dim di As Object

        ' The loop reads and writes neighbouring indices, so it descends from ST. Each DX entry it
        ' writes is built from the entry at i.
        For i = ST To GetInt(0) Step -1

            ' L is the elevation difference to the neighbouring node. A zero L makes k, pd and
            ' tfimax divide by zero.
            L = W.RES.EL(i - GetInt(0)) - W.RES.EL(i) 'length of segment


            M1 = M(i)
            M2 = Q(i - GetInt(0))
            ' k is the rate at which the load changes along the segment. For example, M1=6, M2=2
            ' and L=4 give k=1.
            k = (M1 - M2) / L

            V0 = -BotM(i)
            ' dM is the part of the solver's moment change that the polynomial from the linear
            ' load and the shear V0 does not account for.
            dM = W.RES.Moment(i - GetInt(0), Ws) - W.RES.Moment(i, Ws) - (M2 * L ^ GetDouble(11) / GetDouble(11) + k * L ^ GetDouble(43) / GetDouble(92) + V0 * L)

            qi = GetInt(1)
            di = GetInt(1)

            FX = dM + (M2 * L ^ GetDouble(11) / GetDouble(11) + k * L ^ GetDouble(43) / GetDouble(92) + V0 * L)

            tfimax = TopV(i - GetInt(0))
            ' EIx is the flexural stiffness for node i and column Ws, divided by GetDouble(305).
            ' Every term of pd is divided by it.
            EIx = W.FlexuralStiffness(i, Ws) / GetDouble(305)

            ' pd adds the load, slope, shear and dM contributions, each times a power of L, plus
            ' the qi and di terms. The result is divided by EIx, which gives this segment's
            ' displacement increment.
            pd = (M2 * L ^ GetDouble(15) / GetDouble(306) + k * L ^ GetDouble(60) / GetDouble(99) + V0 * L ^ GetDouble(43) / GetInt(17) + dM * L ^ GetDouble(11) / GetInt(3) + qi * L + di) / EIx
            tfimax = (TopV(i - GetInt(0)) - TopV(i)) / L

            dxTop = (TopV(i) * L ^ GetDouble(11) / GetDouble(11) + tfimax * L ^ GetDouble(43) / GetDouble(92)) / EIx

            ' The running total: the neighbour's displacement is DX(i) plus this segment's
            ' increment, so an error at one segment carries into every node after it.
            DX(i - GetInt(0)) = DX(i) + (pd)

        Next
        ' Rescales every value from ST down to GetInt(1) by the same factor, GetDouble(95).
        For i = ST To GetInt(1) Step -1

            DX(i) = DX(i) * GetDouble(95)

        Next


        ' Overwrites the nodes past ST, up to NodeCount, with GetDouble(8). The empty Catch lets
        ' an index beyond DX's bounds end that write without raising.
        For i = ST + GetInt(0) To W.NodeCount() Step GetInt(0)

            Try
                DX(i) = GetDouble(8)

            Catch ex As Exception

            End Try

        Next
    End Sub

    ''' <summary>
    ''' Moves and tilts the displacements so that DX(SupST) equals xoffset and DX(SupEND) equals
    ''' xoffset plus desired_dhFoot. Upper and down extend the same correction to the nodes outside
    ''' the support range, and Bot pins everything from SupST onward to xoffset. Nothing happens
    ''' when SupST equals SupEND.
    ''' </summary>
    Public Sub Reallign_DX(ByVal Wst As Integer, ByRef W As WallAnalysis.WallSolver, ByVal SupST As Integer, ByVal SupEND As Integer, ByRef Dx() As Double, ByVal xoffset As Double, ByVal desired_dhFoot As Double, ByVal Bot As Boolean, ByVal Upper As Boolean, ByVal down As Boolean)

        Dim i As Integer
        Dim xs As Double
        Dim k As Double
        If SupST <> SupEND Then

            'offset
            xs = Dx(SupST) - xoffset

            ' When Upper is set, the shift also applies to the indices from SupEND - GetInt(0)
            ' down to GetInt(1), so they stay continuous with the support range.
            If Upper And SupEND > GetInt(1) Then
                For i = SupEND - GetInt(0) To GetInt(1) Step -1

                    Dx(i) = Dx(i) - xs
                Next
            End If
            If down And SupST < W.NodeCount() Then
                For i = SupST + GetInt(0) To W.NodeCount() Step GetInt(0)

                    Dx(i) = Dx(i) - xs
                Next
            End If
            ' The loop counts down from SupST to SupEND, so it touches nodes only when SupST is
            ' not below SupEND.
            For i = SupST To SupEND Step -1

                Dx(i) = Dx(i) - xs
            Next

            'slope
            k = (Dx(SupEND) - desired_dhFoot - Dx(SupST)) / (W.RES.EL(SupEND) - W.RES.EL(SupST))

            For i = SupST To SupEND Step -1

                ' Subtracts a correction that grows linearly with elevation from SupST. Because
                ' that correction is zero at SupST, the offset just set there is kept.
                Dx(i) = Dx(i) - k * (W.RES.EL(i) - W.RES.EL(SupST))
            Next

            If Upper And SupEND > GetInt(1) Then
                For i = SupEND - GetInt(0) To GetInt(1) Step -1

                    Dx(i) = Dx(i) - k * (W.RES.EL(i) - W.RES.EL(SupST))
                Next
            End If
            If down And SupST < W.NodeCount() Then
                For i = SupST + GetInt(0) To W.NodeCount() Step GetInt(0)

                    Dx(i) = Dx(i) - k * (W.RES.EL(i) - W.RES.EL(SupST))
                Next
            End If

            ' Bot overrides the tilt for SupST and every node after it, up to NodeCount, giving
            ' them the flat value xoffset.
            If Bot Then
                For i = SupST To W.NodeCount() Step GetInt(0)

                    Dx(i) = xoffset

                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Shifts and tilts the whole Dx array so that both Dx(SupST) and Dx(SupEND) become zero. All
    ''' other nodes keep their deviation from the line through the two points. Take Dx(SupST)=4,
    ''' Dx(SupEND)=10 and an elevation difference of -3: the shift leaves 6, so k=-2, and a node
    ''' halfway along with a shifted value of 3 ends at 0.
    ''' </summary>
    Sub Reallign_DX_AtTwoPoints(ByVal Wst As Integer, ByRef W As WallAnalysis.WallSolver, ByVal SupST As Integer, ByVal SupEND As Integer, ByRef Dx() As Double)

        Dim i As Integer
        Dim xs As Double
        Dim k As Double
        Dim ff As Integer
        If SupST <> SupEND Then


            xs = Dx(SupST)
            ' The loop covers Dx from GetInt(1) to the upper bound of dimension GetInt(1), not
            ' only the span between the two supports.
            ff = Dx.GetUpperBound(GetInt(1))
            For i = GetInt(1) To ff Step GetInt(0)

                Dx(i) = Dx(i) - xs
            Next

            'slope
            k = (Dx(SupEND) - Dx(SupST)) / (W.RES.EL(SupEND) - W.RES.EL(SupST))

            For i = GetInt(1) To ff Step GetInt(0)

                Dx(i) = Dx(i) - k * (W.RES.EL(i) - W.RES.EL(SupST))
            Next


        End If
    End Sub

    ''' <summary>
    ''' Does for a moment array what Reallign_DX does for displacements, but only between the
    ''' supports: M(SupST) becomes xoffset and M(SupEND) becomes MofDx. For example, after the shift
    ''' M(SupST)=1 and xoffset=1; with M(SupEND)=9 and MofDx=3, the tilt takes 6 off at SupEND,
    ''' leaving 3.
    ''' </summary>
    Public Sub Reallign_M(ByVal Wst As Integer, ByRef W As WallAnalysis.WallSolver, ByVal SupST As Integer, ByVal SupEND As Integer, ByRef M() As Double, ByVal xoffset As Double, ByVal MofDx As Double)

        Dim i As Integer
        Dim xs As Double
        Dim k As Double
        If SupST <> SupEND Then

            'offset
            xs = M(SupST) - xoffset
            ' The loop counts down from SupST to SupEND, so it only changes values when SupST is
            ' not below SupEND.
            For i = SupST To SupEND Step -1
                M(i) = M(i) - xs
            Next

            'slope
            k = (M(SupEND) - (MofDx - xoffset) - M(SupST)) / (W.RES.EL(SupEND) - W.RES.EL(SupST))

            For i = SupST To SupEND Step -1
                M(i) = M(i) - k * (W.RES.EL(i) - W.RES.EL(SupST))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds up, over the segments from ST to ENDD, the integral of each linear load segment from
    ''' k(i) to WM(i+GetInt(0)). FX_M_TRAPEZOID_RIGHT does that integration. A point-load term from
    ''' Q is then added, and the result is returned negated. For an inclined wall, the depths below
    ''' EL(ST) are stretched by wfi, the factor from ReturnWallInclinedCosSine.
    ''' </summary>
    Public Function CalculateMomentIntegralOne(ByVal W As Integer, ByVal WM() As Double, ByVal k() As Double, ByVal Q() As Double, ByVal ST As Integer, ByVal ENDD As Integer, ByRef X As WallAnalysis.WallSolver, ByRef Wall As WallAnalysis.RetainingWall) As Double

        Dim i As Integer
        Dim z As Double
        Dim fi As Double
        Dim Jx As Double
        Dim JxSum As Double
        Dim M1 As Double
        Dim ELw As Double
        Dim ELw_1 As Double
        Dim fim As Double
        Dim fim_1 As Double

        Dim wfi As Double = GetDouble(9)
        If Wall.WallIsInclined Then
            wfi = GetDouble(9) / ReturnWallInclinedCosSine(Wall)
        End If

        ' vv is the span length used to weight the point loads, stretched by wfi when the wall is
        ' inclined.
        Dim vv As Double = wfi * (X.RES.EL(ST) - X.RES.EL(ENDD))
        Dim vVL As Double

        If Wall.WallIsInclined Then

            ' vVL is where ENDD sits after stretching. It takes EL(ENDD)'s place as a span end, so
            ' the span ends keep the same spacing as the stretched nodes.
            vVL = X.RES.EL(ST) - (X.RES.EL(ST) - X.RES.EL(ENDD)) * wfi

            For i = ST To ENDD - GetInt(0)

                ELw = X.RES.EL(ST) - (X.RES.EL(ST) - X.RES.EL(i)) * wfi
                ELw_1 = X.RES.EL(ST) - (X.RES.EL(ST) - X.RES.EL(i + GetInt(0))) * wfi

                fim = k(i)
                fim_1 = WM(i + GetInt(0))

                Try
                    ' A segment with zero length adds nothing, and FX_M_TRAPEZOID_RIGHT is not
                    ' called for it.
                    If ELw_1 = ELw Then
                        Jx = GetDouble(8)
                    Else
                        Jx = FX_M_TRAPEZOID_RIGHT(fim, fim_1, ELw, ELw_1, vVL, X.RES.EL(ST))
                    End If

                Catch ex As Exception
                    Jx = GetDouble(8)
                End Try

                JxSum += Jx

            Next

        Else


            For i = ST To ENDD - GetInt(0)


                ELw = X.RES.EL(i)
                ELw_1 = X.RES.EL(i + GetInt(0))

                fim = k(i)
                fim_1 = WM(i + GetInt(0))


                Try
                    If ELw_1 = ELw Then
                        Jx = GetDouble(8)
                    Else
                        Jx = FX_M_TRAPEZOID_RIGHT(fim, fim_1, ELw, ELw_1, X.RES.EL(ENDD), X.RES.EL(ST))
                    End If

                Catch ex As Exception
                    Jx = GetDouble(8)
                End Try

                JxSum += Jx

            Next

        End If

        M1 = GetDouble(8)
        For i = ST To ENDD - GetInt(0)

            ' z is the stretched distance from the top of the span to node i+GetInt(0), and fi is
            ' the remaining distance to the far end.
            z = wfi * (X.RES.EL(ST) - X.RES.EL(i + GetInt(0)))

            fi = vv - z

            ' A load Q at depth z adds Q·fi·fi·z divided by vv raised to GetDouble(11). A load at
            ' the top (z=0) or at the bottom (fi=0) therefore adds nothing.
            M1 += Q(i + GetInt(0)) * fi * fi * z / (vv ^ GetDouble(11))

        Next

        JxSum += M1
        CalculateMomentIntegralOne = -JxSum

    End Function
    ''' <summary>
    ''' The counterpart of CalculateMomentIntegralOne for the other end of the span, with no wall
    ''' inclination. Each linear load segment is integrated in closed form, and the point-load
    ''' weighting swaps to fi·z·z. The sum is returned with its sign unchanged.
    ''' </summary>
    Public Function CalculateMomentIntegralTwo(ByVal W As Integer, ByVal WM() As Double, ByVal k() As Double, ByVal Q() As Double, ByVal ST As Integer, ByVal ENDD As Integer, ByRef X As WallAnalysis.WallSolver) As Double

        Dim i As Integer
        Dim z As Double
        Dim fi As Double
        Dim Jx As Double
        Dim JxSum As Double
        Dim LL As Double
        Dim M1 As Double
        Dim vv As Double
        Dim fim As Double
        Dim fim_1 As Double
        Dim ELw As Double
        Dim ELw_1 As Double
        Dim C1, C2, C3 As Double


        vv = X.RES.EL(ST) - X.RES.EL(ENDD)
        For i = ST To ENDD - GetInt(0)

            ' ELw and ELw_1 are the depths of the segment's two ends below EL(ST). Load values are
            ' taken between them as a straight line.
            ELw = X.RES.EL(ST) - X.RES.EL(i)
            ELw_1 = X.RES.EL(ST) - X.RES.EL(i + GetInt(0))
            fim = k(i)
            fim_1 = WM(i + GetInt(0))
            Try
                If ELw_1 = ELw Then
                    Jx = GetDouble(8)
                Else

                    ' LL is the load gradient along the segment. For example, fim=2, fim_1=6 and a
                    ' segment 2 deep give LL=2.
                    LL = (fim_1 - fim) / (ELw_1 - ELw)

                    ' C1, C2 and C3 are the coefficients of the antiderivative. Depth powers taken
                    ' with these coefficients at the two segment ends give the segment's weighted
                    ' integral.
                    C1 = -LL / GetDouble(60)
                    C2 = (vv * LL + LL * ELw - fim) / GetDouble(15)
                    C3 = (fim * vv - vv * LL * ELw) / GetDouble(43)


                    Jx = C1 * (ELw_1 ^ GetDouble(60) - ELw ^ GetDouble(60)) _
                        + C2 * (ELw_1 ^ GetDouble(15) - ELw ^ GetDouble(15)) _
                        + C3 * (ELw_1 ^ GetDouble(43) - ELw ^ GetDouble(43))
                    Jx = Jx / (vv ^ GetDouble(11))

                End If

            Catch ex As Exception
                Jx = GetDouble(8)
            End Try

            JxSum += Jx

        Next

        M1 = GetDouble(8)
        For i = ST To ENDD - GetInt(0)

            z = (X.RES.EL(ST) - X.RES.EL(i + GetInt(0)))

            fi = vv - z

            ' A load Q at depth z adds Q·fi·z·z divided by vv raised to GetDouble(11). This is the
            ' mirror of the weighting in CalculateMomentIntegralOne.
            M1 += Q(i + GetInt(0)) * fi * z * z / (vv ^ GetDouble(11))

        Next

        JxSum += M1
        CalculateMomentIntegralTwo = JxSum

    End Function
    ''' <summary>
    ''' Scales fi and fim by fixed factors, then returns a value proportional to fim·fi divided by L
    ''' raised to GetDouble(11). The result is boxed as Object.
    ''' </summary>
    Public Function ComputeDeflectionFactor(ByVal fim As Double, ByVal L As Double, ByVal fi As Double, ByVal side1 As Boolean) As Object


        Dim r As Integer = GetInt(0)

        fi /= GetDouble(95)

        fim /= GetDouble(305)

        ' r ends up as -1 whichever value side1 has, so the result always carries a negative
        ' factor.
        If side1 Then
            r = -1
        Else
            r = -1
        End If


        ComputeDeflectionFactor = r * GetInt(17) * fim * fi / L ^ GetDouble(11)


    End Function

    ''' <summary>
    ''' Integrates the distributed load qm/Wm and the point loads Q along the span from ST to ENDD.
    ''' Each segment is split into a uniform part (FX1) and a part that varies linearly (FX2). Each
    ''' part is weighted by polynomials in depth z and span L. When the span length L is not above
    ''' GetDouble(8), both sums are left at their starting value.
    ''' </summary>
    Function CalculateNormalMomentIntegralOne(ByVal iw As Integer, ByRef Wm() As Double, ByRef qm() As Double, ByRef Q() As Double, ByVal ST As Integer, ByVal ENDD As Integer, ByRef W As WallAnalysis.WallSolver) As Double


        Dim i As Double
        Dim L1 As Double
        Dim L2 As Double
        Dim fi As Double
        Dim FX1 As Double = GetDouble(8)
        Dim FX2 As Double = GetDouble(8)
        Dim L3 As Double
        Dim L4 As Double
        Dim L5 As Double
        Dim v1 As Double
        Dim L As Double = W.RES.EL(ST) - W.RES.EL(ENDD)
        Dim z2 As Double
        Dim z1 As Double
        Dim za As Double
        Dim zb As Double

        If L > GetDouble(8) Then
            ' The loop counter is a Double and is converted with CInt wherever it indexes an
            ' array. Each pass covers the segment between the previous index and i.
            For i = ST + GetInt(0) To ENDD Step GetDouble(9)

                z1 = W.RES.EL(ST) - W.RES.EL(CInt(i - GetDouble(9)))
                z2 = W.RES.EL(ST) - W.RES.EL(CInt(i))
                L1 = z2 - z1

                If L1 > GetDouble(8) Then
                    fi = qm(CInt(i - GetDouble(9)))

                    ' L2 and L3 are the same antiderivative polynomial, evaluated at z2 and at z1.
                    ' Their difference times the uniform load fi is that segment's contribution.
                    L2 = z2 * z2 / GetDouble(11) - GetDouble(11) * z2 * z2 * z2 / (GetDouble(43) * L) + z2 * z2 * z2 * z2 / (GetDouble(15) * L * L)
                    L3 = z1 ^ GetDouble(11) / GetDouble(11) - GetDouble(11) * z1 ^ GetDouble(43) / (GetDouble(43) * L) + z1 ^ GetDouble(15) / (GetDouble(15) * L * L)

                    FX1 -= fi * (L2 - L3)

                    ' v1 is the load gradient across the segment, from qm at its upper end to Wm
                    ' at its lower end.
                    v1 = (Wm(CInt(i)) - qm(CInt(i - GetDouble(9)))) / L1

                    L2 = z2 ^ GetDouble(43) / GetDouble(43) - GetDouble(11) * z2 ^ GetDouble(15) / (GetDouble(15) * L) + z2 ^ GetDouble(60) / (GetDouble(60) * L * L)
                    L4 = z1 ^ GetDouble(43) / GetDouble(43) - GetDouble(11) * z1 ^ GetDouble(15) / (GetDouble(15) * L) + z1 ^ GetDouble(60) / (GetDouble(60) * L * L)

                    L3 = z1 * (z2 ^ GetDouble(11) / GetDouble(11) - GetDouble(11) * z2 ^ GetDouble(43) / (GetDouble(43) * L) + z2 ^ GetDouble(15) / (GetDouble(15) * L * L))
                    L5 = z1 * (z1 ^ GetDouble(11) / GetDouble(11) - GetDouble(11) * z1 ^ GetDouble(43) / (GetDouble(43) * L) + z1 ^ GetDouble(15) / (GetDouble(15) * L * L))

                    ' The linear part integrates v1·(z−z1) times the weight. That is why the
                    ' z1-multiplied terms L3 and L5 are taken off the plain power terms L2 and L4.
                    FX2 -= v1 * L2 - v1 * L4 - (v1 * L3 - v1 * L5)


                End If

                ' A point load Q(i) at z2 is weighted by za·zb·zb·L. Here za and zb are the
                ' fractions of the span above and below the load, so a load at either end of the
                ' span adds nothing.
                za = z2 / L
                zb = (L - z2) / L
                L2 = Q(CInt(i)) * za * zb * zb * L
                FX1 -= L2

            Next

        End If

        CalculateNormalMomentIntegralOne = FX1 + FX2

    End Function
    ''' <summary>
    ''' The mirror of CalculateNormalMomentIntegralOne. It uses the other end's polynomial weights
    ''' and point-load weighting Ga·Ga·Gb, and combines the sums as -FX1 + FX2.
    ''' </summary>
    Function CalculateNormalMomentIntegralTwo(ByVal iw As Integer, ByRef Wm() As Double, ByRef qm() As Double, ByRef Q() As Double, ByVal ST As Integer, ByVal ENDD As Integer, ByRef W As WallAnalysis.WallSolver) As Double


        Dim i As Double
        Dim L1 As Double
        Dim fi As Double
        Dim FX1 As Double = GetDouble(8)
        Dim FX2 As Double = GetDouble(8)
        Dim L As Double = W.RES.EL(ST) - W.RES.EL(ENDD)
        Dim z2 As Double
        Dim z1 As Double
        Dim za As Double
        Dim zb As Double
        Dim Ga As Double
        Dim Gb As Double

        If L > GetDouble(8) Then
            For i = ST + GetInt(0) To ENDD Step GetDouble(9)

                z1 = W.RES.EL(ST) - W.RES.EL(CInt(i - GetDouble(9)))
                z2 = W.RES.EL(ST) - W.RES.EL(CInt(i))
                L1 = z2 - z1

                If L1 > GetDouble(8) Then
                    fi = qm(CInt(i - GetDouble(9)))
                    ' za and zb evaluate the same weighted antiderivative of the uniform load fi
                    ' at z2 and at z1.
                    za = fi * (L * z2 ^ GetDouble(43) / GetDouble(43) - z2 ^ GetDouble(15) / GetDouble(15)) / (L * L)
                    zb = fi * (L * z1 ^ GetDouble(43) / GetDouble(43) - z1 ^ GetDouble(15) / GetDouble(15)) / (L * L)

                    FX1 -= za - zb


                    fi = (Wm(CInt(i)) - qm(CInt(i - GetDouble(9)))) / L1
                    ' fi now holds the segment's load gradient. This antiderivative carries (L +
                    ' z1) and z1·L terms, so the linear ramp is measured from z1.
                    za = fi / (L * L) *
                        ((-z2 ^ GetDouble(60) / GetDouble(60)) + (L + z1) * z2 ^ GetDouble(15) / GetDouble(15) - z1 * L * z2 ^ GetDouble(43) / (GetDouble(43)))

                    zb = fi / (L * L) *
                        ((-z1 ^ GetDouble(60) / GetDouble(60)) + (L + z1) * z1 ^ GetDouble(15) / GetDouble(15) - z1 * L * z1 ^ GetDouble(43) / (GetDouble(43)))

                    FX2 += za - zb

                End If

                Ga = z2 / L
                Gb = (L - z2) / L
                za = Q(CInt(i)) * Ga * Ga * Gb * L

                FX1 -= za

            Next

        End If

        CalculateNormalMomentIntegralTwo = -FX1 + FX2

    End Function

    ''' <summary>
    ''' Splits a load that varies linearly along a segment from c to d into a rectangle of height a
    ''' plus a triangle of height b−a. The span reference points e and f are passed on to both
    ''' pieces. Any exception gives GetDouble(8).
    ''' </summary>
    Function FX_M_TRAPEZOID_RIGHT(ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef d As Double, ByRef e As Double, ByRef f As Double) As Double

        Dim T2 As Double
        Dim BASE As Double

        FX_M_TRAPEZOID_RIGHT = GetDouble(8)

        Try
            BASE = FX_M_RECT_SEGMENT_RIGHT(a, c, d, e, f)

            T2 = FX_M_TRIANGLE_SEGMENT_RIGHT(b - a, c, d, e, f)

            FX_M_TRAPEZOID_RIGHT = BASE + T2
        Catch ex As Exception
            FX_M_TRAPEZOID_RIGHT = GetDouble(8)
        End Try


    End Function

    ''' <summary>
    ''' Closed-form weighted integral of a uniform load a between positions b and c, with both
    ''' measured from d over a span of length e−d. It evaluates the same cubic expression at T1 and
    ''' at LB and takes the difference.
    ''' </summary>
    Function FX_M_RECT_SEGMENT_RIGHT(ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef d As Double, ByRef e As Double) As Double

        Dim T1 As Double
        Dim L As Double = e - d
        Dim LB As Double

        Try
            T1 = b - d
            LB = c - d
            FX_M_RECT_SEGMENT_RIGHT = a / (GetDouble(95) * L ^ GetDouble(11)) * (T1 ^ GetDouble(43) * (GetDouble(15) * L - GetDouble(43) * T1) _
            - (LB ^ GetDouble(43)) * (GetDouble(15) * L - GetDouble(43) * LB))

        Catch ex As Exception
            FX_M_RECT_SEGMENT_RIGHT = GetDouble(8)
        End Try


    End Function
    ''' <summary>
    ''' Integrates a triangular load that is zero at b and a at c by combining triangles and a
    ''' rectangle, each measured from the span reference d. b1 is the ramp's value extended linearly
    ''' to d. For example, a=4, b=2, c=4 and d=0 give b1=(0−2)·4/(4−2)=−4.
    ''' </summary>
    Function FX_M_TRIANGLE_SEGMENT_RIGHT(ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef d As Double, ByRef e As Double) As Double

        Dim T1 As Double
        Dim L As Double = e - d
        Dim LB As Double
        Dim a1 As Double
        Dim b1 As Double
        Dim z1, z2, z3 As Double


        Try
            LB = c - d
            T1 = (b - d) / L
            a1 = (c - d) / L

            b1 = (d - b) * a / (c - b)
            z1 = FX_M_TRIANGLE_R(b1, T1, L)
            z2 = FX_M_RECT_R(a, LB, L)
            z3 = b1 - a
            z3 = FX_M_TRIANGLE_R(z3, a1, L)
            ' The large triangle up to T1, minus the rectangle a over LB, minus the triangle of
            ' height b1−a over a1, leaves the part of the load between b and c.
            FX_M_TRIANGLE_SEGMENT_RIGHT = z1 - z2 - z3
        Catch ex As Exception
            FX_M_TRIANGLE_SEGMENT_RIGHT = GetDouble(8)

        End Try


    End Function
    Function FX_M_TRIANGLE_R(ByRef a As Double, ByRef b As Double, ByRef c As Double) As Double

        Try
            ' A triangular load of height a, at relative position b along span c, contributes a·b
            ' raised to GetDouble(43), scaled by c and a fixed factor, and reduced linearly as b
            ' grows.
            FX_M_TRIANGLE_R = a * b ^ GetDouble(43) * (c ^ GetDouble(11) / GetDouble(98)) * (GetDouble(60) - GetDouble(43) * b)


        Catch ex As Exception
            FX_M_TRIANGLE_R = GetDouble(8)
        End Try

    End Function
    Function FX_M_RECT_R(ByRef a As Double, ByRef b As Double, ByRef c As Double) As Double

        Try
            ' A rectangular load a up to position b on span c uses the same cubic form as
            ' FX_M_RECT_SEGMENT_RIGHT, with the span squared in the divisor.
            FX_M_RECT_R = a * b ^ GetDouble(43) * (GetDouble(15) * c - GetDouble(43) * b) / (GetDouble(95) * c ^ GetDouble(11))
        Catch ex As Exception
            FX_M_RECT_R = GetDouble(8)
        End Try


    End Function


    ''' <summary>
    ''' Returns GetDouble(9) for a vertical wall. For an inclined wall it multiplies BetaWall by
    ''' GetDouble(10)/GetDouble(90) and passes the product to Math.Cos, which takes radians.
    ''' </summary>
    Function ReturnWallInclinedCosSine(ByRef f As WallAnalysis.RetainingWall) As Double

        ReturnWallInclinedCosSine = GetDouble(9)

        If f.WallIsInclined Then ReturnWallInclinedCosSine = Math.Cos(f.BetaWall * GetDouble(10) / GetDouble(90))

    End Function
    ''' <summary>
    ''' Multiplies column ws of W.RES.Moment by nm, in place, for every row from GetInt(1) to the
    ''' bound of dimension GetInt(1). An out-of-range index stops the scaling part way, and the
    ''' empty Catch hides it.
    ''' </summary>
    Public Sub Multiply_WallM(ByRef W As WallAnalysis.WallSolver, ByRef ws As Integer, ByRef nm As Double)

        Try


            For ii = GetInt(1) To W.RES.Moment.GetUpperBound(GetInt(1)) Step GetInt(0)
                W.RES.Moment(ii, ws) *= nm

            Next

        Catch ex As Exception

        End Try
    End Sub
    Public Sub Multiply_WallV(ByRef W As WallAnalysis.WallSolver, ByRef ws As Integer, ByRef nm As Double)

        Try


            ' The row range comes from Moment's bound, so ShearI and ShearJ must have at least as
            ' many rows.
            For ii = GetInt(1) To W.RES.Moment.GetUpperBound(GetInt(1)) Step GetInt(0)
                W.RES.ShearI(ii, ws) *= nm
                W.RES.ShearJ(ii, ws) *= nm

            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Here ws chooses the load case whose F_Wall factor is used. Each column index ii up to
    ''' Moment's GetInt(0) bound is passed on as the column to scale, so every column gets the same
    ''' factor.
    ''' </summary>
    Public Sub Multiply_WallMV(ByRef W As WallAnalysis.WallSolver, ByRef G As SoilCodeDefaults.SoilCodeSet, ByRef ws As Integer)

        Try


            For ii = GetInt(1) To W.RES.Moment.GetUpperBound(GetInt(0)) Step GetInt(0)
                Multiply_WallM(W, ii, G.Cases(ws).F_Wall)
                Multiply_WallV(W, ii, G.Cases(ws).F_Wall)

            Next

        Catch ex As Exception

        End Try
    End Sub


    Sub Multiply_Wall_Hoop(ByRef W As WallAnalysis.WallSolver, ByRef ws As Integer, ByRef nm As Double)

        Try


            ' ap and aq in column ws are scaled together by the same factor, so their ratio stays
            ' the same.
            For ii = GetInt(1) To W.RES.ap.GetUpperBound(GetInt(1)) Step GetInt(0) 'ii row, ws columns
                W.RES.ap(ii, ws) *= nm
                W.RES.aq(ii, ws) *= nm

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Scales a single support's axial force and both end forces at stage index ii, in place.
    ''' </summary>
    Public Sub Multiply_SupportR(ByRef S As SoilReinforcement.Support, ByVal ii As Integer, ByVal nm As Double)

        Try


            S.AxialForces(ii) *= nm
            S.FxEND(ii) *= nm
            S.FxST(ii) *= nm


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Applies the anchor factor of load case ws to every support and every stage index. The stage
    ''' count comes from the IsActive bound of support GetInt(1). Type 3 takes F_ANCH_P and types
    ''' 0–2, 4 and 5 take F_ANCH_T.
    ''' </summary>
    Public Sub Multiply_SupportF_ALL(ByRef S As List(Of SoilReinforcement.Support), ByRef G As SoilCodeDefaults.SoilCodeSet, ByRef ws As Integer)

        Dim ic As Integer
        Dim i As Integer
        Dim nc As Integer
        Dim nm As Double
        If S.Count = 0 Then Return
        Try
            nc = S.Count - GetInt(0)
            nc = S(GetInt(1)).IsActive.GetUpperBound(GetInt(1))

            For ic = GetInt(1) To S.Count - GetInt(0)

                For i = GetInt(1) To nc Step GetInt(0)
                    ' A Type outside 0–5 matches no Case, so nm keeps its value from the previous
                    ' pass. On the very first pass that value is 0.
                    Select Case S(ic).Type
                        Case 0
                            nm = G.Cases(ws).F_ANCH_T
                        Case 1
                            nm = G.Cases(ws).F_ANCH_T
                        Case 2
                            nm = G.Cases(ws).F_ANCH_T
                        Case 3
                            nm = G.Cases(ws).F_ANCH_P
                        Case 4
                            nm = G.Cases(ws).F_ANCH_T
                        Case 5
                            nm = G.Cases(ws).F_ANCH_T
                    End Select
                    Multiply_SupportR(S(ic), i, nm)
                Next

            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' For each support and each stage, copies into the support the value of larger magnitude from
    ''' each pair of envelope arrays, for the axial force, the start force and the end force. The
    ''' sign is kept, and a tie goes to the first array of the pair. For example, Fx=−12 and FX2=8
    ''' store −12.
    ''' </summary>
    Public Sub Copy_EnvelopesToSupportReactions(ByRef S As List(Of SoilReinforcement.Support), ByRef Gr As List(Of StageListHelpers.StageSettings), ByRef Fx As Double(,), ByRef FX2 As Double(,), ByRef Fxe As Double(,), ByRef Fxe2 As Double(,), ByRef FXEND As Double(,), ByRef FXEND2 As Double(,), ByRef G As SummaryTableBuilder.DesignSection)

        Dim ic As Integer
        Dim i As Integer
        Dim nc As Integer
        If S.Count = 0 Then Return
        Try
            nc = S.Count - GetInt(0)
            ' Stages are limited to the smaller of the first support's IsActive bound and Fx's
            ' dimension-GetInt(0) bound, so that no array in the pair is indexed past its end.
            nc = Math.Min(S(GetInt(1)).IsActive.GetUpperBound(GetInt(1)), Fx.GetUpperBound(GetInt(0)))

            For ic = GetInt(1) To S.Count - GetInt(0)

                For i = GetInt(1) To nc Step GetInt(0)
                    ' When the design section uses springs, a stage whose spring has not been
                    ' calculated keeps the reactions it already has, and nothing is copied for it.
                    If Not Gr(i).SpringIsCalculated = True And G.UseSprings Then


                    Else

                        If Math.Abs(Fx(ic, i)) >= Math.Abs(FX2(ic, i)) Then

                            S(ic).AxialForces(i) = Fx(ic, i)
                        Else
                            S(ic).AxialForces(i) = FX2(ic, i)

                        End If

                        If Math.Abs(Fxe(ic, i)) >= Math.Abs(Fxe2(ic, i)) Then
                            S(ic).FxST(i) = Fxe(ic, i)
                        Else
                            S(ic).FxST(i) = Fxe2(ic, i)

                        End If

                        If Math.Abs(FXEND(ic, i)) >= Math.Abs(FXEND2(ic, i)) Then
                            S(ic).FxEND(i) = FXEND(ic, i)
                        Else
                            S(ic).FxEND(i) = FXEND2(ic, i)

                        End If
                    End If
                Next

            Next
        Catch ex As Exception

        End Try


    End Sub

End Module
