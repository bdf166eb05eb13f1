Partial Module SlopeStability

    ''' <summary>
    ''' Builds a text record of one soil layer's strength parameters in one of three layouts. A
    ''' drained layer gives cohesion, friction angle and Rankine coefficients. Otherwise an
    ''' unfactored undrained record is written, or one where the partial factors in ACS are applied
    ''' to friction angles, undrained strength and earth pressure coefficients. Fields are joined
    ''' with TextDecoder.Decode fragments, and strength values are divided by eee before output.
    ''' </summary>
    Function PAR_ADD_SOILstrength(ByRef pz As EarthPressure.SoilLayer2, PileConctructionMethod As Integer, ACS As SoilCodeDefaults.SoilCodeCase, CapTotalPar17 As Boolean, ByRef FO As ProjectInfoHelper.ProjectInfo2, ByRef Footing As StageListHelpers.StageSettings, ByRef adh As WallAnalysis.RetainingWall, ByRef cntMod As BoringHelpers.Boring, ByRef sp As SummaryTableBuilder.DesignSection, ByRef ProjectTypeIndex As Integer, ByRef SuProfileList As List(Of ProfileStore.Profile)) As String
        Dim P17 As String = ""
        Dim drainageFlag As Integer = -1
        ' eee, the divisor for cohesion and undrained strength, is a resource constant. It
        ' switches to FO.Offset once PileConctructionMethod reaches a resource threshold.
        Dim eee As Double = BinaryResources.GetDouble(86)
        If PileConctructionMethod >= BinaryResources.GetInt(3) Then eee = FO.Offset
        ' Any SoilType other than this resource code takes the short drained record; that code
        ' takes the undrained branch below.
        If pz.SoilType <> BinaryResources.GetInt(0) Then
            ' With UseParatieResistance the two Rankine coefficients are written as a fixed
            ' resource integer instead of the layer's values.
            If Not pz.UseParatieResistance Then
                P17 &= TextDecoder.Decode("", 60071)
                P17 = TextDecoder.Decode("", 57567) + CStr(pz.Cohesion / eee) + TextDecoder.Decode("", 63604) + CStr(pz.FrictionAngle) + TextDecoder.Decode("", 63604) + CStr(Math.Round(pz.RankineActiveCoefficient, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 63604) + CStr(Math.Round(pz.RankinePassiveCoefficient, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
            Else
                P17 &= TextDecoder.Decode("", 63588)
                P17 = TextDecoder.Decode("", 57567) + CStr(pz.Cohesion / eee) + TextDecoder.Decode("", 63604) + CStr(pz.FrictionAngle) + TextDecoder.Decode("", 63604) + CStr(BinaryResources.GetInt(1)) + TextDecoder.Decode("", 63604) + CStr(BinaryResources.GetInt(1)) + TextDecoder.Decode("", 59164)
            End If
        Else
            ' drainageFlag takes one of two resource integers from IsUndrained, so its initial -1
            ' never reaches this branch's output.
            If pz.IsUndrained Then
                drainageFlag = BinaryResources.GetInt(0)
            Else
                drainageFlag = BinaryResources.GetInt(1)
            End If
            Dim Eulocal, Kwulocal As Double
            ' The unfactored record is used when CapTotalPar17 or the layer's UseInVariation is
            ' set. Each Boolean is mapped to 1 or 0 before it is compared with a resource integer.
            If (If(CapTotalPar17, 1, 0) = BinaryResources.GetInt(1)) Or (If(pz.UseInVariation, 1, 0) = BinaryResources.GetInt(1)) Then
                Eulocal = pz.Eu
                Kwulocal = pz.Kwu
                ' For SimpleClayType 0, Kwu is set to a resource value and Eu falls back to
                ' ElasticModulus when it equals that value. Another SimpleClayType code sets Eu to
                ' that value. If Eu and Kwu both end up equal to it, Eu takes ElasticModulus.
                If pz.SimpleClayType = 0 Then
                    Kwulocal = BinaryResources.GetDouble(8)
                    If Eulocal = BinaryResources.GetDouble(8) Then Eulocal = pz.ElasticModulus
                End If
                If pz.SimpleClayType = BinaryResources.GetInt(0) Then
                    Eulocal = BinaryResources.GetDouble(8)
                End If
                If Eulocal = BinaryResources.GetDouble(8) And Kwulocal = BinaryResources.GetDouble(8) Then Eulocal = pz.ElasticModulus

                P17 &= TextDecoder.Decode("", 60341)
                P17 = P17 & TextDecoder.Decode("", 63341) + CStr(Math.Round(pz.ConstantVolumeFrictionAngle, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62991) + CStr(Math.Round(pz.ActiveCoefficientCv, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 57643) + CStr(Math.Round(pz.PassiveCoefficientCv, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 57527) + CStr(Math.Round(pz.FRpeak, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 58944) + CStr(Math.Round(pz.RankineActiveCoefficient, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 57692) + CStr(Math.Round(pz.RankinePassiveCoefficient, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62124) + CStr(Math.Round(pz.UndrainedShearStrength / eee, BinaryResources.GetInt(2))) + ""
                ' Su starts from the layer's constant value. It is replaced from the Su profile
                ' only when the section's profile tags and SuProfileList both exceed a resource
                ' count and a profile point is returned.
                Dim Sul As Double = pz.UndrainedShearStrength
                If sp.SuProfileTags.Count > BinaryResources.GetInt(1) Then
                    If SuProfileList.Count > BinaryResources.GetInt(1) Then
                        Dim DatumCorrectionForPenetrationsFactor As Double = BinaryResources.GetDouble(60)
                        If sp.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then DatumCorrectionForPenetrationsFactor = BinaryResources.GetDouble(9)
                        Dim MaxNTVnr As Integer = cntMod.Layers.Count - BinaryResources.GetInt(0)
                        Dim SuT As Double
                        ' For the last layer, or when MaxNTVnr equals a resource code, the
                        ' sampling elevation SuT is the layer elevation minus a unit-dependent
                        ' correction. Otherwise it is a resource multiple of the elevation sum of
                        ' this layer and the layer a resource step further on.
                        If ProjectTypeIndex = MaxNTVnr Or MaxNTVnr = BinaryResources.GetInt(0) Then
                            SuT = cntMod.Layers(ProjectTypeIndex).EL - DatumCorrectionForPenetrationsFactor
                        Else
                            SuT = BinaryResources.GetDouble(17) * (cntMod.Layers(ProjectTypeIndex).EL + cntMod.Layers(ProjectTypeIndex + BinaryResources.GetInt(0)).EL)
                        End If
                        Dim Curr_Su As ProfileStore.ProfilePoint = UnitConversions.ReturnSuProfilePointAtEL(pz, cntMod.Layers(ProjectTypeIndex).SoilTypeIndex, cntMod, sp, SuT, SuProfileList)
                        If Curr_Su IsNot Nothing Then Sul = Curr_Su.SuValue
                    End If
                End If
                ' When the stage uses wall Ka or Kp with cohesion, Su is scaled. The factor is the
                ' square root of a resource constant plus adhesionPerSu over another resource
                ' constant, and it is recorded in the text.
                If Footing.UseWallKaC Or Footing.UseWallKpC Then
                    Dim AdhesionModi As Double = Math.Sqrt(BinaryResources.GetDouble(9) + adh.adhesionPerSu / BinaryResources.GetDouble(88))
                    Sul = Sul * AdhesionModi
                    P17 &= TextDecoder.Decode("", 60604) + CStr(Math.Round(AdhesionModi, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
                End If
                ' Field order: drainage flag, cv friction angle, cv Ka and Kp, peak friction
                ' angle, Rankine Ka and Kp, Su over eee, Eu and Kwu.
                P17 = TextDecoder.Decode("", 57468) + CStr(drainageFlag) + TextDecoder.Decode("", 63604) + CStr(pz.ConstantVolumeFrictionAngle) + TextDecoder.Decode("", 63604) + CStr(Math.Round(pz.ActiveCoefficientCv, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 63604) + CStr(Math.Round(pz.PassiveCoefficientCv, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 63604) + CStr(pz.FRpeak) + TextDecoder.Decode("", 63604) + CStr(Math.Round(pz.RankineActiveCoefficient, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 63604) + CStr(Math.Round(pz.RankinePassiveCoefficient, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 63604) + CStr(Math.Round(Sul / eee, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 63604) + CStr(Eulocal) + TextDecoder.Decode("", 63604) + CStr(Math.Round(Kwulocal, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
            Else
                ' Factored branch. Each friction angle is reduced through its tangent by gF_R. Ka
                ' and Kp are the layer's coefficients scaled by a sin-based ratio between the
                ' factored and unfactored angles, or read from a table. Passive values are then
                ' divided by wrn1 and active values multiplied by wrn3.
                Dim KaCV_stab, KaCV_DISP, KpCV_DISP, KaP_P_disp, KpP_P_stab As Double
                Dim gR_SU, gF_R, gR_SU_STAB, GR_SU_DISP As Double
                Dim gR_SU_PFMT, gR_SU_SLID_GL, gR_SU_ANCHSTEEL, gR_SU_ANCHSOIL As Double
                Dim Fr_stab, KaP_STAB, KpP_STAB, KaP_DISP, KpP_DISP As Double
                Dim gF_R_DISP, gF_R_DISP_rad, FRpeak_rounded, Gamma_F_Su As Double
                Dim wrn1 As Double = BinaryResources.GetDouble(9)
                Dim wrn2 As Double = BinaryResources.GetDouble(9)
                Dim wrn3 As Double = BinaryResources.GetDouble(9)
                gF_R = ACS.F_Fr
                Gamma_F_Su = ACS.F_Su
                gR_SU_STAB = ACS.F_gDSTAB
                GR_SU_DISP = ACS.F_gSTAB
                ' KaP_STAB and KaP_DISP hold the peak and cv friction angles converted by the
                ' ratio of two resource constants for use in Math.Tan and Math.Sin.
                KaP_STAB = pz.FRpeak * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                KaP_DISP = pz.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                ' Despite its name, KaCV_stab carries the undrained strength. It comes from the
                ' layer or from the Su profile by the same rule as the unfactored branch, and is
                ' then divided by the Su factor and by eee.
                KaCV_stab = pz.UndrainedShearStrength
                If sp.SuProfileTags.Count > BinaryResources.GetInt(1) Then
                    If SuProfileList.Count > BinaryResources.GetInt(1) Then
                        Dim DatumCorrectionForPenetrationsFactor As Double = BinaryResources.GetDouble(60)
                        If sp.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then DatumCorrectionForPenetrationsFactor = BinaryResources.GetDouble(9)
                        Dim MaxNTVnr As Integer = cntMod.Layers.Count - BinaryResources.GetInt(0)
                        Dim SuT As Double
                        If ProjectTypeIndex = MaxNTVnr Or MaxNTVnr = BinaryResources.GetInt(0) Then
                            SuT = cntMod.Layers(ProjectTypeIndex).EL - DatumCorrectionForPenetrationsFactor
                        Else
                            SuT = BinaryResources.GetDouble(17) * (cntMod.Layers(ProjectTypeIndex).EL + cntMod.Layers(ProjectTypeIndex + BinaryResources.GetInt(0)).EL)
                        End If
                        Dim Curr_Su As ProfileStore.ProfilePoint = UnitConversions.ReturnSuProfilePointAtEL(pz, cntMod.Layers(ProjectTypeIndex).SoilTypeIndex, cntMod, sp, SuT, SuProfileList)
                        If Curr_Su IsNot Nothing Then KaCV_stab = Curr_Su.SuValue
                    End If
                End If
                KaCV_stab = KaCV_stab / Gamma_F_Su / eee
                ' The factored peak angle is atan(tan(angle) / gF_R), converted back and rounded.
                ' For example, a tangent of 0.577 with gF_R 1.25 becomes 0.462 before the
                ' arctangent.
                Fr_stab = Math.Round(Math.Atan(Math.Tan(KaP_STAB) / gF_R) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2))
                Gamma_F_Su = ACS.F_Su
                ' wrn3 multiplies active coefficients and wrn1 divides passive ones. With
                ' UseGlobalMultiplierInParatie both are reset to a resource value instead of
                ' F_DriveEarth and F_RES.
                wrn3 = ACS.F_DriveEarth
                wrn2 = ACS.F_RES
                wrn1 = ACS.F_RES
                If ACS.UseGlobalMultiplierInParatie Then
                    wrn1 = BinaryResources.GetDouble(9)
                    wrn3 = BinaryResources.GetDouble(9)
                End If

                ' wrn2 is the resource value over F_RES and appears only in the text written when
                ' the global multiplier is on.
                wrn2 = BinaryResources.GetDouble(9) / ACS.F_RES

                gR_SU = ACS.F_gSTAB
                gR_SU_ANCHSTEEL = ACS.F_LV
                gR_SU_ANCHSOIL = ACS.F_LP
                gR_SU_PFMT = ACS.F_EQ
                gR_SU_SLID_GL = ACS.F_ANCH_T
                gR_SU_PFMT = ACS.F_ANCH_P

                ' tmpAdd collects the partial factors and the unfactored layer parameters as text.
                ' It is appended to P17 only after the factored coefficients are computed.
                Dim tmpAdd As String = TextDecoder.Decode("", 58812) + CStr(Math.Round(Gamma_F_Su, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
                tmpAdd &= TextDecoder.Decode("", 62164) + CStr(Math.Round(gF_R, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 57899)
                tmpAdd &= TextDecoder.Decode("", 62125) + CStr(gF_R) + TextDecoder.Decode("", 57811) + CStr(Gamma_F_Su) + TextDecoder.Decode("", 59164)
                tmpAdd &= TextDecoder.Decode("", 62394) + CStr(Math.Round(ACS.F_DriveEarth, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59002) + CStr(Math.Round(ACS.F_RES, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
                tmpAdd &= TextDecoder.Decode("", 63305) + CStr(Math.Round(pz.ConstantVolumeFrictionAngle, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62991) + CStr(Math.Round(pz.ActiveCoefficientCv, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 57643) + CStr(Math.Round(pz.PassiveCoefficientCv, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 57527) + CStr(Math.Round(pz.FRpeak, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 58944) + CStr(Math.Round(pz.RankineActiveCoefficient, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 57692) + CStr(Math.Round(pz.RankinePassiveCoefficient, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62124) + CStr(Math.Round(pz.UndrainedShearStrength / eee, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
                tmpAdd &= TextDecoder.Decode("", 58675) + CStr(Math.Round(GR_SU_DISP, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62271) + CStr(Math.Round(gR_SU_STAB, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
                If ACS.UseGlobalMultiplierInParatie Then
                    tmpAdd &= TextDecoder.Decode("", 63669)
                    tmpAdd &= TextDecoder.Decode("", 59792) + CStr(Math.Round(wrn3, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59002) + CStr(Math.Round(wrn2, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
                End If
                ' KpP_DISP is the factored peak angle Fr_stab converted by the same constant
                ' ratio, and it feeds both the ratio and the table lookup below.
                KpP_DISP = Fr_stab * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                FRpeak_rounded = Math.Round(pz.FRpeak, BinaryResources.GetInt(2))
                Dim ButteeArg1, ButteeArg2 As Double
                Dim ButteeFlag1, ButteeFlag2 As Boolean
                Dim tmpAdd2 As String
                ' ShowSearchBar picks the method. When off, the layer's Rankine Kp is scaled by
                ' the ratio of the plus/minus sin terms at the factored and unfactored peak
                ' angles. When on, Kp is read directly from Kp_ButteeTable at the factored angle
                ' with resource-set arguments.
                If Not UnitConversions.ShowSearchBar Then
                    KpP_STAB = Math.Round((BinaryResources.GetDouble(9) + Math.Sin(KpP_DISP)) / (BinaryResources.GetDouble(9) - Math.Sin(KpP_DISP)) / ((BinaryResources.GetDouble(9) + Math.Sin(KaP_STAB)) / (BinaryResources.GetDouble(9) - Math.Sin(KaP_STAB))), BinaryResources.GetInt(15))
                    KpP_P_stab = pz.RankinePassiveCoefficient * KpP_STAB
                    KpP_P_stab *= BinaryResources.GetDouble(9) / wrn1
                    tmpAdd2 = TextDecoder.Decode("", 60825) + CStr(Fr_stab) + TextDecoder.Decode("", 58622) + CStr(FRpeak_rounded) + TextDecoder.Decode("", 62280) + CStr(Math.Round(KpP_P_stab, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
                Else
                    ButteeArg1 = BinaryResources.GetDouble(8)
                    ButteeArg2 = BinaryResources.GetDouble(8)
                    ButteeFlag1 = BinaryResources.GetInt(0) <> 0
                    ButteeFlag2 = BinaryResources.GetInt(0) <> 0
                    KpP_STAB = EarthPressure.Kp_ButteeTable(ButteeArg1, ButteeArg2, KpP_DISP, ButteeFlag1, ButteeFlag2)
                    KpP_P_stab = KpP_STAB
                    KpP_P_stab *= BinaryResources.GetDouble(9) / wrn1
                    tmpAdd2 = TextDecoder.Decode("", 60398) + CStr(Fr_stab) + TextDecoder.Decode("", 62280) + CStr(Math.Round(KpP_P_stab, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
                End If
                ' Rounding to a resource number of decimals fixes the value that goes into the
                ' final record.
                KpP_P_stab = Math.Round(KpP_P_stab, BinaryResources.GetInt(15))

                ' The inverted (minus over plus) ratio gives the active-side scale, applied to the
                ' Rankine Ka together with wrn3.
                KpP_STAB = (BinaryResources.GetDouble(9) - Math.Sin(KpP_DISP)) / (BinaryResources.GetDouble(9) + Math.Sin(KpP_DISP)) / ((BinaryResources.GetDouble(9) - Math.Sin(KaP_STAB)) / (BinaryResources.GetDouble(9) + Math.Sin(KaP_STAB)))

                KaP_P_disp = pz.RankineActiveCoefficient * KpP_STAB * wrn3
                KaP_P_disp = Math.Round(KaP_P_disp, BinaryResources.GetInt(15))


                tmpAdd2 &= TextDecoder.Decode("", 59763) + CStr(Fr_stab) + TextDecoder.Decode("", 61719) + CStr(FRpeak_rounded) + TextDecoder.Decode("", 62280) + CStr(Math.Round(KaP_P_disp, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
                ' The same procedure now repeats for the constant-volume angle. gF_R_DISP is the
                ' factored cv angle in the units of the input angle, and gF_R_DISP_rad is its
                ' converted form.
                KaP_STAB = pz.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                gF_R_DISP = Math.Round(Math.Atan(Math.Tan(pz.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / gF_R) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2))
                gF_R_DISP_rad = gF_R_DISP * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                KaP_DISP = pz.ConstantVolumeFrictionAngle

                If Not UnitConversions.ShowSearchBar Then
                    KpP_STAB = (BinaryResources.GetDouble(9) + Math.Sin(gF_R_DISP_rad)) / (BinaryResources.GetDouble(9) - Math.Sin(gF_R_DISP_rad)) / ((BinaryResources.GetDouble(9) + Math.Sin(KaP_STAB)) / (BinaryResources.GetDouble(9) - Math.Sin(KaP_STAB)))
                    ' The passive cv coefficient is PassiveCoefficientCv times the rounded ratio,
                    ' divided by wrn1.
                    KpCV_DISP = pz.PassiveCoefficientCv * Math.Round(KpP_STAB, BinaryResources.GetInt(15))
                    KpCV_DISP *= BinaryResources.GetDouble(9) / wrn1

                    tmpAdd2 &= TextDecoder.Decode("", 60831) + CStr(gF_R_DISP) + TextDecoder.Decode("", 58622) + CStr(pz.ConstantVolumeFrictionAngle) + TextDecoder.Decode("", 62280) + CStr(Math.Round(KpCV_DISP, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
                Else
                    ButteeArg2 = BinaryResources.GetDouble(8)
                    ButteeArg1 = BinaryResources.GetDouble(8)
                    ButteeFlag2 = BinaryResources.GetInt(0) <> 0
                    ButteeFlag1 = BinaryResources.GetInt(0) <> 0
                    KpP_STAB = EarthPressure.Kp_ButteeTable(ButteeArg2, ButteeArg1, gF_R_DISP_rad, ButteeFlag2, ButteeFlag1)
                    KpCV_DISP = KpP_STAB
                    KpCV_DISP *= BinaryResources.GetDouble(9) / wrn1
                    tmpAdd2 &= TextDecoder.Decode("", 62082) + CStr(gF_R_DISP_rad) + TextDecoder.Decode("", 60720) + CStr(Math.Round(KpCV_DISP, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
                End If

                KpCV_DISP = Math.Round(KpCV_DISP, BinaryResources.GetInt(15))

                KpP_STAB = (BinaryResources.GetDouble(9) - Math.Sin(gF_R_DISP_rad)) / (BinaryResources.GetDouble(9) + Math.Sin(gF_R_DISP_rad)) / ((BinaryResources.GetDouble(9) - Math.Sin(KaP_STAB)) / (BinaryResources.GetDouble(9) + Math.Sin(KaP_STAB)))

                ' The active cv coefficient is ActiveCoefficientCv times the inverted ratio times
                ' wrn3.
                KaCV_DISP = pz.ActiveCoefficientCv * KpP_STAB * wrn3

                KaCV_DISP = Math.Round(KaCV_DISP, BinaryResources.GetInt(15))


                tmpAdd2 &= TextDecoder.Decode("", 63100) + CStr(KpP_DISP) + TextDecoder.Decode("", 61719) + CStr(FRpeak_rounded) + TextDecoder.Decode("", 62280) + CStr(Math.Round(KaCV_DISP, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)

                ' The text is appended in order: factor summary, factored coefficient lines, then
                ' the stiffness and record lines below.
                P17 &= tmpAdd
                P17 &= tmpAdd2
                ' This is the same Eu/Kwu selection as the unfactored branch, without the final
                ' fallback for when both equal the resource value.
                Eulocal = pz.Eu
                Kwulocal = pz.Kwu
                If pz.SimpleClayType = 0 Then
                    Kwulocal = BinaryResources.GetDouble(8)
                    If Eulocal = BinaryResources.GetDouble(8) Then Eulocal = pz.ElasticModulus
                End If
                If pz.SimpleClayType = BinaryResources.GetInt(0) Then
                    Eulocal = BinaryResources.GetDouble(8)
                End If
                P17 &= TextDecoder.Decode("", 62545)
                ' Here the adhesion factor scales the factored strength in KaCV_stab.
                If Footing.UseWallKaC Or Footing.UseWallKpC Then
                    Dim AdhesionModi As Double = Math.Sqrt(BinaryResources.GetDouble(9) + adh.adhesionPerSu / BinaryResources.GetDouble(88))
                    KaCV_stab *= AdhesionModi
                    P17 &= TextDecoder.Decode("", 60604) + CStr(Math.Round(AdhesionModi, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59164)
                End If
                ' Field order: drainage flag, factored cv angle, factored cv Ka and Kp, factored
                ' peak angle, factored peak Ka and Kp, factored Su, Eu and Kwu.
                P17 &= TextDecoder.Decode("", 57468) + CStr(drainageFlag) + TextDecoder.Decode("", 63604) + CStr(Math.Round(gF_R_DISP, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 63604) + CStr(Math.Round(KaCV_DISP, BinaryResources.GetInt(15))) + TextDecoder.Decode("", 63604) + CStr(Math.Round(KpCV_DISP, BinaryResources.GetInt(15))) + TextDecoder.Decode("", 63604) + CStr(Fr_stab) + TextDecoder.Decode("", 63604) + CStr(Math.Round(KaP_P_disp, BinaryResources.GetInt(15))) + TextDecoder.Decode("", 63604) + CStr(Math.Round(KpP_P_stab, BinaryResources.GetInt(15))) + TextDecoder.Decode("", 63604) + CStr(Math.Round(KaCV_stab, BinaryResources.GetInt(15))) + TextDecoder.Decode("", 63604) + CStr(Math.Round(Eulocal, BinaryResources.GetInt(15))) + TextDecoder.Decode("", 63604) + CStr(Math.Round(Kwulocal, BinaryResources.GetInt(15))) + TextDecoder.Decode("", 59164)
            End If
        End If

        Return P17
    End Function

End Module
