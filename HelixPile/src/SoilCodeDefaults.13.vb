' Fills a soil code set with its default settings: a name, a general mode flag and value, a block
' of pile resistance cases, and three load cases. The code comments label the load cases
' Permanent, Temporary and Extreme. Every value assigned directly is read from BinaryResources by
' an integer key or from TextDecoder, or is copied from a field set just before it. Order matters
' in three ways. The cases must be reset before they are filled. The resistance array must be
' sized before it is filled. Copied fields must come after the fields they copy. The three cases
' differ only where a field passes a different key.
Partial Module SoilCodeDefaults

    ''' <summary>
    ''' Resource key passed to GetDouble in the Extreme case for F_Su, F_Qskin and F_SuNailM.
    ''' Changing this constant changes which stored entry all three read.
    ''' </summary>
    Public Const CodeFiftyTwo As Integer = 52

    ''' <summary>
    ''' Takes CODE ByRef, so the caller's variable sees the filled set whether SoilCodeSet is a
    ''' class or a structure. Steps run in a fixed order: reset the cases, set the code-level
    ''' fields, size and fill the pile resistance cases, then fill each load case in turn.
    ''' </summary>
    Public Sub Set_Default_BS6349_Combs(ByRef CODE As SoilCodeSet)
        ' FACT is built from the resource read by key 1. It is used only once, to fill
        ' PileResistanceCases after the array is sized.
        Dim FACT As New PileResistanceFactors(BinaryResources.GetInt(1))
        With CODE
            ' Must run before any .Cases(i) access. The indices read below with keys 1, 0 and 3
            ' must fall inside the range this creates.
            .ResetCases(BinaryResources.GetInt(3))


            ' The label comes from TextDecoder with an empty first argument and a numeric key, as
            ' do the case names and descriptions below.
            .Name = TextDecoder.Decode("", 62427)
            ' Keys 0 and 1 are the same ones used for most on/off fields in the cases below.
            ' Changing what those entries hold moves all of those fields together.
            .HasGeneralCodeMode = BinaryResources.GetInt(0)
            .GeneralCodeMode = BinaryResources.GetInt(1)

            ' Sizes both dimensions from the same key. This must come before SetDefaultEC7, which
            ' is handed the array to fill.
            .RedimPileResistanceCases(BinaryResources.GetInt(3), BinaryResources.GetInt(3))
            FACT.SetDefaultEC7(.PileResistanceCases)

            'Permanent
            Dim i As Integer = BinaryResources.GetInt(1)

            ' Permanent case, at the index read by key 1.
            .Cases(i).Name = TextDecoder.Decode("", 60179)
            .Cases(i).Description = TextDecoder.Decode("", 63068)
            ' Key 9 feeds many factors across all three cases. Editing that one entry shifts every
            ' field that reads it.
            .Cases(i).F_C = BinaryResources.GetDouble(9)
            .Cases(i).F_Fr = BinaryResources.GetDouble(9)
            .Cases(i).F_Su = BinaryResources.GetDouble(9)
            .Cases(i).F_EQ = BinaryResources.GetDouble(9)
            ' F_LP reads key 681 here, ExcavateSlopeCode in the Temporary case and 9 in the
            ' Extreme case. Keys like this one mark where the cases differ.
            .Cases(i).F_LP = BinaryResources.GetDouble(681)
            .Cases(i).F_LPfavor = BinaryResources.GetDouble(248)
            .Cases(i).F_LV = BinaryResources.GetDouble(83)
            .Cases(i).F_ANCH_P = BinaryResources.GetDouble(102)
            .Cases(i).F_ANCH_T = BinaryResources.GetDouble(102)
            .Cases(i).F_Wall = BinaryResources.GetDouble(9)
            .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(i).F_gSTAB = BinaryResources.GetDouble(247)
            .Cases(i).F_RES = BinaryResources.GetDouble(9)
            ' F_WaterDR uses key 4185 in the Permanent and Temporary cases but key 9 in the
            ' Extreme case.
            .Cases(i).F_WaterDR = BinaryResources.GetDouble(4185)
            .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(897)
            .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(247)
            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(681)
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(0)
            .Cases(i).UseWallFS = BinaryResources.GetInt(0)
            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(0)

            .Cases(i).IsService = BinaryResources.GetInt(1)

            ' F_Qskin copies F_Su, so it must stay below the F_Su assignment. F_QskinNails then
            ' copies F_Qskin, so the two lines must keep this order. Moving either line up would
            ' copy whatever value the field held before.
            .Cases(i).F_Qskin = .Cases(i).F_Su
            .Cases(i).F_QskinNails = .Cases(i).F_Qskin
            .Cases(i).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(9)

            .Cases(i).F_PL = BinaryResources.GetDouble(9)
            .Cases(i).F_EksB = BinaryResources.GetDouble(9)


            ' Both combination selectors read key 1 here and in the Temporary case, and key 2 in
            ' the Extreme case.
            .Cases(i).RcombPiles = BinaryResources.GetInt(1)
            .Cases(i).RcombHelical = BinaryResources.GetInt(1)


            .Cases(i).F_Slope = BinaryResources.GetDouble(9)
            .Cases(i).F_Bearing = BinaryResources.GetDouble(9)
            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(i).UseOnlyInSlope = BinaryResources.GetInt(1)
            .Cases(i).UseInSlope = BinaryResources.GetInt(0)
            .Cases(i).UseFS_STR_Nails = BinaryResources.GetInt(1)
            .Cases(i).FS_STR_NAILS = BinaryResources.GetDouble(9)
            .Cases(i).UseCustomFS_DriveActive = BinaryResources.GetInt(1)
            .Cases(i).FS_DriveActive = BinaryResources.GetDouble(9)
            .Cases(i).UseCustomFS_DriveAtRest = BinaryResources.GetInt(1)
            .Cases(i).FS_DriveAtRest = BinaryResources.GetDouble(9)
            .Cases(i).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1)
            .Cases(i).SlopeLinkCase = BinaryResources.GetInt(1)
            ' F_BearingMSE copies F_Bearing set a few lines above. Placing it earlier would copy
            ' the value left by ResetCases.
            .Cases(i).F_BearingMSE = .Cases(i).F_Bearing

            .Cases(i).HasFSslopeRequirements = BinaryResources.GetInt(0)

            ' The general slope minimum reads key 9. The five scenario-specific minimums share key
            ' 3.
            .Cases(i).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(i).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .Cases(i).DivideRatEnd = BinaryResources.GetInt(1)
            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(i).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0)
            .Cases(i).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            ' Called after the case's own fields, so any field it writes takes its value over the
            ' assignments above.
            Set_MSE_DefaultParameters(.Cases(i), BinaryResources.GetInt(1))

            .Cases(i).HasExtendedBS_6349_definitions = BinaryResources.GetInt(0)

            ' Upper limits for this case's checks. The Permanent and Temporary cases use identical
            ' keys for all ten limits, while the Extreme case uses different ones.
            .Cases(i).FS_WV.ValMax = BinaryResources.GetDouble(83)
            .Cases(i).FS_WT.ValMax = BinaryResources.GetDouble(83)
            .Cases(i).FS_FA_T.ValMax = BinaryResources.GetDouble(897)
            .Cases(i).FS_FA_C.ValMax = BinaryResources.GetDouble(83)
            .Cases(i).FS_FA_L.ValMax = BinaryResources.GetDouble(681)
            .Cases(i).FS_FA_B.ValMax = BinaryResources.GetDouble(897)
            .Cases(i).FS_BT_D.ValMax = BinaryResources.GetDouble(ExcavateSlopeCode)
            .Cases(i).FS_MR.ValMax = BinaryResources.GetDouble(83)
            .Cases(i).FS_MR_E.ValMax = BinaryResources.GetDouble(4)
            .Cases(i).FS_TH.ValMax = BinaryResources.GetDouble(83)


            'Temporary
            i = BinaryResources.GetInt(0)
            ' Temporary case. Reusing i means every field below targets the new index read by key
            ' 0, and the Permanent values above stay in their own slot.
            .Cases(i).Name = TextDecoder.Decode("", 60721)
            .Cases(i).Description = TextDecoder.Decode("", 58045)
            .Cases(i).F_C = BinaryResources.GetDouble(9)
            .Cases(i).F_Fr = BinaryResources.GetDouble(9)
            .Cases(i).F_Su = BinaryResources.GetDouble(9)
            ' F_EQ reads key 8 here, while the Permanent case reads key 9.
            .Cases(i).F_EQ = BinaryResources.GetDouble(8)
            .Cases(i).F_LP = BinaryResources.GetDouble(ExcavateSlopeCode)
            .Cases(i).F_LPfavor = BinaryResources.GetDouble(248)
            .Cases(i).F_LV = BinaryResources.GetDouble(83)
            .Cases(i).F_ANCH_P = BinaryResources.GetDouble(102)
            .Cases(i).F_ANCH_T = BinaryResources.GetDouble(102)
            .Cases(i).F_Wall = BinaryResources.GetDouble(9)
            .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(i).F_gSTAB = BinaryResources.GetDouble(247)
            .Cases(i).F_RES = BinaryResources.GetDouble(9)
            .Cases(i).F_WaterDR = BinaryResources.GetDouble(4185)
            .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(897)
            .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(247)
            ' F_DriveEarth reads key 897 here, where the Permanent case reads 681.
            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(897)
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(0)
            .Cases(i).UseWallFS = BinaryResources.GetInt(0)
            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(0)

            .Cases(i).IsService = BinaryResources.GetInt(1)

            .Cases(i).F_Qskin = .Cases(i).F_Su
            .Cases(i).F_QskinNails = .Cases(i).F_Qskin

            .Cases(i).F_CnailM = BinaryResources.GetDouble(9)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(9)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(9)

            .Cases(i).F_PL = BinaryResources.GetDouble(9)
            .Cases(i).F_EksB = BinaryResources.GetDouble(9)
            ' Of the three cases, only this one sets the gravity wall flag and its four factors.
            ' The other two keep whatever ResetCases gave them.
            .Cases(i).UseCustomGravityWallFactors = BinaryResources.GetInt(0)
            .Cases(i).F_gWall_Sliding = BinaryResources.GetDouble(248)
            .Cases(i).F_gBackFill_Sliding = BinaryResources.GetDouble(248)
            .Cases(i).F_gWall_Bearing = BinaryResources.GetDouble(897)
            .Cases(i).F_gBackFill_Bearing = BinaryResources.GetDouble(248)


            .Cases(i).RcombPiles = BinaryResources.GetInt(1)
            .Cases(i).RcombHelical = BinaryResources.GetInt(1)

            .Cases(i).F_Slope = BinaryResources.GetDouble(9)
            .Cases(i).F_Bearing = BinaryResources.GetDouble(9)
            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)

            .Cases(i).UseOnlyInSlope = BinaryResources.GetInt(1)
            .Cases(i).UseInSlope = BinaryResources.GetInt(0)
            .Cases(i).UseFS_STR_Nails = BinaryResources.GetInt(1)
            .Cases(i).FS_STR_NAILS = BinaryResources.GetDouble(9)
            .Cases(i).UseCustomFS_DriveActive = BinaryResources.GetInt(1)
            .Cases(i).FS_DriveActive = BinaryResources.GetDouble(9)
            .Cases(i).UseCustomFS_DriveAtRest = BinaryResources.GetInt(1)
            .Cases(i).FS_DriveAtRest = BinaryResources.GetDouble(9)
            .Cases(i).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1)
            .Cases(i).SlopeLinkCase = BinaryResources.GetInt(1)
            ' This copy must stay below F_Bearing for the same reason as in the Permanent case.
            .Cases(i).F_BearingMSE = .Cases(i).F_Bearing
            .Cases(i).HasFSslopeRequirements = BinaryResources.GetInt(0)
            .Cases(i).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(i).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

            .Cases(i).DivideRatEnd = BinaryResources.GetInt(1)
            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(i).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0)
            .Cases(i).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            ' As in the other cases, this call follows the case fields, so its writes win over
            ' them.
            Set_MSE_DefaultParameters(.Cases(i), BinaryResources.GetInt(1))
            .Cases(i).HasExtendedBS_6349_definitions = BinaryResources.GetInt(0)
            .Cases(i).FS_WV.ValMax = BinaryResources.GetDouble(83)
            .Cases(i).FS_WT.ValMax = BinaryResources.GetDouble(83)
            .Cases(i).FS_FA_T.ValMax = BinaryResources.GetDouble(897)
            .Cases(i).FS_FA_C.ValMax = BinaryResources.GetDouble(83)
            ' F_FA_L reads key 681 in the Permanent and Temporary cases, but key 9 in the Extreme
            ' case.
            .Cases(i).FS_FA_L.ValMax = BinaryResources.GetDouble(681)
            .Cases(i).FS_FA_B.ValMax = BinaryResources.GetDouble(897)
            .Cases(i).FS_BT_D.ValMax = BinaryResources.GetDouble(ExcavateSlopeCode)
            .Cases(i).FS_MR.ValMax = BinaryResources.GetDouble(83)
            .Cases(i).FS_MR_E.ValMax = BinaryResources.GetDouble(4)
            .Cases(i).FS_TH.ValMax = BinaryResources.GetDouble(83)

            'Extreme

            i = BinaryResources.GetInt(3)
            ' Extreme case, at the index read by key 3. The name is decoded with a literal first
            ' argument rather than an empty one. No Description is set here, so this case keeps
            ' whatever ResetCases left.
            .Cases(i).Name = TextDecoder.Decode("Extreme", 59815)
            ' F_C and F_Fr read the key held in CodeFifty. F_Su reads CodeFiftyTwo.
            .Cases(i).F_C = BinaryResources.GetDouble(CodeFifty)
            .Cases(i).F_Fr = BinaryResources.GetDouble(CodeFifty)
            .Cases(i).F_Su = BinaryResources.GetDouble(CodeFiftyTwo)
            .Cases(i).F_EQ = BinaryResources.GetDouble(8)
            .Cases(i).F_LP = BinaryResources.GetDouble(9)

            ' F_LV reads key 4 here, against 83 in the other two cases.
            .Cases(i).F_LV = BinaryResources.GetDouble(4)
            .Cases(i).F_ANCH_P = BinaryResources.GetDouble(102)
            .Cases(i).F_ANCH_T = BinaryResources.GetDouble(102)
            .Cases(i).F_Wall = BinaryResources.GetDouble(9)
            .Cases(i).F_gDSTAB = BinaryResources.GetDouble(9)
            .Cases(i).F_gSTAB = BinaryResources.GetDouble(247)
            .Cases(i).F_RES = BinaryResources.GetDouble(9)
            .Cases(i).F_WaterDR = BinaryResources.GetDouble(9)
            .Cases(i).F_WaterRES = BinaryResources.GetDouble(9)
            .Cases(i).F_HYDgDST = BinaryResources.GetDouble(897)
            .Cases(i).F_HYDgSTAB = BinaryResources.GetDouble(247)
            .Cases(i).F_DriveEarth = BinaryResources.GetDouble(9)
            ' UseGlobalMultiplierInParatie and AllowFSgeoUSER read key 1 here, against key 0 in
            ' the other cases.
            .Cases(i).UseGlobalMultiplierInParatie = BinaryResources.GetInt(1)

            ' F_LPfavor is set later here than in the other cases. Nothing between reads it, so
            ' the position has no effect. F_LVfavor is assigned only in this case.
            .Cases(i).F_LPfavor = BinaryResources.GetDouble(9)

            .Cases(i).F_LVfavor = BinaryResources.GetDouble(8)

            .Cases(i).UseWallFS = BinaryResources.GetInt(0)
            .Cases(i).AllowFSgeoUSER = BinaryResources.GetInt(1)

            .Cases(i).IsService = BinaryResources.GetInt(1)

            ' F_Qskin is read directly with the same key as F_Su instead of being copied from it.
            ' F_QskinNails copies it a few lines down, so that copy must stay below this line.
            .Cases(i).F_Qskin = BinaryResources.GetDouble(CodeFiftyTwo)
            .Cases(i).F_FrNailM = BinaryResources.GetDouble(897)
            ' The nail factors read keys 475 and 897 here, where the other cases read key 9 for
            ' all three.
            .Cases(i).F_CnailM = BinaryResources.GetDouble(475)
            .Cases(i).F_SuNailM = BinaryResources.GetDouble(CodeFiftyTwo)
            .Cases(i).F_PL = BinaryResources.GetDouble(9)
            .Cases(i).F_EksB = BinaryResources.GetDouble(9)

            .Cases(i).F_QskinNails = .Cases(i).F_Qskin
            ' Key 2, where the other two cases read key 1.
            .Cases(i).RcombPiles = BinaryResources.GetInt(2)
            .Cases(i).RcombHelical = BinaryResources.GetInt(2)

            .Cases(i).F_Slope = BinaryResources.GetDouble(9)
            .Cases(i).F_Bearing = BinaryResources.GetDouble(9)
            .Cases(i).F_Sliding = BinaryResources.GetDouble(9)
            .Cases(i).UseOnlyInSlope = BinaryResources.GetInt(1)
            .Cases(i).UseInSlope = BinaryResources.GetInt(0)
            .Cases(i).UseFS_STR_Nails = BinaryResources.GetInt(1)
            .Cases(i).FS_STR_NAILS = BinaryResources.GetDouble(9)
            .Cases(i).UseCustomFS_DriveActive = BinaryResources.GetInt(1)
            .Cases(i).FS_DriveActive = BinaryResources.GetDouble(9)
            .Cases(i).UseCustomFS_DriveAtRest = BinaryResources.GetInt(1)
            .Cases(i).FS_DriveAtRest = BinaryResources.GetDouble(9)
            .Cases(i).LinkCaseToSpecificSlopeCase = BinaryResources.GetInt(1)
            .Cases(i).SlopeLinkCase = BinaryResources.GetInt(1)
            ' This copy must follow the F_Bearing assignment just above, as in the other cases.
            .Cases(i).F_BearingMSE = .Cases(i).F_Bearing
            .Cases(i).HasFSslopeRequirements = BinaryResources.GetInt(0)
            .Cases(i).FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
            .Cases(i).FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
            .Cases(i).FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
            .Cases(i).DivideRatEnd = BinaryResources.GetInt(1)
            .Cases(i).FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
            .Cases(i).UseFS_STR_SoinNailFacing = BinaryResources.GetInt(0)
            .Cases(i).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

            ' Same ordering as above: this call's writes override the case fields.
            Set_MSE_DefaultParameters(.Cases(i), BinaryResources.GetInt(1))
            .Cases(i).HasExtendedBS_6349_definitions = BinaryResources.GetInt(0)
            ' The limits use keys 4, 502, 9, 102 and ExcavateSlopeCode, where the other cases
            ' mostly read 83 and 897. These keys are what set the Extreme case's limits apart.
            .Cases(i).FS_WV.ValMax = BinaryResources.GetDouble(4)
            .Cases(i).FS_WT.ValMax = BinaryResources.GetDouble(502)
            .Cases(i).FS_FA_T.ValMax = BinaryResources.GetDouble(502)
            .Cases(i).FS_FA_C.ValMax = BinaryResources.GetDouble(4)
            .Cases(i).FS_FA_L.ValMax = BinaryResources.GetDouble(9)
            .Cases(i).FS_FA_B.ValMax = BinaryResources.GetDouble(502)
            .Cases(i).FS_BT_D.ValMax = BinaryResources.GetDouble(102)
            .Cases(i).FS_MR.ValMax = BinaryResources.GetDouble(4)
            .Cases(i).FS_MR_E.ValMax = BinaryResources.GetDouble(502)
            ' F_TH reads ExcavateSlopeCode here but key 83 in the Permanent and Temporary cases.
            ' This is the last field set before the With block closes.
            .Cases(i).FS_TH.ValMax = BinaryResources.GetDouble(ExcavateSlopeCode)

        End With

    End Sub

End Module
