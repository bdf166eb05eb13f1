Imports System.IO

Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form


    ' A project name made fit for a file name: characters a file name cannot hold become '_'.
    Private Shared Function CleanFileName(ByVal name As String) As String
        ' A Nothing name yields an empty string instead of reaching ToCharArray.
        If name Is Nothing Then Return ""
        Dim chars() As Char = name.ToCharArray()
        Dim invalid() As Char = System.IO.Path.GetInvalidFileNameChars()
        For i As Integer = 0 To chars.Length - 1
            ' Each character found in the platform's invalid-name set is replaced one for one, so
            ' the length is unchanged. On Windows, "Pier 3/4: North" becomes "Pier 3_4_ North".
            If Array.IndexOf(invalid, chars(i)) >= 0 Then chars(i) = "_"c
        Next
        ' Trimming happens after replacement, so surrounding spaces go but underscores stay. A
        ' name made only of spaces returns an empty string.
        Return New String(chars).Trim()
    End Function

    ' Every project the database at the connection string holds, as the FHWA project browser lists them.
    Private Shared Function GetAllProjectKeysFromDatabase(ByVal connectionString As String) As List(Of SectionPropertyQueries.ProjectInfo2)
        ' A new repository is built on each call and its list is returned directly. The caller
        ' copies or filters it before sorting.
        Return New SectionPropertyQueries.ProjectRepository(connectionString).GetAvailableProjects()
    End Function

    ''' <summary>
    ''' Batch import a range of FHWA projects from the database, saving each one as a project file.
    ''' </summary>
    Private Sub BatchImportFHWAProjects()
        ' Declared outside the Try so the progress form created later stays reachable through the
        ' rest of the method.
        Dim prg As FRM_BatchProgress = Nothing
        Try
            Dim sql As String = ""
            ' The selector is constructed with the still-empty sql string. After OK, sql is reused
            ' to hold the chosen connection string for every later database call.
            Using frm As New FRM_FHWADatabaseSelector(sql)
                If frm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                sql = frm.SelectedConnectionString
            End Using

            ' 2) Select Save Folder
            Dim folder As String = ""
            ' Both the project files and the run's log file are written to this folder.
            Using fbd As New FolderBrowserDialog()
                fbd.Description = "Select folder where imported XML files will be saved"
                fbd.ShowNewFolderButton = True
                If fbd.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                folder = fbd.SelectedPath
            End Using

            ' 1.5) Prompt for Project ID or name range
            Dim startValue As Object = Nothing
            Dim endValue As Object = Nothing

            ' A blank first entry leaves startValue as Nothing and imports every project. A
            ' numeric entry becomes an Integer matched against ProjectNumber, and any other text
            ' stays a String matched against Client. An entry of 0 becomes Integer 0, which keeps
            ' every project whose ProjectNumber is 0 or more.
            Dim startInput As String = InputBox("Enter The First ID (0 to Import All):", "Project Range", "")
            If Not String.IsNullOrWhiteSpace(startInput) Then
                If IsNumeric(startInput) Then
                    startValue = Convert.ToInt32(startInput)
                Else
                    startValue = startInput
                End If

                ' Asked only when a first value was given. Left blank, endValue stays Nothing and
                ' the filter below keeps every project from the start value upward. An entry of 0
                ' becomes Integer 0, which fails the order check below for any positive start.
                Dim endInput As String = InputBox("Enter the second ID (0 to Use Only the First ID, Leave Blank to Import Only the First):", "Project Range", "")

                If Not String.IsNullOrWhiteSpace(endInput) Then
                    If IsNumeric(endInput) Then
                        endValue = Convert.ToInt32(endInput)
                    Else
                        endValue = endInput
                    End If
                End If

                ' Only validate order if both are integers
                If startValue IsNot Nothing AndAlso endValue IsNot Nothing AndAlso TypeOf startValue Is Integer AndAlso TypeOf endValue Is Integer Then
                    ' The order check runs only when both values have the same type. With one
                    ' number and one text value, no check is made here.
                    If CInt(endValue) < CInt(startValue) Then
                        MessageBox.Show("The end value must be greater than or equal to the start value." & vbCrLf & "Operation cancelled.", "Invalid Range", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                ElseIf startValue IsNot Nothing AndAlso endValue IsNot Nothing AndAlso TypeOf startValue Is String AndAlso TypeOf endValue Is String Then
                    ' Text bounds are compared with String.Compare, which is culture-aware. End
                    ' "B" with start "A" passes, while end "A" with start "B" cancels.
                    If String.Compare(endValue.ToString(), startValue.ToString()) < 0 Then
                        MessageBox.Show("The end value must be greater than or equal to the start value." & vbCrLf & "Operation cancelled.", "Invalid Range", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                End If
            End If

            ' Get all project keys
            Dim allProjectListing As List(Of SectionPropertyQueries.ProjectInfo2) = GetAllProjectKeysFromDatabase(sql)

            ' An empty database stops the run before any project or log file is written.
            If allProjectListing.Count = 0 Then
                MessageBox.Show("No projects found in the database.", "No Projects", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim filteredProjects As List(Of SectionPropertyQueries.ProjectInfo2)
            If startValue IsNot Nothing Then
                If TypeOf startValue Is Integer Then
                    ' Both bounds are inclusive: start 100 and end 120 keep projects 100 through
                    ' 120, which are then sorted by number.
                    filteredProjects = allProjectListing.Where(Function(kvp As SectionPropertyQueries.ProjectInfo2) kvp.ProjectNumber >= CInt(startValue)).ToList()
                    If endValue IsNot Nothing Then
                        filteredProjects = filteredProjects.Where(Function(kvp As SectionPropertyQueries.ProjectInfo2) kvp.ProjectNumber <= CInt(endValue)).ToList()
                    End If
                    filteredProjects.Sort(Function(x As SectionPropertyQueries.ProjectInfo2, y As SectionPropertyQueries.ProjectInfo2) x.ProjectNumber.CompareTo(y.ProjectNumber))
                Else
                    ' Text bounds filter on Client with VB string comparison and are also
                    ' inclusive. For example, start "M" keeps clients from "M" onward, including
                    ' "Main St".
                    filteredProjects = allProjectListing.Where(Function(kvp As SectionPropertyQueries.ProjectInfo2) kvp.Client.ToString() >= startValue.ToString()).ToList()
                    If endValue IsNot Nothing Then
                        filteredProjects = filteredProjects.Where(Function(kvp As SectionPropertyQueries.ProjectInfo2) kvp.Client.ToString() <= endValue.ToString()).ToList()
                    End If
                    ' This branch sorts by ProjectNumber as text, so 10 comes before 9. The
                    ' numeric branches sort by value.
                    filteredProjects.Sort(Function(x As SectionPropertyQueries.ProjectInfo2, y As SectionPropertyQueries.ProjectInfo2) String.Compare(x.ProjectNumber.ToString(), y.ProjectNumber.ToString()))
                End If

            Else
                ' ToList makes a copy, so the sort reorders the copy and not the list returned by
                ' the repository.
                filteredProjects = allProjectListing.ToList()
                filteredProjects.Sort(Function(x As SectionPropertyQueries.ProjectInfo2, y As SectionPropertyQueries.ProjectInfo2) x.ProjectNumber.CompareTo(y.ProjectNumber))
            End If

            If filteredProjects.Count = 0 Then
                Dim noMatchText As String
                ' The wording depends only on endValue. With no start given the list cannot be
                ' empty here, because the database check above already passed.
                If endValue IsNot Nothing Then
                    noMatchText = String.Format("No projects found matching the criteria between '{0}' and '{1}'.", startValue, endValue)
                Else
                    noMatchText = String.Format("No projects found matching the criteria starting with '{0}'.", startValue)
                End If
                MessageBox.Show(noMatchText, "No Matches", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' First and last come from the sorted list. In the numeric branch they are the lowest
            ' and highest project numbers in range.
            Dim firstProject As SectionPropertyQueries.ProjectInfo2 = filteredProjects.First()
            Dim lastProject As SectionPropertyQueries.ProjectInfo2 = filteredProjects.Last()

            ' Build confirmation message
            Dim confirmMsg As String = String.Concat(
                String.Format("Found {0} project(s) to import." & vbCrLf, filteredProjects.Count),
                vbCrLf,
                String.Format("First Project: {0} - {1}" & vbCrLf, firstProject.ProjectNumber, If(String.IsNullOrEmpty(firstProject.Client), "<No Name>", firstProject.Client)),
                vbCrLf)

            ' With a single match the last project is the first, so its line is left out.
            If filteredProjects.Count > 1 Then
                confirmMsg &= String.Format("Last Project: {0} - {1}" & vbCrLf, lastProject.ProjectNumber, If(String.IsNullOrEmpty(lastProject.Client), "<No Name>", lastProject.Client)) & vbCrLf
            End If

            confirmMsg &= vbCrLf &
                String.Format("Save Location: {0}", folder) &
                vbCrLf & vbCrLf & "Do you wish to continue?"

            Dim confirmResult As DialogResult = MessageBox.Show(confirmMsg, "Confirm Batch Import", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' Any answer but Yes ends the method here, before the progress form or log file exist.
            If confirmResult <> DialogResult.Yes Then Exit Sub

            ' Show progress form before starting the batch process
            prg = New FRM_BatchProgress()

            ' Shown modeless with this form as owner, so the loop below can keep updating it and
            ' reading its cancel flag.
            prg.Show(Me)

            ' Create log file
            Dim timestamp As String = "Log"
            ' The log name records the range. Start 100 and end 120 give "Log 100 to 120 on
            ' <timestamp>.txt", a start alone gives "Log 100 Only on ...", and no start gives "Log
            ' on ...".
            If startValue IsNot Nothing Then
                timestamp &= String.Format(" {0}", startValue)
                If endValue IsNot Nothing Then
                    timestamp &= String.Format(" to {0}", endValue)
                Else
                    timestamp &= " Only"
                End If
            End If

            timestamp &= String.Format(" on {0:yyyy-MM-dd_HHmmss}.txt", DateTime.Now)
            Dim logFilePath As String = Path.Combine(folder, timestamp)

            ' False means an existing file of the same name is overwritten. The writer stays open
            ' for the whole loop and is closed when the Using block ends, including when an
            ' exception leaves it.
            Using logWriter As New StreamWriter(logFilePath, False, System.Text.Encoding.UTF8)
                ' Write header to log file
                logWriter.WriteLine("FHWA Batch Project Import Log")
                logWriter.WriteLine(String.Format("Import Started: {0}", DateTime.Now))
                logWriter.WriteLine(String.Format("Save Location: {0}", folder))
                If startValue IsNot Nothing Then
                    logWriter.WriteLine(String.Format("Project Range Start: {0}", startValue))
                    If endValue IsNot Nothing Then
                        logWriter.WriteLine(String.Format("Project Range End: {0}", endValue))
                    Else
                        logWriter.WriteLine("Project Range End: (Only First Project)")
                    End If
                Else
                    logWriter.WriteLine("Project Range: All Projects")
                End If
                logWriter.WriteLine(String.Format("Total Projects: {0}", filteredProjects.Count))
                logWriter.WriteLine(String.Format("First Project: {0} - {1}", firstProject.ProjectNumber, lastProject.ProjectNumber))
                logWriter.WriteLine(New String("="c, 100))
                logWriter.WriteLine()

                ' Track success and failure details
                Dim successCount As Integer = 0
                Dim failureCount As Integer = 0
                Dim failedProjects As New List(Of String)

                ' Process each project sequentially
                For i = 0 To filteredProjects.Count - 1

                    ' Cancellation is checked only at the top of each iteration, so a project
                    ' already under way finishes before the loop stops.
                    If prg.IsCancelled Then
                        logWriter.WriteLine(String.Format("[{0:yyyy-MM-dd HH:mm:ss}] Import cancelled by user after processing {1} project(s).", DateTime.Now, i + 1))
                        logWriter.Flush()
                        Console.WriteLine("Batch import cancelled by user.")
                        Exit For
                    End If
                    Dim projectKVP As SectionPropertyQueries.ProjectInfo2 = filteredProjects(i)
                    Dim projectID As Integer = projectKVP.ProjectNumber
                    ' A blank Client falls back to No_Name_ plus the ID, for example No_Name_4312.
                    Dim projectNM As String = If(String.IsNullOrWhiteSpace(projectKVP.Client), String.Format("No_Name_{0}", projectID), projectKVP.Client)

                    logWriter.WriteLine(String.Format("[{0:yyyy-MM-dd HH:mm:ss}] Starting import of project {1}/{2}: {3} - {4}",
                                                        DateTime.Now, i + 1, filteredProjects.Count, projectID, projectNM))

                    Try
                        ' UPDATE UI: Starting this project
                        prg.UpdateProgress(i, filteredProjects.Count, projectNM, "Reading data...")
                        Console.WriteLine(String.Format("[{0}/{1}] Importing: {2} - {3}", i + 1, filteredProjects.Count, projectID, projectNM))

                        ' Loads the project into the shared CountryLookup.Project3D. The name,
                        ' save and reassignment below all read that same object, so projects are
                        ' handled strictly one at a time.
                        SectionPropertyQueries.ImportFHWAProjectData(projectID, sql, CountryLookup.Project3D, False, True)
                        Dim actualProjectName As String = CountryLookup.Project3D.GeneralInfo.Name

                        ' The name set on the project by the import takes precedence, and the
                        ' Client-based name is used only when it is blank.
                        If String.IsNullOrWhiteSpace(actualProjectName) Then
                            actualProjectName = projectNM
                        End If

                        prg.UpdateProgress(i, filteredProjects.Count, actualProjectName, "Saving file...")

                        ' Save project file
                        Dim cleanedName As String = CleanFileName(actualProjectName)
                        ' The first candidate is "FHWA <name>" in the save folder, with no
                        ' extension. If that exists, the loop tries "Project_<name>_1.vd3z", then
                        ' _2, and so on. For example, with "FHWA Pier 3" and "Project_Pier
                        ' 3_1.vd3z" both taken, the file becomes "Project_Pier 3_2.vd3z".
                        Dim fullPath As String = System.IO.Path.Combine(folder, String.Format("FHWA {0}", cleanedName))

                        ' Handle duplicate filenames by appending a counter
                        Dim counter As Integer = 1
                        While File.Exists(fullPath)
                            fullPath = System.IO.Path.Combine(folder, String.Format("Project_{0}_{1}.vd3z", cleanedName, counter))
                            counter += 1
                        End While
                        ' The shared path is set first and then passed to both the save and the
                        ' wrap-up, so both use the exact name chosen above.
                        SummaryTableBuilder.ProjectFilePath = fullPath
                        SummaryTableBuilder.SaveXMLFileProject(SummaryTableBuilder.ProjectFilePath)
                        WrapUpOpenFile(SummaryTableBuilder.ProjectFilePath)

                        ' UPDATE UI: Saving complete, starting optimization
                        prg.UpdateProgress(i, filteredProjects.Count, actualProjectName, "Optimizing piles...")
                        ' Reassignment runs after the save, so the file on disk holds the project
                        ' as imported, before the borings are refitted.
                        BoringReassignment.ReassignmentEngine.ReassignBoringsOnFittness(CountryLookup.Project3D, True)

                        ' Progress advances to i + 1 only once the project is done, whether it
                        ' succeeds here or fails in the handler below.
                        prg.UpdateProgress(i + 1, filteredProjects.Count, actualProjectName, "Complete")

                        logWriter.WriteLine(String.Format("[{0:yyyy-MM-dd HH:mm:ss}] [OK] Successfully imported: {1}", DateTime.Now, System.IO.Path.GetFileName(fullPath)))
                        Console.WriteLine(String.Format("  [OK] Saved: {0}", actualProjectName, System.IO.Path.GetFileName(fullPath)))
                        successCount += 1

                    Catch ex As Exception
                        'UPDATE UI: Error occurred
                        logWriter.WriteLine(String.Format("[{0:yyyy-MM-dd HH:mm:ss}] [X] ERROR processing project {1} - {2}", DateTime.Now, projectID, projectNM))
                        ' A failure is logged with its type, message, any inner message and stack
                        ' trace. It is then added to the summary list and counted, and the loop
                        ' continues with the next project.
                        logWriter.WriteLine(String.Format("  Error Type: {0}", ex.GetType().Name))
                        logWriter.WriteLine(String.Format("  Error Message: {0}", ex.Message))
                        If ex.InnerException IsNot Nothing Then
                            logWriter.WriteLine(String.Format("  Inner Exception: {0}", ex.InnerException.Message))
                        End If

                        logWriter.WriteLine(String.Format("  Stack Trace: {0}", ex.StackTrace))
                        logWriter.WriteLine()

                        failedProjects.Add(String.Format("Project {0} ({1}): {2}", projectID, projectNM, ex.Message))

                        Console.WriteLine(String.Format("  [X] ERROR: {0}", projectID, ex.Message))

                        failureCount += 1

                        prg.UpdateProgress(i + 1, filteredProjects.Count, projectNM, String.Format("Error: {0}", ex.Message))
                    End Try

                    ' Flush log every 21 projects
                    If (i + 1) Mod 21 = 0 Then
                        ' Flushes after every 21st project (i = 20, 41, ...), which limits how
                        ' much of the log stays buffered. A cancel also flushes at once.
                        logWriter.Flush()
                    End If
                Next

                ' Write comprehensive summary to log file
                logWriter.WriteLine(New String("="c, 100))
                logWriter.WriteLine("BATCH IMPORT SUMMARY")
                logWriter.WriteLine(String.Format("Import Completed: {0}", DateTime.Now))
                ' Projects left unprocessed after a cancel are not in this total, which counts
                ' only successes and failures.
                logWriter.WriteLine(String.Format("Total Projects Processed: {0}", successCount + failureCount))
                logWriter.WriteLine(String.Format("Successful Imports: {0}", successCount))
                logWriter.WriteLine(String.Format("Failed Imports: {0}", failureCount))

                If prg.IsCancelled Then
                    logWriter.WriteLine("Status: CANCELLED BY USER")
                Else
                    logWriter.WriteLine("Status: COMPLETED")
                End If

                If failureCount > 0 Then
                    logWriter.WriteLine()
                    logWriter.WriteLine("FAILED PROJECTS:")
                    For Each failedProject In failedProjects
                        logWriter.WriteLine(String.Format("  - {0}", failedProject))
                    Next
                End If

                logWriter.Flush()

                ' Update progress form with final status
                prg.SetCompleted(successCount, failureCount)

                ' Completion summary
                Dim completionMessage As String =
                    "Batch Import Complete!" & vbCrLf & vbCrLf &
                    String.Format("Successfully imported: {0} projects" & vbCrLf, successCount) & vbCrLf &
                    String.Format("Failed imports: {0} projects" & vbCrLf, failureCount) & vbCrLf &
                    "Log file saved to:" & vbCrLf &
                    String.Format("{0}", folder)


                If prg.IsCancelled Then
                    ' A cancelled run keeps the same counts but gets a leading cancellation line.
                    completionMessage = "Import was cancelled by the user." & vbCrLf & vbCrLf & completionMessage
                End If

                If failureCount > 0 Then
                    ' Only the first five failures are listed in the box. With 8 failures, five
                    ' are shown and the next line reads "...and 3 more (see log file)".
                    completionMessage = completionMessage & vbCrLf & vbCrLf & String.Format("Log file: {0}", Path.GetFileName(logFilePath)) & vbCrLf & "Failed projects: " & String.Join(", ", failedProjects.Take(5))
                    If failedProjects.Count > 5 Then
                        completionMessage &= vbCrLf & String.Format("...and {0} more (see log file)", failedProjects.Count - 5)
                    End If
                Else
                    completionMessage &= vbCrLf & vbCrLf & "No failures occurred."
                End If

                ' The summary box appears while the log writer is still open. The icon turns to a
                ' warning when any project failed.
                MessageBox.Show(completionMessage, "Batch Import Complete",
                               MessageBoxButtons.OK,
                               If(failureCount = 0, MessageBoxIcon.Information, MessageBoxIcon.Warning))
            End Using

        Catch ex As Exception

        End Try
    End Sub

End Class
