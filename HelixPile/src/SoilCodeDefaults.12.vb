' Fills a SoilCodeSet with preset design-code factors: one routine writes two Eurocode EC7 cases
' and the other writes three cases under the name "AMERICA". Each routine resets the set's cases,
' sets its name and code-mode fields, sizes and fills the pile-resistance table through a
' PileResistanceFactors helper, then assigns partial factors, flags and minimum slope safety
' factors to each case inside With blocks. Set_MSE_DefaultParameters is called part-way through
' each case, so fields assigned after it keep the values written here. Several factors come from
' BinaryResources.GetDouble lookups rather than literals.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Module SoilCodeDefaults

    Public Const CanadianCaseFactorB As Integer = 26


    ''' <summary>
    ''' Writes case index 1 first and index 0 second; the two cases share their name and most
    ''' factors, and differ mainly in load factors, drive factors and slope-case linking.
    ''' </summary>
    Public Sub Set_Default_CHINA_Combs_Level3(ByRef a As SoilCodeSet)

        ' The helper is created once and reused for both pile-table fills below.
        Dim P As New PileResistanceFactors(1)


        a.Name = "ČÍNA"
        a.HasGeneralCodeMode = 0
        a.GeneralCodeMode = 26
        ' Clears the cases before any are written, so fields this routine never assigns start from
        ' whatever ResetCases leaves rather than from a previously loaded code.
        a.ResetCases(0)

        Dim iEC7 As Integer
        ' The index is bound when each With block opens; reassigning it later does not redirect a
        ' block that is already open.
        iEC7 = 1


        With a.Cases(iEC7)
            .Name = "EN - Eurocode Desktop EC7"
            .Description = "Design Approach 3"

            .F_C = 1.25
            .F_Fr = 1.25
            .F_Su = 1.4
            .F_EQ = 1
            .F_LP = 1.35
            .F_LV = 1.35

            .F_ANCH_P = 1.25
            .F_ANCH_T = 1.25
            .F_Wall = 1.25
            .F_gDSTAB = 1.1
            .F_gSTAB = 1.1
            .F_RES = 1.25
            .F_WaterDR = 1.35
            .F_WaterRES = 1.25
            .F_HYDgDST = 1.25
            .F_HYDgSTAB = 1.25
            .F_DriveEarth = 1.35

            .UseGlobalMultiplierInParatie = 0 ' not recommended
            .UseGlobalMultiplierInLEM = 0

            ' Copies F_DriveEarth as it stands now, 1.35; a later change to F_DriveEarth does not
            ' carry over into FS_EffectActionsLEM.
            .FS_EffectActionsLEM = .F_DriveEarth

            .F_LPfavor = 1
            .F_LVfavor = 1

            ' These go through a.Cases(iEC7) explicitly but target the same case as the enclosing
            ' With.
            a.Cases(iEC7).UseWallFS = 1
            a.Cases(iEC7).AllowFSgeoUSER = 0
            a.Cases(iEC7).IsService = 1

            ' The skin factor follows the undrained strength factor, here 1.4, and the nail skin
            ' factor then copies that value.
            .F_Qskin = .F_Su  ' CHINA - EQ skin?           / normal
            .F_QskinNails = .F_Qskin

        End With


        ' Sizes the pile-resistance table before SetDefaultEC7 writes its defaults into it; the
        ' table belongs to the set rather than to one case, and the same two calls run again for
        ' case 0.
        a.RedimPileResistanceCases(3, 3)
        P.SetDefaultEC7(a.PileResistanceCases)

        With a.Cases(iEC7)

            .RcombPiles = 1
            .RcombHelical = 1
            .F_Slope = 1.25
            .F_Bearing = 1.4

            ' Takes the F_Bearing value just assigned, 1.4.
            .F_BearingMSE = .F_Bearing
            .F_Sliding = 1.4
            .UseOnlyInSlope = 1
            .UseInSlope = 0
            .F_FrNailM = 1.1
            .F_CnailM = 1.1
            .F_SuNailM = 1.17
            .F_PL = 1.25
            .F_EksB = 1.25

            .F_QskinNails = .F_Qskin ' obsolete

            .UseFS_STR_Nails = 1
            .FS_STR_NAILS = 1.55
            .UseCustomFS_DriveActive = 1
            .FS_DriveActive = 1.35
            .UseCustomFS_DriveAtRest = 1
            .FS_DriveAtRest = 1.35

            .LinkCaseToSpecificSlopeCase = 0
            .SlopeLinkCase = 0
            .HasFSslopeRequirements = 1
            ' These minimum slope factors sit beside HasFSslopeRequirements = 1; case 0 stores
            ' similar values with that flag at 0.
            .FS_SlopeMinRequired_0General = 1.4
            .FS_SlopeMinRequired_1Excavate = 1.3
            .FS_SlopeMinRequired_2Temporary = 1.1
            .FS_SlopeMinRequired_3Permanent = 1.5
            .FS_SlopeMinRequired_5ExtremeWater = 1.05
            .FS_SlopeMinRequired_4ExtremeEQK = 1.1

            .DivideRatEnd = 1
            .FS_STR_SoilNailFacing = 1.75
            .UseFS_STR_SoinNailFacing = 0
            .FS_STR_SoilNailFacingPermanent = 2.08
            .DoNotUseNetWaterMethod = 0


            ' Called with True here; LinkCaseToSpecificSlopeCase and SlopeLinkCase are written
            ' again right after it, so they stay 0 whatever the call assigns.
            Set_MSE_DefaultParameters(a.Cases(iEC7), True)

            .LinkCaseToSpecificSlopeCase = 0
            .SlopeLinkCase = 0

            .HasFSrecommendations = 0

            ' HasFSrecommendations is left at 0 while FSrecommend is still filled from
            ' SetCN_minFSrequirements(2).
            .FSrecommend = SetCN_minFSrequirements(2) ' recommends higher FS

        End With

        ' Switches to case 0, which repeats the case 1 layout with a higher variable-load factor
        ' and water-drive factor (both 1.5), a lower drive-earth factor (1.11) and drive factors
        ' of 1.25.
        iEC7 = 0

        With a.Cases(iEC7)
            .Name = "EN - Eurocode Desktop EC7"
            .Description = "Design Approach 3"

            .F_C = 1.25
            .F_Fr = 1.25
            .F_Su = 1.4
            .F_EQ = 1
            .F_LP = 1.5
            .F_LV = 1.35

            .F_ANCH_P = 1.25
            .F_ANCH_T = 1.25
            .F_Wall = 1.25
            .F_gDSTAB = 1.1
            .F_gSTAB = 1.1
            .F_RES = 1.25
            .F_WaterDR = 1.5
            .F_WaterRES = 1.25
            .F_HYDgDST = 1.25
            .F_HYDgSTAB = 1.25
            .F_DriveEarth = 1.11

            .UseGlobalMultiplierInParatie = 0 ' not recommended

            .F_LPfavor = 1
            .F_LVfavor = 1

            a.Cases(iEC7).UseWallFS = 1
            a.Cases(iEC7).AllowFSgeoUSER = 0
            a.Cases(iEC7).IsService = 1

            .F_Qskin = .F_Su  ' CHINA - EQ skin?           / normal
            .F_QskinNails = .F_Qskin

        End With


        a.RedimPileResistanceCases(3, 3)
        P.SetDefaultEC7(a.PileResistanceCases)

        With a.Cases(iEC7)
            .RcombPiles = 1
            .RcombHelical = 1
            .F_Slope = 1.25
            .F_Bearing = 1.4

            .F_BearingMSE = .F_Bearing
            .F_Sliding = 1.4
            .UseOnlyInSlope = 0
            .UseInSlope = 0
            .F_FrNailM = 1.1
            .F_CnailM = 1.1
            .F_SuNailM = 1.17
            .F_PL = 1.25
            .F_EksB = 1.25

            .F_QskinNails = .F_Qskin ' obsolete

            .UseFS_STR_Nails = 1
            .FS_STR_NAILS = 1.55

            .UseCustomFS_DriveActive = 1
            .FS_DriveActive = 1.25
            .UseCustomFS_DriveAtRest = 1
            .FS_DriveAtRest = 1.25

            ' Unlike case 1, this case links to slope case 1 and has its slope requirement flag at
            ' 0; UseOnlyInSlope is also 0 here.
            .LinkCaseToSpecificSlopeCase = 1
            .SlopeLinkCase = 1
            .HasFSslopeRequirements = 0
            .FS_SlopeMinRequired_0General = 1.35
            .FS_SlopeMinRequired_1Excavate = 1.3
            .FS_SlopeMinRequired_2Temporary = 1.1
            .FS_SlopeMinRequired_3Permanent = 1.5
            .FS_SlopeMinRequired_5ExtremeWater = 1.05
            .FS_SlopeMinRequired_4ExtremeEQK = 1.1

            .DivideRatEnd = 1
            .FS_STR_SoilNailFacing = 1.75
            .UseFS_STR_SoinNailFacing = 0
            .FS_STR_SoilNailFacingPermanent = 1.75
            .DoNotUseNetWaterMethod = 0


            Set_MSE_DefaultParameters(a.Cases(iEC7), True)

            ' The tieback shear slope factor is stored as 1.3 while its use flag is 0.
            .UseSlopeFactorForTiebackShear = 0
            .SlopeFactorForTiebackShear = 1.3
            .IgnoreNormalTiebackAtWall = 0

        End With


    End Sub


    ''' <summary>
    ''' Fills case 1, then 0, then 3; unlike the other routine, it sizes and fills the pile table
    ''' only once, before any case, with SetDefaultServiceUSA.
    ''' </summary>
    Public Sub Set_Default_AASHTO_GSBWT2_LRFD(ByRef a As SoilCodeSet)

        Dim P As New PileResistanceFactors(1)

        ' ResetCases receives 3 here rather than 0; the cases written afterwards are indexes 1, 0
        ' and 3.
        a.ResetCases(3)

        a.HasGeneralCodeMode = 0
        a.GeneralCodeMode = 15
        a.Name = "AMERICA"

        a.RedimPileResistanceCases(3, 3)
        P.SetDefaultServiceUSA(a.PileResistanceCases)

        Dim i As Integer

        a.IsActive6 = 0

        i = 1

        With a.Cases(i)
            .Name = "USA ASD"
            .Description = "Working stress design method"

            ' Case 1 keeps unit partial factors throughout, and it is the only case in this
            ' routine with UseGlobalMultiplierInParatie at 1 and IsService at 0.
            .F_C = 1
            .F_Fr = 1
            .F_Su = 1
            .F_EQ = 1
            .F_LP = 1
            .F_LV = 1

            .F_ANCH_P = 1
            .F_ANCH_T = 1
            .F_Wall = 1
            .F_gDSTAB = 1


            .F_gSTAB = 1.0
            .F_RES = 1.0
            .F_WaterDR = 1.0
            .F_WaterRES = 1.0
            .F_HYDgDST = 1.0
            .F_HYDgSTAB = 1.0
            .F_DriveEarth = 1.0


            .UseGlobalMultiplierInParatie = 1

            .F_LPfavor = 1
            .F_LVfavor = 1

            a.Cases(i).UseWallFS = 1
            a.Cases(i).AllowFSgeoUSER = 0
            a.Cases(i).IsService = 0

            .F_Qskin = 1
            ' Taken from a BinaryResources lookup keyed by BearingFactorCode; FS_STR_NAILS below
            ' uses the same key.
            .F_QskinNails = BinaryResources.GetDouble(BearingFactorCode)
            .F_QskinNailsTests = 0.67

            .F_CnailM = 1
            .F_FrNailM = 1
            .F_SuNailM = 1

            .F_PL = 1.0
            .F_EksB = 1.0

            .RcombPiles = 1
            .RcombHelical = 3
            .F_Slope = 1.0
            .F_Bearing = 1.0
            .F_Sliding = 1.00

            .F_BearingMSE = 1.05

            .UseOnlyInSlope = 1
            .UseInSlope = 0

            ' Overwrites the 1.05 set above with F_Bearing, so the stored MSE bearing factor ends
            ' at 1.0.
            .F_BearingMSE = .F_Bearing

            .UseFS_STR_Nails = 0
            .FS_STR_NAILS = BinaryResources.GetDouble(BearingFactorCode)

            .UseCustomFS_DriveActive = 1

            .FS_DriveActive = 1.0
            .UseCustomFS_DriveAtRest = 1

            .FS_DriveAtRest = 1.0


            .LinkCaseToSpecificSlopeCase = 1
            .SlopeLinkCase = 1

            .HasFSslopeRequirements = 0
            .FS_SlopeMinRequired_0General = 1.3
            .FS_SlopeMinRequired_1Excavate = 1.25
            ' Both values are rounded to two places: 1.3 / 1.4 = 0.9286 becomes 0.93, and 1.7 /
            ' 1.4 = 1.2143 becomes 1.21.
            .FS_SlopeMinRequired_2Temporary = Math.Round(1.3 / 1.4, 2)
            .FS_SlopeMinRequired_3Permanent = Math.Round(1.7 / 1.4, 2)
            .FS_SlopeMinRequired_5ExtremeWater = 1.0
            .FS_SlopeMinRequired_4ExtremeEQK = 1.0

            .DivideRatEnd = 1

            .FS_STR_SoilNailFacing = 1.75
            .UseFS_STR_SoinNailFacing = 0
            .FS_STR_SoilNailFacingPermanent = 1.75

            ' Called with False in all three cases of this routine, against True in the other
            ' routine.
            Set_MSE_DefaultParameters(a.Cases(i), False)

            ' The gravity-wall factors are all 1 with the custom flag on; cases 0 and 3 turn the
            ' flag off and read these four fields from lookups.
            .UseCustomGravityWallFactors = 1
            .F_gWall_Bearing = 1
            .F_gWall_Sliding = 1
            .F_gBackFill_Bearing = 1
            .F_gBackFill_Sliding = 1

        End With

        i = 0

        With a.Cases(i)
            .Name = "AK-SHRP2_R09_Generalized_AASHTO_LRFD"
            .Description = ""

            .F_C = 1
            .F_Fr = 1
            .F_Su = 1
            .F_EQ = 1.0
            ' Load, anchor, wall and resistance factors rise above 1 here (1.75 for F_LP and
            ' F_gSTAB, 1.35 for the others), while the strength factors stay at 1.
            .F_LP = 1.75
            .F_LV = 1.0

            .F_ANCH_P = 1.35
            .F_ANCH_T = 1.35
            .F_Wall = 1.35
            .F_gDSTAB = 1.35

            .F_gSTAB = 1.75
            .F_RES = 1.35
            .F_WaterDR = 1.0
            .F_WaterRES = 1.35
            .F_HYDgDST = 1.35
            .F_HYDgSTAB = 1.35
            .F_DriveEarth = 1.0

            .UseGlobalMultiplierInParatie = 0

            .F_LPfavor = 1
            .F_LVfavor = 1


            a.Cases(i).UseWallFS = 1
            a.Cases(i).AllowFSgeoUSER = 0

            'active service:

            a.Cases(i).IsService = 1

            .F_Qskin = 1
            ' Keyed by 4180, the same lookup that case 3 uses for its nail skin factor.
            .F_QskinNails = BinaryResources.GetDouble(4180)
            .F_QskinNailsTests = 0.75

            ' The nail material factors copy the soil strength factors just set, all 1.
            .F_CnailM = .F_C
            .F_FrNailM = .F_Fr
            .F_SuNailM = .F_Su

            .F_PL = 1
            .F_EksB = 1

            .RcombPiles = 1
            .RcombHelical = 3
            .F_Slope = 1
            .F_Bearing = 1.0
            .F_Sliding = 1
            .F_BearingMSE = 1

            .UseOnlyInSlope = 1
            .UseInSlope = 1

            .UseFS_STR_Nails = 1

            .FS_STR_NAILS = 1.33

            .UseCustomFS_DriveActive = 1

            .FS_DriveActive = 1.0
            ' FS_DriveAtRest is still stored as 1.75 while its custom flag is 0.
            .UseCustomFS_DriveAtRest = 0

            .FS_DriveAtRest = 1.75


            .LinkCaseToSpecificSlopeCase = 1
            .SlopeLinkCase = 1


            .HasFSslopeRequirements = 1

            .FS_SlopeMinRequired_0General = 1.25
            .FS_SlopeMinRequired_1Excavate = 1.2
            .FS_SlopeMinRequired_2Temporary = 1.2
            .FS_SlopeMinRequired_3Permanent = 1.2
            .FS_SlopeMinRequired_5ExtremeWater = 1.2
            .FS_SlopeMinRequired_4ExtremeEQK = 1.1

            .DivideRatEnd = 1

            .FS_STR_SoilNailFacing = 1.75
            .UseFS_STR_SoinNailFacing = 0
            .FS_STR_SoilNailFacingPermanent = 1.75

            Set_MSE_DefaultParameters(a.Cases(i), False)

            .UseCustomGravityWallFactors = 0
            ' Uses the same four lookup keys that case 3 uses for its gravity-wall factors.
            .F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .F_gWall_Sliding = BinaryResources.GetDouble(247)
            .F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .F_gBackFill_Sliding = BinaryResources.GetDouble(9)

        End With

        ' Case 3 copies the flag settings of case 0 but takes nearly every factor from
        ' BinaryResources lookups; fields read with the same key, such as 9, get whatever that one
        ' key returns.
        i = 3

        With a.Cases(i)
            ' The name comes from TextDecoder rather than from a literal, and the description
            ' stays empty.
            .Name = TextDecoder.Decode("", 59348)
            .Description = ""

            .F_C = BinaryResources.GetDouble(9)
            .F_Fr = BinaryResources.GetDouble(9)
            .F_Su = BinaryResources.GetDouble(9)
            .F_EQ = BinaryResources.GetDouble(9)
            .F_LP = BinaryResources.GetDouble(ExcavateSlopeCode)
            .F_LV = BinaryResources.GetDouble(9)

            .F_ANCH_P = BinaryResources.GetDouble(845)
            .F_ANCH_T = BinaryResources.GetDouble(9)
            .F_Wall = BinaryResources.GetDouble(9)
            .F_gDSTAB = BinaryResources.GetDouble(9)

            .F_gSTAB = BinaryResources.GetDouble(9)
            .F_RES = BinaryResources.GetDouble(3391)
            .F_WaterDR = BinaryResources.GetDouble(9)
            .F_WaterRES = BinaryResources.GetDouble(9)
            .F_HYDgDST = BinaryResources.GetDouble(9)
            .F_HYDgSTAB = BinaryResources.GetDouble(9)
            .F_DriveEarth = BinaryResources.GetDouble(230)

            .UseGlobalMultiplierInParatie = 0

            .F_LPfavor = BinaryResources.GetDouble(247)
            .F_LVfavor = BinaryResources.GetDouble(8)

            a.Cases(i).UseWallFS = 1
            a.Cases(i).AllowFSgeoUSER = 0
            a.Cases(i).IsService = 1

            .F_Qskin = BinaryResources.GetDouble(9)
            .F_QskinNails = BinaryResources.GetDouble(4180)
            .F_QskinNailsTests = BinaryResources.GetDouble(4181)

            .F_CnailM = BinaryResources.GetDouble(9)
            .F_FrNailM = BinaryResources.GetDouble(9)
            .F_SuNailM = BinaryResources.GetDouble(9)

            .F_PL = BinaryResources.GetDouble(9)
            .F_EksB = BinaryResources.GetDouble(9)

            .RcombPiles = 1
            .RcombHelical = 3
            .F_Slope = BinaryResources.GetDouble(9)
            .F_Bearing = BinaryResources.GetDouble(4182)
            .F_Sliding = BinaryResources.GetDouble(9)
            .F_BearingMSE = BinaryResources.GetDouble(4183)

            .UseOnlyInSlope = 1
            .UseInSlope = 1

            .UseFS_STR_Nails = 1

            .FS_STR_NAILS = BinaryResources.GetDouble(9)

            .UseCustomFS_DriveActive = 1

            .FS_DriveActive = BinaryResources.GetDouble(230)
            .UseCustomFS_DriveAtRest = 0

            .FS_DriveAtRest = BinaryResources.GetDouble(897)

            .LinkCaseToSpecificSlopeCase = 1
            .SlopeLinkCase = 1

            .HasFSslopeRequirements = 1

            ' The general minimum uses key 9, while the other five minimum slope factors share key
            ' 3.
            .FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .DivideRatEnd = 1

            .FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .UseFS_STR_SoinNailFacing = 0
            .FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            Set_MSE_DefaultParameters(a.Cases(i), False)

            .UseCustomGravityWallFactors = 0
            .F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
            .F_gWall_Sliding = BinaryResources.GetDouble(247)
            .F_gBackFill_Bearing = BinaryResources.GetDouble(897)
            .F_gBackFill_Sliding = BinaryResources.GetDouble(9)

        End With


    End Sub

End Module
