Partial Module SoilSpringSetup
    ''' <summary>
    ''' Computes design earth pressures for stage SN and writes each step to the log (when WRITER is
    ''' set) and to the OBS report. The sign of BASAL_COH_SOIL_LAYER picks the active arrays (zero
    ''' or less) or the passive arrays (above zero) throughout. It finds the excavation levels and
    ''' supports, then builds KA_SEIS and the basal index and picks one pressure case. Most paths
    ''' end by passing POINT_LOAD_ON_STRUCT_C to FHWA_DistributePressures, which gets RES to write
    ''' into.
    ''' </summary>
    Public Sub AASHTO_TEMP_WORKS_PRESSURES(ByRef SN As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef mUnit As ProjectInfoHelper.ProjectInfo2, ByRef RES As WallAnalysis.WallSolver, ByRef wkp As StageListHelpers.StageSettings, ByRef SLR As FlowBoundaryHelpers.AnalysisOptions, ByRef SupportList As List(Of SoilReinforcement.Support), ByVal SoilProps As BoringHelpers.Boring, ByRef WALLPropsList As List(Of EarthPressure.SoilLayer2), ByRef DrivingList As SoilCodeDefaults.SoilCodeSet, ByRef ExcavationSide As Integer, ByVal UseSlopeStiffnessCriterion As Boolean, ByRef StiffnessFailure As Boolean, ByRef OBS As FormulaFormatting.FractionBuilder, ByRef Use50PerCentLimitStiffProfiles As Boolean, ByRef Seismic_Results_Kd As Double, ByRef BasalFSDesignFlag As Integer, ByRef BasalInstance As WallAnalysis.RetainingWall, ByRef WRITER As FileUtilities.LogFile, ByRef Project As CountryLookup.ProjectModel)
        Dim SB As String = ""
        Dim SB_Weps As String = ""
        Dim SB_TITLE As String
        Dim SL As Integer
        Dim Activeb As Integer
        Dim LAST_SOIL_LAYER, FIRST_SOIL_LAYER, BASAL_COH_SOIL_LAYER As Integer
        Dim LOW_EXCAVATION_LEVEL, HI_EXCAVATION_LEVEL, EL_AT_BASAL As Double
        Dim YmPnt, YsPnt As Double
        ' YPerim_Full and YmPnt_YsPnt are distances to the top and bottom supports.
        ' FHWA_TotalMaxPressure and FHWA_DistributePressures receive them, and some cohesive cases
        ' overwrite them before that.
        Dim YPerim_Full, YmPnt_YsPnt As Double
        Dim PHIAs_err, PHIAm_err As Double
        Dim KA_SEIS As Double
        Dim MIN_AL_SY, MIN_AL_SYCLMN As Double
        Dim ACTIVEPRESSURES_di_Sum, ACTIVEPRESSURES_di_rankine_Sum, ACTIVERANKINEPRESSURES_mCLAY_di_Sum As Double
        Dim Strm_Constant, Coh_Constant, Max_Strm_glu_al, Max_Coh_glu_al As Double
        Dim FREE_EARTH_SUPPORT_ELEV, BASAL_FS_INDEX, BASAL_SU As Double
        Dim CLAY_DEP_CALC_a_PHIAlf1_ As Double
        Dim mCLAY_FACTOR As Double
        Dim POINT_LOAD_ON_STRUCT_C, CLAY_DEP_CALC_a, CLAY_DEP_CALC_b, CLAY_DEP_CALC_c As Double
        Dim MAX_R As Double
        ' YPerim_Full_Error is cleared only when supports exist or none were found, so
        ' FHWA_TotalMaxPressure gets True only in the single-support case.
        Dim YPerim_Full_Error, Strm_Glu_Values_Are_Equal As Boolean
        Dim EquationLines() As String

        ' Every WRITER call is guarded, so a Nothing writer only turns logging off and never stops
        ' the calculation.
        If WRITER IsNot Nothing Then WRITER.WriteMSG("   ********** DESIGN PRESSURES AND LOADS ********")

        ' -1 is kept only when GetTopBottomSupportElevations finds no support, and that case takes
        ' the early-exit branch further down.
        Activeb = -1

        LAST_SOIL_LAYER = 0
        FIRST_SOIL_LAYER = 0
        BASAL_COH_SOIL_LAYER = 0

        SB_TITLE = ""

        ' KA_SEIS is compared with constant 9 later to decide whether the multiplier is applied.
        ' With Seismic_Results_Kd = 0, Sin gives 0, KA_SEIS equals constant 9 exactly, and every
        ' KA_SEIS scaling step is skipped.
        KA_SEIS = BinaryResources.GetDouble(9) + Math.Sin(Seismic_Results_Kd)

        OBS.Add_SimpleText("")

        ' Fills the three levels and the three layer indexes by reference. Every RES lookup by
        ' layer below depends on these indexes, so this call must come first.
        SetExcavationLevelsAndIndexes(wkp, RES, LOW_EXCAVATION_LEVEL, HI_EXCAVATION_LEVEL, EL_AT_BASAL, BASAL_COH_SOIL_LAYER, FIRST_SOIL_LAYER, LAST_SOIL_LAYER)
        ' When no basal cohesive layer is found, the caller's BasalFSDesignFlag takes its place,
        ' and its sign then chooses between the active and passive arrays.
        If BASAL_COH_SOIL_LAYER = 0 Then
            BASAL_COH_SOIL_LAYER = BasalFSDesignFlag
        End If

        ' Both reference values are read at LAST_SOIL_LAYER. Every integer falls into exactly one
        ' of the two cases, so each value is always set.
        If BASAL_COH_SOIL_LAYER <= 0 Then
            MIN_AL_SY = RES.AtRestV(LAST_SOIL_LAYER, SN)
        Else
            MIN_AL_SY = RES.ResultsRa(LAST_SOIL_LAYER, SN)
        End If

        Select Case BASAL_COH_SOIL_LAYER
            Case Is <= 0
                MIN_AL_SYCLMN = RES.AtRestT(LAST_SOIL_LAYER, SN)
            Case Is > 0
                MIN_AL_SYCLMN = RES.AtRestU(LAST_SOIL_LAYER, SN)
        End Select

        ' Without the 50% profiles, KA_SEIS becomes the ratio of the integrated pressures, with
        ' the mClay integral added to both the top and the bottom. Example: sums of 30 and 40 plus
        ' an mClay sum of 10 give 40/50 = 0.8. If the denominator is not above constant 8, KA_SEIS
        ' keeps its seismic value.
        If Not Use50PerCentLimitStiffProfiles Then
            ACTIVEPRESSURES_di_Sum = Integrate_ActivePressures(RES, SN, 0, LAST_SOIL_LAYER, BASAL_COH_SOIL_LAYER)
            ACTIVEPRESSURES_di_rankine_Sum = IntegrateCalculate_ActiveRankinePressures(RES, SN, 0, LAST_SOIL_LAYER, BASAL_COH_SOIL_LAYER)
            ACTIVERANKINEPRESSURES_mCLAY_di_Sum = Integrate_mClayPressures(RES, SN, 0, LAST_SOIL_LAYER, BASAL_COH_SOIL_LAYER, wkp.mClay)
            ACTIVEPRESSURES_di_Sum = ACTIVEPRESSURES_di_Sum + ACTIVERANKINEPRESSURES_mCLAY_di_Sum
            ACTIVEPRESSURES_di_rankine_Sum = ACTIVEPRESSURES_di_rankine_Sum + ACTIVERANKINEPRESSURES_mCLAY_di_Sum
            If ACTIVEPRESSURES_di_rankine_Sum > BinaryResources.GetDouble(8) Then
                KA_SEIS = ACTIVEPRESSURES_di_Sum / ACTIVEPRESSURES_di_rankine_Sum
            End If
        End If

        ' SB collects one log record per stage of the calculation. It is reset and flushed to
        ' WRITER several times, so each WriteMSG call emits only the text gathered since the last
        ' reset.
        SB = SB_TITLE & ""

        SB = SB & SB_TITLE & "" & EL_AT_BASAL & "" & HI_EXCAVATION_LEVEL & "" & Math.Round(LOW_EXCAVATION_LEVEL, 3) & ""

        SB = SB & SB_TITLE & "" & Math.Round(MIN_AL_SYCLMN, 3) & mUnit.Grade & ""

        SB = SB & SB_TITLE & "" & Math.Round(MIN_AL_SY, 3) & mUnit.Grade

        If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

        ' The OBS entries mirror the logged values, rounded to three places, so the report and the
        ' log show the same numbers.
        OBS.Add_SimpleText("" & wkp.Name)

        OBS.Add_SimpleText("" & Math.Round(EL_AT_BASAL, 3) & "" & Math.Round(HI_EXCAVATION_LEVEL, 3) & "" & Math.Round(LOW_EXCAVATION_LEVEL, 3))

        OBS.Add_SimpleEqual("" & GeometryHelpers.ConfigTextFour, "", CStr(Math.Round(MIN_AL_SYCLMN, 3)), mUnit.Grade & "")

        OBS.Add_SimpleEqual("" & GeometryHelpers.ConfigTextFour, "", CStr(Math.Round(MIN_AL_SY, 3)), mUnit.Grade & "")

        ' Sets YmPnt, YsPnt and Activeb from the supports on ExcavationSide that lie between the
        ' two excavation levels. Activeb drives the three-way branch below.
        GetTopBottomSupportElevations(SupportList, SN, ExcavationSide, YmPnt, YsPnt, LOW_EXCAVATION_LEVEL, HI_EXCAVATION_LEVEL, Activeb)

        YPerim_Full_Error = True

        Try

            ' Example: HI = 10 and YmPnt = 8 give YPerim_Full = 2, and YsPnt = 3 with LOW = 0
            ' gives YmPnt_YsPnt = 3.
            YPerim_Full = HI_EXCAVATION_LEVEL - YmPnt
            YmPnt_YsPnt = YsPnt - LOW_EXCAVATION_LEVEL

            ' Each distance is turned into a fraction of EL_AT_BASAL scaled by constant 88. Later
            ' steps divide by constant 88 to get back a depth, so both places must use the same
            ' constant. Any exception is swallowed and the values stay zero.
            PHIAs_err = YPerim_Full / EL_AT_BASAL * BinaryResources.GetDouble(88)
            PHIAm_err = YmPnt_YsPnt / EL_AT_BASAL * BinaryResources.GetDouble(88)

        Catch ex As Exception

        End Try

        ' Case selection: two or more supports (above zero), a single support (zero), or none
        ' (negative). Only the "none" case returns before the pressure cases are chosen.
        If Activeb > 0 Then

            YPerim_Full_Error = False

            SB = SB_TITLE & ""
            SB = SB & SB_TITLE & "" & YmPnt & "" & YsPnt & ""

            OBS.Add_SimpleText("")
            OBS.Add_SimpleEqual("", "", CStr(Math.Round(YmPnt, 3)), Project.GeneralInfo.pan)

            OBS.Add_SimpleEqual("", "", CStr(Math.Round(YsPnt, 3)), Project.GeneralInfo.pan)

        ElseIf Activeb = 0 Then

            ' With one support only YmPnt is reported, and YPerim_Full_Error stays True for
            ' FHWA_TotalMaxPressure.
            SB = SB_TITLE & ""
            SB = SB & SB_TITLE & "" & YmPnt & ""

            OBS.Add_SimpleText("")
            OBS.Add_SimpleEqual("", "", CStr(Math.Round(YmPnt, 3)), Project.GeneralInfo.c)

        Else

            ' With no supports, the method reports, recomputes Ka and optionally the wall
            ' friction, then returns without distributing any pressure. When
            ' UseSlopeStiffnessCriterion is set it returns even before Drive_Ka.
            OBS.Add_SimpleText("")

            OBS.Add_SimpleText("")

            OBS.Add_SimpleText("")

            YPerim_Full_Error = False

            If UseSlopeStiffnessCriterion Then Exit Sub
            Drive_Ka(SN, RES, BASAL_COH_SOIL_LAYER)
            If Not wkp.UseWallFRA Then Exit Sub

            SB &= ""

            OBS.Add_SimpleText("")

            Call Drive_ReCALC_WallFriction(SN, BASAL_COH_SOIL_LAYER, RES, wkp, SB_Weps, SB_TITLE, False, OBS, BasalInstance, Project.Sleeves, Project.GeneralInfo)

            Exit Sub

        End If

        ' Reached only when at least one support exists, so both distances and both fractions are
        ' meaningful here.
        SB = SB & SB_TITLE & "" & YPerim_Full & "" & YmPnt_YsPnt & ""

        SB = SB & SB_TITLE & "" & Math.Round(PHIAs_err, 3) & "" & Math.Round(PHIAm_err, 3) & ""

        OBS.Add_TwoParameterSubtract("", "", "", "", "", "", CStr(Math.Round(YPerim_Full, 3)), mUnit.Panel)
        OBS.Add_TwoParameterSubtract("", "", "", "", "", "", CStr(Math.Round(YmPnt_YsPnt, 3)), mUnit.Panel)
        OBS.Add_TwoParameterFraction("", "", "", "", "", "", CStr(Math.Round(PHIAs_err, 3)), "")
        OBS.Add_TwoParameterFraction("", "", "", "", "", "", CStr(Math.Round(PHIAm_err, 3)), "")

        ' KA_SEIS is reported only when it differs from constant 9. It is shown in additive form
        ' when the 50% profiles are used, and otherwise as the ratio of the two integrated sums.
        If (KA_SEIS = BinaryResources.GetDouble(9)) = False And Use50PerCentLimitStiffProfiles Then
            OBS.Add_TwoParameterAdd("", "", "", "", "" & GeometryHelpers.ConfigTextSeven & "", "", CStr(Math.Round(KA_SEIS, 3)), "")
        ElseIf Use50PerCentLimitStiffProfiles = False And (KA_SEIS = BinaryResources.GetDouble(9)) = False Then
            OBS.Add_TwoParameterFractionExtended("", "", "", "", "", "", "", "", CStr(Math.Round(KA_SEIS, 3)), "", Math.Round(ACTIVEPRESSURES_di_Sum, 3), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(ACTIVEPRESSURES_di_rankine_Sum, 3))
            OBS.Add_SimpleText("")
        End If

        If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

        ' Checks whether the e and c values are the same in layers FIRST_SOIL_LAYER through
        ' LAST_SOIL_LAYER - 1, stopping at the first difference. The last layer is not compared.
        ' If the range is empty the flag stays True. Both Max_ variables hold the first layer's
        ' values.
        Strm_Glu_Values_Are_Equal = True

        If BASAL_COH_SOIL_LAYER <= 0 Then

            Strm_Constant = RES.ActiveSpringsB(FIRST_SOIL_LAYER).e(SN)
            Coh_Constant = RES.ActiveSpringsB(FIRST_SOIL_LAYER).c(SN)
            Max_Strm_glu_al = Strm_Constant
            Max_Coh_glu_al = Coh_Constant

            For SL = FIRST_SOIL_LAYER To LAST_SOIL_LAYER - 1
                If RES.ActiveSpringsB(SL).e(SN) <> Strm_Constant Then
                    Strm_Glu_Values_Are_Equal = False
                    Exit For
                End If

                If RES.ActiveSpringsB(SL).c(SN) <> Coh_Constant Then
                    Strm_Glu_Values_Are_Equal = False
                    Exit For
                End If
            Next

        Else

            Strm_Constant = RES.PassiveSpringsB(FIRST_SOIL_LAYER).e(SN)
            Coh_Constant = RES.PassiveSpringsB(FIRST_SOIL_LAYER).c(SN)
            Max_Strm_glu_al = Strm_Constant
            Max_Coh_glu_al = Coh_Constant

            For SL = FIRST_SOIL_LAYER To LAST_SOIL_LAYER - 1
                If RES.PassiveSpringsB(SL).e(SN) <> Strm_Constant Then
                    Strm_Glu_Values_Are_Equal = False
                    Exit For
                End If

                If RES.PassiveSpringsB(SL).c(SN) <> Coh_Constant Then
                    Strm_Glu_Values_Are_Equal = False
                    Exit For
                End If
            Next

        End If

        ' The flag only chooses the report wording here. Later it decides between the averaged or
        ' trapezoid path and the single-layer cases.
        If Strm_Glu_Values_Are_Equal Then

            SB = SB_TITLE & ""

            OBS.Add_SimpleText("")

        Else

            SB = SB_TITLE & ""

            OBS.Add_SimpleText("")
        End If

        If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

        CLAY_DEP_CALC_a_PHIAlf1_ = BinaryResources.GetDouble(3)

        Try

            ' Computes the basal index and also sets FREE_EARTH_SUPPORT_ELEV and StiffnessFailure
            ' by reference. The formulas for the cohesive coefficient further on depend on both
            ' values.
            BASAL_FS_INDEX = BasalFootingCalculator.Calculate_BasalFSIndex_Basic(SN, RES, SoilProps, wkp, wkp, SLR, mUnit, WALLPropsList, DrivingList, designSection, FREE_EARTH_SUPPORT_ELEV, StiffnessFailure, SB, SB_TITLE, True, OBS, BasalInstance, Project, ExcavationSide)

            OBS.Add_SimpleEqual("", "", CStr(Math.Round(BASAL_FS_INDEX, 3)), "")

            SB = SB_TITLE & "" & Math.Round(FREE_EARTH_SUPPORT_ELEV, 3) & mUnit.Panel & ""

            OBS.Add_SimpleEqual("", "", CStr(Math.Round(FREE_EARTH_SUPPORT_ELEV, 3)), mUnit.Panel & "")

            ' Because BASAL_SU scales MIN_AL_SYCLMN, the ratio reduces to constant 445 divided by
            ' BASAL_FS_INDEX, and MIN_AL_SYCLMN cancels out. Example: an index of 2 gives half of
            ' constant 445. An index of zero makes BASAL_SU zero and the Double division gives
            ' infinity.
            BASAL_SU = BASAL_FS_INDEX * MIN_AL_SYCLMN / BinaryResources.GetDouble(445)
            CLAY_DEP_CALC_a_PHIAlf1_ = MIN_AL_SYCLMN / BASAL_SU

            SB = SB & SB_TITLE & "" & Math.Round(BASAL_FS_INDEX, 3) & "" & Math.Round(BASAL_SU, 3) & mUnit.Grade & ""
            SB = SB & SB_TITLE & "" & Math.Round(CLAY_DEP_CALC_a_PHIAlf1_)

            OBS.Add_FractionTwoByOne("", "", "", "", "", GeometryHelpers.ConfigTextFour, "", "", "", "", "", CStr(Math.Round(BASAL_SU, 3)), mUnit.Grade)

            OBS.Add_TwoParameterFraction("", "", GeometryHelpers.ConfigTextFour, "", "", "", CStr(Math.Round(CLAY_DEP_CALC_a_PHIAlf1_, 3)), "")

        Catch ex As Exception

            ' If the basal calculation throws, the ratio falls back to constant 60 and the log
            ' record restarts. The ratio thresholds below then act on that fallback.
            SB = SB_TITLE & ""
            CLAY_DEP_CALC_a_PHIAlf1_ = BinaryResources.GetDouble(60)

            OBS.Add_SimpleEqual("", "", "", "")

        End Try

        If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

        ' Stays at constant 9 except in the trapezoid branch, which replaces it with wkp.mClay
        ' before the Peck settings use it.
        mCLAY_FACTOR = BinaryResources.GetDouble(9)

        ' The Ka recalculation and the optional wall-friction pass run only when the slope
        ' stiffness criterion is off. This mirrors the no-support branch.
        If Not UseSlopeStiffnessCriterion Then

            SB = SB_TITLE & ""

            OBS.Add_SimpleText("")

            Drive_Ka(SN, RES, BASAL_COH_SOIL_LAYER)

            If wkp.UseWallFRA Then

                SB &= ""

                OBS.Add_SimpleText("")

                Call Drive_ReCALC_WallFriction(SN, BASAL_COH_SOIL_LAYER, RES, wkp, SB_Weps, SB_TITLE, False, OBS, BasalInstance, Project.Sleeves, Project.GeneralInfo)

            End If

            If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

        End If

        ' The spring adjustment and the two EquationSettings minimums run for every stage that has
        ' supports, before any pressure case is chosen.
        MODIFY_WALLsprings_ChangeKa(ExcavationSide, RES, SN, designSection.SoilChanges, wkp, designSection.ProjectInfo.UnitSystem, WALLPropsList, designSection.ProjectInfo, True, BasalInstance, BinaryResources.GetDouble(9))

        wkp.EquationSettings.SetMinActivePressures(RES, SN, BASAL_COH_SOIL_LAYER, wkp, designSection, ExcavationSide, -1)
        wkp.EquationSettings.SetSpringMinR(RES, SN, BASAL_COH_SOIL_LAYER, wkp, designSection, ExcavationSide)

        ' When wkp.s is set, no case is evaluated and the final distribution receives
        ' POINT_LOAD_ON_STRUCT_C at its default of zero.
        If Not wkp.s Then

            ' The non-uniform path ends in its own Exit Sub. Only its averaged sub-branch
            ' distributes pressure; the trapezoid sub-branch relies on Drive_Ka_Trap and the Peck
            ' settings instead.
            If Not Strm_Glu_Values_Are_Equal Then

                If Activeb = 0 Then

                    ' With a single support, PHIAm_err is rebuilt from EL_AT_BASAL minus
                    ' YPerim_Full, scaled by constants 11, 43 and 88, in place of the
                    ' support-based value.
                    PHIAm_err = BinaryResources.GetDouble(11) * (EL_AT_BASAL - YPerim_Full) / (BinaryResources.GetDouble(43) * EL_AT_BASAL) * BinaryResources.GetDouble(88)

                End If

                ' Constant 447 is the coefficient logged here. The trapezoid branch hands it to
                ' Drive_Ka_Trap unchanged.
                CLAY_DEP_CALC_c = BinaryResources.GetDouble(447)

                SB = SB_TITLE & "" & CLAY_DEP_CALC_c

                OBS.Add_SimpleEqual("", "", CStr(Math.Round(wkp.Drive_Ka_Mult, 3)), "")

                ' Above constant 92, cohesion and the friction term (reference value times Tan of
                ' e) are averaged over layers FIRST_SOIL_LAYER through LAST_SOIL_LAYER inclusive.
                ' Example: layers 2 to 4 with c = 10, 20, 30 give 60 / 3 = 20. A zero
                ' BASAL_COH_SOIL_LAYER matches neither case, so the first-layer values remain.
                If CLAY_DEP_CALC_a_PHIAlf1_ > BinaryResources.GetDouble(92) Then

                    Select Case BASAL_COH_SOIL_LAYER
                        Case Is < 0

                            Max_Coh_glu_al = BinaryResources.GetDouble(8)
                            Strm_Constant = BinaryResources.GetDouble(8)

                            For SL = FIRST_SOIL_LAYER To LAST_SOIL_LAYER
                                Max_Coh_glu_al += RES.ActiveSpringsB(SL).c(SN)
                                Strm_Constant += RES.AtRestV(SL, SN) * Math.Tan(RES.ActiveSpringsB(SL).e(SN))
                            Next

                            Max_Coh_glu_al /= (LAST_SOIL_LAYER - FIRST_SOIL_LAYER + 1)
                            Strm_Constant /= (LAST_SOIL_LAYER - FIRST_SOIL_LAYER + 1)

                        Case Is > 0

                            Max_Coh_glu_al = BinaryResources.GetDouble(8)
                            Strm_Constant = BinaryResources.GetDouble(8)

                            For SL = FIRST_SOIL_LAYER To LAST_SOIL_LAYER
                                Max_Coh_glu_al += RES.PassiveSpringsB(SL).c(SN)
                                Strm_Constant += RES.ResultsRa(SL, SN) * Math.Tan(RES.PassiveSpringsB(SL).e(SN))
                            Next

                            Max_Coh_glu_al /= (LAST_SOIL_LAYER - FIRST_SOIL_LAYER + 1)
                            Strm_Constant /= (LAST_SOIL_LAYER - FIRST_SOIL_LAYER + 1)

                    End Select

                    SB = SB_TITLE & "" & Math.Round(CLAY_DEP_CALC_a_PHIAlf1_, 3) & ""

                    SB = SB & SB_TITLE & "" & Math.Round(Max_Coh_glu_al, 3) & "" & Math.Round(Strm_Constant, 3) & ""

                    ' The averaged cohesion and the friction term are merged into one strength
                    ' value, which the coefficient formula divides by MIN_AL_SYCLMN.
                    Max_Coh_glu_al += Strm_Constant

                    OBS.Add_SimpleEqual("", "", CStr(Math.Round(CLAY_DEP_CALC_a_PHIAlf1_, 3)), "")

                    OBS.Add_SimpleText("" & GeometryHelpers.ConfigTextTwo & "")

                    OBS.Add_ThreeParameterMerge("", "", "", "", "", "", "", GeometryHelpers.ConfigTextFour, "", "", "", "" & GeometryHelpers.ConfigTextTwo & "", "", "", "", CStr(Math.Round(Max_Coh_glu_al, 3)), mUnit.Grade)

                    SB = SB & SB_TITLE & ""

                    ' The strength term lowers the coefficient. The second term grows with the
                    ' ratio FREE_EARTH_SUPPORT_ELEV / EL_AT_BASAL and shrinks as BASAL_SU
                    ' approaches MIN_AL_SYCLMN.
                    CLAY_DEP_CALC_c = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(15) * Max_Coh_glu_al / MIN_AL_SYCLMN + BinaryResources.GetDouble(11) * Math.Sqrt(BinaryResources.GetDouble(11)) * (FREE_EARTH_SUPPORT_ELEV / EL_AT_BASAL) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(446) * BASAL_SU / MIN_AL_SYCLMN)

                    EquationLines = {OBS.Return_OneParameterMergeTwoParameterFraction("", "", "", "", "", "", GeometryHelpers.ConfigTextFour, "", ""), OBS.Return_TwoParameterFraction("", "", "", "", ""), OBS.Return_OneParameterMergeTwoParameterFraction("", "", "", "", "", "", GeometryHelpers.ConfigTextFour, "", "")}

                    OBS.Add_GenericEquations("", "", EquationLines, CStr(Math.Round(CLAY_DEP_CALC_c, 3)), "")

                    SB = SB & SB_TITLE & "" & Math.Round(Max_Coh_glu_al, 3) & "" & Math.Round(MIN_AL_SYCLMN, 3) & "" & Math.Round(FREE_EARTH_SUPPORT_ELEV, 3) & "" & Math.Round(EL_AT_BASAL, 3) & ""
                    SB = SB & "" & Math.Round(BASAL_SU, 3) & "" & Math.Round(MIN_AL_SYCLMN, 3) & ""
                    SB = SB & "" & Math.Round(CLAY_DEP_CALC_c, 3) & ""

                    ' The seismic multiplier is applied only when KA_SEIS has moved away from
                    ' constant 9.
                    If KA_SEIS <> BinaryResources.GetDouble(9) Then

                        CLAY_DEP_CALC_c *= KA_SEIS

                        OBS.Add_TwoParameterMultiply("", "", "", "", "", "", CStr(Math.Round(CLAY_DEP_CALC_c, 3)), "")

                    End If

                    ' Resultant = constant 17 × coefficient × MIN_AL_SY × EL_AT_BASAL. The report
                    ' rounds it to mUnit.Style + 1 decimals, while the log rounds it to 3.
                    CLAY_DEP_CALC_a = BinaryResources.GetDouble(17) * CLAY_DEP_CALC_c * MIN_AL_SY * EL_AT_BASAL

                    OBS.Add_TwoParameterMultiply("", "", "", "", GeometryHelpers.ConfigTextFour, "", CStr(Math.Round(CLAY_DEP_CALC_a, mUnit.Style + 1)), mUnit.Material)

                    SB = SB & SB_TITLE & "" & Math.Round(CLAY_DEP_CALC_a, 3) & ""

                    If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

                    ' FHWA_TotalMaxPressure turns the resultant into a peak pressure using the
                    ' support distances, and may append to SB. The title is then put in front
                    ' before logging.
                    POINT_LOAD_ON_STRUCT_C = FHWA_TotalMaxPressure(CLAY_DEP_CALC_a, YPerim_Full_Error, EL_AT_BASAL, YPerim_Full, YmPnt_YsPnt, SB, OBS, mUnit)

                    SB = SB_TITLE & SB

                    If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

                    ' Distribution happens here because this branch returns at its Exit Sub and
                    ' never reaches the final call.
                    FHWA_DistributePressures(Activeb, RES, SN, POINT_LOAD_ON_STRUCT_C, BASAL_COH_SOIL_LAYER, FIRST_SOIL_LAYER, LAST_SOIL_LAYER, YPerim_Full, EL_AT_BASAL, YmPnt_YsPnt, wkp.Use50PerCentLimitStiffProfiles)

                Else

                    ' At or below constant 92, the pressure shape comes from Drive_Ka_Trap using
                    ' the two support fractions. The depths shown in the report divide by constant
                    ' 91.
                    SB = SB_TITLE & "" & Math.Round(PHIAs_err, 3) & "" & Math.Round(PHIAm_err, 3) & "" & Math.Round(CLAY_DEP_CALC_c, 3)

                    If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

                    OBS.Add_SimpleEqual("", "", CStr(Math.Round(CLAY_DEP_CALC_a_PHIAlf1_, 3)), "")

                    OBS.Add_SimpleEqual("", "", "" & Math.Round(PHIAs_err / BinaryResources.GetDouble(91) * EL_AT_BASAL), mUnit.Panel)

                    OBS.Add_SimpleEqual("", "", "" & Math.Round(PHIAm_err / BinaryResources.GetDouble(91) * EL_AT_BASAL), mUnit.Panel)

                    ' Both fractions are passed scaled by constant 11 / constant 43, the same
                    ' factor used for YS_DEPTH and YM_DEPTH below.
                    Drive_Ka_Trap(SN, RES, BASAL_COH_SOIL_LAYER, CLAY_DEP_CALC_c, PHIAs_err * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43), PHIAm_err * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43), wkp.UseWallFRA, wkp, SoilProps, WALLPropsList, DrivingList, UseSlopeStiffnessCriterion, SB_Weps, SB_TITLE, OBS, designSection, ExcavationSide, BasalInstance, True, Project.Sleeves)

                    ' mClay is read after Drive_Ka_Trap has run, then passed to the Peck settings.
                    mCLAY_FACTOR = wkp.mClay

                    ' Dividing by constant 88 undoes the scaling, so EL_AT_BASAL times the
                    ' fraction is a depth again. Example: EL_AT_BASAL = 10 with a fraction of 0.2
                    ' gives 2 × constant 11 / constant 43.
                    Dim YS_DEPTH As Double = EL_AT_BASAL * (PHIAs_err / BinaryResources.GetDouble(88)) * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43)
                    Dim YM_DEPTH As Double = EL_AT_BASAL * (PHIAm_err / BinaryResources.GetDouble(88)) * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43)

                    FHWA_SetUndrainedClaysPeck(SN, RES, BASAL_COH_SOIL_LAYER, mCLAY_FACTOR, wkp.Use50PerCentLimitStiffProfiles, SB_Weps, SB_TITLE, Use50PerCentLimitStiffProfiles, Seismic_Results_Kd, OBS, YS_DEPTH, YM_DEPTH, CLAY_DEP_CALC_a_PHIAlf1_, Project.Sleeves, Project.GeneralInfo, wkp.gp)

                    ' Sets a stiffness floor. MAX_R is the largest R over both spring sets in
                    ' layers 0 to LAST; it starts at zero, so negative values never raise it. The
                    ' floor is MIN_R = constant 17 × MAX_R.
                    If wkp.Use50PerCentLimitStiffProfiles Then

                        Dim R_SLOPE, EL_LIMIT, MIN_R As Double

                        Select Case BASAL_COH_SOIL_LAYER
                            Case Is <= 0
                                For SL = 0 To LAST_SOIL_LAYER
                                    MAX_R = Math.Max(MAX_R, RES.ActiveSpringsA(SL).R(SN))
                                    MAX_R = Math.Max(MAX_R, RES.ActiveSpringsB(SL).R(SN))
                                Next
                            Case Is > 0
                                For SL = 0 To LAST_SOIL_LAYER
                                    MAX_R = Math.Max(MAX_R, RES.PassiveSpringsA(SL).R(SN))
                                    MAX_R = Math.Max(MAX_R, RES.PassiveSpringsB(SL).R(SN))
                                Next
                        End Select

                        Try

                            MIN_R = BinaryResources.GetDouble(17) * MAX_R

                            SB = SB_TITLE & ""
                            SB = SB & SB_TITLE & "" & Math.Round(MIN_R, 3) & ""

                            If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

                            ' R_SLOPE spreads MAX_R over the bottom-support depth. EL_LIMIT lies
                            ' constant 17 times that depth above the last layer's elevation.
                            R_SLOPE = MAX_R / (PHIAm_err * EL_AT_BASAL / BinaryResources.GetDouble(88))
                            EL_LIMIT = RES.RES.EL(LAST_SOIL_LAYER) + BinaryResources.GetDouble(17) * PHIAm_err * EL_AT_BASAL / BinaryResources.GetDouble(88)

                            ' Each layer below EL_LIMIT whose A value is under MIN_R gets MIN_R
                            ' plus R_SLOPE times its distance below the limit, and B is copied
                            ' from A. Example: EL_LIMIT = 5, EL = 3, R_SLOPE = 10 gives MIN_R +
                            ' 20.
                            For SL = 0 To LAST_SOIL_LAYER - 1
                                If RES.RES.EL(SL) < EL_LIMIT Then
                                    Select Case BASAL_COH_SOIL_LAYER
                                        Case Is <= 0
                                            If RES.ActiveSpringsA(SL).R(SN) < MIN_R Then
                                                RES.ActiveSpringsA(SL).R(SN) = MIN_R + R_SLOPE * (EL_LIMIT - RES.RES.EL(SL))
                                                RES.ActiveSpringsB(SL).R(SN) = RES.ActiveSpringsA(SL).R(SN)
                                            End If
                                        Case Is > 0
                                            If RES.PassiveSpringsA(SL).R(SN) < MIN_R Then
                                                RES.PassiveSpringsA(SL).R(SN) = MIN_R + R_SLOPE * (EL_LIMIT - RES.RES.EL(SL))
                                                RES.PassiveSpringsB(SL).R(SN) = RES.PassiveSpringsA(SL).R(SN)
                                            End If
                                    End Select
                                End If
                            Next

                            ' Only the A spring of the last layer is set to MAX_R; its B spring
                            ' keeps its value. If anything throws, the updates made so far are
                            ' kept.
                            SL = LAST_SOIL_LAYER

                            Select Case BASAL_COH_SOIL_LAYER
                                Case Is <= 0
                                    RES.ActiveSpringsA(SL).R(SN) = MAX_R
                                Case Is > 0
                                    RES.PassiveSpringsA(SL).R(SN) = MAX_R
                            End Select

                        Catch ex As Exception

                        End Try

                    End If

                End If

                Exit Sub

            End If

            ' Uniform profile with zero cohesion and positive friction. The pressure is the last
            ' layer's spring n value, and the resultant is that pressure × EL_AT_BASAL / constant
            ' 11.
            If Max_Coh_glu_al = BinaryResources.GetDouble(8) And Max_Strm_glu_al > BinaryResources.GetDouble(8) Then

                If BASAL_COH_SOIL_LAYER <= 0 Then
                    POINT_LOAD_ON_STRUCT_C = RES.ActiveSpringsA(LAST_SOIL_LAYER).n(SN)
                Else
                    POINT_LOAD_ON_STRUCT_C = RES.PassiveSpringsA(LAST_SOIL_LAYER).n(SN)
                End If

                CLAY_DEP_CALC_a = POINT_LOAD_ON_STRUCT_C * EL_AT_BASAL / BinaryResources.GetDouble(11)

                SB = SB & SB_TITLE & "" & Math.Round(CLAY_DEP_CALC_a, 3)

                If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

                ' The log shows the pressure divided by wkp.Drive_Ka_Mult, next to the value
                ' actually used.
                SB = SB_TITLE & "" & Math.Round(POINT_LOAD_ON_STRUCT_C / wkp.Drive_Ka_Mult, 3) & mUnit.Grade & ""

                SB = SB & SB_TITLE & "" & Math.Round(POINT_LOAD_ON_STRUCT_C, 3) & "" & Math.Round(POINT_LOAD_ON_STRUCT_C, 3) & mUnit.Grade & ""

                OBS.Add_SimpleEqual("" & GeometryHelpers.ConfigTextFour, "", CStr(Math.Round(POINT_LOAD_ON_STRUCT_C, 3)), mUnit.Grade & "" & Math.Round(RES.RES.EL(LAST_SOIL_LAYER), 3) & mUnit.Panel & "")

                OBS.Add_SimpleEqual("", "", CStr(Math.Round(CLAY_DEP_CALC_a, mUnit.Style + 1)), mUnit.Material)

                ' With a single support the pressure is used as read. With two or more it is
                ' scaled by EL_AT_BASAL over (constant 83 × EL − constant 17 × (YPerim_Full +
                ' YmPnt_YsPnt)). Example: EL 10 with distances 2 and 3 gives constant 83 × 10 −
                ' constant 17 × 5.
                If Activeb = 0 Then

                    OBS.Add_SimpleEqual("", "", CStr(Math.Round(POINT_LOAD_ON_STRUCT_C, 3)), mUnit.Grade & "")

                ElseIf Activeb >= 1 Then

                    POINT_LOAD_ON_STRUCT_C = POINT_LOAD_ON_STRUCT_C * EL_AT_BASAL / (BinaryResources.GetDouble(83) * EL_AT_BASAL - BinaryResources.GetDouble(17) * YPerim_Full - BinaryResources.GetDouble(17) * YmPnt_YsPnt)

                    OBS.Add_FractionSimple("", "", "" & GeometryHelpers.ConfigTextFour, "", "", "", "", "", "", "", "", CStr(Math.Round(POINT_LOAD_ON_STRUCT_C, 3)), mUnit.Grade & "")

                End If

                If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

            Else

                ' Both friction and cohesion are positive. The pressure is constant 447 times
                ' spring n. The resultant from spring n is then replaced by the integrated active
                ' pressures times that multiplier.
                If Max_Strm_glu_al > BinaryResources.GetDouble(8) And Max_Coh_glu_al > BinaryResources.GetDouble(8) Then

                    CLAY_DEP_CALC_b = BinaryResources.GetDouble(447)

                    If BASAL_COH_SOIL_LAYER <= 0 Then
                        POINT_LOAD_ON_STRUCT_C = CLAY_DEP_CALC_b * RES.ActiveSpringsA(LAST_SOIL_LAYER).n(SN)
                    Else
                        POINT_LOAD_ON_STRUCT_C = CLAY_DEP_CALC_b * RES.PassiveSpringsA(LAST_SOIL_LAYER).n(SN)
                    End If

                    SB = SB_TITLE & "" & Math.Round(POINT_LOAD_ON_STRUCT_C / CLAY_DEP_CALC_b, 3) & mUnit.Grade & ""

                    SB = SB & SB_TITLE & "" & Math.Round(POINT_LOAD_ON_STRUCT_C / CLAY_DEP_CALC_b, 3) & "" & CLAY_DEP_CALC_b & "" & Math.Round(POINT_LOAD_ON_STRUCT_C, 3) & mUnit.Grade & ""

                    CLAY_DEP_CALC_a = POINT_LOAD_ON_STRUCT_C * EL_AT_BASAL / BinaryResources.GetDouble(11)

                    SB = SB & SB_TITLE & "" & Math.Round(CLAY_DEP_CALC_a, 3)

                    OBS.Add_SimpleEqual("" & GeometryHelpers.ConfigTextFour, "", CStr(Math.Round(POINT_LOAD_ON_STRUCT_C / CLAY_DEP_CALC_b, 3)), mUnit.Grade & "" & Math.Round(RES.RES.EL(LAST_SOIL_LAYER), 3) & mUnit.Panel & "")

                    CLAY_DEP_CALC_a = Integrate_ActivePressures(RES, SN, 0, LAST_SOIL_LAYER, BASAL_COH_SOIL_LAYER)

                    OBS.Add_SimpleEqual("", "", CStr(Math.Round(CLAY_DEP_CALC_a, mUnit.Style + 1)), mUnit.Material)

                    OBS.Add_SimpleEqual("", "", CStr(Math.Round(CLAY_DEP_CALC_b, 3)), "")

                    OBS.Add_TwoParameterMultiply("", "", "", "", "", "", CStr(Math.Round(CLAY_DEP_CALC_a * CLAY_DEP_CALC_b, mUnit.Style + 1)), mUnit.Material)

                    CLAY_DEP_CALC_a *= CLAY_DEP_CALC_b

                    POINT_LOAD_ON_STRUCT_C = FHWA_TotalMaxPressure(CLAY_DEP_CALC_a, YPerim_Full_Error, EL_AT_BASAL, YPerim_Full, YmPnt_YsPnt, SB, OBS, mUnit)

                    SB = SB_TITLE & SB

                    If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

                End If

                ' Purely cohesive case: the pressure is mClay times the reference value at the
                ' last layer, then seismically scaled. This block and the one above cannot both
                ' run, but the ratio blocks below can overwrite their pressure.
                If Max_Strm_glu_al = BinaryResources.GetDouble(8) And Max_Coh_glu_al > BinaryResources.GetDouble(8) Then

                    SB = SB_TITLE & ""

                    OBS.Add_SimpleText("")

                    If BASAL_COH_SOIL_LAYER <= 0 Then

                        POINT_LOAD_ON_STRUCT_C = wkp.mClay * RES.AtRestV(LAST_SOIL_LAYER, SN)

                        SB = SB & SB_TITLE & "" & wkp.mClay & "" & Math.Round(RES.AtRestV(LAST_SOIL_LAYER, SN), 3) & "" & Math.Round(POINT_LOAD_ON_STRUCT_C, 3) & mUnit.Grade & ""

                        OBS.Add_TwoParameterMultiply("", "", "", "", GeometryHelpers.ConfigTextFour, "", CStr(Math.Round(POINT_LOAD_ON_STRUCT_C, 3)), mUnit.Grade)

                    Else

                        POINT_LOAD_ON_STRUCT_C = wkp.mClay * RES.ResultsRa(LAST_SOIL_LAYER, SN)

                        SB = SB & SB_TITLE & "" & wkp.mClay & "" & Math.Round(RES.ResultsRa(LAST_SOIL_LAYER, SN), 3) & "" & Math.Round(POINT_LOAD_ON_STRUCT_C, 3) & mUnit.Grade & ""

                        OBS.Add_TwoParameterMultiply("", "", "", "", GeometryHelpers.ConfigTextFour, "", CStr(Math.Round(POINT_LOAD_ON_STRUCT_C, 3)), mUnit.Grade)
                    End If

                    If KA_SEIS <> BinaryResources.GetDouble(9) Then

                        POINT_LOAD_ON_STRUCT_C *= KA_SEIS

                        OBS.Add_TwoParameterMultiply("", "", "", "", "", "", CStr(Math.Round(POINT_LOAD_ON_STRUCT_C, 3)), mUnit.Grade & "")

                    End If

                    SB = SB & SB_TITLE & ""

                    If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

                End If

                If CLAY_DEP_CALC_a_PHIAlf1_ > BinaryResources.GetDouble(15) And CLAY_DEP_CALC_a_PHIAlf1_ <= BinaryResources.GetDouble(92) And Max_Coh_glu_al > BinaryResources.GetDouble(8) Then

                    OBS.Add_SimpleText("")

                    mCLAY_FACTOR = BinaryResources.GetDouble(9)

                    ' The coefficient drops as cohesion grows relative to MIN_AL_SYCLMN and is
                    ' floored at constant 7.
                    CLAY_DEP_CALC_c = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(15) * Max_Coh_glu_al / MIN_AL_SYCLMN

                    OBS.Add_OneParameterMergeTwoParameterFraction("", "", "", "", "", "", "", GeometryHelpers.ConfigTextFour, "", CStr(Math.Round(CLAY_DEP_CALC_c, 3)), "")

                    If CLAY_DEP_CALC_c < BinaryResources.GetDouble(7) Then

                        CLAY_DEP_CALC_c = BinaryResources.GetDouble(7)

                        OBS.Add_SimpleEqual("", "", "", "")

                    End If

                    ' This case replaces the support distances with constant 1 × EL_AT_BASAL and
                    ' constant 8. FHWA_TotalMaxPressure and the final distribution then both use
                    ' the replaced values.
                    YPerim_Full = BinaryResources.GetDouble(1) * EL_AT_BASAL
                    YmPnt_YsPnt = BinaryResources.GetDouble(8)

                    OBS.Add_SimpleText("")

                    OBS.Add_SimpleEqual("", "", "" & Math.Round(YPerim_Full, 3), mUnit.Panel)

                    OBS.Add_SimpleEqual("", "", "" & Math.Round(YmPnt_YsPnt, 3), mUnit.Panel)

                    If KA_SEIS <> BinaryResources.GetDouble(9) Then

                        CLAY_DEP_CALC_c *= KA_SEIS

                        OBS.Add_TwoParameterMultiply("", "", "", "", "", "", CStr(Math.Round(CLAY_DEP_CALC_c, 3)), "")

                    End If

                    OBS.Add_SimpleEqual("", "", CStr(Math.Round(CLAY_DEP_CALC_a_PHIAlf1_, 3)), "")

                    SB = SB_TITLE & "" & Math.Round(CLAY_DEP_CALC_a_PHIAlf1_, 3) & ""

                    SB = SB & SB_TITLE & "" & Math.Round(Max_Coh_glu_al, 3) & "" & Math.Round(MIN_AL_SY, 3) & "" & Math.Round(CLAY_DEP_CALC_c, 3) & ""

                    Try

                        ' This case uses constant 442 in the resultant rather than constant 17. A
                        ' thrown exception leaves the earlier pressure in place.
                        CLAY_DEP_CALC_a = BinaryResources.GetDouble(442) * CLAY_DEP_CALC_c * MIN_AL_SY * EL_AT_BASAL

                        SB = SB & SB_TITLE & "" & Math.Round(CLAY_DEP_CALC_a, 3) & ""

                        OBS.Add_TwoParameterMultiply("", "", "", "", GeometryHelpers.ConfigTextFour, "", CStr(Math.Round(CLAY_DEP_CALC_a, mUnit.Style + 1)), mUnit.Material)

                        POINT_LOAD_ON_STRUCT_C = FHWA_TotalMaxPressure(CLAY_DEP_CALC_a, YPerim_Full_Error, EL_AT_BASAL, YPerim_Full, YmPnt_YsPnt, SB, OBS, mUnit)

                        SB = SB_TITLE & SB

                        If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

                    Catch ex As Exception

                    End Try

                End If

                ' Above constant 92, the free-earth coefficient is used with the same distance
                ' reset. If the block throws, the coefficient falls back to constant 9 before the
                ' resultant is computed.
                If CLAY_DEP_CALC_a_PHIAlf1_ > BinaryResources.GetDouble(92) And Max_Coh_glu_al > BinaryResources.GetDouble(8) Then

                    SB = SB_TITLE & "" & Math.Round(CLAY_DEP_CALC_a_PHIAlf1_, 3) & ""

                    OBS.Add_SimpleEqual("", "", CStr(Math.Round(CLAY_DEP_CALC_a_PHIAlf1_, 3)), "")

                    Try

                        YPerim_Full = BinaryResources.GetDouble(1) * EL_AT_BASAL
                        YmPnt_YsPnt = BinaryResources.GetDouble(8)

                        OBS.Add_SimpleText("")

                        OBS.Add_SimpleEqual("", "", "" & Math.Round(YPerim_Full, 3), mUnit.Panel)

                        OBS.Add_SimpleEqual("", "", "" & Math.Round(YmPnt_YsPnt, 3), mUnit.Panel)

                        SB = SB & SB_TITLE & ""

                        CLAY_DEP_CALC_c = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(15) * Max_Coh_glu_al / MIN_AL_SYCLMN + BinaryResources.GetDouble(11) * Math.Sqrt(BinaryResources.GetDouble(11)) * (FREE_EARTH_SUPPORT_ELEV / EL_AT_BASAL) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(446) * BASAL_SU / MIN_AL_SYCLMN)

                        EquationLines = {OBS.Return_OneParameterMergeTwoParameterFraction("", "", "", "", "", "", GeometryHelpers.ConfigTextFour, "", ""), OBS.Return_TwoParameterFraction("", "", "", "", ""), OBS.Return_OneParameterMergeTwoParameterFraction("", "", "", "", "", "", GeometryHelpers.ConfigTextFour, "", "")}

                        OBS.Add_GenericEquations("", "", EquationLines, CStr(Math.Round(CLAY_DEP_CALC_c, 3)), "")

                        If KA_SEIS <> BinaryResources.GetDouble(9) Then

                            CLAY_DEP_CALC_c *= KA_SEIS

                            OBS.Add_TwoParameterMultiply("", "", "", "", "", "", CStr(Math.Round(CLAY_DEP_CALC_c, 3)), "")

                        End If

                        SB = SB & SB_TITLE & "" & Math.Round(Max_Coh_glu_al, 3) & "" & Math.Round(MIN_AL_SYCLMN, 3) & "" & Math.Round(FREE_EARTH_SUPPORT_ELEV, 3) & "" & Math.Round(EL_AT_BASAL, 3) & ""
                        SB = SB & "" & Math.Round(BASAL_SU, 3) & "" & Math.Round(MIN_AL_SYCLMN, 3) & ""
                        SB = SB & "" & Math.Round(CLAY_DEP_CALC_c, 3) & ""

                    Catch ex As Exception

                        CLAY_DEP_CALC_c = BinaryResources.GetDouble(9)
                        SB = SB & SB_TITLE & ""

                    End Try

                    If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

                    Try

                        ' Resultant and peak follow the same pattern as the case above, using
                        ' whichever coefficient survived the block before.
                        CLAY_DEP_CALC_a = BinaryResources.GetDouble(442) * CLAY_DEP_CALC_c * MIN_AL_SY * EL_AT_BASAL

                        SB = SB & SB_TITLE & "" & Math.Round(CLAY_DEP_CALC_a, 3) & ""

                        If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

                        POINT_LOAD_ON_STRUCT_C = FHWA_TotalMaxPressure(CLAY_DEP_CALC_a, YPerim_Full_Error, EL_AT_BASAL, YPerim_Full, YmPnt_YsPnt, SB, OBS, mUnit)

                        SB = SB_TITLE & SB

                        If WRITER IsNot Nothing Then WRITER.WriteMSG(SB)

                    Catch ex As Exception

                    End Try

                End If

            End If

        End If

        ' Distributes the final pressure with the current distances. On the uniform path with no
        ' positive cohesion or friction, no case sets the pressure and it stays at zero.
        FHWA_DistributePressures(Activeb, RES, SN, POINT_LOAD_ON_STRUCT_C, BASAL_COH_SOIL_LAYER, FIRST_SOIL_LAYER, LAST_SOIL_LAYER, YPerim_Full, EL_AT_BASAL, YmPnt_YsPnt, wkp.Use50PerCentLimitStiffProfiles)

    End Sub

End Module
