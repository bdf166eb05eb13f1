' Computes wave, flood and wave-uplift loads and soil springs for the side walls of a footing,
' working from the wall results held on each footing link. The wave and flood routines take each
' wall result and cast a ray from it along an angle built from its Thickness value plus pi. They
' then test that ray against the footing's closed plan path, and compute pressures only when no
' crossing remains beyond the result's own point. GeneratePerimeterWallLineLoadsFootings then
' reads the per-stage forces and moment centres stored on those results. It turns them into x, y
' and moment line loads between consecutive results, and can add uplift loads running from exposed
' results to the far side of the footing. Stage loops run from 0 to the value of
' GetNumberOfStages, and every generated load carries one Stages entry per stage in that range, so
' stage indices stay aligned with IsActive and SectionStations.
Imports HelixPile
Imports SolleNia.MOD_StageClass
Imports SolleNia.MOD_WallResults
Imports SolleNia.MOD_XmlResults

Namespace Global.SolleNia
Partial Module MOD_DeepCalculator
    Partial Public Class DeepCalculatorSimple
#Region "FOOTING SIDE WALLS"
#Region "WAVE LOADS"
        ''' <summary>
        ''' For every wall result of every link, decides by ray casting whether the result faces
        ''' open water, and if so lets the stage's wave settings compute side-wall pressures into
        ''' the result; nothing is returned, all output is written through the called pressure
        ''' routine.
        ''' </summary>
        Public Shared Sub WaveCalculationsFootingSideWalls(ByRef MyN As Integer, ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByRef P3 As CountryLookup.ProjectModel,
                                                           ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef UseStandardFactor As Boolean, ByRef StandardFactor As Double)

            ' A footing without links has no side walls to load.
            If F.FootingLinks.Count = 0 Then Return

            Dim MySt As StageListHelpers.StageSettings = DS.Stages(MyN)
            Dim x() As Double
            Dim y() As Double
            ' The plan path is closed by appending its first vertex, so the intersection test also
            ' sees the closing edge; a 4-vertex path (U = 3) becomes 5 entries with x(4) = x(0).
            F.GenerateCoordinatePath(x, y)
            Dim U As Integer = x.GetUpperBound(0)
            ReDim Preserve x(U + 1)
            ReDim Preserve y(U + 1)
            x(U + 1) = x(0)
            y(U + 1) = y(0)

            Call ToRadians(MySt.WaveSettings.ReferenceDepth) 'Stage wave angle (x_pos,Clockwise)
            Dim strOpt As Integer = MySt.WaveSettings.Side
            ' Fixed ray length for the exposure test, long enough to cross the footing path
            ' wherever another part of it lies ahead of the result.
            Dim rayLength As Double = 500
            Dim i As Integer = -1

            Dim LinearWaveLoadOptimizationMode As Boolean = False
            ' Linear mode is switched on whenever the first case's unfavourable wave factor,
            ' queried with these flags, differs from 1.
            If tempUserCode.Cases(0).ReturnWaveFactorUnfavorable(False, True) <> 1 Then LinearWaveLoadOptimizationMode = True

            ' i counts links and is otherwise only touched in the exception handler.
            For Each PW As FootingModule.FootingLink In F.FootingLinks
                i += 1
                Dim ANG As Double = PW.GetAngle()

                Dim intMax As Integer = -1
                Dim lastI As Integer = PW.RES.Count - 1
                Dim AdditionalOffset As Double
                Dim AdditionalOffsetY As Double

                For j As Integer = 0 To PW.RES.Count - 1
                    Dim R As WallAnalysis.WallSolver = PW.RES(j)
                    ' Ray angle is the result's Thickness value plus pi, wrapped back by 2*pi when
                    ' it reaches 2*pi at four decimals; a Thickness of pi gives 2*pi, which wraps
                    ' to 0.
                    Dim thX As Double = R.RES.Thickness + Math.PI
                    If Math.Round(thX, 4) >= (2 * Math.PI) Then thX += -(2 * Math.PI)

                    Dim nodeColl As New List(Of SlabReinforcement.SlabPoint)
                    AdditionalOffset = 0
                    AdditionalOffsetY = 0
                    ' The first and last results sit at link ends, so their ray start is nudged
                    ' 0.0001 along the link angle, forward for the first and backward for the
                    ' last, keeping it off the exact corner shared with the neighbouring link.
                    If j = 0 Then
                        AdditionalOffset = (0.0001) * Math.Cos(ANG)
                        AdditionalOffsetY = (0.0001) * Math.Sin(ANG)
                    ElseIf j = lastI Then
                        AdditionalOffset = (-0.0001) * Math.Cos(ANG)
                        AdditionalOffsetY = (-0.0001) * Math.Sin(ANG)
                    End If
                    ' The ray starts 0.1 behind the result (opposite to thX) and runs rayLength
                    ' ahead, so the result's own wall edge is crossed and can be filtered out
                    ' below.
                    Dim xs As Double = R.RES.x - (0.1) * Math.Cos(thX) + AdditionalOffset
                    Dim ys As Double = R.RES.y - (0.1) * Math.Sin(thX) + AdditionalOffsetY
                    Dim xr As Double = R.RES.x + (rayLength) * Math.Cos(thX)

                    Dim yr As Double = R.RES.y + (rayLength) * Math.Sin(thX)

                    ' nodeColl receives the crossing points of the ray with the closed path.
                    If Path_Segment_Intersect_List(x, y, xs, ys, xr, yr, nodeColl) Then

                        Dim tempProfileNode As New SlabReinforcement.SlabPoint
                        tempProfileNode.X = R.RES.x
                        tempProfileNode.Y = R.RES.y

                        ' Crossings that coincide in plan with the result itself belong to its own
                        ' wall and are discarded.
                        NodeListRemoveMatchingPlanNodes(nodeColl, tempProfileNode)

                        ' At an end result a single leftover crossing can be the corner itself; if
                        ' it matches the result point under NodeMatchesToPlan with index 3, the
                        ' face is treated as unobstructed.
                        If nodeColl.Count = 1 AndAlso (j = 0 Or j = lastI) Then

                            Dim nd As SlabReinforcement.SlabPoint = nodeColl(0)
                            Dim tempPlanPoint1 As SlabReinforcement.SlabPoint = New SlabReinforcement.SlabPoint With {.X = R.RES.x, .Y = R.RES.y}
                            Dim tempIndex As Integer = 3
                            If nd.NodeMatchesToPlan(tempPlanPoint1, tempIndex) Then
                                nodeColl.Clear()
                            End If

                        End If

                        ' Only a result whose ray meets no other part of the footing gets wave
                        ' pressures.
                        If nodeColl.Count = 0 Then
                            Dim xRESULT As New FormulaFormatting.FractionBuilder
                            ' Exceptions are swallowed so that one failing result does not stop
                            ' the remaining results and links.
                            Try
                                MySt.WaveSettings.CalculateWavePressuresSideWalls(MyN, DS, xRESULT, R, P3, LinearWaveLoadOptimizationMode, tempUserCode, UseStandardFactor, StandardFactor)
                            Catch ex As Exception
                                Dim exx As Exception = ex
                                i = i
                            End Try
                        End If

                    End If

                Next


            Next

        End Sub

