' Finds the plan positions along this waler where other members bear on it, measured from the
' waler's start node, and reduces the waler's element results to stage and project maxima. Struts,
' anchors and other walers extended onto this one are each recorded in one of two ways: as
' WalerFixity records whose Rank is 0, 1 or 2, or as parallel growing arrays whose type code is 1
' for anchors and 2 for extended walers. Find_iAtL and Find_iAtX map a distance onto an interval
' or onto the nearest station. SetMaxMomentShearStage and SetMaxAxialStage fill the per-stage
' peaks (DYmax, Mmax, Vmax, Pmax and others) from the element end arrays. The ReturnMax functions
' read those peaks, so those peaks must be filled before the ReturnMax functions are called.
Partial Module WalerAnalysis
    Partial Public Class Waler

        ' The side fixities of a strut end sit this share of its (angle-stretched) plan width either
        ' side of its axis: half the width, at its two webs.
        Private Const space_Intermediate_Strut_Web_Dist As Double = 0.5



        ''' <summary>
        ''' Appends one WalerFixity of Rank 0 for each strut end that sits on waler R, or three such
        ''' records in the spread mode, without checking any stage activity flag. Existing entries
        ''' in WallFixities are kept, and the new ones go after them. MemberIndex holds the strut's
        ''' index in Str, and EndSide tells which strut end (0 or 1) produced the record.
        ''' </summary>
        Private Sub PositionStrutArraysWalerFixitiesDontLookForActiveStage(ByRef Str As List(Of StrutHelpers.Strut), ByRef WallFixities As List(Of WalerFixity),
                                                                           ByRef R As Integer, ByRef myNodes As List(Of NodeTools.Node), ByRef Lines As List(Of GeometryHelpers.NodeWithLayers), ByRef WPs As List(Of WallModel.WallPerimeter), ByRef Walers As List(Of Waler), ByRef ActualWalerTypology As Boolean, ByRef myStage As CountryLookup.ProjectModel, Optional iItemIgnore As Integer = -1)
            Dim J As Integer
            Dim jEnd As Integer
            Dim i As Integer = WallFixities.Count - 1


            ' StrutPositionAnalysis picks how a strut end is modelled: 0 gives a point at the
            ' strut axis, and 1 gives the axis plus its two webs. Any other value adds nothing.
            Select Case StrutPositionAnalysis

                ' Point mode: a strut with both ends on waler R adds two records, one per end.
                Case 0

                    ' A Nothing strut list adds nothing and raises no error.
                    If Not Str Is Nothing Then
                        jEnd = Str.Count - 1
                        For J = 0 To jEnd
                            ' Struts whose GENERALTYPE equals iItemIgnore are skipped; the default
                            ' of -1 skips only struts whose type is -1.
                            If Not Str(J).GENERALTYPE = iItemIgnore Then


                                'Wale 1
                                If Str(J).UseWaleN1 Then
                                    ' A strut end counts only when its waler index equals R, so R
                                    ' must be this waler's index in the same numbering the struts
                                    ' use.
                                    If Str(J).WL1_Index = R Then
                                        'Check Waler ID or index
                                        i = i + 1
                                        Dim NodeWall As New WalerFixity
                                        NodeWall.Rank = 0
                                        ' True asks for the distance of the strut's first end. The
                                        ' second end below passes False and is tagged EndSide 1.
                                        NodeWall.Length3 = Str(J).DistanceFromStartWaleNode(Me, True, myNodes, Lines, WPs, Walers, ActualWalerTypology)
                                        NodeWall.EndSide = 0
                                        NodeWall.MemberIndex = J
                                        WallFixities.Add(NodeWall)
                                    End If
                                End If

                                'Wale 2
                                If Str(J).UseWaleN2 Then
                                    If Str(J).WL2_Index = R Then
                                        'Check Waler ID or index
                                        i = i + 1
                                        Dim NodeWall As New WalerFixity
                                        NodeWall.Rank = 0
                                        NodeWall.Length3 = Str(J).DistanceFromStartWaleNode(Me, False, myNodes, Lines, WPs, Walers, ActualWalerTypology)

                                        NodeWall.EndSide = 1
                                        NodeWall.MemberIndex = J
                                        WallFixities.Add(NodeWall)
                                    End If
                                End If
                            End If
                        Next

                    End If

                ' Spread mode: each strut end on waler R adds three fixities, at its axis and half
                ' its stretched width either side.
                Case 1

                    ' A is the angle from GetHorizontalAngleRAD turned by a quarter turn (90° =
                    ' π/2 rad). It is computed once per call and shared by every strut end below.
                    Dim A As Double = GetHorizontalAngleRAD(myStage.Nodes, myStage.Connectors, myStage.WallPerimeters, False)
                    A += 90 / 180 * Math.PI

                    If Not Str Is Nothing Then

                        jEnd = Str.Count - 1
                        For J = 0 To jEnd
                            If Not Str(J).GENERALTYPE = iItemIgnore Then


                                'Wale 1
                                If Str(J).UseWaleN1 Then
                                    If Str(J).WL1_Index = R Then
                                        'Check Waler ID or index

                                        Dim Ws1 As Double = Str(J).PlanWidth(myStage)
                                        Dim d1 = Str(J).DistanceFromStartWaleNode(Me, True, myNodes, Lines, WPs, Walers, ActualWalerTypology)

                                        Dim AngleWall1 = Str(J).MyAngle(myStage.Nodes, myStage.Walers, True, myStage.WallPerimeters, myStage)
                                        ' Widens the plan width by how far the strut's angle is
                                        ' off A. Example: width 0.4 with A − angle = 0 gives 0.4,
                                        ' so the webs sit at d−0.2 and d+0.2. At 60°, cos is 0.5,
                                        ' the width becomes 0.8, and the webs sit at d−0.4 and
                                        ' d+0.4.
                                        Ws1 = Ws1 / Math.Abs(Math.Cos(A - AngleWall1))

                                        i = i + 1
                                        Dim NodeWall As New WalerFixity
                                        NodeWall.Rank = 0
                                        ' The first web. For a positive Ws1 the three records are
                                        ' appended in ascending Length3 order: web, axis, web.
                                        NodeWall.Length3 = d1 - space_Intermediate_Strut_Web_Dist * Ws1
                                        NodeWall.EndSide = 0
                                        NodeWall.MemberIndex = J
                                        WallFixities.Add(NodeWall)

                                        Dim NodeWall2 As New WalerFixity
                                        NodeWall2.Rank = 0
                                        ' The middle record keeps the strut axis itself, so point
                                        ' mode and spread mode share this position.
                                        NodeWall2.Length3 = d1
                                        NodeWall2.EndSide = 0
                                        NodeWall2.MemberIndex = J
                                        WallFixities.Add(NodeWall2)


                                        i = i + 1
                                        Dim NodeWall3 As New WalerFixity
                                        NodeWall3.Rank = 0
                                        ' The second web, at the same offset on the far side of
                                        ' the axis.
                                        NodeWall3.Length3 = d1 + space_Intermediate_Strut_Web_Dist * Ws1
                                        NodeWall3.EndSide = 0
                                        NodeWall3.MemberIndex = J
                                        WallFixities.Add(NodeWall3)
                                    End If
                                End If

                                'Wale 2
                                If Str(J).UseWaleN2 Then
                                    If Str(J).WL2_Index = R Then
                                        'Check Waler ID or index
                                        i = i + 1
                                        Dim Ws1 As Double = Str(J).PlanWidth(myStage)
                                        Dim d1 = Str(J).DistanceFromStartWaleNode(Me, False, myNodes, Lines, WPs, Walers, ActualWalerTypology)

                                        Dim AngleWall1 = Str(J).MyAngle(myStage.Nodes, myStage.Walers, True, myStage.WallPerimeters, myStage)
                                        ' The second end is widened the same way as the first
                                        ' before its three fixities are made.
                                        Ws1 = Ws1 / Math.Abs(Math.Cos(A - AngleWall1))

                                        Dim NodeWall As New WalerFixity
                                        NodeWall.Rank = 0
                                        NodeWall.Length3 = d1 - space_Intermediate_Strut_Web_Dist * Ws1
                                        ' Every record from the second end is tagged EndSide 1 so
                                        ' later code can tell the two ends of one strut apart.
                                        NodeWall.EndSide = 1
                                        NodeWall.MemberIndex = J
                                        WallFixities.Add(NodeWall)


                                        Dim NodeWall2 As New WalerFixity
                                        NodeWall2.Rank = 0
                                        NodeWall2.Length3 = d1
                                        NodeWall2.EndSide = 1
                                        NodeWall2.MemberIndex = J
                                        WallFixities.Add(NodeWall2)

                                        i = i + 1
                                        Dim NodeWall3 As New WalerFixity
                                        NodeWall3.Rank = 0
                                        NodeWall3.Length3 = d1 + space_Intermediate_Strut_Web_Dist * Ws1
                                        NodeWall3.EndSide = 1
                                        NodeWall3.MemberIndex = J
                                        WallFixities.Add(NodeWall3)
                                    End If
                                End If
                            End If
                        Next

                    End If

            End Select

        End Sub

        ''' <summary>
        ''' Appends anchor ends that sit on the waler numbered FancCount and are active at iStage to
        ''' four parallel arrays. Fanc holds the distance from the waler start, WFanc the type code,
        ''' iAt the anchor end and WFancChild the anchor index. Nothing arrays are created on the
        ''' first append.
        ''' </summary>
        Private Sub PositionAnchorArrays(ByRef Ank As List(Of AnchorModule2.Anchor), ByRef iStage As Integer, ByRef Fanc() As Double, ByRef WFanc() As Integer, ByRef iAt() As Integer, ByRef FancCount As Integer, ByRef WFancChild() As Integer,
                                         ByRef WaleNodeLy1 As Double, ByRef myNodes As List(Of NodeTools.Node), ByRef Lines As List(Of GeometryHelpers.NodeWithLayers), ByRef WPs As List(Of WallModel.WallPerimeter), ByRef Walers As List(Of Waler), ActualWalerTypology As Boolean)


            Dim i As Integer
            Dim IL As Integer
            Dim J As Integer

            ' Counting on from Fanc's current upper bound (or −1 when Fanc is Nothing) makes new
            ' entries append after what earlier calls already stored.
            i = -1
            If Not Fanc Is Nothing Then
                i = Fanc.GetUpperBound(0)
            End If
            If Not Ank Is Nothing Then
                For J = 0 To Ank.Count - 1

                    ' Clamps the stage to the anchor's last stage flag. Example: with flags for
                    ' stages 0..3, iStage 5 reads the flag of stage 3.
                    IL = Math.Min(iStage, Ank(J).IsActive.GetUpperBound(0))
                    If Ank(J).IsActive(IL) Then
                        ' An anchor end joined to a bracing line is left out here. Otherwise it is
                        ' taken only if its waler index equals FancCount.
                        If Ank(J).UseWale1 And Ank(J).ConnectToBracingLineStart = False Then
                            If Ank(J).WS_Index1 = FancCount Then
                                i = i + 1
                                ' All four arrays are resized to the same new length together, so
                                ' index i refers to one anchor end in each of them.
                                ReDim Preserve Fanc(i), WFanc(i), iAt(i), WFancChild(i)
                                ' Type code 1 marks anchor entries; extended walers use 2 in the
                                ' same kind of arrays.
                                WFanc(i) = 1
                                Fanc(i) = Ank(J).DistanceFromStartWaleNode(Me, True, myNodes, Lines, WPs, Walers, ActualWalerTypology)
                                ' 0 records the anchor's first end; the second end below stores 1.
                                iAt(i) = 0
                                WFancChild(i) = J
                            End If
                        End If

                        If Ank(J).UseWale2 And Ank(J).ConnectToBracingLineEND = False Then
                            If Ank(J).WS_Index2 = FancCount Then
                                i = i + 1
                                ReDim Preserve Fanc(i), WFanc(i), iAt(i), WFancChild(i)
                                WFanc(i) = 1
                                Fanc(i) = Ank(J).DistanceFromStartWaleNode(Me, False, myNodes, Lines, WPs, Walers, ActualWalerTypology)
                                iAt(i) = 1
                                WFancChild(i) = J
                            End If
                        End If
                    End If
                Next
            End If
        End Sub


        ''' <summary>
        ''' Same appending as the private overload, except that a True ActiveStage takes every
        ''' anchor whatever its stage flag.
        ''' </summary>
        Public Sub PositionAnchorArrays(ByRef Ank As List(Of AnchorModule2.Anchor), ByRef iStage As Integer, ByRef Fanc() As Double, ByRef WFanc() As Integer, ByRef iAt() As Integer, ByRef FancCount As Integer, ByRef WFancChild() As Integer, ByRef WaleNodeLy1 As Double, ByRef ActiveStage As Boolean, ByRef myNodes As List(Of NodeTools.Node), ByRef Lines As List(Of GeometryHelpers.NodeWithLayers), ByRef WPs As List(Of WallModel.WallPerimeter), ByRef Walers As List(Of Waler), ByRef ActualWalerTypology As Boolean)



            Dim i As Integer
            Dim IL As Integer
            Dim J As Integer

            i = -1
            If Not Fanc Is Nothing Then
                i = Fanc.GetUpperBound(0)
            End If
            If Not Ank Is Nothing Then
                For J = 0 To Ank.Count - 1
                    IL = Math.Min(iStage, Ank(J).IsActive.GetUpperBound(0))

                    ' OrElse skips the stage flag when ActiveStage is True. IL is still computed
                    ' first, from iStage and the anchor's flags.
                    If (ActiveStage OrElse Ank(J).IsActive(IL)) Then
                        If Ank(J).UseWale1 And Ank(J).ConnectToBracingLineStart = False Then
                            If Ank(J).WS_Index1 = FancCount Then
                                i = i + 1
                                ReDim Preserve Fanc(i), WFanc(i), iAt(i), WFancChild(i)
                                WFanc(i) = 1
                                Fanc(i) = Ank(J).DistanceFromStartWaleNode(Me, True, myNodes, Lines, WPs, Walers, ActualWalerTypology)
                                iAt(i) = 0
                                WFancChild(i) = J

                            End If
                        End If

                        If Ank(J).UseWale2 And Ank(J).ConnectToBracingLineEND = False Then
                            If Ank(J).WS_Index2 = FancCount Then
                                i = i + 1
                                ReDim Preserve Fanc(i), WFanc(i), iAt(i), WFancChild(i)
                                WFanc(i) = 1
                                Fanc(i) = Ank(J).DistanceFromStartWaleNode(Me, False, myNodes, Lines, WPs, Walers, ActualWalerTypology)
                                iAt(i) = 1
                                WFancChild(i) = J

                            End If
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Anchor counterpart of the strut fixity builder: each active, non-bracing anchor end on
        ''' waler FancCount adds one WalerFixity of Rank 1. Existing entries in WallFixities are
        ''' kept, and the new ones go after them.
        ''' </summary>
        Private Sub PositionAnchorArraysWalerFixities(ByRef Ank As List(Of AnchorModule2.Anchor), ByRef iStage As Integer, ByRef WallFixities As List(Of WalerFixity),
                                          ByRef FancCount As Integer, ByRef WaleNodeLy1 As Double, ByRef myNodes As List(Of NodeTools.Node), ByRef Lines As List(Of GeometryHelpers.NodeWithLayers), ByRef WPs As List(Of WallModel.WallPerimeter), ByRef Walers As List(Of Waler), ActualWalerTypology As Boolean)

            Dim i = WallFixities.Count - 1
            Dim J As Integer
            Dim IL As Integer

            If Not Ank Is Nothing Then
                For J = 0 To Ank.Count - 1
                    IL = Math.Min(iStage, Ank(J).IsActive.GetUpperBound(0))
                    If Ank(J).IsActive(IL) Then

                        If Ank(J).UseWale1 And Ank(J).ConnectToBracingLineStart = False Then
                            If Ank(J).WS_Index1 = FancCount Then

                                i = i + 1
                                Dim NodeWall As New WalerFixity
                                ' Rank 1 marks anchor fixities, against 0 for struts and 2 for
                                ' extended walers.
                                NodeWall.Rank = 1
                                NodeWall.Length3 = Ank(J).DistanceFromStartWaleNode(Me, True, myNodes, Lines, WPs, Walers, ActualWalerTypology)


                                NodeWall.EndSide = 0
                                NodeWall.MemberIndex = J
                                WallFixities.Add(NodeWall)
                            End If
                        End If

                        If Ank(J).UseWale2 And Ank(J).ConnectToBracingLineEND = False Then

                            If Ank(J).WS_Index2 = FancCount Then
                                i = i + 1

                                Dim NodeWall As New WalerFixity
                                NodeWall.Rank = 1
                                NodeWall.Length3 = Ank(J).DistanceFromStartWaleNode(Me, False, myNodes, Lines, WPs, Walers, ActualWalerTypology)

                                NodeWall.EndSide = 1
                                NodeWall.MemberIndex = J
                                WallFixities.Add(NodeWall)
                            End If
                        End If
                    End If
                Next

            End If


        End Sub

        ''' <summary>
        ''' For every active waler in Beams whose start or end is extended onto this waler (its
        ''' extend tag equals this waler's Tag), appends one entry with type code 2. The entry holds
        ''' the plan distance from this waler's first start/end node to that beam end.
        ''' </summary>
        Private Sub PositionExtendedWalerArrays(ByRef Beams As List(Of Waler), ByRef iStage As Integer, ByRef Fw() As Double, ByRef WFw() As Integer, ByRef iAt() As Integer, ByRef fwj As Integer, ByRef WFwj() As Integer,
                                                ByRef myNodes As List(Of NodeTools.Node), ByRef Lines As List(Of GeometryHelpers.NodeWithLayers), ByRef WPs As List(Of WallModel.WallPerimeter), ActualWalerTypology As Boolean, ByRef myStage As CountryLookup.ProjectModel)
            Dim i As Integer
            Dim IL As Integer
            Dim JTT As Integer
            Dim jB As List(Of NodeTools.Node)
            Dim iAtstart As Integer

            i = -1
            If Not Fw Is Nothing Then
                i = Fw.GetUpperBound(0)
            End If
            If Not Beams Is Nothing Then

                ' jB holds this waler's own start/end nodes. Fewer than three of them adds nothing
                ' at all.
                jB = GetStartEndNodes(myNodes, Lines, WPs, Beams, ActualWalerTypology)

                If Not jB.Count < 3 Then
                    For JTT = 0 To Beams.Count - 1
                        IL = Math.Min(iStage, Beams(JTT).IsActive.GetUpperBound(0))
                        If Beams(JTT).IsActive(IL) Then
                            With Beams(JTT)
                                iAtstart = -1
                                ' The start end is checked first. If a beam's start and end both
                                ' extend to this waler, only the start is recorded.
                                If .ExtendWalerStartType > 0 Then
                                    If .ExtendStartToWalerTag = Tag Then iAtstart = 0
                                End If
                                If iAtstart < 0 Then
                                    If .ExtendWalerEndType > 0 Then
                                        If .ExtendEndToWalerTag = Tag Then iAtstart = 1
                                    End If
                                End If


                                ' An extension counts only when its extend type is above zero and
                                ' its tag matches; a matching tag with type 0 is ignored.
                                If iAtstart >= 0 Then
                                    Beams(JTT).GetStartEndNodes(myNodes, Lines, WPs, Beams, True)
                                    ' BeamNodesEnds is indexed by iAtstart, so entry 0 is the
                                    ' beam's start node and entry 1 its end node.
                                    Dim BeamNodesEnds As List(Of NodeTools.Node) = Beams(JTT).GetStartEndNodes(myNodes, Lines, WPs, Beams, True, True, myStage)

                                    i = i + 1
                                    ' Grows the four parallel arrays together, as the anchor
                                    ' version does.
                                    ReDim Preserve Fw(i), WFw(i), iAt(i), WFwj(i)
                                    ' Type code 2 marks an extended waler bearing on this one.
                                    WFw(i) = 2
                                    'from element start to start-> the x coordinates are of the beams start
                                    Fw(i) = GeometryHelpers.Node_DistancePlan(jB(0), BeamNodesEnds(iAtstart))
                                    iAt(i) = iAtstart
                                    WFwj(i) = JTT
                                End If

                            End With
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' WalerFixity version of the extended waler search: each match adds one record of Rank 2,
        ''' and the found end goes into EndSide. A negative iStage takes every beam whatever its
        ''' stage flags.
        ''' </summary>
        Private Sub PositionExtendedWalerArraysWalerFixities(ByRef Beams As List(Of Waler), ByRef iStage As Integer, ByRef WallFixities As List(Of WalerFixity),
                                         ByRef fwj As Integer, ByRef myNodes As List(Of NodeTools.Node), ByRef Lines As List(Of GeometryHelpers.NodeWithLayers), ByRef WPs As List(Of WallModel.WallPerimeter), ActualWalerTypology As Boolean, ByRef myStage As CountryLookup.ProjectModel)


            Dim i As Integer = WallFixities.Count - 1
            Dim IL As Integer
            Dim JTT As Integer
            Dim jB As List(Of NodeTools.Node)
            Dim iAtstart As Integer

            If Not Beams Is Nothing Then

                jB = GetStartEndNodes(myNodes, Lines, WPs, Beams, ActualWalerTypology)

                If Not jB.Count < 3 Then
                    For JTT = 0 To Beams.Count - 1
                        IL = Math.Min(iStage, Beams(JTT).IsActive.GetUpperBound(0))
                        ' OrElse stops before IsActive is indexed with a negative IL, so a
                        ' negative iStage is safe here.
                        If iStage < 0 OrElse Beams(JTT).IsActive(IL) Then

                            With Beams(JTT)
                                iAtstart = -1
                                If .ExtendWalerStartType > 0 Then
                                    If .ExtendStartToWalerTag = Tag Then iAtstart = 0
                                End If
                                If iAtstart < 0 Then
                                    If .ExtendWalerEndType > 0 Then
                                        If .ExtendEndToWalerTag = Tag Then iAtstart = 1
                                    End If
                                End If


                                If iAtstart >= 0 Then
                                    Beams(JTT).GetStartEndNodes(myNodes, Lines, WPs, Beams, True)
                                    Dim BeamNodesEnds As List(Of NodeTools.Node) = Beams(JTT).GetStartEndNodes(myNodes, Lines, WPs, Beams, True, True, myStage)

                                    i = i + 1
                                    Dim NodeWall As New WalerFixity
                                    NodeWall.Rank = 2
                                    'from element start to start-> the x coordinates are of the beams start
                                    NodeWall.Length3 = GeometryHelpers.Node_DistancePlan(jB(0), BeamNodesEnds(iAtstart))
                                    ' EndSide is 0 when the beam's start was extended onto this
                                    ' waler and 1 when its end was.
                                    NodeWall.EndSide = iAtstart
                                    NodeWall.MemberIndex = JTT
                                    WallFixities.Add(NodeWall)
                                End If

                            End With
                        End If
                    Next
                End If
            End If
        End Sub


        ''' <summary>
        ''' Returns the interval J with Lv(J) ≤ L &lt; Lv(J+1), expecting Lv ascending. It returns
        ''' −1 for a negative L, for an L past the last value, and for an L below Lv(0). Example: Lv
        ''' = {0, 2, 5} gives L = 3 → 1, L = 5 → 2, L = 6 → −1.
        ''' </summary>
        Public Function Find_iAtL(ByVal L As Double, ByRef Lv() As Double) As Integer
            Find_iAtL = -1
            If L >= 0 Then
                Dim Ju As Integer = Lv.GetUpperBound(0)
                If L <= Lv(Ju) Then
                    Dim J As Integer
                    For J = 0 To Ju - 1
                        ' Intervals are half-open, so a value equal to an inner boundary belongs
                        ' to the interval on its right: with Lv = {0, 2, 5}, L = 2 gives 1.
                        If L >= Lv(J) = True And L < Lv(J + 1) Then
                            Return J
                        End If
                    Next J
                    ' The last value is matched after rounding both to 8 decimals and returns the
                    ' last index Ju rather than an interval.
                    If Math.Round(L, 8) = Math.Round(Lv(Ju), 8) Then Find_iAtL = Ju
                End If
            End If
            Return Find_iAtL

        End Function


        ''' <summary>
        ''' Returns the index of the station in Results.SpanLength nearest to X, or −1 when X is
        ''' negative or beyond the last station. Example: stations {0, 2, 5} give X = 3 → 1 and X =
        ''' 4 → 2.
        ''' </summary>
        Public Function Find_iAtX(ByVal X As Double) As Integer
            Find_iAtX = -1
            If X >= 0 Then
                Dim Ju As Integer = Me.Results.SpanLength.GetUpperBound(0)
                If X <= Me.Results.SpanLength(Ju) Then
                    Dim J As Integer
                    Dim DistNext As Double
                    For J = 0 To Ju - 1
                        ' The first interval holding X decides the result. Both ends are inclusive
                        ' here, so X = 2 in {0, 2, 5} is caught by interval 0, which returns
                        ' station 1 since DistNext is 0.
                        If X >= Me.Results.SpanLength(J) = True And X <= Me.Results.SpanLength(J + 1) = True Then
                            Dim DistPrev As Double = X - Me.Results.SpanLength(J)
                            DistNext = Me.Results.SpanLength(J + 1) - X
                            ' A tie goes to the lower station: X = 3.5 in {0, 2, 5} is 1.5 from
                            ' both neighbours and returns 1.
                            If DistPrev <= DistNext Then
                                Return J
                            End If
                            Return J + 1
                        End If
                    Next J
                    ' Reached when no interval holds X. With a single station, for example, an X
                    ' equal to it after rounding returns 0.
                    If Math.Round(X, 8) = Math.Round(Me.Results.SpanLength(Ju), 8) Then Find_iAtX = Ju
                End If
            End If
            Return Find_iAtX

        End Function

        Public Sub SetMaxMomentShearStage(ByRef Res As WalerBeamStageResults)
            Res.ImaxM = 0
            Res.ImaxV = 0
            Res.ImaxDY = 0
            Res.DYmax = 0.0
            Res.Mmax = 0.0
            Res.Vmax = 0.0
            Res.Pmax = 0.0
            Res.Wmax = 0.0
            Res.QLmax = 0.0


            ' The loop runs over MI's bounds, so DYI, DYJ, MJ, VI, VJ, PI, PJ, WeightJ and QL must
            ' each be at least that long.
            For i = 0 To Res.MI.GetUpperBound(0)
                ' Strict comparisons keep the first element reaching a peak. When every value is
                ' zero, the indices stay 0 and the peaks stay 0.
                If Math.Abs(Res.DYI(i)) > Res.DYmax Then
                    Res.DYmax = Math.Abs(Res.DYI(i))
                    Res.ImaxDY = i
                End If

                If Math.Abs(Res.DYJ(i)) > Res.DYmax Then
                    Res.DYmax = Math.Abs(Res.DYJ(i))
                    Res.ImaxDY = i
                End If

                If Math.Abs(Res.MI(i)) > Res.Mmax Then
                    Res.Mmax = Math.Abs(Res.MI(i))
                    Res.ImaxM = i
                End If

                If Math.Abs(Res.MJ(i)) > Res.Mmax Then
                    Res.Mmax = Math.Abs(Res.MJ(i))
                    Res.ImaxM = i
                End If

                If Math.Abs(Res.VI(i)) > Res.Vmax Then
                    Res.Vmax = Math.Abs(Res.VI(i))
                    Res.ImaxV = i
                End If

                If Math.Abs(Res.VJ(i)) > Res.Vmax Then
                    Res.Vmax = Math.Abs(Res.VJ(i))
                    Res.ImaxV = i
                End If

                ' The axial peak is signed, not absolute, and starts from 0. If every PI and PJ is
                ' negative, Pmax stays 0.
                Res.Pmax = Math.Max(Res.Pmax, Res.PI(i))
                Res.Pmax = Math.Max(Res.Pmax, Res.PJ(i))

                ' Weight and QL record only their peak size; no element index is kept for them.
                Res.Wmax = Math.Max(Res.Wmax, Math.Abs(Res.WeightJ(i)))
                Res.QLmax = Math.Max(Res.QLmax, Math.Abs(Res.QL(i)))

            Next
        End Sub


        ''' <summary>
        ''' Recomputes the axial peak of every stage and keeps the largest as the waler's overall
        ''' Pmax. Stages run to IsActive's upper bound, so Results.RES needs an entry for each of
        ''' them.
        ''' </summary>
        Public Sub SetMaxAxialStage()

            Results.Pmax = 0.0

            For i = 0 To IsActive.GetUpperBound(0)
                SetMaxAxialStage(Results.RES(i))
                Results.Pmax = Math.Max(Results.Pmax, Results.RES(i).Pmax)
            Next

        End Sub
        ''' <summary>
        ''' Stage-level axial peak only: takes the largest signed PI or PJ, floored at 0, and leaves
        ''' the other peaks unchanged.
        ''' </summary>
        Private Sub SetMaxAxialStage(ByRef Res As WalerBeamStageResults)

            Res.Pmax = 0.0
            For i = 0 To Res.MI.GetUpperBound(0)
                Res.Pmax = Math.Max(Res.Pmax, Res.PI(i))
                Res.Pmax = Math.Max(Res.Pmax, Res.PJ(i))
            Next

        End Sub


