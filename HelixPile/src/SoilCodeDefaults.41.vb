Partial Module SoilCodeDefaults

    Partial Public Class SoilCodeCase

        ' Load-combination views handled by SetAREMALRFDLOADS; numbered in the order it lists them.
        Public Enum enView
            ''' <summary>
            ''' Each member carries an explicit value, so moving lines around keeps the stored
            ''' numbers the same. A newly inserted view needs its own number, or it would silently
            ''' take the value after the member above it.
            ''' </summary>
            AASHTO_LRFD_9th = 0
            AASHTO_LRFD_8th = 1
            UKNRA_CD622_ULSa = 2
            UKNRA_CD622_ULSb = 3
            AASHTO_LRFD9th_Seismic = 4
            UKNRA_CD622_Seismic = 5
            A3006_2023_ULS_SLS = 6
            EQ_Unfactored = 7
            Strength_I = 8
            Strength_II = 9
            AREMA_2024_ASD_GroupI_Normal = 10
            AREMA_2024_ASD_GroupI_Overstress = 11
            AREMA_2024_ASD_GroupII_Nsym = 12
            AREMA_2024_ASD_GroupII_Overstress = 13
            AREMA_2024_ASD_Extreme_Eq = 14
            AREMA_2024_ASD_Extreme_Wind = 15
            AREMA_2024_ASD_Construction_Eh = 16
            AREMA_2024_ASD_Construction_Wind = 17
            AREMA_2024_ASD_Construction_Other = 18
        End Enum

        ''' <summary>
        ''' Builds a new case with every setting of this one. Each ValueRange and the FsRequirements
        ''' member are copied through their own Clone, so a later SetValues or ValMax multiplication
        ''' on the copy leaves this instance's ranges unchanged. The other members are assigned
        ''' directly. Every member followed by .Clone must be non-Nothing here, or the call throws a
        ''' NullReferenceException.
        ''' </summary>
        Public Function Clone() As SoilCodeCase
            Return New SoilCodeCase With {
                .Name = Name,
                .Description = Description,
                .F_Fr = F_Fr,
                .F_C = F_C,
                .F_Su = F_Su,
                .F_LV = F_LV,
                .F_LP = F_LP,
                .F_LVfavor = F_LVfavor,
                .F_LPfavor = F_LPfavor,
                .F_EQ = F_EQ,
                .F_ANCH_T = F_ANCH_T,
                .F_ANCH_P = F_ANCH_P,
                .F_Wall = F_Wall,
                .F_gSTAB = F_gSTAB,
                .F_gDSTAB = F_gDSTAB,
                .F_RES = F_RES,
                .F_WaterDR = F_WaterDR,
                .F_WaterRES = F_WaterRES,
                .F_HYDgSTAB = F_HYDgSTAB,
                .F_HYDgDST = F_HYDgDST,
                .F_DriveEarth = F_DriveEarth,
                .UseWallFS = UseWallFS,
                .UseGlobalMultiplierInParatie = UseGlobalMultiplierInParatie,
                .UseGlobalMultiplierInLEM = UseGlobalMultiplierInLEM,
                .FEM_GlobalMultiplierMode = FEM_GlobalMultiplierMode,
                .FS_EffectActionsLEM = FS_EffectActionsLEM,
                .AllowFSgeoUSER = AllowFSgeoUSER,
                .IsService = IsService,
                .F_Qskin = F_Qskin,
                .F_QskinNails = F_QskinNails,
                .F_QskinNailsTests = F_QskinNailsTests,
                .F_FrNailM = F_FrNailM,
                .F_CnailM = F_CnailM,
                .F_SuNailM = F_SuNailM,
                .F_PL = F_PL,
                .F_EksB = F_EksB,
                .RcombPiles = RcombPiles,
                .RcombHelical = RcombHelical,
                .F_Slope = F_Slope,
                .F_Bearing = F_Bearing,
                .F_BearingMSE = F_BearingMSE,
                .F_Sliding = F_Sliding,
                .UseCustomGravityWallFactors = UseCustomGravityWallFactors,
                .F_gWall_Bearing = F_gWall_Bearing,
                .F_gWall_Sliding = F_gWall_Sliding,
                .F_gBackFill_Bearing = F_gBackFill_Bearing,
                .F_gBackFill_Sliding = F_gBackFill_Sliding,
                .UseOnlyInSlope = UseOnlyInSlope,
                .UseInSlope = UseInSlope,
                .LinkCaseToSpecificSlopeCase = LinkCaseToSpecificSlopeCase,
                .SlopeLinkCase = SlopeLinkCase,
                .UseFS_STR_Nails = UseFS_STR_Nails,
                .FS_STR_NAILS = FS_STR_NAILS,
                .UseCustomFS_DriveActive = UseCustomFS_DriveActive,
                .FS_DriveActive = FS_DriveActive,
                .UseCustomFS_DriveAtRest = UseCustomFS_DriveAtRest,
                .FS_DriveAtRest = FS_DriveAtRest,
                .HasFSslopeRequirements = HasFSslopeRequirements,
                .FS_SlopeMinRequired_0General = FS_SlopeMinRequired_0General,
                .FS_SlopeMinRequired_1Excavate = FS_SlopeMinRequired_1Excavate,
                .FS_SlopeMinRequired_2Temporary = FS_SlopeMinRequired_2Temporary,
                .FS_SlopeMinRequired_3Permanent = FS_SlopeMinRequired_3Permanent,
                .FS_SlopeMinRequired_4ExtremeEQK = FS_SlopeMinRequired_4ExtremeEQK,
                .FS_SlopeMinRequired_5ExtremeWater = FS_SlopeMinRequired_5ExtremeWater,
                .UseSoilReinf_FS = UseSoilReinf_FS,
                .FS_SteelStrip_Static = FS_SteelStrip_Static,
                .FS_SteelStrip_Eq = FS_SteelStrip_Eq,
                .FS_SteelGrid_Static = FS_SteelGrid_Static,
                .FS_SteelGrid_Eq = FS_SteelGrid_Eq,
                .FS_Geosynthetics_Static = FS_Geosynthetics_Static,
                .FS_Geosynthetics_Eq = FS_Geosynthetics_Eq,
                .UseSoilReinf_FS_GEO = UseSoilReinf_FS_GEO,
                .FS_SoilReinforcementGeo = FS_SoilReinforcementGeo,
                .FS_SoilReinforcementGeo_EQ = FS_SoilReinforcementGeo_EQ,
                .DivideRatEnd = DivideRatEnd,
                .UseFS_STR_SoinNailFacing = UseFS_STR_SoinNailFacing,
                .FS_STR_SoilNailFacing = FS_STR_SoilNailFacing,
                .FS_STR_SoilNailFacingPermanent = FS_STR_SoilNailFacingPermanent,
                .DoNotUseNetWaterMethod = DoNotUseNetWaterMethod,
                .UseSlopeFactorForTiebackShear = UseSlopeFactorForTiebackShear,
                .SlopeFactorForTiebackShear = SlopeFactorForTiebackShear,
                .IgnoreNormalTiebackAtWall = IgnoreNormalTiebackAtWall,
                .HasFSrecommendations = HasFSrecommendations,
                .FSrecommend = FSrecommend.Clone,
                .UseExtendedAASHTOdefinitions = UseExtendedAASHTOdefinitions,
                .FS_DeadLoad = FS_DeadLoad.Clone,
                .FS_LiveLoad = FS_LiveLoad.Clone,
                .FS_EQ = FS_EQ.Clone,
                .FS_CR = FS_CR.Clone,
                .FS_DW = FS_DW.Clone,
                .FS_DDRAG = FS_DDRAG.Clone,
                .FS_EH = FS_EH.Clone,
                .FS_EL = FS_EL.Clone,
                .FS_ES = FS_ES.Clone,
                .FS_EV = FS_EV.Clone,
                .FS_PS = FS_PS.Clone,
                .FS_SH = FS_SH.Clone,
                .FS_BR = FS_BR.Clone,
                .FS_CE = FS_CE.Clone,
                .FS_CT = FS_CT.Clone,
                .FS_CV = FS_CV.Clone,
                .FS_FR = FS_FR.Clone,
                .FS_Other = FS_Other.Clone,
                .FS_IM = FS_IM.Clone,
                .FS_LS = FS_LS.Clone,
                .FS_PL = FS_PL.Clone,
                .FS_SE = FS_SE.Clone,
                .FS_TG = FS_TG.Clone,
                .FS_TU = FS_TU.Clone,
                .FS_WA = FS_WA.Clone,
                .FS_WL = FS_WL.Clone,
                .FS_WS = FS_WS.Clone,
                .HasExtendedBS_6349_definitions = HasExtendedBS_6349_definitions,
                .FS_WT = FS_WT.Clone,
                .FS_WV = FS_WV.Clone,
                .FS_FA_T = FS_FA_T.Clone,
                .FS_FA_C = FS_FA_C.Clone,
                .FS_FA_L = FS_FA_L.Clone,
                .FS_FA_B = FS_FA_B.Clone,
                .FS_BT_D = FS_BT_D.Clone,
                .FS_MR = FS_MR.Clone,
                .FS_MR_E = FS_MR_E.Clone,
                .FS_TH = FS_TH.Clone,
                .FS_SNOW = FS_SNOW.Clone,
                .FS_CRANE_LL = FS_CRANE_LL.Clone,
                .FS_CRANE_DL = FS_CRANE_DL.Clone,
                .UseAccidentalCombination = UseAccidentalCombination,
                .UseCustomAccidental = UseCustomAccidental,
                .AccidentalFactor = AccidentalFactor,
                .FS_AccidentalPrimary = FS_AccidentalPrimary.Clone,
                .FS_AccidentalSecondary = FS_AccidentalSecondary.Clone,
                .HasAccidentalEC7 = HasAccidentalEC7,
                .FS_AccidentalTertiary = FS_AccidentalTertiary,
                .HasOverstress = HasOverstress,
                .Overstress = Overstress,
                .RiskBasedMethodForPileCapacity = RiskBasedMethodForPileCapacity,
                .HasAS1170Factors = HasAS1170Factors,
                .FS_AS1170_FLOORS_DISTRIBUTED = FS_AS1170_FLOORS_DISTRIBUTED.Clone,
                .FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER = FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.Clone,
                .FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT = FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.Clone,
                .FS_AS1170_ROOFS_DISTRIBUTED_OTHER = FS_AS1170_ROOFS_DISTRIBUTED_OTHER.Clone,
                .FS_AS1170_FLOORS_CONCENTRATED = FS_AS1170_FLOORS_CONCENTRATED.Clone,
                .FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC = FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.Clone,
                .FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT = FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.Clone,
                .FS_AS1170_ROOFS_CONCENTRATED_OTHER = FS_AS1170_ROOFS_CONCENTRATED_OTHER.Clone,
                .FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES = FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.Clone,
                .FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT = FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.Clone
        }
        End Function

        ''' <summary>
        ''' Returns the driving (maximum) water factor by letting each later rule override the one
        ''' before. The start is F_WaterDR, replaced by FS_WA.ValMax under the extended AASHTO set.
        ''' It is then replaced by FS_WV.ValMax under the BS 6349 set, or by the larger of the two
        ''' when both sets apply. Example: F_WaterDR 1.0, FS_WA.ValMax 1.5 and FS_WV.ValMax 1.3 with
        ''' both flags gives 1.5. coastal is only read, despite being ByRef.
        ''' </summary>
        Public Function ReturnFloodWallFactor(ByRef coastal As Boolean, Optional UseFloodAbove0 As Boolean = True) As Double
            Dim WaveFactorPass As Double = F_WaterDR
            If UseExtendedAASHTOdefinitions Then WaveFactorPass = FS_WA.ValMax
            If HasExtendedBS_6349_definitions Then
                If (UseExtendedAASHTOdefinitions) Then
                    WaveFactorPass = Math.Max(WaveFactorPass, FS_WV.ValMax)
                Else
                    WaveFactorPass = FS_WV.ValMax
                End If
            End If
            ' The flood range wins over everything above, but only when HasFloodFactor is set and
            ' the caller has not passed False. VB's And evaluates both operands here.
            If HasFloodFactor And UseFloodAbove0 Then
                ' coastal picks which flood range supplies the maximum. With the flood rule off,
                ' the flag has no effect.
                If coastal Then
                    WaveFactorPass = FS_FLOOD_COASTAL.ValMax
                Else
                    WaveFactorPass = FS_FLOOD_NONCOASTAL.ValMax
                End If
            End If
            Return WaveFactorPass
        End Function
        ''' <summary>
        ''' Mirrors ReturnFloodWallFactor for the resisting side, reading ValMin instead of ValMax
        ''' and starting from F_WaterRES. The same precedence applies: the AASHTO range first, then
        ''' the BS 6349 range, then the flood range when HasFloodFactor and UseFloodAbove0 both
        ''' hold.
        ''' </summary>
        Public Function ReturnFloodWallFactorResisting(ByRef coastal As Boolean, Optional UseFloodAbove0 As Boolean = True) As Double
            Dim WaveFactorPass As Double = F_WaterRES
            If UseExtendedAASHTOdefinitions Then WaveFactorPass = FS_WA.ValMin
            If HasExtendedBS_6349_definitions Then
                If (UseExtendedAASHTOdefinitions) Then
                    ' With both extended sets active, the larger of the two minima is kept. For
                    ' example, FS_WA.ValMin 0.9 and FS_WV.ValMin 1.0 give 1.0.
                    WaveFactorPass = Math.Max(WaveFactorPass, FS_WV.ValMin)
                Else
                    WaveFactorPass = FS_WV.ValMin
                End If
            End If
            If HasFloodFactor And UseFloodAbove0 Then
                If coastal Then
                    WaveFactorPass = FS_FLOOD_COASTAL.ValMin
                Else
                    WaveFactorPass = FS_FLOOD_NONCOASTAL.ValMin
                End If
            End If
            Return WaveFactorPass
        End Function

        ''' <summary>
        ''' Computes the same non-flood maximum as ReturnFloodWallFactor, but takes its optional
        ''' arguments in the opposite order (flood flag first, coastal second). Both default so that
        ''' a bare call returns the non-flood value.
        ''' </summary>
        Public Function ReturnWaveFactorUnfavorable(Optional ByVal UseFloodAbove0 As Boolean = False, Optional coastal As Boolean = True) As Double
            Dim WaveFactorFavorable As Double = F_WaterDR
            If UseExtendedAASHTOdefinitions Then
                WaveFactorFavorable = FS_WA.ValMax
                If HasExtendedBS_6349_definitions Then WaveFactorFavorable = Math.Max(WaveFactorFavorable, FS_WV.ValMax)
            Else
                If HasExtendedBS_6349_definitions Then WaveFactorFavorable = FS_WV.ValMax
            End If
            If UseFloodAbove0 Then
                ' Delegates to ReturnFloodWallFactor with an integer table entry that converts to
                ' the Boolean flood flag, nonzero meaning True. If the entry converts to False,
                ' the delegated call recomputes the value already held here, so the result changes
                ' only when it converts to True.
                If HasFloodFactor Then WaveFactorFavorable = ReturnFloodWallFactor(coastal, BinaryResources.GetInt(0))
            End If
            Return WaveFactorFavorable
        End Function
        ''' <summary>
        ''' Resisting counterpart of ReturnWaveFactorUnfavorable: it starts from F_WaterRES and
        ''' reads ValMin ends. It differs from ReturnFloodWallFactorResisting in one case, noted on
        ''' the BS 6349 line below.
        ''' </summary>
        Public Function ReturnWaveFactorFavorable(Optional ByVal UseFloodAbove0 As Boolean = False, Optional coastal As Boolean = True) As Double
            Dim WaveFactorUnFavorable As Double = F_WaterRES
            If UseExtendedAASHTOdefinitions Then
                WaveFactorUnFavorable = FS_WA.ValMin
                ' Under both extended sets, FS_WV.ValMin simply replaces FS_WA.ValMin rather than
                ' taking the larger. With FS_WA.ValMin 1.0 and FS_WV.ValMin 0.9 this returns 0.9,
                ' where the non-flood branch of ReturnFloodWallFactorResisting gives 1.0.
                If HasExtendedBS_6349_definitions Then WaveFactorUnFavorable = FS_WV.ValMin
            Else
                If HasExtendedBS_6349_definitions Then WaveFactorUnFavorable = FS_WV.ValMin
            End If
            If UseFloodAbove0 Then
                ' The flood path hands over to ReturnFloodWallFactorResisting. Its non-flood
                ' result then follows that method's larger-of-minima rule, not the replacement
                ' rule above.
                If HasFloodFactor Then WaveFactorUnFavorable = ReturnFloodWallFactorResisting(coastal, BinaryResources.GetInt(0))
            End If
            Return WaveFactorUnFavorable
        End Function


        ''' <summary>
        ''' Returns the backfill factor from three sources, with the last applicable one winning.
        ''' F_LP is the base, FS_EV.ValMax replaces it under the extended AASHTO set, and
        ''' F_gBackFill_Bearing replaces both when custom gravity-wall factors are on. Example: F_LP
        ''' 1.35, FS_EV.ValMax 1.5 and custom 1.2 with both flags gives 1.2.
        ''' </summary>
        Public Function ReturnBackFillFactor() As Double
            Dim res As Double

            res = F_LP
            If UseExtendedAASHTOdefinitions Then
                res = FS_EV.ValMax
            End If
            If UseCustomGravityWallFactors Then res = F_gBackFill_Bearing
            Return res
        End Function
        ''' <summary>
        ''' Same precedence as ReturnBackFillFactor, but for the wall body itself. The chain is
        ''' F_LP, then FS_DeadLoad.ValMax, then F_gWall_Bearing, and the custom value overrides the
        ''' AASHTO one whenever UseCustomGravityWallFactors is set.
        ''' </summary>
        Public Function ReturnGravityWallFactor() As Double
            Dim res As Double
            res = F_LP
            If UseExtendedAASHTOdefinitions Then
                res = FS_DeadLoad.ValMax
            End If
            If UseCustomGravityWallFactors Then res = F_gWall_Bearing
            Return res
        End Function
        ''' <summary>
        ''' Fills the ten AS 1170 ranges with maximum and minimum factors chosen by
        ''' LoadReductionCode, then scales every maximum by F_LV. The default of -1, like any value
        ''' outside 0 to 3, falls to Case Else. The parameter is ByRef but is only read.
        ''' </summary>
        Public Sub Set_AS_1170_DistributedAndConcentratedFactors(Optional ByRef LoadReductionCode As Integer = -1)
            ' This assignment stands for cases 0 to 3. Case Else assigns the flag again from a
            ' different table entry, so its final value depends on which branch ran.
            HasAS1170Factors = BinaryResources.GetInt(0)
            Select Case LoadReductionCode
                ' Case 0 gives the two floor-distributed ranges and the two roof-distributed
                ' ranges' maxima from one shared entry. The storage, concentrated and tare maxima
                ' come from a second entry. Every minimum reads the same entry.
                Case 0
                    Dim DeadLoadFloor As Double = BinaryResources.GetDouble(2)
                    Dim TemporaryDeadLoads As Double = BinaryResources.GetDouble(8)
                    FS_AS1170_FLOORS_DISTRIBUTED.SetValues(DeadLoadFloor, TemporaryDeadLoads)
                    FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

                    FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.SetValues(DeadLoadFloor, BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_DISTRIBUTED_OTHER.SetValues(DeadLoadFloor, BinaryResources.GetDouble(8))

                    FS_AS1170_FLOORS_CONCENTRATED.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

                    FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_CONCENTRATED_OTHER.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

                    FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                ' Case 1 shares one maximum among floors distributed, roofs used as floors, and
                ' domestic concentrated. A second maximum covers storage, floor concentrated and
                ' roof concentrated used as floor. Roof other and balustrades read the minimum's
                ' entry for both ends.
                Case 1
                    Dim FloorTemporaryDeadLoads As Double = BinaryResources.GetDouble(CodeTwentyTwo)
                    FS_AS1170_FLOORS_DISTRIBUTED.SetValues(FloorTemporaryDeadLoads, BinaryResources.GetDouble(8))
                    FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.SetValues(FloorTemporaryDeadLoads, BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_DISTRIBUTED_OTHER.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    FS_AS1170_FLOORS_CONCENTRATED.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.SetValues(BinaryResources.GetDouble(CodeTwentyTwo), BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_CONCENTRATED_OTHER.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                ' Case 2 matches case 1 except in two places. Floor concentrated takes the
                ' CodeTwentyTwo entry instead of entry 111, and the tare range reads its maximum
                ' through ExcavateSlopeCode.
                Case 2
                    Dim SingleTempLoad As Double = BinaryResources.GetDouble(CodeTwentyTwo)
                    FS_AS1170_FLOORS_DISTRIBUTED.SetValues(SingleTempLoad, BinaryResources.GetDouble(8))
                    FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.SetValues(SingleTempLoad, BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_DISTRIBUTED_OTHER.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    FS_AS1170_FLOORS_CONCENTRATED.SetValues(BinaryResources.GetDouble(CodeTwentyTwo), BinaryResources.GetDouble(8))
                    FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.SetValues(BinaryResources.GetDouble(CodeTwentyTwo), BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_CONCENTRATED_OTHER.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.SetValues(BinaryResources.GetDouble(ExcavateSlopeCode), BinaryResources.GetDouble(8))
                ' Case 3 uses one value for five ranges: floors distributed, roofs distributed
                ' used as floors, and the three concentrated floor-type ranges. Storage, roof
                ' other, balustrades and tare keep their own entries.
                Case 3
                    Dim value_AS1170 As Double = BinaryResources.GetDouble(5)
                    FS_AS1170_FLOORS_DISTRIBUTED.SetValues(value_AS1170, BinaryResources.GetDouble(8))
                    FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.SetValues(BinaryResources.GetDouble(111), BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.SetValues(value_AS1170, BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_DISTRIBUTED_OTHER.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                    FS_AS1170_FLOORS_CONCENTRATED.SetValues(value_AS1170, BinaryResources.GetDouble(8))
                    FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.SetValues(value_AS1170, BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.SetValues(value_AS1170, BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_CONCENTRATED_OTHER.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.SetValues(BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.SetValues(BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))
                ' Case Else derives the maxima from this case's own factors instead of table
                ' entries: F_LV for nine ranges and F_LP for the tare range. The final step below
                ' then multiplies these by F_LV again.
                Case Else

                    HasAS1170Factors = BinaryResources.GetInt(1)
                    Dim buildingLL As Double = F_LV
                    Dim deadLoadBuilding As Double = F_LP
                    FS_AS1170_FLOORS_DISTRIBUTED.SetValues(buildingLL, BinaryResources.GetDouble(8))
                    FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.SetValues(buildingLL, BinaryResources.GetDouble(8))

                    FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.SetValues(buildingLL, BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_DISTRIBUTED_OTHER.SetValues(buildingLL, BinaryResources.GetDouble(8))

                    FS_AS1170_FLOORS_CONCENTRATED.SetValues(buildingLL, BinaryResources.GetDouble(8))
                    FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.SetValues(buildingLL, BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.SetValues(buildingLL, BinaryResources.GetDouble(8))

                    FS_AS1170_ROOFS_CONCENTRATED_OTHER.SetValues(buildingLL, BinaryResources.GetDouble(8))
                    FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.SetValues(buildingLL, BinaryResources.GetDouble(8))
                    FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.SetValues(deadLoadBuilding, BinaryResources.GetDouble(8))


            End Select
            ' Runs after every branch, so each ValMax set above ends up multiplied by F_LV while
            ' every ValMin stays as set. For example, a ValMax of x becomes 1.2x when F_LV is 1.2.
            Call MultiplyAS1170_TimesFactor(F_LV)
        End Sub
        ''' <summary>
        ''' Multiplies only the ValMax end of each AS 1170 range, in place. A second call without a
        ''' fresh Set_AS_1170_DistributedAndConcentratedFactors compounds the scaling, for example
        ''' 1.2 twice gives 1.44x. multiply is ByRef but is only read.
        ''' </summary>
        Public Sub MultiplyAS1170_TimesFactor(ByRef multiply As Double)
            FS_AS1170_FLOORS_DISTRIBUTED.ValMax *= multiply
            FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.ValMax *= multiply
            FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.ValMax *= multiply
            FS_AS1170_ROOFS_DISTRIBUTED_OTHER.ValMax *= multiply
            FS_AS1170_FLOORS_CONCENTRATED.ValMax *= multiply
            FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.ValMax *= multiply
            FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.ValMax *= multiply
            FS_AS1170_ROOFS_CONCENTRATED_OTHER.ValMax *= multiply
            FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.ValMax *= multiply
            FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.ValMax *= multiply
        End Sub
        ''' <summary>
        ''' Scales the live and permanent load factors, then, through reflection, the maxima of this
        ''' case's ValueRange fields. Minima are untouched, and repeated calls multiply again on the
        ''' already scaled values.
        ''' </summary>
        Public Sub multiplyMaxLoads(ByRef multiply As Double)
            F_LV *= multiply
            F_LP *= multiply
            Call MultiplyAASHTOlValMax(multiply)
        End Sub
        ''' <summary>
        ''' Walks this type's fields by reflection and multiplies ValMax of each ValueRange instance
        ''' it visits by factor. Whichever fields the binding flags admit are scaled, so adding a
        ''' ValueRange field to the class brings it into this method without further code.
        ''' </summary>
        Public Sub MultiplyAASHTOlValMax(ByVal factor As Double)
            ' The binding flags come from a table entry and decide which fields, for example
            ' public or non-public and instance or shared, appear. GetFields returns them in no
            ' guaranteed order.
            Dim fields = Me.GetType.GetFields(BinaryResources.GetInt(AsdModeCode42))
            ' The start index and step are table values, so which entries of fields are visited
            ' depends on them and not on a fixed range.
            For i As Integer = BinaryResources.GetInt(1) To fields.Length - 1 Step BinaryResources.GetInt(0)
                Dim field = fields(i)
                ' The exact-type test skips fields declared as a subclass of ValueRange, an
                ' interface or Object, even if they hold a ValueRange.
                If Object.ReferenceEquals(field.FieldType, GetType(ValueRange)) Then
                    Dim fieldValue As Object = field.GetValue(Me)
                    ' Fields still holding Nothing are passed over, so an unassigned range causes
                    ' no exception and stays unassigned.
                    If Not fieldValue Is Nothing Then
                        ' ValueRange is a class, so GetValue returns the same object the field
                        ' refers to. The multiplication changes this case's range directly, with
                        ' no need to write it back with SetValue.
                        CType(fieldValue, ValueRange).ValMax *= factor
                    End If
                End If
            Next
        End Sub


    End Class
    ''' <summary>
    ''' Holds one factor as a pair of ends. The methods above read ValMax for driving or
    ''' unfavourable effects and ValMin for resisting or favourable ones.
    ''' </summary>
    Public Class ValueRange
        Public ValMax As Double
        Public ValMin As Double
        ''' <summary>
        ''' Returns an independent pair, so SoilCodeCase.Clone can give each copy ranges that later
        ''' scaling cannot share.
        ''' </summary>
        Public Function Clone() As ValueRange
            Return New ValueRange() With {.ValMax = ValMax, .ValMin = ValMin}
        End Function
        ''' <summary>
        ''' Overwrites both ends at once. Nothing checks that vMax is not below vMin. The ByRef
        ''' arguments are only read.
        ''' </summary>
        Public Sub SetValues(ByRef vMax As Double, ByRef vMin As Double)
            ValMax = vMax
            ValMin = vMin
        End Sub

        ''' <summary>
        ''' Rounds each end to a digit count from the table and joins them with a decoded separator.
        ''' Math.Round defaults to rounding half to even, and &amp; formats the Doubles with the
        ''' current culture. Passing Nothing for x throws a NullReferenceException.
        ''' </summary>
        Public Shared Function ReturnAASHTOfactorString(ByRef x As ValueRange) As String
            Return Math.Round(x.ValMax, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63049) & Math.Round(x.ValMin, BinaryResources.GetInt(2))
        End Function
        ''' <summary>
        ''' Instance form of ReturnAASHTOfactorString: the same rounding, applied to this object's
        ''' own ends.
        ''' </summary>
        Public Function ReturnAASHTOfactorStringBase() As String
            Return Math.Round(Me.ValMax, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58099) & Math.Round(Me.ValMin, BinaryResources.GetInt(2))
        End Function

    End Class
    ''' <summary>
    ''' Groups optional safety-factor requirements, each an FsOption pairing an on/off flag with a
    ''' value. The constructor creates every slot so that Clone and callers can read them without
    ''' checking for Nothing.
    ''' </summary>
    Public Class FsRequirements
        Public FS_toe As FsOption
        Public FS_toe_Length As FsOption
        Public FS_toe_Rotation As FsOption
        Public FS_toe_Passive As FsOption
        Public FS_toe_Cantilever As FsOption
        Public FS_toe_Cantilever_Copy As FsOption
        Public FS_toe_Circular As FsOption


        ''' <summary>
        ''' In a VB declaration with several names before one As clause, every name gets that type,
        ''' so all four are FsOption.
        ''' </summary>
        Public FS_Basal, FS_Basal_Prandtl, FS_Basal_PrandtlCN, FS_Basal_Circular As FsOption
        Public FS_HYD As FsOption

        ''' <summary>
        ''' Every field gets its own FsOption instance. FS_toe_Cantilever_Copy is a separate object,
        ''' not a second reference to FS_toe_Cantilever.
        ''' </summary>
        Sub New()
            FS_toe = New FsOption
            FS_toe_Length = New FsOption
            FS_toe_Rotation = New FsOption
            FS_toe_Passive = New FsOption
            FS_toe_Cantilever = New FsOption
            FS_toe_Cantilever_Copy = New FsOption
            FS_toe_Circular = New FsOption
            FS_Basal = New FsOption
            FS_Basal_Prandtl = New FsOption

            FS_Basal_PrandtlCN = New FsOption
            FS_Basal_Circular = New FsOption
            FS_HYD = New FsOption
        End Sub
        ''' <summary>
        ''' Deep-copies each slot through FsOption.Clone. If a slot is set to Nothing after
        ''' construction, this call throws a NullReferenceException.
        ''' </summary>
        Public Function Clone() As FsRequirements
            Return New FsRequirements With {.FS_toe = FS_toe.Clone, .FS_toe_Length = FS_toe_Length.Clone, .FS_toe_Rotation = FS_toe_Rotation.Clone, .FS_toe_Passive = FS_toe_Passive.Clone, .FS_toe_Cantilever = FS_toe_Cantilever.Clone, .FS_toe_Cantilever_Copy = FS_toe_Cantilever_Copy.Clone, .FS_toe_Circular = FS_toe_Circular.Clone, .FS_Basal = FS_Basal.Clone, .FS_Basal_Prandtl = FS_Basal_Prandtl.Clone, .FS_Basal_PrandtlCN = FS_Basal_PrandtlCN.Clone, .FS_Basal_Circular = FS_Basal_Circular.Clone, .FS_HYD = FS_HYD.Clone}
        End Function
    End Class
    ''' <summary>
    ''' Carries the same slots as FsRequirements minus the two cantilever ones. As a separate class
    ''' it cannot be assigned where an FsRequirements is expected.
    ''' </summary>
    Public Class FactorSetBasic
        Public FS_toe As FsOption
        Public FS_toe_Length As FsOption
        Public FS_toe_Rotation As FsOption
        Public FS_toe_Passive As FsOption
        Public FS_toe_Circular As FsOption

        ''' <summary>
        ''' As in FsRequirements, all four names share the single As FsOption type.
        ''' </summary>
        Public FS_Basal, FS_Basal_Prandtl, FS_Basal_PrandtlCN, FS_Basal_Circular As FsOption
        Public FS_HYD As FsOption
        ''' <summary>
        ''' Creates every slot up front, which Clone depends on, since it calls Clone on each one.
        ''' </summary>
        Sub New()
            FS_toe = New FsOption
            FS_toe_Length = New FsOption
            FS_toe_Rotation = New FsOption
            FS_toe_Passive = New FsOption
            FS_toe_Circular = New FsOption
            FS_Basal = New FsOption
            FS_Basal_Prandtl = New FsOption
            FS_Basal_PrandtlCN = New FsOption
            FS_Basal_Circular = New FsOption
            FS_HYD = New FsOption
        End Sub
        ''' <summary>
        ''' Copies each of the ten slots through FsOption.Clone, so changes to the copy do not reach
        ''' this set.
        ''' </summary>
        Public Function Clone() As FactorSetBasic
            Return New FactorSetBasic With {
                .FS_toe = FS_toe.Clone, .FS_toe_Length = FS_toe_Length.Clone,
                .FS_toe_Rotation = FS_toe_Rotation.Clone,
                .FS_toe_Passive = FS_toe_Passive.Clone, .FS_toe_Circular = FS_toe_Circular.Clone,
                .FS_Basal = FS_Basal.Clone, .FS_Basal_Prandtl = FS_Basal_Prandtl.Clone,
                .FS_Basal_PrandtlCN = FS_Basal_PrandtlCN.Clone,
                .FS_Basal_Circular = FS_Basal_Circular.Clone, .FS_HYD = FS_HYD.Clone
    }
        End Function
    End Class

    ''' <summary>
    ''' A requirement toggle and its value. A new instance starts with Enabled False and Value 0,
    ''' the language defaults.
    ''' </summary>
    Public Class FsOption
        Public Enabled As Boolean
        Public Value As Double
        Public Function Clone() As FsOption
            ' Both members are value types, so the new option shares nothing with this one.
            Return New FsOption With {.Enabled = Enabled, .Value = Value}
        End Function
    End Class
    Partial Public Class GeneralCodeMode
        Public name As String
        Public ModeIndexC As Integer
        Public Depth As Integer
        Public Locked As Boolean
        Public Hollow As Boolean
        ''' <summary>
        ''' Array fields start as Nothing until assigned. Code indexing ModeValuesO or Labels must
        ''' allocate them first.
        ''' </summary>
        Public ModeValuesO() As Double
        Public Labels() As String
        ''' <summary>
        ''' Unassigned Double fields default to 0, so MinValue and MaxValue both read 0 until set.
        ''' </summary>
        Public MinValue As Double
        Public MaxValue As Double
        Public Active As Boolean
        Public FS_TiebackSTR As Double
        Public ModeValueT As Double

        ''' <summary>
        ''' Compile-time Integer constants, substituted into callers when those are compiled.
        ''' Changing a value therefore needs every dependent assembly rebuilt to take effect.
        ''' </summary>
        Public Const CodeValue0 As Integer = 0
        Public Const CodeValue1 As Integer = 1
        Public Const CodeValue2 As Integer = 2
        Public Const SlotCount As Integer = 3
        Public Const CodeValue4 As Integer = 4
        Public Const CodeValue5 As Integer = 5
        Public Const CodeValue6 As Integer = 6
        Public Const CodeValue7 As Integer = 7
        Public Const CodeValue8 As Integer = 8
        Public Const CodeValue9 As Integer = 9
        Public Const StiffnessCodeLow As Integer = 10
        Public Const ReferenceDepth As Integer = 11
        Public Const DefaultDepth As Integer = 12
        Public Const CodeValue13 As Integer = 13
        Public Const CodeValue14 As Integer = 14
        Public Const CodeValue15 As Integer = 15
        Public Const CodeValue16 As Integer = 16
        Public Const CodeValue17 As Integer = 17
        Public Const TiebackLimit As Integer = 18
        ''' <summary>
        ''' The sequence continues at 20 after TiebackLimit at 18. No constant here has the value
        ''' 19.
        ''' </summary>
        Public Const CodeValue20 As Integer = 20
        Public Const CodeValue21 As Integer = 21
        Public Const CodeValue22 As Integer = 22

    End Class


End Module
