' Builds the vertex, index and color arrays for one I-shaped beam cross-section and packs them
' into a SectionGraphicsStorage. DrawSection3Dbeam is the entry point. It calls
' SectionVerticesbeam for the outline, which passes each stored point through rotatePoint. The
' index builders then add indexOffset to each entry so the arrays address this section's place in
' a larger combined buffer. SideIndicesbeam also refers to vertices a fixed count before
' indexOffset, so a neighbouring section's vertices must already sit there. The only state the
' methods share is the constant table read through BinaryResources.
Partial Friend Class BeamElement
    Inherits HelixPile.ParentSection

#Region "BEAMS GL3D VBO's"

    ''' <summary>
    ''' Parameters are untyped, so the arithmetic on them is late-bound and a non-numeric argument
    ''' fails at run time, not at compile time. Side and wire-side indices are only filled when
    ''' drawSides is true; otherwise those storage members keep whatever SectionGraphicsStorage
    ''' initialises them to.
    ''' </summary>
    Public Function DrawSection3Dbeam(flangeWidth, sectionDepth, flangeThickness, webThickness, xc, yc, zc, indexOffset, drawSides, ya1, ro1, ptx, reserved, Optional colorMode = 0) As Object

        Dim storage As New SectionGraphicsStorage

        ' Solid and wire vertices come from two separate calls with identical arguments; each call
        ' allocates a new array, so the two storage members never share one array.
        storage.Sectionvertices = SectionVerticesbeam(xc, yc, zc, flangeWidth, sectionDepth, flangeThickness, webThickness, ya1, ro1, ptx)

        storage.Wirevertices = SectionVerticesbeam(xc, yc, zc, flangeWidth, sectionDepth, flangeThickness, webThickness, ya1, ro1, ptx)

        ' The same indexOffset is passed to every index builder so solid, wire and side indices
        ' all point at the same block of vertices.
        storage.Sectionindices = SectionIndicesbeam(indexOffset)
        storage.Sectioncolors = SectionColorsbeam(colorMode)

        storage.Wireindices = WireIndicesbeam(indexOffset)

        storage.Wirecolors = WireColorsbeam()

        If drawSides Then

            storage.SideIndices = SideIndicesbeam(indexOffset)

            storage.WireSideIndices = WireSideIndicesbeam(indexOffset)

        End If

        ' The rendering style is read from the resource table, not from a parameter, so every
        ' section built here gets the same style.
        storage.renderingstyle = BinaryResources.GetInt(1)
        Return storage

    End Function

    Public Function SectionVerticesbeam(centerX, centerY, centerZ, flangeWidth, sectionDepth, flangeThickness, webThickness, Optional ya1 = 0, Optional ro1 = 0, Optional ptx = 0) As Object
        Dim vertices(BinaryResources.GetInt(81) - 1) As Single

        ' The first corner uses the minus flange offset on x and the minus depth offset on y;
        ' later corners reuse the same two divided quantities, so the outline stays symmetric
        ' about the center in x and y.
        vertices(BinaryResources.GetInt(1)) = centerX - flangeWidth / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(0)) = centerY - sectionDepth / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(3)) = centerZ
        vertices(BinaryResources.GetInt(2)) = centerX + flangeWidth / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(15)) = centerY - sectionDepth / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(16)) = centerZ
        vertices(BinaryResources.GetInt(17)) = centerX + flangeWidth / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(18)) = centerY - sectionDepth / BinaryResources.GetInt(3) + flangeThickness
        vertices(BinaryResources.GetInt(19)) = centerZ
        ' Moving from the flange to the web swaps flangeWidth for webThickness at the same height,
        ' which forms the inside corner where the flange underside meets the web.
        vertices(BinaryResources.GetInt(20)) = centerX + webThickness / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(21)) = centerY - sectionDepth / BinaryResources.GetInt(3) + flangeThickness
        vertices(BinaryResources.GetInt(22)) = centerZ
        vertices(BinaryResources.GetInt(23)) = centerX + webThickness / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(24)) = centerY + sectionDepth / BinaryResources.GetInt(3) - flangeThickness
        vertices(BinaryResources.GetInt(25)) = centerZ
        vertices(BinaryResources.GetInt(26)) = centerX + flangeWidth / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(27)) = centerY + sectionDepth / BinaryResources.GetInt(3) - flangeThickness
        vertices(BinaryResources.GetInt(28)) = centerZ
        vertices(BinaryResources.GetInt(14)) = centerX + flangeWidth / BinaryResources.GetInt(3)

        vertices(BinaryResources.GetInt(66)) = centerY + sectionDepth / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(42)) = centerZ

        vertices(BinaryResources.GetInt(67)) = centerX - flangeWidth / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(68)) = centerY + sectionDepth / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(69)) = centerZ
        vertices(BinaryResources.GetInt(70)) = centerX - flangeWidth / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(71)) = centerY + sectionDepth / BinaryResources.GetInt(3) - flangeThickness
        vertices(BinaryResources.GetInt(72)) = centerZ
        vertices(BinaryResources.GetInt(73)) = centerX - webThickness / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(74)) = centerY + sectionDepth / BinaryResources.GetInt(3) - flangeThickness
        vertices(BinaryResources.GetInt(75)) = centerZ
        vertices(BinaryResources.GetInt(76)) = centerX - webThickness / BinaryResources.GetInt(3)
        ' Written as centerY plus a negated depth term, this gives the same height as the bottom
        ' flange's top face, closing the left side of the outline level with the right.
        vertices(BinaryResources.GetInt(43)) = centerY + -sectionDepth / BinaryResources.GetInt(3) + flangeThickness
        vertices(BinaryResources.GetInt(77)) = centerZ
        vertices(BinaryResources.GetInt(78)) = centerX - flangeWidth / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(79)) = centerY + -sectionDepth / BinaryResources.GetInt(3) + flangeThickness
        vertices(BinaryResources.GetInt(80)) = centerZ

        ' Yy is the number of fixed-size strides in the array, found by dividing the element count
        ' by the stride length.
        Dim Yy As Double = vertices.Count / BinaryResources.GetDouble(43)
        ' n1 counts strides; subtracting the start value from n1 before multiplying makes the
        ' first stride begin at element zero.
        For n1 As Double = BinaryResources.GetDouble(9) To Yy Step BinaryResources.GetDouble(9)

            ' Three entries of each stride are handed to rotatePoint with the section center and
            ' ya1, ro1 and ptx; CInt turns the Double arithmetic back into array positions.
            rotatePoint(vertices(CInt(BinaryResources.GetDouble(43) * (n1 - BinaryResources.GetDouble(9)))), vertices(CInt(BinaryResources.GetDouble(43) * (n1 - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(9))), vertices(CInt(BinaryResources.GetDouble(43) * (n1 - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(11))), centerX, centerY, centerZ, ya1, ro1, ptx)
        Next
        Return vertices
    End Function

    ''' <summary>
    ''' Produces the index list for the section face, adding indexOffset to every entry so the fixed
    ''' pattern addresses this section's vertices wherever they sit in the shared buffer. With an
    ''' offset of zero, the entries are the bare pattern values.
    ''' </summary>
    Public Function SectionIndicesbeam(indexOffset) As Object

        Dim indices(BinaryResources.GetInt(23) - 1) As Integer

        indices(BinaryResources.GetInt(1)) = indexOffset + BinaryResources.GetInt(1)
        indices(BinaryResources.GetInt(0)) = indexOffset + BinaryResources.GetInt(0)
        indices(BinaryResources.GetInt(3)) = indexOffset + BinaryResources.GetInt(3)
        indices(BinaryResources.GetInt(2)) = indexOffset + BinaryResources.GetInt(22)
        indices(BinaryResources.GetInt(15)) = indexOffset + BinaryResources.GetInt(21)
        indices(BinaryResources.GetInt(16)) = indexOffset + BinaryResources.GetInt(2)
        indices(BinaryResources.GetInt(17)) = indexOffset + BinaryResources.GetInt(15)
        indices(BinaryResources.GetInt(18)) = indexOffset + BinaryResources.GetInt(20)
        indices(BinaryResources.GetInt(19)) = indexOffset + BinaryResources.GetInt(19)
        indices(BinaryResources.GetInt(20)) = indexOffset + BinaryResources.GetInt(16)
        indices(BinaryResources.GetInt(21)) = indexOffset + BinaryResources.GetInt(17)
        indices(BinaryResources.GetInt(22)) = indexOffset + BinaryResources.GetInt(18)
        Return indices


    End Function
    Public Function SectionColorsbeam(colorMode) As Object
        ' The color array has the same length as the vertex array, one color component per stored
        ' coordinate slot.
        Dim colors(BinaryResources.GetInt(81) - 1) As Single


        ' colorMode selects between the two branches; both write entries derived from k in the
        ' same shape, so the array layout does not depend on the mode.
        If colorMode = BinaryResources.GetInt(1) Then
            For k As Integer = BinaryResources.GetInt(0) To BinaryResources.GetInt(23) Step BinaryResources.GetInt(0)
                ' Each shade is a base value plus a scaled sine of k, so neighbouring k get
                ' slightly different tones rather than one flat color.
                colors(BinaryResources.GetInt(2) * k - BinaryResources.GetInt(2)) = BinaryResources.GetDouble(1640) + Math.Sin(k * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)) * BinaryResources.GetDouble(16)
                colors(BinaryResources.GetInt(2) * k - BinaryResources.GetInt(3)) = BinaryResources.GetDouble(1640) + Math.Sin(k * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)) * BinaryResources.GetDouble(16)
                colors(BinaryResources.GetInt(2) * k - BinaryResources.GetInt(0)) = BinaryResources.GetDouble(1640) + Math.Sin(k * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)) * BinaryResources.GetDouble(16)
            Next
        Else


            For k As Integer = BinaryResources.GetInt(0) To BinaryResources.GetInt(23) Step BinaryResources.GetInt(0)
                colors(BinaryResources.GetInt(2) * k - BinaryResources.GetInt(2)) = BinaryResources.GetDouble(1640) + Math.Sin(k * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)) * BinaryResources.GetDouble(16)
                colors(BinaryResources.GetInt(2) * k - BinaryResources.GetInt(3)) = BinaryResources.GetDouble(1640) + Math.Sin(k * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)) * BinaryResources.GetDouble(16)
                colors(BinaryResources.GetInt(2) * k - BinaryResources.GetInt(0)) = BinaryResources.GetDouble(1640) + Math.Sin(k * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)) * BinaryResources.GetDouble(16)
            Next
        End If
        Return colors

    End Function
    ''' <summary>
    ''' Builds the quads that join this section to the one stored before it. Each group of four
    ''' entries takes an edge (i, j) of this outline and adds the matching vertices j − s and i − s,
    ''' giving the sequence i, j, j − s, i − s. The last group goes from the final outline vertex
    ''' back to indexOffset, closing the ring. Entries go below indexOffset by s, so indexOffset
    ''' must be at least s or the indices turn negative.
    ''' </summary>
    Public Function SideIndicesbeam(indexOffset) As Object
        ' s uses the same resource value that sizes the face index array in SectionIndicesbeam.
        Dim s As Integer = BinaryResources.GetInt(23)

        Dim indices(BinaryResources.GetInt(174) - 1) As Integer
        ' The first quad starts at the bare offset, the first vertex of this section.
        indices(BinaryResources.GetInt(1)) = indexOffset

        indices(BinaryResources.GetInt(0)) = indexOffset + BinaryResources.GetInt(0)
        indices(BinaryResources.GetInt(3)) = indexOffset + BinaryResources.GetInt(0) - s
        indices(BinaryResources.GetInt(2)) = indexOffset - s
        indices(BinaryResources.GetInt(15)) = indexOffset + BinaryResources.GetInt(0)
        indices(BinaryResources.GetInt(16)) = indexOffset + BinaryResources.GetInt(3)
        indices(BinaryResources.GetInt(17)) = indexOffset + BinaryResources.GetInt(3) - s
        indices(BinaryResources.GetInt(18)) = indexOffset + BinaryResources.GetInt(0) - s
        indices(BinaryResources.GetInt(19)) = indexOffset + BinaryResources.GetInt(3)
        indices(BinaryResources.GetInt(20)) = indexOffset + BinaryResources.GetInt(2)
        indices(BinaryResources.GetInt(21)) = indexOffset + BinaryResources.GetInt(2) - s
        indices(BinaryResources.GetInt(22)) = indexOffset + BinaryResources.GetInt(3) - s
        indices(BinaryResources.GetInt(23)) = indexOffset + BinaryResources.GetInt(2)
        indices(BinaryResources.GetInt(24)) = indexOffset + BinaryResources.GetInt(15)
        indices(BinaryResources.GetInt(25)) = indexOffset + BinaryResources.GetInt(15) - s
        indices(BinaryResources.GetInt(26)) = indexOffset + BinaryResources.GetInt(2) - s
        indices(BinaryResources.GetInt(27)) = indexOffset + BinaryResources.GetInt(15)
        indices(BinaryResources.GetInt(28)) = indexOffset + BinaryResources.GetInt(16)

        indices(BinaryResources.GetInt(14)) = indexOffset + BinaryResources.GetInt(16) - s
        indices(BinaryResources.GetInt(66)) = indexOffset + BinaryResources.GetInt(15) - s
        indices(BinaryResources.GetInt(42)) = indexOffset + BinaryResources.GetInt(16)

        indices(BinaryResources.GetInt(67)) = indexOffset + BinaryResources.GetInt(17)

        indices(BinaryResources.GetInt(68)) = indexOffset + BinaryResources.GetInt(17) - s
        indices(BinaryResources.GetInt(69)) = indexOffset + BinaryResources.GetInt(16) - s
        indices(BinaryResources.GetInt(70)) = indexOffset + BinaryResources.GetInt(17)
        indices(BinaryResources.GetInt(71)) = indexOffset + BinaryResources.GetInt(18)
        indices(BinaryResources.GetInt(72)) = indexOffset + BinaryResources.GetInt(18) - s
        indices(BinaryResources.GetInt(73)) = indexOffset + BinaryResources.GetInt(17) - s
        indices(BinaryResources.GetInt(74)) = indexOffset + BinaryResources.GetInt(18)
        indices(BinaryResources.GetInt(75)) = indexOffset + BinaryResources.GetInt(19)
        indices(BinaryResources.GetInt(76)) = indexOffset + BinaryResources.GetInt(19) - s
        indices(BinaryResources.GetInt(43)) = indexOffset + BinaryResources.GetInt(18) - s
        indices(BinaryResources.GetInt(77)) = indexOffset + BinaryResources.GetInt(19)
        indices(BinaryResources.GetInt(78)) = indexOffset + BinaryResources.GetInt(20)
        indices(BinaryResources.GetInt(79)) = indexOffset + BinaryResources.GetInt(20) - s
        indices(BinaryResources.GetInt(80)) = indexOffset + BinaryResources.GetInt(19) - s
        indices(BinaryResources.GetInt(81)) = indexOffset + BinaryResources.GetInt(20)
        indices(BinaryResources.GetInt(82)) = indexOffset + BinaryResources.GetInt(21)
        indices(BinaryResources.GetInt(256)) = indexOffset + BinaryResources.GetInt(21) - s
        indices(BinaryResources.GetInt(257)) = indexOffset + BinaryResources.GetInt(20) - s
        indices(BinaryResources.GetInt(37)) = indexOffset + BinaryResources.GetInt(21)
        indices(BinaryResources.GetInt(39)) = indexOffset + BinaryResources.GetInt(22)
        indices(BinaryResources.GetInt(172)) = indexOffset + BinaryResources.GetInt(22) - s
        indices(BinaryResources.GetInt(258)) = indexOffset + BinaryResources.GetInt(21) - s
        indices(BinaryResources.GetInt(259)) = indexOffset + BinaryResources.GetInt(22)
        ' Wrap-around quad: it pairs the section's last outline vertex with its first, and both
        ' with their copies s places back.
        indices(BinaryResources.GetInt(260)) = indexOffset
        indices(BinaryResources.GetInt(173)) = indexOffset - s
        indices(BinaryResources.GetInt(261)) = indexOffset + BinaryResources.GetInt(22) - s

        Return indices

    End Function

#End Region
End Class
