''' <summary>
''' Holds the section objects of a pier, starting with one default ConcreteRecHollowLORNETIA. save
''' writes the list between begin and end markers to file number 1, which the caller must already
''' have open. load reads that layout back, building a section type from each header token and
''' handing it the token array.
''' </summary>
Public Class PierSectionlist
    Public Sections As New List(Of Object)
    Public Sub New()
        Sections.Add(New ConcreteRecHollowLORNETIA("Default Section"))
    End Sub
    Public Function copyMe()
        Dim result As New PierSectionlist
        ' Drops the default section that the constructor added, so the copy holds only copies of
        ' this list's sections.
        result.Sections.Clear()
        For i = 0 To Sections.Count - 1
            result.Sections.Add(Sections(i).copyMe())
        Next
        Return result
    End Function
    Public Sub save()
        PrintLine(1, "BeginSectionList")
        For i = 0 To Sections.Count - 1
            Sections(i).save()
        Next
        PrintLine(1, "endSectionList")
    End Sub
    Public Sub load(ByVal sr)
        Sections.Clear()
        Dim aline() As String
        aline = sr.ReadLine().Trim().Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
        ' The first line read is only tested for the end marker, and sections start from the next
        ' line.
        Do While aline(0) <> "endSectionList"
            aline = sr.ReadLine().Trim().Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If aline(0) = "beginCRFCSect" Then
                Dim anewsection As New ConcreteCircularLORNETIA("")
                anewsection.load(aline)
                Sections.Add(anewsection)
            ElseIf aline(0) = "beginNONHELICALSECTION" Then
                Dim anewsection As New ConcreteRecHollowLORNETIA("")
                anewsection.load(aline)
                Sections.Add(anewsection)
            ElseIf aline(0) = "endSectionList" Then
                Exit Do
            Else
                MsgBox("error, (PierSectionlist)")
            End If
        Loop
    End Sub
End Class
