' Derives pore water pressures at the points of a wall's line segments from a flow net held in a
' two-dimensional FlowNode grid, and also drives a finite-difference flow solution between two
' walls. U_Wall_FlowNet_RT asks U_Point_FlowNet_RT_Wall for each segment point, writing into the
' segment's up array for the stage. It then lets Refine_RT_U_wall fill remaining gaps, and only
' after that copies values inside the wall's elevation band into the solver's WaterPressureO or
' WaterPressureP by level index. Points are marked as missing with the value from
' BinaryResources.GetDouble(8), which the calculation, the gap filling and the copy all share.
' Solve_FiniteDifferenceFlow_2WALLS builds the grid, marks its active nodes, iterates, and then
' places pressures and flows, and its ck flag tells whether the run got through.
Partial Module FlowBoundaryHelpers
    ''' <summary>
    ''' Fills wall.LineSegments(...).up for one stage and then copies those pressures into the
    ''' solver's left-side (O) or right-side (P) arrays at each matching wall level.
    ''' </summary>
    Public Sub U_Wall_FlowNet_RT(ByRef stageIndex As Integer, ByRef wall As WallStressCalculator.WallData, ByRef solver As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings,
                    ByRef options As AnalysisOptions, ByRef flowIndex As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef flow As FlowSettings,
                    ByRef retainingWall As WallAnalysis.RetainingWall, ByRef model As CountryLookup.ProjectModel)
        Dim seg As Integer, pnt As Integer, segCount As Integer
        Dim pointCount As Integer
        Dim pressure As Double
        ' wallX splits each point between options.Z and options.PrimaryValue when choosing the
        ' water level. It starts at the solver's RES.x.
        Dim wallX As Double = solver.RES.x
        Dim xLeft As Double, xRight As Double
        Dim yFirst As Double, yLast As Double
        Dim topLevel As Double, bottomLevel As Double
        Dim levelIndex As Integer
        Dim yCheck As Double, xMid As Double
        segCount = wall.LineSegments.GetUpperBound(0)
        ' When node 1 and the node at index BinaryResources.GetInt(3) share a Y, wallX is pushed
        ' right to at least that node's X, and never moved left.
        If wall.NodeY(1) = wall.NodeY(BinaryResources.GetInt(3)) Then
            wallX = Math.Max(wallX, wall.NodeX(BinaryResources.GetInt(3)))
        End If
        ' Only points whose Y lies between RES.Top and RES.Top minus RES.L, inclusive, are later
        ' copied into the solver arrays.
        topLevel = solver.RES.Top
        bottomLevel = solver.RES.Top - solver.RES.L
        For seg = 0 To segCount
            ' Segments without point arrays are skipped, both here and in the copy loop.
            If Not wall.LineSegments(seg).xp Is Nothing Then
                pointCount = wall.LineSegments(seg).xp.GetUpperBound(0)
                For pnt = 0 To pointCount
                    ' A failed point calculation stores the missing-value marker rather than
                    ' stopping the loop, so Refine_RT_U_wall can still try to fill that point from
                    ' its neighbours.
                    Try
                        pressure = U_Point_FlowNet_RT_Wall(stageIndex, wall, retainingWall, stage, wallX, stage.ReferenceFactors, wall.LineSegments(seg).xp(pnt), wall.LineSegments(seg).yp(pnt), options, flowIndex, projectInfo, flow, model)
                        wall.LineSegments(seg).up(pnt, stageIndex) = pressure
                    Catch ex As Exception
                        pressure = BinaryResources.GetDouble(8)
                        wall.LineSegments(seg).up(pnt, stageIndex) = BinaryResources.GetDouble(8)
                    End Try
                Next
            End If
        Next
        ' This must run before the copy below, so that gaps filled by interpolation reach
        ' WaterPressureO and WaterPressureP. It is given the adjusted wallX.
        Refine_RT_U_wall(stageIndex, wall, options, wallX)
        Dim iyp As Integer
        For seg = 0 To segCount
            If Not wall.LineSegments(seg).yp Is Nothing Then
                iyp = wall.LineSegments(seg).yp.GetUpperBound(0)
                ' Segments whose first and last Y are equal are not copied at all.
                If wall.LineSegments(seg).yp(0) <> wall.LineSegments(seg).yp(iyp) Then
                    yFirst = wall.LineSegments(seg).yp(0)
                    yLast = wall.LineSegments(seg).yp(iyp)
                    ' After the swap, yFirst is the lower end and yLast the upper end of the
                    ' segment.
                    If yFirst > yLast Then
                        GeometryHelpers.SwapValues(yLast, yFirst)
                    End If
                    For pnt = 0 To iyp
                        Try
                            ' Points still carrying the missing-value marker after refinement are
                            ' skipped, so they never overwrite solver values.
                            If wall.LineSegments(seg).up(pnt, stageIndex) = BinaryResources.GetDouble(8) Then Continue For
                            If wall.LineSegments(seg).yp(pnt) <= topLevel And wall.LineSegments(seg).yp(pnt) >= bottomLevel Then
                                yCheck = wall.LineSegments(seg).yp(pnt)
                                ' A point at either end elevation is shifted by a separate offset
                                ' before the x-limit lookup, so the lookup is not made exactly at
                                ' a segment end.
                                If yCheck = yFirst Then
                                    yCheck = yCheck + BinaryResources.GetDouble(241)
                                End If
                                If yCheck = yLast Then
                                    yCheck = yCheck + BinaryResources.GetDouble(451)
                                End If
                                If WallStressCalculator.Find_RT_Xlimits_AtEL(wall, yCheck, xLeft, xRight) Then
                                    xMid = BinaryResources.GetDouble(17) * (xLeft + xRight)
                                    ' The level index is looked up from the point's own Y, not the
                                    ' shifted yCheck. A negative index means no matching level,
                                    ' and the point is dropped.
                                    levelIndex = WallDesign.Find_iAtEL(solver, wall.LineSegments(seg).yp(pnt))
                                    If levelIndex >= 0 Then
                                        ' Points at or left of the midpoint value built from the
                                        ' two x-limits go to WaterPressureO, and points right of
                                        ' it go to WaterPressureP.
                                        If wall.LineSegments(seg).xp(pnt) <= xMid Then
                                            solver.WaterPressureO(levelIndex, stageIndex) = wall.LineSegments(seg).up(pnt, stageIndex)
                                        Else
                                            solver.WaterPressureP(levelIndex, stageIndex) = wall.LineSegments(seg).up(pnt, stageIndex)
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the pressure at one point. Between the water level and the ground surface it is a
    ''' hydrostatic product. Above the water level it is the missing-value marker. Below the water
    ''' level it is interpolated from active grid nodes, and if no rule matches it stays the marker.
    ''' </summary>
    Public Function U_Point_FlowNet_RT_Wall(ByVal stageIndex As Integer, ByRef wall As WallStressCalculator.WallData, ByRef retainingWall As WallAnalysis.RetainingWall, ByRef stage As StageListHelpers.StageSettings,
                                   ByRef wallX As Double, ByRef nodes As FlowNode(,), ByVal pointX As Double, ByVal pointY As Double,
                                   ByRef options As AnalysisOptions, ByVal flowIndex As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByVal flow As FlowSettings,
                                   ByRef model As CountryLookup.ProjectModel) As Double
        Dim i2(), j2() As Integer
        Dim x2(), y2(), v2(), d2() As Double
        Dim tempdouble As Double = BinaryResources.GetDouble(8)
        Dim ncol2 As Integer = nodes.GetUpperBound(1)
        Dim nrow2 As Integer = nodes.GetUpperBound(0)
        Dim m2 As Integer, n2 As Integer, nn As Integer, n As Integer
        ' topfreesurf is the surface elevation at pointX for this stage. The hydrostatic branch
        ' needs pointY at or above it.
        Dim topfreesurf As Double = SurfaceCalculations.Y_Surface(stageIndex, pointX, stage, retainingWall, model, False)
        Dim zwT As Double
        If pointX <= wallX Then
            zwT = options.Z
        Else
            zwT = options.PrimaryValue
        End If
        ' Example: zwT = 10, pointY = 7, flow.Height = 9.81 and Gap = 1 give 3 × 9.81 × 1 = 29.43.
        If pointY <= zwT And pointY >= topfreesurf Then
            'free-surface node, calculate flow
            tempdouble = (zwT - pointY) * flow.Height * projectInfo.Gap
        Else
            If pointY >= zwT Then
                'node is above the free-surface
                tempdouble = BinaryResources.GetDouble(8)
            Else
                'node is below the water table
                nn = -1
                ' Rows 0 to nrow2-1 and columns 1 to ncol2 are scanned, so the last row and column
                ' 0 are never candidates here.
                For m2 = 0 To nrow2 - 1
                    For n2 = 1 To ncol2
                        If nodes(m2, n2).IsTop Then 'node is active
                            nn = nn + 1
                            ' The parallel arrays grow by one for each active node. Entry nn holds
                            ' its grid indices, coordinates, Cross value and distance to the
                            ' point.
                            ReDim Preserve i2(nn), j2(nn)
                            ReDim Preserve x2(nn), y2(nn), v2(nn), d2(nn)
                            i2(nn) = m2
                            j2(nn) = n2
                            x2(nn) = nodes(m2, n2).X
                            y2(nn) = nodes(m2, n2).Y
                            v2(nn) = nodes(m2, n2).Cross
                            d2(nn) = Math.Sqrt((pointX - x2(nn)) ^ 2 + (pointY - y2(nn)) ^ 2)
                        End If
                    Next
                Next
                ' A node lying exactly on the point supplies its Cross value directly.
                For m2 = 0 To nn
                    If x2(m2) = pointX And y2(m2) = pointY Then
                        tempdouble = v2(m2)
                        GoTo 62
                    End If
                Next
                ' Slot 1 holds the closest active node, then slot 0, slot 3 and slot 2 hold the
                ' next three. Slots 4 to 14 stay 0, and the pair loops below only use slots 0
                ' to 3.
                Dim finalnodes(14) As Integer, nodedist(14) As Double
                ' Each search keeps the first node with the strictly smallest distance not already
                ' taken. Example: distances 3, 1, 4, 2 give slot 1 = node 1, slot 0 = node 3, slot
                ' 3 = node 0 and slot 2 = node 2.
                nodedist(1) = BinaryResources.GetDouble(320)
                For m2 = 0 To nn 'find closest node
                    If d2(m2) < nodedist(1) Then
                        finalnodes(1) = m2
                        nodedist(1) = d2(m2)
                    End If
                Next
                nodedist(0) = BinaryResources.GetDouble(320)
                For m2 = 0 To nn 'find second closest node
                    If d2(m2) < nodedist(0) And (m2 <> finalnodes(1)) Then
                        finalnodes(0) = m2
                        nodedist(0) = d2(m2)
                    End If
                Next
                nodedist(3) = BinaryResources.GetDouble(320)
                For m2 = 0 To nn 'find third closest node
                    If d2(m2) < nodedist(3) And (m2 <> finalnodes(1)) And (m2 <> finalnodes(0)) Then
                        finalnodes(3) = m2
                        nodedist(3) = d2(m2)
                    End If
                Next
                nodedist(2) = BinaryResources.GetDouble(320)
                For m2 = 0 To nn 'find fourth closest node
                    If d2(m2) < nodedist(2) And (m2 <> finalnodes(1)) And (m2 <> finalnodes(0)) And (m2 <> finalnodes(3)) Then
                        finalnodes(2) = m2
                        nodedist(2) = d2(m2)
                    End If
                Next
                ' First pass over the six pairs of the four nearest nodes. A pair qualifies when
                ' the point lies within the pair's Y range and, for a non-vertical pair, its
                ' rounded slope equals the rounded slope from the point to the pair's second node.
                ' Example: nodes (0,0) and (2,4) have slope 2, and point (1,2) gives (4-2)/(2-1) =
                ' 2, so the value is taken along X.
                For m2 = 0 To 3  'try to surround node with nodes
                    For n = m2 + 1 To 3
                        If x2(finalnodes(m2)) <> x2(finalnodes(n)) Then
                            Dim m0 = (y2(finalnodes(n)) - y2(finalnodes(m2))) / (x2(finalnodes(n)) - x2(finalnodes(m2)))
                            ' Both slopes are rounded to whole numbers, so pairs that are only
                            ' nearly in line with the point still match.
                            m0 = Math.Round(m0, 0)
                            Dim m01 = (y2(finalnodes(n)) - pointY) / (x2(finalnodes(n)) - pointX)
                            m01 = Math.Round(m01, 0)
                            If (pointY <= Math.Max(y2(finalnodes(m2)), y2(finalnodes(n))) And pointY >= Math.Min(y2(finalnodes(m2)), y2(finalnodes(n)))) And _
                               m0 = m01 Then
                                tempdouble = GeometryHelpers.Find_VALinBetweenX(pointX, x2(finalnodes(m2)), v2(finalnodes(m2)), x2(finalnodes(n)), v2(finalnodes(n)))
                                GoTo 62
                            End If
                        Else
                            ' A vertical pair is used only when the point shares its X, and the
                            ' value is then taken along Y.
                            If x2(finalnodes(m2)) = pointX Then
                                If pointY <= Math.Max(y2(finalnodes(m2)), y2(finalnodes(n))) And pointY >= Math.Min(y2(finalnodes(m2)), y2(finalnodes(n))) Then
                                    tempdouble = GeometryHelpers.Find_VALinBetweenX(pointY, y2(finalnodes(m2)), v2(finalnodes(m2)), y2(finalnodes(n)), v2(finalnodes(n)))
                                    GoTo 62
                                End If
                            End If
                        End If
                    Next
                Next
                ' Second pass: the first pair whose bounding box contains the point is used. The
                ' value is taken along Y, or along X when the pair has equal Y.
                For m2 = 0 To 3  'try to surround node with nodes
                    For n = m2 + 1 To 3
                        If pointX <= Math.Max(x2(finalnodes(m2)), x2(finalnodes(n))) And pointX >= Math.Min(x2(finalnodes(m2)), x2(finalnodes(n))) Then
                            If pointY <= Math.Max(y2(finalnodes(m2)), y2(finalnodes(n))) And pointY >= Math.Min(y2(finalnodes(m2)), y2(finalnodes(n))) Then
                                If y2(finalnodes(m2)) <> y2(finalnodes(n)) Then
                                    tempdouble = GeometryHelpers.Find_VALinBetweenX(pointY, y2(finalnodes(m2)), v2(finalnodes(m2)), y2(finalnodes(n)), v2(finalnodes(n)))
                                    GoTo 62
                                Else
                                    tempdouble = GeometryHelpers.Find_VALinBetweenX(pointX, x2(finalnodes(m2)), v2(finalnodes(m2)), x2(finalnodes(n)), v2(finalnodes(n)))
                                    GoTo 62
                                End If
                            End If
                        End If
                    Next
                Next
                ' Last pass: it looks in the full grid, from row 1, for an active node whose next
                ' column is also active with the same X. It needs pointX to match that X when both
                ' are rounded to two decimals, and pointY to lie between the upper (column n2) and
                ' lower (column n2+1) Y values.
                For m2 = 1 To nodes.GetUpperBound(0) 'try to find direct linear relationship with nodes for node
                    For n2 = 1 To nodes.GetUpperBound(1) - 1
                        If nodes(m2, n2).IsTop And nodes(m2, (n2 + 1)).IsTop Then
                            If Not (pointY > nodes(m2, n2).Y Or pointY < nodes(m2, n2 + 1).Y) Then
                                If nodes(m2, n2).X = nodes(m2, (n2 + 1)).X Then
                                    If Math.Round(pointX, 2) = Math.Round(nodes(m2, n2).X, 2) Then
                                        tempdouble = GeometryHelpers.Find_VALinBetweenX(pointY, nodes(m2, n2).Y, nodes(m2,
                                         n2).Cross, nodes(m2, (n2 + 1)).Y, nodes(m2, (n2 + 1)).Cross)
                                        GoTo 62
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        End If
62:
        ' Every successful branch jumps here, so the first rule that matches wins and later passes
        ' are skipped.
        Return tempdouble
    End Function

    ''' <summary>
    ''' Fills points that are below the water level and still carry the missing-value marker. It
    ''' uses the nearest valued points before and after them in the same segment, where a valued
    ''' point has a value greater than the marker and a Y at or below the same water level.
    ''' </summary>
    Public Function Refine_RT_U_wall(ByVal stageIndex As Integer, ByRef wall As WallStressCalculator.WallData, ByRef options As AnalysisOptions, ByRef wallX As Double) As Double
        Dim i As Integer
        Dim j As Integer, n As Integer, npc As Integer
        Dim zwT As Double
        Dim x1 As Double, y1 As Double, v1 As Double
        Dim x2 As Double, y2 As Double, v2 As Double
        For i = 0 To wall.LineSegments.GetUpperBound(0)
            If Not wall.LineSegments(i).xp Is Nothing Then
                npc = wall.LineSegments(i).xp.GetUpperBound(0)
                For j = 0 To npc
                    ' The water level is chosen per point by its side of wallX, in the same way as
                    ' U_Point_FlowNet_RT_Wall, so both methods must receive the same wallX.
                    If wall.LineSegments(i).xp(j) <= wallX Then
                        zwT = options.Z
                    Else
                        zwT = options.PrimaryValue
                    End If
                    If wall.LineSegments(i).yp(j) < zwT And wall.LineSegments(i).up(j, stageIndex) = BinaryResources.GetDouble(8) Then
                        ' Resetting both values to the marker is what lets the check below see
                        ' that no neighbour was found on one side.
                        v1 = BinaryResources.GetDouble(8)
                        v2 = BinaryResources.GetDouble(8)
                        ' Both searches start at j itself. j holds the marker, which fails the
                        ' strict greater-than test, so the search moves on to its neighbours.
                        For n = j To 0 Step -1
                            If wall.LineSegments(i).up(n, stageIndex) > BinaryResources.GetDouble(8) And wall.LineSegments(i).yp(n) <= zwT Then
                                y1 = wall.LineSegments(i).yp(n)
                                x1 = wall.LineSegments(i).xp(n)
                                v1 = wall.LineSegments(i).up(n, stageIndex)
                                Exit For
                            End If
                        Next
                        For n = j To npc
                            If wall.LineSegments(i).up(n, stageIndex) > BinaryResources.GetDouble(8) And wall.LineSegments(i).yp(n) <= zwT Then
                                y2 = wall.LineSegments(i).yp(n)
                                x2 = wall.LineSegments(i).xp(n)
                                v2 = wall.LineSegments(i).up(n, stageIndex)
                                Exit For
                            End If
                        Next
                        If v1 = BinaryResources.GetDouble(8) Or v2 = BinaryResources.GetDouble(8) Then
                            ' No valued neighbour on one side, so the sentinel stays.
                        ElseIf y1 <> y2 Then
                            wall.LineSegments(i).up(j, stageIndex) = GeometryHelpers.Find_VALinBetweenX(wall.LineSegments(i).yp(j), y1, v1, y2, v2)
                        Else
                            wall.LineSegments(i).up(j, stageIndex) = GeometryHelpers.Find_VALinBetweenX(wall.LineSegments(i).xp(j), x1, v1, x2, v2)
                        End If
                    End If
                Next
            End If
        Next
    End Function

    ''' <summary>
    ''' Solves the two-wall groundwater flow for one stage. It sets up the grid, node data and
    ''' default boundaries, marks the active nodes, and iterates. It then places pressures,
    ''' optionally fills the wall points, and computes flows. ck reports whether all of this
    ''' finished without an exception.
    ''' </summary>
    Public Sub Solve_FiniteDifferenceFlow_2WALLS(ByVal stageIndex As Integer, ByVal iterations As Integer, ByRef leftStage As StageListHelpers.StageSettings, ByRef rightStage As StageListHelpers.StageSettings, ByRef leftOptions As AnalysisOptions, ByRef rightOptions As AnalysisOptions, ByRef graph As GraphDrawing2.GraphSettings, ByRef flowIndex As Integer, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByVal boring As BoringHelpers.Boring, ByRef modified As Boolean, ByVal calculateWall As Boolean, ByRef model As CountryLookup.ProjectModel)
        Dim m2 As Integer
        Dim iupst2 As Integer, icolumn2 As Integer, ilastcol2 As Integer, im2 As Integer, io2 As Integer, io3 As Integer
        Dim a2() As Integer
        Try
            ' This call fills a2 with a column index per row and sets the special row indices that
            ' the later steps use.
            Set_GroundWaterGrid_2WALLS(stageIndex, leftStage, rightStage, leftStage.ReferenceFactors, leftOptions, rightOptions, graph, a2, iupst2, icolumn2, ilastcol2, im2, io2, io3, soils, codeSet, boring, section, modified, model)
            Set_FullFlowNodes_2WALLS(stageIndex, leftStage.ReferenceFactors, leftOptions, rightOptions, a2, iupst2, icolumn2, ilastcol2, im2, io2, io3, leftStage.fb, rightStage.fb)
            Set_DefaultFlowBoundaries_2WALLS(stageIndex, leftStage, rightStage, leftStage.ReferenceFactors, leftOptions, rightOptions, iupst2, icolumn2, ilastcol2, im2, io2, io3, section)
            ' The node at column a2(row) is marked active for each of the four special rows, and
            ' the loop does the same for every row from 1 up. Row 0 is covered only if it is one
            ' of the special rows.
            leftStage.ReferenceFactors(icolumn2, a2(icolumn2)).IsTop = True
            leftStage.ReferenceFactors(iupst2, a2(iupst2)).IsTop = True
            leftStage.ReferenceFactors(io3, a2(io3)).IsTop = True
            leftStage.ReferenceFactors(im2, a2(im2)).IsTop = True
            For m2 = 1 To leftStage.ReferenceFactors.GetUpperBound(0)
                leftStage.ReferenceFactors(m2, a2(m2)).IsTop = True
            Next
            ' A water-data mode equal to BinaryResources.GetInt(18) selects the FEM-based
            ' iteration over the section. Any other mode runs the given number of
            ' finite-difference iterations, guided by a2.
            If leftStage.WaterData.Mode = BinaryResources.GetInt(18) Then
                Perform_FiniteDifferenceFlowIterationsFEM(section, stageIndex, leftStage.ReferenceFactors)
            Else
                Perform_FiniteDifferenceFlowIterations(leftStage.ReferenceFactors, iterations, a2)
            End If
            ' ck is set before the pressure placement, wall and flow steps. If any of them throws,
            ' the catch sets it back to False.
            leftStage.ck = True
            PlaceU_FiniteDifferenceFlow(leftStage.ReferenceFactors, flowIndex, section.ProjectInfo, section.Walls(1).GroundWater)
            ' Wall point pressures are computed only when calculateWall is True. Flows are
            ' computed either way.
            If calculateWall Then
                U_Wall_FlowNet_2WALLS(stageIndex, leftStage.ReferenceFactors, leftOptions, rightOptions, leftStage, rightStage, flowIndex, section.ProjectInfo, section)
            End If
            CalculateWaterFlows(stageIndex, leftStage.ReferenceFactors, leftOptions, a2, iupst2, icolumn2, ilastcol2, im2, io2, io3, section)
        Catch ex As Exception
            leftStage.ck = False
        End Try
    End Sub
End Module
