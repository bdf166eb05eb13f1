Partial Module StatusData

    Public Class StatusSummary
    End Class

End Module
