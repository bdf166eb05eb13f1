' Builds the default CSA S6-19 set of safety-factor cases for piles and helical anchors by filling
' a SoilCodeSet in place. Set_Canadian_CSA_S6_19 first resets the case storage, names the set from
' the pile/helical combination index and installs pile-resistance and reinforcement factor tables.
' It then fills case slots 0 to 10 one at a time. Slots 2 to 10 receive a shared block of ULS
' factors and then a call to SetCanadianCSA_S6_19_CaseFactors with a DefaultFSbooleanParamsCode
' value. After every slot exists, two loops overwrite the combination indices and accidental
' settings and apply geotechnical resistances, so these loops must stay after the slot blocks.
' Option Compare Text makes every string comparison in the file case-insensitive.
Option Compare Text

Partial Module SoilCodeDefaults

    ' Case index of SetCanadianCSA_S6_19_CaseFactors (cases 0 to 9), in the order the CSA S6-19
    ' cases are listed ("ULS 1" to "ULS 3", then "ULS-special A" to "E"; B takes 5).
    Private Enum DefaultFSbooleanParamsCode
        ''' <summary>
        ''' These values are passed as the second argument of SetCanadianCSA_S6_19_CaseFactors. A
        ''' value is not a slot position in Cases: ULS (0) is passed both for "ULS 1" in slot 3 and
        ''' for "ULS-special B" in slot 7, and value 1 goes to slot 2.
        ''' </summary>
        ULS = 0
        ULS_RESISTANCES_ULS_OTHERS_SLS_TRANSIENT_LOADS = 1
        ULS_RESISTANCES_SLS_OTHERS_ULS_TRANSIENT_LOADS = 2
        ULS_OTHERS_SLS_TRANSIENT_LOADS_ULS_RESISTANCES = 3
        ULS_SPECIAL_CASE_A = 4
        ULS_SPECIAL_CASE_C = 6
        ULS_SPECIAL_CASE_D = 7
        ULS_SPECIAL_CASE_E = 8
    End Enum


#Region "Codes"

    ''' <summary>
    ''' Fills FScaseS in place; neither parameter is reassigned, so ByRef has no visible effect on
    ''' the caller's variables. IRcombPileHelical is used three ways: it picks the name suffix, it
    ''' is copied into RcombPiles and RcombHelical of slots 1 to 10 after they are built, and it is
    ''' passed to the geotechnical-resistance call. A non-empty Name replaces the whole generated
    ''' name.
    ''' </summary>
    Public Sub Set_Canadian_CSA_S6_19(ByRef FScaseS As SoilCodeSet, ByRef IRcombPileHelical As Integer, Optional ByVal Name As String = "")
        ' Slot index into .Cases. Its value carries from one block to the next, because slots 5 to
        ' 10 are reached by idx += 1 from 4. Both closing loops use its final value, 10, as their
        ' upper bound.
        Dim idx As Integer
        Dim i As Integer

        With FScaseS

            ' This must run before any case is touched, because the assignments below index Cases
            ' up to slot 14 and start from whatever state this reset leaves.
            .ResetCases(108)
            .HasGeneralCodeMode = False
            .GeneralCodeMode = DefaultFsCode.CanadianCSA_S6_19_NBCC_2015


            ' This is the base text, and the Select below appends a suffix to it. For example,
            ' IRcombPileHelical = 1 gives "CSA S6-19( Pile ULS". Any value other than 0, 1 or 2
            ' matches no Case and leaves the base text unchanged.
            .Name = "CSA S6-19("
            ' A new list replaces any Factors the set held before, so calling this again does not
            ' pile up entries. It always holds exactly the three entries added here.
            .Factors = New List(Of AdditionalLoad)
            .Factors.Add(New AdditionalLoad With {.Name = "Case 1", .Value = 1.0})
            .Factors.Add(New AdditionalLoad With {.Name = "Case 2", .Value = 1.0})
            .Factors.Add(New AdditionalLoad With {.Name = "Case 3", .Value = 502})

            Select Case IRcombPileHelical
                Case 0
                    .Name += " Pile SLS"
                Case 1
                    .Name += " Pile ULS"
                Case 2
                    .Name += " Pile Special"
            End Select

            ' IsActive6 stays True while the resistance tables and all case slots are filled. It
            ' is set to False only after slot 10 is finished.
            .IsActive6 = True


            ' This check runs after the suffix is appended, so a caller-supplied Name discards
            ' both the base text and the suffix.
            If Not Name = "" Then .Name = Name

            ' Sizes PileResistanceCases before it is handed to SetDefaultServiceCSA_S16_19 on the
            ' next lines.
            .RedimPileResistanceCases(3, 3)

            ' case1 is not stored on the set. It is used only to call SetDefaultServiceCSA_S16_19
            ' with the set's PileResistanceCases and 1.
            Dim case1 = New PileResistanceFactors(1)
            case1.SetDefaultServiceCSA_S16_19(.PileResistanceCases, 1)

            ' Only Reinforcements is passed, so this step does not depend on IRcombPileHelical or
            ' on any case slot.
            Call SetUpCanadian_NBCC_PileResistanceFactors_2005(.Reinforcements)

            .IsActive6 = True

            ' Slot 1 ("SPT") is filled before slot 0. Both slots carry near-unit factors with
            ' IsService False, and neither is passed to SetCanadianCSA_S6_19_CaseFactors.
            idx = 1

            .Cases(idx).Name = "SPT"
            .Cases(idx).Description = "CSA S6-19 1A (DL + WL +/- LL)"

            ' SetAASHTOcaseFactors runs first. Every field assigned after it on this slot
            ' therefore ends up with the value written here, not the one from that call.
            Call SetAASHTOcaseFactors(.Cases(idx), AashtoCaseCode, True)

            ' Nearly every factor on this slot is 1.0. The exceptions are F_QskinNails and
            ' FS_STR_NAILS (1.45) and the slope and facing minimums further down.
            .Cases(idx).F_EQ = 1.0
            .Cases(idx).F_C = 1.0
            .Cases(idx).F_Fr = 1.0
            .Cases(idx).F_Su = 1.0
            .Cases(idx).F_EQ = 1.0
            .Cases(idx).F_LP = 1.0
            .Cases(idx).F_LV = 1.0
            .Cases(idx).F_ANCH_P = 1.0
            .Cases(idx).F_ANCH_T = 1.0
            .Cases(idx).F_Wall = 1.0
            .Cases(idx).F_gDSTAB = 1.0
            .Cases(idx).F_gSTAB = 1.0
            .Cases(idx).F_RES = 1.0
            .Cases(idx).F_WaterDR = 1.0
            .Cases(idx).F_WaterRES = 1.0
            .Cases(idx).F_HYDgDST = 1.0
            .Cases(idx).F_HYDgSTAB = 1.0
            .Cases(idx).F_DriveEarth = 1.0
            .Cases(idx).UseGlobalMultiplierInParatie = True
            .Cases(idx).F_LPfavor = 1.0
            .Cases(idx).F_LVfavor = 1.0
            .Cases(idx).UseWallFS = True
            .Cases(idx).AllowFSgeoUSER = False
            .Cases(idx).IsService = False
            .Cases(idx).F_Qskin = 1.0
            .Cases(idx).F_QskinNails = 1.45
            .Cases(idx).F_QskinNailsTests = 1.0
            .Cases(idx).F_CnailM = 1.0

            .Cases(idx).F_FrNailM = 1.0
            .Cases(idx).F_SuNailM = 1.0
            .Cases(idx).F_PL = 1.0
            .Cases(idx).F_EksB = 1.0
            ' For slots 1 to 10, the loop after slot 10 overwrites these two values with
            ' IRcombPileHelical.
            .Cases(idx).RcombPiles = 1
            .Cases(idx).RcombHelical = 3
            .Cases(idx).F_Slope = 1.0
            .Cases(idx).F_Bearing = 1.0
            .Cases(idx).F_Sliding = 1.0
            ' F_BearingMSE is taken from F_Bearing, so this line must stay after the F_Bearing
            ' assignment to pick up its value (1.0 here).
            .Cases(idx).F_BearingMSE = .Cases(idx).F_Bearing

            .Cases(idx).UseOnlyInSlope = True
            .Cases(idx).UseInSlope = False

            .Cases(idx).UseFS_STR_Nails = False 'sitas turetu buti False default/nes tai neleistinas kodo ieskojimas'
            ' FS_STR_NAILS is stored as 1.45 while UseFS_STR_Nails is False. The ULS slots set the
            ' flag True with a value of 1.0.
            .Cases(idx).FS_STR_NAILS = 1.45
            .Cases(idx).UseCustomFS_DriveActive = True
            .Cases(idx).FS_DriveActive = 1.0
            .Cases(idx).UseCustomFS_DriveAtRest = True
            .Cases(idx).FS_DriveAtRest = 1.0

            ' Every slot filled in this method links to slope case 1.
            .Cases(idx).LinkCaseToSpecificSlopeCase = True
            .Cases(idx).SlopeLinkCase = 1
            ' With HasFSslopeRequirements False, the minimums below are still stored. The ULS
            ' slots set the flag True and use 3 for every category except General.
            .Cases(idx).HasFSslopeRequirements = False
            .Cases(idx).FS_SlopeMinRequired_0General = 1.0
            .Cases(idx).FS_SlopeMinRequired_1Excavate = 1.25
            ' Math.Round(3 / 1.3, 2) gives 2.31, because 3 / 1.3 = 2.3077. The permanent value on
            ' the next line gives 2.73, because 3 / 1.1 = 2.7273.
            .Cases(idx).FS_SlopeMinRequired_2Temporary = Math.Round(3 / 1.3, 2)
            .Cases(idx).FS_SlopeMinRequired_3Permanent = Math.Round(3 / 1.1, 2)
            .Cases(idx).FS_SlopeMinRequired_5ExtremeWater = 1.0
            .Cases(idx).FS_SlopeMinRequired_4ExtremeEQK = 1.0

            ' DivideRatEnd is True on all eleven slots filled here.
            .Cases(idx).DivideRatEnd = True

            ' FS_STR_SoilNailFacing 1.25, with UseFS_STR_SoinNailFacing False and a permanent
            ' value of 1.0, is the same on every slot.
            .Cases(idx).FS_STR_SoilNailFacing = 1.25
            .Cases(idx).UseFS_STR_SoinNailFacing = False
            .Cases(idx).FS_STR_SoilNailFacingPermanent = 1.0

            ' This runs after F_BearingMSE is assigned, so if it writes that field, its value
            ' wins. The gravity-wall factors that follow are assigned after it and keep their
            ' values.
            Call Set_MSE_DefaultParameters(.Cases(idx), False)

            ' Slots 0 and 1 turn custom gravity-wall factors on with unit values. The ULS slots
            ' leave the flag False and store 1.4 and 1.25 for bearing.
            .Cases(idx).UseCustomGravityWallFactors = True
            .Cases(idx).F_gWall_Bearing = 1.0
            .Cases(idx).F_gWall_Sliding = 1.0
            .Cases(idx).F_gBackFill_Bearing = 1.0
            .Cases(idx).F_gBackFill_Sliding = 1.0

            ' idx goes back to 0 here. Slot 0 ("Parametriniai") repeats every setting of slot 1
            ' and differs only in its Name.
            idx = 0

            .Cases(idx).Name = "Parametriniai"
            .Cases(idx).Description = "CSA S6-19 1A (DL + WL +/- LL)"

            ' As in slot 1, the AASHTO defaults come first and the explicit assignments below take
            ' precedence over them.
            Call SetAASHTOcaseFactors(.Cases(idx), AashtoCaseCode, True)

            .Cases(idx).F_EQ = 1.0
            .Cases(idx).F_C = 1.0
            .Cases(idx).F_Fr = 1.0
            .Cases(idx).F_Su = 1.0
            .Cases(idx).F_EQ = 1.0
            .Cases(idx).F_LP = 1.0
            .Cases(idx).F_LV = 1.0
            .Cases(idx).F_ANCH_P = 1.0
            .Cases(idx).F_ANCH_T = 1.0
            .Cases(idx).F_Wall = 1.0
            .Cases(idx).F_gDSTAB = 1.0
            .Cases(idx).F_gSTAB = 1.0
            .Cases(idx).F_RES = 1.0
            .Cases(idx).F_WaterDR = 1.0
            .Cases(idx).F_WaterRES = 1.0
            .Cases(idx).F_HYDgDST = 1.0
            .Cases(idx).F_HYDgSTAB = 1.0
            .Cases(idx).F_DriveEarth = 1.0
            .Cases(idx).UseGlobalMultiplierInParatie = True
            .Cases(idx).F_LPfavor = 1.0
            .Cases(idx).F_LVfavor = 1.0
            .Cases(idx).UseWallFS = True
            .Cases(idx).AllowFSgeoUSER = False
            .Cases(idx).IsService = False
            .Cases(idx).F_Qskin = 1.0
            .Cases(idx).F_QskinNails = 1.45
            .Cases(idx).F_QskinNailsTests = 1.0
            .Cases(idx).F_CnailM = 1.0

            .Cases(idx).F_FrNailM = 1.0
            .Cases(idx).F_SuNailM = 1.0
            .Cases(idx).F_PL = 1.0
            .Cases(idx).F_EksB = 1.0
            ' Slot 0 lies outside the loop that starts at 1, so its RcombPiles = 1 and
            ' RcombHelical = 3 survive whatever IRcombPileHelical is.
            .Cases(idx).RcombPiles = 1
            .Cases(idx).RcombHelical = 3
            .Cases(idx).F_Slope = 1.0
            .Cases(idx).F_Bearing = 1.0
            .Cases(idx).F_Sliding = 1.0
            .Cases(idx).F_BearingMSE = .Cases(idx).F_Bearing

            .Cases(idx).UseOnlyInSlope = True
            .Cases(idx).UseInSlope = False

            .Cases(idx).UseFS_STR_Nails = False 'sitas turetu buti False default/nes tai neleistinas kodo ieskojimas'
            .Cases(idx).FS_STR_NAILS = 1.45
            .Cases(idx).UseCustomFS_DriveActive = True
            .Cases(idx).FS_DriveActive = 1.0
            .Cases(idx).UseCustomFS_DriveAtRest = True
            .Cases(idx).FS_DriveAtRest = 1.0

            .Cases(idx).LinkCaseToSpecificSlopeCase = True
            .Cases(idx).SlopeLinkCase = 1
            .Cases(idx).HasFSslopeRequirements = False
            .Cases(idx).FS_SlopeMinRequired_0General = 1.0
            .Cases(idx).FS_SlopeMinRequired_1Excavate = 1.25
            .Cases(idx).FS_SlopeMinRequired_2Temporary = Math.Round(3 / 1.3, 2)
            .Cases(idx).FS_SlopeMinRequired_3Permanent = Math.Round(3 / 1.1, 2)
            .Cases(idx).FS_SlopeMinRequired_5ExtremeWater = 1.0
            .Cases(idx).FS_SlopeMinRequired_4ExtremeEQK = 1.0

            .Cases(idx).DivideRatEnd = True

            .Cases(idx).FS_STR_SoilNailFacing = 1.25
            .Cases(idx).UseFS_STR_SoinNailFacing = False
            .Cases(idx).FS_STR_SoilNailFacingPermanent = 1.0

            ' The same ordering applies as in slot 1: the MSE defaults come after F_BearingMSE,
            ' and the gravity-wall fields come last.
            Call Set_MSE_DefaultParameters(.Cases(idx), False)

            .Cases(idx).UseCustomGravityWallFactors = True
            .Cases(idx).F_gWall_Bearing = 1.0
            .Cases(idx).F_gWall_Sliding = 1.0
            .Cases(idx).F_gBackFill_Bearing = 1.0
            .Cases(idx).F_gBackFill_Sliding = 1.0


            ' The ULS slots are not in name order. Slot 3 holds "ULS 1", slot 2 "ULS 2", slot 4
            ' "ULS 4" and slot 5 "ULS 3", then slots 6 to 10 hold special cases A to E. These
            ' slots do not call SetAASHTOcaseFactors, so fields not assigned here, such as F_EQ
            ' and F_LP, keep whatever ResetCases left unless SetCanadianCSA_S6_19_CaseFactors
            ' writes them.
            idx = 3
            .Cases(idx).Name = "ULS 1"
            .Cases(idx).Description = "CSA S6-19 1B (DL + WL +/- LL)"

            .Cases(idx).F_C = 1.0
            .Cases(idx).F_Fr = 1.0
            .Cases(idx).F_Su = 1.0
            .Cases(idx).F_ANCH_P = 1.0
            .Cases(idx).F_ANCH_T = 1.0
            .Cases(idx).F_Wall = 1.0
            .Cases(idx).F_gDSTAB = 1.0
            .Cases(idx).F_gSTAB = 1.0
            ' Slots 2 to 10 share this block: F_RES 0.8, F_DriveEarth 1.25, F_LV 1.5, F_Bearing
            ' 1.4, F_QskinNails 2.0 and F_QskinNailsTests 2.25. Apart from name and enum value,
            ' the only difference among them is RcombHelical in slot 9.
            .Cases(idx).F_RES = 0.8
            .Cases(idx).F_WaterDR = 1.0
            .Cases(idx).F_WaterRES = 1.0
            .Cases(idx).F_HYDgDST = 1.0
            .Cases(idx).F_HYDgSTAB = 1.0
            .Cases(idx).F_DriveEarth = 1.25
            .Cases(idx).UseGlobalMultiplierInParatie = True
            .Cases(idx).F_LV = 1.5
            .Cases(idx).F_LPfavor = 1.0
            .Cases(idx).F_LVfavor = 1.0
            .Cases(idx).UseWallFS = True
            .Cases(idx).AllowFSgeoUSER = False
            ' IsService is True on every ULS slot and False on slots 0 and 1.
            .Cases(idx).IsService = True
            .Cases(idx).F_Qskin = 1.0
            .Cases(idx).F_QskinNails = 2.0
            .Cases(idx).F_QskinNailsTests = 2.25
            .Cases(idx).F_CnailM = 1.0

            .Cases(idx).F_FrNailM = 1.0
            .Cases(idx).F_SuNailM = 1.0
            .Cases(idx).F_PL = 1.0
            .Cases(idx).F_EksB = 1.0
            .Cases(idx).RcombPiles = 1
            .Cases(idx).RcombHelical = 3
            .Cases(idx).F_Slope = 1.0
            .Cases(idx).F_Bearing = 1.4
            .Cases(idx).F_Sliding = 1.0
            ' With F_Bearing at 1.4, F_BearingMSE also becomes 1.4.
            .Cases(idx).F_BearingMSE = .Cases(idx).F_Bearing

            .Cases(idx).UseOnlyInSlope = True
            .Cases(idx).UseInSlope = True

            .Cases(idx).UseFS_STR_Nails = True
            .Cases(idx).FS_STR_NAILS = 1.0
            ' With both custom flags False, FS_DriveActive 1.0 and FS_DriveAtRest 1.25 are stored
            ' but not marked as custom. Slots 0 and 1 set both flags True with 1.0.
            .Cases(idx).UseCustomFS_DriveActive = False
            .Cases(idx).FS_DriveActive = 1.0
            .Cases(idx).UseCustomFS_DriveAtRest = False
            .Cases(idx).FS_DriveAtRest = 1.25

            .Cases(idx).LinkCaseToSpecificSlopeCase = True
            .Cases(idx).SlopeLinkCase = 1

            ' Enables the slope minimums below. General stays at 1.0, while excavation, temporary,
            ' permanent and both extreme categories require 3.
            .Cases(idx).HasFSslopeRequirements = True

            .Cases(idx).FS_SlopeMinRequired_0General = 1.0
            .Cases(idx).FS_SlopeMinRequired_1Excavate = 3
            .Cases(idx).FS_SlopeMinRequired_2Temporary = 3
            .Cases(idx).FS_SlopeMinRequired_3Permanent = 3
            .Cases(idx).FS_SlopeMinRequired_5ExtremeWater = 3
            .Cases(idx).FS_SlopeMinRequired_4ExtremeEQK = 3

            .Cases(idx).DivideRatEnd = True

            .Cases(idx).FS_STR_SoilNailFacing = 1.25
            .Cases(idx).UseFS_STR_SoinNailFacing = False
            .Cases(idx).FS_STR_SoilNailFacingPermanent = 1.0

            Call Set_MSE_DefaultParameters(.Cases(idx), False)

            ' The gravity-wall values are stored even though UseCustomGravityWallFactors is False
            ' on this slot.
            .Cases(idx).UseCustomGravityWallFactors = False
            .Cases(idx).F_gWall_Bearing = 1.4
            .Cases(idx).F_gWall_Sliding = 1.0
            .Cases(idx).F_gBackFill_Bearing = 1.25
            .Cases(idx).F_gBackFill_Sliding = 1.0

            ' This call comes last in the block, so any field it writes replaces the value
            ' assigned above for this slot.
            Call SetCanadianCSA_S6_19_CaseFactors(.Cases(idx), DefaultFSbooleanParamsCode.ULS)

            ' idx jumps back to 2 for "ULS 2" after slot 3 is done. A slot's number and the enum
            ' value passed at its end are chosen separately.
            idx = 2
            .Cases(idx).Name = "ULS 2"
            .Cases(idx).Description = "CSA S6-19 1B (DL + WL +/- LL)"

            .Cases(idx).F_C = 1.0
            .Cases(idx).F_Fr = 1.0
            .Cases(idx).F_Su = 1.0
            .Cases(idx).F_ANCH_P = 1.0
            .Cases(idx).F_ANCH_T = 1.0
            .Cases(idx).F_Wall = 1.0
            .Cases(idx).F_gDSTAB = 1.0
            .Cases(idx).F_gSTAB = 1.0
            .Cases(idx).F_RES = 0.8
            .Cases(idx).F_WaterDR = 1.0
            .Cases(idx).F_WaterRES = 1.0
            .Cases(idx).F_HYDgDST = 1.0
            .Cases(idx).F_HYDgSTAB = 1.0
            .Cases(idx).F_DriveEarth = 1.25
            .Cases(idx).UseGlobalMultiplierInParatie = True
            .Cases(idx).F_LV = 1.5
            .Cases(idx).F_LPfavor = 1.0
            .Cases(idx).F_LVfavor = 1.0
            .Cases(idx).UseWallFS = True
            .Cases(idx).AllowFSgeoUSER = False
            .Cases(idx).IsService = True
            .Cases(idx).F_Qskin = 1.0
            .Cases(idx).F_QskinNails = 2.0
            .Cases(idx).F_QskinNailsTests = 2.25
            .Cases(idx).F_CnailM = 1.0

            .Cases(idx).F_FrNailM = 1.0
            .Cases(idx).F_SuNailM = 1.0
            .Cases(idx).F_PL = 1.0
            .Cases(idx).F_EksB = 1.0
            .Cases(idx).RcombPiles = 1
            .Cases(idx).RcombHelical = 3
            .Cases(idx).F_Slope = 1.0
            .Cases(idx).F_Bearing = 1.4
            .Cases(idx).F_Sliding = 1.0
            .Cases(idx).F_BearingMSE = .Cases(idx).F_Bearing

            .Cases(idx).UseOnlyInSlope = True
            .Cases(idx).UseInSlope = True

            .Cases(idx).UseFS_STR_Nails = True
            .Cases(idx).FS_STR_NAILS = 1.0
            .Cases(idx).UseCustomFS_DriveActive = False
            .Cases(idx).FS_DriveActive = 1.0
            .Cases(idx).UseCustomFS_DriveAtRest = False
            .Cases(idx).FS_DriveAtRest = 1.25

            .Cases(idx).LinkCaseToSpecificSlopeCase = True
            .Cases(idx).SlopeLinkCase = 1

            .Cases(idx).HasFSslopeRequirements = True

            .Cases(idx).FS_SlopeMinRequired_0General = 1.0
            .Cases(idx).FS_SlopeMinRequired_1Excavate = 3
            .Cases(idx).FS_SlopeMinRequired_2Temporary = 3
            .Cases(idx).FS_SlopeMinRequired_3Permanent = 3
            .Cases(idx).FS_SlopeMinRequired_5ExtremeWater = 3
            .Cases(idx).FS_SlopeMinRequired_4ExtremeEQK = 3

            .Cases(idx).DivideRatEnd = True

            .Cases(idx).FS_STR_SoilNailFacing = 1.25
            .Cases(idx).UseFS_STR_SoinNailFacing = False
            .Cases(idx).FS_STR_SoilNailFacingPermanent = 1.0

            Call Set_MSE_DefaultParameters(.Cases(idx), False)

            .Cases(idx).UseCustomGravityWallFactors = False
            .Cases(idx).F_gWall_Bearing = 1.4
            .Cases(idx).F_gWall_Sliding = 1.0
            .Cases(idx).F_gBackFill_Bearing = 1.25
            .Cases(idx).F_gBackFill_Sliding = 1.0

            ' Slot 2 passes enum value 1.
            Call SetCanadianCSA_S6_19_CaseFactors(.Cases(idx), DefaultFSbooleanParamsCode.ULS_RESISTANCES_ULS_OTHERS_SLS_TRANSIENT_LOADS)


            ' Slot 4 is the base from which each later idx += 1 reaches slots 5 to 10. Inserting
            ' or removing a block from here on shifts every later slot and changes the loop bounds
            ' at the end.
            idx = 4
            .Cases(idx).Name = "ULS 4"
            .Cases(idx).Description = "CSA S6-19 1B (DL + WL +/- LL)"

            .Cases(idx).F_C = 1.0
            .Cases(idx).F_Fr = 1.0
            .Cases(idx).F_Su = 1.0
            .Cases(idx).F_ANCH_P = 1.0
            .Cases(idx).F_ANCH_T = 1.0
            .Cases(idx).F_Wall = 1.0
            .Cases(idx).F_gDSTAB = 1.0
            .Cases(idx).F_gSTAB = 1.0
            .Cases(idx).F_RES = 0.8
            .Cases(idx).F_WaterDR = 1.0
            .Cases(idx).F_WaterRES = 1.0
            .Cases(idx).F_HYDgDST = 1.0
            .Cases(idx).F_HYDgSTAB = 1.0
            .Cases(idx).F_DriveEarth = 1.25
            .Cases(idx).UseGlobalMultiplierInParatie = True
            .Cases(idx).F_LV = 1.5
            .Cases(idx).F_LPfavor = 1.0
            .Cases(idx).F_LVfavor = 1.0
            .Cases(idx).UseWallFS = True
            .Cases(idx).AllowFSgeoUSER = False
            .Cases(idx).IsService = True
            .Cases(idx).F_Qskin = 1.0
            .Cases(idx).F_QskinNails = 2.0
            .Cases(idx).F_QskinNailsTests = 2.25
            .Cases(idx).F_CnailM = 1.0

            .Cases(idx).F_FrNailM = 1.0
            .Cases(idx).F_SuNailM = 1.0
            .Cases(idx).F_PL = 1.0
            .Cases(idx).F_EksB = 1.0
            .Cases(idx).RcombPiles = 1
            .Cases(idx).RcombHelical = 3
            .Cases(idx).F_Slope = 1.0
            .Cases(idx).F_Bearing = 1.4
            .Cases(idx).F_Sliding = 1.0
            .Cases(idx).F_BearingMSE = .Cases(idx).F_Bearing

            .Cases(idx).UseOnlyInSlope = True
            .Cases(idx).UseInSlope = True

            .Cases(idx).UseFS_STR_Nails = True
            .Cases(idx).FS_STR_NAILS = 1.0
            .Cases(idx).UseCustomFS_DriveActive = False
            .Cases(idx).FS_DriveActive = 1.0
            .Cases(idx).UseCustomFS_DriveAtRest = False
            .Cases(idx).FS_DriveAtRest = 1.25

            .Cases(idx).LinkCaseToSpecificSlopeCase = True
            .Cases(idx).SlopeLinkCase = 1

            .Cases(idx).HasFSslopeRequirements = True

            .Cases(idx).FS_SlopeMinRequired_0General = 1.0
            .Cases(idx).FS_SlopeMinRequired_1Excavate = 3
            .Cases(idx).FS_SlopeMinRequired_2Temporary = 3
            .Cases(idx).FS_SlopeMinRequired_3Permanent = 3
            .Cases(idx).FS_SlopeMinRequired_5ExtremeWater = 3
            .Cases(idx).FS_SlopeMinRequired_4ExtremeEQK = 3

            .Cases(idx).DivideRatEnd = True

            .Cases(idx).FS_STR_SoilNailFacing = 1.25
            .Cases(idx).UseFS_STR_SoinNailFacing = False
            .Cases(idx).FS_STR_SoilNailFacingPermanent = 1.0

            Call Set_MSE_DefaultParameters(.Cases(idx), False)

            .Cases(idx).UseCustomGravityWallFactors = False
            .Cases(idx).F_gWall_Bearing = 1.4
            .Cases(idx).F_gWall_Sliding = 1.0
            .Cases(idx).F_gBackFill_Bearing = 1.25
            .Cases(idx).F_gBackFill_Sliding = 1.0


            ' Slot 4 passes enum value 2.
            Call SetCanadianCSA_S6_19_CaseFactors(.Cases(idx), DefaultFSbooleanParamsCode.ULS_RESISTANCES_SLS_OTHERS_ULS_TRANSIENT_LOADS)


            ' idx becomes 5, the slot for "ULS 3".
            idx += 1
            .Cases(idx).Name = "ULS 3"
            .Cases(idx).Description = "CSA S6-19 1B (DL + WL +/- LL)"

            .Cases(idx).F_C = 1.0
            .Cases(idx).F_Fr = 1.0
            .Cases(idx).F_Su = 1.0
            .Cases(idx).F_ANCH_P = 1.0
            .Cases(idx).F_ANCH_T = 1.0
            .Cases(idx).F_Wall = 1.0
            .Cases(idx).F_gDSTAB = 1.0
            .Cases(idx).F_gSTAB = 1.0
            .Cases(idx).F_RES = 0.8
            .Cases(idx).F_WaterDR = 1.0
            .Cases(idx).F_WaterRES = 1.0
            .Cases(idx).F_HYDgDST = 1.0
            .Cases(idx).F_HYDgSTAB = 1.0
            .Cases(idx).F_DriveEarth = 1.25
            .Cases(idx).UseGlobalMultiplierInParatie = True
            .Cases(idx).F_LV = 1.5
            .Cases(idx).F_LPfavor = 1.0
            .Cases(idx).F_LVfavor = 1.0
            .Cases(idx).UseWallFS = True
            .Cases(idx).AllowFSgeoUSER = False
            .Cases(idx).IsService = True
            .Cases(idx).F_Qskin = 1.0
            .Cases(idx).F_QskinNails = 2.0
            .Cases(idx).F_QskinNailsTests = 2.25
            .Cases(idx).F_CnailM = 1.0

            .Cases(idx).F_FrNailM = 1.0
            .Cases(idx).F_SuNailM = 1.0
            .Cases(idx).F_PL = 1.0
            .Cases(idx).F_EksB = 1.0
            .Cases(idx).RcombPiles = 1
            .Cases(idx).RcombHelical = 3
            .Cases(idx).F_Slope = 1.0
            .Cases(idx).F_Bearing = 1.4
            .Cases(idx).F_Sliding = 1.0
            .Cases(idx).F_BearingMSE = .Cases(idx).F_Bearing

            .Cases(idx).UseOnlyInSlope = True
            .Cases(idx).UseInSlope = True

            .Cases(idx).UseFS_STR_Nails = True
            .Cases(idx).FS_STR_NAILS = 1.0
            .Cases(idx).UseCustomFS_DriveActive = False
            .Cases(idx).FS_DriveActive = 1.0
            .Cases(idx).UseCustomFS_DriveAtRest = False
            .Cases(idx).FS_DriveAtRest = 1.25

            .Cases(idx).LinkCaseToSpecificSlopeCase = True
            .Cases(idx).SlopeLinkCase = 1

            .Cases(idx).HasFSslopeRequirements = True

            .Cases(idx).FS_SlopeMinRequired_0General = 1.0
            .Cases(idx).FS_SlopeMinRequired_1Excavate = 3
            .Cases(idx).FS_SlopeMinRequired_2Temporary = 3
            .Cases(idx).FS_SlopeMinRequired_3Permanent = 3
            .Cases(idx).FS_SlopeMinRequired_5ExtremeWater = 3
            .Cases(idx).FS_SlopeMinRequired_4ExtremeEQK = 3

            .Cases(idx).DivideRatEnd = True

            .Cases(idx).FS_STR_SoilNailFacing = 1.25
            .Cases(idx).UseFS_STR_SoinNailFacing = False
            .Cases(idx).FS_STR_SoilNailFacingPermanent = 1.0

            Call Set_MSE_DefaultParameters(.Cases(idx), False)

            .Cases(idx).UseCustomGravityWallFactors = False
            .Cases(idx).F_gWall_Bearing = 1.4
            .Cases(idx).F_gWall_Sliding = 1.0
            .Cases(idx).F_gBackFill_Bearing = 1.25
            .Cases(idx).F_gBackFill_Sliding = 1.0
            ' Slot 5 passes enum value 3.
            Call SetCanadianCSA_S6_19_CaseFactors(.Cases(idx), DefaultFSbooleanParamsCode.ULS_OTHERS_SLS_TRANSIENT_LOADS_ULS_RESISTANCES)

            ' idx becomes 6. The five special cases fill slots 6 to 10, in order A to E.
            idx += 1

            .Cases(idx).Name = "ULS-special A"
            .Cases(idx).Description = "CSA S6-19 1B (DL + WL +/- LL)"

            .Cases(idx).F_C = 1.0
            .Cases(idx).F_Fr = 1.0
            .Cases(idx).F_Su = 1.0
            .Cases(idx).F_ANCH_P = 1.0
            .Cases(idx).F_ANCH_T = 1.0
            .Cases(idx).F_Wall = 1.0
            .Cases(idx).F_gDSTAB = 1.0
            .Cases(idx).F_gSTAB = 1.0
            .Cases(idx).F_RES = 0.8
            .Cases(idx).F_WaterDR = 1.0
            .Cases(idx).F_WaterRES = 1.0
            .Cases(idx).F_HYDgDST = 1.0
            .Cases(idx).F_HYDgSTAB = 1.0
            .Cases(idx).F_DriveEarth = 1.25
            .Cases(idx).UseGlobalMultiplierInParatie = True
            .Cases(idx).F_LV = 1.5
            .Cases(idx).F_LPfavor = 1.0
            .Cases(idx).F_LVfavor = 1.0
            .Cases(idx).UseWallFS = True
            .Cases(idx).AllowFSgeoUSER = False
            .Cases(idx).IsService = True
            .Cases(idx).F_Qskin = 1.0
            .Cases(idx).F_QskinNails = 2.0
            .Cases(idx).F_QskinNailsTests = 2.25
            .Cases(idx).F_CnailM = 1.0

            .Cases(idx).F_FrNailM = 1.0
            .Cases(idx).F_SuNailM = 1.0
            .Cases(idx).F_PL = 1.0
            .Cases(idx).F_EksB = 1.0
            .Cases(idx).RcombPiles = 1
            .Cases(idx).RcombHelical = 3
            .Cases(idx).F_Slope = 1.0
            .Cases(idx).F_Bearing = 1.4
            .Cases(idx).F_Sliding = 1.0
            .Cases(idx).F_BearingMSE = .Cases(idx).F_Bearing

            .Cases(idx).UseOnlyInSlope = True
            .Cases(idx).UseInSlope = True

            .Cases(idx).UseFS_STR_Nails = True
            .Cases(idx).FS_STR_NAILS = 1.0
            .Cases(idx).UseCustomFS_DriveActive = False
            .Cases(idx).FS_DriveActive = 1.0
            .Cases(idx).UseCustomFS_DriveAtRest = False
            .Cases(idx).FS_DriveAtRest = 1.25

            .Cases(idx).LinkCaseToSpecificSlopeCase = True
            .Cases(idx).SlopeLinkCase = 1

            .Cases(idx).HasFSslopeRequirements = True

            .Cases(idx).FS_SlopeMinRequired_0General = 1.0
            .Cases(idx).FS_SlopeMinRequired_1Excavate = 3
            .Cases(idx).FS_SlopeMinRequired_2Temporary = 3
            .Cases(idx).FS_SlopeMinRequired_3Permanent = 3
            .Cases(idx).FS_SlopeMinRequired_5ExtremeWater = 3
            .Cases(idx).FS_SlopeMinRequired_4ExtremeEQK = 3

            .Cases(idx).DivideRatEnd = True

            .Cases(idx).FS_STR_SoilNailFacing = 1.25
            .Cases(idx).UseFS_STR_SoinNailFacing = False
            .Cases(idx).FS_STR_SoilNailFacingPermanent = 1.0

            Call Set_MSE_DefaultParameters(.Cases(idx), False)

            .Cases(idx).UseCustomGravityWallFactors = False
            .Cases(idx).F_gWall_Bearing = 1.4
            .Cases(idx).F_gWall_Sliding = 1.0
            .Cases(idx).F_gBackFill_Bearing = 1.25
            .Cases(idx).F_gBackFill_Sliding = 1.0

            ' Slot 6 passes enum value 4.
            Call SetCanadianCSA_S6_19_CaseFactors(.Cases(idx), DefaultFSbooleanParamsCode.ULS_SPECIAL_CASE_A)

            ' idx becomes 7, the slot for special case B.
            idx += 1
            .Cases(idx).Name = "ULS-special B"
            .Cases(idx).Description = "CSA S6-19 1B (DL + WL +/- LL)"

            .Cases(idx).F_C = 1.0
            .Cases(idx).F_Fr = 1.0
            .Cases(idx).F_Su = 1.0
            .Cases(idx).F_ANCH_P = 1.0
            .Cases(idx).F_ANCH_T = 1.0
            .Cases(idx).F_Wall = 1.0
            .Cases(idx).F_gDSTAB = 1.0
            .Cases(idx).F_gSTAB = 1.0
            .Cases(idx).F_RES = 0.8
            .Cases(idx).F_WaterDR = 1.0
            .Cases(idx).F_WaterRES = 1.0
            .Cases(idx).F_HYDgDST = 1.0
            .Cases(idx).F_HYDgSTAB = 1.0
            .Cases(idx).F_DriveEarth = 1.25
            .Cases(idx).UseGlobalMultiplierInParatie = True
            .Cases(idx).F_LV = 1.5
            .Cases(idx).F_LPfavor = 1.0
            .Cases(idx).F_LVfavor = 1.0
            .Cases(idx).UseWallFS = True
            .Cases(idx).AllowFSgeoUSER = False
            .Cases(idx).IsService = True
            .Cases(idx).F_Qskin = 1.0
            .Cases(idx).F_QskinNails = 2.0
            .Cases(idx).F_QskinNailsTests = 2.25
            .Cases(idx).F_CnailM = 1.0

            .Cases(idx).F_FrNailM = 1.0
            .Cases(idx).F_SuNailM = 1.0
            .Cases(idx).F_PL = 1.0
            .Cases(idx).F_EksB = 1.0
            .Cases(idx).RcombPiles = 1
            .Cases(idx).RcombHelical = 3
            .Cases(idx).F_Slope = 1.0
            .Cases(idx).F_Bearing = 1.4
            .Cases(idx).F_Sliding = 1.0
            .Cases(idx).F_BearingMSE = .Cases(idx).F_Bearing

            .Cases(idx).UseOnlyInSlope = True
            .Cases(idx).UseInSlope = True

            .Cases(idx).UseFS_STR_Nails = True
            .Cases(idx).FS_STR_NAILS = 1.0
            .Cases(idx).UseCustomFS_DriveActive = False
            .Cases(idx).FS_DriveActive = 1.0
            .Cases(idx).UseCustomFS_DriveAtRest = False
            .Cases(idx).FS_DriveAtRest = 1.25

            .Cases(idx).LinkCaseToSpecificSlopeCase = True
            .Cases(idx).SlopeLinkCase = 1

            .Cases(idx).HasFSslopeRequirements = True

            .Cases(idx).FS_SlopeMinRequired_0General = 1.0
            .Cases(idx).FS_SlopeMinRequired_1Excavate = 3
            .Cases(idx).FS_SlopeMinRequired_2Temporary = 3
            .Cases(idx).FS_SlopeMinRequired_3Permanent = 3
            .Cases(idx).FS_SlopeMinRequired_5ExtremeWater = 3
            .Cases(idx).FS_SlopeMinRequired_4ExtremeEQK = 3

            .Cases(idx).DivideRatEnd = True

            .Cases(idx).FS_STR_SoilNailFacing = 1.25
            .Cases(idx).UseFS_STR_SoinNailFacing = False
            .Cases(idx).FS_STR_SoilNailFacingPermanent = 1.0

            Call Set_MSE_DefaultParameters(.Cases(idx), False)

            .Cases(idx).UseCustomGravityWallFactors = False
            .Cases(idx).F_gWall_Bearing = 1.4
            .Cases(idx).F_gWall_Sliding = 1.0
            .Cases(idx).F_gBackFill_Bearing = 1.25
            .Cases(idx).F_gBackFill_Sliding = 1.0

            ' Slot 7 passes ULS (0), the same value as slot 3.
            Call SetCanadianCSA_S6_19_CaseFactors(.Cases(idx), DefaultFSbooleanParamsCode.ULS)

            ' idx becomes 8, the slot for special case C.
            idx += 1

            .Cases(idx).Name = "ULS-special C"
            .Cases(idx).Description = "CSA S6-19 1B (DL + WL +/- LL)"

            .Cases(idx).F_C = 1.0
            .Cases(idx).F_Fr = 1.0
            .Cases(idx).F_Su = 1.0
            .Cases(idx).F_ANCH_P = 1.0
            .Cases(idx).F_ANCH_T = 1.0
            .Cases(idx).F_Wall = 1.0
            .Cases(idx).F_gDSTAB = 1.0
            .Cases(idx).F_gSTAB = 1.0
            .Cases(idx).F_RES = 0.8
            .Cases(idx).F_WaterDR = 1.0
            .Cases(idx).F_WaterRES = 1.0
            .Cases(idx).F_HYDgDST = 1.0
            .Cases(idx).F_HYDgSTAB = 1.0
            .Cases(idx).F_DriveEarth = 1.25
            .Cases(idx).UseGlobalMultiplierInParatie = True
            .Cases(idx).F_LV = 1.5
            .Cases(idx).F_LPfavor = 1.0
            .Cases(idx).F_LVfavor = 1.0
            .Cases(idx).UseWallFS = True
            .Cases(idx).AllowFSgeoUSER = False
            .Cases(idx).IsService = True
            .Cases(idx).F_Qskin = 1.0
            .Cases(idx).F_QskinNails = 2.0
            .Cases(idx).F_QskinNailsTests = 2.25
            .Cases(idx).F_CnailM = 1.0

            .Cases(idx).F_FrNailM = 1.0
            .Cases(idx).F_SuNailM = 1.0
            .Cases(idx).F_PL = 1.0
            .Cases(idx).F_EksB = 1.0
            .Cases(idx).RcombPiles = 1
            .Cases(idx).RcombHelical = 3
            .Cases(idx).F_Slope = 1.0
            .Cases(idx).F_Bearing = 1.4
            .Cases(idx).F_Sliding = 1.0
            .Cases(idx).F_BearingMSE = .Cases(idx).F_Bearing

            .Cases(idx).UseOnlyInSlope = True
            .Cases(idx).UseInSlope = True

            .Cases(idx).UseFS_STR_Nails = True
            .Cases(idx).FS_STR_NAILS = 1.0
            .Cases(idx).UseCustomFS_DriveActive = False
            .Cases(idx).FS_DriveActive = 1.0
            .Cases(idx).UseCustomFS_DriveAtRest = False
            .Cases(idx).FS_DriveAtRest = 1.25

            .Cases(idx).LinkCaseToSpecificSlopeCase = True
            .Cases(idx).SlopeLinkCase = 1

            .Cases(idx).HasFSslopeRequirements = True

            .Cases(idx).FS_SlopeMinRequired_0General = 1.0
            .Cases(idx).FS_SlopeMinRequired_1Excavate = 3
            .Cases(idx).FS_SlopeMinRequired_2Temporary = 3
            .Cases(idx).FS_SlopeMinRequired_3Permanent = 3
            .Cases(idx).FS_SlopeMinRequired_5ExtremeWater = 3
            .Cases(idx).FS_SlopeMinRequired_4ExtremeEQK = 3

            .Cases(idx).DivideRatEnd = True

            .Cases(idx).FS_STR_SoilNailFacing = 1.25
            .Cases(idx).UseFS_STR_SoinNailFacing = False
            .Cases(idx).FS_STR_SoilNailFacingPermanent = 1.0

            Call Set_MSE_DefaultParameters(.Cases(idx), False)

            .Cases(idx).UseCustomGravityWallFactors = False
            .Cases(idx).F_gWall_Bearing = 1.4
            .Cases(idx).F_gWall_Sliding = 1.0
            .Cases(idx).F_gBackFill_Bearing = 1.25
            .Cases(idx).F_gBackFill_Sliding = 1.0

            ' Slot 8 passes enum value 6.
            Call SetCanadianCSA_S6_19_CaseFactors(.Cases(idx), DefaultFSbooleanParamsCode.ULS_SPECIAL_CASE_C)

            ' idx becomes 9, the slot for special case D.
            idx += 1

            .Cases(idx).Name = "ULS-special D"
            .Cases(idx).Description = "CSA S6-19 1B (DL + WL +/- LL)"

            .Cases(idx).F_C = 1.0
            .Cases(idx).F_Fr = 1.0
            .Cases(idx).F_Su = 1.0
            .Cases(idx).F_ANCH_P = 1.0
            .Cases(idx).F_ANCH_T = 1.0
            .Cases(idx).F_Wall = 1.0
            .Cases(idx).F_gDSTAB = 1.0
            .Cases(idx).F_gSTAB = 1.0
            .Cases(idx).F_RES = 0.8
            .Cases(idx).F_WaterDR = 1.0
            .Cases(idx).F_WaterRES = 1.0
            .Cases(idx).F_HYDgDST = 1.0
            .Cases(idx).F_HYDgSTAB = 1.0
            .Cases(idx).F_DriveEarth = 1.25
            .Cases(idx).UseGlobalMultiplierInParatie = True
            .Cases(idx).F_LV = 1.5
            .Cases(idx).F_LPfavor = 1.0
            .Cases(idx).F_LVfavor = 1.0
            .Cases(idx).UseWallFS = True
            .Cases(idx).AllowFSgeoUSER = False
            .Cases(idx).IsService = True
            .Cases(idx).F_Qskin = 1.0
            .Cases(idx).F_QskinNails = 2.0
            .Cases(idx).F_QskinNailsTests = 2.25
            .Cases(idx).F_CnailM = 1.0

            .Cases(idx).F_FrNailM = 1.0
            .Cases(idx).F_SuNailM = 1.0
            .Cases(idx).F_PL = 1.0
            .Cases(idx).F_EksB = 1.0
            .Cases(idx).RcombPiles = 1
            ' Slot 9 sets RcombHelical to 0 instead of 3. The loop after slot 10 replaces it with
            ' IRcombPileHelical, so this value does not survive the method.
            .Cases(idx).RcombHelical = 0
            .Cases(idx).F_Slope = 1.0
            .Cases(idx).F_Bearing = 1.4
            .Cases(idx).F_Sliding = 1.0
            .Cases(idx).F_BearingMSE = .Cases(idx).F_Bearing

            .Cases(idx).UseOnlyInSlope = True
            .Cases(idx).UseInSlope = True

            .Cases(idx).UseFS_STR_Nails = True
            .Cases(idx).FS_STR_NAILS = 1.0
            .Cases(idx).UseCustomFS_DriveActive = False
            .Cases(idx).FS_DriveActive = 1.0
            .Cases(idx).UseCustomFS_DriveAtRest = False
            .Cases(idx).FS_DriveAtRest = 1.25

            .Cases(idx).LinkCaseToSpecificSlopeCase = True
            .Cases(idx).SlopeLinkCase = 1

            .Cases(idx).HasFSslopeRequirements = True

            .Cases(idx).FS_SlopeMinRequired_0General = 1.0
            .Cases(idx).FS_SlopeMinRequired_1Excavate = 3
            .Cases(idx).FS_SlopeMinRequired_2Temporary = 3
            .Cases(idx).FS_SlopeMinRequired_3Permanent = 3
            .Cases(idx).FS_SlopeMinRequired_5ExtremeWater = 3
            .Cases(idx).FS_SlopeMinRequired_4ExtremeEQK = 3

            .Cases(idx).DivideRatEnd = True

            .Cases(idx).FS_STR_SoilNailFacing = 1.25
            .Cases(idx).UseFS_STR_SoinNailFacing = False
            .Cases(idx).FS_STR_SoilNailFacingPermanent = 1.0

            Call Set_MSE_DefaultParameters(.Cases(idx), False)

            .Cases(idx).UseCustomGravityWallFactors = False
            .Cases(idx).F_gWall_Bearing = 1.4
            .Cases(idx).F_gWall_Sliding = 1.0
            .Cases(idx).F_gBackFill_Bearing = 1.25
            .Cases(idx).F_gBackFill_Sliding = 1.0

            ' Slot 9 passes enum value 7.
            Call SetCanadianCSA_S6_19_CaseFactors(.Cases(idx), DefaultFSbooleanParamsCode.ULS_SPECIAL_CASE_D)

            ' idx becomes 10, the last slot filled by a block, and stays 10 for both loops below.
            idx += 1

            .Cases(idx).Name = "ULS-special E"
            .Cases(idx).Description = "CSA S6-19 1B (DL + WL +/- LL)"

            .Cases(idx).F_C = 1.0
            .Cases(idx).F_Fr = 1.0
            .Cases(idx).F_Su = 1.0
            .Cases(idx).F_ANCH_P = 1.0
            .Cases(idx).F_ANCH_T = 1.0
            .Cases(idx).F_Wall = 1.0
            .Cases(idx).F_gDSTAB = 1.0
            .Cases(idx).F_gSTAB = 1.0
            .Cases(idx).F_RES = 0.8
            .Cases(idx).F_WaterDR = 1.0
            .Cases(idx).F_WaterRES = 1.0
            .Cases(idx).F_HYDgDST = 1.0
            .Cases(idx).F_HYDgSTAB = 1.0
            .Cases(idx).F_DriveEarth = 1.25
            .Cases(idx).UseGlobalMultiplierInParatie = True
            .Cases(idx).F_LV = 1.5
            .Cases(idx).F_LPfavor = 1.0
            .Cases(idx).F_LVfavor = 1.0
            .Cases(idx).UseWallFS = True
            .Cases(idx).AllowFSgeoUSER = False
            .Cases(idx).IsService = True
            .Cases(idx).F_Qskin = 1.0
            .Cases(idx).F_QskinNails = 2.0
            .Cases(idx).F_QskinNailsTests = 2.25
            .Cases(idx).F_CnailM = 1.0

            .Cases(idx).F_FrNailM = 1.0
            .Cases(idx).F_SuNailM = 1.0
            .Cases(idx).F_PL = 1.0
            .Cases(idx).F_EksB = 1.0
            .Cases(idx).RcombPiles = 1
            .Cases(idx).RcombHelical = 3
            .Cases(idx).F_Slope = 1.0
            .Cases(idx).F_Bearing = 1.4
            .Cases(idx).F_Sliding = 1.0
            .Cases(idx).F_BearingMSE = .Cases(idx).F_Bearing

            .Cases(idx).UseOnlyInSlope = True
            .Cases(idx).UseInSlope = True

            .Cases(idx).UseFS_STR_Nails = True
            .Cases(idx).FS_STR_NAILS = 1.0
            .Cases(idx).UseCustomFS_DriveActive = False
            .Cases(idx).FS_DriveActive = 1.0
            .Cases(idx).UseCustomFS_DriveAtRest = False
            .Cases(idx).FS_DriveAtRest = 1.25

            .Cases(idx).LinkCaseToSpecificSlopeCase = True
            .Cases(idx).SlopeLinkCase = 1

            .Cases(idx).HasFSslopeRequirements = True

            .Cases(idx).FS_SlopeMinRequired_0General = 1.0
            .Cases(idx).FS_SlopeMinRequired_1Excavate = 3
            .Cases(idx).FS_SlopeMinRequired_2Temporary = 3
            .Cases(idx).FS_SlopeMinRequired_3Permanent = 3
            .Cases(idx).FS_SlopeMinRequired_5ExtremeWater = 3
            .Cases(idx).FS_SlopeMinRequired_4ExtremeEQK = 3

            .Cases(idx).DivideRatEnd = True

            .Cases(idx).FS_STR_SoilNailFacing = 1.25
            .Cases(idx).UseFS_STR_SoinNailFacing = False
            .Cases(idx).FS_STR_SoilNailFacingPermanent = 1.0

            Call Set_MSE_DefaultParameters(.Cases(idx), False)

            .Cases(idx).UseCustomGravityWallFactors = False
            .Cases(idx).F_gWall_Bearing = 1.4
            .Cases(idx).F_gWall_Sliding = 1.0
            .Cases(idx).F_gBackFill_Bearing = 1.25
            .Cases(idx).F_gBackFill_Sliding = 1.0

            ' Slot 10 passes enum value 8.
            Call SetCanadianCSA_S6_19_CaseFactors(.Cases(idx), DefaultFSbooleanParamsCode.ULS_SPECIAL_CASE_E)


            ' This flag is cleared only after all eleven slots are filled, so the set is returned
            ' with IsActive6 False.
            .IsActive6 = False
            ' The loop runs from 1 to 10, so slot 0 gets none of these settings. For example,
            ' IRcombPileHelical = 2 sets RcombPiles and RcombHelical to 2 on slots 1 to 10,
            ' replacing the 1 and 3 (or 0 in slot 9) assigned in the blocks.
            For i = 1 To idx
                ' This covers slot 1 as well, which earlier went through SetAASHTOcaseFactors.
                ' Slot 0 keeps whatever that call left in UseExtendedAASHTOdefinitions.
                .Cases(i).UseExtendedAASHTOdefinitions = False
                .Cases(i).UseCustomAccidental = True
                .Cases(i).AccidentalFactor = 1.0
                .Cases(i).RcombPiles = IRcombPileHelical
                .Cases(i).RcombHelical = IRcombPileHelical
            Next

            ' This loop starts at 3, so slots 0, 1 and 2 ("Parametriniai", "SPT" and "ULS 2") are
            ' not passed. It runs after the loop above, so slots 3 to 10 already hold
            ' IRcombPileHelical in both combination fields when this call sees them.
            For i = 3 To idx
                Call SetCanadianCSA_S6_19_GeotechResistance(.Cases(i), IRcombPileHelical, True)
            Next


            ' No block in this method fills slot 14. It gets the same routine with False after the
            ' loop, holding whatever ResetCases left in it.
            Call SetCanadianCSA_S6_19_GeotechResistance(.Cases(14), IRcombPileHelical, False)

        End With
    End Sub


#End Region

End Module
