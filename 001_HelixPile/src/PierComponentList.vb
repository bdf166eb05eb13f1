''' <summary>
''' The piers that the pier-component dialog edits (ModMain.PierComponents). No file held the
''' type; written from its callers, which only keep the list of piers in it.
''' </summary>
Friend Class PierComponentList
    Public Piers As New List(Of Pier)
End Class
