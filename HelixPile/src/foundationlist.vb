Public Class foundationlist
    Public foundations As New List(Of Object)
    Public Sub New()
        foundations.Add(New surfaceFoundation("generic spread footing"))
    End Sub
    Public Function copyMe()
        Dim bf As New foundationlist
        bf.foundations.Clear()
        For i = 0 To Me.foundations.Count - 1
            bf.foundations.Add(foundations(i).copyMe())
        Next i
        Return bf
    End Function
    Public Sub save()

    End Sub

    Public Sub load(ByVal sr As Object)
        foundations.Clear()

        Dim spstring() As String

        spstring = sr.ReadLine.Split({"=", " "}, StringSplitOptions.RemoveEmptyEntries)

        Do Until spstring(0) = "end"
            spstring = sr.ReadLine.Split({"=", " "}, StringSplitOptions.RemoveEmptyEntries)


        Loop
    End Sub
End Class
