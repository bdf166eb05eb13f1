Partial Module PlotRenderer

    ' The fill style of these plot strips: their cells are laid as quads (four indices each), so
    ' the mesh is drawn with GraphicsObjectInt's quad rendering.
    Private Enum MeshRenderingStyle
        MeshTraingle = GraphicsObjectInt.Quadrendering
    End Enum

    ''' <summary>
    ''' Builds a quad strip for one plot along x. One row of subresol points is pushed out by
    ''' drawWire times each drawFill(i).GetNormal, a second row stays on the plotted baseline, and
    ''' offest is added to x in both rows. Example: subresol 3 gives 6 points, 18 floats and 2
    ''' quads.
    ''' </summary>
    Friend Sub RenderPlotMx(ByVal plotX As Object, ByVal plotY As Object, ByVal plotZ As Object, ByVal drawFill As Object, ByVal drawWire As Object, ByVal offest As Object, ByVal drawcolor As Object)

        ' subresol is one more than what plotX.Count(0) returns, and both point loops read plotX,
        ' plotY and plotZ at indices 0 through subresol - 1.
        Dim subresol As Integer = plotX.Count(0) + 1


        Dim myobject As New HelixPile.GraphicsObjectInt


        ' Both rows share these arrays. Floats 0 to 3*subresol-1 hold the offset row and the rest
        ' hold the baseline row, while indices hold four entries for each of the subresol - 1
        ' quads.
        ReDim myobject.colors(3 * subresol * 2 - 1)
        ReDim myobject.vertices(3 * subresol * 2 - 1)
        ReDim myobject.indices(4 * (subresol - 1) - 1)

        myobject.renderingStyle = MeshRenderingStyle.MeshTraingle


        Dim pi = 0

        'offset extended plot
        For i = 0 To subresol - 1
            myobject.vertices(pi) = plotX(i) + drawWire * drawFill(i).GetNormal + offest
            myobject.vertices(pi + 1) = plotY(i)
            myobject.vertices(pi + 2) = plotZ(i)
            pi += 3
        Next
        For i = 0 To subresol - 1
            ' The baseline row gets only offest on x, so vertex subresol + i is the baseline
            ' partner of offset vertex i.
            myobject.vertices(pi) = plotX(i) + offest
            myobject.vertices(pi + 1) = plotY(i)
            myobject.vertices(pi + 2) = plotZ(i)
            pi += 3
        Next

        'set mesh color
        Dim incolor As Color = drawcolor
        ' incolor gives SetGraphicsIntColor a typed Color for its ByRef parameter, and that one
        ' colour is written for every vertex of both rows.
        SetGraphicsIntColor(myobject, subresol, incolor)
        drawcolor = incolor
        pi = 0

        'indice defi
        For i = 0 To subresol - 2

            ' Each quad goes i, i+1 on the offset row, then subresol+i+1, subresol+i on the
            ' baseline, so every quad keeps one winding. For subresol 3 the quads are (0,1,4,3)
            ' and (1,2,5,4).
            myobject.indices(pi) = i

            myobject.indices(pi + 1) = i + 1

            myobject.indices(pi + 2) = subresol + i + 1

            myobject.indices(pi + 3) = subresol + i

            pi += 4
        Next
        'wire frame defi
        ReDim myobject.Wirevertices(3 * (subresol + 2) - 1)
        ReDim myobject.Wirecolors(3 * (subresol + 2) - 1)
        ReDim myobject.Wireindices(2 * (subresol + 2 - 1) - 1)
        pi = 0
        ' The outline has subresol + 2 points. It starts on the baseline at the first plotted
        ' point, follows the offset curve, and ends on the baseline at the last plotted point.
        myobject.Wirevertices(pi) = plotX(0) + offest
        myobject.Wirevertices(pi + 1) = plotY(0)
        myobject.Wirevertices(pi + 2) = plotZ(0)
        pi += 3
        For i = 0 To subresol - 1
            myobject.Wirevertices(pi) = plotX(i) + drawWire * drawFill(i).GetNormal + offest
            myobject.Wirevertices(pi + 1) = plotY(i)
            myobject.Wirevertices(pi + 2) = plotZ(i)
            pi += 3
        Next
        myobject.Wirevertices(pi) = plotX(subresol - 1) + offest
        myobject.Wirevertices(pi + 1) = plotY(subresol - 1)
        myobject.Wirevertices(pi + 2) = plotZ(subresol - 1)


        ' Each pass links point i to i + 1, so subresol + 1 segments chain the whole outline. For
        ' subresol 3 these are pairs (0,1) through (3,4), which exactly fills Wireindices.
        pi = 0
        For i = 0 To subresol
            myobject.Wireindices(pi) = i
            myobject.Wireindices(pi + 1) = i + 1
            pi += 2
        Next

        ' The outline and the fill are each passed 0.5 as their opacity argument, with the wire
        ' call made first.
        myobject.drawWireOpacity(0.5)
        myobject.drawGraphicsOpacity(0.5)

    End Sub

    ''' <summary>
    ''' Same construction as RenderPlotMx, except the normal-scaled push and offest go onto the y
    ''' coordinate while x is left as plotted.
    ''' </summary>
    Friend Sub RenderPlotMy(ByVal plotX As Object, ByVal plotY As Object, ByVal plotZ As Object, ByVal drawFill As Object, ByVal drawWire As Object, ByVal offest As Object, ByVal drawcolor As Object)

        Dim subresol As Integer = plotX.Count(0) + 1


        Dim myobject As New HelixPile.GraphicsObjectInt


        ReDim myobject.colors(3 * subresol * 2 - 1)
        ReDim myobject.vertices(3 * subresol * 2 - 1)
        ReDim myobject.indices(4 * (subresol - 1) - 1)

        myobject.renderingStyle = MeshRenderingStyle.MeshTraingle


        Dim pi = 0

        'offset extended plot
        For i = 0 To subresol - 1
            myobject.vertices(pi) = plotX(i)
            myobject.vertices(pi + 1) = plotY(i) + drawWire * drawFill(i).GetNormal + offest
            myobject.vertices(pi + 2) = plotZ(i)
            pi += 3
        Next
        For i = 0 To subresol - 1
            myobject.vertices(pi) = plotX(i)
            myobject.vertices(pi + 1) = plotY(i) + offest
            myobject.vertices(pi + 2) = plotZ(i)
            pi += 3
        Next

        'set mesh color
        Dim incolor As Color = drawcolor
        SetGraphicsIntColor(myobject, subresol, incolor)
        drawcolor = incolor
        pi = 0

        'indice defi
        For i = 0 To subresol - 2

            myobject.indices(pi) = i

            myobject.indices(pi + 1) = i + 1

            myobject.indices(pi + 2) = subresol + i + 1

            myobject.indices(pi + 3) = subresol + i

            pi += 4
        Next
        'wire frame defi
        ReDim myobject.Wirevertices(3 * (subresol + 2) - 1)
        ReDim myobject.Wirecolors(3 * (subresol + 2) - 1)
        ReDim myobject.Wireindices(2 * (subresol + 2 - 1) - 1)
        pi = 0
        myobject.Wirevertices(pi) = plotX(0)
        ' The outline's baseline end points take offest on y here, matching the baseline row of
        ' the fill.
        myobject.Wirevertices(pi + 1) = plotY(0) + offest
        myobject.Wirevertices(pi + 2) = plotZ(0)
        pi += 3
        For i = 0 To subresol - 1
            myobject.Wirevertices(pi) = plotX(i)
            myobject.Wirevertices(pi + 1) = plotY(i) + drawWire * drawFill(i).GetNormal + offest
            myobject.Wirevertices(pi + 2) = plotZ(i)
            pi += 3
        Next
        myobject.Wirevertices(pi) = plotX(subresol - 1)
        myobject.Wirevertices(pi + 1) = plotY(subresol - 1) + offest
        myobject.Wirevertices(pi + 2) = plotZ(subresol - 1)


        pi = 0
        For i = 0 To subresol
            myobject.Wireindices(pi) = i
            myobject.Wireindices(pi + 1) = i + 1
            pi += 2
        Next

        myobject.drawWireOpacity(0.5)
        myobject.drawGraphicsOpacity(0.5)

    End Sub

End Module
