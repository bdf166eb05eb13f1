Imports FoundationDesignBase
Imports HelixPile.GeneralCalcs
Imports System.IO
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module ReportModule

    ''' <summary>
    ''' Builds one Word document from the report. It writes each report part to its own numbered
    ''' temporary RTF file, then starts Word and appends those files in number order. Next it adds
    ''' page numbers to the footer, fits the tables and saves the result under outputFileName. It
    ''' returns True only if the whole sequence runs without an exception. Any exception shows a
    ''' message box and returns False. selectionFlag is not read anywhere in the body.
    ''' </summary>
    Public Function exportToWordSelDS(ByRef reportTemplate As HelixPile.ReportTemplate, ByRef outputFileName As String, ByRef selectionFlag As Boolean) As Boolean

        'Declarations
        Dim aa As String 'temp filename for a given report section
        Dim i As Integer 'parser variable
        Dim j As Integer 'parser variable

        ' Holds the number of the last temporary file written. The cover page is file 0, and each
        ' part that actually exports takes the next number, so the files always run 0..p with no
        ' gaps.
        Dim p As Integer 'report number

        Dim ReportByPages As DevExpress.XtraReports.UI.XtraReport 'Report by pages

        ' Where the logos are looked for (as the report builder's logo search does), and how each
        ' section's temporary file is named from the output file (report.doc -> report3.doc).
        Const UserInfoLocalFolder As String = "\"
        ' Each temporary file name is built by inserting the part number before ".doc". The search
        ' value and the replacement share the same ".doc" text, so Replace("…report.doc") with p =
        ' 3 yields "…report3.doc".
        Const userlogoFileName As String = "Default\logoDefault.jpg"
        Const commonlogopath As String = "\..\Icons\logo.JPG"
        Const commonLogoFileName As String = "\Icons\logo.JPG"
        Const useLogoName As String = "logoDefault.jpg"
        Const imagereplacedpath As String = ".doc"
        Const imagereplacedname As String = ".doc"

        ' wordapp is the Word application, document is its Documents collection, and ValsCopy3 is
        ' the new blank document that every part is appended to.
        Dim wordapp, document, ValsCopy3 As Object 'Word-ExcelVariables

        ' Holds the numbers of the files after which a trailing paragraph is deleted: the cover
        ' page (0) and each design-section heading.
        Dim sect As ArrayList

        '####################################################################
        Try  'Word Automation
            'Check if there is a USER LOGO


            'First Check if there is a USER LOGO
            Try
                ' First candidate for the logo: My Documents, then "\", then the FileNameZ folder,
                ' then Default\logoDefault.jpg.
                Dim uLogoFileName As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).ToString & UserInfoLocalFolder
                uLogoFileName = uLogoFileName & UnitConversions.FileNameZ & userlogoFileName

                ' Checking for the file first avoids an exception when no user logo exists. Any
                ' other load failure is swallowed by the empty Catch, and the later candidates are
                ' then tried.
                If My.Computer.FileSystem.FileExists(uLogoFileName) Then
                    LogoImage = Image.FromFile(uLogoFileName)
                End If

            Catch ex As Exception

            End Try

            Try
                ' The install-folder logos are tried only while LogoImage is still empty. The
                ' "\Icons" path is reached only when loading the "\..\Icons" path throws. If both
                ' fail, LogoImage is explicitly left as Nothing.
                If LogoImage Is Nothing Then
                    LogoImage = Image.FromFile(Application.StartupPath & commonlogopath)

                End If
            Catch ex As Exception
                Try
                    If LogoImage Is Nothing Then
                        LogoImage = Image.FromFile(Application.StartupPath & commonLogoFileName)

                    End If
                Catch ex1 As Exception
                    LogoImage = Nothing

                End Try

            End Try
            Try
                ' This project-folder logo is tried on every call and replaces whatever was loaded
                ' above when it loads. If it fails, the earlier result stays.
                LogoImage = Image.FromFile(UnitConversions.ProjectFolder & useLogoName)
            Catch ex As Exception

            End Try


            ' Takes only the file name after the last backslash of outputFileName and places it
            ' under My Documents\FileNameZ. For example, C:\Jobs\report.doc gives …\Documents\
            ' followed by FileNameZ and report.doc, and the cover then becomes report0.doc.
            aa = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).ToString & UserInfoLocalFolder & UnitConversions.FileNameZ & outputFileName.Substring(outputFileName.LastIndexOf(UserInfoLocalFolder) + 1)
            p = 0

            ' The flag is set to True before the cover page and each design-section heading are
            ' built, and to False before every content section.
            TextBlocks.ReplaceVariablesOnLoad = True
            ReportByPages = ReportBuilder.coverPage(-1)

            ' SingleFile mode writes the whole part into one continuous RTF file, so Word can
            ' later insert it with a single InsertFile call.
            ReportByPages.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile

            ReportByPages.ExportToRtf(aa.Replace(imagereplacedpath, p & imagereplacedname))
            ' Clearing the reference is needed because the check after each Select only exports
            ' when a report exists. Codes that build nothing (42 and Case Else) would otherwise
            ' re-export the previous part.
            ReportByPages = Nothing




            'basics and units
            'getSection returns the section code
            Dim s1 As Integer = reportTemplate.sections.count
            sect = New ArrayList

            ' File 0 (the cover) is registered here so the merge loop trims its trailing
            ' paragraph.
            sect.Add(0)

            'insert content
            For i = 0 To s1 - 1
                TextBlocks.ReplaceVariablesOnLoad = False

                Select Case reportTemplate.sections.getSection(i)
                    ' In this pass, code 5 builds structural materials. In the per-design-section
                    ' pass below, the same code builds design codes.
                    Case 5
                        ReportByPages = ReportBuilder.structuralMaterials()

                    ' Codes 25 and 54 also appear in the per-section pass, so those parts are
                    ' exported once here and again for every included design section.
                    Case 25
                        ReportByPages = ReportBuilder.tiebacks()

                    Case 42

                    Case 43
                        ReportByPages = ReportBuilder.basicsAndUnits()
                    Case 44
                        ReportByPages = ReportBuilder.scope()
                    Case 45
                        ReportByPages = ReportBuilder.references()
                    Case 46
                        ReportByPages = ReportBuilder.codes()
                    Case 47
                        ReportByPages = ReportBuilder.generalAssumptions()
                    Case 48
                        ReportByPages = ReportBuilder.designParameters()
                    Case 54
                        ReportByPages = ReportBuilder.Helicals()

                    Case Else

                End Select

                ' p is incremented before export, so the file name always matches the number the
                ' merge loop will look for.
                If Not ReportByPages Is Nothing Then
                    p += 1 'increment the section numbers
                    ReportByPages.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
                    ReportByPages.ExportToRtf(aa.Replace(imagereplacedpath, p & imagereplacedname))
                    ReportByPages = Nothing
                End If



            Next
            'ds milara
            For j = 0 To CountryLookup.DesignSections().GetUpperBound(0)
                Dim ds As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(j)
                If ds.IsCalculated = True And ds.IncludeInReport = True Then

                    TextBlocks.ReplaceVariablesOnLoad = True
                    ' The section index is stored on TextBlocks before the heading is built. The
                    ' value then stays set for the content parts that follow.
                    TextBlocks.DefaultSectionId = j
                    p += 1

                    ' The heading's file number is recorded so the merge loop removes the trailing
                    ' paragraph after inserting that file.
                    sect.Add(p)
                    ReportByPages = ReportBuilder.dsHeading(j)
                    ReportByPages.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
                    ReportByPages.ExportToRtf(aa.Replace(imagereplacedpath, p & imagereplacedname))
                    ReportByPages = Nothing
                    For i = 0 To s1 - 1
                        TextBlocks.ReplaceVariablesOnLoad = False
                        Select Case reportTemplate.sections.getSection(i)
                            Case 5
                                ReportByPages = ReportBuilder.designCodes(j)
                            Case 6
                                ReportByPages = ReportBuilder.soilLayersForHelicals()
                            Case 7
                                ReportByPages = ReportBuilder.soilTypes(j)
                            Case 8
                                ReportByPages = ReportBuilder.structuralMaterials()
                            Case 25
                                ReportByPages = ReportBuilder.tiebacks()
                            Case 26
                                ReportByPages = ReportBuilder.stageSketches(j)
                            Case 27
                                ReportByPages = ReportBuilder.stageAssumptions(j)
                            Case 28
                                ReportByPages = ReportBuilder.supportProperties(j)
                            Case 29
                                ReportByPages = ReportBuilder.quickSummary(j, True, True)
                            Case 34
                                ReportByPages = ReportBuilder.lineLoads(j)
                            Case 35
                                ReportByPages = ReportBuilder.surcharges(j)
                            Case 38
                                ' Codes 38 to 40 are skipped when the section has no Anchors3.
                                ' Codes 65, 67, 70 and 71 read Anchors3(0) without that check, so
                                ' any exception there reaches the outer Catch and the function
                                ' returns False.
                                If Not ds.Anchors3 Is Nothing Then
                                    ReportByPages = ReportBuilder.reactions(j)
                                End If
                            Case 39
                                If Not ds.Anchors3 Is Nothing Then
                                    ReportByPages = ReportBuilder.stressChecks(j)
                                End If
                            Case 40
                                If Not ds.Anchors3 Is Nothing Then
                                    ReportByPages = ReportBuilder.capacities(j)
                                End If
                            Case 41
                                ' The index part sits inside the per-section loop, so it is
                                ' produced once for every included design section.
                                ReportByPages = ReportBuilder.index(reportTemplate)
                            Case 49
                                ReportByPages = ReportBuilder.seismic(j)
                            Case 54
                                ReportByPages = ReportBuilder.Helicals()
                            Case 60
                                ReportByPages = ReportBuilder.stageSketchesFailureModes(j, 0)
                            Case 61
                                ReportByPages = ReportBuilder.LoadGroupData(CountryLookup.DesignSections(j), j, 0)
                            Case 62
                                ReportByPages = ReportBuilder.stageSketchesWithDepthAnalysis(j)
                            Case 63
                                ReportByPages = ReportBuilder.stageSketchesWithSettlementAnalysis(j)
                            Case 64



                                ReportByPages = ReportBuilder.InsertPYresponse(CountryLookup.DesignSections(j))
                            Case 65
                                ReportByPages = ReportBuilder.InstallationTorqueTable(CountryLookup.DesignSections(j).Anchors3(0), j)
                            Case 66
                                ReportByPages = ReportBuilder.stagePlateResults(j)
                            Case 67
                                ReportByPages = ReportBuilder.StressPointsAlongPile(CountryLookup.DesignSections(j).Anchors3(0), j)
                            Case 68
                                ReportByPages = ReportBuilder.InsertPileStageEquationsCritical(CountryLookup.DesignSections(j))
                            Case 69
                                ReportByPages = ReportBuilder.stageSketchesLateralAnalysisResultsFull(j, 0)
                            Case 70
                                ' Codes 70 and 71 call the same builder with the same arguments,
                                ' so selecting both exports the same part twice.
                                ReportByPages = ReportBuilder.StressPointsAlongPileLateral(CountryLookup.DesignSections(j).Anchors3(0), j)
                            Case 71
                                ReportByPages = ReportBuilder.StressPointsAlongPileLateral(CountryLookup.DesignSections(j).Anchors3(0), j)
                            Case 73
                                ReportByPages = ReportBuilder.PileGroupStageSummaryResults(j)
                            Case 74
                                ReportByPages = ReportBuilder.PileGroupLateralPileResultGraphs(j)
                            Case 75
                                ReportByPages = ReportBuilder.PileGroupPileCapMomentContours(j)
                            Case 76
                                ReportByPages = ReportBuilder.PileGroupPileCapShearContours(j)
                            Case 77
                                ReportByPages = ReportBuilder.PileGroupPileCapLateralContours(j)
                            Case 78
                                ReportByPages = ReportBuilder.PileGroupPileCapDZcontours(j)
                            Case 79
                                ReportByPages = ReportBuilder.PileGroupPileIndividualStageSummary(CountryLookup.DesignSections(j))
                            Case 80
                                ReportByPages = ReportBuilder.PileGroupPileCapInput(j)
                            Case 81
                                ReportByPages = ReportBuilder.PileCapSlabStripsSummaryResults(j, True)
                            Case 82
                                ReportByPages = ReportBuilder.PileCapPunchingChecks(j, True)

                            Case Else

                        End Select

                        ' Same export step as the first pass. It continues the same numbering, so
                        ' after both passes the files 1..p follow the template order within each
                        ' included section.
                        If Not ReportByPages Is Nothing Then
                            p = p + 1
                            ReportByPages.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
                            ReportByPages.ExportToRtf(aa.Replace(imagereplacedpath, p & imagereplacedname))
                            ReportByPages = Nothing

                        End If

                    Next
                End If

            Next

            'Open Word Application
            Dim t As Object = Type.GetTypeFromProgID("Word.Application")
            ' Word is created from its ProgID and then driven only through reflection InvokeMember
            ' calls. If Word is not registered, GetTypeFromProgID returns Nothing, CreateInstance
            ' throws, and the outer Catch returns False.
            wordapp = Activator.CreateInstance(t)
            document = wordapp.GetType.InvokeMember("Documents", System.Reflection.BindingFlags.GetProperty Or System.Reflection.BindingFlags.InvokeMethod, Nothing, wordapp, Nothing)
            ' Documents.Add creates the blank target document that all parts are appended to.
            ValsCopy3 = document.GetType.InvokeMember("Add", System.Reflection.BindingFlags.GetProperty Or System.Reflection.BindingFlags.InvokeMethod, Nothing, document, Nothing)


            'Corrections to Word Files
            For j = 0 To p
                ' A failure on one file shows a message and moves on to the next file. In that
                ' case the Delete at the end of the Try is skipped, so the failed file stays on
                ' disk.
                Try
                    Dim rangeObj As Object = ValsCopy3.GetType.InvokeMember("Range", System.Reflection.BindingFlags.InvokeMethod, Nothing, ValsCopy3, Nothing)
                    Dim paragraphsObj As Object = rangeObj.GetType.InvokeMember("Paragraphs", System.Reflection.BindingFlags.GetProperty, Nothing, rangeObj, Nothing)
                    Dim lastParagraph As Object = paragraphsObj.GetType.InvokeMember("Last", System.Reflection.BindingFlags.GetProperty, Nothing, paragraphsObj, Nothing)
                    Dim lastRange As Object = lastParagraph.GetType.InvokeMember("Range", System.Reflection.BindingFlags.GetProperty, Nothing, lastParagraph, Nothing)
                    lastRange.GetType.InvokeMember("InsertFile", System.Reflection.BindingFlags.InvokeMethod, Nothing, lastRange, New Object(0) {aa.Replace(imagereplacedpath, j & imagereplacedname)})
                    'remove last page break
                    If sect.Contains(j) Then
                        ' Appends an empty paragraph, then fetches the document's new last
                        ' paragraph again and deletes its range. This is done only for files
                        ' listed in sect.
                        rangeObj = ValsCopy3.GetType.InvokeMember("Range", System.Reflection.BindingFlags.InvokeMethod, Nothing, ValsCopy3, Nothing)
                        paragraphsObj = rangeObj.GetType.InvokeMember("Paragraphs", System.Reflection.BindingFlags.GetProperty, Nothing, rangeObj, Nothing)
                        paragraphsObj.GetType.InvokeMember("Add", System.Reflection.BindingFlags.InvokeMethod, Nothing, paragraphsObj, Nothing)

                        rangeObj = ValsCopy3.GetType.InvokeMember("Range", System.Reflection.BindingFlags.InvokeMethod, Nothing, ValsCopy3, Nothing)
                        paragraphsObj = rangeObj.GetType.InvokeMember("Paragraphs", System.Reflection.BindingFlags.GetProperty, Nothing, rangeObj, Nothing)
                        lastParagraph = paragraphsObj.GetType.InvokeMember("Last", System.Reflection.BindingFlags.GetProperty, Nothing, paragraphsObj, Nothing)
                        lastRange = lastParagraph.GetType.InvokeMember("Range", System.Reflection.BindingFlags.GetProperty, Nothing, lastParagraph, Nothing)
                        lastRange.GetType.InvokeMember("Delete", System.Reflection.BindingFlags.InvokeMethod, Nothing, lastRange, Nothing)
                    End If

                    ' Each temporary file is removed once its content has been inserted.
                    File.Delete(aa.Replace(imagereplacedpath, j & imagereplacedname))
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try

            Next 'tbpath

            'Page numbering
            Try
                ' The Word enum values are boxed as Object so they can be passed in the
                ' InvokeMember argument arrays.
                Dim numPagesField As Object = Microsoft.Office.Interop.Word.WdFieldType.wdFieldNumPages
                Dim pageField As Object = Microsoft.Office.Interop.Word.WdFieldType.wdFieldPage
                Dim args1 As Object() = New Object(0) {}
                Dim args2 As Object() = New Object(1) {}
                Dim activeWindow As Object = wordapp.GetType.InvokeMember("ActiveWindow", System.Reflection.BindingFlags.GetProperty, Nothing, wordapp, Nothing)
                Dim activePane As Object = activeWindow.GetType.InvokeMember("ActivePane", System.Reflection.BindingFlags.GetProperty, Nothing, activeWindow, Nothing)
                Dim paneView As Object = activePane.GetType.InvokeMember("View", System.Reflection.BindingFlags.GetProperty, Nothing, activePane, Nothing)
                args1(0) = Microsoft.Office.Interop.Word.WdSeekView.wdSeekCurrentPageFooter
                ' Setting SeekView moves the Word selection into the current page footer, so the
                ' following Selection calls edit the footer rather than the body.
                paneView.GetType.InvokeMember("SeekView", System.Reflection.BindingFlags.SetProperty, Nothing, paneView, args1)
                Dim paneSelection As Object = activePane.GetType.InvokeMember("Selection", System.Reflection.BindingFlags.GetProperty, Nothing, activePane, Nothing)
                Dim paragraphFormat As Object = activePane.GetType.InvokeMember("ParagraphFormat", System.Reflection.BindingFlags.GetProperty, Nothing, paneSelection, Nothing)
                args1(0) = Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphRight
                paragraphFormat.GetType.InvokeMember("Alignment", System.Reflection.BindingFlags.SetProperty, Nothing, paragraphFormat, args1)
                ' Selection is fetched again after each insert because each step moves the
                ' insertion point. The PAGE field, the typed " of ", and the NUMPAGES field are
                ' therefore placed one after another.
                Dim selection As Object = activeWindow.GetType.InvokeMember("Selection", System.Reflection.BindingFlags.GetProperty, Nothing, activeWindow, Nothing)
                Dim selectionRange As Object = selection.GetType.InvokeMember("Range", System.Reflection.BindingFlags.GetProperty Or System.Reflection.BindingFlags.InvokeMethod, Nothing, selection, Nothing)
                Dim fields As Object = selection.GetType.InvokeMember("Fields", System.Reflection.BindingFlags.GetProperty, Nothing, selection, Nothing)
                args2(0) = selectionRange
                args2(1) = pageField
                fields.GetType.InvokeMember("Add", System.Reflection.BindingFlags.InvokeMethod, Nothing, fields, args2)
                selection = activeWindow.GetType.InvokeMember("Selection", System.Reflection.BindingFlags.GetProperty, Nothing, activeWindow, Nothing)
                args1(0) = " of "
                selection.GetType.InvokeMember("TypeText", System.Reflection.BindingFlags.InvokeMethod, Nothing, selection, args1)
                selection = activeWindow.GetType.InvokeMember("Selection", System.Reflection.BindingFlags.GetProperty, Nothing, activeWindow, Nothing)
                selectionRange = selection.GetType.InvokeMember("Range", System.Reflection.BindingFlags.GetProperty Or System.Reflection.BindingFlags.InvokeMethod, Nothing, selection, Nothing)
                fields = selection.GetType.InvokeMember("Fields", System.Reflection.BindingFlags.GetProperty, Nothing, selection, Nothing)
                args2(0) = selectionRange
                args2(1) = numPagesField
                fields.GetType.InvokeMember("Add", System.Reflection.BindingFlags.InvokeMethod, Nothing, fields, args2)
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try

            'Table formatting
            Dim t1 As Object

            ' Word's Tables collection is 1-based, so the loop below runs from 1 to Count
            ' inclusive.
            t1 = ValsCopy3.GetType.InvokeMember("Tables", System.Reflection.BindingFlags.GetProperty, Nothing, ValsCopy3, Nothing)


            For i = 1 To t1.GetType.InvokeMember("Count", System.Reflection.BindingFlags.GetProperty, Nothing, t1, Nothing)

                Dim o1 As Object = t1.GetType.InvokeMember(
                   "Item",
                   System.Reflection.BindingFlags.InvokeMethod Or
                   System.Reflection.BindingFlags.GetProperty,
                   Nothing,
                   t1,
                   New Object(0) {i}
                )

                ' wdAutoFitWindow stretches each table to the page width between margins.
                ' AllowAutoFit keeps the widths adjustable, and the cell padding is set to 2 (Word
                ' measures it in points).
                o1.GetType.InvokeMember("AutoFitBehavior", System.Reflection.BindingFlags.InvokeMethod, Nothing, o1, New Object(0) {Microsoft.Office.Interop.Word.WdAutoFitBehavior.wdAutoFitWindow})
                o1.GetType.InvokeMember("AllowAutoFit", System.Reflection.BindingFlags.SetProperty, Nothing, o1, New Object(0) {True})
                o1.GetType.InvokeMember("LeftPadding", System.Reflection.BindingFlags.SetProperty, Nothing, o1, New Object(0) {2})
                o1.GetType.InvokeMember("RightPadding", System.Reflection.BindingFlags.SetProperty, Nothing, o1, New Object(0) {2})

                Dim o4 As Object = o1.GetType.InvokeMember("Rows", System.Reflection.BindingFlags.GetProperty Or System.Reflection.BindingFlags.InvokeMethod,
                                                  Nothing,
                                                  o1,
                                                  Nothing)
                ' An automatic height rule on all rows lets each row grow to fit its content
                ' instead of holding a fixed height.
                o4.GetType.InvokeMember("HeightRule", System.Reflection.BindingFlags.SetProperty, Nothing, o4, New Object(0) {Microsoft.Office.Interop.Word.WdRowHeightRule.wdRowHeightAuto})
            Next
            'tables formatting
            'Save File
            ValsCopy3.GetType.InvokeMember("SaveAs2", System.Reflection.BindingFlags.InvokeMethod, Nothing, ValsCopy3, New Object(0) {outputFileName})

            wordapp.GetType.InvokeMember("Quit", System.Reflection.BindingFlags.InvokeMethod, Nothing, wordapp, Nothing)

            exportToWordSelDS = True
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            exportToWordSelDS = False
        End Try

    End Function

End Module
