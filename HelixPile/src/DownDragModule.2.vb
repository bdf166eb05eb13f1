Partial Module DownDragModule


#Region "Initialization"

    ''' <summary>
    ''' Shared routines that turn the shaft friction at one stress point into down-drag line loads.
    ''' GenerateDownDragLoads picks the length L_DOWN from the head node that the loads cover, and
    ''' the node IAT where it ends. PassDownDragFromShaftResistance fills PdownDrag.
    ''' GenerateTrapezoidalLoadListForDownDrag spreads PdownDrag over the segments above that
    ''' length. UnifiedMethod repeats these steps with pile analyses until the tip check settles.
    ''' Every distance is the straight-line distance of a node from node 0.
    ''' </summary>
    Public Class DownDragLoadCalculator

#Region "Add down drag"
        ''' <summary>
        ''' Copies tf_shaft into tf_down, then sets PdownDrag(H) for the segment ending at node H to
        ''' 2*(tf_down(H)*PER(H) + tf_down(H-1)*PER(H-1)). For example, tf 1 and 2 with PER 3 and 4
        ''' at nodes 0 and 1 give 2*(2*4 + 1*3) = 22. tf_down, PER, X, Y and Z must reach at least
        ''' the upper bound of tf_shaft. It must run before the load list is built, because that
        ''' list reads PdownDrag.
        ''' </summary>
        Public Shared Sub PassDownDragFromShaftResistance(ByRef disp As MOD_HelicalPileResults.StressPoint)
            Dim uppb As Integer = disp.tf_shaft.GetUpperBound(0)
            Dim Ldown(uppb) As Double

            For H = 0 To uppb
                disp.tf_down(H) = disp.tf_shaft(H)
                Ldown(H) = Math.Sqrt((disp.X(H) - disp.X(0)) ^ 2 + (disp.Y(H) - disp.Y(0)) ^ 2 + (disp.Z(H) - disp.Z(0)) ^ 2)
            Next

            ' A fresh array replaces any earlier values, and PdownDrag(0) stays 0, so the first
            ' segment's load starts at zero.
            disp.PdownDrag = New Double(uppb) {}
            For H = 1 To uppb
                disp.PdownDrag(H) = 2 * (disp.tf_down(H) * disp.PER(H) + disp.tf_down(H - 1) * disp.PER(H - 1))
            Next

        End Sub
        ''' <summary>
        ''' Returns an empty group for AnalysisNone, and also when no node lies at or below the
        ''' neutral-zone elevation. In that second case DownDrag_IAT keeps the caller's value. In
        ''' every other case DownDrag_IAT receives IAT, which stays -1 for a fixed depth. For a
        ''' failed global-settlement search IAT is 0 or less, so L_DOWN stays 0.
        ''' </summary>
        Public Shared Function GenerateDownDragLoads(ByRef nset As DownDragAnalysisSettings, ByRef disp As MOD_HelicalPileResults.StressPoint, ByVal DoAdjustSprings As Boolean,
                    ByRef DownDrag_IAT As Integer,
            ByRef uliti As MOD_HelicalPileResults.HelicalPileResults, ByRef Node_ As Integer, ByRef PY_ As PileAnalysisModule4.PileAnalyzer, ByRef NPseries_ As SummaryTableBuilder.DesignSection, ByRef GWT As MOD_Helical.Helical_Pile, ByRef HS_ As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef LoadGroupLoadCase As Loads.LoadGroup, ByRef AllLoadGroups As SummaryTableBuilder.LoadCalculator, ByRef Den As SoilCodeDefaults.SoilCodeSet, ByRef AllLoadCases As CountryLookup.ProjectModel) As SummaryTableBuilder.LoadCalculator
            ' Stays 0 when no branch assigns it, for example for an ANALYSIS_TYPE outside the
            ' three constants.
            Dim L_DOWN As Double

            Dim drag_group As New SummaryTableBuilder.LoadCalculator
            Dim IAT As Integer = -1
            Select Case nset.ANALYSIS_TYPE
                Case DownDragAnalysisSettings.AnalysisNone
                    'nothing to do
                    Return drag_group
                Case DownDragAnalysisSettings.AnalysisNeutralZone
                    Select Case nset.NeutralZoneDefinition
                        Case DownDragAnalysisSettings.NeutralZoneFixedDepth
                            L_DOWN = nset.Depth
                        Case DownDragAnalysisSettings.NeutralZoneFromElevation

                            Dim Down_drag_location As Integer = -1
                            ' Node 0 is skipped, so the first node after the head whose Z is at or
                            ' below NeutralZoneElevation becomes the end of the down-drag length.
                            For H = 1 To disp.Z.GetUpperBound(0)
                                If disp.Z(H) <= nset.NeutralZoneElevation Then
                                    Down_drag_location = H
                                    Exit For
                                End If
                            Next
                            If Down_drag_location < 0 Then
                                Return drag_group
                            Else
                                ' Straight-line distance from the head node, the same measure the
                                ' load list uses. For example, node 0 at (0,0,10) and the found
                                ' node at (3,0,6) give sqrt(9+16) = 5.
                                L_DOWN = Math.Sqrt((disp.X(Down_drag_location) - disp.X(0)) ^ 2 + (disp.Y(Down_drag_location) - disp.Y(0)) ^ 2 + (disp.Z(Down_drag_location) - disp.Z(0)) ^ 2)
                                IAT = Down_drag_location

                            End If
                    End Select
                Case DownDragAnalysisSettings.AnalysisGlobalSettlement
                    ' UnifiedMethod reads dz_soil from uliti.StressPoints(Node_), so user-defined
                    ' settlement reaches it only when disp is that same stress point.
                    SetGlobalSettlement(nset, disp)

                    IAT = UnifiedMethod(uliti, Node_, nset.InitialDepth, PY_, NPseries_, GWT, HS_, LoadGroupLoadCase, AllLoadGroups, Den, AllLoadCases)
                    ' Zero and -1 are both treated as no result, and L_DOWN keeps 0.
                    If IAT > 0 Then
                        L_DOWN = Math.Sqrt((disp.X(IAT) - disp.X(0)) ^ 2 + (disp.Y(IAT) - disp.Y(0)) ^ 2 + (disp.Z(IAT) - disp.Z(0)) ^ 2)
                    End If
            End Select
            DownDrag_IAT = IAT
            'generate load group
            drag_group = GenerateTrapezoidalLoadGroupForDownDrag(disp, L_DOWN)
            ' Springs are reduced only when a node index exists, so a fixed-depth neutral zone
            ' (IAT = -1) never changes them.
            If (DoAdjustSprings) And (IAT > 0) Then
                AdjustShaftSpringsForDownDrag(disp, IAT)
            End If

            ' The group returned is the one built here, after any spring adjustment.
            drag_group = GenerateTrapezoidalLoadGroupForDownDrag(disp, L_DOWN)

            Return drag_group

        End Function
        ''' <summary>
        ''' Passes the P arrays of the compression and tension axial springs at nodes 1 to
        ''' DownDrag_IAT to Array_Multiply with factor rr. Node 0 and the nodes below DownDrag_IAT
        ''' are left unchanged. The change is made in place. UnifiedMethod restores springs only
        ''' from its own copies p1 and r1.
        ''' </summary>
        Public Shared Sub AdjustShaftSpringsForDownDrag(ByRef disp As MOD_HelicalPileResults.StressPoint, ByRef DownDrag_IAT As Integer)
            Const rr As Double = 1 - kINCREMENT_FORCE
            ' An index of zero or less leaves all springs untouched.
            If DownDrag_IAT > 0 Then
                For H = 1 To DownDrag_IAT
                    'adjust spring response
                    Array_Multiply(disp.AxialSpring(H).P, rr)
                    Array_Multiply(disp.AxialSpringTension(H).P, rr)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Never returns Nothing. When there is no load, the caller gets an empty calculator, and
        ''' UnifiedMethod checks that through Segments.Count. When loads exist, the same list items
        ''' are added to both Segments and StageSegments.
        ''' </summary>
        Public Shared Function GenerateTrapezoidalLoadGroupForDownDrag(ByRef disp As MOD_HelicalPileResults.StressPoint, ByRef L_Down As Double) As SummaryTableBuilder.LoadCalculator
            Dim lg As New SummaryTableBuilder.LoadCalculator
            Dim lgx As New List(Of Loads.StagedLoad)
            lgx = GenerateTrapezoidalLoadListForDownDrag(disp, L_Down)
            If lgx IsNot Nothing Then
                lg.Segments.AddRange(lgx)
                lg.StageSegments.AddRange(lgx)
            End If
            Return lg
        End Function
        ''' <summary>
        ''' Builds one trapezoidal load for each segment from node 0 down to startIndex. Each end
        ''' intensity is PdownDrag at that node divided by the segment length. For example, a
        ''' segment from 2 to 4 (dx = 2) with PdownDrag 10 and 22 gives Qzs = 5 and Qzf = 11.
        ''' Returns Nothing when startIndex is 0 or less.
        ''' </summary>
        Public Shared Function GenerateTrapezoidalLoadListForDownDrag(ByRef disp As MOD_HelicalPileResults.StressPoint, ByRef L_Down As Double) As List(Of Loads.StagedLoad)

            Dim uppb As Integer = disp.tf_shaft.GetUpperBound(0)
            Dim Ldown(uppb) As Double

            For H = 0 To uppb
                Ldown(H) = Math.Sqrt((disp.X(H) - disp.X(0)) ^ 2 + (disp.Y(H) - disp.Y(0)) ^ 2 + (disp.Z(H) - disp.Z(0)) ^ 2)
            Next
            'down drag
            'skin friction

            'find first depth less than or equal to L_Down
            Dim startIndex As Integer
            startIndex = Find_StartPointInX(Ldown, L_Down)

            ' A start index of zero or below yields no loads, and the caller receives Nothing.
            If startIndex <= 0 Then
                Return Nothing
            End If
            Dim DLOADS As List(Of Loads.StagedLoad) = New List(Of Loads.StagedLoad)
            Dim dx As Double

            For h = 1 To startIndex
                Dim Dl As New Loads.StagedLoad
                Dl.IsSameAllStages = True
                ' After ResetStages(0), only slot 0 of Li, Lf, Qzs and Qzf is filled.
                Dl.ResetStages(0)
                Dl.Li(0) = Ldown(h - 1)
                Dl.Lf(0) = Ldown(h)

                ' If two consecutive nodes are the same distance from node 0, dx is 0, and the
                ' Double divisions give Infinity or NaN instead of raising an exception.
                dx = Ldown(h) - Ldown(h - 1)
                Dl.Qzs(0) = disp.PdownDrag(h - 1) / (dx)
                Dl.Qzf(0) = disp.PdownDrag(h) / (dx)

                Dl.LoadIsULT = True
                ' The name is cDown_Drag_Load_at followed by the node index h.
                Dl.name = cDown_Drag_Load_at & h
                Dl.Type = Loads.enLoadType.LateralStrain_SoilMaterial

                ' Segments with zero intensity at both ends are dropped, so the list can come back
                ' empty, which is different from Nothing.
                If (Dl.Qzs(0) <> 0) Or (Dl.Qzf(0) <> 0) Then
                    DLOADS.Add(Dl)
                End If
            Next


            Return DLOADS
        End Function
