' Turns each pile record of a parsed Dingo file into its own pile design section of the project
' model. Before the loop it builds pore-pressure envelopes once from the piezometric data, and
' adds a boring named B1 when the project holds exactly one. For each pile it fills in a missing
' length or ground level, sends the pile to ImportPileNonHelicalSection, and appends the resulting
' sections to the shared ModMain.NonHelicalSections pool. It then advances the caller's iDS
' counter and fills that design section with geometry, water, tip, code and load-test settings. A
' failing pile is skipped without stopping the import, and the settlement criteria are reset once
' at the end.
Imports HelixPile.MOD_ImportDingo
Imports HelixPile.MOD_LoadTest

Partial Friend Module MOD_ImportDingo

    Partial Public Class DingoImporter

        ' ============================================================================
        ' IMPORT PILES - Can be called for Piles-only or Combined import
        ' ============================================================================

        Public Sub ImportPilesToDeepFND(ByRef d As DingoFile, ByRef P3 As CountryLookup.ProjectModel, ByRef iDS As Integer)

            ' ===== IMPORT PILES =====
            Dim pileIndex As Integer = -1
            ' Tip multipliers for piles whose remarks say "base grouted". They stay 1.0 unless the
            ' project name itself contains "base grouted", and then become 3.3 for base resistance
            ' and 4.0 for elastic response.
            Dim GW_in_sand_factor As Double = 1.0
            Dim GW_in_int_factor As Double = 1.0

            ' The match is case-insensitive because the name is lower-cased first.
            If d.ProjectInfo.Name IsNot Nothing AndAlso d.ProjectInfo.Name.ToLower.Contains("base grouted") Then
                GW_in_sand_factor = 3.3
                GW_in_int_factor = 4.0
            End If
            ' Reference pressure for the envelopes. It is read from ProjectInfo.Reference, and
            ' GetValueOrDefault turns an unparsable reference into 0.0.
            Dim mypressure As Double
            Dim envelopes As New List(Of UnitConversions.PressureProfile)
            mypressure = 0.0
            If d.ProjectInfo IsNot Nothing Then
                mypressure = SafeParseDouble(d.ProjectInfo.Reference).GetValueOrDefault()
            End If
            ' Without piezometric data, envelopes stays an empty list rather than Nothing, so no
            ' pile later receives a pressure profile from it.
            If d.Piezometric IsNot Nothing AndAlso d.Piezometric.Count > 0 Then
                envelopes = GeneratePressureEnvelopes(d.Piezometric, mypressure, 10)
            End If

            'add a dummy boring if not existing
            If P3.Borings.Count = 1 Then
                'we need to create a new
                Dim MyBor = New BoringHelpers.Boring(False)
                ' The code below reads Borings(1), EL(1) and Layers(1), so it treats these
                ' collections as starting at index 1. Adding B1 when only one entry exists makes
                ' P3.Borings(1) available to every pile.
                MyBor.Name = "B1"
                MyBor.Layers(1).Ko = 0.5
                P3.Borings.Add(MyBor)
            End If

            'we are always attaching to the 1st boring (if multiple are created, or attached later, the attach to the 1st)

            'Create the piles
            Dim purgeboringIndex As Integer = -1
            ' pileIndex is advanced outside the Try, so it stays aligned with d.Piles even when an
            ' earlier pile threw.
            For Each MyPile In d.Piles
                pileIndex += 1
                Try

                    ' Check for required data
                    If MyPile.Length Is Nothing Then
                        ' A missing length is copied from the previous pile, and the first pile
                        ' defaults to 10.0. If the previous pile also has no length, this one
                        ' stays Nothing.
                        If pileIndex > 0 Then
                            If d.Piles.Item(pileIndex - 1).Length IsNot Nothing Then
                                MyPile.Length = d.Piles.Item(pileIndex - 1).Length
                            End If
                        Else
                            MyPile.Length = 10.0
                        End If
                    End If
                    If MyPile.GroundLevel Is Nothing Then
                        If pileIndex > 0 Then
                            If d.Piles.Item(pileIndex - 1).GroundLevel IsNot Nothing Then
                                MyPile.GroundLevel = d.Piles.Item(pileIndex - 1).GroundLevel
                            End If
                        Else
                            ' The first pile's ground level comes from ProjectInfo.Reference. CDbl
                            ' throws on non-numeric text, which sends the whole pile to the Catch
                            ' below.
                            If d.ProjectInfo.Reference IsNot Nothing Then
                                MyPile.GroundLevel = CDbl(d.ProjectInfo.Reference)
                            Else
                                MyPile.GroundLevel = 0.0
                            End If
                        End If
                    End If

                    Dim newPile As New MOD_PileClass.Pile

                    ' The pile name is the Dingo Id. It is later used to find the boring, the SPT
                    ' record and the load tests for this pile.
                    newPile.MyPile.Name = MyPile.Id

                    ' === KEY SECTION: Create helical pile ===
                    Dim mySec = ImportPileNonHelicalSection(MyPile, newPile, P3.Borings(1), purgeboringIndex)
                    ' FirstSection is captured before AddRange, so LastSection minus FirstSection
                    ' equals the number of sections just added. Example: a pool of 5 gives
                    ' FirstSection 4; adding one section gives LastSection 5 and a difference of
                    ' 1.
                    Dim FirstSection As Integer = ModMain.NonHelicalSections.Count - 1
                    ModMain.NonHelicalSections.AddRange(mySec) 'add the NH sections to the common pool

                    Dim LastSection As Integer = ModMain.NonHelicalSections.Count - 1
                    Dim TotalLengthToExcavate As Double = 0.0

                    ' A single section covers the whole pile length in one increment from 0 to
                    ' Length.
                    If LastSection - FirstSection = 1 Then
                        'add one equivalent 0th section
                        Dim MyNHsection As New Lsection(3, 0)
                        MyNHsection.LowerBound = 0
                        MyNHsection.UpperBound = CSng(MyPile.Length)
                        MyNHsection.Increment = CSng(MyPile.Length)
                        MyNHsection.NonHelicalIndex = LastSection
                        newPile.MyPile.Li.Add(MyNHsection)
                    Else
                        ' Several sections are stacked in fixed 3.66 steps. The walk runs from the
                        ' last added pool entry back to the first, so the top slice points to the
                        ' last one.
                        Dim currL As Double = 0.0
                        Dim defLen As Double = 3.66
                        For j As Integer = LastSection To FirstSection + 1 Step -1
                            Dim MyNHsection As New Lsection(3, 0)
                            MyNHsection.LowerBound = currL
                            MyNHsection.UpperBound = currL + defLen
                            MyNHsection.Increment = MyNHsection.UpperBound - MyNHsection.LowerBound
                            MyNHsection.NonHelicalIndex = j
                            newPile.MyPile.Li.Add(MyNHsection)
                            currL += defLen
                        Next
                        ' Example: 3 sections on a 10.0 pile give slices 0–3.66, 3.66–7.32 and
                        ' 7.32–10.98. currL is then 10.98, so TotalLengthToExcavate is 0.98.
                        If currL >= MyPile.Length Then TotalLengthToExcavate = currL - MyPile.Length
                    End If

                    ' Free length defaults to 0.1. It becomes the casing depth only when the
                    ' casing type mentions "sleeve" or "inner".
                    newPile.MyPile.Lfree = 0.1
                    If MyPile.CasingDepth IsNot Nothing Then
                        If MyPile.CasingType IsNot Nothing AndAlso (MyPile.CasingType.ToLower.Contains("sleeve") Or MyPile.CasingType.ToLower.Contains("inner")) Then
                            newPile.MyPile.Lfree = MyPile.CasingDepth
                        End If
                    End If
                    Dim IsGEWI As Boolean = False
                    ' A pile counts as GEWI only when the installation method is exactly "misc"
                    ' and the material contains "gewi". It then gets install method 6, and the
                    ' adhesion settings are applied further down.
                    If MyPile.InstallationMethod IsNot Nothing AndAlso MyPile.InstallationMethod.ToLower = "misc" AndAlso MyPile.Material IsNot Nothing AndAlso MyPile.Material.ToLower.Contains("gewi") Then
                        newPile.MyPile.PileInstallMethod = 6
                        IsGEWI = True
                    End If

                    ' The fixed length is whatever remains of the pile after the free length.
                    newPile.MyPile.Lfix = MyPile.Length - newPile.Lfree
                    newPile.MyPile.kUnbraced = 1.0

                    ' Support and result arrays are sized for stage 0 before IsActive(0) is
                    ' written.
                    newPile.MyPile.Redim_Support_Nstages(0)
                    newPile.Redim_ResultsNstages(0, False)

                    newPile.MyPile.IsActive(0) = True

                    ' Set drilling fluid (only for display/reporting)
                    If MyPile.SupportFluid IsNot Nothing Then
                        newPile.MyPile.DrillingFluid = RecognizeDrillingFluid(MyPile.SupportFluid)
                    End If

                    ' Set elevation data
                    If MyPile.GroundLevel IsNot Nothing Then
                        newPile.MyPile.Z = CDbl(MyPile.GroundLevel)
                        ' The Then branch is empty on purpose, so Reference replaces Z only when Z
                        ' is 0.0 and Reference is non-empty. In VB a Nothing string equals "", so
                        ' Nothing also keeps Z. A failed conversion leaves Z at 0.0.
                        If newPile.MyPile.Z <> 0.0 OrElse d.ProjectInfo.Reference = "" Then
                        Else
                            Try
                                Dim gldouble As Double = CDbl(d.ProjectInfo.Reference)
                                newPile.MyPile.Z = gldouble
                            Catch ex As Exception

                            End Try
                        End If
                    ElseIf d.ProjectInfo.Reference IsNot Nothing AndAlso d.ProjectInfo.Reference <> "" Then
                        ' With no ground level on the pile, the head takes the reference level
                        ' directly.
                        newPile.MyPile.Z = CDbl(d.ProjectInfo.Reference)
                    End If
                    ' Z0 keeps the ground surface, while the pile head is raised by the section
                    ' overshoot. In the 10.98 example the head moves up by 0.98.
                    Dim Z0 As Double = newPile.MyPile.Z
                    newPile.MyPile.Z += TotalLengthToExcavate

                    ' iDS is passed ByRef, so numbering continues across calls. The design-section
                    ' array grows only when the index passes its upper bound. The slot is taken
                    ' here, before the rest of the setup can fail.
                    iDS += 1
                    If iDS > P3.DesignSections.GetUpperBound(0) Then
                        Call MOD_DesignSection.ADD_DesignSection(P3.DesignSections, False)
                    End If
                    With P3.DesignSections(iDS)

                        ' If the pile name matches no boring, Math.Max forces BoringIndex to at
                        ' least 1.
                        Dim BID As Integer = BoringHelpers.Boring.ReturnIndexFromName(P3.Borings, newPile.MyPile.Name) 'assume single single boring project
                        .BoringIndex = Math.Max(1, BID)
                        ' A negative head level is read as relative to the boring's top elevation.
                        ' Example: EL(1) = 100 and Z = -2 give Z = 98, and Z0 follows.
                        If MyPile.GroundLevel IsNot Nothing AndAlso newPile.MyPile.Z < 0.0 AndAlso P3.Borings.Item(.BoringIndex).EL(1) > 0.0 Then
                            newPile.MyPile.Z = P3.Borings.Item(.BoringIndex).EL(1) + newPile.MyPile.Z
                            Z0 = newPile.MyPile.Z
                        End If

                        .ResetStages(0)
                        .Anchors3 = New List(Of MOD_PileClass.Pile)
                        .Walls(0).GroundWater.Height = 10.0 'in all cases, since kN/m3 it is always 10.0
                        .Anchors3.Add(newPile)

                        ' Set project bounds
                        .ProjectInfo.Top = newPile.Z + 10
                        .ProjectInfo.Name = "Pile " + MyPile.Id
                        .ProjectInfo.Bottom = newPile.Z - newPile.Lfix - newPile.Lfree - 10.0
                        .ProjectInfo.Right = 15
                        .ProjectInfo.Left = -15

                        ' Set surface level
                        ReDim .Stages(0).LeftSurface(1)
                        ' The left surface is a flat line at Z0 across the full width of the
                        ' section.
                        .Stages(0).LeftSurface(0).X = .ProjectInfo.Left
                        .Stages(0).LeftSurface(1).X = .ProjectInfo.Right
                        .Stages(0).LeftSurface(0).Y = Z0
                        .Stages(0).LeftSurface(1).Y = Z0

                        ' Set groundwater
                        .Stages(0).WaterData.Z = Z0 - 3.0
                        .Stages(0).WaterData.Mode = 1
                        If d.ProjectInfo.GroundWaterLevel IsNot Nothing Then
                            .Stages(0).WaterData.Z = Math.Max(Z0, P3.Borings(.BoringIndex).EL(1)) - CDbl(d.ProjectInfo.GroundWaterLevel)
                        End If

                        ' Default analysis settings
                        .Stages(0).GeneralInfo.PerformDepthAnalysis = False
                        .Stages(0).GeneralInfo.BearingCapEquation = 1 ' assume Terzaghi
                        .Stages(0).GeneralInfo.DFRC = 100 ' assume 100 kPa
                        'if driven, use a lower DFRC = 50 kPa ' 25/04/2023
                        If .Anchors3(0).MyPile.PileInstallMethod = 2 Then
                            .Stages(0).GeneralInfo.DFRC = 50 'kPa
                        End If
                        ' A pile-specific envelope wins over the "SITE" one. Water mode switches
                        ' to 4 only when an envelope is attached; otherwise the stage keeps an
                        ' empty profile and mode 1.
                        Dim sitepressIdx As Integer = -1
                        Dim elementID As Integer = -1
                        .Stages(0).UPRESSL = New UnitConversions.PressureProfile
                        If Not envelopes Is Nothing Then
                            sitepressIdx = UnitConversions.PressureProfile.ReturnIndexFromName(envelopes, "SITE")
                            elementID = UnitConversions.PressureProfile.ReturnIndexFromName(envelopes, MyPile.Id)
                            If elementID >= 0 Then
                                .Stages(0).UPRESSL = envelopes(elementID).Clone
                                .Stages(0).WaterData.Mode = 4
                            ElseIf sitepressIdx >= 0 Then
                                .Stages(0).UPRESSL = envelopes(sitepressIdx).Clone
                                .Stages(0).WaterData.Mode = 4
                            End If

                        End If

                        ' Set soil layer visualization
                        .UseCustomLineMode = False
                        .SurfaceLines = New List(Of SurfaceLine)

                        ' Apply geotechnical settings
                        .ApplyAxialGeoSuggestedSettings()

                        ' Reset loads
                        .Anchors3(0).ResetLoad(0, 1.0, 0.0, 0.0)

                        ' Link to load test if available
                        .Stages(0).LoadTestIndex = MOD_LoadTest.LoadTest.ReturnIndexFromPileID(MOD_LoadTest.LoadTestRecords, MyPile.Id)
                        ' When the boring top sits at 0 and the pile head is above 0, the boring
                        ' is moved using the pile head elevation.
                        If P3.Borings.Item(.BoringIndex).EL(1) = 0 Then
                            If newPile.MyPile.Z > 0 Then
                                P3.Borings.Item(.BoringIndex).Move(0, newPile.MyPile.Z)
                            End If
                        End If

                        ' This stays -1 unless an SPT record matching the pile name is found at
                        ' the end.
                        .SPTindex = -1

                        ' Set display name
                        .Name = "Pile: " + newPile.MyPile.Name

                        If MyPile.Remarks IsNot Nothing Then
                            If MyPile.Remarks <> "" Then
                                ' "Voided base" needs both words in the remarks. It selects
                                ' bearing capacity formulation 6 and tags the section name.
                                If MyPile.Remarks.ToLower.Contains("void") And MyPile.Remarks.ToLower.Contains("base") Then
                                    .Stages(0).GeneralInfo.BearingCapacityFormulation = 6
                                    .Name += " (voided base)"
                                End If
                            End If
                        End If

                        ' Set codes
                        .ConcCodeIndex = 22
                        .SteelCodeIndex = 26
                        .MySteelCode = .SteelCodeIndex
                        .MySupportConcCodeALL = .ConcCodeIndex

                        ' If a load test is attached, update name
                        If .Stages(0).LoadTestIndex >= 0 Then
                            ' A linked load test turns stage 0 into a settlement run. It uses Ymax
                            ' 5.0 and a 30.0 depth in 0.25 steps, and both the section and the
                            ' stage are named after the test.
                            .Name += " - Test: " + MOD_LoadTest.LoadTestRecords(.Stages(0).LoadTestIndex).Name
                            .Stages(0).Name = "Test: " + MOD_LoadTest.LoadTestRecords(.Stages(0).LoadTestIndex).Name
                            .Stages(0).GeneralInfo.PerformSettlementAnalysis = True
                            .Stages(0).GeneralInfo.PerformDepthAnalysis = False
                            .Stages(0).GeneralInfo.Settlement_Ymax = 5.0
                            .Stages(0).GeneralInfo.MaxDepth = 30.0
                            .Stages(0).GeneralInfo.DeltaDepth = 0.25
                        End If

                        ' Handle base grout / installation info
                        If MyPile.Remarks IsNot Nothing Then
                            ' **CRITICAL: Use "base grouted" not "grouted base" to match Dingo's exact phrase**
                            .Stages(0).GeneralInfo.ConsiderDisturbanceEffects = True
                            ' "not base grouted" must be tested first because it also contains
                            ' "base grouted". Otherwise the pile would get the grouted
                            ' multipliers. In this branch the tip multipliers go back to 1.0 with
                            ' no custom response.
                            If MyPile.Remarks.ToLower.Contains("not base grouted") Then
                                .Stages(0).GeneralInfo.ConsiderDisturbanceEffects = True

                                .Stages(0).GeneralInfo.ConsiderCustomTipResponse = False
                                .Stages(0).GeneralInfo.mTipBaseResistance = 1.0
                                .Stages(0).GeneralInfo.mTipElasticResponse = 1.0
                            Else
                                If MyPile.Remarks.ToLower.Contains("base grouted") Then
                                    ' Reduced disturbance due to cementitious nature and enhanced strength
                                    .Stages(0).GeneralInfo.ConsiderDisturbanceEffects = False
                                    .Stages(0).GeneralInfo.ConsiderCustomTipResponse = True
                                    .Stages(0).GeneralInfo.mTipBaseResistance = GW_in_sand_factor
                                    .Stages(0).GeneralInfo.mTipElasticResponse = GW_in_int_factor
                                End If
                                ' The voided check runs after the grouted one, so a voided base
                                ' overrides any grout factors. Its base resistance is set to
                                ' 0.0001, which is close to zero.
                                If MyPile.Remarks.ToLower.Contains("voided") And MyPile.Remarks.ToLower.Contains("base") Then
                                    .Stages(0).GeneralInfo.ConsiderDisturbanceEffects = False
                                    .Stages(0).GeneralInfo.ConsiderCustomTipResponse = True
                                    .Stages(0).GeneralInfo.mTipBaseResistance = 0.0001
                                    .Stages(0).GeneralInfo.mTipElasticResponse = 1
                                End If
                            End If
                        End If

                        ' Set global bounds
                        .GroundProfile.Xmin = .ProjectInfo.Left
                        ' The ground profile limits copy the project bounds above, and Geometry
                        ' takes the same ProjectInfo.
                        .GroundProfile.Xmax = .ProjectInfo.Right
                        .GroundProfile.Ymax = .ProjectInfo.Top
                        .GroundProfile.Ymin = .ProjectInfo.Bottom
                        .Geometry = .ProjectInfo ' Sync info

                        ' GEWI bar adhesion
                        If IsGEWI Then
                            ' GEWI bars get adhesion mode 1 with a 0.7 multiplier.
                            .Stages(0).GeneralInfo.MyTB.Adhesion_Mode = 1
                            .Stages(0).GeneralInfo.MyTB.Cmult = 0.7
                        End If

                        ' === ADD ADDITIONAL STAGES FOR LOAD TESTS ===
                        Dim myidx = MOD_LoadTest.LoadTest.ReturnListFromPileID(MOD_LoadTest.LoadTestRecords, MyPile.Id)
                        ' Stage 0 already holds the first axial test. Each further test for the
                        ' pile gets its own added stage, numbered from 1 upward.
                        If Not myidx Is Nothing AndAlso myidx.Count > 1 Then
                            For jidx As Integer = 1 To myidx.Count - 1
                                Call .AddStage(.Stages, jidx)
                                .Stages(jidx).LoadTestIndex = myidx.Item(jidx)
                                .Stages(jidx).Name = "Test: " + MOD_LoadTest.LoadTestRecords(.Stages(jidx).LoadTestIndex).Name
                            Next
                        End If
                        ' Loads differ per stage. Stages linked to a test get a unit FZ, -1.0 for
                        ' a tension test and +1.0 otherwise. Stages without a test keep the values
                        ' set by ResetLoad. GetNumberOfStages is used here as the last stage
                        ' index.
                        .Anchors3(0).MyLoads.MyLoads(0).IsSameAllStages = False
                        For js As Integer = 0 To .GetNumberOfStages
                            If .Stages(js).LoadTestIndex >= 0 Then
                                If MOD_LoadTest.LoadTestRecords(.Stages(js).LoadTestIndex).IsTensionTest Then
                                    .Anchors3(0).MyLoads.MyLoads(0).VAL(js).FZ = -1.0 'to be redefined
                                Else
                                    .Anchors3(0).MyLoads.MyLoads(0).VAL(js).FZ = 1.0
                                End If
                            End If
                        Next

                        ' === ADD ADDITIONAL STAGES FOR LATERAL LOAD TESTS ===
                        Dim myidxa = MOD_LoadTest.LoadTest.ReturnListFromPileID(MOD_LoadTest.LoadTestRecordsLat, MyPile.Id)
                        ' Lateral tests start at stage 0 and reuse the existing stages, adding
                        ' new ones only beyond the current last index. A pile with a single
                        ' lateral test is linked at stage 0.
                        If Not myidxa Is Nothing AndAlso myidxa.Count > 0 Then
                            ' The lateral test index is stored in SafetyFactorMode, and the stage
                            ' name is overwritten with "Lat Test:". Any axial test name already on
                            ' a reused stage is therefore lost.
                            Dim ns = .GetNumberOfStages
                            For jidx As Integer = 0 To myidxa.Count - 1
                                If jidx > ns Then
                                    Call .AddStage(.Stages, jidx)
                                End If
                                .Stages(jidx).SafetyFactorMode = myidxa.Item(jidx)
                                .Stages(jidx).Name = "Lat Test: " + MOD_LoadTest.LoadTestRecordsLat(.Stages(jidx).SafetyFactorMode).Name
                            Next
                        End If

                        ' Try to link SPT if available
                        If P3.SptRecords.Count > 0 Then
                            ' SPT records are matched by the pile name.
                            .SPTindex = SptAnalysis.BoringRecord.ReturnIndexFromName(P3.SptRecords, newPile.MyPile.Name, True)
                        End If

                    End With

                Catch ex As Exception
                    ' The exception is swallowed so the remaining piles still import. Pool
                    ' sections and the design-section slot already created for this pile stay in
                    ' place.
                    pileIndex = pileIndex
                End Try
            Next

            ' This runs once after all piles. When the array exists, it is cut to one entry set to
            ' a Davisson criterion in the project's unit system.
            If PileSettlementCriteria IsNot Nothing Then
                ReDim Preserve PileSettlementCriteria(0)
                PileSettlementCriteria(0) = New FailureCriteria.CriterionSettings()
                PileSettlementCriteria(0).SetFrom_Davisson(P3.GeneralInfo.UnitSystem)
            End If

            ' === END OF IMPORT PILES ===

        End Sub ' end import pile

    End Class

End Module