#Region "Design Results"


        ''' <summary>
        ''' Returns the largest stage DYmax over all given walers and all their stages. These stage
        ''' peaks must already be set by SetMaxMomentShearStage. Df starts as a Double Nothing,
        ''' which is 0, so an empty or Nothing list returns 0.
        ''' </summary>
        Public Function ReturnMaxDisplacements(ByRef Beams As List(Of Waler)) As Double
            Dim i As Integer
            Dim iSt As Integer
            Dim jEnd As Integer
            Dim Df As Double = Nothing

            If Not Beams Is Nothing Then
                jEnd = Beams.Count - 1
                For i = 0 To jEnd


                    ' Each waler's own RES upper bound sets how many stages are read, so walers
                    ' with different stage counts can be mixed.
                    For iSt = 0 To Beams(i).Results.RES.GetUpperBound(0)
                        Df = Math.Max(Df, Beams(i).Results.RES(iSt).DYmax)
                    Next

                Next
            End If

            Return Df
        End Function
        ''' <summary>
        ''' Same scan as ReturnMaxDisplacements but over the stage moment peaks Mmax; the result is
        ''' never below 0.
        ''' </summary>
        Public Function ReturnMaxMoments(ByRef Beams As List(Of Waler)) As Double
            Dim i As Integer
            Dim iSt As Integer
            Dim jEnd As Integer
            Dim Df As Double = Nothing

            If Not Beams Is Nothing Then
                jEnd = Beams.Count - 1
                For i = 0 To jEnd

                    For iSt = 0 To Beams(i).Results.RES.GetUpperBound(0)
                        Df = Math.Max(Df, Beams(i).Results.RES(iSt).Mmax)
                    Next

                Next
            End If

            Return Df
        End Function

        ''' <summary>
        ''' Reads each waler's overall Results.Wmax, not the per-stage values, and returns the
        ''' largest, or 0 for an empty list.
        ''' </summary>
        Public Function ReturnMaxLineLoad(ByRef Beams As List(Of Waler)) As Double
            Dim i As Integer
            Dim jEnd As Integer
            Dim Df As Double = Nothing

            If Not Beams Is Nothing Then
                jEnd = Beams.Count - 1
                For i = 0 To jEnd

                    Df = Math.Max(Df, Beams(i).Results.Wmax)
                Next
            End If

            Return Df
        End Function
        ''' <summary>
        ''' Returns the largest overall Results.QLmax over the given walers, floored at 0 by the
        ''' Nothing start value.
        ''' </summary>
        Public Function ReturnMaxPointoad(ByRef Beams As List(Of Waler)) As Double
            Dim i As Integer
            Dim jEnd As Integer
            Dim Df As Double = Nothing

            If Not Beams Is Nothing Then
                jEnd = Beams.Count - 1
                For i = 0 To jEnd

                    Df = Math.Max(Df, Beams(i).Results.QLmax)
                Next
            End If

            Return Df
        End Function

        ''' <summary>
        ''' Largest stage shear peak Vmax over all given walers and stages; an empty or Nothing list
        ''' gives 0.
        ''' </summary>
        Public Function ReturnMaxShears(ByRef Beams As List(Of Waler)) As Double
            Dim i As Integer
            Dim iSt As Integer
            Dim jEnd As Integer
            Dim Df As Double = Nothing

            If Not Beams Is Nothing Then
                jEnd = Beams.Count - 1
                For i = 0 To jEnd

                    For iSt = 0 To Beams(i).Results.RES.GetUpperBound(0)
                        Df = Math.Max(Df, Beams(i).Results.RES(iSt).Vmax)
                    Next

                Next
            End If

            Return Df
        End Function

        ''' <summary>
        ''' Largest stage Pmax over all given walers and stages. Since every stage Pmax is floored
        ''' at 0, walers only in compression give 0 here.
        ''' </summary>
        Public Function ReturnMaxAxial(ByRef Beams As List(Of Waler)) As Double
            Dim i As Integer
            Dim iSt As Integer
            Dim jEnd As Integer
            Dim Df As Double = Nothing

            If Not Beams Is Nothing Then
                jEnd = Beams.Count - 1
                For i = 0 To jEnd

                    For iSt = 0 To Beams(i).Results.RES.GetUpperBound(0)
                        Df = Math.Max(Df, Beams(i).Results.RES(iSt).Pmax)
                    Next

                Next
            End If

            Return Df

        End Function

#End Region


    End Class
End Module
