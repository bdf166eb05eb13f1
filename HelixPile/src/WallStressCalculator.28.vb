' Draws wave and flow load diagrams along a wall's line segments onto a GDI+ surface, and labels
' their extreme values. For each segment the model coordinates are mapped to screen pixels and
' each point is pushed off the wall by its value times a scale factor, joined into an outline,
' with arrows at the first point, every numbersDivide points and the last point. Wave diagrams
' offset each point along an angle per segment from B_RT_Wall, while flow diagrams offset only
' horizontally, with the sign taken from xDir. The two min/max helpers run the same search for the
' smallest negative and largest positive value and put rotated labels at those offset positions.
' Every routine swallows its exceptions, so a failure partway through stops the remaining drawing
' without telling the caller.
Partial Friend Module WallStressCalculator

    ''' <summary>
    ''' Draws the wave diagram for one stage: an outline through the offset points of each segment,
    ''' arrows pointing back to the wall, and, when UnitConversions.ShowMeshLines is set, min/max
    ''' labels from Draw_MinMaxVals_RT_wall. The pen, fonts and brushes created here are never
    ''' disposed in this routine.
    ''' </summary>
    Public Sub Draw_WavePressures_RT_Wall(ByRef g As Graphics, ByVal stage As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef RT_Wall As WallData, ByRef graph As GraphDrawing2.GraphSettings, ByVal scale As Double, ByVal o0 As Double, ByVal p0 As Double, ByRef wall As WallAnalysis.RetainingWall, ByRef info As ProjectInfoHelper.ProjectInfo2)
        Dim i As Integer, j As Integer
        Dim PenBorde As New Pen(Color.Black)
        PenBorde.Width = BinaryResources.GetFloat(0)
        Dim x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer, x_NP As Integer, y_NP As Integer
        ' The font family name comes from TextDecoder.Decode, and its size and style come from the
        ' BinaryResources tables.
        Dim WaveFont As New Font(TextDecoder.Decode("Arial", 58407), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
        Dim BackColorBrush As New SolidBrush(Color.AliceBlue)
        Dim FrontColorBrush As New SolidBrush(Color.Black)
        Dim d As Double
        ' Screen mapping used throughout is x = o0 + (xModel - Xmin) * XScale and y = p0 + (Ymax -
        ' yModel) * YScale, which flips the model y axis. For example, p0 = 10, Ymax = 5, yModel =
        ' 3 and YScale = 20 give y = 50.
        Dim scaleX As Double = graph.XScale, scaleY As Double = graph.YScale

        Dim ang As Double, cont As Integer
        ' numbersDivide sets how many points are passed between intermediate arrows along a
        ' segment.
        Dim numbersDivide As Integer = BinaryResources.GetInt(21)
        ' Each segment's offset angle is worked out once up front, so the drawing loop and the
        ' label pass reuse the same angle for that segment.
        Dim NP_Finest As Integer = RT_Wall.LineSegments.GetUpperBound(BinaryResources.GetInt(1))
        Dim ang_Finest_arr(NP_Finest) As Double

        For j = BinaryResources.GetInt(1) To NP_Finest
            ang_Finest_arr(j) = B_RT_Wall(RT_Wall, j)

        Next ''''end loop j


        ' Nothing is drawn for the curve unless graph.DrawCurve is set. The label pass below does
        ' not check this flag.
        If graph.DrawCurve Then
            y1 = p0 + (graph.Ymax - wall.Top) * scaleY
            x1 = o0 + (solver.RES.x - graph.Xmin) * scaleX

            ' Any exception inside this block ends the whole segment loop silently, so the
            ' segments after the failing one are not drawn.
            Try
                x0 = x1 : y0 = y1
                For j = BinaryResources.GetInt(1) To RT_Wall.LineSegments.GetUpperBound(BinaryResources.GetInt(1))

                    ' Segments with no point coordinates are skipped, and the loop moves on to the
                    ' next j.
                    If RT_Wall.LineSegments(j).xp Is Nothing Then
                        GoTo endBorde
                    End If

                    i = BinaryResources.GetInt(1)

                    'main segment: width based 
                    ang = ang_Finest_arr(j)
                    ' d is the wave value turned into pixels. The point is shifted by -d*cos(ang)
                    ' in x and -d*sin(ang) in y. For example, a value of 2 with scale 5 and ang =
                    ' 0 moves x left by 10 pixels and leaves y unchanged.
                    d = RT_Wall.LineSegments(j).uWave(i, stage) * scale

                    ' Assigning these Double expressions to Integer variables rounds them to the
                    ' nearest whole pixel, with ties going to the even value.
                    y0 = p0 + (graph.Ymax - RT_Wall.LineSegments(j).yp(i)) * scaleY - d * Math.Sin(ang)
                    x0 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX - d * Math.Cos(ang)
                    cont = BinaryResources.GetInt(1)

                    'draw surface segment divided
                    x1 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX
                    y1 = p0 + (graph.Ymax - RT_Wall.LineSegments(j).yp(i)) * scaleY
                    ' The first arrow runs from the offset point (x0, y0) back to the wall point
                    ' (x1, y1). Its label is the raw wave value rounded to the number of digits
                    ' given by BinaryResources.GetInt(2).
                    Draw_Arrow_FromTo(g, x0, y0, x1, y1, Math.Round(RT_Wall.LineSegments(j).uWave(i, stage), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Color.SlateBlue, WaveFont, FrontColorBrush)

                    ' This loop walks the points by index from 1 to np. Each offset point is
                    ' joined to the previous one, which builds the outline of the diagram.
                    For i = 1 To RT_Wall.LineSegments(j).np
                        d = RT_Wall.LineSegments(j).uWave(i, stage) * scale

                        cont += 1
                        'segment for flow filling:      
                        y_NP = p0 + (graph.Ymax - RT_Wall.LineSegments(j).yp(i)) * scaleY - d * Math.Sin(ang)
                        x_NP = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX - d * Math.Cos(ang)


                        ' x0/y0 hold the previous offset point, so this line is one edge of the
                        ' outline. They are moved forward right after it so that the next edge
                        ' starts here.
                        g.DrawLine(PenBorde, x0, y0, x_NP, y_NP)

                        x0 = x_NP : y0 = y_NP
                        ' When the counter reaches numbersDivide, an intermediate arrow is drawn
                        ' and the counter is reset to its starting value. This places an arrow at
                        ' every numbersDivide-th point.
                        If cont = numbersDivide Then
                            x1 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX
                            y1 = p0 + (graph.Ymax - RT_Wall.LineSegments(j).yp(i)) * scaleY
                            Draw_Arrow_FromTo(g, x0, y0, x1, y1, Math.Round(RT_Wall.LineSegments(j).uWave(i, stage), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Color.SlateBlue, WaveFont, FrontColorBrush)
                            cont = BinaryResources.GetInt(1)

                        End If
                    Next  '' next for i = 1 to np(j)

                    ' A closing arrow is always drawn at point np, so the segment ends with an
                    ' arrow even when np is not a multiple of numbersDivide.
                    i = RT_Wall.LineSegments(j).np
                    x1 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX
                    y1 = p0 + (graph.Ymax - RT_Wall.LineSegments(j).yp(i)) * scaleY
                    Draw_Arrow_FromTo(g, x0, y0, x1, y1, Math.Round(RT_Wall.LineSegments(j).uWave(i, stage), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Color.SlateBlue, WaveFont, FrontColorBrush)

endBorde:
                Next ' next for j = 1 to nvc.getupperbound(1) 
            Catch ex As Exception
            End Try  ''end try if users doesnt draw an smt object


        End If  '' end if  ds.f
        ' The extreme-value labels are drawn for every segment, whether or not the curve was
        ' drawn, using the drawAll flag from CBool(BinaryResources.GetInt(0)).
        If UnitConversions.ShowMeshLines Then
            Try
                For j = BinaryResources.GetInt(1) To RT_Wall.LineSegments.GetUpperBound(BinaryResources.GetInt(1))
                    Draw_MinMaxVals_RT_wall(g, stage, RT_Wall, RT_Wall.LineSegments(j), RT_Wall.LineSegments(j).uWave, graph, scale, o0, p0, CBool(BinaryResources.GetInt(0)), j, info)
                Next

            Catch ex As Exception

            End Try

        End If

    End Sub
    ''' <summary>
    ''' Labels the most negative and most positive values of one segment at their offset positions,
    ''' using the same angle as the outline so that each label sits at the tip of the diagram. It
    ''' reads its values from val_U_Wave and takes its coordinates from MyPointLine.
    ''' </summary>
    Public Sub Draw_MinMaxVals_RT_wall(ByRef g As Graphics, ByRef stage As Integer, ByRef RT_Wall As WallData, ByRef MyPointLine As SectionGeometry.RtLine, ByRef val_U_Wave(,) As Double, ByRef graph As GraphDrawing2.GraphSettings, ByRef scale As Double, ByVal o0 As Double, ByVal p0 As Double, ByVal drawAll As Boolean, ByRef j As Integer, ByRef info As ProjectInfoHelper.ProjectInfo2)
        Try
            If MyPointLine.xp Is Nothing Then Exit Sub

            ' The upper bound of the xp array sets the last point index, so val_U_Wave must have
            ' at least that many rows, or the Catch ends the routine.
            Dim np As Integer = MyPointLine.xp.GetUpperBound(BinaryResources.GetInt(1))
            ' minVal and maxVal start at zero, so a position is recorded only for a value below
            ' zero or above zero. When every value is zero, both positions stay -1 and no min/max
            ' label is drawn.
            Dim PosMinVal As Integer = -1, PosMaxVal As Integer = -1
            Dim minVal As Double, maxVal As Double
            Dim jT, xT, yT As Integer
            ' A strict comparison keeps the first index at which each extreme occurs when values
            ' repeat.
            For i As Integer = BinaryResources.GetInt(1) To np
                If val_U_Wave(i, stage) < minVal Then
                    minVal = val_U_Wave(i, stage)
                    PosMinVal = i
                End If
                If val_U_Wave(i, stage) > maxVal Then
                    PosMaxVal = i
                    maxVal = val_U_Wave(i, stage)
                End If
            Next

            ' The angle is computed again here from B_RT_Wall and index j, so it matches
            ' ang_Finest_arr(j) in the caller only as long as B_RT_Wall returns the same result
            ' for the same inputs.
            Dim ang As Double = B_RT_Wall(RT_Wall, j)
            If PosMinVal >= BinaryResources.GetInt(1) Then
                jT = PosMinVal

                ' The label position is offset the same way as the outline point, so the text
                ' lands at the tip of the diagram and not on the wall.
                yT = p0 + (graph.Ymax - MyPointLine.yp(jT)) * graph.YScale - minVal * scale * Math.Sin(ang)
                xT = o0 + (MyPointLine.xp(jT) - graph.Xmin) * graph.XScale - minVal * scale * Math.Cos(ang)

                ' The value is rounded to info.Style digits and drawn rotated by the segment
                ' angle.
                RotateString(g, Math.Round(minVal, info.Style), ang, xT, yT, UnitConversions.TitleFont)

            End If

            If PosMaxVal >= BinaryResources.GetInt(1) Then
                jT = PosMaxVal

                yT = p0 + (graph.Ymax - MyPointLine.yp(jT)) * graph.YScale - maxVal * scale * Math.Sin(ang)
                xT = o0 + (MyPointLine.xp(jT) - graph.Xmin) * graph.XScale - maxVal * scale * Math.Cos(ang)

                RotateString(g, Math.Round(maxVal, info.Style), ang, xT, yT, UnitConversions.TitleFont)
            End If

            ' With drawAll set, the first and last points may also get labels so that the ends of
            ' the diagram are marked.
            If drawAll Then
                ' The first-point label is skipped when its value equals
                ' BinaryResources.GetDouble(8).
                If val_U_Wave(BinaryResources.GetInt(1), stage) <> BinaryResources.GetDouble(8) Then
                    ' The first point is labelled only when an extreme lies beyond that index,
                    ' which avoids writing a second label on top of a min/max label already placed
                    ' there.
                    If PosMinVal > BinaryResources.GetInt(1) Or PosMaxVal > BinaryResources.GetInt(1) Then 'to draw 1rst Point
                        jT = BinaryResources.GetInt(1)

                        yT = p0 + (graph.Ymax - MyPointLine.yp(jT)) * graph.YScale - val_U_Wave(BinaryResources.GetInt(1), stage) * scale * Math.Sin(ang)
                        xT = o0 + (MyPointLine.xp(jT) - graph.Xmin) * graph.XScale - val_U_Wave(BinaryResources.GetInt(1), stage) * scale * Math.Cos(ang)

                        RotateString(g, Math.Round(val_U_Wave(BinaryResources.GetInt(1), stage), info.Style), ang, xT, yT, UnitConversions.TitleFont)
                    End If
                End If

                If val_U_Wave(np, stage) <> BinaryResources.GetDouble(8) Then
                    ' Each "extreme is at the last point" test is compared with
                    ' CBool(BinaryResources.GetInt(1)), and the last-point label is drawn only
                    ' when both comparisons hold.
                    If (PosMinVal = np) = CBool(BinaryResources.GetInt(1)) And (PosMaxVal = np) = CBool(BinaryResources.GetInt(1)) Then
                        jT = np

                        yT = p0 + (graph.Ymax - MyPointLine.yp(jT)) * graph.YScale - val_U_Wave(jT, stage) * scale * Math.Sin(ang)
                        xT = o0 + (MyPointLine.xp(jT) - graph.Xmin) * graph.XScale - val_U_Wave(jT, stage) * scale * Math.Cos(ang)

                        RotateString(g, Math.Round(val_U_Wave(jT, stage), info.Style), ang, xT, yT, UnitConversions.TitleFont)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Draws the flow diagram for one stage. Each point is pushed horizontally by |uFlow| times
    ''' scale times xDir, the points are joined into an outline, and arrows run back to the wall
    ''' points. Two branches handle a segment whose first xDir is above or below the threshold
    ''' BinaryResources.GetInt(1).
    ''' </summary>
    Public Sub Draw_FlowStresses_RT_Wall(ByRef g As Graphics, ByVal stage As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef RT_Wall As WallData, ByVal graph As GraphDrawing2.GraphSettings, ByVal scale As Double, ByVal o0 As Double, ByVal p0 As Double, ByRef wall As WallAnalysis.RetainingWall)
        Dim i As Integer, j As Integer
        Dim PenBorde As New Pen(Color.Black)
        PenBorde.Width = BinaryResources.GetFloat(0)
        Dim x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer, x_NP As Integer, y_NP As Integer
        Dim x_NP1 As Integer, y_NP1 As Integer
        ' Like the wave font, the name is decoded and the size and style come from resource
        ' values.
        Dim FlowFont As New Font(TextDecoder.Decode("Arial", 61532), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
        Dim TextBrush As New SolidBrush(Color.Black)
        Dim FlowBrushColor As New SolidBrush(Color.Black)
        Dim stringTXt As String
        Dim scaleX As Double = graph.XScale, scaleY As Double = graph.YScale

        Dim cont As Integer
        Dim numbersDivide As Integer = BinaryResources.GetInt(21)


        ' Unlike the wave routine, this one draws only when DrawCurve is set and has no separate
        ' label pass.
        If graph.DrawCurve Then
            y1 = p0 + (graph.Ymax - wall.Top) * scaleY
            x1 = o0 + (solver.RES.x - graph.Xmin) * scaleX
            y_NP = p0 + (graph.Ymax - wall.L) * scaleY
            Try
                x0 = x1 : y0 = y1
                For j = BinaryResources.GetInt(1) To RT_Wall.LineSegments.GetUpperBound(BinaryResources.GetInt(1))

                    ' Segments with no xDir array are skipped. The branches below index xDir, yp,
                    ' xp and uFlow by point, so all four must cover the same point range.
                    If RT_Wall.LineSegments(j).xDir Is Nothing Then
                        GoTo endBorde
                    End If


                    'case xDir(1) >1,begining flow direction to rigth
                    If RT_Wall.LineSegments(j).xDir(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                        ' In this branch the first arrow's length uses the larger of uFlow and sxj
                        ' at that point, while every later point uses |uFlow| alone.
                        i = BinaryResources.GetInt(1)
                        y0 = p0 + (graph.Ymax - RT_Wall.LineSegments(j).yp(i)) * scaleY
                        x0 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX - Math.Abs(Math.Max(RT_Wall.LineSegments(j).uFlow(i, stage), RT_Wall.LineSegments(j).sxj(i, stage))) * scale * RT_Wall.LineSegments(j).xDir(i)

                        cont = BinaryResources.GetInt(1)

                        ' A zero direction at the first point means no first arrow or label;
                        ' control goes straight to the point loop.
                        If RT_Wall.LineSegments(j).xDir(i) = 0 Then
                            GoTo to_2
                        End If
                        x1 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX
                        y1 = y0

                        'draw first segment
                        If x1 <> x0 Then
                            ' The arrow is skipped when rounding left it with zero length, since
                            ' its start and end pixels are the same.
                            Draw_Arrow_FromTo(g, x0, y0, x1, y1, Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Color.Black, FlowFont, FlowBrushColor)
                        End If

                        If UnitConversions.ShowMeshLines Then
                            ' A label is written only when the rounded value differs from
                            ' BinaryResources.GetDouble(8). Math.Round's Double result becomes a
                            ' string by implicit conversion, which uses the current culture's
                            ' number format.
                            If Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
                                stringTXt = Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2))
                                Dim xText As Integer = x0
                                ' For directions above the threshold, the text is moved left by
                                ' its measured width plus the pen-width resource, so that it ends
                                ' at the arrow's start.
                                If RT_Wall.LineSegments(j).xDir(i) > BinaryResources.GetInt(1) Then
                                    xText = xText - g.MeasureString(stringTXt, FlowFont).Width - BinaryResources.GetFloat(0)
                                End If
                                g.DrawString(stringTXt, FlowFont, TextBrush, xText, y0)
                            End If
                        End If
to_2:
                        ' Points whose xDir is zero are jumped over entirely. They add no edge, do
                        ' not move the counter, and do not move x0/y0, so the outline bridges
                        ' straight over them.
                        For i = 1 To RT_Wall.LineSegments(j).np

                            If RT_Wall.LineSegments(j).xDir(i) = 0 Then
                                GoTo dstos
                            End If
                            cont += 1

                            'segment for flow media
                            y_NP1 = p0 + (graph.Ymax - RT_Wall.LineSegments(j).yp(i)) * scaleY
                            ' Horizontal offset only: xDir sets the side and the size of the step.
                            ' For example, |uFlow| = 3, scale = 4 and xDir = -1 shift x right by
                            ' 12 pixels.
                            x_NP1 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX - Math.Abs(RT_Wall.LineSegments(j).uFlow(i, stage)) * scale * RT_Wall.LineSegments(j).xDir(i)
                            g.DrawLine(PenBorde, x0, y0, x_NP1, y_NP1)

                            'segment for flow filling:                                        
                            x_NP = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX - Math.Abs(RT_Wall.LineSegments(j).uFlow(i, stage)) * scale * RT_Wall.LineSegments(j).xDir(i)

                            ' This edge starts and ends on the same point computed twice, since
                            ' x_NP and x_NP1 use the same expression.
                            g.DrawLine(PenBorde, x_NP1, y_NP1, x_NP, y_NP1)

                            x0 = x_NP : y0 = y_NP1

                            ' The intermediate arrows use the same counter scheme as the wave
                            ' routine and are horizontal because y1 = y0.
                            If cont = numbersDivide Then
                                x1 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX
                                y1 = y0


                                Draw_Arrow_FromTo(g, x0, y0, x1, y1, Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Color.Black, FlowFont, FlowBrushColor)
                                cont = BinaryResources.GetInt(1)

                            End If
dstos:
                        Next  '' next for i = 1 to np(j)

                        ' The closing arrow and its label at point np are skipped when that
                        ' point's direction is zero.
                        i = RT_Wall.LineSegments(j).np
                        If RT_Wall.LineSegments(j).xDir(i) = 0 Then
                            GoTo endBorde
                        End If

                        x1 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX
                        y1 = y0

                        ' The closing arrow starts from the last drawn outline point (x0, y0),
                        ' which may belong to an earlier point if the final points had zero
                        ' direction.
                        Draw_Arrow_FromTo(g, x0, y0, x1, y1, Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Color.Black, FlowFont, FlowBrushColor)

                        If UnitConversions.ShowMeshLines Then
                            If Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
                                stringTXt = Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2))
                                g.DrawString(stringTXt, FlowFont, TextBrush, x0, y0)
                            End If
                        End If

                        'case xDir(1) <1,begining flow direction to left 
                    ElseIf RT_Wall.LineSegments(j).xDir(BinaryResources.GetInt(1)) < BinaryResources.GetInt(1) Then

                        ' In this branch the first arrow's length uses |uFlow| only, and the label
                        ' is drawn at x0 without the width shift used in the other branch.
                        i = BinaryResources.GetInt(1)
                        y0 = p0 + (graph.Ymax - RT_Wall.LineSegments(j).yp(i)) * scaleY
                        x0 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX - Math.Abs(RT_Wall.LineSegments(j).uFlow(i, stage)) * scale * RT_Wall.LineSegments(j).xDir(i)
                        cont = BinaryResources.GetInt(1)

                        If RT_Wall.LineSegments(j).xDir(i) = 0 Then
                            GoTo to_1
                        End If

                        x1 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX
                        y1 = y0
                        Draw_Arrow_FromTo(g, x0, y0, x1, y1, Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Color.Black, FlowFont, FlowBrushColor)

                        If UnitConversions.ShowMeshLines Then
                            If Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
                                stringTXt = Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2))
                                g.DrawString(stringTXt, FlowFont, TextBrush, x0, y0)
                            End If
                        End If
