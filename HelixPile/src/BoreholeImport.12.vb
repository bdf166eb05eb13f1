' Declares data-only record classes for imported test and installation details. Each holds text
' fields and nullable numbers, so a value missing from the source stays Nothing instead of
' becoming zero.
Partial Module BoreholeImport

#Region "Soil Properties"
    ''' <summary>
    ''' Each property has no access modifier, so it is public in a class. Numeric and count fields
    ''' are nullable, so a missing reading can be told apart from a measured zero.
    ''' </summary>
    Public Class DrivenDetail
        Property TestId As String
        Property Tester As String
        Property Equipment As String
        Property Pressure As Double?
        Property Condition As String
        Property Repetitions As Integer?
        Property Temperature As Double?
        Property Observation As String
        Property Outcome As String
        Property Remarks As String
    End Class

    Public Class PileTest
        Property WellId As String
        Property Aquifer As String
        Property Source As String
        Property Status As String
        Property Level As Double?
        Property Remarks As String
    End Class

    Public Class StaticLoadTest
        Property SpecimenId As String
        Property SoilType2 As String
        ''' <summary>
        ''' Moisture is held as a before and after pair for one specimen, and each side is nullable
        ''' on its own, so either may be recorded alone.
        ''' </summary>
        Property MoistureBefore As Double?
        Property MoistureAfter As Double?
        Property DensityBefore As Double?
        Property Procedure As String
        Property Energy As Double?
        Property CompactorPressure As Double?
        Property Compactor As String
        Property Layers As Double?
        Property LayerThickness As Double?
        ''' <summary>
        ''' The brackets are needed because Operator is a reserved word in Visual Basic.
        ''' </summary>
        Property [Operator] As String
        Property MaxDryDensity As Double?
        Property OptimumMoisture As Double?
        Property Description As String
    End Class

    Public Class CyclicLoadTest
        Property SpecimenId As String
        Property TestMethod As String
        Property Cycles As Integer?
        Property NormalStress As Double?
        Property ShearStress As Double?
        Property Displacement As Double?
        Property Remarks As String
    End Class

    Public Class BoredDetail
        Property RunId As String
        Property StartTime As String
        Property DrillerName As String
        Property RigType As String
        Property SampleNumber As String
        Property Diameter As Double?
        Property Remarks As String
        Property Notes As String
    End Class
#End Region

End Module
