' Builds a renderable 3D box for a beam with a rectangular cross-section running between two
' endpoints. FunDrawRecNew first derives a local frame from the beam axis, then calls
' calcSection3D once for each end. Each call generates the 12 vertices of a rectangular section in
' that frame, along with their colors and normals, and appends them with quad and wire-line
' indices to one GraphicsObjectInt. The vertex, index and wire-index counters are passed ByRef, so
' the second section lands after the first. The second call must follow the first because its side
' faces point 12 vertices back.
Partial Public Class Gr3D_rectangular
    Inherits Graphics3DbeamSection

    ''' <summary>
    ''' Width and height of the rectangle; FunDrawRecNew passes them as Bx and By, the local x and y
    ''' extents centred on the beam axis.
    ''' </summary>
    Dim SectionW As Double
    Dim H As Double
    Dim b As Double

    Public Sub New(ByRef w As Double, ByRef H As Double, ByRef angle As Double, ByRef colorS As Color)
        Me.SectionW = w
        Me.H = H
        ' The angle is kept in b and used in radians to turn the section about its own axis before
        ' it is placed in the frame.
        Me.b = angle
        Me.colorS = colorS
    End Sub

    Public Overrides Function createGraphics(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double) As Object

        ' Both ends share colorS and the wire offset is zero; createGraphicsColor differs only in
        ' giving each end its own color.
        Return FunDrawRecNew(SectionW, H, colorS, colorS, x1, y1, z1, x2, y2, z2, 0)

    End Function

    Public Overrides Function createGraphicsColor(ByRef color1 As Color, ByRef color2 As Color, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double) As Object
        Return FunDrawRecNew(SectionW, H, color1, color2, x1, y1, z1, x2, y2, z2, 0)
    End Function

    Public Function FunDrawRecNew(ByRef Bx As Double, ByRef By As Double, ByRef color1 As Color, ByRef color2 As Color, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef wireoffset As Double) As Object
        Dim graphics As New GraphicsObjectInt()
        Dim nv As Integer = 2 'number of sections

        Dim numberOfVerticesPerSide As Integer = 36 '12 vertices per section, 3 coordinates each
        Dim numberOfIndicesPerSide As Integer = 4
        Dim numberOfIndicesPerConnection As Integer = 16
        Dim numberOfWireIndicesPerSide As Integer = 8
        Dim numberOfWireIndicesPerConnection As Integer = 8

        ' With nv = 2 there are 72 floats each for vertices, colors and normals. Faces get 2*4 +
        ' 1*16 = 24 indices (4 for the first section, 4 + 16 for the second), and wires get 2*8 +
        ' 8 = 24 (8, then 16).
        ReDim graphics.vertices(nv * numberOfVerticesPerSide - 1) 'allocate space for the vertexes (x,y,z)
        ReDim graphics.Wirevertices(nv * numberOfVerticesPerSide - 1)
        ReDim graphics.colors(nv * numberOfVerticesPerSide - 1) 'allocate space for the colors (R,G,B)
        ReDim graphics.normals(nv * numberOfVerticesPerSide - 1) 'allocate space for the normals (nx,ny,nz)
        ReDim graphics.indices(nv * numberOfIndicesPerSide + (nv - 1) * numberOfIndicesPerConnection - 1) 'allocate space for the indexes
        ReDim graphics.Wirecolors(nv * numberOfVerticesPerSide - 1)
        ReDim graphics.Wireindices(nv * numberOfWireIndicesPerSide + (nv - 1) * numberOfWireIndicesPerConnection - 1)

        Dim vertexid As Integer = 0 'index in which we shall fill the info of the vertexes
        Dim indexid As Integer = 0 'index in which we shall fill the info of the indexes
        Dim wireindexid As Integer = 0
        ' These angles are never assigned here, so they stay 0 and the last rotation in
        ' SectionVerticesHS leaves the points unchanged.
        Dim thetax, thetaz, thetay As Double
        Dim xlocal(2) As Double
        Dim ylocal(2) As Double
        Dim zlocal(2) As Double

        ' xlocal and zlocal are replaced ByRef by new arrays, while ylocal is filled in place.
        calcLocalCoordinates(xlocal, ylocal, zlocal, x1, y1, z1, x2, y2, z2)

        ' The 0 becomes connectWithPrevious = False, so only the start cap is produced; the normal
        ' x1-x2 points away from the beam at this end.
        calcSection3D(graphics, Bx, By, x1, y1, z1, 0, xlocal, ylocal, zlocal, thetax, thetay, thetaz, wireoffset, color1, vertexid, indexid, wireindexid,
                      New Single() {CSng(x1 - x2), CSng(y1 - y2), CSng(z1 - z2)})


        ' The 1 becomes True, which adds the end cap plus four side quads joined to the section
        ' written just before it; the normal x2-x1 points outward at this end.
        calcSection3D(graphics, Bx, By, x2, y2, z2, 1, xlocal, ylocal, zlocal, thetax, thetay, thetaz, wireoffset, color2, vertexid, indexid, wireindexid,
                      New Single() {CSng(x2 - x1), CSng(y2 - y1), CSng(z2 - z1)})

        Return graphics


    End Function


    ''' <summary>
    ''' Builds an orthonormal frame: zlocal lies along the beam, ylocal is global Z made
    ''' perpendicular to it, and xlocal is the cross product of ylocal and zlocal. Coincident
    ''' endpoints give a zero length and NaN components.
    ''' </summary>
    Public Sub calcLocalCoordinates(ByRef xlocal() As Double, ByRef ylocal() As Double, ByRef zlocal() As Double, x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double)
        Dim beamlength As Double
        beamlength = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2 + (z2 - z1) ^ 2)
        zlocal = New Double() {(x2 - x1) / beamlength, (y2 - y1) / beamlength,
                               (z2 - z1) / beamlength}

        Dim hxtemp() As Double = New Double() {0, 0, 1}
        ' For an exactly vertical beam, global Z is parallel to zlocal, so the projection below
        ' would collapse to zero; -X is used instead. For example, (0,0,0) to (0,0,5) gives ylocal
        ' (-1,0,0). Only an exact ±1 is caught.
        If zlocal(0) = 0 And zlocal(1) = 0 And (zlocal(2) = 1 Or zlocal(2) = -1) Then
            hxtemp = New Double() {-1, 0, 0}
        End If
        ' For example, a beam from (0,0,0) to (3,0,4) has zlocal (0.6,0,0.8) and a dot product of
        ' 0.8, so ylocal is (-0.48,0,0.36). Its length is 0.6, and after normalising it becomes
        ' (-0.8,0,0.6).
        ylocal(0) = hxtemp(0) - zlocal(0) * VectorMath.dotproduct3D(hxtemp, zlocal)
        ylocal(1) = hxtemp(1) - zlocal(1) * VectorMath.dotproduct3D(hxtemp, zlocal)
        ylocal(2) = hxtemp(2) - zlocal(2) * VectorMath.dotproduct3D(hxtemp, zlocal)
        Dim ylocallength As Double = Math.Sqrt((ylocal(0)) ^ 2 + (ylocal(1)) ^ 2 + (ylocal(2)) ^ 2)
        ylocal(0) /= ylocallength
        ylocal(1) /= ylocallength
        ylocal(2) /= ylocallength
        xlocal = VectorMath.crossproduct3D(ylocal, zlocal)
    End Sub

    ''' <summary>
    ''' Writes one section at the flat offset vertexid (a float index, three per vertex) and
    ''' advances all three counters by what it wrote, so consecutive calls pack sections back to
    ''' back.
    ''' </summary>
    Public Sub calcSection3D(graphics As GraphicsObjectInt, Bx As Double, By As Double, xc As Double, yc As Double, zc As Double,
                           connectWithPrevious As Boolean, lcx() As Double, lcy() As Double, lcz() As Double, thetax As Double, thetay As Double, thetaz As Double, wireOffset As Double,
                           color As Color, ByRef vertexid As Integer, ByRef indexid As Integer, ByRef wireindexid As Integer, ByRef nsec() As Single)
        ' nsec is normalised in place before it is copied into the four cap normals.
        normalizeVector(nsec)

        Dim vert() As Single = SectionVerticesHS(xc, yc, zc, Bx, By, lcx, lcy, lcz, thetax, thetay, thetaz)
        Dim colors() As Single = SectionColorsHS(color)
        Dim normals() As Single = SectionNormalsHS(vert, nsec)

        For i = 0 To vert.GetUpperBound(0) 'for every vertice

            graphics.vertices(vertexid + i) = vert(i)

            ' Wire vertices hold the same positions, so wire indices use the same vertex numbering
            ' as faces.
            graphics.Wirevertices(vertexid + i) = vert(i)
            graphics.colors(vertexid + i) = colors(i)


            graphics.normals(vertexid + i) = normals(i)


        Next

        ' Dividing vertexid by 3 turns the float offset into a vertex number: 0 for the first
        ' section and 36/3 = 12 for the second. The offset is a multiple of 36 here, so the
        ' division is exact.
        Dim indices() As Integer = SectionIndicesHS(vertexid / 3, connectWithPrevious)

        For i = 0 To indices.GetUpperBound(0) 'for every index
            graphics.indices(indexid + i) = indices(i)

        Next

        Dim Wireindices() As Integer = WireIndicesHS(vertexid / 3, connectWithPrevious)

        For i = 0 To Wireindices.GetUpperBound(0) 'for every index
            graphics.Wireindices(wireindexid + i) = Wireindices(i)
        Next


        ' Advancing by the sizes actually written (36 floats; 4 or 20 indices; 8 or 16 wire
        ' indices) lines up the next call's offsets.
        vertexid += vert.GetUpperBound(0) + 1
        indexid += indices.GetUpperBound(0) + 1
        wireindexid += Wireindices.GetUpperBound(0) + 1


    End Sub
    ''' <summary>
    ''' A beam parallel to X gets thetaz 0 and thetay 0 when pointing +X or pi when pointing -X.
    ''' Otherwise vperp is the beam projected onto the YZ plane, thetaz is the angle between vperp
    ''' and the beam, and thetax is the angle between vperp and unit global Z. For example, (0,0,0)
    ''' to (1,0,1) gives thetaz pi/4 and thetax 0. Angles a branch does not set keep their passed-in
    ''' values.
    ''' </summary>
    Public Sub CalculateThetaCoord(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef thetax As Double, ByRef thetaz As Double, ByRef thetay As Double)

        If y2 = y1 And z2 = z1 Then

            If x2 > x1 Then
                thetay = 0 * Math.PI / 180
                thetaz = 0 * Math.PI / 180
            Else

                thetay = 180 * Math.PI / 180
                thetaz = 0 * Math.PI / 180


            End If
        Else
            Dim vperp() As Double = New Double() {0, y2 - y1, z2 - z1}
            Dim hxtemp() As Double = New Double() {0, 0, 1}
            Dim beamvect() As Double = New Double() {x2 - x1, y2 - y1,
                                    z2 - z1}

            Dim llvperp As Double = Math.Sqrt((vperp(0)) ^ 2 + (vperp(1)) ^ 2 + (vperp(2)) ^ 2)
            Dim llhxtemp As Double = 1
            Dim llbeamVect As Double = Math.Sqrt((beamvect(0)) ^ 2 + (beamvect(1)) ^ 2 + (beamvect(2)) ^ 2)
            thetaz = Math.Acos((vperp(0) * beamvect(0) + vperp(1) * beamvect(1) + vperp(2) * beamvect(2)) / (llvperp * llbeamVect))
            thetax = Math.Acos((vperp(0) * hxtemp(0) + vperp(1) * hxtemp(1) + vperp(2) * hxtemp(2)) / (llvperp * llhxtemp))


        End If


    End Sub


    ''' <summary>
    ''' Returns 12 vertices (36 floats). Corners 0-3 form the end cap, and the pairs 4-5, 6-7, 8-9
    ''' and 10-11 repeat the local -y, +x, +y and -x edges, so each side face owns its vertices and
    ''' carries its own normal.
    ''' </summary>
    Public Function SectionVerticesHS(xc, yc, zc, Bx, By, xl, yl, zl, Optional thetax = 0, Optional thetay = 0, Optional thetaz = 0)


        Dim points() As Single =
        New Single() {-Bx / 2, -By / 2, 0,
                      +Bx / 2, -By / 2, 0,
                      +Bx / 2, +By / 2, 0,
                      -Bx / 2, +By / 2, 0,
                      -Bx / 2, -By / 2, 0,
                      +Bx / 2, -By / 2, 0,
                      +Bx / 2, -By / 2, 0,
                      +Bx / 2, +By / 2, 0,
                      +Bx / 2, +By / 2, 0,
                      -Bx / 2, +By / 2, 0,
                      -Bx / 2, +By / 2, 0,
                      -Bx / 2, -By / 2, 0
                      }

        Dim point2 As Single() = New Single(points.GetUpperBound(0)) {}

        ' The limit 35/3 = 11.67 is converted to the Integer 12, so i runs from 1 to 12 and covers
        ' every point. Each point is turned by b about the local origin, rotating the rectangle
        ' within its own plane.
        For i As Integer = 1 To points.GetUpperBound(0) / 3
            rotatePoint(points(3 * (i - 1)), points(3 * (i - 1) + 1), points(3 * (i - 1) + 2), 0, 0, 0, 0, 0, b)

        Next

        For i As Integer = 0 To point2.GetUpperBound(0) / 3 - 1
            ' Maps a local point (px,py,pz) to global coordinates as px*xl + py*yl + pz*zl plus
            ' the section centre.
            point2(3 * i + 0) = points(3 * i + 0) * xl(0) + points(3 * i + 1) * yl(0) + points(3 * i + 2) * zl(0) + xc
            point2(3 * i + 1) = points(3 * i + 0) * xl(1) + points(3 * i + 1) * yl(1) + points(3 * i + 2) * zl(1) + yc
            point2(3 * i + 2) = points(3 * i + 0) * xl(2) + points(3 * i + 1) * yl(2) + points(3 * i + 2) * zl(2) + zc

        Next

        ' Turns the placed points about the section centre; when all three angles are zero,
        ' rotatePoint skips every branch.
        For i As Integer = 1 To point2.GetUpperBound(0) / 3
            rotatePoint(point2(3 * (i - 1)), point2(3 * (i - 1) + 1), point2(3 * (i - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)

        Next
        Return point2
    End Function

    ''' <summary>
    ''' Gives all 12 vertices the same color, with each channel scaled from 0-255 to 0-1; for
    ''' example, R 255 gives 1.0 and 51 gives 0.2.
    ''' </summary>
    Public Function SectionColorsHS(color As Color)
        Dim colors(35) As Single

        For i = 1 To 12
            colors(3 * i - 3) = color.R / 255
            colors(3 * i - 2) = color.G / 255
            colors(3 * i - 1) = color.B / 255
        Next
        Return colors
    End Function
    ''' <summary>
    ''' n1 runs from corner 0 to corner 3 (local +y after the b rotation), and n2 from corner 0 to
    ''' corner 1 (local +x). Each side pair takes the direction facing away from the axis: -y gets
    ''' n1Neg, +x gets n2, +y gets n1 and -x gets n2Neg. A Bx or By of zero makes one of these a
    ''' zero vector and its normal NaN.
    ''' </summary>
    Public Function SectionNormalsHS(ByRef vert() As Single, ByRef nsec() As Single)
        Dim n1() As Single = {vert(9) - vert(0), vert(10) - vert(1), vert(11) - vert(2)}
        Dim n1Neg() As Single = {-n1(0), -n1(1), -n1(2)}
        Dim n2() As Single = {vert(3) - vert(0), vert(4) - vert(1), vert(5) - vert(2)}
        Dim n2Neg() As Single = {-n2(0), -n2(1), -n2(2)}

        normalizeVector(n1)
        normalizeVector(n1Neg)
        normalizeVector(n2)
        normalizeVector(n2Neg)

        Dim normals(35) As Single
        ' Each end face gets nsec, the unit direction pointing outward from that end.
        normals(0) = nsec(0)
        normals(1) = nsec(1)
        normals(2) = nsec(2)
        normals(3) = nsec(0)
        normals(4) = nsec(1)
        normals(5) = nsec(2)
        normals(6) = nsec(0)
        normals(7) = nsec(1)
        normals(8) = nsec(2)
        normals(9) = nsec(0)
        normals(10) = nsec(1)
        normals(11) = nsec(2)

        normals(12) = n1Neg(0)
        normals(13) = n1Neg(1)
        normals(14) = n1Neg(2)
        normals(15) = n1Neg(0)
        normals(16) = n1Neg(1)
        normals(17) = n1Neg(2)

        normals(18) = n2(0)
        normals(19) = n2(1)
        normals(20) = n2(2)
        normals(21) = n2(0)
        normals(22) = n2(1)
        normals(23) = n2(2)

        normals(24) = n1(0)
        normals(25) = n1(1)
        normals(26) = n1(2)
        normals(27) = n1(0)
        normals(28) = n1(1)
        normals(29) = n1(2)

        normals(30) = n2Neg(0)
        normals(31) = n2Neg(1)
        normals(32) = n2Neg(2)
        normals(33) = n2Neg(0)
        normals(34) = n2Neg(1)
        normals(35) = n2Neg(2)

        Return normals

    End Function

    ''' <summary>
    ''' Scales n to unit length in place; a zero vector yields NaN components because 0/0 is NaN in
    ''' floating point.
    ''' </summary>
    Public Sub normalizeVector(ByRef n() As Single)
        Dim length As Single
        length = Math.Sqrt(n(0) ^ 2 + n(1) ^ 2 + n(2) ^ 2)
        n(0) = n(0) / length
        n(1) = n(1) / length
        n(2) = n(2) / length

    End Sub

    ''' <summary>
    ''' Returns quad indices, four per face, for the section whose first vertex is vertexId. The
    ''' first four draw the cap. When connected, each further four join an edge pair to the same
    ''' pair 12 vertices back; for vertexId 12, the -y side is 16, 17, 5, 4, which walks round the
    ''' quad. Without a section directly before, the indices would go negative.
    ''' </summary>
    Public Function SectionIndicesHS(vertexId As Integer, connectwithPrev As Boolean)
        Dim shift As Integer = 12 'number of vertices of one section, to reach the vertices of the previous section
        If connectwithPrev = True Then
            Dim indices() As Integer =
                {vertexId + 0,
                  vertexId + 1,
                  vertexId + 2,
                  vertexId + 3,
                  vertexId + 4,
                  vertexId + 5,
                  vertexId + 5 - shift,
                  vertexId + 4 - shift,
                  vertexId + 6,
                  vertexId + 7,
                  vertexId + 7 - shift,
                  vertexId + 6 - shift,
                  vertexId + 8,
                  vertexId + 9,
                  vertexId + 9 - shift,
                  vertexId + 8 - shift,
                  vertexId + 10,
                  vertexId + 11,
                  vertexId + 11 - shift,
                  vertexId + 10 - shift
                      }
            Return indices
        Else
            Dim indices() As Integer =
               {vertexId + 0,
                  vertexId + 1,
                  vertexId + 2,
                  vertexId + 3
                  }
            Return indices

        End If
    End Function

    ''' <summary>
    ''' Returns line-segment pairs. The first eight outline the cap as 0-1-2-3-0. When connected,
    ''' eight more draw a longitudinal line from each corner to its counterpart 12 vertices back,
    ''' such as 12-0, 13-1, 14-2 and 15-3 for the second section.
    ''' </summary>
    Public Function WireIndicesHS(vertexId As Integer, connectwithPrev As Boolean)
        Dim shift As Integer = 12 'number of vertices of one section, to reach the vertices of the previous section
        If connectwithPrev = True Then
            Dim Windices() As Integer = {vertexId + 0,
                  vertexId + 1,
                  vertexId + 1,
                  vertexId + 2,
                  vertexId + 2,
                  vertexId + 3,
                  vertexId + 3,
                  vertexId + 0,
                  vertexId + 0,
                  vertexId + 0 - shift,
                  vertexId + 1,
                  vertexId + 1 - shift,
                  vertexId + 2,
                  vertexId + 2 - shift,
                  vertexId + 3,
                  vertexId + 3 - shift
                      }
            Return Windices

        Else

            Dim Windices() As Integer = {vertexId + 0,
                  vertexId + 1,
                  vertexId + 1,
                  vertexId + 2,
                  vertexId + 2,
                  vertexId + 3,
                  vertexId + 3,
                  vertexId + 0
                      }
            Return Windices
        End If

    End Function

    ''' <summary>
    ''' Rotates a point about (xc,yc,zc): it shifts to the centre, turns about z, then y, then x,
    ''' and shifts back. The order matters because rotations do not commute, and zero angles are
    ''' skipped. The untyped ByRef parameters write the results back to the caller's variables or
    ''' array elements.
    ''' </summary>
    Public Sub rotatePoint(ByRef x, ByRef y, ByRef z, xc, yc, zc, thetax, thetay, thetaz)

        x -= xc
        y -= yc
        z -= zc
        Dim xnew, ynew, znew As Single
        'rotate on z axis
        If thetaz <> 0 Then
            xnew = x * Math.Cos(thetaz) - y * Math.Sin(thetaz)
            ynew = x * Math.Sin(thetaz) + y * Math.Cos(thetaz)
            x = xnew
            y = ynew
        End If
        'rotate on y axis
        If thetay <> 0 Then
            znew = z * Math.Cos(thetay) - x * Math.Sin(thetay)
            xnew = z * Math.Sin(thetay) + x * Math.Cos(thetay)
            x = xnew
            z = znew
        End If

        'rotate on x axis
        If thetax <> 0 Then
            ynew = y * Math.Cos(thetax) - z * Math.Sin(thetax)
            znew = y * Math.Sin(thetax) + z * Math.Cos(thetax)
            z = znew
            y = ynew
        End If

        x += xc
        y += yc
        z += zc


    End Sub

End Class
