' Builds flat vertex, color and index buffers for 3D drawing. RenderPlotX lays out two rows of a
' polyline, one shifted in y by factor times iD and one not, joins neighbouring points of the two
' rows into quads and draws them. DrawSection3DPipe assembles a pipe cross-section from helper
' functions into a SectionGraphicsStorage. Vertices are stored as consecutive x, y, z triples, and
' each segment reserves 15 index slots, of which the shown code fills the first four as one quad.
' The pipe index helpers add a start offset, so several sections can index into one shared vertex
' buffer.
Partial Module PlotRenderer

    Friend Sub RenderPlotX(ByVal iA, ByVal iB, ByVal iC, ByVal iD, ByVal factor)

        ' n points give two rows of n vertices, so each buffer holds 2 * n * 3 floats; for
        ' example, n = 4 gives 24.
        Dim numberOfGridsX As Integer = iA.Length
        Dim plot As New HelixPile.GraphicsObjectInt

        ReDim plot.colors(2 * numberOfGridsX * 3 - 1)
        ReDim plot.vertices(2 * numberOfGridsX * 3 - 1)

        ' There are n - 1 segments with 15 slots each, and only slots 0 to 3 of each are written
        ' below.
        ReDim plot.indices((numberOfGridsX - 1) * 15 - 1)

        ReDim plot.Wirevertices(2 * numberOfGridsX * 3 - 1)
        ReDim plot.Wirecolors(2 * numberOfGridsX * 3 - 1)

        ReDim plot.Wireindices((numberOfGridsX) - 1)

        plot.renderingStyle = 0

        Dim io As Integer

        io = 0
        ' The first row is the shifted copy. The loop at 34 continues with the same io, so base
        ' point i becomes vertex n + i.
        For i As Object = 0 To iA.Length - 1

            plot.vertices(io) = iA(i)
            plot.vertices(io + 1) = iB(i) + factor * iD(i)
            plot.vertices(io + 2) = iC(i)

            io = io + 3


        Next
        For i As Object = 0 To iA.Length - 1

            plot.vertices(io) = iA(i)
            plot.vertices(io + 1) = iB(i)
            plot.vertices(io + 2) = iC(i)

            io = io + 3


        Next

        io = 0
        For i As Object = 0 To iA.Length - 1

            plot.colors(io) = Color.Aquamarine.R / 255
            plot.colors(io + 1) = Color.Aquamarine.G / 255
            plot.colors(io + 2) = Color.Aquamarine.B / 255

            io = io + 3


        Next
        For i As Object = 0 To iA.Length - 1

            plot.colors(io) = Color.Aquamarine.R / 255
            plot.colors(io + 1) = Color.Aquamarine.G / 255
            plot.colors(io + 2) = Color.Aquamarine.B / 255

            io = io + 3

        Next


        io = 0
        ' Segment i forms the quad i, i+1 in the shifted row and n+i+1, n+i in the base row; for
        ' example, n = 4 and i = 0 gives 0, 1, 5, 4.
        For i As Object = 0 To iA.Length - 2

            plot.indices(io) = i
            plot.indices(io + 1) = i + 1
            plot.indices(io + 2) = numberOfGridsX + i + 1
            plot.indices(io + 3) = numberOfGridsX + i

            io = io + 15

        Next

        plot.drawGraphicsOpacity()
    End Sub
    Function DrawSection3DPipe(ByVal Diameter, ByVal Thickness, ByVal iC, ByVal x, ByVal y, ByVal z,
                               ByVal startIndex, ByVal drawSides, ByVal rotX, ByVal rotY, ByVal rotZ, ByVal offset, ByVal nop)

        Dim Section As New HelixPile.SectionGraphicsStorage

        Section.Sectionvertices = SectionVerticesPipe(Diameter, Thickness, x, y, z, rotX, rotY, rotZ, nop)


        Section.Wirevertices = SectionWireVerticesPipe(Diameter, Thickness, x, y, z, rotX, rotY, rotZ, offset, nop)
        ' Indices are offset by startIndex to match where these vertices sit in a combined buffer.
        Section.Sectionindices = SectionIndicesPipe(startIndex, nop)
        Section.Sectioncolors = SectionColorsPipe(iC, nop)

        Section.Wireindices = WireIndicesPipe(startIndex, nop)
        Section.Wirecolors = WireColorsPipe(nop)

        If drawSides Then
            Section.SideIndices = SideIndicesPipe(startIndex, nop)
            Section.WireSideIndices = WireSideIndicesPipe(startIndex, nop)
        End If


        Section.renderingstyle = 0
        Return Section

    End Function
    Function SectionVerticesPipe(ByVal Diameter, ByVal Thickness, ByVal x, ByVal y, ByVal z, rotX, rotY, rotZ, ByVal steps)
        ' The first steps points lie on a circle of radius Diameter/2, the next steps on radius
        ' Thickness/2. Angles run from 2π/steps up to 2π, which coincides with angle 0.
        Dim vertices(steps * 2 * 3 - 1) As Single

        For i As Object = 1 To steps
            vertices(3 * (i - 1)) = x + Diameter / 2 * Math.Cos(i / steps * 2 * Math.PI)
            vertices(3 * (i - 1) + 1) = y + Diameter / 2 * Math.Sin(i / steps * 2 * Math.PI)
            vertices(3 * (i - 1) + 2) = z
        Next
        For i As Object = 1 To steps
            vertices(3 * (i - 1) + 3 * steps) = x + Thickness / 2 * Math.Cos(i / steps * 2 * Math.PI)
            vertices(3 * (i - 1) + 1 + 3 * steps) = y + Thickness / 2 * Math.Sin(i / steps * 2 * Math.PI)
            vertices(3 * (i - 1) + 2 + 3 * steps) = z
        Next

        ' Each pass rotates two consecutive points (six floats) about (x, y, z), so steps passes
        ' cover all 2 * steps points.
        For count As Integer = 0 To CInt((vertices.Count / 3) / 2) - 1


            rotatePoint(vertices(count * 6), vertices(count * 6 + 1), vertices(count * 6 + 2), x, y, z, rotX, rotY, rotZ)
            rotatePoint(vertices(count * 6 + 3), vertices(count * 6 + 4), vertices(count * 6 + 5), x, y, z, rotX, rotY, rotZ)
        Next

        Return vertices
    End Function


    Function SectionIndicesPipe(ByVal start, ByVal steps)
        Dim indices((steps * 15) - 1) As Integer
        Dim si As Integer
        ' Quad i links ring points i and i+1 to their counterparts offset by steps; for example,
        ' start 0, steps 8 and i 2 give 2, 3, 11, 10.
        For i As Object = 0 To steps - 2
            indices(i * 15) = start + i
            indices(i * 15 + 1) = start + i + 1
            indices(i * 15 + 2) = start + steps + i + 1
            indices(i * 15 + 3) = start + steps + i
        Next

        ' The closing quad wraps the last point back to the first; with steps 8 it is 7, 0, 8, 15.
        si = steps - 1

        indices(15 * (si)) = start + si
        indices(15 * (si) + 1) = start
        indices(15 * (si) + 2) = start + steps
        indices(15 * (si) + 3) = start + steps + si

        Return indices
    End Function


End Module
