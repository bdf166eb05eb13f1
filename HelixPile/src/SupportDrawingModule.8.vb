Partial Friend Module SupportDrawingModule

    Partial Public Class BoringSectionRenderer
        ''' <summary>
        ''' Draws one boring as a column of stacked rectangles at X, one per layer, filled with that
        ''' layer's soil colour from regionList1 and outlined in black. Each layer is labelled with
        ''' its soil name, and every layer after the first also gets an elevation label to the right
        ''' of the column. An elevation EL maps to the pixel row Y + (VR.Ymax - EL) * VR.YScale. The
        ''' final column width is written back through SectionWidth.
        ''' </summary>
        Public Shared Sub DrawBoringSectionTableCustomX(ByRef g As Graphics, ByRef bor As BoringHelpers.Boring, VR As GraphDrawing2.GraphSettings, X As Double, Y As Double, ByRef Hatching As Boolean, ByRef transparency As Integer, ByRef Ft1 As Font, ByRef Ft2 As Font, ByRef SectionWidth As Integer, ByRef regionList1 As List(Of EarthPressure.SoilLayer2), ByRef generalInfo As ProjectInfoHelper.ProjectInfo2)
            Dim osPen As New Pen(Color.Black)
            osPen.Width = BinaryResources.GetFloat(0)
            Dim brush As New SolidBrush(Color.Black)
            Dim brush1 As New SolidBrush(Color.Black)
            Dim x1, y2, y_1i, ys2, drawY As Integer
            Dim str As String
            ' Despite its name, this value multiplies elevation differences to give pixel offsets,
            ' so a larger YScale stretches the column vertically.
            Dim UnitsPerPixel As Double = VR.YScale
            Dim NumSections As Integer = bor.Nlayers
            Dim Width As Integer = BinaryResources.GetInt(21)
            Dim units1 As Integer = generalInfo.UnitSystem
            Dim scale As Integer = BinaryResources.GetInt(15)
            ' The vertical step after a name is the font size plus a gap from BinaryResources;
            ' drawY is reset for each layer, so the step does not carry between layers.
            Dim deltaY As Integer = Ft1.Size + BinaryResources.GetFloat(6)
            Dim deltaYni As Integer = Ft2.Size + BinaryResources.GetFloat(6)
            Dim wy As Integer 'Espesor
            Dim DrawingHeight(NumSections + BinaryResources.GetInt(0) - 1) As Integer

            ' Draw Borings as a Rectangles
            y2 = Y - (VR.Ymax - bor.Layers(BinaryResources.GetInt(0)).EL) * UnitsPerPixel
            ' ys2 is the pixel row of VR.Ymin, the bottom of the graph window; the last layer's
            ' rectangle is sized down to it.
            ys2 = Math.Abs(VR.Ymax - VR.Ymin) * UnitsPerPixel + Y
            x1 = X

            ' The width is at least the BinaryResources minimum, widened to fit the boring name in
            ' Ft1, then padded. MeasureString returns a Single, which is converted to Integer on
            ' assignment.
            Width = Math.Max(Width, g.MeasureString(bor.Name, Ft1).Width)
            Width += BinaryResources.GetInt(42)
            ' SectionWidth is ByRef, so the caller receives the width actually used and can place
            ' the next element beside this column.
            SectionWidth = Width

            ' 1- Primer recorrido para calcular la altura de cada layer
            For c As Integer = BinaryResources.GetInt(0) To NumSections Step BinaryResources.GetInt(0)
                ' y2 is this layer's top edge in pixels. It replaces the value set before the
                ' loop.
                y2 = Y + (VR.Ymax - bor.Layers(c).EL) * UnitsPerPixel
                drawY = y2
                brush.Color = regionList1.Item(bor.Layers(c).SoilTypeIndex).Color
                If Hatching Then
                    ' With Hatching on, only the alpha is replaced by transparency; the soil
                    ' colour's RGB is kept.
                    brush.Color = Color.FromArgb(transparency, brush.Color.R, brush.Color.G, brush.Color.B)
                End If

                ' Every layer except the last is as tall as the gap to the next layer's top, but
                ' never less than a BinaryResources minimum, so thin layers stay visible. Example:
                ' EL 10 over EL 7 with YScale 5 gives (10 - 7) * 5 = 15 pixels.
                If c < NumSections Then
                    wy = Math.Max(BinaryResources.GetDouble(8), (bor.Layers(c).EL - bor.Layers(c + BinaryResources.GetInt(0)).EL) * UnitsPerPixel)

                    ' A layer that starts above VR.Ymin but whose next layer starts below it is
                    ' cut off at Ymin, so its rectangle ends at the graph bottom.
                    If bor.Layers(c).EL > VR.Ymin And bor.Layers(c + BinaryResources.GetInt(0)).EL < VR.Ymin Then
                        ' si la siguiente capa es la última
                        wy = Math.Max(BinaryResources.GetDouble(8), (bor.Layers(c).EL - VR.Ymin) * UnitsPerPixel)
                    End If
                Else
                    ' The last layer runs from its top down to ys2, the graph bottom, and is at
                    ' least the BinaryResources minimum tall.
                    wy = Math.Max(BinaryResources.GetInt(1), ys2 - y2)
                End If

                ' A layer whose top lies below VR.Ymin gets no rectangle and no labels.
                If bor.Layers(c).EL >= VR.Ymin Then
                    g.FillRectangle(brush, x1, y2, Width, wy)
                    g.DrawRectangle(osPen, x1, y2, Width, wy)
                    If c > BinaryResources.GetInt(0) Then
                        ' The elevation label is the layer top EL, rounded to a BinaryResources
                        ' number of decimals, followed by a decoded string and generalInfo.Panel.
                        ' It is drawn just right of the column and raised by the font size so it
                        ' sits at the layer boundary.
                        Dim str1 As String = Math.Round(bor.Layers(c).EL, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61342) & generalInfo.Panel

                        g.DrawString(str1, Ft2, brush1, CSng(x1 + Width + BinaryResources.GetInt(3)), y2 - Ft2.Size)
                    End If

                    ' The name is placed down from the layer top by a BinaryResources fraction of
                    ' (wy - DrawingHeight(c)); the clamp on the next line keeps it from starting
                    ' above the layer top.
                    drawY = y2 + (wy - DrawingHeight(c)) * BinaryResources.GetDouble(17)
                    drawY = Math.Max(drawY, y2)

                    str = regionList1.Item(bor.Layers(c).SoilTypeIndex).Name

                    ' x is x1 plus Width divided by one BinaryResources value, minus another
                    ' BinaryResources fraction of the measured name width, so the name shifts left
                    ' by part of its own width.
                    g.DrawString(str, Ft1, brush1, x1 + (Width / BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(17) * g.MeasureString(str, Ft1).Width, drawY)

                    drawY += deltaY
                End If

            Next c

            'name at bottom
            If UnitConversions.ShowTextBoxes = False Then
                ' When text boxes are off, the boring name goes at the graph bottom, raised by a
                ' BinaryResources offset. Its x shift uses the character count times a
                ' BinaryResources value rather than the measured width.
                str = bor.Name
                y_1i = Y + (VR.Ymax - VR.Ymin) * UnitsPerPixel
                g.DrawString(str, Ft1, brush1, x1 + (Width / BinaryResources.GetDouble(11)) - str.Length * BinaryResources.GetDouble(100), y_1i - BinaryResources.GetInt(26))
            End If

        End Sub

        ''' <summary>
        ''' Draws a boring column like DrawBoringSectionTableCustomX, with these differences.
        ''' Colours and names come from projectDB.Sleeves. The column width is the caller's
        ''' SectionWidth. The bottom can extend past the last layer down to the boring's TotalDepth.
        ''' The name is drawn above the boring top instead of at the graph bottom.
        ''' </summary>
        Public Shared Sub DrawBoringSectionAtCustomX(ByRef g As Graphics, ByRef bor As BoringHelpers.Boring, VR As GraphDrawing2.GraphSettings, X As Double, Y As Double, ByRef Hatching As Boolean, ByRef transparency As Integer, ByRef Ft1 As Font, ByRef Ft2 As Font, ByRef SectionWidth As Integer, ByRef projectDB As CountryLookup.ProjectModel)
            Dim osPen As New Pen(Color.Black)
            osPen.Width = BinaryResources.GetFloat(0)
            Dim brush As New SolidBrush(Color.Black)
            Dim brush1 As New SolidBrush(Color.Black)
            Dim x1, y2, y_1i, ys2, drawY As Integer
            Dim str As String
            Dim UnitsPerPixel As Double = VR.YScale
            Dim NumSections As Integer = bor.Nlayers
            Dim Width As Integer = BinaryResources.GetInt(21)
            Dim units1 As Integer = projectDB.GeneralInfo.UnitSystem
            Dim scale As Integer = BinaryResources.GetInt(15)
            Dim deltaY As Integer = Ft1.Size + BinaryResources.GetFloat(6)
            Dim deltaYni As Integer = Ft2.Size + BinaryResources.GetFloat(6)
            Dim wy As Integer 'Espesor
            Dim DrawingHeight(NumSections + BinaryResources.GetInt(0) - 1) As Integer

            ' Draw Borings as a Rectangles
            y2 = Y - (VR.Ymax - bor.Layers(BinaryResources.GetInt(0)).EL) * UnitsPerPixel
            x1 = X

            Width = Math.Max(Width, g.MeasureString(bor.Name, Ft1).Width)
            Width += BinaryResources.GetInt(42)
            ' The column takes the caller's SectionWidth, replacing the width measured just above,
            ' so it matches columns drawn with that same width.
            Width = SectionWidth

            Dim ymin As Double = VR.Ymin
            ' _prof is the elevation span from the first layer's top to the last layer's top.
            Dim _prof As Double = bor.Layers(BinaryResources.GetInt(0)).EL - bor.Layers(NumSections).EL
            Dim isDrawingPosibleLevel As Boolean
            ' When TotalDepth is set and reaches deeper than that span, the drawing bottom moves
            ' to the boring's own bottom. Example: top EL 100, last layer top EL 85 and TotalDepth
            ' 25 give _prof 15, so ymin = 100 - 25 = 75 instead of VR.Ymin.
            If bor.TotalDepth IsNot Nothing AndAlso bor.TotalDepth > _prof Then
                isDrawingPosibleLevel = BinaryResources.GetInt(0) <> 0
                ymin = bor.Layers(BinaryResources.GetInt(0)).EL - bor.TotalDepth
            End If
            ' ys2 is the bottom pixel row from ymin, so the last layer stretches to the boring
            ' bottom when TotalDepth applies.
            ys2 = Math.Abs(VR.Ymax - ymin) * UnitsPerPixel + Y

            ' 1- Primer recorrido para calcular la altura de cada layer
            For c As Integer = BinaryResources.GetInt(0) To NumSections Step BinaryResources.GetInt(0)
                y2 = Y + (VR.Ymax - bor.Layers(c).EL) * UnitsPerPixel
                drawY = y2
                brush.Color = projectDB.Sleeves(bor.Layers(c).SoilTypeIndex).Color
                If Hatching Then
                    brush.Color = Color.FromArgb(transparency, brush.Color.R, brush.Color.G, brush.Color.B)
                End If

                If c < NumSections Then
                    wy = Math.Max(BinaryResources.GetDouble(8), (bor.Layers(c).EL - bor.Layers(c + BinaryResources.GetInt(0)).EL) * UnitsPerPixel)

                    ' Cuts a layer off at ymin when the next layer starts below ymin.
                    If bor.Layers(c).EL > VR.Ymin And bor.Layers(c + BinaryResources.GetInt(0)).EL < ymin Then
                        ' si la siguiente capa es la última
                        wy = Math.Max(BinaryResources.GetDouble(8), (bor.Layers(c).EL - ymin) * UnitsPerPixel)
                    End If
                Else
                    wy = Math.Max(BinaryResources.GetInt(1), ys2 - y2)
                End If

                ' Only layers whose top is at or above ymin are drawn.
                If bor.Layers(c).EL >= ymin Then
                    g.FillRectangle(brush, x1, y2, Width, wy)
                    g.DrawRectangle(osPen, x1, y2, Width, wy)
                    If c > BinaryResources.GetInt(0) Then
                        Dim str1 As String = Math.Round(bor.Layers(c).EL, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58771) & projectDB.GeneralInfo.Panel

                        g.DrawString(str1, Ft2, brush1, CSng(x1 + Width + BinaryResources.GetInt(3)), y2 - Ft2.Size)
                    End If

                    ' The name's measured height is used next to centre the text on the point
                    ' chosen within the layer.
                    Dim textSize As Single = g.MeasureString(projectDB.Sleeves(bor.Layers(c).SoilTypeIndex).Name, Ft1).Height

                    ' Same placement as the table variant, then raised by a BinaryResources
                    ' fraction of the text height; the clamp below keeps it inside the layer top.
                    drawY = y2 + (wy - DrawingHeight(c)) * BinaryResources.GetDouble(17) - BinaryResources.GetDouble(17) * textSize
                    drawY = Math.Max(drawY, y2)

                    str = projectDB.Sleeves(bor.Layers(c).SoilTypeIndex).Name

                    g.DrawString(str, Ft1, brush1, x1 + (Width / BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(17) * g.MeasureString(str, Ft1).Width, drawY)

                    drawY += deltaY
                End If

            Next c

            ' When the flag was set in the TotalDepth branch, the bottom elevation ymin is
            ' labelled at its pixel row, in the same style as the layer labels.
            If isDrawingPosibleLevel Then
                Dim str2 As String = Math.Round(ymin, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58771) & projectDB.GeneralInfo.Panel
                y2 = Y + (VR.Ymax - ymin) * UnitsPerPixel
                g.DrawString(str2, Ft2, brush1, CSng(x1 + Width + BinaryResources.GetInt(3)), y2 - Ft2.Size)
            End If

            'name at bottom
            If UnitConversions.ShowTextBoxes = False Then
                ' The name is placed above the first layer's top, raised by its measured height
                ' times a BinaryResources factor.
                str = bor.Name
                y_1i = Y + (VR.Ymax - bor.Layers(BinaryResources.GetInt(0)).EL) * UnitsPerPixel
                Width = Math.Max(Width, g.MeasureString(bor.Name, Ft1).Width)
                Dim nameHeight As Integer = g.MeasureString(bor.Name, Ft1).Height * BinaryResources.GetDouble(102)

                ' Width may have grown to the name width just above, so a name wider than
                ' SectionWidth gives a negative offset and starts left of X.
                g.DrawString(str, Ft1, brush1, CSng(X + ((SectionWidth - Width) / BinaryResources.GetDouble(11))), y_1i - nameHeight)
            End If

        End Sub

        ''' <summary>
        ''' Draws each boring in plan on a GMap control. Borings that pass the coordinate test are
        ''' placed at their latitude/longitude converted to control pixels. The others are drawn
        ''' with divergentPoint and maxBoringDiameterInPixels in the x/y arguments and the opposite
        ''' flag value.
        ''' </summary>
        Public Shared Sub DrawPlanBoringsLatLong(ByRef listaBor As List(Of BoringHelpers.Boring), ByRef g As Graphics, ByRef VR As GraphDrawing2.GraphSettings, ByRef HatchingSections As Boolean, ByRef transparency As Integer, ByRef regionList As ProjectInfoHelper.ProjectInfo2, ByRef gMapControl As GMap.NET.WindowsForms.GMapControl, ByRef divergentPoint As Integer, ByRef maxBoringDiameterInPixels As Integer)
            For c As Integer = BinaryResources.GetInt(0) To listaBor.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' The branch depends on comparing Latitude and Longitude each against the same
                ' BinaryResources value; both tests must pass.
                If If(listaBor.ElementAt(c).Latitude = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) And If(listaBor.ElementAt(c).Longitude = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                    Dim pointF As GMap.NET.GPoint = gMapControl.FromLatLngToLocal(New GMap.NET.PointLatLng(listaBor.ElementAt(c).Latitude, listaBor.ElementAt(c).Longitude))
                    listaBor.ElementAt(c).DrawPlan(g, VR, pointF.X, pointF.Y, regionList, BinaryResources.GetInt(0) <> 0)
                Else
                    ' The fallback passes divergentPoint and maxBoringDiameterInPixels where the
                    ' first branch passes map pixel coordinates.
                    listaBor.ElementAt(c).DrawPlan(g, VR, divergentPoint, maxBoringDiameterInPixels, regionList, BinaryResources.GetInt(1) <> 0)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The undrained shear strength (Su) of the soils of the section's boring, drawn as a bar graph beside
        ''' the section: one bar a layer, from the layer's top to the next layer's top (the last to the bottom of
        ''' the drawing), its length the layer's Su over the largest Su of the boring times the graph width.
        ''' Elevations are drawn as the boring is: y0 + (Ymax - EL) * yScale; the graph starts at topEL and at
        ''' x0 + xOffset.
        ''' </summary>
        Public Shared Sub DrawSuGraphs(ByRef g As Graphics, ByRef info As ProjectInfoHelper.ProjectInfo2, ByVal yScale As Double, ByVal topEL As Double,
                                       ByVal x0 As Integer, ByVal y0 As Integer, ByRef titleFont As Font, ByRef valueFont As Font, ByVal graphWidth As Integer,
                                       ByRef settings As GraphDrawing2.GraphSettings, ByRef section As SummaryTableBuilder.DesignSection, ByVal xOffset As Integer,
                                       ByRef project As CountryLookup.ProjectModel)
            ' The boring comes from the project by the section's BoringIndex; Su values come from
            ' the sleeve selected by each layer's SoilTypeIndex.
            Dim boring As BoringHelpers.Boring = project.Borings(section.BoringIndex)
            Dim n As Integer = boring.Nlayers()

            ' maxSu scans layers 1 through Nlayers and scales every bar.
            Dim maxSu As Double = 0
            For i As Integer = 1 To n
                maxSu = Math.Max(maxSu, project.Sleeves(boring.Layers(i).SoilTypeIndex).UndrainedShearStrength)
            Next
            ' When no layer has positive Su, nothing is drawn; this also stops the division by
            ' maxSu below from dividing by zero.
            If maxSu <= 0 Then Exit Sub

            Dim xg As Integer = x0 + xOffset
            ' yTop and yBottom use the same elevation-to-pixel mapping as the boring, so the bars
            ' line up with the layers drawn beside them.
            Dim yTop As Integer = CInt(y0 + (settings.Ymax - topEL) * yScale)
            Dim yBottom As Integer = CInt(y0 + (settings.Ymax - settings.Ymin) * yScale)
            Dim axisPen As New Pen(Color.Black)
            Dim barPen As New Pen(Color.DarkBlue)
            ' The fill is semi-transparent (alpha 80), so gridlines or hatching behind the bars
            ' stay visible.
            Dim barBrush As New SolidBrush(Color.FromArgb(80, Color.SteelBlue))
            Dim textBrush As New SolidBrush(Color.Black)

            ' The title sits one font height above the axis top.
            g.DrawString("Su", titleFont, textBrush, xg, yTop - titleFont.Height)
            g.DrawLine(axisPen, xg, yTop, xg, yBottom)
            For i As Integer = 1 To n
                ' Stops at the first layer whose top is below Ymin; later layers are not checked,
                ' so this expects layers ordered from the top down.
                If boring.Layers(i).EL < settings.Ymin Then Exit For
                Dim su As Double = project.Sleeves(boring.Layers(i).SoilTypeIndex).UndrainedShearStrength
                Dim y1 As Integer = CInt(y0 + (settings.Ymax - boring.Layers(i).EL) * yScale)
                Dim y2 As Integer = yBottom
                ' A bar ends at the next layer's top, but not below Ymin; the last layer runs to
                ' yBottom.
                If i < n Then y2 = CInt(y0 + (settings.Ymax - Math.Max(boring.Layers(i + 1).EL, settings.Ymin)) * yScale)
                ' Bar length is proportional to Su. Example: Su 40, maxSu 80 and graphWidth 120
                ' give 60 pixels.
                Dim w As Integer = CInt(su / maxSu * graphWidth)
                ' Bars with no length, or whose bottom is not below their top (for example after
                ' clamping at Ymin), are skipped.
                If w <= 0 Or y2 <= y1 Then Continue For
                g.FillRectangle(barBrush, xg, y1, w, y2 - y1)
                g.DrawRectangle(barPen, xg, y1, w, y2 - y1)
                ' The Su value, rounded to one decimal, is drawn 2 pixels right of the bar end and
                ' centred vertically on the bar.
                g.DrawString(CStr(Math.Round(su, 1)), valueFont, textBrush, xg + w + 2, CSng((y1 + y2) / 2 - valueFont.Height / 2))
            Next
        End Sub
    End Class

End Module
