' Builds the flat vertex, color and index arrays that draw a pipe cross-section as two concentric
' rings, plus a DrawSection3Dhs builder that fills a SectionGraphicsStorage from the HS-suffixed
' array builders instead. The vertex builder places one ring at radius rad and a second at rad2 in
' the same block, with the second ring's entries shifted by a fixed offset. The index builders
' assume exactly that layout: ring points in angular order from a caller-supplied startIndex, the
' second ring after the first. Every size, step and offset is read from BinaryResources, so the
' builders only agree with each other while those shared resource values stay unchanged.
Partial Friend Class BeamElement
    Inherits HelixPile.ParentSection

#Region "Pipe Graphics"

    Public Function SectionColorsPipe(ByVal color As Object) As Object
        ' The array length comes from the same resource as the vertex array in
        ' SectionWireVerticesPipe, so each vertex entry has a matching color entry.
        Dim colors(BinaryResources.GetInt(169) - 1) As Single
        ' Late-bound comparison on an Object argument; a color equal to this resource value picks
        ' the sine-based shading, and any other value, including the default 0 of DrawSection3Dhs,
        ' picks the cosine branch.
        If color = BinaryResources.GetInt(1) Then
            ' Inside each pass, the three writes give the entries at these three offsets the same
            ' value, so the shade changes only with i.
            For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)
                colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2)) = BinaryResources.GetDouble(1640) + Math.Sin(i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(16)
                colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(3)) = BinaryResources.GetDouble(1640) + Math.Sin(i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(16)
                colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(0)) = BinaryResources.GetDouble(1640) + Math.Sin(i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(16)
            Next
            ' The second pass repeats the first at the ring offset, so the second ring gets the
            ' same shade as the first at each angular step.
            For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)
                colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2) + BinaryResources.GetInt(843)) = BinaryResources.GetDouble(1640) + Math.Sin(i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(16)
                colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(3) + BinaryResources.GetInt(843)) = BinaryResources.GetDouble(1640) + Math.Sin(i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(16)
                colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(0) + BinaryResources.GetInt(843)) = BinaryResources.GetDouble(1640) + Math.Sin(i * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(16)
            Next
        Else
            ' This cosine term also multiplies i by an extra resource factor, so the shade cycles
            ' at a different rate than in the sine branch.
            For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)
                colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2)) = BinaryResources.GetDouble(2) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
                colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(3)) = BinaryResources.GetDouble(2) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
                colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(0)) = BinaryResources.GetDouble(2) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
            Next
            For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)
                colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2) + BinaryResources.GetInt(843)) = BinaryResources.GetDouble(2) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
                colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(3) + BinaryResources.GetInt(843)) = BinaryResources.GetDouble(2) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
                colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(0) + BinaryResources.GetInt(843)) = BinaryResources.GetDouble(2) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
            Next
        End If
        Return colors
    End Function

    ''' <summary>
    ''' Returns face indices that join each ring point to the next, and to the two points ringOffset
    ''' positions earlier; startIndex is the position of this section's first vertex in the shared
    ''' vertex buffer.
    ''' </summary>
    Public Function SideIndicesPipe(ByVal startIndex As Object) As Object
        Dim indices(BinaryResources.GetInt(1084) - 1) As Integer
        ' ringOffset is subtracted from every corner below, so each face reaches back to vertices
        ' already placed ringOffset positions before this section.
        Dim ringOffset As Integer = BinaryResources.GetInt(291)
        For j = BinaryResources.GetInt(1) To BinaryResources.GetInt(76) Step BinaryResources.GetInt(0)
            ' Each pass writes eight entries: the first four are a quad on the first ring (j, its
            ' neighbour, then both minus ringOffset), and the last four repeat it on the second
            ' ring.
            indices(BinaryResources.GetInt(19) * j) = startIndex + j
            indices(BinaryResources.GetInt(19) * j + BinaryResources.GetInt(0)) = startIndex + j + BinaryResources.GetInt(0)
            indices(BinaryResources.GetInt(19) * j + BinaryResources.GetInt(3)) = startIndex + j + BinaryResources.GetInt(0) - ringOffset
            indices(BinaryResources.GetInt(19) * j + BinaryResources.GetInt(2)) = startIndex + j - ringOffset
            ' Adding this resource offset moves the second quad of each pair onto the second
            ' ring's block of vertices.
            indices(BinaryResources.GetInt(19) * j + BinaryResources.GetInt(15)) = startIndex + BinaryResources.GetInt(77) + j
            indices(BinaryResources.GetInt(19) * j + BinaryResources.GetInt(16)) = startIndex + BinaryResources.GetInt(77) + j + BinaryResources.GetInt(0)
            indices(BinaryResources.GetInt(19) * j + BinaryResources.GetInt(17)) = startIndex + BinaryResources.GetInt(77) + j + BinaryResources.GetInt(0) - ringOffset
            indices(BinaryResources.GetInt(19) * j + BinaryResources.GetInt(18)) = startIndex + BinaryResources.GetInt(77) + j - ringOffset
        Next
        ' The final segment is written outside the loop, so the last ring point links back to
        ' startIndex and closes the loop.
        Dim i As Integer = BinaryResources.GetInt(43)
        indices(BinaryResources.GetInt(19) * i) = startIndex + i
        ' Here startIndex replaces startIndex + i + 1, which stops the last quad from pointing
        ' into the next ring's vertices.
        indices(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(0)) = startIndex
        indices(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(3)) = startIndex - ringOffset
        indices(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(2)) = startIndex + i - ringOffset
        indices(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(15)) = startIndex + BinaryResources.GetInt(77) + i
        indices(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(16)) = startIndex + BinaryResources.GetInt(77)
        indices(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(17)) = startIndex + BinaryResources.GetInt(77) - ringOffset
        indices(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(18)) = startIndex + BinaryResources.GetInt(77) + i - ringOffset
        Return indices
    End Function

    ''' <summary>
    ''' Vertices go into one flat Single array, so Object results of the trigonometric sums are
    ''' narrowed to Single on assignment; bpoint is accepted but this method never reads it.
    ''' </summary>
    Public Function SectionWireVerticesPipe(ByVal rad As Object, ByVal rad2 As Object, ByVal px As Object, ByVal py As Object, ByVal pz As Object, ByVal rotationAngle As Object, ByVal angle2 As Object, ByVal anglez As Object, ByVal bpoint As Object) As Object
        Dim vertices(BinaryResources.GetInt(169) - 1) As Single
        For j = BinaryResources.GetInt(0) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)
            ' Each point sits on a circle around (px, py): cos gives the x entry and sin the y
            ' entry, with the radius divided by a resource value and the angle growing linearly
            ' with j.
            vertices(BinaryResources.GetInt(2) * (j - BinaryResources.GetInt(0))) = px + rad / BinaryResources.GetInt(3) * Math.Cos(j / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            vertices(BinaryResources.GetInt(2) * (j - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = py + rad / BinaryResources.GetInt(3) * Math.Sin(j / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            ' Every point of both rings gets the same z, pz, so before rotation the section lies
            ' flat in one plane.
            vertices(BinaryResources.GetInt(2) * (j - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = pz
        Next
        For j = BinaryResources.GetInt(0) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)
            ' Same circle as the first loop but with rad2, written after the first ring's block at
            ' the same offset the color and index builders use.
            vertices(BinaryResources.GetInt(2) * (j - BinaryResources.GetInt(0)) + BinaryResources.GetInt(843)) = px + rad2 / BinaryResources.GetInt(3) * Math.Cos(j / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            vertices(BinaryResources.GetInt(2) * (j - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0) + BinaryResources.GetInt(843)) = py + rad2 / BinaryResources.GetInt(3) * Math.Sin(j / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            vertices(BinaryResources.GetInt(2) * (j - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3) + BinaryResources.GetInt(843)) = pz
        Next
        ' reichweite is the number of points, found by dividing the entry count by the per-point
        ' stride used in the rotation loop.
        Dim reichweite As Double = vertices.Count / BinaryResources.GetDouble(43)
        ' The loop counter is a Double but serves as an array index, so each index expression is
        ' converted to an integer when the element is accessed.
        For i = BinaryResources.GetDouble(9) To reichweite Step BinaryResources.GetDouble(9)
            ' Passes the consecutive entries of one point, with the centre (px, py, pz) and the
            ' three angles, to rotatePoint; this runs after both rings are built so both turn
            ' about the same centre.
            rotatePoint(vertices(BinaryResources.GetDouble(43) * (i - BinaryResources.GetDouble(9))), vertices(BinaryResources.GetDouble(43) * (i - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(9)), vertices(BinaryResources.GetDouble(43) * (i - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(11)), px, py, pz, rotationAngle, angle2, anglez)
        Next
        Return vertices
    End Function

    ''' <summary>
    ''' Builds line-segment indices for the wire view: each pass pairs a ring point with its
    ''' neighbour on the first ring, then on the second ring.
    ''' </summary>
    Public Function WireIndicesPipe(ByVal startIndex As Object) As Object
        Dim j As Integer
        Dim indices(BinaryResources.GetInt(882) - 1) As Integer
        For j = BinaryResources.GetInt(1) To BinaryResources.GetInt(76) Step BinaryResources.GetInt(0)
            indices(BinaryResources.GetInt(15) * j) = startIndex + j
            indices(BinaryResources.GetInt(15) * j + BinaryResources.GetInt(0)) = startIndex + j + BinaryResources.GetInt(0)
            ' Adding this resource offset moves the second pair onto the second ring's block, the
            ' same offset SideIndicesPipe uses.
            indices(BinaryResources.GetInt(15) * j + BinaryResources.GetInt(3)) = startIndex + BinaryResources.GetInt(77) + j
            indices(BinaryResources.GetInt(15) * j + BinaryResources.GetInt(2)) = startIndex + BinaryResources.GetInt(77) + j + BinaryResources.GetInt(0)
        Next
        ' As in SideIndicesPipe, the closing segment is written separately so the last point wraps
        ' back to startIndex instead of the next ring.
        Dim i As Integer = BinaryResources.GetInt(43)
        indices(BinaryResources.GetInt(15) * i) = startIndex + i
        indices(BinaryResources.GetInt(15) * i + BinaryResources.GetInt(0)) = startIndex
        indices(BinaryResources.GetInt(15) * i + BinaryResources.GetInt(3)) = startIndex + BinaryResources.GetInt(77) + i
        indices(BinaryResources.GetInt(15) * i + BinaryResources.GetInt(2)) = startIndex + BinaryResources.GetInt(77)
        Return indices
    End Function

    Public Function WireColorsPipe() As Object
        ' A new Single array holds only zeros, so every wire vertex gets the same zero color; its
        ' length matches the vertex array.
        Return New Single(BinaryResources.GetInt(169) - 1) {}
    End Function

    ''' <summary>
    ''' Builds pairs of indices joining consecutive ring points from startIndex onward; the last two
    ''' entries are set after the loop.
    ''' </summary>
    Public Function WireSideIndicesPipe(ByVal startIndex As Object) As Object
        Dim j As Integer
        Dim indices(BinaryResources.GetInt(291) - 1) As Integer
        For j = BinaryResources.GetInt(0) To BinaryResources.GetInt(43) Step BinaryResources.GetInt(0)
            ' Both entries of each pair are written from j, so consecutive pairs share the point
            ' where one segment ends and the next begins.
            indices(BinaryResources.GetInt(3) * (j - BinaryResources.GetInt(0))) = startIndex + (j - BinaryResources.GetInt(0))
            indices(BinaryResources.GetInt(3) * (j - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = startIndex + j
        Next
        ' These two writes come after the loop and overwrite the entries at these positions,
        ' setting the final pair explicitly.
        indices(BinaryResources.GetInt(288)) = startIndex + BinaryResources.GetInt(1)
        indices(BinaryResources.GetInt(286)) = startIndex + BinaryResources.GetInt(43)
        Return indices
    End Function

    Public Function DrawSection3Dhs(ByVal rad As Object, ByVal rad2 As Object, ByVal px As Object, ByVal py As Object, ByVal pz As Object, ByVal Numberofangles As Object, ByVal IncludeSides As Object, ByVal rotationAngle As Object, ByVal angle2 As Object, ByVal anglez As Object, ByVal bpoint As Object, Optional ByVal color As Object = 0) As Object
        ' A fresh storage object is returned on each call, so callers never share arrays between
        ' sections.
        Dim storage As HelixPile.SectionGraphicsStorage = New HelixPile.SectionGraphicsStorage()
        ' Both radii are passed twice, and vertices are built by SectionVerticesHS, not
        ' SectionWireVerticesPipe.
        storage.Sectionvertices = SectionVerticesHS(px, py, pz, rad, rad, rad2, rad2, rotationAngle, angle2, anglez)
        ' The wire vertices come from a second identical call, so they are a separate array from
        ' the section vertices and one can change without affecting the other.
        storage.Wirevertices = SectionVerticesHS(px, py, pz, rad, rad, rad2, rad2, rotationAngle, angle2, anglez)
        ' Numberofangles drives every index builder here, while the color builders get only color
        ' and the vertex builders take no count at all.
        storage.Sectionindices = SectionIndicesHS(Numberofangles)
        storage.Sectioncolors = SectionColorsHS(color)
        storage.Wireindices = WireIndicesHS(Numberofangles)
        storage.Wirecolors = WireColorsHS()
        ' When IncludeSides is false, SideIndices and WireSideIndices keep whatever
        ' SectionGraphicsStorage's constructor gives them.
        If IncludeSides Then
            storage.SideIndices = SideIndicesHS(Numberofangles)
            storage.WireSideIndices = WireSideIndicesHS(Numberofangles)
        End If
        ' renderingstyle is set last from a resource value, after all arrays are filled.
        storage.renderingstyle = BinaryResources.GetInt(1)
        Return storage
    End Function
#End Region
End Class
