' Turns a pile-cap footing into inputs for a slab-pile group model, then checks each pile
' structurally at every stage. The first two routines fill caller-owned arrays with one
' interaction factor per stage for each pile: lateral factors along the X and Y axes, chosen by
' the footing's lateral group mode, and axial and bearing factors. The Pass… routines load the cap
' slab of a model object for one stage. They add point loads, area pressures, line loads, wall
' loads, earthquake accelerations, and at-rest soil point loads or springs. After the group is
' solved, each pile's mobilized axial force is split into compression and tension.
' CalculatePileCapsAndChecksAllStages feeds that force into per-stage structural capacity checks
' and critical-load selection.
Partial Module MOD_PileSettlementAnalysis


#Region "CLASSES"


    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' The caller must size PRED, PRED_XX and PRED_YY to at least F.Piles.Count, since they are
        ''' only indexed here and never ReDim'd. Each series holds nStages + 1 values, stage 0
        ''' through nStages.
        ''' </summary>
        Public Sub CalculatePXPYlateralInteractionFactors(ByRef F As FootingModule.Footing, ByRef PRED_XX() As LoadAnalysis.LoadSeries, ByRef PRED_YY() As LoadAnalysis.LoadSeries, ByRef PRED() As LoadAnalysis.LoadSeries, _
                                                              ByRef nStages As Integer, ByRef RATIO_D As Double, ByRef RED_SIDE As Double, ByRef RED_FRONT As Double, ByRef RED_BACK As Double, ByRef DS As SummaryTableBuilder.DesignSection)
            ' The undirected lateral factor is built for every pile first, because mode 0 below
            ' resolves it onto the load direction.
            For i = 0 To F.Piles.Count - 1
                PRED(i) = New LoadAnalysis.LoadSeries
                PRED(i).Pred = GenerateLateralInteractionListForPilesAllStages(F, nStages, i, RATIO_D, RED_SIDE, RED_FRONT, RED_BACK, DS.ProjectInfo)

            Next
            ' Modes: -1 gives no reduction; 0 gives axis factors replaced by the load-direction
            ' share; 2 gives raw axis factors at 0 and π/2; 1 gives fixed factors per pile from
            ' PyGroup. Any other mode leaves PRED_XX and PRED_YY as the caller passed them.
            Select Case F.LateralGroupMode
                Case -1
                    For i = 0 To F.Piles.Count - 1
                        PRED_XX(i) = New LoadAnalysis.LoadSeries
                        PRED_YY(i) = New LoadAnalysis.LoadSeries
                        PRED_XX(i).Pred = ReturnListOfValues(nStages, 1.0)
                        PRED_YY(i).Pred = ReturnListOfValues(nStages, 1.0)
                    Next
                Case 0
                    For i = 0 To F.Piles.Count - 1
                        PRED_XX(i) = New LoadAnalysis.LoadSeries
                        PRED_YY(i) = New LoadAnalysis.LoadSeries
                        PRED_XX(i).Pred = GenerateLateralInteractionListForPilesAllStagesSpecifiedAngle(F, nStages, i, RATIO_D, RED_SIDE, RED_FRONT, RED_BACK, DS.ProjectInfo, 0)
                        PRED_YY(i).Pred = GenerateLateralInteractionListForPilesAllStagesSpecifiedAngle(F, nStages, i, RATIO_D, RED_SIDE, RED_FRONT, RED_BACK, DS.ProjectInfo, Math.PI / 2)
                    Next

                    ' This overwrites the axis factors just computed, for stages with a nonzero
                    ' horizontal load. Stages with no horizontal load keep the values from the 0
                    ' and π/2 calls.
                    AdjustPileCapXXYYinteractionForTrueAngle(F, PRED, PRED_XX, PRED_YY)
                Case 2
                    For i = 0 To F.Piles.Count - 1
                        PRED_XX(i) = New LoadAnalysis.LoadSeries
                        PRED_YY(i) = New LoadAnalysis.LoadSeries
                        PRED_XX(i).Pred = GenerateLateralInteractionListForPilesAllStagesSpecifiedAngle(F, nStages, i, RATIO_D, RED_SIDE, RED_FRONT, RED_BACK, DS.ProjectInfo, 0)
                        PRED_YY(i).Pred = GenerateLateralInteractionListForPilesAllStagesSpecifiedAngle(F, nStages, i, RATIO_D, RED_SIDE, RED_FRONT, RED_BACK, DS.ProjectInfo, Math.PI / 2)
                    Next

                Case 1
                    For i = 0 To F.Piles.Count - 1
                        PRED_XX(i) = New LoadAnalysis.LoadSeries
                        PRED_YY(i) = New LoadAnalysis.LoadSeries
                        ' Each constant is repeated for every stage, so the factor does not change
                        ' as the stage changes.
                        PRED_XX(i).Pred = ReturnListOfValues(nStages, F.Piles(i).PyGroup.FirstFactor)
                        PRED_YY(i).Pred = ReturnListOfValues(nStages, F.Piles(i).PyGroup.SecondFactor)
                    Next
                Case Else
            End Select
        End Sub
        ''' <summary>
        ''' Both arrays are ReDim'd here to one slot per pile, so the caller's references are
        ''' replaced rather than filled.
        ''' </summary>
        Public Sub CalculatePZaxialInteractiorFactors(ByRef F As FootingModule.Footing, ByRef PredAxl() As LoadAnalysis.LoadSeries, ByRef PredAxlBearing() As LoadAnalysis.LoadSeries, ByRef nStages As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Soils As List(Of EarthPressure.SoilLayer2))
            ReDim PredAxl(F.Piles.Count - 1)
            ReDim PredAxlBearing(F.Piles.Count - 1)
            For i = 0 To F.Piles.Count - 1
                PredAxl(i) = New LoadAnalysis.LoadSeries
                PredAxl(i).Pred = GenerateAxialInteractionListForFootingPilesAllStages(F, nStages, DS.ProjectInfo, i, DS, Soils)
                PredAxlBearing(i) = New LoadAnalysis.LoadSeries
                PredAxlBearing(i).Pred = GenerateBearingInteractionListForFootingPilesAllStages(F, nStages, DS.ProjectInfo, i, DS, Soils)
                ' Only mode 2 flags the series as a Y reduction. Other modes leave IsYreduction at
                ' its default.
                Select Case F.VerticalGroupMode
                    Case 2
                        PredAxl(i).IsYreduction = True
                        PredAxlBearing(i).IsYreduction = True
                End Select
            Next

        End Sub

        Public Sub PassPointLoadsToPileCapGroup(ByRef F As FootingModule.Footing, ByRef iST As Integer, ByRef P As PileSlabAnalysis.SlabPileModel, ByRef FS_LL As Double)
            ' LoadType 0 places the cap resultants at the origin. Type 1 places each load group's
            ' critical loads at the group's position. Type 2 adds the cap resultants and then
            ' every sub-load of every group.
            Select Case F.LoadType
                Case 0
                    ' Only this branch scales by FS_LL; type 2 passes the same resultants
                    ' unfactored.
                    Dim FX = F.ShearX(iST) * FS_LL
                    Dim FY = F.ShearY(iST) * FS_LL
                    ' Axial values are negated throughout, so a positive pressure or axial load
                    ' enters the slab as a negative vertical point load.
                    Dim FZ = -F.Pressures(iST) * FS_LL
                    Dim MX = F.MomentX(iST) * FS_LL
                    Dim MY = F.MomentY(iST) * FS_LL
                    Dim MZ = F.Torsion(iST) * FS_LL
                    P.slab.addSlabPointLoad(FX, FY, FZ, MY, MX, MZ, 0, 0)
                Case 1
                    Dim axialLoad As Double
                    Dim FyyLoad As Double
                    Dim FxxLoad As Double
                    Dim MxxLoad As Double
                    Dim MyyLoad As Double

                    ' Torsion is always passed as zero for load groups in this branch.
                    Dim TorstionLoad = 0.0
                    For i = 0 To F.MyLoads.Count - 1
                        axialLoad = -F.MyLoads(i).ReturnCriticalLoadAxial(iST)
                        FyyLoad = F.MyLoads(i).ReturnCriticalLoadHorizontalyy(iST)
                        FxxLoad = F.MyLoads(i).ReturnCriticalLoadHorizontalxx(iST)
                        MxxLoad = F.MyLoads(i).MomentResults(iST)
                        MyyLoad = F.MyLoads(i).ExtraResultsH(iST)
                        P.slab.addSlabPointLoad(FxxLoad, FyyLoad, axialLoad, MyyLoad, MxxLoad, TorstionLoad, F.MyLoads(i).X, F.MyLoads(i).Y)


                        ' Inside a group, only sub-loads marked as dynamic excitation are added.
                        ' They sit at the group's X,Y and carry their multiplier id.
                        For ip = 0 To F.MyLoads(i).MyLoads.Count - 1 'add line pointloads lifted to footing level
                            If F.MyLoads(i).MyLoads(ip).isDynamicExcitation Then
                                FxxLoad = F.MyLoads(i).MyLoads(ip).FX(iST)
                                FyyLoad = F.MyLoads(i).MyLoads(ip).FY(iST)
                                axialLoad = -F.MyLoads(i).MyLoads(ip).FZ(iST)
                                MxxLoad = F.MyLoads(i).MyLoads(ip).Mx(iST)
                                MyyLoad = F.MyLoads(i).MyLoads(ip).My(iST)
                                P.slab.addSlabPointLoad(FxxLoad, FyyLoad, axialLoad, MxxLoad, MyyLoad, TorstionLoad, F.MyLoads(i).X, F.MyLoads(i).Y, F.MyLoads(i).MyLoads(ip).isDynamicExcitation, F.MyLoads(i).MyLoads(ip).excitationMultiplierId)
                            End If
                        Next
                    Next
                Case 2
                    Dim FX = F.ShearX(iST)
                    Dim FY = F.ShearY(iST)
                    Dim FZ = -F.Pressures(iST)
                    Dim MX = F.MomentX(iST)
                    Dim MY = F.MomentY(iST)
                    Dim MZ = F.Torsion(iST)
                    ' The cap torsion MZ set here stays the torsion argument for every sub-load
                    ' added in the loop below.
                    P.slab.addSlabPointLoad(FX, FY, FZ, MX, MY, MZ, 0, 0)
                    For i = 0 To F.MyLoads.Count - 1
                        For ip = 0 To F.MyLoads(i).MyLoads.Count - 1
                            FX = F.MyLoads(i).MyLoads(ip).FX(iST)
                            FY = F.MyLoads(i).MyLoads(ip).FY(iST)
                            FZ = -F.MyLoads(i).MyLoads(ip).FZ(iST)
                            MX = F.MyLoads(i).MyLoads(ip).Mx(iST)
                            MY = F.MyLoads(i).MyLoads(ip).My(iST)
                            P.slab.addSlabPointLoad(FX, FY, FZ, MX, MY, MZ, F.MyLoads(i).X, F.MyLoads(i).Y, F.MyLoads(i).MyLoads(ip).isDynamicExcitation, F.MyLoads(i).MyLoads(ip).excitationMultiplierId)
                        Next
                    Next
            End Select
        End Sub

        ''' <summary>
        ''' P is late bound, so a missing slab member fails only at run time.
        ''' </summary>
        ''' <summary>
        ''' The footing's area loads of stage iST onto the cap slab of P (a p-y pile group or a
        ''' slab-pile model), as the FE pile group takes them: a full-area load as a pressure on
        ''' the whole cap, another on its perimeter turned by THETA and moved to the footing; then
        ''' the cap weight's excess over a factor of 1 when downward loading is positive.
        ''' </summary>
        Public Sub PassAreaLoadsToPileCapGroup(ByRef F As FootingModule.Footing, ByRef iST As Integer, ByVal P As Object, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByVal POZ_DIRZ As Double)
            ' P is late bound, so the area and line load routines accept either model type as long
            ' as it exposes slab with these members.
            For j = 0 To F.MyAreaLoads.Count - 1
                ' A stage beyond the load's own stage list falls back to its last stage. For
                ' example, iST = 4 with 3 stages uses stage 2.
                Dim iload As Integer = Math.Min(iST, F.MyAreaLoads(j).Stages.Count - 1)
                If F.MyAreaLoads(j).Stages(iload).IsActive Then
                    Dim Load As Double = F.MyAreaLoads(j).ReturnDesignPressure(iload, tempUserCode, POZ_DIRZ)
                    If F.MyAreaLoads(j).IsFullAreaLoad Then
                        P.slab.addSAreaLoad(Load, True)
                    Else
                        Dim AreaPerim As New SurfaceLineModule.SurfaceLine
                        F.MyAreaLoads(j).Surface.Copy(AreaPerim)
                        ' The copied perimeter is rotated about the origin before the translation,
                        ' so the turn applies to the footing-local shape. THETA is in degrees.
                        If F.THETA <> 0 Then GeometryHelpers.Rotate_CoordinatesMult(AreaPerim.Points, 0, 0, GeometryHelpers.ToRadians(F.THETA))
                        GeometryHelpers.Move_Coordinates(AreaPerim.Points, F.CenterX + F.Width, F.CenterY + F.Depth)
                        P.slab.addSAreaLoad(Load, False, AreaPerim)
                    End If
                End If
            Next
            If tempUserCode.Cases(0).F_LP > 1.0 AndAlso POZ_DIRZ = 1 Then
                P.slab.addSAreaLoad(F.returnWeightPressure * (tempUserCode.Cases(0).F_LP - 1.0), True)
            End If
        End Sub

        ''' <summary>
        ''' The footing's line loads of stage iST onto the cap slab of P, their ends taken to global
        ''' coordinates and each force type signed by its direction (the moments by the axis paired
        ''' with them), as the FE pile group takes them.
        ''' </summary>
        Public Sub PassLineLoadsToPileCapGroup(ByRef F As FootingModule.Footing, ByRef iST As Integer, ByVal P As Object, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByVal POS_DIRX As Double, ByVal POS_DIRY As Double, ByVal POS_DIRZ As Double)
            ' Each line load is handled on its own, and its two end points are converted with the
            ' footing's global mapping before they go to the slab.
            For ii = 0 To F.MyLinearLoads.Count - 1
                Dim iload As Integer = Math.Min(iST, F.MyLinearLoads(ii).Stages.Count - 1)
                ' A load with no stages gives iload = -1 and is skipped, as is a load that is
                ' inactive at the chosen stage.
                If iload < 0 OrElse Not F.MyLinearLoads(ii).Stages(iload).IsActive Then Continue For
                Dim lx1 As Double = F.MyLinearLoads(ii).StartX
                Dim lx2 As Double = F.MyLinearLoads(ii).EndX
                Dim ly1 As Double = F.MyLinearLoads(ii).StartY
                Dim ly2 As Double = F.MyLinearLoads(ii).EndY
                F.SetCoordinatesX1Y1toGlobal(lx1, ly1)
                F.SetCoordinatesX1Y1toGlobal(lx2, ly2)
                Dim POS_DIR_FORCE As Double = 1.0
                ' Each moment takes the direction sign of a different axis: MomentY follows Z,
                ' MomentX follows Y and torsion follows X. For example, a MomentX load with
                ' POS_DIRY = -1 is designed with a negative direction factor.
                Select Case F.MyLinearLoads(ii).ForceType
                    Case systematicFEMmodel3D.enumForceType.Vertical, systematicFEMmodel3D.enumForceType.MomentY
                        POS_DIR_FORCE = POS_DIRZ
                    Case systematicFEMmodel3D.enumForceType.LateralY, systematicFEMmodel3D.enumForceType.MomentX
                        POS_DIR_FORCE = POS_DIRY
                    Case systematicFEMmodel3D.enumForceType.LateralX, systematicFEMmodel3D.enumForceType.MomentTorsion
                        POS_DIR_FORCE = POS_DIRX
                End Select
                ' Start and end intensities are factored separately, so a trapezoidal load keeps
                ' its shape after design factors.
                Dim S_Q1 As Double = F.MyLinearLoads(ii).ReturnDesignLoadQ1(iload, tempUserCode, POS_DIR_FORCE)
                Dim S_Q2 As Double = F.MyLinearLoads(ii).ReturnDesignLoadQ2(iload, tempUserCode, POS_DIR_FORCE)
                P.slab.addSlabLoad(F.MyLinearLoads(ii).ForceType, S_Q1, S_Q2, lx1, ly1, lx2, ly2, F.MyLinearLoads(ii).isDynamicExcitation, F.MyLinearLoads(ii).excitationMultiplierId)
            Next
        End Sub

        ''' <summary>
        ''' The line loads the footing's perimeter walls give (with the wave uplift when asked) onto
        ''' the cap slab of P, stage iST.
        ''' </summary>
        Public Sub PassSideWallLoadsToPileCapGroup(ByRef F As FootingModule.Footing, ByRef iST As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByVal P As Object, ByVal OptAddUpliftWave As Boolean)
            ' The wall loads are regenerated on every call, so they follow the footing's current
            ' state for this stage.
            Dim LL As List(Of LinearLoadModule.LinearLoad) = SoilSpringSetup.MseCalculator.GeneratePerimeterWallLineLoadsFootings(F, DS, True, OptAddUpliftWave)
            For ii = 0 To LL.Count - 1
                Dim iload As Integer = Math.Min(iST, LL(ii).Stages.Count - 1)
                If iload < 0 OrElse Not LL(ii).Stages(iload).IsActive Then Continue For
                ' Stage start and end values are passed straight through. No design factor is
                ' applied here, unlike PassLineLoadsToPileCapGroup.
                P.slab.addSlabLoad(LL(ii).ForceType, LL(ii).Stages(iload).StartValue, LL(ii).Stages(iload).EndValue, LL(ii).StartX, LL(ii).StartY, LL(ii).EndX, LL(ii).EndY, LL(ii).isDynamicExcitation, LL(ii).excitationMultiplierId)
            Next
        End Sub

        ''' <summary>
        ''' Setting the flag and the three accelerations on the slab is all this does; the load
        ''' itself is left to the slab model.
        ''' </summary>
        Public Sub PassearthquakeLoadsToPileCapGroup(F As FootingModule.Footing, ByRef P As Object, ax As Double, ay As Double, az As Double)

            P.slab.includeEarthquakeExcitation = True
            P.slab.ax = ax
            P.slab.ay = ay
            P.slab.az = az
        End Sub


        Public Sub PassSideWallSoilPointLoadsPileCapGroup(ByRef F As FootingModule.Footing, ByRef iST1 As Integer, ByRef P As Object)
            Dim PLIST As New List(Of SlabPointLoad)

            ' The stage index is clamped to the footing's last stage, so later analysis stages
            ' reuse the final footing state.
            Dim IST = Math.Min(iST1, F.IsActive.GetUpperBound(0))

            PLIST = MOD_DeepCalculator.DeepCalculatorSimple.GenerateSoilSlabSpringAtRestPointLoadFooting(IST, F)
            ' A null or empty result leaves the slab's point-load list untouched.
            If PLIST Is Nothing Then Return
            If PLIST.Count = 0 Then Return

            P.slab.slabpointloadS.AddRange(PLIST)
        End Sub
        ''' <summary>
        ''' Stage clamping and empty-result handling match the point-load routine above.
        ''' </summary>
        Public Sub PassSideWallSoilspringsPileCapGroup(ByRef F As FootingModule.Footing, ByRef IST1 As Integer, ByRef SL As List(Of EarthPressure.SoilLayer2), ByRef P As Object, ByRef nST As Integer)

            Dim IST = Math.Min(IST1, F.IsActive.GetUpperBound(0))

            Dim SPLIST1 As New List(Of slabSpring)

            SPLIST1 = SoilSpringSetup.MseCalculator.GenerateSoilSlabSpringForFootingSideWalls(IST, F, SL, nST)
            If SPLIST1 Is Nothing = True Then Return
            If SPLIST1.Count = 0 Then Return

            ' The same springs are appended to both the footing and the slab. Calling this twice
            ' for one model adds them twice to each.
            F.SlabSprings.AddRange(SPLIST1)
            P.slab.Springs.AddRange(SPLIST1)
        End Sub


        ''' <summary>
        ''' Each pile's results are updated in place from the first p-y result at every stress
        ''' point.
        ''' </summary>
        Public Sub PlaceAxialLoadFromMobilizedAxial(ByRef F As FootingModule.Footing)
            For Each PI In F.Piles
                PlaceAxialLoadFromMobilizedAxial(PI.Element.MyRes)
            Next
        End Sub
        ''' <summary>
        ''' The arrays are sized to the stage count while keeping existing entries. Compression
        ''' (Paxial &gt;= 0) goes to Fx and tension to FxTension, the other being zeroed. For
        ''' example, Paxial = -120 gives Fx = 0 and FxTension = -120.
        ''' </summary>
        Public Sub PlaceAxialLoadFromMobilizedAxial(ByRef RES As MOD_HelicalPileResults.HelicalPileResults)
            Dim N = RES.IsActive.GetUpperBound(0)
            ReDim Preserve RES.Fx(N), RES.FxTension(N)
            For i = 0 To N
                If RES.StressPoints(i).PYpileRES(0).Paxial >= 0 Then
                    RES.Fx(i) = RES.StressPoints(i).PYpileRES(0).Paxial
                    RES.FxTension(i) = 0.0
                Else
                    RES.Fx(i) = 0.0
                    RES.FxTension(i) = RES.StressPoints(i).PYpileRES(0).Paxial
                End If
            Next
        End Sub

        ''' <summary>
        ''' The loop is inclusive, so nST = 3 returns four copies of val, one for each stage 0 to 3.
        ''' </summary>
        Public Function ReturnListOfValues(ByRef nST As Integer, ByRef val As Double) As List(Of Double)
            Dim MyList As New List(Of Double)
            For i = 0 To nST
                MyList.Add(val)
            Next
            Return MyList
        End Function

        ''' <summary>
        ''' One factor per stage 0 to nStages, with the pile-to-pile interaction evaluated along the
        ''' direction AngleRAD.
        ''' </summary>
        Public Function GenerateLateralInteractionListForPilesAllStagesSpecifiedAngle(ByRef F As FootingModule.Footing, ByRef nStages As Integer, ByRef iPile As Integer, ByRef RATIO_D As Double, ByRef RED_SIDE As Double, ByRef RED_FRONT As Double, ByRef RED_BACK As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef AngleRAD As Double) As List(Of Double)
            Dim MyList As New List(Of Double)
            For N1 = 0 To nStages
                Dim MY = GenerateLateralInteractionFactorForPilesAtStageSpecifiedAngle(F, N1, iPile, RATIO_D, RED_SIDE, RED_FRONT, RED_BACK, MyI, AngleRAD)
                MyList.Add(MY)
            Next
            Return MyList
        End Function
        Public Function GenerateLateralInteractionFactorForPilesAtStageSpecifiedAngle(ByRef F As FootingModule.Footing, ByRef MyN1 As Integer, ByRef iPile As Integer, ByRef RATIO_D As Double, ByRef RED_SIDE As Double, ByRef RED_FRONT As Double, ByRef RED_BACK As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef AngleRAD As Double) As Double
            Dim N1 = MyN1
            ' A stage past the footing's last active-flag entry uses the last entry. For example,
            ' stage 7 with upper bound 5 reads stage 5.
            N1 = Math.Min(N1, F.IsActive.GetUpperBound(0))
            If F.IsActive(N1) = False Then
                ' An inactive stage returns 1.0, meaning no lateral group reduction.
                Return 1.0
            End If

            Dim PyRed = (New FootingPileAnalysis.PileGroupLoadCalculator).CalculateInteractionEffectBetweenPileAndPileList(F.Piles(iPile).Element.MyPile, F.Piles, iPile, AngleRAD, RATIO_D, RED_SIDE, RED_FRONT, RED_BACK, MyI, CountryLookup.Project3D)

            Return PyRed
        End Function
        ''' <summary>
        ''' Splits each pile's undirected factor into X and Y parts, using the angle of that stage's
        ''' horizontal resultant on the footing.
        ''' </summary>
        Public Sub AdjustPileCapXXYYinteractionForTrueAngle(ByRef F As FootingModule.Footing, ByRef PRred() As LoadAnalysis.LoadSeries, ByRef PRred_XX() As LoadAnalysis.LoadSeries, ByRef PRred_YY() As LoadAnalysis.LoadSeries)
            Dim N = F.IsActive.GetUpperBound(0)
            Dim Theta(N), Vtot(N) As Double

            For i = 0 To N
                If F.IsActive(i) = True Then
                    Dim FXX = F.GetLoadX(i, False)
                    Dim FYY = F.GetLoadY(i, False)

                    ' The resultant magnitude only decides whether the stage is adjusted below.
                    Vtot(i) = Math.Sqrt(FXX ^ 2 + FYY ^ 2)

                    ' With no horizontal load, FXX is set to 1 so the angle is defined, and Vtot
                    ' is zeroed so the stage keeps its axis factors.
                    If FXX = 0 And FYY = 0 Then
                        FXX = 1
                        Vtot(i) = 0
                    End If
                    Theta(i) = FindAnglefromX(FXX, FYY, 0, 0)
                End If
            Next

            If PRred Is Nothing Then Exit Sub

            ' Stages are indexed into Theta and Vtot by position in each pile's factor list.
            For ip = 0 To PRred.GetUpperBound(0)
                For ist = 0 To PRred(ip).Pred.Count - 1
                    If Vtot(ist) > 0 Then

                        ' Assuming the angle is in radians, as Math.Cos takes it, a factor of 0.8
                        ' at 30° gives 0.8 × 0.866 ≈ 0.69 along X and 0.8 × 0.5 = 0.4 along Y.
                        Dim PredXX = PRred(ip).Pred(ist) * Math.Cos(Theta(ist))
                        Dim PredYY = PRred(ip).Pred(ist) * Math.Sin(Theta(ist))


                        ' Magnitudes are floored at 0.1, so a load along Y (θ = 90°) still gives X
                        ' a factor of 0.1 rather than 0.
                        PRred_XX(ip).Pred(ist) = Math.Max(Math.Abs(PredXX), 0.1)
                        PRred_YY(ip).Pred(ist) = Math.Max(Math.Abs(PredYY), 0.1)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' This must run after the group analysis has filled each pile's StressPoints, since the
        ''' mobilized axial force read below comes from PYpileRES(0).
        ''' </summary>
        Public Sub CalculatePileCapsAndChecksAllStages(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseProfiles As Boolean, OptPassCriticalToRES As Boolean)
            Dim PAC As New MOD_PileSettlementAnalysis.PileAnalysisCalculator
            Dim N1 = DS.GetNumberOfStages
            For i = 1 To ModMain.NonHelicalSections.Count
                ' Section types 3 and 4 have their detailed concrete parameters set up for the
                ' current concrete code before any pile is checked.
                If ModMain.NonHelicalSections(i - 1).SectionType = 3 Or ModMain.NonHelicalSections(i - 1).SectionType = 4 Then ModMain.NonHelicalSections(i - 1).ParametrizationConcreteDetailedSection(DS.ConcCodeIndex)
            Next

            For i = 0 To F.Piles.Count - 1
                Dim MyLoads As New Loads.LoadGroup


                ' Helical assumptions are built once per pile, one entry per stage, and indexed by
                ' stage in the checks below.
                Dim helicalAnalSettinglist = PAC.SetPileGroupHelicalAssumptionsListForFTpile(F.Piles(i), F, DS, UseProfiles)
                MyLoads.AddLoad(N1)
                MyLoads.ResizeResults(DS)
                For ist = 0 To N1
                    ' The single load's FZ for each stage is the mobilized axial force. Its sign
                    ' chooses compression, stored in Fx and AxialPrimary, or tension, stored in
                    ' FxTension and AxialSecondary.
                    MyLoads.MyLoads(0).VAL(ist).FZ = F.Piles(i).Element.MyRes.StressPoints(ist).PYpileRES(0).Paxial
                    If MyLoads.MyLoads(0).FZ(ist) >= 0 Then
                        F.Piles(i).Element.MyRes.Fx(ist) = MyLoads.MyLoads(0).FZ(ist)
                        MyLoads.AxialPrimary(ist) = MyLoads.MyLoads(0).FZ(ist)
                    Else
                        ' In the tension branch Fx is zeroed. The compression branch does not
                        ' clear FxTension, so it keeps whatever an earlier pass wrote.
                        F.Piles(i).Element.MyRes.Fx(ist) = 0
                        F.Piles(i).Element.MyRes.FxTension(ist) = MyLoads.MyLoads(0).FZ(ist)
                        MyLoads.AxialSecondary(ist) = MyLoads.MyLoads(0).FZ(ist)
                    End If
                Next
                ' Without the soil code, derived load combinations are built from these axial
                ' values before the capacity checks read them.
                If DS.Stages(0).SoilCode_Use = False Then MyLoads.CalculateAllLoadsAllStages(DS)

                For ist = 0 To N1
                    ' The structural stress check is reset to zero before each stage is evaluated,
                    ' so nothing from a previous run carries into it.
                    F.Piles(i).Element.MyRes.StressCheckSTR(ist) = 0
                    PAC.CalculateStructuralCapacityWithCodesStressPoints(ist, F.Piles(i).Element.MyPile, DS, ModMain.HelicalAnchors, F.Piles(i).Element.MyRes.StressPoints(ist), helicalAnalSettinglist(ist), F.Piles(i).Element.MyRes, MyLoads, False, OptPassCriticalToRES)
                    ' Axial structural capacity is set separately only when the capacity check
                    ' left the tension capacity at zero.
                    If F.Piles(i).Element.MyRes.PallSTRtension(ist) = 0 Then PAC.SetAxialStructuralCapacity(DS, F.Piles(i).Element.MyPile, helicalAnalSettinglist(ist), ist, ModMain.HelicalAnchors, F.Piles(i).Element.MyRes.MyXML(ist), F.Piles(i).Element.MyRes)
                    F.Piles(i).Element.MyRes.DetermineCriticalStructuralCheck(ist)
                Next
                ' With every stage checked, ratios and loads are passed on and the pile's critical
                ' loads and stages are picked from the full set.
                PAC.CalculateRatiosAndPassLoads(MyLoads, F.Piles(i).Element.MyRes.MyXML, DS, True, F.Piles(i).Element.MyPile, F.Piles(i).Element.MyRes, helicalAnalSettinglist, F.Piles(i).Element.myLoadsTrap)
                PAC.SetStressRatios_PYresponseList(DS, F.Piles(i).Element.MyRes, MyLoads)
                F.Piles(i).Element.MyRes.DetermineCriticalLoadsAndStages()

            Next

        End Sub


    End Class


#End Region


End Module
