' Renders concrete slab and T-beam cross-sections onto a GDI+ Graphics surface. Each drawing
' routine builds a closed polygon in local section coordinates, optionally rotates it, then scales
' and offsets it to the screen point x0/y0, fills and outlines it, and finally places
' reinforcement bars on top through Draw_Rebar. In local coordinates X runs through the section
' depth (from Height) and Y runs across the width (from FlangeWidth or WebThickness).
' Draw_TSlabSection hands bar placement to the three shared helpers at the end, which space bars
' evenly along a line and apply the same rotation, while the two rectangular routines place bars
' inline. All numeric factors, thresholds, array sizes and vertex indices come from
' BinaryResources lookups, so geometry and loop bounds depend on those values.
Option Strict Off
Option Explicit On
Imports System.Math

Partial Module SlabDesign
    ''' <summary>
    ''' Draws a rectangular slab section, Height by FlangeWidth, with its top (RStop) and bottom
    ''' (RSbot) bar groups. One uniform scale maps section units to pixels on both axes and also
    ''' sizes the bar symbols. The same vertex arrays drive both the fill and the outline, so the
    ''' two always coincide.
    ''' </summary>
    Public Sub Draw_SlabSection(ByRef gr As Graphics, ByRef section As SectionModule.ConcreteSection, ByRef angle As Double,
                                ByRef x0 As Integer, ByRef y0 As Integer, ByRef scale As Double,
                                ByRef fillColor As System.Drawing.Color, ByRef lineColor As System.Drawing.Color, ByRef dashed As Boolean, ByRef project As ProjectInfoHelper.ProjectInfo2)

        ' The brush and pen are created on each call and disposed as soon as the path is painted;
        ' the rebar drawing below uses neither.
        Dim fillBrush As SolidBrush = New SolidBrush(fillColor)
        Dim outlinePen As Pen = New Pen(lineColor)

        ' A dashed outline is chosen by casting a resource integer to a DashStyle value; otherwise
        ' the pen keeps its default solid style.
        If dashed Then
            outlinePen.DashStyle = CType(BinaryResources.GetInt(0), Drawing2D.DashStyle)
        End If

        Dim gp As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        ' unitScale starts from a resource constant and is replaced by the project's own Scale
        ' once UnitSystem reaches a resource threshold.
        Dim unitScale = BinaryResources.GetDouble(95)
        If project.UnitSystem >= BinaryResources.GetInt(3) Then unitScale = project.Scale
        Dim dpi = scale / unitScale
        Dim alfaRad As Double
        ' Local corner coordinates: X values are resource factors of Height and Y values are
        ' resource factors of FlangeWidth, so the outline is laid out relative to the local origin
        ' rather than the screen.
        Dim XYcoordinates(BinaryResources.GetInt(15) - 1), YYcoordinates(BinaryResources.GetInt(15) - 1) As Double
        XYcoordinates(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * section.Height
        XYcoordinates(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(17) * section.Height
        ' Corners copy each other's coordinates in pairs, so consecutive vertices form
        ' axis-aligned edges before any rotation.
        XYcoordinates(BinaryResources.GetInt(3)) = XYcoordinates(BinaryResources.GetInt(0))
        XYcoordinates(BinaryResources.GetInt(2)) = XYcoordinates(BinaryResources.GetInt(1))

        YYcoordinates(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * section.FlangeWidth
        YYcoordinates(BinaryResources.GetInt(0)) = YYcoordinates(BinaryResources.GetInt(1))
        YYcoordinates(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(17) * section.FlangeWidth
        YYcoordinates(BinaryResources.GetInt(2)) = YYcoordinates(BinaryResources.GetInt(3))

        ' Rotation is skipped when angle equals the resource constant. alfaRad then keeps its
        ' default, but it is read only inside the same angle test further down, so it is never
        ' used unset.
        If angle <> BinaryResources.GetDouble(8) Then
            ' alfaRad is angle scaled by a ratio of two resource constants, and it is the value
            ' both rotation helpers receive.
            alfaRad = angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            ' Corners are rotated in local coordinates before the x0/y0 offset is added, so the
            ' rotation does not depend on where the section sits on screen.
            GeometryHelpers.Rotate_CoordinatesMult(XYcoordinates, YYcoordinates, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), alfaRad)
        End If
        Dim XIcoord(BinaryResources.GetInt(15) - 1), YIcoord(BinaryResources.GetInt(15) - 1) As Integer
        Dim iur = BinaryResources.GetInt(1)
        ' Double results assigned to Integer elements are rounded by the implicit conversion that
        ' Option Strict Off permits, to the nearest integer with halves going to even. The start
        ' vertex is converted before the loop so that each pass can draw an edge from the previous
        ' vertex.
        XIcoord(iur) = x0 + XYcoordinates(iur) * scale
        YIcoord(iur) = y0 + YYcoordinates(iur) * scale
        Dim bfg As Integer = section.FlangeWidth * scale
        Dim ag As Integer = section.Height * scale
        Dim xg0 As Integer = XIcoord(iur)
        Dim yg0 As Integer = YIcoord(iur)
        ' Each pass converts one vertex to pixels, adds the edge from the previously converted
        ' vertex, and then makes this vertex the new start. The edges are therefore chained in
        ' index order.
        For iur = BinaryResources.GetInt(0) To BinaryResources.GetInt(2) Step BinaryResources.GetInt(0)
            XIcoord(iur) = x0 + XYcoordinates(iur) * scale
            YIcoord(iur) = y0 + YYcoordinates(iur) * scale
            gp.AddLine(xg0, yg0, XIcoord(iur), YIcoord(iur))
            xg0 = XIcoord(iur)
            yg0 = YIcoord(iur)
        Next iur
        ' The closing edge is added explicitly so that DrawPath outlines the last side too;
        ' FillPath would close the figure implicitly, but the outline would then miss that edge.
        gp.AddLine(xg0, yg0, XIcoord(BinaryResources.GetInt(1)), YIcoord(BinaryResources.GetInt(1)))

        ' The fill is painted before the outline so the outline stays visible, and both come
        ' before the bars so the bars appear above the concrete.
        gr.FillPath(fillBrush, gp)
        gr.DrawPath(outlinePen, gp)
        fillBrush.Dispose()
        outlinePen.Dispose()
        gp.Dispose()
        Dim xBar, yBar As Integer
        Dim spc, barsSpace As Double
        Dim xRot, yRot As Double
        'draw top rebar
        For iur = BinaryResources.GetInt(1) To section.RStop.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            ' A group is drawn only when its Position2 and the FlangeWidth both exceed the
            ' resource threshold. Here Position2 is the divisor that turns the width into the bar
            ' pitch spc.
            If section.RStop(iur).Position2 > BinaryResources.GetDouble(8) And section.FlangeWidth > BinaryResources.GetDouble(8) Then
                ' Example: FlangeWidth 1000 with Position2 5 gives spc = 200, so successive bars
                ' in this group are 200 section units apart across the width.
                spc = section.FlangeWidth / section.RStop(iur).Position2
                ' barsSpace starts at a resource factor of the width minus the same factor of spc.
                ' It then moves by spc per bar while it stays beyond the opposite edge, which is
                ' set by another resource factor of the width.
                barsSpace = BinaryResources.GetDouble(17) * section.FlangeWidth - BinaryResources.GetDouble(17) * spc
                ' Without rotation the depth position is the same for the whole group, so xBar is
                ' computed once here. Top groups use the negated offset, which mirrors the bottom
                ' groups about the local axis.
                xBar = x0 - (BinaryResources.GetDouble(17) * section.Height - section.RStop(iur).CentreCoord) * scale
                Do While barsSpace > BinaryResources.GetDouble(392) * section.FlangeWidth
                    ' yBar follows barsSpace. When angle is set, both pixel values are recomputed
                    ' below from rotated local coordinates, overriding this line and xBar.
                    yBar = y0 + barsSpace * scale
                    ' xRot/yRot hold the unrotated local position handed to Rotate_Coordinates,
                    ' and the rotated result is read back from these same variables.
                    xRot = -(BinaryResources.GetDouble(17) * section.Height - section.RStop(iur).CentreCoord)
                    yRot = barsSpace
                    If angle <> BinaryResources.GetDouble(8) Then
                        GeometryHelpers.Rotate_Coordinates(xRot, yRot, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), alfaRad)
                        xBar = x0 + xRot * scale
                        yBar = y0 + yRot * scale
                    End If
                    ' Bars are always drawn in black, regardless of fillColor, lineColor or
                    ' dashed, and at the same scale as the concrete.
                    Draw_Rebar(gr, section.RStop(iur).Bar, xBar, yBar, scale, Color.Black)
                    barsSpace -= spc
                Loop
            End If
        Next iur


        For iur = BinaryResources.GetInt(1) To section.RSbot.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            If section.RSbot(iur).Position2 > BinaryResources.GetDouble(8) And section.FlangeWidth > BinaryResources.GetDouble(8) Then
                spc = section.FlangeWidth / section.RSbot(iur).Position2
                barsSpace = BinaryResources.GetDouble(17) * section.FlangeWidth - BinaryResources.GetDouble(17) * spc
                ' Bottom groups repeat the top loop with the depth offset's sign flipped, so
                ' CentreCoord is measured inward from the opposite face.
                xBar = x0 + (BinaryResources.GetDouble(17) * section.Height - section.RSbot(iur).CentreCoord) * scale
                Do While barsSpace > BinaryResources.GetDouble(392) * section.FlangeWidth
                    yBar = y0 + barsSpace * scale
                    xRot = BinaryResources.GetDouble(17) * section.Height - section.RSbot(iur).CentreCoord
                    yRot = barsSpace
                    If angle <> BinaryResources.GetDouble(8) Then
                        GeometryHelpers.Rotate_Coordinates(xRot, yRot, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), alfaRad)
                        xBar = x0 + xRot * scale
                        yBar = y0 + yRot * scale
                    End If
                    Draw_Rebar(gr, section.RSbot(iur).Bar, xBar, yBar, scale, Color.Black)
                    barsSpace -= spc
                Loop
            End If
        Next iur


    End Sub

    ''' <summary>
    ''' Variant of Draw_SlabSection with independent scales: local X values use xScale and local Y
    ''' values use yScale, so the section can be stretched to fit a plot. Bar symbols are sized with
    ''' xScale only.
    ''' </summary>
    Public Sub Draw_SlabSectionDistortedScale(ByRef gr As Graphics, ByRef section As SectionModule.ConcreteSection, ByRef angle As Double,
                                 ByRef x0 As Integer, ByRef y0 As Integer, ByRef xScale As Double, ByRef yScale As Double,
                                 ByRef fillColor As System.Drawing.Color, ByRef lineColor As System.Drawing.Color, ByRef dashed As Boolean, ByRef project As ProjectInfoHelper.ProjectInfo2)

        Dim fillBrush As SolidBrush = New SolidBrush(fillColor)
        Dim outlinePen As Pen = New Pen(lineColor)

        If dashed Then
            outlinePen.DashStyle = CType(BinaryResources.GetInt(0), Drawing2D.DashStyle)
        End If

        Dim gp As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        Dim unitScale = BinaryResources.GetDouble(95)
        If project.UnitSystem >= BinaryResources.GetInt(3) Then unitScale = project.Scale
        Dim dpi = xScale / unitScale
        Dim alfaRad As Double
        Dim XYcoordinates(BinaryResources.GetInt(15) - 1), YYcoordinates(BinaryResources.GetInt(15) - 1) As Double
        XYcoordinates(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * section.Height
        XYcoordinates(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(17) * section.Height
        XYcoordinates(BinaryResources.GetInt(3)) = XYcoordinates(BinaryResources.GetInt(0))
        XYcoordinates(BinaryResources.GetInt(2)) = XYcoordinates(BinaryResources.GetInt(1))

        YYcoordinates(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * section.FlangeWidth
        YYcoordinates(BinaryResources.GetInt(0)) = YYcoordinates(BinaryResources.GetInt(1))
        YYcoordinates(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(17) * section.FlangeWidth
        YYcoordinates(BinaryResources.GetInt(2)) = YYcoordinates(BinaryResources.GetInt(3))

        If angle <> BinaryResources.GetDouble(8) Then
            alfaRad = angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            GeometryHelpers.Rotate_CoordinatesMult(XYcoordinates, YYcoordinates, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), alfaRad)
        End If
        Dim XIcoord(BinaryResources.GetInt(15) - 1), YIcoord(BinaryResources.GetInt(15) - 1) As Integer
        Dim iur = BinaryResources.GetInt(1)
        XIcoord(iur) = x0 + XYcoordinates(iur) * xScale
        YIcoord(iur) = y0 + YYcoordinates(iur) * yScale
        Dim bfg As Integer = section.FlangeWidth * xScale
        Dim ag As Integer = section.Height * yScale
        Dim xg0 As Integer = XIcoord(iur)
        Dim yg0 As Integer = YIcoord(iur)
        For iur = BinaryResources.GetInt(0) To BinaryResources.GetInt(2) Step BinaryResources.GetInt(0)
            ' Each vertex maps X through xScale and Y through yScale. Because the two scales are
            ' applied after rotation, a rotated rectangle becomes a parallelogram when they
            ' differ.
            XIcoord(iur) = x0 + XYcoordinates(iur) * xScale
            YIcoord(iur) = y0 + YYcoordinates(iur) * yScale
            gp.AddLine(xg0, yg0, XIcoord(iur), YIcoord(iur))
            xg0 = XIcoord(iur)
            yg0 = YIcoord(iur)
        Next iur
        gp.AddLine(xg0, yg0, XIcoord(BinaryResources.GetInt(1)), YIcoord(BinaryResources.GetInt(1)))

        gr.FillPath(fillBrush, gp)
        gr.DrawPath(outlinePen, gp)
        fillBrush.Dispose()
        outlinePen.Dispose()
        gp.Dispose()
        Dim xBar, yBar As Integer
        Dim spc, barsSpace As Double
        Dim xRot, yRot As Double
        'draw top rebar
        For iur = BinaryResources.GetInt(1) To section.RStop.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            If section.RStop(iur).Position2 > BinaryResources.GetDouble(8) And section.FlangeWidth > BinaryResources.GetDouble(8) Then
                spc = section.FlangeWidth / section.RStop(iur).Position2
                barsSpace = BinaryResources.GetDouble(17) * section.FlangeWidth - BinaryResources.GetDouble(17) * spc
                ' Placement is the same as in the uniform version, except that the depth offset
                ' uses xScale and the along-width position uses yScale, matching the outline
                ' mapping.
                xBar = x0 - (BinaryResources.GetDouble(17) * section.Height - section.RStop(iur).CentreCoord) * xScale
                Do While barsSpace > BinaryResources.GetDouble(392) * section.FlangeWidth
                    yBar = y0 + barsSpace * yScale
                    xRot = -(BinaryResources.GetDouble(17) * section.Height - section.RStop(iur).CentreCoord)
                    yRot = barsSpace
                    If angle <> BinaryResources.GetDouble(8) Then
                        GeometryHelpers.Rotate_Coordinates(xRot, yRot, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), alfaRad)
                        xBar = x0 + xRot * xScale
                        yBar = y0 + yRot * yScale
                    End If
                    ' Draw_Rebar receives xScale, so bar symbols follow the horizontal scale even
                    ' when yScale differs.
                    Draw_Rebar(gr, section.RStop(iur).Bar, xBar, yBar, xScale, Color.Black)
                    barsSpace -= spc
                Loop
            End If
        Next iur


        For iur = BinaryResources.GetInt(1) To section.RSbot.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            If section.RSbot(iur).Position2 > BinaryResources.GetDouble(8) And section.FlangeWidth > BinaryResources.GetDouble(8) Then
                spc = section.FlangeWidth / section.RSbot(iur).Position2
                barsSpace = BinaryResources.GetDouble(17) * section.FlangeWidth - BinaryResources.GetDouble(17) * spc
                ' The bottom-group depth offset is mirrored as in the uniform version and scaled
                ' with xScale.
                xBar = x0 + (BinaryResources.GetDouble(17) * section.Height - section.RSbot(iur).CentreCoord) * xScale
                Do While barsSpace > BinaryResources.GetDouble(392) * section.FlangeWidth
                    yBar = y0 + barsSpace * yScale
                    xRot = BinaryResources.GetDouble(17) * section.Height - section.RSbot(iur).CentreCoord
                    yRot = barsSpace
                    If angle <> BinaryResources.GetDouble(8) Then
                        GeometryHelpers.Rotate_Coordinates(xRot, yRot, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), alfaRad)
                        xBar = x0 + xRot * xScale
                        yBar = y0 + yRot * yScale
                    End If
                    Draw_Rebar(gr, section.RSbot(iur).Bar, xBar, yBar, xScale, Color.Black)
                    barsSpace -= spc
                Loop
            End If
        Next iur


    End Sub
    ''' <summary>
    ''' Draws the T-section in the specified location.
    ''' </summary>
    Public Sub Draw_TSlabSection(ByRef gr As Graphics, ByRef section As SectionModule.ConcreteSection, ByRef angle As Double,
                                 ByRef x0 As Integer, ByRef y0 As Integer, ByRef scale As Double, ByRef fillColor As System.Drawing.Color, ByRef project As ProjectInfoHelper.ProjectInfo2)

        Dim fillBrush As SolidBrush = New SolidBrush(fillColor)
        ' The T-section outline is always a solid black pen; this routine takes no line colour or
        ' dash option.
        Dim outlinePen As Pen = New Pen(Color.Black)
        Dim gp As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        Dim unitScale = BinaryResources.GetDouble(95)
        If project.UnitSystem >= BinaryResources.GetInt(3) Then unitScale = project.Scale
        Dim dpi = scale / unitScale
        Dim alfaRad As Double
        ' The T outline uses a larger vertex set. Flange corners come from FlangeWidth and
        ' FlangeThickness, web corners from WebThickness, and the bottom face from Height. X
        ' remains the depth axis and Y the width axis.
        Dim XYcoordinates(BinaryResources.GetInt(19) - 1), YYcoordinates(BinaryResources.GetInt(19) - 1) As Double
        XYcoordinates(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * section.Height
        XYcoordinates(BinaryResources.GetInt(0)) = XYcoordinates(BinaryResources.GetInt(1))
        ' The flange's inner face lies FlangeThickness deeper than the top face, and that is where
        ' the web joins.
        XYcoordinates(BinaryResources.GetInt(3)) = XYcoordinates(BinaryResources.GetInt(0)) + section.FlangeThickness
        XYcoordinates(BinaryResources.GetInt(2)) = XYcoordinates(BinaryResources.GetInt(3))
        XYcoordinates(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(17) * section.Height
        XYcoordinates(BinaryResources.GetInt(16)) = XYcoordinates(BinaryResources.GetInt(15))
        ' The last two vertices return to the flange inner face, first at web width and then at
        ' flange width, so the ring steps out from the web to the flange edge before it closes.
        XYcoordinates(BinaryResources.GetInt(17)) = XYcoordinates(BinaryResources.GetInt(2))
        XYcoordinates(BinaryResources.GetInt(18)) = XYcoordinates(BinaryResources.GetInt(2))

        YYcoordinates(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * section.FlangeWidth
        YYcoordinates(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(17) * section.FlangeWidth
        YYcoordinates(BinaryResources.GetInt(3)) = YYcoordinates(BinaryResources.GetInt(0))
        YYcoordinates(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(17) * section.WebThickness
        YYcoordinates(BinaryResources.GetInt(15)) = YYcoordinates(BinaryResources.GetInt(2))
        YYcoordinates(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(392) * section.WebThickness
        YYcoordinates(BinaryResources.GetInt(17)) = YYcoordinates(BinaryResources.GetInt(16))
        YYcoordinates(BinaryResources.GetInt(18)) = YYcoordinates(BinaryResources.GetInt(1))

        If angle <> BinaryResources.GetDouble(8) Then
            alfaRad = angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            GeometryHelpers.Rotate_CoordinatesMult(XYcoordinates, YYcoordinates, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), alfaRad)
        End If
        Dim XIcoord(BinaryResources.GetInt(19) - 1), YIcoord(BinaryResources.GetInt(19) - 1) As Integer
        Dim iur = BinaryResources.GetInt(1)
        XIcoord(iur) = x0 + XYcoordinates(iur) * scale
        YIcoord(iur) = y0 + YYcoordinates(iur) * scale
        Dim bfg As Integer = section.FlangeWidth * scale
        Dim ag As Integer = section.Height * scale
        Dim xg0 As Integer = XIcoord(iur)
        Dim yg0 As Integer = YIcoord(iur)
        ' The loop runs up to the last vertex index, and the closing edge then returns to the
        ' start, as in the rectangular version.
        For iur = BinaryResources.GetInt(0) To BinaryResources.GetInt(18) Step BinaryResources.GetInt(0)
            XIcoord(iur) = x0 + XYcoordinates(iur) * scale
            YIcoord(iur) = y0 + YYcoordinates(iur) * scale
            gp.AddLine(xg0, yg0, XIcoord(iur), YIcoord(iur))
            xg0 = XIcoord(iur)
            yg0 = YIcoord(iur)
        Next iur
        gp.AddLine(xg0, yg0, XIcoord(BinaryResources.GetInt(1)), YIcoord(BinaryResources.GetInt(1)))

        gr.FillPath(fillBrush, gp)
        gr.DrawPath(outlinePen, gp)
        fillBrush.Dispose()
        outlinePen.Dispose()
        gp.Dispose()

        For iur = BinaryResources.GetInt(1) To section.RStop.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            ' Top groups span the full FlangeWidth and sit CentreCoord in from the top face.
            ' Position2 is passed straight in as the bar count nBars, unlike the rectangular
            ' routines, where it divides the width into a pitch.
            DrawHorizontalReinforcementSet(gr, section.RStop(iur), BinaryResources.GetDouble(392) * section.Height + section.RStop(iur).CentreCoord, section.FlangeWidth, x0, y0, angle, alfaRad, scale, BinaryResources.GetDouble(8), section.RStop(iur).Position2)
        Next iur

        For iur = BinaryResources.GetInt(1) To section.RSbot.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            ' Bottom groups span only WebThickness and sit CentreCoord in from the bottom face.
            DrawHorizontalReinforcementSet(gr, section.RSbot(iur), BinaryResources.GetDouble(17) * section.Height - section.RSbot(iur).CentreCoord, section.WebThickness, x0, y0, angle, alfaRad, scale, BinaryResources.GetDouble(8), section.RSbot(iur).Position2)
        Next iur

        'Draw the inner flange reinforcement
        If section.Tsection_HasInnerFlangeReinf Then
            ' The bar line lies at the flange's inner face moved back by the base top group's
            ' CentreCoord, so these bars sit inside the flange overhangs. Its span is the overhang
            ' width less that same CentreCoord. Each call receives nBars divided by the same
            ' constant and converted to Integer.
            DrawHorizontalReinforcementLayer(gr, section.Tsection_InnerFlange, BinaryResources.GetDouble(392) * section.Height + section.FlangeThickness - section.RStop(BinaryResources.GetInt(1)).CentreCoord, (section.FlangeWidth - section.WebThickness) / BinaryResources.GetDouble(11) - section.RStop(BinaryResources.GetInt(1)).CentreCoord, x0, y0, angle, alfaRad, scale, section.FlangeWidth / BinaryResources.GetDouble(11) - section.WebThickness / BinaryResources.GetDouble(11) - section.RStop(BinaryResources.GetInt(1)).CentreCoord, section.Tsection_InnerFlange.nBars / BinaryResources.GetDouble(11))
            ' This call matches the previous one except that yOffset is exactly negated, so the
            ' two sets of bars land symmetrically on either side of the web.
            DrawHorizontalReinforcementLayer(gr, section.Tsection_InnerFlange, BinaryResources.GetDouble(392) * section.Height + section.FlangeThickness - section.RStop(BinaryResources.GetInt(1)).CentreCoord, (section.FlangeWidth - section.WebThickness) / BinaryResources.GetDouble(11) - section.RStop(BinaryResources.GetInt(1)).CentreCoord, x0, y0, angle, alfaRad, scale, -section.FlangeWidth / BinaryResources.GetDouble(11) + section.WebThickness / BinaryResources.GetDouble(11) + section.RStop(BinaryResources.GetInt(1)).CentreCoord, section.Tsection_InnerFlange.nBars / BinaryResources.GetDouble(11))
        End If

        'Draw the middle layer of the web
        If section.RSbot.GetUpperBound(BinaryResources.GetInt(1)) = 0 AndAlso section.Tsection_UseWeb2ndLayer Then
            ' This layer is drawn only when RSbot has a single group (upper bound 0). Its depth
            ' steps inward from the bottom face by the bottom group's CentreCoord, the shear bar
            ' diameter, the bottom bar diameter and this layer's own bar diameter.
            DrawHorizontalReinforcementLayer(gr, section.Tsection_Web2ndLayer, BinaryResources.GetDouble(17) * section.Height - section.RSbot(BinaryResources.GetInt(1)).CentreCoord - section.ShearRebar.Diameter - section.RSbot(BinaryResources.GetInt(1)).Bar.Diameter - section.Tsection_Web2ndLayer.Bar.Diameter, section.WebThickness, x0, y0, angle, alfaRad, scale, BinaryResources.GetDouble(8), section.Tsection_Web2ndLayer.nBars)
        End If


        ' Side bars are drawn only when they are enabled and their spacing exceeds the resource
        ' threshold.
        If section.Tsection_DefineSideBars And section.Tsection_RBspace > BinaryResources.GetDouble(8) Then
            Dim hfl As Double = section.Height - section.FlangeThickness
            iur = section.RSbot.GetUpperBound(BinaryResources.GetInt(1))
            ' bw is the depth of the innermost bottom layer: the last RSbot group, or the second
            ' web layer when that layer is active.
            Dim bw As Double = BinaryResources.GetDouble(17) * section.Height - section.RSbot(iur).CentreCoord
            If iur = 0 AndAlso section.Tsection_UseWeb2ndLayer Then
                bw = BinaryResources.GetDouble(17) * section.Height - section.RSbot(BinaryResources.GetInt(1)).CentreCoord - section.ShearRebar.Diameter - section.RSbot(BinaryResources.GetInt(1)).Bar.Diameter - section.Tsection_Web2ndLayer.Bar.Diameter
            End If
            ' tb is the depth of the flange's inner face. hfl is the signed run from the bottom
            ' layer up to it, and its sign sets the direction in which the side bars step.
            Dim tb As Double = BinaryResources.GetDouble(392) * section.Height + section.FlangeThickness
            hfl = tb - bw

            ' Int rounds toward negative infinity before Abs is applied, so a negative run counts
            ' one more bar than a positive run of the same size. For example, hfl 450 with spacing
            ' 100 gives 4, while hfl −450 gives Int(−4.5) = −5, which becomes 5.
            Dim naRebar As Integer = Abs(Int(hfl / section.Tsection_RBspace))

            ' The two calls differ only in yOffset, which is negated between them. This places one
            ' column of side bars just inside each web face, inset by the base bottom group's
            ' CentreCoord.
            DrawVerticalReinforcementAtSpace(gr, section.Tsection_RBside, bw, hfl, x0, y0, angle, alfaRad, scale, -section.WebThickness / BinaryResources.GetDouble(11) + section.RSbot(BinaryResources.GetInt(1)).CentreCoord, naRebar)
            DrawVerticalReinforcementAtSpace(gr, section.Tsection_RBside, bw, hfl, x0, y0, angle, alfaRad, scale, section.WebThickness / BinaryResources.GetDouble(11) - section.RSbot(BinaryResources.GetInt(1)).CentreCoord, naRebar)


        End If

    End Sub
    ''' <summary>
    ''' Places nBars bars of a RebarGroup evenly across a line of the given width at depth xPos,
    ''' keeping CentreCoord clear at both ends, and shifts the whole row by yOffset along the width.
    ''' Nothing is drawn unless nBars lies between two resource limits and the width left after the
    ''' edge clearance exceeds the threshold.
    ''' </summary>
    Public Sub DrawHorizontalReinforcementSet(ByRef gr As Graphics, ByRef bars As SectionModule.RebarGroup, ByRef xPos As Double, ByRef width As Double,
                                              ByRef x0 As Integer, ByRef y0 As Integer, ByRef angle As Double, ByRef alfaRad As Double,
                                              ByRef scale As Double, ByRef yOffset As Double, ByRef nBars As Integer)
        If nBars > BinaryResources.GetInt(1) And width - BinaryResources.GetDouble(11) * bars.CentreCoord > BinaryResources.GetDouble(8) And nBars < BinaryResources.GetInt(41) Then
            ' The pitch divides the clear width by nBars less a resource constant. Max keeps that
            ' divisor from falling below the same constant when the count is small.
            Dim barspace As Double = (width - BinaryResources.GetDouble(11) * bars.CentreCoord) / Max(nBars - BinaryResources.GetInt(0), BinaryResources.GetInt(0))
            ' startY is the first bar's across-width position: an edge position derived from
            ' width, moved inward by CentreCoord and then shifted by yOffset.
            Dim startY As Double = -(BinaryResources.GetDouble(17) * width - bars.CentreCoord) + yOffset
            ' Without rotation the depth pixel is the same for every bar, so it is set once; with
            ' a rotation, both pixels are recomputed for each bar.
            Dim xBarGlobal As Integer = x0 + xPos * scale
            Dim yBarGlobal As Integer
            Dim XYcoordinates As Double
            Dim YYcoordinates As Double
            Dim ix As Integer
            For ix = BinaryResources.GetInt(0) To nBars Step BinaryResources.GetInt(0)
                ' Each bar sits a whole number of pitches past startY, with the step count
                ' measured from the loop's starting constant.
                yBarGlobal = y0 + startY * scale + (ix - BinaryResources.GetInt(0)) * barspace * scale
                XYcoordinates = xPos
                YYcoordinates = startY + (ix - BinaryResources.GetInt(0)) * barspace
                If angle <> BinaryResources.GetDouble(8) Then
                    ' Bars rotate about the same local point as the section outline, so they stay
                    ' aligned with the concrete at any angle.
                    GeometryHelpers.Rotate_Coordinates(XYcoordinates, YYcoordinates, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), alfaRad)
                    xBarGlobal = x0 + XYcoordinates * scale
                    yBarGlobal = y0 + YYcoordinates * scale
                End If
                Draw_Rebar(gr, bars.Bar, xBarGlobal, yBarGlobal, scale, Color.Black)
            Next ix
        End If
    End Sub

    ''' <summary>
    ''' Uses the same algorithm as DrawHorizontalReinforcementSet, but for a ReinforcementLayer: the
    ''' layer's Cover, not a group's CentreCoord, sets the edge clearance, and the bar symbol comes
    ''' from layer.Bar. Any change to the spacing rules needs making in both routines.
    ''' </summary>
    Public Sub DrawHorizontalReinforcementLayer(ByRef gr As Graphics, ByRef layer As SectionModule.ReinforcementLayer, ByRef xPos As Double, ByRef width As Double,
                                              ByRef x0 As Integer, ByRef y0 As Integer, ByRef angle As Double, ByRef alfaRad As Double,
                                              ByRef scale As Double, ByRef yOffset As Double, ByRef nBars As Integer)
        If nBars > BinaryResources.GetInt(1) And width - BinaryResources.GetDouble(11) * layer.Cover > BinaryResources.GetDouble(8) And nBars < BinaryResources.GetInt(41) Then
            Dim barspace As Double = (width - BinaryResources.GetDouble(11) * layer.Cover) / Max(nBars - BinaryResources.GetInt(0), BinaryResources.GetInt(0))
            Dim startY As Double = -(BinaryResources.GetDouble(17) * width - layer.Cover) + yOffset
            Dim xBarGlobal As Integer = x0 + xPos * scale
            Dim yBarGlobal As Integer
            Dim XYcoordinates As Double
            Dim YYcoordinates As Double
            Dim ix As Integer
            For ix = BinaryResources.GetInt(0) To nBars Step BinaryResources.GetInt(0)
                yBarGlobal = y0 + startY * scale + (ix - BinaryResources.GetInt(0)) * barspace * scale
                XYcoordinates = xPos
                YYcoordinates = startY + (ix - BinaryResources.GetInt(0)) * barspace
                If angle <> BinaryResources.GetDouble(8) Then
                    GeometryHelpers.Rotate_Coordinates(XYcoordinates, YYcoordinates, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), alfaRad)
                    xBarGlobal = x0 + XYcoordinates * scale
                    yBarGlobal = y0 + YYcoordinates * scale
                End If
                Draw_Rebar(gr, layer.Bar, xBarGlobal, yBarGlobal, scale, Color.Black)
            Next ix
        End If
    End Sub
    ''' <summary>
    ''' Places nBars bars of one Rebar along the depth direction, starting at xStart and covering
    ''' length, at a fixed across-width position yOffset. The guard tests the absolute length, so a
    ''' negative length is accepted and its negative barspace steps the bars the other way along the
    ''' depth.
    ''' </summary>
    Public Sub DrawVerticalReinforcementAtSpace(ByRef gr As Graphics, ByRef bar As Rebar, ByRef xStart As Double, ByRef length As Double,
                                              ByRef x0 As Integer, ByRef y0 As Integer, ByRef angle As Double, ByRef alfaRad As Double,
                                              ByRef scale As Double, ByRef yOffset As Double, ByRef nBars As Integer)
        If nBars > BinaryResources.GetInt(1) And Math.Abs(length) > BinaryResources.GetDouble(8) And nBars < BinaryResources.GetInt(41) Then
            ' The pitch is the run divided by nBars less a resource constant, and Max holds the
            ' divisor at or above that constant.
            Dim barspace As Double = (length) / Max(nBars - BinaryResources.GetInt(0), BinaryResources.GetInt(0))
            Dim startY As Double = yOffset
            Dim xBarGlobal As Integer = x0 + xStart * scale
            Dim yBarGlobal As Integer
            Dim XYcoordinates As Double
            Dim YYcoordinates As Double
            Dim ix As Integer
            For ix = BinaryResources.GetInt(0) To nBars Step BinaryResources.GetInt(0)
                yBarGlobal = startY
                YYcoordinates = startY
                ' Only the depth coordinate advances from bar to bar; the across-width position
                ' stays at startY for every bar.
                XYcoordinates = xStart + barspace * (ix - BinaryResources.GetInt(0))
                xBarGlobal = x0 + XYcoordinates * scale
                yBarGlobal = y0 + startY * scale
                If angle <> BinaryResources.GetDouble(8) Then
                    ' Rotation is applied to the local position before scaling, so these bars
                    ' rotate together with the outline and the other bar sets.
                    GeometryHelpers.Rotate_Coordinates(XYcoordinates, YYcoordinates, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), alfaRad)
                    xBarGlobal = x0 + XYcoordinates * scale
                    yBarGlobal = y0 + YYcoordinates * scale
                End If
                Draw_Rebar(gr, bar, xBarGlobal, yBarGlobal, scale, Color.Black)
            Next ix
        End If
    End Sub

End Module
