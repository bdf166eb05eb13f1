Partial Friend Module SoilSpringSetup

    ''' <summary>
    ''' Solves stage pt of wall w by treating the wall between reaction points as a continuous beam.
    ''' It gathers the active supports on the wall, merges those at the same node and sorts them by
    ''' node index, then builds the loads and finds a base node. Reactions come from a
    ''' moment-distribution loop over the spans. Shear, moment, slope, deflection and the toe checks
    ''' follow, and the results are written into FEMM for stage pt.
    ''' </summary>
    Public Sub FEM_Solution_Fixed(ByRef project As CountryLookup.ProjectModel, pt As Integer, ByRef FEMM As WallAnalysis.WallSolver, ByRef DS As StageListHelpers.StageSettings,
                                  ByRef MyWall_strutter As List(Of SoilReinforcement.Support), ByRef analysisOptions As FlowBoundaryHelpers.AnalysisOptions,
                                  ByRef boring As BoringHelpers.Boring, Location As Integer, iElimit As Integer, ByRef jmpIterations As Integer, w As Integer,
                                  ByRef pa As SummaryTableBuilder.DesignSection,
                                  ByRef soilCodes As SoilCodeDefaults.SoilCodeSet,
                                  ByRef ix As Integer,
                                  ByRef bo1stIteration As Boolean,
                                  ByRef FS_Localhost_stage As Double,
                                  ByRef FS_Localhost_Excavation As String,
                                  ByRef FS_Localhost_step As String,
                                  ByRef showMessages As Boolean,
                                  ByRef FeedbackInfo As FormulaFormatting.FractionBuilder,
                                  ElevationLimit As Double,
                                  ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
                                  ByRef propertyDisplayObj As WallAnalysis.RetainingWall, Optional IgnoreVirtualBottom As Boolean = False
                                  )
        Dim ibgThisWay As Integer
        Dim iAtELz() As Integer
        Dim iWall_strutter() As Integer
        Dim outElevation As Double
        Dim iarr(,) As Double
        Dim use_waterELT As Boolean
        Dim moment_ABOUT_iAt As Double
        Dim baseResistance As Double

        Dim k As Integer = -1
        Dim i, ii, j, iEnd, jj, jTemp, j1, iDredgeBelow, ij, lloop As Integer
        Dim controlMessage As String = ""
        Dim i11() As Integer
        Dim j11() As Integer
        Dim kMax As Integer
        Dim dredgeLevel As Double
        Dim toeOffset As Integer
        Dim iNodes As Integer
        Dim qv(), Vj(), q_forces(), qp(), qN(), CypThick(), m(), pq(), qps(), Vjs() As Double
        Dim flg_qu_leftWall As Boolean
        Dim WaveFactorUnfavorable, FloodWallFactor, WaveFactor_R_unfavorable, WaveFactorResisting As Double
        Dim IgnoreolationPoint_FHWAwater As Integer
        Dim dDxZ(), FractionStart(), Fraction(), Rsff(), Rxff(), zz(), fractionForX(), fractionForS(), RX_transfer(), RS_transfer(), qq_1(), qq_2(), Rfs_1(), Rfx_1(), Reaction() As Double
        Dim inclinationFactor As Double
        Dim rsTemp As Double
        Dim rxTemp As Double

        Dim use_water_subroutine_top As Boolean =
        StageArrayUtils.UseNetWaterMethod(DS, soilCodes.Cases(ix))

        ' DS.bq, DS.bn, DS.bt and DS.bm all start from the same stored value from BinaryResources.
        ' The safety-check block below overwrites some of them only when its checks are enabled.
        DS.bq = BinaryResources.GetDouble(86)
        DS.bn = BinaryResources.GetDouble(86)
        DS.bt = BinaryResources.GetDouble(86)
        DS.bm = BinaryResources.GetDouble(86)

        ' Progress text goes to FeedbackInfo only when showMessages is set.
        If showMessages = True Then
            FeedbackInfo.Add_SimpleText(vbTab & "Bhrstart SOIL Block calculation for stage")
            FeedbackInfo.Add_SimpleText(vbTab & "- Wall Index : " & DS.Name)

            If IgnoreVirtualBottom Then
                FeedbackInfo.Add_SimpleText(vbTab & "- Consider Virtual bottom below excavation")
            Else
                FeedbackInfo.Add_SimpleText(vbTab & "- DO NOT Consider Virtual bottom below excavation")
            End If
        End If

        For i = 0 To MyWall_strutter.Count - 1
            If If(MyWall_strutter(i).Angle >= 270, 1, 0) = 1 And If(MyWall_strutter(i).Angle <= 90, 1, 0) = 1 Then

            Else

                ' Only supports active in stage pt with either end on wall w are gathered. k is
                ' the last filled index (−1 when none), and the two arrays grow together: iAtELz
                ' holds the wall node found for the support's elevation, and iWall_strutter holds
                ' the support's index in MyWall_strutter.
                If MyWall_strutter(i).IsActive(pt) Then
                    If MyWall_strutter(i).WallIndex = w Or MyWall_strutter(i).WallIndexEnd = w Then

                        k += 1
                        ReDim Preserve iAtELz(k)
                        ReDim Preserve iWall_strutter(k)

                        iAtELz(k) = WallDesign.Find_iAtEL(FEMM, MyWall_strutter(i).Elevation)
                        outElevation = FEMM.RES.EL(iAtELz(k))
                        iWall_strutter(k) = i

                        controlMessage &= i & iAtELz(k) & " iAt EL= " & " Excav Support Elevation = "

                    End If

                End If
            End If

        Next

        ' DS.cf receives the number of supports gathered before same-node supports are merged. i11
        ' copies the node indices so duplicates can be removed without losing iAtELz.
        DS.cf = k + 1
        ReDim i11(k)
        For i = 0 To k
            i11(i) = iAtELz(i)
        Next
' Removes repeated node indices from i11. On each repeat the tail shifts left by one, the array
' shrinks, and the scan restarts from the top. For {5, 9, 5, 12} the second 5 is dropped, giving
' {5, 9, 12}. With no supports, i11 has upper bound −1 and the loops do nothing.
Label1:
        iEnd = i11.GetUpperBound(0)
        For i = 0 To iEnd - 1
            For ii = i + 1 To iEnd
                If i11(i) = i11(ii) Then
                    For j = ii To iEnd - 1
                        i11(j) = i11(j + 1)
                    Next
                    ReDim Preserve i11(iEnd - 1)

                    GoTo Label1
                End If
            Next
        Next

        ' j11(i) ends as the number of supports at node i11(i) minus one. It stays −1 everywhere
        ' when no merge happened.
        iEnd = i11.GetUpperBound(0)
        ReDim j11(iEnd)
        For i = 0 To iEnd
            j11(i) = -1
        Next
        ' This runs only when merging removed entries. Row i of iarr lists every support index
        ' sharing node i11(i), and the first of them stands for the node in iWall_strutter. For
        ' iAtELz {5, 9, 5} this gives i11 {5, 9} and j11 {1, 0}; iarr row 0 holds the first and
        ' third supports, row 1 holds the second, and k drops to 1.
        If iEnd < k Then
            For i = 0 To iEnd
                For ii = 0 To k
                    If i11(i) = iAtELz(ii) Then j11(i) += 1
                Next
            Next
            kMax = 0
            For i = 0 To iEnd
                If j11(i) > kMax Then kMax = j11(i)
            Next
            ReDim iarr(iEnd, kMax)
            For i = 0 To iEnd
                jj = 0
                For ii = 0 To k
                    If i11(i) = iAtELz(ii) Then iarr(i, jj) = iWall_strutter(ii) : jj = jj + 1
                Next
            Next
            ReDim iAtELz(iEnd)
            ReDim iWall_strutter(iEnd)
            For i = 0 To iEnd
                iAtELz(i) = i11(i)
                iWall_strutter(i) = CInt(iarr(i, 0))
            Next
            k = iEnd
        End If

        ' An exchange sort by ascending node index swaps the support index alongside, so each pair
        ' stays matched. i11, j11 and iarr keep their earlier order.
        For ii = 0 To k
            For j = ii To k
                If iAtELz(ii) > iAtELz(j) Then
                    jTemp = iAtELz(ii)
                    j1 = iWall_strutter(ii)
                    iAtELz(ii) = iAtELz(j)
                    iWall_strutter(ii) = iWall_strutter(j)
                    iAtELz(j) = jTemp
                    iWall_strutter(j) = j1
                End If
            Next
        Next
        If showMessages Then
            For ii = 0 To k
                FeedbackInfo.Add_SimpleEqual("Excavation ", "  Support No " & (ii + 1), CStr(Math.Round(FEMM.RES.EL(iAtELz(ii)), 2)), project.GeneralInfo.pan)
            Next
        End If

        ' The dredge level is the lower of the last left-surface point and the first right-surface
        ' point. It is lowered further to propertyDisplayObj.ELpass when UseElPass is set.
        ii = DS.LeftSurface.GetUpperBound(0)
        dredgeLevel = Math.Min(DS.LeftSurface(ii).Y, DS.RightSurface(0).Y)
        If propertyDisplayObj.UseElPass Then
            dredgeLevel = Math.Min(dredgeLevel, propertyDisplayObj.ELpass)
        End If

        'Initialization
        toeOffset = 0

        ' The node arrays are sized NodeCount() + 1, so indices 0 to NodeCount() inclusive are
        ' valid, matching the loops that run to NodeCount().
        iNodes = FEMM.NodeCount()
        ReDim qv(iNodes), Vj(iNodes), q_forces(iNodes), qp(iNodes), qN(iNodes), CypThick(iNodes), m(iNodes), pq(iNodes), qps(iNodes), Vjs(iNodes)

        flg_qu_leftWall = False

        ' qN receives the line loads for stage pt. It is then copied into column pt of
        ' FEMM.ShearLoadQl, which is the column Mtop_about_i_WallResults reads through kio.
        Place_LineLoadQ(pt, qN, FEMM, DS, analysisOptions, boring, dredgeLevel, Location, w, pa, soilCodes, ix, bo1stIteration, FS_Localhost_stage, FS_Localhost_Excavation, FS_Localhost_step)

        GeometryHelpers.Array_TransferSingleRowToDoubleArray(qN, FEMM.ShearLoadQl, pt)
        ' use_waterELT is set only for UndrainedAnalysis 2 and otherwise stays False.
        If DS.UndrainedAnalysis = 2 Then
            use_waterELT = True
        End If
        ' The unfavourable wave factor is capped at 1 through Math.Min before the pressures are
        ' built.
        WaveFactor_R_unfavorable = 1
        WaveFactorResisting = 1
        WaveFactorUnfavorable = soilCodes.Cases(ix).ReturnWaveFactorUnfavorable(DS.WaterData.UseInitialHead, DS.FloodSettings.IsCoastal())
        FloodWallFactor = soilCodes.Cases(ix).ReturnFloodWallFactor(DS.FloodSettings.IsCoastal(), DS.WaterData.UseBoundaryCondition)
        WaveFactor_R_unfavorable = Math.Min(WaveFactorUnfavorable, WaveFactor_R_unfavorable)
        WaveFactorResisting = soilCodes.Cases(ix).ReturnFloodWallFactorResisting(DS.FloodSettings.IsCoastal(), DS.WaterData.UseBoundaryCondition)
        IgnoreolationPoint_FHWAwater = ReturnIgnorePointForFHWAwater(DS, FEMM, pt)
        ' Place_TotalPres fills q_forces and qp per node. The loop below rounds both to five
        ' decimals for every node from 0 to NodeCount().
        Place_TotalPres(pt, FEMM, q_forces, qp, dredgeLevel, Location, soilCodes.Cases(ix).F_WaterDR, soilCodes.Cases(ix).F_WaterRES, use_water_subroutine_top, use_waterELT, WaveFactorUnfavorable, WaveFactor_R_unfavorable, FloodWallFactor, WaveFactorResisting, IgnoreolationPoint_FHWAwater)
        Pass_WL_ToWall(FEMM, pt, q_forces, qp)

        For i = 0 To FEMM.NodeCount()
            q_forces(i) = Math.Round(q_forces(i), 5)
            qp(i) = Math.Round(qp(i), 5)
        Next
        ' With IgnoreVirtualBottom, the base is the node at the dredge level itself. A negative
        ' result from Find_iAtEL sets flg_qu_leftWall, which selects the branches below that also
        ' take the loads from the last support down to the wall end. Otherwise
        ' Find_VirtualBaseBelowExcavation chooses the base node and receives flg_qu_leftWall as an
        ' argument.
        If IgnoreVirtualBottom Then
            iDredgeBelow = WallDesign.Find_iAtEL(FEMM.RES.EL, dredgeLevel)
            If iDredgeBelow >= 0 Then
                flg_qu_leftWall = False
            Else
                flg_qu_leftWall = True
            End If
        Else
            iDredgeBelow = Find_VirtualBaseBelowExcavation(FEMM, pt, Location, iNodes, q_forces, qp, FeedbackInfo, showMessages, flg_qu_leftWall, pa.ProjectInfo)
        End If

        ' Supports are sorted by node, so the first one below iDredgeBelow cuts off itself and all
        ' later ones. For nodes {3, 8, 15} and base 10, k becomes 1. If the first support is
        ' already below the base, k becomes −1.
        For i = 0 To k

            If iAtELz(i) > iDredgeBelow Then

                k = i - 1

                ReDim Preserve iAtELz(k)
                ReDim Preserve iWall_strutter(k)
                'note the new k is one less so if you only have one reaction then k will be -1

                If showMessages Then
                    FeedbackInfo.Add_SimpleText("Wj Adjust down elevation for Toe location at Base of excavation")
                End If
                Exit For
            End If
        Next

        ' With no support left, the whole solution below is skipped and nothing is written to FEMM
        ' for this stage.
        If k >= 0 Then
            ' ibgThisWay is the index of the bottom reaction point. A last support exactly at the
            ' base becomes that point, and toeOffset = 1 then removes from the span loops the span
            ' that would follow it.
            If iAtELz(k) = iDredgeBelow Then
                If flg_qu_leftWall = False Then
                    If iDredgeBelow < FEMM.NodeCount() Then
                        ibgThisWay = k
                        toeOffset = 1
                    End If
                Else
                    ibgThisWay = k
                End If

            ElseIf iAtELz(k) < iDredgeBelow And flg_qu_leftWall = False Then

                ' Without flg_qu_leftWall, a last support above the base gets the base node
                ' appended as an extra reaction point at k + 1, with support index −1.
                ' RedistributeSharedReactions therefore skips it, and the Place_SupportReaction
                ' loop, which stops at k, never hands it to a support.
                ibgThisWay = k + 1

                ReDim Preserve iAtELz(k + 1)
                ReDim Preserve iWall_strutter(k + 1)
                iAtELz(k + 1) = iDredgeBelow

                iWall_strutter(k + 1) = -1

            End If


            If flg_qu_leftWall = True Then
                ibgThisWay = k
            End If

            ' dDxZ(i) is the length of span i, between points i and i + 1. The other arrays hold
            ' one value per reaction point, from 0 to ibgThisWay.
            ReDim dDxZ(k)
            ReDim FractionStart(ibgThisWay)
            ReDim Fraction(ibgThisWay)
            ReDim Rsff(ibgThisWay)
            ReDim Rxff(ibgThisWay)
            ReDim zz(ibgThisWay)
            ReDim fractionForX(ibgThisWay)
            ReDim fractionForS(ibgThisWay)
            ReDim RX_transfer(ibgThisWay)
            ReDim RS_transfer(ibgThisWay)
            ReDim qq_1(ibgThisWay)
            ReDim qq_2(ibgThisWay)
            ReDim Rfs_1(ibgThisWay)
            ReDim Rfx_1(ibgThisWay)
            ReDim Reaction(ibgThisWay)

            For i = 0 To ibgThisWay
                zz(i) = FEMM.RES.EL(iAtELz(i))
            Next
            ' Span lengths are elevation differences, scaled to lengths along the wall when the
            ' wall is inclined.
            For i = 1 To ibgThisWay
                dDxZ(i - 1) = zz(i - 1) - zz(i)
            Next

            inclinationFactor = 1
            If propertyDisplayObj.WallIsInclined Then
                inclinationFactor = 1 / ReturnWallInclinedCosSine(propertyDisplayObj)
                For i = 1 To ibgThisWay
                    dDxZ(i - 1) = dDxZ(i - 1) * inclinationFactor
                Next
            End If

            ' Distribution factors come from span stiffness 1/L: an interior point sends
            ' FractionStart of an unbalanced moment into the span above and Fraction into the span
            ' below. With spans of 2 above and 3 below, FractionStart = 0.5 / (0.5 + 0.333) = 0.6
            ' and Fraction = 0.4. The top point gives everything to the span below.
            FractionStart(0) = 0
            Fraction(0) = 1
            For i = 0 To k
                If i > 0 Then
                    FractionStart(i) = 1 / dDxZ(i - 1) / (1 / dDxZ(i - 1) + 1 / dDxZ(i))
                    Fraction(i) = 1 / dDxZ(i) / (1 / dDxZ(i - 1) + 1 / dDxZ(i))
                End If
            Next
            ' After rounding to the digit count read from BinaryResources, Fraction is reset to 1
            ' − FractionStart so each pair still sums to exactly 1.
            For i = 0 To k
                FractionStart(i) = Math.Round(FractionStart(i), BinaryResources.GetInt(16))
                Fraction(i) = Math.Round(Fraction(i), BinaryResources.GetInt(16))
                If Fraction(i) + FractionStart(i) <> 1 Then
                    Fraction(i) = 1 - FractionStart(i)
                End If
            Next
            ' The bottom point sends everything into the span above. This also replaces the value
            ' computed at index k from dDxZ(k) when no span lies below that point and dDxZ(k) is
            ' still 0.
            If flg_qu_leftWall Then
                FractionStart(k) = 1
                Fraction(k) = 0
            Else
                FractionStart(ibgThisWay) = 1
                Fraction(ibgThisWay) = 0
            End If

            Try
                ' Rsff(i) holds the moment at point i on the side of the span above, and Rxff(i)
                ' the moment on the side of the span below. Rsff(0) comes from Mtop_about_i over
                ' nodes 0 to the first support and is taken as 0 if that call throws.
                Rsff(0) = Mtop_about_i(iAtELz(0), 0, FEMM, qN, q_forces, qp, 0, Location, propertyDisplayObj)
            Catch ex As Exception
                Rsff(0) = 0
            End Try

            ' Rxff(i) receives each span's end moment from CalculateMomentIntegralOne. If the loop
            ' throws, for example by reading iAtELz(i + 1) past its end, it is redone up to k − 1.
            If flg_qu_leftWall = False Then
                Try
                    For i = 0 To k - toeOffset
                        Rxff(i) = CalculateNormalMomentIntegralOne(pt, q_forces, qp, qN, iAtELz(i), iAtELz(i + 1), FEMM)
                        rsTemp = CalculateMomentIntegralOne(pt, q_forces, qp, qN, iAtELz(i), iAtELz(i + 1), FEMM, propertyDisplayObj)
                        Rxff(i) = rsTemp
                    Next i
                Catch ex As Exception
                    For i = 0 To k - 1
                        Rxff(i) = CalculateNormalMomentIntegralOne(pt, q_forces, qp, qN, iAtELz(i), iAtELz(i + 1), FEMM)
                        rsTemp = CalculateMomentIntegralOne(pt, q_forces, qp, qN, iAtELz(i), iAtELz(i + 1), FEMM, propertyDisplayObj)
                        Rxff(i) = rsTemp
                    Next i
                End Try
            Else
                For i = 0 To k - 1
                    Rxff(i) = CalculateNormalMomentIntegralOne(pt, q_forces, qp, qN, iAtELz(i), iAtELz(i + 1), FEMM)
                    rsTemp = CalculateMomentIntegralOne(pt, q_forces, qp, qN, iAtELz(i), iAtELz(i + 1), FEMM, propertyDisplayObj)
                    Rxff(i) = rsTemp
                Next i
            End If

            ' There is no span below the bottom point unless flg_qu_leftWall is set. In that case
            ' Mbot_about_i over the rest of the wall supplies that side's moment, and a failure
            ' leaves it at 0.
            If flg_qu_leftWall = False Then
                Rxff(ibgThisWay) = 0
            Else
                Try
                    Rxff(ibgThisWay) = Mbot_about_i(iAtELz(ibgThisWay), FEMM.NodeCount(), FEMM, qN, q_forces, qp, 0, Location, propertyDisplayObj)
                    rsTemp = Mbot_about_i(iAtELz(ibgThisWay), FEMM.NodeCount(), FEMM, qN, q_forces, qp, 0, Location, propertyDisplayObj)
                Catch ex As Exception
                End Try
            End If

            ' For each point below the first, Rsff(i) receives the other end moment of the span
            ' above, from CalculateMomentIntegralTwo.
            For i = 1 To ibgThisWay
                Rsff(i) = CalculateNormalMomentIntegralTwo(pt, q_forces, qp, qN, iAtELz(i - 1), iAtELz(i), FEMM)
                rxTemp = CalculateMomentIntegralTwo(pt, q_forces, qp, qN, iAtELz(i - 1), iAtELz(i), FEMM)
                Rsff(i) = rxTemp
            Next i

            ' In the first balancing step, the unbalanced sum at each point is distributed with
            ' opposite sign to both sides by the factors. The distributed parts are kept for
            ' carry-over.
            For i = 0 To ibgThisWay
                moment_ABOUT_iAt = Rsff(i) + Rxff(i)
                fractionForX(i) = -FractionStart(i) * moment_ABOUT_iAt
                fractionForS(i) = -Fraction(i) * moment_ABOUT_iAt
                Rsff(i) = Rsff(i) + fractionForX(i)
                Rxff(i) = Rxff(i) + fractionForS(i)
            Next i

            ' Carry-over rounds follow, with their count read from BinaryResources. Half of each
            ' distributed moment moves to the far end of its span, and the new unbalance at each
            ' point is distributed again. RX_transfer(0) and the bottom point's RS_transfer are
            ' not written here and stay 0, so the end points receive nothing carried in from
            ' outside the spans.
            If flg_qu_leftWall = False Then
                For lloop = 1 To BinaryResources.GetInt(44)
                    For i = 0 To k - toeOffset
                        RX_transfer(i + 1) = fractionForS(i) / 2
                        RS_transfer(i) = fractionForX(i + 1) / 2
                        Rsff(i + 1) = Rsff(i + 1) + RX_transfer(i + 1)
                        Rxff(i) = Rxff(i) + RS_transfer(i)
                    Next
                    For i = 0 To ibgThisWay
                        moment_ABOUT_iAt = RX_transfer(i) + RS_transfer(i)
                        fractionForX(i) = -FractionStart(i) * moment_ABOUT_iAt
                        fractionForS(i) = -Fraction(i) * moment_ABOUT_iAt
                        Rsff(i) = Rsff(i) + fractionForX(i)
                        Rxff(i) = Rxff(i) + fractionForS(i)
                    Next
                Next
            End If

            ' The same rounds run for flg_qu_leftWall, over spans 0 to k − 1 and points 0 to k,
            ' with their count read from a separate BinaryResources entry.
            If flg_qu_leftWall = True Then
                For lloop = 1 To BinaryResources.GetInt(54)
                    For i = 0 To k - 1
                        RX_transfer(i + 1) = fractionForS(i) / 2
                        RS_transfer(i) = fractionForX(i + 1) / 2
                        Rsff(i + 1) = Rsff(i + 1) + RX_transfer(i + 1)
                        Rxff(i) = Rxff(i) + RS_transfer(i)
                    Next
                    For i = 0 To k
                        moment_ABOUT_iAt = RX_transfer(i) + RS_transfer(i)
                        fractionForX(i) = -FractionStart(i) * moment_ABOUT_iAt
                        fractionForS(i) = -Fraction(i) * moment_ABOUT_iAt
                        Rsff(i) = Rsff(i) + fractionForX(i)
                        Rxff(i) = Rxff(i) + fractionForS(i)
                    Next
                Next
            End If

            Try
                ' qq_1(0) sums the loads above the first support. Each segment adds the mean of
                ' qp(i) and q_forces(i + 1) times its length along the wall, plus the point load
                ' qN(i), and the support node's own qN is added last. A failure resets the sum to
                ' 0.
                For i = 0 To iAtELz(0) - 1
                    qq_1(0) = qq_1(0) + (qp(i) + q_forces(i + 1)) * inclinationFactor * (FEMM.RES.EL(i) - FEMM.RES.EL(i + 1)) / 2 + qN(i)
                Next
                qq_1(0) = qq_1(0) + qN(iAtELz(0))
            Catch ex As Exception
                qq_1(0) = 0
            End Try

            ' With flg_qu_leftWall, the segment loads from the last support to the wall end are
            ' summed into qq_2(k).
            If flg_qu_leftWall Then
                Try
                    For i = iAtELz(k) To FEMM.NodeCount() - 1
                        qq_2(k) = qq_2(k) + (qp(i) + q_forces(i + 1)) * inclinationFactor * (FEMM.RES.EL(i) - FEMM.RES.EL(i + 1)) / 2 + qN(i)
                    Next
                    qq_2(0) = qq_2(0) + qN(iAtELz(k))
                Catch ex As Exception
                End Try
            End If

            ' Each span's load is split between its two points as for a simply supported span.
            ' outElevation here holds the span's total load. The moment of that load about the
            ' lower point, divided by the span length, goes to the upper point as qq_2, and the
            ' rest goes to the lower point as qq_1. For example, a span 4 long with a total load
            ' of 8 centred in it has moment 16, giving 4 to each point.
            For ij = 1 To ibgThisWay
                moment_ABOUT_iAt = 0
                outElevation = 0
                For i = iAtELz(ij - 1) To iAtELz(ij) - 1
                    outElevation = outElevation + (qp(i) + q_forces(i + 1)) * inclinationFactor * (FEMM.RES.EL(i) - FEMM.RES.EL(i + 1)) / 2 + qN(i)
                Next
                moment_ABOUT_iAt = Mtop_about_i(iAtELz(ij), iAtELz(ij - 1), FEMM, qN, q_forces, qp, 0, Location, propertyDisplayObj)
                qq_2(ij - 1) = moment_ABOUT_iAt / dDxZ(ij - 1)
                qq_1(ij) = outElevation - qq_2(ij - 1)
            Next

            ' Each span's end moments Rxff(i) and Rsff(i + 1) add a pair of equal and opposite
            ' forces, their sum divided by the length, at the span's two points. The same fallback
            ' to k − 1 applies if the loop throws. Afterwards moment_ABOUT_iAt holds the last
            ' span's end-moment sum and outElevation the last span's load total; both are passed
            ' on to the safety checks and DS.bl below.
            If flg_qu_leftWall = False Then
                Try
                    For i = 0 To k
                        moment_ABOUT_iAt = Rxff(i) + Rsff(i + 1)
                        Rfx_1(i) = -moment_ABOUT_iAt / dDxZ(i)
                        Rfs_1(i + 1) = moment_ABOUT_iAt / dDxZ(i)
                    Next
                Catch ex As Exception
                    For i = 0 To k - 1
                        moment_ABOUT_iAt = Rxff(i) + Rsff(i + 1)
                        Rfx_1(i) = -moment_ABOUT_iAt / dDxZ(i)
                        Rfs_1(i + 1) = moment_ABOUT_iAt / dDxZ(i)
                    Next
                End Try
            Else
                For i = 0 To k - 1
                    moment_ABOUT_iAt = Rxff(i) + Rsff(i + 1)
                    Rfx_1(i) = -moment_ABOUT_iAt / dDxZ(i)
                    Rfs_1(i + 1) = moment_ABOUT_iAt / dDxZ(i)
                Next
            End If

            ' A point's reaction is the simple-span share from the span above and the span below,
            ' plus both end-moment couple forces.
            For i = 0 To ibgThisWay
                Reaction(i) = qq_1(i) + qq_2(i) + Rfx_1(i) + Rfs_1(i)
            Next
            ' CypThick takes the negated reaction at each reaction node before shared reactions
            ' are averaged. The shear built from it therefore uses the unaveraged values, while
            ' the supports receive the averaged ones.
            For i = 0 To ibgThisWay
                CypThick(iAtELz(i)) = -Reaction(i)
            Next
            RedistributeSharedReactions(iWall_strutter, MyWall_strutter, Reaction)

            ' Only indices 0 to k go to supports; an appended base point at k + 1 is left out.
            For i = 0 To k
                Place_SupportReaction(pt, MyWall_strutter(iWall_strutter(i)), FEMM.Spacing, Reaction(i), Location, w, showMessages, FeedbackInfo, ElevationLimit, propertyDisplayObj, pa.ProjectInfo)
            Next i

            Place_Shear(pt, FEMM, qv, Vj, q_forces, qp, qN, CypThick, propertyDisplayObj)

            Place_Moment(pt, FEMM, m, qv, Vj, q_forces, qp, qN, propertyDisplayObj)

#Region "FIXED"

            ' The fixed-end correction uses the top and bottom reaction nodes together with the
            ' final outer end moments Rxff(0) and Rsff(ibgThisWay).
            Recorrect_Fixed_FEM_M(m, FEMM, iAtELz(0), iAtELz(ibgThisWay), Rxff(0), Rsff(ibgThisWay))
#End Region

            WallDesign.SetUpWallEI(FEMM, pt, m, jmpIterations, pa, DirectCast(pa.GetWallSection(w, project), WallDesign.Wall), pa.UseRT_Wall(w), w, project)

            rsTemp = m(iDredgeBelow)
            If iDredgeBelow < FEMM.NodeCount() Then
                rsTemp = m(iDredgeBelow + 1)
            End If

            ' Without flg_qu_leftWall, and when the base lies at least two nodes above the last
            ' node, every load, shear and moment below the base is cleared before slopes and
            ' deflections are integrated. qp and Vj are also cleared at the base itself.
            If flg_qu_leftWall = False Then

                If iDredgeBelow + 1 < FEMM.NodeCount() Then
                    qp(iDredgeBelow) = 0
                    Vj(iDredgeBelow) = 0
                    For i = iDredgeBelow + 1 To FEMM.NodeCount()
                        q_forces(i) = 0
                        qp(i) = 0
                        qv(i) = 0
                        Vj(i) = 0
                        qN(i) = 0
                        m(i) = 0
                    Next
                End If
                Place_CantSlope(pt, FEMM, pq, m, qv, Vj, q_forces, qp, qN, pa.ProjectInfo, propertyDisplayObj)

                Place_CantDeflections(pt, FEMM, qps, Vjs, pq, m, qv, Vj, q_forces, qp, qN, pa.ProjectInfo, propertyDisplayObj)
                ' Deflections are then aligned by Reallign_DX: from the base to the first support,
                ' from the base to the last support, and then for each span from the bottom one
                ' upward.
                Reallign_DX(pt, FEMM, iDredgeBelow, iAtELz(0), qps, 0, 0, False, True, False)
                Reallign_DX(pt, FEMM, iDredgeBelow, iAtELz(k), qps, 0, 0, False, True, False)

                For i = k To 1 Step -1
                    Reallign_DX(pt, FEMM, iAtELz(i), iAtELz(i - 1), qps, 0, 0, False, True, False)
                Next

            Else
                Place_CantSlope(pt, FEMM, pq, m, qv, Vj, q_forces, qp, qN, pa.ProjectInfo, propertyDisplayObj)

                Place_CantDeflections(pt, FEMM, qps, Vjs, pq, m, qv, Vj, q_forces, qp, qN, pa.ProjectInfo, propertyDisplayObj)
                ' With flg_qu_leftWall, alignment starts from the bottom point to the point above
                ' it. The span loop runs only when k − 1 exceeds 1; any error inside it is shown
                ' in a message box and the loop carries on.
                Reallign_DX(pt, FEMM, iAtELz(ibgThisWay), iAtELz(k - 1), qps, 0, 0, False, True, True)
                If k - 1 > 1 Then
                    For i = k - 1 To 1 Step -1
                        Try
                            Reallign_DX(pt, FEMM, iAtELz(i), iAtELz(i - 1), qps, 0, 0, False, True, False)
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                        End Try
                    Next
                End If
            End If

            ' baseResistance stays 0 unless DS.ch is set, and that value is what the passive check
            ' below receives.
            If DS.ch Then
                baseResistance = New BaseResistanceCalculations.BaseResistanceCalculator().BaseResistance(pt, DS, FEMM, pa, boring, w, soilLayers, soilCodes, FeedbackInfo, True, propertyDisplayObj, project)
            End If

            ' The two toe checks are combined. With both on, DS.bm is the smaller of DS.bq and
            ' DS.bn, and DS.bl the larger of moment_ABOUT_iAt and outElevation; with only one on,
            ' that check's result is taken. DS.bk is True when DS.bm is below 1, and any exception
            ' in the block sets DS.bm to 1 and DS.bk to True.
            Try
                If DS.Use_FS_ROT Then
                    DS.bn = FS_Toe_MULTI(pt, FEMM, DS, Location, iAtELz(k), qN,
                        FEMM.RES.EL(FEMM.RES.bb(pt)), outElevation,
                        soilCodes.Cases(ix).F_WaterDR,
                        soilCodes.Cases(ix).F_WaterRES,
                        use_water_subroutine_top, DS.bo, DS.bp, 0,
                        FS_Localhost_Excavation, FS_Localhost_step, showMessages,
                        FeedbackInfo, use_waterELT, propertyDisplayObj, pa.ProjectInfo, 0)
                End If

                If flg_qu_leftWall = False Then
                    ' Without flg_qu_leftWall, the passive check runs only when the bottom point
                    ' carries a nonzero reaction.
                    If DS.Use_FS_PAS And Reaction(ibgThisWay) <> 0 Then
                        DS.bq = FS_Toe_MULTI_PAS(pt, FEMM, DS, Location, iAtELz(k),
                            qN, FEMM.RES.EL(FEMM.RES.bb(pt)), Reaction(ibgThisWay), iAtELz(ibgThisWay),
                            moment_ABOUT_iAt, soilCodes.Cases(ix).F_WaterDR,
                            soilCodes.Cases(ix).F_WaterRES, use_water_subroutine_top,
                            DS.br, DS.bs, FS_Localhost_Excavation,
                            FS_Localhost_step, showMessages, FeedbackInfo, use_waterELT, baseResistance, propertyDisplayObj, pa.ProjectInfo, 0)
                    End If
                ElseIf DS.Use_FS_PAS Then
                    ' i is set to the node midway between the last support and FEMM.RES.bb(pt).
                    ' For 7 and 12, Int(19) / 2 = 9.5, which CInt rounds to the even 10.
                    i = CInt(Int(iAtELz(k) + FEMM.RES.bb(pt)) / 2)
                    DS.bq =
                FS_Toe_MULTI_PAS_TOTAL _
                    (pt, FEMM, DS, Location, iAtELz(k), qN,
                     FEMM.RES.EL(FEMM.RES.bb(pt)), i, moment_ABOUT_iAt,
                     soilCodes.Cases(ix).F_WaterDR,
                     soilCodes.Cases(ix).F_WaterRES,
                     use_water_subroutine_top, DS.br, DS.bs,
                     FS_Localhost_Excavation, FS_Localhost_step, showMessages, FeedbackInfo, use_waterELT, baseResistance, propertyDisplayObj, pa.ProjectInfo)
                End If
                If DS.Use_FS_PAS And DS.Use_FS_ROT Then
                    DS.bm = Math.Min(DS.bq, DS.bn)
                    DS.bl = Math.Max(moment_ABOUT_iAt, outElevation)
                End If

                If DS.Use_FS_PAS And DS.Use_FS_ROT = False Then
                    DS.bm = DS.bq
                    DS.bl = moment_ABOUT_iAt
                End If

                If DS.Use_FS_PAS = False And DS.Use_FS_ROT Then
                    DS.bm = DS.bn
                    DS.bl = outElevation
                End If

                If DS.bm < 1 Then
                    DS.bk = True
                Else
                    DS.bk = False
                End If
            Catch ex22 As Exception
                DS.bm = 1
                DS.bk = True
            End Try

            ' Set_Value is given 0 for m and Vj from the bottom point to NodeCount(), and for qv
            ' from one node lower. A failure on qv is ignored.
            If flg_qu_leftWall = False Then
                Set_Value(0, iAtELz(ibgThisWay), FEMM.NodeCount(), m)
                Set_Value(0, iAtELz(ibgThisWay), FEMM.NodeCount(), Vj)
                Try
                    Set_Value(0, iAtELz(ibgThisWay) + 1, FEMM.NodeCount(), qv)

                Catch ex As Exception
                End Try
            End If

            ' The shear at both ends, the moment and the displacement for every node are stored
            ' into FEMM's stage column pt.
            For i = 0 To FEMM.NodeCount()
                FEMM.RES.ShearI(i, pt) = qv(i)
                FEMM.RES.ShearJ(i, pt) = Vj(i)
                FEMM.RES.Moment(i, pt) = m(i)
                FEMM.DisplacementDx(i, pt) = qps(i)
            Next i

            ' k is recounted as the number of active supports in stage pt on any wall, minus one.
            ' When that exceeds the upper bound of the merged nodes, each node's reaction is
            ' handed out again in equal shares to every support listed in its iarr row. For
            ' example, a reaction of 12 at a node with three supports (j11 = 2) gives 4 to each.
            iEnd = i11.GetUpperBound(0)
            k = -1
            For i = 0 To MyWall_strutter.Count - 1
                If MyWall_strutter(i).IsActive(pt) Then
                    k += 1
                End If
            Next
            If k > iEnd Then
                For i = 0 To iEnd
                    outElevation = FEMM.RES.EL(iAtELz(i))
                    For ii = 0 To j11(i)
                        moment_ABOUT_iAt = Reaction(i) / (j11(i) + 1)
                        Place_SupportReaction(pt, MyWall_strutter(CInt(iarr(i, ii))), FEMM.Spacing, moment_ABOUT_iAt, Location, w, showMessages, FeedbackInfo, ElevationLimit, propertyDisplayObj, pa.ProjectInfo)
                    Next
                Next
            End If
        End If

    End Sub

End Module
