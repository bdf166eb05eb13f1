''' <summary>
''' Selects and evaluates soil-resistance tables for skin friction and base resistance by delegating
''' to CPT_GermanCode functions. Return_fs and Return_qUlt route on the same flags. A blocked state
''' sends both to the bored-pile cohesive functions, which are driven by cu. Otherwise, a state
''' equal to BinaryResources.GetInt(3) selects among Tables 1 to 5, and any other state selects the
''' bored-pile non-cohesive functions. Each wrapper scales its input by a factor into the GetInt(3)
''' unit system, calls CPT_GermanCode, and divides the result by the same factor to return to the
''' project's units. All methods are Shared and keep no state.
''' </summary>
Module PileResistanceTables

    Partial Public Class PileResistanceCalculator

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Returns unit skin friction. Blocked_state takes precedence over state and every other
        ''' flag. On the GetInt(3) path, Soil_State selects Table 5; otherwise Missing_state chooses
        ''' Table 2 over Table 4. α is passed through unchanged to whichever table runs.
        ''' </summary>
        Public Shared Function Return_fs(ByRef state As Integer,
                                         ByRef N60 As Double,
                                         ByRef Blocked_state As Boolean,
                                         ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2,
                                         ByVal Vertical_Effective_Stress_kN_m2 As Double,
                                         ByRef Missing_state As Boolean,
                                         ByVal Soil_State As Boolean,
                                         ByRef cu_Soil As Double,
                                         Optional α As Boolean = False) As Double


            ' Every path below assigns fs_val before returning, so this starting value is never
            ' what the method returns.
            Dim fs_val As Double = BinaryResources.GetDouble(8)

            If Blocked_state Then
                ' In the blocked case the friction is driven by cu_Soil; N60, state and the other
                ' flags are not consulted.
                fs_val = GetBoredPileSkinFriction_Cohesive(cu_Soil, Vertical_Effective_Stress_kN_m2, getunitsystem)

                Return fs_val
            End If


            ' Case BinaryResources.GetInt(3) is evaluated at run time. VB allows non-constant Case
            ' expressions, and the first matching Case is taken.
            Select Case state
                Case BinaryResources.GetInt(3)
                    ' Soil_State is checked before Missing_state, so when Soil_State is True,
                    ' Missing_state has no effect.
                    If Not Soil_State Then

                        If Missing_state Then
                            fs_val = GetOuterSkinFriction_Table2(N60, α, Vertical_Effective_Stress_kN_m2, getunitsystem)
                        Else
                            fs_val = GetOuterSkinFriction_Table4(N60, α, Vertical_Effective_Stress_kN_m2, getunitsystem)
                        End If
                    Else
                        fs_val = GetInnerSkinFriction_Table5(N60, α, Vertical_Effective_Stress_kN_m2, getunitsystem)
                    End If

                Case Else
                    ' Any state other than GetInt(3) uses the bored-pile non-cohesive function
                    ' driven by N60. Soil_State, Missing_state and α are ignored here.
                    fs_val = GetBoredPileSkinFriction_NonCohesive(N60, Vertical_Effective_Stress_kN_m2, getunitsystem)
            End Select

            Return fs_val
        End Function
        ''' <summary>
        ''' Returns unit base resistance. Routing mirrors Return_fs: Blocked_state is checked first,
        ''' then state. N60 drives the table paths, N_SPT drives the bored non-cohesive path, and
        ''' cu_soil_base drives the blocked path.
        ''' </summary>
        Public Shared Function Return_qUlt(ByRef state As Integer,
                                           ByVal Blocked_state As Boolean,
                                           ByRef N60 As Double,
                                           ByRef Length_m As Double,
                                           ByRef N_SPT As Double,
                                           ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2,
                                           ByRef q_Ult_default As Double,
                                           ByRef B_pile_m As Double,
                                           ByRef D_pile_m As Double,
                                           ByRef N_Avg_Low_m_of_Pile As Double,
                                           ByRef N_Avg_High_m_of_Pile As Double,
                                           ByVal Use_Wedge_Mehtod As Boolean,
                                           ByVal condition_Soil_Is_Clay As Boolean,
                                           ByVal Vertical_Effective_Stress_kN_m2 As Double,
                                           ByRef cu_Soil As Double,
                                           ByVal substructure_state As Boolean,
                                           ByRef cu_soil_base As Double,
                                           Optional α As Boolean = False) As Double
            Dim qUlt As Double


            If Not Blocked_state Then
                If state = BinaryResources.GetInt(3) Then
                    ' When not blocked and state matches GetInt(3), only the wedge method on
                    ' non-clay soil reaches Table 3. Every other combination uses Table 1.
                    If Use_Wedge_Mehtod Then

                        If condition_Soil_Is_Clay Then

                            qUlt = GetPlugPressure_Table1(N60,
                                                          α,
                                                          Vertical_Effective_Stress_kN_m2,
                                                          getunitsystem)
                        Else
                            qUlt = GetBearingCapacity_Table3(N60,
                                                       α,
                                                       Vertical_Effective_Stress_kN_m2,
                                                       getunitsystem)
                        End If
                    Else

                        qUlt = GetPlugPressure_Table1(N60,
                                                      α,
                                                      Vertical_Effective_Stress_kN_m2,
                                                      getunitsystem)
                    End If
                Else


                    ' The non-cohesive base call receives the resource-16 value as its default and
                    ' substructure_state as its extra-factor switch.
                    qUlt = GetBoredPileBaseResistance_NonCohesive(N_SPT,
                                                                  BinaryResources.GetDouble(16),
                                                                  Vertical_Effective_Stress_kN_m2,
                                                                  getunitsystem, substructure_state)
                End If
            Else
                ' Blocked piles use cu_soil_base for the base, a separate argument from the
                ' cu_Soil used along the shaft in Return_fs.
                qUlt = GetBoredPileBaseResistance_Cohesive(cu_soil_base,
                                                          BinaryResources.GetDouble(16),
                                                          Vertical_Effective_Stress_kN_m2,
                                                          getunitsystem, substructure_state)

            End If
            Return qUlt

        End Function

        ''' <summary>
        ''' Every wrapper below follows this pattern. With k = DetermineUnitConvertorStress(project
        ''' system, GetInt(3)), the table receives N × k and its result R is returned as R / k. For
        ''' example, with k = 2 and N = 10, the table sees 20 and a result of 300 comes back as 150.
        ''' </summary>
        Public Shared Function GetPlugPressure_Table1(ByRef N_value As Double,
                                        ByRef α As Boolean,
                                        ByVal Vertical_Effective_Stress_kN_m2 As Double,
                                        ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2) As Double
            Dim qut_val As Double = N_value

            ' When the project already uses the GetInt(3) system, the input is passed unscaled and
            ' the result is divided by the resource-9 value.
            Dim qut_value As Double = BinaryResources.GetDouble(9)
            If getunitsystem.UnitSystem <> BinaryResources.GetInt(3) Then
                qut_value = UnitConversions.DetermineUnitConvertorStress(getunitsystem.UnitSystem, BinaryResources.GetInt(3))
                qut_val *= qut_value
            End If
            ' Only N_value is scaled. The effective stress reaches the table exactly as received,
            ' whatever the project's unit system.
            Return CPT_GermanCode.GetPlugPressure_Table1_Kpa(qut_val, α, Vertical_Effective_Stress_kN_m2) / qut_value
        End Function

        ''' <summary>
        ''' Outer skin friction from Table 2. Return_fs uses it when Missing_state is set and
        ''' Soil_State is not.
        ''' </summary>
        Public Shared Function GetOuterSkinFriction_Table2(ByRef N_value As Double,
                                                          ByRef α As Boolean,
                                                          ByVal Vertical_Effective_Stress_kN_m2 As Double,
                                                          ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2) As Double
            Dim fs_val As Double = N_value

            Dim fs_value As Double = BinaryResources.GetDouble(9)
            If getunitsystem.UnitSystem <> BinaryResources.GetInt(3) Then
                fs_value = UnitConversions.DetermineUnitConvertorStress(getunitsystem.UnitSystem, BinaryResources.GetInt(3))
                fs_val *= fs_value
            End If
            Return CPT_GermanCode.GetOuterSkinFriction_Table2_KPa(fs_val, α, Vertical_Effective_Stress_kN_m2) / fs_value

        End Function

        ''' <summary>
        ''' Base value from Table 3. Return_qUlt reaches it only with the wedge method on non-clay
        ''' soil.
        ''' </summary>
        Public Shared Function GetBearingCapacity_Table3(ByRef N_value As Double,
                                        ByRef α As Boolean,
                                        ByVal Vertical_Effective_Stress_kN_m2 As Double,
                                        ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2) As Double
            Dim qut_val As Double = N_value

            Dim qut_value As Double = BinaryResources.GetDouble(9)
            If getunitsystem.UnitSystem <> BinaryResources.GetInt(3) Then
                qut_value = UnitConversions.DetermineUnitConvertorStress(getunitsystem.UnitSystem, BinaryResources.GetInt(3))
                qut_val *= qut_value
            End If
            Return CPT_GermanCode.GetBearingCapacity_Table3_KPa(qut_val, α, Vertical_Effective_Stress_kN_m2) / qut_value

        End Function

        ''' <summary>
        ''' Outer skin friction from Table 4. Return_fs uses it when neither Soil_State nor
        ''' Missing_state is set.
        ''' </summary>
        Public Shared Function GetOuterSkinFriction_Table4(ByRef N_value As Double,
                                                          ByRef α As Boolean,
                                                          ByVal Vertical_Effective_Stress_kN_m2 As Double,
                                                          ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2) As Double
            Dim fs_val As Double = N_value

            Dim fs_value As Double = BinaryResources.GetDouble(9)
            If getunitsystem.UnitSystem <> BinaryResources.GetInt(3) Then
                fs_value = UnitConversions.DetermineUnitConvertorStress(getunitsystem.UnitSystem, BinaryResources.GetInt(3))
                fs_val *= fs_value
            End If
            Return CPT_GermanCode.GetOuterSkinFriction_Table4_KPa(fs_val, α, Vertical_Effective_Stress_kN_m2) / fs_value
        End Function

        ''' <summary>
        ''' Inner skin friction from Table 5. Return_fs uses it whenever Soil_State is set on the
        ''' GetInt(3) path, regardless of Missing_state.
        ''' </summary>
        Public Shared Function GetInnerSkinFriction_Table5(ByRef N_value As Double,
                                                          ByRef α As Boolean,
                                                          ByVal Vertical_Effective_Stress_kN_m2 As Double,
                                                          ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2) As Double
            Dim fs_val As Double = N_value

            Dim fs_value As Double = BinaryResources.GetDouble(9)
            If getunitsystem.UnitSystem <> BinaryResources.GetInt(3) Then
                fs_value = UnitConversions.DetermineUnitConvertorStress(getunitsystem.UnitSystem, BinaryResources.GetInt(3))
                fs_val *= fs_value
            End If
            Return CPT_GermanCode.GetInnerSkinFriction_Table5_KPa(fs_val, α, Vertical_Effective_Stress_kN_m2) / fs_value
        End Function

        ''' <summary>
        ''' Bored-pile base resistance for non-cohesive soil. N_value is scaled into the GetInt(3)
        ''' system, but q_Ult_Default and the stress are passed to the table unscaled.
        ''' </summary>
        Public Shared Function GetBoredPileBaseResistance_NonCohesive(ByRef N_value As Double,
                                                                      ByVal q_Ult_Default As Double,
                                                                      ByVal Vertical_Effective_Stress_kN_m2 As Double,
                                                                      ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2,
                                                                      substructure As Boolean) As Double
            Dim qu_val As Double = N_value

            Dim unit_stress_convert As Double = BinaryResources.GetDouble(9)
            If getunitsystem.UnitSystem <> BinaryResources.GetInt(3) Then
                unit_stress_convert = UnitConversions.DetermineUnitConvertorStress(getunitsystem.UnitSystem, BinaryResources.GetInt(3))
                qu_val *= unit_stress_convert
            End If

            Dim qu_kn_m2 As Double = CPT_GermanCode.GetBoredPileBaseResistance_NonCohesive_Kpa(qu_val, q_Ult_Default, Vertical_Effective_Stress_kN_m2)
            ' The resource-1 factor is applied before dividing by unit_stress_convert. Because
            ' both steps are multiplicative, the order does not change the returned value.
            If substructure Then
                qu_kn_m2 *= BinaryResources.GetDouble(1)
            End If
            Return qu_kn_m2 / unit_stress_convert
        End Function

        ''' <summary>
        ''' Bored-pile skin friction for non-cohesive soil, using the same scale, call and divide
        ''' steps with no default value and no substructure factor.
        ''' </summary>
        Public Shared Function GetBoredPileSkinFriction_NonCohesive(ByRef N_value As Double,
                                                                   ByVal Vertical_Effective_Stress_kN_m2 As Double,
                                                                   ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2) As Double
            Dim qs_val As Double = N_value

            Dim unit_stress_convert As Double = BinaryResources.GetDouble(9)
            If getunitsystem.UnitSystem <> BinaryResources.GetInt(3) Then
                unit_stress_convert = UnitConversions.DetermineUnitConvertorStress(getunitsystem.UnitSystem, BinaryResources.GetInt(3))
                qs_val *= unit_stress_convert
            End If
            Dim Return_val As Double = CPT_GermanCode.GetBoredPileSkinFriction_NonCohesive_Kpa(qs_val, Vertical_Effective_Stress_kN_m2)
            Return Return_val / unit_stress_convert
        End Function

        ''' <summary>
        ''' Return_qUlt passes cu_soil_base into N_value here, so the value being scaled is a shear
        ''' strength rather than a blow count.
        ''' </summary>
        Public Shared Function GetBoredPileBaseResistance_Cohesive(ByRef N_value As Double,
                                                                   ByVal q_Ult_Default As Double,
                                                                   ByVal Vertical_Effective_Stress_kN_m2 As Double,
                                                                   ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2,
                                                                   substructure As Boolean) As Double
            Dim qu_val As Double = N_value

            Dim unit_stress_convert As Double = BinaryResources.GetDouble(9)
            If getunitsystem.UnitSystem <> BinaryResources.GetInt(3) Then
                unit_stress_convert = UnitConversions.DetermineUnitConvertorStress(getunitsystem.UnitSystem, BinaryResources.GetInt(3))
                qu_val *= unit_stress_convert
            End If

            Dim Return_val As Double = CPT_GermanCode.GetBoredPileBaseResistance_Cohesive_Kpa(qu_val, q_Ult_Default, Vertical_Effective_Stress_kN_m2)
            ' This is the same substructure scaling as in the non-cohesive base function, applied
            ' before the conversion back to project units.
            If substructure Then
                Return_val *= BinaryResources.GetDouble(1)
            End If
            Return Return_val / unit_stress_convert
        End Function

        ''' <summary>
        ''' Return_fs passes cu_Soil into N_value. The scaling mirrors the other wrappers, and the
        ''' effective stress again reaches the table unconverted.
        ''' </summary>
        Public Shared Function GetBoredPileSkinFriction_Cohesive(ByRef N_value As Double,
                                                                 ByVal Vertical_Effective_Stress_kN_m2 As Double,
                                                                 ByRef getunitsystem As ProjectInfoHelper.ProjectInfo2) As Double

            Dim qs_val As Double = N_value

            Dim unit_stress_convert As Double = BinaryResources.GetDouble(9)
            If getunitsystem.UnitSystem <> BinaryResources.GetInt(3) Then
                unit_stress_convert = UnitConversions.DetermineUnitConvertorStress(getunitsystem.UnitSystem, BinaryResources.GetInt(3))
                qs_val *= unit_stress_convert
            End If
            Dim Return_val As Double = CPT_GermanCode.GetBoredPileSkinFriction_Cohesive_Kpa(qs_val, Vertical_Effective_Stress_kN_m2)
            Return Return_val / unit_stress_convert
        End Function


    End Class

End Module
