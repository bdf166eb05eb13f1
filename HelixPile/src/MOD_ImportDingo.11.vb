' Groups imported boring-log and pile records into dictionaries and derives summary figures about
' the piles. Each grouping helper drops records whose key is null or empty, collects the rest into
' one list per key, and then sorts each list by depth. The pile helpers index detail records by
' pile id, count piles per installation method and per material, compute minimum, maximum and
' average length and diameter, and attach the geology layers to each pile. The holder classes
' carry these dictionaries and statistics, and DictionaryUtils does a dictionary lookup that falls
' back to a default value.
Partial Module MOD_ImportDingo

    Partial Public Class BoringLogImporter

        ' เมธอดสำหรับแบ่งข้อมูลตาม Location
        Private Function OrganizeGeologyByLocation(geologyLayers As List(Of GeologyLayer)) As Dictionary(Of String, List(Of GeologyLayer))
            ' Buckets layers by LocationId and skips any layer whose LocationId is null or empty.
            ' For example, layers B (top 0, L1), A (top 5, L1) and C (L2) become L1:[B, A] and
            ' L2:[C].
            Dim organized As New Dictionary(Of String, List(Of GeologyLayer))

            For Each layer In geologyLayers
                If Not String.IsNullOrEmpty(layer.LocationId) Then
                    If Not organized.ContainsKey(layer.LocationId) Then
                        organized(layer.LocationId) = New List(Of GeologyLayer)
                    End If
                    organized(layer.LocationId).Add(layer)
                End If
            Next

            ' เรียงลำดับตาม TopDepth
            For Each key In organized.Keys.ToList()
                ' The keys are copied with ToList first so that the loop can replace each bucket
                ' without enumerating the dictionary it is changing. OrderBy is stable, so layers
                ' with equal TopDepth keep their input order.
                organized(key) = organized(key).OrderBy(Function(l) l.TopDepth).ToList()
            Next

            Return organized
        End Function

        Private Function OrganizeSPTByLocation(sptResults As List(Of DingoSPTResult)) As Dictionary(Of String, List(Of DingoSPTResult))
            ' Follows the same rule as the geology grouping. SPT results with an empty LocationId
            ' are dropped, and each location's results end up in ascending Depth order.
            Dim organized As New Dictionary(Of String, List(Of DingoSPTResult))

            For Each spt In sptResults
                If Not String.IsNullOrEmpty(spt.LocationId) Then
                    If Not organized.ContainsKey(spt.LocationId) Then
                        organized(spt.LocationId) = New List(Of DingoSPTResult)
                    End If
                    organized(spt.LocationId).Add(spt)
                End If
            Next

            ' เรียงลำดับตาม Depth
            For Each key In organized.Keys.ToList()
                ' A new sorted list replaces the bucket, so the list built in the first loop is
                ' discarded.
                organized(key) = organized(key).OrderBy(Function(s) s.Depth).ToList()
            Next

            Return organized
        End Function

        ' เมธอดสำหรับดึงข้อมูลสมบัติของดิน
        Private Function ExtractSoilProperties(dingoFile As DingoFile) As SoilProperties
            ' Both lists on dingoFile must be non-null, because the grouping helpers enumerate
            ' them directly with For Each.
            Dim soilProps As New SoilProperties()

            ' ดึงข้อมูล Atterberg Limits แบ่งตาม Location
            soilProps.AtterbergLimits = OrganizeAtterbergLimitsByLocation(dingoFile.AtterbergLimits)

            ' ดึงข้อมูล Triaxial Test Results แบ่งตาม Location
            soilProps.TriaxialTests = OrganizeTriaxialTestsByLocation(dingoFile.TriaxialTests)

            Return soilProps
        End Function

        ' เมธอดสำหรับแบ่งข้อมูล Atterberg Limits ตาม Location
        Private Function OrganizeAtterbergLimitsByLocation(atterbergLimits As List(Of AtterbergLimit)) As Dictionary(Of String, List(Of AtterbergLimit))
            ' Atterberg limits are grouped per LocationId and sorted by Depth. Entries without a
            ' location are left out of the result entirely.
            Dim organized As New Dictionary(Of String, List(Of AtterbergLimit))

            For Each limit In atterbergLimits
                If Not String.IsNullOrEmpty(limit.LocationId) Then
                    If Not organized.ContainsKey(limit.LocationId) Then
                        organized(limit.LocationId) = New List(Of AtterbergLimit)
                    End If
                    organized(limit.LocationId).Add(limit)
                End If
            Next

            ' เรียงลำดับตาม Depth
            For Each key In organized.Keys.ToList()
                organized(key) = organized(key).OrderBy(Function(l) l.Depth).ToList()
            Next

            Return organized
        End Function

        ' เมธอดสำหรับแบ่งข้อมูล Triaxial Tests ตาม Location
        Private Function OrganizeTriaxialTestsByLocation(triaxialTests As List(Of DingoTriaxialTest)) As Dictionary(Of String, List(Of DingoTriaxialTest))
            ' Triaxial tests are grouped per LocationId and sorted by Depth. Tests at equal depth
            ' stay in the order they appeared in the input.
            Dim organized As New Dictionary(Of String, List(Of DingoTriaxialTest))

            For Each test In triaxialTests
                If Not String.IsNullOrEmpty(test.LocationId) Then
                    If Not organized.ContainsKey(test.LocationId) Then
                        organized(test.LocationId) = New List(Of DingoTriaxialTest)
                    End If
                    organized(test.LocationId).Add(test)
                End If
            Next

            ' เรียงลำดับตาม Depth
            For Each key In organized.Keys.ToList()
                organized(key) = organized(key).OrderBy(Function(t) t.Depth).ToList()
            Next

            Return organized
        End Function
    End Class

    Public Class DingoPileInfoImporter
        Private ReadOnly importer As New DingoImporter()

        ' เมธอดสำหรับจัดระเบียบข้อมูล BoredPileDetail ตาม PileId
        Private Function OrganizeBoredPileDetailsByPileId(boredDetails As List(Of DingoBoredPileDetail)) As Dictionary(Of String, DingoBoredPileDetail)
            ' Keeps one detail per PileId. Assigning through the indexer overwrites instead of
            ' throwing, so if two details share pile "P1", the later one in the list wins.
            Dim organized As New Dictionary(Of String, DingoBoredPileDetail)

            For Each detail In boredDetails
                If Not String.IsNullOrEmpty(detail.PileId) Then
                    organized(detail.PileId) = detail
                End If
            Next

            Return organized
        End Function

        ' เมธอดสำหรับจัดระเบียบข้อมูล DrivenPileDetail ตาม PileId
        Private Function OrganizeDrivenPileDetailsByPileId(drivenDetails As List(Of DingoDrivenPileDetail)) As Dictionary(Of String, DingoDrivenPileDetail)
            ' Uses the same last-one-wins rule as the bored details. Details with an empty PileId
            ' are ignored.
            Dim organized As New Dictionary(Of String, DingoDrivenPileDetail)

            For Each detail In drivenDetails
                If Not String.IsNullOrEmpty(detail.PileId) Then
                    organized(detail.PileId) = detail
                End If
            Next

            Return organized
        End Function

        ' เมธอดสำหรับดึงข้อมูลประเภทเสาเข็ม
        Private Function ExtractPileTypes(piles As List(Of DingoPile)) As Dictionary(Of String, Integer)
            ' Counts piles per InstallationMethod. For example, methods Bored, Bored, Driven give
            ' {Bored: 2, Driven: 1}. The default string comparer is case-sensitive, so "Bored" and
            ' "bored" are counted separately.
            Dim pileTypes As New Dictionary(Of String, Integer)

            For Each pile In piles
                If Not String.IsNullOrEmpty(pile.InstallationMethod) Then
                    If Not pileTypes.ContainsKey(pile.InstallationMethod) Then
                        pileTypes(pile.InstallationMethod) = 0
                    End If
                    pileTypes(pile.InstallationMethod) += 1
                End If
            Next

            Return pileTypes
        End Function

        ' เมธอดสำหรับดึงข้อมูลวัสดุเสาเข็ม
        Private Function ExtractPileMaterials(piles As List(Of DingoPile)) As Dictionary(Of String, Integer)
            ' Counts piles per Material in the same way. Piles with no material are not counted.
            Dim pileMaterials As New Dictionary(Of String, Integer)

            For Each pile In piles
                If Not String.IsNullOrEmpty(pile.Material) Then
                    If Not pileMaterials.ContainsKey(pile.Material) Then
                        pileMaterials(pile.Material) = 0
                    End If
                    pileMaterials(pile.Material) += 1
                End If
            Next

            Return pileMaterials
        End Function

        ' เมธอดสำหรับดึงข้อมูลขนาดเสาเข็ม
        Private Function ExtractPileDimensions(piles As List(Of DingoPile)) As DingoPileDimensions
            ' Only piles with a value contribute to each statistic. Piles missing a Length or
            ' Dimension do not lower the average.
            Dim dimensions As New DingoPileDimensions()

            ' คำนวณค่าต่ำสุด สูงสุด และค่าเฉลี่ยของความยาว
            Dim lengths As New List(Of Double)
            For Each pile In piles
                If pile.Length.HasValue Then
                    lengths.Add(pile.Length.Value)
                End If
            Next

            ' The guard is needed because Min, Max and Average on an empty Double sequence throw
            ' InvalidOperationException. With no lengths, all three stay at 0. For lengths 10, 12
            ' and 14, the result is min 10, max 14 and average 12.
            If lengths.Count > 0 Then
                dimensions.MinLength = lengths.Min()
                dimensions.MaxLength = lengths.Max()
                dimensions.AvgLength = lengths.Average()
            End If

            ' คำนวณค่าต่ำสุด สูงสุด และค่าเฉลี่ยของเส้นผ่านศูนย์กลาง
            Dim diameters As New List(Of Double)
            For Each pile In piles
                If pile.Dimension.HasValue Then
                    diameters.Add(pile.Dimension.Value)
                End If
            Next

            ' Diameters come from Dimension and use the same empty guard. If no pile has a value,
            ' all three diameter fields stay at 0.
            If diameters.Count > 0 Then
                dimensions.MinDiameter = diameters.Min()
                dimensions.MaxDiameter = diameters.Max()
                dimensions.AvgDiameter = diameters.Average()
            End If

            Return dimensions
        End Function

        ' เมธอดสำหรับดึงข้อมูลชั้นดินที่เสาเข็มผ่าน
        Private Function ExtractPileGeology(piles As List(Of DingoPile), geologyLayers As List(Of GeologyLayer)) As Dictionary(Of String, List(Of GeologyLayer))
            ' Every pile with an Id gets the whole geology list sorted by TopDepth, with no
            ' matching by location. ToList runs once per pile, so each pile holds its own list
            ' instance. An empty geology list gives an empty dictionary, and a duplicate pile Id
            ' overwrites the earlier entry.
            Dim pileGeology As New Dictionary(Of String, List(Of GeologyLayer))

            ' กรณีที่ไม่ระบุการจับคู่ ให้ใช้ข้อมูลจาก GeologyLayer ทั้งหมด
            If geologyLayers.Count > 0 Then
                For Each pile In piles
                    If Not String.IsNullOrEmpty(pile.Id) Then
                        pileGeology(pile.Id) = geologyLayers.OrderBy(Function(g) g.TopDepth).ToList()
                    End If
                Next
            End If

            Return pileGeology
        End Function
    End Class

    Public Class DictionaryUtils
        ' เมธอดใหม่สำหรับดึงค่าจาก Dictionary โดยใช้ค่าเริ่มต้น
        Public Shared Function GetValueOrDefault(Of TKey, TValue)(dict As Dictionary(Of TKey, TValue), key As TKey, Optional defaultValue As TValue = Nothing) As TValue
            ' A null dictionary is rejected up front. A null key would still make TryGetValue
            ' throw ArgumentNullException.
            If dict Is Nothing Then
                Throw New ArgumentNullException(NameOf(dict))
            End If

            Dim value As TValue = Nothing
            ' A stored value is returned even when it equals the default. If defaultValue is
            ' omitted, it is Nothing, which means 0 for numeric TValue and a null reference for
            ' reference types.
            Return If(dict.TryGetValue(key, value), value, defaultValue)
        End Function
    End Class

    ''' <summary>
    ''' คลาสสำหรับเก็บข้อมูล Boring Log ที่แปลงมาอย่างครบถ้วน
    ''' </summary>
    Public Class BoringLogData
        ''' <summary>
        ''' Each property is initialised, so a new instance never exposes Nothing. The dictionary
        ''' shapes match what the location grouping methods return.
        ''' </summary>
        Public Property ProjectInfo As New DingoProjectInfo()
        Public Property Locations As New List(Of DingoLocation)()
        Public Property GeologyLayers As New Dictionary(Of String, List(Of GeologyLayer))()
        Public Property SPTResults As New Dictionary(Of String, List(Of DingoSPTResult))()
        Public Property SoilProperties As New SoilProperties()
    End Class

    ''' <summary>
    ''' คลาสสำหรับเก็บสมบัติของดิน
    ''' </summary>
    Public Class SoilProperties
        ''' <summary>
        ''' Both dictionaries start empty, matching the output of the Atterberg and triaxial
        ''' grouping methods.
        ''' </summary>
        Public Property AtterbergLimits As New Dictionary(Of String, List(Of AtterbergLimit))()
        Public Property TriaxialTests As New Dictionary(Of String, List(Of DingoTriaxialTest))()
    End Class

    ''' <summary>
    ''' คลาสสำหรับเก็บข้อมูลขนาดของเสาเข็ม
    ''' </summary>
    Public Class DingoPileDimensions
        ''' <summary>
        ''' All six values default to 0. A zero can also mean that no pile had the corresponding
        ''' measurement.
        ''' </summary>
        Public Property MinLength As Double
        Public Property MaxLength As Double
        Public Property AvgLength As Double
        Public Property MinDiameter As Double
        Public Property MaxDiameter As Double
        Public Property AvgDiameter As Double
    End Class

    ''' <summary>
    ''' คลาสสำหรับเก็บข้อมูลข้อมูลเสาเข็ม DINGO ที่แปลงมาอย่างครบถ้วน
    ''' </summary>
    Partial Public Class DingoPileInfoData
        ''' <summary>
        ''' Unlike the other holders, these properties have no initialisers. Each one is Nothing
        ''' until it is assigned.
        ''' </summary>
        Public Property ProjectInfo As DingoProjectInfo
        Public Property Piles As List(Of DingoPile)
        Public Property BoredPileDetails As Dictionary(Of String, DingoBoredPileDetail)
        Public Property DrivenPileDetails As Dictionary(Of String, DingoDrivenPileDetail)
        Public Property PileTypes As Dictionary(Of String, Integer)
        Public Property PileMaterials As Dictionary(Of String, Integer)
        Public Property PileDimensions As DingoPileDimensions
        Public Property PileGeology As Dictionary(Of String, List(Of GeologyLayer))
    End Class

End Module
