''' <summary>
''' Runs generateMesh.bat inside the given folder, blocks until it finishes, and shows a message box
''' when its exit code is not zero.
''' </summary>
Public Module GmshRunner
    Public Sub GMSHgenerateMesh(ByRef meshDir As String)
        Dim pct = Process.Start(New ProcessStartInfo With {.FileName = meshDir + "\generateMesh.bat",
                            .Arguments = "",
                            .WorkingDirectory = meshDir,
                            .WindowStyle = ProcessWindowStyle.Normal})
        pct.WaitForExit()
        If pct.ExitCode <> 0 Then
            MsgBox("Error generating Ralritec Mesh!!!")
        End If
    End Sub
End Module
