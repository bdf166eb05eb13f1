' Starts the program at the given path, using the same path as the working directory and a hidden
' window. It blocks until the program exits and shows the exit code in a message box when that
' code is non-zero.
Imports Microsoft.VisualBasic.FileIO

Module OpenSeesRunner

    Public Sub RunOpenSees(ByVal dir, CMDparam)
        Dim ConsoleApp = Process.Start(New ProcessStartInfo With {
                .FileName = dir + "",
                .Arguments = CMDparam,
                .WorkingDirectory = dir,
                .WindowStyle = ProcessWindowStyle.Hidden
            })
        ' Execution Wait
        ConsoleApp.WaitForExit()

        ' Here we can inspect the exit code for any errors
        Dim i As Integer = ConsoleApp.ExitCode
        ' The exit code is read before Dispose because the process object can no longer be queried
        ' afterwards.
        ConsoleApp.Dispose()

        If i <> 0 Then
            MsgBox("" & CStr(i))
        End If


    End Sub

    Public Sub OpenSeesLocalDir(ByVal OpenSeesDir As Double, ByVal modelDir As Double, ByVal analysisDir As Double)

    End Sub
End Module
