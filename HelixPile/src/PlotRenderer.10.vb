' Builds arrow mesh data. FunDrawArrowbody gathers circles from DrawSection3DCircle and a cone
' from DrawSection3DCone, and appends their vertices, colors and index lists to preallocated
' arrays through forward-only cursors. It then turns every vertex about a pivot with rotatePoint
' and packs the arrays into a GraphicsObjectInt. WireSideIndicesCircle separately builds an index
' array offset by a base value. All sizes, bounds and steps come from BinaryResources, so one
' changed entry alters array lengths and loop counts together.
Partial Module PlotRenderer

    ''' <summary>
    ''' The parameter a is untyped, so the additions below are late-bound and a must be numeric.
    ''' </summary>
    Public Function WireSideIndicesCircle(a)
        Dim WireSideind(BinaryResources.GetInt(291) - 1) As Integer
        Dim ii As Integer = BinaryResources.GetInt(0)

        ' Do...Loop While tests after the body, so at least one pass always runs. Each pass writes
        ' a+(ii-GetInt(0)) at a strided slot and a+ii at that slot plus GetInt(0).
        Do
            WireSideind(BinaryResources.GetInt(3) * (ii - BinaryResources.GetInt(0))) = a + (ii - BinaryResources.GetInt(0))
            WireSideind(BinaryResources.GetInt(3) * (ii - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = a + (ii)
            ii = ii + BinaryResources.GetInt(0)
        Loop While ii <= BinaryResources.GetInt(43)

        ' These two fixed slots are overwritten after the loop, pairing a+GetInt(1) with
        ' a+GetInt(43), the loop's upper bound.
        WireSideind(BinaryResources.GetInt(288)) = a + (BinaryResources.GetInt(1))
        WireSideind(BinaryResources.GetInt(286)) = a + (BinaryResources.GetInt(43))
        Return WireSideind
    End Function

    ''' <summary>
    ''' Fills its arrays in a fixed order: the base circle, then the stacked sections, then the
    ''' info-field circle, then the cone. The parameters are untyped, so all arithmetic on them is
    ''' late-bound.
    ''' </summary>
    Public Function FunDrawArrowbody(a, b, c, d, e, f, g, h, i, j, k)
        'a=r, b=h, c=zbias, d=xaxis, e=yaxis, f=zaxis, g=startplanerot, h=drawmulhi, i=startplaneheight, j=drawmulstartplaneheight, k=placement
        Dim OutputGraphicsStorage As New GraphicsObjectInt
        Dim drawmulhiround As Integer = BinaryResources.GetInt(3)
        Dim drawpowerlast As Integer = BinaryResources.GetInt(33)
        Dim sidecountexpected As Integer = BinaryResources.GetInt(843)
        Dim wireindcountexpected As Integer = BinaryResources.GetInt(169)
        Dim sectionindcountexpected As Integer = BinaryResources.GetInt(291)
        Dim wiresectionindcountexpected As Integer = BinaryResources.GetInt(291)
        ' The GetInt(0) terms cancel, so each array holds exactly the product shown. No copy loop
        ' checks these lengths, so longer section output raises an IndexOutOfRangeException.
        Dim tVertices((drawmulhiround + BinaryResources.GetInt(3)) * drawpowerlast - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As Single
        Dim tSectionvertices(drawmulhiround * drawpowerlast - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As Single
        Dim tColor((drawmulhiround + BinaryResources.GetInt(3)) * drawpowerlast - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As Single
        Dim tIndiceGauze((drawmulhiround + BinaryResources.GetInt(3)) * sidecountexpected + (drawmulhiround - BinaryResources.GetInt(0)) * wireindcountexpected - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As Integer
        Dim tWireColor(drawmulhiround * drawpowerlast - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As Single
        Dim tWireInd(drawmulhiround * sectionindcountexpected + (drawmulhiround - BinaryResources.GetInt(0)) * wiresectionindcountexpected - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As Integer
        ' iver serves vertices and wire vertices, icolor serves colors, iind serves wire indices
        ' and iind2 serves the combined surface indices. They only move forward, so each later
        ' piece appends after the earlier ones.
        Dim iver As Integer = BinaryResources.GetInt(1)
        Dim icolor As Integer = BinaryResources.GetInt(1)
        Dim iind As Integer = BinaryResources.GetInt(1)
        Dim iind2 As Integer = BinaryResources.GetInt(1)

        ' The base ring uses z offset c + j and the flag GetInt(1) <> 0. Its rendering style
        ' becomes the output's.
        Dim returncircl As SectionGraphicsStorage = DrawSection3DCircle(g, a, b, c + j, BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), k)

        OutputGraphicsStorage.renderingStyle = returncircl.renderingstyle

        Dim ii As Integer
        Dim igg As Integer
        igg = returncircl.Sectionvertices.Count - BinaryResources.GetInt(0)
        ii = BinaryResources.GetInt(1)

        While ii <= igg
            tVertices(iver) = returncircl.Sectionvertices(ii)
            tSectionvertices(iver) = returncircl.Wirevertices(ii)
            iver = iver + BinaryResources.GetInt(0)
            tColor(icolor) = returncircl.Sectioncolors(ii)
            icolor = icolor + BinaryResources.GetInt(0)
            ii = ii + BinaryResources.GetInt(0)

        End While
        Dim ii2 As Integer
        Dim igg2 As Integer
        ' Index lists are copied exactly as returned, with nothing added for iver. Any offset into
        ' the combined vertex array must already be in DrawSection3DCircle's values.
        igg2 = returncircl.Sectionindices.Count - BinaryResources.GetInt(0)
        ii2 = BinaryResources.GetInt(1)

        While ii2 <= igg2
            tIndiceGauze(iind2) = returncircl.Sectionindices(ii2)
            iind2 = iind2 + BinaryResources.GetInt(0)
            ii2 = ii2 + BinaryResources.GetInt(0)
        End While

        Dim ii3 As Integer
        Dim igg3 As Integer
        igg3 = returncircl.Wireindices.Count - BinaryResources.GetInt(0)
        ii3 = BinaryResources.GetInt(1)

        While ii3 <= igg3
            tWireInd(iind) = returncircl.Wireindices(ii3)
            iind = iind + BinaryResources.GetInt(0)
            ii3 = ii3 + BinaryResources.GetInt(0)
        End While


        Dim isec As Integer
        Dim igs As Integer
        igs = drawmulhiround - BinaryResources.GetInt(0)
        isec = BinaryResources.GetInt(0)
        Dim iigg0 As Integer
        Dim iigg1 As Integer
        Dim iigg2 As Integer
        Dim iigg3 As Integer
        Dim iigg4 As Integer
        Dim iigg5 As Integer
        Dim iigg6 As Integer
        Dim iigg7 As Integer
        Dim iigg8 As Integer
        Dim iigg9 As Integer

        ' Each pass appends one section's vertices, its section indices, its side indices and its
        ' wire side indices. Its own wire indices are added only on the last pass.
        While isec <= igs

            ' Every section gets the same z offset c + j + h and the opposite flag to the base
            ' ring. Only the fifth argument changes, growing linearly as
            ' drawpowerlast/GetDouble(43) × (1 + isec − GetInt(0)).
            returncircl = DrawSection3DCircle(g, a, b, c + j + h, drawpowerlast / BinaryResources.GetDouble(43) + drawpowerlast / BinaryResources.GetDouble(43) * (isec - BinaryResources.GetInt(0)), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), k)

            iigg0 = returncircl.Sectionvertices.Count - BinaryResources.GetInt(0)
            iigg1 = BinaryResources.GetInt(1)

            While iigg1 <= iigg0
                tVertices(iver) = returncircl.Sectionvertices(iigg1)
                tSectionvertices(iver) = returncircl.Wirevertices(iigg1)
                iver = iver + BinaryResources.GetInt(0)
                tColor(icolor) = returncircl.Sectioncolors(iigg1)
                icolor = icolor + BinaryResources.GetInt(0)
                iigg1 = iigg1 + BinaryResources.GetInt(0)

            End While
            iigg2 = returncircl.Sectionindices.Count - BinaryResources.GetInt(0)
            iigg3 = BinaryResources.GetInt(1)

            While iigg3 <= iigg2
                tIndiceGauze(iind2) = returncircl.Sectionindices(iigg3)
                iind2 = iind2 + BinaryResources.GetInt(0)
                iigg3 = iigg3 + BinaryResources.GetInt(0)
            End While

            iigg4 = returncircl.SideIndices.Count - BinaryResources.GetInt(0)
            iigg5 = BinaryResources.GetInt(1)

            While iigg5 <= iigg4
                tIndiceGauze(iind2) = returncircl.SideIndices(iigg5)
                iind2 = iind2 + BinaryResources.GetInt(0)
                iigg5 = iigg5 + BinaryResources.GetInt(0)
            End While

            If isec = igs Then
                iigg6 = returncircl.Wireindices.Count - BinaryResources.GetInt(0)
                iigg7 = BinaryResources.GetInt(1)

                While iigg7 <= iigg6
                    tWireInd(iind) = returncircl.Wireindices(iigg7)
                    iind = iind + BinaryResources.GetInt(0)
                    iigg7 = iigg7 + BinaryResources.GetInt(0)
                End While

            End If

            iigg8 = returncircl.WireSideIndices.Count - BinaryResources.GetInt(0)
            iigg9 = BinaryResources.GetInt(1)

            While iigg9 <= iigg8
                tWireInd(iind) = returncircl.WireSideIndices(iigg9)
                iind = iind + BinaryResources.GetInt(0)
                iigg9 = iigg9 + BinaryResources.GetInt(0)
            End While

            isec = isec + BinaryResources.GetInt(0)
        End While

        ' info field creation

        returncircl = DrawSection3DCircle(i, a, b, c + j, drawpowerlast / BinaryResources.GetDouble(43) * BinaryResources.GetDouble(11), BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), k)

        ' The info-field circle above takes i as its first argument. Like the cone, it adds only
        ' vertices, colors and surface indices, never wire data. tSectionvertices lacks the extra
        ' GetInt(3) blocks that tVertices has.
        Dim ii4 As Integer = returncircl.Sectionvertices.Count - BinaryResources.GetInt(0)
        Dim i4 As Integer = BinaryResources.GetInt(1)

        While i4 <= ii4
            tVertices(iver) = returncircl.Sectionvertices(i4)
            iver = iver + BinaryResources.GetInt(0)
            tColor(icolor) = returncircl.Sectioncolors(i4)
            icolor = icolor + BinaryResources.GetInt(0)
            i4 = i4 + BinaryResources.GetInt(0)

        End While
        Dim ii5 As Integer = returncircl.Sectionindices.Count - BinaryResources.GetInt(0)
        Dim i5 As Integer = BinaryResources.GetInt(1)

        While i5 <= ii5
            tIndiceGauze(iind2) = returncircl.Sectionindices(i5)
            iind2 = iind2 + BinaryResources.GetInt(0)
            i5 = i5 + BinaryResources.GetInt(0)
        End While

        ' The fifth argument is computed in Double as drawpowerlast/GetDouble(43)*GetDouble(43),
        ' so it equals drawpowerlast up to rounding.
        returncircl = DrawSection3DCone(j, i, a, b, c + j, drawpowerlast / BinaryResources.GetDouble(43) * BinaryResources.GetDouble(43), BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), k)

        Dim ii6 As Integer = returncircl.Sectionvertices.Count - BinaryResources.GetInt(0)
        Dim ii66 As Integer = BinaryResources.GetInt(1)

        While ii66 <= ii6
            tVertices(iver) = returncircl.Sectionvertices(ii66)
            iver = iver + BinaryResources.GetInt(0)
            tColor(icolor) = returncircl.Sectioncolors(ii66)
            icolor = icolor + BinaryResources.GetInt(0)
            ii66 = ii66 + BinaryResources.GetInt(0)
        End While

        Dim ii7 As Integer = returncircl.Sectionindices.Count - BinaryResources.GetInt(0)
        Dim ii77 As Integer = BinaryResources.GetInt(1)

        While ii77 <= ii7
            tIndiceGauze(iind2) = returncircl.Sectionindices(ii77)
            iind2 = iind2 + BinaryResources.GetInt(0)
            ii77 = ii77 + BinaryResources.GetInt(0)
        End While

        ' The group count comes from the full array length, not from iver, so slots never written
        ' are rotated too. CInt rounds each Double index to the nearest integer.
        Dim rotcounter As Double
        rotcounter = tVertices.Count / BinaryResources.GetDouble(43)

        Dim rrci As Double = BinaryResources.GetDouble(9)

        While rrci <= rotcounter
            ' The elements go ByRef, so the results land back in tVertices. The pivot is (a, b,
            ' c), and d, e, f become rotatePoint's g, h, i.
            rotatePoint(tVertices(CInt(BinaryResources.GetDouble(43) * (rrci - BinaryResources.GetDouble(9)))), tVertices(CInt(BinaryResources.GetDouble(43) * (rrci - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(9))), tVertices(CInt(BinaryResources.GetDouble(43) * (rrci - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(11))), a, b, c, d, e, f)
            rrci += BinaryResources.GetDouble(9)
        End While

        OutputGraphicsStorage.vertices = tVertices
        OutputGraphicsStorage.Wirevertices = tSectionvertices
        OutputGraphicsStorage.colors = tColor
        OutputGraphicsStorage.indices = tIndiceGauze
        OutputGraphicsStorage.Wirecolors = tWireColor
        OutputGraphicsStorage.Wireindices = tWireInd

        Return OutputGraphicsStorage

    End Function

    ''' <summary>
    ''' Moves the point to the pivot, applies up to three plane rotations and moves it back. The
    ''' rotations do not commute, so the order matters: i in xy, then g in yz, then h in zx. A
    ''' rotation is skipped when its angle equals GetInt(1).
    ''' </summary>
    Public Sub rotatePoint(ByRef a, ByRef b, ByRef c, d, e, f, g, h, i)

        a = a - d
        b = b - e
        c = c - f

        If i <> BinaryResources.GetInt(1) Then

            ' temp keeps the new a, so b is still computed from the original a. For example, a =
            ' 1, b = 0 and i = π/2 give temp ≈ 0 and b = 1, a counter-clockwise quarter turn.
            ' Results pass through Single, so each rotation rounds the values to single precision.
            Dim temp As Single
            temp = a * Math.Cos(i) - b * Math.Sin(i)
            b = CSng(a * Math.Sin(i) + b * Math.Cos(i))
            a = temp

        End If

        If g <> BinaryResources.GetInt(1) Then

            Dim temp As Single
            temp = b * Math.Cos(g) - c * Math.Sin(g)
            c = CSng(b * Math.Sin(g) + c * Math.Cos(g))
            b = temp

        End If


        If h <> BinaryResources.GetInt(1) Then


            Dim temp As Single
            temp = c * Math.Cos(h) - a * Math.Sin(h)
            a = CSng(c * Math.Sin(h) + a * Math.Cos(h))
            c = temp

        End If


        ' Adding the pivot back means a point equal to (d, e, f) comes out unchanged, whatever the
        ' angles.
        a = a + d
        b = b + e
        c = c + f

    End Sub

End Module
