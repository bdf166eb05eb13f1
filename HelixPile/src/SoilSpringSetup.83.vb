Partial Module SoilSpringSetup

    ''' <summary>
    ''' Runs one stage's analysis of the selected wall as a beam on its active supports. It first
    ''' reduces the supports to sorted, unique node positions. It then builds the pressures and line
    ''' loads at each node and finds a bottom node PP. A moment-distribution loop balances the span
    ''' end moments, and the support reactions are derived from that. The method places the
    ''' reactions on the supports and fills in shear, moment, slope and deflection. It computes the
    ''' stage safety factors and writes everything into the StageIndex column of BC.RES and
    ''' BC.DisplacementDx.
    ''' </summary>
    Public Sub FEM_Solution_Fixed_SimpleSpanCT_ShoringManual(ByVal StageIndex As Integer, ByRef BC As WallAnalysis.WallSolver, ByRef SelectedConstructionStage As StageListHelpers.StageSettings, ByRef WallSupports As List(Of SoilReinforcement.Support),
                                                              ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByRef SelectedBoring As BoringHelpers.Boring, ByVal Iteration As Integer, ByVal Iteration_Position As Integer,
                                                              ByRef Iteration_Position_Plus As Integer, ByVal SelectedWallIndex As Integer, ByRef ShoringInfo As SummaryTableBuilder.DesignSection,
                                                              ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet, ByRef CaseIndex As Integer, ByRef CheckPAS As Boolean, ByRef NetFpas As Double,
                                                              ByRef LevelString As String, ByRef S_Info As String,
                                                              ByRef WaterCode As Boolean, ByRef ReportBuilder As FormulaFormatting.FractionBuilder, ByRef F1 As Double, ByVal ImportLiveLoadFactor As Double,
                                                              ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef WallX As WallAnalysis.RetainingWall, ByRef Project As CountryLookup.ProjectModel)

        ' Any exception in the body is caught by the outer handler and shown in a message box, not
        ' rethrown. The ByRef results may therefore be left partly updated.
        Try
            ' Holds the index of the last filled slot in the parallel support arrays. It starts at
            ' -1 so that the first qualifying support lands at the first slot after one increment.
            Dim Iteration_Position_Z_Final As Integer = -1
            Dim S_Info_Str_x As String = ""
            Dim Wateruse As Boolean
            Dim Zw As Integer
            ' Holds the wall node index of each support. It is kept parallel to
            ' Iteration_Position_Z_iai, which stores that support's position in WallSupports.
            Dim Iteration_Position_Z() As Integer
            Dim Iteration_Position_Z_iai() As Integer
            Dim Iteration_Position_Z_Z As Double
            ' Gets one row per unique support node. Each row lists the WallSupports indices that
            ' fall on that node. It is only filled when duplicates were merged.
            Dim Internal_SupportNumber_Iai(,) As Double
            Dim BaseResist As Double
            Dim DeflectionCopy() As Double
            Dim MomentCopy() As Double
            Dim UpperIndex As Integer
            Dim Unbalanced, Fxx, Fyy As Double
            Dim i, j, k As Integer

            ' Chooses between the net-water method and the other water treatment for this stage
            ' and load case. The choice is passed on to the pressure and safety-factor routines.
            Wateruse = StageArrayUtils.UseNetWaterMethod(SelectedConstructionStage, SoilCodes.Cases(CaseIndex))

            ' The four left-side safety factors are reset to the same resource value before any
            ' analysis. If the later safety-factor block is skipped or fails, no result from an
            ' earlier call survives.
            SelectedConstructionStage.From_Left_FS_PAS = BinaryResources.GetDouble(86)
            SelectedConstructionStage.From_Left_FS_ROT = BinaryResources.GetDouble(86)
            SelectedConstructionStage.From_Left_FS_Basal = BinaryResources.GetDouble(86)
            SelectedConstructionStage.From_Left_FS = BinaryResources.GetDouble(86)

            ' Scans every support, keeping only those that belong to this wall in this stage.
            For i = BinaryResources.GetInt(1) To WallSupports.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                ' A support whose Angle passes this two-sided test against two resource bounds
                ' falls into a branch with no body. It is therefore never added to the list, and
                ' only the others reach the stage and wall test.
                If If(WallSupports(i).Angle >= BinaryResources.GetDouble(324), 0, 1) = BinaryResources.GetInt(1) And If(WallSupports(i).Angle <= BinaryResources.GetDouble(88), 0, 1) = BinaryResources.GetInt(1) Then

                ElseIf WallSupports(i).IsActive(StageIndex) AndAlso (WallSupports(i).WallIndex = SelectedWallIndex Or WallSupports(i).WallIndexEnd = SelectedWallIndex) Then
                    ' A support qualifies when it is active in StageIndex and either its start
                    ' wall or its end wall is the selected wall. The arrays grow with ReDim
                    ' Preserve, so earlier entries are kept.
                    Iteration_Position_Z_Final = Iteration_Position_Z_Final + BinaryResources.GetInt(0)
                    ReDim Preserve Iteration_Position_Z(Iteration_Position_Z_Final + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve Iteration_Position_Z_iai(Iteration_Position_Z_Final + BinaryResources.GetInt(0) - 1)
                    ' Maps the support's elevation to the nearest node index of the solver mesh.
                    ' The elevation read back on the next line is only scratch, because
                    ' Iteration_Position_Z_Z is reused later for span loads.
                    Iteration_Position_Z(Iteration_Position_Z_Final) = WallDesign.Find_iAtEL(BC, WallSupports(i).Elevation)
                    Iteration_Position_Z_Z = BC.RES.EL(Iteration_Position_Z(Iteration_Position_Z_Final))
                    Iteration_Position_Z_iai(Iteration_Position_Z_Final) = i
                    ' Builds a comma-led text that pairs each support index with its node. It only
                    ' appends, so the order follows the WallSupports scan.
                    S_Info_Str_x = S_Info_Str_x & ", " & i & " " & TextDecoder.Decode("", 59973) & " " & Iteration_Position_Z(Iteration_Position_Z_Final) & TextDecoder.Decode("", 59951)
                End If
            Next

            ' Records the number of qualifying supports before any merging. Two supports at the
            ' same node are still counted separately here.
            SelectedConstructionStage.SupportCount = Iteration_Position_Z_Final + BinaryResources.GetInt(0)

            ' Deduplication works on this copy, so the original list, with repeats and their
            ' support indices, is still there for grouping in the block that follows.
            Dim Iteration_Position_Z_plus(Iteration_Position_Z_Final + BinaryResources.GetInt(0) - 1) As Integer
            For i = BinaryResources.GetInt(1) To Iteration_Position_Z_Final Step BinaryResources.GetInt(0)
                Iteration_Position_Z_plus(i) = Iteration_Position_Z(i)
            Next

2255:
            ' The scan restarts here after each removal. The array has shrunk, so the bound and
            ' the loop counters held by the earlier pass are no longer valid.
            UpperIndex = Iteration_Position_Z_plus.GetUpperBound(BinaryResources.GetInt(1))
            ' When entry j repeats entry i, every later entry shifts down one slot and the array
            ' is cut by one, keeping the first occurrence. For example, nodes 5, 9, 5, 12 become
            ' 5, 9, 12.
            For i = BinaryResources.GetInt(1) To UpperIndex - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0) ' check to see if any TieBacks have duplicates and delete them
                For j = i + BinaryResources.GetInt(0) To UpperIndex Step BinaryResources.GetInt(0)
                    If Iteration_Position_Z_plus(i) = Iteration_Position_Z_plus(j) Then
                        For k = j To UpperIndex - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Iteration_Position_Z_plus(k) = Iteration_Position_Z_plus(k + BinaryResources.GetInt(0))
                        Next
                        ReDim Preserve Iteration_Position_Z_plus(UpperIndex - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)
                        GoTo 2255
                    End If
                Next
            Next

            ' UpperIndex is now the last index of the unique node list.
            UpperIndex = Iteration_Position_Z_plus.GetUpperBound(BinaryResources.GetInt(1))
            ' Counts, per unique node, how many original supports sit on it. Each counter starts
            ' at -1 and is raised once per matching original entry. If no duplicates were merged,
            ' the counters stay at -1.
            Dim Internal_Position_Z_TieBackSort(UpperIndex + BinaryResources.GetInt(0) - 1) As Integer
            For i = BinaryResources.GetInt(1) To UpperIndex Step BinaryResources.GetInt(0)
                Internal_Position_Z_TieBackSort(i) = -1
            Next
            ' Runs only when merging removed entries, that is, when the unique list is shorter
            ' than the original. Otherwise the original arrays already have one support per node.
            If UpperIndex < Iteration_Position_Z_Final Then
                For i = BinaryResources.GetInt(1) To UpperIndex Step BinaryResources.GetInt(0)
                    For j = BinaryResources.GetInt(1) To Iteration_Position_Z_Final Step BinaryResources.GetInt(0)
                        If Iteration_Position_Z_plus(i) = Iteration_Position_Z(j) Then
                            Internal_Position_Z_TieBackSort(i) += BinaryResources.GetInt(0)
                        End If
                    Next
                Next
                ' The largest count sets the width of Internal_SupportNumber_Iai, so that the node
                ' with the most shared supports fits in one row.
                Dim MaximumRepeatedTieBacks As Integer = BinaryResources.GetInt(1)
                For i = BinaryResources.GetInt(1) To UpperIndex Step BinaryResources.GetInt(0)
                    If Internal_Position_Z_TieBackSort(i) > MaximumRepeatedTieBacks Then
                        MaximumRepeatedTieBacks = Internal_Position_Z_TieBackSort(i)
                    End If
                Next
                ' ReDim without Preserve allocates the table fresh. Each row is filled left to
                ' right by the jz cursor on the next lines.
                ReDim Internal_SupportNumber_Iai(UpperIndex + BinaryResources.GetInt(0) - 1, MaximumRepeatedTieBacks + BinaryResources.GetInt(0) - 1)
                For i = BinaryResources.GetInt(1) To UpperIndex Step BinaryResources.GetInt(0)
                    ' jz is the next free column in this node's row. It resets for each unique
                    ' node, so the supports sharing that node are stored side by side in scan
                    ' order.
                    Dim jz As Integer = BinaryResources.GetInt(1)
                    For j = BinaryResources.GetInt(1) To Iteration_Position_Z_Final Step BinaryResources.GetInt(0)
                        If Iteration_Position_Z_plus(i) = Iteration_Position_Z(j) Then
                            Internal_SupportNumber_Iai(i, jz) = Iteration_Position_Z_iai(j)
                            jz += BinaryResources.GetInt(0)
                        End If
                    Next
                Next
                ' Rebuilds the working arrays from the unique list. Each node keeps the first
                ' support found on it, taken from the first column, as its representative for
                ' placing reactions.
                ReDim Iteration_Position_Z(UpperIndex + BinaryResources.GetInt(0) - 1)
                ReDim Iteration_Position_Z_iai(UpperIndex + BinaryResources.GetInt(0) - 1)
                For i = BinaryResources.GetInt(1) To UpperIndex Step BinaryResources.GetInt(0)
                    Iteration_Position_Z(i) = Iteration_Position_Z_plus(i)
                    Iteration_Position_Z_iai(i) = CInt(Internal_SupportNumber_Iai(i, BinaryResources.GetInt(1)))
                Next
                Iteration_Position_Z_Final = UpperIndex
            End If

            'Reorders values so that Iteration_Position_Z(i) is in ascending order
            For j = BinaryResources.GetInt(1) To Iteration_Position_Z_Final Step BinaryResources.GetInt(0)
                For k = j To Iteration_Position_Z_Final Step BinaryResources.GetInt(0)
                    ' An exchange sort: whenever an earlier slot holds a deeper node, the two
                    ' slots swap. The node and its support index always move together, so each
                    ' node keeps its own support.
                    If Iteration_Position_Z(j) > Iteration_Position_Z(k) Then
                        Dim Temp_Save As Integer = Iteration_Position_Z(j)
                        Dim Temp_Save_iai As Integer = Iteration_Position_Z_iai(j)
                        Iteration_Position_Z(j) = Iteration_Position_Z(k)
                        Iteration_Position_Z_iai(j) = Iteration_Position_Z_iai(k)
                        Iteration_Position_Z(k) = Temp_Save
                        Iteration_Position_Z_iai(k) = Temp_Save_iai
                    End If
                Next
            Next

            ' Takes j as the last index of the left surface. The reference level is the lower of
            ' that last left point's Y and the first right point's Y.
            j = SelectedConstructionStage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            Dim e_point_L As Double = Math.Min(SelectedConstructionStage.LeftSurface(j).Y, SelectedConstructionStage.RightSurface(BinaryResources.GetInt(1)).Y)

            ' When the wall has a passive elevation set, that elevation can lower the reference
            ' level further but never raise it.
            If WallX.UseElPass Then
                e_point_L = Math.Min(e_point_L, WallX.ELpass)
            End If

            ' waterX trims the upper bound of the span loops in the water case. It is raised at
            ' the later branch when the last support sits exactly at PP, which stops those loops
            ' one span short of the end.
            Dim waterX As Integer = BinaryResources.GetInt(1)
            ' Every per-node work array is sized from the solver's node count. Loops below index
            ' them directly by node number.
            Dim TotalNodes As Integer = BC.NodeCount()
            Dim ShearI(TotalNodes + BinaryResources.GetInt(0) - 1) As Double
            Dim ShearJ(TotalNodes + BinaryResources.GetInt(0) - 1) As Double
            Dim PressureLeft(TotalNodes + BinaryResources.GetInt(0) - 1) As Double
            Dim PressureRight(TotalNodes + BinaryResources.GetInt(0) - 1) As Double
            Dim ActiveLQ(TotalNodes + BinaryResources.GetInt(0) - 1) As Double
            Dim SupportForce(TotalNodes + BinaryResources.GetInt(0) - 1) As Double
            Dim Moment(TotalNodes + BinaryResources.GetInt(0) - 1) As Double
            Dim Slope(TotalNodes + BinaryResources.GetInt(0) - 1) As Double
            Dim Deflection(TotalNodes + BinaryResources.GetInt(0) - 1) As Double
            Dim DeflectionTemp(TotalNodes + BinaryResources.GetInt(0) - 1) As Double

            ' Starts from a resource flag. It is switched to the other branch only when i_MBot
            ' reports a bottom node below the loop start.
            Dim Ignore_Water_Pressure As Boolean = CBool(BinaryResources.GetInt(1))

            ' Fills ActiveLQ with the line-load contribution at each node. The same row is then
            ' copied into the StageIndex column of BC.ShearLoadQl, so the solver keeps the loads
            ' this stage used.
            Place_LineLoadQ(StageIndex, ActiveLQ, BC, SelectedConstructionStage, Options, SelectedBoring, e_point_L, Iteration, SelectedWallIndex,
                            ShoringInfo, SoilCodes, CaseIndex, CheckPAS, NetFpas, LevelString, S_Info)

            GeometryHelpers.Array_TransferSingleRowToDoubleArray(ActiveLQ, BC.ShearLoadQl, StageIndex)

            Dim UndrainedAnalysis As Boolean
            ' UndrainedAnalysis is set only when the stage's option matches the resource value.
            ' Otherwise it keeps the Boolean default.
            If SelectedConstructionStage.UndrainedAnalysis = BinaryResources.GetInt(2) Then
                UndrainedAnalysis = CBool(BinaryResources.GetInt(0))
            End If
            ' WAX and the resisting wall factor both start at the same resource value. WAX is then
            ' capped by the unfavorable wave factor, so it can only fall from that start.
            Dim WAX As Double = BinaryResources.GetDouble(9)
            Dim FloodLoadWallFactorResisting As Double = BinaryResources.GetDouble(9)

            ' Both flood factors come from the active load case. They depend on whether the flood
            ' setting is coastal and on the water options of the stage.
            Dim FloodLoadFactorResisting As Double = SoilCodes.Cases(CaseIndex).ReturnWaveFactorUnfavorable(SelectedConstructionStage.WaterData.UseInitialHead, SelectedConstructionStage.FloodSettings.IsCoastal())
            Dim FloodLoadWallFactor As Double = SoilCodes.Cases(CaseIndex).ReturnFloodWallFactor(SelectedConstructionStage.FloodSettings.IsCoastal(), SelectedConstructionStage.WaterData.UseBoundaryCondition)

            WAX = Math.Min(FloodLoadFactorResisting, WAX)
            FloodLoadWallFactorResisting = SoilCodes.Cases(CaseIndex).ReturnFloodWallFactorResisting(SelectedConstructionStage.FloodSettings.IsCoastal(), SelectedConstructionStage.WaterData.UseBoundaryCondition)

            ' Finds a node counted from the bottom, which Place_TotalPres uses when it builds the
            ' water part of the pressures.
            Dim ReturnIgnorePointFromBottom As Integer = ReturnIgnorePointForFHWAwater(SelectedConstructionStage, BC, StageIndex)
            ' Fills PressureLeft and PressureRight node by node from soil, water and flood loading
            ' with the factors chosen above.
            Place_TotalPres(StageIndex, BC, PressureLeft, PressureRight, e_point_L, Iteration, SoilCodes.Cases(CaseIndex).F_WaterDR, SoilCodes.Cases(CaseIndex).F_WaterRES, Wateruse, UndrainedAnalysis, FloodLoadFactorResisting, WAX, FloodLoadWallFactor, FloodLoadWallFactorResisting, ReturnIgnorePointFromBottom)

            ' Passes the finished node pressures on to the wall for water-level handling before
            ' they are rounded.
            Pass_WL_ToWall(BC, StageIndex, PressureLeft, PressureRight)

            ' Each node pressure is rounded in place to a resource number of decimals. All later
            ' force and moment sums use these rounded values.
            For i = BinaryResources.GetInt(1) To BC.NodeCount() Step BinaryResources.GetInt(0)
                PressureLeft(i) = Math.Round(PressureLeft(i), BinaryResources.GetInt(17))
                PressureRight(i) = Math.Round(PressureRight(i), BinaryResources.GetInt(17))
            Next

            ' The stage's bb node bounds the search for the bottom point and is reused below as
            ' the base elevation in the safety-factor calls.
            Dim Edge_Limit_BC As Integer = BC.RES.bb(StageIndex)

            ' PP is the bottom node found by i_MBot, searching from the deepest support toward the
            ' stage's bb limit with the pressures and line loads. It decides how many supports
            ' stay and where the water branch cuts the wall off.
            Dim PP As Integer = i_MBot(Iteration_Position_Z(Iteration_Position_Z_Final), Edge_Limit_BC, BC, ActiveLQ, PressureLeft, PressureRight, BinaryResources.GetDouble(8), Iteration)

            ' A PP before the loop start means no usable bottom point was found, so the method
            ' switches to the branch that works to the last node.
            If PP < BinaryResources.GetInt(1) Then
                Ignore_Water_Pressure = CBool(BinaryResources.GetInt(0))
            Else
                ' Because nodes are sorted ascending, the first support deeper than PP cuts the
                ' list. That support and every later one are dropped from the analysis.
                For i = BinaryResources.GetInt(1) To Iteration_Position_Z_Final Step BinaryResources.GetInt(0)
                    If Iteration_Position_Z(i) > PP Then
                        Iteration_Position_Z_Final = i - BinaryResources.GetInt(0)
                        ReDim Preserve Iteration_Position_Z(Iteration_Position_Z_Final + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve Iteration_Position_Z_iai(Iteration_Position_Z_Final + BinaryResources.GetInt(0) - 1)
                        Exit For
                    End If
                Next
            End If

            ' Everything from here on needs at least one support left above PP. Otherwise nothing
            ' else is computed or written.
            If Iteration_Position_Z_Final >= BinaryResources.GetInt(1) Then
                ' Zw is the last point that takes part in distribution. When the last support sits
                ' exactly on PP in the water case, that support is the end point, and waterX also
                ' changes if PP is above the last node.
                If Iteration_Position_Z(Iteration_Position_Z_Final) = PP Then
                    If Not Ignore_Water_Pressure Then
                        If PP < BC.NodeCount() Then
                            Zw = Iteration_Position_Z_Final
                            waterX = BinaryResources.GetInt(0)
                        End If
                    Else
                        Zw = Iteration_Position_Z_Final
                    End If

                ElseIf Iteration_Position_Z(Iteration_Position_Z_Final) < PP And If(Ignore_Water_Pressure, 1, 0) = BinaryResources.GetInt(1) Then
                    ' In this case PP is appended as an extra end point. Its support index is -1,
                    ' so it carries no WallSupports entry, and Zw points one past the real
                    ' supports.
                    Zw = Iteration_Position_Z_Final + BinaryResources.GetInt(0)
                    ReDim Preserve Iteration_Position_Z(Iteration_Position_Z_Final + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve Iteration_Position_Z_iai(Iteration_Position_Z_Final + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)
                    Iteration_Position_Z(Iteration_Position_Z_Final + BinaryResources.GetInt(0)) = PP
                    Iteration_Position_Z_iai(Iteration_Position_Z_Final + BinaryResources.GetInt(0)) = -1
                End If

                If Ignore_Water_Pressure Then
                    ' In the non-water branch the end point is always the last real support, which
                    ' overrides any value set just above.
                    Zw = Iteration_Position_Z_Final
                End If

                ' Span arrays have one slot per support. The distribution arrays have one slot per
                ' point up to Zw.
                Dim Alpha_Cant_Side(Iteration_Position_Z_Final + BinaryResources.GetInt(0) - 1) As Double
                Dim DF_Left(Zw + BinaryResources.GetInt(0) - 1) As Double
                Dim DF_Right(Zw + BinaryResources.GetInt(0) - 1) As Double
                Dim Beta_Ex_Side(Zw + BinaryResources.GetInt(0) - 1) As Double
                Dim Fy(Zw + BinaryResources.GetInt(0) - 1) As Double
                Dim ELs(Zw + BinaryResources.GetInt(0) - 1) As Double
                Dim DL2(Zw + BinaryResources.GetInt(0) - 1) As Double
                Dim HL(Zw + BinaryResources.GetInt(0) - 1) As Double
                Dim CarryOver_Beta(Zw + BinaryResources.GetInt(0) - 1) As Double
                Dim CarryOver_Fy(Zw + BinaryResources.GetInt(0) - 1) As Double
                Dim Mnet(Zw + BinaryResources.GetInt(0) - 1) As Double
                Dim MomentShear(Zw + BinaryResources.GetInt(0) - 1) As Double
                Dim ap(Zw + BinaryResources.GetInt(0) - 1) As Double
                Dim aq(Zw + BinaryResources.GetInt(0) - 1) As Double
                Dim paP(Zw + BinaryResources.GetInt(0) - 1) As Double

                ' Each point's elevation is read from its node. Span lengths are then upper minus
                ' lower elevation; for example, points at 10.0 and 6.5 give a span of 3.5.
                For i = BinaryResources.GetInt(1) To Zw Step BinaryResources.GetInt(0)
                    ELs(i) = BC.RES.EL(Iteration_Position_Z(i))
                Next
                For i = BinaryResources.GetInt(0) To Zw Step BinaryResources.GetInt(0)
                    Alpha_Cant_Side(i - BinaryResources.GetInt(0)) = ELs(i - BinaryResources.GetInt(0)) - ELs(i)
                Next

                Dim InclineFactor As Double = BinaryResources.GetDouble(9)
                ' For an inclined wall the span lengths are divided by the cosine or sine helper,
                ' so they run along the wall. The same InclineFactor later scales every
                ' pressure-times-height term.
                If WallX.WallIsInclined Then
                    InclineFactor = BinaryResources.GetDouble(9) / ReturnWallInclinedCosSine(WallX)
                    For i = BinaryResources.GetInt(0) To Zw Step BinaryResources.GetInt(0)
                        Alpha_Cant_Side(i - BinaryResources.GetInt(0)) *= InclineFactor
                    Next
                End If

                ' Each point has two distribution factors. In the balancing loops DF_Left scales
                ' the share added to Beta_Ex_Side and DF_Right scales the share added to Fy. The
                ' first point, the inner points and the end point each get their own resource
                ' pair.
                DF_Left(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                DF_Right(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(9)
                For i = BinaryResources.GetInt(0) To Iteration_Position_Z_Final Step BinaryResources.GetInt(0)
                    DF_Left(i) = BinaryResources.GetDouble(8)
                    DF_Right(i) = BinaryResources.GetDouble(8)
                Next

                ' The end point's factors depend on the branch. In the non-water branch they are
                ' indexed by the last support; in the water branch they are indexed by Zw.
                If Ignore_Water_Pressure Then
                    DF_Left(Iteration_Position_Z_Final) = BinaryResources.GetDouble(9)
                    DF_Right(Iteration_Position_Z_Final) = BinaryResources.GetDouble(8)
                Else
                    DF_Left(Zw) = BinaryResources.GetDouble(8)
                    DF_Right(Zw) = BinaryResources.GetDouble(8)
                End If

                Try
                    ' The first entry is the moment from the top of the wall about the first
                    ' support, from Mtop_about_i. It falls back to a resource value if that call
                    ' throws.
                    Beta_Ex_Side(BinaryResources.GetInt(1)) = Mtop_about_i(Iteration_Position_Z(BinaryResources.GetInt(1)), BinaryResources.GetInt(1), BC, ActiveLQ, PressureLeft, PressureRight, BinaryResources.GetDouble(8), Iteration, WallX)
                Catch ex As Exception
                    Beta_Ex_Side(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                End Try

                If Not Ignore_Water_Pressure Then
                    Try
                        ' Fy(i) is the moment of span i to i+1 at its upper point, from
                        ' CalculateMomentIntegralOne. If the loop trimmed by waterX throws, it is
                        ' redone over all spans but the last.
                        For i = BinaryResources.GetInt(1) To Iteration_Position_Z_Final - waterX Step BinaryResources.GetInt(0)
                            Fy(i) = CalculateNormalMomentIntegralOne(StageIndex, PressureLeft, PressureRight, ActiveLQ, Iteration_Position_Z(i), Iteration_Position_Z(i + BinaryResources.GetInt(0)), BC)
                            Fyy = CalculateMomentIntegralOne(StageIndex, PressureLeft, PressureRight, ActiveLQ, Iteration_Position_Z(i), Iteration_Position_Z(i + BinaryResources.GetInt(0)), BC, WallX)
                            Fy(i) = Fyy
                        Next
                    Catch ex As Exception
                        For i = BinaryResources.GetInt(1) To Iteration_Position_Z_Final - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Fy(i) = CalculateNormalMomentIntegralOne(StageIndex, PressureLeft, PressureRight, ActiveLQ, Iteration_Position_Z(i), Iteration_Position_Z(i + BinaryResources.GetInt(0)), BC)
                            Fyy = CalculateMomentIntegralOne(StageIndex, PressureLeft, PressureRight, ActiveLQ, Iteration_Position_Z(i), Iteration_Position_Z(i + BinaryResources.GetInt(0)), BC, WallX)
                            Fy(i) = Fyy
                        Next
                    End Try
                Else
                    For i = BinaryResources.GetInt(1) To Iteration_Position_Z_Final - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Fy(i) = CalculateNormalMomentIntegralOne(StageIndex, PressureLeft, PressureRight, ActiveLQ, Iteration_Position_Z(i), Iteration_Position_Z(i + BinaryResources.GetInt(0)), BC)
                        Fyy = CalculateMomentIntegralOne(StageIndex, PressureLeft, PressureRight, ActiveLQ, Iteration_Position_Z(i), Iteration_Position_Z(i + BinaryResources.GetInt(0)), BC, WallX)
                        Fy(i) = Fyy
                    Next
                End If

                If Not Ignore_Water_Pressure Then
                    ' In the water case the end point has no load below it in this sum, so its Fy
                    ' is a resource value. In the non-water branch it is the moment below the last
                    ' point down to the last node, from Mbot_about_i.
                    Fy(Zw) = BinaryResources.GetDouble(8)
                Else
                    Try
                        Fy(Zw) = Mbot_about_i(Iteration_Position_Z(Zw), BC.NodeCount(), BC, ActiveLQ, PressureLeft, PressureRight, BinaryResources.GetDouble(8), Iteration, WallX)
                        Fyy = Mbot_about_i(Iteration_Position_Z(Zw), BC.NodeCount(), BC, ActiveLQ, PressureLeft, PressureRight, BinaryResources.GetDouble(8), Iteration, WallX)
                    Catch ex As Exception
                    End Try
                End If

                ' Beta_Ex_Side(i) is the moment of span i-1 to i at its lower point, from
                ' CalculateMomentIntegralTwo. The entry at the loop's start index is reset right
                ' after.
                For i = BinaryResources.GetInt(0) To Zw Step BinaryResources.GetInt(0)
                    Beta_Ex_Side(i) = CalculateNormalMomentIntegralTwo(StageIndex, PressureLeft, PressureRight, ActiveLQ, Iteration_Position_Z(i - BinaryResources.GetInt(0)), Iteration_Position_Z(i), BC)
                    Fxx = CalculateMomentIntegralTwo(StageIndex, PressureLeft, PressureRight, ActiveLQ, Iteration_Position_Z(i - BinaryResources.GetInt(0)), Iteration_Position_Z(i), BC)
                    Beta_Ex_Side(i) = Fxx
                Next
                Beta_Ex_Side(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8)

                ' First balancing pass. The sum of the two moments meeting at a point is split by
                ' its factors and added back with the opposite sign. For example, with an
                ' unbalanced sum of -8 and factors 0.4 and 0.6, Beta_Ex_Side gains 3.2 and Fy
                ' gains 4.8.
                For i = BinaryResources.GetInt(1) To Zw Step BinaryResources.GetInt(0)
                    Unbalanced = Beta_Ex_Side(i) + Fy(i)
                    DL2(i) = -DF_Left(i) * Unbalanced
                    HL(i) = -DF_Right(i) * Unbalanced
                    Beta_Ex_Side(i) = Beta_Ex_Side(i) + DL2(i)
                    Fy(i) = Fy(i) + HL(i)
                Next

                ' Moment-distribution rounds for a fixed resource count. Each round carries a
                ' share of the balancing moment from one end of a span to the other end, then
                ' rebalances only the carried amounts at each point. The water branch stops its
                ' carry loop waterX short.
                If Not Ignore_Water_Pressure Then
                    j = BinaryResources.GetInt(0)
                    Do
                        For i = BinaryResources.GetInt(1) To Iteration_Position_Z_Final - waterX Step BinaryResources.GetInt(0)
                            CarryOver_Beta(i + BinaryResources.GetInt(0)) = HL(i) / BinaryResources.GetDouble(11)
                            CarryOver_Fy(i) = DL2(i + BinaryResources.GetInt(0)) / BinaryResources.GetDouble(11)
                            Beta_Ex_Side(i + BinaryResources.GetInt(0)) = Beta_Ex_Side(i + BinaryResources.GetInt(0)) + CarryOver_Beta(i + BinaryResources.GetInt(0))
                            Fy(i) = Fy(i) + CarryOver_Fy(i)
                        Next

                        For i = BinaryResources.GetInt(1) To Zw Step BinaryResources.GetInt(0)
                            Unbalanced = CarryOver_Beta(i) + CarryOver_Fy(i)
                            DL2(i) = -DF_Left(i) * Unbalanced
                            HL(i) = -DF_Right(i) * Unbalanced
                            Beta_Ex_Side(i) = Beta_Ex_Side(i) + DL2(i)
                            Fy(i) = Fy(i) + HL(i)
                        Next
                        j = j + BinaryResources.GetInt(0)
                    Loop While j <= BinaryResources.GetInt(44)
                End If

                ' Same rounds for the non-water branch, with its own resource round count and with
                ' the carry loop running to the last support.
                If Ignore_Water_Pressure Then
                    j = BinaryResources.GetInt(0)
                    Do
                        For i = BinaryResources.GetInt(1) To Iteration_Position_Z_Final - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            CarryOver_Beta(i + BinaryResources.GetInt(0)) = HL(i) / BinaryResources.GetDouble(11)
                            CarryOver_Fy(i) = DL2(i + BinaryResources.GetInt(0)) / BinaryResources.GetDouble(11)
                            Beta_Ex_Side(i + BinaryResources.GetInt(0)) = Beta_Ex_Side(i + BinaryResources.GetInt(0)) + CarryOver_Beta(i + BinaryResources.GetInt(0))
                            Fy(i) = Fy(i) + CarryOver_Fy(i)
                        Next

                        For i = BinaryResources.GetInt(1) To Iteration_Position_Z_Final Step BinaryResources.GetInt(0)
                            Unbalanced = CarryOver_Beta(i) + CarryOver_Fy(i)
                            DL2(i) = -DF_Left(i) * Unbalanced
                            HL(i) = -DF_Right(i) * Unbalanced
                            Beta_Ex_Side(i) = Beta_Ex_Side(i) + DL2(i)
                            Fy(i) = Fy(i) + HL(i)
                        Next
                        j = j + BinaryResources.GetInt(0)
                    Loop While j <= BinaryResources.GetInt(54)
                End If

                Try
                    ' Adds up the load from the top node to the first support. Each segment adds
                    ' the sum of its two bounding pressures times its height and the incline
                    ' factor, divided by a resource constant, plus that node's line load.
                    For i = BinaryResources.GetInt(1) To Iteration_Position_Z(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Mnet(BinaryResources.GetInt(1)) = Mnet(BinaryResources.GetInt(1)) + ((PressureRight(i) + PressureLeft(i + BinaryResources.GetInt(0))) * InclineFactor * (BC.RES.EL(i) - BC.RES.EL(i + BinaryResources.GetInt(0)))) / BinaryResources.GetDouble(11) + ActiveLQ(i)
                    Next
                    ' The line load at the first support's own node is not reached by the segment
                    ' loop, so it is added separately.
                    Mnet(BinaryResources.GetInt(1)) = Mnet(BinaryResources.GetInt(1)) + ActiveLQ(Iteration_Position_Z(BinaryResources.GetInt(1)))

                Catch ex As Exception
                    Mnet(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                End Try

                If Ignore_Water_Pressure Then
                    Try
                        ' In the non-water branch the load below the last support, down to the
                        ' last node, is added up the same way. It goes to MomentShear.
                        For i = Iteration_Position_Z(Iteration_Position_Z_Final) To BC.NodeCount() - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            MomentShear(Iteration_Position_Z_Final) = MomentShear(Iteration_Position_Z_Final) + ((PressureRight(i) + PressureLeft(i + BinaryResources.GetInt(0))) * InclineFactor * (BC.RES.EL(i) - BC.RES.EL(i + BinaryResources.GetInt(0)))) / BinaryResources.GetDouble(11) + ActiveLQ(i)
                        Next
                        MomentShear(BinaryResources.GetInt(1)) = MomentShear(BinaryResources.GetInt(1)) + ActiveLQ(Iteration_Position_Z(Iteration_Position_Z_Final))
                    Catch ex As Exception
                    End Try
                End If

                ' Splits each span's load between its two end supports as in a simple beam. The
                ' moment about the lower point divided by the span length goes to the upper
                ' support, and the rest goes to the lower one. For example, a load of 30 and a
                ' moment of 45 over a span of 3 give 15 each.
                For k = BinaryResources.GetInt(0) To Zw Step BinaryResources.GetInt(0)
                    Unbalanced = BinaryResources.GetDouble(8)
                    Iteration_Position_Z_Z = BinaryResources.GetDouble(8)
                    For i = Iteration_Position_Z(k - BinaryResources.GetInt(0)) To Iteration_Position_Z(k) - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Iteration_Position_Z_Z = Iteration_Position_Z_Z + ((PressureRight(i) + PressureLeft(i + BinaryResources.GetInt(0))) * InclineFactor * (BC.RES.EL(i) - BC.RES.EL(i + BinaryResources.GetInt(0)))) / BinaryResources.GetDouble(11) + ActiveLQ(i)
                    Next
                    ' After the loop, Iteration_Position_Z_Z holds the last span's total load.
                    ' That value is passed to FS_Toe_MULTI and can be stored in From_Right_FS.
                    Unbalanced = Mtop_about_i(Iteration_Position_Z(k), Iteration_Position_Z(k - BinaryResources.GetInt(0)), BC, ActiveLQ, PressureLeft, PressureRight, BinaryResources.GetDouble(8), Iteration, WallX)
                    MomentShear(k - BinaryResources.GetInt(0)) = Unbalanced / Alpha_Cant_Side(k - BinaryResources.GetInt(0))
                    Mnet(k) = Iteration_Position_Z_Z - MomentShear(k - BinaryResources.GetInt(0))
                Next

                ' The end-moment arrays are reset to one resource value. The continuity terms
                ' below are then computed from them: each span's end-moment sum divided by its
                ' length, added with opposite signs to its upper point (aq) and its lower point
                ' (ap).
                If Not Ignore_Water_Pressure Then
                    For i = BinaryResources.GetInt(0) To Zw Step BinaryResources.GetInt(0)
                        Beta_Ex_Side(i) = BinaryResources.GetDouble(8)
                        Fy(i) = BinaryResources.GetDouble(8)
                    Next
                    Try
                        For i = BinaryResources.GetInt(1) To Iteration_Position_Z_Final Step BinaryResources.GetInt(0)
                            Unbalanced = Fy(i) + Beta_Ex_Side(i + BinaryResources.GetInt(0))
                            aq(i) = -Unbalanced / Alpha_Cant_Side(i)
                            ap(i + BinaryResources.GetInt(0)) = Unbalanced / Alpha_Cant_Side(i)
                        Next

                    Catch ex As Exception
                        ' If the full loop throws, it is repeated one span shorter.
                        For i = BinaryResources.GetInt(1) To Iteration_Position_Z_Final - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Unbalanced = Fy(i) + Beta_Ex_Side(i + BinaryResources.GetInt(0))
                            aq(i) = -Unbalanced / Alpha_Cant_Side(i)
                            ap(i + BinaryResources.GetInt(0)) = Unbalanced / Alpha_Cant_Side(i)
                        Next
                    End Try
                Else
                    For i = BinaryResources.GetInt(0) To Iteration_Position_Z_Final - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Beta_Ex_Side(i) = BinaryResources.GetDouble(8)
                        Fy(i) = BinaryResources.GetDouble(8)
                    Next

                    For i = BinaryResources.GetInt(1) To Iteration_Position_Z_Final - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Unbalanced = Fy(i) + Beta_Ex_Side(i + BinaryResources.GetInt(0))
                        aq(i) = -Unbalanced / Alpha_Cant_Side(i)
                        ap(i + BinaryResources.GetInt(0)) = Unbalanced / Alpha_Cant_Side(i)
                    Next
                End If

                ' Each point's reaction is its simple-span share from the spans above and below
                ' plus both continuity terms. The first point is then recomputed without ap, since
                ' no span above it feeds that term.
                For i = BinaryResources.GetInt(1) To Zw Step BinaryResources.GetInt(0)
                    paP(i) = Mnet(i) + MomentShear(i) + aq(i) + ap(i)
                Next
                i = BinaryResources.GetInt(1)
                paP(i) = Mnet(i) + MomentShear(i) + aq(i)
                For i = BinaryResources.GetInt(1) To Zw Step BinaryResources.GetInt(0)
                    ' The reaction enters the per-node force array with its sign reversed, which
                    ' Place_Shear uses as point loads.
                    SupportForce(Iteration_Position_Z(i)) = -paP(i)
                Next

                ' With more than one support and seismic wedge settings on, only the first
                ' reaction is multiplied by PGA. Its value before and after is written to the
                ' report.
                If Iteration_Position_Z_Final > BinaryResources.GetInt(1) AndAlso SelectedConstructionStage.WedgeSettings.UseSeismic Then
                    ReportBuilder.Add_SimpleText(TextDecoder.Decode("", 60263) & Math.Round(SelectedConstructionStage.WedgeSettings.PGA, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62957))
                    ReportBuilder.Add_SimpleEqual(TextDecoder.Decode("", 61971), TextDecoder.Decode("", 60925), CStr(Math.Round(Math.Abs(paP(BinaryResources.GetInt(1))), BinaryResources.GetInt(2))), Project.GeneralInfo.ForceUnit)
                    paP(BinaryResources.GetInt(1)) *= SelectedConstructionStage.WedgeSettings.PGA
                    ReportBuilder.Add_SimpleEqual(TextDecoder.Decode("", 58808), TextDecoder.Decode("", 63678), CStr(Math.Round(Math.Abs(paP(BinaryResources.GetInt(1))), BinaryResources.GetInt(2))), Project.GeneralInfo.ForceUnit)
                End If

                ' Reactions are adjusted using which WallSupports entry each point stands for. An
                ' appended PP point carries -1 there.
                RedistributeSharedReactions(Iteration_Position_Z_iai, WallSupports, paP)

                ' Each point's reaction is placed on its representative support, scaled with the
                ' wall spacing and the live-load factor.
                For i = BinaryResources.GetInt(1) To Iteration_Position_Z_Final Step BinaryResources.GetInt(0)
                    Place_SupportReaction(StageIndex, WallSupports(Iteration_Position_Z_iai(i)), BC.Spacing, paP(i),
                                          Iteration, SelectedWallIndex, WaterCode,
                                          ReportBuilder, ImportLiveLoadFactor, WallX, ShoringInfo.ProjectInfo)
                Next

                ' Builds the shear at both ends of each element from the pressures, line loads and
                ' support point forces.
                Place_Shear(StageIndex, BC, ShearI, ShearJ, PressureLeft, PressureRight, ActiveLQ, SupportForce, WallX)

                ' Builds the moment from the top node down to the first support and keeps the
                ' moment at that support. The next call restarts from that node and overwrites it,
                ' so the kept value is put back afterwards.
                Place_MomentFromNodeToNode(StageIndex, BC, Moment, ShearI, ShearJ, PressureLeft, PressureRight, ActiveLQ, BinaryResources.GetInt(1), Iteration_Position_Z(BinaryResources.GetInt(1)), WallX)
                ' From here on Unbalanced holds the moment at the first support. It is the value
                ' passed to the PAS safety-factor calls and stored in From_Right_FS.
                Unbalanced = Moment(Iteration_Position_Z(BinaryResources.GetInt(1)))
                Place_MomentFromNodeToNode(StageIndex, BC, Moment, ShearI, ShearJ, PressureLeft, PressureRight, ActiveLQ, Iteration_Position_Z(BinaryResources.GetInt(1)), Iteration_Position_Z(BinaryResources.GetInt(0)), WallX)
                Moment(Iteration_Position_Z(BinaryResources.GetInt(0))) = BinaryResources.GetDouble(8)

                Moment(Iteration_Position_Z(BinaryResources.GetInt(1))) = Unbalanced

                ' Each remaining span's moment is built from its upper support to its lower
                ' support, and the moment at the lower support is reset after each span.
                If Iteration_Position_Z.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(0) Then
                    For i = BinaryResources.GetInt(0) To Iteration_Position_Z.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Place_MomentFromNodeToNode(StageIndex, BC, Moment, ShearI, ShearJ, PressureLeft, PressureRight, ActiveLQ, Iteration_Position_Z(i), Iteration_Position_Z(i + BinaryResources.GetInt(0)), WallX)
                        Moment(Iteration_Position_Z(i + BinaryResources.GetInt(0))) = BinaryResources.GetDouble(8)
                    Next
                End If

                ' Every node moment is scaled by a resource constant before the wall stiffness is
                ' set up from them.
                For i = BinaryResources.GetInt(1) To BC.RES.EL.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    Moment(i) *= BinaryResources.GetDouble(3)
                Next
                ' Sets up the wall's EI from these moments and the wall section for the selected
                ' wall. Iteration_Position_Plus is passed ByRef to this call.
                WallDesign.SetUpWallEI(BC, StageIndex, Moment, Iteration_Position_Plus, ShoringInfo, CType(ShoringInfo.GetWallSection(SelectedWallIndex, Project), WallDesign.Wall), ShoringInfo.UseRT_Wall(SelectedWallIndex), SelectedWallIndex, Project)

                If Not Ignore_Water_Pressure Then
                    ' In the water branch everything below PP is cleared, so slope and deflection
                    ' are integrated only over the supported length. PP's own right pressure and
                    ' J-end shear are cleared as well.
                    If PP + BinaryResources.GetInt(0) < BC.NodeCount() Then
                        PressureRight(PP) = BinaryResources.GetDouble(8)
                        ShearJ(PP) = BinaryResources.GetDouble(8)
                        For i = PP + BinaryResources.GetInt(0) To BC.NodeCount() Step BinaryResources.GetInt(0)
                            PressureLeft(i) = BinaryResources.GetDouble(8)
                            PressureRight(i) = BinaryResources.GetDouble(8)
                            ShearI(i) = BinaryResources.GetDouble(8)
                            ShearJ(i) = BinaryResources.GetDouble(8)
                            ActiveLQ(i) = BinaryResources.GetDouble(8)
                            Moment(i) = BinaryResources.GetDouble(8)
                        Next
                    End If

                    ' Slope is integrated from the moments first, and deflection from the slope.
                    ' This order is required because deflection reads the filled Slope array.
                    Place_CantSlope(StageIndex, BC, Slope, Moment, ShearI, ShearJ, PressureLeft, PressureRight, ActiveLQ, ShoringInfo.ProjectInfo, WallX)
                    Place_CantDeflections(StageIndex, BC, Deflection, DeflectionTemp, Slope, Moment, ShearI, ShearJ, PressureLeft, PressureRight, ActiveLQ, ShoringInfo.ProjectInfo, WallX)

                    ' Keeps a scaled copy of the deflections before the realignments change them.
                    GeometryHelpers.Array_Copy(Deflection, DeflectionCopy, BinaryResources.GetDouble(3))
                    ' Deflections are realigned between PP and the first support, then between PP
                    ' and the last support, then across each adjacent pair of supports working
                    ' upward.
                    Reallign_DX(StageIndex, BC, PP, Iteration_Position_Z(BinaryResources.GetInt(1)), Deflection, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)))
                    Reallign_DX(StageIndex, BC, PP, Iteration_Position_Z(Iteration_Position_Z_Final), Deflection, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)))

                    For i = Iteration_Position_Z_Final To BinaryResources.GetInt(0) Step -1
                        Reallign_DX(StageIndex, BC, Iteration_Position_Z(i), Iteration_Position_Z(i - BinaryResources.GetInt(0)), Deflection, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)))
                    Next

                    ' Runs only when moment redistribution is on with a percentage other than the
                    ' resource value. The largest deflection between the last support and PP is
                    ' scaled by the iteration term and turned into a load constant: -diffB ×
                    ' percentage ÷ a resource divisor.
                    If SelectedConstructionStage.WedgeSettings.UseMomentRedistribution AndAlso SelectedConstructionStage.WedgeSettings.MomentRedistributionPercentage <> BinaryResources.GetDouble(8) Then

                        Dim diffB As Double

                        For i = Iteration_Position_Z(Iteration_Position_Z_Final) To PP Step BinaryResources.GetInt(0)
                            diffB = Math.Max(diffB, Deflection(i))
                        Next
                        diffB *= BinaryResources.GetInt(1) - Iteration
                        ReportBuilder.Add_SimpleText(TextDecoder.Decode("", 58749))

                        ReportBuilder.Add_SimpleEqual(TextDecoder.Decode("", 58529), TextDecoder.Decode("", 61148), CStr(Math.Round(Math.Abs(diffB), BinaryResources.GetInt(2))), Project.GeneralInfo.Finish)

                        Dim LoadDeflectionConstant As Double = -diffB * SelectedConstructionStage.WedgeSettings.MomentRedistributionPercentage / BinaryResources.GetDouble(88)

                        ReportBuilder.Add_TwoParameterMultiply(TextDecoder.Decode("", 61755), TextDecoder.Decode("", 57955), TextDecoder.Decode("", 60721), TextDecoder.Decode("", 61148),
                                                               Math.Round(SelectedConstructionStage.WedgeSettings.MomentRedistributionPercentage, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59784), "",
                                                               CStr(Math.Round(Math.Abs(LoadDeflectionConstant), BinaryResources.GetInt(2))), Project.GeneralInfo.Finish)
                        ' The last span is realigned again with the load constant applied at one
                        ' end and its negative at the other.
                        Reallign_DX(StageIndex, BC, PP, Iteration_Position_Z(Iteration_Position_Z_Final), Deflection, LoadDeflectionConstant, -LoadDeflectionConstant, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                    End If

                    ShearI(PP) = BinaryResources.GetDouble(8)
                    ' Without ActiveColX, each span's moment is reshaped toward targets built from
                    ' the span's largest moment times -KA over a resource divisor. The top target
                    ' is the existing moment at the first support.
                    If Not SelectedConstructionStage.WedgeSettings.ActiveColX Then
                        Dim SpanMaxMoment(Iteration_Position_Z_Final + BinaryResources.GetInt(0) - 1) As Double
                        Dim SpanMomentTarget(Iteration_Position_Z_Final + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As Double

                        For i = Iteration_Position_Z_Final To BinaryResources.GetInt(1) Step -1
                            For k = Iteration_Position_Z(i + BinaryResources.GetInt(0)) To Iteration_Position_Z(i) Step -1
                                SpanMaxMoment(i) = Math.Max(Moment(k) * Iteration, SpanMaxMoment(i))
                            Next

                            SpanMaxMoment(i) *= Iteration
                            SpanMomentTarget(i) = -SelectedConstructionStage.KA * SpanMaxMoment(i) / BinaryResources.GetDouble(88)
                        Next
                        SpanMomentTarget(BinaryResources.GetInt(1)) = Moment(Iteration_Position_Z(BinaryResources.GetInt(1)))

                        GeometryHelpers.Array_Copy(Moment, MomentCopy, BinaryResources.GetDouble(3))

                        ' Spans are reshaped bottom to top on a copy. Each span's range is written
                        ' back, and the shared support node is reset before the next span above is
                        ' handled, except at the top.
                        For i = Iteration_Position_Z_Final To BinaryResources.GetInt(1) Step -1
                            Reallign_M(StageIndex, BC, Iteration_Position_Z(i + BinaryResources.GetInt(0)), Iteration_Position_Z(i), MomentCopy, SpanMomentTarget(i + BinaryResources.GetInt(0)), SpanMomentTarget(i))
                            For k = Iteration_Position_Z(i + BinaryResources.GetInt(0)) To Iteration_Position_Z(i) Step -1
                                Moment(k) = MomentCopy(k)
                            Next
                            If i > BinaryResources.GetInt(1) Then
                                MomentCopy(Iteration_Position_Z(i)) = BinaryResources.GetDouble(8)
                            End If
                        Next
                    Else

                        ' With ActiveColX, IterA starts from a resource value. It is replaced by a
                        ' value derived from OccupiedBuildingLDF only when that factor is above
                        ' the resource threshold, so a zero or negative factor never divides. All
                        ' span moments are then multiplied by IterA.
                        Dim IterA As Double = BinaryResources.GetDouble(467)
                        If SelectedConstructionStage.WedgeSettings.OccupiedBuildingLDF > BinaryResources.GetDouble(8) Then
                            IterA = BinaryResources.GetDouble(9) / SelectedConstructionStage.WedgeSettings.OccupiedBuildingLDF / IterA
                        End If
                        ReportBuilder.Add_SimpleEqual(TextDecoder.Decode("", 60912), TextDecoder.Decode("", 60394), CStr(Math.Round(IterA, BinaryResources.GetInt(15))), TextDecoder.Decode("", 60574))
                        ReportBuilder.Add_FractionTwoByOne(TextDecoder.Decode("", 60908), TextDecoder.Decode("", 60969), TextDecoder.Decode("", 61740), "", "", TextDecoder.Decode("", 58879), "",
                                                           TextDecoder.Decode("", 58058), CStr(Math.Round(SelectedConstructionStage.WedgeSettings.OccupiedBuildingLDF, BinaryResources.GetInt(2))), "", "", TextDecoder.Decode("", 57811), "")
                        For i = Iteration_Position_Z_Final To BinaryResources.GetInt(0) Step -1
                            For k = Iteration_Position_Z(i + BinaryResources.GetInt(0)) To Iteration_Position_Z(i) Step -1
                                Moment(k) *= IterA
                            Next
                        Next

                    End If
                Else
                    ' In the non-water branch the moment also runs from the last node up to the
                    ' last support, followed by slope, deflection and the realignments.
                    Place_MomentFromNodeToNode(StageIndex, BC, Moment, ShearI, ShearJ, PressureLeft, PressureRight, ActiveLQ, BC.NodeCount(), Iteration_Position_Z(Iteration_Position_Z_Final), WallX)
                    Place_CantSlope(StageIndex, BC, Slope, Moment, ShearI, ShearJ, PressureLeft, PressureRight, ActiveLQ, ShoringInfo.ProjectInfo, WallX)
                    Place_CantDeflections(StageIndex, BC, Deflection, DeflectionTemp, Slope, Moment, ShearI, ShearJ, PressureLeft, PressureRight, ActiveLQ, ShoringInfo.ProjectInfo, WallX)
                    Reallign_DX(StageIndex, BC, Iteration_Position_Z(Zw), Iteration_Position_Z(Iteration_Position_Z_Final - BinaryResources.GetInt(0)), Deflection, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)))
                    If Iteration_Position_Z_Final - BinaryResources.GetInt(0) > BinaryResources.GetInt(0) Then
                        For i = Iteration_Position_Z_Final - BinaryResources.GetInt(0) To BinaryResources.GetInt(0) Step -1
                            Try
                                Reallign_DX(StageIndex, BC, Iteration_Position_Z(i), Iteration_Position_Z(i - BinaryResources.GetInt(0)), Deflection, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)))
                            Catch ex As Exception
                                ' A failed realignment is shown to the user and the loop goes on
                                ' with the next pair.
                                MsgBox(ex.ToString(), CType(BinaryResources.GetInt(1), MsgBoxStyle))
                            End Try
                        Next
                    End If
                End If

                If SelectedConstructionStage.UnBalancedMethod Then
                    ' The base resistance is computed only for the unbalanced method. Otherwise
                    ' the safety-factor call gets BaseResist's default.
                    BaseResist = New BaseResistanceCalculations.BaseResistanceCalculator().BaseResistance(StageIndex, SelectedConstructionStage, BC, ShoringInfo, SelectedBoring, SelectedWallIndex, SoilLayers, SoilCodes, ReportBuilder, CBool(BinaryResources.GetInt(0)), WallX, Project)
                End If

                Try

                    If SelectedConstructionStage.Use_FS_ROT Then
                        ' The rotation safety factor is taken about the last support's node with
                        ' the stage's bb elevation, and it also uses the last span load kept in
                        ' Iteration_Position_Z_Z.
                        SelectedConstructionStage.From_Left_FS_ROT = FS_Toe_MULTI(StageIndex, BC, SelectedConstructionStage, Iteration, Iteration_Position_Z(Iteration_Position_Z_Final), ActiveLQ, BC.RES.EL(BC.RES.bb(StageIndex)), Iteration_Position_Z_Z,
                                                                                  SoilCodes.Cases(CaseIndex).F_WaterDR, SoilCodes.Cases(CaseIndex).F_WaterRES, Wateruse, SelectedConstructionStage.From_Left_Fpas_Vo, SelectedConstructionStage.From_Left_Fpas_Ho,
                                                                                  BinaryResources.GetDouble(8), LevelString, S_Info, WaterCode, ReportBuilder, UndrainedAnalysis, WallX, ShoringInfo.ProjectInfo, BinaryResources.GetDouble(8))
                    End If

                    If Not Ignore_Water_Pressure Then
                        ' In the water case the passive factor is computed only when the end
                        ' point's reaction equals the resource value. It uses the end point and
                        ' the first-support moment held in Unbalanced.
                        If SelectedConstructionStage.Use_FS_PAS And If(paP(Zw) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                            SelectedConstructionStage.From_Left_FS_PAS = FS_Toe_MULTI_PAS(StageIndex, BC, SelectedConstructionStage, Iteration, Iteration_Position_Z(Iteration_Position_Z_Final), ActiveLQ, BC.RES.EL(BC.RES.bb(StageIndex)), paP(Zw), Iteration_Position_Z(Zw), Unbalanced,
                                                                                          SoilCodes.Cases(CaseIndex).F_WaterDR, SoilCodes.Cases(CaseIndex).F_WaterRES, Wateruse, SelectedConstructionStage.From_Right_Kh, SelectedConstructionStage.From_Right_Kpw,
                                                                                          LevelString, S_Info, WaterCode, ReportBuilder, UndrainedAnalysis, BaseResist, WallX, ShoringInfo.ProjectInfo, BinaryResources.GetDouble(8))
                        End If
                    ElseIf SelectedConstructionStage.Use_FS_PAS Then
                        ' The total-pressure variant gets a node index taken from the sum of the
                        ' last support's node and bb, divided by a resource constant.
                        i = CInt(Int(Iteration_Position_Z(Iteration_Position_Z_Final) + BC.RES.bb(StageIndex)) / BinaryResources.GetDouble(11))
                        SelectedConstructionStage.From_Left_FS_PAS = FS_Toe_MULTI_PAS_TOTAL(StageIndex, BC, SelectedConstructionStage, Iteration, Iteration_Position_Z(Iteration_Position_Z_Final), ActiveLQ, BC.RES.EL(BC.RES.bb(StageIndex)), i, Unbalanced,
                                                                                            SoilCodes.Cases(CaseIndex).F_WaterDR, SoilCodes.Cases(CaseIndex).F_WaterRES, Wateruse, SelectedConstructionStage.From_Right_Kh, SelectedConstructionStage.From_Right_Kpw,
                                                                                            LevelString, S_Info, WaterCode, ReportBuilder, UndrainedAnalysis, BaseResist, WallX, ShoringInfo.ProjectInfo)
                    End If

                    ' Three tests choose which factor is reported as From_Left_FS and what goes to
                    ' From_Right_FS. When more than one test passes, the later one wins because
                    ' each overwrites both fields.
                    If SelectedConstructionStage.Use_FS_PAS And SelectedConstructionStage.Use_FS_ROT Then
                        SelectedConstructionStage.From_Left_FS = Math.Min(SelectedConstructionStage.From_Left_FS_PAS, SelectedConstructionStage.From_Left_FS_ROT)
                        SelectedConstructionStage.From_Right_FS = Math.Max(Unbalanced, Iteration_Position_Z_Z)
                    End If

                    If SelectedConstructionStage.Use_FS_PAS And If(SelectedConstructionStage.Use_FS_ROT, 1, 0) = BinaryResources.GetInt(1) Then
                        SelectedConstructionStage.From_Left_FS = SelectedConstructionStage.From_Left_FS_PAS
                        SelectedConstructionStage.From_Right_FS = Unbalanced
                    End If
                    If If(SelectedConstructionStage.Use_FS_PAS, 1, 0) = BinaryResources.GetInt(1) And SelectedConstructionStage.Use_FS_ROT Then
                        SelectedConstructionStage.From_Left_FS = SelectedConstructionStage.From_Left_FS_ROT
                        SelectedConstructionStage.From_Right_FS = Iteration_Position_Z_Z
                    End If
                    ' Unstable is set by comparing the chosen factor with a resource threshold. If
                    ' anything in this block throws, the factor is set to that threshold value
                    ' instead and marked accordingly.
                    If SelectedConstructionStage.From_Left_FS < BinaryResources.GetDouble(9) Then
                        SelectedConstructionStage.Unstable = CBool(BinaryResources.GetInt(0))
                    Else
                        SelectedConstructionStage.Unstable = CBool(BinaryResources.GetInt(1))
                    End If

                Catch ex As Exception
                    SelectedConstructionStage.From_Left_FS = BinaryResources.GetDouble(9)
                    SelectedConstructionStage.Unstable = CBool(BinaryResources.GetInt(0))
                End Try

                If Not Ignore_Water_Pressure Then
                    ' In the water case, moment and J-end shear from the end point down to the
                    ' last node are cleared. I-end shear is cleared from the next node down, and a
                    ' failure there is ignored.
                    Set_Value(BinaryResources.GetDouble(8), Iteration_Position_Z(Zw), BC.NodeCount(), Moment)
                    Set_Value(BinaryResources.GetDouble(8), Iteration_Position_Z(Zw), BC.NodeCount(), ShearJ)
                    Try
                        Set_Value(BinaryResources.GetDouble(8), Iteration_Position_Z(Zw) + BinaryResources.GetInt(0), BC.NodeCount(), ShearI)
                    Catch ex As Exception
                    End Try
                End If

                ' Copies the final shear, moment and deflection per node into this stage's column
                ' of the solver results.
                For i = BinaryResources.GetInt(1) To BC.NodeCount() Step BinaryResources.GetInt(0)
                    BC.RES.ShearI(i, StageIndex) = ShearI(i)
                    BC.RES.ShearJ(i, StageIndex) = ShearJ(i)
                    BC.RES.Moment(i, StageIndex) = Moment(i)
                    BC.DisplacementDx(i, StageIndex) = Deflection(i)
                Next

                UpperIndex = Iteration_Position_Z_plus.GetUpperBound(BinaryResources.GetInt(1))
                ' Counts supports active in this stage across all walls, not only the selected
                ' wall. When that count exceeds the unique node count, reactions are placed again
                ' per shared support.
                Iteration_Position_Z_Final = -1

                For i = BinaryResources.GetInt(1) To WallSupports.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If WallSupports(i).IsActive(StageIndex) Then
                        Iteration_Position_Z_Final = Iteration_Position_Z_Final + BinaryResources.GetInt(0)
                    End If
                Next

                If Iteration_Position_Z_Final > UpperIndex Then
                    For i = BinaryResources.GetInt(1) To UpperIndex Step BinaryResources.GetInt(0)
                        Iteration_Position_Z_Z = BC.RES.EL(Iteration_Position_Z(i))
                        For j = BinaryResources.GetInt(1) To Internal_Position_Z_TieBackSort(i) Step BinaryResources.GetInt(0)
                            ' Each support sharing a node gets the node's reaction divided by its
                            ' shared-support count plus the resource step. It is placed on the
                            ' WallSupports entry listed in that node's row of
                            ' Internal_SupportNumber_Iai.
                            Unbalanced = paP(i) / (Internal_Position_Z_TieBackSort(i) + BinaryResources.GetInt(0))
                            Place_SupportReaction(StageIndex, WallSupports(CInt(Internal_SupportNumber_Iai(i, j))), BC.Spacing, Unbalanced,
                                                  Iteration, SelectedWallIndex, WaterCode,
                                                  ReportBuilder, ImportLiveLoadFactor, WallX, ShoringInfo.ProjectInfo)
                        Next
                    Next
                End If
            End If

        Catch ex As Exception
            ' The error text is shown with a configured title, and the caller continues with
            ' whatever values were already written.
            MsgBox(ex.ToString(), CType(BinaryResources.GetInt(1), MsgBoxStyle), ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(909)))
        End Try

    End Sub

End Module
