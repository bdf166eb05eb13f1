' Draws the plan view of a hydraulic strut into a GDI+ Graphics, mapping model coordinates to
' pixels through the settings (Xmin, Ymax, XScale, YScale). DrawStrut2D_PLAN works inward from
' both ends. From the start it lays the connector, the optional jack and the left transitions,
' moving a cursor along the strut axis after each piece. From the end it lays the connector and
' the right transitions, then fills the remaining gap with strut sections. The helpers build each
' piece in a local frame and rotate it about its start point with GeometryHelpers. They fill and
' stroke it with the shared pen and brush and append it to the caller's outline path.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Module StrutModel
    Partial Public Class Strut
        ' Kinds of hydraulic-strut component: a standard-length strut segment is type 0, the jack type 1
        ' (as the waler's auto-complete writes them).
        Private Enum ConnectionType
            ''' <summary>
            ''' Each HYDcomponents entry's Type is compared with this value in the plan drawing, so
            ''' only entries of this kind are drawn as strut sections.
            ''' </summary>
            Strut = StrutHelpers.HydraulicComponent.TypeZero
        End Enum

        'Λίστα μεταβάσεων στο αριστερό άκρο
        'Λίστα μεταβάσεων στο δεξί άκρο


        Public Sub DrawStrut2D_PLAN(ByRef gr As Graphics, ByRef xStart As Double, ByRef yStart As Double, ByRef xEnd As Double, ByRef yEnd As Double, ByRef hasEndConnector As Boolean, ByRef startAngle As Double, ByRef endAngle As Double, xOrigin As Integer, yOrigin As Integer, ByRef settings As GraphDrawing2.GraphSettings, config As ProjectInfoHelper.ProjectInfo2, ByRef fillColor As Color, ByRef outline As GraphicsPath, ByRef strutData As StrutHelpers.Strut)
            ' A new path is made when the caller passes Nothing, and an existing one is cleared,
            ' so afterwards the outline holds only this strut's shapes; ByRef hands a newly
            ' created path back to the caller.
            If outline Is Nothing Then outline = New GraphicsPath
            outline.Reset()

            ' The brush and pen are shared by every helper called below and are disposed only at
            ' the end of this method.
            Dim brush As New SolidBrush(fillColor)

            Dim pen As New Pen(Color.Black, 1)
            ' The direction stays 1 here; the helpers multiply axial offsets by it, while the
            ' rotation by angle gives the real orientation.
            Dim direction As Integer = 1

            Dim x1 As Double
            Dim y1 As Double
            ' The start cursor begins at the connector's hinge, half of Lconnect from the start
            ' point along startAngle; for example, start (0,0), startAngle 0 and Lconnect 0.4 give
            ' (0.2, 0).
            x1 = xStart + Cos(startAngle) * (Lconnect) * 0.5
            y1 = yStart + Sin(startAngle) * (Lconnect) * 0.5
            Dim x2 As Double = xEnd
            Dim y2 As Double = yEnd
            ' Without an end connector, the axis runs straight to the end point itself.
            If hasEndConnector = True Then
                x2 = xEnd + Cos(endAngle) * (Lconnect) * 0.5
                y2 = yEnd + Sin(endAngle) * (Lconnect) * 0.5
            End If
            ' The angle is used as the direction from the start side toward the end side: every
            ' start-side piece moves the cursor by +Cos/+Sin of it.
            Dim angle As Double = GeometryHelpers.FindAnglefromX(x2, y2, x1, y1)

            ' The connector is centred on the real start point, with its first plate turned to
            ' startAngle and its second plate to the strut axis.
            DrawConnector2D_Normal(gr, xStart, yStart, xOrigin, yOrigin, settings, fillColor, Lconnect * 0.5, pen, brush, startAngle, angle, outline)

            ' The cursor moves another half Lconnect along the axis, past the tip of the
            ' connector's second plate, so the next piece butts onto it.
            x1 = x1 + Cos(angle) * (Lconnect) * 0.5
            y1 = y1 + Sin(angle) * (Lconnect) * 0.5

            Dim hydraulicLength As Double
            ' With more than one HYDcomponents entry, the first entry's length replaces
            ' LHydraulicUnit; with zero or one entry, the default length is used.
            If UseJack = True Then
                hydraulicLength = LHydraulicUnit
                If strutData.HYDcomponents.Count > 1 Then
                    hydraulicLength = strutData.HYDcomponents(0).Length
                End If

                DrawHydraulicSection2D(gr, x1, y1, direction, angle, settings, xOrigin, yOrigin, pen, brush, config, outline, hydraulicLength)
                ' The cursor moves by the drawn jack length, so the left transitions start where
                ' the jack ends.
                x1 = x1 + hydraulicLength * Cos(angle)
                y1 = y1 + hydraulicLength * Sin(angle)
            End If

            ' Transitions with zero or negative length are skipped and do not move the cursor.
            If LeftTransitions.Count <> 0 Then
                For idx As Integer = 0 To LeftTransitions.Count - 1
                    If LeftTransitions(idx).Length > 0 Then
                        DrawTransition2D(gr, LeftTransitions(idx), x1, y1, direction, angle, settings, xOrigin, yOrigin, pen, brush, config, True, outline)
                        x1 = x1 + LeftTransitions(idx).Length * Cos(angle)
                        y1 = y1 + LeftTransitions(idx).Length * Sin(angle)
                    End If
                Next
            End If
            ' The end side is built from the end point inward, so its pieces face back along the
            ' reversed axis.
            Dim reverseAngle As Double = angle + PI
            If hasEndConnector = True Then
                DrawConnector2D_Normal(gr, xEnd, yEnd, xOrigin, yOrigin, settings, fillColor, Lconnect * 0.5, pen, brush, endAngle, reverseAngle, outline)

                ' The end hinge is found as on the start side and then moved half Lconnect back
                ' toward the start, giving the inner tip of the end connector.
                x2 = xEnd + Cos(endAngle) * (Lconnect) * 0.5
                y2 = yEnd + Sin(endAngle) * (Lconnect) * 0.5
                x2 = x2 + Cos(reverseAngle) * (Lconnect) * 0.5
                y2 = y2 + Sin(reverseAngle) * (Lconnect) * 0.5
            Else
                x2 = xEnd
                y2 = yEnd
            End If

            If RightTransitions.Count <> 0 Then
                For idx As Integer = 0 To RightTransitions.Count - 1
                    If RightTransitions(idx).Length > 0 Then
                        DrawTransition2D(gr, RightTransitions(idx), x2, y2, direction, reverseAngle, settings, xOrigin, yOrigin, pen, brush, config, True, outline)
                        ' Subtracting along angle is the same as stepping along reverseAngle, so
                        ' x2,y2 ends at the inner face of the last right transition.
                        x2 = x2 - RightTransitions(idx).Length * Cos(angle)
                        y2 = y2 - RightTransitions(idx).Length * Sin(angle)
                    End If
                Next
            End If

            ' With zero or one component, one section spans the whole gap between the two cursors;
            ' for example, cursors at (1,0) and (4,0) give a length of 3.
            If strutData.HYDcomponents.Count <= 1 Then
                Dim totalLength As Double = Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)
                DrawStrutSection(gr, x1, y1, totalLength, direction, angle, settings, xOrigin, yOrigin, pen, brush, config, True, outline)
            Else
                ' Otherwise, sections are laid from the start-side cursor using the listed lengths
                ' from index 1 on, because index 0 was drawn as the jack. Entries of other types
                ' are neither drawn nor move the cursor, and the lengths are not fitted to the
                ' gap.
                Dim xSection As Double = x1
                Dim ySection As Double = y1
                For idx As Integer = 1 To strutData.HYDcomponents.Count - 1
                    If strutData.HYDcomponents(idx).Type = ConnectionType.Strut Then
                        Dim sectionLength As Double = strutData.HYDcomponents(idx).Length
                        DrawStrutSection(gr, xSection, ySection, sectionLength, direction, angle, settings, xOrigin, yOrigin, pen, brush, config, True, outline)
                        xSection = xSection + strutData.HYDcomponents(idx).Length * Cos(angle)
                        ySection = ySection + strutData.HYDcomponents(idx).Length * Sin(angle)
                    End If
                Next
            End If

            brush.Dispose()
            pen.Dispose()
        End Sub


        ''' <summary>
        ''' Draws a connector as two stacks of axis-aligned, unrotated rectangles in screen space:
        ''' one stack at xStart and one nearer the middle of the span, each centred vertically on
        ''' yCenter.
        ''' </summary>
        Public Sub DrawConnector2D(ByRef gr As Graphics, ByRef xStart As Double, ByRef yCenter As Double, ByRef xEnd As Double, xOrigin As Integer, yOrigin As Integer, ByRef settings As GraphDrawing2.GraphSettings, ByRef fillColor As Color, ByRef plateSize As Double, ByRef pen As Pen, ByRef brush As Brush)

            Dim plateHeight As Integer
            ' Plates are at least 5 pixels high, and the assignment to Integer rounds the scaled
            ' value.
            plateHeight = Max(plateSize * settings.YScale, 5)

            Dim widthRatio As Double
            widthRatio = 0.3

            ' If either plate count of a connector is zero, both counts are reset to 2 and 3; this
            ' writes the connector fields, so the defaults remain after the call.
            If StartConnector.Npl_Start = 0 Or StartConnector.Npl_Strut = 0 Then
                StartConnector.Npl_Strut = 2
                StartConnector.Npl_Start = 3
            End If
            If EndConnector.Npl_Start = 0 Or EndConnector.Npl_Strut = 0 Then
                EndConnector.Npl_Strut = 2
                EndConnector.Npl_Start = 3
            End If

            Dim yCenterGR As Double
            ' The y axis is flipped because screen y grows downward, so the distance below Ymax is
            ' what gets scaled.
            yCenterGR = yOrigin + (settings.Ymax - yCenter) * settings.YScale
            Dim yTop As Integer

            ' Stacked plates are separated by gaps one plate high, so n plates span 2n-1 heights;
            ' the top sits half of that above the centre. For example, n=3 gives 2.5 heights.
            Dim offset As Double = (StartConnector.Npl_Start * 2 - 1) / 2
            yTop = yCenterGR - offset * plateHeight

            Dim xLeft As Integer

            Dim plateWidth As Integer
            ' The width is the span in pixels (at least 5) times 0.5+0.3/2 = 0.65; for example, a
            ' 100-pixel span gives 65 pixels.
            plateWidth = Max(Abs(xEnd - xStart) * settings.XScale, 5) * (0.5 + widthRatio / 2)

            'Δεξί μέρος
            xLeft = xOrigin + (xStart - settings.Xmin) * settings.XScale
            ' When drawing right to left, the first stack is shifted so that it extends leftward
            ' from xStart.
            If xEnd < xStart Then xLeft = xLeft - plateWidth
            For s = 1 To StartConnector.Npl_Start
                gr.FillRectangle(brush, xLeft, yTop, plateWidth, plateHeight)
                gr.DrawRectangle(pen, xLeft, yTop, plateWidth, plateHeight)
                yTop = yTop + 2 * plateHeight
            Next
            'ΑΡΙΣΤΕΡΟ ΜΕΡΟΣ
            xLeft = xOrigin + (xStart + (xEnd - xStart) * (0.5 - widthRatio / 2) - settings.Xmin) * settings.XScale
            ' The second stack normally starts 0.35 of the span past xStart; when the span is
            ' reversed, it starts at xEnd instead.
            If xEnd < xStart Then xLeft = xOrigin + (xEnd - settings.Xmin) * settings.XScale

            offset = (EndConnector.Npl_Strut * 2 - 1) / 2
            yTop = yCenterGR - offset * plateHeight

            For s = 1 To EndConnector.Npl_Strut
                gr.FillRectangle(brush, xLeft, yTop, plateWidth, plateHeight)
                gr.DrawRectangle(pen, xLeft, yTop, plateWidth, plateHeight)
                yTop = yTop + 2 * plateHeight
            Next
        End Sub


        ''' <summary>
        ''' Draws a two-plate hinged connector. The first plate is built around the centre point and
        ''' turned to connectorAngle. The second plate is built around the hinge half Lconnect away
        ''' and turned to the strut angle. A pin circle is drawn at the hinge.
        ''' </summary>
        Public Sub DrawConnector2D_Normal(ByRef gr As Graphics, ByRef xCenter As Double, ByRef yCenter As Double, xOrigin As Integer, yOrigin As Integer, ByRef settings As GraphDrawing2.GraphSettings, ByRef fillColor As Color, ByRef plateSize As Double, ByRef pen As Pen, ByRef brush As Brush, ByRef connectorAngle As Double, ByRef strutAngle As Double, ByRef outline As GraphicsPath)

            Dim firstPath As New GraphicsPath

            Dim plateHeight As Integer
            plateHeight = Max(plateSize * settings.YScale, 5)

            Dim widthRatio As Double
            widthRatio = 0.3

            ' The connector width equals Lconnect, so the outer part of each plate is as wide as
            ' the whole connector is long.
            Dim connectorWidth As Double = Lconnect
            Dim xs(17) As Double
            Dim ys(17) As Double

            'Συνγραφή σημείου εισόδου
            xs(0) = xCenter
            xs(1) = xCenter
            ' The plate tapers into a tongue. With Lconnect 1 the set corners are (0,0), (0,-0.5),
            ' (0.35,-0.5), (0.65,-0.15), (0.65,0.15), (0.35,0.5) and (0,0.5), relative to the
            ' centre.
            xs(2) = xCenter + Lconnect * (0.5 - widthRatio / 2) 'hinge
            xs(3) = xs(2) + Lconnect * widthRatio
            xs(15) = xs(3)
            xs(16) = xs(2)
            xs(17) = xs(0)

            ys(0) = yCenter
            ys(1) = yCenter - connectorWidth * 0.5
            ys(2) = ys(1) 'hinge
            ys(3) = yCenter - 0.5 * widthRatio * connectorWidth
            ys(15) = yCenter + 0.5 * widthRatio * connectorWidth
            ys(16) = yCenter + connectorWidth * 0.5
            ys(17) = ys(16)


            If connectorAngle <> 0 Then
                ' The rotation is about the centre point, so the plate swings around the
                ' connection point; an angle of zero skips the rotation.
                GeometryHelpers.Rotate_CoordinatesMult(xs, ys, xCenter, yCenter, connectorAngle)
            End If
            '   Διαδικασία ανακατασκευής πολυγώνου 18 σημείων
            Dim xHinge As Double = xCenter + Lconnect * 0.5
            Dim yHinge As Double = yCenter

            Dim points(xs.GetUpperBound(0)) As PointF

            For w = 0 To points.GetUpperBound(0)
                ' Model-to-pixel mapping, with x offset from Xmin and y flipped from Ymax.
                points(w).X = xOrigin + (xs(w) - settings.Xmin) * settings.XScale
                points(w).Y = yOrigin + (settings.Ymax - ys(w)) * settings.YScale
            Next
            'Πρόσθεση πολυγώνου στον οπισθότερο αιγοδίαυλο
            firstPath.AddPolygon(points)

            'Νέα αρχή
            If connectorAngle <> 0 Then
                ' The hinge gets the same rotation as the first plate, so it stays on that plate's
                ' tongue, 0.5 Lconnect from the centre.
                GeometryHelpers.Rotate_Coordinates(xHinge, yHinge, xCenter, yCenter, connectorAngle)
            End If

            Dim xCircle As Double = xHinge
            Dim yCircle As Double = yHinge
            'Εδώ πρέπει να ανακατασκευάσουμε την μορφή αλλά ως προς το κέντρο του άκρου
            Dim secondPath As New GraphicsPath
            'Συνγραφή σημείου εισόδου
            xs(0) = xHinge + Lconnect * 0.5
            ' The second plate is mirrored: its wide end lies half Lconnect beyond the hinge, and
            ' its tongue spans the hinge ±0.15 Lconnect, overlapping the first plate's tongue.
            xs(1) = xs(0)
            xs(2) = xs(0) - Lconnect * (0.5 - widthRatio / 2) 'hinge
            xs(3) = xs(2) - Lconnect * widthRatio
            xs(15) = xs(3)
            xs(16) = xs(2)
            xs(17) = xs(0)

            ys(0) = yHinge
            ys(1) = yHinge - connectorWidth * 0.5
            ys(2) = ys(1) 'hinge
            ys(3) = yHinge - 0.5 * widthRatio * connectorWidth
            ys(15) = yHinge + 0.5 * widthRatio * connectorWidth
            ys(16) = yHinge + connectorWidth * 0.5
            ys(17) = ys(16)

            If strutAngle <> 0 Then
                ' Rotating about the hinge points the second plate along the strut while the first
                ' keeps connectorAngle, so the two plates articulate at the pin.
                GeometryHelpers.Rotate_CoordinatesMult(xs, ys, xHinge, yHinge, strutAngle)
            End If

            Dim points2(xs.GetUpperBound(0)) As PointF
            For w = 0 To points.GetUpperBound(0)
                points2(w).X = xOrigin + (xs(w) - settings.Xmin) * settings.XScale
                points2(w).Y = yOrigin + (settings.Ymax - ys(w)) * settings.YScale
            Next
            'Πρόσθεση πολυγώνου στον οπισθότερο αιγοδίαυλο
            secondPath.AddPolygon(points2)

            ' The second plate is painted first, so the first plate covers the overlapping
            ' tongues; the pin comes last, on top of both.
            gr.FillPath(brush, secondPath)
            gr.DrawPath(pen, secondPath)
            gr.FillPath(brush, firstPath)
            gr.DrawPath(pen, firstPath)
            'Δημιουργεί τον πείρο για την σωστη απεικονιση του εκκεντρου
            Dim xEllipse As Integer
            Dim yEllipse As Integer
            Dim wEllipse As Integer
            Dim hEllipse As Integer
            ' The pin diameter is 0.5 × 0.3 = 0.15 Lconnect, and subtracting half of it centres
            ' the circle on the hinge; for example, Lconnect 1 at scale 100 gives 15 pixels.
            xEllipse = xOrigin + ((xCircle) - settings.Xmin) * settings.XScale - Lconnect * widthRatio * 0.25 * settings.XScale
            yEllipse = yOrigin + (settings.Ymax - (yCircle)) * settings.YScale - Lconnect * widthRatio * 0.25 * settings.YScale
            wEllipse = Lconnect * widthRatio * 0.5 * settings.XScale
            hEllipse = Lconnect * widthRatio * 0.5 * settings.YScale
            gr.FillEllipse(Brushes.DarkGray, xEllipse, yEllipse, wEllipse, hEllipse)
            gr.DrawEllipse(Pens.Black, xEllipse, yEllipse, wEllipse, hEllipse)
            ' Both plates go into the outline, but the pin does not.
            outline.AddPath(firstPath, True)
            outline.AddPath(secondPath, True)
        End Sub

        ''' <summary>
        ''' Draws a tapered transition piece: a body quadrilateral, a dashed inner line, then either
        ''' stiffener fins or stiffener plates, and finally a flange at each end. All of it is built
        ''' from xStart along the direction and rotated by angle about the start point.
        ''' </summary>
        Public Sub DrawTransition2D(ByRef gr As Graphics, ByRef transition As StrutTransition, ByRef xStart As Double, ByRef yStart As Double, ByRef direction As Integer, ByRef angle As Double, ByRef settings As GraphDrawing2.GraphSettings, ByRef xOrigin As Integer, ByRef yOrigin As Integer, ByRef pen As Pen, ByRef brush As Brush, ByRef config As ProjectInfoHelper.ProjectInfo2, ByRef usePlanWidth As Boolean, ByRef outline As GraphicsPath)
            Dim path As New GraphicsPath

            Dim xs(14) As Double
            Dim ys(14) As Double

            Dim dStart As Double
            Dim dEnd As Double
            dStart = transition.Dstart
            dEnd = transition.Dend

            ' In plan, a rectangular hollow section shows its B dimensions instead of its D
            ' dimensions.
            If usePlanWidth = True AndAlso transition.ShapeType = StrutTransition.enumShape.RectangularHSS Then
                dStart = transition.Bstart
                dEnd = transition.Bend
            End If

            xs(0) = xStart
            ' Transverse sizes are multiplied by config.Span, while lengths along the axis are
            ' used unscaled.
            ys(0) = yStart + dStart * 0.5 * config.Span
            xs(1) = xStart
            ys(1) = yStart - dStart * 0.5 * config.Span
            xs(2) = xStart + direction * transition.Length
            ys(2) = yStart - dEnd * 0.5 * config.Span
            xs(3) = xStart + direction * transition.Length
            ys(3) = yStart + dEnd * 0.5 * config.Span

            'Περιστροφή
            If angle <> 0 Then
                GeometryHelpers.Rotate_CoordinatesMult(xs, ys, xStart, yStart, angle)
            End If

            Dim points(xs.GetUpperBound(0)) As PointF
            ' GenPointsF converts the model coordinates into pixel points; the same points array
            ' and path are reused for every later shape.
            SummaryTableBuilder.GenPointsF(points, xs, ys, xOrigin, yOrigin, settings)
            path.AddPolygon(points)
            gr.FillPath(brush, path)
            gr.DrawPath(pen, path)

            outline.AddPath(path, True)
            path.Reset()

            'Σχεδιασμός του άξονα
            xs(0) = xStart
            ' The dashed line is set inside by WebThickness on each side; it is only stroked and
            ' is not added to the outline.
            ys(0) = yStart + (dStart * 0.5 - transition.WebThickness) * config.Span
            xs(1) = xStart
            ys(1) = yStart - (dStart * 0.5 - transition.WebThickness) * config.Span

            xs(2) = xStart + direction * transition.Length
            ys(2) = yStart - (dEnd * 0.5 - transition.WebThickness) * config.Span
            xs(3) = xStart + direction * transition.Length
            ys(3) = yStart + (dEnd * 0.5 - transition.WebThickness) * config.Span


            Dim slopeAngle As Double

            ' The slope is the taper angle of one side, half the diameter change over the length;
            ' for example, dStart 0.5, dEnd 0.3, Span 1 and Length 1 give Atan(-0.1) ≈ -0.0997
            ' rad.
            slopeAngle = Atan((0.5) * (dEnd - dStart) * config.Span / transition.Length)
            If angle <> 0 Then
                GeometryHelpers.Rotate_CoordinatesMult(xs, ys, xStart, yStart, angle)
            End If

            SummaryTableBuilder.GenPointsF(points, xs, ys, xOrigin, yOrigin, settings)
            path.AddPolygon(points)

            Dim axisPen As New Pen(Color.Black, 1)
            axisPen.DashStyle = DashStyle.Dash
            gr.DrawPath(axisPen, path)
            axisPen.Dispose()
            ' The fins run on each side from the body surface outward, Dstiff1 deep at the start
            ' and Dstiff2 deep at the end; a central strip Tstiff wide is then only outlined.
            If transition.StiffennersConnect = True Then
                xs(0) = xStart
                ys(0) = yStart + dStart * 0.5 * config.Span
                xs(1) = xStart
                ys(1) = ys(0) + transition.Dstiff1 * config.Span

                xs(2) = xStart + direction * transition.Length
                ys(2) = yStart + dEnd * 0.5 * config.Span + transition.Dstiff2 * config.Span
                xs(3) = xs(2)
                ys(3) = yStart + dEnd * 0.5 * config.Span

                'Περιστροφή
                If angle <> 0 Then
                    GeometryHelpers.Rotate_CoordinatesMult(xs, ys, xStart, yStart, angle)
                End If

                SummaryTableBuilder.GenPointsF(points, xs, ys, xOrigin, yOrigin, settings)
                path.Reset()
                path.AddPolygon(points)
                outline.AddPath(path, True)
                gr.FillPath(brush, path)
                gr.DrawPath(pen, path)

                xs(0) = xStart
                ys(0) = yStart - dStart * 0.5 * config.Span
                xs(1) = xStart
                ys(1) = ys(0) - transition.Dstiff1 * config.Span

                xs(2) = xStart + direction * transition.Length
                ys(2) = yStart - dEnd * 0.5 * config.Span - transition.Dstiff2 * config.Span
                xs(3) = xs(2)
                ys(3) = yStart - dEnd * 0.5 * config.Span

                'Περιστροφή
                If angle <> 0 Then
                    GeometryHelpers.Rotate_CoordinatesMult(xs, ys, xStart, yStart, angle)
                End If

                SummaryTableBuilder.GenPointsF(points, xs, ys, xOrigin, yOrigin, settings)
                path.Reset()
                path.AddPolygon(points)
                outline.AddPath(path, True)
                gr.FillPath(brush, path)
                gr.DrawPath(pen, path)


                xs(0) = xStart
                ys(0) = yStart + transition.Tstiff * 0.5 * config.Span
                xs(1) = xStart
                ys(1) = yStart - transition.Tstiff * 0.5 * config.Span

                xs(2) = xStart + direction * transition.Length
                ys(2) = yStart - transition.Tstiff * 0.5 * config.Span
                xs(3) = xs(2)
                ys(3) = yStart + transition.Tstiff * 0.5 * config.Span

                'Περιστροφή
                If angle <> 0 Then
                    GeometryHelpers.Rotate_CoordinatesMult(xs, ys, xStart, yStart, angle)
                End If

                SummaryTableBuilder.GenPointsF(points, xs, ys, xOrigin, yOrigin, settings)
                path.Reset()
                path.AddPolygon(points)
                ' The central strip is neither filled nor added to the outline.
                gr.DrawPath(pen, path)

            Else
                'Εδώ έχουμε σύνδεση μέσω πλήμνης

                If transition.HasStiffenersStart = True Then
                    ' The start plates are anchored Tstiff×Span inside the start along the axis;
                    ' the anchor is rotated into the world frame before use.
                    Dim u1 As Double = xStart + transition.Tstiff * config.Span
                    Dim u2 As Double = yStart
                    If angle <> 0 Then GeometryHelpers.Rotate_Coordinates(u1, u2, xStart, yStart, angle)

                    Dim startPlate As StrutPlate
                    startPlate.tStiff = transition.Tstiff
                    startPlate.BottomLength = transition.Lstiff1
                    startPlate.Dstiff1 = transition.Dstiff1
                    ' The top length is set to half the bottom length.
                    startPlate.LstTop = 0.5 * startPlate.BottomLength
                    startPlate.Nstiff = transition.Nstiffeners
                    DrawStiffenerPlatesOnMember(gr, u1, u2, startPlate, settings, angle, dStart, xOrigin, yOrigin, config, pen, brush, outline, slopeAngle, direction)
                End If
                If transition.HasStiffenersEnd = True Then
                    ' The end plates are anchored Tstiff×Span back from the far end and drawn
                    ' facing back (angle+PI, negated slope), so they mirror the start plates.
                    Dim v0 As Double = xStart + direction * (transition.Length - transition.Tstiff * config.Span)
                    Dim v1 As Double = yStart
                    If angle <> 0 Then GeometryHelpers.Rotate_Coordinates(v0, v1, xStart, yStart, angle)

                    Dim endPlate As StrutPlate
                    endPlate.tStiff = transition.Tstiff
                    endPlate.BottomLength = transition.Lstiff2
                    endPlate.Dstiff1 = transition.Dstiff2
                    endPlate.LstTop = 0.5 * endPlate.BottomLength
                    endPlate.Nstiff = transition.Nstiffeners

                    DrawStiffenerPlatesOnMember(gr, v0, v1, endPlate, settings, angle + PI, dEnd, xOrigin, yOrigin, config, pen, brush, outline, -slopeAngle, direction)
                End If
            End If

            xs(0) = xStart
            ' The start flange is a rectangle ConnectionFlangeStart tall and tFlanges×Span thick,
            ' drawn after the stiffeners so it sits on top of them.
            ys(0) = yStart + transition.ConnectionFlangeStart * 0.5 * config.Span
            xs(1) = xStart
            ys(1) = yStart - transition.ConnectionFlangeStart * 0.5 * config.Span

            xs(2) = xStart + direction * (transition.tFlanges) * config.Span
            ys(2) = yStart - transition.ConnectionFlangeStart * 0.5 * config.Span
            xs(3) = xStart + direction * (transition.tFlanges) * config.Span
            ys(3) = yStart + transition.ConnectionFlangeStart * 0.5 * config.Span
            'Περιστροφή
            If angle <> 0 Then
                GeometryHelpers.Rotate_CoordinatesMult(xs, ys, xStart, yStart, angle)
            End If

            SummaryTableBuilder.GenPointsF(points, xs, ys, xOrigin, yOrigin, settings)
            path.Reset()
            path.AddPolygon(points)
            gr.FillPath(brush, path)
            gr.DrawPath(pen, path)
            outline.AddPath(path, True)


            'Δεύτερη Φλάντζα που αφορά την ένωση με τον άλλο αιγόδιαυλο
            xs(0) = xStart + direction * (transition.Length) - direction * (transition.tFlanges) * config.Span
            ' The far flange ends exactly at the transition's length, and its inner face is
            ' tFlanges×Span back from that end.
            ys(0) = yStart + transition.ConnectionFlangeEnd * 0.5 * config.Span
            xs(1) = xs(0)
            ys(1) = yStart - transition.ConnectionFlangeEnd * 0.5 * config.Span

            xs(2) = xStart + direction * transition.Length
            ys(2) = yStart - transition.ConnectionFlangeEnd * 0.5 * config.Span
            xs(3) = xs(2)
            ys(3) = yStart + transition.ConnectionFlangeEnd * 0.5 * config.Span
            'Περιστροφή
            If angle <> 0 Then
                GeometryHelpers.Rotate_CoordinatesMult(xs, ys, xStart, yStart, angle)
            End If

            SummaryTableBuilder.GenPointsF(points, xs, ys, xOrigin, yOrigin, settings)
            path.Reset()
            path.AddPolygon(points)
            outline.AddPath(path, True)

            gr.FillPath(brush, path)
            gr.DrawPath(pen, path)

        End Sub

        ''' <summary>
        ''' Draws the jack as a cylinder rectangle DhydInner wide from the start and a rod rectangle
        ''' Dhydraulic wide ending at the total length.
        ''' </summary>
        Public Sub DrawHydraulicSection2D(ByRef gr As Graphics, ByRef xStart As Double, ByRef yStart As Double, ByRef direction As Integer, ByRef angle As Double, ByRef settings As GraphDrawing2.GraphSettings, ByRef xOrigin As Integer, ByRef yOrigin As Integer, ByRef pen As Pen, ByRef brush As Brush, ByRef config As ProjectInfoHelper.ProjectInfo2, ByRef outline As GraphicsPath, ByRef unitLength As Double)
            Dim cylinderPath As GraphicsPath = New GraphicsPath

            Dim xs(14) As Double
            Dim ys(14) As Double
            Dim preloadRatio As Double = 0.5 'ΑΠΟΣΤΑΣΗ ΤΟΥ ΠΡΟΦΟΡΤΙΟΥ
            ' With preloadRatio 0.5, the cylinder takes 0.75 of the length and the rod 0.25.
            Dim cylinderLength As Double = LHydraulicUnit * (0.5 + preloadRatio * 0.5)
            Dim totalLength As Double = LHydraulicUnit
            If unitLength > 0 Then
                totalLength = unitLength
                cylinderLength = unitLength * (0.5 + preloadRatio * 0.5)
                ' A positive HYD_Lout fixes the rod length, and the cylinder takes the rest; for
                ' example, unitLength 2 and HYD_Lout 0.3 give a cylinder of 1.7.
                If HYD_Lout > 0 Then
                    cylinderLength = totalLength - HYD_Lout
                End If
            End If
            '#############################################
            '     ΠΡΟΕΞΟΧΗ ΠΡΩΤΟ ΜΕΡΟΣ ΠΙΕΣΤΙΚΟΥ
            '#############################################
            'Συνγραφή σημείου εισόδου
            xs(0) = xStart
            ys(0) = yStart + DhydInner * 0.5 * config.Span
            xs(1) = xs(0)
            ys(1) = yStart - DhydInner * 0.5 * config.Span
            xs(2) = xStart + direction * cylinderLength
            ys(2) = ys(1)
            xs(3) = xs(2)
            ys(3) = ys(0)
            'Περιστροφή
            If angle <> 0 Then
                GeometryHelpers.Rotate_CoordinatesMult(xs, ys, xStart, yStart, angle)
            End If
            Dim points(14) As PointF
            SummaryTableBuilder.GenPointsF(points, xs, ys, xOrigin, yOrigin, settings)
            cylinderPath.AddPolygon(points)

            outline.AddPath(cylinderPath, True)

            '##########################################################
            '     ΔΕΥΤΕΡΟ ΜΕΡΟΣ ΕΛΕΥΘΕΡΟ ΤΟΥ ΠΙΕΣΤΙΚΟΥ
            '##########################################################
            Dim rodPath As GraphicsPath = New GraphicsPath
            ' The rod starts at totalLength - rodLength; in the example above it runs from 1.7 to
            ' 2.
            Dim rodLength As Double = (0.5 - preloadRatio * 0.5) * totalLength
            If HYD_Lout > 0 Then
                rodLength = HYD_Lout
            End If

            xs(0) = xStart + direction * (totalLength - rodLength)
            ys(0) = yStart + Dhydraulic * 0.5 * config.Span
            xs(1) = xs(0)
            ys(1) = yStart - Dhydraulic * 0.5 * config.Span
            xs(2) = xStart + totalLength
            ys(2) = ys(1)
            xs(3) = xs(2)
            ys(3) = ys(0)
            'Περιστροφή
            If angle <> 0 Then
                GeometryHelpers.Rotate_CoordinatesMult(xs, ys, xStart, yStart, angle)
            End If

            SummaryTableBuilder.GenPointsF(points, xs, ys, xOrigin, yOrigin, settings)
            rodPath.AddPolygon(points)

            outline.AddPath(rodPath, True)

            ' Fills come first (cylinder, the cross hatch for JackType 1, then the rod), and both
            ' outlines are stroked last so that no fill covers an edge.
            gr.FillPath(brush, cylinderPath)
            If JackType = 1 Then
                Dim hatch As New HatchBrush(HatchStyle.Cross, Color.LightGray, Color.Gray)
                gr.FillPath(hatch, cylinderPath)
                hatch.Dispose()

            End If
            gr.FillPath(brush, rodPath)
            gr.DrawPath(pen, cylinderPath)
            gr.DrawPath(pen, rodPath)

        End Sub
    End Class
End Module
