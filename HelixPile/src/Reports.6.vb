' Builds the extended analysis summary report for one design section by appending titles, tables,
' images and subreports to an XtraReportBuilder in a fixed top-to-bottom order. An optional
' section sketch comes first. It is drawn into a bitmap after temporarily overriding shared
' display flags, which are put back afterwards. Single-pile sections then get per-anchor
' critical-stage, settlement, depth and plate tables plus all-stage summaries, while other modes
' only get a pile section subreport. Lateral result tables and pushover graphs follow. Table
' generators fill the shared DATA array, which is reset to Nothing wherever emptiness decides
' whether a table is printed.
Imports DevExpress.XtraReports
Imports DevExpress.XtraReports.UI
Imports Microsoft.Office.Interop
Imports DevExpress.XtraPrinting
Imports correlationControl

Partial Module Reports


    Partial Public Class SubReport


        ''' <summary>
        ''' Returns the finished report for the design section at dsIndex, or Nothing if any step
        ''' throws, because the outer Catch discards the exception. withDiagrams is not read here,
        ''' so only withSketch changes the content.
        ''' </summary>
        Public Shared Function ExtendedSummary(ByVal dsIndex As Integer, ByVal withSketch As Boolean, ByVal withDiagrams As Boolean) As XtraReport
            ' Every title, table, image and subreport below is appended to this builder in call
            ' order, so moving a block moves it in the printed report.
            Dim myBuilder As New Reports.XtraReportBuilder

            Try


                ' dsIndex selects the section here and is also passed to the sketch drawing
                ' routine, so both must refer to the same section.
                Dim MyDesignSection As SummaryTableBuilder.DesignSection = MOD_3D_Project.Project3D.DesignSections(dsIndex)
                ' Starts as the last stage index; when a sketch is drawn it is replaced by the
                ' checked stage index, which then also picks the assumptions table stage.
                Dim NumStages = (MyDesignSection.Stages.Count - 1)
                ' Each generator fills this two-dimensional array, and the upper bound of its
                ' first dimension sets how many column widths are built for the table that
                ' follows.
                Dim DATA(,) As String


                Dim myProjectName As String = MyProjectFilename
                ' Long names keep the first 5 characters, "..", and the last 60; a 70-character
                ' name becomes 67 characters.
                If myProjectName.Length > 60 Then myProjectName = MyProjectFilename.Substring(0, 5) & ".." & MyProjectFilename.Substring(myProjectName.Length - 60)
                myBuilder.addLine(0, "Analysis summary for design section: " & MyDesignSection.Name, SECTION_TITLE_FONT)
                ' A positive RunsDX adds a two-line warning under the section title before any
                ' other content.
                If RunsDX > 0 Then
                    myBuilder.addText(0, "WARNING: Stability analysis 502 detected. Foundation model possibly unsafe.", SECTION_TEXT_FONT)
                    myBuilder.addText(0, "Please e-mail support@vendor.example for help with this model.", SECTION_TEXT_FONT)
                End If


                If withSketch Then

                    ' Geometry for the sketch bitmap: base sizes in pixels at 225 dpi, scaled by
                    ' 2.5 below for a sharper printed image.
                    Dim sHeight = 600 - (MyDesignSection.Anchors3.Count - 1) * 200
                    Dim scale = 2.5
                    Dim dpiX As Integer = 225
                    Dim myHeight As Integer = 750
                    Dim myWidth As Integer = 660
                    Dim drawHeight As Integer = myHeight - 25
                    Dim drawWidth As Integer = myWidth - 25

                    ' Integer times Double is assigned back to Integer with banker's rounding: 750
                    ' becomes 1875 and 660 becomes 1650, drawHeight 725 gives 1812.5 and rounds to
                    ' 1812, and drawWidth 635 gives 1587.5 and rounds to 1588.
                    myHeight = myHeight * scale
                    myWidth = myWidth * scale
                    drawHeight = drawHeight * scale
                    drawWidth = drawWidth * scale

                    ' The bitmap is created 1875 wide by 1650 high and turned by the 270-degree
                    ' rotation further down, so the page image ends up 1650 wide by 1875 high.
                    Dim mybmp As New Bitmap(myHeight, myWidth)
                    mybmp.SetResolution(dpiX, dpiX)
                    Dim myG As Graphics = Graphics.FromImage(mybmp)

                    ' Shared display flags and the DrawMyResults array are copied here so they can
                    ' be restored after drawing; the array is copied element by element so that
                    ' later writes to the original do not change the saved values.
                    Dim Show_EnvelopesOriginal = Show_Envelopes
                    Dim DrawMyResultsORIGINAL(DrawMyResults.GetUpperBound(0)) As Boolean
                    For i = 0 To DrawMyResults.GetUpperBound(0)
                        DrawMyResultsORIGINAL(i) = DrawMyResults(i)
                    Next
                    Dim UseAutoScaleSAVE = MyDesignSection.GroundProfile.ShowGrid
                    Dim UseAutoScaleX = MyDesignSection.GroundProfile.ShowLegend
                    Dim UseAutoScaleY = MyDesignSection.GroundProfile.ShowTicks
                    ' The report sketch always shows grid, legend and ticks, whatever the user
                    ' chose on screen.
                    MyDesignSection.GroundProfile.ShowGrid = True
                    MyDesignSection.GroundProfile.ShowLegend = True
                    MyDesignSection.GroundProfile.ShowTicks = True

                    Dim Show_ResultControlingSave = Show_ResultControling
                    Dim Show_ResultCylinderSave = Show_ResultCylinder
                    Dim Show_ResultPlatesSave = Show_ResultPlates
                    Dim Show_ResultTensionSave = Show_ResultTension
                    Dim Show_AssumptionsSAVE = Show_Assumptions

                    Try
                        myG.Clear(Color.White)
                        Show_ResultControling = True
                        ' The first anchor's checked stage is the stage drawn, so Anchors3 must
                        ' hold at least one anchor when withSketch is set, or the outer Catch
                        ' returns Nothing.
                        NumStages = MyDesignSection.Anchors3(0).MyRes.iSTmaxCHK
                        ShowInfoOnSideInReports = True
                        Show_Assumptions = False
                        ' Draws the chosen stage into the bitmap's Graphics at the scaled drawing
                        ' size, using the side information panel and the current DrawMyResults
                        ' selection.
                        MOD_DesignSection.UpdateExcavationStages(MyDesignSection, myG, drawHeight, drawWidth, MyDesignSection.Stages(NumStages), MyDesignSection.ProjectInfo, MyDesignSection.GroundProfile, NumStages, 50, 100, ShowInfoOnSideInReports, False, False, DrawMyResults, dsIndex, False, False, 0, 0)
                    Catch ex As Exception

                    End Try


                    ' Restoration happens after the inner Try whether or not drawing failed, so
                    ' shared flags used by other views get back their earlier values.
                    Show_Assumptions = Show_AssumptionsSAVE
                    Show_ResultControling = Show_ResultControlingSave
                    Show_ResultCylinder = Show_ResultCylinderSave
                    Show_ResultPlates = Show_ResultPlatesSave
                    Show_ResultTension = Show_ResultTensionSave

                    Show_Envelopes = Show_EnvelopesOriginal
                    For i = 0 To DrawMyResults.GetUpperBound(0)
                        DrawMyResults(i) = DrawMyResultsORIGINAL(i)
                    Next
                    MyDesignSection.GroundProfile.ShowGrid = UseAutoScaleSAVE
                    MyDesignSection.GroundProfile.ShowLegend = UseAutoScaleX
                    MyDesignSection.GroundProfile.ShowTicks = UseAutoScaleY


                    ' Turns the landscape drawing into a portrait page image before it is added.
                    mybmp.RotateFlip(System.Drawing.RotateFlipType.Rotate270FlipNone)
                    If useInfoRectInSketches Then
                        myBuilder.addImage(0, mybmp)
                    Else
                        myBuilder.addImage(0, mybmp)
                    End If

                    ' The assumptions table refers to the same stage index that was drawn in the
                    ' sketch.
                    myBuilder.addLine(0, "Table: Basic analysis assumptions Stage:" & MyDesignSection.Stages(NumStages).Name, MyFontLarge)


                    MyDesignSection.Stages(NumStages).GeneralInfo.Generate_AssumptionsQuickTable(DATA, NumStages, MyDesignSection, MyFontMedium, MyDesignSection.Anchors3(0))

                    ' All assumption columns get the same width of 250.
                    Dim clm1width(DATA.GetUpperBound(0)) As Integer
                    For i = 0 To clm1width.GetUpperBound(0) : clm1width(i) = 250 : Next
                    myBuilder.addTable(0, clm1width, DATA, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, True)

                End If

                ' Single-pile sections get the detailed per-anchor tables; any other mode only
                ' collects non-helical section data for a subreport.
                If MyDesignSection.DeepFNDanalysisMode = SummaryTableBuilder.DesignSection.enumDeepFNDAnalysisMode.SinglePile Then

                    ' The whole single-pile block, including the first-anchor summaries after the
                    ' loop, is skipped when the section has no anchors.
                    If MyDesignSection.Anchors3.Count > 0 Then
                        'create table with critical stages

                        For i = 0 To MyDesignSection.Anchors3.Count - 1
                            ' For each anchor, tables are added in this order: critical stages,
                            ' settlement if present, then depth versus capacity if enabled.
                            MyDesignSection.Anchors3(i).MyPile.GenerateSummaryCriticalStage(DATA, MyDesignSection, i)
                            Dim clm2width(DATA.GetUpperBound(0)) As Integer
                            For j = 0 To clm2width.GetUpperBound(0) : clm2width(j) = 80 : Next

                            If MyDesignSection.Anchors3(i).IsHelical Then
                                myBuilder.addLine(0, "Table: Analysis summary for helical pile for critical stages", MyFontLarge)
                            Else
                                myBuilder.addLine(0, "Table: Analysis summary for pile critical - critical stages", MyFontLarge)
                            End If
                            myBuilder.addTable(0, clm2width, DATA, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, True)
                            ' Reset so the IsNot Nothing check below shows whether the settlement
                            ' generator actually produced a table, instead of seeing the previous
                            ' one.
                            DATA = Nothing


                            MyDesignSection.Anchors3(i).MyRes.GenerateSummaryPYresponse(DATA, MyDesignSection.Anchors3, i, MyDesignSection.GetNumberOfStages)

                            If DATA IsNot Nothing Then
                                Dim clm25width(DATA.GetUpperBound(0)) As Integer
                                For j = 0 To clm25width.GetUpperBound(0) : clm25width(j) = 120 : Next

                                myBuilder.addLine(0, "Table: Settlement analysis result summary", MyFontLarge)
                                myBuilder.addTable(0, clm25width, DATA, DevExpress.XtraPrinting.BorderSide.All, MyFontMedium, 2, True)
                            End If


                            ' The depth analysis switch is read from stage 0 and applies to every
                            ' anchor; anchors without Zdepth results are skipped.
                            If MyDesignSection.Stages(0).GeneralInfo.PerformDepthAnalysis Then
                                If MyDesignSection.Anchors3(i).MyRes.Zdepth IsNot Nothing Then
                                    MyDesignSection.Anchors3(i).MyRes.GenerateDepthCapacityTable(DATA, MyDesignSection.Anchors3(i).MyPile)
                                    Dim clm3width(DATA.GetUpperBound(0)) As Integer
                                    For j = 0 To clm3width.GetUpperBound(0) : clm3width(j) = 80 : Next

                                    myBuilder.addSpace(10)
                                    myBuilder.addLine(0, "Table: Depth vs. capacity summary", MyFontLarge)
                                    myBuilder.addTable(0, clm3width, DATA, DevExpress.XtraPrinting.BorderSide.All, MyFontMedium, 2, True)

                                End If
                            End If

                        Next
                        ' After the loop, the section data subreport and the all-stage summaries
                        ' come from the first anchor only.
                        Dim myReport = PileSectionData(MyDesignSection.Anchors3(0).MyPile, True)
                        myBuilder.addSubreport(0, myReport)

                        Dim pileTypeStr As String = "Helical pile"
                        If MyDesignSection.Anchors3(0).IsHelical = False Then pileTypeStr = "Pile"

                        ' Design-value and ultimate-value tables share the column width of 80 but
                        ' are passed 3 and 2 respectively as the sixth argument of addTable.
                        MyDesignSection.Anchors3(0).MyPile.GenerateSummaryTableAllStages(DATA, MyDesignSection, 0)

                        Dim clm28width(DATA.GetUpperBound(0)) As Integer
                        For j = 0 To clm28width.GetUpperBound(0) : clm28width(j) = 80 : Next

                        myBuilder.addSpace(10)
                        myBuilder.addLine(0, "Table: " & pileTypeStr & " analysis summary for all stages (Design values)", MyFontLarge)
                        myBuilder.addTable(0, clm28width, DATA, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 3, True)

                        MyDesignSection.Anchors3(0).MyPile.GenerateSummaryTableAllStagesUltimate(DATA, MyDesignSection, 0)

                        Dim clm29width(DATA.GetUpperBound(0)) As Integer
                        For j = 0 To clm29width.GetUpperBound(0) : clm29width(j) = 80 : Next

                        myBuilder.addSpace(10)
                        myBuilder.addLine(0, "Table: " & pileTypeStr & "  analysis summary for all stages (Ultimate values)", MyFontLarge)
                        myBuilder.addTable(0, clm29width, DATA, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, True)

                        ' Cleared so that a plate generator that leaves DATA empty suppresses the
                        ' plate table below.
                        DATA = Nothing

                        Dim iSTmaxGEOcomp = MyDesignSection.Anchors3(0).MyRes.iSTmaxGEOcomp
                        ' Plate results are shown for the stage that governs geotechnical
                        ' compression; the caption changes to end bearing for non-helical piles.
                        MyDesignSection.Anchors3(0).MyPile.GenerateSummaryTable_IndividualPlates(DATA, MyDesignSection, iSTmaxGEOcomp, MyDesignSection.Anchors3(0).MyRes)
                        If DATA IsNot Nothing Then

                            Dim clm16width(DATA.GetUpperBound(0)) As Integer
                            For j = 0 To clm16width.GetUpperBound(0) : clm16width(j) = 60 : Next

                            myBuilder.addSpace(10)

                            pileTypeStr = "Table: Individual plate results stage for compression: "
                            If MyDesignSection.Anchors3(0).IsHelical = False Then pileTypeStr = "Table: End bearing results: "

                            myBuilder.addLine(0, pileTypeStr & MyDesignSection.Stages(iSTmaxGEOcomp).Name, MyFontLarge)
                            myBuilder.addTable(0, clm16width, DATA, DevExpress.XtraPrinting.BorderSide.All, MyFontMedium, 2, True)

                        End If


                        ' A second plate table is produced for helical piles only when the
                        ' governing tension stage differs from the compression stage; if they are
                        ' the same, the table above already covers it.
                        If MyDesignSection.Anchors3(0).MyRes.iSTmaxGEOtension <> iSTmaxGEOcomp Then
                            DATA = Nothing
                            iSTmaxGEOcomp = MyDesignSection.Anchors3(0).MyRes.iSTmaxGEOtension
                            If MyDesignSection.Anchors3(0).IsHelical Then
                                MyDesignSection.Anchors3(0).MyPile.GenerateSummaryTable_IndividualPlates(DATA, MyDesignSection, iSTmaxGEOcomp, MyDesignSection.Anchors3(0).MyRes)
                                If DATA IsNot Nothing Then

                                    Dim clm16width(DATA.GetUpperBound(0)) As Integer
                                    For j = 0 To clm16width.GetUpperBound(0) : clm16width(j) = 60 : Next

                                    myBuilder.addSpace(10)
                                    myBuilder.addLine(0, "Table: Individual plate results stage for tension: " & MyDesignSection.Stages(iSTmaxGEOcomp).Name, MyFontLarge)
                                    myBuilder.addTable(0, clm16width, DATA, DevExpress.XtraPrinting.BorderSide.All, MyFontMedium, 2, True)
                                End If
                            End If
                        End If

                        If MyDesignSection.Anchors3(0).IsHelical Then
                            ' Corrosion losses are listed for helical piles only.
                            MyDesignSection.Anchors3(0).MyPile.GenerateSummaryCorrosionLosses(DATA, MyDesignSection, MyDesignSection.Anchors3(0).MyRes)
                            Dim clm30width(DATA.GetUpperBound(0)) As Integer
                            For j = 0 To clm30width.GetUpperBound(0) : clm30width(j) = 100 : Next
                            ' The last column is widened for longer text; with an upper bound of 4
                            ' the widths are 100, 100, 100, 100, 200.
                            clm30width(clm30width.GetUpperBound(0)) = 200

                            myBuilder.addSpace(10)
                            myBuilder.addLine(0, "Table: Corrosion loss results", MyFontLarge)
                            myBuilder.addTable(0, clm30width, DATA, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, True)
                        End If


                    End If

                Else

                    ' Collects the NonHelicalIndex of every section of every non-helical pile in
                    ' every footing; only whether the list is empty decides if a subreport is
                    ' added.
                    Dim nonHelicalIndexes As New List(Of Integer)
                    For Each footing In MyDesignSection.Footings
                        For Each footingPile In footing.Piles
                            If footingPile.Element.IsHelical = False Then
                                For Each section As Lsection In footingPile.Element.MyPile.Li
                                    nonHelicalIndexes.Add(section.NonHelicalIndex)
                                Next
                            End If
                        Next
                    Next

                    If nonHelicalIndexes.Count > 0 Then
                        ListRemoveDuplicates(nonHelicalIndexes)
                        ' The subreport is built from the first pile of the first footing.
                        Dim footingReport As XtraReport = PileSectionData(MyDesignSection.Footings(0).Piles(0).Element.MyPile, True)
                        myBuilder.addSubreport(0, footingReport)
                    End If

                End If


                ' Lateral results are reported only for single-pile sections and are always taken
                ' from the first anchor.
                If MyDesignSection.LateralAnalysisToBePerformed And MyDesignSection.DeepFNDanalysisMode = SummaryTableBuilder.DesignSection.enumDeepFNDAnalysisMode.SinglePile Then
                    DATA = Nothing
                    MyDesignSection.Anchors3(0).MyRes.GenerateLateralPY_ResultTable(DATA, MyDesignSection)

                    ' Lateral table columns are all 80 wide.
                    Dim clm36width(DATA.GetUpperBound(0)) As Integer
                    For j = 0 To clm36width.GetUpperBound(0) : clm36width(j) = 80 : Next

                    myBuilder.addSpace(10)
                    myBuilder.addLine(0, "Table: Lateral pile analysis results", MyFontLarge)
                    myBuilder.addTable(0, clm36width, DATA, DevExpress.XtraPrinting.BorderSide.All, MyFontMedium, 2, True)

                    ' Pushover graphs are drawn off-screen: a graph control is sized to 700 by
                    ' 400, its image is copied to the top left of a white 700 by 500 bitmap, and
                    ' the bitmap is added to the report.
                    If MyDesignSection.PushOverLateralAnalysisToBePerformed Then
                        Dim myHeightPoint As Integer = 500
                        Dim myWidthPoint As Integer = 700
                        Dim mybmpLATERAL As New Bitmap(myWidthPoint, myHeightPoint)
                        Dim myGraphics As Graphics = Graphics.FromImage(mybmpLATERAL)

                        Dim lateralGraph As New CorrelationValuePicker
                        lateralGraph.Height = myHeightPoint - 100
                        lateralGraph.Width = myWidthPoint
                        lateralGraph.GraphTitle = "Lateral pile load vs. horizontal displacement x-x"
                        lateralGraph.GraphControl.GraphPane.Border.IsVisible = False

                        ' The False argument requests the x-x direction; the same call with True
                        ' further down produces the y-y curves.
                        MyDesignSection.Anchors3(0).MyRes.UpdateCorrelationControlPYlateralAllStages(lateralGraph, False)
                        Dim lateralGraphIMAGE = lateralGraph.GraphControl.GetImage

                        myGraphics.Clear(Color.White)
                        myGraphics.DrawImage(lateralGraphIMAGE, 0, 0)
                        myBuilder.addImage(0, mybmpLATERAL)

                        Dim mybmpBendingMoment As New Bitmap(myWidthPoint, myHeightPoint)
                        Dim myGraphicsBM As Graphics = Graphics.FromImage(mybmpBendingMoment)

                        Dim lateralGraphBM As New CorrelationValuePicker
                        lateralGraphBM.GraphTitle = "Max. bending moment Mx vs. Lateral pile load Fx"
                        lateralGraphBM.Height = myHeightPoint - 100
                        lateralGraphBM.Width = myWidthPoint
                        lateralGraphBM.GraphControl.GraphPane.Border.IsVisible = False
                        lateralGraphBM.GraphControl.GraphPane.Border.IsVisible = False

                        ' The moment graph follows the same steps and covers lateral load against
                        ' maximum bending moment.
                        MyDesignSection.Anchors3(0).MyRes.UpdateCorrelationControlPMlateralAllStages(lateralGraphBM, False)
                        Dim lateralGraphBMImage = lateralGraphBM.GraphControl.GetImage

                        myGraphicsBM.Clear(Color.White)
                        myGraphicsBM.DrawImage(lateralGraphBMImage, 0, 0)
                        myBuilder.addImage(0, mybmpBendingMoment)


                        ' The y-y pass reuses both graph controls and both bitmaps: each bitmap is
                        ' cleared to white and redrawn before it is added again.
                        lateralGraph.GraphTitle = "Lateral pile load vs. horizontal displacement y-y"
                        lateralGraph.GraphControl.GraphPane.Border.IsVisible = False

                        MyDesignSection.Anchors3(0).MyRes.UpdateCorrelationControlPYlateralAllStages(lateralGraph, True)
                        lateralGraphIMAGE = lateralGraph.GraphControl.GetImage

                        myGraphics.Clear(Color.White)
                        myGraphics.DrawImage(lateralGraphIMAGE, 0, 0)
                        myBuilder.addImage(0, mybmpLATERAL)

                        lateralGraphBM.GraphTitle = "Max. bending moment My vs. Lateral pile load Fy"
                        lateralGraphBM.Height = myHeightPoint - 100
                        lateralGraphBM.Width = myWidthPoint
                        lateralGraphBM.GraphControl.GraphPane.Border.IsVisible = False
                        lateralGraphBM.GraphControl.GraphPane.Border.IsVisible = False

                        ' True selects the y direction, matching the My versus Fy title set above.
                        MyDesignSection.Anchors3(0).MyRes.UpdateCorrelationControlPMlateralAllStages(lateralGraphBM, True)
                        lateralGraphBMImage = lateralGraphBM.GraphControl.GetImage

                        myGraphicsBM.Clear(Color.White)
                        myGraphicsBM.DrawImage(lateralGraphBMImage, 0, 0)
                        myBuilder.addImage(0, mybmpBendingMoment)

                    End If

                End If

                ' Only reached when every step above succeeded; the builder turns the accumulated
                ' content into the report.
                ExtendedSummary = myBuilder.getReport

            Catch ex As Exception
                ' Any failure, such as a generator leaving DATA empty before GetUpperBound is
                ' called, makes the caller receive Nothing instead of a partial report.
                ExtendedSummary = Nothing
            End Try

        End Function


    End Class


End Module
