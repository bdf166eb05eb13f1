Partial Module ReportModule
    Partial Public Class ReportBuilder

        Public Const HeaderRowHeight As Integer = 24
        Public Const RowHeight As Integer = 20
        Public Const PageWidth As Integer = 600
        Public Const EmptyCount As Integer = 0
        Public Const DecimalPlaces As Integer = 4

        ''' <summary>
        ''' Builds a report for the section at cur_sect. It holds a title, an intro block, and then,
        ''' for each stage that is both included in the report and flagged for settlement analysis,
        ''' a two-column table and a drawn sketch. cur_sect is passed ByRef but only read here. Any
        ''' exception, including the deliberate one raised when no stage asks for depth analysis,
        ''' ends in the Catch, so callers get Nothing instead of a partial report.
        ''' </summary>
        Shared Function stageSketchesWithSettlementAnalysis(ByRef cur_sect As Integer) As DevExpress.XtraReports.UI.XtraReport

            Dim my_str As String
            Dim TowerName As String

            Dim doAnalysis As Boolean

            Dim RepBuilder As New Reports.XtraReportBuilder

            Try
                ' The section is read once into excavation_stages and drives both stage loops. The
                ' table and sketch code further down still reaches the same section through
                ' CountryLookup.DesignSections(cur_sect).
                Dim excavation_stages = CountryLookup.DesignSections(cur_sect)

                ' doAnalysis only ever turns True inside the loop. It stays False when the stage
                ' range is empty or no stage in it sets PerformDepthAnalysis.
                doAnalysis = False

                ' The start and end offsets of the stage range come from BinaryResources, the same
                ' as in the second loop below. If the indexing base of Stages changes, both loops
                ' must change together.
                For i1 = BinaryResources.GetInt(1) To excavation_stages.Stages.Count - BinaryResources.GetInt(0)
                    If CountryLookup.DesignSections(cur_sect).Stages(i1).GeneralInfo.PerformDepthAnalysis Then doAnalysis = True
                Next

                ' The bare exception is a way to jump to the Catch, so a section without any
                ' depth-analysis stage yields Nothing rather than an empty report.
                If Not doAnalysis Then Throw New System.Exception

                ' TowerName is only used later, in the info rectangle that is added when
                ' FirstStartupFlag is set.
                TowerName = SummaryTableBuilder.ProjectFilePath
                ' Long paths keep a leading piece, a separator text and the trailing piece. The
                ' tail is taken with Substring(Length - N), where N is the same threshold as in
                ' the test, so the tail is always the last N characters. For example, with N = 40,
                ' a 100-character path keeps characters 60 to 99.
                If TowerName.Length > BinaryResources.GetInt(290) Then TowerName = SummaryTableBuilder.ProjectFilePath.Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(16)) & TextDecoder.Decode("", 63125) & SummaryTableBuilder.ProjectFilePath.Substring(TowerName.Length - BinaryResources.GetInt(290))

                With RepBuilder
                    ' addLine returns the element it created, so the nested With sets the border
                    ' style and width on that title element itself.
                    With .addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock(TextDecoder.Decode("", 62053), TextDecoder.Decode("", 61743)), TitleFont)
                        .Borders = BinaryResources.GetInt(19)
                        .BorderWidth = BinaryResources.GetFloat(2)
                    End With
                    .addSpace(BinaryResources.GetInt(16))
                    .addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("", 62053), TextDecoder.Decode("", 58408)), BodyFont)
                End With

                ' VB's And does not short-circuit, so GeneralInfo.PerformSettlementAnalysis is
                ' read even for stages left out of the report.
                For k = BinaryResources.GetInt(1) To excavation_stages.Stages.Count - BinaryResources.GetInt(0)
                    If excavation_stages.Stages(k).IncludeInReport And excavation_stages.Stages(k).GeneralInfo.PerformSettlementAnalysis Then

                        ' colW sets the width of each table column. Entries that are not assigned
                        ' below keep the Integer default of zero.
                        Dim colW(BinaryResources.GetInt(3) - 1) As Integer
                        colW(BinaryResources.GetInt(1)) = BinaryResources.GetInt(41)
                        colW(BinaryResources.GetInt(0)) = BinaryResources.GetInt(41)
                        ' The first dimension matches the colW column count. The second dimension
                        ' follows the upper bound of LateralDisp in stage k's results for the
                        ' anchor at the first Anchors3 index. The header writes and the loop
                        ' writes use the same BinaryResources offsets as this declaration, so they
                        ' must change together.
                        Dim tableStrData(BinaryResources.GetInt(3) - 1, CountryLookup.DesignSections(cur_sect).Anchors3(BinaryResources.GetInt(1)).MyRes.AnalysisResults(k).LateralDisp.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) As String
                        ' The header cells join a decoded label, a project-wide value (Depth or
                        ' PileLoad) and a shared suffix text. Every stage's table gets the same
                        ' headers.
                        tableStrData(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59793) & CountryLookup.GeneralInfo.Depth & TextDecoder.Decode("", 62683)
                        tableStrData(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59039) & CountryLookup.GeneralInfo.PileLoad & TextDecoder.Decode("", 62683)

                        ' The loop follows LateralDisp's upper bound but also reads PrvdStiffness
                        ' at each i2. If PrvdStiffness is shorter, an IndexOutOfRange exception is
                        ' raised and the whole report becomes Nothing.
                        For i2 = BinaryResources.GetInt(1) To CountryLookup.DesignSections(cur_sect).Anchors3(BinaryResources.GetInt(1)).MyRes.AnalysisResults(k).LateralDisp.GetUpperBound(BinaryResources.GetInt(1))
                            ' Stiffness is rounded to the project's RoundingDigits. The Double
                            ' result is turned into a String by an implicit conversion, so the
                            ' decimal separator follows the current culture.
                            tableStrData(BinaryResources.GetInt(1), i2 + BinaryResources.GetInt(0)) = Math.Round(CountryLookup.DesignSections(cur_sect).Anchors3(BinaryResources.GetInt(1)).MyRes.AnalysisResults(k).PrvdStiffness(i2), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                            ' Displacement is rounded to a fixed digit count from BinaryResources,
                            ' not to the project setting used for the stiffness column.
                            tableStrData(BinaryResources.GetInt(0), i2 + BinaryResources.GetInt(0)) = Math.Round(CountryLookup.DesignSections(cur_sect).Anchors3(BinaryResources.GetInt(1)).MyRes.AnalysisResults(k).LateralDisp(i2), BinaryResources.GetInt(2))
                        Next

                        ' The table caption is a decoded label followed by the stage index k, so
                        ' each settlement table names its stage.
                        my_str = TextDecoder.Decode("", 57761) & k
                        RepBuilder.addTable(BinaryResources.GetInt(1), my_str, colW, tableStrData, (BinaryResources.GetInt(26)), BodyFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)
                        ' Each stage gets a new bitmap of fixed pixel size. Clearing it to white
                        ' gives the sketch an opaque background in the report.
                        Dim bp As Drawing.Bitmap = New Drawing.Bitmap(BinaryResources.GetInt(2120), BinaryResources.GetInt(1569))
                        Dim gr As Drawing.Graphics = Drawing.Graphics.FromImage(bp)
                        gr.Clear(Drawing.Color.White)

                        ' The global drawing switches on UnitConversions and CodeTables are saved
                        ' here, together with two MemberFlags entries, before they are
                        ' overwritten. The snapshot must come before the assignments below, or the
                        ' restore would only write back the forced values.
                        Dim prevSlopesDraw = UnitConversions.HasUnsavedChanges
                        Dim prevNumbersDraw = UnitConversions.AllowRotation
                        Dim prevCapDraw = UnitConversions.ShowMeshLines
                        Dim prevLayersNamesDraw = UnitConversions.IsMetric
                        Dim prevCapDrawSettlement = UnitConversions.AllowOverwrite
                        Dim prevEarthLoadDraw = UnitConversions.IsCalibrated
                        Dim prevLoadingDraw = UnitConversions.ShowProgress
                        Dim prevWaterPressDraw = UnitConversions.ShowHingeSymbols
                        Dim prevEarthPressDraw = UnitConversions.ShowSupportIcons
                        Dim prevDWDdraw = UnitConversions.IsSolving
                        Dim prevProposedSectionDraw = UnitConversions.ShowCentroids
                        Dim prevExcavationDraw = UnitConversions.ShowAnnotations
                        Dim prevAnchorsDraw = UnitConversions.ShowDimensionLines
                        Dim prevActingForcesDraw = UnitConversions.ShowOutputPane
                        Dim prevResistingForcesDraw = UnitConversions.ShowSearchBar
                        Dim prevSingalPilesDraw = UnitConversions.ShowBoltMarks
                        Dim prevPileSectionDraw = UnitConversions.HasZoneData
                        Dim prevOnlyShapeDraw = UnitConversions.ConfirmExit
                        Dim prevSpringsDraw = UnitConversions.HasChanges
                        Dim prevArrowsDraw = UnitConversions.HasWater
                        Dim prevAnchorsFull As Boolean = CodeTables.IsPileVisible
                        Dim prevPointsNamesDraw = CodeTables.IsPileAutoSaveEnabled
                        Dim prevPointsLinesDraw = CodeTables.IsPileLocked
                        Dim prevPartialAssignedMatDraw As Boolean = CodeTables.IsPileHidden
                        ' Only these two MemberFlags entries are saved and later restored, because
                        ' they are the only entries this method writes. MemberFlags itself is
                        ' passed to the drawing call.
                        Dim prevEmbLot = UnitConversions.MemberFlags(BinaryResources.GetInt(74))
                        Dim prevAllPileSections = UnitConversions.MemberFlags(BinaryResources.GetInt(70))

                        ' The forced values set how UpdateExcavationStages renders this stage for
                        ' the report. Other code that reads these shared switches sees the forced
                        ' values until they are restored.
                        UnitConversions.MemberFlags(BinaryResources.GetInt(70)) = BinaryResources.GetInt(0) <> 0
                        UnitConversions.MemberFlags(BinaryResources.GetInt(74)) = BinaryResources.GetInt(1) <> 0
                        UnitConversions.AllowRotation = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowMeshLines = BinaryResources.GetInt(0) <> 0
                        UnitConversions.IsMetric = BinaryResources.GetInt(1) <> 0
                        UnitConversions.AllowOverwrite = BinaryResources.GetInt(1) <> 0
                        UnitConversions.IsCalibrated = BinaryResources.GetInt(0) <> 0
                        UnitConversions.ShowProgress = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowHingeSymbols = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowSupportIcons = BinaryResources.GetInt(1) <> 0
                        UnitConversions.IsSolving = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowCentroids = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowAnnotations = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowDimensionLines = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowOutputPane = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowSearchBar = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowBoltMarks = BinaryResources.GetInt(1) <> 0
                        UnitConversions.HasZoneData = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ConfirmExit = BinaryResources.GetInt(1) <> 0
                        UnitConversions.HasChanges = BinaryResources.GetInt(1) <> 0
                        UnitConversions.HasWater = BinaryResources.GetInt(1) <> 0

                        ' The stage is drawn into bp through gr. The two position arguments come
                        ' from UnitConversions.ActiveZoneCount and MaxNodes minus fixed amounts.
                        ' ShowBoltMarks is passed after being forced above, so the call receives
                        ' the forced value, not the user's setting.
                        SummaryTableBuilder.UpdateExcavationStages(excavation_stages, gr, BinaryResources.GetInt(815), BinaryResources.GetInt(5173), excavation_stages.Stages(k), excavation_stages.Geometry, excavation_stages.GroundProfile,
                                              k, UnitConversions.ActiveZoneCount - BinaryResources.GetInt(76), UnitConversions.MaxNodes - BinaryResources.GetInt(54), UnitConversions.ShowBoltMarks, BinaryResources.GetInt(1),
                                              BinaryResources.GetInt(0) <> 0, UnitConversions.MemberFlags, cur_sect, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                        ' The UnitConversions switches get their saved values back right after
                        ' drawing, in the same pairing used when they were saved.
                        UnitConversions.AllowRotation = prevNumbersDraw
                        UnitConversions.ShowMeshLines = prevCapDraw
                        UnitConversions.IsMetric = prevLayersNamesDraw
                        UnitConversions.AllowOverwrite = prevCapDrawSettlement
                        UnitConversions.IsCalibrated = prevEarthLoadDraw
                        UnitConversions.ShowProgress = prevLoadingDraw
                        UnitConversions.ShowHingeSymbols = prevWaterPressDraw
                        UnitConversions.ShowSupportIcons = prevEarthPressDraw
                        UnitConversions.IsSolving = prevDWDdraw
                        UnitConversions.ShowCentroids = prevProposedSectionDraw
                        UnitConversions.ShowAnnotations = prevExcavationDraw
                        UnitConversions.ShowDimensionLines = prevAnchorsDraw
                        UnitConversions.ShowOutputPane = prevActingForcesDraw
                        UnitConversions.ShowSearchBar = prevResistingForcesDraw
                        UnitConversions.ShowBoltMarks = prevSingalPilesDraw
                        UnitConversions.HasZoneData = prevPileSectionDraw
                        UnitConversions.ConfirmExit = prevOnlyShapeDraw
                        UnitConversions.HasChanges = prevSpringsDraw
                        UnitConversions.HasWater = prevArrowsDraw

                        ' When FirstStartupFlag is set, the sketch is wrapped with an info
                        ' rectangle. It carries a title built from cur_sect and the stage name,
                        ' the engineer and company from the project info, the owner and version
                        ' texts, the shortened path, today's date in the culture's short format,
                        ' and an image from TextBlocks. Otherwise the plain bitmap is added.
                        If ReportModule.FirstStartupFlag Then
                            RepBuilder.addImage(BinaryResources.GetInt(1), Reports.Utils.insertInfoRectangle(bp, TextDecoder.Decode("", 57530) & cur_sect & TextDecoder.Decode("", 63685) & CountryLookup.DesignSections(cur_sect).Stages(k).Name, CountryLookup.Project3D.GeneralInfo.Engineer, CountryLookup.Project3D.GeneralInfo.Company, InfoRectangles.infoRectOwner(), InfoRectangles.infoRectVersion(), TowerName, System.DateTime.Now.ToShortDateString, TextBlocks.getImage(TextDecoder.Decode("", 62053), TextDecoder.Decode("", 63467))))
                        Else
                            RepBuilder.addImage(BinaryResources.GetInt(1), bp)
                        End If

                        ' This spacing separates one stage's table-and-sketch block from the next.
                        RepBuilder.addSpace(BinaryResources.GetInt(70))
                        ' The CodeTables switches and the two MemberFlags entries are put back
                        ' last, after the image is added. Each later stage therefore starts from
                        ' the caller's state again.
                        CodeTables.IsPileVisible = prevAnchorsFull
                        CodeTables.IsPileAutoSaveEnabled = prevPointsNamesDraw
                        CodeTables.IsPileLocked = prevPointsLinesDraw
                        CodeTables.IsPileHidden = prevPartialAssignedMatDraw
                        UnitConversions.MemberFlags(BinaryResources.GetInt(74)) = prevEmbLot
                        UnitConversions.MemberFlags(BinaryResources.GetInt(70)) = prevAllPileSections

                    End If
                Next

                ' This line is reached only when every stage is processed without an exception.
                Return RepBuilder.getReport

            Catch ex As Exception

                ' The exception is dropped without being logged. A Nothing result cannot tell the
                ' caller whether the section had no depth analysis or something failed.
                Return Nothing
            End Try


        End Function

        ''' <summary>
        ''' Builds the assumptions part of the report on a new page: a title, an intro block and a
        ''' section heading, then two tables. The section's GenerateHelicalAnalysisAssumptionsTable
        ''' and GenerateHelicalAnalysisAssumptionsTable_EffectiveStressMethod fill the tables.
        ''' cur_sect is taken ByVal here, unlike the sketch methods. Any exception gives Nothing.
        ''' </summary>
        Shared Function stageAssumptions(ByVal cur_sect As Integer) As DevExpress.XtraReports.UI.XtraReport

            Dim i2 As Integer

            ' col_w and data_string are shared by both tables. Each is reassigned once per table,
            ' so the second table's sizes never depend on the first's.
            Dim col_w() As Integer
            Dim data_string(,) As String

            Dim RepBuilder As New Reports.XtraReportBuilder

            Try
                ' The page break is added before the title, so the assumptions always start on a
                ' fresh page.
                RepBuilder.addPageBreak()

                With RepBuilder
                    With .addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextDecoder.Decode("", 58335), TitleFont)
                        .Borders = BinaryResources.GetInt(19)
                        .BorderWidth = BinaryResources.GetFloat(2)
                    End With
                    .addSpace(BinaryResources.GetInt(16))

                    .addLines(BinaryResources.GetInt(1), TextBlocks.getBlock(TextDecoder.Decode("", 62973), TextDecoder.Decode("", 63494)), BodyFont)
                End With

                With CountryLookup.DesignSections(cur_sect)
                    ' The heading text comes from ReportModule.SelectConfigTextByIndex, not from a
                    ' decoded string like the other labels.
                    RepBuilder.addLine(BinaryResources.GetInt(27), ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2076)), SectionFont)
                    ' The generator is expected to assign data_string. The next line reads its
                    ' upper bound, so a generator that leaves it as Nothing throws, and the method
                    ' returns Nothing.
                    .GenerateHelicalAnalysisAssumptionsTable(data_string)

                    ' ReDim to the upper bound gives col_w one entry per index of that data_string
                    ' dimension. For example, an upper bound of 3 gives entries 0 to 3.
                    ReDim col_w(data_string.GetUpperBound(BinaryResources.GetInt(1)))
                    ' Every entry from the starting index to the end gets the same default width
                    ' before chosen columns are overridden.
                    For i2 = BinaryResources.GetInt(0) To col_w.GetUpperBound(BinaryResources.GetInt(1))
                        col_w(i2) = BinaryResources.GetInt(295)
                    Next

                    col_w(BinaryResources.GetInt(1)) = BinaryResources.GetInt(364)
                    ' The last column is found through GetUpperBound, so its override follows the
                    ' generator's column count instead of a fixed position.
                    col_w(col_w.GetUpperBound(BinaryResources.GetInt(1))) = BinaryResources.GetInt(45)

                    ' The first table is added before data_string is reused, so the call sees the
                    ' first generator's data.
                    RepBuilder.addTable(BinaryResources.GetInt(1), TextDecoder.Decode("", 58431), col_w, data_string, (BinaryResources.GetInt(26)), BodyFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                    RepBuilder.addSpace(BinaryResources.GetInt(21))
                    ' The second generator assigns data_string again. Nothing below reads the
                    ' first table's data.
                    .GenerateHelicalAnalysisAssumptionsTable_EffectiveStressMethod(data_string)

                    ' Sizing is redone from the new data_string. The two tables can have different
                    ' column counts.
                    ReDim col_w(data_string.GetUpperBound(BinaryResources.GetInt(1)))
                    For i2 = BinaryResources.GetInt(0) To col_w.GetUpperBound(BinaryResources.GetInt(1))
                        col_w(i2) = BinaryResources.GetInt(295)
                    Next

                    ' Two columns get the narrower width here, where the first table widened one
                    ' column and narrowed only the last.
                    col_w(BinaryResources.GetInt(1)) = BinaryResources.GetInt(45)
                    col_w(BinaryResources.GetInt(2)) = BinaryResources.GetInt(45)
                    RepBuilder.addTable(BinaryResources.GetInt(1), TextDecoder.Decode("", 61103), col_w, data_string, (BinaryResources.GetInt(26)), BodyFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                End With


                ' Both tables are in the report only if neither generator nor addTable threw.
                Return RepBuilder.getReport
            Catch ex As Exception
                ' Any exception drops both tables, and the caller gets Nothing.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Draws failure-mode sketches of pile pile_num in section cur_sect for each stage included
        ''' in the report. Helical piles get two bitmaps per stage, each holding two drawings side
        ''' by side. Other piles get one bitmap with two drawings. Global drawing switches are
        ''' forced for the sketches and restored at the end of each stage. A section in the excluded
        ''' analysis mode, or any exception, yields Nothing.
        ''' </summary>
        Shared Function stageSketchesFailureModes(ByRef cur_sect As Integer, ByRef pile_num As Integer) As DevExpress.XtraReports.UI.XtraReport

            Dim RepBuilder As New Reports.XtraReportBuilder

            Try
                Dim excavation_stages = CountryLookup.DesignSections(cur_sect)

                Dim TowerName As String = SummaryTableBuilder.ProjectFilePath
                ' The shortening rule is the same as in stageSketchesWithSettlementAnalysis, with
                ' a different separator text: the head piece, a separator, then the last N
                ' characters.
                If TowerName.Length > BinaryResources.GetInt(290) Then TowerName = SummaryTableBuilder.ProjectFilePath.Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(16)) & TextDecoder.Decode("", 57793) & SummaryTableBuilder.ProjectFilePath.Substring(TowerName.Length - BinaryResources.GetInt(290))

                ' This check runs before the page break and title, so an excluded section adds
                ' nothing at all.
                If excavation_stages.DaldaDexanalysisMode = BinaryResources.GetInt(0) Then Return Nothing

                Dim dl As New DevExpress.XtraReports.UI.XRLabel

                RepBuilder.addPageBreak()

                With RepBuilder.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextDecoder.Decode("", 63226) & CountryLookup.DesignSections(cur_sect).Name & TextDecoder.Decode("", 60564), TitleFont)
                    .Borders = BinaryResources.GetInt(19)
                    .BorderWidth = BinaryResources.GetFloat(2)
                End With
                RepBuilder.addSpace(BinaryResources.GetInt(21))

                ' Stages not marked IncludeInReport are skipped completely. The forced switches
                ' are saved and restored inside the If, so skipped stages touch no global state.
                For k = BinaryResources.GetInt(1) To excavation_stages.Stages.Count - BinaryResources.GetInt(0)
                    If excavation_stages.Stages(k).IncludeInReport Then
                        ' The stage title text is written only for stages that set
                        ' DefineCapFromSettlement. Other stages get their images with no heading.
                        If excavation_stages.Stages(k).GeneralInfo.DefineCapFromSettlement Then
                            RepBuilder.addText(BinaryResources.GetInt(1), TextDecoder.Decode("", 63019) & excavation_stages.Stages(k).Name & TextDecoder.Decode("", 63543), UnitConversions.TitleFont)
                        End If

                        ' defMultXSizeWinForm scales every pixel dimension below, so the bitmaps
                        ' and drawing offsets grow or shrink together.
                        Dim defMultXSizeWinForm As Double = BinaryResources.GetDouble(101)

                        Dim lDpi As Integer = BinaryResources.GetInt(440), maxX As Integer = BinaryResources.GetInt(316), maxY As Integer = BinaryResources.GetInt(2109)
                        Dim offY As Integer
                        Dim restY As Integer = maxY
                        ' offY is worked out from maxX before it is scaled, then scaled along with
                        ' the others. Both the divided width and the subtracted constant end up
                        ' multiplied by the factor. The Double result is stored in an Integer,
                        ' which VB rounds half to even, so 2.5 becomes 2.
                        offY = maxX / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(87)

                        ' restY held the unscaled maxY and goes through the same multiplication,
                        ' so after scaling it always equals maxY.
                        maxY = (maxY * defMultXSizeWinForm)
                        maxX = (maxX * defMultXSizeWinForm)
                        restY = (restY * defMultXSizeWinForm)
                        offY = (offY * defMultXSizeWinForm)


                        ' SetResolution changes only the DPI metadata, not the pixel size, so the
                        ' bitmap keeps maxX by maxY pixels.
                        Dim bp As Drawing.Bitmap = New Drawing.Bitmap(maxX, maxY)
                        bp.SetResolution(lDpi, lDpi)

                        ' bp1 is drawn on and added to the report only in the helical branch.
                        ' Otherwise it stays a blank white bitmap.
                        Dim bp1 As Drawing.Bitmap = New Drawing.Bitmap(maxX, maxY)
                        bp1.SetResolution(lDpi, lDpi)

                        Dim gr As Drawing.Graphics = Drawing.Graphics.FromImage(bp)
                        Dim gr1 As Drawing.Graphics = Drawing.Graphics.FromImage(bp1)
                        gr.Clear(Drawing.Color.White)
                        gr1.Clear(Drawing.Color.White)

                        ' Unlike the settlement method, this snapshot's HasUnsavedChanges is also
                        ' forced and restored here. The restore block at the end covers every
                        ' value saved.
                        Dim prevSlopesDraw = UnitConversions.HasUnsavedChanges
                        Dim prevNumbersDraw = UnitConversions.AllowRotation
                        Dim prevCapDraw = UnitConversions.ShowMeshLines
                        Dim prevLayersNamesDraw = UnitConversions.IsMetric
                        Dim prevCapDrawSettlement = UnitConversions.AllowOverwrite
                        Dim prevEarthLoadDraw = UnitConversions.IsCalibrated
                        Dim prevLoadingDraw = UnitConversions.ShowProgress
                        Dim prevWaterPressDraw = UnitConversions.ShowHingeSymbols
                        Dim prevEarthPressDraw = UnitConversions.ShowSupportIcons
                        Dim prevDWDdraw = UnitConversions.IsSolving
                        Dim prevProposedSectionDraw = UnitConversions.ShowCentroids
                        Dim prevExcavationDraw = UnitConversions.ShowAnnotations
                        Dim prevAnchorsDraw = UnitConversions.ShowDimensionLines
                        Dim prevActingForcesDraw = UnitConversions.ShowOutputPane
                        Dim prevResistingForcesDraw = UnitConversions.ShowSearchBar
                        Dim prevSingalPilesDraw = UnitConversions.ShowBoltMarks
                        Dim prevPileSectionDraw = UnitConversions.HasZoneData
                        Dim prevOnlyShapeDraw = UnitConversions.ConfirmExit
                        Dim prevSpringsDraw = UnitConversions.HasChanges
                        Dim prevArrowsDraw = UnitConversions.HasWater
                        Dim prevAnchorsFull As Boolean = CodeTables.IsPileVisible
                        Dim prevPointsNamesDraw = CodeTables.IsPileAutoSaveEnabled
                        Dim prevPointsLinesDraw = CodeTables.IsPileLocked
                        Dim prevPartialAssignedMatDraw As Boolean = CodeTables.IsPileHidden


                        ' These forced values and the CodeTables settings below are in place for
                        ' the first drawing of each stage.
                        UnitConversions.HasUnsavedChanges = BinaryResources.GetInt(1) <> 0
                        UnitConversions.AllowRotation = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowMeshLines = BinaryResources.GetInt(0) <> 0
                        UnitConversions.IsMetric = BinaryResources.GetInt(1) <> 0
                        UnitConversions.AllowOverwrite = BinaryResources.GetInt(1) <> 0
                        UnitConversions.IsCalibrated = BinaryResources.GetInt(0) <> 0
                        UnitConversions.ShowProgress = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowHingeSymbols = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowSupportIcons = BinaryResources.GetInt(1) <> 0
                        UnitConversions.IsSolving = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowCentroids = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowAnnotations = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowDimensionLines = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowOutputPane = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowSearchBar = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowBoltMarks = BinaryResources.GetInt(1) <> 0
                        UnitConversions.HasZoneData = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ConfirmExit = BinaryResources.GetInt(1) <> 0
                        UnitConversions.HasChanges = BinaryResources.GetInt(1) <> 0
                        UnitConversions.HasWater = BinaryResources.GetInt(1) <> 0

                        CodeTables.IsPileVisible = BinaryResources.GetInt(1) <> 0
                        CodeTables.IsPileHidden = BinaryResources.GetInt(1) <> 0
                        CodeTables.IsPileAutoSaveEnabled = BinaryResources.GetInt(0) <> 0
                        CodeTables.IsPileLocked = BinaryResources.GetInt(1) <> 0


                        ' SetProjectInfoForPile gets the section geometry and stage k before any
                        ' drawing. The helical branch runs it again before its second bitmap.
                        Dim preInf = excavation_stages.GroundProfile
                        Dim pro = excavation_stages.Geometry
                        excavation_stages.Anchors3(pile_num).MyPile.SetProjectInfoForPile(pro, k, excavation_stages)

                        ' Both positions are scaled by the same factor as the bitmap and rounded
                        ' into Integers.
                        Dim yPos As Integer = BinaryResources.GetDouble(288) * defMultXSizeWinForm
                        Dim xPos As Integer = UnitConversions.ActiveZoneCount * defMultXSizeWinForm

                        ' The branch depends on the pile type. Helical piles get a second bitmap
                        ' in which the CodeTables switches are set differently.
                        If excavation_stages.Anchors3(pile_num).IsHelical() Then
                            ' The first drawing of a bitmap is placed at xPos. The second is
                            ' shifted right by offY, so the two drawings sit side by side on one
                            ' image.
                            SummaryTableBuilder.UpdateExcavationStagesOnlyPile(excavation_stages, gr, offY, restY, excavation_stages.Stages(k), pro, preInf,
                                                              k, xPos, yPos, UnitConversions.ShowBoltMarks, BinaryResources.GetInt(1), BinaryResources.GetInt(0) <> 0, UnitConversions.MemberFlags, cur_sect, BinaryResources.GetInt(1) <> 0, pile_num, BinaryResources.GetInt(0) <> 0, "", BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)

                            ' Between the two calls the four CodeTables switches take a different
                            ' combination, so the two drawings on one bitmap are made under
                            ' different settings.
                            CodeTables.IsPileVisible = BinaryResources.GetInt(1) <> 0
                            CodeTables.IsPileHidden = BinaryResources.GetInt(1) <> 0
                            CodeTables.IsPileAutoSaveEnabled = BinaryResources.GetInt(1) <> 0
                            CodeTables.IsPileLocked = BinaryResources.GetInt(0) <> 0

                            SummaryTableBuilder.UpdateExcavationStagesOnlyPile(excavation_stages, gr, offY, restY, excavation_stages.Stages(k), pro, preInf,
                                                              k, xPos + offY, yPos, UnitConversions.ShowBoltMarks, BinaryResources.GetInt(1), BinaryResources.GetInt(0) <> 0, UnitConversions.MemberFlags, cur_sect, BinaryResources.GetInt(1) <> 0, pile_num, BinaryResources.GetInt(0) <> 0, "", BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)

                            ' The red border is sized from the scaled maxX and maxY minus a
                            ' margin, so it follows any change in the scale factor.
                            gr.DrawRectangle(Drawing.Pens.Red, BinaryResources.GetInt(0), BinaryResources.GetInt(0), maxX - BinaryResources.GetInt(3), maxY - BinaryResources.GetInt(3))

                            ' bp is added before bp1 is drawn, which sets the order of the two
                            ' images in the report.
                            RepBuilder.addImage(BinaryResources.GetInt(1), bp)

                            ' The CodeTables switches are set to the combination used for bp1's
                            ' first drawing.
                            CodeTables.IsPileVisible = BinaryResources.GetInt(1) <> 0
                            CodeTables.IsPileHidden = BinaryResources.GetInt(0) <> 0
                            CodeTables.IsPileAutoSaveEnabled = BinaryResources.GetInt(0) <> 0
                            CodeTables.IsPileLocked = BinaryResources.GetInt(1) <> 0

                            ' pro and preInf are read again and the pile info is set again, so bp1
                            ' is drawn from freshly prepared data, not from whatever the bp
                            ' drawings left.
                            pro = excavation_stages.Geometry
                            preInf = excavation_stages.GroundProfile
                            excavation_stages.Anchors3(pile_num).MyPile.SetProjectInfoForPile(pro, k, excavation_stages)

                            ' The same two-call pattern as for bp, now on gr1. The CodeTables
                            ' settings differ between the calls.
                            SummaryTableBuilder.UpdateExcavationStagesOnlyPile(excavation_stages, gr1, offY, restY, excavation_stages.Stages(k), pro, preInf,
                                                              k, xPos, yPos, UnitConversions.ShowBoltMarks, BinaryResources.GetInt(1), BinaryResources.GetInt(0) <> 0, UnitConversions.MemberFlags, cur_sect, BinaryResources.GetInt(1) <> 0, pile_num, BinaryResources.GetInt(0) <> 0, "", BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)

                            CodeTables.IsPileVisible = BinaryResources.GetInt(1) <> 0
                            CodeTables.IsPileHidden = BinaryResources.GetInt(0) <> 0
                            CodeTables.IsPileAutoSaveEnabled = BinaryResources.GetInt(1) <> 0
                            CodeTables.IsPileLocked = BinaryResources.GetInt(0) <> 0

                            SummaryTableBuilder.UpdateExcavationStagesOnlyPile(excavation_stages, gr1, offY, restY, excavation_stages.Stages(k), pro, preInf,
                                                              k, xPos + offY, yPos, UnitConversions.ShowBoltMarks, BinaryResources.GetInt(1), BinaryResources.GetInt(0) <> 0, UnitConversions.MemberFlags, cur_sect, BinaryResources.GetInt(1) <> 0, pile_num, BinaryResources.GetInt(0) <> 0, "", BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)

                            ' bp1 gets the same red border as bp.
                            gr1.DrawRectangle(Drawing.Pens.Red, BinaryResources.GetInt(0), BinaryResources.GetInt(0), maxX - BinaryResources.GetInt(3), maxY - BinaryResources.GetInt(3))

                            RepBuilder.addImage(BinaryResources.GetInt(1), bp1)
                        Else
                            ' Non-helical piles take the single-bitmap path. Its second drawing
                            ' uses a CodeTables combination that matches the first drawing of bp1
                            ' in the helical branch.
                            SummaryTableBuilder.UpdateExcavationStagesOnlyPile(excavation_stages, gr, offY, restY, excavation_stages.Stages(k), pro, preInf,
                                                              k, xPos, yPos, UnitConversions.ShowBoltMarks, BinaryResources.GetInt(1), BinaryResources.GetInt(0) <> 0, UnitConversions.MemberFlags, cur_sect, BinaryResources.GetInt(1) <> 0, pile_num, BinaryResources.GetInt(0) <> 0, "", BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)

                            CodeTables.IsPileVisible = BinaryResources.GetInt(1) <> 0
                            CodeTables.IsPileHidden = BinaryResources.GetInt(0) <> 0
                            CodeTables.IsPileAutoSaveEnabled = BinaryResources.GetInt(0) <> 0
                            CodeTables.IsPileLocked = BinaryResources.GetInt(1) <> 0

                            SummaryTableBuilder.UpdateExcavationStagesOnlyPile(excavation_stages, gr, offY, restY, excavation_stages.Stages(k), pro, preInf,
                                                              k, xPos + offY, yPos, UnitConversions.ShowBoltMarks, BinaryResources.GetInt(1), BinaryResources.GetInt(0) <> 0, UnitConversions.MemberFlags, cur_sect, BinaryResources.GetInt(1) <> 0, pile_num, BinaryResources.GetInt(0) <> 0, "", BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)

                            ' The non-helical bitmap has no red border, unlike both helical
                            ' bitmaps.
                            RepBuilder.addImage(BinaryResources.GetInt(1), bp)
                        End If

                        ' The restore runs once per stage. Each following stage saves the caller's
                        ' values again instead of the forced ones.
                        UnitConversions.HasUnsavedChanges = prevSlopesDraw
                        UnitConversions.AllowRotation = prevNumbersDraw
                        UnitConversions.ShowMeshLines = prevCapDraw
                        UnitConversions.IsMetric = prevLayersNamesDraw
                        UnitConversions.AllowOverwrite = prevCapDrawSettlement
                        UnitConversions.IsCalibrated = prevEarthLoadDraw
                        UnitConversions.ShowProgress = prevLoadingDraw
                        UnitConversions.ShowHingeSymbols = prevWaterPressDraw
                        UnitConversions.ShowSupportIcons = prevEarthPressDraw
                        UnitConversions.IsSolving = prevDWDdraw
                        UnitConversions.ShowCentroids = prevProposedSectionDraw
                        UnitConversions.ShowAnnotations = prevExcavationDraw
                        UnitConversions.ShowDimensionLines = prevAnchorsDraw
                        UnitConversions.ShowOutputPane = prevActingForcesDraw
                        UnitConversions.ShowSearchBar = prevResistingForcesDraw
                        UnitConversions.ShowBoltMarks = prevSingalPilesDraw
                        UnitConversions.HasZoneData = prevPileSectionDraw
                        UnitConversions.ConfirmExit = prevOnlyShapeDraw
                        UnitConversions.HasChanges = prevSpringsDraw
                        UnitConversions.HasWater = prevArrowsDraw

                        CodeTables.IsPileVisible = prevAnchorsFull
                        CodeTables.IsPileAutoSaveEnabled = prevPointsNamesDraw
                        CodeTables.IsPileLocked = prevPointsLinesDraw
                        CodeTables.IsPileHidden = prevPartialAssignedMatDraw

                    End If
                Next

                ' The report holds the title and images for every included stage, reached only
                ' when no drawing call threw.
                Return RepBuilder.getReport


            Catch ex As Exception
                ' Any exception returns Nothing and drops images already built for earlier stages.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Combines one or two subreports from stageSketchesLateralAnalysisResults for the same
        ''' section and pile. The first is always requested. The second, with a different third
        ''' argument, is added only when the section's DaldaDexanalysisMode is above a threshold.
        ''' The section and pile indexes are passed through ByRef as received.
        ''' </summary>
        Shared Function stageSketchesLateralAnalysisResultsFull(ByRef cur_sect As Integer, ByRef pile_num As Integer) As DevExpress.XtraReports.UI.XtraReport

            Dim rb As New Reports.XtraReportBuilder
            Try

                With rb
                    .addSubreport(BinaryResources.GetInt(1), stageSketchesLateralAnalysisResults(cur_sect, pile_num, BinaryResources.GetInt(1)))

                    ' The mode is compared with a value from BinaryResources. A mode at or below
                    ' it gives a report holding only the first subreport.
                    If CountryLookup.DesignSections(cur_sect).DaldaDexanalysisMode > BinaryResources.GetInt(1) Then
                        .addSubreport(BinaryResources.GetInt(1), stageSketchesLateralAnalysisResults(cur_sect, pile_num, BinaryResources.GetInt(0)))
                    End If
                End With
                ' rb.getReport wraps the subreports added above into one report.
                Return rb.getReport
            Catch ex As Exception

                ' An exception from either inner call or from addSubreport makes the whole
                ' combined report Nothing.
                Return Nothing
            End Try

        End Function
    End Class

End Module
