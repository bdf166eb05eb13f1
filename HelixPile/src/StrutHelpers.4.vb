' Computes the two 3D end points of a strut and the plan direction at each end, choosing the
' geometry by the strut's connection type. The options are offsets along walers, cap-beam and
' wall-thickness setbacks, positions along another strut, projection onto a wall line, or points
' on wall items and segments. SetStartAndEndNodes writes its results through ByRef arguments and
' can call itself on the strut whose tag an end is connected to, so one strut's ends may depend on
' another strut's ends. After the type-specific step, an optional pass pulls the ends inward by
' steel connection stub and plate sizes found in the project's ledgers.
' GetNodeFromGeneralConnectionType supplies both ends for the general connection type from wall
' items or wall segments looked up by name.
Imports System.Math
Imports STRUCTLIB_CONSTANTS_AND_ENUMS

Partial Module StrutHelpers

    Partial Class Strut

        ' Decimals the direction cosines of an end offset keep, so that an axis-parallel strut
        ' gets exact 0 and 1 rather than round-off.
        Private Const eiApproxDecimalNumber As Integer = 10
        ' Wall.WallTypeClassIndex of the concrete diaphragm wall, the code WallDesign's rebar
        ' routine selects it by.
        Private NotInheritable Class WallClassType
            ''' <summary>
            ''' Read once, on first use of WallClassType, and compared against the wall section's
            ''' class index in both cap-beam branches.
            ''' </summary>
            Public Shared ReadOnly Diaphragm As Integer = BinaryResources.GetInt(75)
        End Class

        ''' <summary>
        ''' Writes the strut's end points and end directions into the ByRef arguments. Nodes gives
        ''' the base positions through StartNodeIndex and EndNodeIndex, walers and wall perimeters
        ''' supply the offsets for the waler-based types, and EE supplies sections, connectors,
        ''' ledgers and the other struts. eStartFromSp and eEndFromSp report which ends the ledger
        ''' pass moved.
        ''' </summary>
        Public Sub SetStartAndEndNodes(ByRef StartNode As NodeTools.Node, ByRef EndNode As NodeTools.Node,
                                       ByRef Nodes As List(Of NodeTools.Node),
                                       ByRef DirectionStart As Double, ByRef DirectionEnd As Double,
                                       ByRef WallPerimeters As List(Of WallModel.WallPerimeter), ByRef Walers As List(Of WalerAnalysis.Waler),
                                       ByVal Force_To_Update_Cap_Width_Status As Boolean,
                                       ByRef EE As CountryLookup.ProjectModel, Optional ByRef eStartFromSp As Boolean = False, Optional ByRef eEndFromSp As Boolean = False)
            '--------------------------------------------
            ' Eκφρωση στην Αρχη και το Τελος
            '--------------------------------------------

            Dim W_Begin, W_End As Double
            ' These helpers hold the start waler's ends (N1p, N2p) and the end waler's ends (N1pp,
            ' N2pp). Each pair is ordered so that its first node is the end the strut sits at.
            Dim N1p As NodeTools.Node = New NodeTools.Node(False)
            Dim N2p As NodeTools.Node = New NodeTools.Node(False)
            Dim N1pp As NodeTools.Node = New NodeTools.Node(False)
            Dim N2pp As NodeTools.Node = New NodeTools.Node(False)

            ' StartNode is always replaced by a clone of the indexed node. EndNode is replaced
            ' only when EndNodeIndex is non-negative; otherwise it keeps whatever node the caller
            ' passed in, and the cases below then adjust or overwrite that node.
            StartNode = Nodes(Me.StartNodeIndex).Clone(False)
            If Me.EndNodeIndex >= 0 Then EndNode = Nodes(Me.EndNodeIndex).Clone(False)
            Dim Temp_Distance, TempV1, TempV2, L, L2 As Double
            Dim Begin_Cap_Width, EndCapWidth As Double
            Dim OCenterOffset As Integer
            ' Only the waler-above-to-wall type clears this flag, and clearing it turns off the
            ' ledger displacement pass at the end of the method.
            Dim UpdateCapWidthStatus As Boolean = True
            Dim Beam_Rotation As Double
            Select Case Me.GENERALTYPE
                ' These three types share the start-side logic and the final setbacks along
                ' DirectionStart and DirectionEnd. Only the end-side logic differs, in the nested
                ' Select.
                Case mConnectTypes.ToWallByDist, mConnectTypes.AtAngleWithStart, mConnectTypes.ToWallDirectionToStrut
                    'Απόσταση μεταξύ (Διαφραγμάτων) Walers
                    '-------------------
                    Begin_Cap_Width = 0
                    EndCapWidth = 0

                    ' Cap widths are distances along a waler from its end to the strut. They come
                    ' from OFFset1 and OFFset2 only when the matching waler is used; otherwise
                    ' that end gets no slide along a waler.
                    If Me.UseWaleN1 Then Begin_Cap_Width = OFFset1
                    If Me.UseWaleN2 Then EndCapWidth = OFFset2

                    'Αρχή
                    '------------
                    If UseWaleN1 = True Then
                        Dim N_Index1, N_index2 As Integer
                        N_Index1 = Walers(WL1_Index).GetStartNodeIndex(WallPerimeters)
                        N_index2 = Walers(WL1_Index).GetEndNodeIndex(WallPerimeters)
                        DirectionStart = Walers(WL1_Index).GetHorizontalAngleRAD(Nodes, EE.Connectors, WallPerimeters, False)
                        ' The start direction is turned a quarter turn from the waler's plan
                        ' angle. This makes the later W_Begin shift move the point across the
                        ' waler rather than along it.
                        DirectionStart = DirectionStart + ftPI_over_2

                        Dim st_en_nod As List(Of NodeTools.Node) =
                                Walers(WL1_Index).GetStartEndNodes(Nodes, EE.Connectors, WallPerimeters, EE.Walers, False)

                        ' Orients the waler's ends so that N1p is the one at the strut's start
                        ' node. The cap width is then measured from that end toward the other.
                        If Me.StartNodeIndex = N_Index1 Then
                            N1p = st_en_nod(0).Clone(False)
                            N2p = st_en_nod(1).Clone(False)
                        Else
                            N1p = st_en_nod(1).Clone(False)
                            N2p = st_en_nod(0).Clone(False)
                        End If
                        ' W_Begin starts as the waler's plan width from Return_MyPlanWidth called
                        ' with True. For a cap beam on a wall section that can be found, it is
                        ' recomputed as a setback relative to the wall's centre.
                        W_Begin = Walers(WL1_Index).Return_MyPlanWidth(EE.DesignLoads, EE.Connectors2, Walers(WL1_Index).WL_Index, EE, True)
                        If Walers(WL1_Index).IsCapBeam = True Then
                            With EE.WallPerimeters(Walers(WL1_Index).WP_Index)
                                Dim Wall_Index1_Of_ConnWall As Integer
                                Wall_Index1_Of_ConnWall = .ReturnWallSegIndexMatchingNodes(Walers(WL1_Index).StartNodeId(), Walers(WL1_Index).EndNodeId())
                                If Wall_Index1_Of_ConnWall >= 0 Then
                                    Dim TempWALL As WallDesign.Wall = EE.ReturnWallSectionFromWallSegment(EE.WallPerimeters(Walers(WL1_Index).WP_Index).SEGS(Wall_Index1_Of_ConnWall), Walers(WL1_Index).WP_Index)
                                    If TempWALL IsNot Nothing Then
                                        ' Example for the non-diaphragm branch: a plan width of
                                        ' 0.6 and a wall Width of 0.8 give W_Begin = -0.4 + 0.3 =
                                        ' -0.1, so the later shift moves the start 0.1 opposite to
                                        ' DirectionStart. The diaphragm branch instead uses the
                                        ' first diaphragm's flange thickness, scaled by
                                        ' EE.GeneralInfo.x.
                                        If TempWALL.WallTypeClassIndex = WallClassType.Diaphragm Then
                                            W_Begin = -TempWALL.Diaphragm(0).FlangeThickness * EE.GeneralInfo.x / 2 + W_Begin / 2
                                        Else
                                            W_Begin = Walers(WL1_Index).Return_MyPlanWidth(EE.DesignLoads, EE.Connectors2, Walers(WL1_Index).WL_Index, EE, False)
                                            W_Begin = -TempWALL.Width / 2 + W_Begin / 2
                                        End If
                                    End If
                                End If
                            End With
                        End If

                        ' Builds the waler's plan unit vector, with TempV2 as its X component and
                        ' L reused as its Y component. Example: N1p (0,0), N2p (3,4) and cap width
                        ' 2 give TempV1 = 5, components 0.6 and 0.8, and a start at (1.2, 1.6).
                        ' TempV1 is a divisor, so the two waler ends must differ in plan.
                        TempV1 = Sqrt((N2p.X - N1p.X) ^ 2 + (N2p.Y - N1p.Y) ^ 2)
                        TempV2 = (N2p.X - N1p.X) / TempV1
                        L = (N2p.Y - N1p.Y) / TempV1
                        StartNode.X = N1p.X + (Begin_Cap_Width * TempV2)
                        StartNode.Y = N1p.Y + (Begin_Cap_Width * L)
                        StartNode.Z = Walers(WL1_Index).Elevation

                        ' OCenterOffset keeps the start waler's perimeter index for the
                        ' AtAngleWithStart length lookup. It stays 0 when UseWaleN1 is off.
                        OCenterOffset = Walers(WL1_Index).WP_Index

                    End If

                    'Τέλος
                    '-----------
                    Select Case Me.GENERALTYPE
                        ' Same steps as the start side, using WL2_Index, OFFset2 and the end node
                        ' index. The end sits on the second waler and is later pushed across it by
                        ' W_End along DirectionEnd.
                        Case mConnectTypes.ToWallByDist
                            If UseWaleN2 = True Then
                                Dim N_Index1, N_index2 As Integer
                                N_Index1 = Walers(WL2_Index).GetStartNodeIndex(WallPerimeters)
                                N_index2 = Walers(WL2_Index).GetEndNodeIndex(WallPerimeters)
                                DirectionEnd = Walers(WL2_Index).GetHorizontalAngleRAD(Nodes, EE.Connectors, WallPerimeters, False)
                                DirectionEnd = DirectionEnd + ftPI_over_2
                                Dim st_en_nod As List(Of NodeTools.Node) = Walers(WL2_Index).GetStartEndNodes(Nodes, EE.Connectors, WallPerimeters,
                                                                                                             EE.Walers, False)
                                If Me.EndNodeIndex = N_Index1 Then
                                    N1pp = st_en_nod(0).Clone(False)
                                    N2pp = st_en_nod(1).Clone(False)
                                Else
                                    N1pp = st_en_nod(1).Clone(False)
                                    N2pp = st_en_nod(0).Clone(False)
                                End If

                                W_End = Walers(WL2_Index).Return_MyPlanWidth(EE.DesignLoads, EE.Connectors2, Walers(WL2_Index).WL_Index, EE, True)

                                If Walers(WL2_Index).IsCapBeam = True Then
                                    With EE.WallPerimeters(Walers(WL2_Index).WP_Index)
                                        Dim Wall_Index1_Of_ConnWall As Integer
                                        Wall_Index1_Of_ConnWall = .ReturnWallSegIndexMatchingNodes(Walers(WL2_Index).StartNodeId(), Walers(WL2_Index).EndNodeId())
                                        If Wall_Index1_Of_ConnWall >= 0 Then
                                            Dim TempWALL As WallDesign.Wall = EE.ReturnWallSectionFromWallSegment(EE.WallPerimeters(Walers(WL2_Index).WP_Index).SEGS(Wall_Index1_Of_ConnWall), Walers(WL2_Index).WP_Index)
                                            If TempWALL IsNot Nothing Then
                                                If TempWALL.WallTypeClassIndex = WallClassType.Diaphragm Then
                                                    W_End = -TempWALL.Diaphragm(0).FlangeThickness * EE.GeneralInfo.x / 2 + W_End / 2
                                                Else
                                                    W_End = Walers(WL2_Index).Return_MyPlanWidth(EE.DesignLoads, EE.Connectors2, Walers(WL2_Index).WL_Index, EE, False)
                                                    W_End = -TempWALL.Width / 2 + W_End / 2
                                                End If
                                            End If
                                        End If
                                    End With
                                End If

                                L2 = Sqrt((N2pp.X - N1pp.X) ^ 2 + (N2pp.Y - N1pp.Y) ^ 2)
                                TempV2 = (N2pp.X - N1pp.X) / L2
                                L = (N2pp.Y - N1pp.Y) / L2
                                EndNode.X = N1pp.X + (EndCapWidth * TempV2)
                                EndNode.Y = N1pp.Y + (EndCapWidth * L)
                                EndNode.Z = Walers(WL2_Index).Elevation
                            End If
                        Case mConnectTypes.AtAngleWithStart
                            ' The strut length is the free length of the design-section support
                            ' that the start waler points to by SP_Index. A negative index falls
                            ' back to Luser, any exception during the lookup gives length 0, and
                            ' UseCustomL forces Luser.
                            If UseCustomL = False Then
                                Try
                                    Dim ji As Integer = Walers(WL1_Index).SP_Index
                                    If ji >= 0 Then
                                        Temp_Distance = EE.DesignSections(WallPerimeters(OCenterOffset).DS_Index).Supports2(ji).Lfree
                                    Else
                                        Temp_Distance = Me.Luser
                                    End If
                                Catch ex As Exception
                                    Temp_Distance = 0
                                End Try
                            Else
                                Temp_Distance = Me.Luser
                            End If
                            ' AngleZ and AngleXY are in degrees. The plan rotation is measured
                            ' from the waler's direction turned back a quarter turn, so AngleXY 0
                            ' on a waler running along +X gives a strut heading toward -Y.
                            Dim TempAngle_Z As Double = AngleZ * Math.PI / 180
                            Dim TempAngle_XY As Double = AngleXY * Math.PI / 180
                            Beam_Rotation = Walers(WL1_Index).GetHorizontalAngleRAD(Nodes, EE.Connectors, WallPerimeters, False) - ftPI_over_2 + TempAngle_XY
                            ' EndNode is built from StartNode before the W_Begin shift below, so
                            ' the start's later setback does not move this end. W_End is never
                            ' assigned in this case, so the end's own setback is 0.
                            EndNode = GeometryHelpers.Return_NodeFromPolarRotation(StartNode, Temp_Distance, Beam_Rotation, TempAngle_Z, True)
                        Case mConnectTypes.ToWallDirectionToStrut
                            ' A strut that names itself as its end connection is skipped, as is a
                            ' tag that matches no strut. Either way EndNode keeps its value from
                            ' the top of the method.
                            If Me.EndConnectionItemTag <> Me.Tag Then
                                Dim Tag_With_EndTAG As Strut = ReturnFromTag(EE.Struts, Me.EndConnectionItemTag)

                                If Tag_With_EndTAG IsNot Nothing Then
                                    Dim ControlNodeStart As NodeTools.Node = New NodeTools.Node(False)
                                    Dim ControlNodeEnd As NodeTools.Node = New NodeTools.Node(False)
                                    Dim ControlDirectionStart, ControlDirectionEnd As Double

                                    ' Calls this method recursively on the referenced strut with
                                    ' Force_To_Update_Cap_Width_Status False, so its ledger
                                    ' displacements are not applied. Its direction outputs are
                                    ' discarded; only its two end points are used.
                                    Tag_With_EndTAG.SetStartAndEndNodes(ControlNodeStart, ControlNodeEnd, Nodes, ControlDirectionStart, ControlDirectionEnd, WallPerimeters, Walers, False, EE, False, False)

                                    ' The setback here is half of this strut's own plan width, not
                                    ' half of the referenced strut's.
                                    W_End = PlanWidth(EE) / 2

                                    Dim DistA As Double = GeometryHelpers.Node_DistancePlan(ControlNodeStart, ControlNodeEnd)

                                    ' Places the end on the referenced strut's line at plan
                                    ' distance OFFset2 from its start, or from its end when
                                    ' OffsetFromEnd is set, and interpolates Z with the same
                                    ' fraction. Example: DistA 10 and OFFset2 3 with OffsetFromEnd
                                    ' give fraction 0.7, a point 3 from the control end.
                                    ' DirectionEnd becomes the control strut's plan angle, so
                                    ' W_End later slides the point along that strut.
                                    If Me.OffsetFromEnd Then
                                        EndNode.X = ControlNodeStart.X + (DistA - OFFset2) / DistA * (ControlNodeEnd.X - ControlNodeStart.X)
                                        EndNode.Y = ControlNodeStart.Y + (DistA - OFFset2) / DistA * (ControlNodeEnd.Y - ControlNodeStart.Y)
                                        EndNode.Z = ControlNodeStart.Z + (DistA - OFFset2) / DistA * (ControlNodeEnd.Z - ControlNodeStart.Z)
                                        DirectionEnd = GeometryHelpers.FindAnglefromX(ControlNodeStart, ControlNodeEnd)
                                    Else
                                        EndNode.X = ControlNodeStart.X + OFFset2 / DistA * (ControlNodeEnd.X - ControlNodeStart.X)
                                        EndNode.Y = ControlNodeStart.Y + OFFset2 / DistA * (ControlNodeEnd.Y - ControlNodeStart.Y)
                                        EndNode.Z = ControlNodeStart.Z + OFFset2 / DistA * (ControlNodeEnd.Z - ControlNodeStart.Z)
                                        DirectionEnd = GeometryHelpers.FindAnglefromX(ControlNodeStart, ControlNodeEnd)
                                    End If
                                End If
                            End If
                    End Select
                    ' Applies the start setback for all three types. When UseWaleN1 is off,
                    ' W_Begin is still 0 and the start does not move.
                    StartNode.X += W_Begin * Math.Cos(DirectionStart)
                    StartNode.Y += W_Begin * Math.Sin(DirectionStart)
                    If Me.GENERALTYPE = mConnectTypes.ToWallPerpendicular Then
                        GeometryHelpers.FindAnglefromX(StartNode, EndNode)
                        DirectionEnd = DirectionEnd - ftPI_over_2
                        Dim EndCapWidth1 As NodeTools.Node = New NodeTools.Node(False)
                        Dim EndCapWidth2 As NodeTools.Node = New NodeTools.Node(False)
                        ' Two candidates lie W_End on either side of EndNode across DirectionEnd.
                        ' The one nearer in plan to StartNode is kept, so the end moves toward the
                        ' start.
                        EndCapWidth1.X = EndNode.X + (W_End * Cos(DirectionEnd))
                        EndCapWidth1.Y = EndNode.Y + (W_End * Sin(DirectionEnd))
                        EndCapWidth2.X = EndNode.X - (W_End * Cos(DirectionEnd))
                        EndCapWidth2.Y = EndNode.Y - (W_End * Sin(DirectionEnd))

                        Dim Distance1 As Double = GeometryHelpers.Node_DistancePlan(EndCapWidth1, StartNode)
                        Dim Distance2 As Double = GeometryHelpers.Node_DistancePlan(StartNode, EndCapWidth2)

                        If Distance1 <= Distance2 Then
                            EndNode.X = EndCapWidth1.X
                            EndNode.Y = EndCapWidth1.Y
                        Else
                            EndNode.X = EndCapWidth2.X
                            EndNode.Y = EndCapWidth2.Y
                        End If

                    Else
                        ' Otherwise the end is pushed W_End along DirectionEnd: across the end
                        ' waler for ToWallByDist, or along the control strut for
                        ' ToWallDirectionToStrut.
                        EndNode.X += W_End * Math.Cos(DirectionEnd)
                        EndNode.Y += W_End * Math.Sin(DirectionEnd)
                    End If

                    '-----------------------------------------------------------------------------------------------------------------------
                    '**
                    '* Σχέση με άγκυρα - Γωνιοβέλι
                    '-----------------------------------------------------------------------------------------------------------------------
                    '**
                Case mConnectTypes.AtAngleWithStartAtPoint
                    ' Both ends hang off other struts found by tag. Each end is skipped, keeping
                    ' its earlier value, when its tag is the strut's own or matches no strut.
                    If Me.StartConnectionItemTag <> Me.Tag Then
                        Dim Tag_With_StartTAG As Strut = ReturnFromTag(EE.Struts, Me.StartConnectionItemTag)

                        If Tag_With_StartTAG IsNot Nothing Then
                            Dim ControlNodeStart As NodeTools.Node = New NodeTools.Node(False)
                            Dim ControlNodeEnd As NodeTools.Node = New NodeTools.Node(False)
                            Dim ControlDirectionStart, ControlDirectionEnd As Double

                            Tag_With_StartTAG.SetStartAndEndNodes(ControlNodeStart, ControlNodeEnd, Nodes, ControlDirectionStart, ControlDirectionEnd, WallPerimeters, Walers, False, EE, False, False)

                            ' Unlike the end-on-strut case above, the setback here is half the
                            ' referenced strut's plan width, so the point moves from that strut's
                            ' axis to its face.
                            W_Begin = Tag_With_StartTAG.PlanWidth(EE) / 2

                            Dim DistA As Double = GeometryHelpers.Node_DistancePlan(ControlNodeStart, ControlNodeEnd)

                            ' The point is interpolated along the control strut as in the
                            ' ToWallDirectionToStrut case, then pushed across it by a quarter
                            ' turn. The turn's sign flips with OffsetStartFromEnd, which decides
                            ' the side of the control strut the start lands on.
                            If Me.OffsetStartFromEnd Then
                                StartNode.X = ControlNodeStart.X + (DistA - OFFset1) / DistA * (ControlNodeEnd.X - ControlNodeStart.X)
                                StartNode.Y = ControlNodeStart.Y + (DistA - OFFset1) / DistA * (ControlNodeEnd.Y - ControlNodeStart.Y)
                                StartNode.Z = ControlNodeStart.Z + (DistA - OFFset1) / DistA * (ControlNodeEnd.Z - ControlNodeStart.Z)
                                DirectionStart = GeometryHelpers.FindAnglefromX(ControlNodeStart, ControlNodeEnd) - ftPI_over_2
                            Else
                                StartNode.X = ControlNodeStart.X + OFFset1 / DistA * (ControlNodeEnd.X - ControlNodeStart.X)
                                StartNode.Y = ControlNodeStart.Y + OFFset1 / DistA * (ControlNodeEnd.Y - ControlNodeStart.Y)
                                StartNode.Z = ControlNodeStart.Z + OFFset1 / DistA * (ControlNodeEnd.Z - ControlNodeStart.Z)
                                DirectionStart = GeometryHelpers.FindAnglefromX(ControlNodeStart, ControlNodeEnd) + ftPI_over_2
                            End If

                            StartNode.X += W_Begin * Math.Cos(DirectionStart)
                            StartNode.Y += W_Begin * Math.Sin(DirectionStart)
                        End If
                    End If

                    If Me.EndConnectionItemTag <> Me.Tag Then
                        Dim Tag_With_EndTAG As Strut = ReturnFromTag(EE.Struts, Me.EndConnectionItemTag)

                        If Tag_With_EndTAG IsNot Nothing Then
                            Dim ControlNodeStart As NodeTools.Node = New NodeTools.Node(False)
                            Dim ControlNodeEnd As NodeTools.Node = New NodeTools.Node(False)
                            Dim ControlDirectionStart, ControlDirectionEnd As Double

                            Tag_With_EndTAG.SetStartAndEndNodes(ControlNodeStart, ControlNodeEnd, Nodes, ControlDirectionStart, ControlDirectionEnd, WallPerimeters, Walers, False, EE, False, False)

                            W_End = Tag_With_EndTAG.PlanWidth(EE) / 2

                            Dim DistA As Double = GeometryHelpers.Node_DistancePlan(ControlNodeStart, ControlNodeEnd)

                            ' Same placement for the end, using OFFset2 and OffsetFromEnd. The
                            ' quarter-turn signs are the reverse of the start's, so with matching
                            ' flags the two setbacks point in opposite directions.
                            If Me.OffsetFromEnd Then
                                EndNode.X = ControlNodeStart.X + (DistA - OFFset2) / DistA * (ControlNodeEnd.X - ControlNodeStart.X)
                                EndNode.Y = ControlNodeStart.Y + (DistA - OFFset2) / DistA * (ControlNodeEnd.Y - ControlNodeStart.Y)
                                EndNode.Z = ControlNodeStart.Z + (DistA - OFFset2) / DistA * (ControlNodeEnd.Z - ControlNodeStart.Z)
                                DirectionEnd = GeometryHelpers.FindAnglefromX(ControlNodeStart, ControlNodeEnd) + ftPI_over_2
                            Else
                                EndNode.X = ControlNodeStart.X + OFFset2 / DistA * (ControlNodeEnd.X - ControlNodeStart.X)
                                EndNode.Y = ControlNodeStart.Y + OFFset2 / DistA * (ControlNodeEnd.Y - ControlNodeStart.Y)
                                EndNode.Z = ControlNodeStart.Z + OFFset2 / DistA * (ControlNodeEnd.Z - ControlNodeStart.Z)
                                DirectionEnd = GeometryHelpers.FindAnglefromX(ControlNodeStart, ControlNodeEnd) - ftPI_over_2
                            End If

                            EndNode.X += W_End * Math.Cos(DirectionEnd)
                            EndNode.Y += W_End * Math.Sin(DirectionEnd)
                        End If
                    End If
                ' The strut runs from a point on the waler straight back to the wall. Both
                ' directions are zeroed, and the ledger pass is disabled.
                Case mConnectTypes.StruthAboveWalerDirectionToWall
                    UpdateCapWidthStatus = False
                    Dim Temp_S As List(Of NodeTools.Node) = Walers(WL1_Index).GetStartEndNodes(Nodes, EE.Connectors, WallPerimeters,
                                                                                              Walers, True)
                    DirectionStart = 0
                    DirectionEnd = 0
                    '------------------------------------------------------------------------------------------------------
                    Dim Temp_A As Double = GeometryHelpers.FindAnglefromX(Temp_S(0), Temp_S(1))

                    If Me.OffsetStartFromEnd = False Then
                        StartNode.X = Temp_S(0).X + Me.OFFset1 * Cos(Temp_A)
                        StartNode.Y = Temp_S(0).Y + Me.OFFset1 * Sin(Temp_A)
                    Else
                        StartNode.X = Temp_S(1).X - Me.OFFset1 * Cos(Temp_A)
                        StartNode.Y = Temp_S(1).Y - Me.OFFset1 * Sin(Temp_A)
                    End If
                    StartNode.Z = Walers(WL1_Index).Elevation

                    ' The wall line is the segment the waler refers to through WP_Index and
                    ' WS_Index, read with the DX vertex getters.
                    Dim Temp_Wallperimeter As WallModel.WallPerimeter = WallPerimeters(Walers(WL1_Index).WP_Index)
                    Dim Temp_Wall_Segment As WallModel.WallSegment = Temp_Wallperimeter.SEGS(Walers(WL1_Index).WS_Index)
                    Dim Temp_N1 As NodeTools.Node = Temp_Wall_Segment.GetStartVertexDX(Nodes, EE.Connectors)
                    Dim Temp_N2 As NodeTools.Node = Temp_Wall_Segment.GetEndVertexDX(Nodes, EE.Connectors)
                    Dim Back_Node As NodeTools.Node = New NodeTools.Node(False)

                    EndNode.Z = StartNode.Z
                    ' When the start projects onto the wall line, the end is that foot point.
                    ' Otherwise the end is placed the waler's OffsetFromWall away, a quarter turn
                    ' from the waler direction. Both ends share the waler elevation, so the strut
                    ' is level.
                    If GeometryHelpers.FindProjectionPointToLine(Temp_N1, Temp_N2, StartNode, Back_Node) = True Then
                        EndNode.X = Back_Node.X
                        EndNode.Y = Back_Node.Y
                    Else
                        Dim L1 As Double = Walers(WL1_Index).OffsetFromWall
                        Temp_A = Temp_A + ftPI_over_2
                        EndNode.X = StartNode.X + L1 * Cos(Temp_A)
                        EndNode.Y = StartNode.Y + L1 * Sin(Temp_A)
                    End If

                ' Both ends come from GetNodeFromGeneralConnectionType with the stored item types
                ' and tags, and no setback is applied. The ledger pass below can still shift the
                ' start when forced and UseWaleN1 is set.
                Case mConnectTypes.ConnWallToGeneralConnection
                    StartNode = GetNodeFromGeneralConnectionType(Me.ConnectStartItemType, Me.StartConnectionItemTag, EE, True)
                    EndNode = GetNodeFromGeneralConnectionType(Me.ConnectEndItemType, Me.EndConnectionItemTag, EE, False)
            End Select

            '---------------------------------------------------------------------------------------
            ' Test Αν Υπερκαλύπτει θέση για αποφυγή υπερκάλυψης
            '---------------------------------------------------------------------------------------
            If UpdateCapWidthStatus = True Then
                ' Runs only when the caller forces it. The recursive calls above pass False, so a
                ' referenced strut's ends are never displaced when it serves as a control line.
                If Force_To_Update_Cap_Width_Status Then

                    ' Collects the steel connections in EE.Ledgers for this strut's tag. With
                    ' none, both ends stay as computed.
                    Dim VSR As List(Of ConnectionLayout.SteelConnection) = ConnectionLayout.SteelConnection.ReturnListForStrutTag(EE.Ledgers, Me.Tag)
                    If VSR.Count > 0 Then
                        ' The direction and plan width are taken once, before any end moves, so
                        ' both displacements use the same axis.
                        Dim TempDirection As Double = GeometryHelpers.FindAnglefromX(StartNode, EndNode)
                        Dim LLength As Double = PlanWidth(EE)
                        Dim i1, i2 As Integer
                        i1 = -1
                        i2 = -1
                        '
                        If Me.GENERALTYPE <> mConnectTypes.ToWallUserAngle2 AndAlso UseWaleN1 Then
                            For i As Integer = 0 To VSR.Count - 1
                                Dim Waler1 As WalerAnalysis.Waler = Walers(WL1_Index)
                                Dim OtherWaler1 As ConnectionLayout.SteelConnection = VSR(i)
                                If Waler1.Tag = OtherWaler1.WALER_TAG Then
                                    i1 = i
                                    Exit For
                                End If
                            Next
                        End If
                        '
                        If Me.GENERALTYPE = mConnectTypes.ToWallByDist AndAlso UseWaleN2 Then
                            For i As Integer = 0 To VSR.Count - 1
                                Dim Waler2 As WalerAnalysis.Waler = Walers(WL2_Index)
                                Dim OtherWaler2 As ConnectionLayout.SteelConnection = VSR(i)
                                If Waler2.Tag = OtherWaler2.WALER_TAG Then
                                    i2 = i
                                    Exit For
                                End If
                            Next
                        End If

                        ' A positive ConnectionBeamType pulls the start inward along the strut and
                        ' sets eStartFromSp. The flag is only ever set to True here, so otherwise
                        ' the caller keeps its own value.
                        If i1 >= 0 AndAlso VSR(i1).ConnectionBeamType > 0 Then
                            'Οριζοντίωσε Status Start Node Update Cap Width
                            eStartFromSp = True

                            Dim PlateWidth As Double = 0
                            ' Type 2 adds the thickness of the cover plate found by CoverPlateTag;
                            ' a missing plate counts as 0.
                            If VSR(i1).ConnectionBeamType = 2 Then

                                Dim Plate As SlopeStability2.BearingPlate = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(EE.BearingPlates, VSR(i1).CoverPlateTag)
                                If Plate IsNot Nothing Then
                                    PlateWidth = Plate.Thickness
                                End If

                            End If
                            ' Example with EE.GeneralInfo.x = 1: Stub_C 0.1, plate 0.02, plan
                            ' width 0.3 and AngHOR 0 give 0.12, so the start moves 0.12 toward the
                            ' end. A nonzero AngHOR, in degrees, adds PI times the plan width
                            ' times the tangent of its absolute value.
                            Dim Displacement As Double = (VSR(i1).Stub_C + PlateWidth) * EE.GeneralInfo.x + PI * LLength * Math.Tan(System.Math.Abs(GeometryHelpers.ToRadians(VSR(i1).AngHOR)))
                            StartNode.X += Displacement * Math.Cos(TempDirection)
                            StartNode.Y += Displacement * Math.Sin(TempDirection)

                        End If
                        '
                        If i2 >= 0 AndAlso VSR(i2).ConnectionBeamType > 0 Then
                            'Οριζοντίωσε το  End Node Update Cap Width
                            eEndFromSp = True

                            Dim PlateWidth2 As Double = 0
                            If VSR(i2).ConnectionBeamType = 2 Then

                                Dim Plate2 As SlopeStability2.BearingPlate = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(EE.BearingPlates, VSR(i2).CoverPlateTag)
                                If Plate2 IsNot Nothing Then
                                    PlateWidth2 = Plate2.Thickness
                                End If

                            End If
                            ' Same displacement for the end, applied with the sign reversed so the
                            ' end moves toward the start; eEndFromSp is set likewise.
                            Dim Displacement As Double = (VSR(i2).Stub_C + PlateWidth2) * EE.GeneralInfo.x + PI * LLength * Tan(System.Math.Abs(GeometryHelpers.ToRadians(VSR(i2).AngHOR)))
                            EndNode.X += -Displacement * Cos(TempDirection)
                            EndNode.Y += -Displacement * Sin(TempDirection)
                        End If

                    End If
                End If
            End If


        End Sub

        ''' <summary>
        ''' Returns one end point for the general connection type, keyed by the integer item type
        ''' and the item's name. Start selects ElevationOne with OFFset1, or ElevationTwo with
        ''' OFFset2. The node is created empty and is returned unchanged when no branch fills it,
        ''' including when no wall item matches the name.
        ''' </summary>
        Public Function GetNodeFromGeneralConnectionType(ByRef TypeOfConnection As Integer, ByRef Name As String, ByRef MainStructure As CountryLookup.ProjectModel,
                                                         ByRef Start As Boolean) As NodeTools.Node
            Dim Result As NodeTools.Node = New NodeTools.Node(False)
            Select Case TypeOfConnection
                Case DefaultTwo

                    ' GetWallItemsByTag fills WS alongside the returned wall items. Only the first
                    ' pair is used, with ItemId as the perimeter index and StartValue as the
                    ' segment index within it.
                    Dim WS As List(Of PairItemModule.PairItemSelection) = New List(Of PairItemModule.PairItemSelection)
                    Dim WSDx As List(Of DeepExLink.WallItemDx) = MainStructure.GetWallItemsByTag(Name, WS)

                    If WSDx IsNot Nothing AndAlso WSDx.Count > 0 Then
                        Dim WsR As PairItemModule.PairItemSelection = WS(0)
                        Dim WiR As DeepExLink.WallItemDx = WSDx(0)
                        Dim TempWPr As WallModel.WallPerimeter = MainStructure.WallPerimeters(WsR.ItemId)
                        Dim TempWallSegR As WallModel.WallSegment = TempWPr.SEGS(WsR.StartValue)
                        Dim PP1 As DeepExLink.Vertex = TempWallSegR.GetWallItemDXRelativePosition(WiR, False)

                        'Έλεγχος Για Την Ύπαρξη Πάχους
                        Dim Distance As Double = 0
                        ' The point lies along the segment from its start vertex at the item's
                        ' relative x, plus half the width of the item's wall section when that
                        ' section is found. Example: x 2.0 and section width 0.6 put it 2.3 along
                        ' the segment.
                        Distance = PP1.x

                        Dim WR As WallDesign.Wall = WallDesign.Wall.ReturnFromTag(MainStructure.Walls, WiR.SectionTag)
                        If WR IsNot Nothing Then Distance += WR.Width / 2

                        Dim WallSegNode1 As SlabReinforcement.SlabPoint = TempWallSegR.GetStartVertexNode3D(MainStructure.Nodes, MainStructure.Connectors)
                        Dim WallSegNode2 As SlabReinforcement.SlabPoint = TempWallSegR.GetEndVertexNode3D(MainStructure.Nodes, MainStructure.Connectors)
                        Dim Beam_Rotation As Double = GeometryHelpers.FindAnglefromX(WallSegNode1, WallSegNode2)
                        Result.X = WallSegNode1.X + Distance * Math.Cos(Beam_Rotation)
                        Result.Y = WallSegNode1.Y + Distance * Math.Sin(Beam_Rotation)

                        ' Z comes from the strut's own elevation for that end, not from the wall
                        ' geometry.
                        If Start Then
                            Result.Z = Me.ElevationOne
                        Else
                            Result.Z = Me.ElevationTwo
                        End If
                    End If

                Case CachedRatio
                    ' Here the point lies OFFset1 or OFFset2 along the named segment in plan,
                    ' measured from its start vertex ps1 for both ends.
                    Dim TempWallSegment As WallModel.WallSegment = MainStructure.GetWallSegmentByTag(Name, -1)
                    Dim ps1 As SlabReinforcement.SlabPoint = TempWallSegment.GetStartVertexNode3D(MainStructure.Nodes, MainStructure.Connectors)
                    Dim ps2 As SlabReinforcement.SlabPoint = TempWallSegment.GetEndVertexNode3D(MainStructure.Nodes, MainStructure.Connectors)
                    Dim ang As Double = GeometryHelpers.FindAnglefromX(ps1, ps2)
                    ' For a segment whose ends share the same X, the cosine and sine are rounded
                    ' to eiApproxDecimalNumber places. If the angle is then a quarter turn, its
                    ' cosine, a tiny non-zero in floating point, rounds to 0: ps1 (5,0) and ps2
                    ' (5,8) keep X at exactly 5.
                    If ps1.X = ps2.X Then
                        If Start Then
                            Result.Z = Me.ElevationOne
                            Result.X = ps1.X + Me.OFFset1 * Math.Round(Math.Cos(ang), eiApproxDecimalNumber)
                            Result.Y = ps1.Y + Me.OFFset1 * Math.Round(Math.Sin(ang), eiApproxDecimalNumber)
                        Else
                            Result.Z = Me.ElevationTwo
                            Result.X = ps1.X + Me.OFFset2 * Math.Round(Math.Cos(ang), eiApproxDecimalNumber)
                            Result.Y = ps1.Y + Me.OFFset2 * Math.Round(Math.Sin(ang), eiApproxDecimalNumber)
                        End If
                    Else
                        If Start Then
                            Result.Z = Me.ElevationOne
                            Result.X = ps1.X + Me.OFFset1 * Math.Cos(ang)
                            Result.Y = ps1.Y + Me.OFFset1 * Math.Sin(ang)
                        Else
                            Result.Z = Me.ElevationTwo
                            Result.X = ps1.X + Me.OFFset2 * Math.Cos(ang)
                            Result.Y = ps1.Y + Me.OFFset2 * Math.Sin(ang)
                        End If
                    End If

                Case CachedWeight

            End Select
            Return Result
        End Function
    End Class

End Module
