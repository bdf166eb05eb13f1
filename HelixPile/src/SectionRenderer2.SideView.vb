Partial Friend Class SectionRenderer2

    ''' <summary>
    ''' Side view of the section into the block: a strip as wide as the section's height (D),
    ''' running Length from (x, y) along +Y turned by rotation degrees, drawn only up to cutHeight
    ''' when the member is cut before its end (0 < cutHeight < Length). Its ends are cut at the
    ''' callers' angles, 90 being a square cut, as the straight members pass (90, 90).
    ''' </summary>
    Friend Sub renderWithCutsSimple(ByRef block As ObbeNia.sSimpleBlock, ByRef drawTr As SectionRenderer, x As Double, y As Double, rotation As Double, Length As Double, cutHeight As Double, ByVal layerName As String, Optional ByVal TailAngle As Double = 90, Optional ByVal HeadAngle As Double = 90)
        Dim halfW As Double = drawTr.convDXtoBig(Me.Section.D) / 2
        Dim drawnLength As Double = Length
        If cutHeight > 0 AndAlso cutHeight < Length Then drawnLength = cutHeight
        Dim tailShift As Double = halfW * Math.Tan((TailAngle - 90) * Math.PI / 180)
        Dim headShift As Double = halfW * Math.Tan((HeadAngle - 90) * Math.PI / 180)
        Dim r As Double = rotation * Math.PI / 180
        Dim ux As Double = -Math.Sin(r)
        Dim uy As Double = Math.Cos(r)
        Dim nx As Double = Math.Cos(r)
        Dim ny As Double = Math.Sin(r)
        Dim across() As Double = {-halfW, halfW, halfW, -halfW}
        Dim along() As Double = {-tailShift, tailShift, drawnLength + headShift, drawnLength - headShift}
        Dim outline As New ObbeNia.sPolylineType(layerName)
        For k As Integer = 0 To 3
            outline.addVertex(New ObbeNia.sVertexType(x + along(k) * ux + across(k) * nx, y + along(k) * uy + across(k) * ny))
        Next
        outline.closed = True
        block.addEntity(outline)
    End Sub

End Class
