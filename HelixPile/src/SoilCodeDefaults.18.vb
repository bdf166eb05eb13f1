' Fills a SoilCodeSet with preset partial-factor cases, one routine per preset. Each routine
' resets the case list and then writes every field from BinaryResources lookups keyed by small
' integers or by the constants CodeFifty and CodeFiftyTwo. Each routine sets the set's name and
' general mode, then writes three blocks in a fixed order: a design case that also sizes and seeds
' the pile resistance table, an accidental case, and a manual case. Each block ends with
' Set_MSE_DefaultParameters on the case just written, so that call runs after all of the block's
' own assignments. The two routines share one layout and differ in their names, descriptions and a
' few lookups noted at those lines.
Partial Module SoilCodeDefaults

    ''' <summary>
    ''' Builds the ground-anchor preset in codeSet in place. Because codeSet is passed ByRef and the
    ''' With block works on the parameter itself, the edits reach the caller's variable whether
    ''' SoilCodeSet is a class or a structure. No factor is a literal here: changing a default means
    ''' changing the lookup key or the resource behind it.
    ''' </summary>
    Public Sub Set_BS_EC7_Standard_UpdatedGroundAnchors(ByRef codeSet As SoilCodeSet)
        With codeSet
            ' This must run before any .Cases access, since every later line indexes into the case
            ' list. Its argument comes from key 3, the same key that later gives the manual case's
            ' index, so both change together if that resource changes.
            .ResetCases(BinaryResources.GetInt(3))

            ' The doubled quotes put literal quotation marks around Extreme inside the stored
            ' name.
            .Name = "United Kingdom Standard-With ""Extreme"" Test Cases for Ground Anchors (including both D and A2 design approaches)"
            ' Integer lookups become Booleans by comparing them with zero, so any nonzero resource
            ' value reads as True. The same conversion is used for every flag below.
            .HasGeneralCodeMode = BinaryResources.GetInt(0) <> 0
            .GeneralCodeMode = BinaryResources.GetInt(1)

            ' idxDAdesign is read from key 1, the same key the following lines pass straight to
            ' .Cases. The two forms reach one case only while that lookup yields the same index on
            ' each call, so a line should not be moved from one form to the other without that
            ' holding.
            Dim idxDAdesign As Integer = BinaryResources.GetInt(1)
            .Cases(BinaryResources.GetInt(1)).Name = "BS_EC7_GEO Cases: Design Approach A1 and DA3 (DA2*) combined"
            ' The three sentences are joined with vbNewLine, so the description is stored as three
            ' lines of text. The factor arithmetic quoted in it is prose only and sets no field.
            .Cases(BinaryResources.GetInt(1)).Description = "These cases combine the Design Approach A1 for piles and retaining structures and the Approach DA3 following the recommendation of the design code for slopes and ground anchors stability analysis (DA2* for ground anchors)." _
            & vbNewLine & "Combined approach is performed by governing EQ(6.10) (GEO and STR ULS limit states combined) for retaining wall design and with respective partial safety factors following DA1-2 for slope stability analysis following by DA-3 set of partial factors." _
            & vbNewLine & "An additional set of partial factors for the design of ground anchors is performed such that ground strength partial factor and partial safety factor following EQ(6.6b) is calculated as 1.1*1.25=1.35 which best represents the DA2* requirements."
            ' The three soil strength factors F_C, F_Fr and F_Su all share lookup 9 in this design
            ' case, while the accidental and manual blocks use other keys for them.
            .Cases(BinaryResources.GetInt(1)).F_C = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_Fr = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_Su = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_EQ = BinaryResources.GetDouble(8)
            ' F_LP and F_LV use keys 897 and 83 here. The accidental block uses keys 9 and 4, and
            ' the manual block uses key 9 for both, so load factors are the main difference
            ' between the three cases.
            .Cases(BinaryResources.GetInt(1)).F_LP = BinaryResources.GetDouble(897)
            .Cases(BinaryResources.GetInt(1)).F_LV = BinaryResources.GetDouble(83)
            ' Both anchor factors read key 102 in every block of both routines. They only diverge
            ' from each other if one of these lines is given a new key.
            .Cases(BinaryResources.GetInt(1)).F_ANCH_P = BinaryResources.GetDouble(102)
            .Cases(BinaryResources.GetInt(1)).F_ANCH_T = BinaryResources.GetDouble(102)
            .Cases(BinaryResources.GetInt(1)).F_Wall = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_gDSTAB = BinaryResources.GetDouble(102)
            .Cases(BinaryResources.GetInt(1)).F_gSTAB = BinaryResources.GetDouble(247)
            .Cases(BinaryResources.GetInt(1)).F_RES = BinaryResources.GetDouble(9)
            ' F_WaterDR, F_HYDgDST and F_DriveEarth use key 897 in this block. The accidental
            ' block keeps key 897 only for F_HYDgDST, and the manual block uses key 9 for all
            ' three.
            .Cases(BinaryResources.GetInt(1)).F_WaterDR = BinaryResources.GetDouble(897)
            .Cases(BinaryResources.GetInt(1)).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_HYDgDST = BinaryResources.GetDouble(897)
            .Cases(BinaryResources.GetInt(1)).F_HYDgSTAB = BinaryResources.GetDouble(247)
            .Cases(BinaryResources.GetInt(1)).F_DriveEarth = BinaryResources.GetDouble(897)
            ' UseGlobalMultiplierInParatie reads key 0 here, but key 1 in the accidental and
            ' manual blocks. This design case therefore differs from the other two whenever those
            ' keys give different truth values.
            .Cases(BinaryResources.GetInt(1)).UseGlobalMultiplierInParatie = BinaryResources.GetInt(0) <> 0
            .Cases(BinaryResources.GetInt(1)).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(BinaryResources.GetInt(1)).UseWallFS = BinaryResources.GetInt(0) <> 0
            ' In this routine the design case takes AllowFSgeoUSER from key 1.
            ' Set_BS_EC7_Standard_AndAccidental reads key 0 for the same field.
            .Cases(BinaryResources.GetInt(1)).AllowFSgeoUSER = BinaryResources.GetInt(1) <> 0
            .Cases(BinaryResources.GetInt(1)).IsService = BinaryResources.GetInt(1) <> 0
            .Cases(BinaryResources.GetInt(1)).F_Qskin = BinaryResources.GetDouble(9)
            ' F_QskinNails copies F_Qskin, so it must stay after the line above. Placed earlier,
            ' it would pick up whatever F_Qskin held after ResetCases.
            .Cases(BinaryResources.GetInt(1)).F_QskinNails = .Cases(BinaryResources.GetInt(1)).F_Qskin
            ' From here on this block writes through idxDAdesign instead of repeating the lookup.
            ' The nail strength factors and F_PL and F_EksB all share key 9 in this case.
            .Cases(idxDAdesign).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_SuNailM = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_PL = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_EksB = BinaryResources.GetDouble(9)

            ' Both dimensions of the pile resistance table come from key 3. The resize must come
            ' before the next line, which hands .PileResistanceCases to SetDefaultEC7 to be
            ' filled.
            .RedimPileResistanceCases(BinaryResources.GetInt(3), BinaryResources.GetInt(3))
            ' The PileResistanceFactors object is built from key 1 and used only for this one
            ' call, then dropped. Call is required because Visual Basic does not accept a method
            ' call on a New expression as a bare statement.
            Call New PileResistanceFactors(BinaryResources.GetInt(1)).SetDefaultEC7(.PileResistanceCases)

            ' RcombPiles and RcombHelical are integer selections, not flags, and read key 1 here.
            ' The accidental and manual blocks read key 2.
            .Cases(BinaryResources.GetInt(1)).RcombPiles = BinaryResources.GetInt(1)
            .Cases(BinaryResources.GetInt(1)).RcombHelical = BinaryResources.GetInt(1)
            .Cases(BinaryResources.GetInt(1)).F_Slope = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_Bearing = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_BearingMSE = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_Sliding = BinaryResources.GetDouble(9)
            ' UseOnlyInSlope and UseInSlope read different keys, 1 and 0. The pairing is the same
            ' in all three blocks of both routines.
            .Cases(BinaryResources.GetInt(1)).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(BinaryResources.GetInt(1)).UseInSlope = BinaryResources.GetInt(0) <> 0
            ' The nail structural factor is stored next to its enabling flag. FS_STR_NAILS is
            ' filled whatever the flag turns out to be, so a later toggle finds a value already
            ' present.
            .Cases(idxDAdesign).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_STR_NAILS = BinaryResources.GetDouble(9)

            ' Each custom driving-earth flag is followed by its factor. Both factors are written
            ' regardless of the flags, with key 9 used throughout.
            .Cases(idxDAdesign).UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_DriveActive = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_DriveAtRest = BinaryResources.GetDouble(9)
            ' SlopeLinkCase is an index taken from key 1, the same key that selected this design
            ' case. Every block links to that case's index, including the accidental and manual
            ' ones.
            .Cases(idxDAdesign).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).SlopeLinkCase = BinaryResources.GetInt(1)
            ' The minimum slope safety values are filled even though HasFSslopeRequirements comes
            ' from key 0. The general minimum uses key 9 and the five situation-specific minimums
            ' share key 3. Their assignment order, with ExtremeWater before ExtremeEQK, has no
            ' effect because the fields are independent.
            .Cases(idxDAdesign).HasFSslopeRequirements = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .Cases(idxDAdesign).DivideRatEnd = BinaryResources.GetInt(1) <> 0
            ' The soil-nail facing factors use key 897 for the temporary value and key 83 for the
            ' permanent one, with the enabling flag in between from key 0. The manual block
            ' instead reads key 102 for both facing values.
            .Cases(idxDAdesign).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(idxDAdesign).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            ' Set_MSE_DefaultParameters is called last for this case, with a Boolean made from key
            ' 1. Because it follows every field write, anything it assigns to this case overrides
            ' the values set above.
            Set_MSE_DefaultParameters(.Cases(idxDAdesign), BinaryResources.GetInt(1) <> 0)


            ' Accidental cases
            idxDAdesign = BinaryResources.GetInt(0)
            .Cases(idxDAdesign).Name = "BS_EC7_ACC"
            ' The strength factors read the constants CodeFifty and CodeFiftyTwo as lookup keys
            ' rather than small literals. F_C and F_Fr share CodeFifty, while F_Su and F_SuNailM
            ' share CodeFiftyTwo.
            .Cases(idxDAdesign).F_C = BinaryResources.GetDouble(CodeFifty)
            .Cases(idxDAdesign).F_Fr = BinaryResources.GetDouble(CodeFifty)
            .Cases(idxDAdesign).F_Su = BinaryResources.GetDouble(CodeFiftyTwo)
            .Cases(idxDAdesign).F_EQ = BinaryResources.GetDouble(8)
            .Cases(idxDAdesign).F_LP = BinaryResources.GetDouble(9)
            ' F_LV reads key 4, which no other block in either routine uses.
            .Cases(idxDAdesign).F_LV = BinaryResources.GetDouble(4)
            .Cases(idxDAdesign).F_ANCH_P = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).F_ANCH_T = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).F_Wall = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_gDSTAB = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).F_gSTAB = BinaryResources.GetDouble(247)
            .Cases(idxDAdesign).F_RES = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_HYDgDST = BinaryResources.GetDouble(897)
            .Cases(idxDAdesign).F_HYDgSTAB = BinaryResources.GetDouble(247)
            .Cases(idxDAdesign).F_DriveEarth = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(idxDAdesign).UseWallFS = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).AllowFSgeoUSER = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).IsService = BinaryResources.GetInt(1) <> 0
            ' In this routine the accidental F_Qskin reads key 9.
            ' Set_BS_EC7_Standard_AndAccidental reads CodeFiftyTwo for the same field.
            .Cases(idxDAdesign).F_Qskin = BinaryResources.GetDouble(9)
            ' The nail strength factors use keys 897 and 475, apart from the soil strength keys
            ' used above, so nails and soil are factored separately in this case.
            .Cases(idxDAdesign).F_FrNailM = BinaryResources.GetDouble(897)
            .Cases(idxDAdesign).F_CnailM = BinaryResources.GetDouble(475)
            .Cases(idxDAdesign).F_SuNailM = BinaryResources.GetDouble(CodeFiftyTwo)
            .Cases(idxDAdesign).F_PL = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_EksB = BinaryResources.GetDouble(9)
            ' This copy must follow the F_Qskin assignment in this block. It keeps the two skin
            ' factors equal for the accidental case.
            .Cases(idxDAdesign).F_QskinNails = .Cases(idxDAdesign).F_Qskin

            ' Key 2 selects the combination for both piles and helical piles in the accidental
            ' case, as it does in the manual case.
            .Cases(idxDAdesign).RcombPiles = BinaryResources.GetInt(2)
            .Cases(idxDAdesign).RcombHelical = BinaryResources.GetInt(2)
            .Cases(idxDAdesign).F_Slope = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_Bearing = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_BearingMSE = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).UseInSlope = BinaryResources.GetInt(0) <> 0

            .Cases(idxDAdesign).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_STR_NAILS = BinaryResources.GetDouble(9)

            .Cases(idxDAdesign).UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_DriveActive = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_DriveAtRest = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).SlopeLinkCase = BinaryResources.GetInt(1)
            .Cases(idxDAdesign).HasFSslopeRequirements = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)


            .Cases(idxDAdesign).DivideRatEnd = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(idxDAdesign).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)


            ' The MSE defaults are applied after the accidental case's own fields, with the same
            ' key-1 flag as the design case.
            Set_MSE_DefaultParameters(.Cases(idxDAdesign), BinaryResources.GetInt(1) <> 0)


            ' Manual Cases
            idxDAdesign = BinaryResources.GetInt(3)
            ' The word Disabled is part of the name string only. No field written in this block is
            ' named for turning the case on or off.
            .Cases(idxDAdesign).Name = "Manual 1 (Disabled)"
            ' Keys 974 and 2890 appear only in the manual blocks. F_C, F_Fr and both nail friction
            ' and cohesion factors share key 974, while F_Su, F_Qskin and F_SuNailM share key
            ' 2890.
            .Cases(idxDAdesign).F_C = BinaryResources.GetDouble(974)
            .Cases(idxDAdesign).F_Fr = BinaryResources.GetDouble(974)
            .Cases(idxDAdesign).F_Su = BinaryResources.GetDouble(2890)
            .Cases(idxDAdesign).F_EQ = BinaryResources.GetDouble(8)
            .Cases(idxDAdesign).F_LP = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_LV = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_ANCH_P = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).F_ANCH_T = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).F_Wall = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_gDSTAB = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).F_gSTAB = BinaryResources.GetDouble(247)
            .Cases(idxDAdesign).F_RES = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_WaterRES = BinaryResources.GetDouble(9)
            ' F_HYDgDST reads key 9 here, while the design and accidental blocks read key 897.
            .Cases(idxDAdesign).F_HYDgDST = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_HYDgSTAB = BinaryResources.GetDouble(247)
            .Cases(idxDAdesign).F_DriveEarth = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(idxDAdesign).UseWallFS = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).AllowFSgeoUSER = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).IsService = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).F_Qskin = BinaryResources.GetDouble(2890)
            .Cases(idxDAdesign).F_FrNailM = BinaryResources.GetDouble(974)
            .Cases(idxDAdesign).F_CnailM = BinaryResources.GetDouble(974)
            .Cases(idxDAdesign).F_SuNailM = BinaryResources.GetDouble(2890)
            .Cases(idxDAdesign).F_PL = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_EksB = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_QskinNails = .Cases(idxDAdesign).F_Qskin

            .Cases(idxDAdesign).RcombPiles = BinaryResources.GetInt(2)
            .Cases(idxDAdesign).RcombHelical = BinaryResources.GetInt(2)

            .Cases(idxDAdesign).F_Slope = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_Bearing = BinaryResources.GetDouble(9)
            ' Unlike the other two blocks, which read key 9 separately, F_BearingMSE here copies
            ' F_Bearing. It must stay below the F_Bearing line to pick up this case's value.
            .Cases(idxDAdesign).F_BearingMSE = .Cases(idxDAdesign).F_Bearing
            .Cases(idxDAdesign).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).UseInSlope = BinaryResources.GetInt(0) <> 0

            .Cases(idxDAdesign).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_STR_NAILS = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_DriveActive = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_DriveAtRest = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).SlopeLinkCase = BinaryResources.GetInt(1)
            .Cases(idxDAdesign).HasFSslopeRequirements = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .Cases(idxDAdesign).DivideRatEnd = BinaryResources.GetInt(1) <> 0
            ' Both facing values read key 102, so in the manual case the temporary and permanent
            ' values are equal.
            .Cases(idxDAdesign).FS_STR_SoilNailFacing = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(102)

            ' As in the other blocks, the MSE defaults are applied last, so they take effect over
            ' this case's own assignments.
            Set_MSE_DefaultParameters(.Cases(idxDAdesign), BinaryResources.GetInt(1) <> 0)
        End With
    End Sub

    ''' <summary>
    ''' Uses the same block layout as Set_BS_EC7_Standard_UpdatedGroundAnchors. It differs in the
    ''' set and case names, the description, the design case's AllowFSgeoUSER key, and how F_Qskin
    ''' is obtained for the design and accidental cases.
    ''' </summary>
    Public Sub Set_BS_EC7_Standard_AndAccidental(ByRef codeSet As SoilCodeSet)
        With codeSet
            ' As in the other routine, this reset must come before any .Cases access. Its argument
            ' shares key 3 with the manual case index and the pile resistance table dimensions.
            .ResetCases(BinaryResources.GetInt(3))

            .Name = "United Kingdom Standard-With ""Extreme"" Test Cases"
            .HasGeneralCodeMode = BinaryResources.GetInt(0) <> 0
            .GeneralCodeMode = BinaryResources.GetInt(1)

            ' The design case is again addressed both by a key-1 lookup and by idxDAdesign read
            ' from key 1. Both forms reach one case only while that lookup returns the same index
            ' each time.
            Dim idxDAdesign As Integer = BinaryResources.GetInt(1)
            .Cases(BinaryResources.GetInt(1)).Name = "BS_EC7_GEO Cases: Design Approach DA1_1 and DA1_2 (DA2) combined"
            ' Two sentences joined by vbNewLine form a two-line description. Only the text differs
            ' from the other routine; the factor fields below are unaffected by it.
            .Cases(BinaryResources.GetInt(1)).Description = "These cases combine the Approaches DA1_1 and DA1_2 from design codes for piles and retaining structures and the approach DA2 following the recommendation of the design code for slopes and ground anchors stability analysis." _
            & vbNewLine & "Combined approach is performed by governing EQ(6.10) (GEO and STR ULS limit states combined) for retaining wall design and with DA1_2 set of partial factors for slope stability analysis in accordance with EC7 DA2 factor for resistance."
            .Cases(BinaryResources.GetInt(1)).F_C = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_Fr = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_Su = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_EQ = BinaryResources.GetDouble(8)
            .Cases(BinaryResources.GetInt(1)).F_LP = BinaryResources.GetDouble(897)
            .Cases(BinaryResources.GetInt(1)).F_LV = BinaryResources.GetDouble(83)
            .Cases(BinaryResources.GetInt(1)).F_ANCH_P = BinaryResources.GetDouble(102)
            .Cases(BinaryResources.GetInt(1)).F_ANCH_T = BinaryResources.GetDouble(102)
            .Cases(BinaryResources.GetInt(1)).F_Wall = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_gDSTAB = BinaryResources.GetDouble(102)
            .Cases(BinaryResources.GetInt(1)).F_gSTAB = BinaryResources.GetDouble(247)
            .Cases(BinaryResources.GetInt(1)).F_RES = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_WaterDR = BinaryResources.GetDouble(897)
            .Cases(BinaryResources.GetInt(1)).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_HYDgDST = BinaryResources.GetDouble(897)
            .Cases(BinaryResources.GetInt(1)).F_HYDgSTAB = BinaryResources.GetDouble(247)
            .Cases(BinaryResources.GetInt(1)).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(BinaryResources.GetInt(1)).UseGlobalMultiplierInParatie = BinaryResources.GetInt(0) <> 0
            .Cases(BinaryResources.GetInt(1)).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(BinaryResources.GetInt(1)).UseWallFS = BinaryResources.GetInt(0) <> 0
            ' This routine reads key 0 for the design case's AllowFSgeoUSER, where the
            ' ground-anchor routine reads key 1. This is the only flag that differs between the
            ' two design cases.
            .Cases(BinaryResources.GetInt(1)).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .Cases(BinaryResources.GetInt(1)).IsService = BinaryResources.GetInt(1) <> 0
            ' F_Qskin copies F_Su instead of reading its own key, and F_QskinNails then copies
            ' F_Qskin. Both skin factors therefore follow the F_Su assignment above, and these two
            ' lines must stay after it and in this order.
            .Cases(BinaryResources.GetInt(1)).F_Qskin = .Cases(BinaryResources.GetInt(1)).F_Su
            .Cases(BinaryResources.GetInt(1)).F_QskinNails = .Cases(BinaryResources.GetInt(1)).F_Qskin
            .Cases(idxDAdesign).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_SuNailM = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_PL = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_EksB = BinaryResources.GetDouble(9)

            ' The resize must still precede SetDefaultEC7 so the seeded table has the dimensions
            ' from key 3.
            .RedimPileResistanceCases(BinaryResources.GetInt(3), BinaryResources.GetInt(3))
            ' As in the other routine, the factor object is built from key 1, used for this one
            ' call and discarded. Only what SetDefaultEC7 writes into .PileResistanceCases
            ' remains.
            Call New PileResistanceFactors(BinaryResources.GetInt(1)).SetDefaultEC7(.PileResistanceCases)

            .Cases(BinaryResources.GetInt(1)).RcombPiles = BinaryResources.GetInt(1)
            .Cases(BinaryResources.GetInt(1)).RcombHelical = BinaryResources.GetInt(1)
            .Cases(BinaryResources.GetInt(1)).F_Slope = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_Bearing = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_BearingMSE = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(BinaryResources.GetInt(1)).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(BinaryResources.GetInt(1)).UseInSlope = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_STR_NAILS = BinaryResources.GetDouble(9)

            .Cases(idxDAdesign).UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_DriveActive = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_DriveAtRest = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            ' SlopeLinkCase again points at the key-1 index, so the design case links to its own
            ' index.
            .Cases(idxDAdesign).SlopeLinkCase = BinaryResources.GetInt(1)
            .Cases(idxDAdesign).HasFSslopeRequirements = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .Cases(idxDAdesign).DivideRatEnd = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(idxDAdesign).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            ' The MSE defaults run after every field of the design case, so they override any
            ' overlapping assignment above.
            Set_MSE_DefaultParameters(.Cases(idxDAdesign), BinaryResources.GetInt(1) <> 0)


            ' Accidental cases
            idxDAdesign = BinaryResources.GetInt(0)
            .Cases(idxDAdesign).Name = "BS_EC7_ACC"
            .Cases(idxDAdesign).F_C = BinaryResources.GetDouble(CodeFifty)
            .Cases(idxDAdesign).F_Fr = BinaryResources.GetDouble(CodeFifty)
            .Cases(idxDAdesign).F_Su = BinaryResources.GetDouble(CodeFiftyTwo)
            .Cases(idxDAdesign).F_EQ = BinaryResources.GetDouble(8)
            .Cases(idxDAdesign).F_LP = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_LV = BinaryResources.GetDouble(4)
            .Cases(idxDAdesign).F_ANCH_P = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).F_ANCH_T = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).F_Wall = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_gDSTAB = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).F_gSTAB = BinaryResources.GetDouble(247)
            .Cases(idxDAdesign).F_RES = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_HYDgDST = BinaryResources.GetDouble(897)
            .Cases(idxDAdesign).F_HYDgSTAB = BinaryResources.GetDouble(247)
            .Cases(idxDAdesign).F_DriveEarth = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(idxDAdesign).UseWallFS = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).AllowFSgeoUSER = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).IsService = BinaryResources.GetInt(1) <> 0
            ' F_Qskin reads CodeFiftyTwo, the same key as F_Su and F_SuNailM in this block. The
            ' ground-anchor routine reads key 9 here instead.
            .Cases(idxDAdesign).F_Qskin = BinaryResources.GetDouble(CodeFiftyTwo)
            .Cases(idxDAdesign).F_FrNailM = BinaryResources.GetDouble(897)
            .Cases(idxDAdesign).F_CnailM = BinaryResources.GetDouble(475)
            .Cases(idxDAdesign).F_SuNailM = BinaryResources.GetDouble(CodeFiftyTwo)
            .Cases(idxDAdesign).F_PL = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_EksB = BinaryResources.GetDouble(9)
            ' This copy keeps F_QskinNails equal to the CodeFiftyTwo value just stored. It must
            ' not move above the F_Qskin line.
            .Cases(idxDAdesign).F_QskinNails = .Cases(idxDAdesign).F_Qskin

            .Cases(idxDAdesign).RcombPiles = BinaryResources.GetInt(2)
            .Cases(idxDAdesign).RcombHelical = BinaryResources.GetInt(2)
            .Cases(idxDAdesign).F_Slope = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_Bearing = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_BearingMSE = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).UseInSlope = BinaryResources.GetInt(0) <> 0

            .Cases(idxDAdesign).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_STR_NAILS = BinaryResources.GetDouble(9)

            .Cases(idxDAdesign).UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_DriveActive = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_DriveAtRest = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).SlopeLinkCase = BinaryResources.GetInt(1)
            .Cases(idxDAdesign).HasFSslopeRequirements = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)


            .Cases(idxDAdesign).DivideRatEnd = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(idxDAdesign).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)


            ' The accidental case's MSE defaults are applied last, with the key-1 flag.
            Set_MSE_DefaultParameters(.Cases(idxDAdesign), BinaryResources.GetInt(1) <> 0)


            ' Manual Cases
            idxDAdesign = BinaryResources.GetInt(3)
            .Cases(idxDAdesign).Name = "Manual 1 (Disabled)"
            .Cases(idxDAdesign).F_C = BinaryResources.GetDouble(974)
            .Cases(idxDAdesign).F_Fr = BinaryResources.GetDouble(974)
            .Cases(idxDAdesign).F_Su = BinaryResources.GetDouble(2890)
            .Cases(idxDAdesign).F_EQ = BinaryResources.GetDouble(8)
            .Cases(idxDAdesign).F_LP = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_LV = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_ANCH_P = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).F_ANCH_T = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).F_Wall = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_gDSTAB = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).F_gSTAB = BinaryResources.GetDouble(247)
            .Cases(idxDAdesign).F_RES = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_HYDgDST = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_HYDgSTAB = BinaryResources.GetDouble(247)
            .Cases(idxDAdesign).F_DriveEarth = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(idxDAdesign).UseWallFS = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).AllowFSgeoUSER = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).IsService = BinaryResources.GetInt(1) <> 0
            ' The manual blocks of the two routines read the same keys field for field. Editing
            ' one without the other makes the presets diverge.
            .Cases(idxDAdesign).F_Qskin = BinaryResources.GetDouble(2890)
            .Cases(idxDAdesign).F_FrNailM = BinaryResources.GetDouble(974)
            .Cases(idxDAdesign).F_CnailM = BinaryResources.GetDouble(974)
            .Cases(idxDAdesign).F_SuNailM = BinaryResources.GetDouble(2890)
            .Cases(idxDAdesign).F_PL = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_EksB = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_QskinNails = .Cases(idxDAdesign).F_Qskin

            .Cases(idxDAdesign).RcombPiles = BinaryResources.GetInt(2)
            .Cases(idxDAdesign).RcombHelical = BinaryResources.GetInt(2)

            .Cases(idxDAdesign).F_Slope = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).F_Bearing = BinaryResources.GetDouble(9)
            ' F_BearingMSE copies F_Bearing from the line above, as in the other routine's manual
            ' case.
            .Cases(idxDAdesign).F_BearingMSE = .Cases(idxDAdesign).F_Bearing
            .Cases(idxDAdesign).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).UseInSlope = BinaryResources.GetInt(0) <> 0

            .Cases(idxDAdesign).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_STR_NAILS = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_DriveActive = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).FS_DriveAtRest = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(idxDAdesign).SlopeLinkCase = BinaryResources.GetInt(1)
            .Cases(idxDAdesign).HasFSslopeRequirements = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(idxDAdesign).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(idxDAdesign).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .Cases(idxDAdesign).DivideRatEnd = BinaryResources.GetInt(1) <> 0
            ' The temporary and permanent facing values both read key 102 in the manual case.
            .Cases(idxDAdesign).FS_STR_SoilNailFacing = BinaryResources.GetDouble(102)
            .Cases(idxDAdesign).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(idxDAdesign).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(102)

            ' This last call applies the MSE defaults to the manual case and ends the preset.
            ' Nothing after it changes any case.
            Set_MSE_DefaultParameters(.Cases(idxDAdesign), BinaryResources.GetInt(1) <> 0)


        End With
    End Sub

End Module
