' Fills a SoilCodeSet with two default factor cases, in slots 1 and 0, for either a standard or an
' accidental code set. Each routine clears the set with ResetCases and sets its name and general
' code mode. It then writes case 1, sizes the pile resistance table and fills it through a
' PileResistanceFactors built for index 1, and finally writes case 0. Set_MSE_DefaultParameters
' runs on a case after that case's own fields are set. Some blocks address slots through Anails,
' which is 0, so the case 0 block written last sets the final value of any field that is assigned
' twice.
Partial Module SoilCodeDefaults

    ''' <summary>
    ''' Writes the standard set. Case 1 keeps the strength factors at 1.0 and puts 1.33 on F_LP,
    ''' F_LV, F_WaterDR, F_HYDgDST and F_DriveEarth. Case 0 moves the factoring onto strengths: 1.25
    ''' on F_C and F_Fr, and 1.4 on F_Su and F_Qskin. Both cases keep 1.4 on the anchor factors and
    ''' on F_gDSTAB.
    ''' </summary>
    Public Sub Set_BS_EC7_Standard(ByRef a As SoilCodeSet)
        Dim Aset As Integer = 0
        Dim index As Integer = 1
        Dim Anails As Integer = 0
        ' This must run before any slot is written; everything below assumes that slots 0 and 1
        ' exist after a reset with Aset = 0.
        a.ResetCases(Aset)
        a.Name = "EC 7"
        a.HasGeneralCodeMode = True
        a.GeneralCodeMode = 1
        index = 1
        a.Cases(1).Name = "ULS (STR and GEO)"
        a.Cases(1).Description = "Ultimate Limit State"
        a.Cases(1).F_C = 1.0#
        a.Cases(1).F_Fr = 1.0#
        a.Cases(1).F_Su = 1.0#
        a.Cases(1).F_EQ = 1.0#

        a.Cases(1).F_LP = 1.33

        a.Cases(1).F_LV = 1.33


        a.Cases(1).F_ANCH_P = 1.4
        a.Cases(1).F_ANCH_T = 1.4

        a.Cases(1).F_Wall = 1.0#
        a.Cases(1).F_gDSTAB = 1.4
        a.Cases(1).F_gSTAB = 1
        a.Cases(1).F_RES = 1.0#

        a.Cases(1).F_WaterDR = 1.33

        a.Cases(1).F_WaterRES = 1.0#

        a.Cases(1).F_HYDgDST = 1.33

        a.Cases(1).F_HYDgSTAB = 1

        a.Cases(1).F_DriveEarth = 1.33

        a.Cases(1).UseGlobalMultiplierInParatie = True

        a.Cases(1).F_LPfavor = 1.0#
        a.Cases(1).F_LVfavor = 1.0#
        a.Cases(1).UseWallFS = True

        a.Cases(1).AllowFSgeoUSER = True
        a.Cases(1).IsService = True

        ' F_Qskin copies F_Su and F_QskinNails copies F_Qskin, so both end at 1.0 here; the copies
        ' only follow F_Su while this order is kept.
        a.Cases(1).F_Qskin = a.Cases(1).F_Su
        a.Cases(1).F_QskinNails = a.Cases(1).F_Qskin
        a.Cases(index).F_CnailM = 1.0#
        a.Cases(index).F_FrNailM = 1.0#
        a.Cases(index).F_SuNailM = 1.0#

        a.Cases(index).F_PL = 1.0#
        a.Cases(index).F_EksB = 1.0#

        ' The table is sized before PileResistanceFactors fills a.PileResistanceCases, so the fill
        ' call has to stay after this one.
        a.RedimPileResistanceCases(3, 1)
        Call New PileResistanceFactors(index).SetDefaultEC7(a.PileResistanceCases)

        '1 for pile resistances according to BS - EN 1997 - 1: 2004 NA 2.4.9
        a.Cases(index).RcombPiles = 1
        a.Cases(index).RcombHelical = 1

        a.Cases(index).F_Slope = 1.0#
        a.Cases(index).F_Bearing = 1.0#
        a.Cases(index).F_BearingMSE = 1.0#
        a.Cases(index).F_Sliding = 1.0#

        a.Cases(index).UseOnlyInSlope = True
        a.Cases(index).UseInSlope = True


        ' From here index holds Anails, which is 0, so this nail, slope and MSE block writes case
        ' 0, not case 1. The case 0 block that follows sets each of these fields again, with the
        ' same values.
        index = Anails
        a.Cases(index).UseFS_STR_Nails = True
        a.Cases(index).FS_STR_NAILS = 1.0#
        a.Cases(index).UseCustomFS_DriveActive = True
        a.Cases(index).FS_DriveActive = 1.0#
        a.Cases(index).UseCustomFS_DriveAtRest = True
        a.Cases(index).FS_DriveAtRest = 1.0#
        a.Cases(index).LinkCaseToSpecificSlopeCase = True
        a.Cases(index).SlopeLinkCase = 1
        a.Cases(index).HasFSslopeRequirements = True
        ' The minimums are stored per situation by the numbered suffix, from 0 to 5; each suffix
        ' is its own field, so the order of assignment, with 5 before 4, has no effect.
        a.Cases(index).FS_SlopeMinRequired_0General = 1.0#
        a.Cases(index).FS_SlopeMinRequired_1Excavate = 1.3
        a.Cases(index).FS_SlopeMinRequired_2Temporary = 1.2
        a.Cases(index).FS_SlopeMinRequired_3Permanent = 1.5
        a.Cases(index).FS_SlopeMinRequired_5ExtremeWater = 1.1
        a.Cases(index).FS_SlopeMinRequired_4ExtremeEQK = 1.0
        a.Cases(index).DivideRatEnd = True
        a.Cases(index).FS_STR_SoilNailFacing = 1.33
        a.Cases(index).UseFS_STR_SoinNailFacing = True
        a.Cases(index).FS_STR_SoilNailFacingPermanent = 1.0#

        ' Because index is 0 here, case 0 receives the MSE defaults now and again at the end of
        ' its own block.
        Call Set_MSE_DefaultParameters(a.Cases(index), True)


        ' Case 0 is written last, so its values replace anything the Anails block put into the
        ' same slot.
        index = 0
        a.Cases(index).Name = "ULS (STR)"
        a.Cases(index).F_C = 1.25
        a.Cases(index).F_Fr = 1.25
        a.Cases(index).F_Su = 1.4
        a.Cases(index).F_EQ = 1.0#
        a.Cases(index).F_LP = 1.0#
        a.Cases(index).F_LV = 1.0#
        a.Cases(index).F_ANCH_P = 1.4
        a.Cases(index).F_ANCH_T = 1.4
        a.Cases(index).F_Wall = 1.0#
        a.Cases(index).F_gDSTAB = 1.4
        a.Cases(index).F_gSTAB = 1
        a.Cases(index).F_RES = 1.0#

        a.Cases(index).F_WaterDR = 1.0#

        a.Cases(index).F_WaterRES = 1.0#
        a.Cases(index).F_HYDgDST = 1.33
        a.Cases(index).F_HYDgSTAB = 1.0#
        a.Cases(index).F_DriveEarth = 1.0#
        a.Cases(index).UseGlobalMultiplierInParatie = True
        a.Cases(index).F_LPfavor = 1.0#
        a.Cases(index).F_LVfavor = 1.0#
        a.Cases(index).UseWallFS = False
        a.Cases(index).AllowFSgeoUSER = True
        a.Cases(index).IsService = True
        a.Cases(index).F_Qskin = 1.4
        a.Cases(index).F_FrNailM = 1.33
        a.Cases(index).F_CnailM = 1.25
        a.Cases(index).F_SuNailM = 1.4

        a.Cases(index).F_PL = 1
        a.Cases(index).F_EksB = 1

        ' This copy runs after F_Qskin is set to 1.4, so F_QskinNails becomes 1.4; placed above
        ' that assignment, it would copy whatever value the slot held before.
        a.Cases(index).F_QskinNails = a.Cases(index).F_Qskin


        ' Case 0 selects combination 2 for both piles and helical piles, where case 1 selects
        ' combination 1.
        a.Cases(index).RcombPiles = 2
        a.Cases(index).RcombHelical = 2

        a.Cases(index).F_Slope = 1.0#
        a.Cases(index).F_Bearing = 1.0#
        a.Cases(index).F_BearingMSE = 1.0#
        a.Cases(index).F_Sliding = 1.0#

        a.Cases(index).UseOnlyInSlope = True
        a.Cases(index).UseInSlope = True


        a.Cases(index).UseFS_STR_Nails = True
        a.Cases(index).FS_STR_NAILS = 1.0#
        a.Cases(index).UseCustomFS_DriveActive = True
        a.Cases(index).FS_DriveActive = 1.0#
        a.Cases(index).UseCustomFS_DriveAtRest = True
        a.Cases(index).FS_DriveAtRest = 1.0#
        a.Cases(index).LinkCaseToSpecificSlopeCase = True
        a.Cases(index).SlopeLinkCase = 1
        a.Cases(index).HasFSslopeRequirements = True
        a.Cases(index).FS_SlopeMinRequired_0General = 1.0#
        a.Cases(index).FS_SlopeMinRequired_1Excavate = 1.3
        a.Cases(index).FS_SlopeMinRequired_2Temporary = 1.2
        a.Cases(index).FS_SlopeMinRequired_3Permanent = 1.5
        a.Cases(index).FS_SlopeMinRequired_5ExtremeWater = 1.1
        a.Cases(index).FS_SlopeMinRequired_4ExtremeEQK = 1.0
        a.Cases(index).DivideRatEnd = True
        a.Cases(index).FS_STR_SoilNailFacing = 1.33
        a.Cases(index).UseFS_STR_SoinNailFacing = True
        a.Cases(index).FS_STR_SoilNailFacingPermanent = 1.0#
        Call Set_MSE_DefaultParameters(a.Cases(index), True)
    End Sub
    ''' <summary>
    ''' Writes the accidental set. Case 1 uses 1.0 for every factor and turns off the global
    ''' multiplier, the wall factor and the user geo factor. Case 0 factors strengths, with 1.15 on
    ''' F_C and F_Fr, 1.35 on F_Su and 1.22 on F_Qskin and F_SuNailM, while its action factors stay
    ''' at 1.0.
    ''' </summary>
    Public Sub Set_BS_EC7_Accidental(ByRef a As SoilCodeSet)
        Dim Aset As Integer = 0
        Dim index As Integer = 1
        Dim Anails As Integer = 0


        a.ResetCases(Aset)
        a.Name = "EC 8"
        a.HasGeneralCodeMode = True
        a.GeneralCodeMode = 1
        index = 1
        a.Cases(1).Name = "Eartquake"
        a.Cases(1).Description = "Eartquake"
        a.Cases(1).F_C = 1.0#
        a.Cases(1).F_Fr = 1.0#
        a.Cases(1).F_Su = 1.0#
        a.Cases(1).F_EQ = 1.0#
        a.Cases(1).F_LP = 1.0#
        a.Cases(1).F_LV = 1.0#
        a.Cases(1).F_ANCH_P = 1.0#
        a.Cases(1).F_ANCH_T = 1.0#
        a.Cases(1).F_Wall = 1.0#
        a.Cases(1).F_gDSTAB = 1.0#
        a.Cases(1).F_gSTAB = 1
        a.Cases(1).F_RES = 1.0#

        a.Cases(1).F_WaterDR = 1.0#

        a.Cases(1).F_WaterRES = 1.0#
        a.Cases(1).F_HYDgDST = 1.0#

        a.Cases(1).F_HYDgSTAB = 1

        a.Cases(1).F_DriveEarth = 1.0#

        a.Cases(1).UseGlobalMultiplierInParatie = False

        a.Cases(1).F_LPfavor = 1.0#
        a.Cases(1).F_LVfavor = 1.0#
        a.Cases(1).UseWallFS = False

        a.Cases(1).AllowFSgeoUSER = False
        a.Cases(1).IsService = True


        ' With F_Su at 1.0, both skin factors become 1.0.
        a.Cases(1).F_Qskin = a.Cases(1).F_Su
        a.Cases(1).F_QskinNails = a.Cases(1).F_Qskin
        a.Cases(index).F_CnailM = 1.0#
        a.Cases(index).F_FrNailM = 1.0#
        a.Cases(index).F_SuNailM = 1.0#

        a.Cases(index).F_PL = 1.0#
        a.Cases(index).F_EksB = 1.0#

        a.RedimPileResistanceCases(3, 1)
        ' Here the table is filled through SetDefaultUnityValues rather than SetDefaultEC7, in
        ' line with the 1.0 factors of this case.
        Call New PileResistanceFactors(index).SetDefaultUnityValues(a.PileResistanceCases)

        a.Cases(index).RcombPiles = 1
        a.Cases(index).RcombHelical = 1

        a.Cases(index).F_Slope = 1.0#
        a.Cases(index).F_Bearing = 1.0#
        ' Through Anails this reads and writes case 0, before case 0's own F_Bearing is assigned
        ' below; the case 0 block later sets F_BearingMSE to 1.0, and that value remains.
        a.Cases(Anails).F_BearingMSE = a.Cases(Anails).F_Bearing
        a.Cases(index).F_Sliding = 1.0#

        a.Cases(index).UseOnlyInSlope = True
        a.Cases(index).UseInSlope = True

        ' These nail and slope fields go to case 0, not case 1. The later case 0 block overwrites
        ' them, so the facing factors of 1.5 and 1.25 set here end as 1.22 and 1.22.
        a.Cases(Anails).UseFS_STR_Nails = True
        a.Cases(Anails).FS_STR_NAILS = 1.0#
        a.Cases(Anails).UseCustomFS_DriveActive = True
        a.Cases(Anails).FS_DriveActive = 1.0#
        a.Cases(Anails).UseCustomFS_DriveAtRest = True
        a.Cases(Anails).FS_DriveAtRest = 1.0#
        a.Cases(Anails).LinkCaseToSpecificSlopeCase = True
        a.Cases(Anails).SlopeLinkCase = 1
        a.Cases(Anails).HasFSslopeRequirements = True
        a.Cases(Anails).FS_SlopeMinRequired_0General = 1.0#
        a.Cases(Anails).FS_SlopeMinRequired_1Excavate = 1.3
        a.Cases(Anails).FS_SlopeMinRequired_2Temporary = 1.2
        a.Cases(Anails).FS_SlopeMinRequired_3Permanent = 1.5
        a.Cases(Anails).FS_SlopeMinRequired_5ExtremeWater = 1.1
        a.Cases(Anails).FS_SlopeMinRequired_4ExtremeEQK = 1.0
        a.Cases(Anails).DivideRatEnd = True
        a.Cases(Anails).FS_STR_SoilNailFacing = 1.5
        a.Cases(Anails).UseFS_STR_SoinNailFacing = True
        a.Cases(Anails).FS_STR_SoilNailFacingPermanent = 1.25
        ' This uses index, which is still 1, so the MSE defaults go to case 1 even though the
        ' fields just above went to case 0.
        Call Set_MSE_DefaultParameters(a.Cases(index), True)

        ' Because this block runs after the Anails block, case 0 ends with these values wherever
        ' the two blocks set the same field.
        index = 0
        a.Cases(index).Name = "Serviceability"
        a.Cases(index).F_C = 1.15
        a.Cases(index).F_Fr = 1.15
        a.Cases(index).F_Su = 1.35
        a.Cases(index).F_EQ = 1.0#
        a.Cases(index).F_LP = 1.0#
        a.Cases(index).F_LV = 1.0#
        a.Cases(index).F_ANCH_P = 1.0#
        a.Cases(index).F_ANCH_T = 1.0#
        a.Cases(index).F_Wall = 1.0#
        a.Cases(index).F_gDSTAB = 1.0#
        a.Cases(index).F_gSTAB = 1
        a.Cases(index).F_RES = 1.0#

        a.Cases(index).F_WaterDR = 1.0#

        a.Cases(index).F_WaterRES = 1.0#
        a.Cases(index).F_HYDgDST = 1.0#
        a.Cases(index).F_HYDgSTAB = 1.0#
        a.Cases(index).F_DriveEarth = 1.0#
        a.Cases(index).UseGlobalMultiplierInParatie = True
        a.Cases(index).F_LPfavor = 1.0#
        a.Cases(index).F_LVfavor = 1.0#
        a.Cases(index).UseWallFS = False
        a.Cases(index).AllowFSgeoUSER = True
        a.Cases(index).IsService = True
        a.Cases(index).F_Qskin = 1.22
        a.Cases(index).F_FrNailM = 1.15
        a.Cases(index).F_CnailM = 1.15
        a.Cases(index).F_SuNailM = 1.22

        a.Cases(index).F_PL = 1
        a.Cases(index).F_EksB = 1

        ' This copy runs after F_Qskin is set to 1.22, so F_QskinNails becomes 1.22 as well.
        a.Cases(index).F_QskinNails = a.Cases(index).F_Qskin


        ' As in the standard set, case 0 uses combination 2 while case 1 uses combination 1.
        a.Cases(index).RcombPiles = 2
        a.Cases(index).RcombHelical = 2

        a.Cases(index).F_Slope = 1.0#
        a.Cases(index).F_Bearing = 1.0#
        a.Cases(index).F_BearingMSE = 1.0#
        a.Cases(index).F_Sliding = 1.0#

        a.Cases(index).UseOnlyInSlope = True
        a.Cases(index).UseInSlope = True


        a.Cases(index).UseFS_STR_Nails = True
        a.Cases(index).FS_STR_NAILS = 1.0#
        a.Cases(index).UseCustomFS_DriveActive = True
        a.Cases(index).FS_DriveActive = 1.0#
        a.Cases(index).UseCustomFS_DriveAtRest = True
        a.Cases(index).FS_DriveAtRest = 1.0#
        a.Cases(index).LinkCaseToSpecificSlopeCase = True
        a.Cases(index).SlopeLinkCase = 1
        a.Cases(index).HasFSslopeRequirements = True
        a.Cases(index).FS_SlopeMinRequired_0General = 1.0#
        a.Cases(index).FS_SlopeMinRequired_1Excavate = 1.3
        a.Cases(index).FS_SlopeMinRequired_2Temporary = 1.2
        a.Cases(index).FS_SlopeMinRequired_3Permanent = 1.5
        a.Cases(index).FS_SlopeMinRequired_5ExtremeWater = 1.1
        a.Cases(index).FS_SlopeMinRequired_4ExtremeEQK = 1.0
        a.Cases(index).DivideRatEnd = True
        a.Cases(index).FS_STR_SoilNailFacing = 1.22
        a.Cases(index).UseFS_STR_SoinNailFacing = True
        a.Cases(index).FS_STR_SoilNailFacingPermanent = 1.22
        ' Case 0 gets its MSE defaults only here, because the earlier call in this routine went to
        ' case 1.
        Call Set_MSE_DefaultParameters(a.Cases(index), True)
    End Sub
End Module
