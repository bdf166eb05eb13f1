Partial Module PileOptimizer

    ''' <summary>
    ''' Settings of the wall section optimizer: the sections that the optimizer may choose from
    ''' (shared by all design sections; an empty list lets the optimizer use the whole catalogue)
    ''' and the preferred wall widths of a design section for each wall type.
    ''' </summary>
    Public Class OptimizationSettings

        Public Shared SheetPileSections As New List(Of SheetPileTools.SheetPileSection)
        Public Shared SoldierPileSections As New List(Of SteelBeamXml.SteelBeamSection)
        Public Shared SecantPileSections As New List(Of SteelBeamXml.SteelBeamSection)

        'preferred wall widths by wall type, in the base length unit
        Private PreferredWallSizes As New Dictionary(Of Integer, List(Of Double))

        ''' <summary>
        ''' The preferred widths for the wall type, or Nothing where none is set. With InProjectUnits
        ''' the widths are given in the project's length unit (ProjectInfo.Span).
        ''' </summary>
        Public Function ReturnPrefferedWallSizeArray(ByVal WallType As Integer, ByVal InProjectUnits As Boolean, ByRef Info As ProjectInfoHelper.ProjectInfo2) As List(Of Double)
            Dim sizes As List(Of Double) = Nothing
            If Not PreferredWallSizes.TryGetValue(WallType, sizes) OrElse sizes.Count = 0 Then Return Nothing
            Dim result As New List(Of Double)(sizes)
            If InProjectUnits AndAlso Info.Span <> 0 Then
                For i As Integer = 0 To result.Count - 1
                    result(i) *= Info.Span
                Next
            End If
            Return result
        End Function

        ''' <summary>The smallest of the sizes that is at least Size; 0 where none is.</summary>
        Public Shared Function ReturnSmallestSizeThatFits(ByVal Size As Double, ByRef Sizes As List(Of Double)) As Double
            Dim best As Double = 0
            If Sizes Is Nothing Then Return 0
            For Each s As Double In Sizes
                If s >= Size AndAlso (best = 0 OrElse s < best) Then best = s
            Next
            Return best
        End Function

        ''' <summary>Copies these settings into target.</summary>
        Public Sub Copy(ByRef target As OptimizationSettings)
            If target Is Nothing Then target = New OptimizationSettings
            target.PreferredWallSizes = New Dictionary(Of Integer, List(Of Double))
            For Each kv In PreferredWallSizes
                target.PreferredWallSizes(kv.Key) = New List(Of Double)(kv.Value)
            Next
        End Sub

    End Class

End Module
