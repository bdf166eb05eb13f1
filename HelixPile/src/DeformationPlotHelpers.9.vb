Partial Module DeformationPlotHelpers

    Partial Friend Class PileGraphicsData

        ''' <summary>
        ''' Builds render buffers for the undeformed mesh. Each node gets three vertex floats and
        ''' one RGB triple, plus a colour-bar texcoord pair. Each brick gets 24 solid indices (six
        ''' four-corner faces) and 24 wire indices (twelve edges). It returns the filled
        ''' GraphicsObjectInt as an untyped result.
        ''' </summary>
        Function update3d(ByRef offsetX As Double, ByRef offsetY As Double, ByRef offsetZ As Double)

            Dim cdg As New HelixPile.GraphicsObjectInt
            ' dg maps a node id to that node's position in Nodes, so bricks can refer to nodes by
            ' id. The array is sized from the last node's id. Nodes must therefore be non-empty,
            ' and no node id may exceed the last one's. Ids that never appear keep the default 0
            ' and would point at the first vertex.
            Dim dg(Me.Nodes(Me.Nodes.Count - 1).id) As Integer

            ' The buffers are flat arrays with three floats per node for positions and colours and
            ' two per node for texcoords. For example, 100 nodes give 300 position slots and 200
            ' texcoord slots.
            cdg.vertices = New Single(3 * Me.Nodes.Count - 1) {}
            cdg.Wirevertices = New Single(3 * Me.Nodes.Count - 1) {}
            cdg.colors = New Single(3 * Me.Nodes.Count - 1) {}
            cdg.texcoords = New Single(2 * Me.Nodes.Count - 1) {}
            Dim lt As Integer = 0
            Dim w As Integer
            ' The solid and wire vertex arrays get identical positions: the node coordinates
            ' shifted by the offsets. The offsets are read but not changed, despite being passed
            ' ByRef.
            For i As Integer = 0 To Me.Nodes.Count - 1
                cdg.vertices(lt) = Me.Nodes(i).x + offsetX
                cdg.vertices(lt + 1) = Me.Nodes(i).y + offsetY
                cdg.vertices(lt + 2) = Me.Nodes(i).z + offsetZ

                cdg.Wirevertices(lt) = Me.Nodes(i).x + offsetX
                cdg.Wirevertices(lt + 1) = Me.Nodes(i).y + offsetY
                cdg.Wirevertices(lt + 2) = Me.Nodes(i).z + offsetZ

                lt = lt + 3
                ' The id-to-position map is filled in the same pass, so it is complete before the
                ' index loops below read it.
                dg(Me.Nodes(i).id) = i
            Next
            lt = 0
            w = 0
            Dim s1 As Double
            Dim nodeColor As System.Drawing.Color
            For i As Integer = 0 To Me.Nodes.Count - 1
                ' A series colour is used only when ColorValues1 has exactly one value per node.
                ' The other series are indexed by the same i, so whichever one is selected also
                ' needs at least Nodes.Count entries.
                If Me.ColorValues1.Count = Me.Nodes.Count Then

                    ' SelectedNode picks the value series and the min/max pair passed to
                    ' ColorMath. Cases 0 to 5 use ColorValues1..6 with Min1..Max6. Cases 6 to 8
                    ' use the displacement series, and these same pairs are what getminValue and
                    ' getmaxValue report.
                    If UnitConversions.SelectedNode = 0 Then
                        nodeColor = ColorMath.getColor(Me.ColorValues1(i), Me.Min1, Me.Max1, False)
                        s1 = ColorMath.getColorBarPosition(Me.ColorValues1(i), Me.Min1, Me.Max1, False)
                    ElseIf UnitConversions.SelectedNode = 1 Then
                        nodeColor = ColorMath.getColor(Me.ColorValues2(i), Me.Min2, Me.Max2, False)
                        s1 = ColorMath.getColorBarPosition(Me.ColorValues2(i), Me.Min2, Me.Max2, False)
                    ElseIf UnitConversions.SelectedNode = 2 Then
                        nodeColor = ColorMath.getColor(Me.ColorValues3(i), Me.Min3, Me.Max3, False)
                        s1 = ColorMath.getColorBarPosition(Me.ColorValues3(i), Me.Min3, Me.Max3, False)
                    ElseIf UnitConversions.SelectedNode = 3 Then
                        nodeColor = ColorMath.getColor(Me.ColorValues4(i), Me.Min4, Me.Max4, False)
                        s1 = ColorMath.getColorBarPosition(Me.ColorValues4(i), Me.Min4, Me.Max4, False)
                    ElseIf UnitConversions.SelectedNode = 4 Then
                        nodeColor = ColorMath.getColor(Me.ColorValues5(i), Me.Min5, Me.Max5, False)
                        s1 = ColorMath.getColorBarPosition(Me.ColorValues5(i), Me.Min5, Me.Max5, False)
                    ElseIf UnitConversions.SelectedNode = 5 Then
                        nodeColor = ColorMath.getColor(Me.ColorValues6(i), Me.Min6, Me.Max6, False)
                        s1 = ColorMath.getColorBarPosition(Me.ColorValues6(i), Me.Min6, Me.Max6, False)

                    ElseIf UnitConversions.SelectedNode = 6 Then
                        nodeColor = ColorMath.getColor(DisplacementX(i), DisplacementXMin, Dxmax, False)
                        s1 = ColorMath.getColorBarPosition(DisplacementX(i), DisplacementXMin, Dxmax, False)
                    ElseIf UnitConversions.SelectedNode = 7 Then
                        nodeColor = ColorMath.getColor(DisplacementY(i), DisplacementYMin, Dymax, False)
                        s1 = ColorMath.getColorBarPosition(DisplacementY(i), DisplacementYMin, Dymax, False)
                    ElseIf UnitConversions.SelectedNode = 8 Then
                        nodeColor = ColorMath.getColor(DisplacementZ(i), DisplacementZMin, DisplacementZMax, False)
                        s1 = ColorMath.getColorBarPosition(DisplacementZ(i), DisplacementZMin, DisplacementZMax, False)

                    Else
                        ' Any SelectedNode outside 0..8 falls back to SaddleBrown at the middle of
                        ' the colour bar.
                        s1 = 0.5
                        nodeColor = Color.SaddleBrown
                    End If
                Else
                    ' When the series length does not match the node count, every node gets the
                    ' same SaddleBrown fallback.
                    s1 = 0.5
                    nodeColor = Color.SaddleBrown
                End If
                ' This depth test runs after the series choice and overrides it. Every node with z
                ' above -22.5 is drawn SaddleBrown at bar position 0.5, so only nodes at or below
                ' -22.5 keep the series colour.
                If Me.Nodes(i).z > (-22.5) Then
                    s1 = 0.5
                    nodeColor = Color.SaddleBrown
                ElseIf Me.Nodes(i).z > (-20.5) Then
                    s1 = 0.5
                    nodeColor = Color.YellowGreen
                ElseIf Me.Nodes(i).z > (-8.5) Then
                    s1 = 0.5
                    nodeColor = Color.Violet
                End If

                ' Colour bytes are scaled into 0..1 floats. For example, SaddleBrown (139, 69, 19)
                ' gives about 0.545, 0.271 and 0.075.
                cdg.colors(lt) = nodeColor.R / 255
                cdg.colors(lt + 1) = nodeColor.G / 255
                cdg.colors(lt + 2) = nodeColor.B / 255
                ' The bar position is clamped into [0.01, 0.99], so values outside the min/max
                ' range still land on the bar's ends. The second texcoord is a fixed 0.1 for every
                ' node.
                cdg.texcoords(w) = Math.Min(Math.Max(s1, 0.01), 0.99)
                cdg.texcoords(w + 1) = 0.1

                lt = lt + 3
                w = w + 2
            Next
            ' Each brick takes 24 solid indices. Node1..node4 form one face, node5..node8 the
            ' opposite face, and the next four groups join matching edges of those two faces.
            cdg.indices = New Integer(24 * Me.Bricks.Count - 1) {}
            lt = 0
            ' Brick node ids are turned into vertex positions through dg. An id larger than the
            ' last node's id throws IndexOutOfRangeException.
            For i As Integer = 0 To Me.Bricks.Count - 1
                cdg.indices(lt) = dg(Me.Bricks(i).Node1)
                cdg.indices(lt + 1) = dg(Me.Bricks(i).node2)
                cdg.indices(lt + 2) = dg(Me.Bricks(i).node3)
                cdg.indices(lt + 3) = dg(Me.Bricks(i).node4)

                cdg.indices(lt + 4) = dg(Me.Bricks(i).node5)
                cdg.indices(lt + 5) = dg(Me.Bricks(i).node6)
                cdg.indices(lt + 6) = dg(Me.Bricks(i).node7)
                cdg.indices(lt + 7) = dg(Me.Bricks(i).node8)

                ' Each side face pairs one edge of the first face with the matching edge of the
                ' second. For example, Node1-node2 joins node6-node5, listed in reverse so the
                ' four corners go round the face.
                cdg.indices(lt + 8) = dg(Me.Bricks(i).Node1)
                cdg.indices(lt + 9) = dg(Me.Bricks(i).node2)
                cdg.indices(lt + 10) = dg(Me.Bricks(i).node6)
                cdg.indices(lt + 11) = dg(Me.Bricks(i).node5)

                cdg.indices(lt + 12) = dg(Me.Bricks(i).node2)
                cdg.indices(lt + 13) = dg(Me.Bricks(i).node3)
                cdg.indices(lt + 14) = dg(Me.Bricks(i).node7)
                cdg.indices(lt + 15) = dg(Me.Bricks(i).node6)

                cdg.indices(lt + 16) = dg(Me.Bricks(i).node3)
                cdg.indices(lt + 17) = dg(Me.Bricks(i).node4)
                cdg.indices(lt + 18) = dg(Me.Bricks(i).node8)
                cdg.indices(lt + 19) = dg(Me.Bricks(i).node7)

                cdg.indices(lt + 20) = dg(Me.Bricks(i).node4)
                cdg.indices(lt + 21) = dg(Me.Bricks(i).Node1)
                cdg.indices(lt + 22) = dg(Me.Bricks(i).node5)
                cdg.indices(lt + 23) = dg(Me.Bricks(i).node8)
                lt = lt + 24
            Next

            ' Wirecolors is allocated but never written, so every wire colour stays 0.
            cdg.Wirecolors = New Single(3 * Me.Nodes.Count - 1) {}
            ' The wire indices are read as pairs, each pair being one edge. That makes 12 edges
            ' per brick, which fills exactly 24 slots.
            cdg.Wireindices = New Integer(24 * Me.Bricks.Count - 1) {}

            lt = 0
            ' The first four pairs ring node1..node4, the next four ring node5..node8, and the
            ' last four join each lower corner to the upper corner with the same position.
            For i As Integer = 0 To Me.Bricks.Count - 1
                cdg.Wireindices(lt) = dg(Me.Bricks(i).Node1)
                cdg.Wireindices(lt + 1) = dg(Me.Bricks(i).node2)

                cdg.Wireindices(lt + 2) = dg(Me.Bricks(i).node2)
                cdg.Wireindices(lt + 3) = dg(Me.Bricks(i).node3)

                cdg.Wireindices(lt + 4) = dg(Me.Bricks(i).node3)
                cdg.Wireindices(lt + 5) = dg(Me.Bricks(i).node4)

                cdg.Wireindices(lt + 6) = dg(Me.Bricks(i).node4)
                cdg.Wireindices(lt + 7) = dg(Me.Bricks(i).Node1)

                cdg.Wireindices(lt + 8) = dg(Me.Bricks(i).node5)
                cdg.Wireindices(lt + 9) = dg(Me.Bricks(i).node6)

                cdg.Wireindices(lt + 10) = dg(Me.Bricks(i).node6)
                cdg.Wireindices(lt + 11) = dg(Me.Bricks(i).node7)

                cdg.Wireindices(lt + 12) = dg(Me.Bricks(i).node7)
                cdg.Wireindices(lt + 13) = dg(Me.Bricks(i).node8)

                cdg.Wireindices(lt + 14) = dg(Me.Bricks(i).node8)
                cdg.Wireindices(lt + 15) = dg(Me.Bricks(i).node5)

                cdg.Wireindices(lt + 16) = dg(Me.Bricks(i).Node1)
                cdg.Wireindices(lt + 17) = dg(Me.Bricks(i).node5)

                cdg.Wireindices(lt + 18) = dg(Me.Bricks(i).node2)
                cdg.Wireindices(lt + 19) = dg(Me.Bricks(i).node6)

                cdg.Wireindices(lt + 20) = dg(Me.Bricks(i).node3)
                cdg.Wireindices(lt + 21) = dg(Me.Bricks(i).node7)

                cdg.Wireindices(lt + 22) = dg(Me.Bricks(i).node4)
                cdg.Wireindices(lt + 23) = dg(Me.Bricks(i).node8)
                lt = lt + 24
            Next
            Return cdg
        End Function

        ''' <summary>
        ''' Returns a factor that makes the largest displacement magnitude equal 9 display units. It
        ''' takes the largest absolute value among the six extremes. For example, extremes of 0.02
        ''' and -0.03 with smaller others give 9 / 0.03 = 300. When all six are zero, the Double
        ''' division gives positive infinity.
        ''' </summary>
        Function getDeformScale()
            Return 9 / Math.Max(Math.Max(Math.Max(Math.Abs(Dxmax), Math.Abs(DisplacementXMin)), Math.Max(Math.Abs(Dymax), Math.Abs(DisplacementYMin))), Math.Max(Math.Abs(DisplacementZMax), Math.Abs(DisplacementZMin)))
        End Function
        ''' <summary>
        ''' Builds the same buffers as update3d, with each position shifted by deformScale times
        ''' that node's displacement. The index and wire layouts are identical, so both meshes can
        ''' share topology. The colours are written as zero and the depth-band override is absent.
        ''' </summary>
        Function update3dDeform(ByRef offsetX As Double, ByRef offsetY As Double, ByRef offsetZ As Double, ByRef deformScale As Double)

            Dim cdg As New HelixPile.GraphicsObjectInt
            ' This has the same id-to-position map and the same preconditions as in update3d:
            ' Nodes must be non-empty, and the last node's id must be the largest.
            Dim dg(Me.Nodes(Me.Nodes.Count - 1).id) As Integer

            cdg.vertices = New Single(3 * Me.Nodes.Count - 1) {}
            cdg.Wirevertices = New Single(3 * Me.Nodes.Count - 1) {}
            cdg.colors = New Single(3 * Me.Nodes.Count - 1) {}
            cdg.texcoords = New Single(2 * Me.Nodes.Count - 1) {}
            Dim lt As Integer = 0
            Dim w As Integer
            For i As Integer = 0 To Me.Nodes.Count - 1
                ' Each axis adds the scaled displacement to the shifted coordinate. For example, x
                ' = 1, offsetX = 0, deformScale = 300 and DisplacementX = 0.01 give 4.
                ' DisplacementX, DisplacementY and DisplacementZ each need at least Nodes.Count
                ' entries.
                cdg.vertices(lt) = Me.Nodes(i).x + offsetX + deformScale * DisplacementX(i)
                cdg.vertices(lt + 1) = Me.Nodes(i).y + offsetY + deformScale * DisplacementY(i)
                cdg.vertices(lt + 2) = Me.Nodes(i).z + offsetZ + deformScale * DisplacementZ(i)

                cdg.Wirevertices(lt) = Me.Nodes(i).x + offsetX + deformScale * DisplacementX(i)
                cdg.Wirevertices(lt + 1) = Me.Nodes(i).y + offsetY + deformScale * DisplacementY(i)
                cdg.Wirevertices(lt + 2) = Me.Nodes(i).z + offsetZ + deformScale * DisplacementZ(i)

                lt = lt + 3
                dg(Me.Nodes(i).id) = i
            Next
            lt = 0
            w = 0
            Dim s1 As Double
            Dim nodeColor As System.Drawing.Color
            For i As Integer = 0 To Me.Nodes.Count - 1
                ' The series and range selection matches update3d case for case. Only the
                ' resulting bar position is stored, because the RGB values written below are zero.
                If Me.ColorValues1.Count = Me.Nodes.Count Then
                    If UnitConversions.SelectedNode = 0 Then
                        nodeColor = ColorMath.getColor(Me.ColorValues1(i), Me.Min1, Me.Max1, False)
                        s1 = ColorMath.getColorBarPosition(Me.ColorValues1(i), Me.Min1, Me.Max1, False)
                    ElseIf UnitConversions.SelectedNode = 1 Then
                        nodeColor = ColorMath.getColor(Me.ColorValues2(i), Me.Min2, Me.Max2, False)
                        s1 = ColorMath.getColorBarPosition(Me.ColorValues2(i), Me.Min2, Me.Max2, False)
                    ElseIf UnitConversions.SelectedNode = 2 Then
                        nodeColor = ColorMath.getColor(Me.ColorValues3(i), Me.Min3, Me.Max3, False)
                        s1 = ColorMath.getColorBarPosition(Me.ColorValues3(i), Me.Min3, Me.Max3, False)
                    ElseIf UnitConversions.SelectedNode = 3 Then
                        nodeColor = ColorMath.getColor(Me.ColorValues4(i), Me.Min4, Me.Max4, False)
                        s1 = ColorMath.getColorBarPosition(Me.ColorValues4(i), Me.Min4, Me.Max4, False)
                    ElseIf UnitConversions.SelectedNode = 4 Then
                        nodeColor = ColorMath.getColor(Me.ColorValues5(i), Me.Min5, Me.Max5, False)
                        s1 = ColorMath.getColorBarPosition(Me.ColorValues5(i), Me.Min5, Me.Max5, False)
                    ElseIf UnitConversions.SelectedNode = 5 Then
                        nodeColor = ColorMath.getColor(Me.ColorValues6(i), Me.Min6, Me.Max6, False)
                        s1 = ColorMath.getColorBarPosition(Me.ColorValues6(i), Me.Min6, Me.Max6, False)

                    ElseIf UnitConversions.SelectedNode = 6 Then
                        nodeColor = ColorMath.getColor(DisplacementX(i), DisplacementXMin, Dxmax, False)
                        s1 = ColorMath.getColorBarPosition(DisplacementX(i), DisplacementXMin, Dxmax, False)
                    ElseIf UnitConversions.SelectedNode = 7 Then
                        nodeColor = ColorMath.getColor(DisplacementY(i), DisplacementYMin, Dymax, False)
                        s1 = ColorMath.getColorBarPosition(DisplacementY(i), DisplacementYMin, Dymax, False)
                    ElseIf UnitConversions.SelectedNode = 8 Then
                        nodeColor = ColorMath.getColor(DisplacementZ(i), DisplacementZMin, DisplacementZMax, False)
                        s1 = ColorMath.getColorBarPosition(DisplacementZ(i), DisplacementZMin, DisplacementZMax, False)
                    Else
                        s1 = 0.5
                        nodeColor = Color.SaddleBrown
                    End If
                Else
                    s1 = 0.5
                    nodeColor = Color.SaddleBrown
                End If

                ' The vertex colours are left black, so any contour shading here has to come from
                ' the texcoords.
                cdg.colors(lt) = 0.0
                cdg.colors(lt + 1) = 0.0
                cdg.colors(lt + 2) = 0.0

                ' The clamp is [0.01, 0.99] with a fixed second coordinate of 0.1, the same as in
                ' update3d.
                cdg.texcoords(w) = Math.Min(Math.Max(s1, 0.01), 0.99)
                cdg.texcoords(w + 1) = 0.1

                lt = lt + 3
                w = w + 2
            Next
            ' The face ordering is the same as in update3d, six four-index faces per brick.
            cdg.indices = New Integer(24 * Me.Bricks.Count - 1) {}
            lt = 0
            For i As Integer = 0 To Me.Bricks.Count - 1
                cdg.indices(lt) = dg(Me.Bricks(i).Node1)
                cdg.indices(lt + 1) = dg(Me.Bricks(i).node2)
                cdg.indices(lt + 2) = dg(Me.Bricks(i).node3)
                cdg.indices(lt + 3) = dg(Me.Bricks(i).node4)

                cdg.indices(lt + 4) = dg(Me.Bricks(i).node5)
                cdg.indices(lt + 5) = dg(Me.Bricks(i).node6)
                cdg.indices(lt + 6) = dg(Me.Bricks(i).node7)
                cdg.indices(lt + 7) = dg(Me.Bricks(i).node8)

                cdg.indices(lt + 8) = dg(Me.Bricks(i).Node1)
                cdg.indices(lt + 9) = dg(Me.Bricks(i).node2)
                cdg.indices(lt + 10) = dg(Me.Bricks(i).node6)
                cdg.indices(lt + 11) = dg(Me.Bricks(i).node5)

                cdg.indices(lt + 12) = dg(Me.Bricks(i).node2)
                cdg.indices(lt + 13) = dg(Me.Bricks(i).node3)
                cdg.indices(lt + 14) = dg(Me.Bricks(i).node7)
                cdg.indices(lt + 15) = dg(Me.Bricks(i).node6)

                cdg.indices(lt + 16) = dg(Me.Bricks(i).node3)
                cdg.indices(lt + 17) = dg(Me.Bricks(i).node4)
                cdg.indices(lt + 18) = dg(Me.Bricks(i).node8)
                cdg.indices(lt + 19) = dg(Me.Bricks(i).node7)

                cdg.indices(lt + 20) = dg(Me.Bricks(i).node4)
                cdg.indices(lt + 21) = dg(Me.Bricks(i).Node1)
                cdg.indices(lt + 22) = dg(Me.Bricks(i).node5)
                cdg.indices(lt + 23) = dg(Me.Bricks(i).node8)
                lt = lt + 24
            Next

            ' Wirecolors again stays all zero, and the wire edge list repeats update3d's twelve
            ' edges per brick.
            cdg.Wirecolors = New Single(3 * Me.Nodes.Count - 1) {}
            cdg.Wireindices = New Integer(24 * Me.Bricks.Count - 1) {}

            lt = 0
            For i As Integer = 0 To Me.Bricks.Count - 1
                cdg.Wireindices(lt) = dg(Me.Bricks(i).Node1)
                cdg.Wireindices(lt + 1) = dg(Me.Bricks(i).node2)

                cdg.Wireindices(lt + 2) = dg(Me.Bricks(i).node2)
                cdg.Wireindices(lt + 3) = dg(Me.Bricks(i).node3)

                cdg.Wireindices(lt + 4) = dg(Me.Bricks(i).node3)
                cdg.Wireindices(lt + 5) = dg(Me.Bricks(i).node4)

                cdg.Wireindices(lt + 6) = dg(Me.Bricks(i).node4)
                cdg.Wireindices(lt + 7) = dg(Me.Bricks(i).Node1)

                cdg.Wireindices(lt + 8) = dg(Me.Bricks(i).node5)
                cdg.Wireindices(lt + 9) = dg(Me.Bricks(i).node6)

                cdg.Wireindices(lt + 10) = dg(Me.Bricks(i).node6)
                cdg.Wireindices(lt + 11) = dg(Me.Bricks(i).node7)

                cdg.Wireindices(lt + 12) = dg(Me.Bricks(i).node7)
                cdg.Wireindices(lt + 13) = dg(Me.Bricks(i).node8)

                cdg.Wireindices(lt + 14) = dg(Me.Bricks(i).node8)
                cdg.Wireindices(lt + 15) = dg(Me.Bricks(i).node5)

                cdg.Wireindices(lt + 16) = dg(Me.Bricks(i).Node1)
                cdg.Wireindices(lt + 17) = dg(Me.Bricks(i).node5)

                cdg.Wireindices(lt + 18) = dg(Me.Bricks(i).node2)
                cdg.Wireindices(lt + 19) = dg(Me.Bricks(i).node6)

                cdg.Wireindices(lt + 20) = dg(Me.Bricks(i).node3)
                cdg.Wireindices(lt + 21) = dg(Me.Bricks(i).node7)

                cdg.Wireindices(lt + 22) = dg(Me.Bricks(i).node4)
                cdg.Wireindices(lt + 23) = dg(Me.Bricks(i).node8)
                lt = lt + 24
            Next
            Return cdg
        End Function

        ''' <summary>
        ''' Returns a label for the series that SelectedNode picks, following the same 0..8
        ''' numbering as the colour selection. Any other value returns an empty string.
        ''' </summary>
        Function getDesctiption()
            If UnitConversions.SelectedNode = 0 Then
                Return "اج تنش مربوط به " + CountryLookup.GeneralInfo().c

            ElseIf UnitConversions.SelectedNode = 1 Then
                Return "کرنش   برش کل مربوط به  " + CountryLookup.GeneralInfo().c
            ElseIf UnitConversions.SelectedNode = 2 Then
                Return "کرنش   پارگی خمشی اصلی مربوط به " + CountryLookup.GeneralInfo().c
            ElseIf UnitConversions.SelectedNode = 3 Then

                Return "تغییر مکان y مربوط به" + CountryLookup.GeneralInfo().c

            ElseIf UnitConversions.SelectedNode = 4 Then
                Return "اج  تنش عمودی مربوط به " + CountryLookup.GeneralInfo().c
            ElseIf UnitConversions.SelectedNode = 5 Then
                Return "اج   برش ماکزیمم  مربوط به " + CountryLookup.GeneralInfo().c
            ElseIf UnitConversions.SelectedNode = 6 Then
                ' Cases 6 to 8 append GeneralInfo().d, while cases 0 to 5 append GeneralInfo().c.
                Return "تغییر مکان در جهت x مربوط به  " + CountryLookup.GeneralInfo().d

            ElseIf UnitConversions.SelectedNode = 7 Then
                Return "تغییر مکان در جهت y مربوط به  " + CountryLookup.GeneralInfo().d
            ElseIf UnitConversions.SelectedNode = 8 Then
                Return "تغییر مکان در جهت z مربوط به  " + CountryLookup.GeneralInfo().d

            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Returns the lower bound passed to ColorMath for the current SelectedNode, so a colour
        ''' bar can show the same range as the mesh. Any value outside 0..8 gives 0. With no
        ''' declared return type, callers receive Object.
        ''' </summary>
        Function getminValue()
            If UnitConversions.SelectedNode = 0 Then
                Return Me.Min1

            ElseIf UnitConversions.SelectedNode = 1 Then
                Return Me.Min2
            ElseIf UnitConversions.SelectedNode = 2 Then
                Return Me.Min3
            ElseIf UnitConversions.SelectedNode = 3 Then

                Return Me.Min4

            ElseIf UnitConversions.SelectedNode = 4 Then

                Return Me.Min5
            ElseIf UnitConversions.SelectedNode = 5 Then
                Return Me.Min6
            ElseIf UnitConversions.SelectedNode = 6 Then
                Return Me.DisplacementXMin

            ElseIf UnitConversions.SelectedNode = 7 Then
                Return Me.DisplacementYMin
            ElseIf UnitConversions.SelectedNode = 8 Then
                Return Me.DisplacementZMin

            Else
                Return 0
            End If
        End Function
        ''' <summary>
        ''' This is the upper-bound counterpart of getminValue. Cases 6 and 7 return Dxmax and
        ''' Dymax, the same maxima the colour loops use. Any other value outside 0..8 gives 0.
        ''' </summary>
        Function getmaxValue()
            If UnitConversions.SelectedNode = 0 Then
                Return Me.Max1

            ElseIf UnitConversions.SelectedNode = 1 Then
                Return Me.Max2
            ElseIf UnitConversions.SelectedNode = 2 Then
                Return Me.Max3
            ElseIf UnitConversions.SelectedNode = 3 Then

                Return Me.Max4

            ElseIf UnitConversions.SelectedNode = 4 Then
                Return Me.Max5
            ElseIf UnitConversions.SelectedNode = 5 Then
                Return Me.Max6
            ElseIf UnitConversions.SelectedNode = 6 Then

                Return Dxmax
            ElseIf UnitConversions.SelectedNode = 7 Then
                Return Dymax
            ElseIf UnitConversions.SelectedNode = 8 Then
                Return Me.DisplacementZMax

            Else
                Return 0
            End If
        End Function
    End Class


    ''' <summary>
    ''' These are plain public fields with no logic of their own. MyXML and Layers are created per
    ''' instance, so a new record never shares them with another.
    ''' </summary>
    Public Class PileRecord
        Public Depth, Height, Spacing, Radius, Thickness, OffsetD As Double
        Public Count As Integer
        Public MyXML As New FormulaFormatting.FractionBuilder
        Public Layers As New List(Of SlabReinforcement.SlabPoint)
        Public Bias, Scale As Double
    End Class

    ''' <summary>
    ''' This value type groups three LateralPileStagePYresults references. Copying a NodePoint
    ''' copies the references, not the results they point to.
    ''' </summary>
    Public Structure NodePoint
        Public Origin, Start, [End] As MOD_HelicalPileResults.LateralPileStagePYresults

    End Structure
End Module
