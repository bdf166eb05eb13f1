Imports System.Drawing
Imports System.Math
Imports OpenTK.Graphics.OpenGL
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports MathNet.Numerics
Imports Clipper2Lib
Imports System.Text.Json.Serialization
Imports System.Text.Json
Imports ETABSv1
Imports SAP2000v1
Imports MathNet.Numerics.LinearAlgebra.Storage
Imports System.Runtime.InteropServices
Imports DevExpress.XtraReports.UI

Partial Module ReportModule
    Partial Public Class ReportBuilder
        ''' <summary>
        ''' Builds an extended summary report for one design section, returning Nothing if any step
        ''' throws. When IncludeSectionFigures is set, it draws the section into a bitmap, switching
        ''' several shared display flags for the drawing and restoring them afterwards, then adds a
        ''' stage line and an assumptions table. It then adds summary tables, chosen by
        ''' DeepFNDanalysisMode, and, for mode 1 with lateral analysis, P-Y and moment graphs. Each
        ''' table follows one pattern: a generator fills the shared outTable_z array, a width array
        ''' with one entry per column is built, and rpt.addTable appends both.
        ''' </summary>
        Public Shared Function ExtendedSummary(ByVal sectionIndex As Integer, ByVal IncludeSectionFigures As Boolean,
ByVal IncludeExcavationStages As Boolean) As DevExpress.XtraReports.UI.XtraReport

            'Returns extended summary.
            Dim rpt As Reports.XtraReportBuilder = New Reports.XtraReportBuilder

            ' Any failure in the body, such as an out-of-range section index or a generator that
            ' leaves outTable_z as Nothing, is caught by the Catch at the end, and the caller gets
            ' Nothing instead of a partial report.
            Try
                ' outTable_z is a 2D string table reused by every generator below; dimension 1
                ' holds the columns.
                Dim outTable_z As String(,)
                Dim w As Integer()
                ' Column widths of the summary tables (the report scales them down to the page).
                Dim row_width As Integer = 80
                ' Each table gives all its columns one fixed width from these values; only the
                ' corrosion table mixes two widths.
                Dim col30 As Integer = 30, col38 As Integer = 38, col40 As Integer = 40, col41 As Integer = 41, col45 As Integer = 45
                ' Every table below is drawn with borders on all sides.
                Dim borderSide As DevExpress.XtraPrinting.BorderSide = DevExpress.XtraPrinting.BorderSide.All
                ' Every table gets this font size argument except the all-stages structural table,
                ' which passes 9.
                Dim defaultFontSize As Integer = 1

                ' The index is passed straight to DesignSections; if it is out of range, the outer
                ' Catch returns Nothing.
                Dim sect As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(sectionIndex)
                Dim numOfStages As Integer = sect.Stages.Count - 1 'Stage 0 is the in situ stage.
                Dim ProjName As String = SummaryTableBuilder.ProjectFilePath
                ' Shortens long paths: for a 60-character path, Substring(1, 16) gives characters
                ' 1 to 16 (skipping character 0), then " ... ", then Substring(10) gives the last
                ' 50 characters, 71 characters in all.
                If ProjName.Length > 50 Then ProjName = SummaryTableBuilder.ProjectFilePath.Substring(1, 16) & " ... " &
                SummaryTableBuilder.ProjectFilePath.Substring(ProjName.Length - 50)

                rpt.addLine(1, "Section Id: " & sect.Name, TitleFont)

                If UnitConversions.AnalysisWarningCount > 1 Then
                    rpt.addText(1, "Project Name: ", BodyFont)
                    rpt.addText(1, "Project Name: ", BodyFont)
                End If

                If IncludeSectionFigures Then

                    ' Traced values: width_inc = 4960 and height_inc = 2103, so the drawing area
                    ' is width_cm = 4824 by height_cm = 1967, which is 136 pixels less in each
                    ' direction.
                    Dim Height As Integer = 4445 - (sect.Anchors3.Count - 1) * 41
                    ' The multiplier is 120 / 120 = 1.0, so the scaling steps below leave all four
                    ' sizes unchanged, for example CInt(2103 * 1.0) = 2103.
                    Dim excFigureMultiplier As Double = 120 / 120
                    Dim resolution As Integer = 600
                    Dim height_inc As Integer = 1485 + 618
                    Dim width_inc As Integer = 3528 + 1432

                    Dim height_cm As Integer = height_inc - 136
                    Dim width_cm As Integer = width_inc - 136

                    height_inc = CInt(height_inc * excFigureMultiplier)
                    width_inc = CInt(width_inc * excFigureMultiplier)

                    height_cm = CInt(height_cm * excFigureMultiplier)
                    width_cm = CInt(width_cm * excFigureMultiplier)

                    Dim bmp As New Bitmap(width_inc, height_inc)
                    ' At 600 dpi, the 4960-pixel width gives a physical width of about 8.27
                    ' inches.
                    bmp.SetResolution(resolution, resolution)
                    Dim g As Graphics = Graphics.FromImage(bmp)

                    'Must backup default values.
                    Dim gPCbackup As Boolean = UnitConversions.IsMetric

                    ' The array has the same upper bound as MemberFlags. The copy loop starts at
                    ' 1, so index 0 is neither saved nor restored.
                    Dim plotAnchorsBackup(UnitConversions.MemberFlags.GetUpperBound(0)) As Boolean

                    For i = 1 To UnitConversions.MemberFlags.GetUpperBound(0)
                        plotAnchorsBackup(i) = UnitConversions.MemberFlags(i)
                    Next

                    Dim plotExcBcontBackup As Boolean = sect.GroundProfile.ShowGrid
                    Dim plotStageLbackup As Boolean = sect.GroundProfile.ShowLegend
                    Dim plotSectLinBackup As Boolean = sect.GroundProfile.ShowTicks

                    ' Grid, legend and ticks are turned off for the report figure and set back
                    ' from the backups after the drawing attempt.
                    sect.GroundProfile.ShowGrid = False
                    sect.GroundProfile.ShowLegend = False
                    sect.GroundProfile.ShowTicks = False

                    Dim SC_PILES_DR_backup As Boolean = CodeTables.IsPileVisible

                    Dim SC_PILES_FKS_backup As Boolean = CodeTables.IsPileAutoSaveEnabled
                    Dim SC_PILES_FKE_backup As Boolean = CodeTables.IsPileLocked
                    Dim SC_PILES_BNG_backup As Boolean = CodeTables.IsPileHidden

                    Dim CpBackup As Boolean = UnitConversions.ShowHingeSymbols

                    ' Defaults to the last stage (Stages.Count - 1, since stage 0 is in situ). It
                    ' keeps this value if reading the first anchor's selected stage throws.
                    Dim EncGofSelectedStage As Integer = numOfStages

                    ' Drawing failures are swallowed here, so execution always reaches the restore
                    ' steps below and the shared settings return to their saved values.
                    Try
                        g.Clear(Color.White)
                        'IMPORTANT
                        UnitConversions.ShowHingeSymbols = True


                        CodeTables.IsPileVisible = False
                        EncGofSelectedStage = sect.Anchors3(1).MyRes.SelectedStageIndex
                        UnitConversions.ShowSplashOnStart = False
                        ' Draws into g with the drawing area that is 136 pixels smaller than the
                        ' bitmap, using the selected stage and the current MemberFlags.
                        SummaryTableBuilder.UpdateExcavationStages(sect, g, width_cm, height_cm, sect.Stages(EncGofSelectedStage),
                                              sect.ProjectInfo, sect.GroundProfile, EncGofSelectedStage, 54, 45,
                                              UnitConversions.ShowSplashOnStart, True, True,
                                              UnitConversions.MemberFlags, sectionIndex, True, True, 8.0, 8.0)

                    Catch ex As Exception

                    End Try

                    ' Restores every saved flag, whether or not the drawing succeeded.
                    UnitConversions.ShowHingeSymbols = CpBackup

                    CodeTables.IsPileVisible = SC_PILES_DR_backup

                    CodeTables.IsPileAutoSaveEnabled = SC_PILES_FKS_backup
                    CodeTables.IsPileLocked = SC_PILES_FKE_backup
                    CodeTables.IsPileHidden = SC_PILES_BNG_backup

                    UnitConversions.IsMetric = gPCbackup

                    'Must restore default values.
                    For i = 1 To UnitConversions.MemberFlags.GetUpperBound(0)
                        UnitConversions.MemberFlags(i) = plotAnchorsBackup(i)
                    Next

                    sect.GroundProfile.ShowGrid = plotExcBcontBackup
                    sect.GroundProfile.ShowLegend = plotStageLbackup
                    sect.GroundProfile.ShowTicks = plotSectLinBackup

                    ' The finished bitmap is rotated 180 degrees before it is added to the report.
                    bmp.RotateFlip(RotateFlipType.Rotate180FlipNone)



                    If FirstStartupFlag Then
                        rpt.addImage(1, bmp)

                    Else

                        rpt.addImage(1, bmp)

                    End If

                    ' Names the stage that was drawn, either the first anchor's SelectedStageIndex
                    ' or the last stage.
                    rpt.addLine(1, "Stage: " & sect.Stages(EncGofSelectedStage).Name, UnitConversions.ValueFont)

                    ' outTable_z is expected to be filled by this call. If it stays Nothing,
                    ' GetUpperBound throws below and the whole report becomes Nothing.
                    sect.Stages(EncGofSelectedStage).
                    GeneralInfo.Generate_AssumptionsQuickTable(outTable_z, EncGofSelectedStage, sect,
                                                     UnitConversions.LabelFont, sect.Anchors3(1))

                    ' GetUpperBound(1) is the last column index, so a 5-column table (upper bound
                    ' 4) gets five widths of 80.
                    w = New Integer(outTable_z.GetUpperBound(1)) {}

                    For j_ = 0 To w.GetUpperBound(0)

                        w(j_) = row_width

                    Next

                    rpt.addTable(1, w, outTable_z, borderSide, TableFont, defaultFontSize)

                End If

                '==================
                'Summary Tables
                If sect.DeepFNDanalysisMode = 0 Then

                    ' Anchors3 is read from index 1, so Count > 1 means at least one anchor. In
                    ' mode 0, a section with no anchors gets no summary tables.
                    If sect.Anchors3.Count > 1 Then

                        Dim numcases_g = sect.Anchors3.Count - 1

                        For id = 1 To sect.Anchors3.Count - 1
                            ' Each anchor contributes its critical-stage table, then optionally a
                            ' P-Y response table and a depth capacity table.
                            sect.Anchors3.Item(id).MyPile.GenerateSummaryCriticalStage(outTable_z,
                                                                    sect, id)

                            w = New Integer(outTable_z.GetUpperBound(1)) {}

                            For i = 0 To w.GetUpperBound(0)
                                w(i) = col38

                            Next

                            ' The heading depends on whether this anchor is helical, so mixed
                            ' sections get different headings per anchor.
                            If sect.Anchors3.Item(id).IsHelical = True Then
                                rpt.addLine(1, "Helical Piles (Ds = Square Side)", UnitConversions.ValueFont)

                            Else
                                rpt.addLine(1, "Sheet Piles", UnitConversions.ValueFont)

                            End If

                            rpt.addTable(1, w, outTable_z, borderSide, TableFont, defaultFontSize)

                            ' Cleared so the Nothing check below reflects only what
                            ' GenerateSummaryPYresponse produced, not the previous anchor's table.
                            outTable_z = Nothing

                            sect.Anchors3.Item(id).MyRes.GenerateSummaryPYresponse(outTable_z, sect.Anchors3, id,
                                                                sect.GetNumberOfStages)

                            If outTable_z IsNot Nothing Then

                                w = New Integer(outTable_z.GetUpperBound(1)) {}

                                For i = 0 To w.GetUpperBound(0)

                                    w(i) = col40

                                Next

                                rpt.addLine(1, "Summary of Pile Analyses for Pile Lateral Analysis" _
                                            , UnitConversions.ValueFont)
                                rpt.addTable(1, w, outTable_z, borderSide, UnitConversions.LabelFont, defaultFontSize)

                            End If

                            ' The depth table depends on the PerformDepthAnalysis flag of stage 1
                            ' for every anchor, plus that anchor's own Zdepth being present.
                            If sect.Stages(1).GeneralInfo.PerformDepthAnalysis AndAlso
                               sect.Anchors3.Item(id).MyRes.Zdepth IsNot Nothing Then

                                sect.Anchors3.Item(id).MyRes.GenerateDepthCapacityTable(outTable_z, sect.Anchors3.Item(id).MyPile)

                                w = New Integer(outTable_z.GetUpperBound(1)) {}

                                For i = 0 To w.GetUpperBound(0)

                                    w(i) = col38

                                Next

                                rpt.addSpace(21)
                                rpt.addLine(1, "Summary of Vertical Capacities", UnitConversions.ValueFont)
                                rpt.addTable(1, w, outTable_z, borderSide, UnitConversions.LabelFont, defaultFontSize)

                            End If

                        Next

                        ' The section data subreport and all tables from here on use only the
                        ' first anchor.
                        rpt.addSubreport(1, PileSectionData(sect.Anchors3.Item(1).MyPile, False))

                        Dim textLine As String = "Helical Piles (Ds denotes Square Side)"

                        If Not sect.Anchors3.Item(1).IsHelical Then

                            textLine = "Sheet Piles"

                        End If

                        sect.Anchors3.Item(1).MyPile.GenerateSummaryTableAllStages(outTable_z,
                                                                        sect, 1)

                        w = New Integer(outTable_z.GetUpperBound(1)) {}

                        For i = 0 To w.GetUpperBound(0)

                            w(i) = col38

                        Next

                        rpt.addSpace(21)
                        rpt.addLine(1, "For " & textLine & ": Structural Capacities and Factors of Safety for All Stages",
                                    UnitConversions.ValueFont)
                        ' This table is the one that passes font size 9 instead of
                        ' defaultFontSize.
                        rpt.addTable(1, w, outTable_z, borderSide, TableFont, 9)

                        sect.Anchors3.Item(1).MyPile.GenerateSummaryTableAllStagesUltimate(outTable_z,
                                                                                sect, 1)

                        w = New Integer(outTable_z.GetUpperBound(1)) {}

                        For i = 0 To w.GetUpperBound(0)

                            w(i) = col38

                        Next

                        rpt.addSpace(21)
                        rpt.addLine(1, "For " & textLine &
                                    ": Structural Capacities at Failure and Factors of Ignorance for All Stages",
                                    UnitConversions.ValueFont)
                        rpt.addTable(1, w, outTable_z, borderSide, TableFont, defaultFontSize)

                        outTable_z = Nothing

                        ' A new local, separate from the figure block's variable, set to the stage
                        ' index held in iSTmaxSTR. The plate table and its heading use this stage.
                        Dim EncGofSelectedStage As Integer = sect.Anchors3(1).MyRes.iSTmaxSTR

                        sect.Anchors3(1).MyPile.GenerateSummaryTable_IndividualPlates(outTable_z, sect,
                                                            EncGofSelectedStage, sect.Anchors3(1).MyRes)

                        If outTable_z IsNot Nothing Then

                            w = New Integer(outTable_z.GetUpperBound(1)) {}

                            For i = 0 To w.GetUpperBound(0)

                                w(i) = col30

                            Next

                            rpt.addSpace(21)
                            ' textLine is reused here for the plate table heading, replacing the
                            ' pile type text set above.
                            textLine = "Load Capacities of Helical Piles for "

                            If Not sect.Anchors3.Item(1).IsHelical Then

                                textLine = "Structural Capacities of Sheet Piles for "

                            End If

                            rpt.addLine(1, textLine & sect.Stages(EncGofSelectedStage).Name, UnitConversions.ValueFont)
                            rpt.addTable(1, w, outTable_z, borderSide, UnitConversions.LabelFont, defaultFontSize)

                        End If

                        ' A second plate table is added only when iSTmaxGEOtension is a different
                        ' stage from iSTmaxSTR, and only for helical piles, so the same stage is
                        ' never tabled twice.
                        If sect.Anchors3.Item(1).MyRes.iSTmaxGEOtension <> EncGofSelectedStage Then

                            ' Cleared so the Nothing check reflects this second generator call.
                            outTable_z = Nothing

                            EncGofSelectedStage = sect.Anchors3(1).MyRes.iSTmaxGEOtension

                            If sect.Anchors3.Item(1).IsHelical Then

                                sect.Anchors3.Item(1).MyPile.
                                GenerateSummaryTable_IndividualPlates(outTable_z,
                                 sect, EncGofSelectedStage, sect.Anchors3(1).MyRes)

                                If outTable_z IsNot Nothing Then

                                    w = New Integer(outTable_z.GetUpperBound(1)) {}

                                    For i = 0 To w.GetUpperBound(0)

                                        w(i) = col30

                                    Next

                                    rpt.addSpace(21)
                                    rpt.addLine(1, "Load Capacities of Screw Piles  for " _
                                                & sect.Stages(EncGofSelectedStage).Name, UnitConversions.ValueFont)
                                    rpt.addTable(1, w, outTable_z, borderSide, UnitConversions.LabelFont,
                                                defaultFontSize)


                                End If

                            End If

                        End If

                        ' Corrosion losses are reported only when the first anchor is helical.
                        If sect.Anchors3.Item(1).IsHelical Then

                            sect.Anchors3.Item(1).MyPile.GenerateSummaryCorrosionLosses(outTable_z, sect,
                                                                              sect.Anchors3(1).MyRes)

                            w = New Integer(outTable_z.GetUpperBound(1)) {}

                            For i = 0 To w.GetUpperBound(0)

                                w(i) = col45

                            Next

                            ' The last column is narrower than the rest: for 4 columns the widths
                            ' are 45, 45, 45, 41.
                            w(w.GetUpperBound(0)) = col41

                            rpt.addSpace(21)
                            rpt.addLine(1, "Corrosion Rate and Losses ", UnitConversions.ValueFont)
                            rpt.addTable(1, w, outTable_z, borderSide, TableFont, defaultFontSize)

                        End If

                    End If

                Else

                    ' For the other analysis mode, gathers the NonHelicalIndex of every layer of
                    ' every non-helical pile across all footings.
                    Dim numOfSC_Cases As New List(Of Integer)

                    For Each FT In sect.Footings

                        For Each pl In FT.Piles

                            If Not pl.Element.IsHelical Then

                                For Each pile_layer In pl.Element.MyPile.Li

                                    numOfSC_Cases.Add(pile_layer.NonHelicalIndex)

                                Next

                            End If

                        Next

                    Next

                    ' The subreport is added only when more than one index was collected. It shows
                    ' the first pile of the first footing, both read at index 1, and
                    ' ListRemoveDuplicates runs before it.
                    If numOfSC_Cases.Count > 1 Then

                        GeometryHelpers.ListRemoveDuplicates(numOfSC_Cases)

                        rpt.addSubreport(1, PileSectionData(sect.Footings(1).Piles.Item(1).Element.MyPile, False))


                    End If

                End If

                ' Uses And rather than AndAlso, so both operands are evaluated. The lateral tables
                ' and graphs belong to mode 1 only and again come from the first anchor's results.
                If sect.LateralAnalysisToBePerformed And sect.DeepFNDanalysisMode = 1 Then

                    outTable_z = Nothing
                    ' Cleared before the call; if the generator leaves it Nothing, GetUpperBound
                    ' throws and the report becomes Nothing.
                    sect.Anchors3(1).MyRes.GenerateLateralPY_ResultTable(outTable_z, sect)

                    w = New Integer(outTable_z.GetUpperBound(1)) {}

                    For i = 0 To w.GetUpperBound(0)

                        w(i) = col38

                    Next

                    rpt.addSpace(21)
                    rpt.addLine(1, "Summary of Pile Analyses for Pile Lateral Analysis", UnitConversions.ValueFont)
                    rpt.addTable(1, w, outTable_z, borderSide, UnitConversions.LabelFont, defaultFontSize)

                    If sect.PushOverLateralAnalysisToBePerformed Then

                        ' The bitmaps are 316 by 713 pixels, and each chart control is 668 pixels
                        ' high. The charts are copied in at offset (1, 1) onto a white background.
                        Dim height As Integer = 604 + 41 + 68
                        Dim width As Integer = 316

                        Dim bmp As New Bitmap(width, height)
                        Dim g_ As Graphics = Graphics.FromImage(bmp)

                        Dim cc As New correlationControl.CorrelationValuePicker
                        cc.Height = height - 45
                        cc.Width = width

                        cc.GraphTitle = "PxY Curve for All Stages"
                        cc.GraphControl.GraphPane.Border.IsVisible = True

                        ' The True argument produces the first chart pair (titled PxY and PxM).
                        ' The later calls pass False for the pair titled MxY and MxM.
                        sect.Anchors3(1).MyRes.UpdateCorrelationControlPYlateralAllStages(cc, True)

                        Dim bmp_ As Image = cc.GraphControl.GetImage
                        g_.Clear(Color.White)
                        g_.DrawImage(bmp_, 1, 1)

                        rpt.addImage(1, bmp)

                        Dim bmp2 As New Bitmap(width, height)
                        Dim g_2 As Graphics = Graphics.FromImage(bmp2)

                        Dim cc1 As New correlationControl.CorrelationValuePicker
                        cc1.GraphTitle = "PxM Curve for All Stages"
                        cc1.Height = height - 45
                        cc1.Width = width
                        cc1.GraphControl.GraphPane.Border.IsVisible = True
                        cc1.GraphControl.GraphPane.Border.IsVisible = True

                        sect.Anchors3(1).MyRes.UpdateCorrelationControlPMlateralAllStages(cc1, True)

                        Dim bmp2_ As Image = cc1.GraphControl.GetImage
                        g_2.Clear(Color.White)
                        g_2.DrawImage(bmp2_, 1, 1)

                        rpt.addImage(1, bmp2)

                        ' The second pair reuses the same controls, bitmaps and graphics objects.
                        ' Each image is cleared to white and redrawn before the bitmap is added
                        ' again.
                        cc.GraphTitle = "MxY Curve for All Stages"
                        cc.GraphControl.GraphPane.Border.IsVisible = True

                        sect.Anchors3(1).MyRes.UpdateCorrelationControlPYlateralAllStages(cc, False)

                        bmp_ = cc.GraphControl.GetImage
                        g_.Clear(Color.White)
                        g_.DrawImage(bmp_, 1, 1)

                        rpt.addImage(1, bmp)

                        cc1.GraphTitle = "MxM Curve for All Stages"
                        cc1.Height = height - 45
                        cc1.Width = width
                        cc1.GraphControl.GraphPane.Border.IsVisible = True
                        cc1.GraphControl.GraphPane.Border.IsVisible = True

                        sect.Anchors3(1).MyRes.UpdateCorrelationControlPMlateralAllStages(cc1, False)

                        bmp2_ = cc1.GraphControl.GetImage
                        g_2.Clear(Color.White)
                        g_2.DrawImage(bmp2_, 1, 1)

                        rpt.addImage(1, bmp2)

                    End If

                End If

                ' Reached only when every step above succeeded.
                Return rpt.getReport

            Catch ex As Exception
                ' Callers must handle Nothing, because any exception in building the report ends
                ' up here.
                Return Nothing
            End Try


        End Function

    End Class

End Module