to_1:
                        ' This loop runs the same per-point steps as in the first branch, skipping
                        ' points where xDir is zero.
                        For i = 1 To RT_Wall.LineSegments(j).np

                            If RT_Wall.LineSegments(j).xDir(i) = 0 Then
                                GoTo ens
                            End If
                            cont += 1

                            'segment for flow media

                            y_NP1 = p0 + (graph.Ymax - RT_Wall.LineSegments(j).yp(i)) * scaleY
                            x_NP1 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX - Math.Abs(RT_Wall.LineSegments(j).uFlow(i, stage)) * scale * RT_Wall.LineSegments(j).xDir(i)

                            g.DrawLine(PenBorde, x0, y0, x_NP1, y_NP1)

                            'segment for flow filling:                                        
                            x_NP = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX - Math.Abs(RT_Wall.LineSegments(j).uFlow(i, stage)) * scale * RT_Wall.LineSegments(j).xDir(i)

                            g.DrawLine(PenBorde, x_NP1, y_NP1, x_NP, y_NP1)

                            ' The outline moves forward to x_NP1, which is the same pixel as x_NP.
                            x0 = x_NP1 : y0 = y_NP1
                            If cont = numbersDivide Then

                                x1 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX
                                y1 = y0
                                Draw_Arrow_FromTo(g, x0, y0, x1, y1, Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Color.Black, FlowFont, FlowBrushColor)
                                cont = BinaryResources.GetInt(1)

                            End If
