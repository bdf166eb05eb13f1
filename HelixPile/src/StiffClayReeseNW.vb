' Builds lateral soil resistance curves for a stiff clay layer from stored strength and strain
' parameters, as the Layer base type requires. inputStiffClayNW must run first: it fills the
' shared fields (undrained strength, e50 strain, J, unit weight, vertical stress, cyclic flag and
' cycle count) that every other method reads. The two recorders work out the same ultimate
' pressure Pu and reference displacement Unorm. They then build a displacement–force backbone that
' MaterialRecorder prints as one text line and MaterialRecorderDeepFEM stores in symmetric arrays.
Imports System.Math

Public Class StiffClayReeseNW

    Inherits Layer

    Dim UndrainedStrength As Single    'Undrained strength

    Dim E50Strain As Single          'Characteristic strain e50
    Dim J As Single           'Empirical coefficient J
    ''' <summary>
    ''' CycleCount is passed to Log, so it must be positive; the default N = 1 gives Log(1) = 0,
    ''' which removes the cycle shift from every displacement.
    ''' </summary>
    Dim CyclicFlag As Single, CycleCount As Single

    Sub New()

    End Sub

    ''' <summary>
    ''' Parameters are untyped and late bound; the J parameter hides the field of the same name, so
    ''' the field is reached through Me.J below.
    ''' </summary>
    Overrides Sub inputStiffClayNW(gwater, startingDepth, endingDepth, cu, Vstress, specificWeight, J, e50, cyclic, Optional N = 1)
        CycleCount = N
        CyclicFlag = cyclic
        '....Geometry and Geology
        WaterUnitWeight = gwater         'Unit weight of water
        stressZ = Vstress    'Vertical Stress (psf)
        ' UnderWater is only read here, so it must already hold its value before this call; for
        ' example 125 - 62.4 gives a buoyant weight of 62.6.
        If UnderWater Then
            SoilUnitWeight = specificWeight - WaterUnitWeight 'Buoyant unit weight of soil (pcf)
        Else
            SoilUnitWeight = specificWeight
        End If
        StartDepth = startingDepth   'Layer start (ft)
        EndDepth = endingDepth    'Layer end (ft)
        UndrainedStrength = cu     'Undrained strength

        '....characteristic strain
        E50Strain = e50
        ' A zero or negative e50 is replaced by a stored default, so later displacements never
        ' scale by a nonpositive strain.
        If e50 <= 0 Then
            E50Strain = NumericConstants.GetFloat(28)
        End If
        Me.J = J           'Empirical coefficient J

    End Sub

    ''' <summary>
    ''' Measures depth from SurfaceDepth, shifted by GeostaticZ, and returns the larger of a
    ''' constant times cu*D and a depth-dependent term; with gamma 60, cu 1000, z -4, J 0.5 and D 2,
    ''' the weight term adds 0.24 and the J term, subtracted as -1, adds 1.
    ''' </summary>
    Public Overrides Function UltimateResistance(zz, D, theta)
        '======== Calculation of ultimate soil pressure ==========
        Dim z As Single = zz - SurfaceDepth
        Dim zlayStart As Single = StartDepth
        Dim zlayEnd As Single = SurfaceDepth
        Dim Pult As Double
        z += GeostaticZ

        '----- Ultimate soil pressure -----
        If theta <> 0 Then
            Pult = (NumericConstants.GetDouble(817) * theta ^ 2 + NumericConstants.GetDouble(1741) * theta + NumericConstants.GetDouble(1742))
        End If
        UltimateResistance = Max(NumericConstants.GetFloat(12) * UndrainedStrength * D, UndrainedStrength * D * (NumericConstants.GetFloat(1) + (SoilUnitWeight * (-z) / UndrainedStrength) - (z * J / D)))

    End Function

    Public Overrides Function DeflectionAtHalfStrength(ByRef zz, D)
        '======== Calculates the strain at 50% of the ultimate soil pressure ==========
        Dim z As Single = zz - SurfaceDepth
        Dim zlayStart As Single = StartDepth
        Dim zlayEnd As Single = SurfaceDepth

        ' Reference displacement is strain times diameter times a constant; the recorders compute
        ' Unorm with this same formula.
        DeflectionAtHalfStrength = E50Strain * D * NumericConstants.GetDouble(101)
    End Function

    ''' <summary>
    ''' Writes through PrintLine to file number 1, which must already be open, and leaves the text
    ''' layout to the branch on CyclicFlag.
    ''' </summary>
    Public Overrides Sub MaterialRecorder(materialId, ByRef zz, D, L, a, Optional Pmult = 1, Optional Umult = 1)
        '======== Saves material data for non linear dynamic analyses ==========
        Dim z As Single = zz - SurfaceDepth
        Dim zlayStart As Single = StartDepth - SurfaceDepth
        Dim Pult As Single = NumericConstants.GetFloat(0)
        z += GeostaticZ
        zlayStart += GeostaticZ

        '----- Ultimate soil pressure -----
        If a <> 0 Then

            Pult = (NumericConstants.GetDouble(817) * a ^ 2 + NumericConstants.GetDouble(1741) * a + NumericConstants.GetDouble(1742))
            Pult = Max(NumericConstants.GetDouble(17), Pult)
            Pult = Min(NumericConstants.GetDouble(239), Pult)
        End If
        Dim Pexp = L * Pult
        ' Unlike UltimateResistance, the weight term is measured from the layer start and
        ' stressZ/cu is added, then the result is scaled by L times Pult and the Max picks the
        ' governing expression.
        Dim Pu = Pexp * Max(NumericConstants.GetFloat(12) * UndrainedStrength * D, (UndrainedStrength * D) * (NumericConstants.GetFloat(1) + (SoilUnitWeight * (-z + zlayStart) / UndrainedStrength) + stressZ / UndrainedStrength - (z * J / D)))
        Dim Unorm = E50Strain * D * NumericConstants.GetDouble(101)

        '....record values in input file
        Dim txt As String = "" 'initialized indexed property list
        '....displacement-controlled property list
        If CyclicFlag <> NumericConstants.GetFloat(20) Then
            Dim pt As Single
            For i = 1 To NumericConstants.GetInt(19)
                pt = NumericConstants.GetDouble(1812) * (NumericConstants.GetDouble(17) * (i * 2 * Unorm / Unorm) ^ NumericConstants.GetDouble(1)) ^ NumericConstants.GetInt(15)
                txt = txt & "     " & Umult * (i * 2 * Unorm + Unorm * pt * Log(CycleCount)) & "     " & Pmult * (NumericConstants.GetDouble(17) * Pu * (i * 2 * Unorm / Unorm) ^ NumericConstants.GetDouble(1))
            Next i
            ' The closing point places the full Pu at a fixed multiple of Unorm, again shifted by
            ' the cycle term.
            pt = NumericConstants.GetFloat(52)
            txt = txt & "     " & Umult * (NumericConstants.GetInt(14) * Unorm + Unorm * pt * Log(CycleCount)) & "     " & Pmult * Pu
        Else
            ' This branch has no cycle shift: a first run uses finer steps of a constant times
            ' Unorm, then a second run continues at j*2*Unorm before the final Pu point.
            For i = 1 To NumericConstants.GetInt(256)
                txt = txt & "     " & Umult * (i * NumericConstants.GetDouble(82) * Unorm) & "     " & Pmult * (NumericConstants.GetDouble(17) * Pu * (i * NumericConstants.GetDouble(82) * Unorm / Unorm) ^ NumericConstants.GetDouble(1))
            Next i
            For j = NumericConstants.GetInt(15) To NumericConstants.GetInt(19)
                txt = txt & "     " & Umult * (j * 2 * Unorm) & "     " & Pmult * (NumericConstants.GetDouble(17) * Pu * (j * 2 * Unorm / Unorm) ^ NumericConstants.GetDouble(1))
            Next j
            txt = txt & "     " & Umult * (NumericConstants.GetInt(14) * Unorm) & "     " & Pmult * Pu

        End If
        ' The output line is five spaces, the material id, then alternating displacement and force
        ' values, each preceded by five spaces.
        PrintLine(1, "     " & materialId & "     " & txt)

    End Sub
    ''' <summary>
    ''' Computes the same Pu and Unorm as MaterialRecorder but replaces the caller's Pfem and Ufem
    ''' with new arrays holding a curve that is symmetric about a zero entry.
    ''' </summary>
    Public Overrides Sub MaterialRecorderDeepFEM(ByRef Pfem() As Object, ByRef Ufem() As Object, materialId As Object, ByRef zz As Object, D As Object, L As Object, a As Object, Optional Pmult As Object = 1, Optional Umult As Object = 1)

        '======== Calculation of ultimate soil pressure ==========
        Dim z As Single = zz - SurfaceDepth
        Dim zlayStart As Single = StartDepth - SurfaceDepth
        Dim Pult As Single = NumericConstants.GetFloat(0)
        z += GeostaticZ
        zlayStart += GeostaticZ

        '----- Ultimate soil pressure -----
        If a <> 0 Then

            Pult = (NumericConstants.GetDouble(817) * a ^ 2 + NumericConstants.GetDouble(1741) * a + NumericConstants.GetDouble(1742))
            Pult = Max(NumericConstants.GetDouble(17), Pult)
            Pult = Min(NumericConstants.GetDouble(239), Pult)
        End If
        Dim Pexp = L * Pult

        Dim Pu = Pexp * Max(NumericConstants.GetFloat(12) * UndrainedStrength * D, (UndrainedStrength * D) * (NumericConstants.GetFloat(1) + (SoilUnitWeight * (-z + zlayStart) / UndrainedStrength) + stressZ / UndrainedStrength - (z * J / D)))
        Dim Unorm = E50Strain * D * NumericConstants.GetDouble(101)

        '....displacement-controlled property list
        If CyclicFlag <> NumericConstants.GetFloat(20) Then

            Dim pt As Single
            ' The zero point sits at a middle index and positive points fill the indices above it.
            ' They must be written before the mirror loop, because that loop reads them.
            Ufem = New Object(NumericConstants.GetInt(66) - 1) {}
            Pfem = New Object(NumericConstants.GetInt(66) - 1) {}
            Ufem(NumericConstants.GetInt(20)) = 0
            Pfem(NumericConstants.GetInt(20)) = 0
            For i = 1 To NumericConstants.GetInt(19)
                pt = NumericConstants.GetDouble(1812) * (NumericConstants.GetDouble(17) * (i * 2 * Unorm / Unorm) ^ NumericConstants.GetDouble(1)) ^ NumericConstants.GetInt(15)
                Ufem(NumericConstants.GetInt(20) + i) = Umult * (i * 2 * Unorm + Unorm * pt * Log(CycleCount)) 'first value in displacement list
                Pfem(NumericConstants.GetInt(20) + i) = Pmult * (NumericConstants.GetDouble(17) * Pu * (i * 2 * Unorm / Unorm) ^ NumericConstants.GetDouble(1)) 'first value in force list
            Next i

            pt = NumericConstants.GetFloat(52)
            Ufem(NumericConstants.GetInt(14)) = Umult * (NumericConstants.GetInt(14) * Unorm + Unorm * pt * Log(CycleCount)) 'first value in displacement list
            Pfem(NumericConstants.GetInt(14)) = Pmult * Pu
            ' Each low index i takes the negation of index (last - i), so element 0 mirrors the
            ' final Pu point and the lower half becomes the negative branch.
            For i = 0 To NumericConstants.GetInt(19)
                Ufem(i) = -Ufem(NumericConstants.GetInt(14) - i)
                Pfem(i) = -Pfem(NumericConstants.GetInt(14) - i)
            Next i
        Else
            ' This branch uses the same layout with larger arrays; the second run is written from
            ' a base index offset by j minus the loop start, so it follows the first run without a
            ' gap.
            Ufem = New Object(NumericConstants.GetInt(830) - 1) {}
            Pfem = New Object(NumericConstants.GetInt(830) - 1) {}
            Ufem(NumericConstants.GetInt(259)) = 0
            Pfem(NumericConstants.GetInt(259)) = 0
            For i = 1 To NumericConstants.GetInt(256)
                Ufem(NumericConstants.GetInt(259) + i) = Umult * (i * NumericConstants.GetDouble(82) * Unorm) 'first value in displacement list
                Pfem(NumericConstants.GetInt(259) + i) = Pmult * (NumericConstants.GetDouble(17) * Pu * (i * NumericConstants.GetDouble(82) * Unorm / Unorm) ^ NumericConstants.GetDouble(1)) 'first value in force list
            Next i
            For j = NumericConstants.GetInt(15) To NumericConstants.GetInt(19)
                Ufem(NumericConstants.GetInt(344) + j - NumericConstants.GetInt(15)) = Umult * (j * 2 * Unorm) 'first value in displacement list
                Pfem(NumericConstants.GetInt(344) + j - NumericConstants.GetInt(15)) = Pmult * (NumericConstants.GetDouble(17) * Pu * (j * 2 * Unorm / Unorm) ^ NumericConstants.GetDouble(1)) 'first value in force list
            Next j
            Ufem(NumericConstants.GetInt(305)) = Umult * (NumericConstants.GetInt(14) * Unorm) 'first value in displacement list
            Pfem(NumericConstants.GetInt(305)) = Pmult * Pu
            ' Mirrors the positive half into the lower indices in the same way, ending just below
            ' the zero entry.
            For i = 0 To NumericConstants.GetInt(258)
                Ufem(i) = -Ufem(NumericConstants.GetInt(305) - i)
                Pfem(i) = -Pfem(NumericConstants.GetInt(305) - i)
            Next i

        End If

    End Sub


End Class
