Partial Module LoadTestHelpers

    ' Importation
    Private Function ImportPilotNonHelicalSectionFixed(ByRef MyProject As CountryLookup.ProjectModel,
                                               ByVal pileRecord As ImportContext,
                                               ByRef Pile As MOD_PileClass.Pile,
                                               ByRef MyConc As BoringHelpers.Boring, ByRef concretecodeindex As Integer, ByRef steelcodeindex As Integer) As List(Of Object)

        ' Builds the section list for a non-helical pile from the record's PileType text. Each
        ' section a creator returns is either wrapped by
        ' SteelBeamHelpers.addConcreteSectiontoNonhelical before it is added, or handed with the
        ' list to AddConcreteSectionsToSections. A creator that returns Nothing adds nothing, so
        ' the result can be empty.
        Dim newSections As New List(Of Object)

        ' The tip plug condition starts at 1 and is set back to 0 only in the H-PILE case and the
        ' Case Else default. Every other case, and the Catch path, leave it at 1.
        Pile.MyPile.PileTipPlugCondition = 1

        ' A missing PileType becomes an empty string so the Contains tests cannot throw.
        ' Upper-casing lets the upper-case keys match input in any casing.
        Dim sectionType As String = If(pileRecord.PileType, "").ToUpper

        ' The tests below run in sequence and each match overwrites the previous one, so the last
        ' matching test wins. For example, "RC PIPE" first selects PIPE and then SQUARE-CONCRETE.
        ' Matching is by substring, and text that matches none of them leaves the empty string,
        ' which falls to Case Else.
        Dim SelectedSection As String = ""
        If sectionType.Contains("H-PILE") Then
            SelectedSection = "H-PILE"
        End If
        If sectionType.Contains("H-PILE") Then
            SelectedSection = "H-PILE"
        End If
        If sectionType.Contains("PIPE") Then
            SelectedSection = "PIPE"
        End If

        If sectionType.Contains("CIDH") Or sectionType.Contains("灌注桩") Then
            SelectedSection = "CIDH"
        End If

        If sectionType.Contains("RC") Then
            SelectedSection = "SQUARE-CONCRETE"
        End If

        If sectionType.Contains("TUBE") Then
            SelectedSection = "单管桩联合桩筒"
        End If

        ' An exception from any creator lands in the Catch, which also builds the default H-pile
        ' section. Sections added before the throw stay in the list, so a partial result plus the
        ' fallback can be returned.
        Try
            Select Case SelectedSection.ToUpper
                Case "H-PILE"
                    Dim steelPileSection As SectionModule.ConcreteSection = CreateSteelHPileSection(pileRecord, steelcodeindex)
                    If steelPileSection IsNot Nothing Then
                        newSections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(steelPileSection))
                    End If
                    Pile.MyPile.PileTipPlugCondition = 0

                Case "PIPE"
                    Dim res As SectionModule.ConcreteSection = CreateSteelPipeSection(pileRecord, steelcodeindex)
                    If res IsNot Nothing Then
                        newSections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(res))
                    End If
                Case "CIDH"
                    ' CreateTimberSections receives steelcodeindex as its material index and
                    ' MyProject, whose timber material entry it rewrites.
                    Dim timberSections As List(Of SectionModule.ConcreteSection) = CreateTimberSections(pileRecord, steelcodeindex, MyProject)
                    AddConcreteSectionsToSections(newSections, timberSections)
                Case "SQUARE-CONCRETE"
                    ' The literal 2 fills the concMatIndex parameter, while concretecodeindex
                    ' travels ByRef into SetPilotPolyconcreteMarerialFixed. When that function
                    ' writes a new concrete entry, the caller's concretecodeindex ends up holding
                    ' that entry's index.
                    Dim res As SectionModule.ConcreteSection = CreateSquareConcreteSection(pileRecord, 2, concretecodeindex, MyProject)
                    If res IsNot Nothing Then
                        newSections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(res))
                    End If
                Case "大直径灌注桩"
                    Dim res As SectionModule.ConcreteSection = CreateSteelPipeSection(pileRecord, steelcodeindex)
                    If res IsNot Nothing Then
                        res.SteelSecHasConc = True
                        ' Height is the outer diameter minus a multiple of the wall thickness, the
                        ' same formula CreateSteelPipeSection applies to filled pipes. Reading
                        ' SteelBeams(0) relies on CreateSteelPipeSection returning a section only
                        ' after setting a one-element beam list.
                        res.Height = res.SteelBeams(0).SteelSection.D - BinaryResources.GetDouble(11) * res.SteelBeams(0).SteelSection.tP
                        newSections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(res))
                    End If
                Case "单管桩联合桩筒"
                    ' This case passes the same literal 2 and concretecodeindex as the
                    ' square-concrete case, and its list is merged the same way as the CIDH case.
                    Dim monotubeSections As List(Of SectionModule.ConcreteSection) = CreateMonotubeSections(pileRecord, 2, concretecodeindex, MyProject)
                    AddConcreteSectionsToSections(newSections, monotubeSections)
                Case Else
                    ' The default path overwrites the record's Section with the literal text
                    ' "{0}". CreateSteelHPileSection takes its shape from PileType: a type
                    ' containing HP is looked up, and anything else gets HP 14x73.
                    pileRecord.Section = "{0}"
                    Dim steelPileSection As SectionModule.ConcreteSection = CreateSteelHPileSection(pileRecord, steelcodeindex)
                    If steelPileSection IsNot Nothing Then
                        newSections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(steelPileSection))
                    End If
                    Pile.MyPile.PileTipPlugCondition = 0
            End Select
        Catch ex As Exception
            ' The message names the record's Section before it is overwritten. The same default
            ' H-pile build as Case Else then runs, but the tip condition is not reset here.
            Console.WriteLine(String.Format("导入PILOT桩截面 {0} 时出错: {1}", pileRecord.Section, ex.Message))
            pileRecord.Section = "{0}"
            Dim steelPileSection As SectionModule.ConcreteSection = CreateSteelHPileSection(pileRecord, steelcodeindex)
            If steelPileSection IsNot Nothing Then
                newSections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(steelPileSection))
            End If
        End Try

        Return newSections
    End Function

    ''' <summary>
    ''' Turns the imported pile into a one-pile design section, setting its name, a single stage,
    ''' the drawing bounds, ground line, water level, analysis options, code indices and axial load.
    ''' Everything runs in one Try, so a failure part-way only logs and leaves whatever was set
    ''' before the throw.
    ''' </summary>
    Private Sub ConfigurePilotDesignSectionFixed(ByRef designSection As SummaryTableBuilder.DesignSection,
                                        ByVal pileRecord As ImportContext,
                                        ByVal Pile As MOD_PileClass.Pile,
                                        ByVal Z_Design As Double, ByRef MyBoring As CountryLookup.ProjectModel)
        Try

            designSection.Name = String.Format("由PILOT文件导入的设计剖面:{0}", Pile.MyPile.Name)
            designSection.ProjectInfo.Name = designSection.Name
            ' ResetStages(0) has to precede every Stages(0) access below. Anchors3 then holds only
            ' this pile, so Anchors3(0) here and in LinkPilotLoadTestsToFoundationFixed is this
            ' pile.
            designSection.ResetStages(0)
            designSection.Anchors3 = New List(Of MOD_PileClass.Pile)
            designSection.Anchors3.Add(Pile)
            With designSection
                For jj As Integer = 0 To .GetNumberOfWalls
                    .Walls(jj).GroundWater.Height = BinaryResources.GetDouble(1737)
                Next
            End With
            Dim orgtopZ As Double
            ' Z is rounded to a whole number first, so orgtopZ, the original head level used for
            ' the ground line and water, holds that whole number; the design offset is added
            ' afterwards. Example: Z 12.6 becomes 13, orgtopZ is 13, and with Z_Design 2 the pile
            ' Z becomes 15.
            Pile.MyPile.Z = Math.Round(Pile.MyPile.Z)
            orgtopZ = Math.Round(Pile.MyPile.Z, 2)
            Pile.MyPile.Z += Z_Design


            With designSection.ProjectInfo
                ' Top adds a resource margin to the offset pile head. Bottom subtracts Lfix, Lfree
                ' and another margin from it, so the drawing extends past the tip.
                .Top = Pile.MyPile.Z + BinaryResources.GetDouble(288)
                .Bottom = Pile.MyPile.Z - Pile.MyPile.Lfix - Pile.MyPile.Lfree - BinaryResources.GetDouble(85)
                .Right = BinaryResources.GetDouble(96)
                .Left = BinaryResources.GetDouble(381)
                .UnitSystem = 1
                ResetProjectInfo(designSection.ProjectInfo, 1)
                designSection.Geometry.UnitSystem = 1
                ResetProjectInfo(designSection.Geometry, 1)
            End With

            ' The ground surface is a two-point line spanning Left to Right at orgtopZ. The ground
            ' therefore stays at the original head level while the pile moves by Z_Design.
            designSection.Stages(0).LeftSurface = New GraphDrawing2.DataPoint(1) {}
            designSection.Stages(0).LeftSurface(0).X = designSection.ProjectInfo.Left
            designSection.Stages(0).LeftSurface(1).X = designSection.ProjectInfo.Right
            designSection.Stages(0).LeftSurface(0).Y = orgtopZ
            designSection.Stages(0).LeftSurface(1).Y = orgtopZ

            Dim pileLength As Double = pileRecord.Length
            ' This applies when the record length exceeds the resource threshold and Pile.Z()
            ' still equals orgtopZ to three decimals. Z is then raised by how much GetLength()
            ' exceeds the record length, and that same resource value is the smallest shift
            ' allowed.
            If pileLength > BinaryResources.GetDouble(8) Then
                If Math.Round(Pile.Z(), 3) = Math.Round(orgtopZ, 3) Then
                    Dim v2 As Double = Math.Max(Pile.MyPile.GetLength() - pileLength, BinaryResources.GetDouble(8))
                    Pile.MyPile.Z += Math.Round(v2, 3)
                End If
            End If

            ' The water level defaults to a fixed distance below orgtopZ, and a parseable
            ' water-table depth in the selected boring replaces it. Example: orgtopZ 13 and depth
            ' text "4.5" give 8.5. A null or non-numeric depth keeps the default, and BoringIndex
            ' must be a valid index into Borings.
            designSection.Stages(0).WaterData.Z = orgtopZ - BinaryResources.GetDouble(96)
            designSection.Stages(0).WaterData.Mode = 1

            Dim groundwaterDepth As Double
            If MyBoring.Borings(designSection.BoringIndex).DepthWaterTable IsNot Nothing AndAlso Double.TryParse(CStr(MyBoring.Borings(designSection.BoringIndex).DepthWaterTable), groundwaterDepth) Then
                designSection.Stages(0).WaterData.Z = Math.Round(orgtopZ - groundwaterDepth, 3)
            End If

            designSection.Stages(0).GeneralInfo.PerformDepthAnalysis = False
            designSection.Stages(0).GeneralInfo.PerformSettlementAnalysis = True
            designSection.Stages(0).GeneralInfo.BearingCapEquation = 1
            designSection.Stages(0).GeneralInfo.Settlement_Ymax = BinaryResources.GetDouble(60)
            designSection.Stages(0).GeneralInfo.MaxDepth = BinaryResources.GetDouble(198)
            designSection.Stages(0).GeneralInfo.DeltaDepth = BinaryResources.GetDouble(17)
            designSection.Stages(0).GeneralInfo.DFRC = If(Pile.MyPile.PileInstallMethod = 2, BinaryResources.GetInt(54), BinaryResources.GetInt(45))

            designSection.ConcCodeIndex = BinaryResources.GetInt(71)
            designSection.SteelCodeIndex = BinaryResources.GetInt(82)

            ' The code indices come from resources, not from the indices the section import used.
            ' They are copied into MySteelCode and MySupportConcCodeALL so both pairs agree.
            designSection.MySteelCode = designSection.SteelCodeIndex
            designSection.MySupportConcCodeALL = designSection.ConcCodeIndex
            designSection.UseCustomLineMode = False
            designSection.SurfaceLines = New List(Of SurfaceLineModule.SurfaceLine)
            ' This call runs after the stage options above, so anything it assigns replaces them.
            designSection.ApplyAxialGeoSuggestedSettings()

            Dim loadvalue As Double = BinaryResources.GetDouble(195)
            ' A positive Rows count sets the load to twice that count, so 150 rows give 300. Zero
            ' or a negative count keeps the resource default.
            If pileRecord.Rows > 0 Then
                loadvalue = pileRecord.Rows * 2
            End If

            designSection.Anchors3(0).ResetLoad(0, loadvalue, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            designSection.GroundProfile.Xmin = designSection.ProjectInfo.Left
            designSection.GroundProfile.Xmax = designSection.ProjectInfo.Right
            designSection.GroundProfile.Ymax = designSection.ProjectInfo.Top
            designSection.GroundProfile.Ymin = designSection.ProjectInfo.Bottom
            ' Geometry is replaced by ProjectInfo after the GroundProfile bounds are copied, so
            ' the Geometry settings made earlier last only until here.
            designSection.Geometry = designSection.ProjectInfo
        Catch ex As Exception
            Console.WriteLine(String.Format("配置设计剖面时出错: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Maps records in MyBoring.LoadTestRecords onto stages. Stage 0 takes the first record whose
    ''' numeric PileID equals the pile ID, and other matching records become stages 1, 2 and so on.
    ''' Each stage then gets a tension or compression load, and lateral matches are appended after
    ''' the last stage. Any exception sets stage 0's test index to -1.
    ''' </summary>
    Private Sub LinkPilotLoadTestsToFoundationFixed(ByRef designSection As SummaryTableBuilder.DesignSection, ByVal pileRecord As ImportContext, ByRef MyBoring As CountryLookup.ProjectModel)
        Try
            Dim relatedTests As List(Of DataPoint) = pileRecord.Samples

            If relatedTests IsNot Nothing AndAlso relatedTests.Count > 0 Then
                Console.WriteLine(String.Format("处理桩 {0} 关联的 {1} 个荷载试验", relatedTests.Count, pileRecord.ID))

                Dim bestCompressionIndex As Integer = -1

                If MyBoring.LoadTestRecords IsNot Nothing AndAlso MyBoring.LoadTestRecords.Length > 0 Then
                    For i As Integer = 0 To MyBoring.LoadTestRecords.GetUpperBound(0)
                        If MyBoring.LoadTestRecords(i) IsNot Nothing Then
                            ' Exit For makes the first numeric match win. A PileID that CDbl
                            ' cannot convert throws and sends control to the Catch.
                            If CDbl(MyBoring.LoadTestRecords(i).PileID) = pileRecord.ID Then
                                bestCompressionIndex = i
                                Exit For
                            End If

                        End If
                    Next
                End If

                If bestCompressionIndex >= 0 Then
                    designSection.Stages(0).LoadTestIndex = bestCompressionIndex
                    designSection.Stages(0).Name = String.Format("({0})", MyBoring.LoadTestRecords(bestCompressionIndex).Name)
                    designSection.Name += String.Format("-{0}", MyBoring.LoadTestRecords(bestCompressionIndex).Name)

                    designSection.Stages(0).GeneralInfo.PerformSettlementAnalysis = True
                    designSection.Stages(0).GeneralInfo.PerformDepthAnalysis = False
                    designSection.Stages(0).GeneralInfo.Settlement_Ymax = BinaryResources.GetDouble(60)
                    designSection.Stages(0).GeneralInfo.MaxDepth = BinaryResources.GetDouble(195)
                    designSection.Stages(0).GeneralInfo.DeltaDepth = BinaryResources.GetDouble(1)
                    ' Settlement_Ymax is assigned twice, and the value from ReturnMaxY is the one
                    ' that remains.
                    designSection.Stages(0).GeneralInfo.Settlement_Ymax = MyBoring.LoadTestRecords(bestCompressionIndex).ReturnMaxY(BinaryResources.GetDouble(60))

                    Console.WriteLine(String.Format("阶段1使用荷载试验 {0}: {1}", bestCompressionIndex, designSection.Name))
                Else
                    Console.WriteLine(String.Format("警告: 桩 {0} 没有匹配的抗压荷载试验", pileRecord.ID))
                    designSection.Stages(0).LoadTestIndex = -1
                End If

                If MyBoring.LoadTestRecords IsNot Nothing AndAlso MyBoring.LoadTestRecords.Length > 1 Then
                    Dim additionalCompressionIndices As New List(Of Integer)

                    For i As Integer = 0 To MyBoring.LoadTestRecords.GetUpperBound(0)
                        ' Each other non-null record is kept when its PileID equals the ID
                        ' directly or as text, or when IsExactPileMatch finds the ID as a token of
                        ' its name. When no best match was found, index 0 is considered too.
                        If MyBoring.LoadTestRecords(i) IsNot Nothing AndAlso i <> bestCompressionIndex Then
                            If MyBoring.LoadTestRecords(i).PileID <> pileRecord.ID Then
                                If (MyBoring.LoadTestRecords(i).PileID) <> pileRecord.ID.ToString AndAlso Not IsExactPileMatch(MyBoring.LoadTestRecords(i).Name, pileRecord.ID) Then Continue For
                            End If

                            additionalCompressionIndices.Add(i)
                        End If
                    Next

                    ' Extra tests take stages jj + 1, directly after stage 0, and AddStage creates
                    ' each one.
                    For jj As Integer = 0 To additionalCompressionIndices.Count - 1
                        Dim stageIndex As Integer = jj + 1
                        designSection.AddStage(designSection.Stages(), stageIndex)

                        designSection.Stages(stageIndex).LoadTestIndex = additionalCompressionIndices(jj)
                        designSection.Stages(stageIndex).Name = String.Format("({0})", MyBoring.LoadTestRecords(additionalCompressionIndices(jj)).Name)


                        designSection.Stages(stageIndex).GeneralInfo.PerformSettlementAnalysis = True
                        designSection.Stages(stageIndex).GeneralInfo.PerformDepthAnalysis = False
                        designSection.Stages(stageIndex).GeneralInfo.Settlement_Ymax = BinaryResources.GetDouble(60)

                        Console.WriteLine(String.Format("阶段{0}使用荷载试验 {1}", stageIndex, additionalCompressionIndices(jj)))
                    Next

                End If

                ''apply tensioin tests check if any groups 
                If designSection.Anchors3.Count > 0 Then
                    ' Clearing IsSameAllStages lets each stage hold its own load. A stage whose
                    ' index is -1 or past the record array keeps its earlier load; the others get
                    ' one resource FZ for tension tests and another for compression.
                    designSection.Anchors3(0).MyLoads.MyLoads(0).IsSameAllStages = False
                    For ii As Integer = 0 To designSection.GetNumberOfStages
                        If designSection.Stages(ii).LoadTestIndex >= 0 AndAlso designSection.Stages(ii).LoadTestIndex <= MyBoring.LoadTestRecords.GetUpperBound(0) Then
                            If MyBoring.LoadTestRecords(designSection.Stages(ii).LoadTestIndex).IsTensionTest Then
                                designSection.Anchors3(0).MyLoads.MyLoads(0).VAL(ii).FZ = BinaryResources.GetDouble(3)
                            Else
                                designSection.Anchors3(0).MyLoads.MyLoads(0).VAL(ii).FZ = BinaryResources.GetDouble(9)
                            End If
                        End If

                    Next

                End If

                ' The lateral pass loops to the upper bound of CountryLookup.LoadTestRecordsLat()
                ' while reading MyBoring.LoadTestRecords at the same index. A record matches by
                ' numeric PileID or by a name token.
                If CountryLookup.project3D.LoadTestRecords IsNot Nothing AndAlso MyBoring.LoadTestRecords.Length > 0 Then
                    Dim additionalLateraladditionalCompressionIndices As New List(Of Integer)

                    For ii As Integer = 0 To CountryLookup.LoadTestRecordsLat().GetUpperBound(0)
                        If MyBoring.LoadTestRecords(ii) IsNot Nothing Then
                            'and the pile ID matches the current pile
                            If CDbl(MyBoring.LoadTestRecords(ii).PileID) = pileRecord.ID OrElse IsExactPileMatch(MyBoring.LoadTestRecords(ii).Name, pileRecord.ID) Then
                                additionalLateraladditionalCompressionIndices.Add(ii)
                            End If
                        End If
                    Next

                    If additionalLateraladditionalCompressionIndices.Count > 0 Then
                        ' Lateral stages start after the current last stage, so with stages 0 to
                        ' 2, two matches go to stages 3 and 4. Each lateral stage stores the
                        ' record index in fz rather than LoadTestIndex, and its name has no
                        ' parentheses.
                        Dim projectwiththisPileType As Integer = designSection.GetNumberOfStages

                        For ii As Integer = 0 To additionalLateraladditionalCompressionIndices.Count - 1
                            Dim stageIndex As Integer = projectwiththisPileType + ii + 1

                            If stageIndex > designSection.GetNumberOfStages Then
                                designSection.AddStage(designSection.Stages(), stageIndex)
                            End If
                            designSection.Stages(stageIndex).fz = additionalLateraladditionalCompressionIndices(ii)
                            designSection.Stages(stageIndex).Name = String.Format("{0}", MyBoring.LoadTestRecords(additionalLateraladditionalCompressionIndices(ii)).Name)

                            Console.WriteLine(String.Format("阶段{0}使用水平荷载试验 {1}", additionalLateraladditionalCompressionIndices(ii), stageIndex))
                        Next

                    End If

                End If
            Else
                Console.WriteLine(String.Format("桩 {0} 没有关联的荷载试验", pileRecord.ID))
                designSection.Stages(0).LoadTestIndex = -1
            End If
        Catch ex As Exception
            Console.WriteLine(String.Format("关联桩 {0} 荷载试验时出错: {1}", pileRecord.ID, ex.Message))
            designSection.Stages(0).LoadTestIndex = -1
        End Try
    End Sub

    ''' <summary>
    ''' Splits the name on spaces, commas and parentheses, drops empty pieces and compares each
    ''' piece with the ID ignoring case, so only a whole token matches. "Test (12), comp" matches
    ''' 12, but "P12" does not. A null name throws.
    ''' </summary>
    Private Function IsExactPileMatch(ByVal name As String, ByVal pileId As String) As Boolean
        Dim s As String = name
        Return s.
       Split(New String() {" ", ",", "(", ")"}, StringSplitOptions.RemoveEmptyEntries).
       Contains(pileId, StringComparer.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Creates a pile object by transferring relevant information from a PILOT pile record.
    ''' </summary>
    Private Function CreatePileFromPILOT(ByVal pileRecord As ImportContext, ByRef steelCodeIndex As Integer) As MOD_PileClass.Pile
        ' The name uses ProjectNumber when present, otherwise the ID. The four setters then run in
        ' order and each catches its own errors, so a bad field falls back inside its setter
        ' instead of failing the pile; only an exception outside them returns Nothing.
        Dim newPile As New MOD_PileClass.Pile()
        Try

            newPile.MyPile.Name = If(String.IsNullOrEmpty(pileRecord.ProjectNumber),
                                        String.Format("桩 {0}", pileRecord.ID),
                                        String.Format("桩 {0}", pileRecord.ProjectNumber))


            SetPILOTPileGeometry(newPile, pileRecord)

            ' Position03
            SetPILOTPilePosition(newPile, pileRecord)

            ' Installation04
            SetPILOTPileInstallationMethod(newPile, pileRecord)

            ' Additional info05
            SetPILOTConstructionDetails(newPile, pileRecord)

            ' Initialize
            newPile.MyPile.Redim_Support_Nstages(0)
            ' The support and result stage arrays are both sized to stage 0 before IsActive(0) is
            ' written.
            newPile.Redim_ResultsNstages(0, False)
            newPile.MyPile.IsActive(0) = True
            newPile.MyPile.Angle = BinaryResources.GetDouble(198)
            newPile.MyPile.IsPermanent = True


            Try
                ' A failed type-code lookup is ignored, which leaves DeepFoundationTypeCode
                ' unchanged while the pile is still returned.
                If Not String.IsNullOrEmpty(pileRecord.PileType) Then
                    newPile.MyPile.DeepFoundationTypeCode = CodeTables.WorkHandler.GetDeepFoundationTypeConstant(pileRecord.PileType)
                End If
            Catch ex As Exception

            End Try

            Return newPile

        Catch ex As Exception
            Console.WriteLine(String.Format("从 PILOT 创建桩时出错: {0}", pileRecord.ProjectNumber, ex.Message))
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Lfix comes from the record length and Lfree from a resource value. Two guards follow in
    ''' order: a length at or below the first threshold is replaced, then anything still below the
    ''' second threshold is replaced again, so the second guard also checks the first replacement.
    ''' On an exception, both lengths get fallback values.
    ''' </summary>
    Private Sub SetPILOTPileGeometry(ByRef Pile As MOD_PileClass.Pile, ByVal pileVert As ImportContext)
        Try
            Dim pileLength = pileVert.Length
            Pile.MyPile.Lfix = pileLength
            Pile.MyPile.Lfree = BinaryResources.GetDouble(16)

            If Pile.MyPile.Lfix <= BinaryResources.GetDouble(8) Then
                Pile.MyPile.Lfix = BinaryResources.GetDouble(316)
            End If

            If Pile.MyPile.Lfix < BinaryResources.GetDouble(9) Then
                Pile.MyPile.Lfix = BinaryResources.GetDouble(43)
            End If

            Console.WriteLine(String.Format("导入桩长 {0}m，调整后 {1}m", pileLength, Pile.MyPile.Lfix))
        Catch ex As Exception
            Console.WriteLine(String.Format("设置桩几何时出错: {0}", ex.Message))
            Pile.MyPile.Lfix = BinaryResources.GetDouble(135) 'fail-save
            Pile.MyPile.Lfree = BinaryResources.GetDouble(43)
        End Try

    End Sub

End Module
