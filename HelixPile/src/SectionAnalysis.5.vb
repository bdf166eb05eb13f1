' Renders a section state onto a GDI+ Graphics surface: the outline slice, shear reinforcement,
' main and secondary rebar points, extra slices, and optional plastic-point marker, dimensions and
' moment axis. The unrotated routines map model coordinates to pixels as originX + (x - info.Left)
' * scale and originY + (info.Top - y) * scale, so model y grows upward while screen y grows
' downward. The rotated-plan routines instead build a Polygon from the first contour and rotate
' it, and they place each bar by multiplying its coordinates by a span value, rotating them, and
' offsetting them from a reference pixel. Positioned bars keep a GraphicsPath on their RebarPoint,
' created on first draw and handed to SlabDesign.Draw_Rebar. Fixed colours separate the layers:
' black, dark green or per-bar tint for main bars, dark violet for secondary bars, and crimson for
' extra slices.
Imports System.Drawing.Drawing2D

Partial Friend Module SectionAnalysis

    Partial Public Class SectionState

        ''' <summary>
        ''' Draws in layers so later items paint over earlier ones: outline, shear bars, main bars,
        ''' secondary bars, extra slices, then the optional markers. Because path is ByRef, a path
        ''' created here is returned to the caller.
        ''' </summary>
        Public Sub Draw(ByRef gr As Graphics, ByRef fill As Boolean, ByRef showDimensions As Boolean, ByRef scale As Double, ByRef originX As Integer, ByRef originY As Integer,
                                ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef path As GraphicsPath, ByRef stageIndex As Integer, ByRef showMomentAxis As Boolean, ByRef showPlasticPoint As Boolean)

            ' The new path reaches the caller through ByRef, so disposing it is left to the
            ' caller.
            If path Is Nothing Then path = New GraphicsPath

            ' When the section type equals this resource integer, the outline is filled saddle
            ' brown; otherwise drawMe chooses its own colour.
            If Me.Type = BinaryResources.GetInt(21) Then
                Me.Slice.drawMe(gr, fill, originX, originY, scale, info, path, Color.SaddleBrown)
            Else
                Me.Slice.drawMe(gr, fill, originX, originY, scale, info, path)
            End If

            ' rebarScale is position-independent bar size, kept apart from scale, which still
            ' governs where bars are placed.
            Dim rebarScale As Double = scale
            ' One flag, converted from an integer resource to Boolean, decides for every bar
            ' whether its own Tint or the fixed colour passed in is used.
            Dim useTint As Boolean = BinaryResources.GetInt(1)
            For Each shearRebar As SliceGroup In Me.ShearRebars
                ' Shear groups are drawn before the floor below is applied, so they get rebarScale
                ' equal to scale.
                DrawShearRebar(gr, shearRebar, useTint, originX, originY, scale, rebarScale, info)
            Next
            If Me.Rebars IsNot Nothing Then
                ' Math.Max sets a lower bound on bar size: if scale were 0.5 and this resource
                ' value were larger, bars would use the resource value while positions still use
                ' 0.5. The same bound is applied again before secondary bars so it holds even when
                ' Rebars is Nothing.
                rebarScale = Math.Max(rebarScale, BinaryResources.GetDouble(11))
                For rebarIdx = BinaryResources.GetInt(1) To Me.Rebars.GetUpperBound(BinaryResources.GetInt(1))
                    ' A bar is drawn if its Index equals the resource value or matches stageIndex.
                    ' For stageIndex 3, a bar with Index 3 is drawn, and a bar with Index 5 is
                    ' skipped unless 5 equals that resource value. VB's Or evaluates both sides.
                    If Me.Rebars(rebarIdx).Index = BinaryResources.GetInt(1) Or stageIndex = Me.Rebars(rebarIdx).Index Then
                        DrawPositionedRebar(gr, Me.Rebars(rebarIdx), useTint, originX, originY, scale, rebarScale, info, Color.Black)
                    End If
                Next
            End If

            If Me.SecondaryRebars IsNot Nothing Then
                rebarScale = Math.Max(rebarScale, BinaryResources.GetDouble(11))
                ' Secondary bars use the same stage filter as main bars and differ only in their
                ' dark violet colour.
                For secondaryIdx = BinaryResources.GetInt(1) To Me.SecondaryRebars.GetUpperBound(BinaryResources.GetInt(1))
                    If Me.SecondaryRebars(secondaryIdx).Index = BinaryResources.GetInt(1) Or stageIndex = Me.SecondaryRebars(secondaryIdx).Index Then
                        DrawPositionedRebar(gr, Me.SecondaryRebars(secondaryIdx), useTint, originX, originY, scale, rebarScale, info, Color.DarkViolet)
                    End If
                Next
            End If

            If Me.Slices IsNot Nothing Then

                ' One scratch path is reused for every slice. It is reset before each draw so that
                ' only that slice's figure is appended to the caller's path, and it is disposed
                ' once after the loop.
                Dim slicePath As New System.Drawing.Drawing2D.GraphicsPath

                For sliceIdx = BinaryResources.GetInt(1) To Me.Slices.Count - BinaryResources.GetInt(0)
                    slicePath.Reset()
                    Me.Slices.Item(sliceIdx).drawMe(gr, fill, originX, originY, scale, info, slicePath, Color.Crimson)
                    ' The second argument of AddPath is the connect flag, converted from an
                    ' integer resource. It decides whether the appended figure joins the last
                    ' figure already in path.
                    path.AddPath(slicePath, BinaryResources.GetInt(0))
                Next
                slicePath.Dispose()
            End If


            ' The markers come last so that they stay visible above the bars and slices.
            If showPlasticPoint = True Then
                DrawPlasticPointAndAxis(gr, Color.DarkGreen, originX, originY, scale, info)
            End If

            If showDimensions = True Then
                DrawDimensions(gr, originX, originY, scale, info)
            End If

            If showMomentAxis = True Then
                DrawMomentAxis(gr, scale, originX, originY, info)
            End If

        End Sub
        ''' <summary>
        ''' This overload passes rebar.X and rebar.Y straight to Draw_Rebar, so it expects them
        ''' already in pixels. It neither creates nor passes rebar.Path.
        ''' </summary>
        Public Sub DrawPositionedRebar(ByRef gr As Graphics, ByRef rebar As RebarPoint, ByRef useTint As Boolean, ByRef barColor As Color)
            If useTint = False Then
                SlabDesign.Draw_Rebar(gr, rebar.NodeMaterial, rebar.X, rebar.Y, BinaryResources.GetDouble(85), barColor)

            Else
                SlabDesign.Draw_Rebar(gr, rebar.NodeMaterial, rebar.X, rebar.Y, BinaryResources.GetDouble(85), rebar.Tint)


            End If
        End Sub


        ''' <summary>
        ''' Both branches compute the same pixel position; only the colour differs. Example: origin
        ''' (100, 50), info.Left 0, info.Top 10, scale 20 and a bar at (2, 3) give x = 100 + 2*20 =
        ''' 140 and y = 50 + (10-3)*20 = 190. Assigning to Integer rounds to the nearest value, with
        ''' ties going to the even number.
        ''' </summary>
        Public Sub DrawPositionedRebar(ByRef gr As Graphics, ByRef rebar As RebarPoint, ByRef useTint As Boolean, ByRef originX As Integer, ByRef originY As Integer, ByRef scale As Double, ByRef barScale As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef barColor As Color)

            ' The path is created once and stored on the RebarPoint, so later calls reuse the same
            ' object.
            If rebar.Path Is Nothing Then rebar.Path = New System.Drawing.Drawing2D.GraphicsPath

            If useTint = False Then
                Dim x As Integer = originX + (rebar.X - info.Left) * scale
                Dim y As Integer = originY + (info.Top - rebar.Y) * scale

                SlabDesign.Draw_Rebar(gr, rebar.NodeMaterial, x, y, barScale, barColor, rebar.Path)

            Else

                Dim x As Integer = originX + (rebar.X - info.Left) * scale
                Dim y As Integer = originY + (info.Top - rebar.Y) * scale

                SlabDesign.Draw_Rebar(gr, rebar.NodeMaterial, x, y, barScale, rebar.Tint, rebar.Path)


            End If
        End Sub
        ''' <summary>
        ''' A Nothing array draws nothing; otherwise each element goes through the positioned
        ''' overload with the same transform and colour.
        ''' </summary>
        Public Sub DrawPositionedRebars(ByRef gr As Graphics, ByRef rebarList() As RebarPoint, ByRef useTint As Boolean, ByRef originX As Integer, ByRef originY As Integer, ByRef scale As Double, ByRef barScale As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef barColor As Color)
            If rebarList IsNot Nothing Then
                For idx As Integer = BinaryResources.GetInt(1) To rebarList.GetUpperBound(BinaryResources.GetInt(1))
                    DrawPositionedRebar(gr, rebarList(idx), useTint, originX, originY, scale, barScale, info, barColor)
                Next
            End If
        End Sub

        ''' <summary>
        ''' The outline is drawn into Me.Outline. The reference point (refX, refY) is then converted
        ''' to pixels, and the bars are placed relative to it. settings.XScale is used for both
        ''' axes, so x and y share one scale.
        ''' </summary>
        Public Sub DrawRotatedPlanFull(ByRef gr As Graphics, ByRef originX As Integer, ByRef originY As Integer, ByRef scale As Double, ByRef factor As Double, ByRef angle As Double, ByRef settings As GraphDrawing2.GraphSettings, ByRef refX As Double, ByRef refY As Double, ByRef section As SectionModule.ConcreteSection)

            Me.DrawRotatedPlan(gr, originX, originY, scale, factor, angle, settings, refX, refY, Me.Outline)

            Dim pointX As Integer = originX + (refX - settings.Xmin) * settings.XScale
            Dim pointY As Integer = originY + (settings.Ymax - refY) * settings.XScale

            Dim barColor As Color = Color.Black

            ' GFRP sections show their main bars in dark green instead of black.
            If section.UseGFRP Then barColor = Color.DarkGreen

            ' The same product serves as both the position scale and the bar size for the rotated
            ' bars.
            Dim barScale As Double = settings.XScale * factor

            Me.DrawPositionedRebarsRotated(gr, Me.Rebars, BinaryResources.GetInt(1), pointX, pointY, barScale, barScale, angle, barColor)
            ' Steel beams take the project-wide GeneralInfo rather than an info argument.
            Me.DrawPositionedSteelBeamsRotated(gr, section.SteelBeams, BinaryResources.GetInt(1), pointX, pointY, barScale, barScale, angle, CountryLookup.Project3D.GeneralInfo)

            ' Secondary bars are rotated by a resource angle minus angle, so they turn opposite to
            ' the main bars as angle changes.
            Me.DrawPositionedRebarsRotated(gr, Me.SecondaryRebars, BinaryResources.GetInt(1), pointX, pointY, barScale, barScale, BinaryResources.GetDouble(12) - angle, Color.DarkViolet)
        End Sub
        ''' <summary>
        ''' pointX and pointY are already pixels, so no settings mapping is needed. Bar positions
        ''' use scale and bar size uses barScale. Shear groups are drawn last here, whereas Draw
        ''' draws them before the main bars.
        ''' </summary>
        Public Sub DrawRotatedPlanFullAtPoint(ByRef gr As Graphics, ByRef pointX As Integer, ByRef pointY As Integer, ByRef scale As Double, ByRef factor As Double, ByRef angle As Double, ByRef barScale As Double, ByRef section As SectionModule.ConcreteSection)

            Me.DrawRotatedPlanAtPoint(gr, pointX, pointY, scale, factor, angle)

            Dim barColor As Color = Color.Black

            If section.UseGFRP Then barColor = Color.DarkGreen

            Me.DrawPositionedRebarsRotated(gr, Me.Rebars, BinaryResources.GetInt(1), pointX, pointY, scale, barScale, angle, barColor)
            Me.DrawPositionedSteelBeamsRotated(gr, section.SteelBeams, BinaryResources.GetInt(1), pointX, pointY, barScale, scale, angle, CountryLookup.Project3D.GeneralInfo)
            Me.DrawPositionedRebarsRotated(gr, Me.SecondaryRebars, BinaryResources.GetInt(1), pointX, pointY, scale, barScale, BinaryResources.GetDouble(12) - angle, Color.DarkViolet)


            For Each shearRebar As SliceGroup In Me.ShearRebars
                DrawShearRebarAtRefPoint(gr, shearRebar, BinaryResources.GetInt(1), pointX, pointY, scale, barScale, angle)
            Next

        End Sub
        ''' <summary>
        ''' Builds a Polygon from the nodes of the first contour of Me.Slice, each passed through
        ''' clone(), and rotates only that polygon. The two branches differ only in fill colour. A
        ''' Nothing path is replaced and returned through ByRef.
        ''' </summary>
        Public Sub DrawRotatedPlan(ByRef gr As Graphics, ByRef originX As Integer, ByRef originY As Integer, ByRef scale As Double, ByRef factor As Double, ByRef angle As Double, ByRef settings As GraphDrawing2.GraphSettings, ByRef refX As Double, ByRef refY As Double, ByRef path As GraphicsPath)
            Dim plan As New Polygon
            If path Is Nothing Then
                path = New GraphicsPath
            End If
            ' The loop runs from the index given by GetInt(1) to Count minus GetInt(0), which are
            ' the same bounds the extra-slice loop in Draw uses.
            For nodeIdx = BinaryResources.GetInt(1) To Me.Slice.Contours(BinaryResources.GetInt(0)).Nodes.Count - BinaryResources.GetInt(0)
                Dim node As New HelixPile.sNodeCl
                plan.Nodes.Add(Me.Slice.Contours(BinaryResources.GetInt(0)).Nodes(nodeIdx).clone())
            Next
            ' Rotation is applied before drawing, so sDrawPolygonCustomScale receives
            ' already-rotated nodes.
            plan.rotate(angle)
            If Me.Type = BinaryResources.GetInt(21) Then
                plan.FillColor = Color.SaddleBrown
                plan.sDrawPolygonCustomScale(Pens.Black, gr, originX, originY, scale, settings, path, refX, refY, factor)
            Else
                plan.FillColor = Color.LightGray
                plan.sDrawPolygonCustomScale(Pens.Black, gr, originX, originY, scale, settings, path, refX, refY, factor)
            End If
        End Sub
        ''' <summary>
        ''' Same polygon construction as DrawRotatedPlan, but the path is local and disposed at the
        ''' end, so no outline is kept for the caller.
        ''' </summary>
        Public Sub DrawRotatedPlanAtPoint(ByRef gr As Graphics, ByRef pointX As Integer, ByRef pointY As Integer, ByRef scale As Double, ByRef factor As Double, ByRef angle As Double)
            Dim plan As New Polygon
            Dim path As New GraphicsPath
            For nodeIdx = BinaryResources.GetInt(1) To Me.Slice.Contours(BinaryResources.GetInt(0)).Nodes.Count - BinaryResources.GetInt(0)
                Dim node As New HelixPile.sNodeCl
                plan.Nodes.Add(Me.Slice.Contours(BinaryResources.GetInt(0)).Nodes(nodeIdx).clone())
            Next
            plan.rotate(angle)
            If Me.Type = BinaryResources.GetInt(21) Then
                plan.FillColor = Color.SaddleBrown
                plan.sDrawPolygonCustomScaleAtReferencePoint(Pens.Black, gr, pointX, pointY, scale, path, factor)
            Else
                plan.FillColor = Color.LightGray
                plan.sDrawPolygonCustomScaleAtReferencePoint(Pens.Black, gr, pointX, pointY, scale, path, factor)
            End If
            path.Dispose()
        End Sub
        ''' <summary>
        ''' The bar position is multiplied by the Span of CountryLookup.GeneralInfo(). It is then
        ''' rotated by angle about the point whose coordinates are both GetDouble(8), and offset
        ''' from originX and originY. The rotated y is added, not flipped as in the unrotated
        ''' mapping.
        ''' </summary>
        Public Sub DrawPositionedRebarRotated(ByRef gr As Graphics, ByRef rebar As RebarPoint, ByRef useTint As Boolean, ByRef originX As Integer, ByRef originY As Integer, ByRef scale As Double, ByRef barScale As Double, ByRef angle As Double, ByRef barColor As Color)
            If rebar.Path Is Nothing Then rebar.Path = New System.Drawing.Drawing2D.GraphicsPath
            Dim rotatedX As Double = rebar.X * CountryLookup.GeneralInfo().Span
            Dim rotatedY As Double = rebar.Y * CountryLookup.GeneralInfo().Span

            ' rotatedX and rotatedY are passed in and read back afterwards as the rotated
            ' position.
            GeometryHelpers.Rotate_Coordinates(rotatedX, rotatedY, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), angle)

            If useTint = False Then
                Dim x As Integer = originX + rotatedX * scale
                Dim y As Integer = originY + rotatedY * scale


                SlabDesign.Draw_Rebar(gr, rebar.NodeMaterial, x, y, barScale, barColor, rebar.Path)
            Else

                Dim x As Integer = originX + rotatedX * scale
                Dim y As Integer = originY + rotatedY * scale

                SlabDesign.Draw_Rebar(gr, rebar.NodeMaterial, x, y, barScale, rebar.Tint, rebar.Path)
            End If
        End Sub
        ''' <summary>
        ''' Identical to the overload above, except that Span is read from the info argument instead
        ''' of the global GeneralInfo.
        ''' </summary>
        Public Sub DrawPositionedRebarRotated(ByRef gr As Graphics, ByRef rebar As RebarPoint, ByRef useTint As Boolean, ByRef originX As Integer, ByRef originY As Integer, ByRef scale As Double, ByRef barScale As Double, ByRef angle As Double, ByRef barColor As Color, ByRef info As ProjectInfoHelper.ProjectInfo2)
            If rebar.Path Is Nothing Then rebar.Path = New System.Drawing.Drawing2D.GraphicsPath
            Dim rotatedX As Double = rebar.X * info.Span
            Dim rotatedY As Double = rebar.Y * info.Span

            GeometryHelpers.Rotate_Coordinates(rotatedX, rotatedY, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), angle)

            If useTint = False Then
                Dim x As Integer = originX + rotatedX * scale
                Dim y As Integer = originY + rotatedY * scale


                SlabDesign.Draw_Rebar(gr, rebar.NodeMaterial, x, y, barScale, barColor, rebar.Path)
            Else

                Dim x As Integer = originX + rotatedX * scale
                Dim y As Integer = originY + rotatedY * scale

                SlabDesign.Draw_Rebar(gr, rebar.NodeMaterial, x, y, barScale, rebar.Tint, rebar.Path)
            End If
        End Sub
        ''' <summary>
        ''' This loop calls the info-taking rotated overload for each element; a Nothing array draws
        ''' nothing.
        ''' </summary>
        Public Sub DrawPositionedRebarsRotated(ByRef gr As Graphics, ByRef rebarList() As RebarPoint, ByRef useTint As Boolean, ByRef originX As Integer, ByRef originY As Integer, ByRef scale As Double, ByRef barScale As Double, ByRef angle As Double, ByRef barColor As Color, ByRef info As ProjectInfoHelper.ProjectInfo2)
            If rebarList IsNot Nothing Then
                For idx As Integer = BinaryResources.GetInt(1) To rebarList.GetUpperBound(BinaryResources.GetInt(1))
                    DrawPositionedRebarRotated(gr, rebarList(idx), useTint, originX, originY, scale, barScale, angle, barColor, info)
                Next
            End If
        End Sub
        ''' <summary>
        ''' This loop calls the overload that reads Span from CountryLookup.GeneralInfo().
        ''' </summary>
        Public Sub DrawPositionedRebarsRotated(ByRef gr As Graphics, ByRef rebarList() As RebarPoint, ByRef useTint As Boolean, ByRef originX As Integer, ByRef originY As Integer, ByRef scale As Double, ByRef barScale As Double, ByRef angle As Double, ByRef barColor As Color)
            If rebarList IsNot Nothing Then
                For idx As Integer = BinaryResources.GetInt(1) To rebarList.GetUpperBound(BinaryResources.GetInt(1))
                    DrawPositionedRebarRotated(gr, rebarList(idx), useTint, originX, originY, scale, barScale, angle, barColor)
                Next
            End If
        End Sub
        ''' <summary>
        ''' The section argument is forwarded to each beam call; the overload below passes Nothing
        ''' instead.
        ''' </summary>
        Public Sub DrawPositionedSteelBeamsRotated(ByRef gr As Graphics, ByRef section As SectionModule.ConcreteSection, ByRef beams As List(Of SectionModule.PositionedSteelBeam), ByRef useTint As Boolean, ByRef originX As Integer, ByRef originY As Integer, ByRef barScale As Double, ByRef scale As Double, ByRef angle As Double, ByRef info As ProjectInfoHelper.ProjectInfo2)
            If beams IsNot Nothing Then
                For idx As Integer = BinaryResources.GetInt(1) To beams.Count - BinaryResources.GetInt(0)
                    DrawPositionedSteelBeamRotated(gr, section, beams.Item(idx), BinaryResources.GetInt(1), originX, originY, barScale, scale, angle, info)
                Next
            End If
        End Sub
        Public Sub DrawPositionedSteelBeamRotated(ByRef gr As Graphics, ByRef section As SectionModule.ConcreteSection, ByRef beam As SectionModule.PositionedSteelBeam, ByRef useTint As Boolean, ByRef originX As Integer, ByRef originY As Integer, ByRef barScale As Double, ByRef scale As Double, ByRef angle As Double, ByRef info As ProjectInfoHelper.ProjectInfo2)
            ' The drawn rotation is the beam section's own Rotation plus angle. originX, originY
            ' and scale go straight to Draw_SteelBeamSection with black outlines.
            SteelBeamXml.Draw_SteelBeamSection(beam.SteelSection, beam.SteelSection.Rotation + angle, gr, scale, originX, originY, Color.Black, Nothing, BinaryResources.GetInt(1), BinaryResources.GetDouble(8), BinaryResources.GetInt(1), Color.Black, Nothing)
        End Sub
        Public Sub DrawPositionedSteelBeamsRotated(ByRef gr As Graphics, ByRef beams As List(Of SectionModule.PositionedSteelBeam), ByRef useTint As Boolean, ByRef originX As Integer, ByRef originY As Integer, ByRef barScale As Double, ByRef scale As Double, ByRef angle As Double, ByRef info As ProjectInfoHelper.ProjectInfo2)
            If beams IsNot Nothing Then
                For idx As Integer = BinaryResources.GetInt(1) To beams.Count - BinaryResources.GetInt(0)
                    DrawPositionedSteelBeamRotated(gr, Nothing, beams.Item(idx), BinaryResources.GetInt(1), originX, originY, barScale, scale, angle, info)
                Next
            End If
        End Sub

        ''' <summary>
        ''' PlasticPoint is used directly as pixel coordinates. A yellow disc is drawn first, then
        ''' two pies in axisColor with the same sweep from two start angles, then a crosshair. Each
        ''' arm of the crosshair reaches GetDouble(11) times radius from the centre. The brush and
        ''' pen are disposed at the end.
        ''' </summary>
        Public Sub DrawPlasticPointAndAxis(ByRef gr As Graphics, ByRef axisColor As Color)
            Dim radius As Double = BinaryResources.GetDouble(60)
            Dim radiusPx As Integer = radius
            Dim brush As New SolidBrush(axisColor)
            Dim px As Single = PlasticPoint.x
            Dim py As Single = PlasticPoint.y
            ' The bounding box's corner sits radiusPx up and left of the point, and its sides are
            ' GetInt(3) times radiusPx. The disc uses the rounded radiusPx, while the crosshair
            ' uses the unrounded radius.
            gr.FillEllipse(Brushes.Yellow, px - radiusPx, py - radiusPx, BinaryResources.GetInt(3) * radiusPx, BinaryResources.GetInt(3) * radiusPx)
            gr.FillPie(brush, px - radiusPx, py - radiusPx, BinaryResources.GetInt(3) * radiusPx, BinaryResources.GetInt(3) * radiusPx, BinaryResources.GetFloat(20), BinaryResources.GetFloat(43))

            gr.FillPie(brush, px - radiusPx, py - radiusPx, BinaryResources.GetInt(3) * radiusPx, BinaryResources.GetInt(3) * radiusPx, BinaryResources.GetFloat(59), BinaryResources.GetFloat(43))

            Dim axisPen As New Pen(axisColor)
            gr.DrawLine(axisPen, px, CSng(py - BinaryResources.GetDouble(11) * radius), px, CSng(py + BinaryResources.GetDouble(11) * radius))
            gr.DrawLine(axisPen, CSng(px - BinaryResources.GetDouble(11) * radius), py, CSng(px + BinaryResources.GetDouble(11) * radius), py)
            axisPen.Dispose()
            brush.Dispose()

        End Sub

        ''' <summary>
        ''' Same marker as the pixel overload, but PlasticPoint is mapped from model coordinates
        ''' with the Left/Top transform used in Draw. The radius comes from GetDouble(85), the value
        ''' the pixel-only DrawPositionedRebar uses as its bar scale.
        ''' </summary>
        Public Sub DrawPlasticPointAndAxis(ByRef gr As Graphics, ByRef axisColor As Color, ByRef originX As Integer, ByRef originY As Integer, ByRef scale As Double, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Dim radius As Double = BinaryResources.GetDouble(85)
            Dim radiusPx As Integer = radius
            Dim brush As New SolidBrush(axisColor)
            Dim px As Single = originX + (PlasticPoint.x - info.Left) * scale
            Dim py As Single = originY + (info.Top - PlasticPoint.y) * scale
            gr.FillEllipse(Brushes.Yellow, px - radiusPx, py - radiusPx, BinaryResources.GetInt(3) * radiusPx, BinaryResources.GetInt(3) * radiusPx)
            gr.FillPie(brush, px - radiusPx, py - radiusPx, BinaryResources.GetInt(3) * radiusPx, BinaryResources.GetInt(3) * radiusPx, BinaryResources.GetFloat(20), BinaryResources.GetFloat(43))

            gr.FillPie(brush, px - radiusPx, py - radiusPx, BinaryResources.GetInt(3) * radiusPx, BinaryResources.GetInt(3) * radiusPx, BinaryResources.GetFloat(59), BinaryResources.GetFloat(43))

            Dim axisPen As New Pen(axisColor)
            gr.DrawLine(axisPen, px, CSng(py - BinaryResources.GetDouble(11) * radius), px, CSng(py + BinaryResources.GetDouble(11) * radius))
            gr.DrawLine(axisPen, CSng(px - BinaryResources.GetDouble(11) * radius), py, CSng(px + BinaryResources.GetDouble(11) * radius), py)
            axisPen.Dispose()
            brush.Dispose()
        End Sub

    End Class

End Module
