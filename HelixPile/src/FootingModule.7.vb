' Converts a footing's dimensions and load arrays between unit systems, computes its self-weight,
' finds its plan-area overlap with a rectangle, and finds the stress that a uniformly loaded
' footing causes at a point below its base. Unit conversion runs through modifyunits, which
' converts the footing's own fields and then passes the same factors to its piles and its three
' load collections. The pressure routines turn a load combination's total into a uniform pressure
' over BaseWidthX × BaseWidthY. They then split the footing into four signed corner rectangles
' relative to the query point and sum qX_Rectangular_Surface_AtCorner over them. The FLIPBxBy
' variant first rotates and transforms the footing corners and works on their bounding box.
Option Explicit On
Partial Module FootingModule
    Partial Class Footing

        ''' <summary>
        ''' Scales every length field by UNITS.L, scales pressures and shears by UNITS.PoissonRatio,
        ''' and scales moments and torsion by UNITS.Moment. With RoundItems set, lengths are rounded
        ''' to UNITS.h decimals, pressures and shears to UNITS.rF, and moments and torsion to
        ''' UNITS.q. Each call multiplies the current values, so calling it twice applies the factor
        ''' twice.
        ''' </summary>
        Public Sub UnitConvert_Footing(ByVal UNITS As UnitConversions.UnitConversion, ByVal RoundItems As Boolean)
            Dim i As Integer
            ' Widths, depths, length, thickness, plan centre, base elevation and wall dimensions
            ' all use the same length factor.
            BaseWidthX = BaseWidthX * UNITS.L
            BaseWidthY = BaseWidthY * UNITS.L
            DepthX = DepthX * UNITS.L
            DepthY = DepthY * UNITS.L
            Depth2 = Depth2 * UNITS.L
            Length = Length * UNITS.L
            Thickness = Thickness * UNITS.L
            CenterX = CenterX * UNITS.L
            CenterY = CenterY * UNITS.L
            BaseElevation = BaseElevation * UNITS.L
            Hwalls = Hwalls * UNITS.L
            Twalls = Twalls * UNITS.L
            ' The loop bound comes from IsActive, so Pressures, MomentX, MomentY, ShearX, ShearY
            ' and Torsion must each have at least as many slots as IsActive or the indexing
            ' throws.
            For i = 0 To IsActive.GetUpperBound(0)
                Pressures(i) = Pressures(i) * UNITS.PoissonRatio
                MomentX(i) = MomentX(i) * UNITS.Moment
                MomentY(i) = MomentY(i) * UNITS.Moment
                ShearX(i) = ShearX(i) * UNITS.PoissonRatio
                ShearY(i) = ShearY(i) * UNITS.PoissonRatio
                Torsion(i) = Torsion(i) * UNITS.Moment
            Next i
            ' Rounding runs only after all scaling is done, so 1.23456 with UNITS.h = 2 becomes
            ' 1.23 in the converted units, not in the original ones.
            If RoundItems Then
                BaseWidthX = Math.Round(BaseWidthX, UNITS.h)
                BaseWidthY = Math.Round(BaseWidthY, UNITS.h)
                DepthX = Math.Round(DepthX, UNITS.h)
                DepthY = Math.Round(DepthY, UNITS.h)
                Depth2 = Math.Round(Depth2, UNITS.h)
                Length = Math.Round(Length, UNITS.h)
                Thickness = Math.Round(Thickness, UNITS.h)
                CenterX = Math.Round(CenterX, UNITS.h)
                CenterY = Math.Round(CenterY, UNITS.h)
                BaseElevation = Math.Round(BaseElevation, UNITS.h)
                Hwalls = Math.Round(Hwalls, UNITS.h)
                Twalls = Math.Round(Twalls, UNITS.h)
                For i = 0 To IsActive.GetUpperBound(0)
                    Pressures(i) = Math.Round(Pressures(i), UNITS.rF)
                    MomentX(i) = Math.Round(MomentX(i), UNITS.q)
                    MomentY(i) = Math.Round(MomentY(i), UNITS.q)
                    ShearX(i) = Math.Round(ShearX(i), UNITS.rF)
                    ShearY(i) = Math.Round(ShearY(i), UNITS.rF)
                    Torsion(i) = Math.Round(Torsion(i), UNITS.q)
                Next i
            End If
        End Sub
        ''' <summary>
        ''' Converts the footing's own fields first, then each pile, then each load group, area load
        ''' and linear load, all with the same UNITS and RoundItems. Only the piles receive
        ''' CollSecs_Report. An empty collection is simply passed over by its loop.
        ''' </summary>
        Public Sub modifyunits(ByRef UNITS As UnitConversions.UnitConversion, ByRef RoundItems As Boolean, ByRef CollSecs_Report As SummaryTableBuilder.DesignSection)
            Dim fp As FootingPile
            Dim MyFootingLoad As Loads.LoadGroup
            Dim MyFootingAreaLoad As AreaLoads.AreaLoad
            Dim MyFootingLinearLoad As LinearLoadModule.LinearLoad
            UnitConvert_Footing(UNITS, RoundItems)
            For Each fp In Me.Piles
                fp.modifyunits(UNITS, RoundItems, CollSecs_Report)
            Next fp
            For Each MyFootingLoad In Me.MyLoads
                MyFootingLoad.ModifyUnits(UNITS, RoundItems)
            Next MyFootingLoad
            For Each MyFootingAreaLoad In Me.MyAreaLoads
                MyFootingAreaLoad.ModifyUnits(UNITS, RoundItems)
            Next MyFootingAreaLoad
            For Each MyFootingLinearLoad In Me.MyLinearLoads
                MyFootingLinearLoad.ModifyUnits(UNITS, RoundItems)
            Next MyFootingLinearLoad
        End Sub
        ''' <summary>
        ''' Returns the footing's self-weight per unit plan area: Thickness times the unit weight g
        ''' of the selected material. MaterialType 0 reads the concrete table and 1 the steel table.
        ''' Any other value leaves the unit weight at 0, so the result is 0.
        ''' </summary>
        Public Function returnWeightPressure()
            Dim conWeightPressure As Double
            ' Clamps both material indices down to the last entry of the project's concrete and
            ' steel tables. The clamped values are written back to the fields, so later calls see
            ' them too.
            ConcMatIndex = Math.Min(ConcMatIndex, CountryLookup.Project3D.Concrete.GetUpperBound(0))
            SteelMatIndex = Math.Min(SteelMatIndex, CountryLookup.Project3D.Steel.GetUpperBound(0))
            Select Case MaterialType
                Case 0
                    conWeightPressure = CountryLookup.Concrete(ConcMatIndex).g
                Case 1
                    conWeightPressure = CountryLookup.Steel(SteelMatIndex).g
            End Select

            'Weight pressure of the footing block:
            Return Thickness * conWeightPressure
        End Function
        ''' <summary>
        ''' Plan area times thickness times the given unit weight; for example 2 × 3 × 0.5 × 24
        ''' gives 72. The argument is only read, never changed.
        ''' </summary>
        Public Function CALC_FootingWeight(ByRef conWeightPressure As Double) As Double
            'Weight of Concrete Block:
            Return BaseWidthX * BaseWidthY * Thickness * conWeightPressure
        End Function
        ''' <summary>
        ''' Returns the plan area shared by the footing and the rectangle spanned by xmin..xmax and
        ''' ymin..ymax. The footing is taken as axis-aligned from CenterX, CenterY, BaseWidthX and
        ''' BaseWidthY; THETA is not used here.
        ''' </summary>
        Public Function A_FootingWithinXY(ByRef xmin As Double, ByRef xmax As Double, ByRef ymin As Double, ByRef ymax As Double) As Double
            Dim EL1 As Double, EL2 As Double, L1 As Double, L2 As Double
            Dim L4 As Double
            Dim X12 As Double, Y12 As Double
            Dim ctX As Double, ctY As Double
            Dim U As Double, V As Double
            Dim xLo As Double, xHi As Double, yLo As Double, yHi As Double
            A_FootingWithinXY = 0

            ' Sorting each pair of bounds lets callers pass the limits in either order.
            xLo = Math.Min(xmin, xmax)
            xHi = Math.Max(xmin, xmax)
            yLo = Math.Min(ymin, ymax)
            yHi = Math.Max(ymin, ymax)

            'Find half-lengths of EL
            U = Me.BaseWidthX / 2
            V = Me.BaseWidthY / 2

            ' EL1 and EL2 are the right and left footing edges, and L1 and L4 the top and bottom
            ' edges; L2 repeats L1 for the overlap's top.
            EL1 = Me.CenterX + U
            EL2 = Me.CenterX - U
            L4 = Me.CenterY - V
            L1 = Me.CenterY + V
            L2 = L1
            '
            'CASE 1: FOOTING FULLY OUTSIDE THE RECTANGLE.
            '
            If ((EL2 >= xHi) OrElse (EL1 <= xLo) OrElse (L4 >= yHi) OrElse (L1 <= yLo)) Then Exit Function
            '
            'CASE 2: Part of the footing is inside the rectangle.
            '
            'Generic equations for the Shared Area by 2 Rectangles:
            '(diagonal corners of the shared area:
            ctX = Math.Max(EL2, xLo)
            ' Worked example: a footing centred at (0,0), 4 wide by 2 deep, spans x −2..2 and y
            ' −1..1. With query x 1..5 and y 0..3, the overlap runs x 1..2 and y 0..1, giving an
            ' area of 1. Rectangles that only touch along an edge have already returned 0 through
            ' the early exit.
            ctY = Math.Max(L4, yLo)
            X12 = Math.Min(EL1, xHi)
            Y12 = Math.Min(L2, yHi)
            '
            A_FootingWithinXY = (X12 - ctX) * (Y12 - ctY)
            ' The clamp keeps the returned area from ever being negative.
            If A_FootingWithinXY < 0 Then A_FootingWithinXY = 0
        End Function


        ''' <summary>
        ''' Returns the stress at (x, y, z) from the load combination's total spread uniformly over
        ''' the footing base, using corner superposition. Each branch picks four rectangles running
        ''' from the point's plan position to the footing corners, signed +1 or −1 so their signed
        ''' areas add up to exactly the footing. qX_Rectangular_Surface_AtCorner then evaluates each
        ''' rectangle at depth BaseElevation − z.
        ''' </summary>
        Public Function qX_Footing_Rect_AtXYZ(ByVal Load_combination_number As Integer, ByRef x As Double, ByRef y As Double, ByRef z As Double) As Double
            Dim i As Integer
            Dim qX_integral As Double
            Dim pi As Integer
            Dim K() As Double, L() As Double, zV() As Double, C() As Double, r() As Double
            Dim P_max As Double
            Dim EL1, EL2, L1, L3, L4, C_EL1, C_L1, C_L2, U, V As Double
            qX_Footing_Rect_AtXYZ = 0
            '
            U = Me.BaseWidthX / 2
            V = Me.BaseWidthY / 2
            '
            EL1 = Me.CenterX + U
            EL2 = Me.CenterX - U
            ' L3 and C_EL1 repeat the left and right edges, and C_L1 and C_L2 repeat the bottom
            ' and top edges, so the branches below reuse the same four edge values under different
            ' names.
            L3 = EL2
            C_EL1 = EL1
            '
            L4 = Me.CenterY - V
            C_L1 = L4
            L1 = Me.CenterY + V
            C_L2 = L1
            '
            pi = 3 'Upper index of the four corner points
            ReDim K(pi)
            ReDim L(pi)
            ReDim zV(pi)
            ReDim C(pi)
            ReDim r(pi)
            ' Uniform pressure is the total divided by base area, with Load_combination_number
            ' indexing Pressures directly. A zero width gives infinity or NaN here rather than an
            ' exception, since these are Doubles.
            P_max = Pressures(Load_combination_number) / (BaseWidthX * BaseWidthY)
            '
            ' The pressure at (x, y, z) is the sum of the four corner rectangles
            ' from the point to the footing corners, each weighted by +1 or -1.

            If (x >= EL1) And (y <= L4) Then
                ' Point right of and below the footing: big rectangle to the far corner, minus the
                ' two strips, plus the near corner rectangle. With footing x 0..2, y 0..2 and
                ' point (3, −1): 3×3 − 3×1 − 1×3 + 1×1 = 4, which is the footing area.
                L(0) = Math.Abs(x - L3)
                C(0) = Math.Abs(L1 - y)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - EL2)
                C(1) = Math.Abs(C_L1 - y)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - C_EL1)
                C(2) = Math.Abs(C_L2 - y)
                zV(2) = Me.BaseElevation - z
                r(2) = -1
                '
                L(3) = Math.Abs(x - EL1)
                C(3) = Math.Abs(L4 - y)
                zV(3) = Me.BaseElevation - z
                r(3) = 1
            ElseIf (x >= EL1) And (y >= C_L2) Then

                ' Right of and above the footing: the same pattern, mirrored in y.
                L(0) = Math.Abs(x - EL2)
                C(0) = Math.Abs(C_L1 - y)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - L3)
                C(1) = Math.Abs(L1 - y)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - EL1)
                C(2) = Math.Abs(L4 - y)
                zV(2) = Me.BaseElevation - z
                r(2) = -1
                '
                L(3) = Math.Abs(x - C_EL1)
                C(3) = Math.Abs(C_L2 - y)
                zV(3) = Me.BaseElevation - z
                r(3) = 1
            ElseIf (x >= EL1) And (y > L4) And (y < C_L2) Then
                ' Right of the footing and within its y range: the footing is split at the point's
                ' y, and each half is a far rectangle minus the near strip. For footing 0..2 and
                ' point (3, 1): (3×1 − 1×1) + (3×1 − 1×1) = 4.
                L(0) = Math.Abs(x - EL2)
                C(0) = Math.Abs(C_L1 - y)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - EL1)
                C(1) = Math.Abs(L4 - y)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - L3)
                C(2) = Math.Abs(L1 - y)
                zV(2) = Me.BaseElevation - z
                r(2) = 1
                '
                L(3) = Math.Abs(x - C_EL1)
                C(3) = Math.Abs(C_L2 - y)
                zV(3) = Me.BaseElevation - z
                r(3) = -1
            ElseIf (x >= EL2) And (x < EL1) And (y < L4) Then
                ' Below the footing and within its x span: split at the point's x, with each half
                ' a far rectangle minus the near strip.
                L(0) = Math.Abs(x - C_EL1)
                C(0) = Math.Abs(C_L2 - y)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - EL1)
                C(1) = Math.Abs(L4 - y)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - L3)
                C(2) = Math.Abs(L1 - y)
                zV(2) = Me.BaseElevation - z
                r(2) = 1
                '
                L(3) = Math.Abs(x - EL2)
                C(3) = Math.Abs(C_L1 - y)
                zV(3) = Me.BaseElevation - z
                r(3) = -1
            ElseIf (x >= EL2) And (x < EL1) And (y > L1) Then

                L(0) = Math.Abs(x - EL1)
                C(0) = Math.Abs(L4 - y)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - C_EL1)
                C(1) = Math.Abs(C_L2 - y)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - EL2)
                C(2) = Math.Abs(C_L1 - y)
                zV(2) = Me.BaseElevation - z
                r(2) = 1
                '
                L(3) = Math.Abs(x - L3)
                C(3) = Math.Abs(L1 - y)
                zV(3) = Me.BaseElevation - z
                r(3) = -1
            ElseIf (x < EL2) And (y <= L4) Then

                L(0) = Math.Abs(x - C_EL1)
                C(0) = Math.Abs(C_L2 - y)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - L3)
                C(1) = Math.Abs(L1 - y)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - EL1)
                C(2) = Math.Abs(L4 - y)
                zV(2) = Me.BaseElevation - z
                r(2) = -1
                '
                L(3) = Math.Abs(x - EL2)
                C(3) = Math.Abs(C_L1 - y)
                zV(3) = Me.BaseElevation - z
                r(3) = 1
            ElseIf (x < EL2) And (y > L4) And (y < L1) Then

                L(0) = Math.Abs(x - EL1)
                C(0) = Math.Abs(L4 - y)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - EL2)
                C(1) = Math.Abs(C_L1 - y)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - C_EL1)
                C(2) = Math.Abs(C_L2 - y)
                zV(2) = Me.BaseElevation - z
                r(2) = 1
                '
                L(3) = Math.Abs(x - L3)
                C(3) = Math.Abs(L1 - y)
                zV(3) = Me.BaseElevation - z
                r(3) = -1
            ElseIf (x < EL2) And (y >= L1) Then

                L(0) = Math.Abs(x - EL1)
                C(0) = Math.Abs(L4 - y)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - C_EL1)
                C(1) = Math.Abs(C_L2 - y)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - EL2)
                C(2) = Math.Abs(C_L1 - y)
                zV(2) = Me.BaseElevation - z
                r(2) = -1

                L(3) = Math.Abs(x - L3)
                C(3) = Math.Abs(L1 - y)
                zV(3) = Me.BaseElevation - z
                r(3) = 1

            ElseIf (x >= EL2) And (x <= EL1) And (y >= L4) And (y <= C_L2) Then
                '*** CENTER
                L(0) = Math.Abs(x - EL1)
                ' Inside the footing: the point cuts it into four rectangles that each have a
                ' corner at the point, so all four add with +1. Points exactly on the right edge
                ' were already taken by the earlier branches, where the zero-width rectangles
                ' contribute nothing.
                C(0) = Math.Abs(L4 - y)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - EL2)
                C(1) = Math.Abs(C_L1 - y)
                zV(1) = Me.BaseElevation - z
                r(1) = 1
                '
                L(2) = Math.Abs(x - L3)
                C(2) = Math.Abs(L1 - y)
                zV(2) = Me.BaseElevation - z
                r(2) = 1
                '
                L(3) = Math.Abs(x - C_EL1)
                C(3) = Math.Abs(C_L2 - y)
                zV(3) = Me.BaseElevation - z
                r(3) = 1

            End If
            ' All four zV entries hold the same depth, so testing the last one decides for the
            ' whole sum, and points above the base return 0. An exception in one term leaves the
            ' running sum unchanged, dropping only that term.
            For i = 0 To pi
                Try
                    If zV(pi) >= 0 Then
                        ' C, the extent along y, is passed as the corner function's x, and L, the
                        ' extent along x, as its y. That function treats its two sides
                        ' differently, so this order matters.
                        Dim C_lf = qX_Rectangular_Surface_AtCorner(C(i), L(i), P_max,
                                zV(i))
                        qX_integral += r(i) * C_lf
                    End If
                Catch ex As Exception
                    qX_integral = qX_integral
                End Try
            Next

            Return qX_integral
        End Function


        ''' <summary>
        ''' Uses the same corner superposition as qX_Footing_Rect_AtXYZ, but on footing corners that
        ''' are first rotated by THETA about the footing centre. The rotated corners are then passed
        ''' with x, y and xoffSet to GeometryHelpers.TransformCoordinatesXref. The region tests
        ''' compare x and a y of 0 (y_Ref) against the min and max of the transformed corners.
        ''' </summary>
        Public Function qX_Footing_Rect_AtXYZ_FLIPBxBy(ByVal Load_combination_number As Integer, ByRef x As Double, ByRef y As Double, ByRef z As Double, xoffSet As Double) As Double
            Dim i As Integer
            Dim qX_integral As Double
            Dim pi As Integer
            Dim K() As Double, L() As Double, zV() As Double, C() As Double, r() As Double
            Dim P_max As Double
            qX_Footing_Rect_AtXYZ_FLIPBxBy = 0
            ' Corners are stored in the order right-bottom, left-bottom, left-top, right-top, so
            ' indices 0 and 3 share the right edge and 2 and 3 share the top edge.
            Dim FootXs(3), FootYs(3) As Double
            FootXs(0) = Me.CenterX + Me.BaseWidthX / 2
            FootXs(1) = Me.CenterX - Me.BaseWidthX / 2
            FootXs(2) = FootXs(1)
            FootXs(3) = FootXs(0)
            FootYs(0) = Me.CenterY - Me.BaseWidthY / 2
            FootYs(1) = FootYs(0)
            FootYs(2) = Me.CenterY + Me.BaseWidthY / 2
            FootYs(3) = FootYs(2)
            ' Rotation is skipped when THETA is 0; otherwise THETA goes through ToRadians before
            ' the rotation about the footing centre.
            If Not Me.THETA = 0 Then

                GeometryHelpers.Rotate_CoordinatesMult(FootXs, FootYs, Me.CenterX, Me.CenterY, GeometryHelpers.ToRadians(THETA))
            End If
            ' The corner arrays are handed over together with the point's x and y and the offset.
            ' From here on the point's y is read as 0 through y_Ref, while x is used as it stands.
            GeometryHelpers.TransformCoordinatesXref(FootXs, FootYs, x, y, xoffSet, False)
            pi = 3 'Upper index of the four corner points
            ReDim K(pi)
            ReDim L(pi)
            ReDim zV(pi)
            ReDim C(pi)
            ReDim r(pi)
            P_max = Pressures(Load_combination_number) / (BaseWidthX * BaseWidthY)
            '
            ' The pressure at the point is the sum of the four corner rectangles
            ' from the point to the footing corners, each weighted by +1 or -1.
            Dim y_Ref As Double = 0
            ' These bounds of the transformed corners define a box, and every branch below works
            ' on this box rather than on the corner polygon itself.
            Dim y_Min As Double = GeometryHelpers.Array_FindMin(FootYs)
            Dim y_Max As Double = GeometryHelpers.Array_FindMax(FootYs)
            Dim x_Min As Double = GeometryHelpers.Array_FindMin(FootXs)
            Dim x_Max As Double = GeometryHelpers.Array_FindMax(FootXs)
            '
            If (x >= x_Max) And (y_Ref <= y_Min) Then
                ' Right of the box, with y_Ref at or below it: far rectangle, minus the two
                ' strips, plus the near corner, as in the unrotated version.
                L(0) = Math.Abs(x - x_Min)
                C(0) = Math.Abs(y_Max - y_Ref)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - x_Min)
                C(1) = Math.Abs(y_Min - y_Ref)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - x_Max)
                C(2) = Math.Abs(y_Max - y_Ref)
                zV(2) = Me.BaseElevation - z
                r(2) = -1
                '
                L(3) = Math.Abs(x - x_Max)
                C(3) = Math.Abs(y_Min - y_Ref)
                zV(3) = Me.BaseElevation - z
                r(3) = 1
            ElseIf (x >= x_Max) And (y_Ref >= y_Max) Then

                L(0) = Math.Abs(x - x_Min)
                C(0) = Math.Abs(y_Min - y_Ref)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - x_Min)
                C(1) = Math.Abs(y_Max - y_Ref)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - x_Max)
                C(2) = Math.Abs(y_Min - y_Ref)
                zV(2) = Me.BaseElevation - z
                r(2) = -1
                '
                L(3) = Math.Abs(x - x_Max)
                C(3) = Math.Abs(y_Max - y_Ref)
                zV(3) = Me.BaseElevation - z
                r(3) = 1
            ElseIf (x >= x_Max) And (y_Ref > y_Min) And (y_Ref < y_Max) Then
                ' Right of the box, with y_Ref strictly inside its y range: the box is split at
                ' y_Ref, and each half is a far rectangle minus the near strip.
                L(0) = Math.Abs(x - x_Min)
                C(0) = Math.Abs(y_Min - y_Ref)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - x_Max)
                C(1) = Math.Abs(y_Min - y_Ref)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - x_Min)
                C(2) = Math.Abs(y_Max - y_Ref)
                zV(2) = Me.BaseElevation - z
                r(2) = 1
                '
                L(3) = Math.Abs(x - x_Max)
                C(3) = Math.Abs(y_Max - y_Ref)
                zV(3) = Me.BaseElevation - z
                r(3) = -1
            ElseIf (x >= x_Min) And (x < x_Max) And (y_Ref < y_Min) Then
                L(0) = Math.Abs(x - x_Max)
                C(0) = Math.Abs(y_Max - y_Ref)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - x_Max)
                C(1) = Math.Abs(y_Min - y_Ref)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - x_Min)
                C(2) = Math.Abs(y_Max - y_Ref)
                zV(2) = Me.BaseElevation - z
                r(2) = 1
                '
                L(3) = Math.Abs(x - x_Min)
                C(3) = Math.Abs(y_Min - y_Ref)
                zV(3) = Me.BaseElevation - z
                r(3) = -1

            ElseIf (x >= x_Min) And (x < x_Max) And (y_Ref > y_Max) Then

                L(0) = Math.Abs(x - x_Max)
                C(0) = Math.Abs(y_Min - y_Ref)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - x_Max)
                C(1) = Math.Abs(y_Max - y_Ref)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - x_Min)
                C(2) = Math.Abs(y_Min - y_Ref)
                zV(2) = Me.BaseElevation - z
                r(2) = 1
                '
                L(3) = Math.Abs(x - x_Min)
                C(3) = Math.Abs(y_Max - y_Ref)
                zV(3) = Me.BaseElevation - z
                r(3) = -1
            ElseIf (x < x_Min) And (y_Ref <= y_Min) Then

                ' Left of and below the box: the same inclusion–exclusion, now with x_Max as the
                ' far edge and x_Min as the near one.
                L(0) = Math.Abs(x - x_Max)
                C(0) = Math.Abs(y_Max - y_Ref)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - x_Min)
                C(1) = Math.Abs(y_Max - y_Ref)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - x_Max)
                C(2) = Math.Abs(y_Min - y_Ref)
                zV(2) = Me.BaseElevation - z
                r(2) = -1
                '
                L(3) = Math.Abs(x - x_Min)
                C(3) = Math.Abs(y_Min - y_Ref)
                zV(3) = Me.BaseElevation - z
                r(3) = 1
            ElseIf (x < x_Min) And (y_Ref > y_Min) And (y_Ref < y_Max) Then

                L(0) = Math.Abs(x - x_Max)
                C(0) = Math.Abs(y_Min - y_Ref)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - x_Min)
                C(1) = Math.Abs(y_Min - y_Ref)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - x_Max)
                C(2) = Math.Abs(y_Max - y_Ref)
                zV(2) = Me.BaseElevation - z
                r(2) = 1
                '
                L(3) = Math.Abs(x - x_Min)
                C(3) = Math.Abs(y_Max - y_Ref)
                zV(3) = Me.BaseElevation - z
                r(3) = -1
            ElseIf (x < x_Min) And (y_Ref >= y_Max) Then

                L(0) = Math.Abs(x - x_Max)
                C(0) = Math.Abs(y_Min - y_Ref)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - x_Max)
                C(1) = Math.Abs(y_Max - y_Ref)
                zV(1) = Me.BaseElevation - z
                r(1) = -1
                '
                L(2) = Math.Abs(x - x_Min)
                C(2) = Math.Abs(y_Min - y_Ref)
                zV(2) = Me.BaseElevation - z
                r(2) = -1

                L(3) = Math.Abs(x - x_Min)
                C(3) = Math.Abs(y_Max - y_Ref)
                zV(3) = Me.BaseElevation - z
                r(3) = 1
            ElseIf (x >= x_Min) And (x <= x_Max) And (y_Ref >= y_Min) And (y_Ref <= y_Max) Then
                '*** CENTER
                L(0) = Math.Abs(x - x_Max)
                ' Point inside the box: four rectangles meet at the point and all are added.
                C(0) = Math.Abs(y_Min - y_Ref)
                zV(0) = Me.BaseElevation - z
                r(0) = 1
                '
                L(1) = Math.Abs(x - x_Min)
                C(1) = Math.Abs(y_Min - y_Ref)
                zV(1) = Me.BaseElevation - z
                r(1) = 1
                '
                L(2) = Math.Abs(x - x_Min)
                C(2) = Math.Abs(y_Max - y_Ref)
                zV(2) = Me.BaseElevation - z
                r(2) = 1
                '
                L(3) = Math.Abs(x - x_Max)
                C(3) = Math.Abs(y_Max - y_Ref)
                zV(3) = Me.BaseElevation - z
                r(3) = 1

            End If
            ' As in the unrotated version, the shared depth in zV(pi) decides for all four terms,
            ' and a term that throws is dropped from the sum.
            For i = 0 To pi
                Try
                    If zV(pi) >= 0 Then
                        Dim C_lf = qX_Rectangular_Surface_AtCorner(C(i), L(i), P_max,
                                zV(i))
                        qX_integral += r(i) * C_lf
                    End If
                Catch ex As Exception
                    qX_integral = qX_integral
                End Try
            Next

            Return qX_integral
        End Function
        ''' <summary>
        ''' Stress below the corner of a uniformly loaded x by y rectangle at depth z. The formula
        ''' is q/(4π) times [atan(x·y/(z·s)) − x·y·z/(s·a²)], where s = √(x²+y²+z²) and a² = y²+z².
        ''' Since a uses only y, swapping x and y changes the result.
        ''' </summary>
        Public Function qX_Rectangular_Surface_AtCorner(ByRef x As Double, ByRef y As Double, ByRef q As Double, ByRef z As Double) As Double
            Dim a, r, s, t As Double
            a = Math.Sqrt(Math.Pow(y, 2) + Math.Pow(z, 2))
            r = Math.Sqrt(Math.Pow(x, 2) + Math.Pow(z, 2))
            s = Math.Sqrt(Math.Pow(y, 2) + Math.Pow(x, 2) + Math.Pow(z, 2))
            ' A rectangle with a zero side has no area and adds nothing.
            If x = 0 OrElse y = 0 Then Return 0
            Try
                ' At z = 0 with both sides nonzero, the first ratio becomes positive infinity in
                ' Double arithmetic, atan gives π/2 and the second term is 0. The result is then
                ' q/8, with no exception raised.
                t = q * (Math.Atan((y * x) / (z * s)) - ((y * x * z) / (s * Math.Pow(a, 2)))) / (4 * Math.PI)
            Catch ex As Exception
                t = 0
            End Try
            Return t
        End Function

    End Class
End Module
