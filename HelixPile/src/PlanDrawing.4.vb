Partial Module PlanDrawing

    Partial Public Class PlanRenderer

        ''' <summary>
        ''' Draws one support as a zigzag spring line that starts at the mapped support point, with
        ''' a small circle at that point. When the support is prestressed for the stage, it also
        ''' draws a text label with the prestress per spacing. Active supports use a dark blue pen;
        ''' supports inactive at vpaStageListIDX are drawn gray.
        ''' </summary>
        Public Shared Sub DrawPlan_SpringSupport(ByRef vpaGraph As Drawing.Graphics, ByRef vpaSupport As SoilReinforcement.Support, ByRef vpaStageListIDX As Integer, ByRef vpaX As Integer, ByRef vpaY As Integer, ByRef vpaZ_Steel As Double, ByRef vpaConstructor As GraphDrawing2.GraphSettings, ByRef vpaStage As ProjectInfoHelper.ProjectInfo2, ByRef vpaStageView As SummaryTableBuilder.DesignSection, ByRef vpadX_CutnFill As Double, ByRef vpaAnalysis As Double)

            Dim tmpX, tmpY, pathX1, pathY1, pathX2, pathY2 As Integer
            ' DATUM_IconSize sizes the circle. DATUM_IconWidth is both the horizontal step and the
            ' half-height of each zigzag segment.
            Dim DATUM_IconSize As Integer = BinaryResources.GetInt(19)
            Dim DATUM_IconWidth As Integer = BinaryResources.GetInt(15)
            Dim MyPen As New Pen(Color.DimGray)
            Dim MyBrush As SolidBrush = New SolidBrush(Color.Red)

            Dim X_Ref As Double = vpaConstructor.XScale
            Dim Y_Ref As Double = vpaConstructor.YScale
            Dim signX, signY As Integer
            Dim originX, originY As Double

            ' The horizontal world position defaults to the support's own BaseOffset.
            Dim supportX As Double = vpaSupport.BaseOffset

            ' When vpaAnalysis matches either resource value tested here, judged through the 1/0
            ' flag comparison, vpadX_CutnFill replaces BaseOffset as the horizontal position. Or
            ' evaluates both comparisons.
            If If(vpaAnalysis = BinaryResources.GetDouble(10), 1, 0) = BinaryResources.GetInt(1) Or If(vpaAnalysis = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                supportX = vpadX_CutnFill
            End If

            ' With ReverseXAxis the origin moves to Xmax and the sign becomes -1, so larger world
            ' X maps further left. Otherwise the origin is Xmin with the resource sign.
            If vpaConstructor.ReverseXAxis = False Then
                signX = BinaryResources.GetInt(0)
                originX = vpaConstructor.Xmin
            Else
                signX = -1
                originX = vpaConstructor.Xmax
            End If

            ' DrawCurve flips the vertical axis the same way: origin Ymax with sign -1, otherwise
            ' Ymin with the resource sign.
            If vpaConstructor.DrawCurve = False Then
                signY = BinaryResources.GetInt(0)
                originY = vpaConstructor.Ymin
            Else
                signY = -1
                originY = vpaConstructor.Ymax
            End If

            MyPen.Width = BinaryResources.GetFloat(0)
            ' Pixel position = offset + (world - origin) * sign * scale. Example with a reversed X
            ' axis: vpaX 50, supportX 2, Xmax 10 and XScale 20 give 50 + (2 - 10) * -1 * 20 = 210.
            ' CInt rounds to the nearest integer.
            tmpX = CInt(vpaX + (supportX - originX) * signX * X_Ref)
            ' The vertical pixel position comes from the steel elevation vpaZ_Steel, not from the
            ' support object.
            tmpY = CInt(vpaY + (vpaZ_Steel - originY) * signY * Y_Ref)

            MyPen.Color = Color.DarkBlue
            ' Activity is per stage. IsActive is indexed directly by vpaStageListIDX here, without
            ' the clamp used for walers below, so the index must lie within the support's array.
            If vpaSupport.IsActive(vpaStageListIDX) = False Then
                MyPen.Color = Color.DimGray
                MyBrush.Color = Color.DimGray
                MyPen.DashStyle = BinaryResources.GetInt(0)
            End If

            ' The path is a zigzag. Each segment steps right by DATUM_IconWidth and alternates
            ' between tmpY + width and tmpY - width, then a final vertical segment ends at the
            ' right. Example with width 4 from (100, 200): (104, 204), (108, 196), (112, 204),
            ' (116, 196), (120, 204), then up to (120, 196). The pathX1/pathY1 and pathX2/pathY2
            ' pairs leapfrog so each segment starts where the previous one ended.
            Dim myPath As New System.Drawing.Drawing2D.GraphicsPath
            pathX1 = tmpX
            pathY1 = tmpY
            pathX2 = pathX1 + DATUM_IconWidth
            pathY2 = tmpY + DATUM_IconWidth
            myPath.AddLine(pathX1, pathY1, pathX2, pathY2) 'Draw to the right
            pathX1 = pathX2 + DATUM_IconWidth
            pathY1 = tmpY - DATUM_IconWidth
            myPath.AddLine(pathX2, pathY2, pathX1, pathY1) '-Up
            pathX2 = pathX1 + DATUM_IconWidth
            pathY2 = tmpY + DATUM_IconWidth
            myPath.AddLine(pathX1, pathY1, pathX2, pathY2) '-Down
            pathX1 = pathX2 + DATUM_IconWidth
            pathY1 = tmpY - DATUM_IconWidth
            myPath.AddLine(pathX2, pathY2, pathX1, pathY1) '-Up
            pathX2 = pathX1 + DATUM_IconWidth
            pathY2 = tmpY + DATUM_IconWidth
            myPath.AddLine(pathX1, pathY1, pathX2, pathY2) '-Down
            pathY1 = tmpY - DATUM_IconWidth
            ' After this segment pathX2 holds the right end of the spring and pathY1 its top. The
            ' prestress label below uses both as its anchor.
            myPath.AddLine(pathX2, pathY2, pathX2, pathY1) '-Up
            vpaGraph.DrawPath(MyPen, myPath)

            ' FillEllipse and DrawEllipse take the bounding box's top-left corner. The corner is
            ' therefore moved up and left from the support point by the same resource-scaled
            ' fraction of DATUM_IconSize on both axes.
            tmpX = CInt(tmpX - DATUM_IconSize / BinaryResources.GetDouble(11))
            tmpY = CInt(tmpY - DATUM_IconSize / BinaryResources.GetDouble(11))
            ' Active supports get a white disc outlined with the current pen; inactive ones are
            ' filled and outlined gray. The dash style is set again here because the spring may
            ' have been drawn with a different one.
            MyBrush.Color = Color.White
            MyPen.DashStyle = BinaryResources.GetInt(1)
            If vpaSupport.IsActive(vpaStageListIDX) = False Then
                MyPen.Color = Color.DimGray
                MyBrush.Color = Color.DimGray
            End If
            ' The fill comes before the outline so the outline stays visible on top of the disc.
            vpaGraph.FillEllipse(MyBrush, tmpX, tmpY, DATUM_IconSize, DATUM_IconSize)
            vpaGraph.DrawEllipse(MyPen, tmpX, tmpY, DATUM_IconSize, DATUM_IconSize)

            ' The label is drawn only when the support is prestressed at this stage.
            If vpaSupport.IsPrestressed(vpaStageListIDX) = True Then
                Dim MyFont As New Font(TextDecoder.Decode("", 63097), BinaryResources.GetFloat(8), CType(BinaryResources.GetInt(0), FontStyle))
                Dim txtStr As String
                ' The unit suffix depends on the geometry's unit system; the number is computed
                ' the same way in both branches.
                If vpaStageView.Geometry.UnitSystem = BinaryResources.GetInt(0) Then
                    ' This is prestress per unit of spacing, rounded with Math.Round's default
                    ' to-even rule: 250 / 2 gives 125, while 5 / 2 = 2.5 gives 2.
                    txtStr = TextDecoder.Decode("", 61353) & Math.Round(vpaSupport.Prestress(vpaStageListIDX) / vpaSupport.Spacing) & TextDecoder.Decode("", 57836)
                Else
                    txtStr = TextDecoder.Decode("", 61353) & Math.Round(vpaSupport.Prestress(vpaStageListIDX) / vpaSupport.Spacing) & TextDecoder.Decode("", 57631)
                End If
                'Draw Label
                Dim LocX As Single = pathX2 + BinaryResources.GetInt(3)
                ' Together with LocX, the anchor sits a resource-defined distance right of and
                ' above the spring's right end, as left in pathX2 and pathY1 by the zigzag.
                ' Reordering the path steps moves the label.
                Dim LocY As Single = pathY1 - BinaryResources.GetInt(21)
                ' The brush color is set last because the earlier steps left it white or gray for
                ' the disc.
                MyBrush.Color = Color.Black
                vpaGraph.DrawString(txtStr, MyFont, MyBrush, LocX, LocY)
            End If

        End Sub

        ''' <summary>
        ''' Draws the walers for the current stage by asking each waler to DrawPlan itself. With
        ''' vFlagCheckView, only walers whose indices appear in vpaMainView.StructureIndices are
        ''' considered. Otherwise every waler is visited and, unless vpaUseZrefWaler is True, only
        ''' those whose Elevation lies within tolerance of vpaZRef_Waler are drawn. In both modes a
        ''' waler must be UserActive and active at the clamped stage index.
        ''' </summary>
        Public Shared Sub DrawPlan_Wales(ByRef vpaGraph As Drawing.Graphics, ByRef vpaStageListIDX As Integer, ByRef vpaWales As List(Of WalerAnalysis.Waler), ByRef vpaMatProp As List(Of WaleSectionModule.WaleSection), ByRef vpaWalls As List(Of WallModel.WallPerimeter), ByRef vpaWalerSectionProp() As SummaryTableBuilder.DesignSection, ByRef vpaGWSNodes As List(Of NodeTools.Node), ByRef vpaConstructor As GraphDrawing2.GraphSettings, ByRef vpaStage As ProjectInfoHelper.ProjectInfo2, ByRef vpaX As Integer, ByRef vpaY As Integer, ByRef vpadX_CutnFill As Double, ByRef vpadY_CutnFill As Double, ByRef vpaX_Zoom As Double, ByRef vpaY_Zoom As Double, ByRef vpaConn_CornerList As List(Of GeometryHelpers.NodeWithLayers), ByRef vpaUseZrefWaler As Boolean, ByRef vpaZRef_Waler As Double, ByRef vpaDrawWaleOVPs As Boolean, ByRef vpaDrawStrutOVPs As Boolean, ByRef vpaDrawPrestressDim As Boolean, ByRef vpaMainView As CountryLookup.ProjectModel, ByVal vFlagCheckView As Boolean)

            ' An empty list returns before either mode, including check-view mode.
            If vpaWales.Count = 0 Then Exit Sub

            Dim tmpPt_Waler As New NodeTools.Node(BinaryResources.GetInt(1))
            Dim tmpPt_Strut As New NodeTools.Node(BinaryResources.GetInt(1))
            Dim I As Integer
            Dim sectionAngle As Double
            Dim IsDrawn As Boolean
            Dim strutAngle As Double

            ' The main view's BaseElevation serves as the elevation tolerance for the filter in
            ' the non-check-view branch.
            Dim Xtolerance As Double = vpaMainView.BaseElevation
            If vFlagCheckView = True Then

                ' Check-view mode with an empty selection draws nothing.
                If vpaMainView.StructureIndices.Count = 0 Then Exit Sub
                Dim idxSelected As Integer
                For idxSelected = BinaryResources.GetInt(1) To vpaMainView.StructureIndices.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ' StructureIndices holds positions into vpaWales, so each entry must be a
                    ' valid index there.
                    I = vpaMainView.StructureIndices(idxSelected)

                    ' IsDrawn is reset for every waler so a result from the previous waler cannot
                    ' carry over. A waler that is not UserActive keeps this reset value.
                    IsDrawn = BinaryResources.GetInt(0)
                    If vpaWales(I).UserActive = True Then
                        ' Math.Min clamps the stage index to the upper bound of IsActive, so a
                        ' stage beyond the stored entries reuses the last one instead of throwing.
                        If vpaWales(I).IsActive(Math.Min(vpaStageListIDX, vpaWales(I).IsActive.GetUpperBound(BinaryResources.GetInt(1)))) = True Then
                            IsDrawn = BinaryResources.GetInt(0)
                        Else
                            IsDrawn = BinaryResources.GetInt(1)
                        End If
                    End If


                    If IsDrawn = True Then
                        sectionAngle = BinaryResources.GetDouble(198)
                        Dim secIDX = vpaWales(I).WL_Index
                        Dim strutIDX = vpaWales(I).SP_Index
                        Dim vpaConn_WalerList As New List(Of NodeTools.Node)

                        ' GetStartEndNodes resolves the waler's end nodes from the global nodes,
                        ' corner connections, walls and the other walers. The two entries read
                        ' below become the waler and strut points passed to DrawPlan.
                        Dim tmpList As List(Of NodeTools.Node) = vpaWales(I).GetStartEndNodes(vpaGWSNodes, vpaConn_CornerList, vpaWalls, vpaWales, BinaryResources.GetInt(0))
                        tmpPt_Waler = tmpList(BinaryResources.GetInt(1)).Clone(BinaryResources.GetInt(0))
                        tmpPt_Strut = tmpList(BinaryResources.GetInt(0)).Clone(BinaryResources.GetInt(0))

                        ' The section angle, derived from the design sections, walls and material
                        ' list, overwrites the default set above.
                        sectionAngle = vpaWales(I).Return_WalerSectionAngle(vpaWalerSectionProp, vpaWalls, vpaMatProp)
                        strutAngle = BinaryResources.GetDouble(3) 'is not used here, so just pass 0 to the function

                        ' DrawPlan also receives the overview flags, the main view's Connectors2
                        ' and the prestress-dimension flag, so the waler itself decides which
                        ' extras appear.
                        vpaWales(I).DrawPlan(BinaryResources.GetInt(0), vpaStageListIDX, vpaGraph, vpaMatProp, tmpPt_Waler, tmpPt_Strut, vpaConstructor, vpaStage, vpadX_CutnFill, vpadY_CutnFill, vpaX_Zoom, vpaY_Zoom,
                                             sectionAngle, strutAngle, BinaryResources.GetInt(0), vpaDrawWaleOVPs, vpaDrawStrutOVPs, vpaMainView.Connectors2, vpaMainView, vpaDrawPrestressDim)

                    End If
                Next

            Else

                Dim firstIdx As Integer
                Dim secondPass As Boolean

                ' Any exception ends drawing of the remaining walers and is discarded, so the plan
                ' may show only the walers drawn before the failure.
                Try
                    Dim lastIdx As Integer = vpaWales.Count - BinaryResources.GetInt(0)
                    ' The Do wraps the For so the walers can be visited in two passes with the
                    ' same step and lastIdx. The first pass starts at firstIdx's default of 0.
                    Do
                        For I = firstIdx To lastIdx Step BinaryResources.GetInt(3)
                            IsDrawn = BinaryResources.GetInt(0)
                            If vpaWales(I).UserActive = True Then
                                If vpaWales(I).IsActive(Math.Min(vpaStageListIDX, vpaWales(I).IsActive.GetUpperBound(BinaryResources.GetInt(1)))) = True Then
                                    IsDrawn = BinaryResources.GetInt(0)
                                Else
                                    IsDrawn = BinaryResources.GetInt(1)
                                End If
                            End If

                            If IsDrawn = True Then


                                ' Because of OrElse, when vpaUseZrefWaler is True the elevation
                                ' test is skipped and every drawable waler is drawn. Otherwise the
                                ' waler's Elevation must be within Xtolerance of vpaZRef_Waler.
                                If vpaUseZrefWaler OrElse GeometryHelpers.VAL_IsWithinTolerance(vpaWales(I).Elevation, vpaZRef_Waler, Xtolerance) Then


                                    sectionAngle = BinaryResources.GetDouble(198)
                                    Dim secIDX = vpaWales(I).WL_Index
                                    Dim strutIDX = vpaWales(I).SP_Index
                                    Dim vpaConn_WalerList As New List(Of NodeTools.Node)

                                    Dim tmpList As List(Of NodeTools.Node) = vpaWales(I).GetStartEndNodes(vpaGWSNodes, vpaConn_CornerList, vpaWalls, vpaWales, BinaryResources.GetInt(0))
                                    tmpPt_Waler = tmpList(BinaryResources.GetInt(1)).Clone(BinaryResources.GetInt(0))
                                    tmpPt_Strut = tmpList(BinaryResources.GetInt(0)).Clone(BinaryResources.GetInt(0))

                                    sectionAngle = vpaWales(I).Return_WalerSectionAngle(vpaWalerSectionProp, vpaWalls, vpaMatProp)
                                    strutAngle = BinaryResources.GetDouble(3) 'is not used here, so just pass 0 to the function

                                    vpaWales(I).DrawPlan(BinaryResources.GetInt(0), vpaStageListIDX, vpaGraph, vpaMatProp, tmpPt_Waler, tmpPt_Strut, vpaConstructor, vpaStage, vpadX_CutnFill, vpadY_CutnFill, vpaX_Zoom, vpaY_Zoom,
                                         sectionAngle, strutAngle, BinaryResources.GetInt(0), vpaDrawWaleOVPs, vpaDrawStrutOVPs, vpaMainView.Connectors2, vpaMainView, vpaDrawPrestressDim)

                                End If

                            End If
                        Next
                        ' secondPass is tested before it is reassigned, so a pass that finishes
                        ' with it True leaves the Do. Otherwise secondPass and firstIdx are reset
                        ' from resource values and the For reruns from the new start.
                        If secondPass = True Then Exit Do
                        secondPass = BinaryResources.GetInt(0)
                        firstIdx = BinaryResources.GetInt(0)
                    Loop
                Catch ex As Exception

                End Try
            End If

        End Sub

        ''' <summary>
        ''' Draws a single waler without any activity, user-active or elevation check, so the caller
        ''' decides whether it should appear. Unlike DrawPlan_Wales, the other walers come from
        ''' vpaMainView.Walers and GetStartEndNodes gets a different final argument. The returned
        ''' nodes are also passed to DrawPlan without Clone.
        ''' </summary>
        Public Shared Sub DrawPlan_WaleBasic(ByRef vpaGraph As Drawing.Graphics, ByRef vpaStageListIDX As Integer, ByRef vpaWaleItem As WalerAnalysis.Waler, ByRef vpaMatProp As List(Of WaleSectionModule.WaleSection), ByRef vpaWalls As List(Of WallModel.WallPerimeter), ByRef vpaWalerSectionProp() As SummaryTableBuilder.DesignSection, ByRef vpaGWSNodes As List(Of NodeTools.Node), ByRef vpaConstructor As GraphDrawing2.GraphSettings, ByRef vpaStage As ProjectInfoHelper.ProjectInfo2, ByRef vpaX As Integer, ByRef vpaY As Integer, ByRef vpadX_CutnFill As Double, ByRef vpadY_CutnFill As Double, ByRef vpaX_Zoom As Double, ByRef vpaY_Zoom As Double, ByRef vpaConn_CornerList As List(Of GeometryHelpers.NodeWithLayers), ByRef vpaDrawWaleOVPs As Boolean, ByRef vpaDrawStrutOVPs As Boolean, ByRef vpaDrawPrestressDim As Boolean, ByRef vpaMainView As CountryLookup.ProjectModel)

            Dim tmpPt_Waler As New NodeTools.Node(BinaryResources.GetInt(1))
            Dim tmpPt_Strut As New NodeTools.Node(BinaryResources.GetInt(1))
            Dim sectionAngle As Double
            Dim strutAngle As Double

            sectionAngle = BinaryResources.GetDouble(198)
            Dim secIDX = vpaWaleItem.WL_Index
            Dim vpaConn_WalerList As New List(Of NodeTools.Node)

            Dim tmpList As List(Of NodeTools.Node) = vpaWaleItem.GetStartEndNodes(vpaGWSNodes, vpaConn_CornerList, vpaWalls, vpaMainView.Walers, BinaryResources.GetInt(1))
            tmpPt_Waler = tmpList(BinaryResources.GetInt(1))
            tmpPt_Strut = tmpList(BinaryResources.GetInt(0))

            sectionAngle = vpaWaleItem.Return_WalerSectionAngle(vpaWalerSectionProp, vpaWalls, vpaMatProp)
            strutAngle = BinaryResources.GetDouble(3) 'is not used here, so just pass 0 to the function


            vpaWaleItem.DrawPlan(BinaryResources.GetInt(0), vpaStageListIDX, vpaGraph, vpaMatProp, tmpPt_Waler, tmpPt_Strut, vpaConstructor, vpaStage, vpadX_CutnFill, vpadY_CutnFill, vpaX_Zoom, vpaY_Zoom,
                                 sectionAngle, strutAngle, BinaryResources.GetInt(0), vpaDrawWaleOVPs, vpaDrawStrutOVPs, vpaMainView.Connectors2, vpaMainView, vpaDrawPrestressDim)


        End Sub

        ''' <summary>
        ''' Draws each line segment of the main view as a blue line and labels both ends in red with
        ''' a waler name and the rounded start or end offset. The mapping ignores ReverseXAxis and
        ''' DrawCurve: X grows from Xmin, and Y is measured down from Ymax because screen Y grows
        ''' downward.
        ''' </summary>
        Public Shared Sub DrawPlan_WalerGenWiz(ByRef vpaGraph As Drawing.Graphics, ByRef vpaMainView As CountryLookup.ProjectModel, ByRef vpaConstructor As GraphDrawing2.GraphSettings, ByRef vpaX As Integer, ByRef vpaY As Integer)

            Dim myPen As New Pen(Color.Blue)
            Dim pt1, pt2, pt3, pt4 As Integer
            For Each item In vpaMainView.LineSegments
                pt1 = CInt(vpaX + (item.StartNode.X - vpaConstructor.Xmin) * vpaConstructor.XScale)
                pt2 = CInt(vpaX + (item.EndNode.X - vpaConstructor.Xmin) * vpaConstructor.XScale)
                ' Example: Ymax 10, node Y 4, YScale 5 and vpaY 20 give 20 + (10 - 4) * 5 = 50, so
                ' higher world Y lands nearer the top.
                pt3 = CInt(vpaY + (vpaConstructor.Ymax - item.StartNode.Y) * vpaConstructor.YScale)
                pt4 = CInt(vpaY + (vpaConstructor.Ymax - item.EndNode.Y) * vpaConstructor.YScale)
                vpaGraph.DrawLine(myPen, pt1, pt3, pt2, pt4)
                ' The start label is named after Walers(item.LineIndex) and the end label after
                ' Walers(item.SegmentCount). Both sit below their end point, shifted by the same
                ' resource offset.
                vpaGraph.DrawString(vpaMainView.Walers(item.LineIndex).Name & TextDecoder.Decode("", 60499) & CStr(Math.Round(item.StartOffset, BinaryResources.GetInt(2))), UnitConversions.ValueFont, Brushes.Red, CSng(pt1), CSng(pt3 + BinaryResources.GetInt(21)))
                vpaGraph.DrawString(vpaMainView.Walers(item.SegmentCount).Name & TextDecoder.Decode("", 60499) & CStr(Math.Round(item.EndOffset, BinaryResources.GetInt(2))), UnitConversions.ValueFont, Brushes.Red, CSng(pt2), CSng(pt4 + BinaryResources.GetInt(21)))
            Next

        End Sub

        ''' <summary>
        ''' Draws waler-to-waler connections whose STRUT_TAG_TYPE matches the resource value,
        ''' through ConnectionDrawer.DrawConnectionPlan, in one of three modes. With
        ''' vpaUseZrefWaler, each matching connection is drawn when both walers named by its tags
        ''' exist and are active. With vFlagCheckView, connections are taken from
        ''' vpaMainView.Ledgers at the positions in IndexListD, with no tag lookup or activity
        ''' check. Otherwise the waler's elevation must also lie within BaseElevation of
        ''' vpaZRef_Waler.
        ''' </summary>
        Public Shared Sub DrawPlan_ConnectionsWalerToWaler(ByRef vpaGraph As Drawing.Graphics, ByRef vpaStageListIDX As Integer, ByRef vpaConn_WalerToWaler As List(Of ConnectionLayout.SteelConnection), ByRef vpaWales As List(Of WalerAnalysis.Waler), ByRef vpaConstructor As GraphDrawing2.GraphSettings, ByRef vpadX_CutnFill As Double, ByRef vpadY_CutnFill As Double, ByRef vpaUseZrefWaler As Boolean, ByRef vpaZRef_Waler As Double, ByRef vpaIsAllDisplayed As Boolean, ByRef vpaIsInSelectedList As Boolean, ByRef vpaMainView As CountryLookup.ProjectModel, vFlagCheckView As Boolean)

            Dim tmpWaler As WalerAnalysis.Waler
            Dim tmpStrut As WalerAnalysis.Waler

            If vpaConn_WalerToWaler.Count = 0 Then Exit Sub


            ' The highlight flag is read once from MemberFlags and passed unchanged to every drawn
            ' connection.
            Dim blnHighlightStart As Boolean = UnitConversions.MemberFlags(BinaryResources.GetInt(71))

            ' Any exception stops drawing of the remaining connections and is discarded.
            Try
                'Connection Waler to Struts
                Dim Drawn As Boolean
                If vpaUseZrefWaler = True Then
                    For Each item In vpaConn_WalerToWaler

                        If item.STRUT_TAG_TYPE = BinaryResources.GetInt(0) Then
                            tmpWaler = WalerAnalysis.Waler.ReturnFromTag(vpaWales, item.WALER_TAG)
                            tmpStrut = WalerAnalysis.Waler.ReturnFromTag(vpaWales, item.STRUT_TAG)
                            ' A connection whose tags do not resolve to walers is skipped through
                            ' the empty Then branch. And evaluates both ReturnIsActive calls.
                            If tmpWaler Is Nothing Or tmpStrut Is Nothing Then
                            Else
                                If tmpWaler.ReturnIsActive(vpaStageListIDX) = True And tmpStrut.ReturnIsActive(vpaStageListIDX) = True Then

                                    ' Drawn is reset before each call; its value afterwards is not
                                    ' read here.
                                    Drawn = BinaryResources.GetInt(0)
                                    ConnectionLayout.ConnectionDrawer.DrawConnectionPlan(item, Drawn, vpaGraph, vpaConstructor, vpadX_CutnFill, vpadY_CutnFill, vpaStageListIDX, blnHighlightStart, vpaIsInSelectedList)

                                End If
                            End If

                        End If
                    Next

                Else


                    Dim tmpIDX As Integer
                    Dim tmpConn As ConnectionLayout.SteelConnection

                    If vFlagCheckView = True Then

                        ' IndexListD holds positions into vpaMainView.Ledgers rather than into
                        ' vpaConn_WalerToWaler.
                        For Each tmpIDX In vpaMainView.IndexListD


                            tmpConn = vpaMainView.Ledgers(tmpIDX)

                            If tmpConn.STRUT_TAG_TYPE = BinaryResources.GetInt(0) Then

                                Drawn = BinaryResources.GetInt(0)

                                ConnectionLayout.ConnectionDrawer.DrawConnectionPlan(tmpConn, Drawn, vpaGraph, vpaConstructor, vpadX_CutnFill, vpadY_CutnFill, vpaStageListIDX, blnHighlightStart, vpaIsInSelectedList)

                            End If


                        Next
                    Else

                        ' The main view's BaseElevation is the tolerance for comparing the waler's
                        ' elevation with vpaZRef_Waler.
                        Dim zRef_Conn As Double = vpaMainView.BaseElevation

                        For Each item In vpaConn_WalerToWaler

                            If item.STRUT_TAG_TYPE = BinaryResources.GetInt(0) Then
                                tmpWaler = WalerAnalysis.Waler.ReturnFromTag(vpaWales, item.WALER_TAG)
                                tmpStrut = WalerAnalysis.Waler.ReturnFromTag(vpaWales, item.STRUT_TAG)
                            Else
                                ' Continue For skips other tag types before the null check, so
                                ' waler and strut values from an earlier connection are never
                                ' reused.
                                Continue For
                            End If
                            If tmpWaler Is Nothing Or tmpStrut Is Nothing Then
                            Else
                                If tmpWaler.ReturnIsActive(vpaStageListIDX) = True And tmpStrut.ReturnIsActive(vpaStageListIDX) = True Then
                                    ' Only the waler's elevation is compared; the strut side's
                                    ' elevation is not checked.
                                    If GeometryHelpers.VAL_IsWithinTolerance(tmpWaler.Elevation, vpaZRef_Waler, zRef_Conn) = True Then
                                        Drawn = BinaryResources.GetInt(0)
                                        ConnectionLayout.ConnectionDrawer.DrawConnectionPlan(item, Drawn, vpaGraph, vpaConstructor, vpadX_CutnFill, vpadY_CutnFill, vpaStageListIDX, blnHighlightStart, vpaIsInSelectedList)
                                    End If
                                End If
                            End If

                        Next
                    End If

                End If
            Catch ex As Exception

            End Try


        End Sub

        ''' <summary>
        ''' Draws 3D struts by calling each strut's DrawPlan. With vpaUseZrefWaler, every strut in
        ''' the list is drawn with no activity or elevation check here. With vFlagCheckView, only
        ''' struts at the indices in IndexListA that are active at the clamped stage are drawn.
        ''' Otherwise every strut active at the clamped stage is drawn if IsWithinElevation accepts
        ''' it against vpaZRef_Waler with BaseElevation as tolerance.
        ''' </summary>
        Public Shared Sub DrawPlan_3DStruts(ByRef vpaGraph As Drawing.Graphics, ByRef vpaStageListIDX As Integer, ByRef vpa3DStrutList As List(Of StrutHelpers.Strut), ByRef vpaStrutNodes As List(Of NodeTools.Node), ByRef vpaConstructor As GraphDrawing2.GraphSettings, ByRef vpaStage As ProjectInfoHelper.ProjectInfo2, ByRef vpaX_ref As Integer, ByRef vpaY_ref As Integer, ByRef vpaX_Zoom As Double, ByRef vpaY_Zoom As Double, ByRef vpadX_CutnFill As Double, ByRef vpadY_CutnFill As Double, ByRef vpaWales As List(Of WalerAnalysis.Waler), ByRef vpaWalls As List(Of WallModel.WallPerimeter), ByRef vpaConn_3DStrut_to_Corner_List As List(Of Perimeters2.Perimeter), ByRef vpaConn_WalerToStrut_List As List(Of GeometryHelpers.NodeWithLayers), ByRef vpaUseZrefWaler As Boolean, ByRef vpaZRef_Waler As Double, ByRef vpaStrutOVPFlags() As Boolean, ByRef vpaDrawStrutCapOVPs As Boolean, ByRef vpaDrawWaleOVPs As Boolean, ByRef vpaDrawStrutOVPs As Boolean, ByRef vpaMainView As CountryLookup.ProjectModel, vFlagCheckView As Boolean)

            Dim idxItem As Integer
            ' tmpZ starts at zero and is passed in two argument positions of DrawPlan; it is not
            ' assigned anywhere in this method.
            Dim tmpZ As Double
            Dim Xtolerance As Double
            Xtolerance = vpaMainView.BaseElevation

            If vpaUseZrefWaler = True Then

                Try
                    For idxItem = BinaryResources.GetInt(1) To vpa3DStrutList.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                        vpa3DStrutList(idxItem).DrawPlan(vpaStageListIDX, tmpZ, vpaGraph, vpaStrutNodes, vpaConstructor, vpaStage, vpaX_ref, vpaY_ref, vpaX_Zoom, vpaY_Zoom, vpadX_CutnFill, vpadY_CutnFill, tmpZ, BinaryResources.GetDouble(8), BinaryResources.GetInt(0), vpaWales, vpaWalls, vpaConn_3DStrut_to_Corner_List, vpaConn_WalerToStrut_List, vpaStrutOVPFlags, vpaDrawStrutCapOVPs, vpaDrawWaleOVPs, vpaDrawStrutOVPs, vpaMainView)

                    Next
                Catch ex As Exception

                End Try

            Else

                If vFlagCheckView = True Then

                    ' This loop has no Try, so an exception here reaches the caller, while the
                    ' other two modes discard it.
                    For idxItem = BinaryResources.GetInt(1) To vpaMainView.IndexListA.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                        Dim ItemID As Integer = vpaMainView.IndexListA(idxItem)


                        Dim idxLayer As Integer
                        ' This is the same clamp as for walers: a stage index past IsActive's
                        ' upper bound uses the last stored entry.
                        idxLayer = Math.Min(vpaStageListIDX, vpa3DStrutList(ItemID).IsActive.GetUpperBound(BinaryResources.GetInt(1)))
                        If vpa3DStrutList(ItemID).IsActive(idxLayer) = False Then Continue For

                        vpa3DStrutList(ItemID).DrawPlan(vpaStageListIDX, tmpZ, vpaGraph, vpaStrutNodes, vpaConstructor, vpaStage, vpaX_ref, vpaY_ref, vpaX_Zoom, vpaY_Zoom, vpadX_CutnFill, vpadY_CutnFill, tmpZ, BinaryResources.GetDouble(8), BinaryResources.GetInt(0), vpaWales, vpaWalls, vpaConn_3DStrut_to_Corner_List, vpaConn_WalerToStrut_List, vpaStrutOVPFlags, vpaDrawStrutCapOVPs, vpaDrawWaleOVPs, vpaDrawStrutOVPs, vpaMainView)

                    Next

                    ' Exit Sub keeps check-view mode from falling through to the full-list loop
                    ' below.
                    Exit Sub

                End If

                Try
                    For idxItem = BinaryResources.GetInt(1) To vpa3DStrutList.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Dim idxLayer As Integer
                        idxLayer = Math.Min(vpaStageListIDX, vpa3DStrutList(idxItem).IsActive.GetUpperBound(BinaryResources.GetInt(1)))
                        If vpa3DStrutList(idxItem).IsActive(idxLayer) = True Then

                            ' Only struts that pass both the stage activity test and the elevation
                            ' test reach DrawPlan in this mode.
                            If vpa3DStrutList(idxItem).IsWithinElevation(vpaWales, vpaZRef_Waler, Xtolerance, vpa3DStrutList) = True Then

                                vpa3DStrutList(idxItem).DrawPlan(vpaStageListIDX, tmpZ, vpaGraph, vpaStrutNodes, vpaConstructor, vpaStage, vpaX_ref, vpaY_ref, vpaX_Zoom, vpaY_Zoom, vpadX_CutnFill, vpadY_CutnFill, tmpZ, BinaryResources.GetDouble(8), BinaryResources.GetInt(0), vpaWales, vpaWalls, vpaConn_3DStrut_to_Corner_List, vpaConn_WalerToStrut_List, vpaStrutOVPFlags, vpaDrawStrutCapOVPs, vpaDrawWaleOVPs, vpaDrawStrutOVPs, vpaMainView)

                            End If

                        End If

                    Next
                Catch ex As Exception

                End Try
            End If

        End Sub

    End Class
End Module