#End Region
#Region "FLOOD LOADS"
        ''' <summary>
        ''' Flood counterpart of the wave routine: the same ray-casting exposure test, but with a
        ''' short ray and with footing-shape data passed to the flood pressure routine.
        ''' </summary>
        Public Shared Sub FlowCalculationsFooringSideWalls(ByRef MyN As Integer, ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                                           ByRef UseStandardFactor As Boolean, ByRef StandardFactor As Double)

            If F.FootingLinks.Count = 0 Then Return

            Dim MySt As StageListHelpers.StageSettings = DS.Stages(MyN)
            Dim x() As Double
            Dim y() As Double
            F.GenerateCoordinatePath(x, y)
            Dim U As Integer = x.GetUpperBound(0)
            ReDim Preserve x(U + 1)
            ReDim Preserve y(U + 1)
            x(U + 1) = x(0)
            y(U + 1) = y(0)

            ' Flow direction comes from the reference depth converted to radians; Side value 2
            ' overrides it with pi.
            Dim dirAlpha As Double = GeometryHelpers.ToRadians(MySt.WaveSettings.ReferenceDepth)
            Dim strOpt As Integer = MySt.WaveSettings.Side
            If strOpt = 2 Then
                dirAlpha = Math.PI
            End If
            Dim rayLength As Double = 500
            Dim i As Integer = -1

            Dim LinearWaveLoadOptimizationMode As Boolean = False


            'FOOTING BASE ELEMENTS
            Dim Shape As Integer = 0
            Dim Bs As Double = F.BaseWidthY
            ' Shape code and width Bs normal to the flow: Shape 1 maps to 4 and Shapes 3 and 4 map
            ' to 8, both using the diameter, while all other shapes use the rectangle projected
            ' across the flow.
            Select Case F.Shape
                Case 1
                    Shape = 4
                    Bs = F.Radius * 2
                Case 3, 4
                    Shape = 8
                    Bs = F.Radius * 2
                Case 0, 2
                    Shape = 0
                    Dim ANGxR As Double = GeometryHelpers.ToRadians(F.THETA) - dirAlpha
                    ' Projected width |Bx*sin a| + |By*cos a|; with THETA = 0 and dirAlpha = 0, Bx
                    ' = 4 and By = 2 give Bs = 2, the along-flow extent is 4 > 2, so linear mode
                    ' turns on.
                    Bs = Math.Abs(F.BaseWidthX * Math.Sin(ANGxR)) + Math.Abs(F.BaseWidthY * Math.Cos(ANGxR))
                    If Math.Abs(F.BaseWidthX * Math.Cos(ANGxR)) + Math.Abs(F.BaseWidthY * Math.Sin(ANGxR)) > Bs Then
                        LinearWaveLoadOptimizationMode = True
                    Else
                        LinearWaveLoadOptimizationMode = False
                    End If
                Case Else
                    Shape = 0
                    Dim ANGxR As Double = GeometryHelpers.ToRadians(F.THETA) - dirAlpha
                    Bs = Math.Abs(F.BaseWidthX * Math.Sin(ANGxR)) + Math.Abs(F.BaseWidthY * Math.Cos(ANGxR))
                    If Math.Abs(F.BaseWidthX * Math.Cos(ANGxR)) + Math.Abs(F.BaseWidthY * Math.Sin(ANGxR)) > Bs Then
                        LinearWaveLoadOptimizationMode = True
                    Else
                        LinearWaveLoadOptimizationMode = False
                    End If


            End Select

            ' Lp is five widths and the exposure ray is only half a width long; Bs = 2 gives Lp =
            ' 10 and a ray of 1, so only crossings close to the wall block it.
            Dim Lp As Double = 5 * Bs
            rayLength = Bs / 2

            For Each PW As FootingModule.FootingLink In F.FootingLinks
                i += 1

                For Each R As WallAnalysis.WallSolver In PW.RES

                    Dim thX As Double = R.RES.Thickness + Math.PI
                    If Math.Round(thX, 4) >= (2 * Math.PI) Then thX += -(2 * Math.PI)

                    Dim nodeColl As New List(Of SlabReinforcement.SlabPoint)
                    ' Unlike the wave routine, end results get no extra nudge along the link.
                    Dim xs As Double = R.RES.x - (0.1) * Math.Cos(thX)
                    Dim ys As Double = R.RES.y - (0.1) * Math.Sin(thX)
                    Dim xr As Double = R.RES.x + (rayLength) * Math.Cos(thX)
                    Dim yr As Double = R.RES.y + (rayLength) * Math.Sin(thX)

                    If Path_Segment_Intersect_List(x, y, xs, ys, xr, yr, nodeColl) Then

                        Dim tempProfileNode As New SlabReinforcement.SlabPoint
                        tempProfileNode.X = R.RES.x
                        tempProfileNode.Y = R.RES.y

                        NodeListRemoveMatchingPlanNodes(nodeColl, tempProfileNode)

                        If nodeColl.Count = 0 Then
                            Dim xRESULT As New FormulaFormatting.FractionBuilder
                            Try

                                ' Only the first case of the user code set is passed to the flood
                                ' calculation.
                                DebrisLoadModule.Context.CalculateFloodPressuresOnWallResults(DS, MyN, R, tempUserCode.Cases(0), UseStandardFactor, StandardFactor, False, True, xRESULT, Shape, Bs, Lp, dirAlpha, LinearWaveLoadOptimizationMode)
                            Catch ex As Exception
                                Dim exx As Exception = ex
                                i = i
                            End Try
                        End If

                    End If

                Next

            Next

        End Sub
