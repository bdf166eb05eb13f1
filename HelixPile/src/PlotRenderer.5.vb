' Builds and draws a filled band and an outline for a plotted curve, pushing each point out along
' one axis by its sniptoe component times scaletoe. RenderPlotDx displaces along X and
' RenderPlotDy along Y, and both also add dist on that axis to the displaced copy and the baseline
' copy alike. Each call fills its own new HelixPile.GraphicsObjectInt with two things and draws
' both: a quad strip joining the displaced points to the baseline, and a line strip running
' through the displaced points between the baseline's two ends.
Partial Module PlotRenderer
#Region "plots colors"
    Friend Sub RenderPlotDx(ByVal varx As Object, ByVal vary As Object, varz As Object, ByVal sniptoe As Object, ByVal scaletoe As Object, ByVal dist As Object, ByVal plotcolors As Object)
        ' nn is the number of curve points; the loops read varx, vary, varz and sniptoe at indices
        ' 0 through nn-1, so each must hold at least nn entries.
        Dim nn As Integer = CInt(varx.Length(0) + 1)
        Dim GraphicsObjectInt As New HelixPile.GraphicsObjectInt
        ' Vertices hold two copies of the curve at 3 floats per point: the displaced points first,
        ' then the baseline points starting at vertex nn; colors is sized to match.
        GraphicsObjectInt.colors = New Single(CInt(3 * nn * 2) - 1) {}
        GraphicsObjectInt.vertices = New Single(CInt(3 * nn * 2) - 1) {}
        ' One quad per curve segment with 4 indices each, so nn = 3 gives 2 quads and 8 indices.
        GraphicsObjectInt.indices = New Integer(CInt(4 * (nn - 1)) - 1) {}

        GraphicsObjectInt.renderingStyle = 0

        Dim i_count As Integer = 0
        For i = 0 To nn - 1
            GraphicsObjectInt.vertices(i_count) = varx(i) + scaletoe * sniptoe(i).X + dist
            GraphicsObjectInt.vertices(i_count + 1) = vary(i)
            GraphicsObjectInt.vertices(i_count + 2) = varz(i)
            i_count += 3
        Next
        For i = 0 To nn - 1
            ' Baseline vertex nn+i is shifted by dist only, so the band's width at point i is
            ' scaletoe*sniptoe(i).X.
            GraphicsObjectInt.vertices(i_count) = varx(i) + dist
            GraphicsObjectInt.vertices(i_count + 1) = vary(i)
            GraphicsObjectInt.vertices(i_count + 2) = varz(i)
            i_count += 3
        Next
        SetGraphicsIntColor(GraphicsObjectInt, nn, plotcolors)
        i_count = 0
        ' Quad i joins displaced points i and i+1 to baseline points nn+i+1 and nn+i in that
        ' winding; for nn = 3 the first quad is 0, 1, 4, 3.
        For i = 0 To nn - 2
            GraphicsObjectInt.indices(i_count) = i + 0
            GraphicsObjectInt.indices(i_count + 1) = i + 0 + 1
            GraphicsObjectInt.indices(i_count + 2) = nn + i + 0 + 1
            GraphicsObjectInt.indices(i_count + 3) = nn + i + 0
            i_count += 4
        Next

        ' The outline has nn+2 points: the baseline's first point, then all nn displaced points,
        ' then the baseline's last point, which closes the band's two ends.
        GraphicsObjectInt.Wirevertices = New Single(CInt(3 * (nn + 2)) - 1) {}
        GraphicsObjectInt.Wirecolors = New Single(CInt(3 * (nn + 2)) - 1) {}
        GraphicsObjectInt.Wireindices = New Integer(CInt(2 * (nn + 2 - 1)) - 1) {}

        i_count = 0
        GraphicsObjectInt.Wirevertices(i_count) = varx(0) + dist
        GraphicsObjectInt.Wirevertices(i_count + 1) = vary(0)
        GraphicsObjectInt.Wirevertices(i_count + 2) = varz(0)
        i_count += 3
        For i = 0 To nn - 1
            GraphicsObjectInt.Wirevertices(i_count) = varx(i) + scaletoe * sniptoe(i).X + dist
            GraphicsObjectInt.Wirevertices(i_count + 1) = vary(i)
            GraphicsObjectInt.Wirevertices(i_count + 2) = varz(i)
            i_count += 3
        Next

        ' i_count is now 3*(nn+1), the last slot after the displaced points.
        GraphicsObjectInt.Wirevertices(i_count) = varx(nn - 1) + dist
        GraphicsObjectInt.Wirevertices(i_count + 1) = vary(nn - 1)
        GraphicsObjectInt.Wirevertices(i_count + 2) = varz(nn - 1)

        i_count = 0
        ' There are nn+1 segments, each linking point i to i+1, and the last one (nn to nn+1)
        ' drops from the final displaced point to the baseline end.
        For i = 0 To nn
            GraphicsObjectInt.Wireindices(i_count) = i + 0
            GraphicsObjectInt.Wireindices(i_count + 1) = i + 0 + 1
            i_count += 2
        Next

        GraphicsObjectInt.drawWireOpacity(64.0)
        GraphicsObjectInt.drawGraphicsOpacity(64.0)
    End Sub
    ''' <summary>
    ''' Built the same way as RenderPlotDx, except that the displacement scaletoe*sniptoe(i).Y and
    ''' the dist shift go on y, while x and z pass through unchanged.
    ''' </summary>
    Friend Sub RenderPlotDy(ByVal varx As Object, ByVal vary As Object, varz As Object, ByVal sniptoe As Object, ByVal scaletoe As Object, ByVal dist As Object, ByVal plotcolors As Object)
        Dim nn As Integer = CInt(varx.Length(0) + 1)
        Dim GraphicsObjectInt As New HelixPile.GraphicsObjectInt
        GraphicsObjectInt.colors = New Single(CInt(3 * nn * 2) - 1) {}
        GraphicsObjectInt.vertices = New Single(CInt(3 * nn * 2) - 1) {}
        GraphicsObjectInt.indices = New Integer(CInt(4 * (nn - 1)) - 1) {}

        GraphicsObjectInt.renderingStyle = 0

        Dim i_count As Integer = 0
        For i = 0 To nn - 1
            GraphicsObjectInt.vertices(i_count) = varx(i)
            ' Here the Y component of sniptoe drives the displacement.
            GraphicsObjectInt.vertices(i_count + 1) = vary(i) + scaletoe * sniptoe(i).Y + dist
            GraphicsObjectInt.vertices(i_count + 2) = varz(i)
            i_count += 3
        Next
        For i = 0 To nn - 1
            GraphicsObjectInt.vertices(i_count) = varx(i)
            GraphicsObjectInt.vertices(i_count + 1) = vary(i) + dist
            GraphicsObjectInt.vertices(i_count + 2) = varz(i)
            i_count += 3
        Next
        SetGraphicsIntColor(GraphicsObjectInt, nn, plotcolors)
        i_count = 0
        For i = 0 To nn - 2
            GraphicsObjectInt.indices(i_count) = i + 0
            GraphicsObjectInt.indices(i_count + 1) = i + 0 + 1
            GraphicsObjectInt.indices(i_count + 2) = nn + i + 0 + 1
            GraphicsObjectInt.indices(i_count + 3) = nn + i + 0
            i_count += 4
        Next

        GraphicsObjectInt.Wirevertices = New Single(CInt(3 * (nn + 2)) - 1) {}
        GraphicsObjectInt.Wirecolors = New Single(CInt(3 * (nn + 2)) - 1) {}
        GraphicsObjectInt.Wireindices = New Integer(CInt(2 * (nn + 2 - 1)) - 1) {}

        i_count = 0
        GraphicsObjectInt.Wirevertices(i_count) = varx(0)
        ' The outline starts at the baseline's first point, with dist on y to match the baseline
        ' vertices.
        GraphicsObjectInt.Wirevertices(i_count + 1) = vary(0) + dist
        GraphicsObjectInt.Wirevertices(i_count + 2) = varz(0)
        i_count += 3
        For i = 0 To nn - 1
            GraphicsObjectInt.Wirevertices(i_count) = varx(i)
            GraphicsObjectInt.Wirevertices(i_count + 1) = vary(i) + scaletoe * sniptoe(i).Y + dist
            GraphicsObjectInt.Wirevertices(i_count + 2) = varz(i)
            i_count += 3
        Next

        GraphicsObjectInt.Wirevertices(i_count) = varx(nn - 1)
        GraphicsObjectInt.Wirevertices(i_count + 1) = vary(nn - 1) + dist
        GraphicsObjectInt.Wirevertices(i_count + 2) = varz(nn - 1)

        i_count = 0
        ' These are the same nn+1 segments as in RenderPlotDx, ending at the baseline's last
        ' point.
        For i = 0 To nn
            GraphicsObjectInt.Wireindices(i_count) = i + 0
            GraphicsObjectInt.Wireindices(i_count + 1) = i + 0 + 1
            i_count += 2
        Next

        GraphicsObjectInt.drawWireOpacity(64.0)
        GraphicsObjectInt.drawGraphicsOpacity(64.0)
    End Sub
#End Region

End Module
