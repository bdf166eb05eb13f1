Partial Friend Module ConnectionLayout


    Partial Public Class ConnectionDrawer

        ''' <summary>
        ''' Draws one connection in plan and rebuilds connection.Catalog.Path and ClipRegion from
        ''' what it draws. Results colouring applies only when showResults and useStageResults are
        ''' both set and a result exists for stageNum. Otherwise plates are yellow and welds violet.
        ''' </summary>
        Public Shared Sub DrawConnectionPlan(ByRef connection As SteelConnection, ByRef fill As Boolean,
                                  ByRef gr As System.Drawing.Graphics, ByRef settings As GraphDrawing2.GraphSettings, ByRef x0 As Integer,
                                  ByRef y0 As Integer, ByRef stageNum As Integer, ByRef showResults As Boolean, ByRef useStageResults As Boolean)

            Dim con As SteelConnectionModule.SteelConnectionDeepResults

            ' xx is the effective show-results flag. It starts as showResults and is forced off
            ' below when no stage result was found, which also guards every later read of con.
            Dim xx As Boolean = showResults
            If useStageResults And showResults Then
                ' Picks the deep result entry for stageNum from the connection's result
                ' collection. The result may be Nothing, which the next line handles.
                con = SteelConnectionModule.SteelConnectionDeepResults.ReturnBasedOnStageNumber(connection.RES, stageNum)
            End If
            ' con is also Nothing when the branch above was skipped, because an unassigned object
            ' local starts as Nothing in Visual Basic.
            If con Is Nothing Then xx = False

            ' Beam type 0 starts a fresh catalog path on every draw. Other types keep the existing
            ' path and only replace it when it is missing or has grown past 100 points, so
            ' repeated redraws cannot pile up outlines without limit.
            If connection.ConnectionBeamType = 0 Then
                connection.Catalog.Path = New System.Drawing.Drawing2D.GraphicsPath
            Else
                If connection.Catalog.Path Is Nothing Then
                    connection.Catalog.Path = New System.Drawing.Drawing2D.GraphicsPath
                ElseIf connection.Catalog.Path.PointCount > 100 Then
                    connection.Catalog.Path = New System.Drawing.Drawing2D.GraphicsPath
                End If
            End If

            ' The region is reset before the path is rebuilt. The final region is built from the
            ' finished path at the end of this method.
            connection.Catalog.ClipRegion = New System.Drawing.Region
            Dim clr As System.Drawing.Color = System.Drawing.Color.Yellow

            ' All plates share one colour, taken from this stage's stiffener stress check through
            ' interpolatedColor.
            If xx Then clr = UnitConversions.interpolatedColor(con.RES.StiffStageSummary.StressCheck)

            ' LocationType 1 plates are drawn first, always as grey dashed outlines (fill False),
            ' and are not added to the catalog path. LocationType 0 plates are drawn after them,
            ' on top, and are the only plates that go into the hit-test path.
            For Each sB In connection.Stiffeners

                If sB.LocationType = 1 Then

                    ' Each plate gets its own path so it can be appended as a separate figure.
                    Dim stPath As New System.Drawing.Drawing2D.GraphicsPath

                    DrawStiffenerPlan(sB, False, gr, settings, x0, y0, stPath, clr)

                End If

            Next

            For Each sB In connection.Stiffeners

                If sB.LocationType = 0 Then

                    Dim stPath As New System.Drawing.Drawing2D.GraphicsPath

                    DrawStiffenerPlan(sB, fill, gr, settings, x0, y0, stPath, clr)

                    ' connect False keeps this plate as its own figure instead of joining it to
                    ' the previous plate's last point.
                    connection.Catalog.Path.AddPath(stPath, False)


                End If

            Next

            If connection.STRUT_TAG_TYPE = 0 Then
                Select Case connection.ConnectionBeamType
                    Case 0

                    Case 1

                    Case 2


                End Select
            End If

            ' Welds are drawn into a separate path that is merged only when it holds at least two
            ' points. The nested checks skip an empty result.
            If connection.StrutWelds.Count > 0 Or connection.ConnectorWelds.Count > 0 Then
                Dim str_path As New System.Drawing.Drawing2D.GraphicsPath
                DrawConnectionWelds(connection, fill, gr, settings, x0, y0, str_path, xx, con)
                If str_path IsNot Nothing Then
                    If str_path.PathPoints IsNot Nothing Then
                        If str_path.PathPoints.GetUpperBound(0) > 0 Then
                            connection.Catalog.Path.AddPath(str_path, False)
                        End If
                    End If
                End If
            End If

            ' Closing every figure makes each outline a closed area before the Region is built
            ' from the path for hit-testing.
            connection.Catalog.Path.CloseAllFigures()
            Dim rgn As New System.Drawing.Region(connection.Catalog.Path)
            connection.Catalog.ClipRegion = rgn
        End Sub
        ''' <summary>
        ''' Maps the plate's outline from model units to pixels and draws it. X grows right from
        ''' settings.Xmin, and Y is flipped so that settings.Ymax lands at y0. For example, with
        ''' Xmin 0, XScale 10 and x0 50, X 2 maps to 70; with Ymax 5, YScale 10 and y0 20, Y 3 maps
        ''' to 40. Outlines with fewer than three points are skipped, so path stays empty.
        ''' </summary>
        Public Shared Sub DrawStiffenerPlan(ByRef plate As Global.HelixPile.SteelConnection.StiffenerPlate, ByRef fill As Boolean, ByRef gr As System.Drawing.Graphics,
                                        ByRef settings As GraphDrawing2.GraphSettings, ByRef x0 As Integer, ByRef y0 As Integer,
                                        ByRef path As System.Drawing.Drawing2D.GraphicsPath, ByRef clr As System.Drawing.Color)

            Dim pen As New System.Drawing.Pen(System.Drawing.Color.Black)
            Dim brush As New System.Drawing.SolidBrush(clr)
            Dim upb As Integer = plate.Path.Count - 1
            If plate.Path.Count > 2 Then
                Dim pList(upb) As System.Drawing.Point
                For i = 0 To upb
                    ' Assigning the Double expression to an Integer field rounds to the nearest
                    ' whole pixel, using banker's rounding on .5.
                    pList(i).X = x0 + (plate.Path(i).X - settings.Xmin) * settings.XScale
                    pList(i).Y = y0 + (settings.Ymax - plate.Path(i).Y) * settings.YScale
                Next
                path.AddLines(pList)
                ' Closing the figure joins the last point back to the first, so the plate is a
                ' closed polygon for filling and for the caller's region.
                path.CloseFigure()

                ' Filled plates keep the black outline. Unfilled plates switch the same pen to a
                ' grey dashed line before the shared DrawPath call.
                If fill Then
                    gr.FillPath(brush, path)
                Else
                    pen.Color = System.Drawing.Color.Gray
                    pen.DashStyle = Drawing.Drawing2D.DashStyle.Dash
                End If

                gr.DrawPath(pen, path)
            End If

        End Sub

        ''' <summary>
        ''' Returns the indices of connections whose stored catalog path contains the click point.
        ''' It clears Catalog.IsEnabled on each connection it checks and sets it again on hits.
        ''' DETECT_FORCE_REPAIR is set True when any checked flag differs from its value before the
        ''' call, and is never reset to False here. ONLY_WALER_AT_LEVEL is checked first and tests
        ''' every connection in range. ONLY_LEVEL tests the ledgers listed in M.IndexListD and
        ''' returns ledger indices. The default mode tests only connections whose waler is active at
        ''' LEVEL and sits at the level's elevation.
        ''' </summary>
        Public Shared Function DetectSteelConnections3D(ByRef Connections As List(Of SteelConnection),
                                                        ByRef ClickX As Integer, ByRef ClickY As Integer,
                                       ByRef DETECT_FORCE_REPAIR As Boolean, ByRef ONLY_WALER_AT_LEVEL As Boolean,
                                  ByRef LEVEL As Integer, ByRef CurrentZ As Integer,
                                   ByRef M As CountryLookup.ProjectModel, ByVal ONLY_LEVEL As Boolean) As List(Of Integer)

            Dim Detected_CON_indexList As New List(Of Integer)
            Dim i As Integer

            ' A null or empty list returns an empty result and leaves DETECT_FORCE_REPAIR
            ' unchanged.
            If Connections Is Nothing Then Return Detected_CON_indexList
            If Connections.Count = 0 Then Return Detected_CON_indexList

            Dim UPB As Integer = Connections.Count - 1

            ' With ONLY_LEVEL set, the loop bound comes from the level's index list instead of the
            ' connection count.
            If ONLY_LEVEL Then
                UPB = M.IndexListD.Count - 1
            End If

            If UPB >= 0 Then

                ' Holds each connection's IsEnabled value from before this call, so the final
                ' comparison can tell whether the selection changed.
                Dim OLD_Detection_DETECT_FORCE_REPAIR(UPB) As Boolean

                If ONLY_WALER_AT_LEVEL Then

                    ' First pass: give any connection without a catalog a zero-sized one so later
                    ' calls on it do not hit Nothing, remember the old state, and clear the
                    ' selection.
                    For i = 0 To UPB
                        If Connections(i).Catalog Is Nothing Then
                            Connections(i).Catalog = New PathDetection.PathShape(0, 0, 0, 0)
                        End If
                        OLD_Detection_DETECT_FORCE_REPAIR(i) = Connections(i).Catalog.IsEnabled
                        Connections(i).Catalog.IsEnabled = False
                    Next

                    For i = 0 To UPB
                        ' An exception while hit-testing one connection is swallowed. That
                        ' connection simply stays unselected and the rest are still tested.
                        Try
                            If Connections(i).Catalog.IsDetectedOnlyGraphicsPath(ClickX, ClickY) Then
                                Detected_CON_indexList.Add(i)
                                Connections(i).Catalog.IsEnabled = True
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                ElseIf ONLY_LEVEL = True Then
                    ' Re-sized to the index list's length, because in this mode the connections
                    ' tested are the ledgers that list points to.
                    UPB = M.IndexListD.Count - 1
                    ReDim OLD_Detection_DETECT_FORCE_REPAIR(UPB)

                    For i = 0 To UPB
                        ' IndexListD maps a loop position to an index in M.Ledgers. That ledger
                        ' index, not i, is what gets returned.
                        Dim indW As Integer = M.IndexListD.Item(i)
                        Dim CON As SteelConnection = M.Ledgers.Item(indW)

                        If CON.Catalog Is Nothing Then
                            CON.Catalog = New PathDetection.PathShape(0, 0, 0, 0)
                        End If

                        OLD_Detection_DETECT_FORCE_REPAIR(i) = CON.Catalog.IsEnabled
                        CON.Catalog.IsEnabled = False

                        If CON.Catalog.IsDetectedOnlyGraphicsPath(ClickX, ClickY) Then
                            Detected_CON_indexList.Add(indW)
                            CON.Catalog.IsEnabled = True
                        End If


                        ' This mode compares old and new state inside its own loop and returns
                        ' early, skipping the shared comparison below that indexes Connections
                        ' directly.
                        If OLD_Detection_DETECT_FORCE_REPAIR(i) <> CON.Catalog.IsEnabled Then
                            DETECT_FORCE_REPAIR = True
                        End If
                    Next
                    Return Detected_CON_indexList
                Else

                    For i = 0 To UPB
                        If Connections(i).Catalog Is Nothing Then
                            Connections(i).Catalog = New PathDetection.PathShape(0, 0, 0, 0)
                        End If
                        OLD_Detection_DETECT_FORCE_REPAIR(i) = Connections(i).Catalog.IsEnabled
                        Connections(i).Catalog.IsEnabled = False
                    Next

                    ' Elevation of the level being viewed. Only connections whose waler is active
                    ' at LEVEL and whose elevation is within 0.05 of this value are tested against
                    ' the click.
                    Dim highLevelZ As Double = CountryLookup.ProjectModel.Return_3D_LowestLevel(LEVEL, M.Walers, CurrentZ, M)
                    For i = 0 To UPB
                        Try
                            ' A waler that cannot be found, or any other failure, ends in the
                            ' Catch and leaves that connection unselected.
                            Dim w As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(M.Walers, Connections(i).WALER_TAG)
                            If w.IsActiveGeneral(LEVEL) Then
                                If GeometryHelpers.VAL_IsWithinTolerance(w.Elevation, highLevelZ, 0.05) Then
                                    If Connections(i).Catalog.IsDetectedOnlyGraphicsPath(ClickX, ClickY) Then
                                        Detected_CON_indexList.Add(i)
                                        Connections(i).Catalog.IsEnabled = True
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                End If

                ' Any mismatch between the remembered and current enabled flag requests a repair.
                ' One mismatch is enough, so the loop exits at the first.
                For i = 0 To UPB
                    If OLD_Detection_DETECT_FORCE_REPAIR(i) <> Connections(i).Catalog.IsEnabled Then
                        DETECT_FORCE_REPAIR = True
                        Exit For
                    End If
                Next
            End If

            Return Detected_CON_indexList

        End Function
        ''' <summary>
        ''' Draws the strut welds and then the connector welds of a connection. Each weld goes into
        ''' its own path, which is appended as a separate figure to the caller's path. When
        ''' showResults is set, strut welds use the WeldsStressRatio colour and connector welds the
        ''' Stub_WeldResistanceStressCheck colour; otherwise both are violet. results is read only
        ''' when showResults is True.
        ''' </summary>
        Public Shared Sub DrawConnectionWelds(ByRef connection As SteelConnection, ByRef fill As Boolean, ByRef gr As System.Drawing.Graphics,
                                         ByRef settings As GraphDrawing2.GraphSettings, ByRef x0 As Integer, ByRef y0 As Integer,
                                         ByRef path As System.Drawing.Drawing2D.GraphicsPath,
                                         ByRef showResults As Boolean, ByRef results As SteelConnectionModule.SteelConnectionDeepResults)


            Dim clr As System.Drawing.Color = System.Drawing.Color.Violet
            Dim Stub_clr As System.Drawing.Color = System.Drawing.Color.Violet

            If showResults Then clr = UnitConversions.interpolatedColor(results.RES.WeldsStressRatio)
            For Each wld In connection.StrutWelds
                Dim Str_Path As New System.Drawing.Drawing2D.GraphicsPath
                ' Welds with fewer than three points are neither drawn nor added to path.
                If wld.Path.Count > 2 Then
                    DrawWeld(wld, fill, gr, settings, x0, y0, Str_Path, clr)
                    path.AddPath(Str_Path, False)
                End If
            Next

            For Each wld In connection.ConnectorWelds
                Dim Str_Path As New System.Drawing.Drawing2D.GraphicsPath
                ' This colour depends only on results, so recomputing it on every iteration still
                ' gives every connector weld the same colour.
                If showResults Then Stub_clr = UnitConversions.interpolatedColor(results.RES.Stub_WeldResistanceStressCheck)
                If wld.Path.Count > 2 Then
                    DrawWeld(wld, fill, gr, settings, x0, y0, Str_Path, Stub_clr)
                    path.AddPath(Str_Path, False)
                End If

            Next
        End Sub

        ''' <summary>
        ''' Resolves the stage result the same way DrawConnectionPlan does and passes on the
        ''' effective flag, so DrawBasePlateWeldsRes shows results only when a stage result exists.
        ''' Unlike DrawConnectionPlan, it leaves the catalog path alone; outlines go only into the
        ''' caller's path.
        ''' </summary>
        Public Shared Sub DrawBasePlateWelds(ByRef connection As SteelConnection, ByRef fill As Boolean, ByRef gr As System.Drawing.Graphics,
                                         ByRef settings As GraphDrawing2.GraphSettings, ByRef x0 As Integer, ByRef y0 As Integer,
                                         ByRef path As System.Drawing.Drawing2D.GraphicsPath,
                                         ByRef showResults As Boolean, ByRef stageNum As Integer, ByRef UseStageResults As Boolean)

            Dim con As SteelConnectionModule.SteelConnectionDeepResults

            Dim xx As Boolean = showResults
            If UseStageResults And showResults Then
                con = SteelConnectionModule.SteelConnectionDeepResults.ReturnBasedOnStageNumber(connection.RES, stageNum)
            End If
            If con Is Nothing Then xx = False

            DrawBasePlateWeldsRes(connection, fill, gr, settings, x0, y0, path, xx, con)
        End Sub

        ''' <summary>
        ''' Draws every base plate weld in the WeldsStressRatio colour when showResults is set, or
        ''' violet otherwise. Each weld with three or more points has its outline appended to path
        ''' as a separate figure.
        ''' </summary>
        Public Shared Sub DrawBasePlateWeldsRes(ByRef connection As SteelConnection, ByRef fill As Boolean, ByRef gr As System.Drawing.Graphics,
                                         ByRef settings As GraphDrawing2.GraphSettings, ByRef x0 As Integer, ByRef y0 As Integer,
                                         ByRef path As System.Drawing.Drawing2D.GraphicsPath,
                                         ByRef showResults As Boolean, ByRef results As SteelConnectionModule.SteelConnectionDeepResults)


            Dim clr As System.Drawing.Color = System.Drawing.Color.Violet
            Dim Stub_clr As System.Drawing.Color = System.Drawing.Color.Violet

            If showResults Then clr = UnitConversions.interpolatedColor(results.RES.WeldsStressRatio)
            For Each wld In connection.BasePlateWelds
                Dim Str_Path As New System.Drawing.Drawing2D.GraphicsPath
                If wld.Path.Count > 2 Then
                    DrawWeld(wld, fill, gr, settings, x0, y0, Str_Path, clr)
                    path.AddPath(Str_Path, False)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Applies the same coordinate mapping and fill-or-outline rules as DrawStiffenerPlan to a
        ''' weld outline. clr is only used for the fill brush.
        ''' </summary>
        Public Shared Sub DrawWeld(ByRef wld As Global.HelixPile.SteelConnection.Weld, ByRef fill As Boolean, ByRef gr As System.Drawing.Graphics,
                                        ByRef settings As GraphDrawing2.GraphSettings, ByRef x0 As Integer, ByRef y0 As Integer,
                                        ByRef path As System.Drawing.Drawing2D.GraphicsPath, ByVal clr As System.Drawing.Color)

            Dim pen As New System.Drawing.Pen(System.Drawing.Color.Black)
            Dim brush As New System.Drawing.SolidBrush(clr)
            Dim upb As Integer = wld.Path.Count - 1
            If wld.Path.Count > 2 Then
                Dim pList(upb) As System.Drawing.Point
                For i = 0 To upb
                    pList(i).X = x0 + (wld.Path(i).X - settings.Xmin) * settings.XScale
                    pList(i).Y = y0 + (settings.Ymax - wld.Path(i).Y) * settings.YScale
                Next
                path.AddLines(pList)
                path.CloseFigure()

                If fill Then
                    gr.FillPath(brush, path)
                Else
                    pen.Color = System.Drawing.Color.Gray
                    pen.DashStyle = Drawing.Drawing2D.DashStyle.Dash
                End If

                gr.DrawPath(pen, path)
            End If


        End Sub
    End Class


    ''' <summary>
    ''' A leader annotation. Points are model-space nodes joined into a polyline, followed by a
    ''' horizontal tail whose side is chosen by the sign of Direction. TYPE chooses whether a flag
    ''' is drawn above only (KindPlain) or both above and below (KindBoth). Spacing and ArrowSize
    ''' are in model units and are multiplied by the graph scales when drawn.
    ''' </summary>
    Public Class Dimension2
        Public Points As New List(Of NodeTools.Node)
        Public TYPE As Integer
        Public Const KindPlain As Integer = 0
        Public Const KindBoth As Integer = 1
        Public Label As String
        Public HasArrowHead As Boolean = True
        Public Direction As Integer = 1
        ''' <summary>
        ''' Model-space length of the horizontal tail added after the last point.
        ''' </summary>
        Public Spacing As Double = BinaryResources.GetDouble(11)
        Public ArrowSize As Double = BinaryResources.GetDouble(17)

        ''' <summary>
        ''' Converts Points to pixels with the same flipped-Y transform used for plan drawing and
        ''' appends the tail point. It then draws the polyline, an optional filled arrowhead at the
        ''' last given point, and flag triangles with the label beside the tail. Points must hold at
        ''' least one node, because the tail, arrow and flags are all placed from pts(upb).
        ''' </summary>
        Public Sub Draw(ByRef gr As System.Drawing.Graphics, ByRef settings As GraphDrawing2.GraphSettings,
                        ByRef x0 As Integer, ByRef y0 As Integer, ByRef drawPen As System.Drawing.Pen)
            Dim showTop As Boolean = False
            Dim showBottom As Boolean = False
            Dim upb As Integer = Points.Count - 1
            ' The extra slot holds the tail's end point, which is computed after the loop.
            Dim pts(upb + 1) As System.Drawing.PointF
            Dim path As System.Drawing.Drawing2D.GraphicsPath
            Dim arrowRatio As Double
            Dim textOffset As Double
            Dim fontSize As Single
            Dim fnt As System.Drawing.Font

            For i = 0 To upb
                pts(i).X = x0 + (Points(i).X - settings.Xmin) * settings.XScale
                pts(i).Y = y0 + (settings.Ymax - Points(i).Y) * settings.YScale
            Next
            ' The tail runs horizontally from the last point by Spacing model units, toward
            ' positive X for positive Direction. For example, Spacing 2, XScale 10 and Direction
            ' -1 put the end 20 pixels to the left.
            pts(upb + 1).X = pts(upb).X + Direction * Spacing * settings.XScale
            pts(upb + 1).Y = pts(upb).Y

            path = New System.Drawing.Drawing2D.GraphicsPath
            path.AddLines(pts)
            gr.DrawLines(drawPen, pts)

            ' The arrowhead and flag sizes are set by arrowRatio and ArrowSize together; font size
            ' and label position also depend on it.
            arrowRatio = BinaryResources.GetDouble(1)

            If HasArrowHead Then
                ' A four-point shape anchored at the last given point. It rises ArrowSize in
                ' screen space, steps diagonally toward the tail side, and returns to the anchor's
                ' vertical line. It is filled black and then outlined with drawPen.
                Dim arrow(3) As System.Drawing.PointF
                arrow(0).X = pts(upb).X
                arrow(0).Y = pts(upb).Y
                arrow(1).X = pts(upb).X
                arrow(1).Y = pts(upb).Y - ArrowSize * settings.YScale
                arrow(2).X = arrow(1).X + Direction * arrowRatio * ArrowSize * settings.XScale
                arrow(2).Y = arrow(1).Y + arrowRatio * ArrowSize * settings.YScale
                arrow(3).X = arrow(0).X
                arrow(3).Y = arrow(1).Y + BinaryResources.GetDouble(11) * arrowRatio * ArrowSize * settings.YScale
                path = New System.Drawing.Drawing2D.GraphicsPath
                path.AddLines(arrow)
                path.CloseFigure()
                gr.FillPath(System.Drawing.Brushes.Black, path)
                gr.DrawLines(drawPen, arrow)
            End If

            textOffset = BinaryResources.GetDouble(9)

            ' A TYPE other than the two kinds leaves both flags off, so no flag triangle and no
            ' label is drawn.
            Select Case TYPE
                Case KindPlain
                    showTop = True
                Case KindBoth
                    showTop = True
                    showBottom = True
            End Select

            ' The font size follows the flag size in pixels, so labels scale with the view's
            ' YScale.
            fontSize = arrowRatio * ArrowSize * settings.YScale * BinaryResources.GetDouble(155)
            fnt = New System.Drawing.Font(TextDecoder.Decode("", 60544), fontSize)

            ' The upper flag is a right triangle starting textOffset times ArrowSize past the last
            ' point along Direction, with its vertical edge pointing up. The label is drawn just
            ' past it and above.
            If showTop Then
                Dim tri(2) As System.Drawing.PointF
                tri(0).X = pts(upb).X + Direction * textOffset * ArrowSize * settings.XScale
                tri(0).Y = pts(upb).Y
                tri(1).X = pts(upb).X + Direction * (textOffset + arrowRatio) * ArrowSize * settings.XScale
                tri(1).Y = pts(upb).Y
                tri(2).X = tri(1).X
                tri(2).Y = pts(upb).Y - arrowRatio * ArrowSize * settings.YScale
                path = New System.Drawing.Drawing2D.GraphicsPath
                path.AddLines(tri)
                path.CloseFigure()
                gr.DrawPath(drawPen, path)

                ' DrawString places text by its left edge. For a negative Direction, the label is
                ' moved left by its measured width so it ends where a positive-Direction label
                ' would start.
                If Direction > 0 Then
                    tri(0).X = tri(1).X + arrowRatio * ArrowSize * settings.XScale
                Else
                    tri(0).X = tri(1).X + arrowRatio * ArrowSize * settings.XScale
                    Dim textWidth As Integer = gr.MeasureString(Label, fnt).Width
                    tri(0).X += -textWidth
                End If
                tri(0).Y = tri(2).Y - BinaryResources.GetDouble(16) * ArrowSize * settings.YScale
                gr.DrawString(Label, fnt, System.Drawing.Brushes.Black, tri(0))
            End If

            ' The lower flag mirrors the upper one downward. Its label is drawn only when there is
            ' no upper flag, and KindBoth always sets showTop, so KindBoth shows two flags and one
            ' label above.
            If showBottom Then
                Dim tri(2) As System.Drawing.PointF
                tri(0).X = pts(upb).X + Direction * textOffset * ArrowSize * settings.XScale
                tri(0).Y = pts(upb).Y
                tri(1).X = pts(upb).X + Direction * (textOffset + arrowRatio) * ArrowSize * settings.XScale
                tri(1).Y = pts(upb).Y
                tri(2).X = tri(1).X
                tri(2).Y = pts(upb).Y + arrowRatio * ArrowSize * settings.YScale
                path = New System.Drawing.Drawing2D.GraphicsPath
                path.AddLines(tri)
                path.CloseFigure()
                gr.DrawPath(drawPen, path)

                If Direction > 0 Then
                    tri(0).X = tri(1).X + arrowRatio * ArrowSize * settings.XScale
                Else
                    tri(0).X = tri(1).X + arrowRatio * ArrowSize * settings.XScale
                    Dim textWidth As Integer = gr.MeasureString(Label, fnt).Width
                    tri(0).X += -textWidth
                End If
                tri(0).Y = tri(1).Y + BinaryResources.GetDouble(16) * ArrowSize * settings.YScale
                If Not showTop Then
                    gr.DrawString(Label, fnt, System.Drawing.Brushes.Black, tri(0))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds a two-point leader from the centroid of the weld's outline points to that
        ''' centroid shifted by (offsetX, offsetY), optionally clamped in Y. For example, points
        ''' (0,0), (2,0), (2,2), (0,2) give centroid (1,1); offsets (3,-1) put the end at (4,0), and
        ''' with clampY and minY 0.5 it becomes (4,0.5). The weld path must not be empty, because
        ''' the sum is divided by its count.
        ''' </summary>
        Public Shared Function SetFromWeldAndPath(ByRef offsetX As Double, ByRef offsetY As Double,
                                                  ByRef weld As Global.HelixPile.SteelConnection.Weld, ByRef info As ProjectInfoHelper.ProjectInfo2,
                                                  ByVal clampY As Boolean, ByVal maxY As Double, ByVal minY As Double,
                                                  ByVal bothSides As Boolean) As Dimension2
            Dim dimn As New Dimension2
            If bothSides Then
                dimn.TYPE = KindBoth
            End If

            ' startNode first holds the running sum of all path points and is then divided by the
            ' count to become their average.
            Dim startNode As New NodeTools.Node(False)
            startNode.X = weld.Path(0).X
            startNode.Y = weld.Path(0).Y
            Dim endNode As NodeTools.Node
            Dim throat As Double

            For i = 1 To weld.Path.Count - 1
                startNode.X += weld.Path(i).X
                startNode.Y += weld.Path(i).Y
            Next
            startNode.X = startNode.X / weld.Path.Count
            startNode.Y = startNode.Y / weld.Path.Count
            dimn.Points.Add(startNode)

            endNode = New NodeTools.Node(False)
            endNode.X = startNode.X + offsetX
            endNode.Y = startNode.Y + offsetY
            ' Min then Max keeps the end Y within the band. If minY exceeds maxY, minY wins
            ' because it is applied last.
            If clampY Then
                endNode.Y = Math.Min(endNode.Y, maxY)
                endNode.Y = Math.Max(endNode.Y, minY)
            End If
            dimn.Points.Add(endNode)

            ' When offsetX is below the threshold read from the resource table, Direction becomes
            ' -1 so the tail and label face the other way.
            If offsetX < BinaryResources.GetDouble(8) Then
                dimn.Direction = -1
            End If

            ' Unit system 1 divides the throat by one resource factor, rounds to one decimal and
            ' appends a decoded suffix. Other systems multiply by another factor and round to two
            ' decimals with no suffix.
            If info.UnitSystem = 1 Then
                throat = Math.Round(weld.Throat / BinaryResources.GetDouble(490), 1)
                dimn.Label = CStr(throat) & TextDecoder.Decode("", 61184)
            Else
                dimn.Label = CStr(Math.Round(weld.Throat * BinaryResources.GetDouble(85), 2))
            End If

            Return dimn
        End Function
    End Class

End Module
