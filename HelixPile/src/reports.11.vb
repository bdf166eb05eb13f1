' Builds DevExpress report sections for one design section of a pile project: stage sketches with
' a capacity-versus-depth table, stage sketches with settlement (P-y) tables, and the stage
' assumptions tables. Each builder takes a design-section index, writes a titled, underlined
' heading and an intro text block through an XtraReportBuilder, adds string grids whose row 0
' holds column headers, and returns the finished report. Any exception makes a builder return
' Nothing. The sketch builders draw each stage into its own bitmap with
' MOD_DesignSection.UpdateExcavationStages. Before each drawing they save the module-level display
' flags in ModMain and MOD_Helical, force a fixed set for the print sketch, and write the saved
' values back afterwards so the on-screen settings are kept.
Option Strict Off
Option Explicit On

Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module Reports
    Partial Public Class SubReport

        ''' <summary>
        ''' Builds the stage-sketch section for the design section at dsIndex. It adds an optional
        ''' capacity-versus-depth table, taken from the first anchor's results, followed by one
        ''' sketch for each stage marked IncludeInReport. A dsIndex outside DesignSections or an
        ''' empty Anchors3 throws, and the Catch turns that into Nothing.
        ''' </summary>
        Public Shared Function stageSketchesWithDepthAnalysis(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport

            Dim rb As New XtraReportBuilder()

            Try

                ' loop stages of current ds and add sketches and text
                Dim ds As SummaryTableBuilder.DesignSection = MOD_3D_Project.DesignSections(dsIndex)
                Dim ub As Integer = ds.Stages.Count - 1
                Dim controllingFilename As String = MyProjectFilename
                ' Long paths keep their first 5 and last 60 characters joined by "..". For
                ' example, a 100-character filename becomes 5 + 2 + 60 = 67 characters.
                If controllingFilename.Length > 60 Then controllingFilename = MyProjectFilename.Substring(0, 5) & ".." & MyProjectFilename.Substring(controllingFilename.Length - 60)

                ' The bottom border with width 2 underlines the section title. The same heading
                ' pattern is used by every builder here.
                With rb.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("StageSketch", "title"), SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                End With
                rb.addSpace(5)
                rb.addLines(0, ReportContent.getBlock("StageSketch", "text"), SECTION_TEXT_FONT)

                ' VB array declarations give the upper bound, so ST_width has indices 0 to 3. The
                ' table below uses widths of 120 each.
                Dim ST_width(3) As Integer
                Dim ST_data(,) As String
                ' Whether the table appears depends only on the first stage's PerformDepthAnalysis
                ' flag, not on the stage being sketched.
                If MOD_3D_Project.DesignSections(dsIndex).Stages(0).GeneralInfo.PerformDepthAnalysis Then
                    ST_width(0) = 120
                    ST_width(1) = 120
                    ST_width(2) = 120
                    ' The grid is indexed (column, row): column 0 is depth, 1 is compression and 2
                    ' is tension. Row 0 holds the headers. For example, 5 depth points (upper
                    ' bound 4) give a 3 x 6 grid with values in rows 1 to 5.
                    ST_data = New String(2, MOD_3D_Project.DesignSections(dsIndex).Anchors3(0).MyRes.Zdepth.GetUpperBound(0) + 1) {}
                    ST_data(0, 0) = "Depth (" & MOD_3D_Project.GeneralInfo.UnitL & ")"
                    ST_data(1, 0) = "Compression capacity (" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                    ST_data(2, 0) = "Tension capacity (" & MOD_3D_Project.GeneralInfo.UnitF & ")"

                    For i As Integer = 0 To MOD_3D_Project.DesignSections(dsIndex).Anchors3(0).MyRes.Zdepth.GetUpperBound(0)
                        ' Depth is rounded to 3 decimals, while both capacities use the project's
                        ' RoundF decimals. FdepthCOMP and FdepthTEN are read at the same index as
                        ' Zdepth, so they must be at least as long.
                        ST_data(0, i + 1) = CStr(Math.Round(MOD_3D_Project.DesignSections(dsIndex).Anchors3(0).MyRes.Zdepth(i), 3))
                        ST_data(1, i + 1) = CStr(Math.Round(MOD_3D_Project.DesignSections(dsIndex).Anchors3(0).MyRes.FdepthCOMP(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF))
                        ST_data(2, i + 1) = CStr(Math.Round(MOD_3D_Project.DesignSections(dsIndex).Anchors3(0).MyRes.FdepthTEN(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF))
                    Next

                    ' The table uses the widths, the header-first grid and borders on all sides.
                    rb.addTable(0, "Table: Min. capacity vs. depth", ST_width, ST_data, BorderSide.All, SECTION_TEXT_FONT, 2, True)
                End If

                ' Each pass sketches one stage, and i is also passed to the drawing call as the
                ' stage index.
                For i As Integer = 0 To ub
                    ' NOTE: important to generate the stages here - otherwise only the last stage in the ds will be displayed in the sketch!
                    If Not ds.Stages(i).IncludeInReport Then Continue For

                    ' Each stage gets a fresh 622 x 745 bitmap cleared to white, so no earlier
                    ' stage's drawing carries over.
                    Dim bmp As New Bitmap(622, 745)
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)

                    ' These locals capture every display flag the drawing may depend on, so the
                    ' user's settings can be restored once the print sketch is done.
                    Dim Show_Soil_CF As Boolean = ModMain.Show_Soil_CF
                    Dim Show_XY As Boolean = ModMain.Show_XY
                    Dim Show_MinMax As Boolean = ModMain.Show_MinMax
                    Dim Show_Envelopes As Boolean = ModMain.Show_Envelopes
                    Dim Show_AnalysisSummary As Boolean = ModMain.Show_AnalysisSummary
                    Dim Show_Dimensions As Boolean = ModMain.Show_Dimensions
                    Dim Show_ToeFS As Boolean = ModMain.Show_ToeFS
                    Dim Show_Assumptions As Boolean = ModMain.Show_Assumptions
                    Dim Show_WaterElevations As Boolean = ModMain.Show_WaterElevations
                    Dim Show_GlobalEnvelopes As Boolean = ModMain.Show_GlobalEnvelopes
                    Dim Show_Ratio_Combined As Boolean = ModMain.Show_Ratio_Combined
                    Dim Show_Ratio_Moment As Boolean = ModMain.Show_Ratio_Moment
                    Dim Show_Ratio_Shear As Boolean = ModMain.Show_Ratio_Shear
                    Dim Auto_SoilKP As Boolean = ModMain.Auto_SoilKP
                    Dim Auto_SoilKP_Caquot As Boolean = ModMain.Auto_SoilKP_Caquot
                    Dim Show_InfoOnSide As Boolean = ModMain.Show_InfoOnSide
                    Dim Show_InfoOnSideInPrint As Boolean = ModMain.Show_InfoOnSideInPrint
                    Dim Show_WallRatiosAsDiagrams As Boolean = ModMain.Show_WallRatiosAsDiagrams
                    Dim ShowAxes As Boolean = ModMain.ShowAxes
                    Dim ShowGrid As Boolean = ModMain.ShowGrid
                    Dim Show_ResultControling As Boolean = MOD_Helical.Show_ResultControling
                    Dim Show_ResultCylinder As Boolean = MOD_Helical.Show_ResultCylinder
                    Dim Show_ResultPlates As Boolean = MOD_Helical.Show_ResultPlates
                    Dim Show_ResultTension As Boolean = MOD_Helical.Show_ResultTension
                    Dim DrawDepthResults As Boolean = ModMain.DrawMyResults(28)

                    ' For the print sketch, slot 28 of DrawMyResults, min/max and dimensions are
                    ' switched on. Axes, grid, side info, envelopes, ratios and the other overlays
                    ' are switched off.
                    ModMain.DrawMyResults(28) = True
                    ModMain.Show_XY = False
                    ModMain.Show_MinMax = True
                    ModMain.Show_Envelopes = False
                    ModMain.Show_AnalysisSummary = False
                    ModMain.Show_Dimensions = True
                    ModMain.Show_ToeFS = False
                    ModMain.Show_Assumptions = False
                    ModMain.Show_WaterElevations = False
                    ModMain.Show_GlobalEnvelopes = False
                    ModMain.Show_Ratio_Combined = False
                    ModMain.Show_Ratio_Moment = False
                    ModMain.Show_Ratio_Shear = False
                    ModMain.Auto_SoilKP = False
                    ModMain.Auto_SoilKP_Caquot = False
                    ModMain.Show_InfoOnSide = False
                    ModMain.Show_InfoOnSideInPrint = False
                    ModMain.Show_WallRatiosAsDiagrams = False
                    ModMain.ShowAxes = False
                    ModMain.ShowGrid = False

                    ' Draws stage i into g at size 560 x 775, with the origin moved from
                    ' XoGen/ZoGen by -30 and -50. It passes the modified DrawMyResults array.
                    ' Show_InfoOnSide is False at this point because of the assignment above.
                    MOD_DesignSection.UpdateExcavationStages(ds, g, 560, 775, ds.Stages(i), ds.Geometry, ds.GroundProfile, i, ModMain.XoGen - 30, ModMain.ZoGen - 50, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, False, 0, 0)

                    ' Writes the saved values back right after drawing. This happens before the
                    ' image is added, so later code sees the user's settings again.
                    ModMain.Show_XY = Show_XY
                    ModMain.Show_MinMax = Show_MinMax
                    ModMain.Show_Envelopes = Show_Envelopes
                    ModMain.Show_AnalysisSummary = Show_AnalysisSummary
                    ModMain.Show_Dimensions = Show_Dimensions
                    ModMain.Show_ToeFS = Show_ToeFS
                    ModMain.Show_Assumptions = Show_Assumptions
                    ModMain.Show_WaterElevations = Show_WaterElevations
                    ModMain.Show_GlobalEnvelopes = Show_GlobalEnvelopes
                    ModMain.Show_Ratio_Combined = Show_Ratio_Combined
                    ModMain.Show_Ratio_Moment = Show_Ratio_Moment
                    ModMain.Show_Ratio_Shear = Show_Ratio_Shear
                    ModMain.Auto_SoilKP = Auto_SoilKP
                    ModMain.Auto_SoilKP_Caquot = Auto_SoilKP_Caquot
                    ModMain.Show_InfoOnSide = Show_InfoOnSide
                    ModMain.Show_InfoOnSideInPrint = Show_InfoOnSideInPrint
                    ModMain.Show_WallRatiosAsDiagrams = Show_WallRatiosAsDiagrams
                    ModMain.ShowAxes = ShowAxes
                    ModMain.ShowGrid = ShowGrid

                    ' With useInfoRectInSketches set, Utils.insertInfoRectangle adds a label to
                    ' the sketch. The label holds "DS: <index>, <stage name>", engineer, company,
                    ' the shortened filename, today's date and the StageSketch logo.
                    If useInfoRectInSketches Then
                        rb.addImage(0, Utils.insertInfoRectangle(bmp, "DS: " & dsIndex & ", " & MOD_3D_Project.DesignSections(dsIndex).Stages(i).Name, _
                                                           MOD_3D_Project.Project3D.GeneralInfo.Engineer, MOD_3D_Project.Project3D.GeneralInfo.Company, Utils.infoRectOwner, Utils.infoRectVersion, _
                                                           controllingFilename, Date.Now.ToShortDateString, ReportContent.getImage("StageSketch", "logo")))
                    Else
                        rb.addImage(0, bmp)
                    End If

                    rb.addSpace(SECTION_TITLE_LEFT)

                    ' The MOD_Helical flags and slot 28 get their captured values back only after
                    ' the image has been added to the report.
                    MOD_Helical.Show_ResultControling = Show_ResultControling
                    MOD_Helical.Show_ResultCylinder = Show_ResultCylinder
                    MOD_Helical.Show_ResultPlates = Show_ResultPlates
                    MOD_Helical.Show_ResultTension = Show_ResultTension
                    ModMain.DrawMyResults(28) = DrawDepthResults

                Next

                ' The report holds the heading, the optional table and one image for each included
                ' stage.
                Return rb.getReport

            Catch ex As Exception
                ' Any failure, including a bad index or a missing result array, gives Nothing
                ' instead of a partial report.
                Return Nothing
            End Try

        End Function

        ' Settlement Analysis
        Public Shared Function stageSketchesWithSettlementAnalysis(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport

            ' These are declared outside the Try, so the whole body, including the availability
            ' check, is covered by the Catch.
            Dim rb As New XtraReportBuilder()
            Dim ds As SummaryTableBuilder.DesignSection
            Dim ub As Integer
            ' The flag starts False and is only ever set to True.
            Dim haveSettlementAnalysis As Boolean

            Try

                ' loop stages of current ds and add sketches and text
                ds = MOD_3D_Project.DesignSections(dsIndex)
                ub = ds.Stages.Count - 1
                For i2 As Integer = 0 To ub
                    ' Each pass reads the first stage's GeneralInfo.PerformDepthAnalysis, so the
                    ' flag ends True exactly when that flag is set.
                    If MOD_3D_Project.DesignSections(dsIndex).Stages(0).GeneralInfo.PerformDepthAnalysis Then haveSettlementAnalysis = True
                Next
                ' The bare exception is caught below and the method returns Nothing. In that case
                ' no heading or text is emitted either.
                If Not haveSettlementAnalysis Then Throw New Exception
                Dim controllingFilename As String = MyProjectFilename
                If controllingFilename.Length > 60 Then controllingFilename = MyProjectFilename.Substring(0, 5) & ".." & MyProjectFilename.Substring(controllingFilename.Length - 60)

                With rb.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("StageSketch", "title"), SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                End With
                rb.addSpace(5)
                rb.addLines(0, ReportContent.getBlock("StageSketch", "text"), SECTION_TEXT_FONT)

                ' A stage is reported only when it is both IncludeInReport and
                ' PerformSettlementAnalysis. Others are skipped before any table or drawing.
                For i As Integer = 0 To ub
                    ' NOTE: important to generate the stages here - otherwise only the last stage in the ds will be displayed in the sketch!

                    If Not (ds.Stages(i).IncludeInReport And ds.Stages(i).GeneralInfo.PerformSettlementAnalysis) Then Continue For

                    Dim ST_width(1) As Integer
                    ST_width(0) = 200
                    ST_width(1) = 200
                    ' The grid is indexed (column, row), with column 0 for load P and column 1 for
                    ' settlement y, and row 0 for headers. PYresponse is indexed by stage, so it
                    ' needs an entry for every reported stage. For example, 10 y points give a 2 x
                    ' 11 grid.
                    Dim ST_data(1, MOD_3D_Project.DesignSections(dsIndex).Anchors3(0).MyRes.PYresponse(i).y.GetUpperBound(0) + 1) As String
                    ST_data(0, 0) = "Axial load P (" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                    ST_data(1, 0) = "Pile settlement y (" & MOD_3D_Project.GeneralInfo.UnitD & ")"

                    For i2 As Integer = 0 To MOD_3D_Project.DesignSections(dsIndex).Anchors3(0).MyRes.PYresponse(i).y.GetUpperBound(0)
                        ' P is rounded to RoundF decimals and y to 3 decimals. P is read at each
                        ' index of y, so P must have at least as many points.
                        ST_data(0, i2 + 1) = CStr(Math.Round(MOD_3D_Project.DesignSections(dsIndex).Anchors3(0).MyRes.PYresponse(i).P(i2), MOD_3D_Project.Project3D.GeneralInfo.RoundF))
                        ST_data(1, i2 + 1) = CStr(Math.Round(MOD_3D_Project.DesignSections(dsIndex).Anchors3(0).MyRes.PYresponse(i).y(i2), 3))
                    Next

                    ' The caption shows the zero-based stage index, so the first stage reads
                    ' "stage 0".
                    rb.addTable(0, "Table: Estimated P-y pile response stage " & i, ST_width, ST_data, BorderSide.All, SECTION_TEXT_FONT, 2, True)

                    Dim bmp As New Bitmap(622, 745)
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)

                    Dim Show_Soil_CF As Boolean = ModMain.Show_Soil_CF
                    Dim Show_XY As Boolean = ModMain.Show_XY
                    Dim Show_MinMax As Boolean = ModMain.Show_MinMax
                    Dim Show_Envelopes As Boolean = ModMain.Show_Envelopes
                    Dim Show_AnalysisSummary As Boolean = ModMain.Show_AnalysisSummary
                    Dim Show_Dimensions As Boolean = ModMain.Show_Dimensions
                    Dim Show_ToeFS As Boolean = ModMain.Show_ToeFS
                    Dim Show_Assumptions As Boolean = ModMain.Show_Assumptions
                    Dim Show_WaterElevations As Boolean = ModMain.Show_WaterElevations
                    Dim Show_GlobalEnvelopes As Boolean = ModMain.Show_GlobalEnvelopes
                    Dim Show_Ratio_Combined As Boolean = ModMain.Show_Ratio_Combined
                    Dim Show_Ratio_Moment As Boolean = ModMain.Show_Ratio_Moment
                    Dim Show_Ratio_Shear As Boolean = ModMain.Show_Ratio_Shear
                    Dim Auto_SoilKP As Boolean = ModMain.Auto_SoilKP
                    Dim Auto_SoilKP_Caquot As Boolean = ModMain.Auto_SoilKP_Caquot
                    Dim Show_InfoOnSide As Boolean = ModMain.Show_InfoOnSide
                    Dim Show_InfoOnSideInPrint As Boolean = ModMain.Show_InfoOnSideInPrint
                    Dim Show_WallRatiosAsDiagrams As Boolean = ModMain.Show_WallRatiosAsDiagrams
                    Dim ShowAxes As Boolean = ModMain.ShowAxes
                    Dim ShowGrid As Boolean = ModMain.ShowGrid
                    Dim Show_ResultControling As Boolean = MOD_Helical.Show_ResultControling
                    Dim Show_ResultCylinder As Boolean = MOD_Helical.Show_ResultCylinder
                    Dim Show_ResultPlates As Boolean = MOD_Helical.Show_ResultPlates
                    Dim Show_ResultTension As Boolean = MOD_Helical.Show_ResultTension
                    Dim DrawDepthResults As Boolean = ModMain.DrawMyResults(28)
                    ' The slot of DrawMyResults indexed by SECTION_TITLE_LEFT is saved as well,
                    ' because this sketch changes it.
                    Dim DrawSettlementResults As Boolean = ModMain.DrawMyResults(SECTION_TITLE_LEFT)

                    ' This is the reverse of the depth sketch: the SECTION_TITLE_LEFT slot is
                    ' switched on and slot 28 off. The remaining flags are set exactly as in the
                    ' depth sketch.
                    ModMain.DrawMyResults(SECTION_TITLE_LEFT) = True
                    ModMain.DrawMyResults(28) = False
                    ModMain.Show_XY = False
                    ModMain.Show_MinMax = True
                    ModMain.Show_Envelopes = False
                    ModMain.Show_AnalysisSummary = False
                    ModMain.Show_Dimensions = True
                    ModMain.Show_ToeFS = False
                    ModMain.Show_Assumptions = False
                    ModMain.Show_WaterElevations = False
                    ModMain.Show_GlobalEnvelopes = False
                    ModMain.Show_Ratio_Combined = False
                    ModMain.Show_Ratio_Moment = False
                    ModMain.Show_Ratio_Shear = False
                    ModMain.Auto_SoilKP = False
                    ModMain.Auto_SoilKP_Caquot = False
                    ModMain.Show_InfoOnSide = False
                    ModMain.Show_InfoOnSideInPrint = False
                    ModMain.Show_WallRatiosAsDiagrams = False
                    ModMain.ShowAxes = False
                    ModMain.ShowGrid = False

                    ' This is the same drawing call as the depth sketch, at the same size and
                    ' origin, for stage i.
                    MOD_DesignSection.UpdateExcavationStages(ds, g, 560, 775, ds.Stages(i), ds.Geometry, ds.GroundProfile, i, ModMain.XoGen - 30, ModMain.ZoGen - 50, ModMain.Show_InfoOnSide, False, True, ModMain.DrawMyResults, dsIndex, False, False, 0, 0)

                    ' Restores the ModMain flags saved before drawing, in the same order as the
                    ' depth builder.
                    ModMain.Show_XY = Show_XY
                    ModMain.Show_MinMax = Show_MinMax
                    ModMain.Show_Envelopes = Show_Envelopes
                    ModMain.Show_AnalysisSummary = Show_AnalysisSummary
                    ModMain.Show_Dimensions = Show_Dimensions
                    ModMain.Show_ToeFS = Show_ToeFS
                    ModMain.Show_Assumptions = Show_Assumptions
                    ModMain.Show_WaterElevations = Show_WaterElevations
                    ModMain.Show_GlobalEnvelopes = Show_GlobalEnvelopes
                    ModMain.Show_Ratio_Combined = Show_Ratio_Combined
                    ModMain.Show_Ratio_Moment = Show_Ratio_Moment
                    ModMain.Show_Ratio_Shear = Show_Ratio_Shear
                    ModMain.Auto_SoilKP = Auto_SoilKP
                    ModMain.Auto_SoilKP_Caquot = Auto_SoilKP_Caquot
                    ModMain.Show_InfoOnSide = Show_InfoOnSide
                    ModMain.Show_InfoOnSideInPrint = Show_InfoOnSideInPrint
                    ModMain.Show_WallRatiosAsDiagrams = Show_WallRatiosAsDiagrams
                    ModMain.ShowAxes = ShowAxes
                    ModMain.ShowGrid = ShowGrid

                    If useInfoRectInSketches Then
                        rb.addImage(0, Utils.insertInfoRectangle(bmp, "DS: " & dsIndex & ", " & MOD_3D_Project.DesignSections(dsIndex).Stages(i).Name, _
                                                           MOD_3D_Project.Project3D.GeneralInfo.Engineer, MOD_3D_Project.Project3D.GeneralInfo.Company, Utils.infoRectOwner, Utils.infoRectVersion, _
                                                           controllingFilename, Date.Now.ToShortDateString, ReportContent.getImage("StageSketch", "logo")))
                    Else
                        rb.addImage(0, bmp)
                    End If

                    ' Spacing after each sketch separates it from the next stage's table.
                    rb.addSpace(SECTION_TITLE_LEFT)

                    ' Both DrawMyResults slots and the MOD_Helical flags get their captured values
                    ' back after the image is added.
                    MOD_Helical.Show_ResultControling = Show_ResultControling
                    MOD_Helical.Show_ResultCylinder = Show_ResultCylinder
                    MOD_Helical.Show_ResultPlates = Show_ResultPlates
                    MOD_Helical.Show_ResultTension = Show_ResultTension
                    ModMain.DrawMyResults(28) = DrawDepthResults
                    ModMain.DrawMyResults(SECTION_TITLE_LEFT) = DrawSettlementResults

                Next

                ' The report holds the heading and a table plus image for each stage that
                ' qualified.
                Return rb.getReport

            Catch ex As Exception
                ' Nothing is returned both for real failures and for the deliberate throw when the
                ' analysis flag is off.
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Builds the stage assumptions section on a new page: a heading, intro text, then two
        ''' tables filled by the design section's own generators. It returns Nothing if any step
        ''' throws.
        ''' </summary>
        Public Shared Function stageAssumptions(ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport

            Dim rb As New XtraReportBuilder()
            Dim s As SummaryTableBuilder.DesignSection
            ' data starts as Nothing and is filled by each generator call before it is read.
            Dim data(,) As String = Nothing

            Try

                ' The page break comes first, so the heading always opens a new page.
                rb.addPageBreak()

                With rb.addLine(SECTION_TITLE_LEFT, 600, "Stage assumptions for pile analysis", SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                End With

                rb.addSpace(5)
                rb.addLines(0, ReportContent.getBlock("StageAssumptions", "text"), SECTION_TEXT_FONT)

                s = MOD_3D_Project.DesignSections(dsIndex)

                ' The subheading text comes from lstr(378) and is indented 16 units.
                rb.addLine(16, lstr(378), TABLE_TITLE_FONT)
                ' The generator fills data, and its first dimension sets the number of columns and
                ' width entries.
                s.GenerateHelicalAnalysisAssumptionsTable(data)
                ' The first dimension of data is the column index, so width gets one entry per
                ' column.
                Dim width(data.GetUpperBound(0)) As Integer
                For i As Integer = 1 To width.GetUpperBound(0)
                    width(i) = 70
                Next
                ' The first column is 80 wide and the last 100, with 70 in between. For example, 5
                ' columns give 80, 70, 70, 70, 100.
                width(0) = 80
                width(width.GetUpperBound(0)) = 100
                rb.addTable(0, "Table: Pile main analysis assumptions", width, data, BorderSide.All, SECTION_TEXT_FONT, 2, True)
                rb.addSpace(10)

                ' The second generator overwrites data. The first table has already been added, so
                ' the reuse does not affect it.
                s.GenerateHelicalAnalysisAssumptionsTable_EffectiveStressMethod(data)
                Dim width2(data.GetUpperBound(0)) As Integer
                For i As Integer = 1 To width2.GetUpperBound(0)
                    width2(i) = 70
                Next
                width2(0) = 100
                ' Column 0 and column 3 are 100 wide and the rest 70. The grid must have at least
                ' four columns; with fewer, this index throws and the whole section comes back as
                ' Nothing.
                width2(3) = 100
                rb.addTable(0, "Table: Pile shaft friction effective stress method assumptions", width2, data, BorderSide.All, SECTION_TEXT_FONT, 2, True)

                Return rb.getReport

            Catch ex As Exception
                ' Any failure in either generator or table drops the entire assumptions section.
                Return Nothing
            End Try

        End Function

    End Class
End Module
