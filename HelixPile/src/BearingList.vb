Public Class BearingList
    Public bearings As List(Of Object)
    Sub New()
        bearings = New List(Of Object)
        bearings.Add(New ElastomericBearing(""))
    End Sub
    Public Function copyMe()
        Dim lis As New BearingList
        lis.bearings.Clear()
        For i = 0 To bearings.Count - 1
            lis.bearings.Add(bearings(i).copyme())
        Next
        Return lis
    End Function
    Public Sub save()
        PrintLine(1, "BEARINGS")
        For i = 0 To bearings.Count - 1
            bearings(i).save()
        Next
        PrintLine(1, "ENDBEARINGS")
    End Sub
    Public Sub load(sr)
        bearings.Clear()

        Dim words() As String = sr.readline.split({" ", Chr(9)}, StringSplitOptions.RemoveEmptyEntries)

        Do While words(0) <> "ENDBEARINGS"

            words = sr.readline.split({" ", Chr(9)}, StringSplitOptions.RemoveEmptyEntries)
            If words(0) = "ElastomericBearing" Then
                Dim pile As New ElastomericBearing("")
                pile.load(words)
                bearings.Add(pile)
            ElseIf words(0) = "ENDBEARINGS" Then
                Exit Do
            Else
                MsgBox("Error al cargar pila")
            End If
        Loop
    End Sub
End Class
