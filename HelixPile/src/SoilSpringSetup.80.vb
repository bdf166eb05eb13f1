Partial Module SoilSpringSetup

    ''' <summary>
    ''' Runs the static analysis of one wall (Pilecont) for one stage. It gathers the active
    ''' supports that act on this wall and maps each one to a solver node. Supports that share a
    ''' node are merged, the points are sorted and any points past the Solver.RES.bb(Stage) node are
    ''' cut off. Span moments are then balanced and turned into support reactions. From these the
    ''' method builds shear, moment, wall EI, slope and deflection, optionally works out passive and
    ''' rotation safety factors, and writes the results for this stage back into Solver.RES.
    ''' </summary>
    Public Sub FEM_Solution_Fixed_SimpleSpan(ByVal Stage As Integer, ByRef Solver As WallAnalysis.WallSolver, ByRef StageData As StageListHelpers.StageSettings, ByRef SupportCombination_List As List(Of SoilReinforcement.Support), ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByRef BoringData As BoringHelpers.Boring, ByVal CurrentLoadCase As Integer, ByVal Nstage As Integer, ByRef nPile As Integer, ByVal Pilecont As Integer, ByRef DirectStiffnessMethodModel As SummaryTableBuilder.DesignSection, ByRef LoadCaseCodes As SoilCodeDefaults.SoilCodeSet, ByRef SurchargeCase As Integer, ByRef CalculationOptionsInitialized As Boolean, ByRef KH As Double, ByRef OperationIndex As String, ByRef PileName As String, ByRef UseCantSlope As Boolean, ByRef FractionData As FormulaFormatting.FractionBuilder, ByVal KH_STAT As Double, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef WallData As WallAnalysis.RetainingWall, ByRef Project As CountryLookup.ProjectModel)
        Dim Index_Nod_top As Integer
        Dim PointsEl() As Integer
        Dim PointsIndexCalc() As Integer
        Dim PointTemp(,) As Double
        Dim U_Analysis As Boolean
        Dim RFM As Double
        ' POINT is the index of the last collected support point. It starts at -1 so that the
        ' first kept support lands at 0. It is later reassigned after merging, after truncation
        ' and in the final re-count, so its meaning depends on where it is read.
        Dim POINT As Integer = -1    'POINT is a critical variable.
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim uboundE As Integer
        Dim CONT As Integer
        Dim EL1 As Integer
        Dim EL2 As Integer
        Dim LinkAboveWaterTable As Integer
        Dim FX_Mob As Double
        Dim str As String = ""
        Dim IsWater As Boolean

        ' IsWater is passed on to the pressure and safety-factor routines and comes from the
        ' net-water choice for the current surcharge case.
        IsWater = StageArrayUtils.UseNetWaterMethod(StageData, LoadCaseCodes.Cases(SurchargeCase))

        ' All four safety factors start at the same resource value. Any check that is disabled, or
        ' that never runs because there are no support points, leaves this value in place.
        StageData.FS_Passive = BinaryResources.GetDouble(86)
        StageData.FS_Rotation = BinaryResources.GetDouble(86)
        StageData.FS_Basal = BinaryResources.GetDouble(86)
        StageData.FS_Min = BinaryResources.GetDouble(86)

        For i = 0 To SupportCombination_List.Count - 1
            ' A support is kept only if its angle is below resource value 324 or above resource
            ' value 88. Angles that are neither are skipped.
            If (SupportCombination_List(i).Angle < BinaryResources.GetDouble(324)) = False And (SupportCombination_List(i).Angle > BinaryResources.GetDouble(88)) = False Then
                Continue For
            End If

            ' Supports that are not active in this stage take no part.
            If SupportCombination_List(i).IsActive(Stage) = False Then
                Continue For
            End If

            ' The support must start or end on this wall. Its WallIndex or its WallIndexEnd has to
            ' equal Pilecont.
            If (SupportCombination_List(i).WallIndex = Pilecont Or SupportCombination_List(i).WallIndexEnd = Pilecont) = False Then
                Continue For
            End If
            POINT += 1

            ' Both arrays grow by one slot per kept support. PointsEl holds the solver node
            ' nearest the support elevation, and PointsIndexCalc holds the support's position in
            ' SupportCombination_List. For example, keeping list entries 2 and 5 gives
            ' PointsIndexCalc = {2, 5}.
            ReDim Preserve PointsEl(POINT)
            ReDim Preserve PointsIndexCalc(POINT)

            PointsEl(POINT) = WallDesign.Find_iAtEL(Solver, SupportCombination_List(i).Elevation)
            FX_Mob = Solver.RES.EL(PointsEl(POINT))
            PointsIndexCalc(POINT) = i
            str = str & i & ", " & PointsEl(POINT) & vbCrLf
        Next

        ' SupportPointCount is recorded before merging, so supports that share a node are all
        ' counted.
        StageData.SupportPointCount = POINT + 1

        ' PointsEl_temp is a copy used for duplicate removal, while PointsEl keeps every original
        ' point for the matching below. With no kept supports POINT is -1, the copy is empty and
        ' the analysis block further down is skipped.
        Dim PointsEl_temp(POINT) As Integer
        Dim count As Integer
        For i = 0 To POINT
            PointsEl_temp(i) = PointsEl(i)
        Next

