' Computes lateral soil resistance for one sand layer of a pile model and turns it into
' force–displacement data for recording or finite-element input. inputSandAPI must run first: it
' stores the friction angle, cyclic flag, water and soil unit weights, and the angle-based
' coefficients (beta, Kqtanphi, CoK1, CoK2, K0s) that every other method reads. Each other method
' turns a global depth zz into a layer-relative depth using the inherited SurfaceDepth, StartDepth
' and GeostaticZ. It builds an overburden stress from stressZ plus unit weight times depth into
' the layer, and picks between two candidate capacities through a Math method called by name.
' UltimateResistance returns that capacity, DeflectionAtHalfStrength returns a matching
' deflection, MaterialRecorder prints one scaled force/deflection record, and
' MaterialRecorderDeepFEM fills two parallel arrays of scaled points.
Imports Microsoft.VisualBasic.CompilerServices

Public Class SandAPI
    Inherits Layer

    ''' <summary>
    ''' phi keeps the friction angle as passed in; Kqtanphi divides every deflection (Yk) computed
    ''' below, so a zero value would make those results infinite.
    ''' </summary>
    Private phi, Kqtanphi As Single
    'Friction angle parameters'
    Dim CoK1, CoK2 As Single
    ''' <summary>
    ''' K0s is an exponential function of the angle that scales the second candidate capacity; beta
    ''' is linear in the angle and sets how strongly the load angle a reduces AS_API.
    ''' </summary>
    Private K0s, beta As Single
    ''' <summary>
    ''' Chooses between the cyclic factor (a fixed constant) and the static factor (which grows with
    ''' depth over diameter) in all methods except DeflectionAtHalfStrength, which always uses the
    ''' static factor.
    ''' </summary>
    Dim CyclicPileAnalysis As Boolean
    Sub New()
    End Sub
    ''' <summary>
    ''' Must be called before any other member, and after UnderWater is set on the base layer,
    ''' because UnderWater decides both the unit weight and which Kqtanphi polynomial is used; all
    ''' arguments are late-bound Objects converted on assignment.
    ''' </summary>
    Public Overrides Sub inputSandAPI(gwater As Object, startingDepth As Object, endingDepth As Object, angle As Object, Vstress As Object, specificWeight As Object, cyclic As Object, Optional Ksub As Object = 0)

        ' The cyclic flag is stored once here and later picks the branch in UltimateResistance,
        ' MaterialRecorder and MaterialRecorderDeepFEM.
        CyclicPileAnalysis = cyclic
        WaterUnitWeight = gwater
        stressZ = Vstress
        ' Below water the water unit weight is subtracted from the given specific weight, so the
        ' overburden built later uses the submerged weight.
        If UnderWater Then
            SoilUnitWeight = specificWeight - WaterUnitWeight
        Else
            SoilUnitWeight = specificWeight
        End If
        StartDepth = startingDepth
        EndDepth = endingDepth
        phi = angle
        ' beta is derived only from the angle and is used later with the load angle a to scale
        ' AS_API.
        beta = NumericConstants.GetInt(15) * angle - NumericConstants.GetInt(45)
        ' A Ksub below the threshold (including the default of 0) means none was supplied, so
        ' Kqtanphi comes from a polynomial in the angle; otherwise the caller's value is used
        ' unchanged.
        If Ksub < NumericConstants.GetInt(1) Then

            If UnderWater Then
                ' Submerged correlation: a sum of angle powers with fixed coefficients, replaced
                ' just below by a fixed value for angles under the cutoff.
                Kqtanphi = NumericConstants.GetDouble(1746) * angle ^ NumericConstants.GetInt(15) + NumericConstants.GetDouble(1747) * angle ^ NumericConstants.GetInt(2) - NumericConstants.GetDouble(1748) * angle ^ NumericConstants.GetInt(3) + NumericConstants.GetDouble(1749) * angle - NumericConstants.GetDouble(1750)
                ' The low-angle cutoff overrides the polynomial, so the polynomial only applies
                ' from the cutoff angle upward.
                If angle < NumericConstants.GetInt(75) Then Kqtanphi = NumericConstants.GetFloat(41)
            Else
                ' Same form as the submerged case but with its own coefficient set and its own
                ' low-angle fallback value.
                Kqtanphi = NumericConstants.GetDouble(1751) * angle ^ NumericConstants.GetInt(15) + NumericConstants.GetDouble(1752) * angle ^ NumericConstants.GetInt(2) - NumericConstants.GetDouble(1753) * angle ^ NumericConstants.GetInt(3) + NumericConstants.GetDouble(1754) * angle - NumericConstants.GetDouble(1755)
                If angle < NumericConstants.GetInt(75) Then Kqtanphi = NumericConstants.GetFloat(42)
            End If
        Else
            Kqtanphi = Ksub
        End If

        ' CoK1 and CoK2 depend only on the angle and are fixed for the life of the layer object.
        CoK1 = NumericConstants.GetDouble(1756) * angle ^ NumericConstants.GetInt(3) - NumericConstants.GetDouble(474) * angle + NumericConstants.GetDouble(1757)
        CoK2 = NumericConstants.GetDouble(1758) * angle ^ NumericConstants.GetInt(3) - NumericConstants.GetDouble(1759) * angle + NumericConstants.GetDouble(1760)

        ' K0s grows or shrinks exponentially with the angle depending on the sign of the exponent
        ' constant.
        K0s = NumericConstants.GetDouble(1761) * Math.Exp(NumericConstants.GetDouble(1762) * angle)
    End Sub
    ''' <summary>
    ''' Returns the capacity at depth zz for pile diameter D and load angle a: AS_API times either
    ''' the cyclic or the static factor, times the result of the late-bound Math call on the two
    ''' candidate capacities.
    ''' </summary>
    Public Overrides Function UltimateResistance(zz, D, a)
        ' Depths are differences from SurfaceDepth and then shifted by GeostaticZ. Example:
        ' SurfaceDepth 0, GeostaticZ 0, StartDepth -2, zz -5 give cz -5 and ci -2, so -(cz - ci) =
        ' 3 and the stress is stressZ + 3 * SoilUnitWeight.
        Dim cz As Single = zz - SurfaceDepth
        Dim ci As Single = StartDepth - SurfaceDepth

        cz = cz + GeostaticZ
        ci = ci + GeostaticZ

        ' K0 starts as the load angle a; when a equals the skip value AS_API keeps its initial
        ' constant and only the clamp below applies.
        Dim K0 As Double = a
        Dim AS_API As Double = NumericConstants.GetDouble(9)
        If K0 <> NumericConstants.GetDouble(8) Then
            Dim BS_API, deltaf As Single
            Dim phiRef As Single = NumericConstants.GetFloat(20)
            ' Shifts and rescales the load angle into the angle passed to Math.Sin, which takes
            ' radians; deltaf converts the friction angle the same way.
            K0 = (K0 + NumericConstants.GetDouble(198)) * NumericConstants.GetDouble(11) * NumericConstants.GetDouble(10) / NumericConstants.GetDouble(719)
            deltaf = phi * NumericConstants.GetFloat(2) * NumericConstants.GetDouble(10) / NumericConstants.GetDouble(719)

            ' Wedge-type expression evaluated at the shifted load angle; the identical expression
            ' is evaluated again at a fixed K0 so that only their ratio matters.
            Dim AS_Side As Single = Math.Sin(K0 - deltaf) ^ NumericConstants.GetDouble(11) / (Math.Sin(K0) ^ NumericConstants.GetDouble(11) * Math.Sin(K0 + phiRef)) * NumericConstants.GetDouble(9) / (NumericConstants.GetDouble(9) - Math.Sqrt(Math.Sin(deltaf + phiRef) * Math.Sin(deltaf) / (Math.Sin(K0 + phiRef) * Math.Sin(K0)))) ^ NumericConstants.GetDouble(11)

            ' K0 is reused as the fixed reference angle, so the load-angle value computed above is
            ' not kept after this line.
            K0 = NumericConstants.GetDouble(12)
            BS_API = Math.Sin(K0 - deltaf) ^ NumericConstants.GetDouble(11) / (Math.Sin(K0) ^ NumericConstants.GetDouble(11) * Math.Sin(K0 + phiRef)) * NumericConstants.GetDouble(9) / (NumericConstants.GetDouble(9) - Math.Sqrt(Math.Sin(deltaf + phiRef) * Math.Sin(deltaf) / (Math.Sin(K0 + phiRef) * Math.Sin(K0)))) ^ NumericConstants.GetDouble(11)

            ' The ratio of the two wedge values is reduced by a term linear in beta times the sine
            ' of the rescaled load angle, so steeper friction angles weaken AS_API more for the
            ' same a.
            AS_API = AS_Side / BS_API * (NumericConstants.GetDouble(9) - (NumericConstants.GetDouble(687) * beta + NumericConstants.GetDouble(1763)) * Math.Sin(a * NumericConstants.GetInt(3) * NumericConstants.GetDouble(10) / NumericConstants.GetInt(2109)))
        End If

        ' Clamps AS_API between a lower and an upper bound, so extreme load angles or NaN-free
        ' overflow in the wedge terms cannot scale the capacity outside that range.
        AS_API = Math.Min(NumericConstants.GetDouble(11), Math.Max(NumericConstants.GetDouble(17), AS_API))

        ' Cyclic uses a constant factor; the static branch uses the larger of that constant and a
        ' term that grows linearly with depth over D.
        If CyclicPileAnalysis Then
            Dim fsi As Object = AS_API * NumericConstants.GetDouble(247)
            Dim args(NumericConstants.GetInt(3) - 1) As Object
            ' Both candidates share the overburden stress at depth; the first also scales with
            ' depth and D through CoK1 and CoK2, and the second scales only with D through K0s.
            args(NumericConstants.GetInt(1)) = (CoK1 * -cz + CoK2 * D) * (stressZ + SoilUnitWeight * -(cz - ci))
            args(NumericConstants.GetInt(0)) = K0s * D * (stressZ + SoilUnitWeight * -(cz - ci))
            ' The Math method is chosen by name at run time and applied to both candidates, and
            ' its result is multiplied by fsi to give the capacity.
            UltimateResistance = fsi * NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode("", 58116), args, Nothing, Nothing, Nothing)
        Else 'Static condition
            ' The depth ratio -cz / D makes fsi increase with depth once it exceeds the constant
            ' floor; a zero D would make this ratio infinite.
            Dim fsi As Object = AS_API * Math.Max(NumericConstants.GetDouble(247), CDbl(NumericConstants.GetInt(2) - NumericConstants.GetDouble(155) * -cz / D))
            Dim args(NumericConstants.GetInt(3) - 1) As Object
            args(NumericConstants.GetInt(1)) = (CoK1 * -cz + CoK2 * D) * (stressZ + SoilUnitWeight * -(cz - ci))
            args(NumericConstants.GetInt(0)) = K0s * D * (stressZ + SoilUnitWeight * -(cz - ci))
            UltimateResistance = fsi * NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode("", 58116), args, Nothing, Nothing, Nothing)
        End If
        Return UltimateResistance
    End Function
    ''' <summary>
    ''' Returns a deflection from the static capacity at zz divided by Kqtanphi and by depth; unlike
    ''' the other methods it does not add GeostaticZ and does not apply AS_API.
    ''' </summary>
    Public Overrides Function DeflectionAtHalfStrength(ByRef zz, D)
        Dim cz As Single = zz - SurfaceDepth
        Dim ci As Single = StartDepth - SurfaceDepth

        ' Always uses the static depth factor, regardless of CyclicPileAnalysis.
        Dim fsi As Object = Math.Max(NumericConstants.GetDouble(247), CDbl(NumericConstants.GetInt(2) - NumericConstants.GetDouble(155) * -cz / D))
        Dim args(NumericConstants.GetInt(3) - 1) As Object
        args(NumericConstants.GetInt(1)) = (CoK1 * -cz + CoK2 * D) * (stressZ + SoilUnitWeight * -(cz - ci))
        args(NumericConstants.GetInt(0)) = K0s * D * (stressZ + SoilUnitWeight * -(cz - ci))
        Dim ptu As Single = fsi * NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode("", 61054), args, Nothing, Nothing, Nothing)
        ' Deflection scales with capacity and inversely with Kqtanphi and with depth, so at -cz
        ' equal to zero this divides by zero.
        Return NumericConstants.GetDouble(1764) * ptu / Kqtanphi / -cz
    End Function
    ''' <summary>
    ''' Writes one text record for material materialId: force L * Pmult * ptu and deflection Umult *
    ''' Yk, both built with the same depth, AS_API and capacity steps as UltimateResistance.
    ''' </summary>
    Public Overrides Sub MaterialRecorder(materialId As Object, ByRef zz As Object, D As Object, L As Object, a As Object, Optional Pmult As Object = 1, Optional Umult As Object = 1)

        Dim cz As Single = zz - SurfaceDepth
        Dim ci As Single = StartDepth - SurfaceDepth

        Dim K0 As Single = a
        Dim AS_API As Single = NumericConstants.GetFloat(0)

        ' The GeostaticZ shift is applied to both depths, so -(cz - ci) is unchanged by it, but
        ' -cz in the factors and divisions is shifted.
        cz = cz + GeostaticZ
        ci = ci + GeostaticZ

        Dim BS_API, deltaf, phiRef As Single
        ' AS_API is recomputed only when the load angle differs from the skip value; otherwise it
        ' stays at its initial value set above.
        If K0 <> NumericConstants.GetFloat(20) Then
            phiRef = NumericConstants.GetFloat(20)
            K0 = (K0 + NumericConstants.GetFloat(43)) * NumericConstants.GetFloat(2) * NumericConstants.GetDouble(10) / NumericConstants.GetDouble(719)
            deltaf = phi * NumericConstants.GetFloat(2) * NumericConstants.GetDouble(10) / NumericConstants.GetDouble(719)

            Dim AS_Side As Single = Math.Sin(K0 - deltaf) ^ NumericConstants.GetDouble(11) / (Math.Sin(K0) ^ NumericConstants.GetDouble(11) * Math.Sin(K0 + phiRef)) * NumericConstants.GetDouble(9) / (NumericConstants.GetDouble(9) - Math.Sqrt(Math.Sin(deltaf + phiRef) * Math.Sin(deltaf) / (Math.Sin(K0 + phiRef) * Math.Sin(K0)))) ^ NumericConstants.GetDouble(11)

            K0 = NumericConstants.GetFloat(44)
            BS_API = Math.Sin(K0 - deltaf) ^ NumericConstants.GetDouble(11) / (Math.Sin(K0) ^ NumericConstants.GetDouble(11) * Math.Sin(K0 + phiRef)) * NumericConstants.GetDouble(9) / (NumericConstants.GetDouble(9) - Math.Sqrt(Math.Sin(deltaf + phiRef) * Math.Sin(deltaf) / (Math.Sin(K0 + phiRef) * Math.Sin(K0)))) ^ NumericConstants.GetDouble(11)

            ' Same reduction as in UltimateResistance; the clamp below uses the same lower bound
            ' but its own upper bound.
            AS_API = AS_Side / BS_API * (NumericConstants.GetDouble(9) - (NumericConstants.GetDouble(687) * beta + NumericConstants.GetDouble(1763)) * Math.Sin(a * NumericConstants.GetInt(3) * NumericConstants.GetDouble(10) / NumericConstants.GetInt(2109)))
            AS_API = Math.Max(NumericConstants.GetDouble(17), AS_API)
            AS_API = Math.Min(NumericConstants.GetDouble(239), AS_API)
        End If

        ' Moves cz off that exact value by a small fixed step before it is used in -cz / D and as
        ' the divisor in Yk.
        If cz = NumericConstants.GetFloat(20) Then cz = cz - NumericConstants.GetDouble(240)

        Dim ptu As Single
        Dim Yk As Double
        If CyclicPileAnalysis Then
            Dim fsi As Object = AS_API * NumericConstants.GetDouble(247)
            Dim args(NumericConstants.GetInt(3) - 1) As Object
            args(NumericConstants.GetInt(1)) = (CoK1 * -cz + CoK2 * D) * (stressZ + SoilUnitWeight * -(cz - ci))
            args(NumericConstants.GetInt(0)) = K0s * D * (stressZ + SoilUnitWeight * -(cz - ci))
            ptu = fsi * NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode("", 60221), args, Nothing, Nothing, Nothing)

            ' A NaN capacity is replaced by a fixed value so the record still carries a number.
            If Single.IsNaN(ptu) Then ptu = NumericConstants.GetFloat(45)

            ' Divides by AS_API * Kqtanphi, so the deflection does not grow with AS_API the way
            ' the capacity does.
            Yk = NumericConstants.GetDouble(1764) * ptu / (AS_API * Kqtanphi) / -cz

            Dim output(NumericConstants.GetInt(0) - 1) As Object
            ' The record joins fixed text pieces, the material id, the scaled force and the scaled
            ' deflection, and PrintLine writes it to a file number the caller must already have
            ' open.
            output(NumericConstants.GetInt(1)) = StringResources.Decode("", 62603) & materialId & StringResources.Decode("", 58218) & L * Pmult * ptu & StringResources.Decode("", 60326) & Umult * Yk & StringResources.Decode("", 62923)
            PrintLine(NumericConstants.GetInt(0), output)
        Else 'Static condition
            Dim fsi As Object = AS_API * Math.Max(NumericConstants.GetDouble(247), CDbl(NumericConstants.GetInt(2) - NumericConstants.GetDouble(155) * -cz / D))
            Dim args(NumericConstants.GetInt(3) - 1) As Object
            args(NumericConstants.GetInt(1)) = (CoK1 * -cz + CoK2 * D) * (stressZ + SoilUnitWeight * -(cz - ci))
            args(NumericConstants.GetInt(0)) = K0s * D * (stressZ + SoilUnitWeight * -(cz - ci))
            ptu = fsi * NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode("", 60221), args, Nothing, Nothing, Nothing)

            If Single.IsNaN(ptu) Then ptu = NumericConstants.GetFloat(45)

            Yk = NumericConstants.GetDouble(1764) * ptu / (AS_API * Kqtanphi) / -cz

            Dim output(NumericConstants.GetInt(0) - 1) As Object
            output(NumericConstants.GetInt(1)) = StringResources.Decode("", 62603) & materialId & StringResources.Decode("", 58218) & L * Pmult * ptu & StringResources.Decode("", 60326) & Umult * Yk & StringResources.Decode("", 62923)
            PrintLine(NumericConstants.GetInt(0), output)
        End If

    End Sub
    ''' <summary>
    ''' Same capacity and deflection steps as MaterialRecorder, but instead of printing it replaces
    ''' the caller's Ufem and Pfem with new arrays of points scaled from Uk and Pk.
    ''' </summary>
    Public Overrides Sub MaterialRecorderDeepFEM(ByRef Pfem As Object(), ByRef Ufem As Object(), materialId As Object, ByRef zz As Object, D As Object, L As Object, a As Object, Optional Pmult As Object = 1, Optional Umult As Object = 1)

        Dim cz As Single = zz - SurfaceDepth
        Dim ci As Single = StartDepth - SurfaceDepth

        Dim K0 As Single = a
        Dim AS_API As Single = NumericConstants.GetFloat(0)

        cz = cz + GeostaticZ
        ci = ci + GeostaticZ

        Dim BS_API, deltaf, phiRef As Single
        If K0 <> NumericConstants.GetFloat(20) Then
            phiRef = NumericConstants.GetFloat(20)
            K0 = (K0 + NumericConstants.GetFloat(43)) * NumericConstants.GetFloat(2) * NumericConstants.GetDouble(10) / NumericConstants.GetDouble(719)
            deltaf = phi * NumericConstants.GetFloat(2) * NumericConstants.GetDouble(10) / NumericConstants.GetDouble(719)

            Dim AS_Side As Single = Math.Sin(K0 - deltaf) ^ NumericConstants.GetDouble(11) / (Math.Sin(K0) ^ NumericConstants.GetDouble(11) * Math.Sin(K0 + phiRef)) * NumericConstants.GetDouble(9) / (NumericConstants.GetDouble(9) - Math.Sqrt(Math.Sin(deltaf + phiRef) * Math.Sin(deltaf) / (Math.Sin(K0 + phiRef) * Math.Sin(K0)))) ^ NumericConstants.GetDouble(11)

            K0 = NumericConstants.GetFloat(44)
            BS_API = Math.Sin(K0 - deltaf) ^ NumericConstants.GetDouble(11) / (Math.Sin(K0) ^ NumericConstants.GetDouble(11) * Math.Sin(K0 + phiRef)) * NumericConstants.GetDouble(9) / (NumericConstants.GetDouble(9) - Math.Sqrt(Math.Sin(deltaf + phiRef) * Math.Sin(deltaf) / (Math.Sin(K0 + phiRef) * Math.Sin(K0)))) ^ NumericConstants.GetDouble(11)

            AS_API = AS_Side / BS_API * (NumericConstants.GetDouble(9) - (NumericConstants.GetDouble(687) * beta + NumericConstants.GetDouble(1763)) * Math.Sin(a * NumericConstants.GetInt(3) * NumericConstants.GetDouble(10) / NumericConstants.GetInt(2109)))
            AS_API = Math.Max(NumericConstants.GetDouble(17), AS_API)
            AS_API = Math.Min(NumericConstants.GetDouble(239), AS_API)
        End If

        If cz = NumericConstants.GetFloat(20) Then cz = cz - NumericConstants.GetDouble(240)

        Dim ptu As Single
        Dim Yk As Double
        ' Uk and Pk apply the caller's multipliers, Umult to the deflection and L * Pmult to the
        ' force, before each array entry scales them again.
        Dim Uk, Pk As Object

        If CyclicPileAnalysis Then
            Dim fsi As Object = AS_API * NumericConstants.GetDouble(247)
            Dim args(NumericConstants.GetInt(3) - 1) As Object
            args(NumericConstants.GetInt(1)) = (CoK1 * -cz + CoK2 * D) * (stressZ + SoilUnitWeight * -(cz - ci))
            args(NumericConstants.GetInt(0)) = K0s * D * (stressZ + SoilUnitWeight * -(cz - ci))
            ptu = fsi * NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode("", 60781), args, Nothing, Nothing, Nothing)

            ' Here a NaN capacity falls back to a different constant than in MaterialRecorder.
            If Single.IsNaN(ptu) Then ptu = NumericConstants.GetFloat(20)

            Yk = NumericConstants.GetDouble(1764) * ptu / (AS_API * Kqtanphi) / -cz
            Uk = Umult * Yk
            Pk = L * Pmult * ptu

            ' Each Ufem entry is a fixed multiple of Uk, and it pairs with the Pfem entry at the
            ' same index; the entry at GetInt(21) is a constant and is not scaled.
            Dim UfemValues(NumericConstants.GetInt(67) - 1) As Object
            UfemValues(NumericConstants.GetInt(1)) = NumericConstants.GetInt(2622) * Uk
            UfemValues(NumericConstants.GetInt(0)) = NumericConstants.GetInt(2623) * Uk
            UfemValues(NumericConstants.GetInt(3)) = NumericConstants.GetInt(1561) * Uk
            UfemValues(NumericConstants.GetInt(2)) = NumericConstants.GetInt(705) * Uk
            UfemValues(NumericConstants.GetInt(15)) = NumericConstants.GetInt(175) * Uk
            UfemValues(NumericConstants.GetInt(16)) = NumericConstants.GetDouble(1765) * Uk
            UfemValues(NumericConstants.GetInt(17)) = NumericConstants.GetInt(176) * Uk
            UfemValues(NumericConstants.GetInt(18)) = NumericConstants.GetDouble(391) * Uk
            UfemValues(NumericConstants.GetInt(19)) = -Uk
            UfemValues(NumericConstants.GetInt(20)) = -Uk / NumericConstants.GetInt(3)
            UfemValues(NumericConstants.GetInt(21)) = NumericConstants.GetInt(1)
            UfemValues(NumericConstants.GetInt(22)) = Uk / NumericConstants.GetInt(3)
            UfemValues(NumericConstants.GetInt(23)) = Uk
            UfemValues(NumericConstants.GetInt(24)) = NumericConstants.GetDouble(83) * Uk
            UfemValues(NumericConstants.GetInt(25)) = NumericConstants.GetInt(3) * Uk
            UfemValues(NumericConstants.GetInt(26)) = NumericConstants.GetDouble(101) * Uk
            UfemValues(NumericConstants.GetInt(27)) = NumericConstants.GetInt(2) * Uk
            UfemValues(NumericConstants.GetInt(28)) = NumericConstants.GetInt(15) * Uk
            UfemValues(NumericConstants.GetInt(14)) = NumericConstants.GetInt(16) * Uk
            UfemValues(NumericConstants.GetInt(66)) = NumericConstants.GetInt(17) * Uk
            UfemValues(NumericConstants.GetInt(42)) = NumericConstants.GetInt(42) * Uk
            Ufem = UfemValues

            ' Pfem is filled in the same index order as Ufem with its own multiples of Pk, and
            ' again the GetInt(21) entry is a constant rather than a multiple of Pk.
            Dim PfemValues(NumericConstants.GetInt(67) - 1) As Object
            PfemValues(NumericConstants.GetInt(1)) = -1 * Pk
            PfemValues(NumericConstants.GetInt(0)) = NumericConstants.GetDouble(1766) * Pk
            PfemValues(NumericConstants.GetInt(3)) = NumericConstants.GetDouble(1767) * Pk
            PfemValues(NumericConstants.GetInt(2)) = NumericConstants.GetDouble(1768) * Pk
            PfemValues(NumericConstants.GetInt(15)) = NumericConstants.GetDouble(1769) * Pk
            PfemValues(NumericConstants.GetInt(16)) = NumericConstants.GetDouble(1770) * Pk
            PfemValues(NumericConstants.GetInt(17)) = NumericConstants.GetDouble(1771) * Pk
            PfemValues(NumericConstants.GetInt(18)) = NumericConstants.GetDouble(1772) * Pk
            PfemValues(NumericConstants.GetInt(19)) = NumericConstants.GetDouble(1773) * Pk
            PfemValues(NumericConstants.GetInt(20)) = NumericConstants.GetDouble(1774) * Pk
            PfemValues(NumericConstants.GetInt(21)) = NumericConstants.GetInt(1)
            PfemValues(NumericConstants.GetInt(22)) = NumericConstants.GetDouble(1775) * Pk
            PfemValues(NumericConstants.GetInt(23)) = NumericConstants.GetDouble(1776) * Pk
            PfemValues(NumericConstants.GetInt(24)) = NumericConstants.GetDouble(1777) * Pk
            PfemValues(NumericConstants.GetInt(25)) = NumericConstants.GetDouble(1778) * Pk
            PfemValues(NumericConstants.GetInt(26)) = NumericConstants.GetDouble(1779) * Pk
            PfemValues(NumericConstants.GetInt(27)) = NumericConstants.GetDouble(1780) * Pk
            PfemValues(NumericConstants.GetInt(28)) = NumericConstants.GetDouble(1781) * Pk
            PfemValues(NumericConstants.GetInt(14)) = NumericConstants.GetDouble(1782) * Pk
            PfemValues(NumericConstants.GetInt(66)) = NumericConstants.GetDouble(1783) * Pk
            PfemValues(NumericConstants.GetInt(42)) = NumericConstants.GetInt(0) * Pk
            Pfem = PfemValues
        Else

            'Static condition
            Dim fsi As Object = AS_API * Math.Max(NumericConstants.GetDouble(247), CDbl(NumericConstants.GetInt(2) - NumericConstants.GetDouble(155) * -cz / D))
            ' From here the static branch repeats the cyclic steps exactly; only fsi differs
            ' between the two branches.
            Dim args(NumericConstants.GetInt(3) - 1) As Object
            args(NumericConstants.GetInt(1)) = (CoK1 * -cz + CoK2 * D) * (stressZ + SoilUnitWeight * -(cz - ci))
            args(NumericConstants.GetInt(0)) = K0s * D * (stressZ + SoilUnitWeight * -(cz - ci))
            ptu = fsi * NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode("", 60781), args, Nothing, Nothing, Nothing)

            If Single.IsNaN(ptu) Then ptu = NumericConstants.GetFloat(20)

            Yk = NumericConstants.GetDouble(1764) * ptu / (AS_API * Kqtanphi) / -cz
            Uk = Umult * Yk
            Pk = L * Pmult * ptu

            Dim UfemValues(NumericConstants.GetInt(67) - 1) As Object
            UfemValues(NumericConstants.GetInt(1)) = NumericConstants.GetInt(2622) * Uk
            UfemValues(NumericConstants.GetInt(0)) = NumericConstants.GetInt(2623) * Uk
            UfemValues(NumericConstants.GetInt(3)) = NumericConstants.GetInt(1561) * Uk
            UfemValues(NumericConstants.GetInt(2)) = NumericConstants.GetInt(705) * Uk
            UfemValues(NumericConstants.GetInt(15)) = NumericConstants.GetInt(175) * Uk
            UfemValues(NumericConstants.GetInt(16)) = NumericConstants.GetDouble(1765) * Uk
            UfemValues(NumericConstants.GetInt(17)) = NumericConstants.GetInt(176) * Uk
            UfemValues(NumericConstants.GetInt(18)) = NumericConstants.GetDouble(391) * Uk
            UfemValues(NumericConstants.GetInt(19)) = -Uk
            UfemValues(NumericConstants.GetInt(20)) = -Uk / NumericConstants.GetInt(3)
            UfemValues(NumericConstants.GetInt(21)) = NumericConstants.GetInt(1)
            UfemValues(NumericConstants.GetInt(22)) = Uk / NumericConstants.GetInt(3)
            UfemValues(NumericConstants.GetInt(23)) = Uk
            UfemValues(NumericConstants.GetInt(24)) = NumericConstants.GetDouble(83) * Uk
            UfemValues(NumericConstants.GetInt(25)) = NumericConstants.GetInt(3) * Uk
            UfemValues(NumericConstants.GetInt(26)) = NumericConstants.GetDouble(101) * Uk
            UfemValues(NumericConstants.GetInt(27)) = NumericConstants.GetInt(2) * Uk
            UfemValues(NumericConstants.GetInt(28)) = NumericConstants.GetInt(15) * Uk
            UfemValues(NumericConstants.GetInt(14)) = NumericConstants.GetInt(16) * Uk
            UfemValues(NumericConstants.GetInt(66)) = NumericConstants.GetInt(17) * Uk
            UfemValues(NumericConstants.GetInt(42)) = NumericConstants.GetInt(42) * Uk
            Ufem = UfemValues

            Dim PfemValues(NumericConstants.GetInt(67) - 1) As Object
            PfemValues(NumericConstants.GetInt(1)) = -1 * Pk
            PfemValues(NumericConstants.GetInt(0)) = NumericConstants.GetDouble(1766) * Pk
            PfemValues(NumericConstants.GetInt(3)) = NumericConstants.GetDouble(1767) * Pk
            PfemValues(NumericConstants.GetInt(2)) = NumericConstants.GetDouble(1768) * Pk
            PfemValues(NumericConstants.GetInt(15)) = NumericConstants.GetDouble(1769) * Pk
            PfemValues(NumericConstants.GetInt(16)) = NumericConstants.GetDouble(1770) * Pk
            PfemValues(NumericConstants.GetInt(17)) = NumericConstants.GetDouble(1771) * Pk
            PfemValues(NumericConstants.GetInt(18)) = NumericConstants.GetDouble(1772) * Pk
            PfemValues(NumericConstants.GetInt(19)) = NumericConstants.GetDouble(1773) * Pk
            PfemValues(NumericConstants.GetInt(20)) = NumericConstants.GetDouble(1774) * Pk
            PfemValues(NumericConstants.GetInt(21)) = NumericConstants.GetInt(1)
            PfemValues(NumericConstants.GetInt(22)) = NumericConstants.GetDouble(1775) * Pk
            PfemValues(NumericConstants.GetInt(23)) = NumericConstants.GetDouble(1776) * Pk
            PfemValues(NumericConstants.GetInt(24)) = NumericConstants.GetDouble(1777) * Pk
            PfemValues(NumericConstants.GetInt(25)) = NumericConstants.GetDouble(1778) * Pk
            PfemValues(NumericConstants.GetInt(26)) = NumericConstants.GetDouble(1779) * Pk
            PfemValues(NumericConstants.GetInt(27)) = NumericConstants.GetDouble(1780) * Pk
            PfemValues(NumericConstants.GetInt(28)) = NumericConstants.GetDouble(1781) * Pk
            PfemValues(NumericConstants.GetInt(14)) = NumericConstants.GetDouble(1782) * Pk
            PfemValues(NumericConstants.GetInt(66)) = NumericConstants.GetDouble(1783) * Pk
            PfemValues(NumericConstants.GetInt(42)) = NumericConstants.GetInt(0) * Pk
            Pfem = PfemValues

        End If

    End Sub
End Class
