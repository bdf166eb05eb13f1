' Draws annotation marks onto a GDI+ Graphics: an angle dimension between two rays from one
' vertex, an angle leader arc with an arrowhead at one end, and a straight leader with a forked
' tip and a text label. Each routine works out its geometry in Double and assigns it to integer
' Point fields, so every drawn coordinate is rounded to a whole pixel. Each routine draws straight
' segments with a Pen and then places the label in a box built around an anchor point. All numeric
' constants are read from BinaryResources by index. Each routine wraps its work in a Try with an
' empty Catch, so any failure stops the drawing silently and never reaches the caller, and the
' routines share no state.
Imports System.Drawing.Drawing2D
Imports Clipper2Lib
Imports ListasEnteras

Partial Module GraphDrawing2

    ''' <summary>
    ''' Draws an arc of radius distance centred on (Xa, Ya), running from the direction of point B
    ''' to the direction of point C. Each end gets a short radial tick and two diagonal strokes that
    ''' lean into the arc, and the label is written beyond the arc on the bisecting direction.
    ''' radius does not set the arc size; it sets the stroke length (through singleDash) and how far
    ''' out the label sits.
    ''' </summary>
    Public Sub DrawDimensionAngle(ByRef g2 As Graphics, ByVal Xa As Double, Ya As Double, ByVal Xb As Double, Yb As Double,
                                 ByVal Xc As Double, Yc As Double, ThicknessPx As Integer, radius As Double, _
                                 distance As Double, _
                                 ByVal label As String, lColor As Color)

        ' Everything below runs inside a Try whose Catch is empty. If any step throws, nothing
        ' after it is drawn, segments already drawn stay on the Graphics, and the caller gets no
        ' sign of the error.
        Try

            ' Each ray angle comes from Math.Acos of the x offset divided by a power of the summed
            ' powered offsets, with exponents taken from resources 11 and 17. If B or C coincides
            ' with the vertex, the division is 0/0, the angle becomes NaN, and the later
            ' conversion to Point is what fails inside the Try.
            Dim angleA As Double = Math.Acos(((Xb - Xa) / (((Xb - Xa) ^ BinaryResources.GetDouble(11) + (Yb - Ya) ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17))))
            Dim angleB As Double = Math.Acos(((Xc - Xa) / (((Xc - Xa) ^ BinaryResources.GetDouble(11) + (Yc - Ya) ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17))))

            ' Math.Acos only returns values from 0 to π, so a point with smaller Y than the vertex
            ' would get the same angle as its mirror image. Such angles are reflected by
            ' subtracting them from resource 397. When the point lies straight above or below the
            ' vertex (equal X), the angle is replaced outright by resource 14.
            If (Yc < Ya) Then
                If (Xc < Xa) Then
                    angleB = BinaryResources.GetDouble(397) - angleB
                End If
                If (Xc > Xa) Then
                    angleB = BinaryResources.GetDouble(397) - angleB
                End If
                If (Xc = Xa) Then
                    angleB = BinaryResources.GetDouble(14)
                End If
            End If

            ' Same quadrant correction as for C, applied to the angle of B.
            If (Yb < Ya) Then
                If (Xb < Xa) Then
                    angleA = BinaryResources.GetDouble(397) - angleA
                End If

                If (Xb > Xa) Then
                    angleA = BinaryResources.GetDouble(397) - angleA
                End If

                If (Xb = Xa) Then
                    angleA = BinaryResources.GetDouble(14)
                End If

            End If
            ' The bisecting direction for the label is taken before the swap below. Because the
            ' sum is symmetric, it does not depend on which of B or C was given first.
            Dim sumAngle = (angleA + angleB) / BinaryResources.GetDouble(11)
            ' Sorts the two angles so angleA is the smaller, because the arc loop steps with a
            ' positive step and would draw nothing if the start exceeded the end. For example,
            ' angles 2.0 and 0.5 become angleA = 0.5 and angleB = 2.0.
            Dim swap As Double = Math.Min(angleA, angleB)
            angleB = Math.Max(angleA, angleB)
            angleA = swap

            ' The pen is local to this call: its width comes from ThicknessPx, its colour from
            ' lColor, and its dash style from resource int 1.
            Dim pen As Pen
            pen = New Pen(Color.Black)
            pen.Width = ThicknessPx
            pen.Color = lColor
            pen.DashStyle = BinaryResources.GetInt(1)

            ' Angular size of each straight chord used to approximate the arc; a smaller step
            ' gives a smoother arc and more DrawLine calls.
            Dim angleStep As Double = BinaryResources.GetDouble(3400)

            Dim singleDash As Double

            Dim xdo As Double


            Dim ydo As Double


            Dim xdm As Double


            Dim ydm As Double


            Dim xum As Double


            Dim yum As Double


            Dim xuo As Double


            Dim yuo As Double


            Dim xio As Double


            Dim yio As Double


            Dim xom As Double


            Dim yom As Double


            Dim xim As Double


            Dim yim As Double


            Dim xiuo As Double


            Dim yiuo As Double

            Dim xium As Double


            Dim yium As Double


            Dim xiio As Double


            Dim yiio As Double

            ' singleDash is the length of every end stroke, derived from radius and resource 11,
            ' so the ticks scale with radius and not with the arc distance.
            singleDash = radius / BinaryResources.GetDouble(11)
            ' At each end, "o" is the point on the arc, "m" lies singleDash inward along the ray,
            ' and "u"/"uo" lies singleDash outward. The "um" and "io" points shift those by
            ' singleDash along the tangent (-sin, cos), which is the direction of increasing
            ' angle, so at the start end they lean into the arc.
            xdo = Xa + (distance) * Math.Cos(angleA)
            ydo = Ya + (distance) * Math.Sin(angleA)
            xdm = Xa + (distance - singleDash) * Math.Cos(angleA)
            ydm = Ya + (distance - singleDash) * Math.Sin(angleA)
            xum = xdm - singleDash * Math.Sin(angleA)
            yum = ydm + singleDash * Math.Cos(angleA)
            xuo = Xa + (distance + singleDash) * Math.Cos(angleA)
            yuo = Ya + (distance + singleDash) * Math.Sin(angleA)
            xio = xuo - singleDash * Math.Sin(angleA)
            yio = yuo + singleDash * Math.Cos(angleA)
            ' At the B end the tangent shift uses (+sin, -cos), the direction of decreasing angle,
            ' so these strokes also lean back into the arc and mirror the ones at the A end.
            xom = Xa + (distance) * Math.Cos(angleB)
            yom = Ya + (distance) * Math.Sin(angleB)
            xim = Xa + (distance - singleDash) * Math.Cos(angleB)
            yim = Ya + (distance - singleDash) * Math.Sin(angleB)
            xium = xim + singleDash * Math.Sin(angleB)
            yium = yim - singleDash * Math.Cos(angleB)
            xiuo = Xa + (distance + singleDash) * Math.Cos(angleB)
            yiuo = Ya + (distance + singleDash) * Math.Sin(angleB)
            xiio = xiuo + singleDash * Math.Sin(angleB)
            yiio = yiuo - singleDash * Math.Cos(angleB)
            ' The arc is drawn as chords from angleA in steps of angleStep. The loop stops one
            ' step short of angleB, so no chord runs past the end angle.
            For i = angleA To angleB - angleStep Step angleStep
                Dim p1 As New Point
                Dim p2 As New Point
                p1.X = Xa + distance * Math.Cos(i)
                p1.Y = Ya + distance * Math.Sin(i)

                p2.X = Xa + distance * Math.Cos(i + angleStep)
                p2.Y = Ya + distance * Math.Sin(i + angleStep)
                g2.DrawLine(pen, p1, p2)
            Next
            ' Closing chord from angleB - angleStep to angleB, which makes the arc end exactly at
            ' angleB even when the span is not a whole number of steps. For example, with span 0
            ' to 0.25 and a step of 0.1, the loop draws 0–0.1 and 0.1–0.2, and this chord adds
            ' 0.15–0.25.
            Dim pi1 As New Point
            Dim pi2 As New Point
            pi1.X = Xa + distance * Math.Cos(angleB - angleStep)
            pi1.Y = Ya + distance * Math.Sin(angleB - angleStep)
            pi2.X = Xa + distance * Math.Cos(angleB)
            pi2.Y = Ya + distance * Math.Sin(angleB)
            g2.DrawLine(pen, pi1, pi2)


            Dim pxdo As New Point
            Dim pydo As New Point
            Dim pxdm As New Point
            Dim pydm As New Point
            Dim pxum As New Point
            Dim pyum As New Point
            Dim pxuo As New Point
            Dim pyuo As New Point
            Dim pxio As New Point
            Dim pyio As New Point
            pxdo.X = xdo
            pxdo.Y = ydo
            pxdm.X = xdm
            pxdm.Y = ydm
            pxum.X = xum
            pxum.Y = yum
            pxuo.X = xuo
            pxuo.Y = yuo
            pxio.X = xio
            pxio.Y = yio

            pydo.X = xom
            pydo.Y = yom
            pydm.X = xim
            pydm.Y = yim
            pyum.X = xium
            pyum.Y = yium
            pyuo.X = xiuo
            pyuo.Y = yiuo
            pyio.X = xiio
            pyio.Y = yiio

            ' Four strokes at each end: inward and outward radial pieces form a tick across the
            ' arc, and the two tangent-shifted points form the diagonal strokes.
            g2.DrawLine(pen, pxdo, pxdm)
            g2.DrawLine(pen, pxdo, pxum)
            g2.DrawLine(pen, pxdo, pxuo)
            g2.DrawLine(pen, pxdo, pxio)
            g2.DrawLine(pen, pydo, pydm)
            g2.DrawLine(pen, pydo, pyum)
            g2.DrawLine(pen, pydo, pyuo)
            g2.DrawLine(pen, pydo, pyio)
            Dim xnumber As Double
            Dim ynumber As Double

            ' The label anchor lies on the bisector at radius + distance from the vertex, which is
            ' a little outside the arc.
            xnumber = Xa + (radius + distance) * Math.Cos(sumAngle)

            ynumber = Ya + (radius + distance) * Math.Sin(sumAngle)
            Dim pointFA As New PointF
            Dim pointFB As New PointF
            Dim xmin As Double
            Dim ymin As Double
            Dim xmax As Double
            Dim ymax As Double

            ' The font size comes from resource int 21 and the family name from TextDecoder. The
            ' text extent is only estimated: width is fontSize per character and height is
            ' fontSize, with no measurement.
            Dim fontSize As Integer = BinaryResources.GetInt(21)
            Dim aFont As New Font(TextDecoder.Decode("", 60963), fontSize)
            Dim charWidth = fontSize * label.Length
            Dim charHeight = fontSize
            ' Chooses how the label box is offset from the anchor by the sector the bisector falls
            ' in. The box is pushed left by a full or half width, or up by a full or half height,
            ' so the text grows away from the arc. The first matching range wins. If sumAngle
            ' falls in none of the ranges, xmin through ymax keep their initial zero.
            If sumAngle >= BinaryResources.GetDouble(8) And sumAngle < BinaryResources.GetDouble(3401) Then

                xmin = xnumber
                ymin = ynumber - charHeight / BinaryResources.GetDouble(11)
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)
            ElseIf sumAngle >= BinaryResources.GetDouble(3401) And sumAngle < BinaryResources.GetDouble(3052) Then

                xmin = xnumber
                ymin = ynumber
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle >= BinaryResources.GetDouble(3052) And sumAngle < BinaryResources.GetDouble(3399) Then

                xmin = xnumber - charWidth / BinaryResources.GetDouble(11)
                ymin = ynumber
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle >= BinaryResources.GetDouble(3399) And sumAngle < BinaryResources.GetDouble(3055) Then

                xmin = xnumber - charWidth
                ymin = ynumber
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle > BinaryResources.GetDouble(3055) And sumAngle < BinaryResources.GetDouble(3402) Then

                xmin = xnumber - charWidth / BinaryResources.GetDouble(11)
                ymin = ynumber - charHeight / BinaryResources.GetDouble(11)
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)
            ElseIf sumAngle >= BinaryResources.GetDouble(3402) And sumAngle < BinaryResources.GetDouble(3403) Then
                xmin = xnumber - charWidth
                ymin = ynumber - charHeight
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)
            ElseIf sumAngle >= BinaryResources.GetDouble(3403) And sumAngle <= BinaryResources.GetDouble(3404) Then

                xmin = xnumber - charWidth / BinaryResources.GetDouble(11)
                ymin = ynumber - charHeight
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle >= BinaryResources.GetDouble(3405) And sumAngle < BinaryResources.GetDouble(3404) Then

                xmin = xnumber
                ymin = ynumber - charHeight
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle > BinaryResources.GetDouble(3404) And sumAngle <= BinaryResources.GetDouble(397) Then

                xmin = xnumber
                ymin = ynumber - charHeight / BinaryResources.GetDouble(11)
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)
            End If
            pointFA.X = xmin
            pointFA.Y = ymin
            pointFB.X = xmax
            pointFB.Y = ymax
            ' Both gradient colours are lColor, so the label is filled in one solid colour. The
            ' gradient line runs from (xmin, ymin) to (xmax, ymax).
            Dim lgBrush As New LinearGradientBrush(pointFA, pointFB, lColor, lColor)

            g2.DrawString(label, aFont, lgBrush, New RectangleF(xmin, ymin, xmax, ymax))

            pen.Width = BinaryResources.GetFloat(0)
            pen.Color = Color.Black

        Catch


        End Try
        Exit Sub

    End Sub
    ''' <summary>
    ''' Draws an arc of radius distance about (Xa, Ya) between two angles given directly, with an
    ''' arrowhead only at the angleB end, and a label on the bisector. Unlike DrawDimensionAngle,
    ''' the angles are used as given, may run in either direction, and are not sorted. The font is
    ''' built from resources instead of being passed in.
    ''' </summary>
    Public Sub DrawLeaderAngle(ByRef g2 As Graphics, ByVal Xa As Double, Ya As Double, ByVal angleA As Double, _
                               angleB As Double, ThicknessPx As Integer, radius As Double,
                               distance As Double, _
                              ByVal label As String, lColor As Color)

        ' Any exception inside stops the drawing silently through the empty Catch.
        Try

            Dim angleStep As Double = BinaryResources.GetDouble(3400)
            Dim singleDash As Double = radius / BinaryResources.GetDouble(11)

            ' Multiplying by (angleB - angleA) / |angleB - angleA| gives singleDash the sign of
            ' the sweep. For example, angleA = 1 and angleB = 0.5 give -1, so the strokes are
            ' mirrored to keep leaning back into the arc. Equal angles give 0/0, so the
            ' coordinates become NaN and the Point conversion fails inside the Try.
            singleDash = singleDash * (angleB - angleA) / Math.Abs(angleB - angleA)
            Dim Dcos = Math.Cos(angleA)
            Dim Dsin = Math.Sin(angleA)
            Dim BCos = Math.Cos(angleB)
            Dim Bsin = Math.Sin(angleB)
            ' The bisector is taken from the raw angles before any normalisation, so both the
            ' anchor point and the sector test use the midpoint of the sweep.
            Dim sumAngle = (angleA + angleB) / BinaryResources.GetDouble(11)
            Dim imFinal As Double = angleA
            Dim pen As Pen
            pen = New Pen(Color.Black)
            pen.Width = ThicknessPx
            pen.Color = lColor
            pen.DashStyle = BinaryResources.GetInt(1)

            Dim xdo As Double


            Dim ydo As Double


            Dim xdm As Double


            Dim ydm As Double


            Dim xum As Double


            Dim yum As Double


            Dim xuo As Double


            Dim yuo As Double


            Dim xio As Double


            Dim yio As Double


            Dim xom As Double


            Dim yom As Double


            Dim xim As Double


            Dim yim As Double


            Dim xiuo As Double


            Dim yiuo As Double

            Dim xium As Double


            Dim yium As Double


            Dim xiio As Double


            Dim yiio As Double

            ' The same end-point construction as in DrawDimensionAngle. Here only the angleB
            ' points feed the arrowhead drawn below.
            xdo = Xa + (distance) * Math.Cos(angleA)
            ydo = Ya + (distance) * Math.Sin(angleA)
            xdm = Xa + (distance - singleDash) * Math.Cos(angleA)
            ydm = Ya + (distance - singleDash) * Math.Sin(angleA)
            xum = xdm - singleDash * Math.Sin(angleA)
            yum = ydm + singleDash * Math.Cos(angleA)
            xuo = Xa + (distance + singleDash) * Math.Cos(angleA)
            yuo = Ya + (distance + singleDash) * Math.Sin(angleA)
            xio = xuo - singleDash * Math.Sin(angleA)
            yio = yuo + singleDash * Math.Cos(angleA)
            xom = Xa + (distance) * Math.Cos(angleB)
            yom = Ya + (distance) * Math.Sin(angleB)
            xim = Xa + (distance - singleDash) * Math.Cos(angleB)
            yim = Ya + (distance - singleDash) * Math.Sin(angleB)
            xium = xim + singleDash * Math.Sin(angleB)
            yium = yim - singleDash * Math.Cos(angleB)
            xiuo = Xa + (distance + singleDash) * Math.Cos(angleB)
            yiuo = Ya + (distance + singleDash) * Math.Sin(angleB)
            xiio = xiuo + singleDash * Math.Sin(angleB)
            yiio = yiuo - singleDash * Math.Cos(angleB)
            ' angleStep takes the sign of the sweep, so the For loop counts downward when angleB <
            ' angleA and its limit (angleB - angleStep) still stops one step short of angleB.
            angleStep = angleStep * (angleB - angleA) / Math.Abs(angleB - angleA)
            For i = angleA To angleB - angleStep Step angleStep
                Dim p1 As New Point
                Dim p2 As New Point
                p1.X = Xa + distance * Math.Cos(i)
                p1.Y = Ya + distance * Math.Sin(i)

                p2.X = Xa + distance * Math.Cos(i + angleStep)
                p2.Y = Ya + distance * Math.Sin(i + angleStep)
                g2.DrawLine(pen, p1, p2)
            Next
            ' Closing chord that lands exactly on angleB in either sweep direction.
            Dim pi1 As New Point
            Dim pi2 As New Point
            pi1.X = Xa + distance * Math.Cos(angleB - angleStep)
            pi1.Y = Ya + distance * Math.Sin(angleB - angleStep)
            pi2.X = Xa + distance * Math.Cos(angleB)
            pi2.Y = Ya + distance * Math.Sin(angleB)
            g2.DrawLine(pen, pi1, pi2)


            Dim pxdo As New Point
            Dim pydo As New Point
            Dim pxdm As New Point
            Dim pydm As New Point
            Dim pxum As New Point
            Dim pyum As New Point
            Dim pxuo As New Point
            Dim pyuo As New Point
            Dim pxio As New Point
            Dim pyio As New Point
            pxdo.X = xdo
            pxdo.Y = ydo
            pxdm.X = xdm
            pxdm.Y = ydm
            pxum.X = xum
            pxum.Y = yum
            pxuo.X = xuo
            pxuo.Y = yuo
            pxio.X = xio
            pxio.Y = yio

            pydo.X = xom
            pydo.Y = yom
            pydm.X = xim
            pydm.Y = yim
            pyum.X = xium
            pyum.Y = yium
            pyuo.X = xiuo
            pyuo.Y = yiuo
            pyio.X = xiio
            pyio.Y = yiio

            ' Only two strokes are drawn, from the arc end at angleB to its two tangent-shifted
            ' points, which forms a single arrowhead.
            g2.DrawLine(pen, pydo, pyum)
            g2.DrawLine(pen, pydo, pyio)
            Dim xnumber As Double
            Dim ynumber As Double

            xnumber = Xa + (radius + distance) * Math.Cos(sumAngle)

            ynumber = Ya + (radius + distance) * Math.Sin(sumAngle)
            Dim pointFA As New PointF
            Dim pointFB As New PointF
            Dim xmin As Double
            Dim ymin As Double
            Dim xmax As Double
            Dim ymax As Double

            ' The label width and height are estimated from the font size (fontSize per
            ' character), not measured.
            Dim fontSize As Integer = BinaryResources.GetInt(21)
            Dim aFont As New Font(TextDecoder.Decode("", 58206), fontSize)
            Dim charWidth = fontSize * label.Length
            Dim charHeight = fontSize
            ' Angles below resource 8 are shifted up by resource 397 before the sector test, so a
            ' bisector from a sweep with negative angles still falls into one of the ranges. The
            ' anchor point was already computed from the unshifted value.
            If sumAngle < BinaryResources.GetDouble(8) Then
                sumAngle = sumAngle + BinaryResources.GetDouble(397)
            End If
            ' The same sector-to-offset table as in DrawDimensionAngle. The first matching range
            ' wins, and a value matching none leaves the bounds at zero.
            If sumAngle >= BinaryResources.GetDouble(8) And sumAngle < BinaryResources.GetDouble(3401) Then

                xmin = xnumber
                ymin = ynumber - charHeight / BinaryResources.GetDouble(11)
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)
            ElseIf sumAngle >= BinaryResources.GetDouble(3401) And sumAngle < BinaryResources.GetDouble(3052) Then

                xmin = xnumber
                ymin = ynumber
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle >= BinaryResources.GetDouble(3052) And sumAngle < BinaryResources.GetDouble(3399) Then

                xmin = xnumber - charWidth / BinaryResources.GetDouble(11)
                ymin = ynumber
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle >= BinaryResources.GetDouble(3399) And sumAngle < BinaryResources.GetDouble(3055) Then

                xmin = xnumber - charWidth
                ymin = ynumber
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle > BinaryResources.GetDouble(3055) And sumAngle < BinaryResources.GetDouble(3402) Then

                xmin = xnumber - charWidth / BinaryResources.GetDouble(11)
                ymin = ynumber - charHeight / BinaryResources.GetDouble(11)
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)
            ElseIf sumAngle >= BinaryResources.GetDouble(3402) And sumAngle < BinaryResources.GetDouble(3403) Then
                xmin = xnumber - charWidth
                ymin = ynumber - charHeight
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)
            ElseIf sumAngle >= BinaryResources.GetDouble(3403) And sumAngle <= BinaryResources.GetDouble(3404) Then

                xmin = xnumber - charWidth / BinaryResources.GetDouble(11)
                ymin = ynumber - charHeight
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle >= BinaryResources.GetDouble(3405) And sumAngle < BinaryResources.GetDouble(3404) Then

                xmin = xnumber
                ymin = ynumber - charHeight
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle > BinaryResources.GetDouble(3404) And sumAngle <= BinaryResources.GetDouble(397) Then

                xmin = xnumber
                ymin = ynumber - charHeight / BinaryResources.GetDouble(11)
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)
            End If
            pointFA.X = xmin
            pointFA.Y = ymin
            pointFB.X = xmax
            pointFB.Y = ymax
            Dim lgBrush As New LinearGradientBrush(pointFA, pointFB, lColor, lColor)

            g2.DrawString(label, aFont, lgBrush, New RectangleF(xmin, ymin, xmax, ymax))

            pen.Width = BinaryResources.GetFloat(0)
            pen.Color = Color.Black

        Catch


        End Try
        Exit Sub
    End Sub
    ''' <summary>
    ''' Overload of DrawLeaderAngle that takes the caller's Font. Geometry and drawing are
    ''' identical, but the label font and the size used for the box estimate both come from aFont.
    ''' </summary>
    Public Sub DrawLeaderAngle(ByRef g2 As Graphics, ByVal Xa As Double, Ya As Double, ByVal angleA As Double, _
                              angleB As Double, ThicknessPx As Integer, radius As Double,
                              distance As Double, _
                             ByVal label As String, lColor As Color, ByRef aFont As Font)

        Try

            Dim angleStep As Double = BinaryResources.GetDouble(3400)
            Dim singleDash As Double = radius / BinaryResources.GetDouble(11)

            singleDash = singleDash * (angleB - angleA) / Math.Abs(angleB - angleA)
            Dim Dcos = Math.Cos(angleA)
            Dim Dsin = Math.Sin(angleA)
            Dim BCos = Math.Cos(angleB)
            Dim Bsin = Math.Sin(angleB)
            Dim sumAngle = (angleA + angleB) / BinaryResources.GetDouble(11)
            Dim imFinal As Double = angleA
            Dim pen As Pen
            pen = New Pen(Color.Black)
            pen.Width = ThicknessPx
            pen.Color = lColor
            pen.DashStyle = BinaryResources.GetInt(1)

            Dim xdo As Double


            Dim ydo As Double


            Dim xdm As Double


            Dim ydm As Double


            Dim xum As Double


            Dim yum As Double


            Dim xuo As Double


            Dim yuo As Double


            Dim xio As Double


            Dim yio As Double


            Dim xom As Double


            Dim yom As Double


            Dim xim As Double


            Dim yim As Double


            Dim xiuo As Double


            Dim yiuo As Double

            Dim xium As Double


            Dim yium As Double


            Dim xiio As Double


            Dim yiio As Double

            xdo = Xa + (distance) * Math.Cos(angleA)
            ydo = Ya + (distance) * Math.Sin(angleA)
            xdm = Xa + (distance - singleDash) * Math.Cos(angleA)
            ydm = Ya + (distance - singleDash) * Math.Sin(angleA)
            xum = xdm - singleDash * Math.Sin(angleA)
            yum = ydm + singleDash * Math.Cos(angleA)
            xuo = Xa + (distance + singleDash) * Math.Cos(angleA)
            yuo = Ya + (distance + singleDash) * Math.Sin(angleA)
            xio = xuo - singleDash * Math.Sin(angleA)
            yio = yuo + singleDash * Math.Cos(angleA)
            xom = Xa + (distance) * Math.Cos(angleB)
            yom = Ya + (distance) * Math.Sin(angleB)
            xim = Xa + (distance - singleDash) * Math.Cos(angleB)
            yim = Ya + (distance - singleDash) * Math.Sin(angleB)
            xium = xim + singleDash * Math.Sin(angleB)
            yium = yim - singleDash * Math.Cos(angleB)
            xiuo = Xa + (distance + singleDash) * Math.Cos(angleB)
            yiuo = Ya + (distance + singleDash) * Math.Sin(angleB)
            xiio = xiuo + singleDash * Math.Sin(angleB)
            yiio = yiuo - singleDash * Math.Cos(angleB)
            angleStep = angleStep * (angleB - angleA) / Math.Abs(angleB - angleA)
            For i = angleA To angleB - angleStep Step angleStep
                Dim p1 As New Point
                Dim p2 As New Point
                p1.X = Xa + distance * Math.Cos(i)
                p1.Y = Ya + distance * Math.Sin(i)

                p2.X = Xa + distance * Math.Cos(i + angleStep)
                p2.Y = Ya + distance * Math.Sin(i + angleStep)
                g2.DrawLine(pen, p1, p2)
            Next
            Dim pi1 As New Point
            Dim pi2 As New Point
            pi1.X = Xa + distance * Math.Cos(angleB - angleStep)
            pi1.Y = Ya + distance * Math.Sin(angleB - angleStep)
            pi2.X = Xa + distance * Math.Cos(angleB)
            pi2.Y = Ya + distance * Math.Sin(angleB)
            g2.DrawLine(pen, pi1, pi2)


            Dim pxdo As New Point
            Dim pydo As New Point
            Dim pxdm As New Point
            Dim pydm As New Point
            Dim pxum As New Point
            Dim pyum As New Point
            Dim pxuo As New Point
            Dim pyuo As New Point
            Dim pxio As New Point
            Dim pyio As New Point
            pxdo.X = xdo
            pxdo.Y = ydo
            pxdm.X = xdm
            pxdm.Y = ydm
            pxum.X = xum
            pxum.Y = yum
            pxuo.X = xuo
            pxuo.Y = yuo
            pxio.X = xio
            pxio.Y = yio

            pydo.X = xom
            pydo.Y = yom
            pydm.X = xim
            pydm.Y = yim
            pyum.X = xium
            pyum.Y = yium
            pyuo.X = xiuo
            pyuo.Y = yiuo
            pyio.X = xiio
            pyio.Y = yiio

            g2.DrawLine(pen, pydo, pyum)
            g2.DrawLine(pen, pydo, pyio)
            Dim xnumber As Double
            Dim ynumber As Double

            xnumber = Xa + (radius + distance) * Math.Cos(sumAngle)

            ynumber = Ya + (radius + distance) * Math.Sin(sumAngle)
            Dim pointFA As New PointF
            Dim pointFB As New PointF
            Dim xmin As Double
            Dim ymin As Double
            Dim xmax As Double
            Dim ymax As Double


            ' SizeInPoints is converted to Integer, so fractional point sizes are rounded before
            ' the width (fontSize per character) and height estimates.
            Dim fontSize As Integer = aFont.SizeInPoints
            Dim charWidth = fontSize * label.Length
            Dim charHeight = fontSize
            ' The same normalisation and sector table as the other overload, applied to the
            ' bisector of the raw angles.
            If sumAngle < BinaryResources.GetDouble(8) Then
                sumAngle = sumAngle + BinaryResources.GetDouble(397)
            End If
            If sumAngle >= BinaryResources.GetDouble(8) And sumAngle < BinaryResources.GetDouble(3401) Then

                xmin = xnumber
                ymin = ynumber - charHeight / BinaryResources.GetDouble(11)
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)
            ElseIf sumAngle >= BinaryResources.GetDouble(3401) And sumAngle < BinaryResources.GetDouble(3052) Then

                xmin = xnumber
                ymin = ynumber
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle >= BinaryResources.GetDouble(3052) And sumAngle < BinaryResources.GetDouble(3399) Then

                xmin = xnumber - charWidth / BinaryResources.GetDouble(11)
                ymin = ynumber
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle >= BinaryResources.GetDouble(3399) And sumAngle < BinaryResources.GetDouble(3055) Then

                xmin = xnumber - charWidth
                ymin = ynumber
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle > BinaryResources.GetDouble(3055) And sumAngle < BinaryResources.GetDouble(3402) Then

                xmin = xnumber - charWidth / BinaryResources.GetDouble(11)
                ymin = ynumber - charHeight / BinaryResources.GetDouble(11)
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)
            ElseIf sumAngle >= BinaryResources.GetDouble(3402) And sumAngle < BinaryResources.GetDouble(3403) Then
                xmin = xnumber - charWidth
                ymin = ynumber - charHeight
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)
            ElseIf sumAngle >= BinaryResources.GetDouble(3403) And sumAngle <= BinaryResources.GetDouble(3404) Then

                xmin = xnumber - charWidth / BinaryResources.GetDouble(11)
                ymin = ynumber - charHeight
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle >= BinaryResources.GetDouble(3405) And sumAngle < BinaryResources.GetDouble(3404) Then

                xmin = xnumber
                ymin = ynumber - charHeight
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)

            ElseIf sumAngle > BinaryResources.GetDouble(3404) And sumAngle <= BinaryResources.GetDouble(397) Then

                xmin = xnumber
                ymin = ynumber - charHeight / BinaryResources.GetDouble(11)
                xmax = xmin + charWidth
                ymax = ymin + charHeight * BinaryResources.GetDouble(11)
            End If
            pointFA.X = xmin
            pointFA.Y = ymin
            pointFB.X = xmax
            pointFB.Y = ymax
            Dim lgBrush As New LinearGradientBrush(pointFA, pointFB, lColor, lColor)

            ' The label is drawn with the caller's font in a solid lColor fill; the Font is not
            ' disposed here.
            g2.DrawString(label, aFont, lgBrush, New RectangleF(xmin, ymin, xmax, ymax))

            pen.Width = BinaryResources.GetFloat(0)
            pen.Color = Color.Black

        Catch


        End Try
        Exit Sub
    End Sub
    ''' <summary>
    ''' Draws a straight leader from a point acute along direction gamma from (Xa, Ya), out a
    ''' further delta, with a two-stroke fork at the far end. It can extend the shaft back by
    ''' alturaBocadillo and places the label near the shaft by its slope. Y is subtracted for
    ''' positive sines, so gamma is measured counter-clockwise on a Y-down surface. The caller's pen
    ''' is used as is, and its colour also fills the label.
    ''' </summary>
    Public Sub DrawLeaderFrom(ByRef g2 As Graphics, ByVal Xa As Double, Ya As Double, ByVal delta As Double, _
                               gamma As Double, ByVal dist As Double, acute As Double, _
                              ByVal label As String, pen As Pen, ByRef aFont As Font, ByRef alturaBocadillo As Double)

        Dim DcosX As Double
        Dim DsinY As Double
        Dim Xw As Double
        Dim Yw As Double
        Dim Xc As Double
        Dim Yc As Double
        Dim Xd As Double
        Dim Yd As Double
        Dim envolvente As Double
        Dim pointFA As New PointF
        Dim pointFB As New PointF
        Dim xmin As Double
        Dim ymin As Double
        Dim yBase As Double
        Dim xmax As Double
        Dim ymax As Double
        ' envolvente is the length of each fork stroke, derived from dist and resource 11.
        envolvente = dist / BinaryResources.GetDouble(11)

        Try
            ' (DcosX, DsinY) is the start of the leader at distance acute from (Xa, Ya), and (Xw,
            ' Yw) is the fork tip a further delta along the same direction.
            DcosX = Xa + acute * Math.Cos(gamma)
            DsinY = Ya - acute * Math.Sin(gamma)
            Xw = DcosX + delta * Math.Cos(gamma)
            Yw = DsinY - delta * Math.Sin(gamma)
            ' The two fork points lie envolvente from the tip at gamma plus and minus the same
            ' offset (resources 12 and 231), so the fork is symmetric about the shaft.
            Xc = Xw + envolvente * Math.Cos(gamma + BinaryResources.GetDouble(12) + BinaryResources.GetDouble(231))
            Yc = Yw - envolvente * Math.Sin(gamma + BinaryResources.GetDouble(12) + BinaryResources.GetDouble(231))
            Xd = Xw + envolvente * Math.Cos(gamma - BinaryResources.GetDouble(12) - BinaryResources.GetDouble(231))
            Yd = Yw - envolvente * Math.Sin(gamma - BinaryResources.GetDouble(12) - BinaryResources.GetDouble(231))

            Dim p0 As New Point
            Dim p1 As New Point
            Dim p2 As New Point
            Dim p3 As New Point

            p0.X = (Xw)
            p0.Y = (Yw)
            p2.X = (Xc)
            p2.Y = (Yc)
            p3.X = (Xd)
            p3.Y = (Yd)
            p1.X = (DcosX)
            p1.Y = (DsinY)

            ' Two fork strokes from the tip, then the shaft from the tip back to the leader start.
            g2.DrawLine(pen, p0, p2)
            g2.DrawLine(pen, p0, p3)
            g2.DrawLine(pen, p0, p1)
            ' When alturaBocadillo differs from resource 8, the shaft is extended from the leader
            ' start by alturaBocadillo opposite to gamma (toward (Xa, Ya) for positive values).
            ' alturaBocadillo is passed ByRef but never changed here.
            If alturaBocadillo <> BinaryResources.GetDouble(8) Then
                Dim p4 As New Point
                p4.X = (DcosX - alturaBocadillo * Math.Cos(gamma))
                p4.Y = (DsinY + alturaBocadillo * Math.Sin(gamma))
                g2.DrawLine(pen, p1, p4)
            End If


            ' Unlike the angle routines, the label size is measured with MeasureString on this
            ' Graphics; the width is scaled by resource 17.
            Dim textWidth = BinaryResources.GetDouble(17) * g2.MeasureString(label, aFont).Width
            Dim textHeight = g2.MeasureString(label, aFont).Height
            ' The slope and placement tests below run on Xw, Yw, DcosX and DsinY as they stand
            ' after these two SwapValues calls.
            GeometryHelpers.SwapValues(Xw, DcosX)
            GeometryHelpers.SwapValues(Yw, DsinY)
            Dim slope As Double
            ' The equality guard keeps a vertical shaft out of the division, which for Double
            ' would give an infinite slope instead of an exception.
            If Xw <> DcosX Then
                slope = ((Yw - DsinY) / (Xw - DcosX))

                ' For slopes between resources 3 and 9, the box is placed beside the leader, on
                ' the side chosen by which X is larger.
                If slope < BinaryResources.GetDouble(9) And slope > BinaryResources.GetDouble(3) Then
                    If Xw > DcosX Then
                        xmin = DcosX - dist / BinaryResources.GetDouble(11) - textWidth * BinaryResources.GetDouble(11)
                        ymin = DsinY - textHeight / BinaryResources.GetDouble(11)
                        xmax = DcosX + textWidth
                        ymax = DsinY + textHeight * BinaryResources.GetDouble(11)
                    Else
                        xmin = (DcosX + dist / BinaryResources.GetDouble(11))
                        ymin = DsinY - textHeight / BinaryResources.GetDouble(11)
                        xmax = (DcosX + textWidth)
                        ymax = DsinY + textHeight * BinaryResources.GetDouble(11)
                    End If
                End If

                ' For steep slopes the box is centred horizontally on the leader and raised above
                ' it by envolvente plus the text height.
                If Math.Abs(slope) >= BinaryResources.GetDouble(9) Then
                    If Yw >= DsinY Then
                        xmin = (DcosX - textWidth / BinaryResources.GetDouble(11))
                        ymin = (DsinY) - envolvente - textHeight
                        xmax = xmin + textWidth
                        ymax = yBase + textHeight * BinaryResources.GetDouble(11)
                    Else
                        xmin = (DcosX - textWidth / BinaryResources.GetDouble(11))
                        ymin = (DsinY) - envolvente - textHeight
                        xmax = xmin + textWidth
                        ymax = yBase + textHeight * BinaryResources.GetDouble(11)
                    End If
                End If
            End If
            ' A shaft whose X values agree to resource-3 decimal places counts as vertical.
            ' Because this test comes after the slope tests, it overwrites their bounds and puts
            ' the text above or below the leader according to the Y order.
            If Math.Round(Xw, BinaryResources.GetInt(3)) = Math.Round(DcosX, BinaryResources.GetInt(3)) Then

                If Yw >= DsinY Then
                    xmin = (DcosX - textWidth / BinaryResources.GetDouble(11))
                    ymin = (DsinY) - envolvente - textHeight
                    xmax = xmin + textWidth
                    ymax = yBase + textHeight * BinaryResources.GetDouble(11)
                Else
                    xmin = (DcosX - textWidth / BinaryResources.GetDouble(11))
                    ymin = (DsinY) + envolvente
                    xmax = xmin + textWidth
                    ymax = yBase + textHeight * BinaryResources.GetDouble(11)
                End If

            End If

            ' If no case above applied (for example a slope at or below resource 3), the bounds
            ' keep their initial zero.
            pointFA.X = xmin
            pointFA.Y = ymin
            pointFB.X = xmax
            pointFB.Y = ymax
            Dim lgBrush As New LinearGradientBrush(pointFA, pointFB, pen.Color, pen.Color)
            g2.DrawString(label, aFont, lgBrush, New RectangleF(xmin, ymin, xmax, ymax))
        Catch

        End Try
        Exit Sub

    End Sub

End Module
