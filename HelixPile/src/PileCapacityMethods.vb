' Computes drilled-shaft and helical-pile capacity terms: adhesion and side-resistance
' coefficients, unit tip resistance for SPT soils, clays and rock or IGM, bearing factors, and
' load-transfer curves that fill a PYresponse in place. Every numeric constant, and most
' comparison codes, come from BinaryResources.GetDouble and GetInt at call time, so results depend
' on those tables. Units are handled the same way throughout: when UnitSystem differs from a base
' code, a reference stress or the result is rescaled through UnitConversions. Overloads that take
' a ProjectInfo2 build pa and call the overload that takes pa, and RockQside chains Rock_Em_Ei
' into RockAe. The two dispatch subs choose among the curve fillers by soil type, and the rock tip
' method falls back to the S and m tables and the Canadian formula. No method keeps state between
' calls; only the passed arguments and the resource tables are read.
Partial Module PileCapacityMethods

    Partial Public Class PileCapacity

#Region "Enumerations"
        ''' <summary>
        ''' Three soil kinds with literal codes 0 to 2, unlike the methods below, which read their
        ''' codes from BinaryResources.
        ''' </summary>
        Public Const GravellyKind As Integer = 0
        Public Const SandyKind As Integer = 1
        Public Const CohesiveKind As Integer = 2

        ''' <summary>
        ''' Five side-resistance soil cases, numbered 0 through 4.
        ''' </summary>
        Public Const SandCase As Integer = 0
        Public Const ClayCase As Integer = 1
        Public Const GravelCase As Integer = 2
        Public Const RockCase As Integer = 3
        Public Const SiltCase As Integer = 4

        ''' <summary>
        ''' The tip cases use the same 0 to 4 numbering as the side cases, so TipSandCase equals
        ''' SandCase, TipRockCase equals RockCase, and so on.
        ''' </summary>
        Public Const TipSandCase As Integer = 0
        Public Const TipClayCase As Integer = 1
        Public Const TipGravelCase As Integer = 2
        Public Const TipRockCase As Integer = 3
        Public Const TipSiltCase As Integer = 4
        ''' <summary>
        ''' SampleLimit is 5, one past the highest case code, which equals the number of cases in
        ''' each list above.
        ''' </summary>
        Public Const SampleLimit As Integer = 5

#End Region

#Region "Skin Friction"

        ''' <summary>
        ''' Builds pa in the project's unit system and passes it to the pa overload. Only pa is
        ''' converted, so su must already be in the project's stress units.
        ''' </summary>
        Public Function FHWA_adhesion_alpha(ByRef su As Double, ByRef un As ProjectInfoHelper.ProjectInfo2) As Double

            ' pa starts as GetDouble(88). When UnitSystem is not GetInt(3), it is multiplied by
            ' the ratio of SectionModulus in MaterialTable row GetInt(0) to SectionModulus in the
            ' project's row.
            Dim pa As Double = BinaryResources.GetDouble(88)
            If un.UnitSystem <> BinaryResources.GetInt(3) Then
                ' The project's row is found at UnitSystem minus GetInt(0), so every UnitSystem
                ' value that reaches this line must give a valid MaterialTable row.
                pa *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(un.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
            End If

            ' The pa overload depends only on su/pa, so a given physical strength gives the same
            ' factor in any unit system, as long as su and pa share units.
            Return FHWA_adhesion_alpha(su, pa)
        End Function

        ''' <summary>
        ''' Piecewise factor in su/pa: a ceiling of GetDouble(177) up to the GetDouble(83)
        ''' threshold, a floor of GetDouble(23) above GetDouble(101), and between the two a straight
        ''' drop that is clamped to the floor.
        ''' </summary>
        Public Function FHWA_adhesion_alpha(ByRef su As Double, ByRef pa As Double) As Double

            ' The initial value is the same ceiling the first branch assigns, so every path below
            ' overwrites alpha anyway.
            Dim alpha As Double = BinaryResources.GetDouble(177)
            ' A zero pa gives +Infinity for positive su, which takes the floor branch. It gives
            ' -Infinity for negative su, which takes the ceiling branch. With su also zero the
            ' ratio is NaN, which fails both tests and comes out of the linear branch as NaN.
            Dim ratio As Double = su / pa

            If ratio <= BinaryResources.GetDouble(83) Then
                alpha = BinaryResources.GetDouble(177)
            ElseIf ratio > BinaryResources.GetDouble(101) Then
                alpha = BinaryResources.GetDouble(23)
            Else
                ' Worked case: at ratio = GetDouble(83) + GetDouble(9), alpha = GetDouble(177) −
                ' GetDouble(16). The slope is GetDouble(16) per GetDouble(9) of ratio past the
                ' lower threshold.
                alpha = BinaryResources.GetDouble(177) - BinaryResources.GetDouble(16) * (ratio - BinaryResources.GetDouble(83)) / BinaryResources.GetDouble(9)
                ' The floor is applied again here, so the linear leg can never fall below the
                ' value used above the upper threshold, whatever the two thresholds and the slope
                ' are.
                alpha = System.Math.Max(alpha, BinaryResources.GetDouble(23))
            End If

            Return alpha
        End Function

