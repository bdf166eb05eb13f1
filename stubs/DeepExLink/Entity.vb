Namespace Global.DeepExLink
    Public Class DeepExEntity
        Public Property Tag As String = ""
    End Class
    Public Class ListManager
        Public Shared Function GetListOfTags(Of T As DeepExEntity)(ByVal items As IEnumerable(Of T)) As List(Of String)
            Return items.Select(Function(i) i.Tag).ToList()
        End Function
    End Class
    Public Class Utilities
        Public Class XML
        End Class
    End Class
End Namespace
