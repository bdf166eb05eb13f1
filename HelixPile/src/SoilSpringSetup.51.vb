Partial Friend Module SoilSpringSetup
    ''' <summary>
    ''' Builds slope-wedge earth pressures for the layer or stage index StartLayer on one side of
    ''' the wall and writes them into the solver's spring n values. For every node below the slope
    ''' toe it searches trial wedges through Rx_Active and keeps each node's largest resultant in
    ''' ActiveP_S. It then builds a level-ground pressure diagram from vertical stress and
    ''' integrates it into running resultants Wi. Finally it scales or reshapes the spring pressures
    ''' so they follow the wedge resultants. Mode -1 works on the left side with the ActiveSprings
    ''' sets; Mode GetInt(0) works on the right side with the PassiveSprings sets.
    ''' </summary>
    Public Sub Calculate_ActiveP_Slope_Wall(ByVal StartLayer As Integer, ByVal Mode As Integer, ByRef Solver As WallSolver, ByRef wwwW As FlowBoundaryHelpers.AnalysisOptions, ByRef LayerAboveSlopeFace As StageListHelpers.StageSettings, ByRef LayerBelowSlopeFace As StageListHelpers.StageSettings, ByRef LayerThroughSoilNail As BoringHelpers.Boring, ByVal Inverted As Boolean, ByRef ActivePressures() As Double, ByRef Search_Outp As Integer, ByRef sa As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef AppVariableArray As SummaryTableBuilder.DesignSection, ByRef SlopeInvert As Boolean, ByRef TxtBxERR As TextBox, ByRef MultiLayered As Boolean, ByRef g1 As WallAnalysis.RetainingWall, ByRef LOGGER As FileUtilities.LogFile, ByRef sw As CountryLookup.ProjectModel)

        ' These values live outside the Do loop, so a repeated pass starts from what the previous
        ' pass left. ActiveT_Prev_S carries the winning wedge distance from one node to the next.
        ' Wwj and WwI receive the left and right water elevations. The two hardbot values hold
        ' level-ground resultants that are later added to Wi.
        Dim ActiveT_Prev_S As Double, Wwj As Double, WwI As Double, Wwj_hardbot As Double, Wwi_hardbot As Double
        ' In most runs the loop body executes once. It repeats only when the check at the end
        ' clears SlopeInvert and calls Continue Do. Because that check runs only while SlopeInvert
        ' is True, there can be at most two passes.
        Do
            Dim Search_lvl As Integer, entrycnt As Integer, i As Integer
            Dim JdistSMAX As Double, JdistSLimitWH1 As Double, JdistSLimitWH2 As Double, DIRECTION As Double, ActiveP_Trial As Double
            Dim j As Double, dwater As Double, env As Double
            ' newtonraphson is not read here. It is only passed through to every Rx_Active call.
            Dim newtonraphson As Integer = BinaryResources.GetInt(1)
            Dim NodeCnt As Integer = Solver.NodeCount()
            ' ActiveP_S holds the largest trial resultant found for each node.
            ' ActiveT_Prev_S_PriorArray records the wedge distance that produced it. Both arrays
            ' are sized from the node count, so the node indices used below must stay inside that
            ' count.
            Dim ActiveP_S(NodeCnt + BinaryResources.GetInt(0) - 1) As Double
            Dim ActiveT_Prev_S_PriorArray(NodeCnt + BinaryResources.GetInt(0) - 1) As Double
            Dim CountOFDEL As Integer = BinaryResources.GetInt(21)
            Dim CA_fc As Double = BinaryResources.GetDouble(234)
            Dim SA_fc As Double = BinaryResources.GetDouble(50)
            ' The resource defaults loaded just above are replaced at once by the wedge settings
            ' MaxDepth and MaxDepthFactor. The resource value for CA_fc comes back only when
            ' MaxDepth equals the GetDouble(8) value.
            CA_fc = LayerAboveSlopeFace.WedgeSettingsData.MaxDepth
            SA_fc = LayerAboveSlopeFace.WedgeSettingsData.MaxDepthFactor
            If CA_fc = BinaryResources.GetDouble(8) Then
                CA_fc = BinaryResources.GetDouble(234)
            End If
            ' Raising SA_fc to at least CA_fc keeps the factor for the far search limit WH2 from
            ' falling below the factor for the near limit WH1.
            SA_fc = Math.Max(SA_fc, CA_fc)
            LOGGER?.WriteMSG(TextDecoder.Decode("", 61709))
            ' Fills Wwj and WwI by reference with the water elevations at the wall x position. Wwj
            ' feeds the left-side vertical stress calls, and WwI feeds the right-side ones.
            LayerAboveSlopeFace.GetLeftRightWaterElev(Wwj, WwI, Solver.RES.x)
            ' Retries enlarge CA_fc and SA_fc for a node, so these copies keep the starting
            ' factors. Each new node restores them unless SlopeInvert is True; in that case the
            ' enlarged factors carry on to the next node.
            Dim CA_fc_temp As Double = CA_fc
            Dim SA_fc_temp As Double = SA_fc

            'RIGHT SIDE
            If Mode = BinaryResources.GetInt(0) Then
                'FIND END INDEX AT ACTIVE WEDGE
                Search_lvl = WallDesign.Find_iAtEL(Solver, LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).Y)
                ' Search_lvl is the node at the elevation of the first right surface point. It is
                ' clamped up to GetInt(1) so it can serve as a loop bound and as an index into
                ' RES.EL.
                Search_lvl = Math.Max(Search_lvl, BinaryResources.GetInt(1))
                'initialize
                For i = BinaryResources.GetInt(1) To Search_lvl
                    ' Nodes at or above the toe level get no wedge search, so their resultant is
                    ' set to the GetDouble(8) value.
                    ActiveP_S(i) = BinaryResources.GetDouble(8)
                Next
                ' Only nodes below Search_lvl are searched. If the toe lies at or below the last
                ' node, ActiveP_S keeps only the reset values from the loop above.
                If Search_lvl < Solver.NodeCount() Then
                    For i = Search_lvl + BinaryResources.GetInt(0) To Solver.NodeCount()
                        'EACH SEARCH BEGINS WITH ORGINAL CA_fc,SA_fc
                        If SlopeInvert = False Then
                            CA_fc = CA_fc_temp : SA_fc = SA_fc_temp
                        End If
' The retry jump lands here. Resetting ActiveP_S(i) and ActiveP_Trial means a search with larger
' factors is not compared against the maximum from the previous, narrower search.
Search:
                        entrycnt = BinaryResources.GetInt(1)
                        ActiveP_S(i) = BinaryResources.GetDouble(8)
                        ActiveP_Trial = BinaryResources.GetDouble(8)
                        ' The step between trial wedge positions is the smaller of a fixed cap and
                        ' a multiple of the depth h = EL(Search_lvl) - EL(i). Shallow nodes
                        ' therefore get fine steps, and deep nodes get steps up to the cap.
                        JdistSMAX = Math.Min(BinaryResources.GetDouble(1), BinaryResources.GetDouble(456) * (Solver.RES.EL(Search_lvl) - Solver.RES.EL(i)))
                        ' The near and far search limits are horizontal distances: h times a
                        ' factor times the tangent of a constant minus the node's e value scaled
                        ' by a constant. For example, with h = 4, a tangent term of 0.5, CA_fc = 1
                        ' and SA_fc = 3, WH1 = 2 and WH2 = 6.
                        JdistSLimitWH1 = (Solver.RES.EL(Search_lvl) - Solver.RES.EL(i)) * CA_fc * Math.Tan(BinaryResources.GetDouble(231) - Solver.PassiveSpringsB(i).e(StartLayer) / BinaryResources.GetDouble(11))
                        JdistSLimitWH2 = (Solver.RES.EL(Search_lvl) - Solver.RES.EL(i)) * SA_fc * Math.Tan(BinaryResources.GetDouble(231) - Solver.PassiveSpringsB(i).e(StartLayer) / BinaryResources.GetDouble(11))
                        ' Past node index GetInt(16), the far limit is stretched to at least a
                        ' multiple of the previous node's winning distance. This keeps a deeper
                        ' node from searching a shorter window than the one that won above it.
                        If i > BinaryResources.GetInt(16) Then
                            JdistSLimitWH2 = Math.Max(JdistSLimitWH2, ActiveT_Prev_S * BinaryResources.GetDouble(52))
                        End If
                        ' In the inverted-slope case, deeper than GetInt(21) nodes below the toe,
                        ' the window is recentred on the previous winner. The near limit is the
                        ' previous distance minus a depth term, but not less than that depth term.
                        ' The far limit is the previous distance plus a depth term.
                        If SlopeInvert = True And i > Search_lvl + BinaryResources.GetInt(21) Then
                            JdistSLimitWH1 = Math.Max(ActiveT_Prev_S - BinaryResources.GetDouble(237) * (Solver.RES.EL(Search_lvl) - Solver.RES.EL(i)), BinaryResources.GetDouble(237) * (Solver.RES.EL(Search_lvl) - Solver.RES.EL(i)))
                            JdistSLimitWH2 = ActiveT_Prev_S + BinaryResources.GetDouble(16) * (Solver.RES.EL(Search_lvl) - Solver.RES.EL(i))
                        End If
                        ' If the depth-based step equals the GetDouble(8) value, a step scaled
                        ' from the wall length g1.L is used instead. A window whose two limits
                        ' coincide at RES.x is then pushed out from the first right surface x.
                        If JdistSMAX = BinaryResources.GetDouble(8) Then
                            JdistSMAX = BinaryResources.GetDouble(237) * g1.L
                            If JdistSLimitWH2 = JdistSLimitWH1 Then
                                If JdistSLimitWH2 = Solver.RES.x Then JdistSLimitWH2 = LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).X + BinaryResources.GetDouble(241)
                                If JdistSLimitWH1 = Solver.RES.x Then JdistSLimitWH2 = LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).X + BinaryResources.GetDouble(69) * g1.L
                            End If
                        End If
                        entrycnt = BinaryResources.GetInt(1)
                        ' Trials run from the far limit back toward the near limit in steps of
                        ' JdistSMAX. DIRECTION is the absolute x of the wedge end: the first right
                        ' surface x plus the trial distance.
                        For DIRECTION = LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).X + JdistSLimitWH2 To LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).X + JdistSLimitWH1 Step -JdistSMAX
                            ' Each trial evaluates one wedge from the surface point to DIRECTION
                            ' at this node's elevation. The remaining arguments, including the
                            ' three resource values, are passed through unchanged.
                            ActiveP_Trial = Rx_Active(StartLayer, Solver, wwwW, Mode, Solver.RES.EL(i), LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).X, DIRECTION, LayerAboveSlopeFace, LayerBelowSlopeFace, LayerThroughSoilNail, BinaryResources.GetDouble(8), BinaryResources.GetDouble(9), BinaryResources.GetDouble(8), newtonraphson, Search_Outp, sa, codeSet, AppVariableArray, MultiLayered, g1, sw)
                            ' On a new maximum, a progress line is shown and logged. The resultant
                            ' is stored, and the winning distance is kept in ActiveT_Prev_S for
                            ' the next node's limits and for the retry test after the loop.
                            If ActiveP_Trial > ActiveP_S(i) Then
                                ' The fragments are placed by resource index and joined in array
                                ' order. The order of the text therefore follows the GetInt
                                ' values, not the order of these statements.
                                ' UnitConversions.ProjectName is reused as the buffer for the
                                ' message.
                                Dim msgParts(BinaryResources.GetInt(20) - 1) As String
                                msgParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62009)
                                msgParts(BinaryResources.GetInt(0)) = CStr(StartLayer)
                                msgParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59745)
                                msgParts(BinaryResources.GetInt(2)) = CStr(Solver.RES.EL(i))
                                msgParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 58970)
                                msgParts(BinaryResources.GetInt(16)) = CStr(Math.Round(DIRECTION, BinaryResources.GetInt(15)))
                                msgParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 62431)
                                msgParts(BinaryResources.GetInt(18)) = CStr(ActiveP_Trial)
                                msgParts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 60272)
                                UnitConversions.ProjectName = String.Concat(msgParts)
                                UnitConversions.Update_TXTbox(TxtBxERR, UnitConversions.ProjectName)
                                LOGGER?.WriteMSG(TextDecoder.Decode("", 62350) & UnitConversions.ProjectName)
                                ActiveP_S(i) = ActiveP_Trial
                                ActiveT_Prev_S = DIRECTION - LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).X
                                ActiveT_Prev_S_PriorArray(i) = ActiveT_Prev_S
                            End If
                            ' With an inverted slope, every trial below the current maximum raises
                            ' entrycnt. The search stops once the count reaches CountOFDEL, which
                            ' cuts the remaining trials short after the resultant starts to fall.
                            If SlopeInvert = True Then
                                If ActiveP_Trial < ActiveP_S(i) Then entrycnt = entrycnt + BinaryResources.GetInt(0)
                                If entrycnt = CountOFDEL Then
                                    Exit For
                                End If
                            End If
                        Next
                        ' In polygon mode, if the winning distance rounds to the far limit, the
                        ' maximum may lie beyond the window. CA_fc and SA_fc are then enlarged and
                        ' the node is searched again through GoTo Search. Once SA_fc reaches the
                        ' GetDouble(60) cap after being enlarged, the loop moves on to the next
                        ' node and keeps the current result.
                        If LayerAboveSlopeFace.WedgeSettingsData.UsePolygon = True Then
                            If Math.Round(ActiveT_Prev_S, BinaryResources.GetInt(17)) = Math.Abs(Math.Round(JdistSLimitWH2, BinaryResources.GetInt(17))) Then
                                CA_fc = CA_fc + BinaryResources.GetDouble(1) : SA_fc = SA_fc + BinaryResources.GetDouble(17)
                                If SA_fc >= BinaryResources.GetDouble(60) Then Continue For
                                ' This builds the same kind of message as the progress line, using
                                ' the winning distance instead of the trial position. A second log
                                ' line then records the enlarged CA_fc and SA_fc before the jump.
                                Dim retryParts(BinaryResources.GetInt(20) - 1) As String
                                retryParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62009)
                                retryParts(BinaryResources.GetInt(0)) = CStr(StartLayer)
                                retryParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59320)
                                retryParts(BinaryResources.GetInt(2)) = CStr(Solver.RES.EL(i))
                                retryParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57941)
                                retryParts(BinaryResources.GetInt(16)) = CStr(Math.Round(ActiveT_Prev_S, BinaryResources.GetInt(15)))
                                retryParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 62431)
                                retryParts(BinaryResources.GetInt(18)) = CStr(ActiveP_Trial)
                                retryParts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 60272)
                                UnitConversions.ProjectName = String.Concat(retryParts)
                                LOGGER?.WriteMSG(TextDecoder.Decode("", 62350) & UnitConversions.ProjectName)
                                UnitConversions.ProjectName = TextDecoder.Decode("", 58452) & CStr(Math.Round(CA_fc, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58610) & CStr(Math.Round(SA_fc, BinaryResources.GetInt(2)))
                                LOGGER?.WriteMSG(TextDecoder.Decode("", 62350) & UnitConversions.ProjectName)
                                GoTo Search
                            End If
                        End If
                        ' The status box is cleared after each right-side node, so it shows
                        ' progress only for the node being searched.
                        If Not TxtBxERR Is Nothing Then
                            TxtBxERR.Text = ""
                        End If
                    Next
                End If
            End If 'RIGHT SIDE

            'LEFT SIDE
            If Mode = -1 Then
                ' On the left side, the toe level comes from the Y of the last left surface point,
                ' not the first. The clamp and the reset above the toe work as on the right side.
                Search_lvl = WallDesign.Find_iAtEL(Solver, LayerAboveSlopeFace.LeftSurface(LayerAboveSlopeFace.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y)
                Search_lvl = Math.Max(Search_lvl, BinaryResources.GetInt(1))
                For i = BinaryResources.GetInt(1) To Search_lvl
                    ActiveP_S(i) = BinaryResources.GetDouble(8)
                Next
                If Search_lvl < Solver.NodeCount() Then
                    For i = Search_lvl + BinaryResources.GetInt(0) To Solver.NodeCount()
                        'EACH SEARCH BEGINS WITH ORGINAL CA_fc,SA_fc
                        If SlopeInvert = False Then
                            CA_fc = CA_fc_temp : SA_fc = SA_fc_temp
                        End If
Search2:
                        ActiveP_S(i) = BinaryResources.GetDouble(8)
                        ActiveP_Trial = BinaryResources.GetDouble(8)
                        JdistSMAX = Math.Min(BinaryResources.GetDouble(1), BinaryResources.GetDouble(456) * (Solver.RES.EL(Search_lvl) - Solver.RES.EL(i)))
                        ' The left limits use the e values of ActiveSpringsB, where the right side
                        ' used PassiveSpringsB. Apart from that, the
                        ' depth-times-factor-times-tangent form is the same.
                        JdistSLimitWH1 = (Solver.RES.EL(Search_lvl) - Solver.RES.EL(i)) * CA_fc * Math.Tan(BinaryResources.GetDouble(231) - Solver.ActiveSpringsB(i).e(StartLayer) / BinaryResources.GetDouble(11))
                        JdistSLimitWH2 = (Solver.RES.EL(Search_lvl) - Solver.RES.EL(i)) * SA_fc * Math.Tan(BinaryResources.GetDouble(231) - Solver.ActiveSpringsB(i).e(StartLayer) / BinaryResources.GetDouble(11))
                        ' Unlike the right side, the far limit on the left is stretched toward the
                        ' previous winner only when SlopeInvert is True.
                        If i > BinaryResources.GetInt(16) Then
                            If SlopeInvert = True Then
                                JdistSLimitWH2 = Math.Max(JdistSLimitWH2, ActiveT_Prev_S * BinaryResources.GetDouble(52))
                            End If
                        End If
                        entrycnt = BinaryResources.GetInt(1)
                        If SlopeInvert = True And i > Search_lvl + BinaryResources.GetInt(21) Then
                            ' The recentred inverted window uses GetDouble(457) for the floor of
                            ' the near limit. The right side uses GetDouble(237) for the same
                            ' floor.
                            JdistSLimitWH1 = Math.Max(ActiveT_Prev_S - BinaryResources.GetDouble(237) * (Solver.RES.EL(Search_lvl) - Solver.RES.EL(i)), BinaryResources.GetDouble(457) * (Solver.RES.EL(Search_lvl) - Solver.RES.EL(i)))
                            JdistSLimitWH2 = ActiveT_Prev_S + BinaryResources.GetDouble(16) * (Solver.RES.EL(Search_lvl) - Solver.RES.EL(i))
                        End If
                        ' The step fallback here scales from Solver.RES.L, not g1.L. The window is
                        ' widened only when both limits equal RES.x.
                        If JdistSMAX = BinaryResources.GetDouble(8) Then JdistSMAX = BinaryResources.GetDouble(237) * Solver.RES.L
                        If JdistSLimitWH2 = JdistSLimitWH1 And JdistSLimitWH2 = Solver.RES.x Then
                            If JdistSLimitWH2 = Solver.RES.x Then JdistSLimitWH2 = Solver.RES.x - BinaryResources.GetDouble(241)
                            If JdistSLimitWH1 = Solver.RES.x Then JdistSLimitWH2 = Solver.RES.x - BinaryResources.GetDouble(69) * Solver.RES.L
                        End If
                        ' This seeds ActiveT_Prev_S before the trials start. If no trial beats the
                        ' reset value, the seed is what the next node and the retry test see.
                        ActiveT_Prev_S = Solver.RES.x - (JdistSLimitWH2 + JdistSLimitWH1) / BinaryResources.GetDouble(11)
                        ' Left-side distances are measured leftward from RES.x. DIRECTION
                        ' therefore climbs from x - WH2 toward x - WH1 in positive steps, and the
                        ' winning distance is RES.x - DIRECTION.
                        For DIRECTION = Solver.RES.x - JdistSLimitWH2 To Solver.RES.x - JdistSLimitWH1 Step JdistSMAX
                            ActiveP_Trial = Rx_Active(StartLayer, Solver, wwwW, Mode, Solver.RES.EL(i), Solver.RES.x, DIRECTION, LayerAboveSlopeFace, LayerBelowSlopeFace, LayerThroughSoilNail, BinaryResources.GetDouble(8), BinaryResources.GetDouble(9), BinaryResources.GetDouble(8), newtonraphson, Search_Outp, sa, codeSet, AppVariableArray, MultiLayered, g1, sw)
                            If ActiveP_Trial > ActiveP_S(i) Then
                                Dim msgParts(BinaryResources.GetInt(20) - 1) As String
                                msgParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62009)
                                msgParts(BinaryResources.GetInt(0)) = CStr(StartLayer)
                                msgParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59320)
                                msgParts(BinaryResources.GetInt(2)) = CStr(Solver.RES.EL(i))
                                msgParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 58970)
                                msgParts(BinaryResources.GetInt(16)) = CStr(Math.Round(DIRECTION, BinaryResources.GetInt(15)))
                                msgParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 62431)
                                msgParts(BinaryResources.GetInt(18)) = CStr(ActiveP_Trial)
                                msgParts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 60272)
                                UnitConversions.ProjectName = String.Concat(msgParts)
                                UnitConversions.Update_TXTbox(TxtBxERR, UnitConversions.ProjectName)
                                LOGGER?.WriteMSG(TextDecoder.Decode("", 62350) & UnitConversions.ProjectName)
                                ActiveP_S(i) = ActiveP_Trial
                                ActiveT_Prev_S = Solver.RES.x - DIRECTION
                                ActiveT_Prev_S_PriorArray(i) = ActiveT_Prev_S
                            End If
                            If SlopeInvert = True Then
                                If ActiveP_Trial < ActiveP_S(i) Then entrycnt = entrycnt + BinaryResources.GetInt(0)
                                If entrycnt = CountOFDEL Then
                                    Exit For
                                End If
                            End If
                            ' On the left side, the status box is cleared after every trial rather
                            ' than after every node.
                            If Not TxtBxERR Is Nothing Then
                                TxtBxERR.Text = ""
                            End If
                        Next
                        If LayerAboveSlopeFace.WedgeSettingsData.UsePolygon = True Then
                            ' A left-side retry also requires a resultant above the GetDouble(8)
                            ' value. Here the cap is checked before the factors grow, so a node
                            ' already at the cap is not searched again.
                            If Math.Round(ActiveT_Prev_S, BinaryResources.GetInt(17)) = Math.Abs(Math.Round(JdistSLimitWH2, BinaryResources.GetInt(17))) And ActiveP_S(i) > BinaryResources.GetDouble(8) Then
                                If SA_fc >= BinaryResources.GetDouble(60) Then Continue For
                                CA_fc = CA_fc + BinaryResources.GetDouble(1) : SA_fc = SA_fc + BinaryResources.GetDouble(17)
                                Dim retryParts(BinaryResources.GetInt(20) - 1) As String
                                retryParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62009)
                                retryParts(BinaryResources.GetInt(0)) = CStr(StartLayer)
                                retryParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59320)
                                retryParts(BinaryResources.GetInt(2)) = CStr(Solver.RES.EL(i))
                                retryParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57941)
                                retryParts(BinaryResources.GetInt(16)) = CStr(Math.Round(ActiveT_Prev_S, BinaryResources.GetInt(15)))
                                retryParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 62431)
                                retryParts(BinaryResources.GetInt(18)) = CStr(ActiveP_Trial)
                                retryParts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 60272)
                                UnitConversions.ProjectName = String.Concat(retryParts)
                                LOGGER?.WriteMSG(TextDecoder.Decode("", 62350) & UnitConversions.ProjectName)
                                UnitConversions.ProjectName = TextDecoder.Decode("", 58452) & CStr(Math.Round(CA_fc, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58610) & CStr(Math.Round(SA_fc, BinaryResources.GetInt(2)))
                                LOGGER?.WriteMSG(TextDecoder.Decode("", 62350) & UnitConversions.ProjectName)
                                GoTo Search2
                            End If
                        End If
                    Next
                End If
            End If 'LEFT SIDE
            ' For a non-inverted run, a message is shown and logged when the node count exceeds
            ' GetInt(54) and StartLayer is at least GetInt(2).
            If SlopeInvert = False Then
                If Solver.NodeCount() > BinaryResources.GetInt(54) And StartLayer >= BinaryResources.GetInt(2) Then
                    UnitConversions.ProjectName = TextDecoder.Decode("", 57674)
                    UnitConversions.Update_TXTbox(TxtBxERR, UnitConversions.ProjectName)
                    LOGGER?.WriteMSG(TextDecoder.Decode("", 62350) & UnitConversions.ProjectName)
                End If
            End If
            ' This is a single top-down pass, so a node raised here is what the next node is
            ' compared against. The first and last nodes are not changed.
            For i = BinaryResources.GetInt(0) To Solver.NodeCount() - BinaryResources.GetInt(0)
                If ActiveP_S(i) < ActiveP_S(i - BinaryResources.GetInt(0)) Then
                    'node with a value lower than the node above is set to the average of its neighbours
                    ActiveP_S(i) = (ActiveP_S(i - BinaryResources.GetInt(0)) + ActiveP_S(i + BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
                End If
            Next

            ' Drive_Ka is called with the same layer and side before the coefficient arrays below
            ' are built from the spring sets.
            Drive_Ka(StartLayer, Solver, Mode)
            ' This second set of per-node arrays holds the level-ground comparison. Wi is the
            ' running resultant. ActiveP and ActiveP_Prev are the pressures from the A and B
            ' spring sets. The Wedge arrays are copies that the zero-pressure pass below may
            ' overwrite.
            Dim Wi(Solver.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
            Dim ActiveP(Solver.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
            Dim ActiveP_Prev(Solver.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
            Dim ActiveP_Wedge(Solver.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
            Dim ActiveP_Prev_Wedge(Solver.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
            Dim Soil2Cutoff As New StageListHelpers.StageSettings
            Dim ActiveT_slope_PriorArray(Solver.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
            Dim ActiveT_Prev_PriorArray(Solver.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
            Dim VerticalStress(Solver.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
            ' Mode -1 and any Mode up to GetInt(1) take the left branch; other values take the
            ' right branch.
            If Mode <= BinaryResources.GetInt(1) Then
                j = LayerAboveSlopeFace.LeftSurface(LayerAboveSlopeFace.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
                ' If the wall top lies below the left toe level, the level-ground resultant
                ' between those elevations is computed once. It is later added to Wi from node
                ' bc(StartLayer) down.
                If LayerAboveSlopeFace.WallTopActive < j Then
                    Wwj_hardbot = ActiveP_LevelGround(StartLayer, LayerAboveSlopeFace.LeftSurface(LayerAboveSlopeFace.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X, j, LayerAboveSlopeFace.WallTopActive, BinaryResources.GetDouble(1), AppVariableArray, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), g1, WwI, LayerThroughSoilNail, sa, codeSet, MultiLayered, LayerAboveSlopeFace, sw)
                End If

                ' Soil2Cutoff copies the end points of each side's surface but puts both points of
                ' a side at one elevation: the last left Y on the left and the first right Y on
                ' the right. Vertical stress is then taken against that level profile.
                Soil2Cutoff.LeftSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {}
                Soil2Cutoff.LeftSurface(BinaryResources.GetInt(1)).X = LayerAboveSlopeFace.LeftSurface(BinaryResources.GetInt(1)).X : Soil2Cutoff.LeftSurface(BinaryResources.GetInt(1)).Y = LayerAboveSlopeFace.LeftSurface(LayerAboveSlopeFace.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
                Soil2Cutoff.LeftSurface(BinaryResources.GetInt(0)).X = LayerAboveSlopeFace.LeftSurface(LayerAboveSlopeFace.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X : Soil2Cutoff.LeftSurface(BinaryResources.GetInt(0)).Y = LayerAboveSlopeFace.LeftSurface(LayerAboveSlopeFace.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
                Soil2Cutoff.RightSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {} : Soil2Cutoff.RightSurface(BinaryResources.GetInt(1)).X = LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).X : Soil2Cutoff.RightSurface(BinaryResources.GetInt(1)).Y = LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).Y
                Soil2Cutoff.RightSurface(BinaryResources.GetInt(0)).X = LayerAboveSlopeFace.RightSurface(LayerAboveSlopeFace.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X : Soil2Cutoff.RightSurface(BinaryResources.GetInt(0)).Y = LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).Y
                ' With these water modes, vertical stress uses the solver's WaterPressureO. In
                ' that case the pressure arrays and their Wedge copies are identical.
                If LayerAboveSlopeFace.WaterData.Mode <= BinaryResources.GetInt(0) Or LayerAboveSlopeFace.WaterData.Mode = BinaryResources.GetInt(2) Then
                    For i = BinaryResources.GetInt(1) To Solver.NodeCount()
                        ' Each pressure is vertical stress times a coefficient built from the sine
                        ' of the spring's e value, reduced by a cohesion term in c times the
                        ' square root of that coefficient, and floored at the GetDouble(8) value.
                        ' For example, with c = 0, a coefficient K and vertical stress 50, the
                        ' pressure is 50K.
                        ActiveT_slope_PriorArray(i) = (BinaryResources.GetDouble(9) - Math.Sin(Solver.ActiveSpringsA(i).e(StartLayer))) / (BinaryResources.GetDouble(9) + Math.Sin(Solver.ActiveSpringsA(i).e(StartLayer)))
                        VerticalStress(i) = SurfaceCalculations.SVE(sw.Slabs, StartLayer, Solver.RES.x, Solver.RES.EL(i), Wwj, Solver.WaterPressureO(i, StartLayer), Soil2Cutoff, LayerThroughSoilNail, g1, True, Search_Outp, sa, AppVariableArray, True, MultiLayered, codeSet, True, sw)
                        ActiveP(i) = Math.Max(VerticalStress(i) * ActiveT_slope_PriorArray(i) - BinaryResources.GetDouble(11) * Solver.ActiveSpringsA(i).c(StartLayer) * Math.Sqrt(ActiveT_slope_PriorArray(i)), BinaryResources.GetDouble(8))
                        ActiveT_Prev_PriorArray(i) = (BinaryResources.GetDouble(9) - Math.Sin(Solver.ActiveSpringsB(i).e(StartLayer))) / (BinaryResources.GetDouble(9) + Math.Sin(Solver.ActiveSpringsB(i).e(StartLayer)))
                        ActiveP_Prev(i) = Math.Max(VerticalStress(i) * ActiveT_Prev_PriorArray(i) - BinaryResources.GetDouble(11) * Solver.ActiveSpringsB(i).c(StartLayer) * Math.Sqrt(ActiveT_Prev_PriorArray(i)), BinaryResources.GetDouble(8))
                        ActiveP_Wedge(i) = ActiveP(i)
                        ActiveP_Prev_Wedge(i) = ActiveP_Prev(i)
                    Next
                Else
                    ' For the other water modes, pore pressure is the depth below Wwj times the
                    ' unit weight taken from Water(GetInt(1)).Height and ProjectInfo.v. This feeds
                    ' ActiveP and ActiveP_Prev, and so Wi.
                    Dim GammaW As Double = AppVariableArray.Water(BinaryResources.GetInt(1)).Height * AppVariableArray.ProjectInfo.v
                    Dim y_dist As Double
                    For i = BinaryResources.GetInt(1) To Solver.NodeCount()
                        ActiveT_slope_PriorArray(i) = (BinaryResources.GetDouble(9) - Math.Sin(Solver.ActiveSpringsA(i).e(StartLayer))) / (BinaryResources.GetDouble(9) + Math.Sin(Solver.ActiveSpringsA(i).e(StartLayer)))
                        y_dist = Math.Max(Wwj - Solver.RES.EL(i), BinaryResources.GetDouble(8)) * GammaW
                        VerticalStress(i) = SurfaceCalculations.SVE(sw.Slabs, StartLayer, Solver.RES.x, Solver.RES.EL(i), Wwj, y_dist, Soil2Cutoff, LayerThroughSoilNail, g1, True, Search_Outp, sa, AppVariableArray, True, MultiLayered, codeSet, True, sw)
                        ActiveP(i) = Math.Max(VerticalStress(i) * ActiveT_slope_PriorArray(i) - BinaryResources.GetDouble(11) * Solver.ActiveSpringsA(i).c(StartLayer) * Math.Sqrt(ActiveT_slope_PriorArray(i)), BinaryResources.GetDouble(8))
                        ActiveT_Prev_PriorArray(i) = (BinaryResources.GetDouble(9) - Math.Sin(Solver.ActiveSpringsB(i).e(StartLayer))) / (BinaryResources.GetDouble(9) + Math.Sin(Solver.ActiveSpringsB(i).e(StartLayer)))
                        ActiveP_Prev(i) = Math.Max(VerticalStress(i) * ActiveT_Prev_PriorArray(i) - BinaryResources.GetDouble(11) * Solver.ActiveSpringsB(i).c(StartLayer) * Math.Sqrt(ActiveT_Prev_PriorArray(i)), BinaryResources.GetDouble(8))

                        ' The vertical stress is computed a second time with the solver's
                        ' WaterPressureO. That result fills only the Wedge arrays, so in this mode
                        ' the Wedge pressures differ from those behind Wi.
                        ActiveT_slope_PriorArray(i) = (BinaryResources.GetDouble(9) - Math.Sin(Solver.ActiveSpringsA(i).e(StartLayer))) / (BinaryResources.GetDouble(9) + Math.Sin(Solver.ActiveSpringsA(i).e(StartLayer)))
                        VerticalStress(i) = SurfaceCalculations.SVE(sw.Slabs, StartLayer, Solver.RES.x, Solver.RES.EL(i), Wwj, Solver.WaterPressureO(i, StartLayer), Soil2Cutoff, LayerThroughSoilNail, g1, True, Search_Outp, sa, AppVariableArray, True, MultiLayered, codeSet, True, sw)
                        ActiveP_Wedge(i) = Math.Max(VerticalStress(i) * ActiveT_slope_PriorArray(i) - BinaryResources.GetDouble(11) * Solver.ActiveSpringsA(i).c(StartLayer) * Math.Sqrt(ActiveT_slope_PriorArray(i)), BinaryResources.GetDouble(8))
                        ActiveT_Prev_PriorArray(i) = (BinaryResources.GetDouble(9) - Math.Sin(Solver.ActiveSpringsB(i).e(StartLayer))) / (BinaryResources.GetDouble(9) + Math.Sin(Solver.ActiveSpringsB(i).e(StartLayer)))
                        ActiveP_Prev_Wedge(i) = Math.Max(VerticalStress(i) * ActiveT_Prev_PriorArray(i) - BinaryResources.GetDouble(11) * Solver.ActiveSpringsB(i).c(StartLayer) * Math.Sqrt(ActiveT_Prev_PriorArray(i)), BinaryResources.GetDouble(8))
                    Next
                End If

                ' Wi accumulates the area of the pressure diagram between consecutive nodes: the
                ' elevation spacing times the sum of the B pressure of the node above and the A
                ' pressure of this node, divided by GetDouble(11). Wi(i) is therefore the
                ' resultant from the top node down to node i.
                Wi(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                For i = BinaryResources.GetInt(0) To Solver.NodeCount()
                    dwater = (Solver.RES.EL(i - BinaryResources.GetInt(0)) - Solver.RES.EL(i)) * (ActiveP_Prev(i - BinaryResources.GetInt(0)) + ActiveP(i)) / BinaryResources.GetDouble(11)
                    Wi(i) = Wi(i - BinaryResources.GetInt(0)) + dwater
                Next
                ' The hardbot resultant is added only when it exceeds the GetDouble(8) value, and
                ' only from bc(StartLayer) down. bc is clamped to GetInt(1).
                If Wwj_hardbot > BinaryResources.GetDouble(8) Then
                    For i = Math.Max(Solver.RES.bc(StartLayer), BinaryResources.GetInt(1)) To Solver.NodeCount()
                        Wi(i) += Wwj_hardbot
                    Next
                End If
            Else
                'find maximum toe
                j = LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).Y
                ' After this loop, j holds the highest Y among all right surface points.
                For i = BinaryResources.GetInt(0) To LayerAboveSlopeFace.RightSurface.GetUpperBound(BinaryResources.GetInt(1))
                    j = Math.Max(j, LayerAboveSlopeFace.RightSurface(i).Y)
                Next i
                ' The right side compares the wall top with the first right surface point and uses
                ' the right water elevation WwI.
                If LayerAboveSlopeFace.WallTopActive < LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).Y Then
                    Wwi_hardbot = ActiveP_LevelGround(StartLayer, LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).X, LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).Y, LayerAboveSlopeFace.WallTopActive, BinaryResources.GetDouble(1), AppVariableArray, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), g1, WwI, LayerThroughSoilNail, sa, codeSet, MultiLayered, LayerAboveSlopeFace, sw)
                End If
                Soil2Cutoff.LeftSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {}
                Soil2Cutoff.LeftSurface(BinaryResources.GetInt(1)).X = LayerAboveSlopeFace.LeftSurface(BinaryResources.GetInt(1)).X : Soil2Cutoff.LeftSurface(BinaryResources.GetInt(1)).Y = LayerAboveSlopeFace.LeftSurface(LayerAboveSlopeFace.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
                Soil2Cutoff.LeftSurface(BinaryResources.GetInt(0)).X = LayerAboveSlopeFace.LeftSurface(LayerAboveSlopeFace.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X : Soil2Cutoff.LeftSurface(BinaryResources.GetInt(0)).Y = LayerAboveSlopeFace.LeftSurface(LayerAboveSlopeFace.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
                Soil2Cutoff.RightSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {} : Soil2Cutoff.RightSurface(BinaryResources.GetInt(1)).X = LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).X : Soil2Cutoff.RightSurface(BinaryResources.GetInt(1)).Y = LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).Y
                Soil2Cutoff.RightSurface(BinaryResources.GetInt(0)).X = LayerAboveSlopeFace.RightSurface(LayerAboveSlopeFace.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X : Soil2Cutoff.RightSurface(BinaryResources.GetInt(0)).Y = LayerAboveSlopeFace.RightSurface(BinaryResources.GetInt(1)).Y
                If LayerAboveSlopeFace.WaterData.Mode <= BinaryResources.GetInt(0) Or LayerAboveSlopeFace.WaterData.Mode = BinaryResources.GetInt(2) Then
                    For i = BinaryResources.GetInt(1) To Solver.NodeCount()
                        ActiveT_slope_PriorArray(i) = (BinaryResources.GetDouble(9) - Math.Sin(Solver.PassiveSpringsA(i).e(StartLayer))) / (BinaryResources.GetDouble(9) + Math.Sin(Solver.PassiveSpringsA(i).e(StartLayer)))
                        ' Right-side vertical stress is taken at the far face of the wall, g1.X
                        ' plus WallWidth. It uses WaterPressureP and the PassiveSprings sets,
                        ' mirroring the left branch.
                        VerticalStress(i) = SurfaceCalculations.SVE(sw.Slabs, StartLayer, g1.X + g1.WallWidth(), Solver.RES.EL(i), WwI, Solver.WaterPressureP(i, StartLayer), Soil2Cutoff, LayerThroughSoilNail, g1, True, Search_Outp, sa, AppVariableArray, True, MultiLayered, codeSet, True, sw)
                        ActiveP(i) = Math.Max(VerticalStress(i) * ActiveT_slope_PriorArray(i) - BinaryResources.GetDouble(11) * Solver.PassiveSpringsA(i).c(StartLayer) * Math.Sqrt(ActiveT_slope_PriorArray(i)), BinaryResources.GetDouble(8))
                        ActiveT_Prev_PriorArray(i) = (BinaryResources.GetDouble(9) - Math.Sin(Solver.PassiveSpringsB(i).e(StartLayer))) / (BinaryResources.GetDouble(9) + Math.Sin(Solver.PassiveSpringsB(i).e(StartLayer)))
                        ActiveP_Prev(i) = Math.Max(VerticalStress(i) * ActiveT_Prev_PriorArray(i) - BinaryResources.GetDouble(11) * Solver.PassiveSpringsB(i).c(StartLayer) * Math.Sqrt(ActiveT_Prev_PriorArray(i)), BinaryResources.GetDouble(8))
                        ActiveP_Wedge(i) = ActiveP(i)
                        ActiveP_Prev_Wedge(i) = ActiveP_Prev(i)
                    Next
                Else
                    Dim GammaW As Double = AppVariableArray.Water(BinaryResources.GetInt(1)).Height * AppVariableArray.ProjectInfo.v
                    Dim y_dist As Double
                    For i = BinaryResources.GetInt(1) To Solver.NodeCount()
                        ActiveT_slope_PriorArray(i) = (BinaryResources.GetDouble(9) - Math.Sin(Solver.PassiveSpringsA(i).e(StartLayer))) / (BinaryResources.GetDouble(9) + Math.Sin(Solver.PassiveSpringsA(i).e(StartLayer)))
                        y_dist = Math.Max(WwI - Solver.RES.EL(i), BinaryResources.GetDouble(8)) * GammaW
                        VerticalStress(i) = SurfaceCalculations.SVE(sw.Slabs, StartLayer, g1.X + g1.WallWidth(), Solver.RES.EL(i), WwI, y_dist, Soil2Cutoff, LayerThroughSoilNail, g1, True, Search_Outp, sa, AppVariableArray, True, MultiLayered, codeSet, True, sw)
                        ActiveP(i) = Math.Max(VerticalStress(i) * ActiveT_slope_PriorArray(i) - BinaryResources.GetDouble(11) * Solver.PassiveSpringsA(i).c(StartLayer) * Math.Sqrt(ActiveT_slope_PriorArray(i)), BinaryResources.GetDouble(8))
                        ActiveT_Prev_PriorArray(i) = (BinaryResources.GetDouble(9) - Math.Sin(Solver.PassiveSpringsB(i).e(StartLayer))) / (BinaryResources.GetDouble(9) + Math.Sin(Solver.PassiveSpringsB(i).e(StartLayer)))
                        ActiveP_Prev(i) = Math.Max(VerticalStress(i) * ActiveT_Prev_PriorArray(i) - BinaryResources.GetDouble(11) * Solver.PassiveSpringsB(i).c(StartLayer) * Math.Sqrt(ActiveT_Prev_PriorArray(i)), BinaryResources.GetDouble(8))

                        ' As on the left, this repeat with the solver's WaterPressureP fills only
                        ' the Wedge arrays. Wi keeps the pressures based on the unit-weight pore
                        ' pressure.
                        ActiveT_slope_PriorArray(i) = (BinaryResources.GetDouble(9) - Math.Sin(Solver.PassiveSpringsA(i).e(StartLayer))) / (BinaryResources.GetDouble(9) + Math.Sin(Solver.PassiveSpringsA(i).e(StartLayer)))
                        VerticalStress(i) = SurfaceCalculations.SVE(sw.Slabs, StartLayer, g1.X + g1.WallWidth(), Solver.RES.EL(i), WwI, Solver.WaterPressureP(i, StartLayer), Soil2Cutoff, LayerThroughSoilNail, g1, True, Search_Outp, sa, AppVariableArray, True, MultiLayered, codeSet, True, sw)
                        ActiveP_Wedge(i) = Math.Max(VerticalStress(i) * ActiveT_slope_PriorArray(i) - BinaryResources.GetDouble(11) * Solver.PassiveSpringsA(i).c(StartLayer) * Math.Sqrt(ActiveT_slope_PriorArray(i)), BinaryResources.GetDouble(8))
                        ActiveT_Prev_PriorArray(i) = (BinaryResources.GetDouble(9) - Math.Sin(Solver.PassiveSpringsB(i).e(StartLayer))) / (BinaryResources.GetDouble(9) + Math.Sin(Solver.PassiveSpringsB(i).e(StartLayer)))
                        ActiveP_Prev_Wedge(i) = Math.Max(VerticalStress(i) * ActiveT_Prev_PriorArray(i) - BinaryResources.GetDouble(11) * Solver.PassiveSpringsB(i).c(StartLayer) * Math.Sqrt(ActiveT_Prev_PriorArray(i)), BinaryResources.GetDouble(8))
                    Next
                End If

                Wi(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                For i = BinaryResources.GetInt(0) To Solver.NodeCount()
                    dwater = (Solver.RES.EL(i - BinaryResources.GetInt(0)) - Solver.RES.EL(i)) * (ActiveP_Prev(i - BinaryResources.GetInt(0)) + ActiveP(i)) / BinaryResources.GetDouble(11)
                    Wi(i) = Wi(i - BinaryResources.GetInt(0)) + dwater
                Next
                If Wwi_hardbot > BinaryResources.GetDouble(8) Then
                    For i = Math.Max(Solver.RES.bc(StartLayer), BinaryResources.GetInt(1)) To Solver.NodeCount()
                        Wi(i) += Wwi_hardbot
                    Next
                End If

            End If

            ' This pass handles nodes where the level-ground wedge pressures are at the
            ' GetDouble(8) value but the search found a resultant. It sets a wedge pressure so the
            ' diagram over that interval carries the increase in search resultant, YWP.
            Dim IndexOfWPactive As New List(Of Integer), WPactive As New List(Of Double)
            Dim YWP As Double, Y2_Env As Double, VS_Equiv As Double, jIndex As Integer
            For i = BinaryResources.GetInt(0) To Solver.NodeCount()
                If ActiveP_Wedge(i) = BinaryResources.GetDouble(8) And ActiveP_Prev_Wedge(i - BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8) And ActiveP_S(i) > BinaryResources.GetDouble(8) Then
                    YWP = Math.Max(ActiveP_S(i) - ActiveP_S(i - BinaryResources.GetInt(0)), BinaryResources.GetDouble(8))
                    Y2_Env = Solver.RES.EL(i - BinaryResources.GetInt(0)) - Solver.RES.EL(i)
                    ' The A-side pressure is chosen so that this node's pressure plus the node
                    ' above's B pressure, times the spacing and divided by GetDouble(11), equals
                    ' YWP. It is floored at the GetDouble(8) value.
                    ActiveP_Wedge(i) = Math.Max(YWP * BinaryResources.GetDouble(11) / Y2_Env - ActiveP_Prev_Wedge(i - BinaryResources.GetInt(0)), BinaryResources.GetDouble(8))

                    If Mode <= BinaryResources.GetInt(1) Then
                        If Solver.ActiveSpringsA(i).SoilIndex(StartLayer) = Solver.ActiveSpringsB(i).SoilIndex(StartLayer) Then
                            ActiveP_Prev_Wedge(i) = ActiveP_Wedge(i)
                        Else
                            ' When the A and B springs belong to different soils, the B pressure
                            ' is derived from the A pressure. The code backs out an equivalent
                            ' vertical stress from the A pressure and reapplies it with B's
                            ' coefficient and cohesion. For example, with c = 0, an A coefficient
                            ' of 0.5, a B coefficient of 0.25 and an A pressure of 20, the
                            ' vertical stress is 40 and the B pressure is 10.
                            VS_Equiv = (ActiveP_Wedge(i) + BinaryResources.GetDouble(11) * Solver.ActiveSpringsA(i).c(StartLayer) * Math.Sqrt(ActiveT_slope_PriorArray(i))) / ActiveT_slope_PriorArray(i)
                            ActiveP_Prev_Wedge(i) = Math.Max(ActiveT_Prev_PriorArray(i) * VS_Equiv - BinaryResources.GetDouble(11) * Solver.ActiveSpringsB(i).c(StartLayer) * Math.Sqrt(ActiveT_Prev_PriorArray(i)), BinaryResources.GetDouble(8))
                        End If
                    Else
                        If Solver.PassiveSpringsA(i).SoilIndex(StartLayer) = Solver.PassiveSpringsB(i).SoilIndex(StartLayer) Then
                            ActiveP_Prev_Wedge(i) = ActiveP_Wedge(i)
                        Else
                            VS_Equiv = (ActiveP_Wedge(i) + BinaryResources.GetDouble(11) * Solver.PassiveSpringsA(i).c(StartLayer) * Math.Sqrt(ActiveT_slope_PriorArray(i))) / ActiveT_slope_PriorArray(i)
                            ActiveP_Prev_Wedge(i) = Math.Max(ActiveT_Prev_PriorArray(i) * VS_Equiv - BinaryResources.GetDouble(11) * Solver.PassiveSpringsB(i).c(StartLayer) * Math.Sqrt(ActiveT_Prev_PriorArray(i)), BinaryResources.GetDouble(8))
                        End If
                    End If
                    ' The node and its resultant increase are recorded so that Wi can be
                    ' overwritten at these nodes afterwards.
                    WPactive.Add(YWP)
                    IndexOfWPactive.Add(i)
                End If
            Next
            ' Setting Wi to ActiveP_S at the recorded nodes makes the later ratio ActiveP_S / Wi
            ' equal one there, so those nodes keep the wedge pressure just computed. The list is
            ' read from index GetInt(1), and only when its count exceeds GetInt(1).
            If WPactive.Count > BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To IndexOfWPactive.Count - BinaryResources.GetInt(0)
                    jIndex = IndexOfWPactive(i)
                    Wi(jIndex) = ActiveP_S(jIndex)
                Next
            End If

            ' LimitWaterPressure is the multiplier for the AtRestV or ResultsRa limit used in the
            ' threshold tests in the WedgeSettingsData.m branch.
            Dim LimitWaterPressure As Double = BinaryResources.GetDouble(43)
            ' There are three ways to apply the result. With m False and optimisation on,
            ' pressures are scaled by a ratio. With m False and optimisation off,
            ' ActiveWedgePressureDeltaForceAdjust is used. With m True, the elevation-based
            ' reshaping below is used.
            If LayerAboveSlopeFace.WedgeSettingsData.m = False Then
                'PERFORM ACTIVE TOE SURCHARGE ADJUST
                If LayerAboveSlopeFace.WedgeSettingsData.UseWedgeOptimization = True Then
                    ' Each spring n becomes the wedge pressure times env = ActiveP_S / Wi. For
                    ' example, with ActiveP_S = 30 and Wi = 20, env = 1.5, so a wedge pressure of
                    ' 12 gives n = 18. On the left, n is set to the GetDouble(8) value where Wi is
                    ' not positive; on the right, n is left unchanged there.
                    If Mode = -1 Then
                        For i = BinaryResources.GetInt(1) To Solver.NodeCount()
                            If Wi(i) > BinaryResources.GetDouble(8) Then
                                env = ActiveP_S(i) / Wi(i)
                                Solver.ActiveSpringsA(i).n(StartLayer) = ActiveP_Wedge(i) * env
                                Solver.ActiveSpringsB(i).n(StartLayer) = ActiveP_Prev_Wedge(i) * env
                            Else
                                Solver.ActiveSpringsA(i).n(StartLayer) = BinaryResources.GetDouble(8)
                                Solver.ActiveSpringsB(i).n(StartLayer) = BinaryResources.GetDouble(8)
                            End If
                        Next
                    Else
                        For i = BinaryResources.GetInt(1) To Solver.NodeCount()
                            If Wi(i) > BinaryResources.GetDouble(8) Then
                                env = ActiveP_S(i) / Wi(i)
                                Solver.PassiveSpringsA(i).n(StartLayer) = ActiveP_Wedge(i) * env
                                Solver.PassiveSpringsB(i).n(StartLayer) = ActiveP_Prev_Wedge(i) * env
                            End If
                        Next
                    End If
                Else
                    'PERFORM TOE SURCHARGE ADJUST FOR PRESSURE DIFFERENCE APPROACH
                    ActiveWedgePressureDeltaForceAdjust(StartLayer, Solver, Mode, ActiveP_Wedge, ActiveP_Prev_Wedge, ActiveT_slope_PriorArray, ActiveT_Prev_PriorArray, VerticalStress, ActiveP_S)
                End If
            Else
                'PERFORM TOE SURCHARGE ADJUST WITH STOP ON MAXIMUM SHEAR TO SURFACE(JSOIL ANALYSIS)
                If Mode = -1 Then
                    'JSOIL
                    Dim TestSurfaceElevLeft As Double = LayerAboveSlopeFace.GetSurfaceELleft()
                    'GET MAXIMUM LEFT ACTIVEP USING THE SHEAR TO SURCHARGE TO ADJUST THE ACTIVE PRESSURE
                    Dim FNodeyactiveSOILindex As Integer = WallDesign.Find_iAtEL(Solver.RES.EL, TestSurfaceElevLeft)
                    FNodeyactiveSOILindex = Math.Max(FNodeyactiveSOILindex, BinaryResources.GetInt(1))
                    ' The surface node is compared with the index that ArrayFind1stPositiveIndex
                    ' returns for ActiveP_S. The reshaping below runs only when that index lies
                    ' more than GetInt(2) nodes beyond the surface index.
                    Dim FNodeySurchargePactiveIndex As Integer = GeometryHelpers.ArrayFind1stPositiveIndex(ActiveP_S)
                    Dim YWP_Max As Double
                    Dim TestTruncationIndex As Integer
                    Dim l As Integer = BinaryResources.GetInt(0)
                    ' If putting the whole resultant into one interval would need a pressure above
                    ' AtRestV times LimitWaterPressure, the resultant is spread as a triangle
                    ' instead. The triangle starts at TestTruncationIndex, derived from the two
                    ' indices, and ends at the positive node. Either way, the per-interval pass
                    ' then continues below that node.
                    If FNodeySurchargePactiveIndex > FNodeyactiveSOILindex + BinaryResources.GetInt(2) Then
                        TestTruncationIndex = CInt(BinaryResources.GetDouble(17) * (FNodeySurchargePactiveIndex + FNodeyactiveSOILindex))
                        YWP_Max = BinaryResources.GetDouble(11) * ActiveP_S(FNodeySurchargePactiveIndex) / (Solver.RES.EL(FNodeySurchargePactiveIndex - BinaryResources.GetInt(0)) - Solver.RES.EL(FNodeySurchargePactiveIndex))
                        If YWP_Max > Solver.AtRestV(FNodeySurchargePactiveIndex, StartLayer) * LimitWaterPressure Then
                            YWP_Max = ActiveP_S(FNodeySurchargePactiveIndex) / (Solver.RES.EL(TestTruncationIndex) - Solver.RES.EL(FNodeySurchargePactiveIndex - BinaryResources.GetInt(0)))
                            For i = TestTruncationIndex To FNodeySurchargePactiveIndex
                                ' The pressure grows linearly with depth below the truncation
                                ' elevation. It equals the GetDouble(8) value at the truncation
                                ' node itself and YWP_Max at the positive node, so a node halfway
                                ' down in elevation gets half of YWP_Max.
                                Solver.ActiveSpringsA(i).n(StartLayer) = YWP_Max * (Solver.RES.EL(TestTruncationIndex) - Solver.RES.EL(i)) / (Solver.RES.EL(TestTruncationIndex) - Solver.RES.EL(FNodeySurchargePactiveIndex))
                                ' After each A-spring change, AdjustJsoilSpringActivePressureFromI
                                ' is given the changed A spring, its B partner and both
                                ' coefficients.
                                AdjustJsoilSpringActivePressureFromI(Solver.ActiveSpringsA(i), StartLayer, Solver.ActiveSpringsB(i), ActiveT_slope_PriorArray(i), ActiveT_Prev_PriorArray(i))
                            Next
                        End If
                        l = FNodeySurchargePactiveIndex + BinaryResources.GetInt(0)
                    End If
                    For i = l To Solver.NodeCount()
                        ' For each later node, the A pressure is whatever makes the interval carry
                        ' the increase in ActiveP_S, less the B pressure already set on the node
                        ' above. Nodes whose elevations round equal are skipped, which avoids
                        ' dividing by a zero spacing. Results that are not positive are also
                        ' skipped.
                        YWP_Max = BinaryResources.GetDouble(11) * (ActiveP_S(i) - ActiveP_S(i - BinaryResources.GetInt(0))) / (Solver.RES.EL(i - BinaryResources.GetInt(0)) - Solver.RES.EL(i)) - Solver.ActiveSpringsB(i - BinaryResources.GetInt(0)).n(StartLayer)
                        If Math.Round(Solver.RES.EL(i - BinaryResources.GetInt(0)), BinaryResources.GetInt(16)) <> Math.Round(Solver.RES.EL(i), BinaryResources.GetInt(16)) AndAlso YWP_Max > BinaryResources.GetDouble(8) Then
                            Solver.ActiveSpringsA(i).n(StartLayer) = YWP_Max
                            AdjustJsoilSpringActivePressureFromI(Solver.ActiveSpringsA(i), StartLayer, Solver.ActiveSpringsB(i), ActiveT_slope_PriorArray(i), ActiveT_Prev_PriorArray(i))
                        End If
                    Next
                    'READJUST ActiveP UP
                    Dim Index_jLayer_upSlope As Integer = FNodeyactiveSOILindex
                    Dim FnodeyHorDistLoadIndexLast As Integer = Solver.NodeCount()
                    For i = Math.Max(FNodeyactiveSOILindex, BinaryResources.GetInt(1)) To Solver.NodeCount()
                        If Solver.ActiveSpringsA(i).SoilIndex(StartLayer) <> Solver.ActiveSpringsB(Index_jLayer_upSlope).SoilIndex(StartLayer) Or i = FnodeyHorDistLoadIndexLast Then
                            Solver.Smooth_SPLI_l(StartLayer, Index_jLayer_upSlope, i, True, BinaryResources.GetDouble(85))
                            Index_jLayer_upSlope = i
                        End If
                    Next
                Else
                    'JSOIL
                    Dim TestSurfaceElevRight As Double = LayerAboveSlopeFace.GetSurfaceELright()
                    'GET MAXIMUM RIGHT ACTIVEP USING THE SHEAR TO SURCHARGE TO ADJUST THE ACTIVE PRESSURE
                    Dim FNodeyactiveSOILindexRight As Integer = WallDesign.Find_iAtEL(Solver.RES.EL, TestSurfaceElevRight)
                    FNodeyactiveSOILindexRight = Math.Max(FNodeyactiveSOILindexRight, BinaryResources.GetInt(1))
                    Dim FNodeySurchargePactiveIndexRight As Integer = GeometryHelpers.ArrayFind1stPositiveIndex(ActiveP_S)
                    Dim MaxRotationOne As Double
                    Dim TestTruncationIndexRight As Integer
                    Dim l As Integer = BinaryResources.GetInt(0)
                    ' The right side mirrors the left, with two differences. The triangle starts
                    ' at the surface node itself, and the limit is Solver.ResultsRa times
                    ' LimitWaterPressure rather than AtRestV.
                    If FNodeySurchargePactiveIndexRight > FNodeyactiveSOILindexRight + BinaryResources.GetInt(2) Then
                        TestTruncationIndexRight = FNodeyactiveSOILindexRight
                        MaxRotationOne = BinaryResources.GetDouble(11) * ActiveP_S(FNodeySurchargePactiveIndexRight) / (Solver.RES.EL(FNodeySurchargePactiveIndexRight - BinaryResources.GetInt(0)) - Solver.RES.EL(FNodeySurchargePactiveIndexRight))
                        If MaxRotationOne > Solver.ResultsRa(FNodeySurchargePactiveIndexRight, StartLayer) * LimitWaterPressure Then
                            'GET MAXIMUM ROTATIONTHEN APPLY SOIL TRIANGLE OF ACTIVEP ONLY
                            MaxRotationOne = ActiveP_S(FNodeySurchargePactiveIndexRight) / (Solver.RES.EL(TestTruncationIndexRight) - Solver.RES.EL(FNodeySurchargePactiveIndexRight - BinaryResources.GetInt(0)))
                            For i = TestTruncationIndexRight To FNodeySurchargePactiveIndexRight
                                Solver.PassiveSpringsA(i).n(StartLayer) = MaxRotationOne * (Solver.RES.EL(TestTruncationIndexRight) - Solver.RES.EL(i)) / (Solver.RES.EL(TestTruncationIndexRight) - Solver.RES.EL(FNodeySurchargePactiveIndexRight))
                                AdjustJsoilSpringActivePressureFromI(Solver.PassiveSpringsA(i), StartLayer, Solver.PassiveSpringsB(i), ActiveT_slope_PriorArray(i), ActiveT_Prev_PriorArray(i))
                            Next
                        End If
                        l = FNodeySurchargePactiveIndexRight + BinaryResources.GetInt(0)
                    End If
                    For i = l To Solver.NodeCount()
                        ' As on the left, the interval pressure is derived from the increase in
                        ' ActiveP_S minus the B pressure of the node above. Here the positive test
                        ' is checked before the elevation test.
                        MaxRotationOne = BinaryResources.GetDouble(11) * (ActiveP_S(i) - ActiveP_S(i - BinaryResources.GetInt(0))) / (Solver.RES.EL(i - BinaryResources.GetInt(0)) - Solver.RES.EL(i)) - Solver.PassiveSpringsB(i - BinaryResources.GetInt(0)).n(StartLayer)
                        If MaxRotationOne > BinaryResources.GetDouble(8) AndAlso Math.Round(Solver.RES.EL(i - BinaryResources.GetInt(0)), BinaryResources.GetInt(16)) <> Math.Round(Solver.RES.EL(i), BinaryResources.GetInt(16)) Then
                            Solver.PassiveSpringsA(i).n(StartLayer) = MaxRotationOne
                            AdjustJsoilSpringActivePressureFromI(Solver.PassiveSpringsA(i), StartLayer, Solver.PassiveSpringsB(i), ActiveT_slope_PriorArray(i), ActiveT_Prev_PriorArray(i))
                        End If
                    Next
                    'After clipping smooth line
                    Dim FIndexRightSideLast As Integer = FNodeyactiveSOILindexRight
                    Dim jNODEP1 As Integer = Solver.NodeCount()
                    ' Segments by soil index are smoothed with Smooth_SPRI_R on the right side,
                    ' closing at each soil change and at the last node.
                    For i = Math.Max(FNodeyactiveSOILindexRight, BinaryResources.GetInt(1)) To Solver.NodeCount()
                        If Solver.PassiveSpringsA(i).SoilIndex(StartLayer) <> Solver.PassiveSpringsB(FIndexRightSideLast).SoilIndex(StartLayer) Or i = jNODEP1 Then
                            Solver.Smooth_SPRI_R(StartLayer, FIndexRightSideLast, i, True, BinaryResources.GetDouble(85))
                            FIndexRightSideLast = i
                        End If
                    Next
                End If
            End If
            ' For an inverted slope, the final resultant from the search is compared with
            ' GetDouble(2) times the final Wi. If it is lower, a warning built from the configured
            ' texts is shown (unless SuppressMessages is set) and logged. SlopeInvert is then
            ' cleared, which the caller also sees because it is passed ByRef, and the whole
            ' calculation is rerun as non-inverted.
            If SlopeInvert = True Then
                If ActiveP_S(ActiveP_S.GetUpperBound(BinaryResources.GetInt(1))) < BinaryResources.GetDouble(2) * Wi(Wi.GetUpperBound(BinaryResources.GetInt(1))) Then
                    Dim f_as As Integer = BinaryResources.GetInt(905)
                    Dim stri As String = String.Concat(ReportModule.SelectConfigTextByIndex(f_as), TextDecoder.Decode("", 60272))
                    Dim g_as As Integer = BinaryResources.GetInt(906)
                    stri = String.Concat(stri, ReportModule.SelectConfigTextByIndex(g_as))
                    If WallDesign.SuppressMessages = False Then
                        Dim h_as As Integer = BinaryResources.GetInt(907)
                        MsgBox(stri, CType(BinaryResources.GetInt(1), MsgBoxStyle), ReportModule.SelectConfigTextByIndex(h_as))
                    End If
                    LOGGER?.WriteMSG(TextDecoder.Decode("", 62350) & stri)
                    SlopeInvert = False
                    Continue Do
                End If
            End If
            ' When no rerun is needed, the loop ends and the spring values written above stand as
            ' the result.
            Exit Do
        Loop
    End Sub
End Module
