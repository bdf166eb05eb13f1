' Builds the drawing data for one beam cross-section and for the links between consecutive
' cross-sections. SectionVerticesHS produces one section's outline points and passes them through
' rotatePoint. The index builders address those points by adding stored offsets to a
' caller-supplied base vertex number, so the same patterns work wherever the section sits in a
' shared buffer. SideIndicesHS and WireSideIndicesHS also subtract a stored per-section vertex
' count, which reaches back into the section written just before, so sections must be appended in
' order. The color builders fill arrays sized like the vertex array.
Partial Friend Class BeamElement
    Inherits HelixPile.ParentSection

    ''' <summary>
    ''' All parameters are Object, so the arithmetic below is late-bound, each result is converted
    ''' to Single when stored, and the function returns Object. Points are written as x, y, z
    ''' triples. The outer points lie at x plus or minus width over a stored divisor, and y plus or
    ''' minus height over the same divisor. Two inner rows sit flangeThickness in from the bottom
    ''' and top edges, and their middle points are stepped in by webThickness. Every z equals the
    ''' input z, so the outline is flat before rotation.
    ''' </summary>
    Function SectionVerticesHS(ByVal x As Object, ByVal y As Object, ByVal z As Object, ByVal height As Object, ByVal width As Object, ByVal flangeThickness As Object, ByVal webThickness As Object, Optional ByVal angleX As Object = 0, Optional ByVal angleY As Object = 0, Optional ByVal angleZ As Object = 0)

        ' The length comes from a stored constant and must stay consistent with the slots written
        ' below and with the stride the rotation loop uses to walk the points.
        Dim vertices As Single() = New Single(BinaryResources.GetInt(81) - 1) {}

        ' Bottom edge: the two outer points at the lower y bound.
        vertices(BinaryResources.GetInt(1)) = x - width / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(0)) = y - height / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(3)) = z
        vertices(BinaryResources.GetInt(2)) = x + width / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(15)) = y - height / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(16)) = z
        ' Row raised by flangeThickness from the bottom edge; its two middle points are moved
        ' inward from each side by webThickness.
        vertices(BinaryResources.GetInt(17)) = x - width / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(18)) = y - height / BinaryResources.GetInt(3) + flangeThickness
        vertices(BinaryResources.GetInt(19)) = z
        vertices(BinaryResources.GetInt(20)) = x - width / BinaryResources.GetInt(3) + webThickness
        vertices(BinaryResources.GetInt(21)) = y - height / BinaryResources.GetInt(3) + flangeThickness
        vertices(BinaryResources.GetInt(22)) = z
        vertices(BinaryResources.GetInt(23)) = x + width / BinaryResources.GetInt(3) - webThickness
        vertices(BinaryResources.GetInt(24)) = y - height / BinaryResources.GetInt(3) + flangeThickness
        vertices(BinaryResources.GetInt(25)) = z
        vertices(BinaryResources.GetInt(26)) = x + width / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(27)) = y - height / BinaryResources.GetInt(3) + flangeThickness
        vertices(BinaryResources.GetInt(28)) = z
        ' Mirror of the lower inner row, lowered by flangeThickness from the top edge, with the
        ' same webThickness insets for its middle points.
        vertices(BinaryResources.GetInt(14)) = x - width / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(66)) = y + height / BinaryResources.GetInt(3) - flangeThickness
        vertices(BinaryResources.GetInt(42)) = z
        vertices(BinaryResources.GetInt(67)) = x - width / BinaryResources.GetInt(3) + webThickness
        vertices(BinaryResources.GetInt(68)) = y + height / BinaryResources.GetInt(3) - flangeThickness
        vertices(BinaryResources.GetInt(69)) = z
        vertices(BinaryResources.GetInt(70)) = x + width / BinaryResources.GetInt(3) - webThickness
        vertices(BinaryResources.GetInt(71)) = y + height / BinaryResources.GetInt(3) - flangeThickness
        vertices(BinaryResources.GetInt(72)) = z
        vertices(BinaryResources.GetInt(73)) = x + width / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(74)) = y + height / BinaryResources.GetInt(3) - flangeThickness
        vertices(BinaryResources.GetInt(75)) = z
        ' Top edge: the two outer points at the upper y bound.
        vertices(BinaryResources.GetInt(76)) = x - width / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(43)) = y + height / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(77)) = z
        vertices(BinaryResources.GetInt(78)) = x + width / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(79)) = y + height / BinaryResources.GetInt(3)
        vertices(BinaryResources.GetInt(80)) = z


        ' loopEnd divides the array length by the same stored stride used in the index expressions
        ' below. loopCount starts at the value those expressions subtract, so the first pass
        ' addresses from element zero.
        Dim loopEnd As Double = vertices.Count / BinaryResources.GetDouble(43)
        Dim loopCount As Double = BinaryResources.GetDouble(9)

        ' The <= test keeps the pass where loopCount equals loopEnd.
        While loopCount <= loopEnd
            ' Each pass hands rotatePoint three elements: one at the stride-scaled base and two at
            ' further stored offsets from it. It also passes the unmodified input x, y, z and the
            ' three angles.
            rotatePoint(vertices(CInt(BinaryResources.GetDouble(43) * (loopCount - BinaryResources.GetDouble(9)))), vertices(CInt(BinaryResources.GetDouble(43) * (loopCount - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(9))), vertices(CInt(BinaryResources.GetDouble(43) * (loopCount - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(11))), x, y, z, angleX, angleY, angleZ)
            ' Advances by the same stored value that served as the start and as the second
            ' element's offset.
            loopCount += BinaryResources.GetDouble(9)
        End While

        ' The Single array is returned as Object, so callers read it late-bound.
        Return vertices

    End Function

    ''' <summary>
    ''' Builds the face index list for one section. Every entry is the caller's base vertex number
    ''' count plus a stored offset, so the pattern can be reused at any position in a shared vertex
    ''' buffer. count is Object, so each sum is late-bound and converted to Integer when stored.
    ''' </summary>
    Function SectionIndicesHS(ByVal count As Object)
        ' The length comes from a stored constant and must match the slots filled below; any
        ' unfilled slot keeps the Integer default of zero.
        Dim indices2 As Integer() = New Integer(BinaryResources.GetInt(27) - 1) {}
        ' Several offsets appear more than once among the entries, so neighbouring faces share
        ' outline points instead of duplicating them.
        indices2(BinaryResources.GetInt(1)) = count + BinaryResources.GetInt(1)
        indices2(BinaryResources.GetInt(0)) = count + BinaryResources.GetInt(0)
        indices2(BinaryResources.GetInt(3)) = count + BinaryResources.GetInt(16)
        indices2(BinaryResources.GetInt(2)) = count + BinaryResources.GetInt(3)
        indices2(BinaryResources.GetInt(15)) = count + BinaryResources.GetInt(17)
        indices2(BinaryResources.GetInt(16)) = count + BinaryResources.GetInt(20)
        indices2(BinaryResources.GetInt(17)) = count + BinaryResources.GetInt(22)
        indices2(BinaryResources.GetInt(18)) = count + BinaryResources.GetInt(21)
        indices2(BinaryResources.GetInt(19)) = count + BinaryResources.GetInt(3)
        indices2(BinaryResources.GetInt(20)) = count + BinaryResources.GetInt(2)
        indices2(BinaryResources.GetInt(21)) = count + BinaryResources.GetInt(18)
        indices2(BinaryResources.GetInt(22)) = count + BinaryResources.GetInt(17)
        indices2(BinaryResources.GetInt(23)) = count + BinaryResources.GetInt(15)
        indices2(BinaryResources.GetInt(24)) = count + BinaryResources.GetInt(16)
        indices2(BinaryResources.GetInt(25)) = count + BinaryResources.GetInt(20)
        indices2(BinaryResources.GetInt(26)) = count + BinaryResources.GetInt(19)
        Return indices2
    End Function

    ''' <summary>
    ''' The array is sized by the same stored constant as the vertex array from SectionVerticesHS,
    ''' so the two line up in length.
    ''' </summary>
    Function SectionColorsHS(ByVal count As Object)


        Dim colors2 As Single() = New Single(BinaryResources.GetInt(81) - 1) {}

        ' count is compared late-bound with a stored constant to choose between the two fill
        ' loops.
        If count = BinaryResources.GetInt(1) Then


            ' The counter starts at a stored value. Each pass writes three entries located at a
            ' stored multiple of loopCount minus three stored offsets, filling one group per pass.
            Dim loopCount As Integer = BinaryResources.GetInt(0)

            Do

                ' All three entries of a group receive the same value: a stored base plus a stored
                ' amplitude times the sine of loopCount scaled by a stored ratio. The shade
                ' therefore changes with loopCount from group to group.
                colors2(BinaryResources.GetInt(2) * loopCount - BinaryResources.GetInt(2)) = BinaryResources.GetDouble(1640) + Math.Sin(loopCount * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)) * BinaryResources.GetDouble(16)
                colors2(BinaryResources.GetInt(2) * loopCount - BinaryResources.GetInt(3)) = BinaryResources.GetDouble(1640) + Math.Sin(loopCount * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)) * BinaryResources.GetDouble(16)
                colors2(BinaryResources.GetInt(2) * loopCount - BinaryResources.GetInt(0)) = BinaryResources.GetDouble(1640) + Math.Sin(loopCount * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)) * BinaryResources.GetDouble(16)

                ' Do ... Loop Until runs the body at least once and stops once loopCount exceeds
                ' the stored limit, so the group at the limit itself is still written.
                loopCount += BinaryResources.GetInt(0)

            Loop Until loopCount > BinaryResources.GetInt(23)
        Else
            ' This branch uses the same group layout, counter start, step and shading formula as
            ' the first branch.
            Dim loopCount As Integer = BinaryResources.GetInt(0)

            Do

                colors2(BinaryResources.GetInt(2) * loopCount - BinaryResources.GetInt(2)) = BinaryResources.GetDouble(1640) + Math.Sin(loopCount * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)) * BinaryResources.GetDouble(16)
                colors2(BinaryResources.GetInt(2) * loopCount - BinaryResources.GetInt(3)) = BinaryResources.GetDouble(1640) + Math.Sin(loopCount * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)) * BinaryResources.GetDouble(16)
                colors2(BinaryResources.GetInt(2) * loopCount - BinaryResources.GetInt(0)) = BinaryResources.GetDouble(1640) + Math.Sin(loopCount * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(95)) * BinaryResources.GetDouble(16)

                loopCount += BinaryResources.GetInt(0)

            Loop Until loopCount > BinaryResources.GetInt(23)
        End If
        Return colors2
    End Function
    ''' <summary>
    ''' Builds the side-face indices joining this section to the previous one. Each group of four
    ''' entries holds two points of the current section, then the same two points minus indicesVert
    ''' in reverse order, so the four corners run around one patch between neighbouring sections.
    ''' </summary>
    Function SideIndicesHS(ByVal count As Object)

        ' This must equal the number of vertices each section contributes, or the subtraction
        ' lands on the wrong point of the previous section. A count below it yields negative
        ' indices, so these links only make sense from the second section on.
        Dim indicesVert As Integer = BinaryResources.GetInt(23)

        ' Sized by a stored constant to hold the four-entry groups written below.
        Dim sideIndices As Integer() = New Integer(BinaryResources.GetInt(77) - 1) {}
        ' First group: count itself and count plus an offset, then those two points one section
        ' back.
        sideIndices(BinaryResources.GetInt(1)) = count
        sideIndices(BinaryResources.GetInt(0)) = count + BinaryResources.GetInt(0)
        sideIndices(BinaryResources.GetInt(3)) = count + BinaryResources.GetInt(0) - indicesVert
        sideIndices(BinaryResources.GetInt(2)) = count - indicesVert
        ' The following groups repeat the pattern with other offset pairs. Adjacent groups reuse
        ' offsets, so neighbouring patches share edges.
        sideIndices(BinaryResources.GetInt(15)) = count
        sideIndices(BinaryResources.GetInt(16)) = count + BinaryResources.GetInt(21)
        sideIndices(BinaryResources.GetInt(17)) = count + BinaryResources.GetInt(21) - indicesVert
        sideIndices(BinaryResources.GetInt(18)) = count - indicesVert
        sideIndices(BinaryResources.GetInt(19)) = count + BinaryResources.GetInt(0)
        sideIndices(BinaryResources.GetInt(20)) = count + BinaryResources.GetInt(22)
        sideIndices(BinaryResources.GetInt(21)) = count + BinaryResources.GetInt(22) - indicesVert
        sideIndices(BinaryResources.GetInt(22)) = count + BinaryResources.GetInt(0) - indicesVert
        sideIndices(BinaryResources.GetInt(23)) = count + BinaryResources.GetInt(21)
        sideIndices(BinaryResources.GetInt(24)) = count + BinaryResources.GetInt(22)
        sideIndices(BinaryResources.GetInt(25)) = count + BinaryResources.GetInt(22) - indicesVert
        sideIndices(BinaryResources.GetInt(26)) = count + BinaryResources.GetInt(21) - indicesVert
        sideIndices(BinaryResources.GetInt(27)) = count + BinaryResources.GetInt(2)
        sideIndices(BinaryResources.GetInt(28)) = count + BinaryResources.GetInt(15)
        sideIndices(BinaryResources.GetInt(14)) = count + BinaryResources.GetInt(15) - indicesVert
        sideIndices(BinaryResources.GetInt(66)) = count + BinaryResources.GetInt(2) - indicesVert
        sideIndices(BinaryResources.GetInt(42)) = count + BinaryResources.GetInt(18)
        sideIndices(BinaryResources.GetInt(67)) = count + BinaryResources.GetInt(19)
        sideIndices(BinaryResources.GetInt(68)) = count + BinaryResources.GetInt(19) - indicesVert
        sideIndices(BinaryResources.GetInt(69)) = count + BinaryResources.GetInt(18) - indicesVert
        sideIndices(BinaryResources.GetInt(70)) = count + BinaryResources.GetInt(2)
        sideIndices(BinaryResources.GetInt(71)) = count + BinaryResources.GetInt(18)
        sideIndices(BinaryResources.GetInt(72)) = count + BinaryResources.GetInt(18) - indicesVert
        sideIndices(BinaryResources.GetInt(73)) = count + BinaryResources.GetInt(2) - indicesVert
        sideIndices(BinaryResources.GetInt(74)) = count + BinaryResources.GetInt(15)
        sideIndices(BinaryResources.GetInt(75)) = count + BinaryResources.GetInt(19)
        sideIndices(BinaryResources.GetInt(76)) = count + BinaryResources.GetInt(19) - indicesVert
        sideIndices(BinaryResources.GetInt(43)) = count + BinaryResources.GetInt(15) - indicesVert

        Return sideIndices

    End Function


    ''' <summary>
    ''' Builds the wireframe outline of one section from the base count plus stored offsets. Each of
    ''' the eight offsets referenced below is written exactly twice, so every outline point connects
    ''' to two others.
    ''' </summary>
    Function WireIndicesHS(ByVal count As Object)
        Dim indices3 As Integer() = New Integer(BinaryResources.GetInt(27) - 1) {}
        indices3(BinaryResources.GetInt(1)) = count + BinaryResources.GetInt(1)
        indices3(BinaryResources.GetInt(0)) = count + BinaryResources.GetInt(0)
        indices3(BinaryResources.GetInt(3)) = count + BinaryResources.GetInt(1)
        indices3(BinaryResources.GetInt(2)) = count + BinaryResources.GetInt(21)
        indices3(BinaryResources.GetInt(15)) = count + BinaryResources.GetInt(0)
        indices3(BinaryResources.GetInt(16)) = count + BinaryResources.GetInt(22)
        indices3(BinaryResources.GetInt(17)) = count + BinaryResources.GetInt(21)
        indices3(BinaryResources.GetInt(18)) = count + BinaryResources.GetInt(22)
        indices3(BinaryResources.GetInt(19)) = count + BinaryResources.GetInt(2)
        indices3(BinaryResources.GetInt(20)) = count + BinaryResources.GetInt(15)
        indices3(BinaryResources.GetInt(21)) = count + BinaryResources.GetInt(2)
        indices3(BinaryResources.GetInt(22)) = count + BinaryResources.GetInt(18)
        indices3(BinaryResources.GetInt(23)) = count + BinaryResources.GetInt(15)
        indices3(BinaryResources.GetInt(24)) = count + BinaryResources.GetInt(19)
        indices3(BinaryResources.GetInt(25)) = count + BinaryResources.GetInt(18)
        indices3(BinaryResources.GetInt(26)) = count + BinaryResources.GetInt(19)
        Return indices3
    End Function
    ''' <summary>
    ''' Takes no input and fills every written entry with one stored constant, giving the wireframe
    ''' a single uniform value per entry.
    ''' </summary>
    Function WireColorsHS()

        Dim sectorColors3 As Single() = New Single(BinaryResources.GetInt(81) - 1) {}

        ' Uses the same counter start, group stride and stop limit as SectionColorsHS, so the two
        ' color arrays cover the same entries.
        Dim loopCount As Integer = BinaryResources.GetInt(0)

        Do

            ' The three entries of each group get the identical stored value.
            sectorColors3(BinaryResources.GetInt(2) * loopCount - BinaryResources.GetInt(2)) = BinaryResources.GetFloat(20)
            sectorColors3(BinaryResources.GetInt(2) * loopCount - BinaryResources.GetInt(3)) = BinaryResources.GetFloat(20)
            sectorColors3(BinaryResources.GetInt(2) * loopCount - BinaryResources.GetInt(0)) = BinaryResources.GetFloat(20)

            ' Do ... Loop Until runs at least once; the group at the stored limit is included.
            loopCount += BinaryResources.GetInt(0)

        Loop Until loopCount > BinaryResources.GetInt(23)
        Return sectorColors3
    End Function
    ''' <summary>
    ''' Builds the wireframe links between this section and the previous one. Each point offset is
    ''' followed by the same offset minus indicesVert, joining the point to its counterpart one
    ''' section back.
    ''' </summary>
    Function WireSideIndicesHS(ByVal count As Object)

        ' The same per-section vertex count as in SideIndicesHS, with the same requirement that a
        ' previous section already exists.
        Dim indicesVert As Integer = BinaryResources.GetInt(23)

        Dim sideIndices2 As Integer() = New Integer(BinaryResources.GetInt(27) - 1) {}
        ' The first link uses count itself rather than count plus a stored offset.
        sideIndices2(BinaryResources.GetInt(1)) = count
        sideIndices2(BinaryResources.GetInt(0)) = count - indicesVert
        sideIndices2(BinaryResources.GetInt(3)) = count + BinaryResources.GetInt(0)
        sideIndices2(BinaryResources.GetInt(2)) = count + BinaryResources.GetInt(0) - indicesVert
        sideIndices2(BinaryResources.GetInt(15)) = count + BinaryResources.GetInt(21)
        sideIndices2(BinaryResources.GetInt(16)) = count + BinaryResources.GetInt(21) - indicesVert
        sideIndices2(BinaryResources.GetInt(17)) = count + BinaryResources.GetInt(22)
        sideIndices2(BinaryResources.GetInt(18)) = count + BinaryResources.GetInt(22) - indicesVert
        sideIndices2(BinaryResources.GetInt(19)) = count + BinaryResources.GetInt(2)
        sideIndices2(BinaryResources.GetInt(20)) = count + BinaryResources.GetInt(2) - indicesVert
        sideIndices2(BinaryResources.GetInt(21)) = count + BinaryResources.GetInt(15)
        sideIndices2(BinaryResources.GetInt(22)) = count + BinaryResources.GetInt(15) - indicesVert
        sideIndices2(BinaryResources.GetInt(23)) = count + BinaryResources.GetInt(18)
        sideIndices2(BinaryResources.GetInt(24)) = count + BinaryResources.GetInt(18) - indicesVert
        sideIndices2(BinaryResources.GetInt(25)) = count + BinaryResources.GetInt(19)
        sideIndices2(BinaryResources.GetInt(26)) = count + BinaryResources.GetInt(19) - indicesVert
        Return sideIndices2
    End Function


End Class
