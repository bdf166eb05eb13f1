' Computes drilled-shaft design values from soil and rock layer properties: side-resistance
' factors (alpha, beta, ae), bearing factors and tip or side resistances for clays, sands and
' rock, and normalized load–displacement (P-y) curves for shaft side and tip. Most functions take
' a ProjectInfo2 whose UnitSystem decides how each hard-wired constant, written for one reference
' unit system, is rescaled through UnitConvert or the ModMain convertors before use. Table factors
' are built as paired arrays and read with Find_VALatX, and several functions chain: FHWA_Rock_Fsn
' calls FHWA_Rock_ae, FHWA_1999_RockQside goes through FHWA_1999_Rock_Em_Ei then FHWA_1999_RockAe,
' and the rock cap combines the S and m tables with the Canadian check. The curve selectors read
' SoilType, FrictionAngle, Cohesion and PercentGravel from a SoilLayer2 to pick a fixed curve
' shape, then scale it by diameter and peak resistance; no state is kept between calls.
Option Strict Off
Option Explicit On

Module MOD_Pile_DRILLED

    ''' <summary> Soil type codes as the soil layers hold them (0 sand, 1 clay, 2 silt, 3 gravel, 5 rock). </summary>
    Public Enum ESoilType
        soilSAND = 0
        soilDefinedCLAY = 1
        soilSILT = 2
        soilGRAVEL = 3
        soilBedrock = 5
    End Enum

    ''' <summary>
    ''' Holds only constants and calculation methods with no fields; the instance methods need an
    ''' object, while the Shared curve builders and FHWA_1999_qsMaxSands can be called on the class
    ''' itself.
    ''' </summary>
    Public Class FHWA_DRILLED_PILE_METHODS

        ''' <summary>
        ''' Joint-condition codes tested in FHWA_1999_qMax_Rock_IGM_Cohesive: 0 uses the 2.5 qu rule
        ''' when RQD is 70 to 100, 1 uses the power-law rule, and 2 goes straight to the S/m
        ''' expression.
        ''' </summary>
        Public Const JointCondition_MassiveRock As Integer = 0
        Public Const JointCondition_HorizontalClosed As Integer = 1
        Public Const JointCondition_JointedRandom As Integer = 2

        ''' <summary>
        ''' Rock-type codes pick the column of the m table in FHWA_1999_rockFactor_m; they do not
        ''' affect S.
        ''' </summary>
        Public Const RockType_A As Integer = 0
        Public Const RockType_B As Integer = 1
        Public Const RockType_C As Integer = 2
        Public Const RockType_D As Integer = 3
        Public Const RockType_E As Integer = 4

        ''' <summary>
        ''' Rock-quality codes pick the row of both the S and m tables; a code outside 0 to 5 gives
        ''' S = 0 and m = 1e-10.
        ''' </summary>
        Public Const RockQuality_Excellent As Integer = 0
        Public Const RockQuality_VeryGood As Integer = 1
        Public Const RockQuality_Good As Integer = 2
        Public Const RockQuality_Fair As Integer = 3
        Public Const RockQuality_Poor As Integer = 4
        Public Const RockQuality_VeryPoor As Integer = 5

        '================================================================================================================
        ' General FHWA methods
        '================================================================================================================

        Public Function FHWA_adhesion_alpha(ByRef Su As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            ' Pa is a reference pressure of 100 in unit system 2; any other system rescales it by
            ' the ratio of UnitConvert(1) to that system's SectionModulus factor, so Su and Pa
            ' share units when the overload below forms Su/Pa.
            Dim Pa As Double = 100.0
            If MyI.UnitSystem <> 2 Then
                Pa *= (UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus)
            End If

            Return FHWA_adhesion_alpha(Su, Pa)
        End Function

        '==================================================================================================
        ' Determine adhesion factor for a shaft in clay
        '==================================================================================================
        Public Function FHWA_adhesion_alpha(ByRef Su As Double,
                                            ByRef Pa As Double) As Double

            Dim alpha As Double
            Dim RatSuByPatm As Double

            alpha = 0.55
            RatSuByPatm = Su / Pa

            ' alpha follows Su/Pa: 0.55 up to 1.5, 0.45 above 2.5, and a straight line between
            ' that drops 0.1 per unit of ratio, e.g. Su/Pa = 2.0 gives 0.55 − 0.1 × 0.5 = 0.50;
            ' the Max keeps the ramp from going below the upper-branch value.
            If RatSuByPatm <= 1.5 Then
                alpha = 0.55
            ElseIf RatSuByPatm > 2.5 Then
                alpha = 0.45
            Else
                alpha = 0.55 - (0.1) * (RatSuByPatm - 1.5) / (1)
                alpha = System.Math.Max(alpha, 0.45)
            End If
            Return alpha
        End Function

        '==================================================================================================
        ' Determine Nc based on FHWA
        '==================================================================================================
        Public Function FHWA_Nc(ByRef EsAVE As Double,
                                ByRef SuAVE As Double,
                                ByRef RAT_LbyD As Double,
                                ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            ' Same reference-pressure rescaling as the alpha wrapper, so the Su/Pa test in the Pa
            ' overload compares values in like units.
            Dim Pa As Double = 100.0
            If MyI.UnitSystem <> 2 Then
                Pa *= (UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus)
            End If

            Return FHWA_Nc(EsAVE, SuAVE, RAT_LbyD, Pa)
        End Function

        '==================================================================================================
        ' Determine Nc based on FHWA
        '==================================================================================================
        Public Function FHWA_Nc(ByRef EsAVE As Double,
                                ByRef SuAVE As Double,
                                ByRef RAT_LbyD As Double,
                                ByRef Pa As Double) As Double

            Dim ki As Double, Nc As Double
            Dim RatSuByPatm As Double
            ' Nc stays 9 whenever Su/Pa is 2 or more or Su is not positive; the Su > 0 test also
            ' keeps the division by 3 Su off zero.
            Nc = 9.0
            RatSuByPatm = SuAVE / Pa

            If RAT_LbyD >= 3 Then
                If ((SuAVE / Pa) < 2 And SuAVE > 0) Then 'EsAVE / SuAVE can't be < 3
                    ' Nc = 4/3 (ln ki + 1) with ki = Es/(3 Su); for example Es/Su = 300 gives ki =
                    ' 100, ln 100 ≈ 4.605, so Nc ≈ 7.47.
                    ki = EsAVE / (3.0 * SuAVE)
                    Nc = 4.0 / 3.0 * (Math.Log(ki) + 1.0)
                End If
            Else
                If ((SuAVE / Pa) < 2 And SuAVE > 0) Then
                    ki = EsAVE / (3.0 * SuAVE)
                    Nc = 4.0 / 3.0 * (Math.Log(ki) + 1.0)
                End If
                ' Bases with L/D below 3 scale Nc by (2/3)(1 + L/(6D)), which equals 1 at L/D = 3
                ' so the two branches meet there; L/D = 1.5 gives 0.667 × 1.25 ≈ 0.833, turning Nc
                ' = 9 into 7.5. In VB, 2 / 3 is floating division, not integer.
                Nc *= ((2 / 3) * (1 + RAT_LbyD / 6))
            End If
            Return Nc
        End Function
        Public Function FHWA_Rock_Fsn(ByRef Qu As Double,
                                       ByRef Cfactor As Double,
                                       ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            'pag A-54
            Dim qp As Double
            Dim fsn As Double
            ' qp is 100 in system 2, rescaled like Pa above; fsn = qp C sqrt(Qu/qp), so Qu = 400,
            ' qp = 100 and C = 0.65 give 100 × 0.65 × 2 = 130 in the units of Qu.
            qp = 100.0
            If MyI.UnitSystem <> 2 Then
                qp *= (UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus)
            End If
            fsn = qp * Cfactor * Math.Sqrt(Qu / qp)

            Return fsn
        End Function
        Public Function FHWA_Rock_Fsn(ByRef Qu As Double,
                                      ByRef Cfactor As Double,
                                      ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                      RQD As Double,
                                      ByRef JointsOpenB As Boolean) As Double

            Dim fsn As Double
            Dim ae As Double
            ' Starts from the basic fsn and multiplies it by the ae reduction read from RQD and
            ' the joint state.
            fsn = FHWA_Rock_Fsn(Qu, Cfactor, MyI)

            ae = FHWA_Rock_ae(RQD, JointsOpenB)
            fsn *= ae
            Return fsn
        End Function
        Public Function FHWA_Rock_ae(ByVal RQD As Double,
                                     ByVal JointsOpen As Boolean) As Double

            Dim ae As Double
            Dim ae_Table() As Double
            Dim RQD_Table() As Double
            ' Both tables have six entries indexed alike; RQD_Table must stay ascending and paired
            ' with ae_Table for the lookup.
            ReDim ae_Table(5), RQD_Table(5)

            Dim Ae_Case1 As Double = 0.85
            Dim Ae_Case2 As Double = 1.0

            RQD_Table(0) = 0.0
            RQD_Table(1) = 20.0
            RQD_Table(2) = 30.0
            RQD_Table(3) = 50.0
            RQD_Table(4) = 70.0
            RQD_Table(5) = 100.0

            ' Open joints level off at 0.55 from RQD 50 to 70 and end at 0.85, while closed joints
            ' rise to 0.85 at RQD 70 and 1.0 at 100; both start at 0 for RQD 0.
            If JointsOpen Then
                ae_Table(0) = 0.0
                ae_Table(1) = 0.45
                ae_Table(2) = 0.5
                ae_Table(3) = 0.55
                ae_Table(4) = 0.55
                ae_Table(5) = Ae_Case1
            Else
                ae_Table(0) = 0.0
                ae_Table(1) = 0.45
                ae_Table(2) = 0.5
                ae_Table(3) = 0.6
                ae_Table(4) = 0.85
                ae_Table(5) = Ae_Case2
            End If
            ' Find_VALatX reads the table at the given RQD and writes the value back through its
            ' fourth argument, ae.
            Call Find_VALatX(RQD_Table, ae_Table, RQD, ae, 0)
            Return ae
        End Function
        Public Function FHWA_IGM_sigmaNByPa(ByRef qU As Double,
                                            ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                            ByRef PHIrc As Double,
                                            ByRef RQD As Double,
                                            ByRef JointsAreOpenB As Boolean,
                                            ByRef gammaConc As Double,
                                            ByRef MyDepth1 As Double) As Double

            Dim di As Double, Pa As Double, gammaW As Double
            Dim DDD1 As Double
            'METHOD FROM FHWA R-635 PAGE 6-10

            di = 40.0
            ' The depth cap di is 40 in system-1 length units; other systems multiply it by
            ' 0.3048, feet to metres, and DDD1 is the smaller of the actual depth and di.
            If MyI.UnitSystem > 1 Then
                di *= 0.3048
            End If
            DDD1 = Math.Min(MyDepth1, di)

            ' Pa and gammaW hold system-1 values; for higher systems both are rescaled by the
            ' ratio between the UnitConvert(0) and UnitConvert(1) factors, SectionModulus for Pa
            ' and Gravity for gammaW.
            Pa = 2.166
            gammaW = 150.0
            If MyI.UnitSystem > 1 Then
                Pa *= UnitConvert(0).SectionModulus / UnitConvert(1).SectionModulus
                gammaW *= UnitConvert(0).Gravity / UnitConvert(1).Gravity
            End If

            ' Returns 0.65 γ z ConvG / Pa with z capped at di; in system 1 at depth 50, z = 40 and
            ' 0.65 × 150 × 40 = 3900, divided by 2.166 gives about 1800.6 times ConvG. Only MyI
            ' and MyDepth1 enter the result.
            Return 0.65 * gammaW * DDD1 * MyI.ConvG / Pa

        End Function
        Public Function FHWA_IGM_Alpha(ByRef qU As Double,
                                       ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                       ByRef PHIrc As Double,
                                       ByRef RQD As Double,
                                       ByRef JointsAreOpenB As Boolean,
                                       ByVal SigmaPBySigmaN As Double) As Double

            Dim ai As Double, Pa As Double, Qa As Double
            Dim ae As Double
            Dim alpha As Double
            Dim Ra As Double
            Dim Hu As Double, bu As Double


            ' Qa is qU rescaled into system-2 stress units, like Pa in the alpha and Nc helpers;
            ' the empirical fit works on ai = Qa/1000, capped at 5.
            Qa = qU
            If MyI.UnitSystem <> 2 Then
                Qa *= UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus
            End If
            ai = 0.001 * Qa
            ai = Math.Min(ai, 5.0)
            ' Ra = Hu ai^bu, with Hu quadratic and bu linear in ai, capped at 0.5; for ai = 1, Hu
            ' = −0.0059 + 0.1023 + 0.0483 = 0.1447 and 1^bu = 1, so Ra = 0.1447.
            Hu = -0.0059 * ai ^ 2.0 + 0.1023 * ai + 0.0483
            bu = -0.0376 * ai - 0.4475
            Ra = Math.Min(Hu * ai ^ bu, 0.5)

            ae = FHWA_Rock_ae(RQD, JointsAreOpenB)
            ' Below RQD 20, ae is forced to zero and so is alpha; at RQD exactly 20 the table
            ' value applies.
            If RQD < 20 Then ae = 0
            ' alpha = Ra ae tan(φrc)/tan(30°); PHIrc goes straight to Math.Tan, so it must be in
            ' radians, and at φrc = 30° with ae = 1 alpha equals Ra.
            FHWA_IGM_Alpha = Ra * ae * Math.Tan(PHIrc) / Math.Tan(Math.PI / 6.0)

        End Function


        '
        ' ==================================================================================================================
        ' SOIL METHODS
        '==================================================================================================================
        Public Function FHWA_1999_qtipClays(ByRef rat_Z_D As Double, ByRef Su As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'qs <= 0.11 Pa an  <3.75
            'qtip<80 t/m^2, <8 Mpa

            Dim Nc As Double
            Dim Su_fhwa1999 As Double, qMax As Double

            ' Nc comes from the 1999 depth rule; for unit systems above 1 a copy of Su is
            ' converted to system-1 units only to test the 0.5 limit, below which Nc drops to 0.67
            ' of its value.
            Nc = FHWA_Nc_1999(rat_Z_D)
            Su_fhwa1999 = Su
            If MyI.UnitSystem > 1 Then
                Su_fhwa1999 *= ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 1)
                If Su_fhwa1999 < 0.5 Then
                    Nc = 0.67 * Nc
                End If
            End If
            qMax = FHWA_1999_quMaxClays(MyI)
            ' Nc × Su uses Su as passed, so the result stays in the caller's units; it is capped
            ' by 80 in system-1 units, rescaled to the active system.
            Return Math.Min(Nc * Su, qMax)
        End Function

        Public Function FHWA_Nc_1999(ByRef rat_Z_D As Double) As Double
            ' Nc = 6(1 + 0.2 z/D), capped at 9, which is reached at z/D = 2.5; z/D = 1 gives 7.2.
            Return Math.Min(6 * (1 + 0.2 * rat_Z_D), 9)
        End Function
        Public Function FHWA_1999_quMaxClays(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            If MyI.UnitSystem = 1 Then
                Return 80.0
            Else
                ' For any system other than 1, 80 is multiplied by the SectionModulus factor of
                ' the convertor from UnitConvert(0) to the active system's entry.
                Return 80.0 * ModMain.DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyI.UnitSystem - 1)).SectionModulus
            End If
        End Function
        Public Function FHWA_1999_TipResistanceSPT(ByRef n60 As Double,
                                    ByRef sigma_v As Double,
                                    ByRef SL As EarthPressure.SoilLayer2,
                                    ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'pag 4-142
            'Empirical method Meyerhoff 1959
            'used by ASSHTO 2008
            'will be used for sands

            Dim PA As Double, Ht_Cu As Double
            Dim qt As Double, N1_60 As Double

            ' −1 marks no result: it is returned when the layer type is not accepted, or in the
            ' high-blow branch when sigma_v is not positive.
            qt = -1.0

            Dim Ok_LegalCalc As Boolean = False
            ' Gravel, sand and bedrock layers are accepted outright, clay only when it has a
            ' friction angle; silt and any other code keep −1.
            Select Case SL.SoilType
                Case ESoilType.soilGRAVEL, ESoilType.soilSAND
                    Ok_LegalCalc = True
                Case ESoilType.soilBedrock
                    Ok_LegalCalc = True

                Case ESoilType.soilDefinedCLAY
                    If SL.FrictionAngle > 0.0 Then Ok_LegalCalc = True

            End Select

            If Ok_LegalCalc Then
                If n60 <= 50 Then

                    ' For N60 up to 50 the tip stress is 1.2 N60 in system-1 units, capped at 60,
                    ' so N60 = 20 gives 24 and N60 = 50 lands on the cap; value and cap are
                    ' converted with the same factor so the cap still holds in other systems.
                    Ht_Cu = 60
                    qt = 1.2 * n60
                    If MyI.UnitSystem > 1 Then
                        qt *= ModMain.DetermineUnitConvertorStress(1, MyI.UnitSystem)
                        Ht_Cu *= ModMain.DetermineUnitConvertorStress(1, MyI.UnitSystem)
                    End If
                    qt = Math.Min(qt, Ht_Cu)
                Else 'page 4-31, 4-183
                    ' Above 50 blows, N60 is capped at 100 and normalized by PA/sigma_v, then qt =
                    ' 0.59 N1_60^0.8 sigma_v; PA is 2.12 in system-1 units converted to the active
                    ' system, so sigma_v is expected in the caller's units.
                    PA = 2.12
                    If MyI.UnitSystem > 1 Then
                        PA *= ModMain.DetermineUnitConvertorStress(1, MyI.UnitSystem)

                    End If
                    If sigma_v > 0.0 Then
                        N1_60 = Math.Min(n60, 100.0) * (PA / sigma_v)
                        qt = 0.59 * N1_60 ^ 0.8 * sigma_v

                    End If
                End If
            End If
            Return qt
        End Function
        Public Function FHWA_1999_RockQside(ByRef RQD As Double,
                               ByRef qu_Rock As Double,
                               ByRef fc As Double,
                               ByRef OPT_JOINTS_OPEN As Boolean,
                               ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            '    Qside = a * C * (Qa / C) ^ .5

            'pag 3-28

            Dim fcRock As Double = fc
            Dim quRock As Double = qu_Rock

            Dim Pa As Double, term2 As Double, ConvF As Double
            Dim qsSeated As Double, qs_adu As Double, qsMax As Double
            Dim Rat_Em_Ei As Double, ae As Double

            ' The seated side resistance chains two tables: RQD and joint state give Em/Ei, and
            ' Em/Ei gives ae.
            Rat_Em_Ei = FHWA_1999_Rock_Em_Ei(RQD, OPT_JOINTS_OPEN)
            ae = FHWA_1999_RockAe(Rat_Em_Ei)

            ' Pa = 2.12 is a system-1 value; for other systems fc (by DensityFactor) and qu (by
            ' SectionModulus) are converted into UnitConvert(0) units to match it, and ConvF =
            ' 1/SectionModulus turns the answer back at the end.
            Pa = 2.12
            ConvF = 1.0
            If MyI.UnitSystem > 1 Then
                Dim ConvU As UnitConversions.UnitConversion
                ConvU = ModMain.DetermineUnitConvertor(UnitConvert(MyI.UnitSystem - 1), UnitConvert(0))
                ConvF = 1 / ConvU.SectionModulus
                fcRock *= ConvU.DensityFactor
                quRock *= ConvU.SectionModulus

            End If

            ' qsMax = 7.8 Pa sqrt(fc/Pa) caps qsSeated = 0.65 ae Pa sqrt(qu/Pa); with qu = 4 Pa
            ' and ae = 1, qsSeated = 1.3 Pa, kept unless fc is below about 0.028 Pa, where 7.8
            ' sqrt(fc/Pa) falls under 1.3.
            qsMax = 7.8 * Pa * (fcRock / Pa) ^ 0.5
            qsSeated = 0.65 * ae * Pa * (quRock / Pa) ^ 0.5

            qsSeated = Math.Min(qsSeated, qsMax)
            ' ConvF is exactly 1 in system 1, so the conversion back runs only for other systems.
            If ConvF <> 1 Then
                qsSeated *= ConvF
            End If

            Return qsSeated

        End Function
        Function FHWA_1999_RockAe(ByRef RAT_Em_Ei As Double) As Double
            Dim TableEi_Em() As Double, TableAE() As Double
            Dim RatEmEi As Double, ae As Double

            ' Both tables rise in Em/Ei from 0.05 to 1.0 and must stay paired index by index; for
            ' example Em/Ei = 0.5 is a table point that returns ae = 0.8.
            ReDim TableEi_Em(4), TableAE(4)
            RatEmEi = Math.Min(RAT_Em_Ei, 1.0)
            RatEmEi = Math.Max(RAT_Em_Ei, 0.05)
            '       Em/Ei         ae
            '      1.00          1.00
            '      0.50          0.80
            '      0.30          0.70
            '      0.1           0.55
            '      0.05          0.45
            TableEi_Em(4) = 1.0 : TableAE(4) = 1.0
            TableEi_Em(3) = 0.5 : TableAE(3) = 0.8
            TableEi_Em(2) = 0.3 : TableAE(2) = 0.7
            TableEi_Em(1) = 0.1 : TableAE(1) = 0.55
            TableEi_Em(0) = 0.05 : TableAE(0) = 0.45

            Call Find_VALatX(TableEi_Em, TableAE, RatEmEi, ae, 0)
            Return ae

        End Function
        Public Function FHWA_1999_Rock_Em_Ei(ByRef RQD As Double,
                                           ByRef OPT_JOINTS_ARE_OPEN As Boolean) As Double
            Dim RatRQD As Double
            Dim TableEm_Ei() As Double
            Dim TableRQD() As Double
            Dim Em_Ei As Double
            ' Five-point Em/Ei tables against RQD: open joints reach only 0.6 at RQD 100 and hold
            ' 0.1 from RQD 50 to 70, while closed joints reach 1.0.
            ReDim TableEm_Ei(4), TableRQD(4)
            RatRQD = Math.Min(RQD, 100)
            RatRQD = Math.Max(RQD, 0)
            'RQD       Em/Ei          Em/Ei
            '       Joints Open      Joint condition closed
            '      100           0.60          1.00
            '      70            0.1           0.70
            '      50            0.1           0.15
            '      20            0.05          0.05
            '      0             0             0

            If OPT_JOINTS_ARE_OPEN Then

                TableRQD(4) = 100 : TableEm_Ei(4) = 0.6
                TableRQD(3) = 70 : TableEm_Ei(3) = 0.1
                TableRQD(2) = 50 : TableEm_Ei(2) = 0.1
                TableRQD(1) = 20 : TableEm_Ei(1) = 0.05
                TableRQD(0) = 0.0 : TableEm_Ei(0) = 0.0


            Else
                TableRQD(4) = 100 : TableEm_Ei(4) = 1.0
                TableRQD(3) = 70 : TableEm_Ei(3) = 0.7
                TableRQD(2) = 50 : TableEm_Ei(2) = 0.15
                TableRQD(1) = 20 : TableEm_Ei(1) = 0.05
                TableRQD(0) = 0.0 : TableEm_Ei(0) = 0.0
            End If

            ' For example, closed joints at RQD 70 give Em/Ei = 0.7, which FHWA_1999_RockAe then
            ' reads between its 0.5 and 1.0 points.
            Call Find_VALatX(TableRQD, TableEm_Ei, RatRQD, Em_Ei, 0)
            Return Em_Ei
        End Function
        Public Function FHWA_1999_BetaSands(ByRef N60 As Double,
                       ByRef depth As Double,
                       ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                       ByRef SOIL_TYPE As Integer,
                       ByRef HAS_CASING As Double, ByVal PERCENT_GRAVEL As Double) As Double

            Dim beta As Double, BetaMax As Double
            Dim z As Double
            ' Depth is floored at zero and, for unit systems above 1, converted from metres to
            ' feet, the unit the beta formulas take.
            z = Math.Max(depth, 0)
            If MyI.UnitSystem > 1 Then
                z *= 3.280839895013123
            End If

            ' With N60 of 15 or more, gravel and sand with at least 15 percent gravel use 2.0 −
            ' 0.06 z^0.75, other soils 1.5 − 0.135 sqrt z; at z = 16 ft gravel gives 2.0 − 0.06 ×
            ' 8 = 1.52 and sand 1.5 − 0.54 = 0.96.
            If N60 >= 15 Then
                If SOIL_TYPE = ESoilType.soilGRAVEL Then
                    beta = 2.0 - 0.06 * z ^ 0.75
                ElseIf SOIL_TYPE = ESoilType.soilSAND Then
                    If PERCENT_GRAVEL >= 15 Then
                        beta = 2.0 - 0.06 * z ^ 0.75
                    Else
                        beta = 1.5 - 0.135 * Math.Sqrt(z)
                    End If
                Else
                    beta = 1.5 - 0.135 * Math.Sqrt(z)
                End If
            Else
                ' With N60 below 15 every soil type uses the sand form scaled by N60/15, so N60 =
                ' 10 at 16 ft gives 0.667 × 0.96 = 0.64.
                beta = (N60 / 15) * (1.5 - 0.135 * Math.Sqrt(z))
            End If

            ' The upper bound is 1.2, raised to 1.8 for gravel; a casing cuts beta to 60 percent
            ' before the bounds, so the 0.25 floor can still lift a cased value.
            BetaMax = 1.2
            If SOIL_TYPE = ESoilType.soilGRAVEL Then
                BetaMax = 1.8
            End If
            If HAS_CASING <> 0 Then
                beta *= 0.6
            End If
            beta = Math.Max(beta, 0.25)
            beta = Math.Min(beta, BetaMax) '3.5.5.2

            Return beta
        End Function
        Public Shared Function FHWA_1999_qsMaxSands(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim qsMax As Double, ConvF As Double
            ' qsMax is 4 in system-1 stress units, rescaled for other systems; being Shared, it
            ' needs no instance.
            qsMax = 4
            If MyI.UnitSystem > 1 Then
                ConvF = ModMain.DetermineUnitConvertorStress(UnitConvert(0), UnitConvert(MyI.UnitSystem - 1))
                qsMax *= ConvF
            End If
            Return qsMax
        End Function
        Public Function FHWA_1999_qMax_Rock_IGM_Cohesive(ByRef RQD As Double,
                                         ByRef qu As Double,
                                         ByRef JointCondition As Integer,
                                         ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                         ByRef RockType As Integer,
                                         ByRef RockQuality As Integer,
                                         ByRef sl As EarthPressure.SoilLayer2,
                                            ByRef PileDiamInchCM As Double,
                                            ByRef DepthSocketL As Double) As Double

            'Using page 3-33 theory
            Dim qs As Double
            Dim conv_q As Double
            ' qs starts at −1 so that any joint case that leaves it unset falls through to the S/m
            ' expression below.
            qs = -1.0
            conv_q = 0.5
            Dim S As Double, m As Double
            Select Case JointCondition
                Case FHWA_DRILLED_PILE_METHODS.JointCondition_MassiveRock
                    ' Massive rock gives 2.5 qu only for RQD from 70 to 100; outside that range qs
                    ' stays −1.
                    If RQD <= 100 And RQD >= 70 Then
                        qs = 2.5 * qu 'pag 3-27
                    End If
                Case FHWA_DRILLED_PILE_METHODS.JointCondition_HorizontalClosed
                    ' qa is converted to system-2 stress units and must be at least 0.5 there; qs
                    ' = 4830 (qa/1000)^0.51 is then computed in system-2 units and converted back,
                    ' and below 0.5 qs stays −1.
                    Dim qa As Double = qu
                    Dim factor As Double = 0.5
                    If MyI.UnitSystem <> 2 Then
                        qa *= ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 2)
                    End If

                    If qa >= factor Then
                        qs = 4830 * ((qa / 1000) ^ 0.51)
                        If MyI.UnitSystem <> 2 Then
                            qs *= ModMain.DetermineUnitConvertorStress(2, MyI.UnitSystem)
                        End If
                    End If

                Case FHWA_DRILLED_PILE_METHODS.JointCondition_JointedRandom
            End Select


            ' Fallback: qs = (sqrt S + sqrt(m sqrt S + S)) qu from the quality and type tables;
            ' excellent type-A rock has S = 1 and m = 7, giving (1 + sqrt 8) qu ≈ 3.83 qu, while
            ' very poor rock has S = 0 and gives 0.
            If qs < 0 Then
                S = FHWA_1999_rockFactor_S(RockQuality)
                m = FHWA_1999_rockFactor_m(RockQuality, RockType)
                qs = (S ^ 0.5 + (m * S ^ 0.5 + S) ^ 0.5) * qu

                ' When the Canadian conditions hold, its result replaces the S/m value; this check
                ' runs only on the fallback path, not after the two joint rules.
                If FHWA_1999_CanadianIsApplicable(RockType, PileDiamInchCM, MyI, sl.RockJoint_Spacing, sl.RockJoint_Thickness) Then
                    qs = FHWA_1999_CanadianFoundationManual(PileDiamInchCM, qu,
                                                                 sl.RockJoint_Spacing,
                                                                 sl.RockJoint_Thickness,
                                                                 DepthSocketL,
                                                                 MyI)
                End If
            End If
            Return qs
        End Function

        ''' <summary>
        ''' No return type is declared, so under Option Strict Off the function returns Object and
        ''' the caller's arithmetic converts it at run time.
        ''' </summary>
        Public Function FHWA_1999_rockFactor_S(ByRef RockQuality As Integer)
            Select Case RockQuality
                Case RockQuality_Excellent
                    Return 1
                Case RockQuality_VeryGood
                    Return 0.1
                Case RockQuality_Good
                    Return 0.04
                Case RockQuality_Fair
                    Return 0.0001
                Case RockQuality_Poor
                    Return 0.00001
                Case RockQuality_VeryPoor
                    Return 0
                Case Else
                    Return 0
            End Select
        End Function
        ''' <summary>
        ''' Same Object return as the S table; an unknown rock type inside a known quality row falls
        ''' out of the inner Select to the default below, as an unknown quality does.
        ''' </summary>
        Public Function FHWA_1999_rockFactor_m(ByRef RockQuality As Integer, ByRef RockType As Integer)
            Select Case RockQuality
                Case RockQuality_Excellent
                    Select Case RockType
                        Case RockType_A
                            Return 7
                        Case RockType_B
                            Return 10
                        Case RockType_C
                            Return 15
                        Case RockType_D
                            Return 17
                        Case RockType_E
                            Return 25
                    End Select
                Case RockQuality_VeryGood
                    Select Case RockType
                        Case RockType_A
                            Return 3.5
                        Case RockType_B
                            Return 5
                        Case RockType_C
                            Return 7.5
                        Case RockType_D
                            Return 8.5
                        Case RockType_E
                            Return 12.5
                    End Select
                Case RockQuality_Good
                    Select Case RockType
                        Case RockType_A
                            Return 0.7
                        Case RockType_B
                            Return 1
                        Case RockType_C
                            Return 1.5
                        Case RockType_D
                            Return 1.7
                        Case RockType_E
                            Return 2.5
                    End Select
                Case RockQuality_Fair
                    Select Case RockType
                        Case RockType_A
                            Return 0.14
                        Case RockType_B
                            Return 0.2
                        Case RockType_C
                            Return 0.3
                        Case RockType_D
                            Return 0.34
                        Case RockType_E
                            Return 0.5
                    End Select
                Case RockQuality_Poor
                    Select Case RockType
                        Case RockType_A
                            Return 0.04
                        Case RockType_B
                            Return 0.05
                        Case RockType_C
                            Return 0.08
                        Case RockType_D
                            Return 0.09
                        Case RockType_E
                            Return 0.13
                    End Select
                Case RockQuality_VeryPoor
                    Select Case RockType
                        Case RockType_A
                            Return 0.07
                        Case RockType_B
                            Return 0.1
                        Case RockType_C
                            Return 0.015
                        Case RockType_D
                            Return 0.017
                        Case RockType_E
                            Return 0.025
                    End Select
            End Select
            ' 1e-10 rather than zero keeps m positive for unmatched codes.
            Return 0.0000000001
        End Function

        Public Function FHWA_1999_CanadianFoundationManual(ByVal PileDiam As Double,
                                                           ByRef qU As Double,
                                                           ByRef Sv As Double,
                                                           ByRef td As Double,
                                                           ByVal DepthSocketL As Double,
                                                           ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Kp As Double, Kd As Double, qs As Double

            ' Kp = (3 + Sv/D)/(10 sqrt(1 + 300 td/Sv)), Kd = 1 + 0.4 L/D capped at 3.4 (reached at
            ' L/D = 6); Sv = D, td/Sv = 0.01 and L/D = 3 give Kp = 4/20 = 0.2, Kd = 2.2 and qs = 3
            ' × 0.2 × 2.2 qu = 1.32 qu. Sv must not be zero.
            Kp = (3.0 + (Sv / PileDiam)) / (10 * Math.Sqrt(1 + 300 * td / Sv))
            ' Socket length is multiplied by MyI.ConvLD before it is divided by the diameter.
            Kd = 1 + 0.4 * (DepthSocketL * MyI.ConvLD / PileDiam)
            Kd = Math.Min(Kd, 3.4)
            qs = 3 * Kp * Kd * qU
            Return qs
        End Function
        Public Function FHWA_1999_CanadianIsApplicable(ByRef RockTYpe As Integer,
                                                       ByRef PileDiamInchCM As Double,
                                                       ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                                       ByRef Sv As Double,
                                                       ByRef td As Double) As Boolean

            Dim D As Double, Ratio1 As Double
            'pag 4-87

            D = PileDiamInchCM
            ' The diameter is converted to system-1 length units only for the 11.9 limit; 11.9 or
            ' less rejects the method.
            If MyI.UnitSystem > 1 Then
                D *= ModMain.DetermineUnitConvertor(MyI.UnitSystem, 1).Dx

            End If
            If D <= 11.9 Then
                Return False
            Else
                ' The ratio Sv/D uses the diameter as passed and must lie from 0.5 to 2, then
                ' td/Sv must be below 0.02; Sv/D = 1 with td/Sv = 0.01 passes both.
                Ratio1 = Sv / PileDiamInchCM
                If (Ratio1 < 0.5) Or (Ratio1 > 2.0) Then
                    Return False
                Else
                    Ratio1 = td / Sv
                    If Ratio1 >= 0.02 Then
                        Return False
                    End If
                End If
            End If
            Return True
        End Function
        Public Shared Sub OneilReeseSetPYsideCurve(ByRef PY As MOD_HelicalPileResults.PYresponse,
                                                   ByRef tSIDE As Double,
                                                   ByRef Dinch As Double,
                                                   ByRef sl As EarthPressure.SoilLayer2, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            ' AlgoType stays 0, the sand curve, unless a case sets it, so sand with 15 percent
            ' gravel or less or exactly 50, clay without the pure-cohesion profile, and bedrock
            ' under the cohesion limit all use the sand curve.
            Dim AlgoType As Integer
            Select Case sl.SoilType
                Case ESoilType.soilSAND
                    If sl.PercentGravel > 15 And sl.PercentGravel < 50 Then
                        AlgoType = 3
                    ElseIf sl.PercentGravel > 50 Then
                        AlgoType = 2
                    Else
                        'use sands as worst case
                    End If
                Case ESoilType.soilSILT
                    AlgoType = 1
                    ' Silt takes the clay curve unless it has a friction angle.
                    If sl.FrictionAngle > 0.0 Then AlgoType = 0 'sand soils
                Case ESoilType.soilGRAVEL
                    AlgoType = 2
                Case ESoilType.soilDefinedCLAY
                    If sl.Cohesion > 0 And sl.FrictionAngle = 0 Then
                        AlgoType = 1
                    End If
                Case ESoilType.soilBedrock
                    If sl.FrictionAngle = 0 Then
                        AlgoType = 1 'use clay trend to be conservative
                    Else
                        ' Bedrock with a friction angle uses the clay curve only when its cohesion
                        ' reaches 2 in system-1 stress units, converted to the active system.
                        Dim Lim1 As Double = 2.0
                        If MyI.UnitSystem > 1 Then
                            Lim1 *= ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 1)
                        End If

                        If sl.Cohesion >= Lim1 Then
                            AlgoType = 1
                        End If
                    End If
            End Select

            ' Case 1 is clay, 2 gravel, 3 gravelly sand and 0 sand; each builder resizes and
            ' refills PY completely.
            Select Case AlgoType
                Case 1
                    Oneil_SetPYClayTrendline_SIDE(PY, tSIDE, Dinch)
                Case 2
                    Rollins_SetPYGravelTrendline_SIDE(PY, tSIDE, Dinch)
                Case 3
                    Rollins_SetPYGravellySoilsTrendline_SIDE(PY, tSIDE, Dinch)
                Case 0
                    Oneil_SetPYSandTrendline_SIDE(PY, tSIDE, Dinch)
            End Select


        End Sub
        Public Shared Sub Oneil_SetPYSandTrendline_SIDE(ByRef PY As MOD_HelicalPileResults.PYresponse,
                                          ByRef tSIDE As Double,
                                          ByRef Dinch As Double)
            'SANDS TYPE A
            ReDim PY.y(17), PY.P(17)
            ' Points are normalized, with y in percent of the diameter and P as a fraction of
            ' tSIDE; the sand curve peaks at 0.975 near y = 1 percent and softens to 0.85.
            PY.y(0) = 0.0 : PY.P(0) = 0.0
            PY.y(1) = 0.05 : PY.P(1) = 0.2
            PY.y(2) = 0.125 : PY.P(2) = 0.4
            PY.y(3) = 0.2 : PY.P(3) = 0.55
            PY.y(4) = 0.3 : PY.P(4) = 0.73
            PY.y(5) = 0.4 : PY.P(5) = 0.84
            PY.y(6) = 0.5 : PY.P(6) = 0.9
            PY.y(7) = 0.6 : PY.P(7) = 0.93
            PY.y(8) = 0.7 : PY.P(8) = 0.95
            PY.y(9) = 0.8 : PY.P(9) = 0.96
            PY.y(10) = 0.9 : PY.P(10) = 0.97
            PY.y(11) = 1.0 : PY.P(11) = 0.975
            PY.y(12) = 1.2 : PY.P(12) = 0.97
            PY.y(13) = 1.4 : PY.P(13) = 0.96
            PY.y(14) = 1.6 : PY.P(14) = 0.94
            PY.y(15) = 1.75 : PY.P(15) = 0.927
            PY.y(16) = 4.0 : PY.P(16) = 0.85
            PY.y(17) = 10.0 : PY.P(17) = 0.85

            ' Dinch = 36 and tSIDE = 2 turn point 11 (1.0, 0.975) into (0.36, 1.95); both arrays
            ' are scaled in one loop bounded by P, so y and P must keep the same length.
            For i As Integer = 0 To PY.P.GetUpperBound(0)
                PY.y(i) *= (Dinch / 100)
                PY.P(i) *= tSIDE
            Next
        End Sub
        Public Shared Sub Oneil_SetPYClayTrendline_SIDE(ByRef PY As MOD_HelicalPileResults.PYresponse,
                                          ByRef tSIDE As Double,
                                          ByRef Dinch As Double)
            'CLAYS
            ReDim PY.y(17), PY.P(17)
            ' The clay curve peaks at 0.965 near y = 0.7 percent and softens to 0.8 at 10 percent,
            ' scaled by the same loop as the sand curve.
            PY.y(0) = 0.0 : PY.P(0) = 0.0
            PY.y(1) = 0.05 : PY.P(1) = 0.2
            PY.y(2) = 0.09 : PY.P(2) = 0.4
            PY.y(3) = 0.15 : PY.P(3) = 0.6
            PY.y(4) = 0.22 : PY.P(4) = 0.76
            PY.y(5) = 0.3 : PY.P(5) = 0.85
            PY.y(6) = 0.4 : PY.P(6) = 0.91
            PY.y(7) = 0.55 : PY.P(7) = 0.955
            PY.y(8) = 0.7 : PY.P(8) = 0.965
            PY.y(9) = 0.8 : PY.P(9) = 0.96
            PY.y(10) = 0.9 : PY.P(10) = 0.957
            PY.y(11) = 1.0 : PY.P(11) = 0.951
            PY.y(12) = 1.2 : PY.P(12) = 0.93
            PY.y(13) = 1.4 : PY.P(13) = 0.91
            PY.y(14) = 1.6 : PY.P(14) = 0.89
            PY.y(15) = 1.75 : PY.P(15) = 0.875
            PY.y(16) = 2.0 : PY.P(16) = 0.845
            PY.y(17) = 10.0 : PY.P(17) = 0.8

            For i As Integer = 0 To PY.P.GetUpperBound(0)
                PY.y(i) *= (Dinch / 100)
                PY.P(i) *= tSIDE
            Next
        End Sub
        Public Shared Sub Rollins_SetPYGravelTrendline_SIDE(ByRef PY As MOD_HelicalPileResults.PYresponse,
                                          ByRef tSIDE As Double,
                                          ByRef Dinch As Double)
            'COHESIONLESS SOILS
            ReDim PY.y(17), PY.P(17)
            ' The gravel curve keeps rising: full tSIDE at 2.2 percent, flat to 3 percent, then 2
            ' tSIDE at 10 percent.
            PY.y(0) = 0.0 : PY.P(0) = 0.0
            PY.y(1) = 0.06 : PY.P(1) = 0.15
            PY.y(2) = 0.13 : PY.P(2) = 0.3
            PY.y(3) = 0.2 : PY.P(3) = 0.38
            PY.y(4) = 0.3 : PY.P(4) = 0.45
            PY.y(5) = 0.4 : PY.P(5) = 0.52
            PY.y(6) = 0.5 : PY.P(6) = 0.58
            PY.y(7) = 0.6 : PY.P(7) = 0.63
            PY.y(8) = 0.7 : PY.P(8) = 0.67
            PY.y(9) = 0.8 : PY.P(9) = 0.705
            PY.y(10) = 0.9 : PY.P(10) = 0.735
            PY.y(11) = 1.0 : PY.P(11) = 0.77
            PY.y(12) = 1.2 : PY.P(12) = 0.825
            PY.y(13) = 1.4 : PY.P(13) = 0.875
            PY.y(14) = 1.8 : PY.P(14) = 0.94
            PY.y(15) = 2.2 : PY.P(15) = 1.0
            PY.y(16) = 3.0 : PY.P(16) = 1.0
            PY.y(17) = 10.0 : PY.P(17) = 2.0

            For i As Integer = 0 To PY.P.GetUpperBound(0)
                PY.y(i) *= (Dinch / 100)
                PY.P(i) *= tSIDE
            Next
        End Sub
        Public Shared Sub Rollins_SetPYGravellySoilsTrendline_SIDE(ByRef PY As MOD_HelicalPileResults.PYresponse,
                                          ByRef tSIDE As Double,
                                          ByRef Dinch As Double)

            'cOHESIONLESS-GRAVEL SOILS
            ReDim PY.y(17), PY.P(17)
            PY.y(0) = 0.0 : PY.P(0) = 0.0
            PY.y(0) = 0.0
            ' The gravelly-soil curve reaches full tSIDE at 2.45 percent and stays flat to 10
            ' percent.
            PY.y(1) = 0.1 : PY.P(1) = 0.15
            PY.y(2) = 0.233 : PY.P(2) = 0.3
            PY.y(3) = 0.3 : PY.P(3) = 0.365
            PY.y(4) = 0.35 : PY.P(4) = 0.41
            PY.y(5) = 0.4 : PY.P(5) = 0.45
            PY.y(6) = 0.5 : PY.P(6) = 0.52
            PY.y(7) = 0.6 : PY.P(7) = 0.575
            PY.y(8) = 0.7 : PY.P(8) = 0.625
            PY.y(9) = 0.8 : PY.P(9) = 0.68
            PY.y(10) = 0.9 : PY.P(10) = 0.725
            PY.y(11) = 1.0 : PY.P(11) = 0.76
            PY.y(12) = 1.2 : PY.P(12) = 0.81
            PY.y(13) = 1.4 : PY.P(13) = 0.86
            PY.y(14) = 1.8 : PY.P(14) = 0.915
            PY.y(15) = 2.45 : PY.P(15) = 1.0
            PY.y(16) = 3.0 : PY.P(16) = 1.0
            PY.y(17) = 10.0 : PY.P(17) = 1.0
            For i As Integer = 0 To PY.P.GetUpperBound(0)
                PY.y(i) *= (Dinch / 100)
                PY.P(i) *= tSIDE
            Next
        End Sub

        Public Shared Sub Oneil_SetPYSandSoilsTrendline_TIP(ByRef PY As MOD_HelicalPileResults.PYresponse,
                                                            ByRef Qbase As Double,
                                                            ByRef Dinch As Double)

            ' Tip curves use the same normalization with P as a fraction of Qbase; the sand tip
            ' curve goes past Qbase to 1.53 Qbase at 10.81 percent, and its last point adds a tiny
            ' rise so P still increases out to y = 100.
            ReDim PY.y(13), PY.P(13)
            PY.y(0) = 0.0 : PY.P(0) = 0.0
            PY.y(1) = 0.25 : PY.P(1) = 0.075
            PY.y(2) = 0.5 : PY.P(2) = 0.15
            PY.y(3) = 1.0 : PY.P(3) = 0.31
            PY.y(4) = 1.5 : PY.P(4) = 0.44
            PY.y(5) = 2.0 : PY.P(5) = 0.56
            PY.y(6) = 2.5 : PY.P(6) = 0.66
            PY.y(7) = 3.0 : PY.P(7) = 0.75
            PY.y(8) = 4.0 : PY.P(8) = 0.87
            PY.y(9) = 5.0 : PY.P(9) = 1.0
            PY.y(10) = 6.0 : PY.P(10) = 1.1
            PY.y(11) = 7.8 : PY.P(11) = 1.28
            PY.y(12) = 10.81 : PY.P(12) = 1.53
            PY.y(13) = 100.0 : PY.P(13) = 1.53000001

            ' Two extra points go to Array_InsertPoint at index 1 for y and P in the same order,
            ' so both arrays grow together and stay paired before scaling.
            Call Array_InsertPoint(PY.y, 0.125, 1)
            Call Array_InsertPoint(PY.P, 0.0375, 1)
            Call Array_InsertPoint(PY.y, 0.0625, 1)
            Call Array_InsertPoint(PY.P, 0.01875, 1)

            For i As Integer = 0 To PY.P.GetUpperBound(0)
                PY.y(i) *= (Dinch / 100)
                PY.P(i) *= Qbase
            Next
        End Sub

        Public Shared Sub Oneil_SetPYCohesiveSoilsTrendline_TIP(ByRef PY As MOD_HelicalPileResults.PYresponse,
                                                            ByRef Qbase As Double,
                                                            ByRef Dinch As Double)

            ' The cohesive tip curve approaches 0.99 Qbase, with a tiny rise kept at its last
            ' point at y = 100 percent.
            ReDim PY.y(13), PY.P(13)
            PY.y(0) = 0.0 : PY.P(0) = 0.0
            PY.y(1) = 0.2 : PY.P(1) = 0.1
            PY.y(2) = 0.5 : PY.P(2) = 0.32
            PY.y(3) = 1.0 : PY.P(3) = 0.56
            PY.y(4) = 1.5 : PY.P(4) = 0.71
            PY.y(5) = 2.0 : PY.P(5) = 0.8
            PY.y(6) = 2.5 : PY.P(6) = 0.86
            PY.y(7) = 3.0 : PY.P(7) = 0.905
            PY.y(8) = 4.0 : PY.P(8) = 0.95
            PY.y(9) = 5.0 : PY.P(9) = 0.97
            PY.y(10) = 7.0 : PY.P(10) = 0.985
            PY.y(11) = 8.0 : PY.P(11) = 0.988
            PY.y(12) = 10.0 : PY.P(12) = 0.99
            PY.y(13) = 100.0 : PY.P(13) = 0.991

            ' Same paired insertion at index 1 as in the sand tip curve.
            Call Array_InsertPoint(PY.y, 0.1, 1)
            Call Array_InsertPoint(PY.P, 0.05, 1)
            Call Array_InsertPoint(PY.y, 0.05, 1)
            Call Array_InsertPoint(PY.P, 0.00125, 1)

            For i As Integer = 0 To PY.P.GetUpperBound(0)
                PY.y(i) *= (Dinch / 100)
                PY.P(i) *= Qbase
            Next
        End Sub


        Public Shared Sub Oneil_Reese_SetTipCurve(ByRef PY As MOD_HelicalPileResults.PYresponse,
                                                  ByRef Qbase As Double,
                                                  ByRef Dtip As Double,
                                                  ByRef sl As EarthPressure.SoilLayer2, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            ' AlgoType 0 picks the sand tip curve and 1 the cohesive one; sand, gravel and any
            ' unmatched case keep 0, silt without a friction angle gets 0 and silt with one gets
            ' 1.
            Dim AlgoType As Integer
            Select Case sl.SoilType
                Case ESoilType.soilSILT
                    If sl.FrictionAngle = 0 Then AlgoType = 0 Else AlgoType = 1
                Case ESoilType.soilDefinedCLAY
                    If sl.Cohesion > 0 And sl.FrictionAngle = 0 Then
                        AlgoType = 1
                    End If

                ' Bedrock follows the side-curve rule: the cohesive curve when φ is zero or
                ' cohesion reaches 2 in system-1 units.
                Case ESoilType.soilBedrock
                    If sl.FrictionAngle = 0 Then
                        AlgoType = 1
                    Else
                        Dim Lim1 As Double = 2.0
                        If MyI.UnitSystem > 1 Then
                            Lim1 *= ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 1)
                        End If

                        If sl.Cohesion >= Lim1 Then
                            AlgoType = 1
                        End If
                    End If

                Case ESoilType.soilSAND
            End Select

            Select Case AlgoType
                Case 0
                    Oneil_SetPYSandSoilsTrendline_TIP(PY, Qbase, Dtip)
                Case 1
                    Oneil_SetPYCohesiveSoilsTrendline_TIP(PY, Qbase, Dtip)
            End Select

        End Sub

        Public Function CALTRANS8_Qu_Clays(ByRef Su As Double,
                                           ByRef zBASE As Double,
                                           ByRef D As Double,
                                           ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                           ByRef myxml As FormulaFormatting.FractionBuilder) As Double
            Dim Ksu As Double
            Dim Su_MPa_Limit5ksf As Double
            Dim Zbase_D As Double
            Dim Nc_CALTRANS As Double
            Dim Qu As Double, MyQu As Double, qMax As Double, Su_Limit50ksf As Double
            Dim qA As Double
            Dim Limit5 As Double = 5.0
            Dim Limit50 As Double = 50.0

            ' Ksu is Su in system-1 units, which the report text calls ksf, and drives every
            ' threshold test; qMax is 80 in those units converted to the active system, while Qu
            ' is built from Su in the caller's units.
            Ksu = Su
            qMax = 80
            If MyI.UnitSystem <> 1 Then
                Ksu *= ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 1)
                qMax *= ModMain.DetermineUnitConvertorStress(1, MyI.UnitSystem)
            End If

            Zbase_D = zBASE / D
            ' Nc starts from min(6(1 + 0.2 Z/D), 9); D must not be zero.
            Nc_CALTRANS = System.Math.Min(6 * (1 + 0.2 * Zbase_D), 9)
            Qu = 0

            myxml.Add_FractionSimple("m", "z", "Z", "base", "D", "", CStr(Math.Round(Zbase_D, 3)), "")
            ' From Z/D = 3 the table rule applies; every branch writes its step to myxml, so the
            ' report text and the numbers have to change together.
            If Zbase_D >= 3 Then
                Dim Table_CALTRANS_Su() As Double = {0.0, 0.5, 1.0, 2.0, 5.0}
                Dim Table_CALTRANS_Nc() As Double = {6.5, 6.5, 8.0, 9.0, 9.0}

                Call myxml.Add_SimpleText("Zbase by D greater equal than 3, CALTRANS sections applies")

                ' Nc* is read from the Su table: 6.5 up to 0.5, 8 at 1, 9 from 2 on. qp2 scales
                ' Nc* Su by (2/3)(1 + Z/6D), which is 1 at Z/D = 3 and more beyond, so the Min
                ' keeps qp1 in this branch.
                If Ksu <= Limit5 Then
                    myxml.Add_SimpleEqual("S", "u.ksf", CStr(Math.Round(Ksu, 3)), "ksf smaller than 5 ksf section 10.8.3.5.1 applies")
                    Call Find_VALatX(Table_CALTRANS_Su, Table_CALTRANS_Nc, Ksu, Nc_CALTRANS, 0)

                    myxml.Add_SimpleEqual("Nc*", "", CStr(Math.Round(Nc_CALTRANS, 3)), "Table 10.8.3.5.1c-1")
                    MyQu = Nc_CALTRANS * Su
                    myxml.Add_TwoParameterMultiply("q", "p1", "Nc*", "", "S", "u", CStr(Math.Round(MyQu, MyI.RoundF + 1)), MyI.UnitS + " Eq. 10.8.3.5.1c-1")
                    Qu = (2 / 3) * (1 + 1 / 6 * Zbase_D) * Nc_CALTRANS * Su
                    myxml.Add_ThreeParameterMultiply("q", "p2", "(2 / 3) * (1 + (1 / 6) m", "z", ") Nc*", "", "S", "u", CStr(Math.Round(Qu, MyI.RoundF + 1)), MyI.UnitS + " Eq. 10.8.3.5.1c-2")
                    Qu = System.Math.Min(Qu, MyQu)
                    myxml.Add_TwoParameterMinComma("q", "p", "q", "p1", "q", "p2", CStr(Math.Round(Qu, MyI.RoundF + 1)), MyI.UnitS)
                Else
                    Call myxml.Add_SimpleEqual("S", "u.ksf", CStr(Math.Round(Ksu, 3)), "ksf greater than 5 ksf treat as IGM")
                    ' Stiffer clay is handled as IGM with Qu = 2.5 × (2 Su) = 5 Su; above 50 in
                    ' system-1 units, Su is replaced by 50 converted to the active system.
                    If Ksu <= Limit50 Then
                        Qu = 5 * Su
                        Call myxml.Add_SimpleText("Unconfined strength = 2 x Su")
                        myxml.Add_TwoParameterMultiply("q", "p", "2.5 (2 S", "u", ")", "", CStr(Math.Round(Qu, MyI.RoundF + 1)), MyI.UnitS & "")
                    Else
                        Su_Limit50ksf = Limit50 * ModMain.DetermineUnitConvertorStress(1, MyI.UnitSystem)
                        qA = 5.0 * Su_Limit50ksf
                        Call myxml.Add_SimpleText("Unconfined strength = 2 x SuMax limited SuMax to 50 ksf")
                        myxml.Add_SimpleEqual("S", "u", CStr(Math.Round(Su, MyI.RoundF + 1)), MyI.UnitS)
                        myxml.Add_SimpleEqual("S", "u.max", CStr(Math.Round(Su_Limit50ksf, MyI.RoundF + 1)), MyI.UnitS)
                        myxml.Add_TwoParameterMultiply("q", "p", "2.5 (2 S", "u.max", ")", "", CStr(Math.Round(qA, MyI.RoundF + 1)), MyI.UnitS & "")
                        Qu = 5.0 * Su_Limit50ksf
                    End If
                End If
            Else
                Call myxml.Add_SimpleText("Zbase by D smaller than 3, CALTRANS does not apply, use AASHTO")
                Call myxml.Add_SimpleText("Nc* = Min(6 * (1 + 0.2 mz), 9) = " & CStr(Math.Round(Nc_CALTRANS, 3)))
                ' Below Z/D = 3, Su under 0.5 in system-1 units takes a 0.67 factor, and the qMax
                ' cap applies only in this branch.
                If Ksu < 0.5 Then
                    myxml.Add_SimpleEqual("S", "u.ksf", CStr(Math.Round(Ksu, 3)), "ksf smaller than 0.5 ksf, include a 0.67 factor")
                    Qu = Su * Nc_CALTRANS * 0.67
                    myxml.Add_TwoParameterMultiply("q", "p", "0.67 Nc*", "", "S", "u", CStr(Math.Round(Qu, MyI.RoundF + 1)), MyI.UnitS & " AASHTO 8TH")
                Else
                    Qu = Su * Nc_CALTRANS
                    myxml.Add_TwoParameterMultiply("q", "p1", " Nc*", "", "S", "u", CStr(Math.Round(Qu, MyI.RoundF + 1)), MyI.UnitS & " AASHTO 8TH")
                End If
                myxml.Add_SimpleEqual("Q", "u.max", CStr(Math.Round(qMax, MyI.RoundF + 1)), MyI.UnitS & " max bearing resistance")
                Qu = System.Math.Min(Qu, qMax)
                myxml.Add_TwoParameterMinComma("q", "p", "q", "p1", "Q", "u.max", CStr(Math.Round(Qu, MyI.RoundF + 1)), MyI.UnitS)
            End If
            Return Qu
        End Function
        Public Function CALTRANS_CohesionlessSideResistanceDrilledShafts(ByRef sv As Double,
                                                        ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef z As Double,
                                                        ByRef N60 As Double,
                                                        ByRef SOIL_TYPE As Integer) As Double


            Dim beta As Double
            Dim zBETA As Double
            ' qsUo = 4 in system-1 units caps the returned side stress; depth is converted from
            ' metres to feet for systems above 1.
            Dim qsUo As Double = 4.0
            Dim BetaMax As Double


            If MyI.UnitSystem > 1 Then
                qsUo *= ModMain.DetermineUnitConvertorStress(1, MyI.UnitSystem)
            End If

            zBETA = z
            If MyI.UnitSystem > 1 Then
                zBETA = z / 0.3048
            End If

            ' Only gravel uses 2.0 − 0.06 z^0.75 at N60 of 15 or more; other codes use 1.5 − 0.135
            ' sqrt z, and N60 below 15 scales the sand form by N60/15 either way.
            Dim legalCalc As Boolean = False
            Select Case SOIL_TYPE
                Case ESoilType.soilGRAVEL
                    legalCalc = True
            End Select

            If legalCalc Then

                If N60 >= 15 Then
                    beta = 2.0 - 0.06 * zBETA ^ 0.75
                Else
                    beta = (N60 / 15.0) * (1.5 - 0.135 * Math.Sqrt(zBETA))
                End If
            Else
                If N60 >= 15 Then
                    beta = 1.5 - 0.135 * Math.Sqrt(zBETA)
                Else
                    beta = (N60 / 15.0) * (1.5 - 0.135 * Math.Sqrt(zBETA))
                End If
            End If


            ' Beta is bounded to 0.25–1.2, so the gravel form is cut at 1.2 here, not 1.8 as in
            ' FHWA_1999_BetaSands; sand at 25 ft with N60 = 20 gives 1.5 − 0.675 = 0.825, and side
            ' stress 0.825 sv unless that exceeds qsUo.
            beta = Math.Max(beta, 0.25)
            beta = Math.Min(beta, 1.2)
            Return Math.Min(beta * sv, qsUo)
        End Function
        Public Function CALTRANS_CohesionlessSideResistanceDrilledShafts_Ko(ByRef sv As Double,
                                                        ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef z As Double,
                                                        ByRef N60 As Double,
                                                        ByRef SOIL_TYPE As Integer) As Double


            Dim beta As Double
            Dim zBETA As Double

            ' Same beta rule and bounds as the method above, but beta is returned without
            ' multiplying by sv or applying the qsUo cap.
            zBETA = z
            If MyI.UnitSystem > 1 Then
                zBETA = z / 0.3048
            End If

            Dim legalCalc As Boolean = False
            Select Case SOIL_TYPE
                Case ESoilType.soilGRAVEL
                    legalCalc = True
            End Select

            If legalCalc Then

                If N60 >= 15 Then
                    beta = 2.0 - 0.06 * zBETA ^ 0.75
                Else
                    beta = (N60 / 15.0) * (1.5 - 0.135 * Math.Sqrt(zBETA))
                End If
            Else
                If N60 >= 15 Then
                    beta = 1.5 - 0.135 * Math.Sqrt(zBETA)
                Else
                    beta = (N60 / 15.0) * (1.5 - 0.135 * Math.Sqrt(zBETA))
                End If
            End If


            beta = Math.Max(beta, 0.25)
            beta = Math.Min(beta, 1.2)
            Return beta
        End Function

    End Class

End Module
