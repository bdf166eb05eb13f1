' Builds render buffers for a deformation plot by turning a flat quad mesh into a two-layer slab,
' and computes a scale factor from result ranges. update3d writes every entry of Nodes twice:
' first at the caller's height, then at a fixed elevation read from BinaryResources. It gives each
' copy a color-bar texture coordinate taken from whichever result series
' UnitConversions.ActiveLayer selects. It then emits filled-face and wireframe index lists that
' refer to both copies. Both functions read class state: Nodes, Quads, the per-node series arrays
' with their Min/Max bounds, and the global active layer.
Partial Module DeformationPlotHelpers

    Partial Public Class DeformationPlot
        ''' <summary>
        ''' Has no As clause, so it returns the GraphicsObjectInt typed as Object. The offsets are
        ''' added to every coordinate but are never written back, despite being ByRef. The height
        ''' parameter is the elevation of the first layer only.
        ''' </summary>
        Public Function update3d(height As Double, ByRef reserved As Double, ByRef offsetX As Double, ByRef offsetY As Double, ByRef offsetZ As Double)
            ' Each VB array is declared by its upper bound, so it holds one more element than the
            ' expression gives. The vertex, wire-vertex, color and wire-color arrays share one
            ' per-node multiplier, and texcoords uses another. Both index arrays use the same
            ' per-quad multiplier that the quad loops later add to their cursor, so each quad owns
            ' one fixed-size block.
            Dim go As New HelixPile.GraphicsObjectInt With {
                .vertices = New Single(BinaryResources.GetInt(17) * Nodes.Count - BinaryResources.GetInt(0)) {},
                .Wirevertices = New Single(BinaryResources.GetInt(17) * Nodes.Count - BinaryResources.GetInt(0)) {},
                .colors = New Single(BinaryResources.GetInt(17) * Nodes.Count - BinaryResources.GetInt(0)) {},
                .texcoords = New Single(BinaryResources.GetInt(15) * Nodes.Count - BinaryResources.GetInt(0)) {},
                .Wirecolors = New Single(BinaryResources.GetInt(17) * Nodes.Count - BinaryResources.GetInt(0)) {},
                .indices = New Integer(BinaryResources.GetInt(70) * Quads.Count - BinaryResources.GetInt(0)) {},
                .Wireindices = New Integer(BinaryResources.GetInt(70) * Quads.Count - BinaryResources.GetInt(0)) {}
}
            ' The cursor bi keeps running across both vertex loops, so the second layer is written
            ' directly after the first, with no reset between them.
            Dim bi As Integer = BinaryResources.GetInt(1)
            ' Nodes is walked from the same base index the other loops use, up to Count minus the
            ' shared offset.
            For i As Integer = BinaryResources.GetInt(1) To Nodes.Count - BinaryResources.GetInt(0)
                go.vertices(bi) = Nodes(i).x + offsetX
                go.vertices(bi + BinaryResources.GetInt(0)) = Nodes(i).y + offsetY
                ' Every node of the first layer sits at one elevation, the caller's height plus
                ' offsetZ. The node's own z is not used.
                go.vertices(bi + BinaryResources.GetInt(3)) = height + offsetZ

                go.Wirevertices(bi) = Nodes(i).x + offsetX
                go.Wirevertices(bi + BinaryResources.GetInt(0)) = Nodes(i).y + offsetY
                go.Wirevertices(bi + BinaryResources.GetInt(3)) = height + offsetZ
                ' The filled and wire buffers get identical positions. They differ only in how
                ' their index lists connect the vertices.
                bi += BinaryResources.GetInt(2)
            Next
            ' Second copy of the mesh. The face index loop addresses it as node id plus
            ' Nodes.Count, which depends on this pass starting exactly where the first one ended.
            For i As Integer = BinaryResources.GetInt(1) To Nodes.Count - BinaryResources.GetInt(0)
                go.vertices(bi) = Nodes(i).x + offsetX
                go.vertices(bi + BinaryResources.GetInt(0)) = Nodes(i).y + offsetY
                ' The second layer's elevation is a fixed resource value plus offsetZ. It does not
                ' depend on height, so changing height only moves the first layer.
                go.vertices(bi + BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8) + offsetZ

                go.Wirevertices(bi) = Nodes(i).x + offsetX
                go.Wirevertices(bi + BinaryResources.GetInt(0)) = Nodes(i).y + offsetY
                go.Wirevertices(bi + BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8) + offsetZ
                bi += BinaryResources.GetInt(2)
            Next
            ' Resetting bi here makes the color pass restart at the first vertex, so color entries
            ' line up with the positions written above.
            bi = BinaryResources.GetInt(1)
            ' ein is a separate cursor for texcoords, because that array has its own per-node
            ' stride, distinct from the position and color stride.
            Dim ein As Integer = BinaryResources.GetInt(1)
            ' First color pass, for the vertices of the first layer. The second pass below repeats
            ' the same selection for the second layer, so both copies of a node get the same
            ' coordinate.
            For i As Integer = BinaryResources.GetInt(1) To Nodes.Count - BinaryResources.GetInt(0)
                Dim ec As Color, dt As Double
                ' Select Case True runs the first branch whose comparison holds. If ActiveLayer
                ' matches none of the listed values, the Else branch applies.
                Select Case True
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(0)
                        ' Each branch sends the node's value from one series, along with that
                        ' series' Min/Max bounds, to ColorMath. dt is the position on the color
                        ' bar used for texturing.
                        ec = ColorMath.getColor(Dx(i), DxMin, Dxmax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(Dx(i), DxMin, Dxmax, BinaryResources.GetInt(1) <> 0)
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(3)
                        ec = ColorMath.getColor(Dy(i), DyMin, Dymax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(Dy(i), DyMin, Dymax, BinaryResources.GetInt(1) <> 0)
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(2)
                        ' The Dz branch pairs Dz with the Ag bounds. Unlike every other branch, it
                        ' also passes the flag built from GetInt(0) instead of GetInt(1).
                        ec = ColorMath.getColor(Dz(i), AgMin, AgMax, BinaryResources.GetInt(0) <> 0)
                        dt = ColorMath.getColorBarPosition(Dz(i), AgMin, AgMax, BinaryResources.GetInt(0) <> 0)

                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(15)
                        ec = ColorMath.getColor(ContourSeries1(i), ArMin, ArMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries1(i), ArMin, ArMax, BinaryResources.GetInt(1) <> 0)
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(16)
                        ec = ColorMath.getColor(Capacity(i), AsMin, AsMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(Capacity(i), AsMin, AsMax, BinaryResources.GetInt(1) <> 0)
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(17)
                        ec = ColorMath.getColor(ContourSeries3(i), AoMin, AoMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries3(i), AoMin, AoMax, BinaryResources.GetInt(1) <> 0)
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(18)
                        ec = ColorMath.getColor(ContourSeries4(i), ApMin, ApMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries4(i), ApMin, ApMax, BinaryResources.GetInt(1) <> 0)
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(19)
                        ec = ColorMath.getColor(ContourSeries5(i), AkMin, AkMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries5(i), AkMin, AkMax, BinaryResources.GetInt(1) <> 0)

                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(20)
                        ec = ColorMath.getColor(ContourSeries6(i), AhMin, AhMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries6(i), AhMin, AhMax, BinaryResources.GetInt(1) <> 0)

                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(21)
                        ec = ColorMath.getColor(ContourSeries7(i), AiMin, AiMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries7(i), AiMin, AiMax, BinaryResources.GetInt(1) <> 0)

                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(22)
                        ec = ColorMath.getColor(ContourSeries8(i), AjMin, AjMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries8(i), AjMin, AjMax, BinaryResources.GetInt(1) <> 0)

                    ' Fallback for any unlisted layer: a fixed color-bar position from resources,
                    ' plus a light gray color.
                    Case Else

                        dt = BinaryResources.GetDouble(8)
                        ec = Color.LightGray
                End Select
                ' All three color channels get the same constant float whatever the active layer
                ' is. Visible variation therefore comes from the texture coordinate.
                go.colors(bi) = BinaryResources.GetFloat(0)
                go.colors(bi + BinaryResources.GetInt(0)) = BinaryResources.GetFloat(0)
                go.colors(bi + BinaryResources.GetInt(3)) = BinaryResources.GetFloat(0)
                ' dt is clamped between two resource bounds, so a value outside the series range
                ' still maps inside the color-bar texture instead of sampling past its edge.
                go.texcoords(ein) = Math.Min(Math.Max(dt, BinaryResources.GetDouble(241)), BinaryResources.GetDouble(478))
                go.texcoords(ein + BinaryResources.GetInt(0)) = BinaryResources.GetFloat(0)

                ' bi advances by the position stride so it stays in step with the vertex layout.
                ' ein advances by its own smaller step for the texcoord layout.
                bi += BinaryResources.GetInt(2)
                ein += BinaryResources.GetInt(3)

            Next

            ' Same layer selection as the first pass, applied to the second-layer vertices. bi and
            ' ein carry on from where the first pass stopped.
            For i As Integer = BinaryResources.GetInt(1) To Nodes.Count - BinaryResources.GetInt(0)
                Dim ec As Color, dt As Double
                Select Case True
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(0)
                        ec = ColorMath.getColor(Dx(i), DxMin, Dxmax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(Dx(i), DxMin, Dxmax, BinaryResources.GetInt(1) <> 0)
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(3)
                        ec = ColorMath.getColor(Dy(i), DyMin, Dymax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(Dy(i), DyMin, Dymax, BinaryResources.GetInt(1) <> 0)
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(2)
                        ec = ColorMath.getColor(Dz(i), AgMin, AgMax, BinaryResources.GetInt(0) <> 0)
                        dt = ColorMath.getColorBarPosition(Dz(i), AgMin, AgMax, BinaryResources.GetInt(0) <> 0)

                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(15)
                        ec = ColorMath.getColor(ContourSeries1(i), ArMin, ArMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries1(i), ArMin, ArMax, BinaryResources.GetInt(1) <> 0)
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(16)
                        ec = ColorMath.getColor(Capacity(i), AsMin, AsMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(Capacity(i), AsMin, AsMax, BinaryResources.GetInt(1) <> 0)
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(17)
                        ec = ColorMath.getColor(ContourSeries3(i), AoMin, AoMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries3(i), AoMin, AoMax, BinaryResources.GetInt(1) <> 0)
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(18)
                        ec = ColorMath.getColor(ContourSeries4(i), ApMin, ApMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries4(i), ApMin, ApMax, BinaryResources.GetInt(1) <> 0)
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(19)
                        ec = ColorMath.getColor(ContourSeries5(i), AkMin, AkMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries5(i), AkMin, AkMax, BinaryResources.GetInt(1) <> 0)
                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(20)
                        ec = ColorMath.getColor(ContourSeries6(i), AhMin, AhMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries6(i), AhMin, AhMax, BinaryResources.GetInt(1) <> 0)

                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(21)
                        ec = ColorMath.getColor(ContourSeries7(i), AiMin, AiMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries7(i), AiMin, AiMax, BinaryResources.GetInt(1) <> 0)

                    Case UnitConversions.ActiveLayer = BinaryResources.GetInt(22)
                        ec = ColorMath.getColor(ContourSeries8(i), AjMin, AjMax, BinaryResources.GetInt(1) <> 0)
                        dt = ColorMath.getColorBarPosition(ContourSeries8(i), AjMin, AjMax, BinaryResources.GetInt(1) <> 0)

                    Case Else

                        dt = BinaryResources.GetDouble(8)
                        ec = Color.LightGray
                End Select
                go.colors(bi) = BinaryResources.GetFloat(0)
                go.colors(bi + BinaryResources.GetInt(0)) = BinaryResources.GetFloat(0)
                go.colors(bi + BinaryResources.GetInt(3)) = BinaryResources.GetFloat(0)
                go.texcoords(ein) = Math.Min(Math.Max(dt, BinaryResources.GetDouble(241)), BinaryResources.GetDouble(478))
                go.texcoords(ein + BinaryResources.GetInt(0)) = BinaryResources.GetFloat(0)

                bi += BinaryResources.GetInt(2)
                ein += BinaryResources.GetInt(3)

            Next
            ' Resetting bi lets the same cursor be reused for the index array, one fixed-size
            ' block per quad.
            bi = BinaryResources.GetInt(1)

            ' Each quad yields six four-index faces. These are the quad on the first layer, the
            ' same quad on the second layer, and four side walls, one per edge, joining the two
            ' layers.
            For i As Integer = BinaryResources.GetInt(1) To Quads.Count - BinaryResources.GetInt(0)
                ' Node ids are shifted by the same offset the loops subtract from Count. The id
                ' then names the vertex the first position pass wrote for that node.
                go.indices(bi) = Quads(i).Nodei.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(0)) = Quads(i).nodej.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(3)) = Quads(i).nodek.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(2)) = Quads(i).nodel.id - BinaryResources.GetInt(0)
                ' Adding Nodes.Count jumps to the matching second-layer vertex. For example, with
                ' 100 nodes, the copy of node id 7 is addressed as 107 minus the offset.
                go.indices(bi + BinaryResources.GetInt(15)) = Nodes.Count + Quads(i).Nodei.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(16)) = Nodes.Count + Quads(i).nodej.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(17)) = Nodes.Count + Quads(i).nodek.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(18)) = Nodes.Count + Quads(i).nodel.id - BinaryResources.GetInt(0)

                ' Side wall on edge i–j: first-layer i and j, then second-layer j and i. Reversing
                ' the order on the second layer keeps the four corners going round the face.
                go.indices(bi + BinaryResources.GetInt(19)) = Quads(i).Nodei.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(20)) = Quads(i).nodej.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(21)) = Nodes.Count + Quads(i).nodej.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(22)) = Nodes.Count + Quads(i).Nodei.id - BinaryResources.GetInt(0)

                ' Side wall on edge j–k, built in the same order as the i–j wall.
                go.indices(bi + BinaryResources.GetInt(23)) = Quads(i).nodej.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(24)) = Quads(i).nodek.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(25)) = Nodes.Count + Quads(i).nodek.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(26)) = Nodes.Count + Quads(i).nodej.id - BinaryResources.GetInt(0)

                ' Side wall on edge k–l. Its offsets do not run in sequence, but they still fill
                ' the remaining positions of this quad's block.
                go.indices(bi + BinaryResources.GetInt(27)) = Quads(i).nodek.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(28)) = Quads(i).nodel.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(14)) = Nodes.Count + Quads(i).nodel.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(66)) = Nodes.Count + Quads(i).nodek.id - BinaryResources.GetInt(0)

                ' Closing wall on edge l–i, which completes the ring of four walls around the
                ' quad.
                go.indices(bi + BinaryResources.GetInt(42)) = Quads(i).nodel.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(67)) = Quads(i).Nodei.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(68)) = Nodes.Count + Quads(i).Nodei.id - BinaryResources.GetInt(0)
                go.indices(bi + BinaryResources.GetInt(69)) = Nodes.Count + Quads(i).nodel.id - BinaryResources.GetInt(0)



                ' Moves to the next quad's block. The step must equal the multiplier used to size
                ' indices, or blocks would overlap or run past the end.
                bi += BinaryResources.GetInt(70)
            Next
            ' The wire index pass restarts at the start of its own array, with the same block size
            ' per quad.
            bi = BinaryResources.GetInt(1)

            ' Each quad yields twelve line segments as index pairs. These are its four edges on
            ' the first layer, its four edges on the second layer, and four vertical edges joining
            ' each corner to its copy.
            For i As Integer = BinaryResources.GetInt(1) To Quads.Count - BinaryResources.GetInt(0)
                ' Pairs i–j, j–k, k–l and l–i trace the quad outline on the first layer. Shared
                ' edges between neighboring quads are emitted once per quad.
                go.Wireindices(bi) = Quads(i).Nodei.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(0)) = Quads(i).nodej.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(3)) = Quads(i).nodej.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(2)) = Quads(i).nodek.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(15)) = Quads(i).nodek.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(16)) = Quads(i).nodel.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(17)) = Quads(i).nodel.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(18)) = Quads(i).Nodei.id - BinaryResources.GetInt(0)

                ' The same outline on the second layer, each id shifted by Nodes.Count.
                go.Wireindices(bi + BinaryResources.GetInt(19)) = Nodes.Count + Quads(i).Nodei.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(20)) = Nodes.Count + Quads(i).nodej.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(21)) = Nodes.Count + Quads(i).nodej.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(22)) = Nodes.Count + Quads(i).nodek.id - BinaryResources.GetInt(0)

                go.Wireindices(bi + BinaryResources.GetInt(23)) = Nodes.Count + Quads(i).nodek.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(24)) = Nodes.Count + Quads(i).nodel.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(25)) = Nodes.Count + Quads(i).nodel.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(26)) = Nodes.Count + Quads(i).Nodei.id - BinaryResources.GetInt(0)

                ' Vertical edges: each corner is paired with its second-layer copy, in the order
                ' i, j, k, l.
                go.Wireindices(bi + BinaryResources.GetInt(27)) = Quads(i).Nodei.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(28)) = Nodes.Count + Quads(i).Nodei.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(14)) = Quads(i).nodej.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(66)) = Nodes.Count + Quads(i).nodej.id - BinaryResources.GetInt(0)

                go.Wireindices(bi + BinaryResources.GetInt(42)) = Quads(i).nodek.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(67)) = Nodes.Count + Quads(i).nodek.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(68)) = Quads(i).nodel.id - BinaryResources.GetInt(0)
                go.Wireindices(bi + BinaryResources.GetInt(69)) = Nodes.Count + Quads(i).nodel.id - BinaryResources.GetInt(0)


                ' Advances by the same per-quad block size used to size Wireindices.
                bi += BinaryResources.GetInt(70)
            Next
            ' The caller receives all buffers filled in one call. Nothing is cached on the class,
            ' so each call rebuilds everything from the current Nodes, Quads and series data.
            Return go
        End Function
        ''' <summary>
        ''' Returns Object, because it has no As clause. It reads only the Dx, Dy and Ag bounds, so
        ''' the other series do not affect the scale.
        ''' </summary>
        Public Function getDeformScale()

            ' Divides a resource constant by the largest absolute bound among the three ranges.
            ' For example, with Dx in −0.02..0.01, Dy in −0.005..0.03 and Ag in −0.01..0, the
            ' divisor is 0.03. If every bound is zero, Double division follows IEEE rules instead
            ' of throwing.
            Return BinaryResources.GetDouble(9) / Math.Max(Math.Max(Math.Max(Math.Abs(Dxmax), Math.Abs(DxMin)), Math.Max(Math.Abs(Dymax), Math.Abs(DyMin))), Math.Max(Math.Abs(AgMax), Math.Abs(AgMin)))

        End Function

    End Class
End Module
