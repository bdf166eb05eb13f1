' Fills a SoilCodeSet with a fixed set of default design cases in one long routine, where every
' number and flag comes from a BinaryResources lookup keyed by an integer rather than from a
' literal. The routine resets the case list, sets the set-level flags and name, sizes and fills
' the pile-resistance table and fills the reinforcements. It then writes six blocks of case fields
' one after another, each addressed by an index taken from a lookup. The first block is seeded by
' SetAASHTOcaseFactors before its fields are written; each later block is written field by field
' and then passed to SetCanadianCaseFactors. A closing loop sets the accidental-load and
' extended-definition flags on the whole index range up to the last case written.
Partial Module SoilCodeDefaults

    ''' <summary>
    ''' Resource key whose lookup gives the factor code for the last case block, the one reached by
    ''' stepping past the excavation case index.
    ''' </summary>
    Public Const CanadianCaseCodeA As Integer = 14
    ''' <summary>
    ''' Resource key whose lookup is the argument to ResetCases, the first call made on the code
    ''' set.
    ''' </summary>
    Public Const FactorDdrag As Integer = 16
    ''' <summary>
    ''' Resource key whose lookup gives the code passed to SetAASHTOcaseFactors for the first case
    ''' block.
    ''' </summary>
    Public Const AashtoCaseCode As Integer = 19
    ''' <summary>
    ''' Resource key whose lookup gives the code passed to SetCanadianCaseFactors in the fourth case
    ''' block.
    ''' </summary>
    Public Const CanadianCaseFactorC As Integer = 27
    ''' <summary>
    ''' This key is read twice: once for GeneralCodeMode and once for the factor code of the
    ''' excavation case block. Changing it therefore moves both together.
    ''' </summary>
    Public Const BaseColumnCount As Integer = 28


    ''' <summary>
    ''' Writes the defaults into the caller's codeSet, reached through ByRef, and returns nothing.
    ''' When myName is not empty, it replaces the built-in name after that name has been set.
    ''' </summary>
    Sub Set_Canadian_2018_WithoutCranes(ByRef codeSet As SoilCodeSet, Optional ByVal myName As String = "")

        ' i holds the index of the case block being written. After the last block it also becomes
        ' the upper bound of the closing loop, which counts with j so that i is left unchanged.
        Dim i, j As Integer

        With codeSet


            ' ResetCases runs before any .Cases(i) access. Every index read further down must be
            ' valid for the cases collection as it stands after this call, or the assignments
            ' fail.
            .ResetCases(BinaryResources.GetInt(FactorDdrag))

            ' Flags here and in every block are read as integers and turned into Boolean by
            ' comparing with zero, so any nonzero lookup value gives True.
            .HasGeneralCodeMode = BinaryResources.GetInt(0) <> 0
            ' GeneralCodeMode shares its key with the excavation block's factor code, so the two
            ' always start from the same lookup.
            .GeneralCodeMode = BinaryResources.GetInt(BaseColumnCount)

            ' The fixed display name is assigned before the myName check so that a name supplied
            ' by the caller can replace it.
            .Name = "NBCC 2015"

            ' IsActive6 is written again after the reinforcement setup, from the same key, and
            ' that later write is the value left in the set.
            .IsActive6 = BinaryResources.GetInt(0) <> 0


            ' When the caller omits myName it keeps its default empty string, and the fixed name
            ' set above stays.
            If myName <> "" Then
                .Name = myName
            End If
            ' Both dimensions of the pile-resistance table come from the same lookup, so the table
            ' is square. It has to be sized before the next call fills it.
            .RedimPileResistanceCases(BinaryResources.GetInt(3), BinaryResources.GetInt(3))


            ' A PileResistanceFactors object is built only to run SetDefaultServiceUSA on the
            ' freshly sized table and is not kept afterwards. Its constructor argument is a lookup
            ' like everything else here.
            Call (New PileResistanceFactors(BinaryResources.GetInt(1))).SetDefaultServiceUSA(.PileResistanceCases)

            ' Reinforcement defaults come from the routine named for the 2005 Canadian set rather
            ' than being written here.
            SetUpCanadian_NBCC_PileResistanceFactors_2005(.Reinforcements)


            'soil case 
            .IsActive6 = BinaryResources.GetInt(0) <> 0


            ' AASHTO  
            i = BinaryResources.GetInt(1)

            ' Name and Description are cleared in every block, so none of these default cases
            ' carries a label.
            .Cases(i).Name = ""
            .Cases(i).Description = ""
            ' Unlike the later blocks, this one calls its factor routine first.
            ' SetAASHTOcaseFactors seeds the case, and each field assigned after it overwrites
            ' whatever that call wrote to the same field. The Boolean argument is a lookup
            ' compared with zero.
            Call SetAASHTOcaseFactors(.Cases(i), BinaryResources.GetInt(AashtoCaseCode), BinaryResources.GetInt(1) <> 0)

            ' Most partial factors in every block read this same resource key, so changing that
            ' one entry changes all of them at once. Fields that need a different value use keys
            ' of their own.
            .Cases(i).F_C = BinaryResources.GetDouble(9)
            .Cases(i).F_Fr = BinaryResources.GetDouble(9)
            .Cases(i).F_Su = BinaryResources.GetDouble(9)
            ' Only this block and the third to sixth blocks set F_EQ, F_LP and F_LV; the second
            ' block leaves them alone.
            .Cases(i).F_EQ = BinaryResources.GetDouble(9)
            .Cases(i).F_LP = BinaryResources.GetDouble(9)
            .Cases(i).F_LV = BinaryResources.GetDouble(9)
            .Cases(i).F_ANCH_P = BinaryResources.GetDouble(9)
            .Cases(i).F_ANCH_T = BinaryResources.GetDouble(9)

            .Cases(i).F_Wall = BinaryResources.GetDouble(9)

            .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(i).F_gSTAB = BinaryResources.GetDouble(9)

            .Cases(i).F_RES = BinaryResources.GetDouble(9)
            .Cases(i).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(9)

            .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(9)

            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(9)
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .Cases(i).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(i).F_LVfavor = BinaryResources.GetDouble(9)
            .Cases(i).UseWallFS = BinaryResources.GetInt(1) <> 0


            ' AllowFSgeoUSER reads key 0 in every block, so all six cases get the same setting.
            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0


            ' IsService reads key 0 here, while every Canadian block below reads key 1 for the
            ' same flag.
            .Cases(i).IsService = BinaryResources.GetInt(0) <> 0

            .Cases(i).F_Qskin = BinaryResources.GetDouble(9)
            ' The two nail skin factors read their own keys rather than the common one used by
            ' F_Qskin.
            .Cases(i).F_QskinNails = BinaryResources.GetDouble(BearingFactorCode)
            .Cases(i).F_QskinNailsTests = BinaryResources.GetDouble(239)
            .Cases(i).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(9)

            .Cases(i).F_PL = BinaryResources.GetDouble(9)     'uzemni, osni dolg
            .Cases(i).F_EksB = BinaryResources.GetDouble(9)     'eks sila

            ' RcombPiles and RcombHelical are stored as raw integers, without the zero comparison
            ' used for flags, and every block reads the same two keys for them.
            .Cases(i).RcombPiles = BinaryResources.GetInt(1)
            .Cases(i).RcombHelical = BinaryResources.GetInt(3)


            .Cases(i).F_Slope = BinaryResources.GetDouble(9)
            .Cases(i).F_Bearing = BinaryResources.GetDouble(9)
            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)
            ' F_BearingMSE copies F_Bearing once, so it must come after F_Bearing is set. A later
            ' change to F_Bearing does not carry over to it.
            .Cases(i).F_BearingMSE = .Cases(i).F_Bearing

            .Cases(i).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            ' UseOnlyInSlope and UseInSlope read different keys here. In the Canadian blocks both
            ' read key 1.
            .Cases(i).UseInSlope = BinaryResources.GetInt(0) <> 0

            .Cases(i).UseFS_STR_Nails = BinaryResources.GetInt(0) <> 0
            ' FS_STR_NAILS shares the key used for F_QskinNails above. In the Canadian blocks it
            ' goes back to the common key.
            .Cases(i).FS_STR_NAILS = BinaryResources.GetDouble(BearingFactorCode)
            .Cases(i).UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_DriveActive = BinaryResources.GetDouble(9)
            .Cases(i).UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_DriveAtRest = BinaryResources.GetDouble(9)

            .Cases(i).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            ' SlopeLinkCase is an integer case number, and it is stored whatever
            ' LinkCaseToSpecificSlopeCase holds.
            .Cases(i).SlopeLinkCase = BinaryResources.GetInt(1)

            ' The minimum slope requirements below are stored whatever HasFSslopeRequirements
            ' holds. In this block each category reads its own source.
            .Cases(i).HasFSslopeRequirements = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(i).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(ExcavateSlopeCode)
            ' Math.Round takes its digit count from a lookup. .NET requires that count to be
            ' between 0 and 15, or it throws ArgumentOutOfRangeException. It also rounds half to
            ' even, so 0.125 rounded to two digits gives 0.12, not 0.13. Only the temporary and
            ' permanent minimums are rounded; the rest are stored as read.
            .Cases(i).FS_SlopeMinRequired_2Temporary = Math.Round(BinaryResources.GetDouble(447), BinaryResources.GetInt(2))
            .Cases(i).FS_SlopeMinRequired_3Permanent = Math.Round(BinaryResources.GetDouble(2747), BinaryResources.GetInt(2))
            ' The extreme-water and extreme-earthquake minimums share one key, so they start out
            ' equal.
            .Cases(i).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(102)
            .Cases(i).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(102)
            .Cases(i).DivideRatEnd = BinaryResources.GetInt(1) <> 0


            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(i).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            ' The temporary and permanent facing factors read different keys, and the same pair of
            ' keys is reused in every block.
            .Cases(i).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)


            ' Set_MSE_DefaultParameters runs after F_BearingMSE is copied, so any MSE field it
            ' writes replaces the value set above. Its flag argument comes from a lookup compared
            ' with zero.
            Call Set_MSE_DefaultParameters(.Cases(i), BinaryResources.GetInt(0) <> 0)

            ' The gravity-wall values are written after the MSE call, so these five assignments
            ' replace anything that call wrote to the same fields.
            .Cases(i).UseCustomGravityWallFactors = BinaryResources.GetInt(1) <> 0
            .Cases(i).F_gWall_Bearing = BinaryResources.GetDouble(9)
            .Cases(i).F_gWall_Sliding = BinaryResources.GetDouble(9)
            .Cases(i).F_gBackFill_Bearing = BinaryResources.GetDouble(9)
            .Cases(i).F_gBackFill_Sliding = BinaryResources.GetDouble(9)




            ' This second block takes its index from a different key than the first. It writes no
            ' F_EQ, F_LP or F_LV, so those keep whatever the case held before, unless
            ' SetCanadianCaseFactors sets them.
            i = BinaryResources.GetInt(0)

            .Cases(i).Name = ""
            .Cases(i).Description = ""

            .Cases(i).F_C = BinaryResources.GetDouble(9)
            .Cases(i).F_Fr = BinaryResources.GetDouble(9)
            .Cases(i).F_Su = BinaryResources.GetDouble(9)

            .Cases(i).F_ANCH_P = BinaryResources.GetDouble(9)
            .Cases(i).F_ANCH_T = BinaryResources.GetDouble(9)

            .Cases(i).F_Wall = BinaryResources.GetDouble(9)

            .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(i).F_gSTAB = BinaryResources.GetDouble(9)


            ' F_RES uses its own key here, as in the next two blocks. The two excavation blocks go
            ' back to the common key.
            .Cases(i).F_RES = BinaryResources.GetDouble(250)
            .Cases(i).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(9)     'hidrostaticni tlak gradient
            .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(9)   'hidrostaticni tlak gradient

            ' F_DriveEarth reads the same key as FS_DriveAtRest and F_gBackFill_Bearing in all the
            ' Canadian blocks.
            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            ' F_LPfavor and F_LVfavor read separate keys here. In the later blocks F_LPfavor goes
            ' back to the common key, while F_LVfavor keeps this one.
            .Cases(i).F_LPfavor = BinaryResources.GetDouble(247)
            .Cases(i).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(i).UseWallFS = BinaryResources.GetInt(1) <> 0

            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0


            .Cases(i).IsService = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_Qskin = BinaryResources.GetDouble(9)
            ' Every Canadian block takes its nail skin factors from the same pair of keys, and
            ' that pair is distinct from the first block's.
            .Cases(i).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(i).F_QskinNailsTests = BinaryResources.GetDouble(4181)
            .Cases(i).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(9)

            .Cases(i).F_PL = BinaryResources.GetDouble(9)     'uzemni, osni dolg
            .Cases(i).F_EksB = BinaryResources.GetDouble(9)     'eks sila

            .Cases(i).RcombPiles = BinaryResources.GetInt(1)
            .Cases(i).RcombHelical = BinaryResources.GetInt(3)

            .Cases(i).F_Slope = BinaryResources.GetDouble(9)
            ' F_Bearing comes from a key shared by all the Canadian blocks, and the MSE copy below
            ' follows it.
            .Cases(i).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(i).F_BearingMSE = .Cases(i).F_Bearing

            .Cases(i).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(i).UseInSlope = BinaryResources.GetInt(1) <> 0

            .Cases(i).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_STR_NAILS = BinaryResources.GetDouble(9)
            ' FS_DriveActive and FS_DriveAtRest are stored next to their custom flags whatever
            ' those flags hold. These flags read key 0 here, where the first block reads key 1.
            .Cases(i).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_DriveActive = BinaryResources.GetDouble(83)
            .Cases(i).UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_DriveAtRest = BinaryResources.GetDouble(897)

            .Cases(i).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .Cases(i).SlopeLinkCase = BinaryResources.GetInt(1)

            ' In the Canadian blocks the general minimum reads the common key, and the five
            ' category minimums below share one other key, so they all start equal.
            .Cases(i).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(i).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)


            .Cases(i).DivideRatEnd = BinaryResources.GetInt(1) <> 0

            ' The facing factors keep the first block's keys. The flag between them reads key 0,
            ' as it does in every block.
            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(i).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)


            ' The MSE defaults run here again, before the gravity-wall values and before
            ' SetCanadianCaseFactors. Both of those may therefore replace what this call writes.
            Call Set_MSE_DefaultParameters(.Cases(i), BinaryResources.GetInt(0) <> 0)

            ' The custom gravity-wall flag reads key 0 in the Canadian blocks. The four factors
            ' are still stored from their own keys.
            .Cases(i).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(i).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(i).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(i).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(i).F_gBackFill_Sliding = BinaryResources.GetDouble(9)


            ' SetCanadianCaseFactors runs last in the block, after every explicit field, so any
            ' field it writes replaces the value assigned above. Each Canadian block passes a
            ' different key for its code.
            Call SetCanadianCaseFactors(.Cases(i), BinaryResources.GetInt(CanadianCaseFactorA))


            ' The third block has the same layout as the second. It adds F_EQ, F_LP, F_LV and
            ' F_ANCH_P from keys of their own.
            i = BinaryResources.GetInt(3)

            .Cases(i).Name = ""
            .Cases(i).Description = ""

            .Cases(i).F_C = BinaryResources.GetDouble(9)
            .Cases(i).F_Fr = BinaryResources.GetDouble(9)
            .Cases(i).F_Su = BinaryResources.GetDouble(9)
            .Cases(i).F_EQ = BinaryResources.GetDouble(8)
            .Cases(i).F_LP = BinaryResources.GetDouble(897)
            ' F_LV uses its own key here. The next block reads F_LV from the same key as F_LP.
            .Cases(i).F_LV = BinaryResources.GetDouble(629)
            .Cases(i).F_ANCH_P = BinaryResources.GetDouble(845)
            .Cases(i).F_ANCH_T = BinaryResources.GetDouble(9)

            .Cases(i).F_Wall = BinaryResources.GetDouble(9)

            .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(i).F_gSTAB = BinaryResources.GetDouble(9)


            .Cases(i).F_RES = BinaryResources.GetDouble(250)
            .Cases(i).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(9)     'hidrostaticni tlak gradient
            .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(9)   'hidrostaticni tlak gradient

            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            ' From this block on, F_LPfavor reads the common key instead of the separate one used
            ' in the second block.
            .Cases(i).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(i).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(i).UseWallFS = BinaryResources.GetInt(1) <> 0

            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0


            .Cases(i).IsService = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_Qskin = BinaryResources.GetDouble(9)
            .Cases(i).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(i).F_QskinNailsTests = BinaryResources.GetDouble(4181)
            .Cases(i).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(9)

            .Cases(i).F_PL = BinaryResources.GetDouble(9)     'uzemni, osni dolg
            .Cases(i).F_EksB = BinaryResources.GetDouble(9)     'eks sila

            .Cases(i).RcombPiles = BinaryResources.GetInt(1)
            .Cases(i).RcombHelical = BinaryResources.GetInt(3)

            .Cases(i).F_Slope = BinaryResources.GetDouble(9)
            ' The bearing value again comes from the shared Canadian key, and the copy below keeps
            ' F_BearingMSE equal to it.
            .Cases(i).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(i).F_BearingMSE = .Cases(i).F_Bearing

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


            Call Set_MSE_DefaultParameters(.Cases(i), BinaryResources.GetInt(0) <> 0)

            .Cases(i).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(i).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(i).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(i).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(i).F_gBackFill_Sliding = BinaryResources.GetDouble(9)


            ' The factor code here comes from a different key than the second block's, and this
            ' call is again the last write to the case.
            Call SetCanadianCaseFactors(.Cases(i), BinaryResources.GetInt(CanadianCaseFactorB))


            ' The fourth block matches the third except that F_LV shares F_LP's key.
            ' FS_STR_SoilNailFacing is also written twice in it.
            i = BinaryResources.GetInt(2)

            .Cases(i).Name = ""
            .Cases(i).Description = ""

            .Cases(i).F_C = BinaryResources.GetDouble(9)
            .Cases(i).F_Fr = BinaryResources.GetDouble(9)
            .Cases(i).F_Su = BinaryResources.GetDouble(9)
            .Cases(i).F_EQ = BinaryResources.GetDouble(8)
            .Cases(i).F_LP = BinaryResources.GetDouble(897)
            .Cases(i).F_LV = BinaryResources.GetDouble(897)
            .Cases(i).F_ANCH_P = BinaryResources.GetDouble(845)
            .Cases(i).F_ANCH_T = BinaryResources.GetDouble(9)

            .Cases(i).F_Wall = BinaryResources.GetDouble(9)

            .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(i).F_gSTAB = BinaryResources.GetDouble(9)


            .Cases(i).F_RES = BinaryResources.GetDouble(250)
            .Cases(i).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(9)     'hidrostaticni tlak gradient
            .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(9)   'hidrostaticni tlak gradient

            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(i).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(i).UseWallFS = BinaryResources.GetInt(1) <> 0

            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0


            .Cases(i).IsService = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_Qskin = BinaryResources.GetDouble(9)
            .Cases(i).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(i).F_QskinNailsTests = BinaryResources.GetDouble(4181)
            .Cases(i).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(9)

            .Cases(i).F_PL = BinaryResources.GetDouble(9)     'uzemni, osni dolg
            .Cases(i).F_EksB = BinaryResources.GetDouble(9)     'eks sila


            ' FS_STR_SoilNailFacing is written here, ahead of its usual place, and again further
            ' down from the same key. The later write is the one that remains.
            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

            .Cases(i).RcombPiles = BinaryResources.GetInt(1)
            .Cases(i).RcombHelical = BinaryResources.GetInt(3)

            .Cases(i).F_Slope = BinaryResources.GetDouble(9)
            .Cases(i).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(i).F_BearingMSE = .Cases(i).F_Bearing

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


            ' The same MSE call and gravity-wall order as in the other blocks applies, so the
            ' explicit gravity-wall values replace anything the call wrote to them.
            Call Set_MSE_DefaultParameters(.Cases(i), BinaryResources.GetInt(0) <> 0)

            .Cases(i).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(i).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(i).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(i).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(i).F_gBackFill_Sliding = BinaryResources.GetDouble(9)


            ' The factor code for this block comes from the CanadianCaseFactorC lookup.
            Call SetCanadianCaseFactors(.Cases(i), BinaryResources.GetInt(CanadianCaseFactorC))



            ' The fifth block takes its index from ExcavateCaseCode, and the index of the sixth
            ' block is computed from this one.
            i = BinaryResources.GetInt(ExcavateCaseCode)

            .Cases(i).Name = ""
            .Cases(i).Description = ""

            .Cases(i).F_C = BinaryResources.GetDouble(9)
            .Cases(i).F_Fr = BinaryResources.GetDouble(9)
            .Cases(i).F_Su = BinaryResources.GetDouble(9)
            .Cases(i).F_EQ = BinaryResources.GetDouble(9)
            .Cases(i).F_LP = BinaryResources.GetDouble(897)
            ' F_LV comes from a key shared only by this block and the next one.
            .Cases(i).F_LV = BinaryResources.GetDouble(CodeSeventeen)
            .Cases(i).F_ANCH_P = BinaryResources.GetDouble(845)
            .Cases(i).F_ANCH_T = BinaryResources.GetDouble(9)

            .Cases(i).F_Wall = BinaryResources.GetDouble(9)

            .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(i).F_gSTAB = BinaryResources.GetDouble(9)


            ' F_RES goes back to the common key in the last two blocks.
            .Cases(i).F_RES = BinaryResources.GetDouble(9)
            .Cases(i).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(9)     'hidrostaticni tlak gradient
            .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(9)   'hidrostaticni tlak gradient

            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(i).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(i).UseWallFS = BinaryResources.GetInt(1) <> 0

            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0


            .Cases(i).IsService = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_Qskin = BinaryResources.GetDouble(9)
            .Cases(i).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(i).F_QskinNailsTests = BinaryResources.GetDouble(4181)
            .Cases(i).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(9)

            .Cases(i).F_PL = BinaryResources.GetDouble(9)     'uzemni, osni dolg
            .Cases(i).F_EksB = BinaryResources.GetDouble(9)     'eks sila

            .Cases(i).RcombPiles = BinaryResources.GetInt(1)
            .Cases(i).RcombHelical = BinaryResources.GetInt(3)

            .Cases(i).F_Slope = BinaryResources.GetDouble(9)
            ' The excavation blocks use the same shared bearing key as the other Canadian blocks.
            .Cases(i).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(i).F_BearingMSE = .Cases(i).F_Bearing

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

            .Cases(i).HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            ' The category minimums again share one key, exactly as in the second to fourth
            ' blocks.
            .Cases(i).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)


            .Cases(i).DivideRatEnd = BinaryResources.GetInt(1) <> 0

            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

            .Cases(i).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)


            Call Set_MSE_DefaultParameters(.Cases(i), BinaryResources.GetInt(0) <> 0)


            .Cases(i).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(i).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(i).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(i).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(i).F_gBackFill_Sliding = BinaryResources.GetDouble(9)


            ' The factor code here shares its key with GeneralCodeMode at the top of the routine.
            Call SetCanadianCaseFactors(.Cases(i), BinaryResources.GetInt(BaseColumnCount))


            ' The last block's index is an offset from the excavation index rather than a lookup
            ' of its own. Moving the excavation case therefore moves this case too, and the i left
            ' here becomes the loop's upper bound.
            i = i + BinaryResources.GetInt(0)

            .Cases(i).Name = ""
            .Cases(i).Description = ""

            .Cases(i).F_C = BinaryResources.GetDouble(9)
            .Cases(i).F_Fr = BinaryResources.GetDouble(9)
            .Cases(i).F_Su = BinaryResources.GetDouble(9)
            .Cases(i).F_EQ = BinaryResources.GetDouble(9)
            .Cases(i).F_LP = BinaryResources.GetDouble(897)
            ' F_LV repeats the excavation block's key, so the two cases start with matching load
            ' factors.
            .Cases(i).F_LV = BinaryResources.GetDouble(CodeSeventeen)
            .Cases(i).F_ANCH_P = BinaryResources.GetDouble(845)
            .Cases(i).F_ANCH_T = BinaryResources.GetDouble(9)

            .Cases(i).F_Wall = BinaryResources.GetDouble(9)

            .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(i).F_gSTAB = BinaryResources.GetDouble(9)


            .Cases(i).F_RES = BinaryResources.GetDouble(9)
            .Cases(i).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(9)     'hidrostaticni tlak gradient
            .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(9)   'hidrostaticni tlak gradient

            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_LPfavor = BinaryResources.GetDouble(9)
            .Cases(i).F_LVfavor = BinaryResources.GetDouble(8)
            .Cases(i).UseWallFS = BinaryResources.GetInt(1) <> 0

            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0


            .Cases(i).IsService = BinaryResources.GetInt(1) <> 0

            .Cases(i).F_Qskin = BinaryResources.GetDouble(9)
            .Cases(i).F_QskinNails = BinaryResources.GetDouble(4180)
            .Cases(i).F_QskinNailsTests = BinaryResources.GetDouble(4181)
            .Cases(i).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(9)

            .Cases(i).F_PL = BinaryResources.GetDouble(9)     'uzemni, osni dolg
            .Cases(i).F_EksB = BinaryResources.GetDouble(9)     'eks sila

            .Cases(i).RcombPiles = BinaryResources.GetInt(1)
            .Cases(i).RcombHelical = BinaryResources.GetInt(3)


            .Cases(i).F_Slope = BinaryResources.GetDouble(9)
            .Cases(i).F_Bearing = BinaryResources.GetDouble(4182)
            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(i).F_BearingMSE = .Cases(i).F_Bearing


            .Cases(i).UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .Cases(i).UseInSlope = BinaryResources.GetInt(1) <> 0

            .Cases(i).UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            .Cases(i).FS_STR_NAILS = BinaryResources.GetDouble(9)
            .Cases(i).UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0

            ' The active drive value is stored alongside its flag, which reads key 0 as in the
            ' other Canadian blocks.
            .Cases(i).FS_DriveActive = BinaryResources.GetDouble(83)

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
            ' All five category minimums in this last block share one key, like those in the other
            ' Canadian blocks.
            .Cases(i).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)


            .Cases(i).DivideRatEnd = BinaryResources.GetInt(1) <> 0

            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

            .Cases(i).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .Cases(i).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)


            ' The MSE defaults for the last case run before its gravity-wall values and its
            ' Canadian factor call.
            Call Set_MSE_DefaultParameters(.Cases(i), BinaryResources.GetInt(0) <> 0)

            .Cases(i).UseCustomGravityWallFactors = BinaryResources.GetInt(0) <> 0
            .Cases(i).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .Cases(i).F_gWall_Sliding = BinaryResources.GetDouble(247)
            .Cases(i).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .Cases(i).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

            ' This last SetCanadianCaseFactors call uses CanadianCaseCodeA, and it ends the
            ' per-case writes before the shared flags are set.
            Call SetCanadianCaseFactors(.Cases(i), BinaryResources.GetInt(CanadianCaseCodeA))


            ' Visual Basic evaluates the start, end and step once, when the loop begins. The loop
            ' then visits every index from the start lookup up to i in steps of the step lookup,
            ' including any index that no block above wrote.
            For j = BinaryResources.GetInt(1) To i Step BinaryResources.GetInt(0)
                ' The extended AASHTO flag is written for each case in the range. This also
                ' overrides anything SetAASHTOcaseFactors or SetCanadianCaseFactors left in that
                ' field.
                .Cases(j).UseExtendedAASHTOdefinitions = BinaryResources.GetInt(0) <> 0

                ' The accidental flag and its factor are written together, and the factor is
                ' stored whatever the flag holds. Each case in the loop's range gets the same
                ' pair.
                .Cases(j).UseCustomAccidental = BinaryResources.GetInt(1) <> 0
                .Cases(j).AccidentalFactor = BinaryResources.GetDouble(9)

            Next j



        End With


    End Sub

End Module
