' Builds a textured 3D slab from the plot's mesh and hands it to a GraphicsObjectInt for drawing.
' Each node is emitted twice, once at the caller's top height and once at a fixed resource height,
' so the vertex buffer holds all top copies followed by all bottom copies. Per-node texture
' coordinates come from the result series chosen by UnitConversions.ActiveLayer, mapped by
' ColorMath onto a colour bar position. Each quad then adds a block of face indices and a block of
' wire indices that refer to both copies, and the wire pass is drawn before the textured pass.
Partial Module DeformationPlotHelpers
    Partial Public Class DeformationPlot

        ''' <summary>
        ''' Fills every buffer of a new graphics object from Nodes, Quads and the active result
        ''' series, then draws it; topZ becomes the height of every upper node copy.
        ''' </summary>
        Public Sub draw3d(ByVal topZ As Double, ByRef auxValue As Double)
            ' A new object is built on each call, so nothing from a previous draw carries over
            ' into these buffers.
            Dim gfx As New HelixPile.GraphicsObjectInt
            ' VB array bounds are upper indices, so each size is a per-node stride times
            ' Nodes.Count minus a resource offset; the position and wire-position arrays must hold
            ' both node copies written below, or the second vertex loop runs past the end.
            gfx.vertices = New Single(BinaryResources.GetInt(17) * Nodes.Count - BinaryResources.GetInt(0)) {}
            gfx.Wirevertices = New Single(BinaryResources.GetInt(17) * Nodes.Count - BinaryResources.GetInt(0)) {}
            gfx.colors = New Single(BinaryResources.GetInt(17) * Nodes.Count - BinaryResources.GetInt(0)) {}
            ' Texture coordinates use their own per-node stride, separate from the position and
            ' colour arrays.
            gfx.texcoords = New Single(BinaryResources.GetInt(15) * Nodes.Count - BinaryResources.GetInt(0)) {}
            gfx.Wirecolors = New Single(BinaryResources.GetInt(17) * Nodes.Count - BinaryResources.GetInt(0)) {}
            ' Both index arrays are sized per quad rather than per node, using the same per-quad
            ' stride that the index loops add after each quad.
            gfx.indices = New Integer(BinaryResources.GetInt(70) * Quads.Count - BinaryResources.GetInt(0)) {}
            gfx.Wireindices = New Integer(BinaryResources.GetInt(70) * Quads.Count - BinaryResources.GetInt(0)) {}
            ' idx is a shared write cursor into the position arrays; it is not reset between the
            ' two vertex loops, which is what places the bottom copies directly after the top
            ' copies.
            Dim idx As Integer = BinaryResources.GetInt(1)
            Dim texIdx As Integer
            ' Walks every node from the resource start index to the last, writing x, y and topZ
            ' into the same slots of both the solid and the wire position arrays, so the two
            ' arrays stay identical.
            For i As Integer = BinaryResources.GetInt(1) To Nodes.Count - BinaryResources.GetInt(0)
                gfx.vertices(idx) = Nodes(i).x
                gfx.vertices(idx + BinaryResources.GetInt(0)) = Nodes(i).y
                ' topZ is a Double and is narrowed to Single when stored.
                gfx.vertices(idx + BinaryResources.GetInt(3)) = topZ
                gfx.Wirevertices(idx) = Nodes(i).x
                gfx.Wirevertices(idx + BinaryResources.GetInt(0)) = Nodes(i).y
                gfx.Wirevertices(idx + BinaryResources.GetInt(3)) = topZ
                ' Advances by one vertex stride; the colour loops use the same step, which keeps
                ' each node's position and colour slots aligned.
                idx += BinaryResources.GetInt(2)
            Next i
            ' Second copy of every node, same x and y but a fixed resource height; because idx
            ' continues from the first loop, each bottom copy sits Nodes.Count vertices after its
            ' top copy, which the index loops rely on.
            For i As Integer = BinaryResources.GetInt(1) To Nodes.Count - BinaryResources.GetInt(0)
                gfx.vertices(idx) = Nodes(i).x
                gfx.vertices(idx + BinaryResources.GetInt(0)) = Nodes(i).y
                gfx.vertices(idx + BinaryResources.GetInt(3)) = BinaryResources.GetFloat(20)
                gfx.Wirevertices(idx) = Nodes(i).x
                gfx.Wirevertices(idx + BinaryResources.GetInt(0)) = Nodes(i).y
                gfx.Wirevertices(idx + BinaryResources.GetInt(3)) = BinaryResources.GetFloat(20)
                idx += BinaryResources.GetInt(2)
            Next i
            ' Both cursors restart so the colour and texture pass lines up slot for slot with the
            ' vertex pass, top copies first.
            idx = BinaryResources.GetInt(1)
            texIdx = BinaryResources.GetInt(1)
            ' Computes a colour bar position for each top-layer node from whichever series
            ' ActiveLayer selects, using that series' own min and max so all nodes share one
            ' scale.
            For i As Integer = BinaryResources.GetInt(1) To Nodes.Count - BinaryResources.GetInt(0)
                Dim col As Color
                Dim tex As Double
                ' Each branch pairs one per-node array with its min and max fields; adding a layer
                ' means adding a branch here and the identical branch in the next loop, or the two
                ' copies of a node get different shades.
                If UnitConversions.ActiveLayer = BinaryResources.GetInt(0) Then
                    col = CType(ColorMath.getColor(Dx(i), DxMin, Dxmax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(Dx(i), DxMin, Dxmax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(3) Then
                    col = CType(ColorMath.getColor(Dy(i), DyMin, Dymax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(Dy(i), DyMin, Dymax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(2) Then
                    ' The vertical series passes the other resource flag as the last argument to
                    ' both ColorMath calls, unlike the remaining branches.
                    col = CType(ColorMath.getColor(Dz(i), AgMin, AgMax, BinaryResources.GetInt(0) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(Dz(i), AgMin, AgMax, BinaryResources.GetInt(0) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(15) Then
                    col = CType(ColorMath.getColor(ContourSeries1(i), ArMin, ArMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries1(i), ArMin, ArMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(16) Then
                    col = CType(ColorMath.getColor(Capacity(i), AsMin, AsMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(Capacity(i), AsMin, AsMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(17) Then
                    col = CType(ColorMath.getColor(ContourSeries3(i), AoMin, AoMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries3(i), AoMin, AoMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(18) Then
                    col = CType(ColorMath.getColor(ContourSeries4(i), ApMin, ApMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries4(i), ApMin, ApMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(19) Then
                    col = CType(ColorMath.getColor(ContourSeries5(i), AkMin, AkMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries5(i), AkMin, AkMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(20) Then
                    col = CType(ColorMath.getColor(ContourSeries6(i), AhMin, AhMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries6(i), AhMin, AhMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(21) Then
                    col = CType(ColorMath.getColor(ContourSeries7(i), AiMin, AiMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries7(i), AiMin, AiMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(22) Then
                    col = CType(ColorMath.getColor(ContourSeries8(i), AjMin, AjMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries8(i), AjMin, AjMax, BinaryResources.GetInt(1) <> 0))
                Else
                    ' An ActiveLayer value matching no branch gets a fixed texture position and
                    ' light gray, so the slab is still drawn with a uniform shade.
                    tex = BinaryResources.GetDouble(8)
                    col = Drawing.Color.LightGray
                End If
                ' Every colour channel receives the same resource value for every node, so the
                ' per-node shading is carried only by the texture coordinate written below.
                gfx.colors(idx) = BinaryResources.GetFloat(0)
                gfx.colors(idx + BinaryResources.GetInt(0)) = BinaryResources.GetFloat(0)
                gfx.colors(idx + BinaryResources.GetInt(3)) = BinaryResources.GetFloat(0)
                ' Clamps the bar position between two resource bounds: a value below the lower
                ' bound is raised to it and one above the upper bound is lowered to it, provided
                ' the lower bound does not exceed the upper. The Double result is narrowed to
                ' Single.
                gfx.texcoords(texIdx) = Math.Min(Math.Max(tex, BinaryResources.GetDouble(241)), BinaryResources.GetDouble(478))
                ' The second texture component is the same constant for every node, so sampling
                ' varies along one axis of the texture only.
                gfx.texcoords(texIdx + BinaryResources.GetInt(0)) = BinaryResources.GetFloat(0)
                idx += BinaryResources.GetInt(2)
                ' texIdx advances by its own stride, independent of the vertex cursor.
                texIdx += BinaryResources.GetInt(3)
            Next i
            ' Repeats the same selection for the bottom copies; idx and texIdx carry on from the
            ' previous loop, so each bottom node gets the same texture position as its top copy
            ' and shading does not change vertically along a side face.
            For i As Integer = BinaryResources.GetInt(1) To Nodes.Count - BinaryResources.GetInt(0)
                Dim tex As Double
                Dim col As Color
                If UnitConversions.ActiveLayer = BinaryResources.GetInt(0) Then
                    col = CType(ColorMath.getColor(Dx(i), DxMin, Dxmax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(Dx(i), DxMin, Dxmax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(3) Then
                    col = CType(ColorMath.getColor(Dy(i), DyMin, Dymax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(Dy(i), DyMin, Dymax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(2) Then
                    col = CType(ColorMath.getColor(Dz(i), AgMin, AgMax, BinaryResources.GetInt(0) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(Dz(i), AgMin, AgMax, BinaryResources.GetInt(0) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(15) Then
                    col = CType(ColorMath.getColor(ContourSeries1(i), ArMin, ArMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries1(i), ArMin, ArMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(16) Then
                    col = CType(ColorMath.getColor(Capacity(i), AsMin, AsMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(Capacity(i), AsMin, AsMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(17) Then
                    col = CType(ColorMath.getColor(ContourSeries3(i), AoMin, AoMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries3(i), AoMin, AoMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(18) Then
                    col = CType(ColorMath.getColor(ContourSeries4(i), ApMin, ApMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries4(i), ApMin, ApMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(19) Then
                    col = CType(ColorMath.getColor(ContourSeries5(i), AkMin, AkMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries5(i), AkMin, AkMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(20) Then
                    col = CType(ColorMath.getColor(ContourSeries6(i), AhMin, AhMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries6(i), AhMin, AhMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(21) Then
                    col = CType(ColorMath.getColor(ContourSeries7(i), AiMin, AiMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries7(i), AiMin, AiMax, BinaryResources.GetInt(1) <> 0))
                ElseIf UnitConversions.ActiveLayer = BinaryResources.GetInt(22) Then
                    col = CType(ColorMath.getColor(ContourSeries8(i), AjMin, AjMax, BinaryResources.GetInt(1) <> 0), Color)
                    tex = CDbl(ColorMath.getColorBarPosition(ContourSeries8(i), AjMin, AjMax, BinaryResources.GetInt(1) <> 0))
                Else
                    tex = BinaryResources.GetDouble(8)
                    col = Drawing.Color.LightGray
                End If
                gfx.colors(idx) = BinaryResources.GetFloat(0)
                gfx.colors(idx + BinaryResources.GetInt(0)) = BinaryResources.GetFloat(0)
                gfx.colors(idx + BinaryResources.GetInt(3)) = BinaryResources.GetFloat(0)
                gfx.texcoords(texIdx) = Math.Min(Math.Max(tex, BinaryResources.GetDouble(241)), BinaryResources.GetDouble(478))
                gfx.texcoords(texIdx + BinaryResources.GetInt(0)) = BinaryResources.GetFloat(0)
                idx += BinaryResources.GetInt(2)
                texIdx += BinaryResources.GetInt(3)
            Next i
            ' Resets the cursor for the face index buffer, which is laid out as one fixed-size
            ' block per quad.
            idx = BinaryResources.GetInt(1)
            ' A node id less the resource offset addresses the top copy, and Nodes.Count plus that
            ' value addresses the bottom copy; this relies on each node's id, less the offset,
            ' matching its position in Nodes.
            For i As Integer = BinaryResources.GetInt(1) To Quads.Count - BinaryResources.GetInt(0)
                ' The block opens with the top face in i, j, k, l order.
                gfx.indices(idx) = Quads(i).Nodei.id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(0)) = Quads(i).[nodej].id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(3)) = Quads(i).nodek.id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(2)) = Quads(i).nodel.id - BinaryResources.GetInt(0)
                ' Then the bottom face, the same four nodes shifted by Nodes.Count into the lower
                ' copy.
                gfx.indices(idx + BinaryResources.GetInt(15)) = Nodes.Count + Quads(i).Nodei.id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(16)) = Nodes.Count + Quads(i).[nodej].id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(17)) = Nodes.Count + Quads(i).nodek.id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(18)) = Nodes.Count + Quads(i).nodel.id - BinaryResources.GetInt(0)
                ' Then one side face per quad edge, starting with i-j: two top corners followed by
                ' the matching bottom corners in reverse, which keeps the four corners in a loop
                ' around the face.
                gfx.indices(idx + BinaryResources.GetInt(19)) = Quads(i).Nodei.id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(20)) = Quads(i).[nodej].id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(21)) = Nodes.Count + Quads(i).[nodej].id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(22)) = Nodes.Count + Quads(i).Nodei.id - BinaryResources.GetInt(0)
                ' Side face on edge j-k.
                gfx.indices(idx + BinaryResources.GetInt(23)) = Quads(i).[nodej].id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(24)) = Quads(i).nodek.id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(25)) = Nodes.Count + Quads(i).nodek.id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(26)) = Nodes.Count + Quads(i).[nodej].id - BinaryResources.GetInt(0)
                ' Side face on edge k-l.
                gfx.indices(idx + BinaryResources.GetInt(27)) = Quads(i).nodek.id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(28)) = Quads(i).nodel.id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(14)) = Nodes.Count + Quads(i).nodel.id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(66)) = Nodes.Count + Quads(i).nodek.id - BinaryResources.GetInt(0)
                ' Side face on edge l-i, closing the ring of sides; its slots use different
                ' resource offsets from the earlier ones and must stay inside the block's stride.
                gfx.indices(idx + BinaryResources.GetInt(42)) = Quads(i).nodel.id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(67)) = Quads(i).Nodei.id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(68)) = Nodes.Count + Quads(i).Nodei.id - BinaryResources.GetInt(0)
                gfx.indices(idx + BinaryResources.GetInt(69)) = Nodes.Count + Quads(i).nodel.id - BinaryResources.GetInt(0)
                ' Moves to the next quad's block; this step must match the per-quad stride used
                ' when sizing the index arrays.
                idx += BinaryResources.GetInt(70)
            Next i
            ' The wire buffer has its own cursor and the same per-quad block layout.
            idx = BinaryResources.GetInt(1)
            For i As Integer = BinaryResources.GetInt(1) To Quads.Count - BinaryResources.GetInt(0)
                ' Each wire block is a list of node pairs, one pair per line segment, starting
                ' with the four edges of the top face: i-j, j-k, k-l, l-i.
                gfx.Wireindices(idx) = Quads(i).Nodei.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(0)) = Quads(i).[nodej].id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(3)) = Quads(i).[nodej].id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(2)) = Quads(i).nodek.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(15)) = Quads(i).nodek.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(16)) = Quads(i).nodel.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(17)) = Quads(i).nodel.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(18)) = Quads(i).Nodei.id - BinaryResources.GetInt(0)
                ' Then the same four edges on the bottom copy.
                gfx.Wireindices(idx + BinaryResources.GetInt(19)) = Nodes.Count + Quads(i).Nodei.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(20)) = Nodes.Count + Quads(i).[nodej].id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(21)) = Nodes.Count + Quads(i).[nodej].id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(22)) = Nodes.Count + Quads(i).nodek.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(23)) = Nodes.Count + Quads(i).nodek.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(24)) = Nodes.Count + Quads(i).nodel.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(25)) = Nodes.Count + Quads(i).nodel.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(26)) = Nodes.Count + Quads(i).Nodei.id - BinaryResources.GetInt(0)
                ' Then four vertical segments, each joining a corner's top copy to its bottom
                ' copy.
                gfx.Wireindices(idx + BinaryResources.GetInt(27)) = Quads(i).Nodei.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(28)) = Nodes.Count + Quads(i).Nodei.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(14)) = Quads(i).[nodej].id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(66)) = Nodes.Count + Quads(i).[nodej].id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(42)) = Quads(i).nodek.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(67)) = Nodes.Count + Quads(i).nodek.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(68)) = Quads(i).nodel.id - BinaryResources.GetInt(0)
                gfx.Wireindices(idx + BinaryResources.GetInt(69)) = Nodes.Count + Quads(i).nodel.id - BinaryResources.GetInt(0)
                ' Same per-quad step as the face indices.
                idx += BinaryResources.GetInt(70)
            Next i
            ' Wire lines are drawn first, then the textured faces.
            gfx.drawWire()
            ' Draws the solid faces using the texture coordinates built above.
            gfx.drawGraphicsTexture(BinaryResources.GetInt(0))
        End Sub

    End Class
End Module
