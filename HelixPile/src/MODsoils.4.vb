' Computes lateral earth pressure coefficients and soil modulus estimates from SPT blow counts.
' Coulomb_Ka evaluates a closed-form active coefficient and writes each step to a FractionBuilder.
' The passive routines are Coulomb_Kp, Lancellota_Kp and Kp_CaquotKerisel; the last starts from a
' Coulomb base value and scales it by polynomial factors or, at low friction angles, by a lookup
' in a tab-separated table file. Most routines clamp the surface angle to plus or minus the
' friction angle, and the wall friction to at most the friction angle, before evaluating.
' ResetSoilsToRankine rewrites the coefficients stored on soil layers, and GetKaString and
' GetKpString build matching labels.
Partial Module MODsoils
    ' Soil types whose peak friction angle is reduced apart from the constant-volume one (FRpeak):
    ' the clays (SoilType 1), whose FRpeak the soil descriptions derive from the constant-volume angle.
    Public Enum enumSoilType
        ''' <summary>
        ''' ResetSoilsToRankine compares each layer's SoilType with this member to choose between a
        ''' single friction angle and separate peak and constant-volume angles.
        ''' </summary>
        REDUCED_PEAK = SoilDescriptionModule.ClassificationType.Clay
    End Enum
#Region "General Methods"


#Region "Interfaces with CorrelationsControl"

