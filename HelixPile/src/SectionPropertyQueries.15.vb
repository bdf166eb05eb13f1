Partial Module SectionPropertyQueries

    ''' <summary>
    ''' 清理加载测试名称，为重复的名称添加序号后缀
    ''' </summary>
    Private Sub CleanUpLoadTestNames(ByVal loadTests() As LoadTestModule.LoadTestData)
        ' 主要功能：
        ' 1. 处理名称，只保留数字字母和中文
        ' 2. 区分不同的加载测试名称，为重复的名称添加序号后缀

        If loadTests IsNot Nothing AndAlso loadTests.Count <> 0 Then
            ' Renames the given tests in place. Each name is reduced by GetBaseLoadTestName, tests
            ' are grouped by that base ignoring case, and within a group the first keeps the base
            ' name while later ones get (2), (3) and so on in array order. Nothing and empty
            ' arrays are left alone, and Nothing entries are skipped.
            Try
                ' Keys compare case-insensitively and keep the casing of the first test added. For
                ' example, A-1, a1 and A 1 all reduce to the key A1 and end up as A1, A1(2) and
                ' A1(3).
                Dim nameGroups As New Dictionary(Of String, List(Of LoadTestModule.LoadTestData))(StringComparer.OrdinalIgnoreCase)

                ' 第一步：处理名称，只保留数字字母和中文，并按名称分组
                For Each loadTest As LoadTestModule.LoadTestData In loadTests
                    If loadTest IsNot Nothing Then
                        ' 清理名称：只保留数字字母和中文
                        Dim baseName As String = GetBaseLoadTestName(loadTest.Name)

                        If Not nameGroups.ContainsKey(baseName) Then
                            nameGroups(baseName) = New List(Of LoadTestModule.LoadTestData)()
                        End If
                        nameGroups(baseName).Add(loadTest)
                    End If
                Next

                ' 第二步：处理同名加载测试，仅为重复的名称添加序号
                For Each nameGroup In nameGroups
                    Dim baseName As String = nameGroup.Key
                    Dim loadTestsInGroup As List(Of LoadTestModule.LoadTestData) = nameGroup.Value

                    ' A lone test simply takes its base name, so Pile #4 becomes Pile4.
                    If loadTestsInGroup.Count = 1 Then
                        ' 只有一个加载测试，不需要添加序号
                        Dim loadTest As LoadTestModule.LoadTestData = loadTestsInGroup(0)
                        If loadTest.Name <> baseName Then
                            loadTest.Name = baseName
                        End If
                    ElseIf loadTestsInGroup.Count > 1 Then
                        ' 多个同名加载测试，添加序号
                        For j As Integer = 0 To loadTestsInGroup.Count - 1
                            Dim loadTest As LoadTestModule.LoadTestData = loadTestsInGroup(j)
                            Dim newName As String
                            If j = 0 Then
                                ' 第一个使用基础名称
                                newName = baseName
                            Else
                                ' Suffixes start at 2 because j = 0 keeps the bare base name.
                                newName = String.Format("{0}({1})", baseName, j + 1)
                            End If

                            If loadTest.Name <> newName Then
                                loadTest.Name = newName
                            End If
                        Next
                    End If
                Next

            Catch ex As Exception
                ' An error is shown in a message box, and any names already changed before the
                ' failure stay changed.
                MessageBox.Show(String.Format("清理加载测试名称时发生错误：{0}", ex.Message), "严重错误", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 获取加载测试的基础名称（只保留数字字母和中文，去掉括号等其他字符）
    ''' </summary>
    ''' <param name="name">原始名称</param>
    ''' <returns>处理后的基础名称</returns>
    Private Function GetBaseLoadTestName(ByVal name As String) As String
        ' 处理名称：只保留数字字母和中文，去掉括号等其他字符
        ' 例如：试桩A-1- 变成 试桩A1

        If String.IsNullOrEmpty(name) Then
            ' Null or empty input maps to Unnamed, the same fallback used when cleaning removes
            ' every character.
            Return "Unnamed"
        End If

        ' 正则表达式去掉非字母数字中文的字符
        Dim lettersOnlyPattern As String = "[^\w\u4e00-\u9fff]"
        ' This removes each character that is neither a regex word character (letters, digits,
        ' underscore) nor in the CJK range U+4E00–U+9FFF. For example, Test #3 (top) becomes
        ' Test3top, and A_1 keeps its underscore.
        Dim cleaned As String = System.Text.RegularExpressions.Regex.Replace(name, lettersOnlyPattern, "")

        ' 如果处理后为空，返回默认名称
        If String.IsNullOrEmpty(cleaned.Trim()) Then
            ' A name made only of punctuation, such as ---, ends up here.
            Return "Unnamed"
        End If

        Return cleaned.Trim()
    End Function


    ''' <summary>
    '''清理加载测试名称，应用默认值
    ''' </summary>
    Private Sub CleanUpLoadTestNamesWithDefaults(ByVal loadTests() As LoadTestModule.LoadTestData)
        ' Fills empty names with Unnamed and then runs CleanUpLoadTestNames, so several unnamed
        ' tests become Unnamed, Unnamed(2) and so on.
        If loadTests IsNot Nothing AndAlso loadTests.Count <> 0 Then
            Try
                ' 先处理空名称
                For j As Integer = 0 To loadTests.Count - 1
                    If String.IsNullOrEmpty(loadTests(j).Name) Then
                        loadTests(j).Name = "Unnamed"
                    End If
                Next

                ' 然后清理名称并区分重复的名称
                Call CleanUpLoadTestNames(loadTests)

            Catch ex As Exception
                MessageBox.Show(String.Format("清理加载测试名称时发生错误：{0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 合并连续的加载测试
    ''' </summary>
    Private Sub MergeLoadTests(ByRef model As CountryLookup.ProjectModel)
        ' 合并连续的加载测试
        ' 动作：删除后面的测试，设计阶段里面相应地修改加载测试索引

        ' 第一步：遍历所有设计截面和阶段，处理加载测试合并
        For sectionIndex As Integer = model.DesignSections.GetUpperBound(0) To 0 Step -1
            Dim section As SummaryTableBuilder.DesignSection = model.DesignSections(sectionIndex)

            ' 收集该截面的所有加载测试索引
            Dim loadTestIndices As New List(Of Integer)
            ' A negative LoadTestIndex means no test, and duplicates are dropped so that each test
            ' is considered once per section.
            For g As Integer = 0 To section.GetNumberOfStages()
                If section.Stages(g).LoadTestIndex >= 0 AndAlso Not loadTestIndices.Contains(section.Stages(g).LoadTestIndex) Then
                    loadTestIndices.Add(section.Stages(g).LoadTestIndex)
                End If
            Next

            ' 检查是否有需要合并的加载测试
            If loadTestIndices.Count > 1 Then
                ' 对加载测试排序
                loadTestIndices.Sort()

                ' 尝试合并连续的测试点
                If MergeContinuationLoadTests(loadTestIndices) Then

                    ' 重新分配加载测试索引
                    Call ReassignLoadTestIndexes(model.DesignSections, sectionIndex, loadTestIndices, loadTestIndices(0))

                    ' 清理已合并的加载测试
                    For k As Integer = 1 To loadTestIndices.Count - 1
                        ' After MergeContinuationLoadTests, the list holds the kept index first,
                        ' followed only by the tests actually merged, so only those are emptied
                        ' and marked. The marker text must contain RECORD FOR MERGE for
                        ' CleanupMergedLoadTests to drop the record.
                        If CountryLookup.LoadTestRecords(loadTestIndices(k)) IsNot Nothing Then
                            CountryLookup.LoadTestRecords(loadTestIndices(k)).Curve.P = Nothing
                            CountryLookup.LoadTestRecords(loadTestIndices(k)).Curve.y = Nothing
                            CountryLookup.LoadTestRecords(loadTestIndices(k)).Name = "Delete LoadTest Record for Merge"
                        End If
                    Next

                    ' 删除被合并的加载测试阶段（从后往前删除避免索引问题）
                    For j As Integer = section.GetNumberOfStages() To 0 Step -1
                        ' Stages are walked from the end so that a deletion does not shift stages
                        ' not yet visited. Here, stages pointing at merged tests are removed
                        ' rather than repointed, because ReassignLoadTestIndexes skips this
                        ' section.
                        If section.Stages(j).LoadTestIndex >= 0 Then
                            ' This comparison must match the marker name set above exactly,
                            ' including case.
                            If CountryLookup.LoadTestRecords(section.Stages(j).LoadTestIndex).Name = "Delete LoadTest Record for Merge" Then
                                section.DeleteStage(section.Stages(), j)
                            End If
                        End If
                    Next
                End If
            End If
        Next

        ' 最后清理合并后未使用的加载测试记录
        Call CleanupMergedLoadTests(model)
    End Sub

    ''' <summary>
    ''' 将连续的加载测试合并为一个
    ''' </summary>
    ''' <param name="loadTestIndices">要合并的加载测试索引列表</param>
    ''' <returns>是否成功合并</returns>
    Private Function MergeContinuationLoadTests(ByVal loadTestIndices As List(Of Integer)) As Boolean
        ' 将一组连续的加载测试合并为一个
        ' 在主加载测试的P/y末端继续追加其余连续加载测试的数据

        Try
            ' Takes the first index as the main test and appends each later test that passes three
            ' checks: its tension and compression flags match, its curve has a continuation start,
            ' and its y at that start equals the main curve's last y within 1e-5. The list passed
            ' in is trimmed in place to the main index plus the merged ones, and MergeLoadTests
            ' relies on that. True is returned only if at least one test was appended.
            Dim mainLoadTest As LoadTestModule.LoadTestData = CountryLookup.LoadTestRecords(loadTestIndices(0))

            ' 检查主加载测试是否有效
            If mainLoadTest Is Nothing OrElse mainLoadTest.Curve.P Is Nothing OrElse mainLoadTest.Curve.P.Length = 0 Then
                Return False
            End If

            Dim mergedNames As New List(Of String)
            mergedNames.Add(mainLoadTest.Name)
            Dim mergedIndices As New List(Of Integer) From {loadTestIndices(0)}

            ' 遍历其余的加载测试
            For i As Integer = 1 To loadTestIndices.Count - 1
                Dim testIndex As Integer = loadTestIndices(i)
                Dim continuationTest As LoadTestModule.LoadTestData = CountryLookup.LoadTestRecords(testIndex)

                If continuationTest Is Nothing OrElse continuationTest.Curve.P Is Nothing OrElse continuationTest.Curve.P.Length = 0 Then
                    Continue For
                End If

                ' 检查是否可以合并：类型必须相同
                If mainLoadTest.IsTensionTest <> continuationTest.IsTensionTest OrElse mainLoadTest.IsCompressionTest <> continuationTest.IsCompressionTest Then
                    Continue For
                End If

                ' 检查加载测试的末端连续性
                Dim continuationStartIndex As Integer = FindContinuationStartIndex(continuationTest)
                If continuationStartIndex < 0 Then
                    Continue For
                End If

                ' 检查连续加载测试的起始y0是否应该等于最终累计的y末点
                Dim mainLastY As Double = mainLoadTest.Curve.y(mainLoadTest.Curve.y.Length - 1)
                ' The main curve grows with each append, so a later test is compared against the
                ' last y reached after the earlier merges.
                Dim continuationStartY As Double = continuationTest.Curve.y(continuationStartIndex)
                ' Example: the main test ends at y = 12.5. A continuation with P = 0, 0, 0, 50 and
                ' y = 0, 5, 12.5, 13 has start index 2 and y = 12.5 there, so it passes, and its
                ' points from index 2 onward are appended.
                If Math.Abs(continuationStartY - mainLastY) > 0.00001 Then
                    Continue For ' Y坐标连续性检查失败
                End If

                ' 执行合并：在主加载测试的末端继续追加
                Call MergeSingleContinuationTest(mainLoadTest, continuationTest, continuationStartIndex)

                ' 保存连续加载测试的名称（合并后保留）
                mergedNames.Add(continuationTest.Name)
                ' Only indices recorded here survive the RemoveAll below, so skipped tests keep
                ' their data and stages.
                mergedIndices.Add(testIndex)
                Console.WriteLine($"  继续追加加载测试: '{continuationTest.Name}' -> '{mainLoadTest.Name}'")
            Next

            ' 合并名称
            If mergedNames.Count > 1 Then
                Dim newCombinedName As String = mergedNames(0)
                ' 将所有名称合并，用逗号分隔，保留原始格式
                For i As Integer = 1 To mergedNames.Count - 1
                    ' Names are joined with a comma and space in merge order, for example T1, T2,
                    ' T3, and the main test takes this combined name.
                    newCombinedName = newCombinedName & $", {mergedNames(i)}"
                Next

                ' 设置主加载测试的名称
                mainLoadTest.Name = newCombinedName
                Console.WriteLine($"  加载测试已合并: '{mainLoadTest.Name}'")
                ' This drops the indices of skipped tests while keeping ascending order, so index
                ' 0 is still the main test.
                loadTestIndices.RemoveAll(Function(x) Not mergedIndices.Contains(x))
                Return True
            End If

            Return False

        Catch ex As Exception
            Console.WriteLine($"合并连续加载测试时发生错误: {ex.Message}")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 查找原测试在连续加载测试中的起始点（即原测试的长度位置）
    ''' 判断标准：开头有一定长度的零值段，且数据在x0处从零突然上升
    ''' </summary>
    ''' <param name="loadTest">要查找的加载测试</param>
    ''' <returns>起始点索引，如果未找到返回-1</returns>
    Private Function FindContinuationStartIndex(ByVal loadTest As LoadTestModule.LoadTestData) As Integer
        ' 查找原测试在连续加载测试中的起始点（即原测试的长度位置）
        ' 假设数据在x0处从零突然上升，至少具有几个区间的零数据

        Try
            ' Looks for a curve that begins with a run of at least two points where |P| ≤ 1e-11,
            ' at least one of which has y above 1e-5, and returns the index of the last point in
            ' that run. Otherwise, including when every point has P = 0, it returns −1.
            Dim zeroPointsCount As Integer = 0
            Dim hasSignificantZero As Boolean = False

            ' 遍历连续加载测试，统计P=0的点数量
            For i As Integer = 0 To loadTest.Curve.P.Length - 1
                If Math.Abs(loadTest.Curve.P(i)) <= 1.0E-11 Then
                    zeroPointsCount += 1
                    ' 检查是否有段落的y值变化
                    If loadTest.Curve.y(i) > 0.00001 Then
                        hasSignificantZero = True
                    End If
                Else
                    ' 遇到 P != 0 的点，零值段结束
                    Exit For
                End If
            Next
            ' 零值点至少为2个
            If zeroPointsCount < 2 OrElse Not hasSignificantZero Then
                ' For example, P = 0, 0, 40 with y = 0, 0, 1 is rejected, because no zero-load
                ' point has y above 1e-5.
                Return -1
            End If

            ' 查找第一个P != 0 的点，这标志着原测试的起始位置
            For i As Integer = 0 To loadTest.Curve.P.Length - 1
                ' The run holds at least two points, so the first non-zero P is at index 2 or
                ' later and the result is at least 1; for example, P = 0, 0, 0, 50 returns 2.
                If Math.Abs(loadTest.Curve.P(i)) > 1.0E-11 Then
                    ' 将零值段的最后一个点作为原测试的起始点
                    Return Math.Max(0, i - 1)
                End If
            Next

            Return -1

        Catch ex As Exception
            Console.WriteLine($"查找连续测试起始点时发生错误: {ex.Message}")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' 合并单个连续加载测试的数据
    ''' </summary>
    ''' <param name="mainLoadTest">主加载测试</param>
    ''' <param name="continuationTest">连续加载测试</param>
    ''' <param name="continuationStartIndex">连续测试的起始索引</param>
    Private Sub MergeSingleContinuationTest(ByVal mainLoadTest As LoadTestModule.LoadTestData, ByVal continuationTest As LoadTestModule.LoadTestData, ByVal continuationStartIndex As Integer)
        ' 合并单个连续测试的数据到主测试
        ' 在主加载测试的末端继续追加连续加载测试的数组（从continuationStartIndex开始，包含第一个x0点）
        ' continuationStartIndex位置是原测试的长度，从该位置开始是连续加载的数据

        Try
            ' Appends the continuation's points, from the start index to its end, onto the main
            ' curve, growing P and y together with ReDim Preserve. Each test's y array is indexed
            ' as if it matched P in length. Example: a 10-point main and an 8-point continuation
            ' starting at 2 append 6 points into slots 10..15, for a new length of 16.
            Dim totalAppendCount As Integer = continuationTest.Curve.P.Length - continuationStartIndex

            ' 如果没有数据要追加，直接返回
            If totalAppendCount <= 0 Then
                ' A start index at or past the end of the continuation appends nothing.
                Return
            End If

            ' 在主加载测试的末端扩展数组
            Dim originalLength As Integer = mainLoadTest.Curve.P.Length
            Dim newLength As Integer = originalLength + totalAppendCount

            ReDim Preserve mainLoadTest.Curve.P(newLength - 1)
            ReDim Preserve mainLoadTest.Curve.y(newLength - 1)

            ' 从continuationStartIndex开始追加continuation test的所有数据（包括第一个点）
            For i As Integer = 0 To totalAppendCount - 1
                Dim sourceIndex As Integer = continuationStartIndex + i
                Dim destIndex As Integer = originalLength + i

                mainLoadTest.Curve.P(destIndex) = continuationTest.Curve.P(sourceIndex)
                mainLoadTest.Curve.y(destIndex) = continuationTest.Curve.y(sourceIndex)
            Next

            Console.WriteLine($"    成功追加 {totalAppendCount} 个数据点(起始索引: {continuationStartIndex})")

        Catch ex As Exception
            Console.WriteLine($"合并单个连续加载测试时发生错误: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' 重新分配加载测试索引
    ''' </summary>
    ''' <param name="designSections">设计截面数组</param>
    ''' <param name="currentSectionIndex">当前处理的截面索引</param>
    ''' <param name="mergedIndices">已合并的索引列表</param>
    ''' <param name="firstIndex">保留的第一个索引</param>
    Private Sub ReassignLoadTestIndexes(ByRef designSections As SummaryTableBuilder.DesignSection(), ByRef currentSectionIndex As Integer, ByRef mergedIndices As List(Of Integer), ByRef firstIndex As Integer)
        ' 将被合并的加载测试索引替换为第一个索引
        For i As Integer = 0 To designSections.GetUpperBound(0)
            ' Sets every stage in sections other than the current one to firstIndex when its test
            ' index is in mergedIndices; the ByRef parameters are only read. The current section
            ' is skipped because MergeLoadTests deletes its merged stages instead.
            If i = currentSectionIndex Then Continue For

            For s As Integer = 0 To designSections(i).GetNumberOfStages()
                If mergedIndices.Contains(designSections(i).Stages(s).LoadTestIndex) Then
                    designSections(i).Stages(s).LoadTestIndex = firstIndex
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' 清理合并后未使用的加载测试记录
    ''' </summary>
    ''' <param name="modelData">模型数据</param>
    Private Sub CleanupMergedLoadTests(ByRef modelData As CountryLookup.ProjectModel)
        ' Compacts CountryLookup.LoadTestRecords into modelData.LoadTestRecords, dropping Nothing
        ' entries and records whose upper-cased name contains RECORD FOR MERGE. It also builds an
        ' old-to-new index map, with −1 for dropped records, which then updates stage indices and
        ' is passed to CleanupLateralLoadTests. Example: records A, marked, B give the map 0→0,
        ' 1→−1, 2→1.
        Try
            If CountryLookup.LoadTestRecords() Is Nothing OrElse CountryLookup.LoadTestRecords().Length = 0 Then
                Return
            End If

            Dim usedIndices As New Dictionary(Of Integer, Integer) ' 原索引 -> 新索引的映射

            ' 构建新的加载测试记录数组
            Dim newLoadTestList As New List(Of LoadTestModule.LoadTestData)
            For i As Integer = 0 To CountryLookup.LoadTestRecords().GetUpperBound(0)
                If CountryLookup.LoadTestRecords(i) IsNot Nothing AndAlso Not CountryLookup.LoadTestRecords(i).Name.ToUpper().Contains("RECORD FOR MERGE") Then
                    usedIndices(i) = newLoadTestList.Count
                    newLoadTestList.Add(CountryLookup.LoadTestRecords(i))
                    Console.WriteLine($"  保留: 原索引{i} -> 新索引{newLoadTestList.Count - 1}, 名称: {CountryLookup.LoadTestRecords(i).Name}")
                Else
                    usedIndices(i) = -1 ' 标记为已删除
                    If CountryLookup.LoadTestRecords(i) IsNot Nothing Then
                        Console.WriteLine($"  删除: 原索引{i}, 名称: {CountryLookup.LoadTestRecords(i).Name}")
                    End If
                End If
            Next

            ' 重新构建加载测试记录数组
            If newLoadTestList.Count > 0 Then
                ReDim modelData.LoadTestRecords(newLoadTestList.Count - 1)
                For i As Integer = 0 To newLoadTestList.Count - 1
                    modelData.LoadTestRecords(i) = newLoadTestList(i)
                Next

            Else
                ' ReDim to −1 leaves an empty array rather than Nothing when every record was
                ' dropped.
                ReDim modelData.LoadTestRecords(-1)
            End If

            ' 更新所有设计截面中的加载测试索引
            Call UpdateLoadTestIndexesInDesignSections(modelData.DesignSections, usedIndices)

            Call CleanupLateralLoadTests(usedIndices, modelData)

            ' usedIndices.Count is the number of original records, whether kept or dropped.
            Console.WriteLine($"  合并后清理完成，保留 {usedIndices.Count} 个有效加载测试: {newLoadTestList.Count} 个")

        Catch ex As Exception
            Console.WriteLine($"清理合并加载测试记录时发生错误: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' 更新所有设计截面中的加载测试索引引用
    ''' </summary>
    ''' <param name="designSections">设计截面数组</param>
    ''' <param name="indexMapping">索引映射字典（原索引->新索引）</param>
    Private Sub UpdateLoadTestIndexesInDesignSections(ByVal designSections As SummaryTableBuilder.DesignSection(), ByVal indexMapping As Dictionary(Of Integer, Integer))
        ' Remaps each stage's LoadTestIndex through the map. Indices that are already negative or
        ' missing from the map are left alone, and dropped ones become −1. Kept ones take the new
        ' index and refresh Settlement_Ymax from CountryLookup.LoadTestRecords at that index via
        ' ReturnMaxY(60).
        Try
            For sectionIndex As Integer = 0 To designSections.GetUpperBound(0)
                Dim section As SummaryTableBuilder.DesignSection = designSections(sectionIndex)


                For stageIndex As Integer = 0 To section.GetNumberOfStages()
                    Dim originalIndex As Integer = section.Stages(stageIndex).LoadTestIndex
                    If originalIndex >= 0 AndAlso indexMapping.ContainsKey(originalIndex) Then
                        Dim newIndex As Integer = indexMapping(originalIndex)
                        If newIndex >= 0 Then
                            ' 更新为新索引
                            section.Stages(stageIndex).LoadTestIndex = newIndex
                            ' 同时更新设计值（基于新索引）
                            section.Stages(stageIndex).GeneralInfo.Settlement_Ymax = CountryLookup.LoadTestRecords(newIndex).ReturnMaxY(60)
                            Console.WriteLine($"  截面{sectionIndex}, 阶段{stageIndex}: 原索引{originalIndex} -> 新索引{newIndex}")
                        Else
                            ' 索引已被删除，标记为未设置
                            section.Stages(stageIndex).LoadTestIndex = -1

                            Console.WriteLine($"  截面{sectionIndex}, 阶段{stageIndex}: 原索引{originalIndex} 已失效，设置为未设置")
                        End If
                    End If
                Next
            Next

        Catch ex As Exception
            Console.WriteLine($"更新截面加载测试索引时发生错误: {ex.Message}")
        End Try
    End Sub

End Module
