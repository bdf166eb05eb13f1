' Fills a soil code set with one fixed family of design cases, numbered factors and flags, most of
' them read from the shared numeric tables in BinaryResources by entry number. It first resets and
' names the set, then sizes and seeds the pile resistance tables, sets up the reinforcement
' factors, and finally writes case after case into codeSet.Cases. The ig_SERVICE flag decides
' three things: how many cases ResetCases is asked for, whether each case below index 1 also gets
' SetAASHTOcaseFactors and its seven paired FS_ settings, and whether the last case is written at
' all. Each case block writes into codeSet.Cases(iIndex) only, so the blocks are independent apart
' from the shared iIndex variable and the shared resource entries. Because Option Compare Text is
' on, every string comparison in this file ignores case.
Option Compare Text

Partial Module SoilCodeDefaults

    ''' <summary>
    ''' codeSet must already hold a usable object, because its members are used straight away with
    ''' no check. Name and ig_SERVICE are optional, defaulting to an empty string and True, so a
    ''' call with only codeSet builds the full service layout under the default decoded name. Every
    ''' value is written unconditionally, so calling this again on the same set rebuilds it rather
    ''' than merging with what was there.
    ''' </summary>
    Public Sub Set_CALTRANS_2019_SEPARATE_WIND(ByRef codeSet As SoilCodeSet, Optional ByVal Name As String = "", Optional ig_SERVICE As Boolean = True)

        ' The integer given to ResetCases in each branch is the same resource value used as the
        ' index of the last case this method fills in that mode: GetInt(AashtoCaseCode) for the
        ' service layout and GetInt(FactorEl) otherwise. If either index changes, the matching
        ' ResetCases argument has to change with it, or the last case block would address a slot
        ' the reset did not plan for.
        If ig_SERVICE = True Then
            codeSet.ResetCases(BinaryResources.GetInt(AashtoCaseCode))
        Else
            codeSet.ResetCases(BinaryResources.GetInt(FactorEl))
        End If

        ' HasGeneralCodeMode is switched off, yet GeneralCodeMode is still given a value, so the
        ' stored mode is ready if the flag is later turned on.
        codeSet.HasGeneralCodeMode = False

        ' The mode number comes from the same resource entry that supplies the case index of the
        ' "CODE-CASE 3 - Service" block further down, so a change to ExcavateCaseCode moves both
        ' together.
        codeSet.GeneralCodeMode = BinaryResources.GetInt(ExcavateCaseCode)
        ' The default name is decoded first and the caller's name replaces it only when one is
        ' given. This way the set always gets a name, even when the argument is left out.
        codeSet.Name = TextDecoder.Decode("", 61000)
        ' In Visual Basic a Nothing string compares equal to "", so passing Nothing behaves like
        ' passing no name and keeps the decoded default. Option Compare Text has no effect on a
        ' test against the empty string.
        If Name <> "" Then codeSet.Name = Name

        ' The pile resistance table must be resized before SetDefaultServiceUSA writes into it.
        ' Swapping these two lines would hand the defaults a table of whatever size it had before,
        ' which may be too small for a three by three layout.
        codeSet.RedimPileResistanceCases(3, 3)
        ' The PileResistanceFactors object exists only for this one call and is not kept. Only its
        ' effect on codeSet.PileResistanceCases remains.
        Call New PileResistanceFactors(1).SetDefaultServiceUSA(codeSet.PileResistanceCases)

        ' The reinforcement factors are set up from codeSet.Reinforcements alone, before any case
        ' exists, so they do not depend on the case values written below.
        SetUpAASHTO_PileResistanceFactors_9TH_CALTRANS_2019_AMEDMENTS(codeSet.Reinforcements)

        ' IsActive6 is cleared in both modes. It is set once for the whole code set here, not per
        ' case.
        codeSet.IsActive6 = False
        ' iIndex is reused as the slot pointer for every block below. Each block sets it first and
        ' then writes only through codeSet.Cases(iIndex). A block moved without its assignment
        ' would silently overwrite whichever case came before it.
        Dim iIndex = 1

        ' Case 1 is written first and is the odd one out. Apart from the partial-factor fields, it
        ' is the only case with IsService False, the global multiplier on, all custom drive and
        ' gravity-wall flags on, slope requirements off, and no SetAASHTOcaseFactors call in
        ' either mode.
        codeSet.Cases(iIndex).Name = "CODE-CASE 1 - Service"
        codeSet.Cases(iIndex).Description = "LOAD GROUP Ia (LOAD FACTOR = 1.00)"
        ' Resource entry 9 supplies nearly every factor in every case. Editing that one entry
        ' changes all of them at once, while a field moved to another entry number changes only
        ' where it is assigned.
        codeSet.Cases(iIndex).F_C = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Fr = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Su = BinaryResources.GetDouble(9) '--- Su, Su/p
        ' F_EQ uses entry 8 here and in most cases. Only the last two blocks, for FactorEl and
        ' AashtoCaseCode, read F_EQ from entry 9.
        codeSet.Cases(iIndex).F_EQ = BinaryResources.GetDouble(8)
        codeSet.Cases(iIndex).F_LP = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_LV = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_ANCH_P = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_ANCH_T = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Wall = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_gDSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_gSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_RES = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_WaterDR = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_WaterRES = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgDST = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_DriveEarth = BinaryResources.GetDouble(9)
        ' Case 1 is the only case that sets UseGlobalMultiplierInParatie to True. Every later
        ' block sets it False.
        codeSet.Cases(iIndex).UseGlobalMultiplierInParatie = True
        codeSet.Cases(iIndex).F_LPfavor = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_LVfavor = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).UseWallFS = True

        codeSet.Cases(iIndex).AllowFSgeoUSER = False

        ' IsService is False only for this case. Every other block sets it True, including the
        ' ones whose names describe strength or maximum cases.
        codeSet.Cases(iIndex).IsService = False
        codeSet.Cases(iIndex).F_Qskin = BinaryResources.GetDouble(9)
        ' The nail skin factors here come from BearingFactorCode and entry 239. All later cases
        ' use entries 4180 and 4181 for the same two fields.
        codeSet.Cases(iIndex).F_QskinNails = BinaryResources.GetDouble(BearingFactorCode)
        codeSet.Cases(iIndex).F_QskinNailsTests = BinaryResources.GetDouble(239)

        codeSet.Cases(iIndex).F_CnailM = BinaryResources.GetDouble(9) '--- cNailm
        codeSet.Cases(iIndex).F_FrNailM = BinaryResources.GetDouble(9) '--- FrNailm
        codeSet.Cases(iIndex).F_SuNailM = BinaryResources.GetDouble(9) '--- SuNailm
        codeSet.Cases(iIndex).F_PL = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_EksB = BinaryResources.GetDouble(9)
        ' RcombPiles = 1 and RcombHelical = 3 are the same in all nine case blocks, so they act as
        ' constants of this code set rather than per-case choices.
        codeSet.Cases(iIndex).RcombPiles = 1
        codeSet.Cases(iIndex).RcombHelical = 3

        codeSet.Cases(iIndex).F_Slope = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_Bearing = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Sliding = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_BearingMSE = BinaryResources.GetDouble(9) '--- gMSE bearing

        ' UseOnlyInSlope is True in every block. UseInSlope is False only in case 1 and True in
        ' all the others.
        codeSet.Cases(iIndex).UseOnlyInSlope = True

        codeSet.Cases(iIndex).UseInSlope = False

        codeSet.Cases(iIndex).UseFS_STR_Nails = False

        ' FS_STR_NAILS is stored even though UseFS_STR_Nails was just set False, so the value is
        ' already there if the flag is switched on later. It reads from BearingFactorCode, like
        ' F_QskinNails above.
        codeSet.Cases(iIndex).FS_STR_NAILS = BinaryResources.GetDouble(BearingFactorCode)
        ' Only case 1 turns on the custom active and at-rest drive factors, both from entry 9. The
        ' later cases turn both flags off but still store values, from entries 83 and 897 in most
        ' blocks and 9 in the last two.
        codeSet.Cases(iIndex).UseCustomFS_DriveActive = True
        codeSet.Cases(iIndex).FS_DriveActive = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).UseCustomFS_DriveAtRest = True
        codeSet.Cases(iIndex).FS_DriveAtRest = BinaryResources.GetDouble(9)

        ' Every case links to slope case 1 with LinkCaseToSpecificSlopeCase True, including case 1
        ' itself.
        codeSet.Cases(iIndex).LinkCaseToSpecificSlopeCase = True
        codeSet.Cases(iIndex).SlopeLinkCase = 1

        ' The minimum slope safety values are filled in even though HasFSslopeRequirements is
        ' False for this case. Only case 1 draws them from six different entries; every later case
        ' sets the flag True and uses entry 9 for the general value and entry 3 for the other
        ' five.
        codeSet.Cases(iIndex).HasFSslopeRequirements = False
        codeSet.Cases(iIndex).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(ExcavateSlopeCode)
        ' Only these two minima are rounded, to two decimals with Math.Round's default
        ' round-half-to-even rule. For example, a stored 1.125 would become 1.12, not 1.13. The
        ' other minima keep full precision.
        codeSet.Cases(iIndex).FS_SlopeMinRequired_2Temporary = Math.Round(BinaryResources.GetDouble(447), 2)      'IN SLOPE  - temporary embankment
        codeSet.Cases(iIndex).FS_SlopeMinRequired_3Permanent = Math.Round(BinaryResources.GetDouble(2747), 2)    'IN SLOPE  - PERMANENT slope
        ' Both extreme-event minima of case 1 share entry 102, so they cannot differ unless one of
        ' them is pointed at another entry.
        codeSet.Cases(iIndex).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(102)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(102)
        ' DivideRatEnd is True in all nine blocks.
        codeSet.Cases(iIndex).DivideRatEnd = True

        ' The facing pair reads entries 897 and 83 with its use flag off. All blocks store the
        ' same pair with the flag off, so changing either entry affects every case.
        codeSet.Cases(iIndex).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseFS_STR_SoinNailFacing = False
        codeSet.Cases(iIndex).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        codeSet.Cases(iIndex).UseSoilReinf_FS = False
        If codeSet.Cases(iIndex).UseSoilReinf_FS Then
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(234) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(251) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(247) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode) 'Case 2
        Else
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
        End If
        ' Case 1 is the only case that turns the custom gravity-wall factors on, with all four
        ' from entry 9. The other blocks turn them off and store entries CodeFifty, 247, 897 and
        ' 9.
        codeSet.Cases(iIndex).UseCustomGravityWallFactors = True
        codeSet.Cases(iIndex).F_gWall_Bearing = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_gWall_Sliding = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_gBackFill_Bearing = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_gBackFill_Sliding = BinaryResources.GetDouble(9)


        ' Slot 0 is filled after slot 1. The order of the blocks does not matter as long as each
        ' index is distinct, since no block reads another's values.
        iIndex = 0
        codeSet.Cases(iIndex).Name = "CODE-CASE 1 AASHTO 0-Construction Excavation"
        codeSet.Cases(iIndex).Description = "LOAD GROUP Ia (LOAD FACTOR = 1.00)"
        codeSet.Cases(iIndex).F_C = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Fr = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Su = BinaryResources.GetDouble(9) '--- Su, Su/p
        codeSet.Cases(iIndex).F_EQ = BinaryResources.GetDouble(8)

        codeSet.Cases(iIndex).F_LP = BinaryResources.GetDouble(9)
        ' Case 0 differs from case 1 in live load and anchor factors, read from entries 629 and
        ' 845 instead of 9. Entry 845 for F_ANCH_P is shared by every case after this one.
        codeSet.Cases(iIndex).F_LV = BinaryResources.GetDouble(629)
        codeSet.Cases(iIndex).F_ANCH_P = BinaryResources.GetDouble(845)
        codeSet.Cases(iIndex).F_ANCH_T = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Wall = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_gDSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_gSTAB = BinaryResources.GetDouble(9)
        ' Entry 250 for F_RES, and 897 for F_DriveEarth below, are shared by cases 0, 3, 2 and the
        ' three resource-indexed cases that follow. The last two blocks go back to entry 9 for
        ' both.
        codeSet.Cases(iIndex).F_RES = BinaryResources.GetDouble(250)
        codeSet.Cases(iIndex).F_WaterDR = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_WaterRES = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgDST = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_DriveEarth = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseGlobalMultiplierInParatie = False
        ' Case 0 is the only case reading F_LPfavor from entry 247. Cases 3 onward use entry 9,
        ' and F_LVfavor stays on entry 8 in every case except case 1.
        codeSet.Cases(iIndex).F_LPfavor = BinaryResources.GetDouble(247)
        codeSet.Cases(iIndex).F_LVfavor = BinaryResources.GetDouble(8)

        codeSet.Cases(iIndex).UseWallFS = True

        codeSet.Cases(iIndex).AllowFSgeoUSER = False

        ' From here on every case is flagged IsService True and uses the same nail skin entries,
        ' 4180 and 4181.
        codeSet.Cases(iIndex).IsService = True
        codeSet.Cases(iIndex).F_Qskin = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_QskinNails = BinaryResources.GetDouble(4180)
        codeSet.Cases(iIndex).F_QskinNailsTests = BinaryResources.GetDouble(4181)

        codeSet.Cases(iIndex).F_CnailM = BinaryResources.GetDouble(9) '--- cNailm
        codeSet.Cases(iIndex).F_FrNailM = BinaryResources.GetDouble(9) '--- FrNailm
        codeSet.Cases(iIndex).F_SuNailM = BinaryResources.GetDouble(9) '--- SuNailm
        codeSet.Cases(iIndex).F_PL = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_EksB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).RcombPiles = 1
        codeSet.Cases(iIndex).RcombHelical = 3

        codeSet.Cases(iIndex).F_Slope = BinaryResources.GetDouble(9)

        ' Entry 4182 for F_Bearing and entry 2747 for F_BearingMSE are used by every case except
        ' case 1, which uses 9 for both. Entry 2747 also feeds, rounded, case 1's permanent slope
        ' minimum.
        codeSet.Cases(iIndex).F_Bearing = BinaryResources.GetDouble(4182)
        codeSet.Cases(iIndex).F_Sliding = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_BearingMSE = BinaryResources.GetDouble(2747) '--- gMSE bearing

        codeSet.Cases(iIndex).UseOnlyInSlope = True
        ' Case 0 allows itself both in slope checks and elsewhere, unlike case 1, which is
        ' restricted to UseOnlyInSlope with UseInSlope False.
        codeSet.Cases(iIndex).UseInSlope = True

        codeSet.Cases(iIndex).UseFS_STR_Nails = True

        codeSet.Cases(iIndex).FS_STR_NAILS = BinaryResources.GetDouble(9)

        ' The custom drive flags are off, so the stored factors here only take effect if a caller
        ' turns the flags on.
        codeSet.Cases(iIndex).UseCustomFS_DriveActive = False
        codeSet.Cases(iIndex).FS_DriveActive = BinaryResources.GetDouble(83)
        codeSet.Cases(iIndex).UseCustomFS_DriveAtRest = False
        codeSet.Cases(iIndex).FS_DriveAtRest = BinaryResources.GetDouble(897)

        codeSet.Cases(iIndex).LinkCaseToSpecificSlopeCase = True
        codeSet.Cases(iIndex).SlopeLinkCase = 1

        ' With the requirements switched on, the general minimum comes from entry 9 and every
        ' specific minimum from the single entry 3. A change to entry 3 therefore moves all five
        ' specific limits, in every case after case 1, together.
        codeSet.Cases(iIndex).HasFSslopeRequirements = True
        codeSet.Cases(iIndex).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).DivideRatEnd = True

        codeSet.Cases(iIndex).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseFS_STR_SoinNailFacing = False
        codeSet.Cases(iIndex).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        codeSet.Cases(iIndex).UseSoilReinf_FS = False
        If codeSet.Cases(iIndex).UseSoilReinf_FS Then
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(234) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(251) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(247) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode) 'Case 2
        Else
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
        End If
        ' The gravity-wall factors are stored with the custom flag off. CodeFifty, 247, 897 and 9
        ' are the same four entries in every case after case 1.
        codeSet.Cases(iIndex).UseCustomGravityWallFactors = False
        codeSet.Cases(iIndex).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
        codeSet.Cases(iIndex).F_gWall_Sliding = BinaryResources.GetDouble(247)
        codeSet.Cases(iIndex).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

        ' The service-only step runs only when ig_SERVICE is True. With ig_SERVICE False this case
        ' keeps just the plain factors above: no extended-definition flag is set,
        ' SetAASHTOcaseFactors is not called and no FS_ pair is written.
        If ig_SERVICE = True Then
            codeSet.Cases(iIndex).UseExtendedAASHTOdefinitions = False
            ' The extended-definition flag is cleared before SetAASHTOcaseFactors runs. The FS_
            ' pair assignments come after the call, so if the call writes any of those seven
            ' fields, the values written here replace them.
            SetAASHTOcaseFactors(codeSet.Cases(iIndex), 0, True)
            ' Each SetValues call stores a pair of resource values. Most pairs in this method are
            ' (9, 8) or (8, 8), so entries 8 and 9 dominate the service settings just as they
            ' dominate the factors.
            codeSet.Cases(iIndex).FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            ' FS_TU is the only pair taking both entries from named keys. ExcavateSlopeCode and
            ' CodeSeventeen are also used elsewhere as GetDouble and GetInt keys, so they tie this
            ' pair to several other fields.
            codeSet.Cases(iIndex).FS_TU.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(CodeSeventeen))
            codeSet.Cases(iIndex).FS_TG.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_SE.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))  '--- sigma_p
            codeSet.Cases(iIndex).FS_FR.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
        End If


        ' Slot 3 is written before slot 2. Its factors match case 0 except F_LP, which reads entry
        ' 897 instead of 9, and F_LPfavor, which reads entry 9 instead of 247.
        iIndex = 3
        codeSet.Cases(iIndex).Name = "CODE-CASE 3  - Load Combination II - Strength"
        codeSet.Cases(iIndex).Description = "LOAD GROUP II (LOAD FACTOR = 1.35/0.9)"
        codeSet.Cases(iIndex).F_C = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Fr = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Su = BinaryResources.GetDouble(9) '--- Su, Su/p
        codeSet.Cases(iIndex).F_EQ = BinaryResources.GetDouble(8)

        ' F_LP moves to entry 897 here and stays there for every case up to the FactorEl block,
        ' which goes back to entry 9.
        codeSet.Cases(iIndex).F_LP = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).F_LV = BinaryResources.GetDouble(629)
        codeSet.Cases(iIndex).F_ANCH_P = BinaryResources.GetDouble(845)
        codeSet.Cases(iIndex).F_ANCH_T = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Wall = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_gDSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_gSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_RES = BinaryResources.GetDouble(250)
        codeSet.Cases(iIndex).F_WaterDR = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_WaterRES = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgDST = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_DriveEarth = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseGlobalMultiplierInParatie = False
        ' From this case on, F_LPfavor reads entry 9 in every block.
        codeSet.Cases(iIndex).F_LPfavor = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_LVfavor = BinaryResources.GetDouble(8)

        codeSet.Cases(iIndex).UseWallFS = True

        codeSet.Cases(iIndex).AllowFSgeoUSER = False

        codeSet.Cases(iIndex).IsService = True
        codeSet.Cases(iIndex).F_Qskin = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_QskinNails = BinaryResources.GetDouble(4180)
        codeSet.Cases(iIndex).F_QskinNailsTests = BinaryResources.GetDouble(4181)

        codeSet.Cases(iIndex).F_CnailM = BinaryResources.GetDouble(9) '--- cNailm
        codeSet.Cases(iIndex).F_FrNailM = BinaryResources.GetDouble(9) '--- FrNailm
        codeSet.Cases(iIndex).F_SuNailM = BinaryResources.GetDouble(9) '--- SuNailm
        codeSet.Cases(iIndex).F_PL = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_EksB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).RcombPiles = 1
        codeSet.Cases(iIndex).RcombHelical = 3

        codeSet.Cases(iIndex).F_Slope = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_Bearing = BinaryResources.GetDouble(4182)
        codeSet.Cases(iIndex).F_Sliding = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_BearingMSE = BinaryResources.GetDouble(2747) '--- gMSE bearing

        codeSet.Cases(iIndex).UseOnlyInSlope = True
        codeSet.Cases(iIndex).UseInSlope = True

        codeSet.Cases(iIndex).UseFS_STR_Nails = True

        codeSet.Cases(iIndex).FS_STR_NAILS = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).UseCustomFS_DriveActive = False
        codeSet.Cases(iIndex).FS_DriveActive = BinaryResources.GetDouble(83)
        codeSet.Cases(iIndex).UseCustomFS_DriveAtRest = False
        codeSet.Cases(iIndex).FS_DriveAtRest = BinaryResources.GetDouble(897)

        codeSet.Cases(iIndex).LinkCaseToSpecificSlopeCase = True
        codeSet.Cases(iIndex).SlopeLinkCase = 1

        codeSet.Cases(iIndex).HasFSslopeRequirements = True
        codeSet.Cases(iIndex).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).DivideRatEnd = True

        codeSet.Cases(iIndex).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseFS_STR_SoinNailFacing = False
        codeSet.Cases(iIndex).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        codeSet.Cases(iIndex).UseSoilReinf_FS = False
        If codeSet.Cases(iIndex).UseSoilReinf_FS Then
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(234) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(251) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(247) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode) 'Case 2
        Else
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
        End If
        codeSet.Cases(iIndex).UseCustomGravityWallFactors = False
        codeSet.Cases(iIndex).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
        codeSet.Cases(iIndex).F_gWall_Sliding = BinaryResources.GetDouble(247)
        codeSet.Cases(iIndex).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

        If ig_SERVICE = True Then
            codeSet.Cases(iIndex).UseExtendedAASHTOdefinitions = False
            ' This case passes 0 to SetAASHTOcaseFactors, the same argument as case 0, and then
            ' writes the same seven pairs as case 0.
            SetAASHTOcaseFactors(codeSet.Cases(iIndex), 0, True)
            codeSet.Cases(iIndex).FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_TU.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(CodeSeventeen))
            codeSet.Cases(iIndex).FS_TG.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_SE.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))  '--- sigma_p
            codeSet.Cases(iIndex).FS_FR.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
        End If


        ' Slot 2 matches slot 3 except that F_LV reads entry 897 instead of 629, and
        ' SetAASHTOcaseFactors gets 3 instead of 0.
        iIndex = 2
        codeSet.Cases(iIndex).Name = "CODE-CASE 4 - Strength Load-Group II "
        codeSet.Cases(iIndex).Description = "LOAD GROUP II (LOAD FACTOR = 1.35/0.9)"
        codeSet.Cases(iIndex).F_C = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Fr = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Su = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_EQ = BinaryResources.GetDouble(8)
        codeSet.Cases(iIndex).F_LP = BinaryResources.GetDouble(897)
        ' Entry 897 now drives both F_LP and F_LV for this case. Only this case and the
        ' CodeSeventeen case share that combination.
        codeSet.Cases(iIndex).F_LV = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).F_ANCH_P = BinaryResources.GetDouble(845)

        codeSet.Cases(iIndex).F_ANCH_T = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Wall = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_gDSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_gSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_RES = BinaryResources.GetDouble(250)
        codeSet.Cases(iIndex).F_WaterDR = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_WaterRES = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgDST = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_DriveEarth = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseGlobalMultiplierInParatie = False
        codeSet.Cases(iIndex).F_LPfavor = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_LVfavor = BinaryResources.GetDouble(8)

        codeSet.Cases(iIndex).UseWallFS = True

        codeSet.Cases(iIndex).AllowFSgeoUSER = False

        codeSet.Cases(iIndex).IsService = True
        codeSet.Cases(iIndex).F_Qskin = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_QskinNails = BinaryResources.GetDouble(4180)
        codeSet.Cases(iIndex).F_QskinNailsTests = BinaryResources.GetDouble(4181)

        codeSet.Cases(iIndex).F_CnailM = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_FrNailM = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_SuNailM = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_PL = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_EksB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).RcombPiles = 1
        codeSet.Cases(iIndex).RcombHelical = 3

        codeSet.Cases(iIndex).F_Slope = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_Bearing = BinaryResources.GetDouble(4182)
        codeSet.Cases(iIndex).F_Sliding = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_BearingMSE = BinaryResources.GetDouble(2747) '--- gMSE bearing

        codeSet.Cases(iIndex).UseOnlyInSlope = True
        codeSet.Cases(iIndex).UseInSlope = True

        codeSet.Cases(iIndex).UseFS_STR_Nails = True
        codeSet.Cases(iIndex).FS_STR_NAILS = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).UseCustomFS_DriveActive = False
        codeSet.Cases(iIndex).FS_DriveActive = BinaryResources.GetDouble(83)
        codeSet.Cases(iIndex).UseCustomFS_DriveAtRest = False
        codeSet.Cases(iIndex).FS_DriveAtRest = BinaryResources.GetDouble(897)

        codeSet.Cases(iIndex).LinkCaseToSpecificSlopeCase = True
        codeSet.Cases(iIndex).SlopeLinkCase = 1

        codeSet.Cases(iIndex).HasFSslopeRequirements = True
        codeSet.Cases(iIndex).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).DivideRatEnd = True

        codeSet.Cases(iIndex).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseFS_STR_SoinNailFacing = False
        codeSet.Cases(iIndex).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        codeSet.Cases(iIndex).UseSoilReinf_FS = False
        If codeSet.Cases(iIndex).UseSoilReinf_FS Then
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(234) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(251) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(247) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode) 'Case 2
        Else
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
        End If
        codeSet.Cases(iIndex).UseCustomGravityWallFactors = False
        codeSet.Cases(iIndex).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
        codeSet.Cases(iIndex).F_gWall_Sliding = BinaryResources.GetDouble(247)
        codeSet.Cases(iIndex).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

        If ig_SERVICE = True Then
            codeSet.Cases(iIndex).UseExtendedAASHTOdefinitions = False
            ' The argument 3 equals the slot index filled just before this block. The later
            ' resource-indexed blocks follow the same pattern, each passing the index of the block
            ' written before it.
            SetAASHTOcaseFactors(codeSet.Cases(iIndex), 3, True)
            codeSet.Cases(iIndex).FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_TU.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(CodeSeventeen))
            codeSet.Cases(iIndex).FS_TG.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_SE.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))  '--- sigma_p
            codeSet.Cases(iIndex).FS_FR.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).Name = "CODE-CASE 4 - Strength Load-Group II "
        End If


        ' From here the slot index comes from resource integers rather than literals. Each block
        ' overwrites anything an earlier block wrote at the same index, so these integers must
        ' differ from each other and from 0 to 3 for all nine cases to survive, and each must be a
        ' valid slot after ResetCases.
        iIndex = BinaryResources.GetInt(ExcavateCaseCode)
        codeSet.Cases(iIndex).Name = "CODE-CASE 3 - Service"
        codeSet.Cases(iIndex).Description = "LOAD GROUP Ia(Load factor=1)"
        codeSet.Cases(iIndex).F_C = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Fr = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Su = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_EQ = BinaryResources.GetDouble(8)
        codeSet.Cases(iIndex).F_LP = BinaryResources.GetDouble(897)
        ' F_LV reads entry 8 here and in the FactorDdrag case, with F_LP still on entry 897.
        codeSet.Cases(iIndex).F_LV = BinaryResources.GetDouble(8)
        codeSet.Cases(iIndex).F_ANCH_P = BinaryResources.GetDouble(845)
        codeSet.Cases(iIndex).F_ANCH_T = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Wall = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_gDSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_gSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_RES = BinaryResources.GetDouble(250)
        codeSet.Cases(iIndex).F_WaterDR = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_WaterRES = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgDST = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_DriveEarth = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseGlobalMultiplierInParatie = False
        codeSet.Cases(iIndex).F_LPfavor = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_LVfavor = BinaryResources.GetDouble(8)

        codeSet.Cases(iIndex).UseWallFS = True

        codeSet.Cases(iIndex).AllowFSgeoUSER = False

        codeSet.Cases(iIndex).IsService = True
        codeSet.Cases(iIndex).F_Qskin = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_QskinNails = BinaryResources.GetDouble(4180)
        codeSet.Cases(iIndex).F_QskinNailsTests = BinaryResources.GetDouble(4181)

        codeSet.Cases(iIndex).F_CnailM = BinaryResources.GetDouble(9) '--- cNailm
        codeSet.Cases(iIndex).F_FrNailM = BinaryResources.GetDouble(9) '--- FrNailm
        codeSet.Cases(iIndex).F_SuNailM = BinaryResources.GetDouble(9) '--- SuNailm
        codeSet.Cases(iIndex).F_PL = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_EksB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).RcombPiles = 1
        codeSet.Cases(iIndex).RcombHelical = 3

        codeSet.Cases(iIndex).F_Slope = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_Bearing = BinaryResources.GetDouble(4182)
        codeSet.Cases(iIndex).F_Sliding = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_BearingMSE = BinaryResources.GetDouble(2747) '--- gMSE bearing

        codeSet.Cases(iIndex).UseOnlyInSlope = True
        codeSet.Cases(iIndex).UseInSlope = True

        codeSet.Cases(iIndex).UseFS_STR_Nails = True
        codeSet.Cases(iIndex).FS_STR_NAILS = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).UseCustomFS_DriveActive = False
        codeSet.Cases(iIndex).FS_DriveActive = BinaryResources.GetDouble(83)
        codeSet.Cases(iIndex).UseCustomFS_DriveAtRest = False
        codeSet.Cases(iIndex).FS_DriveAtRest = BinaryResources.GetDouble(897)

        codeSet.Cases(iIndex).LinkCaseToSpecificSlopeCase = True
        codeSet.Cases(iIndex).SlopeLinkCase = 1

        codeSet.Cases(iIndex).HasFSslopeRequirements = True
        codeSet.Cases(iIndex).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).DivideRatEnd = True

        codeSet.Cases(iIndex).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseFS_STR_SoinNailFacing = False
        codeSet.Cases(iIndex).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        codeSet.Cases(iIndex).UseSoilReinf_FS = False
        If codeSet.Cases(iIndex).UseSoilReinf_FS Then
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(234) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(251) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(247) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode) 'Case 2
        Else
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
        End If
        codeSet.Cases(iIndex).UseCustomGravityWallFactors = False
        codeSet.Cases(iIndex).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
        codeSet.Cases(iIndex).F_gWall_Sliding = BinaryResources.GetDouble(247)
        codeSet.Cases(iIndex).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

        If ig_SERVICE = True Then
            codeSet.Cases(iIndex).UseExtendedAASHTOdefinitions = False
            ' The argument 2 matches the slot filled just before this block. The name reassignment
            ' at the end of this service step writes the same text as the top of the block.
            SetAASHTOcaseFactors(codeSet.Cases(iIndex), 2, True)
            codeSet.Cases(iIndex).FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            ' This case's FS_WS pair is (9, 8), while cases 0, 3 and 2 used (8, 8), so this is one
            ' of the few places where the service pairs differ between cases.
            codeSet.Cases(iIndex).FS_WS.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_FR.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_TU.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(CodeSeventeen))
            codeSet.Cases(iIndex).FS_TG.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_SE.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))  '--- sigma_p
            codeSet.Cases(iIndex).Name = "CODE-CASE 3 - Service"
        End If


        ' The slot index comes from the FactorDdrag resource. The description repeats the load
        ' group II text of slots 3 and 2, but the factors match the ExcavateCaseCode block.
        iIndex = BinaryResources.GetInt(FactorDdrag)
        codeSet.Cases(iIndex).Name = "CODE-CASE 5 - Service"
        codeSet.Cases(iIndex).Description = "LOAD GROUP II (LOAD FACTOR = 1.35/0.9)"
        codeSet.Cases(iIndex).F_C = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Fr = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Su = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_EQ = BinaryResources.GetDouble(8)
        codeSet.Cases(iIndex).F_LP = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).F_LV = BinaryResources.GetDouble(8)
        codeSet.Cases(iIndex).F_ANCH_P = BinaryResources.GetDouble(845)
        codeSet.Cases(iIndex).F_ANCH_T = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Wall = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_gDSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_gSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_RES = BinaryResources.GetDouble(250)
        codeSet.Cases(iIndex).F_WaterDR = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_WaterRES = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgDST = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_DriveEarth = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseGlobalMultiplierInParatie = False
        codeSet.Cases(iIndex).F_LPfavor = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_LVfavor = BinaryResources.GetDouble(8)

        codeSet.Cases(iIndex).UseWallFS = True

        codeSet.Cases(iIndex).AllowFSgeoUSER = False

        codeSet.Cases(iIndex).IsService = True
        codeSet.Cases(iIndex).F_Qskin = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_QskinNails = BinaryResources.GetDouble(4180)
        codeSet.Cases(iIndex).F_QskinNailsTests = BinaryResources.GetDouble(4181)

        codeSet.Cases(iIndex).F_CnailM = BinaryResources.GetDouble(9) '--- cNailm
        codeSet.Cases(iIndex).F_FrNailM = BinaryResources.GetDouble(9) '--- FrNailm
        codeSet.Cases(iIndex).F_SuNailM = BinaryResources.GetDouble(9) '--- SuNailm
        codeSet.Cases(iIndex).F_PL = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_EksB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).RcombPiles = 1
        codeSet.Cases(iIndex).RcombHelical = 3

        codeSet.Cases(iIndex).F_Slope = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_Bearing = BinaryResources.GetDouble(4182)
        codeSet.Cases(iIndex).F_Sliding = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_BearingMSE = BinaryResources.GetDouble(2747) '--- gMSE bearing

        codeSet.Cases(iIndex).UseOnlyInSlope = True
        codeSet.Cases(iIndex).UseInSlope = True

        codeSet.Cases(iIndex).UseFS_STR_Nails = True
        codeSet.Cases(iIndex).FS_STR_NAILS = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).UseCustomFS_DriveActive = False
        codeSet.Cases(iIndex).FS_DriveActive = BinaryResources.GetDouble(83)
        codeSet.Cases(iIndex).UseCustomFS_DriveAtRest = False
        codeSet.Cases(iIndex).FS_DriveAtRest = BinaryResources.GetDouble(897)

        codeSet.Cases(iIndex).LinkCaseToSpecificSlopeCase = True
        codeSet.Cases(iIndex).SlopeLinkCase = 1

        codeSet.Cases(iIndex).HasFSslopeRequirements = True
        codeSet.Cases(iIndex).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).DivideRatEnd = True

        codeSet.Cases(iIndex).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseFS_STR_SoinNailFacing = False
        codeSet.Cases(iIndex).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        codeSet.Cases(iIndex).UseSoilReinf_FS = False
        If codeSet.Cases(iIndex).UseSoilReinf_FS Then
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(234) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(251) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(247) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode) 'Case 2
        Else
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
        End If
        codeSet.Cases(iIndex).UseCustomGravityWallFactors = False
        codeSet.Cases(iIndex).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
        codeSet.Cases(iIndex).F_gWall_Sliding = BinaryResources.GetDouble(247)
        codeSet.Cases(iIndex).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

        If ig_SERVICE = True Then
            codeSet.Cases(iIndex).UseExtendedAASHTOdefinitions = False
            ' The argument is read with GetInt(ExcavateCaseCode), the same value that chose the
            ' previous block's slot, so the chain of previous indices continues through resource
            ' values.
            SetAASHTOcaseFactors(codeSet.Cases(iIndex), BinaryResources.GetInt(ExcavateCaseCode), True)
            codeSet.Cases(iIndex).FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_FR.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_TU.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(CodeSeventeen))
            ' In this case FS_TG and FS_SE both take (8, 8) instead of the (9, 8) used in the
            ' earlier cases. FS_TU still uses the ExcavateSlopeCode and CodeSeventeen pair.
            codeSet.Cases(iIndex).FS_TG.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_SE.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))  '--- sigma_p
        End If


        ' The slot index comes from GetInt(CodeSeventeen). The same key is read with GetDouble for
        ' the second value of every FS_TU pair and for F_LV in the last two cases.
        iIndex = BinaryResources.GetInt(CodeSeventeen)
        codeSet.Cases(iIndex).Name = "CODE-CASE 3 - Extreme Service - Extreme Event I  (EQ++)"
        codeSet.Cases(iIndex).Description = "LOAD GROUP VII (LOAD FACTOR = 1.0)-service"
        codeSet.Cases(iIndex).F_C = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Fr = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Su = BinaryResources.GetDouble(9) '--- Su, Su/p
        codeSet.Cases(iIndex).F_EQ = BinaryResources.GetDouble(8)
        codeSet.Cases(iIndex).F_LP = BinaryResources.GetDouble(897)
        ' Like slot 2, this case reads both F_LP and F_LV from entry 897.
        codeSet.Cases(iIndex).F_LV = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).F_ANCH_P = BinaryResources.GetDouble(845)
        codeSet.Cases(iIndex).F_ANCH_T = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Wall = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_gDSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_gSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_RES = BinaryResources.GetDouble(250)
        codeSet.Cases(iIndex).F_WaterDR = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_WaterRES = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgDST = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_DriveEarth = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseGlobalMultiplierInParatie = False
        codeSet.Cases(iIndex).F_LPfavor = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_LVfavor = BinaryResources.GetDouble(8)

        codeSet.Cases(iIndex).UseWallFS = True

        codeSet.Cases(iIndex).AllowFSgeoUSER = False

        codeSet.Cases(iIndex).IsService = True
        codeSet.Cases(iIndex).F_Qskin = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_QskinNails = BinaryResources.GetDouble(4180)
        codeSet.Cases(iIndex).F_QskinNailsTests = BinaryResources.GetDouble(4181)

        codeSet.Cases(iIndex).F_CnailM = BinaryResources.GetDouble(9) '--- cNailm
        codeSet.Cases(iIndex).F_FrNailM = BinaryResources.GetDouble(9) '--- FrNailm
        codeSet.Cases(iIndex).F_SuNailM = BinaryResources.GetDouble(9) '--- SuNailm
        codeSet.Cases(iIndex).F_PL = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_EksB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).RcombPiles = 1
        codeSet.Cases(iIndex).RcombHelical = 3

        codeSet.Cases(iIndex).F_Slope = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_Bearing = BinaryResources.GetDouble(4182)
        codeSet.Cases(iIndex).F_Sliding = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_BearingMSE = BinaryResources.GetDouble(2747) '--- gMSE bearing

        codeSet.Cases(iIndex).UseOnlyInSlope = True
        codeSet.Cases(iIndex).UseInSlope = True

        codeSet.Cases(iIndex).UseFS_STR_Nails = True
        codeSet.Cases(iIndex).FS_STR_NAILS = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).UseCustomFS_DriveActive = False
        codeSet.Cases(iIndex).FS_DriveActive = BinaryResources.GetDouble(83)
        codeSet.Cases(iIndex).UseCustomFS_DriveAtRest = False
        codeSet.Cases(iIndex).FS_DriveAtRest = BinaryResources.GetDouble(897)

        codeSet.Cases(iIndex).LinkCaseToSpecificSlopeCase = True
        codeSet.Cases(iIndex).SlopeLinkCase = 1

        codeSet.Cases(iIndex).HasFSslopeRequirements = True
        codeSet.Cases(iIndex).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).DivideRatEnd = True

        codeSet.Cases(iIndex).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseFS_STR_SoinNailFacing = False
        codeSet.Cases(iIndex).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        codeSet.Cases(iIndex).UseSoilReinf_FS = False
        If codeSet.Cases(iIndex).UseSoilReinf_FS Then
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(234) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(251) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(247) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode) 'Case 2
        Else
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
        End If
        codeSet.Cases(iIndex).UseCustomGravityWallFactors = False
        codeSet.Cases(iIndex).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
        codeSet.Cases(iIndex).F_gWall_Sliding = BinaryResources.GetDouble(247)
        codeSet.Cases(iIndex).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

        If ig_SERVICE = True Then
            codeSet.Cases(iIndex).UseExtendedAASHTOdefinitions = False
            ' The argument is the FactorDdrag index, the slot filled just before this block,
            ' keeping the previous-index chain.
            SetAASHTOcaseFactors(codeSet.Cases(iIndex), BinaryResources.GetInt(FactorDdrag), True)
            codeSet.Cases(iIndex).FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_WS.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            ' This case is the only one where all seven service pairs start from entry 9, apart
            ' from FS_TU. Even FS_WL, which is (8, 8) elsewhere, is (9, 8) here.
            codeSet.Cases(iIndex).FS_WL.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_FR.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_TU.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(CodeSeventeen))
            codeSet.Cases(iIndex).FS_TG.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_SE.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))  '--- sigma_p
        End If


        ' The slot index comes from FactorEl. This is also the count given to ResetCases when
        ' ig_SERVICE is False, which makes this the last case written in that mode.
        iIndex = BinaryResources.GetInt(FactorEl)
        codeSet.Cases(iIndex).Name = "CODE-CASE 4 - Maximum"
        codeSet.Cases(iIndex).Description = "LOAD GROUP Ia(Load factor=1)"
        codeSet.Cases(iIndex).F_C = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Fr = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Su = BinaryResources.GetDouble(9)
        ' F_EQ switches from entry 8 to entry 9 here. The AashtoCaseCode block repeats this
        ' choice.
        codeSet.Cases(iIndex).F_EQ = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_LP = BinaryResources.GetDouble(9)
        ' F_LV is read with GetDouble(CodeSeventeen), so this factor depends on the same key that
        ' fixes the previous block's slot and the FS_TU second values.
        codeSet.Cases(iIndex).F_LV = BinaryResources.GetDouble(CodeSeventeen)
        codeSet.Cases(iIndex).F_ANCH_P = BinaryResources.GetDouble(845)
        codeSet.Cases(iIndex).F_ANCH_T = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_Wall = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_gDSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_gSTAB = BinaryResources.GetDouble(9)
        ' F_RES and F_DriveEarth go back to entry 9, and F_LP to entry 9, so this case's factors
        ' are closer to case 1 than to the cases in between.
        codeSet.Cases(iIndex).F_RES = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_WaterDR = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_WaterRES = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgDST = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_HYDgSTAB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_DriveEarth = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).UseGlobalMultiplierInParatie = False
        codeSet.Cases(iIndex).F_LPfavor = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_LVfavor = BinaryResources.GetDouble(8)

        codeSet.Cases(iIndex).UseWallFS = True

        codeSet.Cases(iIndex).AllowFSgeoUSER = False

        codeSet.Cases(iIndex).IsService = True

        codeSet.Cases(iIndex).F_Qskin = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_QskinNails = BinaryResources.GetDouble(4180)
        codeSet.Cases(iIndex).F_QskinNailsTests = BinaryResources.GetDouble(4181)

        codeSet.Cases(iIndex).F_CnailM = BinaryResources.GetDouble(9) '--- cNailm
        codeSet.Cases(iIndex).F_FrNailM = BinaryResources.GetDouble(9) '--- FrNailm
        codeSet.Cases(iIndex).F_SuNailM = BinaryResources.GetDouble(9) '--- SuNailm
        codeSet.Cases(iIndex).F_PL = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).F_EksB = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).RcombPiles = 1
        codeSet.Cases(iIndex).RcombHelical = 3

        codeSet.Cases(iIndex).F_Slope = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_Bearing = BinaryResources.GetDouble(4182)
        codeSet.Cases(iIndex).F_Sliding = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).F_BearingMSE = BinaryResources.GetDouble(2747) '--- gMSE bearing

        codeSet.Cases(iIndex).UseOnlyInSlope = True
        codeSet.Cases(iIndex).UseInSlope = True

        codeSet.Cases(iIndex).UseFS_STR_Nails = True
        codeSet.Cases(iIndex).FS_STR_NAILS = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).UseCustomFS_DriveActive = False
        ' Both stored drive factors use entry 9 here, instead of entries 83 and 897, although the
        ' custom drive flags stay off.
        codeSet.Cases(iIndex).FS_DriveActive = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).UseCustomFS_DriveAtRest = False
        codeSet.Cases(iIndex).FS_DriveAtRest = BinaryResources.GetDouble(9)

        codeSet.Cases(iIndex).LinkCaseToSpecificSlopeCase = True
        codeSet.Cases(iIndex).SlopeLinkCase = 1

        codeSet.Cases(iIndex).HasFSslopeRequirements = True
        codeSet.Cases(iIndex).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
        codeSet.Cases(iIndex).DivideRatEnd = True

        codeSet.Cases(iIndex).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).UseFS_STR_SoinNailFacing = False
        codeSet.Cases(iIndex).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        codeSet.Cases(iIndex).UseSoilReinf_FS = False
        If codeSet.Cases(iIndex).UseSoilReinf_FS Then
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(234) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(251) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(247) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode) 'Case 2
        Else
            codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(9) 'Case 2
            codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(9) 'Case 1
            codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
        End If
        codeSet.Cases(iIndex).UseCustomGravityWallFactors = False
        codeSet.Cases(iIndex).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
        codeSet.Cases(iIndex).F_gWall_Sliding = BinaryResources.GetDouble(247)
        codeSet.Cases(iIndex).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
        codeSet.Cases(iIndex).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

        If ig_SERVICE = True Then
            codeSet.Cases(iIndex).UseExtendedAASHTOdefinitions = False
            ' The argument is the CodeSeventeen index, the slot filled just before this block.
            SetAASHTOcaseFactors(codeSet.Cases(iIndex), BinaryResources.GetInt(CodeSeventeen), True)
            codeSet.Cases(iIndex).FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_FR.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
            ' FS_TU becomes (8, 8) in this case and the next one, dropping the ExcavateSlopeCode
            ' and CodeSeventeen pair used by every earlier service step.
            codeSet.Cases(iIndex).FS_TU.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_TG.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            codeSet.Cases(iIndex).FS_SE.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))  '--- sigma_p
        End If


        ' This last case exists only in the service layout. With ig_SERVICE False nothing is
        ' written at this index, which is why ResetCases was given the smaller FactorEl count in
        ' that mode.
        If ig_SERVICE = True Then
            ' GetInt(AashtoCaseCode) is both this slot and the ResetCases argument of the service
            ' branch, so the two must stay equal.
            iIndex = BinaryResources.GetInt(AashtoCaseCode)
            ' Only this case takes its name and description from TextDecoder rather than literal
            ' strings. Its factors match the FactorEl case field for field.
            codeSet.Cases(iIndex).Name = TextDecoder.Decode("", 58977)
            codeSet.Cases(iIndex).Description = TextDecoder.Decode("", 58837)
            codeSet.Cases(iIndex).F_C = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_Fr = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_Su = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_EQ = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_LP = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_LV = BinaryResources.GetDouble(CodeSeventeen)
            codeSet.Cases(iIndex).F_ANCH_P = BinaryResources.GetDouble(845)
            codeSet.Cases(iIndex).F_ANCH_T = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_Wall = BinaryResources.GetDouble(9)

            codeSet.Cases(iIndex).F_gDSTAB = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_gSTAB = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_RES = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_WaterDR = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_WaterRES = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_HYDgDST = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_HYDgSTAB = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_DriveEarth = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).UseGlobalMultiplierInParatie = False
            codeSet.Cases(iIndex).F_LPfavor = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_LVfavor = BinaryResources.GetDouble(8)

            codeSet.Cases(iIndex).UseWallFS = True

            codeSet.Cases(iIndex).AllowFSgeoUSER = False

            codeSet.Cases(iIndex).IsService = True

            codeSet.Cases(iIndex).F_Qskin = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_QskinNails = BinaryResources.GetDouble(4180)
            codeSet.Cases(iIndex).F_QskinNailsTests = BinaryResources.GetDouble(4181)

            codeSet.Cases(iIndex).F_CnailM = BinaryResources.GetDouble(9) '--- cNailm
            codeSet.Cases(iIndex).F_FrNailM = BinaryResources.GetDouble(9) '--- FrNailm
            codeSet.Cases(iIndex).F_SuNailM = BinaryResources.GetDouble(9) '--- SuNailm
            codeSet.Cases(iIndex).F_PL = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).F_EksB = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).RcombPiles = 1
            codeSet.Cases(iIndex).RcombHelical = 3

            codeSet.Cases(iIndex).F_Slope = BinaryResources.GetDouble(9)

            codeSet.Cases(iIndex).F_Bearing = BinaryResources.GetDouble(4182)
            codeSet.Cases(iIndex).F_Sliding = BinaryResources.GetDouble(9)

            codeSet.Cases(iIndex).F_BearingMSE = BinaryResources.GetDouble(2747) '--- gMSE bearing

            codeSet.Cases(iIndex).UseOnlyInSlope = True
            codeSet.Cases(iIndex).UseInSlope = True

            codeSet.Cases(iIndex).UseFS_STR_Nails = True
            codeSet.Cases(iIndex).FS_STR_NAILS = BinaryResources.GetDouble(9)

            codeSet.Cases(iIndex).UseCustomFS_DriveActive = False
            codeSet.Cases(iIndex).FS_DriveActive = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).UseCustomFS_DriveAtRest = False
            codeSet.Cases(iIndex).FS_DriveAtRest = BinaryResources.GetDouble(9)

            codeSet.Cases(iIndex).LinkCaseToSpecificSlopeCase = True
            codeSet.Cases(iIndex).SlopeLinkCase = 1

            codeSet.Cases(iIndex).HasFSslopeRequirements = True
            codeSet.Cases(iIndex).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            codeSet.Cases(iIndex).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            codeSet.Cases(iIndex).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            codeSet.Cases(iIndex).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            codeSet.Cases(iIndex).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            codeSet.Cases(iIndex).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
            codeSet.Cases(iIndex).DivideRatEnd = True

            codeSet.Cases(iIndex).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            codeSet.Cases(iIndex).UseFS_STR_SoinNailFacing = False
            codeSet.Cases(iIndex).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            codeSet.Cases(iIndex).UseSoilReinf_FS = False
            If codeSet.Cases(iIndex).UseSoilReinf_FS Then
                codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(234) 'Case 1
                codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
                codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode) 'Case 1
                codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(251) 'Case 2
                codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(247) 'Case 1
                codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode) 'Case 2
            Else
                codeSet.Cases(iIndex).FS_SteelStrip_Static = BinaryResources.GetDouble(9) 'Case 1
                codeSet.Cases(iIndex).FS_SteelStrip_Eq = BinaryResources.GetDouble(9) 'Case 2
                codeSet.Cases(iIndex).FS_SteelGrid_Static = BinaryResources.GetDouble(9) 'Case 1
                codeSet.Cases(iIndex).FS_SteelGrid_Eq = BinaryResources.GetDouble(9) 'Case 2
                codeSet.Cases(iIndex).FS_Geosynthetics_Static = BinaryResources.GetDouble(9) 'Case 1
                codeSet.Cases(iIndex).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If
            codeSet.Cases(iIndex).UseCustomGravityWallFactors = False
            codeSet.Cases(iIndex).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            codeSet.Cases(iIndex).F_gWall_Sliding = BinaryResources.GetDouble(247)
            codeSet.Cases(iIndex).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            codeSet.Cases(iIndex).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            If ig_SERVICE = True Then
                codeSet.Cases(iIndex).UseExtendedAASHTOdefinitions = False
                ' This is the last link of the previous-index chain: the argument is the FactorEl
                ' slot filled just before.
                SetAASHTOcaseFactors(codeSet.Cases(iIndex), BinaryResources.GetInt(FactorEl), True)
                ' These seven pairs are identical to the FactorEl case's, so the two cases differ
                ' only in name, description and the index passed to SetAASHTOcaseFactors.
                codeSet.Cases(iIndex).FS_WA.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                codeSet.Cases(iIndex).FS_WS.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                codeSet.Cases(iIndex).FS_WL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                codeSet.Cases(iIndex).FS_FR.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                codeSet.Cases(iIndex).FS_TU.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                codeSet.Cases(iIndex).FS_TG.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                codeSet.Cases(iIndex).FS_SE.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))  '--- sigma_p
            End If
        End If
    End Sub

End Module
