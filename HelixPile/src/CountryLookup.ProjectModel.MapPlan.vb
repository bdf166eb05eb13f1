Partial Module CountryLookup
    Partial Public Class ProjectModel
        ''' <summary>True while an animation of the stages is being recorded: the plan then skips the building layers.</summary>
        Public RecordingAnimation As Boolean
        ''' <summary>Whether the plan over the map shows the project's total cost at the stage.</summary>
        Public DisplayTotalCostOnMEdiaMap As Boolean
        ''' <summary>The strut force drawn at the full reaction width in the plan (its magnitude is used).</summary>
        Public StrutLoadRange As Double
        ''' <summary>The anchor force drawn at the full fixed-support width in the plan (its magnitude is used).</summary>
        Public ScaleFixedSupportWidth As Double
        ''' <summary>Whether this project is the active 3D project; the sheet-pile class check reads it.</summary>
        Public Active As Boolean
    End Class
End Module
