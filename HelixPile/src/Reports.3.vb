' Assembles DevExpress XtraReport documents for pile design sections from a ReportTemplate, whose
' ordered list of section codes decides which sub-reports appear and in what order.
' createReportFromTemplate does the core work for one design section. It walks the template once
' for project-wide (global) codes and once for section-specific (local) codes, asks SubReport for
' each piece and places it with InsertReport. The multi-section builders render each part with
' CreateDocument and append its pages into one report, so every part must be rendered before its
' pages are copied. Shared state (logoImage, the ReportContent flags, FRM_Reports.defaultTemplate)
' is set along the way and outlives a single call.
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_DesignSectionStageResults_Helper
Imports HelixPile.MOD_DesignSectionStageResults_Stress
Imports HelixPile.MOD_Loads
Imports HelixPile.MOD_PileClass
Imports DevExpress.XtraReports.UI
Imports System.Drawing


Imports System.Windows.Forms
Imports DeepCore.Math.mod3D
Imports HelixPile.MOD_3D_Project
Imports HelixPile.NewMod3D

Partial Module Reports

    ' Report section codes under the names an older list gave them: the codes of FRM_Reports that
    ' their names tell (the stage lateral results, the helical piles' section).
    Public Enum ReportSectionEnum As Integer
        ''' <summary>
        ''' Holds the same value as FRM_Reports.SECN_STAGE_LATERALRESULTS, so either name can be
        ''' used where section codes are compared.
        ''' </summary>
        lateralResults = FRM_Reports.SECN_STAGE_LATERALRESULTS
        ''' <summary>
        ''' Holds the same value as FRM_Reports.SECN_HELICAL; the local pass of
        ''' createReportFromTemplate lists it with an empty body, so the helical section comes only
        ''' from the global pass.
        ''' </summary>
        HelixGeometry = FRM_Reports.SECN_HELICAL
    End Enum

    ''' <summary>
    '''  create Report From a Template
    ''' </summary>
    ''' <param name="templ"></param>
    ''' <param name="dsIndex"></param>
    ''' <returns></returns>
    Public Function createReportFromTemplate(ByRef templ As ReportTemplate, dsIndex As Integer,
                                             OptionIncludeGlobal As Boolean, OptionIncludeLocal As Boolean,
                                             OptionIncludeWallElementsB As Boolean) As XtraReport

        ' Builds the report for design section dsIndex and returns Nothing when that section is
        ' not calculated or when any step throws, because the outer Catch takes every exception.
        ' With OptionIncludeGlobal it adds the project-wide sections; with OptionIncludeLocal it
        ' adds the section heading and the section-specific parts. Both passes read the template's
        ' codes in template order, so the output follows the template rather than the order of the
        ' Case list, and a code neither pass handles is skipped.
        Try
            Dim i_i As Integer = 0

            Dim ds As SummaryTableBuilder.DesignSection
            ' DesignSections must hold an entry at dsIndex; an index out of range throws and ends
            ' in the outer Catch.
            ds = MOD_3D_Project.DesignSections(dsIndex)

            ' An uncalculated section gets no report at all, so callers must check the result for
            ' Nothing.
            If Not ds.IsCalculated Then
                Return Nothing
            End If

            'load logo
            Try
                ' Looks for a user logo under the Documents folder first; the path is joined by
                ' plain concatenation, so TemporaryFilesDirectory has to end with a backslash for
                ' "Default\logoDefault.jpg" to land inside it.
                Dim folder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).ToString + "\"
                folder = folder + TemporaryFilesDirectory + "Default\logoDefault.jpg"
                ' The existence check avoids the missing-file exception, but a file that exists
                ' and cannot be read still throws, is swallowed by the empty Catch, and leaves
                ' logoImage as it was.
                If My.Computer.FileSystem.FileExists(folder) Then

                    logoImage = Drawing.Bitmap.FromFile(folder)

                End If
            Catch ex As Exception

            End Try

            Try
                ' logoImage is not local, so once any logo has loaded, later calls skip these
                ' startup-folder fallbacks.
                If logoImage Is Nothing Then
                    'then try to find logo on startup folder
                    logoImage = Drawing.Bitmap.FromFile(Application.StartupPath & "\..\Icons\logo.JPG")
                End If
            Catch ex As Exception

                ' Reached only when the first fallback throws, for example when the file under
                ' ..\Icons is missing; it tries the Icons folder beside the executable, and if
                ' that also fails it sets logoImage to Nothing.
                Try
                    If logoImage Is Nothing Then
                        logoImage = Drawing.Bitmap.FromFile(Application.StartupPath & "\Icons\logo.JPG")
                    End If
                Catch ex2 As Exception
                    logoImage = Nothing
                End Try
            End Try

            ' Variable replacement is switched on only briefly and set back to False before any
            ' sub-report is built, while defaultDesignSectionIndex is set to dsIndex ahead of
            ' every builder call below.
            ReportContent.enableVariableReplacement = True
            ReportContent.defaultDesignSectionIndex = dsIndex

            Dim rep As New XtraReport
            With rep
                ' Clears the default bands so the report holds only the bands added below.
                .Bands.Clear()

                'add page header and footer
                Dim ph As New PageHeaderBand
                ' Starts at zero height; the page-number control added after the global pass is
                ' its only content.
                ph.Height = 0
                ' y is handed to InsertReport with each sub-report and then raised by 32, so the
                ' first three inserted parts receive 0, 32 and 64 unless InsertReport changes it.
                Dim y As Integer = 0
                Dim h As Single
                Dim sect = 0
                ' sectCount comes from the template; with an empty template both passes add
                ' nothing and the report holds only its bands and the heading.
                Dim sectCount = templ.sections.count()
                ReportContent.enableVariableReplacement = False


                Dim det As New DetailBand
                det.Height = 0
                rep.Bands.Add(det)


                'GLOBAL ASSUMPTION SECTION
                If OptionIncludeGlobal Then
                    ' Global pass: visits every template entry but acts only on the project-wide
                    ' codes below, and local codes fall through the Select with no effect.
                    ' Variable replacement is reset to False before each entry, so a value left by
                    ' the previous builder never carries into the next.
                    For ii As Integer = 0 To sectCount - 1
                        ReportContent.enableVariableReplacement = False
                        Select Case templ.sections.getSection(ii)
                            Case FRM_Reports.SECN_BASICS_AND_UNITS
                                Dim r As XtraReport = SubReport.basicsAndUnits()
                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_SCOPE
                                Dim r As XtraReport = SubReport.scope()
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_REFERENCES
                                Dim r As XtraReport = SubReport.references()
                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_CODES
                                Dim r As XtraReport = SubReport.codes()
                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_GENERAL_ASSUMPTIONS
                                Dim r As XtraReport = SubReport.generalAssumptions()
                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_DESIGN_PARAMETERS
                                Dim r As XtraReport = SubReport.designParameters()
                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_STRUCTURAL_MATERIALS
                                Dim r As XtraReport = SubReport.structuralMaterials()
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_TIEBACKS
                                Dim r As XtraReport = SubReport.tiebacks()
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_HELICAL
                                Dim g As XtraReport = SubReport.Helicals()
                                InsertReport(rep, g, y, False, False)
                                y += 32
                        End Select

                    Next
                End If


                ' Shows the current page number with the total page count; at Left 580 and Width
                ' 64 the control ends at 644.
                Dim headerPageNum As New XRPageInfo()
                headerPageNum.Font = SubReport.TABLE_TITLE_FONT
                headerPageNum.PageInfo = DevExpress.XtraPrinting.PageInfo.NumberOfTotal

                headerPageNum.Left = 580
                headerPageNum.Top = 0
                headerPageNum.Width = 64
                headerPageNum.Height = 25
                ph.Controls.Add(headerPageNum)

                rep.Bands.Add(ph)
                Dim rh As ReportHeaderBand

                ' An existing report header band is reused; only when the report has none is a new
                ' band of height 8 added.
                rh = CType(rep.Bands.GetBandByType(GetType(ReportHeaderBand)), ReportHeaderBand)
                If rh Is Nothing Then
                    rh = New ReportHeaderBand
                    rh.Height = 8
                    rep.Bands.Add(rh)
                End If

                ' Adds 24 to whatever height the header has, so a newly created header ends up 32
                ' high; the local pass puts the design-section heading into this band.
                rh.Height += 24
                rep.Bands.Add(det)

                'LOCAL ASSUMPTION SECTION
                If OptionIncludeLocal Then

                    ' The local pass first puts this design section's heading sub-report into the
                    ' report header, ahead of the section-specific parts.
                    Dim headingSubreport As New XRSubreport
                    headingSubreport.ReportSource = SubReport.dsHeading(dsIndex)
                    rh.Controls.Add(headingSubreport)

                    ' Same template walk as the global pass, now acting only on section-specific
                    ' codes; most builders take dsIndex, a few take the DesignSection object or
                    ' its first pile in Anchors3.
                    For ii As Integer = 0 To sectCount - 1
                        ReportContent.enableVariableReplacement = False
                        Select Case templ.sections.getSection(ii)
                            Case FRM_Reports.SECN_SUMMARY_TABLES
                                Dim r As XtraReport = SubReport.ExtendedSummary(dsIndex, True, True)
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_QUICK_SUMMARY
                                Dim r As XtraReport = SubReport.quickSummary(dsIndex, True, True)
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_INDEX
                                Dim r As XtraReport = SubReport.index(templ)
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_SOIL_LAYERS
                                Dim r As XtraReport = SubReport.soilLayersForHelicals()
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_SOIL_TYPES
                                Dim r As XtraReport = SubReport.soilTypes(dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_SUPPORT_PROPERTIES
                                'Piles
                                Dim r As XtraReport = SubReport.supportProperties(dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_SEISMIC
                                'Seismic
                                Dim r As XtraReport = SubReport.seismic(dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_LINE_LOADS_TABLES
                                Dim r As XtraReport = SubReport.lineLoads(dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_SURCHARGE_TABLES
                                Dim r As XtraReport = SubReport.surcharges(dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_WATER_PRESSURE_SHADING
                                ' The water, stress and uplift graphs share one builder, and the
                                ' SHADING_* code from SubReport chooses which one is produced.
                                Dim r As XtraReport = SubReport.shadingGraphs(SubReport.SHADING_WATER_PRESSURE, dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_WATER_HEAD_SHADING
                                Dim r As XtraReport = SubReport.shadingGraphs(SubReport.SHADING_WATER_HEAD, dsIndex)

                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_WATER_HEAD_GRID
                                Dim r As XtraReport = SubReport.shadingGraphs(SubReport.SHADING_WATER_HEAD_GRID, dsIndex)

                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_TOTAL_VERTICAL_STRESS
                                Dim r As XtraReport = SubReport.shadingGraphs(SubReport.SHADING_TOTAL_VERTICAL_STRESS, dsIndex)

                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_EFFECTIVE_VERTICAL_STRESS
                                Dim r As XtraReport = SubReport.shadingGraphs(SubReport.SHADING_EFFECTIVE_VERTICAL_STRESS, dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_UPLIFT_FS

                                Dim r As XtraReport = SubReport.shadingGraphs(SubReport.SHADING_UPLIFT_FT, dsIndex)

                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_REACTIONS
                                ' Reactions, stress checks and capacities need the section's
                                ' Anchors3 collection; when it is Nothing, Continue For moves to
                                ' the next template entry without inserting anything or advancing
                                ' y.
                                If (ds.Anchors3 Is Nothing) Then
                                    Continue For
                                End If

                                Dim reac As XtraReport = SubReport.reactions(dsIndex)
                                InsertReport(rep, reac, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_STRESS_CHECKS
                                If (ds.Anchors3 Is Nothing) Then
                                    Continue For
                                End If

                                Dim sc As XtraReport = SubReport.stressChecks(dsIndex)
                                InsertReport(rep, sc, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_CAPACITIES
                                If (ds.Anchors3 Is Nothing) Then
                                    Continue For
                                End If

                                Dim cs As XtraReport = SubReport.capacities(dsIndex)
                                InsertReport(rep, cs, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_DESIGN_CODES  'must work for new design codes

                                Dim cs As XtraReport = SubReport.designCodes(dsIndex)
                                InsertReport(rep, cs, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_STAGE_SKETCH
                                'draw stage Sketches
                                Dim il As XtraReport = SubReport.stageSketches(dsIndex)
                                InsertReport(rep, il, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_FAILUREMODE_SKETCHES

                                Dim x = 0

                                Dim il As XtraReport = SubReport.stageSketchesFailureModes(dsIndex, x)
                                InsertReport(rep, il, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_STAGE_LATERALRESULTS

                                Dim x = 0

                                Dim il As XtraReport = SubReport.stageSketchesLateralAnalysisResultsFull(dsIndex, x)
                                InsertReport(rep, il, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_PLATE_RESULTS

                                Dim il As XtraReport = SubReport.stagePlateResults(dsIndex)
                                InsertReport(rep, il, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_STAGE_SKETCH_DEPTH_ANALYSIS

                                Dim il As XtraReport = SubReport.stageSketchesWithDepthAnalysis(dsIndex)
                                InsertReport(rep, il, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_STAGE_SKETCH_SETTLEMENT_ANALYSIS
                                'draw stage Sketches
                                Dim il As XtraReport = SubReport.stageSketchesWithSettlementAnalysis(dsIndex)
                                InsertReport(rep, il, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_PY_RESPONSE_DATA
                                'draw Pile PYup
                                Dim il As XtraReport = SubReport.InsertPYresponse(MOD_3D_Project.DesignSections(dsIndex))
                                InsertReport(rep, il, y, False, False)
                                y += 32
                            ' The torque table and stress-point builders index Anchors3(0) without
                            ' the Nothing check used for reactions, so they need at least one
                            ' entry there; otherwise the exception reaches the outer Catch and the
                            ' whole call returns Nothing.
                            Case FRM_Reports.SECN_INSTALLATION_TORQUE
                                'draw Pile Torque over Time
                                Dim il As XtraReport = SubReport.InstallationTorqueTable(MOD_3D_Project.DesignSections(dsIndex).Anchors3(0), dsIndex)

                                InsertReport(rep, il, y, False, False)
                                y += 32


                            Case FRM_Reports.SECN_STRESS_POINTS
                            Case ReportSectionEnum.lateralResults
                                'draw Pile Stress points
                                Dim il As XtraReport = SubReport.StressPointsAlongPile(MOD_3D_Project.DesignSections(dsIndex).Anchors3(0), dsIndex)

                                InsertReport(rep, il, y, False, False)
                                y += 32

                            ' Matches the SECN_HELICAL value and inserts nothing, leaving that
                            ' section to the global pass.
                            Case ReportSectionEnum.HelixGeometry

                            Case FRM_Reports.SECN_STRESS_POINTS_LATERAL
                                'draw Pile Stress points
                                Dim il As XtraReport = SubReport.StressPointsAlongPileLateral(MOD_3D_Project.DesignSections(dsIndex).Anchors3(0), dsIndex)

                                InsertReport(rep, il, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_STRESS_POINTS_LATERAL_TABLE
                                'draw Pile Stress points
                                Dim il As XtraReport = SubReport.StressPointsAlongPileLateralTableResults(MOD_3D_Project.DesignSections(dsIndex).Anchors3(0), dsIndex, ds)

                                InsertReport(rep, il, y, False, False)
                                y += 32


                            Case FRM_Reports.SECN_DETAILED_CALCULATIONS

                                Dim il As XtraReport = SubReport.InsertPileStageEquationsCritical(MOD_3D_Project.DesignSections(dsIndex))

                                InsertReport(rep, il, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_LOADGROUP_DATA
                                'Stage Statistics/Surcharge/Load Group

                                Dim il As XtraReport = SubReport.LoadGroupData(MOD_3D_Project.DesignSections(dsIndex), dsIndex, 0)

                                InsertReport(rep, il, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_STAGE_ASSUMPTIONS

                                Dim r As XtraReport = SubReport.stageAssumptions(dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32

                                'Pile Group

                            Case FRM_Reports.SECN_PILEGROUP_Pile_cap_data
                                ' Pile-group and pile-cap parts follow; each takes only dsIndex
                                ' except the individual pile table, which takes the DesignSection
                                ' itself.
                                Dim r As XtraReport = SubReport.PileGroupPileCapInput(dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32

                                'Summary Results
                            Case FRM_Reports.SECN_PILEGROUP_STAGE_SUMMARY

                                Dim r As XtraReport = SubReport.PileGroupStageSummaryResults(dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32
                            Case FRM_Reports.SECN_PILEGROUP_Lateral_result_views

                                Dim r As XtraReport = SubReport.PileGroupLateralPileResultGraphs(dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_PILEGROUP_lateral_displacements

                                Dim r As XtraReport = SubReport.PileGroupPileCapLateralContours(dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_PILEGROUP_settlements

                                Dim r As XtraReport = SubReport.PileGroupPileCapDZcontours(dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_PILEGROUP_shears

                                Dim r As XtraReport = SubReport.PileGroupPileCapShearContours(dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_PILEGROUP_moments

                                Dim r As XtraReport = SubReport.PileGroupPileCapMomentContours(dsIndex)
                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_PILEGROUP_Individual_pile_table_results

                                Dim r As XtraReport = SubReport.PileGroupPileIndividualStageSummary(MOD_3D_Project.DesignSections(dsIndex))
                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_PILECAP_REINFORCEMENT_COMPLETE_RESULTS
                                Dim r As XtraReport = SubReport.PileCapSlabStripsSummaryResults(dsIndex, True)
                                InsertReport(rep, r, y, False, False)
                                y += 32

                            Case FRM_Reports.SECN_PILECAP_PUNCHING_SUMMARY

                                Dim r As XtraReport = SubReport.PileCapPunchingChecks(dsIndex, True)
                                InsertReport(rep, r, y, False, False)
                                y += 32

                        End Select

                    Next

                End If


                ' RTF export of this report uses SingleFile mode rather than page-by-page output.
                .ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
            End With

            Return rep

        Catch ex As Exception
            ' Any exception during assembly, including one from a sub-report builder, yields
            ' Nothing rather than a partial report.
            Return Nothing
        End Try

    End Function
    ''' <summary>
    '''  create Report From a Template, using selected dS
    ''' </summary>
    ''' <param name="templ"></param>
    ''' <returns></returns>
    Public Function createReportFromTemplateSelDS(ByRef templ As ReportTemplate,
                                                    OptionIncludeWallElementsB As Boolean) As XtraReport

        ' Builds one combined document: a cover page, then the project-wide sections once, then
        ' the local part of each design section that is both calculated and marked
        ' IncludeInReport, in index order. Each part is rendered with CreateDocument before its
        ' pages are appended to the cover, because an unrendered report has no pages. Returns
        ' Nothing when there are no design sections or when anything throws.
        Try
            If MOD_3D_Project.DesignSections() Is Nothing Then Return Nothing

            Dim i_i As Integer
            Dim cv As XtraReport

            ' The cover is rendered at once because its Pages collection receives every later
            ' part.
            cv = SubReport.coverPage(-1)
            cv.CreateDocument()

            Dim rep As New XtraReport
            With rep
                .Bands.Clear()

                Dim y As Integer = 0
                Dim h As Single
                Dim sect = 0
                Dim sectCount = templ.sections.count()
                ' Unlike createReportFromTemplate, this global pass runs here directly, without
                ' the logo lookup or the defaultDesignSectionIndex setting, so the project-wide
                ' sections appear once for the whole document.
                ReportContent.enableVariableReplacement = False


                Dim det As New DetailBand
                det.Height = 0
                rep.Bands.Add(det)

                ' Handles the same project-wide codes as the global pass in
                ' createReportFromTemplate and ignores the rest; when adding a global section,
                ' both lists need the new case.
                For sect_i = 0 To sectCount - 1
                    ReportContent.enableVariableReplacement = False
                    Select Case templ.sections.getSection(sect_i)
                        Case FRM_Reports.SECN_BASICS_AND_UNITS
                            Dim r As XtraReport = SubReport.basicsAndUnits()
                            InsertReport(rep, r, y, False, False)
                            y += 32

                        Case FRM_Reports.SECN_SCOPE
                            Dim r As XtraReport = SubReport.scope()
                            InsertReport(rep, r, y, False, False)
                            y += 32
                        Case FRM_Reports.SECN_REFERENCES
                            Dim r As XtraReport = SubReport.references()
                            InsertReport(rep, r, y, False, False)
                            y += 32

                        Case FRM_Reports.SECN_CODES
                            Dim r As XtraReport = SubReport.codes()
                            InsertReport(rep, r, y, False, False)
                            y += 32

                        Case FRM_Reports.SECN_GENERAL_ASSUMPTIONS
                            Dim r As XtraReport = SubReport.generalAssumptions()
                            InsertReport(rep, r, y, False, False)
                            y += 32

                        Case FRM_Reports.SECN_DESIGN_PARAMETERS
                            Dim r As XtraReport = SubReport.designParameters()
                            InsertReport(rep, r, y, False, False)
                            y += 32

                        Case FRM_Reports.SECN_STRUCTURAL_MATERIALS
                            Dim r As XtraReport = SubReport.structuralMaterials()
                            InsertReport(rep, r, y, False, False)
                            y += 32
                        Case FRM_Reports.SECN_TIEBACKS
                            Dim r As XtraReport = SubReport.tiebacks()
                            InsertReport(rep, r, y, False, False)
                            y += 32
                        Case FRM_Reports.SECN_HELICAL
                            Dim g As XtraReport = SubReport.Helicals()
                            InsertReport(rep, g, y, False, False)
                            y += 32
                    End Select

                Next

                ' Rendering fills rep.Pages, which is empty before this call.
                rep.CreateDocument()


                ' AddRange appends after the cover's own page, so the document reads cover first,
                ' then the global sections.
                cv.Pages.AddRange(rep.Pages)

            End With

            ' IsCalculated and IncludeInReport must both be true (And evaluates both sides). Each
            ' call passes OptionIncludeGlobal False, so the project-wide sections are not
            ' repeated. A section whose build fails comes back as Nothing and is left out without
            ' stopping the rest.
            For i_i = 0 To MOD_3D_Project.DesignSections.GetUpperBound(0)
                If MOD_3D_Project.DesignSections(i_i).IsCalculated And MOD_3D_Project.DesignSections(i_i).IncludeInReport Then
                    Dim f As XtraReport = createReportFromTemplate(templ, i_i, False, True, OptionIncludeWallElementsB)
                    If Not f Is Nothing Then
                        ' Each local report is rendered just before its pages are appended,
                        ' keeping the design sections in index order.
                        f.CreateDocument()
                        cv.Pages.AddRange(f.Pages)
                    End If
                End If
            Next
            ' Set on the cover, since that is the report object returned.
            cv.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile

            Return cv
        Catch ex As Exception
            Return Nothing
        End Try


    End Function
    ''' <summary>
    '''  create Report From a Template, using all dS
    ''' </summary>
    ''' <param name="templ"></param>
    ''' <returns></returns>
    Public Function createReportFromTemplateAllDS(ByRef templ As ReportTemplate,
                                                   OptionIncludeWallElementsB As Boolean) As XtraReport
        ' Builds a report that starts with the project-wide sections from the first calculated
        ' design section, then adds the local part of each later calculated section. Returns
        ' Nothing when DesignSections is Nothing or empty (the index-0 build fails inside
        ' createReportFromTemplate and the loop below never runs), when no section is calculated,
        ' or on any exception.
        Try
            If MOD_3D_Project.DesignSections() Is Nothing Then Return Nothing

            Dim i_i As Integer

            ' a report with the global section
            Dim rep As XtraReport = Nothing
            i_i = 0
            ' First attempt uses section 0, which yields Nothing when that section is
            ' uncalculated; the loop then replaces it, so with section 0 uncalculated and section
            ' 1 calculated it stops at i_i = 1 and uses section 1's report.
            rep = createReportFromTemplate(templ, 0, True, False, OptionIncludeWallElementsB)
            While (i_i <= MOD_3D_Project.DesignSections.GetUpperBound(0))
                If MOD_3D_Project.DesignSections(i_i).IsCalculated Then
                    ' Rebuilds for the first calculated index and stops searching, so i_i marks
                    ' where the later loop starts.
                    rep = createReportFromTemplate(templ, i_i, True, False, OptionIncludeWallElementsB)
                    Exit While
                End If

                i_i += 1
            End While

            ' rep is Nothing only if no section was calculated, so the loop ran off the end, or if
            ' the build failed.
            If rep Is Nothing Then
                Return Nothing
            End If

            ' Renders the global report so its Pages can receive the pages appended next.
            rep.CreateDocument()
            Dim cv As XtraReport
            cv = createReportFromTemplate(templ, 0, True, False, OptionIncludeWallElementsB)
            rep.Pages.AddRange(cv.Pages)


            Dim i_j As Integer
            ' Starts after i_i and appends only the local part of each later calculated section;
            ' with sections 0 and 2 calculated out of 0 to 3, only section 2 is added here. Unlike
            ' the selected-sections builder, IncludeInReport is not consulted.
            For i_j = i_i + 1 To MOD_3D_Project.DesignSections.GetUpperBound(0)
                If MOD_3D_Project.DesignSections(i_j).IsCalculated Then

                    cv = createReportFromTemplate(templ, i_j, False, True, OptionIncludeWallElementsB)
                    If Not cv Is Nothing Then
                        cv.CreateDocument()

                        rep.Pages.AddRange(cv.Pages)

                    End If
                End If
            Next
            rep.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile

            Return rep
        Catch ex As Exception
            Return Nothing
        End Try


    End Function
    ''' <summary>
    '''  create Local Report From a Template
    ''' </summary>
    ''' <returns></returns>
    Public Function createSectionReport(dsIndex As Integer, ByRef rep As ReportPrinting.ReportData, OptionIncludeWallElementsB As Boolean) As XtraReport
        ' Creates the shared default template on first use, so later calls reuse the same
        ' instance.
        If FRM_Reports.defaultTemplate Is Nothing Then
            FRM_Reports.defaultTemplate = New ReportTemplate
        End If
        ' Passes OptionIncludeGlobal True and OptionIncludeLocal False, so only the project-wide
        ' sections of the default template are built for dsIndex; Nothing comes back if that
        ' section is not calculated.
        Return createReportFromTemplate(FRM_Reports.defaultTemplate, dsIndex, True, False, OptionIncludeWallElementsB)
    End Function
    ''' <summary>
    '''  create Local Report From a Template
    ''' </summary>
    ''' <returns></returns>
    Public Function createCurrentScreenReport(dsIndex As Integer, stIndex As Integer) As XtraReport
        ' Makes sure a default template exists, although the quick-summary path below does not
        ' take one.
        If FRM_Reports.defaultTemplate Is Nothing Then
            FRM_Reports.defaultTemplate = New ReportTemplate
        End If
        Return createReportQuickSummaryScreen(dsIndex, stIndex)
    End Function

    ''' <summary>
    '''  create Local Report From a Template
    ''' </summary>
    ''' <returns></returns>
    Public Function createReportQuickSummaryScreen(dsIndex As Integer, stIndex As Integer) As XtraReport

        ' Wraps quickSummaryScreen for one design section and stage; if the builder throws or
        ' returns Nothing, setting the export option fails as well and the Catch returns Nothing.
        Try
            Dim rep As XtraReport = SubReport.quickSummaryScreen(dsIndex, stIndex)
            rep.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
            Return rep
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    Partial Public Class SubReport
        '''constants
        Public Const SECTION_TITLE_TOP = 0
        ''' <summary>
        ''' Section title block: height 20 and width 600 with line width 2; section text starts at 0
        ''' and uses the same 600 width.
        ''' </summary>
        Public Const SECTION_TITLE_HEIGHT = 20
        Public Const SECTION_TITLE_WIDTH = 600
        Public Const SECTION_TITLE_LINE_WIDTH = 2
        Public Const SECTION_TEXT_LEFT = 0
        Public Const SECTION_TEXT_WIDTH = 600

        ''Structural Materials

        Public Const STRUCTURAL_MATERIAL_STEEL As Integer = 0
        ''' <summary>
        ''' Material kind codes run from 0 to 4, and STRUCTURAL_MATERIAL_COUNT is one past the last,
        ''' suited to sizing arrays or bounding loops over them.
        ''' </summary>
        Public Const STRUCTURAL_MATERIAL_CONCRETE As Integer = 1
        Public Const STRUCTURAL_MATERIAL_STEEL_REBAR As Integer = 2
        Public Const STRUCTURAL_MATERIAL_USER_MATERIALS As Integer = 3
        Public Const STRUCTURAL_MATERIAL_WOOD As Integer = 4
        Public Const STRUCTURAL_MATERIAL_COUNT As Integer = 5


        ''' <summary>
        ''' Table titles are indented 16 from the table's left edge of 0; title height and row
        ''' height are both 16, and titles and tables are both 500 wide.
        ''' </summary>
        Public Const TABLE_TITLE_TOP = 0
        Public Const TABLE_TITLE_LEFT = 16
        Public Const TABLE_TITLE_HEIGHT = 16
        Public Const TABLE_TITLE_WIDTH = 500
        Public Const TABLE_TOP = 0
        Public Const TABLE_LEFT = 0
        Public Const TABLE_ROW_HEIGHT = 16
        Public Const TABLE_WIDTH = 500
        ''' <summary>
        ''' Shared fonts are created once and reused by every report instead of per control, so
        ''' disposing one would affect all later reports.
        ''' </summary>
        Public Shared SECTION_TITLE_FONT As Font = New Font("Calibri", 14, FontStyle.Bold)
        Public Shared SECTION_TEXT_FONT As Font = New Font("Calibri", 9.5, FontStyle.Regular)
        Public Shared TABLE_TITLE_FONT As Font = New Font("Calibri", 11, FontStyle.Regular)
        Public Shared TABLE_FONT As Font = New Font("Calibri", 8, FontStyle.Regular)
        Public Shared TABLE_FONT2 As Font = New Font("Calibri", 6, FontStyle.Regular)

        ''' <summary>
        ''' Declared without As, these colour fields are typed Object and hold boxed Color values.
        ''' </summary>
        Public Shared TABLE_HEAD_BACKCOLOR = Color.LightCyan
        Public Shared TABLE_BACKCOLOR1 = Color.White
        Public Shared TABLE_BACKCOLOR2 = Color.LightCyan
        Public Sub New()

        End Sub
        Public Shared Sub initialize()

        End Sub


#Region "BASICS"
        ''' <summary>
        ''' Joins localized text: the Str326 string, the material name, ": ", the Str327 string, and
        ''' a type string whose key is 100 plus mat.Type, so a Type of 2 looks up "Str102".
        ''' </summary>
        Shared Function structuralMaterialString(ByRef mat As MaterialRoutines.Material) As String
            structuralMaterialString = lstr("Str326") + mat.Name + ": " + lstr("Str327") + lstr("Str" + CStr(100 + mat.Type))
        End Function

        ''' <summary>
        ''' Codes passed to shadingGraphs by the local pass of createReportFromTemplate, one per
        ''' shading section: water pressure, water head, head grid, uplift, and total and effective
        ''' vertical stress.
        ''' </summary>
        Public Const SHADING_WATER_PRESSURE As Integer = 0
        Public Const SHADING_WATER_HEAD As Integer = 1
        Public Const SHADING_WATER_HEAD_GRID As Integer = 2
        Public Const SHADING_UPLIFT_FT As Integer = 3
        Public Const SHADING_TOTAL_VERTICAL_STRESS As Integer = 4
        Public Const SHADING_EFFECTIVE_VERTICAL_STRESS As Integer = 5


#End Region

    End Class
End Module
