Partial Friend Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Adds one footing's lateral surcharge at stage StageIndex to every wall node. Each node
        ''' gets two values, kept in CriticalStageSx and CriticalStageSz, which come from Footing_Sx
        ''' and are added onto Solver.SurchargeK and Solver.SurchargeL.
        ''' aFooting.AverageLoad(ActiveStage) picks the mode: one Footing_Sx evaluation per node at
        ''' the solver's reference point, or an average of evaluations at NuberOfIncrements stations
        ''' spread over Solver.Spacing. Exceptions from Footing_Sx are caught only in the first
        ''' mode.
        ''' </summary>
        Public Shared Sub Calculate_Footing_Sx_Wall(ByRef aFooting As FootingModule.Footing, ByVal StageIndex As Integer, ByRef StageData As StageListHelpers.StageSettings, ByRef Solver As WallAnalysis.WallSolver, ByRef bGroundWaterControls As Boolean, ByRef Section As SummaryTableBuilder.DesignSection, ByVal Sx As Double, ByRef MSG As FileUtilities.LogFile, ByRef ModelSpaceDataServices As CountryLookup.ProjectModel)
            ' Both arrays have upper bound NodeCount(), so every node index the loops visit, up to
            ' NodeCount(), fits; entries no loop fills keep the numeric default of 0.
            Dim CriticalStageSx(Solver.NodeCount()) As Double
            Dim CriticalStageSz(Solver.NodeCount()) As Double
            Dim footing_Direction As Double

            Dim ElevationSx_Value As Double
            Dim ElevationSy_Value As Double
            Dim Sx_new As Double
            Dim NuberOfIncrements As Integer
            Dim incElevation As Double

            Dim Sx_int() As Double
            Dim Sx_Station() As Object
            Dim Sx_Tributary() As Double
            Dim Sx_Spacing As Double
            Dim ElevationSxValue, ElevationSzValue As Double
            Dim angB As Double

            Dim s As String
            ' The section angle is scaled once by the ratio of GetDouble(10) to GetDouble(90). The
            ' same angB goes to every Footing_Sx call and, with GetDouble(12) added, to Math.Sin
            ' and Math.Cos when the averaging stations are laid out.
            angB = (Section.AngleFromY) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            Dim bNoTensionCapacityFound As Boolean
            ' Clamps the stage used for the footing's own per-stage lookups (AverageLoad,
            ' Pressures) to the upper bound of aFooting.IsActive in dimension GetInt(1). With a
            ' bound of 3 and StageIndex 5, ActiveStage is 3. The spring activity checks further
            ' down still use StageIndex itself.
            Dim ActiveStage As Integer = Math.Min(aFooting.IsActive.GetUpperBound(BinaryResources.GetInt(1)), StageIndex)

            ' Sy is the height every evaluation starts from; in the averaging mode the station
            ' heights in Sx_int are offsets from it.
            Dim Sy As Double = Solver.RES.y

            ' Point mode: footing_Direction is set by which side of the reference x the footing
            ' lies on. Each node is then evaluated once at (Sx_new, Sy) with PressureAu, and once
            ' more with PressureAv when the two pressures differ.
            If aFooting.AverageLoad(ActiveStage) = False Then
                'Do not use average pressures

                If Solver.RES.ntf = BinaryResources.GetDouble(8) Then
                    ' With RES.ntf equal to GetDouble(8) the footing's CenterX is compared
                    ' directly. In every case Sx_new ends as RES.x whichever side is chosen; only
                    ' footing_Direction changes.
                    If aFooting.CenterX <= Solver.RES.x Then
                        footing_Direction = BinaryResources.GetDouble(9) 'Positive Footing Increments
                        Sx_new = Solver.RES.x
                    Else
                        footing_Direction = BinaryResources.GetDouble(3) 'Negative Footing Increments
                        Sx_new = Solver.RES.x
                    End If

                Else 'Adjust Elevations based on angle
                    Dim v1 As New DeepExLink.Vertex
                    ' The side test uses the x that GetTransformedCoordinates returns for the
                    ' point (RES.x, YCoordinate()) at angle DEG(RES.ntf), not CenterX. Sy is set
                    ' back to RES.y on both sides.
                    If aFooting.GetTransformedCoordinates(Solver.RES.x, Solver.YCoordinate(), GeometryHelpers.DEG(Solver.RES.ntf)).x <= Solver.RES.x Then
                        footing_Direction = BinaryResources.GetDouble(9) 'Positive Footing Increments
                        Sx_new = Solver.RES.x
                        Sy = Solver.RES.y
                    Else
                        footing_Direction = BinaryResources.GetDouble(3) 'Negative Footing Increments
                        Sx_new = Solver.RES.x
                        Sy = Solver.RES.y
                    End If
                End If
                For iEl = BinaryResources.GetInt(1) To Solver.NodeCount()
                    ' The value is reset to GetDouble(8) before the call and again in the Catch,
                    ' so a node whose call throws ends with that value rather than the previous
                    ' node's result.
                    ElevationSx_Value = BinaryResources.GetDouble(8)
                    Try ' Some structures will not converge.  A load reduction is applied so do not raise an error
                        Call Footing_Sx(aFooting, StageIndex, StageData, Sx_new, Sy, Solver.RES.EL(iEl), ElevationSx_Value, footing_Direction, Solver, Solver.PressureAu(iEl), angB, Sx, bNoTensionCapacityFound, Section, ModelSpaceDataServices)
                    Catch ex As Exception
                        'The structure did not converge.
                        ElevationSx_Value = BinaryResources.GetDouble(8)
                    End Try

                    ' Without groundwater controls the value is clamped to one side of
                    ' GetDouble(8) by direction: Math.Max for the GetDouble(9) direction, Math.Min
                    ' for the GetDouble(3) direction. With controls on, point mode applies no
                    ' clamp at all.
                    If bGroundWaterControls = False Then
                        'Overide the GW calculations
                        If footing_Direction = BinaryResources.GetDouble(9) Then ElevationSx_Value = Math.Max(ElevationSx_Value, BinaryResources.GetDouble(8))
                        If footing_Direction = BinaryResources.GetDouble(3) Then ElevationSx_Value = Math.Min(ElevationSx_Value, BinaryResources.GetDouble(8))
                    End If
                    ' A footing whose pressure at ActiveStage is below GetDouble(8) may not yield
                    ' a value above GetDouble(8); such a value is replaced.
                    If aFooting.Pressures(ActiveStage) < BinaryResources.GetDouble(8) And ElevationSx_Value > BinaryResources.GetDouble(8) Then
                        ElevationSx_Value = BinaryResources.GetDouble(8)
                    End If

                    ' The second value is computed only when the node's PressureAu and PressureAv
                    ' differ; otherwise it copies the first and saves a Footing_Sx call. It goes
                    ' through the same reset, the same groundwater clamp and the same pressure
                    ' rule as the first value.
                    If Solver.PressureAu(iEl) <> Solver.PressureAv(iEl) Then
                        ElevationSy_Value = BinaryResources.GetDouble(8)
                        Try ' Some structures will not converge.  A load reduction is applied so do not raise an error
                            Call Footing_Sx(aFooting, StageIndex, StageData, Sx_new, Sy, Solver.RES.EL(iEl), ElevationSy_Value, footing_Direction, Solver, Solver.PressureAv(iEl), angB, Sx, bNoTensionCapacityFound, Section, ModelSpaceDataServices)
                        Catch ex As Exception
                            'The structure did not converge.
                            ElevationSy_Value = BinaryResources.GetDouble(8)
                        End Try

                        If bGroundWaterControls = False Then
                            'Overide the GW calculations
                            If footing_Direction = BinaryResources.GetDouble(9) Then ElevationSy_Value = Math.Max(ElevationSy_Value, BinaryResources.GetDouble(8))
                            If footing_Direction = BinaryResources.GetDouble(3) Then ElevationSy_Value = Math.Min(ElevationSy_Value, BinaryResources.GetDouble(8))
                        End If
                        If aFooting.Pressures(ActiveStage) < BinaryResources.GetDouble(8) And ElevationSy_Value > BinaryResources.GetDouble(8) Then
                            ElevationSy_Value = BinaryResources.GetDouble(8)
                        End If

                    Else
                        ElevationSy_Value = ElevationSx_Value
                    End If

                    CriticalStageSx(iEl) = ElevationSx_Value
                    CriticalStageSz(iEl) = ElevationSy_Value

                Next iEl
                ' After all nodes, the Sx entry at index GetInt(1) and the Sz entry at NodeCount()
                ' are overwritten with GetDouble(8), whatever Footing_Sx gave them.
                CriticalStageSx(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                CriticalStageSz(Solver.NodeCount()) = BinaryResources.GetDouble(8)
            End If

            ' This is a separate If rather than an Else; the averaging mode runs when
            ' AverageLoad(ActiveStage) is True. Its direction test always compares the
            ' untransformed CenterX, whatever RES.ntf is.
            If aFooting.AverageLoad(ActiveStage) = True Then
                'Use average pressures

                If aFooting.CenterX <= Solver.RES.x Then
                    footing_Direction = BinaryResources.GetDouble(9) 'Positive Footing Increments
                    Sx_new = Solver.RES.x
                Else
                    footing_Direction = BinaryResources.GetDouble(3) 'Negative Footing Increments
                    Sx_new = Solver.RES.x
                End If

                ' Solver.Spacing is the length the stations are spread over; it is logged only
                ' when a log file is supplied.
                Sx_Spacing = Solver.Spacing
                If MSG IsNot Nothing Then
                    MSG.WriteMSG(TextDecoder.Decode("Examining Sx at X=", 58347) & CStr(Sx_Spacing))
                End If
                ' Assigning the Double to an Integer rounds it to the nearest whole number, with
                ' halves going to the even neighbour, so 3.5 becomes 4 and 2.5 becomes 2. The
                ' count is then raised to at least aFooting.Eccentricity2.
                NuberOfIncrements = Sx_Spacing / aFooting.Depth2 + BinaryResources.GetDouble(9)
                NuberOfIncrements = Math.Max(NuberOfIncrements, aFooting.Eccentricity2)

                ' The three arrays share upper bound NuberOfIncrements. Sx_Tributary(i) is handed
                ' to Footing_Sx in the argument position that takes ElevationSx_Value in point
                ' mode, then clamped and summed.
                ReDim Sx_int(NuberOfIncrements)
                ReDim Sx_Station(NuberOfIncrements)
                ReDim Sx_Tributary(NuberOfIncrements)

                ' Stations are evenly spaced by Spacing divided by the count. For Spacing 6 and 3
                ' increments, incElevation is 2 and station i sits at offset 2 times i minus
                ' Spacing/GetDouble(11), measured along the angle angB plus GetDouble(12).
                incElevation = Sx_Spacing / NuberOfIncrements
                For i = BinaryResources.GetInt(1) To NuberOfIncrements
                    ' The sine part of the offset moves the station height from Sy and the cosine
                    ' part moves the station x from Sx_new. Since both are linear in the same
                    ' offset, all stations lie on one straight line through (Sx_new, Sy).
                    Sx_int(i) = Sy + (-(Sx_Spacing) / BinaryResources.GetDouble(11) + incElevation * i) * Math.Sin(angB + BinaryResources.GetDouble(12))
                    Sx_Station(i) = Sx_new + (-(Sx_Spacing) / BinaryResources.GetDouble(11) + incElevation * i) * Math.Cos(angB + BinaryResources.GetDouble(12))
                Next i

                For iEl = BinaryResources.GetInt(1) To Solver.NodeCount()
                    ' Both sums restart for every node, so each node's average uses only its own
                    ' station results.
                    ElevationSxValue = BinaryResources.GetDouble(8)
                    ElevationSzValue = BinaryResources.GetDouble(8)
                    For i = BinaryResources.GetInt(1) To NuberOfIncrements
                        Call Footing_Sx(aFooting, StageIndex, StageData, Sx_Station(i), Sx_int(i), Solver.RES.EL(iEl), Sx_Tributary(i), footing_Direction, Solver, Solver.PressureAu(iEl), angB, Sx, bNoTensionCapacityFound, Section, ModelSpaceDataServices)

                        ' Unlike point mode, station values are clamped under both groundwater
                        ' settings. Without controls, Math.Max keeps the GetDouble(9) direction at
                        ' or above GetDouble(8) and Math.Min keeps the GetDouble(3) direction at
                        ' or below it.
                        If bGroundWaterControls = False Then
                            'Overide the GW calculations
                            If footing_Direction = BinaryResources.GetDouble(9) Then Sx_Tributary(i) = Math.Max(Sx_Tributary(i), BinaryResources.GetDouble(8))
                            If footing_Direction = BinaryResources.GetDouble(3) Then Sx_Tributary(i) = Math.Min(Sx_Tributary(i), BinaryResources.GetDouble(8))
                        End If
                        ' With controls on, the clamp is reversed: Math.Min for the GetDouble(9)
                        ' direction and Math.Max for the GetDouble(3) direction.
                        If bGroundWaterControls = True Then
                            'Tension
                            If footing_Direction = BinaryResources.GetDouble(9) Then Sx_Tributary(i) = Math.Min(Sx_Tributary(i), BinaryResources.GetDouble(8))
                            If footing_Direction = BinaryResources.GetDouble(3) Then Sx_Tributary(i) = Math.Max(Sx_Tributary(i), BinaryResources.GetDouble(8))

                        End If

                        ElevationSxValue = ElevationSxValue + Sx_Tributary(i)
                    Next i

                    ' The node value is the clamped station sum divided by NuberOfIncrements plus
                    ' GetInt(0).
                    CriticalStageSx(iEl) = ElevationSxValue / (NuberOfIncrements + BinaryResources.GetInt(0))

                    ' When the pressures differ, the average is redone with PressureAv and
                    ' replaces the PressureAu average in CriticalStageSx. Sz then copies Sx, so
                    ' this mode always leaves each node with equal Sx and Sz entries.
                    If Solver.PressureAu(iEl) <> Solver.PressureAv(iEl) Then
                        CriticalStageSx(iEl) = BinaryResources.GetDouble(8)
                        ElevationSzValue = BinaryResources.GetDouble(8)
                        For i = BinaryResources.GetInt(1) To NuberOfIncrements
                            ' The Sx_Tributary slots are reused, so this pass overwrites the
                            ' PressureAu station results.
                            Call Footing_Sx(aFooting, StageIndex, StageData, Sx_Station(i), Sx_int(i), Solver.RES.EL(iEl), Sx_Tributary(i), footing_Direction, Solver, Solver.PressureAv(iEl), angB, Sx, bNoTensionCapacityFound, Section, ModelSpaceDataServices)

                            If bGroundWaterControls = False Then
                                'Overide the GW calculations
                                If footing_Direction = BinaryResources.GetDouble(9) Then Sx_Tributary(i) = Math.Max(Sx_Tributary(i), BinaryResources.GetDouble(8))
                                If footing_Direction = BinaryResources.GetDouble(3) Then Sx_Tributary(i) = Math.Min(Sx_Tributary(i), BinaryResources.GetDouble(8))
                            End If
                            If bGroundWaterControls = True Then
                                'Tension
                                If footing_Direction = BinaryResources.GetDouble(9) Then Sx_Tributary(i) = Math.Min(Sx_Tributary(i), BinaryResources.GetDouble(8))
                                If footing_Direction = BinaryResources.GetDouble(3) Then Sx_Tributary(i) = Math.Max(Sx_Tributary(i), BinaryResources.GetDouble(8))
                            End If
                            ElevationSzValue = ElevationSzValue + Sx_Tributary(i)
                        Next i
                        CriticalStageSx(iEl) = ElevationSzValue / (NuberOfIncrements + BinaryResources.GetInt(0))
                    End If
                    CriticalStageSz(iEl) = CriticalStageSx(iEl)
                Next iEl
                ' In this mode the last node's entries in both arrays are forced to GetDouble(8),
                ' whereas point mode overrides the first Sx entry instead.
                CriticalStageSx(Solver.NodeCount()) = BinaryResources.GetDouble(8)
                CriticalStageSz(Solver.NodeCount()) = BinaryResources.GetDouble(8)
            End If 'END If aFooting.AverageLoad(ActiveStage) ...

            'Place the pressure in its proper location
            For iEl = BinaryResources.GetInt(1) To Solver.NodeCount()
                'Let an element have pressure only if it is active
                If footing_Direction = BinaryResources.GetDouble(9) Then
                    ' The direction picks which spring sets are tested: ActiveSpringsA/B for
                    ' GetDouble(9), PassiveSpringsA/B for GetDouble(3). Set A governs the Sx entry
                    ' and set B the Sz entry, always at StageIndex rather than the clamped
                    ' ActiveStage.
                    If Solver.ActiveSpringsA(iEl).IsActive(StageIndex) = False Then CriticalStageSx(iEl) = BinaryResources.GetDouble(8)
                    If Solver.ActiveSpringsB(iEl).IsActive(StageIndex) = False Then CriticalStageSz(iEl) = BinaryResources.GetDouble(8)
                End If
                If footing_Direction = BinaryResources.GetDouble(3) Then
                    If Solver.PassiveSpringsA(iEl).IsActive(StageIndex) = False Then CriticalStageSx(iEl) = BinaryResources.GetDouble(8)
                    If Solver.PassiveSpringsB(iEl).IsActive(StageIndex) = False Then CriticalStageSz(iEl) = BinaryResources.GetDouble(8)
                End If

                ' A value whose ToString text equals the decoded marker string is replaced by
                ' GetDouble(8) before it reaches the solver's surcharge arrays.
                s = CriticalStageSx(iEl).ToString()
                If s = TextDecoder.Decode("--", 59675) Then
                    CriticalStageSx(iEl) = BinaryResources.GetDouble(8)
                End If
                s = CriticalStageSz(iEl).ToString()
                If s = TextDecoder.Decode("--", 59675) Then
                    CriticalStageSz(iEl) = BinaryResources.GetDouble(8)
                End If

                'Apply the new footing pressure to the existing pressure
                Solver.SurchargeK(iEl, StageIndex) += CriticalStageSx(iEl)
                ' Both surcharge arrays are incremented, not replaced, so contributions from
                ' several footings at a stage add up. Running this routine twice for the same
                ' footing and stage counts it twice.
                Solver.SurchargeL(iEl, StageIndex) += CriticalStageSz(iEl)
            Next iEl

            ' bNoTensionCapacityFound is never set directly in this routine; it can only change
            ' through the Footing_Sx calls it is passed to. When it is True, a warning naming the
            ' footing is assembled and written only if a log file exists.
            If bNoTensionCapacityFound = True Then
                s = TextDecoder.Decode("A footing failure critera was reached in check of ", 58909) & aFooting.Name & TextDecoder.Decode(" footing.  ", 57624)
                s = s & TextDecoder.Decode("Review footing geometry for stability.  Only include ", 58647)
                s = s & TextDecoder.Decode("in sub-base capacity check if the footings are close to each other.  ", 63218)
                s = s & TextDecoder.Decode("Remove special aggard footing from this run.   ", 57438)
                s = s & TextDecoder.Decode("", 57420)
                If MSG IsNot Nothing Then
                    MSG.WriteMSG(s)
                End If
            End If
            Exit Sub

        End Sub

        ''' <summary>
        ''' Picks the stage with the smallest bm through StageCriticalToeFS and runs the supported
        ''' toe search on it. If anything in that attempt throws, including the argument lookups,
        ''' the cantilever search Optimize_ToeEmbedment_NoSupports runs on the same stage instead.
        ''' The result is whatever the search that completed returns.
        ''' </summary>
        Public Shared Function Optimize_ToeEmbedment(ByRef CurrentBoring As BoringHelpers.Boring, ByRef RedesignData As RedesignHelpers.RedesignSettings, ByVal StageNumber As Integer, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef CodeSet As SoilCodeDefaults.SoilCodeSet,
                                                     ByRef Design As SummaryTableBuilder.DesignSection, ByRef txtProgress As TextBox, ByVal counter As Integer, ByRef counter2 As Integer, ByRef txtCounter As TextBox,
                                                     ByRef progressBar As ProgressBar, ByRef ofp As Integer, ByRef bUserCancel As Boolean, ByRef MyGxlForm As HelixPile.FormMainNew, ByRef StageCriticalToeFSValues() As Integer, ByRef BoringFootings As List(Of EarthPressure.SoilLayer2),
                                                     ByRef MSG As FileUtilities.LogFile, ByRef ModelSpaceDataServices As CountryLookup.ProjectModel) As Boolean
            Dim Info As ProjectInfoHelper.ProjectInfo2 = Design.ProjectInfo
            Dim CriticalStage As Integer

            Dim blnMessage As Boolean
            Dim QonePercent As Double
            ' The returned index is used both to pick the stage and to index
            ' StageCriticalToeFSValues for the progress argument.
            CriticalStage = StageCriticalToeFS(Design, StageNumber)
            If MSG IsNot Nothing Then
                MSG.WriteMSG(TextDecoder.Decode("Calculated Q=", 61876) & CStr(QonePercent))
            End If

            Try

                Dim Num As Integer
                Num = Design.Supports2.Count - BinaryResources.GetInt(0)

                ' StageNumber acts as a wall index here: it selects Design.Walls(StageNumber),
                ' whose Settings object is passed as the solver, and it is passed on as WallIndex.
                blnMessage = Optimize_ToeEmbedment_withSupports(CriticalStage, Design.Walls(StageNumber).Settings, Design.Walls(StageNumber).Stages, Design.Walls(StageNumber).GroundWater, ModelSpaceDataServices.Borings(Design.BoringIndex), Design.Supports2, Design.AnalysisSettings, Info, StageNumber, BoringFootings, CodeSet, Design, txtProgress,
                                                                StageCriticalToeFSValues(CriticalStage), counter2, txtCounter, progressBar, ofp, Design.UseCustomLineMode, MyGxlForm, MSG, ModelSpaceDataServices)
            Catch ex As Exception
                blnMessage = Optimize_ToeEmbedment_NoSupports(CriticalStage, Design.Walls(StageNumber).Settings, Design.Walls(StageNumber).Stages, Design.Walls(StageNumber).GroundWater, ModelSpaceDataServices.Borings(Design.BoringIndex), Design.AnalysisSettings, Info, StageNumber, BoringFootings, CodeSet, Design, txtProgress,
                                                              StageCriticalToeFSValues(CriticalStage), counter2, Design.UseCustomLineMode, txtCounter, progressBar, ofp, MyGxlForm, MSG, ModelSpaceDataServices)

            End Try
            Return blnMessage
        End Function

        ''' <summary>
        ''' Cantilever toe search. It runs Conventional_Method once to get a starting toe, then
        ''' lowers the toe by RedesignData.Toe_DL per pass and rebuilds and reanalyses the stage. It
        ''' stops when bm reaches Toe_FS_Cantilever, the pass cap is passed, the toe falls too deep,
        ''' or the elevation setup throws. Axial-capacity and stability failures force another
        ''' lowering without testing bm.
        ''' </summary>
        Private Shared Function Optimize_ToeEmbedment_NoSupports(ByRef StageCriticalPositve As Integer, ByRef Solver As WallAnalysis.WallSolver, ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef GroundWater As FlowBoundaryHelpers.FlowSettings, ByRef CurrentBoring As BoringHelpers.Boring, ByRef RedesignData As RedesignHelpers.RedesignSettings, ByVal Info As ProjectInfoHelper.ProjectInfo2, ByVal WallIndex As Integer, ByRef BoringFootings As List(Of EarthPressure.SoilLayer2),
                                                          ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef Design As SummaryTableBuilder.DesignSection, ByRef txtProgress As TextBox, ByVal ProgressValue As Integer, ByVal counter As Integer, ByRef bUseCustomLineMode As Boolean, ByRef txtCounter As TextBox, ByRef progressBar As ProgressBar,
                                                          ByRef ofp As Integer, ByRef MyGxlForm As HelixPile.FormMainNew, ByRef MSG As FileUtilities.LogFile, ByRef ModelSpaceDataServices As CountryLookup.ProjectModel) As Boolean


            Dim DoubleToeEmbed As Double
            Dim QAddOption As Double
            Dim sMessage As String

            ' counter3 (GetInt(45)) caps the number of passes, counted in DoubleToeEmbed.
            Dim counter3 As Integer = BinaryResources.GetInt(45)
            ' The return value starts as GetInt(1) <> 0 and is replaced by GetInt(0) <> 0 only
            ' when the bm target is met, so every early Exit While returns the initial value.
            Optimize_ToeEmbedment_NoSupports = BinaryResources.GetInt(1) <> 0
            Dim ToeEmbedTest As Double = BinaryResources.GetDouble(60)
            Dim ofp1 As Integer = BinaryResources.GetInt(1)
            Dim ofpSaved As Integer

            ' The depth margin above Info.Bottom becomes GetDouble(9) for unit systems from
            ' GetInt(3) upward.
            If Info.UnitSystem >= BinaryResources.GetInt(3) Then ToeEmbedTest = BinaryResources.GetDouble(9)

            Dim DefaultQToeEmbed As Double = RedesignData.Toe_DL

            ' The first analysis fills the stage's bm and bl and the solver's RES.bb, which fix
            ' the starting toe elevation.
            Call Conventional_Method(StageCriticalPositve, Solver, Stages(StageCriticalPositve), Design.Supports2, Stages(StageCriticalPositve).WaterData, CurrentBoring, Info, WallIndex, BoringFootings, CodeSet, Design, txtProgress, ProgressValue, counter, ofp1, sMessage, bUseCustomLineMode, Stages(StageCriticalPositve).MyXML, MyGxlForm, Design.Walls(WallIndex).MyWall, Design.GetWallSection(WallIndex, ModelSpaceDataServices), MSG, ModelSpaceDataServices)

            ' The starting toe is the elevation of node RES.bb(stage), lowered by the stage's bl
            ' when its initial bm is at least GetDouble(9).
            If Stages(StageCriticalPositve).bm >= BinaryResources.GetDouble(9) Then
                QAddOption = Solver.RES.EL(Solver.RES.bb(StageCriticalPositve)) - Stages(StageCriticalPositve).bl
            Else
                QAddOption = Solver.RES.EL(Solver.RES.bb(StageCriticalPositve))
            End If

            Dim lngMinElevationSearchIncrement As Double = BinaryResources.GetDouble(17)
            Dim lngElevationSeachDepth As Double = BinaryResources.GetDouble(83)
            ' For unit systems above GetInt(0), the length grid uses GetDouble(1) instead of
            ' GetDouble(17).
            If Design.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then lngMinElevationSearchIncrement = BinaryResources.GetDouble(1)


            ' bm is overwritten with GetDouble(9), so the While test starts from that value and
            ' the loop runs only when Toe_FS_Cantilever exceeds it.
            Stages(StageCriticalPositve).bm = BinaryResources.GetDouble(9)
            While Stages(StageCriticalPositve).bm < RedesignData.Toe_FS_Cantilever
