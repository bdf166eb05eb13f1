' Draws a footing's plan and section graphics: area-load arrows, pile and spring reactions, slab
' strips and their moment and shear results, placed rebars with labels, and punching-shear
' perimeters, all with GDI+. A final OpenGL routine renders the slab's section and symbol meshes
' and one finite-element slab. Every GDI+ routine maps model X,Y to pixels the same way: it starts
' at the supplied first pixel and adds the model offset from a GraphSettings minimum, times that
' axis scale. The plan routines flip Y against GS.Ymax so that model Y increases upward. The
' reaction-scale functions give the factor that the reaction drawing routines are expected to
' receive as their scale argument.
Imports OpenTK.Graphics.OpenGL

Partial Module FootingModule

    Partial Public Class Footing


        ''' <summary>
        ''' Draws a band of vertical load arrows of height Ht between model X positions Xmin and
        ''' Xmax at level ymax, joined by tip and base lines, and adds unlabeled arrows between the
        ''' two ends. Each arrow's tip is pulled back from its base by dy times Scale pixels, so
        ''' Scale converts load magnitude to pixels.
        ''' </summary>
        Public Sub DrawFullAreaLoadSide(ByRef g As Graphics, ByRef Ht As Double, ByVal FirstXpt As Integer, ByVal FirstYpt As Integer, ByRef GS As GraphDrawing2.GraphSettings, ByVal USL_FullLoad As ProjectInfoHelper.ProjectInfo2, ByVal Scale As Double, ByRef IsMinimisedLayout As Boolean, ByRef GscaleTransp As Integer, ByRef myfont As Font, ByVal col As Color, ByRef Xmax As Double, ByRef Xmin As Double, ByRef ymax As Double, ByRef IsOutlineDraw As Boolean)
            'PURPOSE:  DRAW VECTOR OF ARROWS FOR NIL OR INDIVIDUAL LOAD  TYPES
            Dim i As Integer

            Dim fontheight As Integer = 19
            Dim D As Double
            Dim secLoadwidth As Double
            Dim Loadwidth As Double = Scale
            'DECLARATIONS

            Dim Apen As New Pen(Color.DimGray)
            Dim myBrush As New SolidBrush(col)

            Dim ScaX As Double = GS.XScale
            Dim Scay As Double = GS.YScale
            Dim Xdir, XPT As Integer
            Dim Ydir, YPT As Integer
            Dim minx, miny As Double

            ' A reversed axis measures pixels from GS.Xmax and flips the sign, so larger X values
            ' plot further left.
            If GS.ReverseXAxis = False Then
                Xdir = 1
                minx = GS.Xmin
            Else
                Xdir = -1
                minx = GS.Xmax
            End If
            ' DrawCurve makes the same choice for Y: it measures from Ymax with a negative
            ' direction instead of from Ymin.
            If GS.DrawCurve = False Then
                Ydir = 1
                miny = GS.Ymin
            Else
                Ydir = -1
                miny = GS.Ymax
            End If

            Apen.Width = 0
            XPT = CInt(FirstXpt + (Xmax - minx) * Xdir * ScaX)
            YPT = CInt(FirstYpt + (ymax - miny) * Ydir * Scay)

            Apen.Color = col
            ' In non-outline mode the colour passed in is replaced by grey for both the pen and
            ' the brush.
            If IsOutlineDraw = False Then
                Apen.Color = Color.DimGray
                myBrush.Color = Color.DimGray
            End If
            ' Minimised layouts keep the RGB values but use GscaleTransp as the alpha, so the band
            ' is drawn semi-transparent.
            If IsMinimisedLayout = True Then
                Apen.Color = Color.FromArgb(GscaleTransp, Apen.Color.R, Apen.Color.G, Apen.Color.B)
                myBrush.Color = Color.FromArgb(GscaleTransp, myBrush.Color.R, myBrush.Color.G, myBrush.Color.B)
            End If


            '-------------------------------
            Dim x(1), y(1), dx(1), dy(1) As Double

            ' Index 1 is the Xmax end and index 0 is the Xmin end; both arrows have zero
            ' horizontal component and a vertical component of Ht.
            x(1) = Xmax : y(1) = ymax : dx(1) = 0 : dy(1) = Ht
            x(0) = Xmin : y(0) = ymax : dx(0) = 0 : dy(0) = Ht

            ' PtLast and PtLastBase start at the Xmax base point. On the first pass this joins the
            ' Xmin arrow tip and the Xmin base back to the Xmax base. The second pass joins the
            ' two tips and draws a zero-length base segment.
            Dim PtLast As New Point
            XPT = CInt(FirstXpt + (x(1) - minx) * Xdir * ScaX)
            YPT = CInt(FirstYpt + (y(1) - miny) * Ydir * Scay)
            PtLast.X = XPT : PtLast.Y = YPT
            Dim PtLastBase As Point = PtLast

            ' Outline mode draws solid 2-pixel lines in col; otherwise the lines are dashed,
            ' hairline and grey.
            If IsOutlineDraw = True Then
                Apen.Color = col
                Apen.Width = 2
                Apen.DashStyle = Drawing2D.DashStyle.Solid
            Else
                Apen.Color = Color.DimGray
                Apen.Width = 0
                Apen.DashStyle = Drawing2D.DashStyle.Dash
            End If


            If IsMinimisedLayout = True Then
                Apen.Color = Color.FromArgb(GscaleTransp, Apen.Color.R, Apen.Color.G, Apen.Color.B)
            End If

            For i = 0 To 1 'draw the gradient an OH lines
                XPT = CInt(FirstXpt + (x(i) - minx) * Xdir * ScaX)
                YPT = CInt(FirstYpt + (y(i) - miny) * Ydir * Scay)

                Dim Ptm As New Point

                ' The tip is found by subtracting from the pixel base, so a positive Ht places the
                ' tip above the base on screen.
                Ptm.X = CInt(XPT - dx(i) * Loadwidth)
                Ptm.Y = CInt(YPT - dy(i) * Loadwidth)
                ' With dx = 0, Atan gives 0, which means the arrow is vertical. A negative dy
                ' turns D into pi, so the leader angle pi/2 − D becomes −pi/2 instead of pi/2 and
                ' the arrow flips direction.
                D = Math.Atan(dx(i) / dy(i))
                ' The label value is the arrow length in load units, rounded to 3 decimals; for dy
                ' = 2.5 and dx = 0 it is 2.5.
                secLoadwidth = Math.Round((dx(i) ^ 2 + dy(i) ^ 2) ^ 0.5, 3)

                If D = 0 And dy(i) < 0 Then D = Math.PI
                GraphDrawing2.DrawLeader(g, XPT, YPT, secLoadwidth * Loadwidth, Math.PI / 2 - D, fontheight, 0, secLoadwidth, Apen, myfont)

                g.DrawLine(Apen, Ptm.X, Ptm.Y, PtLast.X, PtLast.Y)
                g.DrawLine(Apen, XPT, YPT, PtLastBase.X, PtLastBase.Y)

                PtLast.X = Ptm.X
                PtLast.Y = Ptm.Y
                PtLastBase.X = XPT
                PtLastBase.Y = YPT
            Next
            ' Extra arrows are drawn only for a level, uniform band: both arrows vertical, at the
            ' same height and of the same magnitude.
            If dx(1) = 0 And dx(0) = 0 Then
                If y(1) = y(0) And dy(1) = dy(0) Then
                    i = 0

                    XPT = CInt(FirstXpt + (x(i) - minx) * Xdir * ScaX)
                    YPT = CInt(FirstYpt + (y(i) - miny) * Ydir * Scay)
                    D = Math.Atan(dx(i) / dy(i))
                    secLoadwidth = Math.Round((dx(i) ^ 2 + dy(i) ^ 2) ^ 0.5, 3)

                    If D = 0 And dy(i) < 0 Then D = Math.PI
                    PtLast.X = CInt(FirstXpt + (x(1) - minx) * Xdir * ScaX)
                    Dim GapLarger As Integer = 54
                    ' Intermediate unlabeled arrows are spaced 54 pixels apart and kept at least
                    ' 54 pixels from each end. For ends at pixels 100 and 300 they fall at 154 and
                    ' 208, since 262 exceeds the 246 limit. No arrows are added unless the Xmax
                    ' pixel lies at least 108 pixels to the right of the Xmin pixel.
                    For Xiter As Integer = XPT + GapLarger To PtLast.X - GapLarger Step GapLarger
                        GraphDrawing2.DrawLeader(g, Xiter, YPT, secLoadwidth * Loadwidth, Math.PI / 2 - D, fontheight, 0, "", Apen, myfont)

                    Next
                End If
            End If
            Apen.Dispose()
            myBrush.Dispose()
        End Sub

        ''' <summary>
        ''' Draws plan reactions for load case iC: shear arrows for every pile, then Rx, Ry and Rz
        ''' for every slab restraint spring at its centre, all with the same pen and scaleUsual.
        ''' </summary>
        Public Sub DrawAllPlanReactions(ByRef g As Graphics, ByVal iC As Integer, ByRef GS As GraphDrawing2.GraphSettings, ByVal originsLeft As Double, ByVal originsTop As Double, ByRef formX As Integer, ByRef Apen As Pen, ByRef scaleUsual As Double, ByRef UnitSystem_Pascals As ProjectInfoHelper.ProjectInfo2, ByVal IsPost As Boolean)

            For Each pile In Piles
                ' Each pile's shears are drawn for case iC from that pile's own StressPoints entry.
                LateralPileDrawing.DrawingSettings.DrawShearsOnPlan(g, iC, pile.Element.MyRes.StressPoints(iC), GS, originsLeft, originsTop, pile, formX, Apen, scaleUsual, UnitSystem_Pascals, IsPost)
            Next
            For Each sl In RestrainSlabSprings
                LateralPileDrawing.DrawingSettings.DrawSpringReactionsOnPlan(g, iC, sl.xc, sl.yc, sl.Rx(iC), sl.Ry(iC), sl.Rz(iC), GS, originsLeft, originsTop, formX, Apen, scaleUsual, UnitSystem_Pascals)
            Next
        End Sub


        ''' <summary>
        ''' Returns a pixels-per-force factor that draws the largest plan reaction at 85 units. For
        ''' example, a MaxV of 170 gives 0.5; when there are no reactions, or all are zero, the
        ''' factor is 1.
        ''' </summary>
        Public Function ReturnPlanReactScale(ByRef iC As Integer) As Double
            Dim MaxV, Vscaled As Double
            For Each pile In Piles
                ' For each pile, MaxV becomes the larger of the running value and the bottom shear
                ' magnitude sqrt(VBOT_XX² + VBOT_YY²). Five times the absolute vertical part of
                ' the axial force, Paxial × cos(pile angle), is then added to that result, so the
                ' axial terms of successive piles accumulate.
                MaxV = Math.Max(MaxV, Math.Sqrt(pile.Element.MyRes.StressPoints(iC).PYpileRES(0).VBOT_XX ^ 2 + pile.Element.MyRes.StressPoints(iC).PYpileRES(0).VBOT_YY ^ 2)) + 5 * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(pile.Element.MyPile.Angle)) * pile.Element.MyRes.StressPoints(iC).PYpileRES(0).Paxial)
            Next
            For Each slb In RestrainSlabSprings
                ' Springs contribute only their horizontal resultant sqrt(Rx² + Ry²); Rz is
                ' ignored.
                MaxV = Math.Max(MaxV, Math.Sqrt(slb.Rx(iC) ^ 2 + slb.Ry(iC) ^ 2))
            Next
            If MaxV > 0 Then
                Vscaled = 85 / MaxV
            Else
                Vscaled = 1
            End If
            Return Vscaled

        End Function
        ''' <summary>
        ''' Shared version that returns the raw maximum across all footings rather than a scale, and
        ''' counts only piles, not slab springs. Footings that are inactive for the case are
        ''' skipped.
        ''' </summary>
        Public Shared Function ReturnPlanReactScaleGetVmax(ByRef iC As Integer, ByRef fts As List(Of Footing)) As Double
            Dim MaxV As Double
            For Each ft In fts
                ' The case index is clamped to this footing's IsActive array, so a footing with
                ' fewer cases uses its last one. For example, iC = 5 with an upper bound of 3
                ' reads case 3.
                Dim iC2 = Math.Min(iC, ft.IsActive.GetUpperBound(0))
                If ft.IsActive(iC2) Then
                    ' An exception while reading a footing's pile results ends that footing's loop
                    ' silently; the value reached so far is kept and the next footing is
                    ' processed.
                    Try
                        For Each pile In ft.Piles
                            MaxV = Math.Max(MaxV, Math.Sqrt(pile.Element.MyRes.StressPoints(iC2).PYpileRES(0).VBOT_XX ^ 2 + pile.Element.MyRes.StressPoints(iC2).PYpileRES(0).VBOT_YY ^ 2)) + 5 * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(pile.Element.MyPile.Angle)) * pile.Element.MyRes.StressPoints(iC2).PYpileRES(0).Paxial)
                        Next
                    Catch ex As Exception
                    End Try
                End If
            Next
            Return MaxV
        End Function

        ''' <summary>
        ''' Outlines every slab strip in red, using the strip's own default fill.
        ''' </summary>
        Public Sub DrawSlabStipsBasic(ByRef g As Graphics, ByRef GS As GraphDrawing2.GraphSettings, ByVal FirstXpt As Integer, ByRef FirstYpt As Integer)
            For Each s In SlabStrips
                DrawSlabStrip(s, g, GS, FirstXpt, FirstYpt, Pens.Red)
            Next
        End Sub
        ''' <summary>
        ''' Builds the strip as a rectangle in local coordinates centred on its midpoint. The
        ''' rectangle's length runs along N1 to N2 and its width is across. It is rotated by the N1
        ''' to N2 angle, moved to the midpoint, filled in translucent orange and outlined with the
        ''' given pen. A dashed centreline is drawn from N1 to N2 on top.
        ''' </summary>
        Public Sub DrawSlabStrip(ByRef s As StripModel.SlabStrip, ByRef g As Graphics, ByRef GS As GraphDrawing2.GraphSettings, ByVal FirstXpt As Integer, ByRef FirstYpt As Integer, ByRef ApenUSL As Pen)
            Dim D = GeometryHelpers.Node_DistancePlan(s.N1global, s.N2global)

            Dim a(14), a2(14) As Double 'new values for centre local coords
            ' Corners are set in order (−L/2, −W/2), (−L/2, +W/2), (+L/2, +W/2), (+L/2, −W/2). For
            ' example, L = 4 and W = 1 give x = −2, −2, 2, 2 and y = −0.5, 0.5, 0.5, −0.5.
            a(0) = -D / 2 : a(1) = a(0) : a(2) = D / 2 : a(3) = a(2)
            a2(0) = -s.Width / 2 : a2(1) = s.Width / 2 : a2(2) = a2(1) : a2(3) = a2(0)
            Dim R As Double = GeometryHelpers.FindAnglefromX(s.N1global, s.N2global)
            If a IsNot Nothing Then
                Dim mybrush As New SolidBrush(Color.FromArgb(25, Color.Orange))
                ' Rotation is about the local origin, which is why the corners are centred at zero
                ' before the move to the real midpoint.
                If R <> 0 Then GeometryHelpers.Rotate_CoordinatesMult(a, a2, 0, 0, R)
                GeometryHelpers.Move_Coordinates(a, a2, (s.N1global.X + s.N2global.X) / 2, (s.N1global.Y + s.N2global.Y) / 2)
                GraphDrawing2.DrawFillPath(g, a, a2, GS, FirstXpt, FirstYpt, mybrush, ApenUSL)
                ' The centreline ends use the plan mapping with Y flipped against GS.Ymax, so that
                ' model Y increases upward on screen.
                Dim x1 = FirstXpt + (s.N1global.X - GS.Xmin) * GS.XScale
                Dim y1 = FirstYpt + (GS.Ymax - s.N1global.Y) * GS.YScale
                Dim x2 = FirstXpt + (s.N2global.X - GS.Xmin) * GS.XScale
                Dim y2 = FirstYpt + (GS.Ymax - s.N2global.Y) * GS.YScale
                Dim p As New Pen(ApenUSL.Color, 2)
                p.DashStyle = Drawing2D.DashStyle.Dash
                g.DrawLine(p, CInt(x1), CInt(y1), CInt(x2), CInt(y2))
                p.Dispose()
                mybrush.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Passes the footing's current CenterX, CenterY and THETA to every slab strip so each can
        ''' recompute its segment positions; strips are processed in index order.
        ''' </summary>
        Public Sub GenerateSlabStripGlobalCoordinates()
            For i = 0 To SlabStrips.Count - 1
                SlabStrips(i).RegenerateSegmentPositions(CenterX, CenterY, THETA)
            Next
        End Sub

        ''' <summary>
        ''' Plots strip results for result index iS: iC = 1 draws moment diagrams and iC = 2 draws
        ''' shear diagrams, while any other value draws nothing. Segments whose RES list has no
        ''' entry at iS are skipped.
        ''' </summary>
        Public Sub DrawSlabStripResults(ByRef [iS] As Integer, ByRef iC As Integer, ByRef g As Graphics, ByRef GS As GraphDrawing2.GraphSettings, ByRef FirstX As Integer, ByRef FirstY As Integer, ByRef pc As SummaryTableBuilder.DesignSection)

            Dim D As Double = 16
            Dim minPlotCentroid As Integer = 0

            Select Case iC
                Case 1 'moment
                    'scale
                    Dim PlotMaxSizeCaps As Double
                    Dim ResMin, ResMax As Double
                    ' The maximum plot size is half of 43 × XScale for moments, with a floor of
                    ' 60. For example, XScale = 2 gives 43, which is raised to 60.
                    PlotMaxSizeCaps = 43 * GS.XScale * 0.5
                    PlotMaxSizeCaps = Math.Max(PlotMaxSizeCaps, 60)
                    ' The scale from the design section is divided by 85 and negated for moments,
                    ' so moment diagrams plot on the opposite side from shear diagrams with the
                    ' same sign.
                    D = -pc.ReturnResultDrawScalePileCaps(17, PlotMaxSizeCaps, ResMin, ResMax) / 85
                    For Each s In SlabStrips
                        For Each str As StripModel.StripSegment In s.Strips
                            If str.RES.Count - 1 >= [iS] Then
                                LateralPileDrawing.DrawingSettings.Draw_SlabStripResultsMoment(g, str.RES([iS]), GS, D, FirstX, FirstY, UnitConversions.GroundLayers(19).FillBrush, UnitConversions.GroundLayers(19).LinePen, minPlotCentroid, 0, CountryLookup.Project3D.GeneralInfo.MomentSignNotation, False, True)
                            End If
                        Next
                    Next
                Case 2 'shear
                    Dim PlotMaxSizeCaps As Double
                    Dim ResMin, ResMax As Double
                    ' Shear uses the full 43 × XScale with the same floor of 60; XScale = 2 gives
                    ' 86.
                    PlotMaxSizeCaps = 43 * GS.XScale
                    PlotMaxSizeCaps = Math.Max(PlotMaxSizeCaps, 60)
                    D = pc.ReturnResultDrawScalePileCaps(15, PlotMaxSizeCaps, ResMin, ResMax) / 85
                    For Each s In SlabStrips
                        For Each str As StripModel.StripSegment In s.Strips
                            If str.RES.Count - 1 >= [iS] Then
                                LateralPileDrawing.DrawingSettings.Draw_SlabStripResultsShear(g, str.RES([iS]), GS, D, FirstX, FirstY, UnitConversions.GroundLayers(20).FillBrush, UnitConversions.GroundLayers(20).LinePen, minPlotCentroid, 0, CountryLookup.Project3D.GeneralInfo.ShearLabel, False, True)
                            End If
                        Next
                    Next
            End Select
        End Sub

        ''' <summary>
        ''' Draws every bottom bar of every segment of every strip; DrawTopRebars3D does the same
        ''' for top bars.
        ''' </summary>
        Public Sub DrawBotRebars3D(ByRef g As Graphics, ByRef GS As GraphDrawing2.GraphSettings, ByRef FirstXpt As Integer, ByRef FirstYpt As Integer, ByRef col As Color)
            For Each s In SlabStrips
                For Each rb In s.Strips
                    For Each b In rb.PlacedBottom
                        DrawRebar3D(b, g, GS, FirstXpt, FirstYpt, col)
                    Next
                Next
            Next
        End Sub
        Public Sub DrawTopRebars3D(ByRef g As Graphics, ByRef GS As GraphDrawing2.GraphSettings, ByRef FirstXpt As Integer, ByRef FirstYpt As Integer, ByRef col As Color)
            For Each s In SlabStrips
                For Each rb In s.Strips
                    For Each b In rb.PlacedTop
                        DrawRebar3D(b, g, GS, FirstXpt, FirstYpt, col)
                    Next
                Next
            Next
        End Sub

        ''' <summary>
        ''' Draws a placed bar as a polyline through its points, with a line width equal to the bar
        ''' diameter scaled to pixels. Bars with no points are skipped.
        ''' </summary>
        Public Sub DrawRebar3D(ByRef op As StripModel.PlacedRebar, ByRef g As Graphics, ByRef GS As GraphDrawing2.GraphSettings, ByRef FirstXpt As Integer, ByRef FirstYpt As Integer, ByRef col As Color)
            If op.Points.Count >= 1 Then
                Dim thk As Integer = CInt(op.Rebar.Diameter * CountryLookup.GeneralInfo().ModelScale * GS.XScale)
                ' The width is rounded to whole pixels and then kept at least 1, so a bar that
                ' scales to 0.4 pixels is still drawn 1 pixel wide.
                thk = Math.Max(thk, 1)
                Dim apen As New Pen(col, CSng(thk))
                Dim i As Integer
                Dim ptf(op.Points.Count - 1) As PointF
                For i = 0 To op.Points.Count - 1
                    ptf(i).X = FirstXpt + (op.Points(i).X - GS.Xmin) * GS.XScale
                    ptf(i).Y = FirstYpt + (GS.Ymax - op.Points(i).Y) * GS.YScale
                Next
                Dim myPath As New Drawing2D.GraphicsPath()
                myPath.AddLines(ptf)
                g.DrawPath(apen, myPath)
                myPath.Dispose()
                apen.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Writes the bar name beside its first leg. The label is rotated to the angle from point 0
        ''' to point 1, in degrees, then shifted nFontSize pixels perpendicular to the bar and 97
        ''' pixels back along it from the leg's midpoint. At least two points are needed to define
        ''' that angle.
        ''' </summary>
        Public Sub DrawRebar3Dname(ByRef op As StripModel.PlacedRebar, ByRef g As Graphics, ByRef GS As GraphDrawing2.GraphSettings, ByRef FirstXpt As Integer, ByRef FirstYpt As Integer, ByRef col As Brush, ByVal nFontSize As Integer)
            If op.Points.Count >= 2 Then
                Dim i As Integer
                Dim ptf(op.Points.Count - 1) As PointF
                For i = 0 To op.Points.Count - 1
                    ptf(i).X = FirstXpt + (op.Points(i).X - GS.Xmin) * GS.XScale
                    ptf(i).Y = FirstYpt + (GS.Ymax - op.Points(i).Y) * GS.YScale
                Next
                Dim rebarAngle As Double = GeometryHelpers.FindAnglefromX(op.Points(0), op.Points(1))
                Dim thetaREV As Double = rebarAngle
                Dim midL As Double = (rebarAngle * 180) / Math.PI
                rebarAngle += Math.PI / 2
                Dim xm As Single = 0.5 * (ptf(1).X + ptf(0).X) + nFontSize * Math.Cos(rebarAngle) - (5 + 92) * Math.Cos(thetaREV)
                Dim ym As Single = 0.5 * (ptf(1).Y + ptf(0).Y) + nFontSize * Math.Sin(rebarAngle) - (5 + 92) * Math.Sin(thetaREV)
                GraphDrawing2.RotateStringCentered(g, op.Rebar.Name, CInt(midL), CInt(xm), CInt(ym), UnitConversions.LabelFont, False)
            End If
        End Sub

        ''' <summary>
        ''' Labels only the first bottom bar of each segment, because of the Exit For. The
        ''' perpendicular offset of 707 pixels keeps these labels apart from the top-bar labels,
        ''' which use 21.
        ''' </summary>
        Public Sub DrawBotRebars3Dname(ByRef g As Graphics, ByRef GS As GraphDrawing2.GraphSettings, ByRef FirstXpt As Integer, ByRef FirstYpt As Integer, ByRef col As Brush)
            For Each s In SlabStrips
                For Each rb In s.Strips
                    For Each b In rb.PlacedBottom
                        DrawRebar3Dname(b, g, GS, FirstXpt, FirstYpt, col, 707)
                        Exit For
                    Next
                Next
            Next
        End Sub
        Public Sub DrawTopRebars3Dname(ByRef g As Graphics, ByRef GS As GraphDrawing2.GraphSettings, ByRef FirstXpt As Integer, ByRef FirstYpt As Integer, ByRef col As Brush)
            For Each s In SlabStrips
                For Each rb In s.Strips
                    For Each b In rb.PlacedTop
                        DrawRebar3Dname(b, g, GS, FirstXpt, FirstYpt, col, 21)
                        Exit For
                    Next
                Next
            Next
        End Sub

        ''' <summary>
        ''' Draws dashed punching-shear perimeters for analysis type AnalysisTypeindex. A false
        ''' IsULS_NotSLS draws TopResults in red and a true value draws BottomResults in orange-red.
        ''' </summary>
        Public Sub DrawPunchingShearLines(ByRef g As Graphics, ByRef GS As GraphDrawing2.GraphSettings, ByRef FirstXpt As Integer, ByRef FirstYpt As Integer, ByRef col As Color, ByRef AnalysisTypeindex As Integer, ByVal IsULS_NotSLS As Boolean)
            If IsULS_NotSLS = False Then
                Dim pnt As New Pen(Color.Red)
                pnt.DashStyle = Drawing2D.DashStyle.Dash
                ' Any exception while walking the results ends the drawing for this call without
                ' an error. The pen is still disposed afterwards because the disposal sits outside
                ' the Try.
                Try
                    With PunchingShearData.TopResults(AnalysisTypeindex)
                        For Each rs In .Cases
                            ' Cases with a null or empty segment list are skipped before their
                            ' paths are drawn.
                            If Not (rs.PathSegments Is Nothing) Then
                                If rs.PathSegments.Count > 0 Then
                                    For Each ipP In rs.PathSegments
                                        DrawLinePath(ipP, g, GS, FirstXpt, FirstYpt, pnt)
                                    Next
                                End If
                            End If
                        Next
                    End With
                Catch ex As Exception

                End Try
                pnt.Dispose()

            Else
                Dim pnt As New Pen(Color.OrangeRed)
                pnt.DashStyle = Drawing2D.DashStyle.Dash
                Try
                    With PunchingShearData.BottomResults(AnalysisTypeindex)
                        For Each rs In .Cases
                            If Not (rs.PathSegments Is Nothing) Then
                                If rs.PathSegments.Count > 0 Then
                                    For Each ipP In rs.PathSegments
                                        DrawLinePath(ipP, g, GS, FirstXpt, FirstYpt, pnt)
                                    Next
                                End If
                            End If
                        Next
                    End With
                Catch ex As Exception

                End Try
                pnt.Dispose()
            End If

        End Sub
        ''' <summary>
        ''' Draws one point path as a polyline using the plan mapping with Y flipped. The pen
        ''' belongs to the caller and is not disposed here.
        ''' </summary>
        Public Sub DrawLinePath(ByRef op As StripModel.PointPath, ByRef g As Graphics, ByRef GS As GraphDrawing2.GraphSettings, ByRef FirstXpt As Integer, ByRef FirstYpt As Integer, ByRef apen As Pen)
            If op.Points.Count >= 1 Then
                Dim ptf(op.Points.Count - 1) As PointF
                For i = 0 To op.Points.Count - 1
                    ptf(i).X = FirstXpt + (op.Points(i).X - GS.Xmin) * GS.XScale
                    ptf(i).Y = FirstYpt + (GS.Ymax - op.Points(i).Y) * GS.YScale
                Next
                Dim myPath As New Drawing2D.GraphicsPath()
                myPath.AddLines(ptf)
                g.DrawPath(apen, myPath)
                myPath.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' OpenGL pass. Symbol and section meshes are drawn only when at least one section mesh
        ''' exists. After them, the FE slab at index ptr is drawn, provided ptr is below
        ''' FeSlabs.Count.
        ''' </summary>
        Public Sub renderSlabGraphics(ByVal iC, ByVal ptr)


            If SectionGraphics.Count > 0 Then
                For i = 0 To SymbolGraphics.Count - 1
                    ' Symbols are drawn as wireframes with a zero opacity argument.
                    SymbolGraphics(i).drawWire()
                    SymbolGraphics(i).drawGraphicsOpacity(0)
                Next

                For i = 0 To SectionGraphics.Count - 1


                    SectionGraphics(i).drawWire()
                    ' Texture drawing needs both a calculated design section for case iC and
                    ' texture coordinates on the mesh. The texture coordinate array is enabled
                    ' only around that single draw, so the later untextured draws do not use it.
                    If CountryLookup.DesignSections(iC).IsCalculated And IsNothing(SectionGraphics(i).texcoords) = False Then
                        GL.EnableClientState(ArrayCap.TextureCoordArray)
                        SectionGraphics(i).drawGraphicsTexture(0)
                        GL.DisableClientState(ArrayCap.TextureCoordArray)
                    ElseIf ShowMainRebar = True Or ShowSecondaryRebar = True Then
                        SectionGraphics(i).drawGraphicsOpacity(0.32)
                    Else
                        SectionGraphics(i).drawGraphicsOpacity(0)
                    End If

                Next
            End If
            If FeSlabs.Count - ptr > 0 Then
                ' A positive ActiveLayer selects the post-processing render of the FE slab;
                ' otherwise its mesh is drawn.
                If UnitConversions.ActiveLayer > 0 Then
                    FeSlabs(ptr).renderGraphics_Post()
                Else
                    FeSlabs(ptr).renderGraphics_Mesh()
                End If
            End If
        End Sub
    End Class
End Module
