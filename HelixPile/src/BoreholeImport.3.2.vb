' Groups imported borehole records into dictionaries keyed by location and puts each group in
' order, then combines the Atterberg and triaxial groupings into one soil-properties result. The
' organizers share one pattern: they sort records into buckets by a text key, skip records whose
' key is Nothing or empty, and then replace each bucket with a sorted copy. The constructor
' creates a new BoreholeRowExtractor for _reportContext.
Partial Module BoreholeImport

    Partial Public Class SiteDataOrganizer

        Public Sub New()
            _reportContext = New BoreholeRowExtractor()
        End Sub

        Private Function OrganizeGeologyByLocation(geology As List(Of GeologyRecord)) As Dictionary(Of String, List(Of GeologyRecord))
            Dim geologyDict As New Dictionary(Of String, List(Of GeologyRecord))

            ' The dictionary uses the default case-sensitive string comparer, so "BH1" and "bh1"
            ' form separate groups. For example, labels BH1, empty, BH1 and BH2 give two keys: BH1
            ' holds two records, BH2 holds one, and the record with the empty label is dropped.
            For Each item In geology
                If Not String.IsNullOrEmpty(item.Label) Then
                    If Not geologyDict.ContainsKey(item.Label) Then
                        geologyDict(item.Label) = New List(Of GeologyRecord)()
                    End If
                    geologyDict(item.Label).Add(item)
                End If
            Next

            ' Sort each location's geology layers
            For Each locationId In geologyDict.Keys.ToList()
                ' The keys are copied with ToList first because assigning to an entry while
                ' enumerating the live Keys collection would throw. OrderBy is a stable sort, so
                ' layers with equal Stress keep their input order.
                geologyDict(locationId) = geologyDict(locationId).OrderBy(Function(l) l.Stress).ToList()
            Next

            Return geologyDict
        End Function
        Private Function OrganizeSPTByLocation(sptData As List(Of SptRecord)) As Dictionary(Of String, List(Of SptRecord))
            Dim sptDict As New Dictionary(Of String, List(Of SptRecord))

            For Each item In sptData
                If Not String.IsNullOrEmpty(item.Label) Then
                    If Not sptDict.ContainsKey(item.Label) Then
                        sptDict(item.Label) = New List(Of SptRecord)()
                    End If
                    sptDict(item.Label).Add(item)
                End If
            Next

            ' Sort each location's SPT data by depth
            For Each locationId In sptDict.Keys.ToList()
                sptDict(locationId) = sptDict(locationId).OrderBy(Function(s) s.Depth).ToList()
            Next

            Return sptDict
        End Function
        ''' <summary>
        ''' Atterberg records are grouped by Name2 rather than Label, so a record with an empty
        ''' Name2 is dropped even if its other fields are filled.
        ''' </summary>
        Private Function ExtractSoilProperties(soilData As ProjectData2) As SoilProperties
            Return New SoilProperties With {
                .SoilSampleTests = OrganizeAtterbergLimitsByLocation(soilData.LayerProperties),
                .TriaxialTests = OrganizeTriaxialTestsByLocation(soilData.TriaxialTests)
            }
        End Function
        Private Function OrganizeAtterbergLimitsByLocation(atterbergLimits As List(Of AtterbergRecord)) As Dictionary(Of String, List(Of AtterbergRecord))
            Dim limitsDict As New Dictionary(Of String, List(Of AtterbergRecord))

            For Each item In atterbergLimits
                If Not String.IsNullOrEmpty(item.Name2) Then
                    If Not limitsDict.ContainsKey(item.Name2) Then
                        limitsDict(item.Name2) = New List(Of AtterbergRecord)()
                    End If
                    limitsDict(item.Name2).Add(item)
                End If
            Next

            ' Sort each location's Atterberg limits by depth
            For Each locationId In limitsDict.Keys.ToList()
                limitsDict(locationId) = limitsDict(locationId).OrderBy(Function(l) l.Depth).ToList()
            Next

            Return limitsDict
        End Function
    End Class

End Module
