''' <summary>
''' Pile type names and codes that the reports and the project reader use (Reports.13, SummaryTableBuilder.26).
''' </summary>
Public Class PileType

    ''' <summary>
    ''' Support types of a design section's pile (Helical_Pile.Type). No file gives their values: numbered
    ''' in the callers' order, which fits the files that set them (the helical piles and tiebacks are
    ''' type 0; the report prints the type's label from consecutive strings in this order).
    ''' </summary>
    Public Enum PilasteType As Integer
        InsituPile = 0
        SimpleSupport = 1
        FixedEnd = 2
        FreeEnd = 3
        LinearSupport = 4
    End Enum

    ''' <summary>The name of the circular concrete section that a project gets when it holds none: its value is its own name.</summary>
    Public Const PSC As String = "PSC"

End Class
