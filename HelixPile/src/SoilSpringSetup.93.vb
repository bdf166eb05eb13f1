Partial Module SoilSpringSetup
    ''' <summary>
    ''' Builds one reaction force per distinct node that carries active supports on wall w, then
    ''' places those forces with Place_SupportReaction. Side pressures are integrated over bands of
    ''' nodes around each support, wall line loads are added, and the totals are scaled by
    ''' R.Spacing. Forces are split among supports that share a node. When Use_FS_PAS applies and
    ''' Force is nonzero, FS_Toe_MULTI_PAS_DISTRIBUTED is then run for the stage.
    ''' </summary>
    Public Sub Multi_DistributeF(ByRef i As Integer, ByRef Selcase As StageListHelpers.StageSettings,
                                 ByRef Watercontours As List(Of SoilReinforcement.Support),
                                 ByRef R As WallAnalysis.WallSolver,
                                 ByRef FR As FlowBoundaryHelpers.AnalysisOptions,
                                 ByVal Fac_Method As Integer,
                                 ByRef GrandLinks As List(Of LineLoads.LineLoad),
                                 ByVal w%,
                                 ByRef Design As SummaryTableBuilder.DesignSection,
                                 ByRef WG As BoringHelpers.Boring,
                                 ByRef SSM As SoilCodeDefaults.SoilCodeSet,
                                 ByRef iCase%, ByRef IsULS As Boolean, ByRef EQ#, ByRef LogErrors$, ByRef pan$,
                                 ByRef ValidateData As Boolean,
                                 ByRef FW As FormulaFormatting.FractionBuilder, ByVal TopBaseZ#,
                                 ByRef SoilMaterials As List(Of EarthPressure.SoilLayer2),
                                 ByRef CF As WallAnalysis.RetainingWall, ByRef Proj As CountryLookup.ProjectModel)
        Dim Layer_iAtEL_Tow%()
        Dim ConcernedLoadIndexes%()
        Dim Layer_EL_Tow#
        Dim FacEQN$ = ""
        Dim IsUndrained As Boolean
        Dim TowBoundaries#(,)
        Dim RES As Double
        Dim Force As Double = 0
        Dim Pas_Base As Double
        LogErrors = LogErrors & vbCrLf & pan & "------------------------" & vbCrLf
        Dim NumberOfLoadIndexes As Integer = -1
        ' Only UndrainedAnalysis = 3 marks the case undrained; the flag reaches only
        ' FS_Toe_MULTI_PAS_DISTRIBUTED.
        If Selcase.UndrainedAnalysis = 3 Then
            IsUndrained = True
        End If
        Dim jL%, jw%, jSort%, jCheck%
        Dim ub As Integer
        Dim Temp_LayerIndex%
        Dim Temp_LoadIndex%
        Dim ReductionFactor#
        Dim Temp_Load_Indexes%()
        Dim Consecutive_Identical_Layers%()
        Dim Max_Consective_Identical_Layers%
        Dim LF#
        If ValidateData Then
            FW.Add_SimpleText(" ")
            FW.Add_SimpleText("Force Polygon: " & Selcase.Name)
        End If
        ' ReductionFactor is applied to every segment length in the pressure integrals below, the
        ' same inclination scaling used elsewhere in this module.
        ReductionFactor = 1.0 / ReturnWallInclinedCosSine(CF)

        ' A support is kept when it is active in stage i, either of its wall indexes equals w, and
        ' its Elevation lies above RES.EL at RES.bb(i). The node index and list index arrays grow
        ' together, one slot per kept support.
        For jL = 0 To Watercontours.Count - 1
            If Watercontours(jL).IsActive(i) = True Then
                If Watercontours(jL).WallIndex = w Or Watercontours(jL).WallIndexEnd = w Then
                    If Watercontours(jL).Elevation > R.RES.EL(R.RES.bb(i)) Then
                        NumberOfLoadIndexes = NumberOfLoadIndexes + 1
                        ReDim Preserve Layer_iAtEL_Tow(NumberOfLoadIndexes)
                        ReDim Preserve ConcernedLoadIndexes(NumberOfLoadIndexes)
                        Layer_iAtEL_Tow(NumberOfLoadIndexes) = WallDesign.Find_iAtEL(R, Watercontours(jL).Elevation)
                        Layer_EL_Tow = R.RES.EL(Layer_iAtEL_Tow(NumberOfLoadIndexes))
                        ConcernedLoadIndexes(NumberOfLoadIndexes) = jL
                        FacEQN = FacEQN & jL & "=QLC(]L1[" & Layer_iAtEL_Tow(NumberOfLoadIndexes) & vbCrLf
                    End If
                End If
            End If
        Next jL
        ' The copy is deduplicated while Layer_iAtEL_Tow keeps every support's node for the
        ' grouping below.
        ReDim Temp_Load_Indexes(NumberOfLoadIndexes)
        For jL = 0 To NumberOfLoadIndexes
            Temp_Load_Indexes(jL) = Layer_iAtEL_Tow(jL)
        Next jL
' On the first duplicate found, later entries shift left and the array shrinks by one, then the
' scan restarts. For example, [5, 8, 5] becomes [5, 8], keeping first occurrences in order.
CheckSimilarDoubleIndexes:
        ub = Temp_Load_Indexes.GetUpperBound(0)
        For jL = 0 To ub - 1
            For jw = jL + 1 To ub
                If Temp_Load_Indexes(jL) = Temp_Load_Indexes(jw) Then
                    For jSort = jw To ub - 1
                        Temp_Load_Indexes(jSort) = Temp_Load_Indexes(jSort + 1)
                    Next jSort
                    ReDim Preserve Temp_Load_Indexes(ub - 1)
                    GoTo CheckSimilarDoubleIndexes
                End If
            Next jw
        Next jL
        ub = Temp_Load_Indexes.GetUpperBound(0)
        ' Each count starts at -1 and rises once per support at that node, so it holds the number
        ' of extra supports; a node with three supports ends at 2.
        ReDim Consecutive_Identical_Layers(ub)

        For jL = 0 To ub
            Consecutive_Identical_Layers(jL) = -1
        Next jL
        ' Grouping runs only when duplicates were removed. Otherwise every count stays -1 and
        ' TowBoundaries is never allocated or read.
        If ub < NumberOfLoadIndexes Then
            For jL = 0 To ub
                For jw = 0 To NumberOfLoadIndexes
                    If Temp_Load_Indexes(jL) = Layer_iAtEL_Tow(jw) Then Consecutive_Identical_Layers(jL) += 1
                Next jw
            Next jL
            Max_Consective_Identical_Layers = 0
            For jL = 0 To ub
                If Consecutive_Identical_Layers(jL) > Max_Consective_Identical_Layers Then _
                    Max_Consective_Identical_Layers = Consecutive_Identical_Layers(jL)
            Next jL
            ' Row jL of TowBoundaries lists, in original order, the list indexes of all supports
            ' at distinct node jL. Rows are padded to the largest group.
            ReDim TowBoundaries(ub, Max_Consective_Identical_Layers)
            For jL = 0 To ub
                jCheck = 0
                For jw = 0 To NumberOfLoadIndexes
                    If Temp_Load_Indexes(jL) = Layer_iAtEL_Tow(jw) Then
                        TowBoundaries(jL, jCheck) = ConcernedLoadIndexes(jw)
                        jCheck = jCheck + 1
                    End If
                Next jw
            Next jL
            ' From here on there is one entry per distinct node, represented by the first support
            ' of its group.
            ReDim Layer_iAtEL_Tow(ub)
            ReDim ConcernedLoadIndexes(ub)
            For jL = 0 To ub
                Layer_iAtEL_Tow(jL) = Temp_Load_Indexes(jL)
                ConcernedLoadIndexes(jL) = CInt(TowBoundaries(jL, 0))
            Next jL
            NumberOfLoadIndexes = ub
        End If

        ' Exchange sort by node index; both arrays are swapped together so each node keeps its
        ' support.
        For jw = 0 To NumberOfLoadIndexes
            For jSort = jw To NumberOfLoadIndexes
                If Layer_iAtEL_Tow(jw) > Layer_iAtEL_Tow(jSort) Then
                    Temp_LayerIndex = Layer_iAtEL_Tow(jw)
                    Temp_LoadIndex = ConcernedLoadIndexes(jw)
                    Layer_iAtEL_Tow(jw) = Layer_iAtEL_Tow(jSort)
                    ConcernedLoadIndexes(jw) = ConcernedLoadIndexes(jSort)
                    Layer_iAtEL_Tow(jSort) = Temp_LayerIndex
                    ConcernedLoadIndexes(jSort) = Temp_LoadIndex
                End If
            Next jSort
        Next jw

        ' The NumberOfLoadIndexes + 2 band boundaries are: 0, the midpoints between neighbouring
        ' support nodes, and the midpoint between the last support node and RES.bb(i). Nodes 3 and
        ' 8 give 5.5, stored as 6 because VB rounds halves to even when converting to Integer.
        Dim ConcernedLayer%() = New Integer(NumberOfLoadIndexes + 1) {}

        ConcernedLayer(0) = 0
        For jL = 0 To NumberOfLoadIndexes - 1
            ConcernedLayer(jL + 1) = (Layer_iAtEL_Tow(jL) + Layer_iAtEL_Tow(jL + 1)) / 2
            LogErrors = LogErrors & pan & "Consecutive_Identical_Layers " & jL & " R.FR.ELw " & Math.Round(R.RES.EL(ConcernedLayer(jL)), 3) & "to " & Math.Round(R.RES.EL(ConcernedLayer(jL + 1)), 3) & vbCrLf
            If ValidateData Then
                FW.Add_SimpleText("Layers " & jL & " between elevations " & Math.Round(R.RES.EL(ConcernedLayer(jL)), 3) & " and " & Math.Round(R.RES.EL(ConcernedLayer(jL + 1)), 3))
            End If
        Next jL
        ConcernedLayer(NumberOfLoadIndexes + 1) = (Layer_iAtEL_Tow(NumberOfLoadIndexes) + R.RES.bb(i)) / 2
        ' With a single support the loop above does not run, so the last band is logged only when
        ' there are two or more.
        If NumberOfLoadIndexes > 0 Then
            jL = NumberOfLoadIndexes
            LogErrors = LogErrors & pan & "Consecutive_Identical_Layers " & jL & " R.FR.ELw " & Math.Round(R.RES.EL(ConcernedLayer(jL)), 3) & "to " & Math.Round(R.RES.EL(ConcernedLayer(jL + 1)), 3) & vbCrLf
            If ValidateData Then
                FW.Add_SimpleText("Layers " & jL & " between elevations " & Math.Round(R.RES.EL(ConcernedLayer(jL)), 3) & " and " & Math.Round(R.RES.EL(ConcernedLayer(jL + 1)), 3))
            End If
        End If
        LogErrors = LogErrors & pan & "J(" & Math.Round(R.RES.EL(ConcernedLayer(NumberOfLoadIndexes + 1)), 3) & ") to El. fitted around Wall " & Math.Round(R.RES.EL(R.RES.bb(i)), 3) & vbCrLf
        If ValidateData Then
            FW.Add_SimpleText(" + J(" & Math.Round(R.RES.EL(ConcernedLayer(NumberOfLoadIndexes + 1)), 3) & ") to El. fitted around Wall " & Math.Round(R.RES.EL(R.RES.bb(i)), 3))
        End If
        For jL = 0 To NumberOfLoadIndexes + 1
            RES = R.RES.EL(ConcernedLayer(jL))
        Next jL
        Dim Force_QLC#() = New Double(NumberOfLoadIndexes) {}
        ' Each segment jL to jL + 1 adds half the sum of the end pressures times its RES.EL drop
        ' and ReductionFactor. Fac_Method -1 uses the active springs and WaterPressureO minus
        ' WaterPressureP. Fac_Method 1 uses the passive springs with the water terms reversed.
        ' Surcharges are multiplied by -Fac_Method.
        For jw = 0 To NumberOfLoadIndexes
            For jL = ConcernedLayer(jw) To ConcernedLayer(jw + 1) - 1
                If Fac_Method = -1 Then
                    RES = 0.5 * ReductionFactor * (R.RES.EL(jL) - R.RES.EL(jL + 1)) * (R.EarthquakeAc(jL + 1, i) + R.EarthquakeAd(jL, i) + R.ActiveSpringsB(jL).R(i) + R.WaterPressureO(jL, i) - R.WaterPressureP(jL, i) + R.SurchargeL(jL, i) * -Fac_Method + R.ActiveSpringsA(jL + 1).R(i) + R.WaterPressureO(jL + 1, i) - R.WaterPressureP(jL + 1, i) + R.SurchargeK(jL + 1, i) * -Fac_Method)
                End If
                If Fac_Method = 1 Then
                    RES = 0.5 * ReductionFactor * (R.RES.EL(jL) - R.RES.EL(jL + 1)) * (R.EarthquakeAc(jL + 1, i) + R.EarthquakeAd(jL, i) + R.PassiveSpringsB(jL).R(i) + R.WaterPressureP(jL, i) - R.WaterPressureO(jL, i) + R.SurchargeL(jL, i) * -Fac_Method + R.PassiveSpringsA(jL + 1).R(i) + R.WaterPressureP(jL + 1, i) - R.WaterPressureO(jL + 1, i) + R.SurchargeK(jL + 1, i) * -Fac_Method)
                End If
                Force_QLC(jw) = Force_QLC(jw) + RES
            Next jL
        Next jw
        ' Force integrates the same expression from the start of the last band up to the last
        ' support's node.
        For jL = ConcernedLayer(NumberOfLoadIndexes) To Layer_iAtEL_Tow(NumberOfLoadIndexes) - 1
            If Fac_Method = -1 Then
                RES = 0.5 * ReductionFactor * (R.RES.EL(jL) - R.RES.EL(jL + 1)) * (R.EarthquakeAc(jL + 1, i) + R.EarthquakeAd(jL, i) + R.ActiveSpringsB(jL).R(i) + R.WaterPressureO(jL, i) - R.WaterPressureP(jL, i) + R.SurchargeL(jL, i) * -Fac_Method + R.ActiveSpringsA(jL + 1).R(i) + R.WaterPressureO(jL + 1, i) - R.WaterPressureP(jL + 1, i) + R.SurchargeK(jL + 1, i) * -Fac_Method)
            End If
            If Fac_Method = 1 Then
                RES = 0.5 * ReductionFactor * (R.RES.EL(jL) - R.RES.EL(jL + 1)) * (R.EarthquakeAc(jL + 1, i) + R.EarthquakeAd(jL, i) + R.PassiveSpringsB(jL).R(i) + R.WaterPressureP(jL, i) - R.WaterPressureO(jL, i) + R.SurchargeL(jL, i) * -Fac_Method + R.PassiveSpringsA(jL + 1).R(i) + R.WaterPressureP(jL + 1, i) - R.WaterPressureO(jL + 1, i) + R.SurchargeK(jL + 1, i) * -Fac_Method)
            End If
            Force = Force + RES
        Next jL

        Try
            ' A line load goes to band jw when ZPositions(i) is below RES.EL at the band start and
            ' R.RES.L is above RES.EL at the band end. It is scaled by its load factor and signed
            ' by -Fac_Method. Any exception abandons the remaining loads but keeps what has
            ' already been added.
            If GrandLinks.Count > 0 Then
                ub = GrandLinks.Count - 1
                For jw = 0 To NumberOfLoadIndexes
                    For jL = 0 To ub
                        If GrandLinks(jL).IsActive(i) And GrandLinks(jL).IsOnWall Then
                            If GrandLinks(jL).WallIndex = w Then
                                If GrandLinks(jL).ZPositions(i) < R.RES.EL(ConcernedLayer(jw)) And R.RES.L > R.RES.EL(ConcernedLayer(jw + 1)) Then
                                    LF = FootingLoadFactors.LoadFactor_LineLoad(i, GrandLinks(jL), jL, Design, Selcase, SSM, iCase, LogErrors, Fac_Method, IsULS, EQ, pan)
                                    Force_QLC(jw) = Force_QLC(jw) + GrandLinks(jL).PxLoads(i) * -Fac_Method * LF
                                End If
                            End If
                        End If
                    Next jL
                Next jw
                ' Loads exactly on a band boundary are handled separately, because the strict
                ' comparison above skips them for that band.
                For jw = 0 To NumberOfLoadIndexes
                    For jL = 0 To ub
                        If GrandLinks(jL).IsActive(i) And GrandLinks(jL).IsOnWall Then
                            If GrandLinks(jL).WallIndex = w Then
                                If jw = 0 AndAlso GrandLinks(jL).ZPositions(i) = R.RES.EL(ConcernedLayer(0)) Then
                                    LF = FootingLoadFactors.LoadFactor_LineLoad(i, GrandLinks(jL), jL, Design, Selcase, SSM, iCase, LogErrors, Fac_Method, IsULS, EQ, pan)
                                    Force_QLC(jw) = Force_QLC(jw) + -Fac_Method * GrandLinks(jL).PxLoads(i) * LF
                                End If
                                ' A load on an interior boundary is split equally between the two
                                ' bands. For example, Px 10, LF 1.2 and Fac_Method -1 add 6 to
                                ' each.
                                If ConcernedLayer(jw) > 0 And jw < NumberOfLoadIndexes AndAlso GrandLinks(jL).ZPositions(i) = R.RES.EL(ConcernedLayer(jw)) Then
                                    LF = FootingLoadFactors.LoadFactor_LineLoad(i, GrandLinks(jL), jL, Design, Selcase, SSM, iCase, LogErrors, Fac_Method, IsULS, EQ, pan)
                                    Force_QLC(jw) = Force_QLC(jw) + -Fac_Method * GrandLinks(jL).PxLoads(i) / 2 * LF
                                    Force_QLC(jw + 1) = Force_QLC(jw + 1) + -Fac_Method * GrandLinks(jL).PxLoads(i) / 2 * LF
                                End If
                                If ConcernedLayer(jw) > 0 And jw = NumberOfLoadIndexes AndAlso GrandLinks(jL).ZPositions(i) = R.RES.EL(ConcernedLayer(jw)) Then
                                    LF = FootingLoadFactors.LoadFactor_LineLoad(i, GrandLinks(jL), jL, Design, Selcase, SSM, iCase, LogErrors, Fac_Method, IsULS, EQ, pan)
                                    Force_QLC(jw) = Force_QLC(jw) + -Fac_Method * GrandLinks(jL).PxLoads(i) * LF
                                End If
                            End If
                        End If
                    Next jL
                Next jw
            End If
        Catch ex As Exception
        End Try

        'With the Top Node
        Try
            ' Wall loads below the start of the last band go into Force when R.RES.L is at or
            ' above the last support node's RES.EL.
            If GrandLinks.Count > 0 Then
                ub = GrandLinks.Count - 1
                For jL = 0 To ub
                    If GrandLinks(jL).IsActive(i) And GrandLinks(jL).IsOnWall Then
                        If GrandLinks(jL).WallIndex = w Then
                            If GrandLinks(jL).ZPositions(i) < R.RES.EL(ConcernedLayer(NumberOfLoadIndexes)) And R.RES.L >= R.RES.EL(Layer_iAtEL_Tow(NumberOfLoadIndexes)) Then
                                LF = FootingLoadFactors.LoadFactor_LineLoad(i, GrandLinks(jL), jL, Design, Selcase, SSM, iCase, LogErrors, Fac_Method, IsULS, EQ, pan)
                                Force = Force + GrandLinks(jL).PxLoads(i) * -Fac_Method * LF
                            End If
                        End If
                    End If
                Next jL
            End If
        Catch ex As Exception
        End Try

        If ValidateData Then
            FW.Add_SimpleEqual("", "δS", CStr(Math.Round(R.Spacing, 3)), Proj.GeneralInfo.pan)
        End If

        For jL = 0 To NumberOfLoadIndexes
            If ValidateData Then
                FW.Add_SimpleEqual("Total force QLC(" & jL & ")", "Σ Load on Layer " & jL, CStr(Math.Round(Force_QLC(jL), Proj.GeneralInfo.Decimals)), Proj.GeneralInfo.ForceUnit & "/" & Proj.GeneralInfo.pan)
            End If
            ' Band totals are per unit width up to here; multiplying by R.Spacing turns them into
            ' forces.
            Force_QLC(jL) = Force_QLC(jL) * R.Spacing
            If ValidateData Then
                FW.Add_TwoParameterMultiply("Total force QLC(" & jL & ")", "Fx" & jL, "Multiply by Facility Width", "Σ Load on Layer " & jL, "S", "δS", CStr(Math.Round(Force_QLC(jL), Proj.GeneralInfo.Decimals)), Proj.GeneralInfo.ForceUnit)
            End If
        Next jL
        If ValidateData Then
            ' After the loop jL equals NumberOfLoadIndexes + 1, so that number appears in these
            ' labels.
            FW.Add_SimpleEqual("Total Force F1(" & jL & ")", "Σ Load on F1 " & jL, CStr(Math.Round(Force, Proj.GeneralInfo.Decimals)), Proj.GeneralInfo.ForceUnit & "/" & Proj.GeneralInfo.pan)
        End If
        Force = Force * R.Spacing
        If ValidateData Then
            FW.Add_TwoParameterMultiply("Total Force F1(" & jL & ")", "QLC" & jL, "Multiply by Facility Width", "Σ Load on F1 " & jL, "S", "δS", CStr(Math.Round(Force, Proj.GeneralInfo.Decimals)), Proj.GeneralInfo.ForceUnit)
        End If

        ' Called after the Spacing scaling and before the Fac_Method sign change, so it receives
        ' unsigned totals.
        RedistributeSharedReactions(ConcernedLoadIndexes, Watercontours, Force_QLC)

        For jL = 0 To NumberOfLoadIndexes
            If Fac_Method <> 0 Then
                ' Values are multiplied by -Fac_Method: 50 becomes -50 when Fac_Method is 1 and
                ' stays 50 when it is -1.
                Force_QLC(jL) = -Force_QLC(jL) * Fac_Method
            End If
            ' Each distinct node's force is placed on the first support of its group.
            Place_SupportReaction(i, Watercontours(ConcernedLoadIndexes(jL)), R.Spacing, Force_QLC(jL), Fac_Method, w, ValidateData, FW, TopBaseZ, CF, Design.ProjectInfo)
        Next jL

        ' The second pass counts every support active in stage i, with no wall or elevation
        ' filter. If that count exceeds the number of distinct nodes, each group's force is
        ' divided among its members; 90 shared by three supports gives 30 each. Groups without
        ' duplicates have a count of -1, so their inner loop does not run.
        ub = Temp_Load_Indexes.GetUpperBound(0)
        NumberOfLoadIndexes = -1
        For jL = 0 To Watercontours.Count - 1
            If Watercontours(jL).IsActive(i) Then NumberOfLoadIndexes = NumberOfLoadIndexes + 1
        Next jL
        If NumberOfLoadIndexes > ub Then
            For jL = 0 To ub
                Layer_EL_Tow = R.RES.EL(Layer_iAtEL_Tow(jL))
                For jw = 0 To Consecutive_Identical_Layers(jL)
                    RES = Force_QLC(jL) / (Consecutive_Identical_Layers(jL) + 1)
                    If ValidateData Then
                        If Consecutive_Identical_Layers(jL) > 0 Then
                            FW.Add_SimpleText(Consecutive_Identical_Layers(jL) + 1 & " Tows of El. are in the layer " & Math.Round(R.RES.EL(Layer_iAtEL_Tow(jL)), 3) & " " & Proj.GeneralInfo.pan)
                            FW.Add_TwoParameterFraction("V= vQt() / (Layer No. + 1)", "Fx" & TowBoundaries(jL, jw), CStr(Math.Round(Force_QLC(jL), Proj.GeneralInfo.Decimals)), "", CStr(Consecutive_Identical_Layers(jL) + 1), "", CStr(Math.Round(RES, Proj.GeneralInfo.Decimals)), Proj.GeneralInfo.ForceUnit)
                        End If
                    End If
                    Place_SupportReaction(i, Watercontours(CInt(TowBoundaries(jL, jw))), R.Spacing, RES, Fac_Method, w, ValidateData, FW, TopBaseZ, CF, Design.ProjectInfo)
                Next jw
            Next jL
        End If

        Try
            ' BL gets one entry per node from Place_LineLoadQ and is copied into row i of
            ' R.ShearLoadQl. UpLoadIDx is the last entry after the sort, the largest node index,
            ' and RES becomes its RES.EL.
            If Selcase.Use_FS_PAS And Force <> 0.0 Then
                Dim BL(R.NodeCount()) As Double
                Dim UpLoadIDx% = Layer_iAtEL_Tow.GetUpperBound(0)
                RES = R.RES.EL(Layer_iAtEL_Tow(UpLoadIDx))
                Dim Is_ground_Water_24 As Boolean = StageArrayUtils.UseNetWaterMethod(Selcase, SSM.Cases(iCase))
                Place_LineLoadQ(i, BL, R, Selcase, FR, WG, RES, Fac_Method, w, Design, SSM, iCase, IsULS, EQ, LogErrors, pan)
                GeometryHelpers.Array_TransferSingleRowToDoubleArray(BL, R.ShearLoadQl, i)
                LogErrors = LogErrors & pan & "FS_Toe_MULTI_PAS_DISTRIBUTED will attempt to increase the FS by adding StrF = " & Math.Round(Force, 3) & vbCrLf
                ' Without UseBaseResistance, Pas_Base stays at its default of 0.
                If Selcase.UseBaseResistance Then
                    Pas_Base = New BaseResistanceCalculations.BaseResistanceCalculator().BaseResistance(i, Selcase, R, Design, WG, w, SoilMaterials, SSM, FW, True, CF, Proj)
                End If
                Selcase.FS_increas_local_data_bl = FS_Toe_MULTI_PAS_DISTRIBUTED(i, R, Selcase, Fac_Method, Layer_iAtEL_Tow(UpLoadIDx), BL, Layer_EL_Tow, ConcernedLayer(UpLoadIDx + 1), RES,
                                                  SSM.Cases(iCase).F_WaterDR, SSM.Cases(iCase).F_WaterRES,
                                                  Is_ground_Water_24, Selcase.BottomElev_WaterTableProfile, Selcase.TopElev_WaterTableProfile,
                                                  LogErrors, pan, ValidateData, FW, IsUndrained, Pas_Base, CF, Design.ProjectInfo)
                ' A negative result is stored as its absolute value and BL1 is left alone.
                ' Otherwise BL1 is raised to at least RES. Exceptions here are discarded, leaving
                ' earlier placements in effect.
                If Selcase.FS_increas_local_data_bl < 0 Then
                    Selcase.FS_increas_local_data_bl = Math.Abs(Selcase.FS_increas_local_data_bl)
                Else
                    Selcase.BL1 = Math.Max(Selcase.BL1, RES)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
End Module
