''' <summary>
''' Keeps one shared list of entries, each holding a concrete flag, three section objects and a
''' weight.
''' </summary>
Module EdgeRegistry

    Public Entries As New List(Of FieldEntry)

    Public Class FieldEntry
        Public IsConcrete As Boolean
        Public Bounds As SectionModule.ConcreteSection
        Public Shape As SectionAnalysis.SectionState
        Public Style As SteelBeamXml.SteelBeamSection
        Public Weight As Double
    End Class

End Module
