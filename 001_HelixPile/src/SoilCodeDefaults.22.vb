Partial Module SoilCodeDefaults

    Public Sub Set_Default_HK2020_PFM_Combs(ByRef a As SoilCodeSet)

        Dim pR As New PileResistanceFactors(BinaryResources.GetInt(1))

        a.ResetCases(BinaryResources.GetInt(0))
        a.Name = ""
        a.HasGeneralCodeMode = CBool(BinaryResources.GetInt(0))
        a.GeneralCodeMode = BinaryResources.GetInt(1)

        a.RedimPileResistanceCases(BinaryResources.GetInt(3), BinaryResources.GetInt(3))
        pR.SetDefaultEC7(a.PileResistanceCases)

        Dim NR As Integer = BinaryResources.GetInt(1)

        a.S(NR).Name = "HK 2020 (SLS-PFM)"
        a.S(NR).Description = "Piles, Helical and Nails-Foundation = Partial Factor -Manual Method"

        'Set all factors
        a.S(NR).F_C = BinaryResources.GetDouble(9)
        a.S(NR).F_Fr = BinaryResources.GetDouble(9)
        a.S(NR).F_Su = BinaryResources.GetDouble(9)
        a.S(NR).F_EQ = BinaryResources.GetDouble(9)
        a.S(NR).F_LP = BinaryResources.GetDouble(9)
        a.S(NR).F_LPfavor = BinaryResources.GetDouble(9)
        a.S(NR).F_LV = BinaryResources.GetDouble(9)
        a.S(NR).F_ANCH_P = BinaryResources.GetDouble(9)
        a.S(NR).F_ANCH_T = BinaryResources.GetDouble(9)
        'User
        a.S(NR).F_Wall = BinaryResources.GetDouble(9)
        a.S(NR).F_gDSTAB = BinaryResources.GetDouble(9)
        a.S(NR).F_gSTAB = BinaryResources.GetDouble(9)
        a.S(NR).F_RES = BinaryResources.GetDouble(9)
        a.S(NR).F_WaterDR = BinaryResources.GetDouble(9)
        a.S(NR).F_WaterRES = BinaryResources.GetDouble(9)
        a.S(NR).F_HYDgDST = BinaryResources.GetDouble(9)
        a.S(NR).F_HYDgSTAB = BinaryResources.GetDouble(9)

        a.S(NR).F_DriveEarth = BinaryResources.GetDouble(9)

        'BS-Exract
        a.S(NR).UseGlobalMultiplierInParatie = CBool(BinaryResources.GetInt(0))

        'EC7
        a.S(NR).UseWallFS = CBool(BinaryResources.GetInt(0))
        a.S(NR).AllowFSgeoUSER = CBool(BinaryResources.GetInt(0))
        a.S(NR).IsService = CBool(BinaryResources.GetInt(1))

        'Factors for Piles - Check bearring
        a.S(NR).F_Qskin = a.S(NR).F_Su
        a.S(NR).F_QskinNails = a.S(NR).F_Qskin
        'Grout values
        a.S(NR).F_CnailM = BinaryResources.GetDouble(9)
        a.S(NR).F_FrNailM = BinaryResources.GetDouble(9)
        a.S(NR).F_SuNailM = BinaryResources.GetDouble(9)


        a.S(NR).F_PL = BinaryResources.GetDouble(9)

        a.S(NR).F_EksB = BinaryResources.GetDouble(9)

        'Pile
        a.S(NR).RcombPiles = BinaryResources.GetInt(1)
        a.S(NR).RcombHelical = BinaryResources.GetInt(1)


        'Slpoe or bearing
        a.S(NR).F_Slope = BinaryResources.GetDouble(9)
        a.S(NR).F_Bearing = BinaryResources.GetDouble(9)
        a.S(NR).F_Sliding = BinaryResources.GetDouble(9)

        a.S(NR).UseOnlyInSlope = CBool(BinaryResources.GetInt(1))
        a.S(NR).UseInSlope = CBool(BinaryResources.GetInt(0))

        a.S(NR).UseFS_STR_Nails = CBool(BinaryResources.GetInt(1))
        a.S(NR).FS_STR_NAILS = BinaryResources.GetDouble(9)

        a.S(NR).UseCustomFS_DriveActive = CBool(BinaryResources.GetInt(1))
        a.S(NR).FS_DriveActive = BinaryResources.GetDouble(9)
        a.S(NR).UseCustomFS_DriveAtRest = CBool(BinaryResources.GetInt(1))
        a.S(NR).FS_DriveAtRest = BinaryResources.GetDouble(9)

        a.S(NR).LinkCaseToSpecificSlopeCase = CBool(BinaryResources.GetInt(1))
        a.S(NR).SlopeLinkCase = BinaryResources.GetInt(1)
        a.S(NR).F_BearingMSE = a.S(NR).F_Bearing


        'New Fs requiremnts for slopes
        a.S(NR).HasFSslopeRequirements = CBool(BinaryResources.GetInt(0))

        a.S(NR).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        a.S(NR).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        a.S(NR).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        a.S(NR).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        a.S(NR).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        a.S(NR).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

        a.S(NR).DivideRatEnd = CBool(BinaryResources.GetInt(1))

        a.S(NR).FS_STR_SoilNailFacing = BinaryResources.GetDouble(9)
        a.S(NR).UseFS_STR_SoinNailFacing = CBool(BinaryResources.GetInt(1))
        a.S(NR).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(9)

        Set_MSE_DefaultParameters(a.S(NR), CBool(BinaryResources.GetInt(1)))

        a.S(NR).HasExtendedBS_6349_definitions = CBool(BinaryResources.GetInt(1))

        a.S(NR).FS_WV.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_WT.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_FA_T.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_FA_C.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_FA_L.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_FA_B.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_BT_D.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_MR.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_MR_E.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_TH.ValMax = BinaryResources.GetDouble(9)

        NR = BinaryResources.GetInt(0)

        a.S(NR).Name = "HK 2020 (SLS-PFM)"
        a.S(NR).Description = "Guidance paper - Piles, Helical and Nails-Foundation = Partial Factor -Manual Method (PFM) for ULS/ALS or EQK SLS"

        'Set all factors
        a.S(NR).F_C = BinaryResources.GetDouble(9)
        a.S(NR).F_Fr = BinaryResources.GetDouble(CodeFifty)
        a.S(NR).F_Su = BinaryResources.GetDouble(BearingFactorCode)
        a.S(NR).F_EQ = BinaryResources.GetDouble(9)
        a.S(NR).F_LP = BinaryResources.GetDouble(9)
        a.S(NR).F_LPfavor = BinaryResources.GetDouble(9)
        a.S(NR).F_LV = BinaryResources.GetDouble(4)
        a.S(NR).F_ANCH_P = BinaryResources.GetDouble(9)
        a.S(NR).F_ANCH_T = BinaryResources.GetDouble(9)
        'User
        a.S(NR).F_Wall = BinaryResources.GetDouble(9)
        a.S(NR).F_gDSTAB = BinaryResources.GetDouble(9)
        a.S(NR).F_gSTAB = BinaryResources.GetDouble(9)
        a.S(NR).F_RES = BinaryResources.GetDouble(9)
        a.S(NR).F_WaterDR = BinaryResources.GetDouble(9)
        a.S(NR).F_WaterRES = BinaryResources.GetDouble(9)
        a.S(NR).F_HYDgDST = BinaryResources.GetDouble(83)
        a.S(NR).F_HYDgSTAB = BinaryResources.GetDouble(9)

        a.S(NR).F_DriveEarth = BinaryResources.GetDouble(9)

        'BS-Exract
        a.S(NR).UseGlobalMultiplierInParatie = CBool(BinaryResources.GetInt(0))
        'EC7
        a.S(NR).UseWallFS = CBool(BinaryResources.GetInt(1))
        a.S(NR).F_Wall = BinaryResources.GetDouble(9)

        a.S(NR).AllowFSgeoUSER = CBool(BinaryResources.GetInt(0))

        a.S(NR).DivideRatEnd = CBool(BinaryResources.GetInt(1))

        a.S(NR).IsService = CBool(BinaryResources.GetInt(1))

        'Factors for Piles - Check bearring
        a.S(NR).F_Qskin = a.S(NR).F_Su
        a.S(NR).F_QskinNails = a.S(NR).F_Qskin
        'Grout values
        a.S(NR).F_CnailM = BinaryResources.GetDouble(9)
        a.S(NR).F_FrNailM = BinaryResources.GetDouble(9)
        a.S(NR).F_SuNailM = BinaryResources.GetDouble(9)

        a.S(NR).F_PL = BinaryResources.GetDouble(9)
        a.S(NR).F_EksB = BinaryResources.GetDouble(9)

        'Custom Gravity Wall Factors
        a.S(NR).UseCustomGravityWallFactors = CBool(BinaryResources.GetInt(0))
        a.S(NR).F_gWall_Sliding = BinaryResources.GetDouble(9)
        a.S(NR).F_gBackFill_Sliding = BinaryResources.GetDouble(9)
        a.S(NR).F_gWall_Bearing = BinaryResources.GetDouble(9)
        a.S(NR).F_gBackFill_Bearing = BinaryResources.GetDouble(9)

        'Pile
        a.S(NR).RcombPiles = BinaryResources.GetInt(1)
        a.S(NR).RcombHelical = BinaryResources.GetInt(1)


        'Slpoe or bearing
        a.S(NR).F_Slope = BinaryResources.GetDouble(9)
        a.S(NR).F_Bearing = BinaryResources.GetDouble(9)
        a.S(NR).F_Sliding = BinaryResources.GetDouble(9)

        a.S(NR).UseOnlyInSlope = CBool(BinaryResources.GetInt(1))
        a.S(NR).UseInSlope = CBool(BinaryResources.GetInt(0))

        a.S(NR).UseFS_STR_Nails = CBool(BinaryResources.GetInt(1))
        a.S(NR).FS_STR_NAILS = BinaryResources.GetDouble(9)

        a.S(NR).UseCustomFS_DriveActive = CBool(BinaryResources.GetInt(1))
        a.S(NR).FS_DriveActive = BinaryResources.GetDouble(9)
        a.S(NR).UseCustomFS_DriveAtRest = CBool(BinaryResources.GetInt(1))
        a.S(NR).FS_DriveAtRest = BinaryResources.GetDouble(9)

        a.S(NR).LinkCaseToSpecificSlopeCase = CBool(BinaryResources.GetInt(1))
        a.S(NR).SlopeLinkCase = BinaryResources.GetInt(1)
        a.S(NR).F_BearingMSE = a.S(NR).F_Bearing


        'New Fs requiremnts for slopes
        a.S(NR).HasFSslopeRequirements = CBool(BinaryResources.GetInt(0))

        a.S(NR).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        a.S(NR).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        a.S(NR).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        a.S(NR).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        a.S(NR).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        a.S(NR).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

        a.S(NR).DivideRatEnd = CBool(BinaryResources.GetInt(1))

        a.S(NR).FS_STR_SoilNailFacing = BinaryResources.GetDouble(9)
        a.S(NR).UseFS_STR_SoinNailFacing = CBool(BinaryResources.GetInt(1))
        a.S(NR).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(9)

        Set_MSE_DefaultParameters(a.S(NR), CBool(BinaryResources.GetInt(1)))

        a.S(NR).HasExtendedBS_6349_definitions = CBool(BinaryResources.GetInt(0))

        a.S(NR).FS_WV.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_WT.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_FA_T.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_FA_C.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_FA_L.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_FA_B.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_BT_D.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_MR.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_MR_E.ValMax = BinaryResources.GetDouble(9)
        a.S(NR).FS_TH.ValMax = BinaryResources.GetDouble(9)

    End Sub

End Module
