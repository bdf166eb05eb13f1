' Builds the default case list of a soil-code set named "AASHTO LRFD9", unless a custom name is
' given, by filling one SoilCodeSet passed in by the caller. The routine first resets the case
' list and sets the set-level flags, name and pile resistance and reinforcement tables. It then
' fills each case slot in turn by pointing the shared index i at the slot and assigning that
' slot's full list of factors and flags. When IsInclWater is True, each slot also goes through
' SetAASHTOcaseFactors and then gets explicit FS_WL and FS_WS values, and for two slots FS_WA as
' well. A seventh slot at index 6 is written only in that mode. Option Compare Text makes every
' string comparison in this file ignore letter case, including the customName test below.
Option Compare Text

Partial Module SoilCodeDefaults
    ''' <summary>
    ''' Changes the caller's codeSet in place and returns nothing. customName only renames the set.
    ''' IsInclWater decides three things: how many slots are reset, whether each slot gets the
    ''' SetAASHTOcaseFactors pass and its FS_WL/FS_WS (and FS_WA) values, and whether slot 6 is
    ''' filled. With IsInclWater False, slots 0 to 5 are written and only with the plain factor
    ''' lists below.
    ''' </summary>
    Public Sub Set_AASHTO_LRFD9_WITH_WIND_SEPARATE(ByRef codeSet As SoilCodeSet, Optional ByVal customName As String = "", Optional ByVal IsInclWater As Boolean = True)
        ' The argument equals the highest slot index this method writes later. It is 6 when the
        ' water case at index 6 is filled and 5 otherwise, so every Cases(i) access below stays
        ' within the slots that exist after the reset.
        If (IsInclWater = True) Then codeSet.ResetCases(6) Else codeSet.ResetCases(5)
        ' The default name is assigned first and then replaced only when customName is not empty.
        ' A caller therefore gets either the exact custom text or the default, never a mix of the
        ' two.
        codeSet.HasGeneralCodeMode = False : codeSet.GeneralCodeMode = 1 : codeSet.Name = "AASHTO LRFD9" : If customName <> "" Then codeSet.Name = customName
        ' The pile resistance case table is sized to (3, 3) before it is handed to
        ' SetDefaultServiceUSA, which then receives the newly sized array. The
        ' PileResistanceFactors object built here is used only for that one call and is not kept.
        ' The reinforcement table of the same set is then filled by
        ' SetUpAASHTO_PileResistanceFactors_9TH.
        codeSet.RedimPileResistanceCases(3, 3) : Call (New PileResistanceFactors(1)).SetDefaultServiceUSA(codeSet.PileResistanceCases) : Call SetUpAASHTO_PileResistanceFactors_9TH(codeSet.Reinforcements)
        ' IsActive6 is cleared whatever IsInclWater is, so slot 6 starts inactive even when it is
        ' filled at the end. The single index i is reused for every block below. Each block starts
        ' by assigning i, so a block's writes land in the slot named on its first line.
        codeSet.IsActive6 = False : Dim i As Integer : i = 1 : codeSet.Cases(i).Name = "Compression Limit (NOT WITH HELICAL)" : codeSet.Cases(i).Description = "Using 9th Ed Code"
        ' In every slot written by this method, F_EQ is 0.75 and F_C, F_Fr and F_Su are 0.8. The
        ' slots differ mainly in F_LP, F_LV, F_ANCH_P, F_DriveEarth, F_RES and the bearing
        ' factors.
        codeSet.Cases(i).F_C = 0.8 : codeSet.Cases(i).F_Fr = 0.8 : codeSet.Cases(i).F_Su = 0.8 : codeSet.Cases(i).F_EQ = 0.75 : codeSet.Cases(i).F_LP = 0.8 : codeSet.Cases(i).F_LV = 0.8
        codeSet.Cases(i).F_ANCH_P = 0.8 : codeSet.Cases(i).F_ANCH_T = 0.8 : codeSet.Cases(i).F_Wall = 0.8 : codeSet.Cases(i).F_gDSTAB = 0.8 : codeSet.Cases(i).F_gSTAB = 0.8 : codeSet.Cases(i).F_RES = 0.8
        codeSet.Cases(i).F_WaterDR = 0.8 : codeSet.Cases(i).F_WaterRES = 0.8 : codeSet.Cases(i).F_HYDgDST = 0.8 : codeSet.Cases(i).F_HYDgSTAB = 0.8 : codeSet.Cases(i).F_DriveEarth = 0.8
        ' UseGlobalMultiplierInParatie is True in every slot this method writes.
        codeSet.Cases(i).UseGlobalMultiplierInParatie = True : codeSet.Cases(i).F_LPfavor = 0.8
        codeSet.Cases(i).F_LVfavor = 0.8
        codeSet.Cases(i).UseWallFS = True : codeSet.Cases(i).AllowFSgeoUSER = False : codeSet.Cases(i).IsService = False : codeSet.Cases(i).F_Qskin = 0.8 : codeSet.Cases(i).F_QskinNails = 0.9
        codeSet.Cases(i).F_QskinNailsTests = 1.13 : codeSet.Cases(i).F_CnailM = 0.8 : codeSet.Cases(i).F_FrNailM = 0.8 : codeSet.Cases(i).F_SuNailM = 0.8 : codeSet.Cases(i).F_PL = 0.8 : codeSet.Cases(i).F_EksB = 0.8
        ' RcombPiles = 1 and RcombHelical = 3 are the same in every slot of this set. Only the
        ' numeric factors on this line vary between slots.
        codeSet.Cases(i).RcombPiles = 1 : codeSet.Cases(i).RcombHelical = 3 : codeSet.Cases(i).F_Slope = 0.8 : codeSet.Cases(i).F_Bearing = 0.8 : codeSet.Cases(i).F_Sliding = 0.8 : codeSet.Cases(i).F_BearingMSE = 0.8
        ''''Config
        codeSet.Cases(i).UseOnlyInSlope = True : codeSet.Cases(i).UseInSlope = False : codeSet.Cases(i).UseFS_STR_Nails = False : codeSet.Cases(i).FS_STR_NAILS = 0.9
        codeSet.Cases(i).UseCustomFS_DriveActive = True : codeSet.Cases(i).FS_DriveActive = 0.8
        ' Every slot sets LinkCaseToSpecificSlopeCase to True with SlopeLinkCase = 1, so all cases
        ' in this set point at the same slope case number.
        codeSet.Cases(i).UseCustomFS_DriveAtRest = True : codeSet.Cases(i).FS_DriveAtRest = 0.8 : codeSet.Cases(i).LinkCaseToSpecificSlopeCase = True : codeSet.Cases(i).SlopeLinkCase = 1
        ' HasFSslopeRequirements is False in this block and True in every later block. The
        ' minimum-FS values below are still stored either way.
        codeSet.Cases(i).HasFSslopeRequirements = False : codeSet.Cases(i).FS_SlopeMinRequired_0General = 0.8
        codeSet.Cases(i).FS_SlopeMinRequired_1Excavate = 1.25
        ' Rounding to two decimals leaves these literals unchanged (1.13 stays 1.13, 1.35 stays
        ' 1.35). The stored values therefore match the plain literals written in the other blocks.
        codeSet.Cases(i).FS_SlopeMinRequired_2Temporary = Math.Round(1.13, 2) : codeSet.Cases(i).FS_SlopeMinRequired_3Permanent = Math.Round(1.35, 2)
        codeSet.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1 : codeSet.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1 : codeSet.Cases(i).DivideRatEnd = True
        codeSet.Cases(i).FS_STR_SoilNailFacing = 0.8 : codeSet.Cases(i).UseFS_STR_SoinNailFacing = False : codeSet.Cases(i).FS_STR_SoilNailFacingPermanent = 0.99
        codeSet.Cases(i).UseSoilReinf_FS = False
        ' UseSoilReinf_FS was set to False on the line just above, so this test always takes the
        ' Else branch. Every reinforcement FS below is stored as 0.8. The same flag-then-test
        ' pattern repeats in each block.
        If codeSet.Cases(i).UseSoilReinf_FS = True Then
            codeSet.Cases(i).FS_SteelStrip_Static = 1.5 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 1.3 : codeSet.Cases(i).FS_SteelGrid_Eq = 1.33
            codeSet.Cases(i).FS_Geosynthetics_Static = 1.5 : codeSet.Cases(i).FS_Geosynthetics_Eq = 1.25
        Else
            codeSet.Cases(i).FS_SteelStrip_Static = 0.8 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 0.8 : codeSet.Cases(i).FS_SteelGrid_Eq = 0.8
            codeSet.Cases(i).FS_Geosynthetics_Static = 0.8 : codeSet.Cases(i).FS_Geosynthetics_Eq = 0.8
        End If
        ' This block turns UseCustomGravityWallFactors on with all four gravity-wall and backfill
        ' factors at 0.8. Every later block turns the flag off but still stores its own
        ' gravity-wall values.
        codeSet.Cases(i).UseCustomGravityWallFactors = True : codeSet.Cases(i).F_gWall_Bearing = 0.8 : codeSet.Cases(i).F_gWall_Sliding = 0.8
        codeSet.Cases(i).F_gBackFill_Bearing = 0.8 : codeSet.Cases(i).F_gBackFill_Sliding = 0.8
        ' From here the blocks are written in slot order 0, 3, 2, 1, 4, 5 and then 6. Slot 0 holds
        ' STRENGTH-1a, whose factor list differs from STRENGTH-1b in slot 1 mainly by the
        ' F_LP/F_LV pair.
        i = 0 : codeSet.Cases(i).Name = "Strength Limit STRENGTH-1a" : codeSet.Cases(i).Description = "Table 3.4.1-2 Limit States and Load Factors"
        ' STRENGTH-1a has F_LV = 1.5 with F_LP = 0.8. STRENGTH-1b in slot 1 has these swapped
        ' (F_LP = 1.5, F_LV = 0.8). Both extreme cases use 1.5 for both.
        codeSet.Cases(i).F_C = 0.8 : codeSet.Cases(i).F_Fr = 0.8 : codeSet.Cases(i).F_Su = 0.8 : codeSet.Cases(i).F_EQ = 0.75 : codeSet.Cases(i).F_LP = 0.8 : codeSet.Cases(i).F_LV = 1.5 : codeSet.Cases(i).F_ANCH_P = 1.35
        codeSet.Cases(i).F_ANCH_T = 0.8 : codeSet.Cases(i).F_Wall = 0.8 : codeSet.Cases(i).F_gDSTAB = 0.8 : codeSet.Cases(i).F_gSTAB = 0.8 : codeSet.Cases(i).F_RES = 0.9 : codeSet.Cases(i).F_WaterDR = 0.8
        codeSet.Cases(i).F_WaterRES = 0.8 : codeSet.Cases(i).F_HYDgDST = 0.8 : codeSet.Cases(i).F_HYDgSTAB = 0.8 : codeSet.Cases(i).F_DriveEarth = 1.5 : codeSet.Cases(i).UseGlobalMultiplierInParatie = True
        ' F_LPfavor = 0.9 appears only in this slot; every other slot stores 0.8. IsService is
        ' True here as in every block after the first.
        codeSet.Cases(i).F_LPfavor = 0.9 : codeSet.Cases(i).F_LVfavor = 0.8 : codeSet.Cases(i).UseWallFS = True : codeSet.Cases(i).AllowFSgeoUSER = False : codeSet.Cases(i).IsService = True : codeSet.Cases(i).F_Qskin = 0.8 : codeSet.Cases(i).F_QskinNails = 1.8
        codeSet.Cases(i).F_QskinNailsTests = 1.82 : codeSet.Cases(i).F_CnailM = 0.8 : codeSet.Cases(i).F_FrNailM = 0.8 : codeSet.Cases(i).F_SuNailM = 0.8 : codeSet.Cases(i).F_PL = 0.8 : codeSet.Cases(i).F_EksB = 0.8
        ' F_Bearing is 1.96 in slots 0 to 3, 0.8 in the service slots 4 and 5, and 1.13 in slot 6.
        ' F_BearingMSE is 1.13 in slots 0 to 3 and 1 in slots 4 and 5.
        codeSet.Cases(i).RcombPiles = 1 : codeSet.Cases(i).RcombHelical = 3 : codeSet.Cases(i).F_Slope = 0.8 : codeSet.Cases(i).F_Bearing = 1.96 : codeSet.Cases(i).F_Sliding = 0.8 : codeSet.Cases(i).F_BearingMSE = 1.13
        codeSet.Cases(i).UseOnlyInSlope = True : codeSet.Cases(i).UseInSlope = True : codeSet.Cases(i).UseFS_STR_Nails = True : codeSet.Cases(i).FS_STR_NAILS = 0.8 : codeSet.Cases(i).UseCustomFS_DriveActive = False
        ' HasFSslopeRequirements is True from this block on. The minimum required slope FS values
        ' stored below are the same in every later block: 0.8 general, 1.25 excavation and
        ' temporary, 1.35 permanent, and 1.1 for both extreme cases.
        codeSet.Cases(i).FS_DriveActive = 0.8 : codeSet.Cases(i).UseCustomFS_DriveAtRest = False : codeSet.Cases(i).FS_DriveAtRest = 0.8 : codeSet.Cases(i).LinkCaseToSpecificSlopeCase = True : codeSet.Cases(i).SlopeLinkCase = 1 : codeSet.Cases(i).HasFSslopeRequirements = True : codeSet.Cases(i).FS_SlopeMinRequired_0General = 0.8
        codeSet.Cases(i).FS_SlopeMinRequired_1Excavate = 1.25
        codeSet.Cases(i).FS_SlopeMinRequired_2Temporary = 1.25 : codeSet.Cases(i).FS_SlopeMinRequired_3Permanent = 1.35
        codeSet.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.1 : codeSet.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.1
        codeSet.Cases(i).DivideRatEnd = True : codeSet.Cases(i).FS_STR_SoilNailFacing = 0.8 : codeSet.Cases(i).UseFS_STR_SoinNailFacing = False : codeSet.Cases(i).FS_STR_SoilNailFacingPermanent = 0.99
        codeSet.Cases(i).UseSoilReinf_FS = False
        If codeSet.Cases(i).UseSoilReinf_FS = True Then
            codeSet.Cases(i).FS_SteelStrip_Static = 1.5 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 1.3 : codeSet.Cases(i).FS_SteelGrid_Eq = 1.33
            codeSet.Cases(i).FS_Geosynthetics_Static = 1.5 : codeSet.Cases(i).FS_Geosynthetics_Eq = 1.25
        Else
            codeSet.Cases(i).FS_SteelStrip_Static = 0.8 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 0.8 : codeSet.Cases(i).FS_SteelGrid_Eq = 0.8
            codeSet.Cases(i).FS_Geosynthetics_Static = 0.8 : codeSet.Cases(i).FS_Geosynthetics_Eq = 0.8
        End If
        ' The gravity-wall and backfill factors are stored even though UseCustomGravityWallFactors
        ' is False. The later slots use the same numbers except slot 4 (F_gWall_Bearing = 1) and
        ' slot 6 (F_gWall_Bearing = 1.13).
        codeSet.Cases(i).UseCustomGravityWallFactors = False : codeSet.Cases(i).F_gWall_Bearing = 1.25 : codeSet.Cases(i).F_gWall_Sliding = 0.9
        codeSet.Cases(i).F_gBackFill_Bearing = 1.5 : codeSet.Cases(i).F_gBackFill_Sliding = 0.8
        ' Only in water mode does the slot pass through SetAASHTOcaseFactors. The second argument
        ' is the slot's own index (0 here), and the third is the UseExtendedAASHTOdefinitions
        ' flag, reset to False just before the call. The FS_WL and FS_WS values are set after the
        ' call, so they are the ones left in the slot even if the call also assigns them.
        If IsInclWater = True Then
            codeSet.Cases(i).UseExtendedAASHTOdefinitions = False : Call SetAASHTOcaseFactors(codeSet.Cases(i), 0, codeSet.Cases(i).UseExtendedAASHTOdefinitions)
            ' Both FS_WL and FS_WS get 1.75 for STRENGTH-1a, each through SetValues with the same
            ' number passed twice.
            codeSet.Cases(i).FS_WL.SetValues(1.75, 1.75) : codeSet.Cases(i).FS_WS.SetValues(1.75, 1.75)
        End If
        ' Slot 3 holds the EXTREME 2 case. Its factor list is the same as slot 2's EXTREME 1. In
        ' water mode it differs by its name suffix and by an extra FS_WA value.
        i = 3 : codeSet.Cases(i).Name = "Extreme Event Limit EXTREME 2 WITH WL/2=WS" : codeSet.Cases(i).Description = "Table 3.4.1-2 Limit States and Load Factors"
        codeSet.Cases(i).F_C = 0.8 : codeSet.Cases(i).F_Fr = 0.8 : codeSet.Cases(i).F_Su = 0.8 : codeSet.Cases(i).F_EQ = 0.75 : codeSet.Cases(i).F_LP = 1.5 : codeSet.Cases(i).F_LV = 1.5 : codeSet.Cases(i).F_ANCH_P = 1.35
        codeSet.Cases(i).F_ANCH_T = 0.8 : codeSet.Cases(i).F_Wall = 0.8 : codeSet.Cases(i).F_gDSTAB = 0.8 : codeSet.Cases(i).F_gSTAB = 0.8 : codeSet.Cases(i).F_RES = 0.9 : codeSet.Cases(i).F_WaterDR = 0.8
        codeSet.Cases(i).F_WaterRES = 0.8 : codeSet.Cases(i).F_HYDgDST = 0.8 : codeSet.Cases(i).F_HYDgSTAB = 0.8 : codeSet.Cases(i).F_DriveEarth = 1.5 : codeSet.Cases(i).UseGlobalMultiplierInParatie = True
        codeSet.Cases(i).F_LPfavor = 0.8 : codeSet.Cases(i).F_LVfavor = 0.8 : codeSet.Cases(i).UseWallFS = True : codeSet.Cases(i).AllowFSgeoUSER = False : codeSet.Cases(i).IsService = True : codeSet.Cases(i).F_Qskin = 0.8 : codeSet.Cases(i).F_QskinNails = 1.8
        codeSet.Cases(i).F_QskinNailsTests = 1.82 : codeSet.Cases(i).F_CnailM = 0.8 : codeSet.Cases(i).F_FrNailM = 0.8 : codeSet.Cases(i).F_SuNailM = 0.8 : codeSet.Cases(i).F_PL = 0.8 : codeSet.Cases(i).F_EksB = 0.8
        codeSet.Cases(i).RcombPiles = 1 : codeSet.Cases(i).RcombHelical = 3 : codeSet.Cases(i).F_Slope = 0.8 : codeSet.Cases(i).F_Bearing = 1.96 : codeSet.Cases(i).F_Sliding = 0.8 : codeSet.Cases(i).F_BearingMSE = 1.13
        ''''Config
        codeSet.Cases(i).UseOnlyInSlope = True : codeSet.Cases(i).UseInSlope = True : codeSet.Cases(i).UseFS_STR_Nails = True : codeSet.Cases(i).FS_STR_NAILS = 0.8 : codeSet.Cases(i).UseCustomFS_DriveActive = False
        codeSet.Cases(i).FS_DriveActive = 0.8 : codeSet.Cases(i).UseCustomFS_DriveAtRest = False : codeSet.Cases(i).FS_DriveAtRest = 0.8 : codeSet.Cases(i).LinkCaseToSpecificSlopeCase = True : codeSet.Cases(i).SlopeLinkCase = 1 : codeSet.Cases(i).HasFSslopeRequirements = True : codeSet.Cases(i).FS_SlopeMinRequired_0General = 0.8
        codeSet.Cases(i).FS_SlopeMinRequired_1Excavate = 1.25
        codeSet.Cases(i).FS_SlopeMinRequired_2Temporary = 1.25 : codeSet.Cases(i).FS_SlopeMinRequired_3Permanent = 1.35
        codeSet.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.1 : codeSet.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.1
        codeSet.Cases(i).DivideRatEnd = True : codeSet.Cases(i).FS_STR_SoilNailFacing = 0.8 : codeSet.Cases(i).UseFS_STR_SoinNailFacing = False : codeSet.Cases(i).FS_STR_SoilNailFacingPermanent = 0.99
        codeSet.Cases(i).UseSoilReinf_FS = False
        If codeSet.Cases(i).UseSoilReinf_FS = True Then
            codeSet.Cases(i).FS_SteelStrip_Static = 1.5 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 1.3 : codeSet.Cases(i).FS_SteelGrid_Eq = 1.33
            codeSet.Cases(i).FS_Geosynthetics_Static = 1.5 : codeSet.Cases(i).FS_Geosynthetics_Eq = 1.25
        Else
            codeSet.Cases(i).FS_SteelStrip_Static = 0.8 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 0.8 : codeSet.Cases(i).FS_SteelGrid_Eq = 0.8
            codeSet.Cases(i).FS_Geosynthetics_Static = 0.8 : codeSet.Cases(i).FS_Geosynthetics_Eq = 0.8
        End If
        codeSet.Cases(i).UseCustomGravityWallFactors = False : codeSet.Cases(i).F_gWall_Bearing = 1.25 : codeSet.Cases(i).F_gWall_Sliding = 0.9
        codeSet.Cases(i).F_gBackFill_Bearing = 1.5 : codeSet.Cases(i).F_gBackFill_Sliding = 0.8
        If IsInclWater = True Then
            ' The index passed to SetAASHTOcaseFactors is 3, matching the slot. FS_WA = 1.4 is set
            ' only here and in slot 1, so other slots keep whatever FS_WA the reset or
            ' SetAASHTOcaseFactors leaves there.
            codeSet.Cases(i).UseExtendedAASHTOdefinitions = False : Call SetAASHTOcaseFactors(codeSet.Cases(i), 3, codeSet.Cases(i).UseExtendedAASHTOdefinitions)
            codeSet.Cases(i).FS_WL.SetValues(1.75, 1.75) : codeSet.Cases(i).FS_WS.SetValues(1.75, 1.75) : codeSet.Cases(i).FS_WA.SetValues(1.4, 1.4)
            ' In water mode the name given at the top of this block is replaced with one that
            ' carries the "(Old Combination)" suffix. With IsInclWater False the shorter name
            ' stays.
            codeSet.Cases(i).Name = "Extreme Event Limit EXTREME 2 WITH WL/2=WS  (Old Combination)"
        End If
        ' Slot 2 holds EXTREME 1, with F_LP = F_LV = 1.5, F_ANCH_P = 1.35 and F_DriveEarth = 1.5,
        ' as in slot 3.
        i = 2 : codeSet.Cases(i).Name = "Extreme Event Limit EXTREME 1" : codeSet.Cases(i).Description = "Table 3.4.1-2 Limit States and Load Factors"
        codeSet.Cases(i).F_C = 0.8 : codeSet.Cases(i).F_Fr = 0.8 : codeSet.Cases(i).F_Su = 0.8 : codeSet.Cases(i).F_EQ = 0.75 : codeSet.Cases(i).F_LP = 1.5 : codeSet.Cases(i).F_LV = 1.5 : codeSet.Cases(i).F_ANCH_P = 1.35
        codeSet.Cases(i).F_ANCH_T = 0.8 : codeSet.Cases(i).F_Wall = 0.8 : codeSet.Cases(i).F_gDSTAB = 0.8 : codeSet.Cases(i).F_gSTAB = 0.8 : codeSet.Cases(i).F_RES = 0.9 : codeSet.Cases(i).F_WaterDR = 0.8
        codeSet.Cases(i).F_WaterRES = 0.8 : codeSet.Cases(i).F_HYDgDST = 0.8 : codeSet.Cases(i).F_HYDgSTAB = 0.8 : codeSet.Cases(i).F_DriveEarth = 1.5 : codeSet.Cases(i).UseGlobalMultiplierInParatie = True
        codeSet.Cases(i).F_LPfavor = 0.8 : codeSet.Cases(i).F_LVfavor = 0.8 : codeSet.Cases(i).UseWallFS = True : codeSet.Cases(i).AllowFSgeoUSER = False : codeSet.Cases(i).IsService = True : codeSet.Cases(i).F_Qskin = 0.8 : codeSet.Cases(i).F_QskinNails = 1.8
        codeSet.Cases(i).F_QskinNailsTests = 1.82 : codeSet.Cases(i).F_CnailM = 0.8 : codeSet.Cases(i).F_FrNailM = 0.8 : codeSet.Cases(i).F_SuNailM = 0.8 : codeSet.Cases(i).F_PL = 0.8 : codeSet.Cases(i).F_EksB = 0.8
        ' This value is assigned again with the same 0.8 in the DivideRatEnd line below, so the
        ' stored result does not depend on this line.
        codeSet.Cases(i).FS_STR_SoilNailFacing = 0.8
        codeSet.Cases(i).RcombPiles = 1 : codeSet.Cases(i).RcombHelical = 3 : codeSet.Cases(i).F_Slope = 0.8 : codeSet.Cases(i).F_Bearing = 1.96 : codeSet.Cases(i).F_Sliding = 0.8 : codeSet.Cases(i).F_BearingMSE = 1.13
        codeSet.Cases(i).UseOnlyInSlope = True : codeSet.Cases(i).UseInSlope = True : codeSet.Cases(i).UseFS_STR_Nails = True : codeSet.Cases(i).FS_STR_NAILS = 0.8 : codeSet.Cases(i).UseCustomFS_DriveActive = False
        codeSet.Cases(i).FS_DriveActive = 0.8 : codeSet.Cases(i).UseCustomFS_DriveAtRest = False : codeSet.Cases(i).FS_DriveAtRest = 0.8 : codeSet.Cases(i).LinkCaseToSpecificSlopeCase = True : codeSet.Cases(i).SlopeLinkCase = 1 : codeSet.Cases(i).HasFSslopeRequirements = True : codeSet.Cases(i).FS_SlopeMinRequired_0General = 0.8
        codeSet.Cases(i).FS_SlopeMinRequired_1Excavate = 1.25
        codeSet.Cases(i).FS_SlopeMinRequired_2Temporary = 1.25 : codeSet.Cases(i).FS_SlopeMinRequired_3Permanent = 1.35
        codeSet.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.1 : codeSet.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.1
        codeSet.Cases(i).DivideRatEnd = True : codeSet.Cases(i).FS_STR_SoilNailFacing = 0.8 : codeSet.Cases(i).UseFS_STR_SoinNailFacing = False : codeSet.Cases(i).FS_STR_SoilNailFacingPermanent = 0.99
        codeSet.Cases(i).UseSoilReinf_FS = False
        If codeSet.Cases(i).UseSoilReinf_FS = True Then
            codeSet.Cases(i).FS_SteelStrip_Static = 1.5 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 1.3 : codeSet.Cases(i).FS_SteelGrid_Eq = 1.33
            codeSet.Cases(i).FS_Geosynthetics_Static = 1.5 : codeSet.Cases(i).FS_Geosynthetics_Eq = 1.25
        Else
            codeSet.Cases(i).FS_SteelStrip_Static = 0.8 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 0.8 : codeSet.Cases(i).FS_SteelGrid_Eq = 0.8
            codeSet.Cases(i).FS_Geosynthetics_Static = 0.8 : codeSet.Cases(i).FS_Geosynthetics_Eq = 0.8
        End If
        codeSet.Cases(i).UseCustomGravityWallFactors = False : codeSet.Cases(i).F_gWall_Bearing = 1.25 : codeSet.Cases(i).F_gWall_Sliding = 0.9
        codeSet.Cases(i).F_gBackFill_Bearing = 1.5 : codeSet.Cases(i).F_gBackFill_Sliding = 0.8
        If IsInclWater = True Then
            ' SetAASHTOcaseFactors gets index 2 for this slot. Here FS_WL and FS_WS are both 1.75
            ' and no FS_WA is written.
            codeSet.Cases(i).UseExtendedAASHTOdefinitions = False : Call SetAASHTOcaseFactors(codeSet.Cases(i), 2, codeSet.Cases(i).UseExtendedAASHTOdefinitions)
            codeSet.Cases(i).FS_WL.SetValues(1.75, 1.75) : codeSet.Cases(i).FS_WS.SetValues(1.75, 1.75)
        End If
        ' Slot 1 now gets the STRENGTH-1b case, written after slots 0, 3 and 2. Its loads follow
        ' the swapped pattern: F_LP = 1.5 and F_LV = 0.8.
        i = 1 : codeSet.Cases(i).Name = "Strength Limit STRENGTH-1b" : codeSet.Cases(i).Description = "Table 3.4.1-2 Limit States and Load Factors"
        codeSet.Cases(i).F_C = 0.8 : codeSet.Cases(i).F_Fr = 0.8 : codeSet.Cases(i).F_Su = 0.8 : codeSet.Cases(i).F_EQ = 0.75 : codeSet.Cases(i).F_LP = 1.5 : codeSet.Cases(i).F_LV = 0.8 : codeSet.Cases(i).F_ANCH_P = 1.35
        codeSet.Cases(i).F_ANCH_T = 0.8 : codeSet.Cases(i).F_Wall = 0.8 : codeSet.Cases(i).F_gDSTAB = 0.8 : codeSet.Cases(i).F_gSTAB = 0.8 : codeSet.Cases(i).F_RES = 0.9 : codeSet.Cases(i).F_WaterDR = 0.8
        codeSet.Cases(i).F_WaterRES = 0.8 : codeSet.Cases(i).F_HYDgDST = 0.8 : codeSet.Cases(i).F_HYDgSTAB = 0.8 : codeSet.Cases(i).F_DriveEarth = 1.5 : codeSet.Cases(i).UseGlobalMultiplierInParatie = True
        codeSet.Cases(i).F_LPfavor = 0.8 : codeSet.Cases(i).F_LVfavor = 0.8 : codeSet.Cases(i).UseWallFS = True : codeSet.Cases(i).AllowFSgeoUSER = False : codeSet.Cases(i).IsService = True : codeSet.Cases(i).F_Qskin = 0.8 : codeSet.Cases(i).F_QskinNails = 1.8
        codeSet.Cases(i).F_QskinNailsTests = 1.82 : codeSet.Cases(i).F_CnailM = 0.8 : codeSet.Cases(i).F_FrNailM = 0.8 : codeSet.Cases(i).F_SuNailM = 0.8 : codeSet.Cases(i).F_PL = 0.8 : codeSet.Cases(i).F_EksB = 0.8
        codeSet.Cases(i).RcombPiles = 1 : codeSet.Cases(i).RcombHelical = 3 : codeSet.Cases(i).F_Slope = 0.8 : codeSet.Cases(i).F_Bearing = 1.96 : codeSet.Cases(i).F_Sliding = 0.8 : codeSet.Cases(i).F_BearingMSE = 1.13
        ''''Config
        codeSet.Cases(i).UseOnlyInSlope = True : codeSet.Cases(i).UseInSlope = True : codeSet.Cases(i).UseFS_STR_Nails = True : codeSet.Cases(i).FS_STR_NAILS = 0.8 : codeSet.Cases(i).UseCustomFS_DriveActive = False
        codeSet.Cases(i).FS_DriveActive = 0.8 : codeSet.Cases(i).UseCustomFS_DriveAtRest = False : codeSet.Cases(i).FS_DriveAtRest = 0.8 : codeSet.Cases(i).LinkCaseToSpecificSlopeCase = True : codeSet.Cases(i).SlopeLinkCase = 1 : codeSet.Cases(i).HasFSslopeRequirements = True : codeSet.Cases(i).FS_SlopeMinRequired_0General = 0.8
        codeSet.Cases(i).FS_SlopeMinRequired_1Excavate = 1.25
        codeSet.Cases(i).FS_SlopeMinRequired_2Temporary = 1.25 : codeSet.Cases(i).FS_SlopeMinRequired_3Permanent = 1.35
        codeSet.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.1 : codeSet.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.1
        codeSet.Cases(i).DivideRatEnd = True : codeSet.Cases(i).FS_STR_SoilNailFacing = 0.8 : codeSet.Cases(i).UseFS_STR_SoinNailFacing = False : codeSet.Cases(i).FS_STR_SoilNailFacingPermanent = 0.99
        codeSet.Cases(i).UseSoilReinf_FS = False
        If codeSet.Cases(i).UseSoilReinf_FS = True Then
            codeSet.Cases(i).FS_SteelStrip_Static = 1.5 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 1.3 : codeSet.Cases(i).FS_SteelGrid_Eq = 1.33
            codeSet.Cases(i).FS_Geosynthetics_Static = 1.5 : codeSet.Cases(i).FS_Geosynthetics_Eq = 1.25
        Else
            codeSet.Cases(i).FS_SteelStrip_Static = 0.8 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 0.8 : codeSet.Cases(i).FS_SteelGrid_Eq = 0.8
            codeSet.Cases(i).FS_Geosynthetics_Static = 0.8 : codeSet.Cases(i).FS_Geosynthetics_Eq = 0.8
        End If
        codeSet.Cases(i).UseCustomGravityWallFactors = False : codeSet.Cases(i).F_gWall_Bearing = 1.25 : codeSet.Cases(i).F_gWall_Sliding = 0.9
        codeSet.Cases(i).F_gBackFill_Bearing = 1.5 : codeSet.Cases(i).F_gBackFill_Sliding = 0.8
        If IsInclWater = True Then
            codeSet.Cases(i).UseExtendedAASHTOdefinitions = False : Call SetAASHTOcaseFactors(codeSet.Cases(i), 1, codeSet.Cases(i).UseExtendedAASHTOdefinitions)
            ' STRENGTH-1b pairs FS_WL = 0.4 with FS_WS = 1.75 and FS_WA = 1.4. In STRENGTH-1a both
            ' FS_WL and FS_WS are 1.75, so this is the one slot where the two differ.
            codeSet.Cases(i).FS_WL.SetValues(0.4, 0.4) : codeSet.Cases(i).FS_WS.SetValues(1.75, 1.75) : codeSet.Cases(i).FS_WA.SetValues(1.4, 1.4)
        End If
        ' Slot 4 holds the SERVICE case. Most of its load factors are 1 or 0.8 instead of 1.5:
        ' F_LP = 1, F_DriveEarth = 1 and F_ANCH_P = 1.1, the lowest anchor factor in the set.
        i = 4 : codeSet.Cases(i).Name = "Service Combination  SERVICE" : codeSet.Cases(i).Description = "DEFAULT 3-State"
        ' F_ANCH_P is 1.1 here against 1.35 in slots 0, 1, 2, 3, 5 and 6. F_LP = 1 is the only
        ' unit F_LP in the set.
        codeSet.Cases(i).F_C = 0.8 : codeSet.Cases(i).F_Fr = 0.8 : codeSet.Cases(i).F_Su = 0.8 : codeSet.Cases(i).F_EQ = 0.75 : codeSet.Cases(i).F_LP = 1 : codeSet.Cases(i).F_LV = 0.8 : codeSet.Cases(i).F_ANCH_P = 1.1
        codeSet.Cases(i).F_ANCH_T = 0.8 : codeSet.Cases(i).F_Wall = 0.8 : codeSet.Cases(i).F_gDSTAB = 0.8 : codeSet.Cases(i).F_gSTAB = 0.8 : codeSet.Cases(i).F_RES = 0.8 : codeSet.Cases(i).F_WaterDR = 0.8
        codeSet.Cases(i).F_WaterRES = 0.8 : codeSet.Cases(i).F_HYDgDST = 0.8 : codeSet.Cases(i).F_HYDgSTAB = 0.8 : codeSet.Cases(i).F_DriveEarth = 1 : codeSet.Cases(i).UseGlobalMultiplierInParatie = True
        codeSet.Cases(i).F_LPfavor = 0.8 : codeSet.Cases(i).F_LVfavor = 0.8 : codeSet.Cases(i).UseWallFS = True : codeSet.Cases(i).AllowFSgeoUSER = False : codeSet.Cases(i).IsService = True : codeSet.Cases(i).F_Qskin = 0.8 : codeSet.Cases(i).F_QskinNails = 1.8
        codeSet.Cases(i).F_QskinNailsTests = 1.82 : codeSet.Cases(i).F_CnailM = 0.8 : codeSet.Cases(i).F_FrNailM = 0.8 : codeSet.Cases(i).F_SuNailM = 0.8 : codeSet.Cases(i).F_PL = 0.8 : codeSet.Cases(i).F_EksB = 0.8
        codeSet.Cases(i).RcombPiles = 1 : codeSet.Cases(i).RcombHelical = 3 : codeSet.Cases(i).F_Slope = 0.8 : codeSet.Cases(i).F_Bearing = 0.8 : codeSet.Cases(i).F_Sliding = 0.8 : codeSet.Cases(i).F_BearingMSE = 1
        ''''Config
        codeSet.Cases(i).UseOnlyInSlope = True : codeSet.Cases(i).UseInSlope = True : codeSet.Cases(i).UseFS_STR_Nails = True : codeSet.Cases(i).FS_STR_NAILS = 0.8 : codeSet.Cases(i).UseCustomFS_DriveActive = False
        codeSet.Cases(i).FS_DriveActive = 0.8 : codeSet.Cases(i).UseCustomFS_DriveAtRest = False : codeSet.Cases(i).FS_DriveAtRest = 0.8 : codeSet.Cases(i).LinkCaseToSpecificSlopeCase = True : codeSet.Cases(i).SlopeLinkCase = 1 : codeSet.Cases(i).HasFSslopeRequirements = True : codeSet.Cases(i).FS_SlopeMinRequired_0General = 0.8
        codeSet.Cases(i).FS_SlopeMinRequired_1Excavate = 1.25
        codeSet.Cases(i).FS_SlopeMinRequired_2Temporary = 1.25 : codeSet.Cases(i).FS_SlopeMinRequired_3Permanent = 1.35
        codeSet.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.1 : codeSet.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.1
        codeSet.Cases(i).DivideRatEnd = True : codeSet.Cases(i).FS_STR_SoilNailFacing = 0.8 : codeSet.Cases(i).UseFS_STR_SoinNailFacing = False : codeSet.Cases(i).FS_STR_SoilNailFacingPermanent = 0.99
        codeSet.Cases(i).UseSoilReinf_FS = False
        If codeSet.Cases(i).UseSoilReinf_FS = True Then
            codeSet.Cases(i).FS_SteelStrip_Static = 1.5 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 1.3 : codeSet.Cases(i).FS_SteelGrid_Eq = 1.33
            codeSet.Cases(i).FS_Geosynthetics_Static = 1.5 : codeSet.Cases(i).FS_Geosynthetics_Eq = 1.25
        Else
            codeSet.Cases(i).FS_SteelStrip_Static = 0.8 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 0.8 : codeSet.Cases(i).FS_SteelGrid_Eq = 0.8
            codeSet.Cases(i).FS_Geosynthetics_Static = 0.8 : codeSet.Cases(i).FS_Geosynthetics_Eq = 0.8
        End If
        ' F_gWall_Bearing = 1 makes this slot's gravity-wall bearing factor differ from the 1.25
        ' used in slots 0 to 3 and 5.
        codeSet.Cases(i).UseCustomGravityWallFactors = False : codeSet.Cases(i).F_gWall_Bearing = 1 : codeSet.Cases(i).F_gWall_Sliding = 0.9
        codeSet.Cases(i).F_gBackFill_Bearing = 1.5 : codeSet.Cases(i).F_gBackFill_Sliding = 0.8
        If IsInclWater = True Then
            codeSet.Cases(i).UseExtendedAASHTOdefinitions = False : Call SetAASHTOcaseFactors(codeSet.Cases(i), 4, codeSet.Cases(i).UseExtendedAASHTOdefinitions)
            ' In water mode the service case stores FS_WL and FS_WS as 1, after
            ' SetAASHTOcaseFactors has run with index 4.
            codeSet.Cases(i).FS_WL.SetValues(1, 1) : codeSet.Cases(i).FS_WS.SetValues(1, 1)
        End If
        ' Slot 5 holds "SERVICE FS". Apart from F_LV = 1 it keeps the strength-level anchor,
        ' drive-earth and resistance factors (1.35, 1.5 and 0.9), but uses the service bearing
        ' values F_Bearing = 0.8 and F_BearingMSE = 1.
        i = 5 : codeSet.Cases(i).Name = "SERVICE FS" : codeSet.Cases(i).Description = "DEFAULT 5 FS"
        codeSet.Cases(i).F_C = 0.8 : codeSet.Cases(i).F_Fr = 0.8 : codeSet.Cases(i).F_Su = 0.8 : codeSet.Cases(i).F_EQ = 0.75 : codeSet.Cases(i).F_LP = 0.8 : codeSet.Cases(i).F_LV = 1 : codeSet.Cases(i).F_ANCH_P = 1.35
        codeSet.Cases(i).F_ANCH_T = 0.8 : codeSet.Cases(i).F_Wall = 0.8 : codeSet.Cases(i).F_gDSTAB = 0.8 : codeSet.Cases(i).F_gSTAB = 0.8 : codeSet.Cases(i).F_RES = 0.9 : codeSet.Cases(i).F_WaterDR = 0.8
        codeSet.Cases(i).F_WaterRES = 0.8 : codeSet.Cases(i).F_HYDgDST = 0.8 : codeSet.Cases(i).F_HYDgSTAB = 0.8 : codeSet.Cases(i).F_DriveEarth = 1.5 : codeSet.Cases(i).UseGlobalMultiplierInParatie = True
        codeSet.Cases(i).F_LPfavor = 0.8 : codeSet.Cases(i).F_LVfavor = 0.8 : codeSet.Cases(i).UseWallFS = True : codeSet.Cases(i).AllowFSgeoUSER = False : codeSet.Cases(i).IsService = True : codeSet.Cases(i).F_Qskin = 0.8 : codeSet.Cases(i).F_QskinNails = 1.8
        codeSet.Cases(i).F_QskinNailsTests = 1.82 : codeSet.Cases(i).F_CnailM = 0.8 : codeSet.Cases(i).F_FrNailM = 0.8 : codeSet.Cases(i).F_SuNailM = 0.8 : codeSet.Cases(i).F_PL = 0.8 : codeSet.Cases(i).F_EksB = 0.8
        codeSet.Cases(i).RcombPiles = 1 : codeSet.Cases(i).RcombHelical = 3 : codeSet.Cases(i).F_Slope = 0.8 : codeSet.Cases(i).F_Bearing = 0.8 : codeSet.Cases(i).F_Sliding = 0.8 : codeSet.Cases(i).F_BearingMSE = 1
        ''''Config
        codeSet.Cases(i).UseOnlyInSlope = True : codeSet.Cases(i).UseInSlope = True : codeSet.Cases(i).UseFS_STR_Nails = True : codeSet.Cases(i).FS_STR_NAILS = 0.8 : codeSet.Cases(i).UseCustomFS_DriveActive = False
        codeSet.Cases(i).FS_DriveActive = 0.8 : codeSet.Cases(i).UseCustomFS_DriveAtRest = False : codeSet.Cases(i).FS_DriveAtRest = 0.8 : codeSet.Cases(i).LinkCaseToSpecificSlopeCase = True : codeSet.Cases(i).SlopeLinkCase = 1 : codeSet.Cases(i).HasFSslopeRequirements = True : codeSet.Cases(i).FS_SlopeMinRequired_0General = 0.8
        codeSet.Cases(i).FS_SlopeMinRequired_1Excavate = 1.25
        codeSet.Cases(i).FS_SlopeMinRequired_2Temporary = 1.25 : codeSet.Cases(i).FS_SlopeMinRequired_3Permanent = 1.35
        codeSet.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.1 : codeSet.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.1
        codeSet.Cases(i).DivideRatEnd = True : codeSet.Cases(i).FS_STR_SoilNailFacing = 0.8 : codeSet.Cases(i).UseFS_STR_SoinNailFacing = False : codeSet.Cases(i).FS_STR_SoilNailFacingPermanent = 0.99
        codeSet.Cases(i).UseSoilReinf_FS = False
        If codeSet.Cases(i).UseSoilReinf_FS = True Then
            codeSet.Cases(i).FS_SteelStrip_Static = 1.5 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 1.3 : codeSet.Cases(i).FS_SteelGrid_Eq = 1.33
            codeSet.Cases(i).FS_Geosynthetics_Static = 1.5 : codeSet.Cases(i).FS_Geosynthetics_Eq = 1.25
        Else
            codeSet.Cases(i).FS_SteelStrip_Static = 0.8 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
            codeSet.Cases(i).FS_SteelGrid_Static = 0.8 : codeSet.Cases(i).FS_SteelGrid_Eq = 0.8
            codeSet.Cases(i).FS_Geosynthetics_Static = 0.8 : codeSet.Cases(i).FS_Geosynthetics_Eq = 0.8
        End If
        codeSet.Cases(i).UseCustomGravityWallFactors = False : codeSet.Cases(i).F_gWall_Bearing = 1.25 : codeSet.Cases(i).F_gWall_Sliding = 0.9
        codeSet.Cases(i).F_gBackFill_Bearing = 1.5 : codeSet.Cases(i).F_gBackFill_Sliding = 0.8
        If IsInclWater = True Then
            codeSet.Cases(i).UseExtendedAASHTOdefinitions = False : Call SetAASHTOcaseFactors(codeSet.Cases(i), 5, codeSet.Cases(i).UseExtendedAASHTOdefinitions)
            ' This slot stores FS_WL and FS_WS as 0.8, after SetAASHTOcaseFactors has run with
            ' index 5.
            codeSet.Cases(i).FS_WL.SetValues(0.8, 0.8) : codeSet.Cases(i).FS_WS.SetValues(0.8, 0.8)
        End If
        ' Slot 6 exists only when ResetCases(6) ran at the top, so the whole block stays inside
        ' this test. With IsInclWater False, index 6 is never touched.
        If IsInclWater = True Then
            ' Slot 6 holds the traditional "NW" service case. Nearly every factor is 0.8; the
            ' exceptions are F_EQ = 0.75, F_ANCH_P = 1.35, and F_Bearing and F_gWall_Bearing at
            ' 1.13.
            i = 6 : codeSet.Cases(i).Name = "Service Combination NW (Traditional Design)" : codeSet.Cases(i).Description = "DEFAULT 0-State"
            codeSet.Cases(i).F_C = 0.8 : codeSet.Cases(i).F_Fr = 0.8 : codeSet.Cases(i).F_Su = 0.8 : codeSet.Cases(i).F_EQ = 0.75 : codeSet.Cases(i).F_LP = 0.8 : codeSet.Cases(i).F_LV = 0.8 : codeSet.Cases(i).F_ANCH_P = 1.35
            codeSet.Cases(i).F_ANCH_T = 0.8 : codeSet.Cases(i).F_Wall = 0.8 : codeSet.Cases(i).F_gDSTAB = 0.8 : codeSet.Cases(i).F_gSTAB = 0.8 : codeSet.Cases(i).F_RES = 0.8 : codeSet.Cases(i).F_WaterDR = 0.8
            codeSet.Cases(i).F_WaterRES = 0.8 : codeSet.Cases(i).F_HYDgDST = 0.8 : codeSet.Cases(i).F_HYDgSTAB = 0.8 : codeSet.Cases(i).F_DriveEarth = 0.8 : codeSet.Cases(i).UseGlobalMultiplierInParatie = True
            codeSet.Cases(i).F_LPfavor = 0.8 : codeSet.Cases(i).F_LVfavor = 0.8 : codeSet.Cases(i).UseWallFS = True : codeSet.Cases(i).AllowFSgeoUSER = False : codeSet.Cases(i).IsService = True : codeSet.Cases(i).F_Qskin = 0.8 : codeSet.Cases(i).F_QskinNails = 1.8
            codeSet.Cases(i).F_QskinNailsTests = 1.82 : codeSet.Cases(i).F_CnailM = 0.8 : codeSet.Cases(i).F_FrNailM = 0.8 : codeSet.Cases(i).F_SuNailM = 0.8 : codeSet.Cases(i).F_PL = 0.8 : codeSet.Cases(i).F_EksB = 0.8
            codeSet.Cases(i).RcombPiles = 1 : codeSet.Cases(i).RcombHelical = 3 : codeSet.Cases(i).F_Slope = 0.8 : codeSet.Cases(i).F_Bearing = 1.13 : codeSet.Cases(i).F_Sliding = 0.8 : codeSet.Cases(i).F_BearingMSE = 0.8
            ''''Config
            codeSet.Cases(i).UseOnlyInSlope = True : codeSet.Cases(i).UseInSlope = True : codeSet.Cases(i).UseFS_STR_Nails = True : codeSet.Cases(i).FS_STR_NAILS = 0.8 : codeSet.Cases(i).UseCustomFS_DriveActive = False
            codeSet.Cases(i).FS_DriveActive = 0.8 : codeSet.Cases(i).UseCustomFS_DriveAtRest = False : codeSet.Cases(i).FS_DriveAtRest = 0.8 : codeSet.Cases(i).LinkCaseToSpecificSlopeCase = True : codeSet.Cases(i).SlopeLinkCase = 1 : codeSet.Cases(i).HasFSslopeRequirements = True : codeSet.Cases(i).FS_SlopeMinRequired_0General = 0.8
            codeSet.Cases(i).FS_SlopeMinRequired_1Excavate = 1.25
            codeSet.Cases(i).FS_SlopeMinRequired_2Temporary = 1.25 : codeSet.Cases(i).FS_SlopeMinRequired_3Permanent = 1.35
            codeSet.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.1 : codeSet.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.1
            codeSet.Cases(i).DivideRatEnd = True : codeSet.Cases(i).FS_STR_SoilNailFacing = 0.8 : codeSet.Cases(i).UseFS_STR_SoinNailFacing = False : codeSet.Cases(i).FS_STR_SoilNailFacingPermanent = 0.99
            codeSet.Cases(i).UseSoilReinf_FS = False
            If codeSet.Cases(i).UseSoilReinf_FS = True Then
                codeSet.Cases(i).FS_SteelStrip_Static = 1.5 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
                codeSet.Cases(i).FS_SteelGrid_Static = 1.3 : codeSet.Cases(i).FS_SteelGrid_Eq = 1.33
                codeSet.Cases(i).FS_Geosynthetics_Static = 1.5 : codeSet.Cases(i).FS_Geosynthetics_Eq = 1.25
            Else
                codeSet.Cases(i).FS_SteelStrip_Static = 0.8 : codeSet.Cases(i).FS_SteelStrip_Eq = 0.8
                codeSet.Cases(i).FS_SteelGrid_Static = 0.8 : codeSet.Cases(i).FS_SteelGrid_Eq = 0.8
                codeSet.Cases(i).FS_Geosynthetics_Static = 0.8 : codeSet.Cases(i).FS_Geosynthetics_Eq = 0.8
            End If
            codeSet.Cases(i).UseCustomGravityWallFactors = False : codeSet.Cases(i).F_gWall_Bearing = 1.13 : codeSet.Cases(i).F_gWall_Sliding = 0.9
            codeSet.Cases(i).F_gBackFill_Bearing = 1.5 : codeSet.Cases(i).F_gBackFill_Sliding = 0.8
            ' No inner IsInclWater test is needed here, because the whole block already runs only
            ' in water mode. The call gets index 6, and FS_WL and FS_WS are then both set to 1.13,
            ' matching this slot's F_Bearing value.
            codeSet.Cases(i).UseExtendedAASHTOdefinitions = False : Call SetAASHTOcaseFactors(codeSet.Cases(i), 6, codeSet.Cases(i).UseExtendedAASHTOdefinitions)
            codeSet.Cases(i).FS_WL.SetValues(1.13, 1.13) : codeSet.Cases(i).FS_WS.SetValues(1.13, 1.13)
        End If
    End Sub
End Module
