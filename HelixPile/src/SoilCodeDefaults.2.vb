' Fills a SoilCodeSet with the default factor set named "AASHTO-LRFD 6th Edition", taking every
' numeric and flag value from BinaryResources by key rather than from literals. The code set is
' first reset and sized, then given its code-level flags, its name and its pile resistance tables.
' Five case blocks follow; each reads an index into i, labels that case, seeds it through
' SetAASHTOcaseFactors and then overwrites its factors one field at a time. A final loop applies
' the same extension settings to the range of cases that ends at the last index written, and Math
' is imported for the Round calls on two slope minimums.
Imports System.Math

Partial Module SoilCodeDefaults




    ''' <summary>
    ''' Works on the caller's codeSet through the With block. ResetCases has to stay the first step,
    ''' because every later block indexes into Cases and relies on it having been allocated. Each
    ''' integer read that feeds a Boolean is converted with &lt;&gt; 0, so any nonzero resource
    ''' value counts as True.
    ''' </summary>
    Public Sub Set_AASHTO_LRFD6(ByRef codeSet As SoilCodeSet, Optional customName As String = "")
        With codeSet
            ' The same key ExcavateCaseCode later supplies the custom case index and so the upper
            ' bound of the final loop; the size given here and that last index therefore come from
            ' one resource value and stay equal unless one of the keys is changed alone.
            .ResetCases(BinaryResources.GetInt(ExcavateCaseCode))
            ' GeneralCodeMode reads the same ExcavateCaseCode key as ResetCases, while its
            ' enabling flag comes from a separate key.
            .HasGeneralCodeMode = BinaryResources.GetInt(0) <> 0
            .GeneralCodeMode = BinaryResources.GetInt(ExcavateCaseCode)
            ' The built-in name is written first and stays unless customName supplies a non-empty
            ' replacement on the next line.
            .Name = "AASHTO-LRFD 6th Edition"
            If customName <> "" Then .Name = customName
            ' Both arguments are read from the same key, so the two sizes passed to
            ' RedimPileResistanceCases are always equal.
            .RedimPileResistanceCases(BinaryResources.GetInt(3), BinaryResources.GetInt(3))

            ' IsActive6 is set once here and not touched again anywhere in this routine.
            .IsActive6 = BinaryResources.GetInt(0) <> 0
            ' A PileResistanceFactors object is built only to fill PileResistanceCases with its
            ' USA service defaults; no reference to it is kept. The call runs after
            ' RedimPileResistanceCases, so it acts on the table as just sized.
            Call (New PileResistanceFactors(BinaryResources.GetInt(1))).SetDefaultServiceUSA(.PileResistanceCases)

            ' Reinforcements is filled here, after the service defaults and before any case block
            ' writes factors.
            SetUpAASHTO_PileResistanceFactors_2012(.Reinforcements)

            'F1 - IN SLOPE

            Dim i As Integer = BinaryResources.GetInt(1)

            ' Each case block follows the same order: read the index into i, set Name and
            ' Description, call SetAASHTOcaseFactors, then assign the individual fields. Because
            ' the assignments come after the call, they override anything the call set on the same
            ' fields. If two blocks ever read the same index, the later block would overwrite the
            ' earlier one.
            .Cases(i).Name = "1-IN SLOPE (E,A)"
            .Cases(i).Description = "Steady-State Compression or Uplift (Permanent/Transient) Load as E,A Cases"

            ' The key for the preset argument differs between blocks (AashtoCaseCode here, then 0,
            ' 0, 3 and CodeSeventeen), while the Boolean third argument is read from the same key
            ' in all five calls.
            Call SetAASHTOcaseFactors(.Cases(i), BinaryResources.GetInt(AashtoCaseCode), BinaryResources.GetInt(1) <> 0)

            ' Most Double factors in this block come from key 9. The exceptions are the nail skin
            ' factors, FS_STR_NAILS, the condition-specific slope minimums, the soil nail facing
            ' factors and the true branch of the reinforcement test.
            .Cases(i).F_C = BinaryResources.GetDouble(9) : .Cases(i).F_Fr = BinaryResources.GetDouble(9) : .Cases(i).F_Su = BinaryResources.GetDouble(9)
            .Cases(i).F_EQ = BinaryResources.GetDouble(9)
            .Cases(i).F_LP = BinaryResources.GetDouble(9) : .Cases(i).F_LV = BinaryResources.GetDouble(9) : .Cases(i).F_ANCH_P = BinaryResources.GetDouble(9) : .Cases(i).F_ANCH_T = BinaryResources.GetDouble(9)

            .Cases(i).F_Wall = BinaryResources.GetDouble(9) : .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9) : .Cases(i).F_gSTAB = BinaryResources.GetDouble(9)
            .Cases(i).F_RES = BinaryResources.GetDouble(9)

            .Cases(i).F_WaterDR = BinaryResources.GetDouble(9) : .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(9) : .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(9)

            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(9)
            ' UseGlobalMultiplierInParatie reads the same key in all five cases.
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0


            ' Key 9 supplies both favourable load factors here. The later cases read F_LVfavor
            ' from key 8 instead.
            .Cases(i).F_LPfavor = BinaryResources.GetDouble(9) : .Cases(i).F_LVfavor = BinaryResources.GetDouble(9)
            .Cases(i).UseWallFS = BinaryResources.GetInt(1) <> 0
            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            ' IsService reads key 0 here and key 1 in the other four cases, so this is the only
            ' block whose service flag can differ from the rest.
            .Cases(i).IsService = BinaryResources.GetInt(0) <> 0

            .Cases(i).F_Qskin = BinaryResources.GetDouble(9)
            ' This case reads its nail skin factors from BearingFactorCode and 239, while the
            ' other four cases share keys 4180 and 4181.
            .Cases(i).F_QskinNails = BinaryResources.GetDouble(BearingFactorCode)
            .Cases(i).F_QskinNailsTests = BinaryResources.GetDouble(239)


            .Cases(i).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(9)


            .Cases(i).F_PL = BinaryResources.GetDouble(9) : .Cases(i).F_EksB = BinaryResources.GetDouble(9)
            ' RcombPiles and RcombHelical are integers read from the same two keys in every case.
            .Cases(i).RcombPiles = BinaryResources.GetInt(1)
            .Cases(i).RcombHelical = BinaryResources.GetInt(3)
            .Cases(i).F_Slope = BinaryResources.GetDouble(9)

            ' F_Bearing and F_BearingMSE read key 9 only in this case; the later cases use 4182
            ' and 2747.
            .Cases(i).F_Bearing = BinaryResources.GetDouble(9)

            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)

            .Cases(i).F_BearingMSE = BinaryResources.GetDouble(9)


            .Cases(i).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            ' UseInSlope reads key 0 here, while the other cases read key 1.
            .Cases(i).UseInSlope = BinaryResources.GetInt(0) <> 0

            ' This case reads UseFS_STR_Nails from key 0 and FS_STR_NAILS from BearingFactorCode;
            ' every later case uses keys 1 and 9.
            .Cases(i).UseFS_STR_Nails = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_STR_NAILS = BinaryResources.GetDouble(BearingFactorCode)


            ' The custom drive flags read key 1 here and key 0 in the later cases. Their factor
            ' values come from key 9 here and from 83 and 897 in the seismic and Bangkok cases.
            .Cases(i).UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_DriveActive = BinaryResources.GetDouble(9)
            .Cases(i).UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_DriveAtRest = BinaryResources.GetDouble(9)

            ' LinkCaseToSpecificSlopeCase and SlopeLinkCase read the same keys in all five cases.
            .Cases(i).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(i).SlopeLinkCase = BinaryResources.GetInt(1)


            ' HasFSslopeRequirements reads key 0 here and key 1 in the four later cases.
            .Cases(i).HasFSslopeRequirements = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(i).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(ExcavateSlopeCode)
            ' Math.Round takes the digit count read from key 2 and rounds half to even at
            ' midpoints, since no MidpointRounding is given. Round throws
            ' ArgumentOutOfRangeException if the count is outside 0 to 15. Only the temporary and
            ' permanent minimums are rounded; the other four are stored as read.
            .Cases(i).FS_SlopeMinRequired_2Temporary = Round(BinaryResources.GetDouble(447), BinaryResources.GetInt(2))
            .Cases(i).FS_SlopeMinRequired_3Permanent = Round(BinaryResources.GetDouble(2747), BinaryResources.GetInt(2))
            ' The extreme water and extreme earthquake minimums share key 102, so they start
            ' equal.
            .Cases(i).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(102)
            .Cases(i).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(102)

            ' DivideRatEnd and the three soil nail facing fields use the same keys in all five
            ' cases.
            .Cases(i).DivideRatEnd = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(i).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            ' The flag is stored first and then tested, so the branch depends only on the resource
            ' under key 0. Every case reads this flag from that same key, so all five blocks take
            ' the same branch. The true branch reads six distinct keys; the false branch reads all
            ' six reinforcement factors from key 9.
            .Cases(i).UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            If .Cases(i).UseSoilReinf_FS = True Then
                .Cases(i).FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .Cases(i).FS_SteelStrip_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .Cases(i).FS_SteelGrid_Eq = BinaryResources.GetDouble(251)
                .Cases(i).FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .Cases(i).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                .Cases(i).FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelStrip_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If

            ' This case reads UseCustomGravityWallFactors from key 1 and all four gravity factors
            ' from key 9. The later cases use key 0 for the flag and keys CodeFifty, 247, 897 and
            ' 9 for the factors.
            .Cases(i).UseCustomGravityWallFactors = BinaryResources.GetInt(1) <> 0
            .Cases(i).F_gWall_Bearing = BinaryResources.GetDouble(9)
            .Cases(i).F_gWall_Sliding = BinaryResources.GetDouble(9)
            .Cases(i).F_gBackFill_Bearing = BinaryResources.GetDouble(9)
            .Cases(i).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            'F2 - SEISMIC

            i = BinaryResources.GetInt(0)

            ' The index for this case comes from key 0. From here on, the two seismic blocks, the
            ' Bangkok block and the custom block share most of their keys; the comments below mark
            ' where they part.
            .Cases(i).Name = "2-SEISMIC"
            .Cases(i).Description = "Dymamic Loads"

            ' The preset key 0 is the same one used to seed the next case.
            Call SetAASHTOcaseFactors(.Cases(i), BinaryResources.GetInt(0), BinaryResources.GetInt(1) <> 0)

            .Cases(i).F_C = BinaryResources.GetDouble(9) : .Cases(i).F_Fr = BinaryResources.GetDouble(9) : .Cases(i).F_Su = BinaryResources.GetDouble(9)
            ' F_EQ and F_LVfavor read key 8 rather than 9 in this case, the next one and the
            ' Bangkok case. The custom case returns to key 9 for F_EQ but keeps key 8 for
            ' F_LVfavor.
            .Cases(i).F_EQ = BinaryResources.GetDouble(8)
            ' F_LV reads key 629 here and in the next case. The Bangkok case uses 897 and the
            ' custom case uses CodeSeventeen; all four share key 845 for F_ANCH_P.
            .Cases(i).F_LP = BinaryResources.GetDouble(9) : .Cases(i).F_LV = BinaryResources.GetDouble(629) : .Cases(i).F_ANCH_P = BinaryResources.GetDouble(845) : .Cases(i).F_ANCH_T = BinaryResources.GetDouble(9)

            .Cases(i).F_Wall = BinaryResources.GetDouble(9) : .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9) : .Cases(i).F_gSTAB = BinaryResources.GetDouble(9)
            ' F_RES reads key 250 in this case, the next one and the Bangkok case, while the
            ' custom case reads key 9.
            .Cases(i).F_RES = BinaryResources.GetDouble(250)

            .Cases(i).F_WaterDR = BinaryResources.GetDouble(9) : .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(9) : .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(9)

            ' F_DriveEarth reads key 897 in the seismic and Bangkok cases and key 9 in the first
            ' and custom cases.
            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            ' This is the only case that reads F_LPfavor from 247. Together with F_LP (key 9 here,
            ' key 897 in the next case), it is the only field where this block differs from the
            ' next one.
            .Cases(i).F_LPfavor = BinaryResources.GetDouble(247) : .Cases(i).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(i).UseWallFS = BinaryResources.GetInt(1) <> 0
            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .Cases(i).IsService = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_Qskin = BinaryResources.GetDouble(9)
            ' Keys 4180 and 4181 supply the nail skin factors for this case and all later ones.
            .Cases(i).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(i).F_QskinNailsTests = BinaryResources.GetDouble(4181)

            .Cases(i).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(9)

            .Cases(i).F_PL = BinaryResources.GetDouble(9) : .Cases(i).F_EksB = BinaryResources.GetDouble(9)
            .Cases(i).RcombPiles = BinaryResources.GetInt(1)
            .Cases(i).RcombHelical = BinaryResources.GetInt(3)
            .Cases(i).F_Slope = BinaryResources.GetDouble(9)

            ' F_Bearing uses key 4182 and F_BearingMSE uses 2747 in all four later cases. Key 2747
            ' is also the source of the first case's permanent slope minimum, which is rounded
            ' there but not here.
            .Cases(i).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)

            .Cases(i).F_BearingMSE = BinaryResources.GetDouble(2747)

            .Cases(i).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(i).UseInSlope = BinaryResources.GetInt(1) <> 0


            .Cases(i).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_STR_NAILS = BinaryResources.GetDouble(9)

            .Cases(i).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
            ' FS_DriveActive reads key 83 while its enabling flag reads key 0; the seismic and
            ' Bangkok cases share this pairing.
            .Cases(i).FS_DriveActive = BinaryResources.GetDouble(83)
            .Cases(i).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_DriveAtRest = BinaryResources.GetDouble(897)


            .Cases(i).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(i).SlopeLinkCase = BinaryResources.GetInt(1)

            .Cases(i).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            ' In the four later cases, all five condition minimums share key 3 while the general
            ' minimum stays on key 9, so they start equal and none is rounded.
            .Cases(i).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .Cases(i).DivideRatEnd = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(i).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)


            ' The same reinforcement test as in the first case; it reads the same key, so it takes
            ' the same branch.
            .Cases(i).UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            If .Cases(i).UseSoilReinf_FS = True Then
                .Cases(i).FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .Cases(i).FS_SteelStrip_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .Cases(i).FS_SteelGrid_Eq = BinaryResources.GetDouble(251)
                .Cases(i).FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .Cases(i).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                .Cases(i).FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelStrip_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If

            ' In the four later cases the gravity wall flag reads key 0, and the four factors read
            ' CodeFifty, 247, 897 and 9 in that order.
            .Cases(i).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(i).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(i).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(i).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(i).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            'F3 - SEISMIC // HARD

            i = BinaryResources.GetInt(3)

            ' The index for this case comes from key 3. Apart from F_LP and F_LPfavor, its fields
            ' read the same keys as the previous seismic case.
            .Cases(i).Name = "3-SEISMIC+"
            .Cases(i).Description = "Hard Seismic Loads"

            ' The preset key 0 is the same one used for the previous case.
            Call SetAASHTOcaseFactors(.Cases(i), BinaryResources.GetInt(0), BinaryResources.GetInt(1) <> 0)

            .Cases(i).F_C = BinaryResources.GetDouble(9) : .Cases(i).F_Fr = BinaryResources.GetDouble(9) : .Cases(i).F_Su = BinaryResources.GetDouble(9)
            .Cases(i).F_EQ = BinaryResources.GetDouble(8)

            ' F_LP reads key 897 here, the first of the two fields where this case differs from
            ' the previous one.
            .Cases(i).F_LP = BinaryResources.GetDouble(897)
            .Cases(i).F_LV = BinaryResources.GetDouble(629)
            .Cases(i).F_ANCH_P = BinaryResources.GetDouble(845)
            .Cases(i).F_ANCH_T = BinaryResources.GetDouble(9)

            .Cases(i).F_Wall = BinaryResources.GetDouble(9) : .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9) : .Cases(i).F_gSTAB = BinaryResources.GetDouble(9)
            .Cases(i).F_RES = BinaryResources.GetDouble(250)

            .Cases(i).F_WaterDR = BinaryResources.GetDouble(9) : .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(9) : .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(9)

            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            ' F_LPfavor returns to key 9 here, the second difference from the previous case.
            .Cases(i).F_LPfavor = BinaryResources.GetDouble(9) : .Cases(i).F_LVfavor = BinaryResources.GetDouble(8)

            .Cases(i).UseWallFS = BinaryResources.GetInt(1) <> 0
            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .Cases(i).IsService = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_Qskin = BinaryResources.GetDouble(9)
            .Cases(i).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(i).F_QskinNailsTests = BinaryResources.GetDouble(4181)

            .Cases(i).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(9)

            .Cases(i).F_PL = BinaryResources.GetDouble(9) : .Cases(i).F_EksB = BinaryResources.GetDouble(9)
            .Cases(i).RcombPiles = BinaryResources.GetInt(1)
            .Cases(i).RcombHelical = BinaryResources.GetInt(3)

            .Cases(i).F_Slope = BinaryResources.GetDouble(9)

            .Cases(i).F_Bearing = BinaryResources.GetDouble(4182)

            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)

            .Cases(i).F_BearingMSE = BinaryResources.GetDouble(2747)

            .Cases(i).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(i).UseInSlope = BinaryResources.GetInt(1) <> 0

            .Cases(i).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_STR_NAILS = BinaryResources.GetDouble(9)

            .Cases(i).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_DriveActive = BinaryResources.GetDouble(83)
            .Cases(i).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_DriveAtRest = BinaryResources.GetDouble(897)

            .Cases(i).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(i).SlopeLinkCase = BinaryResources.GetInt(1)

            ' The slope requirement flag and minimums read the same keys as in the previous case.
            .Cases(i).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(i).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .Cases(i).DivideRatEnd = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(i).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            ' The same reinforcement test and keys again, so this block takes the same branch as
            ' the two before it.
            .Cases(i).UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            If .Cases(i).UseSoilReinf_FS = True Then
                .Cases(i).FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .Cases(i).FS_SteelStrip_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .Cases(i).FS_SteelGrid_Eq = BinaryResources.GetDouble(251)
                .Cases(i).FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .Cases(i).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                .Cases(i).FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelStrip_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If

            .Cases(i).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(i).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(i).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(i).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(i).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            'F4 - BANGKOK

            i = BinaryResources.GetInt(2)

            ' The index for this case comes from key 2. This is the only block that assigns its
            ' Description after the SetAASHTOcaseFactors call instead of before it.
            .Cases(i).Name = "4-BANGKOK"

            ' This case is seeded with key 3 rather than 0. Otherwise it reads the same keys as
            ' the hard seismic case, except for F_LV.
            Call SetAASHTOcaseFactors(.Cases(i), BinaryResources.GetInt(3), BinaryResources.GetInt(1) <> 0)

            .Cases(i).Description = "Bangkok - Calledor - LPILE Project (obsolute)"

            .Cases(i).F_C = BinaryResources.GetDouble(9) : .Cases(i).F_Fr = BinaryResources.GetDouble(9) : .Cases(i).F_Su = BinaryResources.GetDouble(9)
            .Cases(i).F_EQ = BinaryResources.GetDouble(8)

            .Cases(i).F_LP = BinaryResources.GetDouble(897)
            ' F_LV reads key 897 here instead of the 629 used in the two seismic cases.
            .Cases(i).F_LV = BinaryResources.GetDouble(897)
            .Cases(i).F_ANCH_P = BinaryResources.GetDouble(845)
            .Cases(i).F_ANCH_T = BinaryResources.GetDouble(9)

            .Cases(i).F_Wall = BinaryResources.GetDouble(9) : .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9) : .Cases(i).F_gSTAB = BinaryResources.GetDouble(9)
            .Cases(i).F_RES = BinaryResources.GetDouble(250)

            .Cases(i).F_WaterDR = BinaryResources.GetDouble(9) : .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(9) : .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(9)

            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_LPfavor = BinaryResources.GetDouble(9) : .Cases(i).F_LVfavor = BinaryResources.GetDouble(8)

            .Cases(i).UseWallFS = BinaryResources.GetInt(1) <> 0
            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .Cases(i).IsService = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_Qskin = BinaryResources.GetDouble(9)
            .Cases(i).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(i).F_QskinNailsTests = BinaryResources.GetDouble(4181)

            .Cases(i).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(9)

            .Cases(i).F_PL = BinaryResources.GetDouble(9) : .Cases(i).F_EksB = BinaryResources.GetDouble(9)
            ' FS_STR_SoilNailFacing is also written further down in this block from the same key
            ' 897.
            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(i).RcombPiles = BinaryResources.GetInt(1)
            .Cases(i).RcombHelical = BinaryResources.GetInt(3)

            .Cases(i).F_Slope = BinaryResources.GetDouble(9)

            .Cases(i).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)

            .Cases(i).F_BearingMSE = BinaryResources.GetDouble(2747)

            .Cases(i).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(i).UseInSlope = BinaryResources.GetInt(1) <> 0

            .Cases(i).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_STR_NAILS = BinaryResources.GetDouble(9)

            .Cases(i).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_DriveActive = BinaryResources.GetDouble(83)
            .Cases(i).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_DriveAtRest = BinaryResources.GetDouble(897)

            .Cases(i).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(i).SlopeLinkCase = BinaryResources.GetInt(1)

            ' The slope requirement flag and minimums match the other later cases: flag key 1,
            ' general key 9, condition keys 3.
            .Cases(i).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0

            .Cases(i).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(i).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .Cases(i).DivideRatEnd = BinaryResources.GetInt(1) <> 0

            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(i).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            ' This block uses the same reinforcement test and keys as the blocks above.
            .Cases(i).UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            If .Cases(i).UseSoilReinf_FS = True Then
                .Cases(i).FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .Cases(i).FS_SteelStrip_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .Cases(i).FS_SteelGrid_Eq = BinaryResources.GetDouble(251)
                .Cases(i).FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .Cases(i).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                .Cases(i).FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelStrip_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If

            .Cases(i).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(i).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(i).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(i).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(i).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            'F4 - custom case
            i = BinaryResources.GetInt(ExcavateCaseCode)

            ' The index for this case comes from ExcavateCaseCode, the key also given to
            ' ResetCases and GeneralCodeMode. i keeps this value after the block, and the final
            ' loop uses it as its upper bound.
            .Cases(i).Name = "4-CUSTOM"
            .Cases(i).Description = "User Defined Factors"

            ' This case is seeded with preset key CodeSeventeen, which also supplies its F_LV
            ' below.
            Call SetAASHTOcaseFactors(.Cases(i), BinaryResources.GetInt(CodeSeventeen), BinaryResources.GetInt(1) <> 0)

            .Cases(i).F_C = BinaryResources.GetDouble(9) : .Cases(i).F_Fr = BinaryResources.GetDouble(9) : .Cases(i).F_Su = BinaryResources.GetDouble(9)
            ' F_EQ reads key 9 here rather than the 8 used by the seismic and Bangkok cases.
            .Cases(i).F_EQ = BinaryResources.GetDouble(9)

            ' F_LP, F_RES, F_DriveEarth and FS_DriveActive all read key 9 in this case. These,
            ' with F_EQ and F_LV, are the fields where it differs from the hard seismic case.
            .Cases(i).F_LP = BinaryResources.GetDouble(9)
            .Cases(i).F_LV = BinaryResources.GetDouble(CodeSeventeen)
            .Cases(i).F_ANCH_P = BinaryResources.GetDouble(845)
            .Cases(i).F_ANCH_T = BinaryResources.GetDouble(9)

            .Cases(i).F_Wall = BinaryResources.GetDouble(9) : .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9) : .Cases(i).F_gSTAB = BinaryResources.GetDouble(9)
            .Cases(i).F_RES = BinaryResources.GetDouble(9)

            .Cases(i).F_WaterDR = BinaryResources.GetDouble(9) : .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(9) : .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(9)

            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(9)
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_LPfavor = BinaryResources.GetDouble(9) : .Cases(i).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(i).UseWallFS = BinaryResources.GetInt(1) <> 0
            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .Cases(i).IsService = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_Qskin = BinaryResources.GetDouble(9)
            .Cases(i).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(i).F_QskinNailsTests = BinaryResources.GetDouble(4181)

            .Cases(i).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(9)

            .Cases(i).F_PL = BinaryResources.GetDouble(9) : .Cases(i).F_EksB = BinaryResources.GetDouble(9)
            .Cases(i).RcombPiles = BinaryResources.GetInt(1)
            .Cases(i).RcombHelical = BinaryResources.GetInt(3)
            .Cases(i).F_Slope = BinaryResources.GetDouble(9)

            .Cases(i).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)

            .Cases(i).F_BearingMSE = BinaryResources.GetDouble(2747)

            .Cases(i).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(i).UseInSlope = BinaryResources.GetInt(1) <> 0

            .Cases(i).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_STR_NAILS = BinaryResources.GetDouble(9)

            .Cases(i).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
            ' FS_DriveActive reads key 9 here, while the seismic and Bangkok cases read 83;
            ' FS_DriveAtRest still reads 897.
            .Cases(i).FS_DriveActive = BinaryResources.GetDouble(9)
            .Cases(i).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_DriveAtRest = BinaryResources.GetDouble(897)

            .Cases(i).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(i).SlopeLinkCase = BinaryResources.GetInt(1)

            .Cases(i).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(i).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .Cases(i).DivideRatEnd = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(i).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            ' This block uses the same reinforcement test and keys as the other four.
            .Cases(i).UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            If .Cases(i).UseSoilReinf_FS = True Then
                .Cases(i).FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .Cases(i).FS_SteelStrip_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .Cases(i).FS_SteelGrid_Eq = BinaryResources.GetDouble(251)
                .Cases(i).FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .Cases(i).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                .Cases(i).FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelStrip_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_SteelGrid_Eq = BinaryResources.GetDouble(9)
                .Cases(i).FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .Cases(i).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If

            .Cases(i).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(i).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(i).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(i).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(i).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            'Apply AASHTO Extensions
            For k As Integer = BinaryResources.GetInt(1) To i Step BinaryResources.GetInt(0)
                ' The loop runs k from the value under key 1 up to i, the custom case index,
                ' stepping by the value under key 0. Each case it visits gets the same three
                ' extension settings. Because the loop runs after all five blocks, nothing above
                ' overwrites these fields, and cases outside the range keep whatever ResetCases
                ' left.
                .Cases(k).UseExtendedAASHTOdefinitions = BinaryResources.GetInt(0) <> 0
                .Cases(k).UseCustomAccidental = BinaryResources.GetInt(0) <> 0
                ' AccidentalFactor is read from key 155 whatever the value of the
                ' UseCustomAccidental flag just set.
                .Cases(k).AccidentalFactor = BinaryResources.GetDouble(155)
            Next

        End With
    End Sub

End Module
