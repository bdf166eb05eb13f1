' Builds the vertex, index and colour arrays for one square section with inset corners and packs
' them into a SectionGraphicsStorage. DrawSection3Dhsquare is the entry point. It calls
' SectionVerticesHS twice and passes the same base index f to each index builder. Every index
' builder adds that base to fixed offsets, so f must be the position of this section's first
' vertex in the shared vertex list. Side faces join this section to the one whose vertices start a
' fixed offset earlier, so consecutive sections must be spaced by that offset.
Partial Module PlotRenderer
    ''' <summary>
    ''' Each loop step writes a pair of entries at stride GetInt(3): first a plus (i - GetInt(0)),
    ''' then a plus i. The two entries of every pair therefore differ by exactly GetInt(0). b sets
    ''' both the loop's end and the array length.
    ''' </summary>
    Function WireSideIndicesPipe(ByVal a, ByVal b)
        Dim wirIndices(b * BinaryResources.GetInt(3) - BinaryResources.GetInt(0)) As Integer
        ' i is declared As Object, so all arithmetic on it is late-bound and each subscript is
        ' converted to Integer at run time.
        For i As Object = BinaryResources.GetInt(0) To b - BinaryResources.GetInt(0)
            wirIndices(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0))) = a + (i - BinaryResources.GetInt(0))
            wirIndices(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = a + i
        Next
        ' The closing pair goes in the slot one stride past the last loop pair. Its second entry,
        ' a+b-GetInt(0), equals the value the last loop step stored, because that step had i =
        ' b-GetInt(0).
        wirIndices(BinaryResources.GetInt(3) * (b - BinaryResources.GetInt(0))) = a + BinaryResources.GetInt(1)
        wirIndices(BinaryResources.GetInt(3) * (b - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = a + b - BinaryResources.GetInt(0)
        Return wirIndices
    End Function
    ''' <summary>
    ''' a is passed twice and b is passed twice to SectionVerticesHS, so one size and one inset
    ''' apply along both axes. c, d and e place the shape, and h, i and j go on to rotatePoint. g
    ''' switches the side faces on, and l selects the SectionColorsHS branch.
    ''' </summary>
    Public Function DrawSection3Dhsquare(ByVal a, ByVal b, ByVal c, ByVal d, ByVal e, ByVal f, ByVal g, ByVal h, ByVal i, ByVal j, ByVal k, Optional l = 0)
        Dim ph As New HelixPile.SectionGraphicsStorage
        ' Each call creates its own array, so Sectionvertices and Wirevertices hold equal contents
        ' but never share one array.
        ph.Sectionvertices = SectionVerticesHS(c, d, e, a, a, b, b, h, i, j)
        ph.Wirevertices = SectionVerticesHS(c, d, e, a, a, b, b, h, i, j)
        ph.Sectionindices = SectionIndicesHS(f)
        ph.Sectioncolors = SectionColorsHS(l)
        ph.Wireindices = WireIndicesHS(f)
        ph.Wirecolors = WireColorsHS()
        ' When g is false, SideIndices and WireSideIndices are not assigned here at all.
        If g Then
            ph.SideIndices = SideIndicesHS(f)
            ph.WireSideIndices = WireSideIndicesHS(f)
        End If
        ph.renderingstyle = BinaryResources.GetInt(1)
        Return ph
    End Function
    ''' <summary>
    ''' a, b and c are the centre. x values sit at a ± e/GetInt(3), y values at b ± d/GetInt(3), and
    ''' every z is c, so all points lie in one plane before rotatePoint runs. The entries adjusted
    ''' by f and g are inner corners moved in from the outer ones.
    ''' </summary>
    Public Function SectionVerticesHS(ByVal a, ByVal b, ByVal c, ByVal d, ByVal e, ByVal f, ByVal g, Optional h = 0, Optional i = 0, Optional j = 0)
        Dim pointsOld(BinaryResources.GetInt(81) - 1) As Single
        pointsOld(BinaryResources.GetInt(1)) = a - e / BinaryResources.GetInt(3)
        pointsOld(BinaryResources.GetInt(0)) = b - d / BinaryResources.GetInt(3)
        pointsOld(BinaryResources.GetInt(3)) = c
        pointsOld(BinaryResources.GetInt(2)) = a + e / BinaryResources.GetInt(3)
        pointsOld(BinaryResources.GetInt(15)) = b - d / BinaryResources.GetInt(3)
        pointsOld(BinaryResources.GetInt(16)) = c
        pointsOld(BinaryResources.GetInt(17)) = a - e / BinaryResources.GetInt(3)
        pointsOld(BinaryResources.GetInt(18)) = b - d / BinaryResources.GetInt(3) + f
        pointsOld(BinaryResources.GetInt(19)) = c
        pointsOld(BinaryResources.GetInt(20)) = a - e / BinaryResources.GetInt(3) + g
        pointsOld(BinaryResources.GetInt(21)) = b - d / BinaryResources.GetInt(3) + f
        pointsOld(BinaryResources.GetInt(22)) = c
        pointsOld(BinaryResources.GetInt(23)) = a + e / BinaryResources.GetInt(3) - g
        pointsOld(BinaryResources.GetInt(24)) = b - d / BinaryResources.GetInt(3) + f
        pointsOld(BinaryResources.GetInt(25)) = c
        pointsOld(BinaryResources.GetInt(26)) = a + e / BinaryResources.GetInt(3)
        pointsOld(BinaryResources.GetInt(27)) = b - d / BinaryResources.GetInt(3) + f
        pointsOld(BinaryResources.GetInt(28)) = c
        pointsOld(BinaryResources.GetInt(14)) = a - e / BinaryResources.GetInt(3)
        pointsOld(BinaryResources.GetInt(66)) = b + d / BinaryResources.GetInt(3) - f
        pointsOld(BinaryResources.GetInt(42)) = c
        pointsOld(BinaryResources.GetInt(67)) = a - e / BinaryResources.GetInt(3) + g
        pointsOld(BinaryResources.GetInt(68)) = b + d / BinaryResources.GetInt(3) - f
        pointsOld(BinaryResources.GetInt(69)) = c
        pointsOld(BinaryResources.GetInt(70)) = a + e / BinaryResources.GetInt(3) - g
        pointsOld(BinaryResources.GetInt(71)) = b + d / BinaryResources.GetInt(3) - f
        pointsOld(BinaryResources.GetInt(72)) = c
        pointsOld(BinaryResources.GetInt(73)) = a + e / BinaryResources.GetInt(3)
        pointsOld(BinaryResources.GetInt(74)) = b + d / BinaryResources.GetInt(3) - g
        pointsOld(BinaryResources.GetInt(75)) = c
        pointsOld(BinaryResources.GetInt(76)) = a - e / BinaryResources.GetInt(3)
        pointsOld(BinaryResources.GetInt(43)) = b + d / BinaryResources.GetInt(3)
        pointsOld(BinaryResources.GetInt(77)) = c
        pointsOld(BinaryResources.GetInt(78)) = a + e / BinaryResources.GetInt(3)
        pointsOld(BinaryResources.GetInt(79)) = b + d / BinaryResources.GetInt(3)
        pointsOld(BinaryResources.GetInt(80)) = c
        ' Arrays are reference types, so points and pointsOld name the same array and nothing is
        ' copied.
        Dim points As Single() = pointsOld
        ' n is a Double that steps through point groups. GetDouble(43)*(n - GetDouble(9)) is the
        ' start of a group, and the other two coordinates sit GetDouble(9) and GetDouble(11) past
        ' it. Each Double subscript is converted to an integer on use. The centre a, b, c that
        ' placed the points is passed again with h, i and j.
        For n As Double = BinaryResources.GetDouble(9) To points.Count / BinaryResources.GetDouble(43) Step BinaryResources.GetDouble(9)
            Call rotatePoint(points(BinaryResources.GetDouble(43) * (n - BinaryResources.GetDouble(9))), points(BinaryResources.GetDouble(43) * (n - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(9)), points(BinaryResources.GetDouble(43) * (n - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(11)), a, b, c, h, i, j)
        Next
        Return points
    End Function
    ''' <summary>
    ''' a is added to every entry, so the pattern itself is fixed and a only shifts it to where this
    ''' section's vertices start. DrawSection3Dhsquare must pass the same base here as to
    ''' SideIndicesHS.
    ''' </summary>
    Public Function SectionIndicesHS(ByVal a)
        Dim sectionIndices(BinaryResources.GetInt(27) - 1) As Integer
        sectionIndices(BinaryResources.GetInt(1)) = a + BinaryResources.GetInt(1)
        sectionIndices(BinaryResources.GetInt(0)) = a + BinaryResources.GetInt(0)
        sectionIndices(BinaryResources.GetInt(3)) = a + BinaryResources.GetInt(16)
        sectionIndices(BinaryResources.GetInt(2)) = a + BinaryResources.GetInt(3)
        sectionIndices(BinaryResources.GetInt(15)) = a + BinaryResources.GetInt(17)
        sectionIndices(BinaryResources.GetInt(16)) = a + BinaryResources.GetInt(20)
        sectionIndices(BinaryResources.GetInt(17)) = a + BinaryResources.GetInt(22)
        sectionIndices(BinaryResources.GetInt(18)) = a + BinaryResources.GetInt(21)

        ' The second block reuses the offsets GetInt(3), GetInt(16), GetInt(17) and GetInt(20)
        ' from the first, so those vertices are shared between the two blocks.
        sectionIndices(BinaryResources.GetInt(19)) = a + BinaryResources.GetInt(3)
        sectionIndices(BinaryResources.GetInt(20)) = a + BinaryResources.GetInt(2)
        sectionIndices(BinaryResources.GetInt(21)) = a + BinaryResources.GetInt(18)
        sectionIndices(BinaryResources.GetInt(22)) = a + BinaryResources.GetInt(17)
        sectionIndices(BinaryResources.GetInt(23)) = a + BinaryResources.GetInt(15)
        sectionIndices(BinaryResources.GetInt(24)) = a + BinaryResources.GetInt(16)
        sectionIndices(BinaryResources.GetInt(25)) = a + BinaryResources.GetInt(20)
        sectionIndices(BinaryResources.GetInt(26)) = a + BinaryResources.GetInt(19)
        Return sectionIndices
    End Function
    ''' <summary>
    ''' The array has GetInt(81) entries, the same length as the vertex array. Each loop step fills
    ''' three entries at GetInt(2)*i minus GetInt(2), GetInt(3) and GetInt(0). If a equals
    ''' GetInt(1), all three entries get one value that falls linearly with i. Otherwise the first
    ''' follows a cosine of i and the other two get GetFloat(20).
    ''' </summary>
    Public Function SectionColorsHS(ByVal a)
        Dim o(BinaryResources.GetInt(81) - 1) As Single
        If a = BinaryResources.GetInt(1) Then
            For i As Integer = BinaryResources.GetInt(0) To BinaryResources.GetInt(23)
                ' All three entries of a step get the same expression, so in this branch they only
                ' differ between steps, by GetDouble(5)/GetDouble(95) per step of i.
                o(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2)) = BinaryResources.GetDouble(247) - i / BinaryResources.GetDouble(95) * BinaryResources.GetDouble(5)
                o(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(3)) = BinaryResources.GetDouble(247) - i / BinaryResources.GetDouble(95) * BinaryResources.GetDouble(5)
                o(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(0)) = BinaryResources.GetDouble(247) - i / BinaryResources.GetDouble(95) * BinaryResources.GetDouble(5)
            Next
        Else
            For i As Integer = BinaryResources.GetInt(0) To BinaryResources.GetInt(23)
                ' Only this first entry varies in this branch; it moves along a cosine of i scaled
                ' by GetDouble(69) around GetDouble(2).
                o(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(2)) = BinaryResources.GetDouble(2) - Math.Cos(i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(450)) * BinaryResources.GetDouble(69)
                o(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(3)) = BinaryResources.GetFloat(20)
                o(BinaryResources.GetInt(2) * i - BinaryResources.GetInt(0)) = BinaryResources.GetFloat(20)
            Next
        End If
        Return o
    End Function
    ''' <summary>
    ''' Each group of four indices is one side face. It is an edge of this section followed by the
    ''' same edge, reversed, in the section whose vertices start offset places earlier. There are
    ''' eight such faces. a must be at least offset, or the subtracted indices turn negative.
    ''' </summary>
    Public Function SideIndicesHS(ByVal a)
        ' Every subtracted index uses this one value, so the earlier section must sit exactly this
        ' many vertices before a.
        Dim offset As Integer = BinaryResources.GetInt(23)
        Dim pathindicies(BinaryResources.GetInt(77) - 1) As Integer
        ' The eight edges form two closed rings of four. The first four faces use a, a+GetInt(0),
        ' a+GetInt(22) and a+GetInt(21). The last four use a+GetInt(2), a+GetInt(15), a+GetInt(19)
        ' and a+GetInt(18). The side surface therefore wraps both outlines without gaps.
        pathindicies(BinaryResources.GetInt(1)) = a
        pathindicies(BinaryResources.GetInt(0)) = a + BinaryResources.GetInt(0)
        pathindicies(BinaryResources.GetInt(3)) = a + BinaryResources.GetInt(0) - offset
        pathindicies(BinaryResources.GetInt(2)) = a - offset
        pathindicies(BinaryResources.GetInt(15)) = a
        pathindicies(BinaryResources.GetInt(16)) = a + BinaryResources.GetInt(21)
        pathindicies(BinaryResources.GetInt(17)) = a + BinaryResources.GetInt(21) - offset
        pathindicies(BinaryResources.GetInt(18)) = a - offset

        pathindicies(BinaryResources.GetInt(19)) = a + BinaryResources.GetInt(0)
        pathindicies(BinaryResources.GetInt(20)) = a + BinaryResources.GetInt(22)
        pathindicies(BinaryResources.GetInt(21)) = a + BinaryResources.GetInt(22) - offset
        pathindicies(BinaryResources.GetInt(22)) = a + BinaryResources.GetInt(0) - offset
        ' The fourth face joins a+GetInt(21) to a+GetInt(22). Both already appeared as endpoints
        ' of the second and third faces, which closes the first ring.
        pathindicies(BinaryResources.GetInt(23)) = a + BinaryResources.GetInt(21)
        pathindicies(BinaryResources.GetInt(24)) = a + BinaryResources.GetInt(22)


        pathindicies(BinaryResources.GetInt(25)) = a + BinaryResources.GetInt(22) - offset
        pathindicies(BinaryResources.GetInt(26)) = a + BinaryResources.GetInt(21) - offset
        ' Faces five to eight repeat the same four-entry scheme on the second ring. Each starts
        ' with two current indices and ends with the same pair minus offset in reverse order.
        pathindicies(BinaryResources.GetInt(27)) = a + BinaryResources.GetInt(2)
        pathindicies(BinaryResources.GetInt(28)) = a + BinaryResources.GetInt(15)

        pathindicies(BinaryResources.GetInt(14)) = a + BinaryResources.GetInt(15) - offset
        pathindicies(BinaryResources.GetInt(66)) = a + BinaryResources.GetInt(2) - offset

        pathindicies(BinaryResources.GetInt(42)) = a + BinaryResources.GetInt(18)
        pathindicies(BinaryResources.GetInt(67)) = a + BinaryResources.GetInt(19)

        pathindicies(BinaryResources.GetInt(68)) = a + BinaryResources.GetInt(19) - offset
        pathindicies(BinaryResources.GetInt(69)) = a + BinaryResources.GetInt(18) - offset
        pathindicies(BinaryResources.GetInt(70)) = a + BinaryResources.GetInt(2)
        pathindicies(BinaryResources.GetInt(71)) = a + BinaryResources.GetInt(18)
        pathindicies(BinaryResources.GetInt(72)) = a + BinaryResources.GetInt(18) - offset
        pathindicies(BinaryResources.GetInt(73)) = a + BinaryResources.GetInt(2) - offset
        pathindicies(BinaryResources.GetInt(74)) = a + BinaryResources.GetInt(15)
        pathindicies(BinaryResources.GetInt(75)) = a + BinaryResources.GetInt(19)
        pathindicies(BinaryResources.GetInt(76)) = a + BinaryResources.GetInt(19) - offset
        ' This last entry fills the final slot of the GetInt(77)-sized array, completing the face
        ' that joins a+GetInt(15) and a+GetInt(19).
        pathindicies(BinaryResources.GetInt(43)) = a + BinaryResources.GetInt(15) - offset
        Return pathindicies
    End Function
End Module
