' Draws inclined support members on a section plot and colours them by stress, and also asks each
' soil nail and control point of a design section to draw itself. Each DrawRaker overload maps the
' support's base point and far end from model units to pixels using the plot scales, axis
' directions and origin (Q, R). An active support is drawn as a filled outline with labels; an
' inactive one is drawn as a single thick line. The steel overload takes its width from a
' StrutSection and can add flange lines. The timber overload takes its width from a TimberSection
' depth. SupportStressColor supplies the fill colour when stress colouring is on, and the two loop
' methods pass the shared Graphics and plot settings to each item's own Draw method.
Imports System.Drawing.Drawing2D

Partial Module SupportDrawingModule

    Partial Public Class BoringSectionRenderer

        ''' <summary>
        ''' Draws one steel-section support for the given stage. The centre line runs from the
        ''' support's base point over Lfree at Angle. The member is drawn as a filled outline with
        ''' optional flange lines when it is active, and as a plain thick line when it is not.
        ''' Prestress and utilisation labels are drawn on top.
        ''' </summary>
        Public Shared Sub DrawRaker(ByRef gr As System.Drawing.Graphics, ByRef sprof As SoilReinforcement.Support, si As StrutFunctions.StrutSection, stage As Integer, Q As Integer, R As Integer, ByRef plotmng As GraphDrawing2.GraphSettings, F As ProjectInfoHelper.ProjectInfo2, ByRef colordraw As Boolean, ByRef alphaWale As Integer, ByRef supportStress As Boolean, ByRef suppstresstype As Integer, ByRef lfont As Font, ByRef common As SummaryTableBuilder.DesignSection)
            Dim xx As Integer, yy As Integer, xx2 As Integer, yy2 As Integer
            Dim xx3 As Integer, yy5Solid As Integer
            Dim xx5Solid As Single, yy5Solid2 As Single
            Dim flagWale As Boolean
            ' The pen starts DimGray with the member width set below, which is the look an
            ' inactive support keeps. The active branch turns it into a thin black outline pen.
            Dim pen As New System.Drawing.Pen(System.Drawing.Color.DimGray)
            Dim brushFill As New SolidBrush(Color.LightGray)
            Dim unitx As Double = plotmng.XScale, unity As Double = plotmng.YScale
            Dim direx As Integer, diry As Integer, Xmin As Double, YMin As Double
            Dim lblStr As String, thick As Integer

            ' profInclination divides the depth in the default width formula, and its value
            ' depends on the project's unit system.
            Dim profInclination As Double = BinaryResources.GetDouble(95)

            If common.ProjectInfo.UnitSystem >= BinaryResources.GetInt(3) Then
                profInclination = BinaryResources.GetDouble(88)
            End If

            ' When the x axis is reversed, distances are measured from Xmax with a sign of -1, so
            ' larger model x moves left on screen.
            If (plotmng.ReverseXAxis = False) Then
                direx = BinaryResources.GetInt(0)
                Xmin = plotmng.Xmin
            Else
                direx = -1
                Xmin = plotmng.Xmax
            End If
            ' DrawCurve flips the y mapping in the same way, measuring from Ymax with a sign of
            ' -1.
            If (plotmng.DrawCurve = False) Then
                diry = BinaryResources.GetInt(0)
                YMin = plotmng.Ymin
            Else
                diry = -1
                YMin = plotmng.Ymax
            End If
            ' The base x is the support's own BaseOffset unless a wale beam index passes the
            ' resource test, in which case the beam's tempXface is used. A bad index throws, the
            ' exception is swallowed, and BaseOffset is kept.
            Dim tresx As Double = sprof.BaseOffset
            Try
                If Not sprof.WaleBeamIndex < BinaryResources.GetInt(1) Then tresx = common.Beams(sprof.WaleBeamIndex).tempXface
            Catch ex As Exception
            End Try
            ' Worked example with a reversed axis: Q=50, tresx=2, Xmin=Xmax=10, unitx=20 gives 50
            ' + (2-10)*(-1)*20 = 210 pixels.
            xx = CInt(Q + (tresx - Xmin) * direx * unitx)
            yy = CInt(R + (sprof.Elevation - YMin) * diry * unity)
            ' The far end is the base point minus Lfree projected by the cosine and sine of the
            ' scaled angle, mapped to pixels in the same way as the base point.
            xx2 = CInt(Q + (tresx - sprof.Lfree * Math.Cos((sprof.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) - Xmin) * direx * unitx)
            yy2 = CInt(R + (sprof.Elevation - sprof.Lfree * Math.Sin((sprof.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) - YMin) * diry * unity)

            Dim alpho As Double = sprof.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            Dim newpath As New Drawing.Drawing2D.GraphicsPath

            'Aggiorno thickness
            thick = CInt(Math.Max(BinaryResources.GetDouble(11), BinaryResources.GetDouble(17) * si.BeamData.D * unitx / profInclination))
            ' The default width comes from D and profInclination. For section types other than the
            ' resource type, the width is recomputed from bf for flat sections or from D for other
            ' sections, scaled by F.Span instead of profInclination. The resource minimum caps how
            ' thin the member can get.
            If si.BeamData.Type <> BinaryResources.GetInt(0) Then
                If si.BeamData.IsFlat Then
                    thick = CInt(Math.Max(BinaryResources.GetDouble(11), BinaryResources.GetDouble(17) * si.BeamData.bf * unitx * F.Span))
                Else
                    thick = CInt(Math.Max(BinaryResources.GetDouble(11), BinaryResources.GetDouble(17) * si.BeamData.D * unitx * F.Span))
                End If
            End If

            ' The pen width equals the member width, so an inactive support drawn with this pen
            ' appears as thick as the section.
            pen.Width = thick
            pen.Color = Color.DimGray

            pen.DashStyle = CType(BinaryResources.GetInt(0), DashStyle)
            ' With colour drawing on, the pen and the fill keep their RGB values and take the
            ' alpha in alphaWale, making wales translucent.
            If (colordraw) = True Then
                pen.Color = Color.FromArgb(alphaWale, pen.Color.R, pen.Color.G, pen.Color.B)
                brushFill.Color = Color.FromArgb(alphaWale, brushFill.Color.R, brushFill.Color.G, brushFill.Color.B)
            End If

            ' The outline pen must be rebuilt after the colour change, and alpha must be applied
            ' again, because setting Color.Black discards the earlier alpha.
            If sprof.IsActive(stage) Then
                pen.DashStyle = CType(BinaryResources.GetInt(1), DashStyle)
                pen.Width = BinaryResources.GetFloat(0)
                pen.Color = Color.Black

                If (colordraw) = True Then
                    pen.Color = Color.FromArgb(alphaWale, pen.Color.R, pen.Color.G, pen.Color.B)
                End If
                ' These defaults place the lower edge thick pixels above each end. The rotated
                ' branch overwrites them, and the band branch reads them.
                yy5Solid = yy - thick
                yy5Solid2 = yy2 - thick

                ' Depending on how the angle compares with two resource bounds, the outline is
                ' either a rectangle turned with the strut or a band whose ends are vertical.
                If (If(Not (sprof.Angle >= BinaryResources.GetDouble(98)), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (sprof.Angle <= BinaryResources.GetDouble(99)), 1, 0) = BinaryResources.GetInt(1)) Then
                    ' Each end is pushed by thick along the strut's normal (sin, cos) to both
                    ' sides. xx3 and yy5Solid are taken from the original xx and yy before those
                    ' are moved, so the order of these lines matters.
                    xx3 = xx + thick * Math.Sin(alpho)
                    xx = xx - thick * Math.Sin(alpho)
                    xx5Solid = xx2 + thick * Math.Sin(alpho)
                    xx2 = xx2 - thick * Math.Sin(alpho)
                    yy5Solid = yy + thick * Math.Cos(alpho)
                    yy = yy - thick * Math.Cos(alpho)
                    yy5Solid2 = yy2 + thick * Math.Cos(alpho)
                    yy2 = yy2 - thick * Math.Cos(alpho)
                    ' The four corners are joined in order: upper start, upper end, lower end,
                    ' lower start, and back to upper start. This closes the outline for FillPath.
                    newpath.AddLine(xx, yy, xx2, yy2)
                    newpath.AddLine(xx2, yy2, xx5Solid, yy5Solid2)
                    newpath.AddLine(xx5Solid, yy5Solid2, xx3, yy5Solid)
                    newpath.AddLine(xx3, yy5Solid, xx, yy)
                Else
                    ' The band has its top edge at end y minus thick and vertical sides at xx2 and
                    ' xx that span from y minus thick to y plus thick. Only the bottom side is
                    ' offset downwards.
                    newpath.AddLine(xx, yy5Solid, xx2, yy5Solid2)
                    newpath.AddLine(xx2, yy2 - thick, xx2, yy2 + thick)
                    newpath.AddLine(xx2, yy2 + thick, xx, yy + thick)
                    newpath.AddLine(xx, yy + thick, xx, yy - thick)
                    xx5Solid = xx2
                    ' flagWale takes its value from a masked resource value. When it is True, the
                    ' flange lines below are offset vertically from the band edges instead of
                    ' along the strut normal.
                    flagWale = (BinaryResources.GetInt(0) And &HFF) <> 0
                End If

                If supportStress Then
                    ' A stress colour replaces the fill entirely, including any alpha set above
                    ' for translucent drawing.
                    brushFill.Color = SupportStressColor(sprof, stage, BinaryResources.GetInt(0), suppstresstype)
                End If

                ' The path is filled before it is outlined so the outline stays visible on top.
                gr.FillPath(brushFill, newpath)
                gr.DrawPath(pen, newpath)
            End If

            ' Flange lines are added only to active members wider than a resource threshold. They
            ' are drawn with the current pen, which is the thin outline pen at this point.
            If thick > BinaryResources.GetInt(16) And sprof.IsActive(stage) = True Then
                Select Case si.BeamData.Type
                    Case 0, 2
                        ' For types 0 and 2, the inset is then taken from bf minus tw on flat
                        ' sections and from tf otherwise. It never goes below the resource
                        ' minimum.
                        Dim curve As Integer = CInt(Math.Max(BinaryResources.GetDouble(9), si.BeamData.tP * unitx * F.Span))
                        If si.BeamData.IsFlat Then
                            pen.DashStyle = CType(BinaryResources.GetInt(0), DashStyle)
                            curve = CInt(Math.Max(BinaryResources.GetDouble(9), BinaryResources.GetDouble(17) * (si.BeamData.bf - si.BeamData.tw) * unitx * F.Span))
                        Else
                            curve = CInt(Math.Max(BinaryResources.GetDouble(9), si.BeamData.tf * unitx * F.Span))
                        End If
                        Dim xx7 As Integer, yy7 As Integer, xx8 As Integer, yy8 As Integer, xx9 As Integer, yy9 As Integer, xx10 As Integer, yy10 As Integer
                        ' In the band case, each line sits curve pixels inside the top or bottom
                        ' edge at the same x positions as the ends.
                        If flagWale = True Then
                            xx7 = xx
                            yy7 = yy + thick - curve
                            xx8 = xx2
                            yy8 = yy2 + thick - curve
                            xx9 = xx
                            yy9 = yy - thick + curve
                            xx10 = xx2
                            yy10 = yy2 - thick + curve
                        Else
                            ' In the rotated case, each line is the outline edge moved curve
                            ' pixels inward along the normal: the upper edge towards the lower
                            ' one, and the lower edge back towards the upper one.
                            xx7 = CInt(xx + curve * Math.Sin(alpho))
                            yy7 = CInt(yy + curve * Math.Cos(alpho))
                            xx8 = CInt(xx2 + curve * Math.Sin(alpho))
                            yy8 = CInt(yy2 + curve * Math.Cos(alpho))
                            xx9 = CInt(xx3 - curve * Math.Sin(alpho))
                            yy9 = CInt(yy5Solid - curve * Math.Cos(alpho))
                            xx10 = CInt(xx5Solid - curve * Math.Sin(alpho))
                            yy10 = CInt(yy5Solid2 - curve * Math.Cos(alpho))
                        End If
                        gr.DrawLine(pen, xx7, yy7, xx8, yy8)
                        gr.DrawLine(pen, xx9, yy9, xx10, yy10)
                    ' Type 1 uses the tP-based inset for both lines, with the same two placements
                    ' as above.
                    Case 1
                        pen.DashStyle = CType(BinaryResources.GetInt(0), DashStyle)
                        Dim curve0 As Integer = CInt(Math.Max(BinaryResources.GetDouble(9), si.BeamData.tP * unitx * F.Span))
                        Dim xxt As Integer, yyt As Integer, xx2t As Integer, yy2t As Integer, xx22t As Integer, yy22t As Integer, xx5Solidt2 As Integer, yy5Solidt2 As Integer
                        If flagWale Then
                            xxt = xx
                            yyt = yy + thick - curve0
                            xx2t = xx2
                            yy2t = yy2 + thick - curve0
                            xx22t = xx
                            yy22t = yy - thick + curve0
                            xx5Solidt2 = xx2
                            yy5Solidt2 = yy2 - thick + curve0

                        Else
                            xxt = CInt(xx + curve0 * Math.Sin(alpho))
                            yyt = CInt(yy + curve0 * Math.Cos(alpho))
                            xx2t = CInt(xx2 + curve0 * Math.Sin(alpho))
                            yy2t = CInt(yy2 + curve0 * Math.Cos(alpho))
                            xx22t = CInt(xx3 - curve0 * Math.Sin(alpho))
                            yy22t = CInt(yy5Solid - curve0 * Math.Cos(alpho))
                            xx5Solidt2 = CInt(xx5Solid - curve0 * Math.Sin(alpho))
                            yy5Solidt2 = CInt(yy5Solid2 - curve0 * Math.Cos(alpho))
                        End If
                        gr.DrawLine(pen, xxt, yyt, xx2t, yy2t)
                        gr.DrawLine(pen, xx22t, yy22t, xx5Solidt2, yy5Solidt2)
                End Select
            End If
            ' An inactive support shows only its centre line, drawn with the pen still at the
            ' member width and DimGray colour.
            If sprof.IsActive(stage) = False Then
                gr.DrawLine(pen, xx, yy, xx2, yy2)
            End If

            ' A prestressed support gets a label built from resource texts, the project material
            ' and panel strings, and a force per spacing.
            If sprof.IsPrestressed(stage) Then
                Dim lblStr1 As String
                If common.ShapeType <> BinaryResources.GetInt(2) Then
                    ' The parts are placed by resource indices into an array of resource length.
                    ' String.Concat treats unfilled entries as empty.
                    Dim lblParts(BinaryResources.GetInt(16) - 1) As String
                    lblParts(BinaryResources.GetInt(1)) = My.Resources.prestress
                    ' The number is the stage prestress divided by Spacing, so Prestress 120 with
                    ' Spacing 2 shows 60, rounded to the resource digit count.
                    lblParts(BinaryResources.GetInt(0)) = CStr(Math.Round(sprof.Prestress(stage) / sprof.Spacing, BinaryResources.GetInt(3)))
                    lblParts(BinaryResources.GetInt(3)) = F.Material
                    lblParts(BinaryResources.GetInt(2)) = My.Resources.inclined
                    lblParts(BinaryResources.GetInt(15)) = F.Panel
                    lblStr1 = String.Concat(lblParts)

                Else
                    Dim lblParts(BinaryResources.GetInt(16) - 1) As String
                    lblParts(BinaryResources.GetInt(1)) = My.Resources.prestress
                    ' For this shape type, the prestress per spacing is also scaled by the cosine
                    ' of the plane angle, so 60 per spacing with a factor of 0.5 shows 30.
                    lblParts(BinaryResources.GetInt(0)) = CStr(Math.Round(Math.Cos((sprof.AnglePlane * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) * sprof.Prestress(stage) / sprof.Spacing, BinaryResources.GetInt(3)))
                    lblParts(BinaryResources.GetInt(3)) = F.Material
                    lblParts(BinaryResources.GetInt(2)) = My.Resources.inclined
                    lblParts(BinaryResources.GetInt(15)) = F.Panel
                    lblStr1 = String.Concat(lblParts)
                End If
                ' The label x comes from two corner x values divided by a resource constant, then
                ' shifted left in proportion to the label length. Longer labels therefore start
                ' further left.
                Dim xlbl As Single = (xx3 + xx2) / BinaryResources.GetDouble(11) - (lblStr1.Length * BinaryResources.GetInt(16))
                Dim ylbl As Single = (yy5Solid + yy2) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(92)
                ' The text uses the fill brush, so it follows the stress colour or alpha of the
                ' member.
                gr.DrawString(lblStr1, lfont, brushFill, xlbl, ylbl)
            End If

            'labels for interaction:--->
            Try
                ' The utilisation label is drawn only for active members while stress colouring is
                ' on. Any exception from the property reads skips the label silently.
                If sprof.IsActive(stage) = True And supportStress = True Then
                    ' Utilisation for the stage is the default value. IsMetric replaces it with
                    ' LoadFactor, and IsSolving is checked last, so ForceFactorB wins when both
                    ' flags are set.
                    lblStr = Math.Round(sprof.UtilizationStr(stage), BinaryResources.GetInt(2))
                    If UnitConversions.IsMetric Then lblStr = Math.Round(sprof.LoadFactor, BinaryResources.GetInt(2))
                    If UnitConversions.IsSolving Then lblStr = Math.Round(sprof.ForceFactorB, BinaryResources.GetInt(2))
                    lblStr = My.Resources.spiota & lblStr
                    ' A heel block connection appends a second value: the stage subgrade reaction
                    ' by default, and StressLimitB when either flag is set.
                    If sprof.IsConnectedToHeelBlock = True Then
                        Dim lblStrheel As String = Math.Round(sprof.SubgradeReactions(stage), BinaryResources.GetInt(2))
                        If UnitConversions.IsMetric Then lblStrheel = Math.Round(sprof.StressLimitB, BinaryResources.GetInt(2))
                        If UnitConversions.IsSolving Then lblStrheel = Math.Round(sprof.StressLimitB, BinaryResources.GetInt(2))
                        lblStr = lblStr & My.Resources.spiotheel & lblStrheel
                    End If

                    ' The on-screen slope differs from the model angle when the axes are scaled
                    ' differently. The tangent is multiplied by YScale/XScale, so with YScale
                    ' twice XScale the screen tangent is twice the model tangent. The angle is
                    ' then converted back with the inverse of the forward scaling.
                    Dim AngleBetweenAnchorAndProfile As Double = Math.Atan(Math.Sin(sprof.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * plotmng.YScale / (Math.Cos(sprof.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * plotmng.XScale)) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                    Dim xlbl As Single = (xx + xx2) / BinaryResources.GetDouble(11)
                    Dim ylbl As Single = (yy5Solid + yy2) / BinaryResources.GetDouble(11) - thick / BinaryResources.GetDouble(11)

                    ' The angle is passed negated, and the text is placed from the start and end
                    ' coordinates of the member.
                    GraphDrawing2.DrawRotatedText(gr, lblStr, -AngleBetweenAnchorAndProfile, xlbl, ylbl, lfont, Brushes.Black)

                End If
            Catch ex As Exception

            End Try

        End Sub


        ''' <summary>
        ''' Timber version of the steel routine with the same mapping, outline choice, prestress
        ''' label and utilisation label. The differences are a BurlyWood fill, a width taken only
        ''' from the section Depth, its own label prefixes, and no flange lines.
        ''' </summary>
        Public Shared Sub DrawRaker(ByRef gr As System.Drawing.Graphics, ByRef sprof As SoilReinforcement.Support, li As TimberSectionLibrary.TimberSection, stage As Integer, Q As Integer, R As Integer, ByRef plotmng As GraphDrawing2.GraphSettings, F As ProjectInfoHelper.ProjectInfo2, ByRef colordraw As Boolean, ByRef alphaWale As Integer, ByRef supportStress As Boolean, ByRef suppstresstype As Integer, ByRef lfont As Font, ByRef common As SummaryTableBuilder.DesignSection)
            Dim xx As Integer, yy As Integer, xx2 As Integer, yy2 As Integer
            Dim xx3 As Integer, yy5Solid As Integer
            Dim pen As New System.Drawing.Pen(System.Drawing.Color.DimGray)
            Dim xx5Solid As Single, yy5Solid2 As Single
            ' BurlyWood is the unstressed fill for timber. The stress colour replaces it in the
            ' same way as in the steel version.
            Dim brushFill As New SolidBrush(Color.BurlyWood)
            Dim unitx As Double = plotmng.XScale, unity As Double = plotmng.YScale
            Dim direx As Integer, diry As Integer, Xmin As Double, YMin As Double
            Dim lblStr As String, thick As Integer
            Dim profInclination As Double = BinaryResources.GetDouble(95)

            If common.ProjectInfo.UnitSystem >= BinaryResources.GetInt(3) Then
                profInclination = BinaryResources.GetDouble(88)
            End If


            If (plotmng.ReverseXAxis = False) Then
                direx = BinaryResources.GetInt(0)
                Xmin = plotmng.Xmin
            Else
                direx = -1
                Xmin = plotmng.Xmax
            End If
            If (plotmng.DrawCurve = False) Then
                diry = BinaryResources.GetInt(0)
                YMin = plotmng.Ymin
            Else
                diry = -1
                YMin = plotmng.Ymax
            End If
            Dim tresx As Double = sprof.BaseOffset
            Try
                If Not sprof.WaleBeamIndex < BinaryResources.GetInt(1) Then tresx = common.Beams(sprof.WaleBeamIndex).tempXface
            Catch ex As Exception

            End Try
            xx = CInt(Q + (tresx - Xmin) * direx * unitx)
            yy = CInt(R + (sprof.Elevation - YMin) * diry * unity)
            xx2 = CInt(Q + (tresx - sprof.Lfree * Math.Cos((sprof.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) - Xmin) * direx * unitx)
            yy2 = CInt(R + (sprof.Elevation - sprof.Lfree * Math.Sin((sprof.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) - YMin) * diry * unity)

            Dim alpho As Double = sprof.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Dim newpath As New Drawing.Drawing2D.GraphicsPath
            ' The width always uses Depth over profInclination with the resource minimum, without
            ' the type and F.Span variants used for steel sections.
            thick = CInt(Math.Max(BinaryResources.GetDouble(11), BinaryResources.GetDouble(17) * li.Depth * unitx / profInclination))

            pen.Width = thick
            pen.Color = Color.DimGray

            pen.DashStyle = CType(BinaryResources.GetInt(0), DashStyle)
            If (colordraw) = True Then
                pen.Color = Color.FromArgb(alphaWale, pen.Color.R, pen.Color.G, pen.Color.B)
                brushFill.Color = Color.FromArgb(alphaWale, brushFill.Color.R, brushFill.Color.G, brushFill.Color.B)
            End If


            If sprof.IsActive(stage) Then
                pen.DashStyle = CType(BinaryResources.GetInt(1), DashStyle)
                pen.Width = BinaryResources.GetFloat(0)
                pen.Color = Color.Black

                If (colordraw) = True Then
                    pen.Color = Color.FromArgb(alphaWale, pen.Color.R, pen.Color.G, pen.Color.B)
                End If
                yy5Solid = yy - thick
                yy5Solid2 = yy2 - thick

                ' The same angle test chooses between the rotated rectangle and the band with
                ' vertical ends, with the same rule that corners are copied before the end points
                ' are moved.
                If (If(Not (sprof.Angle >= BinaryResources.GetDouble(98)), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (sprof.Angle <= BinaryResources.GetDouble(99)), 1, 0) = BinaryResources.GetInt(1)) Then
                    xx3 = xx + thick * Math.Sin(alpho)
                    xx = xx - thick * Math.Sin(alpho)
                    xx5Solid = xx2 + thick * Math.Sin(alpho)
                    xx2 = xx2 - thick * Math.Sin(alpho)
                    yy5Solid = yy + thick * Math.Cos(alpho)
                    yy = yy - thick * Math.Cos(alpho)
                    yy5Solid2 = yy2 + thick * Math.Cos(alpho)
                    yy2 = yy2 - thick * Math.Cos(alpho)
                    newpath.AddLine(xx, yy, xx2, yy2)
                    newpath.AddLine(xx2, yy2, xx5Solid, yy5Solid2)
                    newpath.AddLine(xx5Solid, yy5Solid2, xx3, yy5Solid)
                    newpath.AddLine(xx3, yy5Solid, xx, yy)
                Else
                    newpath.AddLine(xx, yy5Solid, xx2, yy5Solid2)
                    newpath.AddLine(xx2, yy2 - thick, xx2, yy2 + thick)
                    newpath.AddLine(xx2, yy2 + thick, xx, yy + thick)
                    newpath.AddLine(xx, yy + thick, xx, yy - thick)
                End If
                If supportStress Then
                    brushFill.Color = SupportStressColor(sprof, stage, BinaryResources.GetInt(0), suppstresstype)
                End If
                ' Fill first, then outline, as for steel.
                gr.FillPath(brushFill, newpath)
                gr.DrawPath(pen, newpath)
            End If

            ' An inactive timber member is shown as a DimGray centre line at the member width.
            If sprof.IsActive(stage) = False Then
                gr.DrawLine(pen, xx, yy, xx2, yy2)
            End If
            ' The prestress label is built and placed exactly as in the steel version, including
            ' the cosine factor for the special shape type.
            If sprof.IsPrestressed(stage) Then
                Dim lblStr1 As String
                If common.ShapeType <> BinaryResources.GetInt(2) Then
                    Dim lblParts(BinaryResources.GetInt(16) - 1) As String
                    lblParts(BinaryResources.GetInt(1)) = My.Resources.prestress
                    lblParts(BinaryResources.GetInt(0)) = CStr(Math.Round(sprof.Prestress(stage) / sprof.Spacing, BinaryResources.GetInt(3)))
                    lblParts(BinaryResources.GetInt(3)) = F.Material
                    lblParts(BinaryResources.GetInt(2)) = My.Resources.inclined
                    lblParts(BinaryResources.GetInt(15)) = F.Panel
                    lblStr1 = String.Concat(lblParts)
                Else
                    Dim lblParts(BinaryResources.GetInt(16) - 1) As String
                    lblParts(BinaryResources.GetInt(1)) = My.Resources.prestress
                    lblParts(BinaryResources.GetInt(0)) = CStr(Math.Round(Math.Cos((sprof.AnglePlane * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))) * sprof.Prestress(stage) / sprof.Spacing, BinaryResources.GetInt(3)))
                    lblParts(BinaryResources.GetInt(3)) = F.Material
                    lblParts(BinaryResources.GetInt(2)) = My.Resources.inclined
                    lblParts(BinaryResources.GetInt(15)) = F.Panel
                    lblStr1 = String.Concat(lblParts)
                End If

                Dim xlbl As Single = (xx3 + xx2) / BinaryResources.GetDouble(11) - (lblStr1.Length * BinaryResources.GetInt(16))
                Dim ylbl As Single = (yy5Solid + yy2) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(92)
                gr.DrawString(lblStr1, lfont, brushFill, xlbl, ylbl)
            End If
            'labels for interaction:--->
            Try
                If sprof.IsActive(stage) = True And supportStress = True Then
                    lblStr = Math.Round(sprof.UtilizationStr(stage), BinaryResources.GetInt(2))
                    If UnitConversions.IsMetric Then lblStr = Math.Round(sprof.LoadFactor, BinaryResources.GetInt(2))
                    If UnitConversions.IsSolving Then lblStr = Math.Round(sprof.ForceFactorB, BinaryResources.GetInt(2))
                    ' The selected value is prefixed with critiuni, and the heel value below with
                    ' critheelblock.
                    lblStr = My.Resources.critiuni & lblStr
                    If sprof.IsConnectedToHeelBlock = True Then
                        Dim lblStrheel As String = Math.Round(sprof.SubgradeReactions(stage), BinaryResources.GetInt(2))
                        If UnitConversions.IsMetric Then lblStrheel = Math.Round(sprof.StressLimitB, BinaryResources.GetInt(2))
                        If UnitConversions.IsSolving Then lblStrheel = Math.Round(sprof.StressLimitB, BinaryResources.GetInt(2))
                        lblStr = lblStr & My.Resources.critheelblock & lblStrheel
                    End If
                    ' The screen angle is corrected for unequal axis scales in the same way as for
                    ' steel, so the text follows the drawn member.
                    Dim AngleBetweenAnchorAndProfile As Double = Math.Atan(Math.Sin(sprof.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * plotmng.YScale / (Math.Cos(sprof.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * plotmng.XScale)) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                    Dim xlbl As Single = (xx + xx2) / BinaryResources.GetDouble(11)
                    Dim ylbl As Single = (yy5Solid + yy2) / BinaryResources.GetDouble(11) - thick / BinaryResources.GetDouble(11)

                    GraphDrawing2.DrawRotatedText(gr, lblStr, -AngleBetweenAnchorAndProfile, xlbl, ylbl, lfont, Brushes.Black)

                End If
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Returns a fill colour for a support. supportStressType selects one of three groups of
        ''' results. stresstype then selects the stage value (0), a single summary value (1) or a
        ''' force factor (2). The raker routines pass a resource value as the group.
        ''' </summary>
        Public Shared Function SupportStressColor(ByRef Prof As SoilReinforcement.Support, ByRef i As Integer, ByRef supportStressType As Integer, ByRef stresstype As Integer) As Color
            Dim MyColor3 As Color

            Try

                Dim staressvalue As Double

                ' A group or type outside 0 to 2 leaves staressvalue at zero, so the colour for
                ' zero is returned.
                Select Case supportStressType
                    Case 0
                        Select Case stresstype
                            Case 0

                                staressvalue = Prof.StressCheck(i)
                            Case 1
                                staressvalue = Prof.StressCheckMax
                            Case 2
                                staressvalue = Prof.ForceFactorA
                        End Select
                    Case 1
                        Select Case stresstype
                            Case 0
                                staressvalue = Prof.UtilizationStr(i)
                            Case 1
                                staressvalue = Prof.LoadFactor
                            Case 2
                                staressvalue = Prof.ForceFactorB
                        End Select
                    Case 2
                        Select Case stresstype
                            Case 0
                                staressvalue = Prof.SubgradeReactions(i)
                            Case 1
                                staressvalue = Prof.StressLimitB
                            Case 2
                                staressvalue = Prof.ForceFactorC
                        End Select
                End Select
                ' The chosen value is turned into a colour by UnitConversions.interpolatedColor.
                ' An exception leaves the default Color value.
                MyColor3 = UnitConversions.interpolatedColor(staressvalue)
            Catch ex As Exception

            End Try
            Return MyColor3
        End Function

        ''' <summary>
        ''' Draws every soil nail of the section by delegating to each nail's Draw. Each nail
        ''' receives the tieback at its own TiebackIndex in tb, together with the shared plot
        ''' settings and styling.
        ''' </summary>
        Public Shared Sub DrawSoilNails(ByRef sp As SummaryTableBuilder.DesignSection, ByRef ks As Integer, ByRef gr As System.Drawing.Graphics, ByVal Q As Integer, ByVal R As Integer, ByRef plotmng As GraphDrawing2.GraphSettings, F As ProjectInfoHelper.ProjectInfo2, ByRef flagWale As Boolean, ByRef alphaWale As Integer, ByRef colordraw As Boolean, ByRef curve As Integer, ByRef lfont As Font, ByRef tb() As Calculations.Tieback, ByRef rowCoordSeq As List(Of SlopeStability2.BearingPlate))
            ' An empty list returns before any array or loop work.
            If sp.SoilNails.Count = 0 Then Exit Sub
            Try
                ' The loop bounds and step come from resource values. A single Try wraps the whole
                ' loop, so an exception for one nail, such as an out-of-range TiebackIndex, stops
                ' drawing of every later nail.
                For i As Integer = BinaryResources.GetInt(1) To sp.SoilNails.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    sp.SoilNails(i).Draw(gr, tb(sp.SoilNails(i).TiebackIndex), ks, Q, R, plotmng, F, flagWale, alphaWale, colordraw, curve, lfont, rowCoordSeq)
                Next
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Draws each control point of the section through its own Draw method. Every point
        ''' receives the same project model slot, taken from the resource index, and the project
        ''' model itself.
        ''' </summary>
        Public Shared Sub DrawSoilReinforcements(ByRef sp As SummaryTableBuilder.DesignSection, ByRef ks As Integer, ByRef gr As System.Drawing.Graphics, ByVal Q As Integer, ByVal R As Integer, ByRef plotmng As GraphDrawing2.GraphSettings, F As ProjectInfoHelper.ProjectInfo2, ByRef flagWale As Boolean, ByRef alphaWale As Integer, ByRef colordraw As Boolean, ByRef curve As Integer, ByRef lfont As Font, ByRef prm As CountryLookup.ProjectModel)
            If sp.ControlPoints.Count = 0 Then Exit Sub
            Try
                ' As with the soil nails, the bounds and step come from resources, and one failing
                ' point ends the loop silently for the rest.
                For i As Integer = BinaryResources.GetInt(1) To sp.ControlPoints.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    sp.ControlPoints(i).Draw(gr, prm.Slots(BinaryResources.GetInt(1)), ks, Q, R, plotmng, F, flagWale, alphaWale, colordraw, curve, lfont, prm)
                Next
            Catch ex As Exception

            End Try
        End Sub

    End Class

End Module
