Imports DevExpress.XtraPrinting
Imports System.Drawing.Printing
Imports DevExpress.XtraReports.UI

Partial Friend Module ReportModule

    Partial Public Class ReportBuilder

        ''' <summary>
        ''' Builds the equations report for stage j of pile p. It adds a bordered title carrying
        ''' StageName and a stage line worded by pile type. It then collects the formulas of the tip
        ''' plate, of each plate and of the pile itself into one FractionBuilder, and nests their
        ''' rendering as a subreport. Neither p nor j is reassigned here. Any exception, including
        ''' an inactive stage, makes the method return Nothing, so callers must test the result.
        ''' </summary>
        Public Shared Function InsertPileStageEquations(ByRef p As MOD_PileClass.Pile, ByVal StageName As String, ByRef j As Integer) As DevExpress.XtraReports.UI.XtraReport

            Try

                Dim r As New Reports.XtraReportBuilder
                ' An inactive stage is routed through the Catch block on purpose, so no partial
                ' report is ever returned for it.
                If Not p.IsActive(j) Then Throw New Exception
                Dim xmls As New FormulaFormatting.FractionBuilder
                ' addLine returns the added control, and the With block gives the title its border
                ' sides and width. Every section builder below uses this same title pattern.
                With r.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextDecoder.Decode("", 62379) & StageName, TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                End With

                ' Helical and other piles get different decoded labels for the stage line. In both
                ' cases the stage index j is appended to the label.
                If p.IsHelical() Then
                    r.addLine(BinaryResources.GetInt(27), TextDecoder.Decode("", 59300) & j, SectionFont)
                Else
                    r.addLine(BinaryResources.GetInt(27), TextDecoder.Decode("", 60889) & j, SectionFont)
                End If

                ' Plate formulas are gathered only when the plate array exists. They are appended
                ' in this order: a general heading, the tip plate's formulas for stage j, a
                ' heading numbered with j, then each plate's formulas for j in array order.
                If Not p.MyRes.MyPlates Is Nothing Then
                    xmls.Add_SimpleText("General Design Equations")
                    xmls.Formulas.AddRange(p.MyRes.MyTipPlate.MyXML(j).Formulas)
                    xmls.Add_SimpleText("Insert Pile Design Equations " & j)
                    For i = BinaryResources.GetInt(1) To p.MyRes.MyPlates.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        xmls.Formulas.AddRange(p.MyRes.MyPlates(i).MyXML(j).Formulas)
                    Next
                End If

                ' The pile's own formulas for stage j are appended last, whether or not plate
                ' formulas were added before them.
                xmls.Formulas.AddRange(p.MyRes.MyXML(j).Formulas)

                ' The collected formulas are rendered to images by InsertXMLresults and nested as
                ' a subreport. If that call fails, it returns Nothing, and that value is what gets
                ' passed here.
                r.addSubreport(BinaryResources.GetInt(1), InsertXMLresults(xmls))
                Return r.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Renders the formulas in p to images and stacks them in a new report. It goes through the
        ''' shared MathReport.MathSources list: that list is cleared, filled from p, then handed
        ''' with an empty image list to produceMathReport, which fills the images. Because the
        ''' source list is shared, two calls running at the same time would overwrite each other's
        ''' sources. A p whose Formulas is Nothing, or any other exception, yields Nothing.
        ''' </summary>
        Public Shared Function InsertXMLresults(ByRef p As FormulaFormatting.FractionBuilder) As DevExpress.XtraReports.UI.XtraReport
            Dim report As New Reports.XtraReportBuilder

            Try

                If (p.Formulas Is Nothing) Then Throw New Exception


                ' Clearing first keeps sources left over from the previous call from being
                ' rendered again.
                MathReport.MathSources.Clear()
                p.AddToListOfString(MathReport.MathSources)
                Dim xList As New List(Of Image)
                MathReport.produceMathReport(MathReport.MathSources, xList)

                ' Each image is added in list order, at its own pixel width and height, with a
                ' fixed ImageSizeMode.
                For iii = BinaryResources.GetInt(1) To xList.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    report.addImage(BinaryResources.GetInt(1), xList(iii), xList(iii).Width, xList(iii).Height, CType(BinaryResources.GetInt(3), ImageSizeMode))
                Next


                Return report.getReport()
            Catch ex As Exception
                Return Nothing
            End Try


        End Function

        ''' <summary>
        ''' Builds the stage sketch pages for design section i. Each stage that is both calculated
        ''' and flagged for the report is drawn into one reused bitmap and added as an image. The
        ''' global UnitConversions.MemberFlags array is changed for the drawing and copied back at
        ''' the end. That copy-back runs only when no exception occurs first; an exception returns
        ''' Nothing with the flags still changed.
        ''' </summary>
        Public Shared Function shadingGraphs(ByVal GraphType As Integer, ByVal i As Integer) As DevExpress.XtraReports.UI.XtraReport

            Try


                Dim r As New Reports.XtraReportBuilder

                Dim p As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(i)

                Dim header As String = SummaryTableBuilder.ProjectFilePath
                ' A path longer than the threshold is shortened for the info block. It keeps a
                ' fixed-length prefix, inserts " ... ", then keeps the tail of the path, so both
                ' the start and the file name stay visible.
                If header.Length > BinaryResources.GetInt(290) Then header = SummaryTableBuilder.ProjectFilePath.Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(16)) & " ... " & SummaryTableBuilder.ProjectFilePath.Substring(header.Length - BinaryResources.GetInt(290))
                Dim oldSelection(UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) - 1) As Boolean

                ' Snapshot of every flag so the global selection can be put back after drawing.
                For j = BinaryResources.GetInt(1) To UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    oldSelection(j) = UnitConversions.MemberFlags(j)
                Next
                ' The same six flags are first set to one common value. The Select below then
                ' switches exactly one of them to the other value, chosen by GraphType.
                UnitConversions.MemberFlags(BinaryResources.GetInt(22)) = BinaryResources.GetInt(1) <> 0
                UnitConversions.MemberFlags(BinaryResources.GetInt(23)) = BinaryResources.GetInt(1) <> 0
                UnitConversions.MemberFlags(BinaryResources.GetInt(25)) = BinaryResources.GetInt(1) <> 0
                UnitConversions.MemberFlags(BinaryResources.GetInt(26)) = BinaryResources.GetInt(1) <> 0
                UnitConversions.MemberFlags(BinaryResources.GetInt(27)) = BinaryResources.GetInt(1) <> 0
                UnitConversions.MemberFlags(BinaryResources.GetInt(28)) = BinaryResources.GetInt(1) <> 0

                ' GraphType maps to the flag index arguments as follows: 0→22, 1→23, 2→25, 3→28,
                ' 4→26, 5→27. Any other GraphType leaves all six flags at the common value.
                Select Case GraphType
                    Case 0
                        UnitConversions.MemberFlags(BinaryResources.GetInt(22)) = BinaryResources.GetInt(0) <> 0
                    Case 1
                        UnitConversions.MemberFlags(BinaryResources.GetInt(23)) = BinaryResources.GetInt(0) <> 0
                    Case 2
                        UnitConversions.MemberFlags(BinaryResources.GetInt(25)) = BinaryResources.GetInt(0) <> 0
                    Case 3
                        UnitConversions.MemberFlags(BinaryResources.GetInt(28)) = BinaryResources.GetInt(0) <> 0
                    Case 4
                        UnitConversions.MemberFlags(BinaryResources.GetInt(26)) = BinaryResources.GetInt(0) <> 0
                    Case 5
                        UnitConversions.MemberFlags(BinaryResources.GetInt(27)) = BinaryResources.GetInt(0) <> 0
                End Select


                ' One bitmap and one Graphics are reused for every stage. The PrintPageEventArgs
                ' wraps that Graphics with identical margin and page rectangles and no page
                ' settings, so PrintStageSketch draws onto the bitmap as if it were a printed
                ' page.
                Dim bBit As New Bitmap(BinaryResources.GetInt(2120), BinaryResources.GetInt(1594))
                Dim bGra As Graphics = Graphics.FromImage(bBit)
                Dim ev As New PrintPageEventArgs(bGra, New Rectangle(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(2120), BinaryResources.GetInt(1067)), New Rectangle(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(2120), BinaryResources.GetInt(1067)), Nothing)


                For ii = BinaryResources.GetInt(1) To p.Stages().Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If p.Stages(ii).Calculated And p.Stages(ii).IncludeInReport Then
                        ' The canvas is cleared to white before each sketch so the previous
                        ' stage's drawing does not show through.
                        bGra.Clear(Color.White)
                        ' The sketch is drawn with the temporarily altered MemberFlags and with
                        ' section index i, so the GraphType choice above reaches the drawing code.
                        SummaryTableBuilder.PrintStageSketch(ev, ii, p.Stages(ii), p.ProjectInfo, p.GroundProfile, BinaryResources.GetInt(21), BinaryResources.GetInt(54), BinaryResources.GetInt(815), BinaryResources.GetInt(1540), UnitConversions.IsMetric, BinaryResources.GetInt(0) <> 0, p, UnitConversions.ShowSplashOnStart, UnitConversions.UseDarkTheme, UnitConversions.MemberFlags, i, BinaryResources.GetInt(1) <> 0)
                        ' When FirstStartupFlag is set, the image is framed by an info rectangle.
                        ' The rectangle carries a title built from section i and stage ii, the
                        ' project's engineer and company, owner and version text, the shortened
                        ' path and today's short date. Otherwise the bitmap is added as it is.
                        If FirstStartupFlag Then
                            Dim title As String = TextDecoder.Decode("", 59288) & i & TextDecoder.Decode("", 58248) & ii
                            Dim owner As String = InfoRectangles.infoRectOwner()
                            Dim version As String = InfoRectangles.infoRectVersion()
                            Dim dateText As String = Date.Now.ToShortDateString()
                            r.addImage(BinaryResources.GetInt(1), Reports.Utils.insertInfoRectangle(bBit, title, CountryLookup.Project3D.GeneralInfo.Engineer, CountryLookup.Project3D.GeneralInfo.Company, owner, version, header, dateText))
                        Else
                            r.addImage(BinaryResources.GetInt(1), bBit)
                        End If
                        ' A fixed gap separates consecutive stage images.
                        r.addSpace(BinaryResources.GetInt(21))
                    End If

                Next


                ' Copying the snapshot back leaves the global flag selection as it was before this
                ' call.
                For jjj = BinaryResources.GetInt(1) To UnitConversions.MemberFlags.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    UnitConversions.MemberFlags(jjj) = oldSelection(jjj)
                Next

                Return r.getReport()
            Catch ex As Exception
                Return Nothing
            End Try



        End Function

        ''' <summary>
        ''' Builds the units section from TextBlocks entries keyed under "Units". It has two
        ''' bordered titles, and each is followed by a gap, then text, image, text, image in that
        ''' order. Any exception returns Nothing.
        ''' </summary>
        Public Shared Function basicsAndUnits() As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim report As New Reports.XtraReportBuilder
                With report.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock("Units", TextDecoder.Decode("", 57420)), TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                End With
                report.addSpace(BinaryResources.GetInt(15))
                report.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("Units", "Units2"), BodyFont)
                report.addImage(BinaryResources.GetInt(1), TextBlocks.getImage("Units", "Diagram"))
                report.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("Units", "Units3"), BodyFont)
                report.addImage(BinaryResources.GetInt(1), TextBlocks.getImage("Units", "Diagram2"))

                ' The second block repeats the first block's layout for the "RightFoot" entries.
                With report.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock("Units", "RightFoot"), TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                End With
                report.addSpace(BinaryResources.GetInt(15))
                report.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("Units", "RightFoot2"), BodyFont)
                report.addImage(BinaryResources.GetInt(1), TextBlocks.getImage("Units", "RightFootDiagram"))
                report.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("Units", "RightFoot3"), BodyFont)
                report.addImage(BinaryResources.GetInt(1), TextBlocks.getImage("Units", "RightFoot4"))
                Return report.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds a single titled section from the "References" text blocks: a bordered title, a
        ''' gap, then the body text. Any exception returns Nothing.
        ''' </summary>
        Public Shared Function codes() As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim report As New Reports.XtraReportBuilder
                With report.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock("References", "eocode1"), TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                End With
                report.addSpace(BinaryResources.GetInt(15))
                report.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("References", "eocode2"), BodyFont)
                Return report.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds the scope section from "Scope" blocks, using the same title, gap and body layout
        ''' as codes. Any exception returns Nothing.
        ''' </summary>
        Public Shared Function scope() As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim report As New Reports.XtraReportBuilder
                With report.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock("Scope", TextDecoder.Decode("", 61941)), TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                End With
                report.addSpace(BinaryResources.GetInt(15))
                report.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("Scope", TextDecoder.Decode("", 62011)), BodyFont)
                Return report.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds the literature section from "Lit" blocks, using the same title, gap and body
        ''' layout. Any exception returns Nothing.
        ''' </summary>
        Public Shared Function references() As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim report As New Reports.XtraReportBuilder
                With report.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock("Lit", TextDecoder.Decode("", 57853)), TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                End With
                report.addSpace(BinaryResources.GetInt(15))
                report.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("Lit", TextDecoder.Decode("", 58687)), BodyFont)

                Return report.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds the general assumptions section with the same layout. It is the only builder in
        ''' this file that opens with a page break, so it always starts on a fresh page. Any
        ''' exception returns Nothing.
        ''' </summary>
        Public Shared Function generalAssumptions() As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim report As New Reports.XtraReportBuilder
                report.addPageBreak()
                With report.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock("GeneralAssumptions", TextDecoder.Decode("", 62329)), TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                End With
                report.addSpace(BinaryResources.GetInt(15))
                report.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("GeneralAssumptions", TextDecoder.Decode("", 63502)), BodyFont)

                Return report.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds the design parameters section: a bordered title and a gap, then two body blocks
        ''' added one after the other. Any exception returns Nothing.
        ''' </summary>
        Public Shared Function designParameters() As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim report As New Reports.XtraReportBuilder
                With report.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock("DesignParameters", TextDecoder.Decode("", 60254)), TitleFont)
                    .Borders = CType(BinaryResources.GetInt(19), BorderSide)
                    .BorderWidth = BinaryResources.GetFloat(2)
                End With
                report.addSpace(BinaryResources.GetInt(15))


                report.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("DesignParameters", TextDecoder.Decode("", 61797)), BodyFont)

                report.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("DesignParameters", TextDecoder.Decode("", 60868)), BodyFont)
                Return report.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function


    End Class


End Module
