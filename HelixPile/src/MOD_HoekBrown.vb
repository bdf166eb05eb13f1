' Converts Hoek-Brown rock parameters into a shear strength, or into an equivalent Mohr-Coulomb
' friction angle and cohesion, for a layer. RockStrengthModel picks the parameter set. Model 1
' takes m and s from DilationAngle and FactorJ with exponent 0.5, model 2 derives them from GSI
' with a split at GSI 25, and model 3 uses mb_HB_2002, s_HB_2002 and a_HB_2002. Strength comes
' from the closed form (factorH then PHIi_EQ17) or from a damped search for sigma3 (return_s3)
' followed by return_tFromS3, with the closed form as the fallback when the search gives NaN.
' Friction angles are in radians, and the Sub members return results through ByRef arguments.
Imports System.Math
Module MOD_HoekBrown
Public Class HoekBrownConverter

    ''' <summary>
    ''' Layer-level entry point. It passes the layer's DilationAngle and FactorJ in the m and s
    ''' positions, so model 1 reads its constants straight from those two fields.
    ''' </summary>
    Public Shared Function ReturnShearStrength(ByRef MySL As EarthPressure.SoilLayer2, ByRef sigmaNeff As Double) As Double
        'from tHE RocK soil, calculates return mapping on the
        'rock strength model reurns with hoek brown
        'calculates tan phi and cohesion of the sl class
        Return ReturnShearStrengthBase(MySL.RockQu, MySL.DilationAngle, MySL.FactorJ, sigmaNeff, MySL.GeologicalStrengthIndex, MySL.RockStrengthModel, MySL.HoekBrownMi, MySL.HoekBrownDisturbance)
    End Function
    ''' <summary>
    ''' Returns the shear strength on a plane with effective normal stress sigmaNeff, using the
    ''' parameter set chosen by EQ_TYPE. Any EQ_TYPE other than 1, 2 or 3 gives 0.
    ''' </summary>
    Public Shared Function ReturnShearStrengthBase _
        (ByRef qu As Double, ByRef m As Double, ByRef s As Double, _
         ByRef sigmaNeff As Double, _
         ByRef GSI As Double, ByRef EQ_TYPE As Integer, _
         ByRef mi As Double, ByRef d_hb As Double) As Double

        Dim h As Double
        Dim a, b, temp As Double
      
        Select Case EQ_TYPE
            Case 1  'generalized E17
                Return ReturnShearStrengthBase_17(qu, m, s, sigmaNeff)
            Case 2  '2000 LIM2 paper
                Dim pm, TOL As Double
                TOL = 0.03
                ' Above GSI 25 the exponent stays 0.5 and s is nonzero. For example, GSI 100 gives
                ' s = 1 and b = mi.
                If GSI > 25 Then
                    a = Exp((GSI - 100.0) / 9.0)
                    b = mi * Exp((GSI - 100.0) / 28.0)
                    temp = ReturnShearStrengthIteration(qu, sigmaNeff, 0.5, b, a, TOL)
                    ' The iteration gives NaN when mb*sigma3/sci + s goes negative under a
                    ' fractional power, so the closed form with the same b and a is used instead.
                    If Double.IsNaN(temp) Then
                        temp = ReturnShearStrengthBase_17(qu, b, a, sigmaNeff)
                    End If
                    Return temp
                Else
                    a = 0.0
                    b = mi * Exp((GSI - 100.0) / 28.0)
                    ' For GSI 20 the exponent pm is 0.65 - 0.1 = 0.55.
                    pm = (0.65 - GSI / 200.0)
                    temp = ReturnShearStrengthIteration(qu, sigmaNeff, pm, b, a, TOL)
                    If Double.IsNaN(temp) Then _
                        temp = ReturnShearStrengthBase_17(qu, b, a, sigmaNeff) ^ (pm / 0.5)
                    Return temp
                End If
            Case 3
                Dim pm, TOL As Double

                TOL = 0.03
                'on the slip surface
                b = mb_HB_2002(GSI, d_hb, mi)
                a = s_HB_2002(GSI, d_hb)
                pm = a_HB_2002(GSI)
                temp = ReturnShearStrengthIteration(qu, sigmaNeff, pm, b, a, TOL)
                If Double.IsNaN(temp) Then _
                    temp = ReturnShearStrengthBase_17(qu, b, a, sigmaNeff) ^ (pm / 0.5)
                Return temp
            Case Else
                Return 0.0
        End Select
    End Function
    Public Shared Function ReturnShearStrengthBase_17 _
     (ByRef qu As Double, ByRef m As Double, ByRef s As Double, _
      ByRef sigmaNeff As Double) As Double
        Dim h, h1, phi, phi_m, phi_i As Double

        ' Negative normal stress is clamped to 0 before h is formed, so tension does not lower h
        ' below its value at zero stress.
        h = factorH(Max(sigmaNeff, 0), m, s, qu)
        ' The angle h1 is only real while h^3 > 1. With positive m, s and qu, h stays above 1.
        h1 = (PI / 2 + Atan(1 / Sqrt(h ^ 3 - 1))) / 3
        phi_i = PHIi_EQ17(h, h1)
        ' Shear strength is (cot phi_i - cos phi_i) * m * qu / 8, floored at 0 so a negative
        ' result never leaves this function.
        Return Max(((1 / Tan(phi_i) - Cos(phi_i)) * m * qu) / 8, 0.0)
    End Function
    ''' <summary>
    ''' Repeats the same h and h1 steps as ReturnShearStrengthBase_17 but returns the instantaneous
    ''' friction angle phi_i itself, in radians.
    ''' </summary>
    Public Shared Function ReturnInstantFriction _
     (ByRef qu As Double, ByRef m As Double, ByRef s As Double, _
      ByRef sigmaNeff As Double) As Double
        'returns the instantaneous friction of the rock
        Dim f As Double
        Dim h, h1, phi, phi_m, phi_i As Double

        h = factorH(Max(sigmaNeff, 0), m, s, qu)
        h1 = (PI / 2 + Atan(1 / Sqrt(h ^ 3 - 1))) / 3
        f = PHIi_EQ17(h, h1)
        Return f
    End Function

    Public Shared Function factorH _
                            (ByRef sigmaNeff As Double, _
                             ByRef m As Double, ByRef s As Double, _
                             ByRef qu As Double) As Double
        ' For sigmaNeff 0, m 1, s 1 and qu 1: h = 1 + 16/3 = 6.333. A larger normal stress raises
        ' h linearly.
        Return 1 + (16 * (m * sigmaNeff + s * qu)) / ((3 * m * m * qu))
    End Function

    Public Shared Function PHIi(ByRef h As Double) As Double
        Dim a As Double
        a = 30.0# + 0.33 * Math.Asin(h ^ (-1.5))

        Return Atan(Sqrt(4 * h * (Cos(ToRadians(a))) ^ 2 - 1))
    End Function

    ''' <summary>
    ''' Returns phi_i = atan(1 / sqrt(4h*cos^2(TH1) - 1)), in radians. It is shared by the
    ''' shear-strength and friction routines so both use the same angle.
    ''' </summary>
    Public Shared Function PHIi_EQ17(ByRef h As Double, ByRef TH1 As Double) As Double
        PHIi_EQ17 = Math.Atan(1 / Math.Sqrt(4 * h * (Math.Cos(TH1)) ^ 2 - 1))
    End Function
    ''' <summary>
    ''' Fills tempFR (radians) and tempC for a layer at effective vertical stress svEFF. RockQu is
    ''' divided by LF_SU first, so LF_SU 2 halves the rock strength and LF_SU 0 is not usable.
    ''' Models outside 1 to 3 leave both outputs untouched.
    ''' </summary>
    Public Shared Sub SetFrictionAndCohesion _
                    (ByRef sl As EarthPressure.SoilLayer2, _
                     ByRef svEFF As Double, ByRef LF_SU As Double, _
                     ByRef tempFR As Double, ByRef tempC As Double)

        'this subroutine calculates the friction and cohesion terms
        'and sets them to the soil class input
        Dim tempSU As Double
        Dim tempGSI As Double
        Dim tempa As Double
        Dim tempm_hb As Double, temps_hb As Double
        Select Case sl.RockStrengthModel
            Case 1
                tempSU = sl.RockQu / LF_SU
                tempFR = ReturnInstantFriction(tempSU, sl.DilationAngle, sl.FactorJ, svEFF)
                tempC = HoekBrownConverter.ReturnShearStrengthBase _
                                         (tempSU, sl.DilationAngle, sl.FactorJ, svEFF, sl.GeologicalStrengthIndex, _
                                          sl.RockStrengthModel, sl.HoekBrownMi, sl.HoekBrownDisturbance)
                'push back down to the original shear strength
                tempC = Max(tempC - Tan(tempFR) * svEFF, 0)
            Case 2
                tempSU = sl.RockQu / LF_SU
                'get the friction
                If sl.GeologicalStrengthIndex > 25 Then
                    temps_hb = Exp((sl.GeologicalStrengthIndex - 100.0) / 9.0)
                    tempm_hb = sl.HoekBrownMi * Exp((sl.GeologicalStrengthIndex - 100.0) / 28.0)
                Else
                    temps_hb = 0.0
                    tempm_hb = sl.HoekBrownMi * Exp((sl.GeologicalStrengthIndex - 100.0) / 28.0)
                    tempa = (0.65 - sl.GeologicalStrengthIndex / 200.0)
                End If
                ' Friction here uses the a = 0.5 closed form with the GSI-derived m and s. The
                ' shear strength on the next call recomputes its own constants from the layer.
                tempFR = ReturnInstantFriction(tempSU, tempm_hb, temps_hb, svEFF)
                tempC = HoekBrownConverter.ReturnShearStrengthBase _
                                         (tempSU, sl.DilationAngle, sl.FactorJ, svEFF, sl.GeologicalStrengthIndex, _
                                          sl.RockStrengthModel, sl.HoekBrownMi, sl.HoekBrownDisturbance)
                'push back down to the original shear strength
                tempC = Max(tempC - Tan(tempFR) * svEFF, 0)

            Case 3
                tempSU = sl.RockQu / LF_SU
                'get the friction
                tempm_hb = mb_HB_2002(sl.GeologicalStrengthIndex, sl.HoekBrownDisturbance, sl.HoekBrownMi)
                temps_hb = s_HB_2002(sl.GeologicalStrengthIndex, sl.HoekBrownDisturbance)
                tempa = a_HB_2002(sl.GeologicalStrengthIndex)
                tempFR = ReturnInstantFriction(tempSU, tempm_hb, temps_hb, svEFF)
                tempC = HoekBrownConverter.ReturnShearStrengthBase _
                                            (tempSU, sl.DilationAngle, sl.FactorJ, svEFF, sl.GeologicalStrengthIndex, _
                                             sl.RockStrengthModel, sl.HoekBrownMi, sl.HoekBrownDisturbance)
                'push back down to the original shear strength
                tempC = Max(tempC - Tan(tempFR) * svEFF, 0)
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Exponential in GSI, with a denominator that shrinks as D grows. At D 0 this is
    ''' mi*exp((GSI-100)/28), and at D 1 it becomes mi*exp((GSI-100)/14).
    ''' </summary>
    Public Shared Function mb_HB_2002(ByRef GSI As Double, ByRef D As Double, ByRef mi As Double) As Double
        mb_HB_2002 = mi * Math.Exp((GSI - 100.0#) / (28.0# - 14.0# * D))
    End Function
    Public Shared Function s_HB_2002(ByRef GSI As Double, ByRef D As Double) As Double
        s_HB_2002 = Math.Exp((GSI - 100.0#) / (9.0# - 3.0# * D))
    End Function
    Public Shared Function a_HB_2002(ByRef GSI As Double) As Double
        ' Equals 0.5 at GSI 100. At GSI 25 it is about 0.5 + (0.189 - 0.001)/6 = 0.531, so lower
        ' GSI raises the exponent.
        a_HB_2002 = 0.5# + (1.0# / 6.0#) * (Math.Exp(-GSI / 15.0#) - Math.Exp(-20.0# / 3.0#))
    End Function

    ''' <summary>
    ''' Two-step result: find the sigma3 that matches sneff, then evaluate the shear strength at
    ''' that sigma3 with the same constants.
    ''' </summary>
    Public Shared Function ReturnShearStrengthIteration(ByRef sci As Double, ByRef sneff As Double, ByRef a As Double, ByRef mb As Double, ByRef s As Double, ByRef TOL As Double) As Double
        Dim sigma3 As Double
        sigma3 = return_s3(sci, sneff, a, mb, s, TOL)
        Return return_tFromS3(sci, a, mb, s, sigma3)
    End Function

    ''' <summary>
    ''' Fixed-point search for sigma3. It starts at half of sn and replaces each guess with the mean
    ''' of the old guess and the new estimate, which damps oscillation. It stops when successive
    ''' values agree within TOL times the previous value, and otherwise returns the last estimate
    ''' after 101 passes.
    ''' </summary>
    Public Shared Function return_s3(ByRef sci As Double, ByRef sn As Double, ByRef a As Double, ByRef mb As Double, ByRef s As Double, ByRef TOL As Double) As Double
        Dim s3n_prev As Double
        Dim s3n_next As Double
        Dim SIGN As Double
        Dim i As Integer
        s3n_prev = 0.5 * sn
        SIGN = s3n_prev / sci

        For i = 0 To (100)
            ' return_s3bySciBase returns sigma3 divided by sci, so multiplying by sci brings it
            ' back to stress units.
            s3n_next = return_s3bySciBase(sci, sn, a, mb, s, s3n_prev) * sci
            If VAL_IsWithinTolerance(s3n_next, s3n_prev, Abs(s3n_prev * TOL)) Then
                Return s3n_next
            End If
            s3n_prev = 0.5 * (s3n_prev + s3n_next)
        Next

        Return s3n_next
    End Function


    Public Shared Function return_s3bySciBase(ByRef sci As Double, ByRef sn As Double, ByRef a As Double, ByRef mb As Double, ByRef s As Double, ByRef s3 As Double) As Double
        'from BRINKGREVE, NATEUR ET GEOMECHANICS 2017
        return_s3bySciBase = sn / sci - a * mb * (mb * s3 / sci + s) ^ a / (2 + a * mb * (mb * s3 / sci + s) ^ (a - 1))
    End Function
    Public Shared Function return_tFromS3(ByRef sci As Double, ByRef a As Double, ByRef mb As Double, ByRef s As Double, ByRef s3 As Double) As Double
        'translated in VB.net from matlab
        'expression of the shear strength 
        return_tFromS3 = sci * (mb * s3 / sci + s) ^ a * Sqrt(1 + a * mb * (mb * s3 / sci + s) ^ (a - 1)) / (2 + a * mb * (mb * s3 / sci + s) ^ (a - 1))
    End Function


    Public Shared Sub SetMohrCoulombFromS3 _
                    (ByRef FR As Double, ByRef c As Double, _
                     ByRef sn As Double, ByRef MySL As EarthPressure.SoilLayer2)
        'after shear strenth
        Dim a As Double = 0.5
        Dim mb, s, sci As Double
        Dim mi As Double

        mi = MySL.HoekBrownMi
        'sets the mohr coulomb eq given 's3/sci'
        s = MySL.FactorJ
        mb = MySL.DilationAngle
        Select Case MySL.RockStrengthModel
            Case 2  'HB 2000
                If MySL.GeologicalStrengthIndex > 25 Then
                    s = Exp((MySL.GeologicalStrengthIndex - 100.0) / 9.0)
                    mb = MySL.HoekBrownMi * Exp((MySL.GeologicalStrengthIndex - 100.0) / 28.0)
                Else
                    s = 0.0
                    mb = mi * Exp((MySL.GeologicalStrengthIndex - 100.0) / 28.0)
                    'overwrite a
                    a = (0.65 - MySL.GeologicalStrengthIndex / 200.0)
                End If

            Case 3
                mb = mb_HB_2002(MySL.GeologicalStrengthIndex, MySL.HoekBrownDisturbance, mi)
                s = s_HB_2002(MySL.GeologicalStrengthIndex, MySL.HoekBrownDisturbance)
                a = a_HB_2002(MySL.GeologicalStrengthIndex)
        End Select

        ' sci here is the layer's IntactStrength, not RockQu as in SetFrictionAndCohesion.
        SetMohrCoulombFromS3(FR, c, a, mb, s, MySL.IntactStrength, sn, MySL.HoekBrownMi)
    End Sub
    Public Shared Sub SetMohrCoulombFromS3 _
                     (ByRef FR As Double, ByRef c As Double, _
                      ByRef a As Double, ByRef mb As Double, ByRef s As Double, ByRef sci As Double, _
                      ByRef sn As Double, ByRef mi As Double)

        Dim TOL As Double = 0.03
        Dim s3n As Double
        Dim tensionexcess As Double
        Dim factor As Double

        ' Solves for sigma3 first, so the Mohr-Coulomb fit is taken at the stress level that
        ' matches sn.
        s3n = return_s3(sci, sn, a, mb, s, TOL)

        If s3n >= 0 Then
            SetMohrCoulomb(FR, c, a, mb, s, sci, Max(s3n / sci, 0))
            'no switch back to mohr or null cohesion was sent 
            If c >= 0 Then Exit Sub
            c = c
        Else
            'we are in tension
            SetMohrCoulomb(FR, c, a, mb, s, sci, 0)
            'setting the definite tensile strength of the rock
            '/4.0 *sig_m and add the value to the strength
            tensionexcess = sci / (0.81 * mi + 7.0) * mb / mi
            factor = Max(tensionexcess + s3n, 0)
            factor = factor / tensionexcess

            ' Cohesion and tan(friction) are both scaled by factor squared. For example, t 10 and
            ' sigma3 -5 give factor 0.5, which scales both by 0.25.
            c = c * (factor) ^ 2
            FR = Atan(Tan(FR) * factor ^ 2)
        End If

        Exit Sub


    End Sub
    ''' <summary>
    ''' Same fit as SetMohrCoulombFromS3, but sigma3 comes from the slope expression driven by
    ''' gammaH. The tension cut-off here has no mb/mi term.
    ''' </summary>
    Public Shared Sub SetMohrCoulombForSlopeBishop _
                      (ByRef FR As Double, ByRef c As Double, _
                       ByRef a As Double, ByRef mb As Double, ByRef s As Double, ByRef sci As Double, _
                       ByRef gammaH As Double, _
                       ByRef mi As Double)

        Dim s3n As Double
        Dim tensionexcess As Double
        Dim factor As Double
        Dim sntens As Double


        tensionexcess = sci / (0.81 * mi + 7.0)


        s3n = ReturnS3_BishopSlopes(sci, mb, a, s, tensionexcess, gammaH)

        If s3n >= 0 Then
            SetMohrCoulomb(FR, c, a, mb, s, sci, Max(s3n / sci, 0))
            'no switch back to mohr or null cohesion was sent 
            If c >= 0 Then Exit Sub
            c = c
        Else
            'we are in tension
            SetMohrCoulomb(FR, c, a, mb, s, sci, 0)
            'setting the definite tensile strength of the rock
            '/4.0 *sig_m and add the value to the strength
            factor = Max(tensionexcess + s3n, 0) / tensionexcess
            c = c * (factor) ^ 2
            FR = Atan(Tan(FR) * factor ^ 2)
        End If
        Exit Sub
    End Sub
    Public Shared Sub SetMohrCoulomb _
                     (ByRef FR As Double, ByRef c As Double, _
                      ByRef a As Double, ByRef mb As Double, ByRef s As Double, ByRef sci As Double, ByRef s3n As Double)

        Dim div As Double

        ' sin(phi) = 6a*mb*k / (2(1+a)(2+a) + 6a*mb*k), where k = (s + mb*s3n)^(a-1). s3n must be
        ' sigma3 divided by sci, not a stress.
        div = 6 * a * mb * (s + mb * s3n) ^ (a - 1) / (2 * (1 + a) * (2 + a) + 6 * a * mb * (s + mb * s3n) ^ (a - 1))

        FR = Asin(div)
        ' Worked case with a 0.5, mb 1, s 1 and s3n 0. It gives FR = asin(3/10.5), about 16.6
        ' degrees, and c = sci*2/(3.75*sqrt(1.8)), about 0.40*sci.
        c = sci * ((1 + 2 * a) * s + (1 - a) * mb * s3n) * (s + mb * s3n) ^ (a - 1) / ((1 + a) * (2 + a) * Sqrt(1 + 6 * a * mb * (s + mb * s3n) ^ (a - 1) / ((1 + a) * (2 + a))))


    End Sub

    ''' <summary>
    ''' Gives the exponent for each strength model. Model 4 shares model 3's expression, and model 1
    ''' or any unlisted model gets 0.5.
    ''' </summary>
    Public Shared Function Return_ahb(ByRef EQ_TYPE As Integer, ByRef GSI As Double) As Double
        Dim pm As Double = 0.5

        Select Case EQ_TYPE
            Case 1  'generalized E17
                Return 0.5
            Case 2  '2000 LIM2 paper
                If GSI > 25 Then
                    Return 0.5
                Else
                    Return (0.65 - GSI / 200.0)
                End If

            Case 3
                Return a_HB_2002(GSI)
            Case 4
                Return a_HB_2002(GSI)
        End Select
        Return pm
    End Function
    Public Shared Function setTensileResistance _
                        (ByRef mi As Double, _
                         ByRef sci As Double,
                         ByRef s3 As Double, _
                         ByRef s As Double, _
                         ByRef a_hb As Double) As Double

        Dim tensionexcess As Double
        'setting the definite tensile strength of the rock
        '/4.0 *sig_m and add the value to the strength
        Dim tempTension As Double
        Dim mb As Double
        Dim AAA, BBB, CCC As Double
        ' t is the same tension cut-off used in the Mohr-Coulomb fits. mb below is a local value
        ' built from sci/t, not a layer parameter.
        tensionexcess = sci / (0.81 * mi + 7.0)


        mb = Sqrt(sci / tensionexcess + 1)
        AAA = 2 * (mb - 1) ^ 2
        ' In VB, / always divides as Double, so 1 / 2 is 0.5 here and not 0.
        BBB = 1 / 2 * mb - 1 / 2
        BBB = BBB ^ 2 - 1
        tempTension = s3 + sci * (mi * s3 / sci + s) ^ a_hb
        CCC = mb * (mb - 2) * s3
        ' A NaN from a negative base under the fractional power is treated as zero strength, so
        ' the comparison below still picks a branch.
        If Double.IsNaN(tempTension) Then
            tempTension = 0
        End If
        If (CCC * s3 + tempTension <= 0) Then
            Return 1 / 2 * (s3 - tempTension)
        Else
            Return 1 / 2 * (s3 _
                   - 1 / 2 * AAA * tensionexcess _
                   + 1 / 2 * Math.Sqrt((AAA * tensionexcess - 2 * s3) ^ 2 _
                                       - 4 * (s3 ^ 2 + AAA * tensionexcess * s3 + 2 * AAA * BBB * tensionexcess ^ 2)) _
                   - s3)
        End If
    End Function



    Public Shared Function ReturnS3_BishopSlopes _
                            (ByRef sci As Double, _
                             ByRef mb As Double, ByRef a As Double, ByRef s As Double, _
                             ByRef st As Double, _
                             ByRef gammaH As Double) As Double
        'this is the corresponding "sigma" to use in calculating the m-alpha 
        Dim sigmacm As Double
        ' Zero height returns sigma3 0, which also avoids the division by gammaH below.
        If gammaH = 0 Then Return 0


        sigmacm = returnSigmacm(sci, mb, a, s, st)

        ' sigma3 = 0.72 * sigmacm * (sigmacm/gammaH)^-0.91. A larger gammaH relative to sigmacm
        ' raises sigma3.
        Return (sigmacm * 0.72 * (sigmacm / gammaH) ^ (-0.91))

    End Function

    Public Shared Function returnSigmacm _
                            (ByRef sci As Double, _
                             ByRef mb As Double, ByRef a As Double, ByRef s As Double, _
                             ByRef st As Double) As Double
        ' Rock-mass strength from sci, mb, a and s. For a 0.5, mb 1 and s 1 it gives (5 +
        ' 3.5/sqrt(1.25))/7.5, about 1.084*sci.
        Return sci * (mb + 4 * s - a * (mb - 8 * s) * (mb / 4 + s) ^ (a - 1)) / (2 * (1 + a) * (2 + a))
    End Function


End Class
End Module
