' Builds and draws a 3D view of a deformed plan mesh as a prism. Each node is emitted twice, once
' at a base level and once at a second level, and both copies are shifted by the scaled
' displacements Dx, Dy and Dz. A shared vertex counter walks the coordinate arrays while a second
' counter walks the texture coordinates. Index arrays then stitch each quad into bottom, top and
' four side faces, plus a matching set of line pairs for the wireframe. The layer number in
' UnitConversions picks which nodal series sets each vertex's colour-bar texture coordinate, and
' the finished object draws the wireframe first and the textured solid second.
Partial Module DeformationPlotHelpers
    Partial Public Class DeformationPlot

        '3d plotter section start

        Public Sub draw3dDeform(ByVal baseLevel As Double, ByRef factor As Double, ByRef scale As Double)

            ' One GraphicsObjectInt holds both the solid and the wireframe data, and it is created
            ' new on each call, so nothing from an earlier draw carries over.
            Dim go As New GraphicsObjectInt

            ' Each node appears in two layers of three coordinates, hence 6 entries per node; for
            ' 10 nodes that is 60 floats, with the upper layer starting at entry 30.
            go.vertices = New Single(6 * Nodes.Count - 1) {}
            go.Wirevertices = New Single(6 * Nodes.Count - 1) {}
            go.colors = New Single(6 * Nodes.Count - 1) {}
            ' Texture coordinates take two entries per vertex over the same two layers, so 4 per
            ' node.
            go.texcoords = New Single(4 * Nodes.Count - 1) {}
            go.Wirecolors = New Single(6 * Nodes.Count - 1) {}
            ' Each quad yields 24 solid indices: 4 for the bottom face, 4 for the top face and 4
            ' for each of the four sides. The wire array also takes 24, as twelve edges of two
            ' endpoints each.
            go.indices = New Integer(24 * Quads.Count - 1) {}
            go.Wireindices = New Integer(24 * Quads.Count - 1) {}
            ' vc advances by 3 per vertex and is not reset between the two node loops, so the
            ' second loop fills the upper half of the arrays.
            Dim vc As Integer = 0

            'bottom nodes
            For n As Integer = 0 To Nodes.Count - 1

                ' A position is the undeformed node coordinate plus the displacement times scale;
                ' with x = 2, Dx = 0.01 and scale = 100 the plotted x is 3. Dx, Dy and Dz are read
                ' by list position n, so they need at least Nodes.Count entries in the same order
                ' as Nodes.
                go.vertices(vc) = Nodes.Item(n).x + scale * Dx(n)
                go.vertices(vc + 1) = Nodes.Item(n).y + scale * Dy(n)
                go.vertices(vc + 2) = baseLevel + scale * Dz(n)

                'plot the same way but for wireframes
                go.Wirevertices(vc) = Nodes.Item(n).x + scale * Dx(n)
                go.Wirevertices(vc + 1) = Nodes.Item(n).y + scale * Dy(n)
                go.Wirevertices(vc + 2) = baseLevel + scale * Dz(n)

                vc += 3
            Next

            'top nodes

            For n As Integer = 0 To Nodes.Count - 1

                go.vertices(vc) = Nodes.Item(n).x + scale * Dx(n)
                go.vertices(vc + 1) = Nodes.Item(n).y + scale * Dy(n)
                ' The upper layer takes its height from BinaryResources.GetDouble(8) rather than
                ' from baseLevel, but it adds the same scaled vertical displacement, so both
                ' copies of a node move together.
                go.vertices(vc + 2) = BinaryResources.GetDouble(8) + scale * Dz(n)

                'plot the same way but for wireframes
                go.Wirevertices(vc) = Nodes.Item(n).x + scale * Dx(n)
                go.Wirevertices(vc + 1) = Nodes.Item(n).y + scale * Dy(n)
                go.Wirevertices(vc + 2) = BinaryResources.GetDouble(8) + scale * Dz(n)

                vc += 3
            Next
            'make colors for the mesh
            vc = 0
            Dim vc2 As Integer = 0
            Dim cpos As Double
            ' For each node the layer number chooses which series and which min/max pair feed the
            ' colour-bar position. Layers 1 to 11 map in turn to Dx, Dy, Dz, ContourSeries1,
            ' Capacity, and ContourSeries3 to ContourSeries8.
            For n As Integer = 0 To Nodes.Count - 1
                'plot values for meshes and set texcoords:
                If UnitConversions.ActiveLayer = 1 Then
                    'x
                    Dim gd As Drawing.Color = ColorMath.getColor(Dx(n), DxMin, Dxmax, False)
                    cpos = ColorMath.getColorBarPosition(Dx(n), DxMin, Dxmax, False)
                ElseIf UnitConversions.ActiveLayer = 2 Then
                    'y
                    Dim gd As Drawing.Color = ColorMath.getColor(Dy(n), DyMin, Dymax, False)
                    cpos = ColorMath.getColorBarPosition(Dy(n), DyMin, Dymax, False)
                ElseIf UnitConversions.ActiveLayer = 3 Then
                    'z
                    Dim gd As Drawing.Color = ColorMath.getColor(Dz(n), AgMin, AgMax, True)
                    ' Only the vertical-displacement layer passes True as the last argument to the
                    ' colour helpers; every other branch passes False.
                    cpos = ColorMath.getColorBarPosition(Dz(n), AgMin, AgMax, True)
                ElseIf UnitConversions.ActiveLayer = 4 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries1(n), ArMin, ArMax, False)
                    cpos = ColorMath.getColorBarPosition(ContourSeries1(n), ArMin, ArMax, False)
                ElseIf UnitConversions.ActiveLayer = 5 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(Capacity(n), AsMin, AsMax, False)
                    cpos = ColorMath.getColorBarPosition(Capacity(n), AsMin, AsMax, False)
                ElseIf UnitConversions.ActiveLayer = 6 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries3(n), AoMin, AoMax, False)
                    cpos = ColorMath.getColorBarPosition(ContourSeries3(n), AoMin, AoMax, False)
                ElseIf UnitConversions.ActiveLayer = 7 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries4(n), ApMin, ApMax, False)
                    cpos = ColorMath.getColorBarPosition(ContourSeries4(n), ApMin, ApMax, False)
                ElseIf UnitConversions.ActiveLayer = 8 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries5(n), AkMin, AkMax, False)
                    cpos = ColorMath.getColorBarPosition(ContourSeries5(n), AkMin, AkMax, False)
                ElseIf UnitConversions.ActiveLayer = 9 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries6(n), AhMin, AhMax, False)
                    cpos = ColorMath.getColorBarPosition(ContourSeries6(n), AhMin, AhMax, False)
                ElseIf UnitConversions.ActiveLayer = 10 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries7(n), AiMin, AiMax, False)
                    cpos = ColorMath.getColorBarPosition(ContourSeries7(n), AiMin, AiMax, False)
                ElseIf UnitConversions.ActiveLayer = 11 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries8(n), AjMin, AjMax, False)
                    cpos = ColorMath.getColorBarPosition(ContourSeries8(n), AjMin, AjMax, False)
                Else
                    ' Any layer number outside 1 to 11 falls back to a fixed bar position from
                    ' BinaryResources.GetDouble(8).
                    cpos = BinaryResources.GetDouble(8)

                    Dim gd As Drawing.Color = Drawing.Color.LightGray
                End If
                'bottom
                go.colors(vc) = BinaryResources.GetFloat(0)
                go.colors(vc + 1) = BinaryResources.GetFloat(0)
                go.colors(vc + 2) = BinaryResources.GetFloat(0)
                ' The bar position is raised to at least GetDouble(241) with Math.Max and then
                ' capped at GetDouble(478) with Math.Min, which keeps the first texture coordinate
                ' inside that range. The second coordinate is fixed.
                go.texcoords(vc2) = Math.Min(Math.Max(cpos, BinaryResources.GetDouble(241)), BinaryResources.GetDouble(478))
                go.texcoords(vc2 + 1) = BinaryResources.GetFloat(0)

                vc += 3
                vc2 += 2
            Next
            ' The second pass repeats the same calculation for the upper copies, so a node's
            ' bottom and top vertices share one texture coordinate and the colour does not change
            ' along a vertical edge.
            For n As Integer = 0 To Nodes.Count - 1
                'plot values for meshes and set texcoords:
                If UnitConversions.ActiveLayer = 1 Then
                    'x
                    Dim gd As Drawing.Color = ColorMath.getColor(Dx(n), DxMin, Dxmax, False)

                    cpos = ColorMath.getColorBarPosition(Dx(n), DxMin, Dxmax, False)

                ElseIf UnitConversions.ActiveLayer = 2 Then
                    'y
                    Dim gd As Drawing.Color = ColorMath.getColor(Dy(n), DyMin, Dymax, False)

                    cpos = ColorMath.getColorBarPosition(Dy(n), DyMin, Dymax, False)
                ElseIf UnitConversions.ActiveLayer = 3 Then
                    'z
                    Dim gd As Drawing.Color = ColorMath.getColor(Dz(n), AgMin, AgMax, True)
                    cpos = ColorMath.getColorBarPosition(Dz(n), AgMin, AgMax, True)

                ElseIf UnitConversions.ActiveLayer = 4 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries1(n), ArMin, ArMax, False)
                    cpos = ColorMath.getColorBarPosition(ContourSeries1(n), ArMin, ArMax, False)
                ElseIf UnitConversions.ActiveLayer = 5 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(Capacity(n), AsMin, AsMax, False)
                    cpos = ColorMath.getColorBarPosition(Capacity(n), AsMin, AsMax, False)
                ElseIf UnitConversions.ActiveLayer = 6 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries3(n), AoMin, AoMax, False)
                    cpos = ColorMath.getColorBarPosition(ContourSeries3(n), AoMin, AoMax, False)
                ElseIf UnitConversions.ActiveLayer = 7 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries4(n), ApMin, ApMax, False)
                    cpos = ColorMath.getColorBarPosition(ContourSeries4(n), ApMin, ApMax, False)
                ElseIf UnitConversions.ActiveLayer = 8 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries5(n), AkMin, AkMax, False)
                    cpos = ColorMath.getColorBarPosition(ContourSeries5(n), AkMin, AkMax, False)
                ElseIf UnitConversions.ActiveLayer = 9 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries6(n), AhMin, AhMax, False)

                    cpos = ColorMath.getColorBarPosition(ContourSeries6(n), AhMin, AhMax, False)

                ElseIf UnitConversions.ActiveLayer = 10 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries7(n), AiMin, AiMax, False)
                    cpos = ColorMath.getColorBarPosition(ContourSeries7(n), AiMin, AiMax, False)
                ElseIf UnitConversions.ActiveLayer = 11 Then
                    Dim gd As Drawing.Color = ColorMath.getColor(ContourSeries8(n), AjMin, AjMax, False)

                    cpos = ColorMath.getColorBarPosition(ContourSeries8(n), AjMin, AjMax, False)
                Else
                    cpos = BinaryResources.GetDouble(8)

                    Dim gd As Drawing.Color = Drawing.Color.LightGray
                End If
                go.colors(vc) = BinaryResources.GetFloat(0)
                go.colors(vc + 1) = BinaryResources.GetFloat(0)
                go.colors(vc + 2) = BinaryResources.GetFloat(0)
                go.texcoords(vc2) = Math.Min(Math.Max(cpos, BinaryResources.GetDouble(241)), BinaryResources.GetDouble(478))
                go.texcoords(vc2 + 1) = BinaryResources.GetFloat(0)

                vc += 3
                vc2 += 2
            Next

            vc = 0

            ' Node ids are treated as 1-based and as matching list order: id k maps to bottom
            ' vertex k - 1 and to top vertex Nodes.Count + k - 1. With 10 nodes, id 3 gives
            ' indices 2 and 12.
            For n As Integer = 0 To Quads.Count - 1

                'format quad
                go.indices(vc) = Quads.Item(n).Nodei.id - 1
                go.indices(vc + 1) = Quads.Item(n).nodej.id - 1
                go.indices(vc + 2) = Quads.Item(n).nodek.id - 1
                go.indices(vc + 3) = Quads.Item(n).nodel.id - 1

                ' The top face repeats the corner order i, j, k, l on the upper layer, so both
                ' caps share the same winding.
                go.indices(vc + 4) = Nodes.Count + Quads.Item(n).Nodei.id - 1
                go.indices(vc + 5) = Nodes.Count + Quads.Item(n).nodej.id - 1
                go.indices(vc + 6) = Nodes.Count + Quads.Item(n).nodek.id - 1
                go.indices(vc + 7) = Nodes.Count + Quads.Item(n).nodel.id - 1

                ' Each side face runs along one quad edge on the bottom and back along the top, as
                ' in i, j, j', i'. This keeps the four corners in order around the rectangle.
                go.indices(vc + 8) = Quads.Item(n).Nodei.id - 1
                go.indices(vc + 9) = Quads.Item(n).nodej.id - 1
                go.indices(vc + 10) = Nodes.Count + Quads.Item(n).nodej.id - 1
                go.indices(vc + 11) = Nodes.Count + Quads.Item(n).Nodei.id - 1
                go.indices(vc + 12) = Quads.Item(n).nodej.id - 1
                go.indices(vc + 13) = Quads.Item(n).nodek.id - 1
                go.indices(vc + 14) = Nodes.Count + Quads.Item(n).nodek.id - 1
                go.indices(vc + 15) = Nodes.Count + Quads.Item(n).nodej.id - 1
                go.indices(vc + 16) = Quads.Item(n).nodek.id - 1
                go.indices(vc + 17) = Quads.Item(n).nodel.id - 1
                go.indices(vc + 18) = Nodes.Count + Quads.Item(n).nodel.id - 1
                go.indices(vc + 19) = Nodes.Count + Quads.Item(n).nodek.id - 1

                ' The last side closes the loop from corner l back to corner i.
                go.indices(vc + 20) = Quads.Item(n).nodel.id - 1
                go.indices(vc + 21) = Quads.Item(n).Nodei.id - 1
                go.indices(vc + 22) = Nodes.Count + Quads.Item(n).Nodei.id - 1
                go.indices(vc + 23) = Nodes.Count + Quads.Item(n).nodel.id - 1

                vc += 24
            Next

            vc = 0

            ' Wire indices come in pairs, and each pair is one line segment. The first eight
            ' entries trace the bottom ring i-j, j-k, k-l, l-i.
            For n As Integer = 0 To Quads.Count - 1

                go.Wireindices(vc) = Quads.Item(n).Nodei.id - 1
                go.Wireindices(vc + 1) = Quads.Item(n).nodej.id - 1
                go.Wireindices(vc + 2) = Quads.Item(n).nodej.id - 1
                go.Wireindices(vc + 3) = Quads.Item(n).nodek.id - 1

                go.Wireindices(vc + 4) = Quads.Item(n).nodek.id - 1
                go.Wireindices(vc + 5) = Quads.Item(n).nodel.id - 1
                go.Wireindices(vc + 6) = Quads.Item(n).nodel.id - 1
                go.Wireindices(vc + 7) = Quads.Item(n).Nodei.id - 1

                ' The top ring repeats the same four edges, offset by Nodes.Count onto the upper
                ' layer.
                go.Wireindices(vc + 8) = Nodes.Count + Quads.Item(n).Nodei.id - 1
                go.Wireindices(vc + 9) = Nodes.Count + Quads.Item(n).nodej.id - 1
                go.Wireindices(vc + 10) = Nodes.Count + Quads.Item(n).nodej.id - 1
                go.Wireindices(vc + 11) = Nodes.Count + Quads.Item(n).nodek.id - 1
                go.Wireindices(vc + 12) = Nodes.Count + Quads.Item(n).nodek.id - 1
                go.Wireindices(vc + 13) = Nodes.Count + Quads.Item(n).nodel.id - 1

                go.Wireindices(vc + 14) = Nodes.Count + Quads.Item(n).nodel.id - 1
                go.Wireindices(vc + 15) = Nodes.Count + Quads.Item(n).Nodei.id - 1
                ' The last eight entries are vertical edges joining each corner to its own upper
                ' copy. Edges shared by neighbouring quads are emitted once per quad.
                go.Wireindices(vc + 16) = Quads.Item(n).Nodei.id - 1
                go.Wireindices(vc + 17) = Nodes.Count + Quads.Item(n).Nodei.id - 1
                go.Wireindices(vc + 18) = Quads.Item(n).nodej.id - 1
                go.Wireindices(vc + 19) = Nodes.Count + Quads.Item(n).nodej.id - 1
                go.Wireindices(vc + 20) = Quads.Item(n).nodek.id - 1
                go.Wireindices(vc + 21) = Nodes.Count + Quads.Item(n).nodek.id - 1
                go.Wireindices(vc + 22) = Quads.Item(n).nodel.id - 1
                go.Wireindices(vc + 23) = Nodes.Count + Quads.Item(n).nodel.id - 1

                vc += 24

            Next

            ' The wireframe is issued before the textured solid, and drawGraphicsTexture is given
            ' 1 as its argument.
            go.drawWire()

            go.drawGraphicsTexture(1)

        End Sub

    End Class

End Module
