' Finds, for one support case and one side of the wall, the smallest passive force a trial wedge
' of ground in front of the wall can supply at each node below the ground surface, then brings the
' wall's passive soil pressures into line with those minima. For each node it scans trial wedge
' tips along the ground surface, calls Rx_Pass for each, and keeps the lowest accepted force, its
' X position and its horizontal distance; that distance can set the search window for deeper
' nodes. It then builds level-ground pressures at the surface elevation and at the highest surface
' point, using a two-point surface in a fresh StageSettings, and sums them into a level-ground
' force profile down the wall. Either a slope-adjust routine or a net-method sequence of scaling
' and smoothing reconciles the wall pressures with the wedge minima. A final comparison of the
' soil force against the level-ground force decides whether pressures are also limited to the
' highest-ground values.
Partial Module SoilSpringSetup

    ''' <summary>
    ''' Only one side is handled per call, chosen by LorRSoil. Arrays indexed by node (CritX,
    ''' MinPassForce and the level-ground arrays) are sized from Wall.NodeCount() in the same way,
    ''' so node indices stay aligned between the wedge search and the later adjustment calls. Flag
    ''' and Options are accepted but not read in this body.
    ''' </summary>
    Sub Calculate_PassiveP_Slope_Wall(SuppNo As Integer, LorRSoil As Integer,
                                      ByRef Wall As WallSolver,
                                      ByRef Options As FlowBoundaryHelpers.AnalysisOptions,
                                      ByRef Stage As StageSettings,
                                      ByRef BaseStage As StageSettings,
                                      ByRef Bore As BoringHelpers.Boring,
                                      Flag As Boolean,
                                      ByRef Values As Double(),
                                      ByRef WallType As Integer,
                                      ByRef Soils As List(Of EarthPressure.SoilLayer2),
                                      ByRef Code As SoilCodeSet,
                                      ByRef Section As SummaryTableBuilder.DesignSection,
                                      ByRef EHm As Boolean,
                                      ByRef EH4c As Boolean,
                                      ByRef RetWall As RetainingWall,
                                      ByRef Project As ProjectModel)

        'passive pressure on wall from the ground in front of the wall (sloping or level)
        'LorRSoil = -1 left side, otherwise right side

        Dim iNode As Double, ForceIncrement As Double, GroundElev As Double, PassTrial As Double
        Dim NextStart As Double, NextEnd As Double, SearchEnd As Double, SearchStart As Double, SearchStep As Double
        Dim iTop As Integer
        Dim XTrial As Double
        ' Passed to every Rx_Pass call; a trial force is accepted only while this flag is above a
        ' resource threshold, and it is set back to that threshold after each acceptance.
        Dim ValidFlag As Integer = BinaryResources.GetInt(1)
        Dim NodeCountD As Double = Wall.NodeCount()
        Dim SlopeRatio As Double
        ' Holds the X of the minimising wedge tip per node, which
        ' PassiveP_Slope_AdjustSoilPressures receives in the slope-adjust path.
        Dim CritX(CInt(NodeCountD) + BinaryResources.GetInt(0) - 1) As Double
        Dim MinPassForce(CInt(NodeCountD) + BinaryResources.GetInt(0) - 1) As Double
        Dim LastCritDist As Double, StartFactor As Double, EndFactor As Double
        Dim WaterElevLeft As Double, WaterElevRight As Double, TopOffset As Double
        Dim PassForceLevel() As Double, PressA() As Double, PressB() As Double, PressMaxA() As Double, PressMaxB() As Double
        Dim LevelStage As StageSettings
        Dim Kp As Double, MaxGroundElev As Double, VertStress As Double
        Dim LevelFactor1 As Double, LevelFactor2 As Double, SoilForce As Double
        Dim TopForceL As Double, TopForceR As Double
        Dim SoilForceArr() As Double
        Dim Ratio As Double

        'factors for the start and end distance of the wedge search
        StartFactor = Stage.WedgeSettingsData.MaxDepth
        EndFactor = Stage.WedgeSettingsData.MaxDepthFactor
        If StartFactor = BinaryResources.GetDouble(8) Then
            StartFactor = BinaryResources.GetDouble(234)
        End If
        ' The end factor is forced to be at least the start factor, and if the two are equal the
        ' end is pushed out by a fixed amount, so the search window never has zero width.
        EndFactor = Math.Max(EndFactor, StartFactor)
        If EndFactor = StartFactor Then
            EndFactor = StartFactor + BinaryResources.GetDouble(16)
        End If

        ' Water elevations on both sides at the wall's X are read once and reused by the
        ' level-ground pressure and force calls below.
        Stage.GetLeftRightWaterElev(WaterElevLeft, WaterElevRight, Wall.RES.X)

        'right side: search for the critical passive wedge at each node below the ground
        If LorRSoil = BinaryResources.GetInt(0) Then
            ' iTop is the wall node at the right-hand ground elevation, taken from the first right
            ' surface point, and is clamped to the first valid node index.
            iTop = WallDesign.Find_iAtEL(Wall, Stage.RightSurface(BinaryResources.GetInt(1)).Y)
            iTop = Math.Max(iTop, BinaryResources.GetInt(1))
            ' When the node sits below the ground, TopOffset adds the gap to every depth below, so
            ' depths are measured from the actual ground surface rather than from node iTop.
            If Wall.RES.EL(iTop) < Stage.RightSurface(BinaryResources.GetInt(1)).Y Then
                TopOffset = Stage.RightSurface(BinaryResources.GetInt(1)).Y - Wall.RES.EL(iTop)
            End If
            ' Nodes at and above the ground get a fixed minimum force, since no wedge is searched
            ' for them.
            For iNode = BinaryResources.GetDouble(8) To iTop Step BinaryResources.GetDouble(9)
                MinPassForce(CInt(iNode)) = BinaryResources.GetDouble(8)
            Next
            If iTop < Wall.NodeCount() Then
                SearchStart = BinaryResources.GetDouble(248) * (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(iTop + BinaryResources.GetInt(0)))
                SearchEnd = BinaryResources.GetDouble(60) * (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(CInt(iNode)))
                For iNode = iTop + BinaryResources.GetInt(0) To Wall.NodeCount() Step BinaryResources.GetDouble(9)
                    ' The window scales linearly with node depth and with the tangent of an angle
                    ' built from the friction angle; for example a node twice as deep below the
                    ' ground gets a window twice as wide at the same friction angle.
                    SearchStart = (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(CInt(iNode))) * StartFactor * Math.Tan(BinaryResources.GetDouble(231) + Wall.PassiveSpringsB(CInt(iNode)).FrictionAngle(SuppNo) / BinaryResources.GetDouble(11))
                    SearchEnd = (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(CInt(iNode))) * EndFactor * Math.Tan(BinaryResources.GetDouble(231) + Wall.PassiveSpringsB(CInt(iNode)).FrictionAngle(SuppNo) / BinaryResources.GetDouble(11))
                    ' With EHm set and the node far enough below iTop, the window is narrowed to
                    ' the previous node's critical distance plus or minus a multiple of depth,
                    ' floored at a fraction of depth, so the search tracks the previous critical
                    ' wedge instead of rescanning the full range.
                    If EHm And iNode > iTop + BinaryResources.GetInt(21) Then
                        SearchStart = Math.Max(LastCritDist - BinaryResources.GetDouble(16) * (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(CInt(iNode))), BinaryResources.GetDouble(2) * (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(CInt(iNode))))
                        SearchEnd = LastCritDist + BinaryResources.GetDouble(16) * (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(CInt(iNode)))
                    End If
                    If SearchStep = BinaryResources.GetDouble(8) Then
                        SearchStep = BinaryResources.GetDouble(237) * Wall.RES.L
                    End If
                    ' Seeds the node's minimum from a resource constant so the first accepted
                    ' trial replaces it.
                    MinPassForce(CInt(iNode)) = BinaryResources.GetDouble(252)
                    PassTrial = BinaryResources.GetDouble(8)
                    ' The step grows with depth but shrinks as more nodes lie between this node
                    ' and iTop, and has a lower bound. It is then capped twice below: at a fixed
                    ' maximum, and at the window width divided by a constant, which keeps the
                    ' number of trials across any window from falling below that divisor.
                    SearchStep = Math.Max(BinaryResources.GetDouble(16), (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(CInt(iNode))) / (BinaryResources.GetDouble(83) * (iNode - iTop + BinaryResources.GetDouble(97))))
                    SearchStep = Math.Min(SearchStep, BinaryResources.GetDouble(17))
                    SearchStep = Math.Min(SearchStep, Math.Abs(SearchEnd - SearchStart) / BinaryResources.GetDouble(97))

                    ' Trial tips run outward from the wall's right face (wall X plus wall width),
                    ' so distances in this loop are measured from that face.
                    For XTrial = Wall.RES.X + RetWall.WallWidth() + SearchStart To Wall.RES.X + RetWall.WallWidth() + SearchEnd Step SearchStep
                        ' Ratio of the ground height above the node at the trial X to the
                        ' horizontal distance from the wall face; it is used only to end the scan
                        ' early.
                        SlopeRatio = (SurfaceCalculations.Y_Surface(SuppNo, XTrial, Stage, RetWall, Project, BinaryResources.GetInt(1) <> 0) - Wall.RES.EL(CInt(iNode))) / (XTrial - Wall.RES.X - RetWall.WallWidth())
                        PassTrial = Rx_Pass(SuppNo, RetWall, Stage.WaterData, LorRSoil, Wall.RES.EL(CInt(iNode)), Wall.RES.X + RetWall.WallWidth(), XTrial, Stage, BaseStage, Bore,
                                            BinaryResources.GetDouble(8), SearchStep, BinaryResources.GetDouble(8), ValidFlag, WallType, Soils, Code, Section, EH4c, Wall, Project)
                        ' A trial counts only if it beats the current minimum and the validity
                        ' flag passed through Rx_Pass is above the threshold; the accepted value
                        ' is clamped from below by a resource constant.
                        If PassTrial < MinPassForce(CInt(iNode)) And ValidFlag > BinaryResources.GetInt(0) Then
                            MinPassForce(CInt(iNode)) = PassTrial
                            MinPassForce(CInt(iNode)) = Math.Max(MinPassForce(CInt(iNode)), BinaryResources.GetDouble(8))
                            ValidFlag = BinaryResources.GetInt(0)
                            ' CritX and LastCritDist record where the minimum was found; NextStart
                            ' and NextEnd are scaled from the same distance.
                            CritX(CInt(iNode)) = XTrial
                            LastCritDist = XTrial - Wall.RES.X - RetWall.WallWidth()
                            NextStart = BinaryResources.GetDouble(155) * (XTrial - Wall.RES.X - RetWall.WallWidth())
                            NextEnd = BinaryResources.GetDouble(83) * (XTrial - Wall.RES.X - RetWall.WallWidth())
                        End If
                        ' Once the surface-to-distance ratio drops below a threshold, or is
                        ' infinite because the horizontal distance is zero, no further trial tips
                        ' are tried for this node.
                        If SlopeRatio < BinaryResources.GetDouble(1) OrElse Double.IsInfinity(SlopeRatio) Then
                            Exit For
                        End If
                    Next
                    SearchStart = NextStart
                    SearchEnd = NextEnd
                Next
            End If
        End If

        'left side: search for the critical passive wedge at each node below the ground
        If LorRSoil = -1 Then
            ' On the left side the ground next to the wall is the last left surface point, so iTop
            ' and TopOffset use the upper bound of LeftSurface rather than its first point.
            iTop = WallDesign.Find_iAtEL(Wall, Stage.LeftSurface(Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y)
            iTop = Math.Max(iTop, BinaryResources.GetInt(1))
            If Wall.RES.EL(iTop) < Stage.LeftSurface(Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y Then
                TopOffset = Stage.LeftSurface(Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y - Wall.RES.EL(iTop)
            End If
            ' As on the right side, nodes at and above the ground get a fixed minimum and no wedge
            ' search.
            For iNode = BinaryResources.GetDouble(8) To iTop Step BinaryResources.GetDouble(9)
                MinPassForce(CInt(iNode)) = BinaryResources.GetDouble(8)
            Next
            If iTop < Wall.NodeCount() Then
                SearchStart = BinaryResources.GetDouble(452) * (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(iTop + BinaryResources.GetInt(0)))
                SearchEnd = BinaryResources.GetDouble(453) * (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(iTop + BinaryResources.GetInt(0)))
                For iNode = iTop + BinaryResources.GetInt(0) To Wall.NodeCount() Step BinaryResources.GetDouble(9)
                    MinPassForce(CInt(iNode)) = BinaryResources.GetDouble(252)
                    PassTrial = BinaryResources.GetDouble(8)
                    ' Window size uses the same depth and friction-angle rule as the right side,
                    ' measured from the wall's X rather than from its right face.
                    SearchStart = (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(CInt(iNode))) * StartFactor * Math.Tan(BinaryResources.GetDouble(231) + Wall.PassiveSpringsB(CInt(iNode)).FrictionAngle(SuppNo) / BinaryResources.GetDouble(11))
                    SearchEnd = (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(CInt(iNode))) * EndFactor * Math.Tan(BinaryResources.GetDouble(231) + Wall.PassiveSpringsB(CInt(iNode)).FrictionAngle(SuppNo) / BinaryResources.GetDouble(11))
                    ' The EHm narrowing matches the right side apart from the resource value used
                    ' for its floor.
                    If EHm And iNode > iTop + BinaryResources.GetInt(21) Then
                        SearchStart = Math.Max(LastCritDist - BinaryResources.GetDouble(16) * (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(CInt(iNode))), BinaryResources.GetDouble(234) * (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(CInt(iNode))))
                        SearchEnd = LastCritDist + BinaryResources.GetDouble(16) * (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(CInt(iNode)))
                    End If
                    If SearchStep = BinaryResources.GetDouble(8) Then
                        SearchStep = BinaryResources.GetDouble(237) * Wall.RES.L
                    End If
                    ' Unlike the right side, the step has no lower bound here; the caps below
                    ' still limit it from above.
                    SearchStep = (TopOffset + Wall.RES.EL(iTop) - Wall.RES.EL(CInt(iNode))) / (BinaryResources.GetDouble(83) * (iNode - iTop + BinaryResources.GetDouble(195)))
                    SearchStep = Math.Min(SearchStep, BinaryResources.GetDouble(17))
                    SearchStep = Math.Min(SearchStep, Math.Abs(SearchEnd - SearchStart) / BinaryResources.GetDouble(97))
                    ' A step equal to that resource value is replaced before it becomes the loop
                    ' step, whose size fixes how far each trial tip moves.
                    If SearchStep = BinaryResources.GetDouble(8) Then
                        SearchStep = BinaryResources.GetDouble(16)
                    End If

                    ' The negative step moves trial tips leftward, away from the wall, from wall X
                    ' minus the start distance to wall X minus the end distance.
                    For XTrial = Wall.RES.X - SearchStart To Wall.RES.X - SearchEnd Step -SearchStep
                        ' The distance here is wall X minus the trial X, which stays positive as
                        ' the tips move left.
                        SlopeRatio = (SurfaceCalculations.Y_Surface(SuppNo, XTrial, Stage, RetWall, Project, BinaryResources.GetInt(1) <> 0) - Wall.RES.EL(CInt(iNode))) / (Wall.RES.X - XTrial)
                        PassTrial = Rx_Pass(SuppNo, RetWall, Stage.WaterData, LorRSoil, Wall.RES.EL(CInt(iNode)), Wall.RES.X, XTrial, Stage, BaseStage, Bore,
                                            BinaryResources.GetDouble(8), SearchStep, BinaryResources.GetDouble(8), ValidFlag, WallType, Soils, Code, Section, EH4c, Wall, Project)
                        If PassTrial < MinPassForce(CInt(iNode)) And ValidFlag > BinaryResources.GetInt(0) Then
                            MinPassForce(CInt(iNode)) = PassTrial
                            MinPassForce(CInt(iNode)) = Math.Max(MinPassForce(CInt(iNode)), BinaryResources.GetDouble(8))
                            ValidFlag = BinaryResources.GetInt(0)
                            CritX(CInt(iNode)) = XTrial
                            ' LastCritDist is stored as a positive distance to the left of the
                            ' wall, so the EHm window for the next node lies on the correct side.
                            LastCritDist = Wall.RES.X - XTrial
                            NextEnd = BinaryResources.GetDouble(83) * (XTrial - Wall.RES.X)
                            NextStart = BinaryResources.GetDouble(155) * (XTrial - Wall.RES.X)
                        End If
                        If SlopeRatio < BinaryResources.GetDouble(1) OrElse Double.IsInfinity(SlopeRatio) Then
                            Exit For
                        End If
                    Next
                Next
            End If
        End If

        ' Runs after both wedge searches and before the level-ground pressures and force profile
        ' are built.
        Resist_Kp(SuppNo, Wall, LorRSoil)

        ' These arrays have the same node indexing as MinPassForce. PressA and PressB hold the
        ' pressures on the two sides of each node at the surface elevation; PressMaxA and
        ' PressMaxB hold them at the highest ground point.
        ReDim PassForceLevel(Wall.NodeCount() + BinaryResources.GetInt(0) - 1)
        ReDim PressA(Wall.NodeCount() + BinaryResources.GetInt(0) - 1)
        ReDim PressB(Wall.NodeCount() + BinaryResources.GetInt(0) - 1)
        ReDim PressMaxA(Wall.NodeCount() + BinaryResources.GetInt(0) - 1)
        ReDim PressMaxB(Wall.NodeCount() + BinaryResources.GetInt(0) - 1)
        ' A fresh stage whose only set surface is a flat two-point line, so SVE sees level ground
        ' instead of the real slope.
        LevelStage = New StageSettings()

        'soil force currently on the wall
        SoilForce = SlopeStability.SoilForceOnWallSide(Wall, SuppNo, BinaryResources.GetInt(1), Wall.NodeCount(), BinaryResources.GetInt(0) <> 0, LorRSoil, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8))

        'level ground passive pressures for comparison
        If LorRSoil = -1 Then
            GroundElev = Stage.LeftSurface(Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
            ' MaxGroundElev becomes the highest Y among the surface points scanned and never falls
            ' below GroundElev; for point elevations 10, 12 and 11 it is 12.
            MaxGroundElev = GroundElev
            For iNode = BinaryResources.GetDouble(9) To Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetDouble(9)
                MaxGroundElev = Math.Max(MaxGroundElev, Stage.LeftSurface(CInt(iNode)).Y)
            Next
            ' A top force is added only when the active wall top is below the ground. Otherwise
            ' TopForceL and the two level factors keep their initial values, which
            ' ReturnKP_LevelGround then receives.
            If Stage.WallTopActive < GroundElev Then
                TopForceL = PassiveP_LevelGround(SuppNo, Stage.LeftSurface(Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X, GroundElev, Stage.WallTopActive, BinaryResources.GetDouble(1),
                                                 Section, LevelFactor1, LevelFactor2, RetWall, WaterElevLeft, Bore, Soils, Code, EH4c, Stage, Project)
            End If

            ' The flat surface runs from the first to the last X of the real left surface at the
            ' ground elevation next to the wall.
            LevelStage.LeftSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {}
            LevelStage.LeftSurface(BinaryResources.GetInt(1)).X = Stage.LeftSurface(BinaryResources.GetInt(1)).X
            LevelStage.LeftSurface(BinaryResources.GetInt(1)).Y = GroundElev
            LevelStage.LeftSurface(BinaryResources.GetInt(0)).X = Stage.LeftSurface(Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X
            LevelStage.LeftSurface(BinaryResources.GetInt(0)).Y = GroundElev

            ' Only nodes at or below the level ground get a pressure; nodes above it keep their
            ' initial array values.
            For iNode = BinaryResources.GetDouble(8) To Wall.NodeCount() Step BinaryResources.GetDouble(9)
                If Wall.RES.EL(CInt(iNode)) <= GroundElev Then
                    ' The pressure coefficient is a ratio of two terms built from the sine of the
                    ' node's friction angle. The pressure is vertical stress times that
                    ' coefficient, plus a cohesion term scaled by its square root, computed once
                    ' for each of the node's two sides. On the left, the ActiveSprings friction
                    ' and cohesion and WaterPressureO are used.
                    Kp = (BinaryResources.GetDouble(9) + Math.Sin(Wall.ActiveSpringsA(CInt(iNode)).FrictionAngle(SuppNo))) / (BinaryResources.GetDouble(9) - Math.Sin(Wall.ActiveSpringsA(CInt(iNode)).FrictionAngle(SuppNo)))
                    VertStress = SurfaceCalculations.SVE(Project.Slabs, SuppNo, Wall.RES.X, Wall.RES.EL(CInt(iNode)), WaterElevLeft, Wall.WaterPressureO(CInt(iNode), SuppNo), LevelStage, Bore, RetWall,
                                                         BinaryResources.GetInt(0) <> 0, WallType, Soils, Section, BinaryResources.GetInt(0) <> 0, EH4c, Code, BinaryResources.GetInt(0) <> 0, Project)
                    PressA(CInt(iNode)) = VertStress * Kp + BinaryResources.GetDouble(11) * Wall.ActiveSpringsA(CInt(iNode)).Cohesion(SuppNo) * Math.Sqrt(Kp)
                    Kp = (BinaryResources.GetDouble(9) + Math.Sin(Wall.ActiveSpringsB(CInt(iNode)).FrictionAngle(SuppNo))) / (BinaryResources.GetDouble(9) - Math.Sin(Wall.ActiveSpringsB(CInt(iNode)).FrictionAngle(SuppNo)))
                    PressB(CInt(iNode)) = VertStress * Kp + BinaryResources.GetDouble(11) * Wall.ActiveSpringsB(CInt(iNode)).Cohesion(SuppNo) * Math.Sqrt(Kp)
                End If
            Next

            'level ground at the highest point of the ground
            If MaxGroundElev >= GroundElev Then
                ' The same flat surface is raised to MaxGroundElev and evaluated with
                ' ReturnKP_LevelGround, giving the highest-ground pressures that
                ' PassiveP_Slope_LimitPressures can use at the end.
                LevelStage.LeftSurface(BinaryResources.GetInt(1)).X = Stage.LeftSurface(BinaryResources.GetInt(1)).X
                LevelStage.LeftSurface(BinaryResources.GetInt(1)).Y = MaxGroundElev
                LevelStage.LeftSurface(BinaryResources.GetInt(0)).X = Stage.LeftSurface(Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                LevelStage.LeftSurface(BinaryResources.GetInt(0)).Y = MaxGroundElev
                For iNode = BinaryResources.GetDouble(8) To Wall.NodeCount() Step BinaryResources.GetDouble(9)
                    If Wall.RES.EL(CInt(iNode)) <= MaxGroundElev Then
                        Kp = ReturnKP_LevelGround(Wall.ActiveSpringsA(CInt(iNode)).FrictionAngle(SuppNo), RetWall, Stage, LevelFactor1, LevelFactor2)
                        VertStress = SurfaceCalculations.SVE(Project.Slabs, SuppNo, Wall.RES.X, Wall.RES.EL(CInt(iNode)), WaterElevLeft, Wall.WaterPressureO(CInt(iNode), SuppNo), LevelStage, Bore, RetWall,
                                                             BinaryResources.GetInt(0) <> 0, WallType, Soils, Section, BinaryResources.GetInt(0) <> 0, EH4c, Code, BinaryResources.GetInt(0) <> 0, Project)
                        PressMaxA(CInt(iNode)) = VertStress * Kp + BinaryResources.GetDouble(11) * Wall.ActiveSpringsA(CInt(iNode)).Cohesion(SuppNo) * Math.Sqrt(Kp)
                        Kp = ReturnKP_LevelGround(Wall.ActiveSpringsB(CInt(iNode)).FrictionAngle(SuppNo), RetWall, Stage, LevelFactor1, LevelFactor2)
                        PressMaxB(CInt(iNode)) = VertStress * Kp + BinaryResources.GetDouble(11) * Wall.ActiveSpringsB(CInt(iNode)).Cohesion(SuppNo) * Math.Sqrt(Kp)
                    End If
                Next
            End If

            'sum the level ground passive force down the wall
            PassForceLevel(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            ' Each increment is the elevation drop between a node and the one above, times the sum
            ' of the upper node's B pressure and this node's A pressure, divided by a resource
            ' constant. The force therefore accumulates from the top of the wall down.
            For iNode = BinaryResources.GetDouble(9) To Wall.NodeCount() Step BinaryResources.GetDouble(9)
                ForceIncrement = (Wall.RES.EL(CInt(iNode - BinaryResources.GetDouble(9))) - Wall.RES.EL(CInt(iNode))) * (PressB(CInt(iNode - BinaryResources.GetDouble(9))) + PressA(CInt(iNode))) / BinaryResources.GetDouble(11)
                PassForceLevel(CInt(iNode)) = PassForceLevel(CInt(iNode - BinaryResources.GetDouble(9))) + ForceIncrement
            Next
            ' The force above the wall top is added from node Wall.RES.bb(SuppNo) down, so every
            ' node below that point carries it in its cumulative total.
            If TopForceL > BinaryResources.GetDouble(8) Then
                For iNode = Wall.RES.bb(SuppNo) To Wall.NodeCount() Step BinaryResources.GetDouble(9)
                    PassForceLevel(CInt(iNode)) += TopForceL
                Next
            End If
        Else
            ' On the right the ground next to the wall is the first right surface point, the
            ' mirror of the left-side choice above.
            GroundElev = Stage.RightSurface(BinaryResources.GetInt(1)).Y
            MaxGroundElev = GroundElev
            For iNode = BinaryResources.GetDouble(9) To Stage.RightSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetDouble(9)
                MaxGroundElev = Math.Max(MaxGroundElev, Stage.RightSurface(CInt(iNode)).Y)
            Next
            ' Uses the right water elevation and the first right surface point; TopForceR and the
            ' level factors follow the same rule as on the left.
            If Stage.WallTopActive < Stage.RightSurface(BinaryResources.GetInt(1)).Y Then
                TopForceR = PassiveP_LevelGround(SuppNo, Stage.RightSurface(BinaryResources.GetInt(1)).X, Stage.RightSurface(BinaryResources.GetInt(1)).Y, Stage.WallTopActive, BinaryResources.GetDouble(1),
                                                 Section, LevelFactor1, LevelFactor2, RetWall, WaterElevRight, Bore, Soils, Code, EH4c, Stage, Project)
            End If

            ' The flat right surface spans the real right surface from its first to its last X.
            LevelStage.RightSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {}
            LevelStage.RightSurface(BinaryResources.GetInt(1)).X = Stage.RightSurface(BinaryResources.GetInt(1)).X
            LevelStage.RightSurface(BinaryResources.GetInt(1)).Y = GroundElev
            LevelStage.RightSurface(BinaryResources.GetInt(0)).X = Stage.RightSurface(Stage.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X
            LevelStage.RightSurface(BinaryResources.GetInt(0)).Y = GroundElev

            ' On the right, the vertical stress is taken at the wall's right face (RetWall.X plus
            ' wall width), using the PassiveSprings properties and WaterPressureP.
            For iNode = BinaryResources.GetDouble(8) To Wall.NodeCount() Step BinaryResources.GetDouble(9)
                If Wall.RES.EL(CInt(iNode)) <= GroundElev Then
                    Kp = (BinaryResources.GetDouble(9) + Math.Sin(Wall.PassiveSpringsA(CInt(iNode)).FrictionAngle(SuppNo))) / (BinaryResources.GetDouble(9) - Math.Sin(Wall.PassiveSpringsA(CInt(iNode)).FrictionAngle(SuppNo)))
                    VertStress = SurfaceCalculations.SVE(Project.Slabs, SuppNo, RetWall.X + RetWall.WallWidth(), Wall.RES.EL(CInt(iNode)), WaterElevRight, Wall.WaterPressureP(CInt(iNode), SuppNo), LevelStage, Bore, RetWall,
                                                         BinaryResources.GetInt(0) <> 0, WallType, Soils, Section, BinaryResources.GetInt(0) <> 0, EH4c, Code, BinaryResources.GetInt(0) <> 0, Project)
                    PressA(CInt(iNode)) = VertStress * Kp + BinaryResources.GetDouble(11) * Wall.PassiveSpringsA(CInt(iNode)).Cohesion(SuppNo) * Math.Sqrt(Kp)
                    Kp = (BinaryResources.GetDouble(9) + Math.Sin(Wall.PassiveSpringsB(CInt(iNode)).FrictionAngle(SuppNo))) / (BinaryResources.GetDouble(9) - Math.Sin(Wall.PassiveSpringsB(CInt(iNode)).FrictionAngle(SuppNo)))
                    PressB(CInt(iNode)) = VertStress * Kp + BinaryResources.GetDouble(11) * Wall.PassiveSpringsB(CInt(iNode)).Cohesion(SuppNo) * Math.Sqrt(Kp)
                End If
            Next

            'level ground at the highest point of the ground
            If MaxGroundElev >= GroundElev Then
                LevelStage.RightSurface(BinaryResources.GetInt(1)).X = Stage.RightSurface(BinaryResources.GetInt(1)).X
                LevelStage.RightSurface(BinaryResources.GetInt(1)).Y = MaxGroundElev
                LevelStage.RightSurface(BinaryResources.GetInt(0)).X = Stage.RightSurface(Stage.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                LevelStage.RightSurface(BinaryResources.GetInt(0)).Y = MaxGroundElev
                For iNode = BinaryResources.GetDouble(8) To Wall.NodeCount() Step BinaryResources.GetDouble(9)
                    If Wall.RES.EL(CInt(iNode)) <= MaxGroundElev Then
                        Kp = ReturnKP_LevelGround(Wall.PassiveSpringsA(CInt(iNode)).FrictionAngle(SuppNo), RetWall, Stage, LevelFactor1, LevelFactor2)
                        VertStress = SurfaceCalculations.SVE(Project.Slabs, SuppNo, RetWall.X + RetWall.WallWidth(), Wall.RES.EL(CInt(iNode)), WaterElevRight, Wall.WaterPressureP(CInt(iNode), SuppNo), LevelStage, Bore, RetWall,
                                                             BinaryResources.GetInt(0) <> 0, WallType, Soils, Section, BinaryResources.GetInt(0) <> 0, EH4c, Code, BinaryResources.GetInt(0) <> 0, Project)
                        PressMaxA(CInt(iNode)) = VertStress * Kp + BinaryResources.GetDouble(11) * Wall.PassiveSpringsA(CInt(iNode)).Cohesion(SuppNo) * Math.Sqrt(Kp)
                        Kp = ReturnKP_LevelGround(Wall.PassiveSpringsB(CInt(iNode)).FrictionAngle(SuppNo), RetWall, Stage, LevelFactor1, LevelFactor2)
                        PressMaxB(CInt(iNode)) = VertStress * Kp + BinaryResources.GetDouble(11) * Wall.PassiveSpringsB(CInt(iNode)).Cohesion(SuppNo) * Math.Sqrt(Kp)
                    End If
                Next
            End If

            'sum the level ground passive force down the wall
            PassForceLevel(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            ' The sum starts just below the node at the ground elevation, so nodes above the
            ' ground contribute nothing to the right-side total.
            For iNode = Math.Max(WallDesign.Find_iAtEL(Wall, GroundElev), BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) To Wall.NodeCount() Step BinaryResources.GetDouble(9)
                ForceIncrement = (Wall.RES.EL(CInt(iNode - BinaryResources.GetDouble(9))) - Wall.RES.EL(CInt(iNode))) * (PressB(CInt(iNode - BinaryResources.GetDouble(9))) + PressA(CInt(iNode))) / BinaryResources.GetDouble(11)
                PassForceLevel(CInt(iNode)) = PassForceLevel(CInt(iNode - BinaryResources.GetDouble(9))) + ForceIncrement
            Next
            ' TopForceR is added from the same node index as on the left side.
            If TopForceR > BinaryResources.GetDouble(8) Then
                For iNode = Wall.RES.bb(SuppNo) To Wall.NodeCount() Step BinaryResources.GetDouble(9)
                    PassForceLevel(CInt(iNode)) += TopForceR
                Next
            End If
        End If

        'adjust the soil pressures on the wall to the critical passive forces
        If Stage.WedgeSettingsData.UseSlopeAdjust Then
            ' The slope-adjust path is the only one given iTop and the critical wedge positions in
            ' CritX.
            PassiveP_Slope_AdjustSoilPressures(SuppNo, Wall, iTop, LorRSoil, MinPassForce, PassForceLevel, Stage, CritX, RetWall, Project)
        Else
            ' The net method reshapes the pressures first; the check that follows then scales them
            ' only if the total still exceeds the wedge minimum at the bottom node.
            PassiveP_Slope_AdjustSoilPressuresNetMethod(SuppNo, Wall, LorRSoil, MinPassForce, PassForceLevel)
            ReDim SoilForceArr(Wall.NodeCount() + BinaryResources.GetInt(0) - 1)
            ' SoilForceArr is rebuilt from the adjusted pressures so the comparison below sees the
            ' result of the net method.
            Set_SoilForceArray(SoilForceArr, Wall, LorRSoil, SuppNo)
            ' Both totals are rounded to the same number of digits before comparing, so tiny
            ' differences do not trigger scaling.
            If Math.Round(SoilForceArr(Wall.NodeCount()), BinaryResources.GetInt(2)) > Math.Round(MinPassForce(Wall.NodeCount()), BinaryResources.GetInt(2)) Then
                ' For example, a bottom soil force of 120 against a wedge minimum of 90 gives a
                ' ratio of 0.75, and all passive pressures on this side are multiplied by 0.75.
                Ratio = MinPassForce(Wall.NodeCount()) / SoilForceArr(Wall.NodeCount())
                Multiply_PassPressures(Wall, LorRSoil, SuppNo, Ratio)
            End If
            ' Spike removal always runs after scaling on this path. The optional smoothing passes
            ' follow in a fixed order: noise-adaptive, then layer-based, then bottom-up fitting.
            PassiveP_Slope_Wedge_SmoothSpikes(SuppNo, LorRSoil, BinaryResources.GetDouble(43), Wall, MinPassForce)
            If Stage.WedgeSettingsData.UseSmoothing Then
                PassiveP_NoiseAdaptiveSmoothing(SuppNo, LorRSoil, Wall)
                PassiveP_AdaptiveLayerSmoothing(SuppNo, LorRSoil, Wall)
                PassiveP_BottomUpNoiseFitting(Wall, SuppNo, LorRSoil)
            End If
        End If

        'limit the pressures where the soil force equals the level ground force
        If Math.Round(SoilForce, BinaryResources.GetInt(15)) = Math.Round(PassForceLevel(Wall.NodeCount()), BinaryResources.GetInt(15)) Then
            ' Both forces are rounded to the same digit count before comparing, and only on a
            ' match are the pressures limited by the highest-ground arrays built earlier.
            PassiveP_Slope_LimitPressures(SuppNo, Wall, LorRSoil, PressMaxA, PressMaxB)
        End If

    End Sub

End Module
