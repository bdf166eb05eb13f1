Partial Module LoadTestHelpers
	Partial Public Class Correlations

		' Colour table for all soil types
		Private Shared ReadOnly SoilBrownPale As Color = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(64), BinaryResources.GetInt(380))
		Private Shared ReadOnly BrownTone As Color = Color.FromArgb(BinaryResources.GetInt(1526), BinaryResources.GetInt(900), BinaryResources.GetInt(286))
		Private Shared ReadOnly SiltAlt As Color = Color.FromArgb(BinaryResources.GetInt(345), BinaryResources.GetInt(373), BinaryResources.GetInt(307))
		Private Shared ReadOnly GrayNeutral As Color = Color.FromArgb(BinaryResources.GetInt(300), BinaryResources.GetInt(300), BinaryResources.GetInt(300))
		Private Shared ReadOnly RockAccent As Color = Color.FromArgb(BinaryResources.GetInt(1521), BinaryResources.GetInt(456), BinaryResources.GetInt(388))
		Private Shared ReadOnly OrganicBase As Color = Color.FromArgb(BinaryResources.GetInt(897), BinaryResources.GetInt(1096), BinaryResources.GetInt(80))
		Private Shared ReadOnly PeatBase As Color = Color.FromArgb(BinaryResources.GetInt(41), BinaryResources.GetInt(388), BinaryResources.GetInt(44))
		Private Shared ReadOnly DefaultBase As Color = Color.FromArgb(BinaryResources.GetInt(399), BinaryResources.GetInt(428), BinaryResources.GetInt(428))
		Private Shared ReadOnly SandLight As Color = Color.FromArgb(BinaryResources.GetInt(802), BinaryResources.GetInt(1520), BinaryResources.GetInt(396))
		Private Shared ReadOnly SandYellow As Color = Color.FromArgb(BinaryResources.GetInt(1530), BinaryResources.GetInt(397), BinaryResources.GetInt(293))
		Private Shared ReadOnly SandPale As Color = Color.FromArgb(BinaryResources.GetInt(1529), BinaryResources.GetInt(1520), BinaryResources.GetInt(80))
		Private Shared ReadOnly SandCool As Color = Color.FromArgb(BinaryResources.GetInt(388), BinaryResources.GetInt(1374), BinaryResources.GetInt(1517))
		Private Shared ReadOnly ClayBase As Color = Color.FromArgb(BinaryResources.GetInt(1526), BinaryResources.GetInt(900), BinaryResources.GetInt(286))
		Private Shared ReadOnly SandWarm As Color = Color.FromArgb(BinaryResources.GetInt(435), BinaryResources.GetInt(458), BinaryResources.GetInt(260))
		Private Shared ReadOnly GravelDark As Color = Color.FromArgb(BinaryResources.GetInt(891), BinaryResources.GetInt(41), BinaryResources.GetInt(435))
		Private Shared ReadOnly SiltBase As Color = Color.FromArgb(BinaryResources.GetInt(345), BinaryResources.GetInt(373), BinaryResources.GetInt(307))
		Private Shared ReadOnly GravelLight As Color = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(61), BinaryResources.GetInt(1102))
		Private Shared ReadOnly GravelBase As Color = Color.FromArgb(BinaryResources.GetInt(300), BinaryResources.GetInt(300), BinaryResources.GetInt(300))
		Private Shared ReadOnly GravelDarkGray As Color = Color.FromArgb(BinaryResources.GetInt(169), BinaryResources.GetInt(169), BinaryResources.GetInt(169))
		Private Shared ReadOnly GravelLightGray As Color = Color.FromArgb(BinaryResources.GetInt(882), BinaryResources.GetInt(882), BinaryResources.GetInt(882))
		Private Shared ReadOnly RockLight As Color = Color.FromArgb(BinaryResources.GetInt(891), BinaryResources.GetInt(891), BinaryResources.GetInt(899))
		Private Shared ReadOnly RockMedium As Color = Color.FromArgb(BinaryResources.GetInt(384), BinaryResources.GetInt(299), BinaryResources.GetInt(843))
		Private Shared ReadOnly RockDark As Color = Color.FromArgb(BinaryResources.GetInt(375), BinaryResources.GetInt(32), BinaryResources.GetInt(63))
		Private Shared ReadOnly RockBase As Color = Color.FromArgb(BinaryResources.GetInt(1521), BinaryResources.GetInt(456), BinaryResources.GetInt(388))
		Private Shared ReadOnly RockGreen As Color = Color.FromArgb(BinaryResources.GetInt(34), BinaryResources.GetInt(882), BinaryResources.GetInt(358))
		Private Shared ReadOnly RockRed As Color = Color.FromArgb(BinaryResources.GetInt(1526), BinaryResources.GetInt(1360), BinaryResources.GetInt(34))
		Private Shared ReadOnly SpecialTintOne As Color = Color.FromArgb(BinaryResources.GetInt(434), BinaryResources.GetInt(421), BinaryResources.GetInt(891))
		Private Shared ReadOnly SpecialTintTwo As Color = Color.FromArgb(BinaryResources.GetInt(61), BinaryResources.GetInt(1526), BinaryResources.GetInt(54))

		''' <summary>
		''' Assigns colors to soil layers based on soil type and description
		''' </summary>
		''' <param name="soil">The soil layer object</param>
		''' <param name="description">Optional soil description (defaults to soil.Description if not provided)</param>
		''' <returns>System.Drawing.Color object</returns>
		Public Shared Function AssignSoilColor(soil As EarthPressure.SoilLayer2, Optional description As String = "") As Color
			If String.IsNullOrEmpty(description) Then
				description = soil.Description
			End If

			Dim normalizedDesc As String = If(description?.ToLower(), "")

			' 1. First get base color by soil type
			Dim baseColor As Color = GetBaseColorFromType(soil, normalizedDesc)

			' 2. Refine color based on description
			Dim refinedColor As Color = RefineColorFromDescription(baseColor, soil, normalizedDesc)

			' 3. Add consistency variations within same soil type
			refinedColor = ApplyConsistencyVariation(refinedColor, soil, normalizedDesc)

			' 4. Add special condition handling
			refinedColor = ApplySpecialConditions(refinedColor, normalizedDesc)

			' 5. Ensure sufficient brightness
			Return EnsureBrightness(refinedColor)
		End Function

		''' <summary>
		''' Get base color by soil type
		''' </summary>
		Private Shared Function GetBaseColorFromType(soil As EarthPressure.SoilLayer2, desc As String) As Color
			' Special materials
			If desc.Contains("base material") OrElse desc.Contains("crushed stone") OrElse desc.Contains("asphalt") Then
				Return OrganicBase
			ElseIf desc.Contains("concrete") OrElse desc.Contains("reinforced") Then
				Return PeatBase
			End If

			' Base color assignment based on soil type
			Select Case soil.SoilType
				Case 0 ' Sand
					Return GetSandBaseColor(soil, desc)
				Case 1 ' Clay
					Return GetClayBaseColor(soil, desc)
				Case 2 ' Silt
					Return GetSiltBaseColor(soil, desc)
				Case 3 ' Gravel
					Return GetGravelBaseColor(soil, desc)
				Case 5 ' Rock
					Return GetRockBaseColor(soil, desc)
				Case 4 ' Organic soil (Peat)
					Return DefaultBase
				Case Else
					Return DefaultBase ' For any other soil type
			End Select
		End Function

		''' <summary>
		''' Get sand base color
		''' </summary>
		Private Shared Function GetSandBaseColor(soil As EarthPressure.SoilLayer2, desc As String) As Color
			' Check description first
			If desc.Contains("white") Then
				Return SandLight
			ElseIf desc.Contains("black") Then
				Return SandPale
			ElseIf desc.Contains("brown") Then
				Return SandYellow
			End If

			' Then check SandCharacter property
			Select Case soil.SandCharacter
				Case 0
					Return SandLight
				Case BinaryResources.GetInt(3)
					Return SandPale
				Case Else ' Other colors
					Return SandYellow
			End Select
		End Function

		''' <summary>
		''' Get clay base color
		''' </summary>
		Private Shared Function GetClayBaseColor(soil As EarthPressure.SoilLayer2, desc As String) As Color
			Return ClayBase ' All clay uses the same base
		End Function

		''' <summary>
		''' Get silt base color
		''' </summary>
		Private Shared Function GetSiltBaseColor(soil As EarthPressure.SoilLayer2, desc As String) As Color
			Return SiltBase ' Default silt color
		End Function

		''' <summary>
		''' Get gravel base color
		''' </summary>
		Private Shared Function GetGravelBaseColor(soil As EarthPressure.SoilLayer2, desc As String) As Color
			If desc.Contains("weathered") OrElse desc.Contains("decomposed") Then
				Return GravelLightGray
			ElseIf desc.Contains("mudstone") OrElse desc.Contains("shale") Then
				Return GravelDarkGray
			Else
				Return GravelBase ' Default gravel color
			End If
		End Function

		''' <summary>
		''' Get rock base color
		''' </summary>
		Private Shared Function GetRockBaseColor(soil As EarthPressure.SoilLayer2, desc As String) As Color
			' Check description first
			If desc.Contains("granite") OrElse desc.Contains("volcanic") Then
				Return RockLight
			ElseIf desc.Contains("sedimentary") Then
				Return RockMedium
			ElseIf desc.Contains("metamorphic") Then
				Return RockDark
			ElseIf desc.Contains("clay-bearing") Then
				Return RockBase
			ElseIf desc.Contains("coal") Then
				Return RockGreen
			ElseIf desc.Contains("evaporite") OrElse desc.Contains("halite") Then
				Return RockRed
			End If

			' Then check RockExactType
			Select Case soil.RockExactType - BinaryResources.GetInt(0)
				Case 0, 1, 21, 22
					Return RockLight
				Case 6, 7
					Return RockMedium
				Case 2, 3, 4, 5
					Return RockDark
				Case 14
					Return RockBase
				Case 15
					Return RockBase
				Case 9, 10, 26
					Return RockGreen
				Case 8, 11, 12, 13, 16, 17, 18, 19, 20, 23, 24, 25 ' Other rock types
					Return RockBase
				Case Else
					Return RockBase ' Default rock color
			End Select
		End Function

		''' <summary>
		''' Refine color based on description
		''' </summary>
		Private Shared Function RefineColorFromDescription(baseColor As Color, soil As EarthPressure.SoilLayer2, desc As String) As Color
			Dim refinedColor As Color = baseColor

			' Handle common moisture and color characteristics
			If desc.Contains("fine") OrElse desc.Contains("medium") Then
				refinedColor = BlendWithGray(refinedColor, BinaryResources.GetDouble(5))
			ElseIf desc.Contains("organic") Then
				refinedColor = BlendWithBrown(refinedColor, BinaryResources.GetDouble(5))
			ElseIf desc.Contains("wet") OrElse desc.Contains("saturated") Then
				refinedColor = BlendWithRed(refinedColor, BinaryResources.GetDouble(82))
			ElseIf desc.Contains("rich") OrElse desc.Contains("iron") Then ' Iron-rich soil
				refinedColor = BlendWithYellow(refinedColor, BinaryResources.GetDouble(82))
			ElseIf desc.Contains("highly organic") OrElse desc.Contains("decomposed") Then
				refinedColor = LightenColor(refinedColor, BinaryResources.GetDouble(82))
			End If

			' Handle soil subtypes
			If soil.SoilType = 0 Then
				If desc.Contains("silty") OrElse desc.Contains("muddy") Then
					refinedColor = BlendColors(refinedColor, ClayBase, BinaryResources.GetDouble(5)) ' Shift toward clay
				ElseIf desc.Contains("clay") OrElse desc.Contains("clayey") Then
					refinedColor = BlendColors(refinedColor, SiltBase, BinaryResources.GetDouble(1))
				End If
			ElseIf soil.SoilType = BinaryResources.GetInt(0) Then
				If desc.Contains("silty") OrElse desc.Contains("sandy") Then
					refinedColor = BlendColors(refinedColor, SandYellow, BinaryResources.GetDouble(5)) ' Shift toward sand
				ElseIf desc.Contains("clay") OrElse desc.Contains("clayey") Then
					refinedColor = BlendColors(refinedColor, SiltBase, BinaryResources.GetDouble(1))
				End If
			ElseIf soil.SoilType = BinaryResources.GetInt(3) Then
				If desc.Contains("silty") OrElse desc.Contains("sandy") Then
					refinedColor = BlendColors(refinedColor, SandYellow, BinaryResources.GetDouble(5)) ' Shift toward sand
				ElseIf desc.Contains("silty") OrElse desc.Contains("muddy") Then
					refinedColor = BlendColors(refinedColor, ClayBase, BinaryResources.GetDouble(5)) ' Shift toward clay
				End If
			End If

			Return refinedColor
		End Function

		''' <summary>
		''' Apply consistency variation within same soil type
		''' </summary>
		Private Shared Function ApplyConsistencyVariation(baseColor As Color, soil As EarthPressure.SoilLayer2, desc As String) As Color
			Dim refinedColor As Color = baseColor

			' Consistency variations
			If soil.SoilType = BinaryResources.GetInt(0) Then
				If desc.Contains("very soft") OrElse desc.Contains("very loose") Then
					' Very soft/loose
					refinedColor = SandCool
				ElseIf desc.Contains("soft") OrElse desc.Contains("loose") OrElse desc.Contains("plastic") Then
					' Soft/loose
					refinedColor = SandWarm
				ElseIf desc.Contains("medium") OrElse desc.Contains("firm") Then
					' Firm/medium
					refinedColor = ClayBase
				End If
			ElseIf soil.SoilType = BinaryResources.GetInt(3) Then
				If desc.Contains("very soft") OrElse desc.Contains("very loose") OrElse desc.Contains("loose") Then
					refinedColor = GravelDark
				ElseIf desc.Contains("medium") OrElse desc.Contains("dense") OrElse desc.Contains("firm") Then
					refinedColor = GravelLight
				Else
					refinedColor = SiltBase
				End If
			End If

			' Sand consistency variations
			If soil.SoilType = 0 Then
				If desc.Contains("loose") OrElse desc.Contains("poorly") Then
					' Loose sand - lighter
					refinedColor = LightenColor(refinedColor, BinaryResources.GetDouble(286))
				ElseIf desc.Contains("dense") OrElse desc.Contains("very dense") Then
					' Dense sand - darker
					refinedColor = DarkenColor(refinedColor, BinaryResources.GetDouble(286))
				End If
			End If

			Return refinedColor
		End Function

		''' <summary>
		''' Apply special condition handling
		''' </summary>
		Private Shared Function ApplySpecialConditions(baseColor As Color, desc As String) As Color
			Dim finalColor As Color = baseColor

			If desc.Contains("shallow") OrElse desc.Contains("fat") Then
				finalColor = BlendColors(finalColor, SpecialTintOne, BinaryResources.GetDouble(286))
			End If

			' Handle special consistency descriptions
			If desc.Contains("consolidated") OrElse desc.Contains("well compacted") Then
				finalColor = BlendColors(finalColor, SpecialTintTwo, BinaryResources.GetDouble(82))
			End If

			' Handle physical states
			If desc.Contains("slickened") Then
				finalColor = BlendWithGray(finalColor, BinaryResources.GetDouble(82))
			End If

			If desc.Contains("rough") Then
				finalColor = BlendWithBrown(finalColor, BinaryResources.GetDouble(82))
			End If

			Return finalColor
		End Function

		''' <summary>
		''' Ensure sufficient brightness
		''' </summary>
		Private Shared Function EnsureBrightness(baseColor As Color) As Color
			Dim brightness As Single = baseColor.GetBrightness()

			If brightness < BinaryResources.GetFloat(61) Then
				' Brightness too low, lighten
				Dim factor As Single = BinaryResources.GetFloat(61) / Math.Max(brightness, BinaryResources.GetFloat(28))
				Dim r As Integer = Math.Min(BinaryResources.GetInt(444), CInt(baseColor.R * factor))
				Dim g As Integer = Math.Min(BinaryResources.GetInt(444), CInt(baseColor.G * factor))
				Dim b As Integer = Math.Min(BinaryResources.GetInt(444), CInt(baseColor.B * factor))

				' Apply the minimum channel value
				r = Math.Max(BinaryResources.GetInt(290), r)
				g = Math.Max(BinaryResources.GetInt(290), g)
				b = Math.Max(BinaryResources.GetInt(290), b)

				Return Color.FromArgb(BinaryResources.GetInt(444), r, g, b)
			End If

			' Brightness is good, still apply the minimum channel value
			Dim minR As Integer = Math.Max(BinaryResources.GetInt(290), CInt(baseColor.R))
			Dim minG As Integer = Math.Max(BinaryResources.GetInt(290), CInt(baseColor.G))
			Dim minB As Integer = Math.Max(BinaryResources.GetInt(290), CInt(baseColor.B))
			If minR <> baseColor.R OrElse minG <> baseColor.G OrElse minB <> baseColor.B Then
				Return Color.FromArgb(BinaryResources.GetInt(444), minR, minG, minB)
			End If

			Return baseColor
		End Function

		''' <summary>
		''' Blend two colors
		''' </summary>
		Private Shared Function BlendColors(color1 As Color, color2 As Color, factor As Double) As Color
			' Limit factor range
			factor = Math.Max(BinaryResources.GetDouble(8), Math.Min(BinaryResources.GetDouble(9), factor))

			Dim r As Integer = CInt(color1.R * (BinaryResources.GetDouble(9) - factor) + color2.R * factor)
			Dim g As Integer = CInt(color1.G * (BinaryResources.GetDouble(9) - factor) + color2.G * factor)
			Dim b As Integer = CInt(color1.B * (BinaryResources.GetDouble(9) - factor) + color2.B * factor)

			Return Color.FromArgb(BinaryResources.GetInt(444), r, g, b)
		End Function

		''' <summary>
		''' Lighten color
		''' </summary>
		Private Shared Function LightenColor(baseColor As Color, factor As Double) As Color
			' Lightening is moving toward white
			Dim whiteish As Color = Color.White
			Return BlendColors(baseColor, whiteish, factor)
		End Function

		''' <summary>
		''' Darken color
		''' </summary>
		Private Shared Function DarkenColor(baseColor As Color, factor As Double) As Color
			Dim r As Integer = Math.Max(BinaryResources.GetInt(290), CInt(baseColor.R * (BinaryResources.GetDouble(9) - factor)))
			Dim g As Integer = Math.Max(BinaryResources.GetInt(290), CInt(baseColor.G * (BinaryResources.GetDouble(9) - factor)))
			Dim b As Integer = Math.Max(BinaryResources.GetInt(290), CInt(baseColor.B * (BinaryResources.GetDouble(9) - factor)))

			Return Color.FromArgb(BinaryResources.GetInt(444), r, g, b)
		End Function

		''' <summary>
		''' Blend with gray (for silty or clayey characteristics)
		''' </summary>
		Private Shared Function BlendWithGray(baseColor As Color, factor As Double) As Color
			Dim gray As Color = Color.FromArgb(BinaryResources.GetInt(373), BinaryResources.GetInt(373), BinaryResources.GetInt(373))
			Return BlendColors(baseColor, gray, factor)
		End Function

		''' <summary>
		''' Blend with brown (for organic characteristics)
		''' </summary>
		Private Shared Function BlendWithBrown(baseColor As Color, factor As Double) As Color
			Dim brown As Color = Color.FromArgb(BinaryResources.GetInt(1519), BinaryResources.GetInt(871), BinaryResources.GetInt(286))
			Return BlendColors(baseColor, brown, factor)
		End Function

		''' <summary>
		''' Blend with red (for rust discoloration, etc.)
		''' </summary>
		Private Shared Function BlendWithRed(baseColor As Color, factor As Double) As Color
			Dim red As Color = Color.FromArgb(BinaryResources.GetInt(1526), BinaryResources.GetInt(786), BinaryResources.GetInt(786))
			Return BlendColors(baseColor, red, factor)
		End Function

		''' <summary>
		''' Blend with yellow (for iron oxide, etc.)
		''' </summary>
		Private Shared Function BlendWithYellow(baseColor As Color, factor As Double) As Color
			Dim yellow As Color = Color.FromArgb(BinaryResources.GetInt(329), BinaryResources.GetInt(1350), BinaryResources.GetInt(427))
			Return BlendColors(baseColor, yellow, factor)
		End Function

		''' <summary>
		''' Assigns colors to soil layers with consideration for visual distinction
		''' </summary>
		''' <param name="soilLayers">List of soil layers to color</param>
		Public Shared Sub AssignColorsToProject(soilLayers As List(Of EarthPressure.SoilLayer2))
			Dim colorCount As New Dictionary(Of Color, Integer)()
			For Each soil In soilLayers
				' Get initial color
				Dim soilColor As Color = AssignSoilColor(soil, "")

				' Check if color is too similar to already used colors
				If colorCount.Count > BinaryResources.GetInt(1) Then
					Dim needsAdjustment As Boolean = BinaryResources.GetInt(1) <> 0
					For Each existingColor In colorCount.Keys
						If AreColorsSimilar(soilColor, existingColor) Then
							needsAdjustment = BinaryResources.GetInt(0) <> 0
							Exit For
						End If
					Next

					' If too similar, adjust
					If needsAdjustment Then
						soilColor = AdjustColorForDistinction(soilColor, colorCount.Keys.ToList())
					End If
				End If

				' Set color and update usage count
				soil.Color = soilColor

				If colorCount.ContainsKey(soilColor) Then
					colorCount(soilColor) += BinaryResources.GetInt(0)
				Else
					colorCount.Add(soilColor, BinaryResources.GetInt(0))
				End If
			Next
		End Sub

		''' <summary>
		''' Check if two colors are too similar
		''' </summary>
		Private Shared Function AreColorsSimilar(color1 As Color, color2 As Color) As Boolean
			' Calculate color difference
			Dim rd As Integer = Math.Abs(CInt(color1.R) - CInt(color2.R))
			Dim gd As Integer = Math.Abs(CInt(color1.G) - CInt(color2.G))
			Dim bd As Integer = Math.Abs(CInt(color1.B) - CInt(color2.B))

			' Color is considered similar if total difference is below threshold
			Return (rd + gd + bd) < BinaryResources.GetInt(76)
		End Function

		''' <summary>
		''' Adjust color to increase distinction from existing colors
		''' </summary>
		Private Shared Function AdjustColorForDistinction(baseColor As Color, existingColors As List(Of Color)) As Color
			Dim hueShift As Double = BinaryResources.GetDouble(69)
			Dim attempts As Integer = BinaryResources.GetInt(1)

			Do
				' Shift hue to get a visually distinct color
				Dim newColor As Color = ShiftHue(baseColor, hueShift * attempts)

				' Ensure sufficient brightness
				newColor = EnsureBrightness(newColor)

				' Check if still too similar to existing colors
				Dim isDistinct As Boolean = BinaryResources.GetInt(0) <> 0
				For Each existingColor As Color In existingColors
					If AreColorsSimilar(newColor, existingColor) Then
						isDistinct = BinaryResources.GetInt(1) <> 0
						Exit For
					End If
				Next

				If isDistinct Then
					Return newColor
				End If

				attempts += BinaryResources.GetInt(0)
			Loop While attempts <= BinaryResources.GetInt(21)

			' If all attempts fail, lighten the color instead
			Return LightenColor(baseColor, BinaryResources.GetDouble(82))
		End Function

		''' <summary>
		''' Shift color hue
		''' </summary>
		Private Shared Function ShiftHue(baseColor As Color, shift As Double) As Color
			Dim h As Single = baseColor.GetHue()
			Dim s As Single = baseColor.GetSaturation()
			Dim l As Single = baseColor.GetBrightness()

			Dim newHue As Single = CSng((h + shift * BinaryResources.GetDouble(719)) Mod BinaryResources.GetDouble(719))

			' Create new color
			Return ColorFromHSB(newHue, s, l)
		End Function

		''' <summary>
		''' Create color from HSB values
		''' </summary>
		Private Shared Function ColorFromHSB(hue As Single, saturation As Single, brightness As Single) As Color
			Dim r, g, b As Integer

			If saturation = BinaryResources.GetFloat(20) Then
				r = CInt(brightness * BinaryResources.GetFloat(83))
				g = CInt(brightness * BinaryResources.GetFloat(83))
				b = CInt(brightness * BinaryResources.GetFloat(83))
			Else
				Dim h As Single = hue / BinaryResources.GetFloat(63)
				Dim i As Integer = CInt(Math.Floor(h))
				Dim f As Single = h - i
				Dim p As Single = brightness * (BinaryResources.GetFloat(0) - saturation)
				Dim q As Single = brightness * (BinaryResources.GetFloat(0) - saturation * f)
				Dim t As Single = brightness * (BinaryResources.GetFloat(0) - saturation * (BinaryResources.GetFloat(0) - f))

				Select Case i
					Case 0
						r = CInt(brightness * BinaryResources.GetFloat(83))
						g = CInt(t * BinaryResources.GetFloat(83))
						b = CInt(p * BinaryResources.GetFloat(83))
					Case 1
						r = CInt(q * BinaryResources.GetFloat(83))
						g = CInt(brightness * BinaryResources.GetFloat(83))
						b = CInt(p * BinaryResources.GetFloat(83))
					Case 2
						r = CInt(p * BinaryResources.GetFloat(83))
						g = CInt(brightness * BinaryResources.GetFloat(83))
						b = CInt(t * BinaryResources.GetFloat(83))
					Case 3
						r = CInt(p * BinaryResources.GetFloat(83))
						g = CInt(q * BinaryResources.GetFloat(83))
						b = CInt(brightness * BinaryResources.GetFloat(83))
					Case 4
						r = CInt(t * BinaryResources.GetFloat(83))
						g = CInt(p * BinaryResources.GetFloat(83))
						b = CInt(brightness * BinaryResources.GetFloat(83))
					Case Else
						r = CInt(brightness * BinaryResources.GetFloat(83))
						g = CInt(p * BinaryResources.GetFloat(83))
						b = CInt(q * BinaryResources.GetFloat(83))
				End Select
			End If

			Return Color.FromArgb(BinaryResources.GetInt(444), r, g, b)
		End Function

		''' <summary>
		''' Get soil color (simplified version, no specific description)
		''' </summary>
		Public Shared Function GetSoilColor(soil As EarthPressure.SoilLayer2) As Color
			Return AssignSoilColor(soil)
		End Function

		''' <summary>
		''' Get color based on description
		''' </summary>
		Public Shared Function GetColorFromDescription(description As String, soilType As Integer) As Color
			' Create a temporary soil layer
			Dim tempSoil As New EarthPressure.SoilLayer2(True) With {
				.SoilType = soilType,
				.Description = description
			}

			Return AssignSoilColor(tempSoil, description)
		End Function

		''' <summary>
		''' Methods for handling different SPT correction methods
		''' </summary>
		Partial Public Class SptAdjuster
			''' <summary>
			''' Gets the appropriate SPT range based on correction method
			''' </summary>
			''' <param name="soilClassification">Soil classification (sand/clay/gravel)</param>
			''' <param name="method">Correction method</param>
			''' <returns>SPT range</returns>
			Public Shared Function GetAdjustedSPTRange(ByVal soilClassification As String,
													   ByVal method As CorrelationMode) As SptRange
				Select Case CInt(method)
					Case 0
						Return GetStandardSPTRange(soilClassification)
					Case BinaryResources.GetInt(0)
						Return GetIowaSPTRange(soilClassification)
					Case Else
						Return GetStandardSPTRange(soilClassification)
				End Select
			End Function


			''' <summary>
			''' Determine adjusted undrained shear strength based on correction method
			''' </summary>
			Public Shared Function GetAdjustedUndrainedShearStrength(ByVal soilClassification As String,
																	 ByVal sptValue As Double,
																	 ByVal method As CorrelationMode) As Double
				Select Case CInt(method)
					Case 0
						Return GetStandardSuFromSPT(soilClassification, sptValue)
					Case BinaryResources.GetInt(0)
						Return GetIowaSuFromSPT(soilClassification, sptValue)
					Case Else
						Return GetStandardSuFromSPT(soilClassification, sptValue)
				End Select
			End Function

			''' <summary>
			''' Determine soil classification based on correction method
			''' </summary>
			Public Shared Function GetAdjustedSoilClassification(ByVal sptValue As Double,
																 ByVal soilTypeString As String,
																 ByVal method As CorrelationMode) As String
				Select Case CInt(method)
					Case 0
						Return GetStandardSoilClassification(sptValue, soilTypeString)
					Case BinaryResources.GetInt(0)
						Return GetIowaSoilClassification(sptValue, soilTypeString)
					Case Else
						Return GetStandardSoilClassification(sptValue, soilTypeString)
				End Select
			End Function
		End Class

	End Class
End Module
