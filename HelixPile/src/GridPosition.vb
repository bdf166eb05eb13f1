''' <summary>
''' Holds a row and column pair as two plain integer fields, without bounds checks.
''' </summary>
Friend Structure GridPosition
    Public Row As Integer
    Public Column As Integer
End Structure
