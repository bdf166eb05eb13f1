Option Compare Text

Partial Module SoilCodeDefaults

    ''' <summary>
    ''' AASHTO LRFD case indexes of a SoilCodeSet, each numbered as its name says; the two LRFD 8th
    ''' edition entries are the case counts ResetCases takes.
    ''' </summary>
    Private Enum CaseCodes As Integer
        _0_AASHTO_STRENGTH_I_a_b = 0
        _1_AASHTO_STRENGTH_I_a_b_Minimum = 1
        _2_AASHTO_STRENGTH_III = 2
        _3_AASHTO_STRENGTH_IV = 3
        ''' <summary>
        ''' Value 24 serves three roles in Set_AASHTO_LRFD8: the argument to ResetCases when
        ''' extended definitions are off, the GeneralCodeMode value, and the index of the case named
        ''' "Strength V".
        ''' </summary>
        _24_AASHTO_CASE_LRFD_8TH = 24
        _25_AASHTO_CASE_LRFD_8TH_EXTENDED = 25
    End Enum
    ''' <summary>
    ''' Pile capacity methods of a soil code case (RiskBasedMethodForPileCapacity): 0 is the plain
    ''' pile design, no risk-based method (FRM_Main's eRiskMethod.NotConsidered; the PileAnalyzer
    ''' twin tests the same case with 0).
    ''' </summary>
    Public Enum Soil_Code_Method As Integer
        Pile_design = 0
    End Enum


    ''' <summary>
    ''' Fills the passed SoilCodeSet in place with AASHTO LRFD defaults. It resets the case list,
    ''' sets the set-level flags and name, and fills the pile resistance tables. It then writes each
    ''' strength case by index (1, 0, 3, 2, 24) and, only when UseExtendedAASHTOdefinitions is True,
    ''' case 25. The literal assignments in each With block touch only that block's case. When the
    ''' extended flag is on, SetAASHTOcaseFactors runs last inside each block except case 1, so any
    ''' field it sets replaces the literal written above it.
    ''' </summary>
    Public Sub Set_AASHTO_LRFD8(ByRef s As SoilCodeSet, Optional name As String = "", Optional ByVal UseExtendedAASHTOdefinitions As Boolean = False)

        ' ResetCases must run before any With block below, because every block indexes s.Cases.
        ' The argument is 25 on the extended path and 24 otherwise, and only the extended path
        ' later writes Cases(25).
        If UseExtendedAASHTOdefinitions Then
            s.ResetCases(CaseCodes._25_AASHTO_CASE_LRFD_8TH_EXTENDED)
        Else
            s.ResetCases(CaseCodes._24_AASHTO_CASE_LRFD_8TH)
        End If

        ' CBool(0) is False, so the general code mode is switched off even though GeneralCodeMode
        ' is still stored as 24 on the next line.
        s.HasGeneralCodeMode = CBool(0)
        s.GeneralCodeMode = CaseCodes._24_AASHTO_CASE_LRFD_8TH


        s.Name = "AASHTO LRFD 8th/9th Edition"
        ' A caller's name replaces the default only when it is not empty. Option Compare Text
        ' makes string comparison case-insensitive, which does not change a test against "". A
        ' Nothing argument also compares equal to "" in VB, so it keeps the default name as well.
        If name <> "" Then
            s.Name = name
        End If

        ' The resistance case table is resized first, so the service defaults written on the next
        ' lines go into the table at this size.
        s.RedimPileResistanceCases(3, 3)

        ' The PileResistanceFactors instance serves only to write its USA service defaults into
        ' s.PileResistanceCases. The set's own Reinforcements collection is then filled by
        ' SetUpAASHTO_PileResistanceFactors_9TH.
        Dim p As New PileResistanceFactors(1)
        p.SetDefaultServiceUSA(s.PileResistanceCases)
        SetUpAASHTO_PileResistanceFactors_9TH(s.Reinforcements)

        ' CBool(0) is False.
        s.IsActive6 = CBool(0)

        ' Case 1 is the only case in this method written with IsService False, and the only one
        ' with no SetAASHTOcaseFactors call. Its values are never replaced on the extended path.
        With s.Cases(CaseCodes._1_AASHTO_STRENGTH_I_a_b_Minimum)
            .Name = "Strength Ib (LL EH LS ES"
            .Description = "Modifiers: EH, ES, EV, LS, LL, WS"
            .F_C = 1.25
            .F_Fr = 1.25
            .F_Su = 1.25
            .F_EQ = 2.0
            .F_LP = 1.35
            .F_LV = 1.75
            .F_ANCH_P = 1.35  ' LS  (1.35 or 1.75)
            .F_ANCH_T = 0.9 ' DC
            .F_Wall = 1.0
            .F_gDSTAB = 1.35
            .F_gSTAB = 1.35 'SHEAR STRENGHT / TAN (PHI FACTOR)
            .F_RES = 1.0
            .F_WaterDR = 1.35
            .F_WaterRES = 1.0
            .F_HYDgDST = 1.35
            .F_HYDgSTAB = 0.4
            .F_DriveEarth = 1.35
            ' Every case in this method sets UseGlobalMultiplierInParatie and UseWallFS to True
            ' and AllowFSgeoUSER to False.
            .UseGlobalMultiplierInParatie = True
            .F_LPfavor = 1.0
            .F_LVfavor = 1.0
            .UseWallFS = True
            .AllowFSgeoUSER = False
            .IsService = False 'default strength
            .F_Qskin = 1.0
            .F_QskinNails = 1.75
            .F_QskinNailsTests = 2.5
            .F_CnailM = 1.25
            .F_FrNailM = 1.25
            .F_SuNailM = 1.25
            .F_PL = 1.35
            .F_EksB = 1.35
            ' RcombPiles 1 and RcombHelical 3 are the same in every case written here.
            .RcombPiles = 1
            .RcombHelical = 3
            .F_Slope = 1.35
            .F_Bearing = 1.0
            .F_Sliding = 1.0
            .F_BearingMSE = 2.75
            .UseOnlyInSlope = True
            ' Case 1 is the only case here with UseInSlope False; all the others set it True
            ' alongside UseOnlyInSlope.
            .UseInSlope = False
            .UseFS_STR_Nails = False

            ' Structural nail factors are off for this case, so FS_STR_NAILS is left at 0. The
            ' other cases switch the flag on with 1.75.
            .FS_STR_NAILS = 0
            ' Only case 1 turns on the custom drive factors, with 1.35 active and 0.4 at rest. The
            ' other cases leave both flags False and store 0.5 and 0.9.
            .UseCustomFS_DriveActive = True
            .FS_DriveActive = 1.35
            .UseCustomFS_DriveAtRest = True
            .FS_DriveAtRest = 0.4
            .LinkCaseToSpecificSlopeCase = True

            ' All cases here link to slope case 1.
            .SlopeLinkCase = 1
            ' The minimum slope factors below are stored even though HasFSslopeRequirements is
            ' False for this case. Every other case sets the flag True.
            .HasFSslopeRequirements = False
            .FS_SlopeMinRequired_0General = 1.35
            .FS_SlopeMinRequired_1Excavate = 1.35
            ' Stored as reciprocals rounded to two places: 1 / 0.75 = 1.333… gives 1.33.
            .FS_SlopeMinRequired_2Temporary = Math.Round(1 / 0.75, 2)
            ' 1 / 0.65 = 1.538… rounds to 1.54.
            .FS_SlopeMinRequired_3Permanent = Math.Round(1 / 0.65, 2)
            .FS_SlopeMinRequired_5ExtremeWater = 1
            .FS_SlopeMinRequired_4ExtremeEQK = 1
            .DivideRatEnd = True
            .FS_STR_SoilNailFacing = 2.98
            .UseFS_STR_SoinNailFacing = False
            .FS_STR_SoilNailFacingPermanent = 0.51
            .UseSoilReinf_FS = False
            ' UseSoilReinf_FS was set False on the line above, so the Else branch is the one taken
            ' and all six reinforcement factors become 1. Setting the flag True first would select
            ' the 1.1 to 1.1375 set instead.
            If .UseSoilReinf_FS Then
                .FS_SteelStrip_Static = 1.1
                .FS_SteelStrip_Eq = 1.125
                .FS_SteelGrid_Static = 1.125
                .FS_SteelGrid_Eq = 1.1375
                .FS_Geosynthetics_Static = 1.1
                .FS_Geosynthetics_Eq = 1.125
            Else
                .FS_SteelStrip_Static = 1
                .FS_SteelStrip_Eq = 1
                .FS_SteelGrid_Static = 1
                .FS_SteelGrid_Eq = 1
                .FS_Geosynthetics_Static = 1
                .FS_Geosynthetics_Eq = 1
            End If

            ' Case 1 turns custom gravity wall factors on with all four at 1.0. The other cases
            ' leave the flag False and store 0.9 for bearing and 1 for sliding.
            .UseCustomGravityWallFactors = True
            .F_gWall_Bearing = 1.0
            .F_gWall_Sliding = 1.0
            .F_gBackFill_Bearing = 1.0
            .F_gBackFill_Sliding = 1.0

        End With

        ' Case 0 is written after case 1, with the 1.7 material factors and 1.25 for F_RES.
        With s.Cases(CaseCodes._0_AASHTO_STRENGTH_I_a_b)
            .Name = "Strength Ia (EH LS ES)"
            .Description = "Modifiers: EH, ES, EV, LS, LL, WS"
            .F_C = 1.7
            .F_Fr = 1.7
            .F_Su = 1.7
            .F_EQ = 2.0
            .F_LP = 1.1
            .F_LV = 1.3
            .F_ANCH_P = 1.0  ' LS  (1.35 or 1.75)
            .F_ANCH_T = 0.9 ' DC
            .F_Wall = 1.0
            .F_gDSTAB = 1.0
            .F_gSTAB = 1.0 'SHEAR STRENGHT / TAN (PHI FACTOR)
            .F_RES = 1.25 'LRFD uses 3.6.1.2.2
            .F_WaterDR = 1.0
            .F_WaterRES = 1.0
            .F_HYDgDST = 1.0
            .F_HYDgSTAB = 1.0
            .F_DriveEarth = 0.9
            .UseGlobalMultiplierInParatie = True
            .F_LPfavor = 1.0
            .F_LVfavor = 1.0
            .UseWallFS = True
            .AllowFSgeoUSER = False
            ' Cases 0, 2, 3, 24 and 25 all set IsService True; only case 1 differs.
            .IsService = True 'by default code
            .F_Qskin = 1.0
            .F_QskinNails = 1.7
            .F_QskinNailsTests = 1.7
            .F_CnailM = 1.7
            .F_FrNailM = 1.7
            .F_SuNailM = 1.7
            .F_PL = 1.0
            .F_EksB = 1.0
            .RcombPiles = 1
            .RcombHelical = 3
            .F_Slope = 1.0
            .F_Bearing = 1.0
            .F_Sliding = 1.0
            .F_BearingMSE = 2.75
            .UseOnlyInSlope = True
            .UseInSlope = True
            ' From this case on, structural nail factors are enabled with FS_STR_NAILS 1.75.
            .UseFS_STR_Nails = True
            .FS_STR_NAILS = 1.75
            .UseCustomFS_DriveActive = False
            .FS_DriveActive = 0.5
            .UseCustomFS_DriveAtRest = False
            .FS_DriveAtRest = 0.9
            .LinkCaseToSpecificSlopeCase = True

            .SlopeLinkCase = 1
            ' Minimum slope factors used by this and the later cases are 1 general, 1.5
            ' excavation, 1.35 temporary, 1.5 permanent, 1.25 extreme water and 1.1 earthquake.
            .HasFSslopeRequirements = True
            .FS_SlopeMinRequired_0General = 1
            .FS_SlopeMinRequired_1Excavate = 1.5
            .FS_SlopeMinRequired_2Temporary = 1.35
            .FS_SlopeMinRequired_3Permanent = 1.5
            .FS_SlopeMinRequired_5ExtremeWater = 1.25
            .FS_SlopeMinRequired_4ExtremeEQK = 1.1
            .DivideRatEnd = True
            .FS_STR_SoilNailFacing = 2.98
            .UseFS_STR_SoinNailFacing = False
            .FS_STR_SoilNailFacingPermanent = 0.51
            .UseSoilReinf_FS = False
            If .UseSoilReinf_FS Then
                .FS_SteelStrip_Static = 1.1
                .FS_SteelStrip_Eq = 1.125
                .FS_SteelGrid_Static = 1.125
                .FS_SteelGrid_Eq = 1.1375
                .FS_Geosynthetics_Static = 1.1
                .FS_Geosynthetics_Eq = 1.125
            Else
                .FS_SteelStrip_Static = 1
                .FS_SteelStrip_Eq = 1
                .FS_SteelGrid_Static = 1
                .FS_SteelGrid_Eq = 1
                .FS_Geosynthetics_Static = 1
                .FS_Geosynthetics_Eq = 1
            End If

            ' CBool(False) is simply False.
            .UseCustomGravityWallFactors = CBool(False)
            .F_gWall_Bearing = 0.9
            .F_gWall_Sliding = 1
            .F_gBackFill_Bearing = 0.9
            .F_gBackFill_Sliding = 1
            ' The same pattern repeats in every case after this one. The case's
            ' UseExtendedAASHTOdefinitions flag is cleared first, so SetAASHTOcaseFactors receives
            ' the case with that flag False. Because the call comes after all literal assignments,
            ' whatever it writes wins.
            If UseExtendedAASHTOdefinitions Then
                .UseExtendedAASHTOdefinitions = CBool(0)
                ' The target is the case being built, and the code passed is 0. Not (1) is the
                ' bitwise complement of the Integer 1, which is -2. As a nonzero value it converts
                ' to True wherever a Boolean is expected.
                SetAASHTOcaseFactors(s.Cases(CaseCodes._0_AASHTO_STRENGTH_I_a_b), CaseCodes._0_AASHTO_STRENGTH_I_a_b, Not (1))
            End If

        End With

        ' Block for index 3. It differs from case 0 mainly in F_gDSTAB, F_gSTAB, water and drive
        ' factors of 1.25, and F_RES 3.6.
        With s.Cases(CaseCodes._3_AASHTO_STRENGTH_IV)
            .Name = "Strength III (LL ...)"
            .Description = "Modifiers: DC, DD, DW, EH, EV, ES, EL"
            .F_C = 1.7
            .F_Fr = 1.7
            .F_Su = 1.7
            .F_EQ = 2.0
            .F_LP = 1.7
            .F_LV = 1.7
            .F_ANCH_P = 1.3  ' LS 
            .F_ANCH_T = 0.9
            .F_Wall = 1.0
            .F_gDSTAB = 1.25
            .F_gSTAB = 1.25 '!!!  SHEAR STRENGHT / TAN (PHI FACTOR)
            .F_RES = 3.6
            .F_WaterDR = 1.25
            .F_WaterRES = 1.0
            .F_HYDgDST = 1.25
            .F_HYDgSTAB = 1.25
            .F_DriveEarth = 1.25
            .UseGlobalMultiplierInParatie = True
            .F_LPfavor = 1.7
            .F_LVfavor = 1.7
            .UseWallFS = True
            .AllowFSgeoUSER = False
            .IsService = True 'by default code
            .F_Qskin = 1.0
            .F_QskinNails = 1.7
            .F_QskinNailsTests = 1.7
            .F_CnailM = 1.7
            .F_FrNailM = 1.7
            .F_SuNailM = 1.7
            .F_PL = 1.0
            .F_EksB = 1.0
            .RcombPiles = 1
            .RcombHelical = 3
            .F_Slope = 1.25
            .F_Bearing = 1.0
            .F_Sliding = 1.0
            .F_BearingMSE = 2.75
            .UseOnlyInSlope = True
            .UseInSlope = True
            .UseFS_STR_Nails = True
            .FS_STR_NAILS = 1.75
            .UseCustomFS_DriveActive = False
            .FS_DriveActive = 0.5
            .UseCustomFS_DriveAtRest = False
            .FS_DriveAtRest = 0.9
            .LinkCaseToSpecificSlopeCase = True
            .SlopeLinkCase = 1

            .HasFSslopeRequirements = True
            .FS_SlopeMinRequired_0General = 1
            .FS_SlopeMinRequired_1Excavate = 1.5
            .FS_SlopeMinRequired_2Temporary = 1.35
            .FS_SlopeMinRequired_3Permanent = 1.5
            .FS_SlopeMinRequired_5ExtremeWater = 1.25
            .FS_SlopeMinRequired_4ExtremeEQK = 1.1
            .DivideRatEnd = True
            .FS_STR_SoilNailFacing = 2.98
            .UseFS_STR_SoinNailFacing = False
            .FS_STR_SoilNailFacingPermanent = 0.51
            .UseSoilReinf_FS = False
            If .UseSoilReinf_FS Then
                .FS_SteelStrip_Static = 1.1
                .FS_SteelStrip_Eq = 1.125
                .FS_SteelGrid_Static = 1.125
                .FS_SteelGrid_Eq = 1.1375
                .FS_Geosynthetics_Static = 1.1
                .FS_Geosynthetics_Eq = 1.125
            Else
                .FS_SteelStrip_Static = 1
                .FS_SteelStrip_Eq = 1
                .FS_SteelGrid_Static = 1
                .FS_SteelGrid_Eq = 1
                .FS_Geosynthetics_Static = 1
                .FS_Geosynthetics_Eq = 1
            End If
            .UseCustomGravityWallFactors = CBool(False)
            .F_gWall_Bearing = 0.9
            .F_gWall_Sliding = 1
            .F_gBackFill_Bearing = 0.9
            .F_gBackFill_Sliding = 1
            If UseExtendedAASHTOdefinitions Then
                .UseExtendedAASHTOdefinitions = CBool(0)
                ' The case at index 3 receives code 0 as its second argument.
                SetAASHTOcaseFactors(s.Cases(CaseCodes._3_AASHTO_STRENGTH_IV), CaseCodes._0_AASHTO_STRENGTH_I_a_b, Not (1))
            End If
        End With

        ' Block for index 2. It uses 1.5 for destabilising, water and drive factors, and 0.275 for
        ' F_HYDgSTAB.
        With s.Cases(CaseCodes._2_AASHTO_STRENGTH_III)
            .Name = "Strength IV (LL ... )"
            .Description = "Modifiers: DC, DD, DW, EH, EV"
            .F_C = 1.7
            .F_Fr = 1.7
            .F_Su = 1.7
            .F_EQ = 2.0
            .F_LP = 1.7
            .F_LV = 1.7
            .F_ANCH_P = 1.3  ' LS 
            .F_ANCH_T = 0.9
            .F_Wall = 1.0
            .F_gDSTAB = 1.5
            .F_gSTAB = 1.35 '!!!  SHEAR STRENGHT / TAN (PHI FACTOR)
            .F_RES = 3.6
            .F_WaterDR = 1.5
            .F_WaterRES = 1.0
            .F_HYDgDST = 1.5
            .F_HYDgSTAB = 0.275
            .F_DriveEarth = 1.5
            .UseGlobalMultiplierInParatie = True
            .F_LPfavor = 1.7
            .F_LVfavor = 1.7
            .UseWallFS = True
            .AllowFSgeoUSER = False
            .IsService = True 'by default code
            .F_Qskin = 1.0
            .F_QskinNails = 1.7
            .F_QskinNailsTests = 1.7
            .F_CnailM = 1.7
            .F_FrNailM = 1.7
            .F_SuNailM = 1.7
            .F_PL = 1.0
            .F_EksB = 1.0
            .FS_STR_SoilNailFacing = 2.98
            .RcombPiles = 1
            .RcombHelical = 3
            .F_Slope = 1.5
            .F_Bearing = 1.0 '!!! artificial
            .F_Sliding = 1.0
            .F_BearingMSE = 2.75
            .UseOnlyInSlope = True
            .UseInSlope = True
            .UseFS_STR_Nails = True
            .FS_STR_NAILS = 1.75
            .UseCustomFS_DriveActive = False
            .FS_DriveActive = 0.5
            .UseCustomFS_DriveAtRest = False
            .FS_DriveAtRest = 0.9
            .LinkCaseToSpecificSlopeCase = True
            .SlopeLinkCase = 1
            .HasFSslopeRequirements = True
            .FS_SlopeMinRequired_0General = 1
            .FS_SlopeMinRequired_1Excavate = 1.5
            .FS_SlopeMinRequired_2Temporary = 1.35
            .FS_SlopeMinRequired_3Permanent = 1.5
            .FS_SlopeMinRequired_5ExtremeWater = 1.25
            .FS_SlopeMinRequired_4ExtremeEQK = 1.1
            .DivideRatEnd = True
            .FS_STR_SoilNailFacing = 2.98
            .UseFS_STR_SoinNailFacing = False
            .FS_STR_SoilNailFacingPermanent = 0.51
            .UseSoilReinf_FS = False
            If .UseSoilReinf_FS Then
                .FS_SteelStrip_Static = 1.1
                .FS_SteelStrip_Eq = 1.125
                .FS_SteelGrid_Static = 1.125
                .FS_SteelGrid_Eq = 1.1375
                .FS_Geosynthetics_Static = 1.1
                .FS_Geosynthetics_Eq = 1.125
            Else
                .FS_SteelStrip_Static = 1
                .FS_SteelStrip_Eq = 1
                .FS_SteelGrid_Static = 1
                .FS_SteelGrid_Eq = 1
                .FS_Geosynthetics_Static = 1
                .FS_Geosynthetics_Eq = 1
            End If
            .UseCustomGravityWallFactors = CBool(False)
            .F_gWall_Bearing = 0.9
            .F_gWall_Sliding = 1
            .F_gBackFill_Bearing = 0.9
            .F_gBackFill_Sliding = 1
            If UseExtendedAASHTOdefinitions Then
                .UseExtendedAASHTOdefinitions = CBool(0)
                ' The case at index 2 receives code 3 as its second argument.
                SetAASHTOcaseFactors(s.Cases(CaseCodes._2_AASHTO_STRENGTH_III), CaseCodes._3_AASHTO_STRENGTH_IV, Not (1))
            End If
        End With

        ' Index 24 is written on both paths. It shares the F_gDSTAB 1.5 and F_gSTAB 1.35 of index
        ' 2, but uses 1.1 for the water and hydraulic factors and 1.35 for drive and slope.
        With s.Cases(CaseCodes._24_AASHTO_CASE_LRFD_8TH)
            .Name = "Strength V (LL.. )"
            .Description = "Modifiers: DC, DD, DW, EH, EV"
            .F_C = 1.7
            .F_Fr = 1.7
            .F_Su = 1.7
            .F_EQ = 2.0
            .F_LP = 1.7
            .F_LV = 1.7
            .F_ANCH_P = 1.3  ' LS 
            .F_ANCH_T = 0.9
            .F_Wall = 1.0
            .F_gDSTAB = 1.5
            .F_gSTAB = 1.35 '!!!  SHEAR STRENGHT / TAN (PHI FACTOR)
            .F_RES = 3.6
            .F_WaterDR = 1.1
            .F_WaterRES = 1.0
            .F_HYDgDST = 1.1
            .F_HYDgSTAB = 1.1
            .F_DriveEarth = 1.35
            .UseGlobalMultiplierInParatie = True
            .F_LPfavor = 1.7
            .F_LVfavor = 1.7
            .UseWallFS = True
            .AllowFSgeoUSER = False
            .IsService = True 'by default code
            .F_Qskin = 1.0
            .F_QskinNails = 1.7
            .F_QskinNailsTests = 1.7
            .F_CnailM = 1.7
            .F_FrNailM = 1.7
            .F_SuNailM = 1.7
            .F_PL = 1.0
            .F_EksB = 1.0
            .RcombPiles = 1
            .RcombHelical = 3
            .F_Slope = 1.35
            .F_Bearing = 1.0 '!!! Custom not provided in the AASHTO Manual
            .F_Sliding = 1.0
            .F_BearingMSE = 2.75
            .UseOnlyInSlope = True
            .UseInSlope = True
            .UseFS_STR_Nails = True
            .FS_STR_NAILS = 1.75
            .UseCustomFS_DriveActive = False
            .FS_DriveActive = 0.5
            .UseCustomFS_DriveAtRest = False
            .FS_DriveAtRest = 0.9
            .LinkCaseToSpecificSlopeCase = True
            .SlopeLinkCase = 1
            .HasFSslopeRequirements = True
            .FS_SlopeMinRequired_0General = 1
            .FS_SlopeMinRequired_1Excavate = 1.5
            .FS_SlopeMinRequired_2Temporary = 1.35
            .FS_SlopeMinRequired_3Permanent = 1.5
            .FS_SlopeMinRequired_5ExtremeWater = 1.25
            .FS_SlopeMinRequired_4ExtremeEQK = 1.1
            .DivideRatEnd = True
            .FS_STR_SoilNailFacing = 2.98
            .UseFS_STR_SoinNailFacing = False
            .FS_STR_SoilNailFacingPermanent = 0.51
            .UseSoilReinf_FS = False
            If .UseSoilReinf_FS Then
                .FS_SteelStrip_Static = 1.1
                .FS_SteelStrip_Eq = 1.125
                .FS_SteelGrid_Static = 1.125
                .FS_SteelGrid_Eq = 1.1375
                .FS_Geosynthetics_Static = 1.1
                .FS_Geosynthetics_Eq = 1.125
            Else
                .FS_SteelStrip_Static = 1
                .FS_SteelStrip_Eq = 1
                .FS_SteelGrid_Static = 1
                .FS_SteelGrid_Eq = 1
                .FS_Geosynthetics_Static = 1
                .FS_Geosynthetics_Eq = 1
            End If
            .UseCustomGravityWallFactors = CBool(False)
            .F_gWall_Bearing = 0.9
            .F_gWall_Sliding = 1
            .F_gBackFill_Bearing = 0.9
            .F_gBackFill_Sliding = 1
            If UseExtendedAASHTOdefinitions Then
                .UseExtendedAASHTOdefinitions = CBool(0)
                ' The case at index 24 receives code 2 as its second argument.
                SetAASHTOcaseFactors(s.Cases(CaseCodes._24_AASHTO_CASE_LRFD_8TH), CaseCodes._2_AASHTO_STRENGTH_III, Not (1))
            End If
        End With


        ' Case 25 exists only after ResetCases(25), so it is written only on the extended path.
        ' With the flag off the set holds no values for it from this method.
        If UseExtendedAASHTOdefinitions Then

            ' Every load and resistance factor here is 1.0, except the three nail material factors
            ' at 1.7, F_BearingMSE at 2.75 and FS_STR_NAILS at 1.75.
            With s.Cases(CaseCodes._25_AASHTO_CASE_LRFD_8TH_EXTENDED)
                .Name = "AASHTO Extreme Extended"
                .Description = "Modifiers: DC, DD, DW, EH, EV, EL, LS, LL  WS, WL FR, TU, CR, SH, TG, and EQ"
                .F_C = 1.0
                .F_Fr = 1.0
                .F_Su = 1.0
                .F_EQ = 1.0
                .F_LP = 1.0
                .F_LV = 1.0
                .F_ANCH_P = 1.0  ' LS 
                .F_ANCH_T = 1.0
                .F_Wall = 1.0
                .F_gDSTAB = 1.0
                .F_gSTAB = 1.0 '!!! artificial  SHEAR STRENGHT / TAN (PHI FACTOR)
                .F_RES = 1.0
                .F_WaterDR = 1.0
                .F_WaterRES = 1.0
                .F_HYDgDST = 1.0
                .F_HYDgSTAB = 1.0
                .F_DriveEarth = 1.0
                .UseGlobalMultiplierInParatie = True
                .F_LPfavor = 1.0
                .F_LVfavor = 1.0
                .UseWallFS = True
                .AllowFSgeoUSER = False
                .IsService = True
                .F_Qskin = 1.0
                .F_QskinNails = 1.0
                .F_QskinNailsTests = 1.0
                .F_CnailM = 1.7
                .F_FrNailM = 1.7
                .F_SuNailM = 1.7
                .F_PL = 1.0
                .F_EksB = 1.0
                .RcombPiles = 1
                .RcombHelical = 3
                .F_Slope = 1.0
                .F_Bearing = 1.0
                .F_Sliding = 1.0
                .F_BearingMSE = 2.75
                .UseOnlyInSlope = True
                .UseInSlope = True
                .UseFS_STR_Nails = True
                .FS_STR_NAILS = 1.75
                .UseCustomFS_DriveActive = False
                .FS_DriveActive = 0.5
                .UseCustomFS_DriveAtRest = False
                .FS_DriveAtRest = 0.9
                .LinkCaseToSpecificSlopeCase = True
                .SlopeLinkCase = 1
                .HasFSslopeRequirements = True
                .FS_SlopeMinRequired_0General = 1
                .FS_SlopeMinRequired_1Excavate = 1.5
                .FS_SlopeMinRequired_2Temporary = 1.35
                .FS_SlopeMinRequired_3Permanent = 1.5
                .FS_SlopeMinRequired_5ExtremeWater = 1.25
                .FS_SlopeMinRequired_4ExtremeEQK = 1.1
                .DivideRatEnd = True
                .FS_STR_SoilNailFacing = 2.98
                .UseFS_STR_SoinNailFacing = False
                .FS_STR_SoilNailFacingPermanent = 0.51
                .UseSoilReinf_FS = False
                If .UseSoilReinf_FS Then
                    .FS_SteelStrip_Static = 1.1
                    .FS_SteelStrip_Eq = 1.125
                    .FS_SteelGrid_Static = 1.125
                    .FS_SteelGrid_Eq = 1.1375
                    .FS_Geosynthetics_Static = 1.1
                    .FS_Geosynthetics_Eq = 1.125
                Else
                    .FS_SteelStrip_Static = 1
                    .FS_SteelStrip_Eq = 1
                    .FS_SteelGrid_Static = 1
                    .FS_SteelGrid_Eq = 1
                    .FS_Geosynthetics_Static = 1
                    .FS_Geosynthetics_Eq = 1
                End If
                .UseCustomGravityWallFactors = False
                .F_gWall_Bearing = 0.9
                .F_gWall_Sliding = 1.0
                .F_gBackFill_Bearing = 0.9
                .F_gBackFill_Sliding = 1.0
                If UseExtendedAASHTOdefinitions Then
                    .UseExtendedAASHTOdefinitions = CBool(0)
                    ' The extended case receives code 24 as its second argument.
                    SetAASHTOcaseFactors(s.Cases(CaseCodes._25_AASHTO_CASE_LRFD_8TH_EXTENDED), CaseCodes._24_AASHTO_CASE_LRFD_8TH, Not (1))
                End If
            End With

        End If

    End Sub

End Module
