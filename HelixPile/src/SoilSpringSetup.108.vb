Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Works out, for the stage SupportIndex of the wall StageIndex, a design tension for each
        ''' reinforcement layer in StrengthenAnchoring. The method for each layer is chosen from its
        ''' type. Surcharge, line-load and seismic parts are then added, and each layer gets an
        ''' active length from a failure line through the wall toe. Results go into DM.Supports2
        ''' (AuxValue12, AuxValue13, ChildSupports m, o and l, plus AxialForces and FxST when
        ''' ExportMSEResisFactors is set) and into MSEwall, whose soil reaction is rescaled zone by
        ''' zone. MSEbuilder collects the printed calculation text.
        ''' </summary>
        Public Shared Sub DriveMSE_CoherentAndStiffnessMethod(ByRef SupportIndex As Integer,
                                                              ByRef DM As SummaryTableBuilder.DesignSection,
                                                              ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2,
                                                              ByRef MSEwall As WallAnalysis.WallSolver,
                                                              ByRef bd As StageListHelpers.StageSettings,
                                                              ByRef El As FlowBoundaryHelpers.AnalysisOptions,
                                                              ByRef RLine_Surcharges As List(Of SoilReinforcement.Support),
                                                              ByVal BoringData As BoringHelpers.Boring,
                                                              ByRef soils As List(Of EarthPressure.SoilLayer2),
                                                              ByRef Envelope As SoilCodeDefaults.SoilCodeSet,
                                                              ByRef StageIndex As Integer,
                                                              ByVal UseConsoleMode As Boolean,
                                                              ByRef ExportAnchorForces As Boolean,
                                                              ByRef MSEbuilder As FormulaFormatting.FractionBuilder,
                                                              ByRef PositiveZero As Boolean,
                                                              ByRef FmseWedge As Double,
                                                              ByRef WedgeRes As WallAnalysis.RetainingWall,
                                                              ByRef tr As FileUtilities.LogFile,
                                                              ByRef stabilityInfo As CountryLookup.ProjectModel,
                                                              ByRef bFail As Boolean,
                                                              ByRef MSE_SliceRS_active As Double,
                                                              ByRef VrigidID As Integer,
                                                              ByVal ExportMSEResisFactors As Boolean)

            ' These are method-level locals, so they keep their value from one pass of the layer
            ' loop to the next. DtMaxStiff, SigmaStep, Tmax and the neighbour-layer values are
            ' reassigned only on the paths that set them, so a path that skips them sees what an
            ' earlier layer left (zero before the first). Anchoring_Sliced_SectorB0AA0_SvEq_Kh_Kv
            ' is set only in the seismic block and is read only inside a Kav_Eq test.
            Dim MSE_Sliced_Zone, FixLengthMSE, MSE_Sliced_Zone_Min, Anchoring_Sliced_SectorB0AA0_SvEq_Kh_Kv As Double
            ' RTline_EQ_Surcharges and Kav_Eq are assigned together in the seismic block. Later
            ' code tests Kav_Eq before it reads this line, so Kav_Eq acts as the guard for every
            ' use of RTline_EQ_Surcharges.
            Dim RTline_EQ_Surcharges As SectionGeometry.RtLine
            Dim Kav_Eq As Double
            ' These ground-surface arrays are filled by SetGroundSurfaceArray before the layer
            ' loop. They are read only by SetSlicesCustomLimits in the seismic part of the slice
            ' method.
            Dim GsEL_LEFT(), GsEL_right() As Double
            Dim WallToeX, PhiBase As Double
            Dim surchargeLog, eqText As String
            Dim KoAtSupport, SigmaAtSupport, MomentQyLine, MomentRequired, SliceResultantY As Double
            ' MultipleWalls is set inside the layer loop once the wall count exceeds the resource
            ' threshold and is never cleared afterwards. It is then handed to the slice force
            ' routine for that layer and all later ones.
            Dim MultipleWalls As Boolean
            Dim Tmax As Double
            Dim WaterIndexA As Integer
            Dim SigmaStep As Double
            Dim WaterIndexB As Integer
            Dim DtMaxStiff As Double
            Dim lineLoadText As String
            ' The neighbour elevations and their flags are handed to DetermineLineLoadOnMSEreinf.
            ' The flags are set only when the project has enough line loads, and otherwise keep
            ' whatever an earlier layer left.
            Dim PrevLayerZ, NextLayerZ As Double
            Dim HasPrevLayer, HasNextLayer As Boolean
            Dim EqLeverArm As Double

            ' Holds three reinforcement type codes taken from resource entries 19 to 21, and
            ' ReturnSupportList filters the stage's supports by them. The type tests further down
            ' compare against the same resource entries 19 and 20, so the two stay consistent as
            ' long as those entries do.
            Dim ShadedSoilMSEpressures As New List(Of Integer)
            ShadedSoilMSEpressures.Add(BinaryResources.GetInt(19))
            ShadedSoilMSEpressures.Add(BinaryResources.GetInt(20))
            ShadedSoilMSEpressures.Add(BinaryResources.GetInt(21))

            Dim Anchoring As New List(Of Integer)
            ' Drive_Ka runs on the wall solver for this stage and side before any support list is
            ' built. Everything below reads MSEwall results after this call.
            Drive_Ka(SupportIndex, MSEwall, bd.DR_Side)
            ' Anchoring and StrengthenAnchoring come from the same call with only the fifth flag
            ' different. StrengthenAnchoring is the list processed below. Anchoring is used only
            ' for the emptiness test and for the count comparison that decides the single-step
            ' path.
            Anchoring = DM.ReturnSupportList(StageIndex, ShadedSoilMSEpressures, SupportIndex, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, DM.Walls(StageIndex).Stages(SupportIndex).DR_Side)

            ' With no matching support in this stage, nothing is computed and no support field or
            ' wall result is written.
            If Anchoring.Count = 0 Then
            Else

                Dim StrengthenAnchoring As New List(Of Integer)
                StrengthenAnchoring = DM.ReturnSupportList(StageIndex, ShadedSoilMSEpressures, SupportIndex, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, DM.Walls(StageIndex).Stages(SupportIndex).DR_Side)

                ' An empty StrengthenAnchoring likewise skips all work, so results left in
                ' DM.Supports2 by earlier runs remain as they were.
                If StrengthenAnchoring.Count = 0 Then

                Else

                    ' tr may be Nothing, so the log line is written only when a log file was
                    ' passed in. MSEbuilder gets the same heading in any case.
                    If tr IsNot Nothing Then
                        tr.WriteMSG(TextDecoder.Decode("", 60777))
                    End If

                    ' These start values are handed to SetExcavationLevelsAndIndexes along with
                    ' the level variables. MSE_Wall_Toe_index_Old then decides, through threshold
                    ' comparisons throughout the method, which surface (left or right), which
                    ' pressure array and which spring set are used, and the direction of several
                    ' offsets.
                    Dim StrengthIndex As Integer = BinaryResources.GetInt(1)
                    Dim MSE_Wall_Toe_index_New As Integer = BinaryResources.GetInt(1)
                    Dim MSE_Wall_Toe_index_Old As Integer = BinaryResources.GetInt(1)
                    Dim Fpassive0 As Double = Math.Sin(FmseWedge)
                    MSEbuilder.Add_SimpleText(TextDecoder.Decode("", 60777))

                    ' Within this method, this call is the only source of FixLengthMSE,
                    ' MSE_Sliced_Zone and the first MSE_Sliced_Zone_Min. It must run before the
                    ' guard below and before any elevation-to-index lookup.
                    Call SetExcavationLevelsAndIndexes(bd, MSEwall, MSE_Sliced_Zone, FixLengthMSE, MSE_Sliced_Zone_Min, MSE_Wall_Toe_index_Old, MSE_Wall_Toe_index_New, StrengthIndex)

                    ' When the zone minimum equals resource value GetDouble(8), the rest of the
                    ' calculation is skipped and nothing is written.
                    If MSE_Sliced_Zone_Min <> BinaryResources.GetDouble(8) Then

                        ' MSE_Sliced_Zone_Min is replaced by the height from the active wall
                        ' bottom up to FixLengthMSE; for example, 12.0 and 4.0 give 8.0. From here
                        ' on it is the reference height for PhiG, the stiffness averages, Zb,
                        ' DepthRatio, FacingStiffness and ActiveWidth.
                        Dim BottomEL As Double = FixLengthMSE - bd.WallBottomActive
                        MSE_Sliced_Zone_Min = BottomEL
                        ' iWallBottom is the index that Find_iAtEL returns in MSEwall.RES.EL for
                        ' the active wall bottom. Only the BottomPressure lookup below uses it.
                        Dim iWallBottom As Integer = WallDesign.Find_iAtEL(MSEwall.RES.EL, bd.WallBottomActive)

                        Dim BottomPressure As Double
                        ' BottomPressure is read at the wall-bottom node. It comes from AtRestV
                        ' when the toe index is below the threshold, and otherwise from ResultsRa.
                        ' It feeds Tmax in both stiffness methods and divides the cohesion in
                        ' CohesionFactor.
                        If MSE_Wall_Toe_index_Old < BinaryResources.GetInt(1) Then
                            BottomPressure = MSEwall.AtRestV(iWallBottom, SupportIndex)
                        Else
                            BottomPressure = MSEwall.ResultsRa(iWallBottom, SupportIndex)
                        End If

                        MSEbuilder.Add_SimpleText(TextDecoder.Decode("", 63094))

                        ' This horizontal step samples each layer's base RT line and sets the
                        ' number of integration strips. Its value switches with the project unit
                        ' system.
                        Dim EARTH_BURSTING_SPREADING_0 As Double = BinaryResources.GetDouble(9)
                        If DM.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                            EARTH_BURSTING_SPREADING_0 = BinaryResources.GetDouble(17)
                        End If

                        Dim BRUCHWINK As Double = FmseWedge
                        ' BetaYfixMin has the same form as ActiveWidth near the end of the method,
                        ' here built from BottomEL and BRUCHWINK. ZoneTopLevel adds it to the wall
                        ' bottom and becomes the cover-depth reference for layers on this wall in
                        ' the slice method.
                        Dim BetaYfixMin As Double = BottomEL + Math.Tan(BRUCHWINK) * BinaryResources.GetDouble(5) * BottomEL / (
                                                    BinaryResources.GetDouble(9) - BinaryResources.GetDouble(5) * Math.Tan(BRUCHWINK))

                        Dim ZoneTopLevel As Double = bd.WallBottomActive + BetaYfixMin

                        ' iZoneTop and iZoneBottom are the moving bounds of each layer's tributary
                        ' zone and are changed inside the loop. iFixLevel and iWallBase keep the
                        ' starting indexes at FixLengthMSE and the wall bottom for the water and
                        ' thrust terms and for the last layer's zone.
                        Dim iZoneTop As Integer = WallDesign.Find_iAtEL(MSEwall.RES.EL, FixLengthMSE)
                        Dim iFixLevel As Integer = iZoneTop
                        Dim iZoneBottom As Integer = WallDesign.Find_iAtEL(MSEwall.RES.EL, bd.WallBottomActive)
                        Dim iWallBase As Integer = iZoneBottom

                        ' F_ExtraMSE is the driving-earth factor of one envelope case. It is
                        ' printed only when it differs from a resource value, and it sets the
                        ' divisor of UtilFactor through Math.Max.
                        Dim F_ExtraMSE As Double = Envelope.Cases(BinaryResources.GetInt(1)).F_DriveEarth

                        ' This must run before the loop because the seismic slices in the slice
                        ' method read GsEL_LEFT and GsEL_right.
                        SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(SupportIndex, DM, GsEL_LEFT, GsEL_right, BinaryResources.GetInt(0) <> 0)

                        ' LL is a separate solver. It receives a copy of MSEwall and the surcharge
                        ' placement only when UseCustomLinemode is set, and it is read on that
                        ' same condition. The placement therefore works on LL and not on MSEwall.
                        Dim LL As New WallAnalysis.WallSolver

                        Dim UseCustomLinemode As Boolean = BinaryResources.GetInt(1) <> 0

                        ' The preferred method of every strengthened support is collected. If any
                        ' of them equals GetInt(0), the code that sends a layer to Case 0 and to
                        ' the LL surcharge read, the custom line mode flag is switched to its
                        ' other resource value.
                        Dim TempAnchors As New List(Of Integer)
                        For Each idx As Integer In StrengthenAnchoring
                            TempAnchors.Add(bd.GetMSEpreferredMethod(DM.Supports2(idx).Type))
                        Next

                        If TempAnchors.Contains(BinaryResources.GetInt(0)) Then
                            UseCustomLinemode = BinaryResources.GetInt(0) <> 0
                        End If

                        ' The custom line mode build sizes LL for all stages and for MSEwall's
                        ' node count, copies MSEwall into it, and then rebuilds the two surcharge
                        ' arrays.
                        If UseCustomLinemode Then
                            Dim tempBuilder As New FormulaFormatting.FractionBuilder
                            Dim NumberOfStages As Integer = DM.GetNumberOfStages()
                            LL.RedimWallResults(NumberOfStages, MSEwall.GetNd())
                            MSEwall.CopyTo(LL, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                            ' ReDim without Preserve gives fresh zeroed arrays, so whatever CopyTo
                            ' left in SurchargeK and SurchargeL is discarded before the surcharges
                            ' are placed.
                            ReDim LL.SurchargeK(MSEwall.GetNd() + BinaryResources.GetInt(0) - 1, NumberOfStages + BinaryResources.GetInt(0) - 1)
                            ReDim LL.SurchargeL(MSEwall.GetNd() + BinaryResources.GetInt(0) - 1, NumberOfStages + BinaryResources.GetInt(0) - 1)

                            ' The placement routine gets LL and the local tempBuilder, so its
                            ' calculation text stays out of MSEbuilder. LL's surcharge results are
                            ' read later by SurchargeForceOnWallSide for Case 0 layers.
                            Call PlaceHorizontallyLoadingSurchargesOnlyOnWall(SupportIndex, LL, bd, BoringData, DM.ProjectInfo, bd.WaterData,
                                                                              BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0,
                                                                              MSE_Wall_Toe_index_Old, StageIndex, soils, DM, Envelope, bFail, MSE_SliceRS_active,
                                                                              BinaryResources.GetInt(1) <> 0, surchargeLog, VrigidID, BinaryResources.GetInt(1) <> 0,
                                                                              BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0,
                                                                              BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, DM.UseCustomLineMode,
                                                                              TextDecoder.Decode("", 59998), tempBuilder, BinaryResources.GetInt(1) <> 0,
                                                                              BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), WedgeRes,
                                                                              DM.GetWallSection(StageIndex, stabilityInfo), tr, stabilityInfo,
                                                                              BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                        End If

                        Dim IorMSE_RTline_Method As Double

                        ' The seismic part runs only when the stage has EQ_Use set. Each
                        ' acceleration test is turned into 1 or 0 by If(...) and compared with a
                        ' resource integer. VB's Or evaluates both sides.
                        If DM.Walls(StageIndex).Stages(SupportIndex).EQ_Use Then
                            If If(DM.Walls(StageIndex).Stages(SupportIndex).EQ_ax = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Or
                               If(DM.Walls(StageIndex).Stages(SupportIndex).EQ_ay = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then

                                ' The seismic thrust is built only when the envelope's F_EQ
                                ' exceeds resource value GetDouble(8). Otherwise Kav_Eq keeps its
                                ' default of zero.
                                If Envelope.Cases(BinaryResources.GetInt(1)).F_EQ > BinaryResources.GetDouble(8) Then

                                    ' RTline_EQ_Surcharges is an RT line set at the wall edge. It
                                    ' later supplies the seismic force and moment at each anchor
                                    ' level, and each layer's seismic force between its level and
                                    ' MidLevel.
                                    RTline_EQ_Surcharges = MSE_SetRlineAtEdge(SupportIndex, DM, ProjectInfo, bd, StageIndex, MSE_Wall_Toe_index_Old, stabilityInfo, soils, Envelope, El, MSEwall, VrigidID, bFail, MSE_SliceRS_active, BinaryResources.GetInt(1) <> 0)

                                    IorMSE_RTline_Method = FmseWedge

                                    ' The Mononobe routine receives the RT line and
                                    ' IorMSE_RTline_Method, which holds a copy of FmseWedge. Its
                                    ' text goes to eqText rather than MSEbuilder. The returned
                                    ' coefficient is then scaled by F_EQ.
                                    Kav_Eq = SeismicCalculations.EquilibriumSolver.CALC_EQ_R_MononobeEC8_RT_LINE(SupportIndex, MSE_Wall_Toe_index_Old, RTline_EQ_Surcharges, bd,
                                                                                                              DM.Walls(StageIndex).GroundWater, DM.ProjectInfo, bd.EQ_kFlag, IorMSE_RTline_Method,
                                                                                                              eqText, TextDecoder.Decode("", 59998), BinaryResources.GetInt(1) <> 0,
                                                                                                              Nothing, DM.Walls(StageIndex).MyWall, soils)

                                    Kav_Eq *= Envelope.Cases(BinaryResources.GetInt(1)).F_EQ

                                    ' The yp value of one point of the seismic RT line is kept as
                                    ' the reference level passed to MSE_RTline_FX_MEQ_Exact for
                                    ' every layer.
                                    Anchoring_Sliced_SectorB0AA0_SvEq_Kh_Kv = RTline_EQ_Surcharges.yp(BinaryResources.GetInt(1))

                                End If
                            Else
                                ' This is reached only when EQ_Use is set but the acceleration
                                ' test fails. Kav_Eq is not changed here.
                                RTline_EQ_Surcharges = Nothing
                            End If
                        End If

                        ' PhiG, Loaded_RG and Loaded_RS are computed once from all strengthened
                        ' supports before the loop, so every layer's stiffness method shares the
                        ' same averages.
                        Dim PhiG As Double = ComputeReducedFactorPhi(StrengthenAnchoring, DM, stabilityInfo, MSE_Sliced_Zone_Min, MSEbuilder, SupportIndex)

                        Dim Loaded_RG As Double = MSE_returnAverageRstiffnessGlobal(StrengthenAnchoring, DM, MSE_Sliced_Zone_Min, stabilityInfo, MSEbuilder, SupportIndex)
                        ' Loaded_RS is the divisor of each layer's StiffnessFactor in Case 2. Both
                        ' averages are also printed here, before the per-layer text.
                        Dim Loaded_RS As Double = MSE_ReturnAverageLocalStiffness(StrengthenAnchoring, SupportIndex, MSEwall, DM, MSE_Sliced_Zone_Min, stabilityInfo, StageIndex,
                                                                                  DM.Walls(StageIndex).Stages(SupportIndex).DR_Side, bd, FixLengthMSE, MSEbuilder)

                        MSEbuilder.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 61299), Math.Round(PhiG, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61411))
                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 59783), TextDecoder.Decode("", 62586), Math.Round(Loaded_RS, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62196))

                        ' First_Layer starts at -1 and advances by a resource step at the top of
                        ' each pass. Compared with 0 and with Last_Layer, it picks the first, last
                        ' or middle zone rule. Offsets from it index the neighbouring layers, so
                        ' the order of StrengthenAnchoring sets the zone boundaries.
                        Dim First_Layer As Integer = -1
                        Dim Last_Layer As Integer = StrengthenAnchoring.Count - BinaryResources.GetInt(0)

                        ' PrevLevel holds the upper level of the current layer's zone: TopLevel
                        ' for the first layer, and the previous layer's MidLevel afterwards.
                        Dim PrevLevel As Double = BinaryResources.GetDouble(8)

                        For Each IndexOfSection As Integer In StrengthenAnchoring
                            First_Layer += BinaryResources.GetInt(0)

                            ' The pressure envelope is a clone of the stage's curve settings A.
                            ' For supports of the resource-19 type it is replaced by a clone of C
                            ' for steel grids or of B otherwise, so each layer works on its own
                            ' copy.
                            Dim PressEnv As New AnchorModule.PressureEnvelope
                            PressEnv = DM.Walls(StageIndex).Stages(SupportIndex).CurveSettingsA.Clone()

                            ' AuxValue12 and AuxValue13 of this stage are reset for every layer
                            ' before any method runs. Only the slice method overwrites them, with
                            ' the eccentricity and the sliding ratio.
                            DM.Supports2(IndexOfSection).AuxValue12(SupportIndex) = BinaryResources.GetDouble(8)
                            DM.Supports2(IndexOfSection).AuxValue13(SupportIndex) = BinaryResources.GetDouble(3)

                            If DM.Supports2(IndexOfSection).Type = BinaryResources.GetInt(19) Then
                                If stabilityInfo.SteelStrips(DM.Supports2(IndexOfSection).Index).Is_SteelGrid() Then
                                    PressEnv = DM.Walls(StageIndex).Stages(SupportIndex).CurveSettingsC.Clone()
                                Else
                                    PressEnv = DM.Walls(StageIndex).Stages(SupportIndex).CurveSettingsB.Clone()
                                End If
                            End If

                            ' This index is looked up in MSEwall even for supports on another
                            ' wall. It pairs with iFixLevel in the Case 0 water terms and in the
                            ' thrust of Cases 1 and 2.
                            Dim EL_Fix_anchoring As Integer = WallDesign.Find_iAtEL(MSEwall.RES.EL, DM.Supports2(IndexOfSection).Elevation)

                            MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 63549), IndexOfSection, Math.Round(DM.Supports2(IndexOfSection).Elevation, BinaryResources.GetInt(2)), DM.ProjectInfo.Panel)

                            ' ShearLimit and DeltaWall start from the same resource value.
                            ' DeltaWall is replaced below by the side-dependent wall result, and
                            ' ShearLimit goes to the slice force routine.
                            Dim ForceAtSupport As Double = BinaryResources.GetDouble(8)
                            Dim VerticalLoad As Double = BinaryResources.GetDouble(8)
                            Dim ShearLimit As Double = BinaryResources.GetDouble(12)
                            Dim DeltaWall As Double = BinaryResources.GetDouble(12)
                            Dim PhiSoil As Double = BinaryResources.GetDouble(8)
                            Dim SurfaceX As Double

                            ' A support on this wall takes its earth-pressure values from MSEwall.
                            ' One on another wall takes them from that wall's solver at its own
                            ' elevation index. MSE_SetSupportKoV1svb supplies the ForceAtSupport,
                            ' KoAtSupport and SigmaAtSupport used by all three methods.
                            If DM.Supports2(IndexOfSection).WallIndex = StageIndex Then
                                MSE_SetSupportKoV1svb(MSEwall, SupportIndex, DM.Supports2(IndexOfSection), EL_Fix_anchoring, ForceAtSupport, KoAtSupport, SigmaAtSupport, DM.ProjectInfo, MSEbuilder)
                                PhiSoil = MSEwall.ActiveSpringsB(EL_Fix_anchoring).e(SupportIndex)
                                ' The toe index chooses the side. At or below the threshold it
                                ' takes the water-load array and the last left-surface point;
                                ' otherwise it takes the bottom reaction and a right-surface
                                ' point. SurfaceX is where the vertical-stress integration starts.
                                If MSE_Wall_Toe_index_Old <= BinaryResources.GetInt(1) Then
                                    DeltaWall = MSEwall.WaterLoadAw(EL_Fix_anchoring)
                                    SurfaceX = DM.Walls(StageIndex).Stages(SupportIndex).LeftSurface(DM.Walls(StageIndex).Stages(SupportIndex).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                                Else
                                    DeltaWall = MSEwall.BottomReaction(EL_Fix_anchoring)
                                    SurfaceX = DM.Walls(StageIndex).Stages(SupportIndex).RightSurface(BinaryResources.GetInt(1)).X
                                End If
                            Else
                                Dim iOtherWall As Integer = WallDesign.Find_iAtEL(DM.WallResult(DM.Supports2(IndexOfSection).WallIndex).RES.EL, DM.Supports2(IndexOfSection).Elevation)
                                PhiSoil = MSEwall.ActiveSpringsB(iOtherWall).e(SupportIndex)
                                Dim OtherWall As WallAnalysis.WallSolver = DM.WallResult(DM.Supports2(IndexOfSection).WallIndex)
                                MSE_SetSupportKoV1svb(OtherWall, SupportIndex, DM.Supports2(IndexOfSection), iOtherWall, ForceAtSupport, KoAtSupport, SigmaAtSupport, DM.ProjectInfo, MSEbuilder)
                                If MSE_Wall_Toe_index_Old <= BinaryResources.GetInt(1) Then
                                    DeltaWall = DM.WallResult(DM.Supports2(IndexOfSection).WallIndex).WaterLoadAw(iOtherWall)
                                    SurfaceX = DM.Walls(DM.Supports2(IndexOfSection).WallIndex).Stages(SupportIndex).LeftSurface(DM.Walls(StageIndex).Stages(SupportIndex).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                                Else
                                    DeltaWall = DM.WallResult(DM.Supports2(IndexOfSection).WallIndex).BottomReaction(iOtherWall)
                                    SurfaceX = DM.Walls(DM.Supports2(IndexOfSection).WallIndex).Stages(SupportIndex).RightSurface(BinaryResources.GetInt(1)).X
                                End If
                            End If

                            MSEbuilder.Add_SimpleText(TextDecoder.Decode("", 62781))
                            MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 63027), TextDecoder.Decode("", 63695), Math.Round(SigmaAtSupport, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60855))
                            MSEbuilder.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61347), Math.Round(KoAtSupport, ProjectInfo.Style + BinaryResources.GetInt(0)), TextDecoder.Decode("", 58824))
                            MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 59035), TextDecoder.Decode("", 60739), Math.Round(ForceAtSupport, ProjectInfo.Style), ProjectInfo.Pigment & TextDecoder.Decode("", 60387))

                            ' EndX projects the full reinforcement length Lfix plus Lfree
                            ' horizontally back from BaseOffset. For example, BaseOffset 10, Lfix
                            ' 4, Lfree 2 and Angle 0 give EndX 4.
                            Dim EndX As Double = DM.Supports2(IndexOfSection).BaseOffset - (DM.Supports2(IndexOfSection).Lfix + DM.Supports2(IndexOfSection).Lfree) * Math.Cos(GeometryHelpers.ToRadians(DM.Supports2(IndexOfSection).Angle))
                            Dim AnchorZ As Double = DM.Supports2(IndexOfSection).Elevation
                            Dim MidLevel As Double = BinaryResources.GetDouble(8)

                            ' SupportWall decides only which result elevations are searched for
                            ' the zone bottom. TribHeight and Tmax's zone height are read from
                            ' MSEwall.RES.EL.
                            Dim SupportWall As WallAnalysis.WallSolver
                            If DM.Supports2(IndexOfSection).WallIndex = StageIndex Then
                                SupportWall = MSEwall
                            Else
                                SupportWall = DM.WallResult(DM.Supports2(IndexOfSection).WallIndex)
                            End If

                            ' TopLevel is the lower of the wall's active top and its ground
                            ' surface on the side the toe index picks. It caps the first layer's
                            ' zone.
                            Dim TopLevel As Double = DM.Walls(DM.Supports2(IndexOfSection).WallIndex).Stages(SupportIndex).WallTopActive
                            If MSE_Wall_Toe_index_Old <= BinaryResources.GetInt(1) Then
                                TopLevel = Math.Min(TopLevel, DM.Walls(DM.Supports2(IndexOfSection).WallIndex).Stages(SupportIndex).GetSurfaceELleft())
                            Else
                                TopLevel = Math.Min(TopLevel, DM.Walls(DM.Supports2(IndexOfSection).WallIndex).Stages(SupportIndex).GetMaxSurfaceELright())
                            End If

                            ' The first layer starts at index GetInt(1) and ends at MidLevel with
                            ' the next layer; if Last_Layer is not above the threshold,
                            ' iZoneBottom keeps its earlier value. The last layer ends at the wall
                            ' base, and a middle layer ends at MidLevel with the next layer. The
                            ' first test wins when a layer is both first and last. MidLevel is a
                            ' resource-scaled sum of two elevations.
                            If First_Layer = 0 Then
                                iZoneTop = BinaryResources.GetInt(1)
                                PrevLevel = TopLevel
                                If Last_Layer > BinaryResources.GetInt(1) Then
                                    MidLevel = BinaryResources.GetDouble(17) * (AnchorZ + DM.Supports2(StrengthenAnchoring(First_Layer + BinaryResources.GetInt(0))).Elevation)
                                    iZoneBottom = WallDesign.Find_iAtEL(SupportWall.RES.EL, MidLevel)
                                End If
                            ElseIf First_Layer = Last_Layer Then
                                iZoneBottom = iWallBase
                                MidLevel = BinaryResources.GetDouble(17) * (bd.WallBottomActive + DM.Supports2(StrengthenAnchoring(First_Layer)).Elevation)
                            Else
                                MidLevel = BinaryResources.GetDouble(17) * (AnchorZ + DM.Supports2(StrengthenAnchoring(First_Layer + BinaryResources.GetInt(0))).Elevation)
                                iZoneBottom = WallDesign.Find_iAtEL(SupportWall.RES.EL, MidLevel)
                            End If

                            ' TribHeight is taken before iZoneTop is re-found at the end of the
                            ' pass. A later layer therefore still uses the index set at the end of
                            ' the previous pass when that layer lay on this wall; for example, EL
                            ' 10.0 and 8.5 give 1.5. It divides the layer stiffness in Case 2.
                            Dim TribHeight As Double = MSEwall.RES.EL(iZoneTop) - MSEwall.RES.EL(iZoneBottom)

                            MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 57717), TextDecoder.Decode("", 60533) & IndexOfSection, Math.Round(MSEwall.RES.EL(iZoneTop), BinaryResources.GetInt(2)), ProjectInfo.Panel)
                            MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58200), TextDecoder.Decode("", 59376) & IndexOfSection, Math.Round(MSEwall.RES.EL(iZoneBottom), BinaryResources.GetInt(2)), ProjectInfo.Panel)
                            MSEbuilder.Add_TwoParameterSubtract(GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 58421), TextDecoder.Decode("", 61366), TextDecoder.Decode("", 60533) & IndexOfSection,
                                                                TextDecoder.Decode("", 61366), TextDecoder.Decode("", 62706) & IndexOfSection, Math.Round(TribHeight, BinaryResources.GetInt(2)), ProjectInfo.Panel)

                            ' The base RT line runs along the reinforcement from BaseOffset to
                            ' EndX at AnchorZ with the step width. Surcharges are laid onto it
                            ' next, and the Wnet and QY routines take their moments about
                            ' BaseOffset.
                            Dim BaseLine As SectionGeometry.RtLine = MSE_SetBaseRTline(SupportIndex, DM.Supports2(IndexOfSection).BaseOffset, EndX, EARTH_BURSTING_SPREADING_0, AnchorZ, soils, DM, StageIndex, bd, El, Envelope, stabilityInfo, MSEwall, MSE_Wall_Toe_index_Old)

                            Dim UseDragForce As Boolean = BinaryResources.GetInt(1) <> 0
                            Call MSE_PassSurchargesToRTline(BaseLine, SupportIndex, bd, DM.MyWall(StageIndex), DM, stabilityInfo, BinaryResources.GetDouble(9), MSEwall, StageIndex, El, soils, Envelope,
                                                            VrigidID, bFail, MSE_SliceRS_active, BinaryResources.GetInt(1) <> 0, MSE_Wall_Toe_index_Old, UseDragForce)

                            Dim MomentP As Double = BinaryResources.GetDouble(8)
                            Dim MomentWnet As Double = BinaryResources.GetDouble(8)

                            Call RT_LineCalculateWnetAndMoments(BaseLine, SupportIndex, DM.Supports2(IndexOfSection).BaseOffset, MomentWnet, MomentP, BinaryResources.GetDouble(9))
                            MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 62388), TextDecoder.Decode("", 57901), Math.Round(MomentWnet, ProjectInfo.Flags), ProjectInfo.Packaging & TextDecoder.Decode("", 61407) & ProjectInfo.Panel)
                            MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 59735) & GeometryHelpers.PrimaryLabel & TextDecoder.Decode("", 58127), TextDecoder.Decode("", 57901), Math.Round(MomentP, ProjectInfo.Flags), ProjectInfo.Material & TextDecoder.Decode("", 61407) & ProjectInfo.Panel)

                            Call RT_LineCalculateQYLinetForceAndMoments(BaseLine, SupportIndex, DM.Supports2(IndexOfSection).BaseOffset, MomentQyLine, MomentRequired)
                            MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 63670), TextDecoder.Decode("", 60075), Math.Round(MomentQyLine, ProjectInfo.Flags), ProjectInfo.Packaging & TextDecoder.Decode("", 61407) & ProjectInfo.Panel)
                            MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 63613), TextDecoder.Decode("", 58790), Math.Round(MomentRequired, ProjectInfo.Flags), ProjectInfo.Material & TextDecoder.Decode("", 61407) & ProjectInfo.Panel)

                            ' UseLineMoments is fixed from the resource table. It selects which
                            ' VerticalSum and ResistingMoment formulas the slice method uses.
                            Dim UseLineMoments As Boolean = BinaryResources.GetInt(0) <> 0
                            Dim SigmaVEnd As Double = BinaryResources.GetDouble(8)
                            Dim SigmaVAverage As Double = BinaryResources.GetDouble(8)
                            ' SingleStep starts from one resource flag. It switches only when
                            ' StrengthenAnchoring has as many entries as Anchoring, PositiveZero
                            ' is set and FmseWedge equals GetDouble(8). It chooses between one
                            ' stress point and strip integration.
                            Dim SingleStep As Boolean = BinaryResources.GetInt(1) <> 0
                            Dim LeverArm As Double

                            If StrengthenAnchoring.Count = Anchoring.Count AndAlso PositiveZero And FmseWedge = BinaryResources.GetDouble(8) Then
                                SingleStep = BinaryResources.GetInt(0) <> 0
                            End If

                            ' On the single-step path no vertical load is integrated. LeverArm is
                            ' the scaled horizontal projection of the full reinforcement length,
                            ' and SigmaVAverage keeps its resource start value, which Cases 1 and
                            ' 2 then receive.
                            If SingleStep Then
                                VerticalLoad = BinaryResources.GetDouble(8)
                                LeverArm = (DM.Supports2(IndexOfSection).Lfix + DM.Supports2(IndexOfSection).Lfree) * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(DM.Supports2(IndexOfSection).Angle))) / BinaryResources.GetDouble(11)

                                Dim WaterEL As Double = FlowBoundaryHelpers.Water_EL(SupportIndex, SurfaceX, DM, WaterIndexA, DM.Walls(BinaryResources.GetInt(1)).Stages(SupportIndex))
                                Dim PoreU As Double = FlowBoundaryHelpers.Water_UatXYZ(SupportIndex, DM, SurfaceX, WaterEL, FixLengthMSE, DM.ProjectInfo)

                                ' SigmaVEnd is a single SVE value at SurfaceX and the support
                                ' elevation. The pore pressure passed to SVE comes from the water
                                ' level found at SurfaceX.
                                SigmaVEnd = SurfaceCalculations.SVE(stabilityInfo.Slabs, SupportIndex, SurfaceX, DM.Supports2(IndexOfSection).Elevation, WaterEL, PoreU, BoringData,
                                                                    BinaryResources.GetInt(0) <> 0, DM.ProjectInfo.UnitSystem, soils, DM, BinaryResources.GetInt(0) <> 0,
                                                                    DM.UseCustomLineMode, Envelope, BinaryResources.GetInt(0) <> 0, stabilityInfo)

                                MSEbuilder.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58754), Math.Round(SigmaVEnd, ProjectInfo.Style + BinaryResources.GetInt(0)), ProjectInfo.Grade & TextDecoder.Decode("", 61836))
                                MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 62598), TextDecoder.Decode("", 60739), Math.Round(LeverArm, BinaryResources.GetInt(2)), ProjectInfo.Panel)
                            Else
                                ' The horizontal run from SurfaceX to EndX is cut into StepCount
                                ' strips of about the step width. CInt rounds to the nearest
                                ' integer, with ties to even; for example, a run of 6.0 with a
                                ' step of 2.5 gives 2.4 and StepCount 2.
                                Dim StepCount As Integer = CInt(Math.Abs(EndX - SurfaceX) / EARTH_BURSTING_SPREADING_0)
                                Dim PrevX As Double = SurfaceX
                                Dim MomentSum As Double = BinaryResources.GetDouble(8)
                                Dim PoreStep As Double = BinaryResources.GetDouble(8)

                                ' The SVE value at SurfaceX seeds PrevSigma, so every strip uses
                                ' stresses at both its ends. Water level and pore pressure are
                                ' re-evaluated at every strip end at AnchorZ.
                                Dim WaterStepEL As Double = FlowBoundaryHelpers.Water_EL(SupportIndex, SurfaceX, DM, WaterIndexB, DM.Walls(BinaryResources.GetInt(1)).Stages(SupportIndex))
                                PoreStep = FlowBoundaryHelpers.Water_UatXYZ(SupportIndex, DM, SurfaceX, WaterStepEL, AnchorZ, DM.ProjectInfo)

                                Dim PrevSigma As Double = SurfaceCalculations.SVE(stabilityInfo.Slabs, SupportIndex, SurfaceX, AnchorZ, WaterStepEL, PoreStep, BoringData,
                                                                                  BinaryResources.GetInt(0) <> 0, DM.ProjectInfo.UnitSystem, soils, DM, BinaryResources.GetInt(0) <> 0,
                                                                                  DM.UseCustomLineMode, Envelope, BinaryResources.GetInt(0) <> 0, stabilityInfo)
                                VerticalLoad = BinaryResources.GetDouble(8)

                                For iStep As Integer = BinaryResources.GetInt(0) To StepCount Step BinaryResources.GetInt(0)
                                    ' StepX interpolates linearly between SurfaceX and EndX. With
                                    ' SurfaceX 0, EndX -6 and StepCount 3, iStep 1 gives -2 and
                                    ' iStep 3 reaches -6.
                                    Dim StepX As Double = SurfaceX + (EndX - SurfaceX) * iStep / StepCount

                                    WaterStepEL = FlowBoundaryHelpers.Water_EL(SupportIndex, StepX, DM, WaterIndexB, DM.Walls(BinaryResources.GetInt(1)).Stages(SupportIndex))
                                    PoreStep = FlowBoundaryHelpers.Water_UatXYZ(SupportIndex, DM, StepX, WaterStepEL, AnchorZ, DM.ProjectInfo)

                                    SigmaStep = SurfaceCalculations.SVE(stabilityInfo.Slabs, SupportIndex, StepX, AnchorZ, WaterStepEL, PoreStep, BoringData,
                                                                        BinaryResources.GetInt(0) <> 0, DM.ProjectInfo.UnitSystem, soils, DM, BinaryResources.GetInt(0) <> 0,
                                                                        DM.UseCustomLineMode, Envelope, BinaryResources.GetInt(0) <> 0, stabilityInfo)

                                    ' StepForce is a resource-scaled sum of the two end stresses
                                    ' times the strip width. The moment about SurfaceX treats the
                                    ' strip as a uniform block of height PrevSigma plus a varying
                                    ' part of height SigmaStep minus PrevSigma, each with its own
                                    ' lever from SurfaceX.
                                    Dim StepForce As Double = BinaryResources.GetDouble(17) * Math.Abs(PrevX - StepX) * (SigmaStep + PrevSigma)
                                    MomentSum += Math.Abs(SurfaceX - BinaryResources.GetDouble(17) * (PrevX + StepX)) * Math.Abs(PrevX - StepX) * PrevSigma
                                    MomentSum += Math.Abs(SurfaceX - (PrevX + (StepX - PrevX) / BinaryResources.GetDouble(43))) * Math.Abs(BinaryResources.GetDouble(17) * (PrevX - StepX)) * (SigmaStep - PrevSigma)
                                    VerticalLoad += StepForce
                                    PrevX = StepX
                                    PrevSigma = SigmaStep
                                Next

                                ' LeverArm is the resultant position measured from SurfaceX; for
                                ' example, MomentSum 90 over VerticalLoad 30 gives 3.0. When
                                ' VerticalLoad equals the resource value, a scaled run length is
                                ' used instead of the division.
                                If VerticalLoad <> BinaryResources.GetDouble(8) Then
                                    LeverArm = MomentSum / VerticalLoad
                                Else
                                    LeverArm = Math.Abs(EndX - SurfaceX) * BinaryResources.GetDouble(17)
                                End If

                                ' SigmaVEnd is the stress at the last strip end. SigmaVAverage
                                ' spreads the integrated load over the run (for example, 30 over
                                ' 6.0 gives 5.0) and feeds Tmax in both stiffness methods.
                                SigmaVEnd = SigmaStep
                                MSEbuilder.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58754), Math.Round(SigmaVEnd, ProjectInfo.Style + BinaryResources.GetInt(0)), ProjectInfo.Grade & TextDecoder.Decode("", 61836))

                                SigmaVAverage = VerticalLoad / Math.Abs(EndX - SurfaceX)
                                MSEbuilder.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57562), Math.Round(SigmaVAverage, ProjectInfo.Style + BinaryResources.GetInt(0)), ProjectInfo.Grade & TextDecoder.Decode("", 57424))
                                ' ForceAtSupport is set back to its resource start value on this
                                ' path, so the force from MSE_SetSupportKoV1svb enters neither
                                ' VerticalSum nor the resisting moment.
                                ForceAtSupport = BinaryResources.GetDouble(8)
                            End If

                            ' HorizontalLength is the run from SurfaceX to EndX. It is the lever
                            ' for WeightMoment and the base width for the eccentricity and
                            ' SigmaMeyerhof.
                            Dim HorizontalLength As Double = Math.Abs(EndX - SurfaceX)
                            Dim SliceForce As Double = BinaryResources.GetDouble(8)
                            Dim SliceMoment As Double = BinaryResources.GetDouble(8)
                            Dim SoilWeight As Double = BinaryResources.GetDouble(8)
                            Dim WeightForce As Double = BinaryResources.GetDouble(8)
                            Dim WeightMoment As Double = BinaryResources.GetDouble(8)
                            Dim SurchargeY As Double = BinaryResources.GetDouble(8)
                            Dim SurchargeForce As Double = BinaryResources.GetDouble(8)
                            Dim SurchargeMoment As Double = BinaryResources.GetDouble(8)
                            Dim SideFlag As Integer = BinaryResources.GetInt(1)
                            Dim OverturnMoment As Double = BinaryResources.GetDouble(8)
                            Dim TotalHorizontal As Double = BinaryResources.GetDouble(8)
                            Dim VerticalSum As Double = BinaryResources.GetDouble(8)

                            If DM.GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                                MultipleWalls = BinaryResources.GetInt(0) <> 0
                            End If

                            Dim EqMoment As Double = BinaryResources.GetDouble(8)
                            Dim EqForce As Double = BinaryResources.GetDouble(8)
                            ' EqForce and EqMoment at AnchorZ are obtained only when a seismic
                            ' coefficient was computed. The slice method adds their absolute
                            ' values to the horizontal sum and to the overturning moment.
                            If Kav_Eq <> BinaryResources.GetDouble(8) Then
                                EqForce = MSE_RTline_FX_MEQ(RTline_EQ_Surcharges, SupportIndex, BinaryResources.GetInt(1), AnchorZ, EqMoment, AnchorZ)
                            End If

                            ' The method index comes from the stage settings for the support's
                            ' type, less a resource offset. An index that gives none of 0, 1 or 2
                            ' leaves Tmax at the previous layer's value.
                            Dim MethodType As Integer = bd.GetMSEpreferredMethod(DM.Supports2(IndexOfSection).Type)

                            Select Case MethodType - BinaryResources.GetInt(0)

                                Case 0
                                    MSEbuilder.Add_SimpleText(TextDecoder.Decode("", 60863))

                                    ' SideFlag takes one resource value and switches to another
                                    ' when bd.DriveMethod matches. It tells the slice force
                                    ' routine which side to evaluate.
                                    SideFlag = BinaryResources.GetInt(0)
                                    If bd.DriveMethod = BinaryResources.GetInt(0) Then
                                        SideFlag = BinaryResources.GetInt(1)
                                    End If

                                    Dim SurfaceY As Double = SurfaceCalculations.Y_SurfaceGeneral(SupportIndex, EndX, DM, stabilityInfo)
                                    Dim SliceExtra As Double = BinaryResources.GetDouble(8)

                                    ' Fhorizontal_VSliceSoilMSE gives the horizontal soil force on
                                    ' the slice defined by EndX, AnchorZ and SurfaceY. The
                                    ' resultant level, soil weight, surcharge force and level, and
                                    ' SliceExtra used next come back through its arguments.
                                    SliceForce = Fhorizontal_VSliceSoilMSE(SideFlag, bd, SupportIndex, EndX, AnchorZ, SurfaceY, BinaryResources.GetInt(37), El, BoringData, WedgeRes,
                                                                           DM.ProjectInfo.UnitSystem, soils, Envelope, DM, BinaryResources.GetInt(1) <> 0, SliceResultantY,
                                                                           MSE_Wall_Toe_index_Old, SoilWeight, ShearLimit, VrigidID, bFail, MSE_SliceRS_active, ExportAnchorForces,
                                                                           SurchargeForce, SurchargeY, MSEwall, stabilityInfo, MultipleWalls, SliceExtra)

                                    ' Moments are taken about the anchor level. For example,
                                    ' SliceForce 40 at 1.5 above AnchorZ gives 60, a surcharge of
                                    ' 10 at 2.0 above adds 20, and an EqMoment of 5 adds 5, so
                                    ' OverturnMoment is 85. WeightMoment uses the whole
                                    ' HorizontalLength as its lever.
                                    SliceMoment = SliceForce * (SliceResultantY - AnchorZ)
                                    OverturnMoment = SliceMoment
                                    TotalHorizontal += SliceForce
                                    TotalHorizontal += Math.Abs(EqForce)
                                    SurchargeMoment += (SurchargeY - AnchorZ) * SurchargeForce
                                    WeightForce = SoilWeight
                                    OverturnMoment += SurchargeMoment
                                    OverturnMoment += Math.Abs(EqMoment)
                                    WeightMoment = WeightForce * HorizontalLength

                                    MSEbuilder.Add_SimpleText(TextDecoder.Decode("", 57679))
                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58127), TextDecoder.Decode("", 59294) & IndexOfSection, Math.Round(SliceForce, ProjectInfo.Style), ProjectInfo.Pigment)
                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58127), TextDecoder.Decode("", 61766) & IndexOfSection, Math.Round(SliceExtra, ProjectInfo.Style), ProjectInfo.Pigment)
                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 62833), TextDecoder.Decode("", 57872) & IndexOfSection, Math.Round(SliceMoment, ProjectInfo.Style), ProjectInfo.Pigment)

                                    ' Surcharge, seismic and weight lines are printed only when
                                    ' their force differs from the resource value. The sums
                                    ' themselves are not affected by this.
                                    If SurchargeForce <> BinaryResources.GetDouble(8) Then
                                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58127), TextDecoder.Decode("", 59885) & IndexOfSection, Math.Round(SurchargeForce, ProjectInfo.Style), ProjectInfo.Pigment)
                                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 62833), TextDecoder.Decode("", 63145) & IndexOfSection, Math.Round(SurchargeMoment, ProjectInfo.Style), ProjectInfo.Pigment)
                                    End If

                                    If EqForce <> BinaryResources.GetDouble(8) Then
                                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58127), TextDecoder.Decode("", 61697) & IndexOfSection, Math.Round(EqForce, ProjectInfo.Style), ProjectInfo.Pigment)
                                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 62833), TextDecoder.Decode("", 61697) & IndexOfSection, Math.Round(EqMoment, ProjectInfo.Style), ProjectInfo.Packaging & TextDecoder.Decode("", 61407) & ProjectInfo.Panel)
                                    End If

                                    If WeightForce <> BinaryResources.GetDouble(8) Then
                                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58127), TextDecoder.Decode("", 60085) & IndexOfSection, Math.Round(SoilWeight, ProjectInfo.Style), ProjectInfo.Pigment)
                                        MSEbuilder.Add_TwoParameterMultiply(TextDecoder.Decode("", 62833), TextDecoder.Decode("", 61325) & IndexOfSection, TextDecoder.Decode("", 58127), TextDecoder.Decode("", 61932) & IndexOfSection,
                                                                            TextDecoder.Decode("", 57391), TextDecoder.Decode("", 61387), Math.Round(WeightMoment, ProjectInfo.Style),
                                                                            ProjectInfo.Packaging & TextDecoder.Decode("", 61407) & ProjectInfo.Panel)
                                    End If

                                    ' With line moments, VerticalSum is MomentP plus the slice
                                    ' weight. Otherwise it is the support force, the integrated
                                    ' vertical load and the weight, where the support force is
                                    ' already reset on the strip path.
                                    If UseLineMoments Then
                                        VerticalSum = MomentP + WeightForce
                                        MSEbuilder.Add_TwoParameterAdd(TextDecoder.Decode("", 58127), TextDecoder.Decode("", 58332) & IndexOfSection, GeometryHelpers.PrimaryLabel, TextDecoder.Decode("", 60526),
                                                                       TextDecoder.Decode("", 58127), TextDecoder.Decode("", 60085) & IndexOfSection, Math.Round(VerticalSum, ProjectInfo.Style),
                                                                       ProjectInfo.Pigment & TextDecoder.Decode("", 62833))
                                    Else
                                        VerticalSum = ForceAtSupport + VerticalLoad + WeightForce
                                        MSEbuilder.Add_ThreeParameterAdd(TextDecoder.Decode("", 58127), TextDecoder.Decode("", 58332) & IndexOfSection, TextDecoder.Decode("", 59035), TextDecoder.Decode("", 60739), "",
                                                                         TextDecoder.Decode("", 63546), TextDecoder.Decode("", 59035), TextDecoder.Decode("", 59850), "", TextDecoder.Decode("", 63546),
                                                                         TextDecoder.Decode("", 58127), TextDecoder.Decode("", 60085) & IndexOfSection, "", Math.Round(VerticalSum, ProjectInfo.Style),
                                                                         ProjectInfo.Pigment & TextDecoder.Decode("", 58280))
                                    End If

                                    Dim SeismicMoment As Double = BinaryResources.GetDouble(8)
                                    If Kav_Eq <> BinaryResources.GetDouble(8) Then
                                        ' The seismic slices are set up over a two-point base
                                        ' surface at AnchorZ, spanning the reinforcement from the
                                        ' lesser to the greater of BaseOffset and EndX. The
                                        ' seismic moment is taken about the point the toe index
                                        ' selects, and the upward seismic force is removed from
                                        ' VerticalSum.
                                        Dim SeismicSlope As New SlopeStability2.SlopeAnalysis
                                        Dim BaseSurface As New SurfaceLineModule.SurfaceLine
                                        ReDim BaseSurface.Points(BinaryResources.GetInt(3) - 1)
                                        BaseSurface.Points(BinaryResources.GetInt(1)).X = Math.Min(DM.Supports2(IndexOfSection).BaseOffset, EndX)
                                        BaseSurface.Points(BinaryResources.GetInt(0)).X = Math.Max(DM.Supports2(IndexOfSection).BaseOffset, EndX)
                                        BaseSurface.Points(BinaryResources.GetInt(1)).Y = AnchorZ
                                        BaseSurface.Points(BinaryResources.GetInt(0)).Y = AnchorZ
                                        Dim SlipCenter As SlopeStability2.SlipPoint = Nothing

                                        SeismicSlope.SetSlicesCustomLimits(SupportIndex, MSE_Wall_Toe_index_Old, DM, BoringData, soils, DM.Supports(BinaryResources.GetInt(1)), SlipCenter,
                                                                           BinaryResources.GetDouble(60), StageIndex, Envelope, BinaryResources.GetInt(1) <> 0, GsEL_LEFT, GsEL_right,
                                                                           DM.UseCustomLineMode, BaseSurface, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0,
                                                                           BinaryResources.GetDouble(17), BinaryResources.GetInt(0) <> 0, stabilityInfo, BinaryResources.GetInt(1) <> 0)

                                        If MSE_Wall_Toe_index_Old <= BinaryResources.GetInt(1) Then
                                            SeismicMoment = SeismicSlope.MX_SeismicAboutPT(BaseSurface.Points(BinaryResources.GetInt(0)), MSE_Wall_Toe_index_Old)
                                        Else
                                            SeismicMoment = SeismicSlope.MX_SeismicAboutPT(BaseSurface.Points(BinaryResources.GetInt(1)), MSE_Wall_Toe_index_Old)
                                        End If

                                        Dim SeismicUp As Double = SeismicSlope.SumSliceUpSeismicForce()
                                        VerticalSum += -SeismicUp

                                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 62833), TextDecoder.Decode("", 59040) & IndexOfSection, Math.Round(SeismicMoment, ProjectInfo.Style),
                                                                   ProjectInfo.Packaging & TextDecoder.Decode("", 61407) & ProjectInfo.Panel & TextDecoder.Decode("", 61390))
                                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58127), TextDecoder.Decode("", 59962) & IndexOfSection, Math.Round(SeismicUp, ProjectInfo.Style),
                                                                   ProjectInfo.Pigment & TextDecoder.Decode("", 57594))
                                        MSEbuilder.Add_TwoParameterSubtract(TextDecoder.Decode("", 58127), TextDecoder.Decode("", 58332) & IndexOfSection, TextDecoder.Decode("", 58127), TextDecoder.Decode("", 58332) & IndexOfSection,
                                                                            TextDecoder.Decode("", 58127), TextDecoder.Decode("", 59609) & IndexOfSection, Math.Round(VerticalSum, ProjectInfo.Style), ProjectInfo.Pigment)
                                    End If

                                    ' Water force and moment on the wall side are taken between
                                    ' iFixLevel and the anchor node. The side argument is a
                                    ' resource value minus the toe index. WaterMoment is taken
                                    ' about AnchorZ and later subtracted from the resisting
                                    ' moment.
                                    Dim WaterForce As Double = SlopeStability.WaterForceOnWallSide(MSEwall, SupportIndex, iFixLevel, EL_Fix_anchoring, BinaryResources.GetInt(1) <> 0,
                                                                                                   BinaryResources.GetInt(1) - MSE_Wall_Toe_index_Old, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8))
                                    Dim WaterMoment As Double = SlopeStability.WaterMomentOnWallSide(MSEwall, SupportIndex, iFixLevel, EL_Fix_anchoring, BinaryResources.GetInt(1) <> 0,
                                                                                                     BinaryResources.GetInt(1) - MSE_Wall_Toe_index_Old, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), AnchorZ)

                                    If WaterForce <> BinaryResources.GetDouble(8) Then
                                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58127), TextDecoder.Decode("", 62391) & IndexOfSection, Math.Round(WaterForce, ProjectInfo.Style),
                                                                   ProjectInfo.Pigment & TextDecoder.Decode("", 59379))
                                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 62833), TextDecoder.Decode("", 61195) & IndexOfSection, Math.Round(WaterMoment, ProjectInfo.Style),
                                                                   ProjectInfo.Packaging & TextDecoder.Decode("", 61407) & ProjectInfo.Panel & TextDecoder.Decode("", 57926))
                                    End If

                                    Dim ResistingMoment As Double = BinaryResources.GetDouble(8)
                                    ' ResistingMoment is the stabilising terms minus the
                                    ' overturning, water and seismic moments. The line-moment form
                                    ' uses MomentWnet and WeightMoment. The other form uses the
                                    ' support force at a scaled HorizontalLength and the vertical
                                    ' load at LeverArm.
                                    If UseLineMoments Then
                                        ResistingMoment = MomentWnet + WeightMoment - OverturnMoment - WaterMoment - SeismicMoment

                                        MSEbuilder.Add_ThreeParameterAdd(TextDecoder.Decode("", 62833), TextDecoder.Decode("", 58558) & IndexOfSection, TextDecoder.Decode("", 62833), TextDecoder.Decode("", 63210) & IndexOfSection, "",
                                                                         TextDecoder.Decode("", 63546), TextDecoder.Decode("", 62833), TextDecoder.Decode("", 62391) & IndexOfSection, "", TextDecoder.Decode("", 63546),
                                                                         TextDecoder.Decode("", 62833), TextDecoder.Decode("", 59040), "", Math.Round(OverturnMoment + WaterMoment + SeismicMoment, ProjectInfo.Style),
                                                                         ProjectInfo.Packaging & TextDecoder.Decode("", 61407) & ProjectInfo.Panel)
                                        MSEbuilder.Add_ThreeParameterAdd(TextDecoder.Decode("", 62833), TextDecoder.Decode("", 63306) & IndexOfSection, TextDecoder.Decode("", 62833), TextDecoder.Decode("", 59067) & IndexOfSection, "",
                                                                         TextDecoder.Decode("", 63546), TextDecoder.Decode("", 62833), TextDecoder.Decode("", 58130) & IndexOfSection, "", TextDecoder.Decode("", 62562),
                                                                         TextDecoder.Decode("", 62833), TextDecoder.Decode("", 58558) & IndexOfSection, "", Math.Round(ResistingMoment, ProjectInfo.Style),
                                                                         ProjectInfo.Packaging & TextDecoder.Decode("", 61407) & ProjectInfo.Panel)
                                    Else
                                        ResistingMoment = ForceAtSupport * HorizontalLength / BinaryResources.GetDouble(11) + VerticalLoad * LeverArm + WeightMoment - OverturnMoment - WaterMoment - SeismicMoment
                                    End If

                                    ' ResultantArm is the resisting moment over the vertical sum;
                                    ' for example, 120 over 60 gives 2.0.
                                    Dim ResultantArm As Double = ResistingMoment / VerticalSum
                                    MSEbuilder.Add_FractionSimple(TextDecoder.Decode("", 60939), TextDecoder.Decode("", 62750) & IndexOfSection, "", TextDecoder.Decode("", 62833), TextDecoder.Decode("", 63306) & IndexOfSection,
                                                                  "", "", TextDecoder.Decode("", 58127), TextDecoder.Decode("", 58332) & IndexOfSection, "", "",
                                                                  Math.Round(ResultantArm, BinaryResources.GetInt(2)), ProjectInfo.Panel)

                                    ' Eccentricity is a scaled HorizontalLength minus
                                    ' ResultantArm. It is stored in AuxValue12 for this stage, and
                                    ' the next line reduces the base width by a resource multiple
                                    ' of it to get SigmaMeyerhof.
                                    Dim Eccentricity As Double = HorizontalLength / BinaryResources.GetDouble(11) - ResultantArm
                                    MSEbuilder.Add_TwoParameterSubtract(TextDecoder.Decode("", 62411), TextDecoder.Decode("", 58169) & IndexOfSection, TextDecoder.Decode("", 60989), TextDecoder.Decode("", 61387),
                                                                        TextDecoder.Decode("", 59254), TextDecoder.Decode("", 62750) & IndexOfSection, Math.Round(Eccentricity, BinaryResources.GetInt(2)), ProjectInfo.Panel)
                                    DM.Supports2(IndexOfSection).AuxValue12(SupportIndex) = Eccentricity

                                    Dim SigmaMeyerhof As Double = VerticalSum / (HorizontalLength - BinaryResources.GetDouble(11) * Eccentricity)
                                    MSEbuilder.Add_FractionSimple(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61528) & IndexOfSection, "", TextDecoder.Decode("", 58127), TextDecoder.Decode("", 58332) & IndexOfSection,
                                                                  "", "", TextDecoder.Decode("", 61023), TextDecoder.Decode("", 58169) & IndexOfSection, "", "",
                                                                  Math.Round(SigmaMeyerhof, ProjectInfo.Style + BinaryResources.GetInt(0)), ProjectInfo.Grade)

                                    ' CoverDepth is measured from ZoneTopLevel for layers on this
                                    ' wall. For other walls it is measured from that wall's top,
                                    ' capped by its ground surface on the chosen side. Math.Max
                                    ' floors the depth at the resource value.
                                    Dim TopEL As Double = ZoneTopLevel
                                    If DM.Supports2(IndexOfSection).WallIndex <> StageIndex Then
                                        TopEL = DM.Walls(DM.Supports2(IndexOfSection).WallIndex).Stages(SupportIndex).WallTopActive
                                        If MSE_Wall_Toe_index_Old <= BinaryResources.GetInt(1) Then
                                            TopEL = Math.Min(TopEL, DM.Walls(DM.Supports2(IndexOfSection).WallIndex).Stages(SupportIndex).GetSurfaceELleft())
                                        Else
                                            TopEL = Math.Min(TopEL, DM.Walls(DM.Supports2(IndexOfSection).WallIndex).Stages(SupportIndex).GetMaxSurfaceELright())
                                        End If
                                    End If

                                    Dim CoverDepth As Double = Math.Max(TopEL - AnchorZ, BinaryResources.GetDouble(8))
                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 62572), IndexOfSection, Math.Round(CoverDepth, BinaryResources.GetInt(2)), ProjectInfo.Panel)

                                    ' The quick vertical stress at EndX and the surface level at
                                    ' EndX appear only in the calculation text.
                                    Dim SigmaVQuick As Double = SurfaceCalculations.SVE_QUICK(SupportIndex, EndX, AnchorZ, BoringData, soils, DM, BinaryResources.GetInt(0) <> 0, Envelope, stabilityInfo)
                                    MSEbuilder.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60028) & IndexOfSection, Math.Round(SigmaVQuick, ProjectInfo.Style), ProjectInfo.Grade)
                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 61019), TextDecoder.Decode("", 61027) & IndexOfSection, Math.Round(SurfaceY, BinaryResources.GetInt(2)), ProjectInfo.Panel)
                                    MSEbuilder.Add_SimpleText(TextDecoder.Decode("", 57768))

                                    ' XSurface shifts BaseOffset by the height from AnchorZ to
                                    ' SurfaceY times a resource factor, multiplied by the toe
                                    ' index. The size and direction of the shift therefore follow
                                    ' that index.
                                    Dim XSurface As Double = DM.Supports2(IndexOfSection).BaseOffset + MSE_Wall_Toe_index_Old * (SurfaceY - AnchorZ) * BinaryResources.GetDouble(2)
                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 63716), TextDecoder.Decode("", 58200), Math.Round(XSurface, BinaryResources.GetInt(2)), ProjectInfo.Panel)

                                    ' SlopeAngle is the arctangent, in radians, of the rise from
                                    ' SurfaceY to the ground at XSurface over the horizontal
                                    ' distance from XSurface to a surface point. That point is the
                                    ' left surface X when the toe index is at or below the
                                    ' threshold, and otherwise the first right-surface point.
                                    Dim YSurface As Double = SurfaceCalculations.Y_Surface(SupportIndex, XSurface, bd, WedgeRes, stabilityInfo, BinaryResources.GetInt(1) <> 0)
                                    Dim SlopeAngle As Double = BinaryResources.GetDouble(8)
                                    If MSE_Wall_Toe_index_Old <= BinaryResources.GetInt(1) Then
                                        SlopeAngle = Math.Atan((YSurface - SurfaceY) / (bd.GetSurfaceELleftX() - XSurface))
                                    Else
                                        SlopeAngle = Math.Atan((YSurface - SurfaceY) / (XSurface - bd.RightSurface(BinaryResources.GetInt(1)).X))
                                    End If

                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 59310) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 63328),
                                                               Math.Round(GeometryHelpers.DEG(SlopeAngle), BinaryResources.GetInt(2)), TextDecoder.Decode("", 60798))

                                    ' Coulomb_Ka takes PhiSoil from ActiveSpringsB, the
                                    ' side-dependent DeltaWall and SlopeAngle. The coefficient is
                                    ' passed with CoverDepth to the layer's pressure envelope.
                                    Dim KaCoulomb As Double = EarthPressure.Coulomb_Ka(PhiSoil, DeltaWall, SlopeAngle, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, MSEbuilder)

                                    ' When SlopeAngle differs from the resource value,
                                    ' SigmaAtSupport is scaled by a resource constant plus the
                                    ' sine of the angle before the envelope reads it.
                                    If SlopeAngle <> BinaryResources.GetDouble(8) Then
                                        SigmaAtSupport *= BinaryResources.GetDouble(9) + Math.Sin(SlopeAngle)
                                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 63027), TextDecoder.Decode("", 63695),
                                                                   TextDecoder.Decode("", 63315) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58232) & Math.Round(SigmaAtSupport, BinaryResources.GetInt(2)),
                                                                   TextDecoder.Decode("", 60954))
                                    End If

                                    ' ReturnFromDepth gives the depth factor from CoverDepth,
                                    ' SigmaAtSupport and KaCoulomb. Tmax here is SigmaMeyerhof
                                    ' times that factor, and for layers on this wall it is
                                    ' multiplied by the zone height after the Select.
                                    Dim DepthFactor As Double = PressEnv.ReturnFromDepth(CoverDepth, SigmaAtSupport, KaCoulomb, MSEbuilder, bd.id, ProjectInfo.Panel)

                                    Tmax = SigmaMeyerhof * DepthFactor
                                    MSEbuilder.Add_TwoParameterMultiply(TextDecoder.Decode("", 59980), TextDecoder.Decode("", 58963) & IndexOfSection, GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61528) & IndexOfSection,
                                                                        TextDecoder.Decode("", 63027), TextDecoder.Decode("", 60080), Math.Round(Tmax, ProjectInfo.Style + BinaryResources.GetInt(0)), ProjectInfo.Material)

                                    ' BaseResistance comes from the base RT line, passed as both
                                    ' arguments. The sliding factor lines are printed only when
                                    ' both envelope tests hold; VB's And evaluates both of them.
                                    Dim BaseResistance As Double = RT_LineBaseResistance(BaseLine, BaseLine, SupportIndex)
                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 61579), TextDecoder.Decode("", 61387), Math.Round(BaseResistance, ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                               ProjectInfo.Material & TextDecoder.Decode("", 57528))

                                    If Envelope.Cases(BinaryResources.GetInt(1)).F_Sliding > BinaryResources.GetDouble(8) And
                                       If(Envelope.Cases(BinaryResources.GetInt(1)).F_Sliding = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) Then
                                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 60130), TextDecoder.Decode("", 59553), Math.Round(Envelope.Cases(BinaryResources.GetInt(1)).F_Sliding, BinaryResources.GetInt(2)),
                                                                   TextDecoder.Decode("", 63712))
                                        MSEbuilder.Add_FractionSimple(TextDecoder.Decode("", 61579), TextDecoder.Decode("", 61387), TextDecoder.Decode("", 61579), TextDecoder.Decode("", 61387),
                                                                      TextDecoder.Decode("", 60130), TextDecoder.Decode("", 59553), Math.Round(BaseResistance, ProjectInfo.Style + BinaryResources.GetInt(0)),
                                                                      TextDecoder.Decode("", 58406))
                                    End If

                                    ' AuxValue13 holds the absolute ratio of BaseResistance to
                                    ' TotalHorizontal; for example, 90 over 30 gives 3.0. A
                                    ' TotalHorizontal whose magnitude is at or below the threshold
                                    ' gets one fixed resource value, and a BaseResistance at or
                                    ' below the threshold gets another.
                                    If BaseResistance > BinaryResources.GetDouble(8) Then
                                        If Math.Abs(TotalHorizontal) > BinaryResources.GetDouble(8) Then
                                            DM.Supports2(IndexOfSection).AuxValue13(SupportIndex) = Math.Abs(BaseResistance / TotalHorizontal)
                                        Else
                                            DM.Supports2(IndexOfSection).AuxValue13(SupportIndex) = BinaryResources.GetDouble(88)
                                        End If
                                    Else
                                        DM.Supports2(IndexOfSection).AuxValue13(SupportIndex) = BinaryResources.GetDouble(241)
                                    End If

                                Case 1
                                    MSEbuilder.Add_SimpleText(TextDecoder.Decode("", 63104))

                                    ' Case 1 takes the active thrust between iFixLevel and the
                                    ' anchor node and turns it back into an average stress. It
                                    ' divides by KoAtSupport and by the depth from FixLengthMSE
                                    ' down to AnchorZ, with a resource factor on top.
                                    Dim ThrustA As Double = MSEwall.ActiveLinearPressureThrust(SupportIndex, iFixLevel, EL_Fix_anchoring, MSE_Wall_Toe_index_Old)
                                    Dim SigmaAvg As Double = BinaryResources.GetDouble(11) * ThrustA / (KoAtSupport * (FixLengthMSE - AnchorZ))
                                    ' Zb depends only on the reference height. DtMax combines the
                                    ' depth below FixLengthMSE, Zb and a resource constant.
                                    Dim Zb As Double = ComputeBearingFactorZb(ProjectInfo, MSE_Sliced_Zone_Min, MSEbuilder)
                                    Dim DtMax As Double = ComputeDtMax(FixLengthMSE - AnchorZ, Zb, BinaryResources.GetDouble(469), MSEbuilder)

                                    ' The reference width switches with the unit system; Case 2
                                    ' repeats the same choice.
                                    Dim WidthRef As Double = BinaryResources.GetDouble(97)
                                    If DM.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                                        WidthRef = BinaryResources.GetDouble(470)
                                    End If

                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58127), TextDecoder.Decode("", 60947) & IndexOfSection, Math.Round(ThrustA, ProjectInfo.Style), ProjectInfo.Panel & TextDecoder.Decode("", 59408))
                                    MSEbuilder.Add_FractionOneByTwo(TextDecoder.Decode("", 63027), TextDecoder.Decode("", 58520) & IndexOfSection, TextDecoder.Decode("", 59699), TextDecoder.Decode("", 60947) & IndexOfSection, "",
                                                                    GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58720), "", TextDecoder.Decode("", 60796), "", "",
                                                                    Math.Round(SigmaAvg, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61155))
                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58421), TextDecoder.Decode("", 59376) & IndexOfSection, Math.Round(Zb, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58798))
                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 63134), TextDecoder.Decode("", 59545) & IndexOfSection, Math.Round(DtMax, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62810))
                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58115), TextDecoder.Decode("", 62026), Math.Round(WidthRef, BinaryResources.GetInt(2)), ProjectInfo.Panel)
                                    MSEbuilder.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61068) & IndexOfSection, Math.Round(BottomPressure, ProjectInfo.Style + BinaryResources.GetInt(0)), ProjectInfo.Grade)

                                    ' MSE_Tmax_StiffnessSimple combines BottomPressure,
                                    ' SigmaVAverage, DtMax, SigmaAvg, PhiG, WidthRef and the
                                    ' reference height into Tmax. The zone-height multiplication
                                    ' follows after the Select.
                                    Tmax = MSE_Tmax_StiffnessSimple(BottomPressure, SigmaVAverage, DtMax, SigmaAvg, BinaryResources.GetDouble(9), PhiG, WidthRef, MSE_Sliced_Zone_Min, MSEbuilder, BinaryResources.GetDouble(9))
                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 59980), TextDecoder.Decode("", 58963) & IndexOfSection, Math.Round(Tmax, ProjectInfo.Style), ProjectInfo.Material)

                                Case 2
                                    MSEbuilder.Add_SimpleText(TextDecoder.Decode("", 58109))

                                    ' Case 2 begins like Case 1 with the thrust-based average
                                    ' stress. It then applies face, depth, cohesion and
                                    ' wall-stiffness factors to the extended Tmax routine.
                                    Dim ThrustS As Double = MSEwall.ActiveLinearPressureThrust(SupportIndex, iFixLevel, EL_Fix_anchoring, MSE_Wall_Toe_index_Old)
                                    Dim SigmaAvgS As Double = BinaryResources.GetDouble(11) * ThrustS / (KoAtSupport * (FixLengthMSE - AnchorZ))
                                    Dim FaceFactor As Double = BinaryResources.GetDouble(9)
                                    Dim PhiAtSupport As Double = BinaryResources.GetDouble(8)
                                    Dim CohesionAtSupport As Double
                                    Dim iSupportEL As Integer = WallDesign.Find_iAtEL(MSEwall.RES.EL, DM.Supports2(IndexOfSection).Elevation)
                                    Dim WallIdx As Integer = WedgeRes.MyWallIndex

                                    ' WallEI is looked up for the wall recorded in WedgeRes. It is
                                    ' the main divisor in FacingStiffness below.
                                    Dim WallEI As Double = WallDesign.GetWallEI(stabilityInfo, stabilityInfo.Walls(WallIdx), StageIndex, stabilityInfo.Concrete, stabilityInfo.Steel, DM, BinaryResources.GetInt(1) <> 0)
                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 62342), TextDecoder.Decode("", 57681), Math.Round(WallEI, BinaryResources.GetInt(0)),
                                                               ProjectInfo.Material & TextDecoder.Decode("", 60777) & ProjectInfo.Panel & TextDecoder.Decode("", 63657) & ProjectInfo.Panel)

                                    ' Friction and cohesion at the support come from the active
                                    ' springs when bd.DR_Side is at or below the threshold, and
                                    ' otherwise from the passive springs.
                                    If bd.DR_Side <= BinaryResources.GetInt(1) Then
                                        PhiAtSupport = MSEwall.ActiveSpringsB(iSupportEL).e(SupportIndex)
                                        CohesionAtSupport = MSEwall.ActiveSpringsB(iSupportEL).c(SupportIndex)
                                    Else
                                        PhiAtSupport = MSEwall.PassiveSpringsB(iSupportEL).e(SupportIndex)
                                        CohesionAtSupport = MSEwall.PassiveSpringsB(iSupportEL).c(SupportIndex)
                                    End If

                                    ' Only a battered face changes FaceFactor. FaceBatter takes
                                    ' its sign from DR_Side. KaRankine is only reported.
                                    ' FaceFactor is SigmaAvgS over KaBattered raised to a resource
                                    ' power, and it scales Zb.
                                    If WedgeRes.WallIsInclined Then
                                        Dim FaceBatter As Double = Math.Abs(GeometryHelpers.ToRadians((BinaryResources.GetInt(1) - bd.DR_Side) * WedgeRes.BetaWall))
                                        Dim KaRankine As Double = EarthPressure.Rankine_Ka(PhiAtSupport, BinaryResources.GetInt(0) <> 0)
                                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 63027), TextDecoder.Decode("", 61445), Math.Round(KaRankine, BinaryResources.GetInt(2)),
                                                                   TextDecoder.Decode("", 61320) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60777) & Math.Round(GeometryHelpers.DEG(PhiAtSupport), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60037))

                                        Dim KaBattered As Double = Math.Pow(Math.Cos(PhiAtSupport + FaceBatter), BinaryResources.GetDouble(11)) / (Math.Pow(Math.Cos(FaceBatter), BinaryResources.GetDouble(43)) *
                                                                   Math.Pow(BinaryResources.GetDouble(9) + Math.Sin(PhiAtSupport) / Math.Cos(FaceBatter), BinaryResources.GetDouble(11)))

                                        MSEbuilder.Add_FractionOneByTwo(TextDecoder.Decode("", 63027), TextDecoder.Decode("", 63419),
                                                                        TextDecoder.Decode("", 57941) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63161) & GeometryHelpers.ConfigTextEighteen & TextDecoder.Decode("", 61234),
                                                                        "", TextDecoder.Decode("", 59850), TextDecoder.Decode("", 57941) & GeometryHelpers.ConfigTextEighteen & TextDecoder.Decode("", 61234),
                                                                        "", TextDecoder.Decode("", 61598),
                                                                        TextDecoder.Decode("", 61911) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61771) & GeometryHelpers.ConfigTextEighteen & TextDecoder.Decode("", 61234),
                                                                        "", TextDecoder.Decode("", 59850), Math.Round(KaBattered, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57697))

                                        FaceFactor = Math.Pow(SigmaAvgS / KaBattered, BinaryResources.GetDouble(22))
                                        MSEbuilder.Add_FractionSimple(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 58193), "", TextDecoder.Decode("", 63027), TextDecoder.Decode("", 62912), "", "",
                                                                      TextDecoder.Decode("", 63027), TextDecoder.Decode("", 63419), "", TextDecoder.Decode("", 62478),
                                                                      Math.Round(FaceFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58049))
                                    End If

                                    Dim ZbS As Double = ComputeBearingFactorZb(ProjectInfo, MSE_Sliced_Zone_Min, MSEbuilder)
                                    ' ZbS is rescaled and printed only when FaceFactor has moved
                                    ' from its resource start value, so a vertical face leaves ZbS
                                    ' as ComputeBearingFactorZb returned it.
                                    If FaceFactor <> BinaryResources.GetDouble(9) Then
                                        ZbS *= FaceFactor
                                        MSEbuilder.Add_TwoParameterMultiply(TextDecoder.Decode("", 58421), TextDecoder.Decode("", 62706), TextDecoder.Decode("", 58421), TextDecoder.Decode("", 62706),
                                                                            GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 58193), Math.Round(ZbS, BinaryResources.GetInt(2)),
                                                                            ProjectInfo.Panel & TextDecoder.Decode("", 61299))
                                    End If

                                    ' An option value that matches neither case leaves DtMaxStiff
                                    ' from an earlier layer, or zero before the first, because it
                                    ' is a method-level variable.
                                    Select Case bd.LoadSettings.STIFFNESS_PRESS_OPTION
                                        Case 0
                                            DtMaxStiff = ComputeDtMax(FixLengthMSE - AnchorZ, ZbS, BinaryResources.GetDouble(469), MSEbuilder)
                                        Case BinaryResources.GetInt(0)
                                            ' DepthRatio is the depth below FixLengthMSE over the
                                            ' reference height; for example, 4.0 over 8.0 gives
                                            ' 0.5. Type code 19 selects the steel-strip diagram
                                            ' routine, and any other type selects the geosynthetic
                                            ' one.
                                            Dim DepthRatio As Double = (FixLengthMSE - AnchorZ) / MSE_Sliced_Zone_Min
                                            MSEbuilder.Add_FractionTwoByOne(TextDecoder.Decode("", 59188), "", TextDecoder.Decode("", 61982), TextDecoder.Decode("", 61855), "",
                                                                            TextDecoder.Decode("", 63134), TextDecoder.Decode("", 61075) & IndexOfSection, "", TextDecoder.Decode("", 58115), "", "",
                                                                            Math.Round(DepthRatio, BinaryResources.GetInt(15)), "")
                                            Dim ReinforcementType As Integer = DM.Supports2(IndexOfSection).Type
                                            If ReinforcementType = BinaryResources.GetInt(19) Then
                                                DtMaxStiff = MSE_DTmax_AllenDiagramSteelStrips(DepthRatio, MSEbuilder)
                                            Else
                                                DtMaxStiff = MSE_DTmax_AllenDiagramGeosynthetics(DepthRatio, MSEbuilder)
                                            End If
                                    End Select

                                    Dim WidthRefS As Double = BinaryResources.GetDouble(97)
                                    If DM.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                                        WidthRefS = BinaryResources.GetDouble(470)
                                    End If

                                    ' StiffnessPerHeight divides the layer stiffness by
                                    ' TribHeight. StiffnessFactor raises its ratio to Loaded_RS to
                                    ' a resource exponent chosen by reinforcement type.
                                    Dim StiffnessPerHeight As Double = MSE_Stiffness(DM.Supports2(IndexOfSection), stabilityInfo, MSEbuilder, IndexOfSection) / TribHeight

                                    Dim StiffExponent As Double = BinaryResources.GetDouble(8)
                                    If DM.Supports2(IndexOfSection).Type <> BinaryResources.GetInt(19) Then
                                        StiffExponent = BinaryResources.GetDouble(17)
                                    End If

                                    Dim StiffnessFactor As Double = Math.Pow(StiffnessPerHeight / Loaded_RS, StiffExponent)
                                    MSEbuilder.Add_TwoParameterFractionExtended(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 63685), TextDecoder.Decode("", 59783), TextDecoder.Decode("", 60172) & IndexOfSection,
                                                                                StiffExponent, TextDecoder.Decode("", 59783), TextDecoder.Decode("", 62118), StiffExponent,
                                                                                Math.Round(StiffnessFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58624))

                                    ' CohesionFactor is the exponential of a resource constant
                                    ' times cohesion over BottomPressure. It is computed only when
                                    ' cohesion exceeds the resource value; otherwise it keeps its
                                    ' resource start value.
                                    Dim CohesionFactor As Double = BinaryResources.GetDouble(9)
                                    If CohesionAtSupport > BinaryResources.GetDouble(8) Then
                                        CohesionFactor = Math.Exp(BinaryResources.GetDouble(471) * (CohesionAtSupport / BottomPressure))
                                        MSEbuilder.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 59798),
                                                                   TextDecoder.Decode("", 57744) & GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 59498) & Math.Round(CohesionFactor, BinaryResources.GetInt(2)),
                                                                   TextDecoder.Decode("", 62747))
                                    Else
                                        MSEbuilder.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 59798), TextDecoder.Decode("", 60739), TextDecoder.Decode("", 57897))
                                    End If

                                    Dim WallStiffFactor As Double = BinaryResources.GetDouble(9)
                                    Dim AtmPressure As Double = UnitConversions.GetAtmosphericPressure(ProjectInfo)
                                    Dim StiffCoef As Double = BinaryResources.GetDouble(234)
                                    ' SegmentHeight runs from PrevLevel down to the zone bottom. A
                                    ' value at or below the resource threshold is replaced by a
                                    ' unit-dependent resource value before it enters the
                                    ' FacingStiffness divisor.
                                    Dim SegmentHeight As Double = PrevLevel - MSEwall.RES.EL(iZoneBottom)

                                    MSEbuilder.Add_TwoParameterSubtract(TextDecoder.Decode("", 58426), TextDecoder.Decode("", 61125), Math.Round(PrevLevel, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60620),
                                                                        Math.Round(MSEwall.RES.EL(iZoneBottom), BinaryResources.GetInt(2)), TextDecoder.Decode("", 60069),
                                                                        Math.Round(SegmentHeight, BinaryResources.GetInt(2)), ProjectInfo.Panel)

                                    If SegmentHeight <= BinaryResources.GetDouble(8) Then
                                        If ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then
                                            SegmentHeight = BinaryResources.GetDouble(43)
                                        Else
                                            SegmentHeight = BinaryResources.GetDouble(111)
                                        End If
                                        MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58426), TextDecoder.Decode("", 61125), SegmentHeight, ProjectInfo.Panel & TextDecoder.Decode("", 59423))
                                    End If

                                    ' FacingStiffness has a power of MSE_Sliced_Zone_Min and the
                                    ' atmospheric pressure above the line, and StiffCoef, WallEI
                                    ' and SegmentHeight over MSE_Sliced_Zone_Min below it.
                                    Dim FacingStiffness As Double = BinaryResources.GetDouble(83) * Math.Pow(MSE_Sliced_Zone_Min, BinaryResources.GetDouble(43)) * AtmPressure /
                                                                    (StiffCoef * BinaryResources.GetDouble(95) * WallEI * SegmentHeight / MSE_Sliced_Zone_Min)

                                    MSEbuilder.Add_FractionTwoByTwo(TextDecoder.Decode("", 58127), TextDecoder.Decode("", 63211), TextDecoder.Decode("", 57906), "", TextDecoder.Decode("", 61598),
                                                                    TextDecoder.Decode("", 60359), TextDecoder.Decode("", 60222), "", TextDecoder.Decode("", 62690), TextDecoder.Decode("", 58098), "",
                                                                    TextDecoder.Decode("", 61379), "", "", Math.Round(FacingStiffness, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58707))
                                    MSEbuilder.Add_SimpleText(TextDecoder.Decode("", 62320))

                                    ' WallStiffFactor is a resource constant times Loaded_RG times
                                    ' FacingStiffness over atmospheric pressure, raised to a
                                    ' resource power.
                                    WallStiffFactor = BinaryResources.GetDouble(472) * Math.Pow(Loaded_RG * FacingStiffness / AtmPressure, BinaryResources.GetDouble(286))
                                    MSEbuilder.Add_OneParameterMergeTwoParameterFractionWithExponent(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 59296), TextDecoder.Decode("", 57346), "", "",
                                                                                                     TextDecoder.Decode("", 59931), TextDecoder.Decode("", 63211), TextDecoder.Decode("", 60359),
                                                                                                     TextDecoder.Decode("", 60222), Math.Round(WallStiffFactor, BinaryResources.GetInt(2)),
                                                                                                     TextDecoder.Decode("", 61232), TextDecoder.Decode("", 60818))

                                    ' The extended routine receives the same inputs as Case 1,
                                    ' with the stiffness-based DtMaxStiff and SigmaAvgS, plus
                                    ' FaceFactor, CohesionFactor and WallStiffFactor.
                                    Tmax = MSE_Tmax_StiffnessSimpleExtended(BottomPressure, SigmaVAverage, DtMaxStiff, SigmaAvgS, BinaryResources.GetDouble(9), PhiG, WidthRefS, MSE_Sliced_Zone_Min, MSEbuilder,
                                                                            FaceFactor, CohesionFactor, WallStiffFactor)

                            End Select

                            ' Only layers on this wall are finalised. iZoneTop is re-found at
                            ' PrevLevel and Tmax is multiplied by the zone height. This iZoneTop
                            ' also becomes the top index of the next layer's TribHeight.
                            If DM.Supports2(IndexOfSection).WallIndex = StageIndex Then
                                iZoneTop = WallDesign.Find_iAtEL(SupportWall.RES.EL, PrevLevel)
                                Tmax *= MSEwall.RES.EL(iZoneTop) - MSEwall.RES.EL(iZoneBottom)

                                MSEbuilder.Add_ThreeParameterMerge(TextDecoder.Decode("", 61090), TextDecoder.Decode("", 62298) & IndexOfSection, TextDecoder.Decode("", 61090), TextDecoder.Decode("", 62298) & IndexOfSection,
                                                                   "", "", TextDecoder.Decode("", 59585), Math.Round(MSEwall.RES.EL(iZoneTop), BinaryResources.GetInt(2)) & ProjectInfo.Panel,
                                                                   "", "", TextDecoder.Decode("", 62562), Math.Round(MSEwall.RES.EL(iZoneBottom), BinaryResources.GetInt(2)) & ProjectInfo.Panel,
                                                                   "", "", TextDecoder.Decode("", 57708), Math.Round(Tmax, ProjectInfo.Style), ProjectInfo.Pigment & TextDecoder.Decode("", 60942))

                                ' SoilForce is the soil force on the wall side over the zone
                                ' between iZoneTop and iZoneBottom.
                                Dim SoilForce As Double = SlopeStability.SoilForceOnWallSide(MSEwall, SupportIndex, iZoneTop, iZoneBottom, BinaryResources.GetInt(1) <> 0, MSE_Wall_Toe_index_Old,
                                                                                             BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8))
                                MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 62971), TextDecoder.Decode("", 59730) & IndexOfSection, Math.Round(SoilForce, ProjectInfo.Style), ProjectInfo.Material)

                                ' ReactionFactor compares the reinforcement force over the zone
                                ' with the soil force on the wall there; for example, 30 times 1.5
                                ' over 45 gives 1.0. MultiplySoilReaction then scales MSEwall's
                                ' soil reaction in that zone, changing the wall results that later
                                ' layers read.
                                Dim ReactionFactor As Double = Tmax * MSEwall.Spacing / SoilForce
                                MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58650), TextDecoder.Decode("", 58426), Math.Round(MSEwall.Spacing, BinaryResources.GetInt(2)), ProjectInfo.Panel)
                                MSEbuilder.Add_FractionTwoByOne(TextDecoder.Decode("", 63132), "", TextDecoder.Decode("", 61090), TextDecoder.Decode("", 62298) & IndexOfSection, "",
                                                                TextDecoder.Decode("", 58584), TextDecoder.Decode("", 58426), "", TextDecoder.Decode("", 61090), TextDecoder.Decode("", 59730) & IndexOfSection, "",
                                                                Math.Round(ReactionFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60854))

                                MSEwall.MultiplySoilReaction(SupportIndex, iZoneTop, iZoneBottom, MSE_Wall_Toe_index_Old, ReactionFactor)

                                If F_ExtraMSE <> BinaryResources.GetDouble(9) Then
                                    MSEbuilder.Add_TwoParameterMultiply(TextDecoder.Decode("", 61090), TextDecoder.Decode("", 62298) & IndexOfSection, TextDecoder.Decode("", 61090), TextDecoder.Decode("", 62298) & IndexOfSection,
                                                                        TextDecoder.Decode("", 62573), TextDecoder.Decode("", 60176), Math.Round(Tmax, ProjectInfo.Style),
                                                                        ProjectInfo.Material & TextDecoder.Decode("", 60160))
                                End If

                                ' For the Case 0 method, surcharge comes from LL only in custom
                                ' line mode and otherwise stays at the resource value. Other
                                ' methods read it from MSEwall. It is then added to Tmax.
                                Dim SurchargeOnWall As Double = BinaryResources.GetDouble(8)
                                If MethodType = BinaryResources.GetInt(0) Then
                                    If UseCustomLinemode Then
                                        MSEbuilder.Add_SimpleText(TextDecoder.Decode("", 57373))
                                        MSEbuilder.Add_SimpleText(TextDecoder.Decode("", 60398))
                                        SurchargeOnWall = SlopeStability.SurchargeForceOnWallSide(LL, SupportIndex, iZoneTop, iZoneBottom, BinaryResources.GetInt(1) <> 0, MSE_Wall_Toe_index_Old,
                                                                                                  BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8))
                                    End If
                                Else
                                    MSEbuilder.Add_SimpleText(TextDecoder.Decode("", 57423))
                                    SurchargeOnWall = SlopeStability.SurchargeForceOnWallSide(MSEwall, SupportIndex, iZoneTop, iZoneBottom, BinaryResources.GetInt(1) <> 0, MSE_Wall_Toe_index_Old,
                                                                                              BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8))
                                End If

                                MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58127), TextDecoder.Decode("", 61656) & IndexOfSection, Math.Round(SurchargeOnWall, ProjectInfo.Style),
                                                           ProjectInfo.Pigment & TextDecoder.Decode("", 58685))
                                Tmax += SurchargeOnWall
                                MSEbuilder.Add_TwoParameterAdd(TextDecoder.Decode("", 61090), TextDecoder.Decode("", 62298) & IndexOfSection, TextDecoder.Decode("", 61090), TextDecoder.Decode("", 62298) & IndexOfSection,
                                                               TextDecoder.Decode("", 58127), TextDecoder.Decode("", 61656) & IndexOfSection, Math.Round(Tmax, ProjectInfo.Style), ProjectInfo.Pigment)

                                ' Line loads are checked only when the project has more than the
                                ' resource count. The independent Ifs below set the neighbour
                                ' flags and elevations, and a later test can override an earlier
                                ' one.
                                If DM.LineLoads.Count > BinaryResources.GetInt(1) Then
                                    Dim LineLoadIndex As Integer = -1

                                    If First_Layer = 0 Then
                                        HasPrevLayer = BinaryResources.GetInt(1) <> 0
                                    End If
                                    If First_Layer = Last_Layer Then
                                        HasNextLayer = BinaryResources.GetInt(1) <> 0
                                    End If
                                    If First_Layer > BinaryResources.GetInt(1) Then
                                        HasPrevLayer = BinaryResources.GetInt(0) <> 0
                                        PrevLayerZ = DM.Supports2(StrengthenAnchoring(First_Layer - BinaryResources.GetInt(0))).Elevation
                                    End If
                                    If First_Layer < Last_Layer Then
                                        HasNextLayer = BinaryResources.GetInt(0) <> 0
                                        NextLayerZ = DM.Supports2(StrengthenAnchoring(First_Layer + BinaryResources.GetInt(0))).Elevation
                                    End If

                                    For Each LineLoad As LineLoads.LineLoad In DM.LineLoads
                                        LineLoadIndex += BinaryResources.GetInt(0)
                                        ' Only active loads on this wall count, each evaluated for
                                        ' this layer with its zone and neighbours. Every matching
                                        ' load's force is added to Tmax, while only non-resource
                                        ' values get their own printed line.
                                        If LineLoad.IsOnWall And LineLoad.WallIndex = StageIndex AndAlso LineLoad.IsActive(SupportIndex) Then

                                            Dim LineLoadForce As Double = CDbl(DetermineLineLoadOnMSEreinf(SupportIndex, LineLoad, IndexOfSection, bd, DM, MSE_Wall_Toe_index_Old, Envelope, VrigidID, bFail,
                                                                                                           MSE_SliceRS_active, lineLoadText, TextDecoder.Decode("", 59998), MSEwall, iZoneTop, iZoneBottom,
                                                                                                           DM.Supports2(IndexOfSection).Elevation, HasPrevLayer, PrevLayerZ, HasNextLayer, NextLayerZ))

                                            If LineLoadForce <> BinaryResources.GetDouble(8) Then
                                                MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 60200), TextDecoder.Decode("", 61751) & LineLoad.name, Math.Round(LineLoadForce, ProjectInfo.Style), ProjectInfo.Pigment)
                                            End If

                                            Tmax += LineLoadForce
                                            MSEbuilder.Add_TwoParameterAdd(TextDecoder.Decode("", 61090), TextDecoder.Decode("", 62298) & IndexOfSection, TextDecoder.Decode("", 61090), TextDecoder.Decode("", 62298) & IndexOfSection,
                                                                           TextDecoder.Decode("", 63491), TextDecoder.Decode("", 61751) & LineLoad.name, Math.Round(Tmax, ProjectInfo.Style), ProjectInfo.Pigment)
                                        End If
                                    Next
                                End If

                                ' m turns the horizontal force per width into the force along the
                                ' reinforcement: Tmax times Spacing over the absolute cosine of
                                ' Angle. For example, Tmax 20 with spacing 1.5 at Angle 0 gives
                                ' 30, and a cosine of 0.5 would give 60.
                                DM.Supports2(IndexOfSection).ChildSupports(SupportIndex).m = Tmax * DM.Supports2(IndexOfSection).Spacing / Math.Abs(Math.Cos(GeometryHelpers.ToRadians(DM.Supports2(IndexOfSection).Angle)))

                                MSEbuilder.Add_FractionTwoByOne(TextDecoder.Decode("", 61090), TextDecoder.Decode("", 61325) & IndexOfSection, TextDecoder.Decode("", 61090), TextDecoder.Decode("", 58963) & IndexOfSection, "",
                                                                TextDecoder.Decode("", 62379), TextDecoder.Decode("", 58426), "",
                                                                TextDecoder.Decode("", 57750) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60561), "", "",
                                                                Math.Round(DM.Supports2(IndexOfSection).ChildSupports(SupportIndex).m, ProjectInfo.Style), ProjectInfo.Material)

                                ' The seismic force between the reference level and MidLevel is
                                ' added to m times Spacing, without the cosine division.
                                If Kav_Eq <> BinaryResources.GetDouble(8) Then
                                    Dim EqLayerForce As Double = MSE_RTline_FX_MEQ_Exact(RTline_EQ_Surcharges, SupportIndex, Anchoring_Sliced_SectorB0AA0_SvEq_Kh_Kv, MidLevel, EqLeverArm, AnchorZ)
                                    MSEbuilder.Add_SimpleEqual(TextDecoder.Decode("", 58375), TextDecoder.Decode("", 61502) & IndexOfSection, Math.Round(EqLayerForce, ProjectInfo.Style), ProjectInfo.Pigment)

                                    DM.Supports2(IndexOfSection).ChildSupports(SupportIndex).m += EqLayerForce * DM.Supports2(IndexOfSection).Spacing

                                    MSEbuilder.Add_TwoParameterAdd(TextDecoder.Decode("", 61090), TextDecoder.Decode("", 61325) & IndexOfSection, TextDecoder.Decode("", 61090), TextDecoder.Decode("", 61325) & IndexOfSection,
                                                                   TextDecoder.Decode("", 57839), TextDecoder.Decode("", 59649),
                                                                   Math.Round(DM.Supports2(IndexOfSection).ChildSupports(SupportIndex).m, ProjectInfo.Style), ProjectInfo.Material)
                                End If

                                ' When exporting, the final m, including any seismic part, is
                                ' copied to AxialForces and FxST for this stage.
                                If ExportMSEResisFactors Then
                                    DM.Supports2(IndexOfSection).AxialForces(SupportIndex) = DM.Supports2(IndexOfSection).ChildSupports(SupportIndex).m
                                    DM.Supports2(IndexOfSection).FxST(SupportIndex) = DM.Supports2(IndexOfSection).AxialForces(SupportIndex)
                                End If

                                ' UtilFactor divides a resource constant by F_ExtraMSE, floored
                                ' through Math.Max. The ratio o is UtilFactor times m over the
                                ' child support's n, and it is printed scaled by another resource
                                ' value.
                                Dim UtilFactor As Double = BinaryResources.GetDouble(51) / Math.Max(F_ExtraMSE, BinaryResources.GetDouble(9))
                                DM.Supports2(IndexOfSection).ChildSupports(SupportIndex).o = UtilFactor * DM.Supports2(IndexOfSection).ChildSupports(SupportIndex).m / DM.Supports2(IndexOfSection).ChildSupports(SupportIndex).n

                                MSEbuilder.Add_FractionOneByTwo(GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("", 59637), TextDecoder.Decode("", 57773), TextDecoder.Decode("", 61325) & IndexOfSection, "",
                                                                TextDecoder.Decode("", 62573), TextDecoder.Decode("", 60699), "", TextDecoder.Decode("", 58752), TextDecoder.Decode("", 57776), "",
                                                                Math.Round(DM.Supports2(IndexOfSection).ChildSupports(SupportIndex).o * BinaryResources.GetDouble(88), BinaryResources.GetInt(2)),
                                                                TextDecoder.Decode("", 62081))
                            End If

                            ' PrevLevel moves to this layer's MidLevel for every support,
                            ' including those on other walls, so it becomes the next layer's zone
                            ' top.
                            PrevLevel = MidLevel
                        Next

                        ' The toe X is taken from the last left-surface point or the first
                        ' right-surface point by toe index. If neither test matches, WallToeX
                        ' keeps its default.
                        If MSE_Wall_Toe_index_Old <= BinaryResources.GetInt(1) Then
                            WallToeX = DM.Walls(StageIndex).Stages(SupportIndex).LeftSurface(DM.Walls(StageIndex).Stages(SupportIndex).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                        ElseIf MSE_Wall_Toe_index_Old = BinaryResources.GetInt(0) Then
                            WallToeX = DM.Walls(StageIndex).Stages(SupportIndex).RightSurface(BinaryResources.GetInt(1)).X
                        End If

                        ' With PositiveZero, the base angle is FmseWedge. Otherwise it is the
                        ' ground angle between the toe and a point a resource multiple of the
                        ' reference height away, toward smaller X on the left side and larger X on
                        ' the right. PhiBase comes from the active or passive springs at
                        ' StrengthIndex.
                        Dim BaseAngle As Double = BinaryResources.GetDouble(8)
                        Dim ToeNode As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)

                        If PositiveZero Then
                            BaseAngle = FmseWedge
                            If MSE_Wall_Toe_index_Old <= BinaryResources.GetInt(1) Then
                                PhiBase = MSEwall.ActiveSpringsA(StrengthIndex).e(SupportIndex)
                            ElseIf MSE_Wall_Toe_index_Old = BinaryResources.GetInt(0) Then
                                PhiBase = MSEwall.PassiveSpringsA(StrengthIndex).e(SupportIndex)
                            End If
                        Else
                            Dim FarX As Double
                            If MSE_Wall_Toe_index_Old <= BinaryResources.GetInt(1) Then
                                FarX = WallToeX - BinaryResources.GetDouble(103) * MSE_Sliced_Zone_Min
                                BaseAngle = SurfaceCalculations.SurfaceAngle_X1X2(SupportIndex, WallToeX, FarX, DM.Walls(StageIndex).Stages(SupportIndex), DM.Walls(StageIndex).MyWall, stabilityInfo)
                                PhiBase = MSEwall.ActiveSpringsA(StrengthIndex).e(SupportIndex)
                            ElseIf MSE_Wall_Toe_index_Old = BinaryResources.GetInt(0) Then
                                FarX = WallToeX + BinaryResources.GetDouble(103) * MSE_Sliced_Zone_Min
                                BaseAngle = SurfaceCalculations.SurfaceAngle_X1X2(SupportIndex, WallToeX, FarX, DM.Walls(StageIndex).Stages(SupportIndex), DM.Walls(StageIndex).MyWall, stabilityInfo)
                                PhiBase = MSEwall.PassiveSpringsA(StrengthIndex).e(SupportIndex)
                            End If
                        End If

                        ' ToeNode sits at the toe X and the active wall bottom. It is the origin
                        ' of the failure ray tested against each layer below.
                        ToeNode.X = WallToeX
                        ToeNode.Y = bd.WallBottomActive

                        ' ActiveWidth has the same form as BetaYfixMin, built from the reference
                        ' height and BaseAngle. It sets the active length rule for the resource-19
                        ' reinforcement type.
                        Dim ActiveWidth As Double = MSE_Sliced_Zone_Min + Math.Tan(BaseAngle) * BinaryResources.GetDouble(5) * MSE_Sliced_Zone_Min / (
                                                    BinaryResources.GetDouble(9) - BinaryResources.GetDouble(5) * Math.Tan(BaseAngle))

                        ' FailureAngle is a resource constant plus or minus a fraction of PhiBase,
                        ' chosen by the toe index. It is the direction of the ray from ToeNode.
                        Dim FailureAngle As Double
                        If MSE_Wall_Toe_index_Old > BinaryResources.GetInt(1) Then
                            FailureAngle = BinaryResources.GetDouble(12) + PhiBase / BinaryResources.GetDouble(11)
                        Else
                            FailureAngle = BinaryResources.GetDouble(393) - PhiBase / BinaryResources.GetDouble(11)
                        End If

                        ' Only supports on this wall get an active length. SurfaceEL is taken from
                        ' the left ground unless the toe index equals GetInt(0), and LayerDepth is
                        ' measured from it.
                        For Each LayerIndex As Integer In StrengthenAnchoring
                            If DM.Supports2(LayerIndex).WallIndex = StageIndex Then
                                Dim SurfaceEL As Double = bd.GetSurfaceELleft()
                                If MSE_Wall_Toe_index_Old = BinaryResources.GetInt(0) Then
                                    SurfaceEL = bd.GetSurfaceELright()
                                End If
                                Dim LayerDepth As Double = SurfaceEL - DM.Supports2(LayerIndex).Elevation
                                Dim ActiveLength As Double = BinaryResources.GetDouble(3)

                                ' The resource-19 type takes a scaled ActiveWidth at shallow depth
                                ' and a depth-reduced value below. Types in the resource-20 range
                                ' intersect the failure ray with the reinforcement segment. Any
                                ' other type keeps the resource start value.
                                Select Case DM.Supports2(LayerIndex).Type
                                    Case BinaryResources.GetInt(19)
                                        If LayerDepth <= BinaryResources.GetDouble(17) * ActiveWidth Then
                                            ActiveLength = BinaryResources.GetDouble(5) * ActiveWidth
                                        Else
                                            ActiveLength = BinaryResources.GetDouble(5) * ActiveWidth * (ActiveWidth - LayerDepth) / (BinaryResources.GetDouble(17) * ActiveWidth)
                                        End If
                                    Case BinaryResources.GetInt(20) To BinaryResources.GetInt(20) + BinaryResources.GetInt(0)
                                        Dim StartNode As New NodeTools.Node(BinaryResources.GetInt(1) <> 0) With {.X = DM.Supports2(LayerIndex).BaseOffset, .Y = DM.Supports2(LayerIndex).Elevation}
                                        Dim EndNode As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                                        ' EndNode projects the full length Lfree plus Lfix from
                                        ' BaseOffset back and down by the cosine and sine of
                                        ' Angle. With Angle 0 it stays at the layer elevation.
                                        EndNode.X = DM.Supports2(LayerIndex).BaseOffset - (DM.Supports2(LayerIndex).Lfree + DM.Supports2(LayerIndex).Lfix) * Math.Cos(GeometryHelpers.ToRadians(DM.Supports2(LayerIndex).Angle))
                                        EndNode.Y = DM.Supports2(LayerIndex).Elevation - (DM.Supports2(LayerIndex).Lfree + DM.Supports2(LayerIndex).Lfix) * Math.Sin(GeometryHelpers.ToRadians(DM.Supports2(LayerIndex).Angle))
                                        Dim CrossNode As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                                        ' The active length is the distance from the layer's start
                                        ' to the point where the ray crosses it. If the ray misses
                                        ' the segment, ActiveLength keeps its resource start
                                        ' value.
                                        If GeometryHelpers.VectorLineSegmentIntersect(ToeNode, FailureAngle, StartNode, EndNode, CrossNode, BinaryResources.GetInt(0) <> 0) Then
                                            ActiveLength = GeometryHelpers.Node_Distance(StartNode, CrossNode)
                                        End If
                                End Select

                                ' The result is stored in ChildSupports.l for this stage,
                                ' alongside the m and o written in the layer loop.
                                DM.Supports2(LayerIndex).ChildSupports(SupportIndex).l = ActiveLength
                            End If
                        Next

                    End If
                End If
            End If

        End Sub

    End Class

End Module
