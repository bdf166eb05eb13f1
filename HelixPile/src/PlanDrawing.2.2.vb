' Draws basement walls and a stacked bar legend onto a GDI+ Graphics surface in plan view. Wall
' perimeters are mapped from model coordinates to pixels using the GraphSettings extents and
' scale, offset by X0/Y0. Each drawn outline is also copied onto the wall's Detector path. The
' legend stacks colored bars downward and places a label at each bar's lower edge.
Partial Friend Module PlanDrawing
    Partial Public Class PlanRenderer


        ''' <summary>
        ''' Walls are drawn in list order, so later walls paint over earlier ones where they
        ''' overlap.
        ''' </summary>
        Public Shared Sub DrawBasementWallsPlan(ByRef BSMWalls As List(Of BasementWallModule.BasementWall),
                                           ByRef g As Graphics,
                                           ByRef stage As Integer,
                                           ByRef d30 As GraphDrawing2.GraphSettings,
                                           ByRef X0 As Integer,
                                           ByRef Y0 As Integer,
                                           ByVal INBACKGROUND As Boolean)
            If INBACKGROUND Then
                For Each bsmwall In BSMWalls
                    DrawBasementWallPlan(bsmwall, g, stage, d30, X0, Y0)
                Next
            Else
                For Each bsmwall In BSMWalls
                    DrawBasementWallPlan(bsmwall, g, stage, d30, X0, Y0)
                Next
            End If

        End Sub

        Public Shared Sub DrawBasementWallPlan(ByRef BSMWall As BasementWallModule.BasementWall,
                                              ByRef g As Graphics,
                                              ByRef stage As Integer,
                                              ByRef d30 As GraphDrawing2.GraphSettings,
                                              ByRef X0 As Integer,
                                              ByRef Y0 As Integer)
            ' An empty perimeter draws nothing and leaves the Detector path from the previous draw
            ' untouched.
            If BSMWall.Perimeter.Count <= 0 Then Return

            Dim pth As New Drawing2D.GraphicsPath
            Dim cc As New List(Of Point)

            For i As Integer = 0 To BSMWall.Perimeter.Count - 1 Step 1
                ' Pixel x = X0 + (x - Xmin)*XScale and y = Y0 + (Ymax - y)*XScale; e.g. Xmin 0,
                ' XScale 2, X0 10, x 5 gives 20, and Ymax 10, y 4, Y0 10 gives 22. XScale is used
                ' on both axes, so the plan keeps its aspect ratio, and Y is flipped so larger
                ' model Y appears higher.
                cc.Add(New Point(X0 + (BSMWall.Perimeter(i).X - d30.Xmin) * d30.XScale, Y0 + (d30.Ymax - BSMWall.Perimeter(i).Y) * d30.XScale))
            Next

            pth.AddLines(cc.ToArray)
            ' Closing joins the last perimeter point back to the first, so the fill and outline
            ' form a closed shape.
            pth.CloseAllFigures()

            ' A new path each call keeps the Detector outline in step with the current scale and
            ' offset instead of accumulating old figures.
            BSMWall.Detector.Path = New Drawing2D.GraphicsPath
            BSMWall.Detector.Path.AddPath(pth, False)


            Dim Pn22 As New Pen(Brushes.DarkGray) With {.DashStyle = Drawing2D.DashStyle.Dash}
            ' Fill happens only when the wall is active at this stage, but the dashed outline is
            ' always drawn, so inactive walls stay visible.
            If BSMWall.IsActive(stage) Then
                g.FillPath(Brushes.DarkSlateGray, pth)
            End If
            g.DrawPath(Pn22, pth)


        End Sub
        ''' <summary>
        ''' heights and DiscriptionList need at least COLORS.Count entries, since they are indexed
        ''' by the same loop counter.
        ''' </summary>
        Public Shared Sub DrawBarLimitLegend(ByRef g As Graphics,
           ByRef COLORS As List(Of Color),
           ByRef heights As List(Of Integer),
           ByRef X As Integer,
           ByRef Y As Integer,
           ByRef WidthOfLine As Integer,
           ByRef TitleText As String,
           ByRef DiscriptionList As List(Of String),
           ByRef CostAtTheBottom As String)

            ' Bars start 26 px below the title, which is drawn at (X, Y) last.
            Dim yy As Integer = Y + 26
            Dim pos As Integer

            If CostAtTheBottom <> "" Then
                Dim x002 As Integer = X + WidthOfLine + 18
                g.DrawString(CostAtTheBottom, UnitConversions.LabelFont, Brushes.Black, x002, yy - 5)
            End If

            For i As Integer = 0 To COLORS.Count - 1 Step 1
                ' e.g. Y 100 with heights 30 and 20 gives bars 126–156 and 156–176, with ticks at
                ' 156 and 176.
                pos = yy + heights(i)
                Dim B1 As New SolidBrush(COLORS(i))
                g.FillRectangle(B1, X, yy, WidthOfLine, heights(i))
                g.DrawRectangle(Pens.Black, X, yy, WidthOfLine, heights(i))
                g.DrawLine(Pens.Black, X + WidthOfLine, pos, X + WidthOfLine + 5, pos)
                ' The -5 shift raises the label so it sits around the tick at the bar's lower
                ' edge.
                g.DrawString(DiscriptionList(i), UnitConversions.LabelFont, Brushes.Black, X + WidthOfLine + 18, pos - 5)
                yy = pos
            Next
            g.DrawString(TitleText, UnitConversions.LabelFont, Brushes.Black, X, Y)

        End Sub
    End Class
End Module
