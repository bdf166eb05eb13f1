' Adjusts per-node spring values stored on a WallAnalysis.WallSolver for one stage column, and
' builds ground-surface point lists for a stage span. Each spring routine picks either the
' ActiveSprings or the PassiveSprings A/B arrays from a side flag, then walks nodes down to
' WALL.NodeCount(). Several routines derive a per-interval value by dividing the difference of a
' cumulative per-node array by the RES.EL gap between neighbouring nodes, and then write it into
' Flow. Every routine mutates WALL in place, and many loops read a neighbour's Flow that the same
' loop has just rewritten, so node order and call order change the outcome. The side-flag test is
' not uniform across methods: some test -1, some test <= GetInt(1), and the smoothing routines
' test = GetInt(0), where that value selects PassiveSprings.
Partial Module SoilSpringSetup
    ''' <summary>
    ''' Rewrites Flow for column hwspan on one side: the ActiveSprings pair when wedgeLeftOrRight is
    ''' -1, and the PassiveSprings pair otherwise. xSide is treated as a running total per node.
    ''' Three phases follow in order: an optional linear ramp ending at the first positive xSide
    ''' node, a per-node recompute below that node, and run-by-run smoothing from the surface node
    ''' down to the last node.
    ''' </summary>
    Public Sub PassiveWedgeSmoothSpikes(ByRef wedgeLeftOrRight As Integer, ByRef ris As StageListHelpers.StageSettings, ByRef WALL As WallAnalysis.WallSolver, ByRef hwspan As Integer, ByRef xSide() As Double, ByRef ptna() As Double, ByRef slopeFactor() As Double)

        If wedgeLeftOrRight = -1 Then
            '=========================================left passive

            Dim surfaceElLeft As Double = ris.GetSurfaceELleft()
            ' The node Find_iAtEL returns for the left surface level. It opens the first smoothing
            ' run at the end and also feeds the ramp's top index.
            Dim ipass_L As Integer = WallDesign.Find_iAtEL(WALL.RES.EL, surfaceElLeft)

            ' Index of the first positive xSide entry. The ramp branch applies only when this lies
            ' more than GetInt(2) nodes past ipass_L.
            Dim ileftmin = GeometryHelpers.ArrayFind1stPositiveIndex(xSide)
            Dim factor As Double = BinaryResources.GetDouble(83)
            ' Start of the per-node loop when the ramp branch is skipped. The ramp branch moves it
            ' to just past ileftmin.
            Dim kendpointsmooth_L As Integer = BinaryResources.GetInt(0)
            Dim QLEFT As Double

            If ileftmin > (ipass_L + BinaryResources.GetInt(2)) Then
                ' Ramp top node: the sum of ileftmin and ipass_L scaled by GetDouble(17). CInt
                ' rounds to nearest, with halves going to the even integer.
                Dim kendpoint_L As Integer = CInt(BinaryResources.GetDouble(17) * (ileftmin + ipass_L))
                ' Trial value at ileftmin: the scaled xSide total over the RES.EL gap just above
                ' that node. It is compared with AtRestV times factor and slopeFactor to decide
                ' whether the ramp replaces the existing Flow.
                QLEFT = BinaryResources.GetDouble(11) * xSide(ileftmin) / (WALL.RES.EL(ileftmin - BinaryResources.GetInt(0)) - WALL.RES.EL(ileftmin))

                ' When the trial does not exceed the limit, nodes kendpoint_L..ileftmin keep their
                ' current Flow untouched.
                If QLEFT > WALL.AtRestV(ileftmin, hwspan) * factor * slopeFactor(ileftmin) Then
                    'passive side active
                    QLEFT = xSide(ileftmin) / (WALL.RES.EL(kendpoint_L) - WALL.RES.EL(ileftmin - BinaryResources.GetInt(0)))
                    For ktop = kendpoint_L To ileftmin
                        ' Example: with RES.EL 10 at kendpoint_L, 6 at ileftmin and 8 at ktop,
                        ' Flow becomes QLEFT*(10-8)/(10-6), which is half of QLEFT.
                        WALL.ActiveSpringsA(ktop).Flow(hwspan) = QLEFT * (WALL.RES.EL(kendpoint_L) - WALL.RES.EL(ktop)) / (WALL.RES.EL(kendpoint_L) - WALL.RES.EL(ileftmin))
                        ' Each ramped A spring is passed with the B spring, ptna and slopeFactor
                        ' of the same node to the passive adjustment helper.
                        AdjustJsoilSpringPassivePressureFromI(WALL.ActiveSpringsA(ktop), hwspan, WALL.ActiveSpringsB(ktop), ptna(ktop), slopeFactor(ktop))
                    Next
                End If

                ' The per-node pass then starts GetInt(0) nodes past ileftmin, so the ramped nodes
                ' are not recomputed by it.
                kendpointsmooth_L = ileftmin + BinaryResources.GetInt(0)
            End If

            For ksmooth = kendpointsmooth_L To WALL.NodeCount()

                ' Interval value: the xSide increase from the previous node, scaled and divided by
                ' the RES.EL gap, minus the previous node's B Porosity. Equal neighbouring RES.EL
                ' values make the divisor zero, which in Double arithmetic gives an infinity or
                ' NaN instead of an exception.
                QLEFT = BinaryResources.GetDouble(11) * (xSide(ksmooth) - xSide(ksmooth - BinaryResources.GetInt(0))) / (WALL.RES.EL(ksmooth - BinaryResources.GetInt(0)) - WALL.RES.EL(ksmooth)) - WALL.ActiveSpringsB(ksmooth - BinaryResources.GetInt(0)).Porosity(hwspan)

                ' Only values above GetDouble(8) overwrite Flow. Any other node keeps whatever
                ' Flow it held before this call, so the result depends on earlier stages of setup.
                If QLEFT > BinaryResources.GetDouble(8) Then
                    WALL.ActiveSpringsA(ksmooth).Flow(hwspan) = QLEFT
                    AdjustJsoilSpringActivePressureFromI(WALL.ActiveSpringsA(ksmooth), hwspan, WALL.ActiveSpringsB(ksmooth), ptna(ksmooth), slopeFactor(ksmooth))
                End If


            Next

            ' kstart_L marks the first node of the current run. Each closed run starts the next
            ' one at its own end node, so neighbouring runs share a boundary node.
            Dim kstart_L As Integer = ipass_L

            Dim kmid As Integer
            Dim kend As Integer

            kmid = WALL.NodeCount()
            ' Setting kend to the last node makes the loop's final iteration always close and
            ' smooth the remaining run.
            kend = WALL.NodeCount()

            For jsmooth = ipass_L To WALL.NodeCount()
                ' A run closes when the SoilIndex test, mapped to 1 or 0, equals GetInt(1), or
                ' when the last node is reached. The test compares the A spring at jsmooth with
                ' the B spring at the run start.
                If If(WALL.ActiveSpringsA(jsmooth).SoilIndex(hwspan) = WALL.ActiveSpringsB(kstart_L).SoilIndex(hwspan), 1, 0) = BinaryResources.GetInt(1) Or jsmooth = kend Then
                    WALL.Smooth_SPLI_l_pass(hwspan, kstart_L, jsmooth, CBool(BinaryResources.GetInt(0)), BinaryResources.GetDouble(85))
                    kstart_L = jsmooth
                End If

            Next
            '===================================================
        Else
            ' Mirror of the left branch on the PassiveSprings pair, with two differences: the ramp
            ' limit uses ResultsRa instead of AtRestV, and the ramp starts at the surface node
            ' itself.
            Dim surfaceElRight As Double = ris.GetSurfaceELright()
            Dim ipass As Integer = WallDesign.Find_iAtEL(WALL.RES.EL, surfaceElRight)
            Dim irightmin = GeometryHelpers.ArrayFind1stPositiveIndex(xSide)
            Dim QRIGHT As Double
            Dim factor As Double = BinaryResources.GetDouble(83)
            Dim ikstartsmooth As Integer = BinaryResources.GetInt(0)
            If irightmin > ipass + BinaryResources.GetInt(2) Then
                ' Unlike the left branch, the ramp top is ipass directly, with no scaling of the
                ' two indices.
                Dim ikendpoint As Integer = ipass
                QRIGHT = BinaryResources.GetDouble(11) * xSide(irightmin) / (WALL.RES.EL(irightmin - BinaryResources.GetInt(0)) - WALL.RES.EL(irightmin))
                ' When the trial does not exceed ResultsRa times factor and slopeFactor at
                ' irightmin, the nodes from ipass to irightmin keep their existing Flow.
                If QRIGHT > WALL.ResultsRa(irightmin, hwspan) * factor * slopeFactor(irightmin) Then
                    'passive side active
                    QRIGHT = xSide(irightmin) / (WALL.RES.EL(ikendpoint) - WALL.RES.EL(irightmin - BinaryResources.GetInt(0)))
                    For ktop = ikendpoint To irightmin
                        ' Same linear ramp as on the left: zero Flow at ikendpoint rising to
                        ' QRIGHT at irightmin in proportion to the RES.EL distance.
                        WALL.PassiveSpringsA(ktop).Flow(hwspan) = QRIGHT * (WALL.RES.EL(ikendpoint) - WALL.RES.EL(ktop)) / (WALL.RES.EL(ikendpoint) - WALL.RES.EL(irightmin))
                        AdjustJsoilSpringPassivePressureFromI(WALL.PassiveSpringsA(ktop), hwspan, WALL.PassiveSpringsB(ktop), ptna(ktop), slopeFactor(ktop))
                    Next
                End If

                ' The per-node pass resumes just past irightmin so the ramped nodes are skipped.
                ikstartsmooth = irightmin + BinaryResources.GetInt(0)
            End If

            For ksmooth = ikstartsmooth To WALL.NodeCount()

                ' Same interval formula as the left branch, but it subtracts the previous node's
                ' PassiveSprings B Porosity.
                QRIGHT = BinaryResources.GetDouble(11) * (xSide(ksmooth) - xSide(ksmooth - BinaryResources.GetInt(0))) / (WALL.RES.EL(ksmooth - BinaryResources.GetInt(0)) - WALL.RES.EL(ksmooth)) - WALL.PassiveSpringsB(ksmooth - BinaryResources.GetInt(0)).Porosity(hwspan)

                ' Values at or below GetDouble(8) leave the node's earlier Flow in place.
                If QRIGHT > BinaryResources.GetDouble(8) Then
                    WALL.PassiveSpringsA(ksmooth).Flow(hwspan) = QRIGHT
                    AdjustJsoilSpringActivePressureFromI(WALL.PassiveSpringsA(ksmooth), hwspan, WALL.PassiveSpringsB(ksmooth), ptna(ksmooth), slopeFactor(ksmooth))
                End If


            Next


            ' Runs start at the right surface node and close on the same SoilIndex test or at the
            ' last node; each closed run is handed to Smooth_SPRI_R_pass.
            Dim kstart As Integer = ipass

            Dim kmiddle As Integer
            Dim kend As Integer
            kmiddle = WALL.NodeCount()
            kend = WALL.NodeCount()

            For jsmooth = ipass To WALL.NodeCount()
                If If(WALL.PassiveSpringsA(jsmooth).SoilIndex(hwspan) = WALL.PassiveSpringsB(kstart).SoilIndex(hwspan), 1, 0) = BinaryResources.GetInt(1) Or jsmooth = kend Then
                    WALL.Smooth_SPRI_R_pass(hwspan, kstart, jsmooth, CBool(BinaryResources.GetInt(0)), BinaryResources.GetDouble(85))
                    kstart = jsmooth
                End If

            Next
        End If

    End Sub
    ''' <summary>
    ''' Calculates the Available space for the Passive bulk to deform towards
    ''' alteast 2:1 slope given down under and away from the wall + the vertical offset from the state of rest at the end of active state 
    ''' </summary>
    Public Function RT_PassPT_Dx(ByRef LowerLimit As Double, ByRef StandardPoint As NodeTools.Node, ByRef NewFactoredPointXMin As GraphDrawing2.DataPoint, ByRef iwedge As Integer) As Double
        ' Returns the smaller of two room measures. The first is the vertical room (LowerLimit -
        ' StandardPoint.Y)/iwedge. The second is the plan distance |NewFactoredPointXMin.X -
        ' StandardPoint.X| divided by GetInt(2)*iwedge. Example: LowerLimit 8, StandardPoint.Y 2
        ' and iwedge 2 make the first term 3, so the result is never above 3. Because the
        ' divisions are Double divisions, an iwedge of 0 gives infinities or NaN instead of an
        ' exception.
        Return Math.Min((LowerLimit - StandardPoint.Y) / iwedge, Math.Abs(NewFactoredPointXMin.X - StandardPoint.X) / (BinaryResources.GetInt(2) * iwedge))
    End Function



    ''' <summary>
    ''' Builds the surface polyline across one stage span. The bounds are ordered, the surface level
    ''' at each bound is evaluated, and the chosen surface's points are copied between those ends.
    ''' Segments are then densified at a spacing tied to the span width. The returned list is new
    ''' and is filled only here.
    ''' </summary>
    Public Function StageSurfaceAssemblePointList(ByRef New_Wall As StageListHelpers.StageSettings, ByRef retWall As WallAnalysis.RetainingWall, ByRef StageLeft As Double, ByRef StageRight As Double, ByRef WallPointMaxIndex As Integer, ByRef Kassembly As Integer, ByRef InputGeotech As CountryLookup.ProjectModel) As List(Of GraphDrawing2.DataPoint)

        Dim NewSurface As New List(Of GraphDrawing2.DataPoint)

        Dim exc_L_x As Double = StageLeft
        Dim exc_R_x As Double = StageRight
        ' Bounds may arrive in either order. For example, StageLeft 12 and StageRight 4 are
        ' swapped so that exc_L_x is 4 and exc_R_x is 12 before any surface lookups.
        If exc_L_x > exc_R_x Then
            GeometryHelpers.SwapValues(exc_L_x, exc_R_x)
        End If
        ' Both end levels come from Y_Surface with side -1 and the same stage data. The copy step
        ' uses them as the exact end points and to drop duplicates at the bounds.
        Dim spanElLeft As Double = SurfaceCalculations.Y_Surface(-1, exc_L_x, New_Wall, retWall, InputGeotech, CBool(BinaryResources.GetInt(1)))
        Dim spanElRight As Double = SurfaceCalculations.Y_Surface(-1, exc_R_x, New_Wall, retWall, InputGeotech, CBool(BinaryResources.GetInt(1)))

        ' Kassembly at or below GetInt(1) takes LeftSurface; any larger value takes RightSurface.
        If Kassembly <= BinaryResources.GetInt(1) Then
            StageSurfacePointListAddPTS(New_Wall.LeftSurface, NewSurface, exc_L_x, exc_R_x, spanElLeft, spanElRight, WallPointMaxIndex)
        Else
            StageSurfacePointListAddPTS(New_Wall.RightSurface, NewSurface, exc_L_x, exc_R_x, spanElLeft, spanElRight, WallPointMaxIndex)
        End If

        ' The densify spacing is the span width divided by GetDouble(60), so wider spans get
        ' proportionally wider spacing.
        Dim SurfaceInterval As Double = (exc_R_x - exc_L_x) / BinaryResources.GetDouble(60)
        SplitSurfacePointList(NewSurface, SurfaceInterval)
        Return NewSurface

    End Function


    ''' <summary>
    ''' Copies SurPT into NewSurface between the two bounds. WallPointMaxIndex serves both as the
    ''' direction switch and as the For loop step. One bound's end point is written first and the
    ''' other's last, so the list runs from one end to the other.
    ''' </summary>
    Public Sub StageSurfacePointListAddPTS(ByRef SurPT() As GraphDrawing2.DataPoint, ByRef NewSurface As List(Of GraphDrawing2.DataPoint), ByRef exc_L_x As Double, ByRef exc_R_x As Double, ByRef spanElLeft As Double, ByRef spanElRight As Double, ByRef WallPointMaxIndex As Integer)
        Dim NewPT As GraphDrawing2.DataPoint
        ' Upper bound of SurPT along dimension GetInt(1). It is the loop end in the forward
        ' direction and becomes the loop start when the direction is reversed.
        Dim SurPTUbound As Integer = SurPT.GetUpperBound(BinaryResources.GetInt(1))
        If WallPointMaxIndex > BinaryResources.GetInt(1) Then
            '==========L->R
            NewPT.X = exc_L_x
            NewPT.Y = spanElLeft
            NewSurface.Add(NewPT)
        Else
            NewPT.X = exc_R_x
            NewPT.Y = spanElRight
            NewSurface.Add(NewPT)
        End If
        Dim FROM_ As Integer
        ' For the reverse direction the start and end indices are exchanged, so the loop walks
        ' SurPT from its upper bound back down with the negative step.
        If WallPointMaxIndex < BinaryResources.GetInt(1) Then GeometryHelpers.SwapValues(FROM_, SurPTUbound)
        For I = FROM_ To SurPTUbound Step WallPointMaxIndex
            ' Points strictly inside the span are always kept. A point sitting exactly on a bound
            ' is kept only when its Y differs from that bound's evaluated level, because an equal
            ' point would duplicate the end point written before or after this loop.
            If SurPT(I).X > exc_L_x And SurPT(I).X < exc_R_x Then
                NewSurface.Add(SurPT(I))
            ElseIf SurPT(I).X = exc_L_x Then
                If SurPT(I).Y <> spanElLeft Then
                    NewSurface.Add(SurPT(I))
                End If
            ElseIf SurPT(I).X = exc_R_x Then
                If SurPT(I).Y <> spanElRight Then
                    NewSurface.Add(SurPT(I))
                End If
            End If
        Next
        ' The closing end point is the bound opposite the opening one, chosen by the same sign
        ' test on WallPointMaxIndex.
        If WallPointMaxIndex < BinaryResources.GetInt(1) Then
            NewPT.X = exc_L_x
            NewPT.Y = spanElLeft
            NewSurface.Add(NewPT)
        Else
            NewPT.X = exc_R_x
            NewPT.Y = spanElRight
            NewSurface.Add(NewPT)
        End If
    End Sub

    ''' <summary>
    ''' Inserts evenly spaced points into any segment whose plan length exceeds SurfaceInterval. The
    ''' list is changed in place, and an empty list or an interval equal to GetDouble(8) returns it
    ''' unchanged.
    ''' </summary>
    Public Sub SplitSurfacePointList(ByRef NewSurface As List(Of GraphDrawing2.DataPoint), ByRef SurfaceInterval As Double)
        If NewSurface.Count > BinaryResources.GetInt(0) Then
            If SurfaceInterval <> BinaryResources.GetDouble(8) Then
                Dim I As Integer
' The scan restarts here after every insertion. A VB For evaluates its end bound only once, so
' this jump is what lets the loop see the grown Count and continue past the new points.
Retry_:
                Dim pt1, pt2 As GraphDrawing2.DataPoint
                For PointeIndex = I To NewSurface.Count - BinaryResources.GetInt(3)
                    pt1 = NewSurface(PointeIndex)
                    pt2 = NewSurface(PointeIndex + BinaryResources.GetInt(0))
                    ' Plan distance between consecutive points, computed by Node_DistancePlan,
                    ' decides whether the segment needs splitting.
                    Dim DXPT As Double = GeometryHelpers.Node_DistancePlan(pt1, pt2)
                    NewSurface(PointeIndex + BinaryResources.GetInt(0)) = pt2
                    NewSurface(PointeIndex) = pt1
                    If DXPT > SurfaceInterval Then
                        ' Number of pieces: the length over the interval, rounded to nearest by
                        ' CInt and raised to at least GetInt(3).
                        Dim n_B As Integer = CInt(DXPT / SurfaceInterval)
                        n_B = Math.Max(n_B, BinaryResources.GetInt(3))
                        Dim NewPT, MagNet_PT As New GraphDrawing2.DataPoint
                        ' The segment end is copied before inserting, because each Insert shifts
                        ' later entries; reading PointeIndex + GetInt(0) afterwards would return
                        ' an inserted point instead.
                        MagNet_PT.X = NewSurface(PointeIndex + BinaryResources.GetInt(0)).X
                        MagNet_PT.Y = NewSurface(PointeIndex + BinaryResources.GetInt(0)).Y
                        For post = BinaryResources.GetInt(0) To n_B - BinaryResources.GetInt(0)
                            NewPT.X = NewSurface(PointeIndex).X + (MagNet_PT.X - NewSurface(PointeIndex).X) * post / n_B
                            NewPT.Y = NewSurface(PointeIndex).Y + (MagNet_PT.Y - NewSurface(PointeIndex).Y) * post / n_B
                            ' Each new point sits at the fraction post/n_B along the segment,
                            ' interpolated linearly in both X and Y.
                            NewSurface.Insert(PointeIndex + post, NewPT)
                        Next
                        ' Scanning resumes n_B entries after the segment start, past the points
                        ' just inserted, so they are not split again.
                        I = PointeIndex + n_B
                        GoTo Retry_
                    End If
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Inserts one point whose coordinates are the sum of the two indexed points' coordinates times
    ''' GetDouble(17). It goes at the larger index, so for adjacent indices it lands between the two
    ''' points.
    ''' </summary>
    Public Sub SplitSurfacePointMiddle(ByRef NewSurface As List(Of GraphDrawing2.DataPoint), ByRef pt1 As Integer, ByRef pt2 As Integer)
        Dim NewPT2 As New GraphDrawing2.DataPoint
        NewPT2.X = (NewSurface(pt1).X + NewSurface(pt2).X) * BinaryResources.GetDouble(17)
        NewPT2.Y = (NewSurface(pt1).Y + NewSurface(pt2).Y) * BinaryResources.GetDouble(17)
        NewSurface.Insert(Math.Max(pt1, pt2), NewPT2)
    End Sub
    ''' <summary>
    ''' Same coordinate rule as the list overload, but it returns the new point without touching any
    ''' list.
    ''' </summary>
    Public Function SplitSurfacePointMiddle(ByRef pt1 As GraphDrawing2.DataPoint, ByRef pt2 As GraphDrawing2.DataPoint) As GraphDrawing2.DataPoint
        Dim NewPT2 As New GraphDrawing2.DataPoint
        NewPT2.X = (pt1.X + pt2.X) * BinaryResources.GetDouble(17)
        NewPT2.Y = (pt1.Y + pt2.Y) * BinaryResources.GetDouble(17)
        Return NewPT2
    End Function

    ''' <summary>
    ''' Fills Qsum_ as a running total down the wall. Each entry adds, to the previous total,
    ''' GetDouble(17) times the RES.EL drop times the sum of the previous node's B Flow and this
    ''' node's A Flow. Only entry GetInt(1) is reset, and later entries use +=, so any values Qsum_
    ''' already holds are added into the result. KSIDE at or below GetInt(1) reads ActiveSprings;
    ''' anything else reads PassiveSprings.
    ''' </summary>
    Public Sub Set_SoilForceArray(ByRef Qsum_ As Double(), ByRef WALL As WallAnalysis.WallSolver, ByRef KSIDE As Integer, ByRef HW As Integer)
        Qsum_(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
        If KSIDE <= BinaryResources.GetInt(1) Then
            For k = BinaryResources.GetInt(0) To WALL.NodeCount()
                Qsum_(k) += Qsum_(k - BinaryResources.GetInt(0)) + BinaryResources.GetDouble(17) * (WALL.RES.EL(k - BinaryResources.GetInt(0)) - WALL.RES.EL(k)) * (WALL.ActiveSpringsB(k - BinaryResources.GetInt(0)).Flow(HW) + WALL.ActiveSpringsA(k).Flow(HW))
            Next
        Else
            For k = BinaryResources.GetInt(0) To WALL.NodeCount()
                Qsum_(k) += Qsum_(k - BinaryResources.GetInt(0)) + BinaryResources.GetDouble(17) * (WALL.RES.EL(k - BinaryResources.GetInt(0)) - WALL.RES.EL(k)) * (WALL.PassiveSpringsB(k - BinaryResources.GetInt(0)).Flow(HW) + WALL.PassiveSpringsA(k).Flow(HW))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Scales both A and B Flow by mutiply_ at every index up to the upper bound of RES.EL instead
    ''' of NodeCount(). R is not touched here, unlike the slope routines below.
    ''' </summary>
    Public Sub Multiply_PassPressures(ByRef WALL As WallAnalysis.WallSolver, ByRef KSIDE As Integer, ByRef HW As Integer, ByRef mutiply_ As Double)
        If KSIDE <= BinaryResources.GetInt(1) Then
            For k = BinaryResources.GetInt(1) To WALL.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
                WALL.ActiveSpringsA(k).Flow(HW) *= mutiply_
                WALL.ActiveSpringsB(k).Flow(HW) *= mutiply_
            Next
        Else
            For k = BinaryResources.GetInt(1) To WALL.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
                WALL.PassiveSpringsA(k).Flow(HW) *= mutiply_
                WALL.PassiveSpringsB(k).Flow(HW) *= mutiply_
            Next
        End If
    End Sub

    ''' <summary>
    ''' Scales or clears Flow node by node from the ratio QleftAct/Qleft, then copies Flow into R
    ''' for each node. Example: with both values above the threshold, Qleft 40 and QleftAct 10 give
    ''' a ratio of 0.25, so an A Flow of 20 becomes 5 when the node is not treated as flat. A node
    ''' where either value fails the threshold has both its Flows set to GetDouble(8).
    ''' </summary>
    Public Sub PassiveP_Slope_AdjustSoilPressures(ByRef Ks As Integer, ByRef WALL As WallAnalysis.WallSolver, ByRef CHECKDX As Double, ByRef kSide As Integer, ByRef QleftAct As Double(), ByRef Qleft As Double(), ByRef tempWall As StageListHelpers.StageSettings, ByRef slopeFactor As Double(), ByRef Ris As WallAnalysis.RetainingWall, ByRef inputGeotech As CountryLookup.ProjectModel)
        'ADJUST PRESSURES
        Dim isFlat As Boolean
        Dim ktop As Integer
        If kSide = -1 Then
            For ktop = BinaryResources.GetInt(1) To WALL.NodeCount()
                'for failed condition
                If Qleft(ktop) > BinaryResources.GetDouble(8) And QleftAct(ktop) > BinaryResources.GetDouble(8) Then
                    'adjust based of act/pass ratio
                    Dim ratioMultiplyer As Double = QleftAct(ktop) / Qleft(ktop)
                    ' CHECKDX is a Double compared with the integer node index. At that node the
                    ' ratio is taken from the next node instead, or set to GetDouble(8) when the
                    ' next Qleft is not above the threshold.
                    If ktop = CHECKDX And ktop < WALL.NodeCount() Then
                        If (Qleft(ktop + BinaryResources.GetInt(0)) > BinaryResources.GetDouble(8)) Then
                            ratioMultiplyer = QleftAct(ktop + BinaryResources.GetInt(0)) / Qleft(ktop + BinaryResources.GetInt(0))
                        Else
                            ratioMultiplyer = BinaryResources.GetDouble(8)
                        End If
                    End If
                    ' CheckFlat is called again for every node with the same stage data; only
                    ' slopeFactor changes between calls.
                    isFlat = CheckFlat(Ks, tempWall, kSide, slopeFactor(ktop), Ris, inputGeotech)
                    ' When WedgeSettingsData.Flag is set, isFlat is forced to CBool(GetInt(1))
                    ' whatever CheckFlat returned. The scaling runs only when isFlat ends up
                    ' False.
                    If tempWall.WedgeSettingsData.Flag Then isFlat = CBool(BinaryResources.GetInt(1))
                    If isFlat = False Then
                        'adjust based of act/pass ratio
                        WALL.ActiveSpringsA(ktop).Flow(Ks) *= ratioMultiplyer
                        WALL.ActiveSpringsB(ktop).Flow(Ks) *= ratioMultiplyer
                    Else
                        WALL.ActiveSpringsA(ktop).Flow(Ks) = WALL.ActiveSpringsA(ktop).Flow(Ks)
                        WALL.ActiveSpringsB(ktop).Flow(Ks) = WALL.ActiveSpringsB(ktop).Flow(Ks)
                    End If
                Else
                    'if foiled condition then set pressures to zero
                    WALL.ActiveSpringsA(ktop).Flow(Ks) = BinaryResources.GetDouble(8)
                    WALL.ActiveSpringsB(ktop).Flow(Ks) = BinaryResources.GetDouble(8)

                End If
                ' R is refreshed from Flow on every node, including nodes that were cleared, so
                ' the two stay in step after this pass.
                WALL.ActiveSpringsA(ktop).R(Ks) = WALL.ActiveSpringsA(ktop).Flow(Ks)
                WALL.ActiveSpringsB(ktop).R(Ks) = WALL.ActiveSpringsB(ktop).Flow(Ks)
            Next
            ktop = WALL.NodeCount()

            ' After the loop the last node's B Flow is set to GetDouble(8), and both R values
            ' there are then taken from the A spring's Flow.
            WALL.ActiveSpringsB(WALL.NodeCount()).Flow(Ks) = BinaryResources.GetDouble(8)
            WALL.ActiveSpringsA(ktop).R(Ks) = WALL.ActiveSpringsA(ktop).Flow(Ks)
            WALL.ActiveSpringsB(ktop).R(Ks) = WALL.ActiveSpringsA(ktop).Flow(Ks)
        Else
            Dim NEQDAW_ As Boolean
            ' PassiveSprings version of the same pass, with identical threshold, CHECKDX and
            ' flatness rules.
            For ktop = BinaryResources.GetInt(1) To WALL.NodeCount()
                'for failed condition
                If Qleft(ktop) > BinaryResources.GetDouble(8) And QleftAct(ktop) > BinaryResources.GetDouble(8) Then
                    'ADJUST PRESSURES
                    Dim MULTI As Double = QleftAct(ktop) / Qleft(ktop)
                    'adjust based of act/pass ratio
                    If ktop = CHECKDX And ktop < WALL.NodeCount() Then
                        If Qleft(ktop + BinaryResources.GetInt(0)) > BinaryResources.GetDouble(8) Then
                            MULTI = QleftAct(ktop + BinaryResources.GetInt(0)) / Qleft(ktop + BinaryResources.GetInt(0))
                        Else
                            MULTI = BinaryResources.GetDouble(8)
                        End If
                    End If
                    ' NEQDAW_ has the same role as isFlat in the left branch: scaling by MULTI
                    ' happens only when it ends up False.
                    NEQDAW_ = CheckFlat(Ks, tempWall, kSide, slopeFactor(ktop), Ris, inputGeotech)
                    If tempWall.WedgeSettingsData.Flag Then NEQDAW_ = CBool(BinaryResources.GetInt(1))
                    If NEQDAW_ = False Then
                        WALL.PassiveSpringsA(ktop).Flow(Ks) *= MULTI
                        WALL.PassiveSpringsB(ktop).Flow(Ks) *= MULTI
                    Else
                        WALL.PassiveSpringsA(ktop).Flow(Ks) = WALL.PassiveSpringsA(ktop).Flow(Ks)
                        WALL.PassiveSpringsB(ktop).Flow(Ks) = WALL.PassiveSpringsB(ktop).Flow(Ks)
                    End If
                Else
                    'if foiled condition then set pressures to zero
                    WALL.PassiveSpringsA(ktop).Flow(Ks) = BinaryResources.GetDouble(8)
                    WALL.PassiveSpringsB(ktop).Flow(Ks) = BinaryResources.GetDouble(8)

                End If
                WALL.PassiveSpringsA(ktop).R(Ks) = WALL.PassiveSpringsA(ktop).Flow(Ks)
                WALL.PassiveSpringsB(ktop).R(Ks) = WALL.PassiveSpringsB(ktop).Flow(Ks)
            Next
            ktop = WALL.NodeCount()

            ' The last node gets the same B Flow reset and the same R refresh from the A spring as
            ' in the left branch.
            WALL.PassiveSpringsB(WALL.NodeCount()).Flow(Ks) = BinaryResources.GetDouble(8)
            WALL.PassiveSpringsA(ktop).R(Ks) = WALL.PassiveSpringsA(ktop).Flow(Ks)
            WALL.PassiveSpringsB(ktop).R(Ks) = WALL.PassiveSpringsA(ktop).Flow(Ks)
        End If
    End Sub

    ''' <summary>
    ''' Caps A Flow at Qleft and B Flow at QRIGHT per node and copies the results into R, so this
    ''' pass can only lower values.
    ''' </summary>
    Public Sub PassiveP_Slope_LimitPressures(ByRef Ks As Integer, ByRef WALL As WallAnalysis.WallSolver, ByRef kSide As Integer, ByRef Qleft As Double(), ByRef QRIGHT As Double())
        'LIMIT PRESSURES
        Dim ktop As Integer
        If kSide = -1 Then
            For ktop = BinaryResources.GetInt(1) To WALL.NodeCount()
                WALL.ActiveSpringsA(ktop).Flow(Ks) = Math.Min(WALL.ActiveSpringsA(ktop).Flow(Ks), Qleft(ktop))
                WALL.ActiveSpringsB(ktop).Flow(Ks) = Math.Min(WALL.ActiveSpringsB(ktop).Flow(Ks), QRIGHT(ktop))
                WALL.ActiveSpringsA(ktop).R(Ks) = WALL.ActiveSpringsA(ktop).Flow(Ks)
                WALL.ActiveSpringsB(ktop).R(Ks) = WALL.ActiveSpringsB(ktop).Flow(Ks)
            Next
            ktop = WALL.NodeCount()
            ' Only the -1 branch then resets the last node's B Flow and refreshes both R values
            ' from the A spring; the PassiveSprings branch stops after the loop.
            WALL.ActiveSpringsB(WALL.NodeCount()).Flow(Ks) = BinaryResources.GetDouble(8)
            WALL.ActiveSpringsA(ktop).R(Ks) = WALL.ActiveSpringsA(ktop).Flow(Ks)
            WALL.ActiveSpringsB(ktop).R(Ks) = WALL.ActiveSpringsA(ktop).Flow(Ks)
        Else
            For ktop = BinaryResources.GetInt(1) To WALL.NodeCount()
                WALL.PassiveSpringsA(ktop).Flow(Ks) = Math.Min(WALL.PassiveSpringsA(ktop).Flow(Ks), Qleft(ktop))
                WALL.PassiveSpringsB(ktop).Flow(Ks) = Math.Min(WALL.PassiveSpringsB(ktop).Flow(Ks), QRIGHT(ktop))
                WALL.PassiveSpringsA(ktop).R(Ks) = WALL.PassiveSpringsA(ktop).Flow(Ks)
                WALL.PassiveSpringsB(ktop).R(Ks) = WALL.PassiveSpringsB(ktop).Flow(Ks)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds Flow top-down from the running totals in Qpass. Each node's interval value
    ''' subtracts the B Flow of the node above, which this same loop has just written, so reversing
    ''' the loop order would change every result. The node at GetInt(1) is cleared first.
    ''' </summary>
    Public Sub PassiveP_Slope_AdjustSoilPressuresNetMethod(ByRef Ks As Integer, ByRef WALL As WallAnalysis.WallSolver, ByRef kSide As Integer, ByRef Qpass As Double(), ByRef slopeFactor As Double())
        Dim K As Integer
        If kSide = -1 Then
            K = BinaryResources.GetInt(1)
            WALL.ActiveSpringsA(K).Flow(Ks) = BinaryResources.GetDouble(8)
            WALL.ActiveSpringsB(K).Flow(Ks) = BinaryResources.GetDouble(8)
            For K = BinaryResources.GetInt(0) To WALL.NodeCount()
                ' Nodes with slopeFactor at or below GetDouble(8) are cleared on this side. The
                ' PassiveSprings branch has no such else, so those nodes keep their Flow there.
                If slopeFactor(K) > BinaryResources.GetDouble(8) Then
                    Dim spring_DP As Double = (Qpass(K) - Qpass(K - BinaryResources.GetInt(0)))
                    Dim U_pt, U_BT As Double
                    ' Interval value: the scaled Qpass increase over the RES.EL gap, minus the B
                    ' Flow above. The following line floors it at GetDouble(8).
                    U_pt = BinaryResources.GetDouble(11) * spring_DP / (WALL.RES.EL(K - BinaryResources.GetInt(0)) - WALL.RES.EL(K)) - WALL.ActiveSpringsB(K - BinaryResources.GetInt(0)).Flow(Ks)
                    U_pt = Math.Max(U_pt, BinaryResources.GetDouble(8))
                    U_BT = WALL.ActiveSpringsA(K).Flow(Ks)
                    If U_pt > BinaryResources.GetDouble(8) Then
                        ' Compares the interval value against the current A Flow. If U_BT is 0
                        ' while U_pt is positive, the Double division gives +Infinity, the test
                        ' fails, and Flow becomes U_pt.
                        If (U_pt / U_BT) < BinaryResources.GetDouble(111) * Qpass(K) / slopeFactor(K) Then
                            WALL.ActiveSpringsA(K).Flow(Ks) *= (Qpass(K) / slopeFactor(K))
                        Else
                            WALL.ActiveSpringsA(K).Flow(Ks) = U_pt
                        End If
                    Else
                        WALL.ActiveSpringsA(K).Flow(Ks) *= (Qpass(K) / slopeFactor(K))
                    End If
                    ' When A and B at a node share a SoilIndex, B copies A's new Flow; otherwise B
                    ' is scaled on its own by Qpass/slopeFactor.
                    If WALL.ActiveSpringsB(K).SoilIndex(Ks) = WALL.ActiveSpringsA(K).SoilIndex(Ks) Then
                        WALL.ActiveSpringsB(K).Flow(Ks) = WALL.ActiveSpringsA(K).Flow(Ks)
                    Else
                        WALL.ActiveSpringsB(K).Flow(Ks) *= (Qpass(K) / slopeFactor(K))
                    End If
                Else
                    WALL.ActiveSpringsA(K).Flow(Ks) = BinaryResources.GetDouble(8)
                    WALL.ActiveSpringsB(K).Flow(Ks) = BinaryResources.GetDouble(8)
                End If
            Next
        Else
            K = BinaryResources.GetInt(1)
            WALL.PassiveSpringsA(K).Flow(Ks) = BinaryResources.GetDouble(8)
            WALL.PassiveSpringsB(K).Flow(Ks) = BinaryResources.GetDouble(8)
            ' PassiveSprings version of the same rebuild, using the same thresholds and the same
            ' order dependency on the node above.
            For K = BinaryResources.GetInt(0) To WALL.NodeCount()
                If slopeFactor(K) > BinaryResources.GetDouble(8) Then
                    Dim spring_DP As Double = (Qpass(K) - Qpass(K - BinaryResources.GetInt(0)))
                    Dim U_pt, U_BT As Double
                    U_pt = BinaryResources.GetDouble(11) * spring_DP / (WALL.RES.EL(K - BinaryResources.GetInt(0)) - WALL.RES.EL(K)) - WALL.PassiveSpringsB(K - BinaryResources.GetInt(0)).Flow(Ks)
                    U_pt = Math.Max(U_pt, BinaryResources.GetDouble(8))
                    U_BT = WALL.PassiveSpringsA(K).Flow(Ks)
                    If U_pt > BinaryResources.GetDouble(8) Then
                        If (U_pt / U_BT) < BinaryResources.GetDouble(111) * Qpass(K) / slopeFactor(K) Then
                            WALL.PassiveSpringsA(K).Flow(Ks) *= (Qpass(K) / slopeFactor(K))
                        Else
                            WALL.PassiveSpringsA(K).Flow(Ks) = U_pt
                        End If
                    Else
                        WALL.PassiveSpringsA(K).Flow(Ks) *= (Qpass(K) / slopeFactor(K))
                    End If
                    If WALL.PassiveSpringsB(K).SoilIndex(Ks) = WALL.PassiveSpringsA(K).SoilIndex(Ks) Then
                        WALL.PassiveSpringsB(K).Flow(Ks) = WALL.PassiveSpringsA(K).Flow(Ks)
                    Else
                        WALL.PassiveSpringsB(K).Flow(Ks) *= (Qpass(K) / slopeFactor(K))
                    End If
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Clips spikes in B Flow below a start node on one side. A node is clipped when its B Flow
    ''' exceeds Rankine_Kp of its A VoidRatio times qLimit. The new value comes from
    ''' Find_VALinBetweenX using the neighbouring nodes' RES.EL and Flow, and A then takes the same
    ''' value. kSide equal to GetInt(0) selects PassiveSprings.
    ''' </summary>
    Public Sub PassiveP_Slope_Wedge_SmoothSpikes(ByRef Ks As Integer, ByRef kSide As Integer, ByRef qLimit As Double, ByRef WALL As WallAnalysis.WallSolver, ByRef Qpass As Double())
        Dim STOPPER As Integer
        ' STOPPER counts positive Qpass entries, not their positions. When the count reaches
        ' GetInt(21) the scan stops and STOPPER is set to GetInt(22). The resulting number is then
        ' used directly as the first node index to check.
        For K = BinaryResources.GetInt(1) To Qpass.GetUpperBound(BinaryResources.GetInt(1))
            If Qpass(K) > BinaryResources.GetDouble(8) Then
                STOPPER += BinaryResources.GetInt(0)
                If STOPPER = BinaryResources.GetInt(21) Then
                    STOPPER = BinaryResources.GetInt(22)
                    Exit For
                End If
            End If
        Next
        ' No node is checked unless the start index lies below the last Qpass index.
        If STOPPER + BinaryResources.GetInt(0) < Qpass.GetUpperBound(BinaryResources.GetInt(1)) Then
            If kSide = BinaryResources.GetInt(0) Then

                For K = STOPPER + BinaryResources.GetInt(0) To Qpass.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
                    ' A node is considered only when the B spring above and the A spring below
                    ' share a SoilIndex and the B Flow above is above the threshold. This keeps
                    ' the interpolation within one soil across three nodes.
                    If WALL.PassiveSpringsB(K - BinaryResources.GetInt(0)).SoilIndex(Ks) = WALL.PassiveSpringsA(K + BinaryResources.GetInt(0)).SoilIndex(Ks) AndAlso WALL.PassiveSpringsB(K - BinaryResources.GetInt(0)).Flow(Ks) > BinaryResources.GetDouble(8) Then

                        Dim DX = WALL.ResultsRa(K, Ks) - WALL.ResultsRa(K - BinaryResources.GetInt(0), Ks)
                        Dim ActiNetDP As Double = EarthPressure.Rankine_Kp(WALL.PassiveSpringsA(K).VoidRatio(Ks), CBool(BinaryResources.GetInt(0)))
                        Dim ActiNetP1 As Double = WALL.PassiveSpringsB(K - BinaryResources.GetInt(0)).Flow(Ks)
                        If WALL.PassiveSpringsB(K).Flow(Ks) > ActiNetDP * qLimit Then
                            ' The replacement reads the node above's B Flow, which this loop may
                            ' already have clipped, so the downward order matters.
                            WALL.PassiveSpringsB(K).Flow(Ks) = GeometryHelpers.Find_VALinBetweenX(WALL.RES.EL(K), WALL.RES.EL(K - BinaryResources.GetInt(0)), WALL.PassiveSpringsB(K - BinaryResources.GetInt(0)).Flow(Ks), WALL.RES.EL(K + BinaryResources.GetInt(0)), WALL.PassiveSpringsA(K + BinaryResources.GetInt(0)).Flow(Ks))
                            WALL.PassiveSpringsA(K).Flow(Ks) = WALL.PassiveSpringsB(K).Flow(Ks)
                        End If
                    End If
                Next
            Else

                ' ActiveSprings version with the same gating, limit and interpolation.
                For K = STOPPER + BinaryResources.GetInt(0) To Qpass.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
                    If WALL.ActiveSpringsB(K - BinaryResources.GetInt(0)).SoilIndex(Ks) = WALL.ActiveSpringsA(K + BinaryResources.GetInt(0)).SoilIndex(Ks) AndAlso WALL.ActiveSpringsB(K - BinaryResources.GetInt(0)).Flow(Ks) > BinaryResources.GetDouble(8) Then

                        Dim DX = WALL.AtRestV(K, Ks) - WALL.AtRestV(K - BinaryResources.GetInt(0), Ks)
                        Dim ActiNetDP As Double = EarthPressure.Rankine_Kp(WALL.ActiveSpringsA(K).VoidRatio(Ks), CBool(BinaryResources.GetInt(0)))
                        Dim ActiNetP1 As Double = WALL.ActiveSpringsB(K - BinaryResources.GetInt(0)).Flow(Ks)

                        If WALL.ActiveSpringsB(K).Flow(Ks) > ActiNetDP * qLimit Then
                            WALL.ActiveSpringsB(K).Flow(Ks) = GeometryHelpers.Find_VALinBetweenX(WALL.RES.EL(K), WALL.RES.EL(K - BinaryResources.GetInt(0)), WALL.ActiveSpringsB(K - BinaryResources.GetInt(0)).Flow(Ks), WALL.RES.EL(K + BinaryResources.GetInt(0)), WALL.ActiveSpringsA(K + BinaryResources.GetInt(0)).Flow(Ks))
                            WALL.ActiveSpringsA(K).Flow(Ks) = WALL.ActiveSpringsB(K).Flow(Ks)
                        End If
                    End If
                Next

            End If


        End If
    End Sub

    ''' <summary>
    ''' Smooths B Flow down one side, choosing per node between a linear fit and a weighted average
    ''' according to local noise. Finally, each A spring is brought back in line with its B spring.
    ''' Nothing happens if no B Flow on that side is above the threshold.
    ''' </summary>
    Public Sub PassiveP_NoiseAdaptiveSmoothing(ByRef Ks As Integer, ByRef kSide As Integer, ByRef WALL As WallAnalysis.WallSolver)
        Dim lastNode As Integer = WALL.NodeCount()
        Dim windowSize As Integer = BinaryResources.GetInt(21)
        Dim smoothWindow As Integer = BinaryResources.GetInt(42)
        Dim noiseLimit As Double = BinaryResources.GetDouble(5)
        Dim firstIndex As Integer = -1
        Dim noiseLevel() As Double
        'first loaded spring
        For k = BinaryResources.GetInt(1) To lastNode
            If kSide = BinaryResources.GetInt(0) Then
                If WALL.PassiveSpringsB(k).Flow(Ks) > BinaryResources.GetDouble(8) Then
                    firstIndex = k
                    Exit For
                End If
            ElseIf WALL.ActiveSpringsB(k).Flow(Ks) > BinaryResources.GetDouble(8) Then
                firstIndex = k
                Exit For
            End If
        Next
        If firstIndex <> -1 Then
            ' New Double arrays start at 0.0, so nodes the window pass never reaches keep a noise
            ' level of 0.0.
            noiseLevel = New Double(lastNode + BinaryResources.GetInt(0) - 1) {}
            'coefficient of variation over a moving window
            For k = firstIndex To lastNode - windowSize
                Dim windowValues(windowSize - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As Double
                Dim mean, variance As Double
                For j = BinaryResources.GetInt(1) To windowSize - BinaryResources.GetInt(0)
                    If kSide = BinaryResources.GetInt(0) Then
                        windowValues(j) = WALL.PassiveSpringsB(k + j).Flow(Ks)
                    Else
                        windowValues(j) = WALL.ActiveSpringsB(k + j).Flow(Ks)
                    End If
                Next
                mean = BinaryResources.GetDouble(8)
                variance = BinaryResources.GetDouble(8)
                For j = BinaryResources.GetInt(1) To windowSize - BinaryResources.GetInt(0)
                    mean += windowValues(j)
                Next
                mean /= windowSize
                For j = BinaryResources.GetInt(1) To windowSize - BinaryResources.GetInt(0)
                    variance += Math.Pow(windowValues(j) - mean, BinaryResources.GetDouble(11))
                Next
                variance /= windowSize - BinaryResources.GetInt(0)
                ' Windows whose mean is not above GetDouble(240) store GetDouble(8) instead, which
                ' keeps a near-zero mean out of the divisor.
                If mean > BinaryResources.GetDouble(240) Then
                    noiseLevel(k + windowSize \ BinaryResources.GetInt(3)) = Math.Sqrt(variance) / mean
                Else
                    noiseLevel(k + windowSize \ BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8)
                End If
            Next
            'smooth only inside one soil layer
            For k = firstIndex + smoothWindow \ BinaryResources.GetInt(3) To lastNode - smoothWindow \ BinaryResources.GetInt(3)
                ' sameSoil starts as CBool(GetInt(0)) and switches to CBool(GetInt(1)) at the
                ' first window node whose SoilIndex differs from the centre. The smoothing below
                ' runs only when it is True.
                Dim sameSoil As Boolean = CBool(BinaryResources.GetInt(0))
                Dim centreSoil As Integer
                If kSide = BinaryResources.GetInt(0) Then
                    centreSoil = WALL.PassiveSpringsB(k).SoilIndex(Ks)
                    For m = k - smoothWindow \ BinaryResources.GetInt(3) To k + smoothWindow \ BinaryResources.GetInt(3)
                        If WALL.PassiveSpringsB(m).SoilIndex(Ks) <> centreSoil Then
                            sameSoil = CBool(BinaryResources.GetInt(1))
                            Exit For
                        End If
                    Next
                Else
                    centreSoil = WALL.ActiveSpringsB(k).SoilIndex(Ks)
                    For m = k - smoothWindow \ BinaryResources.GetInt(3) To k + smoothWindow \ BinaryResources.GetInt(3)
                        If WALL.ActiveSpringsB(m).SoilIndex(Ks) <> centreSoil Then
                            sameSoil = CBool(BinaryResources.GetInt(1))
                            Exit For
                        End If
                    Next
                End If
                If sameSoil Then
                    ' Below noiseLimit the node gets the linear-fit treatment; at or above it, the
                    ' weighted average.
                    If noiseLevel(k) < noiseLimit Then
                        ApplyLinearFittingPassiveSprings(WALL, Ks, kSide, k, smoothWindow)
                    Else
                        ApplyRollingAveragePassiveSprings(WALL, Ks, kSide, k, smoothWindow)
                    End If
                End If
            Next
            ' A copies B's Flow where the two share a SoilIndex. Otherwise the passive adjustment
            ' helper is applied with GetDouble(9) for both trailing arguments, and this happens on
            ' both sides, including ActiveSprings.
            For k = firstIndex To lastNode
                If kSide = BinaryResources.GetInt(0) Then
                    If WALL.PassiveSpringsA(k).SoilIndex(Ks) = WALL.PassiveSpringsB(k).SoilIndex(Ks) Then
                        WALL.PassiveSpringsA(k).Flow(Ks) = WALL.PassiveSpringsB(k).Flow(Ks)
                    Else
                        AdjustJsoilSpringPassivePressureFromI(WALL.PassiveSpringsA(k), Ks, WALL.PassiveSpringsB(k), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                    End If
                ElseIf WALL.ActiveSpringsA(k).SoilIndex(Ks) = WALL.ActiveSpringsB(k).SoilIndex(Ks) Then
                    WALL.ActiveSpringsA(k).Flow(Ks) = WALL.ActiveSpringsB(k).Flow(Ks)
                Else
                    AdjustJsoilSpringPassivePressureFromI(WALL.ActiveSpringsA(k), Ks, WALL.ActiveSpringsB(k), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fits a least-squares line of B Flow against RES.EL over the window and evaluates it at the
    ''' centre. For example, three points at RES.EL 3, 2, 1 with Flow 10, 20, 30 give sums 6, 60,
    ''' 100 and 14, a slope of -10 and an intercept of 40, so the fitted value at RES.EL 2 is 20.
    ''' </summary>
    Private Sub ApplyLinearFittingPassiveSprings(ByRef WALL As WallAnalysis.WallSolver, ByRef Ks As Integer, ByRef kSide As Integer, ByRef centre As Integer, ByRef windowSize As Integer)
        Dim halfWindow As Integer = windowSize \ BinaryResources.GetInt(3)
        Dim startIndex As Integer = centre - halfWindow
        Dim elevations(windowSize - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As Double
        Dim pressures(windowSize - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As Double
        Dim sumX, sumY, sumXY, sumXX, fitSlope, fitIntercept, fitted, current As Double
        For j = BinaryResources.GetInt(1) To windowSize - BinaryResources.GetInt(0)
            elevations(j) = WALL.RES.EL(startIndex + j)
            If kSide = BinaryResources.GetInt(0) Then
                pressures(j) = WALL.PassiveSpringsB(startIndex + j).Flow(Ks)
            Else
                pressures(j) = WALL.ActiveSpringsB(startIndex + j).Flow(Ks)
            End If
        Next
        sumX = BinaryResources.GetDouble(8)
        sumY = BinaryResources.GetDouble(8)
        sumXY = BinaryResources.GetDouble(8)
        sumXX = BinaryResources.GetDouble(8)
        For j = BinaryResources.GetInt(1) To windowSize - BinaryResources.GetInt(0)
            sumX += elevations(j)
            sumY += pressures(j)
            sumXY += elevations(j) * pressures(j)
            sumXX += elevations(j) * elevations(j)
        Next
        'least squares line through the window
        fitSlope = (windowSize * sumXY - sumX * sumY) / (windowSize * sumXX - sumX * sumX)
        ' If every RES.EL in the window is equal, the slope's divisor is zero and the fit becomes
        ' infinite or NaN. A NaN makes the fitted < current test below false, so the value is left
        ' alone.
        fitIntercept = (sumY - fitSlope * sumX) / windowSize
        fitted = fitSlope * WALL.RES.EL(centre) + fitIntercept
        If kSide = BinaryResources.GetInt(0) Then
            current = WALL.PassiveSpringsB(centre).Flow(Ks)
            Dim neighbourMean As Double = (WALL.PassiveSpringsB(centre - BinaryResources.GetInt(0)).Flow(Ks) + WALL.PassiveSpringsB(centre + BinaryResources.GetInt(0)).Flow(Ks)) / BinaryResources.GetDouble(11)
            ' The fit is applied only when the centre exceeds GetDouble(11) times its neighbours'
            ' mean and the fit is lower, so this step can lower a spike but never raise a value.
            If current > BinaryResources.GetDouble(11) * neighbourMean And fitted < current Then
                WALL.PassiveSpringsB(centre).Flow(Ks) = fitted
            End If
        Else
            current = WALL.ActiveSpringsB(centre).Flow(Ks)
            Dim neighbourMean As Double = (WALL.ActiveSpringsB(centre - BinaryResources.GetInt(0)).Flow(Ks) + WALL.ActiveSpringsB(centre + BinaryResources.GetInt(0)).Flow(Ks)) / BinaryResources.GetDouble(11)
            If current > BinaryResources.GetDouble(11) * neighbourMean And fitted < current Then
                WALL.ActiveSpringsB(centre).Flow(Ks) = fitted
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the centre node's B Flow with a weighted mean of the window. Weights fall linearly
    ''' with distance from the centre and are normalised by their own total. Unlike the linear fit,
    ''' this always writes, whether the result is higher or lower.
    ''' </summary>
    Private Sub ApplyRollingAveragePassiveSprings(ByRef WALL As WallAnalysis.WallSolver, ByRef Ks As Integer, ByRef kSide As Integer, ByRef centre As Integer, ByRef windowSize As Integer)
        Dim halfWindow As Integer = windowSize \ BinaryResources.GetInt(3)
        Dim startIndex As Integer = centre - halfWindow
        Dim endIndex As Integer = centre + halfWindow
        Dim weightedSum As Double = BinaryResources.GetDouble(8)
        Dim weightTotal As Double = BinaryResources.GetDouble(8)
        Dim average As Double
        'triangular weights around the centre node
        For j = startIndex To endIndex
            ' The weight is GetDouble(9) less the distance from the centre divided by halfWindow +
            ' GetInt(0), which gives a triangular profile peaking at the centre node.
            Dim weight As Double = BinaryResources.GetDouble(9) - Math.Abs(j - centre) / (halfWindow + BinaryResources.GetInt(0))
            Dim pressure As Double
            If kSide = BinaryResources.GetInt(0) Then
                pressure = WALL.PassiveSpringsB(j).Flow(Ks)
            Else
                pressure = WALL.ActiveSpringsB(j).Flow(Ks)
            End If
            weightedSum += pressure * weight
            weightTotal += weight
        Next
        average = weightedSum / weightTotal
        If kSide = BinaryResources.GetInt(0) Then
            WALL.PassiveSpringsB(centre).Flow(Ks) = average
        Else
            WALL.ActiveSpringsB(centre).Flow(Ks) = average
        End If
    End Sub

End Module
