' Draws one steel section profile onto a GDI+ Graphics surface and can append its outer shape to a
' GraphicsPath supplied by the caller. Draw_SteelBeamSection chooses a shape by section.Type. It
' builds vertex arrays in section units, rotates them when rotation is non-default using
' GeometryHelpers.Rotate_CoordinatesMult, then maps each point onto the drawing using scale,
' centerX and centerY, with the Y axis flipped. Every array size, vertex index and factor is read
' from BinaryResources, so the vertex order and the proportions depend on those table entries. One
' pen and two brushes are created per call and shared by all branches, so any early exit has to
' dispose them itself.
Imports System.Drawing.Drawing2D

Partial Module SteelBeamXml
    ''' <summary>
    ''' Every argument except outline is passed ByRef, so assigning to one would change the caller's
    ''' variable; the method copies the values it may override into locals instead. When outline is
    ''' supplied, each drawn outer profile is appended to it, so a caller can reuse the geometry for
    ''' hit testing or clipping.
    ''' </summary>
    Public Sub Draw_SteelBeamSection(ByRef section As SteelBeamSection, ByRef rotation As Double, ByRef gr As Graphics, ByRef scale As Double, ByRef centerX As Integer, ByRef centerY As Integer, ByRef fillColor As Color, ByRef hatchColor As Color, ByRef drawPlotEdge As Boolean, ByRef spacing As Double, ByRef dashed As Boolean, ByRef lineColor As Color, Optional outline As GraphicsPath = Nothing)
        ' MyPen strokes types 0, 10, 1 and 3 only; types 2 and 6 are stroked with Pens.Black, so
        ' lineColor and dashed have no effect on those.
        Dim MyPen As New Pen(lineColor)
        Dim myBrush As New SolidBrush(fillColor)
        ' The hatch brush is a plain SolidBrush in hatchColor, and only the circular branch fills
        ' with it.
        Dim myHatchBrush As New SolidBrush(hatchColor)
        ' The dash style and offset come from BinaryResources entries and apply to every stroke
        ' made with MyPen.
        If dashed = True Then
            MyPen.DashStyle = BinaryResources.GetInt(0)
            MyPen.DashOffset = BinaryResources.GetFloat(1)
        End If
        ' These locals let the Type check below force plot-edge mode and spacing without writing
        ' back through the ByRef parameters.
        Dim myDrawPlotEdge = drawPlotEdge
        Dim mybf = spacing
        ' When no outline is given, a local path takes its place, so the later IsNot Nothing
        ' checks always pass. Because outline is passed by value, the caller never sees that local
        ' path.
        If outline Is Nothing Then outline = New GraphicsPath()
        ' Any type matched by no Case draws nothing; the method then only disposes the pen and
        ' brushes.
        Select Case section.Type
            Case 0, 10
                ' For one of the two types in this Case, plot-edge mode and the spacing are taken
                ' from the table and the caller's drawPlotEdge and spacing are ignored.
                If section.Type = BinaryResources.GetInt(21) Then
                    myDrawPlotEdge = CBool(BinaryResources.GetInt(0))
                    mybf = BinaryResources.GetDouble(8)
                End If
                ' When this is False, one profile is drawn. Otherwise two copies are drawn,
                ' shifted apart along Y by the spacing.
                If myDrawPlotEdge = False Then
                    'w path
                    Dim myX(BinaryResources.GetInt(24) - 1) As Double
                    Dim myY(BinaryResources.GetInt(24) - 1) As Double
                    Dim w As Integer
                    Dim wPath As New GraphicsPath
                    ' X coordinates take two magnitudes: wx from D - tf and wy from D, both
                    ' multiplied by GetDouble(17). The outline's x values step between these two
                    ' levels.
                    Dim wx As Double = BinaryResources.GetDouble(17) * (section.D - section.tf)
                    Dim wy As Double = BinaryResources.GetDouble(17) * section.D
                    myX(BinaryResources.GetInt(1)) = -wx
                    myX(BinaryResources.GetInt(0)) = -wx
                    myX(BinaryResources.GetInt(3)) = -wy
                    myX(BinaryResources.GetInt(2)) = -wy
                    myX(BinaryResources.GetInt(15)) = -wx
                    myX(BinaryResources.GetInt(16)) = -wx
                    myX(BinaryResources.GetInt(17)) = wx
                    myX(BinaryResources.GetInt(18)) = wx
                    myX(BinaryResources.GetInt(19)) = wy
                    myX(BinaryResources.GetInt(20)) = wy
                    myX(BinaryResources.GetInt(21)) = wx
                    myX(BinaryResources.GetInt(22)) = wx
                    ' The final vertex repeats the start vertex, so the last loop segment returns
                    ' to the start.
                    myX(BinaryResources.GetInt(23)) = myX(BinaryResources.GetInt(1))
                    ' wx and wy are reused as Y half-widths: tw and bf each divided by
                    ' GetDouble(11). The outline's y values alternate between the narrow tw level
                    ' and the wide bf level.
                    wx = section.tw / BinaryResources.GetDouble(11)
                    wy = section.bf / BinaryResources.GetDouble(11)
                    myY(BinaryResources.GetInt(1)) = -wx
                    myY(BinaryResources.GetInt(0)) = -wy
                    myY(BinaryResources.GetInt(3)) = -wy
                    myY(BinaryResources.GetInt(2)) = wy
                    myY(BinaryResources.GetInt(15)) = wy
                    myY(BinaryResources.GetInt(16)) = wx
                    myY(BinaryResources.GetInt(17)) = wx
                    myY(BinaryResources.GetInt(18)) = wy
                    myY(BinaryResources.GetInt(19)) = wy
                    myY(BinaryResources.GetInt(20)) = -wy
                    myY(BinaryResources.GetInt(21)) = -wy
                    myY(BinaryResources.GetInt(22)) = -wx
                    myY(BinaryResources.GetInt(23)) = myY(BinaryResources.GetInt(1))
                    ' Rotation is skipped when it equals GetDouble(8). Otherwise the angle passed
                    ' on is rotation * GetDouble(Ten) / GetDouble(90), and the pivot is given in
                    ' section units, before scale and the centre offset are applied.
                    If rotation <> BinaryResources.GetDouble(8) Then
                        Dim mytheta As Double = rotation * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90)
                        GeometryHelpers.Rotate_CoordinatesMult(myX, myY, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), mytheta)
                    End If
                    ' The start vertex is mapped before the loop because each loop pass draws a
                    ' segment from an earlier, already mapped vertex to the current one.
                    w = BinaryResources.GetInt(1)
                    wx = Math.Sqrt(myX(w) ^ BinaryResources.GetDouble(11) + myY(w) ^ BinaryResources.GetDouble(11))
                    Dim myPaperX(BinaryResources.GetInt(24) - 1) As Integer
                    Dim myPaperY(BinaryResources.GetInt(24) - 1) As Integer
                    ' Paper Y is negated because GDI+ Y grows downward. For example, x = 2, y = 3,
                    ' scale = 10, centerX = 100, centerY = 50 maps to (120, 20); the values are
                    ' rounded to whole pixels because the arrays are Integer.
                    myPaperX(w) = myX(w) * scale + centerX
                    myPaperY(w) = -myY(w) * scale + centerY
                    ' Each pass maps vertex w and appends a segment from vertex w - GetInt(0) to
                    ' w. Consecutive AddLine calls join into one open figure.
                    For w = BinaryResources.GetInt(0) To BinaryResources.GetInt(23)
                        myPaperX(w) = myX(w) * scale + centerX
                        myPaperY(w) = -myY(w) * scale + centerY
                        wPath.AddLine(myPaperX(w - BinaryResources.GetInt(0)), myPaperY(w - BinaryResources.GetInt(0)), myPaperX(w), myPaperY(w))
                    Next
                    ' This closing segment from the last vertex back to the start lets FillPath
                    ' and the outline treat the shape as a closed figure.
                    wPath.AddLine(myPaperX(BinaryResources.GetInt(23)), myPaperY(BinaryResources.GetInt(23)), myPaperX(BinaryResources.GetInt(1)), myPaperY(BinaryResources.GetInt(1)))
                    If outline IsNot Nothing Then
                        ' AddPath appends wPath's figures to outline, with the connect flag taken
                        ' from the table. Disposing wPath afterwards leaves outline's copy intact.
                        outline.AddPath(wPath, CBool(BinaryResources.GetInt(1)))
                    End If
                    ' The fill comes before the stroke so that the fill does not paint over the
                    ' edge line.
                    gr.FillPath(myBrush, wPath)
                    gr.DrawPath(MyPen, wPath)
                    wPath.Dispose()
                Else
                    'plot square
                    Dim ySC As Double = mybf / BinaryResources.GetDouble(11) + section.bf / BinaryResources.GetDouble(11)
                    Dim myX(BinaryResources.GetInt(24) - 1) As Double
                    Dim myY(BinaryResources.GetInt(24) - 1) As Double
                    Dim myPaperX(BinaryResources.GetInt(24) - 1) As Integer
                    Dim myPaperY(BinaryResources.GetInt(24) - 1) As Integer
                    Dim w As Integer
                    ' wPath holds only the first copy; it is disposed after use and replaced for
                    ' the second copy.
                    Dim wPath As New GraphicsPath
                    Dim wx As Double = BinaryResources.GetDouble(17) * (section.D - section.tf)
                    Dim wy As Double = BinaryResources.GetDouble(17) * section.D
                    myX(BinaryResources.GetInt(1)) = -wx
                    myX(BinaryResources.GetInt(0)) = -wx
                    myX(BinaryResources.GetInt(3)) = -wy
                    myX(BinaryResources.GetInt(2)) = -wy
                    myX(BinaryResources.GetInt(15)) = -wx
                    myX(BinaryResources.GetInt(16)) = -wx
                    myX(BinaryResources.GetInt(17)) = wx
                    myX(BinaryResources.GetInt(18)) = wx
                    myX(BinaryResources.GetInt(19)) = wy
                    myX(BinaryResources.GetInt(20)) = wy
                    myX(BinaryResources.GetInt(21)) = wx
                    myX(BinaryResources.GetInt(22)) = wx
                    myX(BinaryResources.GetInt(23)) = myX(BinaryResources.GetInt(1))
                    wx = section.tw / BinaryResources.GetDouble(11)
                    wy = section.bf / BinaryResources.GetDouble(11)
                    myY(BinaryResources.GetInt(1)) = -wx
                    myY(BinaryResources.GetInt(0)) = -wy
                    myY(BinaryResources.GetInt(3)) = -wy
                    myY(BinaryResources.GetInt(2)) = wy
                    myY(BinaryResources.GetInt(15)) = wy
                    myY(BinaryResources.GetInt(16)) = wx
                    myY(BinaryResources.GetInt(17)) = wx
                    myY(BinaryResources.GetInt(18)) = wy
                    myY(BinaryResources.GetInt(19)) = wy
                    myY(BinaryResources.GetInt(20)) = -wy
                    myY(BinaryResources.GetInt(21)) = -wy
                    myY(BinaryResources.GetInt(22)) = -wx
                    myY(BinaryResources.GetInt(23)) = myY(BinaryResources.GetInt(1))
                    ' The shift happens before rotation, so both copies turn about the same pivot
                    ' and stay mirror-placed after rotating.
                    GeometryHelpers.Array_AddVal(myY, ySC)
                    If rotation <> BinaryResources.GetDouble(8) Then
                        Dim mytheta As Double = rotation * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90)
                        GeometryHelpers.Rotate_CoordinatesMult(myX, myY, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), mytheta)
                    End If
                    w = BinaryResources.GetInt(1)
                    wx = Math.Sqrt(myX(w) ^ BinaryResources.GetDouble(11) + myY(w) ^ BinaryResources.GetDouble(11))
                    myPaperX(w) = myX(w) * scale + centerX
                    myPaperY(w) = -myY(w) * scale + centerY
                    For w = BinaryResources.GetInt(0) To BinaryResources.GetInt(23)
                        myPaperX(w) = myX(w) * scale + centerX
                        myPaperY(w) = -myY(w) * scale + centerY
                        wPath.AddLine(myPaperX(w - BinaryResources.GetInt(0)), myPaperY(w - BinaryResources.GetInt(0)), myPaperX(w), myPaperY(w))
                    Next
                    wPath.AddLine(myPaperX(BinaryResources.GetInt(23)), myPaperY(BinaryResources.GetInt(23)), myPaperX(BinaryResources.GetInt(1)), myPaperY(BinaryResources.GetInt(1)))

                    gr.FillPath(myBrush, wPath)
                    gr.DrawPath(MyPen, wPath)
                    ' CloseFigure runs after the fill and stroke, so it changes only the figure
                    ' passed on to outline.
                    wPath.CloseFigure()
                    If outline IsNot Nothing Then
                        outline.AddPath(wPath, CBool(BinaryResources.GetInt(1)))
                    End If

                    wPath.Dispose()
                    ' A fresh path is required because the previous one was disposed two lines
                    ' above.
                    wPath = New GraphicsPath
                    ' The vertices are rebuilt from scratch because the first copy's arrays were
                    ' shifted and rotated in place.
                    wx = BinaryResources.GetDouble(17) * (section.D - section.tf)
                    wy = BinaryResources.GetDouble(17) * section.D
                    myX(BinaryResources.GetInt(1)) = -wx
                    myX(BinaryResources.GetInt(0)) = -wx
                    myX(BinaryResources.GetInt(3)) = -wy
                    myX(BinaryResources.GetInt(2)) = -wy
                    myX(BinaryResources.GetInt(15)) = -wx
                    myX(BinaryResources.GetInt(16)) = -wx
                    myX(BinaryResources.GetInt(17)) = wx
                    myX(BinaryResources.GetInt(18)) = wx
                    myX(BinaryResources.GetInt(19)) = wy
                    myX(BinaryResources.GetInt(20)) = wy
                    myX(BinaryResources.GetInt(21)) = wx
                    myX(BinaryResources.GetInt(22)) = wx
                    myX(BinaryResources.GetInt(23)) = myX(BinaryResources.GetInt(1))
                    wx = section.tw / BinaryResources.GetDouble(11)
                    wy = section.bf / BinaryResources.GetDouble(11)
                    myY(BinaryResources.GetInt(1)) = -wx
                    myY(BinaryResources.GetInt(0)) = -wy
                    myY(BinaryResources.GetInt(3)) = -wy
                    myY(BinaryResources.GetInt(2)) = wy
                    myY(BinaryResources.GetInt(15)) = wy
                    myY(BinaryResources.GetInt(16)) = wx
                    myY(BinaryResources.GetInt(17)) = wx
                    myY(BinaryResources.GetInt(18)) = wy
                    myY(BinaryResources.GetInt(19)) = wy
                    myY(BinaryResources.GetInt(20)) = -wy
                    myY(BinaryResources.GetInt(21)) = -wy
                    myY(BinaryResources.GetInt(22)) = -wx
                    myY(BinaryResources.GetInt(23)) = myY(BinaryResources.GetInt(1))
                    ' The second copy is shifted the opposite way, to -ySC, mirroring the first
                    ' copy across the axis.
                    GeometryHelpers.Array_AddVal(myY, -ySC)
                    If rotation <> BinaryResources.GetDouble(8) Then
                        Dim mytheta As Double = rotation * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90)
                        GeometryHelpers.Rotate_CoordinatesMult(myX, myY, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), mytheta)
                    End If
                    w = BinaryResources.GetInt(1)
                    wx = Math.Sqrt(myX(w) ^ BinaryResources.GetDouble(11) + myY(w) ^ BinaryResources.GetDouble(11))
                    myPaperX(w) = myX(w) * scale + centerX
                    myPaperY(w) = -myY(w) * scale + centerY
                    For w = BinaryResources.GetInt(0) To BinaryResources.GetInt(23)
                        myPaperX(w) = myX(w) * scale + centerX
                        myPaperY(w) = -myY(w) * scale + centerY
                        wPath.AddLine(myPaperX(w - BinaryResources.GetInt(0)), myPaperY(w - BinaryResources.GetInt(0)), myPaperX(w), myPaperY(w))
                    Next
                    wPath.AddLine(myPaperX(BinaryResources.GetInt(23)), myPaperY(BinaryResources.GetInt(23)), myPaperX(BinaryResources.GetInt(1)), myPaperY(BinaryResources.GetInt(1)))

                    ' This second copy is added to outline, as the first copy was.
                    gr.FillPath(myBrush, wPath)
                    gr.DrawPath(MyPen, wPath)
                    If outline IsNot Nothing Then
                        outline.AddPath(wPath, CBool(BinaryResources.GetInt(1)))
                    End If
                    wPath.Dispose()
                End If
            ' Here the coordinates are computed directly in paper units, and rotation is ignored,
            ' since a circle is unchanged by it.
            Case 1
                'circular
                Dim myX(BinaryResources.GetInt(0) - 1) As Double
                Dim myY(BinaryResources.GetInt(0) - 1) As Double
                Dim myPaperX(BinaryResources.GetInt(2) - 1) As Single
                Dim myPaperY(BinaryResources.GetInt(2) - 1) As Single
                Dim mcPath As New GraphicsPath
                ' mcx is the inner radius, derived from D - tP, and mcy is the outer radius,
                ' derived from D; both are multiplied by GetDouble(17) and then by scale.
                Dim mcx As Double = BinaryResources.GetDouble(17) * (section.D - section.tP)
                Dim mcy As Double = BinaryResources.GetDouble(17) * section.D
                myX(BinaryResources.GetInt(1)) = centerX - mcx * scale
                myY(BinaryResources.GetInt(1)) = centerY - mcx * scale
                myPaperX(BinaryResources.GetInt(1)) = myX(BinaryResources.GetInt(1))
                myPaperY(BinaryResources.GetInt(1)) = myY(BinaryResources.GetInt(1))
                ' The bounding-box size is the radius times GetDouble(11) times scale, and the
                ' box's top-left corner is the centre minus the scaled radius.
                myPaperX(BinaryResources.GetInt(0)) = mcx * BinaryResources.GetDouble(11) * scale
                myPaperY(BinaryResources.GetInt(0)) = mcy * BinaryResources.GetDouble(11) * scale
                myPaperX(BinaryResources.GetInt(3)) = centerX - mcy * scale
                myPaperY(BinaryResources.GetInt(3)) = centerY - mcy * scale
                ' The outer circle uses myPaperY(GetInt(0)) for both width and height, so it is
                ' always a circle and not an ellipse.
                mcPath.AddEllipse(myPaperX(BinaryResources.GetInt(3)), myPaperY(BinaryResources.GetInt(3)), myPaperY(BinaryResources.GetInt(0)), myPaperY(BinaryResources.GetInt(0)))

                ' The region starts as the outer disc, and excluding the inner path leaves the
                ' ring whose width comes from tP.
                Dim myReg As New Region(mcPath)
                Dim myInnerPath As New GraphicsPath
                myInnerPath.AddEllipse(myPaperX(BinaryResources.GetInt(1)), myPaperY(BinaryResources.GetInt(1)), myPaperX(BinaryResources.GetInt(0)), myPaperX(BinaryResources.GetInt(0)))
                myReg.Exclude(myInnerPath)
                ' The inner disc and the ring are both filled with the hatch brush, so the whole
                ' disc ends up in hatchColor and fillColor is not used for this type.
                gr.FillPath(myHatchBrush, myInnerPath)
                gr.FillRegion(myHatchBrush, myReg)
                ' This recomputes the same inner bounding box as above, since mcx, scale and the
                ' centre have not changed.
                mcx = BinaryResources.GetDouble(17) * (section.D - section.tP)
                myX(BinaryResources.GetInt(1)) = centerX - mcx * scale
                myY(BinaryResources.GetInt(1)) = centerY - mcx * scale
                myPaperX(BinaryResources.GetInt(1)) = myX(BinaryResources.GetInt(1))
                myPaperY(BinaryResources.GetInt(1)) = myY(BinaryResources.GetInt(1))
                myPaperX(BinaryResources.GetInt(0)) = mcx * BinaryResources.GetDouble(11) * scale
                myPaperY(BinaryResources.GetInt(0)) = mcy * BinaryResources.GetDouble(11) * scale
                Dim mtw As Integer = Math.Max(scale * section.tP, BinaryResources.GetDouble(11))
                ' Only the inner circle is stroked with MyPen; the outer edge shows only as the
                ' boundary of the fill.
                gr.DrawEllipse(MyPen, myPaperX(BinaryResources.GetInt(1)), myPaperY(BinaryResources.GetInt(1)), myPaperX(BinaryResources.GetInt(0)), myPaperX(BinaryResources.GetInt(0)))
                If outline IsNot Nothing Then
                    ' outline receives the outer circle, so the whole disc, including the hollow,
                    ' counts as the section's shape.
                    outline.AddPath(mcPath, CBool(BinaryResources.GetInt(1)))
                End If
                myInnerPath.Dispose()
                myReg.Dispose()
                mcPath.Dispose()
            ' Builds a profile on one side of the X axis only. Its X extent uses the same D and D
            ' - tf levels as types 0 and 10, but it has no negative-Y half.
            Case 3
                Dim myX(BinaryResources.GetInt(20) - 1) As Double
                Dim myY(BinaryResources.GetInt(20) - 1) As Double
                Dim myPaperX(BinaryResources.GetInt(20) - 1) As Integer
                Dim myPaperY(BinaryResources.GetInt(20) - 1) As Integer
                Dim w As Integer
                Dim wPath As New GraphicsPath
                Dim wx As Double = BinaryResources.GetDouble(17) * (section.D - section.tf)
                Dim wy As Double = BinaryResources.GetDouble(17) * section.D
                myX(BinaryResources.GetInt(1)) = -wx
                myX(BinaryResources.GetInt(0)) = -wx
                myX(BinaryResources.GetInt(3)) = -wy
                myX(BinaryResources.GetInt(2)) = -wy
                myX(BinaryResources.GetInt(15)) = wy
                myX(BinaryResources.GetInt(16)) = wy
                myX(BinaryResources.GetInt(17)) = wx
                myX(BinaryResources.GetInt(18)) = wx
                myX(BinaryResources.GetInt(19)) = myX(BinaryResources.GetInt(1))
                wx = section.tw / BinaryResources.GetDouble(11)
                wy = section.bf / BinaryResources.GetDouble(11)
                ' myh lifts the profile off the axis by half the spacing in plot-edge mode;
                ' otherwise the profile starts at GetDouble(8).
                Dim myh As Double = mybf / BinaryResources.GetDouble(11)
                If myDrawPlotEdge = False Then myh = BinaryResources.GetDouble(8)
                ' Y runs from myh to myh + bf/GetDouble(11), with an intermediate level at myh +
                ' tw/GetDouble(11).
                myY(BinaryResources.GetInt(1)) = myh
                myY(BinaryResources.GetInt(0)) = myh + wy
                myY(BinaryResources.GetInt(3)) = myY(BinaryResources.GetInt(0))
                myY(BinaryResources.GetInt(2)) = wx + myh
                myY(BinaryResources.GetInt(15)) = myY(BinaryResources.GetInt(2))
                myY(BinaryResources.GetInt(16)) = myY(BinaryResources.GetInt(0))
                myY(BinaryResources.GetInt(17)) = myY(BinaryResources.GetInt(0))
                myY(BinaryResources.GetInt(18)) = myh
                myY(BinaryResources.GetInt(19)) = myh
                If rotation <> BinaryResources.GetDouble(8) Then
                    Dim mytheta As Double = rotation * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90)
                    GeometryHelpers.Rotate_CoordinatesMult(myX, myY, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), mytheta)
                End If
                w = BinaryResources.GetInt(1)
                wx = Math.Sqrt(myX(w) ^ BinaryResources.GetDouble(11) + myY(w) ^ BinaryResources.GetDouble(11))
                myPaperX(w) = myX(w) * scale + centerX
                myPaperY(w) = -myY(w) * scale + centerY
                For w = BinaryResources.GetInt(0) To BinaryResources.GetInt(19)
                    myPaperX(w) = myX(w) * scale + centerX
                    myPaperY(w) = -myY(w) * scale + centerY
                    wPath.AddLine(myPaperX(w - BinaryResources.GetInt(0)), myPaperY(w - BinaryResources.GetInt(0)), myPaperX(w), myPaperY(w))
                Next
                wPath.AddLine(myPaperX(BinaryResources.GetInt(19)), myPaperY(BinaryResources.GetInt(19)), myPaperX(BinaryResources.GetInt(1)), myPaperY(BinaryResources.GetInt(1)))

                gr.FillPath(myBrush, wPath)
                gr.DrawPath(MyPen, wPath)
                If outline IsNot Nothing Then
                    outline.AddPath(wPath, CBool(BinaryResources.GetInt(1)))
                End If
                ' Without plot-edge mode, the method returns after one copy. It must dispose the
                ' pen and both brushes here, because the disposal after End Select is skipped.
                If myDrawPlotEdge = False Then
                    wPath.Dispose()
                    MyPen.Dispose()
                    myBrush.Dispose()
                    myHatchBrush.Dispose()
                    Exit Sub
                End If
                'draw lower w flange
                wx = BinaryResources.GetDouble(17) * (section.D - section.tf)
                wy = BinaryResources.GetDouble(17) * section.D
                myX(BinaryResources.GetInt(1)) = -wx
                myX(BinaryResources.GetInt(0)) = -wx
                myX(BinaryResources.GetInt(3)) = -wy
                myX(BinaryResources.GetInt(2)) = -wy
                myX(BinaryResources.GetInt(15)) = wy
                myX(BinaryResources.GetInt(16)) = wy
                myX(BinaryResources.GetInt(17)) = wx
                myX(BinaryResources.GetInt(18)) = wx
                myX(BinaryResources.GetInt(19)) = myX(BinaryResources.GetInt(1))
                wx = section.tw / BinaryResources.GetDouble(11)
                wy = section.bf / BinaryResources.GetDouble(11)
                myh = mybf / BinaryResources.GetDouble(11)
                If myDrawPlotEdge = False Then myh = BinaryResources.GetDouble(8)
                ' The negated Y values place this copy below the axis by the same myh gap.
                myY(BinaryResources.GetInt(1)) = -myh
                myY(BinaryResources.GetInt(0)) = -myh - wy
                myY(BinaryResources.GetInt(3)) = myY(BinaryResources.GetInt(0))
                myY(BinaryResources.GetInt(2)) = -wx - myh
                myY(BinaryResources.GetInt(15)) = myY(BinaryResources.GetInt(2))
                myY(BinaryResources.GetInt(16)) = myY(BinaryResources.GetInt(0))
                myY(BinaryResources.GetInt(17)) = myY(BinaryResources.GetInt(0))
                myY(BinaryResources.GetInt(18)) = -myh
                myY(BinaryResources.GetInt(19)) = -myh
                If rotation <> BinaryResources.GetDouble(8) Then
                    Dim mytheta As Double = rotation * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90)
                    GeometryHelpers.Rotate_CoordinatesMult(myX, myY, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), mytheta)
                End If
                ' Reset empties the path so that the lower copy is drawn and added as a separate
                ' figure; outline already holds the upper copy.
                wPath.Reset()
                w = BinaryResources.GetInt(1)
                wx = Math.Sqrt(myX(w) ^ BinaryResources.GetDouble(11) + myY(w) ^ BinaryResources.GetDouble(11))
                myPaperX(w) = myX(w) * scale + centerX
                myPaperY(w) = -myY(w) * scale + centerY
                For w = BinaryResources.GetInt(0) To BinaryResources.GetInt(19)
                    myPaperX(w) = myX(w) * scale + centerX
                    myPaperY(w) = -myY(w) * scale + centerY
                    wPath.AddLine(myPaperX(w - BinaryResources.GetInt(0)), myPaperY(w - BinaryResources.GetInt(0)), myPaperX(w), myPaperY(w))
                Next
                wPath.AddLine(myPaperX(BinaryResources.GetInt(19)), myPaperY(BinaryResources.GetInt(19)), myPaperX(BinaryResources.GetInt(1)), myPaperY(BinaryResources.GetInt(1)))
                gr.FillPath(myBrush, wPath)
                gr.DrawPath(MyPen, wPath)
                If outline IsNot Nothing Then
                    outline.AddPath(wPath, CBool(BinaryResources.GetInt(1)))
                End If
                wPath.Dispose()
            ' Draws a hollow rectangle: an outer rectangle with half-sizes from D and bf, minus an
            ' inner rectangle.
            Case 2
                'tube
                Dim myX(BinaryResources.GetInt(15) - 1) As Double
                Dim myY(BinaryResources.GetInt(15) - 1) As Double
                Dim myPaperX(BinaryResources.GetInt(15) - 1) As Integer
                Dim myPaperY(BinaryResources.GetInt(15) - 1) As Integer
                Dim wPath As New GraphicsPath
                ' The outer half-depth and half-width are D and bf multiplied by GetDouble(17).
                Dim wx As Double = BinaryResources.GetDouble(17) * section.D
                Dim wy As Double = BinaryResources.GetDouble(17) * section.bf
                myX(BinaryResources.GetInt(1)) = -wx
                myX(BinaryResources.GetInt(0)) = -wx
                myX(BinaryResources.GetInt(3)) = wx
                myX(BinaryResources.GetInt(2)) = wx
                myY(BinaryResources.GetInt(1)) = wy
                myY(BinaryResources.GetInt(0)) = -wy
                myY(BinaryResources.GetInt(3)) = -wy
                myY(BinaryResources.GetInt(2)) = wy
                If rotation <> BinaryResources.GetDouble(8) Then
                    Dim mytheta As Double = rotation * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90)
                    GeometryHelpers.Rotate_CoordinatesMult(myX, myY, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), mytheta)
                End If
                Dim w As Integer = BinaryResources.GetInt(1)
                wx = Math.Sqrt(myX(w) ^ BinaryResources.GetDouble(11) + myY(w) ^ BinaryResources.GetDouble(11))
                myPaperX(w) = myX(w) * scale + centerX
                myPaperY(w) = -myY(w) * scale + centerY
                ' GetUpperBound(dimension) gives the last vertex index, so the loop and the
                ' closing segment adapt to the array size.
                Dim pUB As Integer = myPaperX.GetUpperBound(BinaryResources.GetInt(1))
                For w = BinaryResources.GetInt(0) To pUB
                    myPaperX(w) = myX(w) * scale + centerX
                    myPaperY(w) = -myY(w) * scale + centerY
                    wPath.AddLine(myPaperX(w - BinaryResources.GetInt(0)), myPaperY(w - BinaryResources.GetInt(0)), myPaperX(w), myPaperY(w))
                Next
                wPath.AddLine(myPaperX(pUB), myPaperY(pUB), myPaperX(BinaryResources.GetInt(1)), myPaperY(BinaryResources.GetInt(1)))
                ' The region starts as the whole outer rectangle, before the inner one is
                ' excluded.
                Dim myReg As New Region(wPath)
                Dim myPath As New GraphicsPath
                ' tf and tw are subtracted directly from the half-sizes, so they act as wall
                ' thicknesses on each side. For example, a half-depth of 5 with tf = 0.5 gives an
                ' inner half-depth of 4.5.
                wx = BinaryResources.GetDouble(17) * section.D - section.tf
                wy = BinaryResources.GetDouble(17) * section.bf - section.tw
                myX(BinaryResources.GetInt(1)) = -wx
                myX(BinaryResources.GetInt(0)) = -wx
                myX(BinaryResources.GetInt(3)) = wx
                myX(BinaryResources.GetInt(2)) = wx
                myY(BinaryResources.GetInt(1)) = wy
                myY(BinaryResources.GetInt(0)) = -wy
                myY(BinaryResources.GetInt(3)) = -wy
                myY(BinaryResources.GetInt(2)) = wy
                If rotation <> BinaryResources.GetDouble(8) Then
                    Dim mytheta As Double = rotation * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90)
                    GeometryHelpers.Rotate_CoordinatesMult(myX, myY, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), mytheta)
                End If
                w = BinaryResources.GetInt(1)
                wx = Math.Sqrt(myX(w) ^ BinaryResources.GetDouble(11) + myY(w) ^ BinaryResources.GetDouble(11))
                myPaperX(w) = myX(w) * scale + centerX
                myPaperY(w) = -myY(w) * scale + centerY
                pUB = myPaperX.GetUpperBound(BinaryResources.GetInt(1))
                For w = BinaryResources.GetInt(0) To pUB
                    myPaperX(w) = myX(w) * scale + centerX
                    myPaperY(w) = -myY(w) * scale + centerY
                    myPath.AddLine(myPaperX(w - BinaryResources.GetInt(0)), myPaperY(w - BinaryResources.GetInt(0)), myPaperX(w), myPaperY(w))
                Next
                myPath.AddLine(myPaperX(pUB), myPaperY(pUB), myPaperX(BinaryResources.GetInt(1)), myPaperY(BinaryResources.GetInt(1)))
                ' Excluding the inner rectangle leaves only the wall, which is filled with
                ' fillColor.
                myReg.Exclude(myPath)
                gr.FillRegion(myBrush, myReg)
                ' Both rectangles are stroked with Pens.Black, which ignores lineColor and dashed.
                gr.DrawPath(System.Drawing.Pens.Black, wPath)
                gr.DrawPath(System.Drawing.Pens.Black, myPath)
                ' Only the outer rectangle goes to outline, so the hollow counts as part of the
                ' shape.
                If outline IsNot Nothing Then
                    outline.AddPath(wPath, CBool(BinaryResources.GetInt(1)))
                End If
                myReg.Dispose()
                myPath.Dispose()
                wPath.Dispose()
            ' These types draw nothing and leave outline unchanged.
            Case 4, 5, 7, 8, 9

            ' Draws a solid rectangle with the same half-sizes as the outer tube rectangle, filled
            ' with fillColor and stroked in black.
            Case 6
                Dim myX(BinaryResources.GetInt(15) - 1) As Double
                Dim myY(BinaryResources.GetInt(15) - 1) As Double
                Dim myPaperX(BinaryResources.GetInt(15) - 1) As Integer
                Dim myPaperY(BinaryResources.GetInt(15) - 1) As Integer
                Dim wPath As New GraphicsPath
                Dim wx As Double = BinaryResources.GetDouble(17) * section.D
                Dim wy As Double = BinaryResources.GetDouble(17) * section.bf
                myX(BinaryResources.GetInt(1)) = -wx
                myX(BinaryResources.GetInt(0)) = -wx
                myX(BinaryResources.GetInt(3)) = wx
                myX(BinaryResources.GetInt(2)) = wx
                myY(BinaryResources.GetInt(1)) = wy
                myY(BinaryResources.GetInt(0)) = -wy
                myY(BinaryResources.GetInt(3)) = -wy
                myY(BinaryResources.GetInt(2)) = wy
                If rotation <> BinaryResources.GetDouble(8) Then
                    Dim mytheta As Double = rotation * BinaryResources.GetDouble(Ten) / BinaryResources.GetDouble(90)
                    GeometryHelpers.Rotate_CoordinatesMult(myX, myY, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), mytheta)
                End If
                Dim w As Integer = BinaryResources.GetInt(1)
                wx = Math.Sqrt(myX(w) ^ BinaryResources.GetDouble(11) + myY(w) ^ BinaryResources.GetDouble(11))
                myPaperX(w) = myX(w) * scale + centerX
                myPaperY(w) = -myY(w) * scale + centerY
                Dim pUB As Integer = myPaperX.GetUpperBound(BinaryResources.GetInt(1))
                For w = BinaryResources.GetInt(0) To pUB
                    myPaperX(w) = myX(w) * scale + centerX
                    myPaperY(w) = -myY(w) * scale + centerY
                    wPath.AddLine(myPaperX(w - BinaryResources.GetInt(0)), myPaperY(w - BinaryResources.GetInt(0)), myPaperX(w), myPaperY(w))
                Next
                wPath.AddLine(myPaperX(pUB), myPaperY(pUB), myPaperX(BinaryResources.GetInt(1)), myPaperY(BinaryResources.GetInt(1)))

                gr.FillPath(myBrush, wPath)
                gr.DrawPath(System.Drawing.Pens.Black, wPath)
                If outline IsNot Nothing Then
                    outline.AddPath(wPath, CBool(BinaryResources.GetInt(1)))
                End If
                wPath.Dispose()
        End Select
        ' The pen and brushes are disposed here for every path except the early exit in type 3.
        ' Pens.Black is a shared system pen and is not disposed.
        MyPen.Dispose()
        myBrush.Dispose()
        myHatchBrush.Dispose()

    End Sub

End Module
