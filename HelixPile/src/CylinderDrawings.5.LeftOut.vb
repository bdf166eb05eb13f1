' Renders a helical pile in 3D by turning each of its parts into pipe-shaped meshes. draw3Dhelical
' looks up the anchor for the current pile and works out lengths and depths from Lfree, Lfix and
' fields of the pile. It then calls drawPipe once each for the shaft, grout, external pipe and
' reinforced concrete casing, and once per helix plate. drawPipe asks
' PlotRenderer.DrawSection3DPipe for a start section and further sections, copies their vertices,
' colours and indices into flat arrays on a GraphicsObjectInt, and draws that object straight
' away. FunDrawPipe builds the same mesh with its section positions rotated by the pile's tilt and
' plan angles, and returns the object without drawing it.
Partial Module CylinderDrawings
    Partial Public Class PileRenderer


        ''' <summary>
        ''' Every dimension is multiplied by CountryLookup.GeneralInfo.x before drawing, and the
        ''' main shaft runs from z downward for Lfree() + Lfix(). The parameters are untyped, so
        ''' they are Object and any arithmetic on them is late bound.
        ''' </summary>
        Public Sub draw3Dhelical(ByVal x, ByVal y, ByVal z, ByVal view)

            Dim j3 As Integer = Pile.Index

            ' Pile.Index picks the anchor whose section, casings and plates are drawn below.
            Dim anchor As MOD_Helical.Helical_Anchor = CountryLookup.HelicalAnchors(j3)

            ' All three recognised section types make the same gray shaft call. A SectionType
            ' matching none of them draws no shaft, but the grout, casings and plates below are
            ' still drawn.
            If anchor.SectionType = 0 Then
                ' Drawing anchor helical section
                drawPipe(anchor.Dp * CountryLookup.GeneralInfo.x, anchor.Tp * CountryLookup.GeneralInfo.x, Color.Gray, x, y, z, Lfree() + Lfix(), view)

            ElseIf anchor.SectionType = BinaryResources.GetInt(3) Then
                drawPipe(anchor.Dp * CountryLookup.GeneralInfo.x, anchor.Tp * CountryLookup.GeneralInfo.x, Color.Gray, x, y, z, Lfree() + Lfix(), view)

            ElseIf anchor.SectionType = 1 Then
                drawPipe(anchor.Dp * CountryLookup.GeneralInfo.x, anchor.Tp * CountryLookup.GeneralInfo.x, Color.Gray, x, y, z, Lfree() + Lfix(), view)
            End If


            ' Drawing Grout
            If Pile.ShaftIsGrouted Then
                ' Grout starts Lfree() below z and stops ShaftGrout_Offset short of the shaft end.
                ' For example, with Lfree 2, Lfix 5 and offset 1, lL_freetot is 6, so the grout
                ' pipe starts at z - 2 and has a length of 4. Its wall thickness is taken from the
                ' external pipe's Tp.
                Dim lL_freef As Double = Lfree()
                Dim lL_freetot As Double = Lfree() + Lfix() - Pile.ShaftGrout_Offset
                drawPipe(Pile.ShaftGroutDiameter * CountryLookup.GeneralInfo.x, anchor.ExternalPipe.Tp * CountryLookup.GeneralInfo.x, Color.LightGray, x, y, z - lL_freef, lL_freetot - lL_freef, view)
            End If

            ' Drawing the  EXTERNAL PIPE
            If anchor.HasExternalPipe Then

                ' The external pipe, and the casing below, both span Pile.Lexternal downward from
                ' z, whatever the shaft length is.
                Dim outerlength As Double = Pile.Lexternal

                drawPipe(anchor.ExternalPipe.Dp * CountryLookup.GeneralInfo.x, anchor.ExternalPipe.Tp * CountryLookup.GeneralInfo.x, Color.DarkGray, x, y, z, outerlength, view)

            End If

            ' Drawing the external RC
            If anchor.HasExternalRC Then

                Dim lL_rc As Double = Pile.Lexternal


                ' The casing uses RC.Height as its diameter, with a wall thickness proportional to
                ' that height through a factor read from BinaryResources.
                drawPipe(anchor.RC.Height * CountryLookup.GeneralInfo.x, anchor.RC.Height * BinaryResources.GetDouble(17) * CountryLookup.GeneralInfo.x, Color.LightGray, x, y, z, lL_rc, view)

            End If


            ' Drawing Extension
            ' loop over anchor helical elements

            For i = 0 To anchor.MyPlates.Count - 1

                ' Plate ring thickness is the difference between plate diameter Dh and shaft
                ' diameter Dp, divided by a factor from BinaryResources. It stays unscaled here
                ' and is multiplied by the scale only when passed to drawPipe.
                Dim Thickness As Double = (anchor.MyPlates(i).Dh - anchor.Dp) / BinaryResources.GetDouble(11)

                ' Offset has no initializer, so VB keeps its value from the previous loop pass.
                ' Each plate therefore sits at InitialOffset plus the S spacings of every later
                ' plate up to and including itself; the first plate's S is never read. With
                ' InitialOffset 0.5 and S values 0.3 and 0.4 for plates 1 and 2, the three plates
                ' sit at 0.5, 0.8 and 1.2.
                Dim Offset As Double

                If i = 0 Then
                    Offset = anchor.InitialOffset
                Else
                    Offset = Offset + anchor.MyPlates(i).S
                End If

                ' Plate positions are measured upward from the shaft bottom at z - Lfree() -
                ' Lfix(), and the plate's own Th becomes the drawn length.
                drawPipe(anchor.MyPlates(i).Dh * CountryLookup.GeneralInfo.x, Thickness * CountryLookup.GeneralInfo.x, Color.DarkGray, x, y, z - Lfree() - Lfix() + Offset, anchor.MyPlates(i).Th * CountryLookup.GeneralInfo.x, view)


            Next


        End Sub


        ''' <summary>
        ''' Draws a hollow tube whose first section is at z and whose further sections are at z -
        ''' length. The inner diameter passed on is the diameter minus thickness times a count from
        ''' BinaryResources. n sets how many sections are requested: one start section plus n - 1
        ''' more. The counters k, l, m and o are write positions into the vertex, colour,
        ''' triangle-index and wire-index arrays, and they keep growing across all sections.
        ''' </summary>
        Public Sub drawPipe(ByVal diameter, ByVal thickness, ByVal pipeColor, ByVal x, ByVal y, ByVal z, ByVal length, ByVal view)

            Dim graphicsobject As New GraphicsObjectInt


            Dim n As Integer = BinaryResources.GetInt(3)

            ' verticesalpha
            Dim verticesalpha As Double = BinaryResources.GetDouble(487)
            ' These counts, all scaled by verticesalpha, fix the array lengths below. If
            ' DrawSection3DPipe returns more entries than they allow, the copy loops throw
            ' IndexOutOfRangeException.
            Dim NumVertices As Integer = verticesalpha * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(43)
            Dim NumVerticesWire As Integer = verticesalpha * BinaryResources.GetDouble(15)
            Dim NumIndices As Integer = verticesalpha * BinaryResources.GetDouble(93)
            Dim NumIndicesWire As Integer = verticesalpha * BinaryResources.GetDouble(15)
            Dim WireIndexNumVertices As Integer = verticesalpha * BinaryResources.GetDouble(11)

            'verdeklarasies
            Dim VerticesRow(n * NumVertices - 1) As Single
            Dim VerticesRowWire(n * NumVertices - 1) As Single
            Dim ColorsRow(n * NumVertices - 1) As Single
            ' Sized as n blocks of NumVerticesWire plus n - 1 blocks of NumIndices. This matches
            ' one Sectionindices set per section and one SideIndices set per later section.
            Dim IndicesRow(n * NumVerticesWire + (n - 1) * NumIndices - 1) As Integer
            Dim WireColorsRow(n * NumVertices - 1) As Single
            ' Wire indices are copied from the first section and the last section, plus
            ' WireSideIndices from every later section. The size therefore allows n blocks of
            ' NumIndicesWire and n - 1 blocks of WireIndexNumVertices.
            Dim WireIndicesRow(n * NumIndicesWire + (n - 1) * WireIndexNumVertices - 1) As Integer


            'voorsiening
            Dim k As Integer = 0
            Dim l As Integer = 0
            Dim m As Integer = 0
            Dim o As Integer = 0
            'variable voorsiening
            Dim graphicsobjectpipe As SectionGraphicsStorage


            ' The first section is requested with index base 0 and the False flag. Only its
            ' section and wire indices are read, not its side indices.
            graphicsobjectpipe = PlotRenderer.DrawSection3DPipe(diameter, diameter - (BinaryResources.GetInt(3) * thickness), pipeColor, x, y, z, 0, False, 0, 0, 0, view, verticesalpha)

            graphicsobject.renderingStyle = graphicsobjectpipe.renderingstyle
            For varrow = 0 To graphicsobjectpipe.Sectionvertices.Count - 1

                ' Vertices and wire vertices share position k, so Wirevertices is read at exactly
                ' the same positions as Sectionvertices.
                VerticesRow(k) = graphicsobjectpipe.Sectionvertices(varrow)
                VerticesRowWire(k) = graphicsobjectpipe.Wirevertices(varrow)

                k = k + 1

                ColorsRow(l) = graphicsobjectpipe.Sectioncolors(varrow)

                l = l + 1
            Next

            For varrow = 0 To graphicsobjectpipe.Sectionindices.Count - 1

                IndicesRow(m) = graphicsobjectpipe.Sectionindices(varrow)

                m = m + 1
            Next

            For wirevarrow = 0 To graphicsobjectpipe.Wireindices.Count - 1

                WireIndicesRow(o) = graphicsobjectpipe.Wireindices(wirevarrow)

                o = o + 1
            Next

            For no = 1 To n - 1

                ' Each later section sits at z - length, is requested with the True flag, and gets
                ' an index base of NumVertices / GetDouble(43) times no. That base grows by the
                ' same step on every pass of the loop.
                graphicsobjectpipe = PlotRenderer.DrawSection3DPipe(diameter, diameter - (BinaryResources.GetInt(3) * thickness), pipeColor, x, y, z - length, NumVertices / BinaryResources.GetDouble(43) + (NumVertices / BinaryResources.GetDouble(43) * (no - 1)), True, 0, 0, 0, view, verticesalpha)


                For vernor = 0 To graphicsobjectpipe.Sectionvertices.Count - 1

                    VerticesRow(k) = graphicsobjectpipe.Sectionvertices(vernor)
                    VerticesRowWire(k) = graphicsobjectpipe.Wirevertices(vernor)

                    k = k + 1

                    ColorsRow(l) = graphicsobjectpipe.Sectioncolors(vernor)

                    l = l + 1

                Next

                For varrow = 0 To graphicsobjectpipe.Sectionindices.Count - 1

                    IndicesRow(m) = graphicsobjectpipe.Sectionindices(varrow)

                    m = m + 1
                Next
                For varrow = 0 To graphicsobjectpipe.SideIndices.Count - 1

                    IndicesRow(m) = graphicsobjectpipe.SideIndices(varrow)

                    m = m + 1
                Next

                ' Closing wire indices come only from the last section, while every later section
                ' adds its wire side indices.
                If no = n - 1 Then
                    For wirevarrow = 0 To graphicsobjectpipe.Wireindices.Count - 1

                        WireIndicesRow(o) = graphicsobjectpipe.Wireindices(wirevarrow)

                        o = o + 1
                    Next
                End If
                For wirevarrow = 0 To graphicsobjectpipe.WireSideIndices.Count - 1

                    WireIndicesRow(o) = graphicsobjectpipe.WireSideIndices(wirevarrow)

                    o = o + 1
                Next
            Next

            graphicsobject.vertices = VerticesRow
            graphicsobject.Wirevertices = VerticesRowWire
            graphicsobject.colors = ColorsRow
            graphicsobject.indices = IndicesRow
            graphicsobject.Wirecolors = WireColorsRow
            graphicsobject.Wireindices = WireIndicesRow


            ' The wireframe is drawn before the filled mesh, both from the arrays just assigned.
            graphicsobject.drawWire()
            graphicsobject.drawGraphics()


        End Sub

        ''' <summary>
        ''' Builds the same mesh as drawPipe but returns the GraphicsObjectInt undrawn, as an Object
        ''' since the return type is untyped. The first section is placed at z - length and each
        ''' later one at z - segmentLength. Each position is first computed on the vertical line
        ''' through (x, y, z) and then rotated about (x, y, z).
        ''' </summary>
        Public Function FunDrawPipe(ByVal diameter, ByVal thickness, ByVal pipeColor, ByVal x, ByVal y, ByVal z, ByVal length, ByVal segmentLength, ByVal view)

            Dim graphicsobject As New GraphicsObjectInt


            Dim n As Integer = BinaryResources.GetInt(3)

            ' verticesalpha
            Dim verticesalpha As Double = BinaryResources.GetDouble(487)
            Dim NumVertices As Integer = verticesalpha * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(43)
            Dim NumVerticesWire As Integer = verticesalpha * BinaryResources.GetDouble(15)
            Dim NumIndices As Integer = verticesalpha * BinaryResources.GetDouble(93)
            Dim NumIndicesWire As Integer = verticesalpha * BinaryResources.GetDouble(15)
            Dim WireIndexNumVertices As Integer = verticesalpha * BinaryResources.GetDouble(11)

            'verdeklarasies
            Dim VerticesRow(n * NumVertices - 1) As Single
            Dim VerticesRowWire(n * NumVertices - 1) As Single
            Dim ColorsRow(n * NumVertices - 1) As Single
            Dim IndicesRow(n * NumVerticesWire + (n - 1) * NumIndices - 1) As Integer
            Dim WireColorsRow(n * NumVertices - 1) As Single
            Dim WireIndicesRow(n * NumIndicesWire + (n - 1) * WireIndexNumVertices - 1) As Integer


            'voorsiening
            Dim k As Integer = 0
            Dim l As Integer = 0
            Dim m As Integer = 0
            Dim o As Integer = 0
            'variable voorsiening
            Dim graphicsobjectpipe As SectionGraphicsStorage

            Dim Endpointx As Double = x
            Dim Endpointy As Double = y
            Dim Endpointz As Double = z - length

            ' Tilt rotation applies only when Pile.Angle differs from a reference value from
            ' BinaryResources. The negated difference is turned into rotation units by further
            ' BinaryResources constants and passed as the middle rotation argument.
            If Me.Pile.Angle <> BinaryResources.GetDouble(198) Then
                PlotRenderer.rotatePoint(Endpointx, Endpointy, Endpointz, x, y, z, 0, -(Me.Pile.Angle - BinaryResources.GetDouble(198)) / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10), 0)
            End If
            ' Plan rotation applies only when AnglePlan differs from its reference value and Angle
            ' differs from its own, so an untilted pile is never turned in plan. It runs after the
            ' tilt and acts on the already tilted point, using the last rotation argument.
            If (Me.Pile.AnglePlan = BinaryResources.GetDouble(8)) = False And (Me.Pile.Angle = BinaryResources.GetDouble(198)) = False Then
                PlotRenderer.rotatePoint(Endpointx, Endpointy, Endpointz, x, y, z, 0, 0, Me.Pile.AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            End If

            graphicsobjectpipe = PlotRenderer.DrawSection3DPipe(diameter, diameter - (BinaryResources.GetInt(3) * thickness), pipeColor, Endpointx, Endpointy, Endpointz, 0, False, 0, 0, 0, view, verticesalpha)

            graphicsobject.renderingStyle = graphicsobjectpipe.renderingstyle
            For varrow = 0 To graphicsobjectpipe.Sectionvertices.Count - 1

                VerticesRow(k) = graphicsobjectpipe.Sectionvertices(varrow)
                VerticesRowWire(k) = graphicsobjectpipe.Wirevertices(varrow)

                k = k + 1

                ColorsRow(l) = graphicsobjectpipe.Sectioncolors(varrow)

                l = l + 1
            Next

            For varrow = 0 To graphicsobjectpipe.Sectionindices.Count - 1

                IndicesRow(m) = graphicsobjectpipe.Sectionindices(varrow)

                m = m + 1
            Next

            For wirevarrow = 0 To graphicsobjectpipe.Wireindices.Count - 1

                WireIndicesRow(o) = graphicsobjectpipe.Wireindices(wirevarrow)

                o = o + 1
            Next

            For no = 1 To n - 1

                ' Reset on each pass so that every section is rotated from its unrotated position,
                ' not from the previous section's rotated result held in these variables.
                Endpointx = x
                Endpointy = y
                Endpointz = z - segmentLength
                If Me.Pile.Angle <> BinaryResources.GetDouble(198) Then
                    PlotRenderer.rotatePoint(Endpointx, Endpointy, Endpointz, x, y, z, 0, -(Me.Pile.Angle - BinaryResources.GetDouble(198)) / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10), 0)
                End If
                If (Me.Pile.AnglePlan = BinaryResources.GetDouble(8)) = False And (Me.Pile.Angle = BinaryResources.GetDouble(198)) = False Then
                    PlotRenderer.rotatePoint(Endpointx, Endpointy, Endpointz, x, y, z, 0, 0, Me.Pile.AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
                End If


                ' The index base follows the same rule as in drawPipe, but the position is the
                ' rotated end point.
                graphicsobjectpipe = PlotRenderer.DrawSection3DPipe(diameter, diameter - (BinaryResources.GetInt(3) * thickness), pipeColor, Endpointx, Endpointy, Endpointz, NumVertices / BinaryResources.GetDouble(43) + (NumVertices / BinaryResources.GetDouble(43) * (no - 1)), True, 0, 0, 0, view, verticesalpha)


                For vernor = 0 To graphicsobjectpipe.Sectionvertices.Count - 1

                    VerticesRow(k) = graphicsobjectpipe.Sectionvertices(vernor)
                    VerticesRowWire(k) = graphicsobjectpipe.Wirevertices(vernor)

                    k = k + 1

                    ColorsRow(l) = graphicsobjectpipe.Sectioncolors(vernor)

                    l = l + 1

                Next

                For varrow = 0 To graphicsobjectpipe.Sectionindices.Count - 1

                    IndicesRow(m) = graphicsobjectpipe.Sectionindices(varrow)

                    m = m + 1
                Next
                For varrow = 0 To graphicsobjectpipe.SideIndices.Count - 1

                    IndicesRow(m) = graphicsobjectpipe.SideIndices(varrow)

                    m = m + 1
                Next

                If no = n - 1 Then
                    For wirevarrow = 0 To graphicsobjectpipe.Wireindices.Count - 1

                        WireIndicesRow(o) = graphicsobjectpipe.Wireindices(wirevarrow)

                        o = o + 1
                    Next
                End If
                For wirevarrow = 0 To graphicsobjectpipe.WireSideIndices.Count - 1

                    WireIndicesRow(o) = graphicsobjectpipe.WireSideIndices(wirevarrow)

                    o = o + 1
                Next

            Next

            graphicsobject.vertices = VerticesRow
            graphicsobject.Wirevertices = VerticesRowWire
            graphicsobject.colors = ColorsRow
            graphicsobject.indices = IndicesRow
            graphicsobject.Wirecolors = WireColorsRow
            graphicsobject.Wireindices = WireIndicesRow

            ' Nothing is rendered here; the caller must draw or keep the returned object.
            Return graphicsobject
        End Function

    End Class

End Module