#Region "Caltrans Method"


        ''' <summary>
        ''' Computes a side coefficient from ho and beta, picks the formula by shaft shape, then
        ''' clamps it. CALTRANS_CohesionlessSideResistanceDrilledShafts repeats this calculation,
        ''' multiplies by Ko and caps the product.
        ''' </summary>
        Public Function CALTRANS_CohesionlessSideResistanceDrilledShafts_Ko(ByRef sig_vo As Double, ByRef un As ProjectInfoHelper.ProjectInfo2, ByRef ho As Double, ByRef beta As Double, ByRef eShaftDiaShape As Integer) As Double

            ' This starting value is always replaced by one of the four branch formulas below.
            Dim qsf As Double = BinaryResources.GetDouble(9)

            ' The depth input for the formulas is taken from ho, in a local copy so the ByRef ho
            ' is never changed.
            Dim testSigvo As Double = ho

            ' For unit systems above GetInt(0), the copy is divided by GetDouble(448), so the Pow
            ' and Sqrt formulas always receive the value in one scale.
            If un.UnitSystem > BinaryResources.GetInt(0) Then
                testSigvo = ho / BinaryResources.GetDouble(448)
            End If

            ' bApply starts as CBool(GetInt(1)). It switches to CBool(GetInt(0)) only when
            ' eShaftDiaShape equals GetInt(2). The two outer branches differ only when beta is at
            ' or above GetDouble(96); below that, both use the same formula.
            Dim bApply As Boolean = CBool(BinaryResources.GetInt(1))

            If eShaftDiaShape = BinaryResources.GetInt(2) Then bApply = CBool(BinaryResources.GetInt(0))

            If bApply = True Then
                If beta >= BinaryResources.GetDouble(96) Then
                    ' Power form: GetDouble(11) minus GetDouble(434) times the depth raised to
                    ' GetDouble(234). It is used only for this shape path with beta at or above
                    ' the threshold.
                    qsf = BinaryResources.GetDouble(11) - BinaryResources.GetDouble(434) * Math.Pow(testSigvo, BinaryResources.GetDouble(234))
                Else
                    ' beta is divided by GetDouble(96), so at beta equal to the threshold the
                    ' leading term is exactly 1, and at half the threshold it is 0.5, before the
                    ' square-root depth term is subtracted.
                    qsf = beta / BinaryResources.GetDouble(96) - BinaryResources.GetDouble(4054) * Math.Sqrt(testSigvo)
                End If
            Else
                If beta >= BinaryResources.GetDouble(96) Then
                    ' For the other shape path, beta at or above the threshold uses the
                    ' square-root form with the intercept GetDouble(83).
                    qsf = BinaryResources.GetDouble(83) - BinaryResources.GetDouble(4054) * Math.Sqrt(testSigvo)
                Else
                    qsf = beta / BinaryResources.GetDouble(96) - BinaryResources.GetDouble(4054) * Math.Sqrt(testSigvo)
                End If
            End If

            ' Clamp to GetDouble(1) from below and GetDouble(51) from above. Max runs first, so
            ' the upper bound wins if the two ever cross. A negative depth makes Sqrt return NaN,
            ' and NaN passes through both clamps unchanged.
            qsf = System.Math.Max(qsf, BinaryResources.GetDouble(1))
            qsf = System.Math.Min(qsf, BinaryResources.GetDouble(51))

            Return qsf
        End Function

        ''' <summary>
        ''' Same shape- and beta-dependent coefficient as the _Ko method. Here it is multiplied by
        ''' Ko and capped by a limiting stress expressed in the project's units.
        ''' </summary>
        Public Function CALTRANS_CohesionlessSideResistanceDrilledShafts(ByRef Ko As Double, ByRef un As ProjectInfoHelper.ProjectInfo2, ByRef ho As Double, ByRef beta As Double, ByRef eShaftDiaShape As Integer) As Double


            Dim qsf As Double = BinaryResources.GetDouble(9)

            ' The cap starts as GetDouble(15) in base units. For non-base systems it is converted
            ' with DetermineUnitConvertorStress from GetInt(0) to UnitSystem, and the depth copy
            ' is divided by GetDouble(448) as in the _Ko method.
            Dim sig_vo_resistance As Double = BinaryResources.GetDouble(15)
            Dim testHo As Double = ho

            If un.UnitSystem > BinaryResources.GetInt(0) Then
                sig_vo_resistance *= UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(0), un.UnitSystem)
                testHo = ho / BinaryResources.GetDouble(448)
            End If

            ' Shape selection and the four formulas below mirror the _Ko method line for line. A
            ' change to one usually needs the same change in the other.
            Dim bApply As Boolean = CBool(BinaryResources.GetInt(1))

            If eShaftDiaShape = BinaryResources.GetInt(2) Then bApply = CBool(BinaryResources.GetInt(0))

            If bApply = True Then
                If beta >= BinaryResources.GetDouble(96) Then
                    qsf = BinaryResources.GetDouble(11) - BinaryResources.GetDouble(434) * Math.Pow(testHo, BinaryResources.GetDouble(234))
                Else
                    qsf = beta / BinaryResources.GetDouble(96) - BinaryResources.GetDouble(4054) * Math.Sqrt(testHo)
                End If
            Else
                If beta >= BinaryResources.GetDouble(96) Then
                    qsf = BinaryResources.GetDouble(83) - BinaryResources.GetDouble(4054) * Math.Sqrt(testHo)
                Else
                    qsf = beta / BinaryResources.GetDouble(96) - BinaryResources.GetDouble(4054) * Math.Sqrt(testHo)
                End If
            End If

            ' Clamping happens before Ko is applied, so Ko can push the product outside the clamp
            ' range. Only the stress cap on the return line limits the result.
            qsf = System.Math.Max(qsf, BinaryResources.GetDouble(1))
            qsf = System.Math.Min(qsf, BinaryResources.GetDouble(51))

            ' Ko itself is not clamped. A Ko of 0 returns 0, and a negative Ko returns a negative
            ' value, since Min keeps it below the cap.
            Return System.Math.Min(qsf * Ko, sig_vo_resistance)

        End Function

#End Region
#End Region

#Region "Tip Resistance"

#Region "1999 FHWA"

        ''' <summary>
        ''' Unit tip resistance from an SPT count. Soil type and friction angle decide whether the
        ''' count is used at all; otherwise the GetDouble(3) default is returned.
        ''' </summary>
        Public Function FHWA_1999_TipResistanceSPT(ByRef N_N60 As Double, ByRef pa As Double, ByRef sd As EarthPressure.SoilLayer2, ByRef un As ProjectInfoHelper.ProjectInfo2) As Double

            Dim Qp As Double 'Unit Tip Resistance
            Dim Qpl_N As Double 'Allowable unit tip Resistance limited by N60

            ' The default survives for soils that fail the filter, and for the high-count branch
            ' when pa is not above GetDouble(8).
            Qp = BinaryResources.GetDouble(3)
            ' bApply starts False, the Boolean default. Soil types 0, 3 and 4 set it to
            ' CBool(GetInt(0)), and type 2 does so only with FrictionAngle above GetDouble(8).
            ' Type 1 and any unlisted code leave it False.
            Dim bApply As Boolean

            Select Case sd.SoilType
                Case 0, 3, 4
                    bApply = CBool(BinaryResources.GetInt(0))
                Case 2
                    If sd.FrictionAngle > BinaryResources.GetDouble(8) Then bApply = CBool(BinaryResources.GetInt(0))
            End Select

            If bApply Then
                Dim pa2 As Double
                ' Low-count branch: Qpl_N grows by GetDouble(51) per unit of N_N60, and pa2 caps
                ' it. Both are converted into project stress units before Min, so the two values
                ' compared share units.
                If N_N60 <= BinaryResources.GetDouble(87) Then
                    pa2 = BinaryResources.GetDouble(98)
                    Qpl_N = BinaryResources.GetDouble(51) * N_N60
                    If un.UnitSystem > BinaryResources.GetInt(0) Then
                        Qpl_N *= UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(0), un.UnitSystem)
                        pa2 *= UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(0), un.UnitSystem)
                    End If
                    ' Example: doubling N_N60 doubles Qpl_N until it reaches pa2; from then on Qp
                    ' stays at pa2.
                    Qp = System.Math.Min(Qpl_N, pa2)
                Else
                    Dim pa_check As Double
                    ' pa_check is a base reference stress converted into project units, so
                    ' pa_check/pa has no units and the caller's pa may be in any consistent
                    ' system.
                    pa_check = BinaryResources.GetDouble(19)
                    If un.UnitSystem > BinaryResources.GetInt(0) Then
                        pa_check *= UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(0), un.UnitSystem)
                    End If
                    ' N_N60 is capped at GetDouble(88) before the power GetDouble(155) is taken.
                    ' The guard on pa skips this line when pa is not above GetDouble(8), which
                    ' also avoids dividing by a zero pa.
                    If pa > BinaryResources.GetDouble(8) Then Qp = BinaryResources.GetDouble(4295) * Math.Pow(System.Math.Min(N_N60, BinaryResources.GetDouble(88)) * (pa_check / pa), BinaryResources.GetDouble(155)) * pa
                End If
            End If

            Return Qp
        End Function

        ''' <summary>
        ''' Converts GetDouble(88) into pa the same way FHWA_adhesion_alpha does, then hands off to
        ''' the pa overload.
        ''' </summary>
        Public Function BearingFactorNc(ByRef modulus As Double, ByRef su As Double, ByRef depthRatio As Double, ByRef un As ProjectInfoHelper.ProjectInfo2) As Double

            Dim pa As Double = BinaryResources.GetDouble(88)
            If un.UnitSystem <> BinaryResources.GetInt(3) Then
                pa *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(un.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
            End If

            Return BearingFactorNc(modulus, su, depthRatio, pa)
        End Function

        ''' <summary>
        ''' Nc defaults to GetDouble(690). It is replaced by a rigidity-index log term when su is
        ''' above GetDouble(8) and su/pa is below GetDouble(11). Depth ratios below GetDouble(43)
        ''' also multiply the result by a depth factor.
        ''' </summary>
        Public Function BearingFactorNc(ByRef modulus As Double, ByRef su As Double, ByRef depthRatio As Double, ByRef pa As Double) As Double

            Dim Nc As Double = BinaryResources.GetDouble(690)
            Dim Ir As Double

            If depthRatio >= BinaryResources.GetDouble(43) Then
                ' VB's And does not short-circuit, so su/pa is evaluated even when su fails its
                ' test.
                If su / pa < BinaryResources.GetDouble(11) And su > BinaryResources.GetDouble(8) Then
                    ' Ir = modulus / (GetDouble(43) × su), and Math.Log is the natural log. Worked
                    ' case: Ir = 1 makes the log zero, giving Nc = GetDouble(447) × GetDouble(9).
                    Ir = modulus / (BinaryResources.GetDouble(43) * su)
                    Nc = BinaryResources.GetDouble(447) * (System.Math.Log(Ir) + BinaryResources.GetDouble(9))
                End If
            Else
                If su / pa < BinaryResources.GetDouble(11) And su > BinaryResources.GetDouble(8) Then
                    Ir = modulus / (BinaryResources.GetDouble(43) * su)
                    Nc = BinaryResources.GetDouble(447) * (System.Math.Log(Ir) + BinaryResources.GetDouble(9))
                End If
                ' The depth factor is GetDouble(431) × (GetDouble(9) + depthRatio /
                ' GetDouble(92)). It applies whether or not the Ir branch ran; at depthRatio 0 it
                ' reduces to GetDouble(431) × GetDouble(9).
                Nc *= BinaryResources.GetDouble(431) * (BinaryResources.GetDouble(9) + depthRatio / BinaryResources.GetDouble(92))
            End If

            Return Nc
        End Function

        ''' <summary>
        ''' Clay tip resistance: Nc from the depth ratio times su, capped by FHWA_1999_quMaxClays in
        ''' project units.
        ''' </summary>
        Public Function FHWA_1999_qtipClays(ByRef depthRatio As Double, ByRef su As Double, ByRef un As ProjectInfoHelper.ProjectInfo2) As Double

            Dim Nc As Double = BearingFactorNc1999(depthRatio)
            Dim suCheck As Double = su
            Dim qMax As Double

            ' su is converted to base units only for the threshold test. The product on the return
            ' line still uses the caller's su, so the result stays in project units. In the base
            ' system this reduction is never applied.
            If un.UnitSystem > BinaryResources.GetInt(0) Then
                suCheck *= UnitConversions.DetermineUnitConvertorStress(un.UnitSystem, BinaryResources.GetInt(0))
                If suCheck < BinaryResources.GetDouble(17) Then
                    ' Nc is scaled by GetDouble(383) when the base-unit su is below GetDouble(17).
                    Nc *= BinaryResources.GetDouble(383)
                End If
            End If

            qMax = FHWA_1999_quMaxClays(un)

            ' Nc grows with depth ratio but is capped inside BearingFactorNc1999, so deep tips all
            ' reach the same Nc × su before the qMax cap.
            Return System.Math.Min(Nc * su, qMax)
        End Function

        Public Function BearingFactorNc1999(ByRef pf_tipbearingCapacity As Double) As Double

            ' Linear in the argument: GetDouble(92) × (GetDouble(9) + GetDouble(82) × ratio),
            ' capped at GetDouble(690), the same value BearingFactorNc uses as its default. At
            ' ratio 0 this gives min(GetDouble(92) × GetDouble(9), GetDouble(690)).
            BearingFactorNc1999 = System.Math.Min(BinaryResources.GetDouble(92) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * pf_tipbearingCapacity), BinaryResources.GetDouble(690))

        End Function

        Public Function FHWA_1999_quMaxClays(ByRef un As ProjectInfoHelper.ProjectInfo2) As Double

            Dim pf_maxC As Double

            If un.UnitSystem = BinaryResources.GetInt(0) Then
                pf_maxC = BinaryResources.GetDouble(324)
            Else
                ' Non-base systems scale GetDouble(324) by the SectionModulus of the convertor
                ' between MaterialTable row GetInt(1) and the project's row.
                pf_maxC = BinaryResources.GetDouble(324) * UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(un.UnitSystem - BinaryResources.GetInt(0))).SectionModulus
            End If

            Return pf_maxC

        End Function

        ''' <summary>
        ''' Rock or IGM tip resistance. RC_Con picks the first formula. If that leaves qp_L below
        ''' GetDouble(8), a formula built from S and m takes over, chosen by tc_Zone and rt_Con. The
        ''' Canadian manual formula replaces that result when FHWA_1999_CanadianIsApplicable returns
        ''' True.
        ''' </summary>
        Public Function FHWA_1999_qMax_Rock_IGM_Cohesive(ByRef RockCondition As Double, ByRef qu_L As Double, ByRef RC_Con As Integer, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef rt_Con As Integer, ByRef tc_Zone As Integer, ByRef shftTempSoilD As EarthPressure.SoilLayer2, ByRef rock_Em As Double, ByRef sigmaV0 As Double) As Double

            Dim qp_L As Double

            qp_L = BinaryResources.GetDouble(3)
            Select Case RC_Con
                Case 0
                    ' Each If(...) turns one comparison into 1 or 0. qp_L becomes GetDouble(101) ×
                    ' qu_L only when both flags equal GetInt(1).
                    If If(Not (RockCondition <= BinaryResources.GetDouble(88)), 1, 0) = BinaryResources.GetInt(1) And If(Not (RockCondition >= BinaryResources.GetDouble(89)), 1, 0) = BinaryResources.GetInt(1) Then
                        qp_L = BinaryResources.GetDouble(101) * qu_L
                    End If
                Case 1
                    ' qu_L is copied into the GetInt(3) unit system for the threshold and power
                    ' law, and the result is converted back. The formula thus runs in one fixed
                    ' system while qp_L returns in the project's units.
                    Dim pa As Double = qu_L

                    If unit.UnitSystem <> BinaryResources.GetInt(3) Then
                        pa *= UnitConversions.DetermineUnitConvertorStress(unit.UnitSystem, BinaryResources.GetInt(3))
                    End If

                    If pa >= BinaryResources.GetDouble(17) Then
                        ' Power law on qu_L normalised by GetDouble(86). Doubling the normalised
                        ' strength multiplies qp_L by 2 raised to GetDouble(3167).
                        qp_L = BinaryResources.GetDouble(4296) * Math.Pow(pa / BinaryResources.GetDouble(86), BinaryResources.GetDouble(3167))
                        If unit.UnitSystem <> BinaryResources.GetInt(3) Then qp_L *= UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(3), unit.UnitSystem)
                    End If

                ' Case 2, like any unmatched RC_Con, keeps the GetDouble(3) default. The fallback
                ' below runs only if that default is under GetDouble(8).
                Case 2
            End Select
            If qp_L < BinaryResources.GetDouble(8) Then
                Dim S_psi, mi As Double
                ' S and mi come back typed as Object, holding an Integer or a Double from the
                ' tables, and CDbl turns them into Double. Both tables return a fallback entry for
                ' unknown codes instead of failing.
                S_psi = CDbl(FHWA_1999_rockFactor_S(tc_Zone))
                mi = CDbl(FHWA_1999_rockFactor_m(tc_Zone, rt_Con))
                ' Formula: (S^k + (mi·S^k + S)^k) × qu_L, with k = GetDouble(17). Any S of 0
                ' leaves only (0)^k terms, so the result depends entirely on how Pow treats zero
                ' for that k.
                qp_L = (Math.Pow(S_psi, BinaryResources.GetDouble(17)) + Math.Pow(mi * Math.Pow(S_psi, BinaryResources.GetDouble(17)) + S_psi, BinaryResources.GetDouble(17))) * qu_L
                ' rock_Em and the layer's RockJoint_Spacing and RockJoint_Thickness feed both the
                ' check and the replacement formula. A True check discards the S and m result
                ' completely.
                If FHWA_1999_CanadianIsApplicable(rt_Con, rock_Em, unit, shftTempSoilD.RockJoint_Spacing, shftTempSoilD.RockJoint_Thickness) Then
                    qp_L = FHWA_1999_CanadianFoundationManual(rock_Em, qu_L, shftTempSoilD.RockJoint_Spacing, shftTempSoilD.RockJoint_Thickness, sigmaV0, unit)
                End If
            End If
            Return qp_L

        End Function

        ''' <summary>
        ''' Looks up S for tc_Zone codes 0 to 5. Any other code returns the same GetInt(1) value as
        ''' zone 5. The Object return mixes Integer and Double resources.
        ''' </summary>
        Public Function FHWA_1999_rockFactor_S(ByRef Tricon_Zone As Integer) As Object

            Dim S As Object

            Select Case Tricon_Zone

                Case 0
                    S = BinaryResources.GetInt(0)
                Case 1
                    S = BinaryResources.GetDouble(16)
                Case 2
                    S = BinaryResources.GetDouble(1043)
                Case 3
                    S = BinaryResources.GetDouble(426)
                Case 4
                    S = BinaryResources.GetDouble(480)
                Case 5
                    S = BinaryResources.GetInt(1)
                Case Else
                    S = BinaryResources.GetInt(1)
            End Select

            Return S
        End Function

        ''' <summary>
        ''' Two-level table: the zone (0–5) picks the row and the rock type (0–4) picks the column.
        ''' Any unknown zone, or unknown rock type within a known zone, yields GetDouble(795). Like
        ''' rockFactor_S, it returns an Object.
        ''' </summary>
        Public Function FHWA_1999_rockFactor_m(ByRef Tricon_Zone As Integer, ByRef Rock_Type As Integer) As Object

            Dim m As Object

            Select Case Tricon_Zone
                Case 0
                    Select Case Rock_Type
                        Case 0
                            m = BinaryResources.GetInt(18)
                        Case 1
                            m = BinaryResources.GetInt(21)
                        Case 2
                            m = BinaryResources.GetInt(26)
                        Case 3
                            m = BinaryResources.GetInt(28)
                        Case 4
                            m = BinaryResources.GetInt(71)
                        Case Else
                            m = BinaryResources.GetDouble(795)
                    End Select
                Case 1
                    Select Case Rock_Type
                        Case 0
                            m = BinaryResources.GetDouble(315)
                        Case 1
                            m = BinaryResources.GetInt(16)
                        Case 2
                            m = BinaryResources.GetDouble(245)
                        Case 3
                            m = BinaryResources.GetDouble(864)
                        Case 4
                            m = BinaryResources.GetDouble(494)
                        Case Else
                            m = BinaryResources.GetDouble(795)
                    End Select
                Case 2
                    Select Case Rock_Type
                        Case 0
                            m = BinaryResources.GetDouble(2)
                        Case 1
                            m = BinaryResources.GetInt(0)
                        Case 2
                            m = BinaryResources.GetDouble(83)
                        Case 3
                            m = BinaryResources.GetDouble(475)
                        Case 4
                            m = BinaryResources.GetDouble(101)
                        Case Else
                            m = BinaryResources.GetDouble(795)
                    End Select
                Case 3
                    Select Case Rock_Type
                        Case 0
                            m = BinaryResources.GetDouble(2816)
                        Case 1
                            m = BinaryResources.GetDouble(82)
                        Case 2
                            m = BinaryResources.GetDouble(5)
                        Case 3
                            m = BinaryResources.GetDouble(1028)
                        Case 4
                            m = BinaryResources.GetDouble(17)
                        Case Else
                            m = BinaryResources.GetDouble(795)
                    End Select
                Case 4
                    Select Case Rock_Type
                        Case 0
                            m = BinaryResources.GetDouble(1043)
                        Case 1
                            m = BinaryResources.GetDouble(69)
                        Case 2
                            m = BinaryResources.GetDouble(828)
                        Case 3
                            m = BinaryResources.GetDouble(1010)
                        Case 4
                            m = BinaryResources.GetDouble(616)
                        Case Else
                            m = BinaryResources.GetDouble(795)
                    End Select
                Case 5
                    Select Case Rock_Type
                        Case 0
                            m = BinaryResources.GetDouble(827)
                        Case 1
                            m = BinaryResources.GetDouble(16)
                        Case 2
                            m = BinaryResources.GetDouble(626)
                        Case 3
                            m = BinaryResources.GetDouble(4297)
                        Case 4
                            m = BinaryResources.GetDouble(237)
                        Case Else
                            m = BinaryResources.GetDouble(795)
                    End Select
                Case Else
                    m = BinaryResources.GetDouble(795)
            End Select

            Return m

        End Function

        ''' <summary>
        ''' Returns eta, a side coefficient for cohesionless soil. It is computed from effective
        ''' stress and beta, branched on soil type and groundwater depth, reduced when FC matches
        ''' GetDouble(8), then clamped with a soil-dependent upper limit.
        ''' </summary>
        Public Function FHWA_1999_BetaSands(ByRef beta As Double, ByRef sig_v0 As Double, ByRef un As ProjectInfoHelper.ProjectInfo2, ByRef SoilType As Integer, ByRef FC As Double, depth_to_GWT As Double) As Double

            Dim eta As Double
            ' sig_v0 is floored at GetDouble(8) into a local copy, then scaled by GetDouble(310)
            ' outside the base system before either formula uses it. The caller's sig_v0 is
            ' untouched.
            Dim sig_v0_Calc As Double = System.Math.Max(sig_v0, BinaryResources.GetDouble(8))

            If un.UnitSystem > BinaryResources.GetInt(0) Then
                sig_v0_Calc *= BinaryResources.GetDouble(310)
            End If

            ' At or above the beta threshold: soil type GetInt(2) uses the power form. Type 0 uses
            ' the power form only when depth_to_GWT is at or above GetDouble(96), else the
            ' square-root form. Every other type uses the square-root form.
            If beta >= BinaryResources.GetDouble(96) Then
                If SoilType = BinaryResources.GetInt(2) Then
                    eta = BinaryResources.GetDouble(11) - BinaryResources.GetDouble(434) * Math.Pow(sig_v0_Calc, BinaryResources.GetDouble(234))
                ElseIf SoilType = 0 Then
                    If depth_to_GWT >= BinaryResources.GetDouble(96) Then
                        eta = BinaryResources.GetDouble(11) - BinaryResources.GetDouble(434) * Math.Pow(sig_v0_Calc, BinaryResources.GetDouble(234))
                    Else
                        eta = BinaryResources.GetDouble(83) - BinaryResources.GetDouble(4054) * Math.Sqrt(sig_v0_Calc)
                    End If
                Else
                    eta = BinaryResources.GetDouble(83) - BinaryResources.GetDouble(4054) * Math.Sqrt(sig_v0_Calc)
                End If
            Else
                ' Below the threshold, the whole square-root form is scaled by beta /
                ' GetDouble(96), so half the threshold halves eta. The CALTRANS methods instead
                ' subtract the depth term from the scaled beta.
                eta = beta / BinaryResources.GetDouble(96) * (BinaryResources.GetDouble(83) - BinaryResources.GetDouble(4054) * Math.Sqrt(sig_v0_Calc))
            End If

            Dim qsf_limit As Double = BinaryResources.GetDouble(51)
            ' Soil type GetInt(2) gets the upper clamp GetDouble(239) instead of GetDouble(51).
            If SoilType = BinaryResources.GetInt(2) Then qsf_limit = BinaryResources.GetDouble(239)
            ' FC is compared with = on a Double, so only an exact match applies the GetDouble(111)
            ' factor. Because the clamps come after, the reduction cannot take eta below the floor
            ' GetDouble(1).
            If If(FC = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then eta *= BinaryResources.GetDouble(111)

            eta = System.Math.Max(eta, BinaryResources.GetDouble(1))
            eta = System.Math.Min(eta, qsf_limit)

            Return eta
        End Function

        ''' <summary>
        ''' A Shared limit: GetDouble(15) in the base system. Otherwise it is multiplied by the
        ''' stress convertor between MaterialTable row GetInt(1) and the project's row. The value is
        ''' returned through the function name.
        ''' </summary>
        Public Shared Function FHWA_1999_qsMaxSands(ByRef un As ProjectInfoHelper.ProjectInfo2) As Double

            FHWA_1999_qsMaxSands = BinaryResources.GetDouble(15)

            If un.UnitSystem > BinaryResources.GetInt(0) Then
                Dim x As Double = UnitConversions.DetermineUnitConvertorStress(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(un.UnitSystem - BinaryResources.GetInt(0)))
                FHWA_1999_qsMaxSands *= x
            End If

        End Function

        ''' <summary>
        ''' Interpolates a factor from a table of five points placed into the parallel arrays arm
        ''' (x) and a_b (y). The result comes back through y, which stays 0 unless Find_VALatX
        ''' assigns it.
        ''' </summary>
        Public Function FHWA_1999_RockAe(ByRef Em_Ei As Double) As Double

            ' Array sizes and every index are GetInt values, so the order of points in the table
            ' follows those resources, not the order of the assignments below.
            Dim arm(BinaryResources.GetInt(16) - 1), a_b(BinaryResources.GetInt(16) - 1), x, y As Double

            x = System.Math.Min(Em_Ei, BinaryResources.GetDouble(9))
            x = System.Math.Max(Em_Ei, BinaryResources.GetDouble(69))

            arm(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(9)
            a_b(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(9)

            arm(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(17)
            a_b(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(155)

            arm(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(5)
            a_b(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(2)

            arm(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(16)
            a_b(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(177)

            arm(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(69)
            a_b(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(23)

            ' x is the lookup position, and the final GetInt(1) argument is passed through to
            ' Find_VALatX unchanged.
            Call GeometryHelpers.Find_VALatX(arm, a_b, x, y, BinaryResources.GetInt(1))

            Return y

        End Function


        ''' <summary>
        ''' Maps pf_UCS to a modulus ratio by interpolating over five points. biC selects one of two
        ''' y-columns over the same x-points. The columns agree at indices GetInt(0) and GetInt(1),
        ''' where they hold GetDouble(69) and GetDouble(8).
        ''' </summary>
        Public Function FHWA_1999_Rock_Em_Ei(ByRef pf_UCS As Double, ByRef biC As Boolean) As Double

            Dim pf_UCSRock(BinaryResources.GetInt(16) - 1), Em_Ei(BinaryResources.GetInt(16) - 1), x As Double
            x = Math.Min(pf_UCS, BinaryResources.GetDouble(88))
            x = Math.Max(pf_UCS, BinaryResources.GetDouble(8))

            If biC Then
                pf_UCSRock(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(88)
                Em_Ei(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(111)

                pf_UCSRock(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(89)
                Em_Ei(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(16)

                pf_UCSRock(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(87)
                Em_Ei(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(16)

                pf_UCSRock(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(97)
                Em_Ei(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(69)

                pf_UCSRock(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                Em_Ei(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            Else
                pf_UCSRock(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(88)
                Em_Ei(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(9)

                pf_UCSRock(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(89)
                Em_Ei(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(2)

                pf_UCSRock(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(87)
                Em_Ei(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(286)

                pf_UCSRock(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(97)
                Em_Ei(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(69)

                pf_UCSRock(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                Em_Ei(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)

            End If

            ' Find_VALatX is handed the function's own return variable. If it does not assign that
            ' variable, the function returns 0.
            Call GeometryHelpers.Find_VALatX(pf_UCSRock, Em_Ei, x, FHWA_1999_Rock_Em_Ei, BinaryResources.GetInt(1))
        End Function


        ''' <summary>
        ''' Rock side resistance. The Em_Ei argument is passed as the pf_UCS input of Rock_Em_Ei,
        ''' and that result becomes RockAe's input. Two candidates are then formed, one from fs_L
        ''' and one from ho; the smaller is kept and the unit factor B_Pf is applied last.
        ''' </summary>
        Public Function FHWA_1999_RockQside(ByRef Em_Ei As Double, ByRef ho As Double, ByRef fs_L As Double, ByRef biC As Boolean, ByRef un As ProjectInfoHelper.ProjectInfo2) As Double

            Dim Ae As Double, ho_Pf As Double, fs_L_Pf As Double
            Dim beta_cfwo As Double, beta_cf As Double, B_Pf As Double, pa_Pf As Double

            ho_Pf = ho
            fs_L_Pf = fs_L
            Ae = FHWA_1999_Rock_Em_Ei(Em_Ei, biC)
            Ae = FHWA_1999_RockAe(Ae)
            ' pa_Pf stays in base units. In other systems one convertor turns ho into base units
            ' through SectionModulus and fs_L through DensityFactor, and B_Pf holds
            ' 1/SectionModulus times GetDouble(9) to convert the result back.
            pa_Pf = BinaryResources.GetDouble(19)
            B_Pf = BinaryResources.GetDouble(9)
            If un.UnitSystem > BinaryResources.GetInt(0) Then
                Dim c As UnitConversions.UnitConversion
                c = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(un.UnitSystem - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
                B_Pf = BinaryResources.GetDouble(9) / c.SectionModulus
                fs_L_Pf *= c.DensityFactor
                ho_Pf *= c.SectionModulus
            End If

            ' Candidate without the Ae factor: GetDouble(3153) × pa_Pf ×
            ' (fs_L/pa_Pf)^GetDouble(17). Quadrupling fs_L multiplies it by 4^GetDouble(17).
            beta_cfwo = BinaryResources.GetDouble(3153) * pa_Pf * System.Math.Pow(fs_L_Pf / pa_Pf, BinaryResources.GetDouble(17))

            ' The same law on ho with coefficient GetDouble(58) × Ae, so Ae scales only this
            ' candidate, and Min can make Ae irrelevant when the fs_L candidate is smaller.
            beta_cf = BinaryResources.GetDouble(58) * Ae * pa_Pf * System.Math.Pow(ho_Pf / pa_Pf, BinaryResources.GetDouble(17))
            beta_cf = System.Math.Min(beta_cf, beta_cfwo)
            ' In the base system B_Pf keeps GetDouble(9) and this scaling is skipped.
            If B_Pf <> BinaryResources.GetDouble(9) Then beta_cf *= B_Pf
            FHWA_1999_RockQside = beta_cf

        End Function

        ''' <summary>
        ''' Returns unit_x × pa × sqrt(q / unit_x). unit_x is GetDouble(88), converted like pa in
        ''' FHWA_adhesion_alpha. Worked case: q equal to unit_x gives exactly unit_x × pa, and a
        ''' negative q gives NaN.
        ''' </summary>
        Public Function FHWA_Rock_Fsn(ByRef qu_L_or_Rock_Cond_C As Double, ByRef pa As Double, ByRef un As ProjectInfoHelper.ProjectInfo2) As Double

            Dim unit_x As Double = BinaryResources.GetDouble(88)

            If un.UnitSystem <> BinaryResources.GetInt(3) Then
                unit_x *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(un.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
            End If

            FHWA_Rock_Fsn = unit_x * pa * Math.Sqrt(qu_L_or_Rock_Cond_C / unit_x)

        End Function

        ''' <summary>
        ''' Starts from the basic Fsn and multiplies it by a factor from FHWA_Rock_ae on a new
        ''' FHWA_DRILLED_PILE_METHODS instance. Em_Ei and bearsAny influence the result only through
        ''' that factor.
        ''' </summary>
        Public Function FHWA_Rock_Fsn(ByRef qu_L_or_Rock_cond_C As Double, ByRef pa As Double, ByRef un As ProjectInfoHelper.ProjectInfo2, Em_Ei As Double, ByRef bearsAny As Boolean) As Double

            FHWA_Rock_Fsn = FHWA_Rock_Fsn(qu_L_or_Rock_cond_C, pa, un)

            Dim ae As Double = New MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS().FHWA_Rock_ae(Em_Ei, bearsAny)

            FHWA_Rock_Fsn *= ae

        End Function

#End Region

#Region "IGM"

        ''' <summary>
        ''' IGM adhesion. The input ratio is unit-normalised, scaled by GetDouble(240) and capped.
        ''' It then feeds c1 and c2, giving c1·ratio^c2 capped at GetDouble(17). That is multiplied
        ''' by i and by tan(psiprime)/tan(GetDouble(3401)).
        ''' </summary>
        Public Function FHWA_IGM_Alpha(ByRef sigmaNByPa As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef psiprime As Double, ByRef beta As Double, ByRef bearsAny As Boolean, Rock_Em_Ei As Double) As Double

            Dim c1, c2 As Double
            Dim Rock_Alfa As Double 'Adhesion Factor
            Dim r As Double
            Dim i As Double

            r = sigmaNByPa
            ' Same SectionModulus ratio as FHWA_adhesion_alpha, applied here to the incoming ratio
            ' instead of to pa.
            If unit.UnitSystem <> BinaryResources.GetInt(3) Then
                r *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(unit.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
            End If

            Dim ratio As Double = BinaryResources.GetDouble(240) * r
            ' Capping ratio at GetDouble(60) caps the inputs to both c1 and c2, so every larger
            ' input gives the same alpha as the cap.
            ratio = System.Math.Min(ratio, BinaryResources.GetDouble(60))

            ' c1 = GetDouble(4290)·ratio^GetDouble(11) + GetDouble(4291)·ratio + GetDouble(4292),
            ' and c2 = GetDouble(4293)·ratio − GetDouble(4294), both evaluated at the capped
            ' ratio.
            c1 = BinaryResources.GetDouble(4290) * Math.Pow(ratio, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(4291) * ratio + BinaryResources.GetDouble(4292)
            c2 = BinaryResources.GetDouble(4293) * ratio - BinaryResources.GetDouble(4294)

            Rock_Alfa = System.Math.Min(c1 * Math.Pow(ratio, c2), BinaryResources.GetDouble(17))

            ' i comes from FHWA_Rock_ae with beta as its first argument. A beta below
            ' GetDouble(97) then overrides i with GetDouble(8).
            i = New MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS().FHWA_Rock_ae(beta, bearsAny)
            If beta < BinaryResources.GetDouble(97) Then i = BinaryResources.GetDouble(8)

            ' Math.Tan works in radians, so psiprime must be in radians for the ratio of tangents
            ' to mean what it is compared against.
            FHWA_IGM_Alpha = Rock_Alfa * i * Math.Tan(psiprime) / Math.Tan(BinaryResources.GetDouble(3401))

        End Function

        ''' <summary>
        ''' Result: GetDouble(58) × Nc × x × un.Gap / den, where x is depth_to_GWT capped at
        ''' ConstNomDen.
        ''' </summary>
        Public Function FHWA_IGM_sigmaNByPa(ByRef qu_L As Double, ByRef un As ProjectInfoHelper.ProjectInfo2, ByRef Su_Cohesive As Double, ByRef psiprime As Double, ByRef bearsAny As Boolean, ByRef stress_v0 As Double, ByRef depth_to_GWT As Double) As Double

            Dim ConstNomDen As Double = BinaryResources.GetDouble(359)
            Dim Nc As Double
            Dim den As Double
            ' Outside the base system, the cap GetDouble(359) is multiplied by GetDouble(448). The
            ' CALTRANS methods divide by the same resource.
            If un.UnitSystem > BinaryResources.GetInt(0) Then ConstNomDen *= BinaryResources.GetDouble(448)

            Dim x As Double = System.Math.Min(depth_to_GWT, ConstNomDen)

            Nc = BinaryResources.GetDouble(91)
            den = BinaryResources.GetDouble(4289)
            If un.UnitSystem > BinaryResources.GetInt(0) Then
                ' den and Nc are rescaled by SectionModulus and Gravity ratios between the fixed
                ' MaterialTable rows GetInt(1) and GetInt(0), so every non-base system gets the
                ' same factors.
                den *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus
                Nc *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Gravity / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity
            End If

            FHWA_IGM_sigmaNByPa = BinaryResources.GetDouble(58) * Nc * x * un.Gap / den

        End Function

        ''' <summary>
        ''' Nc is built from joint spacing relative to rock_Em and from thickness relative to
        ''' spacing. Nq rises linearly with sig_vo·un.Scale/rock_Em and is capped at GetDouble(894).
        ''' The result is GetDouble(43) × Nc × Nq × qu. A zero rock_Em or Joint_Spacing divides by
        ''' zero.
        ''' </summary>
        Public Function FHWA_1999_CanadianFoundationManual(rock_Em As Double, ByRef qu As Double, ByRef Joint_Spacing As Double, ByRef Joint_Thickness As Double, sig_vo As Double, ByRef un As ProjectInfoHelper.ProjectInfo2) As Double

            Dim Nc, Nq As Double

            ' Worked case: with Joint_Thickness = 0 the square root is exactly 1, so Nc =
            ' (GetDouble(43) + Joint_Spacing/rock_Em) / GetDouble(85).
            Nc = (BinaryResources.GetDouble(43) + Joint_Spacing / rock_Em) / (BinaryResources.GetDouble(85) * Math.Sqrt(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(443) * Joint_Thickness / Joint_Spacing))

            ' With sig_vo = 0, Nq is exactly GetDouble(9) before the cap.
            Nq = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(22) * (sig_vo * un.Scale / rock_Em)

            Nq = System.Math.Min(Nq, BinaryResources.GetDouble(894))

            FHWA_1999_CanadianFoundationManual = BinaryResources.GetDouble(43) * Nc * Nq * qu

        End Function

        ''' <summary>
        ''' Returns CBool(GetInt(1)) as soon as any test trips, and CBool(GetInt(0)) only when all
        ''' three pass. The tests are: converted uc at or below GetDouble(4298); spacing ratio
        ''' outside GetDouble(17) to GetDouble(11); thickness-to-spacing at or above GetDouble(456).
        ''' </summary>
        Public Function FHWA_1999_CanadianIsApplicable(ByRef rt_Con As Integer, ByRef uc As Double, ByRef un As ProjectInfoHelper.ProjectInfo2, ByRef Joint_Spacing As Double, ByRef Joint_Thickness As Double) As Boolean

            Dim ucCalc As Double = uc

            If un.UnitSystem > BinaryResources.GetInt(0) Then
                ' The conversion uses the Dx field of the convertor and works on the local ucCalc,
                ' so the ByRef uc keeps its value.
                ucCalc *= UnitConversions.DetermineUnitConvertor(un.UnitSystem, BinaryResources.GetInt(0)).Dx
            End If

            If ucCalc <= BinaryResources.GetDouble(4298) Then Return CBool(BinaryResources.GetInt(1))

            Dim testSpacing As Double = Joint_Spacing / uc

            ' Both bounds are strict, so a spacing ratio exactly equal to either bound passes this
            ' test.
            If testSpacing < BinaryResources.GetDouble(17) Or testSpacing > BinaryResources.GetDouble(11) Then Return CBool(BinaryResources.GetInt(1))

            testSpacing = Joint_Thickness / Joint_Spacing

            If testSpacing >= BinaryResources.GetDouble(456) Then Return CBool(BinaryResources.GetInt(1))

            Return CBool(BinaryResources.GetInt(0))

        End Function

#End Region

#End Region

#Region "Quick Matrix Population"

#Region "For skin friction on drilled shafts"

#Region "One'Neil and Reese methods"

        ''' <summary>
        ''' This chooses a side load-transfer curve from the layer's soil type, gravel content and
        ''' strength, and fills pyCurve in place.
        ''' </summary>
        Public Shared Sub OneilReeseSetPYsideCurve(ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef qs As Double, ByRef ho As Double, ByRef SoilProfile_Temp As EarthPressure.SoilLayer2, ByRef oUnit As ProjectInfoHelper.ProjectInfo2)

            ' deterSOIL starts at 0, the Integer default. Any path that assigns nothing reaches
            ' Case 0 in the Select below, the sand side curve.
            Dim SoilType As Integer
            Dim deterSOIL As Integer

            SoilType = SoilProfile_Temp.SoilType

            ' Type 0 splits on PercentGravel. Strictly between GetDouble(96) and GetDouble(87)
            ' gives GetInt(2), and strictly above GetDouble(87) gives GetInt(3). Exactly
            ' GetDouble(87), or at or below GetDouble(96), keeps the default.
            If SoilType = 0 Then
                If SoilProfile_Temp.PercentGravel > BinaryResources.GetDouble(96) And SoilProfile_Temp.PercentGravel < BinaryResources.GetDouble(87) Then
                    deterSOIL = BinaryResources.GetInt(2)
                ElseIf SoilProfile_Temp.PercentGravel > BinaryResources.GetDouble(87) Then
                    deterSOIL = BinaryResources.GetInt(3)
                End If
            ElseIf SoilType = 1 Then

                ' Type 1 gets GetInt(1) when FrictionAngle is above GetDouble(8), otherwise
                ' GetInt(0).
                deterSOIL = BinaryResources.GetInt(0)

                If SoilProfile_Temp.FrictionAngle > BinaryResources.GetDouble(8) Then
                    deterSOIL = BinaryResources.GetInt(1)
                End If
            ElseIf SoilType = 3 Then
                deterSOIL = BinaryResources.GetInt(3)

            ElseIf SoilType = 2 Then

                ' Type 2 is set only when Cohesion is above GetDouble(8) and FrictionAngle equals
                ' GetDouble(8) exactly; otherwise it keeps the default.
                If SoilProfile_Temp.Cohesion > BinaryResources.GetDouble(8) And SoilProfile_Temp.FrictionAngle = BinaryResources.GetDouble(8) Then
                    deterSOIL = BinaryResources.GetInt(0)

                End If
            ElseIf SoilType = 4 Then

                If SoilProfile_Temp.FrictionAngle = BinaryResources.GetDouble(8) Then
                    deterSOIL = BinaryResources.GetInt(0)
                Else
                    ' pp is GetDouble(11) converted from base units into project units, so the
                    ' Cohesion it is compared with must be in project units.
                    Dim pp As Double = BinaryResources.GetDouble(11)
                    If oUnit.UnitSystem > BinaryResources.GetInt(0) Then
                        pp *= UnitConversions.DetermineUnitConvertorStress(oUnit.UnitSystem, BinaryResources.GetInt(0))

                    End If

                    If SoilProfile_Temp.Cohesion >= pp Then
                        deterSOIL = BinaryResources.GetInt(0)

                    End If

                End If

            End If

            ' Case labels are the literals 0 to 3, while the assignments above use GetInt values.
            ' Any deterSOIL outside 0 to 3 leaves pyCurve exactly as the caller passed it.
            Select Case deterSOIL
                Case 0
                    Call Oneil_SetPYSandTrendline_SIDE(pyCurve, qs, ho)
                Case 1
                    Call Oneil_SetPYClayTrendline_SIDE(pyCurve, qs, ho)

                Case 2
                    Call Rollins_SetPYGravelTrendline_SIDE(pyCurve, qs, ho)
                Case 3
                    Call Rollins_SetPYGravellySoilsTrendline_SIDE(pyCurve, qs, ho)
            End Select
        End Sub

        ''' <summary>
        ''' Writes fixed normalised points, then scales each y by ho / GetDouble(88) and each P by
        ''' qs. A P table entry of GetDouble(9) therefore ends as GetDouble(9) × qs.
        ''' </summary>
        Public Shared Sub Oneil_SetPYSandTrendline_SIDE(ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef qs As Double, ByRef ho As Double)

            ' ReDim without Preserve discards any earlier arrays in pyCurve, so a previous curve
            ' is replaced, not extended. y and P get the same bound, GetInt(14) − 1.
            ReDim pyCurve.y(BinaryResources.GetInt(14) - 1)
            ReDim pyCurve.P(BinaryResources.GetInt(14) - 1)

            ' Points are stored at GetInt-derived indices, not in the order written. Entries the
            ' indices never reach keep the 0 that ReDim gives them.
            pyCurve.y(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            pyCurve.y(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(69)
            pyCurve.y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(467)
            pyCurve.y(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(82)
            pyCurve.y(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(5)
            pyCurve.y(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(22)
            pyCurve.y(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(17)
            pyCurve.y(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(111)
            pyCurve.y(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(2)
            pyCurve.y(BinaryResources.GetInt(20)) = BinaryResources.GetDouble(155)
            pyCurve.y(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(247)
            pyCurve.y(BinaryResources.GetInt(22)) = BinaryResources.GetDouble(9)
            pyCurve.y(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(51)
            pyCurve.y(BinaryResources.GetInt(24)) = BinaryResources.GetDouble(52)
            pyCurve.y(BinaryResources.GetInt(25)) = BinaryResources.GetDouble(230)
            pyCurve.y(BinaryResources.GetInt(26)) = BinaryResources.GetDouble(629)
            pyCurve.y(BinaryResources.GetInt(27)) = BinaryResources.GetDouble(15)
            pyCurve.y(BinaryResources.GetInt(28)) = BinaryResources.GetDouble(85)

            pyCurve.P(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            pyCurve.P(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(82)
            pyCurve.P(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(22)
            pyCurve.P(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(177)
            pyCurve.P(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(57)
            pyCurve.P(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(1865)
            pyCurve.P(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(247)
            pyCurve.P(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(2978)
            pyCurve.P(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(248)
            pyCurve.P(BinaryResources.GetInt(20)) = BinaryResources.GetDouble(1697)
            pyCurve.P(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(1694)
            pyCurve.P(BinaryResources.GetInt(22)) = BinaryResources.GetDouble(1781)
            pyCurve.P(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(1694)
            pyCurve.P(BinaryResources.GetInt(24)) = BinaryResources.GetDouble(1697)
            pyCurve.P(BinaryResources.GetInt(25)) = BinaryResources.GetDouble(725)
            pyCurve.P(BinaryResources.GetInt(26)) = BinaryResources.GetDouble(4299)
            pyCurve.P(BinaryResources.GetInt(27)) = BinaryResources.GetDouble(251)
            pyCurve.P(BinaryResources.GetInt(28)) = BinaryResources.GetDouble(251)

            ' The loop runs from GetInt(1) to P's upper bound for dimension GetInt(1), stepping by
            ' GetInt(0). It scales y and P at the same index, which stays in range because both
            ' arrays were sized alike.
            For i As Integer = BinaryResources.GetInt(1) To pyCurve.P.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                pyCurve.y(i) *= ho / BinaryResources.GetDouble(88)
                pyCurve.P(i) *= qs
            Next
        End Sub

        ''' <summary>
        ''' Same layout and scaling as the sand side curve. The y entries at GetInt(19) through
        ''' GetInt(26), and at GetInt(28), match the sand table; the P values all differ.
        ''' </summary>
        Public Shared Sub Oneil_SetPYClayTrendline_SIDE(ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef qs As Double, ByRef ho As Double)

            ReDim pyCurve.y(BinaryResources.GetInt(14) - 1)
            ReDim pyCurve.P(BinaryResources.GetInt(14) - 1)

            pyCurve.y(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            pyCurve.y(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(69)
            pyCurve.y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(1010)
            pyCurve.y(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(286)
            pyCurve.y(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(7)
            pyCurve.y(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(5)
            pyCurve.y(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(22)
            pyCurve.y(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(177)
            pyCurve.y(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(2)
            pyCurve.y(BinaryResources.GetInt(20)) = BinaryResources.GetDouble(155)
            pyCurve.y(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(247)
            pyCurve.y(BinaryResources.GetInt(22)) = BinaryResources.GetDouble(9)
            pyCurve.y(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(51)
            pyCurve.y(BinaryResources.GetInt(24)) = BinaryResources.GetDouble(52)
            pyCurve.y(BinaryResources.GetInt(25)) = BinaryResources.GetDouble(230)
            pyCurve.y(BinaryResources.GetInt(26)) = BinaryResources.GetDouble(629)
            pyCurve.y(BinaryResources.GetInt(27)) = BinaryResources.GetDouble(11)
            pyCurve.y(BinaryResources.GetInt(28)) = BinaryResources.GetDouble(85)

            pyCurve.P(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            pyCurve.P(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(82)
            pyCurve.P(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(22)
            pyCurve.P(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(111)
            pyCurve.P(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(979)
            pyCurve.P(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(251)
            pyCurve.P(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(2706)
            pyCurve.P(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(4300)
            pyCurve.P(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(4301)
            pyCurve.P(BinaryResources.GetInt(20)) = BinaryResources.GetDouble(1697)
            pyCurve.P(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(4302)
            pyCurve.P(BinaryResources.GetInt(22)) = BinaryResources.GetDouble(4303)
            pyCurve.P(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(2978)
            pyCurve.P(BinaryResources.GetInt(24)) = BinaryResources.GetDouble(2706)
            pyCurve.P(BinaryResources.GetInt(25)) = BinaryResources.GetDouble(846)
            pyCurve.P(BinaryResources.GetInt(26)) = BinaryResources.GetDouble(442)
            pyCurve.P(BinaryResources.GetInt(27)) = BinaryResources.GetDouble(4304)
            pyCurve.P(BinaryResources.GetInt(28)) = BinaryResources.GetDouble(155)

            For i As Integer = BinaryResources.GetInt(1) To pyCurve.P.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                pyCurve.y(i) *= ho / BinaryResources.GetDouble(88)
                pyCurve.P(i) *= qs
            Next
        End Sub

        ''' <summary>
        ''' Same layout as the sand side curve. Its y entries match the sand table at GetInt(2),
        ''' GetInt(15) through GetInt(24), and GetInt(28).
        ''' </summary>
        Public Shared Sub Rollins_SetPYGravelTrendline_SIDE(ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef qs As Double, ByRef ho As Double)

            ReDim pyCurve.y(BinaryResources.GetInt(14) - 1)
            ReDim pyCurve.P(BinaryResources.GetInt(14) - 1)

            pyCurve.y(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            pyCurve.y(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(434)
            pyCurve.y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(616)
            pyCurve.y(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(82)
            pyCurve.y(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(5)
            pyCurve.y(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(22)
            pyCurve.y(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(17)
            pyCurve.y(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(111)
            pyCurve.y(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(2)
            pyCurve.y(BinaryResources.GetInt(20)) = BinaryResources.GetDouble(155)
            pyCurve.y(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(247)
            pyCurve.y(BinaryResources.GetInt(22)) = BinaryResources.GetDouble(9)
            pyCurve.y(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(51)
            pyCurve.y(BinaryResources.GetInt(24)) = BinaryResources.GetDouble(52)
            pyCurve.y(BinaryResources.GetInt(25)) = BinaryResources.GetDouble(239)
            pyCurve.y(BinaryResources.GetInt(26)) = BinaryResources.GetDouble(843)
            pyCurve.y(BinaryResources.GetInt(27)) = BinaryResources.GetDouble(43)
            pyCurve.y(BinaryResources.GetInt(28)) = BinaryResources.GetDouble(85)

            pyCurve.P(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            pyCurve.P(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(286)
            pyCurve.P(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(5)
            pyCurve.P(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(968)
            pyCurve.P(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(23)
            pyCurve.P(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(909)
            pyCurve.P(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(33)
            pyCurve.P(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(147)
            pyCurve.P(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(383)
            pyCurve.P(BinaryResources.GetInt(20)) = BinaryResources.GetDouble(4305)
            pyCurve.P(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(4306)
            pyCurve.P(BinaryResources.GetInt(22)) = BinaryResources.GetDouble(2919)
            pyCurve.P(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(4307)
            pyCurve.P(BinaryResources.GetInt(24)) = BinaryResources.GetDouble(442)
            pyCurve.P(BinaryResources.GetInt(25)) = BinaryResources.GetDouble(725)
            ' P is GetDouble(9) at both GetInt(26) and GetInt(27), so after scaling those two
            ' points share the value GetDouble(9) × qs.
            pyCurve.P(BinaryResources.GetInt(26)) = BinaryResources.GetDouble(9)
            pyCurve.P(BinaryResources.GetInt(27)) = BinaryResources.GetDouble(9)
            pyCurve.P(BinaryResources.GetInt(28)) = BinaryResources.GetDouble(11)

            For i As Integer = BinaryResources.GetInt(1) To pyCurve.P.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                pyCurve.y(i) *= ho / BinaryResources.GetDouble(88)
                pyCurve.P(i) *= qs
            Next
        End Sub

        ''' <summary>
        ''' Same layout as the gravel side curve. y matches that table at GetInt(16) through
        ''' GetInt(25), GetInt(27) and GetInt(28).
        ''' </summary>
        Public Shared Sub Rollins_SetPYGravellySoilsTrendline_SIDE(ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef qs As Double, ByRef ho As Double)

            ReDim pyCurve.y(BinaryResources.GetInt(14) - 1)
            ReDim pyCurve.P(BinaryResources.GetInt(14) - 1)

            pyCurve.y(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            pyCurve.y(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(16)
            pyCurve.y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(4308)
            pyCurve.y(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(5)
            pyCurve.y(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(103)
            pyCurve.y(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(22)
            pyCurve.y(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(17)
            pyCurve.y(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(111)
            pyCurve.y(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(2)
            pyCurve.y(BinaryResources.GetInt(20)) = BinaryResources.GetDouble(155)
            pyCurve.y(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(247)
            pyCurve.y(BinaryResources.GetInt(22)) = BinaryResources.GetDouble(9)
            pyCurve.y(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(51)
            pyCurve.y(BinaryResources.GetInt(24)) = BinaryResources.GetDouble(52)
            pyCurve.y(BinaryResources.GetInt(25)) = BinaryResources.GetDouble(239)
            pyCurve.y(BinaryResources.GetInt(26)) = BinaryResources.GetDouble(4172)
            pyCurve.y(BinaryResources.GetInt(27)) = BinaryResources.GetDouble(43)
            pyCurve.y(BinaryResources.GetInt(28)) = BinaryResources.GetDouble(85)

            pyCurve.P(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            pyCurve.P(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(286)
            pyCurve.P(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(5)
            pyCurve.P(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(4309)
            pyCurve.P(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(3255)
            pyCurve.P(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(23)
            pyCurve.P(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(909)
            pyCurve.P(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(4310)
            pyCurve.P(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(707)
            pyCurve.P(BinaryResources.GetInt(20)) = BinaryResources.GetDouble(156)
            pyCurve.P(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(2980)
            pyCurve.P(BinaryResources.GetInt(22)) = BinaryResources.GetDouble(979)
            pyCurve.P(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(790)
            pyCurve.P(BinaryResources.GetInt(24)) = BinaryResources.GetDouble(2704)
            pyCurve.P(BinaryResources.GetInt(25)) = BinaryResources.GetDouble(4311)
            ' The last three P entries are all GetDouble(9), so the scaled curve ends on a plateau
            ' at GetDouble(9) × qs across those three displacements.
            pyCurve.P(BinaryResources.GetInt(26)) = BinaryResources.GetDouble(9)
            pyCurve.P(BinaryResources.GetInt(27)) = BinaryResources.GetDouble(9)
            pyCurve.P(BinaryResources.GetInt(28)) = BinaryResources.GetDouble(9)

            For i As Integer = BinaryResources.GetInt(1) To pyCurve.P.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                pyCurve.y(i) *= ho / BinaryResources.GetDouble(88)
                pyCurve.P(i) *= qs
            Next

        End Sub

#End Region

#End Region

#Region "For tip resistance on drilled shafts"

#Region "One'Neil and Reese methods"

        ''' <summary>
        ''' Fills GetInt(25) − 1 base points, then adds two more pairs with Array_InsertPoint. y is
        ''' then scaled by b / GetDouble(88) and P by qb.
        ''' </summary>
        Public Shared Sub Oneil_SetPYSandSoilsTrendline_TIP(ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef qb As Double, ByRef b As Double)

            ' ReDim replaces any previous arrays in pyCurve, so a tip curve never carries points
            ' over from a side curve written into the same object.
            ReDim pyCurve.y(BinaryResources.GetInt(25) - 1)
            ReDim pyCurve.P(BinaryResources.GetInt(25) - 1)

            pyCurve.y(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            pyCurve.y(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(1)
            pyCurve.y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(17)
            pyCurve.y(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(9)
            pyCurve.y(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(83)
            pyCurve.y(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(11)
            pyCurve.y(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(101)
            pyCurve.y(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(43)
            pyCurve.y(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(15)
            pyCurve.y(BinaryResources.GetInt(20)) = BinaryResources.GetDouble(60)
            pyCurve.y(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(92)
            pyCurve.y(BinaryResources.GetInt(22)) = BinaryResources.GetDouble(3153)
            pyCurve.y(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(4312)
            pyCurve.y(BinaryResources.GetInt(24)) = BinaryResources.GetDouble(88)

            pyCurve.P(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            pyCurve.P(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(1866)
            pyCurve.P(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(286)
            pyCurve.P(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(146)
            pyCurve.P(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(26)
            pyCurve.P(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(967)
            pyCurve.P(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(199)
            pyCurve.P(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(234)
            pyCurve.P(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(1884)
            pyCurve.P(BinaryResources.GetInt(20)) = BinaryResources.GetDouble(9)
            pyCurve.P(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(102)
            pyCurve.P(BinaryResources.GetInt(22)) = BinaryResources.GetDouble(461)
            pyCurve.P(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(3170)
            pyCurve.P(BinaryResources.GetInt(24)) = BinaryResources.GetDouble(4313)

            ' Inserts come in matching y and P pairs. The loop below reads only P's upper bound,
            ' so inserting into one array alone would misalign pairs and leave y partly unscaled
            ' or out of range.
            GeometryHelpers.Array_InsertPoint(pyCurve.y, BinaryResources.GetDouble(467), BinaryResources.GetInt(0))
            GeometryHelpers.Array_InsertPoint(pyCurve.P, BinaryResources.GetDouble(4314), BinaryResources.GetInt(0))

            GeometryHelpers.Array_InsertPoint(pyCurve.y, BinaryResources.GetDouble(490), BinaryResources.GetInt(0))
            GeometryHelpers.Array_InsertPoint(pyCurve.P, BinaryResources.GetDouble(4315), BinaryResources.GetInt(0))

            ' Scaling runs after the inserts, so the added points are scaled along with the base
            ' points.
            For i As Integer = BinaryResources.GetInt(1) To pyCurve.P.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                pyCurve.y(i) *= b / BinaryResources.GetDouble(88)
                pyCurve.P(i) *= qb
            Next

        End Sub

        ''' <summary>
        ''' Same procedure as the sand tip curve, with cohesive point values and two different
        ''' inserted pairs.
        ''' </summary>
        Public Shared Sub Oneil_SetPYCohesiveSoilsTrendline_TIP(ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef qb As Double, ByRef b As Double)

            ReDim pyCurve.y(BinaryResources.GetInt(25) - 1)
            ReDim pyCurve.P(BinaryResources.GetInt(25) - 1)

            pyCurve.y(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            pyCurve.y(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(82)
            pyCurve.y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(17)
            pyCurve.y(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(9)
            pyCurve.y(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(83)
            pyCurve.y(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(11)
            pyCurve.y(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(101)
            pyCurve.y(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(43)
            pyCurve.y(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(15)
            pyCurve.y(BinaryResources.GetInt(20)) = BinaryResources.GetDouble(60)
            pyCurve.y(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(94)
            pyCurve.y(BinaryResources.GetInt(22)) = BinaryResources.GetDouble(93)
            pyCurve.y(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(85)
            pyCurve.y(BinaryResources.GetInt(24)) = BinaryResources.GetDouble(88)

            pyCurve.P(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            pyCurve.P(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(16)
            pyCurve.P(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(169)
            pyCurve.P(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(967)
            pyCurve.P(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(924)
            pyCurve.P(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(155)
            pyCurve.P(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(2704)
            pyCurve.P(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(4316)
            pyCurve.P(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(248)
            pyCurve.P(BinaryResources.GetInt(20)) = BinaryResources.GetDouble(1694)
            pyCurve.P(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(4317)
            pyCurve.P(BinaryResources.GetInt(22)) = BinaryResources.GetDouble(4318)
            pyCurve.P(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(478)
            pyCurve.P(BinaryResources.GetInt(24)) = BinaryResources.GetDouble(1782)

            ' These are the cohesive tip curve's two extra pairs. Again each y insert is matched
            ' by a P insert before the scaling loop.
            GeometryHelpers.Array_InsertPoint(pyCurve.y, BinaryResources.GetDouble(16), BinaryResources.GetInt(0))
            GeometryHelpers.Array_InsertPoint(pyCurve.P, BinaryResources.GetDouble(69), BinaryResources.GetInt(0))
            GeometryHelpers.Array_InsertPoint(pyCurve.y, BinaryResources.GetDouble(69), BinaryResources.GetInt(0))
            GeometryHelpers.Array_InsertPoint(pyCurve.P, BinaryResources.GetDouble(3191), BinaryResources.GetInt(0))

            For i As Integer = BinaryResources.GetInt(1) To pyCurve.P.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                pyCurve.y(i) *= b / BinaryResources.GetDouble(88)
                pyCurve.P(i) *= qb
            Next
        End Sub

        ''' <summary>
        ''' This chooses the tip curve from the layer's soil type and strength and fills pyCurve in
        ''' place.
        ''' </summary>
        Public Shared Sub Oneil_Reese_SetTipCurve(ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef qb As Double, ByRef ho As Double, ByRef SoilProfile As EarthPressure.SoilLayer2, ByRef oUnit As ProjectInfoHelper.ProjectInfo2)

            ' deterSOIL starts at 0. Types 0 and 3, and any branch that assigns nothing, end on
            ' the sand tip curve.
            Dim SoilType, deterSOIL As Integer

            SoilType = SoilProfile.SoilType
            If SoilType = 1 Then
                ' Type 1 gets GetInt(1) when FrictionAngle equals GetDouble(8) exactly, otherwise
                ' GetInt(0).
                If SoilProfile.FrictionAngle = BinaryResources.GetDouble(8) Then
                    deterSOIL = BinaryResources.GetInt(1)
                Else
                    deterSOIL = BinaryResources.GetInt(0)
                End If
            ElseIf SoilType = 2 Then
                If SoilProfile.Cohesion > BinaryResources.GetDouble(8) And SoilProfile.FrictionAngle = BinaryResources.GetDouble(8) Then
                    deterSOIL = BinaryResources.GetInt(0)
                End If
            ElseIf SoilType = 4 Then
                If SoilProfile.FrictionAngle = BinaryResources.GetDouble(8) Then
                    deterSOIL = BinaryResources.GetInt(0)
                Else
                    ' The same project-unit cohesion threshold pp as in OneilReeseSetPYsideCurve.
                    Dim pp As Double = BinaryResources.GetDouble(11)
                    If oUnit.UnitSystem > BinaryResources.GetInt(0) Then
                        pp *= UnitConversions.DetermineUnitConvertorStress(oUnit.UnitSystem, BinaryResources.GetInt(0))

                    End If

                    If SoilProfile.Cohesion >= pp Then
                        deterSOIL = BinaryResources.GetInt(0)
                    End If

                End If

            End If

            ' ho is passed as the tip curve's b, the length that scales displacement. A deterSOIL
            ' that is neither 0 nor GetInt(0) leaves pyCurve unchanged.
            If deterSOIL = 0 Then
                Oneil_SetPYSandSoilsTrendline_TIP(pyCurve, qb, ho)
            ElseIf deterSOIL = BinaryResources.GetInt(0) Then
                Oneil_SetPYCohesiveSoilsTrendline_TIP(pyCurve, qb, ho)
            End If
        End Sub

#End Region

#End Region

#End Region


    End Class

End Module
