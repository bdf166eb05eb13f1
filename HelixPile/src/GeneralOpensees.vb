Module GeneralOpensees

    Sub RunOpenSees(url, nameargument)
        Dim Process As System.Diagnostics.Process
        Process =
            System.Diagnostics.Process.Start(
                New System.Diagnostics.ProcessStartInfo With {.FileName = url + "\OpenSees.exe", .Arguments = CStr(nameargument),
                                                              .WorkingDirectory = url, .WindowStyle = ProcessWindowStyle.Hidden})
        ' The call blocks until OpenSees exits, so the caller waits for the whole analysis before
        ' doing anything else.
        Process.WaitForExit()
        Dim returnValue As Integer = Process.ExitCode
        Process.Dispose()

        ' A non-zero exit code is only shown to the user and is not passed back to the caller.
        If returnValue <> 0 Then
            MsgBox("Analysis - error code: " + returnValue.ToString)
        End If
    End Sub

    Sub OpenSeesLocalDir(z1 As Double, z2 As Double, z3 As Double)

    End Sub

End Module
