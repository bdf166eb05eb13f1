Partial Module CylinderDrawings

    Partial Public Class PileRenderer

        ''' <summary>
        ''' Builds one mesh of the deflected pipe from the pile's stress points. Each point whose
        ''' distance from (centerX, centerY, centerZ) falls in the range becomes a ring. The ring is
        ''' moved by scale times its displacement and turned by scale times its rotations, and each
        ''' ring after the first is joined to the one before it. The mesh is returned, not drawn.
        ''' </summary>
        Public Function FunDrawPipeDeformed(pileIndex, scale, diameter, thickness, segmentLength, centerX, centerY, centerZ, minDistance, maxDistance, sectionColor)

            ' Rings are joined in this list's order, which is the stored order of the stress
            ' points, so neighbours in the list become neighbours in the mesh.
            Dim l As New List(Of Integer)

            For bj = 0 To Results.StressPoints(CInt(pileIndex)).X3D.Count - 1
                Dim qs As Double
                qs = Math.Sqrt((Results.StressPoints(CInt(pileIndex)).X3D(bj) - centerX) ^ 2 + (Results.StressPoints(CInt(pileIndex)).Y3D(bj) - centerY) ^ 2 + (Results.StressPoints(CInt(pileIndex)).Z3D(bj) - centerZ) ^ 2)
                ' Both ends of the range are inclusive, and all three values are rounded to
                ' GetInt(18) places before comparing, so a point exactly on a boundary is not lost
                ' to floating-point noise. For example, with a range of 0 to 5, points at 0, 2.5
                ' and 5 are all kept.
                If Math.Round(qs, BinaryResources.GetInt(18)) >= Math.Round(minDistance, BinaryResources.GetInt(18)) And Math.Round(qs, BinaryResources.GetInt(18)) <= Math.Round(maxDistance, BinaryResources.GetInt(18)) Then
                    l.Add(bj)

                End If
            Next


            Dim hg As New GraphicsObjectInt


            ' np is the ring count. At least one point must fall in range, because l(0) is read
            ' below and an empty list fails there.
            Dim np As Integer = l.Count
            Dim no As Double = BinaryResources.GetDouble(487)
            ' Every per-ring count is scaled by no, which is also passed to DrawSection3DPipe as
            ' its last argument. The buffers below are sized as np times these per-ring counts.
            Dim vertexcount As Integer = CInt(no * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(43))
            Dim wirevertexcount As Integer = CInt(no * BinaryResources.GetDouble(15))
            Dim indexcount As Integer = CInt(no * BinaryResources.GetDouble(93))
            Dim wireindexcount As Integer = CInt(no * BinaryResources.GetDouble(15))
            Dim msidecount As Integer = CInt(no * BinaryResources.GetDouble(11))

            Dim passvertices(np * vertexcount - 1) As Single
            Dim passwirevertices(np * vertexcount - 1) As Single
            Dim passcolors(np * vertexcount - 1) As Single
            ' Index buffers are sized as np times a per-ring count plus np - 1 times a per-join
            ' count, matching one cap per ring and one set of side indices per join between rings.
            Dim passindices(np * wirevertexcount + (np - 1) * indexcount - 1) As Integer
            Dim passWirecolors(np * vertexcount - 1) As Single
            Dim passWireindices(np * wireindexcount + (np - 1) * msidecount - 1) As Integer

            ' vertexindex and indexindex advance together, so each colour entry lines up with its
            ' vertex entry. vertexWireindex fills the face indices and indexWireindex fills the
            ' wire indices.
            Dim vertexindex As Integer = 0
            Dim indexindex As Integer = 0
            Dim vertexWireindex As Integer = 0
            Dim indexWireindex As Integer = 0


            Dim bn, bm, bl As Double

            bn = Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(0)).DX
            bm = Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(0)).DY
            bl = Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(0)).DZ
            ' The displacement is a vector, so it is turned about the origin and not about the
            ' point. This happens only when the tilt differs from the GetDouble(198) reference,
            ' and only the difference is used.
            If Angle() <> BinaryResources.GetDouble(198) Then rotatePoint(bn, bm, bl, 0, 0, 0, 0, (Pile.Angle - BinaryResources.GetDouble(198)) / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10), 0)
            Dim d1, d2, d3, d4, d5, d6 As Double

            ' The ring centre is the undeformed position plus scale times the displacement. For
            ' example, X3D 1.0, DX 0.002 and scale 100 give 1.2.
            d1 = Results.StressPoints(CInt(pileIndex)).X3D(l(0)) + scale * bn
            d2 = Results.StressPoints(CInt(pileIndex)).Y3D(l(0)) + scale * bm
            d3 = Results.StressPoints(CInt(pileIndex)).Z3D(l(0)) + scale * bl
            ' The rotations use the same scale, so the turn of the section is exaggerated as much
            ' as its shift.
            d4 = scale * Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(0)).RX
            d5 = scale * Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(0)).RY
            d6 = scale * Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(0)).RZ
            ' The first ring gets index offset 0 and False, so it adds no side indices, since
            ' there is no earlier ring to join to.
            Dim ls As SectionGraphicsStorage = DrawSection3DPipe(diameter, diameter - 2 * thickness, segmentLength, d1, d2, d3, 0, False, d4, d5, d6, sectionColor, no)


            hg.renderingStyle = ls.renderingstyle

            For i1 = 0 To ls.Sectionvertices.Count - 1
                passvertices(vertexindex) = ls.Sectionvertices(i1)
                passwirevertices(vertexindex) = ls.Wirevertices(i1)
                vertexindex = vertexindex + 1
                passcolors(indexindex) = ls.Sectioncolors(i1)
                indexindex = indexindex + 1

            Next
            ' For the first ring only the cap indices go into the face buffer. Its wire outline is
            ' copied next, and the far end's outline comes only with the last ring.
            For i2 = 0 To ls.Sectionindices.Count - 1
                passindices(vertexWireindex) = ls.Sectionindices(i2)
                vertexWireindex = vertexWireindex + 1
            Next

            For i3 = 0 To ls.Wireindices.Count - 1
                passWireindices(indexWireindex) = ls.Wireindices(i3)
                indexWireindex = indexWireindex + 1
            Next


            ' Each later ring is joined to the ring stored just before it.
            For bj1 = 1 To np - 1
                bn = Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(bj1)).DX
                bm = Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(bj1)).DY
                bl = Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(bj1)).DZ
                If Angle() <> BinaryResources.GetDouble(198) Then rotatePoint(bn, bm, bl, 0, 0, 0, 0, (Pile.Angle - BinaryResources.GetDouble(198)) / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10), 0)
                d1 = Results.StressPoints(CInt(pileIndex)).X3D(l(bj1)) + scale * Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(bj1)).DX
                d2 = Results.StressPoints(CInt(pileIndex)).Y3D(l(bj1)) + scale * Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(bj1)).DY
                d3 = Results.StressPoints(CInt(pileIndex)).Z3D(l(bj1)) + scale * Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(bj1)).DZ
                d4 = scale * Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(bj1)).RX
                d5 = scale * Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(bj1)).RY
                d6 = scale * Results.StressPoints(CInt(pileIndex)).PYpileRES3D(l(bj1)).RZ
                ' The index offset simplifies to vertexcount / GetDouble(43) * bj1, so the side
                ' indices of ring bj1 point back into the blocks of rings already in the buffer.
                ' For bj1 = 1 this skips one block, and for bj1 = 2 it skips two.
                ls = DrawSection3DPipe(diameter, diameter - 2 * thickness, segmentLength, d1, d2, d3, vertexcount / BinaryResources.GetDouble(43) + vertexcount / BinaryResources.GetDouble(43) * (bj1 - 1), True, d4, d5, d6, sectionColor, no)


                For i1 = 0 To ls.Sectionvertices.Count - 1
                    passvertices(vertexindex) = ls.Sectionvertices(i1)
                    passwirevertices(vertexindex) = ls.Wirevertices(i1)
                    vertexindex = vertexindex + 1
                    passcolors(indexindex) = ls.Sectioncolors(i1)
                    indexindex = indexindex + 1

                Next

                For i2 = 0 To ls.Sectionindices.Count - 1
                    passindices(vertexWireindex) = ls.Sectionindices(i2)
                    vertexWireindex = vertexWireindex + 1
                Next

                ' Side indices follow the same ring's cap and form the wall back to the previous
                ' ring.
                For i2 = 0 To ls.SideIndices.Count - 1
                    passindices(vertexWireindex) = ls.SideIndices(i2)
                    vertexWireindex = vertexWireindex + 1
                Next

                ' Only the last ring adds its end-cap wire outline. With np = 1 this loop never
                ' runs, so only the first ring's outline exists.
                If bj1 = np - 1 Then
                    For i3 = 0 To ls.Wireindices.Count - 1
                        passWireindices(indexWireindex) = ls.Wireindices(i3)
                        indexWireindex = indexWireindex + 1
                    Next
                End If


                ' Wire side lines are added on every pass, one set per join.
                For i3 = 0 To ls.WireSideIndices.Count - 1
                    passWireindices(indexWireindex) = ls.WireSideIndices(i3)
                    indexWireindex = indexWireindex + 1
                Next

            Next

            hg.vertices = passvertices
            hg.Wirevertices = passwirevertices
            hg.colors = passcolors
            hg.indices = passindices
            hg.Wirecolors = passWirecolors
            hg.Wireindices = passWireindices

            Return hg


        End Function


        ''' <summary>
        ''' Builds a straight mesh of a sideA by sideB section made of two rings joined by side
        ''' faces, placed topOffset and bottomOffset below (centerX, centerY, centerZ). Both ring
        ''' centres are turned about that point by the pile's tilt and plan angle. For example,
        ''' centerZ 10, topOffset 0 and bottomOffset 3 on an untilted pile give rings at z 10 and 7.
        ''' The mesh is returned, not drawn.
        ''' </summary>
        Public Function FunDrawRec(sideA, sideB, depth, centerX, centerY, centerZ, topOffset, bottomOffset, sectionColor)

            Dim hg As New GraphicsObjectInt


            ' np is fixed at 2, so the loop below runs exactly once, for the bottom ring.
            Dim np As Integer = 2
            ' Per-ring counts come from fixed GetInt values, not from a scaling factor as in the
            ' pipe meshes.
            Dim vertexcount As Integer = BinaryResources.GetInt(81)
            Dim indexcount As Integer = BinaryResources.GetInt(27)
            Dim wirevertexcount As Integer = BinaryResources.GetInt(70)
            Dim wireindexcount As Integer = BinaryResources.GetInt(27)
            Dim msidecount As Integer = BinaryResources.GetInt(19)

            Dim passvertices(np * vertexcount - 1) As Single
            Dim passwirevertices(np * vertexcount - 1) As Single
            Dim passcolors(np * vertexcount - 1) As Single
            Dim passindices(np * indexcount + (np - 1) * wirevertexcount - 1) As Integer
            Dim passWirecolors(np * vertexcount - 1) As Single
            Dim passWireindices(np * wireindexcount + (np - 1) * msidecount - 1) As Integer

            Dim vertexindex As Integer = 0
            Dim indexindex As Integer = 0
            Dim vertexWireindex As Integer = 0
            Dim indexWireindex As Integer = 0

            Dim d2, d3, d4 As Double
            d2 = centerX
            d3 = centerY
            d4 = centerZ - topOffset


            ' The top centre is tilted about the reference point by its difference from the
            ' GetDouble(198) reference angle, with the same negated sign FunDrawPipe uses.
            If Pile.Angle <> BinaryResources.GetDouble(198) Then rotatePoint(d2, d3, d4, centerX, centerY, centerZ, 0, -(Pile.Angle - BinaryResources.GetDouble(198)) / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10), 0)
            ' The plan turn comes after the tilt and is skipped for an untilted pile, where
            ' turning about the vertical would not move the point.
            If Pile.AnglePlan <> BinaryResources.GetDouble(8) And Pile.Angle <> BinaryResources.GetDouble(198) Then rotatePoint(d2, d3, d4, centerX, centerY, centerZ, 0, 0, Pile.AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            ' The top ring gets offset 0 and False, so it adds no side indices.
            Dim ls As SectionGraphicsStorage = DrawSection3Dhsquare(sideA, sideB, d2, d3, d4, 0, False, 0, 0, 0, sectionColor, 0)

            hg.renderingStyle = ls.renderingstyle

            For i1 = 0 To ls.Sectionvertices.Count - 1
                passvertices(vertexindex) = ls.Sectionvertices(i1)
                passwirevertices(vertexindex) = ls.Wirevertices(i1)
                vertexindex = vertexindex + 1
                passcolors(indexindex) = ls.Sectioncolors(i1)
                indexindex = indexindex + 1

            Next
            For i2 = 0 To ls.Sectionindices.Count - 1
                passindices(vertexWireindex) = ls.Sectionindices(i2)
                vertexWireindex = vertexWireindex + 1
            Next

            For i3 = 0 To ls.Wireindices.Count - 1
                passWireindices(indexWireindex) = ls.Wireindices(i3)
                indexWireindex = indexWireindex + 1
            Next


            ' The point is reset to the centre before rotating, so the top ring's rotation does
            ' not carry over.
            For bj1 = 1 To np - 1
                d2 = centerX
                d3 = centerY
                d4 = centerZ - bottomOffset
                If Pile.Angle <> BinaryResources.GetDouble(198) Then rotatePoint(d2, d3, d4, centerX, centerY, centerZ, 0, -(Pile.Angle - BinaryResources.GetDouble(198)) / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10), 0)
                If Pile.AnglePlan <> BinaryResources.GetDouble(8) And Pile.Angle <> BinaryResources.GetDouble(198) Then rotatePoint(d2, d3, d4, centerX, centerY, centerZ, 0, 0, Pile.AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
                ' With bj1 = 1 the index offset is vertexcount / GetDouble(43), which skips the
                ' top ring's block so the sides join the two rings.
                ls = DrawSection3Dhsquare(sideA, sideB, d2, d3, d4, vertexcount / BinaryResources.GetDouble(43) + vertexcount / BinaryResources.GetDouble(43) * (bj1 - 1), True, 0, 0, 0, sectionColor, 0)

                For i1 = 0 To ls.Sectionvertices.Count - 1
                    passvertices(vertexindex) = ls.Sectionvertices(i1)
                    passwirevertices(vertexindex) = ls.Wirevertices(i1)
                    vertexindex = vertexindex + 1
                    passcolors(indexindex) = ls.Sectioncolors(i1)
                    indexindex = indexindex + 1

                Next

                For i2 = 0 To ls.Sectionindices.Count - 1
                    passindices(vertexWireindex) = ls.Sectionindices(i2)
                    vertexWireindex = vertexWireindex + 1
                Next

                For i2 = 0 To ls.SideIndices.Count - 1
                    passindices(vertexWireindex) = ls.SideIndices(i2)
                    vertexWireindex = vertexWireindex + 1
                Next

                ' Only this ring adds the end-cap wire outline.
                If bj1 = np - 1 Then
                    For i3 = 0 To ls.Wireindices.Count - 1
                        passWireindices(indexWireindex) = ls.Wireindices(i3)
                        indexWireindex = indexWireindex + 1
                    Next
                End If


                For i3 = 0 To ls.WireSideIndices.Count - 1
                    passWireindices(indexWireindex) = ls.WireSideIndices(i3)
                    indexWireindex = indexWireindex + 1
                Next

            Next

            hg.vertices = passvertices
            hg.Wirevertices = passwirevertices
            hg.colors = passcolors
            hg.indices = passindices
            hg.Wirecolors = passWirecolors
            hg.Wireindices = passWireindices

            Return hg


        End Function


    End Class

End Module
