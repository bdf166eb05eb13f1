' Builds DevExpress report sections for one design section of a pile group, looked up by index in
' CountryLookup.DesignSections: a stage summary in table form, side-view diagrams of lateral pile
' results, and plan contour images of cap movement, settlement, shear and moment. Each builder
' starts a fresh XtraReportBuilder with a page break and an underlined title. It then walks the
' section's footings and their stages, renders tables or bitmaps through each footing's own
' generate and draw methods, and returns the finished report from getReport. The combining
' functions place two such reports in one as subreports. The per-section builders return Nothing
' when the section has no footings, and every function returns Nothing if any step throws.
Option Explicit On
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Partial Module Reports
    Partial Public Class SubReport


        ''' <summary>
        ''' Builds, for each footing in the section, its stage table split into two tables plus its
        ''' pile critical-reaction table, all in one report. dsIndex is only read, never assigned.
        ''' </summary>
        Public Shared Function PileGroupStageSummaryResults(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim ds As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(dsIndex)
                ' An empty footing list gives Nothing instead of a report holding only a title, so
                ' callers must handle Nothing as well as a report.
                If ds.Footings.Count = 0 Then Return Nothing
                Dim PageBuilder As New XtraReportBuilder()
                PageBuilder.addPageBreak()
                ' addLine returns the control it added. The With block gives it a bottom border of
                ' width 2 and a width of 600, the same title styling every builder here uses.
                With PageBuilder.addLine(SECTION_TITLE_LEFT, "PILE CAP STAGE RESULTS: " & ds.Name, SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                    .Width = 600
                End With
                For Each ftg As FootingModule.Footing In ds.Footings
                    ' Write stage results without column result (use same procedure as pile cap resutls)
                    Dim Table(,) As String = ftg.RES.GenerateStageSummary(True, ds.ProjectInfo, True)
                    PageBuilder.addLine(0, "Pile cap: " & ftg.Name & " Stage Results:", SECTION_TEXT_FONT)
                    ' The first dimension of the table is used as columns, with one width per
                    ' index, and the second as rows. So lastRow is really the last column index
                    ' and MaxRows the last row index.
                    Dim lastRow As Integer = Table.GetUpperBound(0)
                    Dim MaxRows As Integer = Table.GetUpperBound(1)
                    Dim ColWidth(10) As Integer

                    'Table 1, max 11 columns
                    Dim SubTable1(10, MaxRows) As String
                    ' Copies column indices 0 to 10 into the first table. The summary must have at
                    ' least 11 entries in its first dimension; with fewer, Table(r, c) throws and
                    ' the Catch returns Nothing for the whole report.
                    For r As Integer = 0 To 10
                        ColWidth(r) = 80
                        For c As Integer = 0 To MaxRows
                            SubTable1(r, c) = Table(r, c)
                        Next
                    Next
                    ' The first table is printed with TABLE_FONT and 2 as the sixth argument,
                    ' while the critical table below uses SECTION_TEXT_FONT and 1.
                    PageBuilder.addTable(0, ColWidth, SubTable1, BorderSide.All, TABLE_FONT, 2, True)

                    'Table 2, rows >11
                    ReDim ColWidth(lastRow - 10)
                    Dim SubTable2(lastRow - 10, MaxRows) As String
                    ' The second table takes indices 10 to lastRow shifted down by 10. For
                    ' example, lastRow = 15 gives six entries, Table(10) to Table(15).
                    For r As Integer = 0 To lastRow - 10
                        ColWidth(r) = 80
                        For c As Integer = 0 To MaxRows
                            SubTable2(r, c) = Table(r + 10, c)
                        Next
                    Next
                    ' Overwrites entry 0 with the label column Table(0), so the second table
                    ' repeats the row labels. Entry 0 held Table(10), which was already printed as
                    ' the last column of the first table. For lastRow = 15 the result is Table(0)
                    ' followed by Table(11) to Table(15); for lastRow = 10 it holds only the
                    ' labels.
                    For c As Integer = 0 To MaxRows
                        SubTable2(0, c) = Table(0, c)
                    Next
                    PageBuilder.addTable(0, ColWidth, SubTable2, BorderSide.All, TABLE_FONT, 2, True)

                    ' Print critical locations tables (pile cap critical reactions)
                    Table = ftg.GeneratePileCriticalSummary(ds.ProjectInfo)
                    lastRow = Table.GetUpperBound(0)
                    ' ColWidth is resized to the critical table's own first dimension, with every
                    ' entry again 80 wide. This table is printed whole, without splitting.
                    ReDim ColWidth(lastRow)
                    For r As Integer = 0 To lastRow
                        ColWidth(r) = 80
                    Next
                    PageBuilder.addTable(0, ColWidth, Table, BorderSide.All, SECTION_TEXT_FONT, 1, True)
                Next
                ' getReport runs once, after all footings are appended, so one report carries
                ' every footing's tables in footing order.
                Return PageBuilder.getReport
            Catch ex As Exception : Return Nothing : End Try
        End Function

        ''' <summary>
        ''' Draws side-view diagrams for each pile row y of each footing, in every stage flagged
        ''' IncludeInReport; unlike the contour builders it does not also check ftg.IsActive. Each y
        ''' gives three pages of two 720 by 350 images. The first page shows moments and
        ''' displacements with the last DrawReportSideView argument False, the second the same with
        ''' True, and the third shears with False and then True.
        ''' </summary>
        Public Shared Function PileGroupLateralPileResultGraphs(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim ds As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(dsIndex)
                If ds.Footings.Count = 0 Then Return Nothing
                Dim PageBuilder As New XtraReportBuilder()
                Dim y As Double
                Dim ImageWidth, ImageHeight As Integer

                PageBuilder.addPageBreak()

                With PageBuilder.addLine(SECTION_TITLE_LEFT, "PILE CAP- LATERAL PILE DIAGRAMS: " & ds.Name, SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                    .Width = 600
                End With
                ImageWidth = 720
                ImageHeight = 350
                Dim LoadCase As Boolean()
                ' LoadCase gets one flag per index of DrawMyResults. Its upper bound must be at
                ' least 26, or the flag writes below throw and the Catch returns Nothing.
                Dim j As Integer = DrawMyResults.GetUpperBound(0)
                For Each ftg As FootingModule.Footing In ds.Footings
                    Dim AllPilesY As New List(Of Double)
                    AllPilesY = ftg.ListOfPileY()
                    ' Footings whose ListOfPileY is empty are skipped and add nothing to the
                    ' report.
                    If AllPilesY.Count > 0 Then
                        ' ReDim without Preserve resets every flag to False for each footing.
                        ReDim LoadCase(j)
                        ' Stages are counted from the footing's IsActive array but looked up in
                        ' ds.Stages, so ds.Stages needs at least as many entries or the lookup
                        ' throws.
                        For iStage As Integer = 0 To ftg.IsActive.GetUpperBound(0)
                            If ds.Stages(iStage).IncludeInReport = True Then
                                ' y is the Double declared above, reused as the loop variable.
                                ' Each pile row gets its own captions and six images.
                                For Each y In AllPilesY
                                    PageBuilder.addLine(0, "Pile moments and displacements x-x, at y=" & Math.Round(y, 3) & ds.ProjectInfo.UnitL, SECTION_TEXT_FONT)
                                    ' Each image is a new white bitmap. Its Graphics is disposed
                                    ' right after drawing, while the bitmap itself is passed to
                                    ' the builder and not disposed here.
                                    Dim bmp As New Bitmap(ImageWidth, ImageHeight)                      'generate whole cap image
                                    Dim g As Graphics = Graphics.FromImage(bmp)
                                    g.Clear(Color.White)
                                    ' All six drawings share LoadCase, so flags are set before
                                    ' each call: first 26 and 8 on, then 8 off and 10 on. These
                                    ' lines also turn 26 back on after the shear step below turned
                                    ' it off, so every y starts from the same flags.
                                    LoadCase(26) = True
                                    LoadCase(8) = True
                                    LoadCase(10) = False
                                    ' Passes y - 0.2 and y + 0.2 as the limits for this row; for y
                                    ' = 3.0 they are 2.8 and 3.2.
                                    ftg.DrawReportSideView(iStage, g, ImageWidth, ImageHeight, y - 0.2, y + 0.2, ds, LoadCase, False)
                                    g.Dispose()
                                    PageBuilder.addImage(0, bmp)
                                    bmp = New Bitmap(ImageWidth, ImageHeight)                      'generate whole cap image
                                    g = Graphics.FromImage(bmp)
                                    g.Clear(Color.White)
                                    LoadCase(8) = False
                                    LoadCase(10) = True
                                    ftg.DrawReportSideView(iStage, g, ImageWidth, ImageHeight, y - 0.2, y + 0.2, ds, LoadCase, False)
                                    g.Dispose()
                                    PageBuilder.addImage(0, bmp)
                                    ' addSpace and then addPageBreak close each pair, so every
                                    ' pair of images ends with its own page break.
                                    PageBuilder.addSpace(10)
                                    PageBuilder.addPageBreak()

                                    bmp = New Bitmap(ImageWidth, ImageHeight)                      'generate whole cap image
                                    g = Graphics.FromImage(bmp)
                                    g.Clear(Color.White)
                                    PageBuilder.addLine(0, "Pile moments and displacements y-y, at y=" & Math.Round(y, 3) & ds.ProjectInfo.UnitL, SECTION_TEXT_FONT)
                                    ' Uses the same two flag settings as the first pair, this time
                                    ' drawn with the last argument True.
                                    LoadCase(8) = True
                                    LoadCase(10) = False
                                    ftg.DrawReportSideView(iStage, g, ImageWidth, ImageHeight, y - 0.2, y + 0.2, ds, LoadCase, True)
                                    g.Dispose()
                                    PageBuilder.addImage(0, bmp)
                                    bmp = New Bitmap(ImageWidth, ImageHeight)                      'generate whole cap image
                                    g = Graphics.FromImage(bmp)
                                    g.Clear(Color.White)
                                    LoadCase(8) = False
                                    LoadCase(10) = True
                                    ftg.DrawReportSideView(iStage, g, ImageWidth, ImageHeight, y - 0.2, y + 0.2, ds, LoadCase, True)
                                    g.Dispose()
                                    PageBuilder.addImage(0, bmp)
                                    PageBuilder.addSpace(10)
                                    PageBuilder.addPageBreak()

                                    bmp = New Bitmap(ImageWidth, ImageHeight)                      'generate whole cap image
                                    g = Graphics.FromImage(bmp)
                                    g.Clear(Color.White)
                                    PageBuilder.addLine(0, "Pile shears at x-x and y-y directions, at y=" & Math.Round(y, 3) & ds.ProjectInfo.UnitL, SECTION_TEXT_FONT)
                                    ' For the shear pair, flags 8, 10 and 26 are off and 9 is on.
                                    ' Both images use these flags, drawn with False and then True.
                                    LoadCase(8) = False
                                    LoadCase(10) = False
                                    LoadCase(9) = True
                                    LoadCase(26) = False
                                    ftg.DrawReportSideView(iStage, g, ImageWidth, ImageHeight, y - 0.2, y + 0.2, ds, LoadCase, False)
                                    g.Dispose()
                                    PageBuilder.addImage(0, bmp)
                                    bmp = New Bitmap(ImageWidth, ImageHeight)                      'generate whole cap image
                                    g = Graphics.FromImage(bmp)
                                    g.Clear(Color.White)
                                    ftg.DrawReportSideView(iStage, g, ImageWidth, ImageHeight, y - 0.2, y + 0.2, ds, LoadCase, True)
                                    g.Dispose()
                                    PageBuilder.addImage(0, bmp)
                                    PageBuilder.addSpace(10)
                                    PageBuilder.addPageBreak()
                                    ' Clears flag 9, because the setup for the next y touches only
                                    ' 8, 10 and 26 and would otherwise leave 9 on in the moment
                                    ' images.
                                    LoadCase(9) = False
                                Next
                            End If
                        Next
                    End If
                Next
                Return PageBuilder.getReport
            Catch ex As Exception : Return Nothing : End Try
        End Function

        ''' <summary>
        ''' Places the x and y lateral movement contour reports one after the other as subreports of
        ''' one report. It does not check for footings itself, so for an empty section it passes the
        ''' Nothing returned by both builders to addSubreport.
        ''' </summary>
        Public Shared Function PileGroupPileCapLateralContours(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim SectionBuilder As New XtraReportBuilder()
                SectionBuilder.addSubreport(0, PileGroupPileCapDXcontours(dsIndex))
                SectionBuilder.addSubreport(0, PileGroupPileCapDYcontours(dsIndex))
                Return SectionBuilder.getReport
            Catch ex As Exception : Return Nothing : End Try
        End Function
        ''' <summary>
        ''' Combines the x-x and y-y shear contour reports in the same way.
        ''' </summary>
        Public Shared Function PileGroupPileCapShearContours(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim SectionBuilder As New XtraReportBuilder()
                SectionBuilder.addSubreport(0, PileGroupPileCapShearVxxcontours(dsIndex))
                SectionBuilder.addSubreport(0, PileGroupPileCapShearVyycontours(dsIndex))
                Return SectionBuilder.getReport
            Catch ex As Exception : Return Nothing : End Try
        End Function

        ''' <summary>
        ''' Combines the x-x and y-y moment contour reports in the same way.
        ''' </summary>
        Public Shared Function PileGroupPileCapMomentContours(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim SectionBuilder As New XtraReportBuilder()
                SectionBuilder.addSubreport(0, PileGroupPileCapMxxcontours(dsIndex))
                SectionBuilder.addSubreport(0, PileGroupPileCapMyycontours(dsIndex))
                Return SectionBuilder.getReport
            Catch ex As Exception : Return Nothing : End Try
        End Function

        ''' <summary>
        ''' Adds one 622 by 600 plan image per footing and stage, for each stage flagged
        ''' IncludeInReport in which the footing is active. The six contour builders in this file
        ''' differ only in title, caption and the seventh DrawReportPlan argument: 1 here, 2 for dy,
        ''' 3 for settlement, 4 for shear x-x, 5 for shear y-y and 6 for moment x-x.
        ''' </summary>
        Public Shared Function PileGroupPileCapDXcontours(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim ds As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(dsIndex)
                If ds.Footings.Count = 0 Then Return Nothing
                Dim PageBuilder As New XtraReportBuilder()
                PageBuilder.addPageBreak()
                With PageBuilder.addLine(SECTION_TITLE_LEFT, "PILE CAP- LATERAL MOVEMENTS X-X DIRECTION, DESIGN SECTION: " & ds.Name, SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                    .Width = 600
                End With

                Dim j As Integer = DrawMyResults.GetUpperBound(0)
                For Each ftg As FootingModule.Footing In ds.Footings
                    For iStage As Integer = 0 To ftg.IsActive.GetUpperBound(0)
                        ' And does not short-circuit, so both ds.Stages(iStage) and
                        ' ftg.IsActive(iStage) are read on every pass. If ds.Stages is shorter
                        ' than IsActive, the read throws and the Catch returns Nothing.
                        If ds.Stages(iStage).IncludeInReport = True And ftg.IsActive(iStage) = True Then
                            PageBuilder.addLine(0, "Lateral cap dx contours pile cap:" & ftg.Name & ", stage: " & ds.Stages(iStage).Name, SECTION_TEXT_FONT)

                            ' The bitmap size and the width and height passed to DrawReportPlan
                            ' are both 622 by 600, so change them together.
                            Dim bmp As New Bitmap(622, 600)                      'generate whole cap image
                            Dim g As Graphics = Graphics.FromImage(bmp)
                            g.Clear(Color.White)
                            ftg.DrawReportPlan(0, g, 622, 600, ds, True, 1, 0)
                            g.Dispose()
                            PageBuilder.addImage(0, bmp)
                        End If
                    Next
                Next
                Return PageBuilder.getReport
            Catch ex As Exception : Return Nothing : End Try
        End Function

        ''' <summary>
        ''' Counterpart of the dx builder for dy, with the same filter, image size and title styling
        ''' and contour selector 2.
        ''' </summary>
        Public Shared Function PileGroupPileCapDYcontours(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim ds As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(dsIndex)
                If ds.Footings.Count = 0 Then Return Nothing
                Dim PageBuilder As New XtraReportBuilder()
                PageBuilder.addPageBreak()
                With PageBuilder.addLine(SECTION_TITLE_LEFT, "PILE CAP- LATERAL MOVEMENTS Y-Y DIRECTION, DESIGN SECTION: " & ds.Name, SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                    .Width = 600
                End With

                Dim j As Integer = DrawMyResults.GetUpperBound(0)
                For Each ftg As FootingModule.Footing In ds.Footings
                    For iStage As Integer = 0 To ftg.IsActive.GetUpperBound(0)
                        If ds.Stages(iStage).IncludeInReport = True And ftg.IsActive(iStage) = True Then

                            PageBuilder.addLine(0, "Lateral cap dy contours pile cap:" & ftg.Name & ", stage: " & ds.Stages(iStage).Name, SECTION_TEXT_FONT)

                            Dim bmp As New Bitmap(622, 600)                      'generate whole cap image
                            Dim g As Graphics = Graphics.FromImage(bmp)
                            g.Clear(Color.White)
                            ' Only the selector, 2, differs from the dx call.
                            ftg.DrawReportPlan(0, g, 622, 600, ds, True, 2, 0)
                            g.Dispose()
                            PageBuilder.addImage(0, bmp)
                        End If
                    Next
                Next
                Return PageBuilder.getReport
            Catch ex As Exception : Return Nothing : End Try
        End Function

        ''' <summary>
        ''' Settlement contour builder with selector 3. No combining function in this file includes
        ''' it, so callers use it on its own.
        ''' </summary>
        Public Shared Function PileGroupPileCapDZcontours(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim ds As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(dsIndex)
                If ds.Footings.Count = 0 Then Return Nothing
                Dim PageBuilder As New XtraReportBuilder()
                PageBuilder.addPageBreak()
                With PageBuilder.addLine(SECTION_TITLE_LEFT, "PILE CAP SETTLEMENT CONTOURS, DESIGN SECTION: " & ds.Name, SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                    .Width = 600
                End With

                Dim j As Integer = DrawMyResults.GetUpperBound(0)
                For Each ftg As FootingModule.Footing In ds.Footings
                    For iStage As Integer = 0 To ftg.IsActive.GetUpperBound(0)
                        If ds.Stages(iStage).IncludeInReport = True And ftg.IsActive(iStage) = True Then

                            PageBuilder.addLine(0, "Settlements pile cap:" & ftg.Name & ", stage: " & ds.Stages(iStage).Name, SECTION_TEXT_FONT)

                            Dim bmp As New Bitmap(622, 600)                      'generate whole cap image
                            Dim g As Graphics = Graphics.FromImage(bmp)
                            g.Clear(Color.White)
                            ' Selector 3 draws the settlement plan for this footing.
                            ftg.DrawReportPlan(0, g, 622, 600, ds, True, 3, 0)
                            g.Dispose()
                            PageBuilder.addImage(0, bmp)
                        End If
                    Next
                Next
                Return PageBuilder.getReport
            Catch ex As Exception : Return Nothing : End Try
        End Function
        ''' <summary>
        ''' Shear x-x contour builder with selector 4. PileGroupPileCapShearContours pairs it with
        ''' the y-y builder below.
        ''' </summary>
        Public Shared Function PileGroupPileCapShearVxxcontours(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim ds As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(dsIndex)
                If ds.Footings.Count = 0 Then Return Nothing
                Dim PageBuilder As New XtraReportBuilder()
                PageBuilder.addPageBreak()
                With PageBuilder.addLine(SECTION_TITLE_LEFT, "PILE CAP SHEAR X-X CONTOURS, DESIGN SECTION: " & ds.Name, SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                    .Width = 600
                End With

                Dim j As Integer = DrawMyResults.GetUpperBound(0)
                For Each ftg As FootingModule.Footing In ds.Footings
                    For iStage As Integer = 0 To ftg.IsActive.GetUpperBound(0)
                        If ds.Stages(iStage).IncludeInReport = True And ftg.IsActive(iStage) = True Then

                            PageBuilder.addLine(0, "Shear contours x-x pile cap:" & ftg.Name & ", stage: " & ds.Stages(iStage).Name, SECTION_TEXT_FONT)

                            Dim bmp As New Bitmap(622, 600)                      'generate whole cap image
                            Dim g As Graphics = Graphics.FromImage(bmp)
                            g.Clear(Color.White)
                            ' Selector 4 draws the x-x shear plan.
                            ftg.DrawReportPlan(0, g, 622, 600, ds, True, 4, 0)
                            g.Dispose()
                            PageBuilder.addImage(0, bmp)
                        End If
                    Next
                Next
                Return PageBuilder.getReport
            Catch ex As Exception : Return Nothing : End Try
        End Function

        ''' <summary>
        ''' Shear y-y contour builder with selector 5, otherwise the same as the x-x version.
        ''' </summary>
        Public Shared Function PileGroupPileCapShearVyycontours(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim ds As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(dsIndex)
                If ds.Footings.Count = 0 Then Return Nothing
                Dim PageBuilder As New XtraReportBuilder()
                PageBuilder.addPageBreak()
                With PageBuilder.addLine(SECTION_TITLE_LEFT, "PILE CAP SHEAR Y-Y CONTOURS, DESIGN SECTION: " & ds.Name, SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                    .Width = 600
                End With

                Dim j As Integer = DrawMyResults.GetUpperBound(0)
                For Each ftg As FootingModule.Footing In ds.Footings
                    For iStage As Integer = 0 To ftg.IsActive.GetUpperBound(0)
                        If ds.Stages(iStage).IncludeInReport = True And ftg.IsActive(iStage) = True Then

                            PageBuilder.addLine(0, "Shear contours y-y pile cap:" & ftg.Name & ", stage: " & ds.Stages(iStage).Name, SECTION_TEXT_FONT)

                            Dim bmp As New Bitmap(622, 600)                      'generate whole cap image
                            Dim g As Graphics = Graphics.FromImage(bmp)
                            g.Clear(Color.White)
                            ' Selector 5 draws the y-y shear plan.
                            ftg.DrawReportPlan(0, g, 622, 600, ds, True, 5, 0)
                            g.Dispose()
                            PageBuilder.addImage(0, bmp)
                        End If
                    Next
                Next
                Return PageBuilder.getReport
            Catch ex As Exception : Return Nothing : End Try
        End Function
        ''' <summary>
        ''' Moment x-x contour builder with selector 6. PileGroupPileCapMomentContours places it
        ''' before the y-y moment report.
        ''' </summary>
        Public Shared Function PileGroupPileCapMxxcontours(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim ds As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(dsIndex)
                If ds.Footings.Count = 0 Then Return Nothing
                Dim PageBuilder As New XtraReportBuilder()
                PageBuilder.addPageBreak()
                With PageBuilder.addLine(SECTION_TITLE_LEFT, "PILE CAP MOMENT X-X CONTOURS, DESIGN SECTION: " & ds.Name, SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                    .Width = 600
                End With

                Dim j As Integer = DrawMyResults.GetUpperBound(0)
                For Each ftg As FootingModule.Footing In ds.Footings
                    For iStage As Integer = 0 To ftg.IsActive.GetUpperBound(0)
                        If ds.Stages(iStage).IncludeInReport = True And ftg.IsActive(iStage) = True Then

                            PageBuilder.addLine(0, "Moment contours x-x pile cap:" & ftg.Name & ", stage: " & ds.Stages(iStage).Name, SECTION_TEXT_FONT)

                            Dim bmp As New Bitmap(622, 600)                      'generate whole cap image
                            Dim g As Graphics = Graphics.FromImage(bmp)
                            g.Clear(Color.White)
                            ' Selector 6 draws the x-x moment plan. A footing that is inactive in
                            ' every included stage adds nothing, leaving only the title.
                            ftg.DrawReportPlan(0, g, 622, 600, ds, True, 6, 0)
                            g.Dispose()
                            PageBuilder.addImage(0, bmp)
                        End If
                    Next
                Next
                Return PageBuilder.getReport
            Catch ex As Exception : Return Nothing : End Try
        End Function

    End Class
End Module