ens:
                        Next  '' next for i = 1 to np(j)

                        ' The closing arrow and label at point np follow the same rule as in the
                        ' first branch.
                        i = RT_Wall.LineSegments(j).np
                        If RT_Wall.LineSegments(j).xDir(i) = 0 Then
                            GoTo endBorde
                        End If

                        x1 = o0 + (RT_Wall.LineSegments(j).xp(i) - graph.Xmin) * scaleX
                        y1 = y0
                        Draw_Arrow_FromTo(g, x0, y0, x1, y1, Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Color.Black, FlowFont, FlowBrushColor)
                        If UnitConversions.ShowMeshLines Then
                            If Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
                                stringTXt = Math.Round(RT_Wall.LineSegments(j).uFlow(i, stage), BinaryResources.GetInt(2))
                                g.DrawString(stringTXt, FlowFont, TextBrush, x0, y0)
                            End If
                        End If
                    End If

endBorde:
                Next ' next for j = 1 to nvc.getupperbound(1) 
            Catch ex As Exception

            End Try  ''end try if users doesnt draw an smt object
        End If  '' end if  Ds.f

    End Sub

    ''' <summary>
    ''' Labels the extremes of a general line diagram using the same search and placement as
    ''' Draw_MinMaxVals_RT_wall. The differences are that the angle comes from the caller, min/max
    ''' labels equal to BinaryResources.GetDouble(8) are not drawn, and medUni is appended to each
    ''' label.
    ''' </summary>
    Sub Draw_MinMaxVals_RT_Line(ByRef g As Graphics, ByRef stage As Integer, ByRef polylinea As SectionGeometry.RtLine, ByRef val_u_line(,) As Double, ByRef graph As GraphDrawing2.GraphSettings,
                                ByRef scale As Double, ByVal o0 As Double, ByVal p0 As Double, ByVal drawAll As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2,
                                ByRef ang As Double, ByRef medUni As String)
        Try
            If polylinea.xp Is Nothing Then Exit Sub

            ' The last point index comes from xp's upper bound, and val_u_line is indexed by point
            ' and stage with the same bounds.
            Dim np As Integer = polylinea.xp.GetUpperBound(BinaryResources.GetInt(1))
            Dim PosMinVal As Integer = -1, PosMaxVal As Integer = -1
            Dim minVal As Double, maxVal As Double
            Dim jT, xT, yT As Integer
            For i As Integer = BinaryResources.GetInt(1) To np
                If val_u_line(i, stage) < minVal Then
                    minVal = val_u_line(i, stage)
                    PosMinVal = i
                End If
                If val_u_line(i, stage) > maxVal Then
                    PosMaxVal = i
                    maxVal = val_u_line(i, stage)
                End If
            Next

            ' The caller's angle is copied once, so the same rotation and offset direction apply
            ' to every label on this line.
            Dim ang2 As Double = ang

            If PosMinVal >= BinaryResources.GetInt(1) Then
                jT = PosMinVal
                ' A min/max label is drawn only when the value differs from
                ' BinaryResources.GetDouble(8).
                If minVal <> BinaryResources.GetDouble(8) Then
                    yT = p0 + (graph.Ymax - polylinea.yp(jT)) * graph.YScale - minVal * scale * Math.Sin(ang2)
                    xT = o0 + (polylinea.xp(jT) - graph.Xmin) * graph.XScale - minVal * scale * Math.Cos(ang2)
                    RotateString(g, Math.Round(minVal, info.Style) & medUni, ang2, xT, yT, UnitConversions.TitleFont)
                End If
            End If

            If PosMaxVal >= BinaryResources.GetInt(1) Then
                jT = PosMaxVal


                If maxVal <> BinaryResources.GetDouble(8) Then
                    yT = p0 + (graph.Ymax - polylinea.yp(jT)) * graph.YScale - maxVal * scale * Math.Sin(ang2)
                    xT = o0 + (polylinea.xp(jT) - graph.Xmin) * graph.XScale - maxVal * scale * Math.Cos(ang2)
                    RotateString(g, Math.Round(maxVal, info.Style) & medUni, ang2, xT, yT, UnitConversions.TitleFont)
                End If
            End If

            ' The end-point labels follow the same rules as the wall version: the first point only
            ' when an extreme lies beyond it, and the last point depending on both comparisons
            ' with np.
            If drawAll Then
                If val_u_line(BinaryResources.GetInt(1), stage) <> BinaryResources.GetDouble(8) Then

                    If PosMinVal > BinaryResources.GetInt(1) Or PosMaxVal > BinaryResources.GetInt(1) Then 'to draw 1rst Point
                        jT = BinaryResources.GetInt(1)

                        yT = p0 + (graph.Ymax - polylinea.yp(jT)) * graph.YScale - val_u_line(BinaryResources.GetInt(1), stage) * scale * Math.Sin(ang2)
                        xT = o0 + (polylinea.xp(jT) - graph.Xmin) * graph.XScale - val_u_line(BinaryResources.GetInt(1), stage) * scale * Math.Cos(ang2)

                        RotateString(g, Math.Round(val_u_line(BinaryResources.GetInt(1), stage), info.Style) & medUni, ang2, xT, yT, UnitConversions.TitleFont)
                    End If
                End If
                ' The last-point value is skipped when it equals BinaryResources.GetDouble(8).
                If val_u_line(np, stage) <> BinaryResources.GetDouble(8) Then
                    If (PosMinVal = np) = CBool(BinaryResources.GetInt(1)) And (PosMaxVal = np) = CBool(BinaryResources.GetInt(1)) Then
                        jT = np

                        yT = p0 + (graph.Ymax - polylinea.yp(jT)) * graph.YScale - val_u_line(jT, stage) * scale * Math.Sin(ang2)
                        xT = o0 + (polylinea.xp(jT) - graph.Xmin) * graph.XScale - val_u_line(jT, stage) * scale * Math.Cos(ang2)
                        RotateString(g, Math.Round(val_u_line(jT, stage), info.Style) & medUni, ang2, xT, yT, UnitConversions.TitleFont)
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub
End Module
