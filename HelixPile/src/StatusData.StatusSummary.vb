Partial Module StatusData

    ''' <summary>
    ''' The ground status of a building: the load that the ground under it carries (unit weight,
    ''' drawn in MyColor on the plan) and the alert (action level) sets that its status is judged by.
    ''' </summary>
    Public Class StatusSummary
        Public UnitWeight As Double
        Public MyColor As System.Drawing.Color = System.Drawing.Color.SaddleBrown
        Public Sets As New List(Of AssessmentData.DamageActionLevelSet)

        ''' <summary>Gives the summary one tagged action level set where it has none.</summary>
        Public Sub SetDefaultStatusSets()
            If Sets Is Nothing Then Sets = New List(Of AssessmentData.DamageActionLevelSet)
            If Sets.Count = 0 Then Sets.Add(New AssessmentData.DamageActionLevelSet(True))
        End Sub
    End Class

End Module
