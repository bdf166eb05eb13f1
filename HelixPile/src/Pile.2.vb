' Renders pile geometry as indexed 3D meshes. One routine sweeps a non-helical cross-section
' through the displaced positions of a stage's stress points to show the deformed shape. The other
' joins two hollow circular rings into a straight pipe length. Both follow the same pattern:
' obtain a SectionGraphicsStorage for each section, append its vertices, colours and indices into
' flat arrays sized up front, and give each later section a vertex offset so its indices point
' past the earlier sections. The arrays then go to a GraphicsObjectInt, with drawWire called
' before drawGraphics.
Imports vb = Microsoft.VisualBasic
Imports System.Math
Imports RenveVo
Imports RenveVoMathClasses
Imports RenveVoModelClasses
Imports DataStructureModule
Imports MOD_HelicalPileResults
Imports MOD_Helical
Imports MODELER.Pile


Partial Module MOD_PileClass

    Partial Public Class Pile

        ''' <summary>
        ''' Draws the deformed pile for load stage istg, building one mesh per segment of MyPile.Li.
        ''' The point (xc, yc, zc) is where stress-point distances are measured from, and scale
        ''' magnifies both displacements and rotations.
        ''' </summary>
        Public Sub draw3dNHdeformed(ByVal xc, ByVal yc, ByVal zc, ByVal scale, ByVal istg)

            ' here xc, yc, zc are the center of section

            Dim ii As Integer
            Dim li As Double

            ii = 0

            For i = 0 To MyPile.Li.Count - 1

                Dim listselectedPoints As New List(Of Integer)

                For j = 0 To (MyRes.StressPoints(istg).X3D.Count - 1)

                    ' Distance from the reference point decides which segment a stress point
                    ' belongs to. Rounding both sides to 7 decimals keeps floating-point noise
                    ' from dropping points that sit on a range end, and since both ends are
                    ' inclusive, a point at a boundary value is taken by every segment whose range
                    ' contains it.
                    li = Math.Sqrt((MyRes.StressPoints(istg).X3D(j) - xc) ^ 2 + (MyRes.StressPoints(istg).Y3D(j) - yc) ^ 2 + (MyRes.StressPoints(istg).Z3D(j) - zc) ^ 2)

                    If Round(li, 7) >= Round(MyPile.Li(i).Li, 7) And Round(li, 7) <= Round(MyPile.Li(i).Lf, 7) Then
                        listselectedPoints.Add(j)
                    End If

                Next

                Dim sectionGraphicObject As New GraphicsObjectInt
                Dim totalNumberOVertexes As Integer

                ' The number of selected points is the number of sections swept for this segment.
                ' At least one point is needed, because the first selected point is read below
                ' without a check.
                totalNumberOVertexes = listselectedPoints.Count

                Dim baseSection As Object = ModMain.NonHelicalSections(MyPile.Li(i).NonHelicalIndex)
                ' adjustNumVertexes runs before the counts below are read, since every array size
                ' depends on numVertex, numIndices and their side and wire counterparts.
                baseSection.adjustNumVertexes()

                Dim vertexes(totalNumberOVertexes * baseSection.numVertex - 1) As Single
                Dim wireverts_2(totalNumberOVertexes * baseSection.numVertex - 1) As Single
                Dim verticescolors(totalNumberOVertexes * baseSection.numVertex - 1) As Single
                ' Each section contributes its own indices and each consecutive pair adds one band
                ' of side indices; for example, 4 sections need 4*numIndices + 3*numSideNdices
                ' entries.
                Dim indexes(totalNumberOVertexes * baseSection.numIndices + (totalNumberOVertexes - 1) * baseSection.numSideNdices - 1) As Integer
                Dim wireColors(totalNumberOVertexes * baseSection.numVertex - 1) As Single
                Dim Wireindices(totalNumberOVertexes * baseSection.numWireIndices + (totalNumberOVertexes - 1) * baseSection.numWireSideIndices - 1) As Integer

                Dim indexvert As Integer
                indexvert = 0
                Dim indexColor As Integer
                indexColor = 0
                Dim indexindex As Integer
                indexindex = 0
                Dim indexWireIndex As Integer
                indexWireIndex = 0

                Dim xd As Double
                Dim yd As Double
                Dim zd As Double
                Dim x1 As Double
                Dim x2 As Double
                Dim x3 As Double

                xd = MyRes.StressPoints(istg).PYpileRES3D(listselectedPoints(0)).DX
                yd = MyRes.StressPoints(istg).PYpileRES3D(listselectedPoints(0)).DY
                zd = MyRes.StressPoints(istg).PYpileRES3D(listselectedPoints(0)).DZ

                ' When Angle() is not 90, the displacement is rotated by (MyPile.Angle - 90)
                ' degrees converted to radians; for example, an angle of 60 gives -30 degrees,
                ' about -0.5236 rad.
                If Angle() <> 90 Then

                    PlotRenderer.rotatePoint(xd, yd, zd, 0, 0, 0, 0, (MyPile.Angle - 90) / 360.0 * 2.0 * PI, 0)

                End If

                ' The drawn position is the undeformed stress point plus its displacement
                ' magnified by scale.
                x1 = MyRes.StressPoints(istg).X3D(listselectedPoints(0)) + scale * xd
                x2 = MyRes.StressPoints(istg).Y3D(listselectedPoints(0)) + scale * yd
                x3 = MyRes.StressPoints(istg).Z3D(listselectedPoints(0)) + scale * zd

                Dim RX, RY, RZ As Double

                ' Rotations are scaled by the same factor, so the section tilt is exaggerated in
                ' step with the deflection.
                RX = scale * MyRes.StressPoints(istg).PYpileRES3D(listselectedPoints(0)).RX
                RY = scale * MyRes.StressPoints(istg).PYpileRES3D(listselectedPoints(0)).RY
                RZ = scale * MyRes.StressPoints(istg).PYpileRES3D(listselectedPoints(0)).RZ

                ' The first section gets vertex offset 0 and False. No side indices are copied for
                ' it, since there is no earlier section to join.
                Dim Graphicsection As SectionGraphicsStorage = baseSection.DrawSection3D(x1, x2, x3, 0, False, RX, RY, RZ, ii)

                sectionGraphicObject.renderingStyle = Graphicsection.renderingstyle

                For j = 0 To Graphicsection.Sectionvertices.Count - 1
                    vertexes(indexvert) = Graphicsection.Sectionvertices(j)
                    wireverts_2(indexvert) = Graphicsection.Wirevertices(j)
                    indexvert = indexvert + 1
                    verticescolors(indexColor) = Graphicsection.Sectioncolors(j)
                    indexColor = indexColor + 1
                Next

                For j = 0 To Graphicsection.Sectionindices.Count - 1
                    indexes(indexindex) = Graphicsection.Sectionindices(j)
                    indexindex = indexindex + 1
                Next

                ' The wire indices of the first section's own outline go in here.
                For j = 0 To Graphicsection.Wireindices.Count - 1
                    Wireindices(indexWireIndex) = Graphicsection.Wireindices(j)
                    indexWireIndex = indexWireIndex + 1
                Next

                For j = 1 To totalNumberOVertexes - 1

                    xd = MyRes.StressPoints(istg).PYpileRES3D(listselectedPoints(j)).DX
                    yd = MyRes.StressPoints(istg).PYpileRES3D(listselectedPoints(j)).DY
                    zd = MyRes.StressPoints(istg).PYpileRES3D(listselectedPoints(j)).DZ

                    If Angle() <> 90 Then

                        PlotRenderer.rotatePoint(xd, yd, zd, 0, 0, 0, 0, (MyPile.Angle - 90) / 360.0 * 2.0 * PI, 0)

                    End If

                    x1 = MyRes.StressPoints(istg).X3D(listselectedPoints(j)) + scale * xd
                    x2 = MyRes.StressPoints(istg).Y3D(listselectedPoints(j)) + scale * yd
                    x3 = MyRes.StressPoints(istg).Z3D(listselectedPoints(j)) + scale * zd

                    RX = scale * MyRes.StressPoints(istg).PYpileRES3D(listselectedPoints(j)).RX
                    RY = scale * MyRes.StressPoints(istg).PYpileRES3D(listselectedPoints(j)).RY
                    RZ = scale * MyRes.StressPoints(istg).PYpileRES3D(listselectedPoints(j)).RZ

                    ' The offset works out to j*numVertex/3, the number of vertices already stored
                    ' (numVertex counts floats, three per vertex). For example, numVertex 48 gives
                    ' offsets 16, 32 and 48 for j = 1, 2 and 3, so this section's indices refer to
                    ' its own vertices.
                    Graphicsection = baseSection.DrawSection3D(x1, x2, x3, baseSection.numVertex / 3 + (baseSection.numVertex / 3 * (j - 1)), True, RX, RY, RZ, ii)


                    For k = 0 To Graphicsection.Sectionvertices.Count - 1
                        vertexes(indexvert) = Graphicsection.Sectionvertices(k)
                        wireverts_2(indexvert) = Graphicsection.Wirevertices(k)
                        indexvert = indexvert + 1
                        verticescolors(indexColor) = Graphicsection.Sectioncolors(k)
                        indexColor = indexColor + 1
                    Next

                    For k = 0 To Graphicsection.Sectionindices.Count - 1
                        indexes(indexindex) = Graphicsection.Sectionindices(k)
                        indexindex = indexindex + 1

                    Next

                    ' Side indices join this section to the previous one, filling one of the (n-1)
                    ' side bands reserved in indexes.
                    For k = 0 To Graphicsection.SideIndices.Count - 1
                        indexes(indexindex) = Graphicsection.SideIndices(k)
                        indexindex = indexindex + 1
                    Next


                    ' Of the later sections, only the last adds its own outline wire indices, so
                    ' the wireframe shows the two end outlines plus the connecting lines.
                    If j = totalNumberOVertexes - 1 Then

                        For k = 0 To Graphicsection.Wireindices.Count - 1
                            Wireindices(indexWireIndex) = Graphicsection.Wireindices(k)
                            indexWireIndex = indexWireIndex + 1
                        Next

                    End If

                    ' Wire side lines are appended for every joined pair of sections.
                    For k = 0 To Graphicsection.WireSideIndices.Count - 1
                        Wireindices(indexWireIndex) = Graphicsection.WireSideIndices(k)
                        indexWireIndex = indexWireIndex + 1
                    Next

                Next

                sectionGraphicObject.vertices = vertexes
                sectionGraphicObject.Wirevertices = wireverts_2
                sectionGraphicObject.colors = verticescolors
                sectionGraphicObject.indices = indexes
                sectionGraphicObject.Wirecolors = wireColors
                sectionGraphicObject.Wireindices = Wireindices

                ' Both draw calls run once per pile segment, so each segment is rendered as a
                ' separate graphics object.
                sectionGraphicObject.drawWire()
                sectionGraphicObject.drawGraphics()


            Next

        End Sub

        ''' <summary>
        ''' Draws a straight hollow circular tube of outer diameter D and wall thickness th, centred
        ''' on xc, yc and running from z = zc to z = zc - L, with all rotations zero.
        ''' </summary>
        Public Sub drawPipe(ByVal D, ByVal th, ByVal color, ByVal xc, ByVal yc, ByVal zc, ByVal L, ByVal wireoffset)

            ' here xc, yc, zc are the center of section


            Dim i As Integer ' for couning


            Dim sectionGraphicObject As New GraphicsObjectInt ' All section relevant graphic will be created and store here

            Dim numberOFSegments As Integer = 2

            ' Sets the number of angular divisions around the circumference, and every count below
            ' scales with it. For example, 16 gives 96 floats per ring, 64 cap indices, 128 side
            ' indices and 32 wire side indices.
            Dim anglepects As Double = 16
            Dim numIndicesPerSegments As Integer = (anglepects * 2 * 3)
            Dim numIdicesForWireVisibility As Integer = (anglepects * 4)

            Dim numSideIndicesPerSegments As Integer = (anglepects * 8)
            Dim numIdicesForSideWireVisibility As Integer = (anglepects * 4)


            Dim numWireSideIndicesPerSegments As Integer = (anglepects * 2)

            ' With 16 divisions, the vertex, colour and wire-vertex arrays hold 2*96 = 192 floats,
            ' indexes holds 2*64 + 128 = 256 entries, and Wireindices holds 2*64 + 32 = 160.
            Dim vertexes(((numberOFSegments * numIndicesPerSegments) - 1)) As Single
            Dim wireverts_2(numberOFSegments * numIndicesPerSegments - 1) As Single
            Dim verticescolors((numberOFSegments * numIndicesPerSegments) - 1) As Single
            Dim indexes(((numberOFSegments * numIdicesForWireVisibility) + ((numberOFSegments - 1) * numSideIndicesPerSegments) - 1)) As Integer
            Dim wireColors(numberOFSegments * numIndicesPerSegments - 1) As Single
            Dim Wireindices(((numberOFSegments * numIdicesForSideWireVisibility) + ((numberOFSegments - 1) * numWireSideIndicesPerSegments) - 1)) As Integer

            Dim indexvert As Integer = 0
            Dim indexColor As Integer = 0
            Dim indexindex As Integer = 0
            Dim indexWireIndex As Integer = 0


            ' The inner diameter is D - 2*th. The first ring sits at zc with vertex offset 0 and
            ' False, so it carries no side indices.
            Dim Graphicsection As SectionGraphicsStorage = PlotRenderer.DrawSection3DPipe(D, D - 2 * th, color, xc, yc, zc, 0, False, 0, 0, 0, wireoffset, anglepects)


            sectionGraphicObject.renderingStyle = Graphicsection.renderingstyle


            For i = 0 To Graphicsection.Sectionvertices.Count - 1
                vertexes(indexvert) = Graphicsection.Sectionvertices(i)
                wireverts_2(indexvert) = Graphicsection.Wirevertices(i)
                indexvert = indexvert + 1
                verticescolors(indexColor) = Graphicsection.Sectioncolors(i)
                indexColor = indexColor + 1
            Next


            For i = 0 To Graphicsection.Sectionindices.Count - 1
                indexes(indexindex) = Graphicsection.Sectionindices(i)
                indexindex = indexindex + 1
            Next

            For i = 0 To Graphicsection.Wireindices.Count - 1
                Wireindices(indexWireIndex) = Graphicsection.Wireindices(i)
                indexWireIndex = indexWireIndex + 1
            Next


            ' With numberOFSegments fixed at 2, this loop runs once and builds only the far ring.
            For i = 1 To numberOFSegments - 1

                ' The far ring is placed L below the first. Its offset is 96/3 = 32, which treats
                ' numIndicesPerSegments as the float count of one ring at three floats per vertex,
                ' so its indices skip the first ring's vertices.
                Graphicsection = PlotRenderer.DrawSection3DPipe(D, D - 2 * th, color, xc, yc, zc - L, numIndicesPerSegments / 3 + (numIndicesPerSegments / 3 * (i - 1)), True, 0, 0, 0, wireoffset, anglepects)


                For j = 0 To Graphicsection.Sectionvertices.Count - 1
                    vertexes(indexvert) = Graphicsection.Sectionvertices(j)
                    wireverts_2(indexvert) = Graphicsection.Wirevertices(j)
                    indexvert = indexvert + 1
                    verticescolors(indexColor) = Graphicsection.Sectioncolors(j)
                    indexColor = indexColor + 1
                Next

                For j = 0 To Graphicsection.Sectionindices.Count - 1
                    indexes(indexindex) = Graphicsection.Sectionindices(j)
                    indexindex = indexindex + 1

                Next

                ' These side indices form the tube wall between the two rings.
                For j = 0 To Graphicsection.SideIndices.Count - 1
                    indexes(indexindex) = Graphicsection.SideIndices(j)
                    indexindex = indexindex + 1
                Next


                ' Only the final ring adds its own outline wire indices, matching the first ring's
                ' outline copied before the loop.
                If i = numberOFSegments - 1 Then
                    For j = 0 To Graphicsection.Wireindices.Count - 1
                        Wireindices(indexWireIndex) = Graphicsection.Wireindices(j)
                        indexWireIndex = indexWireIndex + 1
                    Next
                End If


                For j = 0 To Graphicsection.WireSideIndices.Count - 1
                    Wireindices(indexWireIndex) = Graphicsection.WireSideIndices(j)
                    indexWireIndex = indexWireIndex + 1
                Next
            Next

            sectionGraphicObject.vertices = vertexes
            sectionGraphicObject.Wirevertices = wireverts_2
            sectionGraphicObject.colors = verticescolors
            sectionGraphicObject.indices = indexes
            sectionGraphicObject.Wirecolors = wireColors
            sectionGraphicObject.Wireindices = Wireindices

            ' The wireframe is drawn before the filled surfaces, in the same order as the
            ' deformed-pile routine.
            sectionGraphicObject.drawWire()
            sectionGraphicObject.drawGraphics()

        End Sub

    End Class

End Module
