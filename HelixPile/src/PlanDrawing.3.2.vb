Partial Friend Module PlanDrawing
    Partial Public Class PlanRenderer
#Region "Plan Draw Top Tab & 3D Menu"
        ''' <summary>
        ''' With no INDEXES, each group in M1.Excavations is drawn only if IsWithinViewLimits
        ''' passes. A given list is drawn as it stands, in list order and without that check, so
        ''' each index must be valid for M1.Excavations and a duplicate index draws its group twice.
        ''' </summary>
        Public Shared Sub DrawSupportElementGroups(ByRef g As Graphics, ByRef M1 As CountryLookup.ProjectModel, ByRef stage As Integer, ByRef d30 As GraphDrawing2.GraphSettings, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef DrawProfile() As Boolean, Optional ByVal INDEXES As List(Of Integer) = Nothing)
            If INDEXES Is Nothing Then
                For Each grp In M1.Excavations
                    If grp.IsWithinViewLimits(d30) Then
                        DrawSupportElementGroup(g, grp, M1, stage, d30, X0, Y0, DrawProfile)
                    End If
                Next
            Else
                For Each indx In INDEXES
                    DrawSupportElementGroup(g, M1.Excavations(indx), M1, stage, d30, X0, Y0, DrawProfile)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Items are drawn in list order, so a later item paints over an earlier one where they
        ''' overlap.
        ''' </summary>
        Public Shared Sub DrawSupportElementGroup(ByRef g As Graphics, ByRef msp As SupportGroupUtils.SupportGroup, ByRef M1 As CountryLookup.ProjectModel, ByRef stage As Integer, ByRef d30 As GraphDrawing2.GraphSettings, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef DrawProfile() As Boolean)
            For Each ele In msp.Items
                DrawSupportElementPlan(g, ele, M1, stage, d30, X0, Y0, DrawProfile)
            Next
        End Sub
        Public Shared Sub DrawSupportElementPlan(ByRef g As Graphics, ByRef sp As SupportElements.SupportElement, ByRef M1 As CountryLookup.ProjectModel, ByRef stage As Integer, ByRef d30 As GraphDrawing2.GraphSettings, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef DrawProfile() As Boolean)
            ' Type selects the symbol: 0 draws tieback lines, 4 lets the element's footing draw
            ' itself at its X and Y, and 1 to 3 draw a steel beam section. Any other type draws
            ' nothing.
            Select Case sp.Type
                Case 0
                    DrawSupportElementPlanTiebackType(sp, g, X0, Y0, d30, M1.GeneralInfo, stage, DrawProfile, M1)
                Case 4
                    sp.Footing.Draw(g, d30, stage, X0, Y0, M1.GeneralInfo, sp.Footing.Element.X(), CDbl(sp.Footing.Element.Y()), 0)
                Case 1, 2, 3

                    ' The section data comes from M1.Corners at the support's Index, so that index
                    ' must be valid there.
                    Dim UY5 As StrutFunctions.StrutSection = M1.Corners(sp.MySupport.Index)

                    Dim bo As Double = sp.PlaneAngle
                    ' The section is scaled by the X zoom times the project span.
                    Dim sf72 As Double = d30.XScale * M1.GeneralInfo.Span
                    Dim Enable_PILE_SECTION_PROFILE As Boolean = True
                    ' An inactive element is still drawn. Only the profile flag passed to the
                    ' section drawing is turned off.
                    If Not sp.IsActive(stage) Then
                        Enable_PILE_SECTION_PROFILE = False
                    End If
                    ' Plan to screen: X counts from Xmin and Y counts down from Ymax, with no axis
                    ' reversal, unlike the tieback drawing. For example, X0 100, Xmin 0, XScale 10
                    ' and StartX 2.5 give 125.
                    Dim domainX As Integer = X0 + (sp.StartX() - d30.Xmin) * d30.XScale
                    Dim domainY As Integer = Y0 + (d30.Ymax - sp.StartY()) * d30.YScale

                    ' The element's detection path is cleared and then passed as the last argument
                    ' of the section drawing, so nothing from an earlier draw stays in it.
                    Dim LocalFootingGraphicsPath As Drawing2D.GraphicsPath = sp.MyDetect().Path
                    LocalFootingGraphicsPath.Reset()
                    Dim dsf17 As Double = 0

                    SteelBeamXml.Draw_SteelBeamSection(UY5.BeamData, bo, g, sf72, domainX, domainY, Color.Crimson, Color.Empty, True, dsf17, Enable_PILE_SECTION_PROFILE, Color.Black, LocalFootingGraphicsPath)

            End Select
        End Sub

        Public Shared Sub DrawSupportElementPlanTiebackType(ByRef sp As SupportElements.SupportElement, ByRef g As Graphics, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef d30 As GraphDrawing2.GraphSettings, ByVal XU As ProjectInfoHelper.ProjectInfo2, ByRef stage As Integer, ByRef DrawProfile() As Boolean, ByRef M1 As CountryLookup.ProjectModel)
            Dim Pn12 As New Pen(Color.DimGray)
            Dim VX12 As Double = d30.XScale
            Dim VY12 As Double = d30.YScale
            Dim Xdir As Integer
            Dim Xstartpoint As Double
            ' A reversed X axis measures from Xmax with direction -1, and DrawCurve does the same
            ' for Y from Ymax. Otherwise Y counts up from Ymin.
            If d30.ReverseXAxis = False Then
                Xdir = 1 : Xstartpoint = d30.Xmin
            Else
                Xdir = -1 : Xstartpoint = d30.Xmax
            End If
            Dim Ydir As Integer
            Dim Ystartpoint As Double
            If d30.DrawCurve = False Then
                Ydir = 1 : Ystartpoint = d30.Ymin
            Else
                Ydir = -1 : Ystartpoint = d30.Ymax
            End If

            ' The line branch reads nodes 0 to 2, so it needs at least three nodes. Connection
            ' type 5 reads only node 0.
            Dim v As List(Of NodeTools.Node) = sp.GetDrawNodesTieback()
            Dim ConnectionType As Integer = sp.ConnectionTypeStart
            ' Type 5 is kept only when the angle rounded to three decimals is exactly 90. So
            ' 89.9996 stays type 5, while 89.99 falls back to the line drawing.
            If ConnectionType = 5 AndAlso Math.Round(sp.Angle, 3) <> 90 Then ConnectionType = 0
            If ConnectionType = 5 Then
                ' The square's side in pixels is at least 2. For example, Dfix 0.3, XScale 20 and
                ' Span 1 give 6, and the square is then centred on node 0 by subtracting half of
                ' that.
                Dim BHD As Integer = Math.Max(M1.Slots(sp.MySupport.Index).Dfix * VX12 * XU.Span, 2)
                Dim ys6 As Integer = X0 + (v(0).X - Xstartpoint) * Xdir * VX12 - BHD / 2
                Dim ys7 As Integer = Y0 + (v(0).Y - Ystartpoint) * Ydir * VY12 - BHD / 2

                Dim PN45 As New Drawing2D.GraphicsPath
                Dim R34 As New Rectangle
                R34.X = ys6
                R34.Y = ys7
                R34.Width = BHD
                R34.Height = BHD
                PN45.AddRectangle(R34)
                ' The square is filled in the geometry colour and then outlined in black, so the
                ' outline stays on top.
                Pn12.Color = sp.MySupport.ReturnGEOcolor(stage, M1.Slots(sp.MySupport.Index), DrawProfile, M1.AllSectionsReset)
                Dim B11 As New SolidBrush(Pn12.Color)
                g.FillPath(B11, PN45)
                g.DrawPath(Pens.Black, PN45)
                ' The pile model is created on first use. Its path is replaced by a copy of this
                ' square on each draw, so it holds the last drawn position.
                If sp.MySupport.PileModel Is Nothing Then
                    sp.MySupport.PileModel = New PathDetection.PathShape(0, 0, 0, 0)
                End If
                sp.MySupport.PileModel.Path = New Drawing2D.GraphicsPath
                sp.MySupport.PileModel.Path.AddPath(PN45, True)
            Else
                Dim x12 As Integer = X0 + (v(0).X - Xstartpoint) * Xdir * VX12
                Dim y12 As Integer = Y0 + (v(0).Y - Ystartpoint) * Ydir * VY12
                Dim x1 As Integer = X0 + (v(1).X - Xstartpoint) * Xdir * VX12
                Dim y1 As Integer = Y0 + (v(1).Y - Ystartpoint) * Ydir * VY12
                Dim x21 As Integer = X0 + (v(2).X - Xstartpoint) * Xdir * VX12
                Dim y21 As Integer = Y0 + (v(2).Y - Ystartpoint) * Ydir * VY12
                Pn12.DashStyle = Drawing2D.DashStyle.Solid
                Pn12.Color = Color.Black
                Dim INDEX2 As Integer = sp.MySupport.Index
                ' UnitSystem 1 divides by 95 and ignores Span, while other systems multiply by
                ' Span. Both have a floor of 0.5.
                If XU.UnitSystem = 1 Then
                    Pn12.Width = Math.Max(M1.Slots(INDEX2).Dfix * VX12 / 95, 0.5)
                Else
                    Pn12.Width = Math.Max(0.5, M1.Slots(INDEX2).Dfix * VX12 * XU.Span)
                End If

                ' A black line goes from node 2 to node 1, then the same segment is drawn in the
                ' geometry colour, 2 narrower but at least 4 wide. A 10-wide black line keeps a
                ' 1-pixel black edge on each side, while a 3-wide one is covered fully.
                g.DrawLine(Pn12, x21, y21, x1, y1)
                Pn12.Color = sp.MySupport.ReturnGEOcolor(stage, M1.Slots(INDEX2), DrawProfile, M1.AllSectionsReset)
                Pn12.Width = Math.Max(Pn12.Width - 2, 4)
                g.DrawLine(Pn12, x21, y21, x1, y1)
                ' Last comes a 2-wide line from node 2 to node 0 in the structural colour, drawn
                ' over the others.
                Pn12.Width = 2
                Pn12.Color = sp.MySupport.ReturnSTRcolor(stage, M1.Slots(INDEX2), DrawProfile, M1.AllSectionsReset)
                g.DrawLine(Pn12, x21, y21, x12, y12)
            End If
        End Sub

#End Region

        Public Shared Sub DrawSoilZones3D(ByRef stage As Integer, ByRef g As Graphics, ByRef d30 As GraphDrawing2.GraphSettings, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef M1 As CountryLookup.ProjectModel)
            ' Every pad is drawn, with no view-limit check.
            For Each soiLzone In M1.Pads
                DrawSoilZone3Dplan(soiLzone, stage, g, d30, X0, Y0, M1)
            Next
        End Sub
        Public Shared Sub DrawSoilZone3Dplan(ByRef soilzone As SoilModel.Boring, ByRef stage As Integer, ByRef g As Graphics, ByRef d30 As GraphDrawing2.GraphSettings, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef M1 As CountryLookup.ProjectModel)
            Dim PN00 As New Pen(Color.LightGray)


            Dim PL1 As New Drawing2D.GraphicsPath
            ' The boring builds its own path from the view, which replaces the empty path created
            ' above.
            PL1 = soilzone.GenerateGraphicsPath(d30, X0, Y0, d30.XScale, 0)

            Dim Z34 As Double


            ' An active zone gets a violet dashed outline. When the soil index is 0 or more, it is
            ' also filled with a confetti hatch in that Sleeves entry's colour over transparent,
            ' and a negative index leaves it unfilled. An inactive zone keeps the light grey pen,
            ' drawn dash-dot-dot and unfilled.
            If soilzone.GetActiveState(stage) = True Then
                PN00.Color = Color.Violet
                PN00.DashStyle = Drawing2D.DashStyle.Dash
                Dim st1 As Integer = soilzone.GetSoilIndexAtStage(stage, Z34)
                If st1 >= 0 Then
                    Dim AS2 As Brush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.SmallConfetti, M1.Sleeves(st1).Color, Color.Transparent)
                    g.FillPath(AS2, PL1)
                End If
            Else

                PN00.DashStyle = Drawing2D.DashStyle.DashDotDot
            End If

            ' The outline is drawn after the fill so the fill does not cover it.
            g.DrawPath(PN00, PL1)

        End Sub
        Public Shared Sub DrawPerimeterLined3Dplan(ByRef planPath As TunnelData.PlanPath, ByRef p1 As Pen, ByRef s4 As SolidBrush, ByRef g As Graphics, ByRef d30 As GraphDrawing2.GraphSettings, ByRef X0 As Integer, ByRef Y0 As Integer)
            If planPath.Points.Count <= 0 Then Return

            Dim pth As New Drawing2D.GraphicsPath
            Dim cc As New ArrayList

            For i As Integer = 0 To planPath.Points.Count - 1 Step 1
                ' This uses the same mapping as the support sections: X from Xmin, and Y flipped
                ' from Ymax.
                cc.Add(New PointF(X0 + (planPath.Points(i).X - d30.Xmin) * d30.XScale, Y0 + (d30.Ymax - planPath.Points(i).Y) * d30.YScale))
            Next
            pth.AddLines(DirectCast(cc.ToArray(GetType(PointF)), PointF()))
            ' The figure is closed back to the first point so the polygon can be filled.
            pth.CloseAllFigures()
            ' The brush or the pen may be Nothing to skip the fill or the outline.
            If Not s4 Is Nothing Then g.FillPath(s4, pth)
            If Not p1 Is Nothing Then g.DrawPath(p1, pth)
        End Sub

        ''' <summary>
        ''' DrawPlan_Results calls this only when 3D FEM results exist and the display unit index is
        ''' above 0. That index arrives as FS29 and the reaction size scale as vh. Footings are
        ''' drawn first, then the footing-type excavation elements, all with the same black pen of
        ''' width 2.
        ''' </summary>
        Public Shared Sub DrawFootingAndSupportElementPileReactions(ByRef g As Graphics, ByRef M As CountryLookup.ProjectModel, ByRef d30 As GraphDrawing2.GraphSettings, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef FS29 As Integer, ByRef vh As Double, ByRef stage As Integer)


            Dim HJ As New Pen(Brushes.Black, 2)
            For Each pl2 In M.Footings
                ' A stage past the end of IsActive reads its last entry; for example, stage 5 with
                ' upper bound 3 reads IsActive(3). The reaction drawing still receives the
                ' unclamped stage.
                Dim local_stage As Integer = Math.Min(stage, pl2.IsActive.GetUpperBound(0))
                If (pl2.IsActive(local_stage)) Then
                    pl2.DrawAllPlanReactions(g, stage, d30, X0, Y0, FS29, HJ, vh, M.GeneralInfo, LateralPileDrawing.DrawingSettings.UseMetricUnits)
                End If
            Next

            For Each grp In M.Excavations
                For Each ele In grp.Items
                    ' Type 4 matches the footing branch of DrawSupportElementPlan. StressPoints is
                    ' indexed by the unclamped stage, so it needs an entry for that stage.
                    If ele.Type = 4 AndAlso ele.IsActive(stage) Then
                        LateralPileDrawing.DrawingSettings.DrawShearsOnPlan(g, stage, ele.Results.StressPoints(stage), d30, X0, Y0, ele.Footing, FS29, HJ, vh, M.GeneralInfo, LateralPileDrawing.DrawingSettings.UseMetricUnits)
                    End If
                Next
            Next


        End Sub

    End Class
End Module
