' Computes passive earth-pressure resistance on one side of a wall shaft in sloping ground.
' Calculate_PassiveP_Slope_Wall_NewtonRapsonOpt runs, for each node below the slope top, a search
' in Calculate_RpassAtElevationNewton for the candidate surface point with the lowest resistance,
' and collects those results in Pt_arr. It then builds a cumulative resistance profile from
' SVE-based pressures under a flattened ground surface. Finally it hands Pt_arr and that profile
' to a wedge-optimisation adjustment or to a net-method adjustment with scaling and optional
' smoothing. The per-node search scans a row of candidate points, widens the row if the minimum
' sits at its far end, and then narrows a bracket by halving until the relative improvement drops
' below the tolerance.
Partial Friend Module SoilSpringSetup

    ''' <summary>
    ''' Parameter i picks the side. At or below the resource index it uses wLeft.LeftSurface,
    ''' ActiveSpringsA/B, el_first and WaterPressureO. Otherwise it uses wLeft.RightSurface,
    ''' PassiveSpringsA/B, el_last and WaterPressureP. Results go into cProf through the adjustment
    ''' routines called at the end, so cProf must already hold its nodes, elevations and springs.
    ''' </summary>
    Public Sub Calculate_PassiveP_Slope_Wall_NewtonRapsonOpt(ByVal iSubSoil As Integer, ByVal i As Integer, ByRef cProf As WallAnalysis.WallSolver,
                                                               ByRef Options As FlowBoundaryHelpers.AnalysisOptions,
                                                               ByRef wLeft As StageListHelpers.StageSettings, ByRef wRight As StageListHelpers.StageSettings,
                                                               ByRef conds As BoringHelpers.Boring,
                                                               ByVal bWater As Boolean, ByRef WP() As Double, ByRef NumWaterPoints As Integer,
                                                               ByRef nuN As List(Of EarthPressure.SoilLayer2),
                                                               ByRef Pwp As SoilCodeDefaults.SoilCodeSet,
                                                               ByRef designSection As SummaryTableBuilder.DesignSection, ByRef GammaWater_Loc As Boolean,
                                                               ByRef ConstantBool_UsePwithPercent As Boolean,
                                                               ByRef retWall As WallAnalysis.RetainingWall, ByRef LoadList As CountryLookup.ProjectModel)

        ' ************************************************************
        ' PURPOSE: Calculate passive pressures on the wall shaft in a slope
        '          by the Coulomb theory applied to a slope based on Terzaghi's graphical method
        ' ************************************************************
        Dim iUb As Integer
        Dim topofthewall As Double
        Dim ELEVMAX As Double
        Dim dForce As Double
        Dim Rp As Double
        Dim ElPtr As Double

        Dim Rpassive_level_ground As Double
        Dim RpassiveAtSlope As Double
        Dim RpassAtGroundSurf As Double
        Dim RpassAtZero As Double
        Dim X_Pos As Double

        Dim rq As Double
        ' rq is passed as Tolerance to every per-node search, so it sets the relative-improvement
        ' threshold at which each search stops refining.
        rq = BinaryResources.GetDouble(454)

        Dim NodesCount As Double = cProf.NodeCount()

        ' These arrays are indexed directly by node number, and the loops below write up to index
        ' cProf.NodeCount(), so the bound must reach that index.
        Dim El_arr(CInt(NodesCount) + BinaryResources.GetInt(0) - 1) As Double
        Dim Pt_arr(CInt(NodesCount) + BinaryResources.GetInt(0) - 1) As Double

        Dim el_last As Double, el_first As Double

        ' Fills el_first and el_last by reference. The left-side SVE calls use el_first, while the
        ' right-side SVE calls and both PassiveP_LevelGround calls use el_last.
        Call wLeft.GetLeftRightWaterElev(el_first, el_last, cProf.RES.x)

        Dim UT_ElAtTopSlope As Double
        ' One node object is reused for every search. Its X is fixed once per side below, and its
        ' Y is overwritten for each node in the loop.
        Dim TopOfSlope As New NodeTools.Node(CBool(BinaryResources.GetInt(1)))

        ' On the left side the slope top is the last point of LeftSurface and its X is
        ' cProf.RES.x. On the right side both coordinates come from the first point of
        ' RightSurface.
        If i <= BinaryResources.GetInt(1) Then
            UT_ElAtTopSlope = wLeft.LeftSurface(wLeft.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
            TopOfSlope.X = cProf.RES.x
        Else
            UT_ElAtTopSlope = wLeft.RightSurface(BinaryResources.GetInt(1)).Y
            TopOfSlope.X = wLeft.RightSurface(BinaryResources.GetInt(1)).X
        End If

        ' iUb is the node found at the slope-top elevation. Math.Max keeps it from falling below
        ' the resource lower bound when Find_iAtEL returns a smaller index.
        iUb = WallDesign.Find_iAtEL(cProf, UT_ElAtTopSlope)
        iUb = Math.Max(iUb, BinaryResources.GetInt(1))

        ' Nodes up to iUb get no wedge search, so Pt_arr holds the resource default there. That
        ' keeps the whole array defined for the adjustment calls.
        For ElPtr = BinaryResources.GetDouble(8) To iUb Step BinaryResources.GetDouble(9)
            Pt_arr(ElPtr) = BinaryResources.GetDouble(8)
        Next

        ' Each search writes its critical candidate point into PassPT through the ByRef result
        ' argument. El_arr keeps only that point's X.
        Dim PassPT(cProf.NodeCount() + BinaryResources.GetInt(0) - 1) As GraphDrawing2.DataPoint

        If i <= BinaryResources.GetInt(1) Then

            For ElPtr = iUb + BinaryResources.GetInt(0) To cProf.NodeCount() Step BinaryResources.GetDouble(9)

                TopOfSlope.Y = cProf.RES.EL(ElPtr)

                ' When springs A and B at this node report different SoilIndex values, the
                ' evaluation elevation is shifted by a fixed resource offset. Otherwise the node
                ' elevation is used unchanged.
                If cProf.ActiveSpringsA(ElPtr).SoilIndex(iSubSoil) <> cProf.ActiveSpringsB(ElPtr).SoilIndex(iSubSoil) Then
                    TopOfSlope.Y += BinaryResources.GetDouble(455)
                End If

                ' The smaller of the two springs' e values is passed as phi, so the search at each
                ' node uses the lower of the two.
                Pt_arr(ElPtr) = Calculate_RpassAtElevationNewton(iSubSoil, cProf, Options, TopOfSlope, UT_ElAtTopSlope, i, wLeft, wRight, conds, nuN, Pwp, designSection, ConstantBool_UsePwithPercent, Math.Min(cProf.ActiveSpringsA(ElPtr).e(iSubSoil), cProf.ActiveSpringsB(ElPtr).e(iSubSoil)), rq, PassPT(ElPtr), retWall, LoadList)

                El_arr(ElPtr) = PassPT(ElPtr).X

            Next

        Else

            ' This is the same per-node search as the left branch, but it compares and draws e
            ' from the passive springs instead of the active ones.
            For ElPtr = iUb + BinaryResources.GetInt(0) To cProf.NodeCount() Step BinaryResources.GetDouble(9)

                TopOfSlope.Y = cProf.RES.EL(ElPtr)

                If cProf.PassiveSpringsA(ElPtr).SoilIndex(iSubSoil) <> cProf.PassiveSpringsB(ElPtr).SoilIndex(iSubSoil) Then
                    TopOfSlope.Y += BinaryResources.GetDouble(455)
                End If

                Pt_arr(ElPtr) = Calculate_RpassAtElevationNewton(iSubSoil, cProf, Options, TopOfSlope, UT_ElAtTopSlope, i, wLeft, wRight, conds, nuN, Pwp, designSection, ConstantBool_UsePwithPercent, Math.Min(cProf.PassiveSpringsA(ElPtr).e(iSubSoil), cProf.PassiveSpringsB(ElPtr).e(iSubSoil)), rq, PassPT(ElPtr), retWall, LoadList)

                El_arr(ElPtr) = PassPT(ElPtr).X

            Next

        End If

        ' Runs after the per-node searches and before the force total below, so
        ' SoilForceOnWallSide sees whatever Resist_Kp leaves in cProf.
        Resist_Kp(iSubSoil, cProf, i)

        ' QpA and QpB hold pressures under a surface clipped at the wall top, while LeftKp and
        ' RightKp hold pressures under a surface raised to ELEVMAX. Nodes that fail a loop's
        ' elevation test keep the default zero. wAnalysisOverride starts empty and only gets the
        ' flat surface built below.
        Dim CumulDeltaForce(cProf.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
        Dim QpA(cProf.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
        Dim QpB(cProf.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
        Dim LeftKp(cProf.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
        Dim RightKp(cProf.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
        Dim wAnalysisOverride As New StageListHelpers.StageSettings()
        Dim ASL(cProf.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
        Dim LeftKp_Coeff(cProf.NodeCount() + BinaryResources.GetInt(0) - 1) As Double

        ' This total is taken before any adjustment. The final check compares it with the last
        ' value of CumulDeltaForce to decide whether pressures are limited.
        Dim PassThrust_indx As Double = SlopeStability.SoilForceOnWallSide(cProf, iSubSoil, BinaryResources.GetInt(1), cProf.NodeCount(), CBool(BinaryResources.GetInt(0)), i, CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8))

        If i <= BinaryResources.GetInt(1) Then

            ' topofthewall is the last left-surface point's Y. ELEVMAX is the highest Y among the
            ' scanned surface points, and it is never below topofthewall.
            topofthewall = wLeft.LeftSurface(wLeft.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
            ELEVMAX = topofthewall
            For ElPtr = BinaryResources.GetDouble(9) To wLeft.LeftSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetDouble(9)
                ELEVMAX = Math.Max(ELEVMAX, wLeft.LeftSurface(ElPtr).Y)
            Next

            ' Only when WallTopActive lies below the surface top does PassiveP_LevelGround run. It
            ' also fills RpassAtGroundSurf and RpassAtZero by reference for ReturnKP_LevelGround.
            ' Otherwise all three values stay zero and the addition after the cumulative sum is
            ' skipped.
            If wLeft.WallTopActive < topofthewall Then
                Rpassive_level_ground = PassiveP_LevelGround(iSubSoil, wLeft.LeftSurface(wLeft.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X, topofthewall, wLeft.WallTopActive, BinaryResources.GetDouble(1), designSection, RpassAtGroundSurf, RpassAtZero, retWall, el_last, conds, nuN, Pwp, ConstantBool_UsePwithPercent, wLeft, LoadList)
            End If

            ' Replaces the sloping ground with a horizontal surface at topofthewall. Its two
            ' written points span from the first to the last left-surface X, so SVE sees level
            ' ground at that height.
            wAnalysisOverride.LeftSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {}
            wAnalysisOverride.LeftSurface(BinaryResources.GetInt(1)).X = wLeft.LeftSurface(BinaryResources.GetInt(1)).X
            wAnalysisOverride.LeftSurface(BinaryResources.GetInt(1)).Y = topofthewall
            wAnalysisOverride.LeftSurface(BinaryResources.GetInt(0)).X = wLeft.LeftSurface(wLeft.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X
            wAnalysisOverride.LeftSurface(BinaryResources.GetInt(0)).Y = topofthewall

            For ElPtr = BinaryResources.GetDouble(8) To cProf.NodeCount() Step BinaryResources.GetDouble(9)

                ' Only nodes at or below topofthewall get pressures. Each coefficient is formed
                ' from the sine of the spring's e. The pressure is Rp times that coefficient plus
                ' a c term scaled by the coefficient's square root.
                If cProf.RES.EL(ElPtr) <= topofthewall Then

                    ASL(ElPtr) = (BinaryResources.GetDouble(9) + Math.Sin(cProf.ActiveSpringsA(ElPtr).e(iSubSoil))) / (BinaryResources.GetDouble(9) - Math.Sin(cProf.ActiveSpringsA(ElPtr).e(iSubSoil)))
                    ' A single Rp per node serves both springs. Only the coefficient and c term
                    ' differ between QpA and QpB.
                    Rp = SurfaceCalculations.SVE(LoadList.Slabs, iSubSoil, cProf.RES.x, cProf.RES.EL(ElPtr), el_first, cProf.WaterPressureO(ElPtr, iSubSoil), wAnalysisOverride, conds, retWall, CBool(BinaryResources.GetInt(0)), NumWaterPoints, nuN, designSection, CBool(BinaryResources.GetInt(0)), ConstantBool_UsePwithPercent, Pwp, CBool(BinaryResources.GetInt(0)), LoadList)
                    QpA(ElPtr) = Rp * ASL(ElPtr) + BinaryResources.GetDouble(11) * cProf.ActiveSpringsA(ElPtr).c(iSubSoil) * Math.Sqrt(ASL(ElPtr))

                    LeftKp_Coeff(ElPtr) = (BinaryResources.GetDouble(9) + Math.Sin(cProf.ActiveSpringsB(ElPtr).e(iSubSoil))) / (BinaryResources.GetDouble(9) - Math.Sin(cProf.ActiveSpringsB(ElPtr).e(iSubSoil)))

                    QpB(ElPtr) = Rp * LeftKp_Coeff(ElPtr) + BinaryResources.GetDouble(11) * cProf.ActiveSpringsB(ElPtr).c(iSubSoil) * Math.Sqrt(LeftKp_Coeff(ElPtr))

                End If

            Next

            ' This test is always true, because ELEVMAX starts at topofthewall and only grows
            ' through Math.Max. The second pass therefore always runs with the surface raised to
            ' ELEVMAX.
            If ELEVMAX >= topofthewall Then

                wAnalysisOverride.LeftSurface(BinaryResources.GetInt(1)).X = wLeft.LeftSurface(BinaryResources.GetInt(1)).X
                wAnalysisOverride.LeftSurface(BinaryResources.GetInt(1)).Y = ELEVMAX
                wAnalysisOverride.LeftSurface(BinaryResources.GetInt(0)).X = wLeft.LeftSurface(wLeft.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                wAnalysisOverride.LeftSurface(BinaryResources.GetInt(0)).Y = ELEVMAX

                For ElPtr = BinaryResources.GetDouble(8) To cProf.NodeCount() Step BinaryResources.GetDouble(9)

                    If cProf.RES.EL(ElPtr) <= ELEVMAX Then

                        ' Here the coefficients come from ReturnKP_LevelGround using the values
                        ' PassiveP_LevelGround stored, rather than from the sine formula.
                        ' LeftKp_Coeff is overwritten, so its earlier B-spring value is lost.
                        ASL(ElPtr) = ReturnKP_LevelGround(cProf.ActiveSpringsA(ElPtr).e(iSubSoil), retWall, wLeft, RpassAtGroundSurf, RpassAtZero)

                        Rp = SurfaceCalculations.SVE(LoadList.Slabs, iSubSoil, cProf.RES.x, cProf.RES.EL(ElPtr), el_first, cProf.WaterPressureO(ElPtr, iSubSoil), wAnalysisOverride, conds, retWall, CBool(BinaryResources.GetInt(0)), NumWaterPoints, nuN, designSection, CBool(BinaryResources.GetInt(0)), ConstantBool_UsePwithPercent, Pwp, CBool(BinaryResources.GetInt(0)), LoadList)

                        LeftKp(ElPtr) = Rp * ASL(ElPtr) + BinaryResources.GetDouble(11) * cProf.ActiveSpringsA(ElPtr).c(iSubSoil) * Math.Sqrt(ASL(ElPtr))

                        LeftKp_Coeff(ElPtr) = ReturnKP_LevelGround(cProf.ActiveSpringsB(ElPtr).e(iSubSoil), retWall, wLeft, RpassAtGroundSurf, RpassAtZero)

                        RightKp(ElPtr) = Rp * LeftKp_Coeff(ElPtr) + BinaryResources.GetDouble(11) * cProf.ActiveSpringsB(ElPtr).c(iSubSoil) * Math.Sqrt(LeftKp_Coeff(ElPtr))

                    End If

                Next

            End If

            ' Cumulative soil resistance along the wall
            CumulDeltaForce(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)

            ' On the left side the running sum starts from the first node. Each increment takes
            ' the elevation drop to the next node times a combination of the upper node's B
            ' pressure and the lower node's A pressure.
            For ElPtr = BinaryResources.GetDouble(9) To cProf.NodeCount() Step BinaryResources.GetDouble(9)
                dForce = (cProf.RES.EL(ElPtr - BinaryResources.GetDouble(9)) - cProf.RES.EL(ElPtr)) * (QpB(ElPtr - BinaryResources.GetDouble(9)) + QpA(ElPtr)) / BinaryResources.GetDouble(11)
                CumulDeltaForce(ElPtr) = CumulDeltaForce(ElPtr - BinaryResources.GetDouble(9)) + dForce
            Next

            ' A positive level-ground resistance is added as a constant to every node from
            ' cProf.RES.bb(iSubSoil) down. Nodes above that index keep the plain running sum.
            If Rpassive_level_ground > BinaryResources.GetDouble(8) Then
                For ElPtr = cProf.RES.bb(iSubSoil) To cProf.NodeCount() Step BinaryResources.GetDouble(9)
                    CumulDeltaForce(ElPtr) += Rpassive_level_ground
                Next
            End If

        Else

            topofthewall = wLeft.RightSurface(BinaryResources.GetInt(1)).Y
            ELEVMAX = topofthewall
            For ElPtr = BinaryResources.GetDouble(9) To wLeft.RightSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetDouble(9)
                ELEVMAX = Math.Max(ELEVMAX, wLeft.RightSurface(ElPtr).Y)
            Next

            ' Mirrors the left-side test using the first right-surface point, whose Y is
            ' topofthewall here.
            If wLeft.WallTopActive < wLeft.RightSurface(BinaryResources.GetInt(1)).Y Then
                RpassiveAtSlope = PassiveP_LevelGround(iSubSoil, wLeft.RightSurface(BinaryResources.GetInt(1)).X, wLeft.RightSurface(BinaryResources.GetInt(1)).Y, wLeft.WallTopActive, BinaryResources.GetDouble(1), designSection, RpassAtGroundSurf, RpassAtZero, retWall, el_last, conds, nuN, Pwp, ConstantBool_UsePwithPercent, wLeft, LoadList)
            End If

            wAnalysisOverride.RightSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {}
            wAnalysisOverride.RightSurface(BinaryResources.GetInt(1)).X = wLeft.RightSurface(BinaryResources.GetInt(1)).X
            wAnalysisOverride.RightSurface(BinaryResources.GetInt(1)).Y = topofthewall
            wAnalysisOverride.RightSurface(BinaryResources.GetInt(0)).X = wLeft.RightSurface(wLeft.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X
            wAnalysisOverride.RightSurface(BinaryResources.GetInt(0)).Y = topofthewall

            ' On the right side SVE is evaluated at the first right-surface X rather than
            ' cProf.RES.x.
            X_Pos = wLeft.RightSurface(BinaryResources.GetInt(1)).X

            For ElPtr = BinaryResources.GetDouble(8) To cProf.NodeCount() Step BinaryResources.GetDouble(9)

                If cProf.RES.EL(ElPtr) <= topofthewall Then

                    ASL(ElPtr) = (BinaryResources.GetDouble(9) + Math.Sin(cProf.PassiveSpringsA(ElPtr).e(iSubSoil))) / (BinaryResources.GetDouble(9) - Math.Sin(cProf.PassiveSpringsA(ElPtr).e(iSubSoil)))
                    Rp = SurfaceCalculations.SVE(LoadList.Slabs, iSubSoil, X_Pos, cProf.RES.EL(ElPtr), el_last, cProf.WaterPressureP(ElPtr, iSubSoil), wAnalysisOverride, conds, retWall, CBool(BinaryResources.GetInt(0)), NumWaterPoints, nuN, designSection, CBool(BinaryResources.GetInt(0)), ConstantBool_UsePwithPercent, Pwp, CBool(BinaryResources.GetInt(0)), LoadList)
                    QpA(ElPtr) = Rp * ASL(ElPtr) + BinaryResources.GetDouble(11) * cProf.PassiveSpringsA(ElPtr).c(iSubSoil) * Math.Sqrt(ASL(ElPtr))

                    LeftKp_Coeff(ElPtr) = (BinaryResources.GetDouble(9) + Math.Sin(cProf.PassiveSpringsB(ElPtr).e(iSubSoil))) / (BinaryResources.GetDouble(9) - Math.Sin(cProf.PassiveSpringsB(ElPtr).e(iSubSoil)))

                    QpB(ElPtr) = Rp * LeftKp_Coeff(ElPtr) + BinaryResources.GetDouble(11) * cProf.PassiveSpringsB(ElPtr).c(iSubSoil) * Math.Sqrt(LeftKp_Coeff(ElPtr))

                End If

            Next

            If ELEVMAX >= topofthewall Then

                wAnalysisOverride.RightSurface(BinaryResources.GetInt(1)).X = wLeft.RightSurface(BinaryResources.GetInt(1)).X
                wAnalysisOverride.RightSurface(BinaryResources.GetInt(1)).Y = ELEVMAX
                wAnalysisOverride.RightSurface(BinaryResources.GetInt(0)).X = wLeft.RightSurface(wLeft.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                wAnalysisOverride.RightSurface(BinaryResources.GetInt(0)).Y = ELEVMAX

                For ElPtr = BinaryResources.GetDouble(8) To cProf.NodeCount() Step BinaryResources.GetDouble(9)

                    If cProf.RES.EL(ElPtr) <= ELEVMAX Then

                        ASL(ElPtr) = ReturnKP_LevelGround(cProf.PassiveSpringsA(ElPtr).e(iSubSoil), retWall, wLeft, RpassAtGroundSurf, RpassAtZero)

                        Rp = SurfaceCalculations.SVE(LoadList.Slabs, iSubSoil, X_Pos, cProf.RES.EL(ElPtr), el_last, cProf.WaterPressureP(ElPtr, iSubSoil), wAnalysisOverride, conds, retWall, CBool(BinaryResources.GetInt(0)), NumWaterPoints, nuN, designSection, CBool(BinaryResources.GetInt(0)), ConstantBool_UsePwithPercent, Pwp, CBool(BinaryResources.GetInt(0)), LoadList)

                        LeftKp(ElPtr) = Rp * ASL(ElPtr) + BinaryResources.GetDouble(11) * cProf.PassiveSpringsA(ElPtr).c(iSubSoil) * Math.Sqrt(ASL(ElPtr))

                        LeftKp_Coeff(ElPtr) = ReturnKP_LevelGround(cProf.PassiveSpringsB(ElPtr).e(iSubSoil), retWall, wLeft, RpassAtGroundSurf, RpassAtZero)

                        RightKp(ElPtr) = Rp * LeftKp_Coeff(ElPtr) + BinaryResources.GetDouble(11) * cProf.PassiveSpringsB(ElPtr).c(iSubSoil) * Math.Sqrt(LeftKp_Coeff(ElPtr))

                    End If

                Next

            End If

            ' Cumulative soil resistance along the wall
            CumulDeltaForce(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)

            ' Unlike the left side, the sum starts one step below the node at topofthewall, with
            ' Math.Max as the lower bound. Nodes between the first and that start stay at zero,
            ' and the first step adds onto that.
            For ElPtr = Math.Max(WallDesign.Find_iAtEL(cProf, topofthewall), BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) To cProf.NodeCount() Step BinaryResources.GetDouble(9)
                dForce = (cProf.RES.EL(ElPtr - BinaryResources.GetDouble(9)) - cProf.RES.EL(ElPtr)) * (QpB(ElPtr - BinaryResources.GetDouble(9)) + QpA(ElPtr)) / BinaryResources.GetDouble(11)
                CumulDeltaForce(ElPtr) = CumulDeltaForce(ElPtr - BinaryResources.GetDouble(9)) + dForce
            Next

            If RpassiveAtSlope > BinaryResources.GetDouble(8) Then
                For ElPtr = cProf.RES.bb(iSubSoil) To cProf.NodeCount() Step BinaryResources.GetDouble(9)
                    CumulDeltaForce(ElPtr) += RpassiveAtSlope
                Next
            End If

        End If

        ' With wedge optimisation the adjustment gets iUb, the per-node results and their X
        ' positions. Otherwise the net method runs, followed by total-force scaling and optional
        ' smoothing.
        If wLeft.WedgeSettingsData.UseWedgeOptimization Then

            PassiveP_Slope_AdjustSoilPressures(iSubSoil, cProf, iUb, i, Pt_arr, CumulDeltaForce, wLeft, El_arr, retWall, LoadList)

        Else

            PassiveP_Slope_AdjustSoilPressuresNetMethod(iSubSoil, cProf, i, Pt_arr, CumulDeltaForce)

            Dim SoilForceArr(cProf.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
            Set_SoilForceArray(SoilForceArr, cProf, i, iSubSoil)

            ' If the current soil force at the last node exceeds the wedge result there after
            ' rounding, pressures are scaled down. For example, a soil force of 120 against a
            ' Pt_arr value of 90 gives ForceRatio 0.75.
            If Math.Round(SoilForceArr(cProf.NodeCount()), BinaryResources.GetInt(2)) > Math.Round(Pt_arr(cProf.NodeCount()), BinaryResources.GetInt(2)) Then
                Dim ForceRatio As Double = Pt_arr(cProf.NodeCount()) / SoilForceArr(cProf.NodeCount())
                Multiply_PassPressures(cProf, i, iSubSoil, ForceRatio)
            End If

            ' The four smoothing passes run only on the net-method path, in this fixed order, each
            ' working on what the previous one left in cProf.
            If wLeft.WedgeSettingsData.q Then
                PassiveP_Slope_Wedge_SmoothSpikes(iSubSoil, i, BinaryResources.GetDouble(43), cProf, Pt_arr)
                PassiveP_NoiseAdaptiveSmoothing(iSubSoil, i, cProf)
                PassiveP_AdaptiveLayerSmoothing(iSubSoil, i, cProf)
                PassiveP_BottomUpNoiseFitting(cProf, iSubSoil, i)
            End If

        End If

        ' Pressures are limited with the ELEVMAX-surface values only when the pre-adjustment
        ' thrust equals the final cumulative resistance after rounding. CumulDeltaForce is read
        ' after the adjustment routines have had access to it.
        If Math.Round(PassThrust_indx, BinaryResources.GetInt(15)) = Math.Round(CumulDeltaForce(cProf.NodeCount()), BinaryResources.GetInt(15)) Then
            PassiveP_Slope_LimitPressures(iSubSoil, cProf, i, LeftKp, RightKp)
        End If

    End Sub



    ''' <summary>
    ''' Returns the lowest resistance found among candidate surface points for one evaluation
    ''' elevation, and writes the matching point into result. It returns zero when the coarse scan
    ''' has no converged candidate, or when a refinement step gives zero resistance. The value is
    ''' returned as Object.
    ''' </summary>
    Public Function Calculate_RpassAtElevationNewton(ByRef iSoil As Integer, ByRef cProf As WallAnalysis.WallSolver, ByRef Options As FlowBoundaryHelpers.AnalysisOptions,
                                                     ByRef TopOfSlope As NodeTools.Node, ByRef UT_ElAtTopSlope As Double, ByRef i As Integer,
                                                     ByRef wAnalysisOverride As StageListHelpers.StageSettings, ByRef wRight As StageListHelpers.StageSettings,
                                                     ByRef conds As BoringHelpers.Boring, ByRef nuN As List(Of EarthPressure.SoilLayer2),
                                                     ByRef Pwp As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection,
                                                     ByRef ConstantBool_UsePwithPercent As Boolean, ByRef phi As Double, ByRef Tolerance As Double,
                                                     ByRef result As GraphDrawing2.DataPoint,
                                                     ByRef retWall As WallAnalysis.RetainingWall, ByRef LoadList As CountryLookup.ProjectModel) As Object
        '*************************************************************************************************************
        'PURPOSE: Calculate the passive earth pressure at a given station on the slope

        Dim RpassResult As Double
        Dim NumIterations As Integer
        Dim SmartBoolean As Boolean
        Dim Cix As Double

        Dim RpMid As Double
        Dim SearchUp As Double
        Dim SearchDown As Double
        Dim SlopeDx As Double

        ' The same resource factor goes to every RT_PassPT_Dx call, so all candidates get their
        ' offset the same way.
        Dim SF_To_RM As Double = BinaryResources.GetDouble(97)

        ' The search limits come from the wedge settings. For example, MaxSpacing 2 and
        ' MaxSpacingFactor 1 make SearchDown max(1, 2) = 2, which equals SearchUp. It is then
        ' raised by the resource increment and scaled, but never left below SearchUp.
        SearchUp = wAnalysisOverride.WedgeSettingsData.MaxSpacing
        SearchDown = wAnalysisOverride.WedgeSettingsData.MaxSpacingFactor

        ' A zero MaxSpacing would collapse the near limit onto the slope top, so a resource
        ' default replaces it.
        If SearchUp = BinaryResources.GetDouble(8) Then
            SearchUp = BinaryResources.GetDouble(234)
        End If

        SearchDown = Math.Max(SearchDown, SearchUp)

        If SearchDown = SearchUp Then
            SearchDown = SearchUp + BinaryResources.GetDouble(16)
        End If

        SearchDown = Math.Max(SearchUp, BinaryResources.GetDouble(50) * SearchDown)

        Dim CutEl1 As Double
        ' CutEl1 is the height from the evaluation elevation up to the slope top. When they
        ' coincide it is zero, and both limits collapse onto TopOfSlope.X.
        CutEl1 = UT_ElAtTopSlope - TopOfSlope.Y

        Dim Left_ELcutAdjust As Double
        Dim Right_ELcutAdjust As Double

        ' ArrowStepCount stays at -1 until a minimum is found. ArrowStepIterat counts the widening
        ' passes.
        Dim ArrowStepCount As Integer = -1
        Dim ArrowStepIterat As Integer = BinaryResources.GetInt(1)

        Dim MinimaStage As List(Of GraphDrawing2.DataPoint)
        Dim RpFinallist As List(Of Double)
        Dim j As Integer
        Dim MinPp As Double

        Do

            ' Each limit is a horizontal distance: CutEl1 times its factor times the tangent of a
            ' resource angle combined with a fraction of phi.
            Left_ELcutAdjust = CutEl1 * SearchUp * System.Math.Tan(BinaryResources.GetDouble(231) + phi / BinaryResources.GetDouble(11))
            Right_ELcutAdjust = CutEl1 * SearchDown * System.Math.Tan(BinaryResources.GetDouble(231) + phi / BinaryResources.GetDouble(11))

            ' On the left the candidates lie toward smaller X from the slope top, and on the right
            ' toward larger X.
            If i <= BinaryResources.GetInt(1) Then
                Left_ELcutAdjust = TopOfSlope.X - Left_ELcutAdjust
                Right_ELcutAdjust = TopOfSlope.X - Right_ELcutAdjust
            Else
                Left_ELcutAdjust = TopOfSlope.X + Left_ELcutAdjust
                Right_ELcutAdjust = TopOfSlope.X + Right_ELcutAdjust
            End If

            MinimaStage = New List(Of GraphDrawing2.DataPoint)

            MinimaStage = StageSurfaceAssemblePointList(wAnalysisOverride, retWall, Left_ELcutAdjust, Right_ELcutAdjust, i, i, LoadList)

            RpFinallist = New List(Of Double)

            ' Both branches add one entry per candidate, so RpFinallist indexes always match
            ' MinimaStage. A result counts only when Rx_Pass_PT reports more iterations than the
            ' resource threshold. Any other candidate gets the resource sentinel, and SmartBoolean
            ' is set from a resource flag when a candidate converges.
            For j = BinaryResources.GetInt(1) To MinimaStage.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                SlopeDx = RT_PassPT_Dx(UT_ElAtTopSlope, TopOfSlope, MinimaStage(j), SF_To_RM)

                RpMid = Rx_Pass_PT(iSoil, cProf, Options, i, TopOfSlope.Y, TopOfSlope.X, MinimaStage(j), wAnalysisOverride, wRight, conds, BinaryResources.GetDouble(8), SlopeDx, BinaryResources.GetDouble(8), NumIterations, nuN, Pwp, designSection, ConstantBool_UsePwithPercent, retWall, LoadList)

                If NumIterations > BinaryResources.GetInt(0) Then
                    RpFinallist.Add(RpMid)
                    SmartBoolean = CBool(BinaryResources.GetInt(0))
                Else
                    RpFinallist.Add(BinaryResources.GetDouble(3))
                End If

            Next

            ' MinPp starts at a resource ceiling. Only non-negative results below it can become
            ' the minimum, and their index is kept in ArrowStepCount.
            MinPp = BinaryResources.GetDouble(232)

            If SmartBoolean = True Then

                For j = BinaryResources.GetInt(1) To MinimaStage.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    If RpFinallist(j) >= BinaryResources.GetDouble(8) AndAlso RpFinallist(j) < MinPp Then
                        ArrowStepCount = j
                        MinPp = RpFinallist(j)
                    End If

                Next

            End If

            ' If no candidate converged, this returns RpassResult, which is still zero here, and
            ' result is left untouched.
            If SmartBoolean = False Then Return RpassResult

            ' The scan ends unless the minimum is the last candidate. In that case SearchDown
            ' grows by a resource factor, SmartBoolean is reset, and the row is rebuilt farther
            ' out, up to a resource-defined number of passes.
            If ArrowStepCount <> MinimaStage.Count - BinaryResources.GetInt(0) Then Exit Do

            ' The minimum lies at the end of the search range: widen the search
            SearchDown = SearchDown * BinaryResources.GetDouble(83)

            ArrowStepIterat = ArrowStepIterat + BinaryResources.GetInt(0)
            SmartBoolean = CBool(BinaryResources.GetInt(1))

            If ArrowStepIterat = BinaryResources.GetInt(2) Then Exit Do

        Loop

        Dim Kp_min_I As Integer
        Dim Kp_min_J As Integer

        Dim LowerCombination As GraphDrawing2.DataPoint
        Dim HighCombination As GraphDrawing2.DataPoint
        Dim MidPoint As GraphDrawing2.DataPoint
        Dim QuarterLow As GraphDrawing2.DataPoint
        Dim QuarterHigh As GraphDrawing2.DataPoint

        Dim RpLow As Double, RpHigh As Double

        Dim CountIterations As Integer
        Dim MaxIterations As Integer
        Dim MinCounts As Integer

        LowerCombination = Nothing
        HighCombination = Nothing
        MidPoint = Nothing

        ' The first candidate with a positive result seeds Cix. If there is none, Kp_min_J keeps
        ' its default of zero.
        For j = BinaryResources.GetInt(1) To MinimaStage.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            If RpFinallist(j) > BinaryResources.GetDouble(8) Then
                Cix = RpFinallist(j)
                Kp_min_J = j
                Exit For
            End If
        Next

        Kp_min_I = Kp_min_J
        Kp_min_J = Kp_min_I + BinaryResources.GetInt(0)

        ' Scans the later candidates for a lower value, combining the sign test against the
        ' resource base with RpFinallist(j) < Cix. Each match moves Kp_min_I there and copies that
        ' candidate into result.
        For j = Kp_min_J To MinimaStage.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

            If (Not (RpFinallist(j) >= BinaryResources.GetDouble(8))) = CBool(BinaryResources.GetInt(1)) And RpFinallist(j) < Cix Then

                Kp_min_I = j
                Cix = RpFinallist(j)

                result.X = MinimaStage(j).X
                result.Y = MinimaStage(j).Y

            End If

        Next

        ' Pick the neighbour with the lower resistance to bracket the minimum
        If Kp_min_I = 0 Then
            ' At either end of the list only one neighbour exists, so the bracket partner is fixed
            ' rather than chosen by comparison.
            Kp_min_J = BinaryResources.GetInt(0)
        ElseIf Kp_min_I = RpFinallist.Count - BinaryResources.GetInt(0) Then
            Kp_min_J = RpFinallist.Count - BinaryResources.GetInt(3)
        ElseIf RpFinallist(Kp_min_I - BinaryResources.GetInt(0)) < RpFinallist(Kp_min_I + BinaryResources.GetInt(0)) Then
            Kp_min_J = Kp_min_I - BinaryResources.GetInt(0)
        Else
            Kp_min_J = Kp_min_I + BinaryResources.GetInt(0)
        End If

        ' Cix is reset to the bracket's best end, so later improvements are measured from it.
        Cix = RpFinallist(Kp_min_I)

        LowerCombination.X = MinimaStage(Kp_min_I).X
        LowerCombination.Y = MinimaStage(Kp_min_I).Y
        HighCombination.X = MinimaStage(Kp_min_J).X
        HighCombination.Y = MinimaStage(Kp_min_J).Y

        ' MaxIterations caps the refinement. CountIterations starts at -1, so the first pass
        ' counts as zero. No convergence is accepted until more than MinCounts passes have run.
        MaxIterations = BinaryResources.GetInt(54)
        CountIterations = -1
        MinCounts = BinaryResources.GetInt(2)

        ' The midpoint is evaluated once before the loop. Inside the loop only the two quarter
        ' points are new evaluations.
        MidPoint = SplitSurfacePointMiddle(LowerCombination, HighCombination)

        SlopeDx = RT_PassPT_Dx(UT_ElAtTopSlope, TopOfSlope, MidPoint, SF_To_RM)

        RpMid = Rx_Pass_PT(iSoil, cProf, Options, i, TopOfSlope.Y, TopOfSlope.X, MidPoint, wAnalysisOverride, wRight, conds, BinaryResources.GetDouble(8), SlopeDx, BinaryResources.GetDouble(8), NumIterations, nuN, Pwp, designSection, ConstantBool_UsePwithPercent, retWall, LoadList)

        Do

            CountIterations = CountIterations + BinaryResources.GetInt(0)

            ' The quarter points are the midpoints between each bracket end and the current
            ' midpoint, so each pass tests both halves.
            QuarterLow = SplitSurfacePointMiddle(LowerCombination, MidPoint)
            SlopeDx = RT_PassPT_Dx(UT_ElAtTopSlope, TopOfSlope, QuarterLow, SF_To_RM)
            RpLow = Rx_Pass_PT(iSoil, cProf, Options, i, TopOfSlope.Y, TopOfSlope.X, QuarterLow, wAnalysisOverride, wRight, conds, BinaryResources.GetDouble(8), SlopeDx, BinaryResources.GetDouble(8), NumIterations, nuN, Pwp, designSection, ConstantBool_UsePwithPercent, retWall, LoadList)

            QuarterHigh = SplitSurfacePointMiddle(HighCombination, MidPoint)
            SlopeDx = RT_PassPT_Dx(UT_ElAtTopSlope, TopOfSlope, QuarterHigh, SF_To_RM)
            RpHigh = Rx_Pass_PT(iSoil, cProf, Options, i, TopOfSlope.Y, TopOfSlope.X, QuarterHigh, wAnalysisOverride, wRight, conds, BinaryResources.GetDouble(8), SlopeDx, BinaryResources.GetDouble(8), NumIterations, nuN, Pwp, designSection, ConstantBool_UsePwithPercent, retWall, LoadList)

            ' The bracket keeps the half whose quarter point scored lower and so halves on each
            ' pass. The midpoint moves to that quarter point only if it is no worse than RpMid.
            If RpLow < RpHigh Then

                HighCombination.X = MidPoint.X
                HighCombination.Y = MidPoint.Y

                If RpLow <= RpMid Then
                    RpMid = RpLow
                    MidPoint.X = QuarterLow.X
                    MidPoint.Y = QuarterLow.Y
                    result.X = MidPoint.X
                    result.Y = MidPoint.Y
                End If

            Else

                LowerCombination.X = MidPoint.X
                LowerCombination.Y = MidPoint.Y

                If RpHigh <= RpMid Then
                    RpMid = RpHigh
                    MidPoint.X = QuarterHigh.X
                    MidPoint.Y = QuarterHigh.Y
                    result.X = MidPoint.X
                    result.Y = MidPoint.Y
                End If

            End If

            ' NumIterations holds only the count from the last Rx_Pass_PT call of this pass, the
            ' QuarterHigh evaluation.
            If NumIterations > BinaryResources.GetInt(0) Then

                ' A zero resistance at the midpoint ends the search and returns RpassResult, which
                ' is still zero.
                If RpMid = BinaryResources.GetDouble(8) Then
                    Return RpassResult
                End If

                ' Once the midpoint has improved on Cix after more than MinCounts passes, the
                ' relative improvement is checked. For example, Cix 100 and RpMid 99.5 give 0.5 /
                ' 99.5 ≈ 0.005, which returns 99.5 under a Tolerance of 0.01.
                If (Not (RpMid <= Cix)) = CBool(BinaryResources.GetInt(1)) And CountIterations > MinCounts Then

                    Dim dImprove As Double = Cix - RpMid

                    result.X = MidPoint.X
                    result.Y = MidPoint.Y

                    If Math.Abs(dImprove / RpMid) < Tolerance And CountIterations > MinCounts Then
                        RpassResult = RpMid
                        Return RpassResult
                    End If

                    ' Otherwise Cix follows the midpoint, so the next check measures only the
                    ' newest step.
                    Cix = RpMid

                End If

            Else

                ' A non-converged evaluation stops refinement and returns the best value accepted
                ' so far.
                RpassResult = Cix
                Return RpassResult

            End If

        Loop While CountIterations <= MaxIterations

        ' When the iteration cap is reached, the smaller of the last midpoint value and the last
        ' accepted value is returned. For example, RpMid 80 and Cix 82 return 80.
        RpassResult = Math.Min(RpMid, Cix)

        Return RpassResult

    End Function
End Module
