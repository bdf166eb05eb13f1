Imports System.Drawing.Drawing2D

Partial Module WallStressCalculator

    ' The value a surcharge line segment holds where nothing was set (its arrays start at 0): such
    ' values are drawn without a label.
    Private NotInheritable Class Symbol
        ''' <summary>
        ''' Comparisons against this constant are exact. The surcharge routine compares raw qx
        ''' values, while the vertical-stress routine compares values rounded to two places, so
        ''' 0.004 counts as empty only in the latter.
        ''' </summary>
        Public Const EmptyPlacegolder As Double = 0
    End Class

    ''' <summary>
    ''' Draws the stage-ind lateral surcharge qx in red for each line segment. Each point sits
    ''' |qx|·qx_Length pixels from the wall line, against xDir, and the points form a polyline.
    ''' Arrows are drawn at the first and last points and at every TextAtPts-th point in between.
    ''' Each point carries a single qx value, so there are no horizontal steps, and DrawCurve is not
    ''' consulted.
    ''' </summary>
    Sub Draw_LateralSurcharge_RT_Wall(ByRef graph As Graphics, ByVal ind As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef soil_out As WallData, ByVal SFP As GraphDrawing2.GraphSettings, ByVal qx_Length As Double, ByVal startX As Double, ByVal startY As Double)

        Dim Side As Integer
        Dim P As Pen
        P = New Pen(Color.Red)
        ' A pen width of 0 makes GDI+ draw the thinnest line it can render, whatever the graphics
        ' transform.
        P.Width = 0
        Dim x1, x2, y1, y2 As Integer
        Dim drawFont As New Font(CStr(1), 5, FontStyle.Regular)
        Dim drawBrush As New SolidBrush(Color.Black)
        Dim drawBrush_Arrow As New SolidBrush(Color.Black)
        Dim drawString As String
        Dim xvar As Double
        Dim yvar As Double
        xvar = SFP.XScale
        yvar = SFP.YScale
        Dim NumberOfPts As Integer
        ' TextAtPts evaluates to 21, so after the opening arrow an intermediate arrow appears on
        ' every 21st nonzero-direction point.
        Dim TextAtPts = 1 * 20 + 1
        ' Assigning these Double expressions to Integer variables converts them implicitly,
        ' rounding to the nearest integer with ties to even.
        y2 = startY + (SFP.Ymax - RES.RES.Top) * yvar
        x2 = startX + (RES.RES.x - SFP.Xmin) * xvar
        Dim y2_R As Integer
        y2_R = startY + (SFP.Ymax - RES.RES.L) * yvar
        ' Any exception inside the loop is discarded and ends drawing for all remaining segments.
        Try
            x1 = x2
            y1 = y2
            ' xDir(0) is read without a Nothing test. A segment lacking the array throws here,
            ' which ends the loop through the catch.
            For i = 0 To soil_out.LineSegments.GetUpperBound(0)
                ' The sign of the first point's direction chooses a branch. A zero direction at
                ' point 0 draws nothing for the segment.
                If soil_out.LineSegments(i).xDir(0) > 0 Then

                    Side = 0
                    y1 = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar
                    ' Example: wall pixel 70, qx -2.5, qx_Length 4 and xDir 1 give 70 - 10 = 60,
                    ' so the profile lies on the side opposite xDir.
                    x1 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar - Math.Abs(soil_out.LineSegments(i).qx(Side, ind)) * qx_Length * soil_out.LineSegments(i).xDir(Side)
                    NumberOfPts = 0
                    If soil_out.LineSegments(i).xDir(Side) <> 0 Then
                        x2 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar
                        y2 = y1
                        ' The opening arrow is drawn whenever the direction is nonzero, even when
                        ' qx is zero and both ends coincide.
                        GraphDrawing2.Draw_Arrow_FromTo(graph, x1, y1, x2, y2, Math.Round(soil_out.LineSegments(i).qx(Side, ind), 2), False, Color.Red, drawFont, drawBrush_Arrow)
                        If UnitConversions.ShowMeshLines Then
                            ' The test uses the raw value, so qx = 0.001 passes and is drawn as
                            ' the rounded text 0.
                            If soil_out.LineSegments(i).qx(Side, ind) <> Symbol.EmptyPlacegolder Then
                                drawString = Math.Round(soil_out.LineSegments(i).qx(Side, ind), 2)
                                graph.DrawString(drawString, drawFont, drawBrush, x1, y1)
                            End If
                        End If
                    End If
                    ' Points with zero direction are skipped and do not advance the counter. The
                    ' polyline then bridges straight over them to the next drawn point.
                    For Side = 1 To soil_out.LineSegments(i).np
                        If (soil_out.LineSegments(i).xDir(Side) <> 0) Then
                            NumberOfPts = NumberOfPts + 1
                            y2 = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar
                            x2 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar - Math.Abs(soil_out.LineSegments(i).qx(Side, ind)) * qx_Length * soil_out.LineSegments(i).xDir(Side)
                            graph.DrawLine(P, x1, y1, x2, y2)
                            x1 = x2
                            y1 = y2
                            ' The arrow goes from the point just reached back to the wall at the
                            ' same height, and the counter restarts.
                            If (NumberOfPts = TextAtPts) Then
                                x2 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar
                                y2 = y1
                                GraphDrawing2.Draw_Arrow_FromTo(graph, x1, y1, x2, y2, Math.Round(soil_out.LineSegments(i).qx(Side, ind), 2), False, Color.Red, drawFont, drawBrush_Arrow)
                                NumberOfPts = 0
                            End If
                        End If
                    Next
                    ' The closing arrow starts from the last drawn position. That is point np only
                    ' when np's direction is nonzero, and only then is the arrow drawn.
                    Side = soil_out.LineSegments(i).np
                    If (soil_out.LineSegments(i).xDir(Side) <> 0) Then
                        x2 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar
                        y2 = y1
                        GraphDrawing2.Draw_Arrow_FromTo(graph, x1, y1, x2, y2, Math.Round(soil_out.LineSegments(i).qx(Side, ind), 2), False, Color.Red, drawFont, drawBrush_Arrow)
                        If UnitConversions.ShowMeshLines Then
                            If soil_out.LineSegments(i).qx(Side, ind) <> Symbol.EmptyPlacegolder Then
                                drawString = Math.Round(soil_out.LineSegments(i).qx(Side, ind), 2)
                                graph.DrawString(drawString, drawFont, drawBrush, x1, y1)
                            End If
                        End If
                    End If

                ElseIf soil_out.LineSegments(i).xDir(0) < 0 Then
                    ' This branch repeats the positive one statement for statement. The sign of
                    ' xDir in the offset product alone places the profile on the other side.
                    Side = 0
                    y1 = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar
                    x1 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar - Math.Abs(soil_out.LineSegments(i).qx(Side, ind)) * qx_Length * soil_out.LineSegments(i).xDir(Side)
                    NumberOfPts = 0
                    If soil_out.LineSegments(i).xDir(Side) <> 0 Then
                        x2 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar
                        y2 = y1
                        GraphDrawing2.Draw_Arrow_FromTo(graph, x1, y1, x2, y2, Math.Round(soil_out.LineSegments(i).qx(Side, ind), 2), False, Color.Red, drawFont, drawBrush_Arrow)
                        If UnitConversions.ShowMeshLines Then
                            If soil_out.LineSegments(i).qx(Side, ind) <> Symbol.EmptyPlacegolder Then
                                drawString = Math.Round(soil_out.LineSegments(i).qx(Side, ind), 2)
                                graph.DrawString(drawString, drawFont, drawBrush, x1, y1)
                            End If
                        End If
                    End If
                    For Side = 1 To soil_out.LineSegments(i).np
                        If (soil_out.LineSegments(i).xDir(Side) <> 0) Then
                            NumberOfPts = NumberOfPts + 1
                            y2 = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar
                            x2 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar - Math.Abs(soil_out.LineSegments(i).qx(Side, ind)) * qx_Length * soil_out.LineSegments(i).xDir(Side)
                            graph.DrawLine(P, x1, y1, x2, y2)
                            x1 = x2
                            y1 = y2
                            If (NumberOfPts = TextAtPts) Then
                                x2 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar
                                y2 = y1
                                GraphDrawing2.Draw_Arrow_FromTo(graph, x1, y1, x2, y2, Math.Round(soil_out.LineSegments(i).qx(Side, ind), 2), False, Color.Red, drawFont, drawBrush_Arrow)
                                NumberOfPts = 0
                            End If
                        End If
                    Next
                    Side = soil_out.LineSegments(i).np
                    If (soil_out.LineSegments(i).xDir(Side) <> 0) Then
                        x2 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar
                        y2 = y1
                        GraphDrawing2.Draw_Arrow_FromTo(graph, x1, y1, x2, y2, Math.Round(soil_out.LineSegments(i).qx(Side, ind), 2), False, Color.Red, drawFont, drawBrush_Arrow)
                        If UnitConversions.ShowMeshLines Then
                            If soil_out.LineSegments(i).qx(Side, ind) <> Symbol.EmptyPlacegolder Then
                                drawString = Math.Round(soil_out.LineSegments(i).qx(Side, ind), 2)
                                graph.DrawString(drawString, drawFont, drawBrush, x1, y1)
                            End If
                        End If
                    End If

                End If
            Next
        Catch ex As Exception

        End Try


    End Sub



    ''' <summary>
    ''' Draws stage-ind vertical stresses, only when DrawCurve is set. A segment whose first point
    ''' is flagged IsAtBot gets an st profile displaced along its B_RT angle. Any other segment gets
    ''' an sy profile displaced vertically by yDir. Arrows return each stress point to its node,
    ''' with intermediate arrows every TextAtPts-th point.
    ''' </summary>
    Sub Draw_VerticalStresses_RT_Wall(ByRef graph As Graphics, ByVal ind As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef soil_out As WallData, ByRef SFP As GraphDrawing2.GraphSettings, ByVal Pstress_Length As Double, ByVal startX As Double, ByVal startY As Double, ByRef Wall As WallAnalysis.RetainingWall)
        Dim Side As Integer
        Dim P As Pen
        P = New Pen(Color.Black)
        P.Width = 0
        Dim x1, x2, y_Bot, y1, x3, y2, y_Top As Integer
        Dim drawFont As New Font(CStr(1), 5, FontStyle.Regular)
        Dim drawBrush As New SolidBrush(Color.Black)
        Dim drawBrush_Arrow As New SolidBrush(Color.Black)
        Dim drawString As String
        Dim xvar As Double
        Dim yvar As Double
        xvar = SFP.XScale
        yvar = SFP.YScale
        Dim NumberOfPts As Integer
        Dim TextAtPts = 1 * 20 + 1
        ' B_RT holds one value per segment from B_RT_Wall. It is filled before the DrawCurve test
        ' and outside the Try, so a failure here reaches the caller.
        Dim B_RT(soil_out.LineSegments.GetUpperBound(0)) As Double
        For i = 0 To soil_out.LineSegments.GetUpperBound(0)
            B_RT(i) = B_RT_Wall(soil_out, i)
        Next
        ' The angle is passed straight to Math.Sin and Math.Cos, which take radians.
        Dim Bdeg_RT As Double
        If SFP.DrawCurve = True Then
            y_Bot = startY + (SFP.Ymax - Wall.Top) * yvar
            x3 = startX + (RES.RES.x - SFP.Xmin) * xvar
            y_Top = startY + (SFP.Ymax - Wall.L) * yvar
            Try
                x1 = x3
                y1 = y_Bot
                For i = 0 To soil_out.LineSegments.GetUpperBound(0)
                    ' A segment missing xp, IsKey or IsAtBot is skipped without moving the pen.
                    If Not soil_out.LineSegments(i).xp Is Nothing AndAlso Not soil_out.LineSegments(i).IsKey Is Nothing AndAlso Not soil_out.LineSegments(i).IsAtBot Is Nothing Then
                        If soil_out.LineSegments(i).IsAtBot(0) Then
                            Side = 0
                            Bdeg_RT = B_RT(i)

                            ' STRESS is the signed st value in pixels. No Abs is applied, so a
                            ' negative st displaces the point the opposite way.
                            Dim STRESS = soil_out.LineSegments(i).st(Side, ind) * Pstress_Length
                            ' Example: node pixel (70, 200) with STRESS 10 at angle π/2 gives (70,
                            ' 190), and at angle 0 gives (60, 200).
                            y1 = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar - (STRESS * Math.Sin(Bdeg_RT))
                            x1 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar - (STRESS * Math.Cos(Bdeg_RT))
                            x3 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar
                            If Math.Round(soil_out.LineSegments(i).st(Side, ind), 2) <> Symbol.EmptyPlacegolder And UnitConversions.ShowMeshLines = True Then
                                drawString = Math.Round(soil_out.LineSegments(i).st(Side, ind), 2)
                                y_Top = y1
                                ' When yDir is -1 the label rises by CInt(25.25) = 25 pixels. This
                                ' branch reads yDir without checking it for Nothing.
                                If soil_out.LineSegments(i).yDir(Side) = -1 Then
                                    y_Top = y_Top - CInt(15.5 / 2 + 7.25 * 2 + 3)
                                End If
                                ' The label is placed at the node's x, not at the displaced stress
                                ' point.
                                graph.DrawString(drawString, drawFont, drawBrush, x3, y_Top)
                            End If
                            NumberOfPts = 0
                            y_Bot = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar
                            GraphDrawing2.Draw_Arrow_FromTo(graph, x1, y1, x3, y_Bot, Math.Round(soil_out.LineSegments(i).st(Side, ind), 2), False, Color.Black, drawFont, drawBrush_Arrow)
                            ' There is no direction filter in this loop, so every point from 1 to
                            ' np is joined and counted toward TextAtPts.
                            For Side = 1 To soil_out.LineSegments(i).np
                                STRESS = soil_out.LineSegments(i).st(Side, ind) * Pstress_Length
                                NumberOfPts = NumberOfPts + 1
                                y2 = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar - (STRESS * Math.Sin(Bdeg_RT))
                                x2 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar - (STRESS * Math.Cos(Bdeg_RT))
                                graph.DrawLine(P, x1, y1, x2, y2)
                                x1 = x2
                                y1 = y2
                                If (NumberOfPts = TextAtPts) Then
                                    x3 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar
                                    y_Bot = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar
                                    GraphDrawing2.Draw_Arrow_FromTo(graph, x1, y1, x3, y_Bot, Math.Round(soil_out.LineSegments(i).st(Side, ind), 2), False, Color.Black, drawFont, drawBrush_Arrow)
                                    NumberOfPts = 0
                                End If
                            Next
                            ' The closing arrow runs from the last displaced point back to node
                            ' np, whose pixel position is recomputed here.
                            Side = soil_out.LineSegments(i).np
                            x3 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar
                            y_Bot = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar
                            GraphDrawing2.Draw_Arrow_FromTo(graph, x1, y1, x3, y_Bot, Math.Round(soil_out.LineSegments(i).st(Side, ind), 2), False, Color.Black, drawFont, drawBrush_Arrow)

                            If Math.Round(soil_out.LineSegments(i).st(Side, ind), 2) <> Symbol.EmptyPlacegolder And UnitConversions.ShowMeshLines = True Then
                                drawString = Math.Round(soil_out.LineSegments(i).st(Side, ind), 2)
                                y_Top = y1
                                If soil_out.LineSegments(i).yDir(Side) = -1 Then
                                    y_Top = y_Top - CInt(15.5 / 2 + 7.25 * 2 + 3)
                                End If
                                graph.DrawString(drawString, drawFont, drawBrush, x3, y_Top)
                            End If
                        Else


                            Side = 0
                            ' Here the offset is vertical: node pixel y plus
                            ' |sy|·Pstress_Length·yDir. Example: 200 + 3·4·1 = 212, which lies
                            ' below the node on screen because pixel y grows downward.
                            y1 = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar + Math.Abs(soil_out.LineSegments(i).sy(Side, ind)) * Pstress_Length * soil_out.LineSegments(i).yDir(Side)
                            x1 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar
                            NumberOfPts = 0
                            ' The opening arrow and label appear only when the first point has a
                            ' nonzero yDir.
                            If soil_out.LineSegments(i).yDir(Side) <> 0 Then
                                x3 = x1
                                y_Bot = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar
                                GraphDrawing2.Draw_Arrow_FromTo(graph, x1, y1, x3, y_Bot, Math.Round(soil_out.LineSegments(i).sy(Side, ind), 2), False, Color.Black, drawFont, drawBrush_Arrow)
                                If (Math.Round(soil_out.LineSegments(i).sy(Side, ind), 2) <> Symbol.EmptyPlacegolder) And UnitConversions.ShowMeshLines = True Then
                                    drawString = Math.Round(soil_out.LineSegments(i).sy(Side, ind), 2)
                                    y_Top = y1
                                    If soil_out.LineSegments(i).yDir(Side) = -1 Then
                                        y_Top = y_Top - CInt(15.5 / 2 + 7.25 * 2 + 3)
                                    End If
                                    graph.DrawString(drawString, drawFont, drawBrush, x3, y_Top)
                                End If
                            End If
                            ' Points with zero yDir are skipped and left out of the count, and the
                            ' polyline joins the neighbouring drawn points directly.
                            For Side = 1 To soil_out.LineSegments(i).np
                                If (soil_out.LineSegments(i).yDir(Side) <> 0) Then
                                    NumberOfPts = NumberOfPts + 1
                                    y2 = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar + Math.Abs(soil_out.LineSegments(i).sy(Side, ind)) * Pstress_Length * soil_out.LineSegments(i).yDir(Side)
                                    x2 = startX + (soil_out.LineSegments(i).xp(Side) - SFP.Xmin) * xvar
                                    graph.DrawLine(P, x1, y1, x2, y2)
                                    x1 = x2
                                    y1 = y2
                                    If (NumberOfPts = TextAtPts) Then
                                        ' The arrow is vertical, since the stress point and the
                                        ' node share the same pixel x.
                                        x3 = x2
                                        y_Bot = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar
                                        GraphDrawing2.Draw_Arrow_FromTo(graph, x1, y1, x3, y_Bot, Math.Round(soil_out.LineSegments(i).sy(Side, ind), 2), False, Color.Black, drawFont, drawBrush_Arrow)
                                        NumberOfPts = 0
                                    End If
                                End If
                            Next
                            Side = soil_out.LineSegments(i).np
                            If soil_out.LineSegments(i).yDir(Side) <> 0 Then
                                ' When np is at least 1 and its yDir is nonzero, the loop's last
                                ' pass set x2 to point np's x. That makes this arrow vertical at
                                ' np.
                                x3 = x2
                                y_Bot = startY + (SFP.Ymax - soil_out.LineSegments(i).yp(Side)) * yvar
                                GraphDrawing2.Draw_Arrow_FromTo(graph, x1, y1, x3, y_Bot, Math.Round(soil_out.LineSegments(i).sy(Side, ind), 2), False, Color.Black, drawFont, drawBrush_Arrow)
                                If (Math.Round(soil_out.LineSegments(i).sy(Side, ind), 2) <> Symbol.EmptyPlacegolder) And UnitConversions.ShowMeshLines = True Then
                                    drawString = Math.Round(soil_out.LineSegments(i).sy(Side, ind), 2)
                                    y_Top = y1
                                    If soil_out.LineSegments(i).yDir(Side) = -1 Then
                                        y_Top = y_Top - CInt(15.5 / 2 + 7.25 * 2 + 3)
                                    End If
                                    graph.DrawString(drawString, drawFont, drawBrush, x3, y_Top)
                                End If
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
        End If

    End Sub


End Module
