' Fills a SoilCodeSet in place with two preset design cases, indexes 1 and 0, through one of two
' routines that differ mainly in the set name, the general code mode and the factors of case 1.
' Each routine clears the cases with ResetCases(0), writes case 1 first and then case 0, and links
' case 0 to slope case 1. Several fields are copied from fields assigned just before them (skin
' factors from F_Su, the LEM effect factor from F_DriveEarth, MSE bearing from F_Bearing), so
' those pairs must stay in that order. Slope minimums for the specific situations come from
' BinaryResources.GetDouble, while the general minimum is a literal.
Partial Module SoilCodeDefaults

    Public Const CodeTwentyTwo As Integer = 22

    Public Const CanadianCaseFactorA As Integer = 25


    ''' <summary>
    ''' Builds the first preset. Case 1 uses 1.2 on live loads, driving water and driving earth,
    ''' with 1.35 on destabilising weight. Case 0 keeps every factor at 1 except that same 1.35. The
    ''' set is changed through the passed reference and its members are used directly, so a Nothing
    ''' argument fails at the first member access.
    ''' </summary>
    Public Sub Set_Default_CHINA_Combs_Level1(ByRef Parameters_ As SoilCodeSet)

        ' Created once with argument 1 and used only to fill the set-wide pile resistance table,
        ' once per case.
        Dim MyFactors As New PileResistanceFactors(1)

        Parameters_.Name = "算例"
        Parameters_.HasGeneralCodeMode = False
        ' The mode value is stored while HasGeneralCodeMode is False; the second routine stores
        ' CHLAD the same way.
        Parameters_.GeneralCodeMode = EDesignCodeMode.SLO1

        With Parameters_
            ' Clears the cases before filling. Every write below addresses Cases(1) or Cases(0)
            ' directly, so after the reset both indexes must exist.
            .ResetCases(0)
            Dim q As Integer
            ' Case 1 is written first; case 0 later points back to it through SlopeLinkCase = 1.
            q = 1
            .Cases(q).Name = "考虑安全系数"
            .Cases(q).Description = "-"

            .Cases(q).F_C = 1
            .Cases(q).F_Fr = 1
            .Cases(q).F_Su = 1
            .Cases(q).F_EQ = 1 'we assume earthquake has no reduction factor
            .Cases(q).F_LP = 1.2
            .Cases(q).F_LV = 1.2
            .Cases(q).F_ANCH_P = 1
            .Cases(q).F_ANCH_T = 1
            .Cases(q).F_Wall = 1
            .Cases(q).F_gDSTAB = 1.35
            .Cases(q).F_gSTAB = 1
            .Cases(q).F_RES = 1
            .Cases(q).F_WaterDR = 1.2
            .Cases(q).F_WaterRES = 1
            .Cases(q).F_HYDgDST = 1
            .Cases(q).F_HYDgSTAB = 1
            .Cases(q).F_DriveEarth = 1.2

            .Cases(q).UseGlobalMultiplierInParatie = False
            .Cases(q).UseGlobalMultiplierInLEM = False 'global multiplier (gG) is not multiplayed to Fs_DriveEarth
            ' Takes F_DriveEarth as it stands at this point, so it must stay after that
            ' assignment; here it becomes 1.2.
            .Cases(q).FS_EffectActionsLEM = .Cases(q).F_DriveEarth
            'because in case when 1.35 multiplies effect action it is unfavorable

            .Cases(q).F_LPfavor = 1
            .Cases(q).F_LVfavor = 1

            .Cases(q).UseWallFS = True
            .Cases(q).AllowFSgeoUSER = False
            .Cases(q).IsService = True

            ' The skin factor follows F_Su (1), and the nail skin factor follows it in turn, so
            ' both lines must come after F_Su is assigned.
            .Cases(q).F_Qskin = .Cases(q).F_Su
            .Cases(q).F_QskinNails = .Cases(q).F_Qskin

            ' Resizes and fills the set-wide pile resistance table, not a field of Cases(q). The
            ' same two calls repeat for case 0 with the same arguments and rebuild that table.
            .RedimPileResistanceCases(3, 3)
            MyFactors.SetDefaultEC7(.PileResistanceCases)


            ' Combination indexes for pile and helical resistance; both cases in both routines use
            ' 1.
            .Cases(q).RcombPiles = 1
            .Cases(q).RcombHelical = 1

            .Cases(q).F_Slope = 1
            .Cases(q).F_Bearing = 1
            .Cases(q).F_BearingMSE = .Cases(q).F_Bearing
            .Cases(q).F_Sliding = 1

            ' Case 1 is flagged both as slope-only and as used in slope. In the second routine
            ' UseInSlope is False instead.
            .Cases(q).UseOnlyInSlope = True
            .Cases(q).UseInSlope = True



            .Cases(q).F_FrNailM = 1
            .Cases(q).F_CnailM = 1
            .Cases(q).F_SuNailM = 1
            .Cases(q).F_PL = 1
            .Cases(q).F_EksB = 1
            .Cases(q).F_QskinNails = .Cases(q).F_Qskin

            .Cases(q).UseFS_STR_Nails = True ' FALSE -> 1.8
            .Cases(q).FS_STR_NAILS = 1

            ' Custom driving factors are switched on but set to 1, so active and at-rest driving
            ' values stay unfactored in this case.
            .Cases(q).UseCustomFS_DriveActive = True
            .Cases(q).FS_DriveActive = 1

            .Cases(q).UseCustomFS_DriveAtRest = True
            .Cases(q).FS_DriveAtRest = 1

            .Cases(q).LinkCaseToSpecificSlopeCase = False
            .Cases(q).SlopeLinkCase = 0

            ' Only case 1 turns slope requirements on. Case 0 still stores minimum values but
            ' leaves HasFSslopeRequirements False.
            .Cases(q).HasFSslopeRequirements = True

            'SPECIAL VALUES from CHINA Combination 1
            .Cases(q).FS_SlopeMinRequired_0General = 1

            ' All five situation minimums read the same resource index 3, while the general
            ' minimum above is the literal 1.
            .Cases(q).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            ' The soil nail facing factors 1.8 and 1.35 are stored even though
            ' UseFS_STR_SoinNailFacing is False.
            .Cases(q).DivideRatEnd = True
            .Cases(q).FS_STR_SoilNailFacing = 1.8
            .Cases(q).UseFS_STR_SoinNailFacing = False
            .Cases(q).FS_STR_SoilNailFacingPermanent = 1.35
            .Cases(q).DoNotUseNetWaterMethod = False


            ' Runs after the case's own fields and passes True, so any field it writes is applied
            ' on top of the values above.
            Set_MSE_DefaultParameters(.Cases(q), True)


            .Cases(q).LinkCaseToSpecificSlopeCase = False
            .Cases(q).SlopeLinkCase = 0

            .Cases(q).HasFSrecommendations = False
            ' Stores the table from SetCN_minFSrequirements(0) while HasFSrecommendations stays
            ' False; the second routine passes 3.
            .Cases(q).FSrecommend = SetCN_minFSrequirements(0)


            ' Case 0 is the unfactored case. All partial factors are 1 apart from F_gDSTAB 1.35,
            ' and it sets neither the LEM global multiplier flag nor FS_EffectActionsLEM.
            q = 0
            .Cases(q).Name = "不考虑安全系数 (仅针对本算例承载能力极限标准值计算)"
            .Cases(q).Description = "CHN 承载能力极限状态"

            .Cases(q).F_C = 1
            .Cases(q).F_Fr = 1
            .Cases(q).F_Su = 1
            .Cases(q).F_EQ = 1
            .Cases(q).F_LP = 1
            .Cases(q).F_LV = 1
            .Cases(q).F_ANCH_P = 1
            .Cases(q).F_ANCH_T = 1
            .Cases(q).F_Wall = 1
            .Cases(q).F_gDSTAB = 1.35
            .Cases(q).F_gSTAB = 1
            .Cases(q).F_RES = 1
            .Cases(q).F_WaterDR = 1
            .Cases(q).F_WaterRES = 1
            .Cases(q).F_HYDgDST = 1
            .Cases(q).F_HYDgSTAB = 1
            .Cases(q).F_DriveEarth = 1

            .Cases(q).UseGlobalMultiplierInParatie = False

            .Cases(q).F_LPfavor = 1
            .Cases(q).F_LVfavor = 1

            .Cases(q).UseWallFS = True
            .Cases(q).AllowFSgeoUSER = False
            .Cases(q).IsService = True

            .Cases(q).F_Qskin = .Cases(q).F_Su
            .Cases(q).F_QskinNails = .Cases(q).F_Qskin

            .RedimPileResistanceCases(3, 3)
            MyFactors.SetDefaultEC7(.PileResistanceCases)



            .Cases(q).RcombPiles = 1
            .Cases(q).RcombHelical = 1

            .Cases(q).F_Slope = 1
            .Cases(q).F_Bearing = 1
            .Cases(q).F_BearingMSE = .Cases(q).F_Bearing
            .Cases(q).F_Sliding = 1

            ' Neither slope flag is set for case 0, yet it is linked to slope case 1 below.
            .Cases(q).UseOnlyInSlope = False
            .Cases(q).UseInSlope = False

            .Cases(q).F_FrNailM = 1
            .Cases(q).F_CnailM = 1
            .Cases(q).F_SuNailM = 1
            .Cases(q).F_PL = 1
            .Cases(q).F_EksB = 1
            .Cases(q).F_QskinNails = .Cases(q).F_Qskin


            .Cases(q).UseFS_STR_Nails = True ' FALSE -> 1.8
            .Cases(q).FS_STR_NAILS = 1


            .Cases(q).UseCustomFS_DriveActive = True
            .Cases(q).FS_DriveActive = 1


            .Cases(q).UseCustomFS_DriveAtRest = True
            .Cases(q).FS_DriveAtRest = 1

            ' SlopeLinkCase must name a case index that exists; 1 is the case filled first in this
            ' routine.
            .Cases(q).LinkCaseToSpecificSlopeCase = True
            .Cases(q).SlopeLinkCase = 1

            .Cases(q).HasFSslopeRequirements = False

            'SPECIAL VALUES from CHINA combination
            .Cases(q).FS_SlopeMinRequired_0General = 1.8

            ' The general minimum of 1.8 above is stored with requirements off. The five situation
            ' values again come from resource index 3.
            .Cases(q).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)


            .Cases(q).DivideRatEnd = True
            .Cases(q).FS_STR_SoilNailFacing = 1.8
            .Cases(q).UseFS_STR_SoinNailFacing = False
            .Cases(q).FS_STR_SoilNailFacingPermanent = 1.35
            .Cases(q).DoNotUseNetWaterMethod = False

            Set_MSE_DefaultParameters(.Cases(q), True)

            ' Tieback shear settings are written only for case 0 in both routines; the 1.1 factor
            ' is stored while its use flag is False.
            .Cases(q).UseSlopeFactorForTiebackShear = False
            .Cases(q).SlopeFactorForTiebackShear = 1.1
            .Cases(q).IgnoreNormalTiebackAtWall = False

        End With


    End Sub


    ''' <summary>
    ''' Builds the second preset with the same two-case layout. Case 1 takes its live load, driving
    ''' water and driving earth factors from BinaryResources.GetDouble(CodeFifty) instead of 1.2,
    ''' and the general mode is CHLAD.
    ''' </summary>
    Public Sub Set_Default_CHINA_Combs_Level2(ByRef Parameters_ As SoilCodeSet)

        Dim MyFactors As New PileResistanceFactors(1)

        Parameters_.Name = "示例项目二"
        Parameters_.HasGeneralCodeMode = False
        Parameters_.GeneralCodeMode = EDesignCodeMode.CHLAD

        With Parameters_
            .ResetCases(0)
            Dim q As Integer
            q = 1
            .Cases(q).Name = "考虑自重的承载能力极限状态"
            .Cases(q).Description = "-"

            .Cases(q).F_C = 1
            .Cases(q).F_Fr = 1
            .Cases(q).F_Su = 1
            .Cases(q).F_EQ = 1 'we assume earthquake has no reduction factor
            ' Four factors read the same resource index CodeFifty, so they move together if that
            ' resource value changes.
            .Cases(q).F_LP = BinaryResources.GetDouble(CodeFifty)
            .Cases(q).F_LV = BinaryResources.GetDouble(CodeFifty)
            .Cases(q).F_ANCH_P = 1
            .Cases(q).F_ANCH_T = 1
            .Cases(q).F_Wall = 1
            .Cases(q).F_gDSTAB = 1.35
            .Cases(q).F_gSTAB = 1
            .Cases(q).F_RES = 1
            .Cases(q).F_WaterDR = BinaryResources.GetDouble(CodeFifty)
            .Cases(q).F_WaterRES = 1
            .Cases(q).F_HYDgDST = 1
            .Cases(q).F_HYDgSTAB = 1
            .Cases(q).F_DriveEarth = BinaryResources.GetDouble(CodeFifty)

            .Cases(q).UseGlobalMultiplierInParatie = False
            .Cases(q).UseGlobalMultiplierInLEM = False 'global multiplier (gG) is not multiplayed to Fs_DriveEarth
            ' Copies F_DriveEarth just read from the resource, so the LEM effect factor equals the
            ' CodeFifty value.
            .Cases(q).FS_EffectActionsLEM = .Cases(q).F_DriveEarth
            'because in case when 1.35 multiplies effect action it is unfavorable

            .Cases(q).F_LPfavor = 1
            .Cases(q).F_LVfavor = 1

            .Cases(q).UseWallFS = True
            .Cases(q).AllowFSgeoUSER = False
            .Cases(q).IsService = True

            .Cases(q).F_Qskin = .Cases(q).F_Su
            .Cases(q).F_QskinNails = .Cases(q).F_Qskin

            .RedimPileResistanceCases(3, 3)
            MyFactors.SetDefaultEC7(.PileResistanceCases)


            .Cases(q).RcombPiles = 1
            .Cases(q).RcombHelical = 1

            .Cases(q).F_Slope = 1
            .Cases(q).F_Bearing = 1
            .Cases(q).F_BearingMSE = .Cases(q).F_Bearing
            .Cases(q).F_Sliding = 1

            ' Marked slope-only but with UseInSlope False, unlike case 1 of the first routine.
            .Cases(q).UseOnlyInSlope = True
            .Cases(q).UseInSlope = False

            .Cases(q).F_FrNailM = 1
            .Cases(q).F_CnailM = 1
            .Cases(q).F_SuNailM = 1
            .Cases(q).F_PL = 1
            .Cases(q).F_EksB = 1
            .Cases(q).F_QskinNails = .Cases(q).F_Qskin

            .Cases(q).UseFS_STR_Nails = True ' FALSE -> 1.8
            .Cases(q).FS_STR_NAILS = 1

            .Cases(q).UseCustomFS_DriveActive = True
            .Cases(q).FS_DriveActive = 1

            .Cases(q).UseCustomFS_DriveAtRest = True
            .Cases(q).FS_DriveAtRest = 1


            .Cases(q).LinkCaseToSpecificSlopeCase = False
            .Cases(q).SlopeLinkCase = 0

            ' Same slope minimum layout as the first routine: a general minimum of 1 and situation
            ' minimums from index 3.
            .Cases(q).HasFSslopeRequirements = True

            'SPECIAL VALUES from CHINA Combination 2
            .Cases(q).FS_SlopeMinRequired_0General = 1

            .Cases(q).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .Cases(q).DivideRatEnd = True
            .Cases(q).FS_STR_SoilNailFacing = 1.8
            .Cases(q).UseFS_STR_SoinNailFacing = False
            .Cases(q).FS_STR_SoilNailFacingPermanent = 1.35
            .Cases(q).DoNotUseNetWaterMethod = False


            Set_MSE_DefaultParameters(.Cases(q), True)


            .Cases(q).LinkCaseToSpecificSlopeCase = False
            .Cases(q).SlopeLinkCase = 0

            .Cases(q).HasFSrecommendations = False
            ' The recommendation table uses SetCN_minFSrequirements(3) here, against 0 in the
            ' first routine, still with HasFSrecommendations False.
            .Cases(q).FSrecommend = SetCN_minFSrequirements(3)


            q = 0
            .Cases(q).Name = "不考虑自重的正常使用极限状态"
            .Cases(q).Description = "CHN 正常使用极限状态"

            ' Case 0 matches case 0 of the first routine factor for factor, including F_gDSTAB
            ' 1.35. Only its names, description and general slope minimum differ.
            .Cases(q).F_C = 1
            .Cases(q).F_Fr = 1
            .Cases(q).F_Su = 1
            .Cases(q).F_EQ = 1
            .Cases(q).F_LP = 1
            .Cases(q).F_LV = 1
            .Cases(q).F_ANCH_P = 1
            .Cases(q).F_ANCH_T = 1
            .Cases(q).F_Wall = 1
            .Cases(q).F_gDSTAB = 1.35
            .Cases(q).F_gSTAB = 1
            .Cases(q).F_RES = 1
            .Cases(q).F_WaterDR = 1
            .Cases(q).F_WaterRES = 1
            .Cases(q).F_HYDgDST = 1
            .Cases(q).F_HYDgSTAB = 1
            .Cases(q).F_DriveEarth = 1

            .Cases(q).UseGlobalMultiplierInParatie = False

            .Cases(q).F_LPfavor = 1
            .Cases(q).F_LVfavor = 1

            .Cases(q).UseWallFS = True
            .Cases(q).AllowFSgeoUSER = False
            .Cases(q).IsService = True

            .Cases(q).F_Qskin = .Cases(q).F_Su
            .Cases(q).F_QskinNails = .Cases(q).F_Qskin

            .RedimPileResistanceCases(3, 3)
            MyFactors.SetDefaultEC7(.PileResistanceCases)


            .Cases(q).RcombPiles = 1
            .Cases(q).RcombHelical = 1

            .Cases(q).F_Slope = 1
            .Cases(q).F_Bearing = 1
            .Cases(q).F_BearingMSE = .Cases(q).F_Bearing
            .Cases(q).F_Sliding = 1

            .Cases(q).UseOnlyInSlope = False
            .Cases(q).UseInSlope = False

            .Cases(q).F_FrNailM = 1
            .Cases(q).F_CnailM = 1
            .Cases(q).F_SuNailM = 1
            .Cases(q).F_PL = 1
            .Cases(q).F_EksB = 1
            .Cases(q).F_QskinNails = .Cases(q).F_Qskin


            .Cases(q).UseFS_STR_Nails = True
            .Cases(q).FS_STR_NAILS = 1


            .Cases(q).UseCustomFS_DriveActive = True
            .Cases(q).FS_DriveActive = 1


            .Cases(q).UseCustomFS_DriveAtRest = True
            .Cases(q).FS_DriveAtRest = 1

            ' Linked to case 1, as in the first routine, so case 1 must already be filled at the
            ' same index.
            .Cases(q).LinkCaseToSpecificSlopeCase = True
            .Cases(q).SlopeLinkCase = 1

            .Cases(q).HasFSslopeRequirements = False

            'SPECIAL VALUES from CHINA combination
            .Cases(q).FS_SlopeMinRequired_0General = 1.5

            ' The general minimum of 1.5 is stored, lower than the 1.8 of the first routine's case
            ' 0. Situation minimums again come from index 3.
            .Cases(q).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(q).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .Cases(q).DivideRatEnd = True
            .Cases(q).FS_STR_SoilNailFacing = 1.8
            .Cases(q).UseFS_STR_SoinNailFacing = False
            .Cases(q).FS_STR_SoilNailFacingPermanent = 1.35
            .Cases(q).DoNotUseNetWaterMethod = False


            Set_MSE_DefaultParameters(.Cases(q), True)

            ' Same tieback shear values as case 0 of the first routine: factor 1.1 stored, use
            ' flag off, normal tieback at the wall not ignored.
            .Cases(q).UseSlopeFactorForTiebackShear = False
            .Cases(q).SlopeFactorForTiebackShear = 1.1
            .Cases(q).IgnoreNormalTiebackAtWall = False

        End With


    End Sub


End Module
