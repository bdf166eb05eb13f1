''' <summary>
''' Models a weak-rock layer whose lateral resistance comes from compressive strength, an
''' RQD-derived factor, a rock modulus and a stiffness modulus. inputweakRockReese must run first,
''' because it sets the unit weight, the depth range and the stored values that every other member
''' reads. UltimateResistance returns the ultimate resistance at a depth. MaterialRecorder and
''' MaterialRecorderDeepFEM rebuild that value with their own factor, derive a peak displacement and
''' emit a force–displacement curve. The first writes the curve as a text line and the second fills
''' symmetric arrays.
''' </summary>
Public Class weakRockReese
    Inherits Layer

    Dim qu As Single
    ''' <summary>
    ''' Factor derived linearly from RQD in inputweakRockReese; it scales qu in every
    ''' ultimate-resistance formula.
    ''' </summary>
    Dim es As Single
    Dim Er As Single
    ''' <summary>
    ''' Stiffness modulus; multiplied by the width D it gives AsK, the displacement scale of every
    ''' curve point.
    ''' </summary>
    Dim krm As Single
    ''' <summary>
    ''' <para> creates a Weak Rock layer- material property </para>
    ''' <para> qu: Uniaxial compressive strength of intact rock</para>
    ''' <para> RQD: Rock quality designation</para>
    ''' <para> Em: Modulus of deformation of rock mass</para>
    ''' <para> krm: initial stiffness modulus of rock mass (FHWA (1999), Fig 7-20)</para>
    ''' </summary>
    ''' <param name="gwater">Distance of ground water surface from ground surface</param>
    ''' <param name="startingDepth">Distance of begining of current material from ground surface</param>
    ''' <param name="endingDepth">Distance of ending of current material from ground surface</param>
    ''' <param name="qu">Uniaxial compressive strength of intact rock</param>
    ''' <param name="Vstress">Vertical stress at the beginning of material layer</param>
    ''' <param name="specificWeight">Specific weight of the material, Rock UNIT WEIGHT</param>
    ''' <param name="RQD">Rock quality designation</param>
    ''' <param name="E">Modulus of deformation of rock mass</param>
    ''' <param name="krm">initial stiffness modulus of rock mass</param>
    Public Overrides Sub inputweakRockReese(gwater, startingDepth, endingDepth, qu, Vstress, specificWeight, _
                                           E, RQD, krm)
        ' The gwater argument is stored as the water unit weight and subtracted from
        ' specificWeight when the layer is under water.
        WaterUnitWeight = gwater
        stressZ = Vstress

        If UnderWater = True Then
            SoilUnitWeight = specificWeight - WaterUnitWeight
        Else
            SoilUnitWeight = specificWeight
        End If

        StartDepth = startingDepth
        EndDepth = endingDepth

        Me.qu = qu
        ' A strength below one constant is replaced by another constant instead of being kept.
        If Me.qu < NumericConstants.GetFloat(20) Then
            Me.qu = NumericConstants.GetFloat(19)
        End If
        ' es is linear in RQD: it equals the GetDouble(430) term when RQD equals GetInt(45), and
        ' it changes by GetDouble(431)/GetInt(45) per unit of RQD.
        es = (NumericConstants.GetInt(45) - RQD) * NumericConstants.GetDouble(431) / NumericConstants.GetInt(45) + NumericConstants.GetDouble(430)
        Er = E
        Me.krm = krm
    End Sub

    Public Overrides Function UltimateResistance(ByVal zz, ByVal D, ByVal theta)
        ' Depth is made relative to SurfaceDepth and shifted by GeostaticZ.
        Dim z As Single = zz - SurfaceDepth
        Dim zs As Single = StartDepth - SurfaceDepth
        z = z + GeostaticZ
        zs = zs + GeostaticZ
        Dim aaa = NumericConstants.GetDouble(9)
        ' Depths lie at negative z. Down to a multiple of D the resistance varies linearly with
        ' z/D; below that, a constant multiple of es·qu·D is used.
        If -z <= NumericConstants.GetInt(2) * D Then
            UltimateResistance = aaa * es * qu * D * (NumericConstants.GetInt(0) - NumericConstants.GetDouble(52) * z / D)
        Else
            UltimateResistance = aaa * NumericConstants.GetDouble(615) * es * qu * D
        End If
    End Function

    Public Overrides Sub MaterialRecorder(materialId, ByRef zz, ByVal D,
                                          ByVal L, ByVal a, Optional ByVal Pmult = 1, Optional ByVal Umult = 1)
        Dim z As Single = zz - SurfaceDepth
        Dim zs As Single = StartDepth - SurfaceDepth
        z = z + GeostaticZ
        zs = zs + GeostaticZ
        ' skin takes the place of the factor aaa from UltimateResistance, so Pult here carries its
        ' own multiplier.
        Dim skin As Single = NumericConstants.GetFloat(0)
        If a <> NumericConstants.GetInt(1) Then
        End If
        Dim Pult As Single
        Dim beta As Single
        If -z <= NumericConstants.GetInt(2) * D Then
            Pult = skin * es * qu * D * (NumericConstants.GetInt(0) - NumericConstants.GetDouble(52) * z / D)
            ' beta scales Er; it varies with depth in the shallow zone and is fixed below it.
            beta = NumericConstants.GetInt(45) + NumericConstants.GetFloat(55) * -z / NumericConstants.GetFloat(1) * D
        Else
            Pult = skin * NumericConstants.GetDouble(615) * es * qu * D
            beta = NumericConstants.GetFloat(56)
        End If
        Dim Em = Er * beta
        Dim Upeak As Single
        Dim AsK As Single = krm * D
        ' The peak displacement is the smaller of a multiple of AsK and a power of Pult divided by
        ' a stiffness term built from AsK and Em.
        Upeak = Math.Min(NumericConstants.GetDouble(478) * AsK, (Pult / (NumericConstants.GetDouble(11) * (AsK ^ NumericConstants.GetDouble(1)) * Em)) ^ NumericConstants.GetDouble(505))
        Dim oo As String = ""
        ' The text starts with the peak point. Each point appends a displacement scaled by Umult
        ' and a force scaled by Pmult, separated by commas.
        oo = oo & Chr(44) & Umult * Upeak & Chr(44) & Pmult * (Pult / NumericConstants.GetFloat(2) * (Upeak / AsK) ^ NumericConstants.GetDouble(1))
        For ii = NumericConstants.GetInt(0) To NumericConstants.GetInt(19)
            ' Loop points sit at multiples of ii·AsK, and each force is Pult over a constant times
            ' a power of the normalized displacement.
            oo = oo & Chr(44) & Umult * (NumericConstants.GetInt(3) * ii * AsK) & Chr(44) & Pmult * (Pult / NumericConstants.GetFloat(2) * (NumericConstants.GetInt(3) * ii) ^ NumericConstants.GetDouble(1))
        Next
        ' The last point reaches the full Pult at a fixed multiple of AsK.
        oo = oo & Chr(44) & Umult * (NumericConstants.GetFloat(54) * AsK) & Chr(44) & Pmult * Pult
        ' Writes the curve to file number GetInt(0), prefixed by a quote character and the
        ' material id.
        PrintLine(NumericConstants.GetInt(0), Chr(34) & "Material" & materialId & Chr(44) & oo)

    End Sub
    Public Overrides Sub MaterialRecorderDeepFEM(ByRef Pfem(), ByRef Ufem(), materialId, ByRef zz, ByVal D,
                                          ByVal L, ByVal a, Optional ByVal Pmult = 1, Optional ByVal Umult = 1)
        Dim z As Single = zz - SurfaceDepth
        Dim zs As Single = StartDepth - SurfaceDepth
        z = z + GeostaticZ
        zs = zs + GeostaticZ
        Dim skin As Single = NumericConstants.GetFloat(0)
        If a <> NumericConstants.GetInt(1) Then
        End If
        Dim Pult As Single
        Dim beta As Single
        If -z <= NumericConstants.GetInt(2) * D Then
            Pult = skin * es * qu * D * (NumericConstants.GetInt(0) - NumericConstants.GetDouble(52) * z / D)
            beta = NumericConstants.GetInt(45) + NumericConstants.GetFloat(55) * -z / NumericConstants.GetFloat(1) * D
        Else
            Pult = skin * NumericConstants.GetDouble(615) * es * qu * D
            beta = NumericConstants.GetFloat(56)
        End If
        Dim Em = Er * beta
        Dim Upeak As Single
        Dim AsK As Single = krm * D
        Upeak = Math.Min(NumericConstants.GetDouble(478) * AsK, (Pult / (NumericConstants.GetDouble(11) * (AsK ^ NumericConstants.GetDouble(1)) * Em)) ^ NumericConstants.GetDouble(505))
        ' The ByRef arrays are replaced rather than filled, so the caller receives new arrays of
        ' GetInt(67) elements.
        ReDim Ufem(NumericConstants.GetInt(67) - 1)
        ReDim Pfem(NumericConstants.GetInt(67) - 1)
        ' Both arrays get one at the centre entry, and the peak points sit at the neighbouring
        ' indices with opposite signs.
        Ufem(NumericConstants.GetInt(21)) = NumericConstants.GetInt(1)
        Pfem(NumericConstants.GetInt(21)) = NumericConstants.GetInt(1)
        Ufem(NumericConstants.GetInt(20)) = -Umult * Upeak
        Ufem(NumericConstants.GetInt(22)) = Umult * Upeak
        ' These forces are also multiplied by L, unlike the text output of MaterialRecorder.
        Pfem(NumericConstants.GetInt(20)) = -Pmult * L * (Pult / NumericConstants.GetFloat(2) * (Upeak / AsK) ^ NumericConstants.GetDouble(1))
        Pfem(NumericConstants.GetInt(22)) = Pmult * L * (Pult / NumericConstants.GetFloat(2) * (Upeak / AsK) ^ NumericConstants.GetDouble(1))
        For ii = NumericConstants.GetInt(0) To NumericConstants.GetInt(19)
            ' The loop fills outward from the peak indices and mirrors each point, so a negative
            ' displacement pairs with a negative force.
            Ufem(NumericConstants.GetInt(20) - ii) = -Umult * (NumericConstants.GetInt(3) * ii * AsK)
            Ufem(NumericConstants.GetInt(22) + ii) = Umult * (NumericConstants.GetInt(3) * ii * AsK)
            Pfem(NumericConstants.GetInt(20) - ii) = -Pmult * L * (Pult / NumericConstants.GetFloat(2) * (NumericConstants.GetInt(3) * ii) ^ NumericConstants.GetDouble(1))
            Pfem(NumericConstants.GetInt(22) + ii) = Pmult * L * (Pult / NumericConstants.GetFloat(2) * (NumericConstants.GetInt(3) * ii) ^ NumericConstants.GetDouble(1))
        Next
        ' The outermost entries hold the ultimate points at ±Pmult·L·Pult.
        Ufem(NumericConstants.GetInt(1)) = -Umult * (NumericConstants.GetFloat(54) * AsK)
        Ufem(NumericConstants.GetInt(42)) = Umult * (NumericConstants.GetFloat(54) * AsK)
        Pfem(NumericConstants.GetInt(1)) = -Pmult * L * Pult
        Pfem(NumericConstants.GetInt(42)) = Pmult * L * Pult
    End Sub
End Class
