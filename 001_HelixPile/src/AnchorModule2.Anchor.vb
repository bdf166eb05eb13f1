Partial Module AnchorModule2

    Public Class Anchor
        Public Sub New()
        End Sub
        Public Sub New(ByVal SetTag As Boolean, ByRef FoundationProject As CountryLookup.ProjectModel)
        End Sub
    End Class

End Module
