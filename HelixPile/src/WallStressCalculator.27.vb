' Draws pressure diagrams beside geometry lines and wall segments. Each line point is mapped to
' the screen and then shifted by its scaled value, either along an angle or vertically.
' Consecutive shifted points are joined into a polyline, and arrows labelled with the rounded
' value run from that polyline back to the line at the first point, every time a step counter
' reaches a resource-defined step, and at the last point. The wall routine repeats this for every
' wall segment with its own inclination. It reads each segment's water pressures for one stage and
' then writes per-segment min/max labels.
Partial Module WallStressCalculator

#Region "Internal Pressures"

    ''' <summary>
    ''' Draws one column of a values table along lineSeg. When the point at the resource index is
    ''' flagged IsAtBot, each point is shifted against the given angle. Otherwise each point is
    ''' shifted vertically by yDir. Labels are written only for values that pass the rounding test
    ''' and only when mesh lines are shown. Nothing is drawn unless graph.DrawCurve is set and the
    ''' line's xp, IsKey and IsAtBot arrays exist.
    ''' </summary>
    Public Sub Draw_VerticalParameter_RT_Line(ByRef gr As Graphics,
                                              ByVal col As Integer,
                                              ByRef lineSeg As SectionGeometry.RtLine,
                                              ByRef graph As GraphDrawing2.GraphSettings,
                                              ByVal valueScale As Double,
                                              ByVal originX As Double,
                                              ByVal originY As Double,
                                              ByRef angle As Double,
                                              ByRef linePen As Pen,
                                              ByRef textFont As Font,
                                              ByRef textBrush As SolidBrush,
                                              ByRef arrowBrush As SolidBrush,
                                              ByRef values As Double(,),
                                              Optional ByVal IsAbsolute As Boolean = False)
        Dim idx As Integer
        Dim x1 As Integer
        Dim x2 As Integer
        Dim y1 As Integer
        Dim y2 As Integer
        Dim arrowX As Integer
        Dim arrowY As Integer
        Dim labelY As Integer

        Dim FontString As String

        ' Model-to-screen mapping used throughout: screenX = originX + (x - Xmin) * XScale and
        ' screenY = originY + (Ymax - y) * YScale, so higher model y lands higher on screen.
        ' Example: originX 50, Xmin 0, XScale 10 and x 2 give 70; originY 20, Ymax 10, YScale 10
        ' and y 4 give 80.
        Dim fact As Double = graph.XScale
        Dim factY As Double = graph.YScale
        Dim counter As Integer
        ' Arrow spacing: an intermediate arrow is drawn when counter equals this resource-defined
        ' step, and then counter is reset.
        Dim st As Integer = BinaryResources.GetInt(21)

        ' The angle is passed to Math.Sin and Math.Cos unchanged, so it must already be in
        ' radians.
        Dim angleInRadians As Double = angle

        If (graph.DrawCurve) Then

            Try
                If lineSeg.xp IsNot Nothing AndAlso lineSeg.IsKey IsNot Nothing AndAlso lineSeg.IsAtBot IsNot Nothing Then

                    Dim PressureVal As Double
                    Dim MyColor As Color = linePen.Color
                    ' The branch is chosen by the IsAtBot flag of the first point only. That one
                    ' flag decides how the whole line is drawn.
                    If (lineSeg.IsAtBot(BinaryResources.GetInt(1))) Then
                        'Draw Pressure Indicators at Bot
                        idx = BinaryResources.GetInt(1)
                        ' Doubles assigned to the Integer coordinates below are rounded to the
                        ' nearest integer by VB conversion. Pixel positions can therefore shift by
                        ' up to half a pixel.
                        PressureVal = values(idx, col) * valueScale

                        'Draw the first point of the vector diagram------------------------
                        y1 = originY + (graph.Ymax - lineSeg.yp(idx)) * factY - PressureVal * System.Math.Sin(angleInRadians)
                        x1 = originX + (lineSeg.xp(idx) - graph.Xmin) * fact - PressureVal * System.Math.Cos(angleInRadians)

                        arrowX = originX + (lineSeg.xp(idx) - graph.Xmin) * fact

                        ' The label is written only when the value, rounded to the resource digit
                        ' count, matches the resource-defined double and ShowMeshLines is on. VB's
                        ' And evaluates both sides even when the first is false.
                        If (If(Math.Round(values(idx, col), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) And UnitConversions.ShowMeshLines Then
                            ' IsAbsolute changes only the label text to the magnitude. The arrow
                            ' labels below always use the signed rounded value.
                            If IsAbsolute Then
                                FontString = CStr(Math.Round(Math.Abs(values(idx, col)), BinaryResources.GetInt(2)))
                            Else
                                FontString = CStr(Math.Round(values(idx, col), BinaryResources.GetInt(2)))
                            End If

                            labelY = y1
                            ' When the point's yDir is -1, the label is moved down by a
                            ' resource-defined pixel offset from the shifted point.
                            If lineSeg.yDir(idx) = -1 Then
                                labelY = labelY + BinaryResources.GetInt(707)
                            End If

                            gr.DrawString(FontString, textFont, textBrush, arrowX, labelY)
                        End If

                        counter = BinaryResources.GetInt(1)
                        arrowY = originY + (graph.Ymax - lineSeg.yp(idx)) * factY

                        ' The arrow runs from the shifted diagram point to the point on the line
                        ' and carries the rounded value as its text.
                        Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, arrowX, arrowY, CStr(Math.Round(values(idx, col), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), MyColor, textFont, arrowBrush)

                        ' Each pass draws a segment from the previous shifted point to the current
                        ' one and then carries the current point forward in x1 and y1. As a
                        ' result, the polyline is continuous over every index up to np inclusive.
                        For idx = BinaryResources.GetInt(0) To lineSeg.np
                            PressureVal = values(idx, col) * valueScale 'InternalPressures VALUES
                            counter = counter + BinaryResources.GetInt(0)
                            y2 = originY + (graph.Ymax - lineSeg.yp(idx)) * factY - PressureVal * System.Math.Sin(angleInRadians)
                            x2 = originX + (lineSeg.xp(idx) - graph.Xmin) * fact - PressureVal * System.Math.Cos(angleInRadians)

                            gr.DrawLine(linePen, x1, y1, x2, y2)
                            x1 = x2
                            y1 = y2

                            'Put up arrow every st
                            If counter = st Then
                                arrowX = originX + (lineSeg.xp(idx) - graph.Xmin) * fact
                                arrowY = originY + (graph.Ymax - lineSeg.yp(idx)) * factY

                                Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, arrowX, arrowY, CStr(Math.Round(values(idx, col), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), MyColor, textFont, arrowBrush)

                                counter = BinaryResources.GetInt(1)

                            End If

                        Next

                        'END LOOP FOR Vectors
                        idx = lineSeg.np
                        arrowX = originX + (lineSeg.xp(idx) - graph.Xmin) * fact
                        arrowY = originY + (graph.Ymax - lineSeg.yp(idx)) * factY

                        Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, arrowX, arrowY, CStr(Math.Round(values(idx, col), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), MyColor, textFont, arrowBrush)

                        ' The end label uses the same rounding test as the start label. It is
                        ' placed at the line point's x and the shifted point's y.
                        If (If(Math.Round(values(idx, col), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) And UnitConversions.ShowMeshLines Then
                            If IsAbsolute Then
                                FontString = CStr(Math.Round(Math.Abs(values(idx, col)), BinaryResources.GetInt(2)))
                            Else
                                FontString = CStr(Math.Round(values(idx, col), BinaryResources.GetInt(2)))
                            End If

                            labelY = y1
                            If lineSeg.yDir(idx) = -1 Then
                                labelY = labelY + BinaryResources.GetInt(707)
                            End If

                            gr.DrawString(FontString, textFont, textBrush, arrowX, labelY)
                        End If

                    Else

                        'Draw Pressure Indicators at T.O.P
                        idx = BinaryResources.GetInt(1)
                        ' In this branch only y is shifted, by |value| * valueScale * yDir, while
                        ' x stays on the line. Example: value -3, scale 2, yDir -1 and base y 80
                        ' give y1 = 80 + 6 * -1 = 74, so the point is 6 pixels above the line.
                        y1 = originY + (graph.Ymax - lineSeg.yp(idx)) * factY + Math.Abs(values(idx, col)) * valueScale * lineSeg.yDir(idx)
                        x1 = originX + (lineSeg.xp(idx) - graph.Xmin) * fact
                        counter = BinaryResources.GetInt(1)

                        ' A first point with yDir 0 gets no arrow or label, but its coordinates
                        ' still start the polyline.
                        If lineSeg.yDir(idx) <> 0 Then
                            arrowX = x1
                            arrowY = originY + (graph.Ymax - lineSeg.yp(idx)) * factY

                            Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, arrowX, arrowY, CStr(Math.Round(values(idx, col), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), MyColor, textFont, arrowBrush)

                            If (If(Math.Round(values(idx, col), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) And UnitConversions.ShowMeshLines Then
                                If IsAbsolute Then
                                    FontString = CStr(Math.Round(Math.Abs(values(idx, col)), BinaryResources.GetInt(2)))
                                Else
                                    FontString = CStr(Math.Round(values(idx, col), BinaryResources.GetInt(2)))
                                End If

                                labelY = y1
                                If lineSeg.yDir(idx) = -1 Then
                                    labelY = labelY + BinaryResources.GetInt(707)
                                End If

                                gr.DrawString(FontString, textFont, textBrush, arrowX, labelY)
                            End If
                        End If

                        For idx = BinaryResources.GetInt(0) To lineSeg.np

                            ' Points with yDir 0 are skipped. The next drawn segment then joins
                            ' the last nonzero point directly to the following one and does not
                            ' advance the counter.
                            If lineSeg.yDir(idx) <> 0 Then

                                counter = counter + BinaryResources.GetInt(0)
                                y2 = originY + (graph.Ymax - lineSeg.yp(idx)) * factY + Math.Abs(values(idx, col)) * valueScale * lineSeg.yDir(idx)
                                x2 = originX + (lineSeg.xp(idx) - graph.Xmin) * fact

                                gr.DrawLine(linePen, x1, y1, x2, y2)

                                x1 = x2
                                y1 = y2

                                'Put up arrow every st
                                If counter = st Then

                                    ' x2 can be used as the arrow's x because this branch never
                                    ' shifts x, so it equals the line point's screen x.
                                    arrowX = x2
                                    arrowY = originY + (graph.Ymax - lineSeg.yp(idx)) * factY

                                    Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, arrowX, arrowY, CStr(Math.Round(values(idx, col), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), MyColor, textFont, arrowBrush)

                                    counter = BinaryResources.GetInt(1)
                                End If

                            End If

                        Next

                        'END LOOP FOR Vectors

                        'Bottom of Insitu
                        idx = lineSeg.np
                        ' The closing arrow and label depend on yDir at np. When yDir(np) is
                        ' nonzero, the loop's last pass set x2 and y1 for index np.
                        If lineSeg.yDir(idx) <> 0 Then

                            arrowX = x2
                            arrowY = originY + (graph.Ymax - lineSeg.yp(idx)) * factY

                            Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, arrowX, arrowY, CStr(Math.Round(values(idx, col), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), MyColor, textFont, arrowBrush)

                            If (If(Math.Round(values(idx, col), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) And UnitConversions.ShowMeshLines Then
                                If IsAbsolute Then
                                    FontString = CStr(Math.Round(Math.Abs(values(idx, col)), BinaryResources.GetInt(2)))
                                Else
                                    FontString = CStr(Math.Round(values(idx, col), BinaryResources.GetInt(2)))
                                End If

                                labelY = y1
                                If lineSeg.yDir(idx) = -1 Then
                                    labelY = labelY + BinaryResources.GetInt(707)
                                End If

                                gr.DrawString(FontString, textFont, textBrush, arrowX, labelY)
                            End If

                        End If

                    End If

                End If

            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Draws one column of values along lineSeg with every point shifted against a single rotation
    ''' angle. Arrows are drawn at the first point, at each step and at the last point. When mesh
    ''' lines are shown, min/max labels are delegated to Draw_MinMaxVals_RT_Line. The diagram and
    ''' the labels sit in separate Try blocks, so a failure in one does not stop the other.
    ''' </summary>
    Public Sub Draw_NormalParameter_RT_Line(ByRef gr As Graphics,
                                            ByVal col As Integer,
                                            ByRef lineSeg As SectionGeometry.RtLine,
                                            ByRef graph As GraphDrawing2.GraphSettings,
                                            ByVal valueScale As Double,
                                            ByVal originX As Double,
                                            ByVal originY As Double,
                                            ByRef angle As Double,
                                            ByRef linePen As Pen,
                                            ByRef textFont As Font,
                                            ByRef textBrush As SolidBrush,
                                            ByRef arrowBrush As SolidBrush,
                                            ByRef values As Double(,),
                                            ByRef results As ProjectInfoHelper.ProjectInfo2,
                                            Optional ByVal IsAbsolute As Boolean = False)

        Dim idx As Integer
        Dim rotIndex As Integer
        Dim pointCount As Integer
        Dim x1 As Integer
        Dim x2 As Integer
        Dim y1 As Integer
        Dim y2 As Integer
        Dim arrowX As Integer
        Dim arrowY As Integer

        Dim PressureVal As Double 'pressure vector magnitude

        Dim fact As Double = graph.XScale
        Dim factY As Double = graph.YScale
        Dim RotationAngle2 As Double
        Dim counter As Integer
        ' The same resource-defined arrow spacing as in the vertical routine.
        Dim st As Integer = BinaryResources.GetInt(21)
        Dim ExternalLineRotation(pointCount) As Double
        Dim MyColor As Color

        ' Every filled entry of the rotation array receives the same angle argument.
        For idx = BinaryResources.GetInt(1) To pointCount
            ExternalLineRotation(idx) = angle
        Next

        ' ToArgb and FromArgb give a Color with the pen's ARGB components, which is used for the
        ' arrows.
        MyColor = Color.FromArgb(linePen.Color.ToArgb)

        If (graph.DrawCurve) Then

            Try

                x1 = arrowX
                y1 = arrowY

                If (lineSeg.xp IsNot Nothing) Then
                    'Draw Pressure Indicators
                    '-----For 1st Pressure Indicator---
                    idx = BinaryResources.GetInt(1)
                    ' The rotation is read once here and reused for every point of the line. The
                    ' whole diagram is therefore offset in one direction.
                    RotationAngle2 = ExternalLineRotation(rotIndex)

                    ' Offsets follow the same rule as the IsAtBot branch of the vertical routine:
                    ' subtract PressureVal * Sin from screen y and PressureVal * Cos from screen
                    ' x.
                    PressureVal = values(idx, col) * valueScale 'Vector MAGNITUDE of PRESSURE
                    y1 = originY + (graph.Ymax - lineSeg.yp(idx)) * factY - PressureVal * System.Math.Sin(RotationAngle2)
                    x1 = originX + (lineSeg.xp(idx) - graph.Xmin) * fact - PressureVal * System.Math.Cos(RotationAngle2)

                    counter = BinaryResources.GetInt(1)

                    arrowX = originX + (lineSeg.xp(idx) - graph.Xmin) * fact
                    arrowY = originY + (graph.Ymax - lineSeg.yp(idx)) * factY

                    Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, arrowX, arrowY, CStr(Math.Round(values(idx, col), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), MyColor, textFont, arrowBrush)

                    ' The loop carries x1 and y1 forward so each drawn segment starts where the
                    ' previous one ended.
                    For idx = BinaryResources.GetInt(0) To lineSeg.np

                        PressureVal = values(idx, col) * valueScale 'Pressure Values

                        counter = counter + BinaryResources.GetInt(0)

                        y2 = originY + (graph.Ymax - lineSeg.yp(idx)) * factY - PressureVal * System.Math.Sin(RotationAngle2)
                        x2 = originX + (lineSeg.xp(idx) - graph.Xmin) * fact - PressureVal * System.Math.Cos(RotationAngle2)

                        gr.DrawLine(linePen, x1, y1, x2, y2)

                        x1 = x2
                        y1 = y2

                        'Draw Pressure Vectors and Numbers
                        If (counter = st) Then

                            arrowX = originX + (lineSeg.xp(idx) - graph.Xmin) * fact
                            arrowY = originY + (graph.Ymax - lineSeg.yp(idx)) * factY

                            Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, arrowX, arrowY, CStr(Math.Round(values(idx, col), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), MyColor, textFont, arrowBrush)

                            counter = BinaryResources.GetInt(1)
                        End If

                    Next idx

                    '***Last Vector to the Bottom---
                    idx = lineSeg.np
                    arrowX = originX + (lineSeg.xp(idx) - graph.Xmin) * fact
                    arrowY = originY + (graph.Ymax - lineSeg.yp(idx)) * factY

                    Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, arrowX, arrowY, CStr(Math.Round(values(idx, col), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), MyColor, textFont, arrowBrush)

                End If

            Catch ex As Exception

            End Try

            ' Min/max labels are drawn only in mesh-line mode. They receive the original angle and
            ' the Solvent member of results as well as the values column.
            If UnitConversions.ShowMeshLines Then
                Try
                    Draw_MinMaxVals_RT_Line(gr, col, lineSeg, values, graph, valueScale, originX, originY,
                                            CBool(BinaryResources.GetInt(0)), results, angle, results.Solvent)
                Catch ex As Exception

                End Try

            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws water pressure diagrams for one stage along every line segment of a wall. Each segment
    ''' is offset at its own inclination from B_RT_Wall and uses its up array at column stage. When
    ''' mesh lines are shown, Draw_MinMaxVals_RT_wall labels each segment's min/max. The pen, font
    ''' and brushes are created here, so arrows are blue and their labels are written with the black
    ''' brush.
    ''' </summary>
    Public Sub Draw_WaterStresses_RT_Wall(ByRef gr As Graphics,
                                          ByVal stage As Integer,
                                          ByRef solver As WallAnalysis.WallSolver,
                                          ByRef wall As WallData,
                                          ByRef graph As GraphDrawing2.GraphSettings,
                                          ByVal valueScale As Double,
                                          ByVal originX As Double,
                                          ByVal originY As Double,
                                          ByRef retWall As WallAnalysis.RetainingWall,
                                          ByRef results As ProjectInfoHelper.ProjectInfo2)

        Dim idx As Integer
        Dim seg As Integer

        Dim linePen As Pen = New Pen(Color.Black) With {.Width = BinaryResources.GetFloat(0)}

        Dim x1 As Integer
        Dim x2 As Integer
        Dim y1 As Integer
        Dim y2 As Integer
        Dim arrowX As Integer
        Dim arrowY As Integer

        ' The label font family name comes from TextDecoder, and the size and style come from
        ' resource values.
        Dim labelFont As Font = New Font(TextDecoder.Decode("", 61608), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))

        Dim blueBrush As SolidBrush = New SolidBrush(Color.Blue)
        Dim blackBrush As SolidBrush = New SolidBrush(Color.Black)

        Dim PressureVal As Double 'pressure vector magnitude
        Dim fact As Double = graph.XScale
        Dim factY As Double = graph.YScale
        Dim angleInRadians As Double
        Dim counter As Integer
        ' The same resource-defined arrow spacing as in the other routines.
        Dim st As Integer = BinaryResources.GetInt(21)

        ' The number of segments comes from the upper bound of the dimension of LineSegments given
        ' by the resource index. The inclination array is sized to match it.
        Dim upper As Integer = wall.LineSegments.GetUpperBound(BinaryResources.GetInt(1))
        Dim TensionCutInclinations(upper) As Double

        ' Inclinations are computed once per segment before drawing, so B_RT_Wall is called a
        ' single time for each segment.
        For idx = BinaryResources.GetInt(1) To upper
            TensionCutInclinations(idx) = B_RT_Wall(wall, idx)
        Next idx

        If (graph.DrawCurve) Then

            ' This start point is at the wall top and solver.RES.x. Each segment that has points
            ' overwrites x1 and y1 before drawing anything.
            arrowY = originY + (graph.Ymax - retWall.Top) * factY
            arrowX = originX + (solver.RES.x - graph.Xmin) * fact

            Try

                x1 = arrowX
                y1 = arrowY

                ' Segments are drawn independently. Every segment starts its own polyline and
                ' counter, so diagrams of neighbouring segments are not joined.
                For seg = BinaryResources.GetInt(1) To wall.LineSegments.GetUpperBound(BinaryResources.GetInt(1))

                    ' Segments without xp are skipped entirely, with no arrows and no lines.
                    If wall.LineSegments(seg).xp IsNot Nothing Then
                        'Draw Pressure Indicators
                        '-----For 1st Pressure Indicator---
                        idx = BinaryResources.GetInt(1)

                        angleInRadians = TensionCutInclinations(seg)

                        ' up(idx, stage) selects the pore-water value of point idx for the
                        ' requested stage column. It is scaled the same way as in the line
                        ' routines.
                        PressureVal = wall.LineSegments(seg).up(idx, stage) * valueScale 'VECTOR MAGNITUDE
                        y1 = originY + (graph.Ymax - wall.LineSegments(seg).yp(idx)) * factY - PressureVal * System.Math.Sin(angleInRadians)
                        x1 = originX + (wall.LineSegments(seg).xp(idx) - graph.Xmin) * fact - PressureVal * System.Math.Cos(angleInRadians)

                        counter = BinaryResources.GetInt(1)

                        arrowX = originX + (wall.LineSegments(seg).xp(idx) - graph.Xmin) * fact
                        arrowY = originY + (graph.Ymax - wall.LineSegments(seg).yp(idx)) * factY

                        Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, arrowX, arrowY, CStr(Math.Round(wall.LineSegments(seg).up(idx, stage), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), Color.Blue, labelFont, blackBrush)

                        ' Inside a segment the polyline is continuous. An arrow is added whenever
                        ' counter reaches st.
                        For idx = BinaryResources.GetInt(0) To wall.LineSegments(seg).np

                            PressureVal = wall.LineSegments(seg).up(idx, stage) * valueScale 'VECTOR MAGNITUDE

                            counter = counter + BinaryResources.GetInt(0)

                            y2 = originY + (graph.Ymax - wall.LineSegments(seg).yp(idx)) * factY - PressureVal * System.Math.Sin(angleInRadians)
                            x2 = originX + (wall.LineSegments(seg).xp(idx) - graph.Xmin) * fact - PressureVal * System.Math.Cos(angleInRadians)

                            gr.DrawLine(linePen, x1, y1, x2, y2)

                            x1 = x2
                            y1 = y2

                            If (counter = st) Then
                                arrowX = originX + (wall.LineSegments(seg).xp(idx) - graph.Xmin) * fact
                                arrowY = originY + (graph.Ymax - wall.LineSegments(seg).yp(idx)) * factY

                                Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, arrowX, arrowY, CStr(Math.Round(wall.LineSegments(seg).up(idx, stage), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), Color.Blue, labelFont, blackBrush)

                                counter = BinaryResources.GetInt(1)
                            End If

                        Next idx

                        ' The closing arrow starts from the last shifted vertex left in x1 and y1
                        ' and ends at the segment's point np.
                        idx = wall.LineSegments(seg).np
                        arrowX = originX + (wall.LineSegments(seg).xp(idx) - graph.Xmin) * fact
                        arrowY = originY + (graph.Ymax - wall.LineSegments(seg).yp(idx)) * factY

                        Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, arrowX, arrowY, CStr(Math.Round(wall.LineSegments(seg).up(idx, stage), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), Color.Blue, labelFont, blackBrush)

                    End If

                Next seg

            Catch ex As Exception

            End Try

            ' Min/max labels are written per segment and receive that segment's up array and its
            ' index. The loop sits in its own Try, so a failure here does not affect the diagrams
            ' already drawn.
            If UnitConversions.ShowMeshLines Then

                Try

                    For idx = BinaryResources.GetInt(1) To wall.LineSegments.GetUpperBound(BinaryResources.GetInt(1))
                        'Write Min Max Values of each segment
                        Call Draw_MinMaxVals_RT_wall(gr, stage, wall, wall.LineSegments(idx), wall.LineSegments(idx).up, graph,
                                                     valueScale, originX, originY, CBool(BinaryResources.GetInt(0)), idx, results)

                    Next idx

                Catch ex As Exception

                End Try
            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws one column of lineSeg's own up array as a pressure diagram with the same angle offset,
    ''' step arrows and end arrows as the other routines. The screen scale factors arrive as
    ''' arguments rather than from graph. Arrows are always blue. There is no Try and no DrawCurve
    ''' check here, so exceptions reach the caller.
    ''' </summary>
    Public Sub Draw_WaterPressuresRTLine(ByRef lineSeg As SectionGeometry.RtLine,
                                         ByRef col As Integer,
                                         ByRef gr As Graphics,
                                         ByRef graph As GraphDrawing2.GraphSettings,
                                         ByRef fact As Double,
                                         ByRef factY As Double,
                                         ByRef valueScale As Double,
                                         ByRef linePen As Pen,
                                         ByRef textFont As Font,
                                         ByRef arrowBrush As Brush,
                                         ByRef originX As Integer,
                                         ByRef originY As Integer,
                                         ByRef angle As Double)

        Dim x1 As Integer
        Dim y1 As Integer
        Dim x2 As Integer
        Dim y2 As Integer
        Dim PressureLineLocation_X As Integer
        Dim PressureLineLocation_Y As Integer
        Dim idx As Integer

        Dim PressureVal As Double 'pressure vector magnitude

        Dim angleInRadians As Double = angle

        Dim counter As Integer
        Dim st As Integer = BinaryResources.GetInt(21)

        ' Without xp the routine draws nothing. It still reads yp, np and up freely once xp
        ' exists.
        If lineSeg.xp IsNot Nothing Then

            idx = BinaryResources.GetInt(1)
            PressureVal = lineSeg.up(idx, col) * valueScale 'VECTOR MAGNITUDE
            ' Offsets use the same rule as elsewhere. Example: up 4, valueScale 3 and angle 0 give
            ' PressureVal 12, so x1 lies 12 pixels left of the line point and y1 is on it.
            y1 = originY + (graph.Ymax - lineSeg.yp(idx)) * factY - PressureVal * Math.Sin(angleInRadians)
            x1 = originX + (lineSeg.xp(idx) - graph.Xmin) * fact - PressureVal * Math.Cos(angleInRadians)

            counter = BinaryResources.GetInt(1)

            ' The first arrow runs from the shifted start point to the line point of the resource
            ' start index.
            PressureLineLocation_X = originX + (lineSeg.xp(idx) - graph.Xmin) * fact
            PressureLineLocation_Y = originY + (graph.Ymax - lineSeg.yp(idx)) * factY

            Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, PressureLineLocation_X, PressureLineLocation_Y, CStr(Math.Round(lineSeg.up(idx, col), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), Color.Blue, textFont, arrowBrush)

            ' Each pass joins the previous shifted point to the current one and carries it
            ' forward. When counter equals st, an arrow is drawn back to the line point and the
            ' counter is reset.
            For idx = BinaryResources.GetInt(0) To lineSeg.np
                PressureVal = lineSeg.up(idx, col) * valueScale 'VECTOR MAGNITUDE
                counter = counter + BinaryResources.GetInt(0)
                y2 = originY + (graph.Ymax - lineSeg.yp(idx)) * factY - PressureVal * Math.Sin(angleInRadians)
                x2 = originX + (lineSeg.xp(idx) - graph.Xmin) * fact - PressureVal * Math.Cos(angleInRadians)

                gr.DrawLine(linePen, x1, y1, x2, y2)

                x1 = x2
                y1 = y2

                If counter = st Then

                    PressureLineLocation_X = originX + (lineSeg.xp(idx) - graph.Xmin) * fact
                    PressureLineLocation_Y = originY + (graph.Ymax - lineSeg.yp(idx)) * factY

                    Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, PressureLineLocation_X, PressureLineLocation_Y, CStr(Math.Round(lineSeg.up(idx, col), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), Color.Blue, textFont, arrowBrush)

                    counter = BinaryResources.GetInt(1)
                End If

            Next

            ' After the loop, x1 and y1 are the shifted point of np, so the final arrow closes the
            ' diagram at the line's last point.
            idx = lineSeg.np
            PressureLineLocation_X = originX + (lineSeg.xp(idx) - graph.Xmin) * fact
            PressureLineLocation_Y = originY + (graph.Ymax - lineSeg.yp(idx)) * factY

            Call GraphDrawing2.Draw_Arrow_FromTo(gr, x1, y1, PressureLineLocation_X, PressureLineLocation_Y, CStr(Math.Round(lineSeg.up(idx, col), BinaryResources.GetInt(2))), CBool(BinaryResources.GetInt(1)), Color.Blue, textFont, arrowBrush)

        End If
    End Sub

#End Region

End Module
