''' <summary>
''' Computes unit skin-friction and base-resistance values for a soil layer from an N60 blow count,
''' an effective vertical stress and an undrained shear strength cu. Returnfs and Return_Qult follow
''' the same path. Each picks a low, average and high coefficient set according to state, clamps N60
''' between two resource constants, and interpolates a coefficient with ReturnValBetweenLowAveHigh.
''' That coefficient is then multiplied by a square-root stress term in the matching cohesive or
''' non-cohesive helper. Each helper converts the stresses into the unit system identified by
''' BinaryResources.GetInt(3), works there, and converts the result back to the project's unit
''' system. No fields are held, so every result depends only on the arguments and BinaryResources.
''' </summary>
Module PileCapacityStatic

    Public Class PileCapacityCalculator

        ''' <summary>
        ''' Returns unit skin friction. A state equal to GetInt(0) takes the coefficients at
        ''' resources 92/94/93 and the cohesive formula; any other state takes resources 87/98/89
        ''' and the non-cohesive formula.
        ''' </summary>
        Public Function Returnfs(ByRef state As Integer,
                                 ByRef Vertical_Effective_Stress_kN_m2 As Double,
                                 ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2,
                                 ByRef N60 As Double,
                                 ByRef Length_m As Double,
                                 ByRef cu_Soil As Double) As Double
            Dim fs_val As Double
            If state = BinaryResources.GetInt(0) Then
                Dim sand_value As Double = BinaryResources.GetDouble(93)
                Dim average_value As Double = BinaryResources.GetDouble(94)
                Dim min_value As Double = BinaryResources.GetDouble(92)

                ' Clamping keeps currValue within resources 85 to 198. The lower bound equals the
                ' offset that ReturnValBetweenLowAveHigh subtracts, so the interpolation offset s
                ' is never negative on this path.
                Dim currValue As Double = Math.Max(N60, BinaryResources.GetDouble(85))
                currValue = Math.Min(currValue, BinaryResources.GetDouble(198))
                fs_val = ReturnValBetweenLowAveHigh(min_value, average_value, sand_value, currValue)
                ' The interpolated coefficient goes in as fs and is scaled by the stress-dependent
                ' square-root term. cu_Soil only affects the result on this branch.
                fs_val = ReturnQsiCohesive(cu_Soil,
                                           Vertical_Effective_Stress_kN_m2,
                                           getunitsystem,
                                           fs_val)
            Else
                Dim sand_value As Double = BinaryResources.GetDouble(89)
                Dim average_value As Double = BinaryResources.GetDouble(98)
                Dim min_value As Double = BinaryResources.GetDouble(87)

                Dim currValue As Double = Math.Max(N60, BinaryResources.GetDouble(85))
                currValue = Math.Min(currValue, BinaryResources.GetDouble(198))
                fs_val = ReturnValBetweenLowAveHigh(min_value, average_value, sand_value, currValue)
                ' The non-cohesive helper reads only the effective stress and the unit system, so
                ' cu_Soil has no influence when state is not GetInt(0).
                fs_val = ReturnQsiNonCohesive(Vertical_Effective_Stress_kN_m2,
                                              getunitsystem,
                                              fs_val)
            End If

            Return fs_val
        End Function


        ''' <summary>
        ''' Returns fs × √(resource87 × scaledStress − cu / resource97). The value is computed in
        ''' the GetInt(3) unit system and converted back to the project system before returning.
        ''' </summary>
        Public Function ReturnQsiCohesive(ByRef cu_Soil As Double,
                                          ByRef Vertical_Effective_Stress_kN_m2 As Double,
                                          ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2,
                                          ByRef fs As Double) As Double
            ' Local copies are needed because the parameters are ByRef. Scaling them in place
            ' would write the converted values back into the caller's variables.
            Dim cu_Soil_target As Double = cu_Soil
            Dim Vertical_Effective_Calc As Double = Vertical_Effective_Stress_kN_m2
            Dim convert As Double

            ' Both branches end with the same resource-240 scaling. In another unit system, cu and
            ' stress are first converted with one shared factor, since both are stresses.
            If getunitsystem.UnitSystem = BinaryResources.GetInt(3) Then
                Vertical_Effective_Calc *= BinaryResources.GetDouble(240)
            Else
                convert = UnitConversions.DetermineUnitConvertorStress(getunitsystem.UnitSystem, BinaryResources.GetInt(3))
                cu_Soil_target *= convert
                Vertical_Effective_Calc *= convert
                Vertical_Effective_Calc *= BinaryResources.GetDouble(240)
            End If


            ' A scaled stress under resource 9 returns the resource-8 value directly, skipping the
            ' square root and the back-conversion below. A stress above resource 92 is capped, so
            ' the result stops growing past that point.
            If Vertical_Effective_Calc < BinaryResources.GetDouble(9) Then
                Return BinaryResources.GetDouble(8)
            Else
                If Vertical_Effective_Calc > BinaryResources.GetDouble(92) Then Vertical_Effective_Calc = BinaryResources.GetDouble(92)
            End If

            ' If cu_Soil_target / resource97 exceeds resource87 × the capped stress, the bracket
            ' is negative. Math.Sqrt then returns NaN, which passes unchanged through the
            ' conversion below.
            Dim qsi As Double = fs * Math.Sqrt(BinaryResources.GetDouble(87) * Vertical_Effective_Calc - cu_Soil_target / BinaryResources.GetDouble(97))

            ' The arguments are the reverse of the earlier conversion call, taking the result from
            ' the GetInt(3) system back to the project system.
            If getunitsystem.UnitSystem <> BinaryResources.GetInt(3) Then
                convert = UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(3), getunitsystem.UnitSystem)
                qsi *= convert
            End If


            Return qsi
        End Function

        ''' <summary>
        ''' Piecewise-linear interpolation around average with offset s = currentValue − resource85.
        ''' For s up to resource 87 the slope is (average − low); above it the slope is (height −
        ''' average); both are divided by resource 359. Example: in the upper branch, an s of a
        ''' quarter of resource 359 gives average + 0.25 × (height − average).
        ''' </summary>
        Public Function ReturnValBetweenLowAveHigh(ByRef low As Double, ByRef average As Double, ByRef height As Double, ByVal currentValue As Double) As Double
            Dim sub_value As Double = currentValue - BinaryResources.GetDouble(85)

            If sub_value <= BinaryResources.GetDouble(87) Then
                Return average + (average - low) * sub_value / BinaryResources.GetDouble(359)
            End If


            Return average + (height - average) * sub_value / BinaryResources.GetDouble(359)
        End Function

        ''' <summary>
        ''' Uses the same conversion scheme as ReturnQsiCohesive but has no cu term. The result is
        ''' fs × √(scaledStress), with the stress bounded by resources 60 and 288 instead of 9 and
        ''' 92.
        ''' </summary>
        Public Function ReturnQsiNonCohesive(ByRef Vertical_Effective_Stress_kN_m2 As Double,
                                             ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2,
                                             ByRef fs As Double) As Double
            Dim Vertical_Effective_Calc As Double = Vertical_Effective_Stress_kN_m2
            Dim convert As Double

            If getunitsystem.UnitSystem = BinaryResources.GetInt(3) Then
                Vertical_Effective_Calc *= BinaryResources.GetDouble(240)
            Else
                convert = UnitConversions.DetermineUnitConvertorStress(getunitsystem.UnitSystem, BinaryResources.GetInt(3))
                Vertical_Effective_Calc *= convert
                Vertical_Effective_Calc *= BinaryResources.GetDouble(240)
            End If

            ' A stress under resource 60 returns the resource-8 value unconverted. A stress above
            ' resource 288 is capped, which bounds the result at fs × √(resource288) before the
            ' back-conversion.
            If Vertical_Effective_Calc < BinaryResources.GetDouble(60) Then
                Return BinaryResources.GetDouble(8)
            Else
                If Vertical_Effective_Calc > BinaryResources.GetDouble(288) Then Vertical_Effective_Calc = BinaryResources.GetDouble(288)
            End If

            Dim qsi As Double = fs * Math.Sqrt(Vertical_Effective_Calc)


            If getunitsystem.UnitSystem <> BinaryResources.GetInt(3) Then
                convert = UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(3), getunitsystem.UnitSystem)
                qsi *= convert
            End If

            Return qsi

        End Function

        ''' <summary>
        ''' Mirrors Returnfs step for step. It reads its base coefficients from resources
        ''' 1676/1675/1674 for GetInt(0) and 1679/1678/1677 otherwise, then finishes with the Qb
        ''' helpers instead of the Qsi ones.
        ''' </summary>
        Public Function Return_Qult(ByRef state As Integer,
                                    ByRef Vertical_Effective_Stress_kN_m2 As Double,
                                    ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2,
                                    ByRef N60 As Double,
                                    ByRef Length_m As Double,
                                    ByRef cu_Soil As Double) As Double
            Dim qb_val As Double
            If state = BinaryResources.GetInt(0) Then
                Dim sand_value As Double = BinaryResources.GetDouble(1674)
                Dim average_value As Double = BinaryResources.GetDouble(1675)
                Dim min_value As Double = BinaryResources.GetDouble(1676)

                Dim currValue As Double = Math.Max(N60, BinaryResources.GetDouble(85))
                currValue = Math.Min(currValue, BinaryResources.GetDouble(198))
                qb_val = ReturnValBetweenLowAveHigh(min_value, average_value, sand_value, currValue)
                qb_val = ReturnQbCohesive(cu_Soil,
                                          Vertical_Effective_Stress_kN_m2,
                                          getunitsystem,
                                          qb_val)
            Else
                Dim sand_value As Double = BinaryResources.GetDouble(1677)
                Dim average_value As Double = BinaryResources.GetDouble(1678)
                Dim min_value As Double = BinaryResources.GetDouble(1679)

                Dim currValue As Double = Math.Max(N60, BinaryResources.GetDouble(85))
                currValue = Math.Min(currValue, BinaryResources.GetDouble(198))
                qb_val = ReturnValBetweenLowAveHigh(min_value, average_value, sand_value, currValue)
                qb_val = ReturnQbiNonCohesive(Vertical_Effective_Stress_kN_m2,
                                              getunitsystem,
                                              qb_val)
            End If

            Return qb_val
        End Function

        ''' <summary>
        ''' Arithmetic is identical to ReturnQsiCohesive (same thresholds 9 and 92, same cu term)
        ''' but is applied to the base coefficient qb. Side and base values stay consistent only if
        ''' the two methods are edited together.
        ''' </summary>
        Public Function ReturnQbCohesive(ByRef cu_Soil As Double,
                                         ByRef Vertical_Effective_Stress_kN_m2 As Double,
                                         ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2,
                                         ByRef qb As Double) As Double
            Dim cu_Soil_target As Double = cu_Soil
            Dim Vertical_Effective_Calc As Double = Vertical_Effective_Stress_kN_m2
            Dim convert As Double

            If getunitsystem.UnitSystem = BinaryResources.GetInt(3) Then
                Vertical_Effective_Calc *= BinaryResources.GetDouble(240)
            Else
                convert = UnitConversions.DetermineUnitConvertorStress(getunitsystem.UnitSystem, BinaryResources.GetInt(3))
                cu_Soil_target *= convert
                Vertical_Effective_Calc *= convert
                Vertical_Effective_Calc *= BinaryResources.GetDouble(240)
            End If


            ' As in the skin-friction version, a low stress returns the resource-8 value without
            ' the back-conversion.
            If Vertical_Effective_Calc < BinaryResources.GetDouble(9) Then
                Return BinaryResources.GetDouble(8)
            Else
                If Vertical_Effective_Calc > BinaryResources.GetDouble(92) Then Vertical_Effective_Calc = BinaryResources.GetDouble(92)
            End If

            ' A negative bracket gives NaN here as well, since cu is subtracted before the square
            ' root.
            Dim qbi As Double = qb * Math.Sqrt(BinaryResources.GetDouble(87) * Vertical_Effective_Calc - cu_Soil_target / BinaryResources.GetDouble(97))

            If getunitsystem.UnitSystem <> BinaryResources.GetInt(3) Then
                convert = UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(3), getunitsystem.UnitSystem)
                qbi *= convert
            End If


            Return qbi
        End Function

        ''' <summary>
        ''' Same bounds (resources 60 and 288) and the same √(stress) scaling as
        ''' ReturnQsiNonCohesive, applied to qb.
        ''' </summary>
        Public Function ReturnQbiNonCohesive(ByRef Vertical_Effective_Stress_kN_m2 As Double,
                                             ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2,
                                             ByRef qb As Double) As Double
            Dim Vertical_Effective_Calc As Double = Vertical_Effective_Stress_kN_m2
            Dim convert As Double

            If getunitsystem.UnitSystem = BinaryResources.GetInt(3) Then
                Vertical_Effective_Calc *= BinaryResources.GetDouble(240)
            Else
                convert = UnitConversions.DetermineUnitConvertorStress(getunitsystem.UnitSystem, BinaryResources.GetInt(3))
                Vertical_Effective_Calc *= convert
                Vertical_Effective_Calc *= BinaryResources.GetDouble(240)
            End If

            If Vertical_Effective_Calc < BinaryResources.GetDouble(60) Then
                Return BinaryResources.GetDouble(8)
            Else
                If Vertical_Effective_Calc > BinaryResources.GetDouble(288) Then Vertical_Effective_Calc = BinaryResources.GetDouble(288)
            End If

            ' The result grows with the square root of stress. For example, a fourfold increase in
            ' capped stress doubles qbi.
            Dim qbi As Double = qb * Math.Sqrt(Vertical_Effective_Calc)


            If getunitsystem.UnitSystem <> BinaryResources.GetInt(3) Then
                convert = UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(3), getunitsystem.UnitSystem)
                qbi *= convert
            End If

            Return qbi

        End Function

        ''' <summary>
        ''' The class has no fields, so construction needs no setup.
        ''' </summary>
        Sub New()

        End Sub
    End Class

End Module
