' Builds DevExpress XtraReport documents for design sections. The main builder walks a
' ReportTemplate's ordered section ids and asks ReportBuilder for one sub-report per recognised
' id. insertReport then stacks each sub-report as an XRSubreport in the report's detail band, at a
' running vertical position that advances after each inserted piece. The thin entry functions
' first make sure FRM_Reports.defaultTemplate exists, creating it lazily so later calls share one
' instance. The main builder also refreshes the shared LogoImage and sets
' TextBlocks.ReplaceVariablesOnLoad and DefaultSectionId before building sub-reports, and it turns
' any failure into a Nothing result instead of an exception.
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

Partial Module ReportModule

#Region "Reports"

#Region "Settings Summary Reports"

    Function createQuickSummaryAllDSReport(ByRef data As ReportPrinting.ReportData) As XtraReport

        ' The template is created only when absent and is stored on FRM_Reports, so every later
        ' call, from this or the sibling entry functions, reuses the same instance instead of
        ' replacing it.
        If FRM_Reports.defaultTemplate Is Nothing Then
            FRM_Reports.defaultTemplate = New ReportTemplate
        End If

        Return createReportQuickSummaryAllDS()

    End Function

    Function createReportQuickSummaryAllDS() As XtraReport

        Dim report As XtraReport

        Return report

    End Function

    ''' <summary>
    ''' Wrapper that ensures the default template exists and forwards num and standardContent. The
    ''' defaults differ: standardContent defaults to False here but to True in
    ''' createReportQuickSummary. So a call with no arguments passes num 1 and standardContent
    ''' False, while customProject is not passed and keeps its True default.
    ''' </summary>
    Function createQuickSummaryReport(Optional ByVal num As Integer = 1, Optional ByRef data As ReportPrinting.ReportData = Nothing, Optional ByVal standardContent As Boolean = False) As XtraReport

        If FRM_Reports.defaultTemplate Is Nothing Then
            FRM_Reports.defaultTemplate = New ReportTemplate()
        End If

        Return createReportQuickSummary(num, standardContent)


    End Function

    Function createReportQuickSummary(Optional ByVal num As Integer = 1, Optional ByVal standardContent As Boolean = True, Optional ByVal customProject As Boolean = True) As XtraReport

        Dim report As XtraReport
        Return report

    End Function

    ''' <summary>
    ''' Builds the all-sections report from the shared default template, which is created first if
    ''' absent so it is never Nothing when passed on; includeIndex defaults to False and is
    ''' forwarded unchanged.
    ''' </summary>
    Function createAllSectionsReport(ByRef data As ReportPrinting.ReportData, Optional includeIndex As Boolean = False) As XtraReport

        If FRM_Reports.defaultTemplate Is Nothing Then
            FRM_Reports.defaultTemplate = New ReportTemplate()
        End If

        Return createReportFromTemplateAllDS(FRM_Reports.defaultTemplate, includeIndex)


    End Function

    ''' <summary>
    ''' Places subreportSource as an XRSubreport inside the report's detail band at vertical
    ''' position pos, optionally with page breaks; every section case in createReportFromTemplate
    ''' appends its content through this. Positions are band-relative, so the caller must advance
    ''' pos between calls or pieces land on top of each other.
    ''' </summary>
    Function insertReport(ByRef report As XtraReport, ByRef subreportSource As XtraReport, ByVal pos As Integer, ByVal pgbrk As Boolean, ByVal pgbrk_eor As Boolean) As Boolean

        Dim band As DetailBand
        Dim subreportA As XRSubreport
        Dim pagebreak As XRPageBreak

        ' Reuses the first existing detail band so consecutive calls stack into one band; only a
        ' report without one gets a new band, which is added to the report passed ByRef.
        band = report.Bands.GetBandByType(GetType(DetailBand))

        If band Is Nothing Then
            band = New DetailBand()
            report.Bands.Add(band)
        End If

        ' Height only ever grows: the band is stretched so the offset below pos fits, but a band
        ' already taller is left as is, keeping room for pieces inserted earlier.
        If band.Height < pos + BinaryResources.GetInt(19) Then
            band.Height = pos + BinaryResources.GetInt(19)
        End If

        subreportA = New XRSubreport()
        subreportA.ReportSource = subreportSource
        subreportA.Top = pos + BinaryResources.GetInt(15)
        band.Controls.Add(subreportA)

        ' Each page break is a separate control at its own offset from pos, so one, both or
        ' neither may be added depending on the two flags.
        If pgbrk = True Then
            pagebreak = New XRPageBreak()
            pagebreak.Top = pos + BinaryResources.GetInt(3)
            band.Controls.Add(pagebreak)
        End If

        If pgbrk_eor = True Then
            pagebreak = New XRPageBreak()
            pagebreak.Top = pos + BinaryResources.GetInt(17)
            band.Controls.Add(pagebreak)
        End If

        ' The result is True on every path that returns; a failure such as a null report surfaces
        ' as an exception, not as False.
        Return True

    End Function


    ''' <summary>
    ''' Loads a template from templateFile and hands it to the ReportTemplate overload. Arguments
    ''' are positional, so standardContent arrives there as addinputsummary, which decides whether
    ''' the section heading and the section-specific pass are produced.
    ''' </summary>
    Function createReportFromTemplate(ByRef templateFile As String, ByVal secnum As Integer, Optional ByVal add_index As Boolean = True, Optional standardContent As Boolean = True, Optional customProject As Boolean = True) As XtraReport

        Dim template As ReportTemplate

        Try

            template = New ReportTemplate()
            template.load(templateFile)

            ' Because template is typed ReportTemplate, this resolves to the other overload rather
            ' than recursing into this one.
            Return createReportFromTemplate(template, secnum, add_index, standardContent, customProject)

        Catch ex As Exception
            ' A failure loading the file yields Nothing, the same value the other overload returns
            ' for an uncalculated section or a build error, so callers cannot tell these cases
            ' apart.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Main builder for one design section secnum. The section must be calculated before anything
    ''' else happens; then the logo is refreshed, the detail band is created, and an index pass and
    ''' a section pass run over the template's sections. Both passes insert sub-reports through a
    ''' shared pos that only grows. The page header with page info and the report header are added
    ''' between the two passes. Any exception makes the call return Nothing.
    ''' </summary>
    Function createReportFromTemplate(ByRef template As ReportTemplate, ByVal secnum As Integer, Optional ByVal add_index As Boolean = True, Optional ByVal addinputsummary As Boolean = True, Optional ByVal customProject As Boolean = True) As XtraReport

        Dim report As XtraReport
        Dim band As PageHeaderBand
        Dim band2 As ReportHeaderBand
        Dim band3 As DetailBand
        Dim pageinfo1 As XRPageInfo
        Dim pos As Integer
        Dim i, count As Integer
        Dim subreport As XRSubreport
        Dim di As SummaryTableBuilder.DesignSection

        Try

            '' check if section is calculated

            di = CountryLookup.DesignSections(secnum)
            ' The DesignSections lookup sits inside the Try, so an invalid secnum also ends as
            ' Nothing; a section that is not calculated returns Nothing before any report object
            ' is created.
            If Not di.IsCalculated Then
                Return Nothing
            End If

            Try
                ' A user-specific logo is looked for first, under a special folder chosen by
                ' casting a BinaryResources integer to Environment.SpecialFolder.
                Dim It As String = System.Environment.GetFolderPath(CType(BinaryResources.GetInt(16), Environment.SpecialFolder)).ToString & " ../DeepSoilProject/settings/logo.bmp"
                ' The file name is completed from UnitConversions.FileNameZ and a decoded suffix,
                ' so the path depends on that shared value at the time of the call.
                It = It + UnitConversions.FileNameZ + TextDecoder.Decode("", 59597)
                ' Only an existing file replaces LogoImage, and any error while reading it is
                ' swallowed, so a bad or missing logo never stops the report.
                If My.Computer.FileSystem.FileExists(It) Then

                    LogoImage = CType(Image.FromFile(It), Bitmap)
                End If
            Catch ex As Exception
            End Try

            Try

                ' LogoImage is not declared in this method, so a logo loaded by an earlier call
                ' survives here and the bundled images are only tried when none is held yet.
                If LogoImage Is Nothing Then
                    LogoImage = CType(Image.FromFile(Application.StartupPath + " /reporting_pg55.bmp"), Bitmap)
                End If

            Catch ex As Exception
                ' If the first bundled image fails to load, a second file from the startup folder
                ' is tried; when that also fails LogoImage is set to Nothing and the report is
                ' built without a logo.
                Try

                    If LogoImage Is Nothing Then
                        LogoImage = CType(Image.FromFile(Application.StartupPath + " /reporting_large.bmp"), Bitmap)
                    End If

                Catch
                    LogoImage = Nothing
                End Try
            End Try

            ' TextBlocks settings are shared state that the sub-report builders may read, so they
            ' are set before any builder runs; DefaultSectionId records which section this report
            ' is for.
            TextBlocks.ReplaceVariablesOnLoad = BinaryResources.GetInt(0) <> 0
            TextBlocks.DefaultSectionId = secnum

            report = New XtraReport()

            ' Starts from an empty band collection, so only the bands added below exist on the
            ' report.
            report.Bands.Clear()

            ' The page header is filled with page info later and joins the report only after the
            ' index pass.
            band = New PageHeaderBand()
            band.Height = BinaryResources.GetInt(1)
            ' pos is the running top offset handed to insertReport; it starts from the same value
            ' as the band height and grows by a fixed step after each inserted sub-report, while
            ' sections that insert nothing leave it unchanged.
            pos = BinaryResources.GetInt(1)
            count = template.sections.count()
            TextBlocks.ReplaceVariablesOnLoad = BinaryResources.GetInt(1) <> 0
            ' This detail band is added before any insertion so insertReport finds it by type and
            ' stacks every sub-report into it instead of creating a band of its own.
            band3 = New DetailBand()
            band3.Height = BinaryResources.GetInt(1)
            report.Bands.Add(band3)

            ' The index pass, run only when add_index is set, emits pieces whose builders take no
            ' secnum.
            If add_index Then

                ' Loop bounds come from BinaryResources, with the upper end offset from the
                ' template's section count; getSection(i) yields the id stored at each position,
                ' so the report follows the template's order.
                For i = BinaryResources.GetInt(1) To count - BinaryResources.GetInt(0)
                    ' The flag is reset before each builder, so a change one builder makes cannot
                    ' carry over into the next section.
                    TextBlocks.ReplaceVariablesOnLoad = BinaryResources.GetInt(1) <> 0
                    Dim sectionid = template.sections.getSection(i)
                    ' Ids are matched against BinaryResources base values plus offsets; VB runs
                    ' only the first matching Case, and an id that matches none adds nothing and
                    ' leaves pos unchanged.
                    Select Case sectionid

                        Case BinaryResources.GetInt(19) ' structural materials
                            Dim subreports = ReportBuilder.structuralMaterials()
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            ' Every inserted piece advances pos by the same step, so after three
                            ' inserted pieces pos equals its start plus three steps, however tall
                            ' each piece actually renders.
                            pos += BinaryResources.GetInt(77)
                        Case BinaryResources.GetInt(25) 'tiebacks
                            Dim subreports = ReportBuilder.tiebacks()
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)
                        ' This id is accepted but emits nothing and does not advance pos.
                        Case BinaryResources.GetInt(294)

                        Case BinaryResources.GetInt(294) + 1
                            Dim subreports = ReportBuilder.basicsAndUnits()
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)
                        Case BinaryResources.GetInt(294) + 2
                            Dim subreports = ReportBuilder.scope()
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)
                        Case BinaryResources.GetInt(294) + 3
                            Dim subreports = ReportBuilder.references()
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)
                        Case BinaryResources.GetInt(294) + 4
                            Dim subreports = ReportBuilder.codes()
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)
                        Case BinaryResources.GetInt(294) + 5 ' general assumptions
                            Dim subreports = ReportBuilder.generalAssumptions()
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)
                        Case BinaryResources.GetInt(294) + 6 ' design parameters
                            Dim subreports = ReportBuilder.designParameters()
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)
                        Case BinaryResources.GetInt(294) + 12 'Helicals
                            Dim subreports = ReportBuilder.Helicals()
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)


                    End Select

                Next
            End If

            ' The page info control goes into the page header so it repeats on every page; what it
            ' shows is chosen by casting a BinaryResources integer to PageInfo.
            pageinfo1 = New XRPageInfo
            pageinfo1.Font = ReportBuilder.SectionFont

            pageinfo1.PageInfo = CType(BinaryResources.GetInt(3), DevExpress.XtraPrinting.PageInfo)
            pageinfo1.Left = BinaryResources.GetInt(2618)

            pageinfo1.Top = BinaryResources.GetInt(1)
            pageinfo1.Width = BinaryResources.GetInt(291)
            pageinfo1.Height = BinaryResources.GetInt(71)

            band.Controls.Add(pageinfo1)

            ' The page header is added only now, after its page info control exists.
            report.Bands.Add(band)

            ' This report was cleared and has no report header added so far, so one is created
            ' here; its height is then extended to leave room for the section heading subreport.
            band2 = report.Bands.GetBandByType(GetType(ReportHeaderBand))

            If band2 Is Nothing Then
                band2 = New ReportHeaderBand()
                band2.Height = BinaryResources.GetInt(19)
                report.Bands.Add(band2)
            End If
            band2.Height = band2.Height + BinaryResources.GetInt(70)

            report.Bands.Add(band3)

            ' The section pass, gated by addinputsummary, first puts the section heading in the
            ' report header. It then walks the same template sections again and emits
            ' secnum-specific pieces into the same detail band. pos continues from the index pass,
            ' so these pieces follow the index pieces.
            If addinputsummary Then
                subreport = New XRSubreport()
                subreport.ReportSource = ReportBuilder.dsHeading(secnum)
                band2.Controls.Add(subreport)

                For i = BinaryResources.GetInt(1) To count - BinaryResources.GetInt(0)
                    TextBlocks.ReplaceVariablesOnLoad = BinaryResources.GetInt(1) <> 0
                    Dim sectionid = template.sections.getSection(i)
                    Select Case sectionid

                        Case BinaryResources.GetInt(16) ' design codes
                            Dim subreports = ReportBuilder.designCodes(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(16) + 1 ' soil layers
                            Dim subreports = ReportBuilder.soilLayersForHelicals()
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(16) + 2 ' soil types
                            Dim subreports = ReportBuilder.soilTypes(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        ' This id is accepted but emits nothing and does not advance pos.
                        Case BinaryResources.GetInt(26)

                        Case BinaryResources.GetInt(71) ' stage sketches
                            Dim subreports = ReportBuilder.stageSketches(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 1 '' Stage Assumptions
                            Dim subreports = ReportBuilder.stageAssumptions(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 2 ' support properties
                            Dim subreports = ReportBuilder.supportProperties(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 3 '' quick summary
                            ' The two Boolean flags here are derived from BinaryResources;
                            ' ExtendedSummary below receives the same pair.
                            Dim subreports = ReportBuilder.quickSummary(secnum, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 8 ' line loads
                            Dim subreports = ReportBuilder.lineLoads(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 9 ' surcharges
                            Dim subreports = ReportBuilder.surcharges(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 12 ' reactions
                            ' Reactions, stress checks and capacities are skipped when the section
                            ' has no Anchors3, and pos is not advanced for them.
                            If di.Anchors3 IsNot Nothing Then
                                Dim subreports = ReportBuilder.reactions(secnum)
                                insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                                pos += BinaryResources.GetInt(77)
                            End If

                        Case BinaryResources.GetInt(71) + 13 ' stress checks
                            If di.Anchors3 IsNot Nothing Then
                                Dim subreports = ReportBuilder.stressChecks(secnum)
                                insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                                pos += BinaryResources.GetInt(77)
                            End If

                        Case BinaryResources.GetInt(71) + 14 ' capacities
                            If di.Anchors3 IsNot Nothing Then
                                Dim subreports = ReportBuilder.capacities(secnum)
                                insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                                pos += BinaryResources.GetInt(77)
                            End If

                        Case BinaryResources.GetInt(71) + 16 ' shading graphs
                            ' The shading graph cases share one builder and differ only in the
                            ' first argument, a BinaryResources integer that the builder receives
                            ' alongside secnum.
                            Dim subreports = ReportBuilder.shadingGraphs(BinaryResources.GetInt(1), secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 17
                            Dim subreports = ReportBuilder.shadingGraphs(BinaryResources.GetInt(0), secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 18
                            Dim subreports = ReportBuilder.shadingGraphs(BinaryResources.GetInt(3), secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 19
                            Dim subreports = ReportBuilder.shadingGraphs(BinaryResources.GetInt(2), secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 20
                            Dim subreports = ReportBuilder.shadingGraphs(BinaryResources.GetInt(15), secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 21
                            Dim subreports = ReportBuilder.shadingGraphs(BinaryResources.GetInt(16), secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        ' The index sub-report is built from the whole template rather than from
                        ' the section number.
                        Case BinaryResources.GetInt(71) + 33 ' index
                            Dim subreports = ReportBuilder.index(template)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 34 '' extended summary
                            Dim subreports = ReportBuilder.ExtendedSummary(secnum, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 41 ' seismic
                            Dim subreports = ReportBuilder.seismic(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 52 ' failure modes
                            Dim subreports = ReportBuilder.stageSketchesFailureModes(secnum, BinaryResources.GetInt(1))
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 53 ' load groups
                            ' Some builders take the DesignSections(secnum) entry itself instead
                            ' of the section number.
                            Dim subreports = ReportBuilder.LoadGroupData(CountryLookup.DesignSections(secnum), secnum, BinaryResources.GetInt(1))
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 54 ' depth analysis
                            Dim subreports = ReportBuilder.stageSketchesWithDepthAnalysis(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 55 ' settlement analysis
                            Dim subreports = ReportBuilder.stageSketchesWithSettlementAnalysis(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 56 ' p-y response
                            Dim subreports = ReportBuilder.InsertPYresponse(CountryLookup.DesignSections(secnum))
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 57 ' installation torque
                            ' Unlike the reactions cases, this case and the stress point cases
                            ' index Anchors3 without a Nothing check, so they rely on it being
                            ' present; an exception here reaches the outer Catch and the whole
                            ' call returns Nothing.
                            Dim subreports = ReportBuilder.InstallationTorqueTable(CountryLookup.DesignSections(secnum).Anchors3(BinaryResources.GetInt(1)), secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 58 ' plate results
                            Dim subreports = ReportBuilder.stagePlateResults(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 59 ' stress points along pile
                            Dim subreports = ReportBuilder.StressPointsAlongPile(CountryLookup.DesignSections(secnum).Anchors3(BinaryResources.GetInt(1)), secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 60 ' critical stage equations
                            Dim subreports = ReportBuilder.InsertPileStageEquationsCritical(CountryLookup.DesignSections(secnum))
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 61 ' lateral analysis results
                            Dim subreports = ReportBuilder.stageSketchesLateralAnalysisResultsFull(secnum, BinaryResources.GetInt(1))
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 62 ' lateral stress points along pile
                            Dim subreports = ReportBuilder.StressPointsAlongPileLateral(CountryLookup.DesignSections(secnum).Anchors3(BinaryResources.GetInt(1)), secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 63 ' lateral stress point tables
                            ' This builder also receives di, the section entry fetched at the
                            ' start of the method.
                            Dim subreports = ReportBuilder.StressPointsAlongPileLateralTableResults(CountryLookup.DesignSections(secnum).Anchors3(BinaryResources.GetInt(1)), secnum, di)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 65 'Pile GroupStage Summary Results
                            Dim subreports = ReportBuilder.PileGroupStageSummaryResults(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 66
                            Dim subreports = ReportBuilder.PileGroupLateralPileResultGraphs(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 67
                            Dim subreports = ReportBuilder.PileGroupPileCapMomentContours(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 68
                            Dim subreports = ReportBuilder.PileGroupPileCapShearContours(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 69
                            Dim subreports = ReportBuilder.PileGroupPileCapLateralContours(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 70
                            Dim subreports = ReportBuilder.PileGroupPileCapDZcontours(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 71
                            Dim subreports = ReportBuilder.PileGroupPileIndividualStageSummary(CountryLookup.DesignSections(secnum))
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 72 ' pile cap input
                            Dim subreports = ReportBuilder.PileGroupPileCapInput(secnum)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 73 'lateral pile caps slab strips
                            ' Slab strips and punching checks both take a second Boolean derived
                            ' from BinaryResources.
                            Dim subreports = ReportBuilder.PileCapSlabStripsSummaryResults(secnum, BinaryResources.GetInt(0) <> 0)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)

                        Case BinaryResources.GetInt(71) + 74 ' punching checks
                            Dim subreports = ReportBuilder.PileCapPunchingChecks(secnum, BinaryResources.GetInt(0) <> 0)
                            insertReport(report, subreports, pos, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                            pos += BinaryResources.GetInt(77)


                    End Select

                Next

            End If

            ' The RTF export mode comes from a BinaryResources integer cast to RtfExportMode and
            ' only affects how the finished report exports to RTF.
            report.ExportOptions.Rtf.ExportMode = CType(BinaryResources.GetInt(1), RtfExportMode)
            Return report


        Catch ex As Exception
            ' Any exception during building, including one thrown by a sub-report builder,
            ' discards the partial report and returns Nothing.
            Return Nothing
        End Try

    End Function

#End Region


#End Region


End Module
