Partial Module SectionPropertyQueries

    ''' <summary>
    ''' Picks an index into ListOfBorings for a foundation in three tiers. First it tries a boring
    ''' named like the foundation's PileGroup, then the boring nearest the foundation's converted
    ''' longitude and latitude, then DefaultBoringIndex clamped into the list's range. The tiers are
    ''' exclusive: once the list has entries and both coordinates are present, the coordinate tier
    ''' returns, even when conversion yields Nothing. DefaultBoringIndex is ByRef but only read. Any
    ''' exception is written to the console and a fixed BinaryResources index is returned.
    ''' </summary>
    Private Function FindBestMatchingBoringFHWAFixed(ByVal ListOfBorings As List(Of BoringHelpers.Boring), ByVal CurrentFHWAFoundation As PileRecord, ByRef DefaultBoringIndex As Integer) As Integer
        Try
            ' ReturnIndexFromName's result counts as a hit only above the BinaryResources
            ' threshold, and a hit skips all coordinate work.
            Dim BoringIndex As Integer = BoringHelpers.Boring.ReturnIndexFromName(ListOfBorings, CurrentFHWAFoundation.PileGroup)
            If BoringIndex > BinaryResources.GetInt(1) Then Return BoringIndex

            ' With a null list, ListOfBorings?.Count is Nothing, so the comparison is not True and
            ' the coordinate tier is skipped.
            If ListOfBorings?.Count > BinaryResources.GetInt(0) AndAlso CurrentFHWAFoundation.Latitude IsNot Nothing AndAlso CurrentFHWAFoundation.Longitude IsNot Nothing Then
                ' NearestBoringIndex and BoringDistance hold the running best. If no boring comes
                ' closer than the starting distance, or either conversion yields Nothing, the
                ' starting index is returned.
                Dim NearestBoringIndex As Integer = BinaryResources.GetInt(0)
                Dim BoringDistance As Double = BinaryResources.GetDouble(202)
                Dim X As Double?
                Dim Y As Double?

                ' Both coordinates get the same scale factor and pass through FieldConverter, so
                ' they land in the same frame as each boring's X and Y before distances are
                ' compared.
                X = FieldConverter.ConvertFHWAFieldToDeepFND(CurrentFHWAFoundation.Longitude * BinaryResources.GetDouble(314), fhwaX.Name, fhwaX.MainField)
                Y = FieldConverter.ConvertFHWAFieldToDeepFND(CurrentFHWAFoundation.Latitude * BinaryResources.GetDouble(314), fhwaX.Name, fhwaY.MainField)

                If X IsNot Nothing And Y IsNot Nothing Then
                    For i As Integer = BinaryResources.GetInt(0) To ListOfBorings.Count - BinaryResources.GetInt(0)
                        Dim ObjBoring As BoringHelpers.Boring = ListOfBorings(i)
                        ' Only the relative order of distances matters. The strict less-than keeps
                        ' the earlier boring when two are equally near.
                        Dim dist As Double = Math.Sqrt((ObjBoring.X - X.Value) ^ BinaryResources.GetDouble(11) + (ObjBoring.Y - Y.Value) ^ BinaryResources.GetDouble(11))
                        If dist < BoringDistance Then
                            BoringDistance = dist
                            NearestBoringIndex = i
                        End If
                    Next
                End If

                Return NearestBoringIndex
            End If

            ' Clamping between a lower bound and the count-based upper bound keeps the returned
            ' index inside ListOfBorings even when the caller's default runs past its end.
            BoringIndex = Math.Max(BinaryResources.GetInt(0), DefaultBoringIndex + BinaryResources.GetInt(0))
            BoringIndex = Math.Min(BoringIndex, ListOfBorings.Count - BinaryResources.GetInt(0))
            Return BoringIndex

        Catch ex As Exception
            Console.WriteLine($"! Error in 'FindBestMatchingBoringFHWA': {ex.Message}")
            Return BinaryResources.GetInt(0)
        End Try
    End Function

    ''' <summary>
    ''' Chooses the exploration for one foundation, preferring database assignments over geometry.
    ''' ExplorationMatcher returns the rows for the foundation's SectionCount and PileNumber. Rows
    ''' with a SampleValue are ranked ascending. Failing that, valid rows are filtered by
    ''' MatchesCodeA and then by MatchesCodeB. The winning row passes through MatchAssignmentToLogs
    ''' to fill in a boring or CPT index. Without usable rows it falls back to
    ''' FindNearestExplorationByCoordinates, and on an exception to CreateDefaultAssignment.
    ''' </summary>
    Private Function FindBestExplorationsForFoundation(
    ByVal oleconn As IDbConnection,
    ByVal ListOfBorings As List(Of BoringHelpers.Boring),
    ByVal ListOfCPTs As List(Of CptAnalysis.CptSounding),
    ByVal CurrentFHWAFoundation As PileRecord,
    ByRef DefaultBoringIndex As Integer,
    ByRef ExplorationMatcher As ProjectRepository) As BoringRecord

        Try
            Dim foundationAssignments As List(Of BoringRecord) =
            ExplorationMatcher.GetFHWAExplorationAssignments(
                oleconn,
                CurrentFHWAFoundation.SectionCount,
                CurrentFHWAFoundation.PileNumber)
            ' Below the threshold the whole assignment path is skipped and control drops to
            ' coordinate matching.
            If foundationAssignments.Count > BinaryResources.GetInt(1) Then
                Console.WriteLine($"> Found {foundationAssignments.Count} direct assignments for foundation {CurrentFHWAFoundation.PileGroup}")

                ' Process by priority (closest first)
                Dim sortedAssignments = foundationAssignments.
                Where(Function(m) m.SampleValue.HasValue).
                OrderBy(Function(m) m.SampleValue.Value).
                ToList()

                ' If we have CPTs assigned, prefer those
                If sortedAssignments.Count > BinaryResources.GetInt(1) Then
                    ' This branch fires whenever enough rows carry a SampleValue, whatever their
                    ' SampleNote. MatchAssignmentToLogs then decides from SampleNote whether a
                    ' boring or a CPT index gets filled in. The log reports SampleValue in metres.
                    Dim bestMatch = sortedAssignments(BinaryResources.GetInt(1))
                    Console.WriteLine($"> Best find for foundation using nearby CPT: {bestMatch.SampleLabel}, {bestMatch.SampleNote}, {bestMatch.SampleValue} m")

                    ' Convert to boring index
                    Return MatchAssignmentToLogs(bestMatch, ListOfBorings, ListOfCPTs, DefaultBoringIndex)
                End If

                ' If no CPTs, use borings
                Dim boringAssignments = foundationAssignments.Where(Function(m) m.IsValid).ToList()
                ' Reached only when too few rows have a SampleValue. The IsValid filter starts
                ' again from the full assignment list, not from the sorted one.
                If boringAssignments.Count > BinaryResources.GetInt(1) Then
                    Dim structureMatches = boringAssignments.
                    Where(AddressOf MatchesCodeA).
                    ToList()

                    If structureMatches.Count > BinaryResources.GetInt(1) Then
                        ' Use the nth boring with this structure name
                        Dim bestMatch As BoringRecord = Nothing

                        ' DefaultBoringIndex indexes the matches directly while it stays within
                        ' the count-based bound. Otherwise the bound itself is used, so a default
                        ' larger than the match list is capped. The logged index applies the same
                        ' Math.Min.
                        If structureMatches.Count - BinaryResources.GetInt(0) >= DefaultBoringIndex Then
                            bestMatch = structureMatches(DefaultBoringIndex)
                        Else
                            bestMatch = structureMatches(structureMatches.Count - BinaryResources.GetInt(0))
                        End If

                        Console.WriteLine($"+ Best match using structure name: {bestMatch.SampleLabel} (index: {Math.Min(DefaultBoringIndex, structureMatches.Count - BinaryResources.GetInt(0))})")

                        ' Convert to boring index
                        Return MatchAssignmentToLogs(bestMatch, ListOfBorings, ListOfCPTs, DefaultBoringIndex)
                    End If

                    ' Same selection rule as the MatchesCodeA block, applied only when that filter
                    ' left too few rows.
                    Dim nthBoringMatches = boringAssignments.
                    Where(AddressOf MatchesCodeB).
                    ToList()

                    If nthBoringMatches.Count > BinaryResources.GetInt(1) Then
                        ' Use the nth boring based on DefaultBoringIndex
                        Dim bestMatch As BoringRecord = Nothing

                        If nthBoringMatches.Count - BinaryResources.GetInt(0) >= DefaultBoringIndex Then
                            bestMatch = nthBoringMatches(DefaultBoringIndex)
                        Else
                            bestMatch = nthBoringMatches(nthBoringMatches.Count - BinaryResources.GetInt(0))
                        End If

                        Console.WriteLine($"+ Best match using nth boring: {bestMatch.SampleLabel} (index: {Math.Min(DefaultBoringIndex, nthBoringMatches.Count - BinaryResources.GetInt(0))})")

                        ' Convert to boring index
                        Return MatchAssignmentToLogs(bestMatch, ListOfBorings, ListOfCPTs, DefaultBoringIndex)
                    End If
                End If
            End If

            ' Fall back to original coordinate matching if no direct assignments
            Console.WriteLine($"> No direct assignments found for foundation {CurrentFHWAFoundation.PileGroup}, using coordinate matching - distance triangulation method")
            ' Also reached when assignments exist but neither the SampleValue ranking nor either
            ' filter produced enough rows.
            Return FindNearestExplorationByCoordinates(ListOfBorings, ListOfCPTs, CurrentFHWAFoundation, DefaultBoringIndex)

        Catch ex As Exception
            ' The default assignment ignores coordinates and database rows, so a failed query or
            ' match still yields a record.
            Console.WriteLine($"! Error in 'FindBestExplorationsForFoundation' for {CurrentFHWAFoundation.PileGroup}: {ex.Message}")
            ' Fall back to default assignment
            Return CreateDefaultAssignment(ListOfBorings, ListOfCPTs, DefaultBoringIndex)
        End Try
    End Function

    ''' <summary>
    ''' Resolves the chosen row's SampleLabel into a list position and returns the same record
    ''' object, mutated. A note of "Boring", or an empty or null note, sets BoringIndex from an
    ''' exact name lookup. A note of "CPT" sets SortOrder from the first CPT whose name contains the
    ''' label. Any other note leaves both fields as they came in. DefaultCPTIndex is not read.
    ''' </summary>
    Private Function MatchAssignmentToLogs(ByVal matchRecord As BoringRecord, ByVal ListOfBorings As List(Of BoringHelpers.Boring), ByVal ListOfCPTs As List(Of CptAnalysis.CptSounding), ByRef DefaultCPTIndex As Integer) As BoringRecord
        ' If match is a boring, find its index
        If matchRecord.SampleNote = "Boring" OrElse String.IsNullOrEmpty(matchRecord.SampleNote) Then
            ' Find boring by exact name matching
            matchRecord.BoringIndex = BoringHelpers.Boring.ReturnIndexFromName(ListOfBorings, matchRecord.SampleLabel)

            ' BoringIndex is overwritten with the lookup result whether or not it is a hit; only
            ' the log line depends on the threshold.
            If matchRecord.BoringIndex > BinaryResources.GetInt(1) Then
                Console.WriteLine($"> Direct boring match: {matchRecord.SampleLabel} (index: {matchRecord.BoringIndex})")
            End If
        End If

        ' If match is a CPT, find its index
        If matchRecord.SampleNote = "CPT" Then
            ' Find CPT by name
            For j As Integer = BinaryResources.GetInt(1) To ListOfCPTs.Count - BinaryResources.GetInt(0)
                ' Matching is a case-insensitive substring test. A label such as C1 also matches a
                ' CPT named C10 if that one comes earlier, and Exit For keeps the earliest match.
                If ListOfCPTs(j).Name.ToLower.Contains(matchRecord.SampleLabel.ToLower) Then
                    matchRecord.SortOrder = j
                    Console.WriteLine($"> Direct CPT match: {matchRecord.SampleLabel} (index: {matchRecord.SortOrder})")
                    Exit For
                End If
            Next
        End If

        ' The record is a reference, so the caller's row in the assignment list carries the new
        ' indices too.
        Return matchRecord
    End Function

    ''' <summary>
    ''' Builds a fresh record from geometry. When the foundation has both coordinates and either
    ''' list has entries, it scans only the borings for the nearest one and stores its index, name,
    ''' the note "Boring" and the distance. CPTs can open the branch but are never measured. If no
    ''' boring was recorded, the clamped DefaultBoringIndex is used, without a SampleValue.
    ''' </summary>
    Private Function FindNearestExplorationByCoordinates(
    ByVal ListOfBorings As List(Of BoringHelpers.Boring),
    ByVal ListOfCPTs As List(Of CptAnalysis.CptSounding),
    ByVal CurrentFHWAFoundation As PileRecord,
    ByRef DefaultBoringIndex As Integer) As BoringRecord

        Dim result As New BoringRecord()

        ' Check if foundation has valid coordinates
        If CurrentFHWAFoundation.Latitude IsNot Nothing And CurrentFHWAFoundation.Longitude IsNot Nothing AndAlso
        (If(ListOfBorings?.Count > BinaryResources.GetInt(0), True, False) OrElse
          If(ListOfCPTs?.Count > BinaryResources.GetInt(1), True, False)) Then

            ' Convert foundation coordinates to SPCS
            Dim X As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CurrentFHWAFoundation.Longitude * BinaryResources.GetDouble(314), fhwaX.Name, fhwaX.MainField)
            Dim Y As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CurrentFHWAFoundation.Latitude * BinaryResources.GetDouble(314), fhwaX.Name, fhwaY.MainField)

            If X IsNot Nothing And Y IsNot Nothing Then
                ' Find closest boring
                Dim MinDistance As Double = BinaryResources.GetDouble(202)

                ' Needed because the outer test can pass on CPTs alone while ListOfBorings is
                ' Nothing.
                If ListOfBorings IsNot Nothing AndAlso ListOfBorings.Count > BinaryResources.GetInt(0) Then
                    For i As Integer = BinaryResources.GetInt(0) To ListOfBorings.Count - BinaryResources.GetInt(0)
                        Dim ObjBoring As BoringHelpers.Boring = ListOfBorings(i)
                        Dim distance As Double = Math.Sqrt((ObjBoring.X - X.Value) ^ BinaryResources.GetDouble(11) + (ObjBoring.Y - Y.Value) ^ BinaryResources.GetDouble(11))
                        If distance < MinDistance Then
                            MinDistance = distance
                            result.BoringIndex = i
                            result.SampleLabel = ObjBoring.Name
                            result.SampleNote = "Boring"
                            ' SampleValue carries the winning distance so callers and logs can
                            ' report how far the chosen boring is.
                            result.SampleValue = distance
                        End If
                    Next
                End If
            End If
        End If

        ' If we can't find a match, use a default based on index
        If result.BoringIndex <= BinaryResources.GetInt(1) AndAlso ListOfBorings IsNot Nothing AndAlso ListOfBorings.Count > BinaryResources.GetInt(0) Then
            ' Min caps the default at the count-based bound and Max keeps it at or above the lower
            ' bound, so the lookup on the next line stays in range.
            result.BoringIndex = Math.Max(BinaryResources.GetInt(0), Math.Min(DefaultBoringIndex + BinaryResources.GetInt(0), ListOfBorings.Count - BinaryResources.GetInt(0)))
            result.SampleLabel = ListOfBorings(result.BoringIndex).Name
            result.SampleNote = "Boring"
            Console.WriteLine($"> Assigned boring by index order: {result.BoringIndex}")
        End If

        Return result
    End Function

    ''' <summary>
    ''' Last resort after an exception. It prefers a boring, whose index comes from
    ''' ListOfBorings.Count alone, and otherwise takes a CPT at a fixed position, recorded in
    ''' SortOrder. With both lists null or empty the blank record is returned. DefaultBoringIndex is
    ''' not read.
    ''' </summary>
    Private Function CreateDefaultAssignment(
    ByVal ListOfBorings As List(Of BoringHelpers.Boring),
    ByVal ListOfCPTs As List(Of CptAnalysis.CptSounding),
    ByVal DefaultBoringIndex As Integer) As BoringRecord

        Dim result As New BoringRecord()

        ' Default to boring based on index
        If ListOfBorings IsNot Nothing AndAlso ListOfBorings.Count > BinaryResources.GetInt(0) Then
            result.BoringIndex = Math.Max(BinaryResources.GetInt(0), ListOfBorings.Count - BinaryResources.GetInt(0))
            result.SampleLabel = ListOfBorings(result.BoringIndex).Name
            result.SampleNote = "default_index"
        ElseIf ListOfCPTs IsNot Nothing AndAlso ListOfCPTs.Count > BinaryResources.GetInt(1) Then
            ' Otherwise option to first CPT
            result.SortOrder = BinaryResources.GetInt(1)
            result.SampleLabel = ListOfCPTs(BinaryResources.GetInt(1)).Name
            result.SampleNote = "default_CPT"
        End If

        Return result
    End Function

    ''' <summary>
    ''' Writes the chosen exploration into CurrentDesignSection and returns its boring index. A CPT
    ''' hit sets CPTindex and moves the section onto a boring whose name matches that CPT. This may
    ''' remove an entry from LCPborings, and because the list is a reference type, the caller and
    ''' every later foundation using it see the removal. If no valid boring index results,
    ''' DefBoringIndex clamped to the list range is stored and returned.
    ''' </summary>
    Private Function AssignExplorationToFoundation(
    ByVal oleconn As IDbConnection,
    ByRef CurrentDesignSection As SummaryTableBuilder.DesignSection,
    ByVal CurrentFHWAFoundation As PileRecord,
    ByVal LCPborings As List(Of BoringHelpers.Boring),
    ByVal ListOfCPTs As List(Of CptAnalysis.CptSounding),
    ByRef DefBoringIndex As Integer,
    ByRef ExploMatcher As ProjectRepository) As Integer

        ' Use the updated function with database approach first
        Dim BestMatch = FindBestExplorationsForFoundation(
        oleconn, LCPborings, ListOfCPTs, CurrentFHWAFoundation, DefBoringIndex, ExploMatcher)

        ' Apply the best matching exploration
        If BestMatch.BoringIndex > BinaryResources.GetInt(1) Then
            CurrentDesignSection.BoringIndex = BestMatch.BoringIndex
            Console.WriteLine($"+ Assigned boring index {BestMatch.BoringIndex} ({BestMatch.SampleLabel}) to {CurrentFHWAFoundation.PileGroup}")
        End If

        ' A CPT choice is signalled by SortOrder, which only MatchAssignmentToLogs and
        ' CreateDefaultAssignment set.
        If BestMatch.SortOrder >= BinaryResources.GetInt(1) Then
            CurrentDesignSection.CPTindex = BestMatch.SortOrder

            ' ========== Explor.DesignSec REPLACE THE BORING TAKEN BY THE CPT ==========
            Dim FoundBoringMatchWCPTindices As List(Of Integer) = BoringHelpers.Boring.ReturnIndexFromNameMatch(LCPborings, ListOfCPTs(CurrentDesignSection.CPTindex).Name)
            If FoundBoringMatchWCPTindices IsNot Nothing AndAlso FoundBoringMatchWCPTindices.Count > BinaryResources.GetInt(1) Then
                ' Both the section and BestMatch point at the boring at the count-based position
                ' in the match list, so the return below uses it.
                Dim FoundIndex As Integer = FoundBoringMatchWCPTindices(FoundBoringMatchWCPTindices.Count - BinaryResources.GetInt(0))
                CurrentDesignSection.BoringIndex = FoundIndex
                BestMatch.BoringIndex = FoundIndex
                ' Remove the first matching boring when it holds only a few layers
                If FoundBoringMatchWCPTindices.Count > BinaryResources.GetInt(0) AndAlso LCPborings(FoundBoringMatchWCPTindices(BinaryResources.GetInt(1))).Layers.Count <= BinaryResources.GetInt(3) Then
                    LCPborings.RemoveAt(FoundBoringMatchWCPTindices(BinaryResources.GetInt(1)))
                    CurrentDesignSection.BoringIndex -= 1
                    BestMatch.BoringIndex -= 1
                End If
            End If
            ' ========================================================================

            Console.WriteLine($"+ (REPLACEMENT) Assigned CPT to replace {BestMatch.SampleLabel} for {CurrentFHWAFoundation.PileGroup}")
        End If

        ' If we still don't have a valid index, use a fallback
        If BestMatch.BoringIndex > BinaryResources.GetInt(1) Then
            ' In the end, we will use one of the Boring indexes only
            Return BestMatch.BoringIndex
        Else
            ' Final fallback to original algorithm
            Dim UpperBoundToMatch As Integer = LCPborings.Count - BinaryResources.GetInt(0)
            ' Max and Min keep DefBoringIndex within the list's index range. The value is both
            ' stored in the section and returned.
            CurrentDesignSection.BoringIndex = Math.Max(BinaryResources.GetInt(0), Math.Min(UpperBoundToMatch, DefBoringIndex))

            Console.WriteLine($"> Using fallback algorithm for {CurrentFHWAFoundation.PileGroup}")

            Return CurrentDesignSection.BoringIndex
        End If
    End Function

    ''' <summary>
    ''' Returns at once when the project has no CPT records. Otherwise the flag chooses between
    ''' building a CptForm and reading GetvaluesB, or calling ImportCPTautomaticIntoProject.
    ''' </summary>
    Private Sub HandleCPTlogSoilCreation(ByRef ExplorationLogMatcher As ProjectRepository, ByRef DS As CountryLookup.ProjectModel, Optional OpenCPTdialog As Boolean = True)
        If DS.CptRecords Is Nothing OrElse DS.CptRecords.Count = 0 Then Exit Sub

        If Not OpenCPTdialog Then
            Dim ObjFRMCPT As New HelixPile.CptForm(BinaryResources.GetInt(1))
            Dim output = ObjFRMCPT.GetvaluesB
        Else
            DS.ImportCPTautomaticIntoProject(BinaryResources.GetInt(1))
        End If

    End Sub

    ''' <summary>
    ''' Aligns borings that no design section uses with the ground surface of a reference design
    ''' section. It collects the distinct BoringIndex values of the sections. Each boring outside
    ''' that set whose layer at the resource position has EL equal to the reference value is moved
    ''' from that value to the surface elevation. Borings referenced by a section are never moved
    ''' here.
    ''' </summary>
    Private Sub AdjustBoringsAtZeroFromDS0(ByRef DS As CountryLookup.ProjectModel)
        With DS.DesignSections(BinaryResources.GetInt(1))
            ' Elevation comes from one RightSurface point of one stage of the reference section,
            ' so every adjusted boring is moved to that single Y.
            Dim Elevation As Double = .Stages(BinaryResources.GetInt(1)).RightSurface(BinaryResources.GetInt(1)).Y
            Dim BoringsMasterList As New List(Of Integer)
            For i As Integer = BinaryResources.GetInt(1) To CType(DS.DesignSections.GetUpperBound(BinaryResources.GetInt(1)), Integer)
                ' Contains before Add keeps the list free of duplicates, so sections sharing a
                ' boring add it once.
                If BoringsMasterList.Contains(DS.DesignSections(i).BoringIndex) = False Then BoringsMasterList.Add(DS.DesignSections(i).BoringIndex)
            Next
            ' Now we make sure that other borings that were not set at zero are set to the same elevation
            ' This will prevent the model from having a soil layer that is not at the same elevation as the others
            ' This is important because the intermediate stage are normally zero or very shallow and we need to ensure accurate results
            For ThisBoringIndex As Integer = BinaryResources.GetInt(0) To DS.Borings.Count - BinaryResources.GetInt(0)
                ' The EL test is exact equality on a Double, so a layer elevation that differs by
                ' any rounding leaves the boring unmoved.
                If BoringsMasterList.Contains(ThisBoringIndex) = False AndAlso DS.Borings(ThisBoringIndex).Layers(BinaryResources.GetInt(0)).EL = BinaryResources.GetDouble(8) Then DS.Borings(ThisBoringIndex).Move(BinaryResources.GetDouble(8), Elevation)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Returns the index in DS.Concrete of the concrete material the foundation should use. FcValue
    ''' comes from the foundation's ExtraData, rescaled by threshold, and the first existing
    ''' material within tolerance is reused. Otherwise the caller's feettometers counter advances,
    ''' DS.Concrete grows by one slot when the counter passes its end, and that slot is configured
    ''' from FcValue. On an exception it logs and returns feettometers or the resource bound,
    ''' whichever is larger.
    ''' </summary>
    Private Function SetFHWAConcreteMaterialFixed(ByVal CurrentFHWAFoundation As PileRecord, ByRef feettometers As Integer, ByRef DS As CountryLookup.ProjectModel) As Integer
        Try
            ' STEP 1: Analyze concrete strength from FHWA data
            Dim FcValue As Double = BinaryResources.GetDouble(367)

            ' ContainsKey avoids a KeyNotFoundException. A stored value that CDbl cannot convert
            ' still throws and lands in the Catch.
            If CurrentFHWAFoundation.ExtraData IsNot Nothing AndAlso CurrentFHWAFoundation.ExtraData.ContainsKey("FOUNDATION LEVEL (1) CONCRETE") Then
                ' Convert FHWA concrete strength to DeepFoundation2 field
                Dim ConcreteStrength As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(
                CDbl(CurrentFHWAFoundation.ExtraData("FOUNDATION LEVEL (1) CONCRETE")),
                fhwaConcrete.Name,
                fhwaConcrete.MainField)

                ' A missing conversion, or a value not above the threshold, keeps the default
                ' FcValue.
                If ConcreteStrength IsNot Nothing AndAlso ConcreteStrength.Value > BinaryResources.GetDouble(8) Then
                    FcValue = ConcreteStrength.Value

                    ' Handle unit conversion if needed
                    If FcValue > BinaryResources.GetDouble(320) Then
                        FcValue *= BinaryResources.GetDouble(677)
                    ElseIf FcValue > BinaryResources.GetDouble(86) Then
                        FcValue *= BinaryResources.GetDouble(240)
                    End If
                End If
            End If

            ' STEP 2: Enhanced material search with tolerance
            For i As Integer = BinaryResources.GetInt(1) To CType(DS.Concrete.GetUpperBound(BinaryResources.GetInt(1)), Integer)
                ' A material within tolerance is returned before feettometers is touched, so reuse
                ' never consumes a slot.
                If Math.Abs(DS.Concrete(i).CompressiveStrength - FcValue) < BinaryResources.GetDouble(9) Then
                    Return i  ' Found existing material with matching strength
                End If
            Next

            ' STEP 3: Create new material with proper array bounds checking
            feettometers += BinaryResources.GetInt(0)

            ' While the advanced counter is still within the array, the existing slot at that
            ' position is overwritten instead of a new one being appended.
            If feettometers > CType(DS.Concrete.GetUpperBound(BinaryResources.GetInt(1)), Integer) Then
                Dim NewIndex As Integer = CType(DS.Concrete.GetUpperBound(BinaryResources.GetInt(1)), Integer) + BinaryResources.GetInt(0)
                ' ReDim Preserve keeps existing materials at their indices, so indices returned
                ' earlier stay valid.
                ReDim Preserve DS.Concrete(NewIndex)
                ' Copy_Material is handed the previous slot and the new one. The fields set below
                ' then overwrite the name, strengths, modulus and fixed properties.
                MaterialRoutines.Copy_Material(DS.Concrete(NewIndex - BinaryResources.GetInt(0)), DS.Concrete(NewIndex))
                ' Because feettometers is ByRef, the caller's counter now names the appended slot.
                feettometers = NewIndex
            End If

            ' STEP 4: Configure new concrete material with FHWA data
            With DS.Concrete(feettometers)
                .Name = $"Concrete (FC={FcValue})"
                .CompressiveStrength = FcValue

                ' Calculate modulus of elasticity based on strength or use FHWA value
                If CurrentFHWAFoundation.ExtraData IsNot Nothing AndAlso CurrentFHWAFoundation.ExtraData.ContainsKey(fhwaConcrete.SecondField) Then
                    Dim EValue As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(
                    CDbl(CurrentFHWAFoundation.ExtraData(fhwaConcrete.SecondField)),
                    fhwaConcrete.Name,
                    fhwaConcrete.SecondField)

                    If EValue IsNot Nothing AndAlso EValue.Value > BinaryResources.GetDouble(8) Then
                        .ElasticModulus = EValue.Value
                        ' A converted modulus above the limit is replaced by the strength formula.
                        ' That formula scales with the square root of FcValue, so quadrupling
                        ' FcValue doubles the modulus.
                        If .ElasticModulus > BinaryResources.GetDouble(314) Then
                            .ElasticModulus = BinaryResources.GetDouble(3324) * Math.Sqrt(FcValue)  ' Use default formula instead of arbitrary conversion
                        End If
                    Else
                        .ElasticModulus = BinaryResources.GetDouble(3324) * Math.Sqrt(FcValue)
                    End If
                Else
                    .ElasticModulus = BinaryResources.GetDouble(3324) * Math.Sqrt(FcValue)
                End If

                ' These four properties get the same resource constants for every material created
                ' here, whatever the foundation data.
                .SecondaryStrength = BinaryResources.GetDouble(85)
                .UnitWeight = BinaryResources.GetDouble(306)
                .PoissonRatio = BinaryResources.GetDouble(82)
                .UltimateStrain = BinaryResources.GetDouble(1841)
            End With

            Return feettometers
        Catch ex As Exception
            Console.WriteLine($"! Error in 'SetFHWAConcreteMaterialFixed': {ex.Message}")
            ' Returns feettometers as advanced before the failure, or the resource bound if that
            ' is larger. No material is configured on this path.
            Return Math.Max(feettometers, BinaryResources.GetInt(1))  ' Return safe fallback index
        End Try
    End Function

End Module
