Imports DevExpress.XtraReports.UI

Partial Module ReportModule

#Region "Quick Summary"

    Partial Public Class ReportBuilder

        Public Shared Function quickSummary(ByVal id As Integer, ByVal onlySummary As Boolean, ByVal allstages As Boolean) As XtraReport
            Try
                Dim myReportManager As New Reports.XtraReportBuilder
                Dim tableData As String(,) = Nothing
                Dim picHeightP1 As Integer
                Dim picWidthP1 As Integer

                ' The design section is looked up by id. Every table and drawing below reads from
                ' this one object.
                Dim designSection = CountryLookup.DesignSections(id)
                ' This starting stage index is replaced at 289 inside the onlySummary block, and
                ' the value set here is not read before that.
                Dim cstage As Integer = designSection.Stages.Count - BinaryResources.GetInt(0)
                Dim projectPath As String = SummaryTableBuilder.ProjectFilePath
                ' Long project paths are shortened. The result keeps a prefix of the path, then
                ' "....", then the last N characters, where N is the same resource value as the
                ' length threshold, because Substring(Length - N) returns the final N characters.
                ' A path of length L greater than N therefore shrinks to the prefix plus four dots
                ' plus N characters.
                If projectPath.Length > BinaryResources.GetInt(290) Then
                    projectPath = SummaryTableBuilder.ProjectFilePath.Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(16)) & "...." & SummaryTableBuilder.ProjectFilePath.Substring(projectPath.Length - BinaryResources.GetInt(290))
                End If

                myReportManager.addLine(BinaryResources.GetInt(1), "Design Section: " & designSection.Name, TitleFont)
                ' When the warning count exceeds the resource threshold, two notice paragraphs are
                ' added right after the title, ahead of all drawings and tables.
                If UnitConversions.AnalysisWarningCount > BinaryResources.GetInt(1) Then
                    myReportManager.addText(BinaryResources.GetInt(1), "Quick Summary is generated: Parameter sensitivity analysis", BodyFont)
                    myReportManager.addText(BinaryResources.GetInt(1), "Parameter sensitivity analysis mode is on.  Parameter sensitivity analysis is addiotional design verification to investigate the effects of uncertainty in input data to system response. Derived response may not be in compliance with suggested deterministic design solution. It is recommended that RMT analysis be used to quantify probability of failure.", BodyFont)
                End If

                Dim showBaseline As Boolean

                ' showBaseline is computed only in DeepFNDanalysisMode 0 and otherwise stays
                ' False. It controls the extra baseline drawing at 302 and the extra baseline
                ' plots at 410.
                showBaseline = False
                If designSection.DeepFNDanalysisMode = 0 Then
                    ' The scan checks each stage's load settings on the anchor at resource index
                    ' GetInt(1), not on every anchor. The first stage that matches both conditions
                    ' sets the flag and ends the scan.
                    For i As Integer = BinaryResources.GetInt(1) To designSection.GetNumberOfStages Step BinaryResources.GetInt(0)
                        If designSection.Anchors3(BinaryResources.GetInt(1)).MyLoads.surfaceRadiobutton1(i) = BinaryResources.GetDouble(8) Then
                            If designSection.Anchors3(BinaryResources.GetInt(1)).MyLoads.InputOption(i) > BinaryResources.GetInt(1) Then
                                showBaseline = BinaryResources.GetInt(0) <> 0
                                Exit For
                            End If
                        End If
                    Next
                End If


                'generate excavation stages
                If onlySummary Then
                    ' The drawing area is the full picture size minus fixed margins. Both are
                    ' scaled by scaleFactor, and the height then grows by a fixed amount.
                    Dim picHeight As Integer = BinaryResources.GetInt(4960)
                    Dim picWidth As Integer = BinaryResources.GetInt(2813)

                    Dim heightInPixelcrit As Integer = picHeight - BinaryResources.GetInt(45)
                    Dim widthInPixelcrit As Integer = picWidth - BinaryResources.GetInt(54)

                    Dim scaleFactor As Double = BinaryResources.GetDouble(101)
                    Dim resolution As Integer = BinaryResources.GetInt(440)

                    ' CInt rounds to the nearest integer and sends halves to the even neighbour,
                    ' so the scaled sizes can differ by one pixel from truncation.
                    picWidth = CInt(picWidth * scaleFactor)
                    picHeight = CInt(picHeight * scaleFactor)
                    widthInPixelcrit = CInt(widthInPixelcrit * scaleFactor)
                    heightInPixelcrit = CInt(heightInPixelcrit * scaleFactor)

                    picHeight += BinaryResources.GetInt(3327)
                    heightInPixelcrit += BinaryResources.GetInt(3327)

                    ' Bitmap takes width first, so picHeight sets the bitmap's horizontal size and
                    ' picWidth its vertical size.
                    Dim myBitmap As New Bitmap(picHeight, picWidth)
                    myBitmap.SetResolution(resolution, resolution)
                    Dim myGraphic As Graphics = Graphics.FromImage(myBitmap)

                    ' Saves every global and section setting the drawing changes: IsMetric, each
                    ' MemberFlags entry, the ground profile's grid, legend and ticks, and four
                    ' CodeTables flags. All of these are written back at 317 to 329.
                    Dim isMetric_backup As Boolean = UnitConversions.IsMetric
                    Dim memberFlags_backup(UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1))) As Boolean
                    For i As Integer = BinaryResources.GetInt(1) To UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        memberFlags_backup(i) = UnitConversions.MemberFlags(i)
                    Next
                    Dim showGrid_backup As Boolean = designSection.GroundProfile.ShowGrid
                    Dim showLegend_backup As Boolean = designSection.GroundProfile.ShowLegend
                    Dim showTicks_backup As Boolean = designSection.GroundProfile.ShowTicks
                    ' Grid, legend and ticks are switched for the report image only. The saved
                    ' values are put back after both drawings.
                    designSection.GroundProfile.ShowGrid = BinaryResources.GetInt(0) <> 0
                    designSection.GroundProfile.ShowLegend = BinaryResources.GetInt(0) <> 0
                    designSection.GroundProfile.ShowTicks = BinaryResources.GetInt(0) <> 0
                    Dim isPileVisible_backup As Boolean = CodeTables.IsPileVisible
                    Dim isPileAutoSaveEnabled_backup As Boolean = CodeTables.IsPileAutoSaveEnabled
                    Dim isPileLocked_backup As Boolean = CodeTables.IsPileLocked
                    Dim isPileHidden_backup As Boolean = CodeTables.IsPileHidden
                    ' Flags 74 and 70 are also saved on their own. They are restored individually
                    ' at 321 and 322, and the full-array loop at 324 then writes them again from
                    ' the array copy.
                    Dim memberFlag74_backup As Boolean = UnitConversions.MemberFlags(BinaryResources.GetInt(74))
                    Dim memberFlag70_backup As Boolean = UnitConversions.MemberFlags(BinaryResources.GetInt(70))

                    ' The inner Try covers only the flag changes and the first drawing. If they
                    ' fail, execution still reaches the addImage and restore steps below, and the
                    ' bitmap cleared to white at 287 may be added empty.
                    Try
                        UnitConversions.MemberFlags(BinaryResources.GetInt(19)) = BinaryResources.GetInt(1) <> 0
                        UnitConversions.MemberFlags(BinaryResources.GetInt(HeaderRowHeight)) = BinaryResources.GetInt(1) <> 0
                        UnitConversions.MemberFlags(BinaryResources.GetInt(70)) = BinaryResources.GetInt(0) <> 0
                        UnitConversions.MemberFlags(BinaryResources.GetInt(74)) = BinaryResources.GetInt(0) <> 0

                        myGraphic.Clear(Color.White)
                        CodeTables.IsPileVisible = BinaryResources.GetInt(0) <> 0
                        ' The drawing uses the stage recorded in the results of the anchor at
                        ' resource index GetInt(1). That index must be valid for
                        ' designSection.Stages, or the lookup at 292 throws into the empty catch.
                        cstage = designSection.Anchors3(BinaryResources.GetInt(1)).MyRes.iSTmaxCHK
                        ' ShowSplashOnStart is changed here and passed to the drawing, but it is
                        ' not among the values restored at 317 to 329. The change persists after
                        ' the report is built.
                        UnitConversions.ShowSplashOnStart = BinaryResources.GetInt(0) <> 0

                        Dim crst = designSection.Stages(cstage)
                        ' This call draws into myGraphic and hence into myBitmap. It differs from
                        ' the call at 308 only in the argument right after id, which is the switch
                        ' that produces the baseline view.
                        Call SummaryTableBuilder.UpdateExcavationStages(designSection, myGraphic, heightInPixelcrit, widthInPixelcrit, crst, designSection.Geometry, designSection.GroundProfile, cstage, UnitConversions.ActiveZoneCount, UnitConversions.MaxNodes - BinaryResources.GetInt(54), UnitConversions.ShowSplashOnStart, UnitConversions.UseDarkTheme, BinaryResources.GetInt(0) <> 0, UnitConversions.MemberFlags, id, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    Catch ex As Exception

                    End Try
                    ' The same Bitmap instance is reused for the baseline drawing below, which
                    ' first clears it to white before redrawing.
                    myReportManager.addImage(BinaryResources.GetInt(1), myBitmap)


                    If designSection.DeepFNDanalysisMode = 0 Then

                        If showBaseline Then
                            myGraphic.Clear(Color.White)

                            Try
                                ' The baseline caption is a fixed string laid out with tabs, and
                                ' its column labels name feet whatever the unit setting.
                                myReportManager.addText(BinaryResources.GetInt(1), "Baseline" & vbTab & vbTab & vbTab & "Top (ft)" & vbTab & "Base (ft)", BodyFont)
                                Dim crtstage = designSection.Stages(cstage)
                                Call SummaryTableBuilder.UpdateExcavationStages(designSection, myGraphic, heightInPixelcrit, widthInPixelcrit, crtstage, designSection.Geometry, designSection.GroundProfile, cstage, UnitConversions.ActiveZoneCount, UnitConversions.MaxNodes - BinaryResources.GetInt(54), UnitConversions.ShowSplashOnStart, UnitConversions.UseDarkTheme, BinaryResources.GetInt(0) <> 0, UnitConversions.MemberFlags, id, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                                myReportManager.addImage(BinaryResources.GetInt(1), myBitmap)
                            Catch ex As Exception

                            End Try

                        End If
                    End If

                    ' Restoration runs only if execution reaches this point. An exception escaping
                    ' between 297 and here jumps to the outer catch and leaves the changed
                    ' settings in place.
                    CodeTables.IsPileVisible = isPileVisible_backup
                    CodeTables.IsPileAutoSaveEnabled = isPileAutoSaveEnabled_backup
                    CodeTables.IsPileLocked = isPileLocked_backup
                    CodeTables.IsPileHidden = isPileHidden_backup
                    UnitConversions.MemberFlags(BinaryResources.GetInt(74)) = memberFlag74_backup
                    UnitConversions.MemberFlags(BinaryResources.GetInt(70)) = memberFlag70_backup
                    UnitConversions.IsMetric = isMetric_backup
                    ' This loop rewrites every MemberFlags entry from the copy taken at 265. It
                    ' undoes the changes made at 282 to 285.
                    For i As Integer = BinaryResources.GetInt(1) To UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        UnitConversions.MemberFlags(i) = memberFlags_backup(i)
                    Next
                    designSection.GroundProfile.ShowGrid = showGrid_backup
                    designSection.GroundProfile.ShowLegend = showLegend_backup
                    designSection.GroundProfile.ShowTicks = showTicks_backup

                End If

                ' DeepFNDanalysisMode 0 produces per-anchor result tables and optional lateral
                ' plots. Otherwise a footing summary is produced, but only when the ActiveStage
                ' condition below holds.
                If designSection.DeepFNDanalysisMode = 0 Then

                    If Not designSection.Anchors3 Is Nothing Then
                        ' For each anchor k, the report gets a critical stage table, then an
                        ' optional p-y response summary, an optional depth-of-contact table and an
                        ' optional lateral p-y table with plots. tableData is passed ByRef to each
                        ' generator, which fills it in.
                        For k As Integer = BinaryResources.GetInt(1) To designSection.Anchors3.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            designSection.Anchors3(k).MyPile.GenerateSummaryCriticalStage(tableData, designSection, k)
                            ' There is no Nothing check here, unlike at 349. If
                            ' GenerateSummaryCriticalStage leaves tableData as Nothing,
                            ' GetUpperBound throws and the whole report returns Nothing. Every
                            ' column gets the same width.
                            Dim cwidth(tableData.GetUpperBound(BinaryResources.GetInt(1))) As Integer
                            For i As Integer = BinaryResources.GetInt(1) To cwidth.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                cwidth(i) = BinaryResources.GetInt(364)
                            Next i
                            myReportManager.addSpace(BinaryResources.GetInt(21))
                            Dim lineTitle As String = "Design Summary"
                            ' The title is chosen from the anchor at resource index GetInt(1), not
                            ' from anchor k, so every anchor's table gets the same title.
                            If Not designSection.Anchors3(BinaryResources.GetInt(1)).IsHelical Then lineTitle = "Critical Stage Summary"
                            myReportManager.addLine(BinaryResources.GetInt(1), lineTitle, UnitConversions.ValueFont)
                            myReportManager.addTable(BinaryResources.GetInt(1), cwidth, tableData, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), UnitConversions.LabelFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)
                            ' tableData is cleared before the p-y summary call. This lets the
                            ' check at 349 tell whether that generator produced a table, rather
                            ' than seeing the critical stage table again.
                            tableData = Nothing
                            designSection.Anchors3(k).MyRes.GenerateSummaryPYresponse(tableData, designSection.Anchors3, k, designSection.GetNumberOfStages)
                            If Not tableData Is Nothing Then
                                ReDim cwidth(tableData.GetUpperBound(BinaryResources.GetInt(1)))
                                For i As Integer = BinaryResources.GetInt(1) To cwidth.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                    cwidth(i) = BinaryResources.GetInt(364)
                                Next i
                                myReportManager.addSpace(BinaryResources.GetInt(21))
                                myReportManager.addLine(BinaryResources.GetInt(1), "Design Summary ", UnitConversions.ValueFont)
                                myReportManager.addTable(BinaryResources.GetInt(1), cwidth, tableData, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), UnitConversions.LabelFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                            End If

                            If designSection.Anchors3(k).MyRes.Zdepth IsNot Nothing Then
                                ' tableData is not cleared before this call, so it enters holding
                                ' whatever the p-y summary step left.
                                designSection.Anchors3(k).MyRes.GenerateDepthCapacityTable(tableData, designSection.Anchors3(k).MyPile)
                                ReDim cwidth(tableData.GetUpperBound(BinaryResources.GetInt(1)))
                                For i As Integer = BinaryResources.GetInt(1) To cwidth.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                    cwidth(i) = BinaryResources.GetInt(364)
                                Next i
                                myReportManager.addSpace(BinaryResources.GetInt(21))
                                myReportManager.addLine(BinaryResources.GetInt(1), "Depth of Contact ", UnitConversions.ValueFont)
                                myReportManager.addTable(BinaryResources.GetInt(1), cwidth, tableData, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), UnitConversions.LabelFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                            End If

                            If designSection.LateralAnalysisToBePerformed Then
                                ' tableData is cleared again so the lateral table starts empty.
                                ' The lines that follow read its bounds without a Nothing check.
                                tableData = Nothing
                                designSection.Anchors3(k).MyRes.GenerateLateralPY_ResultTable(tableData, designSection)
                                ReDim cwidth(tableData.GetUpperBound(BinaryResources.GetInt(1)))
                                For i As Integer = BinaryResources.GetInt(1) To cwidth.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                    cwidth(i) = BinaryResources.GetInt(364)
                                Next i
                                myReportManager.addSpace(BinaryResources.GetInt(21))
                                myReportManager.addLine(BinaryResources.GetInt(1), "p - y", UnitConversions.ValueFont)
                                myReportManager.addTable(BinaryResources.GetInt(1), cwidth, tableData, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), UnitConversions.LabelFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)


                                If designSection.PushOverLateralAnalysisToBePerformed Then
                                    picHeightP1 = BinaryResources.GetInt(861)
                                    ' One bitmap and one graphics surface are shared by all p-y
                                    ' and p-m plots of this anchor. Each plot is drawn by clearing
                                    ' the surface to white and drawing the control's image at a
                                    ' fixed offset.
                                    Dim myBitmap1 As New Bitmap(picWidthP1, picHeightP1)
                                    Dim myGraphic1 As Graphics = Graphics.FromImage(myBitmap1)
                                    Dim pyControl As New correlationControl.CorrelationValuePicker
                                    pyControl.Height = picHeightP1 - BinaryResources.GetInt(45)
                                    pyControl.Width = picWidthP1
                                    pyControl.GraphControl.GraphPane.Border.IsVisible = BinaryResources.GetInt(1) <> 0
                                    pyControl.GraphControl.GraphPane.Border.IsVisible = BinaryResources.GetInt(1) <> 0
                                    ' The graph control is filled with results for all stages. The
                                    ' Boolean argument here is the opposite of the one used at
                                    ' 413, matching the main and baseline views.
                                    designSection.Anchors3(k).MyRes.UpdateCorrelationControlPYlateralAllStages(pyControl, BinaryResources.GetInt(1) <> 0)
                                    Dim img1 As Image = pyControl.GraphControl.GetImage
                                    myGraphic1.Clear(Color.White)
                                    ' The graph is rendered to an image through GetImage and then
                                    ' copied onto the shared bitmap before it is added to the
                                    ' report.
                                    myGraphic1.DrawImage(img1, BinaryResources.GetInt(54), BinaryResources.GetInt(1))
                                    myReportManager.addImage(BinaryResources.GetInt(1), myBitmap1)
                                    myGraphic1.Clear(Color.White)
                                    Dim pmControl As New correlationControl.CorrelationValuePicker
                                    pmControl.Height = picHeightP1 - BinaryResources.GetInt(45)
                                    pmControl.Width = picWidthP1
                                    pmControl.GraphControl.GraphPane.Border.IsVisible = BinaryResources.GetInt(1) <> 0
                                    pmControl.GraphControl.GraphPane.Border.IsVisible = BinaryResources.GetInt(1) <> 0
                                    ' The p-m plot follows the same steps as the p-y plot, on its
                                    ' own control but the same bitmap.
                                    designSection.Anchors3(k).MyRes.UpdateCorrelationControlPMlateralAllStages(pmControl, BinaryResources.GetInt(1) <> 0)
                                    img1 = pmControl.GraphControl.GetImage
                                    myGraphic1.Clear(Color.White)
                                    myGraphic1.DrawImage(img1, BinaryResources.GetInt(54), BinaryResources.GetInt(1))
                                    myReportManager.addImage(BinaryResources.GetInt(1), myBitmap1)

                                    ' When showBaseline is set, both plots are regenerated with
                                    ' the opposite Boolean and added after the main plots. The
                                    ' existing controls are reused, and pmControl's size is set
                                    ' again before redrawing.
                                    If showBaseline Then
                                        pyControl.GraphControl.GraphPane.Border.IsVisible = BinaryResources.GetInt(1) <> 0
                                        pyControl.GraphControl.GraphPane.Border.IsVisible = BinaryResources.GetInt(1) <> 0
                                        designSection.Anchors3(k).MyRes.UpdateCorrelationControlPYlateralAllStages(pyControl, BinaryResources.GetInt(0) <> 0)
                                        img1 = pyControl.GraphControl.GetImage
                                        myGraphic1.Clear(Color.White)
                                        myGraphic1.DrawImage(img1, BinaryResources.GetInt(54), BinaryResources.GetInt(1))
                                        myReportManager.addImage(BinaryResources.GetInt(1), myBitmap1)

                                        myGraphic1.Clear(Color.White)
                                        pmControl.Height = picHeightP1 - BinaryResources.GetInt(45)
                                        pmControl.Width = picWidthP1
                                        pmControl.GraphControl.GraphPane.Border.IsVisible = BinaryResources.GetInt(1) <> 0
                                        pmControl.GraphControl.GraphPane.Border.IsVisible = BinaryResources.GetInt(1) <> 0
                                        designSection.Anchors3(k).MyRes.UpdateCorrelationControlPMlateralAllStages(pmControl, BinaryResources.GetInt(0) <> 0)
                                        img1 = pmControl.GraphControl.GetImage
                                        myGraphic1.Clear(Color.White)
                                        myGraphic1.DrawImage(img1, BinaryResources.GetInt(54), BinaryResources.GetInt(1))
                                        myReportManager.addImage(BinaryResources.GetInt(1), myBitmap1)
                                    End If

                                End If

                            End If

                        Next
                    End If
                ElseIf If(designSection.ActiveStage < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(designSection.ActiveStage2 < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then

                    'Capacity Analysis
                    tableData = designSection.Footings(designSection.ActiveStage).RES.GenerateStageOveralGroupCapacity(BinaryResources.GetInt(0) <> 0, designSection.ProjectInfo, designSection)

                    ' Each generator in this branch may return Nothing, and its table, spacer and
                    ' title are skipped when it does.
                    If Not tableData Is Nothing Then
                        ' All columns of the group capacity table share one width, narrower than
                        ' the width used at 481.
                        Dim cwidth(tableData.GetUpperBound(BinaryResources.GetInt(1))) As Integer
                        For i As Integer = BinaryResources.GetInt(1) To cwidth.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                            cwidth(i) = BinaryResources.GetInt(295)
                        Next i
                        myReportManager.addSpace(BinaryResources.GetInt(21))
                        Dim lineTitle As String = "Verification Critical Summary - " & designSection.Footings(designSection.ActiveStage).Name
                        myReportManager.addLine(BinaryResources.GetInt(1), lineTitle, UnitConversions.ValueFont)
                        myReportManager.addTable(BinaryResources.GetInt(1), cwidth, tableData, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), UnitConversions.LabelFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                    End If

                    ' The plan bitmap has a fixed size. picWidth and picHeight reuse the same
                    ' resource values, so DrawReportPlan is told the exact bitmap dimensions.
                    Dim myBitmap1 As New Bitmap(BinaryResources.GetInt(2120), BinaryResources.GetInt(861))
                    Dim myGraphic1 As Graphics = Graphics.FromImage(myBitmap1)
                    myGraphic1.Clear(Color.White)
                    Dim picWidth As Integer = BinaryResources.GetInt(2120)
                    Dim picHeight As Integer = BinaryResources.GetInt(861)
                    designSection.Footings(designSection.ActiveStage).DrawReportPlan(BinaryResources.GetInt(1), myGraphic1, picWidth, picHeight, designSection, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                    myReportManager.addImage(BinaryResources.GetInt(1), myBitmap1)

                    ' The critical pile summary is generated straight from the footing rather than
                    ' from its results object, and uses the same narrower column width as the
                    ' capacity table.
                    tableData = designSection.Footings(designSection.ActiveStage).GeneratePileCriticalSummary(designSection.ProjectInfo)

                    If Not tableData Is Nothing Then
                        Dim cwidth(tableData.GetUpperBound(BinaryResources.GetInt(1))) As Integer
                        For i As Integer = BinaryResources.GetInt(1) To cwidth.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                            cwidth(i) = BinaryResources.GetInt(295)
                        Next i
                        myReportManager.addSpace(BinaryResources.GetInt(21))
                        Dim lineTitle As String = "Critical Pile Summary - " & designSection.Footings(designSection.ActiveStage).Name
                        myReportManager.addLine(BinaryResources.GetInt(1), lineTitle, UnitConversions.ValueFont)
                        myReportManager.addTable(BinaryResources.GetInt(1), cwidth, tableData, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), UnitConversions.LabelFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                    End If

                    ' The stage summary uses the wider column width, like the anchor tables in the
                    ' other branch.
                    tableData = designSection.Footings(designSection.ActiveStage).RES.GenerateStageSummaryOnlyCap(BinaryResources.GetInt(0) <> 0, designSection.ProjectInfo, BinaryResources.GetInt(1) <> 0)

                    If Not tableData Is Nothing Then
                        Dim cwidth(tableData.GetUpperBound(BinaryResources.GetInt(1))) As Integer
                        For i As Integer = BinaryResources.GetInt(1) To cwidth.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                            cwidth(i) = BinaryResources.GetInt(364)
                        Next i
                        myReportManager.addSpace(BinaryResources.GetInt(21))
                        Dim lineTitle As String = "Verification Summary - " & designSection.Footings(designSection.ActiveStage).Name
                        myReportManager.addLine(BinaryResources.GetInt(1), lineTitle, UnitConversions.ValueFont)
                        myReportManager.addTable(BinaryResources.GetInt(1), cwidth, tableData, CType(BinaryResources.GetInt(26), DevExpress.XtraPrinting.BorderSide), UnitConversions.LabelFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                    End If

                End If

                ' The report is returned only when every step that runs outside the inner Try
                ' blocks completes. Any exception skips this line.
                Return myReportManager.getReport

            Catch ex As Exception
            End Try

            ' Reached only after an exception. Content already added is discarded, and the
            ' settings from the onlySummary block are not restored when the failure happened
            ' before 317.
            Return Nothing
        End Function
    End Class

#End Region

End Module
