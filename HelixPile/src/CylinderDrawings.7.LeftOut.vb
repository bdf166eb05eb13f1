Imports System.Math

Partial Module CylinderDrawings
    Partial Public Class PileRenderer
        ' BasicLoad.Type of a load applied at a node, 1 as the program's point load routines set
        ' a new point load.
        Private Enum DistriType
            Nodal = 1
        End Enum

        ''' <summary>
        ''' Builds the deflected mesh for a sectionWidth by sectionHeight section. Stress points of
        ''' pileIndex within the distance range become rings, each moved by scale times its
        ''' displacement and turned by scale times its rotations, and later rings are joined to
        ''' earlier ones. The mesh is returned, not drawn.
        ''' </summary>
        Public Function FunDrawRecDeformed(ByVal pileIndex, ByVal scale, ByVal sectionWidth, ByVal sectionHeight, ByVal extra, ByVal centerX, ByVal centerY, ByVal centerZ, ByVal minDistance, ByVal maxDistance, ByVal drawMode)
            Dim IncludeNode As New List(Of Integer)
            'draw only the beams within the specified range
            For cont = 0 To Results.StressPoints(pileIndex).X3D.Count - 1
                Dim DebugDist As Double = Sqrt((Results.StressPoints(pileIndex).X3D(cont) - centerX) ^ 2 + (Results.StressPoints(pileIndex).Y3D(cont) - centerY) ^ 2 + (Results.StressPoints(pileIndex).Z3D(cont) - centerZ) ^ 2)

                ' The range is inclusive at both ends after rounding to GetInt(18) places.
                ' IncludeNode must not end up empty, because IncludeNode(0) is read below.
                If Round(DebugDist, BinaryResources.GetInt(18)) >= Round(minDistance, BinaryResources.GetInt(18)) And Round(DebugDist, BinaryResources.GetInt(18)) <= Round(maxDistance, BinaryResources.GetInt(18)) Then
                    IncludeNode.Add(cont)
                End If

            Next


            Dim Sec As New HelixPile.GraphicsObjectInt
            ' Buffer sizes come from fixed literals. nsec sets the vertex entries per node, ns and
            ' k3 set the face indices per cap and per join, and k4 and k5 set the wire indices per
            ' cap and per join.
            Dim nsec As Integer = 10
            Dim ns As Integer = 3
            Dim k3 As Integer = 50
            Dim k4 As Integer = 3
            Dim k5 As Integer = 11
            Dim vertices(IncludeNode.Count * nsec - 1) As Single
            Dim Wirevertices(IncludeNode.Count * nsec - 1) As Single
            Dim colors(IncludeNode.Count * nsec - 1) As Single
            Dim indices(IncludeNode.Count * ns + (IncludeNode.Count - 1) * k3 - 1) As Integer
            Dim Wirecolors(IncludeNode.Count * nsec - 1) As Single
            Dim Wireindices(IncludeNode.Count * k4 + (IncludeNode.Count - 1) * k5 - 1) As Integer
            ' k1 and k2 step together, so colour entries line up with vertex entries. k6 fills the
            ' face indices and k7 fills the wire indices.
            Dim k1 As Integer = 0
            Dim k2 As Integer = 0
            Dim k6 As Integer = 0
            Dim k7 As Integer = 0
            Dim DX As Double = Results.StressPoints(pileIndex).PYpileRES3D(IncludeNode(0)).DX
            Dim DY As Double = Results.StressPoints(pileIndex).PYpileRES3D(IncludeNode(0)).DY
            Dim DZ As Double = Results.StressPoints(pileIndex).PYpileRES3D(IncludeNode(0)).DZ

            ' Here the tilt reference is the literal 45 and the difference is divided by 180. For
            ' example, an Angle of 60 gives (60 - 45) / 180, about 0.083, before the GetDouble(11)
            ' and GetDouble(10) factors. The displacement vector is turned about the origin.
            If Angle() <> 45 Then
                PlotRenderer.rotatePoint(DX, DY, DZ, 0, 0, 0, 0, (Pile.Angle - 45) / 180 * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10), 0)
            End If

            ' The centre is the undeformed position plus scale times the turned displacement.
            Dim G As Double = Results.StressPoints(pileIndex).X3D(IncludeNode(0)) + scale * DX
            Dim H As Double = Results.StressPoints(pileIndex).Y3D(IncludeNode(0)) + scale * DY
            Dim M As Double = Results.StressPoints(pileIndex).Z3D(IncludeNode(0)) + scale * DZ
            Dim D1 As Double = scale * Results.StressPoints(pileIndex).PYpileRES3D(IncludeNode(0)).RX
            Dim D2 As Double = scale * Results.StressPoints(pileIndex).PYpileRES3D(IncludeNode(0)).RY
            Dim D3 As Double = scale * Results.StressPoints(pileIndex).PYpileRES3D(IncludeNode(0)).RZ
            ' The first ring gets offset 0 and False, so it adds no side indices.
            Dim An As HelixPile.SectionGraphicsStorage = PlotRenderer.DrawSection3Dhsquare(sectionWidth, sectionHeight, G, H, M, 0, False, D1, D2, D3, drawMode, 0)
            Sec.renderingStyle = An.renderingstyle
            For i1 = 0 To An.Sectionvertices.Count - 1
                vertices(k1) = An.Sectionvertices(i1)
                Wirevertices(k1) = An.Wirevertices(i1)
                k1 += 1
                colors(k2) = An.Sectioncolors(i1)
                k2 += 1

            Next
            For i1 = 0 To An.Sectionindices.Count - 1
                indices(k6) = An.Sectionindices(i1)
                k6 += 1
            Next
            For i1 = 0 To An.Wireindices.Count - 1
                Wireindices(k7) = An.Wireindices(i1)
                k7 += 1
            Next

            ' Loops over every kept node, and each pass adds a ring with side indices.
            For cont = 0 To IncludeNode.Count - 1

                DX = Results.StressPoints(pileIndex).PYpileRES3D(IncludeNode(cont)).DX
                DY = Results.StressPoints(pileIndex).PYpileRES3D(IncludeNode(cont)).DY
                DZ = Results.StressPoints(pileIndex).PYpileRES3D(IncludeNode(cont)).DZ

                If Angle() <> 45 Then
                    PlotRenderer.rotatePoint(DX, DY, DZ, 0, 0, 0, 0, (Pile.Angle - 45) / 180 * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10), 0)
                End If

                G = Results.StressPoints(pileIndex).X3D(IncludeNode(cont)) + scale * DX
                H = Results.StressPoints(pileIndex).Y3D(IncludeNode(cont)) + scale * DY
                M = Results.StressPoints(pileIndex).Z3D(IncludeNode(cont)) + scale * DZ

                D1 = scale * Results.StressPoints(pileIndex).PYpileRES3D(IncludeNode(cont)).RX
                D2 = scale * Results.StressPoints(pileIndex).PYpileRES3D(IncludeNode(cont)).RY
                D3 = scale * Results.StressPoints(pileIndex).PYpileRES3D(IncludeNode(cont)).RZ

                ' The offset nsec / 7 + nsec / 7 * (cont - 1) equals nsec / 7 * cont in floating
                ' division. For cont = 2 it is 10 / 7 * 2, about 2.86.
                An = PlotRenderer.DrawSection3Dhsquare(sectionWidth, sectionHeight, G, H, M, nsec / 7 + nsec / 7 * (cont - 1), True, D1, D2, D3, drawMode, 0)

                For i1 = 0 To An.Sectionvertices.Count - 1
                    vertices(k1) = An.Sectionvertices(i1)
                    Wirevertices(k1) = An.Wirevertices(i1)

                    k1 += 1
                    colors(k2) = An.Sectioncolors(i1)
                    k2 += 1

                Next

                For i1 = 0 To An.Sectionindices.Count - 1
                    indices(k6) = An.Sectionindices(i1)
                    k6 += 1
                Next
                For i1 = 0 To An.SideIndices.Count - 1
                    indices(k6) = An.SideIndices(i1)
                    k6 += 1
                Next
                ' Only the last node adds the end-cap wire outline.
                If cont = IncludeNode.Count - 1 Then
                    For i1 = 0 To An.Wireindices.Count - 1
                        Wireindices(k7) = An.Wireindices(i1)
                        k7 += 1
                    Next
                End If
                For i1 = 0 To An.WireSideIndices.Count - 1
                    Wireindices(k7) = An.WireSideIndices(i1)
                    k7 += 1
                Next

            Next
            Sec.vertices = vertices
            Sec.Wirevertices = Wirevertices
            Sec.colors = colors
            Sec.indices = indices
            Sec.Wirecolors = Wirecolors
            Sec.Wireindices = Wireindices

            Return Sec
        End Function
        ''' <summary>
        ''' Turns a list of slab points into one open polyline in screen pixels. X grows from
        ''' scrnXstart by (X - Xmin) * XScale, and Y is measured down from Ymax, so a larger Y is
        ''' drawn higher on screen. For example, Xmin 0, XScale 10 and scrnXstart 50 map X 2 to 70,
        ''' and Ymax 5, YScale 10 and scrnYstart 20 map Y 2 to 50.
        ''' </summary>
        Public Shared Function GenerateGraphicsPathFromNode3D(ByRef All As List(Of SlabReinforcement.SlabPoint), ByRef scrnXstart As Integer, ByRef scrnYstart As Integer, ByRef inf As GraphDrawing2.GraphSettings) As Drawing2D.GraphicsPath
            Dim myPath As New Drawing2D.GraphicsPath

            Dim pp(All.Count - 1) As Point
            For co As Integer = 0 To All.Count - 1
                ' Point holds integers, so each screen coordinate is rounded to a whole pixel on
                ' assignment.
                pp(co).X = scrnXstart + (All(co).X - inf.Xmin) * inf.XScale
                pp(co).Y = scrnYstart + (inf.Ymax - All(co).Y) * inf.YScale
            Next
            ' Points are joined in list order, and the path is left open.
            myPath.AddLines(pp)
            Return myPath
        End Function

        ''' <summary>
        ''' Replaces the load set with a single nodal load active in stages 0 to Number. Stage 0
        ''' gets Value as its FZ and ValueLat as its FX. When w is not zero, stage 1 gets a negative
        ''' FZ of size w and the same FX.
        ''' </summary>
        Sub ResetLoad(ByRef Number As Integer, ByRef Value As Double, ByRef ValueLat As Double, ByRef w As Double)

            ' Any earlier loads are discarded.
            MyLoads.MyLoads = New List(Of Global.HelixPile.Loads.BasicLoad)
            MyLoads.MyLoads.Add(New Global.HelixPile.Loads.BasicLoad)
            MyLoads.MyLoads(0) = New Global.HelixPile.Loads.BasicLoad
            ' The w branch reads VAL(1) and the loop below reads VAL(Number), so the stages
            ' created here must reach both of those indices.
            MyLoads.MyLoads(0).ResetStages(Number)
            MyLoads.ResizeResults(Number)
            MyLoads.MyLoads(0).IsSameAllStages = True
            MyLoads.MyLoads(0).Type = DistriType.Nodal
            MyLoads.MyLoads(0).VAL(0).FZ = Value
            MyLoads.Name = ""
            MyLoads.MyLoads(0).Name = ""
            MyLoads.X = 0
            MyLoads.Z = ZCoordinate()
            MyLoads.MyLoads(0).VAL(0).FX = ValueLat
            If w <> 0 Then
                ' -Abs makes the stage-1 FZ negative whatever the sign of w, so w = 3 and w = -3
                ' both give -3.
                MyLoads.MyLoads(0).VAL(1).FZ = -Abs(w)
                MyLoads.MyLoads(0).VAL(1).FX = ValueLat

            End If

            ' The bound is inclusive, so Number = 2 activates stages 0, 1 and 2.
            For i As Integer = 0 To Number

                MyLoads.MyLoads(0).VAL(i).IsActive = True
            Next
        End Sub

    End Class
End Module
