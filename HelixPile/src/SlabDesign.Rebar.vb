Partial Module SlabDesign
    Partial Public Structure Rebar
        ''' <summary>An empty catalogue entry of the given standard (BarSegment's default bar).</summary>
        Public Sub New(ByVal barStandard As Integer)
            Name = ""
            Standard = barStandard
        End Sub
    End Structure
End Module
