''' <summary>
''' Keeps a data set index and optimization flags; runDs builds 1000 design sections and times
''' copying one stored section into all of them.
''' </summary>
Class optimization_problem
    Dim DsIndex As Integer
    Private optimizeLength As Boolean
    Private optimizeSection As Boolean
    Private useLowerUpperBoundaries As Boolean
    Private optimizeNumberofPiles As Boolean

    Sub New(ByVal DsIndex As Integer)
        Me.DsIndex = DsIndex
    End Sub

    Public Sub RunOptimizationAnalysis()


    End Sub

    Sub runDs()
        Dim ds(999) As SummaryTableBuilder.DesignSection

        ' The array starts as 1000 Nothing slots; each needs an instance before the copy fills it.
        For m = 0 To 999
            ds(m) = New SummaryTableBuilder.DesignSection
        Next
        Dim tnow1 As Date = Now
        ' Copies DesignSections(0), which must exist, into all 1000 entries and times it; names
        ' count from 1, indexes from 0.
        For p = 1 To 1000
            ds(p - 1).Name = "population id " & p
            SummaryTableBuilder.Copy_DesignSection(CountryLookup.DesignSections(0), ds(p - 1), True, True, True, True, True, True, True, True, True, True)
        Next
        ' Times only the copy loop, not the instance creation above.
        Dim ElapsedTime = Now.Subtract(tnow1).TotalSeconds
    End Sub
End Class
