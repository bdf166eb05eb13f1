' Declares ReservedRecord inside SectionModels as a class with no members.
Partial Friend Module SectionModels
    Public Class ReservedRecord

    End Class

End Module
