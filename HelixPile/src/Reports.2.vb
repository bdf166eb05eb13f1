' Assembles engineering reports from DevExpress XtraReports parts, either as one Word document or
' as a single nested XtraReport. exportToWordSelDS exports a cover page, then each template
' section, then for each calculated and included design section a heading plus its template
' sections, as numbered RTF files in a folder under My Documents. It then starts Word through COM
' late binding, appends the files in number order, adds page breaks and a "page / pages" header,
' autofits every table, and saves. The part builders, such as SubReport and ReportContent, read
' shared state that is set here, including the variable-replacement flag and the default
' design-section index, so the order of these assignments matters. The other functions make sure
' FRM_Reports.defaultTemplate exists before delegating, load a named template, or place a
' subreport inside a detail band.
Partial Module Reports

    ''' <summary>
    ''' produces a report in *.doc or *.docx format 
    ''' </summary>
    ''' <param name="templ">template to use</param>
    ''' <param name="OptionIncludeWallElementsB">set to true if Wall Elements should be included</param>
    Public Function exportToWordSelDS(ByRef templ As ReportTemplate, ByRef fileName As String, ByRef OptionIncludeWallElementsB As Boolean) As Boolean
        ' The Word Application object is declared outside the Try so the outer Catch can still
        ' quit Word when any later step throws.
        Dim newWordDoc As Object = Nothing
        Try

            ' tmpFilename is the template for every temporary part name. Part n is named by
            ' replacing ".doc" with n & ".rtf", so "Report.doc" gives "Report0.rtf",
            ' "Report1.rtf", and so on.
            Dim tmpFilename As String
            Dim i, sec1, sec2 As Integer
            Dim templateSection As Integer
            Dim sectionReport As DevExpress.XtraReports.UI.XtraReport
            ' This list holds the part numbers after which the merge step inserts a page break: 0
            ' for the cover page, plus the number of each design-section heading part.
            Dim pagebreakArray As New ArrayList

            Try
                ' first check, if picture exists in DEFAULT location:
                Dim path As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).ToString & "\"   ' "C:\Users\...\Documents\"
                path = path & TemporaryFilesDirectory & "Default\logoDefault.jpg"

                ' If this lookup fails for any reason, the empty Catch keeps logoImage as it was,
                ' and the next block tries the icon folders.
                If My.Computer.FileSystem.FileExists(path) Then
                    ' use picture in default location
                    logoImage = Bitmap.FromFile(path)
                End If
            Catch ex As Exception

            End Try

            Try
                If logoImage Is Nothing Then
                    ' The first path is relative to the startup folder's parent, and the nested
                    ' fallback is relative to the startup folder itself. If both fail, logoImage
                    ' is set to Nothing.
                    logoImage = Bitmap.FromFile(Application.StartupPath & "\..\Icons\logo.JPG")
                End If
            Catch ex1 As Exception
                Try
                    If logoImage Is Nothing Then
                        logoImage = Bitmap.FromFile(Application.StartupPath & "\Icons\logo.JPG") ' must be executed standalone or from Debug
                    End If
                Catch ex2 As Exception
                    logoImage = Nothing
                End Try


            End Try

            Try
                ' This load runs unconditionally, so a logo found here replaces any logo loaded
                ' above. If it fails, the earlier result is kept.
                logoImage = Bitmap.FromFile(ModMain.ParentDirectory & "Report\Images\logoDefault.JPG")
            Catch ex As Exception

            End Try

            ' Only the bare file name is kept, taken from the text after the last backslash of
            ' fileName. For example, "C:\out\Report.docx" becomes "<MyDocuments>\" &
            ' TemporaryFilesDirectory & "Report.docx", and part 3 is then written as
            ' "Report3.rtfx". Writing and reading use the same Replace call, so the names still
            ' match.
            tmpFilename = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).ToString & "\" & TemporaryFilesDirectory & fileName.Substring(fileName.LastIndexOf("\") + 1)

            ' i is the number of the last part written so far. The cover page uses 0, and every
            ' later export increments i first, so the parts are numbered 0..i without gaps. The
            ' merge loop depends on that.
            i = 0

            ' Replacement is switched on while the cover page is built. It is switched off for
            ' each template section and on again for each design-section heading.
            ReportContent.enableVariableReplacement = True

            ' Get the values for the elements on the Main summery page
            sectionReport = SubReport.coverPage(-1)
            ' SingleFile mode writes the whole part as one continuous RTF document, which
            ' InsertFile then places into Word as one block.
            sectionReport.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile

            sectionReport.ExportToRtf(tmpFilename.Replace(".doc", i & ".rtf"))
            sectionReport = Nothing

            ' With an empty template, both section loops below run from 0 To -1 and so do nothing.
            ' Only the cover page and the design-section headings are exported.
            templateSection = templ.sections.count()

            ' 1. combine individual report parts
            sec1 = templateSection - 1

            ' Registering part 0 makes the merge put a page break right after the cover page.
            pagebreakArray.Add(0)


            Dim designSection As SummaryTableBuilder.DesignSection

            ''Global sections :2017.03.22

            For sec0 = 0 To sec1
                ' The flag is reset on each pass, because a builder called earlier may depend on
                ' its value.
                ReportContent.enableVariableReplacement = False


                ' Ids that match no case leave sectionReport as Nothing, and so do ids 59 and 66
                ' to 70, which are listed with empty bodies. A Nothing report writes no file in
                ' this global pass and does not advance i.
                Select Case templ.sections.getSection(sec0)

                    Case 60  ' MOD_Reports_Sections.BasicsAndUnits
                        sectionReport = SubReport.basicsAndUnits() ' 23.4.2015 

                    Case 61  ' MOD_Reports_Sections.Scope
                        sectionReport = SubReport.scope()

                    Case 62 ' reference
                        sectionReport = SubReport.references() ' 23.4.2015 
                    Case 63  ' codes
                        sectionReport = SubReport.codes() ' 23.4.2015 

                        ' generalAssumptions :2017.02.09
                    Case 64
                        sectionReport = SubReport.generalAssumptions() ' 23.4.2015 
                        '' variables :2017.02.21 
                    Case 65
                        sectionReport = SubReport.designParameters()


                    Case 8
                        sectionReport = SubReport.structuralMaterials()

                    Case 14
                        sectionReport = SubReport.tiebacks()
                    Case 71
                        sectionReport = SubReport.Helicals()

                    Case 59


                    Case 66

                    Case 67

                    Case 68

                    Case 69

                    Case 70

                End Select

                ' A part is numbered and written only when a builder returned a report. Setting
                ' sectionReport back to Nothing afterwards keeps a report from being exported
                ' twice when the next id matches no case.
                If Not (sectionReport Is Nothing) Then
                    i += 1

                    sectionReport.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
                    sectionReport.ExportToRtf(tmpFilename.Replace(".doc", i & ".rtf"))
                    sectionReport = Nothing
                End If

            Next

            ''Design sections
            For dsIndex = 0 To MOD_3D_Project.DesignSections.GetUpperBound(0)
                ''Global sections 
                designSection = MOD_3D_Project.DesignSections(dsIndex)

                ' A design section is skipped unless it is both calculated and marked for the
                ' report. Or evaluates both properties, and either one being False is enough to
                ' jump to nextDS.
                If designSection.IsCalculated = False Or designSection.IncludeInReport = False Then
                    GoTo nextDS
                End If
                'end skip ds
                ReportContent.enableVariableReplacement = True
                ' The default index is set before the heading and the section parts are built, so
                ' builders that read ReportContent see the current design section.
                ReportContent.defaultDesignSectionIndex = dsIndex
                i += 1
                ' The heading's part number is recorded so the merge starts the section's content
                ' on a new page after the heading.
                pagebreakArray.Add(i)

                ' Get the values for the elements on the Main summery page
                sectionReport = SubReport.dsHeading(dsIndex)

                sectionReport.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
                sectionReport.ExportToRtf(tmpFilename.Replace(".doc", i & ".rtf"))
                sectionReport = Nothing


                sec1 = templateSection - 1

                ' The same template is walked again for every design section. Ids that have no
                ' case here produce no part for that section.
                For sec = 0 To sec1

                    ReportContent.enableVariableReplacement = False

                    ' depending on Template model + Units, Scope, References, Codes, Design Metod, Internal Loads subsections 

                    Select Case templ.sections.getSection(sec)

                        Case 58 '  TOC
                            sectionReport = SubReport.index(templ)
                        Case 66 ' seismic parameters

                            sectionReport = SubReport.seismic(dsIndex)

                        Case 33  ' MOD_Reports_Sections.DrivingLoads ' :added 1.1.2016
                            sectionReport = SubReport.lineLoads(dsIndex)
                        Case 34
                            sectionReport = SubReport.surcharges(dsIndex)
                        Case 27
                            sectionReport = SubReport.supportProperties(dsIndex)

                        Case 37  ' MOD_Reports_Sections.Reactions
                            ' Reactions, stress checks and capacities are built only when Anchors3
                            ' is set. Otherwise sectionReport stays Nothing and no part is
                            ' written.
                            If designSection.Anchors3 Is Nothing Then
                            Else
                                sectionReport = SubReport.reactions(dsIndex) ' 23.4.2015 
                            End If

                        Case 38  ' MOD_Reports_Sections.StressChecks
                            If designSection.Anchors3 Is Nothing Then
                            Else
                                sectionReport = SubReport.stressChecks(dsIndex)
                            End If


                        Case 39  ' MOD_Reports_Sections.Capacities
                            If designSection.Anchors3 Is Nothing Then
                            Else
                                sectionReport = SubReport.capacities(dsIndex)
                            End If

                        Case 5  ' MOD_Reports_Sections.designCodes
                            sectionReport = SubReport.designCodes(dsIndex) ' 23.4.2015 
                        Case 6  ' MOD_Reports_Sections.soilLayersForHelicals
                            sectionReport = SubReport.soilLayersForHelicals()

                        Case 7  ' MOD_Reports_Sections.soilLayersTypes ':added 25.11.2014
                            sectionReport = SubReport.soilTypes(dsIndex)
                        Case 25  ' MOD_Reports_Sections.StageFigures
                            sectionReport = SubReport.stageSketches(dsIndex)
                        Case 77  ' MOD_Reports_Sections.StageFiguresWithFailureModes    ' :added 2017.04.11

                            ' Changes here and exports to RTF  2017.06.24
                            Dim StageIndex As Integer = 0
                            ' StageIndex is always 0 here, so the builder is called for the first
                            ' stage only.
                            sectionReport = SubReport.stageSketchesFailureModes(dsIndex, StageIndex)

                        Case 86  ' MOD_Reports_Sections.StageFiguresLatRes ' :2018.05.23

                            Dim StageIndex As Integer = 0
                            sectionReport = SubReport.stageSketchesLateralAnalysisResultsFull(dsIndex, StageIndex)

                        Case 83  ' MOD_Reports_Sections.StagePlateResults    ' :added 8.2.2016
                            sectionReport = SubReport.stagePlateResults(dsIndex)
                        Case 79   ' MOD_Reports_Sections.StageFiguresWithDepthAnalysis  ':added 26.3..016

                            sectionReport = SubReport.stageSketchesWithDepthAnalysis(dsIndex)
                        Case 80   '   MOD_Reports_Sections.StageFiguresWithSettlementAnalysis  ':added 18.8.2016

                            sectionReport = SubReport.stageSketchesWithSettlementAnalysis(dsIndex)

                        Case 81   ' MOD_Reports_Sections.PyFigures  ' : PY response ' same procedure to be used for LATRES -update medthode names

                            sectionReport = SubReport.InsertPYresponse(MOD_3D_Project.DesignSections(dsIndex))

                        Case 82  ' MOD_Reports_Sections.InstallationTorqueTable
                            Dim pile1 As MOD_PileClass.Pile
                            With MOD_3D_Project.DesignSections(dsIndex).Anchors3

                                ' These cases read Anchors3.Item(0), so they need Anchors3 to be
                                ' set and to hold at least one pile. A missing pile throws, and
                                ' the outer Catch then ends the whole export with False.
                                pile1 = .Item(0)
                                sectionReport = SubReport.InstallationTorqueTable(pile1, dsIndex)
                                ' The pile is written back into slot 0, so whatever the builder
                                ' left in pile1 is stored in the collection.
                                .Item(0) = pile1

                            End With
                        Case 84  ' MOD_Reports_Sections.StressPointsAlongPile
                            Dim pile1 As MOD_PileClass.Pile
                            With MOD_3D_Project.DesignSections(dsIndex).Anchors3

                                pile1 = .Item(0)
                                sectionReport = SubReport.StressPointsAlongPile(pile1, dsIndex)
                                .Item(0) = pile1

                            End With
                        Case 87  '   MOD_Reports_Sections.StressPointsAlongPileLateral
                            Dim pile1 As MOD_PileClass.Pile
                            With MOD_3D_Project.DesignSections(dsIndex).Anchors3

                                pile1 = .Item(0)
                                sectionReport = SubReport.StressPointsAlongPileLateral(pile1, dsIndex)
                                .Item(0) = pile1

                            End With
                        Case 88  ' StressPointsAlongPileLateralSoilResults
                            Dim pile1 As MOD_PileClass.Pile
                            With MOD_3D_Project.DesignSections(dsIndex).Anchors3

                                pile1 = .Item(0)
                                ' Id 88 calls the same builder with the same arguments as id 87.
                                sectionReport = SubReport.StressPointsAlongPileLateral(pile1, dsIndex)
                                .Item(0) = pile1

                            End With


                        Case 85  ' MOD_Reports_Sections.PileStageEquations ' :added 16.8.2016
                            sectionReport = SubReport.InsertPileStageEquationsCritical(MOD_3D_Project.DesignSections(dsIndex))

                        Case 26  ' MOD_Reports_Sections.StageAssumptions
                            sectionReport = SubReport.stageAssumptions(dsIndex)
                        Case 78  ' MOD_Reports_Sections.LoadGroups ' :added 19.2.2016
                            Dim stageNo As Integer = 0
                            ' stageNo is passed as 0, so the load-group part starts from the first
                            ' stage.
                            sectionReport = SubReport.LoadGroupData(MOD_3D_Project.DesignSections(dsIndex), dsIndex, stageNo)

                        Case 28  ' MOD_Reports_Sections.QuickSummary
                            sectionReport = SubReport.quickSummary(dsIndex, True, True)
                        Case 8  ' MOD_Reports_Sections.StructuralMaterials
                            sectionReport = SubReport.structuralMaterials()


                        Case 97  ' MOD_Reports_Sections.PileGroupPileCapInput   :added 7.11.2018 (2019.02.19)
                            sectionReport = SubReport.PileGroupPileCapInput(dsIndex)

                        Case 90  '  MOD_Reports_Sections.PileGroupStageSummaryResults  :added 22.11.2017 (2017.12.06)
                            sectionReport = SubReport.PileGroupStageSummaryResults(dsIndex)
                        Case 91  ' MOD_Reports_Sections.PileGroupLateralPileResultGraphs   :added 16.9.2018   (2018.09.16)
                            sectionReport = SubReport.PileGroupLateralPileResultGraphs(dsIndex)
                        Case 94  ' MOD_Reports_Sections.PileGroupPileCapLateralContours :added 16.9.2018   (2018.09.16)
                            sectionReport = SubReport.PileGroupPileCapLateralContours(dsIndex)
                        Case 95  ' MOD_Reports_Sections.PileGroupPileCapDZcontours   :added 16.9.2018   (2018.09.16)
                            sectionReport = SubReport.PileGroupPileCapDZcontours(dsIndex)

                        Case 93  '  MOD_Reports_Sections.PileGroupPileCapShearContours ':added 25.10.2018   (2019.01.03 correction None shear for piles where V not evaluated)
                            sectionReport = SubReport.PileGroupPileCapShearContours(dsIndex)
                        Case 92  '  MOD_Reports_Sections.PileGroupPileCapMomentContours':added 16.9.2018   (2018.09.16)
                            sectionReport = SubReport.PileGroupPileCapMomentContours(dsIndex)

                        Case 14  ' MOD_Reports_Sections_.tiebacks

                            sectionReport = SubReport.tiebacks()
                        Case 71  ' MOD_Reports_Sections.Helicals
                            sectionReport = SubReport.Helicals()

                        Case 96 'Report group of values for pile n stage m :2018.05.05
                            sectionReport = SubReport.PileGroupPileIndividualStageSummary(MOD_3D_Project.DesignSections(dsIndex))

                        Case 98   ' MOD_Reports_Sections.PileCapSlabStripsSummaryResults  ':added 24.3.2018   (2018.09.20)
                            sectionReport = SubReport.PileCapSlabStripsSummaryResults(dsIndex, True)

                        Case 99  ' MOD_Reports_Sections.PileCapPunchingChecks  ' :added 24.3.2018   (2018.09.17)
                            sectionReport = SubReport.PileCapPunchingChecks(dsIndex, True)


                    End Select

                    If Not (sectionReport Is Nothing) Then
                        i += 1

                        sectionReport.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
                        sectionReport.ExportToRtf(tmpFilename.Replace(".doc", i & ".rtf"))
                        sectionReport = Nothing

                    End If
                Next
nextDS:
            Next


            ' now add all pieces to Word document of RTF type- easier than for docx file
            Dim AppWord, TheDocuments, thisDoc, TheContent, TheRange As Object

            ' Word is started as an out-of-process COM server from its ProgID. Every later call is
            ' late-bound through InvokeMember, so member names are checked only at run time.
            AppWord = Type.GetTypeFromProgID("Word.Application")
            newWordDoc = Activator.CreateInstance(AppWord)
            TheDocuments = newWordDoc.GetType.InvokeMember( _
                            "Documents", _
                           System.Reflection.BindingFlags.InvokeMethod Or _
                           System.Reflection.BindingFlags.GetProperty, _
                           Nothing, newWordDoc, Nothing)

            ' Documents.Add creates the empty document that all the parts are appended to.
            thisDoc = TheDocuments.GetType.InvokeMember( _
                    "Add", _
                   System.Reflection.BindingFlags.InvokeMethod Or _
                   System.Reflection.BindingFlags.GetProperty, _
                   Nothing, TheDocuments, Nothing)


            ' The loop reads parts 0 through i, the same numbers used when writing them. Each part
            ' has its own Try, so a failing part shows a message and the loop goes on with the
            ' next one.
            For sec2 = 0 To i
                Try

                    ' The document range, then its last paragraph, then that paragraph's range
                    ' gives an insertion point at the current end of the document. InsertFile
                    ' therefore appends each part after the previous ones.
                    TheRange = thisDoc.GetType.InvokeMember( _
                                    "Range", _
                                   System.Reflection.BindingFlags.InvokeMethod, _
                                   Nothing, thisDoc, Nothing)
                    TheContent = TheRange.GetType.InvokeMember( _
                                    "Paragraphs", _
                                   System.Reflection.BindingFlags.GetProperty, _
                                   Nothing, TheRange, Nothing)
                    TheContent = TheContent.GetType.InvokeMember( _
                                    "Last", _
                                   System.Reflection.BindingFlags.GetProperty, _
                                   Nothing, TheContent, Nothing)
                    TheRange = TheContent.GetType.InvokeMember( _
                                    "Range", _
                                   System.Reflection.BindingFlags.GetProperty, _
                                   Nothing, TheContent, Nothing)


                    TheRange.GetType.InvokeMember( _
                       "InsertFile", _
                     System.Reflection.BindingFlags.InvokeMethod, _
                     Nothing, TheRange, New System.Object(0) {tmpFilename.Replace(".doc", sec2 & ".rtf")})
                    ' After the cover page and after each design-section heading, a new paragraph
                    ' is added. The end of the document is then located again, and a break is
                    ' inserted there so the following content starts on a new page.
                    If pagebreakArray.Contains(sec2) Then
                        TheRange = thisDoc.GetType.InvokeMember( _
                                        "Range", _
                                       System.Reflection.BindingFlags.InvokeMethod, _
                                       Nothing, thisDoc, Nothing)
                        TheContent = TheRange.GetType.InvokeMember( _
                                        "Paragraphs", _
                                       System.Reflection.BindingFlags.GetProperty, _
                                       Nothing, TheRange, Nothing)

                    TheContent.GetType.InvokeMember( _
                        "Add", _
                       System.Reflection.BindingFlags.InvokeMethod, _
                       Nothing, TheContent, Nothing)

                    TheRange = thisDoc.GetType.InvokeMember( _
                                "Range", _
                               System.Reflection.BindingFlags.InvokeMethod, _
                               Nothing, thisDoc, Nothing)

                    TheContent = TheRange.GetType.InvokeMember( _
                                "Paragraphs", _
                               System.Reflection.BindingFlags.GetProperty, _
                               Nothing, TheRange, Nothing)
                    TheContent = TheContent.GetType.InvokeMember( _
                                    "Last", _
                                   System.Reflection.BindingFlags.GetProperty, _
                                   Nothing, TheContent, Nothing)
                    TheRange = TheContent.GetType.InvokeMember( _
                                    "Range", _
                                       System.Reflection.BindingFlags.GetProperty, _
                                       Nothing, TheContent, Nothing)

                    TheContent.GetType.InvokeMember( _
                                "InsertBreak", _
                               System.Reflection.BindingFlags.InvokeMethod, _
                               Nothing, TheRange, Nothing)
                    End If
                    ' The temporary RTF file is deleted as soon as it has been merged. If
                    ' InsertFile throws first, the file is left in place.
                    IO.File.Delete(tmpFilename.Replace(".doc", sec2 & ".rtf"))
                Catch Ex As Exception
                    ' The failure is shown to the user and the loop continues, so the saved
                    ' document simply lacks that part.
                    MessageBox.Show(Ex.ToString)
                End Try
            Next


            'https://msdn.microsoft.com/en-us/library/office/bb206170.aspx

            Try

                ' These Word enum values are boxed as Object so they can be passed inside the
                ' argument arrays that InvokeMember expects.
                Dim wdFieldNumPages As Object = Microsoft.Office.Interop.Word.WdFieldType.wdFieldNumPages
                Dim wdFieldPage As Object = Microsoft.Office.Interop.Word.WdFieldType.wdFieldPage
                Dim paras(0) As Object
                Dim objSelRg(1) As Object
                Dim pageCurrent, pageselect, selnumPages As Object
                Dim objselection, objcontent, objRange, objfields As Object


                ' The path runs from the active window to its active pane and then to that pane's
                ' View. Setting SeekView to the current page header moves the selection into the
                ' header, where the page fields are placed.
                pageCurrent = newWordDoc.GetType.InvokeMember( _
                                "ActiveWindow", _
                               System.Reflection.BindingFlags.GetProperty, _
                               Nothing, newWordDoc, Nothing)
                pageselect = pageCurrent.GetType.InvokeMember( _
                                "ActivePane", _
                               System.Reflection.BindingFlags.GetProperty, _
                               Nothing, pageCurrent, Nothing)
                selnumPages = pageselect.GetType.InvokeMember( _
                                "View", _
                               System.Reflection.BindingFlags.GetProperty, _
                               Nothing, pageselect, Nothing)
                paras(0) = Microsoft.Office.Interop.Word.WdSeekView.wdSeekCurrentPageHeader
                selnumPages.GetType.InvokeMember("SeekView", _
                                  System.Reflection.BindingFlags.SetProperty _
                                  , Nothing, selnumPages, paras)
                'Add page number
                objselection = pageselect.GetType.InvokeMember("Selection", _
                                   System.Reflection.BindingFlags.GetProperty Or _
                                   System.Reflection.BindingFlags.GetProperty _
                                   , Nothing, pageselect, Nothing)

                ' The Paragraphs collection of the selection is right-aligned, so the page text
                ' sits at the right edge of the header.
                objcontent = pageselect.GetType.InvokeMember( _
                               "Paragraphs", _
                              System.Reflection.BindingFlags.GetProperty, _
                              Nothing, objselection, Nothing)
                paras(0) = Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphRight
                objcontent.GetType.InvokeMember("Alignment", _
                                   System.Reflection.BindingFlags.SetProperty _
                                   , Nothing, objcontent, paras)

                objselection = pageCurrent.GetType.InvokeMember("Selection", _
                                   System.Reflection.BindingFlags.GetProperty Or _
                                   System.Reflection.BindingFlags.GetProperty _
                                   , Nothing, pageCurrent, Nothing)

                ' The PAGE field is added at the selection range, the literal " / " is typed, and
                ' then a NUMPAGES field is added at the new selection. The header reads, for
                ' example, "3 / 12".
                objRange = objselection.GetType.InvokeMember("Range", _
                                   System.Reflection.BindingFlags.InvokeMethod Or _
                                   System.Reflection.BindingFlags.GetProperty _
                                   , Nothing, objselection, Nothing)

                objfields = objselection.GetType.InvokeMember("Fields", _
                                    System.Reflection.BindingFlags.GetProperty Or _
                                    System.Reflection.BindingFlags.GetProperty _
                                    , Nothing, objselection, Nothing)

                objSelRg(0) = objRange
                objSelRg(1) = wdFieldPage

                objfields.GetType.InvokeMember("Add", _
                                    System.Reflection.BindingFlags.InvokeMethod Or _
                                    System.Reflection.BindingFlags.InvokeMethod _
                                    , Nothing, objfields, objSelRg)

                objselection = pageCurrent.GetType.InvokeMember("Selection", _
                                   System.Reflection.BindingFlags.GetProperty Or _
                                   System.Reflection.BindingFlags.GetProperty _
                                   , Nothing, pageCurrent, Nothing)

                paras(0) = " / "
                objselection.GetType.InvokeMember("TypeText", _
                                      System.Reflection.BindingFlags.InvokeMethod Or _
                                      System.Reflection.BindingFlags.InvokeMethod _
                                      , Nothing, objselection, paras)

                objselection = pageCurrent.GetType.InvokeMember("Selection", _
                                  System.Reflection.BindingFlags.GetProperty Or _
                                  System.Reflection.BindingFlags.GetProperty _
                                  , Nothing, pageCurrent, Nothing)


                objRange = objselection.GetType.InvokeMember("Range", _
                                   System.Reflection.BindingFlags.InvokeMethod Or _
                                   System.Reflection.BindingFlags.GetProperty _
                                   , Nothing, objselection, Nothing)

                objfields = objselection.GetType.InvokeMember("Fields", _
                                    System.Reflection.BindingFlags.GetProperty Or _
                                    System.Reflection.BindingFlags.GetProperty _
                                    , Nothing, objselection, Nothing)


                objSelRg(0) = objRange
                objSelRg(1) = wdFieldNumPages

                objfields.GetType.InvokeMember("Add", _
                                   System.Reflection.BindingFlags.InvokeMethod Or _
                                   System.Reflection.BindingFlags.InvokeMethod _
                                   , Nothing, objfields, objSelRg)

            Catch ex As Exception
                ' A failure while building the header is shown and otherwise ignored. The document
                ' is still formatted and saved, but without page numbers.
                MessageBox.Show(ex.ToString)
            End Try

            ' now set the tables width to autofit
            Dim tables As Object
            Dim tablecount As Integer


            ' Word collections are indexed from 1, so the loop runs from 1 To Count. A document
            ' with no tables skips the loop.
            tables = thisDoc.GetType.InvokeMember( _
                            "Tables", _
                           System.Reflection.BindingFlags.GetProperty, _
                           Nothing, thisDoc, Nothing)
            tablecount = CType(tables.GetType.InvokeMember( _
                            "Count", _
                           System.Reflection.BindingFlags.GetProperty, _
                           Nothing, tables, Nothing), Integer)

            ' For each table, the loop autofits it to the window width, allows autofit, sets the
            ' left and right cell padding to 2, and lets row heights adjust to their contents.
            For ic As Integer = 1 To tablecount
                Dim table As Object
                ' generate a table object and adjust its autofit behavior.
                table = tables.GetType.InvokeMember("Item", _
                               System.Reflection.BindingFlags.InvokeMethod, _
                               Nothing, tables, New Object() {ic})

                'This code sets the autofit to window behavior 

                table.GetType.InvokeMember("AutoFitBehavior", _
                                           System.Reflection.BindingFlags.InvokeMethod, _
                                           Nothing, _
                                           table, _
                                           New Object() {Microsoft.Office.Interop.Word.WdAutoFitBehavior.wdAutoFitWindow})

                'This autofit contents behavior 

                table.GetType.InvokeMember("AllowAutoFit", _
                                           System.Reflection.BindingFlags.SetProperty, _
                                           Nothing, _
                                           table, _
                                           New Object() {True})

                'reduce left/right padding
                table.GetType.InvokeMember("LeftPadding", _
                                           System.Reflection.BindingFlags.SetProperty, _
                                           Nothing, _
                                           table, _
                                           New Object() {2})
                table.GetType.InvokeMember("RightPadding", _
                                           System.Reflection.BindingFlags.SetProperty, _
                                           Nothing, _
                                           table, _
                                           New Object() {2})

                ' re-size rows
                Dim rows As Object
                rows = table.GetType.InvokeMember("Rows", _
                                           System.Reflection.BindingFlags.GetProperty, _
                                           Nothing, _
                                           table, _
                                           Nothing)
                ' Setting HeightRule on the whole Rows collection applies automatic height to
                ' every row of the table at once.
                rows.GetType.InvokeMember("HeightRule", _
                                           System.Reflection.BindingFlags.SetProperty, _
                                           Nothing, _
                                           rows, _
                                           New Object() {Microsoft.Office.Interop.Word.WdRowHeightRule.wdRowHeightAuto})

            Next
            ' SaveAs is given only the file name, so Word picks the format from its own defaults
            ' and the extension. The RTF parts are used as input only.
            thisDoc.GetType.InvokeMember( _
                    "SaveAs", _
                   System.Reflection.BindingFlags.InvokeMethod, _
                   Nothing, thisDoc, New System.Object(0) {fileName})

            ' Word is closed here after a successful SaveAs. After an exception it is closed in the
            ' catch below.
            newWordDoc.GetType.InvokeMember( _
                    "Quit", _
                   System.Reflection.BindingFlags.InvokeMethod, _
                   Nothing, newWordDoc, Nothing)

            ' True is returned only after the save and Quit have both succeeded.
            Return True

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            ' Word may not have been started yet, for example when a part fails to export. It is
            ' quit only if it exists, with False as the SaveChanges argument, and any error during
            ' Quit is ignored.
            If Not (newWordDoc Is Nothing) Then
                Try
                    newWordDoc.GetType.InvokeMember( _
                            "Quit", _
                           System.Reflection.BindingFlags.InvokeMethod, _
                           Nothing, newWordDoc, New System.Object(0) {False})
                Catch ex2 As Exception
                End Try
            End If
            ' Every failure outside the per-part and header Try blocks ends here. The user sees
            ' the exception text and the caller gets False.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' A default template is created on first use so later report code can rely on
    ''' FRM_Reports.defaultTemplate being set. The rep argument is not used here.
    ''' </summary>
    Public Function createQuickSummaryAllDSReport(ByRef rep As ReportPrinting.ReportData) As DevExpress.XtraReports.UI.XtraReport
        ' define templates
        If FRM_Reports.defaultTemplate Is Nothing Then FRM_Reports.defaultTemplate = New ReportTemplate

        Return createReportQuickSummaryAllDS()
    End Function

    Public Function createReportQuickSummaryAllDS() As DevExpress.XtraReports.UI.XtraReport

    End Function

    ''' <summary>
    ''' As with the all-sections variant, the default template is ensured first. rep is ignored, and
    ''' the diagrams option is always passed as True.
    ''' </summary>
    Public Function createQuickSummaryReport(dsIndex As Integer, ByRef rep As ReportPrinting.ReportData, withSketch As Boolean) As DevExpress.XtraReports.UI.XtraReport
        ' define templates
        If FRM_Reports.defaultTemplate Is Nothing Then FRM_Reports.defaultTemplate = New ReportTemplate

        Return createReportQuickSummary(dsIndex, withSketch, True)

    End Function

    Public Function createReportQuickSummary(dsIndex As Integer, withSketch As Boolean, withDiagrams As Boolean) As DevExpress.XtraReports.UI.XtraReport

    End Function

    ''' <summary>
    ''' The report is built from the shared default template, which is created here if it does not
    ''' exist yet. rep is not used.
    ''' </summary>
    Public Function createAllSectionsReport(ByRef rep As ReportPrinting.ReportData, OptionIncludeWallElementsB As Boolean) As DevExpress.XtraReports.UI.XtraReport
        ' define templates
        If FRM_Reports.defaultTemplate Is Nothing Then FRM_Reports.defaultTemplate = New ReportTemplate

        Return createReportFromTemplateAllDS(FRM_Reports.defaultTemplate, OptionIncludeWallElementsB)
    End Function

    ''' <summary>
    ''' The subreport is placed in the report's detail band, which is created when the report has
    ''' none. The function always returns True.
    ''' </summary>
    Public Function insertReport(ByRef report As DevExpress.XtraReports.UI.XtraReport, ByRef subReport As DevExpress.XtraReports.UI.XtraReport, y As Integer, pageBreakBefore As Boolean, pageBreakAfter As Boolean) As Boolean
        Dim DetailBand As DevExpress.XtraReports.UI.DetailBand
        ' Only the first DetailBand found is used, so repeated calls stack subreports in that one
        ' band at different y positions.
        DetailBand = report.Bands.GetBandByType(GetType(DevExpress.XtraReports.UI.DetailBand))
        If DetailBand Is Nothing Then
            DetailBand = New DevExpress.XtraReports.UI.DetailBand()
            report.Bands.Add(DetailBand)
        End If
        ' The band is grown to at least y + 8 and never shrunk, so it stays tall enough for the
        ' controls placed at y + 2 to y + 6 below. For example, y = 100 makes the band at least
        ' 108 high.
        If DetailBand.Height < y + 8 Then DetailBand.Height = y + 8

        Dim xrs As DevExpress.XtraReports.UI.XRSubreport = New DevExpress.XtraReports.UI.XRSubreport()
        xrs.ReportSource = subReport
        ' The vertical offsets order the controls: the leading break at y + 2, the subreport at y
        ' + 4, and the trailing break at y + 6. This puts the breaks before and after the
        ' subreport in page flow.
        xrs.Top = y + 4
        DetailBand.Controls.Add(xrs)
        If pageBreakBefore Then
            Dim pageBreak As DevExpress.XtraReports.UI.XRPageBreak
            pageBreak = New DevExpress.XtraReports.UI.XRPageBreak
            pageBreak.Top = y + 2
            DetailBand.Controls.Add(pageBreak)
        End If
        If pageBreakAfter Then
            Dim pageBreak3 As DevExpress.XtraReports.UI.XRPageBreak
            pageBreak3 = New DevExpress.XtraReports.UI.XRPageBreak
            pageBreak3.Top = y + 6
            DetailBand.Controls.Add(pageBreak3)
        End If
        Return True
    End Function


    ''' <summary>
    ''' templ is a template name or path here, not a template object. It is loaded into a new
    ''' ReportTemplate, and the result is passed on to createReportFromTemplate together with the
    ''' unchanged options.
    ''' </summary>
    Public Function createReportFromTemplate(ByRef templ As String, dsIndex As Integer, OptionIncludeGlobal As Boolean, OptionIncludeLocal As Boolean, OptionIncludeWallElementsB As Boolean) As DevExpress.XtraReports.UI.XtraReport
        Try
            Dim template As New ReportTemplate
            template.load(templ)

            Return createReportFromTemplate(template, dsIndex, OptionIncludeGlobal, OptionIncludeLocal, OptionIncludeWallElementsB)
        Catch Ex As Exception
            ' Any failure, in loading the template or in building the report, is turned into
            ' Nothing without a message, so callers must check for Nothing.
            Return Nothing
        End Try
    End Function

End Module
