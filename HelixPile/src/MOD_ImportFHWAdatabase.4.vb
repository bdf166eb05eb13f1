' Converts FHWA project data into the DeepFND project model: SPT measurements become depth-sorted
' boring records, and deep foundations become piles with length sections, design sections, and
' links to borings, CPT and SPT records. ImportPilesFromFHWARevised drives the pile path. For each
' foundation it builds a pile through CreatePileFromFHWAFixed, appends that pile's non-helical
' sections to the shared ModMain.NonHelicalSections list, and splits the pile length into Lsection
' segments that point at those new entries. It then fills the design section at the foundation's
' position. For step-taper piles, values are copied from the foundation's SectionProperties
' dictionary onto the foundation before geometry is set. A failure on one foundation is logged and
' that foundation is skipped; a failure outside the loop is rethrown wrapped.
Partial Module MOD_ImportFHWAdatabase

    ''' <summary>
    ''' Import SPT data from FHWA database into DeepFND format
    ''' </summary>
    ''' <param name="projectData">FHWA project data containing SPT measurements</param>
    ''' <param name="P3">Current project to receive SPT data</param>
    Private Sub ImportSPTDataFromFHWA(projectData As FHWAProjectData, ByRef P3 As CountryLookup.ProjectModel)

        'Group SPT data By exploration
        Dim groupedSPT = projectData.SPTData.GroupBy(Function(s) s.ExplorationName)

        ' GroupBy keeps groups in order of first appearance, so records are added to P3.SptRecords
        ' in the order each exploration name first occurs in SPTData. Each group becomes exactly
        ' one BoringRecord named after that exploration.
        For Each group In groupedSPT
            Dim sptRecord As New SptAnalysis.BoringRecord()
            sptRecord.Name = group.Key

            'Sort by depth
            Dim sptPoints = group.OrderBy(Function(p) p.Depth).ToList()

            ' A GroupBy group always holds at least one item, so the array gets at least one slot
            ' and its length matches the sorted point list exactly.
            ReDim sptRecord.Points(sptPoints.Count - 1)

            For i As Integer = 0 To sptPoints.Count - 1
                sptRecord.Points(i) = New SptAnalysis.SPT_Point()
                ' Floating division keeps fractions; for example, a depth of 1500 becomes Z = 1.5.
                sptRecord.Points(i).Z = sptPoints(i).Depth / 1000 'Convert mm To m
                sptRecord.Points(i).SPT = sptPoints(i).SPTValue
                sptRecord.Points(i).RQD = sptPoints(i).RQD

                'Set individual sub-increment values if available
                If sptPoints(i).BlowCount1.HasValue Then
                    ' The three sub-increment blocks must run in this order, because the SPT3
                    ' fallback reads the SPT1 and SPT2 values already assigned here.
                    sptRecord.Points(i).SPT1 = sptPoints(i).BlowCount1.Value
                Else
                    'Estimate sub-increments from total blow count
                    sptRecord.Points(i).SPT1 = sptPoints(i).SPTValue \ 3
                End If

                ' The fallback uses integer division by 3. For example, SPTValue 20 gives SPT1 = 6
                ' and SPT2 = 6 when neither is recorded.
                If sptPoints(i).BlowCount2.HasValue Then
                    sptRecord.Points(i).SPT2 = sptPoints(i).BlowCount2.Value
                Else
                    sptRecord.Points(i).SPT2 = sptPoints(i).SPTValue \ 3
                End If

                If sptPoints(i).BlowCount3.HasValue Then
                    sptRecord.Points(i).SPT3 = sptPoints(i).BlowCount3.Value
                Else
                    ' The remainder makes SPT1 + SPT2 + SPT3 equal SPTValue whenever SPT3 is
                    ' missing. Continuing the example, 20 − (6 + 6) gives SPT3 = 8.
                    sptRecord.Points(i).SPT3 = sptPoints(i).SPTValue - (sptRecord.Points(i).SPT1 + sptRecord.Points(i).SPT2)
                End If
            Next

            ' The record is added only after every point is filled, so a record never enters the
            ' project half-built.
            P3.SptRecords.Add(sptRecord)
        Next

    End Sub

#Region "Pile_creation"

    ''' <summary>
    ''' Import foundation data from FHWA projectData into DeepFND P3 object with complete pile correction
    ''' </summary>
    ''' <param name="projectData">FHWA project data containing foundation information</param>
    ''' <param name="P3">Current project to be corrected with pile data</param>
    ''' <param name="retriever">FHWA data retriever for database access</param>
    Private Sub ImportPilesFromFHWARevised(projectData As FHWAProjectData, ByRef P3 As CountryLookup.ProjectModel, retriever As FHWADataRetriever)

        ' With no project data or no foundations, P3 is left completely untouched, including its
        ' design sections and settlement criteria.
        If projectData Is Nothing OrElse projectData.DeepFoundations Is Nothing OrElse projectData.DeepFoundations.Count = 0 Then Exit Sub

        ' This outer handler only sees failures outside the per-foundation handler below, such as
        ' in the elevation, boring or settlement steps. It rethrows them with the original as the
        ' inner exception.
        Try
            ' iStageDim is advanced once for every foundation, including ones later skipped, so it
            ' tracks a foundation's position in DeepFoundations. iConc starts at -1 and is passed
            ' to both the pile builder and the section builder for every foundation of this
            ' import.
            Dim iStageDim As Integer = -1
            Dim iConc As Integer = -1

            'Clear existing results array and add one stage
            ReDim Preserve P3.DesignSections(0)

            'Clear existing custom pressure envelopes
            Dim customPressureEnvelopes As New List(Of UnitConversions.PressureProfile)

            'Apply project reference elevation if available
            Dim dElevationAtZero As Double
            ' dElevationAtZero stays 0 when the project has no reference elevation or when the
            ' converter returns no value.
            If projectData.ProjectInfo.ReferenceElevation.HasValue Then
                ' The converter takes the raw nullable value plus the source table and field
                ' names, and returns a nullable result that is checked again below.
                Dim refElevation = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(projectData.ProjectInfo.ReferenceElevation, "tbl_Project", "dbl_GroundElevation")
                If refElevation.HasValue Then
                    dElevationAtZero = refElevation.Value
                End If
            End If

            'Check Empty boring
            If P3.Borings.Count = 1 Then
                ' Later steps read P3.Borings(1), so a default boring named "B1" is added when
                ' only one entry exists. That keeps index 1 valid. Ko is set only when the new
                ' boring has a second layer.
                Dim NewBoring As New BoringHelpers.Boring(False)
                NewBoring.Name = "B1"
                If NewBoring.Layers.Count > 1 Then NewBoring.Layers(1).Ko = 0.5
                P3.Borings.Add(NewBoring)
            End If


            'Process each foundation And create a corresponding deep foundation
            For Each foundation In projectData.DeepFoundations
                ' Advanced before the Try, so a foundation that fails or is skipped still uses up
                ' its stage index.
                iStageDim += 1

                ' Any exception for this foundation is logged and the loop moves on. Sections
                ' already appended to ModMain.NonHelicalSections before the failure stay in that
                ' list.
                Try
                    ' Create pile object from foundation data
                    Dim newPile = CreatePileFromFHWAFixed(foundation, projectData, iConc)

                    ' Nothing comes back when CreatePileFromFHWAFixed caught an error. No sections
                    ' or design section are created for such a foundation.
                    If newPile Is Nothing Then
                        Continue For
                    End If

                    ' Sections are always built against P3.Borings(1), the first boring after
                    ' index 0, whichever boring is assigned to the foundation later.
                    Dim newSections As List(Of Object) = ImportFHWAPileNonHelicalSectionFixed(foundation, newPile, P3.Borings(1), iConc)
                    ' Taking Count − 1 before and after AddRange lets the difference give the
                    ' number of entries this pile added. For example, 4 existing entries (Init =
                    ' 3) plus 2 new ones give End = 5 and NbSections = 2. This pile then owns
                    ' entries 4 and 5.
                    Dim NonHelicalSectionsCountInit = ModMain.NonHelicalSections.Count - 1
                    ModMain.NonHelicalSections.AddRange(newSections)
                    Dim NonHelicalSectionCountEnd = ModMain.NonHelicalSections.Count - 1

                    Dim NbSections = NonHelicalSectionCountEnd - NonHelicalSectionsCountInit
                    ' This is the index of the last entry this pile added. In the tapered
                    ' branches, the entry one below it is the pile's first added section.
                    Dim iNonHelicalPileSectionIndex = ModMain.NonHelicalSections.Count - 1

                    'Calculate And create pile geometry
                    newPile.MyPile.X = 0

                    'Get factor of safety
                    Dim dOverHeadFs As Double = 0

                    ' A single added section gets one Lsection covering the whole fixed length,
                    ' from 0 to Lfix. If no sections were added, the else branch runs, but its
                    ' loop makes no Lsection.
                    If NbSections = 1 Then
                        'New Section
                        Dim NewSection As New Lsection(3, 0)
                        NewSection.LowerBound = 0
                        NewSection.UpperBound = newPile.MyPile.Lfix
                        NewSection.Increment = newPile.MyPile.Lfix
                        NewSection.NonHelicalIndex = iNonHelicalPileSectionIndex
                        newPile.MyPile.Li.Add(NewSection)
                    Else

                        'More than one segment
                        Dim dCurrentLength As Double = 0
                        ' This is the fixed segment length stacked per section in the generic
                        ' branch; tapered branches replace it with their own lower-section length.
                        Dim dCurrentLL = 3.66
                        Dim bTaperLowerSection As Boolean = False

                        'Check for timber pile with Tapered bottom section
                        If foundation.PileType?.ToUpper() = "T" AndAlso NbSections = 2 Then

                            ' The lower taper length is clamped between 1 and 6 and kept 1 below
                            ' Lfix when possible. Lfix = 10 gives 6, with the upper section 0 to 4
                            ' and the lower 4 to 10. Lfix = 4 gives 3, and Lfix = 1.5 gives 1.
                            dCurrentLL = Math.Min(6, Math.Max(1, newPile.MyPile.Lfix - 1)) 'Taper lower section of timber piles above rock - Updated Jul.2025
                            bTaperLowerSection = True
                            Console.WriteLine($"Timber pile with taper: DL = {dCurrentLL} m, taperLowerSection = {bTaperLowerSection}")

                            'Create upper section
                            Dim iSec = iNonHelicalPileSectionIndex - 1
                            ' The upper section points at the pile's first added section entry
                            ' (index − 1); the lower section below points at the last one.
                            Dim NewSection As New Lsection(3, 0)
                            NewSection.LowerBound = dCurrentLength
                            NewSection.UpperBound = dCurrentLength + newPile.MyPile.Lfix - dCurrentLL
                            NewSection.Increment = NewSection.UpperBound - NewSection.LowerBound
                            NewSection.NonHelicalIndex = iSec
                            newPile.MyPile.Li.Add(NewSection)
                            ' After this step dCurrentLength equals Lfix − dCurrentLL. Since
                            ' dCurrentLL is at least 1, the overhead check after the branches
                            ' never fires for a tapered pile, so dOverHeadFs stays 0.
                            dCurrentLength += newPile.MyPile.Lfix - dCurrentLL

                            'Additional lower Section
                            Dim NewSection2 As New Lsection(3, 0)
                            NewSection2.LowerBound = dCurrentLength
                            NewSection2.UpperBound = newPile.MyPile.Lfix
                            NewSection2.Increment = NewSection2.UpperBound - NewSection2.LowerBound
                            NewSection2.NonHelicalIndex = iNonHelicalPileSectionIndex
                            NewSection2.IsTampered = True
                            newPile.MyPile.Li.Add(NewSection2)

                        ElseIf foundation.PileType?.ToUpper = "M" AndAlso NbSections = 2 Then 'Added
                            ' Same split as the timber case, with the cap at 5 instead of 6. Lfix
                            ' = 8 gives a lower section of 5, with the upper section running 0 to
                            ' 3.
                            dCurrentLL = Math.Min(5, Math.Max(1, newPile.MyPile.Lfix - 1)) 'Taper lower section of monotube piles above rock - Updated Jul.2025
                            bTaperLowerSection = True
                            Console.WriteLine($"Monotube pile with taper: DL = {dCurrentLL} m, taperLowerSection = {bTaperLowerSection}")


                            'Create upper section
                            Dim iSec = iNonHelicalPileSectionIndex - 1
                            Dim NewSection As New Lsection(3, 0)
                            NewSection.LowerBound = dCurrentLength
                            NewSection.UpperBound = dCurrentLength + newPile.MyPile.Lfix - dCurrentLL
                            NewSection.Increment = NewSection.UpperBound - NewSection.LowerBound
                            NewSection.NonHelicalIndex = iSec
                            newPile.MyPile.Li.Add(NewSection)
                            dCurrentLength += newPile.MyPile.Lfix - dCurrentLL

                            'Additional lower Section
                            Dim NewSection2 As New Lsection(3, 0)
                            NewSection2.LowerBound = dCurrentLength
                            NewSection2.UpperBound = newPile.MyPile.Lfix
                            NewSection2.Increment = NewSection2.UpperBound - NewSection2.LowerBound
                            NewSection2.NonHelicalIndex = iNonHelicalPileSectionIndex
                            NewSection2.IsTampered = True
                            newPile.MyPile.Li.Add(NewSection2)


                        ElseIf foundation.PileType?.ToUpper = "FC" AndAlso NbSections = 2 Then 'Added Franky

                            ' Franki piles always get a 1 m lower section. Its IsTampered flag,
                            ' set to True below, is overwritten with bTaperLowerSection (False) by
                            ' the tampered-flag step after the branches.
                            dCurrentLL = 1
                            bTaperLowerSection = False
                            Console.WriteLine($"Franki pile without taper: DL = {dCurrentLL} m, TaperLowerSection = {bTaperLowerSection}")


                            'Create upper section
                            Dim iSec = iNonHelicalPileSectionIndex - 1
                            Dim NewSection As New Lsection(3, 0)
                            NewSection.LowerBound = dCurrentLength
                            NewSection.UpperBound = dCurrentLength + newPile.MyPile.Lfix - dCurrentLL
                            NewSection.Increment = NewSection.UpperBound - NewSection.LowerBound
                            NewSection.NonHelicalIndex = iSec
                            newPile.MyPile.Li.Add(NewSection)
                            dCurrentLength += newPile.MyPile.Lfix - dCurrentLL

                            'Additional lower Section
                            Dim NewSection2 As New Lsection(3, 0)
                            NewSection2.LowerBound = dCurrentLength
                            NewSection2.UpperBound = newPile.MyPile.Lfix
                            NewSection2.Increment = NewSection2.UpperBound - NewSection2.LowerBound
                            NewSection2.NonHelicalIndex = iNonHelicalPileSectionIndex
                            NewSection2.IsTampered = True
                            newPile.MyPile.Li.Add(NewSection2)

                        Else

                            'All other piles: Above equal length for each section
                            For i As Integer = iNonHelicalPileSectionIndex To NonHelicalSectionsCountInit + 1 Step -1

                                ' Each added section gets a 3.66 segment, starting from the last
                                ' added entry at the top and working down to the first. The total
                                ' does not depend on Lfix, so it can run past it. For example, 3
                                ' sections with Lfix = 10 end at 10.98, and the 0.98 excess
                                ' becomes dOverHeadFs.
                                Dim NewSection As New Lsection(3, 0)
                                NewSection.LowerBound = dCurrentLength
                                NewSection.UpperBound = dCurrentLength + dCurrentLL
                                NewSection.Increment = NewSection.UpperBound - NewSection.LowerBound
                                NewSection.NonHelicalIndex = i
                                newPile.MyPile.Li.Add(NewSection)
                                dCurrentLength += dCurrentLL
                            Next
                        End If

                        'Tampered flag
                        If newPile.MyPile.Li.Count > 1 Then
                            ' Only the bottom Lsection's flag is set, and only when there are at
                            ' least two. In the generic branch bTaperLowerSection is False, so the
                            ' bottom segment ends up not flagged.
                            newPile.MyPile.Li(newPile.MyPile.Li.Count - 1).IsTampered = bTaperLowerSection
                        End If

                        'Check overhead length
                        If dCurrentLength >= newPile.MyPile.Lfix Then dOverHeadFs = dCurrentLength - newPile.MyPile.Lfix

                    End If


                    'Find or create a corresponding design section
                    If iStageDim > P3.DesignSections.GetUpperBound(0) Then MOD_DesignSection.ADD_DesignSection(P3.DesignSections, False)

                    ' The ReDim above leaves exactly one slot, used by the first foundation. Later
                    ' foundations add one section each time their index passes the current upper
                    ' bound.
                    Dim CurrentSection = P3.DesignSections(iStageDim)


                    'Copy basic project information
                    CopyProjectInfoLocationData(P3.GeneralInfo, CurrentSection.ProjectInfo)
                    ' The same general project info is copied into both the section's ProjectInfo
                    ' and its Geometry, so both start from identical location data.
                    CopyProjectInfoLocationData(P3.GeneralInfo, CurrentSection.Geometry)

                    'Configure the design section With FHWA foundation data
                    ConfigureFHWADesignSectionFixed(CurrentSection, foundation, projectData, newPile, dOverHeadFs)

                    'Link load tests to the foundation
                    LinkFHWALoadTestsToFoundationFixed(CurrentSection, foundation, projectData.LoadTests)

                    'Use database connection for exploration assignment
                    Try
                        ' Each foundation opens its own connection. Using disposes it even when
                        ' the exploration assignment throws.
                        Using db As IDbConnection = retriever.DatabaseConnection.CreateConnection()
                            db.Open()
                            CurrentSection.BoringIndex = AssignExplorationToFoundation(db, CurrentSection, foundation, P3.Borings, P3.CptRecords, iStageDim, retriever)
                        End Using
                    Catch ex As Exception
                        Console.WriteLine($"Error assigning exploration to foundation {foundation.PileDesignation}: {ex.Message}")
                        ' As a fallback, iStageDim + 1 is clamped to the boring range with index 1
                        ' as the floor. With three borings (0 to 2), stage 0 gets boring 1, and
                        ' stage 5 gets min(6, 2) = 2.
                        CurrentSection.BoringIndex = Math.Max(1, Math.Min(iStageDim + 1, P3.Borings.Count - 1))
                    End Try

                    'Assign CPT index
                    If P3.Borings(CurrentSection.BoringIndex).Name.StartsWith("CPT") Then
                        ' An index already set by an earlier step is kept; a lookup by boring name
                        ' happens only while CPTindex is still negative.
                        If CurrentSection.CPTindex < 0 Then
                            ' The lookup matches the assigned boring's name against the CPT
                            ' records, so it runs only for borings whose name begins with "CPT".
                            Dim iCPTindex As Integer = CptAnalysis.CptSounding.ReturnIndexFromName(P3.CptRecords, P3.Borings(CurrentSection.BoringIndex).Name, True)
                            CurrentSection.CPTindex = iCPTindex
                        End If
                    End If

                    'Review top soil to be coherent with pile Zi
                    If CurrentSection.Stages(0).LeftSurface(0).Y <> P3.Borings(CurrentSection.BoringIndex).Layers(1).EL Then
                        ' The boring's top layer elevation is lined up with the first point of the
                        ' stage-0 left surface. For example, a surface Y of 0 and a layer EL of
                        ' −0.5 give dShift = 0.5, which is passed to Move_Boring.
                        Dim dShift = CurrentSection.Stages(0).LeftSurface(0).Y - P3.Borings(CurrentSection.BoringIndex).Layers(1).EL
                        MOD_DesignSection.Move_Boring(P3.Borings(CurrentSection.BoringIndex), 0, dShift)
                    End If

                    ' Every stage is checked. When the water level lies above a surface that is
                    ' below zero, the water level and its primary value are reset to 0. For
                    ' example, a surface at −2 and water at −1 are reset this way.
                    For Each currentStage In CurrentSection.Stages
                        'Check If Water level Is at Or above Surface Level
                        If currentStage.LeftSurface(0).Y < currentStage.WaterData.Z AndAlso currentStage.LeftSurface(0).Y < 0 Then
                            currentStage.WaterData.Z = 0
                            currentStage.WaterData.PrimaryValue = 0
                        End If
                    Next

                    'Calculate deepest Level
                    Dim dBottom = P3.Borings(CurrentSection.BoringIndex).ReturnBottomElevation(CurrentSection.ProjectInfo.Bottom)
                    ' The model bottom is the lower of the boring bottom and the tip of the pile
                    ' in Anchors3(0) (Z − Lfix), then lowered 4 more. For example, a boring bottom
                    ' of −20 and a pile with Z = 0 and Lfix = 25 give −25, then −29.
                    dBottom = Math.Min(dBottom, CurrentSection.Anchors3(0).MyPile.Z - CurrentSection.Anchors3(0).MyPile.Lfix)
                    dBottom -= 4
                    ' The same bottom value goes to ProjectInfo, Geometry and the ground profile's
                    ' Ymin, so all three stay in step.
                    CurrentSection.ProjectInfo.Bottom = dBottom : CurrentSection.Geometry.Bottom = dBottom : CurrentSection.GroundProfile.Ymin = dBottom

                    ' The SPT link and the three SPT-based estimation settings are reset first, so
                    ' they are switched on only when a matching SPT record is found below.
                    CurrentSection.SPTindex = -1
                    'Set default Helical Settings for Soils
                    CurrentSection.Stages(0).GeneralInfo.Soil_EstimateSu_FromSPT = False
                    CurrentSection.Stages(0).GeneralInfo.SoilFrictionFromSPT = SoilInputType.None
                    CurrentSection.Stages(0).GeneralInfo.Soil_EstimateE_FromSPT = False

                    If P3.SptRecords.Count > 0 Then

                        ' SPT records are matched by the assigned boring's name. Only an index
                        ' above 0 counts as a match, so a record at index 0 never switches on the
                        ' SPT correlations.
                        Dim iSPTIndex = SptAnalysis.BoringRecord.ReturnIndexFromName(P3.SptRecords, P3.Borings(CurrentSection.BoringIndex).Name, True)
                        If iSPTIndex > 0 Then
                            CurrentSection.SPTindex = iSPTIndex

                            'Add correlation rules if Styn available
                            CurrentSection.Stages(0).GeneralInfo.Soil_EstimateE_FromSPT = True
                            CurrentSection.Stages(0).GeneralInfo.Soil_EstimateSu_FromSPT = True
                            CurrentSection.Stages(0).GeneralInfo.SoilFrictionFromSPT = SoilInputType.FHWA
                        End If
                    End If


                Catch ex As Exception
                    ' The foundation is skipped. Any design section or pile state written before
                    ' the exception stays in P3.
                    Console.WriteLine($"Error importing pile {foundation.PileDesignation}: {ex.Message}")
                    Continue For
                End Try
            Next

            'Settlement Criteria
            'Settlement
            If PileSettlementCriteria IsNot Nothing Then
                ' Only an existing criteria array is touched. It is cut to a single element, which
                ' is then replaced by a Davisson criterion built with argument 2.
                ReDim Preserve PileSettlementCriteria(0)
                PileSettlementCriteria(0) = New FailureCriteria.CriterionSettings()
                PileSettlementCriteria(0).SetFrom_Davisson(2)
            End If

        Catch ex As Exception
            ' The inner exception is kept so the caller still sees the original failure and its
            ' stack.
            Throw New Exception($"Error in FHWA pile import: {ex.Message}", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Create a DeepFND pile object from FHWA foundation data
    ''' </summary>
    Private Function CreatePileFromFHWAFixed(foundation As FHWAFoundation, projectData As FHWAProjectData, ByRef iConc As Integer) As MOD_PileClass.Pile
        ' Any exception inside returns Nothing instead of throwing. The caller reads that as "skip
        ' this foundation".
        Dim newPile As New MOD_PileClass.Pile()

        Try
            'Set basic pile properties
            newPile.MyPile.Name = If(String.IsNullOrEmpty(foundation.PileDesignation),
                                $"Pile-{foundation.FoundationKey}",
                                foundation.PileDesignation) 'Name


            ' Populate step taper properties before setting geometry
            If foundation.PileType?.ToUpper() = "ST" Then
                ' The type test upper-cases PileType; a null PileType gives Nothing, which
                ' compares unequal to "ST". Only step-taper foundations have their section
                ' properties copied onto the foundation.
                PopulateStepTaperProperties(foundation)
            End If

            'Set geometry using corrected method
            SetFHWAPileGeometryFixed(newPile, foundation)

            'Set construction method
            SetFHWAPileInstallationMethod(newPile, foundation)

            'Set position And orientation
            SetFHWAPilePositionFixed(newPile, foundation, projectData)

            'Set construction details
            SetFHWAConstructionDetails(newPile, foundation)

            'Initialize support arrays For proper calculation
            newPile.MyPile.Redim_Support_Nstages(0)

            'Initialize results array to prevent index out of bounds errors
            newPile.Redim_ResultsNstages(0, False)

            'Set default support active status
            newPile.MyPile.IsActive(0) = True

            'Initialize unbraced length factor
            newPile.MyPile.kUnbraced = 1

            'Initialize pile angle to default value
            newPile.MyPile.Angle = 90 ' Default to vertical pile

            'Set deep foundation type based on pile type
            Try
                ' All four lookups share one handler. If one throws, the ones after it are not
                ' run, and the pile keeps the values it already has for those properties.
                newPile.MyPile.DeepFoundationTypeCode = Helical_Pile.GetDeepFoundationTypeConstant(foundation.PileType)

                'Set FHWA Tip Treatment
                newPile.MyPile.PileTipTreatment = Helical_Pile.GetPileTipTreatmentFromCode(foundation.TipTreatmentCode)

                'Set FHWA Cleanout Method
                newPile.MyPile.BottomCleanOutMethod = Helical_Pile.GetBottomCleanOutConstant(foundation.BottomCleanOutMethod)

                'Set Tremie/Pump method
                newPile.MyPile.ConcretePlacementMethod = Helical_Pile.GetConstructionMethodConstant(foundation.ConstructionMethodDescription)

            Catch ex As Exception
                ' Continue without deep foundation type - will use defaults
            End Try


            ' The pile is returned with one support stage and one result stage sized, and stage 0
            ' marked active.
            Return newPile

        Catch ex As Exception
            Console.WriteLine($"Error creating pile {foundation.PileDesignation}: {ex.Message}")
            ' The name in the message may be empty when PileDesignation was not set.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Populate step taper properties from FHWA SectionProperties dictionary
    ''' </summary>
    Private Sub PopulateStepTaperProperties(foundation As FHWAFoundation)

        ' Without a SectionProperties dictionary, no step-taper value on the foundation is
        ' changed.
        If foundation.SectionProperties Is Nothing Then Exit Sub

        Try
            'Get diameter if available
            If foundation.SectionProperties.ContainsKey("Diameter") AndAlso foundation.SectionProperties("Diameter") IsNot Nothing Then

                Dim objDiameter = foundation.SectionProperties("Diameter")
                ' A boxed Double is used as is. Anything else is turned into text and parsed, and
                ' a failed parse stores 0, because TryParse sets its output to 0 on failure.
                If TypeOf objDiameter Is Double Then
                    foundation.StepTaperDiameter = CDbl(objDiameter)
                Else
                    Dim strDiameter As String = objDiameter.ToString()
                    Dim dDiameter As Double
                    Double.TryParse(strDiameter, dDiameter)
                    foundation.StepTaperDiameter = dDiameter
                End If
            End If

            'Get gauge if available
            If foundation.SectionProperties.ContainsKey("Gauge") AndAlso foundation.SectionProperties("Gauge") IsNot Nothing Then
                Dim objGauge = foundation.SectionProperties("Gauge")
                If TypeOf objGauge Is Double Then
                    foundation.StepTaperGauge = CDbl(objGauge)
                Else
                    Dim strGauge As String = objGauge.ToString()
                    Dim dGauge As Double
                    Double.TryParse(strGauge, dGauge)
                    foundation.StepTaperGauge = dGauge
                End If
            End If

            'Get concrete filled flag if available
            If foundation.SectionProperties.ContainsKey("ConcreteFilledYN") AndAlso foundation.SectionProperties("ConcreteFilledYN") IsNot Nothing Then
                ' The concrete-filled flag is kept as text, so whatever form the dictionary holds,
                ' such as "Y" or True, becomes its string form.
                foundation.StepTaperConcreteFilledYN = foundation.SectionProperties("ConcreteFilledYN").ToString()
            End If

            'Get surface area if available
            If foundation.SectionProperties.ContainsKey("SurfaceArea") AndAlso foundation.SectionProperties("SurfaceArea") IsNot Nothing Then
                Dim objSurface = foundation.SectionProperties("SurfaceArea")
                If TypeOf objSurface Is Double Then
                    foundation.StepTaperSurfaceArea = CDbl(objSurface)
                Else
                    Dim strSurface As String = objSurface.ToString()
                    Dim dSurface As Double
                    Double.TryParse(strSurface, dSurface)
                    foundation.StepTaperSurfaceArea = dSurface
                End If
            End If

            'Get cross section area if available
            If foundation.SectionProperties.ContainsKey("CrossSectionArea") AndAlso foundation.SectionProperties("CrossSectionArea") IsNot Nothing Then
                Dim objCross = foundation.SectionProperties("CrossSectionArea")
                If TypeOf objCross Is Double Then
                    foundation.StepTaperCrossSectionArea = CDbl(objCross)
                Else
                    Dim strCross As String = objCross.ToString()
                    Dim dCross As Double
                    Double.TryParse(strCross, dCross)
                    foundation.StepTaperCrossSectionArea = dCross
                End If
            End If

            'Get moment of inertia if available
            If foundation.SectionProperties.ContainsKey("MomentInertia") AndAlso foundation.SectionProperties("MomentInertia") IsNot Nothing Then
                Dim objMoment = foundation.SectionProperties("MomentInertia")
                If TypeOf objMoment Is Double Then
                    foundation.StepTaperMomentInertia = CDbl(objMoment)
                Else
                    Dim strMoment As String = objMoment.ToString()
                    Dim dMoment As Double
                    Double.TryParse(strMoment, dMoment)
                    foundation.StepTaperMomentInertia = dMoment
                End If
            End If

            'Get modulus if available
            If foundation.SectionProperties.ContainsKey("Modulus") AndAlso foundation.SectionProperties("Modulus") IsNot Nothing Then
                Dim objModulus = foundation.SectionProperties("Modulus")
                If TypeOf objModulus Is Double Then
                    foundation.StepTaperModulus = CDbl(objModulus)
                Else
                    Dim strModulus As String = objModulus.ToString()
                    Dim dModulus As Double
                    Double.TryParse(strModulus, dModulus)
                    foundation.StepTaperModulus = dModulus
                End If
            End If

            ' Keys that were absent or Nothing leave their properties unchanged, so this log may
            ' show values that were already on the foundation.
            Console.WriteLine("Populated step taper properties:")
            Console.WriteLine($"  Diameter: {foundation.StepTaperDiameter}")
            Console.WriteLine($"  Gauge: {foundation.StepTaperGauge}")
            Console.WriteLine($"  Concrete Filled: {foundation.StepTaperConcreteFilledYN}")
            Console.WriteLine($"  Cross Section Area: {foundation.StepTaperCrossSectionArea}")
            Console.WriteLine($"  Modulus: {foundation.StepTaperModulus}")


        Catch ex As Exception
            ' An exception stops processing at that key; properties assigned before it keep their
            ' new values.
            Console.WriteLine($"Error populating step taper properties: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Populate step taper properties from FHWA SectionProperties dictionary
    ''' </summary>
    Private Sub PopulateStepTaperPropertiesCompact(foundation As FHWAFoundation)

        ' Without a SectionProperties dictionary, nothing is assigned.
        If foundation.SectionProperties Is Nothing Then Exit Sub

        'Extract step taper properties directly from SectionProperties dictionary
        foundation.StepTaperDiameter = SafeGetDoubleFromDictionary(foundation.SectionProperties, "Diameter")
        foundation.StepTaperGauge = SafeGetDoubleFromDictionary(foundation.SectionProperties, "Gauge")
        foundation.StepTaperConcreteFilledYN = SafeGetStringFromDictionary(foundation.SectionProperties, "ConcreteFilledYN")
        foundation.StepTaperSurfaceArea = SafeGetDoubleFromDictionary(foundation.SectionProperties, "SurfaceArea")
        foundation.StepTaperCrossSectionArea = SafeGetDoubleFromDictionary(foundation.SectionProperties, "CrossSectionArea")
        foundation.StepTaperMomentInertia = SafeGetDoubleFromDictionary(foundation.SectionProperties, "MomentInertia")
        foundation.StepTaperModulus = SafeGetDoubleFromDictionary(foundation.SectionProperties, "Modulus")

        Console.WriteLine($"Step taper properties: Diameter={foundation.StepTaperDiameter}, ConcreteF illed={foundation.StepTaperConcreteFilledYN}")

    End Sub

    ''' <summary>
    ''' Safely get Double value from dictionary
    ''' </summary>
    Private Function SafeGetDoubleFromDictionary(dict As Dictionary(Of String, Object), key As String) As Double?

        ' Every failure path ends in Nothing, so callers never see an exception from this helper.
        Try
            If dict.ContainsKey(key) AndAlso dict(key) IsNot Nothing Then
                Dim value As Object = dict(key)
                ' Numeric values are returned directly. Other values are parsed from their text
                ' with the current culture's number format.
                If TypeOf value Is Double Then
                    Return CDbl(value)
                ElseIf TypeOf value Is Double? Then
                    Return CType(value, Double?)
                Else
                    Dim parsed As Double
                    If Double.TryParse(value.ToString(), parsed) Then
                        Return parsed
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors such as a failing ToString are logged, and control falls through to return no
            ' value.
            Console.WriteLine($"Error getting double value for key '{key}': {ex.Message}")
        End Try
        ' The nullable result carries no value here, which lets callers tell a missing key apart
        ' from a stored 0.
        Return Nothing

    End Function

    ''' <summary>
    ''' Safely get String value from dictionary
    ''' </summary>
    Private Function SafeGetStringFromDictionary(dict As Dictionary(Of String, Object), key As String) As String

        ' A missing key or a Nothing value returns an empty string instead of Nothing.
        Try
            If dict.ContainsKey(key) AndAlso dict(key) IsNot Nothing Then
                Return dict(key).ToString()
            End If
        Catch ex As Exception
            Console.WriteLine($"Error getting string value for key '{key}': {ex.Message}")
        End Try
        Return ""

    End Function

    ''' <summary>
    ''' Get foundation embedded length with proper unit conversion
    ''' </summary>
    Private Function GetFoundationEmbeddedLength(foundation As FHWAFoundation) As Double

        ' The value -1 marks "no usable length". It is returned when the length is absent, when
        ' conversion gives no value, or when the converted length is 0 or negative.
        Dim retValue As Double = -1

        If foundation.EmbeddedLength.HasValue Then
            'Convert from mm to m using the tbl_DeepFoundation.dbl_EmbeddedLength field
            Dim lengthM = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(foundation.EmbeddedLength, "tbl_DeepFoundation", "dbl_EmbeddedLength")
            ' Only a positive converted length replaces the -1 marker.
            If lengthM.HasValue AndAlso lengthM.Value > 0 Then
                retValue = lengthM.Value
                Console.WriteLine($"Converted embedded length: {foundation.EmbeddedLength} mm -> {retValue} m")
            End If
        End If

        ' Callers must test for -1 before using the result as a length.
        Return retValue

    End Function
#End Region

End Module
