Partial Module TopoData

    ''' <summary>
    ''' An entry of the project's TopoConnectors list (CountryLookup.ProjectModel). No file reads or
    ''' writes a member of it yet, so it holds none.
    ''' </summary>
    Public Class TopoConnectorContainer
    End Class

End Module
