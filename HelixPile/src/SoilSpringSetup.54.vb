Partial Module SoilSpringSetup
    ' Defaults of the wedge search as the twin routine (SoilSpringSetup.51) takes them: the start and end
    ' factors that WedgeSettings.MaxDepth and MaxDepthFactor default to, and the limit ratio of a wedge
    ' pressure to the at-rest (or passive) pressure (its LimitWaterPressure).
    Private ReadOnly LB_SLOPE_KSAI0 As Double = BinaryResources.GetDouble(234)
    Private ReadOnly UB_SLOPE_KSAI0 As Double = BinaryResources.GetDouble(50)
    ''' <summary>
    ''' Used as Min_Nra_v when WedgeSettings.m is set. The first wedge force is spread over a ramp
    ''' of nodes only when its one-segment pressure exceeds this ratio times DS.AtRestV (left side)
    ''' or DS.ResultsRa (right side).
    ''' </summary>
    Private ReadOnly DEFAULT_MIN_RATIO_JSOIL As Double = BinaryResources.GetDouble(43)
    ''' <summary>
    ''' Finds, for each node below the ground next to the wall, the largest force a trial planar
    ''' wedge reaching the ground surface produces, and turns those forces into the spring pressure
    ''' n of DS. Direction -1 searches to the left and writes ActiveSprings; Direction 1 searches to
    ''' the right, and the scaling branch below writes PassiveSprings for any Direction other than
    ''' -1. SVE pressures with Rankine coefficients give the shape of the profile, and the wedge
    ''' forces set its size. DS springs are changed in place.
    ''' </summary>
    Public Sub Calculate_ActiveP_Slope_Wall_WithActiveCFS(ByVal SDn As Integer, ByVal Direction As Integer, ByRef DS As WallAnalysis.WallSolver, ByRef ActiveP As FlowBoundaryHelpers.AnalysisOptions, ByRef RankineActiveWedgeState As StageListHelpers.StageSettings, ByRef RankineActiveRegionState As StageListHelpers.StageSettings, ByRef SOFTWARE_Analysis_Used As BoringHelpers.Boring, ByVal ConsiderWallBase As Boolean, ByRef RANKINE_Ka As Double(), ByRef Calculate_ActivePressure As Integer, ByRef WALLS As List(Of EarthPressure.SoilLayer2), ByRef LoadDirectionReverse As SoilCodeDefaults.SoilCodeSet, ByRef ModelReverseCoordinate As SummaryTableBuilder.DesignSection, ByRef Is_AutoDetection_Ka As Boolean, ByRef TextBox_CurrentProcess As TextBox, ByRef IsLevelSurface As Boolean, ByRef ActivePressureZone As WallAnalysis.RetainingWall, ByRef DockingControl_ErrorMessage As FileUtilities.LogFile, ByRef LoadingState As CountryLookup.ProjectModel, ByRef iWarning As Integer, ByRef iError As Integer, Optional ByVal Is_Analysis_Active_Through_MergeError_Iterations As Boolean = False, Optional ByVal Is_Update_StateWarning_FoundMergeError As Boolean = False)

        ' Offset from the wall to the best trial point of the latest node searched. It is declared
        ' outside every loop, so it carries from one node to the next, and into a rerun, where it
        ' bounds the next node's search.
        Dim BestX_Kdi As Double
        Dim HLW As Double
        Dim HRW As Double
        ' PMIN and PMAX are filled by SetGroundSurfaceArray below and then passed unchanged to
        ' every wedge analysis of this call.
        Dim PMIN As Double()
        Dim PMAX As Double()
        Dim P_LevelGroundLeft As Double
        Dim P_LevelGroundRight As Double
        Dim i As Integer
        Dim messageWrite As String

        ' Runs once, or twice when the auto-detection check at the end turns Is_AutoDetection_Ka
        ' off and restarts. The second pass can't restart again, because the flag is then False.
        Do
            ' Read again at the start of each pass; the per-node arrays are sized from it, with
            ' indices 0 to NodeCount.
            Dim nlayer As Integer = DS.NodeCount()
            Dim Depth As Double
            Dim Pp As Double
            Dim X_ActivePressure As Double
            Dim Activefunc As Double
            Dim ka0, ka As Double
            Dim iSetback As Integer
            Dim Xi As Double
            ' Holds, per node, the largest wedge force found; iBestX_Kdi holds the offset where
            ' that force occurred. Nodes down to the setback node stay zero.
            Dim iBestWedgeX(nlayer) As Double
            Dim iBestX_Kdi(nlayer) As Double
            ' In auto-detection mode the scan of a node stops once 21 trials have come out below
            ' the current best. iCur is not reset when a new best is found, so this is the total
            ' of lower trials, not a run of them.
            Dim ksam_Set As Integer = 21
            Dim iCur As Integer

            Dim MinKsai As Double = LB_SLOPE_KSAI0
            Dim MaxKsai As Double = UB_SLOPE_KSAI0

            ' The settings fields MaxDepth and MaxDepthFactor give the near and far factors. A
            ' zero near factor falls back to LB_SLOPE_KSAI0, and the far factor is raised to at
            ' least the near one, so the pair 3 and 2 becomes 3 and 3.
            MinKsai = RankineActiveWedgeState.WedgeSettingsData.MaxDepth
            MaxKsai = RankineActiveWedgeState.WedgeSettingsData.MaxDepthFactor
            If (MinKsai = 0.0) Then MinKsai = LB_SLOPE_KSAI0
            MaxKsai = Math.Max(MaxKsai, MinKsai)

            ' Writes an empty line to the log, separating this run's messages from earlier ones.
            If DockingControl_ErrorMessage IsNot Nothing Then
                messageWrite = ("")
                DockingControl_ErrorMessage.WriteMSG(messageWrite)
            End If

            ' HLW and HRW are the water elevations left and right of the wall at DS.RES.x; HLW
            ' feeds the left-side pressures and HRW the right-side ones below.
            Call RankineActiveWedgeState.GetLeftRightWaterElev(HLW, HRW, DS.RES.x)


            Dim Default_KsaiMin_Use As Boolean = False

            ' Kept so that, with auto-detection off, each node starts again from the configured
            ' factors; the retry loop below widens MinKsai and MaxKsai.
            Dim IniMinKsai As Double = MinKsai
            Dim InitMaxKsai As Double = MaxKsai


            Dim AUTO_T As New SlopeStability2.SlopeSearchSettings

            ' Both branches zero the same four limits, so Direction makes no difference to AUTO_T
            ' at this point.
            If (Direction <= 0) Then
                AUTO_T.AUTO_XLmin = 0.0
                AUTO_T.AUTO_XLmax = 0.0
                AUTO_T.AUTO_XRmax = 0.0
                AUTO_T.AUTO_XRmin = 0.0
            Else
                AUTO_T.AUTO_XLmax = 0.0
                AUTO_T.AUTO_XLmin = 0.0
                AUTO_T.AUTO_XRmin = 0.0
                AUTO_T.AUTO_XRmax = 0.0
            End If


            Call SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(SDn, ModelReverseCoordinate, PMIN, PMAX, False)


            Dim OutOfPlane As New WallAnalysis2.ActiveSurfaceAnalyzer
            ' The analyzer is created once and reused for every trial. Its BottomElevation and
            ' CenterY, read right after the limits are set, are passed to each analysis as the
            ' lower and upper bounds.
            Call OutOfPlane.SetOutOfPlane3Dlimits(SDn, ModelReverseCoordinate.Walls(0).MyWall, ModelReverseCoordinate, AUTO_T, LoadingState)
            Dim OutOfPlaneMin As Double = OutOfPlane.BottomElevation
            Dim OutOfPlaneMax As Double = OutOfPlane.CenterY


            ' Auto search is switched on only after SetOutOfPlane3Dlimits has used AUTO_T.
            AUTO_T.AUTO_Use = True
            AUTO_T.Type = 1


            ' Direction 1 searches wedges to the right of the wall and -1 to the left. Any other
            ' value skips the search and leaves every wedge force zero.
            If (Direction = 1) Then
                ' iSetback is the node at the elevation of the right surface's first point,
                ' clamped to 0. Wedges are tried only for nodes below it, and each wedge height is
                ' measured from its elevation.
                iSetback = WallDesign.Find_iAtEL(DS, RankineActiveWedgeState.RightSurface(0).Y)
                iSetback = Math.Max(iSetback, 0)
                For i = 0 To iSetback : iBestWedgeX(i) = 0.0 : Next
                If (iSetback < DS.NodeCount()) Then
                    For i = (iSetback + 1) To DS.NodeCount()


                        ' With auto-detection on, factors widened at one node carry over to all
                        ' deeper nodes.
                        If (Is_AutoDetection_Ka = False) Then MinKsai = IniMinKsai : MaxKsai = InitMaxKsai


                        ' Retry loop for node i: it scans once and scans again with wider factors
                        ' only when the best lies on the far bound.
                        Do
                            iCur = 0
                            iBestWedgeX(i) = 0.0
                            X_ActivePressure = 0.0
                            ' The step between trial offsets is a tenth of the wedge height,
                            ' capped at 1. A wedge 4 high steps 0.4, and one 15 high steps 1.
                            Activefunc = Math.Min(1.0, 0.1 * (DS.RES.EL(iSetback) - DS.RES.EL(i)))


                            ' Near bound = height × MinKsai × tan(45° − φ/2), with φ taken from
                            ' e(SDn) in radians. For height 4, factor 1 and φ = 30° this is 4 ×
                            ' 0.577 = 2.31; a MaxKsai of 2 gives a far bound of 4.62 on the next
                            ' line.
                            ka = (DS.RES.EL(iSetback) - DS.RES.EL(i)) * MinKsai * Math.Tan(45.0 * (Math.PI / 180) - DS.PassiveSpringsB(i).e(SDn) / 2.0)


                            ka0 = (DS.RES.EL(iSetback) - DS.RES.EL(i)) * MaxKsai * Math.Tan(45.0 * (Math.PI / 180) - DS.PassiveSpringsB(i).e(SDn) / 2.0)
                            ' Past node 5 the far bound is at least 7.6 times the best offset
                            ' found for the node above.
                            If (i > 5) Then
                                ka0 = Math.Max(ka0, BestX_Kdi * 7.6)
                            End If


                            ' More than 21 nodes below the setback, auto-detection centres the
                            ' window on the previous best. With best 10 and height 3, the near
                            ' bound is max(10 − 4.5, 4.5) = 5.5 and the far bound is 10 + 15 = 25.
                            If (Is_AutoDetection_Ka = True And (i > (iSetback + 21))) Then
                                ka = Math.Max(BestX_Kdi - 1.5 * (DS.RES.EL(iSetback) - DS.RES.EL(i)), 1.5 * (DS.RES.EL(iSetback) - DS.RES.EL(i)))
                                ka0 = BestX_Kdi + 5 * (DS.RES.EL(iSetback) - DS.RES.EL(i))
                            End If

                            ' The step is zero only when node i lies at the setback elevation
                            ' (zero height). A zero Step would never advance the For loop, so the
                            ' step becomes 1.5 × ActivePressureZone.L.
                            If (Activefunc = 0.0) Then
                                Activefunc = 1.5 * ActivePressureZone.L
                                If (ka0 = ka) Then
                                    If (ka0 = DS.RES.x) Then ka0 = RankineActiveWedgeState.RightSurface(0).X + 0.05
                                    If (ka = DS.RES.x) Then ka0 = RankineActiveWedgeState.RightSurface(0).X + 2.3 * ActivePressureZone.L
                                End If
                            End If
                            iCur = 0



                            ' Scans from the far offset back toward the wall with a negative step.
                            ' If the far bound is below the near bound, no trial runs and the node
                            ' keeps zero force.
                            For Xi = (RankineActiveWedgeState.RightSurface(0).X + ka0) To (RankineActiveWedgeState.RightSurface(0).X + ka) Step (-Activefunc)
                                Dim OBJ_SFLine = New SurfaceLineModule.SurfaceLine
                                ReDim OBJ_SFLine.Points(1)
                                ' The trial line runs from the wall point at the node's elevation
                                ' to the ground at Xi, whose elevation Y_SurfaceGeneral supplies.
                                OBJ_SFLine.Points(0) = New GraphDrawing2.DataPoint With {.X = RankineActiveWedgeState.RightSurface(0).X, .Y = DS.RES.EL(i)}
                                OBJ_SFLine.Points(1) = New GraphDrawing2.DataPoint With {.X = Xi, .Y = SurfaceCalculations.Y_SurfaceGeneral(SDn, Xi, ModelReverseCoordinate, LoadingState)}


                                Dim ANALYSIS_Method As New SlopeStability2.SlopeAnalysis
                                Dim SearchSettings As New WallAnalysis2.AnalysisSettings
                                ' A new settings object is built for each trial, so nothing from
                                ' one trial's search settings reaches the next.
                                SearchSettings.LayerCount = 4


                                SearchSettings.SetCriticalSearchSettings(OutOfPlane, OBJ_SFLine.Points(0).Y, RankineActiveWedgeState.RightSurface(0).Y, 1, RankineActiveWedgeState.RightSurface(0).X, ModelReverseCoordinate.ProjectInfo)
                                ' Runs the wedge analysis for this single trial line in direction
                                ' 1; only BestForce is read from the analyzer afterwards.
                                Call OutOfPlane.AnalyzeActiveSurfaceAutoIterationFull(SDn, ModelReverseCoordinate, LoadDirectionReverse, 1, SOFTWARE_Analysis_Used, WALLS, iError, ANALYSIS_Method, TextBox_CurrentProcess, iWarning, IsLevelSurface, PMIN, PMAX, False, OutOfPlaneMin, OutOfPlaneMax, Nothing, False, False, Default_KsaiMin_Use, True, OBJ_SFLine, DockingControl_ErrorMessage, False, LoadingState, Is_Analysis_Active_Through_MergeError_Iterations, Is_Update_StateWarning_FoundMergeError)



                                X_ActivePressure = OutOfPlane.BestForce


                                ' Only a strictly larger force replaces the node's best. On equal
                                ' forces the earlier trial, the one farther from the wall, is
                                ' kept.
                                If (X_ActivePressure > iBestWedgeX(i)) Then

                                    ' UnitConversions.ProjectName is overwritten here and used as
                                    ' the text buffer for the progress line sent to the text box
                                    ' and the log.
                                    UnitConversions.ProjectName = "ksai=" & SDn & ",EL=" & DS.RES.EL(i) & " ,ETA=" & Math.Round(Xi, 4) & ",EQ=" & X_ActivePressure & vbNewLine
                                    UnitConversions.Update_TXTbox(TextBox_CurrentProcess, UnitConversions.ProjectName)

                                    If (DockingControl_ErrorMessage IsNot Nothing) Then
                                        messageWrite = (UnitConversions.ProjectName)
                                        DockingControl_ErrorMessage.WriteMSG(messageWrite)
                                    End If

                                    iBestWedgeX(i) = X_ActivePressure
                                    ' Stored as an offset from the right surface's first x, the
                                    ' same measure as ka and ka0, so the far-bound test below can
                                    ' compare them.
                                    BestX_Kdi = Xi - RankineActiveWedgeState.RightSurface(0).X
                                    iBestX_Kdi(i) = BestX_Kdi
                                End If


                                If (Is_AutoDetection_Ka = True) Then
                                    If (X_ActivePressure < iBestWedgeX(i)) Then iCur = iCur + 1
                                    If (iCur = ksam_Set) Then Exit For
                                End If
                            Next
                            ' With UsePolygon, a best offset equal to the far bound (to 6
                            ' decimals) means the force was still rising at the edge of the
                            ' window. The factors then grow by 1 and 0.5 and the node is scanned
                            ' again, so 1 and 3 become 2 and 3.5. Once MaxKsai reaches 70, the
                            ' node is accepted as it is.
                            If (RankineActiveWedgeState.WedgeSettingsData.UsePolygon = True) Then
                                If (Math.Round(BestX_Kdi, 6) = Math.Abs(Math.Round(ka0, 6))) Then
                                    MinKsai = MinKsai + 1.0
                                    MaxKsai = MaxKsai + 0.5
                                    If (MaxKsai < 70) Then
                                        UnitConversions.ProjectName = "ksai=" & SDn & ",EL=" & DS.RES.EL(i) & " ,ETA=" & Math.Round(BestX_Kdi, 4) & ",EQ=" & X_ActivePressure & vbNewLine
                                        If (DockingControl_ErrorMessage IsNot Nothing) Then
                                            messageWrite = (UnitConversions.ProjectName)
                                            DockingControl_ErrorMessage.WriteMSG(messageWrite)
                                        End If

                                        UnitConversions.ProjectName = "ksai0min =" & Math.Round(MinKsai, 3) & ",ksai0max =" & Math.Round(MaxKsai, 3)
                                        If (DockingControl_ErrorMessage IsNot Nothing) Then
                                            messageWrite = (UnitConversions.ProjectName)
                                            DockingControl_ErrorMessage.WriteMSG(messageWrite)
                                        End If

                                        Continue Do
                                    End If
                                    Exit Do
                                End If
                            End If


                            ' Clears the progress box once the node is settled.
                            If (TextBox_CurrentProcess IsNot Nothing) Then TextBox_CurrentProcess.Text = ""

                            ' Without a retry, the loop is left after a single scan.
                            Exit Do
                        Loop
                    Next
                End If
            ElseIf (Direction = -1) Then
                ' On the left, the setback node is at the elevation of the left surface's last
                ' point, and the bound factors use φ of ActiveSpringsB.
                iSetback = WallDesign.Find_iAtEL(DS, RankineActiveWedgeState.LeftSurface(UBound(RankineActiveWedgeState.LeftSurface)).Y)
                iSetback = Math.Max(iSetback, 0)
                For i = 0 To iSetback : iBestWedgeX(i) = 0.0 : Next
                If (iSetback < DS.NodeCount()) Then
                    For i = (iSetback + 1) To DS.NodeCount()


                        If (Is_AutoDetection_Ka = False) Then MinKsai = IniMinKsai : MaxKsai = InitMaxKsai


                        Do
                            iBestWedgeX(i) = 0.0
                            X_ActivePressure = 0.0
                            Activefunc = Math.Min(1.0, 0.1 * (DS.RES.EL(iSetback) - DS.RES.EL(i)))
                            ka = (DS.RES.EL(iSetback) - DS.RES.EL(i)) * MinKsai * Math.Tan(45.0 * (Math.PI / 180) - DS.ActiveSpringsB(i).e(SDn) / 2.0)


                            ka0 = (DS.RES.EL(iSetback) - DS.RES.EL(i)) * MaxKsai * Math.Tan(45.0 * (Math.PI / 180) - DS.ActiveSpringsB(i).e(SDn) / 2.0)
                            ' Unlike on the right, the 7.6 times rule applies here only with
                            ' auto-detection on.
                            If (i > 5) Then
                                If (Is_AutoDetection_Ka = True) Then
                                    ka0 = Math.Max(ka0, BestX_Kdi * 7.6)
                                End If
                            End If
                            iCur = 0


                            If (Is_AutoDetection_Ka = True And (i > (iSetback + 21))) Then
                                ka = Math.Max(BestX_Kdi - 1.5 * (DS.RES.EL(iSetback) - DS.RES.EL(i)), 1.5 * (DS.RES.EL(iSetback) - DS.RES.EL(i)))
                                ka0 = BestX_Kdi + 5 * (DS.RES.EL(iSetback) - DS.RES.EL(i))
                            End If


                            ' Same zero-height guard as on the right, using 1.5 × DS.RES.L as the
                            ' step.
                            If (Activefunc = 0.0) Then Activefunc = 1.5 * DS.RES.L


                            If (ka0 = ka And ka0 = DS.RES.x) Then
                                If (ka0 = DS.RES.x) Then ka0 = DS.RES.x - 0.05
                                If (ka = DS.RES.x) Then ka0 = DS.RES.x - 2.3 * DS.RES.L
                            End If


                            BestX_Kdi = DS.RES.x - (ka0 + ka) / 2.0


                            ' Offsets here are measured leftward from DS.RES.x, so Xi rises from
                            ' the far point to the near one with a positive step.
                            For Xi = (DS.RES.x - ka0) To (DS.RES.x - ka) Step (Activefunc)
                                Dim OBJ_SFLine = New SurfaceLineModule.SurfaceLine
                                ReDim OBJ_SFLine.Points(1)
                                ' The left-side line starts at the ground point and ends at the
                                ' wall point, the reverse order of the right side.
                                OBJ_SFLine.Points(0) = New GraphDrawing2.DataPoint With {.X = Xi, .Y = SurfaceCalculations.Y_SurfaceGeneral(SDn, Xi, ModelReverseCoordinate, LoadingState)}
                                OBJ_SFLine.Points(1) = New GraphDrawing2.DataPoint With {.X = DS.RES.x, .Y = DS.RES.EL(i)}


                                Dim ANALYSIS_Method As New SlopeStability2.SlopeAnalysis
                                Dim SearchSettings As New WallAnalysis2.AnalysisSettings
                                SearchSettings.LayerCount = 4


                                SearchSettings.SetCriticalSearchSettings(OutOfPlane, OBJ_SFLine.Points(0).Y, RankineActiveWedgeState.RightSurface(0).Y, 1, RankineActiveWedgeState.RightSurface(0).X, ModelReverseCoordinate.ProjectInfo)
                                ' Same analysis as on the right, run in direction -1.
                                Call OutOfPlane.AnalyzeActiveSurfaceAutoIterationFull(SDn, ModelReverseCoordinate, LoadDirectionReverse, -1, SOFTWARE_Analysis_Used, WALLS, iError, ANALYSIS_Method, TextBox_CurrentProcess, iWarning, IsLevelSurface, PMIN, PMAX, False, OutOfPlaneMin, OutOfPlaneMax, Nothing, False, False, Default_KsaiMin_Use, True, OBJ_SFLine, DockingControl_ErrorMessage, False, LoadingState, Is_Analysis_Active_Through_MergeError_Iterations, Is_Update_StateWarning_FoundMergeError)

                                X_ActivePressure = OutOfPlane.BestForce


                                If (X_ActivePressure > iBestWedgeX(i)) Then

                                    UnitConversions.ProjectName = "ksai=" & SDn & ",EL=" & DS.RES.EL(i) & " ,ETA=" & Math.Round(Xi, 4) & ",EQ=" & X_ActivePressure & vbNewLine
                                    UnitConversions.Update_TXTbox(TextBox_CurrentProcess, UnitConversions.ProjectName)

                                    If (DockingControl_ErrorMessage IsNot Nothing) Then
                                        messageWrite = (UnitConversions.ProjectName)
                                        DockingControl_ErrorMessage.WriteMSG(messageWrite)
                                    End If

                                    iBestWedgeX(i) = X_ActivePressure
                                    ' Offset from DS.RES.x, positive to the left.
                                    BestX_Kdi = DS.RES.x - Xi
                                    iBestX_Kdi(i) = BestX_Kdi
                                End If


                                If (Is_AutoDetection_Ka = True) Then
                                    If (X_ActivePressure < iBestWedgeX(i)) Then iCur = iCur + 1
                                    If (iCur = ksam_Set) Then Exit For
                                End If

                                ' The progress box is cleared after every trial here, not once per
                                ' node as on the right.
                                If (TextBox_CurrentProcess IsNot Nothing) Then TextBox_CurrentProcess.Text = ""
                            Next


                            If (RankineActiveWedgeState.WedgeSettingsData.UsePolygon = True) Then


                                ' A retry needs a positive best force. MaxKsai is tested before it
                                ' is increased, so a factor of 69.5 still gets one more scan at
                                ' 70.
                                If (Math.Round(BestX_Kdi, 6) = Math.Abs(Math.Round(ka0, 6)) And iBestWedgeX(i) > 0.0) Then
                                    If (MaxKsai < 70) Then
                                        MinKsai = MinKsai + 1.0
                                        MaxKsai = MaxKsai + 0.5
                                        UnitConversions.ProjectName = "ksai=" & SDn & ",EL=" & DS.RES.EL(i) & " ,ETA=" & Math.Round(BestX_Kdi, 4) & ",EQ=" & X_ActivePressure & vbNewLine

                                        If (DockingControl_ErrorMessage IsNot Nothing) Then
                                            messageWrite = (UnitConversions.ProjectName)
                                            DockingControl_ErrorMessage.WriteMSG(messageWrite)
                                        End If

                                        UnitConversions.ProjectName = "ksai0min =" & Math.Round(MinKsai, 3) & ",ksai0max =" & Math.Round(MaxKsai, 3)
                                        If (DockingControl_ErrorMessage IsNot Nothing) Then
                                            messageWrite = (UnitConversions.ProjectName)
                                            DockingControl_ErrorMessage.WriteMSG(messageWrite)
                                        End If

                                        Continue Do
                                    End If
                                End If
                            End If

                            Exit Do
                        Loop
                    Next i
                End If
            End If

            ' The final Done line is written only for runs with fixed bounds, more than 54 nodes
            ' and SDn of 3 or more.
            If (Is_AutoDetection_Ka = False AndAlso (DS.NodeCount() > 54 And (SDn < 3) = False)) Then
                UnitConversions.ProjectName = ("-------- Done")
                UnitConversions.Update_TXTbox(TextBox_CurrentProcess, UnitConversions.ProjectName)
                If (DockingControl_ErrorMessage IsNot Nothing) Then
                    messageWrite = (UnitConversions.ProjectName)
                    DockingControl_ErrorMessage.WriteMSG(messageWrite)
                End If

            End If


            ' Where a node's force drops below the node above, it becomes the mean of its two
            ' neighbours, so 10, 8, 14 gives 12 in the middle. This is a single pass that uses the
            ' next node's unadjusted value, and the last node is not tested.
            For i = 1 To (DS.NodeCount() - 1)
                If (iBestWedgeX(i) < iBestWedgeX(i - 1)) Then : iBestWedgeX(i) = (iBestWedgeX(i - 1) + iBestWedgeX(i + 1)) / 2.0 : End If
            Next


            Call Drive_Ka(SDn, DS, Direction)

            ' Arrays sized 0 to NodeCount. Index 0 is never filled by the pressure loops, so it
            ' stays zero.
            Dim Q(DS.NodeCount()) As Double
            Dim PpLeftTemp(DS.NodeCount()) As Double
            Dim PpTemp(DS.NodeCount()) As Double
            Dim PAPrime(DS.NodeCount()) As Double
            Dim PLPrime(DS.NodeCount()) As Double
            Dim BasemenSpace As New StageListHelpers.StageSettings
            Dim sinPhiLeft(DS.NodeCount()) As Double
            Dim sinPhi(DS.NodeCount()) As Double
            Dim Pp_KpH_Temp(DS.NodeCount()) As Double
            Dim PP_lower As Double
            Dim dPpx As Double
            ' Direction 0 or -1 builds the profile on the left with ActiveSprings, DS.RES.x and
            ' HLW. Direction 1 builds it on the right with PassiveSprings, the wall's right face
            ' (X + WallWidth) and HRW.
            If (Direction <= 0) Then
                Pp = RankineActiveWedgeState.LeftSurface(UBound(RankineActiveWedgeState.LeftSurface)).Y
                ' When the active wall top is below the left ground level, ActiveP_LevelGround
                ' gives a single force that is added below to Q from node bc down.
                If (RankineActiveWedgeState.WallTopActive < Pp) Then P_LevelGroundLeft = ActiveP_LevelGround(SDn, RankineActiveWedgeState.LeftSurface(UBound(RankineActiveWedgeState.LeftSurface)).X, Pp, RankineActiveWedgeState.WallTopActive, 1.0, ModelReverseCoordinate, 0.0, 0.0, ActivePressureZone, HRW, SOFTWARE_Analysis_Used, WALLS, LoadDirectionReverse, IsLevelSurface, RankineActiveWedgeState, LoadingState)
                ' BasemenSpace holds two-point level surfaces. The left one is at the left
                ' surface's last elevation and the right one at the right surface's first
                ' elevation, each spanning the original x range; SVE takes its vertical stress
                ' against these.
                ReDim BasemenSpace.LeftSurface(1)
                BasemenSpace.LeftSurface(0).X = RankineActiveWedgeState.LeftSurface(0).X
                BasemenSpace.LeftSurface(0).Y = RankineActiveWedgeState.LeftSurface(UBound(RankineActiveWedgeState.LeftSurface)).Y
                BasemenSpace.LeftSurface(1).X = RankineActiveWedgeState.LeftSurface(UBound(RankineActiveWedgeState.LeftSurface)).X
                BasemenSpace.LeftSurface(1).Y = RankineActiveWedgeState.LeftSurface(UBound(RankineActiveWedgeState.LeftSurface)).Y
                ReDim BasemenSpace.RightSurface(1)
                BasemenSpace.RightSurface(0).X = RankineActiveWedgeState.RightSurface(0).X
                BasemenSpace.RightSurface(0).Y = RankineActiveWedgeState.RightSurface(0).Y
                BasemenSpace.RightSurface(1).X = RankineActiveWedgeState.RightSurface(UBound(RankineActiveWedgeState.RightSurface)).X
                BasemenSpace.RightSurface(1).Y = RankineActiveWedgeState.RightSurface(0).Y
                ' Water modes up to 1, and mode 3, take pore pressure from DS.WaterPressureO.
                ' Other modes also compute a hydrostatic value below HLW.
                If ((RankineActiveWedgeState.WaterData.Mode > 1) = False Or RankineActiveWedgeState.WaterData.Mode = 3) Then
                    For i = 1 To DS.NodeCount()
                        ' K = (1 − sinφ)/(1 + sinφ), and pressure = σv·K − 2c√K, floored at 0.
                        ' With φ = 30°, K = 1/3; σv = 60 and c = 10 then give 20 − 11.55 = 8.45.
                        sinPhiLeft(i) = (1.0 - Math.Sin(DS.ActiveSpringsA(i).e(SDn))) / (1.0 + Math.Sin(DS.ActiveSpringsA(i).e(SDn)))
                        Pp_KpH_Temp(i) = SurfaceCalculations.SVE(LoadingState.Slabs, SDn, DS.RES.x, DS.RES.EL(i), HLW, DS.WaterPressureO(i, SDn), BasemenSpace, SOFTWARE_Analysis_Used, ActivePressureZone, True, Calculate_ActivePressure, WALLS, ModelReverseCoordinate, True, IsLevelSurface, LoadDirectionReverse, True, LoadingState)
                        PpLeftTemp(i) = Math.Max(Pp_KpH_Temp(i) * sinPhiLeft(i) - 2.0 * DS.ActiveSpringsA(i).c(SDn) * Math.Sqrt(sinPhiLeft(i)), 0.0)

                        sinPhi(i) = (1.0 - Math.Sin(DS.ActiveSpringsB(i).e(SDn))) / (1.0 + Math.Sin(DS.ActiveSpringsB(i).e(SDn)))
                        PpTemp(i) = Math.Max(Pp_KpH_Temp(i) * sinPhi(i) - 2.0 * DS.ActiveSpringsB(i).c(SDn) * Math.Sqrt(sinPhi(i)), 0.0)
                        ' In this water mode, the values that build Q and the ones that become
                        ' spring pressures are the same.
                        PAPrime(i) = PpLeftTemp(i)
                        PLPrime(i) = PpTemp(i)

                    Next
                Else
                    ' Hydrostatic pore pressure is (HLW − EL) × Water(0).Height × ProjectInfo.v,
                    ' and zero above HLW. With HLW 10, EL 6 and a product of 9.81, it is 39.24.
                    PP_lower = ModelReverseCoordinate.Water(0).Height * ModelReverseCoordinate.ProjectInfo.v
                    For i = 1 To DS.NodeCount()
                        sinPhiLeft(i) = (1.0 - Math.Sin(DS.ActiveSpringsA(i).e(SDn))) / (1.0 + Math.Sin(DS.ActiveSpringsA(i).e(SDn)))
                        dPpx = Math.Max(HLW - DS.RES.EL(i), 0.0) * PP_lower
                        Pp_KpH_Temp(i) = SurfaceCalculations.SVE(LoadingState.Slabs, SDn, DS.RES.x, DS.RES.EL(i), HLW, dPpx, BasemenSpace, SOFTWARE_Analysis_Used, ActivePressureZone, True, Calculate_ActivePressure, WALLS, ModelReverseCoordinate, True, IsLevelSurface, LoadDirectionReverse, True, LoadingState)
                        ' PpLeftTemp and PpTemp, which build Q, use the hydrostatic water. PAPrime
                        ' and PLPrime, which become spring pressures, are recomputed just below
                        ' with WaterPressureO, so Pp_KpH_Temp ends up holding that second value.
                        PpLeftTemp(i) = Math.Max(Pp_KpH_Temp(i) * sinPhiLeft(i) - 2.0 * DS.ActiveSpringsA(i).c(SDn) * Math.Sqrt(sinPhiLeft(i)), 0.0)

                        sinPhi(i) = (1.0 - Math.Sin(DS.ActiveSpringsB(i).e(SDn))) / (1.0 + Math.Sin(DS.ActiveSpringsB(i).e(SDn)))
                        PpTemp(i) = Math.Max(Pp_KpH_Temp(i) * sinPhi(i) - 2.0 * DS.ActiveSpringsB(i).c(SDn) * Math.Sqrt(sinPhi(i)), 0.0)

                        sinPhiLeft(i) = (1.0 - Math.Sin(DS.ActiveSpringsA(i).e(SDn))) / (1.0 + Math.Sin(DS.ActiveSpringsA(i).e(SDn)))
                        Pp_KpH_Temp(i) = SurfaceCalculations.SVE(LoadingState.Slabs, SDn, DS.RES.x, DS.RES.EL(i), HLW, DS.WaterPressureO(i, SDn), BasemenSpace, SOFTWARE_Analysis_Used, ActivePressureZone, True, Calculate_ActivePressure, WALLS, ModelReverseCoordinate, True, IsLevelSurface, LoadDirectionReverse, True, LoadingState)
                        PAPrime(i) = Math.Max(Pp_KpH_Temp(i) * sinPhiLeft(i) - 2.0 * DS.ActiveSpringsA(i).c(SDn) * Math.Sqrt(sinPhiLeft(i)), 0.0)

                        sinPhi(i) = (1.0 - Math.Sin(DS.ActiveSpringsB(i).e(SDn))) / (1.0 + Math.Sin(DS.ActiveSpringsB(i).e(SDn)))
                        PLPrime(i) = Math.Max(Pp_KpH_Temp(i) * sinPhi(i) - 2.0 * DS.ActiveSpringsB(i).c(SDn) * Math.Sqrt(sinPhi(i)), 0.0)

                    Next
                End If
                ' Q(i) is the resultant from the top down to node i. Each segment is a trapezoid
                ' from the B pressure at its upper node to the A pressure at its lower node, so EL
                ' 10 to 8 with 5 and 9 adds 2 × 14 / 2 = 14. The first segment is a triangle,
                ' because node 0 pressures are zero.
                Q(0) = 0.0
                For i = 1 To DS.NodeCount()
                    Depth = (DS.RES.EL(i - 1) - DS.RES.EL(i)) * (PpTemp(i - 1) + PpLeftTemp(i)) / 2.0
                    Q(i) = Q(i - 1) + Depth
                Next
                ' The level-ground force is added to every Q from max(bc, 0) down; nodes above bc
                ' keep the sum of the segments alone.
                If (P_LevelGroundLeft > 0.0) Then
                    For i = Math.Max(DS.RES.bc(SDn), 0) To DS.NodeCount()
                        Q(i) += P_LevelGroundLeft
                    Next i
                End If
            Else
                Pp = RankineActiveWedgeState.RightSurface(0).Y
                For i = 1 To UBound(RankineActiveWedgeState.RightSurface)
                    Pp = Math.Max(Pp, RankineActiveWedgeState.RightSurface(i).Y)
                Next

                ' Right-side counterpart: the single force applies when the active wall top is
                ' below the first right surface point.
                If (RankineActiveWedgeState.WallTopActive < RankineActiveWedgeState.RightSurface(0).Y) Then P_LevelGroundRight = ActiveP_LevelGround(SDn, RankineActiveWedgeState.RightSurface(0).X, RankineActiveWedgeState.RightSurface(0).Y, RankineActiveWedgeState.WallTopActive, 1.0, ModelReverseCoordinate, 0.0, 0.0, ActivePressureZone, HRW, SOFTWARE_Analysis_Used, WALLS, LoadDirectionReverse, IsLevelSurface, RankineActiveWedgeState, LoadingState)
                ReDim BasemenSpace.LeftSurface(1)
                BasemenSpace.LeftSurface(0).X = RankineActiveWedgeState.LeftSurface(0).X
                BasemenSpace.LeftSurface(0).Y = RankineActiveWedgeState.LeftSurface(UBound(RankineActiveWedgeState.LeftSurface)).Y
                BasemenSpace.LeftSurface(1).X = RankineActiveWedgeState.LeftSurface(UBound(RankineActiveWedgeState.LeftSurface)).X
                BasemenSpace.LeftSurface(1).Y = RankineActiveWedgeState.LeftSurface(UBound(RankineActiveWedgeState.LeftSurface)).Y
                ReDim BasemenSpace.RightSurface(1)
                BasemenSpace.RightSurface(0).X = RankineActiveWedgeState.RightSurface(0).X
                BasemenSpace.RightSurface(0).Y = RankineActiveWedgeState.RightSurface(0).Y
                BasemenSpace.RightSurface(1).X = RankineActiveWedgeState.RightSurface(UBound(RankineActiveWedgeState.RightSurface)).X
                BasemenSpace.RightSurface(1).Y = RankineActiveWedgeState.RightSurface(0).Y

                If ((RankineActiveWedgeState.WaterData.Mode > 1) = False Or RankineActiveWedgeState.WaterData.Mode = 3) Then
                    For i = 1 To DS.NodeCount()
                        sinPhiLeft(i) = (1.0 - Math.Sin(DS.PassiveSpringsA(i).e(SDn))) / (1.0 + Math.Sin(DS.PassiveSpringsA(i).e(SDn)))
                        ' Vertical stress on the right is taken at the wall's right face rather
                        ' than at DS.RES.x.
                        Pp_KpH_Temp(i) = SurfaceCalculations.SVE(LoadingState.Slabs, SDn, ActivePressureZone.X + ActivePressureZone.WallWidth(), DS.RES.EL(i), HRW, DS.WaterPressureP(i, SDn), BasemenSpace, SOFTWARE_Analysis_Used, ActivePressureZone, True, Calculate_ActivePressure, WALLS, ModelReverseCoordinate, True, IsLevelSurface, LoadDirectionReverse, True, LoadingState)
                        PpLeftTemp(i) = Math.Max(Pp_KpH_Temp(i) * sinPhiLeft(i) - 2.0 * DS.PassiveSpringsA(i).c(SDn) * Math.Sqrt(sinPhiLeft(i)), 0.0)

                        sinPhi(i) = (1.0 - Math.Sin(DS.PassiveSpringsB(i).e(SDn))) / (1.0 + Math.Sin(DS.PassiveSpringsB(i).e(SDn)))
                        PpTemp(i) = Math.Max(Pp_KpH_Temp(i) * sinPhi(i) - 2.0 * DS.PassiveSpringsB(i).c(SDn) * Math.Sqrt(sinPhi(i)), 0.0)
                        PAPrime(i) = PpLeftTemp(i)
                        PLPrime(i) = PpTemp(i)
                    Next
                Else
                    PP_lower = ModelReverseCoordinate.Water(0).Height * ModelReverseCoordinate.ProjectInfo.v
                    For i = 1 To DS.NodeCount()
                        sinPhiLeft(i) = (1.0 - Math.Sin(DS.PassiveSpringsA(i).e(SDn))) / (1.0 + Math.Sin(DS.PassiveSpringsA(i).e(SDn)))
                        dPpx = Math.Max(HRW - DS.RES.EL(i), 0.0) * PP_lower
                        Pp_KpH_Temp(i) = SurfaceCalculations.SVE(LoadingState.Slabs, SDn, ActivePressureZone.X + ActivePressureZone.WallWidth(), DS.RES.EL(i), HRW, dPpx, BasemenSpace, SOFTWARE_Analysis_Used, ActivePressureZone, True, Calculate_ActivePressure, WALLS, ModelReverseCoordinate, True, IsLevelSurface, LoadDirectionReverse, True, LoadingState)
                        PpLeftTemp(i) = Math.Max(Pp_KpH_Temp(i) * sinPhiLeft(i) - 2.0 * DS.PassiveSpringsA(i).c(SDn) * Math.Sqrt(sinPhiLeft(i)), 0.0)

                        sinPhi(i) = (1.0 - Math.Sin(DS.PassiveSpringsB(i).e(SDn))) / (1.0 + Math.Sin(DS.PassiveSpringsB(i).e(SDn)))
                        PpTemp(i) = Math.Max(Pp_KpH_Temp(i) * sinPhi(i) - 2.0 * DS.PassiveSpringsB(i).c(SDn) * Math.Sqrt(sinPhi(i)), 0.0)

                        sinPhiLeft(i) = (1.0 - Math.Sin(DS.PassiveSpringsA(i).e(SDn))) / (1.0 + Math.Sin(DS.PassiveSpringsA(i).e(SDn)))
                        Pp_KpH_Temp(i) = SurfaceCalculations.SVE(LoadingState.Slabs, SDn, ActivePressureZone.X + ActivePressureZone.WallWidth(), DS.RES.EL(i), HRW, DS.WaterPressureP(i, SDn), BasemenSpace, SOFTWARE_Analysis_Used, ActivePressureZone, True, Calculate_ActivePressure, WALLS, ModelReverseCoordinate, True, IsLevelSurface, LoadDirectionReverse, True, LoadingState)
                        PAPrime(i) = Math.Max(Pp_KpH_Temp(i) * sinPhiLeft(i) - 2.0 * DS.PassiveSpringsA(i).c(SDn) * Math.Sqrt(sinPhiLeft(i)), 0.0)

                        sinPhi(i) = (1.0 - Math.Sin(DS.PassiveSpringsB(i).e(SDn))) / (1.0 + Math.Sin(DS.PassiveSpringsB(i).e(SDn)))
                        PLPrime(i) = Math.Max(Pp_KpH_Temp(i) * sinPhi(i) - 2.0 * DS.PassiveSpringsB(i).c(SDn) * Math.Sqrt(sinPhi(i)), 0.0)

                    Next
                End If

                ' Same trapezoid sum as on the left, from the passive-side pressures.
                Q(0) = 0.0
                For i = 1 To DS.NodeCount()
                    Depth = (DS.RES.EL(i - 1) - DS.RES.EL(i)) * (PpTemp(i - 1) + PpLeftTemp(i)) / 2.0
                    Q(i) = Q(i - 1) + Depth
                Next

                If (P_LevelGroundRight > 0.0) Then
                    For i = Math.Max(DS.RES.bc(SDn), 0) To DS.NodeCount()
                        Q(i) += P_LevelGroundRight
                    Next i
                End If
            End If

            ' Some nodes have a Rankine pressure of zero at both ends of the segment above, yet a
            ' positive wedge force. These nodes get a pressure from the force increment instead.
            Dim I_PpxdP_add As New List(Of Integer)
            Dim dP_add As New List(Of Double)
            For i = 1 To DS.NodeCount()
                If (PAPrime(i) = 0.0 And PLPrime(i - 1) = 0.0 And iBestWedgeX(i) > 0.0) Then
                    ' Inverts the trapezoid: PA = 2ΔF/ΔEL − PL(i−1). Forces 3 then 7 over ΔEL 2
                    ' give PA = 4, since PL(i−1) is zero here.
                    Dim dPx_add As Double = Math.Max(iBestWedgeX(i) - iBestWedgeX(i - 1), 0.0)
                    Dim Delta_EL As Double = DS.RES.EL(i - 1) - DS.RES.EL(i)
                    PAPrime(i) = Math.Max(dPx_add * 2.0 / Delta_EL - PLPrime(i - 1), 0.0)
                    If (Direction <= 0) Then
                        ' When both springs of the node have the same soil, B equals A. Otherwise
                        ' A is turned back into vertical stress σ = (PA + 2c√K)/K with the A soil,
                        ' and B = Kσ − 2c√K with the B soil, floored at 0.
                        If (DS.ActiveSpringsA(i).SoilIndex(SDn) = DS.ActiveSpringsB(i).SoilIndex(SDn)) Then
                            PLPrime(i) = PAPrime(i)
                        Else

                            X_ActivePressure = (PAPrime(i) + 2.0 * DS.ActiveSpringsA(i).c(SDn) * Math.Sqrt(sinPhiLeft(i))) / sinPhiLeft(i)
                            PLPrime(i) = Math.Max(sinPhi(i) * X_ActivePressure - 2.0 * DS.ActiveSpringsB(i).c(SDn) * Math.Sqrt(sinPhi(i)), 0.0)
                        End If
                    ElseIf (DS.PassiveSpringsA(i).SoilIndex(SDn) = DS.PassiveSpringsB(i).SoilIndex(SDn)) Then
                        PLPrime(i) = PAPrime(i)
                    Else
                        X_ActivePressure = (PAPrime(i) + 2.0 * DS.PassiveSpringsA(i).c(SDn) * Math.Sqrt(sinPhiLeft(i))) / sinPhiLeft(i)
                        PLPrime(i) = Math.Max(sinPhi(i) * X_ActivePressure - 2.0 * DS.PassiveSpringsB(i).c(SDn) * Math.Sqrt(sinPhi(i)), 0.0)
                    End If
                    ' The indices are kept so Q can be reset at these nodes afterwards.
                    dP_add.Add(dPx_add)
                    I_PpxdP_add.Add(i)
                End If
            Next

            If (dP_add.Count > 0) Then
                For i = 0 To I_PpxdP_add.Count - 1
                    Dim L As Integer = I_PpxdP_add(i)
                    ' Setting Q to the wedge force makes the scale factor 1 at these nodes in the
                    ' optimization below; Q at other nodes is left as it is.
                    Q(L) = iBestWedgeX(L)
                Next
            End If

            ' WedgeSettings.m chooses between scaling the Rankine shape (False) and deriving
            ' pressures directly from wedge force increments (True).
            Dim JSA_Spring_o As Boolean = RankineActiveWedgeState.WedgeSettingsData.m
            Dim Min_Nra_v As Double = DEFAULT_MIN_RATIO_JSOIL
            If (JSA_Spring_o = False) Then
                ' The scale factor is the wedge force over the Rankine resultant at the same node,
                ' so a force of 30 over a Q of 20 turns a PA of 8 into 12.
                If (RankineActiveWedgeState.WedgeSettingsData.UseWedgeOptimization = True) Then


                    ' Direction -1 writes ActiveSprings and zeroes nodes with Q ≤ 0. Any other
                    ' Direction writes PassiveSprings and leaves such nodes as they were.
                    If (Direction = -1) Then
                        For i = 1 To DS.NodeCount()
                            If (Q(i) > 0.0) Then
                                Depth = iBestWedgeX(i) / Q(i)
                                DS.ActiveSpringsA(i).n(SDn) = PAPrime(i) * Depth
                                DS.ActiveSpringsB(i).n(SDn) = PLPrime(i) * Depth
                            Else
                                DS.ActiveSpringsA(i).n(SDn) = 0.0
                                DS.ActiveSpringsB(i).n(SDn) = 0.0
                            End If
                        Next

                    Else
                        For i = 1 To DS.NodeCount()
                            If (Q(i) > 0.0) Then
                                Depth = iBestWedgeX(i) / Q(i)
                                DS.PassiveSpringsA(i).n(SDn) = PAPrime(i) * Depth
                                DS.PassiveSpringsB(i).n(SDn) = PLPrime(i) * Depth
                            End If
                        Next
                    End If
                Else


                    ' Without optimization, the pressure arrays, the coefficients, the final
                    ' Pp_KpH_Temp values and the wedge forces all go to
                    ' ActiveWedgePressureDeltaForceAdjust.
                    Call ActiveWedgePressureDeltaForceAdjust(SDn, DS, Direction, PAPrime, PLPrime, sinPhiLeft, sinPhi, Pp_KpH_Temp, iBestWedgeX)
                End If
            Else


                If (Direction = -1) Then
                    ' I_surface is the node at the left ground elevation. i_1stP is the index
                    ' ArrayFind1stPositiveIndex returns for the wedge forces.
                    Dim ELsurface_left As Double = RankineActiveWedgeState.GetSurfaceELleft()
                    Dim I_surface As Integer = WallDesign.Find_iAtEL(DS.RES.EL, ELsurface_left)
                    Dim i_1stP As Integer = GeometryHelpers.ArrayFind1stPositiveIndex(iBestWedgeX)
                    Dim iFirst As Integer = 1
                    Dim temp_1 As Double
                    ' When the first force starts more than 3 nodes below the ground, putting all
                    ' of it in one segment gives 2F/ΔEL at i_1stP. If that exceeds the at-rest
                    ' value times Min_Nra_v, a linear ramp is used instead, rising from zero at
                    ' the node midway between the ground node and i_1stP.
                    If (i_1stP > (I_surface + 3)) Then

                        Dim temp As Integer = CInt(0.5 * (i_1stP + I_surface))
                        temp_1 = 2.0 * iBestWedgeX(i_1stP) / (DS.RES.EL(i_1stP - 1) - DS.RES.EL(i_1stP))


                        If (temp_1 > DS.AtRestV(i_1stP, SDn) * Min_Nra_v) Then
                            ' Ramp peak = F / (EL(temp) − EL(i_1stP−1)). With F 6, EL(temp) 10,
                            ' EL(i_1stP−1) 7 and EL(i_1stP) 6, the peak is 2, and a node at EL 8
                            ' gets 2 × 2/4 = 1.
                            temp_1 = iBestWedgeX(i_1stP) / (DS.RES.EL(temp) - DS.RES.EL(i_1stP - 1))
                            For i = temp To i_1stP
                                DS.ActiveSpringsA(i).n(SDn) = temp_1 * (DS.RES.EL(temp) - DS.RES.EL(i)) / (DS.RES.EL(temp) - DS.RES.EL(i_1stP))
                                AdjustJsoilSpringActivePressureFromI(DS.ActiveSpringsA(i), SDn, DS.ActiveSpringsB(i), sinPhiLeft(i), sinPhi(i))
                            Next
                        End If

                        ' iFirst moves past i_1stP whether or not the ramp was used; without the
                        ' ramp, node i_1stP keeps its previous n.
                        iFirst = i_1stP + 1
                    End If


                    ' For each further node, A = 2ΔF/ΔEL − B of the node above, written only when
                    ' positive, and AdjustJsoilSpringActivePressureFromI then runs for that node.
                    ' Forces 10 to 14 over ΔEL 2, with B 3, give 1.
                    For i = iFirst To DS.NodeCount()
                        temp_1 = 2.0 * (iBestWedgeX(i) - iBestWedgeX(i - 1)) / (DS.RES.EL(i - 1) - DS.RES.EL(i)) - DS.ActiveSpringsB(i - 1).n(SDn)
                        If (temp_1 > 0.0) Then
                            DS.ActiveSpringsA(i).n(SDn) = temp_1
                            AdjustJsoilSpringActivePressureFromI(DS.ActiveSpringsA(i), SDn, DS.ActiveSpringsB(i), sinPhiLeft(i), sinPhi(i))
                        End If
                    Next


                    ' Smoothing works in spans from the ground node down. A span closes where the
                    ' A soil index at i differs from the B soil index at the span's first node, or
                    ' at the last node. Smooth_SPLI_l then runs over the span with 0.85, and the
                    ' closing node opens the next span.
                    Dim iStart As Integer = Math.Max(I_surface, 0)
                    Dim Istop As Integer = DS.NodeCount()
                    For i = Math.Max(I_surface, 0) To DS.NodeCount()


                        If ((DS.ActiveSpringsA(i).SoilIndex(SDn) = DS.ActiveSpringsB(iStart).SoilIndex(SDn)) = False Or (i = Istop)) Then


                            Call DS.Smooth_SPLI_l(SDn, iStart, i, True, 0.85)

                            iStart = i
                        End If


                    Next

                Else


                    Dim Elsurface_Right As Double = RankineActiveWedgeState.GetSurfaceELright()
                    Dim i_surface As Integer = WallDesign.Find_iAtEL(DS.RES.EL, Elsurface_Right)
                    Dim i_1stP As Integer = GeometryHelpers.ArrayFind1stPositiveIndex(iBestWedgeX)
                    Dim iFirst As Integer = 1
                    Dim temp As Double
                    ' The right side follows the same steps, but its ramp starts at the ground
                    ' node itself and its threshold is DS.ResultsRa times Min_Nra_v.
                    If (i_1stP > (i_surface + 3)) Then

                        Dim iRef As Integer = i_surface
                        temp = 2.0 * iBestWedgeX(i_1stP) / (DS.RES.EL(i_1stP - 1) - DS.RES.EL(i_1stP))
                        If (temp > DS.ResultsRa(i_1stP, SDn) * Min_Nra_v) Then

                            temp = iBestWedgeX(i_1stP) / (DS.RES.EL(iRef) - DS.RES.EL(i_1stP - 1))
                            For i = iRef To i_1stP
                                DS.PassiveSpringsA(i).n(SDn) = temp * (DS.RES.EL(iRef) - DS.RES.EL(i)) / (DS.RES.EL(iRef) - DS.RES.EL(i_1stP))
                                AdjustJsoilSpringActivePressureFromI(DS.PassiveSpringsA(i), SDn, DS.PassiveSpringsB(i), sinPhiLeft(i), sinPhi(i))
                            Next
                        End If
                        iFirst = i_1stP + 1
                    End If

                    ' The same trapezoid inversion as on the left, applied to the passive springs.
                    For i = iFirst To DS.NodeCount()
                        temp = 2.0 * (iBestWedgeX(i) - iBestWedgeX(i - 1)) / (DS.RES.EL(i - 1) - DS.RES.EL(i)) - DS.PassiveSpringsB(i - 1).n(SDn)
                        If (temp > 0.0) Then
                            DS.PassiveSpringsA(i).n(SDn) = temp
                            AdjustJsoilSpringActivePressureFromI(DS.PassiveSpringsA(i), SDn, DS.PassiveSpringsB(i), sinPhiLeft(i), sinPhi(i))
                        End If
                    Next


                    ' Spans are closed as on the left and smoothed with Smooth_SPRI_R.
                    Dim iStart As Integer = Math.Max(i_surface, 0)
                    Dim Istop As Integer = DS.NodeCount()
                    For i = Math.Max(i_surface, 0) To DS.NodeCount()
                        If ((DS.PassiveSpringsA(i).SoilIndex(SDn) = DS.PassiveSpringsB(iStart).SoilIndex(SDn)) = False Or (i = Istop)) Then
                            Call DS.Smooth_SPRI_R(SDn, iStart, i, True, 0.85)
                            iStart = i
                        End If
                    Next

                End If
            End If

            ' If the deepest wedge force is below twice the Rankine resultant at the last node,
            ' the config-text message is shown (unless MseCalculator.IsEnabled) and logged. The
            ' whole procedure then reruns with Is_AutoDetection_Ka False, a ByRef change that the
            ' caller also sees.
            If (Is_AutoDetection_Ka = True) Then
                If (iBestWedgeX(UBound(iBestWedgeX)) < 2.0 * Q(UBound(Q))) Then

                    Dim messageboxText As String = ReportModule.SelectConfigTextByIndex(905) & vbNewLine
                    messageboxText &= ReportModule.SelectConfigTextByIndex(906)
                    If (MseCalculator.IsEnabled = False) Then MsgBox(messageboxText, MsgBoxStyle.OkOnly, ReportModule.SelectConfigTextByIndex(907))

                    If (DockingControl_ErrorMessage IsNot Nothing) Then
                        messageWrite = (messageboxText)
                        DockingControl_ErrorMessage.WriteMSG(messageWrite)
                    End If

                    Is_AutoDetection_Ka = False
                    Continue Do
                End If
            End If

            ' Normal finish after the current pass.
            Exit Do
        Loop
    End Sub


End Module
