''' <summary>
''' Models a clay soil layer for lateral pile analysis. It turns stored strength and stiffness
''' inputs into an ultimate lateral resistance per unit length and a reference deflection at half
''' strength, then into load-deflection curves. inputClayMatlock must run first, since every other
''' method reads the fields and inherited depth and weight values it sets. UltimateResistance and
''' DeflectionAtHalfStrength return single values. MaterialRecorder writes a curve description to an
''' open output file, and MaterialRecorderDeepFEM fills caller-supplied force and displacement
''' arrays with a mirrored curve. The cyclic flag stored at input decides which curve shape both
''' recorders build.
''' </summary>
Public Class ClayMatlock
    Inherits Layer
    ''' <summary>
    ''' Undrained shear strength. It divides several terms of the resistance formula, so a zero
    ''' value turns Pinf into NaN.
    ''' </summary>
    Dim UndrainedCu As Single
    Dim Eps50 As Single
    ''' <summary>
    ''' Coefficient multiplied by yi over D in the resistance formula and also used in the
    ''' transition level uu.
    ''' </summary>
    Dim J As Single
    ''' <summary>
    ''' Set only by inputClayMatlock. It selects between the cyclic and static branches in both
    ''' recorders.
    ''' </summary>
    Dim cyc As Boolean

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The parameters are untyped, so each value is converted on assignment to the Single fields.
    ''' UnderWater is read here, so its value at call time decides whether the submerged weight is
    ''' stored.
    ''' </summary>
    Public Overrides Sub inputClayMatlock(gwater, startingDepth, endingDepth, cu, Vstress, specificWeight, J, e50, cyclic)
        cyc = cyclic
        WaterUnitWeight = gwater
        stressZ = Vstress
        ' Below water, the effective unit weight is stored; for example, specificWeight 18 with
        ' gwater 9.81 stores 8.19.
        If UnderWater = True Then
            SoilUnitWeight = specificWeight - WaterUnitWeight
        Else
            SoilUnitWeight = specificWeight
        End If
        StartDepth = startingDepth
        EndDepth = endingDepth
        Me.UndrainedCu = cu
        Me.J = J
        Me.Eps50 = e50
        ' An e50 not above a threshold constant is replaced with a fixed default strain, so Eps50
        ' never keeps such an input.
        If e50 <= NumericConstants.GetInt(1) Then Me.Eps50 = NumericConstants.GetSingle(40)
    End Sub

    ''' <summary>
    ''' Returns cor times the smaller of a cap proportional to UndrainedCu*D and a depth-dependent
    ''' value built from the overburden inside the layer, stressZ and the J term. The cap therefore
    ''' takes over once the depth term exceeds it.
    ''' </summary>
    Public Overrides Function UltimateResistance(zz, D, theta)
        ' yi and yf are the levels of the point and of the layer start relative to SurfaceDepth,
        ' both shifted by GeostaticZ. The overburden term then uses yf - yi as the soil within
        ' this layer above the point.
        Dim yi As Single = zz - SurfaceDepth
        Dim yf As Single = StartDepth - SurfaceDepth
        yi = yi + GeostaticZ
        yf = yf + GeostaticZ
        Dim cor As Double = NumericConstants.GetDouble(9)
        ' A theta equal to the reference constant keeps the default factor; any other theta uses a
        ' cubic fit clamped to a fixed band.
        If theta <> NumericConstants.GetInt(1) Then
            cor = NumericConstants.GetDouble(817) * theta ^ NumericConstants.GetInt(3) + NumericConstants.GetDouble(1741) * theta + NumericConstants.GetDouble(1742)
            cor = Math.Min(NumericConstants.GetDouble(11), Math.Max(NumericConstants.GetDouble(17), cor))
        End If
        ' With UndrainedCu of zero, the floating-point divisions yield infinities or NaN and
        ' Math.Min passes NaN through, so the caller receives NaN rather than an exception.
        Return cor * Math.Min(NumericConstants.GetSingle(12) * UndrainedCu * D, UndrainedCu * D * (NumericConstants.GetSingle(1) + SoilUnitWeight * (-yi + yf) / UndrainedCu + stressZ / UndrainedCu - yi * J / D))
    End Function
    Public Overrides Function DeflectionAtHalfStrength(ByRef zz, D)
        Dim y As Single = zz - SurfaceDepth
        Dim z50 As Single = StartDepth
        Dim z0 As Single = SurfaceDepth
        ' The result depends only on Eps50 and D: y50 scales linearly with both, so doubling D
        ' doubles it.
        Return Eps50 * D * NumericConstants.GetDouble(101)
    End Function
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Overrides Sub MaterialRecorder(materialId As Object,
                                          ByRef zz As Object,
                                          D As Object,
                                          L As Object,
                                          a As Object,
                                          Optional Pmult As Object = 1,
                                          Optional Umult As Object = 1)
        ' Same level shift as UltimateResistance, repeated here so the recorder computes Pinf
        ' without calling that method.
        Dim yi As Single = zz - SurfaceDepth
        Dim yf As Single = StartDepth - SurfaceDepth
        Dim cor As Single = NumericConstants.GetSingle(0)
        yi = yi + GeostaticZ
        yf = yf + GeostaticZ
        ' Unlike UltimateResistance, cor starts from a different constant when a equals the
        ' reference value, and the clamp uses a different upper bound. Pinf here can therefore
        ' differ from UltimateResistance for the same point.
        If a <> NumericConstants.GetInt(1) Then
            cor = NumericConstants.GetDouble(817) * a ^ NumericConstants.GetInt(3) + NumericConstants.GetDouble(1741) * a + NumericConstants.GetDouble(1742)
            cor = Math.Max(NumericConstants.GetDouble(17), cor)
            cor = Math.Min(NumericConstants.GetDouble(239), cor)
        End If
        ' The cyclic branch builds a comma-separated list of displacement and force pairs.
        ' Displacements are multiples of y50 scaled by Umult, and forces are L*Pmult times a power
        ' law in pq/y50 applied to Pinf.
        If cyc Then
            Dim Pinf As Double = cor * Math.Min(NumericConstants.GetSingle(12) * UndrainedCu * D, UndrainedCu * D * (NumericConstants.GetSingle(1) + SoilUnitWeight * (-yi + yf) / UndrainedCu + stressZ / UndrainedCu - yi * J / D))
            ' A NaN Pinf, for example from an UndrainedCu of zero, is replaced by a fixed constant
            ' so the written line holds numbers.
            If Double.IsNaN(Pinf) Then Pinf = NumericConstants.GetDouble(8)
            Dim y50 As Double = Me.Eps50 * D * NumericConstants.GetDouble(101)
            Dim txt As String = ""
            ' uu is a transition level computed from UndrainedCu, D, SoilUnitWeight and J;
            ' comparing -yi against it picks the tail of the cyclic curve.
            Dim uu As Single = NumericConstants.GetSingle(4) * UndrainedCu * D / (SoilUnitWeight * D + (UndrainedCu * J))
            ' pq is Single while y50 is Double, so each displacement is rounded to single
            ' precision before the ratio pq/y50 is taken.
            Dim pq As Single = NumericConstants.GetDouble(5) * y50
            txt = txt & "," & Umult * pq & "," & L * Pmult * (NumericConstants.GetDouble(17) * Pinf * (pq / y50) ^ NumericConstants.GetDouble(430))
            pq = NumericConstants.GetDouble(2) * y50
            txt = txt & "," & Umult * pq & "," & L * Pmult * (NumericConstants.GetDouble(17) * Pinf * (pq / y50) ^ NumericConstants.GetDouble(430))
            pq = y50
            txt = txt & "," & Umult * pq & "," & L * Pmult * (NumericConstants.GetDouble(17) * Pinf * (pq / y50) ^ NumericConstants.GetDouble(430))
            pq = NumericConstants.GetDouble(83) * y50
            txt = txt & "," & Umult * pq & "," & L * Pmult * (NumericConstants.GetDouble(17) * Pinf * (pq / y50) ^ NumericConstants.GetDouble(430))
            pq = NumericConstants.GetDouble(11) * y50
            txt = txt & "," & Umult * pq & "," & L * Pmult * (NumericConstants.GetDouble(17) * Pinf * (pq / y50) ^ NumericConstants.GetDouble(430))
            pq = NumericConstants.GetDouble(43) * y50
            txt = txt & "," & Umult * pq & "," & L * Pmult * (NumericConstants.GetDouble(17) * Pinf * (pq / y50) ^ NumericConstants.GetDouble(430))
            ' When -yi is below uu, two more points follow, each with a force proportional to
            ' yi/uu but floored by a fraction of Pinf. Otherwise only one flat point is added.
            If -yi < uu Then
                pq = NumericConstants.GetDouble(96) * y50
                txt = txt & "," & Umult * pq & "," & L * Pmult * Math.Max(NumericConstants.GetDouble(791) * (yi / uu) * Pinf, NumericConstants.GetDouble(16) * Pinf)
                pq = NumericConstants.GetDouble(97) * y50
                txt = txt & "," & Umult * pq & "," & L * Pmult * Math.Max(NumericConstants.GetDouble(791) * (yi / uu) * Pinf * NumericConstants.GetDouble(1743), NumericConstants.GetDouble(1744) * Pinf)
            Else
                pq = NumericConstants.GetDouble(96) * y50
                txt = txt & "," & Umult * pq & "," & L * Pmult * (NumericConstants.GetDouble(791) * Pinf * NumericConstants.GetDouble(1743))

            End If
            ' Writes to the file number given by GetInt(0), which must already be open. The line
            ' holds a decoded prefix, then materialId and the pairs; because txt starts with a
            ' comma, two commas follow materialId.
            PrintLine(NumericConstants.GetInt(0), StringResources.Decode("", 61418) & materialId & "," & txt)
        Else
            ' The static branch records just two numbers, the scaled Pinf and y50, under a fixed
            ' header.
            Dim Pinf As Double = cor * Math.Min(NumericConstants.GetSingle(12) * UndrainedCu * D, UndrainedCu * D * (NumericConstants.GetSingle(1) + SoilUnitWeight * (-yi + yf) / UndrainedCu + stressZ / UndrainedCu - yi * J / D))
            ' The NaN fallback here uses a different constant from the cyclic branch.
            If Double.IsNaN(Pinf) Then Pinf = NumericConstants.GetDouble(455)
            Dim y50 As Double = Me.Eps50 * D * NumericConstants.GetDouble(101)
            ' Header and data row go out in one PrintLine call joined by vbNewLine. The row puts
            ' L*Pmult*Pinf in the third column and Umult*y50 in the fourth and leaves the rest
            ' empty.
            PrintLine(NumericConstants.GetInt(0), "     ,     ,     , y50    , Qs     , Pinf   , a    , theta, Asoil , Aconc , PresLoad , Ssize ( , slope, von     , Ltip , Lret , b1     , b2    , stressZ, gwater, Layering , Suct , Nu , windR, Prake  , RQU  , Temp,RockP,RasP, Rifact , RHo  ,fc     , fy     , Es      ,Merging  ,FAHD,FCHD,QmaxDen,QmaxL,Np,Nu" & vbNewLine _
                         & materialId & ",," & L * Pmult * Pinf & "," & Umult * y50 & ",,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,")
        End If
    End Sub
    ''' <summary>
    ''' Both ByRef arrays are replaced by ReDim, so any arrays the caller passed are discarded and
    ''' the caller sees new arrays sized by the branch taken.
    ''' </summary>
    Public Overrides Sub MaterialRecorderDeepFEM(ByRef Pfem() As Object,
                                              ByRef Ufem() As Object,
                                              materialId As Object,
                                              ByRef zz As Object,
                                              D As Object,
                                              L As Object,
                                              a As Object,
                                              Optional Pmult As Object = 1,
                                              Optional Umult As Object = 1)
        Dim yi As Single = zz - SurfaceDepth
        Dim yf As Single = StartDepth - SurfaceDepth
        Dim cor As Single = NumericConstants.GetSingle(0)
        yi = yi + GeostaticZ
        yf = yf + GeostaticZ
        If a <> NumericConstants.GetInt(1) Then
            cor = NumericConstants.GetDouble(817) * a ^ NumericConstants.GetInt(3) + NumericConstants.GetDouble(1741) * a + NumericConstants.GetDouble(1742)
            cor = Math.Max(NumericConstants.GetDouble(17), cor)
            cor = Math.Min(NumericConstants.GetDouble(239), cor)
        End If
        If cyc Then
            ' The cyclic arrays have a middle entry set to a constant pair. The entries above it
            ' hold the backbone points, and the entries below are filled last by mirroring.
            ReDim Ufem(NumericConstants.GetInt(28) - 1), Pfem(NumericConstants.GetInt(28) - 1)
            Ufem(NumericConstants.GetInt(19)) = NumericConstants.GetInt(1)
            Pfem(NumericConstants.GetInt(19)) = NumericConstants.GetInt(1)
            Dim Pinf As Double = cor * Math.Min(NumericConstants.GetSingle(12) * UndrainedCu * D, UndrainedCu * D * (NumericConstants.GetSingle(1) + SoilUnitWeight * (-yi + yf) / UndrainedCu + stressZ / UndrainedCu - yi * J / D))
            If Double.IsNaN(Pinf) Then Pinf = NumericConstants.GetDouble(8)
            Dim y50 As Double = Me.Eps50 * D * NumericConstants.GetDouble(101)
            ' Same uu and tail choice as MaterialRecorder, but here the deeper case also writes a
            ' last point equal to the one before it, so every upper slot is filled.
            Dim uu As Single = NumericConstants.GetSingle(4) * UndrainedCu * D / (SoilUnitWeight * D + (UndrainedCu * J))
            Dim pq As Single = NumericConstants.GetDouble(5) * y50
            Ufem(NumericConstants.GetInt(20)) = Umult * pq
            Pfem(NumericConstants.GetInt(20)) = L * Pmult * (NumericConstants.GetDouble(17) * Pinf * (pq / y50) ^ NumericConstants.GetDouble(430))
            pq = NumericConstants.GetDouble(2) * y50
            Ufem(NumericConstants.GetInt(21)) = Umult * pq
            Pfem(NumericConstants.GetInt(21)) = L * Pmult * (NumericConstants.GetDouble(17) * Pinf * (pq / y50) ^ NumericConstants.GetDouble(430))
            pq = y50
            Ufem(NumericConstants.GetInt(22)) = Umult * pq
            Pfem(NumericConstants.GetInt(22)) = L * Pmult * (NumericConstants.GetDouble(17) * Pinf * (pq / y50) ^ NumericConstants.GetDouble(430))
            pq = NumericConstants.GetDouble(83) * y50
            Ufem(NumericConstants.GetInt(23)) = Umult * pq
            Pfem(NumericConstants.GetInt(23)) = L * Pmult * (NumericConstants.GetDouble(17) * Pinf * (pq / y50) ^ NumericConstants.GetDouble(430))
            pq = NumericConstants.GetDouble(11) * y50
            Ufem(NumericConstants.GetInt(24)) = Umult * pq
            Pfem(NumericConstants.GetInt(24)) = L * Pmult * (NumericConstants.GetDouble(17) * Pinf * (pq / y50) ^ NumericConstants.GetDouble(430))
            pq = NumericConstants.GetDouble(43) * y50
            Ufem(NumericConstants.GetInt(25)) = Umult * pq
            Pfem(NumericConstants.GetInt(25)) = L * Pmult * (NumericConstants.GetDouble(17) * Pinf * (pq / y50) ^ NumericConstants.GetDouble(430))
            If -yi < uu Then
                pq = NumericConstants.GetDouble(96) * y50
                Ufem(NumericConstants.GetInt(26)) = Umult * pq
                Pfem(NumericConstants.GetInt(26)) = L * Pmult * Math.Max(NumericConstants.GetDouble(791) * (yi / uu) * Pinf, NumericConstants.GetDouble(16) * Pinf)
                pq = NumericConstants.GetDouble(97) * y50
                Ufem(NumericConstants.GetInt(27)) = Umult * pq
                Pfem(NumericConstants.GetInt(27)) = L * Pmult * Math.Max(NumericConstants.GetDouble(791) * (yi / uu) * Pinf * NumericConstants.GetDouble(1743), NumericConstants.GetDouble(1744) * Pinf)

            Else
                pq = NumericConstants.GetDouble(96) * y50
                Ufem(NumericConstants.GetInt(26)) = Umult * pq
                Pfem(NumericConstants.GetInt(26)) = L * Pmult * (NumericConstants.GetDouble(791) * Pinf * NumericConstants.GetDouble(1743))
                pq = NumericConstants.GetDouble(97) * y50
                Ufem(NumericConstants.GetInt(27)) = Umult * pq
                Pfem(NumericConstants.GetInt(27)) = L * Pmult * (NumericConstants.GetDouble(791) * Pinf * NumericConstants.GetDouble(1743))
            End If
            ' Fills the lower indices with negated copies of the upper entries, reflected through
            ' the middle slot, so the curve is antisymmetric. This must run after all upper
            ' entries are set.
            For i = NumericConstants.GetInt(1) To NumericConstants.GetInt(18) Step NumericConstants.GetInt(0)
                Ufem(i) = -Ufem(NumericConstants.GetInt(27) - i)
                Pfem(i) = -Pfem(NumericConstants.GetInt(27) - i)
            Next
        Else
            ' The NaN fallback here uses the cyclic constant, not the one used by the static
            ' branch of MaterialRecorder.
            Dim Pinf As Double = cor * Math.Min(NumericConstants.GetSingle(12) * UndrainedCu * D, UndrainedCu * D * (NumericConstants.GetSingle(1) + SoilUnitWeight * (-yi + yf) / UndrainedCu + stressZ / UndrainedCu - yi * J / D))
            If Double.IsNaN(Pinf) Then Pinf = NumericConstants.GetDouble(8)
            Dim y50 As Double = Me.Eps50 * D * NumericConstants.GetDouble(101)
            ' The static branch uses larger arrays, again with a constant pair at the middle slot.
            ReDim Ufem(NumericConstants.GetInt(67) - 1), Pfem(NumericConstants.GetInt(67) - 1)
            Ufem(NumericConstants.GetInt(21)) = NumericConstants.GetInt(1)
            Pfem(NumericConstants.GetInt(21)) = NumericConstants.GetInt(1)
            Ufem(NumericConstants.GetInt(22)) = Umult * NumericConstants.GetDouble(5) * y50
            Pfem(NumericConstants.GetInt(22)) = L * Pmult * Pinf * NumericConstants.GetDouble(17) * NumericConstants.GetDouble(1745)
            ' Each step i gives displacement Umult*i*y50 and a force proportional to i raised to
            ' the same fixed exponent used in the cyclic backbone.
            For i = NumericConstants.GetInt(0) To NumericConstants.GetInt(19) Step NumericConstants.GetInt(0)
                Ufem(NumericConstants.GetInt(22) + i) = Umult * i * y50
                Pfem(NumericConstants.GetInt(22) + i) = L * Pmult * Pinf * NumericConstants.GetDouble(17) * i ^ NumericConstants.GetDouble(430)
            Next
            ' A final far point, at a fixed multiple of y50 with a force proportional to Pinf,
            ' ends the positive side.
            Ufem(NumericConstants.GetInt(42)) = Umult * NumericConstants.GetInt(26) * y50
            Pfem(NumericConstants.GetInt(42)) = L * Pmult * Pinf * NumericConstants.GetDouble(425)
            ' Mirrors through the middle slot as in the cyclic branch, negating both displacement
            ' and force.
            For i = NumericConstants.GetInt(1) To NumericConstants.GetInt(20) Step NumericConstants.GetInt(0)
                Ufem(i) = -Ufem(NumericConstants.GetInt(42) - i)
                Pfem(i) = -Pfem(NumericConstants.GetInt(42) - i)
            Next
        End If
    End Sub
End Class
