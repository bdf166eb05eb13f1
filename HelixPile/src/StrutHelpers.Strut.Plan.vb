Partial Module StrutHelpers

    Partial Public Class Strut

        ''' <summary>
        ''' Draws the strut's reaction of the stage in plan: a line between its ends as wide as the
        ''' larger end force times LoadFactor (pixels per force unit), and the force at its middle.
        ''' </summary>
        Public Sub DrawPlan_Reactions(ByVal Stage As Integer, ByRef g As Graphics, ByRef Graph As GraphDrawing2.GraphSettings,
                                      ByRef Nodes As List(Of NodeTools.Node), ByRef Walers As List(Of WalerAnalysis.Waler),
                                      ByVal LoadFactor As Double, ByVal X0 As Integer, ByVal Y0 As Integer,
                                      ByRef Perimeters As List(Of WallModel.WallPerimeter), ByRef Project As CountryLookup.ProjectModel)
            ' There is nothing to draw without a support that holds start forces.
            If MySupport Is Nothing OrElse MySupport.FxST Is Nothing OrElse MySupport.FxST.Length = 0 Then Exit Sub
            Dim pStart As New NodeTools.Node(False)
            Dim pEnd As New NodeTools.Node(False)
            ' Stored PlanNodes are used when there are two of them. Otherwise the ends are
            ' recomputed with both skews at zero.
            If PlanNodes.Count >= 2 Then
                pStart = PlanNodes(0)
                pEnd = PlanNodes(1)
            Else
                Dim dirStart, dirEnd As Double
                SetStartAndEndNodes(pStart, pEnd, Nodes, dirStart, dirEnd, Perimeters, Walers, False, Project)
            End If
            ' Clamps the stage into FxST. For example, stage 7 with an upper bound of 4 reads
            ' entry 4, and a negative stage reads entry 0.
            Dim i As Integer = Math.Max(0, Math.Min(Stage, MySupport.FxST.GetUpperBound(0)))
            Dim f As Double = MySupport.FxST(i)
            ' The end force replaces the start force only when it is larger in magnitude, and it
            ' keeps its own sign.
            If MySupport.FxEND IsNot Nothing AndAlso i <= MySupport.FxEND.GetUpperBound(0) AndAlso Math.Abs(MySupport.FxEND(i)) > Math.Abs(f) Then f = MySupport.FxEND(i)
            Dim p1 As PointF = AnchorModule2.Anchor.PlanPixel(pStart.X, pStart.Y, Graph, X0, Y0)
            Dim p2 As PointF = AnchorModule2.Anchor.PlanPixel(pEnd.X, pEnd.Y, Graph, X0, Y0)
            ' An alpha of 128 makes the band half transparent, and its width never drops below one
            ' pixel.
            Using reactionPen As New Pen(Color.FromArgb(128, Color.Red), CSng(Math.Max(1.0, Math.Abs(f) * LoadFactor)))
                g.DrawLine(reactionPen, p1, p2)
            End Using
            ' The label shows the chosen force, rounded to one decimal, at the line's midpoint.
            g.DrawString(CStr(Math.Round(f, 1)), UnitConversions.ValueFont, Brushes.DarkRed, (p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2)
        End Sub

    End Class

End Module
