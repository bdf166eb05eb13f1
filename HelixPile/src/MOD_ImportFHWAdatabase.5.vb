' Turns one FHWA foundation record into pile-analysis input. It builds the pile's cross sections
' by pile type code, sets up a design section's elevations, water level and analysis settings,
' attaches matching axial and lateral load-test records as stages, and picks a boring.
' ConfigureFHWADesignSectionFixed creates stage 0 and places the pile at ds.Anchors3(0).
' LinkFHWALoadTestsToFoundationFixed relies on both, because it writes stage 0 and per-stage loads
' on Anchors3(0). Load-test matching reads the shared arrays MOD_LoadTest.LoadTestRecords and
' LoadTestRecordsLat. The larger procedures catch exceptions, log them to the console and fall
' back to defaults instead of rethrowing.
Imports System.Data.SqlClient
Imports DeepFND.DLLSubs
Imports System.Data
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports System.Runtime.InteropServices
Imports OfficeOpenXml
Imports HelixPile.ModConcreteTaper
Imports ModBorings
Imports HelixPile.Blue_Table_Manager
Imports HelixPile.MODprojectInfo
Imports HelixPile.MODgraphs
Imports System.Text.Json

Partial Module MOD_ImportFHWAdatabase

    Private Function ImportFHWAPileNonHelicalSectionFixed(foundation As FHWAFoundation, ByRef pile As MOD_PileClass.Pile, ByRef b As BoringHelpers.Boring, ByRef iConc As Integer) As List(Of Object)
        Dim sections As New List(Of Object)()
        ' Every pile type starts with plug condition 1. Only the "SH" branch resets it to 0, and
        ' the value stays set even if building the section then fails.
        pile.MyPile.PileTipPlugCondition = 1
        Try
            ' Upper-casing makes the codes case-insensitive. A Nothing PileType gives Nothing,
            ' which matches none of the string cases and falls through to Case Else.
            Select Case foundation.PileType?.ToUpper()
                Case "SH"
                    ' Every builder is called with unit system 2, the same unit system
                    ' ConfigureFHWADesignSectionFixed assigns to the design section.
                    Dim hPileSection = CreateSteelHPileSection(foundation, 2)
                    If hPileSection IsNot Nothing Then sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(hPileSection))
                    pile.MyPile.PileTipPlugCondition = 0
                Case "SPC", "SPO"
                    Dim pipeSection = CreateSteelPipeSection(foundation, 2)
                    If pipeSection IsNot Nothing Then sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(pipeSection))
                Case "BC", "MI"
                    ' The fourth argument is the one the "SP" case fills with a diameter; the
                    ' other drilled-shaft cases pass -1.
                    Dim drillSection = CreateDrilledShaftSection(foundation, 2, iConc, -1)
                    If drillSection IsNot Nothing Then sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(drillSection))
                Case "FC"
                    ' "FC" yields two sections: the shaft itself, then an expanded base whose
                    ' Height is 2.75 times the shaft's.
                    Dim drillSection = CreateDrilledShaftSection(foundation, 2, iConc, -1)
                    If drillSection IsNot Nothing Then
                        sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(drillSection))
                        'create a section for grout injection 
                        Dim ratio As Double = 2.75
                        FindMatchForCircularConcreteWithDiameterRatio(drillSection, ratio, sections)
                        Dim drillSection2 As ConcreteSection
                        'GROUT INJECTION CYLINDER
                        drillSection2 = New ConcreteSection(0)
                        ' The expanded base starts from the shaft's properties via Copy and is
                        ' then renamed and scaled.
                        drillSection.Copy(drillSection2)
                        drillSection2.Name = "Expanded base " & drillSection.Name
                        ' For example, a shaft Height of 1.5 becomes 4.125. It is rounded to 3
                        ' decimals, and Area is then recomputed so it matches the enlarged Height.
                        drillSection2.Height = drillSection2.Height * 2.75
                        drillSection2.Height = Math.Round(drillSection2.Height, 3)
                        drillSection2.Area = drillSection2.ReturnGrossConcreteArea(0)
                        sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(drillSection2))
                    End If
                Case "SP"
                    Dim omegaDiameter As Double = 47
                    ' For a Nothing designation the null-conditional chain gives Nothing, which If
                    ' treats as False, so the diameter stays 47.
                    If foundation.PileDesignation?.ToLower().Contains("omega") Then omegaDiameter = 60 'if Omega pile, set diameter to 60 inches 
                    Dim drillSection = CreateDrilledShaftSection(foundation, 2, iConc, omegaDiameter)
                    sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(drillSection))
                'omega pile
                Case "AC"
                    Dim augerSection = CreateAugerCastSection(foundation, 2, iConc)
                    If augerSection IsNot Nothing Then sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(augerSection))
                Case "T"
                    ' List-returning builders go through AddConcreteSectionsToSections, which
                    ' skips Nothing entries.
                    Dim tel = CreateTimberSections(foundation, 2)
                    AddConcreteSectionsToSections(sections, tel)
                Case "SC"
                    Dim sc = CreateSquareConcreteSection(foundation, 2, iConc)
                    If sc IsNot Nothing Then sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(sc))
                Case "CMP"
                    Dim cmpSection = CreateSteelPipeSection(foundation, 2)
                    If cmpSection IsNot Nothing Then
                        ' A corrugated pipe is flagged as concrete-filled.
                        cmpSection.SteelSecHasConc = True
                        ' Height becomes the inner diameter of the first steel beam, D - 2·tP; for
                        ' example, D 12 and tP 0.25 give 11.5.
                        cmpSection.Height = cmpSection.SteelBeams(0).SteelSection.D - 2 * cmpSection.SteelBeams(0).SteelSection.tP
                        sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(cmpSection))
                    End If
                Case "M"
                    Dim sec As List(Of ConcreteSection) = CreateMonotubeSections(foundation, 2, iConc)
                    AddConcreteSectionsToSections(sections, sec)
                Case "OC"
                    Dim octagonSection = CreateOctagonalConcreteSection(foundation, 2, iConc)
                    If octagonSection IsNot Nothing Then sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(octagonSection))
                Case "CC"
                    Dim cylinderSection = CreateHollowCylinderConcreteSection(foundation, 2, iConc)
                    If cylinderSection IsNot Nothing Then sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(cylinderSection))
                Case "ST"
                    ' Step-taper sections come from their own builder without the unit and
                    ' concrete arguments, and may return several sections.
                    Dim taperSections As List(Of ConcreteSection) = CreateStepTaperPileFromFHWA(foundation)
                    AddConcreteSectionsToSections(sections, taperSections)
                Case Else
                    Dim defaultSection = CreateDefaultConcreteSection(foundation, 2, iConc)
                    If defaultSection IsNot Nothing Then sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(defaultSection))
            End Select
        Catch ex As Exception
            ' Sections added before the exception stay in the list, and the default section is
            ' appended after them, so the result can hold both.
            Console.WriteLine($"Error creating sections for pile {foundation.PileDesignation}: {ex.Message}")
            Dim defaultSection = CreateDefaultConcreteSection(foundation, 2, iConc)
            If defaultSection IsNot Nothing Then sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(defaultSection))
        End Try
        ' Entries are the wrapped objects returned by addConcreteSectiontoNonhelical, not
        ' ConcreteSection instances. If the chosen builder returns Nothing, the list comes back
        ' empty.
        Return sections
    End Function


    ' Helper method to properly add concrete sections to the sections list
    Private Sub AddConcreteSectionsToSections(ByRef sections As List(Of Object), ByRef L As List(Of ConcreteSection))
        ' If L is Nothing, For Each throws; in ImportFHWAPileNonHelicalSectionFixed that lands in
        ' its Catch, which adds the default section.
        For Each s In L
            If s IsNot Nothing Then sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(s))
        Next
    End Sub
    '''<summary>returns index match for circular section with diamter equal to the parent diamter multiplied by 2.75</summary>
    Private Function FindMatchForCircularConcreteWithDiameterRatio(ByRef cbase As ConcreteSection, ByRef diamRatio As Double, ByRef sections As List(Of Object)) As Integer
        ' The counter advances before the Try, so the returned index stays aligned with list
        ' positions even when an entry fails the cast.
        Dim tmpindex As Integer = -1
        For Each s In sections
            tmpindex = tmpindex + 1
            Try
                ' SectionConcreteSection is read late-bound. Entries lacking it, or holding
                ' something that is not a ConcreteSection, throw and are skipped silently.
                Dim sec As ConcreteSection = CType(s.SectionConcreteSection, ConcreteSection)
                If sec.Type = 4 Then
                    ' Both sides are rounded to 3 decimals, like the "FC" branch, so a base built
                    ' from Height 1.5 compares equal at 4.125. The first Type 4 match wins.
                    If Math.Round(sec.Height, 3) = Math.Round(cbase.Height * 2.75, 3) Then Return tmpindex
                End If
            Catch ex As Exception
            End Try
        Next
        Return -1
    End Function

    Private Sub ConfigureFHWADesignSectionFixed(ByRef ds As SummaryTableBuilder.DesignSection, foundation As FHWAFoundation,
                                          projectData As FHWAProjectData, pile As MOD_PileClass.Pile, DLoffsetTOP As Double)
        Try
            ' Set basic properties
            ds.Name = $"Pile: {pile.MyPile.Name}"
            ' The project title mirrors the design-section name.
            ds.ProjectInfo.Name = ds.Name
            ds.ResetStages(0)

            ' Initialize supports list and add foundation
            ds.Anchors3 = New List(Of MOD_PileClass.Pile)
            ' The pile becomes Anchors3(0); LinkFHWALoadTestsToFoundationFixed later sets
            ' per-stage loads on this entry.
            ds.Anchors3.Add(pile)
            ds.Walls(0).GroundWater.Height = 10.0

            ' Set elevation properties
            pile.MyPile.Z = Math.Round(pile.MyPile.Z) ' remove any decimals assume that pile top is located at Z
            Dim GLvlX = Math.Round(pile.MyPile.Z, 2)
            pile.MyPile.Z = pile.MyPile.Z + DLoffsetTOP ' give capacity to extend pile in convert pile group 

            ' Worked example: Z 100 with offset 2 gives Z 102 and Top 112. With Lfix 40 and Lfree
            ' 5, Bottom is 102 - 40 - 5 - 10 = 47, leaving 10 below the pile bottom.
            ds.ProjectInfo.Top = pile.MyPile.Z + 10.0 ' default 10 feet above
            ds.ProjectInfo.Bottom = pile.MyPile.Z - pile.MyPile.Lfix - pile.MyPile.Lfree - 10.0
            ds.ProjectInfo.Right = 15.0
            ds.ProjectInfo.Left = -15.0
            ds.ProjectInfo.UnitSystem = 2
            ' Each object is reset after its unit system is set, once for ProjectInfo and once for
            ' Geometry.
            ResetProjectInfo(ds.ProjectInfo, 2)
            ds.Geometry.UnitSystem = 2
            ResetProjectInfo(ds.Geometry, 2)
            ' Configure surface line
            ds.Stages(0).LeftSurface = New GraphDrawing2.DataPoint(1) {}
            ds.Stages(0).LeftSurface(0).X = ds.ProjectInfo.Left
            ds.Stages(0).LeftSurface(1).X = ds.ProjectInfo.Right
            ds.Stages(0).LeftSurface(0).Y = GLvlX
            ds.Stages(0).LeftSurface(1).Y = GLvlX

            ' Configure stage properties
            Dim embeddedLength = GetFoundationEmbeddedLength(foundation)
            ' This compares pile.Z, not MyPile.Z, with ground level. When they match and an
            ' embedded length is known, MyPile.Z rises by the length above embedment; for example,
            ' length 50 and embedded 45 gives +5, and a negative difference is clamped to 0.
            If embeddedLength > 0 AndAlso Math.Round(pile.Z, 3) = Math.Round(GLvlX, 3) Then
                Dim lcase1 = Math.Round(Math.Max(pile.MyPile.GetLength() - embeddedLength, 0), 3)
                pile.MyPile.Z = pile.MyPile.Z + lcase1
            End If
            ' Configure water level
            ds.Stages(0).WaterData.Z = GLvlX - 3.0
            ds.Stages(0).WaterData.Mode = 1
            If projectData.ProjectInfo.GroundWaterLevel IsNot Nothing Then
                Dim fwDTW As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(projectData.ProjectInfo.GroundWaterLevel, "tbl_Project", "dbl_DepthToWaterStatic")
                If fwDTW IsNot Nothing Then
                    ds.Stages(0).WaterData.Z = Math.Round(GLvlX - fwDTW.Value, 3)
                End If

            End If

            ' Configure analysis settings
            ds.Stages(0).GeneralInfo.PerformDepthAnalysis = False
            ds.Stages(0).GeneralInfo.PerformSettlementAnalysis = True
            ds.Stages(0).GeneralInfo.BearingCapEquation = 1
            ds.Stages(0).GeneralInfo.Settlement_Ymax = 5.0
            ds.Stages(0).GeneralInfo.MaxDepth = 30.0
            ds.Stages(0).GeneralInfo.DeltaDepth = 0.25
            ' The DFRC value is 50 for install method 2 and 100 for any other method.
            ds.Stages(0).GeneralInfo.DFRC = If(pile.MyPile.PileInstallMethod = 2, 50, 100)
            ds.ConcCodeIndex = 25
            ds.SteelCodeIndex = 37
            ds.MySteelCode = ds.SteelCodeIndex
            ds.MySupportConcCodeALL = ds.ConcCodeIndex
            ' Apply settings
            ds.UseCustomLineMode = False
            ds.SurfaceLines = New List(Of SurfaceLineModule.SurfaceLine)
            ds.ApplyAxialGeoSuggestedSettings()


            ' The pile's load is reset here; LinkFHWALoadTestsToFoundationFixed later overwrites
            ' FZ per stage when tests match.
            ds.Anchors3(0).ResetLoad(0, 100, 0, 0)
            ' Add assembly offset from comments
            If Not String.IsNullOrEmpty(foundation.Remarks) Then
                ApplyFHWAConstructionEffects(ds, foundation.Remarks)
            End If
            ' Ground profile bounds copy the project box computed above.
            ds.GroundProfile.Xmin = ds.ProjectInfo.Left
            ds.GroundProfile.Xmax = ds.ProjectInfo.Right
            ds.GroundProfile.Ymax = ds.ProjectInfo.Top
            ds.GroundProfile.Ymin = ds.ProjectInfo.Bottom

            ' Geometry is replaced by ProjectInfo at the end, after both were reset separately
            ' earlier.
            ds.Geometry = ds.ProjectInfo

        Catch ex As Exception
            ' On failure the design section keeps whatever was set before the exception.
            Console.WriteLine($"Error configuring design section: {ex.Message}")
        End Try
    End Sub


    ''' <summary>
    ''' Create a foundation-level loading test on a build
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <param name="foundation"></param>
    ''' <param name="loadTests"></param>
    Private Sub LinkFHWALoadTestsToFoundationFixed(ByRef ds As SummaryTableBuilder.DesignSection, foundation As FHWAFoundation, loadTests As List(Of FHWALoadTest))
        ' Tests are filtered by PileKey, or by Easting and Northing within 0.001 of the
        ' foundation. This filtered list only decides whether to continue; stages are built from
        ' the global MOD_LoadTest.LoadTestRecords.
        Try
            ' Early exit if no load tests
            Dim fndLoadTests As List(Of FHWALoadTest) = loadTests?.Where(Function(test) test.PileKey = foundation.PileDesignation OrElse
                               (test.Easting IsNot Nothing AndAlso
                               Math.Abs(CDbl(test.Easting - foundation.Easting)) < 0.001 AndAlso
                               Math.Abs(CDbl(test.Northing - foundation.Northing)) < 0.001)).ToList()

            ' When loadTests is Nothing, ?.Count gives Nothing, and Nothing > 0 is treated as
            ' False, so the Else branch runs.
            If fndLoadTests?.Count > 0 Then
                Console.WriteLine($"Found {fndLoadTests.Count} load tests for foundation {foundation.PileDesignation}")

                ' CREATE A DESIGN SECTION FOR A LOADING TEST 
                ' First, add a loading test to the project if not already present
                Dim loadTestIndex As Integer = -1

                ' Try to find a matching load test
                If MOD_LoadTest.LoadTestRecords IsNot Nothing AndAlso MOD_LoadTest.LoadTestRecords.Length > 0 Then
                    ' The primary test is the first record whose PileID equals the designation or
                    ' FoundationKey, or whose Name merely contains the designation. That check is
                    ' looser than IsExactPileMatch; for example, "P1" matches a name holding
                    ' "P12".
                    For i = 0 To MOD_LoadTest.LoadTestRecords.GetUpperBound(0)
                        If MOD_LoadTest.LoadTestRecords(i) IsNot Nothing AndAlso
                       (MOD_LoadTest.LoadTestRecords(i).PileID = foundation.PileDesignation OrElse
                        MOD_LoadTest.LoadTestRecords(i).PileID = foundation.FoundationKey.ToString() OrElse
                        MOD_LoadTest.LoadTestRecords(i).Name.Contains(foundation.PileDesignation)) Then
                            loadTestIndex = i
                            Exit For
                        End If
                    Next
                End If
                ' Set the load test index if found
                If loadTestIndex >= 0 Then
                    ds.Stages(0).LoadTestIndex = loadTestIndex
                    ds.Stages(0).Name = $"Test: {MOD_LoadTest.LoadTestRecords(loadTestIndex).Name}"
                    ds.Name = ds.Name + $" - Test: {MOD_LoadTest.LoadTestRecords(loadTestIndex).Name}"

                    ' Turn on settlement analysis for the first stage
                    ds.Stages(0).GeneralInfo.PerformSettlementAnalysis = True
                    ds.Stages(0).GeneralInfo.PerformDepthAnalysis = False
                    ds.Stages(0).GeneralInfo.Settlement_Ymax = 5.0 ' default
                    ds.Stages(0).GeneralInfo.MaxDepth = 30.0
                    ds.Stages(0).GeneralInfo.DeltaDepth = 0.25
                    ' This overwrites the 5.0 set just above with the test's own maximum from
                    ' ReturnMaxY(5).
                    ds.Stages(0).GeneralInfo.Settlement_Ymax = MOD_LoadTest.LoadTestRecords(loadTestIndex).ReturnMaxY(5)

                    Console.WriteLine($"Assigned load test index {loadTestIndex} to design section {ds.Name}")
                Else
                    Console.WriteLine($"Warning: Could not find matching load test for foundation {foundation.PileDesignation}")
                    ' Set a default load test index
                    ds.Stages(0).LoadTestIndex = -1
                End If

                ' If we have multiple load tests, add stages for the additional tests
                If MOD_LoadTest.LoadTestRecords IsNot Nothing AndAlso MOD_LoadTest.LoadTestRecords.Length > 1 Then
                    ' Without a primary match, loadTestIndex is -1, so i <> loadTestIndex holds
                    ' for every record. All exact matches then become extra stages while stage 0
                    ' keeps -1.
                    Dim additionalTestIndices As New List(Of Integer)
                    For i As Integer = 0 To MOD_LoadTest.LoadTestRecords.GetUpperBound(0)
                        If MOD_LoadTest.LoadTestRecords(i) IsNot Nothing AndAlso i <> loadTestIndex AndAlso
                       (MOD_LoadTest.LoadTestRecords(i).PileID = foundation.PileDesignation OrElse
                        MOD_LoadTest.LoadTestRecords(i).PileID = foundation.FoundationKey.ToString() OrElse
                        IsExactPileMatch(MOD_LoadTest.LoadTestRecords(i).Name, foundation.PileDesignation)) Then
                            additionalTestIndices.Add(i)
                        End If
                    Next
                    ' Add additional stages for each test
                    For s As Integer = 0 To additionalTestIndices.Count - 1
                        ' Extra stages are numbered from 1 because stage 0 holds the primary test.
                        Dim i As Integer = s + 1
                        ds.AddStage(ds.Stages, i)
                        ds.Stages(i).LoadTestIndex = additionalTestIndices(s)
                        ds.Stages(i).Name = $"Test: {MOD_LoadTest.LoadTestRecords(additionalTestIndices(s)).Name}"

                        ' Turn on settlement analysis for this stage
                        ds.Stages(i).GeneralInfo.PerformSettlementAnalysis = True
                        ds.Stages(i).GeneralInfo.PerformDepthAnalysis = False
                        ds.Stages(i).GeneralInfo.Settlement_Ymax = 5.0

                        Console.WriteLine($"Added additional stage {i} with load test index {additionalTestIndices(s)}")
                    Next
                End If

                If ds.Anchors3.Count > 0 Then
                    ' Turning off IsSameAllStages lets each stage carry its own FZ below.
                    ds.Anchors3(0).MyLoads.MyLoads(0).IsSameAllStages = False

                    ' The loop includes GetNumberOfStages, which serves as the last stage index.
                    ' FZ is +1 for compression tests and -1 for tension tests; stages without a
                    ' valid index are left as they are.
                    For i As Integer = 0 To ds.GetNumberOfStages
                        If ds.Stages(i).LoadTestIndex >= 0 AndAlso ds.Stages(i).LoadTestIndex <= MOD_LoadTest.LoadTestRecords.GetUpperBound(0) Then
                            If MOD_LoadTest.LoadTestRecords(ds.Stages(i).LoadTestIndex).IsTensionTest Then
                                ds.Anchors3(0).MyLoads.MyLoads(0).VAL(i).FZ = -1.0
                            Else
                                ds.Anchors3(0).MyLoads.MyLoads(0).VAL(i).FZ = 1.0
                            End If
                        End If
                    Next
                End If

                'Check for lateral load test 

                'Lateral Load Tests
                If MOD_LoadTest.LoadTestRecordsLat IsNot Nothing AndAlso MOD_LoadTest.LoadTestRecordsLat.Length > 0 Then
                    Dim latTestIndices As New List(Of Integer)

                    For i As Integer = 0 To MOD_LoadTest.LoadTestRecordsLat.GetUpperBound(0)
                        If MOD_LoadTest.LoadTestRecordsLat(i) IsNot Nothing AndAlso
                       (MOD_LoadTest.LoadTestRecordsLat(i).PileID = foundation.PileDesignation OrElse
                        MOD_LoadTest.LoadTestRecordsLat(i).PileID = foundation.FoundationKey.ToString() OrElse
                        IsExactPileMatch(MOD_LoadTest.LoadTestRecordsLat(i).Name, foundation.PileDesignation)) Then
                            latTestIndices.Add(i)
                        End If
                    Next

                    ' Add stages for lateral load tests
                    If latTestIndices.Count > 0 Then
                        ' Lateral stages are appended after the last existing stage; for example,
                        ' with last index 2 and two lateral tests, they become stages 3 and 4.
                        Dim latstartStageIndex As Integer = ds.GetNumberOfStages()

                        ' Add additional stages for lateral load tests
                        For l As Integer = 0 To latTestIndices.Count - 1
                            Dim newStageIndex As Integer = latstartStageIndex + l + 1

                            If newStageIndex > ds.GetNumberOfStages() Then
                                ds.AddStage(ds.Stages, newStageIndex)
                            End If

                            ' Set lateral load test index
                            ds.Stages(newStageIndex).SafetyFactorMode = latTestIndices(l)
                            ds.Stages(newStageIndex).Name = $"Lat Test: {MOD_LoadTest.LoadTestRecordsLat(latTestIndices(l)).Name}"

                            Console.WriteLine($"Added lateral load test index {latTestIndices(l)} to stage {newStageIndex}")
                        Next
                    End If
                End If

            Else
                Console.WriteLine($"No load tests found for foundation {foundation.PileDesignation}")
                ds.Stages(0).LoadTestIndex = -1
            End If

        Catch ex As Exception
            ' Only stage 0's index is reset here; stages added before the failure remain.
            Console.WriteLine($"Error linking load tests for foundation {foundation.PileDesignation}: {ex.Message}")
            ' Initialize load test index to -1 to avoid errors
            ds.Stages(0).LoadTestIndex = -1
        End Try
    End Sub

    ' Checks for an exact match of the pile designation among the parts of the test name
    Private Function IsExactPileMatch(testName As String, pileDesignation As String) As Boolean
        ' The name is split on space, hyphen, underscore and period, and one token must equal the
        ' designation ignoring case. For example, "LT-P12_A" gives LT, P12 and A, which matches
        ' "p12" but not "P1". A Nothing name throws.
        Dim parts = testName.Split(New String() {" ", "-", "_", "."}, StringSplitOptions.RemoveEmptyEntries)
        Return parts.Contains(pileDesignation, StringComparer.OrdinalIgnoreCase)
    End Function


    Private Function FindBestMatchingBoringFHWAFixed(borings As List(Of BoringHelpers.Boring), foundation As FHWAFoundation, ByRef iDS As Integer) As Integer
        Try

            ' First try to match by name
            Dim boringIndex As Integer = BoringHelpers.Boring.ReturnIndexFromName(borings, foundation.PileDesignation)
            ' A name match counts only at index 1 or above; index 0 is treated like no match.
            If boringIndex > 0 Then
                Return boringIndex
            End If

            ' Try to match by coordinates
            If borings IsNot Nothing AndAlso borings.Count > 1 AndAlso
           foundation.Latitude.HasValue AndAlso foundation.Longitude.HasValue Then

                ' Index 1 is kept if either coordinate fails to convert.
                Dim bestMatchIndex As Integer = 1
                Dim bestDistance As Double = Double.MaxValue

                ' Longitude and latitude are scaled by 100000 before conversion to easting and
                ' northing.
                Dim FND_EAST = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(foundation.Longitude * 100000, "tbl_DeepFoundation", "dbl_Easting")
                Dim FND_NORTH = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(foundation.Latitude * 100000, "tbl_DeepFoundation", "dbl_Northing")
                If FND_EAST.HasValue And FND_NORTH.HasValue Then
                    ' The search starts at index 1 and picks the nearest boring by straight-line
                    ' distance; on a tie, the earlier index stays.
                    For i As Integer = 1 To borings.Count - 1
                        Dim candidate = borings(i)
                        Dim distance = Math.Sqrt((candidate.X - FND_EAST.Value) ^ 2 + (candidate.Y - FND_NORTH.Value) ^ 2)

                        If distance < bestDistance Then
                            bestDistance = distance
                            bestMatchIndex = i
                        End If
                    Next
                End If

                Return bestMatchIndex
            End If

            ' Default to the 1st boring as a last resort
            Return Math.Min(Math.Max(1, iDS + 1), borings.Count - 1)

        Catch ex As Exception
            Console.WriteLine($"Error finding matching boring: {ex.Message}")
            ' The catch returns 1; a Nothing boring list also ends here, since borings.Count
            ' throws.
            Return 1 ' Default to 1st boring
        End Try
    End Function
End Module
