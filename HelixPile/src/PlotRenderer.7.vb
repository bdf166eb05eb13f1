Imports OpenTK
Imports OpenTK.Graphics.OpenGL
Imports netDxf
Imports System.Drawing.Drawing2D

Partial Friend Module PlotRenderer

    ''' <summary>
    ''' Builds per-vertex colours for two runs of b points. Each point's three slots come from three
    ''' properties of a read by name, each divided by the same divisor. The same cosine term of ii
    ''' and b is then subtracted from all three, so the shade changes from point to point while the
    ''' channels move together.
    ''' </summary>
    Public Function SectionColorsPipe(a, b)

        Dim l(b * BinaryResources.GetInt(2) * BinaryResources.GetInt(3) - BinaryResources.GetInt(0)) As Single
        For ii = BinaryResources.GetInt(0) To b
            l(BinaryResources.GetInt(2) * ii - BinaryResources.GetInt(2)) = CallByName(a, TextDecoder.Decode("", 62642), CallType.Get) / BinaryResources.GetInt(444) - Math.Cos(ii * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / (b + BinaryResources.GetInt(0))) * BinaryResources.GetDouble(16)
            l(BinaryResources.GetInt(2) * ii - BinaryResources.GetInt(3)) = CallByName(a, TextDecoder.Decode("", 62090), CallType.Get) / BinaryResources.GetInt(444) - Math.Cos(ii * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / (b + BinaryResources.GetInt(0))) * BinaryResources.GetDouble(16)
            l(BinaryResources.GetInt(2) * ii - BinaryResources.GetInt(0)) = CallByName(a, TextDecoder.Decode("", 58497), CallType.Get) / BinaryResources.GetInt(444) - Math.Cos(ii * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / (b + BinaryResources.GetInt(0))) * BinaryResources.GetDouble(16)
        Next
        ' This loop writes the same values again, starting b * GetInt(2) slots later, so the
        ' second run is coloured exactly like the first.
        For ii = BinaryResources.GetInt(0) To b
            l(BinaryResources.GetInt(2) * ii - BinaryResources.GetInt(2) + b * BinaryResources.GetInt(2)) = CallByName(a, TextDecoder.Decode("", 62642), CallType.Get) / BinaryResources.GetInt(444) - Math.Cos(ii * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / (b + BinaryResources.GetInt(0))) * BinaryResources.GetDouble(16)
            l(BinaryResources.GetInt(2) * ii - BinaryResources.GetInt(3) + b * BinaryResources.GetInt(2)) = CallByName(a, TextDecoder.Decode("", 62090), CallType.Get) / BinaryResources.GetInt(444) - Math.Cos(ii * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / (b + BinaryResources.GetInt(0))) * BinaryResources.GetDouble(16)
            l(BinaryResources.GetInt(2) * ii - BinaryResources.GetInt(0) + b * BinaryResources.GetInt(2)) = CallByName(a, TextDecoder.Decode("", 58497), CallType.Get) / BinaryResources.GetInt(444) - Math.Cos(ii * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / (b + BinaryResources.GetInt(0))) * BinaryResources.GetDouble(16)
        Next

        Return l

    End Function

    ''' <summary>
    ''' Returns side-face indices joining two runs of b vertices, one starting at a and one at a +
    ''' b, to the runs shift places earlier. Each pass writes two groups of four: p, p + 1, p + 1 -
    ''' shift, p - shift. Here p is a + i for the first run and a + b + i for the second, so each
    ''' quad joins an edge to the same edge of the earlier section.
    ''' </summary>
    Public Function SideIndicesPipe(a, b)

        Dim r(b * BinaryResources.GetInt(19) - BinaryResources.GetInt(0)) As Integer
        Dim shift = b * BinaryResources.GetInt(3)

        For i = BinaryResources.GetInt(1) To b - BinaryResources.GetInt(3)

            r(BinaryResources.GetInt(19) * i) = a + i
            r(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(0)) = a + i + BinaryResources.GetInt(0)
            r(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(3)) = a + i + BinaryResources.GetInt(0) - shift
            r(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(2)) = a + i - shift
            r(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(15)) = a + b + i
            r(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(16)) = a + b + i + BinaryResources.GetInt(0)
            r(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(17)) = a + b + i + BinaryResources.GetInt(0) - shift
            r(BinaryResources.GetInt(19) * i + BinaryResources.GetInt(18)) = a + b + i - shift
        Next

        ' The last pass links the final vertex back to the start of each run, a and a + b, instead
        ' of to i1 + 1. This closes both rings.
        Dim i1 As Integer = b - BinaryResources.GetInt(0)

        r(BinaryResources.GetInt(19) * i1) = a + i1
        r(BinaryResources.GetInt(19) * i1 + BinaryResources.GetInt(0)) = a
        r(BinaryResources.GetInt(19) * i1 + BinaryResources.GetInt(3)) = a - shift
        r(BinaryResources.GetInt(19) * i1 + BinaryResources.GetInt(2)) = a + i1 - shift
        r(BinaryResources.GetInt(19) * i1 + BinaryResources.GetInt(15)) = a + b + i1
        r(BinaryResources.GetInt(19) * i1 + BinaryResources.GetInt(16)) = a + b
        r(BinaryResources.GetInt(19) * i1 + BinaryResources.GetInt(17)) = a + b - shift
        r(BinaryResources.GetInt(19) * i1 + BinaryResources.GetInt(18)) = a + b + i1 - shift

        Return r

    End Function

    ''' <summary>
    ''' Lays out two rings of seg points each in the plane z = cz around (cx, cy), one with radius
    ''' scaled from a and one from b. The angle steps with i / seg, and the second ring starts seg *
    ''' GetInt(2) slots after the first. The whole list is then handed to rotatePoint point by point
    ''' with the centre (cx, cy, cz) and ux, uy, uz.
    ''' </summary>
    Public Function SectionWireVerticesPipe(a, b, cx, cy, cz, ux, uy, uz, lp, seg)

        Dim l(seg * BinaryResources.GetInt(2) * BinaryResources.GetInt(3) - BinaryResources.GetInt(0)) As Single

        For i = BinaryResources.GetInt(0) To seg

            l(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0))) = cx + a / BinaryResources.GetInt(3) * Math.Cos(i / seg * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))
            l(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = cy + a / BinaryResources.GetInt(3) * Math.Sin(i / seg * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))
            l(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = cz

        Next

        For i = BinaryResources.GetInt(0) To seg

            l(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + seg * BinaryResources.GetInt(2)) = cx + b / BinaryResources.GetInt(3) * Math.Cos(i / seg * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))
            l(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0) + seg * BinaryResources.GetInt(2)) = cy + b / BinaryResources.GetInt(3) * Math.Sin(i / seg * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))
            l(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3) + seg * BinaryResources.GetInt(2)) = cz

        Next

        ' Each step treats one consecutive triple of l as x, y and z. It passes those three array
        ' elements to rotatePoint, turning the Double counter into array positions with CInt.
        For i = BinaryResources.GetDouble(9) To l.Count / BinaryResources.GetDouble(43) Step BinaryResources.GetDouble(9)

            rotatePoint(l(CInt(BinaryResources.GetDouble(43) * (i - BinaryResources.GetDouble(9)))), l(CInt(BinaryResources.GetDouble(43) * (i - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(9))), l(CInt(BinaryResources.GetDouble(43) * (i - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(11))), cx, cy, cz, ux, uy, uz)

        Next
        Return l

    End Function

    ''' <summary>
    ''' Returns wire segments for two rings of b vertices, at a and at a + b. Each pass writes one
    ''' segment on each ring, from vertex i to vertex i + 1.
    ''' </summary>
    Public Function WireIndicesPipe(a, b)

        Dim r(b * BinaryResources.GetInt(3) * BinaryResources.GetInt(3) - BinaryResources.GetInt(0)) As Integer

        For i = BinaryResources.GetInt(1) To b - BinaryResources.GetInt(3)

            r(BinaryResources.GetInt(15) * i) = a + i
            r(BinaryResources.GetInt(15) * i + BinaryResources.GetInt(0)) = a + i + BinaryResources.GetInt(0)
            r(BinaryResources.GetInt(15) * i + BinaryResources.GetInt(3)) = a + b + i
            r(BinaryResources.GetInt(15) * i + BinaryResources.GetInt(2)) = a + b + i + BinaryResources.GetInt(0)

        Next

        ' The closing pass joins the last vertex of each ring back to its first, a and a + b.
        Dim i1 As Integer = b - BinaryResources.GetInt(0)

        r(BinaryResources.GetInt(15) * i1) = a + i1
        r(BinaryResources.GetInt(15) * i1 + BinaryResources.GetInt(0)) = a
        r(BinaryResources.GetInt(15) * i1 + BinaryResources.GetInt(3)) = a + b + i1
        r(BinaryResources.GetInt(15) * i1 + BinaryResources.GetInt(2)) = a + b

        Return r

    End Function

    ''' <summary>
    ''' Allocates a Single array sized from a and returns it without writing any entry, so every
    ''' value is zero.
    ''' </summary>
    Public Function WireColorsPipe(a)
        Dim l(a * BinaryResources.GetInt(2) * BinaryResources.GetInt(3) - BinaryResources.GetInt(0)) As Single
        Return l
    End Function


    ''' <summary>
    ''' Draws a soil block in the 3D view: a box centred at (x, y) in plan, from elevation ztop down by
    ''' height, sizeX by sizeY wide, its faces filled in the soil's colour at the given opacity and
    ''' pushed back by depthOffset (so the piles and caps drawn at the same place stay in front).
    ''' </summary>
    Public Sub renderBox(ByVal x As Double, ByVal y As Double, ByVal ztop As Double, ByVal sizeX As Double, ByVal sizeY As Double, ByVal height As Double, ByVal opacity As Double, ByVal depthOffset As Double, ByVal boxColor As System.Drawing.Color)
        ' depthOffset is applied here by lowering ztop before the call. The argument in the
        ' matching position of GraphicsSubroutines.renderBox gets 0.
        GraphicsSubroutines.renderBox(x, y, ztop - depthOffset, sizeX, sizeY, height, opacity, 0, boxColor)
    End Sub

End Module
