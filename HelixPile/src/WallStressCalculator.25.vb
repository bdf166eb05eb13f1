Partial Friend Module WallStressCalculator
    ''' <summary>
    ''' Draws the lateral stress distribution along the wall's line segments for the given stage.
    ''' </summary>
    Public Sub Draw_LateralStresses_RT_Wall(ByRef gr As Graphics, iStage As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef wall As WallData, view As GraphDrawing2.GraphSettings, stressScale As Double, x0 As Double, y0 As Double, ByRef retWall As WallAnalysis.RetainingWall)
        ' The pen width comes from the float resource table. One pen draws both the sloped edges
        ' and the horizontal steps of every segment's profile.
        Dim Pe As New Pen(Color.Black)
        Pe.Width = BinaryResources.GetFloat(0)

        ' xs/ys is the current pen position, the end of the last piece drawn, so each new line
        ' starts where the previous one ended. xn/yn is a vertex's first stress point, xnj the
        ' second point at the same height, and xe/ye the wall-side end of an arrow.
        Dim xn As Integer
        Dim yn As Integer
        Dim xnj As Integer
        Dim xe As Integer
        Dim ye As Integer
        Dim xs As Integer
        Dim ys As Integer  ' Coordinates (in pixels) of polygon vertices are calculated.
        ' Every arrow label and value label below uses this one font, and its size and style come
        ' from resource lookups.
        Dim sPo As Font = New Font(TextDecoder.Decode("", 62711), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
        ' bl paints free-standing value text, while bl2 is handed to Draw_Arrow_FromTo for the
        ' arrow labels.
        Dim bl As SolidBrush = New SolidBrush(Color.Black)
        Dim bl2 As SolidBrush = New SolidBrush(Color.Black)

        Dim indexv As Integer
        Dim SVal As String
        ' A world point (x, y) maps to pixel (x0 + (x - Xmin)·XScale, y0 + (Ymax - y)·YScale), so
        ' higher y lands higher on screen. Example: Xmin 0, XScale 10 and x0 50 put x = 2 at pixel
        ' 70.
        Dim smallfac As Double = view.XScale
        Dim largefac As Double = view.YScale
        ' Draw the lateral stress distribution
        Dim ANpos As Integer
        ' ANpos counts the nonzero-direction vertices since the last arrow. When it reaches this
        ' value an intermediate arrow is drawn and the counter restarts.
        Dim iposMax As Integer = BinaryResources.GetInt(21)
        Dim iLowPt As Integer
        ' Nothing at all is drawn unless the view has DrawCurve set.
        If view.DrawCurve = True Then
            ' This is the pixel position of the wall head, from the solver's x and the wall's Top
            ' level, and it seeds xs/ys before the segment loop.
            xe = CInt(x0 + (solver.RES.x - view.Xmin) * smallfac)
            ye = CInt(y0 + (view.Ymax - retWall.Top) * largefac)
            Dim yenum As Integer = CInt(y0 + (view.Ymax - retWall.L) * largefac)
            ' An exception anywhere in the loop is caught and discarded. It stops drawing of the
            ' remaining segments, and everything drawn before it stays on the graphics surface.
            Try
                xs = xe
                ys = ye
                ' Both the start index and the dimension of LineSegments come from the same
                ' integer resource lookup.
                For iseries = BinaryResources.GetInt(1) To wall.LineSegments.GetUpperBound(BinaryResources.GetInt(1))
                    ' A segment without a direction array is skipped entirely and leaves the pen
                    ' position unchanged.
                    If wall.LineSegments(iseries).xDir IsNot Nothing Then

                        ' The direction at the segment's first point decides which of the two
                        ' drawing orders is used. If it equals the compared value, neither branch
                        ' runs and the segment draws nothing.
                        If wall.LineSegments(iseries).xDir(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                            iLowPt = BinaryResources.GetInt(1)
                            ys = CInt(y0 + (view.Ymax - wall.LineSegments(iseries).yp(iLowPt)) * largefac)
                            ' The start is offset from the wall line by the larger of sxi and sxj,
                            ' taken as a magnitude, times stressScale, on the side opposite xDir.
                            ' Max is applied before Abs, so sxi -5 and sxj -3 give an offset of 3.
                            ' Example: pixel 70, magnitude 3, stressScale 4 and xDir 1 give 70 -
                            ' 12 = 58.
                            xs = CInt(x0 + (wall.LineSegments(iseries).xp(iLowPt) - view.Xmin) * smallfac - Math.Abs(Math.Max(wall.LineSegments(iseries).sxi(iLowPt, iStage), wall.LineSegments(iseries).sxj(iLowPt, iStage))) * stressScale * wall.LineSegments(iseries).xDir(iLowPt))
                            ANpos = BinaryResources.GetInt(1)
                            If wall.LineSegments(iseries).xDir(iLowPt) <> 0 Then
                                xe = CInt(x0 + (wall.LineSegments(iseries).xp(iLowPt) - view.Xmin) * smallfac)
                                ye = ys
                                ' A zero stress would give a zero-length arrow, so the opening
                                ' arrow is skipped when the stress point and the wall point
                                ' coincide in pixels.
                                If xe <> xs Then
                                    GraphDrawing2.Draw_Arrow_FromTo(gr, xs, ys, xe, ye, CStr(Math.Round(wall.LineSegments(iseries).sxi(iLowPt, iStage), BinaryResources.GetInt(2))), BinaryResources.GetInt(1) <> 0, Color.Black, sPo, bl2)
                                End If
                                ' Value text appears only while ShowMeshLines is on, and only when
                                ' the value rounded to the resource digit count differs from the
                                ' resource comparison value.
                                If UnitConversions.ShowMeshLines Then
                                    If Math.Round(wall.LineSegments(iseries).sxj(iLowPt, iStage), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
                                        SVal = CStr(Math.Round(wall.LineSegments(iseries).sxj(iLowPt, iStage), BinaryResources.GetInt(2)))
                                        Dim indexNum As Integer = xs
                                        ' For a positive direction the text is moved left by its
                                        ' measured width plus the pen-width resource. The label
                                        ' then ends at the stress point instead of starting on top
                                        ' of the curve.
                                        If wall.LineSegments(iseries).xDir(iLowPt) > BinaryResources.GetInt(1) Then
                                            indexNum = CInt(indexNum - gr.MeasureString(SVal, sPo).Width - BinaryResources.GetFloat(0))
                                        End If
                                        gr.DrawString(SVal, sPo, bl, indexNum, ys)
                                    End If
                                End If
                            End If
                            ' Each vertex with a nonzero direction adds two pieces: a sloped line
                            ' from the current position to its sxi point, then a horizontal step
                            ' at the same height to its sxj point. Where sxi and sxj differ at a
                            ' shared node, the result is a stepped profile.
                            For indexv = BinaryResources.GetInt(0) To (wall.LineSegments(iseries).np)
                                If wall.LineSegments(iseries).xDir(indexv) <> 0 Then
                                    ANpos = ANpos + BinaryResources.GetInt(0)
                                    yn = CInt(y0 + (view.Ymax - wall.LineSegments(iseries).yp(indexv)) * largefac)
                                    xn = CInt(x0 + (wall.LineSegments(iseries).xp(indexv) - view.Xmin) * smallfac - Math.Abs(wall.LineSegments(iseries).sxi(indexv, iStage)) * stressScale * wall.LineSegments(iseries).xDir(indexv))
                                    gr.DrawLine(Pe, xs, ys, xn, yn)
                                    xnj = CInt(x0 + (wall.LineSegments(iseries).xp(indexv) - view.Xmin) * smallfac - Math.Abs(wall.LineSegments(iseries).sxj(indexv, iStage)) * stressScale * wall.LineSegments(iseries).xDir(indexv))
                                    gr.DrawLine(Pe, xn, yn, xnj, yn)
                                    ' The position continues from the sxj point, so the next
                                    ' sloped line leaves from this vertex's second value and the
                                    ' profile stays one connected line.
                                    xs = xnj
                                    ys = yn
                                    ' The intermediate arrow runs from the current sxj point back
                                    ' to the wall and is labelled with sxj.
                                    If ANpos = iposMax Then
                                        xe = CInt(x0 + (wall.LineSegments(iseries).xp(indexv) - view.Xmin) * smallfac)
                                        ye = ys
                                        GraphDrawing2.Draw_Arrow_FromTo(gr, xs, ys, xe, ye, CStr(Math.Round(wall.LineSegments(iseries).sxj(indexv, iStage), BinaryResources.GetInt(2))), BinaryResources.GetInt(1) <> 0, Color.Black, sPo, bl2)
                                        ANpos = BinaryResources.GetInt(1)
                                    End If
                                End If
                            Next indexv
                            ' The closing arrow at the last point np starts from the current
                            ' position. When np itself has a nonzero direction, that position is
                            ' the sxj point the loop just reached.
                            iLowPt = wall.LineSegments(iseries).np
                            If wall.LineSegments(iseries).xDir(iLowPt) <> 0 Then
                                xe = CInt(x0 + (wall.LineSegments(iseries).xp(iLowPt) - view.Xmin) * smallfac)
                                ye = ys
                                GraphDrawing2.Draw_Arrow_FromTo(gr, xs, ys, xe, ye, CStr(Math.Round(wall.LineSegments(iseries).sxj(iLowPt, iStage), BinaryResources.GetInt(2))), BinaryResources.GetInt(1) <> 0, Color.Black, sPo, bl2)
                                If UnitConversions.ShowMeshLines Then
                                    If Math.Round(wall.LineSegments(iseries).sxj(iLowPt, iStage), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
                                        SVal = CStr(Math.Round(wall.LineSegments(iseries).sxj(iLowPt, iStage), BinaryResources.GetInt(2)))
                                        ' Unlike the opening label, this text is not shifted by
                                        ' its width, so it starts at the stress point.
                                        gr.DrawString(SVal, sPo, bl, xs, ys)
                                    End If
                                End If
                            End If
                        ElseIf wall.LineSegments(iseries).xDir(BinaryResources.GetInt(1)) < BinaryResources.GetInt(1) Then  'the orientation is towars negative values
                            ' The opening point here uses sxj alone, not the larger of the two
                            ' values. With xDir negative, the minus in the formula pushes it the
                            ' other way: pixel 70, |sxj| 3, stressScale 4 and xDir -1 give 70 + 12
                            ' = 82.
                            iLowPt = BinaryResources.GetInt(1)
                            ys = CInt(y0 + (view.Ymax - wall.LineSegments(iseries).yp(iLowPt)) * largefac)
                            xs = CInt(x0 + (wall.LineSegments(iseries).xp(iLowPt) - view.Xmin) * smallfac - Math.Abs(wall.LineSegments(iseries).sxj(iLowPt, iStage)) * stressScale * wall.LineSegments(iseries).xDir(iLowPt))
                            ANpos = BinaryResources.GetInt(1)
                            If wall.LineSegments(iseries).xDir(iLowPt) <> 0 Then
                                xe = CInt(x0 + (wall.LineSegments(iseries).xp(iLowPt) - view.Xmin) * smallfac)
                                ye = ys
                                ' This branch has no zero-length test, so the opening arrow is
                                ' drawn even when sxj is zero.
                                GraphDrawing2.Draw_Arrow_FromTo(gr, xs, ys, xe, ye, CStr(Math.Round(wall.LineSegments(iseries).sxj(iLowPt, iStage), BinaryResources.GetInt(2))), BinaryResources.GetInt(1) <> 0, Color.Black, sPo, bl2)
                                If UnitConversions.ShowMeshLines Then
                                    If Math.Round(wall.LineSegments(iseries).sxj(iLowPt, iStage), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
                                        SVal = CStr(Math.Round(wall.LineSegments(iseries).sxj(iLowPt, iStage), BinaryResources.GetInt(2)))
                                        gr.DrawString(SVal, sPo, bl, xs, ys)
                                    End If
                                End If
                            End If
                            ' The vertices are drawn with the same sloped-then-horizontal pair as
                            ' in the positive branch.
                            For indexv = BinaryResources.GetInt(0) To (wall.LineSegments(iseries).np)
                                If wall.LineSegments(iseries).xDir(indexv) <> 0 Then
                                    ANpos = ANpos + BinaryResources.GetInt(0)
                                    yn = CInt(y0 + (view.Ymax - wall.LineSegments(iseries).yp(indexv)) * largefac)
                                    xn = CInt(x0 + (wall.LineSegments(iseries).xp(indexv) - view.Xmin) * smallfac - Math.Abs(wall.LineSegments(iseries).sxi(indexv, iStage)) * stressScale * wall.LineSegments(iseries).xDir(indexv))
                                    gr.DrawLine(Pe, xs, ys, xn, yn)
                                    xnj = CInt(x0 + (wall.LineSegments(iseries).xp(indexv) - view.Xmin) * smallfac - Math.Abs(wall.LineSegments(iseries).sxj(indexv, iStage)) * stressScale * wall.LineSegments(iseries).xDir(indexv))
                                    gr.DrawLine(Pe, xn, yn, xnj, yn)

                                    ' Here the position continues from the sxi point. The sxj step
                                    ' is left as a spur, and the next sloped line starts from this
                                    ' vertex's first value.
                                    xs = xn
                                    ys = yn
                                    ' Intermediate arrows in this branch are labelled with sxi,
                                    ' matching the point the position now sits on.
                                    If ANpos = iposMax Then
                                        xe = CInt(x0 + (wall.LineSegments(iseries).xp(indexv) - view.Xmin) * smallfac)
                                        ye = ys
                                        GraphDrawing2.Draw_Arrow_FromTo(gr, xs, ys, xe, ye, CStr(Math.Round(wall.LineSegments(iseries).sxi(indexv, iStage), BinaryResources.GetInt(2))), BinaryResources.GetInt(1) <> 0, Color.Black, sPo, bl2)
                                        ANpos = BinaryResources.GetInt(1)
                                    End If
                                End If
                            Next indexv
                            ' The closing arrow and label use sxi at the last point, consistent
                            ' with the position the loop leaves behind.
                            iLowPt = wall.LineSegments(iseries).np
                            If wall.LineSegments(iseries).xDir(iLowPt) <> 0 Then
                                xe = CInt(x0 + (wall.LineSegments(iseries).xp(iLowPt) - view.Xmin) * smallfac)
                                ye = ys
                                GraphDrawing2.Draw_Arrow_FromTo(gr, xs, ys, xe, ye, CStr(Math.Round(wall.LineSegments(iseries).sxi(iLowPt, iStage), BinaryResources.GetInt(2))), BinaryResources.GetInt(1) <> 0, Color.Black, sPo, bl2)
                                If UnitConversions.ShowMeshLines Then
                                    If Math.Round(wall.LineSegments(iseries).sxi(iLowPt, iStage), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
                                        SVal = CStr(Math.Round(wall.LineSegments(iseries).sxi(iLowPt, iStage), BinaryResources.GetInt(2)))
                                        gr.DrawString(SVal, sPo, bl, xs, ys)
                                    End If
                                End If
                            End If
                        End If
                    End If

                Next iseries
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Draws the lateral stress distribution along a single line.
    ''' </summary>
    Public Sub Draw_LateralStresses_RTline(ByRef aPo2 As SectionGeometry.RtLine, ByRef iStage As Integer, ByRef gr As Graphics, ByRef view As GraphDrawing2.GraphSettings, ByRef xScale As Double, ByRef yScale As Double, ByRef stressScale As Double, ByRef Pe As Pen, ByRef sPo As Font, ByRef bl As Brush, ByRef bl2 As Brush, ByRef x1 As Integer, ByRef y1 As Integer)
        ' The drawing matches the wall routine but covers one line, with the pen, font, brushes
        ' and pixel origin (x1, y1) supplied by the caller. There is no DrawCurve test and no
        ' exception handler, so an out-of-range index reaches the caller.
        Dim SVal As String

        Dim xn As Integer
        Dim yn As Integer

        Dim xe As Integer
        Dim ye As Integer
        Dim xs As Integer
        Dim ys As Integer  ' Coordinates (in pixels) of polygon vertices are calculated.
        Dim xnj As Integer
        ' Draw the lateral stress distribution
        Dim ANpos As Integer
        ' This is the same arrow interval as in the wall routine: an intermediate arrow after this
        ' many nonzero-direction vertices.
        Dim iposMax As Integer = BinaryResources.GetInt(21)
        Dim iLowPt As Integer
        ' If the line has no direction array, nothing is drawn.
        If aPo2.xDir IsNot Nothing Then
            Dim iCurEl As Integer
            If aPo2.xDir(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                iLowPt = BinaryResources.GetInt(1)
                ys = CInt(y1 + (view.Ymax - aPo2.yp(iLowPt)) * yScale)
                ' The start offset uses the larger of sxi and sxj at the first point, made
                ' positive only after Max is taken, times stressScale and against xDir.
                xs = CInt(x1 + (aPo2.xp(iLowPt) - view.Xmin) * xScale - Math.Abs(Math.Max(aPo2.sxi(iLowPt, iStage), aPo2.sxj(iLowPt, iStage))) * stressScale * aPo2.xDir(iLowPt))
                ANpos = BinaryResources.GetInt(1)
                If aPo2.xDir(iLowPt) <> 0 Then
                    xe = CInt(x1 + (aPo2.xp(iLowPt) - view.Xmin) * xScale)
                    ye = ys
                    ' The opening arrow is skipped when its two ends map to the same pixel column.
                    If xe <> xs Then
                        GraphDrawing2.Draw_Arrow_FromTo(gr, xs, ys, xe, ye, CStr(Math.Round(aPo2.sxi(iLowPt, iStage), BinaryResources.GetInt(2))), BinaryResources.GetInt(1) <> 0, Color.Black, sPo, bl2)
                    End If
                    If UnitConversions.ShowMeshLines Then
                        If Math.Round(aPo2.sxi(iLowPt, iStage), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
                            SVal = CStr(Math.Round(aPo2.sxi(iLowPt, iStage), BinaryResources.GetInt(2)))
                            ' The label starts at the stress point with no width shift, unlike the
                            ' matching label in the wall routine.
                            gr.DrawString(SVal, sPo, bl, xs, ys)
                        End If
                    End If
                End If
                ' In this branch the sloped line goes to the sxj point and the horizontal step
                ' ends at the sxi point. The position then continues from the sxj point, and
                ' arrows are labelled with sxj.
                For iCurEl = BinaryResources.GetInt(0) To (aPo2.np)
                    If aPo2.xDir(iCurEl) <> 0 Then
                        ANpos = ANpos + BinaryResources.GetInt(0)
                        yn = CInt(y1 + (view.Ymax - aPo2.yp(iCurEl)) * yScale)
                        xn = CInt(x1 + (aPo2.xp(iCurEl) - view.Xmin) * xScale - Math.Abs(aPo2.sxj(iCurEl, iStage)) * stressScale * aPo2.xDir(iCurEl))
                        gr.DrawLine(Pe, xs, ys, xn, yn)
                        xnj = CInt(x1 + (aPo2.xp(iCurEl) - view.Xmin) * xScale - Math.Abs(aPo2.sxi(iCurEl, iStage)) * stressScale * aPo2.xDir(iCurEl))
                        gr.DrawLine(Pe, xn, yn, xnj, yn)
                        xs = xn
                        ys = yn
                        If ANpos = iposMax Then
                            xe = CInt(x1 + (aPo2.xp(iCurEl) - view.Xmin) * xScale)
                            ye = ys
                            GraphDrawing2.Draw_Arrow_FromTo(gr, xs, ys, xe, ye, CStr(Math.Round(aPo2.sxj(iCurEl, iStage), BinaryResources.GetInt(2))), BinaryResources.GetInt(1) <> 0, Color.Black, sPo, bl2)
                            ANpos = BinaryResources.GetInt(1)
                        End If
                    End If
                Next iCurEl
                ' The closing arrow leaves from the current position at the last point and is
                ' labelled with sxj.
                iLowPt = aPo2.np
                If aPo2.xDir(iLowPt) <> 0 Then
                    xe = CInt(x1 + (aPo2.xp(iLowPt) - view.Xmin) * xScale)
                    ye = ys
                    GraphDrawing2.Draw_Arrow_FromTo(gr, xs, ys, xe, ye, CStr(Math.Round(aPo2.sxj(iLowPt, iStage), BinaryResources.GetInt(2))), BinaryResources.GetInt(1) <> 0, Color.Black, sPo, bl2)
                    If UnitConversions.ShowMeshLines Then
                        If Math.Round(aPo2.sxj(iLowPt, iStage), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
                            SVal = CStr(Math.Round(aPo2.sxj(iLowPt, iStage), BinaryResources.GetInt(2)))
                            gr.DrawString(SVal, sPo, bl, xs, ys)
                        End If
                    End If
                End If
            ElseIf aPo2.xDir(BinaryResources.GetInt(1)) < BinaryResources.GetInt(1) Then  'the orientation is towars negative values
                ' The negative-direction start uses sxj alone, with the offset flipped to the
                ' other side of the wall by the sign of xDir.
                iLowPt = BinaryResources.GetInt(1)
                ys = CInt(y1 + (view.Ymax - aPo2.yp(iLowPt)) * yScale)
                xs = CInt(x1 + (aPo2.xp(iLowPt) - view.Xmin) * xScale - Math.Abs(aPo2.sxj(iLowPt, iStage)) * stressScale * aPo2.xDir(iLowPt))
                ANpos = BinaryResources.GetInt(1)
                If aPo2.xDir(iLowPt) <> 0 Then
                    xe = CInt(x1 + (aPo2.xp(iLowPt) - view.Xmin) * xScale)
                    ye = ys
                    GraphDrawing2.Draw_Arrow_FromTo(gr, xs, ys, xe, ye, CStr(Math.Round(aPo2.sxj(iLowPt, iStage), BinaryResources.GetInt(2))), BinaryResources.GetInt(1) <> 0, Color.Black, sPo, bl2)
                    If UnitConversions.ShowMeshLines Then
                        If Math.Round(aPo2.sxj(iLowPt, iStage), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
                            SVal = CStr(Math.Round(aPo2.sxj(iLowPt, iStage), BinaryResources.GetInt(2)))
                            gr.DrawString(SVal, sPo, bl, xs, ys)
                        End If
                    End If
                End If
                ' Each vertex adds a sloped line to the sxi point and a horizontal step to the sxj
                ' point. Drawing continues from the sxi point, so arrows and the closing label use
                ' sxi.
                For iCurEl = BinaryResources.GetInt(0) To (aPo2.np)
                    If aPo2.xDir(iCurEl) <> 0 Then
                        ANpos = ANpos + BinaryResources.GetInt(0)
                        yn = CInt(y1 + (view.Ymax - aPo2.yp(iCurEl)) * yScale)
                        xn = CInt(x1 + (aPo2.xp(iCurEl) - view.Xmin) * xScale - Math.Abs(aPo2.sxi(iCurEl, iStage)) * stressScale * aPo2.xDir(iCurEl))
                        gr.DrawLine(Pe, xs, ys, xn, yn)
                        xnj = CInt(x1 + (aPo2.xp(iCurEl) - view.Xmin) * xScale - Math.Abs(aPo2.sxj(iCurEl, iStage)) * stressScale * aPo2.xDir(iCurEl))
                        gr.DrawLine(Pe, xn, yn, xnj, yn)

                        xs = xn
                        ys = yn
                        If ANpos = iposMax Then
                            xe = CInt(x1 + (aPo2.xp(iCurEl) - view.Xmin) * xScale)
                            ye = ys
                            GraphDrawing2.Draw_Arrow_FromTo(gr, xs, ys, xe, ye, CStr(Math.Round(aPo2.sxi(iCurEl, iStage), BinaryResources.GetInt(2))), BinaryResources.GetInt(1) <> 0, Color.Black, sPo, bl2)
                            ANpos = BinaryResources.GetInt(1)
                        End If
                    End If
                Next iCurEl
                ' The closing arrow and label at point np take sxi, the value at the position the
                ' loop ended on.
                iLowPt = aPo2.np
                If aPo2.xDir(iLowPt) <> 0 Then
                    xe = CInt(x1 + (aPo2.xp(iLowPt) - view.Xmin) * xScale)
                    ye = ys
                    GraphDrawing2.Draw_Arrow_FromTo(gr, xs, ys, xe, ye, CStr(Math.Round(aPo2.sxi(iLowPt, iStage), BinaryResources.GetInt(2))), BinaryResources.GetInt(1) <> 0, Color.Black, sPo, bl2)
                    If UnitConversions.ShowMeshLines Then
                        If Math.Round(aPo2.sxi(iLowPt, iStage), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
                            SVal = CStr(Math.Round(aPo2.sxi(iLowPt, iStage), BinaryResources.GetInt(2)))
                            gr.DrawString(SVal, sPo, bl, xs, ys)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Module
