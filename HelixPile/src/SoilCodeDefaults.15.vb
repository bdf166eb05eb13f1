' Builds a complete default code set in the SoilCodeSet passed in. It first clears and resizes the
' case list, names the set and prepares the pile-resistance cases. It then fills seven design
' cases one after another, each a long run of factor and flag assignments read from
' BinaryResources by numeric key and labelled with TextDecoder text. The index ii is taken from a
' lookup, or advanced by one, before each block. The first block calls SetAASHTOcaseFactors before
' its assignments, while the other six end with SetCanadianCaseFactors, so the helper wins in
' those six. A final loop writes the accidental-factor settings over a range of cases.
Option Compare Text

Partial Module SoilCodeDefaults

    ''' <summary>
    ''' The method works only through the members of codeSet inside the With block and never assigns
    ''' the parameter itself. The caller's object is therefore changed in place, and ByRef makes no
    ''' difference to the result. settingsName is optional and only matters when it is non-empty.
    ''' </summary>
    Public Sub Set_Canadian_2018_WitCranes(ByRef codeSet As SoilCodeSet, Optional ByVal settingsName As String = "")

        With codeSet
            ' Every later line writes into .Cases by index, so this reset must run first. Each
            ' index chosen below must fall inside what ResetCases prepares, or the indexed writes
            ' fail. The same CodeSeventeen constant is also used later as a GetDouble key, for the
            ' F_LV factor of the last three cases.
            Call .ResetCases(BinaryResources.GetInt(CodeSeventeen))
            ' Integer lookups become flags by comparing with zero, so any non-zero stored value
            ' gives True. The same pattern is used for every Boolean property in this method.
            .HasGeneralCodeMode = BinaryResources.GetInt(0) <> 0
            .GeneralCodeMode = BinaryResources.GetInt(BaseColumnCount)

            ' The decoded text is only a default. It is replaced on the next line when the caller
            ' supplies a name, and under Option Compare Text that check is a textual comparison.
            .Name = TextDecoder.Decode("", 58679)
            If settingsName <> "" Then .Name = settingsName

            Call .RedimPileResistanceCases(BinaryResources.GetInt(3), BinaryResources.GetInt(3))

            'pile resistance
            Dim newcase = New PileResistanceFactors(BinaryResources.GetInt(1))
            Call newcase.SetDefaultServiceUSA(.PileResistanceCases)

            .IsActive6 = BinaryResources.GetInt(0) <> 0

            Dim ii As Integer = BinaryResources.GetInt(1)
            ' Name and description are decoded from fixed keys. Several later blocks reuse
            ' description keys 57791 and 61129, so those cases show the same description text.
            .Cases(ii).Name = TextDecoder.Decode("", 57895)
            .Cases(ii).Description = TextDecoder.Decode("", 59876)
            Call SetAASHTOcaseFactors(.Cases(ii), BinaryResources.GetInt(AashtoCaseCode), BinaryResources.GetInt(1) <> 0)

            ' Most factors in this block read key 9, so they all move together if that stored
            ' value changes. To give one factor its own value, point it at a different key instead
            ' of editing the shared entry.
            .Cases(ii).F_C = BinaryResources.GetDouble(9)
            .Cases(ii).F_Fr = BinaryResources.GetDouble(9)
            .Cases(ii).F_Su = BinaryResources.GetDouble(9)
            .Cases(ii).F_EQ = BinaryResources.GetDouble(9)
            .Cases(ii).F_LP = BinaryResources.GetDouble(9)
            .Cases(ii).F_LV = BinaryResources.GetDouble(9)
            .Cases(ii).F_ANCH_P = BinaryResources.GetDouble(9)
            .Cases(ii).F_ANCH_T = BinaryResources.GetDouble(9)
            .Cases(ii).F_Wall = BinaryResources.GetDouble(9)
            .Cases(ii).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_gSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_RES = BinaryResources.GetDouble(9)
            .Cases(ii).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(ii).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgDST = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_DriveEarth = BinaryResources.GetDouble(9)
            ' This flag reads key 1 in every block. In contrast, AllowFSgeoUSER and IsService just
            ' below read key 0 in this block.
            .Cases(ii).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            .Cases(ii).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(ii).F_LVfavor = BinaryResources.GetDouble(9)
            .Cases(ii).UseWallFS = BinaryResources.GetInt(1) <> 0
            .Cases(ii).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .Cases(ii).IsService = BinaryResources.GetInt(0) <> 0
            .Cases(ii).F_Qskin = BinaryResources.GetDouble(9)
            .Cases(ii).F_QskinNails = BinaryResources.GetDouble(BearingFactorCode)
            .Cases(ii).F_QskinNailsTests = BinaryResources.GetDouble(239)
            .Cases(ii).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_SuNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_PL = BinaryResources.GetDouble(9)
            .Cases(ii).F_EksB = BinaryResources.GetDouble(9)

            ' These two integer settings read keys 1 and 3 in all seven blocks, so every case gets
            ' the same combination settings.
            .Cases(ii).RcombPiles = BinaryResources.GetInt(1)
            .Cases(ii).RcombHelical = BinaryResources.GetInt(3)
            .Cases(ii).F_Slope = BinaryResources.GetDouble(9)
            .Cases(ii).F_Bearing = BinaryResources.GetDouble(9)
            .Cases(ii).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(ii).F_BearingMSE = .Cases(ii).F_Bearing
            ' UseOnlyInSlope reads key 1, while UseInSlope and UseFS_STR_Nails read key 0 here. In
            ' the six later blocks all three read key 1.
            .Cases(ii).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(ii).UseInSlope = BinaryResources.GetInt(0) <> 0
            .Cases(ii).UseFS_STR_Nails = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_STR_NAILS = BinaryResources.GetDouble(BearingFactorCode)
            ' Each custom drive flag is followed by its factor. Both drive factors here read key
            ' 9, whereas the later blocks use keys 83 and 897.
            .Cases(ii).UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_DriveActive = BinaryResources.GetDouble(9)
            .Cases(ii).UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_DriveAtRest = BinaryResources.GetDouble(9)
            ' The slope link flag and its target case both read key 1 in every block, so all cases
            ' share the same link settings.
            .Cases(ii).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(ii).SlopeLinkCase = BinaryResources.GetInt(1)
            ' Only this block reads the requirements flag from key 0. It also gives each minimum
            ' below its own key, where later blocks use key 3 for all five.
            .Cases(ii).HasFSslopeRequirements = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(ii).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(ExcavateSlopeCode)
            .Cases(ii).FS_SlopeMinRequired_2Temporary = Math.Round(BinaryResources.GetDouble(447), BinaryResources.GetInt(2))
            .Cases(ii).FS_SlopeMinRequired_3Permanent = Math.Round(BinaryResources.GetDouble(2747), BinaryResources.GetInt(2))
            ' The extreme-water and extreme-earthquake minimums share key 102 and so always hold
            ' the same value. Note that property 5 is written before property 4.
            .Cases(ii).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(102)
            .Cases(ii).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(102)
            .Cases(ii).DivideRatEnd = BinaryResources.GetInt(1) <> 0

            ' The facing factor, its flag and the permanent factor read keys 897, 0 and 83 in
            ' every block, so these three settings are identical across all cases.
            .Cases(ii).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(ii).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            ' The MSE defaults are applied with a flag from key 0. The gravity-wall flag and four
            ' factors written next come after this call and so replace any of those fields it
            ' sets.
            Call Set_MSE_DefaultParameters(.Cases(ii), BinaryResources.GetInt(0) <> 0)
            .Cases(ii).UseCustomGravityWallFactors = BinaryResources.GetInt(1) <> 0
            ' In this block all four gravity-wall factors read key 9. The later blocks read
            ' CodeFifty, 247, 897 and 9 instead.
            .Cases(ii).F_gWall_Bearing = BinaryResources.GetDouble(9)
            .Cases(ii).F_gWall_Sliding = BinaryResources.GetDouble(9)
            .Cases(ii).F_gBackFill_Bearing = BinaryResources.GetDouble(9)
            .Cases(ii).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            ' This call works on the set's Reinforcements collection rather than on a case, so it
            ' does not touch .Cases(ii).
            Call SetUpCanadian_NBCC_PileResistanceFactors_2005(.Reinforcements)

            ' Second case block. ii is re-read from key 0, and this block overwrites whatever
            ' entry that index names. If the index matched the first block's, that case's values
            ' would be replaced.
            ii = BinaryResources.GetInt(0)
            .Cases(ii).Name = TextDecoder.Decode("", 63155)
            .Cases(ii).Description = TextDecoder.Decode("", 57791)

            .Cases(ii).F_C = BinaryResources.GetDouble(9)
            .Cases(ii).F_Fr = BinaryResources.GetDouble(9)
            .Cases(ii).F_Su = BinaryResources.GetDouble(9)
            ' From here on F_EQ reads key 8, F_LV reads 629, F_ANCH_P reads 845 and F_RES reads
            ' 250, instead of the shared key 9. These are the main differences from the first
            ' block's factors.
            .Cases(ii).F_EQ = BinaryResources.GetDouble(8)
            .Cases(ii).F_LP = BinaryResources.GetDouble(9)
            .Cases(ii).F_LV = BinaryResources.GetDouble(629)
            .Cases(ii).F_ANCH_P = BinaryResources.GetDouble(845)
            .Cases(ii).F_ANCH_T = BinaryResources.GetDouble(9)
            .Cases(ii).F_Wall = BinaryResources.GetDouble(9)

            .Cases(ii).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_gSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_RES = BinaryResources.GetDouble(250)
            .Cases(ii).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(ii).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgDST = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgSTAB = BinaryResources.GetDouble(9)
            ' F_DriveEarth reads key 897 here and in every later block, whereas the first block
            ' reads key 9.
            .Cases(ii).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(ii).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            ' The favourable lateral factor reads key 247 only in this block. The later blocks
            ' read key 9.
            .Cases(ii).F_LPfavor = BinaryResources.GetDouble(247)
            .Cases(ii).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(ii).UseWallFS = BinaryResources.GetInt(1) <> 0
            .Cases(ii).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            ' IsService reads key 1 here but key 0 in the first block, so these two cases can
            ' carry different service flags.
            .Cases(ii).IsService = BinaryResources.GetInt(1) <> 0
            .Cases(ii).F_Qskin = BinaryResources.GetDouble(9)
            ' Keys 4180 and 4181 feed the two nail skin factors in this block and all the later
            ' ones.
            .Cases(ii).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(ii).F_QskinNailsTests = BinaryResources.GetDouble(4181)
            .Cases(ii).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_SuNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_PL = BinaryResources.GetDouble(9)
            .Cases(ii).F_EksB = BinaryResources.GetDouble(9)
            .Cases(ii).RcombPiles = BinaryResources.GetInt(1)
            .Cases(ii).RcombHelical = BinaryResources.GetInt(3)
            .Cases(ii).F_Slope = BinaryResources.GetDouble(9)
            .Cases(ii).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(ii).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(ii).F_BearingMSE = .Cases(ii).F_Bearing
            .Cases(ii).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(ii).UseInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(ii).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_STR_NAILS = BinaryResources.GetDouble(9)
            .Cases(ii).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
            ' Unlike the first block, the drive factors here read keys 83 and 897 while their
            ' custom flags read key 0.
            .Cases(ii).FS_DriveActive = BinaryResources.GetDouble(83)
            .Cases(ii).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_DriveAtRest = BinaryResources.GetDouble(897)
            .Cases(ii).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(ii).SlopeLinkCase = BinaryResources.GetInt(1)
            ' The requirements flag now reads key 1, and all five minimums below share key 3.
            ' There is no rounding step, unlike the first block.
            .Cases(ii).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(ii).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
            .Cases(ii).DivideRatEnd = BinaryResources.GetInt(1) <> 0

            .Cases(ii).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(ii).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            Call Set_MSE_DefaultParameters(.Cases(ii), BinaryResources.GetInt(0) <> 0)
            ' Here the gravity-wall flag reads key 0, and the four factors read CodeFifty, 247,
            ' 897 and 9 rather than the first block's shared key 9.
            .Cases(ii).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(ii).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(ii).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(ii).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(ii).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            ' SetCanadianCaseFactors runs after every assignment above, so any field it writes
            ' replaces the value set in this block. Each Canadian block passes a different
            ' selector key (FactorLs, AsdModeCode42, AremaModeCode67, FactorTg, FactorTu,
            ' FactorWa).
            Call SetCanadianCaseFactors(.Cases(ii), BinaryResources.GetInt(FactorLs))

            ' Third case block, at the index from key 3. It matches the second block except for
            ' its name and description keys, F_LP reading key 897 instead of 9, F_LPfavor reading
            ' key 9 instead of 247, and its selector key.
            ii = BinaryResources.GetInt(3)
            .Cases(ii).Name = TextDecoder.Decode("", 60482)
            .Cases(ii).Description = TextDecoder.Decode("", 61129)

            .Cases(ii).F_C = BinaryResources.GetDouble(9)
            .Cases(ii).F_Fr = BinaryResources.GetDouble(9)
            .Cases(ii).F_Su = BinaryResources.GetDouble(9)
            .Cases(ii).F_EQ = BinaryResources.GetDouble(8)
            .Cases(ii).F_LP = BinaryResources.GetDouble(897)
            .Cases(ii).F_LV = BinaryResources.GetDouble(629)
            .Cases(ii).F_ANCH_P = BinaryResources.GetDouble(845)
            .Cases(ii).F_ANCH_T = BinaryResources.GetDouble(9)

            .Cases(ii).F_Wall = BinaryResources.GetDouble(9)

            .Cases(ii).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_gSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_RES = BinaryResources.GetDouble(250)
            .Cases(ii).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(ii).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgDST = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(ii).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .Cases(ii).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(ii).F_LVfavor = BinaryResources.GetDouble(8)

            .Cases(ii).UseWallFS = BinaryResources.GetInt(1) <> 0
            .Cases(ii).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .Cases(ii).IsService = BinaryResources.GetInt(1) <> 0
            .Cases(ii).F_Qskin = BinaryResources.GetDouble(9)
            .Cases(ii).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(ii).F_QskinNailsTests = BinaryResources.GetDouble(4181)
            .Cases(ii).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_SuNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_PL = BinaryResources.GetDouble(9)
            .Cases(ii).F_EksB = BinaryResources.GetDouble(9)
            .Cases(ii).RcombPiles = BinaryResources.GetInt(1)
            .Cases(ii).RcombHelical = BinaryResources.GetInt(3)
            .Cases(ii).F_Slope = BinaryResources.GetDouble(9)
            .Cases(ii).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(ii).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(ii).F_BearingMSE = .Cases(ii).F_Bearing
            .Cases(ii).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(ii).UseInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(ii).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_STR_NAILS = BinaryResources.GetDouble(9)
            .Cases(ii).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_DriveActive = BinaryResources.GetDouble(83)
            .Cases(ii).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_DriveAtRest = BinaryResources.GetDouble(897)
            .Cases(ii).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(ii).SlopeLinkCase = BinaryResources.GetInt(1)
            .Cases(ii).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(ii).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
            .Cases(ii).DivideRatEnd = BinaryResources.GetInt(1) <> 0

            .Cases(ii).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(ii).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            Call Set_MSE_DefaultParameters(.Cases(ii), BinaryResources.GetInt(0) <> 0)
            .Cases(ii).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(ii).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(ii).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(ii).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(ii).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            ' The selector AsdModeCode42 is what sets this case's helper-driven factors apart from
            ' the neighbouring blocks.
            Call SetCanadianCaseFactors(.Cases(ii), BinaryResources.GetInt(AsdModeCode42))

            ' Fourth case block, at the index from key 2. It differs from the third block by
            ' reading key 897 for F_LV, by reusing description key 57791, and by its selector.
            ii = BinaryResources.GetInt(2)
            .Cases(ii).Name = TextDecoder.Decode("", 59643)
            .Cases(ii).Description = TextDecoder.Decode("", 57791)

            .Cases(ii).F_C = BinaryResources.GetDouble(9)
            .Cases(ii).F_Fr = BinaryResources.GetDouble(9)
            .Cases(ii).F_Su = BinaryResources.GetDouble(9)
            .Cases(ii).F_EQ = BinaryResources.GetDouble(8)
            .Cases(ii).F_LP = BinaryResources.GetDouble(897)
            .Cases(ii).F_LV = BinaryResources.GetDouble(897)
            .Cases(ii).F_ANCH_P = BinaryResources.GetDouble(845)
            .Cases(ii).F_ANCH_T = BinaryResources.GetDouble(9)
            .Cases(ii).F_Wall = BinaryResources.GetDouble(9)

            .Cases(ii).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_gSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_RES = BinaryResources.GetDouble(250)
            .Cases(ii).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(ii).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgDST = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(ii).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            .Cases(ii).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(ii).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(ii).UseWallFS = BinaryResources.GetInt(1) <> 0
            .Cases(ii).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .Cases(ii).IsService = BinaryResources.GetInt(1) <> 0
            .Cases(ii).F_Qskin = BinaryResources.GetDouble(9)
            .Cases(ii).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(ii).F_QskinNailsTests = BinaryResources.GetDouble(4181)
            .Cases(ii).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_SuNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_PL = BinaryResources.GetDouble(9)
            .Cases(ii).F_EksB = BinaryResources.GetDouble(9)
            .Cases(ii).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(ii).RcombPiles = BinaryResources.GetInt(1)
            .Cases(ii).RcombHelical = BinaryResources.GetInt(3)
            .Cases(ii).F_Slope = BinaryResources.GetDouble(9)
            .Cases(ii).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(ii).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(ii).F_BearingMSE = .Cases(ii).F_Bearing
            .Cases(ii).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(ii).UseInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(ii).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_STR_NAILS = BinaryResources.GetDouble(9)
            .Cases(ii).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_DriveActive = BinaryResources.GetDouble(83)
            .Cases(ii).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_DriveAtRest = BinaryResources.GetDouble(897)
            .Cases(ii).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(ii).SlopeLinkCase = BinaryResources.GetInt(1)
            .Cases(ii).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(ii).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
            .Cases(ii).DivideRatEnd = BinaryResources.GetInt(1) <> 0

            .Cases(ii).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(ii).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            Call Set_MSE_DefaultParameters(.Cases(ii), BinaryResources.GetInt(0) <> 0)
            .Cases(ii).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(ii).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(ii).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(ii).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(ii).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            ' The selector for this block is AremaModeCode67, and as in the other Canadian blocks
            ' the call comes after all the assignments.
            Call SetCanadianCaseFactors(.Cases(ii), BinaryResources.GetInt(AremaModeCode67))

            ' Fifth case block. Its index comes from the ExcavateCaseCode key, and the next two
            ' blocks count on from it. Here F_EQ and F_RES return to key 9 and F_LV reads
            ' CodeSeventeen.
            ii = BinaryResources.GetInt(ExcavateCaseCode)
            .Cases(ii).Name = TextDecoder.Decode("", 60664)
            .Cases(ii).Description = TextDecoder.Decode("", 61129)

            .Cases(ii).F_C = BinaryResources.GetDouble(9)
            .Cases(ii).F_Fr = BinaryResources.GetDouble(9)
            .Cases(ii).F_Su = BinaryResources.GetDouble(9)
            .Cases(ii).F_EQ = BinaryResources.GetDouble(9)
            .Cases(ii).F_LP = BinaryResources.GetDouble(897)
            .Cases(ii).F_LV = BinaryResources.GetDouble(CodeSeventeen)
            .Cases(ii).F_ANCH_P = BinaryResources.GetDouble(845)
            .Cases(ii).F_ANCH_T = BinaryResources.GetDouble(9)
            .Cases(ii).F_Wall = BinaryResources.GetDouble(9)
            .Cases(ii).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_gSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_RES = BinaryResources.GetDouble(9)
            .Cases(ii).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(ii).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgDST = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(ii).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            .Cases(ii).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(ii).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(ii).UseWallFS = BinaryResources.GetInt(1) <> 0
            .Cases(ii).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .Cases(ii).IsService = BinaryResources.GetInt(1) <> 0
            .Cases(ii).F_Qskin = BinaryResources.GetDouble(9)
            .Cases(ii).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(ii).F_QskinNailsTests = BinaryResources.GetDouble(4181)
            .Cases(ii).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_SuNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_PL = BinaryResources.GetDouble(9)
            .Cases(ii).F_EksB = BinaryResources.GetDouble(9)
            .Cases(ii).RcombPiles = BinaryResources.GetInt(1)
            .Cases(ii).RcombHelical = BinaryResources.GetInt(3)
            .Cases(ii).F_Slope = BinaryResources.GetDouble(9)
            .Cases(ii).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(ii).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(ii).F_BearingMSE = .Cases(ii).F_Bearing
            .Cases(ii).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(ii).UseInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(ii).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_STR_NAILS = BinaryResources.GetDouble(9)
            .Cases(ii).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_DriveActive = BinaryResources.GetDouble(83)
            .Cases(ii).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_DriveAtRest = BinaryResources.GetDouble(897)
            .Cases(ii).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(ii).SlopeLinkCase = BinaryResources.GetInt(1)
            .Cases(ii).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(ii).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
            .Cases(ii).DivideRatEnd = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(ii).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)
            Call Set_MSE_DefaultParameters(.Cases(ii), BinaryResources.GetInt(0) <> 0)
            .Cases(ii).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(ii).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(ii).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(ii).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(ii).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            ' FactorTg selects the helper factors for this case. The next two blocks are identical
            ' to this one apart from their names, descriptions and selectors.
            Call SetCanadianCaseFactors(.Cases(ii), BinaryResources.GetInt(FactorTg))

            ' The index is advanced from the fifth block's by the amount stored at key 0, rather
            ' than set outright. Moving or reordering the ExcavateCaseCode block therefore shifts
            ' where the sixth and seventh cases land.
            ii += BinaryResources.GetInt(0)
            .Cases(ii).Name = TextDecoder.Decode("", 60392)
            .Cases(ii).Description = TextDecoder.Decode("", 57791)

            .Cases(ii).F_C = BinaryResources.GetDouble(9)
            .Cases(ii).F_Fr = BinaryResources.GetDouble(9)
            .Cases(ii).F_Su = BinaryResources.GetDouble(9)
            .Cases(ii).F_EQ = BinaryResources.GetDouble(9)
            .Cases(ii).F_LP = BinaryResources.GetDouble(897)
            .Cases(ii).F_LV = BinaryResources.GetDouble(CodeSeventeen)
            .Cases(ii).F_ANCH_P = BinaryResources.GetDouble(845)
            .Cases(ii).F_ANCH_T = BinaryResources.GetDouble(9)
            .Cases(ii).F_Wall = BinaryResources.GetDouble(9)
            .Cases(ii).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_gSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_RES = BinaryResources.GetDouble(9)
            .Cases(ii).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(ii).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgDST = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(ii).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            .Cases(ii).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(ii).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(ii).UseWallFS = BinaryResources.GetInt(1) <> 0
            .Cases(ii).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .Cases(ii).IsService = BinaryResources.GetInt(1) <> 0
            .Cases(ii).F_Qskin = BinaryResources.GetDouble(9)
            .Cases(ii).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(ii).F_QskinNailsTests = BinaryResources.GetDouble(4181)
            .Cases(ii).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_SuNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_PL = BinaryResources.GetDouble(9)
            .Cases(ii).F_EksB = BinaryResources.GetDouble(9)
            .Cases(ii).RcombPiles = BinaryResources.GetInt(1)
            .Cases(ii).RcombHelical = BinaryResources.GetInt(3)
            .Cases(ii).F_Slope = BinaryResources.GetDouble(9)
            .Cases(ii).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(ii).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(ii).F_BearingMSE = .Cases(ii).F_Bearing
            .Cases(ii).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(ii).UseInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(ii).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_STR_NAILS = BinaryResources.GetDouble(9)
            .Cases(ii).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_DriveActive = BinaryResources.GetDouble(83)
            .Cases(ii).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_DriveAtRest = BinaryResources.GetDouble(897)
            .Cases(ii).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(ii).SlopeLinkCase = BinaryResources.GetInt(1)
            .Cases(ii).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(ii).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
            .Cases(ii).DivideRatEnd = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(ii).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)
            Call Set_MSE_DefaultParameters(.Cases(ii), BinaryResources.GetInt(0) <> 0)
            .Cases(ii).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(ii).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(ii).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(ii).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(ii).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            ' FactorTu is the selector for the sixth case.
            Call SetCanadianCaseFactors(.Cases(ii), BinaryResources.GetInt(FactorTu))

            ' The seventh case's index is reached by a second advance from the sixth, so it
            ' depends on both the ExcavateCaseCode lookup and the key 0 step.
            ii += BinaryResources.GetInt(0)
            .Cases(ii).Name = TextDecoder.Decode("", 62177)
            .Cases(ii).Description = TextDecoder.Decode("", 60875)

            .Cases(ii).F_C = BinaryResources.GetDouble(9)
            .Cases(ii).F_Fr = BinaryResources.GetDouble(9)
            .Cases(ii).F_Su = BinaryResources.GetDouble(9)
            .Cases(ii).F_EQ = BinaryResources.GetDouble(9)
            .Cases(ii).F_LP = BinaryResources.GetDouble(897)
            .Cases(ii).F_LV = BinaryResources.GetDouble(CodeSeventeen)
            .Cases(ii).F_ANCH_P = BinaryResources.GetDouble(845)
            .Cases(ii).F_ANCH_T = BinaryResources.GetDouble(9)
            .Cases(ii).F_Wall = BinaryResources.GetDouble(9)
            .Cases(ii).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_gSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_RES = BinaryResources.GetDouble(9)
            .Cases(ii).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(ii).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgDST = BinaryResources.GetDouble(9)
            .Cases(ii).F_HYDgSTAB = BinaryResources.GetDouble(9)
            .Cases(ii).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(ii).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            .Cases(ii).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(ii).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(ii).UseWallFS = BinaryResources.GetInt(1) <> 0
            .Cases(ii).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .Cases(ii).IsService = BinaryResources.GetInt(1) <> 0
            .Cases(ii).F_Qskin = BinaryResources.GetDouble(9)
            .Cases(ii).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(ii).F_QskinNailsTests = BinaryResources.GetDouble(4181)
            .Cases(ii).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_SuNailM = BinaryResources.GetDouble(9)
            .Cases(ii).F_PL = BinaryResources.GetDouble(9)
            .Cases(ii).F_EksB = BinaryResources.GetDouble(9)
            .Cases(ii).RcombPiles = BinaryResources.GetInt(1)
            .Cases(ii).RcombHelical = BinaryResources.GetInt(3)
            .Cases(ii).F_Slope = BinaryResources.GetDouble(9)
            .Cases(ii).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(ii).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(ii).F_BearingMSE = .Cases(ii).F_Bearing
            .Cases(ii).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(ii).UseInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(ii).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_STR_NAILS = BinaryResources.GetDouble(9)
            .Cases(ii).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_DriveActive = BinaryResources.GetDouble(83)
            .Cases(ii).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_DriveAtRest = BinaryResources.GetDouble(897)
            .Cases(ii).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(ii).SlopeLinkCase = BinaryResources.GetInt(1)
            .Cases(ii).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(ii).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(ii).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
            .Cases(ii).DivideRatEnd = BinaryResources.GetInt(1) <> 0
            .Cases(ii).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(ii).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(ii).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)
            Call Set_MSE_DefaultParameters(.Cases(ii), BinaryResources.GetInt(0) <> 0)
            .Cases(ii).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(ii).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(ii).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(ii).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(ii).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            ' FactorWa is the selector for the last case. The ii left after this block marks the
            ' top of the range in the loop below.
            Call SetCanadianCaseFactors(.Cases(ii), BinaryResources.GetInt(FactorWa))

            ' The loop starts at the index from key 1, ends at the last block's ii and steps by
            ' the key 0 amount, so it covers every case index in that span. It runs after all
            ' blocks and helpers, which makes its three settings final for each case it visits. If
            ' the start were above ii with a positive step, the loop body would not run at all.
            For jj As Integer = BinaryResources.GetInt(1) To ii Step BinaryResources.GetInt(0)
                ' The extended AASHTO flag reads key 0 for every visited case, replacing any value
                ' set earlier by SetAASHTOcaseFactors or SetCanadianCaseFactors.
                .Cases(jj).UseExtendedAASHTOdefinitions = BinaryResources.GetInt(0) <> 0
                ' The custom accidental flag and its factor, read from keys 1 and 9, are applied
                ' uniformly, so no visited case keeps an accidental factor of its own.
                .Cases(jj).UseCustomAccidental = BinaryResources.GetInt(1) <> 0
                .Cases(jj).AccidentalFactor = BinaryResources.GetDouble(9)
            Next

        End With

    End Sub

End Module
