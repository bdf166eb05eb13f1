Option Compare Text

Imports DevExpress.Printing.ExportInterop
Imports GeometryLibNet
Imports MathNet.Numerics.Optimization
Imports System.Runtime.InteropServices


Partial Module ReportModule

    '¦+---------------------------------------------------------------------------------------------------------+
    '¦|                                                                                                         |
    '¦|                                           REPORT GENERATOR                                              |
    '¦|                                                                                                         |
    '¦+---------------------------------------------------------------------------------------------------------+

    Partial Class ReportBuilder

        '  INSERT COVER PAGE
        '  -----------------

        Public Shared Function coverPage(ByVal totalPages As Integer) As DevExpress.XtraReports.UI.XtraReport

            ' The builder is created before the Try, and every control below is added to this
            ' builder's band.
            Dim report As New Reports.XtraReportBuilder

            Try

                '  RETRIEVE INFO
                '  -------------

                Dim projectName As String = ""


                '  INSERT IN REPORT
                '  ----------------

                ' Initialize tool ...

                Dim band As DevExpress.XtraReports.UI.ReportHeaderBand = report.getBand()
                ' The report header band starts with a height of 1. Each control added below
                ' carries its own Top and Height.
                band.Height = 1

                ' (1 = 0) evaluates to False. This setting and DefaultSectionId are stored on the
                ' shared ReportModule.TextBlocks, so they stay in effect for later getBlock calls
                ' after this function returns.
                ReportModule.TextBlocks.ReplaceVariablesOnLoad = (1 = 0)
                ' Values below 1 become 1: totalPages 0 or -2 gives 1, and totalPages 5 gives 5.
                ' IIf returns Object, so CInt converts the result back to Integer.
                ReportModule.TextBlocks.DefaultSectionId = CInt(IIf(totalPages < 1, 1, totalPages))

                ' Insert text ..

                Dim xrLabel1 As New DevExpress.XtraReports.UI.XRLabel
                With xrLabel1
                    ' Each cover text is looked up by the same projectName plus a fixed block
                    ' name, so changing the block name changes which stored text appears.
                    .Text = ReportModule.TextBlocks.getBlock(projectName, "TITLE 1")
                    .Multiline = (1 = 0)
                    .Font = New Font("Arial", 82, FontStyle.Italic)
                    .Left = 1
                    .Top = 35
                    ' The label spans the full page width reported by the builder, and CanGrow is
                    ' off, so its height stays at 76.
                    .Width = report.pageWidth
                    .Height = 76
                    .CanGrow = (1 = 0)
                    .TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft Or DevExpress.XtraPrinting.TextAlignment.TopCenter
                End With
                band.Controls.Add(xrLabel1)

                xrLabel1 = New DevExpress.XtraReports.UI.XRLabel
                With xrLabel1
                    .Text = ReportModule.TextBlocks.getBlock(projectName, "CLIENT CAPTION")
                    .Font = New Font("Arial", 13, FontStyle.Bold)
                    .Left = 379
                    .Top = 427
                    .Width = 4544
                    .Height = 334
                    .CanGrow = (1 = 0)
                    .TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft Or DevExpress.XtraPrinting.TextAlignment.TopCenter
                End With
                band.Controls.Add(xrLabel1)


                xrLabel1 = New DevExpress.XtraReports.UI.XRLabel
                With xrLabel1
                    .Text = ReportModule.TextBlocks.getBlock(projectName, "CLIENT NAME")
                    .Font = New Font("Arial", 13, FontStyle.Bold)
                    .Left = 379
                    .Top = 899
                    .Width = 4544
                    .Height = 172
                    .CanGrow = (1 = 0)
                    .TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft Or DevExpress.XtraPrinting.TextAlignment.TopCenter
                End With
                band.Controls.Add(xrLabel1)


                ' getImage can return Nothing. In that case the picture box falls back to
                ' ReportModule.LogoImage.
                Dim imgOK As Bitmap = ReportModule.TextBlocks.getImage(projectName, "DEEP LOGO")
                Dim picBox As New DevExpress.XtraReports.UI.XRPictureBox() With {
                    .Image = IIf(imgOK Is Nothing, ReportModule.LogoImage, imgOK),
                    .Left = 343,
                    .Top = 386,
                    .Width = 1560,
                    .Height = 38,
                    .Sizing = DevExpress.XtraPrinting.ImageSizeMode.CenterImage
                }
                band.Controls.Add(picBox)

                xrLabel1 = New DevExpress.XtraReports.UI.XRLabel
                With xrLabel1
                    .Text = ReportModule.TextBlocks.getBlock(projectName, "CLIENT INFO")
                    .Font = New Font("Arial", 8, FontStyle.Bold)
                    .Left = 19
                    .Top = 2979
                    .Width = report.pageWidth
                    .Height = 70
                    .CanGrow = (1 = 0)
                    .Multiline = (1 = 0)
                End With
                band.Controls.Add(xrLabel1)

                xrLabel1 = New DevExpress.XtraReports.UI.XRLabel()
                ' The label created here replaces the one created on the line above, and only this
                ' instance is configured and added.
                xrLabel1 = New DevExpress.XtraReports.UI.XRLabel()
                With xrLabel1
                    .Text = ReportModule.TextBlocks.getBlock(projectName, "INFO")
                    .Font = New Font("Arial", 12, FontStyle.Bold)
                    .Left = 1
                    .Top = 463
                    .Width = report.pageWidth
                    .Height = 54
                    .CanGrow = (1 = 0)
                    .Multiline = (1 = 0)
                End With
                band.Controls.Add(xrLabel1)

                ' The extra heading is added only when the warning count is greater than 1. A
                ' count of 1 adds nothing; a count of 2 adds the label.
                If UnitConversions.AnalysisWarningCount > 1 Then

                    Dim xrLabel3 As New DevExpress.XtraReports.UI.XRLabel()
                    xrLabel3 = New DevExpress.XtraReports.UI.XRLabel()
                    With xrLabel3
                        .Text = "SECTION LIST"
                        .Font = New Font("Arial", 12, FontStyle.Bold)
                        .Left = 1
                        .Top = 340
                        .Width = report.pageWidth
                        .Height = 54
                        .CanGrow = (1 = 0)
                        .Multiline = (1 = 0)
                    End With
                    band.Controls.Add(xrLabel3)

                End If

                ' Page Break
                Dim pageBreak As New DevExpress.XtraReports.UI.XRPageBreak
                ' The page break is placed at Top 1603 within the same band as the cover controls.
                pageBreak.Top = 1603
                band.Controls.Add(pageBreak)

                ' The result is returned by assigning to the function name, and the Catch assigns
                ' Nothing the same way.
                coverPage = report.getReport()

            Catch excep As Exception

                coverPage = Nothing

            End Try

        End Function

        '   INSERT DESIGN SECTIONS HEADING
        '   ------------------------------

        Public Shared Function dsHeading(ByVal totalPages As Integer) As DevExpress.XtraReports.UI.XtraReport

            ' Builds a heading page for the design sections: a title block, an optional second
            ' title, spacing, then a page break. It returns Nothing if anything throws.
            Try

                Dim title As String

                ' Initialize tool ...

                ReportModule.TextBlocks.ReplaceVariablesOnLoad = (1 = 0)
                ' This uses the same clamp as the cover page: totalPages below 1 becomes section
                ' id 1. The shared TextBlocks settings are changed before the blocks are read
                ' below.
                ReportModule.TextBlocks.DefaultSectionId = CInt(IIf(totalPages < 1, 1, totalPages))

                Dim report As New Reports.XtraReportBuilder
                With report

                    ' Insert text ...

                    .addSpace(65)
                    ' The title text comes from the "DS HEADING" group. Multiline and CanGrow are
                    ' turned off next, so the label keeps its given size whatever the text length.
                    Dim titleLabel As DevExpress.XtraReports.UI.XRLabel = .addLine(70, 340,
                             ReportModule.TextBlocks.getBlock("DS HEADING", "DS HEADING TITLE 1"),
                             New Font("Cambria", 54, FontStyle.Italic))
                    titleLabel.Multiline = (1 = 0)
                    titleLabel.CanGrow = (1 = 0)
                    .addSpace(15)

                    title = ReportModule.TextBlocks.getBlock("DS HEADING", "DS HEADING TITLE 2")        ' ADD TITLE IF ANY ...
                    ' The second title is added only when it is non-empty. VB's = treats Nothing
                    ' as equal to "", and Or evaluates both sides, so a Nothing title is skipped.
                    If Not (title Is Nothing Or title = "") Then
                        .addLines(1, title, BodyFont)
                    End If

                    ' A large vertical space follows the titles, and then the page break ends this
                    ' heading's page.
                    .addSpace(364)

                    ' Add page break
                    .addPageBreak()

                    dsHeading = .getReport()                   ' Return report

                End With

            Catch excep As Exception
                dsHeading = Nothing
            End Try

        End Function

        '   INSERT SUMMARY FIGURE FOR QUICK REFERENCE
        '   -----------------------------------------

        Public Shared Function quickSummaryScreen(ByVal sect As Integer,
                                                  ByVal stg As Integer) As DevExpress.XtraReports.UI.XtraReport

            ' Renders one excavation stage of one design section to a bitmap and adds it to a
            ' report. The image is wrapped in an info rectangle when FirstStartupFlag is set, and
            ' the function returns Nothing on any error.
            Dim report As New Reports.XtraReportBuilder

            Try

                ' Create image, copy in the original screen

                Dim newImage As New Bitmap(2120, 5172)
                ' mapGraph draws into newImage, and the drawing call below works through this
                ' Graphics object.
                Dim mapGraph As Graphics = Graphics.FromImage(newImage)
                Dim infoBit As Bitmap
                Dim notes As String = SummaryTableBuilder.ProjectFilePath

                ' Adjust notes to fit


                If notes.Length > 290 Then
                    ' Paths longer than 290 characters are shortened to 16 characters starting at
                    ' index 1, then " ... ", then the last 290 characters. For example, a
                    ' 400-character path becomes 16 + 5 + 290 = 311 characters.
                    notes = SummaryTableBuilder.ProjectFilePath.Substring(1, 16) & " ... " & SummaryTableBuilder.ProjectFilePath.Substring(notes.Length - 290)
                End If

                ' Insert section

                mapGraph.Clear(Color.White)
                ' The canvas is cleared to white just before this call, so the stage is drawn on a
                ' white background. The call receives the section, its stage stg, geometry and
                ' ground profile, and a drawing area of 2072 by 5172 inside the 2120 by 5172
                ' bitmap.
                SummaryTableBuilder.UpdateExcavationStages(CountryLookup.DesignSections(sect), mapGraph,
                                                           2072, 5172, CountryLookup.DesignSections(sect).Stages(stg), CountryLookup.DesignSections(sect).Geometry, CountryLookup.DesignSections(sect).GroundProfile, stg, UnitConversions.ActiveZoneCount, UnitConversions.MaxNodes - 54,
                                                           UnitConversions.ShowSplashOnStart, UnitConversions.UseDarkTheme, False, UnitConversions.MemberFlags, sect, True, True, 8, 8)


                ' Insert info rectangle if asked, else add the image to report

                If ReportModule.FirstStartupFlag Then
                    ' The info rectangle adds the stage name, the engineer and company from
                    ' GeneralInfo, the owner and version text, the shortened notes, and today's
                    ' date in the current culture's short format.
                    infoBit = Reports.Utils.insertInfoRectangle(newImage,
                                                       CountryLookup.DesignSections(sect).Stages(stg).Name,
                                                       CountryLookup.Project3D.GeneralInfo.Engineer,
                                                       CountryLookup.Project3D.GeneralInfo.Company,
                                                       ReportModule.InfoRectangles.infoRectOwner(), ReportModule.InfoRectangles.infoRectVersion(),
                                                       notes, Date.Now.ToShortDateString)
                    report.addImage(1, infoBit)
                Else
                    ' Without the flag, the plain drawing is added to the report unchanged.
                    report.addImage(1, newImage)
                End If


                ' The result is returned by assigning to the function name. A failure in any
                ' drawing step is caught, and the function returns Nothing instead.
                quickSummaryScreen = report.getReport

            Catch excep As Exception
                quickSummaryScreen = Nothing
            End Try

        End Function

    End Class

End Module
