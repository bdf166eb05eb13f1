' Reads the pile foundation rows of one section from Foundation_main and turns each row into a
' PileRecord. Each record is then filled out with pile-type, construction-method and tip-treatment
' descriptions and section properties, fetched by further queries on the same open connection.
' Driven piles also get bottom clean-out data. The repository's _database helper builds the
' command and its parameter, and the SafeGet helpers read columns with fallback values. A separate
' country-name mapper matches a name case-insensitively and passes unmatched names through.
Option Strict Off
Option Explicit On
Imports DeepFND.NurbsDeform.nurbs
Imports DeepEx.ExcelHelper
Imports DeepEx.TableData
Imports Newtonsoft.Json

Partial Module SectionPropertyQueries
    Partial Public Class ProjectRepository

        ''' <summary>
        ''' 将Access中存储的英文国家名转换为中文国家名
        ''' </summary>
        ''' <param name="countryName">数据库中的国家名</param>
        ''' <returns>中文国家名</returns>
        Private Function MapCountryCodeToName(ByVal countryName As String) As String
            ' Null and empty input both return an empty string before ToUpper is reached, so
            ' ToUpper is never called on a null name.
            If String.IsNullOrEmpty(countryName) Then
                Return ""
            End If

            ' 国家名映射表（根据实际数据库中的英文国家名）
            Select Case countryName.ToUpper().Trim()
                ' The key is uppercased and trimmed before matching, so " nepal " selects the
                ' NEPAL branch just as "NEPAL" does.
                Case "CHINA"
                    Return ""
                Case "NEPAL"
                    Return ""
                Case "INDIA"
                    Return ""
                Case "PAKISTAN"
                    Return ""
                Case "SRI LANKA"
                    Return ""
                Case "BURMA"
                    Return ""
                Case "BANGLADESH"
                    Return ""
                Case "LAOS"
                    Return ""
                Case "CAMBODIA"
                    Return ""
                Case "THAILAND"
                    Return ""
                Case "VIETNAM"
                    Return ""
                Case "MALAYSIA"
                    Return ""
                Case "INDONESIA"
                    Return ""
                Case "IRAN"
                    Return ""
                Case "TURKMENISTAN"
                    Return ""
                Case "AFGHANISTAN"
                    Return ""
                Case "UZBEKISTAN"
                    Return ""
                Case "KAZAKHSTAN"
                    Return ""
                Case "KYRGYZSTAN"
                    Return ""
                Case "TAJIKISTAN"
                    Return ""
                Case Else
                    ' The unmatched value is returned as passed in, not trimmed or uppercased;
                    ' "Japan " comes back as "Japan " with its trailing space.
                    Return countryName ' 如果没有映射，返回原值
            End Select
        End Function
        ''' <summary>
        ''' 获取桩基础信息
        ''' </summary>
        Private Function GetDeepFoundations(connection As IDbConnection, bridgeId As Integer) As List(Of PileRecord)
            ' If the section has no foundation rows, this list is returned empty.
            Dim foundations As New List(Of PileRecord)
            ' 明确指定要获取的字段
            Dim foundationSql As String = "SELECT ID, SectionID, FoundationOrder, FoundationTypeID, FoundationTypeName, " &
                                           "FoundationCategory, ConstructionMethodID, ConstructionMethodName, FoundationLength, " &
                                           "FoundationDiameter, FormArea, FormVolume, PileTopElevation, PileTipElevation, " &
                                           "DesignVerticalLoad, DesignHorizontalLoad, DesignMoment, VerticalBearingCapacity, " &
                                           "HorizontalBearingCapacity, VerticalBearingStatus, HorizontalBearingStatus, ConstructionDate, " &
                                           "Latitude, Longitude, Remarks, BaseCondition, TipTreatmentMethodName, " &
                                           "Foundation_foreign, Period_foreign, DiskNumber, DesignStake, DesignNailLength, " &
                                           "BoreHoleNumber, Particulars " &
                                           "FROM Foundation_main WHERE SectionID = @SectionID ORDER BY ID"

            ' The bridgeId argument is bound to @SectionID, so only rows whose SectionID equals it
            ' are read, in ascending ID order.
            Using foundationCmd As IDbCommand = _database.CreateCommand(foundationSql, connection)
                _database.CreateParameter("@SectionID", bridgeId, foundationCmd)

                Using reader As IDataReader = foundationCmd.ExecuteReader()
                    ' The lookups further down run on the same connection while this reader is
                    ' still open, with one set of lookup queries per row.
                    While reader.Read()
                        Dim foundation As New PileRecord()

                        ' 基本信息
                        foundation.PileNumber = SafeGetInt32(reader, "ID", 0)
                        ' PileNumber, SectionCount, PileType and Material are filled first because
                        ' the description and section-property lookups below use them as keys. If
                        ' they were set after those calls, the lookups would receive default
                        ' values such as 0 or "".
                        foundation.SectionCount = SafeGetInt32(reader, "SectionID", 0)
                        foundation.PileGroup = SafeGetString(reader, "FoundationTypeName", "")
                        foundation.PileType = SafeGetString(reader, "FoundationCategory", "")
                        foundation.Material = SafeGetString(reader, "ConstructionMethodID", "")

                        ' 物理尺寸 - 使用安全方法获取double值
                        foundation.Length = SafeGetDouble(reader, "FoundationLength", Nothing)
                        ' Embedment is nullable, because a missing diameter is passed to
                        ' SafeGetDouble as Nothing. The console output below tests HasValue and
                        ' prints 无数据 instead of a number when it is empty.
                        foundation.Embedment = SafeGetDouble(reader, "FoundationDiameter", Nothing)
                        foundation.WallThickness = SafeGetDouble(reader, "FormArea", Nothing)
                        foundation.Capacity = SafeGetDouble(reader, "FormVolume", Nothing)

                        ' 施工信息
                        foundation.InstallDate = SafeGetDateTime(reader, "ConstructionDate")
                        foundation.Latitude = SafeGetDouble(reader, "Latitude", Nothing)
                        foundation.Longitude = SafeGetDouble(reader, "Longitude", Nothing)
                        foundation.Remarks = SafeGetString(reader, "Remarks", "")
                        foundation.Cutoff = SafeGetString(reader, "BaseCondition", "")
                        foundation.Tip = SafeGetString(reader, "TipTreatmentMethodName", "")
                        foundation.Volume = SafeGetDouble(reader, "DesignNailLength", Nothing)
                        ' Tip is set here from TipTreatmentMethodName and is later passed,
                        ' together with PileType, as the key for the tip-treatment description.
                        foundation.Inspector = SafeGetString(reader, "Foundation_foreign", "")

                        ' 根据桩类型查询桩类型描述
                        foundation.Crew = GetPileTypeDescription(connection, foundation.PileType)

                        ' 根据施工方式ID查询施工方式名称
                        foundation.Hammer = GetConstructionMethodDescription(connection, foundation.Material)

                        ' 根据桩类型和桩尖处理方式代码查询桩尖处理方式描述
                        foundation.Driver = GetTipTreatmentDescription(connection, foundation.PileType, foundation.Tip)

                        ' 查询断面信息
                        foundation.ExtraData = GetPileSectionProperties(connection, foundation.PileNumber, foundation.PileType, foundation.SectionCount)

                        If foundation.Embedment.HasValue Then
                            Console.WriteLine($"  桩: {foundation.PileGroup}  长度: {foundation.Length}m  直径: {foundation.Embedment}m")
                        Else
                            Console.WriteLine($"  桩: {foundation.PileGroup}  长度: {foundation.Length}m  直径: 无数据")
                        End If

                        ' 查询桩尖处理方法和描述（仅对打入桩）
                        If foundation.PileType?.ToUpper() = "打入桩" Then
                            ' Reached only when PileType equals 打入桩. A null PileType makes the ?.
                            ' expression Nothing, which compares unequal, so the clean-out fields
                            ' stay unset. ToUpper leaves the Chinese text unchanged, so this is an
                            ' exact match. Item1 of the result is the clean-out code and Item2 its
                            ' description.
                            Dim cleanOutResult As (String, String) = GetBottomCleanOutMethod(connection, foundation.SectionCount, foundation.PileNumber)
                            foundation.BottomCleanOutMethod = cleanOutResult.Item1 ' 清理出方式代码
                            foundation.CastingMethod = cleanOutResult.Item2 ' 清理出方式描述
                            Console.WriteLine($"  桩 {foundation.PileGroup}: 清理出方式: {cleanOutResult.Item1}")
                        End If

                        ' A record is added only after all of its lookups have finished. If a
                        ' lookup throws, the Using blocks dispose the reader and command, and no
                        ' partial list is returned.
                        foundations.Add(foundation)
                    End While
                End Using
            End Using

            Return foundations
        End Function

    End Class
End Module
