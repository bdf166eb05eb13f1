' Builds a translucent filled strip and its outline between a base curve and an offset curve, and
' draws both. Each routine fills one GraphicsObjectInt with two rows of nR vertices, the offset
' row first and the base row second. It then writes quad indices that join the two rows. After
' that it builds a separate wire polyline that runs from the base start, along the offset row, to
' the base end. The X routine moves the first coordinate, the Y routine moves the second, and both
' draw the wire and the fill at one opacity.
Imports MathNet.Numerics.LinearAlgebra
Imports netDxf.Tables
Imports Triangle.Primitives

Partial Module PlotRenderer
    ''' <summary>
    ''' Nothing is built or drawn when Xarray is Nothing.
    ''' </summary>
    Friend Sub RenderPlotPaxialOnX(ByVal Xarray, ByVal zBottom, ByVal zTop, ByVal gZ, ByVal pathRadius, ByVal aX, ByVal gcolor)
        If Not IsNothing(Xarray) Then
            ' nR is one more than the value this late-bound call returns for argument 0, and it is
            ' the point count of each row, so the vertex and colour buffers hold two rows of nR
            ' points.
            Dim nR As Integer = CInt(CallByName(Xarray, TextDecoder.Decode("", 58161), CallType.Get, 0) + 1)
            Dim RM1 As New HelixPile.GraphicsObjectInt()
            ReDim RM1.colors(BinaryResources.GetInt(2) * nR * BinaryResources.GetInt(3) - 1)
            ReDim RM1.vertices(BinaryResources.GetInt(2) * nR * BinaryResources.GetInt(3) - 1)
            ReDim RM1.indices(BinaryResources.GetInt(15) * (nR - 1) - 1)
            RM1.renderingStyle = 0
            Dim v = 0
            For V1 = 0 To nR - 1
                ' Offset row: the first coordinate is moved by pathRadius times a late-bound value
                ' of gZ(V1), plus the shift aX, and zBottom and zTop fill the other slots.
                RM1.vertices(v) = Xarray(V1) + pathRadius * CallByName(gZ(V1), TextDecoder.Decode("", 61900), CallType.Get) + aX
                RM1.vertices(v + 1) = zBottom(V1)
                RM1.vertices(v + BinaryResources.GetInt(3)) = zTop(V1)
                v += BinaryResources.GetInt(2)
            Next
            For V1 = 0 To nR - 1
                ' Base row, from vertex index nR on: same points, shifted only by aX.
                RM1.vertices(v) = Xarray(V1) + aX
                RM1.vertices(v + 1) = zBottom(V1)
                RM1.vertices(v + BinaryResources.GetInt(3)) = zTop(V1)
                v += BinaryResources.GetInt(2)
            Next
            ' Colours are set only after both rows exist, using nR and gcolor.
            SetGraphicsIntColor(RM1, nR, gcolor)
            v = 0
            ' Each pass writes one quad joining offset points V1 and V1+1 to the matching base
            ' points nR+V1+1 and nR+V1; with nR = 4, V1 = 0 gives 0, 1, 5, 4.
            For V1 = 0 To nR - BinaryResources.GetInt(3)
                RM1.indices(v) = V1
                RM1.indices(v + 1) = V1 + 1
                RM1.indices(v + BinaryResources.GetInt(3)) = nR + V1 + 1
                RM1.indices(v + BinaryResources.GetInt(2)) = nR + V1
                v += BinaryResources.GetInt(15)
            Next
            ReDim RM1.Wirevertices(BinaryResources.GetInt(2) * (nR + BinaryResources.GetInt(3)) - 1)
            ReDim RM1.Wirecolors(BinaryResources.GetInt(2) * (nR + BinaryResources.GetInt(3)) - 1)
            ReDim RM1.Wireindices(BinaryResources.GetInt(3) * (nR + BinaryResources.GetInt(3) - 1) - 1)
            v = 0
            ' The outline has its own buffer: one base point, the nR offset points, then one more
            ' base point, for nR + 2 points in all.
            RM1.Wirevertices(v) = Xarray(0) + aX
            RM1.Wirevertices(v + 1) = zBottom(0)
            RM1.Wirevertices(v + BinaryResources.GetInt(3)) = zTop(0)
            v += BinaryResources.GetInt(2)
            For V1 = 0 To nR - 1
                RM1.Wirevertices(v) = Xarray(V1) + pathRadius * CallByName(gZ(V1), TextDecoder.Decode("", 61900), CallType.Get) + aX
                RM1.Wirevertices(v + 1) = zBottom(V1)
                RM1.Wirevertices(v + BinaryResources.GetInt(3)) = zTop(V1)
                v += BinaryResources.GetInt(2)
            Next
            RM1.Wirevertices(v) = Xarray(nR - 1) + aX
            RM1.Wirevertices(v + 1) = zBottom(nR - 1)
            RM1.Wirevertices(v + BinaryResources.GetInt(3)) = zTop(nR - 1)
            v = 0
            ' Each index pair links a point to the next one, so V1 from 0 to nR gives nR + 1
            ' segments, and the outline drops to the base curve at both ends.
            For V1 = 0 To nR
                RM1.Wireindices(v) = V1
                RM1.Wireindices(v + 1) = V1 + 1
                v += BinaryResources.GetInt(3)
            Next
            ' Wire and fill are drawn at the same opacity.
            RM1.drawWireOpacity(BinaryResources.GetDouble(17))
            RM1.drawGraphicsOpacity(BinaryResources.GetDouble(17))
        End If
    End Sub
    ''' <summary>
    ''' Same layout as the X routine, except that the first coordinate is Yarray unchanged and the
    ''' offset and shift aY go into the second coordinate.
    ''' </summary>
    Friend Sub RenderPlotPaxialOnY(ByVal Yarray, ByVal zBottom, ByVal zTop, ByVal gZ, ByVal pathRadius, ByVal aY, ByVal gcolor)
        Dim nR As Integer = CInt(CallByName(Yarray, TextDecoder.Decode("", 63375), CallType.Get, 0) + 1)
        Dim RM1 As New HelixPile.GraphicsObjectInt()
        ReDim RM1.colors(BinaryResources.GetInt(2) * nR * BinaryResources.GetInt(3) - 1)
        ReDim RM1.vertices(BinaryResources.GetInt(2) * nR * BinaryResources.GetInt(3) - 1)
        ReDim RM1.indices(BinaryResources.GetInt(15) * (nR - 1) - 1)
        RM1.renderingStyle = 0
        Dim v = 0
        For V1 = 0 To nR - 1
            RM1.vertices(v) = Yarray(V1)
            ' Offset row: zBottom plus pathRadius times a late-bound value of gZ(V1), plus aY.
            RM1.vertices(v + 1) = zBottom(V1) + pathRadius * CallByName(gZ(V1), TextDecoder.Decode("", 60213), CallType.Get) + aY
            RM1.vertices(v + BinaryResources.GetInt(3)) = zTop(V1)
            v += BinaryResources.GetInt(2)
        Next
        For V1 = 0 To nR - 1
            RM1.vertices(v) = Yarray(V1)
            ' Base row, from vertex index nR on, shifted only by aY.
            RM1.vertices(v + 1) = zBottom(V1) + aY
            RM1.vertices(v + BinaryResources.GetInt(3)) = zTop(V1)
            v += BinaryResources.GetInt(2)
        Next
        SetGraphicsIntColor(RM1, nR, gcolor)
        v = 0
        ' Quads join offset point V1 and V1+1 to base points nR+V1+1 and nR+V1, as in the X
        ' routine.
        For V1 = 0 To nR - BinaryResources.GetInt(3)
            RM1.indices(v) = V1
            RM1.indices(v + 1) = V1 + 1
            RM1.indices(v + BinaryResources.GetInt(3)) = nR + V1 + 1
            RM1.indices(v + BinaryResources.GetInt(2)) = nR + V1
            v += BinaryResources.GetInt(15)
        Next
        ReDim RM1.Wirevertices(BinaryResources.GetInt(2) * (nR + BinaryResources.GetInt(3)) - 1)
        ReDim RM1.Wirecolors(BinaryResources.GetInt(2) * (nR + BinaryResources.GetInt(3)) - 1)
        ReDim RM1.Wireindices(BinaryResources.GetInt(3) * (nR + BinaryResources.GetInt(3) - 1) - 1)
        v = 0
        ' Outline runs base start, then the nR offset points, then base end, for nR + 2 points.
        RM1.Wirevertices(v) = Yarray(0)
        RM1.Wirevertices(v + 1) = zBottom(0) + aY
        RM1.Wirevertices(v + BinaryResources.GetInt(3)) = zTop(0)
        v += BinaryResources.GetInt(2)
        For V1 = 0 To nR - 1
            RM1.Wirevertices(v) = Yarray(V1)
            RM1.Wirevertices(v + 1) = zBottom(V1) + pathRadius * CallByName(gZ(V1), TextDecoder.Decode("", 60213), CallType.Get) + aY
            RM1.Wirevertices(v + BinaryResources.GetInt(3)) = zTop(V1)
            v += BinaryResources.GetInt(2)
        Next
        RM1.Wirevertices(v) = Yarray(nR - 1)
        RM1.Wirevertices(v + 1) = zBottom(nR - 1) + aY
        RM1.Wirevertices(v + BinaryResources.GetInt(3)) = zTop(nR - 1)
        v = 0
        ' nR + 1 segments, each joining a point to the next.
        For V1 = 0 To nR
            RM1.Wireindices(v) = V1
            RM1.Wireindices(v + 1) = V1 + 1
            v += BinaryResources.GetInt(3)
        Next
        RM1.drawWireOpacity(BinaryResources.GetDouble(17))
        RM1.drawGraphicsOpacity(BinaryResources.GetDouble(17))
    End Sub

End Module
