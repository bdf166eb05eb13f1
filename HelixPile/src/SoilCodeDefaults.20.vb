' Fills a SoilCodeSet with a named group of load and resistance cases. Almost every factor, flag,
' count and slot index comes from a numbered BinaryResources lookup; only the names, the
' descriptions and a few copied values do not. The one method first resets the case collection and
' the general mode, then sets up the pile resistance and reinforcement factors through helpers. It
' then fills nine With blocks, each on the slot the reused index A1 points at. The AASHTO and
' flood calls that follow a block act on that same slot, and an optional last pass overwrites the
' water factors across a range of cases.
Option Compare Text

Partial Module SoilCodeDefaults
    ''' <summary>
    ''' The method writes into a and returns nothing. b$ replaces the default set name only when it
    ''' is not empty. c affects only the slot of the second block, "STR + A1-2": it decides whether
    ''' that slot gets the AASHTO definitions. d defaults to -1 and drives the final override pass
    ''' only when it is greater than the looked-up threshold at the end.
    ''' </summary>
    Public Sub Set_ASCE7_22_FACTOREDCOMBS(ByRef a As SoilCodeSet, Optional b$ = "", Optional c As Boolean = False, Optional d As Double = -1)
        ' Holds the slot index of the case being filled, and is then reused as the loop counter of
        ' the override pass. Every call after a With block reads it, so it must not be changed
        ' between a block and its follow-up calls.
        Dim A1 As Integer

        ' Must run before any a.Cases(...) write below. Every slot index used later must fall
        ' inside the collection this call sets up from the lookup.
        a.ResetCases(BinaryResources.GetInt(AashtoCaseCode))
        ' This flag, like every flag in this method, is an integer lookup turned into a Boolean
        ' with <> 0, so any nonzero value counts as True.
        a.HasGeneralCodeMode = BinaryResources.GetInt(0) <> 0
        ' ExcavateCaseCode is the same named constant used later as the slot index of the QUIE
        ' block, so changing it moves both.
        a.GeneralCodeMode = BinaryResources.GetInt(ExcavateCaseCode)
        ' A default name, used unless the caller supplies one.
        a.Name = "ASCE7-22 Strength LRFD"
        ' Option Compare Text makes string comparisons in this file case-insensitive. This is the
        ' only string comparison here, and it simply tests whether any name was passed.
        If b$ <> "" Then a.Name = b$

        a.RedimPileResistanceCases(BinaryResources.GetInt(3), BinaryResources.GetInt(3))
        a.IsActive6 = BinaryResources.GetInt(0) <> 0
        ' L is a local helper built from one lookup. Only the values it writes into
        ' a.PileResistanceCases on the next line stay with the set; this method does not keep L.
        Dim L As New PileResistanceFactors(BinaryResources.GetInt(1))
        L.SetDefaultServiceUSA(a.PileResistanceCases)
        ' Fills a.Reinforcements through a separate helper. Nothing else in this method touches
        ' a.Reinforcements afterwards.
        SetUpAASHTO_PileResistanceFactors_9TH(a.Reinforcements)

        '====================================================================================================
        a.IsActive6 = BinaryResources.GetInt(0) <> 0
        '====================================================================================================

        '------------------------
        'STR + A1
        '------------------------

        A1 = BinaryResources.GetInt(1)
        ' First case block. From here to End With, every assignment with a leading dot writes into
        ' a.Cases(A1), the slot chosen by the lookup just above.
        With a.Cases(A1)
            ' Each block sets its own Name and Description literals. Several later blocks share
            ' the same Description text even though their Names differ.
            .Name = "STR + A1-1"
            .Description = "Strength + ASCE 7-22 Design Seismic loads"

            ' The three soil strength factors share one lookup in every block of this file.
            .F_C = BinaryResources.GetDouble(9)
            .F_Fr = BinaryResources.GetDouble(9)
            .F_Su = BinaryResources.GetDouble(9)
            ' In every block, F_EQ comes from lookup 8, while most of the surrounding factors use
            ' lookup 9.
            .F_EQ = BinaryResources.GetDouble(8)
            ' In this first block, F_LP and F_LV share the common lookup. Later blocks draw F_LP
            ' from other lookups such as CodeFiftyTwo, ExcavateSlopeCode or 247.
            .F_LP = BinaryResources.GetDouble(9)
            .F_LV = BinaryResources.GetDouble(9)
            ' The anchor factors, for P and T, are kept as two members but are filled from the
            ' same lookup in every block.
            .F_ANCH_P = BinaryResources.GetDouble(9)
            .F_ANCH_T = BinaryResources.GetDouble(9)
            .F_Wall = BinaryResources.GetDouble(9)

            ' The stability and hydraulic factors are grouped in pairs (destabilizing/stabilizing,
            ' driving/resisting). In this block all of them use one lookup.
            .F_gDSTAB = BinaryResources.GetDouble(9)
            .F_gSTAB = BinaryResources.GetDouble(9)
            .F_RES = BinaryResources.GetDouble(9)
            ' Only this first block reads F_WaterDR straight from a lookup. Every later block
            ' copies it from F_LP, after F_LP has been assigned.
            .F_WaterDR = BinaryResources.GetDouble(9)
            .F_WaterRES = BinaryResources.GetDouble(9)
            .F_HYDgDST = BinaryResources.GetDouble(9)
            .F_HYDgSTAB = BinaryResources.GetDouble(9)

            ' In this block F_DriveEarth uses the common lookup. Later blocks use lookup 230 for
            ' it and then copy it into the drive factors.
            .F_DriveEarth = BinaryResources.GetDouble(9)
            ' UseGlobalMultiplierInParatie is a Boolean from its own lookup. The favorable
            ' live-load factors that follow use the common lookup here, but lookups 247 and 8 in
            ' later blocks.
            .UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .F_LPfavor = BinaryResources.GetDouble(9)
            .F_LVfavor = BinaryResources.GetDouble(9)

            ' The three flags read lookups 1, 0 and 0 here. From the second block on, IsService
            ' reads lookup 1 instead, so only this first block takes IsService from lookup 0.
            .UseWallFS = BinaryResources.GetInt(1) <> 0
            .AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .IsService = BinaryResources.GetInt(0) <> 0

            ' F_Qskin shares the common lookup. The two nail skin factors use BearingFactorCode
            ' and 239 here, while later blocks use 4180 and 4181 for them.
            .F_Qskin = BinaryResources.GetDouble(9)
            .F_QskinNails = BinaryResources.GetDouble(BearingFactorCode)
            .F_QskinNailsTests = BinaryResources.GetDouble(239)

            ' The nail material factors and the F_PL and F_EksB factors use the same lookup in
            ' every block of this file.
            .F_CnailM = BinaryResources.GetDouble(9)
            .F_FrNailM = BinaryResources.GetDouble(9)
            .F_SuNailM = BinaryResources.GetDouble(9)
            .F_PL = BinaryResources.GetDouble(9)
            .F_EksB = BinaryResources.GetDouble(9)

            ' RcombPiles and RcombHelical are integer selectors, not factors, so they go through
            ' GetInt. RcombHelical reads lookup 3 in every block except the second, which reads
            ' lookup 0.
            .RcombPiles = BinaryResources.GetInt(1)
            .RcombHelical = BinaryResources.GetInt(3)

            ' F_Bearing and F_BearingMSE use the common lookup only in this block. Later blocks
            ' use lookups 4182 and 2747 for them.
            .F_Slope = BinaryResources.GetDouble(9)
            .F_Bearing = BinaryResources.GetDouble(9)
            .F_Sliding = BinaryResources.GetDouble(9)
            .F_BearingMSE = BinaryResources.GetDouble(9)

            ' UseInSlope reads lookup 0 only here. Every later block reads lookup 1, while
            ' UseOnlyInSlope reads lookup 1 throughout.
            .UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .UseInSlope = BinaryResources.GetInt(0) <> 0

            '======================================================================================================
            .UseFS_STR_Nails = BinaryResources.GetInt(0) <> 0
            '======================================================================================================
            .FS_STR_NAILS = BinaryResources.GetDouble(BearingFactorCode)

            ' Only in this block do FS_DriveActive and FS_DriveAtRest get their own lookups. Later
            ' blocks copy both from F_DriveEarth, so in those blocks the copy must come after
            ' F_DriveEarth is set.
            .UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            .FS_DriveActive = BinaryResources.GetDouble(9)
            .UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .FS_DriveAtRest = BinaryResources.GetDouble(9)

            '----------------------
            'SLOPES
            '----------------------
            .LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            ' SlopeLinkCase is an integer case reference read from a lookup.
            ' LinkCaseToSpecificSlopeCase, just above, decides whether the link applies.
            .SlopeLinkCase = BinaryResources.GetInt(1)
            ' In this block HasFSslopeRequirements reads lookup 0. The slope minimums below each
            ' have their own lookup, whereas later blocks read lookup 1 and fill all five minimums
            ' from lookup 3.
            .HasFSslopeRequirements = BinaryResources.GetInt(0) <> 0
            .FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)           'General Slope Cases
            ' ExcavateSlopeCode also supplies the earthquake factor for geosynthetics in the
            ' reinforcement branches, so one constant feeds both values.
            .FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(ExcavateSlopeCode)             'Temporary Excavation Slope
            ' Math.Round with a digit count rounds midpoints to even by default. The rounding
            ' digits come from their own lookup, and the next line uses the same lookup.
            .FS_SlopeMinRequired_2Temporary = Math.Round(BinaryResources.GetDouble(447), BinaryResources.GetInt(2))     'Temporary Slope constant for all methods
            ' Lookup 2747 is also the source of F_BearingMSE in every later block.
            .FS_SlopeMinRequired_3Permanent = Math.Round(BinaryResources.GetDouble(2747), BinaryResources.GetInt(2))   'Permanent Slope constant for all methods
            ' The extreme water and extreme earthquake minimums share lookup 102. Assigning them
            ' in swapped order has no effect, since neither reads the other.
            .FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(102)
            .FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(102)

            ' DivideRatEnd reads lookup 1 in every block.
            .DivideRatEnd = BinaryResources.GetInt(1) <> 0

            ' The soil nail facing value reads lookup 897, and its permanent variant reads 83, in
            ' every block. The flag between them reads lookup 0 only here and lookup 1 in later
            ' blocks.
            .FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

            .UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0) <> 0
            .FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            '-------------------------------------
            'SOIL REINFORCEMENT FACTORS OF SAFETY
            '-------------------------------------
            .UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            ' The branch tests the flag set on the line above from a lookup, not anything the
            ' caller passed. Both branches assign all six reinforcement members, so none keeps a
            ' value from before this call.
            If .UseSoilReinf_FS = True Then
                ' In the True branch, each material's static and earthquake values come from
                ' distinct lookups. Lookups 247 and ExcavateSlopeCode are shared with other
                ' members of this method.
                .FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(251)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                ' In the False branch, all six reinforcement values share the common lookup.
                .FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(9)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If
            '----------------------------------
            .UseCustomGravityWallFactors = BinaryResources.GetInt(1) <> 0
            ' The gravity wall and backfill bearing and sliding factors use the common lookup in
            ' every block. The flag above decides whether they are used as custom values.
            .F_gWall_Bearing = BinaryResources.GetDouble(9)
            .F_gWall_Sliding = BinaryResources.GetDouble(9)

            .F_gBackFill_Bearing = BinaryResources.GetDouble(9)
            .F_gBackFill_Sliding = BinaryResources.GetDouble(9)
        End With

        A1 = BinaryResources.GetInt(0)
        With a.Cases(A1)
            .Name = "STR + A1-2"
            ' Same Description text as later blocks; only Name tells these cases apart.
            .Description = "Strength - live load favorable"

            .F_C = BinaryResources.GetDouble(9)
            .F_Fr = BinaryResources.GetDouble(9)
            .F_Su = BinaryResources.GetDouble(9)
            .F_EQ = BinaryResources.GetDouble(8)
            ' F_LP reads CodeFiftyTwo here. The same constant also supplies the ValMax entries for
            ' dead load and DW near the end of this block.
            .F_LP = BinaryResources.GetDouble(CodeFiftyTwo)
            .F_LV = BinaryResources.GetDouble(8)
            .F_ANCH_P = BinaryResources.GetDouble(9)
            .F_ANCH_T = BinaryResources.GetDouble(9)
            .F_Wall = BinaryResources.GetDouble(9)

            .F_gDSTAB = BinaryResources.GetDouble(9)
            .F_gSTAB = BinaryResources.GetDouble(9)
            ' F_RES reads lookup 3391 in this and every later block. Unlike the first block, no
            ' direct F_WaterDR lookup appears in this group; it is copied further down.
            .F_RES = BinaryResources.GetDouble(3391)
            .F_WaterRES = BinaryResources.GetDouble(9)
            .F_HYDgDST = BinaryResources.GetDouble(9)
            .F_HYDgSTAB = BinaryResources.GetDouble(9)

            .F_DriveEarth = BinaryResources.GetDouble(230)
            .F_WaterDR = .F_LP

            .UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            ' F_LPfavor reads lookup 247 and F_LVfavor reads lookup 8 in every block after the
            ' first.
            .F_LPfavor = BinaryResources.GetDouble(247)
            .F_LVfavor = BinaryResources.GetDouble(8)

            .UseWallFS = BinaryResources.GetInt(1) <> 0
            .AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            ' Reads lookup 1, where the first block read lookup 0, so this and every following
            ' block take IsService from a different lookup than the first.
            .IsService = BinaryResources.GetInt(1) <> 0

            .F_Qskin = BinaryResources.GetDouble(9)
            ' Lookups 4180 and 4181 feed the nail skin factors from this block on; the first block
            ' used BearingFactorCode and 239.
            .F_QskinNails = BinaryResources.GetDouble(4180)
            .F_QskinNailsTests = BinaryResources.GetDouble(4181)

            .F_CnailM = BinaryResources.GetDouble(9)
            .F_FrNailM = BinaryResources.GetDouble(9)
            .F_SuNailM = BinaryResources.GetDouble(9)
            .F_PL = BinaryResources.GetDouble(9)
            .F_EksB = BinaryResources.GetDouble(9)

            ' RcombHelical reads lookup 0 in this block only. Every other block reads lookup 3.
            .RcombPiles = BinaryResources.GetInt(1)
            .RcombHelical = BinaryResources.GetInt(0)

            .F_Slope = BinaryResources.GetDouble(9)
            ' F_Bearing reads lookup 4182. F_BearingMSE reads 2747, the lookup the first block
            ' rounded for its permanent slope minimum.
            .F_Bearing = BinaryResources.GetDouble(4182)
            .F_Sliding = BinaryResources.GetDouble(9)
            .F_BearingMSE = BinaryResources.GetDouble(2747)


            .UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            ' From this block on, both slope-use flags read lookup 1.
            .UseInSlope = BinaryResources.GetInt(1) <> 0

            '======================================================================================================
            .UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            '======================================================================================================

            .FS_STR_NAILS = BinaryResources.GetDouble(9)


            ' Both drive factors copy F_DriveEarth read back from this same case, so they equal
            ' lookup 230 unless the override pass at the end later changes related values.
            .UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            .FS_DriveActive = .F_DriveEarth
            .UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .FS_DriveAtRest = .F_DriveEarth

            '----------------
            'SLOPES
            '----------------
            .LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .SlopeLinkCase = BinaryResources.GetInt(1)
            ' From here on, all five slope minimums read lookup 3, and only the general minimum
            ' keeps the common lookup.
            .HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)           'General Slope Cases
            .FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)             'Temporary Excavation Slope
            .FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .DivideRatEnd = BinaryResources.GetInt(1) <> 0

            '---------------------
            .FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

            .UseFS_STR_SoinNailFacing = BinaryResources.GetInt(1) <> 0
            .FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            ' Only this block fills the paired ValMax/ValMin values for FS_DeadLoad, FS_DW and
            ' FS_EH. ValMax and ValMin are assigned separately, so their order between the two is
            ' free.
            .FS_DeadLoad.ValMax = BinaryResources.GetDouble(CodeFiftyTwo)
            .FS_DeadLoad.ValMin = BinaryResources.GetDouble(9)

            .FS_DW.ValMax = BinaryResources.GetDouble(CodeFiftyTwo)
            .FS_DW.ValMin = BinaryResources.GetDouble(9)

            ' The EH maximum reads lookup 230, the same lookup as this case's F_DriveEarth.
            .FS_EH.ValMax = BinaryResources.GetDouble(230)
            .FS_EH.ValMin = BinaryResources.GetDouble(9)
            '-------------------------------------
            'SOIL REINFORCEMENT FACTORS OF SAFETY
            '-------------------------------------
            .UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            ' Same pattern as the first block: the flag comes from the lookup above, and both
            ' branches write all six members.
            If .UseSoilReinf_FS = True Then
                .FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(251)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                .FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(9)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If
            '---------------------------------
            .UseCustomGravityWallFactors = BinaryResources.GetInt(1) <> 0

            .F_gWall_Bearing = BinaryResources.GetDouble(9)
            .F_gWall_Sliding = BinaryResources.GetDouble(9)

            .F_gBackFill_Bearing = BinaryResources.GetDouble(9)
            .F_gBackFill_Sliding = BinaryResources.GetDouble(9)
        End With

        'Set AASHTO definitions
        If c = True Then
            ' Runs only when c is True. A1 still holds the slot of "STR + A1-2" here, so the first
            ' block's slot never gets these definitions from this method.
            a.Cases(A1).UseExtendedAASHTOdefinitions = BinaryResources.GetInt(0) <> 0
            ' Passes the case object, an integer lookup and a Boolean lookup. Each later call
            ' passes a different integer lookup (80, 81, 82, 256, CoastalCaseCode, 172, 258) for
            ' its own slot.
            SetAASHTOcaseFactors(a.Cases(A1), BinaryResources.GetInt(0), BinaryResources.GetInt(1) <> 0)
        End If

        ' The flood settings run regardless of c, and apply to the same slot as the calls above.
        a.Cases(A1).HasFloodFactor = BinaryResources.GetInt(0) <> 0
        ' SetValues receives two values from the same lookup. The coastal and non-coastal entries
        ' get identical pairs here and in every flood section of this method.
        a.Cases(A1).FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
        a.Cases(A1).FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

        ' Third slot. Its Name marks it as a design-seismic variant, but its Description repeats
        ' the text of the block before.
        A1 = BinaryResources.GetInt(3)
        With a.Cases(A1)
            .Name = "STR + A1-1-DesSeism"
            .Description = "Strength - live load favorable"

            .F_C = BinaryResources.GetDouble(9)
            .F_Fr = BinaryResources.GetDouble(9)
            .F_Su = BinaryResources.GetDouble(9)
            .F_EQ = BinaryResources.GetDouble(8)
            ' F_LP reads ExcavateSlopeCode here and in the next three blocks.
            .F_LP = BinaryResources.GetDouble(ExcavateSlopeCode)
            .F_LV = BinaryResources.GetDouble(9)
            .F_ANCH_P = BinaryResources.GetDouble(9)
            .F_ANCH_T = BinaryResources.GetDouble(9)
            .F_Wall = BinaryResources.GetDouble(9)

            .F_gDSTAB = BinaryResources.GetDouble(9)
            .F_gSTAB = BinaryResources.GetDouble(9)
            .F_RES = BinaryResources.GetDouble(3391)
            .F_WaterRES = BinaryResources.GetDouble(9)
            .F_HYDgDST = BinaryResources.GetDouble(9)
            .F_HYDgSTAB = BinaryResources.GetDouble(9)

            .F_DriveEarth = BinaryResources.GetDouble(230)
            ' Same copy of F_LP into F_WaterDR, so this slot's water driving factor follows the
            ' ExcavateSlopeCode lookup.
            .F_WaterDR = .F_LP

            .UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .F_LPfavor = BinaryResources.GetDouble(247)
            .F_LVfavor = BinaryResources.GetDouble(8)

            .UseWallFS = BinaryResources.GetInt(1) <> 0
            .AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .IsService = BinaryResources.GetInt(1) <> 0

            .F_Qskin = BinaryResources.GetDouble(9)
            .F_QskinNails = BinaryResources.GetDouble(4180)
            .F_QskinNailsTests = BinaryResources.GetDouble(4181)

            .F_CnailM = BinaryResources.GetDouble(9)
            .F_FrNailM = BinaryResources.GetDouble(9)
            .F_SuNailM = BinaryResources.GetDouble(9)
            .F_PL = BinaryResources.GetDouble(9)
            .F_EksB = BinaryResources.GetDouble(9)

            .RcombPiles = BinaryResources.GetInt(1)
            ' RcombHelical goes back to lookup 3 here, as in every block except the second.
            .RcombHelical = BinaryResources.GetInt(3)

            .F_Slope = BinaryResources.GetDouble(9)
            .F_Bearing = BinaryResources.GetDouble(4182)
            .F_Sliding = BinaryResources.GetDouble(9)
            .F_BearingMSE = BinaryResources.GetDouble(2747)


            .UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .UseInSlope = BinaryResources.GetInt(1) <> 0

            '======================================================================================================
            .UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            '======================================================================================================

            .FS_STR_NAILS = BinaryResources.GetDouble(9)


            .UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            ' Copies F_DriveEarth, as in the second block.
            .FS_DriveActive = .F_DriveEarth
            .UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .FS_DriveAtRest = .F_DriveEarth

            '----------------
            'SLOPES
            '----------------
            .LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .SlopeLinkCase = BinaryResources.GetInt(1)
            .HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)           'General Slope Cases
            .FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)             'Temporary Excavation Slope
            .FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .DivideRatEnd = BinaryResources.GetInt(1) <> 0

            '---------------------
            .FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

            ' From the second block on, the facing flag reads lookup 1, turning the facing values
            ' above and below into active settings wherever that lookup is nonzero.
            .UseFS_STR_SoinNailFacing = BinaryResources.GetInt(1) <> 0
            .FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            ' This block has no SOIL REINFORCEMENT banner but keeps the same rule: the flag comes
            ' from a lookup, and both branches assign all six members.
            .UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            If .UseSoilReinf_FS = True Then
                .FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(251)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                .FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(9)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If
            '---------------------------------
            .UseCustomGravityWallFactors = BinaryResources.GetInt(1) <> 0
            .F_gWall_Bearing = BinaryResources.GetDouble(9)
            .F_gWall_Sliding = BinaryResources.GetDouble(9)

            .F_gBackFill_Bearing = BinaryResources.GetDouble(9)
            .F_gBackFill_Sliding = BinaryResources.GetDouble(9)
        End With

        'Set AASHTO definitions
        a.Cases(A1).UseExtendedAASHTOdefinitions = BinaryResources.GetInt(0) <> 0
        ' Unlike the second slot, this call and the one above are not gated by c, so this slot
        ' always receives its AASHTO definitions.
        SetAASHTOcaseFactors(a.Cases(A1), BinaryResources.GetInt(80), BinaryResources.GetInt(1) <> 0)

        ' Flood factors for this slot, written in the same way as for the second slot.
        a.Cases(A1).HasFloodFactor = BinaryResources.GetInt(0) <> 0
        a.Cases(A1).FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
        a.Cases(A1).FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
        '------------------------
        'SERV I
        '------------------------
        A1 = BinaryResources.GetInt(2)
        With a.Cases(A1)
            .Name = "SERV I"
            .Description = "Strength - live load favorable"

            .F_C = BinaryResources.GetDouble(9)
            .F_Fr = BinaryResources.GetDouble(9)
            .F_Su = BinaryResources.GetDouble(9)
            .F_EQ = BinaryResources.GetDouble(8)
            .F_LP = BinaryResources.GetDouble(ExcavateSlopeCode)
            .F_LV = BinaryResources.GetDouble(9)
            .F_ANCH_P = BinaryResources.GetDouble(9)
            .F_ANCH_T = BinaryResources.GetDouble(9)
            .F_Wall = BinaryResources.GetDouble(9)

            .F_gDSTAB = BinaryResources.GetDouble(9)
            .F_gSTAB = BinaryResources.GetDouble(9)
            .F_RES = BinaryResources.GetDouble(3391)
            .F_WaterRES = BinaryResources.GetDouble(9)
            .F_HYDgDST = BinaryResources.GetDouble(9)
            .F_HYDgSTAB = BinaryResources.GetDouble(9)

            .F_DriveEarth = BinaryResources.GetDouble(230)
            .F_WaterDR = .F_LP

            .UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .F_LPfavor = BinaryResources.GetDouble(247)
            .F_LVfavor = BinaryResources.GetDouble(8)

            .UseWallFS = BinaryResources.GetInt(1) <> 0
            .AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .IsService = BinaryResources.GetInt(1) <> 0

            .F_Qskin = BinaryResources.GetDouble(9)
            .F_QskinNails = BinaryResources.GetDouble(4180)
            .F_QskinNailsTests = BinaryResources.GetDouble(4181)

            .F_CnailM = BinaryResources.GetDouble(9)
            .F_FrNailM = BinaryResources.GetDouble(9)
            .F_SuNailM = BinaryResources.GetDouble(9)
            .F_PL = BinaryResources.GetDouble(9)
            .F_EksB = BinaryResources.GetDouble(9)

            .RcombPiles = BinaryResources.GetInt(1)
            .RcombHelical = BinaryResources.GetInt(3)

            .F_Slope = BinaryResources.GetDouble(9)
            .F_Bearing = BinaryResources.GetDouble(4182)
            .F_Sliding = BinaryResources.GetDouble(9)
            .F_BearingMSE = BinaryResources.GetDouble(2747)


            .UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .UseInSlope = BinaryResources.GetInt(1) <> 0

            '======================================================================================================
            .UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            '======================================================================================================

            .FS_STR_NAILS = BinaryResources.GetDouble(9)


            .UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            ' Copies F_DriveEarth into both drive factors.
            .FS_DriveActive = .F_DriveEarth
            .UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .FS_DriveAtRest = .F_DriveEarth

            '----------------
            'SLOPES
            '----------------
            .LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .SlopeLinkCase = BinaryResources.GetInt(1)
            .HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)           'General Slope Cases
            .FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)             'Temporary Excavation Slope
            .FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            ' DivideRatEnd reads lookup 1, as everywhere else.
            .DivideRatEnd = BinaryResources.GetInt(1) <> 0

            .FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

            .UseFS_STR_SoinNailFacing = BinaryResources.GetInt(1) <> 0
            .FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            '-------------------------------------
            'SOIL REINFORCEMENT FACTORS OF SAFETY
            '-------------------------------------
            .UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            ' Same six-member branch as the other blocks.
            If .UseSoilReinf_FS = True Then
                .FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(251)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                .FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(9)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If
            '---------------------------------
            .UseCustomGravityWallFactors = BinaryResources.GetInt(1) <> 0
            .F_gWall_Bearing = BinaryResources.GetDouble(9)
            .F_gWall_Sliding = BinaryResources.GetDouble(9)

            .F_gBackFill_Bearing = BinaryResources.GetDouble(9)
            .F_gBackFill_Sliding = BinaryResources.GetDouble(9)
        End With

        'Set AASHTO definitions
        a.Cases(A1).UseExtendedAASHTOdefinitions = BinaryResources.GetInt(0) <> 0
        ' The integer argument for this slot is lookup 81.
        SetAASHTOcaseFactors(a.Cases(A1), BinaryResources.GetInt(81), BinaryResources.GetInt(1) <> 0)

        a.Cases(A1).HasFloodFactor = BinaryResources.GetInt(0) <> 0
        a.Cases(A1).FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
        a.Cases(A1).FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
        '-------------------
        'AASHTO - QUIE
        '-------------------
        A1 = BinaryResources.GetInt(ExcavateCaseCode)
        With a.Cases(A1)
            .Name = "QUIE"
            .Description = "Strength - live load favorable"

            .F_C = BinaryResources.GetDouble(9)
            .F_Fr = BinaryResources.GetDouble(9)
            .F_Su = BinaryResources.GetDouble(9)
            .F_EQ = BinaryResources.GetDouble(8)
            ' F_LP again reads ExcavateSlopeCode.
            .F_LP = BinaryResources.GetDouble(ExcavateSlopeCode)
            .F_LV = BinaryResources.GetDouble(9)
            .F_ANCH_P = BinaryResources.GetDouble(9)
            .F_ANCH_T = BinaryResources.GetDouble(9)
            .F_Wall = BinaryResources.GetDouble(9)

            .F_gDSTAB = BinaryResources.GetDouble(9)
            .F_gSTAB = BinaryResources.GetDouble(9)
            .F_RES = BinaryResources.GetDouble(3391)
            .F_WaterRES = BinaryResources.GetDouble(9)
            .F_HYDgDST = BinaryResources.GetDouble(9)
            .F_HYDgSTAB = BinaryResources.GetDouble(9)

            .F_DriveEarth = BinaryResources.GetDouble(230)
            ' Copies F_LP after it is set, so the water driving factor follows ExcavateSlopeCode.
            .F_WaterDR = .F_LP

            .UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .F_LPfavor = BinaryResources.GetDouble(247)
            .F_LVfavor = BinaryResources.GetDouble(8)

            .UseWallFS = BinaryResources.GetInt(1) <> 0
            .AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .IsService = BinaryResources.GetInt(1) <> 0

            .F_Qskin = BinaryResources.GetDouble(9)
            .F_QskinNails = BinaryResources.GetDouble(4180)
            .F_QskinNailsTests = BinaryResources.GetDouble(4181)

            .F_CnailM = BinaryResources.GetDouble(9)
            .F_FrNailM = BinaryResources.GetDouble(9)
            .F_SuNailM = BinaryResources.GetDouble(9)
            .F_PL = BinaryResources.GetDouble(9)
            .F_EksB = BinaryResources.GetDouble(9)

            .RcombPiles = BinaryResources.GetInt(1)
            .RcombHelical = BinaryResources.GetInt(3)

            .F_Slope = BinaryResources.GetDouble(9)
            .F_Bearing = BinaryResources.GetDouble(4182)
            .F_Sliding = BinaryResources.GetDouble(9)
            .F_BearingMSE = BinaryResources.GetDouble(2747)

            .UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .UseInSlope = BinaryResources.GetInt(1) <> 0

            '======================================================================================================
            .UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            '======================================================================================================

            .FS_STR_NAILS = BinaryResources.GetDouble(9)

            .UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            ' Copies F_DriveEarth into both drive factors.
            .FS_DriveActive = .F_DriveEarth
            .UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .FS_DriveAtRest = .F_DriveEarth

            '----------------
            'SLOPES
            '----------------
            .LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .SlopeLinkCase = BinaryResources.GetInt(1)
            .HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)           'General Slope Cases
            .FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)             'Temporary Excavation Slope
            .FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .DivideRatEnd = BinaryResources.GetInt(1) <> 0

            .FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

            .UseFS_STR_SoinNailFacing = BinaryResources.GetInt(1) <> 0
            .FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)


            '-------------------------------------
            'SOIL REINFORCEMENT FACTORS OF SAFETY
            '-------------------------------------
            .UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            ' Same reinforcement branch pattern as the other blocks.
            If .UseSoilReinf_FS = True Then
                .FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(251)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                .FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(9)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If
            '---------------------------------
            .UseCustomGravityWallFactors = BinaryResources.GetInt(1) <> 0
            .F_gWall_Bearing = BinaryResources.GetDouble(9)
            .F_gWall_Sliding = BinaryResources.GetDouble(9)

            .F_gBackFill_Bearing = BinaryResources.GetDouble(9)
            .F_gBackFill_Sliding = BinaryResources.GetDouble(9)
        End With

        'Set AASHTO definitions
        a.Cases(A1).UseExtendedAASHTOdefinitions = BinaryResources.GetInt(0) <> 0
        ' QUIE's call uses lookup 82. No flood-factor lines follow this block, so this method
        ' leaves QUIE's flood members unset.
        SetAASHTOcaseFactors(a.Cases(A1), BinaryResources.GetInt(82), BinaryResources.GetInt(1) <> 0)

        ' QUIE-Q's slot index comes from the FactorDdrag constant.
        A1 = BinaryResources.GetInt(FactorDdrag)
        With a.Cases(A1)
            .Name = "QUIE-Q"
            .Description = "Strength - live load favorable"

            .F_C = BinaryResources.GetDouble(9)
            .F_Fr = BinaryResources.GetDouble(9)
            .F_Su = BinaryResources.GetDouble(9)
            .F_EQ = BinaryResources.GetDouble(8)
            ' F_LP reads lookup 247 here and in the remaining blocks, the same lookup as
            ' F_LPfavor. F_LV switches to lookup 8.
            .F_LP = BinaryResources.GetDouble(247)
            .F_LV = BinaryResources.GetDouble(8)
            .F_ANCH_P = BinaryResources.GetDouble(9)
            .F_ANCH_T = BinaryResources.GetDouble(9)
            .F_Wall = BinaryResources.GetDouble(9)

            .F_gDSTAB = BinaryResources.GetDouble(9)
            .F_gSTAB = BinaryResources.GetDouble(9)
            .F_RES = BinaryResources.GetDouble(3391)
            .F_WaterRES = BinaryResources.GetDouble(9)
            .F_HYDgDST = BinaryResources.GetDouble(9)
            .F_HYDgSTAB = BinaryResources.GetDouble(9)

            .F_DriveEarth = BinaryResources.GetDouble(230)
            ' Because F_LP now reads lookup 247, F_WaterDR for this slot also ends up with that
            ' lookup's value.
            .F_WaterDR = .F_LP

            .UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .F_LPfavor = BinaryResources.GetDouble(247)
            .F_LVfavor = BinaryResources.GetDouble(8)

            .UseWallFS = BinaryResources.GetInt(1) <> 0
            .AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .IsService = BinaryResources.GetInt(1) <> 0

            .F_Qskin = BinaryResources.GetDouble(9)
            .F_QskinNails = BinaryResources.GetDouble(4180)
            .F_QskinNailsTests = BinaryResources.GetDouble(4181)

            .F_CnailM = BinaryResources.GetDouble(9)
            .F_FrNailM = BinaryResources.GetDouble(9)
            .F_SuNailM = BinaryResources.GetDouble(9)
            .F_PL = BinaryResources.GetDouble(9)
            .F_EksB = BinaryResources.GetDouble(9)

            .RcombPiles = BinaryResources.GetInt(1)
            .RcombHelical = BinaryResources.GetInt(3)

            .F_Slope = BinaryResources.GetDouble(9)
            .F_Bearing = BinaryResources.GetDouble(4182)
            .F_Sliding = BinaryResources.GetDouble(9)
            .F_BearingMSE = BinaryResources.GetDouble(2747)

            .UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .UseInSlope = BinaryResources.GetInt(1) <> 0

            '======================================================================================================
            .UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            '======================================================================================================

            .FS_STR_NAILS = BinaryResources.GetDouble(9)


            .UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            ' Copies F_DriveEarth into both drive factors.
            .FS_DriveActive = .F_DriveEarth
            .UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .FS_DriveAtRest = .F_DriveEarth

            '----------------
            'SLOPES
            '----------------
            .LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .SlopeLinkCase = BinaryResources.GetInt(1)
            .HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)           'General Slope Cases
            .FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)             'Temporary Excavation Slope
            .FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .DivideRatEnd = BinaryResources.GetInt(1) <> 0

            .FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

            .UseFS_STR_SoinNailFacing = BinaryResources.GetInt(1) <> 0
            .FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)


            '-------------------------------------
            'SOIL REINFORCEMENT FACTORS OF SAFETY
            '-------------------------------------
            .UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            ' Same reinforcement branch pattern as the other blocks.
            If .UseSoilReinf_FS = True Then
                .FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(251)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                .FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(9)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If
            '---------------------------------
            .UseCustomGravityWallFactors = BinaryResources.GetInt(1) <> 0
            .F_gWall_Bearing = BinaryResources.GetDouble(9)
            .F_gWall_Sliding = BinaryResources.GetDouble(9)

            .F_gBackFill_Bearing = BinaryResources.GetDouble(9)
            .F_gBackFill_Sliding = BinaryResources.GetDouble(9)
        End With

        'Set AASHTO definitions
        a.Cases(A1).UseExtendedAASHTOdefinitions = BinaryResources.GetInt(0) <> 0
        ' The call uses lookup 256. Like QUIE, this slot gets no flood-factor lines here.
        SetAASHTOcaseFactors(a.Cases(A1), BinaryResources.GetInt(256), BinaryResources.GetInt(1) <> 0)
        '-------------------
        'FATIG I
        '-------------------
        A1 = BinaryResources.GetInt(CodeSeventeen)
        With a.Cases(A1)
            .Name = "FATIG I"
            ' The fatigue blocks carry their own Description text; the factor lookups below match
            ' QUIE-Q's.
            .Description = "Fatigue and Fracture Limit State from Cyclic Load"

            .F_C = BinaryResources.GetDouble(9)
            .F_Fr = BinaryResources.GetDouble(9)
            .F_Su = BinaryResources.GetDouble(9)
            .F_EQ = BinaryResources.GetDouble(8)
            .F_LP = BinaryResources.GetDouble(247)
            .F_LV = BinaryResources.GetDouble(8)
            .F_ANCH_P = BinaryResources.GetDouble(9)
            .F_ANCH_T = BinaryResources.GetDouble(9)
            .F_Wall = BinaryResources.GetDouble(9)

            .F_gDSTAB = BinaryResources.GetDouble(9)
            .F_gSTAB = BinaryResources.GetDouble(9)
            .F_RES = BinaryResources.GetDouble(3391)
            .F_WaterRES = BinaryResources.GetDouble(9)
            .F_HYDgDST = BinaryResources.GetDouble(9)
            .F_HYDgSTAB = BinaryResources.GetDouble(9)

            .F_DriveEarth = BinaryResources.GetDouble(230)
            .F_WaterDR = .F_LP

            .UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .F_LPfavor = BinaryResources.GetDouble(247)
            .F_LVfavor = BinaryResources.GetDouble(8)

            .UseWallFS = BinaryResources.GetInt(1) <> 0
            .AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .IsService = BinaryResources.GetInt(1) <> 0

            .F_Qskin = BinaryResources.GetDouble(9)
            .F_QskinNails = BinaryResources.GetDouble(4180)
            .F_QskinNailsTests = BinaryResources.GetDouble(4181)

            .F_CnailM = BinaryResources.GetDouble(9)
            .F_FrNailM = BinaryResources.GetDouble(9)
            .F_SuNailM = BinaryResources.GetDouble(9)
            .F_PL = BinaryResources.GetDouble(9)
            .F_EksB = BinaryResources.GetDouble(9)

            .RcombPiles = BinaryResources.GetInt(1)
            .RcombHelical = BinaryResources.GetInt(3)

            .F_Slope = BinaryResources.GetDouble(9)
            .F_Bearing = BinaryResources.GetDouble(4182)
            .F_Sliding = BinaryResources.GetDouble(9)
            .F_BearingMSE = BinaryResources.GetDouble(2747)

            .UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .UseInSlope = BinaryResources.GetInt(1) <> 0

            '======================================================================================================
            .UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            '======================================================================================================


            .FS_STR_NAILS = BinaryResources.GetDouble(9)


            .UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            ' Copies F_DriveEarth into both drive factors.
            .FS_DriveActive = .F_DriveEarth
            .UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .FS_DriveAtRest = .F_DriveEarth

            '----------------
            'SLOPES
            '----------------
            .LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .SlopeLinkCase = BinaryResources.GetInt(1)
            .HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)           'General Slope Cases
            .FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)             'Temporary Excavation Slope
            .FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .DivideRatEnd = BinaryResources.GetInt(1) <> 0

            .FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

            .UseFS_STR_SoinNailFacing = BinaryResources.GetInt(1) <> 0
            .FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            '-------------------------------------
            'SOIL REINFORCEMENT FACTORS OF SAFETY
            '-------------------------------------
            .UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            ' Same reinforcement branch pattern as the other blocks.
            If .UseSoilReinf_FS = True Then
                .FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(251)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                .FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(9)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If
            '---------------------------------
            .UseCustomGravityWallFactors = BinaryResources.GetInt(1) <> 0
            .F_gWall_Bearing = BinaryResources.GetDouble(9)
            .F_gWall_Sliding = BinaryResources.GetDouble(9)

            .F_gBackFill_Bearing = BinaryResources.GetDouble(9)
            .F_gBackFill_Sliding = BinaryResources.GetDouble(9)
        End With

        'Set AASHTO definitions
        a.Cases(A1).UseExtendedAASHTOdefinitions = BinaryResources.GetInt(0) <> 0
        ' CoastalCaseCode is used here as the integer argument, not as a slot index.
        SetAASHTOcaseFactors(a.Cases(A1), BinaryResources.GetInt(CoastalCaseCode), BinaryResources.GetInt(1) <> 0)

        a.Cases(A1).HasFloodFactor = BinaryResources.GetInt(0) <> 0
        a.Cases(A1).FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
        a.Cases(A1).FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
        '-------------------
        'FATIG I - Q
        '-------------------
        A1 = BinaryResources.GetInt(FactorEl)
        With a.Cases(A1)
            .Name = "FATIG I-Q"
            .Description = "Fatigue and Fracture Limit State from Cyclic Load"

            .F_C = BinaryResources.GetDouble(9)
            .F_Fr = BinaryResources.GetDouble(9)
            .F_Su = BinaryResources.GetDouble(9)
            .F_EQ = BinaryResources.GetDouble(8)
            .F_LP = BinaryResources.GetDouble(247)
            .F_LV = BinaryResources.GetDouble(8)
            .F_ANCH_P = BinaryResources.GetDouble(9)
            .F_ANCH_T = BinaryResources.GetDouble(9)
            .F_Wall = BinaryResources.GetDouble(9)

            .F_gDSTAB = BinaryResources.GetDouble(9)
            .F_gSTAB = BinaryResources.GetDouble(9)
            .F_RES = BinaryResources.GetDouble(3391)
            .F_WaterRES = BinaryResources.GetDouble(9)
            .F_HYDgDST = BinaryResources.GetDouble(9)
            .F_HYDgSTAB = BinaryResources.GetDouble(9)

            .F_DriveEarth = BinaryResources.GetDouble(230)
            ' Copies F_LP, which is lookup 247 in this block.
            .F_WaterDR = .F_LP

            .UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .F_LPfavor = BinaryResources.GetDouble(247)
            .F_LVfavor = BinaryResources.GetDouble(8)

            .UseWallFS = BinaryResources.GetInt(1) <> 0
            .AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .IsService = BinaryResources.GetInt(1) <> 0

            .F_Qskin = BinaryResources.GetDouble(9)
            .F_QskinNails = BinaryResources.GetDouble(4180)
            .F_QskinNailsTests = BinaryResources.GetDouble(4181)

            .F_CnailM = BinaryResources.GetDouble(9)
            .F_FrNailM = BinaryResources.GetDouble(9)
            .F_SuNailM = BinaryResources.GetDouble(9)
            .F_PL = BinaryResources.GetDouble(9)
            .F_EksB = BinaryResources.GetDouble(9)

            .RcombPiles = BinaryResources.GetInt(1)
            .RcombHelical = BinaryResources.GetInt(3)

            .F_Slope = BinaryResources.GetDouble(9)
            .F_Bearing = BinaryResources.GetDouble(4182)
            .F_Sliding = BinaryResources.GetDouble(9)
            .F_BearingMSE = BinaryResources.GetDouble(2747)


            .UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .UseInSlope = BinaryResources.GetInt(1) <> 0

            '======================================================================================================
            .UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            '======================================================================================================

            .FS_STR_NAILS = BinaryResources.GetDouble(9)


            .UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            ' Copies F_DriveEarth into both drive factors.
            .FS_DriveActive = .F_DriveEarth
            .UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .FS_DriveAtRest = .F_DriveEarth

            '----------------
            'SLOPES
            '----------------
            .LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .SlopeLinkCase = BinaryResources.GetInt(1)
            .HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)           'General Slope Cases
            .FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)             'Temporary Excavation Slope
            .FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .DivideRatEnd = BinaryResources.GetInt(1) <> 0

            .FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

            .UseFS_STR_SoinNailFacing = BinaryResources.GetInt(1) <> 0
            .FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            '-------------------------------------
            'SOIL REINFORCEMENT FACTORS OF SAFETY
            '-------------------------------------
            .UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            ' Same reinforcement branch pattern as the other blocks.
            If .UseSoilReinf_FS = True Then
                .FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(251)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                .FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(9)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If
            '---------------------------------
            .UseCustomGravityWallFactors = BinaryResources.GetInt(1) <> 0
            .F_gWall_Bearing = BinaryResources.GetDouble(9)
            .F_gWall_Sliding = BinaryResources.GetDouble(9)

            .F_gBackFill_Bearing = BinaryResources.GetDouble(9)
            .F_gBackFill_Sliding = BinaryResources.GetDouble(9)
        End With

        'Set AASHTO definitions
        a.Cases(A1).UseExtendedAASHTOdefinitions = BinaryResources.GetInt(0) <> 0
        ' The integer argument for this slot is lookup 172.
        SetAASHTOcaseFactors(a.Cases(A1), BinaryResources.GetInt(172), BinaryResources.GetInt(1) <> 0)

        ' FATIG I-Q receives flood settings, the last slot in this method to get them.
        a.Cases(A1).HasFloodFactor = BinaryResources.GetInt(0) <> 0
        a.Cases(A1).FS_FLOOD_COASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
        a.Cases(A1).FS_FLOOD_NONCOASTAL.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
        '-------------------
        'SPECIAL
        '-------------------
        A1 = BinaryResources.GetInt(AashtoCaseCode)
        With a.Cases(A1)
            .Name = "SPECIAL"
            .Description = "Special limit state"

            .F_C = BinaryResources.GetDouble(9)
            .F_Fr = BinaryResources.GetDouble(9)
            .F_Su = BinaryResources.GetDouble(9)
            .F_EQ = BinaryResources.GetDouble(8)
            .F_LP = BinaryResources.GetDouble(247)
            .F_LV = BinaryResources.GetDouble(8)
            .F_ANCH_P = BinaryResources.GetDouble(9)
            .F_ANCH_T = BinaryResources.GetDouble(9)
            .F_Wall = BinaryResources.GetDouble(9)

            .F_gDSTAB = BinaryResources.GetDouble(9)
            .F_gSTAB = BinaryResources.GetDouble(9)
            .F_RES = BinaryResources.GetDouble(3391)
            .F_WaterRES = BinaryResources.GetDouble(9)
            .F_HYDgDST = BinaryResources.GetDouble(9)
            .F_HYDgSTAB = BinaryResources.GetDouble(9)

            .F_DriveEarth = BinaryResources.GetDouble(230)
            .F_WaterDR = .F_LP

            .UseGlobalMultiplierInParatie = BinaryResources.GetInt(1) <> 0
            .F_LPfavor = BinaryResources.GetDouble(247)
            .F_LVfavor = BinaryResources.GetDouble(8)

            .UseWallFS = BinaryResources.GetInt(1) <> 0
            .AllowFSgeoUSER = BinaryResources.GetInt(0) <> 0
            .IsService = BinaryResources.GetInt(1) <> 0

            .F_Qskin = BinaryResources.GetDouble(9)
            .F_QskinNails = BinaryResources.GetDouble(4180)
            .F_QskinNailsTests = BinaryResources.GetDouble(4181)

            .F_CnailM = BinaryResources.GetDouble(9)
            .F_FrNailM = BinaryResources.GetDouble(9)
            .F_SuNailM = BinaryResources.GetDouble(9)
            .F_PL = BinaryResources.GetDouble(9)
            .F_EksB = BinaryResources.GetDouble(9)

            .RcombPiles = BinaryResources.GetInt(1)
            .RcombHelical = BinaryResources.GetInt(3)

            .F_Slope = BinaryResources.GetDouble(9)
            .F_Bearing = BinaryResources.GetDouble(4182)
            .F_Sliding = BinaryResources.GetDouble(9)
            .F_BearingMSE = BinaryResources.GetDouble(2747)


            .UseOnlyInSlope = BinaryResources.GetInt(1) <> 0
            .UseInSlope = BinaryResources.GetInt(1) <> 0

            '======================================================================================================
            .UseFS_STR_Nails = BinaryResources.GetInt(1) <> 0
            '======================================================================================================

            .FS_STR_NAILS = BinaryResources.GetDouble(9)


            .UseCustomFS_DriveActive = BinaryResources.GetInt(1) <> 0
            ' Copies F_DriveEarth into both drive factors.
            .FS_DriveActive = .F_DriveEarth
            .UseCustomFS_DriveAtRest = BinaryResources.GetInt(1) <> 0
            .FS_DriveAtRest = .F_DriveEarth

            '----------------
            'SLOPES
            '----------------
            .LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1) <> 0
            .SlopeLinkCase = BinaryResources.GetInt(1)
            .HasFSslopeRequirements = BinaryResources.GetInt(1) <> 0
            .FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)           'General Slope Cases
            .FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)             'Temporary Excavation Slope
            .FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .DivideRatEnd = BinaryResources.GetInt(1) <> 0

            .FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)

            .UseFS_STR_SoinNailFacing = BinaryResources.GetInt(1) <> 0
            .FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            '-------------------------------------
            'SOIL REINFORCEMENT FACTORS OF SAFETY
            '-------------------------------------
            .UseSoilReinf_FS = BinaryResources.GetInt(0) <> 0
            ' Same reinforcement branch pattern as the other blocks.
            If .UseSoilReinf_FS = True Then
                .FS_SteelStrip_Static = BinaryResources.GetDouble(234)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(251)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)
            Else
                .FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                .FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

                .FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                .FS_SteelGrid_Eq = BinaryResources.GetDouble(9)

                .FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                .FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
            End If
            '---------------------------------
            .UseCustomGravityWallFactors = BinaryResources.GetInt(1) <> 0
            .F_gWall_Bearing = BinaryResources.GetDouble(9)
            .F_gWall_Sliding = BinaryResources.GetDouble(9)

            .F_gBackFill_Bearing = BinaryResources.GetDouble(9)
            .F_gBackFill_Sliding = BinaryResources.GetDouble(9)
        End With

        'Set AASHTO definitions
        a.Cases(A1).UseExtendedAASHTOdefinitions = BinaryResources.GetInt(0) <> 0
        ' The integer argument for this slot is lookup 258. No flood lines follow for SPECIAL.
        SetAASHTOcaseFactors(a.Cases(A1), BinaryResources.GetInt(258), BinaryResources.GetInt(1) <> 0)



        ' Runs only if the caller's d is greater than the looked-up threshold, so with the default
        ' of -1 the outcome depends on that lookup alone. It comes after every block, so its
        ' writes override what the blocks set.
        If d > BinaryResources.GetDouble(8) Then
            ' The start, end offset and step are all lookups, and a For loop evaluates them once
            ' before the first pass. a.Cases.Count is read at that moment, and A1 is reused as the
            ' counter.
            For A1 = BinaryResources.GetInt(1) To a.Cases.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' Replaces the F_WaterDR that each block set, including the ones copied from F_LP,
                ' for every slot the loop visits.
                a.Cases(A1).F_WaterDR = d
                ' FS_WA gets d as its first value and the common lookup as its second. This is the
                ' only place in the method where FS_WA is written.
                a.Cases(A1).FS_WA.SetValues(d, BinaryResources.GetDouble(9))
            Next
        End If

    End Sub
End Module
