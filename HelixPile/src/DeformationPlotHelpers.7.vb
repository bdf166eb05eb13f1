' Builds a GraphicsObjectInt that holds two displaced copies of the node mesh, per-node texture
' coordinates taken from a color-bar position, and index lists for filled and wire drawing. Each
' position is the node coordinate plus scale times that node's displacement plus an offset. The
' first copy uses baseZ as its height and the second uses the constant 8.
' UnitConversions.ActiveLayer picks which per-node series and which Min/Max pair set the texture
' coordinate. The quad index lists then join the two copies through each quad's node ids, so
' Nodes, Quads, the displacement and contour arrays and their range fields must all be filled
' before this is called.
Partial Module DeformationPlotHelpers
    Partial Public Class DeformationPlot

        ''' <summary>
        ''' Returns the buffer as Object, so callers must cast it back to GraphicsObjectInt;
        ''' reservedValue is not read here, and the ByRef parameters are only read, never assigned.
        ''' </summary>
        Public Function update3dDeform(ByVal baseZ As Double, ByRef reservedValue As Double, ByRef scale As Double, ByRef offsetX As Double, ByRef offsetY As Double, ByRef offsetZ As Double) As Object

            Dim gio As New GraphicsObjectInt

            ' Buffers are sized from the current Nodes and Quads counts, for example 10 nodes give
            ' 170 vertex slots and 150 texcoord slots; with zero nodes or quads the upper bound is
            ' -1, which gives an empty array.
            ReDim gio.vertices(Nodes.Count * 17 - 1)
            ReDim gio.Wirevertices(Nodes.Count * 17 - 1)
            ReDim gio.colors(Nodes.Count * 17 - 1)
            ReDim gio.texcoords(Nodes.Count * 15 - 1)
            ReDim gio.Wirecolors(Nodes.Count * 17 - 1)
            ' Each quad owns a fixed block of 70 index slots, and the index loops below step
            ' count3 by exactly that amount.
            ReDim gio.indices(Quads.Count * 70 - 1)
            ReDim gio.Wireindices(Quads.Count * 70 - 1)

            ' count3 is the running write position into the vertex arrays; it is not reset between
            ' the two position loops, so the second copy is written after the first.
            Dim count3 As Integer = 0

            For i_count = 0 To Nodes.Count - 1

                ' Deformed position: with x = 1.0, Dx = 0.002, scale = 500 and offsetX = 0 the
                ' stored value is 1.0 + 1.0 = 2.0; Dx, Dy and Dz must have at least Nodes.Count
                ' entries.
                gio.vertices(count3) = Nodes(i_count).x + scale * Dx(i_count) + offsetX
                gio.vertices(count3 + 1) = Nodes(i_count).y + scale * Dy(i_count) + offsetY
                ' Height comes from baseZ rather than any node z value, so every node of this copy
                ' starts from the same level before Dz is added.
                gio.vertices(count3 + 3) = baseZ + scale * Dz(i_count) + offsetZ

                ' The wire buffer receives the same positions as the filled buffer, so both
                ' drawings line up.
                gio.Wirevertices(count3) = Nodes(i_count).x + scale * Dx(i_count) + offsetX
                gio.Wirevertices(count3 + 1) = Nodes(i_count).y + scale * Dy(i_count) + offsetY
                gio.Wirevertices(count3 + 3) = baseZ + scale * Dz(i_count) + offsetZ

                count3 += 2

            Next

            ' Second copy of the nodes; the index loops reach it by adding Nodes.Count to a node's
            ' zero-based index.
            For i_count = 0 To Nodes.Count - 1

                gio.vertices(count3) = Nodes(i_count).x + scale * Dx(i_count) + offsetX
                gio.vertices(count3 + 1) = Nodes(i_count).y + scale * Dy(i_count) + offsetY
                ' Height base is the constant 8 instead of baseZ; displacement, scale and offsets
                ' are applied as in the first copy.
                gio.vertices(count3 + 3) = 8 + scale * Dz(i_count) + offsetZ

                gio.Wirevertices(count3) = Nodes(i_count).x + scale * Dx(i_count) + offsetX
                gio.Wirevertices(count3 + 1) = Nodes(i_count).y + scale * Dy(i_count) + offsetY
                gio.Wirevertices(count3 + 3) = 8 + scale * Dz(i_count) + offsetZ

                count3 += 2

            Next

            ' count3 is restarted for the color buffer, and count4 tracks the texcoord buffer,
            ' which uses its own stride of three per node.
            count3 = 0
            Dim count4 As Integer = 0

            Dim pos As Double
            For i_count = 0 To Nodes.Count - 1
                Dim clr As Color
                ' ActiveLayer values 1, 3 and 2 select Dx, Dy and Dz, and values 15 to 22 select
                ' the contour and capacity series, each with its own Min/Max pair; the checks run
                ' in order and the first match wins.
                If UnitConversions.ActiveLayer = 1 Then
                    clr = ColorMath.getColor(Dx(i_count), Me.DxMin, Dxmax, False)
                    pos = ColorMath.getColorBarPosition(Dx(i_count), Me.DxMin, Dxmax, False)
                ElseIf UnitConversions.ActiveLayer = 3 Then
                    clr = ColorMath.getColor(Dy(i_count), Me.DyMin, Dymax, False)
                    pos = ColorMath.getColorBarPosition(Dy(i_count), Me.DyMin, Dymax, False)
                ElseIf UnitConversions.ActiveLayer = 2 Then
                    ' Only the Dz case passes True as the last argument, and it uses the
                    ' AgMin/AgMax range rather than a Dz-named pair.
                    clr = ColorMath.getColor(Dz(i_count), AgMin, Me.AgMax, True)
                    pos = ColorMath.getColorBarPosition(Dz(i_count), AgMin, Me.AgMax, True)
                ElseIf UnitConversions.ActiveLayer = 15 Then
                    clr = ColorMath.getColor(ContourSeries1(i_count), Me.ArMin, Me.ArMax, False)
                    pos = ColorMath.getColorBarPosition(ContourSeries1(i_count), Me.ArMin, Me.ArMax, False)
                ElseIf UnitConversions.ActiveLayer = 16 Then
                    clr = ColorMath.getColor(Me.Capacity(i_count), Me.AsMin, Me.AsMax, False)
                    pos = ColorMath.getColorBarPosition(Me.Capacity(i_count), Me.AsMin, Me.AsMax, False)
                ElseIf UnitConversions.ActiveLayer = 17 Then
                    clr = ColorMath.getColor(Me.ContourSeries3(i_count), Me.AoMin, Me.AoMax, False)
                    pos = ColorMath.getColorBarPosition(Me.ContourSeries3(i_count), Me.AoMin, Me.AoMax, False)
                ElseIf UnitConversions.ActiveLayer = 18 Then
                    clr = ColorMath.getColor(Me.ContourSeries4(i_count), Me.ApMin, Me.ApMax, False)
                    pos = ColorMath.getColorBarPosition(Me.ContourSeries4(i_count), Me.ApMin, Me.ApMax, False)
                ElseIf UnitConversions.ActiveLayer = 19 Then
                    clr = ColorMath.getColor(ContourSeries5(i_count), Me.AkMin, Me.AkMax, False)
                    pos = ColorMath.getColorBarPosition(ContourSeries5(i_count), Me.AkMin, Me.AkMax, False)
                ElseIf UnitConversions.ActiveLayer = 20 Then
                    clr = ColorMath.getColor(ContourSeries6(i_count), Me.AhMin, Me.AhMax, False)
                    pos = ColorMath.getColorBarPosition(ContourSeries6(i_count), Me.AhMin, Me.AhMax, False)
                ElseIf UnitConversions.ActiveLayer = 21 Then
                    clr = ColorMath.getColor(ContourSeries7(i_count), Me.AiMin, Me.AiMax, False)
                    pos = ColorMath.getColorBarPosition(ContourSeries7(i_count), Me.AiMin, Me.AiMax, False)
                ElseIf UnitConversions.ActiveLayer = 22 Then
                    clr = ColorMath.getColor(ContourSeries8(i_count), Me.AjMin, Me.AjMax, False)
                    pos = ColorMath.getColorBarPosition(ContourSeries8(i_count), Me.AjMin, Me.AjMax, False)
                Else
                    ' Any other layer value falls back to position 8, which the clamp below turns
                    ' into 0.99.
                    pos = 8
                    clr = Color.LightGray
                End If

                ' Color channels for every node are written as zero here; the chosen clr is not
                ' stored in the buffer.
                gio.colors(count3) = 0
                gio.colors(count3 + 1) = 0
                gio.colors(count3 + 3) = 0

                ' The color-bar position is clamped to [0.5, 0.99]; for example 0.3 becomes 0.5
                ' and 1.2 becomes 0.99.
                gio.texcoords(count4) = Math.Min(Math.Max(pos, 0.5), 0.99)
                gio.texcoords(count4 + 1) = 0


                count3 += 2
                ' count4 steps by three per node while only the first two slots are written, so
                ' the third slot keeps its default value.
                count4 += 3

            Next

            ' Repeats the color and texcoord pass for the second vertex copy, continuing from the
            ' counters left by the first pass so its entries follow on.
            For i_count = 0 To Nodes.Count - 1
                Dim pos2 As Double

                Dim clr As Color

                If UnitConversions.ActiveLayer = 1 Then
                    clr = ColorMath.getColor(Dx(i_count), Me.DxMin, Dxmax, False)
                    pos2 = ColorMath.getColorBarPosition(Dx(i_count), Me.DxMin, Dxmax, False)
                ElseIf UnitConversions.ActiveLayer = 3 Then
                    clr = ColorMath.getColor(Dy(i_count), Me.DyMin, Dymax, False)
                    pos2 = ColorMath.getColorBarPosition(Dy(i_count), Me.DyMin, Dymax, False)
                ElseIf UnitConversions.ActiveLayer = 2 Then
                    clr = ColorMath.getColor(Dz(i_count), AgMin, Me.AgMax, True)
                    pos2 = ColorMath.getColorBarPosition(Dz(i_count), AgMin, Me.AgMax, True)
                ElseIf UnitConversions.ActiveLayer = 15 Then
                    clr = ColorMath.getColor(ContourSeries1(i_count), Me.ArMin, Me.ArMax, False)
                    pos2 = ColorMath.getColorBarPosition(ContourSeries1(i_count), Me.ArMin, Me.ArMax, False)
                ElseIf UnitConversions.ActiveLayer = 16 Then
                    clr = ColorMath.getColor(Me.Capacity(i_count), Me.AsMin, Me.AsMax, False)
                    pos2 = ColorMath.getColorBarPosition(Me.Capacity(i_count), Me.AsMin, Me.AsMax, False)
                ElseIf UnitConversions.ActiveLayer = 17 Then
                    clr = ColorMath.getColor(Me.ContourSeries3(i_count), Me.AoMin, Me.AoMax, False)
                    pos2 = ColorMath.getColorBarPosition(Me.ContourSeries3(i_count), Me.AoMin, Me.AoMax, False)
                ElseIf UnitConversions.ActiveLayer = 18 Then
                    clr = ColorMath.getColor(Me.ContourSeries4(i_count), Me.ApMin, Me.ApMax, False)
                    pos2 = ColorMath.getColorBarPosition(Me.ContourSeries4(i_count), Me.ApMin, Me.ApMax, False)
                ElseIf UnitConversions.ActiveLayer = 19 Then
                    clr = ColorMath.getColor(ContourSeries5(i_count), Me.AkMin, Me.AkMax, False)
                    pos2 = ColorMath.getColorBarPosition(ContourSeries5(i_count), Me.AkMin, Me.AkMax, False)
                ElseIf UnitConversions.ActiveLayer = 20 Then
                    clr = ColorMath.getColor(ContourSeries6(i_count), Me.AhMin, Me.AhMax, False)
                    pos2 = ColorMath.getColorBarPosition(ContourSeries6(i_count), Me.AhMin, Me.AhMax, False)
                ElseIf UnitConversions.ActiveLayer = 21 Then
                    clr = ColorMath.getColor(ContourSeries7(i_count), Me.AiMin, Me.AiMax, False)
                    pos2 = ColorMath.getColorBarPosition(ContourSeries7(i_count), Me.AiMin, Me.AiMax, False)
                ElseIf UnitConversions.ActiveLayer = 22 Then
                    clr = ColorMath.getColor(ContourSeries8(i_count), Me.AjMin, Me.AjMax, False)
                    pos2 = ColorMath.getColorBarPosition(ContourSeries8(i_count), Me.AjMin, Me.AjMax, False)
                Else
                    pos2 = 8
                    clr = Color.LightGray
                End If

                gio.colors(count3) = 0
                gio.colors(count3 + 1) = 0
                gio.colors(count3 + 3) = 0

                gio.texcoords(count4) = Math.Min(Math.Max(pos2, 0.5), 0.99)
                gio.texcoords(count4 + 1) = 0


                count3 += 2
                count4 += 3

            Next

            ' Restarted so each quad's 70-slot block starts at 70 times the quad index.
            count3 = 0

            For i_count = 0 To Quads.Count - 1

                ' Node ids are treated as one-based: id 3 maps to vertex 2 in the baseZ copy; an
                ' id of 0 or above Nodes.Count would point outside that copy.
                gio.indices(count3) = Quads(i_count).Nodei.id - 1

                gio.indices(count3 + 1) = Quads(i_count).nodej.id - 1
                gio.indices(count3 + 3) = Quads(i_count).nodek.id - 1
                gio.indices(count3 + 2) = Quads(i_count).nodel.id - 1

                ' Same four nodes in the second copy: with 10 nodes, id 3 maps to 10 + 3 - 1 = 12.
                gio.indices(count3 + 15) = Nodes.Count + Quads(i_count).Nodei.id - 1
                gio.indices(count3 + 16) = Nodes.Count + Quads(i_count).nodej.id - 1
                gio.indices(count3 + 17) = Nodes.Count + Quads(i_count).nodek.id - 1
                gio.indices(count3 + 18) = Nodes.Count + Quads(i_count).nodel.id - 1

                ' The next four groups of four each join one quad edge in the baseZ copy to the
                ' same edge in the second copy, in the order i-j, j-k, k-l, l-i.
                gio.indices(count3 + 19) = Quads(i_count).Nodei.id - 1
                gio.indices(count3 + 20) = Quads(i_count).nodej.id - 1
                gio.indices(count3 + 21) = Nodes.Count + Quads(i_count).nodej.id - 1
                gio.indices(count3 + 22) = Nodes.Count + Quads(i_count).Nodei.id - 1

                gio.indices(count3 + 23) = Quads(i_count).nodej.id - 1
                gio.indices(count3 + 24) = Quads(i_count).nodek.id - 1
                gio.indices(count3 + 25) = Nodes.Count + Quads(i_count).nodek.id - 1
                gio.indices(count3 + 26) = Nodes.Count + Quads(i_count).nodej.id - 1

                gio.indices(count3 + 27) = Quads(i_count).nodek.id - 1
                gio.indices(count3 + 28) = Quads(i_count).nodel.id - 1
                gio.indices(count3 + 14) = Nodes.Count + Quads(i_count).nodel.id - 1
                ' The k-l and l-i groups use the scattered slots 14, 66, 42 and 67 to 69 instead
                ' of consecutive offsets.
                gio.indices(count3 + 66) = Nodes.Count + Quads(i_count).nodek.id - 1

                gio.indices(count3 + 42) = Quads(i_count).nodel.id - 1
                gio.indices(count3 + 67) = Quads(i_count).Nodei.id - 1
                gio.indices(count3 + 68) = Nodes.Count + Quads(i_count).Nodei.id - 1
                gio.indices(count3 + 69) = Nodes.Count + Quads(i_count).nodel.id - 1


                count3 += 70

            Next

            ' Restarted so the wire list uses the same 70-slot block per quad as the filled list.
            count3 = 0


            For i_count = 0 To Quads.Count - 1

                ' Consecutive slot pairs read as line segments: i-j at slots 0 and 1, then k-j at
                ' slots 2 and 3, followed by k-l and l-i, trace the quad outline in the baseZ
                ' copy.
                gio.Wireindices(count3) = Quads(i_count).Nodei.id - 1

                gio.Wireindices(count3 + 1) = Quads(i_count).nodej.id - 1
                gio.Wireindices(count3 + 3) = Quads(i_count).nodej.id - 1
                gio.Wireindices(count3 + 2) = Quads(i_count).nodek.id - 1

                gio.Wireindices(count3 + 15) = Quads(i_count).nodek.id - 1
                gio.Wireindices(count3 + 16) = Quads(i_count).nodel.id - 1
                gio.Wireindices(count3 + 17) = Quads(i_count).nodel.id - 1
                gio.Wireindices(count3 + 18) = Quads(i_count).Nodei.id - 1

                ' The same four edges are traced again in the second copy by adding Nodes.Count to
                ' each zero-based index.
                gio.Wireindices(count3 + 19) = Nodes.Count + Quads(i_count).Nodei.id - 1
                gio.Wireindices(count3 + 20) = Nodes.Count + Quads(i_count).nodej.id - 1
                gio.Wireindices(count3 + 21) = Nodes.Count + Quads(i_count).nodej.id - 1
                gio.Wireindices(count3 + 22) = Nodes.Count + Quads(i_count).nodek.id - 1

                gio.Wireindices(count3 + 23) = Nodes.Count + Quads(i_count).nodek.id - 1
                gio.Wireindices(count3 + 24) = Nodes.Count + Quads(i_count).nodel.id - 1
                gio.Wireindices(count3 + 25) = Nodes.Count + Quads(i_count).nodel.id - 1
                gio.Wireindices(count3 + 26) = Nodes.Count + Quads(i_count).Nodei.id - 1

                gio.Wireindices(count3 + 27) = Quads(i_count).Nodei.id - 1
                ' The last four pairs link each corner i, j, k and l to its copy in the second
                ' layer, again placed in scattered slots.
                gio.Wireindices(count3 + 28) = Nodes.Count + Quads(i_count).Nodei.id - 1
                gio.Wireindices(count3 + 14) = Quads(i_count).nodej.id - 1
                gio.Wireindices(count3 + 66) = Nodes.Count + Quads(i_count).nodej.id - 1

                gio.Wireindices(count3 + 42) = Quads(i_count).nodek.id - 1
                gio.Wireindices(count3 + 67) = Nodes.Count + Quads(i_count).nodek.id - 1
                gio.Wireindices(count3 + 68) = Quads(i_count).nodel.id - 1
                gio.Wireindices(count3 + 69) = Nodes.Count + Quads(i_count).nodel.id - 1
                count3 += 70

            Next


            ' Index entries that no loop writes keep their default value of zero, which points at
            ' vertex 0.
            Return gio

        End Function
    End Class

End Module
