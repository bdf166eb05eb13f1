Partial Module SoilCodeDefaults

    ''' <summary>
    ''' Builds the HK 2020 PFM code set from values read by index out of BinaryResources: it resets
    ''' the cases, sets the set-wide mode flags, seeds the pile resistance table, then fills two
    ''' cases field by field at case indices that are also read from the resources. Every factor
    ''' therefore depends on the resource table, and the literal arguments are lookup indices, not
    ''' factor values.
    ''' </summary>
    Public Sub Set_Default_HK2020_PFM_Combs(ByRef a As SoilCodeSet)

        ' pR is created before the cases are reset; its only use is seeding PileResistanceCases
        ' after the resize below.
        Dim pR As New PileResistanceFactors(BinaryResources.GetInt(1))

        ' Every later a.Cases(NR) is indexed directly, so both NR values read further down must
        ' fall inside the case range that this call sets up.
        a.ResetCases(BinaryResources.GetInt(0))
        a.Name = ""
        a.HasGeneralCodeMode = CBool(BinaryResources.GetInt(0))
        a.GeneralCodeMode = BinaryResources.GetInt(1)

        ' The resize comes first so that SetDefaultEC7 on the next line writes into an array of
        ' the new shape rather than the old one.
        a.RedimPileResistanceCases(BinaryResources.GetInt(3), BinaryResources.GetInt(3))
        pR.SetDefaultEC7(a.PileResistanceCases)

        ' NR picks the first case to fill; it is reused for the second case further down.
        Dim NR As Integer = BinaryResources.GetInt(1)

        ' Both cases get this same Name, so only Description tells them apart wherever the cases
        ' are listed.
        a.Cases(NR).Name = "HK 2020 (SLS-PFM)"
        a.Cases(NR).Description = "Piles, Helical and Nails-Foundation = Partial Factor -Manual Method"

        'Set all factors
        a.Cases(NR).F_C = BinaryResources.GetDouble(9)
        a.Cases(NR).F_Fr = BinaryResources.GetDouble(9)
        a.Cases(NR).F_Su = BinaryResources.GetDouble(9)
        a.Cases(NR).F_EQ = BinaryResources.GetDouble(9)
        a.Cases(NR).F_LP = BinaryResources.GetDouble(9)
        a.Cases(NR).F_LPfavor = BinaryResources.GetDouble(9)
        a.Cases(NR).F_LV = BinaryResources.GetDouble(9)
        a.Cases(NR).F_ANCH_P = BinaryResources.GetDouble(9)
        a.Cases(NR).F_ANCH_T = BinaryResources.GetDouble(9)
        'User
        a.Cases(NR).F_Wall = BinaryResources.GetDouble(9)
        a.Cases(NR).F_gDSTAB = BinaryResources.GetDouble(9)
        a.Cases(NR).F_gSTAB = BinaryResources.GetDouble(9)
        a.Cases(NR).F_RES = BinaryResources.GetDouble(9)
        a.Cases(NR).F_WaterDR = BinaryResources.GetDouble(9)
        a.Cases(NR).F_WaterRES = BinaryResources.GetDouble(9)
        a.Cases(NR).F_HYDgDST = BinaryResources.GetDouble(9)
        a.Cases(NR).F_HYDgSTAB = BinaryResources.GetDouble(9)

        a.Cases(NR).F_DriveEarth = BinaryResources.GetDouble(9)

        'BS-Exract
        a.Cases(NR).UseGlobalMultiplierInParatie = CBool(BinaryResources.GetInt(0))

        'EC7
        a.Cases(NR).UseWallFS = CBool(BinaryResources.GetInt(0))
        a.Cases(NR).AllowFSgeoUSER = CBool(BinaryResources.GetInt(0))
        a.Cases(NR).IsService = CBool(BinaryResources.GetInt(1))

        'Factors for Piles - Check bearring
        a.Cases(NR).F_Qskin = a.Cases(NR).F_Su
        ' F_Qskin (the line above) and F_QskinNails are chained copies of F_Su, so they must stay
        ' after the F_Su assignment; for example, an F_Su of 1.4 gives F_Qskin = F_QskinNails =
        ' 1.4. Changing F_Su later in this method would not update either copy.
        a.Cases(NR).F_QskinNails = a.Cases(NR).F_Qskin
        'Grout values
        a.Cases(NR).F_CnailM = BinaryResources.GetDouble(9)
        a.Cases(NR).F_FrNailM = BinaryResources.GetDouble(9)
        a.Cases(NR).F_SuNailM = BinaryResources.GetDouble(9)


        a.Cases(NR).F_PL = BinaryResources.GetDouble(9)

        a.Cases(NR).F_EksB = BinaryResources.GetDouble(9)

        'Pile
        a.Cases(NR).RcombPiles = BinaryResources.GetInt(1)
        a.Cases(NR).RcombHelical = BinaryResources.GetInt(1)


        'Slpoe or bearing
        a.Cases(NR).F_Slope = BinaryResources.GetDouble(9)
        a.Cases(NR).F_Bearing = BinaryResources.GetDouble(9)
        a.Cases(NR).F_Sliding = BinaryResources.GetDouble(9)

        a.Cases(NR).UseOnlyInSlope = CBool(BinaryResources.GetInt(1))
        a.Cases(NR).UseInSlope = CBool(BinaryResources.GetInt(0))

        a.Cases(NR).UseFS_STR_Nails = CBool(BinaryResources.GetInt(1))
        a.Cases(NR).FS_STR_NAILS = BinaryResources.GetDouble(9)

        a.Cases(NR).UseCustomFS_DriveActive = CBool(BinaryResources.GetInt(1))
        a.Cases(NR).FS_DriveActive = BinaryResources.GetDouble(9)
        a.Cases(NR).UseCustomFS_DriveAtRest = CBool(BinaryResources.GetInt(1))
        a.Cases(NR).FS_DriveAtRest = BinaryResources.GetDouble(9)

        a.Cases(NR).LinkCaseToSpecificSlopeCase = CBool(BinaryResources.GetInt(1))
        a.Cases(NR).SlopeLinkCase = BinaryResources.GetInt(1)
        ' F_BearingMSE is copied from F_Bearing rather than read from the resources, so it has to
        ' stay after the F_Bearing assignment.
        a.Cases(NR).F_BearingMSE = a.Cases(NR).F_Bearing


        'New Fs requiremnts for slopes
        a.Cases(NR).HasFSslopeRequirements = CBool(BinaryResources.GetInt(0))

        ' The six minimum slope factors are stored whether or not HasFSslopeRequirements is set;
        ' the general one is read at a different index from the other five.
        a.Cases(NR).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        a.Cases(NR).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        a.Cases(NR).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        a.Cases(NR).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        a.Cases(NR).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

        a.Cases(NR).DivideRatEnd = CBool(BinaryResources.GetInt(1))

        a.Cases(NR).FS_STR_SoilNailFacing = BinaryResources.GetDouble(9)
        a.Cases(NR).UseFS_STR_SoinNailFacing = CBool(BinaryResources.GetInt(1))
        a.Cases(NR).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(9)

        ' The flag passed to Set_MSE_DefaultParameters also comes from the resources; the call
        ' runs after the slope, nail and facing factors of this case are in place.
        Set_MSE_DefaultParameters(a.Cases(NR), CBool(BinaryResources.GetInt(1)))

        ' The two cases read this flag from different resource indices, so one may carry the
        ' extended definitions while the other does not.
        a.Cases(NR).HasExtendedBS_6349_definitions = CBool(BinaryResources.GetInt(1))

        ' Only ValMax is written for each of these ranges; ValMin keeps whatever the case already
        ' held after ResetCases.
        a.Cases(NR).FS_WV.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_WT.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_FA_T.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_FA_C.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_FA_L.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_FA_B.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_BT_D.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_MR.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_MR_E.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_TH.ValMax = BinaryResources.GetDouble(9)

        ' NR is reassigned for the second case; if the resources give the same index as before,
        ' this block overwrites the first case.
        NR = BinaryResources.GetInt(0)

        a.Cases(NR).Name = "HK 2020 (SLS-PFM)"
        ' Same Name as the first case; this Description marks the one meant for ULS/ALS or EQK SLS
        ' use.
        a.Cases(NR).Description = "Guidance paper - Piles, Helical and Nails-Foundation = Partial Factor -Manual Method (PFM) for ULS/ALS or EQK SLS"

        'Set all factors
        a.Cases(NR).F_C = BinaryResources.GetDouble(9)
        ' CodeFifty and BearingFactorCode are module constants used here as resource indices, in
        ' the same way as the literal indices on the other lines.
        a.Cases(NR).F_Fr = BinaryResources.GetDouble(CodeFifty)
        a.Cases(NR).F_Su = BinaryResources.GetDouble(BearingFactorCode)
        a.Cases(NR).F_EQ = BinaryResources.GetDouble(9)
        a.Cases(NR).F_LP = BinaryResources.GetDouble(9)
        a.Cases(NR).F_LPfavor = BinaryResources.GetDouble(9)
        a.Cases(NR).F_LV = BinaryResources.GetDouble(4)
        a.Cases(NR).F_ANCH_P = BinaryResources.GetDouble(9)
        a.Cases(NR).F_ANCH_T = BinaryResources.GetDouble(9)
        'User
        a.Cases(NR).F_Wall = BinaryResources.GetDouble(9)
        a.Cases(NR).F_gDSTAB = BinaryResources.GetDouble(9)
        a.Cases(NR).F_gSTAB = BinaryResources.GetDouble(9)
        a.Cases(NR).F_RES = BinaryResources.GetDouble(9)
        a.Cases(NR).F_WaterDR = BinaryResources.GetDouble(9)
        a.Cases(NR).F_WaterRES = BinaryResources.GetDouble(9)
        a.Cases(NR).F_HYDgDST = BinaryResources.GetDouble(83)
        a.Cases(NR).F_HYDgSTAB = BinaryResources.GetDouble(9)

        a.Cases(NR).F_DriveEarth = BinaryResources.GetDouble(9)

        'BS-Exract
        a.Cases(NR).UseGlobalMultiplierInParatie = CBool(BinaryResources.GetInt(0))
        'EC7
        a.Cases(NR).UseWallFS = CBool(BinaryResources.GetInt(1))
        a.Cases(NR).F_Wall = BinaryResources.GetDouble(9)

        a.Cases(NR).AllowFSgeoUSER = CBool(BinaryResources.GetInt(0))

        a.Cases(NR).DivideRatEnd = CBool(BinaryResources.GetInt(1))

        a.Cases(NR).IsService = CBool(BinaryResources.GetInt(1))

        'Factors for Piles - Check bearring
        a.Cases(NR).F_Qskin = a.Cases(NR).F_Su
        ' The same copy chain as in the first case: F_Qskin and then F_QskinNails follow F_Su, so
        ' they must come after it.
        a.Cases(NR).F_QskinNails = a.Cases(NR).F_Qskin
        'Grout values
        a.Cases(NR).F_CnailM = BinaryResources.GetDouble(9)
        a.Cases(NR).F_FrNailM = BinaryResources.GetDouble(9)
        a.Cases(NR).F_SuNailM = BinaryResources.GetDouble(9)

        a.Cases(NR).F_PL = BinaryResources.GetDouble(9)
        a.Cases(NR).F_EksB = BinaryResources.GetDouble(9)

        'Custom Gravity Wall Factors
        a.Cases(NR).UseCustomGravityWallFactors = CBool(BinaryResources.GetInt(0))
        ' The custom gravity wall factors are set only in this second case; the first case keeps
        ' whatever ResetCases left in these fields.
        a.Cases(NR).F_gWall_Sliding = BinaryResources.GetDouble(9)
        a.Cases(NR).F_gBackFill_Sliding = BinaryResources.GetDouble(9)
        a.Cases(NR).F_gWall_Bearing = BinaryResources.GetDouble(9)
        a.Cases(NR).F_gBackFill_Bearing = BinaryResources.GetDouble(9)

        'Pile
        a.Cases(NR).RcombPiles = BinaryResources.GetInt(1)
        a.Cases(NR).RcombHelical = BinaryResources.GetInt(1)


        'Slpoe or bearing
        a.Cases(NR).F_Slope = BinaryResources.GetDouble(9)
        a.Cases(NR).F_Bearing = BinaryResources.GetDouble(9)
        a.Cases(NR).F_Sliding = BinaryResources.GetDouble(9)

        a.Cases(NR).UseOnlyInSlope = CBool(BinaryResources.GetInt(1))
        a.Cases(NR).UseInSlope = CBool(BinaryResources.GetInt(0))

        a.Cases(NR).UseFS_STR_Nails = CBool(BinaryResources.GetInt(1))
        a.Cases(NR).FS_STR_NAILS = BinaryResources.GetDouble(9)

        a.Cases(NR).UseCustomFS_DriveActive = CBool(BinaryResources.GetInt(1))
        a.Cases(NR).FS_DriveActive = BinaryResources.GetDouble(9)
        a.Cases(NR).UseCustomFS_DriveAtRest = CBool(BinaryResources.GetInt(1))
        a.Cases(NR).FS_DriveAtRest = BinaryResources.GetDouble(9)

        a.Cases(NR).LinkCaseToSpecificSlopeCase = CBool(BinaryResources.GetInt(1))
        a.Cases(NR).SlopeLinkCase = BinaryResources.GetInt(1)
        ' As in the first case, F_BearingMSE copies F_Bearing, so it must stay after the F_Bearing
        ' assignment.
        a.Cases(NR).F_BearingMSE = a.Cases(NR).F_Bearing


        'New Fs requiremnts for slopes
        a.Cases(NR).HasFSslopeRequirements = CBool(BinaryResources.GetInt(0))

        a.Cases(NR).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        a.Cases(NR).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        a.Cases(NR).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        a.Cases(NR).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        a.Cases(NR).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

        a.Cases(NR).DivideRatEnd = CBool(BinaryResources.GetInt(1))

        a.Cases(NR).FS_STR_SoilNailFacing = BinaryResources.GetDouble(9)
        a.Cases(NR).UseFS_STR_SoinNailFacing = CBool(BinaryResources.GetInt(1))
        a.Cases(NR).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(9)

        ' It runs after this case's slope, nail and facing factors are set, with its flag again
        ' read from the resources.
        Set_MSE_DefaultParameters(a.Cases(NR), CBool(BinaryResources.GetInt(1)))

        a.Cases(NR).HasExtendedBS_6349_definitions = CBool(BinaryResources.GetInt(0))

        ' As in the first case, only the upper bound of each range is set here.
        a.Cases(NR).FS_WV.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_WT.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_FA_T.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_FA_C.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_FA_L.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_FA_B.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_BT_D.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_MR.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_MR_E.ValMax = BinaryResources.GetDouble(9)
        a.Cases(NR).FS_TH.ValMax = BinaryResources.GetDouble(9)

    End Sub

End Module
