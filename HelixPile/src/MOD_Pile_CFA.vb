''' <summary>
''' Computes design factors for drilled piles: a clay adhesion factor, a clay tip bearing factor Nc,
''' sand and silt beta and K side-friction coefficients, and N60-based unit side friction and tip
''' bearing. Overloads that take a ProjectInfo2 adjust units first, either converting depth between
''' feet and meters or rescaling a base constant by a ratio of UnitConvert SectionModulus factors.
''' They then delegate to a unit-free overload, so callers pass values already in the project's unit
''' system.
''' </summary>
Module MOD_Pile_CFA

    Public Class FHWA_CFA_Methods
        ''' <summary>
        ''' The 2.12 reference pressure belongs to unit system 1; any other system rescales it by
        ''' UnitConvert(0) over UnitConvert(UnitSystem-1).
        ''' </summary>
        Public Function FHWA_adhesion_alpha(ByRef Su As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Pa As Double = 2.12
            If MyI.UnitSystem <> 1 Then Pa = Pa * UnitConvert(0).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus
            Return FHWA_adhesion_alpha(Su, Pa)
        End Function
        ''' <summary>
        ''' Alpha is 0.55 up to Su/Pa = 1.5, 0.45 above 2.5, and linear in between; for example,
        ''' Su/Pa = 2.0 gives 0.55 - 0.1 × 0.5 = 0.50.
        ''' </summary>
        Public Function FHWA_adhesion_alpha(ByRef Su As Double, ByRef Pa As Double) As Double
            FHWA_adhesion_alpha = 0.55
            Dim X As Double = Su / Pa
            If X <= 1.5 Then
                FHWA_adhesion_alpha = 0.55
            ElseIf X > 2.5 Then
                FHWA_adhesion_alpha = 0.45
            Else
                FHWA_adhesion_alpha = 0.55 - (0.1 * (X - 1.5)) / (2.5 - 1.5)
                FHWA_adhesion_alpha = Math.Max(FHWA_adhesion_alpha, 0.45)
            End If
        End Function

        'this is stored in kPa
        Public Function FHWA_Nc(ByRef EsAVE As Double, ByRef SuAVE As Double, ByRef RAT_LbyD As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            ' Unlike the adhesion overload, the 101 base belongs to unit system 2, so scaling
            ' starts from UnitConvert(1).
            Dim Pa As Double = 101.0#
            If MyI.UnitSystem <> 2 Then Pa = Pa * UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus
            Return FHWA_Nc(EsAVE, SuAVE, RAT_LbyD, Pa)
        End Function
        ''' <summary>
        ''' Nc stays 9 unless 0 &lt; Su/Pa &lt; 2, where it becomes (4/3)(ln(Es/(3Su)) + 1); for
        ''' example, Es/Su = 300 gives (4/3)(ln 100 + 1) ≈ 7.47.
        ''' </summary>
        Public Function FHWA_Nc(ByRef EsAVE As Double, ByRef SuAVE As Double, ByRef RAT_LbyD As Double, ByRef Pa As Double) As Double
            FHWA_Nc = 9.0#
            Dim X As Double = SuAVE / Pa
            If RAT_LbyD >= 3.0# Then
                If SuAVE / Pa < 2.0# And SuAVE > 0.0# Then
                    Dim ZLOG As Double = EsAVE / (3 * SuAVE)
                    FHWA_Nc = (4 / 3) * (Math.Log(ZLOG) + 1.0#)
                End If
            Else
                If SuAVE / Pa < 2.0# And SuAVE > 0.0# Then
                    Dim ZLOG As Double = EsAVE / (3 * SuAVE)
                    FHWA_Nc = (4 / 3) * (Math.Log(ZLOG) + 1.0#)
                End If
                ' Shallow embedment reduces the value; at L/D = 3 the factor (2/3)(1 + 0.5) is
                ' exactly 1, so both branches meet, while L/D = 1.5 turns 9 into 7.5.
                FHWA_Nc = FHWA_Nc * (2 / 3) * (1.0# + RAT_LbyD / 6.0#)
            End If
        End Function


        ''' <summary>
        ''' Depth must be in feet for the formula, so unit systems above 1 convert from meters. For
        ''' example, z = 25 ft with N60 ≥ 15 gives 1.5 - 0.675 = 0.825, and N60 = 10 scales that to
        ''' 0.55. The result is then clamped to the range 0.25 to 1.2.
        ''' </summary>
        Public Function FHWA_Bsands_Nspt(ByRef N60 As Double, ByRef Z As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim mZ As Double = Z
            If MyI.UnitSystem > 1 Then mZ = mZ * 3.280839895013123#
            If N60 >= 15.0# Then
                FHWA_Bsands_Nspt = 1.5 - 0.135 * mZ ^ 0.5
            Else
                FHWA_Bsands_Nspt = (N60 / 15.0#) * (1.5 - 0.135 * mZ ^ 0.5)
            End If
            FHWA_Bsands_Nspt = Math.Max(FHWA_Bsands_Nspt, 0.25)
            FHWA_Bsands_Nspt = Math.Min(FHWA_Bsands_Nspt, 1.2)
        End Function
        Public Function FHWA_Ksands_Nspt(ByRef N60 As Double, ByRef Z As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef FR As Double) As Double
            ' Math.Tan works in radians, so FR must already be in radians here.
            Return FHWA_Bsands_Nspt(N60, Z, MyI) / Math.Tan(FR)
        End Function


        ''' <summary>
        ''' IsRad tells whether the layer's FrictionAngle is in radians; otherwise it is converted
        ''' from degrees.
        ''' </summary>
        Public Function FHWA_KsandsSilts_Alt(ByRef MySL As EarthPressure.SoilLayer2, ByRef MyDepth As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MySVE As Double, ByRef IsRad As Boolean)
            Dim mBetaZ As Double = FHWA_BsandsSilts_Alt(MySL, MyDepth, MyI, MySVE)
            If IsRad Then
                FHWA_KsandsSilts_Alt = mBetaZ / Math.Tan(MySL.FrictionAngle)
            Else
                FHWA_KsandsSilts_Alt = mBetaZ / Math.Tan(MySL.FrictionAngle * Math.PI / 180.0#)
            End If
        End Function

        ''' <summary>
        ''' Unit system 1 converts feet to meters and caps at 4, system 2 caps at 200, and higher
        ''' systems rescale the system 2 cap. The cap limits beta × σ'v: for beta 1.0 and σ'v 250 in
        ''' system 2, beta drops to 0.8. A σ'v of zero never triggers the cap, so no division by
        ''' zero occurs.
        ''' </summary>
        Public Function FHWA_BsandsSilts_Alt(ByRef MySL As EarthPressure.SoilLayer2, ByRef MyDepth As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MySVE As Double)
            Dim mZ As Double = MyDepth
            Dim Bmax As Double = 200.0#
            If MyI.UnitSystem = 1 Then
                mZ = MyDepth * 0.3048
                Bmax = 4
            End If
            If MyI.UnitSystem > 2 Then Bmax = Bmax * UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus
            FHWA_BsandsSilts_Alt = FHWA_BsandsSilts_Alt(MySL, mZ)
            If FHWA_BsandsSilts_Alt * MySVE > Bmax Then FHWA_BsandsSilts_Alt = Bmax / MySVE
        End Function
        ''' <summary>
        ''' SoilType 2 uses 2.27 z^-0.67 and every other type uses 10.72 z^-1.3, with z in meters.
        ''' For example, z = 4 m gives about 1.77 for the default curve. At z = 0 the power is
        ''' infinite and the clamp returns 2.5.
        ''' </summary>
        Public Function FHWA_BsandsSilts_Alt(ByRef MySL As EarthPressure.SoilLayer2, ByRef MyDepthMeters As Double) As Double
            FHWA_BsandsSilts_Alt = 10.72 * MyDepthMeters ^ -1.3
            If MySL.SoilType = 2 Then FHWA_BsandsSilts_Alt = 2.27 * MyDepthMeters ^ -0.67
            FHWA_BsandsSilts_Alt = Math.Max(0.2, FHWA_BsandsSilts_Alt)
            FHWA_BsandsSilts_Alt = Math.Min(2.5, FHWA_BsandsSilts_Alt)
        End Function

        ''' <summary>
        ''' For SoilType 0 or 2 with positive σ'v, K is back-calculated from fs = K σ'v tan δ and
        ''' capped at Rankine Kp. Any other case returns Ko_Initial unchanged.
        ''' </summary>
        Public Function FHWA_DDpiles_KsandsSilts_n60(ByRef N60 As Double, ByRef MySL As EarthPressure.SoilLayer2, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Ko_Initial As Double, ByRef MySVE As Double, ByRef IsRAD As Boolean) As Double
            Dim mKso As Double = Ko_Initial
            If (MySL.SoilType = 0 Or MySL.SoilType = 2) Then
                Dim fs_kpa As Double = FHWA_DDpiles_fs_N60_SandsSilts(N60, MyI, MySL.PercentFines, MySL.SoilType, MySL.WellGradedPercent)
                If MySVE > 0 Then
                    Dim DELTA As Double = MySL.FrictionAngle : If IsRAD = False Then DELTA = DELTA * Math.PI / 180.0#
                    mKso = fs_kpa / (Math.Tan(DELTA) * MySVE)
                    mKso = Math.Min(mKso, MODsoils.Rankine_Kp(DELTA, True))
                End If
            End If
            Return mKso
        End Function

        ''' <summary>
        ''' The result is min(0.1·N60 + a, c) with N60 capped at 50. With more than 10% fines, a is
        ''' 0 and c is 4.4. Otherwise WellGradedPercent, clamped to 0 to 100, scales a from 0 to 1
        ''' and c from 3.4 to 4.4. For example, 50% well graded with N60 = 30 gives min(3.5, 3.9) =
        ''' 3.5.
        ''' </summary>
        Public Function FHWA_DDpiles_fs_N60_SandsSilts(ByRef N60 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef PercentFines As Double, ByRef SOIL_TYPE As Integer, ByRef WellGradedPercent As Double) As Double
            Dim a As Double = 1.0#
            Dim b As Double = 0.1
            Dim c As Double = 4.4
            Dim n60_1 As Double = Math.Min(N60, 50.0#)
            If PercentFines > 10.0# Then
                a = 0.0#
            Else
                a = a * Math.Min(Math.Max(WellGradedPercent, 0.0#) / 100.0#, 1.0#)
                c = 3.4 + Math.Min(Math.Max(WellGradedPercent, 0.0#) / 100.0#, 1.0#) * (4.4 - 3.4)
            End If
            If MyI.UnitSystem > 1 Then
                Dim r As Double = UnitConvert(0).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus
                b = b * r : c = c * r : a = a * r
            End If
            Return Math.Min(b * n60_1 + a, c)
        End Function


        Public Function FHWA_DDpiles_Qbearing_N60_SandsSilts(ByRef N60 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MySL As EarthPressure.SoilLayer2) As Double
            Return FHWA_DDpiles_Qbearing_N60_SandsSilts(N60, MyI, MySL.PercentFines, MySL.SoilType, MySL.WellGradedPercent)
        End Function
        ''' <summary>
        ''' Uses the same scheme as the side-friction overload but with a = 28, b = 0.38 and c from
        ''' 150 to 178; for example, N60 = 20 with 0% well graded and at most 10% fines gives 7.6.
        ''' </summary>
        Public Function FHWA_DDpiles_Qbearing_N60_SandsSilts(ByRef N60 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef PercentFines As Double, ByRef SOIL_TYPE As Integer, ByRef WellGradedPercent As Double) As Double
            Dim a As Double = 28.0#
            Dim b As Double = 0.38
            Dim c As Double = 178.0#
            Dim n60_1 As Double = Math.Min(N60, 50.0#)
            If PercentFines > 10.0# Then
                a = 0.0#
            Else
                a = a * Math.Min(Math.Max(WellGradedPercent, 0.0#) / 100.0#, 1.0#)
                c = 150.0# + Math.Min(Math.Max(WellGradedPercent, 0.0#) / 100.0#, 1.0#) * (178.0# - 150.0#)
            End If

            If MyI.UnitSystem > 1 Then
                Dim r As Double = UnitConvert(0).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus
                b = b * r : c = c * r : a = a * r
            End If

            Return Math.Min(b * n60_1 + a, c)
        End Function
    End Class
End Module
