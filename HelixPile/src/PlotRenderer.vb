Partial Module PlotRenderer

    ''' <summary>
    ''' Draws each plot whose Atribut flag is set, in a fixed order: the Scalare-scaled plot, then
    ''' the ForceScaleFactor plot, then the DisplacementScaleFactor plot, then the PaxialOnX plot.
    ''' BaseUnitIndex 0 picks the x-direction renderer and any other value picks the y-direction
    ''' one. Each plot uses RELatii.plotCap as its per-point values. Its amplitude is EXxentricitate
    ''' divided by its scale value, and its side offset is contorPlot * EXxentricitate * GetInt(1).
    ''' </summary>
    Friend Sub renderPlotMQdx(ByVal rX As Object, ByVal rY As Object, ByVal Pozitie As Object, ByVal RELatii As Object, ByVal EXxentricitate As Object, ByVal Atribut As Object, ByVal grafica As Object)


        ' contorPlot advances by GetInt(0) after each plot is drawn. This gives every drawn plot
        ' the next offset in the sequence, whichever flags are off.
        Dim contorPlot As Integer = BinaryResources.GetInt(1)

        If Atribut(BinaryResources.GetInt(19)) Then

            ' The divisor defaults to ValoareFunctieinCentrulBarei and switches to
            ' ValoareFunctieinNoduri when ForceRecalc is set. Example: EXxentricitate 2 and
            ' Scalare 50 give a factor of 0.04, so a GetNormal of 25 moves its point by 1.
            Dim Scalare As Double = grafica.ValoareFunctieinCentrulBarei
            If UnitConversions.ForceRecalc Then
                Scalare = grafica.ValoareFunctieinNoduri
            End If

            If LateralPileDrawing.DrawingSettings.BaseUnitIndex = 0 Then
                ' With ForceRecalc set, a red cap plot is drawn first with the same values, scale
                ' and offset. The regular plot in the layer colour then follows at the same place.
                If UnitConversions.ForceRecalc Then RenderPlotMxCap(rX, rY, Pozitie, RELatii.plotCap, EXxentricitate / Scalare, contorPlot * EXxentricitate * BinaryResources.GetInt(1), Color.Red)
                ' The colour comes from the GroundLayers entry at the same index used to read the
                ' Atribut flag.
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

        ' Both branches make the same RenderPlotPaxialOnX call, so BaseUnitIndex does not change
        ' this plot. Its colour entry index differs from its flag index. contorPlot is not
        ' advanced because no plot follows.
        If Atribut(BinaryResources.GetInt(172)) Then
            If LateralPileDrawing.DrawingSettings.BaseUnitIndex = 0 Then
                RenderPlotPaxialOnX(rX, rY, Pozitie, RELatii.plotCap, EXxentricitate / grafica.PaxialOnX, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(82)).LinePen.Color)
            Else
                RenderPlotPaxialOnX(rX, rY, Pozitie, RELatii.plotCap, EXxentricitate / grafica.PaxialOnX, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(82)).LinePen.Color)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same sequence as renderPlotMQdx, but the per-point values come from RELatii.plotCapNon. The
    ''' first plot's default divisor is ValoareFunctieinCentrulElementului.
    ''' </summary>
    Friend Sub renderPlotMQdxNonFEM(ByVal rX As Object, ByVal rY As Object, ByVal Pozitie As Object, ByVal RELatii As Object, ByVal EXxentricitate As Object, ByVal Atribut As Object, ByVal grafica As Object)


        Dim contorPlot As Integer = BinaryResources.GetInt(1)

        If Atribut(BinaryResources.GetInt(19)) Then

            Dim Scalare As Double = grafica.ValoareFunctieinCentrulElementului
            If UnitConversions.ForceRecalc Then
                Scalare = grafica.ValoareFunctieinNoduri
            End If

            If LateralPileDrawing.DrawingSettings.BaseUnitIndex = 0 Then
                ' As in renderPlotMQdx, the red cap plot appears only when ForceRecalc is set, and
                ' in that case Scalare already holds the node value.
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

        ' The axial plot again ignores BaseUnitIndex and is drawn last.
        If Atribut(BinaryResources.GetInt(172)) Then
            If LateralPileDrawing.DrawingSettings.BaseUnitIndex = 0 Then
                RenderPlotPaxialOnX(rX, rY, Pozitie, RELatii.plotCapNon, EXxentricitate / grafica.PaxialOnX, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(82)).LinePen.Color)
            Else
                RenderPlotPaxialOnX(rX, rY, Pozitie, RELatii.plotCapNon, EXxentricitate / grafica.PaxialOnX, contorPlot * EXxentricitate * BinaryResources.GetInt(1), UnitConversions.GroundLayers(BinaryResources.GetInt(82)).LinePen.Color)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills Me123.colors with one colour in two consecutive runs of ByCount points, one for each
    ''' row of a strip. Each point takes three slots, with R, G and B each divided by the same
    ''' GetDouble(669) divisor. nod advances by GetInt(2) per point.
    ''' </summary>
    Public Sub SetGraphicsIntColor(ByRef Me123 As HelixPile.GraphicsObjectInt, ByRef ByCount As Integer, ByRef ByColor As System.Drawing.Color)

        Dim nod = BinaryResources.GetInt(1) 'current point
        For i As Integer = BinaryResources.GetInt(1) To ByCount - BinaryResources.GetInt(0)
            Me123.colors(nod) = ByColor.R / BinaryResources.GetDouble(669)
            Me123.colors(nod + BinaryResources.GetInt(0)) = ByColor.G / BinaryResources.GetDouble(669)
            Me123.colors(nod + BinaryResources.GetInt(3)) = ByColor.B / BinaryResources.GetDouble(669)
            nod = nod + BinaryResources.GetInt(2)
        Next

        ' nod is not reset, so this loop writes the second row's colours straight after the first
        ' row's.
        For i As Integer = BinaryResources.GetInt(1) To ByCount - BinaryResources.GetInt(0)
            Me123.colors(nod) = ByColor.R / BinaryResources.GetDouble(669)
            Me123.colors(nod + BinaryResources.GetInt(0)) = ByColor.G / BinaryResources.GetDouble(669)
            Me123.colors(nod + BinaryResources.GetInt(3)) = ByColor.B / BinaryResources.GetDouble(669)
            nod = nod + BinaryResources.GetInt(2)
        Next

    End Sub

End Module
