' Declares more data-only record classes for soil test results and pile dimensions, using nullable
' Doubles so unrecorded measurements stay Nothing.
Partial Module BoreholeImport

    Partial Public Class AtterbergRecord
        ''' <summary>
        ''' Both limits are nullable and independent of each other, so a record may carry one limit
        ''' without the other.
        ''' </summary>
        Property LiquidLimit As Double?
        Property PlasticLimit As Double?
        Property Description As String
    End Class
    Public Class TriaxialTest
        Property LocationName As String
        Property Depth As Double?
        Property MoistureContent As Double?
        Property DryDensity As Double?
        Property VoidRatio As Double?
        Property TestType As String
        Property Remarks As String
    End Class

    ''' <summary>
    ''' Each dimension, weight, capacity and tolerance is a nullable Double with no units or range
    ''' checks, so any value, including zero or a negative number, is kept as given.
    ''' </summary>
    Public Class PileRecord
        Property Id As String
        Property Name3 As String
        Property Category As String
        Property Length As Double?
        Property Width As Double?
        Property Height As Double?
        Property Thickness As Double?
        Property Perimeter As Double?
        Property BaseArea As Double?
        Property Shape As String
        Property Dimension As Double?
        Property Weight As Double?
        Property Capacity As Double?
        Property Material As String
        Property Stiffness As Double?
        Property Orientation As String
        Property Tolerance As Double?
        Property Finish As String
        Property Remarks As String
        Property Grade As String
        Property Manufacturer As String
    End Class

End Module
