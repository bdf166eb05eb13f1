Partial Module FootingModule

    ''' <summary>
    ''' Vertical stress at a point from one footing load case, which goes through several checks in
    ''' order. A point inside the X span and above the base gets 0. A point at the base level gets
    ''' the average pressure if it lies inside the rotated outline. Any other point above the base
    ''' gets 0, and a point below uses either one Boussinesq point load or the grid integration. The
    ''' result is finally capped and multiplied by factor.
    ''' </summary>
    Public Function Footing_Sz3D(
        ByRef ftg As Footing, ByRef loadIndex As Integer, ByRef pointX As Double, ByRef pointY As Double, ByRef pointZ As Double, ByRef poisson As Double, ByRef angle As Double,
        ByRef project As CountryLookup.ProjectModel, ByRef factor As Double) As Double
        Dim stress As Double = 0.0
        Dim scale As Double = factor
        ' A loadIndex past the upper bound of IsActive uses the last case. For example, bound 3
        ' and loadIndex 5 give 3. Negative values are not clamped.
        Dim index As Integer = Math.Min(ftg.IsActive.GetUpperBound(0), loadIndex)
        ' This first test checks only the X span, so a point above the base but outside the
        ' footing in Y still passes when X is inside.
        If pointX <= ftg.CenterX + ftg.BaseWidthX / 2.0 And pointX >= ftg.CenterX - ftg.BaseWidthX / 2.0 AndAlso pointZ > ftg.BaseElevation Then
            stress = 0.0
        ElseIf Math.Round(ftg.BaseElevation, 2) = Math.Round(pointZ, 2) Then
            Dim polyX(14) As Double
            Dim polyY(14) As Double
            ' The footing rectangle corners are set in order (-,-), (+,-), (+,+), (-,+) around the
            ' centre. Only these four entries are filled.
            polyX(0) = ftg.CenterX - ftg.BaseWidthX / 2.0
            polyY(0) = ftg.CenterY - ftg.BaseWidthY / 2.0
            polyX(1) = polyX(0) + ftg.BaseWidthX
            polyY(1) = polyY(0)
            polyX(2) = polyX(1)
            polyY(2) = ftg.CenterY + ftg.BaseWidthY / 2.0
            polyX(3) = polyX(0)
            polyY(3) = polyY(2)

            ' The corners turn about the footing centre by THETA, converted from degrees to
            ' radians.
            If ftg.THETA <> 0.0 Then GeometryHelpers.Rotate_CoordinatesMult(polyX, polyY, ftg.CenterX, ftg.CenterY, ftg.THETA * Math.PI / 180.0)

            Dim crossings() As Double

            ' The helper returns the Y values where the vertical line at pointX crosses the
            ' outline. The point counts as inside when pointY lies between the first and last
            ' crossing.
            If GeometryHelpers.Inter_ClosedPath_MultiYatX(polyX, polyY, crossings, pointX, pointY <> 0.0) = True Then
                If pointY <= Math.Max(crossings(0), crossings(crossings.GetUpperBound(0))) And pointY >= Math.Min(crossings(0), crossings(crossings.GetUpperBound(0))) Then
                    stress = ftg.Pressures(index) / (ftg.BaseWidthX * ftg.BaseWidthY)
                Else
                    stress = 0.0
                End If
            Else
                stress = 0.0
            End If
        ElseIf pointZ > ftg.BaseElevation Then
            stress = 0.0
        ElseIf ftg.TreatAsPointLoad(index) Then
            stress = Point_Load_Boussinesq_Sz_3D(ftg.Pressures(index), ftg.CenterX, ftg.CenterY, ftg.BaseElevation, pointX, pointY, pointZ, poisson, angle)
        ElseIf ftg.TreatAsPointLoad(index) = False Then
            stress = IntegrateFootingLoad_SZ3D(ftg, index, pointX, pointY, pointZ, poisson, angle, project)
        End If
        ' The stress never exceeds the average pressure Pressures divided by Area. For example, a
        ' pressure of 100 on an area of 4 caps it at 25.
        stress = Math.Min(stress, ftg.Pressures(index) / ftg.Area())
        Footing_Sz3D = stress * scale
    End Function

    ''' <summary>
    ''' Vertical stress below the footing centre at a given elevation. A point above the base gives
    ''' 0, the base level gives the average pressure P/(Bx·By), and deeper points get an influence
    ''' factor times that average. The centre formula uses m = By/Bx and n = depth/Bx, and the other
    ''' formula uses m and n as widths over depth.
    ''' </summary>
    Public Function Footing_Sz_AtCenter(
        ByRef ftg As Footing, ByRef loadIndex As Integer, ByRef elevation As Double, ByRef useCenterFormula As Boolean) As Double
        Dim influence, nRatio, depth, mRatio As Double
        Dim index As Integer = Math.Min(loadIndex, ftg.IsActive.GetUpperBound(0))
        depth = ftg.BaseElevation - elevation
        If depth < 0 Then
            Footing_Sz_AtCenter = 0
        ElseIf depth = 0 Then
            Footing_Sz_AtCenter = ftg.Pressures(index) / (ftg.BaseWidthX * ftg.BaseWidthY)
        Else
            Dim signFactor As Integer = 1
            Dim sumTerm, productTerm As Double
            If useCenterFormula = True Then
                mRatio = ftg.BaseWidthY / ftg.BaseWidthX : nRatio = depth / ftg.BaseWidthX
                influence = (2.0 / Math.PI) * (2.0 * nRatio * mRatio * (1.0 + mRatio ^ 2.0 + 8.0 * nRatio ^ 2.0) / (Math.Sqrt(1.0 + mRatio ^ 2.0 + 4.0 * nRatio ^ 2.0) * (1.0 + 4.0 * nRatio ^ 2.0) * (mRatio ^ 2.0 + 4.0 * nRatio ^ 2.0)) + Math.Atan(mRatio / (2.0 * nRatio * Math.Sqrt(1.0 + mRatio ^ 2.0 + 4.0 * nRatio ^ 2.0))))
            Else
                Dim angleOffset As Double = 0.0
                If productTerm >= sumTerm Then
                    angleOffset = Math.PI
                    signFactor = 1
                End If
                ' Here m and n are the widths over depth. For example, Bx 2 and By 4 at depth 2
                ' give m 2 and n 1, so sumTerm is 6 and productTerm is 4.
                mRatio = ftg.BaseWidthY / depth : nRatio = ftg.BaseWidthX / depth
                sumTerm = nRatio ^ 2.0 + mRatio ^ 2.0 + 1.0 : productTerm = (nRatio * mRatio) ^ 2.0
                influence = BinaryResources.GetDouble(482) * (2.0 * nRatio * mRatio * Math.Sqrt(sumTerm) * (sumTerm + 1.0) / ((sumTerm + productTerm) * sumTerm) + Math.Atan(2.0 * nRatio * mRatio * Math.Sqrt(sumTerm) / (sumTerm - signFactor * productTerm)) + angleOffset)
            End If

            ' The influence factor scales the average base pressure. With an influence of 0.5 and
            ' P/(Bx·By) of 30, the stress is 15.
            Footing_Sz_AtCenter = influence * ftg.Pressures(index) / (ftg.BaseWidthX * ftg.BaseWidthY)
        End If
    End Function

    ''' <summary>
    ''' Horizontal stress from a vertical point load. It takes the Boussinesq radial and tangential
    ''' stresses at plan distance r and depth z, then projects them onto the direction set by angle.
    ''' A point above the load exits early and returns the default 0. Exceptions are swallowed and
    ''' also return 0.
    ''' </summary>
    Public Function Point_Load_Boussinesq_Sx_3D(ByRef load As Double, ByRef loadX As Double, ByRef loadY As Double, ByRef loadZ As Double, ByRef pointX As Double, ByRef pointY As Double, ByRef pointZ As Double, ByVal poisson As Double, ByRef angle As Double) As Double
        Try
            Dim dx, dy, depth, radial, distance As Double
            dx = Math.Abs(pointX - loadX)
            dy = Math.Abs(loadY - pointY)
            depth = loadZ - pointZ
            If depth < 0 Then Exit Function
            radial = Math.Sqrt(dx ^ 2.0 + dy ^ 2.0)
            distance = Math.Sqrt(radial ^ 2.0 + depth ^ 2.0)
            Dim radialStress As Double = -load * (-3.0 * radial ^ 2.0 * depth / distance ^ 5.0 + (1.0 - 2.0 * poisson) / (distance * (distance + depth))) / (2.0 * Math.PI)
            Dim tangentialStress As Double = -load * (1.0 - 2.0 * poisson) * (depth / distance ^ 3.0 - 1.0 / (distance * (distance + depth))) / (2.0 * Math.PI)

            Dim direction As Double
            ' The offset direction comes from the absolute plan offsets. With dx 0 and dy above 0,
            ' dy/dx is +Infinity and Atan gives π/2.
            direction = Math.Atan(dy / dx) - angle
            Dim normal As Double = -direction + Math.PI / 2.0
            Point_Load_Boussinesq_Sx_3D = radialStress * Math.Cos(direction) + tangentialStress * Math.Cos(normal)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Lateral pressure with every offset normalised by wallHeight: m = dx/H, n = dy/H, r = dz/H.
    ''' The pressure is 3P/(2πH²)·m²r/(m²+r²+n²)^2.5, and a point above the load gives 0. For
    ''' example, m 1, n 0 and r 1 give 1/5.657, about 0.177, times 3P/(2πH²).
    ''' </summary>
    Public Function Point_Load_Sx_3D_DB33(ByRef load As Double, ByRef loadX As Double, ByRef loadY As Double,
ByRef loadZ As Double, ByRef pointX As Double, ByRef pointY As Double, ByRef pointZ As Double, ByRef wallHeight As Double, ByRef angle As Double)
        Dim m, n, r As Double
        If pointZ > loadZ Then Return 0.0

        Dim dx, dy, dz As Double
        dx = Math.Abs(pointX - loadX)
        dy = Math.Abs(pointY - loadY)
        dz = Math.Abs(loadZ - pointZ)
        m = dx / wallHeight : n = dy / wallHeight : r = dz / wallHeight
        Return 3.0 * load / (2.0 * Math.PI * wallHeight ^ 2.0) * (m ^ 2.0 * r / ((m ^ 2.0 + r ^ 2.0 + n ^ 2.0) ^ 2.5))
    End Function

    ''' <summary>
    ''' Lateral pressure from the normalised offsets m = dx/H and n = dz/H. When m is above 0.4 the
    ''' 1.77 formula is used. Otherwise the 0.28 formula with 0.16 in it (0.4 squared) is used, so m
    ''' = 0.4 itself takes the second branch. A point above the load exits early and returns the
    ''' default 0.
    ''' </summary>
    Public Function Point_Load_Sx_3D_AREMA(ByRef load As Double, ByRef loadX As Double, ByRef loadY As Double,
    ByRef loadZ As Double, ByRef pointX As Double, ByRef pointY As Double, ByRef pointZ As Double, ByRef wallHeight As Double, ByRef angle As Double) As Double
        Dim dz, m, n As Double
        If pointZ > loadZ Then Exit Function

        Dim dx, dy As Double
        dx = Math.Abs(pointX - loadX)
        dy = Math.Abs(pointY - loadY)
        dz = Math.Abs(loadZ - pointZ)
        m = dx / wallHeight
        n = dz / wallHeight
        Dim pressure As Double
        Dim theta As Double
        If m > 0.4 Then
            pressure = 1.77 * (load / wallHeight ^ 2.0) * (m ^ 2.0 * n ^ 2.0) / ((m ^ 2.0 + n ^ 2.0) ^ 3.0)
        Else
            ' For example, m ≤ 0.4 and n 0.4 give 0.28·0.16/0.32³, which is 0.0448/0.032768, about
            ' 1.37 P/H².
            pressure = 0.28 * (load / wallHeight ^ 2.0) * n ^ 2.0 / ((0.16 + n ^ 2.0) ^ 3.0)
        End If
        theta = 0.0

        ' θ is the plan angle of the offset and stays 0 when dx is 0. The pressure then falls off
        ' as cos²(1.1θ).
        If dx > 0.0 Then theta = Math.Atan(dy / dx)

        pressure = pressure * Math.Cos(1.1 * theta) * Math.Cos(1.1 * theta)
        Return pressure
    End Function

    ''' <summary>
    ''' Vertical Boussinesq stress 3P·z³/(2πR⁵) from a point load at depth z and distance R. A point
    ''' above the load, or exactly at it (R = 0), gives 0. For example, P 100 directly below at
    ''' depth 1 gives 300/(2π), about 47.7.
    ''' </summary>
    Public Function Point_Load_Boussinesq_Sz_3D(
        ByRef load As Double, ByRef loadX As Double, ByRef loadY As Double, ByRef loadZ As Double,
ByRef pointX As Double, ByRef pointY As Double, ByRef pointZ As Double, ByRef poisson As Double, ByRef angle As Double) As Double
        Dim stress, dx, dy, depth As Double
        stress = 0.0
        dx = Math.Abs(pointX - loadX)
        dy = Math.Abs(loadY - pointY)
        depth = loadZ - pointZ

        If Not (depth < 0.0) Then
            Dim distance As Double
            distance = Math.Sqrt((Math.Sqrt(dx ^ 2.0 + dy ^ 2.0)) ^ 2.0 + depth ^ 2.0)
            If distance <> 0 Then stress = 3.0 * load * depth ^ 3.0 / (2.0 * Math.PI * distance ^ 5.0)
        End If
        Return stress
    End Function

    ''' <summary>
    ''' Mindlin horizontal stress from a buried vertical load. embedment is the load's depth below
    ''' surfaceZ, r1 is the distance to the load, and r2 is the distance to its image above the
    ''' surface. The function exits with 0 when the load is above the surface, or when 2·surfaceZ −
    ''' loadZ − pointZ is negative. The X and Y stresses are combined with cos² and sin² of angle,
    ''' and any exception returns 0.
    ''' </summary>
    Public Function Point_Load_Mindlin_Sx_3D(
        ByRef load As Double, ByRef surfaceZ As Double, ByRef loadX As Double, ByRef loadY As Double,
        ByRef loadZ As Double, ByRef pointX As Double, ByRef pointY As Double, ByRef pointZ As Double, ByVal poisson As Double, ByRef angle As Double) As Double
        Dim dx, dy, embedment As Double
        Dim radial, sumDepth, diffDepth, r1, r2 As Double
        Dim stressX, stressY As Double

        Try
            dx = Math.Abs(pointX - loadX)
            dy = Math.Abs(loadY - pointY)
            embedment = surfaceZ - loadZ
            sumDepth = loadZ - pointZ + 2.0 * embedment
            diffDepth = sumDepth - 2.0 * embedment
            If embedment < 0.0 Then
                Exit Function
            End If
            If sumDepth < 0.0 Then Exit Function
            radial = Math.Sqrt(dx ^ 2.0 + dy ^ 2.0)
            ' After this step sumDepth is the point's depth below the surface. For example,
            ' surface 10, load 8 and point 5 give embedment 2, diffDepth 3 and sumDepth 5, so r1
            ' uses a vertical 3 and r2 a vertical 7.
            sumDepth = sumDepth - embedment

            r2 = Math.Sqrt(radial ^ 2.0 + (sumDepth + embedment) ^ 2.0)
            r1 = Math.Sqrt(radial ^ 2.0 + diffDepth ^ 2.0)

            stressX = -(load / (8.0 * Math.PI * (1.0 - poisson))) * (
                (1.0 - 2.0 * poisson) * (sumDepth - embedment) / r1 ^ 3.0 -
                3.0 * dx ^ 2.0 * (sumDepth - embedment) / r1 ^ 5.0 +
                (1.0 + 2.0 * poisson) * (3.0 * (sumDepth - embedment) - 4.0 * poisson * (sumDepth + embedment)) / r2 ^ 3.0 -
                (3.0 * (3.0 - 4.0 * poisson) * dx ^ 2.0 * (sumDepth - embedment) -
                6.0 * embedment * (sumDepth + embedment) * ((1.0 - 2.0 * poisson) * sumDepth - 2.0 * poisson * embedment)) / r2 ^ 5.0 -
                30.0 * embedment * dx ^ 2.0 * sumDepth * (sumDepth + embedment) / r2 ^ 7.0 -
                4.0 * (1.0 - poisson) * (1.0 - 2.0 * poisson) / (r2 * (r2 + sumDepth + embedment)) *
                (1.0 - dx ^ 2.0 / (r2 * (r2 + sumDepth + embedment)) - dx ^ 2.0 / r2 ^ 2.0))

            stressY = -(load / (8.0 * Math.PI * (1.0 - poisson))) * (
                (1.0 - 2.0 * poisson) * (sumDepth - embedment) / r1 ^ 3.0 -
                3.0 * dy ^ 2.0 * (sumDepth - embedment) / r1 ^ 5.0 +
                (1.0 + 2.0 * poisson) * (3.0 * (sumDepth - embedment) - 4.0 * poisson * (sumDepth + embedment)) / r2 ^ 3.0 -
                (3.0 * (3.0 - 4.0 * poisson) * dy ^ 2.0 * (sumDepth - embedment) -
                6.0 * embedment * (sumDepth + embedment) * ((1.0 - 2.0 * poisson) * sumDepth - 2.0 * poisson * embedment)) / r2 ^ 5.0 -
                30.0 * embedment * dy ^ 2.0 * sumDepth * (sumDepth + embedment) / r2 ^ 7.0 -
                4.0 * (1.0 - poisson) * (1.0 - 2.0 * poisson) / (r2 * (r2 + sumDepth + embedment)) *
                (1.0 - dy ^ 2.0 / (r2 * (r2 + sumDepth + embedment)) - dy ^ 2.0 / r2 ^ 2.0))
            Return stressX * Math.Cos(angle) ^ 2.0 + stressY * Math.Sin(angle) ^ 2.0
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Mindlin vertical stress from a buried vertical load, with the same early exits as the
    ''' horizontal version. Here sumDepth keeps its initial value, so with surface 10, load 8 and
    ''' point 5 it is 7, diffDepth is 3, and r2 uses a vertical 9. Exceptions leave stress at 0.
    ''' </summary>
    Public Function Point_Load_Mindlin_Sz_3D(
        ByRef load As Double, ByRef surfaceZ As Double, ByRef loadX As Double, ByRef loadY As Double,
        ByRef loadZ As Double, ByRef pointX As Double, ByRef pointY As Double, ByRef pointZ As Double, ByVal poisson As Double, ByRef angle As Double) As Double
        Dim embedment As Double, dx As Double, dy As Double, stress As Double
        Dim sumDepth, diffDepth As Double

        stress = 0.0
        Try
            dx = Math.Abs(pointX - loadX)
            dy = Math.Abs(loadY - pointY)
            embedment = surfaceZ - loadZ
            sumDepth = loadZ - pointZ + 2.0 * embedment
            diffDepth = sumDepth - 2.0 * embedment
            If embedment < 0.0 Then
                Exit Function
            Else
                If sumDepth < 0.0 Then
                    Exit Function
                End If
                Dim radial, r1, r2 As Double
                radial = Math.Sqrt(dx ^ 2.0 + dy ^ 2.0)
                r1 = Math.Sqrt(radial ^ 2.0 + diffDepth ^ 2.0)
                r2 = Math.Sqrt(radial ^ 2.0 + (sumDepth + embedment) ^ 2.0)
                stress = -(load / (8.0 * Math.PI * (1.0 - poisson))) * (
                       -(1.0 - 2.0 * poisson) * (sumDepth - embedment) / r1 ^ 3.0 +
                       (1.0 - 2.0 * poisson) * (sumDepth - embedment) / r2 ^ 2.0 -
                       3.0 * (sumDepth - embedment) ^ 3.0 / r1 ^ 5.0 -
                       (3.0 * (3.0 - 4.0 * poisson) * sumDepth * (sumDepth + embedment) ^ 2.0 -
                        3.0 * embedment * (sumDepth + embedment) * (5.0 * sumDepth - embedment)) / r2 ^ 5.0 -
                    30.0 * embedment * sumDepth * (sumDepth + embedment) ^ 3.0 / r2 ^ 7.0)
            End If
        Catch ex As Exception
        End Try
        Return stress
    End Function

    ''' <summary>
    ''' Mindlin horizontal stress from a buried horizontal load acting along X. Both components are
    ''' proportional to load·dx, so a point level with the load in X (dx 0) gets 0. The components
    ''' are combined with cos and sin of angle, not their squares.
    ''' </summary>
    Public Function Point_Load_Mindlin_Sx_3D_HorLoad(
        ByRef load As Double, ByRef surfaceZ As Double, ByRef loadX As Double, ByRef loadY As Double,
        ByRef loadZ As Double, ByRef pointX As Double, ByRef pointY As Double, ByRef pointZ As Double, ByVal poisson As Double, ByRef angle As Double) As Double
        Dim sumDepth, dx, dy, embedment, diffDepth, radial, r1, r2, stressX, stressY As Double

        Point_Load_Mindlin_Sx_3D_HorLoad = 0.0
        Try

            dx = Math.Abs(pointX - loadX)
            dy = Math.Abs(loadY - pointY)
            embedment = surfaceZ - loadZ
            sumDepth = loadZ - pointZ + 2.0 * embedment
            diffDepth = sumDepth - 2.0 * embedment
            If embedment < 0.0 Then
                Exit Function
            End If
            If sumDepth < 0.0 Then
                Exit Function
            End If
            radial = Math.Sqrt(dx ^ 2.0 + dy ^ 2.0)
            r1 = Math.Sqrt(radial ^ 2.0 + diffDepth ^ 2.0)
            r2 = Math.Sqrt(radial ^ 2.0 + (sumDepth + embedment) ^ 2.0)
            stressX = -(load * dx / (8.0 * Math.PI * (1.0 - poisson))) * (-(1.0 - 2.0 * poisson) /
                  r1 ^ 3.0 -
                  (1.0 - 2.0 * poisson) * (5.0 - 4.0 * poisson) /
                  r2 ^ 3.0 -
                   3.0 * dx ^ 2.0 / r1 ^ 5.0 -
                  3.0 * (3.0 - 4.0 * poisson) * dx ^ 2.0 /
                     r2 ^ 5.0 -
                     4.0 * (1.0 - poisson) * (1.0 - 2.0 * poisson) / (r2 * (r2 + sumDepth + embedment) ^ 2.0) *
                  (3.0 - dx ^ 2.0 * (3.0 * r2 + sumDepth + embedment) / (r2 ^ 2.0 * (r2 + sumDepth + embedment))) +
                  6.0 * embedment / r2 ^ 5.0 * (3.0 * embedment - (3.0 - 2.0 * poisson) * (sumDepth + embedment) + 5.0 * dx ^ 2.0 * sumDepth / r2 ^ 2.0))

            stressY = -(load * dx / (8.0 * Math.PI * (1.0 - poisson))) * ((1.0 - 2.0 * poisson) /
                  r1 ^ 3.0 +
                  (1.0 - 2.0 * poisson) * (3.0 - 4.0 * poisson) /
                  r2 ^ 3.0 -
                   3.0 * dy ^ 2.0 / r1 ^ 5.0 -
                  3.0 * (3.0 - 4.0 * poisson) * dy ^ 2.0 /
                     r2 ^ 5.0 -
                   4.0 * (1.0 - poisson) * (1.0 - 2.0 * poisson) / (r2 * (r2 + sumDepth + embedment) ^ 2.0) *
                    (1.0 - dy ^ 2.0 * (3.0 * r2 + sumDepth + embedment) / (r2 ^ 2.0 * (r2 + sumDepth + embedment))) +
                  6.0 * embedment / r2 ^ 5.0 * (embedment - (1.0 - 2.0 * poisson) * (sumDepth + embedment) + 5.0 * dy ^ 2.0 * sumDepth / r2 ^ 2.0))

            ' The Mindlin terms can overflow into NaN near the load, for example when r1 is 0.
            ' Those components are set to 0 so that such a point adds nothing.
            If Double.IsNaN(stressX) Then stressX = 0
            If Double.IsNaN(stressY) Then stressY = 0

            Point_Load_Mindlin_Sx_3D_HorLoad = stressX * Math.Cos(angle) + stressY * Math.Sin(angle)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Sums the effects of the X and Y force components. For the Y force the X and Y coordinates of
    ''' load and point are swapped and angle is turned by 90 degrees, so the same X-direction
    ''' formula handles it.
    ''' </summary>
    Public Function Point_Load_Mindlin_Sx_3D_HorLoadXY(
ByRef loadXForce As Double, ByRef loadYForce As Double, ByRef surfaceZ As Double, ByRef loadX As Double,
ByRef loadY As Double, ByRef loadZ As Double, ByRef pointX As Double, ByRef pointY As Double, ByRef pointZ As Double, ByVal poisson As Double, ByRef angle As Double) As Double
        Dim stressFromX, stressFromY As Double
        stressFromX = Point_Load_Mindlin_Sx_3D_HorLoad(loadXForce, surfaceZ, loadX, loadY, loadZ, pointX, pointY, pointZ, poisson, angle)
        stressFromY = Point_Load_Mindlin_Sx_3D_HorLoad(loadYForce, surfaceZ, loadY, loadX, loadZ, pointY,
pointX, pointZ, poisson, angle + Math.PI / 2.0)
        Return stressFromX + stressFromY
    End Function

    ''' <summary>
    ''' Splits the footing into a countX by countY grid of equal cells. Each cell carries its share
    ''' of the load at its centre, rotated about the footing centre by THETA plus angle. The
    ''' Boussinesq horizontal stresses of all cells are summed.
    ''' </summary>
    Public Function IntegrateFootingLoad(
        ByRef ftg As Footing, ByRef loadIndex As Double, ByRef stage As StageListHelpers.StageSettings, ByRef wall As WallAnalysis.RetainingWall,
ByRef pointX As Double, ByRef pointY As Double, ByRef pointZ As Double, ByRef poisson As Double, ByRef angle As Double, ByRef flag As Boolean, ByRef project As CountryLookup.ProjectModel) As Double
        Dim countX, countY As Integer
        ' The cell count is the larger of width/DepthX and Eccentricity2, rounded by CInt, which
        ' rounds halves to even (2.5 gives 2). It is then kept at least 1. For example, a width of
        ' 3, DepthX 0.5 and Eccentricity2 2 give 6 cells.
        countX = CInt(System.Math.Max(ftg.BaseWidthX / ftg.DepthX, ftg.Eccentricity2))
        countX = System.Math.Max(countX, 1)
        countY = CInt(System.Math.Max(ftg.BaseWidthY / ftg.DepthY, ftg.Eccentricity2))
        countY = System.Math.Max(countY, 1)

        Dim ix, iy As Integer
        Dim total, surfaceZ As Double
        Dim stepX As Double = ftg.BaseWidthX / countX
        Dim stepY As Double = ftg.BaseWidthY / countY
        Dim cellArea As Double = stepX * stepY
        With ftg
            Dim index As Double = Math.Min(.IsActive.GetUpperBound(0), loadIndex)
            ' Each cell gets the pressure times its share of the area. For example, 120 on a 2 by
            ' 3 footing cut into 6 cells of area 1 gives 20 per cell.
            Dim cellLoad As Double = .Pressures(CInt(index)) * cellArea / (.BaseWidthX * .BaseWidthY)
            Dim cellX As Double = 0.0
            Dim cellY As Double = 0.0
            Dim cellStresses(countX - 1, countY - 1) As Double
            For ix = 0 To countX - 1
                For iy = 0 To countY - 1

                    cellX = .CenterX - .BaseWidthX / 2.0 + stepX * ix + stepX / 2.0
                    cellY = .CenterY - .BaseWidthY / 2.0 + stepY * iy + stepY / 2.0
                    If .THETA * Math.PI / 180.0 + angle <> 0.0 Then GeometryHelpers.Rotate_Coordinates(cellX, cellY, .CenterX, .CenterY, .THETA * Math.PI / 180.0 + angle)

                    If .IsSurface = True Then
                        total = total + Point_Load_Boussinesq_Sx_3D(cellLoad, cellX, cellY, .BaseElevation, pointX, pointY, pointZ, poisson, angle)
                    Else
                        ' For a buried footing, the surface level is taken at the footing's centre
                        ' X. A base above that level sets total to 0. A base at or below the
                        ' surface still uses the Boussinesq formula, and only the below-surface
                        ' case also stores per-cell values.
                        surfaceZ = SurfaceCalculations.Y_Surface(CInt(loadIndex), .CenterX, stage, wall, project, False)
                        If .BaseElevation > surfaceZ Then
                            total = 0.0
                        Else
                            If .BaseElevation = surfaceZ Then total = total + Point_Load_Boussinesq_Sx_3D(cellLoad, cellX, cellY, .BaseElevation, pointX, pointY, pointZ, poisson, angle)
                            If .BaseElevation < surfaceZ Then
                                cellStresses(ix, iy) = Point_Load_Boussinesq_Sx_3D(cellLoad, cellX, cellY, .BaseElevation, pointX, pointY, pointZ, poisson, angle)
                                total = total + cellStresses(ix, iy)
                            End If
                        End If
                    End If
                Next iy
            Next ix
        End With
        ' total is returned only when its text differs from a decoded string. Otherwise the
        ' function returns its default 0.
        If total.ToString <> TextDecoder.Decode("", 59202) Then IntegrateFootingLoad = total

    End Function

    ''' <summary>
    ''' Vertical stress version of the grid integration. A point exactly at base elevation, with no
    ''' rounding applied, gets the average pressure when inside the rotated outline and 0 otherwise.
    ''' Deeper points sum Boussinesq stresses for surface or at-surface bases, and Mindlin stresses
    ''' for bases below the surface.
    ''' </summary>
    Public Function IntegrateFootingLoad_SZ(
ByRef ftg As Footing, ByRef loadIndex As Double, ByRef stage As StageListHelpers.StageSettings, ByRef wall As WallAnalysis.RetainingWall,
ByRef pointX As Double, ByRef pointY As Double, ByRef pointZ As Double, ByRef poisson As Double, ByRef angle As Double, ByRef project As CountryLookup.ProjectModel) As Double
        Dim countX, countY As Integer
        countX = CInt(System.Math.Max(ftg.BaseWidthX / ftg.DepthX, ftg.Eccentricity2))
        countX = System.Math.Max(countX, 1)
        countY = CInt(System.Math.Max(ftg.BaseWidthY / ftg.DepthY, ftg.Eccentricity2))
        countY = System.Math.Max(countY, 1)

        Dim ix, iy As Integer
        Dim total, surfaceZ As Double
        Dim stepX As Double = ftg.BaseWidthX / countX
        Dim stepY As Double = ftg.BaseWidthY / countY
        Dim cellArea As Double = stepX * stepY

        With ftg
            ' loadIndex is used as given here, with no clamping against IsActive.
            Dim cellLoad As Double = .Pressures(CInt(loadIndex)) * cellArea / (.BaseWidthX * .BaseWidthY)
            Dim cellX As Double = 0.0
            Dim cellY As Double = 0.0
            If pointZ = .BaseElevation Then
                Dim polyX(14) As Double
                Dim polyY(14) As Double
                polyX(0) = .CenterX - .BaseWidthX / 2.0
                polyY(0) = .CenterY - .BaseWidthY / 2.0
                polyX(1) = polyX(0) + .BaseWidthX
                polyY(1) = polyY(0)
                polyX(2) = polyX(1)
                polyY(2) = .CenterY + .BaseWidthY / 2.0
                polyX(3) = polyX(0)
                polyY(3) = polyY(2)
                If .THETA <> 0 Then GeometryHelpers.Rotate_CoordinatesMult(polyX, polyY, .CenterX, .CenterY, .THETA * Math.PI / 180.0)
                Dim crossings() As Double
                If GeometryHelpers.Inter_ClosedPath_MultiYatX(polyX, polyY, crossings, pointX, pointY <> 0.0) = True Then
                    If pointY <= Math.Max(crossings(0), crossings(crossings.GetUpperBound(0))) And
                    pointY >= Math.Min(crossings(0), crossings(crossings.GetUpperBound(0))) Then
                        total = .Pressures(CInt(loadIndex)) / (.BaseWidthX * .BaseWidthY)
                    Else
                        total = 0.0
                    End If
                Else
                    total = 0.0
                End If
            Else
                For ix = 0 To countX - 1
                    For iy = 0 To countY - 1

                        cellX = .CenterX - .BaseWidthX / 2.0 + stepX * ix + stepX / 2.0
                        cellY = .CenterY - .BaseWidthY / 2.0 + stepY * iy + stepY / 2.0
                        If .THETA * Math.PI / 180.0 + angle <> 0.0 Then GeometryHelpers.Rotate_Coordinates(cellX, cellY, .CenterX, .CenterY, .THETA * Math.PI / 180.0 + angle)

                        If .IsSurface = True Then
                            total = total + Point_Load_Boussinesq_Sz_3D(cellLoad, cellX, cellY, .BaseElevation, pointX, pointY, pointZ, poisson, angle)
                        Else
                            surfaceZ = SurfaceCalculations.Y_Surface(CInt(loadIndex), .CenterX, stage, wall, project, False)
                            If .BaseElevation > surfaceZ Then
                                total = 0.0
                            Else
                                If .BaseElevation = surfaceZ Then total = total + Point_Load_Boussinesq_Sz_3D(cellLoad, cellX, cellY, .BaseElevation, pointX, pointY, pointZ, poisson, angle)
                                If .BaseElevation < surfaceZ Then
                                    ' An embedded base passes the surface level from Y_Surface to
                                    ' Mindlin, so the load depth below the ground shapes each
                                    ' cell's contribution.
                                    total = total + Point_Load_Mindlin_Sz_3D(cellLoad, surfaceZ, cellX, cellY, .BaseElevation, pointX, pointY, pointZ, poisson, angle)
                                End If
                            End If
                        End If
                    Next iy
                Next ix
            End If
        End With
        ' As in IntegrateFootingLoad, total is returned only when its text differs from the
        ' decoded string, and otherwise the result is 0.
        If total.ToString <> TextDecoder.Decode("", 62096) Then IntegrateFootingLoad_SZ = total

    End Function

End Module
