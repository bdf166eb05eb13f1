Partial Module SectionPropertyQueries

#Region "FHWA Functions and Subs"

    ''' <summary>
    ''' Copies step-taper values out of the record's ExtraData dictionary into its typed properties,
    ''' using keys built by TextDecoder.Decode at call time. The numeric properties get Nothing and
    ''' Reinforcement gets "" when a key is absent, holds Nothing or cannot be read. When ExtraData
    ''' is Nothing the whole body is skipped, so whatever values the properties already had stay in
    ''' place.
    ''' </summary>
    Private Sub PopulateStepTaperPropertiesCompact(ByVal taperInfo As PileRecord)
        If taperInfo.ExtraData IsNot Nothing Then
            taperInfo.ConcreteGrade = SafeGetDoubleFromDictionary(taperInfo.ExtraData, TextDecoder.Decode("", 58023))
            taperInfo.Slump = SafeGetDoubleFromDictionary(taperInfo.ExtraData, TextDecoder.Decode("", 57536))
            taperInfo.Reinforcement = SafeGetStringFromDictionary(taperInfo.ExtraData, TextDecoder.Decode("", 63115))
            taperInfo.Pressure = SafeGetDoubleFromDictionary(taperInfo.ExtraData, TextDecoder.Decode("", 59417))
            taperInfo.Rate = SafeGetDoubleFromDictionary(taperInfo.ExtraData, TextDecoder.Decode("", 61034))
            taperInfo.Depth5 = SafeGetDoubleFromDictionary(taperInfo.ExtraData, TextDecoder.Decode("", 63116))
            taperInfo.Weight = SafeGetDoubleFromDictionary(taperInfo.ExtraData, TextDecoder.Decode("", 61974))

            ' A Nothing ConcreteGrade interpolates as an empty string, so this log line still
            ' prints when the grade is missing from ExtraData.
            Console.WriteLine($"FHWA: Step taper details '{taperInfo.ConcreteGrade}, {taperInfo.Reinforcement}")
        End If
    End Sub

    ''' <summary>
    ''' Returns a Nullable Double in one of three ways: a boxed Double is returned as is, a boxed
    ''' Double? is cast back, and any other value is turned into text and parsed. For example,
    ''' "12.5" gives 12.5, while "abc" fails the parse and falls through to Nothing. Any exception
    ''' is logged with the key and also yields Nothing, so callers never see a throw from here.
    ''' </summary>
    Private Function SafeGetDoubleFromDictionary(ByVal dict As Dictionary(Of String, Object), ByVal key As String) As Double?
        Try
            ' A key that is present but holds Nothing is treated the same as an absent key. The
            ' check also keeps ToString from running on Nothing. If dict itself is Nothing,
            ' ContainsKey throws, and the Catch logs it.
            If dict.ContainsKey(key) AndAlso dict(key) IsNot Nothing Then
                Dim value = dict(key)
                If TypeOf value Is Double Then
                    Return CDbl(value)
                ElseIf TypeOf value Is Double? Then
                    Return DirectCast(value, Double?)
                Else
                    Dim parsedValue As Double
                    ' Double.TryParse with no culture argument uses the current culture, so
                    ' whether "1,5" or "1.5" parses depends on the machine's regional settings.
                    If Double.TryParse(value.ToString(), parsedValue) Then
                        Return parsedValue
                    End If
                End If
            End If
        Catch ex As Exception
            Console.WriteLine($"FHWA Warning - Could not extract double for key '{key}': {ex.Message}")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' String counterpart of the double helper. It returns ToString of whatever is stored, and ""
    ''' for a missing key, a Nothing value or an exception. Callers therefore cannot tell an absent
    ''' key from a stored empty string.
    ''' </summary>
    Private Function SafeGetStringFromDictionary(ByVal dict As Dictionary(Of String, Object), ByVal key As String) As String
        Try
            If dict.ContainsKey(key) AndAlso dict(key) IsNot Nothing Then
                Return dict(key).ToString()
            End If
        Catch ex As Exception
            Console.WriteLine($"FHWA Warning - Could not extract string for key '{key}': {ex.Message}")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' The function-name variable holds the result. The default from resource slot 3 is returned
    ''' unless Embedment has a value whose converted length is strictly greater than the slot 8
    ''' threshold. A converted value equal to the threshold keeps the default. The local named
    ''' designCapacity actually holds the converted embedment length.
    ''' </summary>
    Private Function GetFoundationEmbeddedLength(ByVal fhwaResult As PileRecord) As Double
        ' Default
        GetFoundationEmbeddedLength = BinaryResources.GetDouble(3)

        ' Try to extract length of embedded foundation
        If fhwaResult.Embedment.HasValue Then
            ' Parse FHWA embedment field
            Dim designCapacity As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(fhwaResult.Embedment, "111.0", "(111.0)")
            If designCapacity.HasValue AndAlso designCapacity.Value > BinaryResources.GetDouble(8) Then
                GetFoundationEmbeddedLength = designCapacity.Value
                Console.WriteLine($"For LoadCondtions: {fhwaResult.Embedment} the embedded foundation length was set to {GetFoundationEmbeddedLength}")
            End If

        End If

    End Function

    ''' <summary>
    ''' Add "committed" concrete sections from imported  parameters section to sections variable
    ''' </summary>
    Private Sub AddConcreteSectionsToSections(ByRef sections As List(Of Object), ByRef profileSectionsToAdd As List(Of SectionModule.ConcreteSection))

        ' Appends to the caller's sections list in input order, so the list grows in place.
        ' Nothing entries are skipped, and each remaining section is wrapped by
        ' addConcreteSectiontoNonhelical before it is added.
        For Each newprofileShaft In profileSectionsToAdd
            If newprofileShaft IsNot Nothing Then
                sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(newprofileShaft))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Scans ListofSections and returns the counter value at the first section whose Type equals
    ''' resource int slot 15 and whose Height matches concreteSection.Height scaled by resource
    ''' factor slot 1763. Both heights are rounded to the same number of decimals before comparing,
    ''' which absorbs small floating-point differences. Returns -1 when nothing matches.
    ''' </summary>
    Private Function FindMatchForCircularConcreteWithDiameterRatio(ByRef concreteSection As SectionModule.ConcreteSection,
                                                                           ByRef diameterRatio As Double,
                                                                           ByRef ListofSections As List(Of Object)) As Integer
        ' Assume that the main shaft has a diameter * Ratio diameter shaft Square concrete section
        Dim SectionIndex As Integer = -1

        For Each profShaft In ListofSections
            ' The counter starts at -1 and is advanced before the test, so every element moves it,
            ' including elements that throw below. This keeps the returned value tied to list
            ' position.
            SectionIndex += BinaryResources.GetInt(0)

            ' profShaft is typed Object, so GetSection is late-bound. An element without that
            ' member, or whose section cannot be read, throws. The exception is swallowed and the
            ' scan moves on to the next element.
            Try
                Dim reinforcedConcreteSection As SectionModule.ConcreteSection = profShaft.GetSection()
                ' Find Matchs
                If reinforcedConcreteSection.Type = BinaryResources.GetInt(15) AndAlso (Math.Round(reinforcedConcreteSection.Height, BinaryResources.GetInt(2)) = Math.Round(concreteSection.Height * BinaryResources.GetDouble(1763), BinaryResources.GetInt(2))) Then
                    Return SectionIndex
                End If
            Catch ex As Exception
                'Operation is not valid due to the current state of the object.
            End Try
        Next

        ' return failure to find match
        Return -1
    End Function

    ''' <summary>
    ''' Sets standard FHWA Design Information and sets the condition for the Design section
    ''' :Stage 1:
    ''' </summary>
    Private Sub ConfigureFHWADesignSectionFixed(ByRef deepFNDFoundation As SummaryTableBuilder.DesignSection, ByVal fhwafnd As PileRecord, ByVal fhwaSoil As FhwaProject, ByVal designSoil As MOD_PileClass.Pile, ByVal designSoilLength As Double)
        ' Check userinput data
        Try
            ' Set Title information for Exporting an individual design
            deepFNDFoundation.Name = $"DEEPFND FHWA Shaft results: For pile Design {designSoil.MyPile.Name}"
            ' The project title mirrors the section name, so an export of this single design
            ' carries the same heading.
            deepFNDFoundation.ProjectInfo.Name = deepFNDFoundation.Name

            ' Set to single State
            deepFNDFoundation.ResetStages(BinaryResources.GetInt(1))

            ' Reset Soil 
            deepFNDFoundation.Anchors3 = New List(Of MOD_PileClass.Pile)
            ' Anchors3 is replaced by a fresh list holding only designSoil. The load reset near
            ' the end of this method and the load-test linking method both reach this pile through
            ' Anchors3.
            deepFNDFoundation.Anchors3.Add(designSoil)

            ' Update the Pier Columns
            For index = BinaryResources.GetInt(1) To deepFNDFoundation.GetNumberOfWalls()
                ' Every wall from the resource start index up to GetNumberOfWalls gets the same
                ' GroundWater.Height. That value comes from slot 85, which is also the margin
                ' added above Top and below Bottom a few lines down.
                deepFNDFoundation.Walls(index).GroundWater.Height = BinaryResources.GetDouble(85) ' Set pile cap thickness
            Next index

            ' Set the soil type plus soil length
            designSoil.MyPile.Z = Math.Round(designSoil.MyPile.Z) ' Force roundign of field test above grade length
            Dim GEOPierTopElevation As Double = Math.Round(designSoil.MyPile.Z, BinaryResources.GetInt(3))
            designSoil.MyPile.Z += designSoilLength  ' Set the soil layer down

            ' update surface
            deepFNDFoundation.ProjectInfo.Top = designSoil.MyPile.Z + BinaryResources.GetDouble(85)
            ' Bottom lies below the shifted Z by Lfix plus Lfree plus the slot 85 margin. Example:
            ' Z 42, Lfix 20 and Lfree 5 give Bottom = 17 minus the margin, while Top = 42 plus the
            ' margin.
            deepFNDFoundation.ProjectInfo.Bottom = designSoil.MyPile.Z - designSoil.MyPile.Lfix - designSoil.MyPile.Lfree - BinaryResources.GetDouble(85)
            deepFNDFoundation.ProjectInfo.Right = BinaryResources.GetDouble(96)
            deepFNDFoundation.ProjectInfo.Left = BinaryResources.GetDouble(381)
            deepFNDFoundation.ProjectInfo.UnitSystem = BinaryResources.GetInt(3)
            ' ResetProjectInfo runs only after UnitSystem has been assigned, and the same is done
            ' for Geometry, so each reset sees the chosen unit system.
            ProjectInfoHelper.ResetProjectInfo(deepFNDFoundation.ProjectInfo, BinaryResources.GetInt(3))
            deepFNDFoundation.Geometry.UnitSystem = BinaryResources.GetInt(3)
            ProjectInfoHelper.ResetProjectInfo(deepFNDFoundation.Geometry, BinaryResources.GetInt(3))

            ' Set boundaries
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).LeftSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {}
            ' Both surface points are given the same Y, the captured top elevation, so stage 1's
            ' ground surface is a flat line spanning from ProjectInfo.Left to ProjectInfo.Right.
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).X = deepFNDFoundation.ProjectInfo.Left
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(0)).X = deepFNDFoundation.ProjectInfo.Right
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).Y = GEOPierTopElevation
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(0)).Y = GEOPierTopElevation

            ' Set the transfer Pier and shafts and make sure that the PIER AND SOIL the vertex Z match
            Dim transitionDepth As Double
            ' Uses the embedment-derived length. When the record has no usable embedment, this is
            ' the slot 3 default from GetFoundationEmbeddedLength.
            transitionDepth = GetFoundationEmbeddedLength(fhwafnd)

            ' Z moves only when the transition depth passes the threshold and designSoil.Z()
            ' rounds to the captured top. The shift is the pile length minus the transition depth,
            ' floored at the threshold value. Example: length 25 and transition 18 add 7, provided
            ' the threshold is not above 7.
            If transitionDepth > BinaryResources.GetDouble(8) AndAlso Math.Round(designSoil.Z(), BinaryResources.GetInt(2)) = Math.Round(GEOPierTopElevation, BinaryResources.GetInt(2)) Then
                Dim embeddedLe = Math.Max(designSoil.MyPile.GetLength() - transitionDepth, BinaryResources.GetDouble(8))
                designSoil.MyPile.Z += Math.Round(embeddedLe, BinaryResources.GetInt(2))
            End If

            ' Set pier bottoms and tops - 
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).WaterData.Z = GEOPierTopElevation - BinaryResources.GetDouble(43)
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).WaterData.Mode = BinaryResources.GetInt(0)
            Dim capThickness = fhwaSoil.ProjectInfo.SiteArea
            If capThickness.HasValue Then
                ' The override only happens when SiteArea both has a value and converts. The
                ' converted amount is subtracted from the captured top and rounded; otherwise the
                ' default set above stays.
                Dim pileBotDiff = FieldConverter.ConvertFHWAFieldToDeepFND(fhwaSoil.ProjectInfo.SiteArea, "999.9", "(999.9)")
                If pileBotDiff.HasValue Then
                    deepFNDFoundation.Stages(BinaryResources.GetInt(1)).WaterData.Z = Math.Round(GEOPierTopElevation - pileBotDiff.Value, BinaryResources.GetInt(2))
                End If
            End If

            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).GeneralInfo.PerformDepthAnalysis = BinaryResources.GetInt(1)
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).GeneralInfo.PerformSettlementAnalysis = BinaryResources.GetInt(0)
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).GeneralInfo.BearingCapEquation = BinaryResources.GetInt(0)
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).GeneralInfo.Settlement_Ymax = BinaryResources.GetDouble(60)
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).GeneralInfo.MaxDepth = BinaryResources.GetDouble(195)
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).GeneralInfo.DeltaDepth = BinaryResources.GetDouble(1)
            ' The DFRC setting is chosen by the pile's install method: one resource value when
            ' PileInstallMethod equals slot 3, another for every other method.
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).GeneralInfo.DFRC = (If(designSoil.MyPile.PileInstallMethod = BinaryResources.GetInt(3), BinaryResources.GetInt(54), BinaryResources.GetInt(45)))

            deepFNDFoundation.ConcCodeIndex = BinaryResources.GetInt(71)
            deepFNDFoundation.SteelCodeIndex = BinaryResources.GetInt(82)
            deepFNDFoundation.MySteelCode = deepFNDFoundation.SteelCodeIndex
            deepFNDFoundation.MySupportConcCodeALL = deepFNDFoundation.ConcCodeIndex
            deepFNDFoundation.UseCustomLineMode = BinaryResources.GetInt(1)
            deepFNDFoundation.SurfaceLines = New List(Of SurfaceLineModule.SurfaceLine)
            ' Runs only after the code indices, custom line mode and an emptied SurfaceLines list
            ' are in place. The default load reset on the single anchor follows it.
            deepFNDFoundation.ApplyAxialGeoSuggestedSettings()
            deepFNDFoundation.Anchors3(BinaryResources.GetInt(1)).ResetLoad(BinaryResources.GetInt(1), BinaryResources.GetDouble(88), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8)) ' Set Default Load

            If Not String.IsNullOrEmpty(fhwafnd.Remarks) Then
                ' Construction effects are applied only when the record carries non-empty remarks;
                ' otherwise this call is skipped.
                ApplyFHWAConstructionEffects(deepFNDFoundation, fhwafnd.Remarks)
            End If

            ' Set Default Graph
            deepFNDFoundation.GroundProfile.Xmin = deepFNDFoundation.ProjectInfo.Left
            deepFNDFoundation.GroundProfile.Xmax = deepFNDFoundation.ProjectInfo.Right
            deepFNDFoundation.GroundProfile.Ymax = deepFNDFoundation.ProjectInfo.Top
            deepFNDFoundation.GroundProfile.Ymin = deepFNDFoundation.ProjectInfo.Bottom
            ' Assigning ProjectInfo to Geometry as the last step replaces the Geometry that was
            ' reset separately earlier in this method.
            deepFNDFoundation.Geometry = deepFNDFoundation.ProjectInfo

        Catch ex As Exception
            ' An exception stops the remaining steps, but every assignment already made stays on
            ' deepFNDFoundation. The caller only sees a console warning.
            Console.WriteLine($"FHWA Warning - Could not configure Design Section: {ex.Message}")
        End Try
    End Sub


    ' Link FHWA to load test load data and physical Values Ext
    Private Sub LinkFHWALoadTestsToFoundationFixed(ByRef deepFNDFoundation As SummaryTableBuilder.DesignSection, ByVal fhwaCompactResult As PileRecord, ByVal fhwaLoadTestsLB As List(Of LoadTest))

        ' Attempt to link load test records
        Dim fhwaLoadTestRecords As List(Of LoadTest) = Nothing

        ' Check valiidity userinput data
        Try
            ' When fhwaLoadTestsLB is Nothing, the ?. operators make Count Nothing. The comparison
            ' below then yields Nothing, which If treats as False, so control goes to the Else
            ' branch that disables load testing.
            fhwaLoadTestRecords = fhwaLoadTestsLB?.Where(Function(dx) dx.ShaftUniqueDiameterID = fhwaCompactResult.PileGroup).ToList()

            ' This filtered list only decides whether linking proceeds. All matching after this
            ' point is done against CountryLookup.LoadTestRecords.
            If fhwaLoadTestRecords?.Count > BinaryResources.GetInt(1) Then
                Console.WriteLine($"FHWA: Found {fhwaLoadTestRecords.Count} load test records for pile {fhwaCompactResult.PileGroup}")
                ' Find the best matching load test record  
                Dim bestLoadTestMatchIndex As Integer = -1
                ' Picks the first record whose PileID equals the pile group or the pile number's
                ' text, or whose Name merely contains the group text. This is a plain substring
                ' test, unlike the whole-token check used for the extra stages below.
                If CountryLookup.LoadTestRecords() IsNot Nothing AndAlso CountryLookup.LoadTestRecords().Length > BinaryResources.GetInt(1) Then
                    For index As Integer = BinaryResources.GetInt(1) To CountryLookup.LoadTestRecords().GetUpperBound(BinaryResources.GetInt(1))
                        If CountryLookup.LoadTestRecords(index) IsNot Nothing Then
                            ' Should filter this by id 
                            If CountryLookup.LoadTestRecords(index).PileID <> fhwaCompactResult.PileGroup AndAlso CountryLookup.LoadTestRecords(index).PileID <> fhwaCompactResult.PileNumber.ToString() AndAlso Not CountryLookup.LoadTestRecords(index).Name.Contains(fhwaCompactResult.PileGroup) Then
                                Continue For
                            End If
                            bestLoadTestMatchIndex = index
                            Exit For
                        End If
                    Next

                End If

                ' A match turns stage 1 into that static test. The stage takes the record's name,
                ' and the name is also appended to the section title.
                If bestLoadTestMatchIndex >= BinaryResources.GetInt(1) Then
                    ' Set the static load test as the current stage 1
                    deepFNDFoundation.Stages(BinaryResources.GetInt(1)).LoadTestIndex = bestLoadTestMatchIndex
                    deepFNDFoundation.Stages(BinaryResources.GetInt(1)).Name = $"{CountryLookup.LoadTestRecords(bestLoadTestMatchIndex).Name}"
                    deepFNDFoundation.Name &= $" for static load test: {CountryLookup.LoadTestRecords(bestLoadTestMatchIndex).Name}"

                    deepFNDFoundation.Stages(BinaryResources.GetInt(1)).GeneralInfo.PerformSettlementAnalysis = BinaryResources.GetInt(0)
                    deepFNDFoundation.Stages(BinaryResources.GetInt(1)).GeneralInfo.PerformDepthAnalysis = BinaryResources.GetInt(1)

                    deepFNDFoundation.Stages(BinaryResources.GetInt(1)).GeneralInfo.Settlement_Ymax = BinaryResources.GetDouble(60)
                    deepFNDFoundation.Stages(BinaryResources.GetInt(1)).GeneralInfo.MaxDepth = BinaryResources.GetDouble(195)
                    deepFNDFoundation.Stages(BinaryResources.GetInt(1)).GeneralInfo.DeltaDepth = BinaryResources.GetDouble(1)
                    ' This overwrites the Settlement_Ymax assigned three lines earlier. The final
                    ' value comes from the record's ReturnMaxY, with the slot 60 value passed as
                    ' its fallback.
                    deepFNDFoundation.Stages(BinaryResources.GetInt(1)).GeneralInfo.Settlement_Ymax = CountryLookup.LoadTestRecords(bestLoadTestMatchIndex).ReturnMaxY(BinaryResources.GetDouble(60))
                    Console.WriteLine($"FHWA: Loaded static load test index:  {bestLoadTestMatchIndex},  into {deepFNDFoundation.Name}")

                Else
                    Console.WriteLine($"FHWA Warning - No matchng load test records found for '{fhwaCompactResult.PileGroup}'. Disabling capacity testing")

                    ' Marks stage 1 as having no test. The FZ loop further down skips stages whose
                    ' index falls outside the record bounds.
                    deepFNDFoundation.Stages(BinaryResources.GetInt(1)).LoadTestIndex = -1
                End If

                ' Add the subsequent load stages
                If CountryLookup.LoadTestRecords() IsNot Nothing AndAlso CountryLookup.LoadTestRecords().Length > BinaryResources.GetInt(0) Then
                    ' Collects every other matching record, leaving out the one already used for
                    ' stage 1. Here a name counts as matching only when the group appears as a
                    ' whole token (see IsExactPileMatch). So "P-12 (A)" matches group "12", but
                    ' "P-123" does not.
                    Dim vbsRecordTestIndexs As List(Of Integer) = New List(Of Integer)()

                    ' Find all of the matching piles
                    For index As Integer = BinaryResources.GetInt(1) To CountryLookup.LoadTestRecords().GetUpperBound(BinaryResources.GetInt(1))
                        If CountryLookup.LoadTestRecords(index) IsNot Nothing AndAlso index <> bestLoadTestMatchIndex Then
                            ' Should filter this by id 
                            If CountryLookup.LoadTestRecords(index).PileID <> fhwaCompactResult.PileGroup AndAlso CountryLookup.LoadTestRecords(index).PileID <> fhwaCompactResult.PileNumber.ToString() AndAlso Not IsExactPileMatch(CountryLookup.LoadTestRecords(index).Name, fhwaCompactResult.PileGroup) Then
                                Continue For
                            End If
                            ' Create another stage
                            vbsRecordTestIndexs.Add(index)
                        End If
                    Next

                    ' Set the additional Stages
                    For index As Integer = BinaryResources.GetInt(1) To vbsRecordTestIndexs.Count - BinaryResources.GetInt(0)
                        Dim updatedStageNumber As Integer = index + BinaryResources.GetInt(0)
                        ' Each collected record gets its own new stage, numbered from the loop
                        ' index. AddStage is handed the current stage array.
                        deepFNDFoundation.AddStage(deepFNDFoundation.Stages(), updatedStageNumber)
                        deepFNDFoundation.Stages(updatedStageNumber).LoadTestIndex = vbsRecordTestIndexs(index)
                        deepFNDFoundation.Stages(updatedStageNumber).Name = $"{CountryLookup.LoadTestRecords(vbsRecordTestIndexs(index)).Name}"
                        deepFNDFoundation.Stages(updatedStageNumber).GeneralInfo.PerformSettlementAnalysis = BinaryResources.GetInt(0)
                        deepFNDFoundation.Stages(updatedStageNumber).GeneralInfo.PerformDepthAnalysis = BinaryResources.GetInt(1)
                        deepFNDFoundation.Stages(updatedStageNumber).GeneralInfo.Settlement_Ymax = BinaryResources.GetDouble(60)
                        Console.WriteLine($"FHWA: Only default settings are for newly created stage: {updatedStageNumber} with loadTestRecord {vbsRecordTestIndexs(index)}")
                    Next
                End If

                If deepFNDFoundation.Anchors3.Count > BinaryResources.GetInt(1) Then
                    ' Loads are flagged as the same across all stages. Each stage that has a valid
                    ' test index then gets the slot 3 FZ for a tension test and the slot 9 FZ
                    ' otherwise. Stages holding -1 are skipped by the bounds test.
                    deepFNDFoundation.Anchors3(BinaryResources.GetInt(1)).MyLoads.MyLoads(BinaryResources.GetInt(1)).IsSameAllStages = BinaryResources.GetInt(1)
                    Dim numStages As Integer = deepFNDFoundation.GetNumberOfStages()
                    For index As Integer = BinaryResources.GetInt(1) To numStages
                        If deepFNDFoundation.Stages(index).LoadTestIndex >= BinaryResources.GetInt(1) AndAlso deepFNDFoundation.Stages(index).LoadTestIndex <= CountryLookup.LoadTestRecords().GetUpperBound(BinaryResources.GetInt(1)) Then
                            If CountryLookup.LoadTestRecords(deepFNDFoundation.Stages(index).LoadTestIndex).IsTensionTest Then
                                deepFNDFoundation.Anchors3(BinaryResources.GetInt(1)).MyLoads.MyLoads(BinaryResources.GetInt(1)).VAL(index).FZ = BinaryResources.GetDouble(3)
                            Else
                                deepFNDFoundation.Anchors3(BinaryResources.GetInt(1)).MyLoads.MyLoads(BinaryResources.GetInt(1)).VAL(index).FZ = BinaryResources.GetDouble(9)
                            End If
                        End If
                    Next
                End If

                ' Now work on getting the lateral load test data
                ' Link FHWA to the lateral load test data
                If CountryLookup.Project3D.LoadTestRecords IsNot Nothing AndAlso CountryLookup.LoadTestRecordsLat().Length > BinaryResources.GetInt(1) Then
                    ' Add to the lateral load test data
                    ' Find all of the matching piles
                    Dim vbsRecordTestIndexs As List(Of Integer) = New List(Of Integer)()

                    For index As Integer = BinaryResources.GetInt(1) To CountryLookup.LoadTestRecordsLat().GetUpperBound(BinaryResources.GetInt(1))
                        If CountryLookup.LoadTestRecordsLat(index) IsNot Nothing Then
                            ' Should filter this by id 
                            If CountryLookup.LoadTestRecordsLat(index).PileID <> fhwaCompactResult.PileGroup AndAlso CountryLookup.LoadTestRecordsLat(index).PileID <> fhwaCompactResult.PileNumber.ToString() AndAlso Not IsExactPileMatch(CountryLookup.LoadTestRecordsLat(index).Name, fhwaCompactResult.PileGroup) Then
                                Continue For
                            End If
                            ' Create another stage
                            vbsRecordTestIndexs.Add(index)
                        End If
                    Next

                    If vbsRecordTestIndexs.Count > BinaryResources.GetInt(1) Then
                        ' Set the additional Stages
                        Dim stage3Index As Integer = deepFNDFoundation.GetNumberOfStages()
                        For index As Integer = BinaryResources.GetInt(1) To vbsRecordTestIndexs.Count - BinaryResources.GetInt(0)
                            Dim updatedStageNumber As Integer = stage3Index + index + BinaryResources.GetInt(0)
                            If updatedStageNumber > deepFNDFoundation.GetNumberOfStages() Then
                                deepFNDFoundation.AddStage(deepFNDFoundation.Stages(), updatedStageNumber)
                            End If
                            deepFNDFoundation.Stages(updatedStageNumber).fz = vbsRecordTestIndexs(index)
                            deepFNDFoundation.Stages(updatedStageNumber).Name = $"{CountryLookup.LoadTestRecordsLat(vbsRecordTestIndexs(index)).Name}"
                            Console.WriteLine($"FHWA: Added lateral load test index: {vbsRecordTestIndexs(index)} as stage {updatedStageNumber}")

                        Next

                    End If
                End If

            Else
                ' Create default stage with no extra load tetss
                Console.WriteLine($"FHWA Warning - No load test records found for '{fhwaCompactResult.PileGroup}'. Disabling capacity testing")
                ' The same fallback as the unmatched case: stage 1 keeps running, but with no test
                ' attached.
                deepFNDFoundation.Stages(BinaryResources.GetInt(1)).LoadTestIndex = -1

            End If
        Catch ex As Exception
            Console.WriteLine($"FHWA Warning - Could not link load test records for '{fhwaCompactResult.PileGroup}': {ex.Message}")
            ' An exception anywhere in the linking leaves whatever stages were already added, and
            ' forces stage 1's test index to -1.
            deepFNDFoundation.Stages(BinaryResources.GetInt(1)).LoadTestIndex = -1
        End Try

    End Sub

    ' Informal checker to see if Shaft Group Number is exact 
    Private Function IsExactPileMatch(ByVal strA As String, ByVal strB As String) As Boolean
        ' Convert current name to list of strings
        Dim separators As String() = New String(BinaryResources.GetInt(15) - 1) {}
        ' The separator array is sized from a resource value. Four of its slots get "-", "(", ")"
        ' and a space, and any further slots stay Nothing.
        separators(BinaryResources.GetInt(1)) = "-"
        separators(BinaryResources.GetInt(0)) = "("
        separators(BinaryResources.GetInt(3)) = ")"
        separators(BinaryResources.GetInt(2)) = " "
        ' Splits strA on those separators, with split options taken from a resource value, then
        ' checks whether strB equals any piece, ignoring case. Example: "Pile-A12 (Test)" matches
        ' "a12" but not "A1", because only whole pieces are compared.
        Dim words As String() = strA.Split(separators, CType(BinaryResources.GetInt(0), StringSplitOptions))
        ' Filter and check if the Name or Job are in the list
        Return words.Contains(strB, StringComparer.OrdinalIgnoreCase)
    End Function


#End Region

End Module
