Partial Module BoringReassignment

    Partial Public Class ReassignmentEngine

        Public Shared FitnessMode As FitnessEvaluationMode = FitnessEvaluationMode.BestAvailable
        Public Shared SptLowerThreshold As Double = 155
        Public Shared SptUpperThreshold As Double = 51
        Public Shared maxSettlement As Double = 82

        ' === BORING REASSIGNMENT FUNCTIONS ===

        Public Shared Sub ReassignBoringsOnFittness(ByRef Project As CountryLookup.ProjectModel, Optional ByVal automaticMode As Boolean = False)

            ' Entry point for the whole project. It needs a non-empty load test set, more than two
            ' borings and at least two design sections, and returns with only a console message
            ' when any of these is missing. It scores each eligible section against other borings
            ' and CPT soundings, then either applies the best picks directly (automaticMode) or
            ' lets the user choose in a form. Evaluation moves the project's borings, so every
            ' branch after evaluation puts them back at their snapshot elevations.
            If CountryLookup.LoadTestRecords() Is Nothing Then
                Console.WriteLine("No Load Test Record available")
                Exit Sub
            ElseIf CountryLookup.LoadTestRecords().GetUpperBound(0) < 0 Then
                Console.WriteLine("No Load Test Record available")
                Exit Sub
            End If

            ' Two or fewer borings returns before anything is changed, so at least three borings
            ' are required.
            If Project.Borings.Count <= 2 Then
                Console.WriteLine("Not enough borings to perform boring reassignment")
                Exit Sub
            End If

            ' An upper bound of 0 means a single design section, so at least two are needed here.
            ' ReassignBoringsSingleDesignSection only checks that its index is in range.
            If Project.DesignSections.GetUpperBound(0) <= 0 Then
                Console.WriteLine("Not enough design sections to perform boring reassignment")
                Exit Sub
            End If

            ' The band is centred on 9 with a half-width of 82, giving lowerbound = 9 - 82 = -73
            ' and upperbound = 9 + 82 = 91. The automatic path treats a section whose original
            ' boring scored inside this band as already assigned.
            Dim range As Double = 82
            Dim lowerbound As Double = 9 - range
            Dim upperbound As Double = 9 + range

            Console.WriteLine("Starting refined boring reassignment process")
            Console.WriteLine("Project contains " & Project.Borings.Count & " borings and " & (Project.DesignSections.GetUpperBound(0) + 1) & " design sections.")

            Console.WriteLine("Mode: " & If(automaticMode, "Automatic (bypass user selection)", "Interactive (user selection form)") & ", tolerance: " & range & ", target elevation range: " & lowerbound & " to " & upperbound)

            ' Only the Catch block uses originalBoringAssignments, to roll back BoringIndex.
            ' originalBoringElevations is used by every branch to undo the MoveToElevation calls
            ' that evaluation makes on the project's borings.
            Dim originalBoringAssignments As New Dictionary(Of Integer, Integer)()
            Dim originalBoringElevations As New Dictionary(Of Integer, Double)()
            ' Holds one ReassignmentCandidate per processed section, in processing order. The same
            ' list feeds the apply loops, the form and the summary reports.
            Dim destinationReport As New List(Of ReassignmentCandidate)()
            Dim designSectionsNeedingProcessing As New List(Of Integer)()

            Console.WriteLine("Current boring top elevations:")
            ' This snapshot is taken before any evaluation, because TestMethod_Description,
            ' TestMethod_SPT and TestMethod_CPT each move a project boring to a section's surface
            ' elevation. Null borings get no entry and are therefore never restored.
            For i As Integer = 0 To Project.Borings.Count - 1
                If Not Project.Borings(i) Is Nothing Then
                    originalBoringElevations(i) = Project.Borings(i).TopElevation()
                    Console.WriteLine("  Boring " & i & " top elevation: " & originalBoringElevations(i))
                End If
            Next

            Try

                Console.WriteLine("Analyzing design sections...")

                For sectionIdx As Integer = 0 To Project.DesignSections.GetUpperBound(0)
                    Dim section As SummaryTableBuilder.DesignSection = Project.DesignSections(sectionIdx)
                    ' The original BoringIndex is recorded for every section, including ones
                    ' skipped below, so the Catch block can reset any of them.
                    originalBoringAssignments(sectionIdx) = section.BoringIndex

                    ' Sections that already carry a CPT index are never candidates. Only sections
                    ' with a negative CPTindex are searched for a qualifying load test.
                    If section.CPTindex < 0 Then

                        Dim sectionNeedsLoadTestProcessing As Boolean = False

                        ' The loop bound is inclusive, so GetNumberOfStages acts as the last stage
                        ' index. One qualifying stage is enough to mark the whole section.
                        For stage_i As Integer = 0 To section.GetNumberOfStages
                            If section.Stages(stage_i).LoadTestIndex >= 0 Then
                                Dim loadtestIndex As Integer = section.Stages(stage_i).LoadTestIndex
                                ' A load test index beyond the record array is ignored rather than
                                ' raising, so such a stage simply does not qualify.
                                If loadtestIndex <= CountryLookup.LoadTestRecords().GetUpperBound(0) Then
                                    Dim loadtest As LoadTestModule.LoadTestData = CountryLookup.LoadTestRecords(loadtestIndex)
                                    ' Only tests flagged as neither compression nor tension
                                    ' qualify. CalculateStageLoadTestFitness applies the same
                                    ' filter, so a section without such a test could only ever
                                    ' score the default fitness of 8.
                                    If Not loadtest.IsCompressionTest AndAlso Not loadtest.IsTensionTest Then
                                        sectionNeedsLoadTestProcessing = True
                                        Exit For
                                    End If
                                End If
                            End If
                        Next

                        If sectionNeedsLoadTestProcessing Then
                            designSectionsNeedingProcessing.Add(sectionIdx)
                            Console.WriteLine("  Design section " & sectionIdx & " needs processing (boring " & section.BoringIndex & ")")
                        Else
                            Console.WriteLine("  Design section " & sectionIdx & " skipped (no non-tension load tests, boring " & section.BoringIndex & ")")
                        End If
                    Else
                        Console.WriteLine("  Design section " & sectionIdx & " skipped (CPT method)")
                    End If
                Next

                Console.WriteLine("Found " & designSectionsNeedingProcessing.Count & " design sections requiring boring reassignment")

                ' Leaving here still runs the Finally block but skips AssignSPTaveragesToSoil at
                ' the end of the method. No boring has been moved yet, so there is nothing to
                ' restore.
                If designSectionsNeedingProcessing.Count = 0 Then
                    Console.WriteLine("No design sections need boring reassignment. Process complete.")
                    Exit Sub
                End If

                ' Silences AnalysisFileIO messages through the many design-section recalculations.
                ' The Finally block switches them back on for every exit, including the Exit Sub
                ' above and exceptions.
                AnalysisFileIO.SuppressMessages = True

                ' Sections are evaluated one at a time in index order. Each evaluation leaves
                ' borings wherever its last test moved them, which is why all borings are restored
                ' before any decision is applied.
                For Each sectionIndex As Integer In designSectionsNeedingProcessing
                    Console.WriteLine("Processing design section " & sectionIndex)

                    ' Scores the original boring, every other boring and every CPT record for this
                    ' section. It also sets the section's lateral-analysis ignore flag to True in
                    ' Project.
                    Dim reassignmentInfo As ReassignmentCandidate = ProcessDesignSectionReassignment(Project, sectionIndex)
                    destinationReport.Add(reassignmentInfo)

                    ' The flag is cleared through CountryLookup.Project3D at the same index, after
                    ' ProcessDesignSectionReassignment set it on Project's section.
                    CountryLookup.Project3D.DesignSections(sectionIndex).SetLateralAnalysisModeAllStagesIgnore(False)
                Next

                If destinationReport.Count > 0 Then
                    If automaticMode Then

                        Console.WriteLine("AUTOMATIC MODE: Applying all reassignments (ASC = True)")

                        ' Borings go back to their snapshot first, because evaluation left them at
                        ' the surface elevations of the last tested sections. Afterwards only the
                        ' borings that are actually reassigned are moved again.
                        Console.WriteLine("AUTOMATIC MODE: Restoring original boring top elevations")
                        For Each kvp As KeyValuePair(Of Integer, Double) In originalBoringElevations
                            If kvp.Key < Project.Borings.Count AndAlso Not Project.Borings(kvp.Key) Is Nothing Then
                                Project.Borings(kvp.Key).MoveToElevation(kvp.Value)
                                Console.WriteLine("  Restored boring " & kvp.Key & " to elevation " & kvp.Value)
                            End If
                        Next
                        Dim automaticReassignmentCount As Integer = 0
                        Dim redundantAssignmentCount As Integer = 0
                        For Each r As ReassignmentCandidate In destinationReport
                            ' Takes the fitness the original boring scored from this section's
                            ' candidate list. The value is 8 when no candidate for that boring
                            ' exists, and an invalid candidate also keeps 8.
                            Dim newTopElevation As Double = 8.0
                            For Each bw As BoringCandidate In r.Candidates
                                If bw.BoringIndex = r.OriginalBoringIndex Then
                                    newTopElevation = bw.Fitness
                                    Exit For
                                End If
                            Next

                            ' With bounds -73 and 91, an original fitness of 8 (the default or a
                            ' failed evaluation) or of 40 lies inside the band. Such a section is
                            ' counted as redundant and left unchanged, even when a different
                            ' boring was selected for it.
                            If newTopElevation >= lowerbound AndAlso newTopElevation <= upperbound Then
                                Console.WriteLine("AUTO: Skipping DS " & r.SectionIndex & " - already assigned to boring at target elevation " & newTopElevation & " (range " & lowerbound & " to " & upperbound & ")")
                                redundantAssignmentCount += 1
                                Continue For
                            End If

                            ' Equal indices mean no candidate came strictly closer to 9 than the
                            ' original, so nothing is written for this section.
                            If r.SelectedBoringIndex <> r.OriginalBoringIndex Then

                                Dim u As SummaryTableBuilder.DesignSection = Project.DesignSections(r.SectionIndex)
                                ' This writes straight into the project's design section. The
                                ' Catch block restores only BoringIndex from
                                ' originalBoringAssignments; the SPT and CPT index and flag writes
                                ' below are not in that snapshot.
                                u.BoringIndex = r.SelectedBoringIndex

                                Dim StageIndex As Integer = 0
                                ' The elevation is the first point of stage 0's left surface. The
                                ' TestMethod functions moved borings to this same elevation while
                                ' scoring, so the chosen boring ends where it was evaluated.
                                Dim ElevationValue As Double = u.Stages(StageIndex).LeftSurface(0).Y
                                Project.Borings(r.SelectedBoringIndex).MoveToElevation(ElevationValue)

                                If Project.SptRecords.Count > 0 Then
                                    ' The SPT record is matched by the chosen boring's name and
                                    ' stored without a check. Elsewhere this code treats a
                                    ' negative result from ReturnIndexFromName as no match.
                                    Dim u_sptIndex As Integer = SptAnalysis.BoringRecord.ReturnIndexFromName(Project.SptRecords, Project.Borings(r.SelectedBoringIndex).Name, True)
                                    u.SPTindex = u_sptIndex
                                    ' Codes starting with S cover the description method "S" and
                                    ' the SPT method "CS". When either wins, every stage's
                                    ' SPT-derived friction, E, Su and OCR estimates are switched
                                    ' off. CPT winners carry text starting "Best CPT", so they
                                    ' never match here.
                                    If r.MethodName.StartsWith("S") Or r.MethodName.StartsWith("CS") Then
                                        For Each st In u.Stages()
                                            st.GeneralInfo.SoilFrictionFromSPT = 0
                                            st.GeneralInfo.Soil_EstimateE_FromSPT = False
                                            st.GeneralInfo.Soil_EstimateSu_FromSPT = False
                                            st.GeneralInfo.Soil_EstimateOCR_FromSPT = False
                                        Next
                                    End If
                                End If

                                ' Whenever the project has CPT records, the CPT index is replaced
                                ' by a name match on the chosen boring, whichever method won.
                                If Project.CptRecords.Count > 0 Then
                                    Dim u_cptIndex As Integer = CptAnalysis.CptSounding.ReturnIndexFromName(Project.CptRecords, Project.Borings(r.SelectedBoringIndex).Name, True)
                                    u.CPTindex = u_cptIndex
                                End If

                                Console.WriteLine("AUTO: DS " & r.SectionIndex & ": " & r.OriginalBoringIndex & " -> " & r.SelectedBoringIndex)
                                ' r.Settlement holds the winning fitness value, so this line
                                ' prints the original and selected fitness side by side.
                                Console.WriteLine("Fitness: " & newTopElevation & " -> " & r.Settlement)
                                Console.WriteLine("Boring " & r.SelectedBoringIndex & " Moved to Elev: " & ElevationValue)
                                automaticReassignmentCount += 1
                            Else
                                Console.WriteLine("DS " & r.SectionIndex & ": No beneficial reassignment found for Elev = " & newTopElevation)
                                redundantAssignmentCount += 1
                            End If
                        Next

                        Console.WriteLine("Automatic reassignments applied: " & automaticReassignmentCount & ", redundant reassignments skipped: " & redundantAssignmentCount)

                        ' The summary classifies each section with the same band and the same
                        ' order of tests as the loop above, so its counts agree with what was
                        ' applied.
                        GenerateAutomaticReassignmentReport(destinationReport, lowerbound, upperbound)
                    Else

                        ' The form receives the full report. Its ReassignmentDecisions maps
                        ' section index to the user's accept or reject choice and is read only
                        ' after an OK result. Using disposes the form once decisions are applied
                        ' and reported.
                        Using frm As New HelixPile.FRM_BoringReassignment(destinationReport)
                            frm.AddSelectAllButtons()

                            If frm.ShowDialog() = DialogResult.OK Then

                                Console.WriteLine("User selected reassignments - applying decisions")

                                Console.WriteLine("Restoring original boring top elevations")
                                ' This runs for the OK path before any decision is applied, for
                                ' the same reason as in automatic mode: evaluation left borings at
                                ' arbitrary section elevations.
                                For Each kvp As KeyValuePair(Of Integer, Double) In originalBoringElevations
                                    If kvp.Key < Project.Borings.Count AndAlso Not Project.Borings(kvp.Key) Is Nothing Then
                                        Project.Borings(kvp.Key).MoveToElevation(kvp.Value)
                                        Console.WriteLine("  Restored boring " & kvp.Key & " to elevation " & kvp.Value)
                                    End If
                                Next
                                Dim userAssignmentCount As Integer = 0
                                For Each r As ReassignmentCandidate In destinationReport
                                    ' A section with no entry in ReassignmentDecisions is neither
                                    ' applied nor logged as rejected.
                                    If frm.ReassignmentDecisions.ContainsKey(r.SectionIndex) Then
                                        If frm.ReassignmentDecisions(r.SectionIndex) Then
                                            ' Unlike the automatic path there is no band check
                                            ' here. Any accepted section whose selected boring
                                            ' differs from the original is applied.
                                            If r.SelectedBoringIndex <> r.OriginalBoringIndex Then

                                                Dim u As SummaryTableBuilder.DesignSection = Project.DesignSections(r.SectionIndex)
                                                u.BoringIndex = r.SelectedBoringIndex

                                                Dim StageIndex As Integer = 0
                                                Dim ElevationValue As Double = u.Stages(StageIndex).LeftSurface(0).Y

                                                Project.Borings(r.SelectedBoringIndex).MoveToElevation(ElevationValue)

                                                If Project.SptRecords.Count > 0 Then
                                                    Dim u_sptIndex As Integer = SptAnalysis.BoringRecord.ReturnIndexFromName(Project.SptRecords, Project.Borings(r.SelectedBoringIndex).Name, True)
                                                    u.SPTindex = u_sptIndex
                                                    ' The same clearing of SPT-derived estimates as in
                                                    ' automatic mode, applied to every stage of the
                                                    ' reassigned section.
                                                    If r.MethodName.StartsWith("S") Or r.MethodName.StartsWith("CS") Then
                                                        For Each st In u.Stages()
                                                            st.GeneralInfo.SoilFrictionFromSPT = 0
                                                            st.GeneralInfo.Soil_EstimateE_FromSPT = False
                                                            st.GeneralInfo.Soil_EstimateSu_FromSPT = False
                                                            st.GeneralInfo.Soil_EstimateOCR_FromSPT = False
                                                        Next
                                                    End If
                                                End If

                                                If Project.CptRecords.Count > 0 Then
                                                    Dim u_cptIndex As Integer = CptAnalysis.CptSounding.ReturnIndexFromName(Project.CptRecords, Project.Borings(r.SelectedBoringIndex).Name, True)
                                                    u.CPTindex = u_cptIndex
                                                End If

                                                Console.WriteLine("USER SELECTED: DS " & r.SectionIndex & ": " & r.OriginalBoringIndex & " -> " & r.SelectedBoringIndex)
                                                Console.WriteLine("Boring " & r.SelectedBoringIndex & " Moved to Elev: " & ElevationValue)
                                                ' r.Settlement is the winning fitness, printed here
                                                ' after the elevation label.
                                                Console.WriteLine("USER SELECTED - Boring " & r.SelectedBoringIndex & " Moved to Elev: " & r.Settlement)

                                                userAssignmentCount += 1
                                            End If
                                        Else
                                            Console.WriteLine("User rejected reassignment for Design Section " & r.SectionIndex)
                                        End If
                                    End If
                                Next

                                Console.WriteLine("User-selected reassignments applied: " & userAssignmentCount)
                                GenerateUserSelectedReassignmentReport(destinationReport, frm.ReassignmentDecisions)

                            Else
                                ' Cancel only puts borings back. No design-section index was
                                ' written on this path.
                                Console.WriteLine("User cancelled reassignment process - no changes made")

                                Console.WriteLine("Restoring original boring top elevations")
                                For Each kvp As KeyValuePair(Of Integer, Double) In originalBoringElevations
                                    If kvp.Key < Project.Borings.Count AndAlso Not Project.Borings(kvp.Key) Is Nothing Then
                                        Project.Borings(kvp.Key).MoveToElevation(kvp.Value)
                                    End If
                                Next
                            End If
                        End Using
                    End If
                Else
                    Console.WriteLine("No boring reassignments found - no design sections benefit from reassignment")

                    Console.WriteLine("Restoring original boring top elevations")
                    For Each kvp As KeyValuePair(Of Integer, Double) In originalBoringElevations
                        If kvp.Key < Project.Borings.Count AndAlso Not Project.Borings(kvp.Key) Is Nothing Then
                            Project.Borings(kvp.Key).MoveToElevation(kvp.Value)
                        End If
                    Next
                End If

            Catch ex As Exception
                ' Any exception from evaluation, the form or the apply loops lands here.
                ' BoringIndex is reset for every recorded section and every snapshotted boring
                ' returns to its original elevation. Other fields already written by the apply
                ' loops keep their new values.
                Console.WriteLine("Error during boring reassignment process: " & ex.Message)

                Console.WriteLine("Restoring original boring assignments due to error")
                For Each kvp As KeyValuePair(Of Integer, Integer) In originalBoringAssignments
                    ' The bound check guards against the design section array having shrunk during
                    ' processing.
                    If kvp.Key <= Project.DesignSections.GetUpperBound(0) Then
                        Project.DesignSections(kvp.Key).BoringIndex = kvp.Value
                    End If
                Next

                For Each kvp As KeyValuePair(Of Integer, Double) In originalBoringElevations
                    If kvp.Key < Project.Borings.Count AndAlso Not Project.Borings(kvp.Key) Is Nothing Then
                        Project.Borings(kvp.Key).MoveToElevation(kvp.Value)
                    End If
                Next
                Console.WriteLine("Restoring original boring top elevations due to error")
            Finally

                AnalysisFileIO.SuppressMessages = False
            End Try

            ' This runs after normal completion and after a handled exception, but not after the
            ' early Exit Sub when no section needed processing. It recomputes SPT averages from
            ' the project's current assignments and sleeves.
            SptAnalysis.SoilSptAveraging.AssignSPTaveragesToSoil(Project, Project.Sleeves)

        End Sub


        ''' <summary>
        ''' Logs a per-section and overall summary of an automatic run without touching the project.
        ''' BL and BU are the caller's band bounds. Each section falls into exactly one bucket,
        ''' tested in this order: original fitness inside the band, then a different boring
        ''' selected, otherwise no improvement.
        ''' </summary>
        Private Shared Sub GenerateAutomaticReassignmentReport(ByVal asList As List(Of ReassignmentCandidate), ByVal BL As Double, ByVal BU As Double)

            Console.WriteLine("")
            Console.WriteLine("=== AUTOMATIC REASSIGNMENT SUMMARY ===")

            Dim totalSectionsProcessed As Integer = 0
            Dim sectionsRedundant As Integer = 0
            Dim sectionsReassigned As Integer = 0
            Dim sectionsNotBeneficial As Integer = 0

            For Each reassignment In asList
                totalSectionsProcessed += 1

                ' The same lookup as in the apply loop: the original boring's fitness, or 8 when
                ' no candidate for it exists.
                Dim currentTopElevation As Double = 8.0
                For Each br In reassignment.Candidates
                    If br.BoringIndex = reassignment.OriginalBoringIndex Then
                        currentTopElevation = br.Fitness
                        Exit For
                    End If
                Next

                Console.WriteLine("Design Section " & reassignment.SectionIndex & ":")
                Console.WriteLine("  Current boring: " & reassignment.OriginalBoringIndex & " (top elev: " & currentTopElevation & ")")

                If currentTopElevation >= BL AndAlso currentTopElevation <= BU Then
                    Console.WriteLine("  Status: REDUNDANT - Already within target range " & BL & " to " & BU)
                    sectionsRedundant += 1
                ElseIf reassignment.SelectedBoringIndex <> reassignment.OriginalBoringIndex Then
                    Console.WriteLine("  Status: REASSIGNED - Best boring: " & reassignment.SelectedBoringIndex & " (top elev: " & reassignment.Settlement & ")")
                    ' Prints the fitness difference. Selection favours closeness to 9, so the
                    ' value can be negative: an original of 120 reassigned to a boring scoring 30
                    ' prints -90.
                    Console.WriteLine("  Improvement: " & (reassignment.Settlement - currentTopElevation) & " units")
                    sectionsReassigned += 1
                Else
                    Console.WriteLine("  Status: NO IMPROVEMENT POSSIBLE - Keeping original boring")
                    sectionsNotBeneficial += 1
                End If
                Console.WriteLine("")
            Next

            Console.WriteLine("=== REASSIGNMENT STATISTICS ===")
            Console.WriteLine("Total sections analyzed: " & totalSectionsProcessed)
            Console.WriteLine("Sections redundant (already assigned): " & sectionsRedundant)
            Console.WriteLine("Sections successfully reassigned: " & sectionsReassigned)
            Console.WriteLine("Sections with no beneficial reassignment: " & sectionsNotBeneficial)
            Console.WriteLine("Target elevation range: " & BL & " to " & BU)
            Console.WriteLine("=== END AUTOMATIC REASSIGNMENT SUMMARY ===")
        End Sub


        ''' <summary>
        ''' Single-section variant of ReassignBoringsOnFittness. It accepts any in-range index,
        ''' including a section that already uses CPT, and always goes through the selection form.
        ''' When a reassigned boring has a matching CPT record, it also appends CPT method stages to
        ''' the section. It does not call AssignSPTaveragesToSoil at the end.
        ''' </summary>
        Public Shared Sub ReassignBoringsSingleDesignSection(ByRef Project As CountryLookup.ProjectModel, ByVal designSectionIndex As Integer)

            If CountryLookup.LoadTestRecords() Is Nothing Then
                Console.WriteLine("No Load Test Record available")
                Exit Sub
            ElseIf CountryLookup.LoadTestRecords().GetUpperBound(0) < 0 Then
                Console.WriteLine("No Load Test Record available")
                Exit Sub
            End If

            If Project.Borings.Count <= 2 Then
                Console.WriteLine("Not enough borings to perform boring reassignment")
                Exit Sub
            End If

            ' This range check replaces the bulk method's minimum of two design sections.
            If designSectionIndex < 0 OrElse designSectionIndex > Project.DesignSections.GetUpperBound(0) Then
                Console.WriteLine("Invalid design section index: " & designSectionIndex)
                Exit Sub
            End If

            Console.WriteLine("Starting boring reassignment for single design section: " & designSectionIndex)

            ' Only this section's BoringIndex is recorded, so the Catch block rolls back just this
            ' one.
            Dim originalBoringAssignments As New Dictionary(Of Integer, Integer)()
            Dim originalBoringElevations As New Dictionary(Of Integer, Double)()
            Dim destinationReport As New List(Of ReassignmentCandidate)()

            ' The snapshot covers all borings because ProcessDesignSectionReassignment tests every
            ' boring against this section and moves each one.
            Console.WriteLine("Current boring top elevations:")
            For i As Integer = 0 To Project.Borings.Count - 1
                If Not Project.Borings(i) Is Nothing Then
                    originalBoringElevations(i) = Project.Borings(i).TopElevation()
                    Console.WriteLine("  Boring " & i & " top elevation: " & originalBoringElevations(i))
                End If
            Next

            Try

                Dim section As SummaryTableBuilder.DesignSection = Project.DesignSections(designSectionIndex)
                originalBoringAssignments(designSectionIndex) = section.BoringIndex

                Console.WriteLine("Selected design section " & designSectionIndex)

                Dim hasNonTensionLoadTests As Boolean = False
                ' The same qualifying-load-test scan as the bulk method, but without the negative
                ' CPTindex precondition.
                For stage_i As Integer = 0 To section.GetNumberOfStages
                    If section.Stages(stage_i).LoadTestIndex >= 0 Then
                        Dim loadtestIndex As Integer = section.Stages(stage_i).LoadTestIndex
                        If loadtestIndex <= CountryLookup.LoadTestRecords().GetUpperBound(0) Then
                            Dim loadtest As LoadTestModule.LoadTestData = CountryLookup.LoadTestRecords(loadtestIndex)
                            If Not loadtest.IsCompressionTest AndAlso Not loadtest.IsTensionTest Then
                                hasNonTensionLoadTests = True
                                Console.WriteLine("  Found non-tension load test in stage " & stage_i)
                                Exit For
                            End If
                        End If
                    End If
                Next

                ' This Exit Sub happens inside the Try before messages are suppressed. The Finally
                ' block still sets SuppressMessages to False.
                If Not hasNonTensionLoadTests Then
                    Console.WriteLine("Design section " & designSectionIndex & " contains no non-tension load tests - skipping")
                    Exit Sub
                End If

                Console.WriteLine("Processing design section " & designSectionIndex & " (boring " & section.BoringIndex & ")")

                AnalysisFileIO.SuppressMessages = True

                Console.WriteLine("Evaluating all borings for design section " & designSectionIndex)
                Dim reassignmentInfo As ReassignmentCandidate = ProcessDesignSectionReassignment(Project, designSectionIndex)
                destinationReport.Add(reassignmentInfo)

                ' Clears the ignore flag through CountryLookup.Project3D, as the bulk method does
                ' after each section.
                CountryLookup.Project3D.DesignSections(designSectionIndex).SetLateralAnalysisModeAllStagesIgnore(False)

                If destinationReport.Count > 0 Then

                    Using frm As New HelixPile.FRM_BoringReassignment(destinationReport)
                        frm.AddSelectAllButtons()

                        If frm.ShowDialog() = DialogResult.OK Then

                            Console.WriteLine("User selected reassignments for design section")

                            Console.WriteLine("Restoring original boring top elevations")
                            ' All borings are restored before the decision is applied, so only the
                            ' reassigned boring ends up moved.
                            For Each kvp As KeyValuePair(Of Integer, Double) In originalBoringElevations
                                If kvp.Key < Project.Borings.Count AndAlso Not Project.Borings(kvp.Key) Is Nothing Then
                                    Project.Borings(kvp.Key).MoveToElevation(kvp.Value)
                                    Console.WriteLine("  Restored boring " & kvp.Key & " to elevation " & kvp.Value)
                                End If
                            Next

                            Dim userAssignmentCount As Integer = 0
                            For Each r As ReassignmentCandidate In destinationReport
                                If frm.ReassignmentDecisions.ContainsKey(r.SectionIndex) Then
                                    If frm.ReassignmentDecisions(r.SectionIndex) Then
                                        If r.SelectedBoringIndex <> r.OriginalBoringIndex Then

                                            Dim u As SummaryTableBuilder.DesignSection = Project.DesignSections(r.SectionIndex)
                                            u.BoringIndex = r.SelectedBoringIndex

                                            Dim StageIndex As Integer = 0
                                            ' Stage 0's first left-surface point gives the
                                            ' elevation, the same one used while scoring.
                                            Dim ElevationValue As Double = u.Stages(StageIndex).LeftSurface(0).Y

                                            Project.Borings(r.SelectedBoringIndex).MoveToElevation(ElevationValue)

                                            If Project.SptRecords.Count > 0 Then
                                                Dim u_sptIndex As Integer = SptAnalysis.BoringRecord.ReturnIndexFromName(Project.SptRecords, Project.Borings(r.SelectedBoringIndex).Name, True)
                                                u.SPTindex = u_sptIndex
                                                If r.MethodName.StartsWith("S") Or r.MethodName.StartsWith("CS") Then
                                                    ' section and u are the same object here. The report
                                                    ' holds only this section's entry, so r.SectionIndex
                                                    ' equals designSectionIndex and both come from
                                                    ' Project.DesignSections.
                                                    For Each st In section.Stages()
                                                        st.GeneralInfo.SoilFrictionFromSPT = 0
                                                        st.GeneralInfo.Soil_EstimateE_FromSPT = False
                                                        st.GeneralInfo.Soil_EstimateSu_FromSPT = False
                                                        st.GeneralInfo.Soil_EstimateOCR_FromSPT = False
                                                    Next
                                                End If
                                            End If

                                            If Project.CptRecords.Count > 0 Then
                                                Dim u_cptIndex As Integer = CptAnalysis.CptSounding.ReturnIndexFromName(Project.CptRecords, Project.Borings(r.SelectedBoringIndex).Name, True)
                                                u.CPTindex = u_cptIndex

                                                ' This variant adds CPT method stages to the project
                                                ' section itself once a CPT record is matched. The
                                                ' bulk method leaves the section's stages as they
                                                ' were.
                                                If u_cptIndex >= 0 Then
                                                    section.AddStagesForCPTmethods()
                                                End If
                                            End If

                                            Console.WriteLine("USER SELECTED: DS " & r.SectionIndex & ": " & r.OriginalBoringIndex & " -> " & r.SelectedBoringIndex)
                                            Console.WriteLine("Boring " & r.SelectedBoringIndex & " Moved to Elev: " & ElevationValue)
                                            Console.WriteLine("USER SELECTED - Boring " & r.SelectedBoringIndex & " Moved to Elev: " & r.Settlement)

                                            userAssignmentCount += 1
                                        End If
                                    Else
                                        Console.WriteLine("User rejected reassignment for Design Section " & r.SectionIndex)
                                    End If
                                End If
                            Next

                            Console.WriteLine("User-selected reassignments applied: " & userAssignmentCount)
                            GenerateUserSelectedReassignmentReport(destinationReport, frm.ReassignmentDecisions)

                        Else
                            ' Cancel restores elevations only; no index on the section was
                            ' changed.
                            Console.WriteLine("User cancelled reassignment process - no changes made")

                            Console.WriteLine("Restoring original boring top elevations")
                            For Each kvp As KeyValuePair(Of Integer, Double) In originalBoringElevations
                                If kvp.Key < Project.Borings.Count AndAlso Not Project.Borings(kvp.Key) Is Nothing Then
                                    Project.Borings(kvp.Key).MoveToElevation(kvp.Value)
                                End If
                            Next
                        End If
                    End Using
                Else
                    Console.WriteLine("No boring reassignment options found for this design section")

                    Console.WriteLine("Restoring original boring top elevations")
                    For Each kvp As KeyValuePair(Of Integer, Double) In originalBoringElevations
                        If kvp.Key < Project.Borings.Count AndAlso Not Project.Borings(kvp.Key) Is Nothing Then
                            Project.Borings(kvp.Key).MoveToElevation(kvp.Value)
                        End If
                    Next
                End If

            Catch ex As Exception
                ' Rolls back BoringIndex for this one section and every boring elevation. Other
                ' index writes made before the error remain.
                Console.WriteLine("Error during boring reassignment process: " & ex.Message)

                Console.WriteLine("Restoring original boring assignments due to error")
                For Each kvp As KeyValuePair(Of Integer, Integer) In originalBoringAssignments
                    If kvp.Key <= Project.DesignSections.GetUpperBound(0) Then
                        Project.DesignSections(kvp.Key).BoringIndex = kvp.Value
                    End If
                Next

                For Each kvp As KeyValuePair(Of Integer, Double) In originalBoringElevations
                    If kvp.Key < Project.Borings.Count AndAlso Not Project.Borings(kvp.Key) Is Nothing Then
                        Project.Borings(kvp.Key).MoveToElevation(kvp.Value)
                    End If
                Next
                Console.WriteLine("Restoring original boring top elevations due to error")
            Finally

                AnalysisFileIO.SuppressMessages = False
            End Try

        End Sub

        ''' <summary>
        ''' Logs the outcome of an interactive run from the report and the form's decisions. A
        ''' section counts as a suggestion only when its selected boring differs from the original.
        ''' A suggestion is approved when its decision entry exists and is True, and rejected
        ''' otherwise, including when there is no entry. Sections without a suggestion are never
        ''' counted as approved.
        ''' </summary>
        Private Shared Sub GenerateUserSelectedReassignmentReport(ByVal asList As List(Of ReassignmentCandidate), ByVal asDecision_ As Dictionary(Of Integer, Boolean))

            Console.WriteLine("")
            Console.WriteLine("=== USER SELECTED REASSIGNMENT SUMMARY ===")

            Dim sectionsWithSuggestions As Integer = 0
            Dim sectionsApproved As Integer = 0
            Dim sectionsRejected As Integer = 0
            Dim sectionsWithinTarget As Integer = 0

            For Each reassignment In asList

                Dim isReassignment As Boolean = (reassignment.SelectedBoringIndex <> reassignment.OriginalBoringIndex)
                Dim userApproved As Boolean = False

                If isReassignment Then
                    sectionsWithSuggestions += 1
                    ' ContainsKey is checked first, so a missing decision counts as a rejection
                    ' instead of raising.
                    If asDecision_.ContainsKey(reassignment.SectionIndex) AndAlso asDecision_(reassignment.SectionIndex) Then
                        userApproved = True
                        sectionsApproved += 1
                    Else
                        sectionsRejected += 1
                    End If
                End If

                Console.WriteLine("Design Section " & reassignment.SectionIndex & ":")
                Console.WriteLine("  Original boring: " & reassignment.OriginalBoringIndex)

                If userApproved Then
                    Console.WriteLine("  User Decision: APPROVED - Best boring: " & reassignment.SelectedBoringIndex)
                    Console.WriteLine("  Best boring top elev: " & reassignment.Settlement)
                    ' An approved section counts as within target when its winning fitness is at
                    ' least 225. That is the lower edge of the band at which
                    ' ProcessDesignSectionReassignment keeps an original boring; no upper limit is
                    ' applied here.
                    If reassignment.Settlement >= 225 Then
                        sectionsWithinTarget += 1
                    End If
                ElseIf isReassignment Then
                    Console.WriteLine("  Status: REASSIGNMENT RECOMMENDED - Best boring: " & reassignment.SelectedBoringIndex & " (top elev: " & reassignment.Settlement & ")")
                    Console.WriteLine("  User Decision: REJECTED - Keeping boring " & reassignment.OriginalBoringIndex)
                Else
                    Console.WriteLine("  Status: NO BENEFICIAL REASSIGNMENT FOUND")
                End If

                Console.WriteLine("")
            Next

            Console.WriteLine("=== USER INTERACTION STATISTICS ===")
            ' The total is the number of report entries, including sections with no suggestion.
            Console.WriteLine("Total reassignment options: " & asList.Count)
            Console.WriteLine("Design sections with reassignment suggestions: " & sectionsWithSuggestions)
            Console.WriteLine("User approved reassignments: " & sectionsApproved)
            Console.WriteLine("User rejected reassignments: " & sectionsRejected)
            Console.WriteLine("Approved reassignments within target elevation: " & sectionsWithinTarget)

            Console.WriteLine("=== END USER SELECTED REASSIGNMENT SUMMARY ===")
        End Sub

        ''' <summary>
        ''' Scores the section's current boring, then each other boring, then each CPT record, and
        ''' returns the candidate whose fitness is strictly closest to 9. Every candidate, valid or
        ''' not, is kept in Candidates for the form and reports. If the original boring scores
        ''' between 225 and 250, the search stops and the original is kept. The lateral-analysis
        ''' ignore flag set here is left True for the caller to clear.
        ''' </summary>
        Private Shared Function ProcessDesignSectionReassignment(ByVal Project As CountryLookup.ProjectModel, ByVal sectionIndex As Integer) As ReassignmentCandidate
            Dim result As New ReassignmentCandidate

            result.SectionIndex = sectionIndex

            result.Candidates = New List(Of BoringCandidate)

            Dim designSection = Project.DesignSections(sectionIndex)

            result.OriginalBoringIndex = designSection.BoringIndex
            result.SelectedBoringIndex = designSection.BoringIndex
            ' These defaults describe keeping the original boring with the base fitness 8. They
            ' survive when nothing valid is found or when an exception cuts the search short.
            result.Settlement = 8
            result.MethodName = "No Reassignment"
            designSection.SetLateralAnalysisModeAllStagesIgnore(True)

            Try

                ' The section's current method code becomes the label for the original boring's
                ' candidate and for the description text.
                Dim currentMethod As String = DetermineCurrentMethodFromDesignSection(designSection)

                Console.WriteLine("Evaluating all Borings for design section " & designSection.BoringIndex)

                ' The original boring is scored first so its fitness can seed the distance
                ' comparison for all later candidates.
                Dim currentBoringResult As BoringCandidate = TestBoringFitnessForSpecificBoring(Project, sectionIndex, designSection.BoringIndex, FitnessMode, Project.DesignSections(sectionIndex))
                ' BoringCandidate is a structure, so Method must be set before Add; a later change
                ' to currentBoringResult would not reach the copy stored in the list. The label
                ' becomes the current method code, not the method that scored best.
                currentBoringResult.Method = currentMethod
                result.Candidates.Add(currentBoringResult)

                ' When the original is valid, its fitness replaces the default 8 as the value
                ' later candidates must beat. Otherwise they are compared against 8.
                If currentBoringResult.IsValid Then
                    result.Settlement = currentBoringResult.Fitness
                    result.StageIndex3 = currentBoringResult.StageIndex2
                    result.MethodName = currentMethod
                    Console.WriteLine("Original boring meets requirement: " & currentBoringResult.Fitness & " (" & currentMethod & ")")

                    ' The range 225 to 250 is inclusive. On this early return, Candidates holds
                    ' only the original boring, and the line that turns advanced checks off at the
                    ' end is skipped.
                    If currentBoringResult.Fitness >= 225 AndAlso currentBoringResult.Fitness <= 250 Then

                        Console.WriteLine("Original boring is within target elevation range (225-250) - keeping assignment")

                        result.Description = "Original boring meets target elevation (" & currentBoringResult.Fitness & ") with " & currentMethod

                        ProcessDesignSectionReassignment = result
                        Exit Function
                    Else
                        Console.WriteLine("Original boring elevation outside optimal range - checking for better alternatives for other borings")
                    End If

                Else
                    Console.WriteLine("Original boring does not meet requirement: " & currentBoringResult.ErrorMessage)
                End If

                ' The loop starts at 1, so boring 0 is scored only when it is the section's
                ' current boring. Each boring is tested on fresh copies of the section made by
                ' TestBoringFitnessForSpecificBoring.
                For i As Integer = 1 To Project.Borings.Count - 1
                    If i <> designSection.BoringIndex Then
                        Console.WriteLine("Evaluating Boring " & i)
                        Dim borResult As BoringCandidate = TestBoringFitnessForSpecificBoring(Project, sectionIndex, i, FitnessMode, Project.DesignSections(sectionIndex))
                        result.Candidates.Add(borResult)

                        If borResult.IsValid Then
                            Console.WriteLine("Boring " & i & " (" & borResult.Fitness & ", " & borResult.Method & ", C" & borResult.CPTindex & ", S" & borResult.SPTindex & ")")

                            ' Distance to 9 decides, and only a strictly smaller distance wins.
                            ' With 8 as the best so far (distance 1), a boring scoring 9.5
                            ' (distance 0.5) takes over. One scoring 10 ties at 1 and does not,
                            ' and one scoring 40 (distance 31) does not.
                            Dim currentDistance As Double = Math.Abs(result.Settlement - 9)
                            Dim thisDistance As Double = Math.Abs(borResult.Fitness - 9)

                            If thisDistance < currentDistance Then
                                result.Settlement = borResult.Fitness
                                result.SelectedBoringIndex = i
                                result.StageIndex3 = borResult.StageIndex2
                                result.MethodName = borResult.Method

                                Console.WriteLine("Closer boring found: Boring " & borResult.Fitness & "- Boring " & i & " (" & borResult.Method & "), Distance =" & thisDistance)
                            Else
                                Console.WriteLine("Boring " & borResult.Fitness & ", distance = " & thisDistance & ". Not closer than previous best of " & result.Settlement & ", distance =" & currentDistance)
                            End If
                        Else
                            Console.WriteLine("Boring " & i & " does not meet requirement: " & borResult.ErrorMessage)
                        End If
                    End If
                Next

                ' CPT records are scanned only when some exist and the mode is not
                ' DescriptionOnly. As with borings, the scan starts at record 1.
                If Project.CptRecords.Count > 0 AndAlso FitnessMode <> FitnessEvaluationMode.DescriptionOnly Then
                    Console.WriteLine("Now evaluating CPT tests for design sections for each boring")
                    Console.WriteLine("Number of CPT data: " & Project.CptRecords.Count.ToString)

                    For scpt As Integer = 1 To Project.CptRecords.Count - 1
                        Try
                            Dim tempCPTname As String = Project.CptRecords(scpt).Name
                            ' A CPT record is tied to a boring purely by name. A record whose name
                            ' matches no boring is skipped, because the result must name a boring
                            ' to reassign to.
                            Dim tempBoringIndex As Integer = BoringHelpers.Boring.ReturnIndexFromName(Project.Borings, tempCPTname)

                            If tempBoringIndex < 0 Then
                                Console.WriteLine("CPT " & scpt & ", with name " & tempCPTname & " does not find a matching boring name, so would not result in design sections being used.")
                                Continue For
                            End If

                            Dim tempBoringName As String = Project.Borings(tempBoringIndex).Name

                            Console.WriteLine("Evaluating: " & "C" & scpt & " " & tempCPTname & ", boring " & tempBoringIndex & ", assigned to boring " & tempBoringName)

                            ' The CPT candidate's BoringIndex is the name-matched boring, so it
                            ' can repeat a boring already scored in the loop above.
                            Dim borResult As BoringCandidate = TestBoringWithSpecificCPT(Project, sectionIndex, tempBoringIndex, scpt, FitnessMode)
                            result.Candidates.Add(borResult)

                            If borResult.IsValid Then

                                Console.WriteLine("CPT " & scpt & " (" & borResult.Fitness & ", " & borResult.Method & ", C" & borResult.CPTindex & ", S" & borResult.SPTindex & ")")

                                ' The names are swapped relative to the boring loop: here
                                ' currentDistance is the CPT candidate's distance. The rule is
                                ' unchanged: the candidate replaces the best only when strictly
                                ' closer to 9.
                                Dim currentDistance As Double = Math.Abs(borResult.Fitness - 9)
                                Dim thisDistance As Double = Math.Abs(result.Settlement - 9)

                                If currentDistance < thisDistance Then
                                    result.Settlement = borResult.Fitness
                                    result.SelectedBoringIndex = tempBoringIndex
                                    result.StageIndex3 = borResult.StageIndex2
                                    result.MethodName = borResult.Method

                                    Console.WriteLine("Closer CPT boring found: " & borResult.Fitness & "- Boring " & tempBoringIndex & " (" & borResult.Method & "), Distance =" & currentDistance)
                                End If
                            Else
                                Console.WriteLine("CPT " & scpt & " does not meet requirement: " & borResult.ErrorMessage)
                            End If
                        Catch ex As Exception
                            ' An error on one CPT record is logged and the scan moves on. The best
                            ' found so far is kept.
                            Console.WriteLine("Error processing CPT " & scpt & ": " & ex.Message)
                        End Try
                    Next
                End If

                If result.SelectedBoringIndex <> result.OriginalBoringIndex Then
                    ' Settlement holds the winning fitness, so the text shows that number after
                    ' the word boring rather than a boring index.
                    result.Description = "Reassign to boring " & result.Settlement & " - " & result.MethodName & " (from " & currentMethod & ")"
                Else
                    result.Description = "Keep current boring " & result.Settlement & " - " & result.MethodName
                End If

            Catch ex As Exception
                ' An exception keeps the defaults or the best found so far, and the partial
                ' Candidates list is still returned with the error as its description.
                Console.WriteLine("Error processing design section " & sectionIndex & ": " & ex.Message)
                result.Description = "Error: " & ex.Message
            End Try

            ' Resets the shared PileAnalyzer flag that the evaluation methods switch on. The early
            ' return for the 225 to 250 case does not reach this line.
            PileAnalysisModule4.PileAnalyzer.EnableAdvancedChecks = False
            Return result
        End Function

        ''' <summary>
        ''' Returns a short code for the method the section currently uses. For a section with a CPT
        ''' index, the first stage whose name contains CPT plus Bustamante, Ralnelor or LCPC gives
        ''' CC, CL or CP, otherwise the code is CPT. For a section with an SPT index whose stage 0
        ''' estimates Su or E from SPT, or has SPT friction above 0, the code is CS. Anything else,
        ''' and any exception, gives "No Reassignment".
        ''' </summary>
        Private Shared Function DetermineCurrentMethodFromDesignSection(ByVal u As SummaryTableBuilder.DesignSection) As String

            Try

                If u.CPTindex >= 0 Then

                    ' Stages are checked in order and the first keyword match wins, so a section
                    ' holding several CPT method stages reports the earliest one.
                    For stage_i As Integer = 0 To u.GetNumberOfStages
                        If u.Stages(stage_i).Name.Contains("CPT") Then
                            If u.Stages(stage_i).Name.Contains("Bustamante") Then
                                DetermineCurrentMethodFromDesignSection = "CC"
                                Exit Function
                            ElseIf u.Stages(stage_i).Name.Contains("Ralnelor") Then
                                DetermineCurrentMethodFromDesignSection = "CL"
                                Exit Function
                            ElseIf u.Stages(stage_i).Name.Contains("LCPC") Then
                                DetermineCurrentMethodFromDesignSection = "CP"
                                Exit Function
                            End If
                        End If
                    Next

                    DetermineCurrentMethodFromDesignSection = "CPT"
                    Exit Function

                ElseIf u.SPTindex >= 0 Then

                    ' Only stage 0 is inspected, and only its Su, E and friction settings; the OCR
                    ' setting plays no part here.
                    If u.Stages(0).GeneralInfo.Soil_EstimateSu_FromSPT OrElse
                       u.Stages(0).GeneralInfo.Soil_EstimateE_FromSPT OrElse u.Stages(0).GeneralInfo.SoilFrictionFromSPT > 0 Then
                        DetermineCurrentMethodFromDesignSection = "CS"
                        Exit Function
                    End If
                End If

                DetermineCurrentMethodFromDesignSection = "No Reassignment"

            Catch ex As Exception
                DetermineCurrentMethodFromDesignSection = "No Reassignment"
            End Try
        End Function

        ''' <summary>
        ''' Scores one boring for the section by trying up to three methods, each on its own copy of
        ''' the template section. The description method always runs, SPT runs when a record matches
        ''' the boring's name, and CPT runs when a sounding matches it. The best result above 8 sets
        ''' Fitness, stage, method and Weight. Otherwise the candidate stays invalid with its
        ''' defaults. An evaluationMode of DescriptionOnly limits the test to the description
        ''' method.
        ''' </summary>
        Private Shared Function TestBoringFitnessForSpecificBoring(ByVal Project As CountryLookup.ProjectModel, ByVal sectionIndex As Integer, ByVal boringIndex As Integer, ByRef evaluationMode As Integer, ByRef OriginalDesignSection As SummaryTableBuilder.DesignSection) As BoringCandidate
            Dim result As New BoringCandidate

            result.BoringIndex = boringIndex
            result.IsValid = False
            result.Fitness = 8
            result.Method = "No test method yielded safe and cost-effective pile"
            result.Weight = 8
            result.CPTindex = -1
            result.SPTindex = -1

            ' Advanced checks are off while the description method runs and switched on before the
            ' SPT and CPT runs. The flag is shared, so it stays as last set after this function
            ' returns.
            PileAnalysisModule4.PileAnalyzer.EnableAdvancedChecks = False

            Try

                Dim Ui As New SummaryTableBuilder.DesignSection
                ' Each method gets a separate copy so the flags and indices it writes cannot leak
                ' into another method's run. The same argument pattern is used for every copy in
                ' this file.
                SummaryTableBuilder.Copy_DesignSection(OriginalDesignSection, Ui, True, True, True, True, True, True, True, True, True, False)
                Dim Ui_BorID As Integer = Ui.BoringIndex
                Dim Ui_SPTindex As Integer = Ui.SPTindex
                Dim Ui_CPTindex As Integer = Ui.CPTindex

                Ui.BoringIndex = boringIndex

                Dim methodResults As New List(Of FitnessResult)

                ' The description result is always added; it is invalid only if its calculation
                ' throws.
                methodResults.Add(TestMethod_Description(Project, Ui, sectionIndex))

                Dim u_sptIndex As Integer = -1
                PileAnalysisModule4.PileAnalyzer.EnableAdvancedChecks = True

                If Not evaluationMode = FitnessEvaluationMode.DescriptionOnly Then
                    If Project.SptRecords.Count > 0 Then

                        ' SPT is matched by the candidate boring's name, not by the template
                        ' section's SPT index.
                        u_sptIndex = SptAnalysis.BoringRecord.ReturnIndexFromName(Project.SptRecords, Project.Borings(boringIndex).Name, True)

                        If u_sptIndex >= 0 Then

                            Dim Ui_sptver As New SummaryTableBuilder.DesignSection
                            SummaryTableBuilder.Copy_DesignSection(OriginalDesignSection, Ui_sptver, True, True, True, True, True, True, True, True, True, False)
                            Ui_sptver.BoringIndex = boringIndex
                            Ui_sptver.SPTindex = u_sptIndex

                            Dim sptResult As FitnessResult = TestMethod_SPT(Project, Ui_sptver, sectionIndex)
                            If sptResult.IsValid Then methodResults.Add(sptResult)
                        End If
                    End If
                End If

                Dim u_cptIndex As Integer = -1

                If Not evaluationMode = FitnessEvaluationMode.DescriptionOnly Then
                    If Project.CptRecords.Count > 0 Then

                        u_cptIndex = CptAnalysis.CptSounding.ReturnIndexFromName(Project.CptRecords, Project.Borings(boringIndex).Name, True)

                        If u_cptIndex >= 0 Then

                            Dim Ui_cptver As New SummaryTableBuilder.DesignSection
                            SummaryTableBuilder.Copy_DesignSection(OriginalDesignSection, Ui_cptver, True, True, True, True, True, True, True, True, True, False)
                            Ui_cptver.BoringIndex = boringIndex
                            Ui_cptver.CPTindex = u_cptIndex
                            ' The CPT copy clears its SPT index and ignores lateral analysis, the
                            ' same setup TestBoringWithSpecificCPT uses.
                            Ui_cptver.SPTindex = -1
                            Ui_cptver.SetLateralAnalysisModeAllStagesIgnore(True)

                            Dim cptResult As FitnessResult = TestMethod_CPT(Project, Ui_cptver, sectionIndex)
                            If cptResult.IsValid Then methodResults.Add(cptResult)
                        End If
                    End If
                End If

                ' The threshold 8 means a method must beat the default fitness. On equal fitness
                ' the earlier entry wins, so the description method beats SPT and SPT beats CPT.
                Dim bestResult As FitnessResult = SelectBestMethod(methodResults, 8)

                If Not bestResult Is Nothing AndAlso bestResult.Fitness > 8 Then
                    result.Fitness = bestResult.Fitness
                    result.StageIndex2 = bestResult.StageIndex
                    result.Method = bestResult.Method
                    result.Weight = bestResult.Confidence
                    result.IsValid = True

                    ' Record indices follow the winning code: CS keeps the SPT match, and CC, CL
                    ' or CP keep the CPT match. A description result ("S"), or a CPT result that
                    ' still reads "CPT", falls to Case Else and carries -1 for both.
                    Select Case bestResult.Method
                        Case "CS"
                            result.SPTindex = u_sptIndex
                            result.CPTindex = -1
                        Case "CC", "CL", "CP"
                            result.CPTindex = u_cptIndex
                            result.SPTindex = -1
                        Case Else
                            result.CPTindex = -1
                            result.SPTindex = -1
                    End Select
                Else
                    ' Reached when no method scored above 8; Fitness stays 8 and IsValid stays
                    ' False.
                    result.ErrorMessage = "Best Method Yielded settlement less than 6mm"
                End If

                Ui.BoringIndex = Ui_BorID
                Ui.SPTindex = Ui_SPTindex
                Ui.CPTindex = Ui_CPTindex

            Catch Ex As Exception
                ' Any exception leaves the candidate invalid with the default fitness 8 and the
                ' exception text.
                result.ErrorMessage = Ex.Message
                result.IsValid = False
            End Try

            Return result

        End Function


        ''' <summary>
        ''' Scores the section against one given CPT record and boring using only the CPT method, on
        ''' a copy with the SPT index cleared and lateral analysis ignored. The candidate is valid
        ''' only if fitness exceeds 8. Its method text embeds the CPT method code and the record
        ''' index.
        ''' </summary>
        Private Shared Function TestBoringWithSpecificCPT(ByVal Project As CountryLookup.ProjectModel, ByVal sectionIndex As Integer, ByVal boringIndex As Integer, ByVal cptIndex As Integer, ByRef CPTMode As Integer) As BoringCandidate
            Dim result As New BoringCandidate
            result.BoringIndex = boringIndex
            result.IsValid = False
            result.Fitness = 8
            result.Method = "No test method yielded safe and cost-effective pile"
            result.Weight = 8
            result.CPTindex = cptIndex
            result.SPTindex = -1
            ' Unlike TestBoringFitnessForSpecificBoring, advanced checks are on for the whole run.
            PileAnalysisModule4.PileAnalyzer.EnableAdvancedChecks = True

            Try

                ' The project section's three indices are saved and written back after scoring. An
                ' exception before the write-back skips it.
                Dim OriginalDesignSection As SummaryTableBuilder.DesignSection = Project.DesignSections(sectionIndex)
                Dim OriginalBoringIndex As Integer = OriginalDesignSection.BoringIndex
                Dim OriginalSPTindex As Integer = OriginalDesignSection.SPTindex
                Dim OriginalCPTindex As Integer = OriginalDesignSection.CPTindex

                Dim testWithSpecificCPTcopy As New SummaryTableBuilder.DesignSection
                SummaryTableBuilder.Copy_DesignSection(OriginalDesignSection, testWithSpecificCPTcopy, True, True, True, True, True, True, True, True, True, False)
                testWithSpecificCPTcopy.BoringIndex = boringIndex
                testWithSpecificCPTcopy.SPTindex = -1
                testWithSpecificCPTcopy.CPTindex = cptIndex
                testWithSpecificCPTcopy.SetLateralAnalysisModeAllStagesIgnore(True)

                Dim cptResult As FitnessResult = TestMethod_CPT(Project, testWithSpecificCPTcopy, sectionIndex)

                ' TestMethod_CPT marks its result valid even when no stage beat 8, so the fitness
                ' test is what rejects a failed sounding.
                If cptResult.IsValid AndAlso cptResult.Fitness > 8 Then
                    result.Fitness = cptResult.Fitness
                    result.StageIndex2 = cptResult.StageIndex
                    ' The text starts with "Best CPT", so the apply loops' StartsWith checks for S
                    ' or CS never match a CPT winner.
                    result.Method = "Best CPT method (" & cptResult.Method & ") from CPT " & cptIndex
                    result.IsValid = True
                Else
                    result.ErrorMessage = "CPT " & cptIndex & " did not yield adequate settlement: " & cptResult.Error
                End If

                OriginalDesignSection.BoringIndex = OriginalBoringIndex
                OriginalDesignSection.SPTindex = OriginalSPTindex
                OriginalDesignSection.CPTindex = OriginalCPTindex

            Catch ex As Exception
                result.ErrorMessage = ex.Message
            End Try

            Return result
        End Function


        ''' <summary>
        ''' Runs the CPT method for every CPT record from index 1. Each record is paired with the
        ''' boring of the same name, or with boringIndex when no boring matches, and one candidate
        ''' is returned per record that did not throw. A candidate is valid only when its fitness
        ''' exceeds 8.
        ''' </summary>
        Private Shared Function TestBoringWithAllMatchingCPTs(ByVal Project As CountryLookup.ProjectModel, ByVal sectionIndex As Integer, ByVal boringIndex As Integer, ByRef evaluationMode As Integer) As List(Of BoringCandidate)
            Dim result As New List(Of BoringCandidate)

            Try

                Dim OriginalDesignSection As SummaryTableBuilder.DesignSection = Project.DesignSections(sectionIndex)
                Dim OriginalBoringIndex As Integer = OriginalDesignSection.BoringIndex
                Dim OriginalSPTindex As Integer = OriginalDesignSection.SPTindex
                Dim OriginalCPTindex As Integer = OriginalDesignSection.CPTindex

                Console.WriteLine("Starting CPT evaluation for boring " & boringIndex)
                For cpt As Integer = 1 To Project.CptRecords.Count - 1
                    Try
                        Dim currentCPTname As String = Project.CptRecords(cpt).Name
                        ' The initial value is overwritten at once; the fallback on the line after
                        ' the lookup is what makes boringIndex the default.
                        Dim matchingBoringIndex As Integer = boringIndex
                        matchingBoringIndex = BoringHelpers.Boring.ReturnIndexFromName(Project.Borings, Project.CptRecords(cpt).Name)
                        If matchingBoringIndex < 0 Then matchingBoringIndex = boringIndex

                        Dim currentBoringName As String = Project.Borings(matchingBoringIndex).Name

                        Console.WriteLine("Evaluating: " & "C" & cpt & " " & currentCPTname & ", boring " & matchingBoringIndex & ", assigned to boring " & currentBoringName)

                        Dim borResult As New BoringCandidate
                        borResult.BoringIndex = matchingBoringIndex
                        borResult.IsValid = False
                        borResult.Fitness = 8
                        borResult.Method = "No test method yielded safe and cost-effective pile"
                        borResult.Weight = 8
                        borResult.CPTindex = cpt
                        borResult.SPTindex = -1

                        Dim testWithSpecificCPTcopy As New SummaryTableBuilder.DesignSection
                        SummaryTableBuilder.Copy_DesignSection(OriginalDesignSection, testWithSpecificCPTcopy, True, True, True, True, True, True, True, True, True, False)
                        testWithSpecificCPTcopy.BoringIndex = matchingBoringIndex
                        testWithSpecificCPTcopy.SPTindex = -1
                        testWithSpecificCPTcopy.CPTindex = cpt
                        testWithSpecificCPTcopy.SetLateralAnalysisModeAllStagesIgnore(True)

                        Dim cptResult As FitnessResult = TestMethod_CPT(Project, testWithSpecificCPTcopy, sectionIndex)

                        If cptResult.IsValid AndAlso cptResult.Fitness > 8 Then
                            borResult.Fitness = cptResult.Fitness
                            borResult.StageIndex2 = cptResult.StageIndex
                            borResult.Method = "Best CPT method (" & cptResult.Method & ") from CPT " & cpt
                            borResult.IsValid = True

                            Console.WriteLine("CPT " & cpt & " SUCCESS: Boring " & borResult.Fitness & " (" & borResult.Method & ")")
                        Else
                            borResult.ErrorMessage = "CPT " & cpt & " did not yield adequate settlement: " & cptResult.Error

                            Console.WriteLine("CPT " & cpt & " FAILED: " & borResult.ErrorMessage)
                        End If

                        result.Add(borResult)

                    Catch ex As Exception
                        ' A record that throws is logged and left out of the returned list, so the
                        ' list can be shorter than the number of records scanned.
                        Console.WriteLine("Error processing CPT " & cpt & ": " & ex.Message)
                    End Try
                Next

                ' The project section's indices are written back after the whole scan, just as in
                ' TestBoringWithSpecificCPT.
                OriginalDesignSection.BoringIndex = OriginalBoringIndex
                OriginalDesignSection.SPTindex = OriginalSPTindex
                OriginalDesignSection.CPTindex = OriginalCPTindex

            Catch ex As Exception
                Console.WriteLine("Error in TestBoringWithAllMatchingCPTs: " & ex.Message)
            End Try

            Return result
        End Function


        ''' <summary>
        ''' The base method, coded "S". Stage 0 of the given copy has its SPT-derived Su, friction
        ''' and E estimates switched off and its CPT index cleared before calculating. The result is
        ''' stage 0's fitness, and it stays valid unless the calculation throws. Every caller in
        ''' this file passes the section index as u_oriboring.
        ''' </summary>
        Private Shared Function TestMethod_Description(ByVal Project As CountryLookup.ProjectModel, ByVal u As SummaryTableBuilder.DesignSection, ByVal u_oriboring As Integer) As FitnessResult
            Dim result As New FitnessResult
            result.Method = "S"
            result.IsValid = True
            result.Confidence = 8

            Try

                u.Stages(0).GeneralInfo.Soil_EstimateSu_FromSPT = False
                u.Stages(0).GeneralInfo.SoilFrictionFromSPT = 0
                u.Stages(0).GeneralInfo.Soil_EstimateE_FromSPT = False

                u.CPTindex = -1

                Dim soilLayers As New List(Of EarthPressure.SoilLayer2)
                ' A new list is filled from Project.Sleeves on each run and handed to
                ' CalculateDesignSection.
                EarthPressure.SoilLayer2.CopyArray(Project.Sleeves, soilLayers, True, True)

                ' This moves the project's own boring, not a copy, to stage 0's surface elevation.
                ' That side effect is why the reassignment methods snapshot and restore boring
                ' elevations.
                Project.Borings(u.BoringIndex).MoveToElevation(u.Stages(0).LeftSurface(0).Y)
                u.CalculateDesignSection(soilLayers, u_oriboring, Project)

                ' Only stage 0 is scored, so StageIndex is always 0 for this method.
                Dim secFit1 As Double = CalculateStageLoadTestFitness(u, 0)
                result.Fitness = secFit1
                result.StageIndex = 0
            Catch ex As Exception
                result.Error = ex.Message
                result.IsValid = False
            End Try
            Return result
        End Function

        ''' <summary>
        ''' The SPT method, coded "CS". When a record matches the boring's name, it is attached to
        ''' the copy, stage 0 is set to estimate E and Su from SPT with SPT friction setting 3, and
        ''' stage 0's fitness is scored. Confidence comes from CalculateSPTConfidence and becomes
        ''' the candidate's Weight. With no SPT records or no match, the result stays invalid with
        ''' fitness 8.
        ''' </summary>
        Private Shared Function TestMethod_SPT(ByVal Project As CountryLookup.ProjectModel, ByVal u As SummaryTableBuilder.DesignSection, ByVal u_oriboring As Integer) As FitnessResult
            Dim result As New FitnessResult
            result.Method = "CS"
            ' Starts invalid, unlike the other methods, so only a completed calculation in a
            ' listed mode can make it valid.
            result.IsValid = False
            result.Confidence = 8

            Try
                If Project.SptRecords.Count > 0 Then
                    Dim u_sptIndex As Integer = SptAnalysis.BoringRecord.ReturnIndexFromName(Project.SptRecords, Project.Borings(u.BoringIndex).Name, True)
                    If u_sptIndex >= 0 Then
                        u.CPTindex = -1
                        Dim sptConfidence As Double = CalculateSPTConfidence(Project, u.BoringIndex, u_sptIndex)
                        result.Confidence = sptConfidence
                        ' This is an inclusive range test of the confidence score against the two
                        ' shared thresholds.
                        Dim isWithinThreshold As Boolean = sptConfidence >= SptLowerThreshold AndAlso sptConfidence <= SptUpperThreshold

                        u.SPTindex = u_sptIndex
                        u.Stages(0).GeneralInfo.Soil_EstimateE_FromSPT = True
                        u.Stages(0).GeneralInfo.Soil_EstimateSu_FromSPT = True
                        u.Stages(0).GeneralInfo.SoilFrictionFromSPT = 3
                        Dim soilLayers As New List(Of EarthPressure.SoilLayer2)
                        EarthPressure.SoilLayer2.CopyArray(Project.Sleeves, soilLayers, True, True)

                        ' Like the description method, this moves the project's boring to stage
                        ' 0's surface elevation before calculating.
                        Project.Borings(u.BoringIndex).MoveToElevation(u.Stages(0).LeftSurface(0).Y)
                        u.CalculateDesignSection(soilLayers, u_oriboring, Project)

                        Dim secFit2 As Double = CalculateStageLoadTestFitness(u, 0)
                        result.Fitness = secFit2
                        result.StageIndex = 0
                        ' For DescriptionOnly no Case matches and IsValid stays False.
                        ' TestBoringFitnessForSpecificBoring calls this method only when its
                        ' evaluationMode is not DescriptionOnly.
                        Select Case FitnessMode
                            Case FitnessEvaluationMode.BestAvailable
                                result.IsValid = True
                            Case FitnessEvaluationMode.SPTThreshold, FitnessEvaluationMode.CPTPreferred
                                If isWithinThreshold Then
                                    result.IsValid = True
                                Else
                                    result.IsValid = True
                                End If
                        End Select
                    End If
                End If
            Catch ex As Exception
                result.Error = ex.Message
                result.IsValid = False
            End Try
            Return result
        End Function


        ''' <summary>
        ''' The CPT method. It adds the three CPT method stages if missing, calculates the whole
        ''' section once, then scores every stage from index 1 whose name contains CPT and keeps the
        ''' highest fitness above 8. The result is marked valid even when no stage beat 8; Fitness
        ''' then stays 8 and StageIndex -1, so callers also test Fitness &gt; 8.
        ''' </summary>
        Private Shared Function TestMethod_CPT(ByVal Project As CountryLookup.ProjectModel, ByVal u As SummaryTableBuilder.DesignSection, ByVal u_oriboring As Integer) As FitnessResult
            Dim result As New FitnessResult
            result.Method = "CPT"
            result.IsValid = True
            result.Confidence = 8

            Try
                ' The stages are added before the calculation so the new method stages are
                ' computed along with the rest.
                AddDesignSectionStagesForCPTmethods_Single(u)

                Dim soilLayers As New List(Of EarthPressure.SoilLayer2)
                EarthPressure.SoilLayer2.CopyArray(Project.Sleeves, soilLayers, True, True)

                Project.Borings(u.BoringIndex).MoveToElevation(u.Stages(0).LeftSurface(0).Y)
                u.CalculateDesignSection(soilLayers, u_oriboring, Project)

                Dim bestCPTfitness As Double = 8
                Dim bestStageIndex As Integer = -1
                Dim bestMethod As String = "CPT"

                u.SPTindex = -1

                ' Stage 0 is excluded. If CPT stages score 12, 30 and 25, the result is 30 with
                ' that stage's index, and the method code comes from that stage's name.
                For DSstageIndex As Integer = 1 To u.GetNumberOfStages
                    If u.Stages(DSstageIndex).Name.Contains("CPT") Then
                        Dim stageFit As Double = CalculateStageLoadTestFitness(u, DSstageIndex)

                        ' The comparison is strict, so among stages with equal fitness the
                        ' earliest keeps the result.
                        If stageFit > bestCPTfitness Then
                            bestCPTfitness = stageFit
                            bestStageIndex = DSstageIndex

                            'identify method:
                            If u.Stages(DSstageIndex).Name.Contains("Bustamante") Then
                                bestMethod = "CC"
                            ElseIf u.Stages(DSstageIndex).Name.Contains("Ralnelor") Then
                                bestMethod = "CL"
                            ElseIf u.Stages(DSstageIndex).Name.Contains("LCPC") Then
                                bestMethod = "CP"
                            End If
                        End If
                    End If
                Next

                result.Fitness = bestCPTfitness
                result.StageIndex = bestStageIndex
                result.Method = bestMethod

            Catch ex As Exception
                result.Error = ex.Message
                result.IsValid = False
            End Try

            Return result
        End Function

        ' The valid result with the highest fitness above minFitness, as TestMethod_CPT picks its best
        ' stage; Nothing when none rises above it.
        Private Shared Function SelectBestMethod(ByVal results As List(Of FitnessResult), ByVal minFitness As Double) As FitnessResult
            Dim best As FitnessResult = Nothing
            Dim bestFitness As Double = minFitness
            For Each r As FitnessResult In results
                ' The comparison is strict and bestFitness starts at minFitness. From S 20, CS 20
                ' and CPT 25 the CPT result wins, while from S 20 and CS 20 the S result wins.
                If r.IsValid AndAlso r.Fitness > bestFitness Then
                    best = r
                    bestFitness = r.Fitness
                End If
            Next
            Return best
        End Function

        ''' <summary>
        ''' Scores how closely stage i's simulated load-displacement response matches its load test.
        ''' It needs a load test index in range pointing at a test that is neither compression nor
        ''' tension, a calculated stage and at least one anchor. Any unmet condition, or any
        ''' exception, returns 8, which callers treat as no result through their &gt; 8 tests.
        ''' </summary>
        Private Shared Function CalculateStageLoadTestFitness(ByVal u As SummaryTableBuilder.DesignSection, ByVal i As Integer) As Double
            CalculateStageLoadTestFitness = 8

            Try

                Dim loadTestIndex As Integer = u.Stages(i).LoadTestIndex

                If loadTestIndex >= 0 Then
                    If loadTestIndex <= CountryLookup.LoadTestRecords().GetUpperBound(0) Then
                        Dim loadTest As LoadTestModule.LoadTestData = CountryLookup.LoadTestRecords(loadTestIndex)

                        If Not loadTest.IsCompressionTest AndAlso Not loadTest.IsTensionTest Then

                            ' The envelope is taken with 60 passed as the maximum-settlement
                            ' argument.
                            Dim qLTtrimmed As MOD_HelicalPileResults.PYresponse = loadTest.ExtractEnvelopeWithMaxSettlement(60)

                            If u.Stages(i).IsCalculated AndAlso u.Anchors3.Count > 0 Then

                                ' The envelope's last y value is written into the stage's
                                ' Settlement_Ymax before fitting, so scoring changes the stage's
                                ' own data.
                                u.Stages(i).GeneralInfo.Settlement_Ymax = qLTtrimmed.y(qLTtrimmed.y.GetUpperBound(0))

                                ' Only the first anchor's simulated response for stage i is
                                ' compared.
                                Dim qSim As MOD_HelicalPileResults.PYresponse = u.Anchors3(0).MyRes.PYresponse(i)

                                Dim assignElevation As Double = 8

                                ' 8, 248 and True are passed to CalculateSettlementFitnessRatio as
                                ' they stand.
                                CalculateStageLoadTestFitness = SettlementFitting.SettlementFitness.CalculateSettlementFitnessRatio(qSim, qLTtrimmed, i, assignElevation, 248, True)

                            End If
                        End If
                    End If
                End If
            Catch Ex As Exception
                CalculateStageLoadTestFitness = 8
            End Try
        End Function


        ''' <summary>
        ''' Scores how well the boring and SPT record names agree, after trimming and upper-casing
        ''' both. "B-1 " against "b-1" is an exact match and gives 9. "B-1" against "B-1A" is a
        ''' containment match and gives 251. Unrelated names give 111, and an exception gives 8.
        ''' </summary>
        Private Shared Function CalculateSPTConfidence(ByVal Project As CountryLookup.ProjectModel, ByVal i_bor As Integer, ByVal i_spt As Integer) As Double
            Try

                Dim boringName As String = Project.Borings(i_bor).Name.Trim().ToUpper()
                Dim sptName As String = Project.SptRecords(i_spt).Name.Trim().ToUpper()

                If boringName = sptName Then
                    CalculateSPTConfidence = 9
                ElseIf sptName.Contains(boringName) OrElse boringName.Contains(sptName) Then
                    CalculateSPTConfidence = 251
                Else

                    CalculateSPTConfidence = 111
                End If
            Catch ex As Exception
                CalculateSPTConfidence = 8
            End Try
        End Function


        ''' <summary>
        ''' Appends three CPT method stages to a section that has a CPT index, unless a stage from
        ''' index 1 on already has CCS in its name; calling it again on the same section therefore
        ''' adds nothing. Each new stage is added at n + 1, renamed with a CCS, CCL or CCC prefix,
        ''' and given side and tip method numbers 5, 4 and 3 with the same tip search and geometric
        ''' averaging settings.
        ''' </summary>
        Private Shared Sub AddDesignSectionStagesForCPTmethods_Single(ByVal section As SummaryTableBuilder.DesignSection)

            Dim DScpaMethods As Boolean = False

            For i As Integer = 1 To section.GetNumberOfStages
                If section.Stages(i).Name.Contains("CCS") Then
                    DScpaMethods = True
                    Exit For
                End If
            Next

            If Not DScpaMethods Then
                If section.CPTindex >= 0 Then
                    Dim n As Integer = section.GetNumberOfStages
                    ' n is advanced after each AddStage, so the writes that follow target the
                    ' stage just appended at n + 1.
                    section.AddStage(section.Stages(), n + 1)

                    n = n + 1
                    section.Stages(n).Name = "CCS" + section.Stages(n).Name
                    section.Stages(n).GeneralInfo.CPT_fsSideMethod = 5
                    section.Stages(n).GeneralInfo.CPT_TipMethod = 5
                    section.Stages(n).GeneralInfo.CPT_TipSearchMethod = SummaryTableBuilder.DesignSection.SPT_Tip_SearchMethods._01_GEO_Selected_Min_2Dias
                    section.Stages(n).GeneralInfo.CPT_TipUseGeometricAverage = True

                    section.AddStage(section.Stages(), n + 1)

                    n = n + 1
                    section.Stages(n).Name = "CCL" + section.Stages(n).Name
                    section.Stages(n).GeneralInfo.CPT_fsSideMethod = 4
                    section.Stages(n).GeneralInfo.CPT_TipMethod = 4
                    section.Stages(n).GeneralInfo.CPT_TipSearchMethod = SummaryTableBuilder.DesignSection.SPT_Tip_SearchMethods._01_GEO_Selected_Min_2Dias
                    section.Stages(n).GeneralInfo.CPT_TipUseGeometricAverage = True

                    section.AddStage(section.Stages(), n + 1)
                    n = n + 1
                    section.Stages(n).Name = "CCC" + section.Stages(n).Name
                    section.Stages(n).GeneralInfo.CPT_fsSideMethod = 3
                    section.Stages(n).GeneralInfo.CPT_TipMethod = 3
                    section.Stages(n).GeneralInfo.CPT_TipSearchMethod = SummaryTableBuilder.DesignSection.SPT_Tip_SearchMethods._01_GEO_Selected_Min_2Dias
                    section.Stages(n).GeneralInfo.CPT_TipUseGeometricAverage = True

                End If
            End If
        End Sub

        ''' <summary>
        ''' A per-method score used inside this class. TestBoringFitnessForSpecificBoring turns the
        ''' best one into a BoringCandidate, mapping Confidence to Weight and StageIndex to
        ''' StageIndex2.
        ''' </summary>
        Private Class FitnessResult
            Public Method As String
            Public Fitness As Double
            Public StageIndex As Integer
            Public IsValid As Boolean
            Public Confidence As Double
            Public [Error] As String

            ''' <summary>
            ''' The defaults are valid, fitness 8 and stage -1. TestMethod_SPT sets IsValid to False
            ''' right after construction.
            ''' </summary>
            Sub New()

                Method = ""
                Fitness = 8
                StageIndex = -1
                IsValid = True
                Confidence = 8
                Me.Error = ""
            End Sub

            ''' <summary>
            ''' Returns a new instance with all six fields copied from this one.
            ''' </summary>
            Function Clone() As FitnessResult
                Return New FitnessResult() With {
                   .Method = Method,
                   .Fitness = Fitness,
                   .StageIndex = StageIndex,
                   .IsValid = IsValid,
                   .Confidence = Confidence,
                   .Error = Me.Error
                }
            End Function
        End Class

        ''' <summary>
        ''' Selects how boring fitness is evaluated, through the shared FitnessMode. DescriptionOnly
        ''' skips the SPT and CPT methods and the CPT record scan. In this class, SPTThreshold and
        ''' CPTPreferred lead to the same results as BestAvailable.
        ''' </summary>
        Public Enum FitnessEvaluationMode As Integer
            BestAvailable = 0
            DescriptionOnly = 1
            SPTThreshold = 2
            CPTPreferred = 3
        End Enum

        ''' <summary>
        ''' One section's outcome. Settlement carries the winning fitness value, StageIndex3 its
        ''' stage, MethodName its method text, and Candidates every scored option including invalid
        ''' ones. SelectedBoringIndex equals OriginalBoringIndex when no reassignment is proposed.
        ''' </summary>
        Public Structure ReassignmentCandidate
            Public SectionIndex As Integer
            Public OriginalBoringIndex As Integer
            Public SelectedBoringIndex As Integer
            Public Settlement As Double
            Public StageIndex3 As Integer
            Public Description As String
            Public Candidates As List(Of BoringCandidate)
            Public MethodName As String
        End Structure

        ''' <summary>
        ''' One scored boring or CPT pairing. On failure, Fitness stays 8 and IsValid False, with
        ''' ErrorMessage giving the reason. Weight holds the winning method's confidence. CPTindex
        ''' and SPTindex record the sounding or record used, and are -1 when none applies.
        ''' </summary>
        Public Structure BoringCandidate
            Public BoringIndex As Integer
            Public Fitness As Double
            Public StageIndex2 As Integer
            Public IsValid As Boolean
            Public ErrorMessage As String
            Public Method As String
            Public Weight As Double
            Public CPTindex As Integer
            Public SPTindex As Integer
        End Structure

    End Class

End Module
