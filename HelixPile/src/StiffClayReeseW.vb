''' <summary>
''' Builds a lateral soil-resistance curve for one layer from undrained cohesion, a strain value and
''' a cyclic flag, all set by inputStiffClayW. UltimateResistance and DeflectionAtHalfStrength
''' return the two quantities the curve is built from. The capacity is the smaller of a fixed bound
''' and a bound that grows with depth, and the reference displacement is proportional to the strain
''' and the width D. MaterialRecorder and MaterialRecorderDeepFEM repeat that work, shape it with a
''' depth factor yh and emit displacement–force points: the first as text written to an open file,
''' the second as arrays whose negative half mirrors the positive half. inputStiffClayW must run
''' first, because every other method reads the fields it fills together with inherited depth and
''' stress values.
''' </summary>
Public Class StiffClayReeseW
    Inherits Layer

    ''' <summary>
    ''' Undrained cohesion of the layer; it enters both terms of the capacity minimum in every
    ''' method below.
    ''' </summary>
    Dim UndrainedCu As Single
    ''' <summary>
    ''' Strain parameter; the reference displacement y50 is this value times D times a constant, so
    ''' every curve point scales with it.
    ''' </summary>
    Dim StrainE50 As Single
    Dim J As Single
    ''' <summary>
    ''' Chooses the yh formula and the curve shape in both recorder methods.
    ''' </summary>
    Dim cyclic As Boolean
    ''' <summary>
    ''' Parameters are untyped, so they arrive as Object and are converted on assignment. UnderWater
    ''' is read here but not set, so it must be set on the inherited layer before this call; it
    ''' decides whether the stored unit weight is reduced by the water unit weight.
    ''' </summary>
    Public Overrides Sub inputStiffClayW(gwater, startingDepth, endingDepth, cu, Vstress, specificWeight, e50, cyclic)
        Me.cyclic = cyclic
        WaterUnitWeight = gwater
        stressZ = Vstress
        If UnderWater Then
            ' Below water the unit weight is reduced by the water unit weight, which lowers the
            ' overburden term in the capacity.
            SoilUnitWeight = specificWeight - WaterUnitWeight
        Else
            SoilUnitWeight = specificWeight
        End If
        StartDepth = startingDepth
        EndDepth = endingDepth
        UndrainedCu = cu
        StrainE50 = e50
        ' An e50 at or below the threshold is replaced by a fixed fallback, so later methods never
        ' use the supplied small value when they form y50.
        If e50 <= NumericConstants.GetInt(1) Then
            StrainE50 = NumericConstants.GetFloat(28)
        End If
    End Sub

    Public Overrides Function UltimateResistance(ByVal zz, ByVal D, ByVal theta)
        ' Both depths are measured from SurfaceDepth and then shifted by GeostaticZ. The recorders
        ' use -zztop/D as a depth ratio, so points below the reference have negative zztop and
        ' zitop - zztop is the thickness from the layer top down to zz.
        Dim zztop As Single = zz - SurfaceDepth
        Dim zitop As Single = StartDepth - SurfaceDepth
        zztop += GeostaticZ
        zitop += GeostaticZ
        ' The default multiplier applies when theta equals the constant tested below; any other
        ' theta gives a cubic polynomial in theta, with no clamping in this method.
        Dim zeta = NumericConstants.GetDouble(9)
        If theta <> NumericConstants.GetInt(1) Then
            zeta = (NumericConstants.GetDouble(817) * theta ^ NumericConstants.GetInt(3) + NumericConstants.GetDouble(1741) * theta + NumericConstants.GetDouble(1742))

        End If
        ' Capacity is zeta times the smaller of two bounds. The first is proportional to cu*D
        ' only. The second is a cu*D term plus the vertical stress at zz (unit weight times
        ' thickness below the layer top, plus stressZ at the top) times D, minus a cu*zztop term
        ' that adds resistance because zztop is negative below the reference.
        Return zeta * Math.Min(NumericConstants.GetFloat(13) * UndrainedCu * D, (NumericConstants.GetFloat(2) * UndrainedCu * D + (SoilUnitWeight * (-zztop + zitop) + stressZ) * D) - NumericConstants.GetDouble(1813) * UndrainedCu * zztop)

    End Function
    ''' <summary>
    ''' Returns y50, which depends only on StrainE50 and D; the depth values are computed but do not
    ''' enter the result.
    ''' </summary>
    Public Overrides Function DeflectionAtHalfStrength(ByRef zz, ByVal D)
        Dim zztop As Single = zz - SurfaceDepth
        Dim zitop As Single = StartDepth - SurfaceDepth
        Return StrainE50 * D * +NumericConstants.GetDouble(101)
    End Function


    ''' <summary>
    ''' Writes one material record as text: a decoded header plus materialId, then alternating lines
    ''' of displacement and force. Umult scales every displacement and Pmult every force. The points
    ''' depend on the cyclic flag set by inputStiffClayW.
    ''' </summary>
    Public Overrides Sub MaterialRecorder(materialId As Object, ByRef zz As Object, D As Object, L As Object, a As Object, Optional Pmult As Object = 1, Optional Umult As Object = 1)
        Dim zztop As Single = zz - SurfaceDepth
        Dim zitop As Single = StartDepth - SurfaceDepth
        ' The default zeta here is GetFloat(0), not the default used in UltimateResistance, and
        ' only the polynomial result is clamped between two bounds.
        Dim zeta As Single = NumericConstants.GetFloat(0)
        zztop += GeostaticZ
        zitop += GeostaticZ
        If a <> NumericConstants.GetInt(1) Then
            zeta = (NumericConstants.GetDouble(817) * a ^ NumericConstants.GetInt(3) + NumericConstants.GetDouble(1741) * a + NumericConstants.GetDouble(1742))
            zeta = Math.Max(NumericConstants.GetDouble(17), zeta)
            zeta = Math.Min(NumericConstants.GetDouble(239), zeta)
        End If
        ' Plim combines L with the clamped factor, so P0 is the same minimum capacity as
        ' UltimateResistance scaled by L*zeta instead of zeta alone.
        Dim Plim = L * zeta
        Dim P0 = Plim * Math.Min(NumericConstants.GetFloat(13) * UndrainedCu * D, (NumericConstants.GetFloat(2) * UndrainedCu * D + (SoilUnitWeight * (-zztop + zitop) + stressZ) * D) - NumericConstants.GetDouble(1813) * UndrainedCu * zztop)
        ' Same reference displacement as DeflectionAtHalfStrength.
        Dim y50 = StrainE50 * D * +NumericConstants.GetDouble(101)

        ' yh depends on the depth ratio -zztop/D. Past a threshold it is a constant. Otherwise it
        ' is a cubic (cyclic) or a mixed square-and-cube polynomial (static) in that ratio, and
        ' each case uses its own threshold and coefficients.
        Dim yh As Single
        If cyclic Then
            If -zztop / D > NumericConstants.GetDouble(83) Then
                yh = NumericConstants.GetFloat(39)
            Else
                yh = NumericConstants.GetDouble(1814) * (-zztop / D) ^ NumericConstants.GetInt(3) + NumericConstants.GetDouble(1815) * (-zztop / D) + NumericConstants.GetDouble(1816)
            End If
        Else
            If -zztop / D > NumericConstants.GetInt(15) Then
                yh = NumericConstants.GetFloat(53)
            Else
                yh = NumericConstants.GetDouble(793) * (-zztop / D) ^ NumericConstants.GetInt(2) - NumericConstants.GetDouble(1817) * (-zztop / D) ^ NumericConstants.GetInt(3) + NumericConstants.GetDouble(1818) * (-zztop / D) + NumericConstants.GetDouble(1819)
            End If
        End If
        ' Floor on yh, so neither polynomial can push the curve scale below a minimum, whatever
        ' the depth ratio.
        yh = Math.Max(yh, NumericConstants.GetDouble(618))
        ' Accumulates the record; each point adds a vbCrLf-separated displacement line and force
        ' line, so the text starts with a line break after the header.
        Dim load As String = ""

        Dim Uelem As Single

        If cyclic = True Then
            ' yc sets the cyclic displacement scale. The loop places evenly spaced displacements
            ' i*const*yc and gives each a force of yh*P0 times (const minus |normalised offset
            ' from a reference displacement| raised to a power), which makes a rounded rise.
            Dim yc As Single = NumericConstants.GetDouble(378) * yh * y50
            For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(17)
                Uelem = NumericConstants.GetDouble(16) * i * yc
                load &= vbCrLf & Umult * Uelem & vbCrLf & Pmult * (yh * P0 * (NumericConstants.GetDouble(9) - (Math.Abs((Uelem - NumericConstants.GetDouble(23) * yc) / (NumericConstants.GetDouble(23) * yc))) ^ NumericConstants.GetDouble(101)))
            Next
            ' Two points past the loop extend the curve along straight segments whose slopes are
            ' set by P0/y50.
            Uelem = NumericConstants.GetDouble(239) * yc
            load &= vbCrLf & Umult * Uelem & vbCrLf & Pmult * (NumericConstants.GetDouble(1820) * yh * P0 - NumericConstants.GetDouble(1821) / y50 * P0 * (Uelem - NumericConstants.GetDouble(111) * yc))
            Uelem = NumericConstants.GetFloat(2) * yc
            load &= vbCrLf & Umult * Uelem & vbCrLf & Pmult * (NumericConstants.GetDouble(1820) * yh * P0 - NumericConstants.GetDouble(1822) / y50 * P0 * (yc))
        Else
            ' Static curve: displacements are multiples of yh*y50. The first three points follow a
            ' pure power law of U/y50 scaled by P0.
            Uelem = NumericConstants.GetDouble(5) * yh * y50
            load &= vbCrLf & Umult * Uelem & vbCrLf & Pmult * (NumericConstants.GetDouble(17) * P0 * (Uelem / y50) ^ NumericConstants.GetDouble(17))
            Uelem = NumericConstants.GetDouble(2) * yh * y50
            load &= vbCrLf & Umult * Uelem & vbCrLf & Pmult * (NumericConstants.GetDouble(17) * P0 * (Uelem / y50) ^ NumericConstants.GetDouble(17))
            Uelem = yh * y50
            load &= vbCrLf & Umult * Uelem & vbCrLf & Pmult * (NumericConstants.GetDouble(17) * P0 * (Uelem / y50) ^ NumericConstants.GetDouble(17))
            Uelem = NumericConstants.GetFloat(2) * yh * y50
            ' From here the power law is reduced by a second power term in the excess displacement
            ' (U - yh*y50)/(yh*y50), which bends the curve after yh*y50.
            load &= vbCrLf & Umult * Uelem & vbCrLf & Pmult * (NumericConstants.GetDouble(17) * P0 * (Uelem / y50) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(0) * P0 * ((Uelem - yh * y50) / yh / y50) ^ NumericConstants.GetDouble(50))
            Uelem = NumericConstants.GetFloat(6) * yh * y50
            load &= vbCrLf & Umult * Uelem & vbCrLf & Pmult * (NumericConstants.GetDouble(17) * P0 * (Uelem / y50) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(0) * P0 * ((Uelem - yh * y50) / yh / y50) ^ NumericConstants.GetDouble(50))
            Uelem = NumericConstants.GetFloat(4) * yh * y50
            load &= vbCrLf & Umult * Uelem & vbCrLf & Pmult * (NumericConstants.GetDouble(17) * P0 * (Uelem / y50) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(0) * P0 * ((Uelem - yh * y50) / yh / y50) ^ NumericConstants.GetDouble(50))
            Uelem = NumericConstants.GetFloat(14) * yh * y50
            ' These points use the force reached at the power law's end point (a power of
            ' GetFloat(4)*yh), minus a constant share of P0, minus a linear drop in P0/y50 times
            ' the displacement past that point.
            load &= vbCrLf & Umult * Uelem & vbCrLf & Pmult * (NumericConstants.GetDouble(17) * P0 * (NumericConstants.GetFloat(4) * yh) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(1823) * P0 - NumericConstants.GetDouble(490) / y50 * P0 * (Uelem - NumericConstants.GetFloat(4) * yh * y50))
            Uelem = NumericConstants.GetFloat(18) * yh * y50
            load &= vbCrLf & Umult * Uelem & vbCrLf & Pmult * (NumericConstants.GetDouble(17) * P0 * (NumericConstants.GetFloat(4) * yh) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(1823) * P0 - NumericConstants.GetDouble(490) / y50 * P0 * (Uelem - NumericConstants.GetFloat(4) * yh * y50))
            Uelem = NumericConstants.GetFloat(54) * yh * y50
            load &= vbCrLf & Umult * Uelem & vbCrLf & Pmult * (NumericConstants.GetDouble(17) * P0 * (NumericConstants.GetFloat(4) * yh) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(1823) * P0 - NumericConstants.GetDouble(490) / y50 * P0 * (Uelem - NumericConstants.GetFloat(4) * yh * y50))
            Uelem = NumericConstants.GetFloat(17) * yh * y50
            ' Last static point: the force at the start of the linear drop less a term in P0*yh,
            ' multiplied by a final constant factor.
            load &= vbCrLf & Umult * Uelem & vbCrLf & Pmult * (NumericConstants.GetDouble(17) * P0 * (NumericConstants.GetFloat(4) * yh) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(1823) * P0 - NumericConstants.GetDouble(234) * P0 * yh) * NumericConstants.GetDouble(427)

        End If

        ' FileSystem.PrintLine needs the file number given as its first argument to be open
        ' already; the caller must open it before this method runs.
        FileSystem.PrintLine(NumericConstants.GetInt(0), StringResources.Decode("", 61977) & materialId & vbCrLf & load)
    End Sub

    ''' <summary>
    ''' Repeats MaterialRecorder's computation but fills Ufem and Pfem instead of writing text. Both
    ''' arrays are ReDim'd, so the caller's references are replaced by new arrays whose size depends
    ''' on the cyclic flag.
    ''' </summary>
    Public Overrides Sub MaterialRecorderDeepFEM(ByRef Pfem() As Object, ByRef Ufem() As Object, materialId As Object, ByRef zz As Object, D As Object, L As Object, a As Object, Optional Pmult As Object = 1, Optional Umult As Object = 1)
        Dim zztop As Single = zz - SurfaceDepth
        Dim zitop As Single = StartDepth - SurfaceDepth
        Dim zeta As Single = NumericConstants.GetFloat(0)
        zztop += GeostaticZ
        zitop += GeostaticZ
        If a <> NumericConstants.GetInt(1) Then
            zeta = (NumericConstants.GetDouble(817) * a ^ NumericConstants.GetInt(3) + NumericConstants.GetDouble(1741) * a + NumericConstants.GetDouble(1742))
            zeta = Math.Max(NumericConstants.GetDouble(17), zeta)
            zeta = Math.Min(NumericConstants.GetDouble(239), zeta)
        End If
        Dim Plim = L * zeta
        Dim P0 = Plim * Math.Min(NumericConstants.GetFloat(13) * UndrainedCu * D, (NumericConstants.GetFloat(2) * UndrainedCu * D + (SoilUnitWeight * (-zztop + zitop) + stressZ) * D) - NumericConstants.GetDouble(1813) * UndrainedCu * zztop)
        Dim y50 = StrainE50 * D * NumericConstants.GetDouble(101)

        Dim yh As Single
        If cyclic = True Then
            If -zztop / D > NumericConstants.GetDouble(83) Then
                yh = NumericConstants.GetFloat(39)
            Else
                yh = NumericConstants.GetDouble(1814) * (-zztop / D) ^ NumericConstants.GetInt(3) + NumericConstants.GetDouble(1815) * (-zztop / D) + NumericConstants.GetDouble(1816)
            End If
        Else
            If -zztop / D > NumericConstants.GetInt(15) Then
                yh = NumericConstants.GetFloat(53)
            Else
                yh = NumericConstants.GetDouble(793) * (-zztop / D) ^ NumericConstants.GetInt(2) - NumericConstants.GetDouble(1817) * (-zztop / D) ^ NumericConstants.GetInt(3) + NumericConstants.GetDouble(1818) * (-zztop / D) + NumericConstants.GetDouble(1819)
            End If
        End If
        yh = Math.Max(yh, NumericConstants.GetDouble(618))
        Dim Uelem As Single


        If cyclic = True Then
            ' The cyclic arrays are sized from a constant, and the element at the centre index is
            ' given an initial value before the positive branch is filled from that index upward.
            ReDim Ufem(NumericConstants.GetInt(28) - 1)
            ReDim Pfem(NumericConstants.GetInt(28) - 1)
            Ufem(NumericConstants.GetInt(19)) = NumericConstants.GetInt(1)
            Pfem(NumericConstants.GetInt(19)) = NumericConstants.GetInt(1)


            ' The loop fills the positive branch at centre index plus i, with the same forces as
            ' the text recorder; the two further slots after the loop hold the straight-segment
            ' points.
            Dim yc As Single = NumericConstants.GetDouble(378) * yh * y50
            For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(17)
                Uelem = NumericConstants.GetDouble(16) * i * yc
                Ufem(NumericConstants.GetInt(19) + i) = Umult * NumericConstants.GetDouble(16) * i * yc
                Pfem(NumericConstants.GetInt(19) + i) = Pmult * (yh * P0 * (NumericConstants.GetDouble(9) - (Math.Abs((Uelem - NumericConstants.GetDouble(23) * yc) / (NumericConstants.GetDouble(23) * yc))) ^ NumericConstants.GetDouble(101)))
            Next
            Uelem = NumericConstants.GetDouble(239) * yc
            Ufem(NumericConstants.GetInt(26)) = Umult * NumericConstants.GetDouble(239) * yc
            Pfem(NumericConstants.GetInt(26)) = Pmult * (NumericConstants.GetDouble(1820) * yh * P0 - NumericConstants.GetDouble(1821) / y50 * P0 * (Uelem - NumericConstants.GetDouble(111) * yc))
            Uelem = NumericConstants.GetFloat(2) * yc
            Ufem(NumericConstants.GetInt(27)) = Umult * NumericConstants.GetInt(3) * yc
            Pfem(NumericConstants.GetInt(27)) = Pmult * (NumericConstants.GetDouble(1820) * yh * P0 - NumericConstants.GetDouble(1822) / y50 * P0 * (yc))
            ' Builds the negative branch: each lower slot i gets the negated value from slot
            ' (constant - i), so the curve is odd about its centre slot.
            For i = NumericConstants.GetInt(1) To NumericConstants.GetInt(18)
                Ufem(i) = -Ufem(NumericConstants.GetInt(27) - i)
                Pfem(i) = -Pfem(NumericConstants.GetInt(27) - i)

            Next

        Else
            ' The static arrays use a larger constant size, and the element at the centre index is
            ' given an initial value before the points are stored at fixed indices.
            ReDim Ufem(NumericConstants.GetInt(67) - 1)
            ReDim Pfem(NumericConstants.GetInt(67) - 1)
            Ufem(NumericConstants.GetInt(21)) = NumericConstants.GetInt(1)
            Pfem(NumericConstants.GetInt(21)) = NumericConstants.GetInt(1)

            ' The static points are the same as in MaterialRecorder and are stored at explicit
            ' indices; the last ones go to indices taken from separate constants rather than
            ' following on in order.
            Uelem = NumericConstants.GetDouble(5) * yh * y50
            Ufem(NumericConstants.GetInt(22)) = Umult * Uelem
            Pfem(NumericConstants.GetInt(22)) = Pmult * (NumericConstants.GetDouble(17) * P0 * (Uelem / y50) ^ NumericConstants.GetDouble(17))
            Uelem = NumericConstants.GetDouble(2) * yh * y50
            Ufem(NumericConstants.GetInt(23)) = Umult * Uelem
            Pfem(NumericConstants.GetInt(23)) = Pmult * (NumericConstants.GetDouble(17) * P0 * (Uelem / y50) ^ NumericConstants.GetDouble(17))
            Uelem = yh * y50
            Ufem(NumericConstants.GetInt(24)) = Umult * Uelem
            Pfem(NumericConstants.GetInt(24)) = Pmult * (NumericConstants.GetDouble(17) * P0 * (Uelem / y50) ^ NumericConstants.GetDouble(17))
            Uelem = NumericConstants.GetFloat(2) * yh * y50
            Ufem(NumericConstants.GetInt(25)) = Umult * Uelem
            Pfem(NumericConstants.GetInt(25)) = Pmult * (NumericConstants.GetDouble(17) * P0 * (Uelem / y50) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(0) * P0 * ((Uelem - yh * y50) / yh / y50) ^ NumericConstants.GetDouble(50))
            Uelem = NumericConstants.GetFloat(6) * yh * y50
            Ufem(NumericConstants.GetInt(26)) = Umult * Uelem
            Pfem(NumericConstants.GetInt(26)) = Pmult * (NumericConstants.GetDouble(17) * P0 * (Uelem / y50) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(0) * P0 * ((Uelem - yh * y50) / yh / y50) ^ NumericConstants.GetDouble(50))
            Uelem = NumericConstants.GetFloat(4) * yh * y50
            Ufem(NumericConstants.GetInt(27)) = Umult * Uelem
            Pfem(NumericConstants.GetInt(27)) = Pmult * (NumericConstants.GetDouble(17) * P0 * (Uelem / y50) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(0) * P0 * ((Uelem - yh * y50) / yh / y50) ^ NumericConstants.GetDouble(50))
            Uelem = NumericConstants.GetFloat(14) * yh * y50
            Ufem(NumericConstants.GetInt(28)) = Umult * Uelem
            Pfem(NumericConstants.GetInt(28)) = Pmult * (NumericConstants.GetDouble(17) * P0 * (NumericConstants.GetFloat(4) * yh) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(1823) * P0 - NumericConstants.GetDouble(490) / y50 * P0 * (Uelem - NumericConstants.GetFloat(4) * yh * y50))
            Uelem = NumericConstants.GetFloat(18) * yh * y50
            Ufem(NumericConstants.GetInt(14)) = Umult * Uelem
            Pfem(NumericConstants.GetInt(14)) = Pmult * (NumericConstants.GetDouble(17) * P0 * (NumericConstants.GetFloat(4) * yh) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(1823) * P0 - NumericConstants.GetDouble(490) / y50 * P0 * (Uelem - NumericConstants.GetFloat(4) * yh * y50))
            Uelem = NumericConstants.GetFloat(54) * yh * y50
            Ufem(NumericConstants.GetInt(66)) = Umult * Uelem
            Pfem(NumericConstants.GetInt(66)) = Pmult * (NumericConstants.GetDouble(17) * P0 * (NumericConstants.GetFloat(4) * yh) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(1823) * P0 - NumericConstants.GetDouble(490) / y50 * P0 * (Uelem - NumericConstants.GetFloat(4) * yh * y50))
            Uelem = NumericConstants.GetFloat(17) * yh * y50
            Ufem(NumericConstants.GetInt(42)) = Umult * Uelem
            Pfem(NumericConstants.GetInt(42)) = Pmult * (NumericConstants.GetDouble(17) * P0 * (NumericConstants.GetFloat(4) * yh) ^ NumericConstants.GetDouble(17) - NumericConstants.GetDouble(1823) * P0 - NumericConstants.GetDouble(490) / y50 * P0 * (Uelem - NumericConstants.GetFloat(4) * yh * y50))
            ' Mirrors slots into the lower part as negated copies of slot (constant - i), the same
            ' odd-symmetry construction as the cyclic branch, over a different index range.
            For i = NumericConstants.GetInt(1) To NumericConstants.GetInt(20)
                Ufem(i) = -Ufem(NumericConstants.GetInt(42) - i)
                Pfem(i) = -Pfem(NumericConstants.GetInt(42) - i)

            Next
        End If

    End Sub

End Class
