' Fills a SoilCodeSet with the default factors of the Caltrans 2019 pile-abutment standard. It
' resets the set's cases for that standard, names it, and sizes and fills the pile resistance and
' reinforcement tables. It then writes eight blocks of factors, each into d.Cases(k) for the k
' assigned just before it. The blocks share one layout of fields, so they differ only in the
' values written, and a later block would overwrite an earlier one if two of its index values
' coincide. When setCaseFactors is True, every block after the service one also calls
' SetAASHTOcaseFactors and then overrides selected FS_ pairs, so those overrides must stay after
' the call.
Option Compare Text

Imports System.Numerics

Partial Module SoilCodeDefaults

    ''' <summary>
    ''' A non-empty customName replaces the default set name. setCaseFactors decides whether the
    ''' seven blocks after the service one also receive AASHTO case factors and FS_ overrides. With
    ''' it False, those FS_ pairs are not written anywhere in this method.
    ''' </summary>
    Public Sub Set_CALTRANS_2019_ABUTMENTS(ByRef d As SoilCodeSet _
                                                    , Optional ByVal customName As String = "" _
                                                    , Optional setCaseFactors As Boolean = True)
        ' This runs before any field is written, so every assignment below lands on the cases as
        ' reset for DesignStandard.Caltrans_PA_2019, and nothing later in this method resets them
        ' again.
        d.ResetCases(DesignStandard.Caltrans_PA_2019)

        d.HasGeneralCodeMode = False
        ' The same constant is later used as k for the general design block, so the mode stored
        ' here names the case that block fills. HasGeneralCodeMode is still left False.
        d.GeneralCodeMode = Caltrans_CASES_General_Design_2014.CALTRANS_2019_PA
        d.Name = "CALTRANS 2019 Amendments"
        ' A non-empty customName overrides the default name. An empty string, or Nothing, which VB
        ' compares equal to an empty string, keeps the default.
        If customName <> "" Then
            d.Name = customName
        End If

        ' The pile resistance table is sized before SetDefaultServiceUSA writes its defaults into
        ' d.PileResistanceCases, so the redimension has to stay ahead of that call.
        d.RedimPileResistanceCases(3, 3)
        Dim pileResistanceFactors_Caltran As New PileResistanceFactors(1)
        ' The local PileResistanceFactors instance is used only for this call, which fills
        ' d.PileResistanceCases.
        pileResistanceFactors_Caltran.SetDefaultServiceUSA(d.PileResistanceCases)
        ' This fills d.Reinforcements. None of the case blocks below touch that member, so its
        ' contents do not depend on them.
        SetUpAASHTO_PileResistanceFactors_9TH_CALTRANS_2019_AMEDMENTS(d.Reinforcements)
        ' k selects the case each block writes. Every block assigns k before its first field, so a
        ' block copied without its own k line would write over the previous case.
        Dim k As Integer
        ' soil code case setup
        d.IsActive6 = False
        'SERVICE
        k = 1
        ' The service block writes index 1. It is the only block without a setCaseFactors section,
        ' so it never gets AASHTO case factors or FS_ overrides from this method.
        d.Cases(k).Name = "PA_Service"
        d.Cases(k).Description = "Caltrans 2019 Revision, Pile Abutments - Service Limit State"
        'temporary Loads
        d.Cases(k).F_C = 1.0
        d.Cases(k).F_Fr = 1.0
        d.Cases(k).F_Su = 1.0
        ' F_EQ is 0.0 in every block of this method, so none of these cases scales by that factor.
        d.Cases(k).F_EQ = 0.0
        d.Cases(k).F_LP = 1.0
        d.Cases(k).F_LV = 1.0
        ' F_ANCH_P is 1.0 only here; every other block uses 0.5.
        d.Cases(k).F_ANCH_P = 1.0
        d.Cases(k).F_ANCH_T = 1.0
        'load factors
        d.Cases(k).F_Wall = 1.0
        d.Cases(k).F_gDSTAB = 1.0
        d.Cases(k).F_gSTAB = 1.0
        ' Service keeps F_RES and, below, F_DriveEarth at 1.0. Every other block raises them to
        ' 1.3 and 1.35.
        d.Cases(k).F_RES = 1.0
        d.Cases(k).F_WaterDR = 1.0
        d.Cases(k).F_WaterRES = 1.0
        d.Cases(k).F_HYDgDST = 1.0
        d.Cases(k).F_HYDgSTAB = 1.0
        d.Cases(k).F_DriveEarth = 1.0
        ' Only the service block and the earthquake extreme block set UseGlobalMultiplierInParatie
        ' True; the other six leave it False.
        d.Cases(k).UseGlobalMultiplierInParatie = True
        d.Cases(k).F_LPfavor = 1.0
        d.Cases(k).F_LVfavor = 1.0
        d.Cases(k).UseWallFS = True
        d.Cases(k).AllowFSgeoUSER = False
        d.Cases(k).IsService = False
        'SOIL REACTION
        d.Cases(k).F_Qskin = 1.0
        ' F_QskinNails and F_QskinNailsTests are 1.5 in every block, even here, where nearly every
        ' other factor is 1.0.
        d.Cases(k).F_QskinNails = 1.5
        d.Cases(k).F_QskinNailsTests = 1.5
        'Shaft Nail Max Geo Material Parameter Factors if FHWA Method is Used
        d.Cases(k).F_CnailM = 1.0
        d.Cases(k).F_FrNailM = 1.0
        d.Cases(k).F_SuNailM = 1.0
        d.Cases(k).F_PL = 1.0
        d.Cases(k).F_EksB = 1.0
        'Multiplier load combination
        d.Cases(k).RcombPiles = 1         'pile
        d.Cases(k).RcombHelical = 3     'Helical Piles
        d.Cases(k).F_Slope = 1.0
        'bearing factors
        d.Cases(k).F_Bearing = 1.0
        d.Cases(k).F_Sliding = 1.0
        ' Service keeps F_BearingMSE at 1.0. Every other block uses the unrounded 1 / 0.65, about
        ' 1.538.
        d.Cases(k).F_BearingMSE = 1.0
        'Apply slope stability Case
        d.Cases(k).UseOnlyInSlope = True
        ' UseInSlope is False only in this service block; all seven other blocks set it True.
        d.Cases(k).UseInSlope = False
        'FS REQUIRED IN SLOPE
        d.Cases(k).UseFS_STR_Nails = False
        d.Cases(k).FS_STR_NAILS = 1.5
        ' Only the service block switches on the custom drive factors, with both values at 1.0.
        ' The other blocks store 1.5 and 1.35 but leave both custom flags False.
        d.Cases(k).UseCustomFS_DriveActive = True
        d.Cases(k).FS_DriveActive = 1.0
        d.Cases(k).UseCustomFS_DriveAtRest = True
        d.Cases(k).FS_DriveAtRest = 1.0
        d.Cases(k).LinkCaseToSpecificSlopeCase = True
        ' Every block links to slope case 1.
        d.Cases(k).SlopeLinkCase = 1
        ' This is the only block with HasFSslopeRequirements False. The minimum slope factors
        ' below are still stored with their own values.
        d.Cases(k).HasFSslopeRequirements = False
        d.Cases(k).FS_SlopeMinRequired_0General = 1.0
        d.Cases(k).FS_SlopeMinRequired_1Excavate = 1.2
        d.Cases(k).FS_SlopeMinRequired_2Temporary = System.Math.Round(1 / 0.75, 2)
        d.Cases(k).FS_SlopeMinRequired_3Permanent = System.Math.Round(1 / 0.65, 2)
        d.Cases(k).FS_SlopeMinRequired_5ExtremeWater = 1.1
        d.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = 1.1
        'DIVIDE RATS
        d.Cases(k).DivideRatEnd = True
        'SOIL SUPPORT SYSTEMS / REINFORCED SOIL
        d.Cases(k).FS_STR_SoilNailFacing = 1.35
        ' The soil nail facing factors are 1.35 and 1.5, with the use flag False, in every block.
        d.Cases(k).UseFS_STR_SoinNailFacing = False
        d.Cases(k).FS_STR_SoilNailFacingPermanent = 1.5
        'SOIL REINFORCED
        d.Cases(k).UseSoilReinf_FS = False
        If d.Cases(k).UseSoilReinf_FS Then
            d.Cases(k).FS_SteelStrip_Static = 0.75
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 0.65
            d.Cases(k).FS_SteelGrid_Eq = 0.85
            d.Cases(k).FS_Geosynthetics_Static = 0.9
            d.Cases(k).FS_Geosynthetics_Eq = 1.2
        Else
            ' This branch is taken because UseSoilReinf_FS is set False just above. The same flag,
            ' branch and six factors of 1.0 recur in every block.
            d.Cases(k).FS_SteelStrip_Static = 1.0
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 1.0
            d.Cases(k).FS_SteelGrid_Eq = 1.0
            d.Cases(k).FS_Geosynthetics_Static = 1.0
            d.Cases(k).FS_Geosynthetics_Eq = 1.0
        End If
        'GRAVITY WALLS
        d.Cases(k).UseCustomGravityWallFactors = True
        ' Only the service block sets UseCustomGravityWallFactors True with all four gravity
        ' factors at 1.0. The other blocks store 1.25, 0.9, 1.35 and 1.0 with the flag False.
        d.Cases(k).F_gWall_Bearing = 1.0
        d.Cases(k).F_gWall_Sliding = 1.0
        d.Cases(k).F_gBackFill_Bearing = 1.0
        d.Cases(k).F_gBackFill_Sliding = 1.0
        '------------------------
        'STRENGTH I
        k = 0
        d.Cases(k).Name = "PA_Strength_I"
        d.Cases(k).Description = "Caltrans 2019 Revision, Pile Abutments - Piles < 40 ft length"
        'temporary Loads
        d.Cases(k).F_C = 1.0
        d.Cases(k).F_Fr = 1.0
        d.Cases(k).F_Su = 1.0
        d.Cases(k).F_EQ = 0.0
        d.Cases(k).F_LP = 1.0
        ' F_LV is 1.75 here and in Strength II. Strength III and the water extreme block use 1.35,
        ' and the general, temporary and earthquake blocks use 0.0.
        d.Cases(k).F_LV = 1.75
        d.Cases(k).F_ANCH_P = 0.5
        d.Cases(k).F_ANCH_T = 1.0
        'load factors
        d.Cases(k).F_Wall = 1.0
        d.Cases(k).F_gDSTAB = 1.0
        d.Cases(k).F_gSTAB = 1.0
        d.Cases(k).F_RES = 1.3
        d.Cases(k).F_WaterDR = 1.0
        d.Cases(k).F_WaterRES = 1.0
        d.Cases(k).F_HYDgDST = 1.0
        d.Cases(k).F_HYDgSTAB = 1.0
        d.Cases(k).F_DriveEarth = 1.35
        d.Cases(k).UseGlobalMultiplierInParatie = False
        ' F_LPfavor 0.9 appears only in this block; every other block uses 1.0.
        d.Cases(k).F_LPfavor = 0.9
        ' F_LVfavor is 0.0 in every block except service, which uses 1.0.
        d.Cases(k).F_LVfavor = 0.0
        d.Cases(k).UseWallFS = True
        d.Cases(k).AllowFSgeoUSER = False
        d.Cases(k).IsService = True
        'SOIL REACTION
        d.Cases(k).F_Qskin = 1.0
        d.Cases(k).F_QskinNails = 1.5
        d.Cases(k).F_QskinNailsTests = 1.5
        'Shaft Nail Max Geo Material Parameter Factors if FHWA Method is Used
        d.Cases(k).F_CnailM = 1.0
        d.Cases(k).F_FrNailM = 1.0
        d.Cases(k).F_SuNailM = 1.0
        d.Cases(k).F_PL = 1.0
        d.Cases(k).F_EksB = 1.0
        'Multipliers load combination
        d.Cases(k).RcombPiles = 1         'pile
        d.Cases(k).RcombHelical = 3     'Helical Piles
        d.Cases(k).F_Slope = 1.0
        'bearing
        d.Cases(k).F_Bearing = 1.0
        d.Cases(k).F_Sliding = 1.0
        ' Stored as 1 / 0.65 = 1.5384615… with no rounding. The same expression is used in every
        ' block after service.
        d.Cases(k).F_BearingMSE = 1 / 0.65
        'Apply slope stability Case
        d.Cases(k).UseOnlyInSlope = True
        d.Cases(k).UseInSlope = True
        'FS REQUIRED IN SLOPE
        d.Cases(k).UseFS_STR_Nails = True
        d.Cases(k).FS_STR_NAILS = 1.0
        d.Cases(k).UseCustomFS_DriveActive = False
        d.Cases(k).FS_DriveActive = 1.5
        d.Cases(k).UseCustomFS_DriveAtRest = False
        d.Cases(k).FS_DriveAtRest = 1.35
        d.Cases(k).LinkCaseToSpecificSlopeCase = True
        d.Cases(k).SlopeLinkCase = 1
        ' Every block after service has its requirements flag on with the same six minimums: 1.0
        ' for the general case and 1.3 for the five specific ones.
        d.Cases(k).HasFSslopeRequirements = True
        d.Cases(k).FS_SlopeMinRequired_0General = 1.0
        d.Cases(k).FS_SlopeMinRequired_1Excavate = 1.3
        d.Cases(k).FS_SlopeMinRequired_2Temporary = 1.3
        d.Cases(k).FS_SlopeMinRequired_3Permanent = 1.3
        d.Cases(k).FS_SlopeMinRequired_5ExtremeWater = 1.3
        d.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = 1.3
        'DIVIDE RATS
        d.Cases(k).DivideRatEnd = True
        'Soil Reinforcement and Accessories
        d.Cases(k).FS_STR_SoilNailFacing = 1.35
        d.Cases(k).UseFS_STR_SoinNailFacing = False
        d.Cases(k).FS_STR_SoilNailFacingPermanent = 1.5
        'SOIL REINFORCED
        d.Cases(k).UseSoilReinf_FS = False
        If d.Cases(k).UseSoilReinf_FS Then
            d.Cases(k).FS_SteelStrip_Static = 0.75
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 0.65
            d.Cases(k).FS_SteelGrid_Eq = 0.85
            d.Cases(k).FS_Geosynthetics_Static = 0.9
            d.Cases(k).FS_Geosynthetics_Eq = 1.2
        Else
            d.Cases(k).FS_SteelStrip_Static = 1.0
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 1.0
            d.Cases(k).FS_SteelGrid_Eq = 1.0
            d.Cases(k).FS_Geosynthetics_Static = 1.0
            d.Cases(k).FS_Geosynthetics_Eq = 1.0
        End If
        'GRAVITY WALLS
        d.Cases(k).UseCustomGravityWallFactors = False
        d.Cases(k).F_gWall_Bearing = 1.25
        d.Cases(k).F_gWall_Sliding = 0.9
        d.Cases(k).F_gBackFill_Bearing = 1.35
        d.Cases(k).F_gBackFill_Sliding = 1.0
        ' AASHTO case factors are applied only when setCaseFactors is True. The SetValues calls
        ' come after SetAASHTOcaseFactors, so these pairs replace whatever that call assigned to
        ' the same factors.
        If setCaseFactors Then
            d.Cases(k).UseExtendedAASHTOdefinitions = False
            SetAASHTOcaseFactors(d.Cases(k), 0, True)
            ' The pairs kept at 1.0 are WA, TU, PS and CR; WL, WS, TG, SE and FR are zeroed.
            d.Cases(k).FS_WA.SetValues(1.0, 0.0)
            d.Cases(k).FS_WL.SetValues(0.0, 0.0)
            d.Cases(k).FS_WS.SetValues(0.0, 0.0)
            d.Cases(k).FS_TU.SetValues(1.0, 0.0)
            d.Cases(k).FS_TG.SetValues(0.0, 0.0)
            d.Cases(k).FS_SE.SetValues(0.0, 0.0)
            d.Cases(k).FS_FR.SetValues(0.0, 0.0)
            d.Cases(k).FS_PS.SetValues(1.0, 0.0)
            d.Cases(k).FS_CR.SetValues(1.0, 0.0)
        End If
        '------------------------
        'STRENGTH II
        k = 3
        ' Strength II writes index 3 before Strength III writes index 2.
        d.Cases(k).Name = "PA_Strength_II"
        d.Cases(k).Description = "Caltrans 2019 Revision, Pile Abutments - Piles >= 40 ft length"
        'temporary Loads
        d.Cases(k).F_C = 1.0
        d.Cases(k).F_Fr = 1.0
        d.Cases(k).F_Su = 1.0
        d.Cases(k).F_EQ = 0.0
        ' Together with F_LPfavor 1.0 below, F_LP 1.35 is the only difference from Strength I.
        ' Everything else, including the setCaseFactors section, is identical.
        d.Cases(k).F_LP = 1.35
        d.Cases(k).F_LV = 1.75
        d.Cases(k).F_ANCH_P = 0.5
        d.Cases(k).F_ANCH_T = 1.0
        'load factors
        d.Cases(k).F_Wall = 1.0
        d.Cases(k).F_gDSTAB = 1.0
        d.Cases(k).F_gSTAB = 1.0
        d.Cases(k).F_RES = 1.3
        d.Cases(k).F_WaterDR = 1.0
        d.Cases(k).F_WaterRES = 1.0
        d.Cases(k).F_HYDgDST = 1.0
        d.Cases(k).F_HYDgSTAB = 1.0
        d.Cases(k).F_DriveEarth = 1.35
        d.Cases(k).UseGlobalMultiplierInParatie = False
        d.Cases(k).F_LPfavor = 1.0
        d.Cases(k).F_LVfavor = 0.0
        d.Cases(k).UseWallFS = True
        d.Cases(k).AllowFSgeoUSER = False
        d.Cases(k).IsService = True
        'SOIL REACTION
        d.Cases(k).F_Qskin = 1.0
        d.Cases(k).F_QskinNails = 1.5
        d.Cases(k).F_QskinNailsTests = 1.5
        'Shaft Nail Max Geo Material Parameter Factors if FHWA Method is Used
        d.Cases(k).F_CnailM = 1.0
        d.Cases(k).F_FrNailM = 1.0
        d.Cases(k).F_SuNailM = 1.0
        d.Cases(k).F_PL = 1.0
        d.Cases(k).F_EksB = 1.0
        'Multipliers load combination
        d.Cases(k).RcombPiles = 1         'pile
        d.Cases(k).RcombHelical = 3     'Helical Piles
        d.Cases(k).F_Slope = 1.0
        'bearing
        d.Cases(k).F_Bearing = 1.0
        d.Cases(k).F_Sliding = 1.0
        d.Cases(k).F_BearingMSE = 1 / 0.65
        'Apply slope stability Case
        d.Cases(k).UseOnlyInSlope = True
        d.Cases(k).UseInSlope = True
        'FS REQUIRED IN SLOPE
        d.Cases(k).UseFS_STR_Nails = True
        d.Cases(k).FS_STR_NAILS = 1.0
        d.Cases(k).UseCustomFS_DriveActive = False
        d.Cases(k).FS_DriveActive = 1.5
        d.Cases(k).UseCustomFS_DriveAtRest = False
        d.Cases(k).FS_DriveAtRest = 1.35
        d.Cases(k).LinkCaseToSpecificSlopeCase = True
        d.Cases(k).SlopeLinkCase = 1
        d.Cases(k).HasFSslopeRequirements = True
        d.Cases(k).FS_SlopeMinRequired_0General = 1.0
        d.Cases(k).FS_SlopeMinRequired_1Excavate = 1.3
        d.Cases(k).FS_SlopeMinRequired_2Temporary = 1.3
        d.Cases(k).FS_SlopeMinRequired_3Permanent = 1.3
        d.Cases(k).FS_SlopeMinRequired_5ExtremeWater = 1.3
        d.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = 1.3
        'DIVIDE RATS
        d.Cases(k).DivideRatEnd = True
        'Soil Reinforcement and Accessories
        d.Cases(k).FS_STR_SoilNailFacing = 1.35
        d.Cases(k).UseFS_STR_SoinNailFacing = False
        d.Cases(k).FS_STR_SoilNailFacingPermanent = 1.5
        'SOIL REINFORCED
        d.Cases(k).UseSoilReinf_FS = False
        If d.Cases(k).UseSoilReinf_FS Then
            d.Cases(k).FS_SteelStrip_Static = 0.75
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 0.65
            d.Cases(k).FS_SteelGrid_Eq = 0.85
            d.Cases(k).FS_Geosynthetics_Static = 0.9
            d.Cases(k).FS_Geosynthetics_Eq = 1.2
        Else
            d.Cases(k).FS_SteelStrip_Static = 1.0
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 1.0
            d.Cases(k).FS_SteelGrid_Eq = 1.0
            d.Cases(k).FS_Geosynthetics_Static = 1.0
            d.Cases(k).FS_Geosynthetics_Eq = 1.0
        End If
        'GRAVITY WALLS
        d.Cases(k).UseCustomGravityWallFactors = False
        d.Cases(k).F_gWall_Bearing = 1.25
        d.Cases(k).F_gWall_Sliding = 0.9
        d.Cases(k).F_gBackFill_Bearing = 1.35
        d.Cases(k).F_gBackFill_Sliding = 1.0
        If setCaseFactors Then
            d.Cases(k).UseExtendedAASHTOdefinitions = False
            ' This uses the same selector 0 and the same overrides as Strength I, so the two
            ' blocks end with identical case factors.
            SetAASHTOcaseFactors(d.Cases(k), 0, True)
            d.Cases(k).FS_WA.SetValues(1.0, 0.0)
            d.Cases(k).FS_WL.SetValues(0.0, 0.0)
            d.Cases(k).FS_WS.SetValues(0.0, 0.0)
            d.Cases(k).FS_TU.SetValues(1.0, 0.0)
            d.Cases(k).FS_TG.SetValues(0.0, 0.0)
            d.Cases(k).FS_SE.SetValues(0.0, 0.0)
            d.Cases(k).FS_FR.SetValues(0.0, 0.0)
            d.Cases(k).FS_PS.SetValues(1.0, 0.0)
            d.Cases(k).FS_CR.SetValues(1.0, 0.0)
        End If
        '------------------------
        'STRENGTH III
        k = 2
        d.Cases(k).Name = "PA_Strength_III"
        d.Cases(k).Description = "Caltrans 2019 Revision, Pile Abutments - Strength limit state load combinations"
        'temporary Loads
        d.Cases(k).F_C = 1.0
        d.Cases(k).F_Fr = 1.0
        d.Cases(k).F_Su = 1.0
        d.Cases(k).F_EQ = 0.0
        ' Here F_LP and F_LV are both 1.35, the only pair of equal values among the strength
        ' blocks.
        d.Cases(k).F_LP = 1.35
        d.Cases(k).F_LV = 1.35
        d.Cases(k).F_ANCH_P = 0.5
        d.Cases(k).F_ANCH_T = 1.0
        'load factors
        d.Cases(k).F_Wall = 1.0
        d.Cases(k).F_gDSTAB = 1.0
        d.Cases(k).F_gSTAB = 1.0
        d.Cases(k).F_RES = 1.3
        d.Cases(k).F_WaterDR = 1.0
        d.Cases(k).F_WaterRES = 1.0
        d.Cases(k).F_HYDgDST = 1.0
        d.Cases(k).F_HYDgSTAB = 1.0
        d.Cases(k).F_DriveEarth = 1.35
        d.Cases(k).UseGlobalMultiplierInParatie = False
        d.Cases(k).F_LPfavor = 1.0
        d.Cases(k).F_LVfavor = 0.0
        d.Cases(k).UseWallFS = True
        d.Cases(k).AllowFSgeoUSER = False
        d.Cases(k).IsService = True
        'SOIL REACTION
        d.Cases(k).F_Qskin = 1.0
        d.Cases(k).F_QskinNails = 1.5
        d.Cases(k).F_QskinNailsTests = 1.5
        'Shaft Nail Max Geo Material Parameter Factors if FHWA Method is Used
        d.Cases(k).F_CnailM = 1.0
        d.Cases(k).F_FrNailM = 1.0
        d.Cases(k).F_SuNailM = 1.0
        d.Cases(k).F_PL = 1.0
        d.Cases(k).F_EksB = 1.0
        ' FS_STR_SoilNailFacing is written here and again further down with the same 1.35, as in
        ' the following blocks. The later write is the one that stands, so a change must be made
        ' to both.
        d.Cases(k).FS_STR_SoilNailFacing = 1.35
        'Multipliers load combination
        d.Cases(k).RcombPiles = 1         'pile
        d.Cases(k).RcombHelical = 3     'Helical Piles
        d.Cases(k).F_Slope = 1.0
        'bearing
        d.Cases(k).F_Bearing = 1.0
        d.Cases(k).F_Sliding = 1.0
        d.Cases(k).F_BearingMSE = 1 / 0.65
        'Apply slope stability Case
        d.Cases(k).UseOnlyInSlope = True
        d.Cases(k).UseInSlope = True
        'FS REQUIRED IN SLOPE
        d.Cases(k).UseFS_STR_Nails = True
        d.Cases(k).FS_STR_NAILS = 1.0
        d.Cases(k).UseCustomFS_DriveActive = False
        d.Cases(k).FS_DriveActive = 1.5
        d.Cases(k).UseCustomFS_DriveAtRest = False
        d.Cases(k).FS_DriveAtRest = 1.35
        d.Cases(k).LinkCaseToSpecificSlopeCase = True
        d.Cases(k).SlopeLinkCase = 1
        d.Cases(k).HasFSslopeRequirements = True
        d.Cases(k).FS_SlopeMinRequired_0General = 1.0
        d.Cases(k).FS_SlopeMinRequired_1Excavate = 1.3
        d.Cases(k).FS_SlopeMinRequired_2Temporary = 1.3
        d.Cases(k).FS_SlopeMinRequired_3Permanent = 1.3
        d.Cases(k).FS_SlopeMinRequired_5ExtremeWater = 1.3
        d.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = 1.3
        'DIVIDE RATS
        d.Cases(k).DivideRatEnd = True
        'Soil Reinforcement and Accessories
        d.Cases(k).FS_STR_SoilNailFacing = 1.35
        d.Cases(k).UseFS_STR_SoinNailFacing = False
        d.Cases(k).FS_STR_SoilNailFacingPermanent = 1.5
        'SOIL REINFORCED
        d.Cases(k).UseSoilReinf_FS = False
        If d.Cases(k).UseSoilReinf_FS Then
            d.Cases(k).FS_SteelStrip_Static = 0.75
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 0.65
            d.Cases(k).FS_SteelGrid_Eq = 0.85
            d.Cases(k).FS_Geosynthetics_Static = 0.9
            d.Cases(k).FS_Geosynthetics_Eq = 1.2
        Else
            d.Cases(k).FS_SteelStrip_Static = 1.0
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 1.0
            d.Cases(k).FS_SteelGrid_Eq = 1.0
            d.Cases(k).FS_Geosynthetics_Static = 1.0
            d.Cases(k).FS_Geosynthetics_Eq = 1.0
        End If
        'GRAVITY WALLS
        d.Cases(k).UseCustomGravityWallFactors = False
        d.Cases(k).F_gWall_Bearing = 1.25
        d.Cases(k).F_gWall_Sliding = 0.9
        d.Cases(k).F_gBackFill_Bearing = 1.35
        d.Cases(k).F_gBackFill_Sliding = 1.0
        If setCaseFactors Then
            d.Cases(k).UseExtendedAASHTOdefinitions = False
            ' Selector 3 differs from the 0 used by the first two strength blocks. FS_WS is the
            ' only override raised to 1.0 compared with them.
            SetAASHTOcaseFactors(d.Cases(k), 3, True)
            d.Cases(k).FS_WA.SetValues(1.0, 0.0)
            d.Cases(k).FS_WL.SetValues(0.0, 0.0)
            d.Cases(k).FS_WS.SetValues(1.0, 0.0)
            d.Cases(k).FS_TU.SetValues(1.0, 0.0)
            d.Cases(k).FS_TG.SetValues(0.0, 0.0)
            d.Cases(k).FS_SE.SetValues(0.0, 0.0)
            d.Cases(k).FS_FR.SetValues(0.0, 0.0)
            d.Cases(k).FS_PS.SetValues(1.0, 0.0)
            d.Cases(k).FS_CR.SetValues(1.0, 0.0)
            ' Name is written again after SetAASHTOcaseFactors, so the case keeps this name
            ' whatever that call assigned. Only this block and the general block do this.
            d.Cases(k).Name = "PA_Strength_III"
        End If
        '------------------------
        'GENERAL DESIGN CASE
        k = Caltrans_CASES_General_Design_2014.CALTRANS_2019_PA
        ' k here is the constant stored in d.GeneralCodeMode at the start, which ties that mode to
        ' this case.
        d.Cases(k).Name = "PA_General"
        d.Cases(k).Description = "Caltrans 2019 Revision, Pile Abutments - General design load combinations"
        'temporary Loads
        d.Cases(k).F_C = 1.0
        d.Cases(k).F_Fr = 1.0
        d.Cases(k).F_Su = 1.0
        d.Cases(k).F_EQ = 0.0
        d.Cases(k).F_LP = 1.35
        d.Cases(k).F_LV = 0.0
        d.Cases(k).F_ANCH_P = 0.5
        d.Cases(k).F_ANCH_T = 1.0
        'load factors
        d.Cases(k).F_Wall = 1.0
        d.Cases(k).F_gDSTAB = 1.0
        d.Cases(k).F_gSTAB = 1.0
        d.Cases(k).F_RES = 1.3
        d.Cases(k).F_WaterDR = 1.0
        d.Cases(k).F_WaterRES = 1.0
        d.Cases(k).F_HYDgDST = 1.0
        d.Cases(k).F_HYDgSTAB = 1.0
        d.Cases(k).F_DriveEarth = 1.35
        d.Cases(k).UseGlobalMultiplierInParatie = False
        d.Cases(k).F_LPfavor = 1.0
        d.Cases(k).F_LVfavor = 0.0
        d.Cases(k).UseWallFS = True
        d.Cases(k).AllowFSgeoUSER = False
        d.Cases(k).IsService = True
        'SOIL REACTION
        d.Cases(k).F_Qskin = 1.0
        d.Cases(k).F_QskinNails = 1.5
        d.Cases(k).F_QskinNailsTests = 1.5
        'Shaft Nail Max Geo Material Parameter Factors if FHWA Method is Used
        d.Cases(k).F_CnailM = 1.0
        d.Cases(k).F_FrNailM = 1.0
        d.Cases(k).F_SuNailM = 1.0
        d.Cases(k).F_PL = 1.0
        d.Cases(k).F_EksB = 1.0
        d.Cases(k).FS_STR_SoilNailFacing = 1.35
        'Multipliers load combination
        d.Cases(k).RcombPiles = 1         'pile
        d.Cases(k).RcombHelical = 3     'Helical Piles
        d.Cases(k).F_Slope = 1.0
        'bearing
        d.Cases(k).F_Bearing = 1.0
        d.Cases(k).F_Sliding = 1.0
        d.Cases(k).F_BearingMSE = 1 / 0.65
        'Apply slope stability Case
        d.Cases(k).UseOnlyInSlope = True
        d.Cases(k).UseInSlope = True
        'FS REQUIRED IN SLOPE
        d.Cases(k).UseFS_STR_Nails = True
        d.Cases(k).FS_STR_NAILS = 1.0
        d.Cases(k).UseCustomFS_DriveActive = False
        d.Cases(k).FS_DriveActive = 1.5
        d.Cases(k).UseCustomFS_DriveAtRest = False
        d.Cases(k).FS_DriveAtRest = 1.35
        d.Cases(k).LinkCaseToSpecificSlopeCase = True
        d.Cases(k).SlopeLinkCase = 1
        d.Cases(k).HasFSslopeRequirements = True
        d.Cases(k).FS_SlopeMinRequired_0General = 1.0
        d.Cases(k).FS_SlopeMinRequired_1Excavate = 1.3
        d.Cases(k).FS_SlopeMinRequired_2Temporary = 1.3
        d.Cases(k).FS_SlopeMinRequired_3Permanent = 1.3
        d.Cases(k).FS_SlopeMinRequired_5ExtremeWater = 1.3
        d.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = 1.3
        'DIVIDE RATS
        d.Cases(k).DivideRatEnd = True
        'Soil Reinforcement and Accessories
        d.Cases(k).FS_STR_SoilNailFacing = 1.35
        d.Cases(k).UseFS_STR_SoinNailFacing = False
        d.Cases(k).FS_STR_SoilNailFacingPermanent = 1.5
        'SOIL REINFORCED
        d.Cases(k).UseSoilReinf_FS = False
        If d.Cases(k).UseSoilReinf_FS Then
            d.Cases(k).FS_SteelStrip_Static = 0.75
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 0.65
            d.Cases(k).FS_SteelGrid_Eq = 0.85
            d.Cases(k).FS_Geosynthetics_Static = 0.9
            d.Cases(k).FS_Geosynthetics_Eq = 1.2
        Else
            d.Cases(k).FS_SteelStrip_Static = 1.0
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 1.0
            d.Cases(k).FS_SteelGrid_Eq = 1.0
            d.Cases(k).FS_Geosynthetics_Static = 1.0
            d.Cases(k).FS_Geosynthetics_Eq = 1.0
        End If
        'GRAVITY WALLS
        d.Cases(k).UseCustomGravityWallFactors = False
        d.Cases(k).F_gWall_Bearing = 1.25
        d.Cases(k).F_gWall_Sliding = 0.9
        d.Cases(k).F_gBackFill_Bearing = 1.35
        d.Cases(k).F_gBackFill_Sliding = 1.0
        If setCaseFactors Then
            d.Cases(k).UseExtendedAASHTOdefinitions = False
            ' Selector 2 is used, followed by the same override values as Strength III, listed in
            ' a different order.
            SetAASHTOcaseFactors(d.Cases(k), 2, True)
            d.Cases(k).FS_WA.SetValues(1.0, 0.0)
            d.Cases(k).FS_WS.SetValues(1.0, 0.0)
            d.Cases(k).FS_WL.SetValues(0.0, 0.0)
            d.Cases(k).FS_TU.SetValues(1.0, 0.0)
            d.Cases(k).FS_TG.SetValues(0.0, 0.0)
            d.Cases(k).FS_SE.SetValues(0.0, 0.0)
            d.Cases(k).FS_FR.SetValues(0.0, 0.0)
            d.Cases(k).FS_PS.SetValues(1.0, 0.0)
            d.Cases(k).FS_CR.SetValues(1.0, 0.0)
            d.Cases(k).Name = "PA_General"
        End If
        '------------------------
        'TEMPORARY
        k = GBH_USA_Temporary
        ' Apart from its name, this block's factors match the general design block field for
        ' field. It differs only in its setCaseFactors section.
        d.Cases(k).Name = "PA_Temporary"
        d.Cases(k).Description = "Caltrans 2019 Revision, Pile Abutments - Strength limit state load combinations"
        'temporary Loads
        d.Cases(k).F_C = 1.0
        d.Cases(k).F_Fr = 1.0
        d.Cases(k).F_Su = 1.0
        d.Cases(k).F_EQ = 0.0
        d.Cases(k).F_LP = 1.35
        d.Cases(k).F_LV = 0.0
        d.Cases(k).F_ANCH_P = 0.5
        d.Cases(k).F_ANCH_T = 1.0
        'load factors
        d.Cases(k).F_Wall = 1.0
        d.Cases(k).F_gDSTAB = 1.0
        d.Cases(k).F_gSTAB = 1.0
        d.Cases(k).F_RES = 1.3
        d.Cases(k).F_WaterDR = 1.0
        d.Cases(k).F_WaterRES = 1.0
        d.Cases(k).F_HYDgDST = 1.0
        d.Cases(k).F_HYDgSTAB = 1.0
        d.Cases(k).F_DriveEarth = 1.35
        d.Cases(k).UseGlobalMultiplierInParatie = False
        d.Cases(k).F_LPfavor = 1.0
        d.Cases(k).F_LVfavor = 0.0
        d.Cases(k).UseWallFS = True
        d.Cases(k).AllowFSgeoUSER = False
        d.Cases(k).IsService = True
        'SOIL REACTION
        d.Cases(k).F_Qskin = 1.0
        d.Cases(k).F_QskinNails = 1.5
        d.Cases(k).F_QskinNailsTests = 1.5
        'Shaft Nail Max Geo Material Parameter Factors if FHWA Method is Used
        d.Cases(k).F_CnailM = 1.0
        d.Cases(k).F_FrNailM = 1.0
        d.Cases(k).F_SuNailM = 1.0
        d.Cases(k).F_PL = 1.0
        d.Cases(k).F_EksB = 1.0
        d.Cases(k).FS_STR_SoilNailFacing = 1.35
        'Multipliers load combination
        d.Cases(k).RcombPiles = 1         'pile
        d.Cases(k).RcombHelical = 3     'Helical Piles
        d.Cases(k).F_Slope = 1.0
        'bearing
        d.Cases(k).F_Bearing = 1.0
        d.Cases(k).F_Sliding = 1.0
        d.Cases(k).F_BearingMSE = 1 / 0.65
        'Apply slope stability Case
        d.Cases(k).UseOnlyInSlope = True
        d.Cases(k).UseInSlope = True
        'FS REQUIRED IN SLOPE
        d.Cases(k).UseFS_STR_Nails = True
        d.Cases(k).FS_STR_NAILS = 1.0
        d.Cases(k).UseCustomFS_DriveActive = False
        d.Cases(k).FS_DriveActive = 1.5
        d.Cases(k).UseCustomFS_DriveAtRest = False
        d.Cases(k).FS_DriveAtRest = 1.35
        d.Cases(k).LinkCaseToSpecificSlopeCase = True
        d.Cases(k).SlopeLinkCase = 1
        d.Cases(k).HasFSslopeRequirements = True
        d.Cases(k).FS_SlopeMinRequired_0General = 1.0
        d.Cases(k).FS_SlopeMinRequired_1Excavate = 1.3
        d.Cases(k).FS_SlopeMinRequired_2Temporary = 1.3
        d.Cases(k).FS_SlopeMinRequired_3Permanent = 1.3
        d.Cases(k).FS_SlopeMinRequired_5ExtremeWater = 1.3
        d.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = 1.3
        'DIVIDE RATS
        d.Cases(k).DivideRatEnd = True
        'Soil Reinforcement and Accessories
        d.Cases(k).FS_STR_SoilNailFacing = 1.35
        d.Cases(k).UseFS_STR_SoinNailFacing = False
        d.Cases(k).FS_STR_SoilNailFacingPermanent = 1.5
        'SOIL REINFORCED
        d.Cases(k).UseSoilReinf_FS = False
        If d.Cases(k).UseSoilReinf_FS Then
            d.Cases(k).FS_SteelStrip_Static = 0.75
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 0.65
            d.Cases(k).FS_SteelGrid_Eq = 0.85
            d.Cases(k).FS_Geosynthetics_Static = 0.9
            d.Cases(k).FS_Geosynthetics_Eq = 1.2
        Else
            d.Cases(k).FS_SteelStrip_Static = 1.0
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 1.0
            d.Cases(k).FS_SteelGrid_Eq = 1.0
            d.Cases(k).FS_Geosynthetics_Static = 1.0
            d.Cases(k).FS_Geosynthetics_Eq = 1.0
        End If
        'GRAVITY WALLS
        d.Cases(k).UseCustomGravityWallFactors = False
        d.Cases(k).F_gWall_Bearing = 1.25
        d.Cases(k).F_gWall_Sliding = 0.9
        d.Cases(k).F_gBackFill_Bearing = 1.35
        d.Cases(k).F_gBackFill_Sliding = 1.0
        If setCaseFactors Then
            d.Cases(k).UseExtendedAASHTOdefinitions = False
            ' Only here is the selector the case index itself.
            SetAASHTOcaseFactors(d.Cases(k), GBH_USA_Temporary, True)
            d.Cases(k).FS_WA.SetValues(1.0, 0.0)
            d.Cases(k).FS_WS.SetValues(1.0, 0.0)
            ' This is the only block that raises FS_WL to 1.0.
            d.Cases(k).FS_WL.SetValues(1.0, 0.0)
            d.Cases(k).FS_TU.SetValues(1.0, 0.0)
            d.Cases(k).FS_TG.SetValues(0.0, 0.0)
            d.Cases(k).FS_SE.SetValues(0.0, 0.0)
            d.Cases(k).FS_FR.SetValues(0.0, 0.0)
            d.Cases(k).FS_PS.SetValues(1.0, 0.0)
            d.Cases(k).FS_CR.SetValues(1.0, 0.0)
        End If
        '------------------------
        'EXTREME EVENTS hydraulics
        k = PA_Extreme_Water
        ' Up to the setCaseFactors section, this block differs from the general block only in F_LP
        ' 1.0 and F_LV 1.35.
        d.Cases(k).Name = "PA_Extreme_Water"
        d.Cases(k).Description = "Caltrans 2019 Revision, Pile Abutments - Seismic or hydraulic events load combinations"
        'temporary Loads
        d.Cases(k).F_C = 1.0
        d.Cases(k).F_Fr = 1.0
        d.Cases(k).F_Su = 1.0
        d.Cases(k).F_EQ = 0.0
        d.Cases(k).F_LP = 1.0
        d.Cases(k).F_LV = 1.35
        d.Cases(k).F_ANCH_P = 0.5
        d.Cases(k).F_ANCH_T = 1.0
        'load factors
        d.Cases(k).F_Wall = 1.0
        d.Cases(k).F_gDSTAB = 1.0
        d.Cases(k).F_gSTAB = 1.0
        d.Cases(k).F_RES = 1.3
        d.Cases(k).F_WaterDR = 1.0
        d.Cases(k).F_WaterRES = 1.0
        d.Cases(k).F_HYDgDST = 1.0
        d.Cases(k).F_HYDgSTAB = 1.0
        d.Cases(k).F_DriveEarth = 1.35
        d.Cases(k).UseGlobalMultiplierInParatie = False
        d.Cases(k).F_LPfavor = 1.0
        d.Cases(k).F_LVfavor = 0.0
        d.Cases(k).UseWallFS = True
        d.Cases(k).AllowFSgeoUSER = False
        d.Cases(k).IsService = True
        'SOIL REACTION
        d.Cases(k).F_Qskin = 1.0
        d.Cases(k).F_QskinNails = 1.5
        d.Cases(k).F_QskinNailsTests = 1.5
        'Shaft Nail Max Geo Material Parameter Factors if FHWA Method is Used
        d.Cases(k).F_CnailM = 1.0
        d.Cases(k).F_FrNailM = 1.0
        d.Cases(k).F_SuNailM = 1.0
        d.Cases(k).F_PL = 1.0
        d.Cases(k).F_EksB = 1.0
        d.Cases(k).FS_STR_SoilNailFacing = 1.35
        'Multiplier load combination
        d.Cases(k).RcombPiles = 1         'pile
        d.Cases(k).RcombHelical = 3     'Helical Piles
        d.Cases(k).F_Slope = 1.0
        'bearing
        d.Cases(k).F_Bearing = 1.0
        d.Cases(k).F_Sliding = 1.0
        d.Cases(k).F_BearingMSE = 1 / 0.65
        'Apply slope stability Case
        d.Cases(k).UseOnlyInSlope = True
        d.Cases(k).UseInSlope = True
        'FS REQUIRED IN SLOPE
        d.Cases(k).UseFS_STR_Nails = True
        d.Cases(k).FS_STR_NAILS = 1.0
        d.Cases(k).UseCustomFS_DriveActive = False
        d.Cases(k).FS_DriveActive = 1.5
        d.Cases(k).UseCustomFS_DriveAtRest = False
        d.Cases(k).FS_DriveAtRest = 1.35
        d.Cases(k).LinkCaseToSpecificSlopeCase = True
        d.Cases(k).SlopeLinkCase = 1
        d.Cases(k).HasFSslopeRequirements = True
        d.Cases(k).FS_SlopeMinRequired_0General = 1.0
        d.Cases(k).FS_SlopeMinRequired_1Excavate = 1.3
        d.Cases(k).FS_SlopeMinRequired_2Temporary = 1.3
        d.Cases(k).FS_SlopeMinRequired_3Permanent = 1.3
        d.Cases(k).FS_SlopeMinRequired_5ExtremeWater = 1.3
        d.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = 1.3
        'DIVIDE RATS
        d.Cases(k).DivideRatEnd = True
        'SOIL SUPPORT SYSTEMS / REINFORCED SOIL
        d.Cases(k).FS_STR_SoilNailFacing = 1.35
        d.Cases(k).UseFS_STR_SoinNailFacing = False
        d.Cases(k).FS_STR_SoilNailFacingPermanent = 1.5
        'SOIL REINFORCED
        d.Cases(k).UseSoilReinf_FS = False
        If d.Cases(k).UseSoilReinf_FS Then
            d.Cases(k).FS_SteelStrip_Static = 0.75
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 0.65
            d.Cases(k).FS_SteelGrid_Eq = 0.85
            d.Cases(k).FS_Geosynthetics_Static = 0.9
            d.Cases(k).FS_Geosynthetics_Eq = 1.2
        Else
            d.Cases(k).FS_SteelStrip_Static = 1.0
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 1.0
            d.Cases(k).FS_SteelGrid_Eq = 1.0
            d.Cases(k).FS_Geosynthetics_Static = 1.0
            d.Cases(k).FS_Geosynthetics_Eq = 1.0
        End If
        'GRAVITY WALLS
        d.Cases(k).UseCustomGravityWallFactors = False
        d.Cases(k).F_gWall_Bearing = 1.25
        d.Cases(k).F_gWall_Sliding = 0.9
        d.Cases(k).F_gBackFill_Bearing = 1.35
        d.Cases(k).F_gBackFill_Sliding = 1.0
        If setCaseFactors Then
            d.Cases(k).UseExtendedAASHTOdefinitions = False
            ' Both extreme blocks pass selector 333. They then also override the dead load, live
            ' load, DDRAG and DW pairs, which no other block touches.
            SetAASHTOcaseFactors(d.Cases(k), 333, True)
            d.Cases(k).FS_DeadLoad.SetValues(1.25, 0.9)
            d.Cases(k).FS_LiveLoad.SetValues(0.0, 0.0)
            d.Cases(k).FS_DDRAG.SetValues(0.0, 0.0)
            d.Cases(k).FS_DW.SetValues(1.5, 0.0)
            ' Unlike every earlier block, WA and TU are both zeroed here; PS and CR stay at 1.0.
            d.Cases(k).FS_WA.SetValues(0.0, 0.0)
            d.Cases(k).FS_WS.SetValues(0.0, 0.0)
            d.Cases(k).FS_WL.SetValues(0.0, 0.0)
            d.Cases(k).FS_TU.SetValues(0.0, 0.0)
            d.Cases(k).FS_TG.SetValues(0.0, 0.0)
            d.Cases(k).FS_SE.SetValues(0.0, 0.0)
            d.Cases(k).FS_FR.SetValues(0.0, 0.0)
            d.Cases(k).FS_PS.SetValues(1.0, 0.0)
            d.Cases(k).FS_CR.SetValues(1.0, 0.0)
        End If
        '-------------------------------
        'EXTREME EVENTS EQK
        k = PA_Extreme_EQK
        ' Up to the setCaseFactors section, this block differs from the water block only in F_LV
        ' 0.0 and UseGlobalMultiplierInParatie True.
        d.Cases(k).Name = "PA_Extreme_EQK"
        d.Cases(k).Description = "Caltrans 2019 Revision, Pile Abutments - Seismic or hydraulic events load combinations"
        'temporary Loads
        d.Cases(k).F_C = 1.0
        d.Cases(k).F_Fr = 1.0
        d.Cases(k).F_Su = 1.0
        d.Cases(k).F_EQ = 0.0
        d.Cases(k).F_LP = 1.0
        d.Cases(k).F_LV = 0.0
        d.Cases(k).F_ANCH_P = 0.5
        d.Cases(k).F_ANCH_T = 1.0
        'load factors
        d.Cases(k).F_Wall = 1.0
        d.Cases(k).F_gDSTAB = 1.0
        d.Cases(k).F_gSTAB = 1.0
        d.Cases(k).F_RES = 1.3
        d.Cases(k).F_WaterDR = 1.0
        d.Cases(k).F_WaterRES = 1.0
        d.Cases(k).F_HYDgDST = 1.0
        d.Cases(k).F_HYDgSTAB = 1.0
        d.Cases(k).F_DriveEarth = 1.35
        d.Cases(k).UseGlobalMultiplierInParatie = True
        d.Cases(k).F_LPfavor = 1.0
        d.Cases(k).F_LVfavor = 0.0
        d.Cases(k).UseWallFS = True
        d.Cases(k).AllowFSgeoUSER = False
        d.Cases(k).IsService = True
        'SOIL REACTION
        d.Cases(k).F_Qskin = 1.0
        d.Cases(k).F_QskinNails = 1.5
        d.Cases(k).F_QskinNailsTests = 1.5
        'Shaft Nail Max Geo Material Parameter Factors if FHWA Method is Used
        d.Cases(k).F_CnailM = 1.0
        d.Cases(k).F_FrNailM = 1.0
        d.Cases(k).F_SuNailM = 1.0
        d.Cases(k).F_PL = 1.0
        d.Cases(k).F_EksB = 1.0
        d.Cases(k).FS_STR_SoilNailFacing = 1.35
        'Multiplier load combination
        d.Cases(k).RcombPiles = 1         'pile
        d.Cases(k).RcombHelical = 3     'Helical Piles
        d.Cases(k).F_Slope = 1.0
        'bearing
        d.Cases(k).F_Bearing = 1.0
        d.Cases(k).F_Sliding = 1.0
        d.Cases(k).F_BearingMSE = 1 / 0.65
        'Apply slope stability Case
        d.Cases(k).UseOnlyInSlope = True
        d.Cases(k).UseInSlope = True
        'FS REQUIRED IN SLOPE
        d.Cases(k).UseFS_STR_Nails = True
        d.Cases(k).FS_STR_NAILS = 1.0
        d.Cases(k).UseCustomFS_DriveActive = False
        d.Cases(k).FS_DriveActive = 1.5
        d.Cases(k).UseCustomFS_DriveAtRest = False
        d.Cases(k).FS_DriveAtRest = 1.35
        d.Cases(k).LinkCaseToSpecificSlopeCase = True
        d.Cases(k).SlopeLinkCase = 1
        d.Cases(k).HasFSslopeRequirements = True
        d.Cases(k).FS_SlopeMinRequired_0General = 1.0
        d.Cases(k).FS_SlopeMinRequired_1Excavate = 1.3
        d.Cases(k).FS_SlopeMinRequired_2Temporary = 1.3
        d.Cases(k).FS_SlopeMinRequired_3Permanent = 1.3
        d.Cases(k).FS_SlopeMinRequired_5ExtremeWater = 1.3
        d.Cases(k).FS_SlopeMinRequired_4ExtremeEQK = 1.3
        'DIVIDE RATS
        d.Cases(k).DivideRatEnd = True
        'SOIL SUPPORT SYSTEMS / REINFORCED SOIL
        d.Cases(k).FS_STR_SoilNailFacing = 1.35
        d.Cases(k).UseFS_STR_SoinNailFacing = False
        d.Cases(k).FS_STR_SoilNailFacingPermanent = 1.5
        'SOIL REINFORCED
        d.Cases(k).UseSoilReinf_FS = False
        If d.Cases(k).UseSoilReinf_FS Then
            d.Cases(k).FS_SteelStrip_Static = 0.75
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 0.65
            d.Cases(k).FS_SteelGrid_Eq = 0.85
            d.Cases(k).FS_Geosynthetics_Static = 0.9
            d.Cases(k).FS_Geosynthetics_Eq = 1.2
        Else
            d.Cases(k).FS_SteelStrip_Static = 1.0
            d.Cases(k).FS_SteelStrip_Eq = 1.0
            d.Cases(k).FS_SteelGrid_Static = 1.0
            d.Cases(k).FS_SteelGrid_Eq = 1.0
            d.Cases(k).FS_Geosynthetics_Static = 1.0
            d.Cases(k).FS_Geosynthetics_Eq = 1.0
        End If
        'GRAVITY WALLS
        d.Cases(k).UseCustomGravityWallFactors = False
        d.Cases(k).F_gWall_Bearing = 1.25
        d.Cases(k).F_gWall_Sliding = 0.9
        d.Cases(k).F_gBackFill_Bearing = 1.35
        d.Cases(k).F_gBackFill_Sliding = 1.0
        If setCaseFactors Then
            d.Cases(k).UseExtendedAASHTOdefinitions = False
            SetAASHTOcaseFactors(d.Cases(k), 333, True)
            d.Cases(k).FS_DeadLoad.SetValues(1.25, 0.9)
            d.Cases(k).FS_LiveLoad.SetValues(0.0, 0.0)
            d.Cases(k).FS_DDRAG.SetValues(0.0, 0.0)
            d.Cases(k).FS_DW.SetValues(1.5, 0.0)
            ' Only this block zeroes the EH, ES and EV pairs. It also keeps TU at 1.0, where the
            ' water block sets it to 0.0.
            d.Cases(k).FS_EH.SetValues(0.0, 0.0)
            d.Cases(k).FS_ES.SetValues(0.0, 0.0)
            d.Cases(k).FS_EV.SetValues(0.0, 0.0)
            d.Cases(k).FS_WA.SetValues(0.0, 0.0)
            d.Cases(k).FS_WS.SetValues(0.0, 0.0)
            d.Cases(k).FS_WL.SetValues(0.0, 0.0)
            d.Cases(k).FS_TU.SetValues(1.0, 0.0)
            d.Cases(k).FS_TG.SetValues(0.0, 0.0)
            d.Cases(k).FS_SE.SetValues(0.0, 0.0)
            d.Cases(k).FS_FR.SetValues(0.0, 0.0)
            d.Cases(k).FS_PS.SetValues(1.0, 0.0)
            d.Cases(k).FS_CR.SetValues(1.0, 0.0)
        End If
    End Sub

End Module
