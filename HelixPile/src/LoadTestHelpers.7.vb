Partial Module LoadTestHelpers
    ''' <summary>
    ''' Removes every load test whose name contains "Rezervoar" (matched in any letter case through
    ''' ToUpper) and compacts the rest. It reads from CountryLookup.LoadTestRecords but writes the
    ''' compacted array to Project.LoadTestRecords, then remaps stage references and cleans the
    ''' lateral list. Any exception is only logged, so the caller continues with whatever was
    ''' updated before the failure.
    ''' </summary>
    Private Sub CleanupMergedLoadTests(ByRef Project As CountryLookup.ProjectModel)
        Try
            ' Check if LoadTestRecords exists and has elements
            If CountryLookup.LoadTestRecords() Is Nothing OrElse CountryLookup.LoadTestRecords().Length = 0 Then Return

            ' Create a dictionary to track original indices to new indices
            Dim indexMapping As New Dictionary(Of Integer, Integer)
            ' Kept records stay in their original order, so a record's position in this list is
            ' its new index.
            Dim newLoadTests As New List(Of LoadTestModule.LoadTestData)

            ' Find valid load tests (not containing "Rezervoar" in name)
            For i = 0 To CountryLookup.LoadTestRecords().GetUpperBound(0)
                ' Null slots fall into the Else branch and are mapped to -1, so stages that
                ' referenced them are reset as if their test had been removed.
                If CountryLookup.LoadTestRecords(i) IsNot Nothing AndAlso
                   Not CountryLookup.LoadTestRecords(i).Name.ToUpper.Contains("REZERVOAR") Then
                    ' This load test is valid - add to new collection and update mapping
                    indexMapping(i) = newLoadTests.Count
                    newLoadTests.Add(CountryLookup.LoadTestRecords(i))
                    Console.WriteLine($"Keeping load test at index {i}, new index will be {newLoadTests.Count - 1}, name: {CountryLookup.LoadTestRecords(i).Name}")
                Else
                    ' Skip this load test (containing "Rezervoar" in name)
                    ' Don't add to mapping, we'll handle invalid references later
                    indexMapping(i) = -1
                    If CountryLookup.LoadTestRecords(i) IsNot Nothing Then
                        Console.WriteLine($"Skipping load test at index {i} with name containing ""Rezervoar"": {CountryLookup.LoadTestRecords(i).Name}")
                    End If
                End If
            Next

            ' Create the new array only if we have load tests to keep
            If newLoadTests.Count > 0 Then
                ' ReDim takes an upper bound, so Count - 1 gives exactly Count slots.
                ReDim Project.LoadTestRecords(newLoadTests.Count - 1)
                For i = 0 To newLoadTests.Count - 1
                    Project.LoadTestRecords(i) = newLoadTests(i)
                Next
            Else
                ' ReDim to -1 leaves an empty, zero-length array rather than Nothing, so later
                ' Length checks see 0.
                ReDim Project.LoadTestRecords(-1)
            End If

            ' Now update all stage references to load test indices
            UpdateLoadTestIndexesInDesignSections(Project.DesignSections, indexMapping)

            ' Handle lateral load tests
            CleanupLateralLoadTests(indexMapping, Project)

            ' indexMapping.Count is the number of original slots, including removed and null ones,
            ' not the number removed.
            Console.WriteLine($"Cleaned up {indexMapping.Count} main load tests - kept {newLoadTests.Count} valid tests and updated references")

        Catch ex As Exception
            ' The exception is not rethrown; Project may be left with the new array but with stage
            ' references not yet updated.
            Console.WriteLine($"Error in CleanupMergedLoadTests: {ex.Message}")
        End Try
    End Sub


    ''' <summary>
    ''' Update all load test indexes in design sections based on a mapping
    ''' </summary>
    Private Sub UpdateLoadTestIndexesInDesignSections(
    ByVal DesignSections As SummaryTableBuilder.DesignSection(),
    ByVal indexMapping As Dictionary(Of Integer, Integer))

        ' Walks every stage of every design section and translates its LoadTestIndex through the
        ' mapping. A kept test gets its new index and a refreshed Settlement_Ymax, a removed test
        ' resets the stage to -1, and negative or unmapped indices are left as they are.
        Try
            For i = 0 To DesignSections.GetUpperBound(0)
                Dim ds = DesignSections(i)

                For j = 0 To ds.GetNumberOfStages()
                    Dim originalIndex = ds.Stages(j).LoadTestIndex

                    ' Skip if no load test assigned or index is invalid
                    If originalIndex < 0 OrElse Not indexMapping.ContainsKey(originalIndex) Then
                        Continue For
                    End If

                    Dim newIndex = indexMapping(originalIndex)

                    ' Example: with mapping 2→1, a stage at index 2 becomes 1 and takes its Ymax
                    ' from record 1; with mapping 1→-1, a stage at index 1 becomes -1.
                    If newIndex >= 0 Then
                        ' Update the reference to the new index
                        ds.Stages(j).LoadTestIndex = newIndex

                        ' Update settlement data from the referenced load test
                        ds.Stages(j).GeneralInfo.Settlement_Ymax =
                        CountryLookup.LoadTestRecords(newIndex).ReturnMaxY(BinaryResources.GetDouble(60))

                        ' The placeholders are out of order on purpose: {1} is the stage, {0} the
                        ' section.
                        Console.WriteLine(String.Format("Updated stage {1} in section {0} from load test index {2} to {3}", i, j, originalIndex, newIndex))
                    Else
                        ' This load test was removed, so reset the stage's load test index to -1
                        ds.Stages(j).LoadTestIndex = -1
                        Console.WriteLine(String.Format("Reset stage {1} in section {0} - referenced load test {2} was removed", i, j, originalIndex))
                    End If
                Next
            Next

        Catch ex As Exception
            ' One exception stops the remaining sections and stages, while the ones already
            ' processed keep their changes.
            Console.WriteLine($"Error updating load test indexes in design sections: {ex.Message}")
        End Try
    End Sub


    ''' <summary>
    ''' Remove lateral load tests with "Rezervoar" in their names
    ''' </summary>
    Private Sub CleanupLateralLoadTests(ByVal indexMapping As Dictionary(Of Integer, Integer),
                                    ByRef Project As CountryLookup.ProjectModel)
        ' Applies the same "Rezervoar" filter to CountryLookup.LoadTestRecordsLat and stores the
        ' result in Project.SecondaryLoadTests. No stage references are touched here.
        Try
            ' Returns early on Nothing or an empty array, leaving Project.SecondaryLoadTests as it
            ' was.
            If CountryLookup.LoadTestRecordsLat() Is Nothing OrElse CountryLookup.LoadTestRecordsLat().Length <= 0 Then Return

            ' Create a list to hold valid lateral load tests
            Dim newLoadTestsLat As New List(Of LoadTestModule.LoadTestData)

            ' Check each lateral load test
            For i = 0 To CountryLookup.LoadTestRecordsLat().GetUpperBound(0)
                ' Skip null entries or tests with "Rezervoar" in name
                If CountryLookup.LoadTestRecordsLat(i) IsNot Nothing AndAlso
               Not CountryLookup.LoadTestRecordsLat(i).Name.ToUpper.Contains("REZERVOAR") Then
                    ' Order is preserved, as in the main list.
                    newLoadTestsLat.Add(CountryLookup.LoadTestRecordsLat(i))
                    Console.WriteLine($"Keeping lateral load test at index {i}, new index will be {newLoadTestsLat.Count - 1}, name: {CountryLookup.LoadTestRecordsLat(i).Name}")
                ElseIf CountryLookup.LoadTestRecordsLat(i) IsNot Nothing Then
                    Console.WriteLine($"Removing lateral load test at index {i} with ""Rezervoar"" in name: {CountryLookup.LoadTestRecordsLat(i).Name}")
                End If
            Next

            ' Update the LoadTestRecordsLat array if we have valid tests
            If newLoadTestsLat.Count > 0 Then
                ' Sized to exactly the number kept; an upper bound of -1 below gives an empty
                ' array.
                ReDim Project.SecondaryLoadTests(newLoadTestsLat.Count - 1)
                For i = 0 To newLoadTestsLat.Count - 1
                    Project.SecondaryLoadTests(i) = newLoadTestsLat(i)
                Next
            Else
                ReDim Project.SecondaryLoadTests(-1)
            End If

            Console.WriteLine($"Cleaned up lateral load tests - kept {newLoadTestsLat.Count} valid tests")

        Catch ex As Exception
            ' Logged only; the caller's main cleanup still reports success.
            Console.WriteLine($"Error cleaning up lateral load tests: {ex.Message}")
        End Try
    End Sub


    ''' <summary>
    ''' Import pile from PILOT data to a new design section - Revised with non-helical section geometry handling
    ''' </summary>
    Private Sub ImportPilesFromPilotRevised(ByVal PILOT As ImportContext, ByRef Project As CountryLookup.ProjectModel, ByRef BoringIndex As Integer, ByRef NewSectionIndex As Integer)
        ' The import runs when PILOT has samples or a non-empty section calculator. It builds a
        ' pile from PILOT into design section NewSectionIndex and splits it into Lsection segments
        ' over newly added non-helical sections. It then configures stages and load tests, aligns
        ' the boring and bottom elevations, and links an SPT record. Inner errors are logged,
        ' while outer errors are wrapped and rethrown.
        If PILOT?.Samples IsNot Nothing OrElse PILOT.SectionCalculator.Count() <> 0 Then

            Try

                ' Starts at -1 and is handed to both the pile-creation call and the non-helical
                ' section import.
                Dim PilotBoringIndex As Integer = -1
                Dim SingleDesignSectionIndex As Integer = Project.DesignSections.GetUpperBound(0)

                ' NewSectionIndex is ByRef, so the caller learns the real index. Example: with
                ' three sections (upper bound 2) and NewSectionIndex 5, one section is appended
                ' and NewSectionIndex becomes 3.
                If NewSectionIndex > Project.DesignSections.GetUpperBound(0) Then
                    SummaryTableBuilder.ADD_DesignSection(Project.DesignSections, False)
                    NewSectionIndex = Project.DesignSections.GetUpperBound(0)
                End If

                ' Both ProjectInfo and Geometry are reset before being filled, so no values from a
                ' reused section carry over.
                ProjectInfoHelper.ResetProjectInfo(Project.DesignSections(NewSectionIndex).ProjectInfo, 1)
                ProjectInfoHelper.ResetProjectInfo(Project.DesignSections(NewSectionIndex).Geometry, 1)

                ' Create pile from PILOT data
                Dim newPile As MOD_PileClass.Pile
                Dim pressureProfiles As New List(Of UnitConversions.PressureProfile)
                Dim AddNonHelicalToTheStart As Integer

                Dim InitialHeight As Double = Project.Borings(BoringIndex).TopElevation

                ' Create a new or clone an existing one
                AddNonHelicalToTheStart = 1

                ' Project.Borings(1) is used below for the non-helical import and Layers(1) for
                ' alignment, so a second "FromPilot" boring is appended when only one exists.
                If Project.Borings.Count = 1 Then
                    Dim NewBoring As New BoringHelpers.Boring(False, False)
                    NewBoring.Name = "FromPilot"
                    If NewBoring.Layers.Count > 1 Then NewBoring.Layers(1).Ko = BinaryResources.GetDouble(17)
                    Project.Borings.Add(NewBoring)
                End If

                Try

                    ' Returning Nothing leaves the method through Exit Sub, which also skips the
                    ' settlement-criteria step after this Try.
                    newPile = CreatePileFromPILOT(PILOT, PilotBoringIndex)

                    If newPile Is Nothing Then Exit Sub

                    Dim NonHelicalSec As List(Of Object) = ImportPilotNonHelicalSectionFixed(Project, PILOT, newPile, Project.Borings(1), PilotBoringIndex, AddNonHelicalToTheStart)

                    'Then, I will add the helical sections
                    Dim numSections_Start As Integer = CountryLookup.NonHelicalSections().Count - 1

                    ' The counts are taken before and after AddRange, so End - Start is the number
                    ' of sections added. Example: 4 existing (Start 3) plus 2 added gives End 5,
                    ' with the new sections at 4 and 5.
                    CountryLookup.NonHelicalSections().AddRange(NonHelicalSec)

                    Dim numSections_End As Integer = CountryLookup.NonHelicalSections().Count - 1

                    ' Points at the last section just added; it is used only in the single-section
                    ' case.
                    Dim NonHelicalSectionIndex As Integer = CountryLookup.NonHelicalSections().Count - 1 'For the last uncasingrd segment

                    newPile.MyPile.X = BinaryResources.GetDouble(8)

                    Dim NonHelical_AllowableDepth As Double = BinaryResources.GetDouble(8)

                    ' With exactly one added section, a single segment covers the whole fixed
                    ' length, its Increment equal to Lfix.
                    If numSections_End - numSections_Start = 1 Then
                        Dim Lnh As New HelixPile.Lsection(3, 0)
                        Lnh.LowerBound = BinaryResources.GetFloat(20)
                        Lnh.UpperBound = newPile.MyPile.Lfix
                        Lnh.Increment = newPile.MyPile.Lfix
                        Lnh.NonHelicalIndex = NonHelicalSectionIndex
                        newPile.MyPile.Li.Add(Lnh) 'This is all uncased soil
                    Else
                        'Since it can be done only with single pile will do it here (but there are other configurations as well...
                        Dim PileStartElevation As Double = BinaryResources.GetDouble(8)
                        ' This default length is also the step used for each segment in the
                        ' generic branch below.
                        Dim Last_Casing_Length As Double = BinaryResources.GetDouble(3268)
                        Dim Active_Casing As Boolean = False
                        ' Applies only when exactly two sections were added. The second-to-last
                        ' becomes the uncased segment L1, and the last becomes the cased segment
                        ' L2.
                        If PILOT.Section?.ToUpper.Contains("PILOT HELICAL OVER CASING WITH INTERIOR AUGER") AndAlso numSections_End - numSections_Start = 2 Then
                            'Update the cased portion
                            Last_Casing_Length = Math.Min(BinaryResources.GetDouble(92), Math.Max(BinaryResources.GetDouble(9), newPile.MyPile.Lfix - BinaryResources.GetDouble(9)))
                            Active_Casing = True

                            System.Console.WriteLine($"Home made Fix on DeepPile Last Casing Length: {Last_Casing_Length}m, Cased = {Active_Casing}")

                            Dim L1 As New HelixPile.Lsection(3, 0)
                            L1.LowerBound = PileStartElevation
                            ' Example: with Lfix 10, a casing of 3 and a start S, L1 runs from S
                            ' to S+7 with Increment 7, and L2 runs from S+7 up to the absolute
                            ' value 10.
                            L1.UpperBound = PileStartElevation + newPile.MyPile.Lfix - Last_Casing_Length 'Although it doesnt matter but still will update
                            L1.Increment = L1.UpperBound - L1.LowerBound
                            L1.NonHelicalIndex = (numSections_End - 1)
                            newPile.MyPile.Li.Add(L1) 'This is all uncased soil
                            PileStartElevation = PileStartElevation + newPile.MyPile.Lfix - Last_Casing_Length
                            Dim L2 As New HelixPile.Lsection(3, 0)
                            L2.LowerBound = PileStartElevation 'This is the updated cased part
                            L2.UpperBound = newPile.MyPile.Lfix
                            L2.Increment = L2.UpperBound - L2.LowerBound
                            L2.NonHelicalIndex = numSections_End
                            ' IsTampered marks the segment that is treated as cased.
                            L2.IsTampered = True
                            newPile.MyPile.Li.Add(L2) 'This is the cased part

                        ElseIf PILOT.Section.Contains("Pilot Helical over Casing with Interior Auger over Helical") AndAlso numSections_End - numSections_Start = 2 Then
                            'Update the cased portion
                            Last_Casing_Length = Math.Min(BinaryResources.GetDouble(60), Math.Max(BinaryResources.GetDouble(9), newPile.MyPile.Lfix - BinaryResources.GetDouble(9)))
                            Active_Casing = True

                            System.Console.WriteLine($"Home made Fix on DeepPile Last Casing Length: {Last_Casing_Length}m, Cased = {Active_Casing}")

                            Dim L1 As New HelixPile.Lsection(3, 0)
                            L1.LowerBound = PileStartElevation
                            L1.UpperBound = PileStartElevation + newPile.MyPile.Lfix - Last_Casing_Length 'Although it doesnt matter but still will update
                            L1.Increment = L1.UpperBound - L1.LowerBound
                            L1.NonHelicalIndex = (numSections_End - 1)
                            newPile.MyPile.Li.Add(L1) 'This is all uncased soil
                            PileStartElevation = PileStartElevation + newPile.MyPile.Lfix - Last_Casing_Length
                            Dim L2 As New HelixPile.Lsection(3, 0)
                            L2.LowerBound = PileStartElevation 'This is the updated cased part
                            L2.UpperBound = newPile.MyPile.Lfix
                            L2.Increment = L2.UpperBound - L2.LowerBound
                            L2.NonHelicalIndex = numSections_End
                            L2.IsTampered = True
                            newPile.MyPile.Li.Add(L2) 'This is the cased part

                        Else
                            ' Builds one segment per added section, from the last added down to
                            ' the first, each Last_Casing_Length long and stacked upward from
                            ' PileStartElevation. Example: with sections 4 and 5 added, the first
                            ' segment uses 5 and the next uses 4.
                            For nnn As Integer = numSections_End To numSections_Start + 1 Step -1
                                Dim Lnh As New HelixPile.Lsection(3, 0)
                                Lnh.LowerBound = PileStartElevation 'First layer
                                Lnh.UpperBound = PileStartElevation + Last_Casing_Length
                                Lnh.Increment = Lnh.UpperBound - Lnh.LowerBound
                                Lnh.NonHelicalIndex = nnn
                                newPile.MyPile.Li.Add(Lnh)
                                PileStartElevation = PileStartElevation + Last_Casing_Length
                            Next

                        End If

                        ' The last segment's flag is overwritten with Active_Casing, so the
                        ' generic branch clears it and the cased branches keep it set.
                        If newPile.MyPile.Li.Count > 1 Then
                            newPile.MyPile.Li(newPile.MyPile.Li.Count - 1).IsTampered = Active_Casing
                        End If

                        ' If the stacked segments reach or pass Lfix, the overshoot becomes the
                        ' allowable non-helical depth; otherwise the default is kept.
                        If PileStartElevation >= newPile.MyPile.Lfix Then
                            NonHelical_AllowableDepth = PileStartElevation - newPile.MyPile.Lfix
                        End If

                    End If

                    Dim UserDesignSection As SummaryTableBuilder.DesignSection = Project.DesignSections(NewSectionIndex)
                    UserDesignSection.BoringIndex = BoringIndex
                    ' Set project info
                    ProjectInfoHelper.CopyProjectInfoLocationData(Project.GeneralInfo, UserDesignSection.ProjectInfo)
                    ProjectInfoHelper.CopyProjectInfoLocationData(Project.GeneralInfo, UserDesignSection.Geometry)
                    ' Set up the design section with custom stages
                    ConfigurePilotDesignSectionFixed(UserDesignSection, PILOT, newPile, NonHelical_AllowableDepth, Project)

                    ' Attempt to apply additional length openings to the last helical segment when Position is set
                    Dim targetDepth As Double
                    ' Position is parsed with the current culture, and a non-numeric value skips
                    ' the extension. Example: Lfix 8, Lfree 1 and Position "12" give
                    ' AdditionalDepth 3, which is added to Lfree, Z and the last segment's
                    ' Increment and UpperBound.
                    If Not PILOT.Position Is Nothing AndAlso Double.TryParse(PILOT.Position, targetDepth) Then
                        Dim BaselineDepth As Double = newPile.Lfix() + newPile.Lfree()
                        If targetDepth > BaselineDepth Then
                            Dim AdditionalDepth As Double = targetDepth - BaselineDepth
                            newPile.MyPile.Lfree += AdditionalDepth
                            newPile.MyPile.Z += AdditionalDepth
                            Dim numSections As Integer = newPile.MyPile.Li.Count - 1
                            newPile.MyPile.Li(numSections).Increment += AdditionalDepth
                            newPile.MyPile.Li(numSections).UpperBound += AdditionalDepth
                        End If
                    End If

                    ' Link load tests to the foundation
                    LinkPilotLoadTestsToFoundationFixed(UserDesignSection, PILOT, Project)
                    ' Align the foundation top elevation with the parent boring
                    If UserDesignSection.Stages(0).LeftSurface(0).Y <> Project.Borings(UserDesignSection.BoringIndex).Layers(1).EL Then
                        ' The offset is stage 0's first surface point minus the boring's layer-1
                        ' elevation, and the boring is moved by it so that both tops agree.
                        Dim ElevationOffset As Double = UserDesignSection.Stages(0).LeftSurface(0).Y - Project.Borings(UserDesignSection.BoringIndex).Layers(1).EL
                        SummaryTableBuilder.Move_Boring(Project.Borings(UserDesignSection.BoringIndex), BinaryResources.GetDouble(8), ElevationOffset)
                    End If
                    'Make sure that design section has length to go the last kumir
                    For Each stage In UserDesignSection.Stages
                        ' Where the ground surface lies below both the water level and a fixed
                        ' elevation, the water level and its primary value are reset to that fixed
                        ' value.
                        If stage.LeftSurface(0).Y < stage.WaterData.Z AndAlso stage.LeftSurface(0).Y < BinaryResources.GetDouble(8) Then
                            stage.WaterData.Z = BinaryResources.GetDouble(8)
                            stage.WaterData.PrimaryValue = BinaryResources.GetDouble(8)
                        End If
                    Next

                    ' The bottom is the lower of the boring's bottom and the first anchor's pile
                    ' tip (Z - Lfix), then lowered by a fixed margin. It is written to
                    ' ProjectInfo, Geometry and GroundProfile so that all three agree.
                    Dim UserDesignSection_Bottom_Elevation As Double = Project.Borings(UserDesignSection.BoringIndex).ReturnBottomElevation(UserDesignSection.ProjectInfo.Bottom)
                    UserDesignSection_Bottom_Elevation = Math.Min(UserDesignSection_Bottom_Elevation, UserDesignSection.Anchors3(0).MyPile.Z - UserDesignSection.Anchors3(0).MyPile.Lfix)
                    UserDesignSection_Bottom_Elevation = UserDesignSection_Bottom_Elevation - BinaryResources.GetDouble(15)
                    UserDesignSection.ProjectInfo.Bottom = UserDesignSection_Bottom_Elevation
                    UserDesignSection.Geometry.Bottom = UserDesignSection_Bottom_Elevation
                    UserDesignSection.GroundProfile.Ymin = UserDesignSection_Bottom_Elevation
                    ' Defaults to no SPT link and turns off SPT-based soil estimates; a link is
                    ' restored only when a record matches the boring name.
                    UserDesignSection.SPTindex = -1
                    UserDesignSection.Stages(0).GeneralInfo.Soil_EstimateSu_FromSPT = False
                    UserDesignSection.Stages(0).GeneralInfo.SoilFrictionFromSPT = 0
                    UserDesignSection.Stages(0).GeneralInfo.Soil_EstimateE_FromSPT = False
                    If Project.SptRecords.Count > 0 Then
                        ' The record is looked up by the section boring's name, and a negative
                        ' result means there is no match, so SPTindex stays -1.
                        Dim outputIndex As Integer = SptAnalysis.BoringRecord.ReturnIndexFromName(Project.SptRecords, Project.Borings(UserDesignSection.BoringIndex).Name, True)
                        If outputIndex >= 0 Then
                            UserDesignSection.SPTindex = outputIndex
                        End If
                    End If

                Catch ex As Exception

                    ' Logged only, so execution continues to the settlement-criteria step with the
                    ' section partly configured.
                    Console.WriteLine($"Error creating pile from pile id {PILOT.ID}: {ex.Message}")

                End Try

                ' Apply SettlementCriteria if available
                If PileSettlementCriteria IsNot Nothing Then
                    ' An existing array is cut to a single element and replaced with a Davisson
                    ' criterion; an array that is Nothing is left untouched.
                    ReDim Preserve PileSettlementCriteria(0)
                    PileSettlementCriteria(0) = New FailureCriteria.CriterionSettings
                    PileSettlementCriteria(0).SetFrom_Davisson(2)
                End If

            Catch ex As Exception
                ' The exception is wrapped with the original kept as its inner exception, so the
                ' caller sees the underlying cause.
                Throw New Exception($"Error creating pile: {ex.Message}", ex)
            End Try
        End If

    End Sub

End Module
