#Region "Data Classes for Boring and Standard Penetration test Reports"
Partial Module BoreholeImport
    ''' <summary>
    ''' Filter organize and sort triaxial tests
    ''' </summary>
    Partial Public Class SiteDataOrganizer
        Private ReadOnly _reportContext As BoreholeRowExtractor

        ''' <summary>
        ''' Organizes triaxial test data by location and sorts by depth
        ''' </summary>
        ''' <param name="triaxialTests">List of triaxial test data</param>
        ''' <returns>Dictionary with location as key and sorted triaxial tests as values</returns>
        Private Function OrganizeTriaxialTestsByLocation(triaxialTests As List(Of TriaxialTest)) As Dictionary(Of String, List(Of TriaxialTest))
            Dim organizedTests As New Dictionary(Of String, List(Of TriaxialTest))

            For Each test In triaxialTests
                If Not String.IsNullOrEmpty(test.LocationName) Then
                    If Not organizedTests.ContainsKey(test.LocationName) Then
                        organizedTests(test.LocationName) = New List(Of TriaxialTest)()
                    End If
                    organizedTests(test.LocationName).Add(test)
                End If
            Next

            ' Sort tests by Depth within each location
            For Each locationKey In organizedTests.Keys.ToList()
                organizedTests(locationKey) = organizedTests(locationKey).OrderBy(Function(t) t.Depth).ToList()
            Next

            Return organizedTests
        End Function
    End Class
End Module
#End Region
