' Assigns soil explorations (borings and CPT soundings) to imported FHWA foundations, and builds
' concrete materials and steel H-pile sections from FHWA section properties.
' AssignExplorationToFoundation calls FindBestExplorationsForFoundation, which tries the database
' distance-table assignments first (closest by distance, then manual ones), then coordinate
' proximity, and on any exception a default pick. MatchAssignmentToLogs turns an exploration name
' into an index into the boring or CPT list. Every boring routine treats index 0 of the borings
' list as a placeholder and never picks it. AssignExplorationToFoundation can remove entries from
' the caller's borings list, and SetFHWAConcreteMaterialFixed can grow the shared ModMain.Concrete
' array while advancing the caller's iConc counter. CreateSteelHPileSection fills its beam through
' SetHPilePropertiesFromFHWAFixed when a database lookup is not used.
Partial Module MOD_ImportFHWAdatabase

    Private Function FindBestExplorationsForFoundation(ByVal connection As IDbConnection, ByVal borings As List(Of BoringHelpers.Boring), ByVal cptLogs As List(Of CptAnalysis.CptSounding), foundation As FHWAFoundation, ByRef iDS As Integer, ByRef retriever As FHWADataRetriever) As FHWAExplorationAssignment

        Try
            ' Use the distance table relationships from the database
            Dim assignments = retriever.GetFHWAExplorationAssignments(connection, foundation.ProjectKey, foundation.FoundationKey)

            ' An empty assignment list skips both database strategies and goes straight to the
            ' coordinate search below.
            If assignments.Count > 0 Then
                Console.WriteLine($"Found {assignments.Count} exploration assignments for pile {foundation.PileDesignation}")

                ' Get closest exploration (default assignment)
                Dim closestAssignments = assignments.Where(Function(a) a.Distance.HasValue).OrderBy(Function(a) a.Distance.Value).ToList()

                If closestAssignments.Count > 0 Then
                    Dim closest = closestAssignments(0)
                    Console.WriteLine($"Using closest exploration: {closest.ExplorationName} ({closest.ExplorationType}) at {closest.Distance:F1}m")

                    ' Find matching exploration in our current data using closest approach
                    Return MatchAssignmentToLogs(closest, borings, cptLogs, iDS)
                End If

                ' Check for manual assignments
                Dim manualAssignments = assignments.Where(Function(a) a.IsManualAssignment).ToList()
                ' Manual assignments are only considered when no assignment carries a distance.
                ' Borings are preferred over CPTs, and a CPT is used only when no manual boring
                ' exists.
                If manualAssignments.Count > 0 Then
                    ' Handle manual borings
                    Dim manualBorings = manualAssignments.Where(Function(a) a.ExplorationType = "BOR").ToList()
                    If manualBorings.Count > 0 Then
                        Dim selectedBoring As FHWAExplorationAssignment = Nothing
                        ' iDS selects which manual boring to use, and the last one is used when
                        ' iDS runs past the list. For example, with 2 manual borings and iDS = 3,
                        ' index 1 is chosen, and the log prints Math.Min(3, 1) = 1.
                        If manualBorings.Count - 1 >= iDS Then
                            selectedBoring = manualBorings(iDS)
                        Else
                            selectedBoring = manualBorings(manualBorings.Count - 1) ' Use last available
                        End If
                        Console.WriteLine($"Using manual boring assignment: {selectedBoring.ExplorationName} (index {Math.Min(iDS, manualBorings.Count - 1)})")

                        Return MatchAssignmentToLogs(selectedBoring, borings, cptLogs, iDS)
                    End If

                    ' Handle manual CPTs
                    Dim manualCPTs = manualAssignments.Where(Function(a) a.ExplorationType = "CPT").ToList()
                    If manualCPTs.Count > 0 Then
                        Dim selectedCPT As FHWAExplorationAssignment = Nothing
                        If manualCPTs.Count - 1 >= iDS Then
                            selectedCPT = manualCPTs(iDS)
                        Else
                            selectedCPT = manualCPTs(manualCPTs.Count - 1) ' Use last available
                        End If
                        Console.WriteLine($"Using manual CPT assignment: {selectedCPT.ExplorationName} (index {Math.Min(iDS, manualCPTs.Count - 1)})")

                        Return MatchAssignmentToLogs(selectedCPT, borings, cptLogs, iDS)
                    End If
                End If
            End If

            ' Fallback to coordinate-based assignment if no distance table assignments
            Console.WriteLine($"No distance table assignments found for pile {foundation.PileDesignation}, using spatial proximity")
            ' This is also reached when assignments exist but none has a distance and none is
            ' manual, so this log line prints in that case too.
            Return FindNearestExplorationByCoordinates(borings, cptLogs, foundation, iDS)

        Catch ex As Exception
            Console.WriteLine($"Error finding explorations for foundation {foundation.PileDesignation}: {ex.Message}")
            ' Any exception in the database or matching path falls back to a pick that depends
            ' only on the list sizes, so the caller always receives an assignment object.
            Return CreateDefaultAssignment(borings, cptLogs, iDS)
        End Try
    End Function

    ''' <summary>
    ''' Match assignment to actual logs and return appropriate index for DS.BoringIndex
    ''' CPT logs are added to borings list, so we return adjusted index for boring assignment
    ''' </summary>
    Private Function MatchAssignmentToLogs(assignment As FHWAExplorationAssignment, borings As List(Of BoringHelpers.Boring), cptLogs As List(Of CptAnalysis.CptSounding), ByRef iDS As Integer) As FHWAExplorationAssignment

        ' Find matching boring if it's a boring assignment
        ' Note: borings list should already include both actual borings AND CPT-converted borings
        If assignment.ExplorationType = "BOR" OrElse String.IsNullOrEmpty(assignment.ExplorationType) Then
            ' An empty exploration type is treated as a boring. BoringIndex takes whatever
            ' ReturnIndexFromName returns. The check below only decides whether to log, so a
            ' non-positive result is still stored.
            assignment.BoringIndex = BoringHelpers.Boring.ReturnIndexFromName(borings, assignment.ExplorationName)
            If assignment.BoringIndex > 0 Then
                Console.WriteLine($"Matched boring: {assignment.ExplorationName} -> index {assignment.BoringIndex}")
            End If
        End If

        ' Find matching CPT if it's a CPT assignment
        ' Store CPT index separately - we'll handle the DS.BoringIndex adjustment in calling function
        If assignment.ExplorationType = "CPT" Then
            For i As Integer = 0 To cptLogs.Count - 1
                ' The match is a case-insensitive substring test, and the first CPT whose name
                ' contains the assignment name wins. For example, an assignment named "C-1"
                ' matches "C-1" but also an earlier "C-10". If nothing matches, CPTIndex is left
                ' unchanged.
                If cptLogs(i).Name.ToLower().Contains(assignment.ExplorationName.ToLower()) Then
                    assignment.CPTIndex = i
                    Console.WriteLine($"Matched CPT log: {assignment.ExplorationName} -> index {assignment.CPTIndex}")
                    Exit For
                End If
            Next
        End If

        Return assignment
    End Function

    ''' <summary>
    ''' Only borings are measured here. CPT logs only help satisfy the entry guard, and the result
    ''' is always either a boring or the untouched new assignment.
    ''' </summary>
    Private Function FindNearestExplorationByCoordinates(ByVal borings As List(Of BoringHelpers.Boring), ByVal cptLogs As List(Of CptAnalysis.CptSounding), foundation As FHWAFoundation, ByRef iDS As Integer) As FHWAExplorationAssignment
        Dim result As New FHWAExplorationAssignment()

        ' If we have foundation coordinates, find the nearest boring by calculating distance
        If foundation.Latitude.HasValue And foundation.Longitude.HasValue Then
            If borings?.Count > 1 OrElse cptLogs?.Count > 0 Then
                ' Calculate distances to all borings (skip index 0 = "No boring")
                Dim foundationEasting = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(foundation.Longitude.Value * 100000, "tbl_DeepFoundation", "dbl_Easting")
                Dim foundationNorthing = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(foundation.Latitude.Value * 100000, "tbl_DeepFoundation", "dbl_Northing")

                If foundationEasting.HasValue And foundationNorthing.HasValue Then
                    Dim minDistance As Double = Double.MaxValue

                    ' Check borings
                    If borings IsNot Nothing AndAlso borings.Count > 1 Then
                        ' The loop starts at 1 so that the placeholder entry at index 0 is never
                        ' chosen. A strict less-than means that on a tie the earlier boring is
                        ' kept.
                        For i As Integer = 1 To borings.Count - 1
                            Dim boring = borings(i)
                            ' This is the plain Euclidean distance in the plan, using the boring's
                            ' X and Y against the converted foundation easting and northing.
                            Dim distance = Math.Sqrt((boring.X - foundationEasting.Value) ^ 2 + (boring.Y - foundationNorthing.Value) ^ 2)

                            If distance < minDistance Then
                                minDistance = distance
                                result.BoringIndex = i
                                result.ExplorationName = boring.Name
                                result.ExplorationType = "BOR"
                                result.Distance = distance
                            End If
                        Next
                    End If
                End If
            End If
        End If

        ' Fallback: use default boring (first real boring, not the "No boring" entry)
        If result.BoringIndex <= 0 AndAlso borings IsNot Nothing AndAlso borings.Count > 1 Then
            ' The systematic pick is clamped into the range 1 to Count-1, using iDS+1. For
            ' example, with 4 borings, iDS = 0 gives index 1 and iDS = 5 gives Math.Min(6, 3) = 3.
            result.BoringIndex = Math.Max(1, Math.Min(iDS + 1, borings.Count - 1))
            result.ExplorationName = borings(result.BoringIndex).Name
            result.ExplorationType = "BOR"
            Console.WriteLine($"Using systematic boring assignment: index {result.BoringIndex}")
        End If

        Return result
    End Function

    Private Function CreateDefaultAssignment(ByVal borings As List(Of BoringHelpers.Boring), ByVal cptLogs As List(Of CptAnalysis.CptSounding), iDS As Integer) As FHWAExplorationAssignment
        Dim result As New FHWAExplorationAssignment()

        ' Default to hybrid strategy: prefer boring if available
        If borings IsNot Nothing AndAlso borings.Count > 1 Then
            ' This always yields Count-1, the last real boring, because the guard requires Count >
            ' 1. The Math.Max only matters as a lower bound.
            result.BoringIndex = Math.Max(1, borings.Count - 1) ' Use last available real boring
            result.ExplorationName = borings(result.BoringIndex).Name
            result.ExplorationType = "BOR"
        ElseIf cptLogs IsNot Nothing AndAlso cptLogs.Count > 0 Then
            result.CPTIndex = 0
            result.ExplorationName = cptLogs(0).Name
            result.ExplorationType = "CPT"
        End If

        Return result
    End Function
    ''' <summary>
    ''' Returns the boring index the design section should use and writes it into ds.BoringIndex.
    ''' Because the borings list is a reference, a removal made here is visible to the caller and to
    ''' later foundations.
    ''' </summary>
    Private Function AssignExplorationToFoundation(ByVal connection As IDbConnection, ByRef ds As SummaryTableBuilder.DesignSection,
                                              ByVal foundation As FHWAFoundation, ByVal borings As List(Of BoringHelpers.Boring),
                                              ByVal cptLogs As List(Of CptAnalysis.CptSounding), ByRef iDS As Integer, ByRef retriever As FHWADataRetriever) As Integer

        ' Use the distance table assignments
        Dim assignment = FindBestExplorationsForFoundation(connection, borings, cptLogs, foundation, iDS, retriever)

        ' Set BoringIndex from the assignment (this handles both actual borings and CPT-converted borings)
        If assignment.BoringIndex > 0 Then
            ' ds.BoringIndex is set only for a positive index, so otherwise the section keeps its
            ' earlier value until the fallback at the end.
            ds.BoringIndex = assignment.BoringIndex
            Console.WriteLine($"Assigned boring index {assignment.BoringIndex} ({assignment.ExplorationName}) to pile {foundation.PileDesignation}")
        End If

        ' Handle CPT assignment
        If assignment.CPTIndex >= 0 Then
            ' ds.CPTindex is used directly to index cptLogs, so it must be a valid position in
            ' that list.
            ds.CPTindex = assignment.CPTIndex

            ' Check if the corresponding boring should be removed
            Dim borIndexFromName As List(Of Integer) = BoringHelpers.Boring.ReturnIndexFromNameMatch(borings, cptLogs(ds.CPTindex).Name)

            If borIndexFromName IsNot Nothing AndAlso borIndexFromName.Count > 0 Then
                ' Of all borings whose names match the CPT log name, the last match is taken. This
                ' overrides any boring index set above, so a CPT assignment ties the section to
                ' its CPT-derived boring.
                Dim borIndex As Integer = borIndexFromName(borIndexFromName.Count - 1)

                ' Assign the boring index
                ds.BoringIndex = borIndex
                assignment.BoringIndex = borIndex

                ' Remove boring if multiple matches and it's a weak boring
                If borIndexFromName.Count > 1 Then
                    ' When there are several matches and the first one has at most 2 layers, that
                    ' first boring is removed. The kept index is then reduced by one, because
                    ' RemoveAt shifts later entries down. This keeps the index on the same boring
                    ' as long as the last match lies after the removed one.
                    If borings(borIndexFromName(0)).Layers.Count <= 2 Then
                        borings.RemoveAt(borIndexFromName(0))
                        ds.BoringIndex -= 1
                        assignment.BoringIndex -= 1
                    End If
                End If
            End If

            Console.WriteLine($"CPT available ({assignment.ExplorationName}) for pile {foundation.PileDesignation}, using default boring")
        End If

        ' Fallback to default boring index (last available)
        If assignment.BoringIndex > 0 Then
            Return assignment.BoringIndex
        Else
            Dim idx As Integer = borings.Count - 1
            ' The fallback clamps iDS into the range 1 to Count-1. For example, with 3 borings and
            ' iDS = 0, Math.Max(1, Math.Min(2, 0)) gives 1.
            ds.BoringIndex = Math.Max(1, Math.Min(idx, iDS))
            Console.WriteLine($"No exploration assignment found for pile {foundation.PileDesignation}, using default boring")
            Return ds.BoringIndex
        End If
    End Function

    Private Sub HandleCPTlogSoilCreation(ByRef d As FHWADataRetriever, ByRef P3 As CountryLookup.ProjectModel, Optional ByVal AutomaticGeneration As Boolean = True)
        ' With no CPT records there is nothing to convert, so neither the dialog nor the automatic
        ' import is run.
        If P3.CptRecords Is Nothing OrElse P3.CptRecords.Count = 0 Then
            Exit Sub
        End If

        If Not AutomaticGeneration Then
            Dim frm As New FRM_CPT2(0)
            Dim values = frm.GetvaluesB

            Exit Sub
        End If
        ' Automatic generation passes 0 to ImportCPTautomaticIntoProject, the same value the
        ' manual branch gives FRM_CPT2.
        P3.ImportCPTautomaticIntoProject(0)
    End Sub

    ''' <summary>
    ''' 3.1.Adjust borings at ELev=0 coming from DS(0)
    ''' </summary>
    ''' <param name="P3"></param>
    Private Sub AdjustBoringsAtZeroFromDS0(ByRef P3 As CountryLookup.ProjectModel)
        ' The reference elevation is the Y of the first point of the left surface of stage 0 in
        ' design section 0. That section, stage and point must exist, or this line throws.
        Dim zedElev As Double = P3.DesignSections(0).Stages(0).LeftSurface(0).Y

        Dim ListdsBor As New List(Of Integer)

        ' This collects the distinct boring indices referenced by design sections. Those borings
        ' are left untouched below, so only unassigned borings are shifted.
        For i = 0 To P3.DesignSections.GetUpperBound(0)
            If Not ListdsBor.Contains(P3.DesignSections(i).BoringIndex) Then
                ListdsBor.Add(P3.DesignSections(i).BoringIndex)
            End If
        Next

        'Boring with EL=0 is moved to same elevation of the surface of DS(0)
        For i = 1 To P3.Borings.Count - 1
            If Not ListdsBor.Contains(i) Then
                ' Layers(1) is read as the boring's top elevation, so each unassigned boring needs
                ' at least two layers. Only a top elevation of exactly 0 triggers the move.
                If P3.Borings(i).Layers(1).EL = 0 Then

                    P3.Borings(i).Move(0, zedElev)
                End If
            End If
        Next i


    End Sub

    ''' <summary>
    ''' Returns the index into ModMain.Concrete of a concrete whose Fc matches the foundation's
    ''' strength, reusing an existing entry where possible. iConc is the caller's running slot
    ''' counter and is advanced only when a new material is written.
    ''' </summary>
    Private Function SetFHWAConcreteMaterialFixed(ByVal foundation As FHWAFoundation, ByRef iConc As Integer) As Integer
        Try
            ' Default concrete strength if not specified
            Dim fc As Double = 28.0 ' MPa

            ' Convert concrete strength to imperial units before import
            If foundation.SectionProperties IsNot Nothing AndAlso foundation.SectionProperties.ContainsKey("ConcreteStrength") Then
                Dim concreteStrength = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("ConcreteStrength")), "tbl_DescriptionDrilledShaft", "dbl_ConcreteStrength")

                If concreteStrength.HasValue AndAlso concreteStrength.Value > 0 Then
                    ' Convert from imperial to metric for internal use (if needed)
                    fc = concreteStrength.Value
                    ' The converted strength is rescaled by magnitude. For example, 4000 falls in
                    ' the second band and becomes 4.0, while 28 is left as is.
                    If fc > 1000000 Then ' Likely in Pa
                        fc = fc * 0.000001 ' Convert Pa to MPa
                    ElseIf fc > 1000 Then ' Likely in psi
                        fc = fc * 0.001 ' Convert psi to ksi
                    End If
                End If
            End If

            ' Find existing concrete with matching strength
            For i As Integer = 0 To ModMain.Concrete.GetUpperBound(0)
                ' Any existing concrete within 1.0 of fc is reused. For example, fc = 28 matches
                ' an entry at 27.5, and iConc is not changed.
                If Math.Abs(ModMain.Concrete(i).Fc - fc) < 1.0 Then
                    Return i
                End If
            Next

            ' Create new concrete material if not found
            iConc += 1
            If iConc > ModMain.Concrete.GetUpperBound(0) Then
                ' When the counter runs past the array, the array grows by one, and the new slot
                ' is seeded from the previous last material so that fields not set below are
                ' inherited. iConc is then pinned to the new last index.
                ReDim Preserve ModMain.Concrete(ModMain.Concrete.GetUpperBound(0) + 1)
                Copy_Material(ModMain.Concrete(ModMain.Concrete.GetUpperBound(0) - 1), ModMain.Concrete(ModMain.Concrete.GetUpperBound(0)))
                iConc = ModMain.Concrete.GetUpperBound(0)
            End If

            ' The name is the rounded strength, so 28 becomes "C28" and 4.0 becomes "C4".
            ModMain.Concrete(iConc).Name = $"C{fc:F0}"
            ModMain.Concrete(iConc).Fc = fc

            ' Use modulus if available
            If foundation.SectionProperties IsNot Nothing AndAlso foundation.SectionProperties.ContainsKey("ConcreteModulus") Then
                Dim modulus = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("ConcreteModulus")), "tbl_DescriptionDrilledShaft", "dbl_ConcreteModulus")

                If modulus.HasValue AndAlso modulus.Value > 0 Then
                    ModMain.Concrete(iConc).E = modulus.Value
                Else
                    ' Without a usable modulus, E is estimated as 4700·√fc. For example, fc = 28
                    ' gives about 24870.
                    ModMain.Concrete(iConc).E = 4700 * Math.Sqrt(fc) ' Estimate
                End If
            Else
                ModMain.Concrete(iConc).E = 4700 * Math.Sqrt(fc) ' Estimate
            End If

            ' Set other properties
            ModMain.Concrete(iConc).FcTP = 10.0 ' Default tensile strength
            ModMain.Concrete(iConc).g = 24.0 ' Default unit weight
            ModMain.Concrete(iConc).v = 0.2 ' Default Poisson's ratio
            ModMain.Concrete(iConc).eru = 0.003 ' Default ultimate strain

            Return iConc

        Catch ex As Exception
            Console.WriteLine($"Error setting concrete material: {ex.Message}")
            ' On error the index is clamped to at least 0 so that the caller never receives a
            ' negative array index.
            Return Math.Max(iConc, 0)
        End Try
    End Function
    ''' <summary>
    ''' Builds a steel-only section holding one H-pile beam, taken from the section database or
    ''' built from FHWA dimensions. Returns Nothing if any step throws.
    ''' </summary>
    Private Function CreateSteelHPileSection(ByVal foundation As FHWAFoundation, ByVal targetUnitSystem As Integer) As ConcreteSection
        Try
            Dim sec As New ConcreteSection(0)
            Dim myBeam As New SteelBeamXml.SteelBeamSection

            ' The beam starts with yield and modulus from the first steel material. The database
            ' lookup or the FHWA properties can overwrite these.
            myBeam.Fy = ModMain.Steel(0).Fb
            myBeam.E = ModMain.Steel(0).E
            myBeam.Type = BinaryResources.GetInt(1)

            ' Try to find existing H-pile in database first
            Dim hPileCode As String
            If foundation.SectionProperties IsNot Nothing Then
                If foundation.SectionProperties.ContainsKey("HpileCode") Then

                    hPileCode = CStr(foundation.SectionProperties("HpileCode"))

                    ' Convert from metric code to imperial database lookup
                    Dim db As New HPPileConverter()
                    Dim searchCode = HPPileConverter.ConvertToImperial(hPileCode)

                    ' The FHWA code is converted to an imperial designation for the database
                    ' lookup. On success the beam is named with the imperial code; otherwise it
                    ' keeps the original FHWA code after its properties are filled from FHWA data.
                    If Not GetSteelBeamFromDataBaseNew(searchCode, myBeam, False, targetUnitSystem, True) Then
                        ' Database lookup failed, use custom properties
                        SetHPilePropertiesFromFHWAFixed(myBeam, foundation.SectionProperties)
                    Else
                        ' Database lookup successful, name the beam with the imperial code
                        hPileCode = searchCode
                    End If

                    myBeam.Name = hPileCode
                Else
                    ' No H-pile code, set properties from FHWA data
                    SetHPilePropertiesFromFHWAFixed(myBeam, foundation.SectionProperties)

                    ' Create default name based on dimensions if available
                    If foundation.SectionProperties.ContainsKey("DepthSection") And foundation.SectionProperties.ContainsKey("FlangeWidth") Then
                        Dim depth = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("DepthSection")), "tbl_DescriptionHPile", "dbl_DepthSection")
                        Dim width = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("FlangeWidth")), "tbl_DescriptionHPile", "dbl_FlangeWidth")

                        If depth.HasValue And width.HasValue Then
                            ' The name uses the converted dimensions multiplied by 1000. For
                            ' example, 0.3 and 0.3 give "H300x300".
                            myBeam.Name = $"H{depth.Value * 1000:F0}x{width.Value * 1000:F0}"
                        End If

                        ' The dimensions just set by SetHPilePropertiesFromFHWAFixed are
                        ' overwritten here. Thickness defaults to 1.5 or to FlangeDepth×100, and
                        ' depth and width are scaled by 100.
                        myBeam.tf = 1.5
                        myBeam.tw = 1.5
                        If foundation.SectionProperties.ContainsKey("FlangeDepth") Then
                            Dim flangeDepth = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("FlangeDepth")), "tbl_DescriptionHPile", "dbl_FlangeDepth")
                            myBeam.tf = (flangeDepth * 100).Value
                            myBeam.tw = (flangeDepth * 100).Value
                        End If
                        myBeam.D = (depth * 100).Value
                        myBeam.bf = (width * 100).Value
                        ' The inertias are fixed at 1000 and 500 rather than derived. For example,
                        ' D = 30, bf = 30 and tf = tw = 1.5 give A = (30−3)·1.5 + 2·30·1.5 =
                        ' 130.5, Sxx = 1000/15 ≈ 66.7 and Syy ≈ 33.3. The plastic moduli are set
                        ' equal to the elastic ones.
                        myBeam.Ixx = 1000
                        myBeam.Iyy = 500
                        myBeam.A = (myBeam.D - myBeam.tf * 2) * myBeam.tw + 2 * myBeam.bf * myBeam.tf
                        myBeam.Sxx = myBeam.Ixx / (0.5 * myBeam.D)
                        myBeam.Syy = myBeam.Iyy / (0.5 * myBeam.bf)
                        myBeam.Zxx = myBeam.Sxx
                        myBeam.Zyy = myBeam.Syy
                    End If
                End If
            Else
                ' No section data, use a default H-pile from the database
                myBeam.Name = "HP12x53"
                ' Without section data, the beam is named "HP12x53" and loaded from the database.
                ' The return value is not checked, so a failed lookup leaves the Steel(0)
                ' defaults.
                GetSteelBeamFromDataBaseNew("HP12x53", myBeam, False, targetUnitSystem, True)
            End If

            sec.SteelSecHasConc = False
            Dim PosBeam As PositionedSteelBeam
            PosBeam.SteelSection = myBeam
            sec.SteelBeams = New List(Of PositionedSteelBeam)
            sec.SteelBeams.Add(PosBeam)
            ' The section carries only the steel beam, with no concrete. Its Type and Name come
            ' from the cSecShape enum and the beam name.
            sec.Type = cSecShape.RCcircularSection
            sec.Name = myBeam.Name

            Return sec

        Catch ex As Exception
            Console.WriteLine($"Error creating H-pile section: {ex.Message}")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies each FHWA H-pile property that is present, after unit conversion, onto the beam.
    ''' Missing keys leave the existing values unchanged.
    ''' </summary>
    Private Sub SetHPilePropertiesFromFHWAFixed(ByRef myBeam As SteelBeamXml.SteelBeamSection, ByVal sectionProps As Dictionary(Of String, Object))
        Try
            ' Convert dimensions from FHWA units
            If sectionProps.ContainsKey("DepthSection") Then
                Dim depth = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(sectionProps("DepthSection")), "tbl_DescriptionHPile", "dbl_DepthSection")
                If depth.HasValue Then
                    myBeam.D = depth.Value
                End If
            End If

            If sectionProps.ContainsKey("FlangeWidth") Then
                Dim width = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(sectionProps("FlangeWidth")), "tbl_DescriptionHPile", "dbl_FlangeWidth")
                If width.HasValue Then
                    myBeam.bf = width.Value
                End If
            End If

            If sectionProps.ContainsKey("FlangeDepth") Then
                Dim flangeThickness = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(sectionProps("FlangeDepth")), "tbl_DescriptionHPile", "dbl_FlangeDepth")
                If flangeThickness.HasValue Then
                    myBeam.tf = flangeThickness.Value
                End If
            End If

            If sectionProps.ContainsKey("WebThickness") Then
                Dim webThickness = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(sectionProps("WebThickness")), "tbl_DescriptionHPile", "dbl_WebThickness")
                If webThickness.HasValue Then
                    myBeam.tw = webThickness.Value
                End If
            End If

            If sectionProps.ContainsKey("CrossSectionArea") Then
                Dim area = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(sectionProps("CrossSectionArea")), "tbl_DescriptionHPile", "dbl_CrossSectionArea")
                If area.HasValue Then
                    myBeam.A = area.Value
                End If
            End If

            ' Convert material properties
            If sectionProps.ContainsKey("SteelYieldStrength") Then
                Dim yieldStrength = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(sectionProps("SteelYieldStrength")), "tbl_DescriptionHPile", "dbl_SteelYieldStrength")
                If yieldStrength.HasValue AndAlso yieldStrength.Value > 0 Then
                    ' Yield strength and modulus are both scaled by 1000 after conversion, so they
                    ' end up on a scale 1000 times the converter's output.
                    myBeam.Fy = yieldStrength.Value * 1000.0 ' Convert ksi to kPa
                End If
            End If

            If sectionProps.ContainsKey("SteelModulus") Then
                Dim modulus = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(sectionProps("SteelModulus")), "tbl_DescriptionHPile", "dbl_SteelModulus")
                If modulus.HasValue AndAlso modulus.Value > 0 Then
                    myBeam.E = modulus.Value * 1000
                End If
            End If

            ' Set default thickness values if missing
            If myBeam.tf = 0 And myBeam.D > 0 And myBeam.bf > 0 Then
                myBeam.tf = DingoImporter.GetFlangeThickness(myBeam)
                myBeam.tw = myBeam.tf * 0.6
            End If
            If myBeam.tw = 0 Then myBeam.tw = myBeam.tf

            ' Set beam properties 
            SetHsteelBeamProperties(myBeam)

        Catch ex As Exception
            ' Errors are only logged, so the beam keeps whatever properties were assigned before
            ' the failure.
            Console.WriteLine($"Error setting H-pile properties: {ex.Message}")
        End Try
    End Sub

    ' ConcreteSection.Type of the round reinforced concrete section: 4, as the importer sets it for a drilled shaft.
    Private Enum cSecShape
        RCcircularSection = 4
    End Enum
End Module
