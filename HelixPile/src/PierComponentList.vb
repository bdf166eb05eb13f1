''' <summary>
''' The bridge piers the pier dialog edits (ModMain.PierComponents): Form_pierComponentEdit copies
''' Piers on opening and writes the edited copies back on OK.
''' </summary>
Friend Class PierComponentList
    Public Piers As New List(Of Pier)
End Class
