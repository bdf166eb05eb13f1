' Builds the 3D triangle and wireframe meshes that draw a hollow circular pile as a tube, either
' in place or moved by analysis results. Each function stacks cross-sections produced by
' DrawSection3DPipe along the pile and copies their vertex, colour and index arrays into
' preallocated flat arrays at running write positions, then hands those arrays to a
' GraphicsObjectInt. The first section is requested with offset 0 and False. Each later one gets a
' vertex offset equal to the vertices already written, and only those later calls supply side
' indices. FunDrawPipe uses two sections, at depths Li and Lf; FunDrawPipeDeformed uses one
' section per result point lying between those distances.
Imports System.math
Imports System.Linq.Enumerable
Imports DeepExCloud.CLOUD_MAIN
Imports ZedGraph
Imports DeepEx

Partial Module MOD_PileClass
    Partial Class Pile

#Region "Drawing Subroutines"

        ''' <summary>
        ''' Parameters are untyped, so D, th and the coordinates arrive as Object and are converted
        ''' late in the arithmetic. Before any tilt, the tube runs from Li to Lf below the head
        ''' point (xc, yc, zc). The inner diameter is D - 2*th, so a hollow section needs th below
        ''' D/2.
        ''' </summary>
        Public Function FunDrawPipe(D, th, color, xc, yc, zc, Li, Lf, wireoffset)
            Dim GraphObj As New GraphicsObjectInt
            Dim num_slice As Integer = 2
            ' aarc = 16 sets the section resolution, and every buffer size below scales with it.
            ' Each slice holds 16*2*3 = 96 floats, that is 32 vertices of three coordinates, plus
            ' 64 cross-section indices; each joint between slices adds 128 side indices.
            Dim aarc As Double = 16
            Dim vert_count_perslice As Integer = aarc * 2 * 3
            Dim vert_count_cross As Integer = aarc * 4
            Dim indices_count_perslice As Integer = aarc * 8
            Dim wirevert_count As Integer = aarc * 4 'number of vertice for each tube section (for wire object)
            Dim wireindices_count_perslice As Integer = aarc * 2
            Dim vert(num_slice * vert_count_perslice - 1) As Single
            Dim wirevert(num_slice * vert_count_perslice - 1) As Single
            Dim notused(num_slice * vert_count_perslice - 1) As Single
            ' With two slices, indi holds 2*64 + 1*128 = 256 entries and wireindi 2*64 + 1*32 =
            ' 160. These sizes must match what DrawSection3DPipe returns, or the copy loops run
            ' past the ends.
            Dim indi(num_slice * vert_count_cross + (num_slice - 1) * indices_count_perslice - 1) As Integer
            Dim colo(num_slice * vert_count_perslice - 1) As Single
            Dim wireindi(num_slice * wirevert_count + (num_slice - 1) * wireindices_count_perslice - 1) As Integer

            Dim indexvert As Integer = 0
            Dim indexcol As Integer = 0
            Dim indexindi As Integer = 0
            Dim indexwireindi As Integer = 0

            Dim xc0 As Double = xc
            Dim yc0 As Double = yc
            ' The base point starts straight below the head, at depth Li.
            Dim zc0 As Double = zc - Li
            Dim CS As SectionGraphicsStorage
            ' A pile whose Angle is not 90 degrees is tilted about the head by turning the point
            ' about the y axis by -(Angle - 90) degrees in radians. For example, Angle 80 gives
            ' +10 degrees, about 0.1745 rad.
            If Me.MyPile.Angle <> 90 Then
                Call PlotRenderer.rotatePoint(xc0, yc0, zc0, xc, yc, zc, 0, -(Me.MyPile.Angle - 90) / 360 * 2 * PI, 0)
            End If
            ' The plan rotation about z is applied only to inclined piles and only after the tilt,
            ' so a vertical pile ignores AnglePlan.
            If Me.MyPile.AnglePlan <> 0 And Me.MyPile.Angle <> 90 Then
                Call PlotRenderer.rotatePoint(xc0, yc0, zc0, xc, yc, zc, 0, 0, Me.MyPile.AnglePlan / 360 * 2 * PI)
            End If


            'pile cross section
            CS = DrawSection3DPipe(D, D - 2 * th, color, xc0, yc0, zc0, 0, False, 0, 0, 0, wireoffset, aarc)

            ' The rendering style is taken from this first section alone.
            GraphObj.renderingStyle = CS.renderingstyle

            ' vert, wirevert and colo are written at the same positions, since indexvert and
            ' indexcol advance together. The loop length comes from Sectionvertices, so
            ' Wirevertices and Sectioncolors must be at least as long.
            For i = 0 To Count(CS.Sectionvertices) - 1
                vert(indexvert) = CS.Sectionvertices(i)
                wirevert(indexvert) = CS.Wirevertices(i)
                indexvert += 1
                colo(indexcol) = CS.Sectioncolors(i)
                indexcol += 1
            Next

            'cross section indices
            For i = 0 To Count(CS.Sectionindices) - 1
                indi(indexindi) = CS.Sectionindices(i)
                indexindi += 1
            Next

            'pile wire indices
            For i = 0 To Count(CS.Wireindices) - 1
                wireindi(indexwireindi) = CS.Wireindices(i)
                indexwireindi += 1
            Next

            'pile sections
            For j = 1 To num_slice - 1

                ' Each later slice restarts from the head and sits at depth Lf, rotated the same
                ' way. With num_slice = 2 this loop runs once.
                xc0 = xc
                yc0 = yc
                zc0 = zc - Lf

                If Me.MyPile.Angle <> 90 Then
                    Call PlotRenderer.rotatePoint(xc0, yc0, zc0, xc, yc, zc, 0, -(Me.MyPile.Angle - 90) / 360 * 2 * PI, 0)
                End If

                If Me.MyPile.AnglePlan <> 0 And Me.MyPile.Angle <> 90 Then
                    Call PlotRenderer.rotatePoint(xc0, yc0, zc0, xc, yc, zc, 0, 0, Me.MyPile.AnglePlan / 360 * 2 * PI)
                End If


                ' The offset is the count of vertices already written: 96/3 + 96/3*(j-1) = 32*j,
                ' so j = 1 starts at vertex 32. Only these calls have their SideIndices and
                ' WireSideIndices copied.
                CS = DrawSection3DPipe(D, D - 2 * th, color, xc0, yc0, zc0, vert_count_perslice / 3 + vert_count_perslice / 3 * (j - 1), True, 0, 0, 0, wireoffset, aarc)

                ' vertexes:
                For i = 0 To Count(CS.Sectionvertices) - 1
                    vert(indexvert) = CS.Sectionvertices(i)
                    wirevert(indexvert) = CS.Wirevertices(i)
                    indexvert += 1
                    colo(indexcol) = CS.Sectioncolors(i)
                    indexcol += 1
                Next

                'cross section indices
                For i = 0 To Count(CS.Sectionindices) - 1
                    indi(indexindi) = CS.Sectionindices(i)
                    indexindi += 1
                Next

                'side indices
                For i = 0 To Count(CS.SideIndices) - 1
                    indi(indexindi) = CS.SideIndices(i)
                    indexindi += 1
                Next

                'pile wire section (only last)
                If j = num_slice - 1 Then
                    ' Cross-section wire outlines come only from the first and last slices, while
                    ' side wire indices are added for every slice after the first.
                    For i = 0 To Count(CS.Wireindices) - 1
                        wireindi(indexwireindi) = CS.Wireindices(i)
                        indexwireindi += 1
                    Next
                End If

                'side wire indices
                For i = 0 To Count(CS.WireSideIndices) - 1
                    wireindi(indexwireindi) = CS.WireSideIndices(i)
                    indexwireindi += 1
                Next
            Next

            GraphObj.vertices = vert
            GraphObj.Wirevertices = wirevert
            GraphObj.colors = colo
            GraphObj.indices = indi
            GraphObj.Wirecolors = notused
            GraphObj.Wireindices = wireindi

            FunDrawPipe = GraphObj
        End Function
        ''' <summary>
        ''' Draws the same tube through the result points of stage istg, each moved by its
        ''' displacement times scale. Slices are joined in the order the points are stored, not
        ''' sorted by distance.
        ''' </summary>
        Public Function FunDrawPipeDeformed(istg, scale, D, th, color, xc, yc, zc, Li, Lf, wireoffset)


            Dim ResLevel As New List(Of Integer)

            ' Keeps points whose straight-line distance from (xc, yc, zc) lies in [Li, Lf] after
            ' rounding both sides to 7 decimals, so a point at 5.00000004 with Lf = 5 is kept. At
            ' least one point must qualify, because ResLevel(0) is read below.
            For i = 0 To Count(MyRes.StressPoints(istg).X3D) - 1
                Dim DistXYZ = Math.Sqrt((MyRes.StressPoints(istg).X3D(i) - xc) ^ 2 + (MyRes.StressPoints(istg).Y3D(i) - yc) ^ 2 + (MyRes.StressPoints(istg).Z3D(i) - zc) ^ 2)
                If Round(DistXYZ, 7) >= Round(Li, 7) And Round(DistXYZ, 7) <= Round(Lf, 7) Then
                    ResLevel.Add(i)
                End If
            Next

            Dim GraphObj As New GraphicsObjectInt
            Dim NumSlice As Integer = ResLevel.Count
            Dim aarc As Double = 16
            Dim vert_count_perslice As Integer = aarc * 2 * 3
            Dim vert_count_cross As Integer = aarc * 4
            Dim indices_count_perslice As Integer = aarc * 8
            Dim wirevert_count As Integer = aarc * 4 'number of vertice for each tube section (for wire object)
            Dim wireindices_count_perslice As Integer = aarc * 2
            Dim vert(NumSlice * vert_count_perslice - 1) As Single
            Dim wirevert(NumSlice * vert_count_perslice - 1) As Single
            Dim notused(NumSlice * vert_count_perslice - 1) As Single
            ' Buffers are sized from NumSlice. For example, 10 points give 960 vertex floats and
            ' 10*64 + 9*128 = 1792 triangle indices.
            Dim indi(NumSlice * vert_count_cross + (NumSlice - 1) * indices_count_perslice - 1) As Integer
            Dim colo(NumSlice * vert_count_perslice - 1) As Single
            Dim wireindi(NumSlice * wirevert_count + (NumSlice - 1) * wireindices_count_perslice - 1) As Integer

            Dim indexvert As Integer = 0
            Dim indexcol As Integer = 0
            Dim indexindi As Integer = 0
            Dim indexwireindi As Integer = 0

            Dim dx As Double = MyRes.StressPoints(istg).PYpileRES3D(ResLevel(0)).dX
            Dim dy As Double = MyRes.StressPoints(istg).PYpileRES3D(ResLevel(0)).dY 'N
            Dim dz As Double = MyRes.StressPoints(istg).PYpileRES3D(ResLevel(0)).dZ

            ' The displacement vector is turned about the origin by +(Angle - 90) degrees, the
            ' opposite sign to the tilt in FunDrawPipe. No plan-angle rotation is applied in this
            ' function.
            If Not Me.Angle = 90 Then   'DZ diagrams on y axis are shown on plane plate
                Call rotatePoint(dx, dy, dz, 0, 0, 0, 0, (Me.MyPile.Angle - 90) / 360 * 2 * PI, 0)
            End If

            ' The section centre is the stored point plus scale times the rotated displacement.
            ' For example, X3D 1.0 with dx 0.002 and scale 100 gives 1.2.
            Dim xc0 As Double = MyRes.StressPoints(istg).X3D(ResLevel(0)) + scale * dx
            Dim yc0 As Double = MyRes.StressPoints(istg).Y3D(ResLevel(0)) + scale * dy
            Dim zc0 As Double = MyRes.StressPoints(istg).Z3D(ResLevel(0)) + scale * dz

            ' RX, RY and RZ, multiplied by the same scale, fill the three section arguments that
            ' FunDrawPipe passes as zero.
            Dim xR As Double = scale * MyRes.StressPoints(istg).PYpileRES3D(ResLevel(0)).RX
            Dim yR As Double = scale * MyRes.StressPoints(istg).PYpileRES3D(ResLevel(0)).RY
            Dim zR As Double = scale * MyRes.StressPoints(istg).PYpileRES3D(ResLevel(0)).RZ

            Dim CS As SectionGraphicsStorage
            CS = DrawSection3DPipe(D, D - 2 * th, color, xc0, yc0, zc0, 0, False, xR, yR, zR, wireoffset, aarc)

            GraphObj.renderingStyle = CS.renderingstyle

            For i = 0 To Count(CS.Sectionvertices) - 1
                vert(indexvert) = CS.Sectionvertices(i)
                wirevert(indexvert) = CS.Wirevertices(i)
                indexvert += 1
                colo(indexcol) = CS.Sectioncolors(i)
                indexcol += 1
            Next

            'cross section indices
            For i = 0 To Count(CS.Sectionindices) - 1
                indi(indexindi) = CS.Sectionindices(i)
                indexindi += 1
            Next

            'pile wire indices
            For i = 0 To Count(CS.Wireindices) - 1
                wireindi(indexwireindi) = CS.Wireindices(i)
                indexwireindi += 1
            Next

            'pile sections
            For j = 1 To NumSlice - 1

                ' Each later point gets the same rotation and scaling of its displacement before
                ' its section is built at vertex offset 32*j.
                dx = MyRes.StressPoints(istg).PYpileRES3D(ResLevel(j)).dX
                dy = MyRes.StressPoints(istg).PYpileRES3D(ResLevel(j)).dY  ' N
                dz = MyRes.StressPoints(istg).PYpileRES3D(ResLevel(j)).dZ
                If Not Me.Angle = 90 Then   'DZ diagrams on y axis are shown on plane plate
                    Call rotatePoint(dx, dy, dz, 0, 0, 0, 0, (Me.MyPile.Angle - 90) / 360 * 2 * PI, 0)
                End If

                xc0 = MyRes.StressPoints(istg).X3D(ResLevel(j)) + scale * dx
                yc0 = MyRes.StressPoints(istg).Y3D(ResLevel(j)) + scale * dy
                zc0 = MyRes.StressPoints(istg).Z3D(ResLevel(j)) + scale * dz

                xR = scale * MyRes.StressPoints(istg).PYpileRES3D(ResLevel(j)).RX
                yR = scale * MyRes.StressPoints(istg).PYpileRES3D(ResLevel(j)).RY
                zR = scale * MyRes.StressPoints(istg).PYpileRES3D(ResLevel(j)).RZ

                CS = DrawSection3DPipe(D, D - 2 * th, color, xc0, yc0, zc0, vert_count_perslice / 3 + vert_count_perslice / 3 * (j - 1), True, xR, yR, zR, wireoffset, aarc)

                ' vertexes:
                For i = 0 To Count(CS.Sectionvertices) - 1
                    vert(indexvert) = CS.Sectionvertices(i)
                    wirevert(indexvert) = CS.Wirevertices(i)
                    indexvert += 1
                    colo(indexcol) = CS.Sectioncolors(i)
                    indexcol += 1
                Next

                'cross section indices
                For i = 0 To Count(CS.Sectionindices) - 1
                    indi(indexindi) = CS.Sectionindices(i)
                    indexindi += 1
                Next

                'side indices
                For i = 0 To Count(CS.SideIndices) - 1
                    indi(indexindi) = CS.SideIndices(i)
                    indexindi += 1
                Next

                'pile wire section (only last)
                If j = NumSlice - 1 Then
                    ' As in FunDrawPipe, cross-section wire outlines come only from the first and
                    ' last points, and intermediate points add only side wire indices.
                    For i = 0 To Count(CS.Wireindices) - 1
                        wireindi(indexwireindi) = CS.Wireindices(i)
                        indexwireindi += 1
                    Next
                End If

                'side wire indices
                For i = 0 To Count(CS.WireSideIndices) - 1
                    wireindi(indexwireindi) = CS.WireSideIndices(i)
                    indexwireindi += 1
                Next
            Next

            GraphObj.vertices = vert
            GraphObj.Wirevertices = wirevert
            GraphObj.colors = colo
            GraphObj.indices = indi
            GraphObj.Wirecolors = notused
            GraphObj.Wireindices = wireindi

            FunDrawPipeDeformed = GraphObj
        End Function


#End Region


    End Class
End Module
