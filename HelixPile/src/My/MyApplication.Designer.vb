Namespace My
    
    Partial Friend Class MyApplication
        
        ' A culture name that the start reads from the hidden strings is, under their stand-in
        ' (stubs/HiddenStrings), a token that names no culture; for such a name the current
        ' culture is kept, as for a culture that this machine lacks.
        Public Shadows Sub ChangeCulture(cultureName As String)
            Try
                MyBase.ChangeCulture(cultureName)
            Catch ex As System.Globalization.CultureNotFoundException
            End Try
        End Sub

    End Class
End Namespace
