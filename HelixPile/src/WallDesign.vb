' Builds and refines the descending array of wall node elevations (solver.RES.EL) for each wall of
' a design section, and answers index lookups against it. SetUpWallElevations spaces Nd+1 nodes
' evenly between a top and a bottom elevation. It then snaps the nearest node to each stage
' surface, dredge point, support and soil layer boundary, can insert extra points, fixes the
' bottom node and assigns slab indices. RedimALLParameters runs this per wall before sizing the
' per-node result arrays, so those arrays use the final node count. The Find_ functions then read
' the finished array and assume index 0 is the highest node.
Partial Module WallDesign

    Public SuppressMessages As Boolean = False

    ''' <summary>
    ''' Wraps SetUpWallElevations and discards any exception, so a failure part way leaves
    ''' solver.RES.EL and retainingWall.Nd as they were when the error occurred. wallIndex is passed
    ''' ByRef here but is forwarded ByVal, so it is never changed.
    ''' </summary>
    Public Sub SetUpWallElevationsNew(ByRef supports As List(Of SoilReinforcement.Support), ByRef wallModel As StageHelpers.WallModel, ByRef boring As BoringHelpers.Boring, ByRef section As SummaryTableBuilder.DesignSection, ByRef wallIndex As Integer, ByVal insertTopPoints As Boolean, ByRef project As CountryLookup.ProjectModel)
        Try
            SetUpWallElevations(supports, wallModel, boring, wallIndex, section, insertTopPoints, project)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Establishes the elevations of the mesh nodes in a Wall Section
    ''' </summary>
    Public Sub SetUpWallElevations(ByRef supports As List(Of SoilReinforcement.Support), ByRef wallModel As StageHelpers.WallModel, ByRef boring As BoringHelpers.Boring, ByVal wallIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef insertTopPoints As Boolean, ByRef project As CountryLookup.ProjectModel)
        ' Passes the wall model's own Settings as the solver and MyWall as the wall, so the
        ' elevation array is written into the model itself.
        SetUpWallElevations(supports, wallModel, boring, wallIndex, section, insertTopPoints, wallModel.Settings, wallModel.MyWall, project)
    End Sub

    ''' <summary>
    ''' Refines the wall elevation array by moving nodes to ground surfaces, dredge levels, supports and strata changes
    ''' </summary>
    Public Sub SetUpWallElevations(ByRef supports As List(Of SoilReinforcement.Support),
                                   ByRef wallModel As StageHelpers.WallModel,
                                   ByRef boring As BoringHelpers.Boring,
                                   ByVal wallIndex As Integer,
                                   ByRef section As SummaryTableBuilder.DesignSection,
                                   ByRef insertTopPoints As Boolean,
                                   ByRef solver As WallAnalysis.WallSolver,
                                   ByRef retainingWall As WallAnalysis.RetainingWall,
                                   ByRef project As CountryLookup.ProjectModel)

        section.GetNumberOfStages()
        Dim elTop, elBottom, span As Double
        Dim c, si, m, n As Integer
        ' Keeps the wall's original top, because topOfWall may be replaced below and the
        ' wall-element branch needs this value as a floor and fallback.
        Dim wallTop As Double = retainingWall.Top
        ' The starting top comes from a stored resource value and stays in use unless one of the
        ' branches below replaces it.
        Dim topOfWall As Double = BinaryResources.GetDouble(243)
        Dim botOfWall As Double = retainingWall.Top - retainingWall.L

        If retainingWall.UseRT_Wall Then
            ' For these walls the bottom and L come from the project wall data item unless its
            ' Type equals a stored code; for that code, the top and bottom are taken from the
            ' tie-rod node elevations instead.
            If project.WallDataItems(retainingWall.MyRT_WallIndex).Type <> BinaryResources.GetInt(24) Then
                botOfWall = retainingWall.Top - project.WallDataItems(retainingWall.MyRT_WallIndex).WallHeight
                retainingWall.L = project.WallDataItems(retainingWall.MyRT_WallIndex).WallHeight
                ' The bottom is lowered by Yk and L grows by the same Yk, so Top - L still equals
                ' botOfWall. For example, Top 10, WallHeight 6 and Yk 1 give a bottom of 3 and L
                ' of 7.
                If project.WallDataItems(retainingWall.MyRT_WallIndex).UseKey Then
                    botOfWall = botOfWall - project.WallDataItems(retainingWall.MyRT_WallIndex).Yk
                    retainingWall.L += project.WallDataItems(retainingWall.MyRT_WallIndex).Yk
                End If
                If retainingWall.WallIsInclined Then
                    topOfWall = GeometryHelpers.Array_FindMax(section.Walls(wallIndex).TieRods.NodeY)
                    botOfWall = GeometryHelpers.Array_FindMin(section.Walls(wallIndex).TieRods.NodeY)
                End If
            Else
                topOfWall = GeometryHelpers.Array_FindMax(section.Walls(wallIndex).TieRods.NodeY)
                ' Without a user key the lowest tie-rod node is the bottom; with one, node 0 is
                ' used. L is then reset to the top-to-bottom distance so the two stay consistent.
                If project.WallDataItems(retainingWall.MyRT_WallIndex).UserHasKey = False Then
                    botOfWall = GeometryHelpers.Array_FindMin(section.Walls(wallIndex).TieRods.NodeY)
                Else
                    botOfWall = section.Walls(wallIndex).TieRods.NodeY(0)
                End If
                retainingWall.L = topOfWall - botOfWall
            End If
        ElseIf retainingWall.WallIsInclined Then
            ' For an inclined wall without tie-rod data, the bottom lies L times the cosine of
            ' BetaWall (scaled by two stored factors) below Top.
            botOfWall = retainingWall.Top - retainingWall.L * Math.Cos(retainingWall.BetaWall * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
        End If

        ' The parameter insertTopPoints sets the initial value of the subsequent Boolean.
        Dim flgInsertWallTopPoints As Boolean = False
        ' When requested, the extents of the anchors' wall elements override the top and bottom.
        ' The top is never allowed below wallTop. Any exception falls back to wallTop and turns
        ' insertion off, but keeps whatever botOfWall already holds.
        If insertTopPoints Then
            Try
                ' If wall elements exist, the node array for these walls is built to include
                ' these points as well as the top and bottom of wall.
                If Not section.Anchors Is Nothing Then
                    m = section.Anchors.Count - 1
                    topOfWall = section.Anchors(0).WallElementsTopEL(retainingWall, section.Anchors, wallIndex)
                    topOfWall = Math.Max(wallTop, topOfWall)
                    flgInsertWallTopPoints = True
                    botOfWall = section.Anchors(0).WallElementsBotEL(retainingWall, section.Anchors, wallIndex)
                Else
                    topOfWall = wallTop
                    flgInsertWallTopPoints = False
                End If
            Catch ex As Exception
                topOfWall = wallTop
                flgInsertWallTopPoints = False
            End Try
        End If

        elTop = topOfWall
        elBottom = botOfWall
        span = elTop - elBottom

        ReDim Preserve solver.RES.EL(0 To retainingWall.Nd)

        For c = 0 To retainingWall.Nd
            ' Spaces nodes evenly from top to bottom. For example, elTop 10, elBottom 0 and Nd 4
            ' give 10, 7.5, 5, 2.5, 0. Every later search relies on this descending order.
            solver.RES.EL(c) = elTop - span * c / retainingWall.Nd
        Next

        Dim yPt As Double
        ' CInt of a Boolean gives -1 for True and 0 for False, so this compares that number with a
        ' stored code.
        If CInt(retainingWall.UseRT_Wall) = BinaryResources.GetInt(18) Then
            ' The stage count is set to the node index nearest this tie-rod elevation. Find_iAtEL
            ' returns -1 if the point lies outside the array.
            yPt = section.Walls(wallIndex).TieRods.NodeY(0) + Math.Min(section.Walls(wallIndex).TieRods.Th, section.Walls(wallIndex).TieRods.Tt)
            If section.Walls(wallIndex).TieRods.Type = BinaryResources.GetInt(25) Then
                yPt = section.Walls(wallIndex).TieRods.NodeY(0) + BinaryResources.GetDouble(16)
            End If
            solver.StageCount = Find_iAtEL(solver, yPt)
        End If

        Dim ns As Integer = wallModel.Stages.Count - 1
        ' Snaps the top point of each stage's left surface onto the array. A point strictly
        ' between nodes c-1 and c moves the nearer node onto it, and ties go to the lower node.
        ' Node 0 is never moved, so a point nearer the top node is left unsnapped. For example,
        ' nodes 10, 7.5, 5 with yPt 6 give diffs 1.5 and 1, so node 2 becomes 6.
        For m = 0 To ns
            n = wallModel.Stages(m).LeftSurface.GetUpperBound(0)
            yPt = wallModel.Stages(m).LeftSurface(n).Y
            For c = 1 To retainingWall.Nd
                ' Search for a location in the Wall Elevation Array
                If yPt < solver.RES.EL(c - 1) And yPt > solver.RES.EL(c) Then
                    ' Found the a position between two nodes
                    Dim Diff1, diff2 As Double
                    Diff1 = Math.Abs(solver.RES.EL(c - 1) - yPt)
                    diff2 = Math.Abs(yPt - solver.RES.EL(c))
                    If Diff1 < diff2 And c - 1 > 0 Then
                        If c - 1 > 0 Then
                            solver.RES.EL(c - 1) = yPt
                        End If
                    End If
                    If Diff1 >= diff2 Then
                        solver.RES.EL(c) = yPt
                    End If
                End If
                If solver.RES.EL(c) = yPt Then
                    Exit For
                End If
            Next
        Next

        ns = section.GetNumberOfStages()
        ' Same snapping as above, but for the first point of each stage's right surface, with
        ' stages counted by GetNumberOfStages.
        For m = 0 To ns
            n = wallModel.Stages(m).LeftSurface.GetUpperBound(0)
            yPt = wallModel.Stages(m).RightSurface(0).Y
            For c = 1 To retainingWall.Nd
                ' Search for a location in the Wall Elevation Array
                If yPt < solver.RES.EL(c - 1) And yPt > solver.RES.EL(c) Then
                    ' Found the a position between two nodes
                    Dim Diff1, diff2 As Double
                    Diff1 = Math.Abs(solver.RES.EL(c - 1) - yPt)
                    diff2 = Math.Abs(yPt - solver.RES.EL(c))
                    If Diff1 < diff2 And c - 1 > 0 Then
                        If c - 1 > 0 Then
                            solver.RES.EL(c - 1) = yPt
                        End If
                    End If
                    If Diff1 >= diff2 Then
                        solver.RES.EL(c) = yPt
                    End If
                End If
                If solver.RES.EL(c) = yPt Then
                    Exit For
                End If
            Next
        Next

        ' Add Dredge Depth Nodes to Wall Node Elevation array
        For m = 0 To wallModel.Stages.Count - 1
            ' For stages matching the stored passive method code, the point nof below the lower of
            ' the two surfaces is snapped, using the same rule as the loops above.
            If wallModel.Stages(m).PassiveMethod = BinaryResources.GetInt(16) _
            AndAlso wallModel.Stages(m).[as].nof > BinaryResources.GetDouble(8) Then
                yPt = Math.Min(wallModel.Stages(m).LeftSurface(wallModel.Stages(m).LeftSurface.GetUpperBound(0)).Y, wallModel.Stages(m).RightSurface(0).Y)
                yPt -= wallModel.Stages(m).[as].nof
                AdjustWallElevationsForPoint(solver, yPt)
            End If
        Next

        ' Add Dredge Height Nodes to Wall Node Elevation array
        For m = 0 To wallModel.Stages.Count - 1
            ' For the other stages, the point is placed aq below the lower surface when ap is set
            ' and aq exceeds a stored threshold.
            If (wallModel.Stages(m).PassiveMethod = BinaryResources.GetInt(16)) = False And wallModel.Stages(m).ap Then
                If wallModel.Stages(m).aq > BinaryResources.GetDouble(8) Then
                    yPt = Math.Min(wallModel.Stages(m).LeftSurface(wallModel.Stages(m).LeftSurface.GetUpperBound(0)).Y, wallModel.Stages(m).RightSurface(0).Y)
                    yPt -= wallModel.Stages(m).aq
                    AdjustWallElevationsForPoint(solver, yPt)
                End If
            End If
        Next

        ' One flag per support ensures that each support moves at most one node. Only supports
        ' whose start or end wall index matches this wall are considered. Matching is inclusive at
        ' both nodes of an interval.
        Dim HasAdjHBy_fm() As Boolean
        If Not supports.Count = 0 Then
            Dim ss As Integer = supports.Count - 1
            ReDim HasAdjHBy_fm(ss)
            For c = 0 To retainingWall.Nd - 1
                Try
                    For si = 0 To ss
                        ' After one support moves a node in an interval, Exit For stops the scan
                        ' for that interval. A second support in the same interval can only be
                        ' caught on a later pass of the outer loop, if it then falls in the next
                        ' interval.
                        If supports(si).WallIndex = wallIndex Or supports(si).WallIndexEnd = wallIndex Then
                            If supports(si).Elevation <= solver.RES.EL(c) And _
                            supports(si).Elevation >= solver.RES.EL(c + 1) And _
                            HasAdjHBy_fm(si) = False Then
                                Dim ad As Double = Math.Abs(solver.RES.EL(c) - supports(si).Elevation)
                                Dim ae As Double = Math.Abs(supports(si).Elevation - solver.RES.EL(c + 1))

                                If ad <= ae Then
                                    ' Node 0 is protected. If the support is nearer the top node
                                    ' but strictly below it, node 1 takes the support instead. For
                                    ' example, nodes 10 and 7.5 with a support at 9 give ad 1 and
                                    ' ae 1.5, so node 1 becomes 9.
                                    If c > 0 Then solver.RES.EL(c) = supports(si).Elevation
                                    If c = 0 AndAlso supports(si).Elevation < solver.RES.EL(c) Then
                                        solver.RES.EL(c + 1) = supports(si).Elevation
                                    End If

                                    HasAdjHBy_fm(si) = True
                                    Exit For
                                ElseIf ad > ae Then
                                    solver.RES.EL(c + 1) = supports(si).Elevation
                                    HasAdjHBy_fm(si) = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                Catch ex As Exception
                End Try
            Next
        End If

        m = 1
        For c = 0 To retainingWall.Nd - 1
            ' Layer boundaries are matched in order from Layers(2) down to Layers(Nlayers). m
            ' advances only when its boundary lies in the current interval, so the array and the
            ' layers must both run downward. Because c + 1 < Nd excludes the last interval, the
            ' bottom node is never moved here.
            If boring.Nlayers() > 0 AndAlso (m < boring.Nlayers() And _
            c + 1 < retainingWall.Nd) AndAlso _
            (boring.Layers(m + 1).EL <= solver.RES.EL(c) And _
            boring.Layers(m + 1).EL > solver.RES.EL(c + 1)) Then
                ' Compare the distances from the layer elevation to the adjacent nodes
                ' and assign the layer elevation to the closer node.
                Dim ad As Double = Math.Abs(solver.RES.EL(c) - boring.Layers(m + 1).EL)
                Dim ae As Double = Math.Abs(boring.Layers(m + 1).EL - solver.RES.EL(c + 1))
                If ad <= ae Then
                    solver.RES.EL(c) = boring.Layers(m + 1).EL
                End If
                If ad > ae Then
                    solver.RES.EL(c + 1) = boring.Layers(m + 1).EL
                End If
                m += 1
                ' Clamps m so the Layers(m + 1) index stays at the same boundary once the last one
                ' has been reached.
                If m > boring.Nlayers() Then m = boring.Nlayers()
            End If
        Next

        Try
            If flgInsertWallTopPoints Then
                ' Inserting wall-element points changes the array length, so Nd is read back from
                ' the array.
                section.Anchors(0).InsertWallElementTopPointsToWall(section.Anchors, solver.RES.EL, wallIndex, retainingWall.Top)
                retainingWall.Nd = solver.RES.EL.GetUpperBound(0)
            End If
        Catch ex As Exception
        End Try

        Try
            ' And binds tighter than Or. The test is therefore a tie-rod wall that is either
            ' inclined with a BetaWall different from a stored value, or whose tie-rod Type equals
            ' a stored code.
            If retainingWall.UseRT_Wall AndAlso (retainingWall.WallIsInclined And (retainingWall.BetaWall = BinaryResources.GetDouble(8)) = False _
            Or section.Walls(wallIndex).TieRods.Type = BinaryResources.GetInt(25)) Then
                With section.Walls(wallIndex).TieRods
                    For c = 0 To .NodeY.GetUpperBound(0)
                        n = solver.RES.EL.GetUpperBound(0)
                        ' Each tie-rod node elevation is added next to its nearest node, unless a
                        ' node already equals it. Elevations outside the array give -1 and are
                        ' skipped.
                        Dim indx As Integer = Find_iAtEL(solver.RES.EL, .NodeY(c))
                        If indx >= 0 Then
                            If Not (solver.RES.EL(indx) = .NodeY(c)) Then
                                GeometryHelpers.Array_InsertPoint(solver.RES.EL, .NodeY(c), indx)
                            End If
                        End If
                    Next
                End With
            End If
        Catch ex As Exception
        End Try

        ' Verify that the bottom node is not below bottom of wall elevation.
        Try
            ' If the bottom node lies below Top - L, the node just at or above that level is moved
            ' onto it, and the nodes below are left in place. For example, Top 10 and L 8 give 2,
            ' so nodes ..., 2.5, 0 become ..., 2, 0.
            If solver.RES.EL(solver.RES.EL.GetUpperBound(0)) < retainingWall.Top - retainingWall.L Then
                yPt = retainingWall.Top - retainingWall.L
                For c = solver.RES.EL.GetUpperBound(0) - 1 To 0 Step -1
                    If yPt <= solver.RES.EL(c) And yPt > solver.RES.EL(c + 1) Then
                        solver.RES.EL(c) = yPt
                        Exit For
                    ElseIf solver.RES.EL(c + 1) >= yPt Then
                        Exit For
                    End If
                Next
            End If
            ' Nd is synchronised with the array here even when no node moved, which also covers
            ' the tie-rod insertions above.
            retainingWall.Nd = solver.RES.EL.GetUpperBound(0)
        Catch ex As Exception
        End Try
        ' Node 0 is forced back to the computed top, undoing any change made by the steps above.
        ' This value can differ from retainingWall.Top.
        solver.RES.EL(0) = elTop

        ' Set the slab index values for each node.
        AssignSlabIndexToWall(wallModel, section.GetWallSection(wallIndex, project))
    End Sub

    ''' <summary>
    ''' Applies the same nearest-node snapping as the stage-surface loops, but over the array's
    ''' current upper bound rather than Nd. Node 0 is never moved, ties go to the lower node, and
    ''' yPt itself is not changed.
    ''' </summary>
    Public Sub AdjustWallElevationsForPoint(ByRef solver As WallAnalysis.WallSolver, ByRef yPt As Double)
        Dim c As Integer
        Dim diff2 As Double
        For c = 1 To solver.RES.EL.GetUpperBound(0)
            ' Search for a location in the Wall Elevation Array
            If yPt < solver.RES.EL(c - 1) And yPt > solver.RES.EL(c) Then
                ' Found the a position between two nodes
                Dim diff1 As Double
                diff1 = Math.Abs(solver.RES.EL(c - 1) - yPt)
                diff2 = Math.Abs(yPt - solver.RES.EL(c))
                If diff1 < diff2 And c - 1 > 0 Then
                    If c - 1 > 0 Then
                        solver.RES.EL(c - 1) = yPt
                    End If
                End If
                If diff1 >= diff2 Then
                    solver.RES.EL(c) = yPt
                End If
            End If
            If solver.RES.EL(c) = yPt Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' Assigns values to Wall Param temporary parameters for each stage in a project that uses a stage construction configuration
    ''' </summary>
    Public Sub RedimensionWallParameters(ByRef solver As WallAnalysis.WallSolver, ByVal maxNodeCount As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef setRtWall As Boolean,
                                         ByVal wallIndex As Integer, ByRef wallNumber As Integer, ByRef retainingWall As WallAnalysis.RetainingWall,
                                         ByRef project As CountryLookup.ProjectModel)
        Dim c As Integer
        ' RedimALLParameters passes the stage count here. This value bounds the per-stage loops
        ' below and sizes the results together with Nd, so Nd must already be final from
        ' SetUpWallElevations.
        Dim mn As Integer = maxNodeCount
        Dim mxn As Integer = retainingWall.Nd
        solver.RedimWallResults(mn, mxn)
        solver.RES.x = retainingWall.X

        If retainingWall.UseRT_Wall Then
            ' The tie-rod lines and parameters are rebuilt only when setRtWall is True; otherwise
            ' the existing ones are kept.
            If setRtWall Then
                WallStressCalculator.Set_RT_Wall_Lines(section.Walls(wallIndex).TieRods, retainingWall)
                WallStressCalculator.Redim_RT_Wall_Param(section.Walls(wallIndex).TieRods, mn, True)
            End If
        End If

        ' Clear the Aux Wall Component Properties at nodes structures
        ' to remove all previously defined objects
        solver.SoilListCx = New List(Of SectionGeometry.RtLine)
        If Not retainingWall.UseRT_Wall Then
            For c = 0 To mxn
                ' For walls without tie-rod data, every node from 0 to Nd gets the same starting
                ' value in both arrays. This relies on RedimWallResults having sized them to at
                ' least Nd + 1.
                solver.WaterLoadAw(c) = Math.Asin(BinaryResources.GetDouble(9))
                solver.BottomReaction(c) = Math.Asin(BinaryResources.GetDouble(9))
            Next c
            If retainingWall.WallIsInclined Then WallStressCalculator.Set_InclinedWallB(solver, retainingWall)
        ElseIf setRtWall Then
            WallStressCalculator.Set_RT_Wall_Angles(section.Walls(wallIndex).TieRods, solver, retainingWall)
            ' The tie-rod elevations are refined against project boring 1, whatever the section's
            ' own BoringIndex is.
            WallStressCalculator.Refine_RT_Wall_EL(section.Walls(wallIndex).TieRods, project.Borings(1))
        End If

        If section.Walls(wallIndex).TieRods.UseDriveAtBackEdge Then
            For c = 0 To section.GetNumberOfStages()
                ' Adds one empty entry per stage index from 0 to GetNumberOfStages, so later code
                ' can index SoilListCx by stage number.
                solver.SoilListCx.Add(Nothing)
            Next
        End If

        ' Deactivate Struts that are above the base of the wall at the respective stage number
        Try
            If section.Anchors.Count > 0 Then
                For c = 0 To mn
                    ' Each stage index from 0 to mn is processed. An exception stops the remaining
                    ' stages but does not stop the result reset that follows.
                    section.Anchors(0).DeactivateBaseWallSTRaboveCurrentWallTop(c, solver, section.Anchors, wallNumber)
                Next
            End If
        Catch ex As Exception
        End Try

        solver.Reset_Wall_XMLresults(mxn, mn)
    End Sub

    ''' <summary>
    ''' Resets the wall elevations, wall parameters and soil springs of all walls in the project.
    ''' </summary>
    Public Sub RedimALLParameters(ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef firstOption As Boolean, ByRef secondOption As Boolean,
                                  ByVal supportOption As Boolean, ByRef logFile As FileUtilities.LogFile, ByRef project As CountryLookup.ProjectModel)
        ' GetNumberOfWalls is used as the highest wall index, because the loop includes it.
        Dim stageCount As Integer = section.GetNumberOfStages()
        Dim i As Integer

        For i = 0 To section.GetNumberOfWalls()
            ' The order matters: the elevation array must be final before the result arrays,
            ' groundwater and springs are sized from it. Each later step has its own Try, so one
            ' failure does not block the rest for that wall.
            SetUpWallElevationsNew(section.Supports2, section.Walls(i), project.Borings(section.BoringIndex), section, i, True, project)
            Try
                ' Both the wall index and the wall number are i, and setRtWall is True, so tie-rod
                ' data is rebuilt for every wall.
                RedimensionWallParameters(section.Walls(i).Settings, stageCount, section, True, i, i, section.Walls(i).MyWall, project)
            Catch ex As Exception
                ex.ToString()
            End Try
            Try
                FlowBoundaryHelpers.Set_GroundWaterEL(section.Walls(i).GroundWater, 1, stageCount, section, i)
            Catch ex As Exception
                ex.ToString()
            End Try
            Try
                SoilSpringSetup.SetUp_SoilSpringStrengths(project.Borings(section.BoringIndex), section.Walls(i).Settings, section.Walls(i).Stages, section.Walls(i).GroundWater, project.Sleeves, codeSet, section, True, 0, firstOption, secondOption, section.Walls(i).MyWall, logFile,
                                                          project.Borings, project.Sleeves, project.SptRecords, project.CptRecords, project)
            Catch ex As Exception
                ex.ToString()
            End Try
            Try
                ' Set up the at rest state first.
                SoilSpringSetup.SetUp_SoilSprings_AtRest(0, section.Walls(i).Settings)
            Catch ex As Exception
                ex.ToString()
            End Try
            Try
                SoilSpringSetup.Reset_SoilSprings(0, section.Walls(i).Settings)
            Catch ex As Exception
                ex.ToString()
            End Try
        Next
        ' Support results are sized once, after all walls, from the stage count.
        SoilReinforcement.REDIM_Support_Results(section.GetNumberOfStages(), section.Supports2, supportOption, project.Slabs, project.GeneralInfo)
    End Sub

    ''' <summary>
    ''' Assign Slab index to represent the individual layer in the ground mesh to which each layer of elements is assigned.
    ''' </summary>
    Public Sub AssignSlabIndexToWall(ByRef wallModel As StageHelpers.WallModel, ByRef wallDef As Wall)
        Dim indx, i, j, k As Integer
        indx = wallModel.Settings.RES.EL.GetUpperBound(0)
        ' Every node starts at slab 0 through ReDim, so walls without multiple slabs end with all
        ' zeros.
        ReDim wallModel.Settings.RES.SlabIndex(0 To indx)
        ' Compile Wall Slab Index Array
        If wallDef.UseMultipleSlabs And _
        wallDef.Diaphragm.GetUpperBound(0) > 0 Then
            Dim ub As Integer = wallDef.Diaphragm.GetUpperBound(0)
            ' Slab boundaries run down from the wall top by the successive Offsets. Node
            ' elevations are then walked downward: a node at or below the next boundary moves to
            ' the next slab, and it can advance only one slab per node.
            Dim y(0 To ub) As Double
            y(0) = wallModel.MyWall.Top
            For i = 1 To ub
                y(i) = y(i - 1) - wallDef.Offsets(i - 1)
            Next
            ' For example, Top 10 and Offsets 3, 4 give boundaries 10, 7, 3. Nodes 10, 8, 6, 4, 2
            ' then get slabs 0, 0, 1, 1, 2. Once k passes ub, all remaining nodes get ub.
            j = 0 : k = j + 1
            For i = 0 To indx
                If k <= ub Then
                    If wallModel.Settings.RES.EL(i) > y(k) Then
                        wallModel.Settings.RES.SlabIndex(i) = j
                    Else
                        j = j + 1 : k = k + 1
                        wallModel.Settings.RES.SlabIndex(i) = j
                    End If
                Else
                    wallModel.Settings.RES.SlabIndex(i) = ub
                End If
            Next
        End If
        ' When the array starts above the wall top, nodes above the top are put in slab 0. The
        ' scan stops at the first node at or below the top.
        If wallModel.MyWall.Top < wallModel.Settings.RES.EL(0) Then
            For i = 0 To wallModel.Settings.RES.EL.GetUpperBound(0)
                If wallModel.Settings.RES.EL(i) > wallModel.MyWall.Top Then
                    wallModel.Settings.RES.SlabIndex(i) = 0
                End If
                If wallModel.Settings.RES.EL(i) <= wallModel.MyWall.Top Then
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Find the index of the node below the Wall Excavation.
    ''' </summary>
    Public Function Find_iExc(ByRef solver As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings) As Integer
        ' These are only used to make this code more readable.
        Dim ts As Integer = stage.LeftSurface.GetUpperBound(0) '  top of station array
        ' The excavation side is the lower of the two surfaces, and equal surfaces use the right
        ' one. The result is the first node at or below that level, or NodeCount when the surface
        ' is below the bottom node. It is 0 if no node qualifies. For example, nodes 10, 8, 6 with
        ' a left top of 9 and a right surface of 7 give 2.
        Dim bs As Integer = 0 '  bottom of station array
        Dim i As Integer
        Dim rv As Integer = 0

        If stage.LeftSurface(ts).Y >= stage.RightSurface(bs).Y Then
            If stage.RightSurface(bs).Y < solver.RES.EL(solver.NodeCount()) Then
                rv = solver.NodeCount()
                Return rv
            Else
                For i = 0 To solver.NodeCount()
                    If solver.RES.EL(i) <= stage.RightSurface(bs).Y Then
                        rv = i
                        Return rv
                    End If
                Next
            End If
        End If
        If stage.LeftSurface(ts).Y < stage.RightSurface(bs).Y Then
            If stage.LeftSurface(ts).Y < solver.RES.EL(solver.NodeCount()) Then
                rv = solver.NodeCount()
            Else
                For i = 0 To solver.NodeCount()
                    If solver.RES.EL(i) <= stage.LeftSurface(ts).Y Then
                        rv = i
                        Exit For
                    End If
                Next
            End If
        End If
        Return rv
    End Function

    ''' <summary>
    ''' Find the index of the wall node directly below the station being examined.
    ''' </summary>
    Public Function Find_iSur(ByRef solver As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings) As Integer
        ' These are only used to make this code more readable.
        Dim ts As Integer = stage.LeftSurface.GetUpperBound(0) '  top of station array
        ' This mirrors Find_iExc but uses the higher surface, and equal surfaces use the left one.
        ' For example, nodes 10, 8, 6 with a left top of 9 and a right surface of 7 give 1.
        Dim bs As Integer = 0 '  bottom of station array
        Dim i As Integer
        Dim rv As Integer = 0

        If stage.LeftSurface(ts).Y >= stage.RightSurface(bs).Y Then
            If stage.LeftSurface(ts).Y < solver.RES.EL(solver.NodeCount()) Then
                rv = solver.NodeCount()
                Return rv
            Else
                For i = 0 To solver.NodeCount()
                    If solver.RES.EL(i) <= stage.LeftSurface(ts).Y Then
                        rv = i
                        Return rv
                    End If
                Next
            End If
        End If
        If stage.LeftSurface(ts).Y < stage.RightSurface(bs).Y Then
            If stage.RightSurface(bs).Y < solver.RES.EL(solver.NodeCount()) Then
                rv = solver.NodeCount()
            Else
                For i = 0 To solver.NodeCount()
                    If solver.RES.EL(i) <= stage.RightSurface(bs).Y Then
                        rv = i
                        Exit For
                    End If
                Next
            End If
        End If
        Return rv
    End Function

    ''' <summary>
    ''' Searches for an index along the elevation array that corresponds to a point at the same elevation as the node.
    ''' </summary>
    Public Function Find_iAtEL(ByRef section As WallAnalysis3.WallSection, ByVal elev As Double) As Integer
        ' Returns the nearest index in the first bracketing pair of a descending ElementLengths
        ' array, with ties going to the upper node. It returns -1 when the elevation is outside
        ' the array, unless it matches the last entry after rounding to a stored number of digits.
        ' For example, 10, 7.5, 5 with elev 6 returns 2.
        Dim rv As Integer = -1
        If section.ElementLengths Is Nothing Then Return -1
        Dim i, indx As Integer
        Dim Diff As Double
        indx = section.ElementLengths.GetUpperBound(0)
        For i = 0 To indx - 1
            If elev <= section.ElementLengths(i) And _
            elev >= section.ElementLengths(i + 1) Then
                Diff = section.ElementLengths(i) - elev
                Dim DIFF2 As Double = elev - section.ElementLengths(i + 1)
                If Diff <= DIFF2 Then rv = i : Return rv
                rv = i + 1 : Return rv
            End If
        Next i
        If Math.Round(elev, BinaryResources.GetInt(16)) = Math.Round(section.ElementLengths(indx), BinaryResources.GetInt(16)) Then
            rv = indx
        End If
        Return rv
    End Function

    Public Function Find_iAtEL(ByRef solver As WallAnalysis.WallSolver, ByVal elev As Double) As Integer
        ' Same nearest-node search as the section overload, applied to solver.RES.EL. It returns
        ' -1 when the array is Nothing or the elevation is above node 0.
        Dim rv As Integer = -1
        If solver.RES.EL Is Nothing Then Return -1
        Dim i, indx As Integer
        Dim Diff As Double
        indx = solver.RES.EL.GetUpperBound(0)
        For i = 0 To indx - 1
            If elev <= solver.RES.EL(i) And _
            elev >= solver.RES.EL(i + 1) Then
                Diff = solver.RES.EL(i) - elev
                Dim DIFF2 As Double = elev - solver.RES.EL(i + 1)
                If Diff <= DIFF2 Then rv = i : Return rv
                rv = i + 1 : Return rv
            End If
        Next i
        If Math.Round(elev, BinaryResources.GetInt(16)) = Math.Round(solver.RES.EL(indx), BinaryResources.GetInt(16)) Then
            rv = indx
        End If
        Return rv

    End Function

    ''' <summary>
    ''' Same search on a bare array. There is no Nothing check, so EL must be allocated. An
    ''' ascending array never brackets a point and yields -1 or the last index.
    ''' </summary>
    Public Function Find_iAtEL(ByRef EL() As Double, ByVal elev As Double) As Integer
        Dim i, indx As Integer
        Dim Diff As Double
        Find_iAtEL = -1
        indx = EL.GetUpperBound(0)
        For i = 0 To indx - 1
            If elev <= EL(i) And _
            elev >= EL(i + 1) Then
                Diff = EL(i) - elev
                Dim DIFF2 As Double = elev - EL(i + 1)
                If Diff <= DIFF2 Then Find_iAtEL = i : Exit Function
                Find_iAtEL = i + 1 : Exit Function
            End If
        Next i
        If Math.Round(elev, BinaryResources.GetInt(16)) = Math.Round(EL(indx), BinaryResources.GetInt(16)) Then
            Find_iAtEL = indx : Exit Function
        End If
    End Function

    Public Function Find_Hexc(ByRef wallIndex As Integer, ByRef stageIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection) As Double
        Dim Hexc As Double
        Dim station2 As Integer = 0
        Try
            ' Limit the stage index to the number of stages.
            Dim ado As Integer = Math.Min(section.GetNumberOfStages(), stageIndex)
            ' Without a right wall, wall 0 is always used, whatever wallIndex is.
            If section.UseRightWall Then
                station2 = wallIndex
            End If
            If station2 = 0 Then
                ' The excavation level is the lower of the stage's two surfaces, but never below
                ' Top - L. For example, Top 10, surfaces 8 and 6, and L 12 give 6, so the result
                ' is 4.
                Hexc = Math.Min(section.Walls(0).Stages(ado).LeftSurface(section.Walls(0).Stages(ado).LeftSurface.GetUpperBound(0)).Y, section.Walls(0).Stages(ado).RightSurface(0).Y)
                Hexc = Math.Max(Hexc, section.Walls(0).MyWall.Top - section.Walls(0).MyWall.L)
            ElseIf station2 = 1 Then
                Hexc = Math.Min(section.Walls(1).Stages(ado).LeftSurface(section.Walls(1).Stages(ado).LeftSurface.GetUpperBound(0)).Y, section.Walls(1).Stages(ado).RightSurface(0).Y)
                Hexc = Math.Max(Hexc, section.Walls(1).MyWall.Top - section.Walls(1).MyWall.L)
            End If
            ' The result is measured from the top of the chosen wall. If an exception occurs, the
            ' function returns 0, the Double default.
            Find_Hexc = section.Walls(station2).MyWall.Top - Hexc
        Catch ex As Exception
        End Try
    End Function

End Module
