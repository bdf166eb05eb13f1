' Builds a 3D mesh for a straight I-shaped beam element between two endpoints. The mesh has vertex
' positions, per-vertex colors, normals, face indices and wire-line indices, all packed into one
' GraphicsObjectInt. FunDraw sizes the buffers and derives a local axis frame from the endpoints
' with calcLocalCoordinates. It then calls calcSection3D once for the start section and once for
' the end section. Each call places the profile at its end, writes into the buffers at shared
' running cursors and advances them, so the second call's indices can point back at the first
' section's vertices by a fixed offset.
Imports DeepEx
Partial Public Class Gr3D_Ibeam
    Inherits Graphics3DbeamSection

    ''' <summary>
    ''' Section dimensions read by SectionVerticesHS to build the profile outline, plus an in-plane
    ''' angle that SectionVerticesHS passes to rotatePoint as its thetaz argument before the profile
    ''' is placed in space.
    ''' </summary>
    Dim Bf, Hw, tf, tw, angle As Double

    ''' <summary>
    ''' Every parameter is ByRef but is only read, so the caller's variables are never changed;
    ''' colorS is the color that createGraphics gives to both ends.
    ''' </summary>
    Public Sub New(ByRef Bf As Double, ByRef Hw As Double, ByRef tf As Double, ByRef tw As Double, ByRef angle As Double, ByRef colorS As Color)
        Me.Bf = Bf
        Me.Hw = Hw
        Me.tf = tf
        Me.tw = tw
        Me.angle = angle
        Me.colorS = colorS
    End Sub

    ''' <summary>
    ''' Produces the mesh with the stored colorS for both the start and the end section, so every
    ''' vertex gets the same color.
    ''' </summary>
    Overrides Function createGraphics(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double) As Object
        Return FunDraw(colorS, colorS, x1, y1, z1, x2, y2, z2, NumericConstants.GetDouble(8))
    End Function
    ''' <summary>
    ''' Same as createGraphics, except that color1 colors the start section and color2 the end
    ''' section.
    ''' </summary>
    Overrides Function createGraphicsColor(ByRef color1 As Color, ByRef color2 As Color, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double) As Object
        Return FunDraw(color1, color2, x1, y1, z1, x2, y2, z2, NumericConstants.GetDouble(8))
    End Function

    ''' <summary>
    ''' Orchestrates one element: allocate buffers, compute the local frame, then emit the start
    ''' section followed by the end section. The order matters, because the end section's indices
    ''' refer back to vertices written by the start call.
    ''' </summary>
    Function FunDraw(ByRef color1 As Color, ByRef color2 As Color, ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef wireoffset As Double) As Object
        Dim graphics As GraphicsObjectInt = New GraphicsObjectInt
        ' nvertex multiplies the per-profile counts in every buffer size below, so it sets how
        ' many profiles' worth of space is reserved.
        Dim nvertex As Integer = NumericConstants.GetInt(3)
        Dim vertexesPerProfileHiQ As Integer = NumericConstants.GetInt(908)
        Dim vertexesPerProfileLowQ As Integer = NumericConstants.GetInt(23)
        Dim indexesPerProfileLowQ As Integer = NumericConstants.GetInt(174)
        Dim vertexesPerProfileWire As Integer = NumericConstants.GetInt(70)
        Dim indexesPerProfileWire As Integer = NumericConstants.GetInt(70)
        ' The "- GetInt(0) + GetInt(0)" terms cancel each other, so each float buffer holds
        ' nvertex * vertexesPerProfileHiQ entries (upper bound one less). vertices, Wirevertices,
        ' colors and normals share this length, so the same vertexid cursor can index all of them.
        ReDim graphics.vertices(nvertex * vertexesPerProfileHiQ - NumericConstants.GetInt(0) + NumericConstants.GetInt(0) - 1)
        ReDim graphics.Wirevertices(nvertex * vertexesPerProfileHiQ - NumericConstants.GetInt(0) + NumericConstants.GetInt(0) - 1)
        ReDim graphics.colors(nvertex * vertexesPerProfileHiQ - NumericConstants.GetInt(0) + NumericConstants.GetInt(0) - 1)
        ReDim graphics.normals(nvertex * vertexesPerProfileHiQ - NumericConstants.GetInt(0) + NumericConstants.GetInt(0) - 1)
        ReDim graphics.indices(nvertex * vertexesPerProfileLowQ + (nvertex - NumericConstants.GetInt(0)) * indexesPerProfileLowQ - NumericConstants.GetInt(0) + NumericConstants.GetInt(0) - 1)
        ReDim graphics.Wirecolors(nvertex * vertexesPerProfileHiQ - NumericConstants.GetInt(0) + NumericConstants.GetInt(0) - 1)
        ReDim graphics.Wireindices(nvertex * vertexesPerProfileWire + (nvertex - NumericConstants.GetInt(0)) * indexesPerProfileWire - NumericConstants.GetInt(0) + NumericConstants.GetInt(0) - 1)
        ' Running cursors that calcSection3D receives ByRef and advances after each section; they
        ' must be shared between both calls so the two sections do not overwrite each other.
        Dim vertexId As Integer = NumericConstants.GetInt(1)
        Dim indexId As Integer = NumericConstants.GetInt(1)
        Dim wireIndexId As Integer = NumericConstants.GetInt(1)
        ' These angles are never assigned here, so they reach calcSection3D as the Double default
        ' of zero. They are passed in the order x, z, y, while calcSection3D declares them as x,
        ' y, z.
        Dim thetax, thetaz, thetay As Double
        Dim xlocal(NumericConstants.GetInt(2) - 1) As Double
        Dim ylocal(NumericConstants.GetInt(2) - 1) As Double
        Dim zlocal(NumericConstants.GetInt(2) - 1) As Double
        'Calc local axes
        calcLocalCoordinates(xlocal, ylocal, zlocal, x1, y1, z1, x2, y2, z2)
        'calc section 3D
        Dim nsecStart(NumericConstants.GetInt(2) - 1) As Single
        ' nsecStart points from the end point back to the start point, away from the beam, and is
        ' used as the normal of the start cap. Slots GetInt(1), GetInt(0) and GetInt(3) serve as
        ' the x, y and z components throughout this class. The Double differences are narrowed to
        ' Single on assignment.
        nsecStart(NumericConstants.GetInt(1)) = x1 - x2
        nsecStart(NumericConstants.GetInt(0)) = y1 - y2
        nsecStart(NumericConstants.GetInt(3)) = z1 - z2
        ' The start section gets color1 and one connect-flag value; the end call passes the other
        ' flag value. Only the call whose flag is True adds the faces and lines joining it to the
        ' section written before it.
        calcSection3D(graphics, x1, y1, z1, NumericConstants.GetInt(1), xlocal, ylocal, zlocal, thetax, thetaz, thetay, wireoffset, color1, vertexId, indexId, wireIndexId, nsecStart)
        Dim nsecEnd(NumericConstants.GetInt(2) - 1) As Single
        ' nsecEnd is the exact opposite of nsecStart, so the end cap's normal points past the end
        ' point, away from the beam.
        nsecEnd(NumericConstants.GetInt(1)) = x2 - x1
        nsecEnd(NumericConstants.GetInt(0)) = y2 - y1
        nsecEnd(NumericConstants.GetInt(3)) = z2 - z1
        ' Runs after the start section has advanced vertexId, indexId and wireIndexId, so this
        ' section lands directly after it in every buffer.
        calcSection3D(graphics, x2, y2, z2, NumericConstants.GetInt(0), xlocal, ylocal, zlocal, thetax, thetaz, thetay, wireoffset, color2, vertexId, indexId, wireIndexId, nsecEnd)
        Return graphics
    End Function

    ''' <summary>
    ''' Builds an orthonormal frame: zlocal along the element, ylocal perpendicular to it, and
    ''' xlocal completing the set. SectionVerticesHS uses these three vectors as columns to place
    ''' profile coordinates into global space.
    ''' </summary>
    Sub calcLocalCoordinates(ByRef xlocal() As Double, ByRef ylocal() As Double, ByRef zlocal() As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double)
        ' lenElem is the Euclidean length of the element, taken from the three coordinate
        ' differences. Coincident endpoints make it zero, and the Double divisions below then
        ' yield NaN or Infinity rather than throwing.
        Dim lenElem As Double = Math.Sqrt(Math.Pow(x2 - x1, NumericConstants.GetDouble(11)) + Math.Pow(y2 - y1, NumericConstants.GetDouble(11)) + Math.Pow(z2 - z1, NumericConstants.GetDouble(11)))
        ' zlocal is ByRef, so assigning a new array replaces the caller's array reference. The
        ' caller therefore sees the new unit direction, not its original array.
        zlocal = New Double(NumericConstants.GetInt(2) - 1) {}
        zlocal(NumericConstants.GetInt(1)) = (x2 - x1) / lenElem
        zlocal(NumericConstants.GetInt(0)) = (y2 - y1) / lenElem
        zlocal(NumericConstants.GetInt(3)) = (z2 - z1) / lenElem
        Dim hlp(NumericConstants.GetInt(2) - 1) As Double
        ' hlp is the reference direction used to derive ylocal. It starts with only the z slot
        ' set.
        hlp(NumericConstants.GetInt(3)) = NumericConstants.GetDouble(9)
        ' The exact-equality test catches an element lying along hlp's own direction, whose
        ' projection step would otherwise leave ylocal at zero length. In that case hlp is
        ' replaced by a vector set only in its x slot. Elements that are only nearly parallel are
        ' not caught by this test.
        If zlocal(NumericConstants.GetInt(1)) = NumericConstants.GetDouble(8) And zlocal(NumericConstants.GetInt(0)) = NumericConstants.GetDouble(8) And (zlocal(NumericConstants.GetInt(3)) = NumericConstants.GetDouble(9) Or zlocal(NumericConstants.GetInt(3)) = NumericConstants.GetDouble(3)) Then
            hlp = New Double(NumericConstants.GetInt(2) - 1) {}
            hlp(NumericConstants.GetInt(1)) = NumericConstants.GetDouble(3)
        End If
        ' Subtracts from hlp its component along zlocal (hlp minus zlocal times the dot product of
        ' hlp and zlocal), leaving a vector perpendicular to the element. Each of the three lines
        ' recomputes the same dot product from unchanged inputs.
        ylocal(NumericConstants.GetInt(1)) = hlp(NumericConstants.GetInt(1)) - zlocal(NumericConstants.GetInt(1)) * VectorMath.dotproduct3D(hlp, zlocal)
        ylocal(NumericConstants.GetInt(0)) = hlp(NumericConstants.GetInt(0)) - zlocal(NumericConstants.GetInt(0)) * VectorMath.dotproduct3D(hlp, zlocal)
        ylocal(NumericConstants.GetInt(3)) = hlp(NumericConstants.GetInt(3)) - zlocal(NumericConstants.GetInt(3)) * VectorMath.dotproduct3D(hlp, zlocal)
        ' lenY is the length of the projected vector; dividing by it makes ylocal a unit vector.
        ' It is zero only when hlp was parallel to zlocal, which the check above is meant to
        ' avoid.
        Dim lenY As Double = Math.Sqrt(Math.Pow(ylocal(NumericConstants.GetInt(1)), NumericConstants.GetDouble(11)) + Math.Pow(ylocal(NumericConstants.GetInt(0)), NumericConstants.GetDouble(11)) + Math.Pow(ylocal(NumericConstants.GetInt(3)), NumericConstants.GetDouble(11)))
        ylocal(NumericConstants.GetInt(1)) /= lenY
        ylocal(NumericConstants.GetInt(0)) /= lenY
        ylocal(NumericConstants.GetInt(3)) /= lenY
        ' xlocal is the cross product of ylocal and zlocal, so it is perpendicular to both.
        ' Because xlocal is ByRef, the caller's array reference is replaced as with zlocal.
        xlocal = VectorMath.crossproduct3D(ylocal, zlocal)
    End Sub
    ''' <summary>
    ''' Emits one profile at (xc, yc, zc). It writes positions, colors and normals at the vertexid
    ''' cursor, face indices at indexid and wire indices at wireindexid, then advances all three
    ''' cursors past what it wrote. The next call therefore appends rather than overwrites.
    ''' </summary>
    Sub calcSection3D(ByVal graphics As GraphicsObjectInt, ByVal xc As Double, ByVal yc As Double, ByVal zc As Double, ByVal connectWithPrevious As Boolean, ByVal lcx() As Double, ByVal lcy() As Double, ByVal lcz() As Double, ByVal thetax As Double, ByVal thetay As Double, ByVal thetaz As Double, ByVal wireOffset As Double, ByVal color As Color, ByRef vertexid As Integer, ByRef indexid As Integer, ByRef wireindexid As Integer, ByRef nsec() As Single)
        ' nsec is normalized in place, so the caller's array ends up holding the unit cap normal.
        normalizeVector(nsec)
        ' sect holds the profile already placed in global space. SectionNormalsHS needs these
        ' placed positions, because it derives the side normals from differences between them.
        Dim sect() As Single = SectionVerticesHS(xc, yc, zc, lcx, lcy, lcz, thetax, thetay, thetaz)
        Dim pcolor() As Single = SectionColorsHS(color)
        Dim pnor() As Single = SectionNormalsHS(sect, nsec)
        ' Positions, colors and normals share one index range, so element i of each belongs to the
        ' same vertex component. The wire buffer gets the same positions as the solid mesh.
        For i = NumericConstants.GetInt(1) To sect.GetUpperBound(NumericConstants.GetInt(1))
            graphics.vertices(vertexid + i) = sect(i)
            graphics.Wirevertices(vertexid + i) = sect(i)
            graphics.colors(vertexid + i) = pcolor(i)
            graphics.normals(vertexid + i) = pnor(i)
        Next
        ' The float cursor is divided by the same divisor SectionVerticesHS uses to count points,
        ' turning it into the vertex number that the index arrays are built from. The Double
        ' result is converted implicitly to Integer, which rounds half to even.
        Dim idx() As Integer = SectionIndicesHS(vertexid / NumericConstants.GetDouble(43), connectWithPrevious)
        For i = NumericConstants.GetInt(1) To idx.GetUpperBound(NumericConstants.GetInt(1))
            graphics.indices(indexid + i) = idx(i)
        Next
        ' Wire indices use the same base vertex number, so wire lines and faces name the same
        ' vertices.
        Dim idw() As Integer = WireIndicesHS(vertexid / NumericConstants.GetDouble(43), connectWithPrevious)
        For i = NumericConstants.GetInt(1) To idw.GetUpperBound(NumericConstants.GetInt(1))
            graphics.Wireindices(wireindexid + i) = idw(i)
        Next
        ' Each cursor moves forward by its array's upper bound plus GetInt(0), so the second
        ' section's data starts right after the first section's data in every buffer.
        vertexid = vertexid + sect.GetUpperBound(NumericConstants.GetInt(1)) + NumericConstants.GetInt(0)
        indexid = indexid + idx.GetUpperBound(NumericConstants.GetInt(1)) + NumericConstants.GetInt(0)
        wireindexid = wireindexid + idw.GetUpperBound(NumericConstants.GetInt(1)) + NumericConstants.GetInt(0)
    End Sub

    ''' <summary>
    ''' Derives two angles from an element's direction vector. V1 is the direction with its x slot
    ''' left at zero; thetaz is the angle between V1 and the full direction V2, and thetax is the
    ''' angle between V1 and a fixed reference axis.
    ''' </summary>
    Sub CalculateThetaCoord(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef thetax As Double, ByRef thetaz As Double, ByRef thetay As Double)
        ' When y and z do not change, V1 would have zero length and the later divisions would
        ' fail. This branch sets thetay and thetaz directly, choosing thetay by whether x
        ' increases, and returns without assigning thetax.
        If y2 = y1 And z2 = z1 Then
            If x2 > x1 Then
                thetay = NumericConstants.GetDouble(12)
                thetaz = NumericConstants.GetDouble(12)
            Else
                thetay = NumericConstants.GetDouble(84)
                thetaz = NumericConstants.GetDouble(12)
            End If
            Exit Sub
        End If
        ' Only the y and z slots are set, so V1's x slot keeps its default zero value; V1 is the
        ' direction with its x part removed.
        Dim V1(NumericConstants.GetInt(2) - 1) As Double
        V1(NumericConstants.GetInt(0)) = y2 - y1
        V1(NumericConstants.GetInt(3)) = z2 - z1
        ' constXaxes is the fixed reference for thetax, set only in its z slot. lenConst below is
        ' taken to be its length rather than computed from it.
        Dim constXaxes(NumericConstants.GetInt(2) - 1) As Double
        constXaxes(NumericConstants.GetInt(3)) = NumericConstants.GetDouble(9)
        Dim V2(NumericConstants.GetInt(2) - 1) As Double
        V2(NumericConstants.GetInt(1)) = x2 - x1
        V2(NumericConstants.GetInt(0)) = y2 - y1
        V2(NumericConstants.GetInt(3)) = z2 - z1

        Dim lenV1 As Double = Math.Sqrt(Math.Pow(V1(NumericConstants.GetInt(1)), NumericConstants.GetDouble(11)) + Math.Pow(V1(NumericConstants.GetInt(0)), NumericConstants.GetDouble(11)) + Math.Pow(V1(NumericConstants.GetInt(3)), NumericConstants.GetDouble(11)))
        Dim lenConst As Double = NumericConstants.GetDouble(9)
        Dim lenV2 As Double = Math.Sqrt(Math.Pow(V2(NumericConstants.GetInt(1)), NumericConstants.GetDouble(11)) + Math.Pow(V2(NumericConstants.GetInt(0)), NumericConstants.GetDouble(11)) + Math.Pow(V2(NumericConstants.GetInt(3)), NumericConstants.GetDouble(11)))
        ' The cosine formula: the dot product of V1 and V2 divided by the product of their
        ' lengths.
        Dim costhetaz As Double = (V1(NumericConstants.GetInt(1)) * V2(NumericConstants.GetInt(1)) + V1(NumericConstants.GetInt(0)) * V2(NumericConstants.GetInt(0)) + V1(NumericConstants.GetInt(3)) * V2(NumericConstants.GetInt(3))) / (lenV1 * lenV2)
        ' Rounding can push the cosine slightly past the range -1 to 1, in which case Math.Acos
        ' returns NaN.
        thetaz = Math.Acos(costhetaz)

        ' The same cosine formula, between V1 and constXaxes. The result measures how the
        ' projected direction turns about the x axis.
        Dim costhetax As Double = (V1(NumericConstants.GetInt(1)) * constXaxes(NumericConstants.GetInt(1)) + V1(NumericConstants.GetInt(0)) * constXaxes(NumericConstants.GetInt(0)) + V1(NumericConstants.GetInt(3)) * constXaxes(NumericConstants.GetInt(3))) / (lenV1 * lenConst)
        thetax = Math.Acos(costhetax)
    End Sub

    ''' <summary>
    ''' Returns one section in global coordinates, in three passes: first rotate the flat profile in
    ''' its own plane by angle, then map it through the local frame to the center, then rotate the
    ''' result about the center by the theta arguments. The parameters are Object, so the arithmetic
    ''' and array access below are late-bound.
    ''' </summary>
    Function SectionVerticesHS(ByVal xc As Object, ByVal yc As Object, ByVal zc As Object, ByVal xl As Object, ByVal yl As Object, ByVal zl As Object, Optional ByVal thetax As Object = 0, Optional ByVal thetay As Object = 0, Optional ByVal thetaz As Object = 0) As Object

        ' Profile coordinates are written into a fixed-size Single array; slots that are not
        ' assigned keep the value zero. Each assigned value comes from Bf, Hw, tf or tw combined
        ' with a shared divisor. The ±Bf terms give the flange edges, the ±tw terms the web faces,
        ' and tf combined with Hw gives the inner faces of the flanges.
        Dim verticesDATA(NumericConstants.GetInt(908) - 1) As Single
        ' The outline goes around the I-shape starting at a bottom flange corner. Several corner
        ' values are written again further down, so one corner position can appear as more than
        ' one vertex; SectionNormalsHS gives these copies different normals.
        verticesDATA(NumericConstants.GetInt(1)) = -Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(0)) = -Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(2)) = Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(15)) = -Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(17)) = Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(18)) = tf - Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(20)) = tw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(21)) = tf - Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(23)) = tw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(24)) = -tf + Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(26)) = Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(27)) = -tf + Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(14)) = Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(66)) = Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(67)) = -Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(68)) = Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(70)) = -Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(71)) = -tf + Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(73)) = -tw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(74)) = -tf + Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(76)) = -tw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(43)) = tf - Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(78)) = -Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(79)) = tf - Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(81)) = -Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(82)) = -Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(257)) = Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(37)) = -Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(172)) = Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(258)) = -Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(260)) = Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(173)) = tf - Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(174)) = Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(262)) = tf - Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(263)) = tw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(306)) = tf - Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(301)) = tw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(293)) = tf - Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(298)) = tw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(296)) = -tf + Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(290)) = tw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(342)) = -tf + Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(286)) = Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(291)) = -tf + Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(321)) = Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(292)) = -tf + Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(312)) = Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(295)) = Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(331)) = Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(285)) = Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(379)) = -Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(376)) = Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(1086)) = -Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(405)) = Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(297)) = -Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(458)) = -tf + Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(410)) = -Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(350)) = -tf + Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(359)) = -tw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(305)) = -tf + Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(362)) = -tw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(448)) = -tf + Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(1089)) = -tw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(1088)) = tf - Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(843)) = -tw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(374)) = tf - Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(33)) = -Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(45)) = tf - Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(310)) = -Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(871)) = tf - Hw / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(1082)) = -Bf / NumericConstants.GetDouble(11)
        verticesDATA(NumericConstants.GetInt(892)) = -Hw / NumericConstants.GetDouble(11)
        ' The output array is sized from the input's upper bound, so the placed section has about
        ' as many slots as the profile array.
        Dim VerticesRotateDATA(verticesDATA.GetUpperBound(NumericConstants.GetInt(1)) + NumericConstants.GetInt(0) - 1) As Single
        ' In-plane rotation of the flat profile: the same value is passed for the center and for
        ' the thetax and thetay slots, and angle goes in the thetaz slot. rotatePoint skips any
        ' stage whose angle equals GetInt(1), so only the z-axis stage can act here, and only when
        ' angle differs from that value.
        For i As Integer = NumericConstants.GetInt(0) To verticesDATA.GetUpperBound(NumericConstants.GetInt(1)) / NumericConstants.GetDouble(43)
            rotatePoint(verticesDATA(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0))), verticesDATA(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(0)), verticesDATA(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(3)), NumericConstants.GetInt(1), NumericConstants.GetInt(1), NumericConstants.GetInt(1), NumericConstants.GetInt(1), NumericConstants.GetInt(1), angle)
        Next
        ' Maps each profile point (u, v, w) to u·xl + v·yl + w·zl + center, one line per global
        ' axis. For example, with xl, yl and zl equal to the unit x, y and z axes and center (10,
        ' 0, 0), the point (2, 3, 0) lands at (12, 3, 0). The results go into VerticesRotateDATA,
        ' so the in-place rotations of the first loop are what this loop reads.
        For i As Integer = NumericConstants.GetInt(1) To VerticesRotateDATA.GetUpperBound(NumericConstants.GetInt(1)) / NumericConstants.GetDouble(43) - NumericConstants.GetDouble(9)
            VerticesRotateDATA(NumericConstants.GetInt(2) * i + NumericConstants.GetInt(1)) = verticesDATA(NumericConstants.GetInt(2) * i + NumericConstants.GetInt(1)) * xl(NumericConstants.GetInt(1)) + verticesDATA(NumericConstants.GetInt(2) * i + NumericConstants.GetInt(0)) * yl(NumericConstants.GetInt(1)) + verticesDATA(NumericConstants.GetInt(2) * i + NumericConstants.GetInt(3)) * zl(NumericConstants.GetInt(1)) + xc
            VerticesRotateDATA(NumericConstants.GetInt(2) * i + NumericConstants.GetInt(0)) = verticesDATA(NumericConstants.GetInt(2) * i + NumericConstants.GetInt(1)) * xl(NumericConstants.GetInt(0)) + verticesDATA(NumericConstants.GetInt(2) * i + NumericConstants.GetInt(0)) * yl(NumericConstants.GetInt(0)) + verticesDATA(NumericConstants.GetInt(2) * i + NumericConstants.GetInt(3)) * zl(NumericConstants.GetInt(0)) + yc
            VerticesRotateDATA(NumericConstants.GetInt(2) * i + NumericConstants.GetInt(3)) = verticesDATA(NumericConstants.GetInt(2) * i + NumericConstants.GetInt(1)) * xl(NumericConstants.GetInt(3)) + verticesDATA(NumericConstants.GetInt(2) * i + NumericConstants.GetInt(0)) * yl(NumericConstants.GetInt(3)) + verticesDATA(NumericConstants.GetInt(2) * i + NumericConstants.GetInt(3)) * zl(NumericConstants.GetInt(3)) + zc
        Next
        ' A final rotation about the section's own center (xc, yc, zc). FunDraw passes thetas it
        ' never sets, so their zero values decide whether these stages run.
        For i As Integer = NumericConstants.GetInt(0) To VerticesRotateDATA.GetUpperBound(NumericConstants.GetInt(1)) / NumericConstants.GetDouble(43)
            rotatePoint(VerticesRotateDATA(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0))), VerticesRotateDATA(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(0)), VerticesRotateDATA(NumericConstants.GetInt(2) * (i - NumericConstants.GetInt(0)) + NumericConstants.GetInt(3)), xc, yc, zc, thetax, thetay, thetaz)
        Next
        Return VerticesRotateDATA
    End Function

    ''' <summary>
    ''' Gives every point of the section the same color. Each iteration writes the R, G and B bytes
    ''' divided by a shared divisor into the color array; no alpha is written.
    ''' </summary>
    Function SectionColorsHS(ByVal color As Color) As Object
        Dim colorDATA(NumericConstants.GetInt(908) - 1) As Single
        For i As Integer = NumericConstants.GetInt(0) To NumericConstants.GetInt(81)
            ' color.R is a Byte, so the division yields a Double, which is then narrowed to
            ' Single. Every section therefore has a single uniform color, and the two ends of a
            ' beam differ only when createGraphicsColor gets two different colors.
            colorDATA(NumericConstants.GetInt(2) * i - NumericConstants.GetInt(2)) = color.R / NumericConstants.GetDouble(669)
            colorDATA(NumericConstants.GetInt(2) * i - NumericConstants.GetInt(3)) = color.G / NumericConstants.GetDouble(669)
            colorDATA(NumericConstants.GetInt(2) * i - NumericConstants.GetInt(0)) = color.B / NumericConstants.GetDouble(669)
        Next
        Return colorDATA
    End Function
    ''' <summary>
    ''' Builds per-vertex normals. End-cap vertices take the unit cap normal nsec, and the side
    ''' vertices take one of four unit directions derived from edges of the placed profile. Because
    ''' vert is already in global coordinates, all normals follow the beam's orientation without
    ''' further rotation.
    ''' </summary>
    Function SectionNormalsHS(ByRef vert() As Single, ByRef nsec() As Single) As Object
        Dim nl(NumericConstants.GetInt(2) - 1) As Single
        ' nl is the difference between two profile vertices, one edge direction of the placed
        ' outline.
        nl(NumericConstants.GetInt(1)) = vert(NumericConstants.GetInt(17)) - vert(NumericConstants.GetInt(2))
        nl(NumericConstants.GetInt(0)) = vert(NumericConstants.GetInt(18)) - vert(NumericConstants.GetInt(15))
        nl(NumericConstants.GetInt(3)) = vert(NumericConstants.GetInt(19)) - vert(NumericConstants.GetInt(16))
        Dim nr(NumericConstants.GetInt(2) - 1) As Single
        ' nr is exactly opposite nl, so the faces on the two opposite sides of the profile get
        ' mirrored normals.
        nr(NumericConstants.GetInt(1)) = -nl(NumericConstants.GetInt(1))
        nr(NumericConstants.GetInt(0)) = -nl(NumericConstants.GetInt(0))
        nr(NumericConstants.GetInt(3)) = -nl(NumericConstants.GetInt(3))
        Dim nt(NumericConstants.GetInt(2) - 1) As Single
        ' nt comes from a second vertex pair, giving the other in-plane edge direction; nf below
        ' is its opposite.
        nt(NumericConstants.GetInt(1)) = vert(NumericConstants.GetInt(1)) - vert(NumericConstants.GetInt(2))
        nt(NumericConstants.GetInt(0)) = vert(NumericConstants.GetInt(0)) - vert(NumericConstants.GetInt(15))
        nt(NumericConstants.GetInt(3)) = vert(NumericConstants.GetInt(3)) - vert(NumericConstants.GetInt(16))
        Dim nf(NumericConstants.GetInt(2) - 1) As Single
        nf(NumericConstants.GetInt(1)) = -nt(NumericConstants.GetInt(1))
        nf(NumericConstants.GetInt(0)) = -nt(NumericConstants.GetInt(0))
        nf(NumericConstants.GetInt(3)) = -nt(NumericConstants.GetInt(3))
        ' All four side directions are scaled to unit length. A zero-length edge would leave NaN
        ' components.
        normalizeVector(nl)
        normalizeVector(nr)
        normalizeVector(nt)
        normalizeVector(nf)
        ' Slots that are not assigned remain zero, so any vertex not listed below gets a zero
        ' normal.
        Dim normals(NumericConstants.GetInt(908) - 1) As Single
        ' The leading vertices make up the cap, and all of them get the same nsec normal so the
        ' end face shades flat.
        normals(NumericConstants.GetInt(1)) = nsec(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(0)) = nsec(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(3)) = nsec(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(2)) = nsec(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(15)) = nsec(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(16)) = nsec(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(17)) = nsec(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(18)) = nsec(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(19)) = nsec(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(20)) = nsec(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(21)) = nsec(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(22)) = nsec(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(23)) = nsec(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(24)) = nsec(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(25)) = nsec(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(26)) = nsec(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(27)) = nsec(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(28)) = nsec(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(14)) = nsec(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(66)) = nsec(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(42)) = nsec(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(67)) = nsec(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(68)) = nsec(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(69)) = nsec(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(70)) = nsec(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(71)) = nsec(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(72)) = nsec(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(73)) = nsec(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(74)) = nsec(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(75)) = nsec(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(76)) = nsec(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(43)) = nsec(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(77)) = nsec(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(78)) = nsec(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(79)) = nsec(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(80)) = nsec(NumericConstants.GetInt(3))
        ' From here on each vertex gets nl, nr, nt or nf by which side of the I-shape it lies on.
        ' The listed slots match those filled in SectionVerticesHS, so each copy of a corner gets
        ' the normal of the face it belongs to.
        normals(NumericConstants.GetInt(81)) = nr(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(82)) = nr(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(256)) = nr(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(257)) = nr(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(37)) = nr(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(39)) = nr(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(172)) = nf(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(258)) = nf(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(259)) = nf(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(260)) = nf(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(173)) = nf(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(261)) = nf(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(174)) = nl(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(262)) = nl(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(54)) = nl(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(263)) = nl(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(306)) = nl(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(304)) = nl(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(301)) = nf(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(293)) = nf(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(390)) = nf(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(298)) = nf(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(296)) = nf(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(294)) = nf(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(290)) = nr(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(342)) = nr(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(288)) = nr(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(286)) = nr(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(291)) = nr(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(334)) = nr(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(321)) = nf(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(292)) = nf(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(332)) = nf(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(312)) = nf(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(295)) = nf(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(333)) = nf(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(331)) = nl(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(285)) = nl(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(363)) = nl(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(379)) = nl(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(376)) = nl(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(396)) = nl(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(1086)) = nt(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(405)) = nt(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(364)) = nt(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(297)) = nt(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(458)) = nt(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(344)) = nt(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(410)) = nr(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(350)) = nr(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(389)) = nr(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(359)) = nr(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(305)) = nr(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(830)) = nr(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(362)) = nt(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(448)) = nt(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(786)) = nt(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(1089)) = nt(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(1088)) = nt(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(1087)) = nt(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(843)) = nl(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(374)) = nl(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(461)) = nl(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(33)) = nl(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(45)) = nl(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(874)) = nl(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(310)) = nt(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(871)) = nt(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(403)) = nt(NumericConstants.GetInt(3))
        normals(NumericConstants.GetInt(1082)) = nt(NumericConstants.GetInt(1))
        normals(NumericConstants.GetInt(892)) = nt(NumericConstants.GetInt(0))
        normals(NumericConstants.GetInt(897)) = nt(NumericConstants.GetInt(3))
        Return normals
    End Function

    ''' <summary>
    ''' Scales a three-slot vector to unit length in place, so the caller's array changes. A zero
    ''' vector leads to a 0/0 division and NaN components.
    ''' </summary>
    Sub normalizeVector(ByRef n() As Single)
        ' m is a Single, so the magnitude is rounded to single precision before the three
        ' divisions.
        Dim m As Single = Math.Sqrt(Math.Pow(n(NumericConstants.GetInt(1)), NumericConstants.GetDouble(11)) + Math.Pow(n(NumericConstants.GetInt(0)), NumericConstants.GetDouble(11)) + Math.Pow(n(NumericConstants.GetInt(3)), NumericConstants.GetDouble(11)))
        n(NumericConstants.GetInt(1)) = n(NumericConstants.GetInt(1)) / m
        n(NumericConstants.GetInt(0)) = n(NumericConstants.GetInt(0)) / m
        n(NumericConstants.GetInt(3)) = n(NumericConstants.GetInt(3)) / m
    End Sub
    ''' <summary>
    ''' Returns face indices for one section, as absolute vertex numbers built from vertexId.
    ''' Without a connection only the cap set is returned. With a connection, groups are added that
    ''' join this section to the vertices written size positions earlier.
    ''' </summary>
    Function SectionIndicesHS(ByVal vertexId As Integer, ByVal connectwithPrev As Boolean) As Object
        ' size is the vertex-number distance back to the matching vertex of the previous section.
        ' It must equal the number of vertices per section, or the connecting faces attach to the
        ' wrong points.
        Dim size As Integer = NumericConstants.GetInt(81)
        Dim IndicesDATAHS() As Integer
        If connectwithPrev Then
            IndicesDATAHS = New Integer(NumericConstants.GetInt(290) - 1) {}
            ' This leading cap block is identical in both branches and refers only to this
            ' section's own vertices.
            IndicesDATAHS(NumericConstants.GetInt(1)) = vertexId + NumericConstants.GetInt(1)
            IndicesDATAHS(NumericConstants.GetInt(0)) = vertexId + NumericConstants.GetInt(0)
            IndicesDATAHS(NumericConstants.GetInt(3)) = vertexId + NumericConstants.GetInt(3)
            IndicesDATAHS(NumericConstants.GetInt(2)) = vertexId + NumericConstants.GetInt(22)
            IndicesDATAHS(NumericConstants.GetInt(15)) = vertexId + NumericConstants.GetInt(21)
            IndicesDATAHS(NumericConstants.GetInt(16)) = vertexId + NumericConstants.GetInt(2)
            IndicesDATAHS(NumericConstants.GetInt(17)) = vertexId + NumericConstants.GetInt(15)
            IndicesDATAHS(NumericConstants.GetInt(18)) = vertexId + NumericConstants.GetInt(20)
            IndicesDATAHS(NumericConstants.GetInt(19)) = vertexId + NumericConstants.GetInt(19)
            IndicesDATAHS(NumericConstants.GetInt(20)) = vertexId + NumericConstants.GetInt(16)
            IndicesDATAHS(NumericConstants.GetInt(21)) = vertexId + NumericConstants.GetInt(17)
            IndicesDATAHS(NumericConstants.GetInt(22)) = vertexId + NumericConstants.GetInt(18)
            IndicesDATAHS(NumericConstants.GetInt(23)) = vertexId + NumericConstants.GetInt(23)
            IndicesDATAHS(NumericConstants.GetInt(24)) = vertexId + NumericConstants.GetInt(24)
            ' Each group of four entries names two neighbouring vertices a and b of this section,
            ' then the same two vertices size positions back. Together they describe one side face
            ' spanning the beam length. For example, with vertexId 100, this group holds
            ' 100+GetInt(23), 100+GetInt(24), and the same two minus size.
            IndicesDATAHS(NumericConstants.GetInt(25)) = vertexId + NumericConstants.GetInt(24) - size
            IndicesDATAHS(NumericConstants.GetInt(26)) = vertexId + NumericConstants.GetInt(23) - size
            IndicesDATAHS(NumericConstants.GetInt(27)) = vertexId + NumericConstants.GetInt(25)
            IndicesDATAHS(NumericConstants.GetInt(28)) = vertexId + NumericConstants.GetInt(26)
            IndicesDATAHS(NumericConstants.GetInt(14)) = vertexId + NumericConstants.GetInt(26) - size
            IndicesDATAHS(NumericConstants.GetInt(66)) = vertexId + NumericConstants.GetInt(25) - size
            IndicesDATAHS(NumericConstants.GetInt(42)) = vertexId + NumericConstants.GetInt(27)
            IndicesDATAHS(NumericConstants.GetInt(67)) = vertexId + NumericConstants.GetInt(28)
            IndicesDATAHS(NumericConstants.GetInt(68)) = vertexId + NumericConstants.GetInt(28) - size
            IndicesDATAHS(NumericConstants.GetInt(69)) = vertexId + NumericConstants.GetInt(27) - size
            IndicesDATAHS(NumericConstants.GetInt(70)) = vertexId + NumericConstants.GetInt(14)
            IndicesDATAHS(NumericConstants.GetInt(71)) = vertexId + NumericConstants.GetInt(66)
            IndicesDATAHS(NumericConstants.GetInt(72)) = vertexId + NumericConstants.GetInt(66) - size
            IndicesDATAHS(NumericConstants.GetInt(73)) = vertexId + NumericConstants.GetInt(14) - size
            IndicesDATAHS(NumericConstants.GetInt(74)) = vertexId + NumericConstants.GetInt(42)
            IndicesDATAHS(NumericConstants.GetInt(75)) = vertexId + NumericConstants.GetInt(67)
            IndicesDATAHS(NumericConstants.GetInt(76)) = vertexId + NumericConstants.GetInt(67) - size
            IndicesDATAHS(NumericConstants.GetInt(43)) = vertexId + NumericConstants.GetInt(42) - size
            IndicesDATAHS(NumericConstants.GetInt(77)) = vertexId + NumericConstants.GetInt(68)
            IndicesDATAHS(NumericConstants.GetInt(78)) = vertexId + NumericConstants.GetInt(69)
            IndicesDATAHS(NumericConstants.GetInt(79)) = vertexId + NumericConstants.GetInt(69) - size
            IndicesDATAHS(NumericConstants.GetInt(80)) = vertexId + NumericConstants.GetInt(68) - size
            IndicesDATAHS(NumericConstants.GetInt(81)) = vertexId + NumericConstants.GetInt(70)
            IndicesDATAHS(NumericConstants.GetInt(82)) = vertexId + NumericConstants.GetInt(71)
            IndicesDATAHS(NumericConstants.GetInt(256)) = vertexId + NumericConstants.GetInt(71) - size
            IndicesDATAHS(NumericConstants.GetInt(257)) = vertexId + NumericConstants.GetInt(70) - size
            IndicesDATAHS(NumericConstants.GetInt(37)) = vertexId + NumericConstants.GetInt(72)
            IndicesDATAHS(NumericConstants.GetInt(39)) = vertexId + NumericConstants.GetInt(73)
            IndicesDATAHS(NumericConstants.GetInt(172)) = vertexId + NumericConstants.GetInt(73) - size
            IndicesDATAHS(NumericConstants.GetInt(258)) = vertexId + NumericConstants.GetInt(72) - size
            IndicesDATAHS(NumericConstants.GetInt(259)) = vertexId + NumericConstants.GetInt(74)
            IndicesDATAHS(NumericConstants.GetInt(260)) = vertexId + NumericConstants.GetInt(75)
            IndicesDATAHS(NumericConstants.GetInt(173)) = vertexId + NumericConstants.GetInt(75) - size
            IndicesDATAHS(NumericConstants.GetInt(261)) = vertexId + NumericConstants.GetInt(74) - size
            IndicesDATAHS(NumericConstants.GetInt(174)) = vertexId + NumericConstants.GetInt(76)
            IndicesDATAHS(NumericConstants.GetInt(262)) = vertexId + NumericConstants.GetInt(43)
            IndicesDATAHS(NumericConstants.GetInt(54)) = vertexId + NumericConstants.GetInt(43) - size
            IndicesDATAHS(NumericConstants.GetInt(263)) = vertexId + NumericConstants.GetInt(76) - size
            IndicesDATAHS(NumericConstants.GetInt(306)) = vertexId + NumericConstants.GetInt(77)
            IndicesDATAHS(NumericConstants.GetInt(304)) = vertexId + NumericConstants.GetInt(78)
            IndicesDATAHS(NumericConstants.GetInt(301)) = vertexId + NumericConstants.GetInt(78) - size
            IndicesDATAHS(NumericConstants.GetInt(293)) = vertexId + NumericConstants.GetInt(77) - size
            IndicesDATAHS(NumericConstants.GetInt(390)) = vertexId + NumericConstants.GetInt(79)
            IndicesDATAHS(NumericConstants.GetInt(298)) = vertexId + NumericConstants.GetInt(80)
            IndicesDATAHS(NumericConstants.GetInt(296)) = vertexId + NumericConstants.GetInt(80) - size
            IndicesDATAHS(NumericConstants.GetInt(294)) = vertexId + NumericConstants.GetInt(79) - size
        Else
            ' The cap-only array is shorter, matching a section with nothing before it to connect
            ' to, such as the start section.
            IndicesDATAHS = New Integer(NumericConstants.GetInt(23) - 1) {}
            IndicesDATAHS(NumericConstants.GetInt(1)) = vertexId + NumericConstants.GetInt(1)
            IndicesDATAHS(NumericConstants.GetInt(0)) = vertexId + NumericConstants.GetInt(0)
            IndicesDATAHS(NumericConstants.GetInt(3)) = vertexId + NumericConstants.GetInt(3)
            IndicesDATAHS(NumericConstants.GetInt(2)) = vertexId + NumericConstants.GetInt(22)
            IndicesDATAHS(NumericConstants.GetInt(15)) = vertexId + NumericConstants.GetInt(21)
            IndicesDATAHS(NumericConstants.GetInt(16)) = vertexId + NumericConstants.GetInt(2)
            IndicesDATAHS(NumericConstants.GetInt(17)) = vertexId + NumericConstants.GetInt(15)
            IndicesDATAHS(NumericConstants.GetInt(18)) = vertexId + NumericConstants.GetInt(20)
            IndicesDATAHS(NumericConstants.GetInt(19)) = vertexId + NumericConstants.GetInt(19)
            IndicesDATAHS(NumericConstants.GetInt(20)) = vertexId + NumericConstants.GetInt(16)
            IndicesDATAHS(NumericConstants.GetInt(21)) = vertexId + NumericConstants.GetInt(17)
            IndicesDATAHS(NumericConstants.GetInt(22)) = vertexId + NumericConstants.GetInt(18)
        End If
        Return IndicesDATAHS
    End Function

    ''' <summary>
    ''' Returns line-list indices, one pair per segment, for the wireframe. The first pairs trace
    ''' the outline as a closed loop, and a connected section adds one segment from each outline
    ''' vertex back to its matching vertex in the previous section.
    ''' </summary>
    Function WireIndicesHS(ByVal vertexId As Integer, ByVal connectwithPrev As Boolean) As Object
        Dim size As Integer = NumericConstants.GetInt(81)
        Dim IndicesDATAHS() As Integer
        If connectwithPrev Then
            IndicesDATAHS = New Integer(NumericConstants.GetInt(174) - 1) {}
            ' The second number of each pair starts the next pair, so the segments chain around
            ' the outline. The last pair goes from the final listed vertex back to the first,
            ' which closes the loop.
            IndicesDATAHS(NumericConstants.GetInt(1)) = vertexId + NumericConstants.GetInt(1)
            IndicesDATAHS(NumericConstants.GetInt(0)) = vertexId + NumericConstants.GetInt(0)
            IndicesDATAHS(NumericConstants.GetInt(3)) = vertexId + NumericConstants.GetInt(0)
            IndicesDATAHS(NumericConstants.GetInt(2)) = vertexId + NumericConstants.GetInt(3)
            IndicesDATAHS(NumericConstants.GetInt(15)) = vertexId + NumericConstants.GetInt(3)
            IndicesDATAHS(NumericConstants.GetInt(16)) = vertexId + NumericConstants.GetInt(2)
            IndicesDATAHS(NumericConstants.GetInt(17)) = vertexId + NumericConstants.GetInt(2)
            IndicesDATAHS(NumericConstants.GetInt(18)) = vertexId + NumericConstants.GetInt(15)
            IndicesDATAHS(NumericConstants.GetInt(19)) = vertexId + NumericConstants.GetInt(15)
            IndicesDATAHS(NumericConstants.GetInt(20)) = vertexId + NumericConstants.GetInt(16)
            IndicesDATAHS(NumericConstants.GetInt(21)) = vertexId + NumericConstants.GetInt(16)
            IndicesDATAHS(NumericConstants.GetInt(22)) = vertexId + NumericConstants.GetInt(17)
            IndicesDATAHS(NumericConstants.GetInt(23)) = vertexId + NumericConstants.GetInt(17)
            IndicesDATAHS(NumericConstants.GetInt(24)) = vertexId + NumericConstants.GetInt(18)
            IndicesDATAHS(NumericConstants.GetInt(25)) = vertexId + NumericConstants.GetInt(18)
            IndicesDATAHS(NumericConstants.GetInt(26)) = vertexId + NumericConstants.GetInt(19)
            IndicesDATAHS(NumericConstants.GetInt(27)) = vertexId + NumericConstants.GetInt(19)
            IndicesDATAHS(NumericConstants.GetInt(28)) = vertexId + NumericConstants.GetInt(20)
            IndicesDATAHS(NumericConstants.GetInt(14)) = vertexId + NumericConstants.GetInt(20)
            IndicesDATAHS(NumericConstants.GetInt(66)) = vertexId + NumericConstants.GetInt(21)
            IndicesDATAHS(NumericConstants.GetInt(42)) = vertexId + NumericConstants.GetInt(21)
            IndicesDATAHS(NumericConstants.GetInt(67)) = vertexId + NumericConstants.GetInt(22)
            IndicesDATAHS(NumericConstants.GetInt(68)) = vertexId + NumericConstants.GetInt(22)
            IndicesDATAHS(NumericConstants.GetInt(69)) = vertexId + NumericConstants.GetInt(1)
            ' Each pair joins vertex k of this section to vertex k - size of the previous one,
            ' drawing the lines along the beam's length.
            IndicesDATAHS(NumericConstants.GetInt(70)) = vertexId + NumericConstants.GetInt(1)
            IndicesDATAHS(NumericConstants.GetInt(71)) = vertexId + NumericConstants.GetInt(1) - size
            IndicesDATAHS(NumericConstants.GetInt(72)) = vertexId + NumericConstants.GetInt(0)
            IndicesDATAHS(NumericConstants.GetInt(73)) = vertexId + NumericConstants.GetInt(0) - size
            IndicesDATAHS(NumericConstants.GetInt(74)) = vertexId + NumericConstants.GetInt(3)
            IndicesDATAHS(NumericConstants.GetInt(75)) = vertexId + NumericConstants.GetInt(3) - size
            IndicesDATAHS(NumericConstants.GetInt(76)) = vertexId + NumericConstants.GetInt(2)
            IndicesDATAHS(NumericConstants.GetInt(43)) = vertexId + NumericConstants.GetInt(2) - size
            IndicesDATAHS(NumericConstants.GetInt(77)) = vertexId + NumericConstants.GetInt(15)
            IndicesDATAHS(NumericConstants.GetInt(78)) = vertexId + NumericConstants.GetInt(15) - size
            IndicesDATAHS(NumericConstants.GetInt(79)) = vertexId + NumericConstants.GetInt(16)
            IndicesDATAHS(NumericConstants.GetInt(80)) = vertexId + NumericConstants.GetInt(16) - size
            IndicesDATAHS(NumericConstants.GetInt(81)) = vertexId + NumericConstants.GetInt(17)
            IndicesDATAHS(NumericConstants.GetInt(82)) = vertexId + NumericConstants.GetInt(17) - size
            IndicesDATAHS(NumericConstants.GetInt(256)) = vertexId + NumericConstants.GetInt(18)
            IndicesDATAHS(NumericConstants.GetInt(257)) = vertexId + NumericConstants.GetInt(18) - size
            IndicesDATAHS(NumericConstants.GetInt(37)) = vertexId + NumericConstants.GetInt(19)
            IndicesDATAHS(NumericConstants.GetInt(39)) = vertexId + NumericConstants.GetInt(19) - size
            IndicesDATAHS(NumericConstants.GetInt(172)) = vertexId + NumericConstants.GetInt(20)
            IndicesDATAHS(NumericConstants.GetInt(258)) = vertexId + NumericConstants.GetInt(20) - size
            IndicesDATAHS(NumericConstants.GetInt(259)) = vertexId + NumericConstants.GetInt(21)
            IndicesDATAHS(NumericConstants.GetInt(260)) = vertexId + NumericConstants.GetInt(21) - size
            IndicesDATAHS(NumericConstants.GetInt(173)) = vertexId + NumericConstants.GetInt(22)
            IndicesDATAHS(NumericConstants.GetInt(261)) = vertexId + NumericConstants.GetInt(22) - size
        Else
            ' The outline-only array holds just the closed loop, for a section with no previous
            ' section to link to.
            IndicesDATAHS = New Integer(NumericConstants.GetInt(70) - 1) {}
            IndicesDATAHS(NumericConstants.GetInt(1)) = vertexId + NumericConstants.GetInt(1)
            IndicesDATAHS(NumericConstants.GetInt(0)) = vertexId + NumericConstants.GetInt(0)
            IndicesDATAHS(NumericConstants.GetInt(3)) = vertexId + NumericConstants.GetInt(0)
            IndicesDATAHS(NumericConstants.GetInt(2)) = vertexId + NumericConstants.GetInt(3)
            IndicesDATAHS(NumericConstants.GetInt(15)) = vertexId + NumericConstants.GetInt(3)
            IndicesDATAHS(NumericConstants.GetInt(16)) = vertexId + NumericConstants.GetInt(2)
            IndicesDATAHS(NumericConstants.GetInt(17)) = vertexId + NumericConstants.GetInt(2)
            IndicesDATAHS(NumericConstants.GetInt(18)) = vertexId + NumericConstants.GetInt(15)
            IndicesDATAHS(NumericConstants.GetInt(19)) = vertexId + NumericConstants.GetInt(15)
            IndicesDATAHS(NumericConstants.GetInt(20)) = vertexId + NumericConstants.GetInt(16)
            IndicesDATAHS(NumericConstants.GetInt(21)) = vertexId + NumericConstants.GetInt(16)
            IndicesDATAHS(NumericConstants.GetInt(22)) = vertexId + NumericConstants.GetInt(17)
            IndicesDATAHS(NumericConstants.GetInt(23)) = vertexId + NumericConstants.GetInt(17)
            IndicesDATAHS(NumericConstants.GetInt(24)) = vertexId + NumericConstants.GetInt(18)
            IndicesDATAHS(NumericConstants.GetInt(25)) = vertexId + NumericConstants.GetInt(18)
            IndicesDATAHS(NumericConstants.GetInt(26)) = vertexId + NumericConstants.GetInt(19)
            IndicesDATAHS(NumericConstants.GetInt(27)) = vertexId + NumericConstants.GetInt(19)
            IndicesDATAHS(NumericConstants.GetInt(28)) = vertexId + NumericConstants.GetInt(20)
            IndicesDATAHS(NumericConstants.GetInt(14)) = vertexId + NumericConstants.GetInt(20)
            IndicesDATAHS(NumericConstants.GetInt(66)) = vertexId + NumericConstants.GetInt(21)
            IndicesDATAHS(NumericConstants.GetInt(42)) = vertexId + NumericConstants.GetInt(21)
            IndicesDATAHS(NumericConstants.GetInt(67)) = vertexId + NumericConstants.GetInt(22)
            IndicesDATAHS(NumericConstants.GetInt(68)) = vertexId + NumericConstants.GetInt(22)
            IndicesDATAHS(NumericConstants.GetInt(69)) = vertexId + NumericConstants.GetInt(1)
        End If
        Return IndicesDATAHS
    End Function

    ''' <summary>
    ''' Rotates a point about a center (xc, yc, zc) by applying a z-axis, then y-axis, then x-axis
    ''' rotation, and writes the result back through the ByRef arguments. The order matters because
    ''' rotations about different axes do not commute.
    ''' </summary>
    Sub rotatePoint(ByRef x As Object, ByRef y As Object, ByRef z As Object, ByVal xc As Object, ByVal yc As Object, ByVal zc As Object, ByVal thetax As Object, ByVal thetay As Object, ByVal thetaz As Object)
        ' Moves the point so the center is at the origin, so the rotations below turn it about the
        ' center rather than about the global origin.
        x -= xc
        y -= yc
        z -= zc
        Dim tempX, tempY, tempZ As Single
        ' A stage is skipped when its angle equals GetInt(1). For example, with thetaz = π/2 the
        ' point (1, 0, 0) becomes x = 1·cos − 0·sin ≈ 0 and y = 1·sin + 0·cos = 1, giving (0, 1,
        ' 0). The temporaries are Single, so the results are rounded to single precision.
        If thetaz <> NumericConstants.GetInt(1) Then
            tempX = x * Math.Cos(thetaz) - y * Math.Sin(thetaz)
            tempY = x * Math.Sin(thetaz) + y * Math.Cos(thetaz)
            x = tempX
            y = tempY
        End If

        ' Rotates in the z–x plane using the x value already updated by the z stage. Both
        ' temporaries are computed before either coordinate is overwritten.
        If thetay <> NumericConstants.GetInt(1) Then
            tempZ = z * Math.Cos(thetay) - x * Math.Sin(thetay)
            tempX = z * Math.Sin(thetay) + x * Math.Cos(thetay)
            x = tempX
            z = tempZ
        End If
        ' Rotates in the y–z plane last, using the values the earlier stages left behind.
        If thetax <> NumericConstants.GetInt(1) Then
            tempY = y * Math.Cos(thetax) - z * Math.Sin(thetax)
            tempZ = y * Math.Sin(thetax) + z * Math.Cos(thetax)
            z = tempZ
            y = tempY
        End If
        ' Moves the point back by the same center, which leaves the center itself fixed.
        x += xc
        y += yc
        z += zc
    End Sub
End Class
