Partial Public Class graphics2dLORNETIA

    ' Fills the segment of a circle (diameter, centre xcenter/ycenter) cut off by the chord between
    ' the angles startAngle and endAngle (radians, counter-clockwise from +x, y up), and outlines it.
    Sub drawFillArc(pen, brush, diameter, startAngle, endAngle, scale, xcenter, ycenter)
        Dim r As Single = scale * diameter / 2
        If r <= 0 Then Exit Sub
        Dim cx As Single = _originX + scale * xcenter
        Dim cy As Single = _originY - scale * ycenter
        Dim startDeg As Single = -endAngle * 180 / Math.PI
        Dim sweepDeg As Single = (endAngle - startAngle) * 180 / Math.PI
        Using path As New System.Drawing.Drawing2D.GraphicsPath()
            path.AddArc(cx - r, cy - r, 2 * r, 2 * r, startDeg, sweepDeg)
            path.CloseFigure()
            _bufferedGraphics.Graphics.FillPath(brush, path)
            _bufferedGraphics.Graphics.DrawPath(pen, path)
        End Using
    End Sub

End Class