#End Region

    ''' <summary>
    ''' Angles are in degrees unless IsRad is True. Bwall is measured so that 90 degrees is a
    ''' vertical wall, because the expression uses sin(Bwall). Every intermediate value is appended
    ''' to MyXML, so the caller receives both the number and its worked derivation.
    ''' </summary>
    Public Function Coulomb_Ka(ByVal FR As Double, ByVal Bwall As Double, ByVal aSUR As Double, ByVal DFR As Double, ByVal IsRad As Boolean, ByVal ToHorizontalB As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
        'ref GeoStudio for solution
        If IsRad = False Then
            ' From here on all angles are radians; each displayed value is converted back to
            ' degrees and rounded to three places.
            FR = FR * (Math.PI / 180)
            DFR = DFR * (Math.PI / 180)
            Bwall = Bwall * (Math.PI / 180)
            aSUR = aSUR * (Math.PI / 180)
        End If

        With MyXML
            .Add_SimpleText("Calculate Ka according to Coulomb, with")
            .Add_SimpleEqual("Wall inclination " & GREEK_BETA, "", Math.Round(Bwall * 180 / Math.PI, 3), "deg")
            .Add_SimpleEqual("Friction angle of soil " & GREEK_PHI, "", Math.Round(FR * 180 / Math.PI, 3), "deg")
            .Add_SimpleEqual("Wall friction angle " & GREEK_DELTA, "", Math.Round(DFR * 180 / Math.PI, 3), "deg")
            .Add_SimpleEqual("Surface angle " & GREEK_ALPHA, "", Math.Round(aSUR * 180 / Math.PI, 3), "deg")
        End With
        ' The surface angle is reported twice: first as given, then after clamping to the range
        ' from minus to plus the friction angle. The clamp keeps sin(FR - aSUR) non-negative
        ' inside the square root.
        If aSUR < 0 Then
            aSUR = Math.Max(aSUR, -FR)
            MyXML.Add_SimpleEqual("Surface angle " & GREEK_ALPHA, "", Math.Round(aSUR * 180 / Math.PI, 3), "deg, limited by - friction angle.")
        Else
            aSUR = Math.Min(aSUR, FR)
            MyXML.Add_SimpleEqual("Surface angle " & GREEK_ALPHA, "", Math.Round(aSUR * 180 / Math.PI, 3), "deg, limited by + friction angle.")
        End If

        ' The wall friction is capped silently and is not re-reported, so the displayed delta can
        ' exceed the value actually used.
        DFR = Math.Min(DFR, FR)

        ' Worked case: FR 30, Bwall 90, DFR 0, aSUR 0 gives sin²(120°) = 0.75 over 1·1·(1 +
        ' sqrt(0.5·0.5))² = 2.25, so Ka = 0.333, the Rankine value.
        Dim RES As Double = Math.Sin(Bwall + FR) * Math.Sin(Bwall + FR) / _
             (Math.Sin(Bwall) * Math.Sin(Bwall) * Math.Sin(Bwall - DFR) * _
             Math.Pow(1 + Math.Sqrt(Math.Sin(FR + DFR) * Math.Sin(FR - aSUR) / (Math.Sin(Bwall - DFR) * Math.Sin(Bwall + aSUR))), 2))

        ' Only TOPadd, CS and Sup receive text; the other arrays keep Nothing elements. Sup(i) is
        ' the exponent paired with CS(i), which renders the denominator as sin²β·sin(β−δ)[1 +
        ' (…)^0.5]².
        Dim TOP(1) As String
        Dim TOPadd(1) As String
        Dim BOT(1) As String
        Dim BOTadd(1) As String

        Dim CSpre(3) As String
        Dim CS(3) As String
        Dim CSsub(3) As String
        Dim Sup(3) As String

        TOPadd(0) = "sin(" & GREEK_BETA & " + " & GREEK_PHI & ")"
        TOPadd(1) = TOPadd(0)

        CS(0) = "[Sin(" & GREEK_BETA & ")]"
        Sup(0) = "2"
        CS(1) = "sin(" & GREEK_BETA & " - " & GREEK_DELTA & ") [1 + "
        CS(2) = "[" &
           "sin(" & GREEK_PHI & _
           " + " & GREEK_DELTA & _
           ") sin(" & GREEK_PHI & _
           " - " & GREEK_ALPHA & ")/sin(" & _
           GREEK_BETA & " - " & GREEK_DELTA & _
           ") sin(" & GREEK_BETA & "+" & GREEK_ALPHA & ")" & _
            "]"
        Sup(2) = "0.5"
        CS(3) = "]"
        Sup(3) = "2"

        MyXML.Add_FractionGeneric("Coulomb K", "a", TOP, TOPadd, BOT, BOTadd, CSpre, CS, CSsub, Sup, Math.Round(RES, 3), " Ref. DAS pg. 288")

        ' For a vertical wall, sin(Bwall - DFR) equals cos(DFR), so the result becomes the
        ' horizontal component of the coefficient.
        If ToHorizontalB = True Then
            RES = RES * Math.Sin(Bwall - DFR)
            MyXML.Add_TwoParameterMultiply("K", "a.h",
            "K", "a.coulomb", "sin(" & GREEK_BETA & " - " & GREEK_DELTA & ")", "", Math.Round(RES, 3), " in horizontal direction.")
        End If


        Return RES
    End Function
    ''' <summary>
    ''' All parameters are ByRef, but the angles are copied into locals before conversion, so the
    ''' caller's variables are not changed. Ax and Ay are horizontal and vertical accelerations in
    ''' g. Passing Awall as 90 degrees with zero Ax, Ay, DFR and Asur reduces the result to Rankine
    ''' Kp.
    ''' </summary>
    Public Function Coulomb_Kp(ByRef MyFR As Double, _
                                    ByRef Asur As Double, _
                                    ByRef Awall As Double, _
                                    ByRef DFR As Double, _
                                    ByRef IsRad As Boolean, _
                                    ByRef GetToHorizontal As Boolean, _
                                    ByRef Ax As Double, ByRef Ay As Double) As Double
        'ref GeoStudio for solution
        Dim DBwall As Double
        Dim WallFR As Double = DFR
        Dim FR As Double = MyFR
        Dim Bsur As Double = Asur

        Dim KThetaTime1 As Double

        Try
            ' The seismic inertia angle is atan(|Ax / (1 - Ay)|); with Ax = 0 it is zero and the
            ' expression becomes the static Coulomb form.
            KThetaTime1 = Math.Atan(Math.Abs(Ax / (1 - Ay)))
        Catch ex As Exception
            KThetaTime1 = 0
        End Try

        ' DBwall is the wall's tilt away from vertical. Awall = 90 degrees gives DBwall = 0. When
        ' IsRad is True, Awall is taken directly in radians.
        DBwall = Math.PI / 2 - Awall


        If IsRad = False Then
            DBwall = Math.PI / 2 - Awall * Math.PI / 180
            FR = FR * (Math.PI / 180)
            Bsur = Bsur * (Math.PI / 180)
            WallFR = WallFR * (Math.PI / 180)
        End If


        ' The surface angle is clamped to within plus or minus the friction angle, as in
        ' Coulomb_Ka, to keep the square-root argument from going negative.
        If Bsur < 0 Then
            Bsur = Math.Max(Bsur, -FR)
        Else
            Bsur = Math.Min(Bsur, FR)
        End If


        WallFR = Math.Min(WallFR, FR)


        ' Worked case: FR 30°, DBwall 0, no wall friction, level surface and no acceleration. The
        ' numerator is cos²30° = 0.75 and the denominator is (1 - sqrt(0.5·0.5))² = 0.25, so Kp =
        ' 3.0.
        Dim Bpass As Double = Math.Pow(Math.Cos(DBwall + FR - KThetaTime1), 2) / _
                (Math.Pow(Math.Cos(DBwall), 2) * _
                 Math.Pow(Math.Cos(KThetaTime1), 2) * _
                Math.Cos(WallFR - DBwall + KThetaTime1) * _
                Math.Pow((1 - (Math.Sqrt(Math.Sin(FR + WallFR) * _
                                         Math.Sin(FR + Bsur - KThetaTime1) / _
                                                 (Math.Cos(WallFR - DBwall + KThetaTime1) * Math.Cos(Bsur - DBwall))))), 2))

        ' If the square root or a division still produces NaN, the result falls back to 1 instead
        ' of propagating NaN.
        If Double.IsNaN(Bpass) Then Bpass = 1
        ' The vertical acceleration reduces the coefficient by the factor (1 - Ay); Ay = 0.2
        ' scales it by 0.8.
        If Ay <> 0 Then Bpass = Bpass * (1 - Ay)


        ' For a vertical wall, cos(WallFR - DBwall) equals cos(WallFR), which gives the horizontal
        ' component.
        If GetToHorizontal = True Then
            Bpass = Bpass * Math.Cos(-DBwall + WallFR)
        End If


        Return Bpass
    End Function
    ''' <summary>
    ''' Forwards its arguments unchanged to Kp_CaquotKerisel, with Fr as the friction angle, d as
    ''' the wall friction and beta as the surface angle.
    ''' </summary>
    Public Function Caquot_Kp(ByRef Fr As Double, ByRef d As Double, ByVal beta As Double, _
                               ByVal IsRad As Boolean, ByRef GetToHorizontalB As Boolean) As Double
        Return Kp_CaquotKerisel(Fr, d, beta, IsRad, GetToHorizontalB)
    End Function
    ''' <summary>
    ''' Returns a multiplier for a sloping ground surface, found by a sixth-degree polynomial in the
    ''' ratio of surface angle to friction angle. Each coefficient of that polynomial is itself a
    ''' sixth-degree polynomial in the friction angle in degrees.
    ''' </summary>
    Public Function Caquot_KpCorrectForBetaSurface(ByRef FR As Double, ByRef Bsurface As Double, ByVal IsRad As Boolean) As Double
        Dim FRdeg As Double = FR
        Dim Bs As Double = Bsurface
        Dim DFR As Double = FR
        Dim Ratio As Double
        Dim Ka1, Ka2, Ka3, Ka4, Ka5, Ka6, Ka7, Bpass As Double
        Dim FR_DegR As Double
        'Kotka & Ikeda
        If IsRad = True Then
            FRdeg = FRdeg * (180 / Math.PI)
        Else
            Bs = Bsurface * Math.PI / 180
            DFR = FRdeg * Math.PI / 180
        End If

        ' The sign test uses the unconverted Bsurface, while the clamp compares radians: Bs and
        ' DFR are both radians in either unit mode.
        If Bsurface > 0 Then
            Bs = Math.Min(DFR, Bs)
        ElseIf Bsurface < 0 Then
            Bs = Math.Max(Bs, -DFR)
        End If

        ' For a positive friction angle the ratio lies between -1 and 1 after the clamp. For
        ' example, FR 30 and Bsurface 45 in degrees clamp to 30, which gives a ratio of 1.
        If FR > 0 Then
            Ratio = Bs / DFR
        Else
            Ratio = Math.Atan(Bs)
        End If

        ' Ka1 to Ka7 depend only on the friction angle in degrees, so they are the same for every
        ' surface slope at a given FR.
        Ka1 = 0.00000000004541 * Math.Pow(FRdeg, 6) - 0.00000008600316 * Math.Pow(FRdeg, 5) + 0.00001172420977 * Math.Pow(FRdeg, 4) - 0.00066912684305 * Math.Pow(FRdeg, 3) + 0.01835887300003 * Math.Pow(FRdeg, 2) - 0.2355246033045800 * FRdeg + 1.30259789749584
        Ka2 = 0.00000000327909 * Math.Pow(FRdeg, 6) - 0.0000004413328200 * Math.Pow(FRdeg, 5) + 0.00001965440054 * Math.Pow(FRdeg, 4) - 0.00026442513222 * Math.Pow(FRdeg, 3) - 0.0028632806787900 * Math.Pow(FRdeg, 2) + 0.0852428703569300 * FRdeg - 0.645639467628880
        Ka3 = 0.000000000206490 * Math.Pow(FRdeg, 6) + 0.0000000920399100 * Math.Pow(FRdeg, 5) - 0.0000154933375800 * Math.Pow(FRdeg, 4) + 0.00094818316932 * Math.Pow(FRdeg, 3) - 0.02722169505764 * Math.Pow(FRdeg, 2) + 0.36854907502548 * FRdeg - 2.01042415021932
        Ka4 = -0.00000000602948 * Math.Pow(FRdeg, 6) + 0.00000080719858 * Math.Pow(FRdeg, 5) - 0.00003495266605 * Math.Pow(FRdeg, 4) + 0.00045257211529 * Math.Pow(FRdeg, 3) + 0.00484550567036 * Math.Pow(FRdeg, 2) - 0.14464707446248 * FRdeg + 1.00601955646536
        Ka5 = -0.00000000412923 * Math.Pow(FRdeg, 6) + 0.00000057654282 * Math.Pow(FRdeg, 5) - 0.00002836033375 * Math.Pow(FRdeg, 4) + 0.00058225443163 * Math.Pow(FRdeg, 3) - 0.00263504889796 * Math.Pow(FRdeg, 2) - 0.05774409184039 * FRdeg + 0.42958261322385
        Ka6 = -0.000000000248710 * Math.Pow(FRdeg, 6) + 0.0000000209964500 * Math.Pow(FRdeg, 5) + 0.0000000442638 * Math.Pow(FRdeg, 4) - 0.00004451044562 * Math.Pow(FRdeg, 3) + 0.00207032595232 * Math.Pow(FRdeg, 2) - 0.00641872254348 * FRdeg + 0.08307030416303
        Ka7 = 0.00000000025950 * Math.Pow(FRdeg, 6) - 0.0000000461011900 * Math.Pow(FRdeg, 5) + 0.00000302215523 * Math.Pow(FRdeg, 4) - 0.00008951493514 * Math.Pow(FRdeg, 3) + 0.00114220335299 * Math.Pow(FRdeg, 2) - 0.00368971839732 * FRdeg + 0.98108639258786

        FR_DegR = Ratio

        ' With a level surface the ratio is 0 and the multiplier reduces to Ka7 alone.
        Bpass = Ka1 * Math.Pow(FR_DegR, 6) + Ka2 * Math.Pow(FR_DegR, 5) + Ka3 * Math.Pow(FR_DegR, 4) + _
               Ka4 * Math.Pow(FR_DegR, 3) + Ka5 * Math.Pow(FR_DegR, 2) + _
               Ka6 * FR_DegR + Ka7
        Return Bpass

    End Function
    ''' <summary>
    ''' Builds a passive coefficient from a level-surface, no-wall-friction Coulomb value, a
    ''' wall-friction factor Kterunbeta and the surface-slope multiplier. For friction angles below
    ''' beta_15deg (10) it instead uses the Kp_ButteeTable lookup.
    ''' </summary>
    Public Function Kp_CaquotKerisel(ByVal x As Double, ByVal d As Double, ByVal b As Double, ByVal IsRAD As Boolean, ByRef GetToHorizontalB As Boolean) As Double
        'M. Caquot and J. Kerisel (1949). Tables for the Calculation of Passive Pressure, Active Pressure and Bearing Capacity of Foundations. Gauthier-Villars, Paris. 
        'Ref DA pg 478.
        'Date: Dec 31,2012

        Dim deg_x, deg_b, deg_d As Double
        Dim Ka3, Ka4, Ka5, Ka6, Ka7 As Double
        Dim Ka2, Kterunbeta As Double
        Dim Utslaga As Double
        Dim beta_15deg As Double = 10


        ' Everything below works in degrees, since the polynomials, the table and the Coulomb_Kp
        ' calls all expect degree input.
        If IsRAD = True Then '
            deg_x = x * 180 / Math.PI
            deg_b = b * 180 / Math.PI
            deg_d = d * 180 / Math.PI
        Else
            deg_x = x
            deg_b = b
            deg_d = d
        End If

        ' With no wall friction, the result is the Rankine-equivalent Coulomb value, for example
        ' 3.0 at 30 degrees, followed by only the surface-slope multiplier.
        If deg_d = 0 Then
            Utslaga = Coulomb_Kp(deg_x, 0, 90, 0, False, False, 0, 0)
        Else
            ' The wall friction is capped at the friction angle and the surface angle is clamped
            ' to plus or minus it, so ratio is at most 1.
            deg_d = Math.Min(deg_d, deg_x)
            If deg_b < 0 Then
                deg_b = Math.Max(deg_b, -deg_x)
            Else
                deg_b = Math.Min(deg_b, deg_x)
            End If
            Dim ratio As Double = deg_d / deg_x

            Utslaga = Coulomb_Kp(deg_x, 0, 90, 0, False, False, 0, 0)
            If ratio >= 0 Then
                ' The table result already accounts for the surface angle. The jump therefore
                ' skips the Ka2 multiplier and goes straight to the optional horizontal
                ' projection. The table is asked for a non-horizontal value so that the projection
                ' is not applied twice.
                If deg_x >= 0 And deg_x < beta_15deg Then
                    Utslaga = Kp_ButteeTable(deg_b, deg_d, deg_x, False, False)
                    GoTo jump2
                Else
                    ' Ka3 to Ka7 are quartics in the ratio d/x, and Kterunbeta is a quartic in the
                    ' friction angle in degrees that uses them as coefficients.
                    Ka4 = -0.00000153820000 * ratio ^ 4 + 0.00000818710000 * ratio ^ 3 + 0.00000039630000 * ratio ^ 2 + 0.00000061670000 * ratio - 0.00000007430000
                    Ka5 = 0.00035936890000 * ratio ^ 4 - 0.00105423230000 * ratio ^ 3 + 0.00017671720000 * ratio ^ 2 - 0.00007298310000 * ratio + 0.00000930260000
                    Ka6 = -0.01726183190000 * ratio ^ 4 + 0.04227896950000 * ratio ^ 3 - 0.01053933320000 * ratio ^ 2 + 0.00382954570000 * ratio - 0.00037982470000
                    Ka7 = 0.26637096730000 * ratio ^ 4 - 0.61286764710000 * ratio ^ 3 + 0.16799248790000 * ratio ^ 2 - 0.03534552850000 * ratio + 0.00598998450000
                    Ka3 = -1.74359390150000 * ratio ^ 4 + 3.59653965730000 * ratio ^ 3 - 1.17218948420000 * ratio ^ 2 + 0.29316879710000 * ratio + 0.96672604960000
                    Kterunbeta = Ka4 * deg_x ^ 4 + Ka5 * deg_x ^ 3 + Ka6 * deg_x ^ 2 + Ka7 * deg_x + Ka3
                End If
            Else
                ' A negative wall-friction ratio leaves the Coulomb base value unscaled.
                Kterunbeta = 1
            End If
            Utslaga = Utslaga * Kterunbeta
        End If

        ' Caquot_KpCorrectForBetaSurface is called only for a non-zero surface angle; a level
        ' surface keeps Ka2 at 1.
        Ka2 = 1
        If deg_b <> 0 Then Ka2 = Caquot_KpCorrectForBetaSurface(deg_x, deg_b, False)
        Utslaga = Utslaga * Ka2
jump2:
        ' Multiplies by cos of the clamped wall friction in degrees to give the horizontal
        ' component.
        If GetToHorizontalB = True Then
            Utslaga = Utslaga * Math.Cos(deg_d * Math.PI / 180)
        End If

        Return Utslaga

    End Function
    ''' <summary>
    ''' Implements the exponential passive-pressure expression with the same Ax, Ay inertia angle as
    ''' Coulomb_Kp. Unlike the other routines, it takes no wall-inclination argument.
    ''' </summary>
    Public Function Lancellota_Kp(ByRef MyFR As Double, _
                                   ByRef Asur As Double, _
                                   ByRef DFR As Double, _
                                   ByRef IsRad As Boolean, _
                                   ByRef GetToHorizontal As Boolean, _
                                   ByRef Ax As Double, ByRef Ay As Double) As Double
        'ref GeoStudio
        Dim Bpass As Double
        Dim WallFR As Double = DFR
        Dim PhiFR As Double = MyFR
        Dim BetaWall As Double
        Dim Bsurface As Double = Asur
        Dim KThetaTime1 As Double

        ' The absolute values keep the inertia angle non-negative for either sign of Ax, and for
        ' Ay above 1.
        KThetaTime1 = Math.Atan(Math.Abs(Ax) / Math.Abs(1 - Ay))

        If IsRad = False Then
            Bsurface = Bsurface * (Math.PI / 180)
            PhiFR = PhiFR * (Math.PI / 180)
            WallFR = WallFR * (Math.PI / 180)
        End If

        If Bsurface < 0 Then
            Bsurface = Math.Max(Bsurface, -PhiFR)
        Else
            Bsurface = Math.Min(Bsurface, PhiFR)
        End If


        WallFR = Math.Min(WallFR, PhiFR)

        ' The exponent sums two arcsine terms and the angle terms, then multiplies by tan(PhiFR).
        ' An arcsine argument above 1, possible when the wall friction or the adjusted surface
        ' angle exceeds the friction angle, yields NaN, which is replaced by 1.
        Dim KThetaTime As Double = Math.Exp((Math.Asin(Math.Sin(WallFR) / Math.Sin(PhiFR)) + Math.Asin(Math.Sin(Bsurface - KThetaTime1) / Math.Sin(PhiFR)) + _
                                            (WallFR + (Bsurface - KThetaTime1) + 2 * KThetaTime1)) * Math.Tan(PhiFR))
        If Double.IsNaN(KThetaTime) Then KThetaTime = 1
        Bpass = (Math.Cos(WallFR) * (Math.Cos(WallFR) + Math.Sqrt(Math.Pow(Math.Sin(PhiFR), 2) - Math.Pow(Math.Sin(WallFR), 2)))) / _
              ((Math.Cos(Bsurface - KThetaTime1) - Math.Sqrt(Math.Pow(Math.Sin(PhiFR), 2) - Math.Pow(Math.Sin(Bsurface - KThetaTime1), 2)))) * KThetaTime
        If Double.IsNaN(Bpass) Then
            Bpass = 1
        End If

        ' Scales by the magnitude of the resultant acceleration vector, sqrt((1 - Ay)² + Ax²),
        ' which is 1 in the static case.
        Bpass = Bpass * Math.Sqrt(Math.Pow(1 - Ay, 2) + Math.Pow(Ax, 2))
        Bpass = Bpass * Math.Cos(Bsurface - KThetaTime1)

        ' Unlike Coulomb_Kp, this adjustment is applied when GetToHorizontal is False.
        If GetToHorizontal = False Then
            Bpass = Bpass * (1.0# / Math.Cos(-BetaWall + WallFR))
        End If

        Return Bpass
    End Function
    ''' <summary>
    ''' Builds a label such as CoulombKph(deg FR= 30, DFR= 20, Asur= 0, Ax= 0.1g), where METHOD is
    ''' "Coulomb" and IsHorizontal is True. The ha strings stay Nothing when unset, and VB
    ''' concatenation treats Nothing as empty text.
    ''' </summary>
    Public Function GetKpString(ByRef METHOD As String, ByRef FR As Double, ByRef DFR As Double, ByRef Asur As Double, ByRef Ax As Double, ByRef Ay As Double, ByRef IsHorizontal As Boolean) As String
        Dim ha1, ha2, ha3 As String

        Dim str1 As String
        Try
            If IsHorizontal = True Then
                ha3 = "h"
            End If
            If Ax <> 0 Then ha1 = ", Ax= " & (Math.Round(Ax, 3)) & "g"
            If Ay <> 0 Then ha2 = ", Ay= " & (Math.Round(Ay, 3)) & "g"

            str1 = METHOD & "Kp" & ha3 & "(deg FR= " & CStr(Math.Round(FR, 3)) & ", DFR= " & CStr(Math.Round(DFR, 3)) & ", Asur= " & CStr(Math.Round(Asur, 3)) & ha1 & ha2 & ")"
            ' The warning is added when the rounded magnitude of the surface angle exceeds the
            ' rounded friction angle, the same condition under which the coefficient routines
            ' silently clamp it.
            If Math.Round(Math.Abs(Asur), 3) > Math.Round(FR, 3) Then str1 += "(WARNING: SURFACE ANGLE EXCEEDS SOIL FRICTION. EQUATION MAY BE UNCONSERVATIVE)"
        Catch ex As Exception

        End Try
        Return str1
    End Function
    ''' <summary>
    ''' Same format as GetKpString with "Ka" in place of "Kp", including the same surface-angle
    ''' warning.
    ''' </summary>
    Public Function GetKaString(ByRef METHOD As String, ByRef FR As Double, ByRef DFR As Double, ByRef Asur As Double, ByRef Ax As Double, ByRef Ay As Double, ByRef IsHorizontal As Boolean) As String
        Dim ha1, ha2, ha3 As String

        Dim str1 As String
        Try
            If IsHorizontal = True Then
                ha3 = "h"
            End If
            If Ax <> 0 Then ha1 = ", Ax= " & (Math.Round(Ax, 3)) & "g"
            If Ay <> 0 Then ha2 = ", Ay= " & (Math.Round(Ay, 3)) & "g"

            str1 = METHOD & "Ka" & ha3 & "(deg FR= " & CStr(Math.Round(FR, 3)) & ", DFR= " & CStr(Math.Round(DFR, 3)) & ", Asur= " & CStr(Math.Round(Asur, 3)) & ha1 & ha2 & ")"
            If Math.Round(Math.Abs(Asur), 3) > Math.Round(FR, 3) Then str1 += "(WARNING: SURFACE ANGLE EXCEEDS SOIL FRICTION. EQUATION MAY BE UNCONSERVATIVE)"
        Catch ex As Exception

        End Try
        Return str1
    End Function

    ''' <summary>
    ''' The single-layer overload swallows its own errors, so one failing layer does not stop the
    ''' loop. The catch here handles a failure of the list itself, such as Nothing.
    ''' </summary>
    Public Sub ResetSoilsToRankine(ByRef SL As List(Of EarthPressure.SoilLayer2))
        Try
            For I As Integer = 0 To SL.Count - 1
                ResetSoilsToRankine(SL(I))
            Next
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' For ordinary soils, the peak and constant-volume coefficients are both set from
    ''' FrictionAngle. For the REDUCED_PEAK type, the peak coefficient uses FRpeak and the
    ''' constant-volume coefficient uses ConstantVolumeFrictionAngle.
    ''' </summary>
    Public Sub ResetSoilsToRankine(ByRef SL As EarthPressure.SoilLayer2)
        Try
            If SL.SoilType <> enumSoilType.REDUCED_PEAK Then
                SL.RankineActiveCoefficient = Rankine_Ka(SL.FrictionAngle, False)
                SL.ActiveCoefficientCv = SL.RankineActiveCoefficient

            Else
                SL.RankineActiveCoefficient = Rankine_Ka(SL.FRpeak, False)
                SL.ActiveCoefficientCv = Rankine_Ka(SL.ConstantVolumeFrictionAngle, False)
            End If

            If SL.SoilType <> enumSoilType.REDUCED_PEAK Then
                SL.RankinePassiveCoefficient = Rankine_Kp(SL.FrictionAngle, False)
                SL.PassiveCoefficientCv = SL.RankinePassiveCoefficient

            Else
                SL.RankinePassiveCoefficient = Rankine_Kp(SL.FRpeak, False)
                SL.PassiveCoefficientCv = Rankine_Kp(SL.ConstantVolumeFrictionAngle, False)
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Looks up Kp in TABBUTEE_Table.TXT using three inputs: the wall-friction ratio D/FR, which
    ''' selects blocks of rows; the surface ratio B/FR, which selects a row pair within a block; and
    ''' FR in 2-degree steps, which selects a column pair. It then interpolates along all three. Any
    ''' failure before the result is set returns 1.
    ''' </summary>
    Public Function Kp_ButteeTable(ByRef Bval As Double, ByRef Dval As Double, ByRef FRval As Double, ByRef IsRad As Boolean, ByRef GetToHorizontalB As Boolean) As Double
        Dim RETval As Double = 1
        Dim B As Double = Bval 'surface angle
        Dim D As Double = Dval 'wall friction
        Dim FR As Double = FRval 'soil FR
        Dim tempVAL As Double
        Dim j, jik1, jik2, jikend, jikend2, PathIndex As Integer
        Dim TopVAL As Double
        Dim UnitVAL, UnitValNext As Double
        Dim Bsize, DeltaSize As Integer
        Dim Bhamroonsize, DeltaHamroonsize As Integer
        Dim startVALencompass, endVALencompass As Double
        Dim startRowVAL, endRowVAL As Double
        Dim Earray() As String
        Dim hamrooncount, cnt As Integer
        Dim X11, X21 As Double
        Dim UnitVAL11, UnitVAL12, UnitVAL21, UnitVAL22 As Double
        Dim MyStart11, MyEnd11 As Double

        If IsRad = True Then ' degree  (input: radians, output: degrees)
            B = B * (180 / Math.PI)
            D = D * (180 / Math.PI)
            FR = FR * (180 / Math.PI)
        End If

        Try
            ' tempVAL is the magnitude of the wall-friction to friction-angle ratio; with zero
            ' wall friction only the first block of the table is needed.
            If FR = 0 Then
                tempVAL = 0
            Else
                tempVAL = Math.Abs(-D / FR)
            End If
            ' The constant ROCK_TYPE_Diabase serves as the VB file number.
            cnt = ROCK_TYPE_Diabase
            Dim mydir As String
            mydir = ParentDirectory
            mydir = mydir & "TXTdata\TABBUTEE_Table.TXT"
            'first step is to find the appropriate lines
            Try
                ' Closing the file number first releases a handle left open by an earlier call
                ' that failed between FileOpen and FileClose.
                FileClose(ROCK_TYPE_Diabase)
            Catch ex As Exception

            End Try

            FileOpen(cnt, mydir, OpenMode.Input)

            j = -1
            ' Each line gets a trailing tab so that GetString_SkipChar can read its last column.
            ' Decimal separators are normalised to "." before any values are parsed.
            Do Until EOF(cnt)
                j = j + 1
                ReDim Preserve Earray(j)
                Earray(j) = LineInput(cnt) & vbTab
                ModMain.Smart_DecimalStringReplace(Earray(j), ".")
                ' With zero wall-friction ratio, reading stops early because only the first block
                ' is used.
                If tempVAL = 0 And j = ROCK_TYPE_Chalk Then
                    jik1 = 2
                    jikend = ROCK_TYPE_Dolomite
                    GoTo jump1
                End If
            Loop
jump1:
            FileClose(cnt)
            If FR = 0 Then
                TopVAL = 0
            Else
                ' The surface-to-friction ratio is clamped to [-1, 1], which matches the row range
                ' searched below.
                TopVAL = ((B) / (FR))
            End If
            TopVAL = Math.Max(TopVAL, -1)
            TopVAL = Math.Min(TopVAL, 1)

            ' The ratio index is truncated down to a 0.1 step and capped at 10. When both indices
            ' hit the cap, jik1 = jik2 and one block is used.
            Bhamroonsize = CInt(Math.Floor((tempVAL) / (1 * 0.1)))
            ' Example: D 10 and FR 20 give tempVAL 0.5, so the bracketing blocks are 5 and 6
            ' (below the cap), covering ratios 0.5 to 0.6.
            DeltaHamroonsize = Bhamroonsize + 1
            Bhamroonsize = Math.Min(Bhamroonsize, ROCK_TYPE_Dolerite) 'ROCK_TYPE_Diabase - 1
            DeltaHamroonsize = Math.Min(DeltaHamroonsize, ROCK_TYPE_Dolerite) 'ROCK_TYPE_Diabase - 1
            startVALencompass = 0.1 * Bhamroonsize
            endVALencompass = 0.1 * DeltaHamroonsize

            ' Columns are 2 degrees apart: FR 20 gives Bsize 10 with the column for 20 degrees,
            ' and DeltaSize 11 with the column for 22 degrees. The values are read from fields
            ' Bsize + 2 and DeltaSize + 2.
            Bsize = CInt(Math.Floor(FR / 2))
            Bsize = Math.Min(Bsize, ROCK_TYPE_Schist) 'ROCK_TYPE_Phyllite - 1
            MyStart11 = Bsize * 2 '+1 'Index number to get soil friction angle

            DeltaSize = Bsize + 1
            DeltaSize = Math.Min(DeltaSize, ROCK_TYPE_Phyllite)
            MyEnd11 = DeltaSize * 2 '+1  'Index number to get soil friction angle

            ' By default the second block equals the first, which is the zero wall-friction case
            ' set while reading.
            jik2 = jik1
            jikend2 = jikend

            ' Each block starts after two leading lines and is ROCK_TYPE_Chalk lines long; its
            ' rows span ROCK_TYPE_Conglomerate entries.
            If tempVAL > 0 Then
                jik1 = 2 + Bhamroonsize * ROCK_TYPE_Chalk
                jikend = jik1 + ROCK_TYPE_Conglomerate
                jik2 = 2 + DeltaHamroonsize * ROCK_TYPE_Chalk
                jikend2 = jik2 + ROCK_TYPE_Conglomerate
            End If

            ' Row k of a block covers the surface ratios from -1 + 0.1k to -1 + 0.1(k + 1). For a
            ' surface angle of 5 with FR 20, the ratio 0.25 falls in row 12, so rows 12 and 13 are
            ' read. If no row matches, the four values stay 0.
            For PathIndex = jik1 To jikend - 1
                startRowVAL = (-1) + (PathIndex - jik1) * 0.1
                endRowVAL = (-1) + ((PathIndex + 1) - jik1) * 0.1
                If TopVAL >= startRowVAL And TopVAL <= endRowVAL Then
                    UnitVAL11 = CType(GetString_SkipChar(Earray(PathIndex), 0, vbTab, vbTab, (Bsize + 2), hamrooncount), Double)
                    UnitVAL12 = CType(GetString_SkipChar(Earray(PathIndex), 0, vbTab, vbTab, (DeltaSize + 2), hamrooncount), Double)

                    UnitVAL21 = CType(GetString_SkipChar(Earray(PathIndex + 1), 0, vbTab, vbTab, (Bsize + 2), hamrooncount), Double)
                    UnitVAL22 = CType(GetString_SkipChar(Earray(PathIndex + 1), 0, vbTab, vbTab, (DeltaSize + 2), hamrooncount), Double)

                    Exit For
                End If
            Next
            'interpolation
            startRowVAL = System.Math.Round(startRowVAL, 1)
            endRowVAL = System.Math.Round(endRowVAL, 1)

            'interpolation btwn df and sf
            X11 = Find_VALinBetweenX(FR, MyStart11, UnitVAL11, MyEnd11, UnitVAL12)

            X21 = Find_VALinBetweenX(FR, MyStart11, UnitVAL21, MyEnd11, UnitVAL22)

            'interpolation btwn Beta and Delta
            UnitVAL = Find_VALinBetweenX(TopVAL, startRowVAL, X11, endRowVAL, X21)

            ' UnitVAL is the value interpolated in both FR and the surface ratio within the lower
            ' wall-friction block; it is also used for the upper block when that block is the same
            ' one.
            UnitValNext = UnitVAL

            ' Repeats the same row search and two-way interpolation in the upper wall-friction
            ' block.
            If jik1 <> jik2 Then
                For PathIndex = jik2 To jikend2 - 1
                    startRowVAL = (-1) + (PathIndex - jik2) * 0.1
                    endRowVAL = (-1) + ((PathIndex + 1) - jik2) * 0.1
                    If TopVAL >= startRowVAL And TopVAL <= endRowVAL Then
                        UnitVAL11 = CType(GetString_SkipChar(Earray(PathIndex), 0, vbTab, vbTab, (Bsize + 2), hamrooncount), Double)
                        UnitVAL12 = CType(GetString_SkipChar(Earray(PathIndex), 0, vbTab, vbTab, (DeltaSize + 2), hamrooncount), Double)

                        UnitVAL21 = CType(GetString_SkipChar(Earray(PathIndex + 1), 0, vbTab, vbTab, (Bsize + 2), hamrooncount), Double)
                        UnitVAL22 = CType(GetString_SkipChar(Earray(PathIndex + 1), 0, vbTab, vbTab, (DeltaSize + 2), hamrooncount), Double)
                        Exit For
                    End If
                Next
                'interpolation btwn df and sf
                X11 = Find_VALinBetweenX(FR, MyStart11, UnitVAL11, MyEnd11, UnitVAL12)

                X21 = Find_VALinBetweenX(FR, MyStart11, UnitVAL21, MyEnd11, UnitVAL22)

                'interpolation btwn Beta and Delta
                startRowVAL = System.Math.Round(startRowVAL, 1)
                endRowVAL = System.Math.Round(endRowVAL, 1)
                UnitValNext = Find_VALinBetweenX(TopVAL, startRowVAL, X11, endRowVAL, X21)
            End If

            startVALencompass = Math.Round(startVALencompass, 1)
            endVALencompass = Math.Round(endVALencompass, 1)

            ' Interpolates between the two blocks at tempVAL. When both indices hit the cap and
            ' the bounds coincide, the lower block's value is used directly, avoiding a zero-width
            ' interpolation.
            If startVALencompass <> endVALencompass Then
                RETval = Find_VALinBetweenX(tempVAL, startVALencompass, UnitVAL, endVALencompass, UnitValNext)
            Else
                RETval = UnitVAL
            End If

            ' The horizontal projection uses the wall friction in degrees, after any conversion
            ' from radians.
            If GetToHorizontalB = True Then
                RETval = RETval * Math.Cos(D * Math.PI / 180)
            End If

            ' A zero friction angle always yields 1, overriding any table value and the horizontal
            ' projection.
            If FR = 0 Then
                RETval = 1
            End If

        Catch ex As Exception
        End Try
        Return RETval

    End Function

    ''' <summary>
    ''' Computes N·2(1 + v)·1000 in kPa; for example, N 10 and v 0.3 give 26000.
    ''' </summary>
    Public Function Soil_EST_E_RandolphNSPT(ByRef Nspt As Double, ByRef v As Double, ByRef MyU As Integer) As Double
        Dim esoil As Double
        esoil = (Nspt * (2 * (1 + v))) * 1000 ' Kpa
        ' Unit system 2 keeps kPa. Any other system rescales by the ratio of UnitConvert
        ' SectionModulus factors, with index MyU - 1 selecting the target; MyU must be at least 1.
        If MyU <> 2 Then
            esoil = esoil * UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
        End If
        Soil_EST_E_RandolphNSPT = Math.Round(esoil, 1)
    End Function
    ''' <summary>
    ''' Computes (18 + 0.75N)·1000; for example, N 20 gives 33000 before unit conversion.
    ''' </summary>
    Public Function Soil_EST_E_DApollonia1970(ByRef Nspt As Double, ByVal MyU As Integer) As Double
        Dim esoil As Double
        esoil = (18 + 0.75 * Nspt) * 1000
        If MyU <> 2 Then
            esoil = esoil * UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
        End If
        Soil_EST_E_DApollonia1970 = Math.Round(esoil, 1)
    End Function
    ''' <summary>
    ''' Computes 1.2(N + 6)·1000; for example, N 10 gives 19200 before unit conversion.
    ''' </summary>
    Public Function Soil_EST_E_BowlesSandGravel1(ByRef Nspt As Double, ByVal MyU As Integer) As Double
        Dim esoil As Double
        esoil = (1.2 * (Nspt + 6) * 1000)   ' Kpa '[Bowles (1996) quoting Schmertmate (1970)]
        If MyU <> 2 Then
            esoil = esoil * UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
        End If
        Soil_EST_E_BowlesSandGravel1 = Math.Round(esoil, 1)
    End Function
    ''' <summary>
    ''' Computes 350N without the factor of 1000 used in the other estimates; for example, N 40
    ''' gives 14000.
    ''' </summary>
    Public Function Soil_EST_E_Mudstone(ByRef Nspt As Double, ByVal MyU As Integer) As Double
        Dim esoil As Double
        esoil = (350 * Nspt)   ' Kpa '([Bowles (1996) from Bazaraa (1969)].
        If MyU <> 2 Then
            esoil = esoil * UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
        End If
        Soil_EST_E_Mudstone = Math.Round(esoil, 1)
    End Function
    Public Function Soil_EST_E_BowlesSandGravel2(ByRef Nspt As Double, ByVal MyU As Integer) As Double
        Dim esoil As Double
        ' At N = 15 the formula adds 2 inside the bracket, so the result jumps from 12000 at N 14
        ' to 14600 at N 15.
        If Nspt < 15 Then
            esoil = (0.6 * (Nspt + 6) * 1000)   ' Kpa '(Bowles (1996) quoting Den't (1969))
        Else
            esoil = ((0.6 * (Nspt + 6) + 2) * 1000)
        End If
        If MyU <> 2 Then
            esoil = esoil * UnitConvert(1).SectionModulus / UnitConvert(MyU - 1).SectionModulus
        End If
        Soil_EST_E_BowlesSandGravel2 = Math.Round(esoil, 1)
    End Function

#End Region


End Module
