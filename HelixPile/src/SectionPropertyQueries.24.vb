' Collects per-project borehole statistics into one string-keyed dictionary by running four
' parameterized queries in turn over a single connection: sample counts per location and type, the
' total number of locations, counts per exploration type, and counts per location type. Each query
' has its own Try, so a failure only replaces that section's keys with a placeholder entry and the
' later queries still run. The outer Catch handles failures outside those blocks, such as opening
' the connection. Values are nested dictionaries, integers or a string, so callers must cast each
' one by its key.
Partial Module SectionPropertyQueries
    Partial Class ProjectRepository
#Region "生成钻孔数据库可视化"

        ''' <summary>
        ''' 获取FHWA数据库质量统计信息
        ''' </summary>
        ''' <param name="projectId">项目ID</param>
        ''' <returns>质量统计信息字典</returns>
        Public Function GetFHWAProjectStatistics(projectId As Integer) As Dictionary(Of String, Object)
            ' Sections write into this dictionary in order, so keys set by an earlier query are
            ' kept even when a later one fails.
            Dim stats As New Dictionary(Of String, Object)

            Try
                ' The same open connection serves all four queries and is disposed when this block
                ' ends.
                Using cn As IDbConnection = _database.CreateConnection()
                    cn.Open()

                    Try
                        ' 获取 LOCAType 统计
                        Dim sql As String = "SELECT [LOCA_ID], [LOCA_Type], COUNT(*) as SampleCount 
                                       FROM [DS_FHWA_SAMP] 
                                       WHERE [PROJ_PK] = @ProjectId 
                                       GROUP BY [LOCA_ID], [LOCA_Type]"

                        Using cmd As IDbCommand = _database.CreateCommand(sql, cn)
                            _database.CreateParameter("@ProjectId", projectId, cmd)

                            Using reader As IDataReader = cmd.ExecuteReader()
                                Dim locaTypeStats As New Dictionary(Of String, Integer)
                                Dim locaTypeMapping As New Dictionary(Of String, String) ' 记录LOCAID到类型的映射关系
                                Dim totalSampleCount As Integer = 0

                                ' 遍历所有钻孔样本
                                While reader.Read()
                                    Dim locaId As String = SafeGetString(reader, "LOCA_ID", "")
                                    Dim locaType As String = SafeGetString(reader, "LOCA_Type", "")
                                    Dim sampleCount As Integer = SafeGetInt32(reader, "SampleCount", 1)

                                    ' 创建组合键：LOCAType 或 LOCAID-LOCAType
                                    Dim comboKey As String = If(String.IsNullOrEmpty(locaType), locaId, locaType)  ' 空白只显示LOCAID
                                    ' Key rules: an empty type gives just the ID, and a type equal
                                    ' to the ID also gives just that value. Otherwise the key is
                                    ' ID-type; for example ID "BH1" with type "CPT" gives
                                    ' "BH1-CPT".
                                    If Not String.IsNullOrEmpty(locaType) AndAlso locaType <> locaId Then
                                        comboKey = $"{locaId}-{locaType}"
                                    End If

                                    ' This is assignment, not addition. If two grouped rows
                                    ' produce the same key, the later count replaces the earlier
                                    ' one, while the total below still adds both. For example, ID
                                    ' "A" with type "B" and ID "A-B" with an empty type both give
                                    ' "A-B".
                                    locaTypeStats(comboKey) = sampleCount
                                    ' Keyed by ID alone, so an ID read with several types keeps
                                    ' only the type from the last row.
                                    locaTypeMapping(locaId) = locaType
                                    totalSampleCount += sampleCount
                                End While

                                ' 检查统计结果有效性
                                If locaTypeStats.Count > 1 Then
                                    ' 有多个不同的KEY，设置正常统计信息
                                    stats("borehole_samples") = locaTypeStats
                                    stats("locatype_mapping") = locaTypeMapping
                                    stats("total_samples") = totalSampleCount
                                    ' This is the number of distinct combined keys, not of
                                    ' distinct boreholes. One ID read with two types counts as 2.
                                    stats("borehole_count") = locaTypeStats.Count

                                    ' 构建详细报表
                                    Dim reportItems As New List(Of String)
                                    For Each kvp In locaTypeStats
                                        ' Each entry reads count, then key. For example, value 3
                                        ' and key "BH1-CPT" give "3个BH1-CPT型钻探". Entries are
                                        ' joined with a full-width comma.
                                        reportItems.Add($"{kvp.Value}个{kvp.Key}型钻探")
                                    Next
                                    stats("borehole_samples_report") = String.Join("，", reportItems)
                                Else
                                    ' 只有一种KEY或者没有数据，设置默认值
                                    stats("borehole_samples") = New Dictionary(Of String, Integer) From {{"无数据", 1}}
                                    ' This branch also covers exactly one key. In that case the
                                    ' real rows are dropped: a single-key project with 5 samples
                                    ' still reports 0 samples and a count of 1. The mapping and
                                    ' report keys are not set.
                                    stats("total_samples") = 0
                                    stats("borehole_count") = 1
                                End If
                            End Using
                        End Using
                    Catch ex As Exception
                        ' LOCAType统计失败时设置错误信息
                        Dim errorStats As New Dictionary(Of String, Integer)
                        ' The error text becomes the sole dictionary key with value 1, so a
                        ' display of the counts shows the failure as one category.
                        errorStats($"统计失败: {ex.Message}") = 1
                        stats("borehole_samples") = errorStats
                        stats("total_samples") = 0
                        stats("borehole_count") = 1
                    End Try

                    Try
                        ' 统计钻孔总数
                        Dim locaSql As String = "SELECT COUNT(*) FROM [DS_FHWA_LOCA] WHERE [PROJ_PK] = @ProjectId"
                        Using cmd As IDbCommand = _database.CreateCommand(locaSql, cn)
                            _database.CreateParameter("@ProjectId", projectId, cmd)
                            Dim locaCount = cmd.ExecuteScalar()
                            ' A Nothing result gives 0, and any exception during the query or cast
                            ' is caught below and also gives 0.
                            stats("total_boreholes") = If(locaCount IsNot Nothing, CInt(locaCount), 0)
                        End Using
                    Catch
                        ' This default is set only on failure, so the key is always present once
                        ' the connection opens.
                        stats("total_boreholes") = 0
                    End Try

                    Try
                        ' 勘探类型统计
                        Dim explorationSql As String = "SELECT [LOCA_EXPL], COUNT(*) as ExplorationCount 
                                           FROM [DS_FHWA_LOCA] 
                                           WHERE [PROJ_PK] = @ProjectId 
                                           GROUP BY [LOCA_EXPL]"
                        Using cmd As IDbCommand = _database.CreateCommand(explorationSql, cn)
                            _database.CreateParameter("@ProjectId", projectId, cmd)
                            Using reader As IDataReader = cmd.ExecuteReader()
                                Dim explorationTypeStats As New Dictionary(Of String, Integer)
                                Dim totalExplorations As Integer = 0

                                While reader.Read()
                                    Dim typeCode As String = SafeGetString(reader, "LOCA_EXPL", "")
                                    Dim typeCount As Integer = SafeGetInt32(reader, "ExplorationCount", 1)
                                    Dim typeDescription As String = GetExplorationTypeDescription(typeCode)
                                    ' Descriptions, not raw codes, are the keys. If two codes
                                    ' share a description, the later count replaces the earlier
                                    ' one while the total still includes both.
                                    explorationTypeStats(typeDescription) = typeCount
                                    totalExplorations += typeCount
                                End While

                                stats("exploration_types") = explorationTypeStats
                                ' This sum over the grouped counts equals the number of location
                                ' rows read for the project.
                                stats("total_explorations") = totalExplorations
                            End Using
                        End Using
                    Catch
                        ' The placeholder count of 1 keeps the dictionary non-empty for consumers
                        ' that iterate it.
                        stats("exploration_types") = New Dictionary(Of String, Integer) From {{"查询失败", 1}}
                        stats("total_explorations") = 0
                    End Try

                    Try
                        ' 位置类型统计
                        Dim loctSql As String = "SELECT [LOCT_ID], [LOCT_TEXT], COUNT(*) as TypeCount 
                                           FROM [DS_FHWA_LOCA] 
                                           WHERE [PROJ_PK] = @ProjectId 
                                           GROUP BY [LOCT_ID], [LOCT_TEXT]
                                           HAVING COUNT(*) > 0"
                        Using cmd As IDbCommand = _database.CreateCommand(loctSql, cn)
                            _database.CreateParameter("@ProjectId", projectId, cmd)
                            Using reader As IDataReader = cmd.ExecuteReader()
                                Dim locationTypeStats As New Dictionary(Of String, Integer)

                                While reader.Read()
                                    Dim locationId As String = SafeGetString(reader, "LOCT_ID", "")
                                    Dim locationText As String = SafeGetString(reader, "LOCT_TEXT", "")
                                    Dim typeCount As Integer = SafeGetInt32(reader, "TypeCount", 1)

                                    ' For example, ID "L1" with text "Bridge" gives "L1-Bridge",
                                    ' and an empty text gives just "L1".
                                    Dim typeKey As String = If(String.IsNullOrEmpty(locationText), locationId, $"{locationId}-{locationText}")
                                    locationTypeStats(typeKey) = typeCount
                                End While

                                stats("location_types") = locationTypeStats
                            End Using
                        End Using
                    Catch
                        ' 位置类型统计失败时设置默认值
                        stats("location_types") = New Dictionary(Of String, Integer) From {{"统计失败", 1}}
                    End Try

                End Using

            Catch ex As Exception
                ' 设置默认值
                stats("borehole_samples") = New Dictionary(Of String, Integer) From {{$"获取统计信息失败: {ex.Message}", 1}}
                ' Only the borehole-related keys are reset here. The exploration and location keys
                ' stay absent if the failure happened before those sections ran.
                stats("total_boreholes") = 0
                stats("total_samples") = 0
                stats("borehole_count") = 1
            End Try

            ' The set of keys present depends on which path ran, so callers should check for a key
            ' before reading it.
            Return stats
        End Function


#End Region

    End Class

End Module
