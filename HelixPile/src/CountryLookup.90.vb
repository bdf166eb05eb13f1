Partial Friend Module CountryLookup
    Partial Public Class ProjectModel
        ' The items of each kind inside the zoomed 3D view limits, as GenerateListOf3DviewItemsLimits
        ' sets them from its generators (typed as those return).
        Public Anchors3DvisibleIndexes As New List(Of Integer)
        Public UtilityLines3DvisibleIndexes As New List(Of Group)
        Public SubwayLinesPart1_3DvisibleIndexes As New List(Of Integer)
        Public SubwayLinesPart2_3DvisibleIndexes As New List(Of Integer)
        Public Boring3DvisibleIndexes As New List(Of Integer)
        Public Candidate3DvisibleIndexes As New List(Of Integer)
    End Class
End Module
