' Picks the lateral earth pressure coefficient K for one stress point on a helical pile shaft,
' based on the shaft friction method in the analysis settings. Most methods first take the
' boring's Ko for the layer. They then replace it with a method-specific correlation when the soil
' type and guard values allow, so the last assignment that runs is the value returned. The
' Nordlund method is further split by an adjustment setting and combines Kd, Cd and a delta ratio
' obtained from a separate pile calculator. Apart from the returned K, the only value the function
' itself writes back is the sample's cohesion in one branch.
Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Apart from Sample.Cohesion in the Fleming_Alt branch, none of the ByRef arguments is
        ''' assigned here. A negative LayerIndex skips the boring Ko lookup. A negative Distance,
        ''' RoughCoeff or QC_OCR disables every correlation that tests it, leaving Ko (or 0) in
        ''' place.
        ''' </summary>
        Public Function Set_StressPointLateralStress_K(ByVal methodsSetting As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                                       ByRef boringData As BoringHelpers.Boring,
                                                       ByRef LayerIndex As Integer,
                                                       ByRef Sample As EarthPressure.SoilLayer2,
                                                       ByRef EffStress As Double,
                                                       ByRef QC_OCR As Double,
                                                       ByRef RF_OCR As Double,
                                                       ByRef DFR As Double,
                                                       ByRef NDFR As Integer,
                                                       ByRef Distance As Integer,
                                                       ByRef PassiveCone As Double,
                                                       ByRef ActiveCone As Double,
                                                       ByRef RoughCoeff As Double,
                                                       ByRef helicalPile As MOD_Helical.Helical_Pile,
                                                       ByRef CalculatedBeta As Boolean,
                                                       ByRef AskBetaCSV As Integer) As Double

            ' Zero is returned for any friction method without a case below. It is also returned
            ' when LayerIndex is negative and none of the branch's correlations applies.
            Set_StressPointLateralStress_K = 0

            ' Inside each case, later assignments overwrite earlier ones, so the order of the
            ' blocks sets the priority. A correlation whose conditions hold replaces the layer Ko.
            Select Case methodsSetting.Shaft_Friction_Method

                Case HelixPile.ShaftFrictionMethods.API_2000
                    If LayerIndex >= 0 Then
                        Set_StressPointLateralStress_K = boringData.Ko(LayerIndex)
                    End If

                    ' Sand, SandSilt and SiltSand switch to the Mayne–Kulhawy Ko from PassiveCone
                    ' and the friction angle only when the settings ask for OCR estimated from
                    ' SPT. Clays and gravels keep the boring Ko.
                    If Distance >= 0 And methodsSetting.Soil_EstimateOCR_FromSPT = True Then
                        If Sample.SoilType = geo.SoilTypes.Sand Or Sample.SoilType = geo.SoilTypes.SandSilt Or Sample.SoilType = geo.SoilTypes.SiltSand Then
                            Set_StressPointLateralStress_K = EarthPressure.Ko_MayneKullhawy_1982_Sands(PassiveCone, Sample.FrictionAngle, False)
                        End If
                    End If

                Case HelixPile.ShaftFrictionMethods.Clay
                    ' There is no Ko fallback here, and K depends only on the friction angle. A
                    ' friction angle of 0 gives 0.8, and 10 gives 0.8 * e^-2.7 ≈ 0.054.
                    Set_StressPointLateralStress_K = 0.8 * Math.Exp(-0.27 * Sample.FrictionAngle)

                Case HelixPile.ShaftFrictionMethods.CaquotKerisel_Revised_Nowatzki
                    ' The positive-angle test keeps tan(phi) away from zero in the divisor.
                    ' Otherwise the layer Ko is used, or 0 when LayerIndex is negative.
                    If Sample.FrictionAngle > 0 Then
                        Set_StressPointLateralStress_K = 0.67 * Math.Exp(-0.246 * Sample.FrictionAngle) / Math.Tan(GeometryHelpers.ToRadians(Sample.FrictionAngle))
                    Else
                        If LayerIndex >= 0 Then
                            Set_StressPointLateralStress_K = boringData.Ko(LayerIndex)
                        End If
                    End If

                Case HelixPile.ShaftFrictionMethods.HQburst_Carter
                    If LayerIndex >= 0 Then
                        Set_StressPointLateralStress_K = boringData.Ko(LayerIndex)
                    End If

                    ' All four guards must hold before the N-based sand correlation replaces Ko.
                    ' The friction angle is passed in radians.
                    If Sample.FrictionAngle > 0 And RoughCoeff >= 0 And QC_OCR >= 0 And Distance >= 0 Then

                        Dim BetaSolve As New FhwaPileCapacity.FhwaCalculator

                        Set_StressPointLateralStress_K = BetaSolve.FHWA_Ksands_Nspt(RoughCoeff, QC_OCR, _
                                                                                    CountryLookup.Project3D.GeneralInfo, Sample.FrictionAngle * Math.PI / 180)
                    End If

                Case HelixPile.ShaftFrictionMethods.HQburst_Cor_Gravel_Initial_Set
                    If LayerIndex >= 0 Then
                        Set_StressPointLateralStress_K = boringData.Ko(LayerIndex)
                    End If

                    ' Sand and SandSilt always use the alternative sands/silts correlation with no
                    ' further guards. SiltSand uses the N-based correlation only when the guards
                    ' pass. Every other soil keeps Ko.
                    If Sample.SoilType = geo.SoilTypes.Sand Or Sample.SoilType = geo.SoilTypes.SandSilt Then
                        Dim BetaSolve As New FhwaPileCapacity.FhwaCalculator
                        Set_StressPointLateralStress_K = BetaSolve.FHWA_KsandsSilts_Alt(Sample, QC_OCR, CountryLookup.Project3D.GeneralInfo, ActiveCone, False)
                    Else
                        If Sample.FrictionAngle > 0 And RoughCoeff >= 0 And QC_OCR >= 0 And Distance >= 0 AndAlso Sample.SoilType = geo.SoilTypes.SiltSand Then
                            'estimate OCR from N
                            Dim BetaSolve As New FhwaPileCapacity.FhwaCalculator
                            Set_StressPointLateralStress_K = BetaSolve.FHWA_Ksands_Nspt(RoughCoeff, QC_OCR, _
                                                                                        CountryLookup.Project3D.GeneralInfo, Sample.FrictionAngle * Math.PI / 180)
                        End If
                    End If

                Case HelixPile.ShaftFrictionMethods.Fleming_Alt
                    'page 275 fleming on alluvial gravel lower modulus so Ex10 = 1850 *N60/D
                    'stress Ksands

                    'Note to set OCR in Ksands_n60 Initial Ksands*
                    If LayerIndex >= 0 Then
                        Set_StressPointLateralStress_K = boringData.Ko(LayerIndex)
                    End If

                    ' The Ko just assigned is passed to the correlation as its starting K, so with
                    ' a negative LayerIndex the callee receives 0.
                    If Sample.FrictionAngle > 0 And RoughCoeff >= 0 And QC_OCR >= 0 And Distance >= 0 Then
                        Dim BetaSolve As New FhwaPileCapacity.FhwaCalculator
                        Set_StressPointLateralStress_K = BetaSolve.FHWA_DDpiles_KsandsSilts_n60(RoughCoeff, Sample, CountryLookup.Project3D.GeneralInfo, _
                                                                                                Set_StressPointLateralStress_K, ActiveCone, False)
                        ' Sample is ByRef, so zeroing cohesion for Sand and SandSilt changes the
                        ' caller's layer as well as this calculation.
                        If Sample.SoilType = geo.SoilTypes.SandSilt Or Sample.SoilType = geo.SoilTypes.Sand Then
                            Sample.Cohesion = 0
                        End If
                    End If

                Case HelixPile.ShaftFrictionMethods.USER_PROGRAMMED
                    If LayerIndex >= 0 Then
                        Set_StressPointLateralStress_K = boringData.Ko(LayerIndex)
                    End If

                    ' This uses the same logic as the API_2000 case: the boring Ko, replaced by
                    ' Mayne–Kulhawy for sand-type soils when SPT-based OCR estimation is on.
                    If Distance >= 0 And methodsSetting.Soil_EstimateOCR_FromSPT = True Then
                        If Sample.SoilType = geo.SoilTypes.Sand Or Sample.SoilType = geo.SoilTypes.SandSilt Or Sample.SoilType = geo.SoilTypes.SiltSand Then
                            Set_StressPointLateralStress_K = EarthPressure.Ko_MayneKullhawy_1982_Sands(PassiveCone, Sample.FrictionAngle, False)
                        End If
                    End If

                Case HelixPile.ShaftFrictionMethods.Caltrans_AverageLines
                    If LayerIndex >= 0 Then
                        Set_StressPointLateralStress_K = boringData.Ko(LayerIndex)
                    End If

                    If Distance >= 0 Then
                        ' Sand-type layers take the FHWA 1999 beta value, which needs a
                        ' non-negative Distance but no friction angle guard.
                        If Sample.SoilType = geo.SoilTypes.Sand Or Sample.SoilType = geo.SoilTypes.SandSilt Or Sample.SoilType = geo.SoilTypes.SiltSand Then
                            Dim PileaCOmputes As New PileCapacityMethods.PileCapacity
                            Set_StressPointLateralStress_K = PileaCOmputes.FHWA_1999_BetaSands(RoughCoeff, LayerIndex, CountryLookup.Project3D.GeneralInfo, Sample.SoilType, CalculatedBeta, Sample.PercentGravel)

                        End If

                        ' Gravel with zero cohesion takes the IGM Ko only when SPT-based OCR
                        ' estimation is enabled. The sand test above excludes gravel, so at most
                        ' one of the two overrides applies.
                        If Sample.SoilType = geo.SoilTypes.Gravel And Sample.Cohesion = 0 And methodsSetting.Soil_EstimateOCR_FromSPT Then
                            Set_StressPointLateralStress_K = EarthPressure.Estimate_IGM_Koi_FHWA_1999(RoughCoeff, ActiveCone, _
                                                                                                      Sample.FrictionAngle, CountryLookup.Project3D.GeneralInfo, False)
                        End If
                    End If
                Case HelixPile.ShaftFrictionMethods.Norlund

                    If LayerIndex >= 0 Then
                        Set_StressPointLateralStress_K = boringData.Ko(LayerIndex)
                    End If

                    ' Each sub-method starts from the layer Ko. It replaces Ko only for soil that
                    ' is neither clay nor gravel and has a positive friction angle.
                    Select Case methodsSetting.NorlandAdjustmentMethod

                        Case HelixPile.NorlandAdjustmentMethod.None_Rankine
                            If Sample.FrictionAngle > 0 And Sample.SoilType <> geo.SoilTypes.Clay And Sample.SoilType <> geo.SoilTypes.Gravel And Sample.SoilType <> geo.SoilTypes.Clay Then
                                Dim Nordlund As New PileAdhesionModule.PileCalculator
                                Dim Kdsq, Cd As Double
                                ' Delta is a ratio that multiplies the friction angle in the
                                ' equation below. A value of exactly 1.0 skips the Cd lookup and
                                ' uses Cd = 1.
                                Dim Delta As Double = Nordlund.Norlund_DeltaByFriction_for_PileType(RF_OCR, NDFR, CountryLookup.Project3D.GeneralInfo)
                                ' The result is Cd * Kd * sin(phi*Delta + DFR) / cos(DFR), with
                                ' angles converted from degrees. For example, Kd = 2, phi = 30,
                                ' Delta = 1 and DFR = 0 give 2 * sin(30°) = 1.0.
                                Kdsq = Nordlund.getKdvalues(helicalPile, Sample.FrictionAngle, NDFR, RF_OCR, DFR, CountryLookup.Project3D.GeneralInfo)
                                If Delta <> 1.0 Then
                                    Cd = Nordlund.getCdValues(Sample.FrictionAngle, Delta, CountryLookup.Project3D.GeneralInfo)
                                Else
                                    Cd = 1.0
                                End If
                                'Equation 78-1b
                                Set_StressPointLateralStress_K = Cd * Kdsq * Math.Sin(Sample.FrictionAngle * Math.PI / 180 * Delta + DFR * Math.PI / 180) / Math.Cos(DFR * Math.PI / 180)
                            End If
                        Case HelixPile.NorlandAdjustmentMethod.Page_2_5_Pile_Stress_Graph
                            If Sample.FrictionAngle > 0 And Sample.SoilType <> geo.SoilTypes.Clay And Sample.SoilType <> geo.SoilTypes.Gravel And Sample.SoilType <> geo.SoilTypes.Clay Then
                                Dim Nordlund As New PileAdhesionModule.PileCalculator
                                Dim Kdsq, Cd As Double
                                Dim Delta As Double = Nordlund.Norlund_DeltaByFriction_for_PileType(RF_OCR, NDFR, CountryLookup.Project3D.GeneralInfo)
                                Kdsq = Nordlund.getKdvalues(helicalPile, Sample.FrictionAngle, NDFR, RF_OCR, DFR, CountryLookup.Project3D.GeneralInfo)
                                If Delta <> 1.0 Then
                                    ' Delta is capped at the setting divided by geo.FACTDR only
                                    ' for the three listed pile types. Other pile types keep the
                                    ' looked-up Delta, and the capped value feeds both Cd and the
                                    ' final sine term.
                                    Select Case NDFR

                                        Case geo.PileType.Timber_d
                                            Delta = Math.Min(Delta, methodsSetting.DFRP / geo.FACTDR)
                                        Case geo.PileType.Steel_mat_sheet_d
                                            Delta = Math.Min(Delta, methodsSetting.DFRC / geo.FACTDR)
                                        Case geo.PileType.concrete_precast_d
                                            Delta = Math.Min(Delta, methodsSetting.DFRP / geo.FACTDR)

                                    End Select
                                    Cd = Nordlund.getCdValues(Sample.FrictionAngle, Delta, CountryLookup.Project3D.GeneralInfo)
                                Else
                                    Cd = 1.0
                                End If
                                'Equation 78-1b
                                Set_StressPointLateralStress_K = Cd * Kdsq * Math.Sin(Sample.FrictionAngle * Math.PI / 180 * Delta + DFR * Math.PI / 180) / Math.Cos(DFR * Math.PI / 180)
                            End If
                        Case HelixPile.NorlandAdjustmentMethod.Norland_1979
                            If Sample.FrictionAngle > 0 And Sample.SoilType <> geo.SoilTypes.Clay And Sample.SoilType <> geo.SoilTypes.Gravel And Sample.SoilType <> geo.SoilTypes.Clay Then
                                Dim Nordlund As New PileAdhesionModule.PileCalculator
                                Dim Kd, Cd, Delta As Double

                                ' This captures the value assigned just above, before any
                                ' override: the layer Ko, or 0 when LayerIndex is negative. It is
                                ' reused both to reduce Kd and as a separate term in the result.
                                Dim Ko As Double = Set_StressPointLateralStress_K

                                Dim ro As Double = RF_OCR
                                ' root2 is sqrt(4*RF_OCR/π); for example, RF_OCR = π/4 gives root2
                                ' = 1.
                                Dim root2 As Double = System.Math.Sqrt(4 * RF_OCR / Math.PI)

                                Dim Cto As Double = QC_OCR / root2
                                ' Flooring Cto at 0.6 keeps Cdo = min(1, 0.6/Cto) within (0, 1].
                                ' For example, QC_OCR = 1.2 with root2 = 1 gives Cto = 1.2 and Cdo
                                ' = 0.5, while any Cto up to 0.6 gives Cdo = 1.
                                Cto = Math.Max(0.6, Cto)

                                Dim Cdo As Double = Math.Min(1.0, 0.6 / Cto)

                                Dim C As Double = 1.0

                                Dim StressMetric_Multi As Double = 1.0
                                ' The two QC_OCR thresholds are scaled by 21.5 when UnitSystem is
                                ' above 0, so the same C curve is used in both unit systems.
                                If CountryLookup.Project3D.GeneralInfo.UnitSystem > 0 Then
                                    StressMetric_Multi = 21.5
                                End If
                                Dim stress1 As Double = 5.0 * StressMetric_Multi
                                Dim stress2 As Double = 9.3 * StressMetric_Multi

                                ' C stays 1 up to stress1, falls linearly to 0.333 at stress2 and
                                ' is 1/3 beyond. In the unscaled case, QC_OCR = 7.15 gives C = 1 −
                                ' 0.667 * 2.15/4.3 ≈ 0.667.
                                If QC_OCR > stress1 And QC_OCR <= stress2 Then
                                    C = 1.0 - 0.667 * (QC_OCR - stress1) / (stress2 - stress1)
                                ElseIf QC_OCR > stress2 Then
                                    C = 1.0 / 3.0
                                End If
                                ' The RF_OCR value used for the Delta and Kd lookups is reduced by
                                ' Cdo^0.2. With Cdo = 0.5 it is multiplied by about 0.871.
                                ro *= Cdo ^ 0.2

                                Delta = Nordlund.Norlund_DeltaByFriction_for_PileType(ro, NDFR, CountryLookup.Project3D.GeneralInfo)
                                Kd = Nordlund.getKdvalues(helicalPile, Sample.FrictionAngle, NDFR, ro, DFR, CountryLookup.Project3D.GeneralInfo)
                                Dim ReducedKd As Double
                                If Delta <> 1.0 Then
                                    ' For the listed pile types, both Delta and Kd are capped. Kd
                                    ' cannot exceed C times the Rankine passive coefficient for
                                    ' the layer's friction angle.
                                    Select Case NDFR

                                        Case geo.PileType.Wood_d
                                            Delta = Math.Min(Delta, methodsSetting.DFRP / geo.FACTDR)
                                            Kd = Math.Min(Kd, C * EarthPressure.Rankine_Kp(Sample.FrictionAngle, False))
                                        Case geo.PileType.Steel_mat_sheet_d
                                            Delta = Math.Min(Delta, methodsSetting.DFRC / geo.FACTDR)
                                            Kd = Math.Min(Kd, C * EarthPressure.Rankine_Kp(Sample.FrictionAngle, False))
                                        Case geo.PileType.concrete_precast_grooveBottom_d
                                            Delta = Math.Min(Delta, methodsSetting.DFRP / geo.FACTDR)
                                            Kd = Math.Min(Kd, C * EarthPressure.Rankine_Kp(Sample.FrictionAngle, False))
                                        Case geo.PileType.Timber_d
                                            Delta = Math.Min(Delta, methodsSetting.DFRP / geo.FACTDR)
                                            Kd = Math.Min(Kd, C * EarthPressure.Rankine_Kp(Sample.FrictionAngle, False))
                                    End Select
                                    Cd = Nordlund.getCdValues(Sample.FrictionAngle, Delta, CountryLookup.Project3D.GeneralInfo)
                                Else
                                    Cd = 1.0
                                End If
                                'Equation 78-1b

                                ReducedKd = Math.Max(Kd - Ko, 0)
                                ' Only the part of Kd above Ko is used, never negative, scaled by
                                ' sqrt(Cdo). For example, Kd = 2, Ko = 0.5 and Cdo = 0.5 give 1.5
                                ' * 0.707 ≈ 1.06.
                                ReducedKd *= Cdo ^ 0.5

                                ' The reduced Kd goes through the same equation form as the other
                                ' sub-methods, then Ko * tan(phi*Delta) * cos(DFR) is added. A Ko
                                ' contribution therefore remains even when Kd ≤ Ko.
                                Set_StressPointLateralStress_K = Cd * ReducedKd * Math.Sin(Sample.FrictionAngle * Math.PI / 180 * Delta + DFR * Math.PI / 180) / Math.Cos(DFR * Math.PI / 180) + Ko * Math.Tan(Sample.FrictionAngle * Math.PI / 180 * Delta) * Math.Cos(DFR * Math.PI / 180)
                            End If
                    End Select
                Case HelixPile.ShaftFrictionMethods.Caltrans_Cohesionless
                    If LayerIndex >= 0 Then
                        Set_StressPointLateralStress_K = boringData.Ko(LayerIndex)
                    End If

                    ' The overrides below need a non-negative Distance; otherwise the boring Ko
                    ' (or 0) is returned.
                    If Distance >= 0 Then

                        Dim capacityMethods As New PileCapacityMethods.PileCapacity
                        If Sample.SoilType = geo.SoilTypes.Sand Or Sample.SoilType = geo.SoilTypes.SandSilt Or Sample.SoilType = geo.SoilTypes.SiltSand Then

                            ' The comparison groups as (CalculatedBeta = False) = True. The
                            ' Caltrans Ko path, the only use of EffStress here, runs when
                            ' CalculatedBeta is False; otherwise the FHWA 1999 beta value is used.
                            If CalculatedBeta = False = True Then
                                Set_StressPointLateralStress_K = capacityMethods.CALTRANS_CohesionlessSideResistanceDrilledShafts_Ko(ActiveCone, CountryLookup.Project3D.GeneralInfo, QC_OCR, EffStress, Sample.SoilType)
                            Else
                                If Sample.SoilType = geo.SoilTypes.Sand Or Sample.SoilType = geo.SoilTypes.SandSilt Or Sample.SoilType = geo.SoilTypes.SiltSand Then

                                    Set_StressPointLateralStress_K = capacityMethods.FHWA_1999_BetaSands(RoughCoeff, LayerIndex, CountryLookup.Project3D.GeneralInfo, Sample.SoilType, CalculatedBeta, Sample.PercentGravel)
                                End If

                            End If
                        End If

                        ' As in Caltrans_AverageLines, zero-cohesion gravel takes the IGM Ko only
                        ' when SPT-based OCR estimation is enabled.
                        If Sample.SoilType = geo.SoilTypes.Gravel And Sample.Cohesion = 0 And methodsSetting.Soil_EstimateOCR_FromSPT Then
                            Set_StressPointLateralStress_K = EarthPressure.Estimate_IGM_Koi_FHWA_1999(RoughCoeff, ActiveCone, Sample.FrictionAngle, CountryLookup.Project3D.GeneralInfo, False)
                        End If

                    End If
            End Select

        End Function

    End Class

End Module
