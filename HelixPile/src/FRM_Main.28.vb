Imports System.IO

Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Batch-converts Excel borehole files. The user picks a source folder, which is searched to
    ''' depth 2 for .xlsx files, narrows the list in FileSelectionForm, and then picks an output
    ''' folder. Each file is imported into the shared Project3D and saved as its base name plus
    ''' _DFND.xml in the output folder. A cancelled dialog or an empty list ends the method before
    ''' any import.
    ''' </summary>
    Private Sub BTN_DingoImportMult_click(sender As Object, e As EventArgs) Handles DingoImportMultButton.Click

        Dim path As String = ""
        Dim files As New List(Of String)

        Using folderDialog As New FolderBrowserDialog()
            folderDialog.Description = "Выберите папку, содержащую файлы DingoIfo Excel (.xlsx) для импорта"
            folderDialog.ShowNewFolderButton = False

            If folderDialog.ShowDialog() = DialogResult.OK Then
                Dim folderPath As String = folderDialog.SelectedPath

                ' Сначала всегда ищем только xlsx файлы
                SearchForExcelFiles(folderPath, files, 0, 2)

                ' An empty list covers both a folder with no .xlsx files and folders that could
                ' not be read, because SearchForExcelFiles logs access errors instead of throwing.
                If files.Count = 0 Then
                    MessageBox.Show("В выбранной папке не найдено Excel файлов (.xlsx)", "Информация",
                           MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' Показываем выбор файлов всегда
                Using selectionForm As New UnitConversions.FileSelectionForm(files)

                    If selectionForm.ShowDialog = DialogResult.OK Then
                        ' files is replaced by the user's subset, so only checked files are
                        ' processed. An empty subset or a cancelled form aborts.
                        files = selectionForm.SelectedFiles

                        If files.Count = 0 Then
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End Using

                ' Затем выбираем папку для сохранения файлов проекта
                Using saveFolderDialog As New FolderBrowserDialog()
                    saveFolderDialog.Description = "Выберите папку для сохранения файлов проекта"
                    saveFolderDialog.ShowNewFolderButton = True

                    If saveFolderDialog.ShowDialog() = DialogResult.OK Then
                        path = saveFolderDialog.SelectedPath

                        ' Добавляем разделитель пути если нужно
                        If Not path.EndsWith("\") Then
                            ' The trailing backslash lets output names be joined by plain
                            ' String.Concat below; for example, Out becomes Out\ and Site1.xlsx is
                            ' saved as Out\Site1_DFND.xml.
                            path += "\"
                        End If
                    Else
                        Exit Sub
                    End If
                End Using
            Else
                Exit Sub
            End If
        End Using
        ' Счетчики для статистики
        Dim successCount As Integer = 0
        ' Counters start after all dialogs, so they only ever count files that were actually
        ' attempted.
        Dim errorCount As Integer = 0
        Dim errorMessages As New List(Of String)

        ' Every file is imported into the same CountryLookup.Project3D object, so each file's save
        ' must finish before the next import starts.
        For Each file In files
            Try
                ' Сбрасываем путь для каждого файла
                SummaryTableBuilder.ProjectFilePath = ""

                ' Импортируем файл
                Dim heliximpexp As New BoreholeImport.BoreholeRowExtractor
                heliximpexp.ImportDingoFileExcelToDeepFND(file, CountryLookup.Project3D)

                ' Извлекаем имя файла для сохранения
                Dim fileNameWithoutExt As String = IO.Path.GetFileNameWithoutExtension(file)

                ' Сохраняем XML файл проекта
                Dim xmlfilename As String = String.Concat(fileNameWithoutExt, "_", CountryLookup.Project3D.GeneralInfo.Name)
                ' The title passed in is the base name, an underscore and the project name. The
                ' fixed Wait calls and DoEvents pause between steps while keeping the window
                ' responsive.
                WrapUpOpenFile(xmlfilename)
                UnitConversions.Wait(2000)
                Application.DoEvents()

                ' Reset to 0 before saving, so each file is saved with the same load case
                ' selected, whatever the previous file left behind.
                UnitConversions.SelectedLoadCase = 0
                Dim resultfilename As String = String.Concat(fileNameWithoutExt, "_DFND.xml")
                ' ProjectFilePath is set to the output file, so after the loop it still points at
                ' the last file saved.
                SummaryTableBuilder.ProjectFilePath = String.Concat(path, resultfilename)
                SummaryTableBuilder.SaveXMLFileProject(SummaryTableBuilder.ProjectFilePath)
                UnitConversions.Wait(4000)
                Application.DoEvents()

                successCount += 1

            Catch ex As Exception
                ' A failure is counted and recorded as the file name plus the message, for example
                ' "Site2.xlsx: message". It is also written to the console, and the loop moves on
                ' to the next file.
                errorCount += 1
                errorMessages.Add($"{IO.Path.GetFileName(file)}: {ex.Message}")
                Console.WriteLine($"Ошибка при обработке файла {file}: {ex.Message}")
            End Try
        Next

        ' Выводим общую статистику
        Dim resultMessage As String = $"Импорт завершен!" & Environment.NewLine & Environment.NewLine &
                                 $"Успешно обработано: {successCount}" & Environment.NewLine &
                                 $"Ошибок: {errorCount}"

        ' Error details are appended only when some occurred. The icon below switches to a warning
        ' whenever errorCount is nonzero.
        If errorMessages.Count > 0 Then
            resultMessage += Environment.NewLine & Environment.NewLine & "Ошибки:" & Environment.NewLine &
                      String.Join(Environment.NewLine, errorMessages)
        End If

        MessageBox.Show(resultMessage, "Результат импорта",
                   MessageBoxButtons.OK,
                   If(errorCount = 0, MessageBoxIcon.Information, MessageBoxIcon.Warning))
    End Sub

    ''' <summary>
    ''' Same batch flow as BTN_DingoImportMult_click, but after saving each XML it also recalculates
    ''' and writes the base name plus _pyPLAXIS.json into the same output folder.
    ''' </summary>
    Private Sub BTN_ImportMultipleDingo_Click(sender As Object, e As EventArgs) Handles ImportMultipleDingoButton.Click

        Dim path As String = ""
        Dim files As New List(Of String)

        Using folderDialog As New FolderBrowserDialog()
            folderDialog.Description = "Выберите папку, содержащую файлы DingoIfo Excel (.xlsx) для импорта"
            folderDialog.ShowNewFolderButton = False

            If folderDialog.ShowDialog() = DialogResult.OK Then
                Dim folderPath As String = folderDialog.SelectedPath

                ' Сначала всегда ищем только xlsx файлы
                SearchForExcelFiles(folderPath, files, 0, 2)

                If files.Count = 0 Then
                    MessageBox.Show("В выбранной папке не найдено Excel файлов (.xlsx)", "Информация",
                           MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If


                ' Показываем выбор файлов всегда
                Using selectionForm As New UnitConversions.FileSelectionForm(files)

                    If selectionForm.ShowDialog = DialogResult.OK Then
                        files = selectionForm.SelectedFiles

                        If files.Count = 0 Then
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End Using

                ' Затем выбираем папку для сохранения файлов проекта
                Using saveFolderDialog As New FolderBrowserDialog()
                    saveFolderDialog.Description = "Выберите папку для сохранения файлов проекта"
                    saveFolderDialog.ShowNewFolderButton = True

                    If saveFolderDialog.ShowDialog() = DialogResult.OK Then
                        path = saveFolderDialog.SelectedPath

                        ' Добавляем разделитель пути если нужно
                        If Not path.EndsWith("\") Then
                            path += "\"
                        End If
                    Else
                        Exit Sub
                    End If
                End Using
            Else
                Exit Sub
            End If
        End Using
        ' Счетчики для статистики
        Dim successCount As Integer = 0
        Dim errorCount As Integer = 0
        Dim errorMessages As New List(Of String)

        For Each file In files
            Try
                ' Сбрасываем путь для каждого файла
                SummaryTableBuilder.ProjectFilePath = ""

                ' Импортируем файл
                Dim heliximpexp As New BoreholeImport.BoreholeRowExtractor
                heliximpexp.ImportDingoFileExcelToDeepFND(file, CountryLookup.Project3D)

                ' Извлекаем имя файла для сохранения
                Dim fileNameWithoutExt As String = IO.Path.GetFileNameWithoutExtension(file)

                ' Сохраняем XML файл проекта
                Dim xmlfilename As String = String.Concat(fileNameWithoutExt, "_", CountryLookup.Project3D.GeneralInfo.Name)
                WrapUpOpenFile(xmlfilename)
                UnitConversions.Wait(2000)
                Application.DoEvents()

                UnitConversions.SelectedLoadCase = 0
                Dim resultfilename As String = String.Concat(fileNameWithoutExt, "_DFND.xml")
                SummaryTableBuilder.ProjectFilePath = String.Concat(path, resultfilename)
                SummaryTableBuilder.SaveXMLFileProject(SummaryTableBuilder.ProjectFilePath)
                UnitConversions.Wait(4000)

                ' PerformAllCalcs runs after the XML has been written, so the JSON export below is
                ' the only output produced from recalculated data.
                PerformAllCalcs(True)
                Application.DoEvents()

                Dim JSONfilename As String = String.Concat(path, fileNameWithoutExt, "_pyPLAXIS.json")
                ' Call discards the returned value. The fixed Wait afterwards is the pause before
                ' the next file's import begins on the same Project3D.
                Call PileJsonExport.PileJsonWriter.ExportToJSONfileAsync(CountryLookup.Project3D, JSONfilename)
                UnitConversions.Wait(2000)

                ' A file counts as a success only when import, save, calculation and export start
                ' all returned without throwing.
                successCount += 1

            Catch ex As Exception
                errorCount += 1
                errorMessages.Add($"{IO.Path.GetFileName(file)}: {ex.Message}")
                Console.WriteLine($"Ошибка при обработке файла {file}: {ex.Message}")
            End Try
        Next

        ' Выводим общую статистику
        Dim resultMessage As String = $"Импорт завершен!" & Environment.NewLine & Environment.NewLine &
                                 $"Успешно обработано: {successCount}" & Environment.NewLine &
                                 $"Ошибок: {errorCount}"

        If errorMessages.Count > 0 Then
            resultMessage += Environment.NewLine & Environment.NewLine & "Ошибки:" & Environment.NewLine &
                      String.Join(Environment.NewLine, errorMessages)
        End If

        MessageBox.Show(resultMessage, "Результат импорта",
                   MessageBoxButtons.OK,
                   If(errorCount = 0, MessageBoxIcon.Information, MessageBoxIcon.Warning))
    End Sub
    ''' <summary>
    ''' Recursively adds .xlsx paths under path to searchlist, listing each folder's files before
    ''' its subfolders. iteration is the current depth, starting at 0, and subfolders are entered
    ''' only while iteration is below maxdepth. With maxdepth 2, the root, its children and its
    ''' grandchildren are scanned.
    ''' </summary>
    Private Sub SearchForExcelFiles(ByVal path As String, ByRef searchlist As List(Of String), iteration As Integer, maxdepth As Integer)
        ' Добавляем в список файлы Excel
        Dim fileslist As ObjectModel.ReadOnlyCollection(Of String)
        Dim directoryList As ObjectModel.ReadOnlyCollection(Of String)

        Try
            ' Только файлы .xlsx
            fileslist = My.Computer.FileSystem.GetFiles(path, FileIO.SearchOption.SearchTopLevelOnly, "*.xlsx")
            ' Files are added before GetDirectories is called, so if listing subfolders then
            ' fails, this folder's files stay in the list.
            searchlist.AddRange(fileslist)

            ' Проверяем глубину итерации
            If Not iteration >= maxdepth Then
                Dim subdirectory As String
                directoryList = My.Computer.FileSystem.GetDirectories(path)
                For Each subdirectory In directoryList
                    SearchForExcelFiles(subdirectory, searchlist, iteration + 1, maxdepth)
                Next
            End If
        Catch ex As UnauthorizedAccessException
            Console.WriteLine($"Нет доступа к папке: {path}")
        Catch ex As Exception
            Console.WriteLine($"Ошибка при поиске файлов в папке {path}: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Same depth-limited walk as SearchForExcelFiles, but it collects both .xml and .DeepFND
    ''' files. Within each folder, all .xml paths are added before the .DeepFND ones.
    ''' </summary>
    Private Sub SearchForDeepFNDFiles(ByVal path As String, ByRef searchlist As List(Of String), iteration As Integer, maxdepth As Integer)
        ' Добавляем в список файлы
        Dim fileslist As ObjectModel.ReadOnlyCollection(Of String)
        Dim directoryList As ObjectModel.ReadOnlyCollection(Of String)
        Try
            fileslist = My.Computer.FileSystem.GetFiles(path, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
            searchlist.AddRange(fileslist)
            fileslist = My.Computer.FileSystem.GetFiles(path, FileIO.SearchOption.SearchTopLevelOnly, "*.DeepFND")
            searchlist.AddRange(fileslist)
            If Not iteration >= maxdepth Then                     ' Если даже не дошли до final depth, то продолжаем
                Dim subdirectory As String
                directoryList = My.Computer.FileSystem.GetDirectories(path)
                For Each subdirectory In directoryList
                    SearchForDeepFNDFiles(subdirectory, searchlist, iteration + 1, maxdepth)
                Next subdirectory
            End If
        Catch ex As UnauthorizedAccessException
            Console.WriteLine($"Нет доступа к папке: {path}")
        Catch ex As Exception
            Console.WriteLine($"Ошибка при поиске файлов в папке {path}: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Same depth-limited walk, collecting only .hlx files. Access errors are logged and end just
    ''' that folder's branch.
    ''' </summary>
    Private Sub SearchForHelixFiles(ByVal path As String, ByRef searchlist As List(Of String), iteration As Integer, maxdepth As Integer)
        ' Добавляем в список файлы hlx
        Dim fileslist As ObjectModel.ReadOnlyCollection(Of String)
        Dim directoryList As ObjectModel.ReadOnlyCollection(Of String)
        Try
            fileslist = My.Computer.FileSystem.GetFiles(path, FileIO.SearchOption.SearchTopLevelOnly, "*.hlx")
            searchlist.AddRange(fileslist)
            If Not iteration >= maxdepth Then                     ' Если даже не дошли до final depth, то продолжаем
                Dim subdirectory As String
                directoryList = My.Computer.FileSystem.GetDirectories(path)
                For Each subdirectory In directoryList
                    SearchForHelixFiles(subdirectory, searchlist, iteration + 1, maxdepth)
                Next subdirectory
            End If
        Catch ex As UnauthorizedAccessException
            Console.WriteLine($"Нет доступа к папке: {path}")
        Catch ex As Exception
            Console.WriteLine($"Ошибка при поиске файлов в папке {path}: {ex.Message}")
        End Try
    End Sub
End Class
