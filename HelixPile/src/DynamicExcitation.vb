' Keeps one shared, initially empty list of timeHistoryMultiplier items.
Imports System.Math
Imports ZedGraph

Module DynamicExcitation

    Public TimeHistoryMultipliers As New List(Of timeHistoryMultiplier)


End Module
