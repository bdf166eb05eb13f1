' Builds lateral load–displacement curves for a soil layer and returns them as a resistance value,
' a printed text line or a pair of arrays. inputSandReese must run first: it stores the layer
' depths, the unit weight, SubgradeK and the angle-only coefficients that every later method
' reads. UltimateResistance, MaterialRecorder and MaterialRecorderDeepFEM each recompute the same
' things for one depth: the vertical stress, an ultimate resistance Pu, a depth factor C4 and an
' angle factor C3. The two recorders then turn Pu into a multi-point curve scaled by L, Pmult and
' Umult. MaterialRecorder prints that curve, and MaterialRecorderDeepFEM writes it into Pfem and
' Ufem.
Imports Microsoft.VisualBasic.CompilerServices

''' <summary>
''' Layer subtype whose per-depth methods all depend on fields filled by inputSandReese. Called
''' before it, they see every Single field at its default of zero except Ko.
''' </summary>
Public Class SandReese
    Inherits Layer
    Private PhiRad As Single
    Private AlphaRad As Single
    Private BetaRad As Single
    Private KaCoef As Single
    ''' <summary>
    ''' Ko is the only field with an initializer. It feeds C1, KoTerm and the second Pu term.
    ''' </summary>
    Private Ko As Single = NumericConstants.GetSingle(46)
    ''' <summary>
    ''' Set by inputSandReese, then rescaled in place by C3 inside both recorder methods.
    ''' </summary>
    Private SubgradeK As Single
    Private C1 As Single
    Private C2 As Single
    ''' <summary>
    ''' TanBetaTanAlpha and KoTerm hold depth-independent products, so the per-depth code only has
    ''' to multiply them by rz and D.
    ''' </summary>
    Private TanBetaTanAlpha As Single
    Private KoTerm As Single
    Private Ast As Single
    Private Jcoef As Single
    ''' <summary>
    ''' Linear in the input angle and used only inside the C3 formulas.
    ''' </summary>
    Private AngleFactor As Single
    ''' <summary>
    ''' Copy of the cyclic argument. It chooses which set of C4 and C4Z polynomials the per-depth
    ''' methods use.
    ''' </summary>
    Dim ocs As Boolean
    ''' <summary>
    ''' Stores the layer inputs and precomputes the angle terms. The inherited UnderWater flag must
    ''' already be set, because it decides both the unit weight and which SubgradeK polynomial
    ''' applies.
    ''' </summary>
    Overrides Sub inputSandReese(ByVal gwater, ByVal startingDepth, ByVal endingDepth, ByVal angle, ByVal Vstress, ByVal specificWeight, cyclic, Optional ByVal k = 0)
        ocs = cyclic
        stressZ = Vstress
        WaterUnitWeight = gwater

        ' Submerged layers use the buoyant weight. For example, specificWeight 19 and gwater 9.81
        ' give SoilUnitWeight 9.19.
        If UnderWater = True Then
            SoilUnitWeight = specificWeight - WaterUnitWeight 'in [kN/m3]
        Else
            SoilUnitWeight = specificWeight 'in [kN/m3]
        End If

        AngleFactor = NumericConstants.GetInt2(15) * angle - NumericConstants.GetInt2(45)

        StartDepth = startingDepth
        EndDepth = endingDepth

        ' AlphaRad and BetaRad are both linear in PhiRad, so every later tangent and sine depends
        ' on the input angle alone.
        PhiRad = angle * NumericConstants.GetInt2(3) * NumericConstants.GetDouble2(10) / NumericConstants.GetInt2(2109) 'in Radians
        AlphaRad = PhiRad / NumericConstants.GetSingle(2)
        BetaRad = NumericConstants.GetDouble2(231) + PhiRad / NumericConstants.GetSingle(2)

        KaCoef = (Math.Tan(NumericConstants.GetDouble2(231) - PhiRad / NumericConstants.GetSingle(2))) ^ NumericConstants.GetDouble2(11)
        '--------------------------------------------------------- Discrete Variables
        If k = NumericConstants.GetDouble2(1784) Then

            If UnderWater = True Then
                ' Separate polynomials in angle apply to submerged and dry soil. Below the angle
                ' threshold, the polynomial result is replaced by a fixed value.
                SubgradeK = NumericConstants.GetDouble2(1746) * angle ^ NumericConstants.GetInt2(15) + NumericConstants.GetDouble2(1747) * angle ^ NumericConstants.GetInt2(2) - NumericConstants.GetDouble2(1748) * angle ^ NumericConstants.GetInt2(3) + NumericConstants.GetDouble2(1749) * angle - NumericConstants.GetDouble2(1750)
                If angle < NumericConstants.GetInt2(75) Then SubgradeK = NumericConstants.GetSingle(41)

            Else

                SubgradeK = NumericConstants.GetDouble2(1751) * angle ^ NumericConstants.GetInt2(15) + NumericConstants.GetDouble2(1752) * angle ^ NumericConstants.GetInt2(2) - NumericConstants.GetDouble2(1753) * angle ^ NumericConstants.GetInt2(3) + NumericConstants.GetDouble2(1754) * angle - NumericConstants.GetDouble2(1755)
                If angle < NumericConstants.GetInt2(75) Then SubgradeK = NumericConstants.GetSingle(42)

            End If
        Else
            SubgradeK = k
        End If

        ' C1, C2, TanBetaTanAlpha and KoTerm depend only on the angle, so they are computed once
        ' here rather than at each depth.
        C1 = Ko * Math.Tan(PhiRad) * Math.Sin(BetaRad) / Math.Tan(BetaRad - PhiRad) / Math.Cos(AlphaRad)
        C2 = Math.Tan(BetaRad) / Math.Tan(BetaRad - PhiRad)

        TanBetaTanAlpha = Math.Tan(BetaRad) * Math.Tan(AlphaRad)
        KoTerm = Ko * Math.Tan(BetaRad) * (Math.Tan(PhiRad) * Math.Sin(BetaRad) - Math.Tan(AlphaRad))

    End Sub

    ''' <summary>
    ''' Returns C4 * Pu * C3 at depth zz as a late-bound Object. theta is converted with the same
    ''' factor as PhiRad after an offset is added.
    ''' </summary>
    Overrides Function UltimateResistance(ByVal zz, ByVal D, ByVal theta)
        ' rz and rz0 are the point depth and the layer-top depth, both measured from SurfaceDepth
        ' and shifted by GeostaticZ. The code uses -rz as the positive depth. For example, zz -3
        ' and StartDepth -1, with SurfaceDepth and GeostaticZ at 0, give rz -3 and rz0 -1.
        Dim rz As Single = zz - SurfaceDepth
        Dim rz0 As Single = StartDepth - SurfaceDepth

        rz = rz + GeostaticZ
        rz0 = rz0 + GeostaticZ

        Dim C3 As Single = NumericConstants.GetSingle(0)
        Dim C4 As Single
        Dim Cp As Single
        ' When theta equals the tested constant, C3 keeps its initial value and the angle
        ' correction is skipped.
        If theta <> NumericConstants.GetInt2(1) Then
            Dim C3Den As Single = NumericConstants.GetSingle(20)
            theta = (theta + NumericConstants.GetInt2(362)) * NumericConstants.GetInt2(3) * NumericConstants.GetDouble2(10) / NumericConstants.GetInt2(2109) 'in Radians

            ' No and Ni are the same expression, evaluated once at the shifted theta and once at a
            ' fixed reference angle. Cp is declared without assignment, so it enters both as 0.
            Dim No As Single = (Math.Sin(theta - Cp) ^ NumericConstants.GetDouble2(11) / (Math.Sin(theta) ^ NumericConstants.GetDouble2(11) * Math.Sin(theta + C3Den)) * NumericConstants.GetDouble2(9) / (NumericConstants.GetDouble2(9) - Math.Sqrt(Math.Sin(Cp + C3Den) * Math.Sin(Cp) / (Math.Sin(theta + C3Den) * Math.Sin(theta)))) ^ NumericConstants.GetDouble2(11))
            theta = NumericConstants.GetDouble2(12)
            Dim Ni As Single = (Math.Sin(theta - Cp) ^ NumericConstants.GetDouble2(11) / (Math.Sin(theta) ^ NumericConstants.GetDouble2(11) * Math.Sin(theta + C3Den)) * NumericConstants.GetDouble2(9) / (NumericConstants.GetDouble2(9) - Math.Sqrt(Math.Sin(Cp + C3Den) * Math.Sin(Cp) / (Math.Sin(theta + C3Den) * Math.Sin(theta)))) ^ NumericConstants.GetDouble2(11))

            ' Here the sine uses AlphaRad, whereas both recorders use the parameter a. The result
            ' is clamped to a fixed range on the next two lines.
            C3 = No / Ni * (NumericConstants.GetDouble2(9) - (NumericConstants.GetDouble2(687) * AngleFactor + NumericConstants.GetDouble2(1763)) * Math.Sin(AlphaRad * NumericConstants.GetSingle(2) * NumericConstants.GetDouble2(10) / NumericConstants.GetDouble2(719)))
            C3 = Math.Max(NumericConstants.GetDouble2(17), C3)
            C3 = Math.Min(NumericConstants.GetDouble2(239), C3)
        End If

        ' C4 is a polynomial in the depth ratio -rz/D, replaced by a constant beyond a ratio
        ' threshold; ocs picks one of two coefficient sets. For example, rz -3 with D 0.5 gives a
        ' ratio of 6.
        If ocs = True Then
            If -rz / D > NumericConstants.GetInt2(15) Then
                C4 = NumericConstants.GetSingle(47)
            Else : C4 = NumericConstants.GetDouble2(1785) * (-rz / D) ^ NumericConstants.GetInt2(2) - NumericConstants.GetDouble2(1786) * (-rz / D) ^ NumericConstants.GetInt2(3) + NumericConstants.GetDouble2(1787) * (-rz / D) + NumericConstants.GetDouble2(1788)
            End If
        Else
            If -rz / D > NumericConstants.GetInt2(16) Then
                C4 = NumericConstants.GetSingle(48)
            Else : C4 = NumericConstants.GetDouble2(1789) * (-rz / D) ^ NumericConstants.GetInt2(2) + NumericConstants.GetDouble2(1790) * (-rz / D) ^ NumericConstants.GetInt2(3) - NumericConstants.GetDouble2(1791) * (-rz / D) + NumericConstants.GetDouble2(1792)
            End If
        End If



        ' Adds the weight of soil between the layer top and this depth to the stress at the top.
        ' With stressZ 20, SoilUnitWeight 10, rz -3 and rz0 -1, Faz = 20 + 10 * 2 = 40.
        Dim Faz As Single = (stressZ + SoilUnitWeight * (-(rz - rz0)))

        ' Two candidate resistance terms, both scaled by Faz. The first grows with depth through
        ' C1, C2 and KoTerm, while the second depends on D but not on rz.
        Dim PuArgs(NumericConstants.GetInt2(3) - 1) As Object
        PuArgs(NumericConstants.GetInt2(1)) = Faz * (C1 * (-rz) + C2 * (D + -rz * TanBetaTanAlpha) - rz * KoTerm - KaCoef * D)
        PuArgs(NumericConstants.GetInt2(0)) = Faz * (KaCoef * D * (Math.Tan(BetaRad) ^ NumericConstants.GetDouble2(93) - NumericConstants.GetDouble2(9)) + Ko * D * Math.Tan(PhiRad) * Math.Tan(BetaRad) ^ NumericConstants.GetDouble2(15))
        ' Applies a Math method, looked up at run time by the name StringResources.Decode2
        ' returns, to the two terms. Pu is therefore an Object, and the return expression is
        ' late-bound arithmetic.
        Dim Pu As Object = NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode2("", 60069), PuArgs, Nothing, Nothing, Nothing)

        Return (C4 * Pu) * C3
    End Function

    ''' <summary>
    ''' Computes the same Pu, C3 and C4 as UltimateResistance for depth zz. It then builds a curve
    ''' of loads against displacements and writes it as one comma-separated line through PrintLine.
    ''' </summary>
    Overrides Sub MaterialRecorder(ByVal materialId, ByRef zz, ByVal D, ByVal L, ByVal a, Optional Pmult = 1, Optional Umult = 1)
        Dim rz As Single = zz - SurfaceDepth
        Dim rz0 As Single = StartDepth - SurfaceDepth

        rz = rz + GeostaticZ
        rz0 = rz0 + GeostaticZ

        Dim theta As Single = a
        Dim Cp As Single
        Dim C3 As Single = NumericConstants.GetSingle(0)

        If theta <> NumericConstants.GetSingle(20) Then
            Dim C3Den As Single = NumericConstants.GetSingle(20)
            theta = (theta + NumericConstants.GetSingle(43)) * NumericConstants.GetSingle(2) * NumericConstants.GetDouble2(10) / NumericConstants.GetDouble2(719) 'in Radians

            Dim No As Single = (Math.Sin(theta - Cp) ^ NumericConstants.GetDouble2(11) / (Math.Sin(theta) ^ NumericConstants.GetDouble2(11) * Math.Sin(theta + C3Den)) * NumericConstants.GetDouble2(9) / (NumericConstants.GetDouble2(9) - Math.Sqrt(Math.Sin(Cp + C3Den) * Math.Sin(Cp) / (Math.Sin(theta + C3Den) * Math.Sin(theta)))) ^ NumericConstants.GetDouble2(11))
            theta = NumericConstants.GetSingle(44)
            Dim Ni As Single = (Math.Sin(theta - Cp) ^ NumericConstants.GetDouble2(11) / (Math.Sin(theta) ^ NumericConstants.GetDouble2(11) * Math.Sin(theta + C3Den)) * NumericConstants.GetDouble2(9) / (NumericConstants.GetDouble2(9) - Math.Sqrt(Math.Sin(Cp + C3Den) * Math.Sin(Cp) / (Math.Sin(theta + C3Den) * Math.Sin(theta)))) ^ NumericConstants.GetDouble2(11))

            C3 = No / Ni * (NumericConstants.GetDouble2(9) - (NumericConstants.GetDouble2(687) * AngleFactor + NumericConstants.GetDouble2(1763)) * Math.Sin((a * NumericConstants.GetInt2(3) * NumericConstants.GetDouble2(10) / NumericConstants.GetInt2(2109))))
            ' Clamped like the other methods, but the upper bound comes from a different constant
            ' than in UltimateResistance and MaterialRecorderDeepFEM.
            C3 = Math.Min(NumericConstants.GetDouble2(11), Math.Max(NumericConstants.GetDouble2(17), C3))
        End If

        ' A depth equal to this constant is moved off it before the stress and yy steps; yy later
        ' divides by -rz.
        If rz = NumericConstants.GetSingle(20) Then
            rz = rz - NumericConstants.GetDouble2(240)
        End If

        Dim Faz As Single = (stressZ + SoilUnitWeight * (-(rz - rz0))) 'Average Stress

        Dim StressArgs(NumericConstants.GetInt2(3) - 1) As Object
        StressArgs(NumericConstants.GetInt2(1)) = Faz * (C1 * (-rz) + C2 * (D + -rz * TanBetaTanAlpha) - rz * KoTerm - KaCoef * D)
        StressArgs(NumericConstants.GetInt2(0)) = Faz * (KaCoef * D * (Math.Tan(BetaRad) ^ NumericConstants.GetDouble2(93) - NumericConstants.GetDouble2(9)) + Ko * D * Math.Tan(PhiRad) * Math.Tan(BetaRad) ^ NumericConstants.GetDouble2(15))
        Dim OuterArgs(NumericConstants.GetInt2(0) - 1) As Object
        ' The two stress terms pass through one late-bound Math call, whose result becomes the
        ' only argument of a second late-bound Math call.
        OuterArgs(NumericConstants.GetInt2(1)) = NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode2("", 62838), StressArgs, Nothing, Nothing, Nothing)
        Dim Pu As Object = NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode2("", 62729), OuterArgs, Nothing, Nothing, Nothing)

        ' Some initial Variables
        Dim C4 As Single
        ' C4Z shares the depth-ratio thresholds of C4 but has its own coefficients. C4Z sets PuY2,
        ' while C4 sets PuY1.
        Dim C4Z As Single

        'Calculate the C4 Constant
        If ocs = True Then
            If -rz / D > NumericConstants.GetInt2(15) Then
                C4 = NumericConstants.GetSingle(47)
                C4Z = NumericConstants.GetSingle(49)
            Else : C4 = NumericConstants.GetDouble2(1785) * (-rz / D) ^ NumericConstants.GetInt2(2) - NumericConstants.GetDouble2(1786) * (-rz / D) ^ NumericConstants.GetInt2(3) + NumericConstants.GetDouble2(1787) * (-rz / D) + NumericConstants.GetDouble2(1788)
                C4Z = NumericConstants.GetDouble2(1793) * (-rz / D) ^ NumericConstants.GetInt2(2) - NumericConstants.GetDouble2(1794) * (-rz / D) ^ NumericConstants.GetInt2(3) + NumericConstants.GetDouble2(1795) * (-rz / D) + NumericConstants.GetDouble2(1796)
            End If
        Else
            If -rz / D > NumericConstants.GetInt2(16) Then
                C4 = NumericConstants.GetSingle(48)
                C4Z = NumericConstants.GetSingle(25)
            Else : C4 = NumericConstants.GetDouble2(1789) * (-rz / D) ^ NumericConstants.GetInt2(2) + NumericConstants.GetDouble2(1790) * (-rz / D) ^ NumericConstants.GetInt2(3) - NumericConstants.GetDouble2(1791) * (-rz / D) + NumericConstants.GetDouble2(1792)
                C4Z = NumericConstants.GetDouble2(1797) * (-rz / D) ^ NumericConstants.GetInt2(2) + NumericConstants.GetDouble2(1798) * (-rz / D) ^ NumericConstants.GetInt2(3) - NumericConstants.GetDouble2(1799) * (-rz / D) + NumericConstants.GetDouble2(1800)
            End If
        End If

        ' Overwrites the shared field, so each call to either recorder multiplies SubgradeK by its
        ' C3 on top of the scaling from earlier calls.
        SubgradeK = C3 * SubgradeK

        ' The displacement points UltX, Ydsec and Du are all proportional to D. The loads PuY2 and
        ' PuY1 are placed at these abscissas.
        Dim UltX As Double = NumericConstants.GetInt2(17) * D / NumericConstants.GetInt2(364)
        Dim Ydsec As Double = NumericConstants.GetInt2(2) * D / NumericConstants.GetInt2(364)
        Dim Du As Double = D / NumericConstants.GetInt2(290)

        Dim PuY1 As Double = (C4 * Pu * C3) 'Max Load point
        Dim PuY2 As Double = (C4Z * Pu * C3) 'Plastic Point Load

        ' Py1 is the slope of the straight segment from (Du, PuY2) to (Ydsec, PuY1). n is the
        ' secant slope PuY2/Du divided by Py1.
        Dim Py1 As Single = ((PuY1 - PuY2) / (Ydsec - Du)) 'Slope to get to plastic x-Load
        Dim n As Single = PuY2 / Py1 / Du 'Slope of exponential that takes it to y1
        ' Pratio makes the power curve Pratio * y ^ (constant / n) pass exactly through (Du,
        ' PuY2), because Pratio * Du ^ (constant / n) equals PuY2.
        Dim Pratio As Single = PuY2 / Du ^ (NumericConstants.GetSingle(0) / n)

        ' yy is where the initial line SubgradeK * -rz * y meets that power curve. Setting the two
        ' equal and solving for y gives the exponent n / (n - constant), which is the reciprocal
        ' of one minus the curve's exponent.
        Dim yy As Double = (Pratio / SubgradeK / -rz) ^ (n / (n - NumericConstants.GetSingle(0)))

        ' Ptz is the load at that intersection, equal on both curves. ProX is a displacement
        ' derived from yy and Du, and Ptx is the power-curve load there.
        Dim Ptz As Double = SubgradeK * -rz * yy
        Dim ProX As Double = (yy + Du) / NumericConstants.GetDouble2(11)
        Dim Ptx As Double = Pratio * ProX ^ (NumericConstants.GetSingle(0) / n)

        ' If the intersection lies beyond Du, the initial line and power curve are dropped and
        ' only the three points from Du onward are written. Otherwise, five points starting at the
        ' intersection are written.
        If yy > Du Then 'Either sand

            Dim SandLine(NumericConstants.GetInt2(0) - 1) As Object
            ' The line starts with a resource prefix and materialId. Every displacement is then
            ' scaled by Umult and every load by L and Pmult.
            SandLine(NumericConstants.GetInt2(1)) = StringResources.Decode2("", 58853) & materialId & "," &
                    Umult * Du & "," & 'X 1
                    L * Pmult * PuY2 & "," & ' Y1
                    Umult * Ydsec & "," & 'X 2
                    L * Pmult * PuY1 & "," & ' Y2
                    Umult * UltX & "," & 'X 3
                    L * Pmult * PuY1 'Y 3
            ' PrintLine writes to the file number given by this constant, which must already be
            ' open.
            PrintLine(NumericConstants.GetInt2(0), SandLine)

        Else 'Or Gravel Layer

            Dim GravelLine(NumericConstants.GetInt2(0) - 1) As Object
            ' The five points are yy, ProX, Du, Ydsec and UltX, paired with Ptz, Ptx, PuY2, PuY1
            ' and PuY1.
            GravelLine(NumericConstants.GetInt2(1)) = StringResources.Decode2("", 58853) & materialId & "," &
                    Umult * yy & "," & 'X 0
                    L * Pmult * Ptz & "," & ' Y0
                    Umult * ProX & "," & 'X 1
                    L * Pmult * Ptx & "," & ' Y1
                    Umult * Du & "," & 'X 2
                    L * Pmult * PuY2 & "," & ' Y2
                    Umult * Ydsec & "," & 'X 3
                    L * Pmult * PuY1 & "," & ' Y3
                    Umult * UltX & "," & 'X 4
                    L * Pmult * PuY1 ' Y4
            PrintLine(NumericConstants.GetInt2(0), GravelLine)
        End If

    End Sub

    ''' <summary>
    ''' Same computation as MaterialRecorder, but the curve goes back through the ByRef arrays Pfem
    ''' and Ufem. ReDim replaces whatever arrays the caller passed in.
    ''' </summary>
    Overrides Sub MaterialRecorderDeepFEM(ByRef Pfem() As Object, ByRef Ufem() As Object, materialId As Object, ByRef zz As Object, ByVal D As Object, ByVal L As Object, ByVal a As Object, Optional Pmult As Object = 1, Optional Umult As Object = 1)

        Dim rz As Single = zz - SurfaceDepth
        Dim rz0 As Single = StartDepth - SurfaceDepth

        rz = rz + GeostaticZ
        rz0 = rz0 + GeostaticZ

        Dim theta As Single = a
        Dim Cp As Single
        Dim C3 As Single = NumericConstants.GetSingle(0)

        If theta <> NumericConstants.GetSingle(20) Then
            Dim C3Den As Single = NumericConstants.GetSingle(20)
            theta = (theta + NumericConstants.GetSingle(43)) * NumericConstants.GetSingle(2) * NumericConstants.GetDouble2(10) / NumericConstants.GetDouble2(719) 'in Radians

            Dim No As Single = (Math.Sin(theta - Cp) ^ NumericConstants.GetDouble2(11) / (Math.Sin(theta) ^ NumericConstants.GetDouble2(11) * Math.Sin(theta + C3Den)) * NumericConstants.GetDouble2(9) / (NumericConstants.GetDouble2(9) - Math.Sqrt(Math.Sin(Cp + C3Den) * Math.Sin(Cp) / (Math.Sin(theta + C3Den) * Math.Sin(theta)))) ^ NumericConstants.GetDouble2(11))
            theta = NumericConstants.GetSingle(44)
            Dim Ni As Single = (Math.Sin(theta - Cp) ^ NumericConstants.GetDouble2(11) / (Math.Sin(theta) ^ NumericConstants.GetDouble2(11) * Math.Sin(theta + C3Den)) * NumericConstants.GetDouble2(9) / (NumericConstants.GetDouble2(9) - Math.Sqrt(Math.Sin(Cp + C3Den) * Math.Sin(Cp) / (Math.Sin(theta + C3Den) * Math.Sin(theta)))) ^ NumericConstants.GetDouble2(11))

            ' Like MaterialRecorder, the sine uses the parameter a, but the clamp bounds match
            ' UltimateResistance.
            C3 = No / Ni * (NumericConstants.GetDouble2(9) - (NumericConstants.GetDouble2(687) * AngleFactor + NumericConstants.GetDouble2(1763)) * Math.Sin((a * NumericConstants.GetInt2(3) * NumericConstants.GetDouble2(10) / NumericConstants.GetInt2(2109))))
            C3 = Math.Max(NumericConstants.GetDouble2(17), C3)
            C3 = Math.Min(NumericConstants.GetDouble2(239), C3)
        End If

        If rz = NumericConstants.GetSingle(20) Then
            rz = rz - NumericConstants.GetDouble2(240)
        End If

        Dim Faz As Single = (stressZ + SoilUnitWeight * (-(rz - rz0))) 'Average Stress

        Dim StressArgs(NumericConstants.GetInt2(3) - 1) As Object
        StressArgs(NumericConstants.GetInt2(1)) = Faz * (C1 * (-rz) + C2 * (D + -rz * TanBetaTanAlpha) - rz * KoTerm - KaCoef * D)
        StressArgs(NumericConstants.GetInt2(0)) = Faz * (KaCoef * D * (Math.Tan(BetaRad) ^ NumericConstants.GetDouble2(93) - NumericConstants.GetDouble2(9)) + Ko * D * Math.Tan(PhiRad) * Math.Tan(BetaRad) ^ NumericConstants.GetDouble2(15))
        Dim OuterArgs(NumericConstants.GetInt2(0) - 1) As Object
        ' Same nested pair of late-bound Math calls as in MaterialRecorder, with names from
        ' different resource entries.
        OuterArgs(NumericConstants.GetInt2(1)) = NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode2("", 59769), StressArgs, Nothing, Nothing, Nothing)
        Dim Pu As Object = NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode2("", 58450), OuterArgs, Nothing, Nothing, Nothing)

        ' Some initial Variables
        Dim C4 As Single
        Dim C4Z As Single

        'Calculate the C4 Constant
        If ocs = True Then
            If -rz / D > NumericConstants.GetInt2(15) Then
                C4 = NumericConstants.GetSingle(47)
                C4Z = NumericConstants.GetSingle(49)
            Else : C4 = NumericConstants.GetDouble2(1785) * (-rz / D) ^ NumericConstants.GetInt2(2) - NumericConstants.GetDouble2(1786) * (-rz / D) ^ NumericConstants.GetInt2(3) + NumericConstants.GetDouble2(1787) * (-rz / D) + NumericConstants.GetDouble2(1788)
                C4Z = NumericConstants.GetDouble2(1793) * (-rz / D) ^ NumericConstants.GetInt2(2) - NumericConstants.GetDouble2(1794) * (-rz / D) ^ NumericConstants.GetInt2(3) + NumericConstants.GetDouble2(1795) * (-rz / D) + NumericConstants.GetDouble2(1796)
            End If
        Else
            If -rz / D > NumericConstants.GetInt2(16) Then
                C4 = NumericConstants.GetSingle(48)
                C4Z = NumericConstants.GetSingle(25)
            Else : C4 = NumericConstants.GetDouble2(1789) * (-rz / D) ^ NumericConstants.GetInt2(2) + NumericConstants.GetDouble2(1790) * (-rz / D) ^ NumericConstants.GetInt2(3) - NumericConstants.GetDouble2(1791) * (-rz / D) + NumericConstants.GetDouble2(1792)
                C4Z = NumericConstants.GetDouble2(1797) * (-rz / D) ^ NumericConstants.GetInt2(2) + NumericConstants.GetDouble2(1798) * (-rz / D) ^ NumericConstants.GetInt2(3) - NumericConstants.GetDouble2(1799) * (-rz / D) + NumericConstants.GetDouble2(1800)
            End If
        End If

        ' Same in-place scaling of SubgradeK as in MaterialRecorder, so the two recorders compound
        ' each other's scaling across calls.
        SubgradeK = C3 * SubgradeK

        Dim UltX As Double = NumericConstants.GetInt2(17) * D / NumericConstants.GetInt2(364)
        Dim Ydsec As Double = NumericConstants.GetInt2(2) * D / NumericConstants.GetInt2(364)
        Dim Du As Double = D / NumericConstants.GetInt2(290)

        Dim PuY1 As Double = (C4 * Pu * C3) 'Max Load point
        Dim PuY2 As Double = (C4Z * Pu * C3) 'Plastic Point Load

        Dim Py1 As Single = ((PuY1 - PuY2) / (Ydsec - Du)) 'Slope to get to plastic x-Load
        Dim n As Single = PuY2 / Py1 / Du 'Slope of exponential that takes it to y1
        ' C plays the role of Pratio in MaterialRecorder, and yy is again the meeting point of the
        ' initial line and the power curve.
        Dim C As Single = PuY2 / Du ^ (NumericConstants.GetSingle(0) / n)

        Dim yy As Double = (C / SubgradeK / -rz) ^ (n / (n - NumericConstants.GetSingle(0)))

        Dim Ptz As Double = SubgradeK * -rz * yy
        Dim ProX As Double = (yy + Du) / NumericConstants.GetDouble2(11)
        Dim Ptx As Double = C * ProX ^ (NumericConstants.GetSingle(0) / n)

        If yy > Du Then 'Either sand

            ' Ufem holds mirrored displacements: the negatives of UltX, Ydsec and Du, a constant
            ' middle entry, then the positive values. Pfem is filled at the same indices, so each
            ' load pairs with its displacement.
            ReDim Ufem(NumericConstants.GetInt2(18) - 1)
            Ufem(NumericConstants.GetInt2(1)) = -Umult * UltX
            Ufem(NumericConstants.GetInt2(0)) = -Umult * Ydsec
            Ufem(NumericConstants.GetInt2(3)) = -Umult * Du
            Ufem(NumericConstants.GetInt2(2)) = NumericConstants.GetInt2(1)
            Ufem(NumericConstants.GetInt2(15)) = Umult * Du
            Ufem(NumericConstants.GetInt2(16)) = Umult * Ydsec
            Ufem(NumericConstants.GetInt2(17)) = Umult * UltX

            ReDim Pfem(NumericConstants.GetInt2(18) - 1)
            ' The outermost load on each side is PuY1 times an extra constant. The entries inside
            ' it hold plain PuY1 and then PuY2.
            Pfem(NumericConstants.GetInt2(1)) = -L * NumericConstants.GetDouble2(1801) * Pmult * PuY1
            Pfem(NumericConstants.GetInt2(0)) = -L * Pmult * PuY1
            Pfem(NumericConstants.GetInt2(3)) = -L * Pmult * PuY2
            Pfem(NumericConstants.GetInt2(2)) = NumericConstants.GetInt2(1)
            Pfem(NumericConstants.GetInt2(15)) = L * Pmult * PuY2
            Pfem(NumericConstants.GetInt2(16)) = L * Pmult * PuY1
            Pfem(NumericConstants.GetInt2(17)) = L * NumericConstants.GetDouble2(1801) * Pmult * PuY1

        Else 'Or Gravel Layer

            ' The gravel branch adds the ProX and yy points on both sides, so both arrays are
            ' resized to hold the extra entries.
            ReDim Ufem(NumericConstants.GetInt2(22) - 1)
            Ufem(NumericConstants.GetInt2(1)) = -Umult * UltX
            Ufem(NumericConstants.GetInt2(0)) = -Umult * Ydsec
            Ufem(NumericConstants.GetInt2(3)) = -Umult * Du
            Ufem(NumericConstants.GetInt2(2)) = -Umult * ProX
            Ufem(NumericConstants.GetInt2(15)) = -Umult * yy
            Ufem(NumericConstants.GetInt2(16)) = NumericConstants.GetInt2(1)
            Ufem(NumericConstants.GetInt2(17)) = Umult * yy
            Ufem(NumericConstants.GetInt2(18)) = Umult * ProX
            Ufem(NumericConstants.GetInt2(19)) = Umult * Du
            Ufem(NumericConstants.GetInt2(20)) = Umult * Ydsec
            Ufem(NumericConstants.GetInt2(21)) = Umult * UltX

            ReDim Pfem(NumericConstants.GetInt2(22) - 1)
            ' The outermost negative load uses a different scaling constant from the outermost
            ' positive load.
            Pfem(NumericConstants.GetInt2(1)) = NumericConstants.GetDouble2(515) * L * Pmult * PuY1
            Pfem(NumericConstants.GetInt2(0)) = -L * Pmult * PuY1
            Pfem(NumericConstants.GetInt2(3)) = -L * Pmult * PuY2
            Pfem(NumericConstants.GetInt2(2)) = -L * Pmult * Ptx
            Pfem(NumericConstants.GetInt2(15)) = -L * Pmult * Ptz
            Pfem(NumericConstants.GetInt2(16)) = NumericConstants.GetInt2(1)
            Pfem(NumericConstants.GetInt2(17)) = L * Pmult * Ptz
            Pfem(NumericConstants.GetInt2(18)) = L * Pmult * Ptx
            Pfem(NumericConstants.GetInt2(19)) = L * Pmult * PuY2
            Pfem(NumericConstants.GetInt2(20)) = L * Pmult * PuY1
            Pfem(NumericConstants.GetInt2(21)) = NumericConstants.GetDouble2(1801) * L * Pmult * PuY1
        End If

    End Sub
End Class