' Each time two equal nodes are found, the later one is dropped by shifting the tail left and
' shrinking the array, and the scan restarts from the beginning. The first occurrence of each node
' keeps its order, so {4, 7, 4} becomes {4, 7}.
FindElevationLable0:
        uboundE = PointsEl_temp.GetUpperBound(0)
        For i = 0 To uboundE - 1
            For j = i + 1 To uboundE
                If PointsEl_temp(i) = PointsEl_temp(j) Then
                    For k = j To uboundE - 1
                        PointsEl_temp(k) = PointsEl_temp(k + 1)
                    Next
                    ReDim Preserve PointsEl_temp(uboundE - 1)
                    GoTo FindElevationLable0
                End If
            Next
        Next
        uboundE = PointsEl_temp.GetUpperBound(0)
        ' For each unique node, ElevationIndexMatch counts how many extra supports share it.
        ' Because it starts at -1, a node matched by only one support ends at 0.
        Dim ElevationIndexMatch(uboundE) As Integer
        For i = 0 To uboundE
            ElevationIndexMatch(i) = -1
        Next

        ' This block runs only when merging removed at least one point, that is, when there are
        ' fewer unique nodes than collected supports.
        If uboundE < POINT Then
            For i = 0 To uboundE
                For j = 0 To POINT
                    If PointsEl_temp(i) = PointsEl(j) Then
                        ElevationIndexMatch(i) += 1
                    End If
                Next
            Next

            ' count is the largest number of extra sharers at any node and sets the second
            ' dimension of PointTemp. For {4, 7, 4} the matches are {1, 0}, count is 1 and
            ' PointTemp is 2 by 2.
            count = 0
            For i = 0 To uboundE
                If ElevationIndexMatch(i) > count Then count = ElevationIndexMatch(i)
            Next

            ' Row i of PointTemp lists, in their original order, the list indices of every support
            ' on unique node i. The final re-placement of reactions reads these rows.
            ReDim PointTemp(uboundE, count)
            For i = 0 To uboundE
                CONT = 0

                For j = 0 To POINT
                    If PointsEl_temp(i) = PointsEl(j) Then
                        PointTemp(i, CONT) = PointsIndexCalc(j)
                        CONT += 1
                    End If
                Next
            Next

            ' The arrays are rebuilt with one entry per unique node. The first support found at
            ' each node stands for all the supports there.
            ReDim PointsEl(uboundE)
            ReDim PointsIndexCalc(uboundE)
            For i = 0 To uboundE
                PointsEl(i) = PointsEl_temp(i)
                PointsIndexCalc(i) = PointTemp(i, 0)
            Next
            POINT = uboundE
        End If

        ' An exchange sort puts the points in ascending node index and moves PointsIndexCalc along
        ' with PointsEl. The span lengths later take EL(i - 1) - EL(i) for consecutive points.
        For j = 0 To POINT
            For k = j To POINT
                If PointsEl(j) > PointsEl(k) Then
                    EL1 = PointsEl(j)
                    EL2 = PointsIndexCalc(j)
                    PointsEl(j) = PointsEl(k)
                    PointsIndexCalc(j) = PointsIndexCalc(k)
                    PointsEl(k) = EL1
                    PointsIndexCalc(k) = EL2
                End If
            Next k
        Next j

        Dim ELh As Double
        ' ELh is the lower of the last left-surface Y and the first right-surface Y. When
        ' UseElPass is set, ELpass lowers it further. It is handed to the line-load and pressure
        ' routines.
        j = StageData.LeftSurface.GetUpperBound(0)
        ELh = Math.Min(StageData.LeftSurface(j).Y, StageData.RightSurface(0).Y)

        If WallData.UseElPass = True Then
            ELh = Math.Min(ELh, WallData.ELpass)
        End If

        Dim Index_Nod_bot As Integer = 0
        ' Every per-node array runs from 0 to NodeCount inclusive, which matches the loops that go
        ' up to Solver.NodeCount().
        Dim ii As Integer = Solver.NodeCount()

        Dim VI_NEW(ii) As Double    'Shear to the left
        Dim VJ_NEW(ii) As Double    'Shear to the right
        Dim QL_TotPres(ii) As Double    'Total Pressure
        Dim QR_TotPres(ii) As Double    'Total Pressure
        Dim QR_NEW(ii) As Double
        Dim FZ_Point(ii) As Double
        Dim M_NEW(ii) As Double     'Moment
        Dim Slope(ii) As Double     'Cantilevered Slope
        Dim D_AccFlex(ii) As Double
        Dim AllignDX_SupportB(ii) As Double

        Dim PointsEl_Turned_off As Boolean
        PointsEl_Turned_off = False

        ' QR_NEW goes to Place_LineLoadQ and is then copied into the Stage row of
        ' Solver.ShearLoadQl. From here on it serves as the nodal line load in every load sum
        ' below.
        Place_LineLoadQ(Stage, QR_NEW, Solver, StageData, Options, BoringData, ELh, CurrentLoadCase, Pilecont, DirectStiffnessMethodModel, LoadCaseCodes, SurchargeCase, CalculationOptionsInitialized, KH, OperationIndex, PileName)

        GeometryHelpers.Array_TransferSingleRowToDoubleArray(QR_NEW, Solver.ShearLoadQl, Stage)

        ' U_Analysis is True only when UndrainedAnalysis equals 3. In every other case it keeps
        ' its default False.
        If StageData.UndrainedAnalysis = 3 Then U_Analysis = True

        Dim WaveFactor_Water As Double = BinaryResources.GetDouble(9)
        Dim FloodWall_HydroRes_Rat As Double = BinaryResources.GetDouble(9)

        Dim WaveFactor As Double = LoadCaseCodes.Cases(SurchargeCase).ReturnWaveFactorUnfavorable(StageData.WaterData.UseInitialHead, StageData.FloodSettings.IsCoastal())
        Dim FloodWall_HydroRat As Double = LoadCaseCodes.Cases(SurchargeCase).ReturnFloodWallFactor(StageData.FloodSettings.IsCoastal(), StageData.WaterData.UseBoundaryCondition)

        ' The resistance-side wave factor is capped at the unfavourable wave factor from the
        ' surcharge case.
        WaveFactor_Water = Math.Min(WaveFactor, WaveFactor_Water)

        FloodWall_HydroRes_Rat = LoadCaseCodes.Cases(SurchargeCase).ReturnFloodWallFactorResisting(StageData.FloodSettings.IsCoastal(), StageData.WaterData.UseBoundaryCondition)
        ' IgnorePoint is worked out from the stage and solver and is used only by Place_TotalPres.
        Dim IgnorePoint As Integer = ReturnIgnorePointForFHWAwater(StageData, Solver, Stage)

        ' Left and right total pressures are built for every node and passed to Pass_WL_ToWall.
        ' They are then rounded to four decimals, so every integration below sees the same rounded
        ' values.
        Place_TotalPres(Stage, Solver, QL_TotPres, QR_TotPres, ELh, CurrentLoadCase, LoadCaseCodes.Cases(SurchargeCase).F_WaterDR, LoadCaseCodes.Cases(SurchargeCase).F_WaterRES, IsWater, U_Analysis, WaveFactor, WaveFactor_Water, FloodWall_HydroRat, FloodWall_HydroRes_Rat, IgnorePoint)
        Pass_WL_ToWall(Solver, Stage, QL_TotPres, QR_TotPres)
        For i = 0 To Solver.NodeCount()
            QL_TotPres(i) = Math.Round(QL_TotPres(i), 4)
            QR_TotPres(i) = Math.Round(QR_TotPres(i), 4)
        Next

        ' LinkAboveWaterTable is the stage's bottom node taken from Solver.RES.bb. Supports below
        ' it are dropped, and it becomes the last point of the span system.
        LinkAboveWaterTable = Solver.RES.bb(Stage)

        FX_Mob = Solver.RES.EL(LinkAboveWaterTable)

        ' Because the points are sorted, the first point whose node index is greater than the
        ' bottom node cuts the list at that place. If that happens at i = 0, POINT becomes -1 and
        ' the analysis block is skipped.
        For i = 0 To POINT

            If PointsEl(i) > LinkAboveWaterTable Then
                POINT = i - 1
                ReDim Preserve PointsEl(POINT)
                ReDim Preserve PointsIndexCalc(POINT)
                Exit For
            End If

        Next

        If POINT >= 0 Then

            ' When the last support sits exactly on the bottom node, that support is itself the
            ' last point. Index_Nod_bot = 1 shortens the span loops by one, and this happens only
            ' when that node is above NodeCount.
            If PointsEl(POINT) = LinkAboveWaterTable Then
                If PointsEl_Turned_off = False Then
                    If LinkAboveWaterTable < Solver.NodeCount() Then

                        Index_Nod_top = POINT

                        Index_Nod_bot = 1
                    End If
                Else

                    Index_Nod_top = POINT

                End If
            ElseIf PointsEl(POINT) < LinkAboveWaterTable And PointsEl_Turned_off = False Then

                ' When the last support lies above the bottom node, the bottom node is added as an
                ' extra point with PointsIndexCalc = -1, meaning no support stands behind it. For
                ' example, supports at nodes {3, 9} with a bottom node of 15 give PointsEl = {3,
                ' 9, 15}, POINT = 1 and Index_Nod_top = 2.
                Index_Nod_top = POINT + 1

                ReDim Preserve PointsEl(POINT + 1)
                ReDim Preserve PointsIndexCalc(POINT + 1)
                PointsEl(POINT + 1) = LinkAboveWaterTable

                PointsIndexCalc(POINT + 1) = -1
            End If

            If PointsEl_Turned_off = True Then Index_Nod_top = POINT

            ' Most per-point arrays are sized by Index_Nod_top so that they can include the added
            ' bottom point. CANT_Dist is sized by POINT.
            Dim CANT_Dist(POINT) As Double
            Dim M_1(Index_Nod_top) As Double
            Dim VR_1(Index_Nod_top) As Double
            Dim M_2(Index_Nod_top) As Double
            Dim M_1N_res(Index_Nod_top) As Double
            Dim EL(Index_Nod_top) As Double
            Dim M_2N_res(Index_Nod_top) As Double
            Dim FZn_1(Index_Nod_top) As Double
            Dim FZn_2(Index_Nod_top) As Double
            Dim FX_1(Index_Nod_top) As Double
            Dim FX_2(Index_Nod_top) As Double
            Dim CANT_Mom(Index_Nod_top) As Double
            Dim Slope1(Index_Nod_top) As Double
            Dim VR_2(Index_Nod_top) As Double
            Dim VR_2N(Index_Nod_top) As Double
            Dim FZ_2(Index_Nod_top) As Double

            Dim TotMom As Double
            Dim ELh_Factor As Double
            Dim el_top As Double
            Dim n_el_bot As Double

            For i = 0 To Index_Nod_top
                EL(i) = Solver.RES.EL(PointsEl(i))
            Next

            ' CANT_Dist(i - 1) is the length between point i - 1 and point i. Elevations {10, 6,
            ' 1} give lengths {4, 5}.
            For i = 1 To Index_Nod_top
                CANT_Dist(i - 1) = EL(i - 1) - EL(i)
            Next

            ELh_Factor = BinaryResources.GetDouble(9)
            ' For an inclined wall, both the span lengths and every pressure sum below are scaled
            ' by ELh_Factor. This factor is resource value 9 divided by ReturnWallInclinedCosSine.
            If WallData.WallIsInclined Then
                ELh_Factor = BinaryResources.GetDouble(9) / ReturnWallInclinedCosSine(WallData)
                For i = 1 To Index_Nod_top
                    CANT_Dist(i - 1) *= ELh_Factor
                Next
            End If

            ' M_1 and VR_1 are the per-point factors that the balancing steps multiply by the
            ' unbalanced moment at each point. The top point's VR_1 comes from resource 9, unlike
            ' the others.
            M_1(0) = BinaryResources.GetDouble(8)
            VR_1(0) = BinaryResources.GetDouble(9)

            For i = 1 To POINT
                M_1(i) = BinaryResources.GetDouble(8)
                VR_1(i) = BinaryResources.GetDouble(8)
            Next

            If (PointsEl_Turned_off = True) Then
                M_1(POINT) = BinaryResources.GetDouble(9)
                VR_1(POINT) = BinaryResources.GetDouble(8)
            Else
                M_1(Index_Nod_top) = BinaryResources.GetDouble(8)
                VR_1(Index_Nod_top) = BinaryResources.GetDouble(8)
            End If

            Try
                ' M_2(0) is the moment that Mtop_about_i returns for the loading above the first
                ' point. If that call throws, the resource-8 value is used instead.
                M_2(0) = Mtop_about_i(PointsEl(0), 0, Solver, QR_NEW, QL_TotPres, QR_TotPres, BinaryResources.GetDouble(8), CurrentLoadCase, WallData)

            Catch Em As Exception

                M_2(0) = BinaryResources.GetDouble(8)

            End Try

            If PointsEl_Turned_off = False Then
                Try

                    ' M_1N_res(i) is the end moment of the span from point i to point i + 1. When
                    ' the loop would read past the end of PointsEl, the Catch repeats it only up
                    ' to POINT - 1, the last span that exists.
                    For i = 0 To POINT - Index_Nod_bot

                        M_1N_res(i) = CalculateNormalMomentIntegralOne(Stage, QL_TotPres, QR_TotPres, QR_NEW, PointsEl(i), PointsEl(i + 1), Solver)
                        el_top = CalculateMomentIntegralOne(Stage, QL_TotPres, QR_TotPres, QR_NEW, PointsEl(i), PointsEl(i + 1), Solver, WallData)
                        M_1N_res(i) = el_top

                    Next

                Catch Em As Exception
                    For i = 0 To POINT - 1

                        M_1N_res(i) = CalculateNormalMomentIntegralOne(Stage, QL_TotPres, QR_TotPres, QR_NEW, PointsEl(i), PointsEl(i + 1), Solver)
                        el_top = CalculateMomentIntegralOne(Stage, QL_TotPres, QR_TotPres, QR_NEW, PointsEl(i), PointsEl(i + 1), Solver, WallData)
                        M_1N_res(i) = el_top

                    Next
                End Try
            Else
                For i = 0 To POINT - 1

                    M_1N_res(i) = CalculateNormalMomentIntegralOne(Stage, QL_TotPres, QR_TotPres, QR_NEW, PointsEl(i), PointsEl(i + 1), Solver)
                    el_top = CalculateMomentIntegralOne(Stage, QL_TotPres, QR_TotPres, QR_NEW, PointsEl(i), PointsEl(i + 1), Solver, WallData)
                    M_1N_res(i) = el_top

                Next
            End If

            ' The end moment of the last point is set to the resource-8 value. When
            ' PointsEl_Turned_off is True, it is instead taken from the loading below that point
            ' by Mbot_about_i.
            If PointsEl_Turned_off = False Then
                M_1N_res(Index_Nod_top) = BinaryResources.GetDouble(8)
            Else
                Try
                    M_1N_res(Index_Nod_top) = Mbot_about_i(PointsEl(Index_Nod_top), Solver.NodeCount(), Solver, QR_NEW, QL_TotPres, QR_TotPres, BinaryResources.GetDouble(8), CurrentLoadCase, WallData)
                    el_top = Mbot_about_i(PointsEl(Index_Nod_top), Solver.NodeCount(), Solver, QR_NEW, QL_TotPres, QR_TotPres, BinaryResources.GetDouble(8), CurrentLoadCase, WallData)
                Catch em As Exception

                End Try
            End If

            ' M_2(i) is the other end moment of the span from point i - 1 to point i, from
            ' CalculateMomentIntegralTwo.
            For i = 1 To Index_Nod_top

                M_2(i) = CalculateNormalMomentIntegralTwo(Stage, QL_TotPres, QR_TotPres, QR_NEW, PointsEl(i - 1), PointsEl(i), Solver)

                n_el_bot = CalculateMomentIntegralTwo(Stage, QL_TotPres, QR_TotPres, QR_NEW, PointsEl(i - 1), PointsEl(i), Solver)
                M_2(i) = n_el_bot

            Next i

            ' At each point the two end moments are added into TotMom. -M_1 and -VR_1 times that
            ' sum are then added back to the two sides, and the added amounts are kept in FZn_1
            ' and FZn_2 for the carry-over step.
            For i = 0 To Index_Nod_top
                TotMom = M_2(i) + M_1N_res(i)
                FZn_1(i) = -M_1(i) * TotMom
                FZn_2(i) = -VR_1(i) * TotMom
                M_2(i) += FZn_1(i)
                M_1N_res(i) += FZn_2(i)
            Next

            If PointsEl_Turned_off = False Then
                ' Each round carries every distributed amount, divided by resource value 11, to
                ' the far end of the same span. The carried amounts are then distributed again at
                ' each point. This distribute-then-carry-over cycle is that of moment
                ' distribution, and the number of rounds comes from GetInt(44).
                For j = 1 To BinaryResources.GetInt(44)
                    For i = 0 To POINT - Index_Nod_bot
                        FX_1(i + 1) = FZn_2(i) / BinaryResources.GetDouble(11)
                        FX_2(i) = FZn_1(i + 1) / BinaryResources.GetDouble(11)

                        M_2(i + 1) += FX_1(i + 1)
                        M_1N_res(i) += FX_2(i)
                    Next i

                    For i = 0 To Index_Nod_top
                        TotMom = FX_1(i) + FX_2(i)
                        FZn_1(i) = -M_1(i) * TotMom
                        FZn_2(i) = -VR_1(i) * TotMom
                        M_2(i) += FZn_1(i)
                        M_1N_res(i) += FZn_2(i)

                    Next i
                Next j

            End If

            If PointsEl_Turned_off = True Then
                ' This is the same cycle for the PointsEl_Turned_off case. It runs GetInt(54)
                ' rounds over the spans up to POINT.
                For j = 1 To BinaryResources.GetInt(54)
                    For i = 0 To POINT - 1
                        FX_1(i + 1) = FZn_2(i) / BinaryResources.GetDouble(11)
                        FX_2(i) = FZn_1(i + 1) / BinaryResources.GetDouble(11)

                        M_2(i + 1) += FX_1(i + 1)
                        M_1N_res(i) += FX_2(i)
                    Next i

                    For i = 0 To POINT
                        TotMom = FX_1(i) + FX_2(i)
                        FZn_1(i) = -M_1(i) * TotMom
                        FZn_2(i) = -VR_1(i) * TotMom
                        M_2(i) += FZn_1(i)
                        M_1N_res(i) += FZn_2(i)

                    Next i
                Next j
            End If

            Try
                ' CANT_Mom(0) is the load above the first point. For each element, the sum of its
                ' two end pressures times its length and ELh_Factor is divided by resource value
                ' 11, and the element's nodal line load is added. The line load at the point
                ' itself is added last. If that fails, the resource-8 value is used.
                For i = 0 To PointsEl(0) - 1

                    CANT_Mom(0) += ((QR_TotPres(i) + QL_TotPres(i + 1)) * ELh_Factor * (Solver.RES.EL(i) - Solver.RES.EL(i + 1))) / BinaryResources.GetDouble(11) + QR_NEW(i)
                Next
                CANT_Mom(0) = CANT_Mom(0) + QR_NEW(PointsEl(0))
            Catch Em As Exception

                CANT_Mom(0) = BinaryResources.GetDouble(8)
            End Try

            If PointsEl_Turned_off = True Then
                Try
                    ' With PointsEl_Turned_off set, the load below the last point down to the
                    ' final node is added in the same element-by-element way.
                    For i = PointsEl(POINT) To Solver.NodeCount() - 1

                        Slope1(POINT) += ((QR_TotPres(i) + QL_TotPres(i + 1)) * ELh_Factor * (Solver.RES.EL(i) - Solver.RES.EL(i + 1))) / BinaryResources.GetDouble(11) + QR_NEW(i)
                    Next
                    Slope1(0) = Slope1(0) + QR_NEW(PointsEl(POINT))

                Catch Em As Exception

                End Try
            End If

            ' For each span, FX_Mob is the total span load, summed the same way. TotMom from
            ' Mtop_about_i divided by the span length gives the share of the upper point,
            ' Slope1(ii - 1), and the remainder goes to the lower point, CANT_Mom(ii). For
            ' example, a load of 12 with a moment of 48 over a length of 6 gives 8 to the upper
            ' point and 4 to the lower one.
            For ii = 1 To Index_Nod_top
                TotMom = BinaryResources.GetDouble(8)
                FX_Mob = BinaryResources.GetDouble(8)
                For i = PointsEl(ii - 1) To PointsEl(ii) - 1

                    FX_Mob = FX_Mob + ((QR_TotPres(i) + QL_TotPres(i + 1)) * ELh_Factor * (Solver.RES.EL(i) - Solver.RES.EL(i + 1))) / BinaryResources.GetDouble(11) + QR_NEW(i)
                Next i
                TotMom = Mtop_about_i(PointsEl(ii), PointsEl(ii - 1), Solver, QR_NEW, QL_TotPres, QR_TotPres, BinaryResources.GetDouble(8), CurrentLoadCase, WallData)
                Slope1(ii - 1) = TotMom / CANT_Dist(ii - 1)
                CANT_Mom(ii) = FX_Mob - Slope1(ii - 1)

            Next

            ' The end moments are reset from point 1 down, leaving only the top point's balanced
            ' moments. Each span's end-moment pair divided by its length then forms an equal and
            ' opposite force pair on its two points. The Catch stops one span earlier when M_2(i +
            ' 1) has no slot.
            If PointsEl_Turned_off = False Then
                For i = 1 To Index_Nod_top
                    M_2(i) = BinaryResources.GetDouble(8)
                    M_1N_res(i) = BinaryResources.GetDouble(8)
                Next

                Try
                    For i = 0 To POINT
                        TotMom = M_1N_res(i) + M_2(i + 1)
                        VR_2N(i) = -TotMom / CANT_Dist(i)
                        VR_2(i + 1) = TotMom / CANT_Dist(i)
                    Next
                Catch Em As Exception

                    For i = 0 To POINT - 1
                        TotMom = M_1N_res(i) + M_2(i + 1)
                        VR_2N(i) = -TotMom / CANT_Dist(i)
                        VR_2(i + 1) = TotMom / CANT_Dist(i)
                    Next
                End Try

            Else

                For i = 1 To POINT - 1
                    M_2(i) = BinaryResources.GetDouble(8)
                    M_1N_res(i) = BinaryResources.GetDouble(8)
                Next

                For i = 0 To POINT - 1
                    TotMom = M_1N_res(i) + M_2(i + 1)
                    VR_2N(i) = -TotMom / CANT_Dist(i)
                    VR_2(i + 1) = TotMom / CANT_Dist(i)
                Next

            End If

            'sum fz to obtain resultant fz
            For i = 0 To Index_Nod_top
                ' A point's reaction is the simple-span share from the span above, plus the share
                ' from the span below, plus both force-pair terms. Point 0 has no span above it,
                ' so its sum is redone without VR_2.
                FZ_2(i) = CANT_Mom(i) + Slope1(i) + VR_2N(i) + VR_2(i)
            Next
            i = 0
            FZ_2(i) = CANT_Mom(i) + Slope1(i) + VR_2N(i)

            For i = 0 To Index_Nod_top
                ' FZ_Point holds the negated reaction at each point's node, and Place_Shear reads
                ' it as a concentrated load.
                FZ_Point(PointsEl(i)) = -FZ_2(i)
            Next

            ' Reactions are placed only for points 0 to POINT. The added bottom node sits at POINT
            ' + 1 with index -1 and is therefore never passed as a support.
            RedistributeSharedReactions(PointsIndexCalc, SupportCombination_List, FZ_2)
            For i = 0 To POINT
                Place_SupportReaction(Stage, SupportCombination_List(PointsIndexCalc(i)), Solver.Spacing, FZ_2(i), CurrentLoadCase, Pilecont, UseCantSlope, FractionData, KH_STAT, WallData, DirectStiffnessMethodModel.ProjectInfo)
            Next i

            Place_Shear(Stage, Solver, VI_NEW, VJ_NEW, QL_TotPres, QR_TotPres, QR_NEW, FZ_Point, WallData)

            For i = 0 To Index_Nod_top
                n_el_bot = M_2(i)
                el_top = M_1N_res(i)
            Next

            ' Moments are built span by span. The value at the first point is kept in TotMom and
            ' restored, because the next call starts from that node. The node at the lower end of
            ' each later span is then reset to the resource-8 value. TotMom now holds that
            ' first-point moment, and this is what the safety-factor and CriticalMoment steps
            ' below receive.
            Place_MomentFromNodeToNode(Stage, Solver, M_NEW, VI_NEW, VJ_NEW, QL_TotPres, QR_TotPres, QR_NEW, 0, PointsEl(0), WallData)
            TotMom = M_NEW(PointsEl(0))
            i = 1
            Place_MomentFromNodeToNode(Stage, Solver, M_NEW, VI_NEW, VJ_NEW, QL_TotPres, QR_TotPres, QR_NEW, PointsEl(0), PointsEl(1), WallData)
            M_NEW(PointsEl(1)) = BinaryResources.GetDouble(8)
            M_NEW(PointsEl(0)) = TotMom

            If PointsEl.GetUpperBound(0) > 1 Then
                For i = 1 To PointsEl.GetUpperBound(0) - 1

                    Place_MomentFromNodeToNode(Stage, Solver, M_NEW, VI_NEW, VJ_NEW, QL_TotPres, QR_TotPres, QR_NEW, PointsEl(i), PointsEl(i + 1), WallData)
                    M_NEW(PointsEl(i + 1)) = BinaryResources.GetDouble(8)

                Next
            End If

            ' Every nodal moment is scaled by resource value 3 before it is used for EI, slope,
            ' deflection and stored results.
            For i = 0 To Solver.RES.EL.GetUpperBound(0)
                M_NEW(i) *= BinaryResources.GetDouble(3)
            Next

            ' The wall EI is set up from these scaled moments, using the section and RT_Wall
            ' choice of wall Pilecont.
            WallDesign.SetUpWallEI(Solver, Stage, M_NEW, nPile, DirectStiffnessMethodModel, CType(DirectStiffnessMethodModel.GetWallSection(Pilecont, Project), WallDesign.Wall), DirectStiffnessMethodModel.UseRT_Wall(Pilecont), Pilecont, Project)

            el_top = M_NEW(LinkAboveWaterTable)
            If LinkAboveWaterTable < Solver.NodeCount() Then
                el_top = M_NEW(LinkAboveWaterTable + 1)
            End If

            If PointsEl_Turned_off = False Then
                ' Below the bottom node, pressures, shears, line loads and moments are cleared, so
                ' that the slope and deflection integration ignores the soil beneath the span
                ' system. This happens only when at least two nodes follow the bottom node.
                If LinkAboveWaterTable + 1 < Solver.NodeCount() Then
                    QR_TotPres(LinkAboveWaterTable) = BinaryResources.GetDouble(8)
                    VJ_NEW(LinkAboveWaterTable) = BinaryResources.GetDouble(8)

                    For i = LinkAboveWaterTable + 1 To Solver.NodeCount()
                        QL_TotPres(i) = BinaryResources.GetDouble(8)
                        QR_TotPres(i) = BinaryResources.GetDouble(8)
                        VI_NEW(i) = BinaryResources.GetDouble(8)
                        VJ_NEW(i) = BinaryResources.GetDouble(8)
                        QR_NEW(i) = BinaryResources.GetDouble(8)
                        M_NEW(i) = BinaryResources.GetDouble(8)
                    Next
                End If

                ' Slope is integrated from the moments and then deflection from the slope.
                ' Reallign_DX then adjusts D_AccFlex, first between the bottom node and the first
                ' point, then between the bottom node and the last point, and then for each
                ' consecutive pair of points, working upward.
                Place_CantSlope(Stage, Solver, Slope, M_NEW, VI_NEW, VJ_NEW, QL_TotPres, QR_TotPres, QR_NEW, DirectStiffnessMethodModel.ProjectInfo, WallData)

                Place_CantDeflections(Stage, Solver, D_AccFlex, AllignDX_SupportB, Slope, M_NEW, VI_NEW, VJ_NEW, QL_TotPres, QR_TotPres, QR_NEW, DirectStiffnessMethodModel.ProjectInfo, WallData)
                Reallign_DX(Stage, Solver, LinkAboveWaterTable, PointsEl(0), D_AccFlex, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, True, False)

                Reallign_DX(Stage, Solver, LinkAboveWaterTable, PointsEl(POINT), D_AccFlex, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, True, False)
                For i = POINT To 1 Step -1
                    Reallign_DX(Stage, Solver, PointsEl(i), PointsEl(i - 1), D_AccFlex, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, True, False)

                Next
            Else
                ' The same integration is done for the PointsEl_Turned_off case. The first
                ' realignment runs from the top-index point to the point above it, with the last
                ' flag set True. The consecutive-pair pass runs only when more than two points
                ' remain above.
                Place_CantSlope(Stage, Solver, Slope, M_NEW, VI_NEW, VJ_NEW, QL_TotPres, QR_TotPres, QR_NEW, DirectStiffnessMethodModel.ProjectInfo, WallData)
                Place_CantDeflections(Stage, Solver, D_AccFlex, AllignDX_SupportB, Slope, M_NEW, VI_NEW, VJ_NEW, QL_TotPres, QR_TotPres, QR_NEW, DirectStiffnessMethodModel.ProjectInfo, WallData)
                Reallign_DX(Stage, Solver, PointsEl(Index_Nod_top), PointsEl(POINT - 1), D_AccFlex, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, True, True)

                If POINT - 1 > 1 Then
                    For i = POINT - 1 To 1 Step -1
                        Try

                            Reallign_DX(Stage, Solver, PointsEl(i), PointsEl(i - 1), D_AccFlex, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, True, False)

                        Catch em As Exception
                            MsgBox(em.ToString)
                        End Try
                    Next
                End If

            End If

            ' RFM is calculated only when base resistance is enabled. Otherwise it keeps the
            ' Visual Basic default of 0 when passed to the passive check.
            If StageData.UseBaseResistance = True Then
                RFM = New BaseResistanceCalculations.BaseResistanceCalculator().BaseResistance(Stage, StageData, Solver, DirectStiffnessMethodModel, BoringData, Pilecont, SoilLayers, LoadCaseCodes, FractionData, True, WallData, Project)
            End If

            Try

                ' The rotation factor uses FX_Mob, which at this point holds the load summed over
                ' the last span. The passive factor is computed only when the reaction at the
                ' bottom point differs from the resource-8 value.
                If StageData.Use_FS_ROT = True Then StageData.FS_Rotation = FS_Toe_MULTI(Stage, Solver, StageData, CurrentLoadCase, PointsEl(POINT), QR_NEW, Solver.RES.EL(Solver.RES.bb(Stage)), FX_Mob, LoadCaseCodes.Cases(SurchargeCase).F_WaterDR, LoadCaseCodes.Cases(SurchargeCase).F_WaterRES, IsWater, StageData.RotationOutput1, StageData.RotationOutput2, BinaryResources.GetDouble(8), OperationIndex, PileName, UseCantSlope, FractionData, U_Analysis, WallData, DirectStiffnessMethodModel.ProjectInfo, BinaryResources.GetDouble(8))

                If PointsEl_Turned_off = False Then
                    If StageData.Use_FS_PAS And (FZ_2(Index_Nod_top) = BinaryResources.GetDouble(8)) = False Then
                        StageData.FS_Passive = FS_Toe_MULTI_PAS(Stage, Solver, StageData, CurrentLoadCase, PointsEl(POINT), QR_NEW, Solver.RES.EL(Solver.RES.bb(Stage)), FZ_2(Index_Nod_top), PointsEl(Index_Nod_top), TotMom, LoadCaseCodes.Cases(SurchargeCase).F_WaterDR, LoadCaseCodes.Cases(SurchargeCase).F_WaterRES, IsWater, StageData.PassiveOutput1, StageData.PassiveOutput2, OperationIndex, PileName, UseCantSlope, FractionData, U_Analysis, RFM, WallData, DirectStiffnessMethodModel.ProjectInfo, BinaryResources.GetDouble(8))
                    End If
                ElseIf StageData.Use_FS_PAS = True Then
                    i = CInt(Int(PointsEl(POINT) + Solver.RES.bb(Stage)) / BinaryResources.GetDouble(11))
                    StageData.FS_Passive = FS_Toe_MULTI_PAS_TOTAL(Stage, Solver, StageData, CurrentLoadCase, PointsEl(POINT), QR_NEW, Solver.RES.EL(Solver.RES.bb(Stage)), i, TotMom, LoadCaseCodes.Cases(SurchargeCase).F_WaterDR, LoadCaseCodes.Cases(SurchargeCase).F_WaterRES, IsWater, StageData.PassiveOutput1, StageData.PassiveOutput2, OperationIndex, PileName, UseCantSlope, FractionData, U_Analysis, RFM, WallData, DirectStiffnessMethodModel.ProjectInfo)
                End If

                ' FS_Min and CriticalMoment follow whichever checks are enabled. With both
                ' enabled, FS_Min takes the lower factor and CriticalMoment the larger moment.
                ' With neither, FS_Min keeps its reset value and CriticalMoment is left unchanged.
                If StageData.Use_FS_PAS = True And StageData.Use_FS_ROT = True Then

                    StageData.FS_Min = Math.Min(StageData.FS_Passive, StageData.FS_Rotation)
                    StageData.CriticalMoment = Math.Max(TotMom, FX_Mob)

                End If

                If StageData.Use_FS_PAS = True And StageData.Use_FS_ROT = False Then
                    StageData.FS_Min = StageData.FS_Passive
                    StageData.CriticalMoment = TotMom

                End If

                If StageData.Use_FS_PAS = False And StageData.Use_FS_ROT = True Then
                    StageData.FS_Min = StageData.FS_Rotation
                    StageData.CriticalMoment = FX_Mob

                End If

                ' The stage is marked critical when FS_Min is below resource value 9. Any
                ' exception in these checks also marks it critical, with FS_Min set to that value.
                If StageData.FS_Min < BinaryResources.GetDouble(9) Then
                    StageData.IsCritical = True
                Else
                    StageData.IsCritical = False
                End If

            Catch Em As Exception

                StageData.FS_Min = BinaryResources.GetDouble(9)
                StageData.IsCritical = True

            End Try

            If PointsEl_Turned_off = False Then

                ' From the bottom point to the last node, moment and right-hand shear are cleared,
                ' and left-hand shear is cleared from one node lower. That last step is guarded
                ' because the node after the bottom point may not exist.
                Set_Value(BinaryResources.GetDouble(8), PointsEl(Index_Nod_top), Solver.NodeCount(), M_NEW)
                Set_Value(BinaryResources.GetDouble(8), PointsEl(Index_Nod_top), Solver.NodeCount(), VJ_NEW)

                Try
                    Set_Value(BinaryResources.GetDouble(8), PointsEl(Index_Nod_top) + 1, Solver.NodeCount(), VI_NEW)
                Catch Em As Exception

                End Try

            End If

            ' Shears, moment and deflection are written for every node into the Stage column of
            ' the solver results.
            For i = 0 To Solver.NodeCount()

                Solver.RES.ShearI(i, Stage) = VI_NEW(i)
                Solver.RES.ShearJ(i, Stage) = VJ_NEW(i)
                Solver.RES.Moment(i, Stage) = M_NEW(i)

                Solver.DisplacementDx(i, Stage) = D_AccFlex(i)
            Next i

            uboundE = PointsEl_temp.GetUpperBound(0)
            ' POINT now counts every support active in this stage, without the angle and wall
            ' filters. When it is greater than the number of unique nodes, each support sharing a
            ' node gets its own reaction.
            POINT = -1

            For i = 0 To SupportCombination_List.Count - 1
                If SupportCombination_List(i).IsActive(Stage) = True Then
                    POINT += 1
                End If

            Next

            If POINT > uboundE Then
                For i = 0 To uboundE
                    FX_Mob = Solver.RES.EL(PointsEl(i))
                    For j = 0 To ElevationIndexMatch(i)
                        ' A node's reaction is split equally among the supports that share it. A
                        ' reaction of 30 on a node shared by three supports places 10 on each,
                        ' using the list indices stored in PointTemp.
                        TotMom = FZ_2(i) / (ElevationIndexMatch(i) + 1)
                        Place_SupportReaction(Stage, SupportCombination_List(CInt(PointTemp(i, j))), Solver.Spacing, TotMom, CurrentLoadCase, Pilecont, UseCantSlope, FractionData, KH_STAT, WallData, DirectStiffnessMethodModel.ProjectInfo)
                    Next

                Next

            End If

        End If
    End Sub
End Module
