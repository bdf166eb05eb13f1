Partial Module ReportModule

    Partial Public Class ReportBuilder

        ''' <summary>
        ''' Builds one lateral-analysis report section for a design section and pile. It draws load
        ''' and reaction sketches for every stage flagged for the report. stageSketchType selects
        ''' the title suffix, the sketch label and whether displacement sketches are added. The
        ''' index arguments are not reassigned here, so ByRef does not change them for the caller.
        ''' </summary>
        Public Shared Function stageSketchesLateralAnalysisResults(ByRef sectionIndex As Integer, ByRef pileIndex As Integer, Optional stageSketchType As Integer = 0) As DevExpress.XtraReports.UI.XtraReport

            ' The builder collects the page break, title, images and text in order. getReport
            ' turns them into the returned XtraReport only when the whole loop completes.
            Dim thisReport As New Reports.XtraReportBuilder

            Try
                ' csect is reused for every stage below. An out-of-range sectionIndex throws here
                ' and the method returns Nothing.
                Dim csect = CountryLookup.DesignSections(sectionIndex)
                ' This is the last valid stage index, not a count. For 3 stages, numStages is 2
                ' and the loop visits 0, 1 and 2. With no stages the loop never runs and the
                ' report holds only the title.
                Dim numStages = csect.Stages.Count - 1
                Dim sectDescription As String = SummaryTableBuilder.ProjectFilePath
                If sectDescription.Length > BinaryResources.GetInt(290) Then sectDescription = SummaryTableBuilder.ProjectFilePath.Substring(0, BinaryResources.GetInt(16)) & "..." & SummaryTableBuilder.ProjectFilePath.Substring(sectDescription.Length - BinaryResources.GetInt(290))

                ' The section starts on a new page, so it does not run into whatever report
                ' content precedes it when combined.
                thisReport.addPageBreak()


                Dim lbl As String = "SECTION " & CountryLookup.DesignSections(sectionIndex).Name & " - Lateral Loads & Reactions "
                ' Types 0, 1 and 2 add their own suffix to the title. Any other value leaves the
                ' title ending at "Lateral Loads & Reactions".
                Select Case stageSketchType
                    Case 0
                        lbl += ": Load Cases + Reactions - Essentials"
                    Case 1
                        lbl += ": Load Cases + Reactions - Strucural & Geotechnical"
                    Case 2
                        lbl += ": Load Cases + Reactions - Basic"
                End Select
                ' Position, width and border values for the title come from BinaryResources. The
                ' same lookups are repeated in the other two methods, so titles there share this
                ' styling.
                Dim l2 = thisReport.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), lbl, TitleFont)
                ' The integer from BinaryResources is cast to the DevExpress BorderSide flag enum
                ' to choose which edges of the title get a border.
                l2.Borders = CType(BinaryResources.GetInt(19), DevExpress.XtraPrinting.BorderSide)
                l2.BorderWidth = BinaryResources.GetFloat(2)
                thisReport.addSpace(BinaryResources.GetInt(21))

                For stage = 0 To numStages
                    ' Stages not flagged IncludeInReport are skipped entirely. No bitmaps are made
                    ' and no global flags are touched for them.
                    If csect.Stages(stage).IncludeInReport Then

                        ' ymax is the height of every bitmap made for this stage and is also
                        ' passed to each drawing call. The sketches and the image size therefore
                        ' come from one value.
                        Dim ymax As Integer = BinaryResources.GetInt(2109)
                        Dim stageLateralImage_concentrated As New Bitmap(BinaryResources.GetInt(316), ymax)
                        Dim stageLateralImage_concentrated_footingLoads As New Bitmap(BinaryResources.GetInt(316), ymax)

                        Dim grp_Lateral As Graphics, grp_Lateral_footingLoads As Graphics

                        ' Each bitmap gets its own Graphics. The first holds the load and reaction
                        ' pair, the second the footing load and reaction pair. Each is cleared to
                        ' white so the report images have no transparent background.
                        grp_Lateral = Graphics.FromImage(stageLateralImage_concentrated)
                        grp_Lateral_footingLoads = Graphics.FromImage(stageLateralImage_concentrated_footingLoads)
                        grp_Lateral.Clear(Color.White)
                        grp_Lateral_footingLoads.Clear(Color.White)

                        ' All 24 global display and state flags are captured before being
                        ' overwritten. This lets the end of the iteration put back exactly what
                        ' the rest of the program had. tmp21 to tmp24 are in the order Visible,
                        ' AutoSave, Locked, Hidden, which the restore at the end follows.
                        Dim tmp1 = UnitConversions.HasUnsavedChanges,
                        tmp2 = UnitConversions.AllowRotation, tmp3 = UnitConversions.ShowMeshLines, tmp4 = UnitConversions.IsMetric,
                        tmp5 = UnitConversions.AllowOverwrite, tmp6 = UnitConversions.IsCalibrated, tmp7 = UnitConversions.ShowProgress,
                        tmp8 = UnitConversions.ShowHingeSymbols, tmp9 = UnitConversions.ShowSupportIcons, tmp10 = UnitConversions.IsSolving,
                        tmp11 = UnitConversions.ShowCentroids, tmp12 = UnitConversions.ShowAnnotations,
                        tmp13 = UnitConversions.ShowDimensionLines, tmp14 = UnitConversions.ShowOutputPane, tmp15 = UnitConversions.ShowSearchBar,
                        tmp16 = UnitConversions.ShowBoltMarks, tmp17 = UnitConversions.HasZoneData,
                        tmp18 = UnitConversions.ConfirmExit, tmp19 = UnitConversions.HasChanges,
                        tmp20 = UnitConversions.HasWater, tmp21 = CodeTables.IsPileVisible,
                        tmp22 = CodeTables.IsPileAutoSaveEnabled, tmp23 = CodeTables.IsPileLocked, tmp24 = CodeTables.IsPileHidden


                        ' These fixed values give every stage the same drawing configuration,
                        ' whatever the user's current settings. Only ShowMeshLines and
                        ' IsPileAutoSaveEnabled are set True here.
                        UnitConversions.HasUnsavedChanges = False
                        UnitConversions.AllowRotation = False
                        UnitConversions.ShowMeshLines = True
                        UnitConversions.IsMetric = False
                        UnitConversions.AllowOverwrite = False
                        UnitConversions.IsCalibrated = False
                        UnitConversions.ShowProgress = False
                        UnitConversions.ShowHingeSymbols = False
                        UnitConversions.ShowSupportIcons = False
                        UnitConversions.IsSolving = False
                        UnitConversions.ShowCentroids = False
                        UnitConversions.ShowAnnotations = False
                        UnitConversions.ShowDimensionLines = False
                        UnitConversions.ShowOutputPane = False
                        UnitConversions.ShowSearchBar = False
                        UnitConversions.ShowBoltMarks = False
                        UnitConversions.HasZoneData = False
                        UnitConversions.ConfirmExit = False
                        UnitConversions.HasChanges = False
                        UnitConversions.HasWater = False
                        CodeTables.IsPileVisible = False
                        CodeTables.IsPileHidden = False
                        CodeTables.IsPileAutoSaveEnabled = True
                        CodeTables.IsPileLocked = False

                        Dim xplate1 As ProjectInfoHelper.ProjectInfo2
                        Dim library_plate As GraphDrawing2.GraphSettings = csect.GroundProfile
                        ' xplate1 and library_plate come from the section's geometry and ground
                        ' profile. They are passed unchanged to every drawing call for this stage.
                        xplate1 = csect.Geometry
                        ' By default the sketches use the section's pile at pileIndex. The block
                        ' below may replace it for deep-foundation analysis.
                        Dim anchorProperties As MOD_PileClass.Pile = csect.Anchors3(pileIndex)

                        ' The footing pile is used only in deep-foundation mode, with at least one
                        ' footing and both active indices non-negative. ActiveStage indexes the
                        ' footing and ActiveStage2 indexes the pile within it.
                        If csect.DeepFNDanalysisMode > 0 AndAlso csect.Footings.Count > 0 AndAlso (csect.ActiveStage >= 0 And csect.ActiveStage2 >= 0) Then
                            anchorProperties = csect.Footings(csect.ActiveStage).Piles(csect.ActiveStage2).Element
                            ' A line of text names the chosen column and footing, so readers can
                            ' tell which pile the lateral values came from.
                            thisReport.addText(0, "Lateral Qu, Ap and Kh : from Column " & anchorProperties.MyPile.Name & "  in Footing " & csect.Footings(csect.ActiveStage).Name, BodyFont)
                        End If

                        ' The project info for this stage is set on the chosen pile before any
                        ' sketch is drawn, and for each stage in turn.
                        anchorProperties.MyPile.SetProjectInfoForPile(xplate1, stage, csect)

                        Dim totalHeight As Integer = BinaryResources.GetInt(42), labelX As Integer = BinaryResources.GetInt(307)

                        ' Type 0 keeps "Lateral Systems", type 1 gives "Essentials" and type 2
                        ' gives "Basic". Any other value also keeps "Lateral Systems". This label
                        ' becomes part of each sketch caption.
                        Dim label_s As String = "Lateral Systems"
                        Select Case stageSketchType
                            Case 1
                                label_s = "Essentials"
                            Case 2
                                label_s = "Basic"
                        End Select
                        ' yoffset is reset to this same value before every drawing call. Each
                        ' sketch therefore starts from the same vertical position on its bitmap.
                        Dim yoffset As Integer = BinaryResources.GetInt(831)

                        Dim pj As StageListHelpers.StageSettings = csect.Stages(stage)

                        ' This is the first of four calls for the stage, with mode argument 0 and
                        ' a "Loads" caption. It is drawn with the flag set above: Visible False,
                        ' Hidden False, AutoSave True, Locked False.
                        SummaryTableBuilder.UpdateExcavationStagesOnlyPileLateral(csect, grp_Lateral, yoffset, ymax, pj, xplate1, library_plate, stage, UnitConversions.ActiveZoneCount, totalHeight, UnitConversions.ShowBoltMarks, False,
                                                                    True, UnitConversions.MemberFlags, sectionIndex, False, anchorProperties, True, 0, labelX, "Loads - " & label_s & ": ", stageSketchType)

                        ' Each drawing call is preceded by its own combination of these four
                        ' CodeTables flags. Reordering the assignments or the calls would pair a
                        ' sketch with the wrong combination.
                        CodeTables.IsPileVisible = True
                        CodeTables.IsPileHidden = True
                        CodeTables.IsPileAutoSaveEnabled = True
                        CodeTables.IsPileLocked = False

                        yoffset = BinaryResources.GetInt(831)

                        ' The reactions sketch goes onto the same bitmap as the loads, with mode
                        ' 1. Its x argument is ActiveZoneCount plus an offset from
                        ' BinaryResources, so it sits beside the loads sketch rather than over it.
                        SummaryTableBuilder.UpdateExcavationStagesOnlyPileLateral(csect, grp_Lateral, yoffset, ymax,
                                                                    csect.Stages(stage), xplate1, library_plate, stage, UnitConversions.ActiveZoneCount + BinaryResources.GetInt(831),
                                                                    totalHeight, UnitConversions.ShowBoltMarks, False, True, UnitConversions.MemberFlags, sectionIndex, False, anchorProperties, True, 1,
                                                                    labelX, "Reactions - " & label_s & ": ", stageSketchType)

                        ' The bitmap is added only after both sketches are drawn on it, so the
                        ' report image holds the finished pair.
                        thisReport.addImage(0, stageLateralImage_concentrated)


                        CodeTables.IsPileVisible = True
                        CodeTables.IsPileHidden = False
                        CodeTables.IsPileAutoSaveEnabled = False
                        CodeTables.IsPileLocked = True

                        yoffset = BinaryResources.GetInt(831)

                        ' The footing loads sketch uses the second bitmap with mode 2. It follows
                        ' the flag set Visible True, Hidden False, AutoSave False, Locked True.
                        SummaryTableBuilder.UpdateExcavationStagesOnlyPileLateral(csect, grp_Lateral_footingLoads, yoffset, ymax,
                                                                    csect.Stages(stage), xplate1, library_plate, stage, UnitConversions.ActiveZoneCount,
                                                                    totalHeight, UnitConversions.ShowBoltMarks, False, True, UnitConversions.MemberFlags, sectionIndex, False, anchorProperties, True, 2,
                                                                    labelX, "Footing Loads - " & label_s & ": ", stageSketchType)

                        CodeTables.IsPileVisible = True
                        CodeTables.IsPileHidden = False
                        CodeTables.IsPileAutoSaveEnabled = True
                        CodeTables.IsPileLocked = False

                        yoffset = BinaryResources.GetInt(831)

                        ' The footing reactions sketch uses mode 3 and the same shifted x argument
                        ' as the reactions sketch. This places it beside the footing loads on the
                        ' second bitmap.
                        SummaryTableBuilder.UpdateExcavationStagesOnlyPileLateral(csect, grp_Lateral_footingLoads, yoffset, ymax,
                                                                    csect.Stages(stage), xplate1, library_plate, stage, UnitConversions.ActiveZoneCount + BinaryResources.GetInt(831),
                                                                    totalHeight, UnitConversions.ShowBoltMarks, False, True, UnitConversions.MemberFlags, sectionIndex, False, anchorProperties, True, 3,
                                                                    labelX, "Footing Reactions - " & label_s & ": ", stageSketchType)

                        thisReport.addImage(0, stageLateralImage_concentrated_footingLoads)

                        ' Displacement sketches are drawn only outside deep-foundation mode and
                        ' only for stageSketchType 0. In that mode the footing block above never
                        ' ran, so anchorProperties is still Anchors3(pileIndex).
                        If csect.DeepFNDanalysisMode = 0 And stageSketchType = 0 Then
                            Dim stageLateralImage_displacement As New Bitmap(BinaryResources.GetInt(316), ymax)
                            Dim stageLateralImage_displacement_footingLoads As New Bitmap(BinaryResources.GetInt(316), ymax)

                            Dim grp_Lateral_displacement As Graphics, grp_Lateral_displacement_footingLoads As Graphics

                            grp_Lateral_displacement = Graphics.FromImage(stageLateralImage_displacement)
                            grp_Lateral_displacement_footingLoads = Graphics.FromImage(stageLateralImage_displacement_footingLoads)

                            grp_Lateral_displacement.Clear(Color.White)
                            grp_Lateral_displacement_footingLoads.Clear(Color.White)


                            ' The displacement images are drawn and added only when the stage's
                            ' horizontal or vertical displacement value differs from a
                            ' BinaryResources constant. Otherwise both displacement bitmaps are
                            ' made but never added to the report.
                            If csect.Anchors3(pileIndex).MyLoads.DD_Pile_SH(stage) <> BinaryResources.GetDouble(8) Or csect.Anchors3(pileIndex).MyLoads.DD_Pile_SV(stage) <> BinaryResources.GetDouble(8) Then

                                yoffset = BinaryResources.GetInt(831)

                                ' Displacement calls pass 1 as the last argument instead of
                                ' stageSketchType. Their captions are fixed text without label_s.
                                ' They reuse modes 0 to 3 in the same order as the load sketches.
                                SummaryTableBuilder.UpdateExcavationStagesOnlyPileLateral(csect, grp_Lateral_displacement, yoffset, ymax,
                                                                            csect.Stages(stage), xplate1, library_plate, stage, UnitConversions.ActiveZoneCount,
                                                                            totalHeight, UnitConversions.ShowBoltMarks, False, True, UnitConversions.MemberFlags, sectionIndex, False, anchorProperties, True, 0,
                                                                            labelX, "Displacements", 1)

                                ' This is the same flag combination used before the reactions
                                ' sketch above, so the displacement pair matches the load pair's
                                ' setup.
                                CodeTables.IsPileVisible = True
                                CodeTables.IsPileHidden = True
                                CodeTables.IsPileAutoSaveEnabled = True
                                CodeTables.IsPileLocked = False

                                yoffset = BinaryResources.GetInt(831)

                                ' Displacement reactions are shifted by the same offset as the
                                ' load reactions so the two sketches sit side by side.
                                SummaryTableBuilder.UpdateExcavationStagesOnlyPileLateral(csect, grp_Lateral_displacement, yoffset, ymax,
                                                                            csect.Stages(stage), xplate1, library_plate, stage, UnitConversions.ActiveZoneCount + BinaryResources.GetInt(831),
                                                                            totalHeight, UnitConversions.ShowBoltMarks, False, True, UnitConversions.MemberFlags, sectionIndex, False, anchorProperties, True, 1,
                                                                            labelX, "Displacement Reactions", 1)

                                thisReport.addImage(0, stageLateralImage_displacement)

                                ' This matches the flag combination used before the footing loads
                                ' sketch.
                                CodeTables.IsPileVisible = True
                                CodeTables.IsPileHidden = False
                                CodeTables.IsPileAutoSaveEnabled = False
                                CodeTables.IsPileLocked = True

                                yoffset = BinaryResources.GetInt(831)

                                ' Footing displacements use the second displacement bitmap and
                                ' mode 2.
                                SummaryTableBuilder.UpdateExcavationStagesOnlyPileLateral(csect, grp_Lateral_displacement_footingLoads, yoffset, ymax,
                                                                            csect.Stages(stage), xplate1, library_plate, stage, UnitConversions.ActiveZoneCount,
                                                                            totalHeight, UnitConversions.ShowBoltMarks, False, True, UnitConversions.MemberFlags, sectionIndex, False, anchorProperties, True, 2,
                                                                            labelX, "Footing Displacements", 1)

                                ' This matches the flag combination used before the footing
                                ' reactions sketch.
                                CodeTables.IsPileVisible = True
                                CodeTables.IsPileHidden = False
                                CodeTables.IsPileAutoSaveEnabled = True
                                CodeTables.IsPileLocked = False

                                yoffset = BinaryResources.GetInt(831)

                                ' Footing displacement reactions use mode 3 with the shifted x
                                ' argument.
                                SummaryTableBuilder.UpdateExcavationStagesOnlyPileLateral(csect, grp_Lateral_displacement_footingLoads, yoffset, ymax,
                                                                            csect.Stages(stage), xplate1, library_plate, stage, UnitConversions.ActiveZoneCount + BinaryResources.GetInt(831),
                                                                            totalHeight, UnitConversions.ShowBoltMarks, False, True, UnitConversions.MemberFlags, sectionIndex, False, anchorProperties, True, 3,
                                                                            labelX, "Footing Displacement Reactions", 1)

                                ' Like the first pair, this image is added only once both of its
                                ' sketches are drawn.
                                thisReport.addImage(0, stageLateralImage_displacement_footingLoads)

                            End If
                        End If

                        ' Putting the saved values back at the end of each included stage means
                        ' the next stage starts by saving the program's own settings again, not
                        ' this method's drawing values.
                        UnitConversions.HasUnsavedChanges = tmp1
                        UnitConversions.AllowRotation = tmp2
                        UnitConversions.ShowMeshLines = tmp3
                        UnitConversions.IsMetric = tmp4
                        UnitConversions.AllowOverwrite = tmp5
                        UnitConversions.IsCalibrated = tmp6
                        UnitConversions.ShowProgress = tmp7
                        UnitConversions.ShowHingeSymbols = tmp8
                        UnitConversions.ShowSupportIcons = tmp9
                        UnitConversions.IsSolving = tmp10
                        UnitConversions.ShowCentroids = tmp11
                        UnitConversions.ShowAnnotations = tmp12
                        UnitConversions.ShowDimensionLines = tmp13
                        UnitConversions.ShowOutputPane = tmp14
                        UnitConversions.ShowSearchBar = tmp15
                        UnitConversions.ShowBoltMarks = tmp16
                        UnitConversions.HasZoneData = tmp17
                        UnitConversions.ConfirmExit = tmp18
                        UnitConversions.HasChanges = tmp19
                        UnitConversions.HasWater = tmp20
                        CodeTables.IsPileVisible = tmp21
                        CodeTables.IsPileAutoSaveEnabled = tmp22
                        CodeTables.IsPileLocked = tmp23
                        CodeTables.IsPileHidden = tmp24

                    End If
                Next

                ' getReport is reached only when every included stage finished without an
                ' exception.
                Return thisReport.getReport()

            Catch ex As Exception
                ' Any exception in the loop yields Nothing rather than a partial report, so
                ' callers must handle a Nothing result.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds a plate-results report for one design section, with a title naming the section
        ''' index. It adds one table per relevant stage. For deep-foundation sections it adds one
        ''' table per active column in each active footing.
        ''' </summary>
        Public Shared Function stagePlateResults(ByRef sectionIndex As Integer) As DevExpress.XtraReports.UI.XtraReport

            Dim thisReport As New Reports.XtraReportBuilder

            Try
                ' A page break comes before the title, so each call's output begins on a fresh
                ' page.
                thisReport.addPageBreak()
                Dim l = thisReport.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), "FND " & sectionIndex, TitleFont)
                l.Borders = CType(BinaryResources.GetInt(19), DevExpress.XtraPrinting.BorderSide)
                l.BorderWidth = BinaryResources.GetFloat(2)

                Dim section = CountryLookup.DesignSections(sectionIndex)
                ' DeepFNDanalysisMode 0 reports only the section's first pile, Anchors3(0). Any
                ' other value walks the footings and their columns instead.
                If section.DeepFNDanalysisMode = 0 Then
                    ' lbl is set once before the loop. After the first stage where Anchors3(0) is
                    ' not helical, it stays "Pile Plates:" for all later stages.
                    Dim lbl As String = "Plates:"

                    Dim tableData(,) As String, columnWidths() As Integer

                    ' This is the same last-index convention as above. A section with no stages
                    ' produces only the title.
                    Dim numStages = section.Stages.Count - 1
                    For i = 0 To numStages
                        ' In this branch, stages are chosen by whether Anchors3(0) is active in
                        ' them. The stage's IncludeInReport flag plays no part here.
                        If section.Anchors3(0).IsActive(i) Then

                            If Not section.Anchors3(0).IsHelical Then lbl = "Pile Plates:"
                            ' tableData is declared without a value and is read right after this
                            ' call, so the call must fill it. If it stays Nothing, GetUpperBound
                            ' throws and the method returns Nothing.
                            section.Anchors3(0).MyPile.GenerateSummaryTable_IndividualPlates(tableData, section, i, section.Anchors3(0).MyRes)
                            ' The first dimension of tableData is treated as columns. An upper
                            ' bound of 4 gives five widths, indices 0 to 4.
                            ReDim columnWidths(tableData.GetUpperBound(0))
                            ' Every column after the first gets one shared width, and the loop
                            ' runs only if there are at least two columns.
                            For c = 1 To columnWidths.GetUpperBound(0)
                                columnWidths(c) = BinaryResources.GetInt(290)
                            Next
                            ' Column 0 is set after the loop to its own width, separate from the
                            ' others.
                            columnWidths(0) = BinaryResources.GetInt(364)

                            ' Each table title carries the stage index, so a stage's results can
                            ' be told apart in the report.
                            thisReport.addTable(0, "Results - " & lbl & " Stage " & i, columnWidths, tableData, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), BodyFont, 2, True)
                            thisReport.addSpace(BinaryResources.GetInt(21))

                        End If


                    Next

                Else

                    Dim tableData(,) As String, columnWidths() As Integer

                    Dim numStages = section.Stages.Count - 1
                    For i = 0 To numStages

                        ' Unlike the first branch, stage selection here uses the stage's
                        ' IncludeInReport flag. Footings and columns are then filtered by their
                        ' own IsActive for that stage.
                        If section.Stages(i).IncludeInReport Then

                            ' The loop variable named pile holds a footing. Its Name heads the
                            ' column tables that follow, and footings inactive in the stage add
                            ' nothing.
                            For Each pile In section.Footings
                                If pile.IsActive(i) Then

                                    thisReport.addText(0, "Footing: " & pile.Name, BodyFont)

                                    For Each column In pile.Piles
                                        If column.Element.IsActive(i) Then

                                            ' lbl_st is reset for each column, so a non-helical
                                            ' column changes only its own table's title.
                                            Dim lbl_st As String = "Superimposed: "
                                            If Not column.Element.IsHelical Then lbl_st = "Pile Superimposed Plates: "

                                            ' Each column uses its own element's pile and results,
                                            ' so tables differ per column even within one footing.
                                            column.Element.MyPile.GenerateSummaryTable_IndividualPlates(tableData, section, i, column.Element.MyRes)
                                            ReDim columnWidths(tableData.GetUpperBound(0))
                                            For c = 1 To columnWidths.GetUpperBound(0)
                                                columnWidths(c) = BinaryResources.GetInt(290)
                                            Next
                                            columnWidths(0) = BinaryResources.GetInt(364)

                                            ' The title combines the column name, plate label and
                                            ' stage index. Widths follow the same rule as the
                                            ' first branch: column 0 gets its own width and the
                                            ' rest share one.
                                            thisReport.addTable(0, "Column: " & column.Element.MyPile.Name & " - " & lbl_st & " Stage " & i, columnWidths, tableData, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), BodyFont, 2, True)
                                            thisReport.addSpace(BinaryResources.GetInt(21))

                                        End If

                                    Next

                                End If

                            Next

                        End If

                    Next

                End If

                ' The report is returned only if every footing and column table was built without
                ' an exception.
                Return thisReport.getReport()

            Catch ex As Exception
                ' As in the lateral method, any exception gives Nothing instead of a partial
                ' report.
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' This overload reports one stage only, always from Anchors3(0), whatever
        ''' DeepFNDanalysisMode is. It does not check IsActive or IncludeInReport, so the table is
        ''' built even for a stage where the pile is inactive.
        ''' </summary>
        Public Shared Function stagePlateResults(ByRef sectionIndex As Integer, ByRef stageIndex As Integer) As DevExpress.XtraReports.UI.XtraReport

            Dim thisReport As New Reports.XtraReportBuilder

            Try
                thisReport.addPageBreak()
                ' The stage name is read while building the title. An out-of-range section or
                ' stage index throws here, before any table is made, and the method returns
                ' Nothing.
                Dim l = thisReport.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), "Stage " & CountryLookup.DesignSections(sectionIndex).Stages(stageIndex).Name & " for section " & sectionIndex, TitleFont)
                l.Borders = CType(BinaryResources.GetInt(19), DevExpress.XtraPrinting.BorderSide)
                l.BorderWidth = BinaryResources.GetFloat(2)

                Dim section = CountryLookup.DesignSections(sectionIndex)


                Dim tableData(,) As String, columnWidths() As Integer

                ' This is the same table generation as the first overload, but for the given stage
                ' only. It relies on the call to fill tableData.
                section.Anchors3(0).MyPile.GenerateSummaryTable_IndividualPlates(tableData, section, stageIndex, section.Anchors3(0).MyRes)
                ' Column widths follow the same rule as the other overload: one shared width for
                ' columns 1 onward and a separate width for column 0.
                ReDim columnWidths(tableData.GetUpperBound(0))
                For c = 1 To columnWidths.GetUpperBound(0)
                    columnWidths(c) = BinaryResources.GetInt(290)
                Next
                columnWidths(0) = BinaryResources.GetInt(364)

                ' The table title uses the numeric stageIndex, while the page title above uses the
                ' stage's name.
                thisReport.addTable(0, "Results for stage " & stageIndex, columnWidths, tableData, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), BodyFont, 2, True)
                thisReport.addSpace(BinaryResources.GetInt(21))

                Return thisReport.getReport()

            Catch ex As Exception
                ' Any failure, including bad indices or an unfilled table, returns Nothing.
                Return Nothing
            End Try
        End Function

    End Class

End Module
