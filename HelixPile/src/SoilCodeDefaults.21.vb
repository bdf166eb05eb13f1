' Fills a SoilCodeSet in place with default factor cases for two code presets, replacing its name,
' mode, pile resistance table and per-case factors. Each routine first calls ResetCases and
' RedimPileResistanceCases, then fills the pile resistance table from a PileResistanceFactors
' helper, then writes the case fields one by one. The service routine loops over the cases from
' index 1 upward, names them by index, sets nearly every factor to 1 and hands each case to
' SetAASHTOcaseFactors last. The Hong Kong routine writes case 1 and then case 0, calling
' Set_MSE_DefaultParameters partway through each, so fields assigned after that call hold the
' final values.
Partial Friend Module SoilCodeDefaults

    ''' <summary>
    ''' Rebuilds a as the service preset. Of the optional parameters, the body reads only
    ''' NameConfig.
    ''' </summary>
    Public Sub Set_ASCE7_22_SLSCOMBS(ByRef a As SoilCodeSet, Optional NameConfig As String = "", Optional bSkipFWS As Boolean = False, Optional dDRIVE As Double = -1)
        Dim i As Integer

        ' ResetCases runs first because the loop below takes its bound from the case list it
        ' produces, as a.Cases.Count - 1.
        a.ResetCases(4)
        a.HasGeneralCodeMode = True
        a.GeneralCodeMode = SOIL_CODE_MODES.LSD
        a.Name = "default CODE ASCE7/22 SERVICE"
        ' An empty NameConfig, the default, keeps the built-in set name.
        If NameConfig <> "" Then a.Name = NameConfig
        a.RedimPileResistanceCases(3, 3)
        a.IsActive6 = True


        'dangereous allowable combinations with building codes...
        Dim pdef As New PileResistanceFactors(1)
        ' This call comes after RedimPileResistanceCases(3, 3), so the service pile resistance
        ' defaults are written into the table that was just sized.
        pdef.SetDefaultServiceUSA(a.PileResistanceCases)

        ' Reinforcement factors are filled on a.Reinforcements by the AASHTO helper, separately
        ' from the per-case fields below.
        SetUpAASHTO_PileResistanceFactors_9TH(a.Reinforcements)


        a.IsActive6 = True
        ' The loop starts at 1, so a.Cases(0) is not written here and keeps what ResetCases gave
        ' it. Every other case receives the same factor values, and only Name differs between
        ' them.
        For i = 1 To a.Cases.Count - 1
            ' Names are chosen by index. Indexes 4 to 7 share one name, and any index above 17
            ' matches no branch and keeps its current name.
            Select Case i
                Case 0
                    a.Cases(i).Name = "SERVICE"
                Case 1
                    a.Cases(i).Name = "service asce 7-22"
                Case 2
                    a.Cases(i).Name = "Service (Raft) Barakat by Kapanek"
                Case 3
                    a.Cases(i).Name = "Serviceability EC7/1"
                Case 4 To 7 : a.Cases(i).Name = "Service EC7.1 DA 1-1"
                Case 8 : a.Cases(i).Name = "Service (Raft) EC7.1 DA 1-1"
                Case 9 : a.Cases(i).Name = "Service EC7.1 (SCI) +"
                Case 10 : a.Cases(i).Name = "BD 42/94"
                Case 11 : a.Cases(i).Name = "BD 2001"
                Case 12 : a.Cases(i).Name = "CUSTOM"

                Case 13 : a.Cases(i).Name = "SERVICE (Ch.10) GEO5 ED"
                Case 14 : a.Cases(i).Name = "BG 54/04"
                Case 15 : a.Cases(i).Name = "ASD"


                Case 16 : a.Cases(i).Name = "Service (Maintained)"
                Case 17 : a.Cases(i).Name = "Service (Trasient)"
            End Select


            a.Cases(i).Description = "Generate Service Combinatiations"
            a.Cases(i).F_C = 1
            a.Cases(i).F_Fr = 1
            a.Cases(i).F_Su = 1
            a.Cases(i).F_EQ = 1
            a.Cases(i).F_LP = 1
            a.Cases(i).F_LV = 1
            a.Cases(i).F_ANCH_P = 1
            a.Cases(i).F_ANCH_T = 1
            a.Cases(i).F_Wall = 1
            a.Cases(i).F_gDSTAB = 1
            a.Cases(i).F_gSTAB = 1
            a.Cases(i).F_RES = 1
            a.Cases(i).F_WaterDR = 1
            a.Cases(i).F_WaterRES = 1
            a.Cases(i).F_HYDgDST = 1
            a.Cases(i).F_HYDgSTAB = 1
            a.Cases(i).F_DriveEarth = 1
            a.Cases(i).UseGlobalMultiplierInParatie = True
            a.Cases(i).F_LPfavor = 1
            a.Cases(i).F_LVfavor = 1
            a.Cases(i).UseWallFS = True
            a.Cases(i).AllowFSgeoUSER = False


            a.Cases(i).IsService = False
            a.Cases(i).F_Qskin = 1
            ' The nail skin factors differ from the unit values: 0.55 in general and 0.35 with
            ' tests, while F_Qskin stays at 1.
            a.Cases(i).F_QskinNails = 0.55
            a.Cases(i).F_QskinNailsTests = 0.35
            a.Cases(i).F_CnailM = 1
            a.Cases(i).F_FrNailM = 1
            a.Cases(i).F_SuNailM = 1
            a.Cases(i).F_PL = 1
            a.Cases(i).F_EksB = 1
            a.Cases(i).RcombPiles = 1
            a.Cases(i).RcombHelical = 3
            a.Cases(i).F_Slope = 1
            a.Cases(i).F_Bearing = 1
            a.Cases(i).F_Sliding = 1
            a.Cases(i).F_BearingMSE = 1
            a.Cases(i).UseOnlyInSlope = True
            a.Cases(i).UseInSlope = False

            a.Cases(i).UseFS_STR_Nails = False
            a.Cases(i).FS_STR_NAILS = 0.55


            a.Cases(i).UseCustomFS_DriveActive = True
            a.Cases(i).FS_DriveActive = 1.0

            a.Cases(i).UseCustomFS_DriveAtRest = True
            a.Cases(i).FS_DriveAtRest = 1.0



            a.Cases(i).LinkCaseToSpecificSlopeCase = True
            a.Cases(i).SlopeLinkCase = 1
            a.Cases(i).HasFSslopeRequirements = True
            a.Cases(i).FS_SlopeMinRequired_0General = 1
            a.Cases(i).FS_SlopeMinRequired_1Excavate = 1.3
            ' Worked example: 1.3 / 1.75 = 0.742857, which rounds to 0.74. The permanent line
            ' gives 1.3 / 1.25 = 1.04.
            a.Cases(i).FS_SlopeMinRequired_2Temporary = Math.Round(1.3 / 1.75, 2)
            a.Cases(i).FS_SlopeMinRequired_3Permanent = Math.Round(1.3 / 1.25, 2)

            a.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.02
            a.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.02
            a.Cases(i).DivideRatEnd = True
            a.Cases(i).FS_STR_SoilNailFacing = 1.55
            a.Cases(i).UseFS_STR_SoinNailFacing = False
            ' 1.0 / 1.2 is stored as 0.8333… without rounding, unlike the slope minimums above.
            a.Cases(i).FS_STR_SoilNailFacingPermanent = 1.0 / 1.2

            ' The flag is set to False just before the test, so the Else branch is the one taken
            ' and all six reinforcement factors become 1. The 1/1.2 static values would apply only
            ' if this assignment were True.
            a.Cases(i).UseSoilReinf_FS = False
            If a.Cases(i).UseSoilReinf_FS = True Then
                a.Cases(i).FS_SteelStrip_Static = 1.0 / 1.2
                a.Cases(i).FS_SteelStrip_Eq = 1

                a.Cases(i).FS_SteelGrid_Static = 1 / 1.2
                a.Cases(i).FS_SteelGrid_Eq = 1

                a.Cases(i).FS_Geosynthetics_Static = 1.0 / 1.2
                a.Cases(i).FS_Geosynthetics_Eq = 1.0
            Else

                a.Cases(i).FS_SteelStrip_Static = 1
                a.Cases(i).FS_SteelStrip_Eq = 1

                a.Cases(i).FS_SteelGrid_Static = 1
                a.Cases(i).FS_SteelGrid_Eq = 1


                a.Cases(i).FS_Geosynthetics_Static = 1
                a.Cases(i).FS_Geosynthetics_Eq = 1
            End If

            ' FS_WA is a pair of values set through SetValues, here with both at 1.
            a.Cases(i).FS_WA.SetValues(1, 1)
            a.Cases(i).UseCustomGravityWallFactors = True
            a.Cases(i).F_gWall_Bearing = 1
            a.Cases(i).F_gWall_Sliding = 1
            a.Cases(i).F_gBackFill_Bearing = 1
            a.Cases(i).F_gBackFill_Sliding = 1
            a.Cases(i).UseExtendedAASHTOdefinitions = False
            ' This call comes after every assignment above, so any field it writes overrides them.
            ' The index passed is i + 3, so case 1 passes 4 and case 17 would pass 20.
            SetAASHTOcaseFactors(a.Cases(i), i + 3, True)

        Next
    End Sub
    ''' <summary>
    ''' Rebuilds a as a two-case preset: case 1 for highway service and case 0 for structural
    ''' construction, with EC7 pile resistance defaults.
    ''' </summary>
    Public Sub Set_Default_HK2020_GFM_Combs(ByRef a As SoilCodeSet)
        Dim pdef As New PileResistanceFactors(1), i As Integer



        a.ResetCases(2)
        a.Name = "DEFAULT HONG KONG 2020 GFM"
        a.HasGeneralCodeMode = True
        ' GeneralCodeMode is given the literal 1 here, while the service routine uses
        ' SOIL_CODE_MODES.LSD.
        a.GeneralCodeMode = 1
        a.RedimPileResistanceCases(3, 3)
        ' As in the service routine, this runs after RedimPileResistanceCases, so the EC7 defaults
        ' fill the freshly sized 3 by 3 table.
        pdef.SetDefaultEC7(a.PileResistanceCases)

        'Highway SERVICE
        '---------------------------------------------------
        i = 1

        a.Cases(i).Name = "SERVICE HWY"
        a.Cases(i).Description = "SERVICE HW"
        a.Cases(i).F_C = 1
        a.Cases(i).F_Fr = 1
        a.Cases(i).F_Su = 1
        a.Cases(i).F_EQ = 1
        a.Cases(i).F_LP = 1
        a.Cases(i).F_LPfavor = 1
        a.Cases(i).F_LV = 1
        a.Cases(i).F_ANCH_P = 1
        a.Cases(i).F_ANCH_T = 1
        a.Cases(i).F_Wall = 1.25
        a.Cases(i).F_gDSTAB = 1
        a.Cases(i).F_gSTAB = 1
        a.Cases(i).F_RES = 1
        a.Cases(i).F_WaterDR = 1
        a.Cases(i).F_WaterRES = 1
        a.Cases(i).F_HYDgDST = 1
        a.Cases(i).F_HYDgSTAB = 1
        a.Cases(i).F_DriveEarth = 1
        a.Cases(i).UseGlobalMultiplierInParatie = False
        a.Cases(i).UseWallFS = False
        a.Cases(i).AllowFSgeoUSER = False
        a.Cases(i).IsService = True

        ' F_Qskin copies F_Su, which is 1, and F_QskinNails then copies F_Qskin. They follow F_Su
        ' only at the moment of assignment: editing F_Su above changes both, but editing it later
        ' does not.
        a.Cases(i).F_Qskin = a.Cases(i).F_Su
        a.Cases(i).F_QskinNails = a.Cases(i).F_Qskin

        a.Cases(i).F_CnailM = 1
        a.Cases(i).F_FrNailM = 1
        a.Cases(i).F_SuNailM = 1

        a.Cases(i).F_PL = 1
        a.Cases(i).F_EksB = 1
        a.Cases(i).RcombPiles = 1
        a.Cases(i).RcombHelical = 1
        a.Cases(i).F_Slope = 1
        a.Cases(i).F_Bearing = 1
        a.Cases(i).F_Sliding = 1
        a.Cases(i).UseOnlyInSlope = True
        a.Cases(i).UseInSlope = False
        a.Cases(i).UseFS_STR_Nails = True
        a.Cases(i).FS_STR_NAILS = 1
        a.Cases(i).UseCustomFS_DriveActive = True
        a.Cases(i).FS_DriveActive = 1
        a.Cases(i).UseCustomFS_DriveAtRest = True
        a.Cases(i).FS_DriveAtRest = 1
        a.Cases(i).LinkCaseToSpecificSlopeCase = True
        a.Cases(i).SlopeLinkCase = 1

        ' F_BearingMSE copies the F_Bearing value set a few lines earlier, so it is 1.
        a.Cases(i).F_BearingMSE = a.Cases(i).F_Bearing
        a.Cases(i).HasFSslopeRequirements = False
        a.Cases(i).FS_SlopeMinRequired_0General = 1.25
        a.Cases(i).FS_SlopeMinRequired_1Excavate = 1.3
        a.Cases(i).FS_SlopeMinRequired_2Temporary = 1.3
        a.Cases(i).FS_SlopeMinRequired_3Permanent = 1.3
        a.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.3
        a.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.3
        a.Cases(i).DivideRatEnd = True
        a.Cases(i).FS_STR_SoilNailFacing = 1.55
        a.Cases(i).UseFS_STR_SoinNailFacing = True
        a.Cases(i).FS_STR_SoilNailFacingPermanent = 1.55

        ' Set_MSE_DefaultParameters is called after the slope and nail settings, so fields
        ' assigned below it win over anything it writes.
        Set_MSE_DefaultParameters(a.Cases(i), True)
        ' Case 1 turns the extended BS 6349 definitions on and case 0 turns them off. The ValMax
        ' limits that follow are identical in both cases.
        a.Cases(i).HasExtendedBS_6349_definitions = True
        a.Cases(i).FS_WV.ValMax = 1.4
        a.Cases(i).FS_WT.ValMax = 1.4
        a.Cases(i).FS_FA_T.ValMax = 1.25
        a.Cases(i).FS_FA_C.ValMax = 1.25
        a.Cases(i).FS_FA_L.ValMax = 1.25
        a.Cases(i).FS_FA_B.ValMax = 1.25
        a.Cases(i).FS_BT_D.ValMax = 1.7
        a.Cases(i).FS_MR.ValMax = 0.9
        a.Cases(i).FS_MR_E.ValMax = 1.7
        a.Cases(i).FS_TH.ValMax = 1.7


        'Highway STR  STR CONSTR
        '---------------------------------------------------
        i = 0

        a.Cases(i).Name = "STR CONST"
        a.Cases(i).Description = "MTA STR CONST"
        a.Cases(i).F_C = 1
        a.Cases(i).F_Fr = 1
        a.Cases(i).F_Su = 1
        a.Cases(i).F_EQ = 1
        a.Cases(i).F_LP = 1
        a.Cases(i).F_LPfavor = 1
        a.Cases(i).F_LV = 1
        a.Cases(i).F_ANCH_P = 1
        a.Cases(i).F_ANCH_T = 1
        ' The 1 assigned to F_Wall here is replaced by 1.25 a few lines later. Likewise,
        ' DivideRatEnd is set False and later True, so the final values are 1.25 and True.
        a.Cases(i).F_Wall = 1
        a.Cases(i).F_gDSTAB = 1
        a.Cases(i).F_gSTAB = 1
        ' F_RES and F_HYDgDST, at 1.55, are the only non-unit values among these load and
        ' resistance factors.
        a.Cases(i).F_RES = 1.55
        a.Cases(i).F_WaterDR = 1
        a.Cases(i).F_WaterRES = 1
        a.Cases(i).F_HYDgDST = 1.55
        a.Cases(i).F_HYDgSTAB = 1
        a.Cases(i).F_DriveEarth = 1
        a.Cases(i).UseGlobalMultiplierInParatie = False
        a.Cases(i).UseWallFS = True
        a.Cases(i).F_Wall = 1.25
        a.Cases(i).AllowFSgeoUSER = False
        a.Cases(i).DivideRatEnd = False
        a.Cases(i).IsService = True

        a.Cases(i).F_Qskin = a.Cases(i).F_Su
        a.Cases(i).F_QskinNails = a.Cases(i).F_Qskin

        a.Cases(i).F_CnailM = 1
        a.Cases(i).F_FrNailM = 1
        a.Cases(i).F_SuNailM = 1

        a.Cases(i).F_PL = 1
        a.Cases(i).F_EksB = 1

        ' Only case 0 sets the gravity wall fields, turning custom factors off. Case 1 leaves them
        ' as ResetCases gave them.
        a.Cases(i).UseCustomGravityWallFactors = False
        a.Cases(i).F_gWall_Sliding = 1
        a.Cases(i).F_gBackFill_Sliding = 1

        a.Cases(i).F_gWall_Bearing = 1
        a.Cases(i).F_gBackFill_Bearing = 1

        a.Cases(i).RcombPiles = 1
        a.Cases(i).RcombHelical = 1
        a.Cases(i).F_Slope = 1
        a.Cases(i).F_Bearing = 1
        a.Cases(i).F_Sliding = 1
        a.Cases(i).UseOnlyInSlope = True
        a.Cases(i).UseInSlope = False
        a.Cases(i).UseFS_STR_Nails = True
        a.Cases(i).FS_STR_NAILS = 1
        a.Cases(i).UseCustomFS_DriveActive = True
        a.Cases(i).FS_DriveActive = 1
        a.Cases(i).UseCustomFS_DriveAtRest = True
        a.Cases(i).FS_DriveAtRest = 1
        a.Cases(i).LinkCaseToSpecificSlopeCase = True
        a.Cases(i).SlopeLinkCase = 1

        a.Cases(i).F_BearingMSE = a.Cases(i).F_Bearing
        a.Cases(i).HasFSslopeRequirements = False
        a.Cases(i).FS_SlopeMinRequired_0General = 1.25
        a.Cases(i).FS_SlopeMinRequired_1Excavate = 1.3
        a.Cases(i).FS_SlopeMinRequired_2Temporary = 1.3
        a.Cases(i).FS_SlopeMinRequired_3Permanent = 1.3
        a.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.3
        a.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.3
        a.Cases(i).DivideRatEnd = True
        a.Cases(i).FS_STR_SoilNailFacing = 1.55
        a.Cases(i).UseFS_STR_SoinNailFacing = True
        a.Cases(i).FS_STR_SoilNailFacingPermanent = 1.55

        Set_MSE_DefaultParameters(a.Cases(i), True)
        ' Reassigning these fields after Set_MSE_DefaultParameters fixes case 0's final slope
        ' minimums at 1.25 general, 1.02 for extreme earthquake and 1.25 for extreme water,
        ' whatever the call wrote. These differ from case 1's 1.3 values.
        a.Cases(i).HasFSslopeRequirements = False
        a.Cases(i).FS_SlopeMinRequired_0General = 1.25
        a.Cases(i).FS_SlopeMinRequired_4ExtremeEQK = 1.02
        a.Cases(i).FS_SlopeMinRequired_5ExtremeWater = 1.25
        a.Cases(i).HasExtendedBS_6349_definitions = False
        a.Cases(i).FS_WV.ValMax = 1.4
        a.Cases(i).FS_WT.ValMax = 1.4
        a.Cases(i).FS_FA_T.ValMax = 1.25
        a.Cases(i).FS_FA_C.ValMax = 1.25
        a.Cases(i).FS_FA_L.ValMax = 1.25
        a.Cases(i).FS_FA_B.ValMax = 1.25
        a.Cases(i).FS_BT_D.ValMax = 1.7
        a.Cases(i).FS_MR.ValMax = 0.9
        a.Cases(i).FS_MR_E.ValMax = 1.7
        a.Cases(i).FS_TH.ValMax = 1.7

    End Sub

End Module
