' Places strut end points in plan and elevation from walers, other struts or a polar length and
' angle, and derives the section sizes, elevations, plate allowances and offsets along the member
' that drawing and checking code reads. SetStartAndEndNodesAtMemberCenters fixes the two end nodes
' and their bearing angles by GENERALTYPE. A strut that bears on other struts first resolves those
' struts' ends through their own SetStartAndEndNodes, so node placement can recurse through a
' chain of connected struts. SetDrawNodesAndWalerAngles stores the resolved pair in PlanNodes. The
' query methods either walk the same tag links (IsWithinElevation, ReturnMyElevation) or read
' section data from the project model by StrutSectionType and SP_Index.
Partial Module StrutHelpers
    Partial Public Class Strut
        ''' <summary>
        ''' Index into PRS.Corners, PRS.Hangers or PRS.Stiffeners, depending on StrutSectionType. It
        ''' must be in range for that list, or PlanWidth and returnMemberHeight fall back to their
        ''' catch value.
        ''' </summary>
        Public SP_Index As Integer
        ''' <summary>
        ''' 0 selects PRS.Corners, 1 PRS.Hangers and 2 PRS.Stiffeners in PlanWidth and
        ''' returnMemberHeight. Any other value leaves the Double result at its default of zero.
        ''' </summary>
        Public StrutSectionType As Integer
        Public StartNodeIndex As Integer
        ''' <summary>
        ''' When True, the start point slides along waler WL1_Index by OFFset1 and takes that
        ''' waler's elevation. When False, the start stays at the node StartNodeIndex.
        ''' </summary>
        Public UseWaleN1 As Boolean
        Public WL1_Index As Integer
        ''' <summary>
        ''' Distance from the waler end that matches StartNodeIndex, used only when UseWaleN1 is
        ''' set. For struts that start on another strut, it is instead the distance along that
        ''' strut, measured from its start, or from its end when OffsetStartFromEnd is set.
        ''' </summary>
        Public OFFset1 As Double
        Public EndNodeIndex As Integer
        Public UseWaleN2 As Boolean
        Public WL2_Index As Integer
        ''' <summary>
        ''' Mirror of OFFset1 for the end: used along waler WL2_Index when UseWaleN2 is set, or
        ''' along the end strut under OffsetFromEnd.
        ''' </summary>
        Public OFFset2 As Double
        ''' <summary>
        ''' ReturnNodeFromStartOffset reads the first True entry as the segment index. The array
        ''' must be allocated before that call, because GetUpperBound is read on it.
        ''' </summary>
        Public IsActive() As Boolean
        Public GENERALTYPE As Integer
        ' GENERALTYPE codes as SetStartAndEndNodes names them: 0 strut between walers, 1 at an angle
        ' from the start waler with the section's free length, 2 splay ending on another strut,
        ' 3 starting on another strut, 4 above a waler with both angles 0 (as SetStrutAngles and
        ' RemoveNonConnectedStrutSplaysAndStrutsToStruts read them); the last three have no
        ' number in the files and take the next free ones.
        Public Enum mConnectTypes
            ToWallByDist = 0
            AtAngleWithStart = 1
            ToWallDirectionToStrut = 2
            AtAngleWithStartAtPoint = 3
            StruthAboveWalerDirectionToWall = 4
            ToWallPerpendicular = 5
            ConnWallToGeneralConnection = 6
            ToWallUserAngle2 = 7
        End Enum

        Public Const TypeTwo As Integer = 2
        Public Const TypeThree As Integer = 3
        Public Const TypeFour As Integer = 4
        Public Const TypeFive As Integer = 5

        Public AngleZ As Double
        Public AngleXY As Double 'Angle XY 
        ''' <summary>
        ''' When True, case 1 placement always uses Luser as the strut length instead of the
        ''' support's free length.
        ''' </summary>
        Public UseCustomL As Boolean
        Public Luser As Double 'DETERMINING THE SPAN OF THE STRUT FOR CORNER STRUTS
        Public Geometry As PathDetection.PathShape
        Public Tag As String
        ''' <summary>
        ''' Chooses whether OFFset2 is measured back from the far end of the strut this one ends on
        ''' (True) or forward from its start (False).
        ''' </summary>
        Public OffsetFromEnd As Boolean
        Public OffsetStartFromEnd As Boolean
        ''' <summary>
        ''' Filled from the StartN value that SetStartAndEndNodes returns inside
        ''' SetDrawNodesAndWalerAngles; CurrentSpacing is filled from StartZ the same way.
        ''' </summary>
        Public CurrentRotation As Double
        Public CurrentSpacing As Double
        Public Shared CachedWeight As Integer
        Public Shared ActiveCount As Integer
        Public Shared CachedRatio As Integer
        Public Shared DefaultTwo As Integer

        ''' <summary>
        ''' Returns through ByRef StartDP and EndDp the strut's end points, and through
        ''' StartAngleRAD and EndAngleRAD the plan bearings of whatever each end sits on. Waler ends
        ''' are offset along the waler. Case 1 ends are projected by length and angles.
        ''' Strut-to-strut ends are interpolated along the other strut's plan line.
        ''' </summary>
        Public Sub SetStartAndEndNodesAtMemberCenters(ByRef StartDP As NodeTools.Node, ByRef EndDp As NodeTools.Node, ByRef DSNODES As List(Of NodeTools.Node), ByRef WP As List(Of WallModel.WallPerimeter), ByRef WL As List(Of WalerAnalysis.Waler), ByRef PRS As CountryLookup.ProjectModel, Optional ByRef StartAngleRAD As Double = 0, Optional ByRef EndAngleRAD As Double = 0)
            Dim Walerdp1Start As NodeTools.Node = New NodeTools.Node(False)
            Dim Walerdp1End As NodeTools.Node = New NodeTools.Node(False)
            Dim Walerdp2Start As NodeTools.Node = New NodeTools.Node(False)
            Dim Walerdp2End As NodeTools.Node = New NodeTools.Node(False)
            ' Both ends start as copies of the design nodes, so any branch below that does not
            ' move an end leaves it exactly on its node, Z included.
            StartDP = DSNODES(StartNodeIndex).Clone(False)
            EndDp = DSNODES(EndNodeIndex).Clone(False)
            Dim WPIndex As Integer = 0
            ' Everything except the strut-to-strut type goes through this branch. That type is
            ' handled in the Else at the bottom, where both ends may sit on other struts.
            If GENERALTYPE <> BinaryResources.GetInt(2) Then
                Dim OFFset1Final As Double = BinaryResources.GetDouble(8)
                Dim OFFset2Final As Double = BinaryResources.GetDouble(8)
                If UseWaleN1 Then
                    OFFset1Final = OFFset1
                End If
                If UseWaleN2 Then
                    OFFset2Final = OFFset2
                End If

                If UseWaleN1 Then
                    ' StartN1 is compared with StartNodeIndex below to decide which waler end the
                    ' offset is measured from. EndN1 is read but plays no part in the result.
                    Dim StartN1 As Integer = WL(Me.WL1_Index).GetStartNodeIndex(WP)
                    Dim EndN1 As Integer = WL(Me.WL1_Index).GetEndNodeIndex(WP)
                    StartAngleRAD = WL(Me.WL1_Index).GetHorizontalAngleRAD(DSNODES, PRS.Connectors, WP, False)
                    StartAngleRAD += BinaryResources.GetDouble(84)

                    Dim SEDPS As List(Of NodeTools.Node) = WL(Me.WL1_Index).GetStartEndNodes(DSNODES, PRS.Connectors, WP, PRS.Walers, False)
                    ' GetStartEndNodes returns the waler ends in the waler's own order. Swapping
                    ' them makes Walerdp1Start the end at this strut's start node, so OFFset1
                    ' always runs away from that node along the waler.
                    If StartNodeIndex = StartN1 Then
                        Walerdp1Start = SEDPS(0).Clone(False)
                        Walerdp1End = SEDPS(1).Clone(False)
                    Else
                        Walerdp1Start = SEDPS(1).Clone(False)
                        Walerdp1End = SEDPS(0).Clone(False)
                    End If
                    ' Unit direction of the waler in plan. For a waler from (0,0) to (3,4): DHI is
                    ' 5, CosTheta 0.6 and SinTheta 0.8. With OFFset1 of 10 the start lands at
                    ' (6,8).
                    Dim DHI As Double = Math.Sqrt(((Walerdp1End.X - Walerdp1Start.X) ^ 2) + ((Walerdp1End.Y - Walerdp1Start.Y) ^ 2))
                    Dim CosTheta As Double = (Walerdp1End.X - Walerdp1Start.X) / DHI
                    Dim SinTheta As Double = (Walerdp1End.Y - Walerdp1Start.Y) / DHI
                    StartDP.X = Walerdp1Start.X + (OFFset1Final * CosTheta)
                    StartDP.Y = Walerdp1Start.Y + (OFFset1Final * SinTheta)
                    StartDP.Z = WL(Me.WL1_Index).Elevation
                    ' Remembered for case 1, which uses this waler's perimeter to find the design
                    ' section. It stays 0 when UseWaleN1 is False.
                    WPIndex = WL(Me.WL1_Index).WP_Index
                End If

                Select Case GENERALTYPE
                    Case 0
                        ' Same procedure as for waler 1, applied to the end with WL2_Index,
                        ' EndNodeIndex and OFFset2. When UseWaleN2 is False the end keeps its
                        ' cloned node position.
                        If UseWaleN2 Then
                            Dim StartN1 As Integer = WL(Me.WL2_Index).GetStartNodeIndex(WP)
                            Dim EndN1 As Integer = WL(Me.WL2_Index).GetEndNodeIndex(WP)
                            EndAngleRAD = WL(Me.WL2_Index).GetHorizontalAngleRAD(DSNODES, PRS.Connectors, WP, False)
                            EndAngleRAD += BinaryResources.GetDouble(84)
                            Dim SEDPS As List(Of NodeTools.Node) = WL(Me.WL2_Index).GetStartEndNodes(DSNODES, PRS.Connectors, WP, PRS.Walers, False)
                            If EndNodeIndex = StartN1 Then
                                Walerdp2Start = SEDPS(0).Clone(False)
                                Walerdp2End = SEDPS(1).Clone(False)
                            Else
                                Walerdp2Start = SEDPS(1).Clone(False)
                                Walerdp2End = SEDPS(0).Clone(False)
                            End If

                            Dim DHI As Double = Math.Sqrt(((Walerdp2End.X - Walerdp2Start.X) ^ 2) + ((Walerdp2End.Y - Walerdp2Start.Y) ^ 2))
                            Dim CosTheta As Double = (Walerdp2End.X - Walerdp2Start.X) / DHI
                            Dim SinTheta As Double = (Walerdp2End.Y - Walerdp2Start.Y) / DHI
                            EndDp.X = Walerdp2Start.X + (OFFset2Final * CosTheta)
                            EndDp.Y = Walerdp2Start.Y + (OFFset2Final * SinTheta)
                            EndDp.Z = WL(Me.WL2_Index).Elevation
                        End If
                    Case 1
                        Dim CURRENTL As Double = 0.0R
                        ' The strut length comes from the design section support that the start
                        ' waler points at. A negative support index falls back to Luser. Any
                        ' failure in the lookup chain, such as an index out of range, falls back
                        ' to the resource value in the Catch.
                        If UseCustomL = False Then
                            Try
                                Dim WALESPINDEX As Integer = WL(Me.WL1_Index).SP_Index
                                If WALESPINDEX >= 0 Then
                                    CURRENTL = PRS.DesignSections(WP(WPIndex).DS_Index).Supports2(WALESPINDEX).Lfree
                                Else
                                    CURRENTL = Luser
                                End If
                            Catch ex As Exception
                                CURRENTL = BinaryResources.GetDouble(8)
                            End Try
                        Else
                            CURRENTL = Luser
                        End If
                        ' Converts the stored degree angles to radians with the same resource
                        ' ratio that SetStrutAnglesThetaOneTwoDegrees uses inverted.
                        Dim CurrentAngleZRAD As Double = (Me.AngleZ * BinaryResources.GetDouble(10)) / BinaryResources.GetDouble(90)
                        Dim CurrentAngleXYRAD As Double = (Me.AngleXY * BinaryResources.GetDouble(10)) / BinaryResources.GetDouble(90)
                        ' The plan direction is the waler's horizontal angle, shifted by a
                        ' resource constant and then turned by the user's AngleXY. EndDp is then
                        ' placed CURRENTL away from StartDP along that direction, tilted by
                        ' AngleZ.
                        Dim dpmAngleTHETA1 As Double = WL(Me.WL1_Index).GetHorizontalAngleRAD(DSNODES, PRS.Connectors, WP, False) - BinaryResources.GetDouble(12) + CurrentAngleXYRAD
                        EndDp = GeometryHelpers.Return_NodeFromPolarRotation(StartDP, CURRENTL, dpmAngleTHETA1, CurrentAngleZRAD, True)
                    Case 2
                        ' Matching its own tag would make the strut resolve itself, so that case
                        ' leaves EndDp on its node.
                        If EndConnectionItemTag = Tag Then
                        Else
                            Dim TempEndStrut As Strut = ReturnFromTag(PRS.Struts, EndConnectionItemTag)
                            If TempEndStrut IsNot Nothing Then
                                Dim ConnStartDp As NodeTools.Node = New NodeTools.Node(False)
                                Dim ConnEndDp As NodeTools.Node = New NodeTools.Node(False)
                                Dim _StartN As Double = 0.0R
                                Dim _StartZ As Double = 0.0R
                                ' Resolves the other strut with its own placement, without
                                ' connector checks. If that strut itself ends on struts, this call
                                ' recurses further. A tag not found in PRS.Struts leaves EndDp on
                                ' its node.
                                TempEndStrut.SetStartAndEndNodes(ConnStartDp, ConnEndDp, DSNODES, _StartN, _StartZ, WP, WL, False, PRS, False, False)
                                Dim StrutLength As Double = GeometryHelpers.Node_DistancePlan(ConnStartDp, ConnEndDp)
                                If OffsetFromEnd = True Then
                                    ' Linear interpolation along the other strut's plan line; only
                                    ' X and Y move. For a plan length of 10 and OFFset2 of 2, the
                                    ' fraction is 0.8 from the end or 0.2 from the start.
                                    ' EndAngleRAD is set to the bearing of that strut.
                                    EndDp.X = ConnStartDp.X + ((StrutLength - Me.OFFset2) / StrutLength) * (ConnEndDp.X - ConnStartDp.X)
                                    EndDp.Y = ConnStartDp.Y + ((StrutLength - Me.OFFset2) / StrutLength) * (ConnEndDp.Y - ConnStartDp.Y)
                                    EndAngleRAD = GeometryHelpers.FindAnglefromX(ConnStartDp, ConnEndDp)
                                Else
                                    EndDp.X = ConnStartDp.X + ((Me.OFFset2) / StrutLength) * (ConnEndDp.X - ConnStartDp.X)
                                    EndDp.Y = ConnStartDp.Y + ((Me.OFFset2) / StrutLength) * (ConnEndDp.Y - ConnStartDp.Y)
                                    EndAngleRAD = GeometryHelpers.FindAnglefromX(ConnStartDp, ConnEndDp)
                                End If
                            End If
                        End If
                End Select
                ' Both candidate points are copies of EndDp, so the distance test keeps EndDp's X
                ' and Y as they are. Only EndAngleRAD is changed for this type, by the resource
                ' constant.
                If GENERALTYPE = BinaryResources.GetInt(3) Then
                    Dim AngleRad As Double = GeometryHelpers.FindAnglefromX(StartDP, EndDp)
                    EndAngleRAD -= BinaryResources.GetDouble(12)
                    Dim jsPI_DP As New NodeTools.Node(False)
                    Dim jsPI_DP2 As New NodeTools.Node(False)
                    jsPI_DP.X = EndDp.X
                    jsPI_DP.Y = EndDp.Y
                    jsPI_DP2.X = EndDp.X
                    jsPI_DP2.Y = EndDp.Y

                    Dim DIS1 As Double = GeometryHelpers.Node_DistancePlan(jsPI_DP, StartDP)
                    Dim DIS2 As Double = GeometryHelpers.Node_DistancePlan(StartDP, jsPI_DP2)
                    If DIS1 <= DIS2 Then
                        EndDp.X = jsPI_DP.X
                        EndDp.Y = jsPI_DP.Y
                    Else
                        EndDp.X = jsPI_DP2.X
                        EndDp.Y = jsPI_DP2.Y
                    End If
                End If
            Else
                ' Start end on another strut, resolved as the end is in case 2. Here the start
                ' angle is the other strut's bearing shifted by the resource constant. The sign
                ' flips with OffsetStartFromEnd, and so does the end's shift below, but the other
                ' way round.
                If StartConnectionItemTag = Tag Then
                Else
                    Dim TempStartStrut As Strut = ReturnFromTag(PRS.Struts, StartConnectionItemTag)
                    If TempStartStrut IsNot Nothing Then
                        Dim ConnStartDp As NodeTools.Node = New NodeTools.Node(False)
                        Dim ConnEndDp As NodeTools.Node = New NodeTools.Node(False)
                        Dim _StartN As Double = 0.0R
                        Dim _StartZ As Double = 0.0R
                        TempStartStrut.SetStartAndEndNodes(ConnStartDp, ConnEndDp, DSNODES, _StartN, _StartZ, WP, WL, False, PRS, False, False)
                        Dim StrutLength As Double = GeometryHelpers.Node_DistancePlan(ConnStartDp, ConnEndDp)
                        If OffsetStartFromEnd = True Then
                            StartDP.X = ConnStartDp.X + ((StrutLength - Me.OFFset1) / StrutLength) * (ConnEndDp.X - ConnStartDp.X)
                            StartDP.Y = ConnStartDp.Y + ((StrutLength - Me.OFFset1) / StrutLength) * (ConnEndDp.Y - ConnStartDp.Y)
                            StartAngleRAD = GeometryHelpers.FindAnglefromX(ConnStartDp, ConnEndDp) - BinaryResources.GetDouble(12)
                        Else
                            StartDP.X = ConnStartDp.X + ((Me.OFFset1) / StrutLength) * (ConnEndDp.X - ConnStartDp.X)
                            StartDP.Y = ConnStartDp.Y + ((Me.OFFset1) / StrutLength) * (ConnEndDp.Y - ConnStartDp.Y)
                            StartAngleRAD = GeometryHelpers.FindAnglefromX(ConnStartDp, ConnEndDp) + BinaryResources.GetDouble(12)
                        End If
                    End If
                End If
                ' The end is handled independently of the start, so a strut can be placed between
                ' two different struts. Each unmatched tag leaves that end on its design node.
                If EndConnectionItemTag = Tag Then
                Else
                    Dim TempEndStrut As Strut = ReturnFromTag(PRS.Struts, EndConnectionItemTag)
                    If TempEndStrut IsNot Nothing Then
                        Dim ConnStartDp As NodeTools.Node = New NodeTools.Node(False)
                        Dim ConnEndDp As NodeTools.Node = New NodeTools.Node(False)
                        Dim _StartN As Double = 0.0R
                        Dim _StartZ As Double = 0.0R
                        TempEndStrut.SetStartAndEndNodes(ConnStartDp, ConnEndDp, DSNODES, _StartN, _StartZ, WP, WL, False, PRS, False, False)
                        Dim StrutLength As Double = GeometryHelpers.Node_DistancePlan(ConnStartDp, ConnEndDp)
                        If OffsetFromEnd = True Then
                            EndDp.X = ConnStartDp.X + ((StrutLength - Me.OFFset2) / StrutLength) * (ConnEndDp.X - ConnStartDp.X)
                            EndDp.Y = ConnStartDp.Y + ((StrutLength - Me.OFFset2) / StrutLength) * (ConnEndDp.Y - ConnStartDp.Y)
                            EndAngleRAD = GeometryHelpers.FindAnglefromX(ConnStartDp, ConnEndDp) + BinaryResources.GetDouble(12)
                        Else
                            EndDp.X = ConnStartDp.X + ((Me.OFFset2) / StrutLength) * (ConnEndDp.X - ConnStartDp.X)
                            EndDp.Y = ConnStartDp.Y + ((Me.OFFset2) / StrutLength) * (ConnEndDp.Y - ConnStartDp.Y)
                            EndAngleRAD = GeometryHelpers.FindAnglefromX(ConnStartDp, ConnEndDp) - BinaryResources.GetDouble(12)
                        End If
                    End If
                End If
            End If

        End Sub
        ''' <summary>
        ''' Reports, through the two ByRef flags, whether a ledger connection with a beam type above
        ''' zero exists at waler 1 or waler 2 for this strut. The flags are only ever set to True,
        ''' so the caller must pass them in as False. Nothing happens when TRUTH is False or no
        ''' ledger carries this strut's tag.
        ''' </summary>
        Public Sub HasStartEndConnectors(ByRef StartDp As NodeTools.Node, ByRef EndDp As NodeTools.Node, ByRef DPs As List(Of NodeTools.Node), ByRef StartN As Double, ByRef StartZ As Double, ByRef WP As List(Of WallModel.WallPerimeter), ByRef WL As List(Of WalerAnalysis.Waler), ByVal TRUTH As Boolean, ByRef PRS As CountryLookup.ProjectModel, Optional ByRef ConnectionStartFlag As Boolean = False, Optional ByRef ConnectionEndFlag As Boolean = False)
            If TRUTH Then
                ' The ledgers are narrowed to those recorded against this strut's Tag. The first
                ' one whose WALER_TAG matches a waler's Tag decides that end.
                Dim FILTERED As List(Of ConnectionLayout.SteelConnection) = ConnectionLayout.SteelConnection.ReturnListForStrutTag(PRS.Ledgers, Tag)
                If FILTERED.Count <= 0 Then

                Else
                    Dim Angl As Double = GeometryHelpers.FindAnglefromX(StartDp, EndDp)
                    Dim Hx As Double = PlanWidth(PRS)
                    Dim w1Index As Integer = -1
                    Dim w2Index As Integer = -1
                    If UseWaleN1 Then
                        For ItemIndex = 0 To FILTERED.Count - 1
                            If WL(WL1_Index).Tag = FILTERED.Item(ItemIndex).WALER_TAG Then
                                w1Index = ItemIndex
                                Exit For
                            End If
                        Next
                    End If
                    ' The end waler is checked only for GENERALTYPE 0. Every other type leaves
                    ' w2Index at -1 and ConnectionEndFlag untouched.
                    If GENERALTYPE = 0 Then
                        If UseWaleN2 Then
                            For ItemIndex = 0 To FILTERED.Count - 1
                                If WL(WL2_Index).Tag = FILTERED.Item(ItemIndex).WALER_TAG Then
                                    w2Index = ItemIndex
                                    Exit For
                                End If
                            Next
                        End If

                    End If
                    If w1Index >= 0 Then
                        If FILTERED.Item(w1Index).ConnectionBeamType > 0 Then
                            ConnectionStartFlag = True
                        End If
                    End If

                    If w2Index >= 0 Then
                        If FILTERED.Item(w2Index).ConnectionBeamType > 0 Then
                            ConnectionEndFlag = True
                        End If
                    End If

                End If

            End If
        End Sub
        ''' <summary>
        ''' Fills PlanNodes with a fresh two-item list [start, end] from SetStartAndEndNodes with
        ''' TRUTH set, replacing any earlier list. The flags pass straight through to that call.
        ''' </summary>
        Public Sub SetDrawNodesAndWalerAngles(ByRef DSNODES As List(Of NodeTools.Node), ByRef WP As List(Of WallModel.WallPerimeter), ByRef WL As List(Of WalerAnalysis.Waler), ByVal TRUTH As Boolean, ByRef PRS As CountryLookup.ProjectModel, Optional ByRef ConnectionStartFlag As Boolean = False, Optional ByRef ConnectionEndFlag As Boolean = False)
            Dim StartDP As NodeTools.Node = Nothing
            Dim ENDDP As NodeTools.Node = Nothing
            Dim StartN As Double = 0
            Dim StartZ As Double = 0
            SetStartAndEndNodes(StartDP, ENDDP, DSNODES, StartN, StartZ, WP, WL, True, PRS, ConnectionStartFlag, ConnectionEndFlag)
            PlanNodes = New List(Of NodeTools.Node)
            PlanNodes.Add(StartDP)
            PlanNodes.Add(ENDDP)
            Me.CurrentRotation = StartN
            Me.CurrentSpacing = StartZ
        End Sub
        ''' <summary>
        ''' True when any level this strut bears on lies within ErrorZ of FloorZ. For the
        ''' strut-to-strut type the answer is taken from the connected struts found in
        ''' ListOfStrutsWithoutWales, by recursion. A tag not in that list counts as not matching.
        ''' </summary>
        Public Function IsWithinElevation(ByRef WL As List(Of WalerAnalysis.Waler), ByRef FloorZ As Double, ByRef ErrorZ As Double, ByRef ListOfStrutsWithoutWales As List(Of Strut)) As Boolean
            ' The end strut is tried only when the start strut is missing or not within tolerance.
            ' If neither matches, control falls through to the final Return False.
            If Me.GENERALTYPE = BinaryResources.GetInt(2) Then
                Dim ConnectTheseStDev As Strut = ReturnFromTag(ListOfStrutsWithoutWales, StartConnectionItemTag)
                If ConnectTheseStDev IsNot Nothing Then
                    If ConnectTheseStDev.IsWithinElevation(WL, FloorZ, ErrorZ, ListOfStrutsWithoutWales) = True Then
                        Return True
                    End If
                End If
                Dim ConnectTheseEndDev As Strut = ReturnFromTag(ListOfStrutsWithoutWales, EndConnectionItemTag)
                If ConnectTheseEndDev IsNot Nothing Then
                    If ConnectTheseEndDev.IsWithinElevation(WL, FloorZ, ErrorZ, ListOfStrutsWithoutWales) = True Then
                        Return True
                    End If
                End If
            ElseIf Me.GENERALTYPE = BinaryResources.GetInt(16) Then
                ' This type carries its own two elevations, and either one within tolerance is
                ' enough.
                If GeometryHelpers.VAL_IsWithinTolerance(ElevationOne, FloorZ, ErrorZ) Then
                    Return True
                End If
                If GeometryHelpers.VAL_IsWithinTolerance(ElevationTwo, FloorZ, ErrorZ) Then
                    Return True
                End If

                Return False
            Else

                ' Walers are checked only where the flag for that end is set. A strut on no waler
                ' returns False.
                If UseWaleN1 Then
                    If GeometryHelpers.VAL_IsWithinTolerance(WL(WL1_Index).Elevation, FloorZ, ErrorZ) Then
                        Return True
                    End If
                End If
                If UseWaleN2 Then
                    If GeometryHelpers.VAL_IsWithinTolerance(WL(WL2_Index).Elevation, FloorZ, ErrorZ) Then
                        Return True
                    End If
                End If

            End If


            Return False

        End Function
        ''' <summary>
        ''' The level of the strut, read the way IsWithinElevation tests it: a strut joined to
        ''' other struts takes the level of the first one found, the type with its own elevations
        ''' its first one, any other the waler it sits on, else its start node.
        ''' </summary>
        Public Function ReturnMyElevation(ByRef Nodes As List(Of NodeTools.Node), ByRef WL As List(Of WalerAnalysis.Waler), ByRef ListOfStruts As List(Of Strut)) As Double
            If Me.GENERALTYPE = BinaryResources.GetInt(2) Then
                Dim ConnectedStrut As Strut = ReturnFromTag(ListOfStruts, StartConnectionItemTag)
                If ConnectedStrut Is Nothing Then ConnectedStrut = ReturnFromTag(ListOfStruts, EndConnectionItemTag)
                ' The IsNot Me test stops a strut whose tag points at itself from recursing
                ' forever. Such a strut, or one with no connected strut found, drops through to
                ' its start node's Z.
                If ConnectedStrut IsNot Nothing AndAlso ConnectedStrut IsNot Me Then
                    Return ConnectedStrut.ReturnMyElevation(Nodes, WL, ListOfStruts)
                End If
            ElseIf Me.GENERALTYPE = BinaryResources.GetInt(16) Then
                Return ElevationOne
            Else
                If UseWaleN1 Then Return WL(WL1_Index).Elevation
                If UseWaleN2 Then Return WL(WL2_Index).Elevation
            End If
            Return Nodes(StartNodeIndex).Z
        End Function
        ''' <summary>
        ''' Plan width of the section scaled by PRS.GeneralInfo.Span. Section type 0 starts from bf
        ''' and switches to D when the beam Type is 1 or the section is flat. A double member adds
        ''' Hspace after scaling: bf of 0.3, Span of 1000 and Hspace of 50 give 350.
        ''' </summary>
        Public Function PlanWidth(ByRef PRS As CountryLookup.ProjectModel) As Double
            Dim ProfDim As Double

            Try
                Select Case StrutSectionType
                    Case 0
                        ProfDim = PRS.Corners(Me.SP_Index).BeamData.bf
                        If PRS.Corners(SP_Index).BeamData.Type <> 1 Then
                            If PRS.Corners(SP_Index).BeamData.IsFlat Then
                                ProfDim = PRS.Corners(SP_Index).BeamData.D
                            End If
                        Else
                            ProfDim = PRS.Corners(SP_Index).BeamData.D
                        End If
                        ' Scaling happens before Hspace is added, so Hspace is taken as already in
                        ' the scaled unit.
                        ProfDim *= PRS.GeneralInfo.Span
                        If PRS.Corners(SP_Index).IsDoubleMember Then
                            ProfDim += PRS.Corners(SP_Index).Hspace

                        End If
                    Case 1
                        If PRS.Hangers(Me.SP_Index).MainStrutSection.BeamData.Type <> 1 Then
                            If PRS.Hangers(Me.SP_Index).MainStrutSection.BeamData.IsFlat Then
                                ProfDim = PRS.Hangers(SP_Index).MainStrutSection.BeamData.D
                            End If
                        Else
                            ProfDim = PRS.Hangers(Me.SP_Index).MainStrutSection.BeamData.D
                        End If
                        ProfDim *= PRS.GeneralInfo.Span
                        If PRS.Hangers(SP_Index).MainStrutSection.IsDoubleMember Then
                            ProfDim += PRS.Hangers(Me.SP_Index).MainStrutSection.Hspace
                        End If
                    Case 2
                        ' Stiffeners use Breadth directly, with no flat or double-member handling.
                        ProfDim = PRS.Stiffeners(Me.SP_Index).Breadth
                        ProfDim *= PRS.GeneralInfo.Span
                End Select
            Catch ex As Exception
                ' Any failed lookup, such as SP_Index out of range for the chosen list, returns
                ' the resource value instead of throwing.
                Return BinaryResources.GetDouble(8)
            End Try
            Return ProfDim
        End Function
        ''' <summary>
        ''' Counterpart of PlanWidth for the other section dimension. It uses D, except that a flat
        ''' section whose Type is not 1 uses bf. A flat member therefore swaps width and height
        ''' between the two methods. Double-member spacing is not added here.
        ''' </summary>
        Public Function returnMemberHeight(ByRef PRS As CountryLookup.ProjectModel) As Double
            Dim ProfDim As Double
            Try
                Select Case StrutSectionType
                    Case 0
                        ProfDim = PRS.Corners(Me.SP_Index).BeamData.D
                        If PRS.Corners(Me.SP_Index).BeamData.Type <> 1 Then
                            If PRS.Corners(Me.SP_Index).BeamData.IsFlat Then
                                ProfDim = PRS.Corners(Me.SP_Index).BeamData.bf

                            End If
                        Else
                            ProfDim = PRS.Corners(Me.SP_Index).BeamData.D
                        End If

                        ProfDim *= PRS.GeneralInfo.Span
                    Case 1
                        If PRS.Hangers(Me.SP_Index).MainStrutSection.BeamData.Type <> 1 Then
                            ProfDim = PRS.Hangers(Me.SP_Index).MainStrutSection.BeamData.D

                            If PRS.Hangers(Me.SP_Index).MainStrutSection.BeamData.IsFlat Then
                                ProfDim = PRS.Hangers(Me.SP_Index).MainStrutSection.BeamData.bf
                            End If
                        Else
                            ProfDim = PRS.Hangers(Me.SP_Index).MainStrutSection.BeamData.D
                        End If

                        ProfDim *= PRS.GeneralInfo.Span
                    Case 2
                        ' Stiffeners use Depth, scaled by Span like the other cases.
                        ProfDim = PRS.Stiffeners(Me.SP_Index).Depth
                        ProfDim *= PRS.GeneralInfo.Span
                End Select
            Catch ex As Exception
                Return BinaryResources.GetDouble(8)
            End Try
            Return ProfDim
        End Function


        ''' <summary>
        ''' Resets aExtraL, then, when a start plate tag is set and the plate is found in PL, adds
        ''' the plate thickness scaled by LS.Span to it. The plate is drawn in plan at AP, turned by
        ''' aAngleRAD, into GR and gx. The caller can lengthen the drawn strut by aExtraL.
        ''' </summary>
        Public Sub DrawStartPlate(ByRef GR As Graphics, ByRef LP As GraphDrawing2.GraphSettings, ByRef pw As Integer, ByRef ph As Integer, ByRef AP As NodeTools.Node, ByRef aAngleRAD As Double, ByRef aExtraL As Double, ByRef gx As Drawing2D.GraphicsPath, ByRef PL As List(Of SlopeStability2.BearingPlate), ByRef LS As ProjectInfoHelper.ProjectInfo2)
            aExtraL = BinaryResources.GetDouble(8)
            ' The tag must be longer than the resource count before a lookup is attempted.
            ' Otherwise aExtraL keeps its reset value and nothing is drawn.
            If AttachedStartPlateTag.Length > BinaryResources.GetInt(3) Then


                Dim PLATEDRAWOBJ As SlopeStability2.BearingPlate
                PLATEDRAWOBJ = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(PL, AttachedStartPlateTag)
                If PLATEDRAWOBJ IsNot Nothing Then

                    ' Thickness is scaled by LS.Span here, not by PRS.GeneralInfo.Span as in the
                    ' section-size methods.
                    aExtraL = aExtraL + (PLATEDRAWOBJ.Thickness * LS.Span)
                    PLATEDRAWOBJ.DrawPlan(GR, AP, LP, pw, ph, LS, aAngleRAD, Color.Yellow, gx)

                End If
            End If
        End Sub
        ''' <summary>
        ''' Same steps as DrawStartPlate for the end plate tag. aExtraL is reset on every call, so
        ''' start and end allowances must be read separately.
        ''' </summary>
        Public Sub DrawEndPlate(ByRef GR As Graphics, ByRef LP As GraphDrawing2.GraphSettings, ByRef pw As Integer, ByRef ph As Integer, ByRef AP As NodeTools.Node, ByRef aAngleRAD As Double, ByRef aExtraL As Double, ByRef gx As Drawing2D.GraphicsPath, ByRef PL As List(Of SlopeStability2.BearingPlate), ByRef LS As ProjectInfoHelper.ProjectInfo2)
            aExtraL = BinaryResources.GetDouble(8)
            If AttachedEndPlateTag.Length > BinaryResources.GetInt(3) Then


                Dim PLATEDRAWOBJ As SlopeStability2.BearingPlate
                PLATEDRAWOBJ = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(PL, AttachedEndPlateTag)
                If PLATEDRAWOBJ IsNot Nothing Then

                    aExtraL = aExtraL + (PLATEDRAWOBJ.Thickness * LS.Span)
                    PLATEDRAWOBJ.DrawPlan(GR, AP, LP, pw, ph, LS, aAngleRAD, Color.Yellow, gx)

                End If
            End If
        End Sub
        ''' <summary>
        ''' Projects ConnectionPlatePos onto the plan line of segment NaStartEndNodesList and writes
        ''' the foot into WallIntersectionPos. It then gives that foot the Z found by linear
        ''' interpolation along the segment and returns its 3D distance from the segment start.
        ''' </summary>
        Public Function ReturnDistanceFromStartNode(ByRef ConnectionPlatePos As NodeTools.Node, ByRef PRS As CountryLookup.ProjectModel, ByRef NaStartEndNodesList As Integer, ByRef WallIntersectionPos As NodeTools.Node) As Double
            Dim mNurbsList As List(Of NodeTools.Node)
            mNurbsList = GetStartEndNodes(NaStartEndNodesList, PRS.Nodes, PRS.GeneralInfo, PRS.Walers, False, PRS, False, False)
            ' Fewer than two nodes, or a failed projection, return the resource value.
            ' WallIntersectionPos may already have been written by the projection in that last
            ' case.
            If mNurbsList Is Nothing Then
                Return BinaryResources.GetDouble(3)
            ElseIf mNurbsList.Count <= 1 Then
                Return BinaryResources.GetDouble(3)
            End If
            Dim RetDBool As Boolean = GeometryHelpers.FindProjectionPointToLine(mNurbsList.Item(0), mNurbsList.Item(1), ConnectionPlatePos, WallIntersectionPos)
            If RetDBool = False Then
                Return BinaryResources.GetDouble(3)
            End If

            Dim TAA As Double = GeometryHelpers.Node_DistancePlan(mNurbsList.Item(0), mNurbsList.Item(1))
            Dim TBB As Double = TAA
            Dim KaEndLengthC As Double = GeometryHelpers.Node_DistancePlan(mNurbsList.Item(0), WallIntersectionPos)
            Dim KaEndLengthP As Double = KaEndLengthC
            ' Z grows in proportion to plan distance. With start Z 0, end Z 2, plan length 10 and
            ' the foot 4 from the start, Z is 0.8. The returned distance from (0,0,0) to (4,0,0.8)
            ' is then about 4.08.
            WallIntersectionPos.Z = mNurbsList.Item(0).Z + ((mNurbsList.Item(1).Z - mNurbsList.Item(0).Z) * KaEndLengthP / TBB)
            Return GeometryHelpers.Node_Distance(mNurbsList.Item(0), WallIntersectionPos)


        End Function
        ''' <summary>
        ''' Returns the point OffsetDistance along the first active segment, or Nothing when that
        ''' segment has fewer than two nodes or Find_NodeBetweenNodes fails.
        ''' </summary>
        Public Function ReturnNodeFromStartOffset(ByRef OffsetDistance As Double, ByRef PRS As CountryLookup.ProjectModel) As NodeTools.Node
            Dim FirstActiveIndex As Integer = 0
            ' If no entry is True, FirstActiveIndex stays 0 and the first segment is used.
            For ia = 0 To IsActive.GetUpperBound(0)
                If IsActive(ia) Then
                    FirstActiveIndex = ia
                    Exit For
                End If
            Next
            Dim cSp As List(Of NodeTools.Node)
            cSp = GetStartEndNodes(FirstActiveIndex, PRS.Nodes, PRS.GeneralInfo, PRS.Walers, False, PRS, False, False)
            If cSp Is Nothing Then
                Return Nothing
            ElseIf cSp.Count <= 1 Then
                Return Nothing
            End If
            Dim cP As New NodeTools.Node(False)
            Dim TAB As Double = GeometryHelpers.Node_Distance(cSp.Item(0), cSp.Item(1))
            Dim WhatBool As Boolean = GeometryHelpers.Find_NodeBetweenNodes(cSp.Item(0), cSp.Item(1), OffsetDistance, cP, True)
            If WhatBool = True Then
                Return cP
            End If
            Return Nothing

        End Function
        ''' <summary>
        ''' Converts a distance measured from either end into one measured from the start. With
        ''' Return_Length of 12, a distance of 3 from the end becomes 9. A distance from the start
        ''' is returned unchanged.
        ''' </summary>
        Public Function ReturnDistanceFromStartLength(ByRef StartDistance As Double, ByVal fromEND As Boolean, ByRef PRS As CountryLookup.ProjectModel) As Double
            If fromEND = False Then
                Return StartDistance
            Else
                Return Return_Length(PRS) - StartDistance
            End If

        End Function
        ''' <summary>
        ''' Turns the strut's plan bearing into angles, in degrees, against the members at each end.
        ''' Each angle is the supporting member's plan angle (THETA1RADPLAN or THETA2RADPLAN)
        ''' converted to degrees, plus a resource constant, minus the strut bearing in degrees.
        ''' TANGENTTHETA returns the bearing from end to start.
        ''' </summary>
        Public Sub SetStrutAnglesThetaOneTwoDegrees(ByRef THETA1DEGREES As Double, ByRef THETA2DEGREES As Double, ByRef currentDP As NodeTools.Node, ByRef currentDPB As NodeTools.Node, ByRef THETA1RADPLAN As Double, ByRef THETA2RADPLAN As Double, ByRef PT As List(Of NodeTools.Node), ByRef WP As List(Of WallModel.WallPerimeter), ByRef WL As List(Of WalerAnalysis.Waler), ByRef PRS As CountryLookup.ProjectModel, ByRef TANGENTTHETA As Double)
            ' Outside the strut-to-strut type, THETA1DEGREES is set only when the start bears on a
            ' waler. Otherwise it keeps whatever the caller passed in.
            If GENERALTYPE <> BinaryResources.GetInt(2) Then
                If UseWaleN1 Then
                    ' The first assignment holds the strut bearing in degrees only as a temporary
                    ' value; the next line replaces it with the relative angle.
                    THETA1DEGREES = GeometryHelpers.FindAnglefromX(currentDP, currentDPB) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                    THETA1DEGREES = (THETA1RADPLAN * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)) + BinaryResources.GetDouble(90) - THETA1DEGREES
                End If

            Else
                THETA1DEGREES = GeometryHelpers.FindAnglefromX(currentDP, currentDPB) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                THETA1DEGREES = (THETA1RADPLAN * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)) + BinaryResources.GetDouble(90) - THETA1DEGREES
            End If
            Select Case GENERALTYPE
                Case 0
                    If UseWaleN2 Then
                        ' The bearing is taken from end to start, so the end angle is measured
                        ' against the reversed strut direction.
                        TANGENTTHETA = GeometryHelpers.FindAnglefromX(currentDPB, currentDP)
                        THETA2DEGREES = TANGENTTHETA * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                        THETA2DEGREES = (THETA2RADPLAN * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)) + BinaryResources.GetDouble(90) - THETA2DEGREES
                    End If

                Case 2
                    TANGENTTHETA = GeometryHelpers.FindAnglefromX(currentDPB, currentDP)
                    THETA2DEGREES = TANGENTTHETA * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                    THETA2DEGREES = (THETA2RADPLAN * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)) + BinaryResources.GetDouble(90) - THETA2DEGREES

                Case 3
                    TANGENTTHETA = GeometryHelpers.FindAnglefromX(currentDPB, currentDP)
                    THETA2DEGREES = TANGENTTHETA * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                    THETA2DEGREES = (THETA2RADPLAN * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)) + BinaryResources.GetDouble(90) - THETA2DEGREES

                Case 4
                    ' This type forces both angles to the resource value but still returns the
                    ' reversed bearing in TANGENTTHETA.
                    THETA2DEGREES = BinaryResources.GetDouble(8)
                    THETA1DEGREES = BinaryResources.GetDouble(8)
                    TANGENTTHETA = GeometryHelpers.FindAnglefromX(currentDPB, currentDP)

                ' Types not listed, such as 1, leave THETA2DEGREES and TANGENTTHETA as the caller
                ' passed them.
                Case Else
                    ''DO NOTHING
            End Select
        End Sub

    End Class
End Module
