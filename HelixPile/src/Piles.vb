''' <summary>
''' Keeps three parallel lists: the sections and the Li and Lf values passed with each one.
''' addSection appends to all three and clearSections empties all three, so one index points to the
''' same added entry in every list.
''' </summary>
Public Class Piles

    Public sections As List(Of ParentSection)
    Private LiListofSections, LfListofSection As ArrayList
    Public Sub New()
        sections = New List(Of ParentSection)
        LiListofSections = New ArrayList
        LfListofSection = New ArrayList
    End Sub

    Public Sub addSection(ByRef section As Object, ByVal Li As Object, ByVal Lf As Object)
        sections.Add(section)
        LiListofSections.Add(Li)
        LfListofSection.Add(Lf)
    End Sub

    Public Sub clearSections(ByRef section As Object)

        sections.Clear()
        LiListofSections.Clear()
        LfListofSection.Clear()

    End Sub

End Class
