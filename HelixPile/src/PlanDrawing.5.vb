Imports System.Drawing.Drawing2D

Partial Module PlanDrawing


    Partial Public Class PlanRenderer


        ''' <summary>
        ''' Draws supports in plan view for one construction stage. DrawPlan_3DAnchors works in one
        ''' of two modes. When the 3D flag is set, it draws each visible anchor of the project model
        ''' that is active at the stage. Otherwise it walks the support list, keeps the active
        ''' supports that are either selected or start near the cut elevation, and for each one
        ''' draws bars between two perimeters, repeats the support along a waler at its spacing, or
        ''' draws it once. DrawPlan_Raker turns a raker's offset and free length into screen
        ''' coordinates, draws its strut member (single or doubled), then overlays the raker line,
        ''' unbraced-length marks and a prestress label.
        ''' </summary>
        Public Shared Sub DrawPlan_3DAnchors(ByRef g As System.Drawing.Graphics, ByRef DrawIndex As Integer, ByRef supp As List(Of AnchorModule2.Anchor), ByRef PR() As Calculations.Tieback, ByRef SP() As SummaryTableBuilder.DesignSection, ByRef WP As List(Of WallModel.WallPerimeter), ByRef WS As List(Of WalerAnalysis.Waler), ByRef IDSpace As List(Of NodeTools.Node), ByRef X_Start As Integer, ByRef Y_start As Integer, ByRef scale As Integer, ByRef textsize As GraphDrawing2.GraphSettings, ByVal projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef SegmentPoints As List(Of GeometryHelpers.NodeWithLayers), ByRef Selected() As Boolean, ByRef FindMinimum_SelectedSupport As Boolean, ByRef CutZ As Double, ByRef ProjInfo As CountryLookup.ProjectModel, ByRef DRAW_3D_Support_Anchors As Boolean)

            ' Only Diameter is set below, as strand diameter times strand count of the support's
            ' tieback slot, before the value is handed to the reinforcement drawing.
            Dim CAP As SlabDesign.Rebar

            ' Receive the point coordinates of the first waler's perimeter from
            ' PassPerimeter3D_ToPoints; xT, yT and zT below receive the second waler's perimeter.
            Dim xB() As Double = Nothing
            Dim yB() As Double = Nothing
            Dim zB() As Double = Nothing

            Dim xT() As Double = Nothing
            Dim yT() As Double = Nothing
            Dim zT() As Double = Nothing

            ' Filled by Find_PathIntervalPoints; ZPath_interval is passed to both calls, so the
            ' second call's output replaces the first's.
            Dim XPath_interval1() As Double = Nothing
            Dim YPath_interval1() As Double = Nothing
            Dim ZPath_interval() As Double = Nothing
            Dim XPath_interval2() As Double = Nothing
            Dim YPath_interval2() As Double = Nothing

            Dim i, j, k, n, N1, N2, dsi, spi As Integer
            ' Primary_END is reused: first as a design-section index into SP, then as the last
            ' repetition index of the draw loop; Secondary_START is the first repetition index and
            ' is set to 0 on every path.
            Dim Primary_END, Secondary_START, Secondary_END As Integer
            Dim SPCID, SubnodesONE, SubnodesTWO, V1_PI As Integer
            Dim P1 As Double
            Dim PEX As Double
            Dim K5, WS_INDX1 As Integer

            ' Scratch endpoints; when a segment end is flagged as variable only X, Y and Z are
            ' written, otherwise the variable is reassigned to the IDSpace node.
            Dim C0 As New NodeTools.Node(False)
            Dim C1 As New NodeTools.Node(False)
            Dim C2s As New NodeTools.Node(False)
            Dim C3s As New NodeTools.Node(False)

            Dim SimpleTester As Integer
            ' The project base elevation serves as the tolerance band around CutZ when deciding
            ' which supports sit at the cut level.
            Dim FindMinimum_Tolerance_of_Zcoordinate As Double = ProjInfo.BaseElevation

            Try
                ' An empty list gives NP = -1, so the support loop below never runs.
                Dim NP As Integer = supp.Count - 1

                If DRAW_3D_Support_Anchors Then

                    ' In this mode supp is ignored; anchors come from ProjInfo.Anchors through the
                    ' indices in VisibleAnchors.
                    For Each anchorIndex As Integer In ProjInfo.VisibleAnchors
                        Dim anchor As AnchorModule2.Anchor = ProjInfo.Anchors(anchorIndex)
                        ' Clamps the stage index to the last entry of IsActive, so later stages
                        ' reuse the last known state; e.g. DrawIndex 5 with four entries (upper
                        ' bound 3) checks entry 3.
                        SimpleTester = Math.Min(DrawIndex, anchor.IsActive.GetUpperBound(0))
                        If anchor.IsActive(SimpleTester) Then
                            ' Anchors are always drawn with repetition index 0, so one position
                            ' per anchor.
                            anchor.DrawPlan(g, PR, SP, IDSpace, 0, WS, DrawIndex, Y_start, scale, textsize, projectInfo, SimpleTester, Selected, WP, ProjInfo)
                        End If
                    Next

                Else

                    For j = 0 To NP
                        ' Activity here depends on the wall perimeters, walers and design
                        ' sections, not only on a stored flag.
                        If supp(j).SupportIsActive(DrawIndex, WP, WS, SP) Then

                            ' A selected-support flag draws every active support; otherwise only
                            ' those whose start Z lies within tolerance of CutZ are drawn.
                            If FindMinimum_SelectedSupport OrElse GeometryHelpers.VAL_IsWithinTolerance(supp(j).X_START.Z, CutZ, FindMinimum_Tolerance_of_Zcoordinate) Then 'also the range of begin group of supports at the same height is selected

                                ' A failure inside this block skips only the current support; the
                                ' loop continues with the next one.
                                Try

                                    If (supp(j).UseWale1() And supp(j).UseWale2() And supp(j).AutoGEN) AndAlso
                                        supp(j).WS_Index1 <> supp(j).WS_Index2 AndAlso
                                        (WS(supp(j).WS_Index1).UseWallSegment And WS(supp(j).WS_Index2).UseWallSegment) AndAlso
                                        (WP(WS(supp(j).WS_Index1).WP_Index).UsePerimeterOnly And WP(WS(supp(j).WS_Index2).WP_Index).UsePerimeterOnly) AndAlso
                                        WP(WS(supp(j).WS_Index1).WP_Index).PER_Index <> WP(WS(supp(j).WS_Index2).WP_Index).PER_Index Then

                                        ' Each waler's perimeter is flattened into coordinate
                                        ' arrays for the stage, using segment points for variable
                                        ' ends.
                                        PlanRenderer2.PassPerimeter3D_ToPoints(DrawIndex, ProjInfo.Perimeters(WP(WS(supp(j).WS_Index1).WP_Index).PER_Index), IDSpace, SegmentPoints, xB, yB, zB)
                                        PlanRenderer2.PassPerimeter3D_ToPoints(DrawIndex, ProjInfo.Perimeters(WP(WS(supp(j).WS_Index2).WP_Index).PER_Index), IDSpace, SegmentPoints, xT, yT, zT)

                                        ' Here Secondary_END holds the wall perimeter index of the
                                        ' first waler, used to reach its design section.
                                        Secondary_END = WS(supp(j).WS_Index1).WP_Index

                                        Primary_END = WP(Secondary_END).DS_Index
                                        SPCID = WS(supp(j).WS_Index1).SP_Index

                                        ' The bar drawn for this support takes its size from the
                                        ' total strand diameter of its slot.
                                        CAP.Diameter = ProjInfo.Slots(supp(j).TB_Index).Dstrand * ProjInfo.Slots(supp(j).TB_Index).Nstrands


                                        ' If the design section or support-layout lookup throws,
                                        ' the spacing falls back to a resource constant.
                                        Try
                                            PEX = SP(Primary_END).Supports2(SPCID).Spacing
                                        Catch ex As Exception
                                            'this is the case where arbitrary lines where used as walesegments
                                            PEX = BinaryResources.GetDouble(9)
                                        End Try


                                        SubnodesONE = xB.GetUpperBound(0)
                                        SubnodesTWO = yB.GetUpperBound(0)

                                        'make a pair of reinforcement points on each perimeter and then interpolate the bars between them

                                        GeometryHelpers.Find_PathIntervalPoints(xB, yB, supp(j).StartOffset, PEX, XPath_interval1, YPath_interval1, ZPath_interval, False)

                                        ' The second path starts at EndOffset and passes True as
                                        ' its last argument where the first passes False, so the
                                        ' two paths are built differently.
                                        GeometryHelpers.Find_PathIntervalPoints(xT, yT, supp(j).EndOffset, PEX, XPath_interval2, YPath_interval2, ZPath_interval, True)

                                        ' Sized to each path's point count and filled with the two
                                        ' walers' elevations inside the loop.
                                        Dim intervalYline(XPath_interval1.GetUpperBound(0)) As Double
                                        Dim intervalYEND(XPath_interval2.GetUpperBound(0)) As Double

                                        ' Bars are paired only up to the shorter path; e.g. paths
                                        ' with upper bounds 6 and 4 give k = 0..4, five bars, and
                                        ' the extra points on the longer path are not drawn.
                                        n = Math.Min(XPath_interval1.GetUpperBound(0), XPath_interval2.GetUpperBound(0))

                                        For k = 0 To n

                                            intervalYline(k) = WS(supp(j).WS_Index1).Elevation
                                            intervalYEND(k) = WS(supp(j).WS_Index2).Elevation

                                            ' Each bar joins the k-th point on the first perimeter
                                            ' to the k-th point on the second.
                                            WallStressCalculator.Draw_Reinforcement(g, textsize, CAP, XPath_interval1(k), XPath_interval2(k), YPath_interval1(k), YPath_interval2(k), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Y_start, scale, projectInfo.UnitSystem, projectInfo)

                                        Next

                                    ElseIf supp(j).UseWale1() And supp(j).AutoGEN Then

                                        ' A waler that is not on a wall segment is treated as the
                                        ' straight line between its start and end nodes.
                                        If WS(supp(j).WS_Index1).UseWallSegment = False Then

                                            N1 = WS(supp(j).WS_Index1).StartNodeId()
                                            N2 = WS(supp(j).WS_Index1).EndNodeId()

                                            ' Usable length is the plan distance minus the start
                                            ' offset; e.g. nodes at (0,0) and (6,8) with offset 1
                                            ' give 10 - 1 = 9.
                                            P1 = Math.Sqrt((IDSpace(N2).X - IDSpace(N1).X) ^ 2 + (IDSpace(N2).Y - IDSpace(N1).Y) ^ 2) - supp(j).StartOffset


                                            dsi = WS(supp(j).WS_Index1).WP_Index
                                            Primary_END = WP(dsi).DS_Index
                                            spi = WS(supp(j).WS_Index1).SP_Index
                                            ' Only a type-0 support layout with a non-negative
                                            ' index is repeated along the length; otherwise a
                                            ' single position is drawn.
                                            If (spi < 0) = False And SP(Primary_END).Supports2(spi).Type = 0 Then

                                                PEX = SP(Primary_END).Supports2(spi).Spacing
                                                Secondary_START = 0
                                                ' CInt rounds to nearest, ties to even; if the
                                                ' rounded count times spacing reaches the length,
                                                ' one is dropped. E.g. P1 = 9, PEX = 3 gives 3, 9 >=
                                                ' 9 so 2; P1 = 9, PEX = 2 gives 4.5, rounded to 4, 8
                                                ' < 9 so 4 stays.
                                                Primary_END = CInt(P1 / PEX)
                                                If Primary_END * PEX >= P1 Then
                                                    Primary_END = Primary_END - 1
                                                End If

                                                ' With a second node and waler, the count is also
                                                ' capped by how many spacings fit on the second
                                                ' waler after its end offset.
                                                If supp(j).UseNode2() And supp(j).UseWale2() Then

                                                    N1 = WS(supp(j).WS_Index2).StartNodeId()
                                                    N2 = WS(supp(j).WS_Index2).EndNodeId()

                                                    V1_PI = CInt((Math.Sqrt((IDSpace(N2).X - IDSpace(N1).X) ^ 2 + (IDSpace(N2).Y - IDSpace(N1).Y) ^ 2) - supp(j).EndOffset) / PEX - BinaryResources.GetDouble(9))

                                                    ' The smaller of the two counts wins, so no
                                                    ' repetition runs past either waler.
                                                    Primary_END = Math.Min(Primary_END, V1_PI)

                                                End If

                                            Else

                                                ' Non-repeating layouts still read the spacing, but
                                                ' the range collapses to index 0 alone.
                                                PEX = SP(Primary_END).Supports2(spi).Spacing
                                                Secondary_START = 0
                                                Primary_END = 0

                                            End If


                                            ' Clamping keeps at least one draw; e.g. P1 = -1, PEX
                                            ' = 2 gives CInt(-0.5) = 0, then 0 >= -1 drops it to
                                            ' -1, and this raises it back to 0.
                                            Secondary_START = Math.Max(Secondary_START, 0)
                                            Primary_END = Math.Max(Primary_END, 0)

                                            SPCID = supp(j).TB_Index

                                            ' Same stage clamp as for anchors, so supports with a
                                            ' shorter activity history still draw.
                                            SimpleTester = Math.Min(DrawIndex, supp(j).IsActive.GetUpperBound(0))

                                            ' One DrawPlan call per repetition index, from the
                                            ' first to the last that fits.
                                            For i = Secondary_START To Primary_END
                                                supp(j).DrawPlan(g, PR, SP, IDSpace, i, WS, DrawIndex, Y_start, scale, textsize, projectInfo, SimpleTester, Selected, WP, ProjInfo)
                                            Next

                                        Else

                                            ' A waler on a wall segment repeats the support
                                            ' separately along every segment of its wall
                                            ' perimeter; any exception ends the segment loop for
                                            ' this support silently.
                                            Try

                                                WS_INDX1 = supp(j).WS_Index1

                                                Secondary_END = WS(WS_INDX1).WP_Index

                                                For K5 = 0 To WP(Secondary_END).SEGS.Count - 1
                                                    N1 = WP(Secondary_END).SEGS(K5).StartPT.NodeIndex
                                                    N2 = WP(Secondary_END).SEGS(K5).EndPT.NodeIndex

                                                    ' Variable segment ends take X and Y from
                                                    ' SegmentPoints and Z from the waler elevation
                                                    ' instead of a fixed node.
                                                    If WP(Secondary_END).SEGS(K5).IsVar1 = False Then
                                                        C0 = IDSpace(N1)
                                                    Else
                                                        C0.X = SegmentPoints(N1).X
                                                        C0.Y = SegmentPoints(N1).Y
                                                        C0.Z = WS(WS_INDX1).Elevation
                                                    End If

                                                    If WP(Secondary_END).SEGS(K5).IsVar2 = False Then
                                                        C1 = IDSpace(N2)
                                                    Else
                                                        C1.X = SegmentPoints(N2).X
                                                        C1.Y = SegmentPoints(N2).Y
                                                        C1.Z = WS(WS_INDX1).Elevation
                                                    End If


                                                    ' Each segment's own plan length, less the start
                                                    ' offset, sets how many repetitions it gets.
                                                    P1 = Math.Sqrt((C1.X - C0.X) ^ 2 + (C1.Y - C0.Y) ^ 2) - supp(j).StartOffset


                                                    dsi = WS(WS_INDX1).WP_Index
                                                    Primary_END = WP(dsi).DS_Index
                                                    spi = WS(WS_INDX1).SP_Index
                                                    ' Same type-0 rule as the node-to-node case, applied
                                                    ' per segment.
                                                    If (spi < 0) = False And SP(Primary_END).Supports2(spi).Type = 0 Then

                                                        PEX = SP(Primary_END).Supports2(spi).Spacing
                                                        Secondary_START = 0
                                                        Primary_END = CInt(P1 / PEX)
                                                        If Primary_END * PEX >= P1 Then
                                                            Primary_END = Primary_END - 1
                                                        End If

                                                        If supp(j).UseNode2() And supp(j).UseWale2() Then

                                                            ' The second waler's end nodes are looked up, but
                                                            ' the variable-end flags tested below come from
                                                            ' segment K5 of the first waler's perimeter.
                                                            N1 = WS(supp(j).WS_Index2).StartNodeId()
                                                            N2 = WS(supp(j).WS_Index2).EndNodeId()

                                                            If WP(dsi).SEGS(K5).IsVar1 = False Then
                                                                C2s = IDSpace(N1)
                                                            Else
                                                                C2s.X = SegmentPoints(N1).X
                                                                C2s.Y = SegmentPoints(N1).Y
                                                                C2s.Z = WS(supp(j).WS_Index2).Elevation
                                                            End If

                                                            If WP(dsi).SEGS(K5).IsVar2 = False Then
                                                                C3s = IDSpace(N2)
                                                            Else
                                                                C3s.X = SegmentPoints(N2).X
                                                                C3s.Y = SegmentPoints(N2).Y
                                                                C3s.Z = WS(supp(j).WS_Index2).Elevation
                                                            End If

                                                            ' Count that fits on the second waler: its length
                                                            ' minus EndOffset over the spacing, less a resource
                                                            ' constant, rounded by CInt.
                                                            V1_PI = CInt((Math.Sqrt((C3s.X - C2s.X) ^ 2 + (C3s.Y - C2s.Y) ^ 2) - supp(j).EndOffset) / PEX - BinaryResources.GetDouble(9))

                                                            Primary_END = Math.Min(Primary_END, V1_PI)

                                                        End If

                                                    Else

                                                        PEX = SP(Primary_END).Supports2(spi).Spacing
                                                        Secondary_START = 0
                                                        Primary_END = 0
                                                    End If


                                                    Secondary_START = Math.Max(Secondary_START, 0)
                                                    ' Clamped as above so each segment draws at least
                                                    ' once.
                                                    Primary_END = Math.Max(Primary_END, 0)


                                                    SPCID = supp(j).TB_Index


                                                    For i = Secondary_START To Primary_END

                                                        ' DrawPlan_Single receives the segment's own
                                                        ' endpoints, so each repetition is placed along that
                                                        ' segment rather than along the waler's nodes.
                                                        supp(j).DrawPlan_Single(g, PR, SP, C0, C1, i, WS, DrawIndex, Y_start, scale, textsize, projectInfo, ProjInfo)

                                                    Next
                                                Next

                                            Catch ex As Exception

                                            End Try

                                        End If

                                    Else

                                        ' Any other support type or configuration is drawn once at
                                        ' index 0 with the clamped stage.
                                        SimpleTester = Math.Min(DrawIndex, supp(j).IsActive.GetUpperBound(0))
                                        supp(j).DrawPlan(g, PR, SP, IDSpace, 0, WS, DrawIndex, Y_start, scale, textsize, projectInfo, SimpleTester, Selected, WP, ProjInfo)

                                    End If

                                Catch ex As Exception

                                End Try

                            End If
                        End If
                    Next j

                End If

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Draws one raker for a stage: the strut member in plan when active, then its side-view
        ''' line, unbraced marks and prestress label when the plan angle differs from a resource
        ''' constant.
        ''' </summary>
        Public Shared Sub DrawPlan_Raker(ByRef g As System.Drawing.Graphics, ByRef supp As SoilReinforcement.Support, ByRef BMbase As StrutFunctions.StrutSection, ByRef index_stage As Integer, ByVal X_Start As Integer, ByVal Y_Start As Integer, ByRef y As Double, ByRef tx As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef r As SummaryTableBuilder.DesignSection, ByRef x As Double, ByRef PlanAngle As Double, ByRef project As CountryLookup.ProjectModel)

            Dim StrutIndex As Integer

            Dim plainBr As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.DimGray)


            Dim whiteBr As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.DimGray)

            ' World-to-pixel scale factors from the graph settings.
            Dim total_dX As Double = tx.XScale
            Dim total_dY As Double = tx.YScale

            Dim rakerlx_Ex_max As Integer
            Dim rakerlx_Ex_min As Integer

            Dim dsZERO As Double
            Dim dirY As Double

            Dim t As String
            Dim lenTextX As Single
            Dim cntY1, cntY2 As Single

            Dim colorBrush As SolidBrush = New SolidBrush(System.Drawing.Color.LightGray)


            ' rakerlx_Ex_min and rakerlx_Ex_max start as axis sign multipliers (+1 or -1), with
            ' dsZERO and dirY as the matching origins; both are later reused as pixel half-widths.
            If tx.ReverseXAxis = False Then
                rakerlx_Ex_min = 1
                dsZERO = tx.Xmin
            Else
                rakerlx_Ex_min = -1
                dsZERO = tx.Xmax
            End If


            ' DrawCurve flips the vertical axis and moves its origin to Ymax.
            If tx.DrawCurve = False Then
                rakerlx_Ex_max = 1
                dirY = tx.Ymin
            Else
                rakerlx_Ex_max = -1
                dirY = tx.Ymax
            End If


            ' E.g. X_Start 100, BaseOffset 5, Xmin 0, sign 1, XScale 20 gives x0 = 200.
            Dim x0 As Integer = CInt(X_Start + (supp.BaseOffset - dsZERO) * rakerlx_Ex_min * total_dX)
            Dim y0 As Integer = CInt(Y_Start + (y - dirY) * rakerlx_Ex_max * total_dY)

            ' The far end moves back by the horizontal projection of the free length; the angle is
            ' scaled by the ratio of two resource constants before the cosine, and y1 = y0 keeps
            ' the line horizontal.
            Dim x1 As Integer = CInt(X_Start + (supp.BaseOffset - supp.Lfree * Math.Cos(supp.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - dsZERO) * rakerlx_Ex_min * total_dX)
            Dim y1 As Integer = y0


            Dim xi, xc As Double
            ' Span multiplies the x scale to give the beam drawing its section scale.
            Dim SCL As Double = projectInfo.Span
            Dim beamX As Double
            Dim beamY As Double
            Dim ds_p As SteelBeamXml.SteelBeamSection
            ds_p = Nothing
            Dim ang As Double
            Dim Point1 As NodeTools.Node = New NodeTools.Node(False)
            Dim Point2 As NodeTools.Node = New NodeTools.Node(False)
            Dim Center_Point1 As NodeTools.Node = New NodeTools.Node(False)
            Dim Center_Point2 As NodeTools.Node = New NodeTools.Node(False)
            Dim scaleX, scaleSpan As Double
            Dim cntX, cntY0, cntY_1 As Integer

            ' The strut member is drawn only at stages where the raker is active.
            If supp.IsActive(index_stage) Then


                Point1.X = x
                Point1.Y = y

                scaleX = tx.XScale
                scaleSpan = scaleX * SCL

                ' Fills ds_p with the section of the chosen corner; its rotation sets the drawn
                ' orientation.
                StrutFunctions.Pass_Strut_To_Beam(project.Corners(StrutIndex), ds_p)
                ang = project.Corners(StrutIndex).BeamData.Rotation


                If Not project.Corners(StrutIndex).IsDoubleMember Then

                    ' Single member: runs from (x, y) along PlanAngle for the horizontal
                    ' projection of the free length.
                    Point2.X = x + supp.Lfree * Math.Cos(PlanAngle) * Math.Cos(supp.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    Point2.Y = y + supp.Lfree * Math.Sin(PlanAngle) * Math.Cos(supp.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

                    PlanRenderer2.DrawPlan_Beam(g, ds_p, X_Start, Y_Start, tx, scaleX, scaleSpan, Point1, Point2, ang, BinaryResources.GetDouble(8), False, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Nothing, System.Drawing.Brushes.Crimson, True)

                Else
                    'double strut: draw both members offset from the centre line

                    Point1.X = x + project.Corners(StrutIndex).Hspace * BinaryResources.GetDouble(17) * Math.Sin(PlanAngle)
                    ' (sin, -cos) is perpendicular to the plan direction (cos, sin), so this
                    ' shifts the member sideways by Hspace times a resource factor.
                    Point1.Y = y - project.Corners(StrutIndex).Hspace * BinaryResources.GetDouble(17) * Math.Cos(PlanAngle)


                    Point2.X = x + supp.Lfree * Math.Cos(PlanAngle) * Math.Cos(supp.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + project.Corners(StrutIndex).Hspace * BinaryResources.GetDouble(17) * Math.Sin(PlanAngle)
                    Point2.Y = y + supp.Lfree * Math.Sin(PlanAngle) * Math.Cos(supp.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - project.Corners(StrutIndex).Hspace * BinaryResources.GetDouble(17) * Math.Cos(PlanAngle)
                    PlanRenderer2.DrawPlan_Beam(g, ds_p, X_Start, Y_Start, tx, scaleX, scaleSpan, Point1, Point2, ang, BinaryResources.GetDouble(8), False, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Nothing, System.Drawing.Brushes.Crimson, True)


                    ' The second member uses the opposite sign, mirroring the first across the
                    ' centre line.
                    Center_Point1.X = x - project.Corners(StrutIndex).Hspace * BinaryResources.GetDouble(17) * Math.Sin(PlanAngle)
                    Center_Point1.Y = y + project.Corners(StrutIndex).Hspace * BinaryResources.GetDouble(17) * Math.Cos(PlanAngle)


                    Center_Point2.X = x + supp.Lfree * Math.Cos(PlanAngle) * Math.Cos(supp.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - project.Corners(StrutIndex).Hspace * BinaryResources.GetDouble(17) * Math.Sin(PlanAngle)
                    Center_Point2.Y = y + supp.Lfree * Math.Sin(PlanAngle) * Math.Cos(supp.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + project.Corners(StrutIndex).Hspace * BinaryResources.GetDouble(17) * Math.Cos(PlanAngle)
                    PlanRenderer2.DrawPlan_Beam(g, ds_p, X_Start, Y_Start, tx, scaleX, scaleSpan, Center_Point1, Center_Point2, ang, BinaryResources.GetDouble(8), False, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Nothing, System.Drawing.Brushes.Crimson, True)

                    ' The braces need both members' endpoints, so this runs after both are
                    ' computed.
                    DrawPlan_StrutFlangeBracesDoubleStrut(g, project.Corners(StrutIndex), X_Start, Y_Start, tx, scaleX, scaleSpan, Point1, Point2, Center_Point1, Center_Point2)

                End If

            End If


            If PlanAngle <> BinaryResources.GetDouble(10) Then

                ' Type 0 uses depth and clear depth when flat, else flange width and web
                ' thickness; type 1 uses depth and D - 2tP; any other type leaves both at zero.
                If BMbase.BeamData.Type = 0 Then
                    If BMbase.BeamData.IsFlat = True Then
                        beamX = BMbase.BeamData.D
                        beamY = (BMbase.BeamData.D - 2 * BMbase.BeamData.tf)
                    Else
                        beamX = BMbase.BeamData.bf
                        beamY = BMbase.BeamData.tw
                    End If
                ElseIf BMbase.BeamData.Type = 1 Then
                    beamX = BMbase.BeamData.D
                    beamY = (BMbase.BeamData.D - 2 * BMbase.BeamData.tP)
                End If


                ' Default style for an inactive raker: dashed dim gray.
                plainBr.Color = System.Drawing.Color.DimGray
                plainBr.DashStyle = DashStyle.Dash

                If supp.IsActive(index_stage) Then
                    plainBr.DashStyle = DashStyle.Solid
                    whiteBr.DashStyle = DashStyle.Dash
                    plainBr.Color = System.Drawing.Color.Black
                    whiteBr.Color = System.Drawing.Color.Black

                    ' The pen width takes beamX directly, in section units, without screen
                    ' scaling.
                    plainBr.Width = CSng(beamX)

                    ' Sign multipliers become half-widths in pixels: half the section dimension
                    ' times span times the vertical scale.
                    rakerlx_Ex_min = CInt(beamY * SCL / 2 * total_dY)

                    rakerlx_Ex_max = CInt(beamX * SCL / 2 * total_dY)

                Else
                    ' Inactive rakers get a thinner dashed line, its width reduced by a constant
                    ' but not below a floor.
                    plainBr.Width = Math.Max(plainBr.Width - BinaryResources.GetFloat(2), BinaryResources.GetFloat(0))
                    g.DrawLine(plainBr, x0, y0, x1, y1)

                End If

                If supp.IsActive(index_stage) Then


                    ' For active rakers a white line is drawn along the raker axis.
                    plainBr.Width = BinaryResources.GetFloat(0)
                    plainBr.Color = System.Drawing.Color.White
                    g.DrawLine(plainBr, x0, y0, x1, y1)


                    If supp.UseCustomUnbraced Then


                        plainBr.Color = System.Drawing.Color.Green
                        plainBr.Width = BinaryResources.GetFloat(2)

                        ' Marks step from x0 toward x1; rightward steps are floored at a constant,
                        ' leftward steps are negative so the For loops count down.
                        If x1 > x0 Then

                            xi = Math.Max(supp.LuV, BinaryResources.GetDouble(9)) * total_dX
                            xc = Math.Max(supp.LuH, BinaryResources.GetDouble(9)) * total_dX

                        Else
                            xi = (-supp.LuV * total_dX)
                            xc = (-supp.LuH * total_dX)

                        End If


                        'tick marks across the raker at the vertical unbraced length, circles at the horizontal one
                        cntY0 = y0 - BinaryResources.GetInt(17)
                        ' Tick ends sit above and below the raker line at fixed pixel offsets.
                        cntY_1 = y0 - BinaryResources.GetInt(3)
                        cntY1 = y0 + BinaryResources.GetInt(3)
                        cntY2 = y0 + BinaryResources.GetInt(17)

                        ' A zero step would make the For loop never end, so the marks are skipped
                        ' instead.
                        If CInt(xi) <> 0 Then
                            For cntX = x0 To x1 Step CInt(xi)
                                g.DrawLine(plainBr, cntX, cntY0, cntX, cntY_1)
                                g.DrawLine(plainBr, CSng(cntX), cntY1, CSng(cntX), cntY2)
                            Next
                        End If

                        If CInt(xc) <> 0 Then
                            For cntX = x0 To x1 Step CInt(xc)
                                ' Circles mark each horizontal unbraced-length step along the
                                ' raker.
                                g.DrawEllipse(plainBr, cntX - BinaryResources.GetInt(3), y0 - BinaryResources.GetInt(3), BinaryResources.GetInt(15), BinaryResources.GetInt(15))
                            Next
                        End If

                    End If

                End If

                ' The label shows prestress per unit spacing, rounded; e.g. 300 over spacing 2
                ' gives "Pr = 150 kN" when the unit system is 1, kips otherwise.
                If supp.IsPrestressed(index_stage) Then

                    Dim f As System.Drawing.Font = New System.Drawing.Font("Arial", BinaryResources.GetFloat(8), System.Drawing.FontStyle.Bold)


                    If r.Geometry.UnitSystem = 1 Then
                        t = "Pr = " & CStr(Math.Round(supp.Prestress(index_stage) / supp.Spacing)) & " kN"
                    Else
                        t = "Pr = " & CStr(Math.Round(supp.Prestress(index_stage) / supp.Spacing)) & " kips"
                    End If


                    ' Centres the label by moving left in proportion to its character count, and
                    ' places it above the line by a resource offset.
                    lenTextX = CSng((x0 + x1) / 2 - t.Length * BinaryResources.GetInt(16))
                    Dim lenTextY As Integer = CInt((y0 + y1) / 2 - BinaryResources.GetDouble(95))
                    g.DrawString(t, f, colorBrush, lenTextX, lenTextY)

                End If

            End If


        End Sub

    End Class


End Module
