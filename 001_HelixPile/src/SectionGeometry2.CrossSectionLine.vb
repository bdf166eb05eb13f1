Partial Module SectionGeometry2

    Public Class CrossSectionLine
    End Class

End Module
