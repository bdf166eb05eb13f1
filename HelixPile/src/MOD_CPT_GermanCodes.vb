Option Explicit On

Imports System.Math
Module MOD_CPT_GermanCodes
	''' <summary>
	''' Side friction and base resistance from the German guideline tables. Routines ending in _Kpa
	''' work in kPa throughout. The others take input in the project's unit system and return in it.
	''' </summary>
	Public Class CPT_GermanCode
		Sub New()

		End Sub

		''' <summary>
		''' German pile design guidelines
		''' integrating pile design into FHWAs cvee program - cooperative agreement # 69A3552048102
		''' </summary>
		''' <param name="PileInstallMethod">1-bored;2-dpis</param>
		''' <param name="qc">cone resistance</param>
		''' <param name="IsClay">true if clay; false for sand</param>
		''' <param name="percentile">value between 0-100</param>
		''' <returns>skin friction fs</returns>
		Public Shared Function Return_fs(ByRef PileInstallMethod As Integer, ByRef qC As Double, ByRef IsClay As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, percentile As Double,
									ByRef IsPlugged As Boolean, IsInnerSkinFriction As Boolean, ByRef MySU As Double, Optional IsServiceValue As Boolean = False) As Double


			Dim fs As Double = 0
			' Clay reads the bored pile cohesive table from MySU for every install method. qC and
			' IsServiceValue do not enter that path.
			If IsClay Then
				Return GetBoredPileSkinFriction_Cohesive(MySU, percentile, MyI)
			Else 'for NON COHESIVE
				' Only install method 2 takes the driven tables, and any other value is handled as
				' bored. IsServiceValue only matters on the driven path.
				Select Case PileInstallMethod
					Case 2 'driven piles
						' Inner friction takes table 5 whether plugged or not. Outer friction
						' takes table 2 when plugged and table 4 when not.
						If IsInnerSkinFriction = False Then
							If IsPlugged Then
								Return GetOuterSkinFriction_Table2(qC, IsServiceValue, percentile, MyI)
							Else
								Return GetOuterSkinFriction_Table4(qC, IsServiceValue, percentile, MyI)
							End If
						Else 'inner skinfriction
							Return GetInnerSkinFriction_Table5(qC, IsServiceValue, percentile, MyI)
						End If
					Case Else 'bored
						Return GetBoredPileSkinFriction_NonCohesive(qC, percentile, MyI)

				End Select
			End If


		End Function

		Public Shared Function Return_qUlt(ByRef PILEINSTALL As Integer, ByVal IsClay As Boolean, ByRef qCImean As Double, ByRef qCIImean As Double, ByRef qCIIImean As Double,
									ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyFRrad As Double, ByRef ratLbyD As Double, ByRef Hbase As Double, ByRef DpileTOP As Double, ByRef DpileBase As Double,
									IsPlugged As Boolean, IsSoilPlugValue As Boolean, percentile As Double, ByRef fsSide As Double,
									HasEnlargedBase As Boolean, ByRef MySU As Double, Optional isServiceValue As Boolean = False) As Double

			' Clay always goes to the bored cohesive base table on MySU, whatever PILEINSTALL is.
			If Not IsClay Then
				'nonCohesive
				Dim outDbl As Double
				' Driven piles read qCImean and bored piles read qCIIImean.
				If PILEINSTALL = 2 Then 'DRIVEN
					'PLUG
					If IsPlugged Then
						'get from Table 1 - use qCI
						If IsSoilPlugValue Then
							' Plugged piles use table 1 for the soil plug value and table 3
							' otherwise. Unplugged piles always use table 1.
							outDbl = GetPlugPressure_Table1(qCImean, isServiceValue, percentile, MyI)
						Else
							'get from table 3
							outDbl = GetBearingCapacity_Table3(qCImean, isServiceValue, percentile, MyI)
						End If
					Else
						'plug is not plugged, so get the value from table 1
						outDbl = GetPlugPressure_Table1(qCImean, isServiceValue, percentile, MyI)

					End If
				Else 'bored pile
					' The settlement ratio is fixed at 0.1, above 0.03, so the base lookup always
					' uses the s40 columns. The same holds for the cohesive call below.
					outDbl = GetBoredPileBaseResistance_NonCohesive(qCIIImean,
														  0.1, percentile, MyI, HasEnlargedBase)
				End If
				Return outDbl
			Else
				'Cohesive
				Return GetBoredPileBaseResistance_Cohesive(MySU,
											 0.1, percentile, MyI, HasEnlargedBase)

			End If


		End Function

#Region "German Codes"
		Public Shared Function GetPlugPressure_Table1(ByRef qc As Double, ByRef IsServiceValue As Boolean,
												 ByVal percentile As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
			'input qc can be any units depending on MyI
			'output values kPa = kN/m2 (consistent with German values)

			Dim lQC As Double = qc
			' mult stays 1 in unit system 2, so qc is taken there as kPa. Otherwise qc is scaled
			' to system 2 and the kPa result is divided by the same factor, which treats the
			' converter as a pure scale. The other table wrappers follow this pattern.
			Dim mult As Double = 1
			If MyI.UnitSystem <> 2 Then
				'metric is already kpa adjust to kPa
				mult = ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 2)
				lQC *= mult
			End If

			Dim Q_result As Double = GetPlugPressure_Table1_Kpa(lQC, IsServiceValue, percentile)

			Return Q_result / mult

		End Function

		Public Shared Function GetOuterSkinFriction_Table2(ByRef qc As Double, ByRef IsServiceValue As Boolean,
												 ByVal percentile As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
			'input qc can be any units depending on MyI
			'output values kPa = kN/m2 (consistent with German values)

			Dim lQC As Double = qc
			Dim mult As Double = 1
			If MyI.UnitSystem <> 2 Then
				'metric is already kpa adjust to kPa
				mult = ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 2)
				lQC *= mult
			End If

			Dim Q_result As Double = GetOuterSkinFriction_Table2_KPa(lQC, IsServiceValue, percentile)

			Return Q_result / mult

		End Function

		Public Shared Function GetBearingCapacity_Table3(ByRef qc As Double, ByRef IsServiceValue As Boolean,
												 ByVal percentile As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
			'input qc can be any units depending on MyI
			'output values kPa = kN/m2 (consistent with German values)

			Dim lQC As Double = qc
			Dim mult As Double = 1
			If MyI.UnitSystem <> 2 Then
				'metric is already kpa adjust to kPa
				mult = ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 2)
				lQC *= mult
			End If

			Dim Q_result As Double = GetBearingCapacity_Table3_KPa(lQC, IsServiceValue, percentile)

			Return Q_result / mult

		End Function

		Public Shared Function GetOuterSkinFriction_Table4(ByRef qc As Double, ByRef IsServiceValue As Boolean,
												 ByVal percentile As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
			'input qc can be any units depending on MyI
			'output values kPa = kN/m2 (consistent with German values)

			Dim lQC As Double = qc
			Dim mult As Double = 1
			If MyI.UnitSystem <> 2 Then
				'metric is already kpa adjust to kPa
				mult = ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 2)
				lQC *= mult
			End If

			Dim Q_result As Double = GetOuterSkinFriction_Table4_KPa(lQC, IsServiceValue, percentile)

			Return Q_result / mult

		End Function

		Public Shared Function GetInnerSkinFriction_Table5(ByRef qc As Double, ByRef IsServiceValue As Boolean,
												 ByVal percentile As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
			'input qc can be any units depending on MyI
			'output values kPa = kN/m2 (consistent with German values)

			Dim lQC As Double = qc
			Dim mult As Double = 1
			If MyI.UnitSystem <> 2 Then
				'metric is already kpa adjust to kPa
				mult = ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 2)
				lQC *= mult
			End If

			Dim Q_result As Double = GetInnerSkinFriction_Table5_KPa(lQC, IsServiceValue, percentile)

			Return Q_result / mult

		End Function

		''' <summary>
		''' variable soil resistance on plugged piles or pile plug
		''' also used to compute bearing resistance of unplugged piles
		''' </summary>
		''' <param name="qc_kPa">mean cone resistance at the tip of pile</param>
		''' <param name="IsServiceValue">true if service; false if ultimate</param>
		''' <param name="percentile">value between 0-100</param>
		''' <returns>Plug Resistance kPA</returns>
		Public Shared Function GetPlugPressure_Table1_Kpa(qc_kPa As Double, IsServiceValue As Boolean, ByVal percentile As Double) As Double
			'FTP_v02.csv

			'Pressure value at Pile Base for plugged pile and pile plug

			Dim Qc_mpa As Double = qc_kPa / 1000

			' Percentile is held to 0-100. At 0 the low curve is returned and at 100 the high
			' curve.
			If percentile < 0 Then percentile = 0
			If percentile > 100 Then percentile = 100
			'-----IMPORTANT!  qc_MPA must be between column 2 and 3
			Dim mpaVALS() As Double =
	{0, 7.5, 15.0, 25.0
	}

			' Each row lines up with mpaVALS at 0, 7.5, 15 and 25 MPa. Every row needs four
			' entries, since index 3 is read directly.
			Dim ServiceLow() As Double = {0, 1200, 2100, 2500}
			Dim ServiceHigh() As Double =
				{0, 3300, 4000, 4750
				}

			Dim UltimateLow() As Double =
				{0, 2250, 4000, 4750
				}

			Dim UltimateHigh() As Double =
				{0, 4000, 6250, 7250
				}


			Dim MyLow() As Double
			Dim MyHigh() As Double

			If IsServiceValue Then
				'use servicel
				MyLow = ServiceLow
				MyHigh = ServiceHigh
			Else
				MyLow = UltimateLow
				MyHigh = UltimateHigh

			End If

			' Example, ultimate, qc 30 MPa, percentile 50: 4750 + 0.5 * (7250 - 4750) = 6000 kPa.
			Dim LowVal As Double
			Dim HighVal As Double

			' qc at or below 0 gives 0. At or above 25 MPa the last column is used without
			' extrapolation. In between, Find_VALatX reads each curve at Qc_mpa.
			If Qc_mpa <= mpaVALS(0) Then
				Return 0 'less than the minimum .
			ElseIf Qc_mpa >= mpaVALS(3) Then
				'use the max
				LowVal = MyLow(3)
				HighVal = MyHigh(3)
			Else
				Find_VALatX(mpaVALS, MyLow, Qc_mpa, LowVal, 0)

				Find_VALatX(mpaVALS, MyHigh, Qc_mpa, HighVal, 0)
			End If

			'should be between the values


			Return LowVal + percentile / 100 * (HighVal - LowVal)
		End Function

		''' <summary>
		''' Ultimate skin friction (outer) of driven piles at shallow depth 
		''' </summary>
		''' <param name="qc_kPa">cone resistance - in kpa</param>
		''' <returns>skin friction kPa</returns>
		Public Shared Function GetOuterSkinFriction_Table2_KPa(qc_kPa As Double, IsServiceValue As Boolean, ByVal percentile As Double) As Double
			'FTP_v02.csv

			'skin friction

			Dim Qc_mpa As Double = qc_kPa / 1000

			If percentile < 0 Then percentile = 0
			If percentile > 100 Then percentile = 100
			'-----IMPORTANT!  qc_MPA must be between column 2 and 3
			Dim mpaVALS() As Double =
				   {0, 7.5, 15.0, 25.0
				   }

			Dim ServiceLow() As Double = {0, 15, 35, 40}
			Dim ServiceHigh() As Double =
				{0, 25, 50, 70
				}

			Dim UltimateLow() As Double =
				{0, 25, 50, 60
				}

			Dim UltimateHigh() As Double =
				{0, 35, 70, 90
				}


			Dim MyLow() As Double
			Dim MyHigh() As Double

			If IsServiceValue Then
				'use servicel
				MyLow = ServiceLow
				MyHigh = ServiceHigh
			Else
				MyLow = UltimateLow
				MyHigh = UltimateHigh

			End If

			Dim LowVal As Double
			Dim HighVal As Double

			' Same limits as table 1. Example, ultimate, qc 25 MPa or more, percentile 50: 60 +
			' 0.5 * (90 - 60) = 75 kPa.
			If Qc_mpa <= mpaVALS(0) Then
				Return 0 'less than the minimum .
			ElseIf Qc_mpa >= mpaVALS(3) Then
				'use the max
				LowVal = MyLow(3)
				HighVal = MyHigh(3)
			Else
				Find_VALatX(mpaVALS, MyLow, Qc_mpa, LowVal, 0)

				Find_VALatX(mpaVALS, MyHigh, Qc_mpa, HighVal, 0)
			End If

			'should be between the values


			Return LowVal + percentile / 100 * (HighVal - LowVal)

		End Function

		''' <summary>
		''' ultimate end bearing of large bored piles 
		''' </summary>
		''' <param name="qc_kPa">cone resistance in kPa</param>
		''' <returns>bearing capacitykPa</returns>
		Public Shared Function GetBearingCapacity_Table3_KPa(qc_kPa As Double, IsServiceValue As Boolean, ByVal percentile As Double) As Double
			'FTP_v02.csv

			'bearing capacity

			Dim Qc_mpa As Double = qc_kPa / 1000

			If percentile < 0 Then percentile = 0
			If percentile > 100 Then percentile = 100
			'-----IMPORTANT!  qc_MPA must be between column 2 and 3
			Dim mpaVALS() As Double =
	{0, 7.5, 15.0, 25.0
	}

			' At 25 MPa and above, percentile 0 gives 10300 kPa for service and 20000 kPa for
			' ultimate.
			Dim ServiceLow() As Double = {0, 3900, 7900, 10300}
			Dim ServiceHigh() As Double =
				{0, 7500, 11500, 16300
				}

			Dim UltimateLow() As Double =
				{0, 7500, 15000, 20000
				}

			Dim UltimateHigh() As Double =
				{0, 9000, 18000, 25000
				}


			Dim MyLow() As Double
			Dim MyHigh() As Double

			If IsServiceValue Then
				'use servicel
				MyLow = ServiceLow
				MyHigh = ServiceHigh
			Else
				MyLow = UltimateLow
				MyHigh = UltimateHigh

			End If

			Dim LowVal As Double
			Dim HighVal As Double

			If Qc_mpa <= mpaVALS(0) Then
				Return 0 'less than the minimum .
			ElseIf Qc_mpa >= mpaVALS(3) Then
				'use the max
				LowVal = MyLow(3)
				HighVal = MyHigh(3)
			Else
				Find_VALatX(mpaVALS, MyLow, Qc_mpa, LowVal, 0)

				Find_VALatX(mpaVALS, MyHigh, Qc_mpa, HighVal, 0)
			End If

			'should be between the values


			Return LowVal + percentile / 100 * (HighVal - LowVal)

		End Function

		''' <summary>
		''' Given qc outer skin friction on large bored piles at large depth
		''' </summary>
		''' <param name="qc_kPa">cone resistance in kPa</param>
		''' <returns>skin friction kPa</returns>
		Public Shared Function GetOuterSkinFriction_Table4_KPa(qc_kPa As Double, IsServiceValue As Boolean, ByVal percentile As Double) As Double
			'FTP_v02.csv



			Dim Qc_mpa As Double = qc_kPa / 1000

			If percentile < 0 Then percentile = 0
			If percentile > 100 Then percentile = 100
			'-----IMPORTANT!  qc_MPA must be between column 2 and 3
			Dim mpaVALS() As Double =
				   {0, 7.5, 15.0, 25.0
				   }

			Dim ServiceLow() As Double = {0, 15, 30, 35}
			Dim ServiceHigh() As Double =
				{0, 20, 45, 60
				}

			Dim UltimateLow() As Double =
				{0, 20, 40, 50
				}

			Dim UltimateHigh() As Double =
				{0, 30, 60, 80
				}


			Dim MyLow() As Double
			Dim MyHigh() As Double

			If IsServiceValue Then
				'use servicel
				MyLow = ServiceLow
				MyHigh = ServiceHigh
			Else
				MyLow = UltimateLow
				MyHigh = UltimateHigh

			End If

			Dim LowVal As Double
			Dim HighVal As Double

			' Same limits as table 1. Example, service, qc 25 MPa or more, percentile 100: 60 kPa.
			If Qc_mpa <= mpaVALS(0) Then
				Return 0 'less than the minimum .
			ElseIf Qc_mpa >= mpaVALS(3) Then
				'use the max
				LowVal = MyLow(3)
				HighVal = MyHigh(3)
			Else
				Find_VALatX(mpaVALS, MyLow, Qc_mpa, LowVal, 0)

				Find_VALatX(mpaVALS, MyHigh, Qc_mpa, HighVal, 0)
			End If

			'should be between the values


			Return LowVal + percentile / 100 * (HighVal - LowVal)

		End Function

		''' <summary>
		''' inner skin friction from cone resistance in kpa
		''' </summary>
		''' <param name="qc_kPa">cone resistance in kPa</param>
		''' <returns>Inner Skin friction in kPa</returns>
		Public Shared Function GetInnerSkinFriction_Table5_KPa(qc_kPa As Double, IsServiceValue As Boolean, ByVal percentile As Double) As Double
			'FTP_v02.csv

			'Inner Skin Friction


			Dim Qc_mpa As Double = qc_kPa / 1000

			If percentile < 0 Then percentile = 0
			If percentile > 100 Then percentile = 100
			'-----IMPORTANT!  qc_MPA must be between column 2 and 3
			Dim mpaVALS() As Double =
				   {0, 7.5, 15.0, 25.0
				   }

			Dim ServiceLow() As Double = {0, 5, 10, 15}
			Dim ServiceHigh() As Double =
				{0, 10, 20, 25
				}

			Dim UltimateLow() As Double =
				{0, 10, 20, 25
				}

			Dim UltimateHigh() As Double =
				{0, 15, 30, 40
				}


			Dim MyLow() As Double
			Dim MyHigh() As Double

			If IsServiceValue Then
				'use servicel
				MyLow = ServiceLow
				MyHigh = ServiceHigh
			Else
				MyLow = UltimateLow
				MyHigh = UltimateHigh

			End If

			Dim LowVal As Double
			Dim HighVal As Double

			If Qc_mpa <= mpaVALS(0) Then
				Return 0 'less than the minimum .
			ElseIf Qc_mpa >= mpaVALS(3) Then
				'use the max
				LowVal = MyLow(3)
				HighVal = MyHigh(3)
			Else
				Find_VALatX(mpaVALS, MyLow, Qc_mpa, LowVal, 0)

				Find_VALatX(mpaVALS, MyHigh, Qc_mpa, HighVal, 0)
			End If

			'should be between the values


			Return LowVal + percentile / 100 * (HighVal - LowVal)

		End Function

		''' <summary>
		''' Get the bored pile non cohesive Pile Base Resistance (Ultimate) at the time the pile is installed (end bearing)
		''' per German Code
		''' </summary>
		''' <param name="qc">cone resistance</param>
		''' <param name="settlement_ratio">s/Rck;  where s is settlement, Rck is Neighbor Diameter</param>
		''' <param name="percentile">value between 0-100</param>
		''' <returns></returns>
		Public Shared Function GetBoredPileBaseResistance_NonCohesive(ByRef qc As Double, settlement_ratio As Double, percentile As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, HasEnlargedBase As Boolean) As Double

			Dim lQC As Double = qc
			Dim mult As Double = 1
			If MyI.UnitSystem <> 2 Then
				'metric is already kpa adjust to kPa
				mult = ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 2)
				lQC *= mult
			End If

			Dim RULT As Double = GetBoredPileBaseResistance_NonCohesive_Kpa(lQC, settlement_ratio, percentile)

			If HasEnlargedBase Then
				' An enlarged base keeps a quarter of the table value, applied before converting
				' back. Example: 4000 kPa becomes 1000 kPa.
				Return RULT * 0.25 / mult
			Else
				Return RULT / mult
			End If

		End Function

		''' <summary>
		''' Get Bored Skin friction (ultimate) for noncohesive compute skin friction according to german code
		''' </summary>
		''' <param name="qc">cone resistance</param>
		''' <param name="percentile">desired percentile from 0-100</param>
		''' <returns></returns>
		Public Shared Function GetBoredPileSkinFriction_NonCohesive(ByRef qc As Double, percentile As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
			Dim lqc As Double = qc
			Dim mult As Double = 1
			If MyI.UnitSystem <> 2 Then
				'metric is already kpa adjust to kPa
				mult = ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 2)
				lqc *= mult
			End If


			Dim reduced As Double = GetBoredPileSkinFriction_NonCohesive_Kpa(lqc, percentile)

			Return reduced / mult

		End Function

		''' <summary>
		''' Get the bored pile Cohesive Pile Base Resistance (Ultimate) at the time the pile is installed (end bearing)
		''' per German Code
		''' </summary>
		''' <param name="cu">undrained cohesive strength kpa</param>
		''' <param name="settlement_ratio">s/Rck;  where s is settlement, Rck is Neighbor Diameter</param>
		''' <param name="percentile">value between 0-100</param>
		''' <returns></returns>
		Public Shared Function GetBoredPileBaseResistance_Cohesive(ByRef cu As Double, settlement_ratio As Double, percentile As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, HasEnlargedBase As Boolean) As Double

			Dim lcu As Double = cu
			Dim mult As Double = 1
			If MyI.UnitSystem <> 2 Then
				'metric is already kpa adjust to kPa
				mult = ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 2)
				lcu *= mult
			End If

			Dim RULT As Double = GetBoredPileBaseResistance_Cohesive_Kpa(lcu, settlement_ratio, percentile)

			If HasEnlargedBase Then
				' Same quarter reduction as the non-cohesive base. cu is a stress, so it is scaled
				' like qc.
				Return RULT * 0.25 / mult
			Else

				Return RULT / mult
			End If

		End Function

		''' <summary>
		''' Get Bored Skin friction (ultimate) for cohesive soil according to german code
		''' </summary>
		''' <param name="cu">undrained cohesive strength</param>
		''' <param name="percentile">desired percentile from 0-100</param>
		''' <returns></returns>
		Public Shared Function GetBoredPileSkinFriction_Cohesive(ByRef cu As Double, percentile As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

			'kPa
			Dim lcu As Double = cu
			Dim mult As Double = 1
			If MyI.UnitSystem <> 2 Then
				'metric is already kpa adjust to kPa
				mult = ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 2)
				lcu *= mult
			End If



			Dim rlt As Double = GetBoredPileSkinFriction_Cohesive_Kpa(lcu, percentile)


			Return rlt / mult
		End Function

		''' <summary>
		''' base resistance of bored piles in non cohesive soils from the cone resistance
		''' </summary>
		''' <param name="qc_kPa">Cone Resistance kPa</param>
		''' <param name="settlement_ratio">s/Rck;  where s is settlement, Rck is Neighbor Diameter</param>
		''' <param name="percentile">desired percentile for values (0-100)</param>
		''' <returns></returns>
		Public Shared Function GetBoredPileBaseResistance_NonCohesive_Kpa(qc_kPa As Double, settlement_ratio As Double, percentile As Double) As Double

			'FTP_v02.csv

			'  Cfr is resistance kPa

			Dim qc_MPa As Double = qc_kPa / 1000

			If percentile < 0 Then percentile = 0
			If percentile > 100 Then percentile = 100
			'-----IMPORTANT!  qc_MPA must be between column 2 and 3
			Dim mpaVALS() As Double = {0, 7.5, 15.0, 25.0}
			Dim s20low() As Double = {0, 550, 1050, 1750}
			Dim s20high() As Double = {0, 800, 1400, 2300}

			Dim s30low() As Double = {0, 700, 1350, 2250}
			Dim s30high() As Double = {0, 1050, 1800, 2950}

			Dim s40low() As Double = {0, 1600, 3000, 4000}
			Dim s40high() As Double = {0, 2300, 4000, 5300}


			Dim MyLow(), MyHigh() As Double
			' Up to 0.02 the s20 columns are used. Between 0.02 and 0.03 each entry is blended
			' from s20 toward s30. Above 0.03 the s40 columns are taken outright, with no blend
			' from s30. Example: ratio 0.025 gives frac 0.5, so the 7.5 MPa low entry becomes 550
			' + 0.5 * (700 - 550) = 625.
			If settlement_ratio <= 0.02 Then
				MyLow = s20low
				MyHigh = s20high
			ElseIf settlement_ratio <= 0.03 Then
				Dim frac As Double = (settlement_ratio - 0.02) / (0.03 - 0.02)
				' ReDim to index 3 gives four entries, matching mpaVALS.
				ReDim MyLow(3)
				ReDim MyHigh(3)
				For i = 0 To 3
					MyLow(i) = s20low(i) + frac * (s30low(i) - s20low(i))
					MyHigh(i) = s20high(i) + frac * (s30high(i) - s20high(i))
				Next
			Else
				MyLow = s40low
				MyHigh = s40high


			End If

			Dim LowVal As Double
			Dim HighVal As Double

			If qc_MPa <= mpaVALS(0) Then
				Return 0 'less than the minimum .
			ElseIf qc_MPa >= mpaVALS(3) Then
				'use the max
				LowVal = MyLow(3)
				HighVal = MyHigh(3)
			Else
				Find_VALatX(mpaVALS, MyLow, qc_MPa, LowVal, 0)

				Find_VALatX(mpaVALS, MyHigh, qc_MPa, HighVal, 0)
			End If


			'should be between the values


			Return LowVal + percentile / 100 * (HighVal - LowVal)


		End Function

		''' <summary>
		''' Get the bored pile Non Cohesive Skin Friction at the time the pile is installed
		''' </summary>
		''' <param name="qc_kPa">cone resistance kPa</param>
		''' <param name="percentile">value between 0-100</param>
		''' <returns></returns>
		Public Shared Function GetBoredPileSkinFriction_NonCohesive_Kpa(qc_kPa As Double, percentile As Double) As Double
			Dim qc_MPa As Double = qc_kPa / 1000
			If percentile < 0 Then percentile = 0
			If percentile > 100 Then percentile = 100
			Dim mpaVALS() As Double = {0, 7.5, 15.0, 25.0}

			Dim MyLow() As Double = {0, 55, 105, 130}
			Dim MyHigh() As Double = {0, 80, 140, 170}

			'linearly interpolate between low and high

			Dim LowVal As Double
			Dim HighVal As Double
			' Example: qc 30 MPa is past the 25 MPa column, so percentile 25 gives 130 + 0.25 *
			' (170 - 130) = 140 kPa.
			If qc_MPa <= mpaVALS(0) Then
				Return 0 'less than the minimum .
			ElseIf qc_MPa >= mpaVALS(3) Then
				'use the max
				LowVal = MyLow(3)
				HighVal = MyHigh(3)
			Else
				Find_VALatX(mpaVALS, MyLow, qc_MPa, LowVal, 0)

				Find_VALatX(mpaVALS, MyHigh, qc_MPa, HighVal, 0)
			End If

			'should be between the values


			Return LowVal + percentile / 100 * (HighVal - LowVal)

		End Function

		''' <summary>
		''' for cohesive soils input Su (kPa) [cu] from the CPT data
		''' base resistance taken from the table
		''' </summary>
		''' <param name="cu_kPa">kPa</param>
		''' <param name="settlement_ratio">s/Rck;  where s is settlement, Rck is Neighbor Diameter</param>
		''' <param name="percentile">desired percentile between 0-100</param>
		''' <returns></returns>
		Public Shared Function GetBoredPileBaseResistance_Cohesive_Kpa(cu_kPa As Double, settlement_ratio As Double, percentile As Double) As Double

			'FTP_v02.csv

			Dim su_kPa As Double = cu_kPa

			If percentile < 0 Then percentile = 0
			If percentile > 100 Then percentile = 100
			' Breakpoints are undrained strength in kPa, not MPa. su at or below 0 gives 0, and at
			' or above 250 kPa the last column is used.
			Dim suVALS() As Double = {0, 100.0, 150, 250.0}
			Dim s20low() As Double = {0, 350, 600, 950}
			Dim s20high() As Double = {0, 450, 750, 1200}

			Dim s30low() As Double = {0, 450, 700, 1200}
			Dim s30high() As Double = {0, 550, 900, 1450}

			Dim s40low() As Double = {0, 800, 1200, 1600}
			Dim s40high() As Double = {0, 1000, 1500, 2000}


			Dim MyLow(), MyHigh() As Double
			' Same settlement ratio blending as the non-cohesive base table.
			If settlement_ratio <= 0.02 Then
				MyLow = s20low
				MyHigh = s20high
			ElseIf settlement_ratio <= 0.03 Then
				Dim frac As Double = (settlement_ratio - 0.02) / (0.03 - 0.02)
				ReDim MyLow(3)
				ReDim MyHigh(3)
				For i = 0 To 3
					MyLow(i) = s20low(i) + frac * (s30low(i) - s20low(i))
					MyHigh(i) = s20high(i) + frac * (s30high(i) - s20high(i))
				Next
			Else
				MyLow = s40low
				MyHigh = s40high


			End If

			Dim LowVal As Double
			Dim HighVal As Double

			If su_kPa <= suVALS(0) Then
				Return 0 'less than the minimum .
			ElseIf su_kPa >= suVALS(3) Then
				'use the max
				LowVal = MyLow(3)
				HighVal = MyHigh(3)
			Else
				Find_VALatX(suVALS, MyLow, su_kPa, LowVal, 0)

				Find_VALatX(suVALS, MyHigh, su_kPa, HighVal, 0)
			End If


			'should be between the values


			Return LowVal + percentile / 100 * (HighVal - LowVal)


		End Function

		''' <summary>
		''' for cohesive soils input Su (kPa) [cu] from the CPT data (minimum 60 kPa, maximum 250 kPa)
		''' taking fS from the table
		''' </summary>
		''' <param name="cu_kPa">kPa</param>
		''' <returns></returns>
		Public Shared Function GetBoredPileSkinFriction_Cohesive_Kpa(cu_kPa As Double, percentile As Double) As Double

			Dim su_kPa As Double = cu_kPa

			' Nonpositive su gives 0. Otherwise su is held to 60-250 kPa, so the zero check below
			' cannot trigger and anything under 60 reads the 60 kPa entry. Example: su 300 clamps
			' to 250, and percentile 50 gives 65 + 0.5 * (85 - 65) = 75 kPa.
			If su_kPa <= 0 Then Return 0
			If su_kPa < 60 Then su_kPa = 60
			If su_kPa > 250 Then su_kPa = 250

			If percentile < 0 Then percentile = 0
			If percentile > 100 Then percentile = 100
			'-----IMPORTANT!  values must be ascending
			Dim suVALS() As Double = {0, 60.0, 150.0, 250.0}
			Dim kPalow() As Double = {0, 30.0, 50.0, 65}
			Dim kpaHigh() As Double = {0, 40, 65, 85}

			Dim LowVal As Double
			Dim HighVal As Double

			If su_kPa <= suVALS(0) Then
				Return 0 'less than the minimum .
			ElseIf su_kPa >= suVALS(3) Then
				'use the max
				LowVal = kPalow(3)
				HighVal = kpaHigh(3)
			Else
				Find_VALatX(suVALS, kPalow, su_kPa, LowVal, 0)

				Find_VALatX(suVALS, kpaHigh, su_kPa, HighVal, 0)
			End If


			'should be between the values


			Return LowVal + percentile / 100 * (HighVal - LowVal)


		End Function

#End Region
	End Class
End Module