#End Region

#Region "SURCHARGE LOADS"


        ''' <summary>
        ''' Collects the perimeter line loads of every link and optionally the wave uplift loads,
        ''' returning an empty list when wave/flood loads are required but no stage has them.
        ''' </summary>
        Public Shared Function GeneratePerimeterWallLineLoadsFootings(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByVal OptAddOnlyIfWaveFloodLoads As Boolean, ByVal OptAddWaveUpliftLoads As Boolean) As List(Of LinearLoad)
            Dim CL As New List(Of LinearLoad)
            Dim nST As Integer = DS.GetNumberOfStages()

            'IF NO APPLICABLE CASES IF WAVES OR FLOOD LOADS ARE ACTIVE RETURN EMPTY LIST
            If OptAddOnlyIfWaveFloodLoads Then
                ' Any stage with a wave design method or flood calculation mode above 0 enables
                ' the loads.
                Dim OptAddLoads As Boolean = False
                For i As Integer = 0 To nST
                    If DS.Stages(i).WaveSettings.DesignMethod > 0 Or DS.Stages(i).FloodSettings.CalculationMode > 0 Then
                        OptAddLoads = True
                    End If
                Next
                If OptAddLoads = False Then
                    Return CL
                End If
            End If

            ' Links with no results return Nothing and contribute no loads.
            For i As Integer = 0 To F.FootingLinks.Count - 1
                Dim ld As List(Of LinearLoad) = GeneratePerimeterWallLineLoads(F.FootingLinks(i), nST, F, i)
                If ld IsNot Nothing Then
                    CL.AddRange(ld)
                End If
            Next
            'ADDS UPLIFT
            If OptAddWaveUpliftLoads Then
                ' The run-time uplift list is cleared before refilling, so repeated calls do not
                ' accumulate; the same uplift loads go both into the returned list and onto the
                ' footing result.
                F.RES.WaveUpliftRunTime.Clear()
                Dim wul As List(Of LinearLoad) = GenerateWaveUpliftWallLineLoadsFooting(F, DS)
                If wul IsNot Nothing Then
                    CL.AddRange(wul)
                    F.RES.WaveUpliftRunTime.AddRange(wul)
                End If
            End If

            Return CL

        End Function
        ''' <summary>
        ''' For each pair of consecutive results builds four line loads (x force, y force, x moment,
        ''' y moment) spanning the two result points; a load is kept only if at least one stage
        ''' gives it a non-zero value.
        ''' </summary>
        Public Shared Function GeneratePerimeterWallLineLoads(ByRef p As FootingModule.FootingLink, ByRef nST As Integer, ByRef F As FootingModule.Footing, ByRef iPER As Integer) As List(Of LinearLoad)

            ' Zero results give Nothing; a single result gives an empty list because the pair loop
            ' does not run.
            If p.RES.Count = 0 Then Return Nothing
            Dim CL As New List(Of LinearLoad)
            Dim ll As LinearLoad
            Dim qSl1 As Double
            Dim qSl2 As Double

            Dim hasLoading1 As Boolean
            Dim hasLoading2 As Boolean

            For i As Integer = 0 To p.RES.Count - 2

                'X LOADS 
                ll = New LinearLoad With {.IsSameAllStages = False}
                ll.StartX = p.RES(i).RES.x
                ll.StartY = p.RES(i).RES.y
                ll.EndX = p.RES(i + 1).RES.x
                ll.EndY = p.RES(i + 1).RES.y
                ll.ForceType = 1
                ll.Stages.Clear()

                'Y LOADS
                Dim ll2 = New LinearLoad With {.IsSameAllStages = False}
                ll2.StartX = p.RES(i).RES.x
                ll2.StartY = p.RES(i).RES.y
                ll2.EndX = p.RES(i + 1).RES.x
                ll2.EndY = p.RES(i + 1).RES.y
                ll2.ForceType = 2
                ll2.Stages.Clear()

                hasLoading1 = False
                hasLoading2 = False

                'X-AXIS MOMENTS
                Dim ll3 = New LinearLoad With {.IsSameAllStages = False}
                ll3.StartX = p.RES(i).RES.x
                ll3.StartY = p.RES(i).RES.y
                ll3.EndX = p.RES(i + 1).RES.x
                ll3.EndY = p.RES(i + 1).RES.y
                ll3.ForceType = 3
                ll3.Stages.Clear()

                'Y-AXIS MOMENTS
                Dim ll4 = New LinearLoad With {.IsSameAllStages = False}
                ll4.StartX = p.RES(i).RES.x
                ll4.StartY = p.RES(i).RES.y
                ll4.EndX = p.RES(i + 1).RES.x
                ll4.EndY = p.RES(i + 1).RES.y
                ll4.ForceType = 4
                ll4.Stages.Clear()

                Dim hasMoments1 As Boolean = False
                Dim hasMoments2 As Boolean = False

                ' Every stage from 0 to nST adds exactly one entry to each of the four loads,
                ' active or not, so entry k always belongs to stage k.
                For k As Integer = 0 To nST
                    If F.IsActive(k) Then

                        'THE COS NEEDS TO BE APPLIED ON CONTROLLED LOADS IN ONE DIRECTION n>=-s
                        Dim cosWallResult As Double = Math.Cos(F.SectionStations(k) - p.RES(i).RES.Thickness)
                        Dim cosDir As Double = 1
                        If cosWallResult < 0 Then cosDir = -1

                        ' Line force magnitudes at the two ends of the segment for stage k.
                        qSl1 = p.RES(i).WaveAndFloodForcesLineLoad(k)
                        qSl2 = p.RES(i + 1).WaveAndFloodForcesLineLoad(k)
                        Dim qSl1x As Double
                        Dim qSl1y As Double
                        Dim qSl2x As Double
                        Dim qSl2y As Double

                        If qSl1 <> 0 Then
                            ' The magnitude is resolved along the station angle; qSl1 = 10 at a
                            ' station of pi/2 with cosDir = 1 gives x about 0 and y = 10.
                            qSl1x = qSl1 * Math.Cos(F.SectionStations(k)) * cosDir
                            qSl1y = qSl1 * Math.Sin(F.SectionStations(k)) * cosDir
                        End If
                        If qSl2 <> 0 Then
                            qSl2x = qSl2 * Math.Cos(F.SectionStations(k)) * cosDir
                            qSl2y = qSl2 * Math.Sin(F.SectionStations(k)) * cosDir
                        End If

                        'ADDED THE LOADS IN NEW LINEAR LOAD VECTORS
                        If qSl1x <> 0 Or qSl2x <> 0 Then
                            Dim dqwx As New StageLinearLoadParameters With {.IsActive = True, .StartValue = qSl1x, .EndValue = qSl2x}
                            ll.Stages.Add(dqwx)
                            hasLoading1 = True
                        Else
                            ll.Stages.Add(New StageLinearLoadParameters With {.IsActive = False})
                        End If

                        If qSl1y <> 0 Or qSl2y <> 0 Then
                            Dim dqwy As New StageLinearLoadParameters With {.IsActive = True, .StartValue = qSl1y, .EndValue = qSl2y}
                            ll2.Stages.Add(dqwy)
                            hasLoading2 = True
                        Else
                            ll2.Stages.Add(New StageLinearLoadParameters With {.IsActive = False})
                        End If

                        'ADD MOMENT M
                        If hasLoading1 Then
                            Dim w1 As Double = p.RES(i).WaveFloodForceMomentCenter(k)
                            Dim w2 As Double = p.RES(i + 1).WaveFloodForceMomentCenter(k)
                            Dim M1 As Double = 0
                            Dim M2 As Double = 0
                            ' Moment is the line force times its centre height above the base
                            ' elevation, taken only if either end lies above the base; qSl1x = 10,
                            ' w1 = 3 and a base of 1 give M1 = 20.
                            If w1 > F.BaseElevation Or w2 > F.BaseElevation Then
                                M1 = qSl1x * (w1 - F.BaseElevation)
                                M2 = qSl2x * (w2 - F.BaseElevation)
                                Dim dqwmx As New StageLinearLoadParameters With {.IsActive = True, .StartValue = M1, .EndValue = M2}
                                ll3.Stages.Add(dqwmx)
                                hasMoments1 = True
                            Else
                                ll3.Stages.Add(New StageLinearLoadParameters With {.IsActive = False})
                            End If
                        Else
                            ll3.Stages.Add(New StageLinearLoadParameters With {.IsActive = False})
                        End If

                        'ADD MOMENT M
                        If hasLoading2 Then
                            Dim w1 As Double = p.RES(i).WaveFloodForceMomentCenter(k)
                            Dim w2 As Double = p.RES(i + 1).WaveFloodForceMomentCenter(k)
                            Dim M1 As Double = 0
                            Dim M2 As Double = 0
                            If w1 > F.BaseElevation Or w2 > F.BaseElevation Then
                                M1 = qSl1y * (w1 - F.BaseElevation)
                                M2 = qSl2y * (w2 - F.BaseElevation)
                                Dim dqwmy As New StageLinearLoadParameters With {.IsActive = True, .StartValue = M1, .EndValue = M2}
                                ll4.Stages.Add(dqwmy)
                                hasMoments2 = True
                            Else
                                ll4.Stages.Add(New StageLinearLoadParameters With {.IsActive = False})
                            End If
                        Else
                            ll4.Stages.Add(New StageLinearLoadParameters With {.IsActive = False})
                        End If

                    Else
                        ll.Stages.Add(New StageLinearLoadParameters With {.IsActive = False})
                        ll2.Stages.Add(New StageLinearLoadParameters With {.IsActive = False})
                        ll3.Stages.Add(New StageLinearLoadParameters With {.IsActive = False})
                        ll4.Stages.Add(New StageLinearLoadParameters With {.IsActive = False})
                    End If
                Next

                ' Loads are named by kind and segment index, for example "x0", "ym3".
                If hasLoading1 Then
                    ll.Name = "x" & i
                    CL.Add(ll)
                End If

                If hasLoading2 Then
                    ll2.Name = "y" & i
                    CL.Add(ll2)
                End If

                If hasMoments1 Then
                    ll3.Name = "xm" & i
                    CL.Add(ll3)
                End If

                If hasMoments2 Then
                    ll4.Name = "ym" & i
                    CL.Add(ll4)
                End If

            Next
            Return CL
        End Function

        ''' <summary>
        ''' Builds uplift line loads from each result on a link facing the wave flow to the nearest
        ''' wall result on the opposite side of the footing, found by casting a ray across the plan
        ''' along the flow direction.
        ''' </summary>
        Public Shared Function GenerateWaveUpliftWallLineLoadsFooting(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection) As List(Of LinearLoad)
            Dim upliftLoads As List(Of LinearLoad) = New List(Of LinearLoad)
            Dim WWaveStability As Integer = 0
            Dim nST As Integer = DS.GetNumberOfStages


            ' Flow direction is taken from the first stage with a wave design method above 0; if
            ' none has one, stage 0 is used.
            For i As Integer = 0 To nST
                If DS.Stages(i).WaveSettings.DesignMethod > 0 Then
                    WWaveStability = i
                    Exit For
                End If
            Next

            ' A missing station array is created at stage-count size, so every station angle, and
            ' hence the flow direction, is 0.
            If F.SectionStations Is Nothing Then
                ReDim Preserve F.SectionStations(DS.GetNumberOfStages())
            End If

            Dim dirFlowToStr As Double = F.SectionStations(WWaveStability)

            Dim planPts As New List(Of NodeTools.Node)
            For Each pw As FootingModule.FootingLink In F.FootingLinks
                ' Link midpoints are transformed about the footing centre by the flow angle passed
                ' through DEG.
                planPts.Add(New NodeTools.Node With {.X = ((pw.N1.X + pw.N2.X) * 0.5), .Y = ((pw.N1.Y + pw.N2.Y) * 0.5)})
            Next
            TransformCoordinatesXrefNodes(planPts, F.CenterX, F.CenterY, DEG(dirFlowToStr), False)
            Dim minX As Double = planPts(0).X
            Dim maxX As Double = planPts(0).X

            Dim s1() As Double
            Dim s2() As Double
            ' The path is closed only when its last point differs from its first.
            F.GeneratePathPTS(s1, s2, True, True)
            Dim U As Integer = s1.GetUpperBound(0)
            If s1(U) <> s1(0) Or s2(U) <> s2(0) Then
                ReDim Preserve s1(U + 1)
                ReDim Preserve s2(U + 1)
                s1(U + 1) = s1(0)
                s2(U + 1) = s2(0)
            End If
            ' The ray length is the diagonal of the path's bounding box, so the ray always spans
            ' the whole footing; extents of 4 by 3 give 5.
            Dim LineForDistribLoading As Double = Math.Sqrt((Array_FindMax(s1) - Array_FindMin(s1)) ^ 2 + (Array_FindMax(s2) - Array_FindMin(s2)) ^ 2)
            For i As Integer = 0 To planPts.Count - 1
                If planPts(i).X < minX Then minX = planPts(i).X
                If planPts(i).X > maxX Then maxX = planPts(i).X
            Next

            Dim counterPW As Integer = -1
            For Each pw As FootingModule.FootingLink In F.FootingLinks
                counterPW += 1
                Dim normAngle As Double = pw.GetNormalAngle()
                ' Only links whose normal lies within about 87 degrees of the flow direction
                ' (cosine above 0.05) are taken as facing the flow.
                If Math.Cos(dirFlowToStr - normAngle) > 0.05 Then
                    For Each wr As WallAnalysis.WallSolver In pw.RES

                        Dim planNodes As New List(Of SlabReinforcement.SlabPoint)
                        ' The ray starts 0.01 ahead of the result, off its own wall.
                        Dim xs As Double = wr.XCoordinate + (0.01) * Math.Cos(dirFlowToStr)
                        Dim ys As Double = wr.YCoordinate + (0.01) * Math.Sin(dirFlowToStr)
                        Dim xr As Double = wr.XCoordinate + (LineForDistribLoading) * Math.Cos(dirFlowToStr)
                        Dim yr As Double = wr.YCoordinate + (LineForDistribLoading) * Math.Sin(dirFlowToStr)

                        If Path_Segment_Intersect_List(s1, s2, xs, ys, xr, yr, planNodes) Then

                            Dim tempNode As New SlabReinforcement.SlabPoint With {.X = wr.XCoordinate, .Y = wr.YCoordinate}
                            Call NodeListRemoveMatchingPlanNodes(planNodes, tempNode)

                            ' Crossings left after removing the result's own point lie on the far
                            ' side of the footing.
                            If planNodes.Count > 0 Then

                                tempNode = New SlabReinforcement.SlabPoint With {.X = wr.XCoordinate, .Y = wr.YCoordinate}
                                ' The nearest far-side crossing is taken, then the wall result
                                ' nearest to it in plan among all links supplies the end value.
                                Dim indexMIN As Integer = tempNode.FindClosestPlanNodeIndex(planNodes)
                                Dim wrF As WallAnalysis.WallSolver = ReturnClosestWallResultToNode3D(planNodes(indexMIN), F)
                                If wrF IsNot Nothing Then
                                    Dim node3DFu As New SlabReinforcement.SlabPoint With {.X = wr.XCoordinate, .Y = wr.YCoordinate}
                                    Dim wLL As LinearLoad = CType(GenerateUpliftLinearWaveLoad(wr, wrF, node3DFu, planNodes(indexMIN), F.IsActive), LinearLoad)
                                    If wLL IsNot Nothing Then upliftLoads.Add(wLL)
                                End If

                            End If
                        End If

                    Next
                End If

            Next

            Return upliftLoads

        End Function
        ''' <summary>
        ''' Linear search over all results of all links for the one nearest to n in plan distance;
        ''' with equal distances the later result wins because the test uses &lt;=.
        ''' </summary>
        Public Shared Function ReturnClosestWallResultToNode3D(ByRef n As SlabReinforcement.SlabPoint, ByRef F As FootingModule.Footing) As WallAnalysis.WallSolver
            If F.FootingLinks Is Nothing Then Return Nothing
            If F.FootingLinks.Count = 0 Then Return Nothing

            Dim indexOP As Integer = -1
            Dim indexOR As Integer = -1
            Dim IndexPointOP As Integer = -1
            Dim IndexPointOR As Integer = -1
            Dim OptDist As Integer = 1000000000
            For Each pw As FootingModule.FootingLink In F.FootingLinks
                indexOP += 1
                indexOR = -1
                For Each wr As WallAnalysis.WallSolver In pw.RES
                    indexOR += 1
                    Dim nn As New SlabReinforcement.SlabPoint With {.X = wr.XCoordinate, .Y = wr.YCoordinate}
                    Dim DistR As Double = Node_DistancePlan(n, nn)
                    If DistR <= OptDist Then
                        IndexPointOP = indexOP
                        IndexPointOR = indexOR
                        OptDist = CInt(DistR)
                    End If
                Next
            Next
            ' Nothing is returned when the links hold no results.
            If IndexPointOP >= 0 And IndexPointOR >= 0 Then
                Return F.FootingLinks(IndexPointOP).RES(IndexPointOR)
            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' Creates one line load from n1 to n2 whose stage values are the negated wave loads at
        ''' each result's GetNd index times w1's spacing; returns Nothing when every stage is zero.
        ''' </summary>
        Public Shared Function GenerateUpliftLinearWaveLoad(ByRef w1 As WallAnalysis.WallSolver, ByRef w2 As WallAnalysis.WallSolver, ByRef n1 As SlabReinforcement.SlabPoint, ByRef n2 As SlabReinforcement.SlabPoint, ByRef IsActive() As Boolean) As Object
            Dim NewLL As New LinearLoad

            NewLL.ForceType = 0
            NewLL.StartX = n1.X
            NewLL.StartY = n1.Y
            NewLL.EndX = n2.X
            NewLL.EndY = n2.Y
            NewLL.Type = 28
            NewLL.IsSameAllStages = False
            NewLL.Stages.Clear()
            NewLL.Spacing = w1.Spacing

            Dim hasLoad As Boolean
            ' One stage entry per element of IsActive, with inactive or zero stages left as
            ' default parameters so indices stay aligned.
            For i As Integer = 0 To IsActive.GetUpperBound(0)
                Dim ldPar As New StageLinearLoadParameters
                If IsActive(i) Then

                    Dim k1 As Integer = w1.GetNd()
                    Dim k2 As Integer = w2.GetNd()

                    If w1.WaveLoad(k1, i) <> 0 Or w2.WaveLoad(k2, i) <> 0 Then
                        ldPar.IsActive = IsActive(i)
                        ' A wave load of 3 with spacing 0.5 gives a start value of -1.5; w1's
                        ' spacing is used for both ends.
                        ldPar.StartValue = -w1.WaveLoad(k1, i) * (w1.Spacing)
                        ldPar.EndValue = -w2.WaveLoad(k2, i) * (w1.Spacing)
                        hasLoad = True
                    End If

                End If
                NewLL.Stages.Add(ldPar)
            Next

            If hasLoad Then
                Return NewLL
            Else
                Return Nothing
            End If


        End Function
#End Region

#Region "SOIL NODAL SPRINGS"
        ''' <summary>
        ''' Builds one soil spring per wall result through the shared wall-result routine and tags
        ''' it with its link index and result index.
        ''' </summary>
        Public Shared Function GenerateSoilSlabSpringForFootingSideWalls(ByRef MyN As Integer, ByRef F As FootingModule.Footing, ByRef SL As List(Of EarthPressure.SoilLayer2), ByVal nST As Integer) As List(Of slabSpring)
            Dim listSprings As New List(Of slabSpring)
            Dim x As Integer = -1
            Dim jW As Integer
            For Each pw As FootingModule.FootingLink In F.FootingLinks
                jW = -1
                x += 1
                For Each wr As WallAnalysis.WallSolver In pw.RES
                    ' jW advances even when no spring is returned, so WresIndex always matches the
                    ' result's position within pw.RES.
                    jW += 1
                    Dim sp As slabSpring = Global.HelixPile.MOD_DeepCalculator.DeepCalculatorSimple.GenerateSoilSlabSpringForWallresult(MyN, wr, 0, SL, nST)
                    If sp IsNot Nothing Then
                        sp.SideIndex = x
                        sp.WresIndex = jW

                        listSprings.Add(sp)
                    End If
                Next
            Next
            Return listSprings

        End Function

#End Region


#End Region
    End Class
End Module
End Namespace
