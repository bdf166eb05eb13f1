Partial Module TopoData

    Public Class TopoConnectorContainer
    End Class

End Module
