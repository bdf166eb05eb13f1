' Builds the triangle mesh of a solid circular cylinder between two 3D points, drawn as a section
' of diameter D. createGraphics and createGraphicsColor call FunDraw. FunDraw sizes the
' GraphicsObjectInt arrays and derives a local axis frame with calcLocalCoordinates. It then calls
' calcSection3D once per end, threading running vertex and index counters through ByRef. Each
' section holds 2*ns+1 points: a cap ring, the centre, and a duplicate ring whose radial normals
' shade the side. The second call stitches its side ring to the first one's, so the start end must
' be written first.
Partial Public Class Gr3D_Circle
    Inherits Graphics3DbeamSection
    ''' <summary>
    ''' Circle diameter; ring points sit at radius D/2 in the local x-y plane.
    ''' </summary>
    Dim D As Double
    ''' <summary>
    ''' Segments per ring. Every array size and index offset below derives from it, e.g. 2*27+1 = 55
    ''' points per section.
    ''' </summary>
    Dim ns As Integer = 27
    ''' <summary>
    ''' Twist in radians about the local axis, applied to ring points before they are placed in
    ''' space.
    ''' </summary>
    Dim theta As Double
    ' Rendering style of the extruded circle: closed, drawn as triangles (the end fans and the
    ' side triangles that calcSection3D indexes).
    Private Enum TypeExtrude
        closed = GraphicsObjectInt.Trianglerendering
    End Enum

    ''' <summary>
    ''' Arguments are ByRef but only copied into fields, so later changes to the caller's variables
    ''' do not reach this object.
    ''' </summary>
    Sub New(ByRef D As Double, ByRef angle As Double, ByRef colorS As Color)
        Me.D = D
        theta = angle
        Me.colorS = colorS
    End Sub

#Region "CreateGraphicsWithNormals"

    Public Overrides Function createGraphics(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double) As Object
        Dim Wireoffset As Double = 0.0#
        ' Both end sections get colorS, so the whole cylinder is one colour.
        Return FunDraw(colorS, colorS, x1, y1, z1, x2, y2, z2, Wireoffset)
    End Function


    Public Overrides Function createGraphicsColor(ByRef color1 As Color, ByRef color2 As Color, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double) As Object
        Dim Wireoffset As Double = 0.0#
        ' color1 goes to every point of the start section and color2 to every point of the end
        ' section.
        Return FunDraw(color1, color2, x1, y1, z1, x2, y2, z2, Wireoffset)
    End Function
#End Region

#Region "FunDraw"
    Function FunDraw(ByRef color1 As Color, ByRef color2 As Color, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef wireoffset As Double)
        Dim graphics As New GraphicsObjectInt
        graphics.renderingStyle = TypeExtrude.closed
        Dim numberOfSectionPoints As Integer
        numberOfSectionPoints = 2
        ' Floats per section: (27+1+27) points × 3 coordinates = 165. The vertex, normal and
        ' colour arrays all share this layout.
        Dim numberOfVertices As Integer = (ns + 1 + ns) * 3
        ' The cap fan has one triangle per segment (81 ints) and the side band has two (162 ints).
        ' The total is 2*81 + 162 = 324, matching the unconnected and connected results of
        ' SectionIndicesCir.
        Dim numberOfindices As Integer = ns * 3
        Dim numberOfindices2 As Integer = ns * 2 * 3
        ' One closed line loop per cap: 27 segments × 2 ints.
        Dim numberOfwireindices As Integer = ns * 2
        Dim numberOfwireindices2 As Integer = 0
        ReDim graphics.vertices((numberOfSectionPoints * numberOfVertices) - 1)
        ReDim graphics.Wirevertices((numberOfSectionPoints * numberOfVertices) - 1)
        ReDim graphics.colors((numberOfSectionPoints * numberOfVertices) - 1)
        ReDim graphics.normals((numberOfSectionPoints * numberOfVertices) - 1)
        ReDim graphics.indices((numberOfSectionPoints * numberOfindices) + (numberOfSectionPoints - 1) * numberOfindices2 - 1)
        ReDim graphics.Wirecolors((numberOfSectionPoints * numberOfVertices) - 1)
        ReDim graphics.Wireindices((numberOfSectionPoints * numberOfwireindices) + (numberOfSectionPoints - 1) * numberOfwireindices2 - 1)

        Dim vertexid As Integer = 0
        Dim indexid As Integer = 0
        Dim wireindexid As Integer = 0
        Dim thetax, thetay, thetaz As Double
        Dim lcx(2) As Double
        Dim lcy(2) As Double
        Dim lcz(2) As Double
        ' calcLocalCoordinates replaces lcx and lcz with new arrays but fills lcy in place, so lcy
        ' must already hold 3 elements.
        calcLocalCoordinates(lcx, lcy, lcz, x1, y1, z1, x2, y2, z2)


        ' The start cap normal points from the end toward the start, out of the cylinder. False
        ' adds only the cap fan, and the ByRef counters advance so the next call appends after
        ' this one.
        calcSection3D(graphics, x1, y1, z1, False, lcx, lcy, lcz, thetax, thetaz, thetay, wireoffset, color1, vertexid, indexid, wireindexid, New Single() {x1 - x2, y1 - y2, z1 - z2})
        ' The end cap normal points the other way. True also adds the side band joining this side
        ' ring to the one just written, so this call must come second.
        calcSection3D(graphics, x2, y2, z2, True, lcx, lcy, lcz, thetax, thetaz, thetay, wireoffset, color2, vertexid, indexid, wireindexid, New Single() {x2 - x1, y2 - y1, z2 - z1})
        Return graphics
    End Function

    ''' <summary>
    ''' Builds an orthonormal frame with zlocal along the segment. The reference is global Z, or -X
    ''' when the axis is exactly ±Z, since removing Z's axial part would then leave a zero vector.
    ''' Example (0,0,0)→(10,0,0): zlocal=(1,0,0), the reference (0,0,1) has no axial part, so
    ''' ylocal=(0,0,1). Coincident end points give length 0 and NaN components.
    ''' </summary>
    Sub calcLocalCoordinates(ByRef xlocal() As Double, ByRef ylocal() As Double, ByRef zlocal() As Double, x1#, y1#, z1#, x2#, y2#, z2#)
        Dim length As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2 + (z2 - z1) ^ 2)
        zlocal = New Double() {(x2 - x1) / length, (y2 - y1) / length, (z2 - z1) / length}
        ' This local ns shadows the segment-count field inside this method.
        Dim ns() As Double = New Double() {0.0#, 0.0#, 1.0#}
        If zlocal(0) = 0.0# And zlocal(1) = 0.0# And (zlocal(2) = 1.0# Or zlocal(2) = -1.0#) Then
            ns = New Double() {-1.0#, 0.0#, 0.0#}
        End If
        ' Gram-Schmidt step: subtracting the reference's component along the axis leaves ylocal
        ' perpendicular to zlocal.
        ylocal(0) = ns(0) - zlocal(0) * VectorMath.dotproduct3D(ns, zlocal)
        ylocal(1) = ns(1) - zlocal(1) * VectorMath.dotproduct3D(ns, zlocal)
        ylocal(2) = ns(2) - zlocal(2) * VectorMath.dotproduct3D(ns, zlocal)
        Dim lengthy As Double = Math.Sqrt((ylocal(0)) ^ 2 + (ylocal(1)) ^ 2 + (ylocal(2)) ^ 2)
        ylocal(0) /= lengthy
        ylocal(1) /= lengthy
        ylocal(2) /= lengthy
        ' xlocal completes the frame as VectorMath.crossproduct3D of ylocal and zlocal.
        xlocal = VectorMath.crossproduct3D(ylocal, zlocal)
    End Sub

    ''' <summary>
    ''' Writes one end section centred at (xc,yc,zc) into the shared arrays starting at float offset
    ''' vertexid. It then appends triangle indices at indexid and wire indices at wireindexid.
    ''' </summary>
    Sub calcSection3D(ByVal graphics As GraphicsObjectInt,
                           ByVal xc As Double, ByVal yc As Double, ByVal zc As Double, ByVal connectWithPrevious As Boolean,
                           ByVal lcx() As Double, ByVal lcy() As Double, ByVal lcz() As Double,
                           ByVal thetax As Double, ByVal thetay As Double, ByVal thetaz As Double,
                           ByVal wireOffset As Double, ByVal color As Color, ByRef vertexid As Integer, ByRef indexid As Integer, ByRef wireindexid As Integer, ByRef nsec() As Single)

        ' nsec is normalised in place and becomes the normal of every cap point; a zero-length
        ' segment makes it NaN.
        Call normalizeVector(nsec)
        Dim vertices() As Single = SectionVerticesCir(xc, yc, zc, lcx, lcy, lcz, thetax, thetay, thetaz)
        Dim colors() As Single = SectionColorsCir(color)
        Dim normals() As Single = SectionNormalsCir(vertices, xc, yc, zc, nsec)
        For i As Integer = 0 To vertices.GetUpperBound(0)
            graphics.vertices(vertexid + i) = vertices(i)
            ' Solid and wire meshes share positions, so wire indices use the same point numbering.
            graphics.Wirevertices(vertexid + i) = vertices(i)
            graphics.colors(vertexid + i) = colors(i)
            graphics.normals(vertexid + i) = normals(i)
        Next
        ' Indices count points, not floats: vertexid 165 on the second call becomes point 55.
        ' vertexid advances in steps of 165, so the division is exact.
        Dim indices() As Integer = SectionIndicesCir(vertexid / 3, connectWithPrevious)
        For i As Integer = 0 To indices.GetUpperBound(0)
            graphics.indices(indexid + i) = indices(i)
        Next
        Dim wireindices() As Integer = WireIndicesCir(vertexid / 3, connectWithPrevious)
        For i As Integer = 0 To wireindices.GetUpperBound(0)
            graphics.Wireindices(wireindexid + i) = wireindices(i)
        Next
        ' Advance by what was written: 165 floats, 81 or 243 triangle indices, 54 wire indices.
        vertexid += vertices.GetUpperBound(0) + 1
        indexid += indices.GetUpperBound(0) + 1
        wireindexid += wireindices.GetUpperBound(0) + 1
    End Sub


    ''' <summary>
    ''' For a segment parallel to X, thetay is π/2 (toward +X) or 3π/2 (toward −X) and thetaz is
    ''' π/2, with thetax left as passed in. Otherwise thetaz is the angle between the direction and
    ''' its projection onto the Y-Z plane, and thetax the angle between that projection and global
    ''' Z. Example: (0,0,0)→(0,0,5) gives both 0.
    ''' </summary>
    Sub CalculateThetaCoord(ByRef x1#, ByRef y1#, ByRef z1#, ByRef x2#, ByRef y2#, ByRef z2#, ByRef thetax#, ByRef thetaz#, ByRef thetay#)
        If y2 = y1 And z2 = z1 Then
            If x2 > x1 Then
                thetay = Math.PI / 2.0#
                thetaz = Math.PI / 2.0#
            Else
                thetay = 3 * Math.PI / 2.0#
                thetaz = Math.PI / 2.0#
            End If
        Else
            Dim zlocal() As Double = {0.0#, y2 - y1, z2 - z1}
            Dim ns() As Double = {0.0#, 0.0#, 1.0#}
            Dim xlocal() As Double = {x2 - x1, y2 - y1, z2 - z1}
            ' In this branch y or z differs, so the projection length is nonzero and the Acos
            ' divisions are defined.
            Dim length As Double = Math.Sqrt((zlocal(0)) ^ 2 + (zlocal(1)) ^ 2 + (zlocal(2)) ^ 2)
            Dim lengths As Double = 1.0#
            Dim lengthx As Double = Math.Sqrt((xlocal(0)) ^ 2 + (xlocal(1)) ^ 2 + (xlocal(2)) ^ 2)
            thetaz = Math.Acos((zlocal(0) * xlocal(0) + zlocal(1) * xlocal(1) + zlocal(2) * xlocal(2)) / (length * lengthx))
            thetax = Math.Acos((zlocal(0) * ns(0) + zlocal(1) * ns(1) + zlocal(2) * ns(2)) / (length * lengths))
        End If
    End Sub

    ''' <summary>
    ''' Returns 55 global points (165 floats): the ring at 0..ns-1, the centre at ns, and a ring
    ''' copy at ns+1..2ns. Ring point k is (D/2·sin(2πk/ns), D/2·cos(2πk/ns), 0), so with D=0.6
    ''' point 0 is (0,0.3,0).
    ''' </summary>
    Function SectionVerticesCir(ByVal xc As Object, ByVal yc As Object, ByVal zc As Object, ByVal xl As Object, ByVal yl As Object, ByVal zl As Object, Optional ByVal thetax As Object = 0, Optional ByVal thetay As Object = 0, Optional ByVal thetaz As Object = 0)
        Dim vertices1((ns * 2 + 1) * 3 - 1) As Single
        For i As Integer = 0 To ns - 1
            vertices1(3 * i + 0) = D / 2 * Math.Sin(i * 2 * Math.PI / ns)
            vertices1(3 * i + 1) = D / 2 * Math.Cos(i * 2 * Math.PI / ns)
            vertices1(3 * i + 2) = 0.0#
        Next
        ' The copy repeats the same angles so side triangles can carry radial normals while caps
        ' keep the axial one. Index ns stays zero, the local centre.
        For i As Integer = ns + 1 To ns * 2
            vertices1(3 * i + 0) = D / 2 * Math.Sin((i - ns - 1) * 2 * Math.PI / ns)
            vertices1(3 * i + 1) = D / 2 * Math.Cos((i - ns - 1) * 2 * Math.PI / ns)
            vertices1(3 * i + 2) = 0.0#
        Next
        '=================
        Dim vertices(vertices1.GetUpperBound(0)) As Single

        ' The bound 164/3 ≈ 54.67 rounds to 55 for the Integer loop, so all 55 points are twisted
        ' about the local z axis; the centre stays fixed.
        For j As Integer = 1 To vertices1.GetUpperBound(0) / 3
            rotatePoint(vertices1(3 * (j - 1)), vertices1(3 * (j - 1) + 1), vertices1(3 * (j - 1) + 2), 0, 0, 0, 0, 0, theta)
        Next
        ' Here 164/3 − 1 ≈ 53.67 rounds to 54, covering points 0..54. Each is mapped as lx·xl +
        ' ly·yl + lz·zl plus the section centre.
        For j As Integer = 0 To vertices.GetUpperBound(0) / 3 - 1
            vertices(3 * j + 0) = vertices1(3 * j + 0) * xl(0) + vertices1(3 * j + 1) * yl(0) + vertices1(3 * j + 2) * zl(0) + xc
            vertices(3 * j + 1) = vertices1(3 * j + 0) * xl(1) + vertices1(3 * j + 1) * yl(1) + vertices1(3 * j + 2) * zl(1) + yc
            vertices(3 * j + 2) = vertices1(3 * j + 0) * xl(2) + vertices1(3 * j + 1) * yl(2) + vertices1(3 * j + 2) * zl(2) + zc
        Next
        ' Extra rotation about the section centre; rotatePoint skips any angle equal to 0.
        For j As Integer = 1 To vertices.GetUpperBound(0) / 3
            rotatePoint(vertices(3 * (j - 1)), vertices(3 * (j - 1) + 1), vertices(3 * (j - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next
        Return vertices
    End Function

    ''' <summary>
    ''' One RGB triple per point, scaled from 0–255 to 0–1 (255 → 1.0); alpha is not stored.
    ''' </summary>
    Function SectionColorsCir(ByVal color As Color)
        Dim colors((ns * 2 + 1) * 3 - 1) As Single
        For i As Integer = 1 To ns * 2 + 1
            colors(3 * i - 3) = color.R / 255.0#
            colors(3 * i - 2) = color.G / 255.0#
            colors(3 * i - 1) = color.B / 255.0#
        Next
        Return colors
    End Function

    ''' <summary>
    ''' Parameter ns is the cap normal and shadows the field, reached as Me.ns. Points 0..ns,
    ''' including the centre, get the cap normal; the side ring gets outward radial normals.
    ''' </summary>
    Function SectionNormalsCir(ByVal vertices As Object, ByVal xc As Object, ByVal yc As Object, ByVal zc As Object, ByVal ns As Object)
        Dim normals((Me.ns * 2 + 1) * 3 - 1) As Single
        For i As Integer = 0 To Me.ns
            normals(3 * i + 0) = ns(0)
            normals(3 * i + 1) = ns(1)
            normals(3 * i + 2) = ns(2)
        Next
        For i As Integer = Me.ns + 1 To Me.ns * 2
            '' always refer to the center because it looks better on visualization
            Dim centre(2) As Single
            centre(0) = vertices(3 * i + 0) - xc
            centre(1) = vertices(3 * i + 1) - yc
            centre(2) = vertices(3 * i + 2) - zc
            ' With D = 0 the radial vector is zero and this normal becomes NaN.
            normalizeVector(centre)
            normals(3 * i + 0) = centre(0)
            normals(3 * i + 1) = centre(1)
            normals(3 * i + 2) = centre(2)
        Next
        Return normals
    End Function

    Sub normalizeVector(ByRef n() As Single)
        Dim lengthn As Single = Math.Sqrt((n(0)) ^ 2 + (n(1)) ^ 2 + (n(2)) ^ 2)
        n(0) /= lengthn
        n(1) /= lengthn
        n(2) /= lengthn
    End Sub

    ''' <summary>
    ''' Cap triangles are (i, centre, i+1), with the last wrapping to point 0. When connecting, nss
    ''' = 55 points per section and ns1 = 28 offsets to the side ring. So vertexId+i+ns1 is side
    ''' point i here, and vertexId+i−nss+ns1 is side point i of the previous section.
    ''' </summary>
    Function SectionIndicesCir(ByVal vertexId As Integer, ByVal connectwithPrev As Boolean)
        If connectwithPrev Then
            Dim indices(3 * ns + 6 * ns - 1) As Integer
            Dim nss As Integer = ns + 1 + ns
            Dim ns1 As Integer = ns + 1
            For i As Integer = 0 To ns - 2
                indices(i * 3 + 0) = vertexId + i
                indices(i * 3 + 1) = vertexId + ns
                indices(i * 3 + 2) = vertexId + i + 1
            Next
            indices((ns - 1) * 3 + 0) = vertexId + ns - 1
            indices((ns - 1) * 3 + 1) = vertexId + ns
            indices((ns - 1) * 3 + 2) = vertexId + 0
            ' First half of each side quad: (current i, previous i, current i+1); for vertexId 55
            ' and i 0 that is (83, 28, 84).
            For i As Integer = 0 To ns - 2
                indices((i + ns) * 3 + 0) = vertexId + i + ns1
                indices((i + ns) * 3 + 1) = vertexId + i - nss + ns1
                indices((i + ns) * 3 + 2) = vertexId + i + 1 + ns1
            Next

            ' Closes the first half-band by joining segment ns−1 back to ring point 0.
            indices((2 * ns - 1) * 3 + 0) = vertexId + ns - 1 + ns1
            indices((2 * ns - 1) * 3 + 1) = vertexId + ns - 1 - nss + ns1
            indices((2 * ns - 1) * 3 + 2) = vertexId + 0 + ns1
            ' Second half: (previous i, current i+1, previous i+1); the final quad wraps after the
            ' loop.
            For i As Integer = 0 To ns - 2
                indices((i + 2 * ns) * 3 + 0) = vertexId + i - nss + ns1
                indices((i + 2 * ns) * 3 + 1) = vertexId + i + 1 + ns1
                indices((i + 2 * ns) * 3 + 2) = vertexId + i + 1 - nss + ns1
            Next
            indices((3 * ns - 1) * 3 + 0) = vertexId + ns - 1 - nss + ns1
            indices((3 * ns - 1) * 3 + 1) = vertexId + 0 + ns1
            indices((3 * ns - 1) * 3 + 2) = vertexId + 0 - nss + ns1
            Return indices
        Else
            ' Start section: cap fan only, 81 indices.
            Dim indices(3 * ns - 1) As Integer
            For i As Integer = 0 To ns - 2
                indices(i * 3 + 0) = vertexId + i
                indices(i * 3 + 1) = vertexId + ns
                indices(i * 3 + 2) = vertexId + i + 1
            Next
            indices((ns - 1) * 3 + 0) = vertexId + ns - 1
            indices((ns - 1) * 3 + 1) = vertexId + ns
            indices((ns - 1) * 3 + 2) = vertexId + 0
            Return indices
        End If
    End Function

    ''' <summary>
    ''' Line pairs (i, i+1) around cap ring points 0..ns−1, closed by (ns−1, 0); the centre and side
    ''' ring are not outlined.
    ''' </summary>
    Function WireIndicesCir(ByVal vertexId As Integer, ByVal connectwithPrev As Boolean)
        Dim wireindices(ns * 2 - 1) As Integer
        For i As Integer = 0 To ns - 2
            wireindices(i * 2 + 0) = vertexId + i
            wireindices(i * 2 + 1) = vertexId + i + 1
        Next
        wireindices((ns - 1) * 2 + 0) = vertexId + ns - 1
        wireindices((ns - 1) * 2 + 1) = vertexId + 0
        Return wireindices
    End Function

    ''' <summary>
    ''' Rotates a point about (xc,yc,zc) by thetaz about Z, then thetay about Y, then thetax about
    ''' X, writing back through ByRef. Temporaries are Single, so results lose Double precision.
    ''' Example: thetaz = π/2 turns (1,0,0) into (0,1,0).
    ''' </summary>
    Sub rotatePoint(ByRef x As Object, ByRef y As Object, ByRef z As Object, ByVal xc As Object, ByVal yc As Object, ByVal zc As Object, ByVal thetax As Object, ByVal thetay As Object, ByVal thetaz As Object)
        x = x - xc
        y = y - yc
        z = z - zc

        Dim x1 As Single
        Dim y1 As Single
        Dim z1 As Single
        If thetaz <> 0 Then
            x1 = x * Math.Cos(thetaz) - y * Math.Sin(thetaz)
            y1 = x * Math.Sin(thetaz) + y * Math.Cos(thetaz)
            x = x1
            y = y1
        End If
        If thetay <> 0 Then
            ' Both new values are computed from the old x and z before either is written back.
            z1 = z * Math.Cos(thetay) - x * Math.Sin(thetay)
            x1 = z * Math.Sin(thetay) + x * Math.Cos(thetay)
            x = x1
            z = z1
        End If

        If thetax <> 0 Then
            y1 = y * Math.Cos(thetax) - z * Math.Sin(thetax)
            z1 = y * Math.Sin(thetax) + z * Math.Cos(thetax)
            z = z1
            y = y1
        End If

        x += xc
        y += yc
        z += zc
    End Sub

#End Region

End Class
