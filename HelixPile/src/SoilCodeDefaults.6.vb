' Loads a soil code set with one fixed default setup. It resets the case collection, sets the
' code-level flags and the pile resistance table, and then writes six cases one field at a time.
' Every number, flag and case index comes from BinaryResources.GetInt or GetDouble by integer key,
' so the actual values sit in the resource table and two fields read with the same key always get
' the same value. An integer lookup compared with <> 0 becomes a Boolean flag, so any nonzero
' resource value turns a flag on. Each case is written in the same field order, and near its end
' the case goes to Set_MSE_DefaultParameters before its gravity wall factors are set.
Partial Module SoilCodeDefaults
    ''' <summary>
    ''' The set is changed only through its members and is never reassigned, so the caller's
    ''' instance holds all the defaults afterwards. The caller must pass an existing instance,
    ''' because the first member access on Nothing raises NullReferenceException.
    ''' </summary>
    Public Sub Set_Default_PENDOT_AASHTO(ByRef _Default_SoilCode As SoilCodeSet)
        ' This factor helper is built from one integer resource and used only once, to fill the
        ' pile resistance cases after they are dimensioned.
        Dim defaultFactors As New PileResistanceFactors(BinaryResources.GetInt(1))
        ' Holds the index of the case being filled. Each case section reassigns it from a resource
        ' key, so the order in which cases are written need not match index order.
        Dim k As Integer


        ' This runs before any case is written. The last case section indexes Cases with this same
        ' resource key, so the size argument here and that index must be changed together.
        _Default_SoilCode.ResetCases(BinaryResources.GetInt(FactorDdrag))


        ' HasGeneralCodeMode and IsActive6 both read key 0, so the two flags always hold the same
        ' value.
        _Default_SoilCode.HasGeneralCodeMode = BinaryResources.GetInt(0) <> 0
        ' GeneralCodeMode reads the same key that selects the index of the fifth case written
        ' below, so the mode value always equals that case's index.
        _Default_SoilCode.GeneralCodeMode = BinaryResources.GetInt(ExcavateCaseCode)



        _Default_SoilCode.Name = ""

        ' The pile resistance table is dimensioned first, with both sizes from the same key.
        ' SetDefaultServiceUSA then fills the table that now exists, so these two calls must stay
        ' in this order.
        _Default_SoilCode.RedimPileResistanceCases(BinaryResources.GetInt(3), BinaryResources.GetInt(3))
        defaultFactors.SetDefaultServiceUSA(_Default_SoilCode.PileResistanceCases)

        _Default_SoilCode.IsActive6 = BinaryResources.GetInt(0) <> 0


        ' In this first case nearly every factor reads key 9 and so shares one value. IsService,
        ' UseInSlope, UseFS_STR_Nails and HasFSslopeRequirements read key 0 here but key 1 in the
        ' other five cases. The custom drive and gravity wall switches read key 1 here but key 0
        ' elsewhere.
        k = BinaryResources.GetInt(1)
        _Default_SoilCode.Cases(k).Name = ""
        _Default_SoilCode.Cases(k).Description = ""

        ' F_C, F_Fr and F_Su read key 9 in all six cases, so every case carries the same three
        ' strength factors.
        _Default_SoilCode.Cases(k).F_C = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_Fr = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_Su = BinaryResources.GetDouble(9)

        ' F_EQ, F_LP and F_LV all read key 9 in this case. The later cases use keys 8, CodeFifty
        ' and several different keys for these three.
        _Default_SoilCode.Cases(k).F_EQ = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_LP = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_LV = BinaryResources.GetDouble(9)

        ' F_ANCH_P reads key 9 only in this case; every later case reads key 845. F_ANCH_T reads
        ' key 9 in all six.
        _Default_SoilCode.Cases(k).F_ANCH_P = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_ANCH_T = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_Wall = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_gDSTAB = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_gSTAB = BinaryResources.GetDouble(9)

        ' F_RES and F_DriveEarth both read key 9 here, unlike the 250 or 9 and the 897 used for
        ' them further down.
        _Default_SoilCode.Cases(k).F_RES = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_WaterDR = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_WaterRES = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_HYDgDST = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_HYDgSTAB = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_DriveEarth = BinaryResources.GetDouble(9)

        ' Each flag from here on is a lookup compared with zero, so it flips whenever the resource
        ' value moves between zero and nonzero.
        _Default_SoilCode.Cases(k).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
        ' F_LPfavor and F_LVfavor read key 9 here. The other five cases use keys 247 and 8.
        _Default_SoilCode.Cases(k).F_LPfavor = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_LVfavor = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).UseWallFS = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0

        ' IsService reads key 0 here and key 1 in the other five cases.
        _Default_SoilCode.Cases(k).IsService = BinaryResources.GetInt(0) <> 0

        ' F_QskinNails uses the BearingFactorCode key, the same key FS_STR_NAILS reads further
        ' down this case, so those two values are always equal. The later cases read keys 4180 and
        ' 4181 for the nail skin pair instead.
        _Default_SoilCode.Cases(k).F_Qskin = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_QskinNails = BinaryResources.GetDouble(BearingFactorCode)
        _Default_SoilCode.Cases(k).F_QskinNailsTests = BinaryResources.GetDouble(239)


        ' The three nail soil factors, F_PL and F_EksB read key 9 in all six cases.
        _Default_SoilCode.Cases(k).F_CnailM = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_FrNailM = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_SuNailM = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_PL = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_EksB = BinaryResources.GetDouble(9)

        ' RcombPiles reads key 1 and RcombHelical reads key 3 in every case.
        _Default_SoilCode.Cases(k).RcombPiles = BinaryResources.GetInt(1)
        _Default_SoilCode.Cases(k).RcombHelical = BinaryResources.GetInt(3)


        _Default_SoilCode.Cases(k).F_Slope = BinaryResources.GetDouble(9)

        ' F_Bearing and F_BearingMSE read key 9 here. Most later cases use 4182 and 2747 for these
        ' two.
        _Default_SoilCode.Cases(k).F_Bearing = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_Sliding = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_BearingMSE = BinaryResources.GetDouble(9)

        ' UseOnlyInSlope reads key 1 in every case. UseInSlope reads key 0 only in this case.
        _Default_SoilCode.Cases(k).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).UseInSlope = BinaryResources.GetInt(0) <> 0

        ' FS_STR_NAILS is written whether or not its switch is on, so the stored value is already
        ' in place if the switch changes.
        _Default_SoilCode.Cases(k).UseFS_STR_Nails = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_STR_NAILS = BinaryResources.GetDouble(BearingFactorCode)
        ' Both custom drive switches read key 1 here and their values read key 9. In the other
        ' five cases the switches read key 0 and the values read 83 and 897. Each value is stored
        ' regardless of its switch.
        _Default_SoilCode.Cases(k).UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).FS_DriveActive = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).FS_DriveAtRest = BinaryResources.GetDouble(9)

        ' SlopeLinkCase reads key 1, the same key that set k for this case. Every one of the six
        ' cases therefore links to this first case's index, this case included.
        _Default_SoilCode.Cases(k).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).SlopeLinkCase = BinaryResources.GetInt(1)

        ' Only in this case do the slope minimum requirements use varied keys: 9,
        ' ExcavateSlopeCode, 447, 2747, 102 and 102. The other five cases use key 9 for the
        ' general requirement and key 3 for the remaining five.
        _Default_SoilCode.Cases(k).HasFSslopeRequirements = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(ExcavateSlopeCode)
        ' Math.Round rounds to the number of decimals read from key 2, using its default
        ' round-half-to-even mode. A digit count outside 0 to 15 makes it throw
        ' ArgumentOutOfRangeException. Only the temporary and permanent requirements of this case
        ' are rounded.
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_2Temporary = Math.Round(BinaryResources.GetDouble(447), BinaryResources.GetInt(2))
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_3Permanent = Math.Round(BinaryResources.GetDouble(2747), BinaryResources.GetInt(2))
        ' The extreme water and earthquake requirements share key 102, so they are always equal.
        ' Assigning 5 before 4 has no effect because they are separate fields.
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(102)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(102)
        _Default_SoilCode.Cases(k).DivideRatEnd = BinaryResources.GetInt(1) <> 0

        ' FS_STR_SoilNailFacing reads key 897, UseFS_STR_SoinNailFacing reads key 0 and the
        ' permanent facing value reads key 83. All three keys are the same in all six cases.
        _Default_SoilCode.Cases(k).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)


        ' Every case passes the key-0 flag here. The gravity wall switch and its four factors are
        ' written after this call, so they keep the values set below whatever the call does.
        Set_MSE_DefaultParameters(_Default_SoilCode.Cases(k), BinaryResources.GetInt(0) <> 0)

        ' The custom gravity wall switch reads key 1 here, with all four factors on key 9. The
        ' other cases use key 0 with CodeFifty, 247, 897 and 9.
        _Default_SoilCode.Cases(k).UseCustomGravityWallFactors = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).F_gWall_Bearing = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_gWall_Sliding = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_gBackFill_Bearing = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_gBackFill_Sliding = BinaryResources.GetDouble(9)


        ' This second case reads the same keys as the third and fourth cases except for F_LV,
        ' which reads key 629 here and key 897 in those two.
        k = BinaryResources.GetInt(0)

        _Default_SoilCode.Cases(k).Name = ""
        _Default_SoilCode.Cases(k).Description = ""

        _Default_SoilCode.Cases(k).F_C = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_Fr = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_Su = BinaryResources.GetDouble(9)

        ' F_EQ reads key 8, the same key as F_LVfavor further down, so these two are equal in this
        ' case.
        _Default_SoilCode.Cases(k).F_EQ = BinaryResources.GetDouble(8)
        _Default_SoilCode.Cases(k).F_LP = BinaryResources.GetDouble(CodeFifty)
        ' Key 629 is used only here.
        _Default_SoilCode.Cases(k).F_LV = BinaryResources.GetDouble(629)

        ' F_ANCH_P reads key 845 in this case and in every case after it.
        _Default_SoilCode.Cases(k).F_ANCH_P = BinaryResources.GetDouble(845)

        _Default_SoilCode.Cases(k).F_ANCH_T = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_Wall = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_gDSTAB = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_gSTAB = BinaryResources.GetDouble(9)

        ' F_RES reads key 250 in this case and the next two. The fifth and sixth cases use key 9.
        _Default_SoilCode.Cases(k).F_RES = BinaryResources.GetDouble(250)

        _Default_SoilCode.Cases(k).F_WaterDR = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_WaterRES = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_HYDgDST = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_HYDgSTAB = BinaryResources.GetDouble(9)

        ' F_DriveEarth reads key 897, the same key as FS_DriveAtRest, FS_STR_SoilNailFacing and
        ' F_gBackFill_Bearing in this case, so all four start out equal.
        _Default_SoilCode.Cases(k).F_DriveEarth = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).F_LPfavor = BinaryResources.GetDouble(247)
        _Default_SoilCode.Cases(k).F_LVfavor = BinaryResources.GetDouble(8)

        _Default_SoilCode.Cases(k).UseWallFS = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0

        ' From this case on, IsService reads key 1.
        _Default_SoilCode.Cases(k).IsService = BinaryResources.GetInt(1) <> 0

        _Default_SoilCode.Cases(k).F_Qskin = BinaryResources.GetDouble(9)
        ' The nail skin pair reads keys 4180 and 4181 in this case and every later one.
        _Default_SoilCode.Cases(k).F_QskinNails = BinaryResources.GetDouble(4180)
        _Default_SoilCode.Cases(k).F_QskinNailsTests = BinaryResources.GetDouble(4181)


        _Default_SoilCode.Cases(k).F_CnailM = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_FrNailM = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_SuNailM = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_PL = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_EksB = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).RcombPiles = BinaryResources.GetInt(1)
        _Default_SoilCode.Cases(k).RcombHelical = BinaryResources.GetInt(3)


        _Default_SoilCode.Cases(k).F_Slope = BinaryResources.GetDouble(9)

        ' F_Bearing reads key 4182 in the second through sixth cases. Only the first case used key
        ' 9.
        _Default_SoilCode.Cases(k).F_Bearing = BinaryResources.GetDouble(4182)

        _Default_SoilCode.Cases(k).F_Sliding = BinaryResources.GetDouble(9)

        ' F_BearingMSE reads key 2747, the key whose value the first case rounded for its
        ' permanent slope requirement. Here that value is taken unrounded.
        _Default_SoilCode.Cases(k).F_BearingMSE = BinaryResources.GetDouble(2747)

        _Default_SoilCode.Cases(k).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).UseInSlope = BinaryResources.GetInt(1) <> 0

        ' The nail strength switch reads key 1 here and its value reads key 9, the reverse of the
        ' first case's pairing.
        _Default_SoilCode.Cases(k).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).FS_STR_NAILS = BinaryResources.GetDouble(9)
        ' Both drive switches read key 0 while their values read 83 and 897. The values are stored
        ' even though the switches come from a different key.
        _Default_SoilCode.Cases(k).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_DriveActive = BinaryResources.GetDouble(83)
        _Default_SoilCode.Cases(k).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_DriveAtRest = BinaryResources.GetDouble(897)

        ' As in the first case, the link flag and SlopeLinkCase both read key 1.
        _Default_SoilCode.Cases(k).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).SlopeLinkCase = BinaryResources.GetInt(1)

        ' The slope requirement switch reads key 1. The general minimum reads key 9 and the other
        ' five read key 3, so those five are always equal.
        _Default_SoilCode.Cases(k).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).DivideRatEnd = BinaryResources.GetInt(1) <> 0

        _Default_SoilCode.Cases(k).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        ' Same key-0 flag as the first case's call.
        Set_MSE_DefaultParameters(_Default_SoilCode.Cases(k), BinaryResources.GetInt(0) <> 0)

        ' The gravity wall switch reads key 0. F_gWall_Bearing shares key CodeFifty with F_LP, and
        ' F_gWall_Sliding shares key 247 with F_LPfavor, so each pair is equal.
        _Default_SoilCode.Cases(k).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
        _Default_SoilCode.Cases(k).F_gWall_Sliding = BinaryResources.GetDouble(247)
        _Default_SoilCode.Cases(k).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
        _Default_SoilCode.Cases(k).F_gBackFill_Sliding = BinaryResources.GetDouble(9)


        ' This third case differs from the second only in F_LV, which here reads key 897, the same
        ' key as F_DriveEarth.
        k = BinaryResources.GetInt(3)

        _Default_SoilCode.Cases(k).Name = ""
        _Default_SoilCode.Cases(k).Description = ""

        _Default_SoilCode.Cases(k).F_C = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_Fr = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_Su = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_EQ = BinaryResources.GetDouble(8)
        _Default_SoilCode.Cases(k).F_LP = BinaryResources.GetDouble(CodeFifty)
        ' Key 897 here replaces the 629 of the second case.
        _Default_SoilCode.Cases(k).F_LV = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).F_ANCH_P = BinaryResources.GetDouble(845)

        _Default_SoilCode.Cases(k).F_ANCH_T = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_Wall = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_gDSTAB = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_gSTAB = BinaryResources.GetDouble(9)

        ' Same key 250 as the second case.
        _Default_SoilCode.Cases(k).F_RES = BinaryResources.GetDouble(250)

        _Default_SoilCode.Cases(k).F_WaterDR = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_WaterRES = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_HYDgDST = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_HYDgSTAB = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_DriveEarth = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).F_LPfavor = BinaryResources.GetDouble(247)
        _Default_SoilCode.Cases(k).F_LVfavor = BinaryResources.GetDouble(8)

        _Default_SoilCode.Cases(k).UseWallFS = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0

        ' IsService stays on key 1.
        _Default_SoilCode.Cases(k).IsService = BinaryResources.GetInt(1) <> 0

        _Default_SoilCode.Cases(k).F_Qskin = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_QskinNails = BinaryResources.GetDouble(4180)
        _Default_SoilCode.Cases(k).F_QskinNailsTests = BinaryResources.GetDouble(4181)


        _Default_SoilCode.Cases(k).F_CnailM = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_FrNailM = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_SuNailM = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_PL = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_EksB = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).RcombPiles = BinaryResources.GetInt(1)
        _Default_SoilCode.Cases(k).RcombHelical = BinaryResources.GetInt(3)


        _Default_SoilCode.Cases(k).F_Slope = BinaryResources.GetDouble(9)

        ' Same bearing keys as the second case.
        _Default_SoilCode.Cases(k).F_Bearing = BinaryResources.GetDouble(4182)

        _Default_SoilCode.Cases(k).F_Sliding = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_BearingMSE = BinaryResources.GetDouble(2747)

        _Default_SoilCode.Cases(k).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).UseInSlope = BinaryResources.GetInt(1) <> 0

        _Default_SoilCode.Cases(k).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).FS_STR_NAILS = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_DriveActive = BinaryResources.GetDouble(83)
        _Default_SoilCode.Cases(k).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_DriveAtRest = BinaryResources.GetDouble(897)

        ' This case also links to the first case's index through key 1.
        _Default_SoilCode.Cases(k).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).SlopeLinkCase = BinaryResources.GetInt(1)

        ' The slope requirement keys match the second case exactly.
        _Default_SoilCode.Cases(k).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).DivideRatEnd = BinaryResources.GetInt(1) <> 0

        _Default_SoilCode.Cases(k).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        ' Each call passes the same flag.
        Set_MSE_DefaultParameters(_Default_SoilCode.Cases(k), BinaryResources.GetInt(0) <> 0)

        ' The gravity wall keys match the second case.
        _Default_SoilCode.Cases(k).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
        _Default_SoilCode.Cases(k).F_gWall_Sliding = BinaryResources.GetDouble(247)
        _Default_SoilCode.Cases(k).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
        _Default_SoilCode.Cases(k).F_gBackFill_Sliding = BinaryResources.GetDouble(9)


        ' This fourth case reads the same key for each of its fields as the third case, so the two
        ' cases hold equal defaults at different indexes.
        k = BinaryResources.GetInt(2)

        _Default_SoilCode.Cases(k).Name = ""
        _Default_SoilCode.Cases(k).Description = ""

        _Default_SoilCode.Cases(k).F_C = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_Fr = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_Su = BinaryResources.GetDouble(9)

        ' The F_EQ, F_LP and F_LV keys are the same as in the third case.
        _Default_SoilCode.Cases(k).F_EQ = BinaryResources.GetDouble(8)
        _Default_SoilCode.Cases(k).F_LP = BinaryResources.GetDouble(CodeFifty)
        _Default_SoilCode.Cases(k).F_LV = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).F_ANCH_P = BinaryResources.GetDouble(845)

        _Default_SoilCode.Cases(k).F_ANCH_T = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_Wall = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_gDSTAB = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_gSTAB = BinaryResources.GetDouble(9)

        ' F_RES reads key 250, as in the two cases before.
        _Default_SoilCode.Cases(k).F_RES = BinaryResources.GetDouble(250)

        _Default_SoilCode.Cases(k).F_WaterDR = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_WaterRES = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_HYDgDST = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_HYDgSTAB = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_DriveEarth = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).F_LPfavor = BinaryResources.GetDouble(247)
        _Default_SoilCode.Cases(k).F_LVfavor = BinaryResources.GetDouble(8)

        _Default_SoilCode.Cases(k).UseWallFS = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0

        ' IsService reads key 1.
        _Default_SoilCode.Cases(k).IsService = BinaryResources.GetInt(1) <> 0

        _Default_SoilCode.Cases(k).F_Qskin = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_QskinNails = BinaryResources.GetDouble(4180)
        _Default_SoilCode.Cases(k).F_QskinNailsTests = BinaryResources.GetDouble(4181)


        _Default_SoilCode.Cases(k).F_CnailM = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_FrNailM = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_SuNailM = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_PL = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_EksB = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).RcombPiles = BinaryResources.GetInt(1)
        _Default_SoilCode.Cases(k).RcombHelical = BinaryResources.GetInt(3)


        _Default_SoilCode.Cases(k).F_Slope = BinaryResources.GetDouble(9)

        ' F_Bearing reads key 4182 and F_BearingMSE reads key 2747, matching the third case.
        _Default_SoilCode.Cases(k).F_Bearing = BinaryResources.GetDouble(4182)

        _Default_SoilCode.Cases(k).F_Sliding = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_BearingMSE = BinaryResources.GetDouble(2747)

        _Default_SoilCode.Cases(k).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).UseInSlope = BinaryResources.GetInt(1) <> 0

        _Default_SoilCode.Cases(k).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).FS_STR_NAILS = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_DriveActive = BinaryResources.GetDouble(83)
        _Default_SoilCode.Cases(k).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_DriveAtRest = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).SlopeLinkCase = BinaryResources.GetInt(1)

        ' The slope requirement keys match the second and third cases.
        _Default_SoilCode.Cases(k).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).DivideRatEnd = BinaryResources.GetInt(1) <> 0

        _Default_SoilCode.Cases(k).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        ' The MSE defaults use the same flag key as every other case.
        Set_MSE_DefaultParameters(_Default_SoilCode.Cases(k), BinaryResources.GetInt(0) <> 0)

        ' The gravity wall switch and factor keys match the third case.
        _Default_SoilCode.Cases(k).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
        _Default_SoilCode.Cases(k).F_gWall_Sliding = BinaryResources.GetDouble(247)
        _Default_SoilCode.Cases(k).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
        _Default_SoilCode.Cases(k).F_gBackFill_Sliding = BinaryResources.GetDouble(9)


        ' This fifth case is indexed by the same key as GeneralCodeMode, so it is the case that
        ' mode value names. It differs from the third case in F_EQ, F_LV, F_RES and F_BearingMSE,
        ' which all read key 9 here.
        k = BinaryResources.GetInt(ExcavateCaseCode)

        _Default_SoilCode.Cases(k).Name = ""
        _Default_SoilCode.Cases(k).Description = ""

        _Default_SoilCode.Cases(k).F_C = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_Fr = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_Su = BinaryResources.GetDouble(9)

        ' Among the later cases, only this one reads key 9 for F_EQ; the rest use key 8.
        _Default_SoilCode.Cases(k).F_EQ = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_LP = BinaryResources.GetDouble(CodeFifty)
        ' F_LV reads key 9 here, while F_LP keeps key CodeFifty.
        _Default_SoilCode.Cases(k).F_LV = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_ANCH_P = BinaryResources.GetDouble(845)

        _Default_SoilCode.Cases(k).F_ANCH_T = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_Wall = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_gDSTAB = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_gSTAB = BinaryResources.GetDouble(9)

        ' F_RES reads key 9 here, unlike the 250 of the previous three cases.
        _Default_SoilCode.Cases(k).F_RES = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_WaterDR = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_WaterRES = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_HYDgDST = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_HYDgSTAB = BinaryResources.GetDouble(9)

        ' F_DriveEarth stays on key 897, like the other cases after the first.
        _Default_SoilCode.Cases(k).F_DriveEarth = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).F_LPfavor = BinaryResources.GetDouble(247)
        _Default_SoilCode.Cases(k).F_LVfavor = BinaryResources.GetDouble(8)

        _Default_SoilCode.Cases(k).UseWallFS = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0

        _Default_SoilCode.Cases(k).IsService = BinaryResources.GetInt(1) <> 0

        _Default_SoilCode.Cases(k).F_Qskin = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_QskinNails = BinaryResources.GetDouble(4180)
        _Default_SoilCode.Cases(k).F_QskinNailsTests = BinaryResources.GetDouble(4181)


        _Default_SoilCode.Cases(k).F_CnailM = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_FrNailM = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_SuNailM = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_PL = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_EksB = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).RcombPiles = BinaryResources.GetInt(1)
        _Default_SoilCode.Cases(k).RcombHelical = BinaryResources.GetInt(3)


        _Default_SoilCode.Cases(k).F_Slope = BinaryResources.GetDouble(9)

        ' F_Bearing still reads key 4182.
        _Default_SoilCode.Cases(k).F_Bearing = BinaryResources.GetDouble(4182)

        _Default_SoilCode.Cases(k).F_Sliding = BinaryResources.GetDouble(9)

        ' Of the second through sixth cases, only this one reads key 9 for F_BearingMSE.
        _Default_SoilCode.Cases(k).F_BearingMSE = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).UseInSlope = BinaryResources.GetInt(1) <> 0

        _Default_SoilCode.Cases(k).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).FS_STR_NAILS = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_DriveActive = BinaryResources.GetDouble(83)
        _Default_SoilCode.Cases(k).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_DriveAtRest = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).SlopeLinkCase = BinaryResources.GetInt(1)

        ' The slope requirement switch and keys are unchanged from the earlier cases.
        _Default_SoilCode.Cases(k).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).DivideRatEnd = BinaryResources.GetInt(1) <> 0

        _Default_SoilCode.Cases(k).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        ' The MSE call uses the same key-0 flag.
        Set_MSE_DefaultParameters(_Default_SoilCode.Cases(k), BinaryResources.GetInt(0) <> 0)

        ' The gravity wall keys match the earlier cases.
        _Default_SoilCode.Cases(k).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
        _Default_SoilCode.Cases(k).F_gWall_Sliding = BinaryResources.GetDouble(247)
        _Default_SoilCode.Cases(k).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
        _Default_SoilCode.Cases(k).F_gBackFill_Sliding = BinaryResources.GetDouble(9)


        ' This sixth case is indexed by the key given to ResetCases. It matches the third case
        ' except that F_LV reads CodeSeventeen and F_RES reads key 9.
        k = BinaryResources.GetInt(FactorDdrag)

        _Default_SoilCode.Cases(k).Name = ""
        _Default_SoilCode.Cases(k).Description = ""

        _Default_SoilCode.Cases(k).F_C = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_Fr = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_Su = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_EQ = BinaryResources.GetDouble(8)
        _Default_SoilCode.Cases(k).F_LP = BinaryResources.GetDouble(CodeFifty)
        ' CodeSeventeen is read only here.
        _Default_SoilCode.Cases(k).F_LV = BinaryResources.GetDouble(CodeSeventeen)

        _Default_SoilCode.Cases(k).F_ANCH_P = BinaryResources.GetDouble(845)

        _Default_SoilCode.Cases(k).F_ANCH_T = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_Wall = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_gDSTAB = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_gSTAB = BinaryResources.GetDouble(9)

        ' F_RES reads key 9, as in the fifth case.
        _Default_SoilCode.Cases(k).F_RES = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_WaterDR = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_WaterRES = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_HYDgDST = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_HYDgSTAB = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_DriveEarth = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).F_LPfavor = BinaryResources.GetDouble(247)
        _Default_SoilCode.Cases(k).F_LVfavor = BinaryResources.GetDouble(8)

        _Default_SoilCode.Cases(k).UseWallFS = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0

        ' IsService reads key 1, as in all cases except the first.
        _Default_SoilCode.Cases(k).IsService = BinaryResources.GetInt(1) <> 0

        _Default_SoilCode.Cases(k).F_Qskin = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_QskinNails = BinaryResources.GetDouble(4180)
        _Default_SoilCode.Cases(k).F_QskinNailsTests = BinaryResources.GetDouble(4181)


        _Default_SoilCode.Cases(k).F_CnailM = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_FrNailM = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_SuNailM = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_PL = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).F_EksB = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).RcombPiles = BinaryResources.GetInt(1)
        _Default_SoilCode.Cases(k).RcombHelical = BinaryResources.GetInt(3)


        _Default_SoilCode.Cases(k).F_Slope = BinaryResources.GetDouble(9)

        ' The bearing keys are 4182 and 2747 again.
        _Default_SoilCode.Cases(k).F_Bearing = BinaryResources.GetDouble(4182)

        _Default_SoilCode.Cases(k).F_Sliding = BinaryResources.GetDouble(9)

        _Default_SoilCode.Cases(k).F_BearingMSE = BinaryResources.GetDouble(2747)

        _Default_SoilCode.Cases(k).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).UseInSlope = BinaryResources.GetInt(1) <> 0

        ' The nail switch and drive switch keys match the earlier cases.
        _Default_SoilCode.Cases(k).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).FS_STR_NAILS = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_DriveActive = BinaryResources.GetDouble(83)
        _Default_SoilCode.Cases(k).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_DriveAtRest = BinaryResources.GetDouble(897)

        ' This last case also links to the first case's index through key 1.
        _Default_SoilCode.Cases(k).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).SlopeLinkCase = BinaryResources.GetInt(1)

        ' The slope requirement switch and keys match the earlier cases.
        _Default_SoilCode.Cases(k).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
        _Default_SoilCode.Cases(k).DivideRatEnd = BinaryResources.GetInt(1) <> 0

        _Default_SoilCode.Cases(k).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

        _Default_SoilCode.Cases(k).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        ' This is the last MSE call, with the same key-0 flag as the other five.
        Set_MSE_DefaultParameters(_Default_SoilCode.Cases(k), BinaryResources.GetInt(0) <> 0)

        ' These gravity wall writes are the method's last step, so no later code in this method
        ' changes them.
        _Default_SoilCode.Cases(k).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
        _Default_SoilCode.Cases(k).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
        _Default_SoilCode.Cases(k).F_gWall_Sliding = BinaryResources.GetDouble(247)
        _Default_SoilCode.Cases(k).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
        _Default_SoilCode.Cases(k).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

    End Sub


End Module
