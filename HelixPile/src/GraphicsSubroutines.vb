Module GraphicsSubroutines

    ' A box of soil or structure: centred on (xc, yc) in plan, its top at ztop, length along x and
    ' width along y before the plan rotation (radians, about its centre), height downward; drawn
    ' filled in color with the given opacity (0 clear to 1 opaque).
    Friend Sub renderBox(ByVal xc As Double, ByVal yc As Double, ByVal ztop As Double, ByVal length As Double, ByVal width As Double, ByVal height As Double, ByVal opacity As Double, ByVal rotation As Double, ByVal color As System.Drawing.Color)
        Dim box As New HelixPile.GraphicsObjectInt
        box.renderingStyle = HelixPile.GraphicsObjectInt.Quadrendering
        ReDim box.vertices(8 * 3 - 1)
        ReDim box.colors(8 * 3 - 1)
        Dim c As Double = Math.Cos(rotation)
        Dim s As Double = Math.Sin(rotation)
        Dim dx() As Double = {-0.5, 0.5, 0.5, -0.5}
        Dim dy() As Double = {-0.5, -0.5, 0.5, 0.5}
        For level As Integer = 0 To 1
            For k As Integer = 0 To 3
                Dim lx As Double = dx(k) * length
                Dim ly As Double = dy(k) * width
                Dim n As Integer = 3 * (4 * level + k)
                box.vertices(n) = CSng(xc + c * lx - s * ly)
                box.vertices(n + 1) = CSng(yc + s * lx + c * ly)
                box.vertices(n + 2) = CSng(ztop - level * height)
                box.colors(n) = color.R / 255.0F
                box.colors(n + 1) = color.G / 255.0F
                box.colors(n + 2) = color.B / 255.0F
            Next
        Next
        ' top, bottom and the four sides
        box.indices = {0, 1, 2, 3, 4, 7, 6, 5, 0, 4, 5, 1, 1, 5, 6, 2, 2, 6, 7, 3, 3, 7, 4, 0}
        box.drawGraphicsOpacity(opacity)
    End Sub

End Module
