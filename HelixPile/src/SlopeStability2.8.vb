' Paints slope-stability results onto a GDI+ Graphics surface: a hatched band of a polygon whose
' vertex values lie within a range, a grid of trial points with their values, per-slice leader
' annotations, and a single highlighted point. The routines map model coordinates to pixels the
' same way: x = origin + (value - start) * direction * XScale and y = origin + (Ymax - value) *
' YScale. Scales, axis direction and extents come from the GraphSettings passed in.
' Draw_SlipSlices ignores ReverseXAxis and always measures x from Xmin. No module state is kept
' between calls, so the routines can be called in any order on the same Graphics.
Imports System.Drawing.Drawing2D

Partial Module SlopeStability2
    ''' <summary>
    ''' Fills the part of the closed polygon X/Y whose vertex values FS lie between xmin and xmax.
    ''' Each edge, including the closing edge from the last vertex back to the first, is clipped
    ''' against the band and adds two points to Xdraw/Ydraw. Where an edge crosses a bound,
    ''' GeometryHelpers.Find_InterValPoint is passed that bound, both endpoints and the Xdraw/Ydraw
    ''' slots to fill. X, Y and FS are indexed together, and FS needs at least two entries because
    ''' FS(1) is read.
    ''' </summary>
    Public Sub Draw_GridShadeFS(ByRef g As Graphics, ByRef xmin As Double, ByRef xmax As Double, ByRef X() As Double, ByRef Y() As Double, ByRef FS() As Double, ByVal nc As Integer, ByVal mr As Integer, ByRef viewA As GraphDrawing2.GraphSettings, ByRef color As Color)
        Dim i As Integer
        Dim j As Integer
        Dim iplus1 As Integer
        Dim a As Double
        Dim b As Double
        Dim FSmin As Double, FSMax As Double
        Dim n As Integer = X.GetUpperBound(0)
        Dim fsi As Double
        Dim fsiplus1 As Double
        ' Each of the n+1 edges adds at most two points, so 2n+2 slots suffice; k holds the index
        ' of the last point written and starts at -1 for an empty list.
        Dim Xdraw() As Double = New Double(n * 2 + 1) {}
        Dim Ydraw() As Double = New Double(n * 2 + 1) {}
        Dim FSdraw() As Double = New Double(n * 2 + 1) {}
        FSmin = Math.Min(xmin, xmax)
        FSMax = Math.Max(xmin, xmax)
        Dim k As Integer
        k = -1
        Dim FSmean As Double = FS(0)
        Dim FSnext As Double = FS(1)
        Dim shadeBrush As HatchBrush
        Dim fontpen As Font
        Dim linepath As GraphicsPath
        Dim x1 As Integer, y1 As Integer
        Dim x2 As Integer, y2 As Integer
        Dim ChangePoint As Integer
        Dim NodeTPoint As Integer
        Dim Kplus1 As Integer
        For i = 0 To n - 1
            j = i + 1
            fsi = FS(i)
            fsiplus1 = FS(j)
            ' Edges lying wholly below or wholly above the band add nothing; these tests are
            ' strict, so an edge touching a bound at both ends falls through to the branches
            ' below.
            If fsi < xmin And fsiplus1 < xmin Then Continue For
            If fsi > xmax And fsiplus1 > xmax Then Continue For
            ' The branches are tested in order, so a vertex exactly on a bound counts as inside
            ' here. Example with xmin = 1.0 and xmax = 1.5: FS(i) = 0.8 and FS(j) = 1.2 fail this
            ' test and take the next branch, giving the xmin crossing followed by vertex j.
            If (FSmin <= fsi) = True And (fsi <= FSMax) = True And (fsiplus1 >= FSmin) = True And (fsiplus1 <= FSMax) = True Then
                Xdraw(k + 1) = X(i)
                Ydraw(k + 1) = Y(i)
                Xdraw(k + 2) = X(j)
                Ydraw(k + 2) = Y(j)
                k = k + 2
            ElseIf (fsi <= xmin) = True And (fsiplus1 >= xmin) = True And (fsiplus1 <= xmax) = True Then
                GeometryHelpers.Find_InterValPoint(xmin, X(i), Y(i), FS(i), X(j), Y(j), FS(j), Xdraw(k + 1), Ydraw(k + 1))
                Xdraw(k + 2) = X(j)
                Ydraw(k + 2) = Y(j)

                k = k + 2
            ElseIf (fsi <= xmin) = True And (fsiplus1 >= xmax) = True Then
                GeometryHelpers.Find_InterValPoint(xmin, X(i), Y(i), FS(i), X(j), Y(j), FS(j), Xdraw(k + 1), Ydraw(k + 1))
                GeometryHelpers.Find_InterValPoint(xmax, X(i), Y(i), FS(i), X(j), Y(j), FS(j), Xdraw(k + 2), Ydraw(k + 2))
                k = k + 2
            ElseIf fsi > xmax And (fsiplus1 <= xmin) = True Then
                GeometryHelpers.Find_InterValPoint(xmax, X(i), Y(i), FS(i), X(j), Y(j), FS(j), Xdraw(k + 1), Ydraw(k + 1))
                GeometryHelpers.Find_InterValPoint(xmin, X(i), Y(i), FS(i), X(j), Y(j), FS(j), Xdraw(k + 2), Ydraw(k + 2))
                k = k + 2
            ElseIf (fsi >= xmin) = True And (fsi <= xmax) = True And fsiplus1 < xmin Then
                Xdraw(k + 1) = X(i)
                Ydraw(k + 1) = Y(i)
                GeometryHelpers.Find_InterValPoint(xmin, X(i), Y(i), FS(i), X(j), Y(j), FS(j), Xdraw(k + 2), Ydraw(k + 2))
                k = k + 2
            ElseIf (fsi >= xmin) = True And (fsi <= xmax) = True And fsiplus1 > xmax Then
                Xdraw(k + 1) = X(i)
                Ydraw(k + 1) = Y(i)
                GeometryHelpers.Find_InterValPoint(xmax, X(i), Y(i), FS(i), X(j), Y(j), FS(j), Xdraw(k + 2), Ydraw(k + 2))
                k = k + 2
            ElseIf fsi > xmax And (fsiplus1 >= xmin) = True And (fsiplus1 <= xmax) = True Then
                GeometryHelpers.Find_InterValPoint(xmax, X(i), Y(i), FS(i), X(j), Y(j), FS(j), Xdraw(k + 1), Ydraw(k + 1))
                Xdraw(k + 2) = X(j)
                Ydraw(k + 2) = Y(j)
                k = k + 2
            End If
        Next
        ' The closing edge runs from the last vertex back to vertex 0 and uses the same cases as
        ' the loop.
        j = n
        Kplus1 = 0
        fsi = FS(j)
        fsiplus1 = FS(Kplus1)
        ' Unlike the loop, this skip test is inclusive: a closing edge with both ends at or beyond
        ' the same bound adds nothing.
        If ((fsi <= xmin) = True And (fsiplus1 <= xmin) = True) OrElse ((fsi >= xmax) = True And (fsiplus1 >= xmax) = True) Then
        ElseIf (FSmin <= fsi) = True And (fsi <= FSMax) = True And (fsiplus1 >= FSmin) = True And (fsiplus1 <= FSMax) = True Then
            Xdraw(k + 1) = X(j)
            Ydraw(k + 1) = Y(j)
            Xdraw(k + 2) = X(Kplus1)
            Ydraw(k + 2) = Y(Kplus1)
            k = k + 2
        ElseIf (fsi <= xmin) = True And (fsiplus1 >= xmin) = True And (fsiplus1 <= xmax) = True Then
            GeometryHelpers.Find_InterValPoint(xmin, X(j), Y(j), FS(j), X(Kplus1), Y(Kplus1), FS(Kplus1), Xdraw(k + 1), Ydraw(k + 1))
            Xdraw(k + 2) = X(Kplus1)
            Ydraw(k + 2) = Y(Kplus1)

            k = k + 2
        ElseIf (fsi <= xmin) = True And (fsiplus1 >= xmax) = True Then
            GeometryHelpers.Find_InterValPoint(xmin, X(j), Y(j), FS(j), X(Kplus1), Y(Kplus1), FS(Kplus1), Xdraw(k + 1), Ydraw(k + 1))
            GeometryHelpers.Find_InterValPoint(xmax, X(j), Y(j), FS(j), X(Kplus1), Y(Kplus1), FS(Kplus1), Xdraw(k + 2), Ydraw(k + 2))
            k = k + 2
        ElseIf fsi > xmax And (fsiplus1 <= xmin) = True Then
            GeometryHelpers.Find_InterValPoint(xmax, X(j), Y(j), FS(j), X(Kplus1), Y(Kplus1), FS(Kplus1), Xdraw(k + 1), Ydraw(k + 1))
            GeometryHelpers.Find_InterValPoint(xmin, X(j), Y(j), FS(j), X(Kplus1), Y(Kplus1), FS(Kplus1), Xdraw(k + 2), Ydraw(k + 2))
            k = k + 2
        ElseIf (fsi >= xmin) = True And (fsi <= xmax) = True And fsiplus1 < xmin Then
            Xdraw(k + 1) = X(j)
            Ydraw(k + 1) = Y(j)
            GeometryHelpers.Find_InterValPoint(xmin, X(j), Y(j), FS(j), X(Kplus1), Y(Kplus1), FS(Kplus1), Xdraw(k + 2), Ydraw(k + 2))
            k = k + 2
        ElseIf (fsi >= xmin) = True And (fsi <= xmax) = True And fsiplus1 > xmax Then
            Xdraw(k + 1) = X(j)
            Ydraw(k + 1) = Y(j)
            GeometryHelpers.Find_InterValPoint(xmax, X(j), Y(j), FS(j), X(Kplus1), Y(Kplus1), FS(Kplus1), Xdraw(k + 2), Ydraw(k + 2))
            k = k + 2
        ElseIf fsi > xmax And (fsiplus1 >= xmin) = True And (fsiplus1 <= xmax) = True Then
            GeometryHelpers.Find_InterValPoint(xmax, X(j), Y(j), FS(j), X(Kplus1), Y(Kplus1), FS(Kplus1), Xdraw(k + 1), Ydraw(k + 1))
            Xdraw(k + 2) = X(Kplus1)
            Ydraw(k + 2) = Y(Kplus1)
            k = k + 2
        End If
        ' Shading needs at least two points; if no edge was kept, k stays -1 and nothing is drawn.
        If k > 0 Then
            Dim PenSlice As New Pen(Color.Orange)
            PenSlice.Width = 0.5!
            a = viewA.XScale
            b = viewA.YScale
            Dim Xview As Integer
            Dim START As Double
            ' A reversed axis measures from Xmax and negates the direction, so larger model x
            ' values move left on screen.
            If viewA.ReverseXAxis = False Then
                Xview = 1
                START = viewA.Xmin
            Else : Xview = -1
                START = viewA.Xmax
            End If
            Dim angle As Boolean = viewA.DrawCurve
            linepath = New GraphicsPath()
            PenSlice.Color = Color.Pink
            Dim X1before As Integer, Y1before As Integer
            Dim X2before As Integer, Y2before As Integer

            If k >= 1 Then
                ' Example: nc = 40, START = 0, a = 10 and Xdraw(0) = 2.5 give x = 65; mr = 30,
                ' Ymax = 20, b = 10 and Ydraw(0) = 15 give y = 80. Assigning the Double result to
                ' an Integer rounds it.
                X1before = nc + (Xdraw(0) - START) * Xview * a
                Y1before = mr + (viewA.Ymax - Ydraw(0)) * b
                ' Points are joined in collection order; a vertex stored by two adjacent edges
                ' yields a zero-length segment that leaves the outline unchanged.
                For i = 1 To k
                    X2before = nc + (Xdraw(i) - START) * Xview * a
                    Y2before = mr + (viewA.Ymax - Ydraw(i)) * b

                    linepath.AddLine(X1before, Y1before, X2before, Y2before)
                    X1before = X2before
                    Y1before = Y2before
                Next
                ' The last point is joined back to the first so the path encloses an area before
                ' it is filled.
                X1before = nc + (Xdraw(k) - START) * Xview * a
                Y1before = mr + (viewA.Ymax - Ydraw(k)) * b

                X2before = nc + (Xdraw(0) - START) * Xview * a
                Y2before = mr + (viewA.Ymax - Ydraw(0)) * b
                linepath.AddLine(X1before, Y1before, X2before, Y2before)
                ' The Percent50 hatch paints the given color on half the pixels and leaves the
                ' rest transparent, so the drawing underneath stays visible.
                shadeBrush = New HatchBrush(HatchStyle.Percent50, color, Color.Transparent)
                g.FillPath(shadeBrush, linepath)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks every point of the two-dimensional SlipPoint grid and prints the rounded Offset of
    ''' selected points. When the grid is tightly spaced on screen, it prints only the four corner
    ''' values. nr and ncol are upper bounds, so the loops run up to and including them.
    ''' </summary>
    Public Sub Draw_SlopeFSGrid(ByRef g As Graphics, ByRef FS As SlipPoint(,) _
, ByRef viewA As GraphDrawing2.GraphSettings, ByVal info As ProjectInfoHelper.ProjectInfo2, ByVal nc As Integer, ByVal mr As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim x As Integer, y As Integer
        Dim pn As New Pen(Color.OrangeRed)
        Dim brush As New SolidBrush(Color.Black)
        Dim a As Double = viewA.XScale
        Dim b As Double = viewA.YScale
        Dim viewX As Integer
        Dim viewXmin As Double
        Dim xstr As Single
        Dim ystr As Single
        Dim fontPen As New Font("", 12, FontStyle.Regular)
        If viewA.ReverseXAxis = False Then
            viewX = 1
            viewXmin = viewA.Xmin
        Else : viewX = -1
            viewXmin = viewA.Xmax
        End If
        Dim angle As Boolean = viewA.DrawCurve

        pn.Width = 0.5!
        Dim nr As Integer = FS.GetUpperBound(0)
        Dim ncol As Integer = FS.GetUpperBound(1)
        If nr > 0 Then
            ' The spacing test is the screen distance between the X values of the first two rows.
            ' Example: X values 10 and 12 with XScale 40 give 80 pixels, at most 96, so only
            ' corner labels are drawn and the routine returns. A single-row grid (nr = 0) skips
            ' the test and is marked point by point.
            If Math.Abs((FS(0, 0).X - FS(1, 0).X) * a) <= 96 Then
                i = 0
                j = 0
                x = nc + (FS(i, j).X - viewXmin) * viewX * a
                y = mr + (viewA.Ymax - FS(i, j).Y) * b
                ' Corner labels are pushed away from their points by fixed pixel offsets so the
                ' text sits outside the grid.
                xstr = x - 42
                ystr = y - 21
                g.DrawString(Math.Round(FS(i, j).Offset, 2), fontPen, brush, xstr, ystr)
                i = nr
                j = 0
                x = nc + (FS(i, j).X - viewXmin) * viewX * a
                y = mr + (viewA.Ymax - FS(i, j).Y) * b
                xstr = x + 26
                ystr = y - 21
                g.DrawString(Math.Round(FS(i, j).Offset, 2), fontPen, brush, xstr, ystr)
                i = nr
                j = ncol
                x = nc + (FS(i, j).X - viewXmin) * viewX * a
                y = mr + (viewA.Ymax - FS(i, j).Y) * b
                xstr = x + 26
                ystr = y + 21
                g.DrawString(Math.Round(FS(i, j).Offset, 2), fontPen, brush, xstr, ystr)
                i = 0
                j = ncol
                x = nc + (FS(i, j).X - viewXmin) * viewX * a
                y = mr + (viewA.Ymax - FS(i, j).Y) * b
                xstr = x - 71
                ystr = y - 21
                g.DrawString(Math.Round(FS(i, j).Offset, 2), fontPen, brush, xstr, ystr)
                Exit Sub
            End If
        End If

        For i = 0 To nr
            For j = 0 To ncol
                x = nc + (FS(i, j).X - viewXmin) * viewX * a
                y = mr + (viewA.Ymax - FS(i, j).Y) * b
                If FS(i, j).IsSelected = True Then
                    pn.Color = Color.Red
                Else : pn.Color = Color.Gray
                End If
                ' Two diagonal strokes draw a 4-pixel cross centred on the point.
                g.DrawLine(pn, x - 2, y - 2, x + 2, y + 2)
                g.DrawLine(pn, x - 2, y + 2, x + 2, y - 2)
                If FS(i, j).IsSelected = True Then
                    xstr = x + 2
                    ystr = y + 2
                    ' Math.Round(..., 2) yields a Double that is turned into text for DrawString,
                    ' so trailing zeros are dropped (1.50 prints as 1.5).
                    g.DrawString(Math.Round(FS(i, j).Offset, 2), fontPen, brush, xstr, ystr)
                Else
                    pn.Color = Color.Gray
                End If
            Next
        Next


    End Sub

    ''' <summary>
    ''' For each slice between consecutive Abscissas, draws a vertical line from the Ordinates value
    ''' up to the Elevations value. It also draws red, blue and black leaders sized by the slice's
    ''' Thicknesses, Forces, Widths and Offsets. Nothing is drawn unless viewA.DrawCurve is set.
    ''' Abscissas and Ordinates are read at i + 1, so slice i needs both of its boundary entries.
    ''' </summary>
    Public Sub Draw_SlipSlices(ByRef g As Graphics, ByRef So As SlopeSurfaceData, ByRef viewA As GraphDrawing2.GraphSettings _
                                      , ByVal d0 As Double, ByVal r0 As Double)
        Dim i As Integer
        Dim pn As New Pen(Color.Black)
        pn.Width = 2
        Dim n As Integer = So.Abscissas.GetUpperBound(0)
        Dim xtop As Integer, xbot As Integer, ycen As Integer, ytop As Integer, ybot As Integer, ymid As Integer, yint As Integer _
            , xbase As Integer, ybase As Integer, xmid As Integer
        Dim fontPen As New Font("", 15, FontStyle.Regular)
        Dim Brush As New SolidBrush(Color.Black)
        Dim Brush2 As New SolidBrush(Color.Black)
        Dim a As Double = viewA.XScale
        Dim b As Double = viewA.YScale
        Dim c As Double = 0.25
        Dim str As String
        Dim fc As Integer
        Dim fcold As Integer
        Dim sinbeta As Integer
        Dim PP As Double
        Dim outsign As Integer = -1
        ' PPr starts at 88 and becomes the smallest of |SliceSpacings/Offsets| and
        ' |0.5*(Elevations - Ordinates)/Thicknesses| over all slices, with zero divisors skipped.
        ' Example: spacing 2 with offset 40 gives 0.05, and height 6 with thickness 100 gives
        ' 0.03, so PPr = 0.03. With YScale 20, c = 0.6, and a thickness of 100 draws a 60-pixel
        ' leader.
        Dim PPr As Double = 88
        For i = 0 To n - 1
            If So.Offsets(i) <> 0 Then
                PPr = Math.Min(PPr, Math.Abs(1.0 * So.SliceSpacings(i) / So.Offsets(i)))
            End If
            If So.Thicknesses(i) > 0 AndAlso So.Elevations(i) <> So.Ordinates(i) Then
                PPr = Math.Min(PPr, Math.Abs(0.5 * (So.Elevations(i) - So.Ordinates(i)) / So.Thicknesses(i)))
            End If
        Next
        c = PPr * b
        If viewA.DrawCurve = True Then
            ' outsign is -1 when the first two Ordinates rise and 1 otherwise; -1 later turns the
            ' Offsets leader angle by 10.
            If So.Ordinates(0) < So.Ordinates(1) Then outsign = -1 Else outsign = 1
            For i = 0 To n - 1
                ' xtop, xmid, ycen, ybase and ymid hold screen y values mapped through r0. xbot
                ' and ybot hold the screen x of Abscissas(i) and Abscissas(i + 1), mapped through
                ' d0 and viewA.Xmin.
                xtop = r0 + (viewA.Ymax - So.Elevations(i)) * b
                xmid = r0 + (viewA.Ymax - So.Ordinates(i)) * b
                ycen = r0 + (viewA.Ymax - So.ShearStresses(i)) * b
                ybase = r0 + (viewA.Ymax - So.Ordinates(i + 1)) * b
                ymid = r0 + (viewA.Ymax - 0.5 * (So.Ordinates(i) + So.Ordinates(i + 1))) * b
                xbot = d0 + (So.Abscissas(i) - viewA.Xmin) * a
                ybot = d0 + (So.Abscissas(i + 1) - viewA.Xmin) * a
                g.DrawLine(pn, xbot, xmid, xbot, xtop)
                xbase = (xmid + xtop) / 2
                ' sinbeta is the screen x halfway across the slice, where the leaders are placed;
                ' yint is the screen y of the mean of four of the slice's values.
                sinbeta = 0.5 * (xbot + ybot)
                yint = r0 + (viewA.Ymax - 0.25 * (So.Elevations(i) + So.Ordinates(i) + So.Ordinates(i + 1) + So.ShearStresses(i))) * b


                ' Each leader has its own empty Try, so an exception while drawing one still lets
                ' the other leaders and the remaining slices be drawn.
                Try
                    fc = c * So.Thicknesses(i)
                    str = Math.Round(So.Thicknesses(i), 0)
                    GraphDrawing2.DrawLeader(g, sinbeta, yint, fc, 12, 60, 0, str, Pens.Red, UnitConversions.TitleFont)
                Catch
                End Try
                Try
                    fc = c * So.Forces(i)
                    str = Math.Round(So.Forces(i), 0)
                    PP = So.AngleSines(i) - 12
                    GraphDrawing2.DrawLeader(g, sinbeta, ymid, fc, PP, 60, 0, str, Pens.Red, UnitConversions.TitleFont)
                    ' fcold keeps the Forces leader length for the Widths leader. It starts at 0,
                    ' and if the Forces call throws, it keeps the previous slice's value.
                    fcold = fc
                Catch
                End Try

                Try
                    fc = c * So.Widths(i)
                    ' A zero length skips the Widths leader; otherwise it is drawn 2 pixels right
                    ' of the Forces leader, with the PP set there.
                    If fc <> 0 Then
                        str = Math.Round(So.Widths(i), 0)
                        GraphDrawing2.DrawLeader(g, sinbeta + 2, ymid, fc, PP, 60, fcold, str, Pens.Blue, UnitConversions.TitleFont)
                    End If
                Catch
                End Try
                Try
                    fc = c * So.Offsets(i)
                    If fc <> 0 Then
                        PP = So.AngleSines(i)
                        If outsign = -1 Then PP = PP + 10
                        str = Math.Round(So.Offsets(i), 0)
                        ' Math.Cos and Math.Sin take radians, so PP is used as radians here. The
                        ' start point is moved half the leader length along that direction, plus
                        ' 60 pixels down.
                        Dim ix As Double = fc * 0.5 * Math.Cos(PP)
                        Dim iy As Double = fc * 0.5 * Math.Sin(PP) + 60
                        GraphDrawing2.DrawLeader(g, sinbeta + ix, ymid + iy, fc, PP, 60, 0, str, Pens.Black, UnitConversions.TitleFont)
                    End If
                Catch
                End Try
            Next
        End If
    End Sub
    ''' <summary>
    ''' Marks one SlipPoint with a 30-pixel cross, red when selected and gray otherwise. For a
    ''' selected point it writes "FS=" with Offset rounded to three decimals, just above and to the
    ''' right of the centre.
    ''' </summary>
    Public Sub Draw_SlopePointFS(ByRef g As Graphics, ByRef FS As SlipPoint _
  , ByRef viewA As GraphDrawing2.GraphSettings, ByVal info As ProjectInfoHelper.ProjectInfo2, ByVal nc As Integer, ByVal mr As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim x As Integer, y As Integer
        Dim pn As New Pen(Color.Black)
        Dim brush As New SolidBrush(Color.Black)
        Dim a As Double = viewA.XScale
        Dim b As Double = viewA.YScale
        Dim viewX As Integer
        Dim viewXmin As Double
        Dim xstr As Single
        Dim ystr As Single
        Dim fontPen As New Font("", 12, FontStyle.Bold)
        If viewA.ReverseXAxis = False Then
            viewX = 1
            viewXmin = viewA.Xmin
        Else : viewX = -1
            viewXmin = viewA.Xmax
        End If
        Dim angle As Boolean = viewA.DrawCurve

        pn.Width = 0.5!
        ' Uses the same model-to-pixel mapping as the grid routine, honouring ReverseXAxis through
        ' viewX and viewXmin.
        x = nc + (FS.X - viewXmin) * viewX * a
        y = mr + (viewA.Ymax - FS.Y) * b
        If FS.IsSelected = True Then
            pn.Color = Color.Red
        Else : pn.Color = Color.Gray
        End If
        g.DrawLine(pn, x - 15, y - 15, x + 15, y + 15)
        g.DrawLine(pn, x - 15, y + 15, x + 15, y - 15)
        If FS.IsSelected = True Then
            xstr = x + 2
            ystr = y - 21
            g.DrawString("FS=" & Math.Round(FS.Offset, 3), fontPen, brush, xstr, ystr)
        Else : pn.Color = Color.Gray
        End If


    End Sub

End Module
