''' <summary>
''' Checks whether a newer release is listed online, at most once per interval unless no record of a
''' past check exists, and tells the user in a message box. AutoCheckUpdates reads the time of the
''' last check from a settings file. When the interval has passed, or the file is missing, it calls
''' CheckUpdates and rewrites the file with the current time. CheckUpdates asks Check_UpdateVersion,
''' which downloads a list file and finds the line for MyName, then compares that line's packed
''' version and major number with the running assembly's. Every file routine uses the same VB file
''' number, so each closes it around its own use.
''' </summary>
Module UpdateCheckModule

    Public Class UpdateChecker
        ''' <summary>
        ''' Used both as the product name in messages and as the prefix, matched case-insensitively,
        ''' that the update list line must start with.
        ''' </summary>
        Public MyName As String = "AutoUpdate"

        Public LastCheckDate As Date = Nothing
        Public CacheFileName As String = "LastUpdatesDate.txt"
        ''' <summary>
        ''' A number of days that is added to LastCheckDate to find when the next check is due.
        ''' </summary>
        Public CheckIntervalDays As Double = BinaryResources.GetDouble(96) '[Days]

        ''' <summary>
        ''' Every exception is swallowed, so a failed check never interrupts the caller. With an
        ''' interval of 7 days and a check recorded 3 days ago, the due time lies 4 days ahead and
        ''' nothing runs.
        ''' </summary>
        Public Sub AutoCheckUpdates()
            Try
                Dim MyDocumentPath As String = FileUtilities.GetDeepEXDocumentsFolder() & "\Settings\" & UnitConversions.FileNameZ & CacheFileName
                If My.Computer.FileSystem.FileExists(MyDocumentPath) Then
                    LastCheckDate = ReadLastCheckDate(MyDocumentPath)
                    ' Both sides are compared as OLE Automation day counts, whose fractional part
                    ' is the time of day.
                    If LastCheckDate.AddDays(CheckIntervalDays).ToOADate <= Now.ToOADate Then
                        CheckUpdates()
                        WriteLastCheckDateFile(MyDocumentPath)
                    End If
                Else
                    ' When no file exists, the time is written before the check, so a first run
                    ' records it even if CheckUpdates then throws.
                    WriteLastCheckDateFile(MyDocumentPath)
                    CheckUpdates()
                End If
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Parses the first line as an OLE Automation day count, which matches the single number
        ''' WriteLastCheckDateFile writes. On any failure it returns the default Date.
        ''' </summary>
        Public Function ReadLastCheckDate(ByRef aFileName As String) As Date
            ReadLastCheckDate = Nothing
            Try
                FileOpen(BinaryResources.GetInt(19), aFileName, OpenMode.Input)
                ReadLastCheckDate = Date.FromOADate(LineInput(BinaryResources.GetInt(19)))
                FileClose(BinaryResources.GetInt(19))
            Catch ex As Exception
                FileClose(BinaryResources.GetInt(19))
            End Try
        End Function

        Public Sub WriteLastCheckDateFile(ByRef aFileName As String)
            Try
                ' Closes the shared file number first in case another routine left it open, since
                ' FileOpen on an open number fails.
                FileClose(BinaryResources.GetInt(19))
                FileOpen(BinaryResources.GetInt(19), aFileName, OpenMode.Output)
                Dim tmpDate1 As Double = Now.ToOADate
                WriteLine(BinaryResources.GetInt(19), tmpDate1)
                FileClose(BinaryResources.GetInt(19))
            Catch ex As Exception
                FileClose(BinaryResources.GetInt(19))
            End Try
        End Sub

        ''' <summary>
        ''' A higher major number takes precedence over any version comparison. An equal version
        ''' reports up-to-date, a higher one offers the compatible update, and a lower listed
        ''' version shows nothing. Nothing is shown either when Check_UpdateVersion returns False.
        ''' </summary>
        Public Sub CheckUpdates()
            Dim CurrentVersion As Integer = ConvertAssemblyToInteger(Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
            Dim NewVersion As Integer = -1
            Dim Major As Integer = -1
            Dim aMessage As String = ""
            If Check_UpdateVersion(NewVersion, Major) Then
                If Major > Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major Then
                    aMessage = "There is a new major Version of " & MyName & ", please download it from its web site."

                    aMessage &= vbCrLf
                    aMessage &= "New version is not compatible with this version."
                    aMessage &= vbCrLf
                    aMessage &= "Please save your scripts for further use."
                ElseIf NewVersion = CurrentVersion Then
                    aMessage = "Your " & MyName & " is up-to-date"
                ElseIf NewVersion > CurrentVersion Then
                    aMessage = "There is a new version of " & MyName & ", do you want to download it?"

                    aMessage &= vbCrLf
                    aMessage &= "New version is compatible with this version."
                    aMessage &= vbCrLf
                    aMessage &= "Please save your scripts for further use."
                End If
                If aMessage <> "" Then
                    MsgBox(aMessage, MsgBoxStyle.OkOnly, "Available Updates for " & MyName)
                End If
            End If
        End Sub

        Public Function ConvertAssemblyToInteger(ByRef aVersion As String) As Integer
            Dim parts() As String = aVersion.Split(CType(".", Char))
            Dim i As Integer
            Dim C As String
            For i = 0 To parts.GetUpperBound(0)
                parts(i) = "000" & parts(i)
                Dim ln As Integer = parts(i).Length
                parts(i) = parts(i).Substring(ln - 2, 2)
                C = C & parts(i)
            Next
            Return C
        End Function

        ''' <summary>
        ''' Downloads the list into the settings folder and scans it for the line that starts with
        ''' MyName. The version is field 1 and the major number is field 2, split on semicolons. Any
        ''' exception is swallowed, and the result stays False.
        ''' </summary>
        Public Function Check_UpdateVersion(ByRef aVersion As Integer, ByRef aMajor As Integer) As Boolean
            Check_UpdateVersion = False
            aVersion = -1
            Try
                Dim ftpUrl As String = "http://www.updates.example/Downloads/UpdateListA.txt"
                Dim WebFileAddress As String = FileUtilities.GetDeepEXDocumentsFolder() & "\Settings\" & UnitConversions.FileNameZ & "UpdateListA.txt"
                Dim wc As New System.Net.WebClient()
                wc.DownloadFile(ftpUrl, WebFileAddress)

                Dim text As String
                Dim TempData As String()
                Try
                    ' If the shared number is still open, it is closed and the open is retried
                    ' once.
                    FileOpen(BinaryResources.GetInt(19), WebFileAddress, OpenMode.Input)
                Catch ex As Exception
                    FileClose(BinaryResources.GetInt(19))
                    FileOpen(BinaryResources.GetInt(19), WebFileAddress, OpenMode.Input)
                End Try
                ' The body runs once before the EOF test, so an empty file makes LineInput throw,
                ' and the outer handler then leaves the result False.
                Do
                    text = LineInput(BinaryResources.GetInt(19))
                    If text.ToUpper.StartsWith(MyName.ToUpper) Then
                        TempData = text.Split(CType(";", Char))
                        aVersion = ConvertAssemblyToInteger(TempData(1))
                        aMajor = CInt(TempData(2))
                        Check_UpdateVersion = True
                        Exit Do
                    End If
                Loop Until EOF(BinaryResources.GetInt(19))
            Catch ex As Exception

            End Try
        End Function

    End Class

End Module
