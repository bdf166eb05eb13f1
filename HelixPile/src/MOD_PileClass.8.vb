' Draws each segment listed in MyPile.Li as a 3D solid and wireframe. It places two cross-sections
' of the segment's non-helical section along the pile axis, at depths Li and Lf below the head
' point (xc, yc, zc), tilted and turned in plan to match the pile. It packs the vertex, color and
' index data that DrawSection3D returns into flat arrays on a GraphicsObjectInt, then renders the
' surface and the wire.
Imports RenveVo.GOlib
Imports HelixPile.GraphicsSubroutines
Imports HelixPile.soilLibrary
Imports RenveVo

Partial Module MOD_PileClass

    Partial Public Class Pile

        Public Sub draw3DNH(xc, yc, zc, wireOffset)
            For i = 0 To MyPile.Li.Count - 1
                Dim myG As New GraphicsObjectInt

                Dim numSect As Integer
                ' Two sections, at the top and bottom of the segment, are enough to bound one
                ' prismatic piece.
                numSect = 2
                Dim sect = ModMain.NonHelicalSections(MyPile.Li(i).NonHelicalIndex)
                ' Must run before the counts below are read, because those counts size every
                ' array.
                sect.adjustNumVertexes
                Dim verts(numSect * sect.numVertex - 1) As Single
                Dim Wireverts(numSect * sect.numVertex - 1) As Single
                Dim colors(numSect * sect.numVertex - 1) As Single
                ' With two sections this holds both caps plus one band of side faces between them.
                Dim indices(numSect * sect.numIndices + (numSect - 1) * sect.numSideNdices - 1) As Integer
                Dim Wirecolors(numSect * sect.numVertex - 1) As Single
                Dim Wireindices(numSect * sect.numWireIndices + (numSect - 1) * sect.numWireSideIndices - 1) As Integer

                Dim vi As Integer = 0, ci As Integer = 0, ii As Integer = 0, wi As Integer = 0
                Dim x As Double = xc, y As Double = yc, z As Double = zc - MyPile.Li(i).Li

                If (MyPile.Angle <> 90.0#) Then
                    ' Degrees become radians about the head point, and 90 means vertical. For
                    ' example, Angle 60 gives -(60-90) = 30 degrees, or π/6.
                    rotatePoint(x, y, z, xc, yc, zc, 0, -(MyPile.Angle - 90.0#) / 360.0# * 2.0# * Math.PI, 0)
                End If

                ' The plan turn is applied only when the pile is tilted.
                If (MyPile.AnglePlan <> 0.0# And MyPile.Angle <> 90.0#) Then
                    rotatePoint(x, y, z, xc, yc, zc, 0, 0, MyPile.AnglePlan / 360.0# * 2.0# * Math.PI)
                End If

                ' The first section gets index offset 0 and False, so it returns no side indices.
                Dim sectGr As SectionGraphicsStorage = sect.DrawSection3D(x, y, z, 0, False, 0, 0, 0, wireOffset)
                myG.renderingStyle = sectGr.renderingstyle

                ' The same index j fills both vertex arrays, so solid and wire vertices stay
                ' aligned one-to-one.
                For j = 0 To sectGr.Sectionvertices.Count - 1
                    verts(vi) = sectGr.Sectionvertices(j)
                    Wireverts(vi) = sectGr.Wirevertices(j)
                    vi = vi + 1

                    colors(ci) = sectGr.Sectioncolors(j)
                    ci = ci + 1

                Next

                For j = 0 To sectGr.Sectionindices.Count - 1
                    indices(ii) = sectGr.Sectionindices(j)
                    ii = ii + 1
                Next

                For j = 0 To sectGr.Wireindices.Count - 1
                    Wireindices(wi) = sectGr.Wireindices(j)
                    wi = wi + 1
                Next

                For p = 1 To numSect - 1
                    x = xc
                    y = yc
                    z = zc - MyPile.Li(i).Lf

                    If (MyPile.Angle <> 90.0#) Then
                        rotatePoint(x, y, z, xc, yc, zc, 0, -(MyPile.Angle - 90.0#) / 360.0# * 2.0# * Math.PI, 0)
                    End If

                    If (MyPile.AnglePlan <> 0.0# And MyPile.Angle <> 90.0#) Then
                        rotatePoint(x, y, z, xc, yc, zc, 0, 0, MyPile.AnglePlan / 360.0# * 2.0# * Math.PI)
                    End If
                    ' The offset equals the number of points already written, numVertex/3 per
                    ' section, so this section's indices point past the earlier ones. For example,
                    ' 30 floats give 10 points, so p=1 starts at index 10.
                    Dim sectGr2 As SectionGraphicsStorage = sect.DrawSection3D(x, y, z, sect.numVertex / 3 + sect.numVertex / 3 * (p - 1), True, 0, 0, 0, wireOffset)
                    For j = 0 To sectGr2.Sectionvertices.Count - 1
                        verts(vi) = sectGr2.Sectionvertices(j)
                        Wireverts(vi) = sectGr2.Wirevertices(j)
                        vi = vi + 1

                        colors(ci) = sectGr2.Sectioncolors(j)
                        ci = ci + 1
                    Next

                    For j = 0 To sectGr2.Sectionindices.Count - 1
                        indices(ii) = sectGr2.Sectionindices(j)
                        ii = ii + 1
                    Next

                    ' Side faces join this section to the previous one and are appended after its
                    ' cap.
                    For j = 0 To sectGr2.SideIndices.Count - 1
                        indices(ii) = sectGr2.SideIndices(j)
                        ii = ii + 1
                    Next

                    ' Cap wire edges are added only for the last section; the first section's were
                    ' added above.
                    If (p = numSect - 1) Then

                        For j = 0 To sectGr2.Wireindices.Count - 1
                            Wireindices(wi) = sectGr2.Wireindices(j)
                            wi = wi + 1
                        Next
                    End If

                    For j = 0 To sectGr2.WireSideIndices.Count - 1
                        Wireindices(wi) = sectGr2.WireSideIndices(j)
                        wi = wi + 1
                    Next

                Next

                myG.vertices = verts
                myG.Wirevertices = Wireverts
                myG.colors = colors
                myG.indices = indices
                myG.Wirecolors = Wirecolors
                myG.Wireindices = Wireindices
                ' The filled mesh is drawn before the wire overlay for each segment.
                myG.drawGraphics()
                myG.drawWire()
            Next
        End Sub
    End Class

End Module
