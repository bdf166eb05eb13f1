Partial Module StrutHelpers
    Partial Public Class Strut

        ' this function calculates the angle in YZ plane of this brace 
        Public Function MyAngleZ(ByRef Nodes As List(Of NodeTools.Node), ByRef Walers As List(Of WalerAnalysis.Waler), ByRef IsTopSupport_inStage As Boolean, ByRef Perimeters As List(Of WallModel.WallPerimeter), ByRef GI As CountryLookup.ProjectModel) As Double
            ' MyAngleZ returns the slope in radians: the arcsine of the Z difference between the
            ' strut's end nodes, divided by the distance between them. If an exception is thrown,
            ' control leaves the empty Catch with no Return, so the caller gets the Double default
            ' of 0.
            Try
                Dim N1 As NodeTools.Node
                Dim N2 As NodeTools.Node
                Dim lateralangle As Double
                Dim maxN1N2MAG As Double
                Dim PlanLocation_Meets_WalerMembrane_Multiplier As Double
                Dim Ltotal As Double

                ' N1 and N2 are declared without New and are passed ByRef for SetStartAndEndNodes
                ' to fill. The magnitude and multiplier outputs are not read in this function.
                SetStartAndEndNodes(N1, N2, Nodes, maxN1N2MAG, PlanLocation_Meets_WalerMembrane_Multiplier, Perimeters, Walers, False, GI, False, False)
                ' Math.Asin needs an argument within -1..1. Dividing the Z difference by the node
                ' distance keeps it in that range as long as the distance includes the Z
                ' component.
                Ltotal = GeometryHelpers.Node_Distance(N1, N2)

                If Ltotal > 0 Then
                    ' The sign follows the stage role. For a top support the drop is measured from
                    ' N2 up to N1, otherwise from N1 to N2. Example: N1.Z = 10, N2.Z = 7, Ltotal =
                    ' 6 gives Asin(0.5) ≈ 0.5236 for a top support and -0.5236 otherwise.
                    If IsTopSupport_inStage Then
                        lateralangle = Math.Asin((N1.Z - N2.Z) / Ltotal)
                    Else
                        lateralangle = Math.Asin((N2.Z - N1.Z) / Ltotal)
                    End If
                Else
                    ' Coincident end nodes return 0 instead of dividing by zero, which would give
                    ' Asin(NaN) = NaN.
                    Return (0)
                End If

                Return (lateralangle)
            Catch ex As Exception
            End Try
        End Function


        ' this function calculates the angle in YZ plane (xy plane if plan coordinates are passed) of this brace 
        Public Function MyAngle(ByRef Nodes As List(Of NodeTools.Node), ByRef Walers As List(Of WalerAnalysis.Waler), ByRef IsTopSupport_inStage As Boolean, ByRef MytempNode As NodeTools.Node, ByRef Perimeters As List(Of WallModel.WallPerimeter), ByRef GI As CountryLookup.ProjectModel) As Double
            ' These nodes are filled by SetStartAndEndNodes. The plan direction and the node
            ' copied into MytempNode both depend on IsTopSupport_inStage, so callers get the angle
            ' and the point it points toward together.
            Dim N1 As NodeTools.Node
            Dim N2 As NodeTools.Node
            Dim maxN1N2MAG As Double
            Dim PlanLocation_Meets_WalerMembrane_Multiplier As Double
            Dim lateralangle As Double
            Try
                SetStartAndEndNodes(N1, N2, Nodes, maxN1N2MAG, PlanLocation_Meets_WalerMembrane_Multiplier, Perimeters, Walers, False, GI, False, False)

                ' A top support measures the plan angle from N2 toward N1 and hands back N1's X
                ' and Y. Otherwise it measures from N1 toward N2 and hands back N2's. Only X and Y
                ' of MytempNode are written, so its Z keeps whatever the caller set.
                If IsTopSupport_inStage Then
                    lateralangle = GeometryHelpers.FindAnglefromX(N2.X, N2.Y, N1.X, N1.Y)
                    MytempNode.X = N1.X : MytempNode.Y = N1.Y
                Else
                    lateralangle = GeometryHelpers.FindAnglefromX(N1.X, N1.Y, N2.X, N2.Y)
                    MytempNode.X = N2.X : MytempNode.Y = N2.Y
                End If
            Catch ex As Exception
            End Try
            ' If SetStartAndEndNodes or FindAnglefromX throws, lateralangle keeps its default of
            ' 0. MytempNode may then be left unchanged.
            Return (lateralangle)
        End Function


        ''' <summary>
        ''' Builds the point where one strut end meets the given waler. It measures an offset along
        ''' the waler's two base nodes and then sets Z to the waler elevation. IsNode1 selects the
        ''' strut's start end (UseWaleN1, OFFset1, StartNodeIndex) or its end (UseWaleN2, OFFset2,
        ''' EndNodeIndex).
        ''' </summary>
        Public Function GetBaseNodeAtWaler(ByRef Wale As WalerAnalysis.Waler, ByVal IsNode1 As Boolean, ByRef Nodes As List(Of NodeTools.Node), ByRef Supports As List(Of GeometryHelpers.NodeWithLayers), ByRef Perimeters As List(Of WallModel.WallPerimeter), ByRef Walers As List(Of WalerAnalysis.Waler)) As NodeTools.Node
            Dim WaleLength As Double = Wale.ReturnLength(Nodes, Supports, Perimeters, Walers, False)
            Dim N_Node As New NodeTools.Node(False)
            Dim offset As Double
            Dim BaseNodes As List(Of NodeTools.Node) = Wale.GetStartEndNodes(Nodes, Supports, Perimeters, Walers, False)

            If IsNode1 Then
                If Me.UseWaleN1 Then
                    ' The start node index of the waler's perimeter segment, found through
                    ' WP_Index and WS_Index, decides which end of the waler the offset is counted
                    ' from.
                    Dim temp As Integer = Wale.GetStartNodeIndex(Perimeters(Wale.WP_Index).SEGS(Wale.WS_Index))
                    ' When the strut's start node is the segment's start node, OFFset1 is used as
                    ' given. Otherwise it is converted to a distance from the opposite end,
                    ' because the offset is always passed relative to BaseNodes(0). Example: waler
                    ' length 20 and OFFset1 = 3 gives 3 in the first case and 17 in the second.
                    If StartNodeIndex = temp Then
                        offset = OFFset1
                    Else
                        offset = WaleLength - OFFset1
                    End If
                    GeometryHelpers.Find_NodeBetweenNodes(BaseNodes(0), BaseNodes(1), offset, N_Node, False)
                End If
            Else
                If Me.UseWaleN2 Then
                    Dim temp As Integer = Wale.GetStartNodeIndex(Perimeters(Wale.WP_Index).SEGS(Wale.WS_Index))
                    ' Same rule for the strut's end node. With length 20 and OFFset2 = 5, the
                    ' offset is 5 when the end node is the segment start, and 15 otherwise.
                    If EndNodeIndex = temp Then
                        offset = OFFset2
                    Else
                        offset = WaleLength - OFFset2
                    End If
                    GeometryHelpers.Find_NodeBetweenNodes(BaseNodes(0), BaseNodes(1), offset, N_Node, False)
                End If
            End If
            ' If the matching UseWaleN flag is off, no point is placed. The returned node is then
            ' a fresh Node(False) with only its Z set to the waler elevation.
            N_Node.Z = Wale.Elevation
            Return N_Node
        End Function
        ''' <summary>
        ''' Resizes the per-stage result arrays. ReDim without Preserve discards earlier results and
        ''' gives NStages + 1 slots (indices 0..NStages).
        ''' </summary>
        Public Sub Reset_Support_Results(ByVal NStages As Integer)
            SoilReinforcement.Redim_Support_Nstages(Me.MySupport, NStages, 0)
            ReDim Me.MySupport.MomentsPrimary(NStages)

            ReDim Me.MySupport.FxEND(NStages)
            ReDim Me.MySupport.FxST(NStages)
        End Sub
        ''' <summary>
        ''' Turns the signed end forces of each stage into one positive axial force: the larger
        ''' magnitude of the start and end values. Example: FxST = -40 and FxEND = 25 give 40. The
        ''' loop runs to IsActive's upper bound, so AxialForces, FxST and FxEND must be at least
        ''' that long.
        ''' </summary>
        Public Sub Pass_Fx_AndMaxMinVals(Optional setalsominmax As Boolean = False)
            For i As Integer = 0 To Me.IsActive.GetUpperBound(0)
                Me.MySupport.AxialForces(i) = Math.Max(Math.Abs(MySupport.FxST(i)), Math.Abs(MySupport.FxEND(i)))
            Next
            ' With setalsominmax, both end forces are overwritten by the positive envelope, so
            ' their original signs are lost after this call.
            If setalsominmax Then
                For i As Integer = 0 To Me.IsActive.GetUpperBound(0)
                    Me.MySupport.FxST(i) = Me.MySupport.AxialForces(i)
                    Me.MySupport.FxEND(i) = Me.MySupport.AxialForces(i)
                Next
            End If
        End Sub
        ' The largest axial force this strut carries over the stages.
        Public Function Return_MaxFX() As Double
            Return GeometryHelpers.Array_FindMax(MySupport.AxialForces)
        End Function
        Public Shared Function Return_MaxFX(ByRef SupportLines As List(Of Strut)) As Double
            ' VB evaluates this as (SupportLines IsNot Nothing) = False, i.e. a null list. Exit
            ' Function then returns the Double default of 0.
            If SupportLines IsNot Nothing = False Then Exit Function
            Dim tempult, maxresult As Double

            ' maxresult starts at 0, so an empty list or all-negative values give 0. NaN results
            ' are skipped because Math.Max returns NaN whenever either argument is NaN, which
            ' would poison every later comparison.
            For i As Integer = 0 To SupportLines.Count - 1
                tempult = SupportLines(i).Return_MaxFX()
                If Double.IsNaN(tempult) Then Continue For
                maxresult = Math.Max(maxresult, tempult)
            Next
            Return maxresult
        End Function

        ''' <summary>
        ''' this function returns the strut net length
        ''' </summary>
        Public Function Return_NetLength(ByRef Nodes As List(Of NodeTools.Node), ByRef GI As ProjectInfoHelper.ProjectInfo2, ByRef XmultFactor As Double, ByRef YmultFactor As Double, ByRef IsNewStage As Boolean, ByRef Walers As List(Of WalerAnalysis.Waler), ByRef GF As CountryLookup.ProjectModel) As Double

            Dim stiffN1 As Integer
            Dim stiffN2 As Integer
            Dim N1 As New NodeTools.Node(False)
            Dim N2 As New NodeTools.Node(False)
            Dim waleN1 As New NodeTools.Node(False)
            Dim waleN2 As New NodeTools.Node(False)
            Dim D As Double
            Dim offset1 As Double
            Dim offset2 As Double
            Dim cosx As Double
            Dim cosy As Double
            Dim Angle1 As Double
            Dim Angle2 As Double
            Dim Lnet As Double
            Try
                Dim index As Integer = Me.SP_Index
                ' Begins from the strut's own start and end nodes. Each end that connects to a
                ' waler is then moved onto that waler's line at the stored offset, and the length
                ' is measured between the moved points.
                N1 = Nodes(Me.StartNodeIndex).Clone(False)
                N2 = Nodes(Me.EndNodeIndex).Clone(False)

                offset1 = 0
                offset2 = 0
                ' Offsets stay 0 for ends that are not on a waler, so those ends keep their node
                ' coordinates.
                If Me.UseWaleN1 Then offset1 = Me.OFFset1
                If Me.UseWaleN2 Then offset2 = Me.OFFset2

                If Me.UseWaleN1 Then
                    ' For a waler attached to a bracing line, the base nodes come from
                    ' GetStartEndNodes. They are ordered so that waleN1 is the waler end that
                    ' matches the strut's start node, which is where the offset is counted from.
                    ' If the list does not hold exactly two nodes, waleN1 and waleN2 keep their
                    ' earlier values.
                    If Walers(Me.WL1_Index).ConnectToBracingLine Then
                        Dim BasePerNodes As List(Of NodeTools.Node) = Walers(Me.WL1_Index).GetStartEndNodes(Nodes, GF.Connectors, GF.WallPerimeters, GF.Walers, False)
                        If BasePerNodes.Count = 2 Then
                            If Me.StartNodeIndex = Walers(Me.WL1_Index).StartNodeId Then
                                waleN1 = BasePerNodes(0).Clone(False)
                                waleN2 = BasePerNodes(1).Clone(False)
                            Else
                                waleN1 = BasePerNodes(1).Clone(False)
                                waleN2 = BasePerNodes(0).Clone(False)
                            End If
                        End If
                    Else
                        ' stiffN1 becomes the waler node that the strut's start coincides with, or
                        ' the waler's end node when it is not the start node.
                        If Me.StartNodeIndex = Walers(Me.WL1_Index).StartNodeId Then
                            stiffN1 = Walers(Me.WL1_Index).StartNodeId
                        Else
                            stiffN1 = Walers(Me.WL1_Index).EndNodeId
                        End If

                        ' waleN1 is the waler node the offset is measured from, and waleN2 gives
                        ' the direction along the waler.
                        If stiffN1 = Walers(Me.WL1_Index).StartNodeId Then
                            waleN1 = Nodes(Walers(Me.WL1_Index).StartNodeId).Clone(False)
                            waleN2 = Nodes(Walers(Me.WL1_Index).EndNodeId).Clone(False)
                        Else
                            waleN1 = Nodes(Walers(Me.WL1_Index).EndNodeId).Clone(False) 'node from which we offset for base of strut connection to O/S wale
                            waleN2 = Nodes(Walers(Me.WL1_Index).StartNodeId).Clone(False)
                        End If
                    End If
                    ' D is the 3D waler length and cosx, cosy are its direction cosines. The
                    ' offset is applied in plan only, and Z is then set to the waler elevation.
                    ' Example: waleN1 = (0,0,0), waleN2 = (3,4,0), offset 2 gives D = 5 and N1 =
                    ' (1.2, 1.6).
                    D = Math.Sqrt((waleN2.X - waleN1.X) ^ 2 + (waleN2.Y - waleN1.Y) ^ 2 + (waleN2.Z - waleN1.Z) ^ 2)
                    cosx = (waleN2.X - waleN1.X) / D
                    cosy = (waleN2.Y - waleN1.Y) / D
                    'offset coordinates for StrutTie1
                    N1.X = waleN1.X + offset1 * cosx
                    N1.Y = waleN1.Y + offset1 * cosy
                    N1.Z = Walers(Me.WL1_Index).Elevation
                End If
                If Me.UseWaleN2 Then
                    ' Repeats the placement for the strut's end node on waler WL2_Index. It reuses
                    ' the waleN1, waleN2, D and direction-cosine variables from the first end.
                    If Walers(Me.WL2_Index).ConnectToBracingLine Then
                        Dim BasePerNodes As List(Of NodeTools.Node) = Walers(Me.WL2_Index).GetStartEndNodes(Nodes, GF.Connectors, GF.WallPerimeters, GF.Walers, False)
                        If BasePerNodes.Count = 2 Then
                            If Me.EndNodeIndex = Walers(Me.WL2_Index).StartNodeId Then
                                waleN1 = BasePerNodes(0).Clone(False)
                                waleN2 = BasePerNodes(1).Clone(False)
                            Else
                                waleN1 = BasePerNodes(1).Clone(False)
                                waleN2 = BasePerNodes(0).Clone(False)
                            End If
                        End If
                    Else
                        If Me.EndNodeIndex = Walers(Me.WL2_Index).StartNodeId Then
                            stiffN2 = Walers(Me.WL2_Index).StartNodeId
                        Else
                            stiffN2 = Walers(Me.WL2_Index).EndNodeId
                        End If
                        If stiffN2 = Walers(Me.WL2_Index).StartNodeId Then
                            waleN1 = Nodes(Walers(Me.WL2_Index).StartNodeId).Clone(False)
                            waleN2 = Nodes(Walers(Me.WL2_Index).EndNodeId).Clone(False)
                        Else
                            waleN1 = Nodes(Walers(Me.WL2_Index).EndNodeId).Clone(False) 'node from which we offset for base of strut connection to O/S wale
                            waleN2 = Nodes(Walers(Me.WL2_Index).StartNodeId).Clone(False)
                        End If
                    End If
                    D = Math.Sqrt((waleN2.X - waleN1.X) ^ 2 + (waleN2.Y - waleN1.Y) ^ 2 + (waleN2.Z - waleN1.Z) ^ 2)
                    cosx = (waleN2.X - waleN1.X) / D
                    cosy = (waleN2.Y - waleN1.Y) / D
                    'offset coordinates for StrutTie2
                    N2.X = waleN1.X + offset2 * cosx
                    N2.Y = waleN1.Y + offset2 * cosy
                    N2.Z = Walers(Me.WL2_Index).Elevation
                End If

                If Me.UseWaleN1 Then
                    Angle1 = GeometryHelpers.FindAngle_From3Points(N1.X, N1.Y, N2.X, N2.Y, Nodes(stiffN1).X, Nodes(stiffN1).Y) * 180 / Math.PI
                End If
                If Me.UseWaleN2 Then
                    Angle2 = GeometryHelpers.FindAngle_From3Points(N2.X, N2.Y, N1.X, N1.Y, Nodes(stiffN2).X, Nodes(stiffN2).Y) * 180 / Math.PI
                End If

                ' Net length is the 3D distance between the two adjusted ends. If anything above
                ' throws, Lnet is still 0 when it is returned.
                Lnet = Math.Sqrt((N2.X - N1.X) ^ 2 + (N2.Y - N1.Y) ^ 2 + (N2.Z - N1.Z) ^ 2)
            Catch ex As Exception
            End Try
            Return Lnet
        End Function


        ''' <summary>
        ''' this function returns the strut net length minus the waler sections minus distance between waler and strut
        ''' </summary>
        Public Function Return_NetLengthMinusWalersAndConnectors(ByRef Nodes As List(Of NodeTools.Node), ByRef GI As ProjectInfoHelper.ProjectInfo2, ByRef XmultFactor As Double, ByRef YmultFactor As Double, ByRef IsNewStage As Boolean, ByRef Walers As List(Of WalerAnalysis.Waler), ByRef connectordistance As Double, ByRef GF As CountryLookup.ProjectModel) As Double

            Dim stiffN1 As Integer
            Dim stiffN2 As Integer
            Dim N1 As New NodeTools.Node(False)
            Dim N2 As New NodeTools.Node(False)
            Dim waleN1 As New NodeTools.Node(False)
            Dim waleN2 As New NodeTools.Node(False)
            Dim D As Double
            Dim offset1 As Double
            Dim offset2 As Double
            Dim cosx As Double
            Dim cosy As Double
            Dim Lnet As Double
            Dim Anglefromx1 As Double
            Dim Anglefromx2 As Double
            ' TrueN1 and TrueN2 pick which perpendicular of the waler an end is pushed along. They
            ' start at +1 and become -1 when the strut end sits on the waler's start node.
            Dim TrueN1 As Integer = 1
            Dim TrueN2 As Integer = 1

            Try
                Dim index As Integer = Me.SP_Index
                N1 = Nodes(Me.StartNodeIndex).Clone(False)
                N2 = Nodes(Me.EndNodeIndex).Clone(False)

                offset1 = 0
                offset2 = 0
                If Me.UseWaleN1 Then offset1 = Me.OFFset1
                If Me.UseWaleN2 Then offset2 = Me.OFFset2

                If Me.UseWaleN1 Then
                    ' The end is first placed on the waler line at its offset, as in
                    ' Return_NetLength. In this version the waler's stored node ids are always
                    ' used, whether or not it connects to a bracing line.
                    If Me.StartNodeIndex = Walers(Me.WL1_Index).StartNodeId Then
                        stiffN1 = Walers(Me.WL1_Index).StartNodeId
                        TrueN1 = -1
                    Else
                        stiffN1 = Walers(Me.WL1_Index).EndNodeId
                    End If

                    If stiffN1 = Walers(Me.WL1_Index).StartNodeId Then
                        waleN1 = Nodes(Walers(Me.WL1_Index).StartNodeId).Clone(False)
                        waleN2 = Nodes(Walers(Me.WL1_Index).EndNodeId).Clone(False)
                    Else
                        waleN1 = Nodes(Walers(Me.WL1_Index).EndNodeId).Clone(False) 'node from which we offset for base of strut connection to O/S wale
                        waleN2 = Nodes(Walers(Me.WL1_Index).StartNodeId).Clone(False)
                    End If
                    D = Math.Sqrt((waleN2.X - waleN1.X) ^ 2 + (waleN2.Y - waleN1.Y) ^ 2 + (waleN2.Z - waleN1.Z) ^ 2)
                    ' Anglefromx1 is the plan direction of the waler measured from the offset
                    ' origin waleN1. It is turned by 90 degrees further down to step off the waler
                    ' face.
                    Anglefromx1 = GeometryHelpers.FindAnglefromX(waleN1, waleN2)
                    cosx = (waleN2.X - waleN1.X) / D
                    cosy = (waleN2.Y - waleN1.Y) / D
                    'offset coordinates for StrutTie1
                    N1.X = waleN1.X + offset1 * cosx
                    N1.Y = waleN1.Y + offset1 * cosy
                    N1.Z = Walers(Me.WL1_Index).Elevation
                End If

                If Me.UseWaleN2 Then
                    If Me.EndNodeIndex = Walers(Me.WL2_Index).StartNodeId Then
                        stiffN2 = Walers(Me.WL2_Index).StartNodeId
                        TrueN2 = -1
                    Else
                        stiffN2 = Walers(Me.WL2_Index).EndNodeId
                    End If
                    If stiffN2 = Walers(Me.WL2_Index).StartNodeId Then
                        waleN1 = Nodes(Walers(Me.WL2_Index).StartNodeId).Clone(False)
                        waleN2 = Nodes(Walers(Me.WL2_Index).EndNodeId).Clone(False)
                    Else
                        waleN1 = Nodes(Walers(Me.WL2_Index).EndNodeId).Clone(False) 'node from which we offset for base of strut connection to O/S wale
                        waleN2 = Nodes(Walers(Me.WL2_Index).StartNodeId).Clone(False)
                    End If
                    D = Math.Sqrt((waleN2.X - waleN1.X) ^ 2 + (waleN2.Y - waleN1.Y) ^ 2 + (waleN2.Z - waleN1.Z) ^ 2)
                    Anglefromx2 = GeometryHelpers.FindAnglefromX(waleN1, waleN2)

                    cosx = (waleN2.X - waleN1.X) / D
                    cosy = (waleN2.Y - waleN1.Y) / D
                    'offset coordinates for StrutTie2
                    N2.X = waleN1.X + offset2 * cosx
                    N2.Y = waleN1.Y + offset2 * cosy
                    N2.Z = Walers(Me.WL2_Index).Elevation
                End If

                Dim Angle1 As Double
                Dim Angle2 As Double
                If Me.UseWaleN1 Then
                    Angle1 = GeometryHelpers.FindAngle_From3Points(N1.X, N1.Y, N2.X, N2.Y, Nodes(stiffN1).X, Nodes(stiffN1).Y) * 180 / Math.PI
                    ' Wale plan width, scaled by GeneralInfo.Span, is added to the connector
                    ' distance to give how far the strut end sits from the waler line.
                    Dim myWalewidth As Double = Walers(Me.WL1_Index).WaleSegment_PlanWidth(GF.DesignLoads, GF.DesignSections, GF.WallPerimeters, GF.Connectors2, GF.Bearings, GF) * GF.GeneralInfo.Span
                    ' Rotating by ±90 degrees gives the waler's normal on the side chosen by
                    ' TrueN1. Example: a waler along +X (angle 0) with TrueN1 = +1 points the push
                    ' along +Y. A width of 0.3 plus a connector distance of 0.1 then raises N1.Y
                    ' by 0.4.
                    Anglefromx1 += TrueN1 * Math.PI / 2
                    N1.X += (myWalewidth + connectordistance) * Math.Cos(Anglefromx1)
                    N1.Y += (myWalewidth + connectordistance) * Math.Sin(Anglefromx1)
                End If
                If Me.UseWaleN2 Then
                    Angle2 = GeometryHelpers.FindAngle_From3Points(N2.X, N2.Y, N1.X, N1.Y, Nodes(stiffN2).X, Nodes(stiffN2).Y) * 180 / Math.PI
                    Dim myWalewidth As Double = Walers(Me.WL2_Index).WaleSegment_PlanWidth(GF.DesignLoads, GF.DesignSections, GF.WallPerimeters, GF.Connectors2, GF.Bearings, GF) * GF.GeneralInfo.Span
                    ' Same perpendicular step for the second end, with its side set by TrueN2.
                    Anglefromx2 += TrueN2 * Math.PI / 2
                    N2.X += (myWalewidth + connectordistance) * Math.Cos(Anglefromx2)
                    N2.Y += (myWalewidth + connectordistance) * Math.Sin(Anglefromx2)
                End If


                Lnet = Math.Sqrt((N2.X - N1.X) ^ 2 + (N2.Y - N1.Y) ^ 2 + (N2.Z - N1.Z) ^ 2)
                ' Two connector distances are subtracted after measuring, one per end, whether or
                ' not either end is on a waler.
                Lnet -= connectordistance * 2
            Catch ex As Exception
            End Try
            Return Lnet
        End Function


        ''' <summary>
        ''' Weight over the free length. Lfree is used when MySupport exists and the geometric
        ''' length otherwise; an Lfree of 0 is used as is. StrutSectionType selects the list that
        ''' SP_Index points into, and any other type value yields 0.
        ''' </summary>
        Public Function Return_Weight(ByRef GF As CountryLookup.ProjectModel) As Double
            Dim ResultWeight As Double
            Dim LfreeN As Double
            If MySupport Is Nothing Then
                LfreeN = Return_Length(GF)
            Else
                LfreeN = MySupport.Lfree
            End If
            Select Case StrutSectionType
                Case 0
                    ' Types 0 and 1 go through the area-based overload below. Types 2 and 3
                    ' multiply the length by a per-length weight taken from their own list
                    ' entries.
                    ResultWeight = Return_Weight(GF.GeneralInfo, GF.Corners(Me.SP_Index), LfreeN)
                Case 1
                    ResultWeight = Return_Weight(GF.GeneralInfo, GF.Hangers(Me.SP_Index).MainStrutSection, LfreeN)
                Case 2
                    ResultWeight = LfreeN * GF.Stiffeners(Me.SP_Index).GetWeight(GF.StructuralMaterials, GF.GeneralInfo)
                Case 3
                    ResultWeight = LfreeN * GF.Slabs(Me.SP_Index).Weight
            End Select
            Return (ResultWeight)
        End Function
        Public Function Return_Weight(ByRef GI As ProjectInfoHelper.ProjectInfo2, ByRef MainSection As StrutFunctions.StrutSection, ByRef LfreeN As Double) As Double
            Dim W_w As New Double

            ' Weight = length × section area × Span² × M, with M = 100 for metric and 1000
            ' otherwise. Example: L = 10, A = 0.02, Span = 1, metric gives 10 × 0.02 × 1 × 100 =
            ' 20, and a double member gives 40.
            Dim M As Double = 1000
            If GI.UnitSystem = eUnitSystem.Metric Then
                M = 100
            End If
            W_w = LfreeN * MainSection.BeamData.A * (GI.Span ^ 2) * M
            If MainSection.IsDoubleMember = True Then
                W_w *= 2
            End If

            Return W_w
        End Function
        ''' <summary>
        ''' Length × per-length force weight. Unlike Return_Weight, a stored Lfree of 0 falls back
        ''' to the geometric length from Return_Length.
        ''' </summary>
        Public Function Return_Weight_ForceUnits(ByRef GF As CountryLookup.ProjectModel) As Double
            Dim W_w As Double 'W_w is weight in g-units forces
            Dim LfreeN As Double
            If Me.MySupport IsNot Nothing Then
                LfreeN = Me.MySupport.Lfree
                If LfreeN = 0 Then
                    LfreeN = Me.Return_Length(GF)
                End If
            Else
                LfreeN = Me.Return_Length(GF)
            End If
            Select Case StrutSectionType
                Case 0
                    ' For types 0 and 1 the section's W is multiplied by GeneralInfo.Radius. Only
                    ' the type 0 branch checks IsDoubleMember and doubles W.
                    W_w = GF.Corners(Me.SP_Index).BeamData.W
                    If GF.Corners(Me.SP_Index).IsDoubleMember = True Then
                        W_w *= 2
                    End If
                    W_w *= GF.GeneralInfo.Radius
                Case 1
                    W_w = GF.Hangers(Me.SP_Index).MainStrutSection.BeamData.W
                    W_w *= GF.GeneralInfo.Radius
                Case 2
                    W_w = GF.Stiffeners(Me.SP_Index).GetWeight(GF.StructuralMaterials, GF.GeneralInfo)
                Case 3
                    W_w = GF.Slabs(Me.SP_Index).Weight
            End Select
            ' A StrutSectionType outside 0..3 leaves W_w at 0, so the result is 0 for any length.
            Return (LfreeN * W_w)
        End Function

        ' Name of the strut's section in its section list (by StrutSectionType, as Return_Weight_ForceUnits
        ' reads it); a double steel member is written 2x.
        Public Function ReturnQuickDescription(ByRef GF As CountryLookup.ProjectModel) As String
            Select Case StrutSectionType
                Case 0
                    Return GF.Corners(Me.SP_Index).name
                Case 1
                    Return GF.Hangers(Me.SP_Index).Name
                Case 2
                    Return GF.Stiffeners(Me.SP_Index).Name
                Case 3
                    Return GF.Slabs(Me.SP_Index).Name
            End Select
            ' Any other StrutSectionType falls through to an empty name.
            Return ""
        End Function
        Public Function ReturnDescription(ByRef GF As CountryLookup.ProjectModel) As String
            Dim s As String = ReturnQuickDescription(GF)
            ' AndAlso keeps Corners from being indexed by SP_Index unless the type is 0. For other
            ' types SP_Index refers to a different list and could be out of range there.
            If StrutSectionType = 0 AndAlso GF.Corners(Me.SP_Index).IsDoubleMember Then s = "2x " & s
            Return s
        End Function
        ''' <summary>
        ''' Same per-length weight as in Return_Weight_ForceUnits, without multiplying by a length.
        ''' </summary>
        Public Function Return_Weight_perunitlength_ForceUnits(ByRef GF As CountryLookup.ProjectModel) As Double
            Dim W_w As Double 'W_w is weight in g-units forces

            Select Case StrutSectionType
                Case 0
                    W_w = GF.Corners(Me.SP_Index).BeamData.W
                    If GF.Corners(Me.SP_Index).IsDoubleMember = True Then
                        W_w *= 2
                    End If
                    W_w *= GF.GeneralInfo.Radius
                Case 1
                    W_w = GF.Hangers(Me.SP_Index).MainStrutSection.BeamData.W
                    W_w *= GF.GeneralInfo.Radius
                Case 2
                    W_w = GF.Stiffeners(Me.SP_Index).GetWeight(GF.StructuralMaterials, GF.GeneralInfo)
                Case 3
                    W_w = GF.Slabs(Me.SP_Index).Weight
            End Select
            Return (W_w)
        End Function


        Public Function Return_Length(ByRef GF As CountryLookup.ProjectModel) As Double
            ' Measures the straight-line distance between the two nodes GetStartEndNodes returns
            ' for this strut. The call must return at least two nodes.
            Dim N_Nodes As List(Of NodeTools.Node) = GetStartEndNodes(0, GF.Nodes, GF.GeneralInfo, GF.Walers, False, GF, False, False)
            Return GeometryHelpers.Node_Distance(N_Nodes(0), N_Nodes(1))
        End Function


        Public Sub PerformStructuralChecks(ByRef RES As SummaryTableBuilder.DesignSection, ByRef ComboNum As Integer, ByRef GF As CountryLookup.ProjectModel, Optional active_for_this_stage_support As List(Of Boolean) = Nothing)

            ' Starts at 1.5 and is replaced by the stage's soil code factor when codes are in use.
            ' Because it is declared outside the stage loop, a factor set for one stage carries
            ' into later stages that do not set it. IncludeSoilDamageinRESULTS, in contrast, is
            ' reset to True for each stage.
            Dim Required_Safetyfactor As Double = 1.5
            Dim IncludeSoilDamageinRESULTS As Boolean
            Dim usercode As Integer
            Dim temp_SoilCode As New SoilCodeDefaults.SoilCodeSet
            SoilCodeDefaults.Reset_SoilCode(temp_SoilCode)

            ' MyXML is sized to IsActive's upper bound, so every stage index i used below has a
            ' slot. Unbraced lengths are set before any stage is checked.
            Dim actual_nstages As Integer = Me.IsActive.GetUpperBound(0)
            ReDim Me.MySupport.MyXML(actual_nstages)
            SetSupportUnbracedLengthsForLengthPoints()

            Dim stage_index As Integer
            If active_for_this_stage_support Is Nothing Then
                'normal stuff
                For i As Integer = 0 To Me.IsActive.GetUpperBound(0)
                    If Me.IsActive(i) = True Then
                        IncludeSoilDamageinRESULTS = True

                        ' The stage is clamped to RES.GetNumberOfStages, so a strut with more
                        ' stages than RES reports reuses that stage's soil code settings.
                        stage_index = Math.Min(i, RES.GetNumberOfStages)
                        If RES.Walls(0).Stages(0).UseMultipleCodes = True Or RES.Walls(0).Stages(stage_index).SoilCode_Use = True Then
                            usercode = RES.Return_CurrentUserSoilCode
                            RES.Return_TempUserCode(stage_index, usercode, temp_SoilCode) 'pass complete code of current stage
                            ' Case 0 of the current stage's soil code decides whether wall factors
                            ' of safety are included. A non-positive F_Wall falls back to 1.5.
                            IncludeSoilDamageinRESULTS = temp_SoilCode.Cases(0).UseWallFS
                            Required_Safetyfactor = temp_SoilCode.Cases(0).F_Wall 'need to set this for subroutines below
                            If Required_Safetyfactor <= 0 Then Required_Safetyfactor = 1.5
                        End If

                        ' local structural response (double angles, 3DFEM)
                        Me.MySupport.MyXML(i) = New FormulaFormatting.FractionBuilder
                        ' A fresh FractionBuilder is placed in MyXML(i) before the per-stage
                        ' overload writes its report text into it.
                        PerformStructuralChecks(i, RES, ComboNum, IncludeSoilDamageinRESULTS, Required_Safetyfactor, GF)
                    End If
                Next
            Else
                'skip if not in the active_for_this_stage_support
                Dim last_active_index As Integer = active_for_this_stage_support.Count - 1
                Dim active_index As Integer
                For i As Integer = 0 To Me.IsActive.GetUpperBound(0)
                    active_index = Math.Min(i, last_active_index)
                    If Me.IsActive(i) = True And active_for_this_stage_support(active_index) = True Then
                        IncludeSoilDamageinRESULTS = True

                        stage_index = Math.Min(i, RES.GetNumberOfStages)
                        If RES.Walls(0).Stages(0).UseMultipleCodes = True Or RES.Walls(0).Stages(stage_index).SoilCode_Use = True Then
                            usercode = RES.Return_CurrentUserSoilCode
                            RES.Return_TempUserCode(stage_index, usercode, temp_SoilCode) 'pass complete code of current stage
                            IncludeSoilDamageinRESULTS = temp_SoilCode.Cases(0).UseWallFS
                            Required_Safetyfactor = temp_SoilCode.Cases(0).F_Wall 'need to set this for subroutines below
                            If Required_Safetyfactor <= 0 Then Required_Safetyfactor = 1.5
                        End If

                        ' local structural response (double angles, 3DFEM)
                        Me.MySupport.MyXML(i) = New FormulaFormatting.FractionBuilder
                        ' Checks run only for stages where the strut is active and the supplied
                        ' flag is also True. The other stages keep an empty MyXML slot.
                        PerformStructuralChecks(i, RES, ComboNum, IncludeSoilDamageinRESULTS, Required_Safetyfactor, GF)
                    End If

                Next
            End If


            'set_gindex for max min values
            SetMaxMinStressChecks()


        End Sub
        ''' <summary>
        ''' Runs one stage's checks through exactly one of three paths, in order: 3D FEM results,
        ''' connected splays, then a plain member. MySupport index and section type are set first
        ''' because the checker receives MySupport.
        ''' </summary>
        Public Sub PerformStructuralChecks(ByRef i As Integer, ByRef RES As SummaryTableBuilder.DesignSection, ByRef ComboNum As Integer, ByVal IncludeSoilDamageinRESULTS As Boolean, ByVal Required_Safetyfactor As Double, ByRef GF As CountryLookup.ProjectModel)
            Dim mybeamcheck As New SoilReinforcement.StrutChecker
            Me.MySupport.Index = Me.SP_Index

            Me.MySupport.MyXML(i).Add_SimpleText(vbTab & "Stress Check for the brace " & Name & vbTab & "Stage " & CStr(i))
            Me.MySupport.StrutSectionType = Me.StrutSectionType

            'do 3dfem analysis
            If Me.Has3FEMresults(i) Then
                ' With FEM results present but the stage inactive, neither this branch nor the
                ' Else runs, so no check is made for the stage.
                Dim stagenum As Integer = Math.Min(i, Me.IsActive.GetUpperBound(0))
                If Me.IsActive(stagenum) = True Then
                    'output the 3d fem stuff
                    Me.MySupport.MyXML(i).Add_SimpleText(vbTab & "Stress Check for the brace " & Name & vbTab & "Stage " & CStr(i) & vbTab & "(using strains from the 3D FEM soil model)")

                    Dim rldist As New List(Of SteelBeamXml.BeamCheckData)
                    Dim xbuts As New List(Of BeamLoadFunctions.BeamLoad)

                    ' Beam check data and loads for the stage are built from the FEM results and
                    ' passed to the overload of PerformStrutSTRchecks that takes these two lists.
                    rldist = Me.SetBeamChecksFor3DFEM(GF, ComboNum, i)
                    xbuts = Me.SetBeamLoadsFor3DFEM(GF, ComboNum, i)

                    mybeamcheck.PerformStrutSTRchecks(Me.MySupport, i, ComboNum, RES, IncludeSoilDamageinRESULTS, Required_Safetyfactor, rldist, xbuts, GF)
                    ' Returning here keeps the splay and plain paths from also running for this
                    ' stage.
                    Return
                End If
            Else
                'double angle lattice truss
                If Me.SplaysAreConnected(i, GF.Struts) Then
                    ' SetupSplayedStrutBeamChecksCompleteLoad fills these two lists ByRef, and
                    ' they are then handed to the checker.
                    Dim myrldist As New List(Of SteelBeamXml.BeamCheckData)
                    Dim myxbuts As New List(Of BeamLoadFunctions.BeamLoad)
                    Me.SetupSplayedStrutBeamChecksCompleteLoad(i, GF.Struts, GF.Nodes, RES.ProjectInfo, GF.WallPerimeters, GF.Walers, myrldist, myxbuts, GF)
                    mybeamcheck.PerformStrutSTRchecks(Me.MySupport, i, ComboNum, RES, IncludeSoilDamageinRESULTS, Required_Safetyfactor, myrldist, myxbuts, GF)
                    Return
                End If

                'no structural response - W sections directly applied to wall or other plates/framing sections
                Dim bp1, bp2 As New NodeTools.Node(False)
                Dim maxN1N2MAG As Double
                Dim PlanLocation_Meets_WalerMembrane_Multiplier As Double
                ' The plain path sets Lfree to the plan distance between the end nodes, ignoring
                ' Z. Return_Weight and Return_Weight_ForceUnits later read this value.
                SetStartAndEndNodes(bp1, bp2, GF.Nodes, maxN1N2MAG, PlanLocation_Meets_WalerMembrane_Multiplier, GF.WallPerimeters, GF.Walers, False, GF, False, False)
                Me.MySupport.Lfree = GeometryHelpers.Node_DistancePlan(bp1, bp2)
                mybeamcheck.PerformStrutSTRchecks(Me.MySupport, i, ComboNum, RES, IncludeSoilDamageinRESULTS, Required_Safetyfactor, GF)
            End If

        End Sub
        ''' <summary>
        ''' Collects per-stage extremes into MySupport after all stage checks. The maxima start at
        ''' 0, so negative values never win.
        ''' </summary>
        Public Sub SetMaxMinStressChecks()
            Dim max_stresscheck As Double
            Dim max_Vfactor, max_M2factor As Double

            Dim ind_To_set As Integer = 0

            For i As Integer = 0 To Me.IsActive.GetUpperBound(0)
                ' The strict > keeps the earliest stage on ties, and StageCountA stays 0 if no
                ' StressCheck exceeds 0. Example: StressCheck = {0.4, 0.9, 0.9} gives index 1 and
                ' a maximum of 0.9.
                If Me.MySupport.StressCheck(i) > max_stresscheck Then ind_To_set = i
                max_stresscheck = Math.Max(Me.MySupport.StressCheck(i), max_stresscheck)
                ' LoadFactor and StressLimitB are both filled from the running maximum of
                ' UtilizationStr over the stages.
                max_Vfactor = Math.Max(Me.MySupport.UtilizationStr(i), max_Vfactor)
                max_M2factor = Math.Max(Me.MySupport.UtilizationStr(i), max_M2factor)
            Next
            Me.MySupport.StageCountA = ind_To_set
            Me.MySupport.StressCheckMax = max_stresscheck
            Me.MySupport.LoadFactor = max_Vfactor
            Me.MySupport.StressLimitB = max_M2factor
        End Sub
    End Class
End Module
