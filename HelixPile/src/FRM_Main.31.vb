Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Imports OpenTK
Imports Triangle.Geometry
Imports Newtonsoft.Json

Imports netDxf
Imports netDxf.Tables
Imports netDxf.Entities

Imports System.Text
Imports Clipper2Lib


Partial Public Class FRM_Main
    Inherits Form

    ''' <summary>
    ''' Imports all Pilot tests from an access database and creates project files
    ''' </summary>
    Private Sub BatchImportPilotTests(Optional ByVal triangulate As Boolean = True)
        ' progressForm is declared outside the outer Try so the outer Finally can close it on
        ' every exit path. It stays Nothing on the early returns that happen before the form is
        ' created, which the Finally's null check allows for.
        Dim progressForm As FRM_BatchProgress = Nothing

        ' The outer Try covers the dialogs, the test listing and log creation. Any exception from
        ' these is shown once in an error box. Exceptions from a single test are handled by the
        ' inner per-test Try and never reach this level.
        Try
            ' select Pilot database
            Dim dbPath As String = ""
            ' Cancelling either dialog returns before any file or form is created. Using disposes
            ' each dialog once its selected path has been copied out.
            Using dbSelector As New FRM_PilotDatabaseSelector
                If dbSelector.ShowDialog(Me) <> DialogResult.OK Then Return
                dbPath = dbSelector.SelectedFilePath
            End Using

            ' select output folder
            Dim outputPath As String = ""
            Using folderDialog As New FolderBrowserDialog
                folderDialog.Description = "Select folder where project files will be saved"
                folderDialog.ShowNewFolderButton = True
                If folderDialog.ShowDialog(Me) <> DialogResult.OK Then Return
                outputPath = folderDialog.SelectedPath
            End Using

            ' get all tests
            Dim allTests As List(Of FRM_pilotprojectbrowser.TestRecord) = GetUsableStaticTests(dbPath)

            ' An empty result (including a database with only null IDs) stops here, so no log file
            ' and no progress form are created.
            If allTests.Count = 0 Then
                MessageBox.Show("No tests found in database.", "No Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' confirm
            If MessageBox.Show($"This will import and save {allTests.Count} tests to:{vbCrLf}{outputPath}{vbCrLf}{vbCrLf}This may take several minutes. Continue?",
               "Batch Import Confirmation",
               MessageBoxButtons.YesNo,
               MessageBoxIcon.Question) <> DialogResult.Yes Then
                Return
            End If

            ' create progress form
            progressForm = New FRM_BatchProgress()
            ' Show is modeless, so the form stays open while the loop below runs in this method.
            ' The loop reads IsCancelled at the start of each iteration to learn about
            ' cancellation.
            progressForm.Show(Me)

            ' create log file
            Dim logFileName As String = $"BatchImport_MainForm_Log_{DateTime.Now:yyyy-MM-dd_HHmmss}.txt"
            ' The log name carries a time stamp to the second, following the pattern
            ' yyyy-MM-dd_HHmmss. The writer is opened with append False, so an existing file with
            ' the same name is overwritten.
            Dim logPath As String = System.IO.Path.Combine(outputPath, logFileName)
            ' logWriter is declared before the inner Try so its Finally can close it. If the
            ' StreamWriter constructor throws, logWriter stays Nothing and the null check skips
            ' the Close.
            Dim logWriter As System.IO.StreamWriter = Nothing

            Try
                logWriter = New System.IO.StreamWriter(logPath, False, System.Text.Encoding.UTF8)
                logWriter.WriteLine("DeepFND Batch Import Log")
                logWriter.WriteLine("========================")
                logWriter.WriteLine($"Start Time: {DateTime.Now}")
                logWriter.WriteLine($"Database: {System.IO.Path.GetFileName(dbPath)}")
                logWriter.WriteLine($"Output Folder: {outputPath}")
                logWriter.WriteLine($"Total Tests: {allTests.Count}")
                logWriter.WriteLine(New String("="c, 80))
                logWriter.WriteLine()

                Dim successCount As Integer = 0
                Dim errorCount As Integer = 0
                Dim errorList As New List(Of String)

                ' import each test
                For idx As Integer = 0 To allTests.Count - 1

                    ' The check runs before test idx is started, so tests 0 to idx-1 have already
                    ' been attempted when the loop exits here.
                    If progressForm.IsCancelled Then
                        logWriter.WriteLine($"[CANCELLED] Import cancelled by user at {DateTime.Now} after {idx + 1} tests")
                        logWriter.Flush()
                        System.Console.WriteLine("Import cancelled by user")
                        Exit For
                    End If

                    Dim test As FRM_pilotprojectbrowser.TestRecord = allTests(idx)
                    Dim testLabel As String = $"{test.TestFolder}-{test.LabNumber}"

                    ' log start
                    logWriter.WriteLine($"[{DateTime.Now:HH:mm:ss}] [{idx + 1}/{allTests.Count}] Processing TestID {test.ID}: {testLabel}")

                    ' Each test has its own Try, so a failing import or save is logged and counted
                    ' and the loop moves on to the next test.
                    Try
                        ' update progress
                        progressForm.UpdateProgress(idx, allTests.Count, testLabel, "Importing data...")
                        ' The import call below loads one test ID into the shared
                        ' CountryLookup.Project3D. Only the hammer-parameter flag and the caller's
                        ' triangulate flag are switched on. The save that follows writes whatever
                        ' that shared project holds after the import.
                        System.Console.WriteLine($"Importing test {idx + 1}/{allTests.Count}, TestID {test.ID}: {testLabel}")

                        ' import test
                        Call LoadTestHelpers.ImportPILOTProjectData(dbPath,
                                                    CountryLookup.Project3D,
                                                    New List(Of Integer) From {test.ID},
                                                    False,   ' Soil Layers
                                                    False,   ' Borings
                                                    False,   ' Loadtests
                                                    False,   ' Nearby soundings
                                                    True,    ' Hammer params (False = PILE/PC50)
                                                    triangulate)       ' triangulate

                        ' prepare output filename
                        Dim savedFilename As String = $"{test.TestFolder}-{test.LabNumber}"
                        ' Worked example: TestFolder "A12", LabNumber "3" and ProjectNumber "P7"
                        ' give "A12-3-P7". A blank or whitespace project number leaves "A12-3".
                        If Not String.IsNullOrWhiteSpace(test.ProjectNumber) Then
                            savedFilename &= $"-{test.ProjectNumber}"
                        End If
                        progressForm.UpdateProgress(idx, allTests.Count, testLabel, "Saving project file...")

                        ' clean illegal characters from filename
                        Dim cleanFilename As String = CleanFileName(savedFilename)

                        ' prepare destination file path and check if it exists
                        Dim destinationFile As String = System.IO.Path.Combine(outputPath, $"temp_{cleanFilename}.dfnd")
                        ' If temp_A12-3.dfnd already exists, the loop tries temp_A12-3_1.dfnd,
                        ' then temp_A12-3_2.dfnd, and so on until a free name is found. Existing
                        ' files are therefore never overwritten.
                        Dim counter As Integer = 1

                        While System.IO.File.Exists(destinationFile)
                            destinationFile = System.IO.Path.Combine(outputPath, $"temp_{cleanFilename}_{counter}.dfnd")
                            counter += 1
                        End While

                        ' save project file
                        SummaryTableBuilder.ProjectFilePath = destinationFile
                        ' ProjectFilePath is assigned first so that the save and WrapUpOpenFile
                        ' both work on the newly chosen path.
                        Call SummaryTableBuilder.SaveXMLFileProject(SummaryTableBuilder.ProjectFilePath)
                        Call WrapUpOpenFile(SummaryTableBuilder.ProjectFilePath)

                        ' log success
                        progressForm.UpdateProgress(idx + 1, allTests.Count, testLabel, "Completed successfully")
                        logWriter.WriteLine($"[{DateTime.Now:HH:mm:ss}] SUCCESS - Test imported and saved as: {System.IO.Path.GetFileName(destinationFile)}")
                        System.Console.WriteLine($"Successfully saved: {testLabel} as {System.IO.Path.GetFileName(destinationFile)}")
                        successCount += 1

                    Catch ex As Exception
                        ' log error
                        logWriter.WriteLine($"[{DateTime.Now:HH:mm:ss}] ERROR - Failed to import/save test (ID: {test.ID}, Label: {testLabel})")
                        logWriter.WriteLine($"         Error Type: {ex.GetType().Name}")
                        logWriter.WriteLine($"         Error Message: {ex.Message}")
                        If ex.InnerException IsNot Nothing Then
                            logWriter.WriteLine($"         Inner Exception: {ex.InnerException.Message}")
                        End If
                        logWriter.WriteLine($"         Stack Trace: {ex.StackTrace}")
                        logWriter.WriteLine()

                        ' errorList keeps one short line per failed test. The summary box below
                        ' uses it as well as the log.
                        errorList.Add($"{testLabel}: {ex.Message}")
                        System.Console.WriteLine($"Error importing/saving {testLabel}: {ex.Message}")
                        errorCount += 1

                        ' The progress still advances to idx + 1 after a failure, so the bar
                        ' reaches the total whether tests succeed or fail.
                        progressForm.UpdateProgress(idx + 1, allTests.Count, testLabel, $"Error: {ex.Message}")
                        ' continue with next test
                    End Try

                    ' The log is flushed after every tenth test (idx 9, 19, 29, …), so a partial
                    ' log is on disk during a long run. The remainder is flushed with the summary.
                    If (idx + 1) Mod 10 = 0 Then
                        logWriter.Flush() ' flush log periodically
                    End If
                Next

                ' write summary to log
                logWriter.WriteLine(New String("="c, 80))
                logWriter.WriteLine("BATCH IMPORT SUMMARY")
                logWriter.WriteLine($"End Time: {DateTime.Now}")
                ' The total counts only attempted tests. After a cancellation it can be smaller
                ' than allTests.Count.
                logWriter.WriteLine($"Total Tests: {successCount + errorCount}")
                logWriter.WriteLine($"Successful: {successCount}")
                logWriter.WriteLine($"Failed: {errorCount}")

                If progressForm.IsCancelled Then
                    logWriter.WriteLine($"Status: CANCELLED by user")
                Else
                    logWriter.WriteLine($"Status: COMPLETED")
                End If
                If errorCount > 0 Then
                    logWriter.WriteLine()
                    logWriter.WriteLine("ERRORS:")
                    For Each err As String In errorList
                        logWriter.WriteLine($"  - {err}")
                    Next
                End If
                logWriter.Flush()

                ' final update
                progressForm.SetCompleted(successCount, errorCount)

                ' show summary
                Dim summaryMsg As String = "Batch import complete!" & vbCrLf &
                                           $"{successCount} projects saved successfully" & vbCrLf &
                                           $"{errorCount} errors" & vbCrLf &
                                           $"" & vbCrLf &
                                           $"Output folder: {outputPath}"

                If progressForm.IsCancelled Then
                    summaryMsg = "Import cancelled by user.   " & vbCrLf & vbCrLf & summaryMsg
                End If

                ' At most five errors are listed in the box. For example, with 8 errors the box
                ' shows 5 lines plus "... and 3 more errors", and the full list is in the log.
                If errorCount > 0 Then
                    summaryMsg &= vbCrLf & vbCrLf & "Errors occurred. Some projects may not have imported." & vbCrLf &
                                $"See log file: {System.IO.Path.GetFileName(logPath)}" & vbCrLf & vbCrLf
                    summaryMsg &= vbCrLf & String.Join(vbCrLf, errorList.Take(5))
                    If errorList.Count > 5 Then
                        summaryMsg &= vbCrLf & $"... and {errorList.Count - 5} more errors"
                    End If
                Else
                    summaryMsg &= vbCrLf & vbCrLf & "All imports completed successfully!"
                End If

                ' The icon switches to a warning as soon as any test has failed.
                MessageBox.Show(summaryMsg,
                                "Batch Import Complete",
                                MessageBoxButtons.OK,
                                If(errorCount = 0, MessageBoxIcon.Information, MessageBoxIcon.Warning))

            Finally
                If logWriter IsNot Nothing Then
                    ' The writer is closed in Finally, so the log is released even when writing
                    ' the summary or showing the message box throws.
                    logWriter.Close()
                    logWriter.Dispose()
                End If
            End Try

        Catch ex As Exception
            MessageBox.Show($"Error during batch import: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' close progress form
            If progressForm IsNot Nothing AndAlso Not progressForm.IsDisposed Then
                ' The progress form is closed whether the batch completed, was cancelled or hit an
                ' exception. IsDisposed guards against a form that has already been disposed.
                progressForm.Close()
                progressForm.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Lists the static load tests of a Pilot database (the view the import reads a test from), one record a test
    ''' </summary>
    Private Function GetUsableStaticTests(ByVal dbPath As String) As List(Of FRM_pilotprojectbrowser.TestRecord)
        ' Reads the four columns per row and returns one TestRecord per row, ordered by ID.
        Dim tests As New List(Of FRM_pilotprojectbrowser.TestRecord)
        Using conn As System.Data.OleDb.OleDbConnection = LoadTestHelpers.CreatePILOTConnection(dbPath)
            conn.Open()
            ' DISTINCT applies to all four columns together, so one ID with differing number,
            ' modifier or project values yields more than one record.
            Using cmd As New System.Data.OleDb.OleDbCommand("SELECT DISTINCT ID, TestNumber, TestModifier, ProjectNumber FROM StaticLoadTestView ORDER BY ID", conn)
                Using reader As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        ' Rows with a null ID are skipped because the ID is what the import is
                        ' called with.
                        If reader.IsDBNull(0) Then Continue While
                        Dim t As New FRM_pilotprojectbrowser.TestRecord
                        t.ID = CInt(reader(0))
                        ' Null text columns become empty strings. This keeps the file-name
                        ' building in the batch import free of null checks.
                        t.TestFolder = If(reader.IsDBNull(1), "", CStr(reader(1)))
                        t.LabNumber = If(reader.IsDBNull(2), "", CStr(reader(2)))
                        t.ProjectNumber = If(reader.IsDBNull(3), "", CStr(reader(3)))
                        tests.Add(t)
                    End While
                End Using
            End Using
        End Using
        ' An empty list is returned when the view has no usable rows, and the caller reports "No
        ' tests found".
        Return tests
    End Function

End Class
