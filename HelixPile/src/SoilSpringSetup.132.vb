' Builds soil-spring and load data for a footing's side walls, working on the wall results
' (WallSolver) held in each FootingLink's RES list. One path turns wave loads into linear uplift
' loads: it casts a ray from each wall result across the footing outline in the stage angle and
' pairs it with the nearest wall result on the far side. Another path turns each wall result's
' at-rest, active and passive thrusts into a piecewise force-displacement slabSpring or an at-rest
' point load. After the slab analysis, spring reactions are mapped back onto the wall results to
' pick an active, at-rest or passive pressure state; SideIndex and WresIndex tie each spring to
' its link and wall result. Smaller helpers give the total side-wall load, the driving direction
' signs and the per-stage earth pressure values.
Partial Module SoilSpringSetup
    Partial Public Class MseCalculator

        ''' <summary>
        ''' Makes at most one linear load per wall result, and only for walls whose outward normal
        ''' has a positive component along the scan angle theta. A load is added only when the ray
        ''' hits the outline beyond the start point, a wall result lies near the hit point, and some
        ''' stage has a nonzero wave load.
        ''' </summary>
        Public Shared Function GenerateWaveUpliftWallLineLoadsFooting(ByRef f As FootingModule.Footing, ByRef fa As SummaryTableBuilder.DesignSection) As List(Of LinearLoadModule.LinearLoad)
            Dim result As New List(Of LinearLoadModule.LinearLoad)
            ' Takes the first stage whose wave design method is above zero; if no stage qualifies,
            ' ASI stays 0. The loop runs up to and including GetNumberOfStages().
            Dim ASI As Integer = 0 'analysis stage index
            For i = 0 To fa.GetNumberOfStages()
                If fa.Stages(i).WaveSettings.DesignMethod > 0 Then
                    ASI = i
                    Exit For
                End If
            Next

            ' When no stations exist, a zero-filled array with GetNumberOfStages()+1 entries is
            ' allocated, so theta reads 0 in that case.
            If f.SectionStations Is Nothing Then
                ReDim Preserve f.SectionStations(fa.GetNumberOfStages() + 0)
            End If
            ' The station value is converted with GeometryHelpers.DEG for the coordinate
            ' transform, but it goes into Cos and Sin below unconverted.
            Dim theta As Double = f.SectionStations(ASI)

            ' Link midpoints, rotated about the footing centre by theta.
            Dim ContAppPoints As New List(Of NodeTools.Node)
            For Each br As FootingModule.FootingLink In f.FootingLinks
                ContAppPoints.Add(New NodeTools.Node(False) With {.X = (br.N1.X + br.N2.X) * 0.5, .Y = (br.N1.Y + br.N2.Y) * 0.5})
            Next
            GeometryHelpers.TransformCoordinatesXrefNodes(ContAppPoints, f.CenterX, f.CenterY, GeometryHelpers.DEG(theta), False)

            Dim xmin As Double = ContAppPoints(0).X
            Dim xmax As Double = ContAppPoints(0).X

            Dim path_ptsx() As Double
            Dim path_ptsy() As Double
            ' Outline of the footing as parallel X and Y arrays, which the ray tests below use.
            f.GeneratePathPTS(path_ptsx, path_ptsy, True, True)

            Dim path_pts_UB As Integer
            path_pts_UB = path_ptsx.GetUpperBound(0)
            ' Closes the polygon when the last point differs from the first, so the closing edge
            ' is also tested. For example, a square given as 4 corners becomes 5 points ending
            ' back at the first corner.
            If path_ptsx(path_pts_UB) <> path_ptsx(0) Or path_ptsy(path_pts_UB) <> path_ptsy(0) Then
                ReDim Preserve path_ptsx(path_pts_UB + 1)
                ReDim Preserve path_ptsy(path_pts_UB + 1)
                path_ptsx(path_pts_UB + 1) = path_ptsx(0)
                path_ptsy(path_pts_UB + 1) = path_ptsy(0)
            End If
            ' The bounding-box diagonal is long enough for a ray from any outline point to leave
            ' the outline in any direction. For example, a 10 by 4 box gives √116 ≈ 10.77.
            Dim MaximumScanDistance As Double = Math.Sqrt((GeometryHelpers.Array_FindMax(path_ptsx) - GeometryHelpers.Array_FindMin(path_ptsx)) ^ 2 + (GeometryHelpers.Array_FindMax(path_ptsy) - GeometryHelpers.Array_FindMin(path_ptsy)) ^ 2)

            For i = 0 To ContAppPoints.Count - 1
                If ContAppPoints(i).X < xmin Then xmin = ContAppPoints(i).X
                If ContAppPoints(i).X > xmax Then xmax = ContAppPoints(i).X
            Next

            Dim IND As Integer = -1
            For Each br As FootingModule.FootingLink In f.FootingLinks
                IND += 1
                Dim NormalAngle As Double = br.GetNormalAngle()
                ' A cosine of zero or less means the normal is 90° or more away from theta. For
                ' example, with normal 0 and theta π the cosine is −1, so that wall is skipped.
                If Math.Cos(theta - NormalAngle) <= 0 Then
                    Continue For
                End If
                For Each res In br.RES
                    Dim path_ints As New List(Of SlabReinforcement.SlabPoint)

                    ' The start point is moved a small fixed distance along theta, so the ray does
                    ' not begin exactly on the wall's own outline point. The end point lies one
                    ' scan distance away.
                    Dim nx As Double = res.XCoordinate + 0.0006 * Math.Cos(theta)
                    Dim ny As Double = res.YCoordinate + 0.0006 * Math.Sin(theta)
                    Dim tx As Double = res.XCoordinate + MaximumScanDistance * Math.Cos(theta)
                    Dim ty As Double = res.YCoordinate + MaximumScanDistance * Math.Sin(theta)


                    If GeometryHelpers.Path_Segment_Intersect_List(path_ptsx, path_ptsy, nx, ny, tx, ty, path_ints) Then

                        Dim resnode As New SlabReinforcement.SlabPoint With {.X = res.XCoordinate, .Y = res.YCoordinate}
                        ' Crossings that coincide in plan with the start point are dropped,
                        ' leaving only the crossings beyond it.
                        GeometryHelpers.NodeListRemoveMatchingPlanNodes(path_ints, resnode)

                        If path_ints.Count > 0 Then
                            ' The nearest remaining crossing is treated as the opposite wall, and
                            ' the wall result closest to that point supplies the end value.
                            Dim closeint As Integer = (New SlabReinforcement.SlabPoint With {.X = res.XCoordinate, .Y = res.YCoordinate}).FindClosestPlanNodeIndex(path_ints)
                            Dim nextwres As WallAnalysis.WallSolver = ReturnClosestWallResultToNode3D(path_ints(closeint), f)
                            If nextwres IsNot Nothing Then
                                Dim Lload As LinearLoadModule.LinearLoad = GenerateUpliftLinearWaveLoad(res, nextwres, New SlabReinforcement.SlabPoint With {.X = res.XCoordinate, .Y = res.YCoordinate}, path_ints(closeint), f.IsActive)
                                If Lload IsNot Nothing Then
                                    result.Add(Lload)
                                End If
                            End If
                        End If
                    End If
                Next
            Next
            Return result
        End Function
        ''' <summary>
        ''' Linear search over every wall result of every link for the smallest plan distance.
        ''' mindist starts at 1000, so a result farther than that is never chosen. Because the test
        ''' uses &lt;=, a tie goes to the later entry. Returns Nothing when there are no links or
        ''' nothing lies within range.
        ''' </summary>
        Public Shared Function ReturnClosestWallResultToNode3D(ByRef Node As SlabReinforcement.SlabPoint, ByRef Footing As FootingModule.Footing) As WallAnalysis.WallSolver
            If Footing.FootingLinks Is Nothing Then Return Nothing
            If Footing.FootingLinks.Count = 0 Then Return Nothing
            Dim li As Integer = -1
            Dim ri As Integer = -1
            Dim sdi As Integer = -1
            Dim wri As Integer = -1
            Dim mindist As Double = 1000
            For Each sd In Footing.FootingLinks
                li = li + 1

                ri = -1
                For Each wres In sd.RES
                    ri = ri + 1

                    Dim w_nodedist As Double = GeometryHelpers.Node_DistancePlan(Node, New SlabReinforcement.SlabPoint With {.X = wres.XCoordinate, .Y = wres.YCoordinate})
                    If w_nodedist <= mindist Then
                        sdi = li
                        wri = ri
                        mindist = w_nodedist
                    End If
                Next

            Next
            If sdi >= 0 And wri >= 0 Then
                Return Footing.FootingLinks(sdi).RES(wri)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Adds one stage entry for each IsActive element. Inactive stages and stages with zero
        ''' load at both ends keep default parameters. The load is returned only if at least one
        ''' stage has a nonzero wave load at either end; otherwise the result is Nothing.
        ''' </summary>
        Public Shared Function GenerateUpliftLinearWaveLoad(ByRef res_res As WallAnalysis.WallSolver, ByRef rest_res As WallAnalysis.WallSolver, ByRef StartNode As SlabReinforcement.SlabPoint, ByRef EndNode As SlabReinforcement.SlabPoint, ByRef IsActive() As Boolean)
            Dim upliftLoad As New LinearLoadModule.LinearLoad()
            upliftLoad.ForceType = 0
            upliftLoad.StartX = StartNode.X
            upliftLoad.StartY = StartNode.Y

            upliftLoad.EndX = EndNode.X
            upliftLoad.EndY = EndNode.Y

            upliftLoad.Type = 74
            upliftLoad.IsSameAllStages = False
            upliftLoad.Stages.Clear()

            ' The tolerance comes from the start wall result's spacing.
            upliftLoad.Tolerance = res_res.Spacing

            Dim bool_IsAvailable As Boolean
            For istag = 0 To IsActive.GetUpperBound(0)
                Dim stageParams = New LinearLoadModule.StageLinearLoadParameters

                If IsActive(istag) Then
                    ' The GetNd index of each wall result selects the row of WaveLoad that is read
                    ' for this stage.
                    Dim r1 As Integer = res_res.GetNd()
                    Dim r2 As Integer = rest_res.GetNd()
                    If res_res.WaveLoad(r1, istag) <> 0 Or rest_res.WaveLoad(r2, istag) <> 0 Then
                        stageParams.IsActive = IsActive(istag)
                        ' Both ends are negated and scaled by the start result's spacing. For
                        ' example, wave loads of 2 and 0 with spacing 3 give −6 and 0.
                        stageParams.StartValue = -res_res.WaveLoad(r1, istag) * res_res.Spacing
                        stageParams.EndValue = -rest_res.WaveLoad(r2, istag) * res_res.Spacing
                        bool_IsAvailable = True
                    End If
                End If
                upliftLoad.Stages.Add(stageParams)
            Next
            If bool_IsAvailable Then
                Return upliftLoad
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Builds one spring per wall result with direction 0. The counters i and j advance even
        ''' when a spring is skipped, so SideIndex and WresIndex always match positions in
        ''' FootingLinks and RES, which the mobilized-stress pass relies on.
        ''' </summary>
        Public Shared Function GenerateSoilSlabSpringForFootingSideWalls(ByRef asi As Integer, ByRef f As FootingModule.Footing, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), IncludeExcessHydroStatic As Integer) As List(Of slabSpring)
            Dim result As New List(Of slabSpring)
            Dim i As Integer = -1
            For Each br As FootingModule.FootingLink In f.FootingLinks
                Dim j As Integer = -1
                i += 1
                For Each res As WallAnalysis.WallSolver In br.RES
                    j += 1
                    Dim sp As slabSpring = GenerateSoilSlabSpringForWallresult(asi, res, 0, SoilLayers, IncludeExcessHydroStatic)
                    If sp IsNot Nothing Then
                        sp.SideIndex = i
                        sp.WresIndex = j
                        result.Add(sp)
                    End If
                Next
            Next
            Return result
        End Function
        ''' <summary>
        ''' Returns Nothing if w, its RES or EL is missing, or if the AverageSe value that
        ''' AverageEval returns through its ByRef argument is zero or less.
        ''' </summary>
        Public Shared Function GenerateSoilSlabSpringForWallresult(ByRef asi As Integer, ByRef w As WallAnalysis.WallSolver, ByRef direction As Integer, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef IncludeExcessHydroStatic As Integer) As slabSpring
            Dim sp As New slabSpring
            If w Is Nothing Then Return Nothing
            If w.RES Is Nothing Then Return Nothing
            If w.RES.EL Is Nothing Then Return Nothing

            Dim SpringUB As Integer = w.RES.EL.GetUpperBound(0)
            ' The at-rest thrust over the whole element range 0..SpringUB, per unit length times
            ' spacing.
            Dim AtRestPressure = w.AtRestLinearPressureThrust(asi, 0, SpringUB, -1) * w.Spacing

            Dim AverageSe As Double
            Dim AverageSv As Double = w.AverageEval(asi, 0, SpringUB, -1, SoilLayers, AverageSe)
            If AverageSe <= 0 Then Return Nothing
            ' These two scale factors divide the thrust gaps into displacement terms below. For
            ' example, Sv=10 and Se=12 give FEQStar=10 and QuLa=270.
            Dim FEQStar As Double = AverageSv * AverageSe / 12
            Dim QuLa As Double = AverageSv * AverageSe * 9 / 4

            Dim tot_ntf As Double = w.RES.ntf

            Dim Xs As New List(Of Double)
            Dim Ys As New List(Of Double)
            Dim RX As New List(Of Double)
            Dim RY As New List(Of Double)
            Dim ActivePress As Double
            Dim CoSIN As Double
            Dim SiNIN As Double

            ' The thrust arrays must be sized before FKact, FKo and FKpass are stored per stage.
            sp.ResizeThrusts(IncludeExcessHydroStatic)

            Select Case direction
                Case -1 'FKact
                    Xs.Add(0)
                    Ys.Add(0)
                    RX.Add(0)
                    RY.Add(0)
                    ' Direction −1 turns the normal by π. The curve runs through the origin, then
                    ' Se/12 and 2·Se/12 along it. The force is three times (at-rest − active),
                    ' peaking at 9/4 of that value. For example, at-rest 100 and active 40 give
                    ' 180, so the forces are 0, 405 and 180.
                    tot_ntf = tot_ntf + Math.PI
                    CoSIN = Math.Cos(tot_ntf)
                    SiNIN = Math.Sin(tot_ntf)
                    ActivePress = AtRestPressure - w.ActiveLinearPressureThrust(asi, 0, SpringUB, -1) * w.Spacing
                    If ActivePress <= 0 Then Return Nothing
                    ActivePress = ActivePress * 3
                    Xs.Add((AverageSe / 12) * (CoSIN))
                    Xs.Add(2 * Xs(1))
                    RX.Add(9 * ActivePress / 4 * CoSIN)
                    RX.Add(ActivePress * CoSIN)
                    Ys.Add((AverageSe / 12) * (SiNIN))
                    Ys.Add(2 * Ys(1))
                    RY.Add(9 * ActivePress / 4 * SiNIN)
                    RY.Add(ActivePress * SiNIN)
                ' Direction 0 stores the raw active thrust as FKact. It then raises active and
                ' passive to at least 5*84.8 before building the curve. FKpass stores the raised
                ' value.
                Case 0 'FKo
                    CoSIN = Math.Cos(tot_ntf)
                    SiNIN = Math.Sin(tot_ntf)
                    ActivePress = w.ActiveLinearPressureThrust(asi, 0, SpringUB, -1) * w.Spacing
                    sp.FKact(asi) = ActivePress
                    ActivePress = Math.Max(ActivePress, 5 * 84.8)
                    Dim Kopip As Double = (AtRestPressure - ActivePress) / FEQStar
                    sp.FKo(asi) = AtRestPressure
                    ' The points are added in the order 2, Kopip, 0, −Kpip and 5*86 times the
                    ' cosine. The at-rest point sits at zero displacement.
                    Xs.Add(2 * CoSIN)
                    RX.Add(ActivePress * CoSIN)
                    Xs.Add((Kopip) * CoSIN)
                    RX.Add(9 * ActivePress / 4 * CoSIN)
                    Xs.Add(0)
                    RX.Add(AtRestPressure * CoSIN)
                    Ys.Add(2 * SiNIN)
                    RY.Add(ActivePress * SiNIN)
                    Ys.Add(Kopip * SiNIN)
                    RY.Add(9 * ActivePress / 4 * SiNIN)
                    Ys.Add(0)
                    RY.Add(AtRestPressure * SiNIN)

                    Dim PassPress As Double = w.PassiveLinearPressureThrust(asi, 0, SpringUB, -1) * w.Spacing
                    PassPress = Math.Max(PassPress, 5 * 84.8)
                    sp.FKpass(asi) = PassPress
                    Dim Kpip As Double = (PassPress - AtRestPressure) / QuLa
                    Xs.Add(-Kpip * (CoSIN))
                    RX.Add(9 * PassPress / 4 * CoSIN)
                    Xs.Add(5 * 86 * (CoSIN))
                    RX.Add(PassPress * CoSIN)

                    Ys.Add(-Kpip * (SiNIN))
                    RY.Add(9 * PassPress / 4 * SiNIN)
                    Ys.Add(5 * 86 * (SiNIN))
                    RY.Add(PassPress * SiNIN)

                    ' Every reaction is shifted by −AtRest, so the at-rest point reads zero force.
                    ' PassWallResultPressuresFromSlabSpringReaction adds FKo back.
                    For i = 0 To RX.Count - 1
                        RX(i) += -AtRestPressure * CoSIN
                        RY(i) += -AtRestPressure * SiNIN
                    Next

                ' Direction 1 keeps the normal and uses the same three-point shape as −1. The
                ' force here is (passive − at-rest), without the factor of 3.
                Case 1 'Fkpass
                    Xs.Add(0)
                    Ys.Add(0)
                    RX.Add(0)
                    RY.Add(0)

                    CoSIN = Math.Cos(tot_ntf)
                    SiNIN = Math.Sin(tot_ntf)
                    ActivePress = w.PassiveLinearPressureThrust(asi, 0, SpringUB, -1) * w.Spacing - AtRestPressure
                    If ActivePress <= 0 Then Return Nothing
                    Xs.Add((AverageSe / 12) * (CoSIN))
                    Xs.Add(2 * Xs(1))
                    RX.Add(9 * ActivePress / 4 * CoSIN)
                    RX.Add(ActivePress * CoSIN)
                    Ys.Add((AverageSe / 12) * (SiNIN))
                    Ys.Add(2 * Ys(1))
                    RY.Add(9 * ActivePress / 4 * SiNIN)
                    RY.Add(ActivePress * SiNIN)
            End Select

            sp.xc = w.RES.x
            sp.yc = w.RES.y

            ' A curve is attached only for an axis the normal has a component along. ResizeResults
            ' is called after each curve is attached.
            If CoSIN <> 0 Then
                sp.userdefinedx = True
                sp.AdduserdefinedX(Xs, RX)
                sp.ResizeResults(IncludeExcessHydroStatic)
            End If
            If SiNIN <> 0 Then
                sp.userdefinedy = True
                sp.Adduserdefinedy(Ys, RY)
                sp.ResizeResults(IncludeExcessHydroStatic)
            End If

            Return sp
        End Function
        ''' <summary>
        ''' Returns Nothing when the footing is inactive at the stage. The moment reference height
        ''' is mid-thickness above the base elevation.
        ''' </summary>
        Public Shared Function GenerateSoilSlabSpringAtRestPointLoadFooting(ByRef asi As Integer, ByRef f As FootingModule.Footing) As List(Of SlabPointLoad)
            If f.IsActive(asi) = False Then Return Nothing
            Dim output As New List(Of SlabPointLoad)
            Dim Wz As Double = f.BaseElevation + 0.5 * f.Thickness
            For Each br As FootingModule.FootingLink In f.FootingLinks
                For Each w As WallAnalysis.WallSolver In br.RES
                    Dim tmp As SlabPointLoad = GenerateSoilSlabSpringAtRestPointLoad(asi, w, Wz)
                    If tmp IsNot Nothing Then output.Add(tmp)
                Next
            Next
            Return output
        End Function
        ''' <summary>
        ''' Sums the at-rest, water, surcharge and earthquake thrusts times spacing and returns
        ''' Nothing if the total is exactly zero. The moment equals the total times (moment centre −
        ''' WallHeight); both are resolved along ntf. For example, a total of 50 with a centre at 3
        ''' and a height of 1 gives a moment of 100.
        ''' </summary>
        Public Shared Function GenerateSoilSlabSpringAtRestPointLoad(ByRef asi As Integer, ByRef w As WallAnalysis.WallSolver, ByRef WallHeight As Double) As SlabPointLoad
            Dim SlabSpringPointLoad As SlabPointLoad

            Dim SpringUB As Integer = w.RES.EL.GetUpperBound(0)

            Dim TmP As Double
            TmP = w.AtRestLinearPressureThrust(asi, 0, SpringUB, -1) * w.Spacing
            TmP = TmP + w.WaterLinearPressureThrust(asi, 0, SpringUB, -1) * w.Spacing
            TmP = TmP + w.SurchargeLinearPressureThrust(asi, 0, SpringUB) * w.Spacing
            TmP = TmP + w.EarthquakeLinearPressureThrust(asi, 0, SpringUB) * w.Spacing

            If TmP = 0 Then Return Nothing

            Dim totMomentArm As Double = w.TotalForceMomentCenter(asi, False, 0)
            Dim TotalMoment As Double = TmP * (totMomentArm - WallHeight)

            Dim CoS_ntf As Double = Math.Cos(w.RES.ntf)
            Dim SiN_ntf As Double = Math.Sin(w.RES.ntf)

            SlabSpringPointLoad = New SlabPointLoad(TmP * (CoS_ntf), TmP * (SiN_ntf), TotalMoment * (CoS_ntf), TotalMoment * (SiN_ntf), 0, 0, w.RES.x, w.RES.y, False, 0)

            Return SlabSpringPointLoad
        End Function
        ''' <summary>
        ''' Runs only with side walls, once for each stage the footing is active in, up to and
        ''' including GetNumberOfStages().
        ''' </summary>
        Public Shared Sub CalculateMobilizedSoilStressesFromSlabSpringsForFooting(ByRef f As FootingModule.Footing, ByRef fa As SummaryTableBuilder.DesignSection)

            If f.UseSideWalls = False Then Exit Sub

            For asi = 0 To fa.GetNumberOfStages()
                If f.IsActive(asi) Then
                    CalculateMobilizedSoilStressesFromSlabSpringsForFootingBase(f, asi)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Springs with a negative index are skipped. An exception for one spring is swallowed, so
        ''' the remaining springs are still processed.
        ''' </summary>
        Public Shared Sub CalculateMobilizedSoilStressesFromSlabSpringsForFootingBase(ByRef f As FootingModule.Footing, ByRef asi As Integer)
            For Each ss As slabSpring In f.SlabSprings
                Try
                    If ss.SideIndex >= 0 And ss.WresIndex >= 0 Then
                        PassWallResultPressuresFromSlabSpringReaction(asi, f.FootingLinks(ss.SideIndex).RES(ss.WresIndex), ss)
                    End If
                Catch ex As Exception
                End Try
            Next
        End Sub
        ''' <summary>
        ''' Adds FKo back along the normal to undo the curve shift, then compares the size of the
        ''' reaction to FKact, FKo and FKpass. For example, FKact 40, FKo 100 and a resultant of 70
        ''' call Drive_KaKo with (70−40)/100 = 0.3. Both interpolating branches divide by FKo.
        ''' </summary>
        Public Shared Sub PassWallResultPressuresFromSlabSpringReaction(ByRef asi As Integer, ByRef w As WallAnalysis.WallSolver, ByRef sp As slabSpring)
            Dim tot_ntf As Double = w.RES.ntf
            Dim totalRx As Double = sp.Rx(asi) + sp.FKo(asi) * Math.Cos(tot_ntf)
            Dim totalRy As Double = sp.Ry(asi) + sp.FKo(asi) * Math.Sin(tot_ntf)
            Dim resltant As Double = Math.Sqrt(totalRx ^ 2 + totalRy ^ 2)

            If resltant <= sp.FKact(asi) Then
                Drive_Ka(asi, w, -1, 0, w.NodeCount())
            ElseIf resltant < sp.FKo(asi) And resltant > sp.FKact(asi) Then
                Drive_KaKo(asi, w, -1, (resltant - sp.FKact(asi)) / sp.FKo(asi))
            ElseIf resltant = sp.FKo(asi) Then
                Drive_Ko(asi, w, -1)
            ElseIf resltant > sp.FKo(asi) And resltant < sp.FKpass(asi) Then
                Resist_KoKp(asi, w, -1, (resltant - sp.FKo(asi)) / sp.FKo(asi))
            Else
                Resist_Kp(asi, w, -1, 0, w.NodeCount())
            End If
        End Sub
        ''' <summary>
        ''' Adds up the XY force of every wall result. A zero node is returned when the footing is
        ''' inactive at the stage or side walls are off.
        ''' </summary>
        Public Shared Function GetTotalSideWallLoad(ByRef f As FootingModule.Footing, ByRef asi As Integer) As NodeTools.Node
            Dim result As New NodeTools.Node(False)
            If f.IsActive(asi) = False Then Return result
            If f.UseSideWalls = False Then Return result
            For Each br As FootingModule.FootingLink In f.FootingLinks
                For Each w As WallAnalysis.WallSolver In br.RES
                    Dim pd As New NodeTools.Node(False)
                    pd = w.CalculateTotalForceXY(asi, 0)
                    result.X += pd.X
                    result.Y += pd.Y
                Next
            Next
            Return result
        End Function
        ''' <summary>
        ''' Reduces the load direction to a sign of ±1 per axis, with zero counted as +1. For
        ''' example, θ=π gives X=−1, and its sine, about 1.2e-16, gives Y=+1.
        ''' </summary>
        Public Shared Function GetFootingDrivingDirectionsXY(ByRef f As FootingModule.Footing, ByRef asi As Integer) As NodeTools.Node
            Dim result As New NodeTools.Node(False)
            Dim theta As Double = GetFootingLoadingDirection(f, asi)
            result.X = Math.Cos(theta)
            result.Y = Math.Sin(theta)

            If result.X = 0 Then
                result.X = 1
            ElseIf result.X > 0 Then
                result.X = 1
            Else
                result.X = -1
            End If
            If result.Y = 0 Then
                result.Y = 1
            ElseIf result.Y > 0 Then
                result.Y = 1
            Else
                result.Y = -1
            End If
            Return result
        End Function
        ''' <summary>
        ''' Returns the angle of the total load vector. When both components are zero, Return
        ''' Nothing yields 0 for a Double.
        ''' </summary>
        Public Shared Function GetFootingLoadingDirection(ByRef f As FootingModule.Footing, ByRef asi As Integer) As Double
            Dim result As NodeTools.Node = New NodeTools.Node(False)

            Dim loadX = f.GetLoadX(asi, True)
            Dim loadY = f.GetLoadY(asi, True)
            If loadX = 0 And loadY = 0 Then
                Return Nothing
            Else
                Return GeometryHelpers.FindAnglefromX(loadX, loadY, 0, 0)
            End If
        End Function
        ''' <summary>
        ''' Works on a copy of the section's boring and a list of all its stages, then sets up
        ''' spring strengths for every wall result of every link.
        ''' </summary>
        Public Shared Sub SetUpSideWallSlabSprings(ByRef fa As SummaryTableBuilder.DesignSection, ByRef f As FootingModule.Footing, ByRef CL As CountryLookup.ProjectModel, ByRef Sp As List(Of EarthPressure.SoilLayer2), ByRef MWL As SoilCodeDefaults.SoilCodeSet)
            Dim ALB As New BoringHelpers.Boring(True, True)
            CL.Borings(fa.BoringIndex).CopyTo(ALB, True, True)
            Dim wcoord As New FileUtilities.LogFile
            Dim ASs As New List(Of StageListHelpers.StageSettings)
            For i = 0 To fa.GetNumberOfStages()
                ASs.Add(fa.Stages(i))
            Next

            For Each bls In f.FootingLinks
                For Each wr In bls.RES
                    SetUp_SoilSpringStrengths(ALB, wr, ASs, fa.Water(), Sp, MWL, fa, True, 0, fa.UseCustomLineMode, True, wcoord, CL.Borings, Sp, CL.SptRecords, CL.CptRecords, CL)
                Next
            Next
        End Sub
        ''' <summary>
        ''' Reads the surface angle on the side the wall faces, taken from the sign of cos(ntf). It
        ''' is scaled by |cos ntf|, so a wall at 60° gets half the angle and one at right angles to
        ''' X gets 0.
        ''' </summary>
        Public Shared Sub GenerateActivePassivePressuresForLeftSideWallResults(ByRef wres As WallAnalysis.WallSolver, ByRef i As Integer, ByRef fa As SummaryTableBuilder.DesignSection)
            Dim facesPositiveX As Boolean = True
            If Math.Cos(wres.RES.ntf) < 0 Then facesPositiveX = False
            Dim alpha As Double = SurfaceCalculations.SurfaceAngle_AtX(i, fa.Stages(i), facesPositiveX, wres.RES.x, CountryLookup.Project3D)
            alpha = alpha * Math.Abs(Math.Cos(wres.RES.ntf))

            ' Nodes 0 to NodeCount inclusive. Both spring sets are updated, and only the springs
            ' active in stage i.
            For ix As Integer = 0 To wres.NodeCount()
                If wres.ActiveSpringsA(ix).IsActive(i) = True Then SetSoilSpringActiveAtRestPassive(i, alpha, fa.Stages(i), wres.ActiveSpringsA(ix))
                If wres.ActiveSpringsB(ix).IsActive(i) = True Then SetSoilSpringActiveAtRestPassive(i, alpha, fa.Stages(i), wres.ActiveSpringsB(ix))
            Next

        End Sub
        ''' <summary>
        ''' Fixes beta at 90 and delta at 0. The stage's VoidRatio value feeds both coefficient
        ''' calls and the Sin term. Porosity holds Ka·Sv − 2c√Ka, floored at 0; for example, Ka
        ''' 0.33, Sv 30 and c 0 give 9.9. Flow holds Kp·Sv + 2c√Kp, and Pressure holds (1 − sin)·Sv.
        ''' </summary>
        Public Shared Sub SetSoilSpringActiveAtRestPassive(ByRef i As Integer, ByRef alpha As Double, ByRef fas As StageListHelpers.StageSettings, ByRef sp As SoilMath.SoilData2)
            Dim beta As Double = 90.0
            Dim delta As Double = 0
            Dim KaTot As Double = EarthPressure.Coulomb_Ka(sp.VoidRatio(i), beta, alpha, delta, False, False)
            Dim KpTot As Double = EarthPressure.Lancellota_Kp(sp.VoidRatio(i), alpha, delta, False, False, fas.EQ_ax, fas.EQ_az)
            sp.Porosity(i) = Math.Max((KaTot * sp.Sv(i) - 2 * sp.Cohesion(i) * Math.Sqrt(KaTot)), 0)
            sp.Flow(i) = KpTot * sp.Sv(i) + 2 * sp.Cohesion(i) * Math.Sqrt(KpTot)
            sp.Pressure(i) = (1 - Math.Sin(sp.VoidRatio(i))) * sp.Sv(i)
        End Sub

    End Class
End Module
