' Builds and draws a filled band with an outline for a set of sampled points, pushing each point
' away from its base position by scale times the norm of its value plus an offset. RenderPlotMxCap
' pushes along x and RenderPlotMyCap along y, and the z coordinate is kept as given. Each routine
' fills its own HelixPile.GraphicsObjectInt: vertex, colour and index arrays for the band, wire
' arrays for the outline, then the two opacity draw calls.
Partial Module PlotRenderer
    Friend Sub RenderPlotMxCap(xCoords, yCoords, zCoords, values, scale, offset, plotColor)
        ' The sample count is one more than xCoords.count(0), and exactly that many entries are
        ' read from each coordinate array and from values.
        Dim plotLength As Integer = xCoords.count(0) + 1
        Dim unitPlane As New HelixPile.GraphicsObjectInt
        ' Two rows of plotLength vertices with three components each, so plotLength = 3 gives 18
        ' slots.
        ReDim unitPlane.colors(3 * plotLength * 2 - 1)
        ReDim unitPlane.vertices(3 * plotLength * 2 - 1)
        ReDim unitPlane.indices(6 * (plotLength - 1) - 1)
        unitPlane.renderingStyle = 0
        Dim count As Integer = 0
        ' The first row holds the pushed-out edge points at vertex numbers 0 to plotLength-1.
        For i = 0 To plotLength - 1
            unitPlane.vertices(count) = xCoords(i) + scale * values(i).norm + offset
            unitPlane.vertices(count + 1) = yCoords(i) + BinaryResources.GetDouble(241)
            unitPlane.vertices(count + 2) = zCoords(i)
            count += 3
        Next
        ' The second row holds the base points at vertex numbers plotLength to 2*plotLength-1; the
        ' index loop below relies on this order.
        For i = 0 To plotLength - 1
            unitPlane.vertices(count) = xCoords(i) + offset
            unitPlane.vertices(count + 1) = yCoords(i) + BinaryResources.GetDouble(241)
            unitPlane.vertices(count + 2) = zCoords(i)
            count += 3
        Next
        Dim col As Color = plotColor
        SetGraphicsIntColor(unitPlane, plotLength, col)
        plotColor = col
        count = 0
        ' Each quad joins sample i and i+1 across both rows. With plotLength = 3 this gives
        ' 0,1,4,3 and 1,2,5,4, each written into its own six-slot stride.
        For i = 0 To plotLength - 2
            unitPlane.indices(count) = i
            unitPlane.indices(count + 1) = i + 1
            unitPlane.indices(count + 2) = plotLength + i + 1
            unitPlane.indices(count + 3) = plotLength + i
            count += 6
        Next


        'Wire
        ReDim unitPlane.Wirevertices(3 * (plotLength + 2) - 1)
        ReDim unitPlane.Wirecolors(3 * (plotLength + 2) - 1)
        ReDim unitPlane.Wireindices(2 * (plotLength + 2 - 1) - 1)
        count = 0


        ' The outline starts at the first base point, without the y shift used for the fill, so it
        ' can close the curve back to the baseline.
        unitPlane.Wirevertices(count) = xCoords(0) + offset
        unitPlane.Wirevertices(count + 1) = yCoords(0)
        unitPlane.Wirevertices(count + 2) = zCoords(0)
        count += 3


        ' Outline vertices 1 to plotLength follow the pushed-out edge.
        For i = 0 To plotLength - 1
            unitPlane.Wirevertices(count) = xCoords(i) + scale * values(i).norm + offset
            unitPlane.Wirevertices(count + 1) = yCoords(i)
            unitPlane.Wirevertices(count + 2) = zCoords(i)
            count += 3
        Next
        ' The last outline vertex returns to the final base point, giving plotLength+2 vertices in
        ' all.
        unitPlane.Wirevertices(count) = xCoords(plotLength - 1) + offset
        unitPlane.Wirevertices(count + 1) = yCoords(plotLength - 1)
        unitPlane.Wirevertices(count + 2) = zCoords(plotLength - 1)
        count = 0

        ' Joins vertex i to i+1 for i = 0 to plotLength, so plotLength = 3 gives segments 0-1
        ' through 3-4 over the five outline vertices.
        For i = 0 To plotLength
            unitPlane.Wireindices(count) = i
            unitPlane.Wireindices(count + 1) = i + 1
            count += 2
        Next

        ' Wire and fill are drawn with the same opacity value.
        unitPlane.drawWireOpacity(BinaryResources.GetDouble(17))
        unitPlane.drawGraphicsOpacity(BinaryResources.GetDouble(17))


    End Sub
    ''' <summary>
    ''' Same construction as RenderPlotMxCap, with the push applied to y and the fill rows moved in
    ''' x by the same resource constant.
    ''' </summary>
    Friend Sub RenderPlotMyCap(xCoords, yCoords, zCoords, values, scale, offset, plotColor)
        Dim plotLength As Integer = xCoords.count(0) + 1
        Dim unitPlane As New HelixPile.GraphicsObjectInt
        ReDim unitPlane.colors(3 * plotLength * 2 - 1)
        ReDim unitPlane.vertices(3 * plotLength * 2 - 1)
        ReDim unitPlane.indices(6 * (plotLength - 1) - 1)
        unitPlane.renderingStyle = 0
        Dim count As Integer = 0
        For i = 0 To plotLength - 1
            ' This x shift applies only to the fill vertices; the outline below uses the unshifted
            ' x.
            unitPlane.vertices(count) = xCoords(i) - BinaryResources.GetDouble(241)
            unitPlane.vertices(count + 1) = yCoords(i) + scale * values(i).norm + offset
            unitPlane.vertices(count + 2) = zCoords(i)
            count += 3
        Next
        For i = 0 To plotLength - 1
            unitPlane.vertices(count) = xCoords(i) - BinaryResources.GetDouble(241)
            unitPlane.vertices(count + 1) = yCoords(i) + offset
            unitPlane.vertices(count + 2) = zCoords(i)
            count += 3
        Next
        Dim col As Color = plotColor
        SetGraphicsIntColor(unitPlane, plotLength, col)
        plotColor = col
        count = 0
        For i = 0 To plotLength - 2
            unitPlane.indices(count) = i
            unitPlane.indices(count + 1) = i + 1
            unitPlane.indices(count + 2) = plotLength + i + 1
            unitPlane.indices(count + 3) = plotLength + i
            count += 6
        Next


        'Wire
        ReDim unitPlane.Wirevertices(3 * (plotLength + 2) - 1)
        ReDim unitPlane.Wirecolors(3 * (plotLength + 2) - 1)
        ReDim unitPlane.Wireindices(2 * (plotLength + 2 - 1) - 1)
        count = 0


        ' The outline's end vertices sit on the base line, which is moved by the offset in y.
        unitPlane.Wirevertices(count) = xCoords(0)
        unitPlane.Wirevertices(count + 1) = yCoords(0) + offset
        unitPlane.Wirevertices(count + 2) = zCoords(0)
        count += 3


        For i = 0 To plotLength - 1
            unitPlane.Wirevertices(count) = xCoords(i)
            unitPlane.Wirevertices(count + 1) = yCoords(i) + scale * values(i).norm + offset
            unitPlane.Wirevertices(count + 2) = zCoords(i)
            count += 3
        Next
        unitPlane.Wirevertices(count) = xCoords(plotLength - 1)
        unitPlane.Wirevertices(count + 1) = yCoords(plotLength - 1) + offset
        unitPlane.Wirevertices(count + 2) = zCoords(plotLength - 1)
        count = 0

        For i = 0 To plotLength
            unitPlane.Wireindices(count) = i
            unitPlane.Wireindices(count + 1) = i + 1
            count += 2
        Next

        unitPlane.drawWireOpacity(BinaryResources.GetDouble(17))
        unitPlane.drawGraphicsOpacity(BinaryResources.GetDouble(17))


    End Sub


End Module
