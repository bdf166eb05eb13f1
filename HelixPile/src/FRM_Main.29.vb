Imports System.IO


Partial Public Class FRM_Main
    Inherits Form


#Region "Buttons for Engineering Uncertainty"


    ''' <summary>
    ''' Import many DeepFND files having the same geometry and soil layer stuff, but only differring in DeepFND calibrations and then match
    ''' Boring to the calibrations
    ''' </summary>
    Private Sub BTN_ImportMultipleDeepFNDandCalibrate_Click(a As Object, b As EventArgs) Handles ImportMultipleDeepFndButton.Click


        Dim outputPath As String = ""
        Dim ListOfFiles As New List(Of String)

        Using fbd As FolderBrowserDialog = New FolderBrowserDialog()
            fbd.Description = "Select the 1) directory with DeepFND files and 2) output directory for new DeepFND files"
            fbd.ShowNewFolderButton = False

            If fbd.ShowDialog() = DialogResult.OK Then
                Dim sPath = fbd.SelectedPath


                ' Fills ListOfFiles in place from the chosen folder. The count check right after
                ' relies on this, and an empty result stops the batch with a message before the
                ' selection form opens.
                SearchForDeepFNDFiles(sPath, ListOfFiles, 0, 2)

                If ListOfFiles.Count = 0 Then
                    MessageBox.Show("No DeepFND files were found.", "DeepFND Files Not Found", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                'have the user choose the files to import
                Using fso As New UnitConversions.FileSelectionForm(ListOfFiles)
                    If fso.ShowDialog = DialogResult.OK Then
                        ' The user's ticked subset replaces the full search result. Choosing none
                        ' or cancelling the form ends the method without any message.
                        ListOfFiles = fso.SelectedFiles
                        If ListOfFiles.Count = 0 Then
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End Using

                'Folder for Output DeepFND files
                Using fbdf As FolderBrowserDialog = New FolderBrowserDialog()
                    fbdf.Description = "Select directory for output DeepFND files"
                    fbdf.ShowNewFolderButton = True

                    If fbdf.ShowDialog() = DialogResult.OK Then
                        outputPath = fbdf.SelectedPath
                        ' A trailing backslash is added because the export path at the end of the
                        ' loop is built by plain concatenation rather than Path.Combine. Without
                        ' it, choosing D:\out would give D:\outPile7_JSON.json.
                        If Not (outputPath.EndsWith("\")) Then
                            outputPath += "\"
                        End If
                    Else : Exit Sub
                    End If
                End Using
            Else : Exit Sub
            End If
        End Using

        'we now have the listOfFiles, so let's import them

        Dim SuccessAny As Integer = 0
        Dim ErrorAny As Integer = 0
        Dim ErrorsList As New List(Of String)

        ' Each file is handled inside its own Try, so a failure in one is counted and listed while
        ' the loop moves on to the next.
        For Each File As String In ListOfFiles
            Try

                ' Set before OpenAFile so that the shared project path names the file being opened
                ' during this iteration.
                SummaryTableBuilder.ProjectFilePath = File

                Dim FIleName As String = System.IO.Path.GetFileNameWithoutExtension(File)

                'open the files
                OpenAFile(File)

                UnitConversions.Wait(5)

                'convert to US units
                If CountryLookup.Project3D.GeneralInfo.UnitSystem <> 2 Then
                    ' Runs only when UnitSystem is not 2. The current system minus one is passed
                    ' as the first argument and 1 as the second, so UnitSystem 1 passes 0 and
                    ' UnitSystem 3 passes 2.
                    CountryLookup.Project3D.ModifyUnitsNew(CountryLookup.Project3D.GeneralInfo.UnitSystem - 1, 1, UnitConversions.MaterialTable, False, False)
                End If

                'skip files without CPT when CPT is required
                If PileJsonExport.PileJsonWriter.IsJsonExportEnabled Then
                    ' This gate depends on the JSON-export flag, not on a CPT setting. A skipped
                    ' file reaches Continue For inside the Try, so it counts as neither a success
                    ' nor an error. The summary totals can therefore add up to less than the
                    ' number of files selected.
                    If Not CountryLookup.Project3D.HasCPTanalysis Then Continue For
                End If

                'skip files that have neither CPT nor SPT
                If PileJsonExport.PileJsonWriter.IsVerboseLogging Then
                    ' Under the verbose-logging flag, a file is kept when it has at least one of
                    ' the two analyses. It is skipped, uncounted, only when both are missing.
                    If Not CountryLookup.Project3D.HasCPTanalysis And Not CountryLookup.Project3D.HasSPTanalysis Then
                        Continue For
                    End If
                End If

                Application.DoEvents()


                ' Load case 0 is selected before the borings are rematched and the calculations
                ' run. Every file is processed against it, whatever was selected before.
                UnitConversions.SelectedLoadCase = 0
                UnitConversions.Wait(24)

                'Rematch the borings because the linked geometry may have changed.
                AnalysisFileIO.SuppressMessages = True

                ' Rematching runs before PerformAllCalcs so the calculations use the rematched
                ' borings. The export below reads the project only after both steps have finished.
                SectionPropertyQueries.FixFHWAsoilsBorings(CountryLookup.Project3D)

                PerformAllCalcs(True)
                Application.DoEvents()


                'Export to a JSON file
                Dim filename1 As String = outputPath & FIleName & "_JSON.json"
                ' For a file named Pile7 with any extension and output folder D:\out\, the result
                ' is D:\out\Pile7_JSON.json. Two selected files with the same base name from
                ' different folders map to the same output path.
                PileJsonExport.PileJsonWriter.ExportToJSONfile(CountryLookup.Project3D, filename1)

                SuccessAny += 1

            Catch ex As Exception
                Console.WriteLine("Error processing file " & File & ": " & ex.Message)
                ErrorAny += 1
                ' Only the file name goes into the list shown to the user, while the console line
                ' above carries the full path.
                ErrorsList.Add(System.IO.Path.GetFileName(File) & " - " & ex.Message)
            End Try
        Next

        Dim FinalReport As String = "Batch import summary" & System.Environment.NewLine & System.Environment.NewLine &
                                    $"Successful imports: {SuccessAny}" & System.Environment.NewLine &
                                    $"Unsuccessful imports: {ErrorAny}"

        'list the errors, if any
        If ErrorsList.Count > 0 Then
            FinalReport = FinalReport & System.Environment.NewLine & System.Environment.NewLine & "Errors:" & System.Environment.NewLine & String.Join(System.Environment.NewLine, ErrorsList)
        End If

        ' The icon switches to a warning as soon as one file has failed. Skipped files do not
        ' affect it.
        MessageBox.Show(FinalReport, "DeepFND Import Catch", MessageBoxButtons.OK, If(ErrorAny = 0, MessageBoxIcon.Information, MessageBoxIcon.Warning))


    End Sub

    Private Sub BTN_FlattenJSONfiles_Click(a As Object, b As EventArgs) Handles FlattenJsonFilesButton.Click


        Try
            ' Ask for source directory
            Dim sourceDirDialog As New FolderBrowserDialog()
            sourceDirDialog.Description = "Select the main directory containing JSON files and subdirectories"

            If sourceDirDialog.ShowDialog() <> DialogResult.OK Then
                Return
            End If

            Dim sourceDir = sourceDirDialog.SelectedPath

            ' Ask for output folder
            Dim outputDirDialog As New FolderBrowserDialog()
            outputDirDialog.Description = "Select the output folder to save the JSON list file"

            If outputDirDialog.ShowDialog() <> DialogResult.OK Then
                Return
            End If

            Dim outputDir = outputDirDialog.SelectedPath

            ' Create temp directory for cleaned files
            Dim tempDir = Path.Combine(Path.GetTempPath(), $"JsonCleanup_{DateTime.Now:yyyyMMdd_HHmmss}")
            ' The temp folder name carries the time to the second, so each run gets a fresh
            ' folder, which is removed again after the list file is written.
            Directory.CreateDirectory(tempDir)

            ' Generate output file name based on current date/time
            Dim timestamp = DateTime.Now.ToString("yyyy-MM-dd_HHmmss")
            ' The output name takes the form DeepFND_List_<date>_<hhmmss>.json in the chosen
            ' folder. Runs started in different seconds therefore write different files.
            Dim outputFile = Path.Combine(outputDir, $"DeepFND_List_{timestamp}.json")

            ' Show wait cursor
            Me.Cursor = Cursors.WaitCursor

            ' Process all JSON files - clean up and write to temp directory
            JSONCleanupUtility.CleanupJSONDirectory(
                sourceDir,
                tempDir)

            ' Process all cleaned JSON files into a single output file
            BatchDeepFNDProcessor.ProcessDirectoryToSingleFile(
                tempDir,
                outputFile,
                "BatchProcess")

            ' Clean up temp directory
            Directory.Delete(tempDir, True)

            ' Reset cursor
            Me.Cursor = Cursors.Default

            ' This is reached only when cleanup, batch processing and temp deletion all return
            ' without throwing. The cleanup writes into tempDir and the batch step reads that same
            ' folder, so the two calls must run in this order.
            MessageBox.Show($"JSON cleanup and batch processing completed successfully.{Environment.NewLine}Output file: {outputFile}",
                           UnitConversions.AppTitle & " Success",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Information)

        Catch ex As Exception
            ' Reset cursor
            Me.Cursor = Cursors.Default

            ' Any failure in the cleanup, processing or deletion lands here. The cursor is reset
            ' first so it does not stay as the wait cursor.
            MessageBox.Show($"Error: {ex.Message}",
                           UnitConversions.AppTitle & " Error",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Error)
        End Try


        Exit Sub

    End Sub


    Private Sub btn_ImportFHWAdb_Click(a As Object, b As EventArgs) Handles ImportFhwaDbButton.Click


        'First ask which DB to open and where.
        Using dbSelector As New FRM_FHWADatabaseSelector("Select FHWA Projects Database")
            ' The browser opens only after OK in the selector. The same connection string is
            ' handed to both the browser and the import.
            If dbSelector.ShowDialog(Me) = DialogResult.OK Then
                Dim connectionString As String = dbSelector.SelectedConnectionString

                'now import everything from all databases select a project...also put in the connection string.
                Using browser As New FRM_FHWAProjectBrowser(connectionString)
                    If browser.ShowDialog(Me) = DialogResult.OK Then
                        Dim selectedKey As Integer = browser.SelectedProjectKey

                        Try
                            'load the data
                            SectionPropertyQueries.ImportFHWAProjectData(selectedKey, connectionString, CountryLookup.Project3D, True, False)

                            ' The success message shows the name from the browser's selection, not
                            ' from the imported project, and appears before WrapUpOpenFile runs.
                            MessageBox.Show($"Imported project '{browser.SelectedProjectInfo.ProjectName}' from FHWA database and matched basic primary fields. Use parameter fields to distinguish similar borings.",
                                    "FHWA Database Import",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)

                            ' The wrap-up receives the name held in the project's general info
                            ' after the import, not a file path.
                            WrapUpOpenFile(CountryLookup.Project3D.GeneralInfo.Name)


                        Catch ex As Exception

                            MessageBox.Show($"Error importing project data: {ex.Message}",
                                "FHWA Database Import Error",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                        End Try

                    End If
                End Using
            End If
        End Using


    End Sub

    Private Sub BTN_FitBestBoring_Click(a As Object, b As EventArgs) Handles FitBestBoringButton.Click
        'refit the best boring to the current single design section.

        Try
            ' Works on the shared project with whichever load case is selected at the time. Any
            ' exception is shown in full, including its stack trace.
            BoringReassignment.ReassignmentEngine.ReassignBoringsSingleDesignSection(CountryLookup.Project3D, UnitConversions.SelectedLoadCase)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " Error!")
        End Try

    End Sub

#End Region


End Class
