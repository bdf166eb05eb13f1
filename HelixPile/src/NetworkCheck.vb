''' <summary>
''' Returns True only if a file exists at the project folder plus a decoded path; a missing file or
''' any exception gives False.
''' </summary>
Module NetworkCheck
    Public NetworkChecked As Boolean
    Public NetworkAvailable As Boolean

    Public Function CheckIfNetworkCheckCanBePerformed() As Boolean
        Dim checkPath As String = UnitConversions.ProjectFolder & TextDecoder.Decode("", 59782)
        Dim ret As Boolean
        Try
            If My.Computer.FileSystem.FileExists(checkPath) Then
                ret = True
            End If
        Catch ex As Exception

        End Try
        Return ret
    End Function
End Module
