' Builds and draws the 3D geometry of a pile. For a non-helical pile, each length segment becomes
' one graphics object. The object is built by sweeping a cross-section through the result stress
' points of a stage that fall inside the segment, moving each point by its scaled displacement and
' rotation. These objects collect in graphicObjects and are drawn later by drawGraphics3D. A
' helical anchor is built instead from stacked pipes through drawPipe and is not deformed.
' draw3dDeformed chooses between the two paths.
Imports DeepExCloud
Imports DeepExLinkCsharp
Imports OpenTK
Imports OpenTK.Graphics
Imports OpenTK.Graphics.OpenGL
Imports DeepEx_API
Imports OpenTK.Graphics.OpenGL4
Partial Module MOD_PileClass
    Partial Public Class Pile

        ''' <summary>
        ''' xc, yc, zc is the reference point for the distances that assign stress points to
        ''' segments, scale multiplies both displacements and rotations, and istg selects the stage
        ''' in MyRes.StressPoints.
        ''' </summary>
        Public Sub update3dnonhelicaldeformed(ByVal xc, ByVal yc, ByVal zc, ByVal scale, ByVal istg)
            Dim wireOffset As New Integer
            wireOffset = 0
            ' Each entry of MyPile.Li produces exactly one GraphicsObjectInt appended to
            ' graphicObjects, so calling this again without clearing the list adds duplicates.
            For i = 0 To MyPile.Li.Count - 1
                Dim id As New List(Of Integer)
                For l = 0 To MyRes.StressPoints(istg).X3D.Count - 1
                    Dim distcg As Double
                    ' Distances and segment bounds are rounded to 7 decimals so that a point lying
                    ' on a boundary is not lost to floating-point noise; a point exactly on a
                    ' shared boundary is picked up by both neighbouring segments.
                    distcg = Math.Sqrt((MyRes.StressPoints(istg).X3D(l) - xc) ^ 2 + (MyRes.StressPoints(istg).Y3D(l) - yc) ^ 2 + (MyRes.StressPoints(istg).Z3D(l) - zc) ^ 2)
                    'non dovrebbe verificare solo un estremo ma entrambi
                    If Math.Round(distcg, 7) >= Math.Round(MyPile.Li(i).Li, 7) And Math.Round(distcg, 7) <= Math.Round(MyPile.Li(i).Lf, 7) Then
                        id.Add(l)
                    End If
                Next
                'conto il numero di punti

                Dim GG As New GraphicsObjectInt
                Dim numpuntiTot As Integer
                numpuntiTot = id.Count
                'calcolo gli indici e i vertici
                Dim dummysec = ModMain.NonHelicalSections(MyPile.Li(i).NonHelicalIndex)
                ' The vertex and index counts are refreshed before use because they size every
                ' buffer below.
                dummysec.adjustNumVertexes()
                ' numVertex counts floats, not vertices, so one section contributes numVertex
                ' entries; vertices, Wirevertices and colors all share this size and are filled at
                ' the same positions.
                Dim vertices(numpuntiTot * dummysec.numVertex - 1) As Single
                Dim Wirevertices(numpuntiTot * dummysec.numVertex - 1) As Single
                Dim colors(numpuntiTot * dummysec.numVertex - 1) As Single
                ' Every point adds one set of section indices, and each point after the first also
                ' adds one set of side indices joining it to the previous section.
                Dim indices(numpuntiTot * dummysec.numIndices + (numpuntiTot - 1) * dummysec.numSideNdices - 1) As Integer
                Dim Wirecolors(numpuntiTot * dummysec.numVertex - 1) As Single
                Dim Wireindices(numpuntiTot * dummysec.numWireIndices + (numpuntiTot - 1) * dummysec.numWireSideIndices - 1) As Integer
                Dim i1 As Integer
                i1 = 0
                Dim i2 As Integer
                i2 = 0
                Dim ii1 As Integer
                ii1 = 0
                Dim ii2 As Integer
                ii2 = 0
                Dim xl As Double
                Dim yl As Double
                Dim zl As Double
                xl = MyRes.StressPoints(istg).PYpileRES3D(id(0)).DX
                yl = MyRes.StressPoints(istg).PYpileRES3D(id(0)).DY
                zl = MyRes.StressPoints(istg).PYpileRES3D(id(0)).DZ
                ' A displacement is rotated by MyPile.Angle - 90 degrees converted to radians, so
                ' for an angle of 60 it turns by -30 degrees, about -0.5236 rad; a vertical pile
                ' is left unrotated.
                If Angle() <> 90 Then
                    rotatePoint(xl, yl, zl, 0, 0, 0, 0, (MyPile.Angle - 90) / 360 * 2 * Math.PI, 0)
                End If
                Dim x As Double
                Dim y As Double
                Dim z As Double
                ' The deformed position is the undeformed stress-point coordinate plus scale times
                ' the displacement, so a scale of 100 and DX of 0.002 shift x by 0.2.
                x = MyRes.StressPoints(istg).X3D(id(0)) + scale * xl
                y = MyRes.StressPoints(istg).Y3D(id(0)) + scale * yl
                z = MyRes.StressPoints(istg).Z3D(id(0)) + scale * zl
                Dim ax As Double
                Dim ay As Double
                Dim az As Double
                ax = scale * MyRes.StressPoints(istg).PYpileRES3D(id(0)).RX
                ay = scale * MyRes.StressPoints(istg).PYpileRES3D(id(0)).RY
                az = scale * MyRes.StressPoints(istg).PYpileRES3D(id(0)).RZ
                With dummysec
                    ' The first section is drawn with base vertex 0 and False, so it is not joined
                    ' to anything; its cap wire indices are kept, giving the near end an outline.
                    Dim GO As SectionGraphicsStorage = .DrawSection3D(x, y, z, 0, False, ax, ay, az, wireOffset)


                    GG.renderingStyle = GO.renderingstyle
                    ' i1 and i2 advance together, so vertex, wire vertex and color for the same
                    ' float share one position.
                    For t = 0 To GO.Sectionvertices.Count - 1

                        vertices(i1) = GO.Sectionvertices(t)
                        Wirevertices(i1) = GO.Wirevertices(t)
                        i1 += 1
                        colors(i2) = GO.Sectioncolors(t)
                        i2 += 1
                    Next

                    For t = 0 To GO.Sectionindices.Count - 1
                        indices(ii1) = GO.Sectionindices(t)
                        ii1 += 1
                    Next
                    For t = 0 To GO.Wireindices.Count - 1
                        Wireindices(ii2) = GO.Wireindices(t)
                        ii2 += 1
                    Next
                    For k = 1 To numpuntiTot - 1
                        'k è il numro del punto nell'elemento

                        xl = MyRes.StressPoints(istg).PYpileRES3D(id(k)).DX
                        yl = MyRes.StressPoints(istg).PYpileRES3D(id(k)).DY
                        zl = MyRes.StressPoints(istg).PYpileRES3D(id(k)).DZ
                        If Angle() <> 90 Then
                            rotatePoint(xl, yl, zl, 0, 0, 0, 0, (MyPile.Angle - 90) / 360 * 2 * Math.PI, 0)
                        End If
                        x = MyRes.StressPoints(istg).X3D(id(k)) + scale * xl
                        y = MyRes.StressPoints(istg).Y3D(id(k)) + scale * yl
                        z = MyRes.StressPoints(istg).Z3D(id(k)) + scale * zl
                        ax = scale * MyRes.StressPoints(istg).PYpileRES3D(id(k)).RX
                        ay = scale * MyRes.StressPoints(istg).PYpileRES3D(id(k)).RY
                        az = scale * MyRes.StressPoints(istg).PYpileRES3D(id(k)).RZ
                        With dummysec
                            ' The base vertex is numVertex/3 times k, which is the number of
                            ' vertices already written; with numVertex 36 each section holds 12
                            ' vertices, so point k = 2 starts at vertex 24 and its side indices
                            ' join it to the section that starts at 12.
                            Dim GO1 As SectionGraphicsStorage = .DrawSection3D(x, y, z, .numVertex / 3 + .numVertex / 3 * (k - 1), True, ax, ay, az, wireOffset)
                            GG.renderingStyle = GO1.renderingstyle
                            For t = 0 To GO1.Sectionvertices.Count - 1

                                vertices(i1) = GO1.Sectionvertices(t)
                                Wirevertices(i1) = GO1.Wirevertices(t)
                                i1 += 1
                                colors(i2) = GO1.Sectioncolors(t)
                                i2 += 1

                            Next
                            ' Section indices and side indices go into the same indices buffer one
                            ' after another, matching the capacity worked out above.
                            For t = 0 To GO1.Sectionindices.Count - 1
                                indices(ii1) = GO1.Sectionindices(t)
                                ii1 += 1
                            Next
                            For t = 0 To GO1.SideIndices.Count - 1

                                indices(ii1) = GO1.SideIndices(t)

                                ii1 += 1

                            Next
                            ' Cap wire indices are copied only for the last section, so together
                            ' with the first section's the outline shows both ends, while the
                            ' inner sections add only their side wires.
                            If k = numpuntiTot - 1 Then
                                For t = 0 To GO1.Wireindices.Count - 1
                                    Wireindices(ii2) = GO1.Wireindices(t)
                                    ii2 += 1
                                Next
                            End If
                            For t = 0 To GO1.WireSideIndices.Count - 1
                                Wireindices(ii2) = GO1.WireSideIndices(t)
                                ii2 += 1
                            Next
                        End With
                    Next

                End With
                ' The arrays are handed over whole; GG.renderingStyle holds the value from the
                ' last section drawn.
                GG.vertices = vertices
                GG.Wirevertices = Wirevertices
                GG.colors = colors
                GG.indices = indices
                GG.Wirecolors = Wirecolors
                GG.Wireindices = Wireindices

                graphicObjects.Add(GG)
            Next


        End Sub
        Friend Sub renderText(glcontrol1, camera, target, x, y, z, scaleL, mydrawmyresults, mysummary)
        End Sub

        Friend Sub updateText(glcontrol1, camera, target, x, y, z, scaleL, mydrawmyresults, mysummary)
        End Sub
        ''' <summary>
        ''' disegna
        ''' </summary>
        Public Sub drawGraphics3D()
            ' Each object draws its wireframe before its filled surfaces, in the order the objects
            ' were added.
            For i = 0 To graphicObjects.Count - 1
                graphicObjects(i).drawWire()
                graphicObjects(i).drawGraphics()
            Next
        End Sub
        ''' <summary>
        ''' The helical path draws the undeformed anchor with wireOffset 0, so scale and istg affect
        ''' only non-helical piles.
        ''' </summary>
        Public Sub draw3dDeformed(ByVal xc, ByVal yc, ByVal zc, ByVal scale, ByVal istg)
            If IsHelical() Then
                draw3Dhelical(xc, yc, zc, 0)
            Else
                draw3dNHdeformed(xc, yc, zc, scale, istg)
            End If

        End Sub

        ''' <summary>
        ''' Only non-helical piles are drawn here; for a helical pile this call draws nothing.
        ''' </summary>
        Public Sub draw3D(ByVal xc, ByVal yc, ByVal zc, ByVal wireOffset)
            If Not IsHelical() Then draw3DNH(xc, yc, zc, wireOffset)

        End Sub
        Public Sub draw3DhelicalAlternate(ByVal xc, ByVal yc, ByVal zc, ByVal wireOffset)

        End Sub
        Public Sub draw3Dhelical(ByVal xc, ByVal yc, ByVal zc, ByVal wireOffset)
            Dim ind As Integer
            ' The anchor definition is found by the pile's Index in ModMain.HelicalAnchors.
            ind = MyPile.Index
            Dim Anchor As Helical_Anchor
            Anchor = ModMain.HelicalAnchors(ind)

            ' All three section types draw the same shaft pipe from zc over Lfree + Lfix, with its
            ' diameter and thickness converted by ConvDX.
            If Anchor.SectionType = Helical_Anchor.enumSectionType.Pipe Then
                drawPipe(Anchor.Dp * MOD_3D_Project.GeneralInfo.ConvDX, Anchor.Tp * MOD_3D_Project.GeneralInfo.ConvDX, Color.Gray, xc, yc, zc, Lfree() + Lfix(), wireOffset)

            ElseIf Anchor.SectionType = Helical_Anchor.enumSectionType.RollInside Then

                drawPipe(Anchor.Dp * MOD_3D_Project.GeneralInfo.ConvDX, Anchor.Tp * MOD_3D_Project.GeneralInfo.ConvDX, Color.Gray, xc, yc, zc, Lfree() + Lfix(), wireOffset)

            ElseIf Anchor.SectionType = Helical_Anchor.enumSectionType.RollOutside Then

                drawPipe(Anchor.Dp * MOD_3D_Project.GeneralInfo.ConvDX, Anchor.Tp * MOD_3D_Project.GeneralInfo.ConvDX, Color.Gray, xc, yc, zc, Lfree() + Lfix(), wireOffset)

            End If
            Dim zcStartgrout As Double
            Dim zcFinalGrout As Double
            If MyPile.ShaftIsGrouted Then
                ' The grout starts at Lfree and ends ShaftGrout_Offset short of Lfree + Lfix. For
                ' example, Lfree 2, Lfix 6 and offset 0.5 give a start at zc - 2 and a length of
                ' 5.5.
                zcStartgrout = Lfree()
                zcFinalGrout = Lfree() + Lfix() - MyPile.ShaftGrout_Offset
                drawPipe(MyPile.ShaftGroutDiameter * MOD_3D_Project.GeneralInfo.ConvDX, Anchor.ExternalPipe.Tp * MOD_3D_Project.GeneralInfo.ConvDX, Color.LightGray, xc, yc, zc - zcStartgrout, zcFinalGrout - zcStartgrout, wireOffset)
            End If

            ' The external pipe starts at zc and runs over Lexternal.
            If Anchor.HasExternalPipe Then
                Dim zcFinalExtPipe As Double
                zcFinalExtPipe = MyPile.Lexternal
                drawPipe(Anchor.ExternalPipe.Dp * MOD_3D_Project.GeneralInfo.ConvDX, Anchor.ExternalPipe.Tp * MOD_3D_Project.GeneralInfo.ConvDX, Color.DarkGray, xc, yc, zc, zcFinalExtPipe, wireOffset)

            End If
            If Anchor.HasExternalRC Then
                Dim zcFinalExtRC As Double
                zcFinalExtRC = MyPile.Lexternal
                ' Setting the wall thickness to half the diameter, Height, makes drawPipe produce
                ' a solid cylinder for the concrete.
                drawPipe(Anchor.RC.Height * MOD_3D_Project.GeneralInfo.ConvDX, Anchor.RC.Height * 0.5 * MOD_3D_Project.GeneralInfo.ConvDX, Color.LightGray, xc, yc, zc, zcFinalExtRC, wireOffset)
            End If

            For i = 0 To Anchor.MyPlates.Count - 1
                Dim Spessere As Double
                Dim somma_dist As Double
                ' The plate is drawn as a ring from the shaft surface out to its diameter, so its
                ' wall thickness is half the difference; Dh 0.3 and Dp 0.1 give 0.1.
                Spessere = (Anchor.MyPlates(i).Dh - Anchor.Dp) / 2
                If i = 0 Then
                    ' somma_dist is declared inside the loop without an initializer, so in Visual
                    ' Basic it keeps its value from one pass to the next and sums the spacings:
                    ' InitialOffset 0.5 and a second plate S of 1.2 place that plate at 1.7.
                    somma_dist = Anchor.InitialOffset
                Else
                    somma_dist += Anchor.MyPlates(i).S
                End If
                ' Plate positions are measured from the lower end of the shaft, zc - Lfree - Lfix,
                ' and each plate is drawn with its thickness Th as its length.
                drawPipe(Anchor.MyPlates(i).Dh * MOD_3D_Project.GeneralInfo.ConvDX, Spessere * MOD_3D_Project.GeneralInfo.ConvDX, Color.DarkGray, xc, yc, zc - Lfree() - Lfix() + somma_dist, Anchor.MyPlates(i).Th * MOD_3D_Project.GeneralInfo.ConvDX, wireOffset)
            Next
        End Sub
    End Class

End Module
