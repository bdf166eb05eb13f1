Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module ReportModule

    ''' <summary>
    ''' A cover page is built and rendered. The template's general sections are then stacked into
    ''' one body report, whose pages follow the cover. Finally, the pages of every calculated design
    ''' section marked for the report are appended.
    ''' </summary>
    Public Function createReportFromTemplateSelDS(ByRef template As HelixPile.ReportTemplate, flag As Boolean) As XtraReport
        Try
            ' If no design sections exist there is nothing to report, and the method returns
            ' Nothing.
            If CountryLookup.DesignSections() Is Nothing Then
                Return Nothing
            End If

            Dim report As XtraReport = ReportBuilder.coverPage(-1)
            ' The cover is rendered here so its Pages collection exists before other reports'
            ' pages are appended to it.
            report.CreateDocument()

            Dim i As Integer
            Dim body As New XtraReport()
            ' The body starts with no bands. A single DetailBand then hosts every inserted
            ' sub-report.
            body.Bands.Clear()
            Dim detail As New DetailBand()
            detail.Height = BinaryResources.GetInt(1)
            body.Bands.Add(detail)

            Dim top As Integer = BinaryResources.GetInt(1)
            Dim sectionCount As Integer = template.sections.count()
            ' This flag is shared TextBlocks state and governs how text blocks loaded during the
            ' sub-reports are substituted.
            TextBlocks.ReplaceVariablesOnLoad = CBool(BinaryResources.GetInt(1))

            For j As Integer = BinaryResources.GetInt(1) To sectionCount - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' The flag is set again before each template section. Every section builder
                ' therefore starts from the same setting.
                TextBlocks.ReplaceVariablesOnLoad = CBool(BinaryResources.GetInt(1))
                Dim sectionId As Integer = template.sections.getSection(j)

                ' Template section IDs that match no Case are skipped silently. Every matching
                ' case inserts its report at the current top and moves top down by the same fixed
                ' step.
                Select Case sectionId
                    Case BinaryResources.GetInt(19)
                        Dim materials As XtraReport = ReportBuilder.structuralMaterials()
                        insertReport(body, materials, top, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                        top = top + BinaryResources.GetInt(77)
                    Case BinaryResources.GetInt(25)
                        Dim tiebacks As XtraReport = ReportBuilder.tiebacks()
                        insertReport(body, tiebacks, top, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                        top = top + BinaryResources.GetInt(77)
                    Case BinaryResources.GetInt(294) + 1
                        Dim basics As XtraReport = ReportBuilder.basicsAndUnits()
                        insertReport(body, basics, top, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                        top = top + BinaryResources.GetInt(77)
                    Case BinaryResources.GetInt(294) + 2
                        Dim scopeReport As XtraReport = ReportBuilder.scope()
                        insertReport(body, scopeReport, top, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                        top = top + BinaryResources.GetInt(77)
                    Case BinaryResources.GetInt(294) + 3
                        Dim referencesReport As XtraReport = ReportBuilder.references()
                        insertReport(body, referencesReport, top, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                        top = top + BinaryResources.GetInt(77)
                    Case BinaryResources.GetInt(294) + 4
                        Dim codesReport As XtraReport = ReportBuilder.codes()
                        insertReport(body, codesReport, top, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                        top = top + BinaryResources.GetInt(77)
                    Case BinaryResources.GetInt(294) + 5
                        Dim assumptions As XtraReport = ReportBuilder.generalAssumptions()
                        insertReport(body, assumptions, top, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                        top = top + BinaryResources.GetInt(77)
                    Case BinaryResources.GetInt(294) + 6
                        Dim parameters As XtraReport = ReportBuilder.designParameters()
                        insertReport(body, parameters, top, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                        top = top + BinaryResources.GetInt(77)
                    Case BinaryResources.GetInt(294) + 12
                        Dim helicals As XtraReport = ReportBuilder.Helicals()
                        insertReport(body, helicals, top, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                        top = top + BinaryResources.GetInt(77)
                End Select
            Next

            ' The body is rendered once, after all insertions, and its pages follow the cover's.
            body.CreateDocument()
            report.Pages.AddRange(body.Pages)

            Dim upper As Integer = CountryLookup.DesignSections().GetUpperBound(BinaryResources.GetInt(1))
            For i = BinaryResources.GetInt(1) To upper Step BinaryResources.GetInt(0)
                ' And evaluates both sides. A section needs both IsCalculated and IncludeInReport
                ' to be added.
                If CountryLookup.DesignSections(i).IsCalculated And CountryLookup.DesignSections(i).IncludeInReport Then
                    ' The Boolean arguments here come from resources 1 and 0, in the reverse order
                    ' of createSectionReport. A Nothing result is skipped.
                    Dim sectionReport As XtraReport = createReportFromTemplate(template, i, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(0)), flag)
                    If sectionReport IsNot Nothing Then
                        sectionReport.CreateDocument()
                        report.Pages.AddRange(sectionReport.Pages)
                    End If
                End If
            Next

            ' The same RTF export mode is set on every report this module returns.
            report.ExportOptions.Rtf.ExportMode = CType(BinaryResources.GetInt(1), RtfExportMode)
            Return report
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The first calculated section found supplies the base report. The other calculated sections'
    ''' pages are then appended to it, without the IncludeInReport filter used by the selection
    ''' variant.
    ''' </summary>
    Public Function createReportFromTemplateAllDS(ByRef template As HelixPile.ReportTemplate, flag As Boolean) As XtraReport
        Try
            If CountryLookup.DesignSections() Is Nothing Then
                Return Nothing
            End If

            Dim report As XtraReport = Nothing
            Dim i As Integer = BinaryResources.GetInt(1)
            ' This result is used only if no section is calculated. Otherwise the loop below
            ' replaces it.
            report = createReportFromTemplate(template, BinaryResources.GetInt(1), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)), flag)
            ' The scan stops at the first calculated section, and i keeps its index for the loop
            ' at the end.
            While i <= CountryLookup.DesignSections().GetUpperBound(BinaryResources.GetInt(1))
                If CountryLookup.DesignSections(i).IsCalculated Then
                    report = createReportFromTemplate(template, i, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)), flag)
                    Exit While
                End If
                i = i + BinaryResources.GetInt(0)
            End While

            If report Is Nothing Then
                Return Nothing
            End If

            report.CreateDocument()
            ' A report for the starting index is built again, and its pages are appended to the
            ' base.
            Dim other As XtraReport = createReportFromTemplate(template, BinaryResources.GetInt(1), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)), flag)
            report.Pages.AddRange(other.Pages)

            ' Sections after i are appended with the Boolean arguments swapped relative to the
            ' base report. A Nothing result is skipped.
            For j As Integer = i + BinaryResources.GetInt(0) To CountryLookup.DesignSections().GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If CountryLookup.DesignSections(j).IsCalculated Then
                    other = createReportFromTemplate(template, j, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(0)), flag)
                    If other IsNot Nothing Then
                        other.CreateDocument()
                        report.Pages.AddRange(other.Pages)
                    End If
                End If
            Next

            report.ExportOptions.Rtf.ExportMode = CType(BinaryResources.GetInt(1), RtfExportMode)
            Return report
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function createSectionReport(sectionIndex As Integer, ByRef data As ReportPrinting.ReportData, flag As Boolean) As XtraReport
        ' The shared default template is created lazily on first use and kept for later calls.
        If HelixPile.FRM_Reports.defaultTemplate Is Nothing Then
            HelixPile.FRM_Reports.defaultTemplate = New HelixPile.ReportTemplate()
        End If
        ' The ReportData argument is not passed on. Only the section index, the template and the
        ' flag reach createReportFromTemplate.
        Return createReportFromTemplate(HelixPile.FRM_Reports.defaultTemplate, sectionIndex, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)), flag)
    End Function

    Public Function createCurrentScreenReport(screenIndex As Integer, subIndex As Integer) As XtraReport
        ' This ensures the shared default template exists before the quick summary is built,
        ' although the summary call does not receive it.
        If HelixPile.FRM_Reports.defaultTemplate Is Nothing Then
            HelixPile.FRM_Reports.defaultTemplate = New HelixPile.ReportTemplate()
        End If
        Return createReportQuickSummaryScreen(screenIndex, subIndex)
    End Function

    Public Function createReportQuickSummaryScreen(screenIndex As Integer, subIndex As Integer) As XtraReport
        Try
            ' If quickSummaryScreen returns Nothing, the next line throws, and the Catch returns
            ' Nothing.
            Dim report As XtraReport = ReportBuilder.quickSummaryScreen(screenIndex, subIndex)
            report.ExportOptions.Rtf.ExportMode = CType(BinaryResources.GetInt(1), RtfExportMode)
            Return report
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Partial Public Class ReportBuilder

        Public Const DefaultOffset As Integer = 0

        Public Const BorderThickness As Integer = 2

        Public Const NoMargin As Integer = 0
        Public Const BodyFontSize As Integer = 14

        Public Const ContentWidth As Integer = 600

        Public Const NoIndent As Integer = 0
        Public Const ColumnSu As Integer = 16
        Public Const ColumnCount As Integer = 16

        Public Const ChartHeight As Integer = 500

        Public Const FirstIndex As Integer = 0
        Public Const LeftPadding As Integer = 0
        Public Const ColumnCount2 As Integer = 16
        Public Const ValueWidth As Integer = 500

        Public Const KindFirst As Integer = 1
        Public Const KindSecond As Integer = 2
        Public Const KindThird As Integer = 3
        Public Const KindFourth As Integer = 4
        Public Const KindFifth As Integer = 5

        Public Const AlignLeft As Integer = 0
        Public Const AlignCenter As Integer = 1
        Public Const AlignRight As Integer = 2
        Public Const AlignJustify As Integer = 3
        Public Const AlignFill As Integer = 5

        ''' <summary>
        ''' The fonts are created once, at type initialisation, from resource sizes and styles. They
        ''' are shared by every report builder method in this class.
        ''' </summary>
        Public Shared TitleFont As New System.Drawing.Font(vbNullString, BinaryResources.GetFloat(18), CType(BinaryResources.GetInt(0), FontStyle))
        Public Shared BodyFont As New System.Drawing.Font(vbNullString, BinaryResources.GetFloat(86), CType(BinaryResources.GetInt(1), FontStyle))
        Public Shared SectionFont As New System.Drawing.Font(vbNullString, BinaryResources.GetFloat(13), CType(BinaryResources.GetInt(1), FontStyle))
        Public Shared TableFont As New System.Drawing.Font(vbNullString, BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
        Public Shared NoteFont As New System.Drawing.Font(vbNullString, BinaryResources.GetFloat(4), CType(BinaryResources.GetInt(1), FontStyle))
        Public Shared AccentColor As Object = System.Drawing.Color.LightCyan
        Public Shared BorderColor As Object = System.Drawing.Color.White
        Public Shared GridColor As Object = System.Drawing.Color.LightCyan

        Public Shared Sub initialize()


        End Sub
        ''' <summary>
        ''' The result slots are filled by index, not in statement order. Slots left unset are
        ''' Nothing, and String.Concat treats them as empty strings.
        ''' </summary>
        Public Shared Function structuralMaterialString(ByRef material As MaterialRoutines.Material) As String
            Dim ret(BinaryResources.GetInt(16) - 1) As String


            ret(BinaryResources.GetInt(1)) = SelectConfigText(TextDecoder.Decode("", 59926))
            ret(BinaryResources.GetInt(0)) = material.Name
            ret(BinaryResources.GetInt(3)) = vbNewLine
            ret(BinaryResources.GetInt(2)) = SelectConfigText(TextDecoder.Decode("", 61638))

            ' The config key is a decoded prefix followed by the material type number offset by a
            ' resource value. Each material type therefore maps to its own text entry.
            ret(BinaryResources.GetInt(15)) = SelectConfigText(TextDecoder.Decode("", 60487) + CStr(BinaryResources.GetInt(45) + material.Type))

            Return String.Concat(ret)

        End Function

        ''' <summary>
        ''' This builds a table of contents: a bordered title, then one line per template section,
        ''' named through SelectSecondaryConfigText.
        ''' </summary>
        Public Shared Function index(ByRef template As HelixPile.ReportTemplate) As XtraReport
            Try


                Dim t As New Reports.XtraReportBuilder

                Dim tim As DevExpress.XtraReports.UI.XRLabel
                tim = t.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), SelectConfigTextByIndex(BinaryResources.GetInt(68)), TitleFont)
                tim.Borders = CType(BinaryResources.GetInt(19), DevExpress.XtraPrinting.BorderSide)
                tim.BorderWidth = BinaryResources.GetFloat(2)

                For i As Integer = BinaryResources.GetInt(1) To template.sections.count() - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    t.addLine(BinaryResources.GetInt(27), SelectSecondaryConfigText(template.sections.getSection(i)), SectionFont)

                Next

                ' The trailing page break makes the content that follows this index start on a new
                ' page.
                t.addPageBreak()

                Return t.getReport()

            Catch ex As Exception

                ' Any failure, such as a template without sections, gives Nothing instead of a
                ' partial index.
                Return Nothing

            End Try

        End Function

    End Class
End Module