' GoTo A re-enters just below the While test, so a retry skips the bm comparison and always lowers
' the wall again. Comparing DoubleToeEmbed with counter3 bounds both normal passes and these
' jumps.
A:
                DoubleToeEmbed += BinaryResources.GetDouble(9)

                If DoubleToeEmbed > counter3 Then
                    Exit While
                End If
                ' Each pass lowers the toe by Toe_DL, turns it into a length below RES.Top, floors
                ' that length to a multiple of the grid and turns it back. Ignoring rounding, Top
                ' 100, toe 80, Toe_DL 0.5 and grid 0.5 give L 20.5, kept by the floor, so the toe
                ' is 79.5. Int floors positive values, so snapping can only shorten L.
                QAddOption = Math.Round((QAddOption - DefaultQToeEmbed), BinaryResources.GetInt(3))
                Solver.RES.L = Math.Round((Solver.RES.Top - QAddOption), BinaryResources.GetInt(2))
                Solver.RES.L = Math.Round(Int(Solver.RES.L / lngMinElevationSearchIncrement) * lngMinElevationSearchIncrement, BinaryResources.GetInt(2))
                QAddOption = Solver.RES.Top - Solver.RES.L
                ' The new toe elevation is stored on the stage; once it is below Info.Bottom plus
                ' ToeEmbedTest, the search ends without success.
                Stages(StageCriticalPositve).WallBottomActive = QAddOption
                If QAddOption < Info.Bottom + ToeEmbedTest Then Exit While

                Try
                    ' Rebuilds the wall elevations for the new length; if that throws, the search
                    ' stops with the initial return value.
                    Call WallDesign.SetUpWallElevationsNew(Design.Supports2, Design.Walls(WallIndex), CurrentBoring, Design, WallIndex, BinaryResources.GetInt(0) <> 0, ModelSpaceDataServices)
                Catch ex As Exception
                    Exit While
                End Try
                ' The solver arrays, groundwater levels, water pressures and vertical stresses,
                ' spring strengths and spring states are rebuilt in this order for the new length
                ' before CalculateStage reruns the stage. Exceptions from the groundwater step are
                ' ignored.
                WallDesign.RedimensionWallParameters(Solver, (Stages.Count - BinaryResources.GetInt(0)), Design, BinaryResources.GetInt(1) <> 0, -1, WallIndex, Design.Walls(WallIndex).MyWall, ModelSpaceDataServices)
                Try
                    Call FlowBoundaryHelpers.Set_GroundWaterEL(Design.Walls(BinaryResources.GetInt(1)).GroundWater, BinaryResources.GetInt(0), Design.GetNumberOfStages(), Design, BinaryResources.GetInt(1))
                Catch ex As Exception

                End Try

                Call CalculateLEM_WaterPressuresAndVerticalStresses(StageCriticalPositve, Solver, Design, Stages(StageCriticalPositve), GroundWater, CurrentBoring, BoringFootings, CodeSet, bUseCustomLineMode, WallIndex, Info, Design.Walls(WallIndex).MyWall, MSG, ModelSpaceDataServices)
                Call SetUp_SoilSpringStrengths(CurrentBoring, Solver, Stages, GroundWater, BoringFootings, CodeSet, Design, BinaryResources.GetInt(0) <> 0, WallIndex, bUseCustomLineMode, BinaryResources.GetInt(0) <> 0, MSG, ModelSpaceDataServices.Borings, ModelSpaceDataServices.Sleeves, ModelSpaceDataServices.SptRecords, ModelSpaceDataServices.CptRecords, ModelSpaceDataServices)
                ' SetUp_SoilSprings_AtRest and then Reset_SoilSprings, both with GetInt(1), put
                ' the springs in their starting state for the new run.
                Call SetUp_SoilSprings_AtRest(BinaryResources.GetInt(1), Solver)
                Call Reset_SoilSprings(BinaryResources.GetInt(1), Solver)

                ' UnitConversions.ProjectName is rebuilt each pass as a caption from decoded text
                ' pieces, the stage, DoubleToeEmbed minus GetDouble(9), the current length Top
                ' minus L, bm and DoubleToeEmbed.
                UnitConversions.ProjectName = TextDecoder.Decode("System Failure Consideration for Stage ", 57830) & CStr(StageCriticalPositve) & TextDecoder.Decode(" Run.", 59307)
                UnitConversions.ProjectName = UnitConversions.ProjectName & TextDecoder.Decode("Determine minimum soil springs needed to terminate tension crack: ", 59698) & CStr(DoubleToeEmbed - BinaryResources.GetDouble(9)) & TextDecoder.Decode("Is GW in the active zone (agon, agon1)? = ", 57479) & CStr(Math.Round(Solver.RES.Top - Solver.RES.L, BinaryResources.GetInt(2))) & TextDecoder.Decode("Soil springs spaced at ", 61189) & CStr(Math.Round(Stages(StageCriticalPositve).bm, BinaryResources.GetInt(2))) & TextDecoder.Decode(" Run.", 59307)
                UnitConversions.ProjectName = UnitConversions.ProjectName & TextDecoder.Decode("Toe penetration depth =", 59836) & CStr(DoubleToeEmbed)

                ' ofp is saved and restored so that changes CalculateStage makes to it do not
                ' carry from pass to pass or back to the caller.
                ofpSaved = ofp
                Call CalculateStage(StageCriticalPositve, Solver, Stages(StageCriticalPositve), Design.Supports2, Design.Walls(WallIndex).Stages(StageCriticalPositve).WaterData, CurrentBoring, Info, WallIndex, BoringFootings, CodeSet, Design, txtProgress, ProgressValue, counter, txtCounter, progressBar, ofp, bUseCustomLineMode, MyGxlForm, BinaryResources.GetInt(1) <> 0, Design.FootingCount, Design.Walls(WallIndex).MyWall, Design.GetWallSection(WallIndex, ModelSpaceDataServices), MSG, ModelSpaceDataServices)
                ofp = ofpSaved

                ' When cd is set, axial forces and geotechnical capacity are rechecked with the
                ' pile settings at PileSettingsList(GetInt(1)). A ValuesBq above GetDouble(9) for
                ' the stage sends the search back to lower the toe before bm is looked at.
                If Stages(StageCriticalPositve).cd Then
                    Call Solver.SetMaxMinAxialForces(StageCriticalPositve)
                    Call PileAnalysis.PileSettingsList(BinaryResources.GetInt(1)).WallAxialGeotechCapacityCalcs(StageCriticalPositve, Design, WallIndex, Stages(StageCriticalPositve).DR_Side, PileAnalysis.PileSettingsList(BinaryResources.GetInt(1)), CurrentBoring, BoringFootings, PileAnalysis.PileSettingsList(BinaryResources.GetInt(1)).UseBonds, MSG, ModelSpaceDataServices)
                    If Solver.ValuesBq(StageCriticalPositve) > BinaryResources.GetDouble(9) Then
                        GoTo A
                    End If

                End If

                ' When both ce and cn are set, a cl below lngElevationSeachDepth also forces
                ' another lowering.
                If Stages(StageCriticalPositve).ce AndAlso Stages(StageCriticalPositve).cn Then
                    If Stages(StageCriticalPositve).cl < lngElevationSeachDepth Then
                        GoTo A
                    End If
                End If

                ' Success is declared only here: bm reaching Toe_FS_Cantilever sets the return
                ' value and copies the solver's L onto the wall.
                If Stages(StageCriticalPositve).bm >= RedesignData.Toe_FS_Cantilever Then
                    Optimize_ToeEmbedment_NoSupports = BinaryResources.GetInt(0) <> 0
                    Design.Walls(WallIndex).MyWall.L = Solver.RES.L
                    Exit While
                End If

            End While

        End Function

        'Redimension Wall and Check Elevation
        Public Shared Function StageCriticalToeFS(ByRef Design As SummaryTableBuilder.DesignSection, ByRef StageNumber As Integer) As Integer
            ' Takes the stage list of Design.Walls(StageNumber), so the argument is used as a wall
            ' index.
            Return StageCriticalToeFS(Design.Walls(StageNumber).Stages)
        End Function
        ''' <summary>
        ''' Scans indices GetInt(1) through Count minus GetInt(0) for the smallest bm, starting from
        ''' the ceiling GetDouble(485). Because the test is &lt;=, ties go to the later stage. If no
        ''' bm is at or below the ceiling, GetInt(1) is returned.
        ''' </summary>
        Public Shared Function StageCriticalToeFS(ByRef stageFromlist As List(Of StageListHelpers.StageSettings)) As Integer
            Dim num As Double = BinaryResources.GetDouble(485)
            Dim nummin As Integer = BinaryResources.GetInt(1)
            Dim num3 As Integer = (stageFromlist.Count - BinaryResources.GetInt(0))
            Dim index As Integer = BinaryResources.GetInt(1)
            Do While (index <= num3)
                If (stageFromlist.Item(index).bm <= num) Then
                    nummin = index
                    num = stageFromlist.Item(index).bm
                End If
                index += BinaryResources.GetInt(0)
            Loop
            Return nummin
        End Function
        ''' <summary>
        ''' Asks each support element in Surcharges2 to reset its results, sized for the section's
        ''' stage count.
        ''' </summary>
        Public Shared Sub ResetSupportElementResults(ByRef Design As SummaryTableBuilder.DesignSection, ByRef LaysHackOnly As Boolean, ByRef ModelSpaceDataServices As CountryLookup.ProjectModel)
            Dim intNumberOfStages = Design.GetNumberOfStages()
            For Each aSptElmCalcs In Design.Surcharges2
                aSptElmCalcs.ResetResults(intNumberOfStages, LaysHackOnly, ModelSpaceDataServices)
            Next
        End Sub
        ''' <summary>
        ''' Runs the per-stage overload once for each stage from GetInt(1) to the stage count; the
        ''' stage index lands in the parameter that overload names BoringNumber.
        ''' </summary>
        Public Shared Sub CalculateSupportElementCapacities(ByRef Design As SummaryTableBuilder.DesignSection, ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef CurrentBoring As BoringHelpers.Boring, ByRef strLayBackNumber As List(Of EarthPressure.SoilLayer2), ByVal intBoring As Integer, ByVal LaysHackOnly As Boolean, ByRef UseCustomPiles As Boolean, ByRef sDefaultDirectoryPath As String, ByRef CapacitySheetBaseName As String,
                                                            ByRef Weep As Boolean, ByRef ModelSpaceDataServices As CountryLookup.ProjectModel)
            Dim intNumberOfStages = Design.GetNumberOfStages()
            For StageIndex = BinaryResources.GetInt(1) To intNumberOfStages
                CalculateSupportElementCapacities(Design, CodeSet, CurrentBoring, strLayBackNumber, intBoring, LaysHackOnly, UseCustomPiles, sDefaultDirectoryPath, CapacitySheetBaseName, StageIndex, Weep, ModelSpaceDataServices)
            Next
        End Sub

    End Class
End Module

Partial Module SoilSpringSetup

    ''' <summary>
    ''' Toe embedment of a supported wall: as Optimize_ToeEmbedment_NoSupports does for a cantilever, the
    ''' wall bottom is lowered by the redesign step (Toe_DL) and the critical stage analysed again, with
    ''' its supports, until its toe factor of safety (ToeRotationFS) reaches the redesign's Toe_FS.
    ''' Returns what the cantilever routine returns: the initial value while the target is not reached.
    ''' </summary>
    Public Function Optimize_ToeEmbedment_withSupports(ByRef StageCritical As Integer, ByRef Solver As WallAnalysis.WallSolver, ByRef Stages As List(Of StageListHelpers.StageSettings),
                                                       ByRef GroundWater As FlowBoundaryHelpers.FlowSettings, ByRef CurrentBoring As BoringHelpers.Boring, ByRef Supports As List(Of SoilReinforcement.Support),
                                                       ByRef RedesignData As RedesignHelpers.RedesignSettings, ByVal Info As ProjectInfoHelper.ProjectInfo2, ByVal WallIndex As Integer,
                                                       ByRef BoringFootings As List(Of EarthPressure.SoilLayer2), ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef Design As SummaryTableBuilder.DesignSection,
                                                       ByRef txtProgress As TextBox, ByVal ProgressValue As Integer, ByVal counter As Integer, ByRef txtCounter As TextBox, ByRef progressBar As ProgressBar,
                                                       ByRef ofp As Integer, ByRef bUseCustomLineMode As Boolean, ByRef MyGxlForm As HelixPile.FormMainNew, ByRef MSG As FileUtilities.LogFile,
                                                       ByRef Project As CountryLookup.ProjectModel) As Boolean
        ' Result keeps GetInt(1) <> 0 unless the final check finds the target reached.
        Dim Result As Boolean = BinaryResources.GetInt(1) <> 0
        ' MaxSteps caps the passes. ToeEmbedTest and SearchIncrement change with the unit system
        ' exactly as in the cantilever search.
        Dim MaxSteps As Integer = BinaryResources.GetInt(45)
        Dim ToeEmbedTest As Double = BinaryResources.GetDouble(60)
        If Info.UnitSystem >= BinaryResources.GetInt(3) Then ToeEmbedTest = BinaryResources.GetDouble(9)
        Dim SearchIncrement As Double = BinaryResources.GetDouble(17)
        If Design.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then SearchIncrement = BinaryResources.GetDouble(1)
        ' The loop test reads ToeRotationFS from Stage, which CalculateStage receives on every
        ' pass.
        Dim Stage As StageListHelpers.StageSettings = Stages(StageCritical)
        Dim nStep As Integer
        Dim ofpSaved As Integer

        ' No initial analysis runs first: the test uses the ToeRotationFS already on the stage. A
        ' stage already at or above Toe_FS skips the loop and is reported as a success with the
        ' current L.
        Do While Stage.ToeRotationFS < RedesignData.Toe_FS
            nStep += 1
            If nStep > MaxSteps Then Exit Do
            ' The length grows directly: L plus Toe_DL, floored to a multiple of SearchIncrement.
            ' With L 20, Toe_DL 0.5 and an increment of 0.5, the new L is 20.5 and the toe sits at
            ' Top minus 20.5.
            Dim NewLength As Double = Math.Round(Solver.RES.L + RedesignData.Toe_DL, BinaryResources.GetInt(2))
            Solver.RES.L = Math.Round(Int(NewLength / SearchIncrement) * SearchIncrement, BinaryResources.GetInt(2))
            Stage.WallBottomActive = Solver.RES.Top - Solver.RES.L
            ' A toe below Info.Bottom plus ToeEmbedTest ends the search; the final check then
            ' decides the result from the last analysed ToeRotationFS.
            If Stage.WallBottomActive < Info.Bottom + ToeEmbedTest Then Exit Do
            Try
                ' If the elevation rebuild throws, the loop ends and the stage keeps the results
                ' of the previous pass.
                WallDesign.SetUpWallElevationsNew(Supports, Design.Walls(WallIndex), CurrentBoring, Design, WallIndex, BinaryResources.GetInt(0) <> 0, Project)
            Catch ex As Exception
                Exit Do
            End Try
            ' The same rebuild order as the cantilever search follows, but without the groundwater
            ' level reset and without axial or stability retries.
            WallDesign.RedimensionWallParameters(Solver, Stages.Count - BinaryResources.GetInt(0), Design, BinaryResources.GetInt(1) <> 0, -1, WallIndex, Design.Walls(WallIndex).MyWall, Project)
            MseCalculator.CalculateLEM_WaterPressuresAndVerticalStresses(StageCritical, Solver, Design, Stage, GroundWater, CurrentBoring, BoringFootings, CodeSet, bUseCustomLineMode, WallIndex, Info, Design.Walls(WallIndex).MyWall, MSG, Project)
            MseCalculator.SetUp_SoilSpringStrengths(CurrentBoring, Solver, Stages, GroundWater, BoringFootings, CodeSet, Design, BinaryResources.GetInt(0) <> 0, WallIndex, bUseCustomLineMode, BinaryResources.GetInt(0) <> 0, MSG, Project.Borings, Project.Sleeves, Project.SptRecords, Project.CptRecords, Project)
            SetUp_SoilSprings_AtRest(BinaryResources.GetInt(1), Solver)
            Reset_SoilSprings(BinaryResources.GetInt(1), Solver)
            ' ofp is restored after CalculateStage so each pass starts from the caller's value.
            ofpSaved = ofp
            MseCalculator.CalculateStage(StageCritical, Solver, Stage, Supports, Design.Walls(WallIndex).Stages(StageCritical).WaterData, CurrentBoring, Info, WallIndex, BoringFootings, CodeSet, Design, txtProgress, ProgressValue, counter, txtCounter, progressBar, ofp, bUseCustomLineMode, MyGxlForm, BinaryResources.GetInt(1) <> 0, Design.FootingCount, Design.Walls(WallIndex).MyWall, Design.GetWallSection(WallIndex, Project), MSG, Project)
            ofp = ofpSaved
        Loop

        ' Success depends only on ToeRotationFS after the loop, whether the loop ran, hit MaxSteps
        ' or left early.
        If Stage.ToeRotationFS >= RedesignData.Toe_FS Then
            Result = BinaryResources.GetInt(0) <> 0
            Design.Walls(WallIndex).MyWall.L = Solver.RES.L
        End If
        Return Result
    End Function

End Module
