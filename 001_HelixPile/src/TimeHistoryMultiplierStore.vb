Module TimeHistoryMultiplierStore

    Public TimeHistoryMultipliers As New List(Of HelixPile.timeHistoryMultiplier)


End Module
