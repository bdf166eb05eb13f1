''' <summary>
''' Maps positions along a pier to section ids kept in three parallel lists, with index i pairing an
''' id with its start and end location. A single id applies at every position. With several ids, the
''' first range containing the position decides. Ids resolve through
''' CountryLookup.NonHelicalSections.
''' </summary>
Public Class PierSectionEvolution
    Public sectionIds As New List(Of Integer)
    Public StartLocations As New List(Of Double)
    Public EndLocations As New List(Of Double)
    Public Sub New()

    End Sub
    ''' <summary>
    ''' li and lf need an entry for each index of sectionIdList.
    ''' </summary>
    Public Sub New(ByVal sectionIdList, ByVal li, lf)
        clear()
        For i = 0 To sectionIdList.Count - 1
            Me.sectionIds.Add(sectionIdList(i))
            Me.StartLocations.Add(li(i))
            Me.EndLocations.Add(lf(i))
        Next
    End Sub
    Public Sub clear()
        Me.sectionIds.Clear()
        Me.StartLocations.Clear()
        Me.EndLocations.Clear()
    End Sub
    Public Function CopyMe()
        Dim result As New PierSectionEvolution
        For i = 0 To sectionIds.Count - 1
            result.sectionIds.Add(Me.sectionIds(i))
        Next
        For i = 0 To StartLocations.Count - 1
            result.StartLocations.Add(StartLocations(i))
        Next
        For i = 0 To EndLocations.Count - 1
            result.EndLocations.Add(EndLocations(i))
        Next
        Return result
    End Function
    Public Function getSectionAt(ByRef Li As Double)
        If Me.sectionIds.Count = 1 Then
            Return CountryLookup.NonHelicalSections(Me.sectionIds(0))
        ElseIf sectionIds.Count > 1 Then
            Return getSectionNonPrismatic(Li)
        End If
    End Function
    Public Function getSectionNonPrismatic(ByRef L As Double)
        For i = 0 To StartLocations.Count - 1
            ' Bounds are inclusive, so a shared endpoint goes to the earlier entry: with ranges 0
            ' to 5 and 5 to 10, L = 5 gives index 0. If no range matches, the function returns
            ' Nothing.
            If L >= StartLocations(i) And L <= EndLocations(i) Then
                Return CountryLookup.NonHelicalSections(Me.sectionIds(i))
            End If
        Next
    End Function
End Class
