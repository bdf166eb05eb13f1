Partial Module SoilSpringSetup
    ''' <summary>
    ''' Solves one construction stage j of a wall attached to index iwp as a chain of simple spans
    ''' between support nodes. It collects the active supports attached to wall iwp, merges supports
    ''' that land on the same node, sorts them by node index, and drops any that lie below the
    ''' virtual base found from the net pressures. Line loads, pressures and fixed-end moments feed
    ''' a moment-distribution pass. Each support's reaction then comes from span statics (load sum,
    ''' and moment divided by span length) and is placed on its support object. Shear, moment, slope
    ''' and deflection are integrated along the wall and realigned between supports, and for a free
    ''' base the moments are pulled toward redistribution targets. The stage safety factors are
    ''' recomputed, results for stage j are written into _DB_Model, and reactions are finally shared
    ''' among supports that sit at a common node.
    ''' </summary>
    Public Sub FEM_Solution_Fixed_SimpleSpanToZeroNetShear(ByVal j As Integer, ByRef _DB_Model As WallSolver, ByRef wp_i As StageSettings, ByRef _SIDS As List(Of SoilReinforcement.Support), ByRef _Options As FlowBoundaryHelpers.AnalysisOptions, ByRef _cpt As BoringHelpers.Boring, ByVal k As Integer, ByVal n As Integer, ByRef IgnoreLevel As Integer, ByVal iwp As Integer, ByRef GlobalOptions As SummaryTableBuilder.DesignSection, ByRef _SoilDataCollection As SoilCodeSet, ByRef _SC_Index As Integer, ByRef UseLowerBoundKAForFS As Boolean, ByRef FS_Toe As Double, ByRef SoilFormulaWater As String, ByRef SoilFormulaMatrix As String, ByRef UseVibroPoints As Boolean, ByRef an As FractionBuilder, ByRef FS_Base_Target As Double, ByVal iApply As Double, ByRef _SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef _Wall_DB As RetainingWall, ByRef _Project As ProjectModel)
        Dim iEnd As Integer
        Dim iNodes() As Integer
        Dim iSupp() As Integer
        Dim F_Sum As Double
        Dim SupAtNode(,) As Double
        Dim UseUndrained As Boolean
        Dim BaseResist As Double
        Dim Mcopy() As Double
        Dim nSup As Integer = -1
        Dim i, i2, i3, nUnique, cnt, tmpNode, tmpSup, iBase As Integer
        Dim DebugText As String = ""
        Dim UseNetWater As Boolean
        Dim UniqueNodes() As Integer
        Dim nDup() As Integer
        Dim maxDup As Integer
        Dim ElTop As Double
        Dim iShift, iNd As Integer
        Dim Vi(), Vj(), PresL(), PresR(), QLoad(), Vnode(), Mom(), Slope(), Defl(), Defl2() As Double
        Dim FixedBase As Boolean
        Dim WaveF, FloodF, WaveFMin, FloodFRes As Double
        Dim iIgnore As Integer
        Dim SpanL(), DFTop(), DFBot(), MTop(), MBot(), ElSup(), BalTop(), BalBot(), COTop(), COBot(), ReacA(), ReacB(), ReacC(), ReacD(), Reac() As Double
        Dim tmp, InclFactor, Mtmp1, Mtmp2 As Double
        Dim MaxM(), MTarget() As Double
        Dim iM As Integer

        ' Decided once from the stage settings and the selected soil case, and reused by both the
        ' pressure build-up and the toe safety-factor checks, so both see the same water
        ' treatment.
        UseNetWater = StageArrayUtils.UseNetWaterMethod(wp_i, _SoilDataCollection.Cases(_SC_Index))
        ' All four factors start from the same resource value, so any check that is disabled or
        ' skipped keeps this default.
        wp_i.FS_Passive = BinaryResources.GetDouble(86)
        wp_i.FS_Rotation = BinaryResources.GetDouble(86)
        wp_i.FS_Base = BinaryResources.GetDouble(86)
        wp_i.FS_Min = BinaryResources.GetDouble(86)

        ' Keeps a support only if its angle falls outside the resource-defined angle range, it is
        ' active in stage j, and it is attached to wall iwp at its start or its end; iNodes and
        ' iSupp grow in step, pairing each wall node with its support index.
        For i = BinaryResources.GetInt(1) To _SIDS.Count - BinaryResources.GetInt(0)
            If Not (_SIDS(i).Angle >= BinaryResources.GetDouble(324) And _SIDS(i).Angle <= BinaryResources.GetDouble(88)) AndAlso _SIDS(i).IsActive(j) AndAlso (_SIDS(i).WallIndex = iwp Or _SIDS(i).WallIndexEnd = iwp) Then
                nSup = nSup + BinaryResources.GetInt(0)
                ReDim Preserve iNodes(nSup)
                ReDim Preserve iSupp(nSup)
                iNodes(nSup) = WallDesign.Find_iAtEL(_DB_Model, _SIDS(i).Elevation)
                F_Sum = _DB_Model.RES.EL(iNodes(nSup))
                iSupp(nSup) = i
                DebugText = DebugText & i & TextDecoder.Decode("", 60862) & iNodes(nSup) & TextDecoder.Decode("", 59949)
            End If
        Next

        ' Recorded before duplicates are merged, so it counts every support that matched,
        ' including several sharing one node.
        wp_i.SupportCount = nSup + BinaryResources.GetInt(0)
        ReDim UniqueNodes(nSup)
        For i = BinaryResources.GetInt(1) To nSup
            UniqueNodes(i) = iNodes(i)
        Next

        ' Removes repeated node indices. On the first match the later entry is deleted by shifting
        ' the tail left and shrinking the array, then the scan restarts from the top; for example
        ' {4, 9, 4, 12} becomes {4, 9, 12}. The loop exits only after a full pass finds no pair.
        Do
            nUnique = UniqueNodes.GetUpperBound(BinaryResources.GetInt(1))
            For i = BinaryResources.GetInt(1) To nUnique - BinaryResources.GetInt(0)
                For i2 = i + BinaryResources.GetInt(0) To nUnique
                    If UniqueNodes(i) = UniqueNodes(i2) Then
                        For i3 = i2 To nUnique - BinaryResources.GetInt(0)
                            UniqueNodes(i3) = UniqueNodes(i3 + BinaryResources.GetInt(0))
                        Next
                        ReDim Preserve UniqueNodes(nUnique - BinaryResources.GetInt(0))
                        Continue Do
                    End If
                Next
            Next
            Exit Do
        Loop

        nUnique = UniqueNodes.GetUpperBound(BinaryResources.GetInt(1))
        ' Each entry starts at -1 and is raised once per support found at that node, so the
        ' self-match cancels the start value and nDup ends up as the number of extra supports at
        ' that node.
        ReDim nDup(nUnique)
        For i = BinaryResources.GetInt(1) To nUnique
            nDup(i) = -1
        Next

        ' Runs only when some node carries more than one support. SupAtNode lists every support
        ' index at each unique node, and iNodes/iSupp are then rebuilt with one entry per node,
        ' using the node's first support as its representative.
        If nUnique < nSup Then
            For i = BinaryResources.GetInt(1) To nUnique
                For i2 = BinaryResources.GetInt(1) To nSup
                    If UniqueNodes(i) = iNodes(i2) Then
                        nDup(i) += BinaryResources.GetInt(0)
                    End If
                Next
            Next
            maxDup = BinaryResources.GetInt(1)
            For i = BinaryResources.GetInt(1) To nUnique
                If nDup(i) > maxDup Then
                    maxDup = nDup(i)
                End If
            Next
            ReDim SupAtNode(nUnique, maxDup)
            For i = BinaryResources.GetInt(1) To nUnique
                cnt = BinaryResources.GetInt(1)
                For i2 = BinaryResources.GetInt(1) To nSup
                    If UniqueNodes(i) = iNodes(i2) Then
                        SupAtNode(i, cnt) = iSupp(i2)
                        cnt = cnt + BinaryResources.GetInt(0)
                    End If
                Next
            Next
            ReDim iNodes(nUnique)
            ReDim iSupp(nUnique)
            For i = BinaryResources.GetInt(1) To nUnique
                iNodes(i) = UniqueNodes(i)
                iSupp(i) = CInt(SupAtNode(i, BinaryResources.GetInt(1)))
            Next
            nSup = nUnique
        End If

        ' Exchange sort by node index, so the span loops below walk the wall in node order; iSupp
        ' is swapped along with iNodes, so each support keeps its node. For example, nodes {12, 4,
        ' 9} become {4, 9, 12}.
        For i2 = BinaryResources.GetInt(1) To nSup
            For i3 = i2 To nSup
                If iNodes(i2) > iNodes(i3) Then
                    tmpNode = iNodes(i2)
                    tmpSup = iSupp(i2)
                    iNodes(i2) = iNodes(i3)
                    iSupp(i2) = iSupp(i3)
                    iNodes(i3) = tmpNode
                    iSupp(i3) = tmpSup
                End If
            Next
        Next

        i2 = wp_i.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
        ' The top for loading is the lower of the last left-surface point and the first
        ' right-surface point, and it is lowered further to ELpass when the wall uses that level.
        ElTop = Math.Min(wp_i.LeftSurface(i2).Y, wp_i.RightSurface(BinaryResources.GetInt(1)).Y)
        If _Wall_DB.UseElPass Then
            ElTop = Math.Min(ElTop, _Wall_DB.ELpass)
        End If

        iShift = BinaryResources.GetInt(1)
        iNd = _DB_Model.NodeCount()
        ReDim Vi(iNd)
        ReDim Vj(iNd)
        ReDim PresL(iNd)
        ReDim PresR(iNd)
        ReDim QLoad(iNd)
        ReDim Vnode(iNd)
        ReDim Mom(iNd)
        ReDim Slope(iNd)
        ReDim Defl(iNd)
        ReDim Defl2(iNd)
        FixedBase = False

        ' Line loads are written into QLoad per node and then copied into row j of the model's
        ' ShearLoadQl, so the stored loads match the ones used in this solution.
        Place_LineLoadQ(j, QLoad, _DB_Model, wp_i, _Options, _cpt, ElTop, k, iwp, GlobalOptions, _SoilDataCollection, _SC_Index, UseLowerBoundKAForFS, FS_Toe, SoilFormulaWater, SoilFormulaMatrix)
        GeometryHelpers.Array_TransferSingleRowToDoubleArray(QLoad, _DB_Model.ShearLoadQl, j)

        ' UseUndrained is only ever switched on here, when the stage's UndrainedAnalysis code
        ' equals a specific resource value; otherwise it keeps its default False.
        If wp_i.UndrainedAnalysis = BinaryResources.GetInt(2) Then
            UseUndrained = True
        End If

        ' WaveFMin ends as the smaller of the unfavourable wave factor and a resource value.
        ' FloodFRes is seeded here but then replaced by the resisting flood factor.
        WaveFMin = BinaryResources.GetDouble(9)
        FloodFRes = BinaryResources.GetDouble(9)
        WaveF = _SoilDataCollection.Cases(_SC_Index).ReturnWaveFactorUnfavorable(wp_i.WaterData.UseInitialHead, wp_i.FloodSettings.IsCoastal())
        FloodF = _SoilDataCollection.Cases(_SC_Index).ReturnFloodWallFactor(wp_i.FloodSettings.IsCoastal(), wp_i.WaterData.UseBoundaryCondition)
        WaveFMin = Math.Min(WaveF, WaveFMin)
        FloodFRes = _SoilDataCollection.Cases(_SC_Index).ReturnFloodWallFactorResisting(wp_i.FloodSettings.IsCoastal(), wp_i.WaterData.UseBoundaryCondition)

        iIgnore = ReturnIgnorePointForFHWAwater(wp_i, _DB_Model, j)
        ' Fills the left and right pressure arrays per node, using the case water factors. iIgnore
        ' marks the point from which water is handled by the FHWA rule.
        Place_TotalPres(j, _DB_Model, PresL, PresR, ElTop, k, _SoilDataCollection.Cases(_SC_Index).F_WaterDR, _SoilDataCollection.Cases(_SC_Index).F_WaterRES, UseNetWater, UseUndrained, WaveF, WaveFMin, FloodF, FloodFRes, iIgnore)
        Pass_WL_ToWall(_DB_Model, j, PresL, PresR)

        For i = BinaryResources.GetInt(1) To _DB_Model.NodeCount()
            ' Pressures are rounded to a fixed number of decimals so that floating-point residue
            ' does not shift the virtual base search or the span load sums below.
            PresL(i) = Math.Round(PresL(i), BinaryResources.GetInt(15))
            PresR(i) = Math.Round(PresR(i), BinaryResources.GetInt(15))
        Next

        ' Returns the node index of the virtual base; the branches below depend on FixedBase as it
        ' stands after this call.
        iBase = Find_VirtualBaseBelowExcavation(_DB_Model, j, k, iNd, PresL, PresR, an, UseVibroPoints, FixedBase, GlobalOptions.ProjectInfo)

        ' Supports are already sorted by node, so the first one below the base cuts the list
        ' there; it and every later support are dropped.
        For i = BinaryResources.GetInt(1) To nSup
            If iNodes(i) > iBase Then
                nSup = i - BinaryResources.GetInt(0)
                ReDim Preserve iNodes(nSup)
                ReDim Preserve iSupp(nSup)
                Exit For
            End If
        Next

        ' iEnd is the index of the last span end. With a free base and the last support exactly at
        ' iBase (and iBase above the last node), iShift becomes the counting step so that later
        ' free-base loops stop one span short. With a free base and the last support above iBase,
        ' the base node is appended as an extra end with support index -1, so iEnd exceeds nSup,
        ' which still counts real supports. A fixed base always uses the last real support as the
        ' end.
        If nSup >= BinaryResources.GetInt(1) Then
            If iNodes(nSup) = iBase Then
                If Not FixedBase Then
                    If iBase < _DB_Model.NodeCount() Then
                        iEnd = nSup
                        iShift = BinaryResources.GetInt(0)
                    End If
                Else
                    iEnd = nSup
                End If
            ElseIf iNodes(nSup) < iBase And FixedBase = False Then
                iEnd = nSup + BinaryResources.GetInt(0)
                ReDim Preserve iNodes(nSup + BinaryResources.GetInt(0))
                ReDim Preserve iSupp(nSup + BinaryResources.GetInt(0))
                iNodes(nSup + BinaryResources.GetInt(0)) = iBase
                iSupp(nSup + BinaryResources.GetInt(0)) = -1
            End If
            If FixedBase Then
                iEnd = nSup
            End If

            ReDim SpanL(nSup)
            ReDim DFTop(iEnd)
            ReDim DFBot(iEnd)
            ReDim MTop(iEnd)
            ReDim MBot(iEnd)
            ReDim ElSup(iEnd)
            ReDim BalTop(iEnd)
            ReDim BalBot(iEnd)
            ReDim COTop(iEnd)
            ReDim COBot(iEnd)
            ReDim ReacA(iEnd)
            ReDim ReacB(iEnd)
            ReDim ReacC(iEnd)
            ReDim ReacD(iEnd)
            ReDim Reac(iEnd)

            ' Spans are taken as the previous support elevation minus the current one, so SpanL
            ' follows node order. For example, supports at elevations 10 and 7 give a span of 3.
            For i = BinaryResources.GetInt(1) To iEnd
                ElSup(i) = _DB_Model.RES.EL(iNodes(i))
            Next
            For i = BinaryResources.GetInt(0) To iEnd
                SpanL(i - BinaryResources.GetInt(0)) = ElSup(i - BinaryResources.GetInt(0)) - ElSup(i)
            Next

            InclFactor = BinaryResources.GetDouble(9)
            ' On an inclined wall, every vertical span is converted to a length along the wall by
            ' InclFactor. The same factor also scales every pressure-segment load in the reaction
            ' sums below.
            If _Wall_DB.WallIsInclined Then
                InclFactor = BinaryResources.GetDouble(9) / ReturnWallInclinedCosSine(_Wall_DB)
                For i = BinaryResources.GetInt(0) To iEnd
                    SpanL(i - BinaryResources.GetInt(0)) *= InclFactor
                Next
            End If

            ' Distribution factors: the first support gets a different bottom factor than the
            ' interior ones. A fixed base swaps the top and bottom factors at the last support,
            ' while a free base gives the end the same factors as the interior.
            DFTop(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            DFBot(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(9)
            For i = BinaryResources.GetInt(0) To nSup
                DFTop(i) = BinaryResources.GetDouble(8)
                DFBot(i) = BinaryResources.GetDouble(8)
            Next
            If FixedBase Then
                DFTop(nSup) = BinaryResources.GetDouble(9)
                DFBot(nSup) = BinaryResources.GetDouble(8)
            Else
                DFTop(iEnd) = BinaryResources.GetDouble(8)
                DFBot(iEnd) = BinaryResources.GetDouble(8)
            End If

            Try
                ' Fixed-end moment at the top of the first span, from the loads between the top
                ' node and the first support. If this fails, the baseline value is used instead.
                MTop(BinaryResources.GetInt(1)) = Mtop_about_i(iNodes(BinaryResources.GetInt(1)), BinaryResources.GetInt(1), _DB_Model, QLoad, PresL, PresR, BinaryResources.GetDouble(8), k, _Wall_DB)
            Catch ex As Exception
                MTop(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            End Try

            ' Fixed-end moments at the lower side of each support. Only the
            ' CalculateMomentIntegralOne result is kept, because it overwrites the normal-moment
            ' value. If indexing the next node fails, the loop is redone with its upper bound
            ' reduced by the counting step.
            If Not FixedBase Then
                Try
                    For i = BinaryResources.GetInt(1) To nSup - iShift
                        tmp = _DB_Model.RES.EL(iNodes(i))
                        MBot(i) = CalculateNormalMomentIntegralOne(j, PresL, PresR, QLoad, iNodes(i), iNodes(i + BinaryResources.GetInt(0)), _DB_Model)
                        Mtmp1 = CalculateMomentIntegralOne(j, PresL, PresR, QLoad, iNodes(i), iNodes(i + BinaryResources.GetInt(0)), _DB_Model, _Wall_DB)
                        MBot(i) = Mtmp1
                    Next
                Catch ex As Exception
                    For i = BinaryResources.GetInt(1) To nSup - BinaryResources.GetInt(0)
                        MBot(i) = CalculateNormalMomentIntegralOne(j, PresL, PresR, QLoad, iNodes(i), iNodes(i + BinaryResources.GetInt(0)), _DB_Model)
                        Mtmp1 = CalculateMomentIntegralOne(j, PresL, PresR, QLoad, iNodes(i), iNodes(i + BinaryResources.GetInt(0)), _DB_Model, _Wall_DB)
                        MBot(i) = Mtmp1
                    Next
                End Try
            Else
                For i = BinaryResources.GetInt(1) To nSup - BinaryResources.GetInt(0)
                    MBot(i) = CalculateNormalMomentIntegralOne(j, PresL, PresR, QLoad, iNodes(i), iNodes(i + BinaryResources.GetInt(0)), _DB_Model)
                    Mtmp1 = CalculateMomentIntegralOne(j, PresL, PresR, QLoad, iNodes(i), iNodes(i + BinaryResources.GetInt(0)), _DB_Model, _Wall_DB)
                    MBot(i) = Mtmp1
                Next
            End If

            If Not FixedBase Then
                ' A free base is treated as a pin, so its end moment is set to the baseline. A
                ' fixed base takes the moment of everything below the last support, from
                ' Mbot_about_i down to the last node.
                MBot(iEnd) = BinaryResources.GetDouble(8)
            Else
                Try
                    MBot(iEnd) = Mbot_about_i(iNodes(iEnd), _DB_Model.NodeCount(), _DB_Model, QLoad, PresL, PresR, BinaryResources.GetDouble(8), k, _Wall_DB)
                    Mtmp1 = Mbot_about_i(iNodes(iEnd), _DB_Model.NodeCount(), _DB_Model, QLoad, PresL, PresR, BinaryResources.GetDouble(8), k, _Wall_DB)
                Catch ex As Exception
                End Try
            End If

            ' Upper-end fixed moments for each span come from CalculateMomentIntegralTwo. The
            ' span-loop entry at the GetInt(0) index is then reset, while the entry set from
            ' Mtop_about_i keeps its value.
            For i = BinaryResources.GetInt(0) To iEnd
                MTop(i) = CalculateNormalMomentIntegralTwo(j, PresL, PresR, QLoad, iNodes(i - BinaryResources.GetInt(0)), iNodes(i), _DB_Model)
                Mtmp2 = CalculateMomentIntegralTwo(j, PresL, PresR, QLoad, iNodes(i - BinaryResources.GetInt(0)), iNodes(i), _DB_Model)
                MTop(i) = Mtmp2
            Next
            MTop(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8)

            ' First balancing step: the unbalanced moment at each support (top plus bottom) is
            ' split by the negative distribution factors and added back to both sides.
            For i = BinaryResources.GetInt(1) To iEnd
                tmp = MTop(i) + MBot(i)
                BalTop(i) = -DFTop(i) * tmp
                BalBot(i) = -DFBot(i) * tmp
                MTop(i) = MTop(i) + BalTop(i)
                MBot(i) = MBot(i) + BalBot(i)
            Next

            If Not FixedBase Then
                ' Moment-distribution passes. Half of each balancing moment, using the divisor
                ' shared with the trapezoid sums, is carried to the far end of its span, and the
                ' carried moments are then rebalanced at each joint. The number of passes is fixed
                ' by a resource value, with no convergence test.
                For i2 = BinaryResources.GetInt(0) To BinaryResources.GetInt(44)
                    For i = BinaryResources.GetInt(1) To nSup - iShift
                        COTop(i + BinaryResources.GetInt(0)) = BalBot(i) / BinaryResources.GetDouble(11)
                        COBot(i) = BalTop(i + BinaryResources.GetInt(0)) / BinaryResources.GetDouble(11)
                        MTop(i + BinaryResources.GetInt(0)) = MTop(i + BinaryResources.GetInt(0)) + COTop(i + BinaryResources.GetInt(0))
                        MBot(i) = MBot(i) + COBot(i)
                    Next
                    For i = BinaryResources.GetInt(1) To iEnd
                        tmp = COTop(i) + COBot(i)
                        BalTop(i) = -DFTop(i) * tmp
                        BalBot(i) = -DFBot(i) * tmp
                        MTop(i) = MTop(i) + BalTop(i)
                        MBot(i) = MBot(i) + BalBot(i)
                    Next
                Next
            End If

            If FixedBase Then
                ' Same carry-over and balancing as the free-base case, but bounded by nSup,
                ' because a fixed base adds no extra span end.
                For i2 = BinaryResources.GetInt(0) To BinaryResources.GetInt(54)
                    For i = BinaryResources.GetInt(1) To nSup - BinaryResources.GetInt(0)
                        COTop(i + BinaryResources.GetInt(0)) = BalBot(i) / BinaryResources.GetDouble(11)
                        COBot(i) = BalTop(i + BinaryResources.GetInt(0)) / BinaryResources.GetDouble(11)
                        MTop(i + BinaryResources.GetInt(0)) = MTop(i + BinaryResources.GetInt(0)) + COTop(i + BinaryResources.GetInt(0))
                        MBot(i) = MBot(i) + COBot(i)
                    Next
                    For i = BinaryResources.GetInt(1) To nSup
                        tmp = COTop(i) + COBot(i)
                        BalTop(i) = -DFTop(i) * tmp
                        BalBot(i) = -DFBot(i) * tmp
                        MTop(i) = MTop(i) + BalTop(i)
                        MBot(i) = MBot(i) + BalBot(i)
                    Next
                Next
            End If

            Try
                ' Load above the first support: each node segment adds the average of the
                ' adjoining pressures times its inclined length, plus the node's line load. The
                ' line load at the support node itself is added after the loop.
                For i = BinaryResources.GetInt(1) To iNodes(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
                    ReacA(BinaryResources.GetInt(1)) = ReacA(BinaryResources.GetInt(1)) + (PresR(i) + PresL(i + BinaryResources.GetInt(0))) * InclFactor * (_DB_Model.RES.EL(i) - _DB_Model.RES.EL(i + BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11) + QLoad(i)
                Next
                ReacA(BinaryResources.GetInt(1)) = ReacA(BinaryResources.GetInt(1)) + QLoad(iNodes(BinaryResources.GetInt(1)))
            Catch ex As Exception
                ReacA(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            End Try

            If FixedBase Then
                Try
                    ' Fixed base only: the load from the last support down to the last node is
                    ' accumulated into ReacB for the last support.
                    For i = iNodes(nSup) To _DB_Model.NodeCount() - BinaryResources.GetInt(0)
                        ReacB(nSup) = ReacB(nSup) + (PresR(i) + PresL(i + BinaryResources.GetInt(0))) * InclFactor * (_DB_Model.RES.EL(i) - _DB_Model.RES.EL(i + BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11) + QLoad(i)
                    Next
                    ReacB(BinaryResources.GetInt(1)) = ReacB(BinaryResources.GetInt(1)) + QLoad(iNodes(nSup))
                Catch ex As Exception
                End Try
            End If

            ' Simple-span statics for each span. F_Sum is the total span load. The upper support
            ' takes the moment about the lower node divided by the span, and the lower support
            ' takes the rest. For example, a load of 10 with a moment of 12 over a span of 3 gives
            ' 4 above and 6 below. After the loop, F_Sum and tmp hold the values of the last span.
            For iNd = BinaryResources.GetInt(0) To iEnd
                tmp = BinaryResources.GetDouble(8)
                F_Sum = BinaryResources.GetDouble(8)
                For i = iNodes(iNd - BinaryResources.GetInt(0)) To iNodes(iNd) - BinaryResources.GetInt(0)
                    F_Sum = F_Sum + (PresR(i) + PresL(i + BinaryResources.GetInt(0))) * InclFactor * (_DB_Model.RES.EL(i) - _DB_Model.RES.EL(i + BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11) + QLoad(i)
                Next
                tmp = Mtop_about_i(iNodes(iNd), iNodes(iNd - BinaryResources.GetInt(0)), _DB_Model, QLoad, PresL, PresR, BinaryResources.GetDouble(8), k, _Wall_DB)
                ReacB(iNd - BinaryResources.GetInt(0)) = tmp / SpanL(iNd - BinaryResources.GetInt(0))
                ReacA(iNd) = F_Sum - ReacB(iNd - BinaryResources.GetInt(0))
            Next

            ' Continuity corrections come from the end moments: their sum over the span, divided
            ' by the span length, is added with opposite signs to the two supports of that span.
            ' If the final index runs past the arrays, the loop is retried one span shorter.
            If Not FixedBase Then
                For i = BinaryResources.GetInt(0) To iEnd
                    MTop(i) = BinaryResources.GetDouble(8)
                    MBot(i) = BinaryResources.GetDouble(8)
                Next
                Try
                    For i = BinaryResources.GetInt(1) To nSup
                        tmp = MBot(i) + MTop(i + BinaryResources.GetInt(0))
                        ReacD(i) = -tmp / SpanL(i)
                        ReacC(i + BinaryResources.GetInt(0)) = tmp / SpanL(i)
                    Next
                Catch ex As Exception
                    For i = BinaryResources.GetInt(1) To nSup - BinaryResources.GetInt(0)
                        tmp = MBot(i) + MTop(i + BinaryResources.GetInt(0))
                        ReacD(i) = -tmp / SpanL(i)
                        ReacC(i + BinaryResources.GetInt(0)) = tmp / SpanL(i)
                    Next
                End Try
            Else
                For i = BinaryResources.GetInt(0) To nSup - BinaryResources.GetInt(0)
                    MTop(i) = BinaryResources.GetDouble(8)
                    MBot(i) = BinaryResources.GetDouble(8)
                Next
                For i = BinaryResources.GetInt(1) To nSup - BinaryResources.GetInt(0)
                    tmp = MBot(i) + MTop(i + BinaryResources.GetInt(0))
                    ReacD(i) = -tmp / SpanL(i)
                    ReacC(i + BinaryResources.GetInt(0)) = tmp / SpanL(i)
                Next
            End If

            ' Each support's reaction is the sum of its span shares; the first support is then
            ' recomputed without ReacC, because no span above it contributes one.
            For i = BinaryResources.GetInt(1) To iEnd
                Reac(i) = ReacA(i) + ReacB(i) + ReacD(i) + ReacC(i)
            Next
            i = BinaryResources.GetInt(1)
            Reac(i) = ReacA(i) + ReacB(i) + ReacD(i)

            For i = BinaryResources.GetInt(1) To iEnd
                ' Reactions go in as negative point forces at their nodes, so Place_Shear steps
                ' the shear down at each support.
                Vnode(iNodes(i)) = -Reac(i)
            Next

            ' Called before the reactions are placed, so supports that share a node get their
            ' adjusted values.
            RedistributeSharedReactions(iSupp, _SIDS, Reac)

            For i = BinaryResources.GetInt(1) To nSup
                Place_SupportReaction(j, _SIDS(iSupp(i)), _DB_Model.Spacing, Reac(i), k, iwp, UseVibroPoints, an, iApply, _Wall_DB, GlobalOptions.ProjectInfo)
            Next

            Place_Shear(j, _DB_Model, Vi, Vj, PresL, PresR, QLoad, Vnode, _Wall_DB)

            ' Moments are integrated from the top node to the first support and that value is
            ' saved. Each following span is then integrated from its upper support, and the moment
            ' at its lower support is set to the baseline so the spans act as simple spans. The
            ' saved value at the first support is restored.
            Place_MomentFromNodeToNode(j, _DB_Model, Mom, Vi, Vj, PresL, PresR, QLoad, BinaryResources.GetInt(1), iNodes(BinaryResources.GetInt(1)), _Wall_DB)
            tmp = Mom(iNodes(BinaryResources.GetInt(1)))
            Place_MomentFromNodeToNode(j, _DB_Model, Mom, Vi, Vj, PresL, PresR, QLoad, iNodes(BinaryResources.GetInt(1)), iNodes(BinaryResources.GetInt(0)), _Wall_DB)
            Mom(iNodes(BinaryResources.GetInt(0))) = BinaryResources.GetDouble(8)
            Mom(iNodes(BinaryResources.GetInt(1))) = tmp
            If iNodes.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(0) Then
                For i = BinaryResources.GetInt(0) To iNodes.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
                    Place_MomentFromNodeToNode(j, _DB_Model, Mom, Vi, Vj, PresL, PresR, QLoad, iNodes(i), iNodes(i + BinaryResources.GetInt(0)), _Wall_DB)
                    Mom(iNodes(i + BinaryResources.GetInt(0))) = BinaryResources.GetDouble(8)
                Next
            End If

            For i = BinaryResources.GetInt(1) To _DB_Model.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
                ' Every moment is scaled by a resource factor before it is used to set up the wall
                ' stiffness and deflections.
                Mom(i) *= BinaryResources.GetDouble(3)
            Next

            ' Sets up the wall stiffness for stage j from the moment distribution just computed,
            ' using the section chosen for wall iwp.
            WallDesign.SetUpWallEI(_DB_Model, j, Mom, IgnoreLevel, GlobalOptions, DirectCast(GlobalOptions.GetWallSection(iwp, _Project), WallDesign.Wall), GlobalOptions.UseRT_Wall(iwp), iwp, _Project)

            Mtmp1 = Mom(iBase)
            If iBase < _DB_Model.NodeCount() Then
                Mtmp1 = Mom(iBase + BinaryResources.GetInt(0))
            End If

            ' Free base: pressures, shears, line loads and moments below the virtual base are
            ' cleared, so the slope and deflection integration treats the wall below iBase as
            ' unloaded.
            If Not FixedBase Then
                If iBase + BinaryResources.GetInt(0) < _DB_Model.NodeCount() Then
                    PresR(iBase) = BinaryResources.GetDouble(8)
                    Vj(iBase) = BinaryResources.GetDouble(8)
                    For i = iBase + BinaryResources.GetInt(0) To _DB_Model.NodeCount()
                        PresL(i) = BinaryResources.GetDouble(8)
                        PresR(i) = BinaryResources.GetDouble(8)
                        Vi(i) = BinaryResources.GetDouble(8)
                        Vj(i) = BinaryResources.GetDouble(8)
                        QLoad(i) = BinaryResources.GetDouble(8)
                        Mom(i) = BinaryResources.GetDouble(8)
                    Next
                End If
                Place_CantSlope(j, _DB_Model, Slope, Mom, Vi, Vj, PresL, PresR, QLoad, GlobalOptions.ProjectInfo, _Wall_DB)
                Place_CantDeflections(j, _DB_Model, Defl, Defl2, Slope, Mom, Vi, Vj, PresL, PresR, QLoad, GlobalOptions.ProjectInfo, _Wall_DB)
                ' Deflections are realigned first between the base and the first support, then
                ' between the base and the last support, and then span by span from the bottom
                ' support upward.
                Reallign_DX(j, _DB_Model, iBase, iNodes(BinaryResources.GetInt(1)), Defl, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, True, False)
                Reallign_DX(j, _DB_Model, iBase, iNodes(nSup), Defl, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, True, False)
                For i = nSup To BinaryResources.GetInt(0) Step -1
                    Reallign_DX(j, _DB_Model, iNodes(i), iNodes(i - BinaryResources.GetInt(0)), Defl, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, True, False)
                Next

                ' For each span, MaxM keeps the largest k-scaled moment (starting from the array's
                ' zero default) and is scaled by k again. The target is the negative
                ' redistribution fraction of that peak, divided by a resource constant, and the
                ' first support's target is its current moment.
                ReDim MaxM(nSup)
                ReDim MTarget(nSup + BinaryResources.GetInt(0))
                For i = nSup To BinaryResources.GetInt(1) Step -1
                    For iM = iNodes(i + BinaryResources.GetInt(0)) To iNodes(i) Step -1
                        MaxM(i) = Math.Max(Mom(iM) * k, MaxM(i))
                    Next
                    MaxM(i) *= k
                    MTarget(i) = -wp_i.MomentRedistribution * MaxM(i) / BinaryResources.GetDouble(88)
                Next
                MTarget(BinaryResources.GetInt(1)) = Mom(iNodes(BinaryResources.GetInt(1)))

                ' Reallign_M works on a copy, span by span from the bottom up, and only that
                ' span's nodes are copied back. The support node in the copy is reset between
                ' spans, so each span starts from the baseline at its support.
                GeometryHelpers.Array_Copy(Mom, Mcopy, BinaryResources.GetDouble(3))
                For i = nSup To BinaryResources.GetInt(1) Step -1
                    Reallign_M(j, _DB_Model, iNodes(i + BinaryResources.GetInt(0)), iNodes(i), Mcopy, MTarget(i + BinaryResources.GetInt(0)), MTarget(i))
                    For iM = iNodes(i + BinaryResources.GetInt(0)) To iNodes(i) Step -1
                        Mom(iM) = Mcopy(iM)
                    Next
                    If i > BinaryResources.GetInt(1) Then
                        Mcopy(iNodes(i)) = BinaryResources.GetDouble(8)
                    End If
                Next
            Else
                ' Fixed base: the moment is integrated from the last node up to the last support
                ' before slope and deflection. If realigning any span fails, the error is shown
                ' and the remaining spans are still processed.
                Place_MomentFromNodeToNode(j, _DB_Model, Mom, Vi, Vj, PresL, PresR, QLoad, _DB_Model.NodeCount(), iNodes(nSup), _Wall_DB)
                Place_CantSlope(j, _DB_Model, Slope, Mom, Vi, Vj, PresL, PresR, QLoad, GlobalOptions.ProjectInfo, _Wall_DB)
                Place_CantDeflections(j, _DB_Model, Defl, Defl2, Slope, Mom, Vi, Vj, PresL, PresR, QLoad, GlobalOptions.ProjectInfo, _Wall_DB)
                Reallign_DX(j, _DB_Model, iNodes(iEnd), iNodes(nSup - BinaryResources.GetInt(0)), Defl, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, True, True)
                If nSup - BinaryResources.GetInt(0) > BinaryResources.GetInt(0) Then
                    For i = nSup - BinaryResources.GetInt(0) To BinaryResources.GetInt(0) Step -1
                        Try
                            Reallign_DX(j, _DB_Model, iNodes(i), iNodes(i - BinaryResources.GetInt(0)), Defl, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, True, False)
                        Catch ex As Exception
                            MsgBox(ex.ToString())
                        End Try
                    Next
                End If
            End If

            ' BaseResist stays at its numeric default unless base resistance is enabled; it is
            ' passed to both passive safety-factor routines.
            If wp_i.UseBaseResistance Then
                BaseResist = New BaseResistanceCalculations.BaseResistanceCalculator().BaseResistance(j, wp_i, _DB_Model, GlobalOptions, _cpt, iwp, _SoilLayers, _SoilDataCollection, an, True, _Wall_DB, _Project)
            End If

            Try
                If wp_i.Use_FS_ROT Then
                    wp_i.FS_Rotation = FS_Toe_MULTI(j, _DB_Model, wp_i, k, iNodes(nSup), QLoad, _DB_Model.RES.EL(_DB_Model.RES.bb(j)), F_Sum, _SoilDataCollection.Cases(_SC_Index).F_WaterDR, _SoilDataCollection.Cases(_SC_Index).F_WaterRES, UseNetWater, wp_i.RotationFactorA, wp_i.RotationFactorB, BinaryResources.GetDouble(8), SoilFormulaWater, SoilFormulaMatrix, UseVibroPoints, an, UseUndrained, _Wall_DB, GlobalOptions.ProjectInfo, BinaryResources.GetDouble(8))
                End If
                If Not FixedBase Then
                    ' The free-base passive check is skipped when the base reaction equals the
                    ' baseline. It is evaluated at the base end node using that reaction.
                    If wp_i.Use_FS_PAS And (Reac(iEnd) = BinaryResources.GetDouble(8)) = False Then
                        wp_i.FS_Passive = FS_Toe_MULTI_PAS(j, _DB_Model, wp_i, k, iNodes(nSup), QLoad, _DB_Model.RES.EL(_DB_Model.RES.bb(j)), Reac(iEnd), iNodes(iEnd), tmp, _SoilDataCollection.Cases(_SC_Index).F_WaterDR, _SoilDataCollection.Cases(_SC_Index).F_WaterRES, UseNetWater, wp_i.PassiveFactorA, wp_i.PassiveFactorB, SoilFormulaWater, SoilFormulaMatrix, UseVibroPoints, an, UseUndrained, BaseResist, _Wall_DB, GlobalOptions.ProjectInfo, BinaryResources.GetDouble(8))
                    End If
                ElseIf wp_i.Use_FS_PAS Then
                    ' The fixed-base passive check uses a node index derived from the last support
                    ' node and bb(j), divided by the same constant used for the trapezoid sums.
                    i = CInt(Int(iNodes(nSup) + _DB_Model.RES.bb(j)) / BinaryResources.GetDouble(11))
                    wp_i.FS_Passive = FS_Toe_MULTI_PAS_TOTAL(j, _DB_Model, wp_i, k, iNodes(nSup), QLoad, _DB_Model.RES.EL(_DB_Model.RES.bb(j)), i, tmp, _SoilDataCollection.Cases(_SC_Index).F_WaterDR, _SoilDataCollection.Cases(_SC_Index).F_WaterRES, UseNetWater, wp_i.PassiveFactorA, wp_i.PassiveFactorB, SoilFormulaWater, SoilFormulaMatrix, UseVibroPoints, an, UseUndrained, BaseResist, _Wall_DB, GlobalOptions.ProjectInfo)
                End If

                ' FS_Min and ToeReaction follow whichever checks are enabled. With both checks,
                ' ToeReaction is the larger of tmp and F_Sum, which still holds the last span's
                ' load sum passed to the rotation check. With neither check, both keep their
                ' earlier values.
                If wp_i.Use_FS_PAS And wp_i.Use_FS_ROT Then
                    wp_i.FS_Min = Math.Min(wp_i.FS_Passive, wp_i.FS_Rotation)
                    wp_i.ToeReaction = Math.Max(tmp, F_Sum)
                End If
                If wp_i.Use_FS_PAS And wp_i.Use_FS_ROT = False Then
                    wp_i.FS_Min = wp_i.FS_Passive
                    wp_i.ToeReaction = tmp
                End If
                If wp_i.Use_FS_PAS = False And wp_i.Use_FS_ROT Then
                    wp_i.FS_Min = wp_i.FS_Rotation
                    wp_i.ToeReaction = F_Sum
                End If

                ' FS_OK is set to True only when FS_Min falls below the resource threshold. Any
                ' exception in the checks forces FS_Min to that threshold and sets FS_OK to True.
                If wp_i.FS_Min < BinaryResources.GetDouble(9) Then
                    wp_i.FS_OK = True
                Else
                    wp_i.FS_OK = False
                End If
            Catch ex As Exception
                wp_i.FS_Min = BinaryResources.GetDouble(9)
                wp_i.FS_OK = True
            End Try

            ' Free base: moment and shear are set to the baseline from the base end node down to
            ' the last node. The Vi call has its own Try, so if it fails, writing the results
            ' still goes ahead.
            If Not FixedBase Then
                Set_Value(BinaryResources.GetDouble(8), iNodes(iEnd), _DB_Model.NodeCount(), Mom)
                Set_Value(BinaryResources.GetDouble(8), iNodes(iEnd), _DB_Model.NodeCount(), Vj)
                Try
                    Set_Value(BinaryResources.GetDouble(8), iNodes(iEnd) + BinaryResources.GetInt(0), _DB_Model.NodeCount(), Vi)
                Catch ex As Exception
                End Try
            End If

            ' Results for stage j are written per node: shear on both sides, moment, and
            ' horizontal deflection.
            For i = BinaryResources.GetInt(1) To _DB_Model.NodeCount()
                _DB_Model.RES.ShearI(i, j) = Vi(i)
                _DB_Model.RES.ShearJ(i, j) = Vj(i)
                _DB_Model.RES.Moment(i, j) = Mom(i)
                _DB_Model.DisplacementDx(i, j) = Defl(i)
            Next

            nUnique = UniqueNodes.GetUpperBound(BinaryResources.GetInt(1))
            ' Counts every support active in stage j, without the angle and wall filters used
            ' earlier, and compares that count with the number of unique nodes.
            nSup = -1
            For i = BinaryResources.GetInt(1) To _SIDS.Count - BinaryResources.GetInt(0)
                If _SIDS(i).IsActive(j) Then
                    nSup = nSup + BinaryResources.GetInt(0)
                End If
            Next

            ' When supports outnumber the unique nodes, each node's reaction is spread evenly over
            ' the supports recorded for it in SupAtNode, replacing the single placement made
            ' earlier for that node's first support.
            If nSup > nUnique Then
                For i = BinaryResources.GetInt(1) To nUnique
                    F_Sum = _DB_Model.RES.EL(iNodes(i))
                    For i2 = BinaryResources.GetInt(1) To nDup(i)
                        tmp = Reac(i) / (nDup(i) + BinaryResources.GetInt(0))
                        Place_SupportReaction(j, _SIDS(CInt(SupAtNode(i, i2))), _DB_Model.Spacing, tmp, k, iwp, UseVibroPoints, an, iApply, _Wall_DB, GlobalOptions.ProjectInfo)
                    Next
                Next
            End If
        End If
    End Sub
End Module
