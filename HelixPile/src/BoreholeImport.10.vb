' Turns the rows of pile-related record tables into typed record lists. Every extractor walks the
' table's rows, each a dictionary from column header to cell text, and starts a fresh record per
' row. It copies only the cells whose headers are present in that row, then keeps the record only
' if its identifying field is not Nothing or "". Numeric cells go through SafeParseDouble or
' SafeParseInteger, which return an empty nullable instead of throwing, so one unreadable cell
' leaves one field without a value rather than stopping the import. The extractors share no state
' and do not depend on each other, so they can be called in any order.
Option Compare Text

Partial Module BoreholeImport

    Partial Public Class BoreholeRowExtractor

        ''' <summary>
        ''' 从沉桩记录表中提取桩信息
        ''' </summary>
        Private Function ExtractPiles(ByVal table As BoreholeImport.BoringTable) As System.Collections.Generic.List(Of BoreholeImport.PileRecord)
            ' The list is created before the guard so callers get an empty list, never Nothing,
            ' when the table is missing or has no rows.
            Dim piles = New System.Collections.Generic.List(Of BoreholeImport.PileRecord)()
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return piles
            ' Rows are visited in table order, and the kept records keep that order.
            For Each row As System.Collections.Generic.Dictionary(Of String, String) In table.Rows
                Dim pile = New BoreholeImport.PileRecord()
                ' Each ContainsKey guard avoids a KeyNotFoundException on the indexer. A column
                ' absent from this row leaves the property at its default, so rows with different
                ' header sets can share one loop.
                If row.ContainsKey("桩号") Then pile.Id = row("桩号")
                If row.ContainsKey("桩类型") Then pile.Name3 = row("桩类型")
                If row.ContainsKey("桩顶标高") Then pile.Category = row("桩顶标高")
                ' Numeric columns are parsed. For example, "12.5" gives 12.5, while "", "  " or
                ' "abc" give a Nullable with no value, which stays distinct from a real 0.
                If row.ContainsKey("桩长") Then pile.Length = SafeParseDouble(row("桩长"))
                If row.ContainsKey("X坐标") Then pile.Width = SafeParseDouble(row("X坐标"))
                If row.ContainsKey("Y坐标") Then pile.Height = SafeParseDouble(row("Y坐标"))
                If row.ContainsKey("孔位高程") Then pile.Capacity = SafeParseDouble(row("孔位高程"))
                ' This elevation column and the design pile-top column further down are copied as
                ' raw text, not parsed, so any unit suffix in the cell survives.
                If row.ContainsKey("设计桩顶高程") Then pile.Material = row("设计桩顶高程")
                If row.ContainsKey("Z坐标") Then pile.Thickness = SafeParseDouble(row("Z坐标"))
                If row.ContainsKey("入土深度") Then pile.Perimeter = SafeParseDouble(row("入土深度"))
                If row.ContainsKey("承台基础坐标面积") Then pile.BaseArea = SafeParseDouble(row("承台基础坐标面积"))
                If row.ContainsKey("桩形状") Then pile.Shape = row("桩形状")
                If row.ContainsKey("桩直径和宽") Then pile.Dimension = SafeParseDouble(row("桩直径和宽"))
                If row.ContainsKey("桩勾部直径") Then pile.Weight = SafeParseDouble(row("桩勾部直径"))
                If row.ContainsKey("桩勾部长") Then pile.Stiffness = SafeParseDouble(row("桩勾部长"))
                If row.ContainsKey("设计桩顶标高") Then pile.Orientation = row("设计桩顶标高")
                If row.ContainsKey("孔深") Then pile.Tolerance = SafeParseDouble(row("孔深"))
                If row.ContainsKey("备注") Then pile.Remarks = row("备注")
                If row.ContainsKey("桩材料") Then pile.Grade = row("桩材料")
                If row.ContainsKey("混凝土标号") Then pile.Manufacturer = row("混凝土标号")
                If row.ContainsKey("桩角度") Then pile.Finish = row("桩角度")
                ' Only Nothing and "" are rejected here, so an ID of only spaces such as "  " is
                ' still kept, unlike the parsers, which treat whitespace as blank.
                If pile.Id IsNot Nothing AndAlso pile.Id <> "" Then
                    piles.Add(pile)
                End If
            Next
            Return piles
        End Function

        ''' <summary>
        ''' 从成孔成桩记录表中提取钻孔详情
        ''' </summary>
        Private Function ExtractBoredDetails(ByVal table As BoreholeImport.BoringTable) As System.Collections.Generic.List(Of BoreholeImport.BoredDetail)
            Dim details = New System.Collections.Generic.List(Of BoreholeImport.BoredDetail)()
            ' A null or empty table returns the empty list built above.
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return details
            For Each row As System.Collections.Generic.Dictionary(Of String, String) In table.Rows
                Dim detail = New BoreholeImport.BoredDetail()
                If row.ContainsKey("钻机编号") Then detail.RunId = row("钻机编号")
                If row.ContainsKey("开钻时间") Then detail.StartTime = row("开钻时间")
                If row.ContainsKey("桩心坐标") Then detail.DrillerName = row("桩心坐标")
                If row.ContainsKey("实孔完成深度") Then detail.RigType = row("实孔完成深度")
                If row.ContainsKey("成桩时间") Then detail.SampleNumber = row("成桩时间")
                ' The header must include the "(cm)" suffix to match. A header written without it
                ' is treated as absent, and Diameter stays unset.
                If row.ContainsKey("孔径(cm)") Then detail.Diameter = SafeParseDouble(row("孔径(cm)"))
                If row.ContainsKey("备注") Then detail.Remarks = row("备注")
                If row.ContainsKey("孔号") Then detail.Notes = row("孔号")
                ' Detail rows are keyed by RunId. A row without a rig number is dropped even if
                ' its other cells are filled.
                If detail.RunId IsNot Nothing AndAlso detail.RunId <> "" Then
                    details.Add(detail)
                End If
            Next
            Return details
        End Function

        ''' <summary>
        ''' 从打桩记录表中提取打桩详情
        ''' </summary>
        Private Function ExtractDrivenDetails(ByVal table As BoreholeImport.BoringTable) As System.Collections.Generic.List(Of BoreholeImport.DrivenDetail)
            Dim details = New System.Collections.Generic.List(Of BoreholeImport.DrivenDetail)()
            ' A null or empty table returns the empty list built above.
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return details
            For Each row As System.Collections.Generic.Dictionary(Of String, String) In table.Rows
                Dim detail = New BoreholeImport.DrivenDetail()
                If row.ContainsKey("桩号") Then detail.TestId = row("桩号")
                If row.ContainsKey("打桩机编号") Then detail.Tester = row("打桩机编号")
                If row.ContainsKey("桩锤号") Then detail.Equipment = row("桩锤号")
                If row.ContainsKey("锤高(cm)") Then detail.Pressure = SafeParseDouble(row("锤高(cm)"))
                If row.ContainsKey("制桩时间") Then detail.Condition = row("制桩时间")
                ' This column goes through the integer parser, so a decimal cell like "2.5" fails
                ' Integer.TryParse and leaves Repetitions without a value, while "3" gives 3.
                If row.ContainsKey("沉桩后距右侧(cm)") Then detail.Repetitions = SafeParseInteger(row("沉桩后距右侧(cm)"))
                If row.ContainsKey("桩长(m)") Then detail.Temperature = SafeParseDouble(row("桩长(m)"))
                If row.ContainsKey("起吊时间") Then detail.Observation = row("起吊时间")
                If row.ContainsKey("开打时间") Then detail.Outcome = row("开打时间")
                If row.ContainsKey("备注") Then detail.Remarks = row("备注")
                ' The record is kept only when the pile-number cell produced a non-empty TestId.
                If detail.TestId IsNot Nothing AndAlso detail.TestId <> "" Then
                    details.Add(detail)
                End If
            Next
            Return details
        End Function

        ''' <summary>
        ''' 从检验检测记录表中提取桩检测记录
        ''' </summary>
        Private Function ExtractPileTests(ByVal table As BoreholeImport.BoringTable) As System.Collections.Generic.List(Of BoreholeImport.PileTest)
            Dim tests = New System.Collections.Generic.List(Of BoreholeImport.PileTest)()
            ' A null or empty table returns the empty list built above.
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return tests
            For Each row As System.Collections.Generic.Dictionary(Of String, String) In table.Rows
                Dim test = New BoreholeImport.PileTest()
                If row.ContainsKey("桩号") Then test.WellId = row("桩号")
                If row.ContainsKey("测试时间") Then test.Aquifer = row("测试时间")
                If row.ContainsKey("测试单位") Then test.Source = row("测试单位")
                If row.ContainsKey("报告编号") Then test.Status = row("报告编号")
                If row.ContainsKey("测得桩长(m)") Then test.Level = SafeParseDouble(row("测得桩长(m)"))
                If row.ContainsKey("存在问题及处理") Then test.Remarks = row("存在问题及处理")
                ' Tests are kept only when WellId, filled from the pile-number column, is
                ' non-empty.
                If test.WellId IsNot Nothing AndAlso test.WellId <> "" Then
                    tests.Add(test)
                End If
            Next
            Return tests
        End Function

        ''' <summary>
        ''' 从检验检测记录表中提取静载试验记录
        ''' </summary>
        Private Function ExtractStaticLoadTests(ByVal table As BoreholeImport.BoringTable) As System.Collections.Generic.List(Of BoreholeImport.StaticLoadTest)
            Dim tests = New System.Collections.Generic.List(Of BoreholeImport.StaticLoadTest)()
            ' A null or empty table returns the empty list built above.
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return tests
            For Each row As System.Collections.Generic.Dictionary(Of String, String) In table.Rows
                Dim test = New BoreholeImport.StaticLoadTest()
                If row.ContainsKey("桩号") Then test.SpecimenId = row("桩号")
                If row.ContainsKey("土体类型") Then test.SoilType2 = row("土体类型")
                If row.ContainsKey("坐标X") Then test.MoistureBefore = SafeParseDouble(row("坐标X"))
                If row.ContainsKey("坐标Y") Then test.MoistureAfter = SafeParseDouble(row("坐标Y"))
                If row.ContainsKey("桩长(m)") Then test.DensityBefore = SafeParseDouble(row("桩长(m)"))
                If row.ContainsKey("测试时间") Then test.Procedure = row("测试时间")
                If row.ContainsKey("桩直径(mm)") Then test.Energy = SafeParseDouble(row("桩直径(mm)"))
                If row.ContainsKey("运行总量(kN)") Then test.CompactorPressure = SafeParseDouble(row("运行总量(kN)"))
                ' This percentage column is stored as text, so a value like "80%" is kept as
                ' written rather than being lost to a parse failure.
                If row.ContainsKey("起始混凝土养护天数(%)") Then test.Compactor = row("起始混凝土养护天数(%)")
                If row.ContainsKey("单桩承载力特征值(kN)") Then test.Layers = SafeParseDouble(row("单桩承载力特征值(kN)"))
                If row.ContainsKey("承载力极限值(kN)") Then test.LayerThickness = SafeParseDouble(row("承载力极限值(kN)"))
                If row.ContainsKey("实际加载相对变形变量(cm)") Then test.Operator = row("实际加载相对变形变量(cm)")
                If row.ContainsKey("桩周破坏面积(m2)") Then test.MaxDryDensity = SafeParseDouble(row("桩周破坏面积(m2)"))
                If row.ContainsKey("桩破坏面积(m2)") Then test.OptimumMoisture = SafeParseDouble(row("桩破坏面积(m2)"))
                If row.ContainsKey("备注") Then test.Description = row("备注")
                ' Only rows whose pile-number cell gave a non-empty SpecimenId are returned.
                If test.SpecimenId IsNot Nothing AndAlso test.SpecimenId <> "" Then
                    tests.Add(test)
                End If
            Next
            Return tests
        End Function

        ''' <summary>
        ''' 从检验检测记录表中提取循环加载试验记录
        ''' </summary>
        Private Function ExtractCyclicLoadTests(ByVal table As BoreholeImport.BoringTable) As System.Collections.Generic.List(Of BoreholeImport.CyclicLoadTest)
            Dim tests = New System.Collections.Generic.List(Of BoreholeImport.CyclicLoadTest)()
            ' A null or empty table returns the empty list built above.
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return tests
            For Each row As System.Collections.Generic.Dictionary(Of String, String) In table.Rows
                Dim test = New BoreholeImport.CyclicLoadTest()
                If row.ContainsKey("桩号") Then test.SpecimenId = row("桩号")
                If row.ContainsKey("测试时间") Then test.TestMethod = row("测试时间")
                ' The count is parsed as an integer. A value too large for Integer, such as
                ' "99999999999", fails TryParse and leaves Cycles without a value instead of
                ' overflowing.
                If row.ContainsKey("加载次数") Then test.Cycles = SafeParseInteger(row("加载次数"))
                If row.ContainsKey("总加载量(kN)") Then test.NormalStress = SafeParseDouble(row("总加载量(kN)"))
                If row.ContainsKey("极限荷载(kN)") Then test.ShearStress = SafeParseDouble(row("极限荷载(kN)"))
                If row.ContainsKey("实际加载值(kN)") Then test.Displacement = SafeParseDouble(row("实际加载值(kN)"))
                If row.ContainsKey("备注") Then test.Remarks = row("备注")
                ' Rows without a pile number are skipped, matching the other extractors.
                If test.SpecimenId IsNot Nothing AndAlso test.SpecimenId <> "" Then
                    tests.Add(test)
                End If
            Next
            Return tests
        End Function

        ''' <summary>
        ''' Shared by all the extractors for decimal cells. It returns a Nullable(Of Double) so
        ''' callers can tell a missing or unreadable value from zero.
        ''' </summary>
        Private Function SafeParseDouble(ByVal text As String) As System.Nullable(Of Double)
            ' Blank and whitespace-only cells return an empty nullable before TryParse runs.
            If String.IsNullOrWhiteSpace(text) Then Return Nothing
            Dim value = 0.0
            ' TryParse without a culture argument uses the current culture's number format, so the
            ' decimal and group separators follow the machine settings.
            If Double.TryParse(text, value) Then
                Return value
            End If
            ' In a function returning Nullable, Nothing means no value, not 0, so an unparsable
            ' cell never becomes a false zero.
            Return Nothing
        End Function

        ''' <summary>
        ''' Integer counterpart of SafeParseDouble, used for the two whole-number columns. Blank,
        ''' non-integer and out-of-range text all yield an empty nullable.
        ''' </summary>
        Private Function SafeParseInteger(ByVal text As String) As System.Nullable(Of Integer)
            If String.IsNullOrWhiteSpace(text) Then Return Nothing
            Dim value = 0
            ' Integer.TryParse rejects fractional text, so "4" gives 4 but "4.0" gives no value.
            If Integer.TryParse(text, value) Then
                Return value
            End If
            Return Nothing
        End Function

    End Class

End Module
