' Computes two sets of earth-pressure quantities for a wall model. Rx_Active splits a straight
' trial line from (Xctoe, XPoint) to Xis into slices and samples soil, stress and water at every
' node. It then forms per-slice forces from neighbouring nodes, solves each slice's normal force
' N, and returns the sum of the clipped per-slice resultants. For nodes in rock, it recomputes
' strength from effective stress. ActiveWedgePressureDeltaForceAdjust walks the solver's nodes and
' turns increments of a cumulative force array EH into spring n values on sides A and B, for
' either the active or the passive springs.
Partial Module SoilSpringSetup
    ''' <summary>
    ''' Returns ncc, which starts at resource constant 8 and adds one clipped resultant per slice.
    ''' ndu is set to the number of slices whose N exceeds that constant. ace is passed ByVal, so
    ''' resizing it here does not affect the caller.
    ''' </summary>
    Public Function Rx_Active(ByVal C As Integer, ByRef XON As WallAnalysis.WallSolver, ByRef GeoMatls As FlowBoundaryHelpers.AnalysisOptions, ByRef yWT1 As Integer, ByVal XPoint As Double, ByVal Xctoe As Double, ByVal Xis As Double, ByRef ELta As StageListHelpers.StageSettings, ByRef ELtas As StageListHelpers.StageSettings, ByRef AllDesigns As BoringHelpers.Boring, ByVal Xwt As Double, ByVal ace As Double, ByVal SoilSyy As Double, ByRef ndu As Integer, ByRef Sid As Integer, ByRef SoilList As List(Of EarthPressure.SoilLayer2), ByRef accIndex As SoilCodeDefaults.SoilCodeSet, ByRef GWLayer As SummaryTableBuilder.DesignSection, ByRef GWIsReliable As Boolean, ByRef GWChartB As WallAnalysis.RetainingWall, ByRef Slabs As CountryLookup.ProjectModel) As Double

        Dim BOOLvb As Boolean
        Dim angz, ncd, ncdMax As Integer
        Dim U, XM, time_E, dTA, SliceRes, SliceWater, USVI, UARBT As Double
        Dim SLxt As Integer = BinaryResources.GetInt(3)

        ' The slice count is the span divided by the requested width, rounded, then raised to at
        ' least resource int 16. ace is then recomputed so the slices divide the span evenly, and
        ' it is negative when Xis < Xctoe. Example: Xctoe=0, Xis=10, ace=3 gives 3 slices if 3 is
        ' not below the floor, and ace becomes 3.333.
        SLxt = CInt(System.Math.Round(System.Math.Abs(Xis - Xctoe) / ace, 0))
        SLxt = System.Math.Max(SLxt, BinaryResources.GetInt(16))
        ace = (Xis - Xctoe) / SLxt

        Dim Xt(SLxt) As Double
        Xt(0) = Xctoe
        Xt(SLxt) = Xis
        ' Fills the interior nodes at the even spacing; the two ends were set exactly above.
        For angz = 1 To SLxt - 1
            Xt(angz) = Xt(0) + ace * angz
        Next
        ' Every x of both surface polylines is merged into Xt so slice ends fall on surface
        ' breakpoints. Xt is passed ByRef and can be replaced, so SLxt is re-read afterwards and
        ' all arrays below are sized from the final node count.
        InsertXSurfacePointsInArray(Xt, ELta.LeftSurface)
        InsertXSurfacePointsInArray(Xt, ELta.RightSurface)
        SLxt = Xt.GetUpperBound(0)

        ' Node arrays hold SLxt+1 entries, one per node; the arrays on the next line hold SLxt
        ' entries, one per slice between node k and k+1.
        Dim YS(SLxt), Ys12(SLxt), Skinfriction(SLxt), JF(SLxt), Rvh(SLxt), WF(SLxt), WA(SLxt), LoadA(SLxt) As Double
        Dim ELForce(SLxt) As EarthPressure.SoilLayer2
        Dim sliceLength(SLxt - 1), EY(SLxt - 1), deltaXY(SLxt - 1), deltaXA(SLxt - 1), N(SLxt - 1), tt(SLxt - 1),
            FWT(SLxt - 1), ELR(SLxt - 1), EH(SLxt - 1), iRX(SLxt - 1), SJ(SLxt - 1), LoadS(SLxt - 1), CJ(SLxt - 1), deltaXT(SLxt - 1) As Double
        Dim Evh(SLxt) As Double
        Dim KA As Double = BinaryResources.GetDouble(86)
        Dim BOL(SLxt) As Boolean
        ' KA divides every node's cohesion to form Skinfriction, so ProjectInfo.w must not be
        ' zero.
        KA = BinaryResources.GetDouble(9) / GWLayer.ProjectInfo.w

        ' The end node is evaluated first because AngleB needs its surface elevation. AngleB is
        ' the inclination from (Xis, surface) to (Xctoe, XPoint) and is passed to every SoilAt_XYZ
        ' call below.
        YS(SLxt) = SurfaceCalculations.Y_Surface(C, Xis, ELta, GWChartB, Slabs, False)
        Xt(SLxt) = Xis
        Dim AngleB As Double = System.Math.Atan((XPoint - YS(SLxt)) / (Xctoe - Xt(SLxt)))

        ' At the end node, soil is sampled at the surface elevation offset by resource constant 16
        ' rather than exactly on the surface.
        ELForce(SLxt) = UnitConversions.SoilAt_XYZ(C, Xt(SLxt), YS(SLxt) - BinaryResources.GetDouble(16), ELta, AllDesigns, GWChartB, SoilList, accIndex, False,
                                     GWLayer, GWIsReliable, False, False, Slabs.Slabs, Slabs, AngleB)
        Skinfriction(SLxt) = ELForce(SLxt).Cohesion / KA
        ' The friction angle is scaled by the ratio of resource constants 10 and 90 before it is
        ' used in Tan further down.
        JF(SLxt) = ELForce(SLxt).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        Evh(SLxt) = FlowBoundaryHelpers.Water_EL(C, GeoMatls, Xt(SLxt), XON.RES.x, GWLayer.Walls(0).Stages(C))
        WA(SLxt) = SurfaceCalculations.SVE(Slabs.Slabs, C, Xt(SLxt), YS(SLxt), YS(SLxt), BinaryResources.GetDouble(8), ELta, AllDesigns, GWChartB, False, Sid, SoilList, GWLayer, True, GWIsReliable, accIndex, True, Slabs)
        ' U is the outermost surface x in the direction of travel: the last right-surface point
        ' when heading right, the first left-surface point when heading left. Water lookups clamp
        ' x to U so they never go past that surface end.
        If Xis >= Xctoe Then
            U = ELta.RightSurface(ELta.RightSurface.GetUpperBound(0)).X
            Rvh(SLxt) = FlowBoundaryHelpers.Water_UatXYZ(C, GeoMatls, GWChartB, ELta, ELtas, System.Math.Min(Xt(SLxt), U), YS(SLxt), BinaryResources.GetDouble(8), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs)
        Else
            U = ELta.LeftSurface(0).X
            Rvh(SLxt) = FlowBoundaryHelpers.Water_UatXYZ(C, GeoMatls, GWChartB, ELta, ELtas, System.Math.Max(Xt(SLxt), U), YS(SLxt), BinaryResources.GetDouble(8), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs)
        End If

        ' A node whose SoilType equals resource int 16 and that has a rock strength model is
        ' flagged in BOL and BOOLvb. Its JF and Skinfriction are recomputed from WA minus Rvh, the
        ' total stress less the pore pressure.
        If ELForce(SLxt).SoilType = BinaryResources.GetInt(16) Then
            If ELForce(SLxt).RockStrengthModel > 0 Then
                BOOLvb = True
                BOL(SLxt) = True

                RockShearModels.ShearStrength.SetFrictionAndCohesion(ELForce(SLxt), WA(SLxt) - Rvh(SLxt), accIndex.Cases(0).F_Su, JF(SLxt), Skinfriction(SLxt))
            End If
        End If

        ' Ys12 is the ground surface elevation at each node, as distinct from YS on the trial
        ' line. At the end node the two coincide. WF is the water pressure at the surface, floored
        ' at resource constant 8.
        Ys12(SLxt) = SurfaceCalculations.Y_Surface(C, Xt(SLxt), ELta, GWChartB, Slabs, False)
        If Xis >= Xctoe Then
            WF(SLxt) = System.Math.Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_UatXYZ(C, GeoMatls, GWChartB, ELta, ELtas, System.Math.Min(U, Xt(SLxt)), Ys12(SLxt), BinaryResources.GetDouble(8), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs))
        Else
            WF(SLxt) = System.Math.Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_UatXYZ(C, GeoMatls, GWChartB, ELta, ELtas, System.Math.Max(U, Xt(SLxt)), Ys12(SLxt), BinaryResources.GetDouble(8), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs))
        End If

        '-----------------
        YS(0) = XPoint
        ' The start node lies at (Xctoe, XPoint) on the trial line, not on the ground. That is why
        ' WA(0) below passes Evh(0) as its second elevation, whereas the end node passes YS twice.
        Xt(0) = Xctoe

        ELForce(0) = UnitConversions.SoilAt_XYZ(C, Xt(0), YS(0), ELta, AllDesigns, GWChartB, SoilList, accIndex, False,
                                     GWLayer, GWIsReliable, False, False, Slabs.Slabs, Slabs, AngleB)
        Skinfriction(0) = ELForce(0).Cohesion / KA
        JF(0) = ELForce(0).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        Evh(0) = FlowBoundaryHelpers.Water_EL(C, GeoMatls, Xt(0), XON.RES.x, GWLayer.Walls(0).Stages(C))
        WA(0) = SurfaceCalculations.SVE(Slabs.Slabs, C, Xt(0), YS(0), Evh(0), BinaryResources.GetDouble(8), ELta, AllDesigns, GWChartB, False, Sid, SoilList, GWLayer, True, GWIsReliable, accIndex, True, Slabs)
        Rvh(0) = FlowBoundaryHelpers.Water_UatXYZ(C, GeoMatls, GWChartB, ELta, ELtas, Xt(0), YS(0), BinaryResources.GetDouble(8), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs)

        ' XM is the trial-line slope used to interpolate interior node elevations. Example:
        ' YS(0)=2, YS(end)=8 over x 0..10 puts the node at x=5 at elevation 5.
        XM = (YS(SLxt) - YS(0)) / (Xt(SLxt) - Xt(0))

        Ys12(0) = SurfaceCalculations.Y_Surface(C, Xt(0), ELta, GWChartB, Slabs, False)
        WF(0) = System.Math.Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_UatXYZ(C, GeoMatls, GWChartB, ELta, ELtas, Xt(0), Ys12(0), BinaryResources.GetDouble(8), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs))
        ' FWT is filled per node inside the loop, so FWT(k) holds the value at node k, the left
        ' end of slice k.
        FWT(0) = FlowBoundaryHelpers.Water_LineF(C, GeoMatls, GWChartB, ELta, Xt(0), YS(0), Xt(0), Ys12(0), BinaryResources.GetDouble(9), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs, ELtas)

        If ELForce(0).SoilType = BinaryResources.GetInt(16) Then
            If ELForce(0).RockStrengthModel > 0 Then
                BOOLvb = True
                BOL(0) = True
                RockShearModels.ShearStrength.SetFrictionAndCohesion(ELForce(0), WA(0) - Rvh(0), accIndex.Cases(0).F_Su, JF(0), Skinfriction(0))
            End If
        End If

        '----------------------------------------------
        For angz = 1 To SLxt - 1
            YS(angz) = YS(0) + (Xt(angz) - Xt(0)) * XM
            Evh(angz) = FlowBoundaryHelpers.Water_EL(C, GeoMatls, Xt(angz), XON.RES.x, GWLayer.Walls(0).Stages(C))

            ELForce(angz) = UnitConversions.SoilAt_XYZ(C, Xt(angz), YS(angz), ELta, AllDesigns, GWChartB, SoilList, accIndex, False,
                                     GWLayer, GWIsReliable, False, False, Slabs.Slabs, Slabs, AngleB)
            Skinfriction(angz) = ELForce(angz).Cohesion / KA
            JF(angz) = ELForce(angz).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            WA(angz) = SurfaceCalculations.SVE(Slabs.Slabs, C, Xt(angz), YS(angz), Evh(angz), BinaryResources.GetDouble(8), ELta, AllDesigns, GWChartB, False, Sid, SoilList, GWLayer, True, GWIsReliable, accIndex, True, Slabs)

            If Xis >= Xctoe Then
                Rvh(angz) = FlowBoundaryHelpers.Water_UatXYZ(C, GeoMatls, GWChartB, ELta, ELtas, System.Math.Min(Xt(angz), U), YS(angz), BinaryResources.GetDouble(8), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs)
            Else
                Rvh(angz) = FlowBoundaryHelpers.Water_UatXYZ(C, GeoMatls, GWChartB, ELta, ELtas, System.Math.Max(Xt(angz), U), YS(angz), BinaryResources.GetDouble(8), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs)
            End If

            Ys12(angz) = SurfaceCalculations.Y_Surface(C, Xt(angz), ELta, GWChartB, Slabs, False)
            If Xis >= Xctoe Then
                ' Interior nodes take surface water pressure from Water_U, whereas the two end
                ' nodes use Water_UatXYZ.
                WF(angz) = System.Math.Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_U(C, GeoMatls, System.Math.Min(Xt(angz), U), Ys12(angz), XON.RES.x, GWLayer.ProjectInfo, GWLayer))
            Else
                WF(angz) = System.Math.Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_U(C, GeoMatls, System.Math.Max(Xt(angz), U), Ys12(angz), XON.RES.x, GWLayer.ProjectInfo, GWLayer))
            End If
            If ELForce(angz).SoilType = BinaryResources.GetInt(16) Then
                If ELForce(angz).RockStrengthModel > 0 Then
                    BOOLvb = True
                    BOL(angz) = True
                    RockShearModels.ShearStrength.SetFrictionAndCohesion(ELForce(angz), WA(angz) - Rvh(angz), accIndex.Cases(0).F_Su, JF(angz), Skinfriction(angz))
                End If

            End If

            ' sliceLength is the slice length along the trial line, and EY is its length along the
            ' surface.
            sliceLength(angz - 1) = System.Math.Sqrt(System.Math.Pow(Xt(angz) - Xt(angz - 1), BinaryResources.GetDouble(11)) + System.Math.Pow(YS(angz) - YS(angz - 1), BinaryResources.GetDouble(11)))
            EY(angz - 1) = System.Math.Sqrt(System.Math.Pow(Xt(angz) - Xt(angz - 1), BinaryResources.GetDouble(11)) + System.Math.Pow(Ys12(angz) - Ys12(angz - 1), BinaryResources.GetDouble(11)))
            ' dTA is signed, so deltaXY and deltaXA keep the true slope sign for either travel
            ' direction until deltaXY is made absolute later.
            dTA = Xt(angz) - Xt(angz - 1)
            deltaXY(angz - 1) = System.Math.Atan((YS(angz) - YS(angz - 1)) / dTA)
            deltaXA(angz - 1) = System.Math.Atan((Ys12(angz) - Ys12(angz - 1)) / dTA)
            If Xis >= Xctoe Then
                FWT(angz) = FlowBoundaryHelpers.Water_LineF(C, GeoMatls, GWChartB, ELta, System.Math.Min(Xt(angz), U), YS(angz), System.Math.Min(Xt(angz), U), Ys12(angz), BinaryResources.GetDouble(9), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs, ELtas)
            Else
                FWT(angz) = FlowBoundaryHelpers.Water_LineF(C, GeoMatls, GWChartB, ELta, System.Math.Max(Xt(angz), U), YS(angz), System.Math.Max(Xt(angz), U), Ys12(angz), BinaryResources.GetDouble(9), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs, ELtas)
            End If
            ' ELR(k) stores the right-node value of slice k, while FWT(k) keeps the left-node
            ' value. ELR − FWT in SliceWater is therefore the change across the slice.
            ELR(angz - 1) = FWT(angz)

            ' EH is the surface water force over EY, and iRX is the base water force over
            ' sliceLength. Both come from the sum of end-node pressures scaled by resource
            ' constant 11. SJ is the vertical load over the horizontal width, less the water term;
            ' deltaXT and CJ are slice strengths from both nodes.
            EH(angz - 1) = (WF(angz) + WF(angz - 1)) * EY(angz - 1) / BinaryResources.GetDouble(11)
            iRX(angz - 1) = (Rvh(angz) + Rvh(angz - 1)) * sliceLength(angz - 1) / BinaryResources.GetDouble(11)
            SJ(angz - 1) = (WA(angz) + WA(angz - 1) - BinaryResources.GetDouble(8) * WF(angz) - BinaryResources.GetDouble(8) * WF(angz - 1)) * System.Math.Abs(Xt(angz) - Xt(angz - 1)) / BinaryResources.GetDouble(11)
            deltaXT(angz - 1) = (JF(angz) + JF(angz - 1)) / BinaryResources.GetDouble(11)
            CJ(angz - 1) = (Skinfriction(angz) + Skinfriction(angz - 1)) / BinaryResources.GetDouble(11)
        Next

        ' The last slice is finished outside the loop because its right node was sampled before
        ' the loop. Its geometry, forces and strengths use the same formulas as the loop body.
        angz = SLxt
        sliceLength(angz - 1) = System.Math.Sqrt(System.Math.Pow(Xt(angz) - Xt(angz - 1), BinaryResources.GetDouble(11)) + System.Math.Pow(YS(angz) - YS(angz - 1), BinaryResources.GetDouble(11)))
        EY(angz - 1) = System.Math.Sqrt(System.Math.Pow(Xt(angz) - Xt(angz - 1), BinaryResources.GetDouble(11)) + System.Math.Pow(Ys12(angz) - Ys12(angz - 1), BinaryResources.GetDouble(11)))
        If Xis >= Xctoe Then
            ' FWT(SLxt−1) is recomputed from node SLxt−1. ELR for the last slice is then set to
            ' resource constant 8 instead of an end-node value.
            FWT(angz - 1) = FlowBoundaryHelpers.Water_LineF(C, GeoMatls, GWChartB, ELta, System.Math.Min(Xt(angz - 1), U), YS(angz - 1), System.Math.Min(Xt(angz - 1), U), Ys12(angz - 1), BinaryResources.GetDouble(9), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs, ELtas)
        Else
            FWT(angz - 1) = FlowBoundaryHelpers.Water_LineF(C, GeoMatls, GWChartB, ELta, System.Math.Max(Xt(angz - 1), U), YS(angz - 1), System.Math.Max(Xt(angz - 1), U), Ys12(angz - 1), BinaryResources.GetDouble(9), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs, ELtas)
        End If

        ELR(angz - 1) = BinaryResources.GetDouble(8)
        If Xis >= Xctoe Then
            ' Rvh and Evh at the end node are recomputed with the same clamp to U, so the last
            ' slice's iRX uses these values.
            Rvh(angz) = FlowBoundaryHelpers.Water_UatXYZ(C, GeoMatls, GWChartB, ELta, ELtas, System.Math.Min(Xt(angz), U), YS(angz), BinaryResources.GetDouble(8), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs)
        Else
            Rvh(angz) = FlowBoundaryHelpers.Water_UatXYZ(C, GeoMatls, GWChartB, ELta, ELtas, System.Math.Max(Xt(angz), U), YS(angz), BinaryResources.GetDouble(8), Sid, GWLayer.ProjectInfo, GWLayer, XON, Slabs)
        End If

        Evh(angz) = FlowBoundaryHelpers.Water_EL(C, GeoMatls, Xt(angz), XON.RES.x, GWLayer.Walls(0).Stages(C))

        EH(angz - 1) = (WF(angz) + WF(angz - 1)) * EY(angz - 1) / BinaryResources.GetDouble(11)
        iRX(angz - 1) = (Rvh(angz) + Rvh(angz - 1)) * sliceLength(angz - 1) / BinaryResources.GetDouble(11)
        dTA = Xt(angz) - Xt(angz - 1)
        deltaXY(angz - 1) = System.Math.Atan((YS(angz) - YS(angz - 1)) / dTA)
        deltaXA(angz - 1) = System.Math.Atan((Ys12(angz) - Ys12(angz - 1)) / dTA)
        SJ(angz - 1) = (WA(angz) + WA(angz - 1) - BinaryResources.GetDouble(8) * WF(angz) - BinaryResources.GetDouble(8) * WF(angz - 1)) * System.Math.Abs(Xt(angz) - Xt(angz - 1)) / BinaryResources.GetDouble(11)
        deltaXT(angz - 1) = (JF(angz) + JF(angz - 1)) / BinaryResources.GetDouble(11)
        CJ(angz - 1) = (Skinfriction(angz) + Skinfriction(angz - 1)) / BinaryResources.GetDouble(11)

        ' Base angles become magnitudes so the Cos/Sin terms work the same for leftward and
        ' rightward lines. deltaXA keeps its sign, and together with yWT1 that sign sets the
        ' direction of the surface water term.
        For angz = 0 To SLxt - 1
            deltaXY(angz) = System.Math.Abs(deltaXY(angz))
        Next

        ' ndu is reset here and counts only slices solved below, whichever branch runs.
        ndu = 0
        Dim TOLE As Double = BinaryResources.GetDouble(9)
        Dim ncc As Double = BinaryResources.GetDouble(8)
        ' Without rock nodes every slice is solved directly. Otherwise, slices whose left node has
        ' BOL set get the strength iteration, and all others use the direct formula.
        If Not BOOLvb Then
            For angz = 0 To SLxt - 1
                ' N solves the slice's vertical balance with base shear N·tan(deltaXT) + CJ·sliceLength.
                ' With a level base (deltaXY = 0), N equals time_E.
                time_E = LoadA(angz) + LoadS(angz) + SJ(angz) - iRX(angz) * System.Math.Cos(deltaXY(angz)) +
                    EH(angz) * System.Math.Abs(System.Math.Cos(deltaXA(angz))) - TOLE * CJ(angz) *
                    sliceLength(angz) * System.Math.Sin(deltaXY(angz))
                ' The denominator is Cos(base) + Tan(friction)·Sin(base); for a level base it is
                ' 1.
                N(angz) = time_E / (System.Math.Cos(deltaXY(angz)) + System.Math.Tan(deltaXT(angz)) * System.Math.Sin(deltaXY(angz)))
                If N(angz) > BinaryResources.GetDouble(8) Then
                    ndu = ndu + 1
                End If
                ' tt is the available base shear. SliceRes is the horizontal force left after
                ' resistance plus water effects. It is clipped at resource constant 8, so no slice
                ' adds less than that constant to ncc.
                tt(angz) = N(angz) * System.Math.Tan(deltaXT(angz)) + CJ(angz) * sliceLength(angz)
                SliceRes = N(angz) * System.Math.Sin(deltaXY(angz)) - tt(angz) * System.Math.Cos(deltaXY(angz))
                SliceWater = ELR(angz) + iRX(angz) * System.Math.Sin(deltaXY(angz)) - FWT(angz) - EH(angz) * System.Math.Sin(deltaXA(angz)) * yWT1
                SliceRes = SliceRes + SliceWater
                SliceRes = System.Math.Max(SliceRes, BinaryResources.GetDouble(8))
                ncc = ncc + SliceRes
            Next

        Else

            ' BOL is indexed by node, so a slice is iterated only when its left node is rock; a
            ' slice with rock only at its right node uses the averaged strength.
            For angz = 0 To SLxt - 1
                If BOL(angz) Then

                    time_E = LoadA(angz) + LoadS(angz) + SJ(angz) - iRX(angz) * System.Math.Cos(deltaXY(angz)) +
                        EH(angz) * System.Math.Abs(System.Math.Cos(deltaXA(angz))) - TOLE * CJ(angz) *
                        sliceLength(angz) * System.Math.Sin(deltaXY(angz))
                    ' This first N uses the node-averaged strength and seeds the first stress
                    ' estimate UARBT for the iteration.
                    N(angz) = time_E / (System.Math.Cos(deltaXY(angz)) + System.Math.Tan(deltaXT(angz)) * System.Math.Sin(deltaXY(angz)))

                    ' Rock strength depends on the normal stress N / sliceLength, and N depends on that
                    ' strength, so the two are repeated until N settles. At most ncdMax + 2 passes
                    ' run. The new strength is written into the slice values deltaXT and CJ, not
                    ' the node values.
                    ncdMax = BinaryResources.GetInt(21)
                    ncd = 0
                    Do
                        USVI = N(angz)
                        UARBT = N(angz) / sliceLength(angz)
                        RockShearModels.ShearStrength.SetFrictionAndCohesion(ELForce(angz), UARBT, accIndex.Cases(0).F_Su, deltaXT(angz), CJ(angz))

                        time_E = LoadA(angz) + LoadS(angz) + SJ(angz) - iRX(angz) * System.Math.Cos(deltaXY(angz)) +
                             EH(angz) * System.Math.Abs(System.Math.Cos(deltaXA(angz))) - TOLE * CJ(angz) *
                             sliceLength(angz) * System.Math.Sin(deltaXY(angz))
                        N(angz) = time_E / (System.Math.Cos(deltaXY(angz)) + System.Math.Tan(deltaXT(angz)) * System.Math.Sin(deltaXY(angz)))
                        ' Both exits jump past the recompute below, so an iterated slice keeps the
                        ' N from its final strength. The pass limit is checked before convergence,
                        ' which is tested as a relative tolerance of resource constant 69 times
                        ' the previous N.
                        If ncd > ncdMax Then GoTo d24
                        If GeometryHelpers.VAL_IsWithinTolerance(N(angz), USVI, System.Math.Abs(BinaryResources.GetDouble(69) * USVI)) Then GoTo d24
                        ncd = ncd + 1
                    Loop

                End If
                ' This is reached only by slices without rock at the left node, and solves N as in
                ' the non-rock branch.
                time_E = LoadA(angz) + LoadS(angz) + SJ(angz) - iRX(angz) * System.Math.Cos(deltaXY(angz)) +
                    EH(angz) * System.Math.Abs(System.Math.Cos(deltaXA(angz))) - TOLE * CJ(angz) *
                    sliceLength(angz) * System.Math.Sin(deltaXY(angz))
                N(angz) = time_E / (System.Math.Cos(deltaXY(angz)) + System.Math.Tan(deltaXT(angz)) * System.Math.Sin(deltaXY(angz)))
d24:
                If N(angz) > BinaryResources.GetDouble(8) Then

                    ndu = ndu + 1
                End If
                tt(angz) = N(angz) * System.Math.Tan(deltaXT(angz)) + CJ(angz) * sliceLength(angz)
                SliceRes = N(angz) * System.Math.Sin(deltaXY(angz)) - tt(angz) * System.Math.Cos(deltaXY(angz))
                SliceWater = ELR(angz) + iRX(angz) * System.Math.Sin(deltaXY(angz)) - FWT(angz) - EH(angz) * System.Math.Sin(deltaXA(angz)) * yWT1
                SliceRes = SliceRes + SliceWater
                SliceRes = System.Math.Max(SliceRes, BinaryResources.GetDouble(8))
                ncc = ncc + SliceRes

            Next

        End If
        ' The total is returned even when individual slices were clipped.
        Rx_Active = ncc
    End Function

    ''' <summary>
    ''' Does nothing when either array is Nothing. Otherwise each surface point's x is handed to
    ''' InsertXpointInArray with the ByRef array, so the caller's reference can change length.
    ''' </summary>
    Public Sub InsertXSurfacePointsInArray(ByRef GenralFemPoint As Double(), ByRef AY() As GraphDrawing2.DataPoint)

        If GenralFemPoint Is Nothing Then Exit Sub
        If AY Is Nothing Then Exit Sub

        For i As Integer = 0 To AY.GetUpperBound(0)
            GeometryHelpers.InsertXpointInArray(GenralFemPoint, AY(i).X)
        Next

    End Sub

    ''' <summary>
    ''' Nu = −1 writes the active springs; any other value writes the passive ones. DF, DF1 and EH
    ''' must have at least NodeCount()+1 entries. DF and DF1 are overwritten for each node where EH
    ''' increases and keep their incoming values elsewhere.
    ''' </summary>
    Public Sub ActiveWedgePressureDeltaForceAdjust(ByRef StressLayer As Integer, ByRef XON As WallAnalysis.WallSolver,
                                          ByRef Nu As Integer, ByRef DF() As Double, ByRef DF1() As Double,
                                       ByRef RankineKa() As Double, ByRef RankineKa1() As Double, ByRef t() As Double, ByRef EH() As Double)

        Dim i As Integer
        Dim DelT, DeltaEL, DeltaP As Double
        If Nu = -1 Then 'ACTIVE
            ' Node 0 receives the incoming DF(0) and DF1(0) unchanged, because no increment exists
            ' above it.
            XON.ActiveSpringsA(0).n(StressLayer) = DF(0)
            XON.ActiveSpringsB(0).n(StressLayer) = DF1(0)
            For i = 1 To XON.NodeCount()
                ' DelT is the rise in EH from node i−1 to node i, floored at resource constant 8,
                ' so decreases in EH leave the node's incoming values in place.
                DelT = Math.Max(EH(i) - EH(i - 1), BinaryResources.GetDouble(8))
                If DelT > BinaryResources.GetDouble(8) Then
                    DeltaEL = XON.RES.EL(i - 1) - XON.RES.EL(i)
                    ' DF(i) is back-solved from the force increment, resource constant 11 and the
                    ' elevation step, less the previous node's DF1. It is floored at resource
                    ' constant 8.
                    DF(i) = Math.Max(DelT * BinaryResources.GetDouble(11) / DeltaEL - DF1(i - 1), BinaryResources.GetDouble(8))
                    ' When sides A and B share a soil index at this node, side B takes the same
                    ' value. Otherwise DF is converted through side A's RankineKa and cohesion
                    ' into a pressure DeltaP, then re-expressed with side B's RankineKa1 and
                    ' cohesion, and floored.
                    If XON.ActiveSpringsA(i).SoilIndex(StressLayer) = XON.ActiveSpringsB(i).SoilIndex(StressLayer) Then

                        DF1(i) = DF(i)
                    Else
                        DeltaP = (DF(i) + BinaryResources.GetDouble(11) * XON.ActiveSpringsA(i).c(StressLayer) * System.Math.Sqrt(RankineKa(i))) / RankineKa(i)
                        DF1(i) = Math.Max(RankineKa1(i) * DeltaP - BinaryResources.GetDouble(11) * XON.ActiveSpringsB(i).c(StressLayer) * System.Math.Sqrt(RankineKa1(i)), BinaryResources.GetDouble(8))

                    End If

                End If
                ' Values are written for every node, including nodes where DelT did not rise,
                ' which get the DF and DF1 entries as passed in.
                XON.ActiveSpringsA(i).n(StressLayer) = DF(i)
                XON.ActiveSpringsB(i).n(StressLayer) = DF1(i)
            Next
        Else 'PASSIVE
            ' The passive branch repeats the active logic step for step, but reads and writes
            ' PassiveSpringsA and PassiveSpringsB.
            XON.PassiveSpringsA(0).n(StressLayer) = DF(0)
            XON.PassiveSpringsB(0).n(StressLayer) = DF1(0)
            For i = 1 To XON.NodeCount()
                DelT = Math.Max(EH(i) - EH(i - 1), BinaryResources.GetDouble(8))
                If DelT > BinaryResources.GetDouble(8) Then
                    DeltaEL = XON.RES.EL(i - 1) - XON.RES.EL(i)
                    DF(i) = Math.Max(DelT * BinaryResources.GetDouble(11) / DeltaEL - DF1(i - 1), BinaryResources.GetDouble(8))
                    If XON.PassiveSpringsA(i).SoilIndex(StressLayer) = XON.PassiveSpringsB(i).SoilIndex(StressLayer) Then
                        DF1(i) = DF(i)
                    Else
                        ' The same soil-change conversion is applied as on the active side, using
                        ' the passive springs' cohesion for sides A and B.
                        DeltaP = (DF(i) + BinaryResources.GetDouble(11) * XON.PassiveSpringsA(i).c(StressLayer) * System.Math.Sqrt(RankineKa(i))) / RankineKa(i)
                        DF1(i) = Math.Max(RankineKa1(i) * DeltaP - BinaryResources.GetDouble(11) * XON.PassiveSpringsB(i).c(StressLayer) * System.Math.Sqrt(RankineKa1(i)), BinaryResources.GetDouble(8))

                    End If

                End If

                ' As on the active side, every node from 1 to NodeCount() gets a value, whether or
                ' not EH rose there.
                XON.PassiveSpringsA(i).n(StressLayer) = DF(i)
                XON.PassiveSpringsB(i).n(StressLayer) = DF1(i)
            Next

        End If

    End Sub

End Module
