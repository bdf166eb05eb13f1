''' <summary>
''' Keeps a list of Pile entries. initialize adds one named entry, and copyMe copies each entry
''' through its own copyMe.
''' </summary>
Class SectionCollection
    Public Entries As New List(Of Pile)
    Public Sub initialize()
        Entries.Add(New Pile("Section 1"))
    End Sub
    Public Function copyMe()
        Dim result As New SectionCollection
        result.Entries.Clear()
        For i = 0 To Entries.Count - 1
            result.Entries.Add(Entries(i).copyMe())
        Next
        Return result
    End Function
End Class
