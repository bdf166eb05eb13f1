Partial Friend Module BoreholeImport

	Partial Public Class BoreholeRowExtractor
		''' <summary>Column headers of the borehole data tables, as the rows are keyed by them (the header text itself, as the pile table reader names its columns)</summary>
		Private Const ChKey02孔號 As String = "孔號"
		Private Const ChKey02開孔日期 As String = "開孔日期"
		Private Const ChKey02竣工日期 As String = "竣工日期"
		Private Const ChKey02備註 As String = "備註"
		Private Const ChKey02土層代號 As String = "土層代號"
		Private Const ChKey02土層編號 As String = "土層編號"
		Private Const ChKey02孔隙比 As String = "孔隙比"
		Private Const ChKey02地質描述 As String = "地質描述"
		Private Const ChKey02起始深度 As String = "起始深度"
		Private Const ChKey021工程編號 As String = "工程編號"
		''' <summary>
		''' ChKeyTypeE, ChKeyTypeY and ChKeyTypeX are single-letter column headers that each
		''' extractor stores in a different record field, so the same E column lands in Kind for
		''' locations, Stress for geology and Depth for SPT rows.
		''' </summary>
		Private Const ChKeyTypeE As String = "E"
		Private Const ChKeyTypeY As String = "Y"
		Private Const ChKeyTypeX As String = "X"

		''' <summary>
		''' Reads a key/value table in which each row names an item in its 關鍵字 cell and holds the
		''' value in its 數值 cell. Each item is looked up separately through FindRow, and a missing
		''' row or a row without a 數值 cell leaves that property at the value the new ProjectDetails
		''' starts with.
		''' </summary>
		Private Function ExtractProjectInfoOLD(table As BoringTable) As ProjectDetails
			Dim project As New ProjectDetails()
			' A Nothing or empty table yields a fresh ProjectDetails rather than Nothing, so
			' callers of this method get an object either way.
			If table Is Nothing OrElse table.Rows.Count = 0 Then Return project

			' [modify] 解析工程號、工程名稱、工程位置、年份
			Dim projectRow = FindRow(table, "關鍵字", "工程候/工程名稱/工程位置")
			If projectRow IsNot Nothing Then
				If projectRow.ContainsKey("數值") Then project.Id = projectRow("數值")
			End If
			Dim nameRow = FindRow(table, "關鍵字", "工程名稱")
			If nameRow IsNot Nothing Then
				If nameRow.ContainsKey("數值") Then project.Name = nameRow("數值")
			End If
			Dim locationRow = FindRow(table, "關鍵字", "工程位置")
			If locationRow IsNot Nothing Then
				If locationRow.ContainsKey("數值") Then project.Location = locationRow("數值")
			End If
			Dim yearRow = FindRow(table, "關鍵字", "年份")
			If yearRow IsNot Nothing Then
				If yearRow.ContainsKey("數值") Then project.Year = yearRow("數值")
			End If
			Dim remarksRow = FindRow(table, "關鍵字", "備註")
			If remarksRow IsNot Nothing Then
				If remarksRow.ContainsKey("數值") Then project.Remarks = remarksRow("數值")
			End If
			Dim contractorRow = FindRow(table, "關鍵字", "")
			If contractorRow IsNot Nothing Then
				If contractorRow.ContainsKey("數值") Then project.Contractor = contractorRow("數值")
			End If

			' [modify] 解析地面高程
			Dim elevationRow = FindRow(table, "關鍵字", "地面高程")
			If elevationRow IsNot Nothing Then
				' The elevation is the only value converted here. CDbl raises an exception for
				' text that is not a number, and that exception leaves this method; the other
				' fields are copied as plain text.
				If elevationRow.ContainsKey("數值") Then project.Elevation = CDbl(elevationRow("數值"))
			End If

			Return project
		End Function


		''' <summary>
		''' Linear scan that returns the first row whose key column exactly equals value. Rows
		''' without that column are passed over. Nothing is returned for a Nothing or empty table or
		''' when no row matches. When a keyword appears in several rows, only the first is ever
		''' found.
		''' </summary>
		Private Function FindRow(table As BoringTable, key As String, value As String) As Dictionary(Of String, String)
			If table Is Nothing OrElse table.Rows.Count = 0 Then Return Nothing

			For Each row In table.Rows
				If row.ContainsKey(key) AndAlso row(key) = value Then
					Return row
				End If
			Next

			Return Nothing
		End Function

		''' <summary>
		''' 解析<孔位坐標表>
		''' </summary>
		''' <param name="table"></param>
		Private Function ExtractLocations(table As BoringTable) As List(Of FieldRecord)
			Dim locations As New List(Of FieldRecord)()
			If table Is Nothing OrElse table.Rows.Count = 0 Then Return locations


			' Every row becomes a record, including any header line the table reader returned as
			' data; the test at the end of the loop decides what is kept.
			For Each row In table.Rows
				Dim locs As New FieldRecord()

				If row.ContainsKey(ChKey02孔號) Then
					locs.Id = row(ChKey02孔號)
				End If

				' Cells are copied as raw text. A row without a given column leaves that
				' FieldRecord property at its default.
				If row.ContainsKey(ChKeyTypeE) Then
					locs.Kind = row(ChKeyTypeE)
				End If

				If row.ContainsKey(ChKeyTypeY) Then
					locs.Origin = row(ChKeyTypeY)
				End If

				If row.ContainsKey(ChKeyTypeX) Then
					locs.Reference = row(ChKeyTypeX)
				End If

				If row.ContainsKey(ChKey02開孔日期) Then
					locs.Label = row(ChKey02開孔日期)
				End If

				If row.ContainsKey(ChKey02竣工日期) Then
					locs.Method = row(ChKey02竣工日期)
				End If

				If row.ContainsKey(ChKey02備註) Then
					locs.Remarks = row(ChKey02備註)
				End If

				' Rows without a 孔號 cell are dropped, as is a row whose 孔號 cell equals the header
				' text itself. An empty-string Id still passes this test.
				If locs.Id IsNot Nothing AndAlso locs.Id <> ChKey02孔號 Then
					locations.Add(locs)
				End If
			Next
			Return locations
		End Function

		''' <summary>
		''' 解析<地層資料表>
		''' </summary>
		''' <param name="table"></param>
		Private Function ExtractGeology(table As BoringTable) As List(Of GeologyRecord)
			Dim geologies As New List(Of GeologyRecord)()
			If table Is Nothing OrElse table.Rows.Count = 0 Then Return geologies

			' Same pattern as ExtractLocations, but the hole number goes into Label and the E and
			' Y columns are parsed as numbers.
			For Each row In table.Rows
				Dim geo As New GeologyRecord()

				If row.ContainsKey(ChKey02孔號) Then
					geo.Label = row(ChKey02孔號)
				End If

				If row.ContainsKey(ChKeyTypeE) Then
					' E and Y go through SafeParseDouble, while the remaining columns stay text.
					geo.Stress = SafeParseDouble(row(ChKeyTypeE))
				End If

				If row.ContainsKey(ChKeyTypeY) Then
					geo.Strain = SafeParseDouble(row(ChKeyTypeY))
				End If

				If row.ContainsKey(ChKey02土層代號) Then
					geo.Method = row(ChKey02土層代號)
				End If

				If row.ContainsKey(ChKey02孔隙比) Then
					geo.Notes = row(ChKey02孔隙比)
				End If

				If row.ContainsKey(ChKey02地質描述) Then
					geo.Description = row(ChKey02地質描述)
				End If

				' The same header-row filter as for locations, applied to Label.
				If geo.Label IsNot Nothing AndAlso geo.Label <> ChKey02孔號 Then
					geologies.Add(geo)
				End If
			Next

			Return geologies
		End Function

		''' <summary>
		''' 解析<水頭資料表>
		''' </summary>
		''' <param name="table"></param>
		Private Function ExtractPiezometricHead(ByRef table As BoringTable) As List(Of LayerRecord)
			Dim heads As New List(Of LayerRecord)()
			If table Is Nothing OrElse table.Rows.Count = 0 Then Return heads

			For Each row In table.Rows
				Dim ph As New LayerRecord()

				If row.ContainsKey(ChKey02孔號) Then
					ph.Label = row(ChKey02孔號)
				End If

				If row.ContainsKey(ChKey02起始深度) Then
					ph.Pressure = SafeParseDouble(row(ChKey02起始深度))
				End If

				If row.ContainsKey(ChKey021工程編號) Then
					ph.Unit = row(ChKey021工程編號)
				End If

				' A row is kept only if it has an 初始水頭 cell whose text parses as a Double, stored
				' in Temperature, and a label other than the header text. A missing cell just
				' skips the add. An unparseable one throws into the empty Catch, so that row is
				' dropped and the loop carries on with the next row.
				Try
					If row.ContainsKey("初始水頭") Then
						Dim temp = row("初始水頭")
						' TryParse leaves Temperature at 0 on failure, but the exception thrown
						' next means such a record never reaches the list.
						If Double.TryParse(temp, ph.Temperature) = False Then
							Throw New Exception()
						End If

						If ph.Label IsNot Nothing AndAlso ph.Label <> ChKey02孔號 Then
							heads.Add(ph)
						End If
					End If
				Catch ex As Exception

				End Try

			Next

			Return heads
		End Function


		''' <summary>
		''' 解析<地質參數表>
		''' </summary>
		''' <param name="table"></param>
		Private Function ExtractParameters(table As BoringTable) As List(Of BoreholeData)
			Dim parameters As New List(Of BoreholeData)()
			If table Is Nothing OrElse table.Rows.Count = 0 Then Return parameters

			' Unlike the other extractors, every parameter is copied as text with no numeric
			' parsing. The 備註 column is looked up by its literal header here, which has the same
			' text as ChKey02備註.
			For Each row In table.Rows
				Dim param As New BoreholeData()

				If row.ContainsKey(ChKey02土層編號) Then
					param.Test = row(ChKey02土層編號)
				End If

				If row.ContainsKey("快剪c1(t/m^2)") Then
					param.Batch = row("快剪c1(t/m^2)")
				End If

				If row.ContainsKey("快剪c2(t/m^2)") Then
					param.[Operator] = row("快剪c2(t/m^2)")
				End If

				If row.ContainsKey("快剪phi1(度)") Then
					param.Machine = row("快剪phi1(度)")
				End If

				If row.ContainsKey("快剪phi2(度)") Then
					param.Sieve = row("快剪phi2(度)")
				End If

				If row.ContainsKey("壓密c1(t/m^2)") Then
					param.Moisture = row("壓密c1(t/m^2)")
				End If

				If row.ContainsKey("壓密c2(t/m^2)") Then
					param.Density = row("壓密c2(t/m^2)")
				End If

				If row.ContainsKey("壓密phi1(度)") Then
					param.Porosity = row("壓密phi1(度)")
				End If

				If row.ContainsKey("壓密phi2(度)") Then
					param.Saturation = row("壓密phi2(度)")
				End If

				If row.ContainsKey("靜止土壓靜止K值") Then
					param.VoidRatio = row("靜止土壓靜止K值")
				End If

				If row.ContainsKey("無圍束單壓強度(KPa)") Then
					param.Plasticity = row("無圍束單壓強度(KPa)")
				End If

				If row.ContainsKey("單壓試驗應變(%)") Then
					param.Organic = row("單壓試驗應變(%)")
				End If

				If row.ContainsKey("備註") Then
					param.Remarks = row("備註")
				End If

				' Kept whenever 土層編號 is present and non-empty. This extractor does not compare the
				' key against its own header text as the others do.
				If param.Test IsNot Nothing AndAlso param.Test <> "" Then
					parameters.Add(param)
				End If
			Next

			Return parameters

		End Function


		''' <summary>
		''' 解析<標準貫入試驗結果表>
		''' </summary>
		''' <param name="table"></param>
		''' <returns></returns>
		Private Function ExtractSPTData(table As BoringTable) As List(Of SptRecord)
			Dim sptList As New List(Of SptRecord)()
			If table Is Nothing OrElse table.Rows.Count = 0 Then Return sptList

			' Each row becomes one SptRecord. Numeric columns go through SafeParseDouble or
			' SafeParseInteger, and text columns are copied as they are.
			For Each row In table.Rows
				Dim spt As New SptRecord()

				If row.ContainsKey(ChKey02孔號) Then
					spt.Label = row(ChKey02孔號)
				End If

				If row.ContainsKey(ChKeyTypeE) Then
					spt.Depth = SafeParseDouble(row(ChKeyTypeE))
				End If

				If row.ContainsKey(ChKeyTypeY) Then
					spt.Depth = SafeParseDouble(row(ChKeyTypeY))
				End If

				If row.ContainsKey(ChKey021工程編號) Then
					spt.Sequence = SafeParseInteger(row(ChKey021工程編號))
				End If

				If row.ContainsKey("落錘數") Then
					spt.Sequence = SafeParseDouble(row("落錘數"))
				End If

				If row.ContainsKey("lcm") Then
					spt.Thickness = SafeParseDouble(row("lcm"))
				End If

				If row.ContainsKey("土壤分類") Then
					spt.Method = row("土壤分類")
				End If

				If row.ContainsKey("地層") Then
					spt.Notes = row("地層")
				End If

				If row.ContainsKey("備註") Then
					spt.Remarks = row("備註")
				End If

				' Rows with no 孔號 cell, or with the header text in it, are left out.
				If spt.Label IsNot Nothing AndAlso spt.Label <> ChKey02孔號 Then
					sptList.Add(spt)
				End If
			Next

			Return sptList
		End Function


		''' <summary>
		''' 解析<土壤界限試驗結果表>
		''' </summary>
		''' <param name="table"></param>
		Private Function ExtractAtterbergLimits(table As BoringTable) As List(Of AtterbergRecord)
			Dim sptList As New List(Of AtterbergRecord)()
			If table Is Nothing OrElse table.Rows.Count = 0 Then Return sptList

			For Each row In table.Rows
				Dim spt As New AtterbergRecord()

				' This table is keyed by the 試驗孔號 column instead of 孔號, and the filter at the end
				' compares against that header text.
				If row.ContainsKey("試驗孔號") Then
					spt.Name2 = row("試驗孔號")
				End If

				If row.ContainsKey("試驗深度(m)") Then
					spt.Depth = SafeParseDouble(row("試驗深度(m)"))
				End If

				If row.ContainsKey("液性限度(%)") Then
					spt.Modulus = SafeParseDouble(row("液性限度(%)"))
				End If

				If row.ContainsKey("塑性限度(%)") Then
					spt.Poisson = SafeParseDouble(row("塑性限度(%)"))
				End If

				If row.ContainsKey("塑性指數") Then
					spt.LiquidLimit = SafeParseDouble(row("塑性指數"))
				End If

				If row.ContainsKey("按重量含水量(%)") Then
					spt.PlasticLimit = SafeParseDouble(row("按重量含水量(%)"))
				End If

				If row.ContainsKey("實驗成果說明") Then
					spt.Description = row("實驗成果說明")
				End If

				' Drops rows with no 試驗孔號 cell and any row repeating that header text.
				If spt.Name2 IsNot Nothing AndAlso spt.Name2 <> "試驗孔號" Then
					sptList.Add(spt)
				End If
			Next

			Return sptList
		End Function


		''' <summary>
		''' 解析<三軸試驗結果表>[Detail]
		''' </summary>
		''' <param name="table"></param>
		Private Function ExtractTriaxialTests(table As BoringTable) As List(Of TriaxialTest)
			Dim sptList As New List(Of TriaxialTest)()
			If table Is Nothing OrElse table.Rows.Count = 0 Then Return sptList

			For Each row In table.Rows
				Dim spt As New TriaxialTest()

				' As in ExtractAtterbergLimits, the 試驗孔號 column identifies the row and drives the
				' header-row filter.
				If row.ContainsKey("試驗孔號") Then
					spt.LocationName = row("試驗孔號")
				End If

				If row.ContainsKey("試驗深度") Then
					spt.Depth = SafeParseDouble(row("試驗深度"))
				End If

				If row.ContainsKey("體積應變ε(%)") Then
					spt.MoistureContent = SafeParseDouble(row("體積應變ε(%)"))
				End If

				If row.ContainsKey("比ε(%)") Then
					spt.DryDensity = SafeParseDouble(row("比ε(%)"))
				End If

				If row.ContainsKey("比σ") Then
					spt.VoidRatio = SafeParseDouble(row("比σ"))
				End If

				If row.ContainsKey("試驗方法") Then
					spt.TestType = row("試驗方法")
				End If

				If row.ContainsKey("實驗成果說明") Then
					spt.Remarks = row("實驗成果說明")
				End If

				' Only rows with a 試驗孔號 value other than the header text itself are returned.
				If spt.LocationName IsNot Nothing AndAlso spt.LocationName <> "試驗孔號" Then
					sptList.Add(spt)
				End If
			Next

			Return sptList
		End Function

	End Class

End Module
