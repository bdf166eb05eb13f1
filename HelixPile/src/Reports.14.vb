' Builds DevExpress XtraReport sections for pile results: per-stage capacity tables, settlement
' response tables with optional load-test data and a graph, installation torque tables, rendered
' stage equations, shaded stage sketches and fixed text sections. Each function creates its own
' XtraReportBuilder, adds titles, tables, images or nested subreports, and returns getReport; a
' thrown exception ends the function with Nothing. Public entry points compose the private
' builders through addSubreport. For example, capacities calls capacity once per qualifying pile,
' and InsertPYresponse(DS) adds a criteria summary followed by one response per stage.
' shadingGraphs temporarily rewrites the shared DrawMyResults flags and restores them afterward,
' and InsertXMLresults refills the shared MathReport.MathSources list.
Option Explicit On
Imports System.Drawing.Printing
Imports DevExpress.XtraPrinting


Partial Module Reports

    Partial Public Class SubReport



        ''' <summary>
        ''' Lays out a five-column table indexed as table(column, row): row 0 holds headers, row 1
        ''' holds units, and row i+2 holds stage i. With Pall.Length = 3, the table is table(4, 4),
        ''' giving five rows: headers, units, and stages 0, 1 and 2.
        ''' </summary>
        Private Shared Function capacity(ByRef sp As MOD_PileClass.Pile, ByVal index As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim rb = New XtraReportBuilder
                ' Each of the five columns gets the same width of 80.
                Dim width(4) As Integer
                width(0) = 80
                width(1) = 80
                width(2) = 80
                width(3) = 80
                width(4) = 80
                Dim table(4, sp.MyRes.Pall.Length + 1) As String

                table(0, 0) = "Stage No"
                table(1, 0) = "RCapMIN"
                table(2, 0) = "RCapSTR"
                table(3, 0) = "RCapGEO"
                table(4, 0) = "RCapGEO_TENS"

                ' The stage column has no unit, so its unit cell is left empty.
                table(0, 1) = ""

                ' The force unit from the project's general info is reused for all four capacity
                ' columns.
                table(1, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                table(2, 1) = table(1, 1)
                table(3, 1) = table(1, 1)
                table(4, 1) = table(1, 1)

                ' The stage count is taken from the upper bound of Fx, while the row count comes
                ' from Pall.Length, so both arrays are expected to cover the same stages.
                For i = 0 To sp.MyRes.Fx.GetUpperBound(0)
                    table(0, i + 2) = i.ToString
                    ' An inactive stage keeps its row but shows "N/A" in every value column
                    ' instead of numbers.
                    If sp.IsActive(i) Then
                        ' Values are rounded to three decimals before being converted to text, so
                        ' 12.34567 becomes "12.346".
                        table(1, 2 + i) = Math.Round(sp.MyRes.Pall(i), 3).ToString
                        table(2, 2 + i) = Math.Round(sp.MyRes.PallSTR(i), 3).ToString
                        table(3, 2 + i) = Math.Round(sp.MyRes.PallGEO(i), 3).ToString
                        table(4, 2 + i) = Math.Round(sp.MyRes.PallGEOtension(i), 3).ToString
                    Else
                        table(1, 2 + i) = "N/A"
                        table(2, 2 + i) = "N/A"
                        table(3, 2 + i) = "N/A"
                        table(4, 2 + i) = "N/A"
                    End If
                Next

                ' The title joins two localized strings around the pile index, and every cell gets
                ' borders on all four sides.
                rb.addTable(0, lstr(438) & index & lstr(440), width, table, DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Right Or DevExpress.XtraPrinting.BorderSide.Bottom, SECTION_TEXT_FONT, 2, True)
                capacity = rb.getReport()

            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Adds one section title, then one capacity table per pile in the design section. Only
        ''' piles whose MyPile.Type is 0, 1, 2 or 3 get a table, and the number printed is the
        ''' pile's position j in Anchors3.
        ''' </summary>
        Public Shared Function capacities(ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport

            Try

                Dim ds = MOD_3D_Project.DesignSections(dsIndex)
                Dim Piles As List(Of MOD_PileClass.Pile) = MOD_3D_Project.DesignSections(dsIndex).Anchors3

                ' A design section without an Anchors3 list produces no report at all rather than
                ' a title with no tables.
                If IsNothing(Piles) Then Return Nothing

                Dim rb = New XtraReportBuilder

                Dim label = rb.addLine(SECTION_TITLE_LEFT, lstr(375), SECTION_TITLE_FONT)
                label.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                label.BorderWidth = 2
                label.Width = 600


                For j = 0 To Piles.Count - 1
                    If Piles(j).MyPile.Type = 0 Or Piles(j).MyPile.Type = 1 Or Piles(j).MyPile.Type = 2 Or Piles(j).MyPile.Type = 3 Then
                        ' A 4-unit gap separates each pile's table from the previous content.
                        rb.addSpace(4)
                        rb.addSubreport(0, capacity(Piles(j), j))
                    End If
                Next

                Return rb.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function


        ''' <summary>
        ''' Reports only the first pile in Anchors3. It starts on a new page, adds the settlement
        ''' criteria summary, then adds one response subreport per stage in stage order.
        ''' </summary>
        Public Shared Function InsertPYresponse(ByRef DS As SummaryTableBuilder.DesignSection) As DevExpress.XtraReports.UI.XtraReport
            Try

                If DS.Anchors3 IsNot Nothing Then
                    Dim rb = New XtraReportBuilder
                    rb.addPageBreak()
                    rb.addSubreport(0, InsertPYcriteriaSummary(DS.Anchors3(0), DS))
                    For nn = 0 To DS.Stages.Count - 1
                        ' Stages without settlement analysis make the per-stage builder throw and
                        ' return Nothing, so those stages contribute no real content here.
                        rb.addSubreport(0, InsertPYresponse(DS.Anchors3(0), 0, DS, nn))
                    Next

                    InsertPYresponse = rb.getReport()
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Builds the acceptance-criteria summary table, but only when at least one stage of the
        ''' design section performs settlement analysis.
        ''' </summary>
        Private Shared Function InsertPYcriteriaSummary(ByRef sp As MOD_PileClass.Pile, ByRef DS As SummaryTableBuilder.DesignSection) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim flag As Boolean

                For i = 0 To DS.Stages.Count - 1
                    If DS.Stages(i).GeneralInfo.PerformSettlementAnalysis = True Then flag = True

                Next

                ' Throwing sends control to the Catch, so the caller receives Nothing when no
                ' stage was analyzed for settlement.
                If flag = False Then Throw New Exception
                Dim rb = New XtraReportBuilder()
                rb.addLine(16, "Summary of settlement acceptance criteria methods " & DS.Name, TABLE_TITLE_FONT)

                Dim table As String(,)
                ' table is declared without dimensions and must be filled by
                ' GenerateSummaryTablePYcriteria. If it stays Nothing, GetUpperBound below throws
                ' and the function returns Nothing.
                sp.MyRes.GenerateSummaryTablePYcriteria(table, PileSettlementCriteria, DS)


                ' One width of 60 is created per column, where columns are the table's first
                ' dimension.
                Dim wdt(table.GetUpperBound(0)) As Integer

                For ii = 0 To table.GetUpperBound(0)
                    wdt(ii) = 60
                Next ii

                rb.addTable(0, wdt, table, DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Right Or DevExpress.XtraPrinting.BorderSide.Bottom, SECTION_TEXT_FONT, 2, True)

                Return rb.getReport()

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds one stage's settlement output: a response table, then load-test details when the
        ''' stage links to a valid record, then a 622 by 500 graph image. The index argument is not
        ''' used in the body.
        ''' </summary>
        Private Shared Function InsertPYresponse(ByRef sp As MOD_PileClass.Pile, index As Integer, ByRef DS As SummaryTableBuilder.DesignSection, MyN As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                If DS.Stages(MyN).GeneralInfo.PerformSettlementAnalysis = False Then Throw New Exception
                Dim rb = New XtraReportBuilder()
                rb.addLine(16, "Settlement response for helical pile, stage " & DS.Stages(MyN).Name, TABLE_TITLE_FONT)

                Dim table As String(,)
                ' The stage number MyN selects which entry of PYresponse is tabulated.
                sp.MyRes.GenerateSummaryPYdata(table, sp.MyRes.PYresponse(MyN))

                Dim wdt(table.GetUpperBound(0)) As Integer
                For ii = 0 To table.GetUpperBound(0)
                    wdt(ii) = 120
                Next ii

                rb.addTable(0, wdt, table, DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Right Or DevExpress.XtraPrinting.BorderSide.Bottom, SECTION_TEXT_FONT, 2, True)

                ' Load-test output requires three things: the shared record array exists, the
                ' stage's LoadTestIndex is zero or more, and that index does not exceed the
                ' array's upper bound. A stage with index -1 simply skips this block.
                If Not IsNothing(CountryLookup.LoadTestRecords) Then
                    If DS.Stages(MyN).LoadTestIndex >= 0 Then
                        Dim id = DS.Stages(MyN).LoadTestIndex
                        If id <= CountryLookup.LoadTestRecords.GetUpperBound(0) Then
                            rb.addText(0, "Load test data: " & CountryLookup.LoadTestRecords(id).Name, SECTION_TEXT_FONT)
                            rb.addText(0, "Test performed: " & CountryLookup.LoadTestRecords(id).MyDate.Date.ToString, SECTION_TEXT_FONT)
                            rb.addText(0, "Company: " & CountryLookup.LoadTestRecords(id).MyCompany, SECTION_TEXT_FONT)
                            rb.addText(0, "Operator: " & CountryLookup.LoadTestRecords(id).MyOperator, SECTION_TEXT_FONT)
                            ' The same table variable is refilled with the load-test data, and wdt
                            ' is resized to match its column count. Widths from the response table
                            ' therefore do not carry over.
                            CountryLookup.LoadTestRecords(id).GenerateTable(table)
                            ReDim wdt(table.GetUpperBound(0))
                            For ii = 0 To table.GetUpperBound(0)
                                wdt(ii) = 120
                            Next ii
                            rb.addTable(0, wdt, table, DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Right Or DevExpress.XtraPrinting.BorderSide.Bottom, SECTION_TEXT_FONT, 2, True)

                        End If
                    End If
                End If

                ' The graph is drawn on a white background at offset 60,60 within a 600 by 450
                ' area. The Graphics object is disposed before the bitmap is handed to the
                ' builder.
                Dim aBmp As New Bitmap(622, 500)
                Dim g As Graphics
                g = Graphics.FromImage(aBmp)
                g.Clear(Color.White)
                sp.DrawSettlementPY_GraphOnly(MyN, g, DS.ProjectInfo, 60, 60, MyFontLarge, MyFontMedium, 600, 450, DS, 0)
                g.Dispose()

                rb.addImage(0, aBmp)


                insertPYresponse = rb.getReport()

            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Produces the installation torque table for one pile, and only after the torque has been
        ''' calculated.
        ''' </summary>
        Public Shared Function InstallationTorqueTable(ByRef sp As MOD_PileClass.Pile, index As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim rb = New XtraReportBuilder()
                If sp.MyRes.TorqueIsCalculated = False Then Throw New Exception()
                ' Two title lines are written: a localized one with the index, then a fixed
                ' "design section" line with the same index.
                rb.addLine(16, lstr(363) & index, TABLE_TITLE_FONT)
                Dim table As String(,)

                sp.MyRes.GenerateTorqueInstallationTable(table)
                Dim wdt(table.GetUpperBound(0)) As Integer
                For ii = 0 To table.GetUpperBound(0)
                    wdt(ii) = 80
                Next ii

                Dim ia = table.GetUpperBound(0)
                Dim ja = table.GetUpperBound(1)

                rb.addLine(16, "Installation torque (estimate) design section: " & index, TABLE_TITLE_FONT)

                rb.addTable(0, wdt, table, DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Right Or DevExpress.XtraPrinting.BorderSide.Bottom, SECTION_TEXT_FONT, 2, True)

                InstallationTorqueTable = rb.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Chooses which pile to report. In DeepFNDanalysisMode 0 it takes the first anchor;
        ''' otherwise it takes the pile at Footings(ActiveStage).Piles(ActiveStage2).
        ''' </summary>
        Public Shared Function InsertPileStageEquationsCritical(ByRef DS As SummaryTableBuilder.DesignSection) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim rb As New XtraReportBuilder
                Dim sp As MOD_PileClass.Pile
                If DS.DeepFNDanalysisMode = 0 Then
                    sp = DS.Anchors3(0)
                Else
                    ' When either active index is negative, sp stays Nothing and the function
                    ' returns Nothing below.
                    If DS.ActiveStage >= 0 And DS.ActiveStage2 >= 0 Then sp = DS.Footings(DS.ActiveStage).Piles(DS.ActiveStage2).Element
                End If
                If Not IsNothing(sp) Then


                    rb.addSubreport(0, InsertPileStageEquations(sp, DS.Name))
                    Return rb.getReport()
                Else
                    Return Nothing
                End If

            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' Adds detailed equations for every active stage from 0 through Nstages inclusive, with
        ''' one subreport per stage.
        ''' </summary>
        Public Shared Function InsertPileStageEquations(ByRef SP As MOD_PileClass.Pile, DSname As String) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim rb As New XtraReportBuilder
                For j = 0 To SP.Nstages
                    If SP.IsActive(j) Then
                        rb.addSubreport(0, InsertPileStageEquations(SP, DSname, j))
                    End If
                Next j

                InsertPileStageEquations = rb.getReport()
            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' Gathers one stage's formula objects into a single FractionBuilder and renders them as
        ''' images through InsertXMLresults. Calling it for an inactive stage returns Nothing.
        ''' </summary>
        Public Shared Function InsertPileStageEquations(ByRef SP As MOD_PileClass.Pile, DSname As String, ByRef MyN As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim rb As New XtraReportBuilder


                If Not SP.IsActive(MyN) Then Throw New Exception

                Dim MyXML As New FormulaFormatting.FractionBuilder

                ' The section title with a bottom border is repeated in each stage's subreport, so
                ' every stage starts with it.
                Dim label = rb.addLine(SECTION_TITLE_LEFT, 600, "Detailed calculations for design section " & DSname, SECTION_TITLE_FONT)
                label.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                label.BorderWidth = 2

                If SP.IsHelical Then
                    rb.addLine(16, "Detailed calculations for helical pile, stage : " & MyN, TABLE_TITLE_FONT)
                Else
                    rb.addLine(16, "Detailed calculations for deep foundation pile, stage : " & MyN, TABLE_TITLE_FONT)
                End If

                ' Plate formulas are added only when plate results exist. The tip plate comes
                ' first, then each plate in array order, and the pile-level formulas are appended
                ' last. This order is the order they appear in the report.
                If SP.MyRes.MyPlates IsNot Nothing Then
                    MyXML.Add_SimpleText("Tip resistance calculations:")
                    MyXML.Formulas.AddRange(SP.MyRes.MyTipPlate.MyXML(MyN).Formulas)

                    MyXML.Add_SimpleText("Invividual plate calculations for stage: " & MyN)
                    For pp = 0 To SP.MyRes.MyPlates.GetUpperBound(0)
                        MyXML.Formulas.AddRange(SP.MyRes.MyPlates(pp).MyXML(MyN).Formulas)
                    Next
                End If

                MyXML.Formulas.AddRange(SP.MyRes.MyXML(MyN).Formulas)
                rb.addSubreport(0, InsertXMLresults(MyXML))

                InsertPileStageEquations = rb.getReport()

            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Renders the formulas collected in MyXML into images through the shared MathReport and
        ''' stacks them in the report, one image per rendered item.
        ''' </summary>
        Public Shared Function InsertXMLresults(ByRef MyXML As FormulaFormatting.FractionBuilder) As DevExpress.XtraReports.UI.XtraReport
            Dim rb = New XtraReportBuilder
            Try

                If MyXML.Formulas Is Nothing Then Throw New Exception

                ' MathSources is shared, so clearing it first keeps rows from an earlier call out of
                ' this report.
                MathReport.MathSources.Clear()
                ' The formula list is converted to source strings in the shared list, and
                ' produceMathReport then renders that list into the local image list.
                MyXML.AddToListOfString(MathReport.MathSources)

                Dim demImages As New System.Collections.Generic.List(Of Image)

                MathReport.produceMathReport(MathReport.MathSources, demImages)

                For i = 0 To demImages.Count - 1
                    ' Each image is placed at its own pixel size with AutoSize, so tall equations
                    ' are not scaled down to a fixed box.
                    rb.addImage(0, demImages(i), demImages(i).Width, demImages(i).Height, DevExpress.XtraPrinting.ImageSizeMode.AutoSize)
                Next i
                Return rb.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function


        ''' <param name="shading">Shading:
        ''' 0  Bending  
        ''' 1  Pressure  
        ''' 2  Shear,  
        ''' 3  Capacity +
        ''' 4  Capacity -,
        ''' 5  Fx (+)
        ''' </param>
        Public Shared Function shadingGraphs(shading As Integer, dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            ' The snapshot variable is declared outside the Try so the Catch can tell whether
            ' flags were already saved and restore them.
            Dim tmpDrawMyResults() As Boolean = Nothing
            Try
                Dim rb = New XtraReportBuilder

                Dim Ds As SummaryTableBuilder.DesignSection = MOD_3D_Project.DesignSections(dsIndex)

                Dim filename = MyProjectFilename
                ' Long project paths are shortened to the first 5 characters, "..", and the last
                ' 60 characters. An 80-character name therefore becomes 67 characters.
                If filename.Length > 60 Then filename = MyProjectFilename.Substring(0, 5) & ".." & MyProjectFilename.Substring(filename.Length - 60)


                ' The shared DrawMyResults flags are copied element by element so they can be
                ' restored after this report changes them.
                ReDim tmpDrawMyResults(DrawMyResults.GetUpperBound(0))
                For i = 0 To DrawMyResults.GetUpperBound(0)
                    tmpDrawMyResults(i) = DrawMyResults(i)
                Next

                ' All six shading flags are cleared so that exactly one, chosen below, is drawn. A
                ' shading value outside 0 to 5 leaves every shading flag off.
                DrawMyResults(11) = False
                DrawMyResults(12) = False
                DrawMyResults(14) = False
                DrawMyResults(15) = False
                DrawMyResults(16) = False
                DrawMyResults(17) = False


                Select Case shading
                    Case 0
                        DrawMyResults(11) = True
                    Case 1
                        DrawMyResults(12) = True
                    Case 2
                        DrawMyResults(14) = True
                    Case 3
                        DrawMyResults(17) = True
                    Case 4
                        DrawMyResults(15) = True
                    Case 5
                        DrawMyResults(16) = True

                End Select

                ' One 622 by 325 bitmap and one Graphics object are reused for every stage. The
                ' print event arguments describe a 622 by 350 page, and the sketch itself is drawn
                ' at 10,50 with size 560 by 275.
                Dim aBmp As New Drawing.Bitmap(622, 325)
                Dim g As Drawing.Graphics
                g = Drawing.Graphics.FromImage(aBmp)
                Dim printEventArgs As PrintPageEventArgs = New PrintPageEventArgs(g, New Rectangle(0, 0, 622, 350), New Rectangle(0, 0, 622, 350), Nothing)


                For ii = 0 To Ds.Stages.Count - 1
                    ' Only stages that use reference factors and are marked for inclusion in the
                    ' report produce a sketch.
                    If Ds.Stages(ii).UseReferenceFactors And Ds.Stages(ii).IncludeInReport Then

                        ' Clearing to white removes the previous stage's drawing from the reused
                        ' bitmap.
                        g.Clear(Drawing.Color.White)

                        MOD_DesignSection.PrintStageSketch(printEventArgs, ii, Ds.Stages(ii), Ds.ProjectInfo, Ds.GroundProfile, 10, 50, 560, 275, Show_Envelopes, True, Ds, ShowInfoOnSideInReports, ShowAssumptionsOnBottomReports, DrawMyResults, dsIndex, False)
                        If useInfoRectInSketches Then
                            ' When enabled, the sketch is wrapped with an info rectangle showing
                            ' the design section and stage numbers, engineer, company, owner,
                            ' version, shortened filename and today's short date.
                            rb.addImage(0, Utils.insertInfoRectangle(aBmp, "DS: " & dsIndex & ", Stage: " & ii, CountryLookup.Project3D.GeneralInfo.Engineer, CountryLookup.Project3D.GeneralInfo.Company, Utils.infoRectOwner(), Utils.infoRectVersion(), filename, Date.Now.ToShortDateString()))
                        Else
                            rb.addImage(0, aBmp)
                        End If

                        rb.addSpace(10)
                    End If

                Next

                g.Dispose()

                ' Restores the shared flags on the success path, so other drawing code sees the
                ' user's original selection again.
                For gg = 0 To DrawMyResults.GetUpperBound(0)
                    DrawMyResults(gg) = tmpDrawMyResults(gg)
                Next


                Return rb.getReport()
            Catch ex As Exception
                ' On failure the flags are restored only if the snapshot was taken; an exception
                ' before the copy leaves nothing to restore.
                If tmpDrawMyResults IsNot Nothing Then
                    For gg = 0 To tmpDrawMyResults.GetUpperBound(0)
                        DrawMyResults(gg) = tmpDrawMyResults(gg)
                    Next
                End If
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Builds two titled subsections from the "BasicUnits" content. Each has the same pattern
        ''' of text, image, text, image, and the text and images are looked up by key.
        ''' </summary>
        Public Shared Function basicsAndUnits() As DevExpress.XtraReports.UI.XtraReport

            Try
                Dim rb = New XtraReportBuilder

                Dim labelx = rb.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("BasicUnits", "title_1"), SECTION_TITLE_FONT)
                labelx.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                labelx.BorderWidth = 2

                rb.addSpace(4)
                rb.addLines(0, ReportContent.getBlock("BasicUnits", "text_1"), SECTION_TEXT_FONT)
                rb.addImage(0, ReportContent.getImage("BasicUnits", "image_1"))
                rb.addLines(0, ReportContent.getBlock("BasicUnits", "text_2"), SECTION_TEXT_FONT)
                rb.addImage(0, ReportContent.getImage("BasicUnits", "image_2"))

                Dim label = rb.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("BasicUnits", "title_2"), SECTION_TITLE_FONT)
                label.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                label.BorderWidth = 2

                rb.addSpace(4)
                rb.addLines(0, ReportContent.getBlock("BasicUnits", "text_3"), SECTION_TEXT_FONT)
                rb.addImage(0, ReportContent.getImage("BasicUnits", "image_3"))
                rb.addLines(0, ReportContent.getBlock("BasicUnits", "text_4"), SECTION_TEXT_FONT)
                rb.addImage(0, ReportContent.getImage("BasicUnits", "image_4"))

                Return rb.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds a single titled section whose heading and body text come from the "Codes" content
        ''' blocks.
        ''' </summary>
        Public Shared Function codes() As DevExpress.XtraReports.UI.XtraReport

            Try
                Dim rb = New XtraReportBuilder

                Dim label = rb.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Codes", "title"), SECTION_TITLE_FONT)
                label.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                label.BorderWidth = 2

                rb.addSpace(4)
                rb.addLines(0, ReportContent.getBlock("Codes", "text"), SECTION_TEXT_FONT)

                Return rb.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class

End Module
