' Replacement for one member of the Visual Basic run-time library that fails under Mono here:
' Microsoft.VisualBasic.FileSystem.CurDir(Drive As Char), which the main window's start calls to
' find the program's folder (FRM_Main.SetParentDirectory). Mono's run-time library knows no drive
' letters and throws ArgumentException for every drive it is given. This is not the run-time
' library; the rest of it is Mono's own and is used as it is.
' It lies in the program's namespace (HelixPile), so an unqualified CurDir(...) call in the
' program finds it before the imported Microsoft.VisualBasic one. A file system with one root has
' one current directory, so every drive gives the process's current directory, as CurDir() does.
Namespace HelixPile

    Public Module VisualBasicRuntime

        Public Function CurDir(Drive As Char) As String
            Return System.IO.Directory.GetCurrentDirectory()
        End Function

    End Module

End Namespace
