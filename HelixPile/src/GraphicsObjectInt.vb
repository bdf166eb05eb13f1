Imports OpenTK.Graphics.OpenGL
Imports HelixPile.NumericConstants

Public Class GraphicsObjectInt
    ''' <summary>
    ''' These are the style codes for renderingStyle. setMNQfaces reads them to take four or three
    ''' corners per face, and the draw methods pick Quads when renderingStyle equals Quadrendering.
    ''' </summary>
    Public Const Quadrendering As Integer = 0
    Public Const Trianglerendering As Integer = 1
    ''' <summary>
    ''' The field starts at GetInt(1). createPolyLine, createPerimeter, CreateMNQ, CreateMNQCross
    ''' and createPolyCircle overwrite it, while createBox, createArrow and createArcMoment leave it
    ''' as it is.
    ''' </summary>
    Public renderingStyle As Integer = GetInt(1)


    ''' <summary>
    ''' These are the surface arrays. setMNQfaces and createPolyCircle store three floats per vertex
    ''' in vertices, colors and normals, and indices holds vertex numbers, not float offsets, for
    ''' DrawElements.
    ''' </summary>
    Public vertices() As Single
    Public colors() As Single
    Public indices() As Integer
    Public normals() As Single

    ''' <summary>
    ''' The wire arrays are drawn as GL lines, and each pair of entries in Wireindices is one
    ''' segment between two vertex numbers. texcoords is filled only by createBox and read only by
    ''' drawGraphicsTexture.
    ''' </summary>
    Public Wirecolors() As Single
    Public Wireindices() As Integer
    Public Wirevertices() As Single
    Public texcoords() As Single
    ''' <summary>
    ''' This value selects the branch in drawgraphicsAuto; a value matching neither branch there
    ''' draws nothing.
    ''' </summary>
    Public PlotGraphicsType As Integer = GetInt(1)
    ''' <summary>
    ''' Only the wire arrays and renderingStyle are filled, and the surface arrays keep whatever
    ''' they held. Wirevertices takes the xp, yp and zp of each point, and Wirecolors takes the
    ''' color channels scaled by GetDouble(669), at offsets computed from the point index with
    ''' GetInt lookups. The ByRef arrays and color are only read.
    ''' </summary>
    Public Sub createPolyLine(ByRef xp() As Double, ByRef yp() As Double, ByRef zp() As Double, ByRef color As System.Drawing.Color)
        renderingStyle = GetInt(0)

        ReDim Wirevertices(GetInt(2) * xp.Count - GetInt(0))

        ReDim Wirecolors(GetInt(2) * xp.Count - GetInt(0))

        ReDim Wireindices(GetInt(3) * (xp.Count - GetInt(0)) - GetInt(0))

        For i = GetInt(1) To xp.Count - GetInt(0)
            Wirevertices(GetInt(2) * i + GetInt(1)) = xp(i)
            Wirevertices(GetInt(2) * i + GetInt(0)) = yp(i)
            Wirevertices(GetInt(2) * i + GetInt(3)) = zp(i)
        Next

        For i As Integer = GetInt(1) To xp.Count - GetInt(3)
            Wireindices(GetInt(3) * i + GetInt(1)) = i
            Wireindices(GetInt(3) * i + GetInt(0)) = i + GetInt(0)
        Next

        For i As Integer = GetInt(1) To xp.Count - GetInt(0)
            Wirecolors(GetInt(2) * i + GetInt(1)) = color.R / GetDouble(669)
            Wirecolors(GetInt(2) * i + GetInt(0)) = color.G / GetDouble(669)
            Wirecolors(GetInt(2) * i + GetInt(3)) = color.B / GetDouble(669)
        Next
    End Sub
    ''' <summary>
    ''' Wire arrow from start along dir, length long, with a two-line head of size headSize at its tip.
    ''' A zero direction leaves no geometry.
    ''' </summary>
    Public Sub createArrow(ByVal start As Object, ByVal dir As Object, ByVal headSize As Double, ByVal length As Double, ByVal color As System.Drawing.Color)
        ' start and dir are late bound, so any object indexable by 0 to 2 with numbers works. dir
        ' need not be unit length, since it is normalized below.
        Dim dx As Double = dir(0), dy As Double = dir(1), dz As Double = dir(2)
        Dim n As Double = Math.Sqrt(dx * dx + dy * dy + dz * dz)
        ' The wire arrays are cleared before the zero test, so an early exit does not leave the
        ' previous shape's lines. The surface arrays and renderingStyle are not touched.
        Wirevertices = Nothing : Wireindices = Nothing : Wirecolors = Nothing
        If n = 0 Then Exit Sub
        dx /= n : dy /= n : dz /= n
        ' A side direction square to the arrow: the cross product with z, or with x for a vertical arrow.
        Dim px As Double = dy, py As Double = -dx, pz As Double = 0
        ' Near the z axis, (dy, −dx, 0) shrinks toward zero, and for an exactly vertical dir it is
        ' zero, so m below would be zero; the switch keeps the side vector well sized. Example:
        ' start (0,0,0), dir (0,0,2), length 10 and headSize 2 give unit dir (0,0,1), side
        ' (0,1,0), tip (0,0,10) and barbs (0,±1,8).
        If Math.Abs(dz) > 0.99 Then px = 0 : py = dz : pz = -dy
        Dim m As Double = Math.Sqrt(px * px + py * py + pz * pz)
        px /= m : py /= m : pz /= m
        ' Both barbs lie headSize back from the tip along the arrow and headSize/2 to either side
        ' along p, so the head spans headSize across.
        Dim tx As Double = start(0) + dx * length, ty As Double = start(1) + dy * length, tz As Double = start(2) + dz * length
        Dim pts() As Double = {start(0), start(1), start(2), tx, ty, tz,
                               tx - dx * headSize + px * headSize / 2, ty - dy * headSize + py * headSize / 2, tz - dz * headSize + pz * headSize / 2,
                               tx - dx * headSize - px * headSize / 2, ty - dy * headSize - py * headSize / 2, tz - dz * headSize - pz * headSize / 2}
        ReDim Wirevertices(11)
        ReDim Wirecolors(11)
        For i As Integer = 0 To 11
            Wirevertices(i) = CSng(pts(i))
        Next
        For i As Integer = 0 To 3
            Wirecolors(3 * i) = color.R / 255.0F
            Wirecolors(3 * i + 1) = color.G / 255.0F
            Wirecolors(3 * i + 2) = color.B / 255.0F
        Next
        ' There are four vertices: 0 is the start, 1 the tip, and 2 and 3 the barbs. The three
        ' index pairs draw the shaft and both barb lines from the tip.
        Wireindices = {0, 1, 1, 2, 1, 3}
    End Sub
    ''' <summary>
    ''' Result diagram band (M, N, Q) along a member: the quad from the axis points p1, p2 out to the
    ''' result points r1, r2, shaded with color1 at the first end and color2 at the second.
    ''' </summary>
    Public Sub CreateMNQ(ByVal p1() As Double, ByVal p2() As Double, ByVal r1() As Double, ByVal r2() As Double, ByVal color1 As System.Drawing.Color, ByVal color2 As System.Drawing.Color)
        ' The corners go p1, p2, r2, r1, so the quad's outline runs around its edge instead of
        ' crossing itself. The colors at r1 and r2 match their axis points, so the color changes
        ' only along the member.
        renderingStyle = Quadrendering
        setMNQfaces({p1, p2, r2, r1}, {color1, color2, color2, color1}, {0, 1, 2, 3})
    End Sub
    ''' <summary>
    ''' Result diagram band whose value changes sign along the member: two triangles meeting at the
    ''' zero point f on the axis, the first (p1, f, r1) in color1, the second (f, p2, r2) in color2.
    ''' </summary>
    Public Sub CreateMNQCross(ByVal p1() As Double, ByVal p2() As Double, ByVal f() As Double, ByVal r1() As Double, ByVal r2() As Double, ByVal color1 As System.Drawing.Color, ByVal color2 As System.Drawing.Color)
        ' The zero point f is stored twice, once per triangle, so it can carry color1 in the first
        ' triangle and color2 in the second. Each triangle's three corners share one color.
        renderingStyle = Trianglerendering
        setMNQfaces({p1, f, r1, f, p2, r2}, {color1, color1, color1, color2, color2, color2}, {0, 1, 2, 3, 4, 5})
    End Sub
    ''' <summary>
    ''' renderingStyle must be set before the call, since it decides whether pts is cut into quads
    ''' of four or triangles of three. pts.Length has to be a multiple of that count, or pts(k + 2)
    ''' and the inner loop run past the end. The wire arrays are separate arrays holding the same
    ''' values as the surface arrays, and indices keeps the caller's idx array.
    ''' </summary>
    Private Sub setMNQfaces(ByVal pts()() As Double, ByVal clr() As System.Drawing.Color, ByVal idx() As Integer)
        Dim n As Integer = pts.Length
        ReDim vertices(3 * n - 1)
        ReDim colors(3 * n - 1)
        ReDim normals(3 * n - 1)
        ReDim Wirevertices(3 * n - 1)
        ReDim Wirecolors(3 * n - 1)
        ReDim Wireindices(2 * n - 1)
        indices = idx
        ' one normal and one outline for each face (the quad, or each triangle), from its corners
        Dim per As Integer = If(renderingStyle = Quadrendering, 4, 3)
        For k As Integer = 0 To n - 1 Step per
            Dim a() As Double = pts(k), b() As Double = pts(k + 1), c() As Double = pts(k + 2)
            Dim ux As Double = b(0) - a(0), uy As Double = b(1) - a(1), uz As Double = b(2) - a(2)
            Dim vx As Double = c(0) - a(0), vy As Double = c(1) - a(1), vz As Double = c(2) - a(2)
            ' The face normal is (b − a) × (c − a) from the first three corners, normalized; for
            ' example, a (0,0,0), b (1,0,0) and c (0,1,0) give (0,0,1). Collinear corners give m =
            ' 0 and leave a zero normal in place.
            Dim nx As Double = uy * vz - uz * vy, ny As Double = uz * vx - ux * vz, nz As Double = ux * vy - uy * vx
            Dim m As Double = Math.Sqrt(nx * nx + ny * ny + nz * nz)
            If m > 0 Then nx /= m : ny /= m : nz /= m
            For i As Integer = k To k + per - 1
                normals(3 * i) = CSng(nx) : normals(3 * i + 1) = CSng(ny) : normals(3 * i + 2) = CSng(nz)
                Wireindices(2 * i) = i
                ' Each corner links to the next corner of its face, and the last links back to the
                ' face's first. A quad gives 0–1, 1–2, 2–3, 3–0, and two triangles give 0–1, 1–2,
                ' 2–0 and 3–4, 4–5, 5–3.
                Wireindices(2 * i + 1) = If(i = k + per - 1, k, i + 1)
            Next
        Next
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To 2
                vertices(3 * i + j) = CSng(pts(i)(j))
                Wirevertices(3 * i + j) = CSng(pts(i)(j))
            Next
            colors(3 * i) = clr(i).R / 255.0F : colors(3 * i + 1) = clr(i).G / 255.0F : colors(3 * i + 2) = clr(i).B / 255.0F
            Wirecolors(3 * i) = colors(3 * i) : Wirecolors(3 * i + 1) = colors(3 * i + 1) : Wirecolors(3 * i + 2) = colors(3 * i + 2)
        Next
    End Sub
    ''' <summary>
    ''' Wire moment arrow about the axis dir through start: three quarters of a circle of radius
    ''' length in the plane square to dir, turning the right-hand way, with a two-line head of size
    ''' headSize at its end. A zero moment leaves no geometry.
    ''' </summary>
    Public Sub createArcMoment(ByVal start As Object, ByVal dir As Object, ByVal headSize As Double, ByVal length As Double, ByVal color As System.Drawing.Color)
        Dim dx As Double = dir(0), dy As Double = dir(1), dz As Double = dir(2)
        Dim n As Double = Math.Sqrt(dx * dx + dy * dy + dz * dz)
        Wirevertices = Nothing : Wireindices = Nothing : Wirecolors = Nothing
        If n = 0 Then Exit Sub
        dx /= n : dy /= n : dz /= n
        ' p square to the axis (as in createArrow), q = dir x p completes the plane of the arc
        Dim px As Double = dy, py As Double = -dx, pz As Double = 0
        If Math.Abs(dz) > 0.99 Then px = 0 : py = dz : pz = -dy
        Dim m As Double = Math.Sqrt(px * px + py * py + pz * pz)
        px /= m : py /= m : pz /= m
        ' q = dir × p is square to both unit vectors and so is already unit length. Moving from p
        ' toward q as t grows gives the turn sense.
        Dim qx As Double = dy * pz - dz * py, qy As Double = dz * px - dx * pz, qz As Double = dx * py - dy * px
        Const nSeg As Integer = 24
        ' There are nSeg + 1 = 25 points on the arc plus two barb ends, 27 in all. Wireindices
        ' takes 24 arc segments and two head lines, which is 26 pairs or 52 entries.
        Dim nPts As Integer = nSeg + 3
        ReDim Wirevertices(3 * nPts - 1)
        ReDim Wirecolors(3 * nPts - 1)
        ReDim Wireindices(2 * (nSeg + 2) - 1)
        Dim t As Double
        For i As Integer = 0 To nSeg
            ' t steps by 1.5π/24, which is 11.25° per segment, from p at t = 0 to the 270° end.
            ' The pass with i = nSeg adds the last point but no segment starting there.
            t = 1.5 * Math.PI * i / nSeg
            Wirevertices(3 * i) = CSng(start(0) + length * (Math.Cos(t) * px + Math.Sin(t) * qx))
            Wirevertices(3 * i + 1) = CSng(start(1) + length * (Math.Cos(t) * py + Math.Sin(t) * qy))
            Wirevertices(3 * i + 2) = CSng(start(2) + length * (Math.Cos(t) * pz + Math.Sin(t) * qz))
            If i < nSeg Then Wireindices(2 * i) = i : Wireindices(2 * i + 1) = i + 1
        Next
        ' the head: two lines back from the arc's end along its tangent, spread along its radius
        Dim tx As Double = -Math.Sin(t) * px + Math.Cos(t) * qx, ty As Double = -Math.Sin(t) * py + Math.Cos(t) * qy, tz As Double = -Math.Sin(t) * pz + Math.Cos(t) * qz
        Dim rx As Double = Math.Cos(t) * px + Math.Sin(t) * qx, ry As Double = Math.Cos(t) * py + Math.Sin(t) * qy, rz As Double = Math.Cos(t) * pz + Math.Sin(t) * qz
        For h As Integer = 0 To 1
            Dim s As Double = If(h = 0, 0.5, -0.5) * headSize
            ' Each barb end starts from the stored Single arc end, steps headSize back against the
            ' tangent and ±headSize/2 along the radius, and is joined to point nSeg as the pairs
            ' (24, 25) and (24, 26).
            Wirevertices(3 * (nSeg + 1 + h)) = CSng(Wirevertices(3 * nSeg) - tx * headSize + rx * s)
            Wirevertices(3 * (nSeg + 1 + h) + 1) = CSng(Wirevertices(3 * nSeg + 1) - ty * headSize + ry * s)
            Wirevertices(3 * (nSeg + 1 + h) + 2) = CSng(Wirevertices(3 * nSeg + 2) - tz * headSize + rz * s)
            Wireindices(2 * (nSeg + h)) = nSeg
            Wireindices(2 * (nSeg + h) + 1) = nSeg + 1 + h
        Next
        For i As Integer = 0 To nPts - 1
            Wirecolors(3 * i) = color.R / 255.0F
            Wirecolors(3 * i + 1) = color.G / 255.0F
            Wirecolors(3 * i + 2) = color.B / 255.0F
        Next
    End Sub
    ''' <summary>
    ''' Round bar of radius r along the polyline (xp, yp, zp): an eight-sided tube of quads, each
    ''' ring square to its segment, with the rings' outlines as its wire.
    ''' </summary>
    Public Sub createPolyCircle(ByVal r As Double, ByVal xp As List(Of Double), ByVal yp As List(Of Double), ByVal zp As List(Of Double), ByVal color As System.Drawing.Color)
        Const nSide As Integer = 8
        Dim nP As Integer = xp.Count
        ' Every array is cleared first, so fewer than two points leave the object with no surface
        ' and no wire.
        vertices = Nothing : indices = Nothing : colors = Nothing : normals = Nothing
        Wirevertices = Nothing : Wireindices = Nothing : Wirecolors = Nothing
        If nP < 2 Then Exit Sub
        renderingStyle = Quadrendering
        ReDim vertices(3 * nP * nSide - 1)
        ReDim normals(3 * nP * nSide - 1)
        ReDim colors(3 * nP * nSide - 1)
        ReDim indices(4 * (nP - 1) * nSide - 1)
        ReDim Wireindices(2 * nP * nSide - 1)
        For i As Integer = 0 To nP - 1
            ' the ring's axis: the segment from this point, or into it at the last point
            Dim a As Integer = Math.Min(i, nP - 2)
            Dim dx As Double = xp(a + 1) - xp(a), dy As Double = yp(a + 1) - yp(a), dz As Double = zp(a + 1) - zp(a)
            Dim n As Double = Math.Sqrt(dx * dx + dy * dy + dz * dz)
            ' A zero-length segment leaves dx and dy at zero, so setting dz = 1 makes the ring
            ' square to z instead of dividing by zero.
            If n > 0 Then dx /= n : dy /= n : dz /= n Else dz = 1
            Dim px As Double = dy, py As Double = -dx, pz As Double = 0
            If Math.Abs(dz) > 0.99 Then px = 0 : py = dz : pz = -dy
            Dim m As Double = Math.Sqrt(px * px + py * py + pz * pz)
            px /= m : py /= m : pz /= m
            Dim qx As Double = dy * pz - dz * py, qy As Double = dz * px - dx * pz, qz As Double = dx * py - dy * px
            For k As Integer = 0 To nSide - 1
                Dim t As Double = 2 * Math.PI * k / nSide
                Dim ux As Double = Math.Cos(t) * px + Math.Sin(t) * qx, uy As Double = Math.Cos(t) * py + Math.Sin(t) * qy, uz As Double = Math.Cos(t) * pz + Math.Sin(t) * qz
                ' Ring vertex v = i·8 + k. Its normal is the unit radial vector u, not a face
                ' normal.
                Dim v As Integer = i * nSide + k
                vertices(3 * v) = CSng(xp(i) + r * ux) : vertices(3 * v + 1) = CSng(yp(i) + r * uy) : vertices(3 * v + 2) = CSng(zp(i) + r * uz)
                normals(3 * v) = CSng(ux) : normals(3 * v + 1) = CSng(uy) : normals(3 * v + 2) = CSng(uz)
                colors(3 * v) = color.R / 255.0F : colors(3 * v + 1) = color.G / 255.0F : colors(3 * v + 2) = color.B / 255.0F
                ' The wire pairs close each ring of 8 through Mod, and no lengthwise lines are
                ' added.
                Wireindices(2 * v) = v : Wireindices(2 * v + 1) = i * nSide + (k + 1) Mod nSide
                If i < nP - 1 Then
                    ' Quad f joins vertices k and k + 1 of ring i to the same two on ring i + 1,
                    ' with k + 1 wrapping to 0 through Mod. Three points give 4·2·8 = 64 indices,
                    ' which is 16 quads.
                    Dim f As Integer = 4 * ((i * nSide) + k)
                    indices(f) = v
                    indices(f + 1) = i * nSide + (k + 1) Mod nSide
                    indices(f + 2) = (i + 1) * nSide + (k + 1) Mod nSide
                    indices(f + 3) = v + nSide
                End If
            Next
        Next
        ' These assign the same array objects, so a later change to vertices or colors also
        ' changes the wire.
        Wirevertices = vertices
        Wirecolors = colors
    End Sub
    ''' <summary>
    ''' Eight x, y, z groups are written around (x, y, z), each coordinate offset by
    ''' ±R/GetDouble(11). In order of writing, the signs are (−,−,−), (+,−,−), (+,+,−), (−,+,−),
    ''' then the same x, y pattern with +z. Every value goes to both vertices and Wirevertices, and
    ''' every array size and offset comes from a GetInt lookup. renderingStyle is not changed here,
    ''' so the box is drawn in whichever mode was set last.
    ''' </summary>
    Public Sub createBox(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef R As Double)
        ReDim vertices(GetInt(70) - 1)
        ReDim Wirevertices(GetInt(70) - 1)
        ReDim colors(GetInt(70) - 1)
        ReDim texcoords(GetInt(27) - 1)

        vertices(GetInt(1)) = x - R / GetDouble(11)
        vertices(GetInt(0)) = y - R / GetDouble(11)
        vertices(GetInt(3)) = z - R / GetDouble(11)
        Wirevertices(GetInt(1)) = x - R / GetDouble(11)
        Wirevertices(GetInt(0)) = y - R / GetDouble(11)
        Wirevertices(GetInt(3)) = z - R / GetDouble(11)

        vertices(GetInt(2)) = x + R / GetDouble(11)
        vertices(GetInt(15)) = y - R / GetDouble(11)
        vertices(GetInt(16)) = z - R / GetDouble(11)
        Wirevertices(GetInt(2)) = x + R / GetDouble(11)
        Wirevertices(GetInt(15)) = y - R / GetDouble(11)
        Wirevertices(GetInt(16)) = z - R / GetDouble(11)

        vertices(GetInt(17)) = x + R / GetDouble(11)
        vertices(GetInt(18)) = y + R / GetDouble(11)
        vertices(GetInt(19)) = z - R / GetDouble(11)
        Wirevertices(GetInt(17)) = x + R / GetDouble(11)
        Wirevertices(GetInt(18)) = y + R / GetDouble(11)
        Wirevertices(GetInt(19)) = z - R / GetDouble(11)

        vertices(GetInt(20)) = x - R / GetDouble(11)
        vertices(GetInt(21)) = y + R / GetDouble(11)
        vertices(GetInt(22)) = z - R / GetDouble(11)
        Wirevertices(GetInt(20)) = x - R / GetDouble(11)
        Wirevertices(GetInt(21)) = y + R / GetDouble(11)
        Wirevertices(GetInt(22)) = z - R / GetDouble(11)

        vertices(GetInt(23)) = x - R / GetDouble(11)
        vertices(GetInt(24)) = y - R / GetDouble(11)
        vertices(GetInt(25)) = z + R / GetDouble(11)
        Wirevertices(GetInt(23)) = x - R / GetDouble(11)
        Wirevertices(GetInt(24)) = y - R / GetDouble(11)
        Wirevertices(GetInt(25)) = z + R / GetDouble(11)

        vertices(GetInt(26)) = x + R / GetDouble(11)
        vertices(GetInt(27)) = y - R / GetDouble(11)
        vertices(GetInt(28)) = z + R / GetDouble(11)
        Wirevertices(GetInt(26)) = x + R / GetDouble(11)
        Wirevertices(GetInt(27)) = y - R / GetDouble(11)
        Wirevertices(GetInt(28)) = z + R / GetDouble(11)


        vertices(GetInt(14)) = x + R / GetDouble(11)
        vertices(GetInt(66)) = y + R / GetDouble(11)
        vertices(GetInt(42)) = z + R / GetDouble(11)
        Wirevertices(GetInt(14)) = x + R / GetDouble(11)
        Wirevertices(GetInt(66)) = y + R / GetDouble(11)
        Wirevertices(GetInt(42)) = z + R / GetDouble(11)

        vertices(GetInt(67)) = x - R / GetDouble(11)
        vertices(GetInt(68)) = y + R / GetDouble(11)
        vertices(GetInt(69)) = z + R / GetDouble(11)
        Wirevertices(GetInt(67)) = x - R / GetDouble(11)
        Wirevertices(GetInt(68)) = y + R / GetDouble(11)
        Wirevertices(GetInt(69)) = z + R / GetDouble(11)


        Dim k As Integer = GetInt(1)
        Dim t As Integer = GetInt(1)
        Dim i As Integer = GetInt(1)
        Dim j As Double
        ' Do…Loop While runs the body once before testing, then repeats until i passes GetInt(18).
        ' Each pass writes SaddleBrown into colors, writes a clamped value plus GetSingle(0) into
        ' texcoords, and advances k, t and i by their GetInt steps.
        Do
            Dim Color As System.Drawing.Color = Drawing.Color.SaddleBrown
            colors(k) = Color.R / GetDouble(669)
            colors(k + GetInt(0)) = Color.G / GetDouble(669)
            colors(k + GetInt(3)) = Color.B / GetDouble(669)

            texcoords(t) = Math.Min(Math.Max(j, GetDouble(241)), GetDouble(478))
            texcoords(t + GetInt(0)) = GetSingle(0)
            k = k + GetInt(2)
            t = t + GetInt(3)
            i = i + GetInt(0)
        Loop While i <= GetInt(18)


        ' indices lists corner numbers for the surface draw, and Wireindices below lists edges as
        ' pairs of corner numbers.
        ReDim indices(GetInt(70) - 1)
        k = GetInt(1)
        indices(k) = GetInt(1)
        indices(k + GetInt(0)) = GetInt(0)
        indices(k + GetInt(3)) = GetInt(3)
        indices(k + GetInt(2)) = GetInt(2)
        indices(k + GetInt(15)) = GetInt(15)
        indices(k + GetInt(16)) = GetInt(16)
        indices(k + GetInt(17)) = GetInt(17)
        indices(k + GetInt(18)) = GetInt(18)
        indices(k + GetInt(19)) = GetInt(1)
        indices(k + GetInt(20)) = GetInt(0)
        indices(k + GetInt(21)) = GetInt(16)
        indices(k + GetInt(22)) = GetInt(15)
        indices(k + GetInt(23)) = GetInt(0)
        indices(k + GetInt(24)) = GetInt(3)
        indices(k + GetInt(25)) = GetInt(17)
        indices(k + GetInt(26)) = GetInt(16)
        indices(k + GetInt(27)) = GetInt(3)
        indices(k + GetInt(28)) = GetInt(2)
        indices(k + GetInt(14)) = GetInt(18)
        indices(k + GetInt(66)) = GetInt(17)
        indices(k + GetInt(42)) = GetInt(2)
        indices(k + GetInt(67)) = GetInt(1)
        indices(k + GetInt(68)) = GetInt(15)
        indices(k + GetInt(69)) = GetInt(18)


        ' Wirecolors is only sized here, so its entries keep ReDim's zero values.
        ReDim Wirecolors(GetInt(70) - 1)
        ReDim Wireindices(GetInt(70) - 1)
        k = GetInt(1)
        Wireindices(k) = GetInt(1)
        Wireindices(k + GetInt(0)) = GetInt(0)
        Wireindices(k + GetInt(3)) = GetInt(0)
        Wireindices(k + GetInt(2)) = GetInt(3)
        Wireindices(k + GetInt(15)) = GetInt(3)
        Wireindices(k + GetInt(16)) = GetInt(2)
        Wireindices(k + GetInt(17)) = GetInt(2)
        Wireindices(k + GetInt(18)) = GetInt(1)
        Wireindices(k + GetInt(19)) = GetInt(15)
        Wireindices(k + GetInt(20)) = GetInt(16)
        Wireindices(k + GetInt(21)) = GetInt(16)
        Wireindices(k + GetInt(22)) = GetInt(17)
        Wireindices(k + GetInt(23)) = GetInt(17)
        Wireindices(k + GetInt(24)) = GetInt(18)
        Wireindices(k + GetInt(25)) = GetInt(18)
        Wireindices(k + GetInt(26)) = GetInt(15)
        Wireindices(k + GetInt(27)) = GetInt(1)
        Wireindices(k + GetInt(28)) = GetInt(15)
        Wireindices(k + GetInt(14)) = GetInt(0)
        Wireindices(k + GetInt(66)) = GetInt(16)
        Wireindices(k + GetInt(42)) = GetInt(3)
        Wireindices(k + GetInt(67)) = GetInt(17)
        Wireindices(k + GetInt(68)) = GetInt(2)
        Wireindices(k + GetInt(69)) = GetInt(18)
    End Sub

    ''' <summary>
    ''' The filling matches createPolyLine, plus one more index pair after the pair loop, written at
    ''' the end of Wireindices from xp.Count and GetInt lookups. Only the wire arrays and
    ''' renderingStyle change.
    ''' </summary>
    Public Sub createPerimeter(ByRef xp() As Double, ByRef yp() As Double, ByRef zp() As Double, ByRef color As System.Drawing.Color)
        renderingStyle = GetInt(0)

        ReDim Wirevertices(GetInt(2) * xp.Count - GetInt(0))
        ReDim Wirecolors(GetInt(2) * xp.Count - GetInt(0))
        ReDim Wireindices(GetInt(3) * xp.Count - GetInt(0))

        For i = GetInt(1) To xp.Count - GetInt(0)
            Wirevertices(GetInt(2) * i + GetInt(1)) = xp(i)
            Wirevertices(GetInt(2) * i + GetInt(0)) = yp(i)
            Wirevertices(GetInt(2) * i + GetInt(3)) = zp(i)
        Next

        For i As Integer = GetInt(1) To xp.Count - GetInt(3)
            Wireindices(GetInt(3) * i + GetInt(1)) = i
            Wireindices(GetInt(3) * i + GetInt(0)) = i + GetInt(0)
        Next
        Wireindices(GetInt(3) * xp.Count - GetInt(3)) = xp.Count - GetInt(0)
        Wireindices(GetInt(3) * xp.Count - GetInt(0)) = GetInt(1)
        For i As Integer = GetInt(1) To xp.Count - GetInt(0)
            Wirecolors(GetInt(2) * i + GetInt(1)) = color.R / GetDouble(669)
            Wirecolors(GetInt(2) * i + GetInt(0)) = color.G / GetDouble(669)
            Wirecolors(GetInt(2) * i + GetInt(3)) = color.B / GetDouble(669)

        Next
    End Sub

    ''' <summary>
    ''' The surface is drawn from vertices, colors and indices as client-side arrays. The vertex and
    ''' color arrays are not enabled here, so the caller's GL client state decides whether they are
    ''' used. The method exits when indices was never set or was cleared by createPolyCircle, and a
    ''' renderingStyle matching neither branch draws nothing.
    ''' </summary>
    Public Sub drawGraphics()
        If IsNothing(indices) Then Exit Sub
        If renderingStyle = Quadrendering Then
            GL.VertexPointer(GetInt(2), VertexPointerType.Float, GetInt(1), vertices)
            GL.ColorPointer(GetInt(2), ColorPointerType.Float, GetInt(1), colors)

            ' The element count comes from the upper bound of indices plus a GetInt offset, and
            ' OpenGL reads that many vertex numbers as unsigned ints.
            GL.DrawElements(BeginMode.Quads, indices.GetUpperBound(GetInt(1)) + GetInt(0), DrawElementsType.UnsignedInt, indices)
        ElseIf renderingStyle = GetInt(0) Then
            GL.VertexPointer(GetInt(2), VertexPointerType.Float, GetInt(1), vertices)
            GL.ColorPointer(GetInt(2), ColorPointerType.Float, GetInt(1), colors)

            GL.DrawElements(BeginMode.Triangles, indices.GetUpperBound(GetInt(1)) + GetInt(0), DrawElementsType.UnsignedInt, indices)

        End If

    End Sub
    ''' <summary>
    ''' Normals are also passed for lighting. The vertex array is switched on for the draw and off
    ''' afterwards, so it is off on return even if the caller had it on.
    ''' </summary>
    Public Sub drawGraphicsLight()

        GL.EnableClientState(ArrayCap.VertexArray)
        If renderingStyle = Quadrendering Then
            GL.VertexPointer(GetInt(2), VertexPointerType.Float, GetInt(1), vertices)
            GL.ColorPointer(GetInt(2), ColorPointerType.Float, GetInt(1), colors)
            GL.NormalPointer(NormalPointerType.Float, GetInt(1), normals)
            GL.DrawElements(BeginMode.Quads, indices.GetUpperBound(GetInt(1)) + GetInt(0), DrawElementsType.UnsignedInt, indices)


        ElseIf renderingStyle = GetInt(0) Then
            GL.VertexPointer(GetInt(2), VertexPointerType.Float, GetInt(1), vertices)
            GL.ColorPointer(GetInt(2), ColorPointerType.Float, GetInt(1), colors)
            GL.NormalPointer(NormalPointerType.Float, GetInt(1), normals)
            GL.DrawElements(BeginMode.Triangles, indices.GetUpperBound(GetInt(1)) + GetInt(0), DrawElementsType.UnsignedInt, indices)

        End If
        GL.DisableClientState(ArrayCap.VertexArray)

    End Sub
    ''' <summary>
    ''' The draw is lit as in drawGraphicsLight, with every vertex given alpha a.
    ''' </summary>
    Public Sub drawGraphicsLightOpacity(ByVal a)

        GL.EnableClientState(ArrayCap.VertexArray)
        ' NewColors is rebuilt on every call. Each vertex's color channels are copied from colors,
        ' and an extra slot after them is set to a, with counter advancing by GetInt(15) per
        ' vertex. ColorPointer then reads GetInt(15) components per color instead of GetInt(2).
        Dim NewColors((colors.GetUpperBound(GetInt(1)) + GetInt(0)) * GetInt(15) / GetDouble(43) - GetDouble(9)) As Single
        Dim counter As Integer = GetInt(1)
        For i As Integer = GetInt(1) To (colors.GetUpperBound(GetInt(1)) + GetInt(0)) / GetDouble(43) - GetDouble(9)
            NewColors(counter) = colors(GetInt(2) * i)
            NewColors(counter + GetInt(0)) = colors(GetInt(2) * i + GetInt(0))
            NewColors(counter + GetInt(3)) = colors(GetInt(2) * i + GetInt(3))
            NewColors(counter + GetInt(2)) = a
            counter = counter + GetInt(15)
        Next

        If renderingStyle = Quadrendering Then
            GL.VertexPointer(GetInt(2), VertexPointerType.Float, GetInt(1), vertices)
            GL.ColorPointer(GetInt(15), ColorPointerType.Float, GetInt(1), NewColors)
            GL.NormalPointer(NormalPointerType.Float, GetInt(1), normals)
            GL.DrawElements(BeginMode.Quads, indices.GetUpperBound(GetInt(1)) + GetInt(0), DrawElementsType.UnsignedInt, indices)

        ElseIf renderingStyle = GetInt(0) Then
            GL.VertexPointer(GetInt(2), VertexPointerType.Float, GetInt(1), vertices)
            GL.ColorPointer(GetInt(15), ColorPointerType.Float, GetInt(1), NewColors)
            GL.NormalPointer(NormalPointerType.Float, GetInt(1), normals)
            GL.DrawElements(BeginMode.Triangles, indices.GetUpperBound(GetInt(1)) + GetInt(0), DrawElementsType.UnsignedInt, indices)

        End If
        GL.DisableClientState(ArrayCap.VertexArray)

    End Sub
    ''' <summary>
    ''' A PlotGraphicsType of 0 draws colored with alpha GetInt(0). The other branch draws textured
    ''' and enables the texture coordinate array only around that call, so it is off again
    ''' afterwards.
    ''' </summary>
    Public Sub drawgraphicsAuto()
        If PlotGraphicsType = 0 Then
            drawGraphicsOpacity(GetInt(0))

        ElseIf PlotGraphicsType = GetInt(0) Then
            GL.EnableClientState(ArrayCap.TextureCoordArray)
            drawGraphicsTexture(GetInt(0))
            GL.DisableClientState(ArrayCap.TextureCoordArray)
        End If
    End Sub
    ''' <summary>
    ''' The alpha widening matches drawGraphicsLightOpacity, with no normals and no client-state
    ''' changes. a is an Object and converts to Single when stored.
    ''' </summary>
    Public Sub drawGraphicsOpacity(Optional ByVal a As Object = 1) ' opaque unless an alpha is given
        If IsNothing(indices) Then Exit Sub
        Dim NewColors((colors.GetUpperBound(GetInt(1)) + GetInt(0)) * GetInt(15) / GetDouble(43) - GetDouble(9)) As Single
        Dim counter As Integer = GetInt(1)

        For i As Integer = GetInt(1) To (colors.GetUpperBound(GetInt(1)) + GetInt(0)) / GetDouble(43) - GetDouble(9)
            NewColors(counter) = colors(GetInt(2) * i)
            NewColors(counter + GetInt(0)) = colors(GetInt(2) * i + GetInt(0))
            NewColors(counter + GetInt(3)) = colors(GetInt(2) * i + GetInt(3))
            NewColors(counter + GetInt(2)) = a
            counter = counter + GetInt(15)
        Next

        If renderingStyle = Quadrendering Then
            GL.VertexPointer(GetInt(2), VertexPointerType.Float, GetInt(1), vertices)
            GL.ColorPointer(GetInt(15), ColorPointerType.Float, GetInt(1), NewColors)

            GL.DrawElements(BeginMode.Quads, indices.GetUpperBound(GetInt(1)) + GetInt(0), DrawElementsType.UnsignedInt, indices)
            Exit Sub


        ElseIf renderingStyle = GetInt(0) Then
            GL.VertexPointer(GetInt(2), VertexPointerType.Float, GetInt(1), vertices)
            GL.ColorPointer(GetInt(15), ColorPointerType.Float, GetInt(1), NewColors)

            GL.DrawElements(BeginMode.Triangles, indices.GetUpperBound(GetInt(1)) + GetInt(0), DrawElementsType.UnsignedInt, indices)

        End If

    End Sub
    ''' <summary>
    ''' 2D texturing is enabled and texture name GetInt(3) is bound only for this draw; texturing is
    ''' disabled afterwards, but the binding stays. texcoords is passed only when set, which among
    ''' these builders only createBox does; otherwise the texture coordinate pointer keeps whatever
    ''' was set before.
    ''' </summary>
    Public Sub drawGraphicsTexture(ByVal a)
        If IsNothing(indices) Then Exit Sub
        Dim NewColors((colors.GetUpperBound(GetInt(1)) + GetInt(0)) * GetInt(15) / GetDouble(43) - GetDouble(9)) As Single
        Dim counter As Integer = GetInt(1)

        For i As Integer = GetInt(1) To (colors.GetUpperBound(GetInt(1)) + GetInt(0)) / GetDouble(43) - GetDouble(9)
            NewColors(counter) = colors(GetInt(2) * i)
            NewColors(counter + GetInt(0)) = colors(GetInt(2) * i + GetInt(0))
            NewColors(counter + GetInt(3)) = colors(GetInt(2) * i + GetInt(3))
            NewColors(counter + GetInt(2)) = a
            counter = counter + GetInt(15)
        Next
        GL.Enable(EnableCap.Texture2D)
        GL.BindTexture(TextureTarget.Texture2D, GetInt(3))
        If renderingStyle = Quadrendering Then
            GL.VertexPointer(GetInt(2), VertexPointerType.Float, GetInt(1), vertices)
            GL.ColorPointer(GetInt(15), ColorPointerType.Float, GetInt(1), NewColors)
            If Not IsNothing(texcoords) Then
                GL.TexCoordPointer(GetInt(3), TexCoordPointerType.Float, GetInt(1), texcoords)
            End If
            GL.DrawElements(BeginMode.Quads, indices.GetUpperBound(GetInt(1)) + GetInt(0), DrawElementsType.UnsignedInt, indices)


        ElseIf renderingStyle = GetInt(0) Then
            GL.VertexPointer(GetInt(2), VertexPointerType.Float, GetInt(1), vertices)
            GL.ColorPointer(GetInt(15), ColorPointerType.Float, GetInt(1), NewColors)
            If Not IsNothing(texcoords) Then
                GL.TexCoordPointer(GetInt(3), TexCoordPointerType.Float, GetInt(1), texcoords)
            End If
            GL.DrawElements(BeginMode.Triangles, indices.GetUpperBound(GetInt(1)) + GetInt(0), DrawElementsType.UnsignedInt, indices)

        End If
        GL.Disable(EnableCap.Texture2D)
    End Sub
    ''' <summary>
    ''' The wire is drawn with Wireindices and Wirecolors against a copy of the surface vertices.
    ''' Each copied vertex moves toward the camera by the fraction GetDouble(240) of its distance,
    ''' so a vertex at x = 10 with camera.x = 110 lands at 10 + 100·GetDouble(240). Wire numbering
    ''' must therefore match the surface vertices, as it does for setMNQfaces and createPolyCircle.
    ''' camera is late bound and needs x, y and z members.
    ''' </summary>
    Public Sub drawWire(ByVal camera)
        If IsNothing(Wireindices) Then Exit Sub
        Dim A(vertices.GetUpperBound(GetInt(1))) As Single
        For i As Integer = GetInt(1) To ((vertices.GetUpperBound(GetInt(1)) + GetInt(0)) / GetDouble(43) - GetDouble(9))
            A(GetInt(2) * i) = vertices(GetInt(2) * i) + GetDouble(240) * (camera.x - vertices(GetInt(2) * i))
            A(GetInt(2) * i + GetInt(0)) = vertices(GetInt(2) * i + GetInt(0)) + GetDouble(240) * (camera.y - vertices(GetInt(2) * i + GetInt(0)))
            A(GetInt(2) * i + GetInt(3)) = vertices(GetInt(2) * i + GetInt(3)) + GetDouble(240) * (camera.z - vertices(GetInt(2) * i + GetInt(3)))
        Next

        GL.VertexPointer(GetInt(2), VertexPointerType.Float, GetInt(1), A)
        GL.ColorPointer(GetInt(2), ColorPointerType.Float, GetInt(1), Wirecolors)

        GL.DrawElements(BeginMode.Lines, Wireindices.GetUpperBound(GetInt(1)) + GetInt(0), DrawElementsType.UnsignedInt, Wireindices)

    End Sub
    ''' <summary>
    ''' The wire is drawn from its own Wirevertices, unshifted, so it also serves builders that set
    ''' no surface vertices, such as createArrow, createArcMoment, createPolyLine and
    ''' createPerimeter.
    ''' </summary>
    Public Sub drawWire()
        If IsNothing(Wireindices) Then Exit Sub
        GL.VertexPointer(GetInt(2), VertexPointerType.Float, GetInt(1), Wirevertices)
        GL.ColorPointer(GetInt(2), ColorPointerType.Float, GetInt(1), Wirecolors)

        GL.DrawElements(BeginMode.Lines, Wireindices.GetUpperBound(GetInt(1)) + GetInt(0), DrawElementsType.UnsignedInt, Wireindices)

    End Sub
    ''' <summary>
    ''' The draw matches drawWire(), with every wire color given alpha a in a NewColors array
    ''' rebuilt as in drawGraphicsLightOpacity.
    ''' </summary>
    Public Sub drawWireOpacity(ByVal a)
        If IsNothing(Wireindices) Then Exit Sub
        Dim NewColors((Wirecolors.GetUpperBound(GetInt(1)) + GetInt(0)) * GetInt(15) / GetDouble(43) - GetDouble(9)) As Single
        Dim counter As Integer = GetInt(1)

        For i As Integer = GetInt(1) To (Wirecolors.GetUpperBound(GetInt(1)) + GetInt(0)) / GetDouble(43) - GetDouble(9)
            NewColors(counter) = Wirecolors(GetInt(2) * i)
            NewColors(counter + GetInt(0)) = Wirecolors(GetInt(2) * i + GetInt(0))
            NewColors(counter + GetInt(3)) = Wirecolors(GetInt(2) * i + GetInt(3))
            NewColors(counter + GetInt(2)) = a
            counter = counter + GetInt(15)
        Next

        GL.VertexPointer(GetInt(2), VertexPointerType.Float, GetInt(1), Wirevertices)
        GL.ColorPointer(GetInt(15), ColorPointerType.Float, GetInt(1), NewColors)

        GL.DrawElements(BeginMode.Lines, Wireindices.GetUpperBound(GetInt(1)) + GetInt(0), DrawElementsType.UnsignedInt, Wireindices)
    End Sub
    ''' <summary>
    ''' The point (x, y, z) is rotated in place about the centre (xc, yc, zc): about z by thetaz,
    ''' then about x by thetax, then about y by thetay. Rotations do not commute, so changing this
    ''' order moves the result, and an angle equal to GetDouble(8) is skipped. For example, (1, 0,
    ''' 0) about the origin with thetaz = π/2 and the other angles zero becomes about (0, 1, 0).
    ''' thetay and thetaz are ByRef but only read.
    ''' </summary>
    Public Sub rotatePoint(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByVal xc As Double, ByVal yc As Double, ByVal zc As Double, ByVal thetax As Double, ByRef thetay As Double, ByRef thetaz As Double)

        x = x - xc
        y = y - yc
        z = z - zc
        ' newx, newy and newz are Single, so every rotated coordinate is rounded to single
        ' precision before it is written back to the Double arguments.
        Dim newx, newy, newz As Single
        If thetaz <> GetDouble(8) Then
            newx = x * Math.Cos(thetaz) - y * Math.Sin(thetaz)
            newy = x * Math.Sin(thetaz) + y * Math.Cos(thetaz)
            x = newx
            y = newy
        End If

        If thetax <> GetDouble(8) Then
            newy = y * Math.Cos(thetax) - z * Math.Sin(thetax)
            newz = y * Math.Sin(thetax) + z * Math.Cos(thetax)
            z = newz
            y = newy
        End If


        If thetay <> GetDouble(8) Then
            newz = z * Math.Cos(thetay) - x * Math.Sin(thetay)
            newx = z * Math.Sin(thetay) + x * Math.Cos(thetay)
            x = newx
            z = newz
        End If


        x = x + xc
        y = y + yc
        z = z + zc
    End Sub
End Class
