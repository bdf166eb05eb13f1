Partial Module PlanDrawing

    Partial Public Class PlanRenderer

        ''' <summary>
        ''' Plan drawing of the lagging between two soldier piles: a panel of length L and thickness T
        ''' (model units) centred on (X, Y), running along the wall at Angle (degrees), placed on the
        ''' plot as the wall's plan places its piles (PlotLeft + XScale (x - Xmin), PlotTop + YScale
        ''' (Ymax - y)).
        ''' </summary>
        Public Class PlanDrawer

            Public Shared Sub DrawPlan_TimberLagging(ByRef g As Graphics, ByRef mapper As GraphDrawing2.GraphSettings, ByVal T As Double, ByVal X As Double, ByVal Y As Double, ByVal L As Double, ByVal Angle As Double, ByVal PlotLeft As Double, ByVal PlotTop As Double, ByVal LineColor As Color, ByVal PlotScale As Double, ByVal FillColor As Color)
                DrawPanel(g, mapper, T, X, Y, L, Angle, PlotLeft, PlotTop, LineColor, FillColor, 0)
            End Sub

            ' Concrete lagging may be arched: ArchAngle (degrees, the lagging's Depth as the lagging
            ' design reads it) is the central angle of the arch over the clear span; 0 is flat.
            Public Shared Sub DrawPlan_ConcreteLagging(ByRef g As Graphics, ByRef mapper As GraphDrawing2.GraphSettings, ByVal T As Double, ByVal X As Double, ByVal Y As Double, ByVal L As Double, ByVal Angle As Double, ByVal PlotLeft As Double, ByVal PlotTop As Double, ByVal LineColor As Color, ByVal PlotScale As Double, ByVal ArchAngle As Double)
                DrawPanel(g, mapper, T, X, Y, L, Angle, PlotLeft, PlotTop, LineColor, Color.LightGray, ArchAngle)
            End Sub

            Private Shared Sub DrawPanel(ByRef g As Graphics, ByRef mapper As GraphDrawing2.GraphSettings, ByVal T As Double, ByVal X As Double, ByVal Y As Double, ByVal L As Double, ByVal Angle As Double, ByVal PlotLeft As Double, ByVal PlotTop As Double, ByVal LineColor As Color, ByVal FillColor As Color, ByVal ArchAngle As Double)
                If g Is Nothing OrElse L <= 0 Then Exit Sub
                Dim a As Double = Angle * Math.PI / 180
                Dim ux As Double = Math.Cos(a), uy As Double = Math.Sin(a)
                Dim nx As Double = -uy, ny As Double = ux
                ' offset of the panel's face from the chord at each station (a circular arch when ArchAngle <> 0)
                Const nSeg As Integer = 8
                Dim rise(nSeg) As Double
                Dim half As Double = Math.Abs(ArchAngle) * Math.PI / 360
                If half > 0.000001 Then
                    Dim R As Double = L / (2 * Math.Sin(half))
                    For k As Integer = 0 To nSeg
                        Dim s As Double = (k / nSeg - 0.5) * L
                        rise(k) = Math.Sign(ArchAngle) * (Math.Sqrt(Math.Max(0, R * R - s * s)) - R * Math.Cos(half))
                    Next
                End If
                Dim pts(2 * nSeg + 1) As PointF
                For k As Integer = 0 To nSeg
                    Dim s As Double = (k / nSeg - 0.5) * L
                    pts(k) = ToPlot(mapper, PlotLeft, PlotTop, X + s * ux + (rise(k) + 0.5 * T) * nx, Y + s * uy + (rise(k) + 0.5 * T) * ny)
                    Dim j As Integer = nSeg - k
                    Dim sj As Double = (j / nSeg - 0.5) * L
                    pts(nSeg + 1 + k) = ToPlot(mapper, PlotLeft, PlotTop, X + sj * ux + (rise(j) - 0.5 * T) * nx, Y + sj * uy + (rise(j) - 0.5 * T) * ny)
                Next
                Using b As New SolidBrush(FillColor), p As New Pen(LineColor)
                    g.FillPolygon(b, pts)
                    g.DrawPolygon(p, pts)
                End Using
            End Sub

            Private Shared Function ToPlot(ByRef mapper As GraphDrawing2.GraphSettings, ByVal PlotLeft As Double, ByVal PlotTop As Double, ByVal x As Double, ByVal y As Double) As PointF
                Return New PointF(CSng(PlotLeft + mapper.XScale * (x - mapper.Xmin)), CSng(PlotTop + mapper.YScale * (mapper.Ymax - y)))
            End Function
        End Class
    End Class
End Module
