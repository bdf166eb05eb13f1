Partial Module AnchorModule2

    Partial Public Class Anchor

#Region "Plan drawing"
        ''' <summary>Pixel of a plan point (x to the right, y up), as the other plan drawings place theirs.</summary>
        Friend Shared Function PlanPixel(ByVal X As Double, ByVal Y As Double, ByRef Graph As GraphDrawing2.GraphSettings, ByVal X0 As Integer, ByVal Y0 As Integer) As PointF
            Return New PointF(CSng(X0 + (X - Graph.Xmin) * Graph.XScale), CSng(Y0 + (Graph.Ymax - Y) * Graph.YScale))
        End Function

        ''' <summary>Spacing of the anchors repeated along the start waler: that of the waler's support in its design section (0 when none).</summary>
        Private Function RepeatSpacing(ByRef DesignSections() As SummaryTableBuilder.DesignSection, ByRef Walers As List(Of WalerAnalysis.Waler), ByRef Perimeters As List(Of WallModel.WallPerimeter)) As Double
            Try
                Dim w As WalerAnalysis.Waler = Walers(WS_Index1)
                Return DesignSections(Perimeters(w.WP_Index).DS_Index).Supports2(w.SP_Index).Spacing
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>Unit plan vector of the start waler, from its start node to its end node.</summary>
        Private Function WalerDirection(ByRef Walers As List(Of WalerAnalysis.Waler), ByRef Nodes As List(Of NodeTools.Node), ByRef dx As Double, ByRef dy As Double) As Boolean
            dx = 0 : dy = 0
            Try
                Dim n1 As NodeTools.Node = Nodes(Walers(WS_Index1).StartNodeId())
                Dim n2 As NodeTools.Node = Nodes(Walers(WS_Index1).EndNodeId())
                Dim l As Double = Math.Sqrt((n2.X - n1.X) ^ 2 + (n2.Y - n1.Y) ^ 2)
                If l <= 0 Then Return False
                dx = (n2.X - n1.X) / l : dy = (n2.Y - n1.Y) / l
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>The anchor in plan from a head point: the free length thin, the fixed length (the last Lfix of it) thick.</summary>
        Private Sub DrawPlanLine(ByRef g As Graphics, ByVal HeadX As Double, ByVal HeadY As Double, ByRef Graph As GraphDrawing2.GraphSettings, ByVal X0 As Integer, ByVal Y0 As Integer, ByVal LineColor As Color)
            Dim ex As Double = HeadX + X_END.X - X_START.X
            Dim ey As Double = HeadY + X_END.Y - X_START.Y
            Dim total As Double = Lfree + Lfix
            Dim t As Double = If(total > 0, Lfree / total, 0.5)
            Dim p1 As PointF = PlanPixel(HeadX, HeadY, Graph, X0, Y0)
            Dim pm As PointF = PlanPixel(HeadX + (ex - HeadX) * t, HeadY + (ey - HeadY) * t, Graph, X0, Y0)
            Dim p2 As PointF = PlanPixel(ex, ey, Graph, X0, Y0)
            Using freePen As New Pen(LineColor, 1), fixPen As New Pen(LineColor, 4)
                g.DrawLine(freePen, p1, pm)
                g.DrawLine(fixPen, pm, p2)
            End Using
        End Sub

        ''' <summary>
        ''' Draws the anchor in plan, repeated Repeat spacings along its start waler; red when the
        ''' anchor's flag in Selected (by its index in the project) is set.
        ''' </summary>
        Public Sub DrawPlan(ByRef g As Graphics, ByRef Tiebacks() As Calculations.Tieback, ByRef DesignSections() As SummaryTableBuilder.DesignSection,
                            ByRef Nodes As List(Of NodeTools.Node), ByVal Repeat As Integer, ByRef Walers As List(Of WalerAnalysis.Waler),
                            ByVal Stage As Integer, ByVal X0 As Integer, ByVal Y0 As Integer, ByRef Graph As GraphDrawing2.GraphSettings,
                            ByRef Info As ProjectInfoHelper.ProjectInfo2, ByVal ActiveStage As Integer, ByRef Selected() As Boolean,
                            ByRef Perimeters As List(Of WallModel.WallPerimeter), ByRef Project As CountryLookup.ProjectModel)
            Dim hx As Double = X_START.X, hy As Double = X_START.Y
            If Repeat > 0 Then
                Dim dx, dy As Double
                If WalerDirection(Walers, Nodes, dx, dy) Then
                    Dim s As Double = Repeat * RepeatSpacing(DesignSections, Walers, Perimeters)
                    hx += dx * s : hy += dy * s
                End If
            End If
            Dim lineColor As Color = Color.DarkGreen
            Dim index As Integer = If(Project Is Nothing, -1, Project.Anchors.IndexOf(Me))
            If Selected IsNot Nothing AndAlso index >= 0 AndAlso index <= Selected.GetUpperBound(0) AndAlso Selected(index) Then lineColor = Color.Red
            DrawPlanLine(g, hx, hy, Graph, X0, Y0, lineColor)
        End Sub

        ''' <summary>Draws the Repeat-th anchor along the wall segment from C0 to C1, the first at StartOffset from C0.</summary>
        Public Sub DrawPlan_Single(ByRef g As Graphics, ByRef Tiebacks() As Calculations.Tieback, ByRef DesignSections() As SummaryTableBuilder.DesignSection,
                                   ByRef C0 As NodeTools.Node, ByRef C1 As NodeTools.Node, ByVal Repeat As Integer, ByRef Walers As List(Of WalerAnalysis.Waler),
                                   ByVal Stage As Integer, ByVal X0 As Integer, ByVal Y0 As Integer, ByRef Graph As GraphDrawing2.GraphSettings,
                                   ByRef Info As ProjectInfoHelper.ProjectInfo2, ByRef Project As CountryLookup.ProjectModel)
            Dim l As Double = Math.Sqrt((C1.X - C0.X) ^ 2 + (C1.Y - C0.Y) ^ 2)
            If l <= 0 Then Exit Sub
            Dim s As Double = StartOffset + Repeat * RepeatSpacing(DesignSections, Walers, Project.WallPerimeters)
            DrawPlanLine(g, C0.X + (C1.X - C0.X) / l * s, C0.Y + (C1.Y - C0.Y) / l * s, Graph, X0, Y0, Color.DarkGreen)
        End Sub

        ''' <summary>
        ''' Draws the anchor's reaction of the stage in plan: a line along the anchor as wide as the
        ''' force times WidthFactor (pixels per force unit), and the force at the head.
        ''' </summary>
        Public Sub Draw_Reaction(ByRef g As Graphics, ByRef DesignSections() As SummaryTableBuilder.DesignSection, ByRef Nodes As List(Of NodeTools.Node),
                                 ByVal Repeat As Integer, ByRef Walers As List(Of WalerAnalysis.Waler), ByVal Stage As Integer,
                                 ByVal X0 As Integer, ByVal Y0 As Integer, ByRef Graph As GraphDrawing2.GraphSettings, ByRef Info As ProjectInfoHelper.ProjectInfo2,
                                 ByVal WidthFactor As Double, ByRef Perimeters As List(Of WallModel.WallPerimeter), ByRef Project As CountryLookup.ProjectModel)
            Dim f As Double = MySupport.FxST(Stage)
            Dim p1 As PointF = PlanPixel(X_START.X, X_START.Y, Graph, X0, Y0)
            Dim p2 As PointF = PlanPixel(X_END.X, X_END.Y, Graph, X0, Y0)
            Using reactionPen As New Pen(Color.FromArgb(128, Color.Blue), CSng(Math.Max(1.0, Math.Abs(f) * WidthFactor)))
                g.DrawLine(reactionPen, p1, p2)
            End Using
            g.DrawString(CStr(Math.Round(f, 1)), UnitConversions.ValueFont, Brushes.Blue, p1)
        End Sub
#End Region

    End Class

End Module
