Imports System.Drawing.Drawing2D

Partial Module WallStressCalculator
    ''' <summary>
    ''' Draws one wall in screen space: the outline closed from its nodes, then piles, optional
    ''' dimensions and bars, infill zones and drainage galleries, in that order. Later layers paint
    ''' over earlier ones. Elevation y maps to pixel Y0 + (Ymax − y)·YScale, so higher ground
    ''' appears higher on screen; for example, Ymax = 10, y = 4, YScale = 20 and Y0 = 50 give pixel
    ''' 170.
    ''' </summary>
    Public Sub Draw_RetainingWall(ByRef gr As Graphics, ByRef grid As GraphDrawing2.GraphSettings, ByVal X0 As Double, ByVal Y0 As Double, wall As WallData, ByRef showReinforcement As Boolean, res As Integer, ByRef options As ProjectInfoHelper.ProjectInfo2, ByRef isActive As Boolean, ByRef showDimensions As Boolean, ByRef yLimit1 As Double, ByRef yLimit2 As Double, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef anchors As MOD_Helical.Helical_Anchor(), ByRef drawItems As List(Of Object), Optional stageIndex As Integer = 0, Optional designSection As SummaryTableBuilder.DesignSection = Nothing, Optional levelIndex As Integer = 0, Optional GetThisWalllevelMaxInfill As Double = 0)
        Dim bu As Integer, nextIdx As Integer, Point1X As Integer, Point1Y As Integer
        Dim Point2X As Integer, Point2Y As Integer
        Dim p1 As New Pen(Color.Black)
        p1.Width = 0.5
        Dim res2 As Int32

        Dim tf As New Font("Arial", CSng(7.1), FontStyle.Regular)
        Dim brushT As New SolidBrush(Color.LightGray)
        Dim scaleX = grid.XScale
        Dim scaleY = grid.YScale
        Dim wallPath As New GraphicsPath()
        wallPath.StartFigure()
        ' NodeY is indexed with the same bound as NodeX, so both arrays must be at least this
        ' long.
        Dim upb2 As Int32 = wall.NodeX.GetUpperBound(0)
        Dim PointsA(upb2) As Point
        Point1Y = CInt(Y0 + (grid.Ymax - wall.NodeY(0)) * scaleY)
        Point1X = CInt(X0 + (wall.NodeX(0) - grid.Xmin) * scaleX)
        PointsA(0).X = Point1X
        PointsA(0).Y = Point1Y
        ' Each pass strokes the edge from the previous node to node bu and appends the same edge
        ' to the path, so the path holds every edge in node order.
        For bu = 1 To upb2
            Point2Y = CInt(Y0 + (grid.Ymax - wall.NodeY(bu)) * scaleY)
            Point2X = CInt(X0 + (wall.NodeX(bu) - grid.Xmin) * scaleX)
            PointsA(bu).X = Point2X
            PointsA(bu).Y = Point2Y
            gr.DrawLine(p1, Point1X, Point1Y, Point2X, Point2Y)
            wallPath.AddLine(Point1X, Point1Y, Point2X, Point2Y)
            Point1X = Point2X
            Point1Y = Point2Y
        Next
        ' The closing edge runs from the last node back to node 0, which makes the path a closed
        ' figure that can be filled.
        Point2Y = CInt(Y0 + (grid.Ymax - wall.NodeY(0)) * scaleY)
        Point2X = CInt(X0 + (wall.NodeX(0) - grid.Xmin) * scaleX)
        gr.DrawLine(p1, Point1X, Point1Y, Point2X, Point2Y)
        wallPath.AddLine(Point1X, Point1Y, Point2X, Point2Y)
        ' The fill covers the edges just stroked with the solid pen; the outline is drawn again on
        ' top of the fill further down.
        If isActive = True Then gr.FillPath(brushT, wallPath)


        ' Inactive walls get a dashed dark-gray outline. This affects only the path drawn below,
        ' because the edges above were already drawn with the solid black pen.
        If isActive = False Then
            p1.DashStyle = DashStyle.Dash
            p1.Color = Color.DarkGray
        End If

        ' Sheet pile blocks use their own dark-gray pen, and the active outline drawn after them
        ' switches to dashed.
        If wall.Type = WKT.Sheet_Pile_Wall And isActive = True Then
            Dim blockPen As New Pen(Color.DarkGray)
            p1.DashStyle = DashStyle.Dash
            For Each block In wall.Blocks
                block.Draw(gr, blockPen, X0, Y0, grid)
            Next
        End If

        gr.DrawPath(p1, wallPath)
        ' res2 is set to 0 before every pile drawing call.
        res2 = 0
        wall.DrawSideViewPiles(gr, grid, 0, X0, Y0, options, drawItems, anchors, False, UnitConversions.CutoffDepth, UnitConversions.TitleFont, res2, yLimit1, yLimit2)

        If showDimensions = True Then
            RT_Wall_DrawDimensions(gr, tf, grid, wall, X0, Y0, options, tf)
        End If
        ' Bars are drawn only when both flags are set; each used bar follows the wall edge from
        ' node bu to the next node.
        If showReinforcement = True And isActive = True Then
            If Not wall.LineSegments Is Nothing Then
                ' upb2 now holds the last segment index. The bar with that index wraps to node 0;
                ' with four segments (bound 3), bar 3 runs from node 3 to node 0 along the closing
                ' edge.
                upb2 = wall.LineSegments.GetUpperBound(0)
                If Not wall.Reinforcements Is Nothing Then
                    For bu = 0 To wall.Reinforcements.Count - 1

                        If wall.REB_Use(bu) Then
                            nextIdx = bu + 1
                            If bu = upb2 Then nextIdx = 0
                            ' The cover is passed as dX and, negated, as both end extensions. In
                            ' Draw_Reinforcement the bar is therefore shifted off the edge by the
                            ' cover and shortened by the cover at each end.
                            Draw_Reinforcement(gr, grid, wall.GetReinforcement(bu), wall.NodeX(bu), wall.NodeX(nextIdx), wall.NodeY(bu), wall.NodeY(nextIdx), wall.GetReinforcementCover(bu), -wall.GetReinforcementCover(bu), -wall.GetReinforcementCover(bu), X0, Y0, res, options)

                            ' A failure while drawing the normal-bar marks for one index is
                            ' swallowed, so the remaining bars still draw.
                            Try
                                If wall.PileResults Is Nothing = False Then Draw_ReinforcementNormal(gr, wall.PileResults(bu), grid, wall.REB_Shrink, X0, Y0, res)
                            Catch ex2 As Exception
                            End Try
                        End If

                    Next
                End If
            End If
        End If

        ' Infill zones are drawn only for this general wall type and only when at least one zone
        ' exists.
        If wall.GeneralType = WKT.Retaining_Walls_Infill AndAlso wall.InfillZones.Count > 0 Then
            Dim offsetX As Double = 0
            ' `levelIndex < 0 = False` reads as levelIndex ≥ 0. When a design section is given,
            ' zones shift by the wall X at that level; otherwise they stay at 0.
            If levelIndex < 0 = False And Not designSection Is Nothing Then offsetX = designSection.Walls(levelIndex).MyWall.X
            ' With a section, zones appear only if the stage's fa flag is set. Without a section,
            ' or with a negative level, they always appear, shifted by GetThisWalllevelMaxInfill.
            If Not designSection Is Nothing And levelIndex < 0 = False Then
                If designSection.Walls(levelIndex).Stages(stageIndex).fa Then
                    Draw_RetainingWallInfillZones(gr, grid, X0, Y0, wall, showDimensions, yLimit1, yLimit2, stageIndex, offsetX, soils, designSection, levelIndex)
                End If
            Else
                offsetX = GetThisWalllevelMaxInfill
                Draw_RetainingWallInfillZones(gr, grid, X0, Y0, wall, showDimensions, yLimit1, yLimit2, stageIndex, offsetX, soils, designSection, levelIndex)
            End If
        End If

        ' Galleries use the same shift rule as the zones, defaulting to 0 when no section or level
        ' applies.
        If wall.Galleries.Count > 0 Then
            Dim offsetX As Double = 0
            If levelIndex < 0 = False And Not designSection Is Nothing Then offsetX = designSection.Walls(levelIndex).MyWall.X
            Draw_RetainingDrainageGalleries(gr, grid, X0, Y0, wall, offsetX)
        End If
    End Sub

    ''' <summary>
    ''' Cuts each infill zone polygon with the level yCut and uses the crossings as x positions.
    ''' Each pair of crossings becomes a span drawn as a white box, a soil-colored fill and a black
    ''' frame, with an optional water line.
    ''' </summary>
    Public Sub Draw_RetainingWallInfillZones(ByRef gr As Graphics, ByRef grid As GraphDrawing2.GraphSettings, ByVal X0 As Double, ByVal Y0 As Double, wall As WallData, ByRef showDimensions As Boolean, ByRef yLimit1 As Double, ByRef yLimit2 As Double, ByRef stageIndex As Integer, ByRef MaxX As Double, ByRef soils As List(Of EarthPressure.SoilLayer2), Optional designSection As SummaryTableBuilder.DesignSection = Nothing, Optional levelIndex As Integer = 0)
        ' yCut is the midpoint of the two limits; for example, limits 0 and 6 give 3.
        Dim yCut = 0.5 * (yLimit1 + yLimit2)
        Dim yBase = wall.NodeY(0)
        ' yTop is the highest wall node, lowered by the cap height when a cap is used.
        Dim yTop As Double = Array_FindMax(wall.NodeY)
        Dim offsetX = MaxX

        If wall.UseCap = True Then
            yTop -= wall.h1_cap
        End If

        Dim wY As Double
        'get the water level once
        If Not designSection Is Nothing Then
            ' The stage water level is the lower of Z and PrimaryValue. It is read once here and
            ' is replaced per span only when a water line is used.
            wY = Math.Min(designSection.Walls(levelIndex).Stages(stageIndex).WaterData.Z, designSection.Walls(levelIndex).Stages(stageIndex).WaterData.PrimaryValue)
        End If


        For Each zone In wall.InfillZones
            ' Each zone has its own Try. An odd number of crossings or a zone Id outside the soils
            ' list stops only that zone.
            Try
                Dim pnx = zone.Points.Count - 1
                ' The arrays hold one extra slot so the first point can be repeated and the
                ' polygon closes.
                Dim X2X(pnx + 1) As Double
                Dim X2Y(pnx + 1) As Double
                For bu = 0 To pnx
                    X2X(bu) = zone.Points(bu).X + offsetX
                    X2Y(bu) = zone.Points(bu).Y
                Next
                X2X(pnx + 1) = zone.Points(0).X + offsetX
                X2Y(pnx + 1) = zone.Points(0).Y

                Dim crossings As Double()
                If Inter_ClosedPath_MultiYatX(X2Y, X2X, crossings, yCut, True) = True Then

                    ' When the first two crossings coincide, one is dropped so the remaining
                    ' values pair up as start and end of each span.
                    If crossings(0) = crossings(1) Then Array_RemoveItem(crossings, 0)
                    Dim Top0 As Double
                    Dim Bot1 As Double
                    Dim eFill As Double

                    Top0 = zone.ReturnFillTopElevation(yTop, yBase)
                    Bot1 = zone.ReturnFillBotomElevation(yBase)
                    ' eFill, the top of the white box, is yTop less the zone's BaseElevation; yTop
                    ' = 10 and BaseElevation = 2 give 8.
                    eFill = yTop - zone.BaseElevation
                    ' The fill color comes from the soil layer at the zone's Id position in the
                    ' list.
                    Dim myBrush As New SolidBrush(soils(zone.Id).Color)
                    Dim R3 As New Rectangle
                    Dim R4 As New Rectangle

                    ' Crossings are read two at a time, so each pair (bu, bu + 1) is one span.
                    For bu = 0 To crossings.GetUpperBound(0) Step 2
                        Dim Half1 = CInt(X0 + (crossings(bu) - grid.Xmin) * grid.XScale)
                        Dim Half2 = CInt(X0 + (crossings(bu + 1) - grid.Xmin) * grid.XScale)
                        Dim Half0 = CInt(Y0 + (grid.Ymax - eFill) * grid.YScale)
                        Dim Yrock = CInt(Y0 + (grid.Ymax - Bot1) * grid.YScale)

                        ' Swapping puts the left pixel first, so the rectangle width is not
                        ' negative.
                        If Half1 > Half2 Then SwapValues(Half1, Half2)
                        R3.X = Half1
                        R3.Width = Half2 - Half1
                        R3.Y = Half0
                        R3.Height = Math.Abs(Yrock - Half0)
                        gr.FillRectangle(Brushes.White, R3)

                        ' The soil fill runs from Top0 down to Bot1 and is drawn only when Top0
                        ' lies between Bot1 and eFill; otherwise the span stays white.
                        If Top0 <= eFill = True And Top0 >= Bot1 = True Then
                            Half0 = CInt(Y0 + (grid.Ymax - Top0) * grid.YScale)
                            R4.X = Half1
                            R4.Width = R3.Width
                            R4.Y = Half0
                            R4.Height = Math.Abs(Yrock - Half0)
                            gr.FillRectangle(myBrush, R4)
                        End If
                        ' The frame is drawn last so it stays visible over both fills.
                        gr.DrawRectangle(Pens.Black, R3)
                        'draw water level if it exists
                        If Not designSection Is Nothing Then
                            ' With a water line, the level is recomputed at the span's midpoint x,
                            ' so the water line can differ from span to span.
                            If designSection.Walls(0).Stages(stageIndex).WaterData.UseWaterLine Then
                                wY = FlowBoundaryHelpers.Y_water(stageIndex, designSection.Walls(0).Stages(stageIndex).WaterData, 0.5 * (crossings(bu) + crossings(bu + 1)), designSection.Walls(levelIndex).MyWall.X)
                            End If
                            ' Water is marked only when it lies above Bot1 and at or below eFill,
                            ' with the mark centred on the span.
                            If wY <= eFill = True And wY > Bot1 Then
                                Dim waterY = CInt(Y0 + (grid.Ymax - wY) * grid.YScale)
                                gr.DrawLine(Pens.Blue, Half1, waterY, Half2, waterY)
                                Dim TextX As Integer = CInt(0.5 * (Half1 + Half2))
                                FlowBoundaryHelpers.DrawWaterMark(gr, TextX, waterY, True, UnitConversions.CutoffDepth)
                            End If

                        End If

                    Next
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Draws each gallery as a white ellipse centred at MaxX + CenterX and at a height of CenterY
    ''' above the first wall node. From the centre, a white line goes to the wall's bottom at every
    ''' sample x where limits are found.
    ''' </summary>
    Public Sub Draw_RetainingDrainageGalleries(ByRef gr As Graphics, ByRef grid As GraphDrawing2.GraphSettings, ByVal X0 As Integer, ByVal Y0 As Integer, wall As WallData, MaxX As Double)
        For Each gallery In wall.Galleries
            ' Width and height are scaled separately, so the circle is drawn as an ellipse when
            ' XScale and YScale differ.
            Dim mWidth = CInt(grid.XScale * gallery.Radius * 2)
            Dim mHeight = CInt(grid.YScale * gallery.Radius * 2)
            Dim mX = CInt((MaxX + gallery.CenterX - grid.Xmin) * grid.XScale + X0)
            Dim mY = CInt((grid.Ymax - (wall.NodeY(0) + gallery.CenterY)) * grid.YScale + Y0)
            Dim GalleryR3 As New Rectangle
            ' The bounding box starts half a size before the centre; a 20 px wide gallery at mX =
            ' 100 starts at x = 90.
            GalleryR3.X = CInt(mX - mWidth / 2)
            GalleryR3.Y = CInt(mY - mHeight / 2)
            GalleryR3.Width = mWidth
            GalleryR3.Height = mHeight
            gr.FillEllipse(Brushes.White, GalleryR3)
            Dim p4 As New Pen(Color.White)
            p4.Width = CSng(0.5)
            For Each sampleOffset As Double In gallery.Samples
                Dim sampleX = MaxX + sampleOffset

                Dim TopElev As Double
                Dim BotElev As Double
                ' Samples where Find_RT_Ylimits_AtX returns False get no line.
                If Find_RT_Ylimits_AtX(wall, sampleX, TopElev, BotElev) = True Then
                    Dim Half1 = CInt(X0 + (sampleX - grid.Xmin) * grid.XScale)
                    Dim Half0 = CInt(Y0 + (grid.Ymax - BotElev) * grid.YScale)
                    gr.DrawLine(p4, mX, mY, Half1, Half0)
                End If
            Next


        Next
    End Sub
    ''' <summary>
    ''' Draws one bar along the edge from (X0, Y0) to (X2, Y2), offset by dX and with its ends
    ''' extended by dY0 and dY2. All three offsets, like the bar diameter, are divided by
    ''' unitFactor.
    ''' </summary>
    Public Sub Draw_Reinforcement(ByRef gr As Graphics, ByRef grid As GraphDrawing2.GraphSettings, ByRef bar As SlabDesign.Rebar, ByRef X0 As Double, ByRef X2 As Double, ByRef Y0 As Double, ByRef Y2 As Double, ByVal dX As Double, ByVal dY0 As Double, ByVal dY2 As Double, ByVal X0i As Integer, ByVal Y0i As Integer, ByRef res As Integer, ByRef options As ProjectInfoHelper.ProjectInfo2)

        Dim p1 As New Pen(Color.Black)
        Dim idx As Integer
        Dim scaleX = grid.XScale
        Dim scaleY = grid.YScale
        Dim unitFactor As Double
        Dim barWidth = bar.Diameter
        ' res 0 divides by 1000; res 2 or higher divides by options.Scale.
        Select Case res
            Case 0
                unitFactor = 1000
            Case Is >= 2
                unitFactor = options.Scale
        End Select
        dX *= 1 / unitFactor
        dY0 *= 1 / unitFactor
        dY2 *= 1 / unitFactor
        ' The diameter becomes pixels; a 16 bar with res 0 and YScale 50 gives 16·50/1000 = 0.8
        ' px, drawn 1 px wide.
        barWidth *= grid.YScale / unitFactor


        ' Bars thinner than half a pixel are not drawn at all.
        If barWidth >= 0.5 Then
            p1.Width = CSng(Math.Max(1.0, barWidth))

            ' The bar is first laid out horizontally from X0 with the edge's length. With the
            ' cover passed as dX = c and dY0 = dY2 = −c, it spans X0 + c to X0 + length − c at
            ' height Y0 − c.
            Dim barLength As Double = (Math.Sqrt((Y2 - Y0) ^ 2 + (X2 - X0) ^ 2))
            Dim X As Double()
            Dim Y As Double()
            ReDim X(1), Y(1)
            X(0) = X0 - dY0
            Y(0) = Y0 - dX
            X(1) = X0 + barLength + dY2
            Y(1) = Y0 - dX
            Dim Rad As Double = FindAnglefromX(X2, Y2, X0, Y0)
            ' The horizontal bar is then rotated about the edge start to the edge's angle; a zero
            ' angle skips the rotation.
            If Not Rad = 0 Then Rotate_CoordinatesMult(X, Y, X0, Y0, Rad)
            Dim iX As Integer()
            Dim iY As Integer()

            ReDim iX(X.GetUpperBound(0))
            ReDim iY(X.GetUpperBound(0))
            ' The rotated end points are mapped to pixels with the same axis rules as the wall
            ' outline.
            For idx = 0 To X.GetUpperBound(0)
                iX(idx) = CInt(X0i + scaleX * (X(idx) - grid.Xmin))
                iY(idx) = CInt(Y0i + scaleY * (grid.Ymax - Y(idx)))
            Next
            For idx = 1 To X.GetUpperBound(0)
                gr.DrawLine(p1, iX(idx - 1), iY(idx - 1), iX(idx), iY(idx))
            Next
        End If



    End Sub
    ''' <summary>
    ''' Marks each (XValues, YValues) point as a bar symbol. The symbol scale is XScale divided by
    ''' 1000 for res 0 or by 12 for res 2.
    ''' </summary>
    Public Sub Draw_ReinforcementNormal(ByRef gr As Graphics, ByRef data As RebarData, ByRef grid As GraphDrawing2.GraphSettings, ByRef sh As SlabDesign.Rebar, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef res As Integer)
        Dim p1 As New Pen(Color.Black)
        Dim mSh = CInt(sh.Diameter)
        Dim idx As Integer, X0i As Integer, Y0i As Integer

        Dim scaleX As Double = grid.XScale
        Dim scaleY As Double = grid.YScale
        Dim vl As Double
        Dim unitFactor As Double
        Select Case res
            Case 0
                unitFactor = 1000
            Case 2
                unitFactor = 12
        End Select
        vl = scaleX / unitFactor

        ' Errors inside the loop, for example when YValues is shorter than XValues, are swallowed
        ' and the remaining marks are skipped.
        Try
            For idx = 0 To data.XValues.GetUpperBound(0)
                X0i = CInt(X0 + (data.XValues(idx) - grid.Xmin) * scaleX)
                Y0i = CInt(Y0 + (grid.Ymax - data.YValues(idx)) * scaleY)
                SlabDesign.Draw_Rebar(gr, sh, X0i, Y0i, vl, Color.Black)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws a segment as a polyline. Nothing is drawn when either point array is missing or when
    ''' the two arrays have different bounds.
    ''' </summary>
    Public Sub DrawRTline(ByRef gr As Graphics, ByRef segment As SectionGeometry.RtLine,
                   ByRef grid As GraphDrawing2.GraphSettings, ByVal X0 As Double, ByVal Y0 As Double, ByRef linePen As Pen)
        If segment.xp Is Nothing = False Then
            If segment.yp Is Nothing = False Then
                Dim r1 As Integer
                Dim r2 As Integer
                Dim r3 As Integer
                Dim r4 As Integer
                If segment.yp.GetUpperBound(0) = segment.xp.GetUpperBound(0) Then
                    r1 = CInt(X0 + (segment.xp(0) - grid.Xmin) * grid.XScale)
                    r2 = CInt(Y0 + (grid.Ymax - segment.yp(0)) * grid.YScale)
                    ' Edges are drawn only up to point np, so points after np in the arrays are
                    ' ignored.
                    For bu2 = 1 To segment.np
                        r4 = CInt(Y0 + (grid.Ymax - segment.yp(bu2)) * grid.YScale)
                        r3 = CInt(X0 + (segment.xp(bu2) - grid.Xmin) * grid.XScale)
                        gr.DrawLine(linePen, r1, r2, r3, r4)
                        r1 = r3
                        r2 = r4
                    Next

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks wall points and labels the nodes, but only when the grid's DrawCurve flag is set. res
    ''' 0 or 1 marks the segment points and res 0 or 2 writes node letters, so res 0 does both.
    ''' </summary>
    Public Sub Draw_RT_WallPoints(ByRef gr As Graphics, ByRef wall As WallData, ByRef grid As GraphDrawing2.GraphSettings, ByVal X0 As Double, ByVal Y0 As Double, res As Integer)
        Dim p6 As New Pen(Color.Black)
        p6.Width = CSng(0.5)
        Dim segIdx As Integer, ptIdx As Integer, labelX As Integer, segCount As Integer, lastSeg As Integer, labelY As Integer, prevSeg As Integer, lastNode As Integer
        Dim labelFont = New Font("Arial", CSng(7.1), FontStyle.Regular)
        Dim labelBrush = New SolidBrush(Color.Black)
        Dim unusedBrush = New SolidBrush(Color.Black)
        Dim stS As String
        Dim scaleX = grid.XScale
        Dim scaleY = grid.YScale
        If grid.DrawCurve = True Then
            segCount = wall.LineSegments.GetUpperBound(0)
            For segIdx = 0 To segCount
                Dim pointCount = wall.LineSegments(segIdx).np
                If res = 0 Or res = 1 Then
                    For ptIdx = 0 To pointCount
                        Dim X1 = CInt(X0 + (wall.LineSegments(segIdx).xp(ptIdx) - grid.Xmin) * scaleX)
                        Dim Y1 = CInt(Y0 + (grid.Ymax - wall.LineSegments(segIdx).yp(ptIdx)) * scaleY)
                        DrawSimpleMark(gr, X1, Y1, 1, False, 16)
                    Next
                End If
            Next
            If res = 0 Or res = 2 Then
                ' Nodes 0 to lastNode − 1 are labelled, so the last node gets no letter.
                lastNode = wall.NodeX.GetUpperBound(0)
                lastSeg = wall.LineSegments.GetUpperBound(0)
                labelBrush.Color = Color.Red
                For segIdx = 0 To lastNode - 1
                    Dim X1 = CInt(X0 + (wall.NodeX(segIdx) - grid.Xmin) * scaleX)
                    Dim Y1 = CInt(Y0 + (grid.Ymax - wall.NodeY(segIdx)) * scaleY)
                    ' The letters run from A for node 0 (Chr(65)) to C for node 2; after node 25
                    ' the codes continue past Z into non-letters.
                    stS = Chr(65 + segIdx)
                    prevSeg = segIdx - 1
                    ' Node 0 pairs with the last segment, and node lastNode − 1 pairs with segment
                    ' 0.
                    If segIdx = 0 Then prevSeg = lastSeg
                    If segIdx = lastNode - 1 Then prevSeg = 0
                    ' The label sits along the mean of the two segment angles, offset 30 px
                    ' horizontally and 85 px vertically, with the vertical offset subtracted
                    ' because pixel y grows downward.
                    labelX = CInt(X1 + 30 * Math.Cos((wall.LineSegments(segIdx).an(0) + wall.LineSegments(prevSeg).an(0)) / 2))
                    labelY = CInt(Y1 - 85 * Math.Sin((wall.LineSegments(segIdx).an(0) + wall.LineSegments(prevSeg).an(0)) / 2))
                    gr.DrawString(stS, labelFont, labelBrush, CSng(labelX), CSng(labelY))
                Next

            End If
        End If
    End Sub

    ' Wall kinds and options the wall drawing and checks compare with. No file gives their
    ' numbers: the members are numbered in the order the callers use them.
    Public Enum WKT
        ''' <summary>
        ''' Draw_RetainingWall compares Type with Sheet_Pile_Wall (value 0) and GeneralType with
        ''' Retaining_Walls_Infill (value 1).
        ''' </summary>
        Sheet_Pile_Wall
        Retaining_Walls_Infill
    End Enum
    Public Enum WallNVLType
        ''' <summary>
        ''' With one member and no explicit value, _mesh_based equals 0.
        ''' </summary>
        _mesh_based
    End Enum
    ' WallData.Type of the RT wall (25, the type Calc_RT_Wall_SelfW reads as the RT wall's).
    Public Enum SoilNailType
        RT_Wall = 25
    End Enum
    Public Enum WallShapeTypes
        ''' <summary>
        ''' With one member and no explicit value, _With_BoundaryElement equals 0.
        ''' </summary>
        _With_BoundaryElement
    End Enum
End Module