#End Region

        ''' <summary>
        ''' Searches for the neutral-zone node. The first trial depth is the larger of NdragDepth
        ''' and Lfree + kINCREMENT_Depth_Imperial. Each of up to 45 trials rebuilds the down-drag
        ''' from the latest shaft friction and reruns the analysis with it. The trial then compares
        ''' the tip-plate P-y value at the settled displacement against PaxialBot near the tip. It
        ''' moves the depth down by INC, or doubles INC and moves it up, until the two agree within
        ''' tolerance. Returns IAT on success, and -1 when the lookup fails or all trials are used.
        ''' </summary>
        Public Shared Function UnifiedMethod(ByRef uliti As MOD_HelicalPileResults.HelicalPileResults, ByRef Node_ As Integer, ByRef NdragDepth As Double, ByRef PY_ As PileAnalysisModule4.PileAnalyzer, ByRef NPseries_ As SummaryTableBuilder.DesignSection, ByRef GWT As MOD_Helical.Helical_Pile, ByRef HS_ As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef LoadGroupLoadCase As Loads.LoadGroup, ByRef AllLoadGroups As SummaryTableBuilder.LoadCalculator, ByRef Den As SoilCodeDefaults.SoilCodeSet, ByRef AllLoadCases As CountryLookup.ProjectModel) As Integer
            Dim IAT As Integer, DownDrag As Double = NdragDepth
            ' For example, Lfree 10 with NdragDepth 4 starts the search at 11.
            DownDrag = Math.Max(DownDrag, GWT.Lfree + kINCREMENT_Depth_Imperial) 'not less than Lfree
            IAT = FindIatDepth(uliti.StressPoints(Node_), DownDrag)
            Dim uppbnd As Integer = uliti.StressPoints(Node_).Z.GetUpperBound(0), ShaftDisps(uppbnd) As Double, TipDisp(uppbnd) As Double
            Dim p1(uppbnd) As MOD_HelicalPileResults.PYresponse, r1(uppbnd) As MOD_HelicalPileResults.PYresponse
            Dim I As Integer, WORK1 As Double, WORK2 As Double, T_C_O_N(uppbnd) As Double, DIFFAT2 As Double, S1 As Double
            For I = 0 To uppbnd
                ' Soil settlement of each node relative to the last node, used later to add the
                ' soil movement at IAT.
                ShaftDisps(I) = uliti.StressPoints(Node_).dz_soil(I) - uliti.StressPoints(Node_).dz_soil(uppbnd)
                TipDisp(I) = uliti.StressPoints(Node_).PYpileRES(I).DZ - uliti.StressPoints(Node_).PYpileRES(uppbnd).DZ

                ' Backups of the axial springs, copied back after every analysed trial so that
                ' each trial starts from the same springs.
                PileResultCopier.CopyPYresponse(uliti.StressPoints(Node_).AxialSpring(I), p1(I))
                PileResultCopier.CopyPYresponse(uliti.StressPoints(Node_).AxialSpringTension(I), r1(I))

                'distance to first node

                T_C_O_N(I) = Math.Sqrt((uliti.StressPoints(Node_).X(I) - uliti.StressPoints(Node_).X(0)) ^ 2 + (uliti.StressPoints(Node_).Y(I) - uliti.StressPoints(Node_).Y(0)) ^ 2 + (uliti.StressPoints(Node_).Z(I) - uliti.StressPoints(Node_).Z(0)) ^ 2)
            Next

            Dim K As Integer = 45
            Dim RATIO As Double = kINCREMENT_FORCE
            ' A positive Tolerance is divided by 20. For example, 0.2 gives 0.01, and with S1 =
            ' 500 the value passed to VAL_IsWithinTolerance is 5.
            If HS_.DownDragSettings.Tolerance > 0 Then
                RATIO = HS_.DownDragSettings.Tolerance / 20
            End If
            Dim INC As Double = RS_Settlement_Increment
            ' The depth step is RS_Settlement_Increment (3) unless UnitSystem exceeds 1, in which
            ' case it is 1.
            If CountryLookup.GeneralInfo().UnitSystem > 1 Then
                INC = kINCREMENT_Depth_Imperial
            End If

            ' Analysis without down-drag loads, which supplies the tf_shaft that the first trial
            ' turns into PdownDrag.
            Call PY_.PerformLateralAnalysisOneStage(Node_, 0, True, NPseries_, GWT, HS_, uliti, LoadGroupLoadCase, AllLoadGroups, Den.Cases(0).F_RES, Nothing, -1, False, Nothing, AllLoadCases, True, 0)

            For I = 1 To K
                Dim LoadGPsingleload As New SummaryTableBuilder.LoadCalculator

                ' Must precede the load build, because each trial's loads come from the tf_shaft
                ' of the previous analysis.
                PassDownDragFromShaftResistance(uliti.StressPoints(Node_)) 'put first

                LoadGPsingleload = GenerateTrapezoidalLoadGroupForDownDrag(uliti.StressPoints(Node_), DownDrag)

                ' No loads at this depth: the depth moves down by INC, and IAT is not recomputed
                ' in this branch.
                If LoadGPsingleload Is Nothing Then
                    DownDrag += INC
                ElseIf LoadGPsingleload.Segments.Count = 0 Then
                    DownDrag += INC
                Else

                    Call PY_.PerformLateralAnalysisOneStage(Node_, 0, True, NPseries_, GWT, HS_, uliti, LoadGroupLoadCase, AllLoadGroups, Den.Cases(0).F_RES, LoadGPsingleload, IAT, False, Nothing, AllLoadCases, True, 0)

                    ' WORK1 is the pile's axial displacement at IAT relative to the tip node.
                    ' WORK2 adds the soil settlement at IAT, also relative to the tip.
                    WORK1 = uliti.StressPoints(Node_).PYpileRES(IAT).DZ - uliti.StressPoints(Node_).PYpileRES(uppbnd).DZ
                    WORK2 = ShaftDisps(IAT) + WORK1
                    ' S1 is taken from the node just above the last one.
                    S1 = uliti.StressPoints(Node_).PYpileRES(uppbnd - 1).PaxialBot
                    ' Reads the tip plate's P at displacement WORK2 into DIFFAT2. If that lookup
                    ' fails, the search ends with -1.
                    If Find_VALatX(uliti.MyTipPlate.MyPY(Node_).y, uliti.MyTipPlate.MyPY(Node_).P, WORK2, DIFFAT2, 0) Then
                        If VAL_IsWithinTolerance(DIFFAT2, S1, S1 * RATIO) = True Then
                            For J = 0 To uppbnd
                                PileResultCopier.CopyPYresponse(p1(J), uliti.StressPoints(Node_).AxialSpring(J))
                                PileResultCopier.CopyPYresponse(r1(J), uliti.StressPoints(Node_).AxialSpringTension(J))
                            Next
                            Return IAT
                        Else
                            For J = 0 To uppbnd
                                PileResultCopier.CopyPYresponse(p1(J), uliti.StressPoints(Node_).AxialSpring(J))
                                PileResultCopier.CopyPYresponse(r1(J), uliti.StressPoints(Node_).AxialSpringTension(J))
                            Next
                            ' A tip P above S1 moves the depth down by INC. Otherwise INC doubles
                            ' and the depth moves up by the new INC. For example, depth 20 with
                            ' INC 3 becomes 14 with INC 6, and the larger step then stays for
                            ' later moves.
                            If DIFFAT2 > S1 Then
                                DownDrag += INC
                            Else
                                INC *= 2
                                DownDrag += -INC
                            End If
                            ' Can return -1 when the new depth lies beyond the last node.
                            IAT = FindIatDepth(uliti.StressPoints(Node_), DownDrag)
                        End If
                    Else
                        Return -1
                    End If
                End If
            Next

            'not converged
            Return -1


        End Function
        ''' <summary>
        ''' Returns the first node K of 1 or more whose straight-line distance from node 0 is at
        ''' least DownDrag, or -1 when none reaches it. For example, distances 0, 2, 4, 6 with
        ''' DownDrag 3 give 2. A depth of 0 or less gives 1, because node 0 is never returned.
        ''' </summary>
        Public Shared Function FindIatDepth(ByRef uliti As MOD_HelicalPileResults.StressPoint, ByRef DownDrag As Double) As Integer

            Dim L_ As Double
            For K = 1 To uliti.Z.GetUpperBound(0)
                L_ = Math.Sqrt((uliti.X(K) - uliti.X(0)) ^ 2 + (uliti.Y(K) - uliti.Y(0)) ^ 2 + (uliti.Z(K) - uliti.Z(0)) ^ 2)
                If L_ >= DownDrag Then
                    Return K
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Only SettlementUserDefined acts. Any other mode, including SettlementAutomatic, leaves
        ''' dz_soil as it is.
        ''' </summary>
        Public Shared Sub SetGlobalSettlement(ByRef nset As DownDragAnalysisSettings, ByRef disp As MOD_HelicalPileResults.StressPoint)
            'this will assign to disp.SoilSettlement() when the settlement is user defined

            Dim iMode As Integer
            iMode = nset.SettlementMode
            If iMode = DownDragAnalysisSettings.SettlementUserDefined Then
                SetGlobalSettlementUser(nset, disp)
            End If

        End Sub
        ''' <summary>
        ''' Interpolates the user's settlement curve at each node's distance from node 0 and writes
        ''' the result to dz_soil. Nodes where Find_VALatX fails keep their previous value. A
        ''' Nothing or empty point list changes nothing.
        ''' </summary>
        Public Shared Sub SetGlobalSettlementUser(ByRef nset As DownDragAnalysisSettings, ByRef disp As MOD_HelicalPileResults.StressPoint)
            If nset.SettlementPoints Is Nothing Then Exit Sub
            If nset.SettlementPoints.Count = 0 Then Exit Sub

            'first get the Length to each node
            Dim uppb As Integer = disp.Z.GetUpperBound(0), Ldown(uppb) As Double
            For H = 0 To uppb
                Ldown(H) = Math.Sqrt((disp.X(H) - disp.X(0)) ^ 2 + (disp.Y(H) - disp.Y(0)) ^ 2 + (disp.Z(H) - disp.Z(0)) ^ 2)
            Next
            'load depth vs settlement
            Dim uppbnd As Integer = nset.SettlementPoints.Count - 1, ypt(uppbnd) As Double, xpt(uppbnd) As Double
            ' X of each point is the distance along the pile, used as the lookup abscissa, and Y
            ' is the settlement.
            For I = 0 To uppbnd
                ypt(I) = nset.SettlementPoints(I).Y
                xpt(I) = nset.SettlementPoints(I).X
            Next

            Dim RES As Double
            For I = 0 To uppb
                If Find_VALatX(xpt, ypt, Ldown(I), RES, 0) = True Then
                    disp.dz_soil(I) = RES
                End If
            Next

        End Sub

    End Class

#End Region


End Module
