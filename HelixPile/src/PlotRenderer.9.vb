' Builds the vertex, index and color arrays for one section of a 3D plot: a ring of points plus
' one extra point, rotated in place, with triangle-fan, wireframe and side-wall index lists
' shifted by startIndex so several sections can share one vertex buffer. DrawSection3DCircle and
' DrawSection3DCone gather these arrays into a SectionGraphicsStorage, filling the side arrays
' only when drawSides is set, because those indices reach back into an earlier section's vertices.
' Every size, loop bound and offset comes from BinaryResources, so functions that share a key must
' keep using the same key or array lengths and index ranges drift apart. WireIndicesHS,
' WireColorsHS and WireSideIndicesHS build a separate fixed wire layout in the same manner.
Partial Module PlotRenderer
    ''' <summary>
    ''' startIndex is untyped and so late-bound; each entry is startIndex plus a table value, giving
    ''' a fixed pattern of vertex references moved to wherever this section's wire vertices begin.
    ''' Each blank-separated group writes four slots.
    ''' </summary>
    Function WireIndicesHS(startIndex)
        Dim indices(BinaryResources.GetInt(27) - 1) As Integer
        indices(BinaryResources.GetInt(1)) = startIndex + BinaryResources.GetInt(1)
        indices(BinaryResources.GetInt(0)) = startIndex + BinaryResources.GetInt(0)
        indices(BinaryResources.GetInt(3)) = startIndex + BinaryResources.GetInt(1)
        indices(BinaryResources.GetInt(2)) = startIndex + BinaryResources.GetInt(21)

        indices(BinaryResources.GetInt(15)) = startIndex + BinaryResources.GetInt(0)
        indices(BinaryResources.GetInt(16)) = startIndex + BinaryResources.GetInt(22)
        indices(BinaryResources.GetInt(17)) = startIndex + BinaryResources.GetInt(21)
        indices(BinaryResources.GetInt(18)) = startIndex + BinaryResources.GetInt(22)

        indices(BinaryResources.GetInt(19)) = startIndex + BinaryResources.GetInt(2)
        indices(BinaryResources.GetInt(20)) = startIndex + BinaryResources.GetInt(15)
        indices(BinaryResources.GetInt(21)) = startIndex + BinaryResources.GetInt(2)
        indices(BinaryResources.GetInt(22)) = startIndex + BinaryResources.GetInt(18)

        indices(BinaryResources.GetInt(23)) = startIndex + BinaryResources.GetInt(15)
        indices(BinaryResources.GetInt(24)) = startIndex + BinaryResources.GetInt(19)
        indices(BinaryResources.GetInt(25)) = startIndex + BinaryResources.GetInt(18)
        indices(BinaryResources.GetInt(26)) = startIndex + BinaryResources.GetInt(19)

        Return indices

    End Function


    ''' <summary>
    ''' Writes the same table float into all three channels of every color triple, so the HS
    ''' wireframe is one flat shade. The slot expressions grow with the multiplier times i, so the
    ''' array length has to cover the loop's last step.
    ''' </summary>
    Function WireColorsHS()

        Dim m_shaderColors As Single() = New Single(BinaryResources.GetInt(81) - 1) {}
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(23) Step BinaryResources.GetInt(0)
            m_shaderColors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2)) = BinaryResources.GetFloat(20)
            m_shaderColors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(3)) = BinaryResources.GetFloat(20)
            m_shaderColors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(0)) = BinaryResources.GetFloat(20)
        Next

        Return m_shaderColors

    End Function

    ''' <summary>
    ''' Entries alternate between a vertex of this section and the same-numbered vertex one HS block
    ''' earlier (startIndex minus offset), which gives the lines joining consecutive sections. A
    ''' startIndex below offset would yield negative indices, so this is only meaningful when a
    ''' previous section exists.
    ''' </summary>
    Function WireSideIndicesHS(startIndex)

        Dim offset = BinaryResources.GetInt(23)
        Dim indices(BinaryResources.GetInt(19) - 1) As Integer
        indices(BinaryResources.GetInt(1)) = startIndex
        indices(BinaryResources.GetInt(0)) = startIndex - offset
        indices(BinaryResources.GetInt(3)) = startIndex + BinaryResources.GetInt(0)
        indices(BinaryResources.GetInt(2)) = startIndex + BinaryResources.GetInt(0) - offset
        indices(BinaryResources.GetInt(15)) = startIndex + BinaryResources.GetInt(21)
        indices(BinaryResources.GetInt(16)) = startIndex + BinaryResources.GetInt(21) - offset
        indices(BinaryResources.GetInt(17)) = startIndex + BinaryResources.GetInt(22)
        indices(BinaryResources.GetInt(18)) = startIndex + BinaryResources.GetInt(22) - offset
        Return indices


    End Function

    ''' <summary>
    ''' Each array is computed independently from the arguments, so the order of these assignments
    ''' does not matter; node is read only for the section colors.
    ''' </summary>
    Function DrawSection3DCircle(diameter, centerX, centerY, centerZ, startIndex, drawSides, angleX, angleY, angleZ, node)
        Dim storage As New HelixPile.SectionGraphicsStorage
        storage.Sectionvertices = SectionVerticesCircle(diameter, centerX, centerY, centerZ, angleX, angleY, angleZ)
        storage.Wirevertices = SectionWireVerticesCircle(diameter, centerX, centerY, centerZ, angleX, angleY, angleZ)
        storage.Sectionindices = SectionIndicesCircle(startIndex)
        storage.Sectioncolors = SectionColorsCircle(node)
        storage.Wireindices = WireIndicesCircle(startIndex)
        storage.Wirecolors = WireColorsCircle()
        ' The side indices subtract one section's vertex count from startIndex, so without
        ' drawSides they keep whatever value SectionGraphicsStorage starts with.
        If drawSides Then
            storage.SideIndices = SideIndicesCircle(startIndex)
            storage.WireSideIndices = WireSideIndicesCircle(startIndex)
        End If

        ' Both draw functions set renderingstyle from the same key.
        storage.renderingstyle = BinaryResources.GetInt(0)

        Return storage



    End Function


    ''' <summary>
    ''' Same layout as the circle, except that the extra point lies height below centerZ, so the fan
    ''' triangles from SectionIndicesCircle form a cone surface to that apex instead of a flat disc.
    ''' </summary>
    Function DrawSection3DCone(diameter, height, centerX, centerY, centerZ, startIndex, drawSides, angleX, angleY, angleZ, node)

        Dim storage As New HelixPile.SectionGraphicsStorage
        storage.Sectionvertices = SectionVerticesCone(diameter, height, centerX, centerY, centerZ, angleX, angleY, angleZ)
        ' The wire vertices are the cone vertices themselves, so the ring lines from
        ' WireIndicesCircle follow the same points as the surface.
        storage.Wirevertices = SectionVerticesCone(diameter, height, centerX, centerY, centerZ, angleX, angleY, angleZ)
        storage.Sectionindices = SectionIndicesCircle(startIndex)
        storage.Sectioncolors = SectionColorsCircle(node)
        storage.Wireindices = WireIndicesCircle(startIndex)
        storage.Wirecolors = WireColorsCircle()
        If drawSides Then
            storage.SideIndices = SideIndicesCircle(startIndex)
            storage.WireSideIndices = WireSideIndicesCircle(startIndex)
        End If

        storage.renderingstyle = BinaryResources.GetInt(0)

        Return storage



    End Function


    ''' <summary>
    ''' Places points on a circle of radius diameter divided by a table value in the plane z =
    ''' centerZ, with the angle stepping linearly in i. It then stores the center as one more point
    ''' and rotates every point about the center.
    ''' </summary>
    Function SectionVerticesCircle(diameter, centerX, centerY, centerZ, angleX, angleY, angleZ)

        Dim vertices(BinaryResources.GetInt(33) - 1) As Single

        ' Each point takes three consecutive slots for x, y and z, starting at the multiplier
        ' times (i minus the first value).
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)
            vertices(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0))) = centerX + (diameter / BinaryResources.GetInt(3)) * Math.Cos(i / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            vertices(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = centerY + (diameter / BinaryResources.GetInt(3)) * Math.Sin(i / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            vertices(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = centerZ
        Next


        ' The center sits in fixed slots after the ring, and the fan indices refer to it by a
        ' fixed offset from startIndex.
        vertices(BinaryResources.GetInt(843)) = centerX
        vertices(BinaryResources.GetInt(374)) = centerY
        vertices(BinaryResources.GetInt(461)) = centerZ

        ' j and its bounds are Double. vertices.Count divided by the per-point stride gives the
        ' number of points, and Visual Basic's implicit conversion rounds each Double subscript to
        ' an Integer.
        For j = BinaryResources.GetDouble(9) To vertices.Count / BinaryResources.GetDouble(43) Step BinaryResources.GetDouble(9)

            ' The return value of rotatePoint is discarded, so the rotation can only reach the
            ' array through the three element arguments, which Visual Basic passes by reference
            ' when those parameters are ByRef.
            rotatePoint(vertices(BinaryResources.GetDouble(43) * (j - BinaryResources.GetDouble(9))), vertices(BinaryResources.GetDouble(43) * (j - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(9)), vertices(BinaryResources.GetDouble(43) * (j - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(11)), centerX, centerY, centerZ, angleX, angleY, angleZ)

        Next

        Return vertices

    End Function


    ''' <summary>
    ''' Same ring as SectionVerticesCircle; only the extra point differs.
    ''' </summary>
    Function SectionVerticesCone(diameter, height, centerX, centerY, centerZ, angleX, angleY, angleZ)

        Dim vertices(BinaryResources.GetInt(33) - 1) As Single

        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)
            vertices(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0))) = centerX + (diameter / BinaryResources.GetInt(3)) * Math.Cos(i / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            vertices(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = centerY + (diameter / BinaryResources.GetInt(3)) * Math.Sin(i / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            vertices(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = centerZ
        Next


        vertices(BinaryResources.GetInt(843)) = centerX
        vertices(BinaryResources.GetInt(374)) = centerY
        ' The apex is moved height below centerZ before the rotation, so after the rotation it
        ' stays on the section's rotated axis.
        vertices(BinaryResources.GetInt(461)) = centerZ - height

        For j = BinaryResources.GetDouble(9) To vertices.Count / BinaryResources.GetDouble(43) Step BinaryResources.GetDouble(9)

            rotatePoint(vertices(BinaryResources.GetDouble(43) * (j - BinaryResources.GetDouble(9))), vertices(BinaryResources.GetDouble(43) * (j - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(9)), vertices(BinaryResources.GetDouble(43) * (j - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(11)), centerX, centerY, centerZ, angleX, angleY, angleZ)

        Next

        Return vertices

    End Function


    ''' <summary>
    ''' Triangle fan: every triangle shares the fixed extra point, so its index is a constant offset
    ''' from startIndex.
    ''' </summary>
    Function SectionIndicesCircle(startIndex)

        Dim indices(BinaryResources.GetInt(843) - 1) As Integer

        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(43) Step BinaryResources.GetInt(0)
            ' Each step writes one triangle made of the extra point, the previous ring point and
            ' the current one, so consecutive triangles share an edge.
            indices(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0))) = startIndex + BinaryResources.GetInt(77)
            indices(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = startIndex + i - BinaryResources.GetInt(0)
            indices(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = startIndex + i
        Next

        ' The loop only pairs i with i minus one, so this closing triangle joins the point reached
        ' on the loop's last step to the point at key 1.
        indices(BinaryResources.GetInt(1089)) = startIndex + BinaryResources.GetInt(77)
        indices(BinaryResources.GetInt(1088)) = startIndex + BinaryResources.GetInt(43)
        indices(BinaryResources.GetInt(1087)) = startIndex + BinaryResources.GetInt(1)


        Return indices

    End Function

    ''' <summary>
    ''' For each vertex, each channel is the node's base color divided by a table value, minus a
    ''' cosine term that changes with i, which shades the ring. node is late-bound and must expose
    ''' NodeSectionColors with at least three entries.
    ''' </summary>
    Function SectionColorsCircle(node)

        Dim colors(BinaryResources.GetInt(33) - 1) As Single

        ' The loop bound uses key 78, the same key that SideIndicesCircle uses as its offset back
        ' to the previous section.
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(78) Step BinaryResources.GetInt(0)

            colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2)) = node.NodeSectionColors(0) / BinaryResources.GetInt(444) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
            colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(3)) = node.NodeSectionColors(1) / BinaryResources.GetInt(444) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)
            colors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(0)) = node.NodeSectionColors(2) / BinaryResources.GetInt(444) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(286)

        Next

        Return colors

    End Function


    ''' <summary>
    ''' Each step writes two triangles, six indices, that join the edge from i minus one to i on
    ''' this section with the same edge offset vertices earlier. Together they form one quad of the
    ''' side wall.
    ''' </summary>
    Function SideIndicesCircle(startIndex)
        Dim indices(BinaryResources.GetInt(169) - 1) As Integer
        Dim offset = BinaryResources.GetInt(78)

        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(43) Step BinaryResources.GetInt(0)
            indices(BinaryResources.GetInt(17) * (i - BinaryResources.GetInt(0))) = startIndex + (i - BinaryResources.GetInt(0))
            indices(BinaryResources.GetInt(17) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = startIndex + i
            ' Subtracting offset selects the matching vertex in the previous section, so
            ' startIndex must be at least offset or these indices go negative.
            indices(BinaryResources.GetInt(17) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = startIndex + i - BinaryResources.GetInt(0) - offset
            indices(BinaryResources.GetInt(17) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(2)) = startIndex + i - BinaryResources.GetInt(0) - offset
            indices(BinaryResources.GetInt(17) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(15)) = startIndex + i - offset
            indices(BinaryResources.GetInt(17) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(16)) = startIndex + i
        Next

        ' These six slots close the wall between the loop's last point and the point at key 1, a
        ' step that the loop's i-minus-one pairing cannot reach.
        indices(BinaryResources.GetInt(381)) = startIndex + BinaryResources.GetInt(1)
        indices(BinaryResources.GetInt(442)) = startIndex + BinaryResources.GetInt(43)
        indices(BinaryResources.GetInt(399)) = startIndex + BinaryResources.GetInt(1) - offset
        indices(BinaryResources.GetInt(441)) = startIndex + BinaryResources.GetInt(1) - offset
        indices(BinaryResources.GetInt(1360)) = startIndex + BinaryResources.GetInt(43) - offset
        indices(BinaryResources.GetInt(1361)) = startIndex + BinaryResources.GetInt(43)


        Return indices

    End Function


    ''' <summary>
    ''' Computes the same values as SectionVerticesCircle but in a new array, so the fill buffer and
    ''' the wire buffer never alias each other.
    ''' </summary>
    Function SectionWireVerticesCircle(diameter, centerX, centerY, centerZ, angleX, angleY, angleZ)

        Dim vertices(BinaryResources.GetInt(33) - 1) As Single

        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)
            vertices(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0))) = centerX + (diameter / BinaryResources.GetInt(3)) * Math.Cos(i / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            vertices(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = centerY + (diameter / BinaryResources.GetInt(3)) * Math.Sin(i / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
            vertices(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = centerZ
        Next

        ' The extra point is stored here as well, so wire vertex numbering matches section vertex
        ' numbering.
        vertices(BinaryResources.GetInt(843)) = centerX
        vertices(BinaryResources.GetInt(374)) = centerY
        vertices(BinaryResources.GetInt(461)) = centerZ

        For j = BinaryResources.GetDouble(9) To vertices.Count / BinaryResources.GetDouble(43) Step BinaryResources.GetDouble(9)

            rotatePoint(vertices(BinaryResources.GetDouble(43) * (j - BinaryResources.GetDouble(9))), vertices(BinaryResources.GetDouble(43) * (j - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(9)), vertices(BinaryResources.GetDouble(43) * (j - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(11)), centerX, centerY, centerZ, angleX, angleY, angleZ)

        Next

        Return vertices

    End Function

    ''' <summary>
    ''' Line list: each step writes the pair (previous ring point, current ring point), so the pairs
    ''' trace the ring edge.
    ''' </summary>
    Function WireIndicesCircle(startIndex)
        Dim indices(BinaryResources.GetInt(291) - 1) As Integer

        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(43) Step BinaryResources.GetInt(0)
            indices(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0))) = startIndex + (i - BinaryResources.GetInt(0))
            indices(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = startIndex + i
        Next

        ' The last pair closes the ring from the loop's final point back to the point at key 1.
        indices(BinaryResources.GetInt(288)) = startIndex + BinaryResources.GetInt(1)
        indices(BinaryResources.GetInt(286)) = startIndex + BinaryResources.GetInt(43)

        Return indices


    End Function


    ''' <summary>
    ''' One flat color triple per vertex, with the same loop bound as SectionColorsCircle, so the
    ''' wire color count matches the section color count.
    ''' </summary>
    Function WireColorsCircle()

        Dim m_shaderColors As Single() = New Single(BinaryResources.GetInt(33) - 1) {}
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(78) Step BinaryResources.GetInt(0)
            m_shaderColors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2)) = BinaryResources.GetFloat(20)
            m_shaderColors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(3)) = BinaryResources.GetFloat(20)
            m_shaderColors(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(0)) = BinaryResources.GetFloat(20)
        Next

        Return m_shaderColors


    End Function

End Module
