''' <summary>
''' Plain data types for a subway layout, where a Route groups stations, steel beams and sheet-pile
''' items under a sequence number and description. Every element carries a Placement giving a mirror
''' flag, rotation and an x/y/z position. Segment holds a named range from Lstart to Lend with a
''' category and code.
''' </summary>
Module SubwayModule
    Public Class Segment
        Public Name As String
        Public Lstart As Double
        Public Lend As Double
        Public Category As String
        Public Code As String
        ''' <summary>
        ''' Each instance gets its own Placement, so changing one offset never moves another
        ''' element.
        ''' </summary>
        Public Offset As Placement = New Placement()
    End Class

    Public Class Route
        ''' <summary>
        ''' The lists start empty rather than Nothing, so callers can Add to them directly.
        ''' </summary>
        Public Stations As New List(Of Station)
        Public Beams As New List(Of Beam2)
        Public Sheets As New List(Of SheetItem)
        Public Sequence As Integer
        Public Description As String
    End Class

    Public Class Placement
        Public Mirrored As Boolean
        Public Rotation As Double
        Public x As Double
        Public y As Double
        Public z As Double
    End Class
    Public Class Station
        Public Profile As SectionModule.ConcreteSection
        Public Geometry As SectionAnalysis.SectionState
        Public Offset As Placement

        Public Sub New()
            ' The constructor fills all three fields, so a new Station never has a field left as
            ' Nothing.
            Me.Profile = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            Me.Geometry = New SectionAnalysis.SectionState()
            Offset = New Placement()
        End Sub
    End Class
    Public Class SheetItem
        Public MySheet As SheetPileTools.SheetPileSection
        Public Template As Polygon
        Public Index As Integer
        Public Offset As Placement = New Placement()
    End Class
    Public Class Beam2
        Public Source As SteelBeamXml.SteelBeamSection
        Public Offset As Placement = New Placement()
    End Class

End Module
