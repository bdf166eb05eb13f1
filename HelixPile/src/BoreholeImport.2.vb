Partial Module BoreholeImport

    Partial Public Class BoreholeRowExtractor
        ''' <summary>
        ''' Converts project piles to DeepFoundations project elements
        ''' </summary>
        ''' <param name="dd"></param>
        ''' <param name="ee"></param>
        ''' <param name="index"></param>
        Public Sub ImportPilesToDeepFND(ByRef dd As ProjectData2, ByRef ee As CountryLookup.ProjectModel, Optional ByRef index As Integer = -1)

            ' Treats each entry of dd.ShearBoxTests as a pile: it builds the pile, fills or
            ' appends the design section at the next index, and sets that section's stages, water,
            ' pressure profile and load-test cases. The ByRef index advances once per pile, so
            ' numbering continues across calls. iter tracks the position in ShearBoxTests so the
            ' previous pile can be read.
            Dim iter As Integer = -1
            ' Tip values applied to piles whose remarks contain "non". They default to 3400 and
            ' 600.
            Dim IDNNON As Double = 3400
            Dim TIPNON As Double = 600


            ' The match is a case-insensitive substring test, so any project name containing "non"
            ' switches the tip values to 300 and 610.
            If dd.ProjectInfo.Name IsNot Nothing Then
                If dd.ProjectInfo.Name.ToLower.Contains("non") Then
                    IDNNON = 300
                    TIPNON = 610
                End If
            End If

            Dim pressureenvelopes As New List(Of UnitConversions.PressureProfile)
            Dim bar As Double = 0
            ' bar stays 0 unless Contractor parses as a number. It is passed with 5 to
            ' GeneratePressureEnvelopes.
            If dd.ProjectInfo IsNot Nothing Then
                Dim ga = SafeParseDouble(dd.ProjectInfo.Contractor)
                If ga IsNot Nothing Then
                    bar = ga
                End If
            End If


            'create PRESSUREENVELOPES
            If dd.PressureRecords IsNot Nothing Then
                If dd.PressureRecords.Count > 0 Then
                    pressureenvelopes = GeneratePressureEnvelopes(dd.PressureRecords, bar, 5)
                End If
            End If

            'CHECK IF SPT BORINGS EXIST !!!
            Dim bo As BoringHelpers.Boring
            ' Borings are read from index 1 onward below. When the list holds a single entry, a
            ' default boring with Ko 0.65 in its first layer is appended so that index 1 exists.
            If ee.Borings.Count = 1 Then
                bo = New BoringHelpers.Boring(False, False) With {.Name = "Default Boring"}
                bo.Layers(1).Ko = 0.65 'Default SM
                ee.Borings.Add(bo)
            End If

            Dim borindex As Integer = -1
            For Each p In dd.ShearBoxTests  'for each wall create a design section

                iter = iter + 1

                ' An exception while setting up one pile is caught at the end of the loop body.
                ' The rest of that pile's setup is skipped and the next pile is processed, and
                ' index may already have advanced by then.
                Try


                    ' A missing length is inherited from the previous pile when that pile has one;
                    ' the first pile defaults to 5. Earlier piles are filled in place, so a run of
                    ' piles without lengths all inherit the last known value.
                    If p.Length Is Nothing Then
                        If iter > 0 Then
                            If dd.ShearBoxTests(iter - 1).Length.HasValue Then
                                p.Length = dd.ShearBoxTests(iter - 1).Length
                            End If
                        Else
                            p.Length = 5
                        End If
                    End If

                    ' Width is inherited the same way. For the first pile it falls back to
                    ' Contractor converted with CDbl, or to 0 when Contractor is Nothing; a
                    ' conversion that throws sends that pile to the catch.
                    If p.Width Is Nothing Then
                        If iter > 0 Then
                            If dd.ShearBoxTests(iter - 1).Width.HasValue Then
                                p.Width = dd.ShearBoxTests(iter - 1).Width
                            End If
                        Else
                            If dd.ProjectInfo.Contractor IsNot Nothing Then
                                p.Width = CDbl(dd.ProjectInfo.Contractor)
                            Else
                                p.Width = 0
                            End If
                        End If
                    End If
                    'Create New DesignSection
                    Dim nsec = New MOD_PileClass.Pile

                    nsec.MyPile.Name = p.Id

                    Dim Len As Double = 0 'm
                    Dim PhiDouble As Boolean = False

                    ' Categories beginning with "ac" or "h", in any case, are set up as helical
                    ' piles; every other category goes to the non-helical branch.
                    If p.Category.ToLower.StartsWith("ac") Or p.Category.ToLower.StartsWith("h") Then
                        Dim nhsect = ImportHelicalSection(p, nsec, ee.Borings(1), borindex, ee.GeneralInfo)
                        Dim lsec As New HelixPile.Lsection(2, 0)

                        ' ExtraSettings grows by one slot per helical pile. helicalndx becomes the
                        ' old upper bound plus one, or 0 when the array is Nothing, and the pile's
                        ' Index points at that slot.
                        Dim helicalndx As Integer = -1
                        If ee.ExtraSettings IsNot Nothing Then
                            helicalndx = ee.ExtraSettings.GetUpperBound(0)
                        End If
                        helicalndx = helicalndx + 1
                        ReDim Preserve ee.ExtraSettings(helicalndx)
                        ee.ExtraSettings(helicalndx) = New MOD_Helical.Helical_Anchor
                        nhsect.Copy(nhsect, ee.ExtraSettings(helicalndx))


                        ' The single length section runs from 20 to the pile length in one
                        ' increment, with NonHelicalIndex 0 for helical piles.
                        lsec.LowerBound = 20

                        lsec.UpperBound = CSng(p.Length)
                        lsec.Increment = CSng(p.Length)
                        lsec.NonHelicalIndex = 0

                        nsec.MyPile.Index = helicalndx

                        nsec.MyPile.Li.Add(lsec)
                        ' A 17.5 free part splits the total length, so a length of 40 gives Lfix
                        ' 22.5 and Lfree 17.5.
                        nsec.MyPile.Lfix = p.Length - 17.5
                        nsec.MyPile.Lfree = 17.5

                        ' Plate positions are generated after Index and Li are set, with the full
                        ' ExtraSettings array passed in.
                        nsec.MyPile.GeneratePlatePositions(False, ee.ExtraSettings)
                        nsec.MyPile.GeneralType = 1
                        nsec.MyPile.kUnbraced = 0.65
                        nsec.MyPile.Redim_Support_Nstages(0)
                        nsec.Redim_ResultsNstages(0, False)
                        nsec.MyPile.IsActive(0) = True

                    Else
                        Dim nonhelicsect = ImportPileNonHelicalSection(p, nsec, ee.Borings(1), borindex)
                        ' countold and countnew bracket the AddRange, so their difference is the
                        ' number of sections the importer returned. The new sections occupy
                        ' indices countold+1 to countnew.
                        Dim countold As Integer = CountryLookup.NonHelicalSections.Count - 1
                        CountryLookup.NonHelicalSections.AddRange(nonhelicsect)
                        Dim countnew As Integer = CountryLookup.NonHelicalSections.Count - 1
                        Dim nonhelicindex As Integer = CountryLookup.NonHelicalSections.Count - 1
                        ' When exactly one section was added, a single length section runs from 20
                        ' to the pile length and uses that section's index.
                        If countnew - countold = 1 Then
                            Dim lsec As New HelixPile.Lsection(2, 0)
                            lsec.LowerBound = 20
                            lsec.UpperBound = CSng(p.Length)
                            lsec.Increment = CSng(p.Length)
                            lsec.NonHelicalIndex = nonhelicindex
                            nsec.MyPile.Li.Add(lsec)

                        Else
                            'ADD 2 LAYERS
                            Dim lstart As Double = 0 'cause the p.Length is the total length
                            ' Otherwise sections are stacked from 0 in sleeves of 17.5. The sleeve
                            ' is 50 for install method 17 with a pile type that is positive and
                            ' not 16. This check reads the pile's values as they stand at this
                            ' point.
                            Dim lsleeve As Double = 17.5
                            Dim reduce As Boolean = False
                            If nsec.MyPile.PileInstallMethod = 17 Then
                                If nsec.MyPile.PileTypeDD > 0 And Not (nsec.MyPile.PileTypeDD = 16) Then
                                    lsleeve = 50
                                    reduce = True
                                End If
                            End If

                            If reduce = False Then
                                ' Sections are stacked from the newest index down. With countold 4
                                ' and countnew 6, index 6 covers 0–17.5 and index 5 covers
                                ' 17.5–35, which leaves lstart at 35.
                                For iii As Integer = countnew To countold + 1 Step -1
                                    Dim l = New HelixPile.Lsection(2, 0) With {
                                        .LowerBound = CSng(lstart),
                                        .UpperBound = CSng(lstart + lsleeve),
                                        .Increment = .UpperBound - .LowerBound,
                                        .NonHelicalIndex = iii
                                    }
                                    nsec.MyPile.Li.Add(l)
                                    lstart = lstart + lsleeve
                                Next
                            Else
                                'CASE OF INSTALLATION WITH REMOVAL OF THE BASE OF THE CASING
                                'FIRST ALL SLEEVE AND THEN SOLID SECTION

                                Dim l = New HelixPile.Lsection(2, 0) With {
                                    .LowerBound = CSng(lstart)}
                                ' With the casing base removed, the section at countold+1 runs
                                ' from 0 to the length minus 50, and the newest section covers the
                                ' final 50 above it. A length of 60 gives 0–10 and 10–60, and
                                ' lstart ends at 50.
                                l.UpperBound = CSng(lstart + p.Length - lsleeve)
                                l.Increment = l.UpperBound - l.LowerBound
                                l.NonHelicalIndex = countold + 1
                                nsec.MyPile.Li.Add(l)



                                Dim l2 = New HelixPile.Lsection(2, 0) With {
                                    .LowerBound = l.UpperBound}
                                l2.UpperBound = CSng(l.UpperBound + lsleeve)
                                l2.Increment = l2.UpperBound - l2.LowerBound
                                l2.NonHelicalIndex = countnew

                                nsec.MyPile.Li.Add(l2)
                                lstart += lsleeve

                            End If
                            'END OF THAT CASE
                            If lstart >= p.Length Then
                                ' When the stacked sleeves reach or pass the pile length, the
                                ' excess is kept in Len and later added to Z. In the 35 example, a
                                ' pile of length 30 gets Len 5.
                                Len = lstart - p.Length
                            End If
                        End If

                        ' Free length defaults to 15. It is replaced by Capacity when Capacity has
                        ' a value and Material contains "ph" or the other listed text.
                        nsec.MyPile.Lfree = 15
                        If p.Capacity.HasValue Then
                            If p.Material.ToLower.Contains("ph") Or p.Material.ToLower.Contains("[unreadable]") Then
                                nsec.MyPile.Lfree = p.Capacity.Value
                            End If
                        End If
                        If p.Category IsNot Nothing Then
                            ' An "rc" pile whose lower-cased Name3 contains Φ gets install method
                            ' 17 and type 16. It also sets PhiDouble, which later selects adhesion
                            ' mode 1 with Cmult 2.0.
                            If p.Category.ToLower = "rc" Then
                                If p.Name3 IsNot Nothing Then
                                    'get d
                                    If p.Name3.ToLower.Contains("Φ") Then
                                        nsec.MyPile.PileInstallMethod = 17
                                        nsec.MyPile.PileTypeDD = 16
                                        PhiDouble = True

                                    End If
                                End If
                            End If
                        End If

                        ' Fixed length is the pile length minus the free length read from
                        ' nsec.Lfree.
                        nsec.MyPile.Lfix = p.Length - nsec.Lfree
                        nsec.MyPile.kUnbraced = 0.65
                        nsec.MyPile.Redim_Support_Nstages(0)
                        nsec.Redim_ResultsNstages(0, False)
                        nsec.MyPile.IsActive(0) = True
                        If p.Finish IsNot Nothing Then
                            nsec.MyPile.DrillingFluid = RecognizeDrillingFluid(p.Finish)
                        End If
                    End If
                    ' Z is the pile width when one is given. A width of exactly 0 is replaced by
                    ' Contractor when that converts to a number, and a failed conversion is
                    ' ignored. Without a width, a non-empty Contractor is used directly.
                    If p.Width IsNot Nothing Then
                        nsec.MyPile.Z = p.Width
                        If nsec.MyPile.Z = 0 Then
                            If dd.ProjectInfo.Contractor <> "" Then
                                Try
                                    Dim Planea As Double = dd.ProjectInfo.Contractor
                                    nsec.MyPile.Z = Planea
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    Else
                        If dd.ProjectInfo.Contractor IsNot Nothing Then
                            If dd.ProjectInfo.Contractor <> "" Then
                                nsec.MyPile.Z = CDbl(dd.ProjectInfo.Contractor)
                            End If
                        End If
                    End If
                    ' planeinitial keeps the level before Len is added and is used for the ground
                    ' surface and the water level.
                    Dim planeinitial As Double = nsec.MyPile.Z
                    nsec.MyPile.Z += Len

                    ' A design section is appended only when index passes the current upper bound,
                    ' so existing sections at that index are reused and overwritten.
                    index = index + 1

                    Dim UB As Integer = ee.DesignSections.GetUpperBound(0)
                    If index > UB Then SummaryTableBuilder.ADD_DesignSection(ee.DesignSections, False)
                    Dim d As SummaryTableBuilder.DesignSection = ee.DesignSections(index)

                    ' Math.Max keeps the boring index at 1 or above, so any lower result from the
                    ' name lookup falls back to boring 1.
                    d.BoringIndex = Math.Max(1, BoringHelpers.Boring.ReturnIndexFromName(ee.Borings, nsec.MyPile.Name))
                    If p.Width IsNot Nothing Then
                        ' When a width is given and the boring top is above 0, a negative Z is
                        ' read as relative to that top. A top of 12 and Z of -3 give Z 9, which
                        ' also becomes planeinitial.
                        If nsec.MyPile.Z < 0 Then
                            If ee.Borings(d.BoringIndex).EL(1) > 0 Then
                                nsec.MyPile.Z = ee.Borings(d.BoringIndex).EL(1) + nsec.MyPile.Z
                                planeinitial = nsec.MyPile.Z
                            End If
                        End If
                    End If

                    d.ResetStages(0)
                    d.Anchors3 = New List(Of MOD_PileClass.Pile)
                    Dim nwalls As Integer = d.GetNumberOfWalls
                    ' The loop bound is inclusive, so GetNumberOfWalls is treated as the last wall
                    ' index, and every wall gets groundwater height 5.
                    For iww As Integer = 0 To nwalls
                        d.Walls(iww).GroundWater.Height = 5
                    Next
                    d.Anchors3.Add(nsec)

                    ' The section extends 5 above Z and 5 below the tip, so Z 10, Lfix 22.5 and
                    ' Lfree 17.5 give top 15 and bottom -35. Left and right are fixed at -6 and 6.
                    d.ProjectInfo.Top = nsec.Z + 5
                    d.ProjectInfo.Name = "Location " & p.Id
                    d.ProjectInfo.Bottom = nsec.Z - nsec.Lfix - nsec.Lfree - 5
                    d.ProjectInfo.Right = 6
                    d.ProjectInfo.Left = -6

                    d.Stages(0).LeftSurface = New GraphDrawing2.DataPoint(2) {}
                    d.Stages(0).LeftSurface(0).X = d.ProjectInfo.Left
                    d.Stages(0).LeftSurface(1).X = d.ProjectInfo.Right

                    ' The ground surface lies flat at planeinitial, and water defaults to 0.3
                    ' below it.
                    d.Stages(0).LeftSurface(0).Y = planeinitial
                    d.Stages(0).LeftSurface(1).Y = planeinitial
                    d.Stages(0).WaterData.Z = planeinitial - 0.3
                    d.Stages(0).WaterData.Mode = 1

                    ' With a project Elevation, water is set that far below the higher of
                    ' planeinitial and the boring top. planeinitial 10, top 12 and Elevation 2
                    ' give 10.
                    If dd.ProjectInfo.Elevation IsNot Nothing Then
                        d.Stages(0).WaterData.Z = Math.Max(planeinitial, ee.Borings(d.BoringIndex).EL(1)) - dd.ProjectInfo.Elevation 'change at 5.2
                    End If

                    d.Stages(0).GeneralInfo.PerformDepthAnalysis = False
                    d.Stages(0).GeneralInfo.BearingCapEquation = 1
                    ' DFRC is 2.0, lowered to 1.8 for install method 3.
                    d.Stages(0).GeneralInfo.DFRC = 2.0
                    'change DFRC
                    If d.Anchors3(0).MyPile.PileInstallMethod = 3 Then
                        d.Stages(0).GeneralInfo.DFRC = 1.8
                    End If

                    Dim indexenvelope As Integer = -1
                    Dim indexenvelopeID As Integer = -1
                    ' An envelope named after the pile id is preferred over the one named
                    ' "DEFAULT". The chosen envelope's Clone is assigned and water mode becomes
                    ' 15. With neither, the new empty profile and the earlier water mode stay.
                    d.Stages(0).UPRESSL = New UnitConversions.PressureProfile

                    If pressureenvelopes IsNot Nothing Then
                        indexenvelope = UnitConversions.PressureProfile.ReturnIndexFromName(pressureenvelopes, "DEFAULT")
                        indexenvelopeID = UnitConversions.PressureProfile.ReturnIndexFromName(pressureenvelopes, p.Id)
                        If indexenvelopeID >= 0 Then
                            d.Stages(0).UPRESSL = pressureenvelopes(indexenvelopeID).Clone
                            d.Stages(0).WaterData.Mode = 15
                        Else
                            If indexenvelope >= 0 Then
                                d.Stages(0).UPRESSL = pressureenvelopes(indexenvelope).Clone
                                d.Stages(0).WaterData.Mode = 15
                            End If

                        End If

                    End If

                    d.UseCustomLineMode = False
                    d.SurfaceLines = New List(Of SurfaceLineModule.SurfaceLine)
                    d.ApplyAxialGeoSuggestedSettings()
                    d.Anchors3(0).ResetLoad(0, 1, 0, 0)

                    d.Stages(0).LoadTestIndex = LoadTestModule.LoadTestData.ReturnIndexFromPileID(CountryLookup.LoadTestRecords, p.Id)
                    ' A boring whose top elevation is 0 is moved by (0, Z) when Z is positive.
                    If ee.Borings(d.BoringIndex).EL(1) = 0 Then
                        If nsec.MyPile.Z > 0 Then
                            ee.Borings(d.BoringIndex).Move(0, nsec.MyPile.Z)
                        End If
                    End If

                    d.SPTindex = -1
                    d.Name = "no." & nsec.MyPile.Name
                    If p.Remarks IsNot Nothing Then
                        If p.Remarks <> "" Then
                            ' Remarks containing both "clipper" and "cpt" select formulation 17
                            ' and add _CptClipperCheck to the section name.
                            If p.Remarks.ToLower.Contains("clipper") And p.Remarks.ToLower.Contains("cpt") Then
                                d.Stages(0).GeneralInfo.BearingCapacityFormulation = 17
                                d.Name = d.Name & "_CptClipperCheck"
                            End If
                        End If
                    End If
                    ' The concrete and steel code indices are fixed at 68 and 72 and copied into
                    ' the section's code fields.
                    d.ConcCodeIndex = 68
                    d.SteelCodeIndex = 72
                    d.MySteelCode = d.SteelCodeIndex
                    d.MySupportConcCodeALL = d.ConcCodeIndex
                    d.Stages(0).GeneralInfo.IgnoreCPTsoilStrengths = False

                    ' When a load test matches the pile, stage 0 is named after it and runs
                    ' settlement analysis with Ymax 30, maximum depth 65 and depth step 1.
                    If d.Stages(0).LoadTestIndex >= 0 Then
                        d.Name = d.Name & "_" & CountryLookup.LoadTestRecords(d.Stages(0).LoadTestIndex).Name
                        d.Stages(0).Name = "Case_SettlementCheck_" & CountryLookup.LoadTestRecords(d.Stages(0).LoadTestIndex).Name
                        d.Stages(0).GeneralInfo.PerformSettlementAnalysis = True
                        d.Stages(0).GeneralInfo.PerformDepthAnalysis = False
                        d.Stages(0).GeneralInfo.Settlement_Ymax = 30
                        d.Stages(0).GeneralInfo.MaxDepth = 65
                        d.Stages(0).GeneralInfo.DeltaDepth = 1

                    End If


                    ' Any non-null Remarks enable disturbance effects. "clipper" keeps them on and
                    ' zeroes the tip values; otherwise "non" turns them off and applies IDNNON and
                    ' TIPNON. "4rd" with "cpt" is checked after "non", so when both appear its 480
                    ' and 0 take effect.
                    If p.Remarks IsNot Nothing Then
                        d.Stages(0).GeneralInfo.ConsiderDisturbanceEffects = True
                        If p.Remarks.ToLower.Contains("clipper") Then
                            d.Stages(0).GeneralInfo.ConsiderDisturbanceEffects = True
                            d.Stages(0).GeneralInfo.ConsiderCustomTipResponse = False
                            d.Stages(0).GeneralInfo.mTipBaseResistance = 0
                            d.Stages(0).GeneralInfo.mTipElasticResponse = 0
                        Else
                            If p.Remarks.ToLower.Contains("non") Then
                                d.Stages(0).GeneralInfo.ConsiderDisturbanceEffects = False
                                d.Stages(0).GeneralInfo.ConsiderCustomTipResponse = True
                                d.Stages(0).GeneralInfo.mTipBaseResistance = IDNNON
                                d.Stages(0).GeneralInfo.mTipElasticResponse = TIPNON
                            End If
                            If p.Remarks.ToLower.Contains("4rd") And p.Remarks.ToLower.Contains("cpt") Then
                                d.Stages(0).GeneralInfo.ConsiderDisturbanceEffects = False
                                d.Stages(0).GeneralInfo.ConsiderCustomTipResponse = True
                                d.Stages(0).GeneralInfo.mTipBaseResistance = 480
                                d.Stages(0).GeneralInfo.mTipElasticResponse = 0
                            End If

                        End If

                    End If

                    d.GroundProfile.Xmin = d.ProjectInfo.Left
                    d.GroundProfile.Xmax = d.ProjectInfo.Right
                    d.GroundProfile.Ymax = d.ProjectInfo.Top
                    d.GroundProfile.Ymin = d.ProjectInfo.Bottom
                    d.Geometry = d.ProjectInfo

                    If PhiDouble Then
                        d.Stages(0).GeneralInfo.MyTB.Adhesion_Mode = 1
                        d.Stages(0).GeneralInfo.MyTB.Cmult = 2.0
                    End If

                    Dim newL As List(Of Integer)

                    ' Each extra load test for the same pile adds a stage, from 1 onward, that
                    ' points at its test.
                    newL = LoadTestModule.LoadTestData.ReturnListFromPileID(CountryLookup.LoadTestRecords, p.Id)

                    If newL IsNot Nothing Then
                        If newL.Count > 1 Then
                            For kk As Integer = 1 To newL.Count - 1
                                d.AddStage(d.Stages, kk)
                                d.Stages(kk).LoadTestIndex = newL(kk)
                                d.Stages(kk).Name = "Case_SettlementCheck_" & CountryLookup.LoadTestRecords(d.Stages(kk).LoadTestIndex).Name
                            Next
                        End If
                    End If

                    ' Each stage with a load test gets a unit axial load whose sign follows the
                    ' test: -1 for a tension test and 1 otherwise. Stages without a test keep
                    ' their existing load.
                    d.Anchors3(0).MyLoads.MyLoads(0).IsSameAllStages = False
                    For ist As Integer = 0 To d.GetNumberOfStages
                        If d.Stages(ist).LoadTestIndex >= 0 Then
                            If CountryLookup.LoadTestRecords(d.Stages(ist).LoadTestIndex).IsTensionTest Then
                                d.Anchors3(0).MyLoads.MyLoads(0).VAL(ist).FZ = -1
                            Else
                                d.Anchors3(0).MyLoads.MyLoads(0).VAL(ist).FZ = 1
                            End If
                        End If
                    Next

                    Dim newLL As List(Of Integer)
                    ' Lateral load tests are assigned from stage 0 up. A stage is added only past
                    ' the stage count taken before the loop, and each stage's fz holds the lateral
                    ' test index used for its name.
                    newLL = LoadTestModule.LoadTestData.ReturnListFromPileID(CountryLookup.LoadTestRecordsLat, p.Id)
                    If newLL IsNot Nothing Then
                        If newLL.Count > 0 Then
                            Dim maxidx As Integer = d.GetNumberOfStages
                            For kk As Integer = 0 To newLL.Count - 1
                                If kk > maxidx Then d.AddStage(d.Stages, kk)
                                d.Stages(kk).fz = newLL(kk)
                                d.Stages(kk).Name = "Case_AxialCheck_" & CountryLookup.LoadTestRecordsLat(d.Stages(kk).fz).Name
                            Next
                        End If
                    End If


                    ' The SPT index is looked up by pile name only when SPT records exist;
                    ' otherwise it stays -1.
                    If ee.SptRecords.Count > 0 Then
                        d.SPTindex = SptAnalysis.BoringRecord.ReturnIndexFromName(ee.SptRecords, nsec.MyPile.Name, True)
                    End If
                Catch ex As Exception
                    iter = iter
                End Try
            Next
            ' When settlement criteria exist, the array is reduced to a single Davisson-based
            ' criterion in the project's unit system.
            If CodeTables.PileSettlementCriteria IsNot Nothing Then
                ReDim Preserve CodeTables.PileSettlementCriteria(0)
                CodeTables.PileSettlementCriteria(0) = New FailureCriteria.CriterionSettings
                CodeTables.PileSettlementCriteria(0).SetFrom_Davisson(ee.GeneralInfo.UnitSystem)
            End If

            'add the non helical section in elements
            Dim noNonHelicalSections As Boolean = False
            ' When ee has no non-helical sections, a default circular concrete section is added.
            ' It is built from fixed wizard inputs and the third rebar entry.
            If ee.NonHelicalSections Is Nothing Then
                noNonHelicalSections = True
            Else
                If ee.NonHelicalSections.Count = 0 Then
                    noNonHelicalSections = True
                End If
            End If
            If noNonHelicalSections Then
                Dim defaultSection As New CircularConcreteSection("here" & CountryLookup.NonHelicalSections.Count)
                defaultSection.WizardInput(290, 21, CountryLookup.Rebars(2).SteelArea, 19, CountryLookup.Rebars(2).Name, 0, 0)
                defaultSection.ParametrizationConcreteSection()
                ' The name given to the constructor is replaced here by ConfigTextTwo followed by
                ' _DEFAULT.
                defaultSection.Name = GeometryHelpers.ConfigTextTwo & "_DEFAULT"
                ee.NonHelicalSections.Add(defaultSection)
            End If


        End Sub
    End Class

End Module
