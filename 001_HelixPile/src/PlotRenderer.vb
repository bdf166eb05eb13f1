Partial Module PlotRenderer

    Friend Sub renderPlotMQdx(ByVal rX As Object, ByVal rY As Object, ByVal Pozitie As Object, ByVal RELatii As Object, ByVal EXxentricitate As Object, ByVal Atribut As Object, ByVal grafica As Object)


        Dim contorPlot As Integer = BinaryResources.GetInt(1)

        If Atribut(BinaryResources.GetInt(19)) Then

            Dim Scalare As Double = grafica.ValoareFunctieinCentrulBarei
            If UnitConversions.ForceRecalc Then
                Scalare = grafica.ValoareFunctieinNoduri
            End If

            If LateralPileDrawing.DrawingSettings.BaseUnitIndex = 0 Then
                If UnitConversions.ForceRecalc Then RenderPlotMxCap(rX, rY, Pozitie, RELatii.plotCap, EXxentricitate / Scalare, contorPlot * EXxentricitate * BinaryResources.GetInt(1), Color.Red)
                RenderPlotMx(rX, rY, Pozitie, RELatii.plotCap, EXxentricitate / Scalare, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(19)).LinePen.Color)
                contorPlot += BinaryResources.GetInt(0)
            Else
                If UnitConversions.ForceRecalc Then RenderPlotMyCap(rX, rY, Pozitie, RELatii.plotCap, EXxentricitate / Scalare, contorPlot * EXxentricitate * BinaryResources.GetInt(1), Color.Red)
                RenderPlotMy(rX, rY, Pozitie, RELatii.plotCap, EXxentricitate / Scalare, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(19)).LinePen.Color)
                contorPlot += BinaryResources.GetInt(0)
            End If

        End If

        If Atribut(BinaryResources.GetInt(20)) Then

            If LateralPileDrawing.DrawingSettings.BaseUnitIndex = 0 Then
                RenderPlotQx(rX, rY, Pozitie, RELatii.plotCap, EXxentricitate / grafica.ForceScaleFactor, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(20)).LinePen.Color)
                contorPlot += BinaryResources.GetInt(0)
            Else
                RenderPlotQy(rX, rY, Pozitie, RELatii.plotCap, EXxentricitate / grafica.ForceScaleFactor, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(20)).LinePen.Color)
                contorPlot += BinaryResources.GetInt(0)
            End If

        End If

        If Atribut(BinaryResources.GetInt(21)) Then
            If LateralPileDrawing.DrawingSettings.BaseUnitIndex = 0 Then
                RenderPlotDx(rX, rY, Pozitie, RELatii.plotCap, EXxentricitate / grafica.DisplacementScaleFactor, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(21)).LinePen.Color)
                contorPlot += BinaryResources.GetInt(0)
            Else
                RenderPlotDy(rX, rY, Pozitie, RELatii.plotCap, EXxentricitate / grafica.DisplacementScaleFactor, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(21)).LinePen.Color)
                contorPlot += BinaryResources.GetInt(0)
            End If

        End If

        If Atribut(BinaryResources.GetInt(172)) Then
            If LateralPileDrawing.DrawingSettings.BaseUnitIndex = 0 Then
                RenderPlotPaxialOnX(rX, rY, Pozitie, RELatii.plotCap, EXxentricitate / grafica.PaxialOnX, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(82)).LinePen.Color)
            Else
                RenderPlotPaxialOnX(rX, rY, Pozitie, RELatii.plotCap, EXxentricitate / grafica.PaxialOnX, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(82)).LinePen.Color)
            End If
        End If

    End Sub

    Friend Sub renderPlotMQdxNonFEM(ByVal rX As Object, ByVal rY As Object, ByVal Pozitie As Object, ByVal RELatii As Object, ByVal EXxentricitate As Object, ByVal Atribut As Object, ByVal grafica As Object)


        Dim contorPlot As Integer = BinaryResources.GetInt(1)

        If Atribut(BinaryResources.GetInt(19)) Then

            Dim Scalare As Double = grafica.ValoareFunctieinCentrulElementului
            If UnitConversions.ForceRecalc Then
                Scalare = grafica.ValoareFunctieinNoduri
            End If

            If LateralPileDrawing.DrawingSettings.BaseUnitIndex = 0 Then
                If UnitConversions.ForceRecalc Then RenderPlotMxCap(rX, rY, Pozitie, RELatii.plotCapNon, EXxentricitate / Scalare, contorPlot * EXxentricitate * BinaryResources.GetInt(1), Color.Red)
                RenderPlotMx(rX, rY, Pozitie, RELatii.plotCapNon, EXxentricitate / Scalare, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(19)).LinePen.Color)
                contorPlot += BinaryResources.GetInt(0)
            Else
                If UnitConversions.ForceRecalc Then RenderPlotMyCap(rX, rY, Pozitie, RELatii.plotCapNon, EXxentricitate / Scalare, contorPlot * EXxentricitate * BinaryResources.GetInt(1), Color.Red)
                RenderPlotMy(rX, rY, Pozitie, RELatii.plotCapNon, EXxentricitate / Scalare, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(19)).LinePen.Color)
                contorPlot += BinaryResources.GetInt(0)
            End If

        End If

        If Atribut(BinaryResources.GetInt(20)) Then

            If LateralPileDrawing.DrawingSettings.BaseUnitIndex = 0 Then
                RenderPlotQx(rX, rY, Pozitie, RELatii.plotCapNon, EXxentricitate / grafica.ForceScaleFactor, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(20)).LinePen.Color)
                contorPlot += BinaryResources.GetInt(0)
            Else
                RenderPlotQy(rX, rY, Pozitie, RELatii.plotCapNon, EXxentricitate / grafica.ForceScaleFactor, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(20)).LinePen.Color)
                contorPlot += BinaryResources.GetInt(0)
            End If

        End If

        If Atribut(BinaryResources.GetInt(21)) Then
            If LateralPileDrawing.DrawingSettings.BaseUnitIndex = 0 Then
                RenderPlotDx(rX, rY, Pozitie, RELatii.plotCapNon, EXxentricitate / grafica.DisplacementScaleFactor, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(21)).LinePen.Color)
                contorPlot += BinaryResources.GetInt(0)
            Else
                RenderPlotDy(rX, rY, Pozitie, RELatii.plotCapNon, EXxentricitate / grafica.DisplacementScaleFactor, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(21)).LinePen.Color)
                contorPlot += BinaryResources.GetInt(0)
            End If
        End If

        If Atribut(BinaryResources.GetInt(172)) Then
            If LateralPileDrawing.DrawingSettings.BaseUnitIndex = 0 Then
                RenderPlotPaxialOnX(rX, rY, Pozitie, RELatii.plotCapNon, EXxentricitate / grafica.PaxialOnX, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(82)).LinePen.Color)
            Else
                RenderPlotPaxialOnX(rX, rY, Pozitie, RELatii.plotCapNon, EXxentricitate / grafica.PaxialOnX, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(82)).LinePen.Color)
            End If
        End If

    End Sub

    Public Sub SetGraphicsIntColor(ByRef Me123 As HelixPile.GraphicsObjectInt, ByRef ByCount As Integer, ByRef ByColor As System.Drawing.Color)

        Dim nod = BinaryResources.GetInt(1) 'current point
        For i As Integer = BinaryResources.GetInt(1) To ByCount - BinaryResources.GetInt(0)
            Me123.colors(nod) = ByColor.R / BinaryResources.GetDouble(669)
            Me123.colors(nod + BinaryResources.GetInt(0)) = ByColor.G / BinaryResources.GetDouble(669)
            Me123.colors(nod + BinaryResources.GetInt(3)) = ByColor.B / BinaryResources.GetDouble(669)
            nod = nod + BinaryResources.GetInt(2)
        Next

        For i As Integer = BinaryResources.GetInt(1) To ByCount - BinaryResources.GetInt(0)
            Me123.colors(nod) = ByColor.R / BinaryResources.GetDouble(669)
            Me123.colors(nod + BinaryResources.GetInt(0)) = ByColor.G / BinaryResources.GetDouble(669)
            Me123.colors(nod + BinaryResources.GetInt(3)) = ByColor.B / BinaryResources.GetDouble(669)
            nod = nod + BinaryResources.GetInt(2)
        Next

    End Sub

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
