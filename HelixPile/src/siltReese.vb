''' <summary>
''' Computes lateral soil resistance for one layer that has both a friction angle and a cohesion,
''' and turns it into resistance–displacement curves. inputSiltReese must run first: it stores the
''' layer inputs and caches the angle-dependent factors and the initial stiffness kTotal in fields.
''' UltimateResistance and both recorders read those fields. Each of them works out the depth, the
''' vertical stress, a frictional pressure pIn, a cohesive term fCoef2 and depth-ratio multipliers.
''' The recorders then fit a curve through two resistance levels and either print the points or
''' return them as arrays.
''' </summary>
Public Class siltReese
    Inherits Layer

    ''' <summary>
    ''' phi and the values derived from it stay fixed after inputSiltReese, so every later call on
    ''' this layer reuses them.
    ''' </summary>
    Dim phi As Single, halfPhi As Single, beta As Single, Ka As Single
    Dim Ko As Single = BinaryResources.GetFloat(46) '[ ]
    ''' <summary>
    ''' J multiplies depth times cohesion in the cohesive term, so it sets how fast that term grows
    ''' with depth.
    ''' </summary>
    Dim cohesion As Single, J As Single = BinaryResources.GetFloat(25) '[Pa]

    ''' <summary>
    ''' C1, C2, tanBetaAlpha and wedgeTerm depend only on phi, beta and Ko. They are cached here so
    ''' the depth-dependent pIn expression only multiplies them by depth and D.
    ''' </summary>
    Dim C1 As Single, C2 As Single
    Dim tanBetaAlpha As Single, wedgeTerm As Single
    Dim kClay As Single, kSand As Single, kTotal As Single, angleTerm As Single
    ''' <summary>
    ''' True selects the cyclic coefficients in all three calculation methods: a scaled cohesive
    ''' term and a different Ast polynomial with its own depth-ratio threshold.
    ''' </summary>
    Dim oct As Boolean

    ''' <summary>
    ''' Must be called before any other member of this class. Parameters are untyped, so arithmetic
    ''' on them relies on late-bound conversion. The inherited UnderWater flag has to be set
    ''' beforehand because it is read here to choose the unit weight and the kSand formula.
    ''' </summary>
    Public Overrides Sub inputSiltReese(gwater, startingDepth, endingDepth, angle, C, Vstress, specificWeight, cyclic, Optional k = 0)
        oct = cyclic
        WaterUnitWeight = gwater
        cohesion = C
        ' A single sentinel angle is replaced by a resource value before any derived factor is
        ' computed, so phi, Ka and the stiffness formulas never see that raw input.
        If angle = BinaryResources.GetInt(1) Then angle = BinaryResources.GetDouble(16)
        stressZ = Vstress
        ' Below water the buoyant weight (specificWeight minus WaterUnitWeight) is stored, so
        ' every later stress term uses the reduced weight.
        If UnderWater = True Then
            SoilUnitWeight = specificWeight - WaterUnitWeight
        Else
            SoilUnitWeight = specificWeight
        End If
        StartDepth = startingDepth
        EndDepth = endingDepth
        ' angleTerm is a linear function of the raw input angle, not of phi. It feeds the theta
        ' reduction factor in every calculation method.
        angleTerm = BinaryResources.GetInt(15) * angle - BinaryResources.GetInt(45)
        ' Rescales the input angle into phi, the form passed to the Math trigonometric calls
        ' below; halfPhi and beta are built from it.
        phi = angle * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetInt(2109)
        halfPhi = phi / BinaryResources.GetFloat(2)
        beta = BinaryResources.GetDouble(231) + phi / BinaryResources.GetFloat(2)
        ' Ka is computed once from phi and then reused as the D-proportional term in both pIn
        ' candidates.
        Ka = (Math.Tan(BinaryResources.GetDouble(231) - phi / BinaryResources.GetFloat(2))) ^ BinaryResources.GetDouble(11)
        ' When k equals the sentinel, the stiffness is estimated from the angle and the cohesion.
        ' Any other k is taken as kTotal unchanged.
        If k = BinaryResources.GetInt(1) Then
            If UnderWater = True Then
                kSand = BinaryResources.GetInt(1381) * (BinaryResources.GetDouble(1802) * angle ^ BinaryResources.GetInt(3) - BinaryResources.GetDouble(1803) * angle - BinaryResources.GetDouble(1804))
                ' Below a threshold angle the polynomial result is discarded and replaced by a
                ' fixed value. The submerged and dry cases each have their own fixed value.
                If angle < BinaryResources.GetInt(75) Then kSand = BinaryResources.GetFloat(50)
            Else
                kSand = BinaryResources.GetInt(1381) * (BinaryResources.GetDouble(1805) * angle ^ BinaryResources.GetInt(3) - BinaryResources.GetDouble(1806) * angle + BinaryResources.GetDouble(1807))
                If angle < BinaryResources.GetInt(75) Then kSand = BinaryResources.GetFloat(51)
            End If
            ' Math.Max floors the cohesion-based stiffness at a resource value, so a small or zero
            ' cohesion cannot lower kTotal below kSand plus that floor.
            kClay = Math.Max(BinaryResources.GetDouble(86) * (BinaryResources.GetDouble(1808) * cohesion ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1809) * cohesion - BinaryResources.GetDouble(1810)), BinaryResources.GetDouble(16))
            kTotal = kClay + kSand
        Else
            kTotal = k
        End If

        ' C1 to wedgeTerm are all ratios of tangents of beta − phi. They are cached here because
        ' the shown methods never change phi or beta after this call.
        C1 = Ko * Math.Tan(phi) * Math.Sin(beta) / Math.Tan(beta - phi) / Math.Cos(halfPhi)
        C2 = Math.Tan(beta) / Math.Tan(beta - phi)
        tanBetaAlpha = Math.Tan(beta) * Math.Tan(halfPhi)
        wedgeTerm = Ko * Math.Tan(beta) * (Math.Tan(phi) * Math.Sin(beta) - Math.Tan(halfPhi))

    End Sub

    ''' <summary>
    ''' Returns fCoef * Ast * pIn + fCoef2 for depth zz and width D. It reads only fields set by
    ''' inputSiltReese and inherited depth fields, so it changes no state. theta is passed ByVal, so
    ''' reassigning it here does not reach the caller.
    ''' </summary>
    Public Overrides Function UltimateResistance(zz, D, theta)
        ' u and z are the depths of zz and of StartDepth relative to SurfaceDepth, both shifted by
        ' GeostaticZ. The formulas below use -u as the positive depth, and z - u as the distance
        ' below the layer start.
        Dim u As Single = zz - SurfaceDepth
        Dim z As Single = StartDepth - SurfaceDepth
        u += GeostaticZ
        z += GeostaticZ

        Dim fCoef As Double = BinaryResources.GetDouble(9), fCoef2 As Double, Ast As Double
        Dim Ast0 As Single

        ' When theta equals the sentinel, fCoef keeps its initial value and no angle correction is
        ' applied.
        If theta <> BinaryResources.GetInt(1) Then
            Dim alpha As Single = BinaryResources.GetFloat(20)
            theta = (theta + BinaryResources.GetInt(362)) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetInt(2109)
            ' fth1 is this expression at the shifted theta and fth0 is the same expression at a
            ' fixed reference theta. Their ratio makes fCoef relative to that reference angle.
            Dim fth1 As Single = (Math.Sin(theta - Ast0) ^ BinaryResources.GetDouble(11)) / (Math.Sin(theta) ^ BinaryResources.GetDouble(11) * Math.Sin(theta + alpha)) * BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) - Math.Sqrt(Math.Sin(Ast0 + alpha) * Math.Sin(Ast0) / (Math.Sin(theta + alpha) * Math.Sin(theta)))) ^ BinaryResources.GetDouble(11)
            theta = BinaryResources.GetDouble(12)
            Dim fth0 As Single = (Math.Sin(theta - Ast0) ^ BinaryResources.GetDouble(11)) / (Math.Sin(theta) ^ BinaryResources.GetDouble(11) * Math.Sin(theta + alpha)) * BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) - Math.Sqrt(Math.Sin(Ast0 + alpha) * Math.Sin(Ast0) / (Math.Sin(theta + alpha) * Math.Sin(theta)))) ^ BinaryResources.GetDouble(11)
            ' The ratio is reduced by a term linear in angleTerm and scaled by a sine of phi
            ' (rebuilt from halfPhi). The result is then clamped between two resource bounds so
            ' extreme theta cannot drive the multiplier out of range.
            fCoef = fth1 / fth0 * (BinaryResources.GetDouble(9) - (BinaryResources.GetDouble(687) * angleTerm + BinaryResources.GetDouble(1763)) * Math.Sin(halfPhi * BinaryResources.GetFloat(2) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(719)))
            fCoef = Math.Max(BinaryResources.GetDouble(17), fCoef)
            fCoef = Math.Min(BinaryResources.GetDouble(239), fCoef)
        End If

        ' pIn is the smaller of two candidates, each scaled by the vertical stress at zz (stressZ
        ' plus unit weight times z - u). The first grows with depth through C1, C2, tanBetaAlpha
        ' and wedgeTerm. The second depends only on D, so the smaller one governs at any depth.
        Dim pIn = Math.Min((stressZ + SoilUnitWeight * -(u - z)) * (C1 * -u + C2 * (D + (-u * tanBetaAlpha)) + (-u * wedgeTerm) - Ka * D), (stressZ + SoilUnitWeight * -(u - z)) * (Ka * D * (Math.Tan(beta) ^ BinaryResources.GetDouble(93) - BinaryResources.GetDouble(9)) + Ko * D * Math.Tan(phi) * Math.Tan(beta) ^ BinaryResources.GetDouble(15)))

        If oct = True Then
            ' The cohesive term is the smaller of a cap proportional to cohesion * D and a sum
            ' that grows with vertical stress and with J * depth * cohesion. In cyclic mode the
            ' whole term is scaled by a resource factor.
            fCoef2 = BinaryResources.GetDouble(791) * Math.Min(BinaryResources.GetFloat(12) * cohesion * D, BinaryResources.GetFloat(1) * cohesion * D + (stressZ + SoilUnitWeight * -(u - z)) * D + J * -u * cohesion)
            ' Beyond a threshold depth-to-width ratio -u/D, Ast is a constant. Below it, Ast is a
            ' cubic in -u/D. The static branch below uses a different threshold and different
            ' coefficients.
            If (-u / D) > BinaryResources.GetInt(15) Then
                Ast = BinaryResources.GetDouble(247)
            Else
                Ast = BinaryResources.GetDouble(1785) * (-u / D) ^ BinaryResources.GetInt(2) - BinaryResources.GetDouble(1786) * (-u / D) ^ BinaryResources.GetInt(3) + BinaryResources.GetDouble(1787) * (-u / D) + BinaryResources.GetDouble(1788)
            End If
        Else
            fCoef2 = Math.Min(BinaryResources.GetFloat(12) * cohesion * D, BinaryResources.GetFloat(1) * cohesion * D + (stressZ + SoilUnitWeight * -(u - z)) * D + J * -u * cohesion)
            If (-u / D) > BinaryResources.GetInt(16) Then
                Ast = BinaryResources.GetDouble(1811)
            Else
                Ast = BinaryResources.GetDouble(1789) * (-u / D) ^ BinaryResources.GetInt(2) + BinaryResources.GetDouble(1790) * (-u / D) ^ BinaryResources.GetInt(3) - BinaryResources.GetDouble(1791) * (-u / D) + BinaryResources.GetDouble(1792)
            End If
        End If

        ' The result combines the angle-corrected frictional part with the cohesive part; fCoef2
        ' is added without the theta correction.
        Return fCoef * Ast * pIn + fCoef2

    End Function
    ''' <summary>
    ''' Writes one material line to the file opened under the resource file number. It holds a
    ''' material id and resistance–displacement pairs for the layer at depth zz. Displacements are
    ''' scaled by Umult and resistances by L * Pmult. zz is ByRef but is only read.
    ''' </summary>
    Public Overrides Sub MaterialRecorder(materialId, ByRef zz, D, L, theta, Optional Pmult = 1, Optional Umult = 1)

        Dim u As Single = zz - SurfaceDepth
        Dim z As Single = StartDepth - SurfaceDepth
        u += GeostaticZ
        z += GeostaticZ

        ' Unlike UltimateResistance, fCoef starts from a different resource value when theta is
        ' the sentinel. Ast2 adds a second, lower-displacement resistance level.
        Dim fCoef As Single = BinaryResources.GetFloat(0), fCoef2 As Single, Ast As Single, Ast2 As Single
        Dim Ast0 As Single
        If theta <> BinaryResources.GetInt(1) Then
            Dim alpha As Single = BinaryResources.GetFloat(20)
            theta = (theta + BinaryResources.GetInt(362)) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetInt(2109)
            Dim fth1 As Single = (Math.Sin(theta - Ast0) ^ BinaryResources.GetDouble(11)) / (Math.Sin(theta) ^ BinaryResources.GetDouble(11) * Math.Sin(theta + alpha)) * BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) - Math.Sqrt(Math.Sin(Ast0 + alpha) * Math.Sin(Ast0) / (Math.Sin(theta + alpha) * Math.Sin(theta)))) ^ BinaryResources.GetDouble(11)
            theta = BinaryResources.GetDouble(12)

            Dim fth0 As Single = (Math.Sin(theta - Ast0) ^ BinaryResources.GetDouble(11)) / (Math.Sin(theta) ^ BinaryResources.GetDouble(11) * Math.Sin(theta + alpha)) * BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) - Math.Sqrt(Math.Sin(Ast0 + alpha) * Math.Sin(Ast0) / (Math.Sin(theta + alpha) * Math.Sin(theta)))) ^ BinaryResources.GetDouble(11)
            fCoef = fth1 / fth0 * (BinaryResources.GetDouble(9) - (BinaryResources.GetDouble(687) * angleTerm + BinaryResources.GetDouble(1763)) * Math.Sin(halfPhi * BinaryResources.GetFloat(2) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(719)))
            ' The upper clamp here is read from a different resource index than the one in the
            ' other two methods.
            fCoef = Math.Min(BinaryResources.GetDouble(11), Math.Max(BinaryResources.GetDouble(17), fCoef))
        End If

        ' u is moved off one specific value by a resource offset before it feeds the pressure,
        ' depth-ratio and stiffness terms.
        If u = BinaryResources.GetFloat(20) Then u -= BinaryResources.GetDouble(240)

        Dim pIn = Math.Min((stressZ + SoilUnitWeight * -(u - z)) * (C1 * -u + C2 * (D + (-u * tanBetaAlpha)) + (-u * wedgeTerm) - Ka * D), (stressZ + SoilUnitWeight * -(u - z)) * (Ka * D * (Math.Tan(beta) ^ BinaryResources.GetDouble(93) - BinaryResources.GetDouble(9)) + Ko * D * Math.Tan(phi) * Math.Tan(beta) ^ BinaryResources.GetDouble(15)))


        If oct = True Then
            fCoef2 = BinaryResources.GetDouble(791) * Math.Min(BinaryResources.GetFloat(12) * cohesion * D, BinaryResources.GetFloat(1) * cohesion * D + (stressZ + SoilUnitWeight * -(u - z)) * D + J * -u * cohesion)
            If (-u / D) > BinaryResources.GetInt(15) Then
                Ast = BinaryResources.GetFloat(47)
                Ast2 = BinaryResources.GetFloat(49)
            Else
                Ast = BinaryResources.GetDouble(1785) * (-u / D) ^ BinaryResources.GetInt(2) - BinaryResources.GetDouble(1786) * (-u / D) ^ BinaryResources.GetInt(3) + BinaryResources.GetDouble(1787) * (-u / D) + BinaryResources.GetDouble(1788)
                Ast2 = BinaryResources.GetDouble(1793) * (-u / D) ^ BinaryResources.GetInt(2) - BinaryResources.GetDouble(1794) * (-u / D) ^ BinaryResources.GetInt(3) + BinaryResources.GetDouble(1795) * (-u / D) + BinaryResources.GetDouble(1796)
            End If
        Else
            fCoef2 = Math.Min(BinaryResources.GetFloat(12) * cohesion * D, BinaryResources.GetFloat(1) * cohesion * D + (stressZ + SoilUnitWeight * -(u - z)) * D + J * -u * cohesion)
            If (-u / D) > BinaryResources.GetInt(16) Then
                Ast = BinaryResources.GetFloat(48)
                Ast2 = BinaryResources.GetFloat(25)
            Else
                Ast = BinaryResources.GetDouble(1789) * (-u / D) ^ BinaryResources.GetInt(2) + BinaryResources.GetDouble(1790) * (-u / D) ^ BinaryResources.GetInt(3) - BinaryResources.GetDouble(1791) * (-u / D) + BinaryResources.GetDouble(1792)
                Ast2 = BinaryResources.GetDouble(1797) * (-u / D) ^ BinaryResources.GetInt(2) + BinaryResources.GetDouble(1798) * (-u / D) ^ BinaryResources.GetInt(3) - BinaryResources.GetDouble(1799) * (-u / D) + BinaryResources.GetDouble(1800)
            End If
        End If

        ' The three displacements are fixed fractions of D, so the curve scales with pile width.
        ' URes3 is the first displacement used, and URes1 is used as the last.
        Dim URes1 As Double = BinaryResources.GetInt(17) * D / BinaryResources.GetInt(364)
        Dim URes2 As Double = BinaryResources.GetInt(2) * D / BinaryResources.GetInt(364)
        Dim URes3 As Double = D / BinaryResources.GetInt(290)

        ' u11 and u12 use the same formula as UltimateResistance but with Ast and Ast2, giving the
        ' resistances at URes2 and URes3.
        Dim u11 As Double = fCoef * Ast * pIn + fCoef2
        Dim u12 As Double = fCoef * Ast2 * pIn + fCoef2

        ' dFem is the secant slope between (URes3, u12) and (URes2, u11). eFem is u12 divided by
        ' the product of that slope and URes3. It sets the exponent of the fitted power curve.
        Dim dFem As Single = (u11 - u12) / (URes2 - URes3)
        Dim eFem As Single = u12 / dFem / URes3
        ' CFem is chosen so the power curve CFem * y^(GetFloat(0)/eFem) passes exactly through
        ' (URes3, u12).
        Dim CFem As Single = u12 / URes3 ^ (BinaryResources.GetFloat(0) / eFem)
        ' fFem is the displacement where the initial line kTotal * depth * y meets the power
        ' curve. It comes from solving CFem * y^(a/e) = kTotal * (-u) * y for y, which gives (CFem
        ' / (kTotal * -u))^(e/(e-a)) with a = GetFloat(0). qFem is the line's value there.
        Dim fFem As Double = (CFem / kTotal / -u) ^ (eFem / (eFem - BinaryResources.GetFloat(0)))
        Dim qFem As Double = kTotal * -u * fFem
        ' hFem is an intermediate displacement built from fFem and URes3, and pFem is the
        ' power-curve resistance at hFem. Both points are written only when fFem does not exceed
        ' URes3.
        Dim hFem As Double = (fFem + URes3) / BinaryResources.GetDouble(11)
        Dim pFem As Double = CFem * hFem ^ (BinaryResources.GetFloat(0) / eFem)
        ' If the initial line meets the curve beyond URes3, the line and curve points would be out
        ' of order, so only the three fixed points are written.
        If fFem > URes3 Then
            ' Both outputs end at URes1 with resistance u11, so the curve stays flat between URes2
            ' and URes1. Separator text comes from TextDecoder.
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57727) & materialId & TextDecoder.Decode("", 60956) & Umult * URes3 & TextDecoder.Decode("", 60956) & L * Pmult * u12 & TextDecoder.Decode("", 60956) & Umult * URes2 & TextDecoder.Decode("", 60956) & L * Pmult * u11 & TextDecoder.Decode("", 60956) & Umult * URes1 & TextDecoder.Decode("", 60956) & L * Pmult * u11)
        Else
            ' Five points in increasing displacement: line intersection, intermediate curve point,
            ' URes3, URes2 and the flat URes1 tail.
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57727) & materialId & TextDecoder.Decode("", 60956) & Umult * fFem & TextDecoder.Decode("", 60956) & L * Pmult * qFem & TextDecoder.Decode("", 60956) & Umult * hFem & TextDecoder.Decode("", 60956) & L * Pmult * pFem & TextDecoder.Decode("", 60956) & Umult * URes3 & TextDecoder.Decode("", 60956) & L * Pmult * u12 & TextDecoder.Decode("", 60956) & Umult * URes2 & TextDecoder.Decode("", 60956) & L * Pmult * u11 & TextDecoder.Decode("", 60956) & Umult * URes1 & TextDecoder.Decode("", 60956) & L * Pmult * u11)
        End If


    End Sub
    'Deep
    Overrides Sub MaterialRecorderDeepFEM(ByRef Pfem() As Object, ByRef Ufem() As Object, materialId As Object, ByRef zz As Object, D As Object, L As Object, theta As Object, Optional Pmult As Object = 1, Optional Umult As Object = 1)
        ' Same curve as MaterialRecorder, but the points are returned by replacing the ByRef Pfem
        ' and Ufem arrays instead of being printed. The final resistance is scaled by a resource
        ' factor, and the positive branch is mirrored into the lower entries.
        Dim u As Single = zz - SurfaceDepth
        Dim z As Single = StartDepth - SurfaceDepth
        u += GeostaticZ
        z += GeostaticZ

        Dim fCoef As Single = BinaryResources.GetFloat(0), fCoef2 As Single, Ast As Single, Ast2 As Single
        Dim Ast0 As Single
        If theta <> BinaryResources.GetInt(1) Then
            Dim alpha As Single = BinaryResources.GetFloat(20)
            theta = (theta + BinaryResources.GetInt(362)) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetInt(2109)
            Dim fth1 As Single = (Math.Sin(theta - Ast0) ^ BinaryResources.GetDouble(11)) / (Math.Sin(theta) ^ BinaryResources.GetDouble(11) * Math.Sin(theta + alpha)) * BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) - Math.Sqrt(Math.Sin(Ast0 + alpha) * Math.Sin(Ast0) / (Math.Sin(theta + alpha) * Math.Sin(theta)))) ^ BinaryResources.GetDouble(11)
            theta = BinaryResources.GetDouble(12)

            Dim fth0 As Single = (Math.Sin(theta - Ast0) ^ BinaryResources.GetDouble(11)) / (Math.Sin(theta) ^ BinaryResources.GetDouble(11) * Math.Sin(theta + alpha)) * BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) - Math.Sqrt(Math.Sin(Ast0 + alpha) * Math.Sin(Ast0) / (Math.Sin(theta + alpha) * Math.Sin(theta)))) ^ BinaryResources.GetDouble(11)
            fCoef = fth1 / fth0 * (BinaryResources.GetDouble(9) - (BinaryResources.GetDouble(687) * angleTerm + BinaryResources.GetDouble(1763)) * Math.Sin(halfPhi * BinaryResources.GetFloat(2) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(719)))
            fCoef = Math.Max(BinaryResources.GetDouble(17), fCoef)
            fCoef = Math.Min(BinaryResources.GetDouble(239), fCoef)
        End If

        If u = BinaryResources.GetFloat(20) Then u -= BinaryResources.GetDouble(240)

        Dim pIn = Math.Min((stressZ + SoilUnitWeight * -(u - z)) * (C1 * -u + C2 * (D + (-u * tanBetaAlpha)) + (-u * wedgeTerm) - Ka * D), (stressZ + SoilUnitWeight * -(u - z)) * (Ka * D * (Math.Tan(beta) ^ BinaryResources.GetDouble(93) - BinaryResources.GetDouble(9)) + Ko * D * Math.Tan(phi) * Math.Tan(beta) ^ BinaryResources.GetDouble(15)))


        If oct = True Then
            fCoef2 = BinaryResources.GetDouble(791) * Math.Min(BinaryResources.GetFloat(12) * cohesion * D, BinaryResources.GetFloat(1) * cohesion * D + (stressZ + SoilUnitWeight * -(u - z)) * D + J * -u * cohesion)
            If (-u / D) > BinaryResources.GetInt(15) Then
                Ast = BinaryResources.GetFloat(47)
                Ast2 = BinaryResources.GetFloat(49)

            Else
                Ast = BinaryResources.GetDouble(1785) * (-u / D) ^ BinaryResources.GetInt(2) - BinaryResources.GetDouble(1786) * (-u / D) ^ BinaryResources.GetInt(3) + BinaryResources.GetDouble(1787) * (-u / D) + BinaryResources.GetDouble(1788)
                Ast2 = BinaryResources.GetDouble(1793) * (-u / D) ^ BinaryResources.GetInt(2) - BinaryResources.GetDouble(1794) * (-u / D) ^ BinaryResources.GetInt(3) + BinaryResources.GetDouble(1795) * (-u / D) + BinaryResources.GetDouble(1796)
            End If
        Else
            fCoef2 = Math.Min(BinaryResources.GetFloat(12) * cohesion * D, BinaryResources.GetFloat(1) * cohesion * D + (stressZ + SoilUnitWeight * -(u - z)) * D + J * -u * cohesion)
            If (-u / D) > BinaryResources.GetInt(16) Then
                Ast = BinaryResources.GetFloat(48)
                Ast2 = BinaryResources.GetFloat(25)
            Else
                Ast = BinaryResources.GetDouble(1789) * (-u / D) ^ BinaryResources.GetInt(2) + BinaryResources.GetDouble(1790) * (-u / D) ^ BinaryResources.GetInt(3) - BinaryResources.GetDouble(1791) * (-u / D) + BinaryResources.GetDouble(1792)
                Ast2 = BinaryResources.GetDouble(1797) * (-u / D) ^ BinaryResources.GetInt(2) + BinaryResources.GetDouble(1798) * (-u / D) ^ BinaryResources.GetInt(3) - BinaryResources.GetDouble(1799) * (-u / D) + BinaryResources.GetDouble(1800)
            End If
        End If
        ' kTotal is a field, so this multiplication by phi persists after the call. It compounds
        ' on every call to this method and also applies to later MaterialRecorder calls on the
        ' same object.
        kTotal *= phi

        Dim URes1 As Double = BinaryResources.GetInt(17) * D / BinaryResources.GetInt(364)
        Dim URes2 As Double = BinaryResources.GetInt(2) * D / BinaryResources.GetInt(364)
        Dim URes3 As Double = D / BinaryResources.GetInt(290)

        Dim u11 As Double = fCoef * Ast * pIn + fCoef2
        Dim u12 As Double = fCoef * Ast2 * pIn + fCoef2

        ' From here the fit matches MaterialRecorder, except that it uses the kTotal scaled above.
        Dim dFem As Single = (u11 - u12) / (URes2 - URes3)
        Dim eFem As Single = u12 / dFem / URes3
        Dim CFem As Single = u12 / URes3 ^ (BinaryResources.GetFloat(0) / eFem)
        Dim fFem As Double = (CFem / kTotal / -u) ^ (eFem / (eFem - BinaryResources.GetFloat(0)))
        Dim qFem As Double = kTotal * -u * fFem
        Dim hFem As Double = (fFem + URes3) / BinaryResources.GetDouble(11)
        Dim pFemPeak As Double = CFem * hFem ^ (BinaryResources.GetFloat(0) / eFem)

        ' Two array sizes are used. The shorter one holds only the fixed-displacement points,
        ' chosen when fFem exceeds URes3, as in MaterialRecorder.
        If fFem > URes3 Then
            ' ReDim replaces the caller's arrays, so earlier contents and lengths are discarded.
            ' The sizes come from resource values rather than from the inputs.
            ReDim Ufem(BinaryResources.GetInt(18) - 1) : ReDim Pfem(BinaryResources.GetInt(18) - 1)
            ' The centre entry of both arrays is set to the sentinel value. Entries after it hold
            ' the positive branch and entries before it are filled by the mirror loop.
            Ufem(BinaryResources.GetInt(2)) = BinaryResources.GetInt(1) : Pfem(BinaryResources.GetInt(2)) = BinaryResources.GetInt(1)

            Ufem(BinaryResources.GetInt(15)) = Umult * URes3
            Pfem(BinaryResources.GetInt(15)) = L * Pmult * u12

            Ufem(BinaryResources.GetInt(16)) = Umult * URes2
            Pfem(BinaryResources.GetInt(16)) = L * Pmult * u11

            Ufem(BinaryResources.GetInt(17)) = Umult * URes1
            ' Only the last point's resistance is scaled by an extra resource factor, so the tail
            ' after URes2 is not exactly flat here.
            Pfem(BinaryResources.GetInt(17)) = L * Pmult * u11 * BinaryResources.GetDouble(425)

            ' Each lower entry i becomes the negative of the entry counted back from the last
            ' index, so the curve is point-symmetric about the centre entry.
            For i As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(3)
                Ufem(i) = -Ufem(BinaryResources.GetInt(17) - i) : Pfem(i) = -Pfem(BinaryResources.GetInt(17) - i)
            Next
        Else
            ' The longer arrays add the line-intersection point and the intermediate curve point
            ' ahead of the three fixed points.
            ReDim Ufem(BinaryResources.GetInt(22) - 1) : ReDim Pfem(BinaryResources.GetInt(22) - 1)
            Ufem(BinaryResources.GetInt(16)) = BinaryResources.GetInt(1) : Pfem(BinaryResources.GetInt(16)) = BinaryResources.GetInt(1)

            Ufem(BinaryResources.GetInt(17)) = Umult * fFem
            Pfem(BinaryResources.GetInt(17)) = L * Pmult * qFem

            Ufem(BinaryResources.GetInt(18)) = Umult * hFem
            Pfem(BinaryResources.GetInt(18)) = L * Pmult * pFemPeak

            Ufem(BinaryResources.GetInt(19)) = Umult * URes3
            Pfem(BinaryResources.GetInt(19)) = L * Pmult * u12

            Ufem(BinaryResources.GetInt(20)) = Umult * URes2
            Pfem(BinaryResources.GetInt(20)) = L * Pmult * u11

            Ufem(BinaryResources.GetInt(21)) = Umult * URes1
            Pfem(BinaryResources.GetInt(21)) = L * Pmult * u11 * BinaryResources.GetDouble(425)

            ' Same mirroring as in the short branch, with a larger loop bound to cover the five
            ' positive points.
            For i As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(15)
                Ufem(i) = -Ufem(BinaryResources.GetInt(21) - i) : Pfem(i) = -Pfem(BinaryResources.GetInt(21) - i)
            Next
        End If
    End Sub


End Class
