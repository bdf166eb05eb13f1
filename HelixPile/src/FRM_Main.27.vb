Imports System.Windows.Forms
Imports Elegant
Imports Elegant.Ui
Imports System.Drawing.Printing
Imports DeepExLink

Partial Public Class FRM_Main


    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs an external load import of the given kind. For kind 1, or the kind whose code comes
    ''' from BinaryResources.GetInt(2), it first makes sure the matching executable path names an
    ''' existing file, and asks the user to locate it if not. It then asks for the data file, gets
    ''' an importer slot from SelectAddLoadImporter, imports into Project3D and refreshes the
    ''' design-section UI. importType is passed ByRef but is only read here.
    ''' </summary>
    Private Sub LaunchExternalLoadImports(ByRef importType As Integer)
        Select Case importType
            Case 1
                ' Only existence is checked. When the stored path already names an existing file,
                ' no prompt appears.
                If Not My.Computer.FileSystem.FileExists(LoadImportData.LoadImportService.SapExecutablePath) Then
                    MsgBox(TextDecoder.Decode("", 60888), MsgBoxStyle.OkOnly, AppTitle & TextDecoder.Decode("", 58328))
                    Using exeDialog As New System.Windows.Forms.OpenFileDialog()
                        exeDialog.Filter = TextDecoder.Decode("", 61584)
                        exeDialog.Title = TextDecoder.Decode("", 62663)
                        If exeDialog.ShowDialog() = DialogResult.OK Then
                            LoadImportData.LoadImportService.SapExecutablePath = exeDialog.FileName
                            ' Called right after the path is assigned, so the chosen location is
                            ' written out before the import continues.
                            LoadImportData.LoadImportService.WriteExeLocation()
                        Else
                            ' Cancelling the executable picker ends the method before the
                            ' data-file dialog ever opens.
                            Exit Sub
                        End If
                    End Using
                End If
            ' The second case label is computed at run time, so it must not equal 1, or this
            ' branch could never be reached.
            Case BinaryResources.GetInt(2)
                If Not My.Computer.FileSystem.FileExists(LoadImportData.LoadImportService.EtabsExecutablePath) Then
                    MsgBox(TextDecoder.Decode("", 59462), MsgBoxStyle.OkOnly, AppTitle & TextDecoder.Decode("", 58582))
                    Using exeDialog As New System.Windows.Forms.OpenFileDialog()
                        exeDialog.Filter = TextDecoder.Decode("", 57770)
                        exeDialog.Title = TextDecoder.Decode("", 60797)
                        If exeDialog.ShowDialog() = DialogResult.OK Then
                            LoadImportData.LoadImportService.EtabsExecutablePath = exeDialog.FileName
                            LoadImportData.LoadImportService.WriteExeLocation()
                        Else
                            Exit Sub
                        End If
                    End Using
                End If
        End Select

        ' The default filter is set first and then overridden for each known import kind. Any
        ' other importType keeps the default.
        Dim fileDialog As New System.Windows.Forms.OpenFileDialog()
        fileDialog.Filter = TextDecoder.Decode("", 58598)
        If importType = 1 Then
            fileDialog.Filter = TextDecoder.Decode("", 57525)
        End If
        If importType = BinaryResources.GetInt(2) Then
            fileDialog.Filter = TextDecoder.Decode("", 58324)
        End If
        ' The dialog result is not checked. Cancellation is instead detected by the empty FileName
        ' test below.
        fileDialog.ShowDialog()
        If fileDialog.FileName <> "" Then
            Dim importerIndex As Integer = 0
            ' importerIndex comes back ByRef as the slot the importer occupies, or as -1 with
            ' Nothing when the user cancels the pick. In that case nothing else happens.
            Dim importer As LoadImportData.LoadImporter = SelectAddLoadImporter(importerIndex)
            If importer IsNot Nothing Then
                importer.TYPE = importType
                importer.FilePath = fileDialog.FileName
                ' Only a True result stores importer.Clone() back at importerIndex. The tab rename
                ' and refresh below run whether or not the import succeeded.
                If LoadImportData.LoadImportService.ImportLoads(CountryLookup.Project3D, importer, True, True, False) Then
                    CountryLookup.Project3D.LoadImports(importerIndex) = importer.Clone()
                End If
                ' With exactly one tab whose caption starts with the decoded prefix, the caption
                ' is replaced by the name of the design section at
                ' UnitConversions.SelectedLoadCase.
                If DesignSectionTabs.TabPages.Count = 1 AndAlso DesignSectionTabs.TabPages(0).Text.StartsWith(TextDecoder.Decode("", 60973)) Then
                    DesignSectionTabs.TabPages(0).Text = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Name
                End If
                Update_DesignSectionElegant(DesignSectionList, CountryLookup.Project3D.DesignSections)
                refreshViews()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses which entry of Project3D.LoadImports to fill. With none, a new importer is appended
    ''' and index is 0. With one, that entry is reused without asking. With two or more, the user
    ''' picks from a list. index returns the chosen position, or -1 together with a Nothing result
    ''' when the pick is cancelled.
    ''' </summary>
    Private Function SelectAddLoadImporter(ByRef index As Integer) As LoadImportData.LoadImporter
        Dim importer As LoadImportData.LoadImporter = Nothing
        If CountryLookup.Project3D.LoadImports.Count = 0 Then
            importer = New LoadImportData.LoadImporter()
            CountryLookup.Project3D.LoadImports.Add(importer)
            index = 0
        ElseIf CountryLookup.Project3D.LoadImports.Count = 1 Then
            importer = CountryLookup.Project3D.LoadImports(0)
            index = 0
        Else
            Dim names As New List(Of String)
            Dim counter As Integer = 0
            For Each item As LoadImportData.LoadImporter In CountryLookup.Project3D.LoadImports
                counter += 1
                ' Unnamed importers get the decoded prefix plus their 1-based position; for
                ' example, the third entry gets the prefix followed by "3". This renames the
                ' stored items themselves, not just the list labels.
                If item.NAME = "" Then
                    item.NAME = TextDecoder.Decode("", 60785) & CStr(counter)
                End If
                names.Add(item.NAME)
            Next
            Dim selector As FRM_SelectFromList
            Dim selectedIndex As Integer = 0
            selector = New FRM_SelectFromList(names, selectedIndex, TextDecoder.Decode("", 58078))
            If selector.val < 0 Then
                index = -1
                Return Nothing
            End If
            ' selector.val is a position in names, and names was filled in the same order as
            ' LoadImports, so it indexes the same importer.
            importer = CountryLookup.Project3D.LoadImports(selector.val)
            index = selector.val
        End If
        Return importer
    End Function

    ''' <summary>
    ''' Opens the importer editor. With no importers, a new one is created and added only if the
    ''' editor is accepted. Otherwise the user picks an existing importer, which is edited in place.
    ''' Unnamed entries get default names, as in SelectAddLoadImporter.
    ''' </summary>
    Private Sub SPL_IMPORT_LOADS_ButtonClick(sender As Object, e As System.EventArgs) Handles ImportLoadsSplitButton.ButtonClick
        Dim names As New List(Of String)
        Dim counter As Integer = 0
        Dim selector As FRM_SelectFromList
        For Each importer As LoadImportData.LoadImporter In CountryLookup.Project3D.LoadImports
            counter += 1
            If importer.NAME = "" Then
                importer.NAME = TextDecoder.Decode("", 58829) & CStr(counter)
            End If
            names.Add(importer.NAME)
        Next
        If names.Count = 0 Then
            Dim newImporter As New LoadImportData.LoadImporter With {.NAME = TextDecoder.Decode("", 63005)}
            If HandleLoadImporterFormLaunch(newImporter) Then
                CountryLookup.Project3D.LoadImports.Add(newImporter)
            End If
        Else
            Dim selectedIndex As Integer = 0
            selector = New FRM_SelectFromList(names, selectedIndex, TextDecoder.Decode("", 62673))
            ' A negative val means the pick was cancelled, so no editor opens.
            If selector.val >= 0 Then
                HandleLoadImporterFormLaunch(CountryLookup.Project3D.LoadImports(selector.val))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows FRM_ExternalLoadImporter for the importer and returns True only when its GetVals
    ''' reports acceptance. On acceptance it may push the importer's loads into the design sections,
    ''' then renames a lone prefixed tab and refreshes the list and views. A False result leaves the
    ''' project untouched; callers rely on it to decide whether to add a new importer.
    ''' </summary>
    Private Function HandleLoadImporterFormLaunch(ByRef importer As LoadImportData.LoadImporter) As Boolean
        Dim launched As Boolean
        If (New FRM_ExternalLoadImporter(importer)).GetVals Then
            launched = True
            ' The box style and the expected answer both come from BinaryResources.
            ' ImportLoadsToDesignSections runs only when the user's answer equals that code; the
            ' refresh below runs either way.
            If MsgBox(TextDecoder.Decode("", 63024), CType(BinaryResources.GetInt(15), MsgBoxStyle), AppTitle & TextDecoder.Decode("", 58897)) = CType(BinaryResources.GetInt(17), MsgBoxResult) Then
                LoadImportData.LoadImportService.ImportLoadsToDesignSections(CountryLookup.Project3D, importer, True)
            End If
            If DesignSectionTabs.TabPages.Count = 1 AndAlso DesignSectionTabs.TabPages(0).Text.StartsWith(TextDecoder.Decode("", 58636)) Then
                DesignSectionTabs.TabPages(0).Text = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Name
            End If
            Update_DesignSectionElegant(DesignSectionList, CountryLookup.Project3D.DesignSections)
            refreshViews()
        End If
        Return launched
    End Function

    Private Sub BTN_ADD_NEW_LOADIMPORTER_Click(sender As Object, e As System.EventArgs) Handles AddLoadImporterButton.Click
        ' The default name is the decoded prefix plus Count + 1; for example, with two importers
        ' the new one ends in "3". The importer joins LoadImports only if the editor is accepted.
        Dim newImporter As New LoadImportData.LoadImporter With {.NAME = TextDecoder.Decode("", 57943) & CStr(CountryLookup.Project3D.LoadImports.Count + 1)}
        If HandleLoadImporterFormLaunch(newImporter) Then
            CountryLookup.Project3D.LoadImports.Add(newImporter)
        End If
    End Sub

    ''' <summary>
    ''' Imports a borehole file into Project3D, then finishes opening it under a title built from
    ''' the file's base name, a decoded separator and the project name. Any exception is reported
    ''' with its message, and Finally always restores the cursor.
    ''' </summary>
    Private Sub BTN_ImportDINGO_Click(sender As Object, e As System.EventArgs) Handles ImportDingoButton.Click
        Try
            Dim fileDialog As New System.Windows.Forms.OpenFileDialog()
            fileDialog.Title = TextDecoder.Decode("", 60725)
            fileDialog.Filter = TextDecoder.Decode("", 57427)
            fileDialog.FilterIndex = 1
            fileDialog.Multiselect = False
            If fileDialog.ShowDialog() = DialogResult.OK Then
                ' ShowWizard is set before the import runs, so it is already True when
                ' WrapUpOpenFile is reached.
                UnitConversions.ShowWizard = True
                Dim fileName As String = fileDialog.FileName
                Application.UseWaitCursor = True
                ' DoEvents lets the wait cursor appear before the import blocks the UI thread.
                Application.DoEvents()
                ' The project file path is cleared, so after the import the project is not linked
                ' to whichever file was open before.
                SummaryTableBuilder.ProjectFilePath = ""
                Dim extractor As New BoreholeImport.BoreholeRowExtractor()
                extractor.ImportDingoFileToDeepFND(fileName, CountryLookup.Project3D)
                Dim baseName As String = System.IO.Path.GetFileNameWithoutExtension(fileName)
                Dim title As String = baseName & TextDecoder.Decode("", 58577) & CountryLookup.Project3D.GeneralInfo.Name
                WrapUpOpenFile(title)
                MessageBox.Show(TextDecoder.Decode("", 60560), AppTitle & TextDecoder.Decode("", 59479), MessageBoxButtons.OK, CType(BinaryResources.GetInt(291), MessageBoxIcon))
            End If
        Catch ex As Exception
            MessageBox.Show(TextDecoder.Decode("", 60265) & ex.Message, AppTitle & TextDecoder.Decode("", 61996), MessageBoxButtons.OK, CType(BinaryResources.GetInt(27), MessageBoxIcon))
        Finally
            Application.UseWaitCursor = False
        End Try
    End Sub

    ''' <summary>
    ''' Opens FRM_SuProfile on the project's SuProfiles, with -1 as the starting selection index.
    ''' </summary>
    Private Sub BTN_SuProfileLists_Click(sender As Object, e As System.EventArgs) Handles SuProfileListsButton.Click
        Dim selectedIndex As Integer = -1
        Dim result = (New FRM_SuProfile(CountryLookup.Project3D.SuProfiles, selectedIndex)).getVals
    End Sub

    ''' <summary>
    ''' Runs the settlement fit for the current stage of the design section at SelectedLoadCase,
    ''' using default CurveOptions. Section and stage are read from CountryLookup.DesignSections,
    ''' whereas other handlers here read Project3D.DesignSections.
    ''' </summary>
    Private Sub BTN_Calibrate_Click(sender As Object, e As System.EventArgs) Handles CalibrateButton.Click
        Dim options As New SettlementFitting.CurveOptions()
        Dim fitness As New SettlementFitting.SettlementFitness()
        Dim sectionIndex As Integer = UnitConversions.SelectedLoadCase
        Dim stage As Integer = CountryLookup.DesignSections(sectionIndex).CurrentStage
        Dim fittedLayers As List(Of EarthPressure.SoilLayer2)
        Dim section As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(sectionIndex)
        fittedLayers = fitness.PerformFitForStageWithInSituTestlogic(section, stage, CountryLookup.Project3D, options)
        ' A Nothing result means no fit, and only the failure box is shown. On success the user is
        ' told, then asked whether to compare the project's Sleeves with the fitted layers.
        If fittedLayers IsNot Nothing Then
            MsgBox(TextDecoder.Decode("", 57503), MsgBoxStyle.OkOnly, AppTitle & TextDecoder.Decode("", 58304))
            If MsgBox(TextDecoder.Decode("", 62327), CType(BinaryResources.GetInt(15), MsgBoxStyle), AppTitle & TextDecoder.Decode("", 57607)) = CType(BinaryResources.GetInt(17), MsgBoxResult) Then
                Dim comparisonForm As New FRM_SoilComparison(CountryLookup.Project3D.Sleeves, fittedLayers)
            End If
        Else
            MsgBox(TextDecoder.Decode("", 62082), MsgBoxStyle.OkOnly, AppTitle & TextDecoder.Decode("", 60683))
        End If
    End Sub

    ''' <summary>
    ''' Opens the tip response factor form for the selected load case and that section's current
    ''' stage. When accepted, links in all design sections are re-examined for that load case before
    ''' the views are redrawn.
    ''' </summary>
    Private Sub BTN_TipResponseFactors_Click(sender As Object, e As System.EventArgs) Handles TipResponseFactorsButton.Click
        If (New FRM_TipResponseFactors(UnitConversions.SelectedLoadCase, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage)).getVALS Then
            SummaryTableBuilder.ExamineAllLinks(UnitConversions.SelectedLoadCase, CountryLookup.Project3D.DesignSections)
            refreshViews()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as BTN_ImportDINGO_Click, but through the Excel reader. Here the wait cursor is
    ''' never switched on, although Finally still resets it.
    ''' </summary>
    Private Sub BTN_ImportDingoExcel_Click(sender As Object, e As System.EventArgs) Handles ImportDingoExcelButton.Click
        Try
            Dim fileDialog As New System.Windows.Forms.OpenFileDialog()
            fileDialog.Title = TextDecoder.Decode("", 59718)
            fileDialog.Filter = TextDecoder.Decode("", 61706)
            fileDialog.FilterIndex = 1
            fileDialog.Multiselect = False
            If fileDialog.ShowDialog() = DialogResult.OK Then
                UnitConversions.ShowWizard = True
                Dim fileName As String = fileDialog.FileName
                Application.DoEvents()
                SummaryTableBuilder.ProjectFilePath = ""
                Dim extractor As New BoreholeImport.BoreholeRowExtractor()
                extractor.ImportDingoFileExcelToDeepFND(fileName, CountryLookup.Project3D)
                Dim baseName As String = System.IO.Path.GetFileNameWithoutExtension(fileName)
                Dim title As String = baseName & TextDecoder.Decode("", 57969) & CountryLookup.Project3D.GeneralInfo.Name
                WrapUpOpenFile(title)
                MessageBox.Show(TextDecoder.Decode("", 62830), AppTitle & TextDecoder.Decode("", 61071), MessageBoxButtons.OK, CType(BinaryResources.GetInt(291), MessageBoxIcon))
            End If
        Catch ex As Exception
            MessageBox.Show(TextDecoder.Decode("", 59778) & ex.Message, AppTitle & TextDecoder.Decode("", 58114), MessageBoxButtons.OK, CType(BinaryResources.GetInt(27), MessageBoxIcon))
        Finally
            Application.UseWaitCursor = False
        End Try
    End Sub

    ''' <summary>
    ''' Exports the whole project to a JSON file chosen by the user.
    ''' </summary>
    Private Sub BTN_ExportDeepFNDtoJSON_Click(sender As Object, e As System.EventArgs) Handles ExportDeepFndJsonButton.Click
        Try
            Dim saveDialog As New System.Windows.Forms.SaveFileDialog()
            saveDialog.Title = TextDecoder.Decode("", 62511)
            saveDialog.Filter = TextDecoder.Decode("", 61359)
            saveDialog.FilterIndex = 1
            saveDialog.DefaultExt = TextDecoder.Decode("", 61090)
            ' The suggested name reuses the base name of the current project file. When no file
            ' path is set, it uses the project name instead, followed by the same decoded suffix
            ' in both cases.
            If Not String.IsNullOrEmpty(SummaryTableBuilder.ProjectFilePath) Then
                Dim baseName As String = System.IO.Path.GetFileNameWithoutExtension(SummaryTableBuilder.ProjectFilePath)
                saveDialog.FileName = baseName & TextDecoder.Decode("", 60050)
            Else
                saveDialog.FileName = CountryLookup.Project3D.GeneralInfo.Name & TextDecoder.Decode("", 60050)
            End If
            If saveDialog.ShowDialog() = DialogResult.OK Then
                Dim fileName As String = saveDialog.FileName
                Application.UseWaitCursor = True
                ' PerformAllCalcs runs before the writer, so the exported project carries freshly
                ' computed results rather than whatever was last calculated.
                PerformAllCalcs(True)
                Application.DoEvents()
                PileJsonExport.PileJsonWriter.ExportToJSONfile(CountryLookup.Project3D, fileName)
            End If
        Catch ex As Exception
            ' Errors from the calculation and from the writer both land here, and the user sees
            ' the exception message appended to a decoded prefix.
            MessageBox.Show(TextDecoder.Decode("", 58318) & ex.Message, AppTitle & TextDecoder.Decode("", 60461), MessageBoxButtons.OK, CType(BinaryResources.GetInt(27), MessageBoxIcon))
        Finally
            Application.UseWaitCursor = False
        End Try
    End Sub

End Class
