Option Strict Off
Option Explicit On

Imports System.Math

Partial Module SoilCodeDefaults

	''' <summary>
	''' Lookup key passed to BinaryResources by the SERVICE case for both F_QskinNails and
	''' FS_STR_NAILS, so those two fields read the same stored value; the other cases use keys 4180
	''' and 9 for them instead.
	''' </summary>
	Public Const BearingFactorCode As Integer = 11
	''' <summary>
	''' This one key feeds three reads: the argument to ResetCases, GeneralCodeMode, and the index
	''' of the last case filled in Set_Default_CALTRANS_2012, so changing it moves all three
	''' together.
	''' </summary>
	Public Const ExcavateCaseCode As Integer = 15
	''' <summary>
	''' Used only for F_LV of the last case filled below; the other cases read keys 9, 629 or 897
	''' for that factor.
	''' </summary>
	Public Const CodeSeventeen As Integer = 17

	'DEFAULT Values for CALTRANS 2012

	Public Sub Set_Default_CALTRANS_2012(ByRef exc As SoilCodeSet)


		' Every count, index, flag and factor this routine sets is read from BinaryResources
		' through integer arguments (GetInt for counts, indexes and flags, GetDouble for factors),
		' so editing a default means changing the argument or the stored resource, not a literal
		' here.
		Dim STR_FacLateral As PileResistanceFactors

		' Built here but used only once, after the pile-resistance table has been sized, to fill
		' that table with its default service values.
		STR_FacLateral = New PileResistanceFactors(BinaryResources.GetInt(1))
		'Resistance Factors


		Dim iService As Integer

		' Header settings are written before any exc.Cases(...) is touched, because every case
		' block below indexes into the case collection that ResetCases sets up.
		With exc

			' Must stay first. The five With exc.Cases(iService) blocks below depend on the
			' collection this call prepares, and its argument uses the same key (ExcavateCaseCode)
			' as the last case index.
			.ResetCases(BinaryResources.GetInt(ExcavateCaseCode))

			' CBool maps any nonzero integer to True and zero to False. The same conversion turns
			' every Boolean default in this routine into an integer resource.
			.HasGeneralCodeMode = CBool(BinaryResources.GetInt(0))
			.GeneralCodeMode = BinaryResources.GetInt(ExcavateCaseCode)

			.Name = "CALTRANS 2012"

			' The table is sized before SetDefaultServiceUSA receives .PileResistanceCases.
			' Reversing the two calls would hand over the array before it has its new dimensions.
			.RedimPileResistanceCases(BinaryResources.GetInt(3), BinaryResources.GetInt(3))
			STR_FacLateral.SetDefaultServiceUSA(.PileResistanceCases)

		End With


		' Written on exc directly, outside the With block, after the header and pile-resistance
		' table are set.
		exc.IsActive6 = CBool(BinaryResources.GetInt(0))
		'SERVICE********************************************************************************

		iService = BinaryResources.GetInt(1)
		' iService is reused for every case. Each block first reloads it from BinaryResources, so
		' the With block and the MSE and gravity-wall lines that follow each End With all target
		' the case just chosen.
		With exc.Cases(iService)
			.Name = "SERVICE"
			.Description = "Normal Excav. Service"
			' In this case every factor from F_C through F_DriveEarth reads key 9 and shares one
			' value. The later cases keep that pattern except where another key appears, such as
			' F_EQ (8), F_LV (629), F_ANCH_P (845) and F_DriveEarth (897).
			.F_C = BinaryResources.GetDouble(9)
			.F_Fr = BinaryResources.GetDouble(9)
			.F_Su = BinaryResources.GetDouble(9)
			.F_EQ = BinaryResources.GetDouble(9)
			.F_LP = BinaryResources.GetDouble(9)
			.F_LV = BinaryResources.GetDouble(9)
			.F_ANCH_P = BinaryResources.GetDouble(9)
			.F_ANCH_T = BinaryResources.GetDouble(9)
			.F_Wall = BinaryResources.GetDouble(9)
			.F_gDSTAB = BinaryResources.GetDouble(9)
			.F_gSTAB = BinaryResources.GetDouble(9)
			.F_RES = BinaryResources.GetDouble(9)
			.F_WaterDR = BinaryResources.GetDouble(9)
			.F_WaterRES = BinaryResources.GetDouble(9)
			.F_HYDgDST = BinaryResources.GetDouble(9)
			.F_HYDgSTAB = BinaryResources.GetDouble(9)
			.F_DriveEarth = BinaryResources.GetDouble(9)
			.UseGlobalMultiplierInParatie = CBool(BinaryResources.GetInt(1)) 'STATIC
			.F_LPfavor = BinaryResources.GetDouble(9)
			.F_LVfavor = BinaryResources.GetDouble(9)
			'True depende solo dal valore di mu, il recupero a spinta passiva lo faccio in ogni caso (Service, STATIC, DYNAMIC)
			.UseWallFS = CBool(BinaryResources.GetInt(1))
			' IsService reads key 0 here, while the TEMPORARY, PERMANENT and the two remaining
			' cases all read key 1 for it.
			.AllowFSgeoUSER = CBool(BinaryResources.GetInt(0))
			.IsService = CBool(BinaryResources.GetInt(0))
			'Nails
			.F_Qskin = BinaryResources.GetDouble(9)
			' Nail skin factors here use BearingFactorCode and key 239; the other four cases all
			' use keys 4180 and 4181 instead.
			.F_QskinNails = BinaryResources.GetDouble(BearingFactorCode)
			.F_QskinNailsTests = BinaryResources.GetDouble(239)
			.F_CnailM = BinaryResources.GetDouble(9)
			.F_FrNailM = BinaryResources.GetDouble(9)
			.F_SuNailM = BinaryResources.GetDouble(9)

			.F_PL = BinaryResources.GetDouble(9)
			.F_EksB = BinaryResources.GetDouble(9)
			'Pile Load combination
			.RcombPiles = BinaryResources.GetInt(1) 'STATIC
			' RcombPiles and RcombHelical read the same keys (1 and 3) in all five cases, so the
			' pile load combination defaults do not vary by case.
			.RcombHelical = BinaryResources.GetInt(3)
			.F_Slope = BinaryResources.GetDouble(9)

			' F_Bearing and F_BearingMSE read key 9 here; the other four cases read 4182 and 2747.
			' Key 2747 is also what this case uses for FS_SlopeMinRequired_3Permanent.
			.F_Bearing = BinaryResources.GetDouble(9)
			.F_Sliding = BinaryResources.GetDouble(9)
			.F_BearingMSE = BinaryResources.GetDouble(9)


			.UseOnlyInSlope = CBool(BinaryResources.GetInt(1))
			' UseInSlope and UseFS_STR_Nails read key 0 only in this case; the other cases read
			' key 1 for both.
			.UseInSlope = CBool(BinaryResources.GetInt(0))
			.UseFS_STR_Nails = CBool(BinaryResources.GetInt(0))
			.FS_STR_NAILS = BinaryResources.GetDouble(BearingFactorCode)
			' Each custom-FS flag is paired with its value on the next line. Here both flags use
			' key 1 with values from key 9, whereas the other cases use key 0 with values from
			' keys 83 and 897.
			.UseCustomFS_DriveActive = CBool(BinaryResources.GetInt(1))
			.FS_DriveActive = BinaryResources.GetDouble(9)
			.UseCustomFS_DriveAtRest = CBool(BinaryResources.GetInt(1))
			.FS_DriveAtRest = BinaryResources.GetDouble(9)
			.LinkCaseToSpecificSlopeCase = CBool(BinaryResources.GetInt(1))
			.SlopeLinkCase = BinaryResources.GetInt(1)
			' Slope requirements are switched by key 0 here and key 1 elsewhere. The five category
			' minimums below use different keys in this case, while every other case reads key 3
			' for all five and key 9 for the general one.
			.HasFSslopeRequirements = CBool(BinaryResources.GetInt(0))
			.FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
			.FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(ExcavateSlopeCode)
			' The number of decimals is itself read from resources. Math.Round rounds half to
			' even, so for example Round(2.125, 2) gives 2.12, not 2.13.
			.FS_SlopeMinRequired_2Temporary = Round(BinaryResources.GetDouble(447), BinaryResources.GetInt(2))
			.FS_SlopeMinRequired_3Permanent = Round(BinaryResources.GetDouble(2747), BinaryResources.GetInt(2))
			' Both extreme categories read key 102 and therefore share one minimum in this case.
			.FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(102)
			.FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(102)
			.DivideRatEnd = CBool(BinaryResources.GetInt(1))
			' The soil nail facing settings (897, flag 0, 83) are identical in all five cases.
			.FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
			.UseFS_STR_SoinNailFacing = CBool(BinaryResources.GetInt(0))
			.FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

		End With
		' Runs on the case after its With block is complete. The four gravity-wall assignments
		' come after it, so they are the final values of those fields for this case.
		Set_MSE_DefaultParameters(exc.Cases(iService), CBool(BinaryResources.GetInt(0)))
		' Only this case reads key 1 for the custom gravity-wall flag; the other four read key 0
		' and take their wall factors from CodeFifty, 247, 897 and 9.
		exc.Cases(iService).UseCustomGravityWallFactors = CBool(BinaryResources.GetInt(1))
		exc.Cases(iService).F_gWall_Bearing = BinaryResources.GetDouble(9)
		exc.Cases(iService).F_gWall_Sliding = BinaryResources.GetDouble(9)
		exc.Cases(iService).F_gBackFill_Bearing = BinaryResources.GetDouble(9)
		exc.Cases(iService).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

		'TEMPORARY***************************************************************************************************************
		iService = BinaryResources.GetInt(0)
		With exc.Cases(iService)

			.Name = "TEMPORARY"
			.Description = "Normal Excav. Temporary"
			.F_C = BinaryResources.GetDouble(9)
			.F_Fr = BinaryResources.GetDouble(9)
			.F_Su = BinaryResources.GetDouble(9)
			' TEMPORARY differs from SERVICE in the load factors F_EQ, F_LV, F_ANCH_P,
			' F_DriveEarth, F_LPfavor and F_LVfavor, which read keys 8, 629, 845, 897, 247 and 8.
			.F_EQ = BinaryResources.GetDouble(8)
			.F_LP = BinaryResources.GetDouble(9)
			.F_LV = BinaryResources.GetDouble(629)
			.F_ANCH_P = BinaryResources.GetDouble(845)
			.F_ANCH_T = BinaryResources.GetDouble(9)
			.F_Wall = BinaryResources.GetDouble(9)
			.F_gDSTAB = BinaryResources.GetDouble(9)
			.F_gSTAB = BinaryResources.GetDouble(9)
			.F_RES = BinaryResources.GetDouble(9)
			.F_WaterDR = BinaryResources.GetDouble(9)
			.F_WaterRES = BinaryResources.GetDouble(9)
			.F_HYDgDST = BinaryResources.GetDouble(9)
			.F_HYDgSTAB = BinaryResources.GetDouble(9)
			.F_DriveEarth = BinaryResources.GetDouble(897)
			.UseGlobalMultiplierInParatie = CBool(BinaryResources.GetInt(1))
			' Only TEMPORARY reads key 247 for F_LPfavor. PERMANENT is otherwise identical to this
			' case except that it reads key 897 for F_LP.
			.F_LPfavor = BinaryResources.GetDouble(247)
			.F_LVfavor = BinaryResources.GetDouble(8)
			'True depende solo dal valore di mu, il recupero a spinta passiva lo faccio in ogni caso (Service, STATIC, DYNAMIC)
			.UseWallFS = CBool(BinaryResources.GetInt(1))
			.AllowFSgeoUSER = CBool(BinaryResources.GetInt(0))
			.IsService = CBool(BinaryResources.GetInt(1))
			'Nails
			.F_Qskin = BinaryResources.GetDouble(9)
			.F_QskinNails = BinaryResources.GetDouble(4180)
			.F_QskinNailsTests = BinaryResources.GetDouble(4181)
			.F_CnailM = BinaryResources.GetDouble(9)
			.F_FrNailM = BinaryResources.GetDouble(9)
			.F_SuNailM = BinaryResources.GetDouble(9)

			.F_PL = BinaryResources.GetDouble(9)
			.F_EksB = BinaryResources.GetDouble(9)
			'Pile Load combination
			.RcombPiles = BinaryResources.GetInt(1) 'STATIC
			.RcombHelical = BinaryResources.GetInt(3)
			.F_Slope = BinaryResources.GetDouble(9)

			' From here on, this case and the remaining three share the same bearing, slope and
			' nail settings key for key.
			.F_Bearing = BinaryResources.GetDouble(4182)
			.F_Sliding = BinaryResources.GetDouble(9)
			.F_BearingMSE = BinaryResources.GetDouble(2747)


			.UseOnlyInSlope = CBool(BinaryResources.GetInt(1))
			.UseInSlope = CBool(BinaryResources.GetInt(1))
			.UseFS_STR_Nails = CBool(BinaryResources.GetInt(1))
			.FS_STR_NAILS = BinaryResources.GetDouble(9)
			.UseCustomFS_DriveActive = CBool(BinaryResources.GetInt(0))
			.FS_DriveActive = BinaryResources.GetDouble(83)
			.UseCustomFS_DriveAtRest = CBool(BinaryResources.GetInt(0))
			.FS_DriveAtRest = BinaryResources.GetDouble(897)
			.LinkCaseToSpecificSlopeCase = CBool(BinaryResources.GetInt(1))
			.SlopeLinkCase = BinaryResources.GetInt(1)
			' Slope requirements are on, and all five category minimums read key 3, so they share
			' one value regardless of category.
			.HasFSslopeRequirements = CBool(BinaryResources.GetInt(1))
			.FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
			.FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
			.DivideRatEnd = CBool(BinaryResources.GetInt(1))
			.FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
			.UseFS_STR_SoinNailFacing = CBool(BinaryResources.GetInt(0))
			.FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

		End With
		Set_MSE_DefaultParameters(exc.Cases(iService), CBool(BinaryResources.GetInt(0)))
		exc.Cases(iService).UseCustomGravityWallFactors = CBool(BinaryResources.GetInt(0))
		' The wall-bearing factor uses CodeFifty in this case and the three that follow.
		exc.Cases(iService).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
		exc.Cases(iService).F_gWall_Sliding = BinaryResources.GetDouble(247)
		exc.Cases(iService).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
		exc.Cases(iService).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

		'PERMANENTE-STATIC***************************************************************************************************************
		iService = BinaryResources.GetInt(3)
		With exc.Cases(iService)

			.Name = "PERMANENT"
			.Description = "Normal Excav. Permanent"
			.F_C = BinaryResources.GetDouble(9)
			.F_Fr = BinaryResources.GetDouble(9)
			.F_Su = BinaryResources.GetDouble(9)
			.F_EQ = BinaryResources.GetDouble(8)
			.F_LP = BinaryResources.GetDouble(897)
			.F_LV = BinaryResources.GetDouble(629)
			.F_ANCH_P = BinaryResources.GetDouble(845)
			.F_ANCH_T = BinaryResources.GetDouble(9)
			.F_Wall = BinaryResources.GetDouble(9)
			.F_gDSTAB = BinaryResources.GetDouble(9)
			.F_gSTAB = BinaryResources.GetDouble(9)
			.F_RES = BinaryResources.GetDouble(9)
			.F_WaterDR = BinaryResources.GetDouble(9)
			.F_WaterRES = BinaryResources.GetDouble(9)
			.F_HYDgDST = BinaryResources.GetDouble(9)
			.F_HYDgSTAB = BinaryResources.GetDouble(9)
			.F_DriveEarth = BinaryResources.GetDouble(897)
			.UseGlobalMultiplierInParatie = CBool(BinaryResources.GetInt(1))
			.F_LPfavor = BinaryResources.GetDouble(9)
			.F_LVfavor = BinaryResources.GetDouble(8)
			'True depende solo dal valore di mu, il recupero a spinta passiva lo faccio in ogni caso (Service, STATIC, DYNAMIC)
			.UseWallFS = CBool(BinaryResources.GetInt(1))
			.AllowFSgeoUSER = CBool(BinaryResources.GetInt(0))
			.IsService = CBool(BinaryResources.GetInt(1))
			'Nails
			.F_Qskin = BinaryResources.GetDouble(9)
			.F_QskinNails = BinaryResources.GetDouble(4180)
			.F_QskinNailsTests = BinaryResources.GetDouble(4181)
			.F_CnailM = BinaryResources.GetDouble(9)
			.F_FrNailM = BinaryResources.GetDouble(9)
			.F_SuNailM = BinaryResources.GetDouble(9)

			.F_PL = BinaryResources.GetDouble(9)
			.F_EksB = BinaryResources.GetDouble(9)
			'Pile Load combination
			.RcombPiles = BinaryResources.GetInt(1) 'STATIC
			.RcombHelical = BinaryResources.GetInt(3)
			.F_Slope = BinaryResources.GetDouble(9)

			.F_Bearing = BinaryResources.GetDouble(4182)
			.F_Sliding = BinaryResources.GetDouble(9)
			.F_BearingMSE = BinaryResources.GetDouble(2747)


			.UseOnlyInSlope = CBool(BinaryResources.GetInt(1))
			.UseInSlope = CBool(BinaryResources.GetInt(1))
			.UseFS_STR_Nails = CBool(BinaryResources.GetInt(1))
			.FS_STR_NAILS = BinaryResources.GetDouble(9)
			.UseCustomFS_DriveActive = CBool(BinaryResources.GetInt(0))
			.FS_DriveActive = BinaryResources.GetDouble(83)
			.UseCustomFS_DriveAtRest = CBool(BinaryResources.GetInt(0))
			.FS_DriveAtRest = BinaryResources.GetDouble(897)
			.LinkCaseToSpecificSlopeCase = CBool(BinaryResources.GetInt(1))
			.SlopeLinkCase = BinaryResources.GetInt(1)
			.HasFSslopeRequirements = CBool(BinaryResources.GetInt(1))
			.FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
			.FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
			.DivideRatEnd = CBool(BinaryResources.GetInt(1))
			.FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
			.UseFS_STR_SoinNailFacing = CBool(BinaryResources.GetInt(0))
			.FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

		End With
		Set_MSE_DefaultParameters(exc.Cases(iService), CBool(BinaryResources.GetInt(0)))
		exc.Cases(iService).UseCustomGravityWallFactors = CBool(BinaryResources.GetInt(0))
		exc.Cases(iService).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
		exc.Cases(iService).F_gWall_Sliding = BinaryResources.GetDouble(247)
		exc.Cases(iService).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
		exc.Cases(iService).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

		' This case matches PERMANENT key for key except F_LV, which reads 897 instead of 629.
		iService = BinaryResources.GetInt(2)
		With exc.Cases(iService)

			' Name and Description come from TextDecoder.Decode here and in the last case, rather
			' than from literals as in the first three cases.
			.Name = TextDecoder.Decode("", 60948)
			.Description = TextDecoder.Decode("", 61446)
			.F_C = BinaryResources.GetDouble(9)
			.F_Fr = BinaryResources.GetDouble(9)
			.F_Su = BinaryResources.GetDouble(9)
			.F_EQ = BinaryResources.GetDouble(8)
			.F_LP = BinaryResources.GetDouble(897)
			.F_LV = BinaryResources.GetDouble(897)
			.F_ANCH_P = BinaryResources.GetDouble(845)
			.F_ANCH_T = BinaryResources.GetDouble(9)
			.F_Wall = BinaryResources.GetDouble(9)
			.F_gDSTAB = BinaryResources.GetDouble(9)
			.F_gSTAB = BinaryResources.GetDouble(9)
			.F_RES = BinaryResources.GetDouble(9)
			.F_WaterDR = BinaryResources.GetDouble(9)
			.F_WaterRES = BinaryResources.GetDouble(9)
			.F_HYDgDST = BinaryResources.GetDouble(9)
			.F_HYDgSTAB = BinaryResources.GetDouble(9)
			.F_DriveEarth = BinaryResources.GetDouble(897)
			.UseGlobalMultiplierInParatie = CBool(BinaryResources.GetInt(1))
			.F_LPfavor = BinaryResources.GetDouble(9)
			.F_LVfavor = BinaryResources.GetDouble(8)
			.UseWallFS = CBool(BinaryResources.GetInt(1))
			.AllowFSgeoUSER = CBool(BinaryResources.GetInt(0))
			.IsService = CBool(BinaryResources.GetInt(1))
			'Nails
			.F_Qskin = BinaryResources.GetDouble(9)
			.F_QskinNails = BinaryResources.GetDouble(4180)
			.F_QskinNailsTests = BinaryResources.GetDouble(4181)
			.F_CnailM = BinaryResources.GetDouble(9)
			.F_FrNailM = BinaryResources.GetDouble(9)
			.F_SuNailM = BinaryResources.GetDouble(9)

			.F_PL = BinaryResources.GetDouble(9)
			.F_EksB = BinaryResources.GetDouble(9)
			.FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
			'Pile Load combination
			.RcombPiles = BinaryResources.GetInt(1)
			.RcombHelical = BinaryResources.GetInt(3)
			.F_Slope = BinaryResources.GetDouble(9)

			.F_Bearing = BinaryResources.GetDouble(4182)
			.F_Sliding = BinaryResources.GetDouble(9)
			.F_BearingMSE = BinaryResources.GetDouble(2747)


			.UseOnlyInSlope = CBool(BinaryResources.GetInt(1))
			.UseInSlope = CBool(BinaryResources.GetInt(1))
			.UseFS_STR_Nails = CBool(BinaryResources.GetInt(1))
			.FS_STR_NAILS = BinaryResources.GetDouble(9)
			.UseCustomFS_DriveActive = CBool(BinaryResources.GetInt(0))
			.FS_DriveActive = BinaryResources.GetDouble(83)
			.UseCustomFS_DriveAtRest = CBool(BinaryResources.GetInt(0))
			.FS_DriveAtRest = BinaryResources.GetDouble(897)
			.LinkCaseToSpecificSlopeCase = CBool(BinaryResources.GetInt(1))
			.SlopeLinkCase = BinaryResources.GetInt(1)
			.HasFSslopeRequirements = CBool(BinaryResources.GetInt(1))
			.FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
			.FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
			.DivideRatEnd = CBool(BinaryResources.GetInt(1))
			.FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
			.UseFS_STR_SoinNailFacing = CBool(BinaryResources.GetInt(0))
			.FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

		End With
		Set_MSE_DefaultParameters(exc.Cases(iService), CBool(BinaryResources.GetInt(0)))
		exc.Cases(iService).UseCustomGravityWallFactors = CBool(BinaryResources.GetInt(0))
		exc.Cases(iService).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
		exc.Cases(iService).F_gWall_Sliding = BinaryResources.GetDouble(247)
		exc.Cases(iService).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
		exc.Cases(iService).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

		' Read with ExcavateCaseCode, the same key given to ResetCases and GeneralCodeMode. The
		' case differs from the previous one only in F_EQ (key 9 instead of 8) and F_LV
		' (CodeSeventeen instead of 897).
		iService = BinaryResources.GetInt(ExcavateCaseCode)
		With exc.Cases(iService)

			.Name = TextDecoder.Decode("", 62536)
			.Description = TextDecoder.Decode("", 60076)
			.F_C = BinaryResources.GetDouble(9)
			.F_Fr = BinaryResources.GetDouble(9)
			.F_Su = BinaryResources.GetDouble(9)
			.F_EQ = BinaryResources.GetDouble(9)
			.F_LP = BinaryResources.GetDouble(897)
			.F_LV = BinaryResources.GetDouble(CodeSeventeen)
			.F_ANCH_P = BinaryResources.GetDouble(845)
			.F_ANCH_T = BinaryResources.GetDouble(9)
			.F_Wall = BinaryResources.GetDouble(9)
			.F_gDSTAB = BinaryResources.GetDouble(9)
			.F_gSTAB = BinaryResources.GetDouble(9)
			.F_RES = BinaryResources.GetDouble(9)
			.F_WaterDR = BinaryResources.GetDouble(9)
			.F_WaterRES = BinaryResources.GetDouble(9)
			.F_HYDgDST = BinaryResources.GetDouble(9)
			.F_HYDgSTAB = BinaryResources.GetDouble(9)
			.F_DriveEarth = BinaryResources.GetDouble(897)
			.UseGlobalMultiplierInParatie = CBool(BinaryResources.GetInt(1))
			.F_LPfavor = BinaryResources.GetDouble(9)
			.F_LVfavor = BinaryResources.GetDouble(8)
			.UseWallFS = CBool(BinaryResources.GetInt(1))
			.AllowFSgeoUSER = CBool(BinaryResources.GetInt(0))
			.IsService = CBool(BinaryResources.GetInt(1))
			'Nails
			.F_Qskin = BinaryResources.GetDouble(9)
			.F_QskinNails = BinaryResources.GetDouble(4180)
			.F_QskinNailsTests = BinaryResources.GetDouble(4181)
			.F_CnailM = BinaryResources.GetDouble(9)
			.F_FrNailM = BinaryResources.GetDouble(9)
			.F_SuNailM = BinaryResources.GetDouble(9)

			.F_PL = BinaryResources.GetDouble(9)
			.F_EksB = BinaryResources.GetDouble(9)
			'Pile Load combination
			.RcombPiles = BinaryResources.GetInt(1)
			.RcombHelical = BinaryResources.GetInt(3)
			.F_Slope = BinaryResources.GetDouble(9)

			.F_Bearing = BinaryResources.GetDouble(4182)
			.F_Sliding = BinaryResources.GetDouble(9)
			.F_BearingMSE = BinaryResources.GetDouble(2747)


			.UseOnlyInSlope = CBool(BinaryResources.GetInt(1))
			.UseInSlope = CBool(BinaryResources.GetInt(1))
			.UseFS_STR_Nails = CBool(BinaryResources.GetInt(1))
			.FS_STR_NAILS = BinaryResources.GetDouble(9)
			.UseCustomFS_DriveActive = CBool(BinaryResources.GetInt(0))
			.FS_DriveActive = BinaryResources.GetDouble(83)
			.UseCustomFS_DriveAtRest = CBool(BinaryResources.GetInt(0))
			.FS_DriveAtRest = BinaryResources.GetDouble(897)
			.LinkCaseToSpecificSlopeCase = CBool(BinaryResources.GetInt(1))
			.SlopeLinkCase = BinaryResources.GetInt(1)
			.HasFSslopeRequirements = CBool(BinaryResources.GetInt(1))
			.FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)
			.FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
			.FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)
			.DivideRatEnd = CBool(BinaryResources.GetInt(1))
			.FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
			.UseFS_STR_SoinNailFacing = CBool(BinaryResources.GetInt(0))
			.FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

		End With
		Set_MSE_DefaultParameters(exc.Cases(iService), CBool(BinaryResources.GetInt(0)))
		exc.Cases(iService).UseCustomGravityWallFactors = CBool(BinaryResources.GetInt(0))
		exc.Cases(iService).F_gWall_Bearing = BinaryResources.GetDouble(CodeFifty)
		exc.Cases(iService).F_gWall_Sliding = BinaryResources.GetDouble(247)
		exc.Cases(iService).F_gBackFill_Bearing = BinaryResources.GetDouble(897)
		exc.Cases(iService).F_gBackFill_Sliding = BinaryResources.GetDouble(9)

	End Sub
End Module
