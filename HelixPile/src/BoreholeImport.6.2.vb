' Groups soil laboratory results under string keys, with Atterberg records in SoilSampleTests and
' triaxial tests in TriaxialTests, and the constructor creates both dictionaries empty.
Partial Module BoreholeImport
    ''' <summary>
    ''' Soil Properties found in project
    ''' </summary>
    Public Class SoilProperties
        Private _soilSampleTests As Dictionary(Of String, List(Of AtterbergRecord))
        Private _triaxialTests As Dictionary(Of String, List(Of TriaxialTest))

        Public Property SoilSampleTests As Dictionary(Of String, List(Of AtterbergRecord))
            Get
                Return Me._soilSampleTests
            End Get
            Set(value As Dictionary(Of String, List(Of AtterbergRecord)))
                Me._soilSampleTests = value
            End Set
        End Property

        ''' <summary>
        ''' Has the same shape as the result of SiteDataOrganizer.OrganizeTriaxialTestsByLocation:
        ''' each location name maps to its tests in ascending Depth order, and tests without a
        ''' location are left out.
        ''' </summary>
        Public Property TriaxialTests As Dictionary(Of String, List(Of TriaxialTest))
            Get
                Return Me._triaxialTests
            End Get
            Set(value As Dictionary(Of String, List(Of TriaxialTest)))
                Me._triaxialTests = value
            End Set
        End Property

        Public Sub New()
            Me.SoilSampleTests = New Dictionary(Of String, List(Of AtterbergRecord))()
            TriaxialTests = New Dictionary(Of String, List(Of TriaxialTest))()
        End Sub
    End Class
End Module
