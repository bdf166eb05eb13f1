Partial Module WalerAnalysis

    Partial Public Class Waler


        ''' <summary>
        ''' <para>Passes Axial Loads from a Strut or Raker on to the side walls
        ''' </para>
        ''' </summary>
        Private Sub AddAxialWalerLoadBaseStart(ByRef i As Integer, ByRef XSect As CountryLookup.ProjectModel, ByRef DSect As List(Of Waler), ByRef Wal As Waler, ByRef W2_PlanAngleRAD As Double, ByRef tempDistUpto As Integer, ByRef iStartWaler As Boolean)
            ' Clamps the stage so a connected waler with fewer stored stages reuses its last one.
            Dim nn = Math.Min(i, Wal.IsActive.GetUpperBound(0))
            Dim PP = Wal.GetHorizontalAngleRAD(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, False)
            PP += BinaryResources.GetDouble(12) 'add intial rotation to get angle in correct coordinate system
            Dim ub = Wal.Results.CoordX.GetUpperBound(0)

            Dim AXIAL As Double
            Dim W2_PlanNodes As List(Of NodeTools.Node) = Wal.GetStartEndNodes(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, DSect, True)
            Dim StartEndNodes As List(Of NodeTools.Node) = Wal.GetStartEndNodes(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, DSect, True, True, XSect)
            Dim W2_PlanNodesX As List(Of NodeTools.Node) = GetStartEndNodes(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, DSect, True)
            Dim StartEndNodesX As List(Of NodeTools.Node) = GetStartEndNodes(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, DSect, True, True, XSect)


            Dim IntersectStart As Boolean

            If Not HasExtensionStart(DSect) Then
                If Wal.WalesMatchW2PlanNodesOnStart(Me) Then
                    'determine which end of the extension the is closest to wall motion
                    Dim l = Node_DistancePlan(W2_PlanNodesX(0), W2_PlanNodes(0))
                    Dim r = Node_DistancePlan(W2_PlanNodesX(0), W2_PlanNodes(1))

                    If l < r Then
                        ' The nearer end of the connected waler decides the value: VJ at its first
                        ' point, or the negated VI at its last point.
                        AXIAL = Wal.Results.RES(nn).VJ(0)
                    Else
                        AXIAL = -Wal.Results.RES(nn).VI(ub)
                    End If
                    IntersectStart = True
                End If
            End If

            If Not HasExtensionEnd(DSect) Then
                If Wal.WalesMatchW2PlanNodesOnEnd(Me) Then
                    'determine which end of the extension the is closest to wall motion
                    Dim l = Node_DistancePlan(W2_PlanNodesX(1), W2_PlanNodes(0))
                    Dim r = Node_DistancePlan(W2_PlanNodesX(1), W2_PlanNodes(1))
                    If l < r Then
                        AXIAL = Wal.Results.RES(nn).VJ(0)
                    Else
                        AXIAL = -Wal.Results.RES(nn).VI(ub)
                    End If
                    ' Set by an end match as well, so the later corner-pin pass treats either end
                    ' match alike.
                    IntersectStart = True
                End If
            End If


            If Not IntersectStart Then
                'get line which builds the wall
                'first get the angle of the wall in the plan
                Dim WallAngle = FindAnglefromX(W2_PlanNodes(0), W2_PlanNodes(1))


                Dim intPt As New NodeTools.Node(False)
                Dim intPt1 As New NodeTools.Node(False)
                Dim IsNull As Boolean = VectorLineSegmentIntersect(W2_PlanNodes(0), WallAngle, W2_PlanNodesX(0), W2_PlanNodesX(1), intPt, False)
                If IsNull Then
                    Dim Length As Double
                    If NodesMatchPlan(W2_PlanNodes(0), intPt, True) Then
                        Length = Node_DistancePlan(W2_PlanNodesX(0), intPt)
                        intPt1 = W2_PlanNodes(0)
                    ElseIf NodesMatchPlan(W2_PlanNodes(1), intPt, True) Then
                        Length = Node_DistancePlan(W2_PlanNodesX(0), intPt)
                        intPt1 = W2_PlanNodes(0)
                    Else
                        Call VectorLineSegmentIntersect(W2_PlanNodes(0), WallAngle, StartEndNodesX(0), StartEndNodesX(1), intPt, False)
                        'horizontal delta(X)
                        Length = Node_DistancePlan(StartEndNodesX(0), intPt)
                        intPt1 = StartEndNodes(0)
                    End If
                    tempDistUpto = Find_iAtX(Length)
                    ' Capped at the last span length so Find_iAtX stays inside the connected
                    ' waler.
                    Length = Math.Min(Node_DistancePlan(intPt, intPt1), Wal.Results.SpanLength(Wal.Results.SpanLength.GetUpperBound(0)))
                    Dim tempi = Wal.Find_iAtX(Length)
                    ' VJ minus VI at one point is the jump in axial force across that point of the
                    ' connected waler.
                    AXIAL = Wal.Results.RES(nn).VJ(tempi) - Wal.Results.RES(nn).VI(tempi)
                Else
                    Dim WallAngle1 = FindAnglefromX(W2_PlanNodes(1), W2_PlanNodes(0))

                    'these walls are parallel, using line to end point for tolerance incase the walls are not quite parallel
                    If VectorLineSegmentIntersect(W2_PlanNodes(0), WallAngle1, W2_PlanNodesX(0), W2_PlanNodesX(1), intPt, False) Then
                        Dim Length1 As Double
                        If NodesMatchPlan(W2_PlanNodes(0), intPt, True) Then
                            Length1 = Node_DistancePlan(W2_PlanNodesX(0), intPt)
                            intPt1 = W2_PlanNodes(0)
                        ElseIf NodesMatchPlan(W2_PlanNodes(1), intPt, True) Then
                            Length1 = Node_DistancePlan(W2_PlanNodesX(0), intPt)
                            intPt1 = W2_PlanNodes(0)
                        Else
                            Call VectorLineSegmentIntersect(W2_PlanNodes(0), WallAngle1, StartEndNodesX(0), StartEndNodesX(1), intPt, False)
                            'starting lateral location of waler
                            Length1 = Node_DistancePlan(StartEndNodesX(0), intPt)
                            intPt1 = StartEndNodes(0)
                        End If
                        ' tempDistUpto is ByRef, so the caller receives the index found here. The
                        ' end-match paths leave the caller's value as passed.
                        tempDistUpto = Find_iAtX(Length1)
                        Dim Length = Math.Min(Node_DistancePlan(intPt, intPt1), Wal.Results.SpanLength(Wal.Results.SpanLength.GetUpperBound(0)))
                        Dim tempi = Wal.Find_iAtX(Length)
                        AXIAL = Wal.Results.RES(nn).VJ(tempi) - Wal.Results.RES(nn).VI(tempi)
                    End If
                End If
            End If

            ' Runs only after an end match and replaces any AXIAL found above.
            If iStartWaler And IntersectStart Then
                'this pass checks for walers which are only connected to side walls via its ends, which evade it being found
                'search vertical walers for any which match up to the end of the bar 
                If Wal.StartFixPointType > 0 And Wal.StartWalerIndex >= 0 Then
                    Dim Length = Wal.ReturnCornerPointPinDistanceFromStart(Wal.StartFixPointType, XSect)
                    Dim HIndex = Wal.Find_iAtX(Length)
                    ' The pin point must not be the last point, because the next index is read.
                    Dim VIndex = HIndex + 1
                    AXIAL = Wal.Results.RES(nn).VI(VIndex) - Wal.Results.RES(nn).VJ(HIndex)
                End If
            End If
            ' Takes the component of the connected waler's axial force along this waler. Equal
            ' angles pass it in full, and a right angle passes nothing. The sign is negated here
            ' but not in the END routine.
            Dim AX_Stress = -AXIAL * Math.Cos(W2_PlanAngleRAD - PP)

            ' Applied from tempDistUpto to the last point, so only the part of this waler beyond
            ' the connection carries the force.
            AddForceToAxialFromJnode(i, tempDistUpto, AX_Stress)


        End Sub

        ''' <summary>
        ''' <para>Passes Axial Loads from a Strut or Raker on to the side walls
        ''' </para>
        ''' </summary>
        Private Sub AddAxialWalerLoadBaseEND(ByRef i As Integer, ByRef XSect As CountryLookup.ProjectModel, ByRef DSect As List(Of Waler), ByRef Wal As Waler, ByRef W2_PlanAngleRAD As Double, ByRef tempDistUpto As Integer, ByRef iStartWaler As Boolean)
            Dim AX_Stress As Double
            Dim AXIAL As Double
            Dim nn = Math.Min(i, Wal.IsActive.GetUpperBound(0))

            Dim PP = Wal.GetHorizontalAngleRAD(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, False)
            PP += BinaryResources.GetDouble(12) 'add intial rotation to get angle in correct coordinate system
            Dim ub = Wal.Results.CoordX.GetUpperBound(0)

            Dim JI As Integer
            Dim W2_PlanNodes As List(Of NodeTools.Node) = Wal.GetStartEndNodes(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, DSect, True)
            Dim StartEndNodes As List(Of NodeTools.Node) = Wal.GetStartEndNodes(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, DSect, True, True, XSect)
            Dim W2_PlanNodesX As List(Of NodeTools.Node) = GetStartEndNodes(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, DSect, True)


            Dim TF As Boolean
            Dim IntersectFound As Boolean
            If Not HasExtensionStart(DSect) Then
                If Wal.WalesMatchW2PlanNodesOnStart(Me) Then
                    If Wal.HasExtensionEnd(DSect) = False And Wal.HasExtensionStart(DSect) = False Then
                        JI = 0
                        Dim l = Node_DistancePlan(W2_PlanNodesX(0), W2_PlanNodes(0))
                        Dim r = Node_DistancePlan(W2_PlanNodesX(0), W2_PlanNodes(1))
                        If r < l Then
                            JI = Wal.Results.RES(nn).VI.GetUpperBound(0)
                            AXIAL = Wal.Results.RES(nn).VI(JI)
                        Else
                            AXIAL = Wal.Results.RES(nn).VJ(JI)
                        End If

                        TF = True
                    End If
                End If
            End If


            ' Holds the point where the force lands. It is reset below before use.
            Dim IU = 0
            If Not HasExtensionEnd(DSect) Then
                If Wal.WalesMatchW2PlanNodesOnEnd(Me) Then
                    IU = ub
                    JI = 0
                    If Wal.HasExtensionEnd(DSect) = False And Wal.HasExtensionStart(DSect) = False Then
                        Dim l = Node_DistancePlan(W2_PlanNodesX(1), W2_PlanNodes(0))
                        Dim r = Node_DistancePlan(W2_PlanNodesX(1), W2_PlanNodes(1))

                        If r < l Then
                            JI = Wal.Results.RES(nn).VJ.GetUpperBound(0)
                            AXIAL = Wal.Results.RES(nn).VI(JI)
                        Else
                            AXIAL = Wal.Results.RES(nn).VJ(JI)
                        End If
                        TF = True
                    End If
                End If
            End If


            ' This overwrites any IU set above, so the end-match paths write to this waler's last
            ' point.
            IU = Results.CoordX.GetUpperBound(0)
            If TF = False Then
                'not been found yet
                'get line which builds the wall
                'first get the angle of the wall in the plan
                Dim WallAngle = FindAnglefromX(W2_PlanNodes(0), W2_PlanNodes(1))
                Dim StartEndNodesX As List(Of NodeTools.Node) = GetStartEndNodes(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, DSect, True, True, XSect)
                'intersect with the side walls
                Dim intPt As New NodeTools.Node(False)
                Dim intPt1 As New NodeTools.Node(False)
                Dim DidNotIntersect As Boolean = VectorLineSegmentIntersect(StartEndNodes(0), WallAngle, StartEndNodesX(0), StartEndNodesX(1), intPt, False)

                If DidNotIntersect Then
                    Dim Length As Double
                    If NodesMatchPlan(W2_PlanNodes(0), intPt, True) Then
                        Length = Node_DistancePlan(W2_PlanNodesX(0), intPt)
                        intPt1 = W2_PlanNodes(0)
                    ElseIf NodesMatchPlan(W2_PlanNodes(1), intPt, True) Then
                        Length = Node_DistancePlan(W2_PlanNodesX(0), intPt)
                        intPt1 = W2_PlanNodes(0)
                    Else
                        Call VectorLineSegmentIntersect(W2_PlanNodes(0), WallAngle, StartEndNodesX(0), StartEndNodesX(1), intPt, False)
                        'horizontal delta(X)
                        Length = Node_DistancePlan(StartEndNodesX(0), intPt)
                        intPt1 = StartEndNodes(0)

                    End If
                    tempDistUpto = Find_iAtX(Length)    'get iatX using position of waler intersection with wall
                    Dim P_Dist = Node_DistancePlan(intPt, intPt1)
                    IU = tempDistUpto

                    Dim tempi1 = Wal.Find_iAtX(P_Dist)
                    AXIAL = Wal.Results.RES(nn).VJ(tempi1) - Wal.Results.RES(nn).VI(tempi1)
                    IntersectFound = True

                Else
                    'these walls are parallel, using line to end point for tolerance incase the walls are not quite parallel
                    Dim WallAngle1 = FindAnglefromX(W2_PlanNodes(1), W2_PlanNodes(0))

                    If VectorLineSegmentIntersect(W2_PlanNodes(0), WallAngle1, W2_PlanNodesX(0), W2_PlanNodesX(1), intPt, False) Then
                        Dim temp_dist As Double
                        If NodesMatchPlan(W2_PlanNodes(0), intPt, True) Then
                            temp_dist = Node_DistancePlan(W2_PlanNodesX(0), intPt)
                            intPt1 = W2_PlanNodes(0)

                        ElseIf NodesMatchPlan(W2_PlanNodes(1), intPt, True) Then
                            temp_dist = Node_DistancePlan(W2_PlanNodesX(0), intPt)
                            intPt1 = W2_PlanNodes(0)

                        Else
                            Call VectorLineSegmentIntersect(W2_PlanNodes(0), WallAngle1, StartEndNodesX(0), StartEndNodesX(1), intPt, False)
                            'starting lateral location of waler
                            temp_dist = Node_DistancePlan(StartEndNodesX(0), intPt)
                            intPt1 = StartEndNodes(0)
                        End If
                        tempDistUpto = Find_iAtX(temp_dist)
                        Dim P_Dist = Node_DistancePlan(intPt, intPt1)  'total plan distance from end of waler to outer most member deltaX
                        IU = tempDistUpto
                        Dim ii = Wal.Find_iAtX(P_Dist)
                        AXIAL = Wal.Results.RES(nn).VJ(ii) - Wal.Results.RES(nn).VI(ii)
                        IntersectFound = True
                    End If
                End If
            End If
            ' The corner-pin value is used only when no wall intersection was found.
            If iStartWaler And IntersectFound = False Then
                If Wal.EndFixPointType > 0 And Wal.EndWalerIndex >= 0 Then
                    Dim Length = Wal.ReturnCornerPointPinDistanceEndFromStart(Wal.EndFixPointType, Wal, XSect, False)
                    Dim Dirn = Wal.Find_iAtX(Length)
                    ' Reads the point after Dirn, so the pin must lie before the last point.
                    Dim tempZbarFinalV = Wal.Results.RES(nn).VJ(Dirn + 1)
                    Dim tempZbarFinalU = Wal.Results.RES(nn).VI(Dirn)
                    AXIAL = tempZbarFinalV - tempZbarFinalU
                End If
            End If

            AX_Stress = AXIAL * Math.Cos(W2_PlanAngleRAD - PP)
            ' When the intersection lands on the last point there are no later points to spread
            ' over, so only PJ there is set. Any other index spreads the force from IU onward.
            If IntersectFound Then
                Dim IU1 = Results.CoordX.GetUpperBound(0)
                If IU = IU1 Then
                    Results.RES(i).PJ(IU) = Results.RES(i).PI(IU) - AX_Stress
                Else
                    AddForceToAxialFromJnode(i, IU, AX_Stress)
                End If
            Else
                'only passing compressive force to the wall this is why its caped at zero on either end
                If StartWalerIndex < 0 Then
                    'this condition only applies to the first push of axial onto the wall
                    'the first wave of waler axial pushing on to the wall will have all residual wall axial force equal to zero
                    If ArraySum(Results.RES(i).PI) = 0 Then
                        AddForceToAxialFromJnode(i, 0, Math.Abs(AX_Stress))
                    Else
                        Results.RES(i).PJ(IU) = Results.RES(i).PI(IU) - AX_Stress
                    End If
                Else
                    Results.RES(i).PJ(IU) = Results.RES(i).PI(IU) - AX_Stress
                End If
            End If
        End Sub


        ''' <summary>
        ''' <para>Only used for rakers, works out the residual axial load in the </para>
        ''' </summary>
        Public Sub PassUnbalancedAxialLoadFromConnectedWalers(ByRef i As Integer, ByRef W2_List As List(Of Waler), ByRef WSubID As Integer, ByRef XSect As CountryLookup.ProjectModel)       'passes

            Dim rakerAngle = GetHorizontalAngleRAD(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, False)

            ' Skips a connection back to the member being processed.
            If StartWalerIndex >= 0 And StartWalerIndex <> WSubID Then
                'This is a raker check to apply the start of the raker being connected to an horizontal waler
                Dim nn = Math.Min(i, W2_List(StartWalerIndex).IsActive.GetUpperBound(0))
                Dim walerShear As Double
                Dim wp = W2_List(StartWalerIndex).GetHorizontalAngleRAD(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, False)
                wp = wp + BinaryResources.GetDouble(12) 'add intial rotation to get angle in correct coordinate system
                ' A shared start node reads VJ at the first point, otherwise VI at the last point.
                If StartNodeId() = W2_List(StartWalerIndex).StartNodeId() Then
                    walerShear = W2_List(StartWalerIndex).Results.RES(nn).VJ(0)
                Else
                    Dim ub = W2_List(StartWalerIndex).Results.CoordX.GetUpperBound(0)
                    walerShear = W2_List(StartWalerIndex).Results.RES(nn).VI(ub)
                End If
                ' Abs drops the sign of the waler force, so the start connection always adds a
                ' magnitude along the whole raker from point 0.
                Dim sinTheta = Math.Abs(walerShear * Math.Sin(rakerAngle - wp))
                AddForceToAxialFromJnode(i, 0, sinTheta)
            End If
            If EndWalerIndex >= 0 And EndWalerIndex <> WSubID Then
                'This is a raker end waler axial transfer
                Dim nn = Math.Min(i, W2_List(EndWalerIndex).IsActive.GetUpperBound(0))
                Dim walerShear As Double

                Dim wp = W2_List(EndWalerIndex).GetHorizontalAngleRAD(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, False)
                wp = wp + BinaryResources.GetDouble(12) 'add intial rotation to get angle in correct coordinate system
                If StartNodeId() = W2_List(EndWalerIndex).StartNodeId() Then
                    walerShear = W2_List(EndWalerIndex).Results.RES(nn).VJ(0)
                Else
                    Dim ub = W2_List(EndWalerIndex).Results.CoordX.GetUpperBound(0)
                    walerShear = W2_List(EndWalerIndex).Results.RES(nn).VI(ub)
                End If
                ' The end connection uses the cosine component rather than the sine, and it
                ' offsets only the raker's last point.
                Dim cosTheta = Math.Abs(walerShear * Math.Cos(rakerAngle - wp))
                Dim l = Results.CoordX.GetUpperBound(0)
                Results.RES(i).PJ(l) = Results.RES(i).PI(l) - cosTheta
            End If
        End Sub

        ''' <summary>
        ''' <para>Get's total extension at start of waler for EARTH PRESSURES INTERFACE ANGLE</para>
        ''' <para>deltaInterface</para>
        ''' </summary>
        Public Function GetExtensionStartLength(ByRef XSect As CountryLookup.ProjectModel, ByRef DSect As List(Of Waler)) As Double

            Dim W2_PlanNodes As List(Of NodeTools.Node) = GetStartEndNodes(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, DSect, False)
            Dim NodesX As List(Of NodeTools.Node) = GetStartEndNodes(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, DSect, True)

            ' With fewer than two extended nodes there is no extension, so the result is zero.
            If NodesX.Count > 1 Then
                ' Plan distance between the extended start node and the plain start node.
                GetExtensionStartLength = Node_DistancePlan(NodesX(0), W2_PlanNodes(0))
            Else
                GetExtensionStartLength = 0
            End If
        End Function

        ''' <summary>
        ''' <para>Get's total extension at end of waler for EARTH PRESSURES INTERFACE ANGLE</para>
        ''' <para>deltaInterface</para>
        ''' </summary>
        Public Function GetExtensionEndLength(ByRef XSect As CountryLookup.ProjectModel, ByRef DSect As List(Of Waler)) As Double

            Dim W2_PlanNodes As List(Of NodeTools.Node) = GetStartEndNodes(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, DSect, False)
            Dim NodesX As List(Of NodeTools.Node) = GetStartEndNodes(XSect.Nodes, XSect.Connectors, XSect.WallPerimeters, DSect, True)

            If NodesX.Count > 1 Then
                ' Plan distance between the extended end node and the plain end node.
                GetExtensionEndLength = Node_DistancePlan(NodesX(1), W2_PlanNodes(1))
            Else
                GetExtensionEndLength = 0
            End If
        End Function

        ''' <summary>
        ''' Adds AX_Stress to both PI and PJ at every point after StartIndex, but only to PJ at
        ''' StartIndex itself, so the step in axial force sits across that point. Example: ub = 3,
        ''' StartIndex = 1, AX_Stress = 5 gives PJ(1..3) + 5 and PI(2..3) + 5, while PI(0..1) is
        ''' unchanged. A zero force or a StartIndex past the last point changes nothing, and
        ''' StartIndex must not be negative because it indexes PJ directly.
        ''' </summary>
        Private Sub AddForceToAxialFromJnode(ByRef i As Integer, ByRef StartIndex As Integer, ByRef AX_Stress As Double)         'adds residual stress added as axial force in this analysis step
            If AX_Stress <> 0 Then
                Dim ub = Results.CoordX.GetUpperBound(0)
                If StartIndex <= ub Then
                    For j = StartIndex + 1 To ub
                        Results.RES(i).PJ(j) += AX_Stress
                        Results.RES(i).PI(j) += AX_Stress
                    Next
                    Results.RES(i).PJ(StartIndex) += AX_Stress
                End If
            End If

        End Sub

        Public Sub BalanceOutAxial(ByRef i As Integer)
            Dim j As Integer
            Dim ub = Results.CoordX.GetUpperBound(0)
            ' A negative final PJ is removed by shifting every PI and PJ up by its size. Example:
            ' PJ(ub) = -4 adds 4 everywhere, so PJ(ub) becomes 0. A non-negative end leaves all
            ' values unchanged.
            If Results.RES(i).PJ(ub) < 0 Then
                Dim R_R = Math.Abs(Results.RES(i).PJ(ub))
                For j = 0 To ub
                    Results.RES(i).PJ(j) += R_R
                    Results.RES(i).PI(j) += R_R
                Next
            End If

        End Sub

        Public Sub ReduceAxialForShearAlongWaler(ByRef i As Integer)
            ' Stage indices past the stored stages reuse the last stage.
            Dim nn = Math.Min(i, IsActive.GetUpperBound(0))
            'make sure there is some residual to begin with
            Dim ub = Results.CoordX.GetUpperBound(0)
            ' The end waler flag is set when PI at the last point exceeds PJ at the first point.
            ' This is the same test that makes AxialLoadingIsTowardsEnd return False.
            If Results.RES(nn).PI(ub) > Results.RES(nn).PJ(0) Then
                ReduceShearAlongWaler(nn, True, BinaryResources.GetDouble(9))
            Else
                ReduceShearAlongWaler(nn, False, BinaryResources.GetDouble(9))
            End If

        End Sub

        Public Function AxialLoadingIsTowardsEnd(ByRef i As Integer) As Boolean
            Dim nn = Math.Min(i, IsActive.GetUpperBound(0))
            Dim W2_BarIndex_N As Integer

            W2_BarIndex_N = Results.CoordX.GetUpperBound(0)
            'make sure there is some residual to begin with
            If Results.RES(nn).PI(W2_BarIndex_N) > Results.RES(nn).PJ(0) Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Function AxialLoadingIsTowardsStart(ByRef i As Integer) As Boolean
            Return AxialLoadingIsTowardsEnd(i) = False
        End Function

        'reduces shear load along the length of the wall
        Public Sub ReduceShearAlongWaler(ByRef i As Integer, ByRef IsEndWaler As Boolean, Optional ByVal PassType As Double = 1)
            Dim AX_Stress As Double
            'the idea for this is that structures such as braces or raker tend to only have a portion of their length sandwiched between a waler and the side wall
            'when the secondary members forces are passed onto the waler it is best to reduce it based on the total ground friction e.g stressRes = (Q_in-Q_out)*de_int_length(Interface bond Length)/l_tot)
            'reduces the shear load along the walers due to interface gound friction e.g for each waler the axial waler load taken by the ground due to friction of the length between it and the next fixed support is reduced over its length as (lengthAtX/totalLength)*Q_==>
            Dim j As Integer
            Dim ub = Results.CoordX.GetUpperBound(0)
            If PassType = BinaryResources.GetDouble(9) Then

                'reducing the value of residual cummlative lateral stress along the length due to ground friction shear connectedS to the side walls
                'flip the reducing tapered rectangle if coming into the excav from the opposite direction

                If Not IsEndWaler Then
                    For j = 1 To ub
                        ' Each segment's share is a factor times the summed end weights times the
                        ' segment length times tan of the scaled interface angle. Example: weights
                        ' 2 and 4 over a 0.5 long segment give factor * 6 * 0.5 * tan(...). A zero
                        ' deltaInterface makes tan zero, so no point is adjusted.
                        AX_Stress = BinaryResources.GetDouble(392) * (Results.RES(i).WeightJ(j - 1) + Results.RES(i).WeightI(j)) * (Results.SpanLength(j) - Results.SpanLength(j - 1)) * Math.Tan(deltaInterface * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        ' Walking from the start, each segment's friction is applied from point j
                        ' to the last point, so later points collect the sum of all earlier
                        ' segments.
                        AdjustAxial(i, j, ub, AX_Stress)
                    Next
                Else
                    Dim FromUpto = ub - 1
                    Dim FromStart = 0
                    Dim increment = -1
                    ' For an end waler the walk runs backwards from ub - 1 to 0 and each share
                    ' goes from point 0 up to j, mirroring the forward case. With ub = 0 neither
                    ' loop runs.
                    For j = FromUpto To FromStart Step increment
                        AX_Stress = BinaryResources.GetDouble(392) * (Results.RES(i).WeightJ(j + 1) + Results.RES(i).WeightI(j)) * (Results.SpanLength(j + 1) - Results.SpanLength(j)) * Math.Tan(deltaInterface * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        AdjustAxial(i, 0, j, AX_Stress)
                    Next
                End If
            Else

                If Not IsEndWaler Then
                    For j = 1 To ub
                        ' Any PassType other than GetDouble(9) negates the share, scales it by
                        ' PassType and uses GetDouble(17) in place of GetDouble(392), so the same
                        ' taper is applied with the opposite sign.
                        AX_Stress = -PassType * BinaryResources.GetDouble(17) * (Results.RES(i).WeightJ(j - 1) + Results.RES(i).WeightI(j)) * (Results.SpanLength(j) - Results.SpanLength(j - 1)) * Math.Tan(deltaInterface * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        AdjustAxial(i, j, ub, AX_Stress)
                    Next
                Else
                    Dim FromUpto = ub - 1
                    Dim FromStart = 0
                    Dim increment = -1
                    For j = FromUpto To FromStart Step increment
                        AX_Stress = -PassType * BinaryResources.GetDouble(17) * (Results.RES(i).WeightJ(j + 1) + Results.RES(i).WeightI(j)) * (Results.SpanLength(j + 1) - Results.SpanLength(j)) * Math.Tan(deltaInterface * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        AdjustAxial(i, 0, j, AX_Stress)
                    Next
                End If

            End If

        End Sub
        'reduces shear load along the length of the wall
        Public Sub ReverseShearAlongWaler(ByRef i As Integer, ByRef IsEndWaler As Boolean)
            ' Same taper as the reduction but routed through the negated branch, because
            ' GetDouble(11) is passed as PassType.
            ReduceShearAlongWaler(i, IsEndWaler, BinaryResources.GetDouble(11))
        End Sub

    End Class

End Module
