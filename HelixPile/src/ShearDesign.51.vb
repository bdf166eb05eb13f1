Partial Friend Module ShearDesign

    Partial Public Class ShearCalculator
        ''' <summary>
        ''' Checks a circular column section for shear, returns its capacity Vu in the input units,
        ''' and writes every step to UnitData. It works on concUcopy converted to the reference row.
        ''' A concrete part VsVs comes from AREMA_2021_Shear_stress_vc and a steel part AsreinTs
        ''' from ACI_Vs_COL. A steel limit, a demand test on LL1, spacing limits, a spiral ratio
        ''' check and a minimum area check follow. Failures set DesignedVary, ErrString or
        ''' WarningSteelCode and jump to Finish, and DesignedBe receives the governing spacing.
        ''' </summary>
        Public Function AREMA_2021_Vu_CIRCOL(ByRef concU As ConcreteSection, L1 As Double, LL1 As Double, ByRef IsOverstress As Boolean, ByRef DesignedVary As Boolean, ByRef ErrString As String, inputUnitTypeE As Integer, ByRef DesignedBe As Double, ByRef WarningSteelCode As Boolean, ByRef Section As ConcreteCode, Vmax As Double, ByRef isVsup170 As Boolean, ByRef UnitData As FractionBuilder, ByRef NumData As ProjectInfoHelper.ProjectInfo2) As Double

            Dim maxSpacing As Double
            Dim unitFt As UnitConversions.UnitConversion
            Dim Vu As Double
            Dim VsVs As Double
            Dim Vc As Double
            Dim AsreinTs As Double
            Dim Db As Double, D1 As Double
            Dim VsLimit As Double
            Dim H_coreD As Double, Ac As Double
            Dim minVs4Vc As Double
            Dim pw As Double
            Dim projectInfo As ProjectInfoHelper.ProjectInfo2
            Dim spiralT As Double
            Dim spiralSpacing As Double
            Dim rhoS As Double, rhoSmin As Double
            Dim AvRequired As Double

            ' Sv is read from concU before the copy, so it is converted alongside the other
            ' scalars.
            Dim Sv As Double = concU.ShearSpacingVertical

            ' Unit changes are applied to concUcopy, not concU. The later reads from concU
            ' (ShearRebar, Height) use the values as passed in.
            Dim concUcopy As ConcreteSection = New ConcreteSection(BinaryResources.GetInt(1))
            concU.Copy(concUcopy)

            ' Avmin is the shear bar area times GetDouble(DepthDivisor). It feeds ACI_Vs_COL and
            ' is later the provided area compared with AvRequired.
            Dim Avmin As Double = concU.ShearRebar.SteelArea * BinaryResources.GetDouble(DepthDivisor)
            Dim Diameter As Double

            Diameter = concUcopy.Area

            ' Conversion runs only when inputUnitTypeE is at least GetInt(3). Each scalar uses the
            ' converter factor for its kind: PoissonRatio for the forces LL1 and Vmax, Moment for
            ' L1, Dx for spacing, and CrossSectionArea for areas. Finish reverses Vu and
            ' DesignedBe under the same test.
            If inputUnitTypeE >= BinaryResources.GetInt(3) Then
                unitFt = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(inputUnitTypeE - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
                With concUcopy
                    .ModifyUnits(unitFt, BinaryResources.GetInt(1) <> 0)
                End With
                LL1 *= unitFt.PoissonRatio
                Vmax *= unitFt.PoissonRatio
                L1 *= unitFt.Moment
                Sv *= unitFt.Dx
                Avmin *= unitFt.CrossSectionArea
                Diameter *= unitFt.CrossSectionArea
            End If

            ' Diameter is capped by
            ' GetDouble(10)·Height^GetDouble(DepthDivisor)/GetDouble(IndexFifteen), using concU's
            ' height. This is the same expression form used for Ac from the core dimension.
            Diameter = Math.Min(Diameter, BinaryResources.GetDouble(10) * concU.Height ^ BinaryResources.GetDouble(DepthDivisor) / BinaryResources.GetDouble(IndexFifteen))

            ' Db and D1 both take Section.AllowShear and act as the factors on the concrete part
            ' and the steel part respectively.
            Db = Section.AllowShear
            D1 = Section.AllowShear
            spiralT = concUcopy.SteelYieldStrength

            UnitData.Add_TwoParameterMultiply(TextDecoder.Decode("", 62432), TextDecoder.Decode("", 57887), TextDecoder.Decode("", 57974), "", concU.ShearRebar.Name, "", CStr(Math.Round(Avmin, BinaryResources.GetInt(IndexFifteen))), TextDecoder.Decode("", 62146))
            UnitData.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 59991), CStr(Math.Round(Db, BinaryResources.GetInt(2))), "")

            ' The core dimension subtracts GetDouble(DepthDivisor) times the centre coordinate of
            ' RStop(GetInt(1)) from the height, then is floored at GetDouble(155)·Height. For
            ' example, if the subtraction gives 20 and the floor works out to 24, H_coreD becomes
            ' 24.
            H_coreD = concUcopy.Height - BinaryResources.GetDouble(DepthDivisor) * concUcopy.RStop(BinaryResources.GetInt(1)).CentreCoord
            UnitData.Add_TwoParameterSubtract("h_c", TextDecoder.Decode("", 59991), TextDecoder.Decode("", 61541), "", TextDecoder.Decode("", 62730), "", CStr(Math.Round(H_coreD, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61319))
            H_coreD = Math.Max(H_coreD, BinaryResources.GetDouble(155) * concUcopy.Height)
            UnitData.Add_TwoParameterMaxComma("h_c", TextDecoder.Decode("", 59991), TextDecoder.Decode("", 63575), "", TextDecoder.Decode("", 58306), "", CStr(Math.Round(H_coreD, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59570))
            ' pw comes from the floored core dimension and becomes rho_w in the v_c call.
            pw = concUcopy.Return_ACI_pw(H_coreD)
            'سطح مقطع هسته
            Ac = BinaryResources.GetDouble(10) * H_coreD ^ BinaryResources.GetDouble(DepthDivisor) / BinaryResources.GetDouble(IndexFifteen)
            UnitData.Add_SimpleEqual(TextDecoder.Decode("", 61935), TextDecoder.Decode("", 61642), CStr(Math.Round(Ac, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62146))

            ' A reset ProjectInfo2 is passed instead of NumData, so the v_c routine's unit branch
            ' follows the reset state; the scalars passed in have already been through the
            ' conversion above.
            projectInfo = Nothing
            ProjectInfoHelper.ResetProjectInfo(projectInfo, BinaryResources.GetInt(0))
            ' Arguments map by position: Avmin to T_u, Vmax to Nu, Diameter to A_g, pw to rho_w,
            ' H_coreD to d, L1 to Mu, LL1 to Vu, and GetInt(1) <> 0 to IsAfterDetailing. The
            ' callee's Vu parameter is ByRef and scaled inside, so LL1 comes back scaled. That
            ' scaled value is what the later demand test and minVs4Vc use.
            Vc = AREMA_2021_Shear_stress_vc(concUcopy.ConcreteStrength, UnitData, Avmin, BinaryResources.GetDouble(8), Vmax, Diameter, pw, H_coreD, projectInfo, L1, LL1, BinaryResources.GetInt(1) <> 0)
            ' VsVs is the concrete part, Db·v_c·Diameter.
            VsVs = Db * Vc * Diameter
            UnitData.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59201), TextDecoder.Decode("", 62838), CStr(Math.Round(Db, BinaryResources.GetInt(2))), "", CStr(Math.Round(Vc, BinaryResources.GetInt(2))), "", CStr(Math.Round(VsVs, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58205))

            ' AsreinTs is the steel part: D1 times the ACI_Vs_COL result from spacing, area,
            ' spiral yield strength and core dimension.
            AsreinTs = D1 * ACI_Vs_COL(Sv, Avmin, spiralT, H_coreD, IsOverstress, UnitData)
            UnitData.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59201), TextDecoder.Decode("", 59459), CStr(Math.Round(D1, BinaryResources.GetInt(2))), "", TextDecoder.Decode("", 59201), TextDecoder.Decode("", 59459), CStr(Math.Round(AsreinTs, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62174))
            ' VsLimit multiplies √(f'c·GetDouble(86)) by Ac and divides back by GetDouble(86).
            ' Only this local value drives the checks; nothing is stored from the MaxSteelForce
            ' call that follows.
            VsLimit = BinaryResources.GetDouble(IndexFifteen) * Math.Sqrt(concUcopy.ConcreteStrength * BinaryResources.GetDouble(86)) * Ac / BinaryResources.GetDouble(86)
            ACI_318_Shear_stress_MaxSteelForce(concUcopy.ConcreteStrength, Ac, UnitData, projectInfo)

            ' When the steel part exceeds GetDouble(DepthDivisor)·VsLimit, none of the later
            ' checks run. Vu and maxSpacing keep their default of 0, so the method returns 0 and
            ' DesignedBe becomes 0.
            If AsreinTs > BinaryResources.GetDouble(DepthDivisor) * VsLimit Then
                DesignedVary = BinaryResources.GetInt(1) <> 0
                UnitData.Add_SimpleEqual(TextDecoder.Decode("", 60028) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59201), TextDecoder.Decode("", 59459), CStr(Math.Round(AsreinTs, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62434))
                UnitData.Add_SimpleText("The depth of the beam must be increased.")
                ErrString &= TextDecoder.Decode("", 62050)
            Else
                ' This provisional capacity uses the full concrete part. It survives only when the
                ' AvRequired check fails; every other path reassigns Vu.
                Vu = AsreinTs + VsVs

                ' The branch labelled with 45 degrees is picked by comparing |LL1| with
                ' VsVs/GetDouble(DepthDivisor). If that quotient is 40 and |LL1| is 55, this
                ' branch runs and minVs4Vc starts at 15 before the GetDouble(69)·Ac floor.
                If Math.Abs(LL1) > VsVs / BinaryResources.GetDouble(DepthDivisor) Then
                    UnitData.Add_SimpleText("θ = " & CStr(Math.Round(LL1, BinaryResources.GetInt(2))) & "> 45 degree")

                    minVs4Vc = Math.Abs(LL1) - VsVs / BinaryResources.GetDouble(DepthDivisor)
                    UnitData.Add_TwoParameterSubtract(TextDecoder.Decode("", 58922), TextDecoder.Decode("", 58576), TextDecoder.Decode("", 59201), TextDecoder.Decode("", 59883), TextDecoder.Decode("", 61029) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59201), TextDecoder.Decode("", 62838), CStr(Math.Round(minVs4Vc, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62174))
                    minVs4Vc = Math.Max(minVs4Vc, BinaryResources.GetDouble(69) * Ac)
                    UnitData.Add_TwoParameterMaxComma(TextDecoder.Decode("", 59201), TextDecoder.Decode("", 62342), TextDecoder.Decode("", 59201), TextDecoder.Decode("", 58576), TextDecoder.Decode("", 62726), TextDecoder.Decode("", 62838), CStr(Math.Round(minVs4Vc, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62174))

                    ' When minVs4Vc is below VsLimit, the spacing bound is
                    ' min(H_coreD/GetDouble(DepthDivisor), GetDouble(306)). Otherwise the bound is
                    ' min(H_coreD/GetDouble(IndexFifteen), GetDouble(95)).
                    If minVs4Vc < VsLimit Then
                        maxSpacing = Math.Min(H_coreD / BinaryResources.GetDouble(DepthDivisor), BinaryResources.GetDouble(306))
                        UnitData.Add_TwoParameterMinComma(TextDecoder.Decode("", 63389), TextDecoder.Decode("", 58185), TextDecoder.Decode("", 60917), "", TextDecoder.Decode("", 58196), "", CStr(Math.Round(maxSpacing, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59107))
                        ' Under IsOverstress, H_coreD is recomputed without the earlier floor.
                        ' This value, not the floored one, reaches the spiral ratio and the later
                        ' AREMA_AvMin call.
                        If IsOverstress Then
                            H_coreD = concUcopy.Height - BinaryResources.GetDouble(DepthDivisor) * concUcopy.RStop(BinaryResources.GetInt(1)).CentreCoord
                            spiralSpacing = H_coreD - Math.Sqrt(Avmin / BinaryResources.GetDouble(DepthDivisor)) * BinaryResources.GetDouble(IndexFifteen) / BinaryResources.GetDouble(10)
                            rhoS = SpiralVolumetricRatio(spiralSpacing, H_coreD, Avmin * BinaryResources.GetDouble(IndexSeventeen), Sv)
                            ' Only when Section.Index equals GetInt(73) are the extra
                            ' GetDouble(43) spacing cap and the minimum spiral ratio checked. A
                            ' ratio below rhoSmin sets the capacity to GetDouble(8) and jumps to
                            ' Finish.
                            If Section.Index = BinaryResources.GetInt(73) Then
                                maxSpacing = Math.Min(maxSpacing, BinaryResources.GetDouble(43))
                                UnitData.Add_TwoParameterMinComma(TextDecoder.Decode("", 63389), TextDecoder.Decode("", 58185), TextDecoder.Decode("", 62345), TextDecoder.Decode("", 58185), TextDecoder.Decode("", 57685), "", CStr(Math.Round(maxSpacing, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59107))
                                rhoSmin = AREMA_MinSpiralVolumeRatioUSunits(Diameter, Ac, concUcopy.ConcreteStrength, concUcopy.SteelYieldStrength)
                                UnitData.Add_SimpleEqual(TextDecoder.Decode("", 60785), TextDecoder.Decode("", 58227), CStr(Math.Round(rhoSmin, BinaryResources.GetInt(IndexSixteen))), TextDecoder.Decode("", 57584))

                                If rhoS < rhoSmin Then
                                    DesignedVary = BinaryResources.GetInt(1) <> 0
                                    UnitData.Add_SimpleText("Does not satisfy minimum volumetric of spiral reinforcement criteria")
                                    Vu = BinaryResources.GetDouble(8)
                                    GoTo Finish
                                End If
                            End If
                        End If

                        ' Spacing over the bound still returns a capacity, AsreinTs plus the
                        ' reduced concrete part, sets the warning flag, and appends to ErrString.
                        If Sv > maxSpacing Then
                            DesignedVary = BinaryResources.GetInt(1) <> 0
                            WarningSteelCode = BinaryResources.GetInt(1) <> 0
                            Vu = AsreinTs + VsVs / BinaryResources.GetDouble(DepthDivisor)
                            ErrString &= TextDecoder.Decode("", 58333)
                            UnitData.Add_SimpleText(TextDecoder.Decode("", 59617))
                            UnitData.Add_SimpleText("The depth of the beam must be increased.")
                            GoTo Finish
                        End If
                    Else
                        maxSpacing = Math.Min(H_coreD / BinaryResources.GetDouble(IndexFifteen), BinaryResources.GetDouble(95))
                        UnitData.Add_TwoParameterMinComma(TextDecoder.Decode("", 63389), TextDecoder.Decode("", 58185), TextDecoder.Decode("", 59732), "", TextDecoder.Decode("", 61910), "", CStr(Math.Round(maxSpacing, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59107))
                        If IsOverstress Then
                            H_coreD = concUcopy.Height - BinaryResources.GetDouble(DepthDivisor) * concUcopy.RStop(BinaryResources.GetInt(1)).CentreCoord
                            spiralSpacing = H_coreD - Math.Sqrt(Avmin / BinaryResources.GetDouble(DepthDivisor)) * BinaryResources.GetDouble(IndexFifteen) / BinaryResources.GetDouble(10)
                            rhoS = SpiralVolumetricRatio(spiralSpacing, H_coreD, Avmin * BinaryResources.GetDouble(IndexSeventeen), Sv)
                            If Section.Index = BinaryResources.GetInt(73) Then
                                maxSpacing = Math.Min(maxSpacing, BinaryResources.GetDouble(43))
                                UnitData.Add_TwoParameterMinComma(TextDecoder.Decode("", 63389), TextDecoder.Decode("", 58185), TextDecoder.Decode("", 62345), TextDecoder.Decode("", 58185), TextDecoder.Decode("", 57685), "", CStr(Math.Round(maxSpacing, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59107))
                                rhoSmin = AREMA_MinSpiralVolumeRatioUSunits(Diameter, Ac, concUcopy.ConcreteStrength, concUcopy.SteelYieldStrength)
                                UnitData.Add_SimpleEqual(TextDecoder.Decode("", 60785), TextDecoder.Decode("", 58227), CStr(Math.Round(rhoSmin, BinaryResources.GetInt(IndexSixteen))), TextDecoder.Decode("", 57584))

                                If rhoS < rhoSmin Then
                                    DesignedVary = BinaryResources.GetInt(1) <> 0
                                    UnitData.Add_SimpleText("Does not satisfy minimum volumetric of spiral reinforcement criteria")
                                    Vu = BinaryResources.GetDouble(8)
                                    GoTo Finish
                                End If
                            End If
                        End If

                        ' Handles excess spacing the same way as the other bound, except that
                        ' ErrString is replaced rather than appended to.
                        If Sv > maxSpacing Then
                            DesignedVary = BinaryResources.GetInt(1) <> 0
                            WarningSteelCode = BinaryResources.GetInt(1) <> 0
                            Vu = AsreinTs + VsVs / BinaryResources.GetDouble(DepthDivisor)
                            ErrString = TextDecoder.Decode("", 59364)
                            UnitData.Add_SimpleText(TextDecoder.Decode("", 59731))
                            UnitData.Add_SimpleText("The depth of the beam must be increased.")
                            GoTo Finish
                        End If
                    End If

                    ' The provided Avmin is compared with the area that AREMA_AvMin requires,
                    ' using the converted strengths and Sv.
                    AvRequired = AREMA_AvMin(concUcopy.ConcreteStrength, UnitData, Ac, Section, Sv, concUcopy.SteelYieldStrength, H_coreD, H_coreD, projectInfo, IsOverstress)
                    ' On failure, Vu keeps AsreinTs + VsVs with the full concrete part. Otherwise
                    ' it becomes AsreinTs plus VsVs/GetDouble(DepthDivisor).
                    If Avmin < AvRequired Then
                        DesignedVary = BinaryResources.GetInt(1) <> 0
                        UnitData.Add_SimpleText(TextDecoder.Decode("", 60020))
                        ErrString = TextDecoder.Decode("", 62072)
                        DesignedVary = BinaryResources.GetInt(1) <> 0
                    Else
                        DesignedVary = BinaryResources.GetInt(0) <> 0
                        Vu = AsreinTs + VsVs / BinaryResources.GetDouble(DepthDivisor)
                        UnitData.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59201), TextDecoder.Decode("", 60781), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59201), TextDecoder.Decode("", 59459), TextDecoder.Decode("", 61029) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59201), TextDecoder.Decode("", 62838), CStr(Math.Round(Vu, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62174))
                    End If

                Else

                    ' For the smaller demand, no spacing or area checks run, so maxSpacing stays 0
                    ' and DesignedBe returns 0.
                    UnitData.Add_SimpleText("θ = " & CStr(Math.Round(LL1, BinaryResources.GetInt(2))) & " < 45 degree")
                    Vu = AsreinTs + VsVs / BinaryResources.GetDouble(DepthDivisor)
                    DesignedVary = BinaryResources.GetInt(0) <> 0
                    UnitData.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59201), TextDecoder.Decode("", 60781), TextDecoder.Decode("", 59201), TextDecoder.Decode("", 59459), TextDecoder.Decode("", 59400), TextDecoder.Decode("", 62838), CStr(Math.Round(Vu, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62174))

                End If
            End If

' Every path reaches Finish. Under the same unit test as the input conversion, Vu and DesignedBe
' are multiplied by GetDouble(9) over their factors; DesignedBe is taken from maxSpacing before
' that step.
Finish:
            DesignedBe = maxSpacing
            If inputUnitTypeE >= BinaryResources.GetInt(3) Then
                Vu *= BinaryResources.GetDouble(9) / unitFt.PoissonRatio
                DesignedBe *= BinaryResources.GetDouble(9) / unitFt.Dx
                UnitData.Add_SimpleEqual(TextDecoder.Decode("", 57599), TextDecoder.Decode("", 58185), CStr(Math.Round(maxSpacing, NumData.Alignment)), NumData.Finish)
                UnitData.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59201), TextDecoder.Decode("", 60781), CStr(Math.Round(Vu, BinaryResources.GetInt(2))), NumData.Material)
            End If

            Return Vu
        End Function

    End Class

End Module
