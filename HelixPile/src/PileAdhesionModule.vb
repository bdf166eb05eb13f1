Friend Module PileAdhesionModule
	Public Class PileCalculator

		''' <summary>
		''' A constant value of the Norlund coefficient for natural sandy soils with dry densities of 15 to 20 kN/m3
		''' </summary>
		Public Const PileTypeZero As Integer = 0

		''' <summary>
		''' A constant value of the Norlund coefficient for natural sandy soils with dry densities of 15 to 20 kN/m3, for ENGLISH USERS
		''' </summary>
		Public Const PileTypeOne As Integer = 1

		''' <summary>
		''' A constant value of the Norlund coefficient for artificial sandy and gravely soils with 95 to 100 percent proctor density
		''' </summary>
		Public Const PileTypeTwo As Integer = 2

		''' <summary>
		''' A constant value of the Norlund coefficient for artificial sandy and gravely soils with 95 to 100 percent proctor density, for ENGLISH USERS
		''' </summary>
		Public Const PileTypeThree As Integer = 3

		''' <summary>
		''' A constant value of the Norlund coefficient for natural and artificial clayey soils
		''' </summary>
		Public Const PileTypeFour As Integer = 4

		''' <summary>
		''' A constant value of the Norlund coefficient for natural and artificial clayey soils, for ENGLISH USERS
		''' </summary>
		Public Const PileTypeFive As Integer = 5

		''' <summary>
		''' A userDefined Value for the nc-Norlund
		''' </summary>
		Public Const PileTypeSix As Integer = 6


		Private Elas_Mod_Conc As Object
		Private Param02 As Object
		Private Param03 As Object
		Private Param04 As Object
		Private Param05 As Object
		Private Param06 As Object
		Private Param07 As Object
		Private Param08 As Object
		Private Param09 As Object
		Private Param10 As Object
		Private Param11 As Object
		Private Param12 As Object
		Private Param13 As Object
		Private Param14 As Object
		Private Param15 As Object
		Private Param16 As Object
		Private Param17 As Object
		Private Param18 As Object
		Private Param19 As Object
		Private NcCoefficients As Object
		Private Param21 As Object
		Private Param22 As Object
		Private Param23 As Object

		''' <summary>
		''' Finds the corresponding Nc-Norlund coefficients based on the type of soil and Pile/Ground Interface
		''' </summary>
		Public Function getNc(Friction As Object) As Object
			Dim limitedFriction As Double

			limitedFriction = Math.Min(Friction, BinaryResources.GetInt(260))
			getNc = PolynomialMath.PolyVal(NcCoefficients, limitedFriction)

		End Function


		''' <summary>
		''' Finds the Norlund Soil Delta Value based on its friction angle
		''' </summary>
		''' <param name="PhiEq">The Effective Soil Friction Angle</param>
		''' <param name="SoilType">Vulcic Soil Coef, this method needs the right coef input value</param>
		''' <returns>Norlund Soil Delta Value based on its friction angle</returns>
		Public Function Norlund_DeltaByFriction_for_PileType(ByRef PhiEq As Double, ByRef SoilType As Integer, ByRef proj As ProjectInfoHelper.ProjectInfo2) As Double

			Dim PhiEq_ As Double = PhiEq
			If proj.UnitSystem > BinaryResources.GetInt(0) Then
				PhiEq_ = PhiEq_ * BinaryResources.GetDouble(4224)
			End If
			Return Norlund_DeltaByFriction_for_PileTypeENG(PhiEq_, SoilType)

		End Function

		Public Function Norlund_DeltaByFriction_for_PileTypeENG(ByRef PhiEq As Double, ByRef SoilType As Integer) As Double
			Select Case SoilType
				Case 0
					If PhiEq < BinaryResources.GetDouble(5) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(103)
					ElseIf PhiEq > BinaryResources.GetDouble(1014) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(155)
					Else
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(4227) * PhiEq ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(4228) * PhiEq ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(4229) * PhiEq ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(4230) * PhiEq + BinaryResources.GetDouble(4231)
					End If

				Case 1
					If PhiEq < BinaryResources.GetDouble(5) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(22)
					ElseIf PhiEq > BinaryResources.GetDouble(1014) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(4232)
					Else
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(4233) * PhiEq ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(4234) * PhiEq ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(4235) * PhiEq ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(4236) * PhiEq + BinaryResources.GetDouble(4237)
					End If

				Case 2
					If PhiEq < BinaryResources.GetDouble(5) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(2781)
					ElseIf PhiEq > BinaryResources.GetDouble(1014) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(670)
					Else
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(4238) * PhiEq ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(4239) * PhiEq ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(4240) * PhiEq ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(4241) * PhiEq + BinaryResources.GetDouble(4242)
					End If
				Case 3
					If PhiEq < BinaryResources.GetDouble(5) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(472)
					ElseIf PhiEq > BinaryResources.GetDouble(1014) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(682)
					Else
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(4243) * PhiEq ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(4244) * PhiEq ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(4245) * PhiEq ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(4246) * PhiEq + BinaryResources.GetDouble(4247)
					End If
				Case 4
					If PhiEq < BinaryResources.GetDouble(5) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(155)
					ElseIf PhiEq > BinaryResources.GetDouble(1014) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(2976)
					Else
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(4248) * PhiEq ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(4249) * PhiEq ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(4250) * PhiEq ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(4251) * PhiEq + BinaryResources.GetDouble(4252)
					End If
				Case 5
					If PhiEq < BinaryResources.GetDouble(1010) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(57)
					ElseIf PhiEq > BinaryResources.GetDouble(3167) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(1694)
					Else
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(4253) * PhiEq ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(4254) * PhiEq ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(4255) * PhiEq ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(4256) * PhiEq + BinaryResources.GetDouble(4257)
					End If
				Case 6
					If PhiEq < BinaryResources.GetDouble(5) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(58)
					ElseIf PhiEq > BinaryResources.GetDouble(1014) Then
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(671)
					Else
						Norlund_DeltaByFriction_for_PileTypeENG = BinaryResources.GetDouble(4258) * PhiEq ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(4259) * PhiEq ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(4260) * PhiEq ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(4261) * PhiEq + BinaryResources.GetDouble(4262)
					End If
			End Select
		End Function


		''' <summary>
		''' Finds The Pile Shaft Adhesion Regarding Eurocode 7 ULS based on their Pile and Ground Interface
		''' </summary>
		''' <param name="OverBurden">OverBurden Load in the Middle Length of Each Layer in kpa</param>
		''' <param name="PileConstructionMat">Constructional Material of the Pile, Important in Eurocode 7 ULS</param>
		''' <returns>Pile Shaft Adhesion Regarding Eurocode 7 ULS based on their Pile and Ground Interface</returns>
		Public Function Pile_Adhesion(ByRef OverBurden As Double, ByRef proj As ProjectInfoHelper.ProjectInfo2, ByRef PileConstructionMat As Integer, ByRef PileDiameter As Double) As Double
			Dim adhesion10, adhesion40 As Double
			Dim v As Double = OverBurden
			If proj.UnitSystem > BinaryResources.GetInt(0) Then
				v = v * (UnitConversions.MaterialTable(proj.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus)
			End If
			Select Case PileConstructionMat
				Case 0, 4, 5, BinaryResources.GetInt(20)
					adhesion10 = Pile_Adhension_Concrete_D10(v)
					adhesion40 = Pile_Adhension_Concrete_D40(v)
				Case 2
					adhesion10 = Pile_Adhension_SmoothSteel_D10(v)
					adhesion40 = Pile_Adhension_SmoothSteel_D40(v)
			End Select

			If PileDiameter <= BinaryResources.GetDouble(85) Then
				Pile_Adhesion = adhesion10
			ElseIf PileDiameter >= BinaryResources.GetDouble(359) Then
				Pile_Adhesion = adhesion40
			Else
				Pile_Adhesion = GeometryHelpers.Find_VALinBetweenX(PileDiameter, BinaryResources.GetDouble(85), adhesion10, BinaryResources.GetDouble(359), adhesion40)
			End If

			If v > BinaryResources.GetDouble(4263) Then
				Pile_Adhesion = Pile_Adhesion * (v / BinaryResources.GetDouble(4263))
			End If
			If proj.UnitSystem > BinaryResources.GetInt(0) Then
				Pile_Adhesion = Pile_Adhesion * (UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus / UnitConversions.MaterialTable(proj.UnitSystem - BinaryResources.GetInt(0)).SectionModulus)
			End If

		End Function

		''' <summary>
		''' Finds the Pile Shaft Adhension value based on D25/D40 Concrete Standard
		''' </summary>
		''' <param name="OverBurden">OverBurden Load in the Middle Length of Each Layer in kpa</param>
		''' <returns>Pile Shaft Adhesion based on D40 Concrete Standard in kpa</returns>
		Public Function Pile_Adhension_Concrete_D40(ByRef OverBurden As Double) As Double
			Dim ov As Double
			ov = Math.Min(OverBurden, BinaryResources.GetDouble(4263))
			Pile_Adhension_Concrete_D40 = BinaryResources.GetDouble(8)
			Try
				Pile_Adhension_Concrete_D40 = (BinaryResources.GetDouble(4264) * ov ^ BinaryResources.GetDouble(60)) - (BinaryResources.GetDouble(4265) * ov ^ BinaryResources.GetDouble(15)) + (BinaryResources.GetDouble(4266) * ov ^ BinaryResources.GetDouble(43)) - (BinaryResources.GetDouble(4267) * ov ^ BinaryResources.GetDouble(11)) + (BinaryResources.GetDouble(4268) * ov) + BinaryResources.GetDouble(454)

			Catch ex As Exception

			End Try
		End Function
		''' <summary>
		''' Finds the Pile Shaft Adhension value based on D25/D40 Standard for Smooth Steel Construction
		''' </summary>
		''' <param name="OverBurden">OverBurden Load in the Middle Length of Each Layer in kpa</param>
		''' <returns>Pile Shaft Adhesion based on D40 Standard in kpa for Smooth Steel</returns>
		Public Function Pile_Adhension_SmoothSteel_D40(ByRef OverBurden As Double) As Double
			Dim ov As Double
			ov = Math.Min(OverBurden, BinaryResources.GetDouble(1004))
			Pile_Adhension_SmoothSteel_D40 = BinaryResources.GetDouble(8)
			Try
				Pile_Adhension_SmoothSteel_D40 = (BinaryResources.GetDouble(4269) * ov ^ BinaryResources.GetDouble(60)) - (BinaryResources.GetDouble(4270) * ov ^ BinaryResources.GetDouble(15)) + (BinaryResources.GetDouble(4271) * ov ^ BinaryResources.GetDouble(43)) - (BinaryResources.GetDouble(4272) * ov ^ BinaryResources.GetDouble(11)) + (BinaryResources.GetDouble(4273) * ov) - BinaryResources.GetDouble(46)
			Catch ex As Exception

			End Try
		End Function
		''' <summary>
		''' Finds the Pile Shaft Adhension value based on D25/D10 Concrete Standard
		''' </summary>
		''' <param name="OverBurden">OverBurden Load in the Middle Length of Each Layer in kpa</param>
		''' <returns>Pile Shaft Adhension based on D10 Concrete Standard in kpa</returns>
		Public Function Pile_Adhension_Concrete_D10(ByRef OverBurden As Double) As Double
			Pile_Adhension_Concrete_D10 = BinaryResources.GetDouble(8)
			Dim ov As Double
			ov = Math.Min(OverBurden, BinaryResources.GetDouble(4263))
			Try
				Pile_Adhension_Concrete_D10 = (BinaryResources.GetDouble(4274) * ov ^ BinaryResources.GetDouble(92)) + (BinaryResources.GetDouble(4275) * ov ^ BinaryResources.GetDouble(60)) - (BinaryResources.GetDouble(4276) * ov ^ BinaryResources.GetDouble(15)) + (BinaryResources.GetDouble(4277) * ov ^ BinaryResources.GetDouble(43)) - (BinaryResources.GetDouble(4278) * ov ^ BinaryResources.GetDouble(11)) + (BinaryResources.GetDouble(4279) * ov) + BinaryResources.GetDouble(2966)
			Catch ex As Exception

			End Try

		End Function
		''' <summary>
		''' Finds the Pile Shaft Adhension value based on D25/D10 Standard for Smooth Steel pile Shaft 
		''' </summary>
		''' <param name="OverBurden">OverBurden Load in the Middle Length of Each Layer in kpa</param>
		''' <returns>Pile Shaft Adhension based on D10 Standard in kpa for Smooth Steel</returns>
		Public Function Pile_Adhension_SmoothSteel_D10(ByRef OverBurden As Double) As Double
			Dim ov As Double
			ov = Math.Min(OverBurden, BinaryResources.GetDouble(1004))
			Pile_Adhension_SmoothSteel_D10 = BinaryResources.GetDouble(8)
			Try
				Pile_Adhension_SmoothSteel_D10 = (BinaryResources.GetDouble(966) * ov ^ BinaryResources.GetDouble(92)) - (BinaryResources.GetDouble(4280) * ov ^ BinaryResources.GetDouble(60)) + (BinaryResources.GetDouble(4281) * ov ^ BinaryResources.GetDouble(15)) - (BinaryResources.GetDouble(4282) * ov ^ BinaryResources.GetDouble(43)) + (BinaryResources.GetDouble(4283) * ov ^ BinaryResources.GetDouble(11)) + (BinaryResources.GetDouble(4284) * ov) - BinaryResources.GetDouble(679)
			Catch ex As Exception

			End Try
		End Function

		''' <summary>
		''' Kd and Cd come from the fitted curves held by MOD_Norlund_Method.NorlundMethod; the pile itself is not read there.
		''' </summary>
		Public Function getKdvalues(ByRef pile As MOD_Helical.Helical_Pile, frictionAngle As Double, NorlundPileType As Integer, ByVal V As Double, ByVal omega As Double, ByRef proj As ProjectInfoHelper.ProjectInfo2) As Double
			Return CDbl(New MOD_Norlund_Method.NorlundMethod().getKdvalues(Nothing, frictionAngle, NorlundPileType, V, omega, proj))
		End Function

		Public Function getCdValues(ByVal frictionAngle As Double, ByRef DtoF As Double, ByRef proj As ProjectInfoHelper.ProjectInfo2) As Double
			Return CDbl(New MOD_Norlund_Method.NorlundMethod().getCdValues(frictionAngle, DtoF, proj))
		End Function

		''' <summary>
		''' The bearing capacity coefficient alpha comes from the same fitted curves (by the pile's length over its diameter).
		''' </summary>
		Public Function getAcoefficient(ByVal frictionAngle As Double, ByRef pile As MOD_Helical.Helical_Pile) As Double
			Return CDbl(New MOD_Norlund_Method.NorlundMethod().getAcoefficient(frictionAngle, pile))
		End Function
	End Class

End Module
