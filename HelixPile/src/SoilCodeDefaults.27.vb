' Fills a two-dimensional text grid with labels and values for the factors of one soil code case,
' laid out one entry per row. The single routine works in two passes. First it counts how many
' rows the given flags and case settings need and re-dimensions the caller's array to fit. Then it
' writes the rows in a fixed order: an optional header, the additional load, overstress and
' drive-active rows, the main factor list in one of two layouts chosen by
' UnitConversions.StageCount, and the optional snow and crane rows. Each sizing check is paired
' with a writing block that must stay under the same condition.
Partial Module SoilCodeDefaults

	''' <summary>
	''' The caller gets back a freshly sized table. Of the other ByRef parameters, only their values
	''' are read here. Row starts before the first index, and every entry advances it by the same
	''' resource step before writing. The position of each row therefore depends only on how many
	''' entries were written before it.
	''' </summary>
	Sub GenerateSoilCodeCaseTableVertical_AASHTODES(ByRef table As String(,), ByRef soilCase As SoilCodeCase, ByVal includeHeader As Boolean, ByVal caseTitle As String, ByRef hasNails As Boolean, ByRef showNailSkin As Boolean, ByRef showNailTests As Boolean, ByRef showBearing As Boolean, ByRef forceDriveActive As Boolean, ByVal showBearingMSE As Boolean, Optional ByVal additionalLoad As AdditionalLoad = Nothing)

		Dim row As Integer = -1
		' VerticalLength counts value rows. The base taken from CanadianCaseFactorC covers the
		' rows written unconditionally. Each check below adds room for an optional row and must
		' test exactly what its writing block tests. Otherwise a write runs past the array bound,
		' or trailing cells are left as Nothing.
		Dim VerticalLength As Integer = BinaryResources.GetInt(CanadianCaseFactorC)

		' Pairs with the skin-factor row, which is written only when user geo factors are not
		' allowed.
		If soilCase.AllowFSgeoUSER = False Then
			VerticalLength += BinaryResources.GetInt(0)
		End If
		' ExcavateCaseCode covers the nail rows written whenever hasNails is set. The nested
		' checks add the optional nail skin and nail test rows, which are only reached when
		' hasNails is also true.
		If hasNails Then
			VerticalLength += BinaryResources.GetInt(ExcavateCaseCode)
			If showNailSkin Then
				VerticalLength += BinaryResources.GetInt(0)
			End If
			If showNailTests Then
				VerticalLength += BinaryResources.GetInt(0)
			End If
		End If
		' Pairs with the single additional-load row written right after the header.
		If additionalLoad IsNot Nothing Then
			VerticalLength += BinaryResources.GetInt(0)
		End If
		If showBearing Then
			VerticalLength += BinaryResources.GetInt(0)
		End If
		' The snow row exists only when its maximum differs from GetDouble(9). The same test
		' guards the write near the end.
		If soilCase.FS_SNOW.ValMax <> BinaryResources.GetDouble(9) Then
			VerticalLength += BinaryResources.GetInt(0)
		End If
		' The inline If turns the equality test into a number, which is compared with GetInt(1).
		' The non-short-circuit And then combines that with the greater-than test, so both
		' comparisons always run. The identical expression guards the crane write near the end, so
		' the two must be edited together.
		If If(soilCase.FS_CRANE_DL.ValMax = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) And soilCase.FS_CRANE_DL.ValMax > BinaryResources.GetDouble(8) Then
			VerticalLength += BinaryResources.GetInt(0)
		End If
		If If(soilCase.FS_CRANE_LL.ValMax = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) And soilCase.FS_CRANE_LL.ValMax > BinaryResources.GetDouble(8) Then
			VerticalLength += BinaryResources.GetInt(0)
		End If
		' Pairs with the flood block, which writes a coastal row and a non-coastal row.
		If soilCase.HasFloodFactor Then
			VerticalLength += BinaryResources.GetInt(3)
		End If

		' AndAlso skips the whole test when no custom drive factor is set. Inside it, Or evaluates
		' both UseAccidentalCombination and forceDriveActive.
		If soilCase.UseCustomFS_DriveActive AndAlso (soilCase.UseAccidentalCombination Or forceDriveActive) Then
			VerticalLength += BinaryResources.GetInt(0)
		End If
		If soilCase.HasOverstress Then
			VerticalLength += BinaryResources.GetInt(0)
		End If

		If showBearingMSE Then
			VerticalLength += BinaryResources.GetInt(0)
		End If


		' ReDim without Preserve replaces the caller's array, so earlier contents are lost and
		' every cell starts as Nothing. The first dimension holds the columns addressed as
		' GetInt(1) for labels and GetInt(0) for values. The second dimension holds the rows.
		If Not includeHeader Then
			ReDim table(BinaryResources.GetInt(3) - 1, VerticalLength + BinaryResources.GetInt(0) - 1)
		Else

			' With a header, GetInt(2) extra rows are reserved for the title, case-name and
			' fixed-text entries written below.
			ReDim table(BinaryResources.GetInt(3) - 1, VerticalLength + BinaryResources.GetInt(2) + BinaryResources.GetInt(0) - 1)

			' Both branches write the same three entries (title, soil case name, a fixed decoded
			' text) and differ only in the label texts. This follows the same StageCount split
			' used for the factor section.
			If UnitConversions.StageCount = BinaryResources.GetInt(0) Then

				row += BinaryResources.GetInt(0)

				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58713)
				table(BinaryResources.GetInt(0), row) = caseTitle

				row += BinaryResources.GetInt(0)

				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 59920)
				table(BinaryResources.GetInt(0), row) = soilCase.Name

				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 60374)
				table(BinaryResources.GetInt(0), row) = TextDecoder.Decode("", 61898)

			Else

				row += BinaryResources.GetInt(0)

				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 57626)
				table(BinaryResources.GetInt(0), row) = caseTitle

				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 60988)

				table(BinaryResources.GetInt(0), row) = soilCase.Name

				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 60261)
				table(BinaryResources.GetInt(0), row) = TextDecoder.Decode("", 59072)

			End If

		End If

		' The label goes in one cell. The value cell is assembled from several parts so that the
		' load name, fixed texts, GeometryHelpers.ConfigTextTwo and the rounded value form one
		' string.
		If additionalLoad IsNot Nothing Then

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 60188)

			' Parts are stored by index, and String.Concat joins them in index order. The order of
			' the text therefore follows the indices, not the order of the assignments. Any slot
			' left unassigned stays Nothing and contributes nothing.
			Dim loadParts(BinaryResources.GetInt(FactorDdrag) - 1) As String
			loadParts(BinaryResources.GetInt(1)) = additionalLoad.Name
			loadParts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63501)
			loadParts(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextTwo
			loadParts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63279)
			' The load value is rounded to GetInt(2) decimal places before being converted to
			' text.
			loadParts(BinaryResources.GetInt(ExcavateCaseCode)) = CStr(Math.Round(additionalLoad.Value, BinaryResources.GetInt(2)))
			table(BinaryResources.GetInt(0), row) = String.Concat(loadParts)
		End If

		If soilCase.HasOverstress Then

			row += BinaryResources.GetInt(0)

			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 60328)
			' The stored overstress is multiplied by GetDouble(88) and rounded to GetInt(0)
			' decimals. The & operator then converts the number to text and appends the decoded
			' suffix.
			table(BinaryResources.GetInt(0), row) = Math.Round(soilCase.Overstress * BinaryResources.GetDouble(88), BinaryResources.GetInt(0)) & TextDecoder.Decode("", 59238)

		End If

		' Uses the same condition as the sizing pass, so the reserved row is always filled.
		If soilCase.UseCustomFS_DriveActive AndAlso (soilCase.UseAccidentalCombination Or forceDriveActive) Then

			row += BinaryResources.GetInt(0)

			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 61427)
			' A numeric factor assigned into a String cell is converted implicitly. The same
			' happens for every direct factor row below.
			table(BinaryResources.GetInt(0), row) = soilCase.FS_DriveActive
		End If

		' StageCount selects between two layouts that write the same rows for the same flags,
		' which the sizing pass relies on. When it equals GetInt(0), factors are shown as stored.
		' Otherwise the resistance-side rows are shown as GetDouble(9) divided by the factor,
		' rounded, with their labels built around Chr(GetInt(421)).
		If UnitConversions.StageCount = BinaryResources.GetInt(0) Then

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 63689)
			table(BinaryResources.GetInt(0), row) = soilCase.F_EQ

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 63320)
			table(BinaryResources.GetInt(0), row) = soilCase.F_LV

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58678)
			table(BinaryResources.GetInt(0), row) = soilCase.F_LP

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 57891)
			table(BinaryResources.GetInt(0), row) = soilCase.F_ANCH_T

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 61932)
			table(BinaryResources.GetInt(0), row) = soilCase.F_ANCH_P

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 62613)
			table(BinaryResources.GetInt(0), row) = soilCase.F_Fr

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 62981)
			table(BinaryResources.GetInt(0), row) = soilCase.F_C

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 62951)
			table(BinaryResources.GetInt(0), row) = soilCase.F_Su

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 61236)
			' The drive-earth row can carry extra text on the same cell. The custom active and
			' at-rest values are appended only when they differ from F_DriveEarth, and then the
			' global-multiplier suffix is added. None of this adds a row, so none of it is counted
			' in the sizing pass.
			table(BinaryResources.GetInt(0), row) = soilCase.F_DriveEarth

			If soilCase.UseCustomFS_DriveActive Then
				If soilCase.FS_DriveActive <> soilCase.F_DriveEarth Then
					table(BinaryResources.GetInt(0), row) &= TextDecoder.Decode("", 63090) & soilCase.FS_DriveActive
				End If
			End If

			If soilCase.UseCustomFS_DriveActive Then
				If soilCase.FS_DriveAtRest <> soilCase.F_DriveEarth Then
					table(BinaryResources.GetInt(0), row) &= TextDecoder.Decode("", 57385) & soilCase.FS_DriveAtRest
				End If
			End If

			If soilCase.UseGlobalMultiplierInParatie Then
				table(BinaryResources.GetInt(0), row) &= TextDecoder.Decode("", 59642)
			End If

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58852)
			table(BinaryResources.GetInt(0), row) = soilCase.F_RES

			' The suffix is appended only when both flags are set. And evaluates both properties
			' even when the first is False.
			If soilCase.UseGlobalMultiplierInParatie And soilCase.DivideRatEnd Then
				table(BinaryResources.GetInt(0), row) &= TextDecoder.Decode("", 57604)
			End If

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 61647)
			table(BinaryResources.GetInt(0), row) = soilCase.F_WaterDR

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 63045)
			table(BinaryResources.GetInt(0), row) = soilCase.F_WaterRES

			If soilCase.HasFloodFactor Then
				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58089)

				' Flood factors are formatted through ReportAashtoLFstring instead of being
				' converted directly like the neighbouring rows.
				table(BinaryResources.GetInt(0), row) = ReportAashtoLFstring(soilCase.FS_FLOOD_COASTAL)

				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 61579)
				table(BinaryResources.GetInt(0), row) = ReportAashtoLFstring(soilCase.FS_FLOOD_NONCOASTAL)
			End If

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 61366)
			table(BinaryResources.GetInt(0), row) = soilCase.F_HYDgDST

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 62026)
			table(BinaryResources.GetInt(0), row) = soilCase.F_HYDgSTAB

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58459)
			table(BinaryResources.GetInt(0), row) = soilCase.F_gDSTAB

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 59397)
			table(BinaryResources.GetInt(0), row) = soilCase.F_gSTAB

			If showBearing Then
				row += BinaryResources.GetInt(0)
				' The bearing label wraps GeometryHelpers.ConfigTextTwo between two decoded texts.
				' The value is GetDouble(9) divided by F_Bearing, rounded to GetInt(2) decimals,
				' and this holds in both layouts.
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 63226) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61977)
				table(BinaryResources.GetInt(0), row) = Math.Round(BinaryResources.GetDouble(9) / soilCase.F_Bearing, BinaryResources.GetInt(2))
			End If
			If showBearingMSE Then
				row += BinaryResources.GetInt(0)
				' Same construction as the bearing row but with F_BearingMSE and a different label
				' tail. It is written only when showBearingMSE is set, matching its sizing check.
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 63226) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59274)
				table(BinaryResources.GetInt(0), row) = Math.Round(BinaryResources.GetDouble(9) / soilCase.F_BearingMSE, BinaryResources.GetInt(2))
			End If
			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58904)
			' The wall row is always written. When UseWallFS is off, a fixed decoded text fills
			' the cell in place of F_Wall.
			If soilCase.UseWallFS Then
				table(BinaryResources.GetInt(0), row) = soilCase.F_Wall
			Else
				table(BinaryResources.GetInt(0), row) = TextDecoder.Decode("", 61547)
			End If

			If soilCase.AllowFSgeoUSER = False Then

				row += BinaryResources.GetInt(0)

				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 61553)
				' The skin factor is shown as stored, with a decoded suffix appended after the &
				' conversion.
				table(BinaryResources.GetInt(0), row) = soilCase.F_Qskin & TextDecoder.Decode("", 57885)
			End If

			' The optional skin and test rows come first. Then four nail rows follow
			' unconditionally, which together make the rows counted through ExcavateCaseCode.
			If hasNails Then
				If showNailSkin Then
					row += BinaryResources.GetInt(0)
					table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 61590)
					table(BinaryResources.GetInt(0), row) = soilCase.F_QskinNails
				End If

				If showNailTests Then
					row += BinaryResources.GetInt(0)
					table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 59680)
					table(BinaryResources.GetInt(0), row) = soilCase.F_QskinNailsTests
				End If

				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58199)
				table(BinaryResources.GetInt(0), row) = soilCase.F_PL

				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 57703)
				table(BinaryResources.GetInt(0), row) = soilCase.F_FrNailM

				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 60550)
				table(BinaryResources.GetInt(0), row) = soilCase.F_CnailM

				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 63109)
				table(BinaryResources.GetInt(0), row) = soilCase.F_SuNailM
			End If

		Else

			' This layout shows resistance-side factors inverted. Load-side factors such as F_EQ,
			' F_LV and F_Fr are still shown as stored.
			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 63294)
			table(BinaryResources.GetInt(0), row) = soilCase.F_EQ

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 57935)
			table(BinaryResources.GetInt(0), row) = soilCase.F_LV

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 57839)
			table(BinaryResources.GetInt(0), row) = soilCase.F_LP

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 61571)
			table(BinaryResources.GetInt(0), row) = soilCase.F_ANCH_T

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 59355)
			table(BinaryResources.GetInt(0), row) = soilCase.F_ANCH_P

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58518)
			table(BinaryResources.GetInt(0), row) = soilCase.F_Fr

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 60887)
			table(BinaryResources.GetInt(0), row) = soilCase.F_C

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 60347)
			table(BinaryResources.GetInt(0), row) = soilCase.F_Su

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 57746)
			table(BinaryResources.GetInt(0), row) = soilCase.F_DriveEarth

			If soilCase.UseCustomFS_DriveActive Then
				If soilCase.FS_DriveActive <> soilCase.F_DriveEarth Then
					table(BinaryResources.GetInt(0), row) &= TextDecoder.Decode("", 63090) & soilCase.FS_DriveActive
				End If
			End If

			If soilCase.UseCustomFS_DriveActive Then
				If soilCase.FS_DriveAtRest <> soilCase.F_DriveEarth Then
					table(BinaryResources.GetInt(0), row) &= TextDecoder.Decode("", 57385) & soilCase.FS_DriveAtRest
				End If
			End If

			If soilCase.UseGlobalMultiplierInParatie Then
				table(BinaryResources.GetInt(0), row) &= TextDecoder.Decode("", 59642)
			End If

			row += BinaryResources.GetInt(0)
			' The label is assembled around Chr(GetInt(421)). The inverted F_RES value below is
			' rounded to GetInt(3) decimals, whereas the other inverted rows use GetInt(2).
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 63605) & Chr(BinaryResources.GetInt(421)) & TextDecoder.Decode("", 59432)
			table(BinaryResources.GetInt(0), row) = Math.Round(BinaryResources.GetDouble(9) / soilCase.F_RES, BinaryResources.GetInt(3))

			' Appends the same suffix as the stored-value layout, under the same two-flag test.
			If soilCase.UseGlobalMultiplierInParatie And soilCase.DivideRatEnd Then
				table(BinaryResources.GetInt(0), row) &= TextDecoder.Decode("", 57604)
			End If

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58356)
			table(BinaryResources.GetInt(0), row) = soilCase.F_WaterDR

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 61966) & Chr(BinaryResources.GetInt(421)) & TextDecoder.Decode("", 63280)
			' The water resistance factor is inverted as GetDouble(9) divided by F_WaterRES,
			' rounded to GetInt(2) decimals.
			table(BinaryResources.GetInt(0), row) = Math.Round(BinaryResources.GetDouble(9) / soilCase.F_WaterRES, BinaryResources.GetInt(2))

			If soilCase.HasFloodFactor Then
				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58089)

				table(BinaryResources.GetInt(0), row) = ReportAashtoLFstring(soilCase.FS_FLOOD_COASTAL)

				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 61579)
				table(BinaryResources.GetInt(0), row) = ReportAashtoLFstring(soilCase.FS_FLOOD_NONCOASTAL)
			End If

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 60319)
			table(BinaryResources.GetInt(0), row) = soilCase.F_HYDgDST

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 60622) & Chr(BinaryResources.GetInt(421)) & TextDecoder.Decode("", 61240)
			' The stabilising hydraulic factor is inverted, while the destabilising one on the row
			' above is shown as stored.
			table(BinaryResources.GetInt(0), row) = Math.Round(BinaryResources.GetDouble(9) / soilCase.F_HYDgSTAB, BinaryResources.GetInt(2))

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 61165)
			table(BinaryResources.GetInt(0), row) = soilCase.F_gDSTAB

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 60701) & Chr(BinaryResources.GetInt(421)) & TextDecoder.Decode("", 61188)
			' The stabilising factor is inverted in the same way, while its destabilising
			' counterpart on the previous row is not.
			table(BinaryResources.GetInt(0), row) = Math.Round(BinaryResources.GetDouble(9) / soilCase.F_gSTAB, BinaryResources.GetInt(2))

			If showBearing Then
				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 63226) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61977)
				table(BinaryResources.GetInt(0), row) = Math.Round(BinaryResources.GetDouble(9) / soilCase.F_Bearing, BinaryResources.GetInt(2))
			End If
			If showBearingMSE Then
				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 63226) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59274)
				table(BinaryResources.GetInt(0), row) = Math.Round(BinaryResources.GetDouble(9) / soilCase.F_BearingMSE, BinaryResources.GetInt(2))
			End If

			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58987)
			If soilCase.UseWallFS Then
				table(BinaryResources.GetInt(0), row) = soilCase.F_Wall
			Else
				table(BinaryResources.GetInt(0), row) = TextDecoder.Decode("", 63535)
			End If

			If soilCase.AllowFSgeoUSER = False Then
				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58026) & Chr(BinaryResources.GetInt(421)) & TextDecoder.Decode("", 57854)
				' The inverted skin factor is rounded first. The & operator then converts it to
				' text and appends the decoded suffix.
				table(BinaryResources.GetInt(0), row) = Math.Round(BinaryResources.GetDouble(9) / soilCase.F_Qskin, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63189)
			End If

			If hasNails Then
				If showNailSkin Then
					row += BinaryResources.GetInt(0)
					' The nail skin and nail test labels share the same tail text after
					' Chr(GetInt(421)). Both values are inverted and rounded to GetInt(2)
					' decimals.
					table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 61590) & Chr(BinaryResources.GetInt(421)) & TextDecoder.Decode("", 58367)
					table(BinaryResources.GetInt(0), row) = Math.Round(BinaryResources.GetDouble(9) / soilCase.F_QskinNails, BinaryResources.GetInt(2))
				End If

				If showNailTests Then
					row += BinaryResources.GetInt(0)
					table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 59261) & Chr(BinaryResources.GetInt(421)) & TextDecoder.Decode("", 58367)
					table(BinaryResources.GetInt(0), row) = Math.Round(BinaryResources.GetDouble(9) / soilCase.F_QskinNailsTests, BinaryResources.GetInt(2))
				End If

				' The four remaining nail factors are shown as stored, even in this layout.
				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 62687)
				table(BinaryResources.GetInt(0), row) = soilCase.F_PL

				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58293)
				table(BinaryResources.GetInt(0), row) = soilCase.F_FrNailM

				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 59851)
				table(BinaryResources.GetInt(0), row) = soilCase.F_CnailM

				row += BinaryResources.GetInt(0)
				table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 62306)
				table(BinaryResources.GetInt(0), row) = soilCase.F_SuNailM

			End If

		End If

		' The snow and crane rows are written after whichever layout ran, so they are always the
		' last entries. Their values are the ValMax figures rounded to GetInt(2) decimals, not
		' inverted.
		If soilCase.FS_SNOW.ValMax <> BinaryResources.GetDouble(9) Then
			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 58794) & Chr(BinaryResources.GetInt(421)) & TextDecoder.Decode("", 58944)
			table(BinaryResources.GetInt(0), row) = Math.Round(soilCase.FS_SNOW.ValMax, BinaryResources.GetInt(2))
		End If

		' The guard must match the sizing check exactly. The dead-load and live-load crane rows
		' share the label prefix and differ only in the tail text.
		If If(soilCase.FS_CRANE_DL.ValMax = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) And soilCase.FS_CRANE_DL.ValMax > BinaryResources.GetDouble(8) Then
			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 59792) & Chr(BinaryResources.GetInt(421)) & TextDecoder.Decode("", 58500)
			table(BinaryResources.GetInt(0), row) = Math.Round(soilCase.FS_CRANE_DL.ValMax, BinaryResources.GetInt(2))
		End If
		If If(soilCase.FS_CRANE_LL.ValMax = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) And soilCase.FS_CRANE_LL.ValMax > BinaryResources.GetDouble(8) Then
			row += BinaryResources.GetInt(0)
			table(BinaryResources.GetInt(1), row) = TextDecoder.Decode("", 59792) & Chr(BinaryResources.GetInt(421)) & TextDecoder.Decode("", 62109)
			table(BinaryResources.GetInt(0), row) = Math.Round(soilCase.FS_CRANE_LL.ValMax, BinaryResources.GetInt(2))
		End If

	End Sub

End Module
