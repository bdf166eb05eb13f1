' Fills a SoilCodeSet with the default factor cases for the CALTRANS_2012_MODIFIED agency. It
' resets the set to five cases and fills a 3 by 3 pile-resistance table from a
' PileResistanceFactors object. It then writes every factor, flag and slope-safety threshold of
' the cases at indices 0 to 4, one block per case. The blocks run in the order 1, 0, 3, 2, 4, but
' no block here reads values written by another, so the order does not change the result. Each
' block calls Set_MSE_DefaultParameters partway through, and only the gravity-wall and backfill
' factors are assigned after that call.
Imports DeepEx2

Partial Module SoilCodeDefaults

    ''' <summary>
    ''' Works on the code set in place: only members of codeSet are assigned, never the reference
    ''' itself. Callers should expect the name, the pile-resistance table and every case field
    ''' listed below to be overwritten.
    ''' </summary>
    Public Sub Set_Default_CALTRANS_2012_MODIFIED(ByRef codeSet As SoilCodeSet)
        ' The agency value given here decides which defaults this factor object supplies; it is
        ' used only once, to fill the pile-resistance table after that table is resized.
        Dim Resis As PileResistanceFactors = New PileResistanceFactors(All_Agencies.CALTRANS_2012_MODIFIED)


        ' Must run before any Cases(i) access, because the blocks below index cases 0 through 4
        ' and need all five entries in place.
        codeSet.ResetCases(5)
        codeSet.HasGeneralCodeMode = False
        codeSet.GeneralCodeMode = 5

        codeSet.Name = "CALTRANS 2012"
        ' The resize must come before SetDefaultServiceUSA, since that call fills
        ' codeSet.PileResistanceCases as it stands at that moment.
        codeSet.RedimPileResistanceCases(3, 3)
        Resis.SetDefaultServiceUSA(codeSet.PileResistanceCases)
        codeSet.IsActive6 = False


        'New soil Case Method 17.10.2018
        Dim i As Integer


        'Ultimate Strength  index  1
        i = 1
        ' Index 1 is filled first. Most of its factors are -1 where STR-I gives the same fields
        ' positive values, and it is one of only two cases here, with EXT-EQK, that have IsService
        ' False.
        codeSet.Cases(i).Name = "Ultimate Strength"
        codeSet.Cases(i).Description = "Regular Limit States Strength Cases"

        codeSet.Cases(i).F_C = -1
        codeSet.Cases(i).F_Fr = -1
        codeSet.Cases(i).F_Su = -1

        codeSet.Cases(i).F_EQ = 1

        codeSet.Cases(i).F_LP = -1
        codeSet.Cases(i).F_LV = -1
        codeSet.Cases(i).F_ANCH_P = -1
        codeSet.Cases(i).F_ANCH_T = -1

        codeSet.Cases(i).F_Wall = -1

        codeSet.Cases(i).F_gDSTAB = -1
        codeSet.Cases(i).F_gSTAB = -1

        'New Options to control Globals
        codeSet.Cases(i).F_RES = -1                   'Resistance in Strength Combinations
        codeSet.Cases(i).F_WaterDR = -1
        codeSet.Cases(i).F_WaterRES = -1


        'Extra Hydrostatic Factor
        codeSet.Cases(i).F_HYDgDST = -1   'resistence of net driving forces
        codeSet.Cases(i).F_HYDgSTAB = -1  'resistence in slope st


        codeSet.Cases(i).F_DriveEarth = -1


        codeSet.Cases(i).UseGlobalMultiplierInParatie = True
        codeSet.Cases(i).F_LPfavor = -1
        ' F_LVfavor is 1 while F_LPfavor is -1, so the two favourable-load factors of this case
        ' are not set as a pair.
        codeSet.Cases(i).F_LVfavor = 1

        codeSet.Cases(i).UseWallFS = True
        codeSet.Cases(i).AllowFSgeoUSER = False
        codeSet.Cases(i).IsService = False


        codeSet.Cases(i).F_Qskin = -1
        ' These nail skin factors, 0.45 and 0.63, are the only ones below 1 among the five cases;
        ' STR-I uses 1.75 and 1.85 for the same fields.
        codeSet.Cases(i).F_QskinNails = 0.45
        codeSet.Cases(i).F_QskinNailsTests = 0.63

        ' ADDED 23.03.2023
        codeSet.Cases(i).F_CnailM = -1
        codeSet.Cases(i).F_FrNailM = -1
        codeSet.Cases(i).F_SuNailM = -1


        codeSet.Cases(i).F_PL = -1
        codeSet.Cases(i).F_EksB = -1
        ' Every case in this sub uses RcombPiles 1 and RcombHelical 3.
        codeSet.Cases(i).RcombPiles = 1
        codeSet.Cases(i).RcombHelical = 3
        codeSet.Cases(i).F_Slope = -1
        codeSet.Cases(i).F_Bearing = -1
        codeSet.Cases(i).F_Sliding = -1
        '02.05.2018
        codeSet.Cases(i).F_BearingMSE = -1



        codeSet.Cases(i).UseOnlyInSlope = True
        codeSet.Cases(i).UseInSlope = False
        codeSet.Cases(i).UseFS_STR_Nails = False
        codeSet.Cases(i).FS_STR_NAILS = 0.55

        codeSet.Cases(i).UseCustomFS_DriveActive = True
        codeSet.Cases(i).FS_DriveActive = -1

        codeSet.Cases(i).UseCustomFS_DriveAtRest = True
        codeSet.Cases(i).FS_DriveAtRest = -1

        ' Cases 0 and 1 link to slope case 1; cases 2, 3 and 4 link to slope case 3.
        codeSet.Cases(i).LinkCaseToSpecificSlopeCase = True 'Force to Link all cases
        codeSet.Cases(i).SlopeLinkCase = 1

        ' HasFSslopeRequirements is False here, yet the thresholds below are still filled: 1.5 for
        ' excavation, 1.25 temporary, 1.35 permanent and 1.1 for both extreme kinds. The other
        ' four cases set the flag True.
        codeSet.Cases(i).HasFSslopeRequirements = False

        codeSet.Cases(i).FS_SlopeMinRequired_0General = -1
        codeSet.Cases(i).FS_SlopeMinRequired_1Excavate = 1.5
        ' Math.Round(1.25, 2) and Math.Round(1.35, 2) return their inputs unchanged, since both
        ' already have two decimals.
        codeSet.Cases(i).FS_SlopeMinRequired_2Temporary = Math.Round(1.25, 2)
        codeSet.Cases(i).FS_SlopeMinRequired_3Permanent = Math.Round(1.35, 2)
        codeSet.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.1
        codeSet.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.1

        codeSet.Cases(i).DivideRatEnd = True
        codeSet.Cases(i).FS_STR_SoilNailFacing = 1.25
        codeSet.Cases(i).UseFS_STR_SoinNailFacing = False
        codeSet.Cases(i).FS_STR_SoilNailFacingPermanent = 1.35
        codeSet.Cases(i).DoNotUseNetWaterMethod = True 'DEFAULT FOR CONTROLLING HOW TO ESTIMATE FS WHEN NET WATER PRESSURES EXIST

        'DEFINE MSE PARAMTERS
        'Calculation of Base Paramateres

        Set_MSE_DefaultParameters(codeSet.Cases(i), False)


        'Wall Gravity
        codeSet.Cases(i).UseCustomGravityWallFactors = True
        ' Assigned after Set_MSE_DefaultParameters, so these gravity-wall and backfill values are
        ' the ones the case keeps even if that call sets the same fields. Only this case sets
        ' UseCustomGravityWallFactors True, and it pairs it with both wall factors at -1.
        codeSet.Cases(i).F_gWall_Bearing = -1
        codeSet.Cases(i).F_gWall_Sliding = -1


        'External Backfill
        codeSet.Cases(i).F_gBackFill_Bearing = -1
        codeSet.Cases(i).F_gBackFill_Sliding = -1

        i = 0
        ' STR-I at index 0 carries the largest load factors of the set: 1.25 for F_LP, 1.75 for
        ' F_LV and 2.5 for F_ANCH_P, with F_ANCH_T left at -1.
        codeSet.Cases(i).Name = "STR-I"
        codeSet.Cases(i).Description = "Limit States Strength I"

        codeSet.Cases(i).F_C = -1.0
        codeSet.Cases(i).F_Fr = -1.0
        codeSet.Cases(i).F_Su = -1.0

        codeSet.Cases(i).F_EQ = 1.0

        codeSet.Cases(i).F_LP = 1.25
        codeSet.Cases(i).F_LV = 1.75
        codeSet.Cases(i).F_ANCH_P = 2.5
        codeSet.Cases(i).F_ANCH_T = -1

        codeSet.Cases(i).F_Wall = 1 'Deterministic DTM

        codeSet.Cases(i).F_gDSTAB = 1.0
        codeSet.Cases(i).F_gSTAB = 1.0

        codeSet.Cases(i).F_RES = 1.0
        ' Water driving forces are raised by 1.125 while water resistance stays at 1; the extra
        ' hydrostatic pair below repeats the same split.
        codeSet.Cases(i).F_WaterDR = 1.125
        codeSet.Cases(i).F_WaterRES = 1



        'Extra Hydrostatic Factor
        codeSet.Cases(i).F_HYDgDST = 1.125   'resistence of net driving forces
        codeSet.Cases(i).F_HYDgSTAB = 1      'resistence in slope st


        codeSet.Cases(i).F_DriveEarth = 1.25

        codeSet.Cases(i).UseGlobalMultiplierInParatie = False
        ' Favourable permanent load is cut to 0.9 in this case; EXT-EQK uses 0.5, while SER and DD
        ' use 1.0.
        codeSet.Cases(i).F_LPfavor = 0.9
        codeSet.Cases(i).F_LVfavor = 1

        codeSet.Cases(i).UseWallFS = True
        codeSet.Cases(i).AllowFSgeoUSER = False
        codeSet.Cases(i).IsService = True

        codeSet.Cases(i).F_Qskin = 1.0
        codeSet.Cases(i).F_QskinNails = 1.75
        codeSet.Cases(i).F_QskinNailsTests = 1.85

        ' ADDED 23.03.2023
        codeSet.Cases(i).F_CnailM = 1
        codeSet.Cases(i).F_FrNailM = 1
        codeSet.Cases(i).F_SuNailM = 1

        codeSet.Cases(i).F_PL = 1.0
        codeSet.Cases(i).F_EksB = 1.0
        codeSet.Cases(i).RcombPiles = 1
        codeSet.Cases(i).RcombHelical = 3
        ' F_Slope 1.05 is assigned only in this case; every other block sets it to -1.
        codeSet.Cases(i).F_Slope = 1.05
        codeSet.Cases(i).F_Bearing = 3
        codeSet.Cases(i).F_Sliding = 1.0
        codeSet.Cases(i).F_BearingMSE = 1.4

        codeSet.Cases(i).UseOnlyInSlope = True
        codeSet.Cases(i).UseInSlope = True
        codeSet.Cases(i).UseFS_STR_Nails = True
        codeSet.Cases(i).FS_STR_NAILS = 1.15

        ' Both custom drive flags are False here, so the 1.25 values are stored beside flags that
        ' are off. SER, DD and EXT-EQK set both flags True with 1.5.
        codeSet.Cases(i).UseCustomFS_DriveActive = False
        codeSet.Cases(i).FS_DriveActive = 1.25

        codeSet.Cases(i).UseCustomFS_DriveAtRest = False
        codeSet.Cases(i).FS_DriveAtRest = 1.25

        codeSet.Cases(i).LinkCaseToSpecificSlopeCase = True  'Force to Link all cases
        codeSet.Cases(i).SlopeLinkCase = 1

        codeSet.Cases(i).HasFSslopeRequirements = True
        ' The general, excavation, temporary and permanent thresholds are 1.3 in STR-I, 1.2 in SER
        ' and DD, and 1.1 in EXT-EQK. The extreme-water threshold is 1.1 in every case, and the
        ' earthquake one is 1.1 everywhere except EXT-EQK, which lowers it to 1.0.
        codeSet.Cases(i).FS_SlopeMinRequired_0General = 1.3
        codeSet.Cases(i).FS_SlopeMinRequired_1Excavate = 1.3
        codeSet.Cases(i).FS_SlopeMinRequired_2Temporary = 1.3
        codeSet.Cases(i).FS_SlopeMinRequired_3Permanent = 1.3
        codeSet.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.1
        codeSet.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.1

        codeSet.Cases(i).DivideRatEnd = True
        codeSet.Cases(i).FS_STR_SoilNailFacing = 1.15
        codeSet.Cases(i).UseFS_STR_SoinNailFacing = False
        codeSet.Cases(i).FS_STR_SoilNailFacingPermanent = 1.25

        codeSet.Cases(i).DoNotUseNetWaterMethod = True 'DEFAULT FOR CONTROLLING HOW TO ESTIMATE FS WHEN NET WATER PRESSURES EXIST


        'DEFINE MSE PARAMTERS
        'Calculation of Base Paramateres

        Set_MSE_DefaultParameters(codeSet.Cases(i), False)

        'Wall Gravity
        codeSet.Cases(i).UseCustomGravityWallFactors = False
        ' Cases 0, 2, 3 and 4 hold the same four numbers here: wall bearing 0.9, wall sliding 1.0,
        ' backfill bearing 1.25 and backfill sliding -1.
        codeSet.Cases(i).F_gWall_Bearing = 0.9
        codeSet.Cases(i).F_gWall_Sliding = 1.0

        'External Backfill
        codeSet.Cases(i).F_gBackFill_Bearing = 1.25
        codeSet.Cases(i).F_gBackFill_Sliding = -1

        'Extreme  Event I and II index=3
        i = 3
        ' SER at index 3 links to itself, and it is also the slope case that DD and EXT-EQK link
        ' to.
        codeSet.Cases(i).Name = "SER"
        codeSet.Cases(i).Description = "Service and Extreme Cases"

        codeSet.Cases(i).F_C = -1.0
        codeSet.Cases(i).F_Fr = -1.0
        codeSet.Cases(i).F_Su = -1.0

        codeSet.Cases(i).F_EQ = 1

        codeSet.Cases(i).F_LP = 1.0
        codeSet.Cases(i).F_LV = 1.0
        ' Anchor factors are 1.45 for both F_ANCH_P and F_ANCH_T in SER and DD, against 1.0 in
        ' EXT-EQK and 2.5 with -1 in STR-I.
        codeSet.Cases(i).F_ANCH_P = 1.45
        codeSet.Cases(i).F_ANCH_T = 1.45

        codeSet.Cases(i).F_Wall = -1

        codeSet.Cases(i).F_gDSTAB = -1
        codeSet.Cases(i).F_gSTAB = -1

        codeSet.Cases(i).F_RES = -1
        codeSet.Cases(i).F_WaterDR = -1
        codeSet.Cases(i).F_WaterRES = -1


        'Extra  Hydro
        codeSet.Cases(i).F_HYDgDST = -1   'resistence of net driving forces
        codeSet.Cases(i).F_HYDgSTAB = -1  'resistence in slope st


        codeSet.Cases(i).F_DriveEarth = 1.25

        codeSet.Cases(i).UseGlobalMultiplierInParatie = True
        codeSet.Cases(i).F_LPfavor = 1.0
        codeSet.Cases(i).F_LVfavor = 1.0

        codeSet.Cases(i).UseWallFS = True
        codeSet.Cases(i).AllowFSgeoUSER = False
        codeSet.Cases(i).IsService = True

        codeSet.Cases(i).F_Qskin = 1.0
        codeSet.Cases(i).F_QskinNails = 1.5
        codeSet.Cases(i).F_QskinNailsTests = 1.5

        ' ADDED 23.03.2023
        codeSet.Cases(i).F_CnailM = -1
        codeSet.Cases(i).F_FrNailM = -1
        codeSet.Cases(i).F_SuNailM = -1

        codeSet.Cases(i).F_PL = 1.0
        codeSet.Cases(i).F_EksB = 1.0
        'Pile Resistances Used in Current Case when OverWritten
        codeSet.Cases(i).RcombPiles = 1
        codeSet.Cases(i).RcombHelical = 3
        codeSet.Cases(i).F_Slope = -1
        codeSet.Cases(i).F_Bearing = 3
        codeSet.Cases(i).F_Sliding = 1.0
        codeSet.Cases(i).F_BearingMSE = 1.4

        codeSet.Cases(i).UseOnlyInSlope = True
        codeSet.Cases(i).UseInSlope = True
        codeSet.Cases(i).UseFS_STR_Nails = True
        codeSet.Cases(i).FS_STR_NAILS = 1.15

        ' The custom drive factors of 1.5 are set together with their flags set True, unlike
        ' STR-I, where the flags are off.
        codeSet.Cases(i).UseCustomFS_DriveActive = True
        codeSet.Cases(i).FS_DriveActive = 1.5

        codeSet.Cases(i).UseCustomFS_DriveAtRest = True
        codeSet.Cases(i).FS_DriveAtRest = 1.5

        codeSet.Cases(i).LinkCaseToSpecificSlopeCase = True
        codeSet.Cases(i).SlopeLinkCase = 3

        codeSet.Cases(i).HasFSslopeRequirements = True

        codeSet.Cases(i).FS_SlopeMinRequired_0General = 1.2
        codeSet.Cases(i).FS_SlopeMinRequired_1Excavate = 1.2
        codeSet.Cases(i).FS_SlopeMinRequired_2Temporary = 1.2
        codeSet.Cases(i).FS_SlopeMinRequired_3Permanent = 1.2
        codeSet.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.1
        codeSet.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.1

        codeSet.Cases(i).DivideRatEnd = True
        codeSet.Cases(i).FS_STR_SoilNailFacing = 1.15
        codeSet.Cases(i).UseFS_STR_SoinNailFacing = False
        codeSet.Cases(i).FS_STR_SoilNailFacingPermanent = 1.25

        codeSet.Cases(i).DoNotUseNetWaterMethod = True 'DEFAULT FOR CONTROLLING HOW TO ESTIMATE FS WHEN NET WATER PRESSURES EXIST

        'DEFINE MSE PARAMTERS
        'Calculation of Base Paramateres

        Set_MSE_DefaultParameters(codeSet.Cases(i), False)

        'Wall Gravity
        codeSet.Cases(i).UseCustomGravityWallFactors = False
        codeSet.Cases(i).F_gWall_Bearing = 0.9
        codeSet.Cases(i).F_gWall_Sliding = 1.0


        'External Backfill

        codeSet.Cases(i).F_gBackFill_Bearing = 1.25
        codeSet.Cases(i).F_gBackFill_Sliding = -1


        'Pile Downdrag Case index=2
        i = 2
        ' Apart from Name and Description, every value this block assigns equals the one the SER
        ' block assigns. An edit meant for both cases has to be repeated here.
        codeSet.Cases(i).Name = "DD"
        codeSet.Cases(i).Description = "DownDrag Consideration"

        codeSet.Cases(i).F_C = -1.0
        codeSet.Cases(i).F_Fr = -1.0
        codeSet.Cases(i).F_Su = -1.0

        codeSet.Cases(i).F_EQ = 1

        codeSet.Cases(i).F_LP = 1.0
        codeSet.Cases(i).F_LV = 1.0
        codeSet.Cases(i).F_ANCH_P = 1.45
        codeSet.Cases(i).F_ANCH_T = 1.45

        codeSet.Cases(i).F_Wall = -1

        codeSet.Cases(i).F_gDSTAB = -1
        codeSet.Cases(i).F_gSTAB = -1

        codeSet.Cases(i).F_RES = -1
        codeSet.Cases(i).F_WaterDR = -1
        codeSet.Cases(i).F_WaterRES = -1

        'Extra Hydro
        codeSet.Cases(i).F_HYDgDST = -1   'resistence of net driving forces
        codeSet.Cases(i).F_HYDgSTAB = -1  'resistence in slope st

        codeSet.Cases(i).F_DriveEarth = 1.25

        codeSet.Cases(i).UseGlobalMultiplierInParatie = True
        codeSet.Cases(i).F_LPfavor = 1.0
        codeSet.Cases(i).F_LVfavor = 1.0

        codeSet.Cases(i).UseWallFS = True
        codeSet.Cases(i).AllowFSgeoUSER = False
        codeSet.Cases(i).IsService = True

        ' Nail skin factors are 1.5 for both plain and tested values, the same as SER.
        codeSet.Cases(i).F_Qskin = 1.0
        codeSet.Cases(i).F_QskinNails = 1.5
        codeSet.Cases(i).F_QskinNailsTests = 1.5


        ' ADDED 23.03.2023
        codeSet.Cases(i).F_CnailM = -1
        codeSet.Cases(i).F_FrNailM = -1
        codeSet.Cases(i).F_SuNailM = -1
        codeSet.Cases(i).F_PL = 1.0
        codeSet.Cases(i).F_EksB = 1.0

        'Pile Resistances Used in Current Case when OverWritten
        codeSet.Cases(i).RcombPiles = 1
        codeSet.Cases(i).RcombHelical = 3
        codeSet.Cases(i).F_Slope = -1
        codeSet.Cases(i).F_Bearing = 3
        codeSet.Cases(i).F_Sliding = 1.0
        codeSet.Cases(i).F_BearingMSE = 1.4

        codeSet.Cases(i).UseOnlyInSlope = True
        codeSet.Cases(i).UseInSlope = True
        codeSet.Cases(i).UseFS_STR_Nails = True
        codeSet.Cases(i).FS_STR_NAILS = 1.15

        codeSet.Cases(i).UseCustomFS_DriveActive = True
        codeSet.Cases(i).FS_DriveActive = 1.5

        codeSet.Cases(i).UseCustomFS_DriveAtRest = True
        codeSet.Cases(i).FS_DriveAtRest = 1.5

        codeSet.Cases(i).LinkCaseToSpecificSlopeCase = True
        codeSet.Cases(i).SlopeLinkCase = 3

        ' Same thresholds as SER: 1.2 for the four ordinary kinds and 1.1 for both extreme kinds.
        codeSet.Cases(i).HasFSslopeRequirements = True


        codeSet.Cases(i).FS_SlopeMinRequired_0General = 1.2
        codeSet.Cases(i).FS_SlopeMinRequired_1Excavate = 1.2
        codeSet.Cases(i).FS_SlopeMinRequired_2Temporary = 1.2
        codeSet.Cases(i).FS_SlopeMinRequired_3Permanent = 1.2
        codeSet.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.1
        codeSet.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.1

        codeSet.Cases(i).DivideRatEnd = True
        codeSet.Cases(i).FS_STR_SoilNailFacing = 1.15
        codeSet.Cases(i).UseFS_STR_SoinNailFacing = False
        codeSet.Cases(i).FS_STR_SoilNailFacingPermanent = 1.25
        'DEFINE MSE PARAMTERS
        'Calculation of Base Paramateres

        Set_MSE_DefaultParameters(codeSet.Cases(i), False)


        'Wall Gravity
        codeSet.Cases(i).UseCustomGravityWallFactors = False
        codeSet.Cases(i).F_gWall_Bearing = 0.9
        codeSet.Cases(i).F_gWall_Sliding = 1.0


        'External Backfill

        codeSet.Cases(i).F_gBackFill_Bearing = 1.25
        codeSet.Cases(i).F_gBackFill_Sliding = -1


        'Extreme Seismic
        i = 4
        ' EXT-EQK sets to 1.0 most of the factors that SER and DD leave at -1, including F_Wall
        ' and the stability, resistance and water factors. F_HYDgDST is the exception and keeps
        ' the 1.125 used in STR-I.
        codeSet.Cases(i).Name = "EXT-EQK"
        codeSet.Cases(i).Description = "Extreme Event Earthquake"

        codeSet.Cases(i).F_C = -1.0
        codeSet.Cases(i).F_Fr = -1.0
        codeSet.Cases(i).F_Su = -1.0

        codeSet.Cases(i).F_EQ = 1.0

        codeSet.Cases(i).F_LP = 1.0
        codeSet.Cases(i).F_LV = 1.0

        codeSet.Cases(i).F_ANCH_P = 1.0
        codeSet.Cases(i).F_ANCH_T = 1.0

        codeSet.Cases(i).F_Wall = 1.0

        codeSet.Cases(i).F_gDSTAB = 1.0
        codeSet.Cases(i).F_gSTAB = 1.0

        codeSet.Cases(i).F_RES = 1.0
        codeSet.Cases(i).F_WaterDR = 1.0
        codeSet.Cases(i).F_WaterRES = 1.0


        'Extra Hydrostatic
        codeSet.Cases(i).F_HYDgDST = 1.125   'resistence of net driving forces
        codeSet.Cases(i).F_HYDgSTAB = 1      'resistence in slope st

        codeSet.Cases(i).F_DriveEarth = 1.0

        codeSet.Cases(i).UseGlobalMultiplierInParatie = True
        ' Favourable loads drop to 0.5 here, the lowest value for these fields among the five
        ' cases.
        codeSet.Cases(i).F_LPfavor = 0.5
        codeSet.Cases(i).F_LVfavor = 0.5

        codeSet.Cases(i).UseWallFS = True
        codeSet.Cases(i).AllowFSgeoUSER = False
        ' IsService False puts this case with index 1; the other three cases are True.
        codeSet.Cases(i).IsService = False

        codeSet.Cases(i).F_Qskin = 1.0

        'ADDED NEW FACTORS of AASHTO 2024 CASCADE UPDATE
        codeSet.Cases(i).F_QskinNails = 1.75
        codeSet.Cases(i).F_QskinNailsTests = 1.85

        ' ADDED 23.03.2023
        codeSet.Cases(i).F_CnailM = -1
        codeSet.Cases(i).F_FrNailM = -1
        codeSet.Cases(i).F_SuNailM = -1
        codeSet.Cases(i).F_PL = 1.0
        codeSet.Cases(i).F_EksB = 1.0
        'Pile Resistances Used in Current Case when OverWritten
        codeSet.Cases(i).RcombPiles = 1
        codeSet.Cases(i).RcombHelical = 3
        codeSet.Cases(i).F_Slope = -1
        codeSet.Cases(i).F_Bearing = 3
        codeSet.Cases(i).F_Sliding = 1.0
        codeSet.Cases(i).F_BearingMSE = 1.4

        codeSet.Cases(i).UseOnlyInSlope = True
        codeSet.Cases(i).UseInSlope = True
        codeSet.Cases(i).UseFS_STR_Nails = True
        codeSet.Cases(i).FS_STR_NAILS = 1.15

        ' Both drive-pressure flags are True with 1.5, the same as SER and DD.
        codeSet.Cases(i).UseCustomFS_DriveActive = True
        codeSet.Cases(i).FS_DriveActive = 1.5

        codeSet.Cases(i).UseCustomFS_DriveAtRest = True
        codeSet.Cases(i).FS_DriveAtRest = 1.5

        codeSet.Cases(i).LinkCaseToSpecificSlopeCase = True
        ' Linked to slope case 3, the SER case, like DD.
        codeSet.Cases(i).SlopeLinkCase = 3

        codeSet.Cases(i).HasFSslopeRequirements = True

        codeSet.Cases(i).FS_SlopeMinRequired_0General = 1.1
        codeSet.Cases(i).FS_SlopeMinRequired_1Excavate = 1.1
        codeSet.Cases(i).FS_SlopeMinRequired_2Temporary = 1.1
        codeSet.Cases(i).FS_SlopeMinRequired_3Permanent = 1.1
        codeSet.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.1
        ' Earthquake slope threshold is 1.0 here, the only value below 1.1 for this field across
        ' the five cases.
        codeSet.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.0

        codeSet.Cases(i).DivideRatEnd = True
        codeSet.Cases(i).FS_STR_SoilNailFacing = 1.15
        codeSet.Cases(i).UseFS_STR_SoinNailFacing = False
        codeSet.Cases(i).FS_STR_SoilNailFacingPermanent = 1.25

        'DEFINE MSE PARAMTERS
        'Calculation of Base Paramateres
        Set_MSE_DefaultParameters(codeSet.Cases(i), False)

        'Wall Gravity
        codeSet.Cases(i).UseCustomGravityWallFactors = False
        ' Assigned after Set_MSE_DefaultParameters, so these last four values are what this case
        ' keeps.
        codeSet.Cases(i).F_gWall_Bearing = 0.9
        codeSet.Cases(i).F_gWall_Sliding = 1.0


        'External Backfill
        codeSet.Cases(i).F_gBackFill_Bearing = 1.25
        codeSet.Cases(i).F_gBackFill_Sliding = -1

    End Sub

End Module
