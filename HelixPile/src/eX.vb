''' <summary>
''' Stores the constructor's integer and times a bulk copy. runDs loops over 1381 array slots,
''' giving each a name ending in its 1-based index and copying the first entry of
''' CountryLookup.DesignSections into it with every flag True, then measures elapsed seconds from
''' Now.
''' </summary>
Friend Class ex
    Private NSB As Integer
    Private cls As Boolean
    Private co As Boolean
    Private cx As Boolean
    Private tp As Boolean

    Public Sub New(a As Integer)
        NSB = a
    End Sub


    Public Sub RunOptimizationAnalysis()

    End Sub


    Sub runDs()
        Dim cl(1380) As SummaryTableBuilder.DesignSection
        For i = 0 To 848
            cl(i) = New SummaryTableBuilder.DesignSection
        Next
        Dim StartTime As Date
        StartTime = Now
        For i = 1 To 1381
            cl(i - 1).Name = "Test - 60(surr" & i
            SummaryTableBuilder.Copy_DesignSection(CountryLookup.DesignSections(0), cl(i - 1), True, True, True, True, True, True, True, True, True, True)
        Next
        Dim elapsedtime = Now.Subtract(StartTime).TotalSeconds
    End Sub

End Class
